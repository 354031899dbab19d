Imports System.ComponentModel

Namespace Global.VelmeNex.StrataFrame.Business

    ''' <summary>
    ''' The part of a business object that the bound controls know: it keeps the controls, binds
    ''' each one's BindingProperty to its own property named by BindingField, refreshes them and
    ''' sets whether they are editable.
    ''' </summary>
    Public MustInherit Class BusinessLayerBase
        Inherits Component

#Region " Declarations "

        Private ReadOnly _BoundControls As New List(Of IBusinessBindable)
        Private _EditingState As BusinessEditingState = BusinessEditingState.None
        Private _Pushing As Boolean = False

#End Region

#Region " Events "

        ''' <summary>
        ''' Raised when the editing state changes, and when the object first becomes dirty.
        ''' </summary>
        Public Event EditingStateChanged(ByVal e As EditingStateChangedEventArgs)

        ''' <summary>
        ''' Raised when the current record changes or the records are reloaded.
        ''' </summary>
        Public Event Navigated(ByVal e As NavigatedEventArgs)

#End Region

#Region " Properties "

        ''' <summary>
        ''' Whether the current record is being added or edited.
        ''' </summary>
        <Browsable(False)>
        Public ReadOnly Property EditingState() As BusinessEditingState
            Get
                Return _EditingState
            End Get
        End Property

        ''' <summary>
        ''' The index of the current record, -1 when there is none.
        ''' </summary>
        <Browsable(False)>
        Public MustOverride ReadOnly Property CurrentRowIndex() As Integer

#End Region

#Region " Methods "

        ''' <summary>
        ''' Keeps the control and binds it as soon as its BindingField is known.
        ''' </summary>
        Public Sub AddToListOfBoundControls(ByVal BoundControl As IBusinessBindable)
            If Not _BoundControls.Contains(BoundControl) Then
                _BoundControls.Add(BoundControl)
                If TypeOf BoundControl Is Control Then AddHandler CType(BoundControl, Control).HandleCreated, AddressOf BoundControl_HandleCreated
            End If
            BindControl(BoundControl)
        End Sub

        ''' <summary>
        ''' Shows the current record in every bound control and sets whether they are editable.
        ''' </summary>
        Protected Sub RefreshBoundControls()
            For Each BoundControl As IBusinessBindable In _BoundControls.ToArray()
                BindControl(BoundControl)
            Next
        End Sub

        ''' <summary>
        ''' Sets the editing state, updates the controls and raises EditingStateChanged.
        ''' </summary>
        Protected Sub SetEditingState(ByVal NewState As BusinessEditingState)
            _EditingState = NewState
            RefreshBoundControls()
            OnEditingStateChanged()
        End Sub

        Protected Sub OnEditingStateChanged()
            RaiseEvent EditingStateChanged(New EditingStateChangedEventArgs(Me, _EditingState))
        End Sub

        Protected Sub OnNavigated()
            RaiseEvent Navigated(New NavigatedEventArgs(Me, CurrentRowIndex))
        End Sub

        ''' <summary>
        ''' Binds the control's BindingProperty to the property named by its BindingField (again,
        ''' when either changed), or reads the current value into it.
        ''' </summary>
        Private Sub BindControl(ByVal BoundControl As IBusinessBindable)
            Dim BoundWinControl As Control = TryCast(BoundControl, Control)
            Dim ControlBinding As Binding
            If BoundWinControl Is Nothing OrElse String.IsNullOrEmpty(BoundControl.BindingField) Then Exit Sub

            _Pushing = True
            Try
                ControlBinding = BoundWinControl.DataBindings.Item(BoundControl.BindingProperty)
                If ControlBinding IsNot Nothing AndAlso (ControlBinding.DataSource IsNot Me OrElse ControlBinding.BindingMemberInfo.BindingField <> BoundControl.BindingField) Then
                    BoundWinControl.DataBindings.Remove(ControlBinding)
                    ControlBinding = Nothing
                End If
                If ControlBinding Is Nothing Then
                    ' The binding only shows the field; WriteBack writes edits, so that showing a
                    ' value never writes it back.
                    ControlBinding = New Binding(BoundControl.BindingProperty, Me, BoundControl.BindingField, True, DataSourceUpdateMode.Never)
                    ControlBinding.FormatString = BoundControl.BindingFormat
                    ControlBinding.ControlUpdateMode = BoundControl.ControlSourceUpdateMode
                    BoundWinControl.DataBindings.Add(ControlBinding)
                    HookWriteBack(BoundControl, BoundWinControl)
                End If
                ControlBinding.ReadValue()
            Finally
                _Pushing = False
            End Try

            If Not BoundControl.IgnoreManageUIReadOnlyState Then
                BoundControl.BindingEditable = _EditingState <> BusinessEditingState.None
            End If
        End Sub

        ''' <summary>
        ''' Writes the control's value back per its BindingUpdateMode: when the bound property
        ''' changes (a property with no change event of its own, such as a combo's SelectedValue,
        ''' follows the editor's EditValue), or when the control is validated.
        ''' </summary>
        Private Sub HookWriteBack(ByVal BoundControl As IBusinessBindable, ByVal BoundWinControl As Control)
            Dim Events As EventDescriptorCollection = TypeDescriptor.GetEvents(BoundWinControl)
            Dim Changed As EventDescriptor = If(Events.Find(BoundControl.BindingProperty & "Changed", False), Events.Find("EditValueChanged", False))
            Dim Handler As New EventHandler(Sub(sender As Object, e As EventArgs) WriteBack(BoundControl, BoundWinControl))
            Select Case BoundControl.BindingUpdateMode
                Case DataSourceUpdateMode.OnPropertyChanged
                    If Changed IsNot Nothing Then Changed.AddEventHandler(BoundWinControl, Handler)
                Case DataSourceUpdateMode.OnValidation
                    AddHandler BoundWinControl.Validated, Handler
            End Select
        End Sub

        ''' <summary>
        ''' Sets the field's property from the control's value, converted to the property's type;
        ''' an empty value gives Nothing, and a value that does not convert is not written.
        ''' </summary>
        Private Sub WriteBack(ByVal BoundControl As IBusinessBindable, ByVal BoundWinControl As Control)
            Dim Field As PropertyDescriptor = TypeDescriptor.GetProperties(Me).Find(BoundControl.BindingField, False)
            Dim Value As Object
            If _Pushing OrElse Field Is Nothing OrElse BoundControl.BusinessObject IsNot Me Then Exit Sub
            Value = TypeDescriptor.GetProperties(BoundWinControl).Find(BoundControl.BindingProperty, False).GetValue(BoundWinControl)
            If Convert.IsDBNull(Value) Then Value = Nothing
            Try
                If Value IsNot Nothing AndAlso Not Field.PropertyType.IsInstanceOfType(Value) Then Value = Convert.ChangeType(Value, Field.PropertyType)
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                Exit Sub
            End Try
            Field.SetValue(Me, Value)
        End Sub

#End Region

#Region " Event Handlers "

        Private Sub BoundControl_HandleCreated(ByVal sender As Object, ByVal e As EventArgs)
            BindControl(CType(sender, IBusinessBindable))
        End Sub

#End Region

    End Class

End Namespace
