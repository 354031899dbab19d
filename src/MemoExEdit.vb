' Gives the DevExpress pop-up memo editor StrataFrame binding through IBusinessBindable.
' BusinessObject is filled on demand. Its first read passes DesignMode, the backing field and any
' designer host to BusinessBasics, which defaults it to the form's primary object. A shared
' evaluated flag, also reachable through IInitializeBusinessObject, limits that to one attempt.
' ShouldSerialize and Reset methods keep default binding modes and an unset business object out of
' designer code.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms
Imports VelmeNex.StrataFrame.Business
Imports VelmeNex.StrataFrame.UI.Windows.Forms

Public Class MemoExEdit
	Inherits DevExpress.XtraEditors.MemoExEdit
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
	''' Returns and changes Enabled, so an editable state of False greys out the whole editor,
	''' pop-up button included.
	''' </summary>
	Public Property BindingEditable As Boolean Implements IBusinessBindable.BindingEditable
		Get
			Return Me.Enabled
		End Get
		Set(ByVal value As Boolean)
			Me.Enabled = value
		End Set
	End Property

	''' <summary>
	''' Empty until set; no data field is named by default.
	''' </summary>
	<Browsable(False)> Public Property BindingField As String = "" Implements IBusinessBindable.BindingField

	<Browsable(False)> _
	Public Property BusinessObject() As BusinessLayerBase Implements IBusinessBindable.BusinessObject
		Get
			' lazy evaluating so we can check if we are supposed to have it
			If Not _BusinessObjectEvaluated Then
				' Flipped before calling the helper, so a lookup that throws is never repeated.
				_BusinessObjectEvaluated = True
				Try
					' When the control has no site, GetService returns Nothing and DirectCast
					' forwards it, so the helper must handle a Nothing host.
					BusinessBasics.DefaultBusinessObjectToFormPrimary(Me.DesignMode, _BusinessObject, DirectCast(Me.GetService(GetType(IDesignerHost)), IDesignerHost))
				Catch ex As Exception
				End Try
			End If

			Return _BusinessObject
		End Get
		Set(ByVal value As BusinessLayerBase)
			' Registration with the business object's bound-control list runs only outside design
			' mode and only for a non-Nothing value.
			If Not Me.DesignMode AndAlso Not value Is Nothing Then value.AddToListOfBoundControls(Me)
			' Throws InvalidCastException for a BusinessLayerBase that is not a BusinessLayer. The
			' evaluated flag is not set, so the first read still calls the helper.
			_BusinessObject = DirectCast(value, BusinessLayer)
		End Set
	End Property

	<Browsable(False)> Public Property BindingProperty As String = "Text" Implements IBusinessBindable.BindingProperty

	''' <summary>
	''' DefaultValue(False) keeps a False value out of generated designer code.
	''' </summary>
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
	''' Because the designer finds ShouldSerialize methods by name, this can stay private; the
	''' business object is serialized only when non-Nothing.
	''' </summary>
	Private Function ShouldSerializeBusinessObject() As Boolean
		Return _BusinessObject IsNot Nothing
	End Function

	''' <summary>
	''' Resets just the field, so a later read returns Nothing unless the evaluated flag is cleared.
	''' </summary>
	Private Sub ResetBusinessObject()
		_BusinessObject = Nothing
	End Sub

	Private Function ShouldSerializeControlSourceUpdateMode() As Boolean
		Return ControlSourceUpdateMode <> System.Windows.Forms.ControlUpdateMode.OnPropertyChanged
	End Function

	Private Sub ResetControlSourceUpdateMode()
		ControlSourceUpdateMode = System.Windows.Forms.ControlUpdateMode.OnPropertyChanged
	End Sub

	''' <summary>
	''' Part of the interface, so the binding layer can query it; it is True only when the mode is
	''' not OnPropertyChanged.
	''' </summary>
	Private Function ShouldSerializeDataSourceUpdateMode() As Boolean Implements IBusinessBindable.ShouldSerializeBindingUpdateMode
		Return DataSourceUpdateMode <> System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged
	End Function

	Private Sub ResetDataSourceUpdateMode() Implements IBusinessBindable.ResetBindingUpdateMode
		DataSourceUpdateMode = System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged
	End Sub

#End Region

#Region " Internal Properties "

	''' <summary>
	''' A True value suppresses the lazy default; False arms it again for the next read.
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
