Namespace Global.VelmeNex.StrataFrame.Data

    ''' <summary>
    ''' The kind of query a QueryInformation describes.
    ''' </summary>
    Public Enum QueryTypeOptions
        Fill
    End Enum

    ''' <summary>
    ''' How concurrency is checked when a row is saved.
    ''' </summary>
    Public Enum ConcurrencyTypeOptions
        None
    End Enum

    ''' <summary>
    ''' How a WhereStatement compares its fields with its values.
    ''' </summary>
    Public Enum WhereStatementTypeOptions
        Equal
        Contains
        StartsWith
        EndsWith
        GreaterThan
        GreaterThanOrEqual
        LessThan
        LessThanOrEqual
    End Enum

End Namespace
