' Stand-in for DevExpress (no registry serves it): data editors, each hosting a Windows Forms control.
Imports System.Globalization
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

	' An editor hosting one Windows Forms control that shows EditValue; EditValueChanged lets a Binding follow it.
	Public Class BaseEdit
		Inherits Control

		Private _EditValue As Object
		Private ReadOnly _Properties As RepositoryItem
		Protected Friend ReadOnly Inner As Control
		' True while a value is pushed to the inner control, so its events are not taken as user edits.
		Protected Showing As Boolean

		Public Event EditValueChanged As EventHandler

		Protected Sub New(inner As Control, properties As RepositoryItem)
			_Properties = properties
			properties.OwnerEdit = Me
			Me.Inner = inner
			inner.Dock = DockStyle.Fill
			Controls.Add(inner)
			Size = New Size(100, 20)
			AddHandler inner.TextChanged, Sub(s, e) OnTextChanged(e)
			AddHandler inner.KeyDown, Sub(s, e) OnKeyDown(e)
			AddHandler inner.KeyUp, Sub(s, e) OnKeyUp(e)
			AddHandler inner.KeyPress, Sub(s, e) OnKeyPress(e)
		End Sub

		Public ReadOnly Property Properties As RepositoryItem
			Get
				Return _Properties
			End Get
		End Property

		Public Overrides Property Text As String
			Get
				Return If(Inner Is Nothing, MyBase.Text, Inner.Text)
			End Get
			Set(value As String)
				If Inner Is Nothing Then MyBase.Text = value Else Inner.Text = value
			End Set
		End Property

		<Bindable(True)>
		Public Property EditValue As Object
			Get
				Return _EditValue
			End Get
			Set(value As Object)
				If Object.Equals(_EditValue, value) Then Return
				_EditValue = value
				WhileShowing(AddressOf ShowEditValue)
				OnEditValueChanged(EventArgs.Empty)
			End Set
		End Property

		' Takes a value entered in the inner control.
		Protected Sub SetEditValueFromUser(value As Object)
			If Showing OrElse Object.Equals(_EditValue, value) Then Return
			_EditValue = value
			OnEditValueChanged(EventArgs.Empty)
		End Sub

		Protected Sub WhileShowing(action As Action)
			Dim was As Boolean = Showing
			Showing = True
			Try
				action()
			Finally
				Showing = was
			End Try
		End Sub

		Protected Overridable Sub ShowEditValue()
			Inner.Text = If(IsNull(EditValue), "", Convert.ToString(EditValue))
		End Sub

		Protected Overridable Sub OnEditValueChanged(e As EventArgs)
			RaiseEvent EditValueChanged(Me, e)
		End Sub

		' Applies the Properties settings to the inner control.
		Friend Overridable Sub ApplyProperties()
		End Sub

		Protected Shared Function IsNull(value As Object) As Boolean
			Return value Is Nothing OrElse TypeOf value Is DBNull
		End Function
	End Class

	Public Class TextEdit
		Inherits BaseEdit

		Public Sub New()
			MyClass.New(New TextBox(), New RepositoryItemTextEdit())
		End Sub

		Protected Sub New(inner As Control, properties As RepositoryItem)
			MyBase.New(inner, properties)
			If TypeOf inner Is TextBoxBase Then AddHandler inner.TextChanged, Sub(s, e) SetEditValueFromUser(inner.Text)
		End Sub

		Public Shadows ReadOnly Property Properties As RepositoryItemTextEdit
			Get
				Return CType(MyBase.Properties, RepositoryItemTextEdit)
			End Get
		End Property

		Friend Overrides Sub ApplyProperties()
			Dim box As TextBoxBase = TryCast(Inner, TextBoxBase)
			If box Is Nothing Then Return
			' A MaxLength of zero or less falls back to the TextBox default of 32767 characters,
			' so longer text cannot be typed. In DevExpress, zero means no limit.
			box.MaxLength = If(Properties.MaxLength > 0, Properties.MaxLength, 32767)
			box.ReadOnly = Properties.ReadOnly
		End Sub
	End Class

	Public Class ButtonEdit
		Inherits TextEdit

		Public Sub New()
			' No button appears beside the text box, so this editor and those built on it are
			' plain text fields. DevExpress's ButtonEdit shows an ellipsis button by default.
			MyClass.New(New TextBox(), New RepositoryItemButtonEdit())
		End Sub

		Protected Sub New(inner As Control, properties As RepositoryItem)
			MyBase.New(inner, properties)
		End Sub
	End Class

	Public Class HyperLinkEdit
		Inherits ButtonEdit

		Public Sub New()
			' Only the text colour changes, and clicking does not open the link. DevExpress's
			' HyperLinkEdit opens its link when clicked.
			Inner.ForeColor = Color.Blue
		End Sub
	End Class

	Public Class MemoEdit
		Inherits TextEdit

		Public Sub New()
			MyBase.New(New TextBox() With {.Multiline = True, .ScrollBars = ScrollBars.Vertical}, New RepositoryItemTextEdit())
			Size = New Size(100, 96)
		End Sub
	End Class

	Public Class MemoExEdit
		Inherits ButtonEdit
	End Class

	Public Class PopupContainerEdit
		Inherits ButtonEdit
	End Class

	''' <summary>
	''' There is no popup grid or search, and EditValue is just the typed text. DevExpress's
	''' SearchLookUpEdit picks its value from a searchable popup.
	''' </summary>
	Public Class SearchLookUpEdit
		Inherits ButtonEdit
	End Class

	' A ComboBox listing Properties.Items; EditValue is the selected item or the typed text.
	Public Class ComboBoxEdit
		Inherits ButtonEdit

		Private ReadOnly Combo As ComboBox
		Private _UpdateCount As Integer
		Private _Rebuilding As Boolean

		Public Event SelectedIndexChanged As EventHandler

		Public Sub New()
			MyBase.New(New ComboBox(), New RepositoryItemComboBox())
			Combo = DirectCast(Inner, ComboBox)
			AddHandler Combo.SelectedIndexChanged, AddressOf ComboIndexChanged
			AddHandler Combo.TextChanged, Sub(s, e) If Combo.SelectedIndex < 0 Then SetEditValueFromUser(If(Combo.Text = "", Nothing, Combo.Text))
		End Sub

		Public Shadows ReadOnly Property Properties As RepositoryItemComboBox
			Get
				Return CType(MyBase.Properties, RepositoryItemComboBox)
			End Get
		End Property

		Public Property SelectedIndex As Integer
			Get
				Return Combo.SelectedIndex
			End Get
			Set(value As Integer)
				If value >= 0 AndAlso value < Combo.Items.Count Then Combo.SelectedIndex = value Else EditValue = Nothing
			End Set
		End Property

		Public Sub BeginUpdate()
			_UpdateCount += 1
		End Sub

		Public Sub EndUpdate()
			If _UpdateCount > 0 Then _UpdateCount -= 1
			If _UpdateCount = 0 Then ApplyProperties()
		End Sub

		Private Sub ComboIndexChanged(sender As Object, e As EventArgs)
			If _Rebuilding Then Return
			SetEditValueFromUser(If(Combo.SelectedIndex >= 0, Combo.SelectedItem, Nothing))
			RaiseEvent SelectedIndexChanged(Me, e)
		End Sub

		Protected Overrides Sub ShowEditValue()
			Dim index As Integer = If(IsNull(EditValue), -1, Properties.Items.IndexOf(EditValue))
			If index >= Combo.Items.Count Then index = -1
			Combo.SelectedIndex = index
			If index < 0 Then Combo.Text = If(IsNull(EditValue), "", Convert.ToString(EditValue))
		End Sub

		Friend Overrides Sub ApplyProperties()
			If _UpdateCount > 0 OrElse Combo Is Nothing Then Return
			Combo.MaxLength = Properties.MaxLength
			Dim before As Integer = Combo.SelectedIndex
			_Rebuilding = True
			Try
				WhileShowing(Sub()
								 Combo.Items.Clear()
								 For Each item As Object In Properties.Items
									 If item IsNot Nothing Then Combo.Items.Add(item)
								 Next
								 ShowEditValue()
							 End Sub)
			Finally
				_Rebuilding = False
			End Try
			If Combo.SelectedIndex <> before Then RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
		End Sub
	End Class

	Public Class MRUEdit
		Inherits ComboBoxEdit
	End Class

	' A DateTimePicker; Nothing, DBNull or Properties.NullDate shows Properties.NullText.
	Public Class DateEdit
		Inherits ButtonEdit

		Protected ReadOnly Picker As DateTimePicker

		Public Sub New()
			MyBase.New(New DateTimePicker() With {.Format = DateTimePickerFormat.Short}, New RepositoryItemDateEdit())
			Picker = DirectCast(Inner, DateTimePicker)
			AddHandler Picker.ValueChanged, AddressOf PickerValueChanged
			ApplyProperties()
		End Sub

		Public Shadows ReadOnly Property Properties As RepositoryItemDateEdit
			Get
				Return CType(MyBase.Properties, RepositoryItemDateEdit)
			End Get
		End Property

		Protected Overridable ReadOnly Property ValueFormat As DateTimePickerFormat
			Get
				Return DateTimePickerFormat.Short
			End Get
		End Property

		Private Sub PickerValueChanged(sender As Object, e As EventArgs)
			If Showing Then Return
			Picker.Format = ValueFormat
			SetEditValueFromUser(Picker.Value)
		End Sub

		Protected Overrides Sub ShowEditValue()
			Dim value As Object = EditValue
			If TypeOf value Is TimeSpan Then value = Date.Today.Add(CType(value, TimeSpan))
			value = ParseDate(value)
			If value Is Nothing OrElse Object.Equals(value, ParseDate(Properties.NullDate)) Then
				Picker.Format = DateTimePickerFormat.Custom
				Picker.CustomFormat = If(Properties.NullText.Trim = "", " ", "'" & Properties.NullText.Replace("'", "") & "'")
			Else
				Picker.Value = New Date(Math.Min(Math.Max(CDate(value).Ticks, Picker.MinDate.Ticks), Picker.MaxDate.Ticks))
				Picker.Format = ValueFormat
			End If
		End Sub

		Private Shared Function ParseDate(value As Object) As Object
			Dim d As Date
			If TypeOf value Is Date Then Return value
			If TypeOf value Is String AndAlso Date.TryParse(CStr(value), CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
			Return Nothing
		End Function

		Friend Overrides Sub ApplyProperties()
			If Picker IsNot Nothing Then WhileShowing(AddressOf ShowEditValue)
		End Sub
	End Class

	Public Class TimeEdit
		Inherits DateEdit

		Public Sub New()
			Picker.ShowUpDown = True
			ApplyProperties()
		End Sub

		Protected Overrides ReadOnly Property ValueFormat As DateTimePickerFormat
			Get
				Return DateTimePickerFormat.Time
			End Get
		End Property
	End Class

	' A NumericUpDown; Value is EditValue as a Decimal.
	Public Class BaseSpinEdit
		Inherits ButtonEdit

		Private ReadOnly Spin As NumericUpDown

		Public Event ValueChanged As EventHandler

		Public Sub New()
			' Properties is a plain RepositoryItemButtonEdit here, so no spin range or increment
			' settings exist and the box spans the whole Decimal range. DevExpress gives SpinEdit
			' a RepositoryItemSpinEdit with such settings.
			MyBase.New(New NumericUpDown() With {.Minimum = Decimal.MinValue, .Maximum = Decimal.MaxValue}, New RepositoryItemButtonEdit())
			Spin = DirectCast(Inner, NumericUpDown)
			AddHandler Spin.ValueChanged, Sub(s, e) SetEditValueFromUser(Spin.Value)
			EditValue = 0D
		End Sub

		Public Property Value As Decimal
			Get
				Try
					Return If(IsNull(EditValue), 0D, Convert.ToDecimal(EditValue))
				Catch ex As Exception
					Return 0D
				End Try
			End Get
			Set(value As Decimal)
				EditValue = value
			End Set
		End Property

		Protected Overrides Sub ShowEditValue()
			Dim d As Decimal = Value
			Spin.DecimalPlaces = Math.Min(10, (Decimal.GetBits(d)(3) >> 16) And &HFF)
			Spin.Value = d
		End Sub

		Protected Overrides Sub OnEditValueChanged(e As EventArgs)
			MyBase.OnEditValueChanged(e)
			RaiseEvent ValueChanged(Me, e)
		End Sub
	End Class

	Public Class SpinEdit
		Inherits BaseSpinEdit
	End Class

	''' <summary>
	''' No calculator drops down, so this is the same up-down box as SpinEdit. DevExpress's CalcEdit
	''' opens a calculator popup.
	''' </summary>
	Public Class CalcEdit
		Inherits BaseSpinEdit
	End Class

	' A CheckBox; Checked is EditValue as a Boolean and Text is Properties.Caption.
	Public Class CheckEdit
		Inherits BaseEdit

		Private ReadOnly Box As CheckBox

		Public Event CheckedChanged As EventHandler

		Public Sub New()
			MyBase.New(New CheckBox(), New RepositoryItemCheckEdit())
			Box = DirectCast(Inner, CheckBox)
			AddHandler Box.CheckedChanged, Sub(s, e) SetEditValueFromUser(Box.Checked)
			EditValue = False
		End Sub

		Public Shadows ReadOnly Property Properties As RepositoryItemCheckEdit
			Get
				Return CType(MyBase.Properties, RepositoryItemCheckEdit)
			End Get
		End Property

		Public Property Checked As Boolean
			Get
				Return Box.Checked
			End Get
			Set(value As Boolean)
				EditValue = value
			End Set
		End Property

		Public Overrides Property Text As String
			Get
				Return If(Properties Is Nothing, "", Properties.Caption)
			End Get
			Set(value As String)
				If Properties IsNot Nothing Then Properties.Caption = value
			End Set
		End Property

		Protected Overrides Sub ShowEditValue()
			Dim v As Object = EditValue
			Box.Checked = Not IsNull(v) AndAlso If(TypeOf v Is String, String.Equals(CStr(v), "True", StringComparison.OrdinalIgnoreCase), Convert.ToBoolean(v))
		End Sub

		Protected Overrides Sub OnEditValueChanged(e As EventArgs)
			MyBase.OnEditValueChanged(e)
			RaiseEvent CheckedChanged(Me, e)
		End Sub

		Friend Overrides Sub ApplyProperties()
			Box.Text = Properties.Caption
			Box.AutoCheck = Not Properties.ReadOnly
		End Sub
	End Class

	' Shows EditValue as its text.
	Public Class RadioGroup
		Inherits BaseEdit

		Public Sub New()
			' A Label shows EditValue as text, with no radio buttons and no Items. DevExpress's
			' RadioGroup draws one radio button per item in Properties.Items.
			MyBase.New(New Label(), New RepositoryItem())
		End Sub
	End Class

	' A PictureBox; EditValue is an Image or its bytes.
	Public Class PictureEdit
		Inherits BaseEdit

		Public Sub New()
			MyBase.New(New PictureBox() With {.SizeMode = PictureBoxSizeMode.Zoom}, New RepositoryItemPictureEdit())
			Size = New Size(100, 96)
		End Sub

		Public Property Image As Image
			Get
				If TypeOf EditValue Is Byte() Then
					Try
						Return Image.FromStream(New IO.MemoryStream(CType(EditValue, Byte())))
					Catch ex As Exception
					End Try
				End If
				Return TryCast(EditValue, Image)
			End Get
			Set(value As Image)
				EditValue = value
			End Set
		End Property

		Protected Overrides Sub ShowEditValue()
			DirectCast(Inner, PictureBox).Image = Image
		End Sub
	End Class

	' A colour swatch; Color is EditValue.
	Public Class ColorEdit
		Inherits BaseEdit

		Public Event ColorChanged As EventHandler

		Public Sub New()
			' A bordered Label shows the colour, and there is no picker to change it. DevExpress's
			' ColorEdit opens a colour dropdown.
			MyBase.New(New Label() With {.BorderStyle = BorderStyle.FixedSingle, .TextAlign = ContentAlignment.MiddleCenter}, New RepositoryItem())
		End Sub

		Public Property Color As Color
			Get
				If TypeOf EditValue Is Integer Then Return System.Drawing.Color.FromArgb(CInt(EditValue))
				Return If(TypeOf EditValue Is Color, CType(EditValue, Color), System.Drawing.Color.Empty)
			End Get
			Set(value As Color)
				EditValue = value
			End Set
		End Property

		Protected Overrides Sub ShowEditValue()
			Inner.BackColor = Color
			Inner.Text = If(Color.IsEmpty, "", Color.Name)
		End Sub

		Protected Overrides Sub OnEditValueChanged(e As EventArgs)
			MyBase.OnEditValueChanged(e)
			RaiseEvent ColorChanged(Me, e)
		End Sub
	End Class

End Namespace
