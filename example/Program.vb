Imports System.IO
Imports Mono.Data.Sqlite
Imports VelmeNex.StrataFrame.Business
Imports VelmeNex.StrataFrame.Data
Imports VelmeNex.StrataFrame.UI
Imports VelmeNex.StrataFrame.UI.Windows.Forms.DevEx
Imports Framework = VelmeNex.StrataFrame.UI.Windows.Forms

''' <summary>
''' The kinds of customer.
''' </summary>
Public Enum CustomerTypes
    Retail = 1
    WholesaleBuyer = 2
    ''' <summary>
    ''' CustomerType stores these members as integers, and the rows seeded in Main use 1, 2 and 3 to
    ''' match them.
    ''' </summary>
    Government = 3
End Enum

''' <summary>
''' The Customers table as a business object.
''' </summary>
Public Class CustomersBO
    Inherits BusinessLayer

    Public Overrides ReadOnly Property TableName() As String
        Get
            ' Delete and Save pass this name to DataLayer.SaveRow, so it must match the table that
            ' Main creates.
            Return "Customers"
        End Get
    End Property

    Public Overrides ReadOnly Property PrimaryKeyField() As String
        Get
            ' NavigateToPrimaryKey and GetPrimaryKeyValue look up this field; Add leaves it empty
            ' so that SQLite can assign the id.
            Return "CustomerId"
        End Get
    End Property

    Public Overrides ReadOnly Property FieldDbTypes() As Dictionary(Of String, DbType)
        Get
            ' EnsureSchema takes the fields in this order through the default AllFieldsList and
            ' maps each one through ClrType. For example, Int32 becomes an Integer column, so
            ' SQLite's Int64 id is converted by ConvertValue when it is read.
            Return New Dictionary(Of String, DbType) From {{"CustomerId", DbType.Int32}, {"Name", DbType.String}, {"CustomerType", DbType.Int32}, {"Since", DbType.DateTime}, {"Active", DbType.Boolean}, {"Discount", DbType.Decimal}}
        End Get
    End Property

    Public Overrides ReadOnly Property FieldLengths() As Dictionary(Of String, Integer)
        Get
            ' This matches the VARCHAR(40) that Main declares for Name.
            Return New Dictionary(Of String, Integer) From {{"Name", 40}}
        End Get
    End Property

    Public Property CustomerId() As Integer
        Get
            ' Item returns Nothing for a null value or when there is no current record, so CInt
            ' gives 0 here; CDate in Since likewise gives Date.MinValue.
            Return CInt(Item("CustomerId"))
        End Get
        Set(ByVal value As Integer)
            ' The setter does nothing without a current record or when the value is unchanged. The
            ' first change of a clean object raises EditingStateChanged.
            Item("CustomerId") = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return CStr(Item("Name"))
        End Get
        Set(ByVal value As String)
            Item("Name") = value
        End Set
    End Property

    Public Property CustomerType() As Integer
        Get
            Return CInt(Item("CustomerType"))
        End Get
        Set(ByVal value As Integer)
            Item("CustomerType") = value
        End Set
    End Property

    Public Property Since() As Date
        Get
            Return CDate(Item("Since"))
        End Get
        Set(ByVal value As Date)
            Item("Since") = value
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Return CBool(Item("Active"))
        End Get
        Set(ByVal value As Boolean)
            Item("Active") = value
        End Set
    End Property

    Public Property Discount() As Decimal
        Get
            Return CDec(Item("Discount"))
        End Get
        Set(ByVal value As Decimal)
            Item("Discount") = value
        End Set
    End Property

    Public Sub FillAll()
        ' FillDataTable replaces every row, makes the first row current (-1 when there is none),
        ' resets the state to None and raises Navigated.
        FillDataTable("SELECT * FROM Customers ORDER BY Name")
    End Sub

    Public Sub FillByType(ByVal CustomerType As Integer)
        ' The argument binds to @p0.
        FillDataTable("SELECT * FROM Customers WHERE CustomerType = @p0 ORDER BY Name", CustomerType)
    End Sub

End Class

''' <summary>
''' One maintenance form over the customers.
''' </summary>
Public Class CustomersForm
    Inherits Framework.StandardForm

    ''' <summary>
    ''' The browse dialog, every editor and the form share this one object, so a record found or
    ''' moved to shows in all of them.
    ''' </summary>
    Private ReadOnly _Customers As New CustomersBO

    Public Sub New()
        Dim Browse As New BrowseDialog With {.BusinessObjectToPopulate = _Customers, .OrderBy = "Name", .HeaderTitle = "Find Customers"}
        Dim Manager As New MaintenanceFormBarManager With {.BrowseDialog = Browse}
        Dim Header As New GradientFormHeader With {.Title = "Customers", .DetailText = "Add, edit and find customers.", .Dock = DockStyle.Top, .Height = 56}
        Dim Details As New GroupControl With {.Text = "Customer", .Dock = DockStyle.Top, .Height = 180}
        Dim List As New EnhancedList With {.Dock = DockStyle.Fill}
        ' The combo lists the enum's members; its binding to CustomerType is set after AddEditor
        ' places it.
        Dim TypeCombo As New ComboBoxEdit With {.Name = "cboType", .PopulationType = ListPopulationType.EnumType, .PopulationEnumName = GetType(CustomerTypes).FullName, .EnumSeparatePascalCase = True}

        Me.Text = "Customers"
        Me.Size = New Size(640, 560)
        Me.PrimaryBusinessObject = _Customers

        Browse.SearchFields.Add(New Framework.SearchFieldItem With {.FieldName = "Name", .FieldLabelText = "Name:"})
        ' The Type search matches the stored integer exactly, and "(Any)" leaves the field
        ' unfiltered.
        Browse.SearchFields.Add(New Framework.SearchFieldItem With {.FieldName = "CustomerType", .FieldLabelText = "Type:", .EnumType = GetType(CustomerTypes).FullName, .TopMostText = "(Any)", .DefaultSearchStyle = BrowseDialogAllSearchTypes.Equals})
        Browse.SearchFields.Add(New Framework.SearchFieldItem With {.FieldName = "Since", .FieldLabelText = "Since:", .DefaultSearchStyle = BrowseDialogAllSearchTypes.GreaterThanOrEqualTo})
        ' The format strings below index these fields: {0} is Name and {1:d} is Since as a short
        ' date.
        Browse.BrowseResultsLayout.DisplayFieldNames.AddRange({"Name", "Since"})
        Browse.BrowseResultsLayout.BrowseColumns.Add(New Framework.BrowseColumnItem With {.ColumnHeaderText = "Name", .FormatString = "{0}"})
        Browse.BrowseResultsLayout.BrowseColumns.Add(New Framework.BrowseColumnItem With {.ColumnHeaderText = "Since", .FormatString = "{1:d}"})

        ' Rows 0 to 4 stack the editors 28 pixels apart inside the group.
        AddEditor(Details, "Name:", New TextEdit With {.BusinessObject = _Customers, .BindingField = "Name", .AutoAdjustMaxLength = True}, 0)
        AddEditor(Details, "Type:", TypeCombo, 1)
        AddEditor(Details, "Since:", New DateEdit With {.BusinessObject = _Customers, .BindingField = "Since"}, 2)
        AddEditor(Details, "Discount:", New SpinEdit With {.BusinessObject = _Customers, .BindingField = "Discount"}, 3)
        ' The caption is empty because the check box shows its own text.
        AddEditor(Details, "", New CheckEdit With {.BusinessObject = _Customers, .BindingField = "Active", .Text = "Active"}, 4)
        TypeCombo.BusinessObject = _Customers
        TypeCombo.BindingField = "CustomerType"
        TypeCombo.ParentContainer = Me

        List.InternalGridView.Columns.Add(New DevExpress.XtraGrid.Columns.GridColumn With {.Caption = "Customer", .VisibleIndex = 0})
        List.InternalGridView.Columns.Add(New DevExpress.XtraGrid.Columns.GridColumn With {.Caption = "Since", .VisibleIndex = 1})
        ' The list fills a separate CustomersBO through FillAll and keys its items by CustomerId.
        List.PopulationDataSourceSettings = New ListViewPopulationSettings With {.BusinessObjectType = GetType(CustomersBO).FullName, .MethodToExecute = "FillAll;", .ValueMember = "CustomerId"}
        List.PopulationDataSourceSettings.DisplayFieldNames.AddRange({"Name", "Since"})
        List.PopulationDataSourceSettings.FormatColumns.Add(New ListViewPopulationColumn With {.FormatString = "{0}"})
        List.PopulationDataSourceSettings.FormatColumns.Add(New ListViewPopulationColumn With {.FormatString = "{1:d}"})
        List.ParentContainer = Me

        ' WinForms docks the last added control first, so Header takes the top, Details sits under
        ' it and List fills the rest.
        Me.Controls.Add(List)
        Me.Controls.Add(Details)
        Me.Controls.Add(Header)
        Manager.Form = Me
        Manager.ParentContainer = Me
        ' The state returns to None after Save, Undo, Delete and every fill, so the list requeries
        ' each time to show saved rows.
        AddHandler _Customers.EditingStateChanged, Sub(e As EditingStateChangedEventArgs) If e.EditingState = BusinessEditingState.None Then List.Requery()
    End Sub

    Private Shared Sub AddEditor(ByVal Details As GroupControl, ByVal Caption As String, ByVal Editor As Control, ByVal Row As Integer)
        ' Each label sits at y = 30 + Row × 28. Row 2, for example, gives 86; the editor sits 3
        ' pixels higher at 83 so that its text lines up.
        Details.Controls.Add(New Label With {.Text = Caption, .Location = New Point(12, 30 + Row * 28), .AutoSize = True})
        Editor.Location = New Point(90, 27 + Row * 28)
        Editor.Width = 260
        Details.Controls.Add(Editor)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' This fill runs after the base load; AfterLoad then makes the first customer current and
        ' refreshes the bound editors.
        _Customers.FillAll()
    End Sub

End Class

Public Module Program

    ''' <summary>
    ''' Creates the customers database beside the program when none exists, registers it and
    ''' shows the form.
    ''' </summary>
    <STAThread>
    Public Sub Main()
        Dim DatabasePath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "customers.db")
        ' This check must come before Open, which creates a missing SQLite file.
        Dim IsNew As Boolean = Not File.Exists(DatabasePath)
        Dim Connection As New SqliteConnection("Data Source=" & DatabasePath)

        Connection.Open()
        If IsNew Then
            Using Command As SqliteCommand = Connection.CreateCommand()
                ' INTEGER PRIMARY KEY makes SQLite assign CustomerId to each seeded row.
                Command.CommandText = "CREATE TABLE Customers (CustomerId INTEGER PRIMARY KEY, Name VARCHAR(40), CustomerType INTEGER, Since DATETIME, Active BOOLEAN, Discount DECIMAL);" &
                    "INSERT INTO Customers (Name, CustomerType, Since, Active, Discount) VALUES ('Adams, Alice', 1, '2020-01-15 00:00:00', 1, 0), ('Baker Supplies', 2, '2018-06-01 00:00:00', 1, 12.5), ('City Council', 3, '2021-09-20 00:00:00', 0, 5), ('Smith, Sam', 1, '2022-11-30 00:00:00', 1, 0);"
                Command.ExecuteNonQuery()
            End Using
        End If
        ' The empty key matches the default DataSourceKey of every business object.
        DataLayer.DataSources.Item("") = Connection

        Application.EnableVisualStyles()
        Application.Run(New CustomersForm)
        ' Application.Run returns only when the form closes, so the connection stays open for the
        ' form's whole life.
        Connection.Close()
    End Sub

End Module
