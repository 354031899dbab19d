Imports System.ComponentModel
Imports System.Drawing
Imports DevExpress.Utils
Imports VelmeNex.StrataFrame.Business

''' <summary>
''' Data-entry color editor that a StrataFrame business object can bind to through
''' IBusinessBindable. By default the bound field's value flows through the Color property.
''' </summary>
Public Class ColorEdit
  Inherits DevExpress.XtraEditors.ColorEdit
  Implements IBusinessBindable

#Region " IBusinessBindable Interface Members "
#Region " BindingField Property "
  ''' <summary>
  ''' The default is an empty string, and any value is stored as given without being checked
  ''' against the business object.
  ''' </summary>
  Private _BindingField As String = ""
  ''' <summary>
  ''' The field on this control to which the data is bound.
  ''' <example>	
  ''' This sample shows how to set the <see cref="IBusinessBindable.BindingField" qualify="true" /> property 
  ''' to a control which is also bound to the <see cref="IBusinessBindable.BusinessObject" qualify="true" /> and 
  ''' <see cref="IBusinessBindable.BindingProperty" qualify="true" /> properties.
  ''' <code lang="VB.NET">
  ''' ' Sets a the TextEdit with the name of CustomerNameTextBox to be bound to the "Name" 
  ''' ' on the instantiated business object of Customer.
  ''' CustomerNameTextBox.BusinessObject = New Customer()
  ''' CustomerNameTextBox.BindingField = "Name"
  ''' </code>
  ''' </example>
  ''' </summary>
  ''' <remarks>For more information about the Business Object's DataMember, 
  ''' see <see cref="Business.BusinessLayerBase.DataMember" qualify="true" />.
  ''' </remarks>
  <Category("StrataFrame: Framework"), _
   Description("The field on this control to which the data is bound."), _
   DefaultValue("")> _
  Public Property BindingField() As String Implements IBusinessBindable.BindingField
    Get
      Return _BindingField
    End Get
    Set(ByVal value As String)
      _BindingField = value
    End Set
  End Property
#End Region

#Region " BindingPropertyProperty "
  ''' <summary>The property on this control which binds the Business Object Data to the control.</summary>
  <Editor("VelmeNex.StrataFrame.Extensibility.BindingPropertyEditor, VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7", GetType(System.Drawing.Design.UITypeEditor)), _
   Category("StrataFrame: Framework"), _
   DefaultValue(False), _
   Description("The property on this control to which the data is bound.")> _
  Public Property BindingEditable() As Boolean Implements IBusinessBindable.BindingEditable
    Get
      ' BindingEditable has no backing field of its own. It reads and writes the control's
      ' Enabled state, so setting it to False disables the whole control, and disabling the
      ' control also reads back here as False.
      Return MyBase.Enabled()
    End Get
    Set(ByVal value As Boolean)
      MyBase.Enabled() = value
    End Set
  End Property
#End Region

#Region " BusinessObject Property "
  ''' <summary>
  ''' Determines the Business Object which is bound to the current control.
  ''' <example>	
  ''' This sample shows how to set the <see cref="IBusinessBindable.BusinessObject" qualify="true" /> property 
  ''' to a control which is also bound to the <see cref="IBusinessBindable.BindingProperty" qualify="true" /> 
  ''' and <see cref="IBusinessBindable.BindingField" qualify="true"/> properties.
  ''' <code lang="VB.NET">
  ''' ' Sets a the TextEdit with the name of CustomerNameTextBox to the instantiated business object of Customer and the "Name" field.
  ''' CustomerNameTextBox.BusinessObject = New Customer()
  ''' CustomerNameTextBox.BindingField = "Name"
  ''' </code>
  ''' </example>
  ''' </summary>
  <Description("Determines the Business Object which is bound to the current control")> _
  Public Property BusinessObject() As VelmeNex.StrataFrame.Business.BusinessLayerBase Implements IBusinessBindable.BusinessObject
    Get
      Return _BusinessObject
    End Get
    Set(ByVal value As VelmeNex.StrataFrame.Business.BusinessLayerBase)
      ' If we aren't in design mode and see a non-nothing business object set, we have to add this control to 
      ' the list of bound controls that the business object holds.  
      If Not Me.DesignMode AndAlso value IsNot Nothing Then value.AddToListOfBoundControls(Me)
      ' Now assign the value the user sent in the setter.
      _BusinessObject = value
    End Set
  End Property
  Private _BusinessObject As VelmeNex.StrataFrame.Business.BusinessLayer
  ''' <summary>
  ''' The designer writes BusinessObject into the generated form code only when one is assigned.
  ''' </summary>
  Private Function ShouldSerializeBusinessObject() As Boolean
    Return Not _BusinessObject Is Nothing
  End Function
  ''' <summary>
  ''' Reset clears the field directly and skips the setter, so nothing is registered with a
  ''' business object.
  ''' </summary>
  Private Sub ResetBusinessObject()
    _BusinessObject = Nothing
  End Sub
#End Region

#Region " BindingProperty Property Set / Reset "
  ''' <summary>
  ''' The default is "Color", so a bound field is read and written through the control's Color
  ''' property unless another property name is given.
  ''' </summary>
  Private _BindingProperty As String = "Color"
  ''' <summary>
  ''' The property on this control to which the data is bound.
  ''' <example>	
  '''   This sample shows how to set the <see cref="IBusinessBindable.BindingProperty" qualify="true" /> property to a 
  '''   <see cref="Windows.Forms.TextBox" qualify="true" /> control.
  '''	  <code lang="VB.NET">
  '''   ' Sets a the TextBox with the name of CustomerNameTextBox to be bound to the "Name" field on 
  '''   ' the instantiated business object of Customer.
  '''   CustomerNameTextBox.BindingProperty = "Text"
  '''   </code>
  ''' </example>
  ''' </summary>
  ''' <remarks>See other examples for the <see cref="IBusinessBindable.BindingField" qualify="true" /> property.</remarks>
  <Category("StrataFrame: Framework"), _
   Description("The property on this control to which the data is bound.")> _
  Public Property BindingProperty() As String Implements IBusinessBindable.BindingProperty
    Get
      Return _BindingProperty
    End Get
    Set(ByVal value As String)
      _BindingProperty = value
    End Set
  End Property
#End Region

#Region " IgnoreManageUIReadOnlyState Property "
  Private _IgnoreManageUIReadOnlyState As Boolean = False
  <Editor("VelmeNex.StrataFrame.Extensibility.BindingPropertyEditor, VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7", GetType(System.Drawing.Design.UITypeEditor)), _
   Category("StrataFrame: Framework"), _
   DefaultValue(False), _
   Description("The property on this control to which the data is bound.")> _
  Public Property IgnoreManageUIReadOnlyState() As Boolean Implements IBusinessBindable.IgnoreManageUIReadOnlyState
    Get
      Return _IgnoreManageUIReadOnlyState
    End Get
    Set(ByVal value As Boolean)
      _IgnoreManageUIReadOnlyState = value
    End Set
  End Property
#End Region

#Region " BindingFormat Property "
  ''' <summary>
  ''' The default is an empty string, and the value is stored as given.
  ''' </summary>
  Private _BindingFormat As String = ""
  Public Property BindingFormat() As String Implements IBusinessBindable.BindingFormat
    Get
      Return _BindingFormat
    End Get
    Set(ByVal value As String)
      _BindingFormat = value
    End Set
  End Property
#End Region

#Region " BindingUpdateMode Sub-Property (and Binding Property Update Mode Property) "
  ''' <summary>
  ''' These are constants because attribute arguments must be compile-time constants.
  ''' </summary>
  Const BindingPropertyUpdateModeCategory As String = "StrataFrame: Framework"
  Const BindingPropertyUpdateModeDescription As String = "Determines how the data source will be updated from the interaction with the control."

  ''' <summary>
  ''' OnPropertyChanged here must match the value tested in ShouldSerializeBindingUpdateMode and
  ''' restored in ResetBindingUpdateMode, or the designer will persist or reset to the wrong
  ''' default.
  ''' </summary>
  Private _BindingUpdateMode As DataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
  <Category(BindingPropertyUpdateModeCategory), _
   Description(BindingPropertyUpdateModeDescription)> _
  Public Property DataSourceUpdateMode() As DataSourceUpdateMode Implements IBusinessBindable.BindingUpdateMode
    Get
      Return _BindingUpdateMode
    End Get
    Set(ByVal value As DataSourceUpdateMode)
      _BindingUpdateMode = value
    End Set
  End Property
  ''' <summary>
  ''' The value is persisted only when it differs from the OnPropertyChanged default. For example,
  ''' OnValidation is written to the form code, while OnPropertyChanged is left out.
  ''' </summary>
  Private Function ShouldSerializeBindingUpdateMode() As Boolean Implements IBusinessBindable.ShouldSerializeBindingUpdateMode
    Return Not _BindingUpdateMode = DataSourceUpdateMode.OnPropertyChanged
  End Function
  Private Sub ResetBindingUpdateMode() Implements IBusinessBindable.ResetBindingUpdateMode
    _BindingUpdateMode = DataSourceUpdateMode.OnPropertyChanged
  End Sub
#End Region

#Region " ControlUpdateMode Sub-Property "
  ''' <summary>
  ''' This default must match the value used in ResetControlSourceUpdateMode and
  ''' ShouldSerializeControlSourceUpdateMode.
  ''' </summary>
  Private _ControlSourceUpdateMode As ControlUpdateMode = ControlUpdateMode.OnPropertyChanged
  Public Property ControlSourceUpdateMode() As ControlUpdateMode Implements IBusinessBindable.ControlSourceUpdateMode
    Get
      Return _ControlSourceUpdateMode
    End Get
    Set(ByVal value As ControlUpdateMode)
      _ControlSourceUpdateMode = value
    End Set
  End Property
  Private Sub ResetControlSourceUpdateMode()
    _ControlSourceUpdateMode = ControlUpdateMode.OnPropertyChanged
  End Sub
  ''' <summary>
  ''' The value is persisted only when it differs from OnPropertyChanged, following the designer's
  ''' ShouldSerialize/Reset naming pattern.
  ''' </summary>
  Private Function ShouldSerializeControlSourceUpdateMode() As Boolean
    Return Not _ControlSourceUpdateMode = ControlUpdateMode.OnPropertyChanged
  End Function

#End Region

#End Region

End Class
