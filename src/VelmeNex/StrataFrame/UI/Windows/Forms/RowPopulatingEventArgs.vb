Imports VelmeNex.StrataFrame.Business

Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' Raised for each record put into the browse results: handlers read the business object
    ''' on that record, fill the Explicit columns' values and may pick an image.
    ''' </summary>
    Public Class RowPopulatingEventArgs
        Inherits EventArgs

#Region " Properties "

        ''' <summary>
        ''' The list item being made, when the list has one.
        ''' </summary>
        Public ReadOnly Property ListItem() As Object

        ''' <summary>
        ''' One value per Explicit column, found by column index.
        ''' </summary>
        Public ReadOnly Property Values() As UI.ListViewPopulationColumnValueCollection

        ''' <summary>
        ''' The business object positioned on the record.
        ''' </summary>
        Public ReadOnly Property BusinessObject() As BusinessLayer

        ''' <summary>
        ''' The index of the row's image in the results image list; -1 for none.
        ''' </summary>
        Public Property ImageIndex() As Integer = -1

#End Region

#Region " Constructors "

        Public Sub New(ByVal ListItem As Object, ByVal Values As UI.ListViewPopulationColumnValueCollection, ByVal BusinessObject As BusinessLayer)
            Me.ListItem = ListItem
            Me.Values = Values
            Me.BusinessObject = BusinessObject
        End Sub

#End Region

    End Class

End Namespace
