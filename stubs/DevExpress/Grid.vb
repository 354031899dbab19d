' Stand-in for DevExpress (no registry serves it): a grid control whose GridView shows the rows of its DataSource in a DataGridView.
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Namespace DevExpress.Data
	Public Enum ColumnSortOrder
		None
		Ascending
		Descending
	End Enum
End Namespace

Namespace DevExpress.XtraGrid

	Public Enum FormatConditionEnum
		None
		Equal
	End Enum

	Public Class ViewOperationEventArgs
		Inherits EventArgs

		Public Sub New(view As BaseView)
			Me.View = view
		End Sub

		Public ReadOnly Property View As BaseView
	End Class

	Public Delegate Sub ViewOperationEventHandler(sender As Object, e As ViewOperationEventArgs)

	' Styles the rows whose Column value equals Value1.
	Public Class StyleFormatCondition
		Public Sub New(condition As FormatConditionEnum, column As GridColumn, tag As Object, value1 As Object)
			Me.Condition = condition : Me.Column = column : Me.Tag = tag : Me.Value1 = value1
		End Sub

		Public Property Condition As FormatConditionEnum
		Public Property Column As GridColumn
		Public Property Tag As Object
		Public Property Value1 As Object
		Public Property ApplyToRow As Boolean
		Public ReadOnly Property Appearance As New AppearanceObjectEx()
	End Class

	' Hosts the DataGridView that its MainView (a GridView made on first use) fills from DataSource:
	' a DataTable, DataView, IListSource or IList.
	Public Class GridControl
		Inherits Control

		''' <summary>
		''' The grid is always read-only, so OptionsBehavior.Editable, OptionsColumn.AllowEdit and a
		''' column's ColumnEdit never make a cell editable here. In DevExpress, cells are editable
		''' in place by default.
		''' </summary>
		Friend ReadOnly Grid As New DataGridView() With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
			.AllowUserToDeleteRows = False, .AllowUserToResizeRows = False, .MultiSelect = False,
			.SelectionMode = DataGridViewSelectionMode.FullRowSelect, .BackgroundColor = SystemColors.Window}
		Private _MainView As BaseView
		Private _DataSource As Object
		Private _BindingList As IBindingList
		Private _UpdateCount As Integer

		Public Event ViewRegistered As ViewOperationEventHandler

		Public Sub New()
			Controls.Add(Grid)
			Size = New Size(400, 200)
			AddHandler Grid.DoubleClick, Sub(s, e) OnDoubleClick(e)
			AddHandler Grid.KeyDown, Sub(s, e) OnKeyDown(e)
		End Sub

		Public Property MainView As BaseView
			Get
				If _MainView Is Nothing Then Me.MainView = CreateView("GridView")
				Return _MainView
			End Get
			Set(value As BaseView)
				If value Is _MainView Then Return
				If _MainView IsNot Nothing Then _MainView.GridControl = Nothing
				_MainView = value
				If value Is Nothing Then Return
				value.GridControl = Me
				RaiseEvent ViewRegistered(Me, New ViewOperationEventArgs(value))
				value.DataSourceChanged()
			End Set
		End Property

		Public Function CreateView(name As String) As BaseView
			' The name is ignored and a GridView is always made. In DevExpress, the name picks
			' which registered view type is created, such as a card view.
			Return New GridView()
		End Function

		Public Property DataSource As Object
			Get
				Return _DataSource
			End Get
			Set(value As Object)
				If _BindingList IsNot Nothing Then RemoveHandler _BindingList.ListChanged, AddressOf ListChanged
				_DataSource = value
				_BindingList = TryCast(DataList, IBindingList)
				If _BindingList IsNot Nothing Then AddHandler _BindingList.ListChanged, AddressOf ListChanged
				If _MainView IsNot Nothing Then _MainView.DataSourceChanged()
			End Set
		End Property

		Friend ReadOnly Property DataList As IList
			Get
				If TypeOf _DataSource Is DataTable Then Return DirectCast(_DataSource, DataTable).DefaultView
				If TypeOf _DataSource Is IListSource Then Return DirectCast(_DataSource, IListSource).GetList()
				Return TryCast(_DataSource, IList)
			End Get
		End Property

		Friend ReadOnly Property IsUpdating As Boolean
			Get
				Return _UpdateCount > 0
			End Get
		End Property

		Public Sub BeginUpdate()
			_UpdateCount += 1
		End Sub

		Public Sub EndUpdate()
			If _UpdateCount > 0 Then _UpdateCount -= 1
			ListChanged(Nothing, Nothing)
		End Sub

		Private Sub ListChanged(sender As Object, e As ListChangedEventArgs)
			If _MainView IsNot Nothing Then _MainView.RefreshData()
		End Sub
	End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Base

	Public Class FocusedRowChangedEventArgs
		Inherits EventArgs

		Public Sub New(prevFocusedRowHandle As Integer, focusedRowHandle As Integer)
			Me.PrevFocusedRowHandle = prevFocusedRowHandle : Me.FocusedRowHandle = focusedRowHandle
		End Sub

		Public ReadOnly Property PrevFocusedRowHandle As Integer
		Public ReadOnly Property FocusedRowHandle As Integer
	End Class

	Public Delegate Sub FocusedRowChangedEventHandler(sender As Object, e As FocusedRowChangedEventArgs)

	Public Class RowEventArgs
		Inherits EventArgs

		Public Sub New(rowHandle As Integer)
			Me.RowHandle = rowHandle
		End Sub

		Public ReadOnly Property RowHandle As Integer
	End Class

	Public Delegate Sub RowEventHandler(sender As Object, e As RowEventArgs)

	Public MustInherit Class BaseView
		Inherits Component

		Private _GridControl As GridControl

		Public Property GridControl As GridControl
			Get
				Return _GridControl
			End Get
			Set(value As GridControl)
				If value Is _GridControl Then Return
				Dim old As GridControl = _GridControl
				_GridControl = value
				OnGridControlChanged(old)
			End Set
		End Property

		Protected MustOverride Sub OnGridControlChanged(old As GridControl)
		Public MustOverride Sub RefreshData()
		Friend MustOverride Sub DataSourceChanged()
	End Class

	Public MustInherit Class ColumnView
		Inherits BaseView

		Public Event FocusedRowChanged As FocusedRowChangedEventHandler

		Protected Sub OnFocusedRowChanged(e As FocusedRowChangedEventArgs)
			RaiseEvent FocusedRowChanged(Me, e)
		End Sub
	End Class

End Namespace

Namespace DevExpress.XtraGrid.Columns

	Public Class OptionsColumn
		Public Property AllowEdit As Boolean = True
		Public Property AllowFocus As Boolean = True
		Public Property AllowMove As Boolean = True
		Public Property AllowSize As Boolean = True
		Public Property AllowSort As DefaultBoolean = DefaultBoolean.Default
		Public Property FixedWidth As Boolean
	End Class

	' A column of a GridView. Changes other than Visible/VisibleIndex show at the view's next refresh
	' (EndUpdate, EndDataUpdate, RefreshData or a new DataSource).
	Public Class GridColumn
		Inherits Component

		Friend View As GridView
		Friend _VisibleIndex As Integer = -1

		Public ReadOnly Property OptionsColumn As New OptionsColumn()
		Public Property Name As String = ""
		Public Property FieldName As String = ""
		Public Property Caption As String = ""
		Public Property Width As Integer = 75
		''' <summary>
		''' Setting SortOrder reorders nothing until the view's next refresh. DevExpress re-sorts
		''' the view as soon as this property changes.
		''' </summary>
		Public Property SortOrder As ColumnSortOrder
		Public Property ColumnEdit As RepositoryItem
		Public Property GroupIndex As Integer = -1

		' The position among the shown columns; -1 hides the column.
		Public Property VisibleIndex As Integer
			Get
				Return _VisibleIndex
			End Get
			Set(value As Integer)
				If View Is Nothing Then _VisibleIndex = Math.Max(-1, value) Else View.MoveColumn(Me, value)
			End Set
		End Property

		Public Property Visible As Boolean
			Get
				Return _VisibleIndex >= 0
			End Get
			Set(value As Boolean)
				If value <> Visible Then VisibleIndex = If(value, Integer.MaxValue, -1)
			End Set
		End Property

		' Groups the view's rows by this column, after any grouping already there.
		Public Sub Group()
			Dim last As Integer = -1
			If View IsNot Nothing Then
				For Each c As GridColumn In View.Columns
					If c IsNot Me Then last = Math.Max(last, c.GroupIndex)
				Next
			End If
			GroupIndex = last + 1
			If View IsNot Nothing Then View.RefreshData()
		End Sub
	End Class

	Public Class GridColumnCollection
		Inherits Collection(Of GridColumn)

		Private ReadOnly _View As GridView

		Public Sub New(view As GridView)
			_View = view
		End Sub

		Public Function ColumnByName(name As String) As GridColumn
			Return Me.FirstOrDefault(Function(c) c.Name = name)
		End Function

		Public Function ColumnByFieldName(fieldName As String) As GridColumn
			Return Me.FirstOrDefault(Function(c) c.FieldName = fieldName)
		End Function

		' Makes a hidden column at index (at the end when out of range).
		Public Overloads Function Insert(index As Integer) As GridColumn
			Dim column As New GridColumn()
			Insert(If(index < 0 OrElse index > Count, Count, index), column)
			Return column
		End Function

		Protected Overrides Sub InsertItem(index As Integer, item As GridColumn)
			MyBase.InsertItem(index, item)
			item.View = _View
			_View.MoveColumn(item, item._VisibleIndex)
		End Sub

		Protected Overrides Sub RemoveItem(index As Integer)
			Me(index).View = Nothing
			MyBase.RemoveItem(index)
			_View.MoveColumn(Nothing, -1)
		End Sub

		Protected Overrides Sub ClearItems()
			For Each c As GridColumn In Me
				c.View = Nothing
			Next
			MyBase.ClearItems()
			_View.RefreshData()
		End Sub
	End Class

	Public Class GridColumnSortInfoCollection
		Inherits Collection(Of GridColumn)

		Public Overloads Sub Add(column As GridColumn, sortOrder As ColumnSortOrder)
			column.SortOrder = sortOrder
			If Not Contains(column) Then Add(column)
		End Sub
	End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

	Public Enum DrawFocusRectStyle
		None
		CellFocus
		RowFocus
	End Enum

	Public Class GridOptionsView
		Public Property EnableAppearanceEvenRow As Boolean
		Public Property EnableAppearanceOddRow As Boolean
		''' <summary>
		''' ShowGroupPanel is stored but no group panel is ever drawn, so users cannot drag columns
		''' there to group by them. DevExpress shows that panel above the rows by default.
		''' </summary>
		Public Property ShowGroupPanel As Boolean = True
		Public Property ShowHorizontalLines As DefaultBoolean = DefaultBoolean.Default
		Public Property ShowIndicator As Boolean = True
	End Class

	Public Class GridOptionsBehavior
		Public Property AutoExpandAllGroups As Boolean
		Public Property Editable As Boolean = True
	End Class

	Public Class GridOptionsCustomization
		''' <summary>
		''' This option, like those in GridOptionsMenu, is stored only. This stub offers no
		''' filtering UI and no column, footer or group-panel menus, which DevExpress provides when
		''' they are enabled.
		''' </summary>
		Public Property AllowFilter As Boolean = True
	End Class

	Public Class GridOptionsMenu
		Public Property EnableColumnMenu As Boolean = True
		Public Property EnableFooterMenu As Boolean = True
		Public Property EnableGroupPanelMenu As Boolean = True
	End Class

	Public Class GridViewAppearances
		Public ReadOnly Property EvenRow As New AppearanceObject()
		Public ReadOnly Property OddRow As New AppearanceObject()
	End Class

	' Shows the rows in the visible columns, sorted, grouped by the first grouped column (group rows
	' have handles -1, -2, ...) and styled. A data row's handle is its index in the data list.
	Public Class GridView
		Inherits ColumnView

		Private Const InvalidRowHandle As Integer = Integer.MinValue
		Private ReadOnly _Visual As New List(Of Integer)
		Private ReadOnly _Groups As New List(Of String)
		Private ReadOnly _Expanded As New Dictionary(Of String, Boolean)
		Private _Focused As Integer = InvalidRowHandle
		Private _ResetFocus As Boolean
		Private _UpdateCount As Integer
		Private _Syncing As Boolean
		Private _GroupFont As Font

		Public Event GroupRowExpanded As RowEventHandler

		Public Sub New()
			Columns = New GridColumnCollection(Me)
		End Sub

		Public ReadOnly Property Columns As GridColumnCollection
		Public ReadOnly Property FormatConditions As New Collection(Of StyleFormatCondition)()
		Public ReadOnly Property SortInfo As New GridColumnSortInfoCollection()
		Public ReadOnly Property Appearance As New GridViewAppearances()
		Public ReadOnly Property OptionsView As New GridOptionsView()
		Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior()
		Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization()
		Public ReadOnly Property OptionsMenu As New GridOptionsMenu()
		''' <summary>
		''' FocusRectStyle, LevelIndent and Images are never read here. The focus always shows as a
		''' whole selected row, and group rows get no image or extra indent. DevExpress draws focus
		''' by FocusRectStyle and indents group levels by LevelIndent.
		''' </summary>
		Public Property FocusRectStyle As DrawFocusRectStyle = DrawFocusRectStyle.CellFocus
		Public Property GroupFormat As String = "{0}: [#image]{1} {2}"
		Public Property GroupRowHeight As Integer
		Public Property LevelIndent As Integer
		Public Property Images As Object

		Public Property FocusedRowHandle As Integer
			Get
				Return _Focused
			End Get
			Set(value As Integer)
				If _Visual.Contains(value) Then SetFocus(value)
			End Set
		End Property

		''' <summary>
		''' At most one row, the focused one, counts as selected, because this view has no multi-row
		''' selection. DevExpress can report several rows when multiple selection is enabled.
		''' </summary>
		Public ReadOnly Property SelectedRowsCount As Integer
			Get
				Return If(_Visual.Contains(_Focused), 1, 0)
			End Get
		End Property

		Public Function GetSelectedRows() As Integer()
			Return If(SelectedRowsCount > 0, New Integer() {_Focused}, New Integer() {})
		End Function

		''' <summary>
		''' A data row's handle is its index in the data list, so GetRow reads the list directly and
		''' sorting never changes a handle. In DevExpress, data row handles follow the sorted view
		''' order, and GetDataSourceRowIndex maps a handle back to the list index.
		''' </summary>
		Public Function GetRow(rowHandle As Integer) As Object
			Dim list As IList = If(GridControl Is Nothing, Nothing, GridControl.DataList)
			Return If(list IsNot Nothing AndAlso rowHandle >= 0 AndAlso rowHandle < list.Count, list(rowHandle), Nothing)
		End Function

		Public Function IsGroupRow(rowHandle As Integer) As Boolean
			Return rowHandle < 0 AndAlso rowHandle <> InvalidRowHandle
		End Function

		Public Sub ExpandGroupRow(rowHandle As Integer)
			If Not IsGroupRow(rowHandle) OrElse -rowHandle > _Groups.Count OrElse IsExpanded(_Groups(-rowHandle - 1)) Then Return
			_Expanded(_Groups(-rowHandle - 1)) = True
			RefreshData()
			RaiseEvent GroupRowExpanded(Me, New RowEventArgs(rowHandle))
		End Sub

		Public Sub ClearGrouping()
			For Each c As GridColumn In Columns
				c.GroupIndex = -1
			Next
			RefreshData()
		End Sub

		Public Sub MoveNext()
			Dim i As Integer = _Visual.IndexOf(_Focused)
			If i >= 0 AndAlso i < _Visual.Count - 1 Then SetFocus(_Visual(i + 1))
		End Sub

		Public Sub MovePrev()
			Dim i As Integer = _Visual.IndexOf(_Focused)
			If i > 0 Then SetFocus(_Visual(i - 1))
		End Sub

		' The row's position among the shown rows, -1 when it is not shown.
		Public Function GetVisibleIndex(rowHandle As Integer) As Integer
			Return _Visual.IndexOf(rowHandle)
		End Function

		Public Function GetRowExpanded(rowHandle As Integer) As Boolean
			Return IsGroupRow(rowHandle) AndAlso -rowHandle <= _Groups.Count AndAlso IsExpanded(_Groups(-rowHandle - 1))
		End Function

		Public Sub MakeRowVisible(rowHandle As Integer, invalidate As Boolean)
			Dim i As Integer = _Visual.IndexOf(rowHandle)
			Try
				If i >= 0 AndAlso Not GridControl.Grid.Rows(i).Displayed Then GridControl.Grid.FirstDisplayedScrollingRowIndex = i
			Catch ex As Exception
			End Try
		End Sub

		Public Sub BeginDataUpdate()
			_UpdateCount += 1
		End Sub

		Public Sub EndDataUpdate()
			If _UpdateCount > 0 Then _UpdateCount -= 1
			RefreshData()
		End Sub

		' Puts column at position index among the shown columns (-1 hides it) and renumbers them.
		Friend Sub MoveColumn(column As GridColumn, index As Integer)
			Dim shown As List(Of GridColumn) = Columns.Where(Function(c) c IsNot column AndAlso c._VisibleIndex >= 0).OrderBy(Function(c) c._VisibleIndex).ToList()
			If column IsNot Nothing Then
				column._VisibleIndex = -1
				If index >= 0 Then shown.Insert(Math.Min(index, shown.Count), column)
			End If
			For i As Integer = 0 To shown.Count - 1
				shown(i)._VisibleIndex = i
			Next
			RefreshData()
		End Sub

		Friend Overrides Sub DataSourceChanged()
			_ResetFocus = True
			_Expanded.Clear()
			RefreshData()
		End Sub

		Protected Overrides Sub OnGridControlChanged(old As GridControl)
			If old IsNot Nothing Then
				RemoveHandler old.Grid.CurrentCellChanged, AddressOf GridCurrentCellChanged
				RemoveHandler old.Grid.ColumnHeaderMouseClick, AddressOf GridHeaderClick
			End If
			If GridControl Is Nothing Then Return
			AddHandler GridControl.Grid.CurrentCellChanged, AddressOf GridCurrentCellChanged
			AddHandler GridControl.Grid.ColumnHeaderMouseClick, AddressOf GridHeaderClick
		End Sub

		Private Function IsExpanded(key As String) As Boolean
			Dim value As Boolean
			Return If(_Expanded.TryGetValue(key, value), value, OptionsBehavior.AutoExpandAllGroups)
		End Function

		Public Overrides Sub RefreshData()
			If GridControl Is Nothing OrElse _UpdateCount > 0 OrElse GridControl.IsUpdating Then Return
			Dim grid As DataGridView = GridControl.Grid
			Dim list As IList = GridControl.DataList
			' Only the column with the lowest GroupIndex forms groups. Any other grouped column is
			' hidden from the shown columns and orders rows only if it also has a SortOrder, so
			' groups never nest. DevExpress adds one nested group level per grouped column.
			Dim groupColumn As GridColumn = Columns.Where(Function(c) c.GroupIndex >= 0).OrderBy(Function(c) c.GroupIndex).FirstOrDefault()
			Dim shown As List(Of GridColumn) = Columns.Where(Function(c) c.Visible AndAlso c.GroupIndex < 0).OrderBy(Function(c) c._VisibleIndex).ToList()
			' Row order: the group column, then the sorted columns; equal rows keep their list order.
			Dim keys As New List(Of GridColumn)
			If groupColumn IsNot Nothing Then keys.Add(groupColumn)
			keys.AddRange(SortInfo.Concat(Columns).Where(Function(c) c.SortOrder <> ColumnSortOrder.None AndAlso c IsNot groupColumn).Distinct())
			Dim order As List(Of Integer) = Enumerable.Range(0, If(list Is Nothing, 0, list.Count)).ToList()
			order.Sort(Function(a, b)
						   For Each k As GridColumn In keys
							   Dim r As Integer = CompareValues(CellValue(list(a), k.FieldName), CellValue(list(b), k.FieldName))
							   If r <> 0 Then Return If(k.SortOrder = ColumnSortOrder.Descending, -r, r)
						   Next
						   Return a.CompareTo(b)
					   End Function)
			_Visual.Clear()
			_Groups.Clear()
			For Each h As Integer In order
				If groupColumn IsNot Nothing Then
					Dim key As String = Convert.ToString(CellValue(list(h), groupColumn.FieldName))
					If _Groups.Count = 0 OrElse key <> _Groups(_Groups.Count - 1) Then
						_Groups.Add(key)
						_Visual.Add(-_Groups.Count)
					End If
					If Not IsExpanded(key) Then Continue For
				End If
				_Visual.Add(h)
			Next

			_Syncing = True
			Try
				grid.Rows.Clear()
				grid.Columns.Clear()
				grid.RowHeadersVisible = OptionsView.ShowIndicator
				grid.CellBorderStyle = If(OptionsView.ShowHorizontalLines = DefaultBoolean.False, DataGridViewCellBorderStyle.SingleVertical, DataGridViewCellBorderStyle.Single)
				Dim textColumn As Integer = -1
				For Each c As GridColumn In shown
					Dim isImage As Boolean = TypeOf c.ColumnEdit Is RepositoryItemPictureEdit
					Dim dc As DataGridViewColumn = If(isImage, New DataGridViewImageColumn() With {.ImageLayout = DataGridViewImageCellLayout.Zoom}, New DataGridViewTextBoxColumn())
					dc.HeaderText = c.Caption
					dc.Width = Math.Max(c.Width, dc.MinimumWidth)
					dc.Resizable = If(c.OptionsColumn.AllowSize, DataGridViewTriState.True, DataGridViewTriState.False)
					dc.SortMode = DataGridViewColumnSortMode.Programmatic
					dc.Tag = c
					If isImage Then dc.DefaultCellStyle.NullValue = Nothing Else If textColumn < 0 Then textColumn = grid.Columns.Count
					grid.Columns.Add(dc)
					If c.SortOrder <> ColumnSortOrder.None Then dc.HeaderCell.SortGlyphDirection = If(c.SortOrder = ColumnSortOrder.Ascending, SortOrder.Ascending, SortOrder.Descending)
				Next
				Dim dataIndex As Integer = 0
				For Each h As Integer In _Visual
					Dim row As DataGridViewRow = grid.Rows(grid.Rows.Add())
					row.Tag = h
					If h < 0 Then
						If _GroupFont Is Nothing Then _GroupFont = New Font(grid.Font, FontStyle.Bold)
						If textColumn >= 0 Then row.Cells(textColumn).Value = String.Format(GroupFormat.Replace("[#image]", ""), groupColumn.Caption, _Groups(-h - 1), "").Trim()
						row.DefaultCellStyle.Font = _GroupFont
						row.DefaultCellStyle.BackColor = SystemColors.Control
						If GroupRowHeight > 0 Then row.Height = GroupRowHeight
						Continue For
					End If
					For i As Integer = 0 To shown.Count - 1
						Dim v As Object = CellValue(list(h), shown(i).FieldName)
						row.Cells(i).Value = If(TypeOf v Is DBNull, Nothing, v)
					Next
					If OptionsView.EnableAppearanceEvenRow AndAlso dataIndex Mod 2 = 0 Then ApplyAppearance(row, Appearance.EvenRow)
					If OptionsView.EnableAppearanceOddRow AndAlso dataIndex Mod 2 = 1 Then ApplyAppearance(row, Appearance.OddRow)
					For Each f As StyleFormatCondition In FormatConditions
						If f.Column IsNot Nothing AndAlso f.Condition = FormatConditionEnum.Equal AndAlso SameValue(CellValue(list(h), f.Column.FieldName), f.Value1) Then ApplyAppearance(row, f.Appearance)
					Next
					dataIndex += 1
				Next
			Finally
				_Syncing = False
			End Try
			' A new data source focuses its first row and always reports it.
			If _ResetFocus Then _Focused = InvalidRowHandle
			_ResetFocus = False
			SetFocus(If(_Visual.Contains(_Focused), _Focused, If(_Visual.Count > 0, _Visual(0), InvalidRowHandle)))
		End Sub

		Private Sub SetFocus(rowHandle As Integer)
			Dim previous As Integer = _Focused
			_Focused = rowHandle
			Dim i As Integer = _Visual.IndexOf(rowHandle)
			_Syncing = True
			Try
				Dim grid As DataGridView = GridControl.Grid
				grid.CurrentCell = If(i >= 0 AndAlso i < grid.Rows.Count AndAlso grid.Columns.Count > 0, grid.Rows(i).Cells(0), Nothing)
			Catch ex As Exception
			Finally
				_Syncing = False
			End Try
			If previous <> rowHandle Then OnFocusedRowChanged(New FocusedRowChangedEventArgs(previous, rowHandle))
		End Sub

		Private Sub GridCurrentCellChanged(sender As Object, e As EventArgs)
			Dim row As DataGridViewRow = GridControl.Grid.CurrentRow
			If _Syncing OrElse row Is Nothing OrElse row.Tag Is Nothing OrElse CInt(row.Tag) = _Focused Then Return
			Dim h As Integer = CInt(row.Tag)
			' Reported once the grid has finished moving, so handlers may move the focus again.
			If GridControl.IsHandleCreated Then GridControl.BeginInvoke(New Action(Sub() SetFocus(h))) Else SetFocus(h)
		End Sub

		Private Sub GridHeaderClick(sender As Object, e As DataGridViewCellMouseEventArgs)
			Dim column As GridColumn = TryCast(GridControl.Grid.Columns(e.ColumnIndex).Tag, GridColumn)
			If column Is Nothing OrElse column.OptionsColumn.AllowSort = DefaultBoolean.False Then Return
			Dim order As ColumnSortOrder = If(column.SortOrder = ColumnSortOrder.Ascending, ColumnSortOrder.Descending, ColumnSortOrder.Ascending)
			For Each c As GridColumn In Columns
				c.SortOrder = ColumnSortOrder.None
			Next
			SortInfo.Clear()
			SortInfo.Add(column, order)
			RefreshData()
		End Sub

		Private Shared Sub ApplyAppearance(row As DataGridViewRow, appearance As AppearanceObject)
			If Not appearance.BackColor.IsEmpty Then row.DefaultCellStyle.BackColor = appearance.BackColor
			If Not appearance.ForeColor.IsEmpty Then row.DefaultCellStyle.ForeColor = appearance.ForeColor
			If appearance.HasFont Then row.DefaultCellStyle.Font = appearance.Font
		End Sub

		Private Shared Function CellValue(row As Object, fieldName As String) As Object
			Dim dataRow As DataRowView = TryCast(row, DataRowView)
			If dataRow IsNot Nothing Then Return If(dataRow.Row.Table.Columns.Contains(fieldName), dataRow(fieldName), Nothing)
			Dim prop As PropertyDescriptor = If(row Is Nothing, Nothing, TypeDescriptor.GetProperties(row).Find(fieldName, True))
			Return If(prop Is Nothing, Nothing, prop.GetValue(row))
		End Function

		Private Shared Function IsNull(value As Object) As Boolean
			Return value Is Nothing OrElse TypeOf value Is DBNull
		End Function

		Private Shared Function SameValue(a As Object, b As Object) As Boolean
			If IsNull(a) OrElse IsNull(b) Then Return IsNull(a) = IsNull(b)
			Return a.Equals(b) OrElse Convert.ToString(a) = Convert.ToString(b)
		End Function

		Private Shared Function CompareValues(a As Object, b As Object) As Integer
			If IsNull(a) OrElse IsNull(b) Then Return If(IsNull(a), 0, 1) - If(IsNull(b), 0, 1)
			Try
				Return Comparer.Default.Compare(a, b)
			Catch ex As ArgumentException
				Return String.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.CurrentCulture)
			End Try
		End Function
	End Class

End Namespace
