Imports System.ComponentModel
Imports VelmeNex.StrataFrame.Business

Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' The settings of a modal browse: which fields the user searches on, how the results show,
    ''' and the business object that receives the chosen records. A subclass shows its window.
    ''' </summary>
    Public MustInherit Class BrowseDialog
        Inherits Component

#Region " Events "

        ''' <summary>
        ''' Raised as each record is put into the browse results.
        ''' </summary>
        Public Event RowPopulating(ByVal e As RowPopulatingEventArgs)

#End Region

#Region " Declarations "

        ''' <summary>
        ''' The business object that OK fills with the results, positioned on the chosen record.
        ''' </summary>
        Protected _BusinessObject As BusinessLayer = Nothing

#End Region

#Region " Constructors "

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New()
            Container.Add(Me)
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' The business object that receives the results when the user picks a record; its type
        ''' also runs the searches.
        ''' </summary>
        <Description("The business object filled with the results and moved to the record the user picks.")> _
        Public Property BusinessObjectToPopulate() As BusinessLayer
            Get
                Return _BusinessObject
            End Get
            Set(ByVal value As BusinessLayer)
                _BusinessObject = value
            End Set
        End Property

        ''' <summary>
        ''' The fields the user searches on, in display order.
        ''' </summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property SearchFields() As New SearchFieldCollection

        ''' <summary>
        ''' The columns of the results and the fields that fill them.
        ''' </summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property BrowseResultsLayout() As New BrowseResultsPopulationSettings

        ''' <summary>
        ''' The window's size and panels; the window uses the default layout when this is Nothing.
        ''' </summary>
        Public Property FormLayout() As BrowseDialogLayoutSettings = New BrowseDialogLayoutSettings

        ''' <summary>
        ''' The registry key, under HKEY_CURRENT_USER, that keeps the window's splitter positions
        ''' and search field choices; when empty, nothing is kept.
        ''' </summary>
        <DefaultValue("")> _
        Public Property RegistryKey() As String = ""

        ''' <summary>
        ''' Whether the user can choose a search type for each field.
        ''' </summary>
        <DefaultValue(True)> _
        Public Property AdvancedOptions() As Boolean = True

        ''' <summary>
        ''' Whether the Hide Results button shows.
        ''' </summary>
        <DefaultValue(True)> _
        Public Property AllowHideResults() As Boolean = True

        ''' <summary>
        ''' Whether the results start hidden, showing with the first search.
        ''' </summary>
        <DefaultValue(False)> _
        Public Property ResultsHiddenOnLoad() As Boolean = False

        ''' <summary>
        ''' The most records a search returns; 0 returns all.
        ''' </summary>
        <DefaultValue(0)> _
        Public Property MaximumReturnedRecords() As Integer = 0

        ''' <summary>
        ''' The fields the results are ordered by, separated by commas.
        ''' </summary>
        <DefaultValue("")> _
        Public Property OrderBy() As String = ""

        ''' <summary>
        ''' Whether text is searched without regard to case.
        ''' </summary>
        <DefaultValue(False)> _
        Public Property ForceCaseInsensitive() As Boolean = False

        ''' <summary>
        ''' Whether the result rows alternate between LedgerCardColor1 and LedgerCardColor2.
        ''' </summary>
        <DefaultValue(False)> _
        Public Property ViewResultsAsLedgerCard() As Boolean = False

        Public Property LedgerCardColor1() As Color = Color.White

        Public Property LedgerCardColor2() As Color = Color.FromArgb(234, 242, 234)

        <DefaultValue("Browse")> _
        Public Property HeaderTitle() As String = "Browse"

        <DefaultValue("Use the search fields below to find the desired records.")> _
        Public Property HeaderDetailText() As String = "Use the search fields below to find the desired records."

        ''' <summary>
        ''' The image at the right of the window's header; the window's own when Nothing.
        ''' </summary>
        <DefaultValue(GetType(Image), Nothing)> _
        Public Property HeaderImage() As Image = Nothing

        ''' <summary>
        ''' The full type name of a BrowseDialogInformationPanel subclass shown in the layout's
        ''' information panel; none when empty.
        ''' </summary>
        <DefaultValue("")> _
        Public Property InformationPanel() As String = ""

#End Region

#Region " Methods "

        ''' <summary>
        ''' Shows the dialog without searching first.
        ''' </summary>
        Public Overridable Function ShowDialog() As DialogResult
            Return Me.ShowDialog(False)
        End Function

        ''' <summary>
        ''' Shows the dialog, searching with the initial values at once when PopulateOnShow; on OK
        ''' the business object holds the results on the chosen record.
        ''' </summary>
        Public MustOverride Function ShowDialog(ByVal PopulateOnShow As Boolean) As DialogResult

        ''' <summary>
        ''' Whether this is a subclass that sets up its own settings rather than a dialog set up
        ''' on a form.
        ''' </summary>
        Protected Overridable Function IsInheritedBrowseDialog() As Boolean
            Return False
        End Function

        Protected Sub RaiseRowPopulatingEvent(ByVal e As RowPopulatingEventArgs)
            RaiseEvent RowPopulating(e)
        End Sub

#End Region

    End Class

End Namespace
