Namespace Global.VelmeNex.StrataFrame.UI

    ''' <summary>
    ''' A fixed item placed first in a populated list, such as "(All)" or "(None)".
    ''' </summary>
    Public Class TopMostListItem

#Region " Properties "

        ''' <summary>
        ''' The text shown for the item.
        ''' </summary>
        Public Property Display() As String = ""

        ''' <summary>
        ''' The item's value as text; it is cast per the list's ValueMemberDataType.
        ''' </summary>
        Public Property Value() As String = ""

        ''' <summary>
        ''' True when both the display and the value are blank, meaning no top-most item.
        ''' </summary>
        Public ReadOnly Property IsEmpty() As Boolean
            Get
                Return Me.Display.Length = 0 AndAlso Me.Value.Length = 0
            End Get
        End Property

#End Region

#Region " Constructors "

        Public Sub New(ByVal Display As String, ByVal Value As String)
            Me.Display = Display
            Me.Value = Value
        End Sub

#End Region

    End Class

End Namespace
