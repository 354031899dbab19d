Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports VelmeNex.StrataFrame.Business
Imports VelmeNex.StrataFrame.Data
Imports DevExpress.XtraEditors.Repository

''' <summary>
''' This spin editor binds through IBusinessBindable. When no business object has been assigned,
''' it runs a one-time lookup on the first read of BusinessObject. It takes no part in
''' localization or in ordered form-load initialization.
''' </summary>
Public Class SpinEdit
    Inherits DevExpress.XtraEditors.SpinEdit
    Implements IInitializeBusinessObject
    Implements IBusinessBindable

#Region " Declarations "
    ''' <summary>
    ''' The property exposes BusinessLayerBase but stores into a BusinessLayer field, so
    ''' assigned values must be BusinessLayer instances at runtime.
    ''' </summary>
    Private _BusinessObject As BusinessLayer
    Private _BindingField As String = ""
    Private _BindingFormat As String = ""
    ''' <summary>
    ''' Value is the numeric property on this editor that binding targets.
    ''' </summary>
    Private _BindingProperty As String = "Value"
    Private _IgnoreManageUIReadOnlyState As Boolean = False
    Private _BindingUpdateMode As DataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
    Private _ControlSourceUpdateMode As ControlUpdateMode = ControlUpdateMode.OnPropertyChanged
    ''' <summary>
    ''' This flag guards the one-time lookup in the BusinessObject getter. It can be cleared
    ''' through IInitializeBusinessObject.BusinessObjectEvaluated to force another lookup.
    ''' </summary>
    Private _BusinessObjectEvaluated As Boolean = False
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
            ' This maps straight to Enabled. False disables the editor entirely rather than
            ' making it read-only.
            Return Enabled
        End Get

        Set(ByVal value As Boolean)
            Enabled = value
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
    Public Property BusinessObject() As BusinessLayerBase Implements IBusinessBindable.BusinessObject
        Get
            ' The flag is set before the lookup, so the lookup runs at most once even when it
            ' throws. A read made during the lookup returns the current field instead of
            ' recursing. Exceptions are discarded, so after a failed lookup the getter returns
            ' whatever the field holds.
            If Not _BusinessObjectEvaluated Then
                _BusinessObjectEvaluated = True
                Try
                    BusinessBasics.DefaultBusinessObjectToFormPrimary( _
                        DesignMode, _BusinessObject, _
                        CType(GetService(GetType(IDesignerHost)), IDesignerHost))
                Catch ex As System.Exception
                    'For right now ignore the error...
                End Try
            End If
            Return _BusinessObject
        End Get
        Set(ByVal value As BusinessLayerBase)
            ' Registration happens only at runtime and only through this setter. An object
            ' obtained by the lookup in the getter is not registered here.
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
    <Editor("VelmeNex.StrataFrame.Extensibility.BindingPropertyEditor, VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7", GetType(UITypeEditor)), _
    Description("The property on this control to which the data is bound."), _
    DefaultValue(False), _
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

#Region " Serialization / Designer Methods "

    Private Function IBusinessBindable_ShouldSerializeBindingUpdateMode() As Boolean Implements IBusinessBindable.ShouldSerializeBindingUpdateMode
        ' The default tested here must match the initializer of _BindingUpdateMode. Change
        ' both together.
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
        ' This reads the field rather than the property, so serialization checks never trigger
        ' the primary-object lookup.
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

#Region " Constructors "

#End Region

#Region " Methods "

#End Region

#Region " Functions "

#End Region

#Region " Events "

#End Region

#Region " Event Handlers "

#End Region

#Region " Interfaces "
    ''' <summary>
    ''' Setting False makes the next BusinessObject read repeat the lookup. Setting True before
    ''' the first read suppresses the lookup altogether.
    ''' </summary>
    Property BusinessObjectEvaluated() As Boolean Implements IInitializeBusinessObject.BusinessObjectEvaluated
        Get
            Return _BusinessObjectEvaluated
        End Get
        Set(ByVal value As Boolean)
            _BusinessObjectEvaluated = value
        End Set
    End Property
#End Region
End Class
