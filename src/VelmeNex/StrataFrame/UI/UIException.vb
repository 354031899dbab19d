Namespace Global.VelmeNex.StrataFrame.UI

    ''' <summary>
    ''' An error raised by the user-interface layer, such as a list that could not be populated;
    ''' the cause, if any, is the inner exception.
    ''' </summary>
    Public Class UIException
        Inherits Exception

        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub

        Public Sub New(ByVal Message As String, ByVal InnerException As Exception)
            MyBase.New(Message, InnerException)
        End Sub

    End Class

End Namespace
