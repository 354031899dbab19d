Namespace Global.VelmeNex.StrataFrame.UI

    ''' <summary>
    ''' One parameter of a list's fill method: its type and the value a handler gives.
    ''' </summary>
    Public Class ListParameterItem

        Public Property ParameterType() As Type

        Public Property Value() As Object

        Public Sub New(ByVal ParameterType As Type)
            Me.ParameterType = ParameterType
        End Sub

    End Class

    ''' <summary>
    ''' Raised before a list calls its fill method, with one parameter per method parameter,
    ''' in order, for the handlers to fill.
    ''' </summary>
    Public Class ListPopulatingEventArgs
        Inherits EventArgs

        Private ReadOnly _Parameters As New List(Of ListParameterItem)

        Public ReadOnly Property Parameters() As List(Of ListParameterItem)
            Get
                Return Me._Parameters
            End Get
        End Property

        ''' <summary>
        ''' The parameters' values, in order, for the method call.
        ''' </summary>
        Public Function ToValueArray() As Object()
            Return Me._Parameters.Select(Function(Item As ListParameterItem) Item.Value).ToArray()
        End Function

    End Class

End Namespace
