Imports VelmeNex.StrataFrame.UI.Windows.Forms.DevEx
Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms
''' <summary>
''' Provides a way to add other text when managing items and rows in a control.
''' </summary>
Public Class ComboBoxItem

#Region " Declarations "

#End Region

#Region " Properties "

    ''' <summary>
    ''' The display or text of the item.  IE what is being displayed
    ''' </summary>
    Public Property Display() As String = ""

    ''' <summary>
    ''' The value of the item.  Used for the ValueMember of the control.  IE what is selected.
    ''' </summary>
    Public Property Value() As Object

#End Region

#Region " Constructors "

    ''' <summary>
    ''' The parameterless constructor leaves Display as an empty string and Value as Nothing until
    ''' they are set.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal DisplayValue As String, ByVal BindingValue As Object)

        Me.Display = DisplayValue
        Me.Value = BindingValue

    End Sub

#End Region

End Class

''' <summary>
''' Collection of ComboBoxItems
''' </summary>
Public Class ComboBoxItemCollection
    Inherits CollectionBase

    Public Sub New()
        'This is used due to Microsoft documenation on how to 
        'setup a custom collection.  I have no idea why I need it
    End Sub

#Region " Methods are provided by the base class and then use a ComboBoxItem "

    ''' <summary>
    ''' Adds a new item to the collection
    ''' </summary>
    ''' <param name="Item">
    '''     Item to add
    ''' </param>
    ''' <returns>
    '''     Index of the item added to the list or -1 if it failed
    ''' </returns>
    Public Function Add(Item As ComboBoxItem) As Integer
        ' Going through InnerList skips CollectionBase's OnValidate and OnInsert hooks.
        ' ArrayList.Add returns the index of the new item, which is the old Count.
        Return MyBase.InnerList.Add(Item)
    End Function

    ''' <summary>
    ''' Removes an item from the collection
    ''' </summary>
    ''' <param name="Item">
    '''     ComboBoxItem to remove.
    ''' </param>
    Public Sub Remove(Item As ComboBoxItem)
        ' An item that is not in the list is ignored. Matching uses ComboBoxItem's Equals, which
        ' is not overridden here, so only the same instance is removed.
        MyBase.InnerList.Remove(Item)
    End Sub

    ''' <summary>
    ''' Removes a ComboBoxItem by its index
    ''' </summary>
    ''' <param name="index">
    '''     Index to remove
    ''' </param>
    Public Sub RemoveAt(index As Integer)
        ' The index must be between 0 and Count - 1.
        MyBase.InnerList.RemoveAt(index)
    End Sub

    ''' <summary>
    ''' Gets the index of an item based on the value of the item.  It uses
    ''' the value to search for the index.
    ''' </summary>
    ''' <param name="Value">
    '''     The value of the item to find.  This value can be
    '''     any type.
    ''' </param>
    ''' <returns>
    '''     The index of the item that the value represents.
    '''     If the value is not found in the list, -1 is returned.
    ''' </returns>
    Public Function IndexOfValue(Value As Object) As Integer
        'Find the item based on its value.
        For i As Integer = 0 To MyBase.InnerList.Count - 1
            ' Each stored item's Value.Equals is called with the argument, so the types must match
            ' exactly: a boxed Integer 1 does not equal a Long 1. A Nothing value matches only
            ' Nothing. With duplicate values, the lowest index wins.
            If Object.Equals(DirectCast(MyBase.InnerList(i), ComboBoxItem).Value, Value) Then
                Return i
            End If
        Next i

        Return -1
    End Function

    ''' <summary>
    ''' Returns the index of a certain object in our list.
    ''' </summary>
    ''' <param name="Item">
    '''     Item to search for
    ''' </param>
    ''' <returns>
    '''     Integer.  The index of the object in the list
    ''' </returns>
    Public Function IndexOf(Item As ComboBoxItem) As Integer
        ' Matches by reference, so a separate item with the same Display and Value returns -1.
        Return MyBase.InnerList.IndexOf(Item)
    End Function

    ''' <summary>
    ''' Inserts a ComboBoxItem into the list at the specified index.
    ''' </summary>
    ''' <param name="index">
    '''     int.  The index to insert at
    ''' </param>
    ''' <param name="value">
    '''     ComboBoxItem to place in the list
    ''' </param>
    Public Sub Insert(index As Integer, value As ComboBoxItem)
        ' An index equal to Count appends the item at the end.
        MyBase.InnerList.Insert(index, value)
    End Sub

    ''' <summary>
    ''' Does the item exist in our list?
    ''' </summary>
    ''' <param name="Item">
    '''     ComboBoxItem.  Item to look for
    ''' </param>
    ''' <returns>
    '''     Boolean
    ''' </returns>
    Public Function Contains(Item As ComboBoxItem) As Boolean
        ' Matches by reference, the same way IndexOf and Remove do.
        Return MyBase.InnerList.Contains(Item)
    End Function

    Public Function ContainsDisplayValue(DisplayValue As String) As Boolean
        Dim bReturn As Boolean = False

        'Check each item until we find the matching one
        For Each cbItem As ComboBoxItem In MyBase.InnerList
            ' String.Equals is ordinal and case-sensitive, so "abc" does not match "ABC".
            bReturn = cbItem.Display.Equals(DisplayValue)
            If bReturn Then
                Exit For
            End If
        Next

        Return bReturn
    End Function

    Public Function ContainsValue(Value As Object) As Boolean
        Dim bReturn As Boolean = False

        'Check each item until we find the matching one
        For Each cbItem As ComboBoxItem In MyBase.InnerList
            ' The same type-exact comparison as IndexOfValue.
            bReturn = Object.Equals(cbItem.Value, Value)
            If bReturn Then
                Exit For
            End If
        Next

        Return bReturn
    End Function

    ''' <summary>
    ''' Get the ComboBoxItem at the specific index
    ''' </summary>
    Default Public Property Item(Index As Integer) As ComboBoxItem
        Get
            Return CType(MyBase.InnerList(Index), ComboBoxItem)
        End Get
        Set(value As ComboBoxItem)
            MyBase.InnerList(Index) = value
        End Set
    End Property

    ''' <summary>
    ''' Adds items to the list from another array
    ''' </summary>
    ''' <param name="Items">
    '''     An array of ComboBoxItems
    ''' </param>
    Public Sub AddRange(Items() As ComboBoxItem)
        MyBase.InnerList.AddRange(Items)
    End Sub

    ''' <summary>
    ''' Returns all of the ComboBoxItems in an array
    ''' </summary>
    ''' <returns>
    '''     Array of ComboBoxItems
    ''' </returns>
    Public Function GetValues() As ComboBoxItem()
        ' When the list is empty, Count - 1 is -1, so this declares a zero-length array and an
        ' empty array is returned rather than Nothing.
        Dim ComboItems(MyBase.InnerList.Count - 1) As ComboBoxItem
        MyBase.InnerList.CopyTo(0, ComboItems, 0, MyBase.InnerList.Count)
        Return ComboItems
    End Function

    Public Function ToArray() As ComboBoxItem()
        'Place all of our values in a temp array and
        'return the array
        Dim ComboItemsTemp As New List(Of ComboBoxItem)
        For Each cbi As ComboBoxItem In List
            ComboItemsTemp.Add(cbi)
        Next
        Return ComboItemsTemp.ToArray
    End Function

    ''' <summary>
    ''' Clears the collection
    ''' </summary>
    Public Overloads Sub Clear()
        ' Overloads hides CollectionBase.Clear only for calls made through this type, and clearing
        ' InnerList skips the OnClear hooks.
        MyBase.InnerList.Clear()
    End Sub

#End Region

End Class

End Namespace
