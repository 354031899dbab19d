Imports System.ComponentModel.Design
Imports VelmeNex.StrataFrame.Business
Imports DevExpress.Utils.Serializing

''' <summary>
''' StrataFrame Desktop UI wrapper for the <see cref="DevExpress.XtraEditors.CheckEdit"/> control.
''' </summary>
''' <remarks>This class is typically used by the code generator to produce properly bound 
''' UI controls.</remarks>
<System.ComponentModel.Category("Devexpress StrataFrame UI Controls")> _
Public Class CheckEdit
	Inherits DevExpress.XtraEditors.CheckEdit
	Implements IBusinessBindable, IInitializeBusinessObject, ILocalizable, IInitOnFormLoad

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
			If (Not _BusinessObjectEvaluated) Then
				_BusinessObjectEvaluated = True
				Try
					' GetService returns Nothing when the control is not sited, so outside the
					' designer the host argument is usually Nothing.
					BusinessBasics.DefaultBusinessObjectToFormPrimary(DesignMode, _BusinessObject, DirectCast(GetService(GetType(System.ComponentModel.Design.IDesignerHost)), System.ComponentModel.Design.IDesignerHost))
				Catch ex As Exception
					' Bury this, all we really want to do is try to set it automatically if
					'		it has not been manually set.
				End Try
			End If

			Return _BusinessObject
		End Get

		Set(ByVal Value As BusinessLayerBase)
			' Registration happens only at run time for a non-null value, and each assignment
			' registers again. Assigning does not touch BusinessObjectEvaluated.
			If Not DesignMode AndAlso Not Value Is Nothing Then
				Value.AddToListOfBoundControls(Me)
			End If

			' Any BusinessLayerBase that is not a BusinessLayer makes this cast throw, after
			' the registration above.
			_BusinessObject = CType(Value, BusinessLayer)
		End Set
	End Property
	''' <summary>
	''' Reads the field directly so the serialization check does not run the defaulting in the
	''' getter.
	''' </summary>
	Private Function ShouldSerializeBusinessObject() As Boolean
		Return Not _BusinessObject Is Nothing
	End Function
	Private Sub ResetBusinessObject()
		_BusinessObject = Nothing
	End Sub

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
	<System.ComponentModel.DefaultValue("Checked")> _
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
	''' Must match the DefaultValue attribute ("Checked"), or the designer treats the default as
	''' a changed setting.
	''' </summary>
	Private _BindingProperty As String = "Checked"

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

	''' <summary>States whether this property supports localization or not.</summary>
	''' <value>The <see cref="ILocalizable.LocalizationKey" /> contains the name of the key entry that holds the localized text for this property.</value>
	''' <remarks>Any localization text set on this property is directly assigned to this
	''' property via Reflection.</remarks>
	<System.ComponentModel.Description("The localization key that is used to lookup the localized text."), _
	System.ComponentModel.Category("StrataFrame: Framework")> _
	Public Property LocalizationKey() As String Implements ILocalizable.LocalizationKey
		Get
			Return _LocalizationKey
		End Get
		Set(ByVal Value As String)
			' The key is stored before the lookup runs, so it is kept even when the lookup
			' throws.
			_LocalizationKey = Value

			' At run time every assignment applies the localized text at once. In design mode
			' only the key is stored. Any exception is swallowed, so this setter never throws.
			Try
				If (Not DesignMode) Then
					Localization.SetLocalizationOnControl(Me)
				End If
			Catch ex As Exception
				' There is not much we can do here except make sure the property
				'		setting itself actually gets set to the key name.
			End Try
		End Set
	End Property
	Private _LocalizationKey As String = ""

	''' <summary>States the name of the property that will have the localized text loaded into.</summary>
	<System.ComponentModel.Description("The name of the property to load the localized text into."), _
	System.ComponentModel.Category("StrataFrame: Framework")> _
	Public Property PropertyToLocalize() As String Implements ILocalizable.PropertyToLocalize
		Get
			Return _PropertyToLocalize
		End Get
		Set(ByVal Value As String)
			_PropertyToLocalize = Value
		End Set
	End Property
	''' <summary>
	''' "Text" is the only property name SetLocalization accepts. Changing this default without
	''' changing SetLocalization leaves the control unlocalized.
	''' </summary>
	Private _PropertyToLocalize As String = "Text"

	''' <summary>Property that lets the ILocalizable
	'''		framework know if this control has any extra settings
	'''		other than the default one.</summary>
	Public ReadOnly Property HasAdditionalLocalizations() As Boolean Implements ILocalizable.HasAdditionalLocalizations
		Get
			' Always False: only the single PropertyToLocalize entry is localized.
			Return False
		End Get
	End Property

	''' <summary>Sets the localization value for the <see cref="ILocalizable.PropertyToLocalize" /> properties setting.  
	''' Should only be called once the object has been fully initialized.</summary>
	''' <param name="PropertyName">The name of the property to set.</param>
	''' <param name="LocalizedText">The localized text to set the property to.</param>
	Public Function SetLocalization(ByVal PropertyName As String, ByVal LocalizedText As String) As Boolean Implements ILocalizable.SetLocalization
		Dim ReturnValue As Boolean = False

		' String.Equals here is ordinal and case-sensitive. "text" returns False and leaves
		' the caption unchanged, and a Nothing PropertyName throws NullReferenceException.
		If PropertyName.Equals("Text") Then
			ReturnValue = True
			Text = LocalizedText
		End If

		Return ReturnValue
	End Function

	''' <summary> Holds the actual value of the <see cref="ParentContainer"/> property.  </summary>
	Private _ParentContainer As IContainerControl

	''' <summary>Container control the object should be used on.</summary>
	''' <remarks>The ParentContainer should be automatically picked up by the framework if
	''' it is set to anything via the default properties.</remarks>
	<System.ComponentModel.Bindable(False)> _
	<System.ComponentModel.Description("The object in which the property on this control is bound.")> _
	<System.ComponentModel.DefaultValue(GetType(System.ComponentModel.TypeConverter), "")> _
	<System.ComponentModel.Category("StrataFrame: Framework")> _
	Public Property ParentContainer() As IContainerControl Implements IInitOnFormLoad.ParentContainer
		Get
			' Only in design mode, and only while no container is held, the designer's root
			' component is taken as the container. Any exception in this lookup is swallowed
			' and the stored value is returned.
			Try
				If (_ParentContainer Is Nothing AndAlso DesignMode) Then
					Dim DesignHost As IDesignerHost = DirectCast(GetService(GetType(IDesignerHost)), IDesignerHost)
					If Not DesignHost Is Nothing Then
						' Array.IndexOf returns -1 when the root's type does not list
						' IContainerControl among its interfaces. When this control is itself
						' the root being designed, no message is shown and the value stays
						' Nothing.
						If Array.IndexOf(DesignHost.RootComponent.GetType.GetInterfaces(), GetType(IContainerControl)) <= -1 AndAlso Not DesignHost.RootComponent Is Me Then
							Dim ErrorMsg As String
							ErrorMsg = "The object that the business object has been dropped on must implement " & vbCrLf
							ErrorMsg += "VelmeNex.StrataFrame.UI.Windows.Forms.IContainerControl."
							' The field stays Nothing after the message. Every later
							' design-time read repeats this check and shows the message again.
							MsgBox(ErrorMsg, MsgBoxStyle.Exclamation, "Invalid StrataFrame Container")
							_ParentContainer = Nothing
						Else
							If DesignHost.RootComponent Is Me Then
								_ParentContainer = Nothing
							Else
								' The interface check above guarantees this cast succeeds.
								_ParentContainer = CType(DesignHost.RootComponent, IContainerControl)
							End If
						End If
					End If
				End If
			Catch ex As Exception
			End Try

			Return _ParentContainer
		End Get
		Set(ByVal Value As IContainerControl)
			' Only a non-null value at run time queues the control for load-time
			' initialization, and each such assignment queues it again. In design mode the
			' value is only stored.
			If Not DesignMode AndAlso Not Value Is Nothing Then
				Value.AddObjectToInitOnLoad(Me)
			End If

			_ParentContainer = Value
		End Set
	End Property

	''' <summary> Holds the actual value of the <see cref="InitializationPriority"/> property.  </summary>
	Private _InitializationPriority As Integer = 150
	''' <summary>Priority at which the object would like to be initialized. 
	''' Low values cause the object to be initialized first.</summary>
	<System.ComponentModel.Description("The order in which to initialize the objects on the form.  Low numbers go first."), _
	System.ComponentModel.Category("StrataFrame: Framework")> _
	Public Property InitializationPriority() As Integer Implements IInitOnFormLoad.InitializationPriority
		Get
			' Default is 150. An object with priority 100 is initialized before this control,
			' and one with 200 after it.
			Return _InitializationPriority
		End Get
		Set(ByVal Value As Integer)
			_InitializationPriority = Value
		End Set
	End Property

	''' <summary>Event that fires when the parent form has been loaded.</summary>
	'''<remarks>This event fires when the parent form's Form_Load event has been invoked.
	'''It gives the controls that are containing this object the opportunity to take
	'''	control of the initialization process. This allows methods such as DataBind()
	'''	to be called and the object initialized itself after the page is live.</remarks>
	Public Event ParentFormLoading As IInitOnFormLoad.ParentFormLoadingEventHandler Implements IInitOnFormLoad.ParentFormLoading
	''' <summary>
	''' This is private and reachable only through IInitOnFormLoad. With no handlers attached,
	''' RaiseEvent does nothing.
	''' </summary>
	Private Sub RaiseParentFormLoadingEvent() Implements IInitOnFormLoad.RaiseParentFormLoadingEvent
		RaiseEvent ParentFormLoading()
	End Sub

	''' <summary>Default process to initialize the object based on defined
	'''		localization settings as part of the Init On Load framework.</summary>
	Protected Sub InitializeObject()
		' Unlike the LocalizationKey setter, this call is not wrapped in Try, so a lookup
		' failure propagates to whoever runs load-time initialization.
		Localization.SetLocalizationOnControl(Me)
	End Sub

	''' <summary>Default process to initialize the object based on defined
	''' 		localization settings as part of the Init On Load framework.</summary>
	Private Sub InitializeObjectOnLoad() Implements IInitOnFormLoad.InitializeObject
		' The interface member is private and delegates to the protected InitializeObject,
		' which derived classes can also call.
		InitializeObject()
	End Sub

#End Region

End Class
