Namespace Global.VelmeNex.StrataFrame.UI

    ''' <summary>
    ''' A list control that fills itself from an enum or a business object (see
    ''' Windows.Forms.ListControl.PopulateCombo).
    ''' </summary>
    Public Interface IListControl
        Inherits IListDataSource

#Region " Events "

        ''' <summary>
        ''' Raised before a business object method is called without enough values, so that
        ''' handlers can give the method's parameters.
        ''' </summary>
        Event ListPopulating(ByVal e As ListPopulatingEventArgs)

        Sub RaiseListPopulatingEvent(ByVal e As ListPopulatingEventArgs)

#End Region

#Region " Population Properties "

        Property PopulationType() As ListPopulationType
        Property PopulationEnumName() As String
        Property PopulationDataSourceSettings() As ListPopulationSettings
        Property EnumItemsToOmit() As String()
        Property EnumSeparatePascalCase() As Boolean
        Property EnumSeparateOccurences() As Integer
        Property EnumTreatNumberAsCap() As Boolean
        Property TopMostItem() As TopMostListItem
        Property Sorted() As Boolean
        Property SortDirection() As SortOrder
        Property ValueMemberDataType() As ListValueMemberDataType

#End Region

#Region " Designer Serialization "

        Function ShouldSerializeEnumItemsToOmit() As Boolean
        Sub ResetEnumItemsToOmit()
        Function ShouldSerializeTopMostItem() As Boolean
        Sub ResetTopMostItem()
        Function ShouldSerializeSortDirection() As Boolean
        Sub ResetSortDirection()
        Function ShouldSerializePopulationType() As Boolean
        Sub ResetPopulationType()

#End Region

#Region " Methods "

        ''' <summary>
        ''' Fills the list again; values for a business object method come from ListPopulating.
        ''' </summary>
        Sub Requery()

        ''' <summary>
        ''' Fills the list again, handing Parameters to the business object method.
        ''' </summary>
        Sub Requery(ByVal ParamArray Parameters() As Object)

        Sub PopulateList(ByVal ParamArray Parameters() As Object)

        Sub BeginUpdate()

        Sub EndUpdate()

#End Region

    End Interface

End Namespace
