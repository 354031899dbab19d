Namespace Global.VelmeNex.StrataFrame.Data

    ''' <summary>
    ''' Describes a query that the DataLayer turns into one parameterised SELECT.
    ''' </summary>
    Public Class QueryInformation

#Region " Properties "

        Public Property QueryType() As QueryTypeOptions = QueryTypeOptions.Fill

        ''' <summary>
        ''' The most rows returned; 0 or less returns all.
        ''' </summary>
        Public Property TopRowCount() As Integer

        Public Property TableName() As String = ""

        Public Property TableSchema() As String = ""

        Public Property Fields() As New List(Of String)

        Public Property FieldDbTypes() As Dictionary(Of String, DbType)

        Public Property FieldLengths() As Dictionary(Of String, Integer)

        Public Property FieldNativeDbTypes() As Dictionary(Of String, Integer)

        Public Property ConcurrencyType() As ConcurrencyTypeOptions = ConcurrencyTypeOptions.None

        Public Property UseStoredProcedure() As Boolean

        Public Property WhereStatements() As New WhereStatementCollection

        Public Property OrderByFields() As New List(Of String)

#End Region

    End Class

End Namespace
