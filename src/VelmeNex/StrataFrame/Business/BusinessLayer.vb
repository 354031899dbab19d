Imports System.ComponentModel
Imports System.Data.Common
Imports VelmeNex.StrataFrame.Data

Namespace Global.VelmeNex.StrataFrame.Business

    ''' <summary>
    ''' A business object: a table of records with a current one. A subclass names its table,
    ''' key and fields through the metadata properties and has one property per field that reads
    ''' and writes Item(field).
    ''' </summary>
    Public Class BusinessLayer
        Inherits BusinessLayerBase

#Region " Declarations "

        Private _CurrentDataTable As New DataTable
        Private _CurrentRowIndex As Integer = -1

#End Region

#Region " Metadata "

        Public Overridable ReadOnly Property TableName() As String
            Get
                Return ""
            End Get
        End Property

        Public Overridable ReadOnly Property TableSchema() As String
            Get
                Return ""
            End Get
        End Property

        Public Overridable ReadOnly Property PrimaryKeyField() As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' The fields in their table order; by default the keys of FieldDbTypes.
        ''' </summary>
        Public Overridable ReadOnly Property AllFieldsList() As List(Of String)
            Get
                Return New List(Of String)(FieldDbTypes.Keys)
            End Get
        End Property

        Public Overridable ReadOnly Property FieldDbTypes() As Dictionary(Of String, DbType)
            Get
                Return New Dictionary(Of String, DbType)
            End Get
        End Property

        ''' <summary>
        ''' The recorded length of each character field.
        ''' </summary>
        Public Overridable ReadOnly Property FieldLengths() As Dictionary(Of String, Integer)
            Get
                Return New Dictionary(Of String, Integer)
            End Get
        End Property

        ''' <summary>
        ''' The database's own type code of each field.
        ''' </summary>
        Public Overridable ReadOnly Property FieldNativeDbTypes() As Dictionary(Of String, Integer)
            Get
                Return New Dictionary(Of String, Integer)
            End Get
        End Property

        ''' <summary>
        ''' The key of the DataLayer data source that this object reads and writes.
        ''' </summary>
        <DefaultValue("")>
        Public Property DataSourceKey() As String = ""

#End Region

#Region " Properties "

        <Browsable(False)>
        Public ReadOnly Property CurrentDataTable() As DataTable
            Get
                Return _CurrentDataTable
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property Count() As Integer
            Get
                Return _CurrentDataTable.Rows.Count
            End Get
        End Property

        <Browsable(False)>
        Public Overrides ReadOnly Property CurrentRowIndex() As Integer
            Get
                Return _CurrentRowIndex
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property CurrentRow() As DataRow
            Get
                If _CurrentRowIndex < 0 OrElse _CurrentRowIndex >= Count Then Return Nothing
                Return _CurrentDataTable.Rows.Item(_CurrentRowIndex)
            End Get
        End Property

        ''' <summary>
        ''' The field's value in the current record (Nothing for a null or no record).
        ''' </summary>
        <Browsable(False)>
        Default Public Property Item(ByVal FieldName As String) As Object
            Get
                If CurrentRow Is Nothing OrElse CurrentRow.IsNull(FieldName) Then Return Nothing
                Return CurrentRow.Item(FieldName)
            End Get
            Set(ByVal value As Object)
                Dim WasDirty As Boolean = IsDirty
                If CurrentRow Is Nothing OrElse Object.Equals(Item(FieldName), value) Then Exit Property
                CurrentRow.Item(FieldName) = If(value, DBNull.Value)
                If Not WasDirty Then OnEditingStateChanged()
            End Set
        End Property

        ''' <summary>
        ''' True while a record is added or edited, or any record has unsaved changes.
        ''' </summary>
        <Browsable(False)>
        Public ReadOnly Property IsDirty() As Boolean
            Get
                Return EditingState <> BusinessEditingState.None OrElse _CurrentDataTable.GetChanges() IsNot Nothing
            End Get
        End Property

#End Region

#Region " Navigation "

        Public Function MoveFirst() As Boolean
            Return MoveAbsolute(0)
        End Function

        Public Function MovePrevious() As Boolean
            Return MoveAbsolute(_CurrentRowIndex - 1)
        End Function

        Public Function MoveNext() As Boolean
            Return MoveAbsolute(_CurrentRowIndex + 1)
        End Function

        Public Function MoveLast() As Boolean
            Return MoveAbsolute(Count - 1)
        End Function

        ''' <summary>
        ''' Makes the record at the index current; False, and no move, when there is none.
        ''' </summary>
        Public Function MoveAbsolute(ByVal Index As Integer) As Boolean
            If Index < 0 OrElse Index >= Count Then Return False
            _CurrentRowIndex = Index
            RefreshBoundControls()
            OnNavigated()
            Return True
        End Function

        Public Sub Navigate(ByVal Direction As BusinessNavigationDirection)
            Select Case Direction
                Case BusinessNavigationDirection.First : MoveFirst()
                Case BusinessNavigationDirection.Prior : MovePrevious()
                Case BusinessNavigationDirection.Next : MoveNext()
                Case BusinessNavigationDirection.Last : MoveLast()
                Case Else : RefreshBoundControls() : OnNavigated()
            End Select
        End Sub

        ''' <summary>
        ''' Makes the record with the key current; False when no record has it.
        ''' </summary>
        Public Function NavigateToPrimaryKey(ByVal ParamArray Values() As Object) As Boolean
            For Index As Integer = 0 To Count - 1
                If Object.Equals(Convert.ToString(_CurrentDataTable.Rows.Item(Index).Item(PrimaryKeyField)), Convert.ToString(Values(0))) Then Return MoveAbsolute(Index)
            Next
            Return False
        End Function

        Public Function GetPrimaryKeyValue() As PrimaryKeyValue
            Return New PrimaryKeyValue(Item(PrimaryKeyField))
        End Function

#End Region

#Region " Data "

        ''' <summary>
        ''' Replaces the records with those the query returns.
        ''' </summary>
        Public Sub FillDataTable(ByVal Query As QueryInformation)
            FillDataTable(DataLayer.BuildSelectCommand(DataSourceKey, Query))
        End Sub

        ''' <summary>
        ''' Replaces the records with those the SQL returns; values bind to @p0, @p1...
        ''' </summary>
        Public Sub FillDataTable(ByVal CommandText As String, ByVal ParamArray Values() As Object)
            FillDataTable(DataLayer.CreateCommand(DataSourceKey, CommandText, Values))
        End Sub

        Public Sub FillDataTable(ByVal Command As DbCommand)
            EnsureSchema()
            _CurrentDataTable.Clear()
            Using Reader As DbDataReader = Command.ExecuteReader()
                While Reader.Read()
                    Dim NewRow As DataRow = _CurrentDataTable.NewRow()
                    For Index As Integer = 0 To Reader.FieldCount - 1
                        Dim Column As DataColumn = EnsureColumn(Reader.GetName(Index), Reader.GetFieldType(Index))
                        If Not Reader.IsDBNull(Index) Then NewRow.Item(Column) = ConvertValue(Reader.GetValue(Index), Column.DataType)
                    Next
                    _CurrentDataTable.Rows.Add(NewRow)
                End While
            End Using
            AfterLoad()
        End Sub

        ''' <summary>
        ''' Takes the records of another business object.
        ''' </summary>
        Public Sub CopyDataFrom(ByVal Source As BusinessLayer, ByVal CopyType As BusinessCloneDataType)
            _CurrentDataTable = Source.CurrentDataTable.DefaultView.ToTable()
            AfterLoad()
        End Sub

#End Region

#Region " Editing "

        ''' <summary>
        ''' Adds a new record with default values and starts adding it.
        ''' </summary>
        Public Sub Add()
            Dim NewRow As DataRow
            EnsureSchema()
            NewRow = _CurrentDataTable.NewRow()
            For Each Column As DataColumn In _CurrentDataTable.Columns
                If Column.ColumnName = PrimaryKeyField Then Continue For
                If Column.DataType Is GetType(String) Then
                    NewRow.Item(Column) = ""
                ElseIf Column.DataType Is GetType(Date) Then
                    NewRow.Item(Column) = Date.Today
                ElseIf Column.DataType.IsValueType Then
                    NewRow.Item(Column) = Activator.CreateInstance(Column.DataType)
                End If
            Next
            _CurrentDataTable.Rows.Add(NewRow)
            _CurrentRowIndex = Count - 1
            SetEditingState(BusinessEditingState.Adding)
            OnNavigated()
        End Sub

        Public Sub Edit()
            If Count > 0 Then SetEditingState(BusinessEditingState.Editing)
        End Sub

        ''' <summary>
        ''' Deletes the current record from the table and the database.
        ''' </summary>
        Public Sub Delete()
            Dim Row As DataRow = CurrentRow
            If Row Is Nothing Then Exit Sub
            ' A record that was never saved is gone once deleted; any other is deleted from the
            ' database too.
            Row.Delete()
            If Row.RowState = DataRowState.Deleted Then
                DataLayer.SaveRow(DataSourceKey, TableSchema, TableName, PrimaryKeyField, Row)
                Row.AcceptChanges()
            End If
            _CurrentRowIndex = Math.Min(_CurrentRowIndex, Count - 1)
            SetEditingState(BusinessEditingState.None)
            OnNavigated()
        End Sub

        ''' <summary>
        ''' Writes every added, changed or deleted record to the database.
        ''' </summary>
        Public Function Save() As Boolean
            For Each Row As DataRow In _CurrentDataTable.Rows.Cast(Of DataRow).ToArray()
                If Row.RowState <> DataRowState.Unchanged Then DataLayer.SaveRow(DataSourceKey, TableSchema, TableName, PrimaryKeyField, Row)
            Next
            _CurrentDataTable.AcceptChanges()
            SetEditingState(BusinessEditingState.None)
            Return True
        End Function

        ''' <summary>
        ''' Throws away the changes since the last save or fill.
        ''' </summary>
        Public Sub Undo()
            _CurrentDataTable.RejectChanges()
            _CurrentRowIndex = Math.Min(_CurrentRowIndex, Count - 1)
            SetEditingState(BusinessEditingState.None)
            OnNavigated()
        End Sub

#End Region

#Region " Functions "

        Private Sub AfterLoad()
            _CurrentDataTable.AcceptChanges()
            _CurrentRowIndex = If(Count > 0, 0, -1)
            SetEditingState(BusinessEditingState.None)
            OnNavigated()
        End Sub

        ''' <summary>
        ''' Gives the table a column of the mapped type for each field, once.
        ''' </summary>
        Private Sub EnsureSchema()
            Dim Types As Dictionary(Of String, DbType) = FieldDbTypes
            If _CurrentDataTable.Columns.Count > 0 Then Exit Sub
            For Each Field As String In AllFieldsList
                EnsureColumn(Field, If(Types.ContainsKey(Field), ClrType(Types.Item(Field)), GetType(Object)))
            Next
        End Sub

        Private Function EnsureColumn(ByVal Name As String, ByVal DataType As Type) As DataColumn
            If _CurrentDataTable.Columns.Contains(Name) Then Return _CurrentDataTable.Columns.Item(Name)
            Return _CurrentDataTable.Columns.Add(Name, DataType)
        End Function

        Private Shared Function ConvertValue(ByVal Value As Object, ByVal DataType As Type) As Object
            If DataType Is GetType(Object) OrElse DataType.IsInstanceOfType(Value) Then Return Value
            If DataType Is GetType(Guid) Then Return New Guid(Value.ToString())
            Return Convert.ChangeType(Value, DataType)
        End Function

        Private Shared Function ClrType(ByVal FieldType As DbType) As Type
            Select Case FieldType
                Case DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.String, DbType.StringFixedLength : Return GetType(String)
                Case DbType.Boolean : Return GetType(Boolean)
                Case DbType.Byte : Return GetType(Byte)
                Case DbType.Int16 : Return GetType(Short)
                Case DbType.Int32 : Return GetType(Integer)
                Case DbType.Int64 : Return GetType(Long)
                Case DbType.Single : Return GetType(Single)
                Case DbType.Double : Return GetType(Double)
                Case DbType.Decimal, DbType.Currency : Return GetType(Decimal)
                Case DbType.Date, DbType.DateTime, DbType.DateTime2, DbType.Time : Return GetType(Date)
                Case DbType.Guid : Return GetType(Guid)
                Case DbType.Binary : Return GetType(Byte())
                Case Else : Return GetType(Object)
            End Select
        End Function

#End Region

    End Class

End Namespace
