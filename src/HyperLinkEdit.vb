' Wraps the DevExpress hyperlink editor so it can bind to a StrataFrame business object through
' IBusinessBindable. The business object is resolved lazily. The first read of BusinessObject asks
' BusinessBasics to default it to the form's primary object. The BusinessObjectEvaluated flag,
' which IInitializeBusinessObject callers can also set, keeps that lookup from running again.
' Update modes default to OnPropertyChanged, and the private ShouldSerialize/Reset pairs keep
' default values out of designer-generated code.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms
Imports VelmeNex.StrataFrame.Business
Imports VelmeNex.StrataFrame.UI.Windows.Forms

Public Class HyperLinkEdit
	Inherits DevExpress.XtraEditors.HyperLinkEdit
	Implements IBusinessBindable, IInitializeBusinessObject

#Region " Properties "

	<Browsable(False)> _
	Public Property ControlSourceUpdateMode As ControlUpdateMode Implements IBusinessBindable.ControlSourceUpdateMode
		Get
			Return _ControlSourceUpdateMode
		End Get
		Set(ByVal value As ControlUpdateMode)
			_ControlSourceUpdateMode = value
		End Set
	End Property

	<Category("StrataFrame: Framework")> _
	<Description("Determines how the data source will be updated from the interaction with the control.")> _
	Public Property DataSourceUpdateMode() As DataSourceUpdateMode Implements IBusinessBindable.BindingUpdateMode
		Get
			Return _BindingUpdateMode
		End Get
		Set(ByVal value As DataSourceUpdateMode)
			_BindingUpdateMode = value
		End Set
	End Property

	''' <summary>
	''' Editability has no field of its own; it reads and writes the inherited Enabled property, so
	''' setting it False disables the whole control.
	''' </summary>
	Public Property BindingEditable As Boolean Implements IBusinessBindable.BindingEditable
		Get
			Return Me.Enabled
		End Get
		Set(ByVal value As Boolean)
			Me.Enabled = value
		End Set
	End Property

	<Browsable(False)> Public Property BindingField As String = "" Implements IBusinessBindable.BindingField

	<Browsable(False)> _
	Public Property BusinessObject() As BusinessLayerBase Implements IBusinessBindable.BusinessObject
		Get
			' lazy evaluating so we can check if we are supposed to have it
			If Not _BusinessObjectEvaluated Then
				' The flag is set before the lookup, so a lookup that throws is not retried on
				' later reads, and the empty Catch leaves the field unchanged.
				_BusinessObjectEvaluated = True
				Try
					' GetService returns Nothing when the control has no site, as at run time
					' outside a designer; DirectCast passes that Nothing to the helper along with
					' the DesignMode flag.
					BusinessBasics.DefaultBusinessObjectToFormPrimary(Me.DesignMode, _BusinessObject, DirectCast(Me.GetService(GetType(IDesignerHost)), IDesignerHost))
				Catch ex As Exception
				End Try
			End If

			Return _BusinessObject
		End Get
		Set(ByVal value As BusinessLayerBase)
			' The control is registered with the business object only at run time; in the designer
			' the assignment is only stored.
			If Not Me.DesignMode AndAlso Not value Is Nothing Then value.AddToListOfBoundControls(Me)
			' The value must be a BusinessLayer or Nothing, or DirectCast throws
			' InvalidCastException before the field changes. This setter leaves
			' _BusinessObjectEvaluated alone, so the first read afterwards still runs the default
			' lookup.
			_BusinessObject = DirectCast(value, BusinessLayer)
		End Set
	End Property

	<Browsable(False)> Public Property BindingProperty As String = "Text" Implements IBusinessBindable.BindingProperty

	<DefaultValue(False)> _
	<Category("StrataFrame: Framework")> _
	<Editor("VelmeNex.StrataFrame.Extensibility.BindingPropertyEditor, VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7", GetType(System.Drawing.Design.UITypeEditor))> _
	<Description("The property on this control to which the data is bound.")> _
	Public Property IgnoreManageUIReadOnlyState() As Boolean Implements IBusinessBindable.IgnoreManageUIReadOnlyState

	<Browsable(False)> _
	Public Property BindingFormat As String = "" Implements IBusinessBindable.BindingFormat
#End Region

#Region " ShouldSerialize Functions "

	''' <summary>
	''' The designer finds ShouldSerializeX and ResetX methods by name through reflection, so they
	''' work while private; here the business object is written to designer code only when one is
	''' assigned.
	''' </summary>
	Private Function ShouldSerializeBusinessObject() As Boolean
		Return _BusinessObject IsNot Nothing
	End Function

	Private Sub ResetBusinessObject()
		_BusinessObject = Nothing
	End Sub

	''' <summary>
	''' OnPropertyChanged matches the field initializer, so only a changed mode is serialized, and
	''' Reset restores it.
	''' </summary>
	Private Function ShouldSerializeControlSourceUpdateMode() As Boolean
		Return ControlSourceUpdateMode <> System.Windows.Forms.ControlUpdateMode.OnPropertyChanged
	End Function

	Private Sub ResetControlSourceUpdateMode()
		ControlSourceUpdateMode = System.Windows.Forms.ControlUpdateMode.OnPropertyChanged
	End Sub

	Private Function ShouldSerializeDataSourceUpdateMode() As Boolean Implements IBusinessBindable.ShouldSerializeBindingUpdateMode
		Return DataSourceUpdateMode <> System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged
	End Function

	Private Sub ResetDataSourceUpdateMode() Implements IBusinessBindable.ResetBindingUpdateMode
		DataSourceUpdateMode = System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged
	End Sub

#End Region

#Region " Internal Properties "

	''' <summary>
	''' Initialization code can set this True before the first read to skip the default lookup, or
	''' set it False so the next read runs the lookup again.
	''' </summary>
	Public Property BusinessObjectEvaluated As Boolean Implements IInitializeBusinessObject.BusinessObjectEvaluated
		Get
			Return _BusinessObjectEvaluated
		End Get
		Set(ByVal value As Boolean)
			_BusinessObjectEvaluated = value
		End Set
	End Property

#End Region

#Region " Private Variables "

	Private _BusinessObject As BusinessLayer
	Private _BindingUpdateMode As DataSourceUpdateMode = System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged
	Private _ControlSourceUpdateMode As ControlUpdateMode = System.Windows.Forms.ControlUpdateMode.OnPropertyChanged
	Private _BusinessObjectEvaluated As Boolean = False

#End Region

End Class
