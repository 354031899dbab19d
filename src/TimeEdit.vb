' Extends the DevExpress TimeEdit so that it can be bound to a StrataFrame business object through
' IBusinessBindable. Each binding setting is a plain property over a private field with a default
' value. Matching ShouldSerialize and Reset members let the designer skip values left at their
' defaults. The BusinessObject getter tries, once, to default the object to the form's primary
' one, and the BusinessObjectEvaluated flag guards that attempt. The setter registers the control
' with the object at run time.
Imports System
Imports System.ComponentModel
Imports VelmeNex.StrataFrame.Business

''' -----------------------------------------------------------------------------
''' Project	 : VelmeNex.StrataFrame.UI.Windows.Forms.DevExpress
''' Class	 : DevEx.TimeEdit
''' -----------------------------------------------------------------------------
''' <summary>
''' TimeEdit class that supports StrataFrame business features
''' </summary>
''' -----------------------------------------------------------------------------
Public Class TimeEdit

    Inherits DevExpress.XtraEditors.TimeEdit
    Implements IBusinessBindable
    Implements IInitializeBusinessObject

#Region " Fields "

    ''' <summary>
    ''' Typed as BusinessLayer, although the property exposes BusinessLayerBase, so the setter casts
    ''' on assignment.
    ''' </summary>
    Private _BusinessObject As BusinessLayer
    Private _BindingField As String = ""
    Private _BindingFormat As String = ""
    ''' <summary>
    ''' By default, the bound field is mapped to the control's EditValue property.
    ''' </summary>
    Private _BindingProperty As String = "EditValue"
    Private _IgnoreManageUIReadOnlyState As Boolean = False
    ''' <summary>
    ''' Both update modes start at OnPropertyChanged, which is the value their ShouldSerialize and
    ''' Reset members treat as the default.
    ''' </summary>
    Private _BindingUpdateMode As DataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
    Private _ControlSourceUpdateMode As ControlUpdateMode = ControlUpdateMode.OnPropertyChanged
    ''' <summary>
    ''' Guards the one-time defaulting in the BusinessObject getter, and can be read and cleared
    ''' through BusinessObjectEvaluated.
    ''' </summary>
    Private _BusinessObjectEvaluated As Boolean = False

#End Region

#Region " Methods "

#End Region

#Region " Properties "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets and sets the control source update behavior.
    ''' </summary>
    ''' <value>ControlUpdateMode</value>
    ''' -----------------------------------------------------------------------------
    Public Property ControlSourceUpdateMode() As ControlUpdateMode Implements IBusinessBindable.ControlSourceUpdateMode

        Get
            Return _ControlSourceUpdateMode
        End Get
        Set(ByVal value As ControlUpdateMode)
            _ControlSourceUpdateMode = value
        End Set

    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets and sets the datasource update behavior.
    ''' </summary>
    ''' <value>DataSourceUpdateMode</value>
    ''' -----------------------------------------------------------------------------
    <Category("StrataFrame: Framework"), Description("Determines how the data source will be updated from the interaction with the control.")> _
    Public Property DataSourceUpdateMode() As DataSourceUpdateMode Implements IBusinessBindable.BindingUpdateMode
        Get
            Return _BindingUpdateMode
        End Get
        Set(ByVal value As DataSourceUpdateMode)
            _BindingUpdateMode = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets and sets if the control field is enabled
    ''' </summary>
    ''' <value>Boolean</value>
    ''' -----------------------------------------------------------------------------
    Public Property BindingEditable() As Boolean Implements IBusinessBindable.BindingEditable
        Get
            ' BindingEditable is simply Enabled, so setting it to False disables the whole control
            ' rather than only blocking edits.
            Return Me.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.Enabled = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets and sets the name of the field that the value of a control is pulled from.
    ''' </summary>
    ''' <value>String</value>
    ''' -----------------------------------------------------------------------------
    Public Property BindingField() As String Implements IBusinessBindable.BindingField
        Get
            Return _BindingField
        End Get
        Set(ByVal value As String)
            _BindingField = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets and sets the name of the business object that the control will be bound to.
    ''' </summary>
    ''' <value>BusinessLayerBase</value>
    ''' -----------------------------------------------------------------------------
    Public Property BusinessObject() As BusinessLayerBase Implements IBusinessBindable.BusinessObject
        Get
            ' The flag is set before the attempt, so a failed attempt is not repeated on later
            ' reads. Any exception is swallowed, and the getter always returns the field, which
            ' may be Nothing.
            If Me._BusinessObjectEvaluated = False Then
                Me._BusinessObjectEvaluated = True
                Try
                    ' Passes DesignMode, the field and the designer host service to the defaulting
                    ' call. The host is Nothing when the control is not sited in a designer.
                    Business.BusinessBasics.DefaultBusinessObjectToFormPrimary(Me.DesignMode, Me._BusinessObject, CType(Me.GetService(GetType(System.ComponentModel.Design.IDesignerHost)), System.ComponentModel.Design.IDesignerHost))
                Catch ex As Exception
                    '// has not been established; ignore.
                End Try
            End If
            Return Me._BusinessObject
        End Get
        Set(ByVal value As BusinessLayerBase)
            ' Registration with the business object happens only at run time and only for a
            ' non-Nothing value, and it takes place before the field is assigned.
            If Me.DesignMode = False AndAlso Not value Is Nothing Then
                value.AddToListOfBoundControls(Me)
            End If
            ' CType accepts only a BusinessLayer or Nothing; any other BusinessLayerBase raises
            ' InvalidCastException at this point, after registration has already happened.
            _BusinessObject = CType(value, BusinessLayer)
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets and sets the control property mapping.  This defined which property in
    ''' the control the datasource is bound to.
    ''' </summary>
    ''' <value>String</value>
    ''' -----------------------------------------------------------------------------
    Public Property BindingProperty() As String Implements IBusinessBindable.BindingProperty
        Get
            Return _BindingProperty
        End Get
        Set(ByVal value As String)
            _BindingProperty = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Flag that denotes if the control will ignore the manege read only indicator.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' -----------------------------------------------------------------------------
    <Editor("VelmeNex.StrataFrame.Extensibility.BindingPropertyEditor, VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7", GetType(System.Drawing.Design.UITypeEditor)), Category("StrataFrame: Framework"), DefaultValue(False), Description("The property on this control to which the data is bound.")> _
    Public Property IgnoreManageUIReadOnlyState() As Boolean Implements IBusinessBindable.IgnoreManageUIReadOnlyState
        Get
            ' The default of False matches the DefaultValue attribute, so the designer writes this
            ' property only when it is True.
            Return _IgnoreManageUIReadOnlyState
        End Get
        Set(ByVal value As Boolean)
            _IgnoreManageUIReadOnlyState = value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets and sets the optional formatting string.
    ''' </summary>
    ''' <value>String</value>
    ''' -----------------------------------------------------------------------------
    Public Property BindingFormat() As String Implements IBusinessBindable.BindingFormat
        Get
            Return _BindingFormat
        End Get
        Set(ByVal value As String)
            _BindingFormat = value
        End Set
    End Property

    Private Function ShouldSerializeBindingUpdateMode() As Boolean Implements IBusinessBindable.ShouldSerializeBindingUpdateMode
        ' The setting is serialized only when it differs from OnPropertyChanged, which is the same
        ' value the Reset member below restores.
        Return (_BindingUpdateMode <> DataSourceUpdateMode.OnPropertyChanged)
    End Function

    Private Sub ResetBindingUpdateMode() Implements IBusinessBindable.ResetBindingUpdateMode
        _BindingUpdateMode = DataSourceUpdateMode.OnPropertyChanged
    End Sub

    ''' <summary>
    ''' This Reset and ShouldSerialize pair follows the designer's naming convention for
    ''' ControlSourceUpdateMode, using the same OnPropertyChanged default.
    ''' </summary>
    Private Sub ResetControlSourceUpdateMode()
        _ControlSourceUpdateMode = ControlUpdateMode.OnPropertyChanged
    End Sub

    Private Function ShouldSerializeControlSourceUpdateMode() As Boolean
        Return (_ControlSourceUpdateMode <> ControlUpdateMode.OnPropertyChanged)
    End Function

    Private Function ShouldSerializeBusinessObject() As Boolean
        ' The business object is serialized only when one has been assigned.
        Return Not _BusinessObject Is Nothing
    End Function

    Private Sub ResetBusinessObject()
        ' Clearing the field leaves the evaluated flag as it is, so the getter does not default
        ' again until BusinessObjectEvaluated is set back to False.
        _BusinessObject = Nothing
    End Sub

    ''' <summary>
    ''' Setting this to False makes the next BusinessObject read repeat the defaulting attempt.
    ''' </summary>
    Public Property BusinessObjectEvaluated() As Boolean Implements IInitializeBusinessObject.BusinessObjectEvaluated
        Get
            Return _BusinessObjectEvaluated
        End Get
        Set(ByVal Value As Boolean)
            _BusinessObjectEvaluated = Value
        End Set
    End Property

#End Region

End Class
