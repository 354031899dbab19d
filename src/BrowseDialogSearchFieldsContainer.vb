' Hosts a "Search Criteria" group inside an auto-scrolling panel that fills the control.
' FieldPanel exposes the group so callers can place field editors in it.
Imports DevExpress.XtraEditors
Imports System.Windows.Forms
Imports VelmeNex.StrataFrame.Extensibility

<System.ComponentModel.ToolboxItem(False)> _
<HideFromExtensibility()> _
Public Class BrowseDialogSearchFieldsContainer
    Inherits System.Windows.Forms.UserControl
    Public ReadOnly Property FieldPanel() As System.Windows.Forms.Control
        Get
            Return grpContent
        End Get
    End Property


    Public Sub New(ByVal BrowseForm As BrowseDialogWindow)
        Me.InitializeComponent()

        ' The panel is built here after InitializeComponent; the 10-pixel bottom padding leaves
        ' space below the group when it is scrolled.
        Me.pnlContent = New DevExpress.XtraEditors.PanelControl
        Me.pnlContent.AutoScroll = True
        Me.pnlContent.Padding = New System.Windows.Forms.Padding(0, 0, 0, 10)
        Me.Controls.Add(Me.pnlContent)
        Me.pnlContent.Dock = System.Windows.Forms.DockStyle.Fill

        Me.grpContent = New GroupControl
        Me.grpContent.Text = "Search Criteria"
        Me.pnlContent.Controls.Add(Me.grpContent)

    End Sub

    Private Sub pnlContent_Scroll(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.XtraScrollEventArgs) Handles pnlContent.Scroll
        ' Refreshing the parent after each scroll makes the area around the panel redraw.
        Me.Parent.Refresh()
    End Sub

End Class
