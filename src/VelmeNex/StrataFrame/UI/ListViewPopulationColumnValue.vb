Namespace Global.VelmeNex.StrataFrame.UI

    ''' <summary>
    ''' The slot of an event-filled column in the row being populated.
    ''' </summary>
    Public Class ListViewPopulationColumnValue

        ''' <summary>
        ''' The index of the column that the value fills.
        ''' </summary>
        Public ReadOnly Property ColumnIndex() As Integer

        ''' <summary>
        ''' The text that a RowPopulating handler gives the column.
        ''' </summary>
        Public Property DisplayValue() As String = ""

        Public Sub New(ByVal ColumnIndex As Integer)
            Me._ColumnIndex = ColumnIndex
        End Sub

    End Class

    ''' <summary>
    ''' The event-filled column slots of a row.
    ''' </summary>
    Public Class ListViewPopulationColumnValueCollection
        Inherits List(Of ListViewPopulationColumnValue)

        ''' <summary>
        ''' The slot of the given column, or Nothing when that column is not event-filled.
        ''' </summary>
        Public Function ItemByColumnIndex(ByVal ColumnIndex As Integer) As ListViewPopulationColumnValue
            Return Me.Find(Function(Value As ListViewPopulationColumnValue) Value.ColumnIndex = ColumnIndex)
        End Function

    End Class

End Namespace
