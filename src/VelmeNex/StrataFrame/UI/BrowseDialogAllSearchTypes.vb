Namespace Global.VelmeNex.StrataFrame.UI

    ''' <summary>
    ''' How a browse dialog search field compares its value with the field: the first four for
    ''' text, the others for numbers and dates.
    ''' </summary>
    Public Enum BrowseDialogAllSearchTypes
        Exact
        BeginsWith
        EndsWith
        Contains
        Equals
        GreaterThan
        GreaterThanOrEqualTo
        LessThan
        LessThanOrEqualTo
    End Enum

End Namespace
