' Turns a grid control into a read-only list filled from a business object. Requery builds a
' DataTable whose Col0..ColN fields mirror the designed grid columns, creates the business object
' and runs a fill method named in PopulationDataSourceSettings through reflection. It then adds
' one row per record, raising RowPopulating so handlers can supply cell text, a group header, a
' row appearance and an image. Extra table fields carry the group text, a tag value, the image and
' a condition number, and each distinct appearance shares one style condition. Focus and
' group-expansion handlers are attached when the parent form starts loading and move focus off
' expanded group rows, and AfterRequery and SelectedRowChanged are raised on the control's thread.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports DevExpress.Utils
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Repository
Imports VelmeNex.StrataFrame.UI

Public Class EnhancedList
    Inherits DevExpress.XtraGrid.GridControl
    Implements VelmeNex.StrataFrame.UI.IPopulateOnFormLoad

#Region " Delegates "
    ''' <summary>
    ''' RowPopulating handlers receive per-row args and may fill them in; CreateDataRow reads them
    ''' back after the event returns.
    ''' </summary>
    Public Delegate Sub RowPopulatingEventHandler(ByVal e As EnhancedRowPopulatingEventArgs)
    Public Delegate Sub ListPopulatingEventHandler(ByVal e As ListPopulatingEventArgs)
    Public Delegate Sub AfterRequeryEventHandler()
    ''' <summary>
    ''' These delegate types have the same empty signature as the handler types and serve only to
    ''' wrap the private raise methods for Control.Invoke.
    ''' </summary>
    Public Delegate Sub AfterRequery_Delegate()
    Public Delegate Sub SelectedRowChangedEventHandler()
    Public Delegate Sub SelectedRowChanged_Delegate()
#End Region
#Region " Events "
    <Category("StrataFrame: Events"), Description("Fired when the row index has changed")> _
    Public Event SelectedRowChanged As SelectedRowChangedEventHandler

    <Category("StrataFrame: Events")> _
    <Description("Raised for each row when populating the control which allows custom interaction on a per row basis.")> _
    Public Event RowPopulating As RowPopulatingEventHandler

    <Category("StrataFrame: Events")> _
    <Description("Raised once each time the list is being repopulated.  This event allows parameters to be specified to the PopulationDataSource settings method.")> _
    Public Event ListPopulating As ListPopulatingEventHandler

    <Category("StrataFrame: Events")> _
    <Description("Called after the requery of the list has been executed.  The list has completed populating when this event is raised.")> _
    Public Event AfterRequery As AfterRequeryEventHandler

    Private Sub InvokeAfterRequery()
        RaiseEvent AfterRequery()
    End Sub

    Private Sub InvokeSelectedRowChanged()
        RaiseEvent SelectedRowChanged()
    End Sub

    ''' <summary>
    ''' When called from another thread, Invoke runs the raise synchronously on the thread that owns
    ''' the control, so AfterRequery handlers can touch the UI; the caller waits until they return.
    ''' </summary>
    Private Sub RaiseAfterRequeryEvent()
        If MyBase.InvokeRequired Then
            MyBase.Invoke _
                (New AfterRequery_Delegate(AddressOf InvokeAfterRequery))
        Else
            InvokeAfterRequery()
        End If
    End Sub

    ''' <summary>
    ''' Same marshaling as RaiseAfterRequeryEvent; HandleFocusedRowChanged calls it on every focus
    ''' change, including the second change caused by moving off a group row.
    ''' </summary>
    Private Sub RaiseSelectedRowChangedEvent()
        If MyBase.InvokeRequired Then
            MyBase.Invoke _
                (New SelectedRowChanged_Delegate(AddressOf InvokeSelectedRowChanged))
        Else
            InvokeSelectedRowChanged()
        End If
    End Sub
#End Region
#Region " Variables "
    ''' <summary>
    ''' Picture editor used by the image column; its NullText of a space keeps rows without an image
    ''' blank.
    ''' </summary>
    Friend WithEvents _IconColumnItem As New RepositoryItemPictureEdit
    ''' <summary>
    ''' Set by CreateDataRow when a row receives an image and reset at the start of each population,
    ''' so the image column appears only when at least one row has an image.
    ''' </summary>
    Private _AddImageColumn As Boolean = False
    ''' <summary>
    ''' Distinct row appearances seen in the current population; an appearance's 1-based position is
    ''' the value stored in ColCondition and matched by its style condition.
    ''' </summary>
    Private _Conditions As New List(Of DevExpress.Utils.AppearanceObjectEx)
    Private _AutoExpandGroups As Boolean = True
    ''' <summary>
    ''' True only while HandleFocusedRowChanged expands a group itself, so HandleGroupRowExpanded
    ''' leaves focus alone in that case.
    ''' </summary>
    Private _IgnoreGroupExpansion As Boolean = False
    Private _ParentContainer As IContainerControl
#End Region
#Region " Properties "
    <Category("StrataFrame: Appearance") _
        , Description("When True, ensures that a selected rows group will be expanded if the row actually resides in a group.  Ultimately provides a guaranteed way to make sure the selected row is visible.") _
        , DefaultValue(True)> _
        Public Property AutoExpandGroups() As Boolean
        Get
            Return _AutoExpandGroups
        End Get
        Set(ByVal value As Boolean)
            _AutoExpandGroups = value
        End Set
    End Property

    <Browsable(False) _
        , DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property InternalGridView() As DevExpress.XtraGrid.Views.Grid.GridView
        Get
            ' Creates a plain grid view on first access when none is assigned, so callers always
            ' receive a view.
            If MyBase.MainView Is Nothing Then _
                MyBase.MainView = MyBase.CreateView("GridView")
            Return DirectCast(MyBase.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        End Get
    End Property

    <Category("StrataFrame: Appearance") _
        , Description("The column width that will be applied to the image column in an image index is specified.") _
        , DefaultValue(24) _
        , DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
        Public Property ImageColumnWidth() As Integer = 24

    <Category("StrataFrame: Appearance") _
        , Description("The image collection associated with the list.  The row images are pulled from this collection.") _
        , DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
        Public Property ListImageCollection() As DevExpress.Utils.ImageCollection

    <Browsable(False) _
        , DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property SelectedRowCount() As Integer
        Get
            Return DirectCast(Me.MainView, GridView).SelectedRowsCount
        End Get
    End Property

    <Browsable(False) _
        , DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property SelectedItemValue() As Object
        Get
            Try
                Dim View As GridView = DirectCast(Me.MainView, GridView)
                If View.SelectedRowsCount > 0 Then
                    ' Returns the tag of the first selected row; any failure, such as a selected
                    ' handle with no DataRowView behind it, yields Nothing instead of an
                    ' exception.
                    Return CType(View.GetRow(View.GetSelectedRows(0)), DataRowView).Row("ColTag")
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    <Category("StrataFrame: Item Population") _
        , Description("Data source settings used when the population type is BusinessObject.  Determines how the list will be populated using a business object.")> _
    Public Property PopulationDataSourceSettings() As ListViewPopulationSettings

    <Category("StrataFrame: Item Population") _
        , Description("Determines how the population of the list will be handled during the form initialization.")> _
    Public Property PopulateOnLoad() As PopulateOnLoadOptions = PopulateOnLoadOptions.Requery Implements IPopulateOnFormLoad.PopulateOnLoad
#End Region
#Region " Methods "
#Region " Serialization "
    ''' <summary>
    ''' Designer serialization hooks found by name: the default Requery value is not written to
    ''' designer code, and Reset restores it.
    ''' </summary>
    Private Function ShouldSerializePopulateOnLoad() As Boolean
        If Me.PopulateOnLoad = PopulateOnLoadOptions.Requery Then
            Return False
        Else
            Return True
        End If
    End Function
    Private Sub ResetPopulateOnLoad()
        Me.PopulateOnLoad = PopulateOnLoadOptions.Requery
    End Sub

    ''' <summary>
    ''' Only a non-null collection is serialized; Reset clears it.
    ''' </summary>
    Private Function ShouldSerializeListImageCollection() As Boolean
        If Me.ListImageCollection Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    Private Sub ResetListImageCollection()
        Me.ListImageCollection = Nothing
    End Sub

    Private Function ShouldSerializePopulationDataSourceSettings() As Boolean
        If Me.PopulationDataSourceSettings Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    Private Sub ResetPopulationDataSourceSettings()
        Me.PopulationDataSourceSettings = Nothing
    End Sub
#End Region

    Private Sub SetupIconRepository()
        Me._IconColumnItem.NullText = " "
    End Sub

    ''' <summary>
    ''' Applied each time a view registers: the list is read-only, with no filter, menus, group
    ''' panel, row indicator or horizontal lines, and focus is drawn around a single cell.
    ''' </summary>
    Private Sub SetupGridView()
        Dim GridView As GridView = DirectCast(Me.MainView, GridView)
        With GridView
            .FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.CellFocus
            .GridControl = Me
            .GroupFormat = "[#image]{1} {2}"
            .GroupRowHeight = 30
            .LevelIndent = 0
            ' Groups created by VerifyGroupColumn open expanded.
            .OptionsBehavior.AutoExpandAllGroups = True
            .OptionsBehavior.Editable = False
            .OptionsCustomization.AllowFilter = False
            .OptionsMenu.EnableColumnMenu = False
            .OptionsMenu.EnableFooterMenu = False
            .OptionsMenu.EnableGroupPanelMenu = False
            .OptionsView.ShowGroupPanel = False
            .OptionsView.ShowHorizontalLines = DevExpress.Utils.DefaultBoolean.False
            .OptionsView.ShowIndicator = False
        End With
    End Sub

    Private Sub EnhancedList_Disposed(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles Me.Disposed
        ' Detaches the view handlers that AddHandlers attached.
        Me.RemoveHandlers()
    End Sub

    Private Sub EnhancedList_ParentFormLoading() _
            Handles Me.ParentFormLoading
        ' Handlers attach when the parent form starts loading, so the view present at that point
        ' is the one observed; with no MainView nothing is attached.
        Me.AddHandlers()
    End Sub

    Private Sub EnhancedList_ViewRegistered(ByVal sender As System.Object, ByVal e As DevExpress.XtraGrid.ViewOperationEventArgs) _
            Handles Me.ViewRegistered
        If Not Me.MainView Is Nothing Then Me.SetupGridView()
    End Sub

    ''' <summary>
    ''' Subscribes to whichever view is MainView at the time of the call.
    ''' </summary>
    Public Sub AddHandlers()
        If Not Me.MainView Is Nothing Then
            AddHandler DirectCast(Me.MainView, DevExpress.XtraGrid.Views.Base.ColumnView).FocusedRowChanged, AddressOf HandleFocusedRowChanged
            AddHandler DirectCast(Me.MainView, GridView).GroupRowExpanded, AddressOf HandleGroupRowExpanded
        End If
    End Sub

    Private Sub RemoveHandlers()
        If Not Me.MainView Is Nothing Then
            RemoveHandler DirectCast(Me.MainView, DevExpress.XtraGrid.Views.Base.ColumnView).FocusedRowChanged, AddressOf HandleFocusedRowChanged
            RemoveHandler DirectCast(Me.MainView, GridView).GroupRowExpanded, AddressOf HandleGroupRowExpanded
        End If
    End Sub

    ''' <summary>
    ''' When focus lands on a group row, focus is pushed on to the row beyond it, so selection
    ''' normally rests on a data row. The move changes the focus again, which raises this
    ''' handler a second time for that row.
    ''' </summary>
    Private Sub HandleFocusedRowChanged( _
            ByVal sender As System.Object, _
            ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs)
        Dim View As GridView = DirectCast(Me.MainView, GridView)

        If View.IsGroupRow(e.FocusedRowHandle) Then
            If Me._AutoExpandGroups Then
                Me._IgnoreGroupExpansion = True
                ' The flag keeps HandleGroupRowExpanded from moving focus a second time while this
                ' handler chooses the direction itself.
                View.ExpandGroupRow(e.FocusedRowHandle)
                Me._IgnoreGroupExpansion = False
            End If

            View.MakeRowVisible(e.FocusedRowHandle, True)
            ' Focus moves on in the direction it came from. A group left collapsed, with
            ' AutoExpandGroups False, keeps the focus.
            If View.GetRowExpanded(e.FocusedRowHandle) Then
                ' Example: pressing Down from visible index 2 onto a group at 3 gives 2 > 3 false,
                ' so MoveNext lands on index 4, the group's first child; pressing Up from 5 onto
                ' that group gives 5 > 3, so MovePrev goes to index 2.
                If View.GetVisibleIndex(e.PrevFocusedRowHandle) > View.GetVisibleIndex(e.FocusedRowHandle) Then
                    View.MovePrev()
                Else
                    View.MoveNext()
                End If
            End If
        End If

        ' Raised for every focus change, including group rows that keep the focus.
        RaiseSelectedRowChangedEvent()
    End Sub

    Private Sub HandleGroupRowExpanded( _
            ByVal sender As System.Object, _
            ByVal e As DevExpress.XtraGrid.Views.Base.RowEventArgs)
        ' Only expansions made by the user, not those made by HandleFocusedRowChanged, move focus
        ' one row on and scroll the expanded group into view.
        If Not Me._IgnoreGroupExpansion Then

            Dim View As GridView = DirectCast(Me.MainView, GridView)

            If View.IsGroupRow(e.RowHandle) Then
                View.MoveNext()
                View.MakeRowVisible(e.RowHandle, True)
            End If
        End If

    End Sub

    Public Property ParentContainer() As IContainerControl Implements IInitOnFormLoad.ParentContainer
        Get
            Try
                ' The design-time lookup runs only while no container is stored; the designer's
                ' root component becomes the container when it implements IContainerControl.
                If Me._ParentContainer Is Nothing AndAlso Me.DesignMode Then

                    'Access the IDesignerHost service.
                    Dim dHost As System.ComponentModel.Design.IDesignerHost = DirectCast(Me.GetService(GetType(System.ComponentModel.Design.IDesignerHost)), System.ComponentModel.Design.IDesignerHost)

                    If dHost IsNot Nothing Then
                        Dim ContainerType As Type = dHost.RootComponent.GetType()
                        'The ContainerType must implement the ParentContainer interface.
                        If Array.IndexOf(ContainerType.GetInterfaces(), GetType(IContainerControl)) <= -1 _
                                AndAlso Not dHost.RootComponent Is Me Then
                            Dim errMessage As String

                            errMessage = "The object that the business object has been dropped on must implement " & vbNewLine
                            errMessage &= "VelmeNex.StrataFrame.UI.Windows.Forms.IContainerControl."

                            MsgBox(errMessage, MsgBoxStyle.Exclamation, "Invalid StrataFrame Container")

                            Me._ParentContainer = Nothing
                        ElseIf dHost.RootComponent Is Me Then
                            Me._ParentContainer = Nothing
                        Else
                            Me._ParentContainer = DirectCast(dHost.RootComponent, IContainerControl)
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
            ' Any failure during the lookup is swallowed, and the stored value, possibly Nothing,
            ' is returned.
            Return Me._ParentContainer
        End Get
        Set(ByVal value As IContainerControl)
            ' Only at run time does assigning a container register the control through
            ' AddObjectToInitOnLoad; designer assignments just store the value.
            If Not Me.DesignMode AndAlso Not value Is Nothing Then
                value.AddObjectToInitOnLoad(Me)
            End If

            Me._ParentContainer = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 100; here it is only stored and returned.
    ''' </summary>
    Private _InitializationPriority As Integer = 100
    Public Property InitializationPriority() As Integer Implements IInitOnFormLoad.InitializationPriority
        Get
            Return Me._InitializationPriority
        End Get
        Set(ByVal value As Integer)
            Me._InitializationPriority = value
        End Set
    End Property

    Public Event ParentFormLoading() Implements IInitOnFormLoad.ParentFormLoading

    ''' <summary>
    ''' Lets the container raise ParentFormLoading, which runs AddHandlers through
    ''' EnhancedList_ParentFormLoading.
    ''' </summary>
    Private Sub RaiseParentFormLoadingEvent() Implements IInitOnFormLoad.RaiseParentFormLoadingEvent
        RaiseEvent ParentFormLoading()
    End Sub

    Protected Sub InitializeObject() Implements IInitOnFormLoad.InitializeObject
        ' Reads the auto-property's backing field; only the Requery option populates here, and any
        ' other option leaves the list empty until Requery is called.
        If Me._PopulateOnLoad = PopulateOnLoadOptions.Requery Then
            Me.Requery()
        End If
    End Sub

    Public Sub Requery()
        ' Passes an empty array, not Nothing, so a fill method with parameters gets its values
        ' through ListPopulating.
        Me.Requery(New Object() {})
    End Sub

    Public Sub Requery(ByVal ParamArray Parameters() As Object)
        ' Skipped in the designer, so no business object is created at design time.
        If Not Me.DesignMode Then
            Me.PopulateEnhancedList(Parameters)
        End If
    End Sub

    Private Function CreateDataSource() As DataTable
        Dim ColNumber As Integer = 0
        Dim ColumnName As String = ""
        Dim ds As New DataTable
        Dim GridView As GridView = DirectCast(Me.MainView, GridView)

        ' Helper columns from the previous population are removed first; otherwise the loop below
        ' would rebind them to Col fields and they would gain table columns of their own. Grouping
        ' is cleared before the group column is removed.
        If Not GridView.Columns.ColumnByName("ColumnImage") Is Nothing Then
            GridView.Columns.Remove(GridView.Columns.ColumnByName("ColumnImage"))
        End If
        If Not GridView.Columns.ColumnByName("ColumnCondition") Is Nothing Then
            GridView.Columns.Remove(GridView.Columns.ColumnByName("ColumnCondition"))
        End If
        If Not GridView.Columns.ColumnByName("ColumnGrouping") Is Nothing Then
            GridView.ClearGrouping()
            GridView.Columns.Remove(GridView.Columns.ColumnByName("ColumnGrouping"))
        End If

        ' Each remaining designed column, in collection order, is bound to a string field Col0,
        ' Col1 and so on; for example, three designed columns give Col0 to Col2, followed by the
        ' four helper fields.
        For Each CurrentColumn As DevExpress.XtraGrid.Columns.GridColumn In GridView.Columns
            ColumnName = "Col" + ColNumber.ToString

            ds.Columns.Add(New DataColumn(ColumnName, GetType(String)))
            CurrentColumn.FieldName = ColumnName
            CurrentColumn.OptionsColumn.AllowEdit = False
            CurrentColumn.OptionsColumn.AllowFocus = False

            ColNumber += 1
        Next
        'Make sure the data source contains a column for grouping.
        ds.Columns.Add(New DataColumn("ColGroup", GetType(String)))
        'Make sure the datasource contains a column to hold the tag.
        ds.Columns.Add(New DataColumn("ColTag", GetType(Object)))
        'Make sure the data source includes a column for images.
        ds.Columns.Add(New DataColumn("ColImage", GetType(System.Drawing.Image)))
        'Make sure the data souce includes a column for formatting conditions.
        ds.Columns.Add(New DataColumn("ColCondition", GetType(Integer)))
        Return ds
    End Function

    Private Sub PopulateEnhancedList(ByVal ParamArray Parameters() As Object)
        Dim Index As Integer
        Dim bo As Business.BusinessLayer
        ' The table is built and the designed columns are rebound before updates are suspended.
        Dim ds As DataTable = CreateDataSource()
        Dim GridView As GridView = DirectCast(Me.MainView, GridView)

        Me.SuspendLayout()
        Me.BeginUpdate()
        GridView.BeginDataUpdate()
        ' Per-population state is reset here, so condition numbers restart at 1 on every requery
        ' and the image column is decided afresh.
        Me._AddImageColumn = False
        Me._Conditions.Clear()
        GridView.FormatConditions.Clear()

        Try
            ' With no settings nothing is bound, yet AfterRequery is still raised.
            If Not Me._PopulationDataSourceSettings Is Nothing Then
                bo = GetFilledBusinessObject(Parameters)
                For Index = 0 To bo.Count - 1
                    ' MoveAbsolute makes each record current before CreateDataRow reads its field
                    ' values; three records are visited as indices 0, 1 and 2.
                    bo.MoveAbsolute(Index)
                    ds.Rows.Add(CreateDataRow(ds, bo))
                Next

                Me.DataSource = ds

                ' The image column is added after binding, and only when some row received an
                ' image.
                If Me._AddImageColumn Then AddImageColumn()
            End If
        Finally
            ' Update calls stay balanced even when filling throws; the exception then propagates
            ' and AfterRequery is not raised.
            GridView.EndDataUpdate()
            Me.EndUpdate()
            Me.ResumeLayout()
        End Try

        RaiseAfterRequeryEvent()
    End Sub

    Private Sub AddConditionColumn()
        Dim Column As GridColumn
        Dim GridView As GridView = DirectCast(Me.MainView, GridView)

        If GridView.Columns.ColumnByName("ColumnCondition") Is Nothing Then
            ' Inserted at Count - 1 and bound to ColCondition so that each StyleFormatCondition
            ' has a column to compare against the row's condition number.
            Column = GridView.Columns.Insert(GridView.Columns.Count - 1)
            Column.Caption = " "
            Column.Name = "ColumnCondition"
            Column.FieldName = "ColCondition"
        End If
    End Sub

    Private Sub AddImageColumn()
        Dim Column As GridColumn
        Dim GridView As GridView = DirectCast(Me.MainView, GridView)

        If GridView.Columns.ColumnByName("ColumnImage") Is Nothing Then
            ' Insert(-1) followed by VisibleIndex 0 puts the image column first, with the
            ' configured fixed width and the shared picture editor.
            Column = GridView.Columns.Insert(-1)
            Column.OptionsColumn.AllowEdit = False
            Column.OptionsColumn.AllowFocus = False
            Column.Caption = " "
            Column.Name = "ColumnImage"
            Column.FieldName = "ColImage"
            Column.VisibleIndex = 0
            Column.OptionsColumn.FixedWidth = True
            Column.Width = Me._ImageColumnWidth
            Column.ColumnEdit = Me._IconColumnItem
            Column.OptionsColumn.AllowSize = False
            Me._IconColumnItem.NullText = " "
        End If
    End Sub

    Private Function GetFilledBusinessObject(ByVal ParamArray Parameters() As Object) As Business.BusinessLayer
        Dim MethodName As String
        Dim BusinessObject As Business.BusinessLayer
        Dim Index As Integer
        Dim args As ListPopulatingEventArgs = Nothing
        Dim MI As System.Reflection.MethodInfo
        Dim ParameterTypes As Type() = New Type() {}

        Try
            With Me.PopulationDataSourceSettings
                ' The business object type named in the settings is looked up by name across
                ' referenced assemblies and created with its parameterless constructor.
                BusinessObject = DirectCast(Activator.CreateInstance(Tools.Common.GetTypeFromReferencedAssemblies(.BusinessObjectType)), Business.BusinessLayer)

                ' MethodToExecute is read as the method name, a semicolon, then comma-separated
                ' parameter type names. Example: "FillByCategory;System.Int32" gives
                ' FillByCategory with one Int32 parameter, while "FillAll;" gives none because
                ' empty entries are dropped. A value without a semicolon fails here and is
                ' reported through the catch below.
                Dim ParameterTypeArray As String() = _
                    .MethodToExecute.Split(";"c)(1).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                MethodName = .MethodToExecute.Split(";"c)(0)

                If ParameterTypeArray.Length > 0 Then
                    ReDim ParameterTypes(ParameterTypeArray.Length - 1)
                    ' One ListParameterItem per type, in declaration order, so ListPopulating
                    ' handlers fill values in the order ToValueArray passes them.
                    args = New ListPopulatingEventArgs()

                    For Index = 0 To ParameterTypeArray.Length - 1
                        ParameterTypes(Index) = Tools.Common.GetTypeFromReferencedAssemblies(ParameterTypeArray(Index))

                        args.Parameters.Add(New ListParameterItem(ParameterTypes(Index)))

                        If ParameterTypes(Index) Is Nothing Then
                            Throw New UIException("Dynamically populating the EnhancedList failed.  Type '" & ParameterTypeArray(Index) & "' could not be found.")
                        End If
                    Next
                End If

                ' The overload is chosen by exact parameter types; when none matches, MI is
                ' Nothing and the Invoke below ends in the catch.
                MI = BusinessObject.GetType.GetMethod(MethodName, ParameterTypes)

                If ParameterTypeArray.Length > 0 Then
                    ' Caller values are used when there are at least as many as the declared
                    ' types; otherwise, as with Requery() and its empty array, ListPopulating
                    ' supplies them. Example: with one Int32 type, Requery(5) invokes directly
                    ' with 5, while Requery() raises ListPopulating.
                    If Parameters Is Nothing OrElse ParameterTypeArray.Length > Parameters.Length Then
                        RaiseEvent ListPopulating(args)
                        MI.Invoke(BusinessObject, args.ToValueArray)
                    Else
                        MI.Invoke(BusinessObject, Parameters)
                    End If

                Else
                    MI.Invoke(BusinessObject, New Object() {})
                End If
            End With

        Catch ex As Exception
            ' Every failure, including the UIException for a missing type, is wrapped in a new
            ' UIException that carries the original as its inner exception.
            Throw New UIException("Dynamically populating the EnhancedList failed.  Could not create and fill the business object of type '" & _PopulationDataSourceSettings.BusinessObjectType & "'", ex)
        End Try

        Return BusinessObject
    End Function

    Private Function IsAppearanceSame _
            (ByVal ExistingAppearance As DevExpress.Utils.AppearanceObjectEx, _
            ByVal TestAppearance As DevExpress.Utils.AppearanceObjectEx) _
            As Boolean
        ' Appearances match only when all compared properties are equal; checks stop after the
        ' first difference, and two appearances differing only in properties outside this list
        ' count as one.
        Dim Returnvalue As Boolean = True

        With ExistingAppearance
            If Not .BackColor.Equals(TestAppearance.BackColor) _
                    Then Returnvalue = False
            If Returnvalue Then
                If Not .BackColor2.Equals(TestAppearance.BackColor2) Then Returnvalue = False
            End If
            If Returnvalue Then
                If Not .BorderColor.Equals(TestAppearance.BorderColor) Then Returnvalue = False
            End If
            If Returnvalue Then
                If Not .Font.Equals(TestAppearance.Font) Then Returnvalue = False
            End If
            If Returnvalue Then
                If Not .FontHeight.Equals(TestAppearance.FontHeight) Then Returnvalue = False
            End If
            If Returnvalue Then
                If Not .ForeColor.Equals(TestAppearance.ForeColor) Then Returnvalue = False
            End If
            If Returnvalue Then
                If Not .GradientMode.Equals(TestAppearance.GradientMode) Then Returnvalue = False
            End If
            If Returnvalue Then
                If Not .HAlignment.Equals(TestAppearance.HAlignment) Then Returnvalue = False
            End If
        End With

        Return Returnvalue
    End Function

    Private Function GetConditionValue(ByVal Appearance As AppearanceObjectEx) As Integer
        Dim Found As Boolean = False
        Dim Index As Integer = 0
        Dim LoopAppearance As DevExpress.Utils.AppearanceObjectEx

        ' Index counts 1-based positions. Example: with two stored appearances, a match on the
        ' second returns 2; no match adds a third, creates a row-wide condition for value 3 and
        ' returns 3.
        For Each LoopAppearance In Me._Conditions
            Index += 1
            Found = Me.IsAppearanceSame(LoopAppearance, Appearance)
            If Found Then Exit For
        Next

        If Not Found Then
            Me._Conditions.Add(Appearance)
            Dim ColCondition As StyleFormatCondition
            Dim GridView As GridView = DirectCast(Me.MainView, GridView)

            ' The condition column is created by the first new appearance of a population.
            If GridView.Columns.ColumnByName("ColumnCondition") Is Nothing Then AddConditionColumn()

            ColCondition = New StyleFormatCondition( _
                DevExpress.XtraGrid.FormatConditionEnum.Equal, GridView.Columns.ColumnByName("ColumnCondition"), Nothing, Me._Conditions.Count)
            ColCondition.Appearance.Assign(Appearance)
            ' ApplyToRow styles the whole row, not just the condition cell.
            ColCondition.ApplyToRow = True
            GridView.FormatConditions.Add(ColCondition)

            Index = Me._Conditions.Count
        End If

        Return Index
    End Function

    Private Function CreateDataRow(ByVal DataSource As DataTable, ByVal BusinessObject As Business.BusinessLayer) As DataRow
        Dim DataRow As DataRow = DataSource.NewRow
        Dim index As Integer

        Dim args As EnhancedRowPopulatingEventArgs = Nothing
        Dim ColValue As ListViewPopulationColumnValue
        Dim ColValues As ListViewPopulationColumnValueCollection

        With _PopulationDataSourceSettings
            'Get the columns values that must be populated immediately.
            ColValues = New ListViewPopulationColumnValueCollection

            ' Immediate columns get an empty value slot keyed by column index for RowPopulating
            ' handlers to fill; the other columns are formatted below from the display fields.
            For index = 0 To .FormatColumns.Count - 1
                Dim column As ListViewPopulationColumn = .FormatColumns(index)

                If column.PopulationType = ListViewColumnPopulationType.Immediate Then
                    ColValue = New ListViewPopulationColumnValue(index)
                    ColValues.Add(ColValue)
                End If
            Next

            ' The args carry the record's ValueMember value, the value slots and the business
            ' object positioned on the current record.
            args = New EnhancedRowPopulatingEventArgs(BusinessObject(.ValueMember), ColValues, BusinessObject)

            RaiseEvent RowPopulating(args)

            ' A group is used only when a handler asks for it and gives non-empty text; the first
            ' such row creates and groups by the ColGroup column, and rows without text leave
            ' ColGroup unset.
            If args.UseGroup AndAlso args.GroupHeaderText.Length > 0 Then
                Me.VerifyGroupColumn()
                DataRow("ColGroup") = args.GroupHeaderText
            End If

            Dim ColumnIndex As Integer
            Dim DisplayFieldValues() As Object

            ' DisplayFieldValues follows DisplayFieldNames order, so {0} in a FormatString is
            ' the first display field. For example, "{0} ({1})" with values Red and 12 gives
            ' "Red (12)". With no display fields it is empty.
            ReDim DisplayFieldValues(.DisplayFieldNames.Count - 1)

            For ColumnIndex = 0 To .DisplayFieldNames.Count - 1
                DisplayFieldValues(ColumnIndex) = BusinessObject(.DisplayFieldNames(ColumnIndex))
            Next

            DataRow("ColTag") = BusinessObject(.ValueMember)

            If args.UseRowAppearance Then
                DataRow("ColCondition") = Me.GetConditionValue(args.RowAppearance)
            End If

            ' Format column i writes field Col i, so the list needs at least as many designed grid
            ' columns as format columns, in the same order.
            For index = 0 To .FormatColumns.Count - 1
                Dim column As ListViewPopulationColumn = .FormatColumns(index)

                If column.PopulationType = ListViewColumnPopulationType.Queued Then
                    DataRow("Col" + index.ToString) = String.Format(column.FormatString, DisplayFieldValues)
                Else
                    ' Immediate columns take the DisplayValue a handler set on the matching slot.
                    DataRow("Col" + index.ToString) = args.Values.ItemByColumnIndex(index).DisplayValue
                End If
            Next

            ' Images are used only when a collection is assigned; a key is matched against image
            ' tags and gives Nothing when absent, and both the key and index cases set the flag
            ' that adds the image column.
            If args.ImageKeyOrIndex <> ListViewImageKeyOrIndex.None AndAlso Not Me._ListImageCollection Is Nothing Then
                If args.ImageKeyOrIndex = ListViewImageKeyOrIndex.Key Then

                    DataRow("ColImage") = Me.GetImageByKey(args.ImageKey)
                    Me._AddImageColumn = True
                ElseIf args.ImageKeyOrIndex = ListViewImageKeyOrIndex.Index Then

                    DataRow("ColImage") = Me._ListImageCollection.Images(args.ImageIndex)
                    Me._AddImageColumn = True
                End If
            End If

            Return DataRow
        End With
    End Function

    ''' <summary>
    ''' Returns the first image whose Tag text equals the key ignoring case, or Nothing when none
    ''' does.
    ''' </summary>
    Private Function GetImageByKey(ByVal Key As String) As System.Drawing.Image
        Dim Img As System.Drawing.Image
        Dim ReturnValue As System.Drawing.Image = Nothing

        For Each Img In Me._ListImageCollection.Images
            If CType(Img.Tag, String).Equals(Key, System.StringComparison.OrdinalIgnoreCase) Then
                ReturnValue = Img
                Exit For
            End If
        Next

        Return ReturnValue
    End Function

    Private Sub VerifyGroupColumn()
        Dim GridView As GridView = DirectCast(Me.MainView, GridView)

        ' Checked by field name so that only one grouping column is added per population; Group()
        ' makes it the grouping column, and CreateDataSource removes it again on the next requery.
        If GridView.Columns.ColumnByFieldName("ColGroup") Is Nothing Then
            Dim GridColumn As GridColumn = New GridColumn

            GridColumn.OptionsColumn.AllowEdit = False
            GridColumn.OptionsColumn.AllowFocus = False
            GridColumn.Caption = ""
            GridColumn.Name = "ColumnGrouping"
            GridColumn.FieldName = "ColGroup"
            GridView.Columns.Add(GridColumn)
            GridColumn.Group()
        End If
    End Sub
#End Region
End Class
