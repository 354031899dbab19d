' Wraps the DevExpress radio group so a StrataFrame business object can bind its EditValue.
' IBusinessBindable properties read and write private fields that hold the binding field, format,
' target property and update modes. The first read of BusinessObject calls
' BusinessBasics.DefaultBusinessObjectToFormPrimary. A flag, exposed through
' IInitializeBusinessObject, makes sure that call is not repeated unless the flag is cleared. A
' run-time assignment registers the control with the business object, and the designer helper
' methods keep unchanged defaults out of serialized code.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports VelmeNex.StrataFrame.Business

Public Class RadioGroup
  Inherits DevExpress.XtraEditors.RadioGroup
  Implements IBusinessBindable
  Implements IInitializeBusinessObject

  ''' <summary>
  ''' The property exposes BusinessLayerBase while this field is typed BusinessLayer, so each
  ''' assigned value is converted when it is stored.
  ''' </summary>
  Private _BusinessObject As BusinessLayer
  Private _BindingField As String = ""
  Private _BindingFormat As String = ""
  ''' <summary>
  ''' EditValue is the default target, so binding moves the group's current value rather than its
  ''' display text.
  ''' </summary>
  Private _BindingProperty As String = "EditValue"
  Private _IgnoreManageUIReadOnlyState As Boolean = False
  Private _BindingUpdateMode As DataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
  Private _ControlSourceUpdateMode As System.Windows.Forms.ControlUpdateMode = ControlUpdateMode.OnPropertyChanged
  ''' <summary>
  ''' Guards the one-time defaulting in the BusinessObject getter. It is reset only through the
  ''' BusinessObjectEvaluated property.
  ''' </summary>
  Private _BusinessObjectEvaluated As Boolean = False

  Public Property ControlSourceUpdateMode() As ControlUpdateMode Implements IBusinessBindable.ControlSourceUpdateMode
    Get
      Return _ControlSourceUpdateMode
    End Get
    Set(ByVal value As ControlUpdateMode)
      _ControlSourceUpdateMode = value
    End Set
  End Property

  <Description("Determines how the data source will be updated from the interaction with the control."),
   Category("StrataFrame: Framework")>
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
      ' Editability is Enabled itself, so a read-only binding state disables the group and its
      ' items.
      Return Me.Enabled
    End Get
    Set(ByVal value As Boolean)
      Me.Enabled = value
    End Set
  End Property

  Public Property BindingField() As String Implements IBusinessBindable.BindingField
    Get
      Return _BindingField
    End Get
    Set(ByVal value As String)
      _BindingField = value
    End Set
  End Property

  Public Property BusinessObject() As BusinessLayerBase Implements IBusinessBindable.BusinessObject
    Get
      ' The flag is set first, so a defaulting call that throws is not retried on later reads. The
      ' error is swallowed, and whatever the field holds is returned.
      If Not _BusinessObjectEvaluated Then
        _BusinessObjectEvaluated = True
        Try
          BusinessBasics.DefaultBusinessObjectToFormPrimary(Me.DesignMode, _BusinessObject, Me.GetService(GetType(System.ComponentModel.Design.IDesignerHost)))
        Catch ex As Exception
          'don't throw errors about instantiating businessobjects at design time
        End Try
      End If
      Return _BusinessObject
    End Get
    Set(ByVal value As BusinessLayerBase)
      ' Registration is skipped in design mode and for Nothing. Assigning Nothing just clears the
      ' field, and each other run-time assignment registers again.
      If Not (Me.DesignMode OrElse value Is Nothing) Then value.AddToListOfBoundControls(Me)

      _BusinessObject = value
    End Set
  End Property

  Public Property BindingProperty() As String Implements IBusinessBindable.BindingProperty
    Get
      Return _BindingProperty
    End Get
    Set(ByVal value As String)
      _BindingProperty = value
    End Set
  End Property

  <Category("StrataFrame: Framework"),
  Editor("VelmeNex.StrataFrame.Extensibility.BindingPropertyEditor, VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7", GetType(System.Drawing.Design.UITypeEditor)),
  DefaultValue(False),
  Description("The property on this control to which the data is bound.")>
  Public Property IgnoreManageUIReadOnlyState() As Boolean Implements IBusinessBindable.IgnoreManageUIReadOnlyState
    Get
      Return _IgnoreManageUIReadOnlyState
    End Get
    Set(ByVal value As Boolean)
      _IgnoreManageUIReadOnlyState = value
    End Set
  End Property

  Public Property BindingFormat() As String Implements IBusinessBindable.BindingFormat
    Get
      Return _BindingFormat
    End Get
    Set(ByVal value As String)
      _BindingFormat = value
    End Set
  End Property

  Private Function ShouldSerializeBindingUpdateMode() As Boolean Implements IBusinessBindable.ShouldSerializeBindingUpdateMode
    Return (_BindingUpdateMode <> DataSourceUpdateMode.OnPropertyChanged)
  End Function

  Private Sub ResetBindingUpdateMode() Implements IBusinessBindable.ResetBindingUpdateMode
    _BindingUpdateMode = DataSourceUpdateMode.OnPropertyChanged
  End Sub

  Private Sub ResetControlSourceUpdateMode()
    _ControlSourceUpdateMode = ControlUpdateMode.OnPropertyChanged
  End Sub

  Private Function ShouldSerializeControlSourceUpdateMode() As Boolean
    ' Follows the designer's ShouldSerialize pattern for ControlSourceUpdateMode: Never returns
    ' True and is written out, while OnPropertyChanged returns False.
    Return (_ControlSourceUpdateMode <> ControlUpdateMode.OnPropertyChanged)
  End Function

  Private Function ShouldSerializeBusinessObject() As Boolean
    Return Not (_BusinessObject Is Nothing)
  End Function

  Private Sub ResetBusinessObject()
    _BusinessObject = Nothing
  End Sub

  ''' <summary>
  ''' Clearing this flag makes the next BusinessObject read run the defaulting call again. Setting
  ''' it to True prevents that call.
  ''' </summary>
  Public Property BusinessObjectEvaluated() As Boolean Implements Business.IInitializeBusinessObject.BusinessObjectEvaluated
    Get
      Return _BusinessObjectEvaluated
    End Get
    Set(value As Boolean)
      _BusinessObjectEvaluated = value
    End Set
  End Property

End Class
