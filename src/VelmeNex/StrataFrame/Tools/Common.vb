Imports System.Reflection
Imports System.Text
Imports VelmeNex.StrataFrame.UI

Namespace Global.VelmeNex.StrataFrame.Tools

    ''' <summary>
    ''' Shared helpers for finding types by name and for turning an enum into a list's items.
    ''' </summary>
    Public NotInheritable Class Common

#Region " Constructors "

        Private Sub New()
        End Sub

#End Region

#Region " Types "

        ''' <summary>
        ''' Finds a type by its full name (assembly-qualified names work too) in the loaded
        ''' assemblies and in those the application references. Returns Nothing when no
        ''' assembly holds it.
        ''' </summary>
        Public Shared Function GetTypeFromReferencedAssemblies(ByVal TypeName As String) As Type
            Dim ReturnValue As Type = Type.GetType(TypeName, False, True)
            Dim Searched As New List(Of String)
            Dim Roots As New List(Of Assembly)

            If ReturnValue IsNot Nothing Then Return ReturnValue

            ' The assemblies already loaded first.
            For Each LoadedAssembly As Assembly In AppDomain.CurrentDomain.GetAssemblies()
                Searched.Add(LoadedAssembly.FullName)
                ReturnValue = LoadedAssembly.GetType(TypeName, False, True)
                If ReturnValue IsNot Nothing Then Return ReturnValue
            Next

            ' Then the assemblies that the application references but has not loaded yet.
            If Assembly.GetEntryAssembly() IsNot Nothing Then Roots.Add(Assembly.GetEntryAssembly())
            Roots.Add(Assembly.GetExecutingAssembly())
            For Each Root As Assembly In Roots
                For Each Reference As AssemblyName In Root.GetReferencedAssemblies()
                    If Searched.Contains(Reference.FullName) Then Continue For
                    Searched.Add(Reference.FullName)
                    Try
                        ReturnValue = Assembly.Load(Reference).GetType(TypeName, False, True)
                    Catch ex As Exception
                        ' An assembly that cannot be loaded cannot hold the type.
                    End Try
                    If ReturnValue IsNot Nothing Then Return ReturnValue
                Next
            Next

            Return Nothing
        End Function

#End Region

#Region " Enum Lists "

        ''' <summary>
        ''' Fills the list with the enum's items after a first item TopMostText whose value is
        ''' TopMostValue (the browse dialog's "no choice" entry); values are Int32.
        ''' </summary>
        Public Shared Function BuildDataTableFromEnum(ByVal EnumType As Type, ByVal SortDirection As SortOrder, ByVal TopMostText As String, ByVal TopMostValue As Integer, ByVal ListControl As IListDataSource) As DataTable
            Return BuildEnumTable(EnumType, SortDirection, ListControl, New String() {}, False, False, 0, New TopMostListItem(TopMostText, TopMostValue.ToString()), GetType(Integer))
        End Function

        ''' <summary>
        ''' Fills the list with the enum's items, leaving out ItemsToOmit; the values are the enum's
        ''' own, so that the list selects and returns them as they are.
        ''' </summary>
        Public Shared Function BuildDataTableFromEnum(ByVal EnumType As Type, ByVal SortDirection As SortOrder, ByVal ListControl As IListDataSource, ByVal ItemsToOmit As String(), ByVal SeparatePascalCase As Boolean, ByVal TreatNumberAsCap As Boolean, ByVal SeparateOccurences As Integer) As DataTable
            Return BuildEnumTable(EnumType, SortDirection, ListControl, ItemsToOmit, SeparatePascalCase, TreatNumberAsCap, SeparateOccurences, Nothing, EnumType)
        End Function

        ''' <summary>
        ''' Fills the list with the enum's items as a list control's settings ask, the values cast
        ''' to ValueMemberDataType.
        ''' </summary>
        Public Shared Function BuildDataTableFromEnum(ByVal EnumType As Type, ByVal SortDirection As SortOrder, ByVal ListControl As IListDataSource, ByVal ItemsToOmit As String(), ByVal SeparatePascalCase As Boolean, ByVal TreatNumberAsCap As Boolean, ByVal SeparateOccurences As Integer, ByVal TopMostItem As TopMostListItem, ByVal ValueMemberDataType As ListValueMemberDataType) As DataTable
            Return BuildEnumTable(EnumType, SortDirection, ListControl, ItemsToOmit, SeparatePascalCase, TreatNumberAsCap, SeparateOccurences, TopMostItem, GetListValueType(ValueMemberDataType))
        End Function

        ''' <summary>
        ''' Builds a table of the enum's items (columns Description and Value, of ValueType) and hands
        ''' it to the list. Names in ItemsToOmit are left out; the displays are split at capitals
        ''' when SeparatePascalCase; the items are sorted by display unless SortDirection is None
        ''' (the enum's value order); a non-empty TopMostItem comes first.
        ''' </summary>
        Private Shared Function BuildEnumTable(ByVal EnumType As Type, ByVal SortDirection As SortOrder, ByVal ListControl As IListDataSource, ByVal ItemsToOmit As String(), ByVal SeparatePascalCase As Boolean, ByVal TreatNumberAsCap As Boolean, ByVal SeparateOccurences As Integer, ByVal TopMostItem As TopMostListItem, ByVal ValueType As Type) As DataTable
            Dim Table As New DataTable("ListItems")
            Dim Items As New List(Of KeyValuePair(Of String, Object))

            For Each Name As String In [Enum].GetNames(EnumType)
                If ItemsToOmit IsNot Nothing AndAlso Array.IndexOf(ItemsToOmit, Name) >= 0 Then Continue For
                Items.Add(New KeyValuePair(Of String, Object)(GetEnumDisplay(Name, SeparatePascalCase, TreatNumberAsCap, SeparateOccurences), [Enum].Parse(EnumType, Name)))
            Next

            If SortDirection <> SortOrder.None Then
                Items.Sort(Function(First As KeyValuePair(Of String, Object), Second As KeyValuePair(Of String, Object)) String.Compare(First.Key, Second.Key, StringComparison.CurrentCulture))
                If SortDirection = SortOrder.Descending Then Items.Reverse()
            End If

            Table.Columns.Add("Description", GetType(String))
            ' A DataColumn would store an enum as its number, so enum values go in an Object column.
            Table.Columns.Add("Value", If(ValueType.IsEnum, GetType(Object), ValueType))
            If TopMostItem IsNot Nothing AndAlso Not TopMostItem.IsEmpty Then
                Table.Rows.Add(TopMostItem.Display, CastListValue(TopMostItem.Value, ValueType))
            End If
            For Each Item As KeyValuePair(Of String, Object) In Items
                Table.Rows.Add(Item.Key, CastListValue(Item.Value, ValueType))
            Next

            If ListControl IsNot Nothing Then ListControl.SetDataSource(Table, "Description", "Value")
            Return Table
        End Function

        ''' <summary>
        ''' The type that ValueMemberDataType names.
        ''' </summary>
        Friend Shared Function GetListValueType(ByVal ValueMemberDataType As ListValueMemberDataType) As Type
            Select Case ValueMemberDataType
                Case ListValueMemberDataType.Int16 : Return GetType(Short)
                Case ListValueMemberDataType.Int64 : Return GetType(Long)
                Case ListValueMemberDataType.Byte : Return GetType(Byte)
                Case ListValueMemberDataType.String : Return GetType(String)
                Case Else : Return GetType(Integer)
            End Select
        End Function

        ''' <summary>
        ''' Casts an enum value (as its number) or a value given as text to ValueType; an enum
        ''' ValueType keeps enum values as they are.
        ''' </summary>
        Friend Shared Function CastListValue(ByVal Value As Object, ByVal ValueType As Type) As Object
            If ValueType.IsEnum Then Return Value
            If TypeOf Value Is [Enum] Then Value = Convert.ToInt64(Value)
            Return Convert.ChangeType(Value, ValueType)
        End Function

        ''' <summary>
        ''' The display text of an enum name. A "_" before a digit marks a number and is dropped.
        ''' When SeparatePascalCase, each capital after the first character starts a new word,
        ''' as does a number when TreatNumberAsCap, joined by SeparateOccurences spaces (at least
        ''' one). For example "WholesaleBuyer" gives "Wholesale Buyer", and "Net_30" gives "Net 30"
        ''' with TreatNumberAsCap, "Net30" without.
        ''' </summary>
        Private Shared Function GetEnumDisplay(ByVal Name As String, ByVal SeparatePascalCase As Boolean, ByVal TreatNumberAsCap As Boolean, ByVal SeparateOccurences As Integer) As String
            Dim Separator As New String(" "c, Math.Max(SeparateOccurences, 1))
            Dim Display As New StringBuilder
            Dim Index As Integer

            For Index = 0 To Name.Length - 1
                If Name(Index) = "_"c AndAlso Index < Name.Length - 1 AndAlso Char.IsDigit(Name(Index + 1)) Then
                    If SeparatePascalCase AndAlso TreatNumberAsCap AndAlso Display.Length > 0 Then Display.Append(Separator)
                    Continue For
                End If
                If SeparatePascalCase AndAlso Char.IsUpper(Name(Index)) AndAlso Display.Length > 0 Then Display.Append(Separator)
                Display.Append(Name(Index))
            Next

            Return Display.ToString()
        End Function

#End Region

    End Class

End Namespace
