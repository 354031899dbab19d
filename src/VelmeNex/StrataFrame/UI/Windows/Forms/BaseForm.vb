Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports VelmeNex.StrataFrame.Business

Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' A form that holds business objects, initializes the objects registered with it when it
    ''' loads, reports when its business objects change state or move, and carries the Add, Edit,
    ''' Delete, Save, Undo and Navigate actions that the maintenance toolbar calls.
    ''' </summary>
    Public Class BaseForm
        Inherits System.Windows.Forms.Form
        Implements IContainerControl

#Region " Declarations "

        Private ReadOnly _ObjectsToInitOnLoad As New List(Of IInitOnFormLoad)
        Private ReadOnly _BusinessObjects As BusinessObjectList
        Private _PrimaryBusinessObject As BusinessLayer

#End Region

#Region " Events "

        ''' <summary>
        ''' Raised when one of the form's business objects changes its editing state or becomes dirty.
        ''' </summary>
        Public Event FormEditingStateChanged(ByVal e As EditingStateChangedEventArgs)

        ''' <summary>
        ''' Raised when one of the form's business objects moves to another record or is reloaded.
        ''' </summary>
        Public Event FormNavigated(ByVal e As NavigatedEventArgs)

#End Region

#Region " Constructors "

        Public Sub New()
            MyBase.New()
            _BusinessObjects = New BusinessObjectList(Me)
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' The business objects on the form; the form relays their events while they are in the list.
        ''' </summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property BusinessObjects() As Collection(Of BusinessLayer)
            Get
                Return _BusinessObjects
            End Get
        End Property

        ''' <summary>
        ''' The business object that the form adds, edits, deletes and navigates; setting it also
        ''' puts it into BusinessObjects.
        ''' </summary>
        <Category("StrataFrame: Framework"), DefaultValue(CType(Nothing, Object)), _
         Description("The business object that the form adds, edits, deletes and navigates.")> _
        Public Property PrimaryBusinessObject() As BusinessLayer
            Get
                Return _PrimaryBusinessObject
            End Get
            Set(ByVal value As BusinessLayer)
                _PrimaryBusinessObject = value
                If value IsNot Nothing AndAlso Not _BusinessObjects.Contains(value) Then _BusinessObjects.Add(value)
            End Set
        End Property

#End Region

#Region " Business Object Lists "

        ''' <summary>
        ''' The business objects that New adds a record to: the primary business object.
        ''' </summary>
        Public Overridable Function GetListOfAddBOs() As List(Of BusinessLayer)
            Return GetPrimaryList()
        End Function

        ''' <summary>
        ''' The business objects that Edit puts into editing: the primary business object.
        ''' </summary>
        Public Overridable Function GetListOfEditBOs() As List(Of BusinessLayer)
            Return GetPrimaryList()
        End Function

        ''' <summary>
        ''' The business objects whose current record Delete removes: the primary business object.
        ''' </summary>
        Public Overridable Function GetListOfDeleteBOs() As List(Of BusinessLayer)
            Return GetPrimaryList()
        End Function

        ''' <summary>
        ''' The business objects that Save writes: all the form's business objects.
        ''' </summary>
        Public Overridable Function GetListOfSaveBOs() As List(Of BusinessLayer)
            Return New List(Of BusinessLayer)(_BusinessObjects)
        End Function

        ''' <summary>
        ''' The business objects that Undo rolls back: all the form's business objects.
        ''' </summary>
        Public Overridable Function GetListOfUndoBOs() As List(Of BusinessLayer)
            Return New List(Of BusinessLayer)(_BusinessObjects)
        End Function

        ''' <summary>
        ''' The business objects that the navigation moves: the primary business object.
        ''' </summary>
        Public Overridable Function GetListOfNavigateBOs() As List(Of BusinessLayer)
            Return GetPrimaryList()
        End Function

        Private Function GetPrimaryList() As List(Of BusinessLayer)
            Dim Result As New List(Of BusinessLayer)
            If _PrimaryBusinessObject IsNot Nothing Then Result.Add(_PrimaryBusinessObject)
            Return Result
        End Function

#End Region

#Region " Actions "

        ''' <summary>
        ''' Adds a new record to each business object of GetListOfAddBOs.
        ''' </summary>
        Public Overridable Sub Add()
            For Each BusinessObject As BusinessLayer In Me.GetListOfAddBOs()
                BusinessObject.Add()
            Next
        End Sub

        ''' <summary>
        ''' Starts editing the current record of each business object of GetListOfEditBOs.
        ''' </summary>
        Public Overridable Sub Edit()
            For Each BusinessObject As BusinessLayer In Me.GetListOfEditBOs()
                BusinessObject.Edit()
            Next
        End Sub

        ''' <summary>
        ''' Deletes the current record of each business object of GetListOfDeleteBOs.
        ''' </summary>
        Public Overridable Sub Delete()
            For Each BusinessObject As BusinessLayer In Me.GetListOfDeleteBOs()
                BusinessObject.Delete()
            Next
        End Sub

        ''' <summary>
        ''' Saves each dirty business object of GetListOfSaveBOs; True when all saved.
        ''' </summary>
        Public Overridable Function Save() As Boolean
            Dim Saved As Boolean = True
            For Each BusinessObject As BusinessLayer In Me.GetListOfSaveBOs()
                If BusinessObject.IsDirty Then
                    Saved = BusinessObject.Save() AndAlso Saved
                End If
            Next
            Return Saved
        End Function

        ''' <summary>
        ''' Throws away the changes of each business object of GetListOfUndoBOs that has any.
        ''' </summary>
        Public Overridable Sub Undo()
            For Each BusinessObject As BusinessLayer In Me.GetListOfUndoBOs()
                If BusinessObject.IsDirty Then
                    BusinessObject.Undo()
                End If
            Next
        End Sub

        ''' <summary>
        ''' Moves each business object of GetListOfNavigateBOs in the given direction.
        ''' </summary>
        Public Overridable Sub Navigate(ByVal Direction As BusinessNavigationDirection)
            For Each BusinessObject As BusinessLayer In Me.GetListOfNavigateBOs()
                BusinessObject.Navigate(Direction)
            Next
        End Sub

#End Region

#Region " IContainerControl Implementation "

        ''' <summary>
        ''' Registers an object to be initialized when the form loads; an object is kept once.
        ''' </summary>
        Public Sub AddObjectToInitOnLoad(ByVal ObjectToInit As IInitOnFormLoad) Implements IContainerControl.AddObjectToInitOnLoad
            If Not _ObjectsToInitOnLoad.Contains(ObjectToInit) Then _ObjectsToInitOnLoad.Add(ObjectToInit)
        End Sub

#End Region

#Region " Form Load "

        ''' <summary>
        ''' Initializes the registered objects, low InitializationPriority first (equal priorities
        ''' in the order they registered): each gets RaiseParentFormLoadingEvent, then
        ''' InitializeObject. Then raises Load, so that records filled there show in lists that
        ''' are already populated.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            If Not Me.DesignMode Then
                For Each ObjectToInit As IInitOnFormLoad In _ObjectsToInitOnLoad.OrderBy(Function(Item) Item.InitializationPriority).ToArray()
                    ObjectToInit.RaiseParentFormLoadingEvent()
                    ObjectToInit.InitializeObject()
                Next
            End If
            MyBase.OnLoad(e)
        End Sub

#End Region

#Region " Business Object Events "

        Private Sub BusinessObject_EditingStateChanged(ByVal e As EditingStateChangedEventArgs)
            RaiseEvent FormEditingStateChanged(e)
        End Sub

        Private Sub BusinessObject_Navigated(ByVal e As NavigatedEventArgs)
            RaiseEvent FormNavigated(e)
        End Sub

#End Region

#Region " BusinessObjectList "

        ''' <summary>
        ''' The form's business objects; the form listens to each one while it is in the list.
        ''' </summary>
        Private Class BusinessObjectList
            Inherits Collection(Of BusinessLayer)

            Private ReadOnly _Form As BaseForm

            Public Sub New(ByVal Form As BaseForm)
                _Form = Form
            End Sub

            Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As BusinessLayer)
                MyBase.InsertItem(index, item)
                Attach(item)
            End Sub

            Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As BusinessLayer)
                Detach(Me.Item(index))
                MyBase.SetItem(index, item)
                Attach(item)
            End Sub

            Protected Overrides Sub RemoveItem(ByVal index As Integer)
                Detach(Me.Item(index))
                MyBase.RemoveItem(index)
            End Sub

            Protected Overrides Sub ClearItems()
                For Each BusinessObject As BusinessLayer In Me
                    Detach(BusinessObject)
                Next
                MyBase.ClearItems()
            End Sub

            Private Sub Attach(ByVal BusinessObject As BusinessLayer)
                AddHandler BusinessObject.EditingStateChanged, AddressOf _Form.BusinessObject_EditingStateChanged
                AddHandler BusinessObject.Navigated, AddressOf _Form.BusinessObject_Navigated
            End Sub

            Private Sub Detach(ByVal BusinessObject As BusinessLayer)
                RemoveHandler BusinessObject.EditingStateChanged, AddressOf _Form.BusinessObject_EditingStateChanged
                RemoveHandler BusinessObject.Navigated, AddressOf _Form.BusinessObject_Navigated
            End Sub
        End Class

#End Region

    End Class

End Namespace
