Namespace Global.VelmeNex.StrataFrame.Business

    ''' <summary>
    ''' What a business object is doing with its current record.
    ''' </summary>
    Public Enum BusinessEditingState
        None
        Adding
        Editing
    End Enum

    ''' <summary>
    ''' Where Navigate moves the current record; None stays and refreshes.
    ''' </summary>
    Public Enum BusinessNavigationDirection
        None
        First
        Prior
        [Next]
        Last
    End Enum

    ''' <summary>
    ''' How CopyDataFrom takes the rows of the source.
    ''' </summary>
    Public Enum BusinessCloneDataType
        ClearAndFillFromDefaultView
    End Enum

End Namespace
