' Lets the user choose which search fields are shown and in what order, using a checked list whose
' rows line up with a parallel list of field names. LoadSelectionFields fills the list and a
' working copy from the current fields. It also remembers the original collection that every later
' rebuild clones from. Each check change or move rebuilds AdjustedSearchFields from the list,
' putting checked fields first and unchecked ones after, each group in list order. A rebuild or
' reset needs a non-null OriginalFields to have been loaded at least once.
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors.Controls
Imports VelmeNex.StrataFrame
Imports VelmeNex.StrataFrame.Extensibility

<HideFromExtensibility()> _
<System.ComponentModel.ToolboxItem(False)> _
Public Class BrowseDialogFieldSelection
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Replaced only when LoadSelectionFields gets a non-null collection; rebuilds look fields up
    ''' here by name, so only Visible differs from these items.
    ''' </summary>
    Dim _OriginalSearchFields As SearchFieldCollection
    Dim _AdjustedSearchFields As New SearchFieldCollection
    ''' <summary>
    ''' Field names in the same order as the rows of lstFields, so row i shows the field named at
    ''' index i; rebuilds depend on this to map rows back to fields.
    ''' </summary>
    Dim _FieldNames As New List(Of String)

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property AdjustedSearchFields() As SearchFieldCollection
        Get
            Return _AdjustedSearchFields
        End Get
    End Property
    ''' <summary>
    ''' The form that holds the selection; the window's designer sets it.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property ParentContainer() As IContainerControl
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub LoadSelectionFields(ByVal OriginalFields As SearchFieldCollection, ByVal CurrentFields As SearchFieldCollection)
        ' Passing Nothing keeps the previously loaded originals, which is how the reset button
        ' reloads without losing them.
        If OriginalFields IsNot Nothing Then _OriginalSearchFields = OriginalFields
        lstFields.BeginUpdate()
        ' The working copy holds clones of the CurrentFields items, so later rebuilds do not
        ' change the caller's items.
        SetAdjustedFields(CurrentFields)
        _FieldNames.Clear()
        lstFields.Items.Clear()
        For Each field As SearchFieldItem In CurrentFields
            Dim state As CheckState
            If field.Visible Then
                state = CheckState.Checked
            Else
                state = CheckState.Unchecked
            End If
            ' Colons are removed only from the displayed label; the field name is kept separately
            ' in _FieldNames.
            lstFields.Items.Add(field.FieldLabelText.Replace(":", ""), state)
            _FieldNames.Add(field.FieldName)
        Next

        SetButtonStates()
        lstFields.EndUpdate()
    End Sub

    Private Sub lstFields_ItemCheck(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ItemCheckEventArgs) Handles lstFields.ItemCheck
        RebuildAdjustedSearchFields()
    End Sub
    Private Sub lstFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFields.SelectedIndexChanged
        SetButtonStates()
    End Sub
    Private Sub cmdMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveUp.Click
        MoveListItem(True)
    End Sub
    Private Sub cmdMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveDown.Click
        MoveListItem(False)
    End Sub

    Private Sub SetAdjustedFields(ByVal AdjustedFields As SearchFieldCollection)
        _AdjustedSearchFields.Clear()
        For Each field As SearchFieldItem In AdjustedFields
            _AdjustedSearchFields.Add(field.Clone)
        Next
    End Sub
    ''' <summary>
    ''' Copies the rows into a new collection, removes the selected row and reinserts it one place
    ''' up or down, and does the same in _FieldNames to keep both aligned. For example, moving index
    ''' 2 up reinserts it at 1. Index -1 or a move past either end would be out of range, so this
    ''' relies on SetButtonStates disabling the buttons in those cases.
    ''' </summary>
    Private Sub MoveListItem(ByVal MoveUp As Boolean)
        Dim SourceIndex As Integer = Me.lstFields.SelectedIndex
        Dim MovingItem As CheckedListBoxItem
        Dim direction As Integer = -1
        Dim NewList As New CheckedListBoxItemCollection
        Dim FieldName As String = ""

        If MoveUp = True Then
            direction = -1
        Else
            direction = 1
        End If

        lstFields.BeginUpdate()
        For Each item As CheckedListBoxItem In lstFields.Items
            NewList.Add(item.Value, item.CheckState, item.Enabled)
        Next
        MovingItem = NewList(SourceIndex)
        ' Remove and reinsert the item.
        NewList.Remove(MovingItem)
        FieldName = _FieldNames(SourceIndex)
        _FieldNames.Remove(FieldName)
        NewList.Insert(SourceIndex + direction, MovingItem)
        _FieldNames.Insert(SourceIndex + direction, FieldName)

        lstFields.Items.Clear()
        For Each item As CheckedListBoxItem In NewList
            lstFields.Items.Add(item.Value, item.CheckState, item.Enabled)
        Next

        ' Reselecting the moved row lets repeated clicks keep moving the same field and gives
        ' SetButtonStates the new position.
        lstFields.SelectedIndex = SourceIndex + direction
        RebuildAdjustedSearchFields()
        lstFields.EndUpdate()
        SetButtonStates()
    End Sub
    ''' <summary>
    ''' Pass 0 adds the checked rows and pass 1 the unchecked ones, each in list order. For example,
    ''' rows A checked, B unchecked, C checked give A, C, B.
    ''' </summary>
    Friend Sub RebuildAdjustedSearchFields()
        Dim i As Integer = 0
        Dim Pass As Integer = 0

        _AdjustedSearchFields.Clear()
        For Pass = 0 To 1
            'first event cycle capture visible fields
            'Second event cycle capture hidden fields.
            For i = 0 To _FieldNames.Count - 1
                Dim item As CheckedListBoxItem = lstFields.Items(i)
                ' Each clone comes from the original item, so settings other than Visible are
                ' reset to their original values.
                Dim sfi As SearchFieldItem = _OriginalSearchFields.Item(_FieldNames(i))
                Dim asfi As SearchFieldItem = sfi.Clone
                asfi.Visible = (item.CheckState = CheckState.Checked)
                If (Pass = 0 AndAlso asfi.Visible = True) _
                 OrElse (Pass = 1 AndAlso asfi.Visible = False) Then
                    _AdjustedSearchFields.Add(asfi)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Up is disabled on the first row, Down on the last, and both when nothing is selected; a
    ''' single-row list disables both.
    ''' </summary>
    Private Sub SetButtonStates()
        If Me.lstFields.SelectedIndex >= 0 Then
            If Me.lstFields.SelectedIndex = 0 Then
                Me.cmdMoveUp.Enabled = False
            Else
                Me.cmdMoveUp.Enabled = True
            End If
            If Me.lstFields.SelectedIndex = Me.lstFields.Items.Count - 1 Then
                Me.cmdMoveDown.Enabled = False
            Else
                Me.cmdMoveDown.Enabled = True
            End If
        Else
            Me.cmdMoveUp.Enabled = False
            Me.cmdMoveDown.Enabled = False
        End If
    End Sub

    Private Sub cmdResetFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResetFields.Click
        ' Reloading the originals restores their order and visibility and discards the user's
        ' changes.
        LoadSelectionFields(Nothing, _OriginalSearchFields)
    End Sub
End Class
