Imports System.ComponentModel.Design
Imports VelmeNex.StrataFrame.Business
Imports DevExpress.Utils.Serializing

''' <summary>
''' StrataFrame Desktop UI wrapper for the <see cref="DevExpress.XtraEditors.ButtonEdit"/> control.
''' </summary>
''' <remarks>This class is typically used by the code generator to produce properly bound 
''' UI controls.</remarks>
<System.ComponentModel.Category("Devexpress StrataFrame UI Controls")> _
Public Class ButtonEdit
	Inherits DevExpress.XtraEditors.ButtonEdit

	Implements IBusinessBindable

	''' <summary>
	''' The parameterless constructor lets the designer and the code generator create this
	''' control.
	''' </summary>
	Public Sub New()

	End Sub

#Region " Public Fields "

	''' <summary> Holds the actual value of the <see cref="BindingField"/> property. </summary>
	Private _BusinessObject As BusinessLayer

	Private _BindingField As String = ""

	Private _BindingProperty As String = "Text"

	Private _IgnoreManageUIReadOnlyState As Boolean = False

#End Region

#Region "Public Methods"

	<System.ComponentModel.Description("Determines how the data source will be updated from the interaction with the control."), _
	System.ComponentModel.Category("StrataFrame: Framework")> _
	Public Property DataSourceUpdateMode() As System.Windows.Forms.DataSourceUpdateMode Implements IBusinessBindable.BindingUpdateMode
		Get
			Return _BindingUpdateMode
		End Get
		Set(ByVal value As System.Windows.Forms.DataSourceUpdateMode)
			_BindingUpdateMode = value
		End Set
	End Property
	''' <summary>
	''' Default for DataSourceUpdateMode. ShouldSerializeBindingUpdateMode and
	''' ResetBindingUpdateMode compare against the same value, so all three must change
	''' together.
	''' </summary>
	Private _BindingUpdateMode As System.Windows.Forms.DataSourceUpdateMode = System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged

	''' <summary>
	''' Returns True only when the mode differs from OnPropertyChanged. Keep this in step with
	''' the field initializer and ResetBindingUpdateMode.
	''' </summary>
	Private Function ShouldSerializeBindingUpdateMode() As Boolean Implements IBusinessBindable.ShouldSerializeBindingUpdateMode
		Return _BindingUpdateMode <> System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged
	End Function
	Private Sub ResetBindingUpdateMode() Implements IBusinessBindable.ResetBindingUpdateMode
		_BindingUpdateMode = System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged
	End Sub

	Public Property ControlSourceUpdateMode() As System.Windows.Forms.ControlUpdateMode Implements IBusinessBindable.ControlSourceUpdateMode
		Get
			Return _ControlSourceUpdateMode
		End Get
		Set(ByVal value As System.Windows.Forms.ControlUpdateMode)
			_ControlSourceUpdateMode = value
		End Set
	End Property
	''' <summary>
	''' The designer finds ResetControlSourceUpdateMode and
	''' ShouldSerializeControlSourceUpdateMode by name. Their default must match the field
	''' initializer below.
	''' </summary>
	Private Sub ResetControlSourceUpdateMode()
		_ControlSourceUpdateMode = ControlUpdateMode.OnPropertyChanged
	End Sub
	Private Function ShouldSerializeControlSourceUpdateMode() As Boolean
		Return _ControlSourceUpdateMode <> ControlUpdateMode.OnPropertyChanged
	End Function
	Private _ControlSourceUpdateMode As System.Windows.Forms.ControlUpdateMode = ControlUpdateMode.OnPropertyChanged

	''' <summary>
	''' Editability is mapped onto Enabled. Turning editing off disables the whole editor,
	''' including its buttons, rather than making it read-only.
	''' </summary>
	Public Property BindingEditable() As Boolean Implements IBusinessBindable.BindingEditable
		Get
			Return Enabled
		End Get
		Set(ByVal Value As Boolean)
			Enabled = Value
		End Set
	End Property

	''' <summary>
	''' The name of the property or field to bind to. 
	''' </summary>
	<System.ComponentModel.DefaultValue("")> _
	<System.ComponentModel.Description("The property on this control to which the data is bound.")> _
	<System.ComponentModel.Category("StrataFrame: Framework")> _
	Public Property BindingField() As String Implements IBusinessBindable.BindingField
		Get
			Return _BindingField
		End Get
		Set(ByVal Value As String)
			_BindingField = Value
		End Set
	End Property

	''' <summary>
	''' The object in which the property on this control is bound.
	''' </summary>
	''' <remarks>Setting the value of this property adds the control to a
	''' collection in the business object so it can receive automatic
	''' property change events via Event Handlers on the Page.</remarks>
	<System.ComponentModel.Bindable(False)> _
	<System.ComponentModel.Description("The object in which the property on this control is bound.")> _
	<System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.BindingCompleteState), "")> _
	<System.ComponentModel.Category("StrataFrame: Framework")> _
	Public Property BusinessObject() As BusinessLayerBase Implements IBusinessBindable.BusinessObject
		Get
			Return _BusinessObject
		End Get
		Set(ByVal Value As BusinessLayerBase)
			' Registration happens only at run time and only for a non-null value. Each such
			' assignment calls AddToListOfBoundControls again, even for the same object.
			' Clearing or replacing the value only changes the stored reference; nothing is
			' called on the object held before.
			If Not DesignMode AndAlso Not Value Is Nothing Then
				Value.AddToListOfBoundControls(Me)
			End If

			' The value must be a BusinessLayer. Any other BusinessLayerBase makes this cast
			' throw after the registration above has already run.
			_BusinessObject = CType(Value, BusinessLayer)
		End Set
	End Property
	''' <summary>
	''' The designer writes a BusinessObject assignment only when one is held.
	''' ResetBusinessObject clears it.
	''' </summary>
	Private Function ShouldSerializeBusinessObject() As Boolean
		Return Not _BusinessObject Is Nothing
	End Function
	Private Sub ResetBusinessObject()
		_BusinessObject = Nothing
	End Sub

	''' <summary>
	''' The property on this control to which the data is bound.
	''' </summary>
	<System.ComponentModel.DefaultValue("Text")> _
	<System.ComponentModel.Description("The property on this control to which the data is bound.")> _
	<System.ComponentModel.Category("StrataFrame: Framework")> _
	<System.ComponentModel.Editor("VelmeNex.StrataFrame.Extensibility.BindingPropertyEditor, VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7", GetType(System.Drawing.Design.UITypeEditor))> _
	Public Property BindingProperty() As String Implements IBusinessBindable.BindingProperty
		Get
			Return _BindingProperty
		End Get
		Set(ByVal Value As String)
			_BindingProperty = Value
		End Set
	End Property

	<System.ComponentModel.DefaultValue(False), _
	System.ComponentModel.Description("The property on this control to which the data is bound."), _
	System.ComponentModel.Editor("VelmeNex.StrataFrame.Extensibility.BindingPropertyEditor, VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7", GetType(System.Drawing.Design.UITypeEditor)), _
	System.ComponentModel.Category("StrataFrame: Framework")> _
	Public Property IgnoreManageUIReadOnlyState() As Boolean Implements IBusinessBindable.IgnoreManageUIReadOnlyState
		Get
			Return _IgnoreManageUIReadOnlyState
		End Get
		Set(ByVal Value As Boolean)
			_IgnoreManageUIReadOnlyState = Value
		End Set
	End Property
	''' <summary> Holds the actual value of the <see cref="BindingFormat"/> property. </summary>
	Private _BindingFormat As String = ""
	Public Property BindingFormat() As String Implements IBusinessBindable.BindingFormat
		Get
			Return _BindingFormat
		End Get
		Set(ByVal Value As String)
			_BindingFormat = Value
		End Set
	End Property

#End Region

End Class
