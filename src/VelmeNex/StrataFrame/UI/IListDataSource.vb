Namespace Global.VelmeNex.StrataFrame.UI

    ''' <summary>
    ''' A list that takes its items from a data source with a display and a value member.
    ''' </summary>
    Public Interface IListDataSource

        ''' <summary>
        ''' Binds the list to the data source; DisplayMember names the shown column and
        ''' ValueMember the column that SelectedValue returns.
        ''' </summary>
        Sub SetDataSource(ByVal DataSource As Object, ByVal DisplayMember As String, ByVal ValueMember As String)

    End Interface

End Namespace
