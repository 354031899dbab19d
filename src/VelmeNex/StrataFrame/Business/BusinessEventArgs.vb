Namespace Global.VelmeNex.StrataFrame.Business

    ''' <summary>
    ''' Tells which business object changed its editing state, and to what.
    ''' </summary>
    Public Class EditingStateChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property BusinessObject() As BusinessLayerBase

        Public ReadOnly Property EditingState() As BusinessEditingState

        Public Sub New(ByVal BusinessObject As BusinessLayerBase, ByVal EditingState As BusinessEditingState)
            Me.BusinessObject = BusinessObject
            Me.EditingState = EditingState
        End Sub

    End Class

    ''' <summary>
    ''' Tells which business object moved, and to which row.
    ''' </summary>
    Public Class NavigatedEventArgs
        Inherits EventArgs

        Public ReadOnly Property BusinessObject() As BusinessLayerBase

        Public ReadOnly Property CurrentRowIndex() As Integer

        Public Sub New(ByVal BusinessObject As BusinessLayerBase, ByVal CurrentRowIndex As Integer)
            Me.BusinessObject = BusinessObject
            Me.CurrentRowIndex = CurrentRowIndex
        End Sub

    End Class

    ''' <summary>
    ''' The primary key values of one record.
    ''' </summary>
    Public Class PrimaryKeyValue

        Private ReadOnly _Values() As Object

        Public Sub New(ByVal ParamArray Values() As Object)
            _Values = Values
        End Sub

        Public Function GetValues() As Object()
            Return _Values
        End Function

    End Class

End Namespace
