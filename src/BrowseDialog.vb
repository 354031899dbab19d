Imports VelmeNex.StrataFrame.Business
Imports VelmeNex.StrataFrame.UI


''' <summary>
''' Generates a modal dialog with a browse inside
''' </summary>
Public Class BrowseDialog
    Inherits VelmeNex.StrataFrame.UI.Windows.Forms.BrowseDialog

#Region " Declarations "

    Private _BrowseResultsImageList As DevExpress.Utils.ImageCollection = Nothing

    Private _ImageColumnWidth As Integer = 24

#End Region

#Region " Constructors "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyBase.New(Container)
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' DefaultValue(24) must match the initializer of _ImageColumnWidth, or the designer will treat
    ''' the default as a changed value.
    ''' </summary>
    <System.ComponentModel.Category("StrataFrame: Form Layout"), _
     System.ComponentModel.Description("The width of the image column.  The image column is only created when the BrowseResultsImageList has been set to an image collection."), _
     System.ComponentModel.DefaultValue(24)> _
     Public Property ImageColumnWidth() As Integer
        Get
            Return _ImageColumnWidth
        End Get
        Set(ByVal value As Integer)
            _ImageColumnWidth = value
        End Set
    End Property

#End Region

    <System.ComponentModel.Description("The image list used for the browse results in the dialog window."), _
    System.ComponentModel.Category("StrataFrame: Form Layout")> _
    Public Property BrowseResultsImageList() As DevExpress.Utils.ImageCollection
        Get
            Return _BrowseResultsImageList
        End Get
        Set(ByVal value As DevExpress.Utils.ImageCollection)
            _BrowseResultsImageList = value
        End Set
    End Property

#Region " Base Class Overrides "

    Protected Overrides Function IsInheritedBrowseDialog() As Boolean
        ' IsSubclassOf is False for BrowseDialog itself, so only derived types report True.
        Return Me.GetType.IsSubclassOf(GetType(BrowseDialog))
    End Function

    ''' <summary>
    ''' Shows the dialog.  The business objects primary key is populated with the resulting selection
    ''' from the dialog.  Resulting value can be checked with the TransactionResult value
    ''' on the business object.  If this is set to true, the PrimaryKey has the selection.  If it is false or
    ''' Invalid Primary Key has not been selected.
    ''' </summary>
    ''' <returns>DialogResult</returns>
    Public Overrides Function ShowDialog(PopulateOnShow As Boolean) As System.Windows.Forms.DialogResult
        'Create the dialog window and display it.
        Dim DialogResult As System.Windows.Forms.DialogResult
        Dim diagDialog As New BrowseDialogWindow(Me, PopulateOnShow)
        AddHandlers(diagDialog)
        DialogResult = diagDialog.ShowDialog
        ' For any result other than OK, the business object is left as it was.
        If DialogResult = System.Windows.Forms.DialogResult.OK Then
            'Selected, populate the business object
            If diagDialog.SelectedPrimaryKey Is Nothing Then
                _BusinessObject.Navigate(BusinessNavigationDirection.None)
            Else
                _BusinessObject.NavigateToPrimaryKey(CType(diagDialog.SelectedPrimaryKey, PrimaryKeyValue).GetValues)
            End If
        End If
        ' The handler is detached before Close and Dispose so the disposed window keeps no
        ' reference back to this component.
        RemoveHandlers(diagDialog)
        diagDialog.Close()
        diagDialog.Dispose()

        ' DialogResult is a value copied before disposal, so returning it after Dispose is valid.
        Return DialogResult
    End Function

#End Region

    ''' <summary>
    ''' The designer finds ShouldSerialize and Reset methods by name, so these names must track the
    ''' property name even though the methods are private.
    ''' </summary>
    Private Function ShouldSerializeBrowseResultsImageList() As Boolean
        Return (Not _BrowseResultsImageList Is Nothing)
    End Function

    Private Sub ResetBrowseResultsImageList()
        _BrowseResultsImageList = Nothing
    End Sub

#Region " Events "
    Private Sub HandleRowPopulating(e As RowPopulatingEventArgs)
        'Just pass it through
        Me.RaiseRowPopulatingEvent(e)
    End Sub

    Private Sub AddHandlers(DialogForm As BrowseDialogWindow)
        AddHandler DialogForm.RowPopulating, AddressOf HandleRowPopulating
    End Sub

    Private Sub RemoveHandlers(DialogForm As BrowseDialogWindow)
        RemoveHandler DialogForm.RowPopulating, AddressOf HandleRowPopulating
    End Sub

#End Region

End Class
