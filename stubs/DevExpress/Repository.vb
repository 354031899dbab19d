' Stand-in for DevExpress (no registry serves it): editor settings (Properties), masks and item collections.
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors.Repository

	' Editor settings; each change is applied to the owning editor's inner control.
	Public Class RepositoryItem
		Inherits Component
		Implements ISupportInitialize

		Friend OwnerEdit As BaseEdit
		Private _ReadOnly As Boolean
		Private _NullText As String = ""

		Public Property [ReadOnly] As Boolean
			Get
				Return _ReadOnly
			End Get
			Set(value As Boolean)
				_ReadOnly = value : Changed()
			End Set
		End Property

		Public Property NullText As String
			Get
				Return _NullText
			End Get
			Set(value As String)
				_NullText = If(value, "") : Changed()
			End Set
		End Property

		Friend Sub Changed()
			If OwnerEdit IsNot Nothing Then OwnerEdit.ApplyProperties()
		End Sub

		''' <summary>
		''' Empty here, so changes made between BeginInit and EndInit reach the editor one by one,
		''' unlike DevExpress, where the item counts as loading until EndInit.
		''' </summary>
		Private Sub BeginInit() Implements ISupportInitialize.BeginInit
		End Sub

		Private Sub EndInit() Implements ISupportInitialize.EndInit
			Changed()
		End Sub
	End Class

	Public Class RepositoryItemTextEdit
		Inherits RepositoryItem
		Private _MaxLength As Integer

		Public ReadOnly Property Mask As New Global.DevExpress.XtraEditors.Mask.MaskProperties()

		Public Property MaxLength As Integer
			Get
				Return _MaxLength
			End Get
			Set(value As Integer)
				_MaxLength = value : Changed()
			End Set
		End Property
	End Class

	Public Class RepositoryItemButtonEdit
		Inherits RepositoryItemTextEdit
		Public ReadOnly Property Buttons As New EditorButtonCollection()
	End Class

	Public Class RepositoryItemDateEdit
		Inherits RepositoryItemButtonEdit
		Private _NullDate As Object

		' The date (or its invariant text) shown as empty.
		Public Property NullDate As Object
			Get
				Return _NullDate
			End Get
			Set(value As Object)
				_NullDate = value : Changed()
			End Set
		End Property
	End Class

	Public Class RepositoryItemComboBox
		Inherits RepositoryItemButtonEdit

		Public Sub New()
			Items = New ComboBoxItemCollection(Me)
		End Sub

		Public ReadOnly Property Items As ComboBoxItemCollection
	End Class

	Public Class RepositoryItemCheckEdit
		Inherits RepositoryItem
		Private _Caption As String = ""

		Public Property Caption As String
			Get
				Return _Caption
			End Get
			Set(value As String)
				_Caption = If(value, "") : Changed()
			End Set
		End Property
	End Class

	Public Class RepositoryItemPictureEdit
		Inherits RepositoryItem
	End Class

End Namespace

Namespace DevExpress.XtraEditors.Mask

	Public Enum MaskType
		None
		DateTime
		DateTimeAdvancingCaret
		Numeric
		RegEx
		Simple
	End Enum

	Public Enum AutoCompleteType
		[Default]
		None
		Strong
		Optimistic
	End Enum

	Public Class MaskProperties
		Public Property MaskType As MaskType
		Public Property AutoComplete As AutoCompleteType
	End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

	Public Enum BorderStyles
		[Default]
		NoBorder
		Simple
		Flat
		Style3D
	End Enum

	Public Enum ButtonPredefines
		Glyph
		Ellipsis
		Combo
	End Enum

	Public Class EditorButton
		Public Sub New(kind As ButtonPredefines)
			Me.Kind = kind
		End Sub

		Public Property Kind As ButtonPredefines
	End Class

	' A collection that calls OnChanged when its content changes.
	Public Class NotifyingCollection(Of T)
		Inherits Collection(Of T)
		Friend OnChanged As Action

		Public Sub AddRange(values As T())
			For Each value As T In values
				Items.Add(value)
			Next
			Notify()
		End Sub

		Private Sub Notify()
			If OnChanged IsNot Nothing Then OnChanged()
		End Sub

		Protected Overrides Sub InsertItem(index As Integer, item As T)
			MyBase.InsertItem(index, item) : Notify()
		End Sub

		Protected Overrides Sub SetItem(index As Integer, item As T)
			MyBase.SetItem(index, item) : Notify()
		End Sub

		Protected Overrides Sub RemoveItem(index As Integer)
			MyBase.RemoveItem(index) : Notify()
		End Sub

		Protected Overrides Sub ClearItems()
			MyBase.ClearItems() : Notify()
		End Sub
	End Class

	Public Class EditorButtonCollection
		Inherits NotifyingCollection(Of EditorButton)
	End Class

	Public Class ComboBoxItemCollection
		Inherits NotifyingCollection(Of Object)

		Public Sub New(owner As Repository.RepositoryItem)
			OnChanged = AddressOf owner.Changed
		End Sub
	End Class

	Public Class CheckedListBoxItem
		Public Sub New(value As Object, Optional state As CheckState = CheckState.Unchecked, Optional enabled As Boolean = True)
			Me.Value = value : CheckState = state : Me.Enabled = enabled
		End Sub

		Public Property Value As Object
		Public Property CheckState As CheckState
		Public Property Enabled As Boolean

		Public Overrides Function ToString() As String
			Return Convert.ToString(Value)
		End Function
	End Class

	Public Class CheckedListBoxItemCollection
		Inherits NotifyingCollection(Of CheckedListBoxItem)

		Public Overloads Sub Add(value As Object, state As CheckState, Optional enabled As Boolean = True)
			Add(New CheckedListBoxItem(value, state, enabled))
		End Sub
	End Class

	Public Class ItemCheckEventArgs
		Inherits EventArgs

		Public Sub New(index As Integer, state As CheckState)
			Me.Index = index : Me.State = state
		End Sub

		Public ReadOnly Property Index As Integer
		Public ReadOnly Property State As CheckState
	End Class

	Public Delegate Sub ItemCheckEventHandler(sender As Object, e As ItemCheckEventArgs)

End Namespace
