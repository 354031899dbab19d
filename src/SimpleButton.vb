Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports VelmeNex.StrataFrame.Business
Imports VelmeNex.StrataFrame.Data
Imports DevExpress.XtraEditors.Repository

''' <summary>
''' This control serves as an intermediary between those controls designed to directly interact
''' with an underlying data store and a user.  A BindableUserControl is designed to interact 
''' with a data store only through a BusinessControl that presents to it the same properties
''' and services that a typical data store would provide.
''' </summary>
''' <remarks>TFS95 - Enhanced the control to include an initialization priority mechanism.  This will enabled the 
''' controls on the underlying form to be initialized in a sequence thus ensuring those who depend on other 
''' controls to drive their initialization logic will have values after their dependant values have been set.
''' </remarks>
Public Class SimpleButton
    Inherits DevExpress.XtraEditors.SimpleButton
    Implements UI.IInitOnFormLoad
    Implements IBusinessBindable
    Implements UI.ILocalizable

#Region " Declarations "

    ''' <summary>
    ''' The field is typed BusinessLayer while the BusinessObject property exposes
    ''' BusinessLayerBase. Any value assigned through the property must therefore be a
    ''' BusinessLayer at runtime for the assignment to succeed.
    ''' </summary>
    Private _BusinessObject As BusinessLayer
    Private _BindingField As String = ""
    Private _BindingFormat As String = ""
    ''' <summary>
    ''' This names the property on this button that binding writes to. Text is the button
    ''' caption.
    ''' </summary>
    Private _BindingProperty As String = "Text"
    Private _IgnoreManageUIReadOnlyState As Boolean = False
    Private _BindingUpdateMode As DataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
    Private _ControlSourceUpdateMode As ControlUpdateMode = ControlUpdateMode.OnPropertyChanged
    Private _LocalizationKey As String = ""
    Private _PropertyToLocalize As String = "Text"
    ''' <summary>
    ''' This is the default order value handed to the containing form. Per the
    ''' InitializationPriority remarks, lower values are initialized earlier. This class only
    ''' stores the number.
    ''' </summary>
    Private _InitializationPriority As Integer = 150
    Private _ParentContainer As IContainerControl
    ''' <summary>
    ''' This event is raised only through IInitOnFormLoad.RaiseParentFormLoadingEvent. Handlers
    ''' run when the container calls that method, not when the button itself is created.
    ''' </summary>
    Public Event ParentFormLoading() Implements IInitOnFormLoad.ParentFormLoading

#End Region

#Region " Properties "

    ''' <summary>
    ''' This property indicates how the linked control should be updated when
    ''' its underlying value is updated in the BusinessObject
    ''' </summary>
    ''' <value>A value indicating if and when the control should be updated
    ''' with changes to its value in the BusinessObject</value>
    ''' <returns>A ControlUpdateMode value indicating when (if at all) the
    ''' control should be updated when changes are made to its value in 
    ''' the BusinessObject</returns>
    ''' <remarks>This property defaults to the OnPropertyChanged update mode</remarks>
    Public Property ControlSourceUpdateMode() As ControlUpdateMode Implements IBusinessBindable.ControlSourceUpdateMode
        Get
            Return _ControlSourceUpdateMode
        End Get

        Set(ByVal value As ControlUpdateMode)
            _ControlSourceUpdateMode = value
        End Set
    End Property

    <Description("Determines how the data source will be updated from the interaction with the control."), Category("StrataFrame: Framework")>
    Public Property DataSourceUpdateMode() As DataSourceUpdateMode Implements IBusinessBindable.BindingUpdateMode
        Get
            Return _BindingUpdateMode
        End Get

        Set(ByVal value As DataSourceUpdateMode)
            _BindingUpdateMode = value
        End Set
    End Property


    Public Property BindingEditable() As Boolean Implements IBusinessBindable.BindingEditable
        Get
            ' BindingEditable maps straight to Enabled. Setting it to False disables the
            ' button, which then stops responding to clicks. It is not a read-only state.
            Return MyBase.Enabled
        End Get

        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property


    ''' <summary>
    ''' This field indicates which property of the data store should be bound to 
    ''' this control.
    ''' </summary>
    ''' <returns>A value indicating which property of the data store (path) should
    ''' be bound to this control</returns>
    Public Property BindingField() As String Implements IBusinessBindable.BindingField
        Get
            Return _BindingField
        End Get

        Set(ByVal value As String)
            _BindingField = value
        End Set
    End Property

    ''' <summary>
    ''' This property identifies the business object that is mapped to this control
    ''' within the context of the form to which this control is bound
    ''' </summary>
    ''' <value>A string that represents the key given to the business object
    ''' that was made available to the form to which this component is bound
    ''' </value>
    ''' <returns>A string representing the configured business object key </returns>
    ''' <remarks>Prior to setting the mapping key, it must first be defined
    ''' on the form.  To notify all controls on the form either at design
    ''' time or through dynamic changes, when the form must re-render any
    ''' BusinessObject mapped controls, it fires an event that is handled
    ''' by any control implementing a binding relationship.</remarks>
    ''' 
    Public Property BusinessObject() As BusinessLayerBase Implements IBusinessBindable.BusinessObject
        Get
            ' This getter returns only what was assigned. Unlike the spin and text editors,
            ' the button never looks up the form's primary business object on its own.
            Return _BusinessObject
        End Get
        Set(ByVal value As BusinessLayerBase)
            ' The control registers with the business object only at runtime, and before the
            ' field is stored. Each non-null assignment registers again. Nothing here removes
            ' the control from an object assigned earlier.
            If Not DesignMode AndAlso Not value Is Nothing _
            Then value.AddToListOfBoundControls(Me)
            _BusinessObject = value
        End Set
    End Property

    ''' <summary>
    ''' This proeprty identifies the expected property in the underlying data store
    ''' to "bind" with
    ''' </summary>
    ''' <value>A string identifying the property to be bound</value>
    ''' <returns>This property will be populate with the name of the property
    ''' to be bound.</returns>
    Public Property BindingProperty() As String Implements IBusinessBindable.BindingProperty
        Get
            Return _BindingProperty
        End Get
        Set(ByVal value As String)
            _BindingProperty = value
        End Set
    End Property

    ''' <summary>
    ''' The property on this control to which the data is bound.
    ''' </summary>
    ''' <value>A string identifying the property to which the data will be bound.</value>
    ''' <returns>The property to which the data should be bound.</returns>
    ''' <remarks>Should this default value not be valid for you control then you should
    ''' override or change this value.</remarks>
    <DefaultValue(False),
    Editor("VelmeNex.StrataFrame.Extensibility.BindingPropertyEditor, VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7", GetType(UITypeEditor)),
    Description("The property on this control to which the data is bound."),
    Category("StrataFrame: Framework")>
    Public Property IgnoreManageUIReadOnlyState() As Boolean Implements IBusinessBindable.IgnoreManageUIReadOnlyState
        Get
            Return _IgnoreManageUIReadOnlyState
        End Get

        Set(ByVal value As Boolean)
            _IgnoreManageUIReadOnlyState = value
        End Set
    End Property

    ''' <summary>
    ''' This property is consulted when data is formatted for display purposes
    ''' </summary>
    ''' <value>A string representing the acceptable format to be applied prior
    ''' to rendering the value on this control.</value>
    ''' <returns>A string value representing the expected format of the data
    ''' in the state that it will be rendered on this control.</returns>
    Public Property BindingFormat() As String Implements IBusinessBindable.BindingFormat
        Get
            Return _BindingFormat
        End Get
        Set(ByVal value As String)
            _BindingFormat = value
        End Set
    End Property

#End Region

#Region " Constructors "

#End Region

#Region " Serialization / Designer Methods "

    Private Function IBusinessBindable_ShouldSerializeBindingUpdateMode() As Boolean Implements IBusinessBindable.ShouldSerializeBindingUpdateMode
        ' The default tested here must match the initializer of _BindingUpdateMode. Change
        ' both together, or the designer will either drop a real setting or always write the
        ' default.
        Return _BindingUpdateMode <> DataSourceUpdateMode.OnPropertyChanged
    End Function

    Private Sub IBusinessBindable_ResetBindingUpdateMode() Implements IBusinessBindable.ResetBindingUpdateMode
        _BindingUpdateMode = DataSourceUpdateMode.OnPropertyChanged
    End Sub

    ''' <summary>
    ''' This method will reset the corresponding property to its default value.
    ''' </summary>
    ''' <remarks>This method is used at design time only.</remarks>
    Private Sub ResetControlSourceUpdateMode()
        ' The default restored here must match the initializer of _ControlSourceUpdateMode.
        _ControlSourceUpdateMode = ControlUpdateMode.OnPropertyChanged
    End Sub


    ''' <summary>
    ''' This method determines if the corresponding property should
    ''' be serialized
    ''' </summary>
    ''' <returns>True if the property deviates from its default value</returns>
    ''' <remarks>This property is used at design time only.  It
    ''' identifies if the corresponding property deviates from
    ''' the default value and thus should be serialzed.</remarks>
    Private Function ShouldSerializeControlSourceUpdateMode() As Boolean
        ' This compares against the same default as the field initializer and
        ' ResetControlSourceUpdateMode. Keep all three in step.
        Return _ControlSourceUpdateMode <> ControlUpdateMode.OnPropertyChanged
    End Function

    ''' <summary>
    ''' This method determines if the corresponding property should be serialized.
    ''' </summary>
    ''' <returns>If the _BusinessObject is not null then the object should be
    ''' serialized</returns>
    ''' <remarks>When adding the business object proeprty to the control, the
    ''' designer writes the code that is consistent with its declaration.  As
    ''' with most design extensibility, it requires a certain pattern be adhered
    ''' to.  It requires the following methods be implemented in the target class
    ''' to ensure the creation of the code that initiates instances of the
    ''' target class happens.
    ''' Private Function ShouldSerializeBusinessObject() As Boolean
    ''' Private Sub ResetBusinessObject()
    ''' In addition to these methods should instantiate our helper class.  This
    ''' step ensures that when used in a container (like a form), that a visual
    ''' repsentation apprears on the designers component tray.  This object
    ''' represent our use of the behavior provided by the DesignerHelper.
    ''' Private WithEvents DesignerHelper As New Business.DesignerHelper
    ''' </remarks>
    Private Function ShouldSerializeBusinessObject() As Boolean
        ' Any assigned object counts as a non-default value and is written into the designer
        ' code. ResetBusinessObject returns the control to the empty state.
        Return Not (_BusinessObject Is Nothing)
    End Function

    ''' <summary>
    ''' This method will reset the corresponding property to its default value.
    ''' </summary>
    ''' <remarks>When adding the business object proeprty to the control, the
    ''' designer writes the code that is consistent with its declaration.  As
    ''' with most design extensibility, it requires a certain pattern be adhered
    ''' to.  It requires the following methods be implemented in the target class
    ''' to ensure the creation of the code that initiates instances of the
    ''' target class happens.
    ''' Private Function ShouldSerializeBusinessObject() As Boolean
    ''' Private Sub ResetBusinessObject()
    ''' In addition to these methods should instantiate our helper class.  This
    ''' step ensures that when used in a container (like a form), that a visual
    ''' repsentation apprears on the designers component tray.  This object
    ''' represent our use of the behavior provided by the DesignerHelper.
    ''' Private WithEvents DesignerHelper As New Business.DesignerHelper
    ''' </remarks>
    Private Sub ResetBusinessObject()
        _BusinessObject = Nothing
    End Sub

#End Region

#Region " Methods "

#End Region

#Region " Functions "

#End Region

#Region " Event Handlers "

#End Region

#Region " Interface Implementations "
#Region " Business Bindable Methods "
#End Region
#Region " ILocalizable Implementations "

    ''' <summary>
    ''' This Key is used when attempting to retrieve a localized
    ''' value from the table of localizations
    ''' </summary>
    ''' <value>A string value that represents the key of a localized
    ''' object to be provided</value>
    ''' <returns>A string value that represents the key of a localized
    ''' object</returns>
    ''' <remarks>Typically, within an enterprise, the key is a Guid
    ''' but this is not prescriptive.</remarks>
    Public Property LocalizationKey() As String Implements UI.ILocalizable.LocalizationKey
        Get
            Return _LocalizationKey
        End Get
        Set(ByVal value As String)
            _LocalizationKey = value
            ' At runtime, localization is applied as soon as the key is set. Any exception is
            ' discarded, so assigning the key never throws. InitializeObject applies
            ' localization again during form load, and there failures are not caught.
            Try
                If Not DesignMode Then Localization.SetLocalizationOnControl(Me)
            Catch ex As Exception
            End Try
        End Set
    End Property

    Public Property PropertyToLocalize() As String Implements UI.ILocalizable.PropertyToLocalize
        Get
            Return _PropertyToLocalize
        End Get
        Set(ByVal value As String)
            _PropertyToLocalize = value
        End Set
    End Property

    ''' <summary>
    ''' Only the single property named by PropertyToLocalize is localized. The localization
    ''' service gets no further entries from this control.
    ''' </summary>
    Public ReadOnly Property HasAdditionalLocalizations() As Boolean Implements UI.ILocalizable.HasAdditionalLocalizations
        Get
            Return False
        End Get
    End Property

    Public Function SetLocalization(ByVal PropertyName As String, ByVal LocalizedText As String) As Boolean Implements UI.ILocalizable.SetLocalization
        Dim Retval As Boolean = False
        ' The match is exact and case-sensitive, so only "Text" is applied. Any other name
        ' returns False and leaves the button unchanged, and that includes a different value
        ' stored in PropertyToLocalize. PropertyName must not be Nothing.
        If PropertyName.Equals("Text") Then
            Retval = True
            Text = LocalizedText
        End If
        Return Retval
    End Function

#End Region
#Region " IInitOnFormLoad Implementations "
    ''' <summary>
    ''' This property exposes the reference to the containing form.  
    ''' </summary>
    ''' <value>A reference to the higher level object (form).</value>
    ''' <returns>A reference to the form object on which this control 
    ''' is being placed.</returns>
    ''' <remarks>This control (as do others) have this property exposed to 
    ''' ensure the desired form load / realease methods are called when
    ''' property.  Since the datastore objects are so tightly bound to
    ''' form operation (i.e. the load / release), this property on the
    ''' control ensures the methods of the container form are fired when
    ''' needed.
    ''' 
    ''' It is helpful to understand how this proeprty si resolved.  First,
    ''' when the control loads, the menthod "BindRuntimeFormPrimaryObject" is
    ''' called.  It is responsible for traversing the interface layers until
    ''' it reaches the point where it can bind the instance of the form object
    ''' IContainerControl with the discovered implementor.  Remember, when the
    ''' control is contained in a form, all interfaces are seet in motion (IIS)
    ''' by the form itself.  Through this constrained, survivable logic, the need 
    ''' to code this individually in each object is removed.</remarks>
    Public Property ParentContainer() As IContainerControl Implements IInitOnFormLoad.ParentContainer
        Get
            Try
                ' Resolution through the designer host only happens at design time while no
                ' container is stored. At runtime the getter returns whatever the setter
                ' stored.
                If _ParentContainer Is Nothing AndAlso DesignMode Then
                    Dim designerHost As IDesignerHost = CType(Me.GetService(GetType(IDesignerHost)), IDesignerHost)
                    If Not designerHost Is Nothing Then
                        ' GetInterfaces includes inherited interfaces, so a root component
                        ' whose base class implements IContainerControl also qualifies. When
                        ' the button itself is the root being designed, there is no container
                        ' and the field stays Nothing.
                        If Array.IndexOf(designerHost.RootComponent.GetType.GetInterfaces, GetType(IContainerControl)) > -1 _
                            OrElse designerHost.RootComponent Is Me _
                        Then
                            If designerHost.RootComponent Is Me Then
                                _ParentContainer = Nothing
                            Else
                                _ParentContainer = designerHost.RootComponent
                            End If
                        Else
                            ' The field stays Nothing on this path. Every later read at design
                            ' time therefore repeats the check and shows the message again.
                            Dim Message As String = "The object that the business object has been dropped on must implement " & vbCrLf
                            Message &= "VelmeNex.StrataFrame.UI.Windows.Forms.IContainerControl."
                            MsgBox(Message, MsgBoxStyle.Exclamation, "Invalid StrataFrame Container")
                            _ParentContainer = Nothing
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
            Return _ParentContainer
        End Get
        Set(ByVal value As IContainerControl)
            ' At runtime, a non-null container is first told to include this control in its
            ' on-load initialization, and only then is the reference stored. Repeated
            ' assignments register the control repeatedly.
            If Not DesignMode AndAlso Not value Is Nothing _
            Then value.AddObjectToInitOnLoad(Me)
            _ParentContainer = value
        End Set
    End Property

    ''' <summary>
    ''' This property determines the order with which the control will be
    ''' initialized on the form which contains the control.
    ''' </summary>
    ''' <value>A integer which determines the order of initialization.  Lower
    ''' values mean earlier in the process.</value>
    ''' <returns>An integer which represents the desired order of initialization</returns>
    ''' <remarks>This property is intended to assist with the initialization
    ''' of those controls managed by the ParenFrom's BusinessObject.  It is
    ''' qualified as a base to specified span levels of controls.  Setting
    ''' variable values to control the order designed to reflect the application
    ''' of high level to low level.  A typical counter example to this strategy is 
    ''' the prioritization of controls on a form.  Here, the higher priority items 
    ''' should be initiated prior to those of lower priority.  
    ''' 
    ''' This concept is important. In the introduction of this functionality,
    ''' a problem was identified in that a control (typically being a datasource)
    ''' was used to update another control's value.  When the form was initialized
    ''' the target control was initialized with a value prior to its master control
    ''' value being initialized.  This resulted in the situation where the target
    ''' value would be wiped when its master deferred control was initialized. 
    ''' This occurred because the master values were set relative to bound values
    ''' and if the bound values are initially set inopperatively, the master values
    ''' will not be derived ensuring the target value retains its value.</remarks>
    Public Property InitializationPriority() As Integer Implements IInitOnFormLoad.InitializationPriority
        Get
            Return _InitializationPriority
        End Get
        Set(ByVal value As Integer)
            _InitializationPriority = value
        End Set
    End Property
    ''' <summary>
    ''' The container calls this during form load to raise ParentFormLoading on this control.
    ''' </summary>
    Private Sub IInitOnFormLoad_RaiseParentFormLoadingEvent() Implements IInitOnFormLoad.RaiseParentFormLoadingEvent
        RaiseEvent ParentFormLoading()
    End Sub
    ''' <summary>
    ''' This runs the localization step during form load. Unlike the LocalizationKey setter, any
    ''' exception here propagates to the caller. Being Protected, it can also be called from
    ''' derived buttons.
    ''' </summary>
    Protected Sub InitializeObject()
        Localization.SetLocalizationOnControl(Me)
    End Sub
    Private Sub IInitOnFormLoad_InitializeObject() Implements IInitOnFormLoad.InitializeObject
        InitializeObject()
    End Sub
#End Region
#End Region
End Class
