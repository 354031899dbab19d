Imports VelmeNex.StrataFrame.Business

Namespace Global.VelmeNex.StrataFrame.UI

    ''' <summary>
    ''' Raised by an EnhancedList for each row it populates; the business object is positioned on
    ''' the row's record. Handlers fill the Immediate columns' Values and may put the row in a
    ''' group, give it an appearance or an image.
    ''' </summary>
    Public Class EnhancedRowPopulatingEventArgs
        Inherits EventArgs

#Region " Properties "

        ''' <summary>
        ''' The row's value (its ValueMember field).
        ''' </summary>
        Public ReadOnly Property Value() As Object

        ''' <summary>
        ''' The slots of the event-filled columns.
        ''' </summary>
        Public ReadOnly Property Values() As ListViewPopulationColumnValueCollection

        ''' <summary>
        ''' The business object, on the row's record.
        ''' </summary>
        Public ReadOnly Property BusinessObject() As BusinessLayer

        ''' <summary>
        ''' When True and GroupHeaderText is not blank, the row is shown under that group.
        ''' </summary>
        Public Property UseGroup() As Boolean = False
        Public Property GroupHeaderText() As String = ""

        ''' <summary>
        ''' When True, the row is drawn with RowAppearance.
        ''' </summary>
        Public Property UseRowAppearance() As Boolean = False
        Public Property RowAppearance() As DevExpress.Utils.AppearanceObjectEx = New DevExpress.Utils.AppearanceObjectEx

        ''' <summary>
        ''' Which image of the list's ListImageCollection the row shows: by ImageKey (the image's
        ''' Tag) or by ImageIndex.
        ''' </summary>
        Public Property ImageKeyOrIndex() As ListViewImageKeyOrIndex = ListViewImageKeyOrIndex.None
        Public Property ImageKey() As String = ""
        Public Property ImageIndex() As Integer = -1

#End Region

#Region " Constructors "

        Public Sub New(ByVal Value As Object, ByVal Values As ListViewPopulationColumnValueCollection, ByVal BusinessObject As BusinessLayer)
            Me._Value = Value
            Me._Values = Values
            Me._BusinessObject = BusinessObject
        End Sub

#End Region

    End Class

End Namespace
