<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BrowseDialogWindow
    Inherits StandardForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BrowseDialogWindow))
        Me.tmFocus = New System.Windows.Forms.Timer(Me.components)
        Me.MyWaitWindow = New VelmeNex.StrataFrame.Messaging.WaitWindow(Me.components)
        Me.tmAutoSearch = New System.Windows.Forms.Timer(Me.components)
        Me.MainSplit = New DevExpress.XtraEditors.SplitContainerControl
        Me.LeftSplit = New DevExpress.XtraEditors.SplitContainerControl
        Me.cmdCancel = New SimpleButton
        Me.cmdOK = New SimpleButton
        Me.chkAdvanced = New CheckEdit
        Me.grdHeader = New GradientFormHeader(Me.components)
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar1 = New DevExpress.XtraBars.Bar
        Me.cmdSearch = New DevExpress.XtraBars.BarButtonItem
        Me.cmdClear = New DevExpress.XtraBars.BarButtonItem
        Me.cmdHideResults = New DevExpress.XtraBars.BarButtonItem
        Me.cmdSearchFields = New DevExpress.XtraBars.BarButtonItem
        Me.FieldSelectionPopup = New DevExpress.XtraBars.PopupControlContainer(Me.components)
        Me.BrowseDialogFieldSelection1 = New BrowseDialogFieldSelection
        Me.Bar2 = New DevExpress.XtraBars.Bar
        Me.lblResults = New DevExpress.XtraBars.BarStaticItem
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl
        Me.SmallImages = New DevExpress.Utils.ImageCollection(Me.components)
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
        Me.BrowseRegistry = New VelmeNex.StrataFrame.Win32.RegistryRepository(Me.components)
        CType(Me.MainSplit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainSplit.SuspendLayout()
        CType(Me.LeftSplit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LeftSplit.SuspendLayout()
        CType(Me.chkAdvanced.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FieldSelectionPopup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FieldSelectionPopup.SuspendLayout()
        CType(Me.SmallImages, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MyWaitWindow
        '
        Me.MyWaitWindow.AutoSizeForm = True
        Me.MyWaitWindow.DisplayTitle = True
        Me.MyWaitWindow.Message = "Searching for records, please wait..."
        Me.MyWaitWindow.MessageFont = New System.Drawing.Font("Arial", 9.0!)
        Me.MyWaitWindow.ShowInScreen = False
        Me.MyWaitWindow.SynchronizingObject = Me
        Me.MyWaitWindow.Title = "Searching..."
        Me.MyWaitWindow.TitleFont = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.MyWaitWindow.WaitWindowLocation = VelmeNex.StrataFrame.Messaging.MessagingCardinalPosition.MiddleCenter
        '
        'tmAutoSearch
        '
        Me.tmAutoSearch.Interval = 250
        '
        'MainSplit
        '
        Me.MainSplit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.MainSplit.Location = New System.Drawing.Point(0, 86)
        Me.MainSplit.Name = "MainSplit"
        '
        '
        '
        Me.MainSplit.Panel1.Controls.Add(Me.LeftSplit)
        Me.MainSplit.Panel1.Text = "SplitContainerControl1_Panel1"
        Me.MainSplit.Panel2.Text = "SplitContainerControl1_Panel2"
        Me.MainSplit.Size = New System.Drawing.Size(654, 382)
        Me.MainSplit.SplitterPosition = 407
        Me.MainSplit.TabIndex = 6
        Me.MainSplit.Text = "SplitContainerControl1"
        '
        'LeftSplit
        '
        Me.LeftSplit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LeftSplit.Horizontal = False
        Me.LeftSplit.Location = New System.Drawing.Point(0, 0)
        Me.LeftSplit.Name = "LeftSplit"
        '
        '
        '
        Me.LeftSplit.Panel1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.LeftSplit.Panel1.Text = "SplitContainerControl1_Panel1"
        '
        '
        '
        Me.LeftSplit.Panel2.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.LeftSplit.Panel2.Text = "SplitContainerControl1_Panel2"
        Me.LeftSplit.Size = New System.Drawing.Size(403, 378)
        Me.LeftSplit.SplitterPosition = 172
        Me.LeftSplit.TabIndex = 0
        Me.LeftSplit.Text = "SplitContainerControl1"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(571, 387)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.ParentContainer = Me
        Me.cmdCancel.Size = New System.Drawing.Size(73, 23)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Enabled = False
        Me.cmdOK.Location = New System.Drawing.Point(492, 387)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.ParentContainer = Me
        Me.cmdOK.Size = New System.Drawing.Size(73, 23)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "&OK"
        '
        'chkAdvanced
        '
        Me.chkAdvanced.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAdvanced.BusinessObjectEvaluated = True
        Me.chkAdvanced.Location = New System.Drawing.Point(5, 389)
        Me.chkAdvanced.Name = "chkAdvanced"
        Me.chkAdvanced.ParentContainer = Me
        Me.chkAdvanced.Properties.Caption = "Advanced Options"
        Me.chkAdvanced.Size = New System.Drawing.Size(131, 19)
        Me.chkAdvanced.TabIndex = 9
        '
        'grdHeader
        '
        Me.grdHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdHeader.DetailFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdHeader.DetailText = "Use the search fields below to find the desired records."
        Me.grdHeader.HeaderImage = CType(resources.GetObject("grdHeader.HeaderImage"), System.Drawing.Image)
        Me.grdHeader.Location = New System.Drawing.Point(0, 0)
        Me.grdHeader.Name = "grdHeader"
        Me.grdHeader.ParentContainer = Me
        Me.grdHeader.PropertyToLocalize = "Title"
        Me.grdHeader.Size = New System.Drawing.Size(654, 60)
        Me.grdHeader.TabIndex = 10
        Me.grdHeader.TabStop = False
        Me.grdHeader.Title = "Browse Title"
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar1, Me.Bar2})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Images = Me.SmallImages
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.lblResults, Me.cmdSearch, Me.cmdClear, Me.cmdSearchFields, Me.cmdHideResults})
        Me.BarManager1.MaxItemId = 5
        Me.BarManager1.StatusBar = Me.Bar2
        '
        'Bar1
        '
        Me.Bar1.BarName = "Custom 1"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 0
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cmdSearch, "", False, False, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cmdClear, "", False, False, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cmdHideResults, "", True, True, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cmdSearchFields, "", False, False, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph)})
        Me.Bar1.OptionsBar.AllowQuickCustomization = False
        Me.Bar1.OptionsBar.DrawDragBorder = False
        Me.Bar1.OptionsBar.UseWholeRow = True
        Me.Bar1.Text = "Custom 1"
        '
        'cmdSearch
        '
        Me.cmdSearch.Caption = "Search"
        Me.cmdSearch.Hint = "Search using the entered criteria"
        Me.cmdSearch.Id = 1
        Me.cmdSearch.ImageIndex = 0
        Me.cmdSearch.ItemShortcut = New DevExpress.XtraBars.BarShortcut(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Enter), System.Windows.Forms.Keys))
        Me.cmdSearch.Name = "cmdSearch"
        '
        'cmdClear
        '
        Me.cmdClear.Caption = "Clear"
        Me.cmdClear.Hint = "Clears the search criteria"
        Me.cmdClear.Id = 2
        Me.cmdClear.ImageIndex = 1
        Me.cmdClear.ItemShortcut = New DevExpress.XtraBars.BarShortcut(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F6), System.Windows.Forms.Keys))
        Me.cmdClear.Name = "cmdClear"
        '
        'cmdHideResults
        '
        Me.cmdHideResults.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check
        Me.cmdHideResults.Caption = "Hide Results"
        Me.cmdHideResults.Down = True
        Me.cmdHideResults.Hint = "Hides the results pane"
        Me.cmdHideResults.Id = 4
        Me.cmdHideResults.ImageIndex = 3
        Me.cmdHideResults.Name = "cmdHideResults"
        '
        'cmdSearchFields
        '
        Me.cmdSearchFields.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown
        Me.cmdSearchFields.Caption = "Search Fields"
        Me.cmdSearchFields.DropDownControl = Me.FieldSelectionPopup
        Me.cmdSearchFields.Hint = "Customize the fields used for searching"
        Me.cmdSearchFields.Id = 3
        Me.cmdSearchFields.ImageIndex = 2
        Me.cmdSearchFields.Name = "cmdSearchFields"
        '
        'FieldSelectionPopup
        '
        Me.FieldSelectionPopup.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.FieldSelectionPopup.Controls.Add(Me.BrowseDialogFieldSelection1)
        Me.FieldSelectionPopup.Location = New System.Drawing.Point(375, 0)
        Me.FieldSelectionPopup.Manager = Me.BarManager1
        Me.FieldSelectionPopup.Name = "FieldSelectionPopup"
        Me.FieldSelectionPopup.Size = New System.Drawing.Size(260, 187)
        Me.FieldSelectionPopup.TabIndex = 12
        Me.FieldSelectionPopup.Text = "PopupControlContainer1"
        Me.FieldSelectionPopup.Visible = False
        '
        'BrowseDialogFieldSelection1
        '
        Me.BrowseDialogFieldSelection1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BrowseDialogFieldSelection1.Location = New System.Drawing.Point(0, 0)
        Me.BrowseDialogFieldSelection1.Name = "BrowseDialogFieldSelection1"
        Me.BrowseDialogFieldSelection1.ParentContainer = Me
        Me.BrowseDialogFieldSelection1.Size = New System.Drawing.Size(260, 187)
        Me.BrowseDialogFieldSelection1.TabIndex = 0
        '
        'Bar2
        '
        Me.Bar2.BarName = "Custom 2"
        Me.Bar2.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.lblResults)})
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.DrawDragBorder = False
        Me.Bar2.OptionsBar.UseWholeRow = True
        Me.Bar2.Text = "Custom 2"
        '
        'lblResults
        '
        Me.lblResults.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.lblResults.Caption = "Enter search criteria and press the [Enter] key to begin the search"
        Me.lblResults.Id = 0
        Me.lblResults.Name = "lblResults"
        Me.lblResults.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'SmallImages
        '
        Me.SmallImages.ImageStream = CType(resources.GetObject("SmallImages.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.cmdOK)
        Me.PanelControl1.Controls.Add(Me.chkAdvanced)
        Me.PanelControl1.Controls.Add(Me.cmdCancel)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(0, 86)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(654, 420)
        Me.PanelControl1.TabIndex = 11
        Me.PanelControl1.Text = "PanelControl1"
        '
        'BrowseDialogWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(654, 528)
        Me.ControlBox = False
        Me.Controls.Add(Me.FieldSelectionPopup)
        Me.Controls.Add(Me.MainSplit)
        Me.Controls.Add(Me.grdHeader)
        Me.Controls.Add(Me.PanelControl1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.DoubleBuffered = True
        Me.KeyPreview = True
        Me.Name = "BrowseDialogWindow"
        Me.Padding = New System.Windows.Forms.Padding(0, 60, 0, 0)
        Me.RememberFormLocation = False
        Me.Text = ChrW(160)
        CType(Me.MainSplit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainSplit.ResumeLayout(False)
        CType(Me.LeftSplit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LeftSplit.ResumeLayout(False)
        CType(Me.chkAdvanced.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FieldSelectionPopup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FieldSelectionPopup.ResumeLayout(False)
        CType(Me.SmallImages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tmFocus As System.Windows.Forms.Timer
    Friend WithEvents MyWaitWindow As VelmeNex.StrataFrame.Messaging.WaitWindow
    Friend WithEvents tmAutoSearch As System.Windows.Forms.Timer
    Friend WithEvents MainSplit As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents LeftSplit As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents cmdCancel As SimpleButton
    Friend WithEvents chkAdvanced As CheckEdit
    Friend WithEvents cmdOK As SimpleButton
    Friend WithEvents grdHeader As GradientFormHeader
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents lblResults As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents cmdSearch As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SmallImages As DevExpress.Utils.ImageCollection
    Friend WithEvents cmdClear As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cmdSearchFields As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FieldSelectionPopup As DevExpress.XtraBars.PopupControlContainer
    Friend WithEvents BrowseDialogFieldSelection1 As BrowseDialogFieldSelection
    Friend WithEvents BrowseRegistry As VelmeNex.StrataFrame.Win32.RegistryRepository
    Friend WithEvents cmdHideResults As DevExpress.XtraBars.BarButtonItem
End Class
