Imports DevExpress.LookAndFeel

''' <summary>
''' Control that provides a grouping mechanism and a mechanism for
''' binding child business controls to properties.
''' </summary>
Public Class GroupControl
    Inherits DevExpress.XtraEditors.GroupControl
    Implements IBusinessBindable, IInitOnFormLoad, ILocalizable

#Region " Private Declarations "

    ''' <summary>
    ''' The field is typed BusinessLayer while the property exposes BusinessLayerBase. Any value
    ''' assigned must therefore convert to BusinessLayer.
    ''' </summary>
    Private _BusinessObject As VelmeNex.StrataFrame.Business.BusinessLayer
    Private _BindingField As String = ""
    Private _BindingFormat As String = ""
    ''' <summary>
    ''' By default the bound field drives the group's caption text.
    ''' </summary>
    Private _BindingProperty As String = "Text"
    Private _IgnoreManageUIReadOnlyState As Boolean = False
    Private _BindingUpdateMode As DataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
    Private _ControlSourceUpdateMode As System.Windows.Forms.ControlUpdateMode = ControlUpdateMode.OnPropertyChanged
    Private _LocalizationKey As String = ""
    Private _PropertyToLocalize As String = "Text"
    Private _InitializationPriority As Integer = 150
    Private _ParentContainer As IContainerControl

#End Region

#Region " Declarations From IBusinessBindable "

    ''' <summary>
    ''' Serialized only when it differs from OnPropertyChanged (see
    ''' ShouldSerializeControlSourceUpdateMode).
    ''' </summary>
    Public Property ControlSourceUpdateMode() As System.Windows.Forms.ControlUpdateMode Implements IBusinessBindable.ControlSourceUpdateMode
        Get
            Return _ControlSourceUpdateMode
        End Get
        Set(ByVal value As System.Windows.Forms.ControlUpdateMode)
            _ControlSourceUpdateMode = value
        End Set
    End Property

    ''' <summary>
    ''' Determines how the data source will be updated from the interaction with the control.
    ''' </summary>
    <ComponentModel.Category("StrataFrame: Framework")> _
<ComponentModel.Description("Determines how the data source will be updated from the interaction with the control.")> _
    Public Property DataSourceUpdateMode() As System.Windows.Forms.DataSourceUpdateMode Implements IBusinessBindable.BindingUpdateMode
        Get
            Return _BindingUpdateMode
        End Get
        Set(ByVal value As System.Windows.Forms.DataSourceUpdateMode)
            _BindingUpdateMode = value
        End Set
    End Property

    ''' <summary>
    ''' Appropriate for binding to a business layer object to indicate
    ''' whether or not the bound control is editable. Simply proxies to 
    ''' the control's enabled property
    ''' </summary>
    Public Property BindingEditable() As Boolean Implements IBusinessBindable.BindingEditable
        Get
            ' Disabling a container in Windows Forms also disables the controls inside it, so a
            ' non-editable binding disables the whole group.
            Return Enabled
        End Get
        Set(ByVal value As Boolean)
            Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' The field on the supplied business object that is the source for the business object's binding property.
    ''' </summary>
    Public Property BindingField() As String Implements IBusinessBindable.BindingField
        Get
            Return _BindingField
        End Get
        Set(ByVal value As String)
            _BindingField = value
        End Set
    End Property

    ''' <summary>
    ''' The business object to which this control is bound.
    ''' </summary>
    <ComponentModel.Browsable(True)> _
<ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Advanced)> _
    Public Property BusinessObject() As VelmeNex.StrataFrame.Business.BusinessLayerBase Implements IBusinessBindable.BusinessObject
        Get
            Return _BusinessObject
        End Get
        Set(ByVal value As VelmeNex.StrataFrame.Business.BusinessLayerBase)

            ' Registration with the business object happens only at run time and only for a
            ' non-null value. Assigning Nothing does not remove an earlier registration.
            If Me.DesignMode = False AndAlso value IsNot Nothing Then
                value.AddToListOfBoundControls(Me)
            End If

            ' This runs after registration. If the conversion throws, the control is already
            ' registered, but the field keeps its old value.
            _BusinessObject = CType(value, VelmeNex.StrataFrame.Business.BusinessLayer)

        End Set
    End Property

    ''' <summary>
    ''' The property on this control to which the data is bound.
    ''' </summary>
    <ComponentModel.Category("StrataFrame: Framework")> _
<ComponentModel.Description("The property on this control to which the data is bound.")> _
    <ComponentModel.DefaultValue(False)> _
    <ComponentModel.Editor("VelmeNex.StrataFrame.Extensibility.BindingPropertyEditor, VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7", _
                     GetType(Drawing.Design.UITypeEditor))> _
    Public Property BindingProperty() As String Implements IBusinessBindable.BindingProperty
        Get
            Return _BindingProperty
        End Get
        Set(ByVal value As String)
            _BindingProperty = value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Category("StrataFrame: Framework")> _
    <System.ComponentModel.Description("The property on this control to which the data is bound.")> _
    <System.ComponentModel.Editor("VelmeNex.StrataFrame.Extensibility.BindingPropertyEditor, VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7", _
                     GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property IgnoreManageUIReadOnlyState() As Boolean Implements IBusinessBindable.IgnoreManageUIReadOnlyState
        Get
            Return _IgnoreManageUIReadOnlyState
        End Get
        Set(ByVal value As Boolean)
            _IgnoreManageUIReadOnlyState = value
        End Set
    End Property

    ''' <summary>
    ''' The format with which to bind the value.
    ''' </summary>
    Public Property BindingFormat() As String Implements IBusinessBindable.BindingFormat
        Get
            Return _BindingFormat
        End Get
        Set(ByVal value As String)
            _BindingFormat = value
        End Set
    End Property

    ''' <summary>
    ''' This should never be a serialized property, but the designer doesn't know this and thinks it's 
    ''' an inherited property.  Leaving it visible but not serializing allows
    ''' it to be set as the default value.
    ''' </summary>
    Private Function ShouldSerializeBindingUpdateMode() As Boolean Implements IBusinessBindable.ShouldSerializeBindingUpdateMode
        ' Serialized only when it differs from OnPropertyChanged. This must match the field
        ' initializer and ResetBindingUpdateMode.
        Return (Not _BindingUpdateMode = DataSourceUpdateMode.OnPropertyChanged)
    End Function

    ''' <summary>
    ''' This should never be a serialized property, but the designer doesn't know this and thinks it's 
    ''' an inherited property.  Adding this as a method allows it to be reset with the right click
    ''' </summary>
    Private Sub ResetBindingUpdateMode() Implements IBusinessBindable.ResetBindingUpdateMode
        ' Must restore the same default as the field initializer, or reset and serialization would
        ' disagree.
        _BindingUpdateMode = DataSourceUpdateMode.OnPropertyChanged
    End Sub

    Private Sub ResetControlSourceUpdateMode()
        _ControlSourceUpdateMode = ControlUpdateMode.OnPropertyChanged
    End Sub

    Private Function ShouldSerializeControlSourceUpdateMode() As Boolean
        ' Must stay in step with the field initializer and ResetControlSourceUpdateMode.
        Return (Not _ControlSourceUpdateMode = ControlUpdateMode.OnPropertyChanged)
    End Function

    ''' <summary>
    ''' This should never be a serialized property, but the designer doesn't know this and thinks it's 
    ''' an inherited property.
    ''' </summary>
    Private Function ShouldSerializeBusinessObject() As Boolean
        ' Serialized whenever any business object is assigned.
        Return Not _BusinessObject Is Nothing
    End Function

    ''' <summary>
    ''' Adding this as a method allows it to be reset with the right click
    ''' </summary>
    Private Sub ResetBusinessObject()
        _BusinessObject = Nothing
    End Sub

#End Region

#Region " Declarations From ILocalizable "

    ''' <summary>
    ''' The key with which to look up the localization information.
    ''' </summary>
    <ComponentModel.Category("StrataFrame: Framework")> _
<ComponentModel.Description("Indicates what key to use to look up the localization information for this control.")> _
    Public Property LocalizationKey() As String Implements ILocalizable.LocalizationKey
        Get
            Return _LocalizationKey
        End Get
        Set(ByVal value As String)

            ' The key is stored before localization is attempted. A failure below therefore still
            ' keeps the key for InitializeObject to apply when the form loads.
            _LocalizationKey = value

            ' Any exception from applying localization is swallowed, so setting the key never
            ' fails.
            Try
                If Me.DesignMode = False Then
                    Localization.SetLocalizationOnControl(Me)
                End If
            Catch ex As Exception
                'Eat this.  Localization will not yet be set up in design time.
                'It also might not be loaded if used on a form with reflection.
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Identifies the property on the control that will be affected
    ''' by the localization.
    ''' </summary>
    <ComponentModel.Category("StrataFrame: Framework")> _
<ComponentModel.Description("Indicates what property on the control the localized text value is applied to.")> _
    Public Property PropertyToLocalize() As String Implements ILocalizable.PropertyToLocalize
        Get
            Return _PropertyToLocalize
        End Get
        Set(ByVal value As String)
            _PropertyToLocalize = value
        End Set
    End Property

    ''' <summary>
    ''' Used to add special processing or perform more than one action with the localized value.
    ''' </summary>
    Public ReadOnly Property HasAdditionalLocalizations() As Boolean Implements ILocalizable.HasAdditionalLocalizations
        Get
            ' False means the group only takes the single localized value on the property chosen
            ' by PropertyToLocalize.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Sets extra items not taken care of in the base
    ''' </summary>
    Public Function SetLocalization(ByVal PropertyName As String, ByVal LocalizedText As String) As Boolean Implements ILocalizable.SetLocalization

        Dim Success As Boolean = False

        ' The match is ordinal and case-sensitive. Any other name returns False and leaves the
        ' control unchanged. A PropertyName of Nothing throws.
        If PropertyName.Equals("Text") = True Then
            Success = True
            Me.Text = LocalizedText
        End If

        Return Success

    End Function

#End Region

#Region " Declarations From IInitOnFormLoad "

    Public Property ParentContainer() As IContainerControl Implements IInitOnFormLoad.ParentContainer
        Get
            Try
                ' The container is resolved lazily, only in the designer and only while none is
                ' set. It becomes the designer's root component.
                If _ParentContainer Is Nothing AndAlso Me.DesignMode = True Then
                    Dim designerHost As System.ComponentModel.Design.IDesignerHost = CType(GetService(GetType(System.ComponentModel.Design.IDesignerHost)), System.ComponentModel.Design.IDesignerHost)
                    If Not designerHost Is Nothing Then
                        'Check that another base type isn't being used
                        If Array.IndexOf(designerHost.RootComponent.GetType().GetInterfaces(), GetType(IContainerControl)) <= -1 AndAlso designerHost.RootComponent IsNot Me Then
                            Dim Message As String = "The object that the business object has been dropped on must implement " & vbNewLine
                            Message = Message & "VelmeNex.StrataFrame.UI.Windows.Forms.IContainerControl."
                            MsgBox(Message, MsgBoxStyle.Exclamation, "Invalid StrataFrame Container")
                            ' The field stays Nothing, so the next design-time read repeats the
                            ' check and the message.
                            _ParentContainer = Nothing
                        Else
                            'Reject self assignment
                            If designerHost.RootComponent Is Me Then
                                _ParentContainer = Nothing
                            Else
                                _ParentContainer = CType(designerHost.RootComponent, IContainerControl)
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                'Allow this to be eaten
            End Try

            ' Any exception during resolution leaves the field as it was, and that value is
            ' returned.
            Return _ParentContainer

        End Get
        Set(ByVal value As IContainerControl)
            ' Registration for initialization on form load happens only at run time and only for a
            ' non-null container. Assigning Nothing does not unregister.
            If Me.DesignMode = False AndAlso value IsNot Nothing Then
                value.AddObjectToInitOnLoad(Me)
            End If
            _ParentContainer = value
        End Set
    End Property

    Public Property InitializationPriority() As Integer Implements IInitOnFormLoad.InitializationPriority
        Get
            Return _InitializationPriority
        End Get
        Set(ByVal value As Integer)
            _InitializationPriority = value
        End Set
    End Property

    Public Event ParentFormLoading() Implements IInitOnFormLoad.ParentFormLoading
    ''' <summary>
    ''' Private, but still callable through IInitOnFormLoad by the container that raises the load
    ''' notification.
    ''' </summary>
    Private Sub RaiseParentFormLoadingEvent() Implements IInitOnFormLoad.RaiseParentFormLoadingEvent
        RaiseEvent ParentFormLoading()
    End Sub

    ''' <summary>
    ''' Applies localization when the form loads. Unlike the LocalizationKey setter, exceptions here
    ''' are not caught.
    ''' </summary>
    Protected Sub InitializeObject() Implements IInitOnFormLoad.InitializeObject

        'Set the label for the control.
        Localization.SetLocalizationOnControl(Me)

    End Sub

#End Region

End Class
