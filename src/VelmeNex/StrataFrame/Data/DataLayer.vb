Imports System.Data.Common
Imports System.Text

Namespace Global.VelmeNex.StrataFrame.Data

    ''' <summary>
    ''' Holds the registered data sources and turns queries and row changes into parameterised
    ''' commands on them.
    ''' </summary>
    Public NotInheritable Class DataLayer

#Region " Declarations "

        ''' <summary>
        ''' Shared by every caller in the process and filled only from outside through DataSources;
        ''' GetConnection hands its connections out as they are.
        ''' </summary>
        Private Shared ReadOnly _DataSources As New Dictionary(Of String, DbConnection)

#End Region

#Region " Properties "

        ''' <summary>
        ''' The registered open connections, by data source key ("" is the default one).
        ''' </summary>
        Public Shared ReadOnly Property DataSources() As Dictionary(Of String, DbConnection)
            Get
                ' Returns the dictionary itself, so callers register connections by changing it.
                Return _DataSources
            End Get
        End Property

#End Region

#Region " Methods "

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Returns the connection registered under the key.
        ''' </summary>
        Public Shared Function GetConnection(ByVal DataSourceKey As String) As DbConnection
            ' An unknown key fails with a message naming it; a Nothing key makes the dictionary
            ' throw ArgumentNullException.
            If Not _DataSources.ContainsKey(DataSourceKey) Then
                Throw New InvalidOperationException("No data source is registered under the key '" & DataSourceKey & "'.")
            End If
            Return _DataSources.Item(DataSourceKey)
        End Function

        ''' <summary>
        ''' Creates a command on the connection with the text and @p0, @p1... parameters.
        ''' </summary>
        Public Shared Function CreateCommand(ByVal DataSourceKey As String, ByVal CommandText As String, ByVal ParamArray Values() As Object) As DbCommand
            Dim Command As DbCommand = GetConnection(DataSourceKey).CreateCommand()
            Command.CommandText = CommandText
            ' Values bind in order as @p0, @p1 and on, so CommandText must use those names;
            ' Nothing is sent as DBNull.
            For Each Value As Object In Values
                AddParameter(Command, Value)
            Next
            Return Command
        End Function

        ''' <summary>
        ''' Builds the SELECT that the query describes, its values as parameters.
        ''' </summary>
        Public Shared Function BuildSelectCommand(ByVal DataSourceKey As String, ByVal Query As QueryInformation) As DbCommand
            Dim Command As DbCommand = GetConnection(DataSourceKey).CreateCommand()
            Dim Sql As New StringBuilder("SELECT ")
            Dim Conditions As New List(Of String)

            If Query.Fields.Count = 0 Then Sql.Append("*") Else Sql.Append(String.Join(", ", Query.Fields.ToArray()))
            Sql.Append(" FROM ").Append(TableReference(Query.TableSchema, Query.TableName))
            For Each Statement As WhereStatement In Query.WhereStatements
                ' Each field of each statement becomes its own condition, joined by AND: Fields
                ' {"A", "B"}, Equal, {5} gives "A = @p0 AND B = @p1", both bound to 5.
                For Each Field As String In Statement.Fields
                    Conditions.Add(BuildCondition(Command, Field, Statement))
                Next
            Next
            ' With no conditions the WHERE is left out and every row is read.
            If Conditions.Count > 0 Then Sql.Append(" WHERE ").Append(String.Join(" AND ", Conditions.ToArray()))
            If Query.OrderByFields.Count > 0 Then Sql.Append(" ORDER BY ").Append(String.Join(", ", Query.OrderByFields.ToArray()))
            ' Only a positive TopRowCount limits rows: 10 appends " LIMIT 10".
            If Query.TopRowCount > 0 Then Sql.Append(" LIMIT ").Append(Query.TopRowCount.ToString())

            ' For example, no fields, schema "s", table "t" and one Equal on "Id" with {7} give
            ' "SELECT * FROM s.t WHERE Id = @p0".
            Command.CommandText = Sql.ToString()
            Return Command
        End Function

        ''' <summary>
        ''' Writes one changed row back: INSERT for an added row (the key left out while it has no
        ''' value, then read back), UPDATE or DELETE keyed on the primary key.
        ''' </summary>
        Public Shared Sub SaveRow(ByVal DataSourceKey As String, ByVal TableSchema As String, ByVal TableName As String, ByVal PrimaryKeyField As String, ByVal Row As DataRow)
            Dim Command As DbCommand = GetConnection(DataSourceKey).CreateCommand()
            Dim Table As String = TableReference(TableSchema, TableName)
            Dim Names As New List(Of String)
            Dim Values As New List(Of String)

            ' Rows in other states, such as Unchanged, execute nothing.
            Select Case Row.RowState
                Case DataRowState.Added
                    For Each Column As DataColumn In Row.Table.Columns
                        ' A null key is left out so the database supplies it; a key with a value
                        ' is inserted like any column.
                        If Column.ColumnName = PrimaryKeyField AndAlso Row.IsNull(Column) Then Continue For
                        Names.Add(Column.ColumnName)
                        Values.Add(AddParameter(Command, Row.Item(Column)))
                    Next
                    Command.CommandText = "INSERT INTO " & Table & " (" & String.Join(", ", Names.ToArray()) & ") VALUES (" & String.Join(", ", Values.ToArray()) & ")"
                    Command.ExecuteNonQuery()
                    If Row.IsNull(PrimaryKeyField) Then
                        ' The read-back takes no parameters, so the insert's are cleared; the key
                        ' becomes the column's largest value after the insert.
                        Command.Parameters.Clear()
                        Command.CommandText = "SELECT MAX(" & PrimaryKeyField & ") FROM " & Table
                        Row.Item(PrimaryKeyField) = Command.ExecuteScalar()
                    End If
                Case DataRowState.Modified
                    For Each Column As DataColumn In Row.Table.Columns
                        ' The key is not written, since the WHERE finds the row by its original
                        ' key; every other column is written, changed or not.
                        If Column.ColumnName = PrimaryKeyField Then Continue For
                        Names.Add(Column.ColumnName & " = " & AddParameter(Command, Row.Item(Column)))
                    Next
                    ' SET values take the first numbers and the key the last: columns Id, Name,
                    ' Qty give "UPDATE t SET Name = @p0, Qty = @p1 WHERE Id = @p2".
                    Command.CommandText = "UPDATE " & Table & " SET " & String.Join(", ", Names.ToArray()) & " WHERE " & PrimaryKeyField & " = " & AddParameter(Command, Row.Item(PrimaryKeyField, DataRowVersion.Original))
                    Command.ExecuteNonQuery()
                Case DataRowState.Deleted
                    ' A deleted row's current version cannot be read, so the key comes from
                    ' DataRowVersion.Original.
                    Command.CommandText = "DELETE FROM " & Table & " WHERE " & PrimaryKeyField & " = " & AddParameter(Command, Row.Item(PrimaryKeyField, DataRowVersion.Original))
                    Command.ExecuteNonQuery()
            End Select
        End Sub

#End Region

#Region " Functions "

        Private Shared Function TableReference(ByVal TableSchema As String, ByVal TableName As String) As String
            ' ("", "Orders") gives "Orders"; ("s", "Orders") gives "s.Orders".
            If String.IsNullOrEmpty(TableSchema) Then Return TableName
            Return TableSchema & "." & TableName
        End Function

        ''' <summary>
        ''' Adds the value as the next @pN parameter and returns its name.
        ''' </summary>
        Private Shared Function AddParameter(ByVal Command As DbCommand, ByVal Value As Object) As String
            Dim Parameter As DbParameter = Command.CreateParameter()
            ' The name comes from the count before the add, so names follow the order added as
            ' long as every parameter on the command comes through here.
            Parameter.ParameterName = "@p" & Command.Parameters.Count.ToString()
            Parameter.Value = If(Value, DBNull.Value)
            Command.Parameters.Add(Parameter)
            Return Parameter.ParameterName
        End Function

        Private Shared Function BuildCondition(ByVal Command As DbCommand, ByVal Field As String, ByVal Statement As WhereStatement) As String
            ' The comparison and pattern cases use only the first value, so Parameters needs at
            ' least one item.
            Dim Value As Object = Statement.Parameters.Item(0)
            ' Case is ignored only when the first value is text; both sides are then lowered, the
            ' column with LOWER and the value in code.
            Dim IgnoreCase As Boolean = Statement.ForceCaseInsensitive AndAlso TypeOf Value Is String
            Dim Column As String = If(IgnoreCase, "LOWER(" & Field & ")", Field)
            Dim Names As New List(Of String)

            Select Case Statement.WhereType
                ' Wildcards go on before lowering: Contains with "AB", case ignored, gives
                ' "LOWER(F) LIKE @p0" with @p0 = "%ab%".
                Case WhereStatementTypeOptions.Contains : Value = "%" & CStr(Value) & "%"
                Case WhereStatementTypeOptions.StartsWith : Value = CStr(Value) & "%"
                Case WhereStatementTypeOptions.EndsWith : Value = "%" & CStr(Value)
            End Select
            If IgnoreCase Then Value = CStr(Value).ToLowerInvariant()

            Select Case Statement.WhereType
                Case WhereStatementTypeOptions.Contains, WhereStatementTypeOptions.StartsWith, WhereStatementTypeOptions.EndsWith
                    Return Column & " LIKE " & AddParameter(Command, Value)
                Case WhereStatementTypeOptions.GreaterThan : Return Column & " > " & AddParameter(Command, Value)
                Case WhereStatementTypeOptions.GreaterThanOrEqual : Return Column & " >= " & AddParameter(Command, Value)
                Case WhereStatementTypeOptions.LessThan : Return Column & " < " & AddParameter(Command, Value)
                Case WhereStatementTypeOptions.LessThanOrEqual : Return Column & " <= " & AddParameter(Command, Value)
            End Select

            ' Equal, and any type not handled above, uses = for one value and IN otherwise: {1, 2,
            ' 3} gives "F IN (@p0, @p1, @p2)".
            If Statement.Parameters.Count = 1 Then Return Column & " = " & AddParameter(Command, Value)
            For Each Item As Object In Statement.Parameters
                ' Each IN item is lowered on its own, by the choice made from the first value.
                Names.Add(AddParameter(Command, If(IgnoreCase, CStr(Item).ToLowerInvariant(), Item)))
            Next
            Return Column & " IN (" & String.Join(", ", Names.ToArray()) & ")"
        End Function

#End Region

    End Class

End Namespace
