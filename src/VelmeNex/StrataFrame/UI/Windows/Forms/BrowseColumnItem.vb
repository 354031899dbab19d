Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' One column of the browse results: its header, width, default sort and how its text is
    ''' made.
    ''' </summary>
    Public Class BrowseColumnItem

#Region " Properties "

        Public Property ColumnHeaderText() As String = ""

        Public Property ColumnHeaderWidth() As Integer = 100

        ''' <summary>
        ''' The sort the results start with on this column.
        ''' </summary>
        Public Property DefaultSort() As SortOrder = SortOrder.None

        ''' <summary>
        ''' Implicit columns are formatted from the display fields with FormatString; Explicit
        ''' columns take the text that RowPopulating handlers give them.
        ''' </summary>
        Public Property PopulationType() As UI.ListViewColumnPopulationType = UI.ListViewColumnPopulationType.Implicit

        ''' <summary>
        ''' A composite format whose placeholders index the DisplayFieldNames, e.g. "{0}, {1}".
        ''' </summary>
        Public Property FormatString() As String = ""

        ''' <summary>
        ''' When set, the formatted text is passed through Regex.Replace with this pattern.
        ''' </summary>
        Public Property RegExPattern() As String = ""

        Public Property RegExReplacementValue() As String = ""

#End Region

    End Class

    ''' <summary>
    ''' The columns of the browse results, in display order.
    ''' </summary>
    Public Class BrowseColumnCollection
        Inherits List(Of BrowseColumnItem)
    End Class

    ''' <summary>
    ''' How the browse results are filled: the fields read from each record and the columns
    ''' made from them.
    ''' </summary>
    Public Class BrowseResultsPopulationSettings

#Region " Properties "

        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property BrowseColumns() As New BrowseColumnCollection

        ''' <summary>
        ''' The fields whose values fill the columns' format placeholders, in placeholder order.
        ''' </summary>
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property DisplayFieldNames() As New List(Of String)

#End Region

    End Class

End Namespace
