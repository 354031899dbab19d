' Wraps the DevExpress popup container editor so a StrataFrame business object can bind its Text
' property. IBusinessBindable exposes each binding setting as a plain private field. Assigning a
' business object at run time registers the control with that object. The getter has no defaulting
' step, so the object stays Nothing until it is assigned. The private ShouldSerialize and Reset
' methods keep default values out of designer-generated code.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports VelmeNex.StrataFrame.Business

Public Class PopupContainerEdit
  Inherits DevExpress.XtraEditors.PopupContainerEdit
  Implements IBusinessBindable

  ''' <summary>
  ''' Typed BusinessLayer, so a BusinessLayerBase passed to the setter is converted to BusinessLayer
  ''' when it is stored here.
  ''' </summary>
  Private _BusinessObject As BusinessLayer
  Private _BindingField As String = ""
  Private _BindingFormat As String = ""
  ''' <summary>
  ''' Text is the default binding target, so the bound field exchanges the editor's displayed text.
  ''' </summary>
  Private _BindingProperty As String = "Text"
  Private _IgnoreManageUIReadOnlyState As Boolean = False
  Private _BindingUpdateMode As DataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
  Private _ControlSourceUpdateMode As System.Windows.Forms.ControlUpdateMode = ControlUpdateMode.OnPropertyChanged

  Public Property ControlSourceUpdateMode() As ControlUpdateMode Implements IBusinessBindable.ControlSourceUpdateMode
    Get
      Return _ControlSourceUpdateMode
    End Get
    Set(ByVal value As ControlUpdateMode)
      _ControlSourceUpdateMode = value
    End Set
  End Property

  <Category("StrataFrame: Framework"),
  Description("Determines how the data source will be updated from the interaction with the control.")>
  Public Property DataSourceUpdateMode() As DataSourceUpdateMode Implements IBusinessBindable.BindingUpdateMode
    Get
      Return _BindingUpdateMode
    End Get
    Set(ByVal value As DataSourceUpdateMode)
      _BindingUpdateMode = value
    End Set
  End Property

  ''' <summary>
  ''' Reading or writing editability goes through Enabled, so turning it off disables the control
  ''' entirely.
  ''' </summary>
  Public Property BindingEditable() As Boolean Implements IBusinessBindable.BindingEditable
    Get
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
      ' Returns the stored field directly, with no defaulting or design-time lookup.
      Return _BusinessObject
    End Get
    Set(ByVal value As BusinessLayerBase)
      ' Registration is skipped in design mode and for Nothing, and it happens before the field is
      ' updated. A repeated run-time assignment of the same object calls AddToListOfBoundControls
      ' again.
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
    ' Lets callers that hold IBusinessBindable ask whether the update mode has changed. For
    ' example, OnValidation returns True, while the default OnPropertyChanged returns False.
    Return (_BindingUpdateMode <> DataSourceUpdateMode.OnPropertyChanged)
  End Function

  Private Sub ResetBindingUpdateMode() Implements IBusinessBindable.ResetBindingUpdateMode
    _BindingUpdateMode = DataSourceUpdateMode.OnPropertyChanged
  End Sub

  Private Sub ResetControlSourceUpdateMode()
    _ControlSourceUpdateMode = ControlUpdateMode.OnPropertyChanged
  End Sub

  Private Function ShouldSerializeControlSourceUpdateMode() As Boolean
    Return (_ControlSourceUpdateMode <> ControlUpdateMode.OnPropertyChanged)
  End Function

  Private Function ShouldSerializeBusinessObject() As Boolean
    ' The designer writes the business object only when one is set. ResetBusinessObject returns it
    ' to Nothing.
    Return Not (_BusinessObject Is Nothing)
  End Function

  Private Sub ResetBusinessObject()
    _BusinessObject = Nothing
  End Sub

End Class
