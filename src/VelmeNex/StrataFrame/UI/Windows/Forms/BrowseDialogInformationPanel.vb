Imports VelmeNex.StrataFrame.Business

Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' The base of a panel that a browse dialog shows beside its results; it is told each time
    ''' the selected row changes, with the dialog's business object on that row.
    ''' </summary>
    Public Class BrowseDialogInformationPanel
        Inherits System.Windows.Forms.UserControl

#Region " Events "

        ''' <summary>
        ''' Raised when the selected row of the browse results changes.
        ''' </summary>
        Public Event RowChanged(ByVal e As BrowseDialogRowChangedEventArgs)

#End Region

#Region " Properties "

        ''' <summary>
        ''' The business object that holds the browse results.
        ''' </summary>
        <System.ComponentModel.Browsable(False), _
         System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public Property BusinessObject() As BusinessLayer

#End Region

#Region " Methods "

        Public Sub RaiseRowChangedEvent(ByVal e As BrowseDialogRowChangedEventArgs)
            RaiseEvent RowChanged(e)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Carries the business object positioned on the newly selected row.
    ''' </summary>
    Public Class BrowseDialogRowChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property BusinessObject() As BusinessLayer

        Public Sub New(ByVal BusinessObject As BusinessLayer)
            Me.BusinessObject = BusinessObject
        End Sub

    End Class

End Namespace
