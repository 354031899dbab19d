' Paints a detail window in colours taken from the active DevExpress skin, keeping the base
' window's own drawing. The window owns one UserLookAndFeel, held in a field created with the
' window. A StyleChanged handler on it invalidates the window, which runs OnPaint again. OnPaint
' decides whether a skin applies and, if so, picks the skin name from this window's look and feel
' or from the global default. It then swaps the skin colours into the inherited gradient and
' border fields for one base paint call, and puts the saved colours back afterwards.
Imports System.Drawing
Imports System.Windows.Forms
Imports VelmeNex.StrataFrame.UI.Windows.Forms
Imports DevExpress.LookAndFeel

''' -----------------------------------------------------------------------------
''' Project	 : VelmeNex StrataFrame Inherited UI
''' Class	 : UI.Windows.Forms.DevExpress.ThemedDetailWindow
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' The ThemedDetailWindow class offers the ability to theme Details.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class ThemedDetailWindow
    Inherits VelmeNex.StrataFrame.UI.Windows.Forms.ThemedDetailWindow
    Implements ISupportLookAndFeel

   #Region "Data Members"
   'Dev Ex Look and feel for the User 
    Private _LookandFeel As New UserLookAndFeel(Me)

#End Region

    Public Sub New()
        MyBase.New()
        ' The handler is attached here, after the base constructor has run. Without it, a style or
        ' skin switch would not repaint the window until something else invalidated it.
        Me.AddHandlers()
    End Sub

    Public ReadOnly Property IgnoreChildren() As Boolean Implements ISupportLookAndFeel.IgnoreChildren
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property LookAndFeel() As UserLookAndFeel Implements ISupportLookAndFeel.LookAndFeel
        Get
            Return Me._LookandFeel
        End Get
    End Property

    Private Sub HandleStyleChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Invalidate queues a repaint. That repaint runs OnPaint below, which reads the active
        ' skin name again, so the colours follow the new style.
        Me.Invalidate()
    End Sub

    Private Sub AddHandlers()
        AddHandler _LookandFeel.StyleChanged, New EventHandler(AddressOf Me.HandleStyleChanged)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Overrides the OnPaint for the user control to change the borders.
    ''' </summary>
    ''' <param name="e">PaintEventArgs</param>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        ' Stays empty unless the skin branch picks a name, and it is read only on that branch.
        Dim skinName As String = ""

        ' Records whether the three colour fields were overwritten, so that they are restored
        ' after the base paint.
        Dim changeProperty As Boolean = False

        Dim origPrimary As Color
        Dim origSecondary As Color
        Dim origBorder As Color

        ' Check for old theme look
        If (Not Me._LookandFeel.UseWindowsXPTheme) AndAlso (Me._LookandFeel.UseDefaultLookAndFeel OrElse Me._LookandFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin) Then
            ' When this window defers to the default look and feel, the default itself must also
            ' be a skin with the XP theme off. Otherwise the base paints with the window's own
            ' colours and the method returns before any field is touched.
            If Me._LookandFeel.UseDefaultLookAndFeel Then
                If Not (Not DevExpress.LookAndFeel.UserLookAndFeel.Default.UseWindowsXPTheme AndAlso DevExpress.LookAndFeel.UserLookAndFeel.Default.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin) Then
                    MyBase.OnPaint(e)
                    Return
                End If
            End If

            ' Saves the current colours, because the skin colours set below are meant to last for
            ' a single base paint call only.
            origPrimary = Me._PrimaryGradient
            origSecondary = Me._SecondaryGradient
            origBorder = Me._BorderColor

            changeProperty = True

            ' The skin name comes from the global default look and feel when this window defers to
            ' it, and from this window's own look and feel otherwise.
            If Me._LookandFeel.UseDefaultLookAndFeel Then
                skinName = DevExpress.LookAndFeel.UserLookAndFeel.Default.ActiveSkinName
            Else
                skinName = Me._LookandFeel.ActiveSkinName
            End If

            ' The order matters, because SetBorderColor copies _PrimaryGradient and so must run
            ' after SetPrimaryGradient. For example, skin "Coffee" with no serialized colours
            ' gives a primary of (148,128,75), a secondary of (196,188,166) and a border of
            ' (148,128,75).
            Me.SetPrimaryGradient(skinName)
            Me.SetSecondaryGradient(skinName)
            Me.SetBorderColor(skinName)

        End If

        ' The base paint uses whatever the fields hold at this point: the skin colours on the skin
        ' path, and the window's own colours otherwise.
        MyBase.OnPaint(e)

        ' Restoring the saved values keeps the skin colours from staying in the fields between
        ' paints. As a result, the ShouldSerialize checks on the next paint see the window's own
        ' values again.
        If changeProperty Then
            Me._PrimaryGradient = origPrimary
            Me._SecondaryGradient = origSecondary
            Me._BorderColor = origBorder
        End If
    End Sub

    Private Sub SetPrimaryGradient(ByVal StyleName As String)
        ' A serialized primary gradient takes precedence over the skin, and the method leaves the
        ' field unchanged.
        If Me.ShouldSerializePrimaryGradient Then
            Exit Sub
        End If

        ' Names are matched ordinally and ignoring case, so "coffee" matches "Coffee". A name that
        ' is not in the list leaves the field as it is. Each value gives red, green and blue
        ' components with full opacity.
        If StyleName.Equals("Caramel", StringComparison.OrdinalIgnoreCase) Then
            Me._PrimaryGradient = Color.FromArgb(180, 146, 73)
        ElseIf StyleName.Equals("Money Twins", StringComparison.OrdinalIgnoreCase) Then
            Me._PrimaryGradient = Color.FromArgb(52, 108, 198)
        ElseIf StyleName.Equals("Lilian", StringComparison.OrdinalIgnoreCase) Then
            Me._PrimaryGradient = Color.FromArgb(122, 150, 223)
        ElseIf StyleName.Equals("The Asphalt World", StringComparison.OrdinalIgnoreCase) Then
            Me._PrimaryGradient = Color.FromArgb(13, 130, 192)
        ElseIf StyleName.Equals("iMaginary", StringComparison.OrdinalIgnoreCase) Then
            Me._PrimaryGradient = Color.FromArgb(95, 182, 245)
        ElseIf StyleName.Equals("Coffee", StringComparison.OrdinalIgnoreCase) Then
            Me._PrimaryGradient = Color.FromArgb(148, 128, 75)
        ElseIf StyleName.Equals("Liquid Sky", StringComparison.OrdinalIgnoreCase) Then
            Me._PrimaryGradient = Color.FromArgb(135, 182, 236)
        ElseIf StyleName.Equals("London Liquid Sky", StringComparison.OrdinalIgnoreCase) Then
            Me._PrimaryGradient = Color.FromArgb(167, 181, 201)
        ElseIf StyleName.Equals("Glass Oceans", StringComparison.OrdinalIgnoreCase) Then
            Me._PrimaryGradient = Color.FromArgb(106, 207, 255)
        ElseIf StyleName.Equals("Stardust", StringComparison.OrdinalIgnoreCase) Then
            Me._PrimaryGradient = Color.FromArgb(66, 86, 145)
        End If
    End Sub

    Private Sub SetSecondaryGradient(ByVal StyleName As String)
        ' Follows the same rule as the primary gradient: a serialized secondary gradient is left
        ' alone.
        If Me.ShouldSerializeSecondaryGradient Then
            Exit Sub
        End If

        If StyleName.Equals("Caramel", StringComparison.OrdinalIgnoreCase) Then
            Me._SecondaryGradient = Color.FromArgb(219, 202, 168)
        ElseIf StyleName.Equals("Money Twins", StringComparison.OrdinalIgnoreCase) Then
            Me._SecondaryGradient = Color.FromArgb(153, 182, 234)
        ElseIf StyleName.Equals("Lilian", StringComparison.OrdinalIgnoreCase) Then
            Me._SecondaryGradient = Color.FromArgb(223, 226, 237)
        ElseIf StyleName.Equals("The Asphalt World", StringComparison.OrdinalIgnoreCase) Then
            Me._SecondaryGradient = Color.FromArgb(209, 237, 252)
        ElseIf StyleName.Equals("iMaginary", StringComparison.OrdinalIgnoreCase) Then
            Me._SecondaryGradient = Color.FromArgb(230, 241, 252)
        ElseIf StyleName.Equals("Coffee", StringComparison.OrdinalIgnoreCase) Then
            Me._SecondaryGradient = Color.FromArgb(196, 188, 166)
        ElseIf StyleName.Equals("Liquid Sky", StringComparison.OrdinalIgnoreCase) Then
            Me._SecondaryGradient = Color.FromArgb(219, 244, 255)
        ElseIf StyleName.Equals("London Liquid Sky", StringComparison.OrdinalIgnoreCase) Then
            Me._SecondaryGradient = Color.FromArgb(220, 225, 233)
        ElseIf StyleName.Equals("Glass Oceans", StringComparison.OrdinalIgnoreCase) Then
            Me._SecondaryGradient = Color.FromArgb(21, 161, 244)
        ElseIf StyleName.Equals("Stardust", StringComparison.OrdinalIgnoreCase) Then
            Me._SecondaryGradient = Color.FromArgb(154, 170, 212)
        End If
    End Sub

    Private Sub SetBorderColor(ByVal StyleName As String)
        ' Unless the border colour is serialized, it copies _PrimaryGradient as it stands now.
        ' That may be the skin colour, the window's own serialized primary, or the old value when
        ' the skin name is not in the list.
        If Me.ShouldSerializeBorderColor Then
            Exit Sub
        End If

        ' match changes
        Me._BorderColor = Me._PrimaryGradient
    End Sub
End Class
