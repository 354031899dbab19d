Imports VelmeNex.StrataFrame.UI
Imports VelmeNex.StrataFrame.UI.Windows.Forms

''' <summary>
''' List population: ComboBoxEdit from a DataTable, an enum or a business object; EnhancedList
''' from a business object method with RowPopulating customisation.
''' </summary>
Public Class ListTests
    Implements IDisposable

    ''' <summary>
    ''' The underscores and digits in these member names exercise the enum splitting options, and
    ''' the value 60 is the one the enum test reads back as the string "60".
    ''' </summary>
    Public Enum PaymentTerms
        CashOnDelivery = 0
        Net_30 = 30
        DueIn_60Days = 60
    End Enum

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own freshly seeded
    ''' in-memory database.
    ''' </summary>
    Private ReadOnly _Connection As IDisposable = TestDatabase.Open()

    ''' <summary>
    ''' xUnit calls this after each test, and closing the in-memory connection discards its rows.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _Connection.Dispose()
    End Sub

    ''' <summary>
    ''' Turns each entry of the editor's item collection into its text with CStr, so assertions
    ''' compare the list as shown however it was populated.
    ''' </summary>
    Private Shared Function Displays(ByVal Combo As ComboBoxEdit) As String()
        Return Combo.Properties.Items.Cast(Of Object).Select(Function(Item As Object) CStr(Item)).ToArray()
    End Function

    <Fact>
    Public Sub DataTableListsDisplaysAndSelectedValueGivesValueColumn()
        Dim Table As New DataTable
        Table.Columns.Add("Name", GetType(String))
        Table.Columns.Add("Id", GetType(Integer))
        ' The two rows differ in both display and value, so a lookup by index, by value or by text
        ' can each be told apart.
        Table.Rows.Add("Red", 10)
        Table.Rows.Add("Blue", 20)
        Using Combo As New ComboBoxEdit
            Combo.DataSource = Table
            Combo.DisplayMember = "Name"
            Combo.ValueMember = "Id"
            Assert.Equal(New String() {"Red", "Blue"}, Displays(Combo))
            ' Index 1 is the second row, so SelectedValue must come from its Id column (20) rather
            ' than from its display text.
            Combo.SelectedIndex = 1
            Assert.Equal(20, Combo.SelectedValue)
            ' Setting the value looks it up in the ValueMember column, and 10 leads back to the
            ' Red row.
            Combo.SelectedValue = 10
            Assert.Equal("Red", Combo.Text)
            ' The inserted top entry shifts the bound rows down one place: value 20 moves from
            ' index 1 to index 2, which IndexOfValue must report.
            Combo.Items.Insert(0, New ComboBoxItem("(None)", Nothing))
            Assert.True(Combo.Items.ContainsValue(20))
            Assert.Equal(2, Combo.Items.IndexOfValue(20))

            ' Once the data source is cleared, the plain string item has no value behind it, so
            ' selecting it gives a null SelectedValue.
            Combo.DataSource = Nothing
            Combo.Properties.Items.Add("Green")
            Combo.SelectedIndex = 0
            Assert.Null(Combo.SelectedValue)
        End Using
    End Sub

    <Fact>
    Public Sub EnumListOnFormLoadOmitsAndTopsItemsAndFollowsBoundField()
        Dim Customers As New CustomersBO
        Using Form As New BaseForm, Combo As New ComboBoxEdit
            ' The enum list is filled when the form loads, so the combo goes onto the form and
            ' gets its ParentContainer before Show.
            Combo.Name = "cboType"
            Combo.PopulationType = ListPopulationType.EnumType
            Combo.PopulationEnumName = GetType(CustomerTypes).FullName
            Combo.EnumSeparatePascalCase = True
            Combo.EnumItemsToOmit = New String() {"Government"}
            Combo.TopMostItem = New TopMostListItem("(None)", "0")
            Form.Controls.Add(Combo)
            Combo.ParentContainer = Form
            Form.Show()
            ' The expected texts are the top-most item, then Retail and WholesaleBuyer in
            ' declaration order, with Government omitted and WholesaleBuyer split at its capital.
            Assert.Equal(New String() {"(None)", "Retail", "Wholesale Buyer"}, Displays(Combo))

            Combo.BindingField = "CustomerType"
            Combo.BusinessObject = Customers
            Customers.FillAll()
            ' FillAll orders by CustomerId, and the second row has CustomerType 2, so the bound
            ' combo shows the WholesaleBuyer text.
            Customers.MoveAbsolute(1)
            Assert.Equal("Wholesale Buyer", Combo.Text)
            Combo.SelectedIndex = 0
            ' Index 0 is the top-most item with value "0", and writing the binding stores it into
            ' the integer CustomerType, which must then read 0.
            Combo.DataBindings("SelectedValue").WriteValue()
            Assert.Equal(0, Customers.CustomerType)
        End Using
    End Sub

    <Fact>
    Public Sub EnumDisplaysSplitAtCapitalsAndNumbersSortedDescendingAsText()
        Using Combo As New ComboBoxEdit
            Combo.PopulationType = ListPopulationType.EnumType
            Combo.PopulationEnumName = GetType(PaymentTerms).FullName
            Combo.EnumSeparatePascalCase = True
            Combo.EnumTreatNumberAsCap = True
            ' EnumSeparateOccurences = 2 shows up in the expected texts as two spaces at each
            ' split.
            Combo.EnumSeparateOccurences = 2
            Combo.SortDirection = SortOrder.Descending
            ' The descending sort orders by display text (N, D, C), and the String data type makes
            ' each value the enum number as text, so DueIn_60Days, now second, carries "60".
            Combo.ValueMemberDataType = ListValueMemberDataType.String
            Combo.Requery()
            Assert.Equal(New String() {"Net  30", "Due  In  60  Days", "Cash  On  Delivery"}, Displays(Combo))
            Assert.Equal("60", Combo.Items(1).Value)

            ' With digits no longer treated as capitals, they stay attached to the word before
            ' them ("Net30", "In60"), and with Sorted off the items keep declaration order.
            Combo.EnumTreatNumberAsCap = False
            Combo.Sorted = False
            Combo.Requery()
            Assert.Equal(New String() {"Cash  On  Delivery", "Net30", "Due  In60  Days"}, Displays(Combo))
        End Using
    End Sub

    <Fact>
    Public Sub BusinessObjectListTakesParametersFromRequeryOrListPopulating()
        Using Combo As New ComboBoxEdit
            Combo.PopulationType = ListPopulationType.BusinessObject
            ' The text after the semicolon lists the parameter types of the fill method, here a
            ' single Int32 for FillByType.
            Combo.PopulationDataSourceSettings = New ListPopulationSettings With {.BusinessObjectType = GetType(CustomersBO).FullName, .MethodToExecute = "FillByType;System.Int32", .DisplayMember = "Name", .ValueMember = "CustomerId"}
            ' Requery without arguments takes the parameter from this handler, and Retail (1)
            ' matches the first and fourth seed rows in CustomerId order.
            AddHandler Combo.ListPopulating, Sub(e As ListPopulatingEventArgs) e.Parameters(0).Value = CInt(CustomerTypes.Retail)
            Combo.Requery()
            Assert.Equal(New String() {"Smith, Anna", "Brown, Dana"}, Displays(Combo))
            Combo.SelectedIndex = 1
            Assert.Equal(4, CInt(Combo.SelectedValue))

            ' Only the third seed row has type 3, so a single item shows that the argument is used
            ' even though the handler is still attached.
            Combo.Requery(CInt(CustomerTypes.Government))
            Assert.Equal(New String() {"Smithers, Carl"}, Displays(Combo))
        End Using
    End Sub

    <Fact>
    Public Sub EnhancedListFillsColumnsGroupsAppearancesAndSelectedItemValueOnFormLoad()
        Dim Requeried As Integer = 0
        Dim RowChanges As Integer = 0
        Using Form As New BaseForm, List As New EnhancedList
            List.InternalGridView.Columns.Add(New DevExpress.XtraGrid.Columns.GridColumn With {.Caption = "Number", .VisibleIndex = 0})
            List.InternalGridView.Columns.Add(New DevExpress.XtraGrid.Columns.GridColumn With {.Caption = "Customer", .VisibleIndex = 1})
            List.PopulationDataSourceSettings = New ListViewPopulationSettings With {.BusinessObjectType = GetType(CustomersBO).FullName, .MethodToExecute = "FillByType;System.Int32", .ValueMember = "CustomerId"}
            List.PopulationDataSourceSettings.DisplayFieldNames.AddRange({"Name", "CustomerType"})
            ' The first column's text comes from RowPopulating below, which prefixes the row's
            ' value with "#", giving "#1" and "#4".
            List.PopulationDataSourceSettings.FormatColumns.Add(New ListViewPopulationColumn With {.PopulationType = ListViewColumnPopulationType.Immediate})
            ' The format string is filled from DisplayFieldNames in order, so the fourth seed row
            ' shows its name followed by " (1)".
            List.PopulationDataSourceSettings.FormatColumns.Add(New ListViewPopulationColumn With {.FormatString = "{0} ({1})"})
            AddHandler List.ListPopulating, Sub(e As ListPopulatingEventArgs) e.Parameters(0).Value = CInt(CustomerTypes.Retail)
            AddHandler List.RowPopulating, Sub(e As EnhancedRowPopulatingEventArgs)
                                               e.Values.ItemByColumnIndex(0).DisplayValue = "#" & e.Value.ToString()
                                               e.UseGroup = True
                                               ' The first seed row has Active 1 and the fourth has
                                               ' Active 0, which yields the expected "Inactive"
                                               ' group and ColCondition 1 for the first row.
                                               e.GroupHeaderText = If(CBool(e.BusinessObject("Active")), "Active", "Inactive")
                                               e.UseRowAppearance = CBool(e.BusinessObject("Active"))
                                               e.RowAppearance.BackColor = Color.Red
                                           End Sub
            AddHandler List.AfterRequery, Sub() Requeried += 1
            AddHandler List.SelectedRowChanged, Sub() RowChanges += 1
            Form.Controls.Add(List)
            List.ParentContainer = Form
            Form.Show()

            ' The list builds its own DataTable with generated columns Col0, Col1, ColGroup and
            ' ColCondition, which the assertions below read.
            Dim Rows As DataTable = CType(List.DataSource, DataTable)
            ' Showing the form runs exactly one requery.
            Assert.Equal(1, Requeried)
            Assert.Equal(New String() {"#1", "#4"}, Rows.Rows.Cast(Of DataRow).Select(Function(Row As DataRow) CStr(Row("Col0"))).ToArray())
            Assert.Equal("Brown, Dana (1)", Rows.Rows(1)("Col1"))
            Assert.Equal("Inactive", Rows.Rows(1)("ColGroup"))
            Assert.Equal(1, Rows.Rows(0)("ColCondition"))
            Assert.Equal(Color.Red, List.InternalGridView.FormatConditions.Single().Appearance.BackColor)
            Dim Before As Integer = RowChanges
            List.InternalGridView.FocusedRowHandle = 1
            Assert.Equal(4, CInt(List.SelectedItemValue))
            Assert.True(RowChanges > Before)
            ' A negative handle is a group row in the DevExpress grid, and with this one focused
            ' the test expects SelectedItemValue 1.
            List.InternalGridView.FocusedRowHandle = -2
            Assert.Equal(1, CInt(List.SelectedItemValue))

            List.AutoExpandGroups = False
            List.InternalGridView.OptionsBehavior.AutoExpandAllGroups = False
            ' With groups left collapsed, the test expects no focused row (-1) after the requery.
            List.Requery()
            Assert.Equal(-1, List.InternalGridView.FocusedRowHandle)
        End Using
    End Sub

    <Fact>
    Public Sub UnknownParameterTypeRaisesUIExceptionWithTheCause()
        Using Combo As New ComboBoxEdit, List As New EnhancedList
            Combo.PopulationType = ListPopulationType.BusinessObject
            Combo.PopulationDataSourceSettings = New ListPopulationSettings With {.BusinessObjectType = GetType(CustomersBO).FullName, .MethodToExecute = "FillByType;No.Such.Type"}
            List.PopulationDataSourceSettings = New ListViewPopulationSettings With {.BusinessObjectType = GetType(CustomersBO).FullName, .MethodToExecute = "FillByType;No.Such.Type"}
            ' Both controls must wrap the type lookup failure in a UIException whose inner message
            ' names the unknown type.
            For Each Populate As Action In New Action() {Sub() Combo.Requery(1), Sub() List.Requery(1)}
                Dim Raised As UIException = Assert.Throws(Of UIException)(Populate)
                Assert.Contains("No.Such.Type", Raised.InnerException.Message)
            Next

            ' The same list then fills normally once valid settings are given, and Government
            ' matches one seed row.
            List.InternalGridView.Columns.Add(New DevExpress.XtraGrid.Columns.GridColumn With {.Caption = "Customer", .VisibleIndex = 0})
            List.PopulationDataSourceSettings = New ListViewPopulationSettings With {.BusinessObjectType = GetType(CustomersBO).FullName, .MethodToExecute = "FillByType;System.Int32", .ValueMember = "CustomerId"}
            List.PopulationDataSourceSettings.DisplayFieldNames.Add("Name")
            List.Requery(CInt(CustomerTypes.Government))
            Assert.Equal(1, List.Controls.OfType(Of DataGridView).Single.Rows.Count)
        End Using
    End Sub

End Class
