Imports VelmeNex.StrataFrame.Business
Imports VelmeNex.StrataFrame.UI

''' <summary>
''' StrataFrame Desktop UI wrapper for the <see cref="DevExpress.XtraEditors.CalcEdit"/> control.
''' </summary>
''' <remarks>This class is typically used by the code generator to produce properly bound 
''' UI controls.</remarks>
<System.ComponentModel.Category("Devexpress StrataFrame UI Controls")> _
Public Class CalcEdit
	Inherits DevExpress.XtraEditors.CalcEdit
	Implements IBusinessBindable, IInitializeBusinessObject

	''' <summary>New default constructor for this class.</summary>
	Public Sub New()
		MyBase.New()


	End Sub

#Region "IBusinessBindable Implementation"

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
	Private _BindingUpdateMode As System.Windows.Forms.DataSourceUpdateMode = System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged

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
	Private Sub ResetControlSourceUpdateMode()
		_ControlSourceUpdateMode = ControlUpdateMode.OnPropertyChanged
	End Sub
	Private Function ShouldSerializeControlSourceUpdateMode() As Boolean
		Return _ControlSourceUpdateMode <> ControlUpdateMode.OnPropertyChanged
	End Function
	Private _ControlSourceUpdateMode As System.Windows.Forms.ControlUpdateMode = ControlUpdateMode.OnPropertyChanged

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
	''' <summary> Holds the actual value of the <see cref="BindingField"/> property. </summary>
	Private _BusinessObject As BusinessLayer
	Private _BindingField As String = ""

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
			' The first read tries once to default the business object to the form's primary
			' business object. Later reads return the stored value without trying again.
			If (Not _BusinessObjectEvaluated) Then
				' The flag is set before the attempt. A throwing attempt is therefore not
				' retried on every read, and a read made during the attempt does not start
				' another one.
				_BusinessObjectEvaluated = True
				Try
					' GetService returns Nothing when the control is not sited, so at run time
					' the designer host passed here is usually Nothing.
					BusinessBasics.DefaultBusinessObjectToFormPrimary(DesignMode, _BusinessObject, DirectCast(GetService(GetType(System.ComponentModel.Design.IDesignerHost)), System.ComponentModel.Design.IDesignerHost))
				Catch ex As Exception
					' Bury this, all we really want to do is try to set it automatically if
					'		it has not been manually set.
				End Try
			End If

			' This may still be Nothing if no assignment was made and the defaulting attempt
			' did not supply an object.
			Return _BusinessObject
		End Get

		Set(ByVal Value As BusinessLayerBase)
			' Registration happens only at run time with a non-null value, and each such
			' assignment registers again. Assigning a value leaves BusinessObjectEvaluated
			' unchanged, so a later first read still makes the defaulting attempt.
			If Not DesignMode AndAlso Not Value Is Nothing Then
				Value.AddToListOfBoundControls(Me)
			End If

			' Any BusinessLayerBase that is not a BusinessLayer makes this cast throw, after
			' the registration above.
			_BusinessObject = CType(Value, BusinessLayer)
		End Set
	End Property
	''' <summary>
	''' This reads the field directly, so asking whether to serialize never triggers the
	''' defaulting attempt in the getter.
	''' </summary>
	Private Function ShouldSerializeBusinessObject() As Boolean
		Return Not _BusinessObject Is Nothing
	End Function
	Private Sub ResetBusinessObject()
		_BusinessObject = Nothing
	End Sub

	''' <summary>
	''' Setting this to False makes the next BusinessObject read try defaulting again. Setting
	''' it to True before the first read suppresses the attempt.
	''' </summary>
	Public Property BusinessObjectEvaluated() As Boolean Implements IInitializeBusinessObject.BusinessObjectEvaluated
		Get
			Return _BusinessObjectEvaluated
		End Get
		Set(ByVal value As Boolean)
			_BusinessObjectEvaluated = value
		End Set
	End Property
	Private _BusinessObjectEvaluated As Boolean = False

	''' <summary>
	''' The property on this control to which the data is bound.
	''' </summary>
	<System.ComponentModel.DefaultValue("Value")> _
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
	''' <summary>
	''' Must match the DefaultValue attribute ("Value"), or the designer treats the default as a
	''' changed setting.
	''' </summary>
	Private _BindingProperty As String = "Value"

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
	Private _IgnoreManageUIReadOnlyState As Boolean = False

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
