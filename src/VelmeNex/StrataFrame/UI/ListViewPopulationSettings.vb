Imports System.ComponentModel

Namespace Global.VelmeNex.StrataFrame.UI

    ''' <summary>
    ''' How a multi-column list (EnhancedList) fills its rows from a business object.
    ''' </summary>
    Public Class ListViewPopulationSettings

#Region " Properties "

        ''' <summary>
        ''' The full name of the business object type to create.
        ''' </summary>
        Public Property BusinessObjectType() As String = ""

        ''' <summary>
        ''' The fill method and its parameter types as "Name;Type1,Type2", for example
        ''' "FillByType;System.Int32", or "FillAll;" for none.
        ''' </summary>
        Public Property MethodToExecute() As String = ""

        ''' <summary>
        ''' The field whose value each row carries (SelectedItemValue).
        ''' </summary>
        Public Property ValueMember() As String = ""

        ''' <summary>
        ''' The fields whose values fill the placeholders {0}, {1}, ... of the columns' FormatString.
        ''' </summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property DisplayFieldNames() As New List(Of String)

        ''' <summary>
        ''' One entry per list column, in column order.
        ''' </summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property FormatColumns() As New List(Of ListViewPopulationColumn)

#End Region

    End Class

    ''' <summary>
    ''' How one list column gets its text.
    ''' </summary>
    Public Class ListViewPopulationColumn

        ''' <summary>
        ''' Queued columns are formatted from the display fields; Immediate ones are filled by
        ''' RowPopulating.
        ''' </summary>
        Public Property PopulationType() As ListViewColumnPopulationType = ListViewColumnPopulationType.Queued

        ''' <summary>
        ''' The format of a Queued column, for example "{0} ({1})".
        ''' </summary>
        Public Property FormatString() As String = ""

    End Class

End Namespace
