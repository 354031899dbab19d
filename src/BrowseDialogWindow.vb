' Runs a search-and-pick dialog. It builds search field controls from a BrowseDialog's settings,
' turns the filled-in fields into where statements, fills a private business object of the
' caller's type, and lists the rows in a grid. The constructor lays out the form once, in a fixed
' order, from the settings and from values saved in the registry. ExecuteSearch then drives
' Search, which runs the query, and LoadBrowseResults, which builds the grid table. The visible
' search fields, their order and each field's search style live in _AdjustedSearchFields, and each
' search control's Tag indexes into it. OK copies the private object's rows into the caller's
' business object.
Imports VelmeNex.StrataFrame.Business
Imports System.Text.RegularExpressions
Imports DevExpress.Utils
Imports VelmeNex.StrataFrame.UI.Windows.Forms
Imports DevExpress.XtraEditors
Imports System.Globalization
Imports DevExpress.XtraBars
Imports VelmeNex.StrataFrame.Tools
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Data

Public Class BrowseDialogWindow : Inherits StandardForm


	''' --- Events
	''' 
	''' <summary>Raised as each new row is being populated into the results list</summary>
	''' <remarks>This will be a result of the browse dialog search function (Search())</remarks>
	Public Event RowPopulating(ByVal e As RowPopulatingEventArgs)

	''' --- Declarations
	''' 
	Private Const _Spacer As Int32 = 10
	''' <summary>
	''' Width of each advanced-option combo; ShowAdvancedOptions shifts fields right by this plus
	''' _Spacer.
	''' </summary>
	Private Const _ComboWidth As Int32 = 100
	Private Const _ComboDropDownWidth As Int32 = 175
	Private _BrowseDialog As BrowseDialog
	Private _Labels As New List(Of Label)
	Private _Controls As New List(Of Control)
	Private _Activated As Boolean = False
	''' <summary>
	''' Last key released in any search field; it starts as End so no Tab wrap is pending until a
	''' real key is seen.
	''' </summary>
	Private _LastKey As KeyEventArgs = New KeyEventArgs(Keys.End)
	''' <summary>
	''' Index of the search control that tmFocus_Tick focuses; HandleLostFocus sets it to 0 to wrap
	''' back to the first field.
	''' </summary>
	Private _FocusIndex As Int32 = 0
	''' <summary>
	''' Maps a search control to its advanced-option combo; only fields with AllowAdvanced have an
	''' entry.
	''' </summary>
	Private _OptionCombos As New Dictionary(Of Control, ComboBox)
	''' <summary>
	''' Private instance of the caller's business object type, filled by Search and read row by row
	''' when loading results; the caller's object is written only on OK.
	''' </summary>
	Private _BusinessObject As BusinessLayer
	Private _ListSorter As New ListViewColumnSorter(SortOrder.Ascending, 0)
	Private _DefaultSortDirection As SortOrder = SortOrder.None
	Private _DefaultSortColumn As Int32 = 0
	Private _SearchStopWatch As Stopwatch
	Private _LastFocusObject As Control = Nothing
	Private _SelectedPrimaryKey As Object = Nothing
	Private _InfoPanel As BrowseDialogInformationPanel
	''' <summary>
	''' Working copy of the search fields: visible ones in display order first, then hidden ones.
	''' Search control Tags and advanced combo Tags index into this collection.
	''' </summary>
	Private _AdjustedSearchFields As New SearchFieldCollection
	''' <summary>
	''' Set when results are hidden on load; LoadBrowseResults then toggles every grid column's
	''' visibility once and clears the flag.
	''' </summary>
	Private _ValidateGridColumns As Boolean = False
	Friend WithEvents _IconColumnItem As New RepositoryItemPictureEdit
	''' <summary>
	''' When True, the Shown handler starts tmAutoSearch so a search runs without user input.
	''' </summary>
	Private _PopulateOnShow As Boolean = False
	''' <summary>
	''' Value found by HasData for the control being examined; BuildWhereElement consumes it, so the
	''' two must be called back to back for the same control.
	''' </summary>
	Private _CurrentValue As Object = Nothing
	''' <summary>
	''' Initial selected values for enum combos, applied on first activation rather than when the
	''' combos are created.
	''' </summary>
	Private _InitialComboItems As New Dictionary(Of ComboBox, Int32)
	Friend WithEvents lvResults As New EnhancedList
	Friend WithEvents tscSearchFields As New BrowseDialogSearchFieldsContainer(Me)


	''' <summary>Gets the PrimaryKeyValue of the currently selected row in the results list</summary>
	''' <value>A PrimaryKeyValue object otherwise nothing</value>
	''' <remarks>This will be a null value if the results list doesn't have any records</remarks>
	Public ReadOnly Property SelectedPrimaryKey() As Object
		Get
			' Holds the PrimaryKeyValue taken from the grid's ColTag for the selected row; it is
			' reset to Nothing on each load and whenever the cast fails.
			Return _SelectedPrimaryKey
		End Get
	End Property


	''' --- Event Handlers
	''' 
	Private Sub cmdClear_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cmdClear.ItemClick
		ClearControls()
	End Sub

	Private Sub cmdSearch_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cmdSearch.ItemClick
		ExecuteSearch()
	End Sub

	Private Sub BrowseDialogWindow_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		' The wait window lives as long as the form and is released only here.
		MyWaitWindow.Dispose()
	End Sub

	Private Sub BrowseDialogWindow_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
		' The search is started from the timer tick rather than here, so it runs after the Shown
		' handler has returned.
		If _PopulateOnShow Then tmAutoSearch.Enabled = True
	End Sub

	Private Sub tmAutoSearch_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmAutoSearch.Tick
		' Disabled first so each enable gives a single tick.
		tmAutoSearch.Enabled = False
		ExecuteSearch()
	End Sub

	Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
	End Sub

	Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
		CopyDataAndCloseForm()
	End Sub

	Public Sub New(ByVal BrowseDialogSettings As BrowseDialog, ByVal PopulateOnShow As Boolean)
		MyBase.New()

		_BrowseDialog = BrowseDialogSettings
		_PopulateOnShow = PopulateOnShow

		' Checked before InitializeComponent, so a missing target object fails before any control
		' is built.
		If _BrowseDialog.BusinessObjectToPopulate Is Nothing Then Throw New Exception("The BusinessObjectToPopulate property must be set before the browse form can be executed.")

		Me.InitializeComponent()
		' The registry key must be set before CreateAdjustedSearchFieldsCollection and
		' SetFormDimensions read saved values from it.
		Me.BrowseRegistry.RegistryKey = _BrowseDialog.RegistryKey
		Me.RegistryRepositoryKey = _BrowseDialog.RegistryKey

		' A missing layout is replaced with defaults, since every layout step below reads
		' FormLayout.
		If BrowseDialogSettings.FormLayout Is Nothing Then
			BrowseDialogSettings.FormLayout = New BrowseDialogLayoutSettings()
		End If

		' Creates a fresh instance of the target object's type, so searches do not touch the
		' caller's data until CopyDataAndCloseForm copies it over.
		_BusinessObject = CType(Activator.CreateInstance(_BrowseDialog.BusinessObjectToPopulate.GetType), BusinessLayer)
		chkAdvanced.Visible = _BrowseDialog.AdvancedOptions
		' Must run before AddSearchFields, which builds controls from _AdjustedSearchFields.
		CreateAdjustedSearchFieldsCollection()

		' Order matters: AddSearchFields fills _Controls, which SetGroupBoxDimensions and
		' SetTextBoxTabStops then read, and DisableTabStops clears every tab stop before
		' SetTextBoxTabStops turns the search fields and buttons back on.
		Me.SetFormDimensions()
		Me.SetFormHeader()
		Me.AddBrowseResultsList()
		Me.AddInformationPanel()
		Me.AddSearchFields()
		Me.SetGroupBoxDimensions()
		Me.SetToolbarAndAutoHideOptions()
		Me.DisableTabStops(Me)
		Me.SetTextBoxTabStops()
	End Sub

	Private Sub CopyAdjustFieldsFrom(ByVal AdjustedFields As SearchFieldCollection)
		' Replaces the working fields with clones of the given collection, keeping its order and
		' visibility.
		_AdjustedSearchFields.Clear()

		For Idx As Int32 = 0 To AdjustedFields.Count - 1
			_AdjustedSearchFields.Add(AdjustedFields(Idx).Clone)
		Next
	End Sub

	Private Sub CreateAdjustedSearchFieldsCollection()
		' Reads the field names saved by SaveFormLayout; an empty array means nothing was saved.
		Dim SaveFieldsArray() As String = BrowseRegistry.ReadStringArray(ControlConstants.REG_Browse_SearchFields, New String() {})

		_AdjustedSearchFields.Clear()
		' With nothing saved, every configured field is cloned in its configured order, keeping
		' its own Visible setting.
		If SaveFieldsArray.Length = 0 Then
			For Idx As Int32 = 0 To _BrowseDialog.SearchFields.Count - 1
				_AdjustedSearchFields.Add(_BrowseDialog.SearchFields(Idx).Clone)
			Next
		Else
			' Saved names come first, in saved order, and are forced visible. A name that no
			' longer matches a configured field makes the lookup or clone throw, and the empty
			' Catch drops it.
			For Each SaveField As String In SaveFieldsArray
				Try
					Dim SF As SearchFieldItem

					SF = _BrowseDialog.SearchFields.Item(SaveField).Clone
					SF.Visible = True
					_AdjustedSearchFields.Add(SF)
				Catch ex As Exception
				End Try
			Next

			' Configured fields not named in the saved list are appended hidden; for example
			' fields A, B, C with saved {"C","A"} give C and A visible, then B hidden.
			For Idx As Int32 = 0 To _BrowseDialog.SearchFields.Count - 1
				If Not _AdjustedSearchFields.Contains(_BrowseDialog.SearchFields(Idx).FieldName) Then
					Dim SF As SearchFieldItem

					SF = _BrowseDialog.SearchFields(Idx).Clone
					SF.Visible = False
					_AdjustedSearchFields.Add(SF)
				End If
			Next
		End If
	End Sub


	Private Sub CopyDataAndCloseForm()
		' OK is enabled only when the last search returned rows, so this does nothing on an empty
		' result.
		If cmdOK.Enabled Then
			' Clears the caller's object and fills it from the private object's default view,
			' which holds the loaded search results.
			_BrowseDialog.BusinessObjectToPopulate.CopyDataFrom(_BusinessObject, BusinessCloneDataType.ClearAndFillFromDefaultView)
			Me.DialogResult = System.Windows.Forms.DialogResult.OK
		End If
	End Sub

	''' <summary>Notifies the information panel that the currently selected row has changed</summary>
	Private Sub NotifyInformationPanel()
		' Without an information panel nothing is navigated or raised.
		If _InfoPanel Is Nothing Then Exit Sub

		' With no selection the event is still raised, carrying the business object on whatever
		' row it is on.
		If _SelectedPrimaryKey IsNot Nothing Then
			_BusinessObject.NavigateToPrimaryKey(CType(_SelectedPrimaryKey, PrimaryKeyValue).GetValues)
		End If
		_InfoPanel.RaiseRowChangedEvent(New BrowseDialogRowChangedEventArgs(_BusinessObject))
	End Sub

	Private Sub SetLedgerColors(ByVal ManageDrawingState As Boolean)
		' Alternating row colours are set only when ledger-card view is requested; otherwise the
		' grid keeps its own appearance.
		If _BrowseDialog.ViewResultsAsLedgerCard Then
			Me.lvResults.InternalGridView.Appearance.EvenRow.BackColor = _BrowseDialog.LedgerCardColor1
			Me.lvResults.InternalGridView.Appearance.OddRow.BackColor = _BrowseDialog.LedgerCardColor2
			Me.lvResults.InternalGridView.OptionsView.EnableAppearanceEvenRow = True
			Me.lvResults.InternalGridView.OptionsView.EnableAppearanceOddRow = True
		End If
	End Sub

	Public Sub LoadBrowseResults()
		Dim SearchCompleted As String = ""

		' Also sets the grid columns' FieldNames to Col0, Col1 and so on, which the rows built
		' below rely on.
		Dim DS As DataTable = CreateDataSource()

		cmdOK.Enabled = _BusinessObject.Count > 0

		lvResults.BeginUpdate()
		' The old selection is dropped because the grid is about to get a new data source.
		_SelectedPrimaryKey = Nothing
		If _BusinessObject.Count > 0 Then
			Dim DR As DataRow

			' CreateDataRowItem reads the business object's current row, so the MoveFirst/MoveNext
			' position decides which record each grid row shows; MoveNext returns False after the
			' last row, ending the loop.
			_BusinessObject.MoveFirst()
			Do
				DR = CreateDataRowItem(DS)
				' Replaces the plain key value that CreateDataRowItem stored in ColTag with a
				' PrimaryKeyValue, which lvResults_SelectedRowChanged casts back and
				' NotifyInformationPanel navigates to.
				DR.Item("ColTag") = _BusinessObject.GetPrimaryKeyValue
				DS.Rows.Add(DR)
			Loop While _BusinessObject.MoveNext()
		End If

		' Runs once, only after the results were hidden on load; each column is hidden and shown
		' again.
		If _ValidateGridColumns Then
			_ValidateGridColumns = False
			For Idx As Int32 = 0 To lvResults.InternalGridView.Columns.Count - 1
				lvResults.InternalGridView.Columns(Idx).Visible = False
				lvResults.InternalGridView.Columns(Idx).Visible = True
			Next
		End If

		' The image column is added after CreateDataSource removed it, so it stays first
		' (VisibleIndex 0) without shifting the ColN numbering.
		If _BrowseDialog.BrowseResultsImageList IsNot Nothing Then AddImageColumn()

		lvResults.DataSource = DS
		SetLedgerColors(False)

		' "n0" groups thousands without decimals; for example 1234 rows give "1,234 results found
		' in ..." under a culture using commas, while exactly 1 row uses the singular "result".
		SearchCompleted = _BusinessObject.Count.ToString("n0")
		If _BusinessObject.Count = 1 Then
			SearchCompleted += " result found "
		Else
			SearchCompleted += " results found "
		End If
		SearchCompleted = SearchCompleted & "in " & _SearchStopWatch.Elapsed.TotalSeconds.ToString & " seconds"

		lblResults.Caption = SearchCompleted

		Me.lvResults.EndUpdate()
		' Loading results always shows the results panel, even when it was hidden.
		ShowResultsPanel(True)
	End Sub

	Private Function CreateDataSource() As DataTable
		Dim NewTable As New DataTable
		Dim Idx As Integer = 0

		Dim ColName As String
		Dim DynamicCol As GridColumn

		' If we have an image column, first remove it
		If lvResults.InternalGridView.Columns.ColumnByName("ColumnImage") IsNot Nothing Then lvResults.InternalGridView.Columns.Remove(lvResults.InternalGridView.Columns.ColumnByName("ColumnImage"))

		' Now add the needed columns
		For Each DynamicCol In lvResults.InternalGridView.Columns
			' Example: three browse columns become table columns Col0, Col1 and Col2, and the grid
			' columns are bound to them by FieldName.
			ColName = "Col" & Idx.ToString
			NewTable.Columns.Add(ColName, GetType(String))
			DynamicCol.FieldName = ColName
			Idx += 1
		Next

		' ColTag holds each row's key and has no grid column, so it is not displayed.
		NewTable.Columns.Add("ColTag", GetType(Object))

		If _BrowseDialog.BrowseResultsImageList IsNot Nothing Then
			' Add an image column
			NewTable.Columns.Add("ColImage", GetType(Image))
		End If

		Return NewTable
	End Function

	Private Function CreateDataRowItem(ByVal CurrentTable As DataTable) As DataRow
		Dim NewRow As DataRow
		Dim NewRowValues() As Object
		Dim Idx As Int32
		Dim RepeatingColumns As String = ""
		Dim ColumnAppendText As String = ""
		Dim ColLayout As BrowseResultsPopulationSettings = _BrowseDialog.BrowseResultsLayout
		Dim Col As BrowseColumnItem
		Dim PopArgs As RowPopulatingEventArgs
		Dim PopulateArgs As UI.ListViewPopulationColumnValueCollection
		Dim PopArg As UI.ListViewPopulationColumnValue

		' Create a new row
		NewRow = CurrentTable.NewRow

		' Notify any listeners who want to modify or add any
		' new columns to the operation
		PopulateArgs = New UI.ListViewPopulationColumnValueCollection

		' Each Explicit column gets an empty entry keyed by its column index, for RowPopulating
		' handlers to fill in.
		For Idx = 0 To ColLayout.BrowseColumns.Count - 1
			Col = ColLayout.BrowseColumns(Idx)
			If Col.PopulationType = UI.ListViewColumnPopulationType.Explicit Then
				PopArg = New UI.ListViewPopulationColumnValue(Idx)
				PopulateArgs.Add(PopArg)
			End If
		Next

		PopArgs = New RowPopulatingEventArgs(Nothing, PopulateArgs, _BusinessObject)
		' -1 means no image; a handler sets a non-negative index to pick an image from
		' BrowseResultsImageList.
		PopArgs.ImageIndex = -1

		' Handlers see the business object on the row being built, so they can read its fields.
		RaiseEvent RowPopulating(PopArgs)

		' The display field values are read once per row and become the format arguments for every
		' Implicit column.
		ReDim NewRowValues(ColLayout.DisplayFieldNames.Count - 1)
		For Idx = 0 To ColLayout.DisplayFieldNames.Count - 1
			NewRowValues(Idx) = _BusinessObject.Item(ColLayout.DisplayFieldNames(Idx))
		Next

		' Build the column string if not populated by the event
		For Idx = 0 To ColLayout.BrowseColumns.Count - 1
			Col = ColLayout.BrowseColumns(Idx)
			If Col.PopulationType = UI.ListViewColumnPopulationType.Implicit Then
				' Implicit columns format the display values by position; for example FormatString
				' "{1}, {0}" with DisplayFieldNames FirstName, LastName and values John, Smith
				' gives "Smith, John". Item(Idx) is table column ColIdx because CreateDataSource
				' numbered them in the same order.
				NewRow.Item(Idx) = String.Format(Col.FormatString, NewRowValues)
				If Col.RegExPattern.Length > 0 Then
					' A non-empty pattern rewrites the text after formatting.
					NewRow.Item(Idx) = Regex.Replace(CStr(NewRow.Item(Idx)), Col.RegExPattern, Col.RegExReplacementValue)
				End If
			Else
				' Explicit columns take whatever DisplayValue the RowPopulating handlers left for
				' that column index.
				NewRow.Item(Idx) = PopArgs.Values.ItemByColumnIndex(Idx).DisplayValue
			End If
		Next

		If PopArgs.ImageIndex > -1 Then NewRow.Item("ColImage") = _BrowseDialog.BrowseResultsImageList.Images(PopArgs.ImageIndex)
		' Stores the raw primary key field value; LoadBrowseResults replaces it with a
		' PrimaryKeyValue after this returns.
		NewRow.Item("ColTag") = _BusinessObject.Item(_BusinessObject.PrimaryKeyField)

		Return NewRow
	End Function


	Private Sub ShowAdvancedOptions(ByVal ShowOptions As Boolean)
		Dim CurrentControl As Control
		Dim CurrentCombo As ComboBox

		' Nothing moves when no field allows advanced options.
		If _OptionCombos.Count = 0 Then Exit Sub

		' Every search control moves, including those without a combo, so all fields keep a common
		' left edge. Calls must alternate True and False, because each call shifts by a fixed
		' amount rather than to a fixed position.
		For Each CurrentControl In _Controls
			If _OptionCombos.ContainsKey(CurrentControl) Then
				CurrentCombo = _OptionCombos.Item(CurrentControl)
				If ShowOptions Then
					' The combo takes the field's current position before the field is shifted
					' below.
					CurrentCombo.Left = CurrentControl.Left
					CurrentCombo.Top = CurrentControl.Top
					CurrentCombo.Visible = True
					CurrentCombo.TabStop = False
					CurrentCombo.BringToFront()
				Else
					CurrentCombo.Visible = False
				End If
			End If

			If ShowOptions Then
				' The option combo takes the field's old position and the field moves right
				' by the combo width plus the spacer.
				' Stretch-anchored fields shrink by the same amount to keep their right edge.
				CurrentControl.Left += _ComboWidth + _Spacer
				' Example: a stretch-anchored field at Left 150 and Width 300 ends at Left 260 and
				' Width 190, keeping its right edge at 450, with the combo at Left 150.
				If CurrentControl.Anchor = (AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right) Then
					CurrentControl.Width -= _ComboWidth + _Spacer
				End If
			Else
				' Hiding reverses the same offsets exactly.
				CurrentControl.Left -= _ComboWidth + _Spacer
				If CurrentControl.Anchor = (AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right) Then
					CurrentControl.Width += _ComboWidth + _Spacer
				End If
			End If
		Next
	End Sub

	Private Sub SetToolbarAndAutoHideOptions()
		If _BrowseDialog.AllowHideResults Then
			cmdHideResults.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
			' Results start hidden when ResultsHiddenOnLoad is set, and the grid columns are then
			' flagged for revalidation on the first load.
			ShowResultsPanel(Not _BrowseDialog.ResultsHiddenOnLoad)
			If _BrowseDialog.ResultsHiddenOnLoad Then _ValidateGridColumns = True
		Else
			cmdHideResults.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
		End If
	End Sub

	Private Sub SetGroupBoxDimensions()
		Dim SearchSpace As DevExpress.XtraEditors.SplitGroupPanel = Nothing

		With _BrowseDialog.FormLayout
			If .TopPanelContents = BrowseDialogLayoutType.SearchFields Then
				SearchSpace = LeftSplit.Panel1
			ElseIf .BottomPanelContents = BrowseDialogLayoutType.SearchFields Then
				SearchSpace = LeftSplit.Panel2
			ElseIf .SidePanelContents = BrowseDialogLayoutType.SearchFields Then
				SearchSpace = MainSplit.Panel2
			End If
		End With

		' The field panel is inset by _Spacer from the top-left and is 20 narrower than its
		' parent, leaving 10 on each side; a 400-wide parent gives a 380-wide panel at (10, 10).
		With tscSearchFields.FieldPanel
			.Location = New Point(_Spacer, _Spacer)
			.Width = .Parent.Width - 20
			' The panel height reaches just below the last control. When that is taller than
			' the parent, the width is reduced by the scroll bar width so the scroll bar does
			' not cover the fields.
			.Height = _Controls(_Controls.Count - 1).Bottom + _Spacer

			If .Height > .Parent.Height Then
				.Width -= SystemInformation.VerticalScrollBarWidth
			End If
			.Anchor = (AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right)
		End With
	End Sub

	Private Sub SetFormDimensions()
		With _BrowseDialog.FormLayout
			Me.Size = .FormSize

			If .AllowFormResize Then
				Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
			Else
				Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
			End If

			' A panel is hidden by showing only Panel1 of its split.
			If Not .ShowSidePanel Then
				MainSplit.PanelVisibility = SplitPanelVisibility.Panel1
			Else
				MainSplit.PanelVisibility = SplitPanelVisibility.Both
			End If

			If Not .ShowBottomPanel Then
				LeftSplit.PanelVisibility = SplitPanelVisibility.Panel1
			Else
				LeftSplit.PanelVisibility = SplitPanelVisibility.Both
			End If

			' Splitter positions saved by SaveFormLayout override the layout's defaults, which are
			' used only when nothing was saved.
			MainSplit.SplitterPosition = BrowseRegistry.ReadInt32(ControlConstants.REG_Browse_SideSplitterDistance, .SideSplitterDistance)
			LeftSplit.SplitterPosition = BrowseRegistry.ReadInt32(ControlConstants.REG_Browse_LeftSplitterDistance, .LeftSplitterDistance)
		End With
	End Sub


	Private Sub SetFormHeader()
		With _BrowseDialog
			Me.grdHeader.Title = .HeaderTitle
			Me.grdHeader.DetailText = .HeaderDetailText
			If .HeaderImage IsNot Nothing Then
				Me.grdHeader.HeaderImage = .HeaderImage
			End If
		End With
	End Sub

	Private Sub AddInformationPanel()
		Dim InformationPanel As SplitGroupPanel = Nothing
		Dim InformationPanelType As Type = Nothing

		With _BrowseDialog.FormLayout
			' The checks run top, bottom, side, so the first slot assigned to the information
			' panel wins.
			If .TopPanelContents = BrowseDialogLayoutType.InformationPanel Then
				InformationPanel = LeftSplit.Panel1
			ElseIf .BottomPanelContents = BrowseDialogLayoutType.InformationPanel Then
				InformationPanel = LeftSplit.Panel2
			ElseIf .SidePanelContents = BrowseDialogLayoutType.InformationPanel Then
				InformationPanel = MainSplit.Panel2
			End If
		End With

		' An empty or blank type name means no information panel, leaving _InfoPanel Nothing so
		' NotifyInformationPanel does nothing.
		If _BrowseDialog.InformationPanel.Trim.Length = 0 Then
			'' No information panel requested
		Else
			' The type is looked up by name and created with its parameterless constructor; a name
			' that cannot be resolved stops form construction with an exception.
			InformationPanelType = Common.GetTypeFromReferencedAssemblies(_BrowseDialog.InformationPanel)
			If InformationPanelType Is Nothing Then
				Throw New Exception("The information panel type [" & _BrowseDialog.InformationPanel & "] is invalid and could not be created.")
			Else
				_InfoPanel = CType(Activator.CreateInstance(InformationPanelType), BrowseDialogInformationPanel)
				' The panel shares the dialog's private business object, the same one
				' NotifyInformationPanel navigates.
				_InfoPanel.BusinessObject = _BusinessObject
				InformationPanel.Controls.Add(_InfoPanel)
				_InfoPanel.Dock = DockStyle.Fill
			End If
		End If
	End Sub

	Private Sub AddBrowseResultsList()
		Dim ResultsSpace As SplitGroupPanel = Nothing

		With _BrowseDialog.FormLayout
			If .TopPanelContents = BrowseDialogLayoutType.ResultsGrid Then
				ResultsSpace = LeftSplit.Panel1
			ElseIf .BottomPanelContents = BrowseDialogLayoutType.ResultsGrid Then
				ResultsSpace = LeftSplit.Panel2
			ElseIf .SidePanelContents = BrowseDialogLayoutType.ResultsGrid Then
				ResultsSpace = MainSplit.Panel2
			End If
		End With

		' Grid images come from the same list that AddImageColumn and CreateDataRowItem use.
		If Not _BrowseDialog.BrowseResultsImageList Is Nothing Then
			Me.lvResults.InternalGridView.Images = _BrowseDialog.BrowseResultsImageList
		End If

		' Columns are created before the list is placed, so their order matches BrowseColumns.
		CreateBrowseResultsColumns()

		ResultsSpace.Controls.Add(lvResults)
		lvResults.BringToFront()
		lvResults.AddHandlers()
		lvResults.Dock = DockStyle.Fill
	End Sub

	Private Sub AddImageColumn()
		Dim CO As GridColumn
		With lvResults.InternalGridView
			' Guarded so the column is added once per load; CreateDataSource removes it before
			' each load and this puts it back.
			If .Columns.ColumnByName("ColumnImage") Is Nothing Then
				CO = .Columns.Insert(-1)
				CO.OptionsColumn.AllowEdit = False
				CO.OptionsColumn.AllowFocus = False
				CO.Caption = " "
				CO.Name = "ColumnImage"
				CO.FieldName = "ColImage"
				CO.VisibleIndex = 0
				' Fixed width and no resizing keep the icon column at ImageColumnWidth.
				CO.OptionsColumn.FixedWidth = True
				CO.Width = _BrowseDialog.ImageColumnWidth
				CO.ColumnEdit = _IconColumnItem
				CO.OptionsColumn.AllowSize = False
				' A blank NullText keeps rows without an image visually empty.
				_IconColumnItem.NullText = " "
			End If
		End With
	End Sub

	Private Sub CreateBrowseResultsColumns()
		Dim ColIndex As Int32 = 0
		Dim NewColumn As GridColumn
		Dim CurrentColumn As BrowseColumnItem

		' Clearing first makes grid column N correspond to BrowseColumns item N.
		lvResults.InternalGridView.Columns.Clear()

		For Each CurrentColumn In _BrowseDialog.BrowseResultsLayout.BrowseColumns
			NewColumn = New DevExpress.XtraGrid.Columns.GridColumn

			NewColumn.OptionsColumn.FixedWidth = True
			NewColumn.Width = CurrentColumn.ColumnHeaderWidth
			NewColumn.OptionsColumn.AllowFocus = False
			NewColumn.OptionsColumn.AllowEdit = False
			NewColumn.OptionsColumn.AllowSize = True
			NewColumn.OptionsColumn.AllowMove = False
			NewColumn.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.True
			NewColumn.Caption = CurrentColumn.ColumnHeaderText
			' The Name uses the same ColN pattern that CreateDataSource later assigns as
			' FieldName.
			NewColumn.Name = "Col" & ColIndex.ToString
			NewColumn.Visible = True
			NewColumn.VisibleIndex = ColIndex

			' Each column with a default sort is added to the grid's sort list; when several have
			' one, _DefaultSortColumn and _DefaultSortDirection end up holding the last.
			If CurrentColumn.DefaultSort <> SortOrder.None Then
				Select Case CurrentColumn.DefaultSort
					Case SortOrder.Ascending
						NewColumn.SortOrder = ColumnSortOrder.Ascending
						lvResults.InternalGridView.SortInfo.Add(NewColumn, ColumnSortOrder.Ascending)
					Case SortOrder.Descending
						NewColumn.SortOrder = ColumnSortOrder.Descending
						lvResults.InternalGridView.SortInfo.Add(NewColumn, ColumnSortOrder.Descending)
					Case SortOrder.None
						NewColumn.SortOrder = ColumnSortOrder.None
						lvResults.InternalGridView.SortInfo.Add(NewColumn, ColumnSortOrder.None)
				End Select
				_DefaultSortColumn = _BrowseDialog.BrowseResultsLayout.BrowseColumns.IndexOf(CurrentColumn)
				_DefaultSortDirection = CurrentColumn.DefaultSort
			End If

			lvResults.InternalGridView.Columns.Add(NewColumn)

			ColIndex += 1
		Next
	End Sub


	Private Sub AddSearchFields()
		Dim SearchSpace As SplitGroupPanel = Nothing


		' With no search fields at all, no panel or controls are created.
		If _AdjustedSearchFields.Count = 0 Then Exit Sub

		With _BrowseDialog.FormLayout
			If .TopPanelContents = BrowseDialogLayoutType.SearchFields Then
				SearchSpace = LeftSplit.Panel1
			ElseIf .BottomPanelContents = BrowseDialogLayoutType.SearchFields Then
				SearchSpace = LeftSplit.Panel2
			ElseIf .SidePanelContents = BrowseDialogLayoutType.SearchFields Then
				SearchSpace = MainSplit.Panel2
			End If
		End With

		SearchSpace.Controls.Add(tscSearchFields)
		tscSearchFields.Dock = DockStyle.Fill
		SearchSpace.TabIndex = 0
		tscSearchFields.FieldPanel.TabIndex = 0
		' Controls are created, labels sized to the widest text, then labels and controls placed;
		' placing controls reads the label widths, so this order is needed.
		CreateAllSearchFieldControls()
		SetLabelsToLongest()
		PositionLabels(tscSearchFields.FieldPanel)
		PositionControls(tscSearchFields.FieldPanel)
	End Sub


	Private Sub PositionLabels(ByRef ParentControl As Control)
		Dim Left As Int32 = 20
		Dim ControlHeight As Int32 = _Controls(0).Height
		' Centres each label on its row using the first control's height for every row; a 20-high
		' control and a 23-high label give -1.5, which Convert.ToInt32 rounds to -2, and adding 24
		' gives a top of 22.
		Dim Top As Int32 = Convert.ToInt32((ControlHeight / 2) - (_Labels(0).Height / 2))
		Top += 20
		Top += 4
		For Each CurrentLabel As Label In _Labels
			CurrentLabel.Left = Left
			CurrentLabel.Top = Top
			' Rows advance by the first control's height plus _Spacer, which lines up with
			' PositionControls when all controls share a height.
			Top += ControlHeight + _Spacer
			ParentControl.Controls.Add(CurrentLabel)
			CurrentLabel.BringToFront()
		Next
	End Sub

	Private Sub PositionControls(ByRef ParentControl As Control)
		' Controls start at a top of 25, and each row advances by its own control's height plus
		' _Spacer.
		Dim Top As Int32 = 25
		Dim Idx, RowIdx, Width, LabelWidth As Int32
		Dim CurrentDataRow As DataRow
		Dim ControlG As Graphics
		Dim FontSize As SizeF
		Dim AnchorControl As Boolean = True

		ControlG = ParentControl.CreateGraphics
		Idx = 0
		Width = 0
		' All labels share one width after SetLabelsToLongest, so every control starts _Spacer to
		' the right of the first label.
		LabelWidth = _Labels(0).Right + _Spacer
		For Each CurrentControl As Control In _Controls
			CurrentControl.Left = LabelWidth
			CurrentControl.Top = Top
			' TabIndex follows creation order, so Tab moves down the fields.
			CurrentControl.TabIndex = Idx
			Idx += 1

			' The default width fills the panel less 40 and the label column; a 380-wide panel
			' with 100-wide labels gives 380 - (40 + 110) = 230.
			Width = ParentControl.Width - (40 + (_Labels(0).Width + _Spacer))
			AnchorControl = True

			If CurrentControl.GetType Is GetType(MaskedTextbox) Then
				Dim MaskedText As MaskedTextbox = CType(CurrentControl, MaskedTextbox)
				' A non-empty mask sizes the box to the mask text plus 20 and leaves it
				' unanchored, so it does not stretch with the panel.
				If MaskedText.Mask.Trim.Length > 0 Then
					FontSize = ControlG.MeasureString(MaskedText.Mask, MaskedText.Font)
					Width = Convert.ToInt32(FontSize.Width + 20)
					AnchorControl = False
				End If
			ElseIf CurrentControl.GetType Is GetType(ComboBox) Then
				Dim SearchCombo As ComboBox = CType(CurrentControl, ComboBox)
				' A combo is as wide as its longest Description plus 40; its DataSource is the
				' DataTable that BuildDataTableFromEnum filled.
				Width = 0
				For RowIdx = 0 To CType(SearchCombo.DataSource, DataTable).Rows.Count - 1
					CurrentDataRow = CType(SearchCombo.DataSource, DataTable).Rows(RowIdx)
					FontSize = ControlG.MeasureString(CStr(CurrentDataRow.Item("Description")), SearchCombo.Font)
					If FontSize.Width > Width Then Width = CInt(FontSize.Width)
				Next
				Width += 40
				AnchorControl = False
			Else
				' A control that is neither a MaskedTextbox nor a ComboBox is a DateTimePicker,
				' the only other kind CreateAllSearchFieldControls builds.
				Dim CO As DateTimePicker = CType(CurrentControl, DateTimePicker)
				FontSize = ControlG.MeasureString(CO.CustomFormat, CO.Font)
				Width = Convert.ToInt32(FontSize.Width + 30)
				' Date width is the format text plus 30, plus the scroll bar width and the
				' check box glyph width.
				Width += SystemInformation.VerticalScrollBarWidth
				Width += CheckBoxRenderer.GetGlyphSize(ControlG, System.Windows.Forms.VisualStyles.CheckBoxState.UncheckedNormal).Width
				AnchorControl = False
			End If

			CurrentControl.Width = Width
			' Only unmasked text boxes stretch with the panel's width.
			If AnchorControl Then CurrentControl.Anchor = (AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right)
			Top += CurrentControl.Height + _Spacer
			ParentControl.Controls.Add(CurrentControl)
			CurrentControl.BringToFront()

			' Each control gets the key and focus handlers that drive Enter-to-search and Tab
			' wrapping.
			AddHandlers(CurrentControl)
		Next
		ControlG.Dispose()
	End Sub

	Private Sub SetLabelsToLongest()
		Dim Width As Int32 = 0
		Dim G As Graphics = Me.CreateGraphics

		For Each CurrentLabel As Label In _Labels
			Dim TextSize As SizeF = G.MeasureString(CurrentLabel.Text, CurrentLabel.Font)
			If TextSize.Width > Width Then Width = Convert.ToInt32(TextSize.Width)
		Next

		For Each CurrentLabel As Label In _Labels
			' All labels get the widest text's width plus one, so their right-aligned text lines
			' up at one edge.
			CurrentLabel.Width = Width + 1
		Next
		G.Dispose()
	End Sub


	Private Sub CreateAllSearchFieldControls()
		Dim Idx As Int32, SF As SearchFieldItem
		Dim FieldLabel As Label, TB As Control, AdvancedCombo As ComboBox, MaskedText As MaskedTextbox
		Dim EnumType As Type, DateCombo As DateTimePicker
		' Date fields use the en-US short date pattern regardless of the current culture.
		Dim DateFormatTemplate As DateTimeFormatInfo = New CultureInfo("en-US", False).DateTimeFormat


		_InitialComboItems.Clear()
		For Idx = 0 To _AdjustedSearchFields.Count - 1
			SF = _AdjustedSearchFields(Idx)
			' Hidden fields get no controls, but Idx keeps counting, so names and Tags still index
			' _AdjustedSearchFields.
			If Not SF.Visible Then Continue For

			FieldLabel = New Label
			FieldLabel.TextAlign = ContentAlignment.MiddleRight
			FieldLabel.BackColor = Color.Transparent
			FieldLabel.AutoSize = False
			FieldLabel.Text = SF.FieldLabelText
			FieldLabel.Name = "lbl" & Idx.ToString

			' The business object's property type decides the control: Date properties get a date
			' picker, others an enum combo when EnumType is set, else a masked text box.
			If Not TypePropertyCache.GetPropertyInfo(_BusinessObject, SF.FieldName).PropertyType Is GetType(Date) Then
				If SF.EnumType.Length > 0 Then
					EnumType = Common.GetTypeFromReferencedAssemblies(SF.EnumType)
					TB = New ComboBox
					' TopMostText is paired with -1, the value HasData treats as no selection and
					' ClearControls restores.
					Common.BuildDataTableFromEnum(EnumType, SortOrder.Ascending, SF.TopMostText, -1, CType(TB, UI.IListDataSource))
					AdvancedCombo = CType(TB, ComboBox)
					AdvancedCombo.DropDownStyle = ComboBoxStyle.DropDownList
					If SF.InitialValue.Length > 0 Then
						' The initial value must parse as an integer enum value; it is held in
						' _InitialComboItems and applied by the Activated handler.
						_InitialComboItems.Add(AdvancedCombo, Integer.Parse(SF.InitialValue))
					End If
					'' We have an enum type
				Else
					TB = New MaskedTextbox
					MaskedText = CType(TB, MaskedTextbox)
					MaskedText.Mask = SF.FieldMask
					' Text then excludes prompt and literal characters, so HasData and the where
					' clause see only typed characters; with mask "000-0000", typing 5551234
					' yields "5551234".
					MaskedText.TextMaskFormat = MaskFormat.ExcludePromptAndLiterals
					If SF.InitialValue.Length > 0 Then
						MaskedText.Text = SF.InitialValue
					End If
					'' We have a string with a display mask
				End If
			Else
				TB = New DateTimePicker
				DateCombo = CType(TB, DateTimePicker)
				DateCombo.Format = DateTimePickerFormat.Custom
				DateCombo.ShowCheckBox = True
				' The leading space is part of the custom format, so it also counts toward the
				' picker's measured width.
				DateCombo.CustomFormat = " " & DateFormatTemplate.ShortDatePattern
				' Unchecked means the date takes no part in the search; a parsable initial value
				' checks it, and one that fails to parse leaves it unchecked.
				DateCombo.Checked = False
				If SF.InitialValue.Length > 0 Then
					Try
						DateCombo.Value = Date.Parse(SF.InitialValue)
						DateCombo.Checked = True
					Catch ex As Exception

					End Try
				End If
			End If

			TB.Name = "txt" & Idx.ToString
			' The Tag is the index into _AdjustedSearchFields that BuildSearchWhereClause and the
			' advanced combo use.
			TB.Tag = Idx

			_Labels.Add(FieldLabel)
			_Controls.Add(TB)

			' Advanced combos start hidden, sit directly on the field panel, and appear only
			' through ShowAdvancedOptions.
			If SF.AllowAdvanced Then
				AdvancedCombo = New ComboBox
				AdvancedCombo.DropDownStyle = ComboBoxStyle.DropDownList
				AdvancedCombo.Visible = False
				AdvancedCombo.Name = "adv" & Idx.ToString
				AdvancedCombo.Width = _ComboWidth
				AdvancedCombo.DropDownWidth = _ComboDropDownWidth
				AdvancedCombo.Tag = Idx
				tscSearchFields.FieldPanel.Controls.Add(AdvancedCombo)
				' Which set of search-type names is passed depends on whether the field's property
				' is a String.
				If _BusinessObject.GetType.GetProperty(SF.FieldName).PropertyType Is GetType(String) Then
					Common.BuildDataTableFromEnum(GetType(UI.BrowseDialogAllSearchTypes), SortOrder.Ascending, AdvancedCombo, New String() {"Equals", "GreaterThan", "GreaterThanOrEqualTo", "LessThan", "LessThanOrEqualTo"}, False, False, 0)
				Else
					Common.BuildDataTableFromEnum(GetType(UI.BrowseDialogAllSearchTypes), SortOrder.Ascending, AdvancedCombo, New String() {"Exact", "BeginsWith", "EndsWith", "Contains"}, False, False, 0)
				End If
				' Starts on the field's current search style; HandleOptionChanged writes changes
				' back to the same field.
				AdvancedCombo.SelectedValue = SF.DefaultSearchStyle
				AddAdvancedComboHandlers(AdvancedCombo)
				_OptionCombos.Add(TB, AdvancedCombo)
			End If
		Next
	End Sub

	Public Sub DisableTabStops(ByRef ParentControl As System.Windows.Forms.Control)
		' Recursive, so every nested control loses its tab stop; SetTextBoxTabStops then restores
		' the ones that should keep it.
		For Each CurrentControl As System.Windows.Forms.Control In ParentControl.Controls
			CurrentControl.TabStop = False
			If CurrentControl.Controls.Count > 0 Then Me.DisableTabStops(CurrentControl)
		Next
	End Sub

	Public Sub SetTextBoxTabStops()
		Dim LastControl As Control = Nothing

		For Each TB As Control In _Controls
			TB.TabStop = True
			LastControl = TB
		Next

		' Tab stops are turned back on up the parent chain of the last search control, so Tab can
		' reach the field panel's contents; this needs at least one search control.
		Dim Ancestor As Control = LastControl.Parent
		Do Until Ancestor Is Nothing
			Ancestor.TabStop = True
			Ancestor = Ancestor.Parent
		Loop

		cmdOK.TabStop = True
		cmdCancel.TabStop = True
	End Sub


	Private Sub HandleKeyUp(ByVal Sender As Object, ByVal e As KeyEventArgs)
		' HandleLostFocus reads this to tell a Tab from other focus changes.
		_LastKey = e
	End Sub

	Private Sub HandleKeyDown(ByVal Sender As Object, ByVal e As KeyEventArgs)
		' Enter in any search field runs the search; marking it handled keeps the key from further
		' processing.
		If e.KeyCode = Keys.Return Then
			e.Handled = True
			ExecuteSearch()
		End If
	End Sub

	Private Sub HandleLostFocus(ByVal sender As Object, ByVal e As EventArgs)
		' Only leaving the last field with Tab and no Shift wraps around; the focus change is
		' deferred to tmFocus so it happens after the current one finishes.
		If sender Is _Controls.Item(_Controls.Count - 1) AndAlso _LastKey.KeyCode = Keys.Tab AndAlso Not _LastKey.Shift Then
			tmFocus.Enabled = True
			_FocusIndex = 0
		End If
	End Sub

	Private Sub HandleOptionChanged(ByVal sender As Object, ByVal e As EventArgs)
		' The combo's Tag gives the index into _AdjustedSearchFields, so the new style applies to
		' that field's next where statement.
		Dim CurrentSearchField As SearchFieldItem = _AdjustedSearchFields.Item(CInt(CType(sender, Control).Tag))

		CurrentSearchField.DefaultSearchStyle = CType(CType(sender, ComboBox).SelectedValue, UI.BrowseDialogAllSearchTypes)
	End Sub

	Private Sub HandleGotFocus(ByVal sender As Object, ByVal e As EventArgs)
		_LastFocusObject = CType(sender, Control)
		' Entering a masked box that has text selects it all, so typing replaces the old value.
		If sender.GetType Is GetType(MaskedTextbox) Then
			Dim MaskedText As MaskedTextbox = CType(sender, MaskedTextbox)
			If MaskedText.Text.Length > 0 Then
				MaskedText.SelectAll()
			End If
		End If
	End Sub

	Private Sub AddHandlers(ByRef SearchField As Control)
		AddHandler SearchField.KeyUp, AddressOf HandleKeyUp
		AddHandler SearchField.LostFocus, AddressOf HandleLostFocus
		AddHandler SearchField.KeyDown, AddressOf HandleKeyDown
		AddHandler SearchField.GotFocus, AddressOf HandleGotFocus
	End Sub

	Private Sub AddAdvancedComboHandlers(ByRef AdvancedCombo As ComboBox)
		AddHandler AdvancedCombo.SelectedValueChanged, AddressOf HandleOptionChanged
	End Sub

	Friend Sub ExecuteSearch()
		' The wait window is hidden in Finally, so a failing search or load does not leave it on
		' screen; the exception still propagates.
		MyWaitWindow.ShowWaitWindow()
		Try
			Search()
			LoadBrowseResults()
		Finally
			MyWaitWindow.HideWaitWindow()
		End Try
		' Focus returns to the field last entered, so the user can keep typing after pressing
		' Enter.
		If _LastFocusObject IsNot Nothing Then _LastFocusObject.Focus()
	End Sub

	Public Function Search() As Integer
		Dim RecordCount As Int32 = 0

		Dim QueryInformation As New VelmeNex.StrataFrame.Data.QueryInformation

		QueryInformation.QueryType = Data.QueryTypeOptions.Fill
		' Caps the rows returned at MaximumReturnedRecords.
		QueryInformation.TopRowCount = _BrowseDialog.MaximumReturnedRecords

		QueryInformation.TableName = _BusinessObject.TableName
		QueryInformation.TableSchema = _BusinessObject.TableSchema
		' The query lists every field of the business object with its types and lengths.
		QueryInformation.Fields.AddRange(_BusinessObject.AllFieldsList.ToArray)
		QueryInformation.FieldDbTypes = _BusinessObject.FieldDbTypes
		QueryInformation.FieldLengths = _BusinessObject.FieldLengths
		QueryInformation.FieldNativeDbTypes = _BusinessObject.FieldNativeDbTypes
		QueryInformation.ConcurrencyType = Data.ConcurrencyTypeOptions.None

		QueryInformation.UseStoredProcedure = False
		' Only fields with data contribute where statements; with none filled the query has no
		' filter.
		QueryInformation.WhereStatements = BuildSearchWhereClause()
		If _BrowseDialog.OrderBy.Length > 0 Then
			' OrderBy is comma separated; "LastName,,FirstName" gives two fields because empty
			' entries are dropped.
			QueryInformation.OrderByFields.AddRange(_BrowseDialog.OrderBy.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries))
		End If

		' The stopwatch times only the fill, not the grid load; LoadBrowseResults reports its
		' elapsed time.
		_SearchStopWatch = Stopwatch.StartNew
		_BusinessObject.FillDataTable(QueryInformation)
		RecordCount = _BusinessObject.Count
		_SearchStopWatch.Stop()

		Return RecordCount
	End Function

	Private Sub ReCreateControls()
		' Focus moves to Cancel first, so no search field being disposed holds focus.
		cmdCancel.Focus()

		' A copy is iterated because disposing a control removes it from its parent's Controls
		' collection; errors while disposing are ignored.
		For Each CurrentControl As Control In New ArrayList(tscSearchFields.FieldPanel.Controls)
			Try
				CurrentControl.Dispose()
			Catch ex As Exception

			End Try
		Next

		_Labels.Clear()
		_Controls.Clear()
		tscSearchFields.FieldPanel.Controls.Clear()

		' Rebuilding repeats the construction steps using the updated _AdjustedSearchFields.
		AddSearchFields()
		SetGroupBoxDimensions()
		' Focus goes to the first rebuilt field; this needs at least one visible field.
		_Controls.Item(0).Focus()
	End Sub

	Friend Sub ClearControls()
		Dim MaskedText As MaskedTextbox
		Dim SearchCombo As ComboBox
		Dim DateCombo As DateTimePicker

		For Each CurrentControl As Control In _Controls
			If CurrentControl.GetType Is GetType(MaskedTextbox) Then
				MaskedText = CType(CurrentControl, MaskedTextbox)
				MaskedText.Text = ""
			ElseIf CurrentControl.GetType Is GetType(ComboBox) Then
				SearchCombo = CType(CurrentControl, ComboBox)
				' -1 is the value of the top-most entry, which HasData reads as no selection.
				SearchCombo.SelectedValue = -1
			Else
				DateCombo = CType(CurrentControl, DateTimePicker)
				DateCombo.Checked = False
			End If
		Next
		' When results start hidden, clearing hides them again.
		If _BrowseDialog.ResultsHiddenOnLoad Then ShowResultsPanel(False)
	End Sub

	Private Function BuildSearchWhereClause() As Data.WhereStatementCollection
		Dim NewClause As New Data.WhereStatementCollection

		For Idx As Int32 = 0 To _Controls.Count - 1
			If HasData(_Controls.Item(Idx)) Then
				' Controls exist only for visible fields, so the control's Tag, not its index,
				' gives the index into _AdjustedSearchFields.
				NewClause.Add(BuildWhereElement(CInt(_Controls.Item(Idx).Tag)))
			End If
		Next

		Return NewClause
	End Function

	''' <summary>
	''' Reads _CurrentValue, which the HasData call made just before set for this field. Numeric,
	''' Boolean and Guid types parse the text, numbers with the current culture; text that does not
	''' parse, such as "abc" for an Int32 field, throws and stops the search.
	''' </summary>
	Private Function BuildWhereElement(ByVal ParameterIndex As Int32) As Data.WhereStatement
		Dim NewWhereParameters As New ArrayList
		Dim Element As SearchFieldItem = _AdjustedSearchFields.Item(ParameterIndex)
		Dim PropertyName As String = Element.FieldName
		Dim DataType As DbType = _BusinessObject.FieldDbTypes.Item(PropertyName)
		Dim SearchType As Data.WhereStatementTypeOptions

		Select Case DataType
			Case DbType.AnsiString, DbType.[String], DbType.AnsiStringFixedLength, DbType.StringFixedLength
				NewWhereParameters.Add(_CurrentValue)
			' Dates pass through as the Date value from HasData, with the time part already
			' dropped.
			Case DbType.Date, DbType.DateTime, DbType.Time
				NewWhereParameters.Add(_CurrentValue)
			Case DbType.Int16
				NewWhereParameters.Add(Int16.Parse(CStr(_CurrentValue)))
			Case DbType.Int32
				NewWhereParameters.Add(Int32.Parse(CStr(_CurrentValue)))
			Case DbType.Int64
				NewWhereParameters.Add(Int64.Parse(CStr(_CurrentValue)))
			Case DbType.Currency, DbType.[Double]
				NewWhereParameters.Add(Double.Parse(CStr(_CurrentValue)))
			Case DbType.[Single]
				NewWhereParameters.Add(Single.Parse(CStr(_CurrentValue)))
			Case DbType.[Boolean]
				NewWhereParameters.Add(Boolean.Parse(CStr(_CurrentValue)))
			Case DbType.Guid
				NewWhereParameters.Add(New Guid(CStr(_CurrentValue)))
			Case Else
				NewWhereParameters.Add(CStr(_CurrentValue))
		End Select

		' Equals and Exact both become Equal, and BeginsWith maps to StartsWith.
		Select Case Element.DefaultSearchStyle
			Case UI.BrowseDialogAllSearchTypes.Contains : SearchType = Data.WhereStatementTypeOptions.Contains
			Case UI.BrowseDialogAllSearchTypes.EndsWith : SearchType = Data.WhereStatementTypeOptions.EndsWith
			Case UI.BrowseDialogAllSearchTypes.BeginsWith : SearchType = Data.WhereStatementTypeOptions.StartsWith
			Case UI.BrowseDialogAllSearchTypes.Equals : SearchType = Data.WhereStatementTypeOptions.Equal
			Case UI.BrowseDialogAllSearchTypes.Exact : SearchType = Data.WhereStatementTypeOptions.Equal
			Case UI.BrowseDialogAllSearchTypes.GreaterThan : SearchType = Data.WhereStatementTypeOptions.GreaterThan
			Case UI.BrowseDialogAllSearchTypes.GreaterThanOrEqualTo : SearchType = Data.WhereStatementTypeOptions.GreaterThanOrEqual
			Case UI.BrowseDialogAllSearchTypes.LessThan : SearchType = Data.WhereStatementTypeOptions.LessThan
			Case UI.BrowseDialogAllSearchTypes.LessThanOrEqualTo : SearchType = Data.WhereStatementTypeOptions.LessThanOrEqual
		End Select

		' Each statement names one field with one value and applies the dialog's
		' case-insensitivity setting.
		Return New Data.WhereStatement(New String() {PropertyName}, NewWhereParameters, SearchType, _BrowseDialog.ForceCaseInsensitive)
	End Function

	Private Function HasData(ByVal CurrentControl As Control) As Boolean
		Dim FieldHasData As Boolean = False
		' Cleared first so a control without data leaves no stale value.
		_CurrentValue = Nothing

		If CurrentControl.GetType Is GetType(MaskedTextbox) Then
			Dim MaskedTB As MaskedTextbox = CType(CurrentControl, MaskedTextbox)
			' Whitespace-only text counts as empty, but a field with data passes its untrimmed
			' text.
			FieldHasData = MaskedTB.Text.Trim.Length > 0
			If FieldHasData Then _CurrentValue = MaskedTB.Text()
		ElseIf CurrentControl.GetType Is GetType(ComboBox) Then
			Dim SearchCombo As ComboBox = CType(CurrentControl, ComboBox)
			' -1 is the no-selection entry added with TopMostText.
			FieldHasData = Not CInt(SearchCombo.SelectedValue) = -1
			If FieldHasData Then _CurrentValue = SearchCombo.SelectedValue
		Else
			Dim DateCombo As DateTimePicker = CType(CurrentControl, DateTimePicker)
			FieldHasData = DateCombo.Checked
			' Only the date part is used, so the time held by the picker does not affect the
			' search.
			If FieldHasData Then _CurrentValue = DateCombo.Value.Date
		End If

		Return FieldHasData
	End Function

	Private Sub BrowseDialogWindow_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		' Runs on the first activation only: focus goes to the first field and enum combos get
		' their initial values.
		If Not _Activated Then
			If _Controls.Count > 0 Then _Controls.Item(0).Focus()

			If _InitialComboItems.Count > 0 Then
				Dim CO As ComboBox
				For Each CO In _InitialComboItems.Keys
					CO.SelectedValue = _InitialComboItems.Item(CO)
				Next
			End If
		End If
		_Activated = True
	End Sub


	Private Sub tmFocus_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmFocus.Tick
		tmFocus.Enabled = False
		' Resetting the last key stops a later focus loss from wrapping again without a new Tab.
		_LastKey = New KeyEventArgs(Keys.End)
		_Controls.Item(_FocusIndex).Focus()
	End Sub


	Private Sub chkAdvanced_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAdvanced.CheckedChanged
		ShowAdvancedOptions(chkAdvanced.Checked)
	End Sub

	Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		ExecuteSearch()
	End Sub

	Private Sub lvResults_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvResults.DoubleClick
		' Double-clicking copies the result and closes only when a row is selected.
		If lvResults.SelectedRowCount > 0 Then CopyDataAndCloseForm()
	End Sub

	Private Sub lvResults_SelectedRowChanged() Handles lvResults.SelectedRowChanged
		' A selection whose tag is not a PrimaryKeyValue, or an error raised while notifying the
		' panel, leaves no selected key.
		Try
			_SelectedPrimaryKey = CType(lvResults.SelectedItemValue, PrimaryKeyValue)
			NotifyInformationPanel()
		Catch ex As Exception
			_SelectedPrimaryKey = Nothing
		End Try
	End Sub

	Private Sub BrowseDialogWindow_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
	End Sub

	Private Sub FieldSelectionPopup_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldSelectionPopup.CloseUp
		' The popup's chosen fields replace the working set, and the search controls are rebuilt
		' to match.
		CopyAdjustFieldsFrom(BrowseDialogFieldSelection1.AdjustedSearchFields)
		ReCreateControls()
	End Sub

	Private Sub FieldSelectionPopup_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldSelectionPopup.Popup
		' The popup gets all configured fields plus the current working set, so it can show the
		' current choice.
		BrowseDialogFieldSelection1.LoadSelectionFields(_BrowseDialog.SearchFields, _AdjustedSearchFields)
	End Sub

	Private Sub BrowseDialogWindow_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		SaveFormLayout()
	End Sub

	Private Sub SaveFormLayout()
		Dim SavedFields As New List(Of String)

		' Layout is saved only when a registry key is set; visible field names are saved in their
		' current order, which CreateAdjustedSearchFieldsCollection restores next time.
		If BrowseRegistry.RegistryKey.Length > 0 Then
			With Me.BrowseRegistry
				.WriteValue(ControlConstants.REG_Browse_LeftSplitterDistance, LeftSplit.SplitterPosition)
				.WriteValue(ControlConstants.REG_Browse_SideSplitterDistance, MainSplit.SplitterPosition)

				For Each SearchField As SearchFieldItem In _AdjustedSearchFields
					If SearchField.Visible Then SavedFields.Add(SearchField.FieldName)
				Next

				.WriteValue(ControlConstants.REG_Browse_SearchFields, SavedFields.ToArray)
			End With
		End If
	End Sub

	Private Sub cmdHideResults_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cmdHideResults.ItemClick
		' Down is the toggle's new state, so a pressed button hides the results.
		ShowResultsPanel(Not cmdHideResults.Down)
	End Sub

	Private Sub ShowResultsPanel(ByVal ShowPanel As Boolean)
		With _BrowseDialog.FormLayout
			' Hiding shows only the split's other panel; the slot holding the grid decides which
			' split and which panel.
			If .TopPanelContents = BrowseDialogLayoutType.ResultsGrid Then
				If ShowPanel Then
					Me.LeftSplit.PanelVisibility = SplitPanelVisibility.Both
				Else
					Me.LeftSplit.PanelVisibility = SplitPanelVisibility.Panel2
				End If
			ElseIf .BottomPanelContents = BrowseDialogLayoutType.ResultsGrid Then
				If ShowPanel Then
					Me.LeftSplit.PanelVisibility = SplitPanelVisibility.Both
				Else
					Me.LeftSplit.PanelVisibility = SplitPanelVisibility.Panel1
				End If
			ElseIf .SidePanelContents = BrowseDialogLayoutType.ResultsGrid Then
				If ShowPanel Then
					Me.MainSplit.PanelVisibility = SplitPanelVisibility.Both
				Else
					Me.MainSplit.PanelVisibility = SplitPanelVisibility.Panel1
				End If
			End If
		End With

		' Keeps the toggle button pressed exactly when results are hidden, assigning only when it
		' differs; a call from the button itself already finds the states equal.
		If Not cmdHideResults.Down = Not ShowPanel Then cmdHideResults.Down = Not ShowPanel
	End Sub

End Class
