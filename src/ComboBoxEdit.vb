Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Collections.ObjectModel

Imports VelmeNex.StrataFrame.Business
Imports VelmeNex.StrataFrame.UI
Imports VelmeNex.StrataFrame.UI.Windows.Forms

Partial Public Class ComboBoxEdit
    Inherits DevExpress.XtraEditors.ComboBoxEdit
    Implements IListControl
    Implements IBusinessBindable
    Implements IPopulateOnFormLoad
    Implements IInitializeBusinessObject

#Region " Declarations "

    Private _DataSource As DataTable
    Private _DisplayMember As String = ""
    Private _ValueMember As String = ""
    Private _Items As New ComboBoxItemCollection
    Private _IsDataBound As Boolean = False
    Private _Loaded As Boolean = False
    Private _PopulationEnumName As String = ""
    Private _PopulationType As ListPopulationType = Nothing
    Private _PopulationDataSourceSettings As ListPopulationSettings = Nothing
    Private _EnumItemsToOmit As String() = New String() {}
    Private _EnumSeparatePascalCase As Boolean = False
    ''' <summary>
    ''' An empty top item, with blank display and value, means no fixed entry. ResetTopMostItem
    ''' recreates this exact value.
    ''' </summary>
    Private _TopMostItem As TopMostListItem = New TopMostListItem("", "")
    Private _SortDirection As SortOrder = SortOrder.Ascending
    Private _Sorted As Boolean = True
    Private _EnumTreatNumberAsCap As Boolean = False
    Private _EnumSeparateOccurences As Integer = 0
    Private _ValueMemberDataType As ListValueMemberDataType = Nothing
    Public Event ListPopulating(ByVal e As ListPopulatingEventArgs) Implements IListControl.ListPopulating

    Private _BusinessObject As BusinessLayer
    Private _BindingField As String = ""
    Private _BindingFormat As String = ""
    ''' <summary>
    ''' By default the business field is bound to the SelectedValue declared in this class,
    ''' which reads the value column of _Items and not the displayed text.
    ''' </summary>
    Private _BindingProperty As String = "SelectedValue"
    Private _IgnoreManageUIReadOnlyState As Boolean = False
    Private _BindingUpdateMode As DataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
    Private _ControlSourceUpdateMode As ControlUpdateMode = ControlUpdateMode.OnPropertyChanged
    Private _BusinessObjectEvaluated As Boolean = False

    Private _ParentContainer As IContainerControl
    ''' <summary>
    ''' 25 must stay equal to the DefaultValue on InitializationPriority. Otherwise the designer
    ''' writes the default into form code, or drops a non-default 25.
    ''' </summary>
    Private _InitializationPriority As Integer = 25
    Public Event ParentFormLoading() Implements IInitOnFormLoad.ParentFormLoading

    Private _PopulateOnLoad As PopulateOnLoadOptions = PopulateOnLoadOptions.AsDefined

#End Region

#Region " Population Properties "
    ''' <summary>
    ''' Friend access with Implements lets list-population code raise the event through
    ''' IListControl without exposing it as Public on the class.
    ''' </summary>
    Friend Sub RaiseListPopulatingEvent(ByVal e As ListPopulatingEventArgs) Implements IListControl.RaiseListPopulatingEvent
        RaiseEvent ListPopulating(e)
    End Sub

    <Description("For EnumType list population, the number of spaces used to separate words of the item display within the combo list.")> _
    Public Property EnumSeparateOccurences() As Integer Implements IListControl.EnumSeparateOccurences
        Get
            Return _EnumSeparateOccurences
        End Get
        Set(ByVal value As Integer)
            _EnumSeparateOccurences = value
        End Set
    End Property

    ''' <summary>
    ''' Determines if the item name of a value representing a number (i.e. always with a "_x" prefix) should be 
    ''' treated as a capital letter for purposes of letter separation.
    ''' </summary>
    ''' <remarks></remarks>
    <Description("When true, the occurance of an item value representing an integer (i.e. always with a ""_x"" prefix) will ALWAYS follow a space, regardless of its position within the enumeration name.")> _
    Public Property EnumTreatNumberAsCap() As Boolean Implements IListControl.EnumTreatNumberAsCap
        Get
            Return _EnumTreatNumberAsCap
        End Get
        Set(ByVal value As Boolean)
            _EnumTreatNumberAsCap = value
        End Set
    End Property

    <Description("The list, enum or other option that defines what items will be available in the control.")> _
    Public Property EnumItemsToOmit() As String() Implements IListControl.EnumItemsToOmit
        Get
            Return _EnumItemsToOmit
        End Get
        Set(ByVal value As String())
            _EnumItemsToOmit = value
        End Set
    End Property

    <Description("For Enum population, items displayed in the control that have multiple words or values will be separated out to each being their own word.")> _
    Public Property EnumSeparatePascalCase() As Boolean Implements IListControl.EnumSeparatePascalCase
        Get
            Return _EnumSeparatePascalCase
        End Get
        Set(ByVal value As Boolean)
            _EnumSeparatePascalCase = value
        End Set
    End Property

    <Description("The item that will be at the top of the list when populating the list.")> _
    Public Property TopMostItem() As TopMostListItem Implements IListControl.TopMostItem
        Get
            Return _TopMostItem
        End Get
        Set(ByVal value As TopMostListItem)
            _TopMostItem = value
        End Set
    End Property

    <Description("The direction that the population of items is set to occur.")> _
    Public Property SortDirection() As SortOrder Implements IListControl.SortDirection
        Get
            Return _SortDirection
        End Get
        Set(ByVal value As SortOrder)
            _SortDirection = value
        End Set
    End Property

    <Description("Determines if the items will be sorted when populating.")> _
    Public Property Sorted() As Boolean Implements IListControl.Sorted
        Get
            Return _Sorted
        End Get
        Set(ByVal value As Boolean)
            _Sorted = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    <Description("Advanced settings needed in the population of this combo list.")> _
    Public Property PopulationDataSourceSettings() As ListPopulationSettings Implements IListControl.PopulationDataSourceSettings
        Get
            Return _PopulationDataSourceSettings
        End Get
        Set(ByVal value As ListPopulationSettings)
            _PopulationDataSourceSettings = value
        End Set
    End Property

    <Description("Defines what the source of the items is that will be populating the list.")> _
    Public Property PopulationType() As ListPopulationType Implements IListControl.PopulationType
        Get
            Return _PopulationType
        End Get
        Set(ByVal value As ListPopulationType)
            _PopulationType = value
        End Set
    End Property

    <Description("When using an enumeration to populate the items, the specific enum name object that will be used.")> _
    Public Property PopulationEnumName() As String Implements IListControl.PopulationEnumName
        Get
            Return _PopulationEnumName
        End Get
        Set(ByVal value As String)
            _PopulationEnumName = value
        End Set
    End Property
#End Region

#Region " Linking to the Database "

    ''' <summary>
    ''' SelectedValue is hidden from the designer and never serialized. It has meaning only once
    ''' the list is filled at run time.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Overloads Property SelectedValue() As Object
        Get
            ' SelectedIndex belongs to Properties.Items but is used here as an index into
            ' _Items. Both lists hold the same items in the same order when
            ' PushDataSourceItemsToComboDisplay rebuilt the display list from _Items; an entry
            ' added only to Properties.Items has no value.
            If SelectedIndex >= 0 AndAlso SelectedIndex < Me._Items.Count Then
                Return Me._Items(SelectedIndex).Value
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Object)
            ' The index is found by value in _Items and then applied to the displayed list.
            ' This only selects the right text while the two lists stay aligned.
            SelectedIndex = Me._Items.IndexOfValue(value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public ReadOnly Property IsDataBound() As Boolean
        Get
            Return _IsDataBound
        End Get
    End Property

    ''' <summary>
    ''' This collection is separate from Properties.Items. Only DataSource population fills it,
    ''' and SelectedValue reads from it.
    ''' </summary>
    <Description("The items available in the combo box through the DataSource control.  This collection is not populated when using the standard DevExpress Properties.Items property to populate the control.  This is a StrataFrame implementation for added functionality.")> _
    <Browsable(False)> _
    Public ReadOnly Property Items() As ComboBoxItemCollection
        Get
            Return _Items
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Description("Sets the data source of the control an populates the combo box accordingly using the display member and the value member")> _
    <Category("StrataFrame: Data")> _
    <Browsable(False)> _
    Public Overloads Property DataSource() As DataTable
        Get
            Return _DataSource
        End Get
        Set(ByVal value As DataTable)
            _DataSource = value
            ' A Nothing table empties both lists and clears the bound flag, so SelectedValue
            ' returns Nothing after the next selection change.
            If value IsNot Nothing Then
                ' If DisplayMember and ValueMember already hold names, the new table is read
                ' with those names right away. It must contain those columns.
                PopulateComboBox()
            Else
                _Items.Clear()
                _IsDataBound = False
                PushDataSourceItemsToComboDisplay()
            End If
        End Set
    End Property

    <DefaultValue("")> _
    <Description("The field or property within the data source that will be visible within the combo box when populated.")> _
    <Category("StrataFrame: Data")> _
    Public Property DisplayMember() As String
        Get
            Return _DisplayMember
        End Get
        Set(ByVal value As String)
            _DisplayMember = value
            ' Every assignment reruns the population, even when the value is unchanged.
            PopulateComboBox()
        End Set
    End Property

    <DefaultValue("")> _
    <Description("The field or property that will be used when updating the bound field or property.")> _
    <Category("StrataFrame: Data")> _
    Public Property ValueMember() As String
        Get
            Return _ValueMember
        End Get
        Set(ByVal value As String)
            _ValueMember = value
            PopulateComboBox()
        End Set
    End Property

    <Description("In a non-bound control population, the data type that will be used so that casts accurately represent the data type & value of the item.")> _
    Public Property ValueMemberDataType() As ListValueMemberDataType Implements IListControl.ValueMemberDataType
        Get
            Return _ValueMemberDataType
        End Get
        Set(ByVal value As ListValueMemberDataType)
            _ValueMemberDataType = value
        End Set
    End Property

    ' When the DevEx control are used to link to data, the Is ____ ShouldSerialize methods 
    '   seems to be more suited for this type of property serialization (binding / items values)

    Private Function ShouldSerializeEnumItemsToOmit() As Boolean Implements IListControl.ShouldSerializeEnumItemsToOmit
        ' Only a non-empty array is written to designer code. The field must not be set to
        ' Nothing, or .Length throws NullReferenceException.
        Return (_EnumItemsToOmit.Length > 0)
    End Function
    ''' <summary>
    ''' Reset must restore the same value as the field initializer, or Reset and ShouldSerialize
    ''' disagree in the designer.
    ''' </summary>
    Private Sub ResetEnumItemsToOmit() Implements IListControl.ResetEnumItemsToOmit
        ' The storage field is of type String() so a simple construction of an empty array works for a reset.
        _EnumItemsToOmit = New String() {}
    End Sub

    ''' <summary>
    ''' The default is the empty ("", "") item set at declaration and in ResetTopMostItem. Only
    ''' a non-empty item is written to designer code.
    ''' </summary>
    Private Function ShouldSerializeTopMostItem() As Boolean Implements IListControl.ShouldSerializeTopMostItem
        Return Not (_TopMostItem.IsEmpty)
    End Function
    Private Sub ResetTopMostItem() Implements IListControl.ResetTopMostItem
        _TopMostItem = New TopMostListItem("", "")
    End Sub

    Private Function ShouldSerializeSortDirection() As Boolean Implements IListControl.ShouldSerializeSortDirection
        ' Ascending is the default, matching the field initializer and ResetSortDirection, so
        ' only Descending or None is serialized.
        Return Not (_SortDirection = SortOrder.Ascending)
    End Function
    Private Sub ResetSortDirection() Implements IListControl.ResetSortDirection
        _SortDirection = SortOrder.Ascending
    End Sub

    Private Function ShouldSerializePopulationType() As Boolean Implements IListControl.ShouldSerializePopulationType
        ' PopulationType is compared by value, so Nothing means the type's zero value. That
        ' value is treated as unset and is not serialized.
        Return Not (_PopulationType = Nothing)
    End Function
    Private Sub ResetPopulationType() Implements IListControl.ResetPopulationType
        _PopulationType = Nothing
    End Sub

    Private Function ShouldSerializePopulationDataSourceSettings() As Boolean
        Return (_PopulationDataSourceSettings IsNot Nothing)
    End Function
    Private Sub ResetPopulationDataSourceSettings()
        _PopulationDataSourceSettings = Nothing
    End Sub

    Private Function ShouldSerializeBusinessObject() As Boolean
        Return (_BusinessObject IsNot Nothing)
    End Function
    Private Sub ResetBusinessObject()
        _BusinessObject = Nothing
    End Sub

#Region " Private Methods "

    Private Sub PopulateComboBox()
        ' Do not populate the combo box is the DisplayMember and ValueMembers are blank.
        If _DataSource Is Nothing OrElse _DisplayMember.Length = 0 OrElse _ValueMember.Length = 0 Then Return

        ' The order matters: fill _Items, mark the control bound, then copy the display texts.
        ' SelectedValue reads _Items by the displayed index.
        PopulateFromDataTable()
        ' The bound flag stays True until DataSource is set to Nothiing; a later early return
        ' does not clear it.
        _IsDataBound = True
        PushDataSourceItemsToComboDisplay()
    End Sub

    ''' <summary>
    ''' Rows are copied in table order and nothing is sorted here. An empty table gives an empty
    ''' list.
    ''' </summary>
    Private Sub PopulateFromDataTable()
        ' Store the datatable locally
        Dim dt As DataTable = _DataSource
        Dim dr As DataRow

        ' Clear out the items collection (so that duplicates aren't added)
        _Items.Clear()

        ' Cycle through every row in the data table and add the corresponding item by Populate the Items collection with a ComboBoxItem with the Display & Value from the data table.
        For Each dr In dt.Rows
            ' CStr throws InvalidCastException on DBNull, so the display column must hold
            ' non-null values that convert to String. The value column is stored as the raw
            ' object, including DBNull.
            _Items.Add(New ComboBoxItem(CStr(dr(_DisplayMember)), dr(_ValueMember)))
        Next
    End Sub

    Private Sub PushDataSourceItemsToComboDisplay()
        ' Properties.Items is fully replaced by the display texts of _Items, so anything added
        ' straight to Properties.Items is lost on each call.
        Dim lst As New List(Of String)
        Dim cbi As ComboBoxItem

        ' Cycle through all of the items in the collection of items
        For Each cbi In _Items
            ' Add only the string display of the items to a list.
            lst.Add(cbi.Display)
        Next

        ' Erase any existing items from the combobox
        Properties.Items.Clear()
        ' Populate the combo box items with the list of displays
        Me.Properties.Items.AddRange(lst.ToArray)
    End Sub

#End Region

#End Region

#Region " Control Binding Properties and Methods "
    Public Property ControlSourceUpdateMode() As ControlUpdateMode Implements IBusinessBindable.ControlSourceUpdateMode
        Get
            Return _ControlSourceUpdateMode
        End Get
        Set(ByVal value As ControlUpdateMode)
            _ControlSourceUpdateMode = value
        End Set
    End Property

    <Category("StrataFrame: Framework")> _
<Description("Determines how the data source will be updated from the interaction with the control.")> _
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
            ' Binding editability maps directly to Enabled, so a read-only state disables the
            ' whole control, drop-down included.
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

    <Description("Sets or retrieves the business object that is linked to this control.")> _
    <Category("StrataFrame: Framework")> _
    <AttributeProvider(GetType(BusinessLayer))> _
    <DefaultValue(GetType(BusinessLayer), Nothing)> _
    Public Property BusinessObject() As BusinessLayerBase Implements IBusinessBindable.BusinessObject
        Get
            ' The flag is set before the call, so a default business object is attempted only
            ' once, even when the call throws. Setting BusinessObjectEvaluated back to False
            ' allows another attempt.
            If _BusinessObjectEvaluated = False Then
                _BusinessObjectEvaluated = True
                Try
                    ' Any exception is swallowed and the getter returns _BusinessObject as it
                    ' stands, which may be Nothing.
                    BusinessBasics.DefaultBusinessObjectToFormPrimary(Me.DesignMode, _BusinessObject, CType(Me.GetService(GetType(IDesignerHost)), IDesignerHost))
                Catch ex As Exception
                    ' Not sure why design mode of a custom control is failing when evaulating this property

                End Try
            End If

            Return _BusinessObject
        End Get
        Set(ByVal value As BusinessLayerBase)
            ' The control registers with the business object's bound controls only at run
            ' time. In the designer the object is stored without registering.
            If Me.DesignMode = False AndAlso value IsNot Nothing Then
                value.AddToListOfBoundControls(Me)
            End If

            _BusinessObject = value
        End Set
    End Property

    ''' <summary>
    ''' Sets or retrieves the name of the business object property to which to bind the control
    ''' </summary>
    ''' <value>The string name of the property on the business object to which to bind</value>
    ''' <returns>The current value of the binding string name</returns>
    ''' <remarks>This property is not available at design time in Visual Studio</remarks>
    <EditorAttribute("VelmeNex.StrataFrame.Extensibility.BindingPropertyEditor, VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7", GetType(UITypeEditor))> _
    <Description("The property on this control to which the data is bound.")> _
    <Category("StrataFrame: Framework")> _
    <DefaultValue(GetType(Boolean), "False")> _
    Public Property BindingProperty() As String Implements IBusinessBindable.BindingProperty
        Get
            Return _BindingProperty
        End Get
        Set(ByVal value As String)
            _BindingProperty = value
        End Set
    End Property

    ''' <summary>
    ''' Tells the framework to ignore the application-wide read only settings in the Enabled method of the business object.
    ''' </summary>
    ''' <value>True or false value which sets whether to ignore the central, application-wide read only or not</value>
    ''' <returns>True or false value depending on whether the read only code is ignored for this control</returns>
    ''' <remarks></remarks>
    <Description("The property on this control to which the data is bound.")> _
    <DefaultValue(False)> _
    <EditorAttribute("VelmeNex.StrataFrame.Extensibility.BindingPropertyEditor, VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7", GetType(UITypeEditor))> _
    <Category("StrataFrame: Framework")> _
    Public Property IgnoreManageUIReadOnlyState() As Boolean Implements IBusinessBindable.IgnoreManageUIReadOnlyState
        Get
            Return _IgnoreManageUIReadOnlyState
        End Get
        Set(ByVal value As Boolean)
            _IgnoreManageUIReadOnlyState = value
        End Set
    End Property

    ''' <summary>
    ''' Sets or retrieves the current @Format function of SourceSafe that formats the information in the control in relation to the business object.
    ''' Please see the SourceSafe formatting syntax for explanation of functions below.  This function performs the same operation to format the value
    ''' to/from the business object and screen.
    ''' </summary>
    ''' <value>The name of the @Format function (Proper, Alphanumeric, etc)</value>
    ''' <returns>The current @Format function in place for the control</returns>
    ''' <remarks></remarks>
    <Description("Sets or retrieves the current @Format function of SourceSafe that formats the information in the control in relation to the business object." & vbCrLf & _
                 "Please see the SourceSafe formatting syntax for explanation of functions below.  This function performs the same operation to format the value" & vbCrLf & _
                 "to/from the business object and screen.")> _
    <Category("StrataFrame: Framework")> _
    Public Property BindingFormat() As String Implements IBusinessBindable.BindingFormat
        Get
            Return _BindingFormat
        End Get
        Set(ByVal value As String)
            _BindingFormat = value
        End Set
    End Property

    Private Function ShouldSerializeBindingUpdateMode() As Boolean Implements IBusinessBindable.ShouldSerializeBindingUpdateMode
        ' OnPropertyChanged is the default for both update modes. The field initializers, the
        ' Reset methods and these checks must all use the same value.
        Return _BindingUpdateMode <> DataSourceUpdateMode.OnPropertyChanged
    End Function
    Private Sub ResetBindingUpdateMode() Implements IBusinessBindable.ResetBindingUpdateMode
        _BindingUpdateMode = DataSourceUpdateMode.OnPropertyChanged
    End Sub
    Private Sub ResetControlSourceUpdateMode()
        _ControlSourceUpdateMode = ControlUpdateMode.OnPropertyChanged
    End Sub
    Private Function ShouldSerializeControlSourceUpdateMode() As Boolean
        Return _ControlSourceUpdateMode <> ControlUpdateMode.OnPropertyChanged
    End Function

    ''' <summary>
    ''' Toggles a falg that this specific instance has not had it's business object defined yet.
    ''' </summary>
    ''' <value>Whether or not the business object has been defined yet</value>
    ''' <returns>Whether or not the business object has been defined yet</returns>
    ''' <remarks>
    ''' As of version 2.1, the Bindings need to be processed for ever instance of a binding control 
    ''' being added to the form.  This appraoch initially checks if the cotnrol is on the form and is bound 
    ''' to determine if a default business object needs to be populated.</remarks>
    Public Property BusinessObjectEvaluated() As Boolean Implements IInitializeBusinessObject.BusinessObjectEvaluated
        Get
            Return _BusinessObjectEvaluated
        End Get
        Set(ByVal value As Boolean)
            _BusinessObjectEvaluated = value
        End Set
    End Property

#End Region

#Region " Populate Load Options and Methods "
    Private Function ShouldSerializePopulateOnLoad() As Boolean
        ' Only a choice other than AsDefined is written to designer code.
        Return Not (_PopulateOnLoad = PopulateOnLoadOptions.AsDefined)
    End Function
    Private Sub ResetPopulateOnLoad()
        _PopulateOnLoad = PopulateOnLoadOptions.AsDefined
    End Sub

    <Description("Determines how the population of the list will be handled during the form initialization.")> _
    <Category("StrataFrame: Item Population")> _
    Public Property PopulateOnLoad() As PopulateOnLoadOptions Implements IPopulateOnFormLoad.PopulateOnLoad
        Get
            Return _PopulateOnLoad
        End Get
        Set(ByVal value As PopulateOnLoadOptions)
            _PopulateOnLoad = value
        End Set
    End Property
#End Region

#Region " Implementation of the Initialize On Load "

    Public Property ParentContainer() As IContainerControl Implements IInitOnFormLoad.ParentContainer
        Get
            ' Any failure while looking up the designer host is swallowed, and the stored
            ' value is returned unchanged.
            Try
                ' If the control has not aquired a physical assignment of it's parent container ... then ...
                If _ParentContainer Is Nothing AndAlso Me.DesignMode = True Then
                    ' Get the dynamic IDesignerHost
                    Dim objDH As IDesignerHost = CType(Me.GetService(GetType(IDesignerHost)), IDesignerHost)

                    If objDH IsNot Nothing Then
                        ' Beginning in version 2.1, parent containers are expected to implement the IContainerControl interface.
                        '   If the container in which the control has been dropped, does not, let the developer know
                        If Array.IndexOf(objDH.RootComponent.GetType.GetInterfaces, GetType(IContainerControl)) = -1 AndAlso objDH.RootComponent IsNot Me Then
                            ' If the container does not implement the IContainerControl interface, alert the developer.
                            Dim strError As String

                            strError = "The object that the business object has been dropped on must implement " & vbCrLf
                            strError &= "VelmeNex.StrataFrame.UI.Windows.Forms.IContainerControl."
                            MsgBox(strError, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Invalid StrataFrame Container")

                            _ParentContainer = Nothing
                        Else
                            ' When the control itself is being designed, it gets no parent
                            ' container.
                            If objDH.RootComponent Is Me Then
                                _ParentContainer = Nothing
                            Else
                                _ParentContainer = CType(objDH.RootComponent, IContainerControl)
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try

            Return _ParentContainer
        End Get
        Set(ByVal value As IContainerControl)
            ' The control is queued for initialization on form load only at run time and only
            ' for a non-null container.
            If Me.DesignMode = False AndAlso value IsNot Nothing Then
                value.AddObjectToInitOnLoad(Me)
            End If

            _ParentContainer = value
        End Set
    End Property

    ''' <summary>
    ''' Sets or retrieves the priority that teh business object should be initialized when placed within a Strataframe container.
    ''' </summary>
    ''' <value>The priority with which the business object will be initialized within a Strataframe container</value>
    ''' <returns>The priority with which the business object is initialized</returns>
    ''' <remarks></remarks>
    <Description("Sets or retrieves the priority that the business object will be initialized in the container in which it is contained.")> _
  <Category("StrataFrame: Framework")> _
  <DefaultValue(GetType(Integer), "25")> _
  Public Property InitializationPriority() As Integer Implements IInitOnFormLoad.InitializationPriority
        Get
            Return _InitializationPriority
        End Get
        Set(ByVal value As Integer)
            _InitializationPriority = value
        End Set
    End Property

    Private Sub RaiseParentFormLoadingEvent() Implements IInitOnFormLoad.RaiseParentFormLoadingEvent
        RaiseEvent ParentFormLoading()
    End Sub

    Protected Sub InitializeObject() Implements IInitOnFormLoad.InitializeObject
        ' The list is filled on load only when PopulateOnLoad is AsDefined and the control has
        ' a non-blank Name. _Loaded is set in every case.
        If _PopulateOnLoad = PopulateOnLoadOptions.AsDefined AndAlso Me.Name.Trim.Length > 0 Then Requery()
        _Loaded = True
    End Sub

#End Region

#Region " List Control Methods "
    Public Sub Requery() Implements IListControl.Requery
        ' An empty array, not Nothing, is passed, so the population code always receives a
        ' parameter list, possibly of length zero.
        PopulateList(New Object() {})
    End Sub

    Public Sub Requery(ByVal ParamArray Parameters() As Object) Implements IListControl.Requery
        PopulateList(Parameters)
    End Sub

    Private Sub PopulateList(ByVal ParamArray Parameters() As Object) Implements IListControl.PopulateList
        ' The list is never filled in the designer.
        If Me.DesignMode = False Then ListControl.PopulateCombo(Me, Parameters)
    End Sub

    ''' <summary>
    ''' Shadows routes the interface call to the base editor's update suspension. Each
    ''' BeginUpdate needs a matching EndUpdate before the display repaints.
    ''' </summary>
    Public Shadows Sub BeginUpdate() Implements IListControl.BeginUpdate
        MyBase.BeginUpdate()
    End Sub

    Public Shadows Sub EndUpdate() Implements IListControl.EndUpdate
        MyBase.EndUpdate()
    End Sub

    Private Sub SetDataSource(ByVal DataSource As Object, ByVal DisplayMember As String, ByVal ValueMember As String) Implements IListDataSource.SetDataSource
        ' Only a DataTable or Nothing is accepted. Any other object makes the CType throw
        ' InvalidCastException.
        Me.DataSource = CType(DataSource, DataTable)
        ' Each member setter repopulates, so the list may be filled up to three times here.
        ' Only the fill after ValueMember uses all three new settings.
        Me.DisplayMember = DisplayMember
        Me.ValueMember = ValueMember
    End Sub

#End Region

End Class
