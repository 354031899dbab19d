Imports Mono.Data.Sqlite
Imports VelmeNex.StrataFrame.Business
Imports VelmeNex.StrataFrame.Data

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The customer types that the tests list and search.
''' </summary>
Public Enum CustomerTypes
    ''' <summary>
    ''' These values equal the CustomerType numbers in the seed rows, so the enum lists, the
    ''' FillByType filters and the data line up.
    ''' </summary>
    Retail = 1
    WholesaleBuyer = 2
    Government = 3
End Enum

''' <summary>
''' A business object over the Customers table of the test database.
''' </summary>
Public Class CustomersBO
    Inherits BusinessLayer

    ''' <summary>
    ''' The table and key names must match the table created in TestDatabase.Open.
    ''' </summary>
    Public Overrides ReadOnly Property TableName() As String
        Get
            Return "Customers"
        End Get
    End Property

    Public Overrides ReadOnly Property PrimaryKeyField() As String
        Get
            Return "CustomerId"
        End Get
    End Property

    Public Overrides ReadOnly Property FieldDbTypes() As Dictionary(Of String, DbType)
        Get
            ' A new dictionary is built on every read.
            Return New Dictionary(Of String, DbType) From {{"CustomerId", DbType.Int32}, {"Name", DbType.String}, {"CustomerType", DbType.Int32}, {"Since", DbType.DateTime}, {"Active", DbType.Boolean}}
        End Get
    End Property

    Public Overrides ReadOnly Property FieldLengths() As Dictionary(Of String, Integer)
        Get
            ' Only Name has a length, matching its VARCHAR(30) column.
            Return New Dictionary(Of String, Integer) From {{"Name", 30}}
        End Get
    End Property

    ''' <summary>
    ''' Each property is a typed view of one column of the current row, read and written through
    ''' Item with a VB conversion.
    ''' </summary>
    Public Property CustomerId() As Integer
        Get
            Return CInt(Item("CustomerId"))
        End Get
        Set(ByVal value As Integer)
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

    Public Sub FillAll()
        ' The ORDER BY fixes row positions to insertion order, which the enum test relies on when
        ' it calls MoveAbsolute(1).
        FillDataTable("SELECT * FROM Customers ORDER BY CustomerId")
    End Sub

    Public Sub FillByType(ByVal CustomerType As Integer)
        ' CustomerType is passed along with the statement for the @p0 placeholder, and the rows
        ' come back in CustomerId order.
        FillDataTable("SELECT * FROM Customers WHERE CustomerType = @p0 ORDER BY CustomerId", CustomerType)
    End Sub

End Class

''' <summary>
''' A fresh in-memory SQLite database with four customers, registered as the default source.
''' </summary>
Public Module TestDatabase

    Public Function Open() As SqliteConnection
        ' An in-memory database lives only as long as this connection, so each call starts empty.
        Dim Connection As New SqliteConnection("Data Source=:memory:")
        Connection.Open()
        Using Command As SqliteCommand = Connection.CreateCommand()
            ' CustomerId is SQLite's rowid alias, so the four inserts get ids 1 to 4 in order, and
            ' the tests rely on these ids.
            Command.CommandText = "CREATE TABLE Customers (CustomerId INTEGER PRIMARY KEY, Name VARCHAR(30), CustomerType INTEGER, Since DATETIME, Active BOOLEAN);" &
                "INSERT INTO Customers (Name, CustomerType, Since, Active) VALUES ('Smith, Anna', 1, '2020-01-15 00:00:00', 1), ('Jones, Bob', 2, '2021-06-01 00:00:00', 0), ('Smithers, Carl', 3, '2019-03-20 00:00:00', 1), ('Brown, Dana', 1, '2022-11-30 00:00:00', 0);"
            Command.ExecuteNonQuery()
        End Using
        ' This entry is shared and is replaced by each test, which is why the assembly attribute
        ' turns off parallel test runs.
        DataLayer.DataSources.Item("") = Connection
        ' The caller owns the connection and must dispose it.
        Return Connection
    End Function

End Module
