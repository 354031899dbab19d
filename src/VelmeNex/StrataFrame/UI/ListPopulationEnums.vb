Namespace Global.VelmeNex.StrataFrame.UI

    ''' <summary>
    ''' How a list is filled when its parent form loads.
    ''' </summary>
    Public Enum PopulateOnLoadOptions
        ''' <summary>
        ''' A ComboBoxEdit fills itself from its population settings at load.
        ''' </summary>
        AsDefined = 0
        ''' <summary>
        ''' An EnhancedList is requeried at load; method values come from ListPopulating.
        ''' </summary>
        Requery = 1
    End Enum

    ''' <summary>
    ''' The source of a list control's items.
    ''' </summary>
    Public Enum ListPopulationType
        ''' <summary>
        ''' Not filled by the population settings (items come from DataSource or are added).
        ''' </summary>
        None = 0
        ''' <summary>
        ''' The names and values of the enum named by PopulationEnumName.
        ''' </summary>
        EnumType = 1
        ''' <summary>
        ''' A business object filled as PopulationDataSourceSettings define.
        ''' </summary>
        BusinessObject = 2
    End Enum

    ''' <summary>
    ''' The type to which the values of an enum-filled list are cast.
    ''' </summary>
    Public Enum ListValueMemberDataType
        Int32 = 0
        Int16 = 1
        Int64 = 2
        [Byte] = 3
        [String] = 4
    End Enum

    ''' <summary>
    ''' How a list column gets its text.
    ''' </summary>
    Public Enum ListViewColumnPopulationType
        ''' <summary>
        ''' Formatted after RowPopulating from the display fields with the column's FormatString.
        ''' </summary>
        Queued = 0
        ''' <summary>
        ''' Filled by RowPopulating handlers through the column's value slot.
        ''' </summary>
        Immediate = 1
        ''' <summary>
        ''' The browse dialog's name for Queued.
        ''' </summary>
        Implicit = Queued
        ''' <summary>
        ''' The browse dialog's name for Immediate.
        ''' </summary>
        Explicit = Immediate
    End Enum

    ''' <summary>
    ''' Whether a populated row shows no image, the image with a key, or the one at an index.
    ''' </summary>
    Public Enum ListViewImageKeyOrIndex
        None = 0
        Key = 1
        Index = 2
    End Enum

End Namespace
