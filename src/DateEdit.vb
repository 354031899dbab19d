' Extends the third-party DateEdit editor so a date or time value can be bound to a field of a
' business object through the framework's IBusinessBindable contract. The constructor sets up a
' dropdown button, a caret-advancing date mask and an 1800-01-01 sentinel that counts as an empty
' date. The binding properties only store settings for the framework's binding code to read. The
' business object is resolved lazily on first read, and the BusinessObjectEvaluated flag records
' whether that lookup has already been tried.
#Region " Imports "

Imports VelmeNex.StrataFrame.Business
Imports DevExpress.XtraEditors
Imports System.ComponentModel
Imports System.ComponentModel.Design

#End Region

''' <summary>
''' This control enables developers to display a date value
''' and in some cases a time value. Tab once into the editor
''' to cause focus to move to the time portion. Simply type
''' numbers to change the values.
''' </summary>
Public Class DateEdit
    Inherits DevExpress.XtraEditors.DateEdit
    Implements IBusinessBindable
    Implements IInitializeBusinessObject

#Region " Private Members "

    ''' <summary>
    ''' Typed as BusinessLayer, although the BusinessObject property exposes BusinessLayerBase. The
    ''' setter casts to it, so a value that is not a BusinessLayer makes CType throw.
    ''' </summary>
    Private _BusinessObject As BusinessLayer
    Private _BindingField As String = ""
    Private _BindingFormat As String = ""
    Private _BindingProperty As String = "EditValue"
    Private _IgnoreManageUIReadOnlyState As Boolean = False
    ''' <summary>
    ''' Both update modes default to OnPropertyChanged, so the source is written on each change
    ''' rather than on validation. The ShouldSerialize and Reset pairs below use the same default.
    ''' </summary>
    Private _BindingUpdateMode As System.Windows.Forms.DataSourceUpdateMode = System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged
    Friend WithEvents fProperties As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Private _ControlSourceUpdateMode As ControlUpdateMode = ControlUpdateMode.OnPropertyChanged
    Private _BusinessObjectEvaluated As Boolean = False

#End Region

#Region " Methods: Constructor "

    Public Sub New()
        MyBase.New()

        ' Adds the predefined Combo button, which opens the calendar dropdown.
        Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Properties.Mask.AutoComplete = DevExpress.XtraEditors.Mask.AutoCompleteType.None
        ' The caret-advancing mask moves the caret to the next date part once the current one is
        ' full, so the user can type digits straight through. Autocomplete is off, so parts are
        ' not filled in for the user.
        Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.DateTimeAdvancingCaret
        ' NullDate and the starting EditValue are the same 1800-01-01 value. A new control
        ' therefore shows NullText until a real date is bound.
        Properties.NullDate = "01/01/1800 12:00:00 AM"
        Properties.NullText = "  /  /"
        EditValue = New Date(1800, 1, 1)

    End Sub

#End Region

#Region " Property Procedures: ControlSourceUpdateMode "

    Public Property ControlSourceUpdateMode() As ControlUpdateMode Implements IBusinessBindable.ControlSourceUpdateMode
        Get
            Return _ControlSourceUpdateMode
        End Get
        Set(ByVal Value As ControlUpdateMode)
            _ControlSourceUpdateMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Designer Reset and ShouldSerialize methods, found by name. A setting is written to generated
    ''' code only when it differs from OnPropertyChanged.
    ''' </summary>
    Private Sub ResetControlSourceUpdateMode()

        _ControlSourceUpdateMode = ControlUpdateMode.OnPropertyChanged

    End Sub

    Private Function ShouldSerializeControlSourceUpdateMode() As Boolean

        Return _ControlSourceUpdateMode <> ControlUpdateMode.OnPropertyChanged

    End Function

    <Category("StrataFrame: Framework")> _
    <Description("Determines how the data source will be updated from the interaction with the control.")> _
    Public Property DataSourceUpdateMode() As System.Windows.Forms.DataSourceUpdateMode Implements IBusinessBindable.BindingUpdateMode
        Get
            Return _BindingUpdateMode
        End Get
        Set(ByVal Value As System.Windows.Forms.DataSourceUpdateMode)
            _BindingUpdateMode = Value
        End Set
    End Property

#End Region

#Region " Property Procedures "

    ''' <summary>
    ''' Editability is mapped directly onto Enabled, so a non-editable binding also disables the
    ''' control.
    ''' </summary>
    Public Property BindingEditable() As Boolean Implements IBusinessBindable.BindingEditable
        Get
            Return Enabled
        End Get
        Set(ByVal Value As Boolean)
            Enabled = Value
        End Set
    End Property

    Public Property BindingField() As String Implements IBusinessBindable.BindingField
        Get
            Return _BindingField
        End Get
        Set(ByVal Value As String)
            _BindingField = Value
        End Set
    End Property

    Public Property BusinessObject() As BusinessLayerBase Implements IBusinessBindable.BusinessObject
        Get
            ' The flag is set before the lookup, so a failed lookup is not retried. Setting
            ' BusinessObjectEvaluated to False forces a new lookup on the next read.
            If Not _BusinessObjectEvaluated Then
                _BusinessObjectEvaluated = True
                Try
                    ' Outside a designer surface GetService returns Nothing, so the helper
                    ' receives no host. Any exception is swallowed, and the getter then returns
                    ' whatever the field holds.
                    BusinessBasics.DefaultBusinessObjectToFormPrimary(DesignMode, _BusinessObject, CType(GetService(GetType(IDesignerHost)), IDesignerHost))
                Catch
                End Try
            End If
            Return _BusinessObject
        End Get
        Set(ByVal Value As BusinessLayerBase)
            ' The control registers with the business object only at run time and only for a
            ' non-null value. Assigning Nothing leaves any earlier registration in place.
            If Not DesignMode AndAlso Not Value Is Nothing Then
                Value.AddToListOfBoundControls(Me)
            End If
            _BusinessObject = CType(Value, BusinessLayer)
        End Set
    End Property

    Public Property BindingProperty() As String Implements IBusinessBindable.BindingProperty
        Get
            Return _BindingProperty
        End Get
        Set(ByVal Value As String)
            _BindingProperty = Value
        End Set
    End Property

    <Category("StrataFrame: Framework")> _
    <DefaultValue(False)> _
    <Description("The property on this control to which the data is bound.")> _
    <Editor("VelmeNex.StrataFrame.Extensibility.BindingPropertyEditor, VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7", GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property IgnoreManageUIReadOnlyState() As Boolean Implements IBusinessBindable.IgnoreManageUIReadOnlyState
        Get
            Return _IgnoreManageUIReadOnlyState
        End Get
        Set(ByVal Value As Boolean)
            _IgnoreManageUIReadOnlyState = Value
        End Set
    End Property

    ''' <summary>
    ''' The business object reference is serialized only when one is assigned, and Reset clears it.
    ''' </summary>
    Private Function ShouldSerializeBusinessObject() As Boolean

        Return Not _BusinessObject Is Nothing

    End Function

    Private Sub ResetBusinessObject()

        _BusinessObject = Nothing

    End Sub

    Private Function ShouldSerializeBindingUpdateMode() As Boolean Implements IBusinessBindable.ShouldSerializeBindingUpdateMode

        Return _BindingUpdateMode <> System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged

    End Function

    Private Sub ResetBindingUpdateMode() Implements IBusinessBindable.ResetBindingUpdateMode

        _BindingUpdateMode = System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged

    End Sub

    Public Property BindingFormat() As String Implements IBusinessBindable.BindingFormat
        Get
            Return _BindingFormat
        End Get
        Set(ByVal Value As String)
            _BindingFormat = Value
        End Set
    End Property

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
