Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' A Windows Forms combo box that the list population helpers can fill.
    ''' </summary>
    Public Class ComboBox
        Inherits System.Windows.Forms.ComboBox
        Implements UI.IListDataSource

#Region " IListDataSource "

        ''' <summary>
        ''' Binds the combo to the list, showing DisplayMember and taking ValueMember as its value.
        ''' A combo without a parent gets a binding context of its own, so that the list binds now:
        ''' Mono does not bind it later when the combo is added to a form that has one.
        ''' </summary>
        Private Sub SetDataSource(ByVal DataSource As Object, ByVal DisplayMember As String, ByVal ValueMember As String) Implements UI.IListDataSource.SetDataSource
            If Me.BindingContext Is Nothing Then Me.BindingContext = New BindingContext
            Me.DataSource = Nothing
            Me.DisplayMember = DisplayMember
            Me.ValueMember = ValueMember
            Me.DataSource = DataSource
        End Sub

#End Region

    End Class

End Namespace
