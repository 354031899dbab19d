Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' Orders list view items by the text of one column.
    ''' </summary>
    Public Class ListViewColumnSorter
        Implements IComparer

#Region " Properties "

        Public Property Order() As SortOrder

        Public Property SortColumn() As Integer

#End Region

#Region " Constructors "

        Public Sub New(ByVal Order As SortOrder, ByVal SortColumn As Integer)
            Me.Order = Order
            Me.SortColumn = SortColumn
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Compares two ListViewItems by the SortColumn text, ignoring case; 0 when the order is
        ''' None.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim Result As Integer = String.Compare(CType(x, ListViewItem).SubItems(Me.SortColumn).Text, CType(y, ListViewItem).SubItems(Me.SortColumn).Text, StringComparison.CurrentCultureIgnoreCase)

            Select Case Me.Order
                Case SortOrder.Ascending : Return Result
                Case SortOrder.Descending : Return -Result
                Case Else : Return 0
            End Select
        End Function

#End Region

    End Class

End Namespace
