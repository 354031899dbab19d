Namespace Global.VelmeNex.StrataFrame.Business

    ''' <summary>
    ''' A control that a business object binds to one of its fields.
    ''' </summary>
    Public Interface IBusinessBindable

        ''' <summary>
        ''' The business object that the control is bound to.
        ''' </summary>
        Property BusinessObject() As BusinessLayerBase

        ''' <summary>
        ''' The business object's property (field) shown by the control.
        ''' </summary>
        Property BindingField() As String

        ''' <summary>
        ''' The control's property that shows the field.
        ''' </summary>
        Property BindingProperty() As String

        ''' <summary>
        ''' The format string applied when the value is shown.
        ''' </summary>
        Property BindingFormat() As String

        ''' <summary>
        ''' When the business object is updated from the control.
        ''' </summary>
        Property BindingUpdateMode() As DataSourceUpdateMode

        ''' <summary>
        ''' When the control is updated from the business object.
        ''' </summary>
        Property ControlSourceUpdateMode() As ControlUpdateMode

        ''' <summary>
        ''' Whether the user can change the value; set from the business object's editing state.
        ''' </summary>
        Property BindingEditable() As Boolean

        ''' <summary>
        ''' When True, the editing state does not set BindingEditable.
        ''' </summary>
        Property IgnoreManageUIReadOnlyState() As Boolean

        Function ShouldSerializeBindingUpdateMode() As Boolean

        Sub ResetBindingUpdateMode()

    End Interface

End Namespace
