Imports DevExpress.XtraBars
Imports Mono.Data.Sqlite
Imports VelmeNex.StrataFrame.Win32

''' <summary>
''' A BaseForm over the test customers with a MaintenanceFormBarManager, run from its toolbar.
''' </summary>
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' The form, with the customers as its primary business object, and the manager that builds its
    ''' toolbar are shared by every test. xUnit creates them afresh for each test.
    ''' </summary>
    Private ReadOnly _Connection As SqliteConnection = TestDatabase.Open()
    Private ReadOnly _Form As New BaseForm()
    Private ReadOnly _Customers As New CustomersBO()
    Private ReadOnly _Manager As New MaintenanceFormBarManager()

    ''' <summary>
    ''' The customers are filled before any test shows the form. The toolbar therefore starts on the
    ''' first of four records.
    ''' </summary>
    Public Sub New()
        _Form.PrimaryBusinessObject = _Customers
        _Manager.Form = _Form
        _Manager.ParentContainer = _Form
        _Customers.FillAll()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Form.Dispose()
        _Connection.Dispose()
    End Sub

    Private Function Strip() As ToolStrip
        ' The toolbar is the first ToolStrip inside any BarDockControl on the form. First throws
        ' if none exists.
        Return _Form.Controls.OfType(Of BarDockControl).SelectMany(Function(Dock) Dock.Controls.OfType(Of ToolStrip)).First()
    End Function

    ''' <summary>The captions of the shown buttons in toolbar order; with Enabled True only the enabled ones.</summary>
    Private Function Buttons(Optional ByVal Enabled As Boolean = False) As String
        ' A toolbar button counts as shown when the manager's item with the same caption has
        ' Visibility Always. With Enabled False, every shown button is listed whether enabled or
        ' not.
        Dim Shown = Strip().Items.OfType(Of ToolStripButton).Where(Function(View) _Manager.Items.First(Function(Item) Item.Caption = View.Text).Visibility = BarItemVisibility.Always)
        Return String.Join(",", Shown.Where(Function(View) View.Enabled OrElse Not Enabled).Select(Function(View) View.Text))
    End Function

    Private Sub Click(ByVal Caption As String)
        ' PerformClick raises the button's click, so each test drives the manager through its own
        ' toolbar. First throws on an unknown caption.
        Strip().Items.Cast(Of ToolStripItem).First(Function(View) View.Text = Caption).PerformClick()
    End Sub

    <Fact>
    Public Sub NewTypeAndSaveStoresTheRecordAndTheButtonsFollowTheState()
        Dim NameEdit As New TextEdit() With {.BusinessObject = _Customers, .BindingField = "Name"}
        _Form.Controls.Add(NameEdit)
        _Form.Show()
        Assert.Equal("New,Edit,Delete,Next,Last", Buttons(True))

        ' Adding leaves only Save and Undo enabled. Text typed into the bound editor becomes the
        ' saved name.
        Click("New")
        Assert.Equal("Save,Undo", Buttons(True))
        NameEdit.Text = "Zed, Zora"
        Click("Save")
        Using Command As New SqliteCommand("SELECT COUNT(*) FROM Customers WHERE Name = 'Zed, Zora'", _Connection)
            ' The count is read straight from the table through the connection and compared as a
            ' Long.
            Assert.Equal(1L, Command.ExecuteScalar())
        End Using
        ' The new record is last, so only backward navigation stays enabled.
        Assert.Equal("New,Edit,Delete,First,Previous", Buttons(True))

        Click("First")
        Click("Next")
        Assert.Equal("Jones, Bob", NameEdit.Text)
        Click("Edit")
        NameEdit.Text = "Jones, Bo"
        Click("Undo")
        Assert.Equal("Jones, Bob", _Customers.Name)
        Click("Delete")
        Click("Last")
        ' Four seeded records plus one added, minus the deleted "Jones, Bob", gives 4. Last lands
        ' on the added record.
        Assert.Equal(4, _Customers.Count)
        Assert.Equal("Zed, Zora", NameEdit.Text)
    End Sub

    <Fact>
    Public Sub CheckEditTakesItsLocalizedTextWhenTheFormLoads()
        ' The key and its text are in place before Show, and the text is applied when the form
        ' loads. Finally removes the entry so the shared dictionary does not carry it into other
        ' tests.
        Dim ActiveCheck As New CheckEdit() With {.LocalizationKey = "FormTests.Active", .ParentContainer = _Form}
        Localization.LocalizedTexts.Item("FormTests.Active") = "Active customer"
        Try
            _Form.Controls.Add(ActiveCheck)
            _Form.Show()
            Assert.Equal("Active customer", ActiveCheck.Text)
        Finally
            Localization.LocalizedTexts.Remove("FormTests.Active")
        End Try
    End Sub

    <Fact>
    Public Sub IncludeFlagsHideButtonsAndShowBrowseBeforeNewSwapsTheFirstTwo()
        _Form.Show()
        _Manager.IncludeEditButton = False
        _Manager.IncludeNavigationButtons = False
        ' The Browse button appears only while a BrowseDialog is assigned, and ShowBrowseBeforeNew
        ' decides whether it comes before or after New.
        _Manager.BrowseDialog = New BrowseDialog()
        _Manager.ShowBrowseBeforeNew = True
        Assert.Equal("Browse,New,Delete,Save,Undo", Buttons())
        _Manager.ShowBrowseBeforeNew = False
        Assert.Equal("New,Browse,Delete,Save,Undo", Buttons())
        _Manager.IncludeNewButton = False
        _Manager.IncludeDeleteButton = False
        _Manager.IncludeSaveAndUndoButtons = False
        _Manager.BrowseDialog = Nothing
        Assert.Equal("", Buttons())
    End Sub

    <Fact>
    Public Sub AllowMultipleModifiedRecordsKeepsNewDeleteAndNavigationWhileAdding()
        ' With this flag, adding also keeps New, Delete and backward navigation enabled; Edit
        ' stays off.
        _Manager.AllowMultipleModifiedRecords = True
        _Form.Show()
        Click("New")
        Assert.Equal("New,Delete,Save,Undo,First,Previous", Buttons(True))
    End Sub

    <Fact>
    Public Sub ObjectsInitializeByPriorityEachLoadingBeforeInitializing()
        ' Priority 50 goes before 200. Early's handler sees its text not yet localized, so it
        ' loads before it initializes. Late's handler already sees "E", so Early has fully
        ' initialized before Late loads.
        Dim Order As New List(Of String)
        Dim Late As New CheckEdit() With {.InitializationPriority = 200, .ParentContainer = _Form}
        Dim Early As New CheckEdit() With {.InitializationPriority = 50, .LocalizationKey = "FormTests.Early", .ParentContainer = _Form}
        AddHandler Late.ParentFormLoading, Sub() Order.Add("Late " & (Early.Text = "E"))
        AddHandler Early.ParentFormLoading, Sub() Order.Add("Early " & (Early.Text = "E"))
        Localization.LocalizedTexts.Item("FormTests.Early") = "E"
        Try
            _Form.Show()
        Finally
            Localization.LocalizedTexts.Remove("FormTests.Early")
        End Try
        Assert.Equal({"Early False", "Late True"}, Order)
    End Sub

    <Fact>
    Public Sub RegistryRepositoryReadsBackWhatItWroteAndDefaultsUnderAnEmptyKey()
        ' Values go under the current user's registry at this key. Empty has no RegistryKey, and
        ' after writing Distance 7 it still reads back the default 5. Finally deletes the whole
        ' test subtree.
        Dim Repository As New RegistryRepository() With {.RegistryKey = "Software\VelmeNexTests\FormTests"}
        Dim Empty As New RegistryRepository()
        Try
            Repository.WriteValue("Distance", 120)
            Repository.WriteValue("Fields", New String() {"Name", "Since"})
            Assert.Equal(120, Repository.ReadInt32("Distance", 5))
            Assert.Equal({"Name", "Since"}, Repository.ReadStringArray("Fields", Nothing))
            Assert.Equal(5, Repository.ReadInt32("Missing", 5))
            Empty.WriteValue("Distance", 7)
            Assert.Equal(5, Empty.ReadInt32("Distance", 5))
        Finally
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\VelmeNexTests")
        End Try
    End Sub

End Class
