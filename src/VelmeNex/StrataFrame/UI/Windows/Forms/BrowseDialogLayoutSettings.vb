Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' What a panel of the browse dialog window holds.
    ''' </summary>
    Public Enum BrowseDialogLayoutType
        SearchFields
        ResultsGrid
        InformationPanel
    End Enum

    ''' <summary>
    ''' The layout of the browse dialog window: its size, which panels show, what each holds and
    ''' where the splitters start.
    ''' </summary>
    Public Class BrowseDialogLayoutSettings

#Region " Properties "

        Public Property FormSize() As Size = New Size(670, 566)

        Public Property AllowFormResize() As Boolean = True

        ''' <summary>
        ''' Whether the panel to the right of the top and bottom panels shows.
        ''' </summary>
        Public Property ShowSidePanel() As Boolean = False

        Public Property ShowBottomPanel() As Boolean = True

        Public Property TopPanelContents() As BrowseDialogLayoutType = BrowseDialogLayoutType.SearchFields

        Public Property BottomPanelContents() As BrowseDialogLayoutType = BrowseDialogLayoutType.ResultsGrid

        Public Property SidePanelContents() As BrowseDialogLayoutType = BrowseDialogLayoutType.InformationPanel

        ''' <summary>
        ''' The splitter position between the top and bottom panels, until one is saved.
        ''' </summary>
        Public Property LeftSplitterDistance() As Integer = 172

        ''' <summary>
        ''' The splitter position before the side panel, until one is saved.
        ''' </summary>
        Public Property SideSplitterDistance() As Integer = 407

#End Region

    End Class

End Namespace
