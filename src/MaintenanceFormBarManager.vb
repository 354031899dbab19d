' A DevExpress BarManager component that hosts a maintenance toolbar of New, Browse, Edit, Delete,
' Save, Undo and four navigation buttons, and keeps those buttons shown, ordered and enabled to
' match the owning form. Designer properties decide which buttons appear and, through
' SetObjectVisibility, change item visibility and whether Browse sits before New. Setting
' ParentContainer resolves the BaseForm held in a WithEvents field. That form's
' FormEditingStateChanged and FormNavigated events drive handlers that recompute enabled states
' from the form's business object lists. The component also registers for form-load
' initialization, where InitializeObject runs the editing-state handler once so the buttons start
' out consistent with the primary business object.
Imports System.ComponentModel
Imports DevExpress.XtraBars
Imports VelmeNex.StrataFrame.Business

<System.Drawing.ToolboxBitmap(GetType(IconFinder), "maintenance_toolstrip.bmp")> _
Public Class MaintenanceFormBarManager
    Inherits BarManager
    Implements IInitOnFormLoad

#Region "Constructor/Initialization Procedures"
    ''' <summary>
    ''' Chains to the parameterless constructor with MyClass.New so the toolbar and its items exist
    ''' first, then adds itself to the designer container so it is disposed along with it, and
    ''' reapplies button visibility.
    ''' </summary>
    Public Sub New(ByVal Container As IContainer)
        MyClass.New()
        Container.Add(Me)
        SetObjectVisibility()
    End Sub
    ''' <summary>
    ''' InitializeComponent must run before SetObjectVisibility, because visibility is applied to
    ''' the bar items that InitializeComponent registers with this manager.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
        SetObjectVisibility()
    End Sub
    'Component overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The private component container is only disposed on an explicit Dispose call (disposing
        ' True), not during finalization, and the base BarManager is disposed in both cases.
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New ComponentModel.Container

        Me.Bars.AddRange(New Bar() {Me._Toolbar})
        Me.Items.AddRange(New BarItem() {_Toolbar.cmdNew, _Toolbar.cmdBrowse, _Toolbar.cmdEdit, _
                                         _Toolbar.cmdDelete, _Toolbar.cmdSave, _Toolbar.cmdUndo, _
                                         _Toolbar.cmdFirst, _Toolbar.cmdPrevious, _Toolbar.cmdNext, _
                                         _Toolbar.cmdLast})
        Me.MaxItemId = 12
    End Sub
#End Region

#Region "Private Fields"
    ''' <summary>
    ''' Created by its field initializer, which runs before the constructor body, so
    ''' InitializeComponent can add this bar and its items to the manager. Every button is reached
    ''' through this field.
    ''' </summary>
    Friend WithEvents _Toolbar As New MaintenanceFormToolbar
    Private components As ComponentModel.IContainer
#End Region

#Region " BrowseDialog & ParentForm Properties"
    ''' <summary>
    ''' Assigning this WithEvents field attaches the Handles clauses below to the form's events.
    ''' While it is Nothing, the toolbar receives no editing or navigation updates.
    ''' </summary>
    Private WithEvents _ParentForm As BaseForm = Nothing

    ''' <summary>
    ''' Set through ParentContainer, or taken from the designer host while in design mode.
    ''' </summary>
    Private _ParentContainer As IContainerControl
    ''' <summary>
    ''' Designer ShouldSerialize/Reset pair: BrowseDialog is written to designer code only when one
    ''' is assigned, and resetting clears it and hides the Browse button again.
    ''' </summary>
    Private Function ShouldSerializeBrowseDialog() As Boolean
        Return (Not _BrowseDialog Is Nothing)
    End Function

    Private Sub ResetBrowseDialog()
        _BrowseDialog = Nothing
        SetObjectVisibility()
    End Sub

    ''' <summary>
    ''' Returns Nothing instead of throwing when the container is not a BaseForm (the DirectCast
    ''' fails) or when no container is set (reading the property of Nothing fails). Either exception
    ''' is caught.
    ''' </summary>
    Private ReadOnly Property _PrimaryBusinessObject() As BusinessLayer
        Get
            Try
                Return DirectCast(_ParentContainer, BaseForm).PrimaryBusinessObject
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The setter reruns SetObjectVisibility so the swap of the New and Browse links takes effect
    ''' immediately, including in the designer.
    ''' </summary>
    <Category("StrataFrame: Framework"), DefaultValue(False), _
    Description("When True, the browse button will appear in front of the new button when a browse dialog is attached to the toolstrip.")> _
    Public Property ShowBrowseBeforeNew() As Boolean
        Get
            Return _ShowBrowseBeforeNew
        End Get
        Set(ByVal value As Boolean)
            _ShowBrowseBeforeNew = value
            SetObjectVisibility()
        End Set
    End Property
    Private _ShowBrowseBeforeNew As Boolean = False

    <Category("StrataFrame: Framework"), _
    Description("The browse dialog form to display when the Browse button is clicked by the user.")> _
    Public Property BrowseDialog() As BrowseDialog
        Get
            Return _BrowseDialog
        End Get
        Set(ByVal value As BrowseDialog)
            _BrowseDialog = value
            SetObjectVisibility()
        End Set
    End Property
    Private _BrowseDialog As BrowseDialog = Nothing

    ''' <summary>
    ''' Unlike the Include properties, this setter does not refresh anything. The new value only
    ''' affects enabled states the next time an editing-state or navigation event runs the handlers.
    ''' </summary>
    <DefaultValue(False), Category("StrataFrame: Framework"), _
    Description("When True, more than a single record can be added or edited at a time before Save or Undo is called.  When False, only a single record may be added or edited before a Save or Undo is required.")> _
    Public Property AllowMultipleModifiedRecords() As Boolean
        Get
            Return _AllowMultipleModifiedRecords
        End Get
        Set(ByVal value As Boolean)
            _AllowMultipleModifiedRecords = value
        End Set
    End Property
    Private _AllowMultipleModifiedRecords As Boolean = False

    ''' <summary>
    ''' This setter and the other Include setters rerun SetObjectVisibility, so a change shows or
    ''' hides its buttons at once.
    ''' </summary>
    <DefaultValue(True), Category("StrataFrame: Framework"), _
     Description("Determines if the New button will be included on the toolbar.")> _
     Public Property IncludeNewButton() As Boolean
        Get
            Return _IncludeNewButton
        End Get
        Set(ByVal value As Boolean)
            _IncludeNewButton = value
            SetObjectVisibility()
        End Set
    End Property
    Private _IncludeNewButton As Boolean = True

    <DefaultValue(True), Category("StrataFrame: Framework"), _
     Description("Determines if the Edit button will be included on the toolbar.")> _
     Public Property IncludeEditButton() As Boolean
        Get
            Return _IncludeEditButton
        End Get
        Set(ByVal value As Boolean)
            _IncludeEditButton = value
            SetObjectVisibility()
        End Set
    End Property
    Private _IncludeEditButton As Boolean = True

    <DefaultValue(True), Category("StrataFrame: Framework"), _
     Description("Determines if the Delete button will be included on the toolbar.")> _
     Public Property IncludeDeleteButton() As Boolean
        Get
            Return _IncludeDeleteButton
        End Get
        Set(ByVal value As Boolean)
            _IncludeDeleteButton = value
            SetObjectVisibility()
        End Set
    End Property
    Private _IncludeDeleteButton As Boolean = True

    <DefaultValue(True), Category("StrataFrame: Framework"), _
     Description("Determines if the Save and Undo buttons will be included on the toolbar.")> _
     Public Property IncludeSaveAndUndoButtons() As Boolean
        Get
            Return _IncludeSaveAndUndoButtons
        End Get
        Set(ByVal value As Boolean)
            _IncludeSaveAndUndoButtons = value
            SetObjectVisibility()
        End Set
    End Property
    Private _IncludeSaveAndUndoButtons As Boolean = True

    <DefaultValue(True), Category("StrataFrame: Framework"), _
     Description("Determines if the Navigation buttons will be included on the toolbar.")> _
     Public Property IncludeNavigationButtons() As Boolean
        Get
            Return _IncludeNavigationButtons
        End Get
        Set(ByVal value As Boolean)
            _IncludeNavigationButtons = value
            SetObjectVisibility()
        End Set
    End Property
    Private _IncludeNavigationButtons As Boolean = True

    ''' <summary>
    ''' In design mode with no container assigned, this getter adopts the designer's root component
    ''' (the surface the component was dropped on), unless that root is this component itself. If
    ''' the root does not implement IContainerControl, CType throws, the designer shows a message
    ''' box, and the result stays Nothing.
    ''' </summary>
    Public Property ParentContainer() As IContainerControl Implements IInitOnFormLoad.ParentContainer
        Get
            If _ParentContainer Is Nothing And Me.DesignMode Then
                Dim designerHost As System.ComponentModel.Design.IDesignerHost = _
                    CType(Me.GetService(GetType(System.ComponentModel.Design.IDesignerHost)), System.ComponentModel.Design.IDesignerHost)
                If Not designerHost Is Nothing Then
                    Try
                        If designerHost.RootComponent IsNot Me Then
                            _ParentContainer = CType(designerHost.RootComponent, IContainerControl)
                        End If
                    Catch ex As Exception
                        Dim ErrorMessage As String
                        ErrorMessage = "The object that the maintenace form tool strip has been dropped on does not " & vbCrLf
                        ErrorMessage &= "implement the interface VelmeNex.StrataFrame.UI.Windows.Forms.IContainerControl."
                        MsgBox(ErrorMessage, MsgBoxStyle.Critical, "Invalid Framework Container")
                        _ParentContainer = Nothing
                    End Try
                End If
            End If
            Return _ParentContainer
        End Get
        Set(value As IContainerControl)
            ' Stores the container, then resolves the owning form only if none is known yet, so a
            ' later assignment of a different container does not rewire events. Any cast failure
            ' leaves _ParentForm as Nothing. Registration for load-time initialization happens
            ' outside the Try.
            _ParentContainer = value
            Try
                If _ParentForm Is Nothing Then
                    ' For example, a form deriving from BaseForm passes IsSubclassOf and is used
                    ' directly. A user control placed on such a form takes the Else branch and
                    ' uses its ParentForm instead.
                    If _ParentContainer.GetType Is GetType(BaseForm) OrElse _
                        _ParentContainer.GetType.IsSubclassOf(GetType(BaseForm)) Then
                        Me._ParentForm = DirectCast(_ParentContainer, BaseForm)
                    Else
                        Me._ParentForm = DirectCast(DirectCast(_ParentContainer, ContainerControl).ParentForm, BaseForm)
                    End If
                End If
            Catch ex As Exception
                _ParentForm = Nothing
            End Try

            'Sign up for form loading notification
            _ParentContainer.AddObjectToInitOnLoad(Me)
        End Set
    End Property

    ''' <summary>
    ''' Repeats the setter's form lookup lazily. This helps when the container's ParentForm was
    ''' still Nothing at assignment time, which happens for a control not yet placed on a form.
    ''' Failures again yield Nothing rather than an exception.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public ReadOnly Property ParentForm() As BaseForm
        Get
            Try
                If _ParentForm Is Nothing Then
                    If _ParentContainer.GetType Is GetType(BaseForm) OrElse _
                        _ParentContainer.GetType.IsSubclassOf(GetType(BaseForm)) Then
                        Me._ParentForm = DirectCast(_ParentContainer, BaseForm)
                    Else
                        Me._ParentForm = DirectCast(DirectCast(_ParentContainer, ContainerControl).ParentForm, BaseForm)
                    End If
                End If
            Catch ex As Exception
                _ParentForm = Nothing
            End Try
            Return _ParentForm
        End Get
    End Property
#End Region

#Region "UI Helpers - Disabling of Toolbar Functions"
    ''' <summary>
    ''' Maps the Boolean to the DevExpress visibility values Always and Never. Hidden items stay in
    ''' the bar and keep their enabled state.
    ''' </summary>
    Private Sub SetButtonVisibility(ByVal ToolButton As BarButtonItem, ByVal Visible As Boolean)
        If Visible Then
            ToolButton.Visibility = BarItemVisibility.Always
        Else
            ToolButton.Visibility = BarItemVisibility.Never
        End If
    End Sub

    ''' <summary>
    ''' Browse is shown only when a BrowseDialog is assigned, whatever the other settings are. The
    ''' reorder step looks only at the first link and assumes New and Browse are the first two. If
    ''' the first link is the wrong one, removing it and inserting at index 1 swaps those two. For
    ''' example, with New, Browse, Edit and ShowBrowseBeforeNew True, the order becomes Browse, New,
    ''' Edit. A second call then changes nothing because New is no longer first.
    ''' </summary>
    Private Sub SetObjectVisibility()
        SetButtonVisibility(_Toolbar.cmdNew, _IncludeNewButton)

        If _BrowseDialog Is Nothing Then
            SetButtonVisibility(_Toolbar.cmdBrowse, False)
        Else
            SetButtonVisibility(_Toolbar.cmdBrowse, True)
        End If

        SetButtonVisibility(_Toolbar.cmdEdit, _IncludeEditButton)
        SetButtonVisibility(_Toolbar.cmdDelete, _IncludeDeleteButton)

        SetButtonVisibility(_Toolbar.cmdSave, _IncludeSaveAndUndoButtons)
        SetButtonVisibility(_Toolbar.cmdUndo, _IncludeSaveAndUndoButtons)

        SetButtonVisibility(_Toolbar.cmdFirst, _IncludeNavigationButtons)
        SetButtonVisibility(_Toolbar.cmdPrevious, _IncludeNavigationButtons)
        SetButtonVisibility(_Toolbar.cmdNext, _IncludeNavigationButtons)
        SetButtonVisibility(_Toolbar.cmdLast, _IncludeNavigationButtons)

        'Now reorganize the order that the buttons appear on.
        If _ShowBrowseBeforeNew Then
            ' Item names are compared case-insensitively, so this depends on the toolbar's items
            ' being named cmdNew and cmdBrowse.
            If _Toolbar.LinksPersistInfo(0).Item.Name.Equals("cmdNew", StringComparison.OrdinalIgnoreCase) = True Then
                'The browse button should be behind the new button so move it forward.
                Dim TempInfo As LinkPersistInfo = _Toolbar.LinksPersistInfo(0)
                _Toolbar.LinksPersistInfo.RemoveAt(0)
                _Toolbar.LinksPersistInfo.Insert(1, TempInfo)
            End If
        Else
            If _Toolbar.LinksPersistInfo(0).Item.Name.Equals("cmdBrowse", StringComparison.OrdinalIgnoreCase) = True Then
                'The new button should be behind the browse button so move it forward.
                Dim TempInfo As LinkPersistInfo = _Toolbar.LinksPersistInfo(0)
                _Toolbar.LinksPersistInfo.RemoveAt(0)
                _Toolbar.LinksPersistInfo.Insert(1, TempInfo)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each flag starts False and turns True as soon as any business object in the matching form
    ''' list qualifies, so an empty list leaves that button disabled. New and Delete allow editing
    ''' in progress when AllowMultipleModifiedRecords is True, but Edit always requires an idle
    ''' object with rows. Save and Undo need any dirty object. Navigation buttons are refreshed at
    ''' the end through HandleNavigated.
    ''' </summary>
    Private Sub HandleEditingStateChanged(ByVal e As EditingStateChangedEventArgs) Handles _ParentForm.FormEditingStateChanged
        Dim CurrentBO As BusinessLayer
        Dim NewEnabled As Boolean = False
        Dim BrowseEnabled As Boolean = False
        Dim EditEnabled As Boolean = False
        Dim DeleteEnabled As Boolean = False
        Dim SaveEnabled As Boolean = False
        Dim UndoEnabled As Boolean = False

        ' Browse follows the state carried by the event arguments, not the states of the business
        ' objects in the lists.
        If e.EditingState = BusinessEditingState.None Then
            BrowseEnabled = True
        End If
        For Each CurrentBO In ParentForm.GetListOfAddBOs
            If CurrentBO.EditingState = BusinessEditingState.None OrElse _AllowMultipleModifiedRecords Then
                NewEnabled = True
                Exit For
            End If
        Next
        For Each CurrentBO In ParentForm.GetListOfDeleteBOs
            ' Delete also needs at least one row. For example, an idle business object with Count
            ' 0 leaves Delete disabled.
            If CurrentBO.Count > 0 AndAlso (CurrentBO.EditingState = BusinessEditingState.None OrElse _AllowMultipleModifiedRecords) Then
                DeleteEnabled = True
                Exit For
            End If
        Next
        For Each CurrentBO In ParentForm.GetListOfEditBOs
            If CurrentBO.Count > 0 AndAlso CurrentBO.EditingState = BusinessEditingState.None Then
                EditEnabled = True
                Exit For
            End If
        Next
        For Each CurrentBO In ParentForm.GetListOfSaveBOs
            If CurrentBO.IsDirty = True Then
                SaveEnabled = True
                Exit For
            End If
        Next
        For Each CurrentBO In ParentForm.GetListOfUndoBOs
            If CurrentBO.IsDirty = True Then
                UndoEnabled = True
                Exit For
            End If
        Next

        'Now set the enable property for the buttons using these local variables instead
        'of the actual properties.  This avoids an endless thrashing loop of the ui with many
        'enable calls when none of the information has actually changed.
        If _Toolbar.cmdBrowse.Enabled <> BrowseEnabled Then
            _Toolbar.cmdBrowse.Enabled = BrowseEnabled
        End If
        If _Toolbar.cmdNew.Enabled <> NewEnabled Then
            _Toolbar.cmdNew.Enabled = NewEnabled
        End If
        If _Toolbar.cmdEdit.Enabled <> EditEnabled Then
            _Toolbar.cmdEdit.Enabled = EditEnabled
        End If
        If _Toolbar.cmdDelete.Enabled <> DeleteEnabled Then
            _Toolbar.cmdDelete.Enabled = DeleteEnabled
        End If
        If _Toolbar.cmdSave.Enabled <> SaveEnabled Then
            _Toolbar.cmdSave.Enabled = SaveEnabled
        End If
        If _Toolbar.cmdUndo.Enabled <> UndoEnabled Then
            _Toolbar.cmdUndo.Enabled = UndoEnabled
        End If

        'Since buttons may have been enabled/disabled based on their navigation properties, go ahead
        'and adjust these enabled settings as well.
        HandleNavigated(Nothing)
    End Sub

    ''' <summary>
    ''' Same test the editing-state handler uses for Save. HandleNavigated calls it to block record
    ''' movement while unsaved changes exist.
    ''' </summary>
    Private Function IsSaveEnabled() As Boolean
        Dim SaveEnabled As Boolean = False
        Dim CurrentBO As BusinessLayer
        For Each CurrentBO In ParentForm.GetListOfSaveBOs
            If CurrentBO.IsDirty = True Then
                SaveEnabled = True
                Exit For
            End If
        Next
        Return SaveEnabled
    End Function

    ''' <summary>
    ''' Navigation is allowed only when nothing is dirty or multiple modified records are permitted.
    ''' The loop always exits after the first business object in the navigate list, because Exit For
    ''' sits outside the If. If that object is editing and multiples are not allowed, all four
    ''' buttons stay disabled. The event argument is never read, which lets the editing-state
    ''' handler pass Nothing.
    ''' </summary>
    Private Sub HandleNavigated(ByVal e As NavigatedEventArgs) Handles _ParentForm.FormNavigated
        Dim FirstEnabled As Boolean = False
        Dim PreviousEnabled As Boolean = False
        Dim NextEnabled As Boolean = False
        Dim LastEnabled As Boolean = False

        'Since all of the BO's share the same current row index and row count, all you have to do
        'is look at the first BO to see what the next and previous buttons should be enabled to.
        If IsSaveEnabled() = False OrElse _AllowMultipleModifiedRecords Then
            For Each CurrentBO As BusinessLayer In ParentForm.GetListOfNavigateBOs
                If CurrentBO.EditingState = BusinessEditingState.None OrElse _AllowMultipleModifiedRecords Then
                    'This BO is navigatable.  All other BO's simply follow this one.
                    Dim CurrentIndex As Integer = CurrentBO.CurrentRowIndex
                    Dim RowCount As Integer = CurrentBO.Count
                    ' Worked cases: with RowCount 5 and CurrentIndex 4, Next and Last are off
                    ' while First and Previous are on. At CurrentIndex 0 it is the reverse. With
                    ' RowCount 1 or 0, all four stay off.
                    If RowCount > 0 AndAlso CurrentIndex < (RowCount - 1) Then
                        LastEnabled = True
                        NextEnabled = True
                    End If
                    If RowCount > 0 AndAlso CurrentIndex > 0 Then
                        FirstEnabled = True
                        PreviousEnabled = True
                    End If
                End If
                Exit For
            Next
        End If

        'Now set the enable property for the buttons using these local variables instead
        'of the actual properties.  This avoids an endless thrashing loop of the ui with many
        'enable calls when none of the information has actually changed.
        If _Toolbar.cmdFirst.Enabled <> FirstEnabled Then
            _Toolbar.cmdFirst.Enabled = FirstEnabled
        End If
        If _Toolbar.cmdPrevious.Enabled <> PreviousEnabled Then
            _Toolbar.cmdPrevious.Enabled = PreviousEnabled
        End If
        If _Toolbar.cmdNext.Enabled <> NextEnabled Then
            _Toolbar.cmdNext.Enabled = NextEnabled
        End If
        If _Toolbar.cmdLast.Enabled <> LastEnabled Then
            _Toolbar.cmdLast.Enabled = LastEnabled
        End If
    End Sub
#End Region

#Region " IInitOnFormLoad Implementation "
    ''' <summary>
    ''' The priority is fixed at 0, and assignments to it are ignored.
    ''' </summary>
    Private Property IInitOnFormLoad_InitializationPriority() As Integer Implements IInitOnFormLoad.InitializationPriority
        Get
            Return 0
        End Get
        Set(value As Integer)
        End Set
    End Property
    ''' <summary>
    ''' Called by the form during load after ParentContainer registered this component. When there
    ''' is no primary business object, the handler runs as if nothing were being edited, so Browse
    ''' starts enabled. The other buttons still follow the form's business object lists.
    ''' </summary>
    Private Sub IInitOnFormLoad_InitializeObject() Implements IInitOnFormLoad.InitializeObject
        If Not _PrimaryBusinessObject Is Nothing Then
            HandleEditingStateChanged(New EditingStateChangedEventArgs(_PrimaryBusinessObject, _PrimaryBusinessObject.EditingState))
        Else
            HandleEditingStateChanged(New EditingStateChangedEventArgs(Nothing, BusinessEditingState.None))
        End If
    End Sub
    Private Event ParentFormLoading() Implements IInitOnFormLoad.ParentFormLoading
    Private Sub RaiseParentFormLoadingEvent() Implements IInitOnFormLoad.RaiseParentFormLoadingEvent
    End Sub
#End Region

End Class
