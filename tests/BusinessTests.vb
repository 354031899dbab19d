Imports VelmeNex.StrataFrame.Business
Imports VelmeNex.StrataFrame.Data
Imports DevExTextEdit = VelmeNex.StrataFrame.UI.Windows.Forms.DevEx.TextEdit
Imports DevExCheckEdit = VelmeNex.StrataFrame.UI.Windows.Forms.DevEx.CheckEdit
Imports DevExDateEdit = VelmeNex.StrataFrame.UI.Windows.Forms.DevEx.DateEdit
Imports DevExComboBoxEdit = VelmeNex.StrataFrame.UI.Windows.Forms.DevEx.ComboBoxEdit
Imports DevEx = VelmeNex.StrataFrame.UI.Windows.Forms.DevEx

''' <summary>
''' Business objects over SQLite, and the editors bound to them.
''' </summary>
Public Class BusinessTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test, so each test opens its own connection. The
    ''' assertions below expect the same four customers with keys 1 to 4 in every test, even though
    ''' SaveInsertsUpdatesAndDeletes changes them.
    ''' </summary>
    Private ReadOnly _Connection As Mono.Data.Sqlite.SqliteConnection = TestDatabase.Open()
    Private ReadOnly _Form As New Form

    ''' <summary>
    ''' Disposing the form also disposes every editor added to it through Bind. The form goes before
    ''' the connection is closed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _Form.Dispose()
        _Connection.Dispose()
    End Sub

    ''' <summary>
    ''' Works for any control that implements IBusinessBindable. The control is parented to the
    ''' shared form, and the same instance is returned so a test can bind it inline in its
    ''' declaration.
    ''' </summary>
    Private Function Bind(Of T As {Control, IBusinessBindable})(ByVal Editor As T, ByVal BO As CustomersBO, ByVal Field As String) As T
        ' The business object is set before the field, as the designer writes them.
        Editor.BusinessObject = BO
        Editor.BindingField = Field
        _Form.Controls.Add(Editor)
        Return Editor
    End Function

    <Fact>
    Public Sub BoundEditorsShowNavigateWriteBackAndFollowEditingState()
        ' The expected values trace the seeded rows. Key 1 is "Smith, Anna": active, since 15
        ' January 2020, type 1. Key 2 is "Jones, Bob": inactive, type 2.
        Dim BO As New CustomersBO
        Dim Name As DevExTextEdit = Bind(New DevExTextEdit, BO, "Name")
        Dim Active As DevExCheckEdit = Bind(New DevExCheckEdit, BO, "Active")
        Dim Since As DevExDateEdit = Bind(New DevExDateEdit, BO, "Since")
        Dim Type As DevExComboBoxEdit = Bind(New DevExComboBoxEdit, BO, "CustomerType")
        ' The combo's list is three rows, "Type 1" to "Type 3", with integer values 1 to 3.
        ' SelectedValue is therefore compared directly with the integer CustomerType field.
        Dim Types As New DataTable
        Types.Columns.Add("Text", GetType(String))
        Types.Columns.Add("Value", GetType(Integer))
        For Each Value As Integer In New Integer() {1, 2, 3}
            Types.Rows.Add("Type " & Value.ToString(), Value)
        Next
        Type.DataSource = Types
        Type.DisplayMember = "Text"
        Type.ValueMember = "Value"
        ' The form is shown before FillAll, so the values checked below arrive through the fill
        ' and navigation, not through binding to data that was already loaded.
        _Form.Show()

        BO.FillAll()
        Assert.Equal("Smith, Anna", Name.EditValue)
        Assert.True(Active.Checked)
        Assert.Equal(New Date(2020, 1, 15), CDate(Since.EditValue))
        Assert.Equal(1, Type.SelectedValue)
        ' Before Edit is called, the bound editors stay disabled.
        Assert.False(Name.Enabled)

        BO.MoveNext()
        Assert.Equal("Jones, Bob", Name.EditValue)
        Assert.False(Active.Checked)
        Assert.Equal(2, Type.SelectedValue)

        ' Edit enables all four editors. Values set on the editors are written back into the
        ' business object, which is why IsDirty turns true. Save then disables them again.
        BO.Edit()
        Assert.True(Name.Enabled AndAlso Active.Enabled AndAlso Since.Enabled AndAlso Type.Enabled)
        Name.EditValue = "Jones, Robert"
        Active.Checked = True
        Since.EditValue = New Date(2021, 7, 1)
        ' Setting 3 writes CustomerType 3 into record 2. This is why Fresh.FillByType(3) can
        ' navigate to key 2 afterwards.
        Type.SelectedValue = 3
        Assert.True(BO.IsDirty)
        BO.Save()
        Assert.False(Name.Enabled)

        ' A second business object loads from the database, so these checks prove that Save wrote
        ' the row, not only the first object's in-memory table.
        Dim Fresh As New CustomersBO
        Fresh.FillByType(3)
        Assert.True(Fresh.NavigateToPrimaryKey(2))
        Assert.Equal("Jones, Robert", Fresh.Name)
        Assert.True(Fresh.Active)
        Assert.Equal(New Date(2021, 7, 1), Fresh.Since)
    End Sub

    <Theory>
    <InlineData(GetType(DevEx.ButtonEdit), "Name")>
    <InlineData(GetType(DevEx.HyperLinkEdit), "Name")>
    <InlineData(GetType(DevEx.MRUEdit), "Name")>
    <InlineData(GetType(DevEx.MemoEdit), "Name")>
    <InlineData(GetType(DevEx.MemoExEdit), "Name")>
    <InlineData(GetType(DevEx.PopupContainerEdit), "Name")>
    <InlineData(GetType(DevEx.SearchLookUpEdit), "Name")>
    <InlineData(GetType(DevEx.RadioGroup), "Name")>
    <InlineData(GetType(DevEx.GroupControl), "Name")>
    <InlineData(GetType(DevEx.SimpleButton), "Name")>
    <InlineData(GetType(DevEx.SpinEdit), "CustomerType")>
    <InlineData(GetType(DevEx.CalcEdit), "CustomerType")>
    <InlineData(GetType(DevEx.TimeEdit), "Since")>
    Public Sub EachBoundControlShowsFollowsAndWritesItsField(ByVal ControlType As Type, ByVal Field As String)
        ' Each case pairs a control with a field its binding property can hold. Text-style
        ' controls take Name, SpinEdit and CalcEdit take the integer CustomerType, and TimeEdit
        ' takes the date Since.
        Dim BO As New CustomersBO
        Dim Editor As Control = CType(Activator.CreateInstance(ControlType), Control)
        Dim Bindable As IBusinessBindable = CType(Editor, IBusinessBindable)
        ' The bound property is looked up by the name that BindingProperty reports, so one test
        ' can read and write every control type. A False ignoreCase makes the lookup
        ' case-sensitive.
        Dim Bound As ComponentModel.PropertyDescriptor = ComponentModel.TypeDescriptor.GetProperties(Editor).Find(Bindable.BindingProperty, False)
        Bindable.BusinessObject = BO
        Bindable.BindingField = Field
        _Form.Controls.Add(Editor)
        ' Both sides are compared as strings, so integer, date and object-typed properties are all
        ' checked the same way.
        Dim Shown As Func(Of String) = Function() Convert.ToString(Bound.GetValue(Editor))
        _Form.Show()
        BO.FillAll()
        Assert.Equal(Convert.ToString(BO.Item(Field)), Shown())
        Assert.False(Bindable.BindingEditable)
        BO.MoveNext()
        Assert.Equal(Convert.ToString(BO.Item(Field)), Shown())
        BO.Edit()
        Assert.True(Bindable.BindingEditable)
        ' After MoveNext the current record is row index 1, key 2. Writing the value of row index
        ' 2, key 3, through the control must change the current field. For example, Name becomes
        ' "Smithers, Carl". A property typed Object is given a String.
        Bound.SetValue(Editor, Convert.ChangeType(BO.CurrentDataTable.Rows(2).Item(Field), If(Bound.PropertyType Is GetType(Object), GetType(String), Bound.PropertyType)))
        Assert.Equal(Convert.ToString(BO.CurrentDataTable.Rows(2).Item(Field)), Convert.ToString(BO.Item(Field)))
    End Sub

    <Fact>
    Public Sub AutoAdjustMaxLengthTakesTheCharacterFieldLengthOnly()
        ' No form and no fill are needed here; the length comes from the business object's field
        ' information, not from loaded rows.
        Dim BO As New CustomersBO
        Dim Name As New DevExTextEdit With {.BusinessObject = BO, .BindingField = "Name"}
        Dim Type As New DevExTextEdit With {.BusinessObject = BO, .BindingField = "CustomerType"}
        ' MaxLength is set to 5 before AutoAdjustMaxLength is turned on. This shows that the
        ' non-character CustomerType field leaves it untouched, while the character field Name
        ' replaces it with its length of 30.
        Type.Properties.MaxLength = 5
        Name.AutoAdjustMaxLength = True
        Type.AutoAdjustMaxLength = True
        Assert.Equal(30, Name.Properties.MaxLength)
        Assert.Equal(5, Type.Properties.MaxLength)
    End Sub

    <Fact>
    Public Sub UnsetBusinessObjectDefaultsToTheDesignedFormsPrimaryOnlyInDesignMode()
        ' A DesignSurface rooted on BaseForm supplies a designer host whose RootComponent is a
        ' BaseForm, as when a form is being designed.
        Using Surface As New ComponentModel.Design.DesignSurface(GetType(BaseForm))
            Dim Host As ComponentModel.Design.IDesignerHost = CType(Surface.GetService(GetType(ComponentModel.Design.IDesignerHost)), ComponentModel.Design.IDesignerHost)
            Dim Primary As New CustomersBO
            Dim Own As BusinessLayerBase = New CustomersBO
            Dim Unset As BusinessLayerBase = Nothing
            CType(Host.RootComponent, BaseForm).PrimaryBusinessObject = Primary
            ' There are three cases. The flag False leaves Nothing alone; True fills Nothing with
            ' the form's primary object; True with an object already assigned keeps that object.
            BusinessBasics.DefaultBusinessObjectToFormPrimary(False, Unset, Host)
            Assert.Null(Unset)
            BusinessBasics.DefaultBusinessObjectToFormPrimary(True, Unset, Host)
            Assert.Same(Primary, Unset)
            BusinessBasics.DefaultBusinessObjectToFormPrimary(True, Own, Host)
            Assert.NotSame(Primary, Own)
        End Using
    End Sub

    <Fact>
    Public Sub IgnoreManageUIReadOnlyStateKeepsTheEditorEnabled()
        Dim BO As New CustomersBO
        ' With IgnoreManageUIReadOnlyState set, the editor's Enabled value, here False, is left as
        ' it was through both the fill and Edit.
        Dim Name As DevExTextEdit = Bind(New DevExTextEdit With {.IgnoreManageUIReadOnlyState = True, .Enabled = False}, BO, "Name")
        BO.FillAll()
        Assert.False(Name.Enabled)
        BO.Edit()
        Assert.False(Name.Enabled)
    End Sub

    <Theory>
    <InlineData(WhereStatementTypeOptions.Equal, "Jones, Bob", False, "2")>
    <InlineData(WhereStatementTypeOptions.Equal, "jones, bob", True, "2")>
    <InlineData(WhereStatementTypeOptions.Contains, "ith", False, "1,3")>
    <InlineData(WhereStatementTypeOptions.StartsWith, "Smith,", False, "1")>
    <InlineData(WhereStatementTypeOptions.EndsWith, "Dana", False, "4")>
    <InlineData(WhereStatementTypeOptions.GreaterThan, "Jones, Bob", False, "1,3")>
    <InlineData(WhereStatementTypeOptions.GreaterThanOrEqual, "Smith, Anna", False, "1,3")>
    <InlineData(WhereStatementTypeOptions.LessThan, "Jones, Bob", False, "4")>
    <InlineData(WhereStatementTypeOptions.LessThanOrEqual, "Jones, Bob", False, "2,4")>
    Public Sub QueryWhereClauseFollowsTheStatementType(ByVal WhereType As WhereStatementTypeOptions, ByVal Value As String, ByVal IgnoreCase As Boolean, ByVal ExpectedKeys As String)
        ' The seeded names by key are 1 "Smith, Anna", 2 "Jones, Bob", 3 "Smithers, Carl" and 4
        ' "Brown, Dana". For example, GreaterThan "Jones, Bob" gives 1,3 because both "Smith"
        ' names sort after it and "Brown" sorts before it. The second case matches key 2 only
        ' because IgnoreCase is True.
        Dim BO As New CustomersBO
        Dim Query As New QueryInformation With {.TableName = BO.TableName}
        Query.Fields.AddRange(BO.AllFieldsList)
        ' Ordering by key makes the joined key list deterministic for the string comparison.
        Query.OrderByFields.Add("CustomerId")
        ' The where statement takes an array of field names and a parallel list of values: here
        ' one field and one value.
        Query.WhereStatements.Add(New WhereStatement(New String() {"Name"}, New ArrayList From {Value}, WhereType, IgnoreCase))
        BO.FillDataTable(Query)
        Assert.Equal(ExpectedKeys, String.Join(",", BO.CurrentDataTable.Rows.Cast(Of DataRow).Select(Function(Row) Row.Item("CustomerId").ToString())))
    End Sub

    <Fact>
    Public Sub QueryOrdersAndLimitsTheRows()
        Dim BO As New CustomersBO
        ' No Fields are added here; the test still reads Name from the result. Ordered by name,
        ' the first two rows are "Brown, Dana" and "Jones, Bob".
        Dim Query As New QueryInformation With {.TableName = BO.TableName, .TopRowCount = 2}
        Query.OrderByFields.Add("Name")
        BO.FillDataTable(Query)
        Assert.Equal(2, BO.Count)
        Assert.Equal("Brown, Dana", BO.Name)
        BO.MoveNext()
        Assert.Equal("Jones, Bob", BO.Name)
    End Sub

    <Fact>
    Public Sub SaveInsertsUpdatesAndDeletes()
        Dim BO As New CustomersBO
        ' Check is loaded only at the end, so it sees what reached the database.
        Dim Check As New CustomersBO
        BO.FillAll()
        BO.Add()
        BO.Name = "Green, Eve"
        BO.CustomerType = 2
        BO.Save()
        ' The added row is saved with key 5, following the seeded keys 1 to 4.
        Assert.Equal(5, BO.CustomerId)
        BO.MoveFirst()
        BO.Edit()
        BO.Name = "Smith, Ann"
        BO.Save()
        ' Delete is not followed by Save, yet Check no longer lists "Brown, Dana" (key 4). The
        ' remaining order is by key: 1, 2, 3, 5.
        BO.NavigateToPrimaryKey(4)
        BO.Delete()
        Check.FillAll()
        Assert.Equal("Smith, Ann|Jones, Bob|Smithers, Carl|Green, Eve", String.Join("|", Check.CurrentDataTable.Rows.Cast(Of DataRow).Select(Function(Row) CStr(Row.Item("Name")))))
    End Sub

    <Fact>
    Public Sub UndoRestoresTheRecordsAndTheEditingState()
        Dim BO As New CustomersBO
        BO.FillAll()
        BO.Edit()
        BO.Name = "Changed"
        ' A single Undo must discard both the pending change to record 1 and the added row. That
        ' leaves four rows, nothing dirty and no editing state.
        BO.Add()
        BO.Undo()
        Assert.Equal(4, BO.Count)
        Assert.False(BO.IsDirty)
        Assert.Equal(BusinessEditingState.None, BO.EditingState)
        BO.MoveFirst()
        Assert.Equal("Smith, Anna", BO.Name)
    End Sub

    <Fact>
    Public Sub NavigateToPrimaryKeyFindsTheRecordOrStays()
        Dim BO As New CustomersBO
        BO.FillAll()
        ' Key 3 is the third row, index 2. A key that is not found returns False and leaves the
        ' position where it was.
        Assert.True(BO.NavigateToPrimaryKey(3))
        Assert.Equal(2, BO.CurrentRowIndex)
        Assert.False(BO.NavigateToPrimaryKey(99))
        Assert.Equal(2, BO.CurrentRowIndex)
    End Sub

    <Fact>
    Public Sub CopyDataFromTakesTheSourceDefaultView()
        Dim Source As New CustomersBO
        Dim Target As New CustomersBO
        Source.FillAll()
        ' The filter keeps only the type-1 customers, keys 1 and 3. Target already holds all four
        ' rows, and ClearAndFillFromDefaultView replaces them with just those two. It positions on
        ' the first and leaves Target not dirty.
        Source.CurrentDataTable.DefaultView.RowFilter = "CustomerType = 1"
        Target.FillAll()
        Target.CopyDataFrom(Source, BusinessCloneDataType.ClearAndFillFromDefaultView)
        Assert.Equal(2, Target.Count)
        Assert.Equal(0, Target.CurrentRowIndex)
        Assert.Equal("Smith, Anna", Target.Name)
        Assert.False(Target.IsDirty)
    End Sub

End Class
