Partial Class BrowseDialogSearchFieldsContainer
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'BrowseDialogSearchFieldsContainer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Name = "BrowseDialogSearchFieldsContainer"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpContent As DevExpress.XtraEditors.GroupControl
    Friend WithEvents pnlContent As DevExpress.XtraEditors.PanelControl

End Class
