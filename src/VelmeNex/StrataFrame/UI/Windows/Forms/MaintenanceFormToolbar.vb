Imports DevExpress.XtraBars
Imports VelmeNex.StrataFrame.Business

Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' The bar of a MaintenanceFormBarManager: New, Browse, Edit, Delete, Save, Undo and the
    ''' navigation buttons, each running the matching action of the manager's form.
    ''' </summary>
    Public Class MaintenanceFormToolbar
        Inherits Bar

#Region " Declarations "

        ''' <summary>
        ''' Declared WithEvents so the Handles clauses below attach each ItemClick handler;
        ''' assigning another item to one of these fields moves its handler to that item.
        ''' </summary>
        Friend WithEvents cmdNew As BarButtonItem
        Friend WithEvents cmdBrowse As BarButtonItem
        Friend WithEvents cmdEdit As BarButtonItem
        Friend WithEvents cmdDelete As BarButtonItem
        Friend WithEvents cmdSave As BarButtonItem
        Friend WithEvents cmdUndo As BarButtonItem
        Friend WithEvents cmdFirst As BarButtonItem
        Friend WithEvents cmdPrevious As BarButtonItem
        Friend WithEvents cmdNext As BarButtonItem
        Friend WithEvents cmdLast As BarButtonItem

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Creates the buttons and links them, New and Browse first.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' Ids run 0 to 9 in creation order. CreateButton sets only Id, Name and Caption, so
            ' the buttons carry no glyph or shortcut. This constructor puts them only in
            ' LinksPersistInfo, not in any manager's Items.
            Me.cmdNew = CreateButton(0, "cmdNew", "New")
            Me.cmdBrowse = CreateButton(1, "cmdBrowse", "Browse")
            Me.cmdEdit = CreateButton(2, "cmdEdit", "Edit")
            Me.cmdDelete = CreateButton(3, "cmdDelete", "Delete")
            Me.cmdSave = CreateButton(4, "cmdSave", "Save")
            Me.cmdUndo = CreateButton(5, "cmdUndo", "Undo")
            Me.cmdFirst = CreateButton(6, "cmdFirst", "First")
            Me.cmdPrevious = CreateButton(7, "cmdPrevious", "Previous")
            Me.cmdNext = CreateButton(8, "cmdNext", "Next")
            Me.cmdLast = CreateButton(9, "cmdLast", "Last")

            Me.BarName = "Maintenance"
            Me.Text = "Maintenance"
            Me.DockStyle = BarDockStyle.Top
            Me.OptionsBar.AllowQuickCustomization = False
            ' The array order is the button order on the bar. BeginGroup on Save and on First
            ' splits the ten links into three groups: New, Browse, Edit, Delete; then Save, Undo;
            ' then First, Previous, Next, Last.
            Me.LinksPersistInfo.AddRange(New LinkPersistInfo() { _
                New LinkPersistInfo(Me.cmdNew), New LinkPersistInfo(Me.cmdBrowse), _
                New LinkPersistInfo(Me.cmdEdit), New LinkPersistInfo(Me.cmdDelete), _
                New LinkPersistInfo(Me.cmdSave) With {.BeginGroup = True}, New LinkPersistInfo(Me.cmdUndo), _
                New LinkPersistInfo(Me.cmdFirst) With {.BeginGroup = True}, New LinkPersistInfo(Me.cmdPrevious), _
                New LinkPersistInfo(Me.cmdNext), New LinkPersistInfo(Me.cmdLast)})
        End Sub

        ''' <summary>
        ''' Shared, so it uses no state of the bar; it runs from the constructor, before the bar has
        ''' any manager.
        ''' </summary>
        Private Shared Function CreateButton(ByVal Id As Integer, ByVal Name As String, ByVal Caption As String) As BarButtonItem
            Return New BarButtonItem() With {.Id = Id, .Name = Name, .Caption = Caption}
        End Function

#End Region

#Region " Properties "

        ''' <summary>
        ''' The manager that shows this bar.
        ''' </summary>
        Private ReadOnly Property MaintenanceManager() As DevEx.MaintenanceFormBarManager
            Get
                ' TryCast gives Nothing while the bar has no manager or its manager is some other
                ' kind of BarManager; every handler below then does nothing instead of throwing.
                Return TryCast(Me.Manager, DevEx.MaintenanceFormBarManager)
            End Get
        End Property

        ''' <summary>
        ''' The form whose actions the buttons run.
        ''' </summary>
        Private ReadOnly Property ParentForm() As BaseForm
            Get
                ' Without a maintenance manager there is no form, so New, Edit, Delete, Save, Undo
                ' and the navigation buttons all fall through silently.
                If Me.MaintenanceManager Is Nothing Then Return Nothing
                Return Me.MaintenanceManager.ParentForm
            End Get
        End Property

#End Region

#Region " Button Handlers "

        ''' <summary>
        ''' Each handler looks the form up again at click time, so a bar created before it is given
        ''' to its manager, or moved to another one, acts on the current manager's form.
        ''' </summary>
        Private Sub cmdNew_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles cmdNew.ItemClick
            If Me.ParentForm IsNot Nothing Then Me.ParentForm.Add()
        End Sub

        Private Sub cmdBrowse_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles cmdBrowse.ItemClick
            ' Browse is the only button that goes to the manager rather than the form; it does
            ' nothing when the manager has no BrowseDialog.
            If Me.MaintenanceManager IsNot Nothing AndAlso Me.MaintenanceManager.BrowseDialog IsNot Nothing Then
                Me.MaintenanceManager.BrowseDialog.ShowDialog(False)
            End If
        End Sub

        Private Sub cmdEdit_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles cmdEdit.ItemClick
            If Me.ParentForm IsNot Nothing Then Me.ParentForm.Edit()
        End Sub

        Private Sub cmdDelete_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles cmdDelete.ItemClick
            If Me.ParentForm IsNot Nothing Then Me.ParentForm.Delete()
        End Sub

        Private Sub cmdSave_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles cmdSave.ItemClick
            If Me.ParentForm IsNot Nothing Then Me.ParentForm.Save()
        End Sub

        Private Sub cmdUndo_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles cmdUndo.ItemClick
            If Me.ParentForm IsNot Nothing Then Me.ParentForm.Undo()
        End Sub

        Private Sub cmdFirst_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles cmdFirst.ItemClick
            ' The four navigation buttons differ only in the direction they pass; Previous maps to
            ' Prior.
            If Me.ParentForm IsNot Nothing Then Me.ParentForm.Navigate(BusinessNavigationDirection.First)
        End Sub

        Private Sub cmdPrevious_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles cmdPrevious.ItemClick
            If Me.ParentForm IsNot Nothing Then Me.ParentForm.Navigate(BusinessNavigationDirection.Prior)
        End Sub

        Private Sub cmdNext_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles cmdNext.ItemClick
            If Me.ParentForm IsNot Nothing Then Me.ParentForm.Navigate(BusinessNavigationDirection.Next)
        End Sub

        Private Sub cmdLast_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles cmdLast.ItemClick
            If Me.ParentForm IsNot Nothing Then Me.ParentForm.Navigate(BusinessNavigationDirection.Last)
        End Sub

#End Region

    End Class

End Namespace
