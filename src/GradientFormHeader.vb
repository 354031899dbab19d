Imports DevExpress.LookAndFeel

''' <summary>
''' A form header control that fits in with the DevExpress skinning architecture.
''' </summary>
Public Class GradientFormHeader
    Inherits UI.Windows.Forms.GradientFormHeader
    Implements ISupportLookAndFeel

    ''' <summary>
    ''' The control owns its own look-and-feel object. OnPaint reads it to decide whether skin
    ''' colours replace the designer values.
    ''' </summary>
    Private _LookandFeel As New UserLookAndFeel(Me)

    ''' <summary>
    ''' Returns True to indicate that control size and styling should not be effected by the container.
    ''' </summary>
    Public ReadOnly Property IgnoreChildren() As Boolean Implements ISupportLookAndFeel.IgnoreChildren
        Get
            ' Returning True keeps the container's look-and-feel settings from being pushed down
            ' onto this header.
            Return True
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        ' Both constructors must hook StyleChanged. Otherwise a control built through either path
        ' would not repaint when its skin changes.
        AddHandlers()
    End Sub

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyBase.New(Container)
        AddHandlers()
    End Sub

    ''' <summary>
    ''' The object to use for accessing DevExpress skinning information.
    ''' </summary>
    ''' <returns>The object to use for accessing DevExpress skinning information.</returns>
    Public ReadOnly Property LookAndFeel() As DevExpress.LookAndFeel.UserLookAndFeel Implements ISupportLookAndFeel.LookAndFeel
        Get
            Return _LookandFeel
        End Get
    End Property

    ''' <summary>
    ''' Skin values are written into the base fields only for the length of one base paint, then the
    ''' designer values are put back. Without the restore, the skin colours would stay in the fields
    ''' and could be taken for designer values and serialized.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim StyleName As String = ""
        Dim DefaultsSet As Boolean = False
        Dim PrimaryGradientTemp As Color
        Dim SecondaryGradientTemp As Color
        Dim TitleColorTemp As Color
        Dim LineColorTemp As Color
        Dim GradientDirectionTemp As System.Drawing.Drawing2D.LinearGradientMode
        Dim ShadowTemp As Boolean

        ' Skin colours apply only when the XP theme is off and the control either follows the
        ' global look and feel or is itself set to the Skin style. Any other combination paints
        ' with the designer values unchanged.
        If _LookandFeel.UseWindowsXPTheme = False AndAlso (_LookandFeel.UseDefaultLookAndFeel = True OrElse _LookandFeel.Style = LookAndFeelStyle.Skin) Then

            ' Following the global look and feel is not enough on its own. The global setting must
            ' itself be a non-XP skin, or the base paints with its own values.
            If _LookandFeel.UseDefaultLookAndFeel = True Then
                'If the style is default and the global look and feel is not a skin, then
                'the user hasn't chosen one at all.
                If DevExpress.LookAndFeel.UserLookAndFeel.Default.UseWindowsXPTheme = True OrElse DevExpress.LookAndFeel.UserLookAndFeel.Default.Style <> LookAndFeelStyle.Skin Then
                    MyBase.OnPaint(e)
                    Return
                End If
            End If

            ' The snapshot must be taken before any Set call below, because those calls overwrite
            ' these same fields.
            PrimaryGradientTemp = _PrimaryGradient
            SecondaryGradientTemp = _SecondaryGradient
            TitleColorTemp = _TitleColor
            LineColorTemp = _LineColor
            GradientDirectionTemp = _GradientDirection
            ShadowTemp = _Shadow

            ' Marks that the fields are about to be overwritten, so the restore after painting
            ' runs only on this path.
            DefaultsSet = True

            ' The skin name comes from the global default when this control follows it, otherwise
            ' from its own setting.
            If _LookandFeel.UseDefaultLookAndFeel = True Then
                StyleName = DevExpress.LookAndFeel.UserLookAndFeel.Default.ActiveSkinName
            Else
                StyleName = _LookandFeel.ActiveSkinName
            End If

            ' A skin name matching none of the listed skins leaves every field as it was. In that
            ' case the header paints with the designer values.
            SetPrimaryGradient(StyleName)
            SetSecondaryGradient(StyleName)
            SetTitleColor(StyleName)
            SetLineColor(StyleName)
            SetGradientDirection(StyleName)
            SetShadow(StyleName)

        End If

        'Allow the base class to do the actual painting
        MyBase.OnPaint(e)

        'Restore the designer defaults for the designer.
        If DefaultsSet = True Then
            _PrimaryGradient = PrimaryGradientTemp
            _SecondaryGradient = SecondaryGradientTemp
            _TitleColor = TitleColorTemp
            _LineColor = LineColorTemp
            _GradientDirection = GradientDirectionTemp
            _Shadow = ShadowTemp
        End If

    End Sub

    ''' <summary>
    ''' Sets the value of GradientDirection to a value borrowed from the current skin unless a value
    ''' was specified in the property. This functionality preserves the designer value if the 
    ''' user opts to serialize it at assignment.
    ''' </summary>
    ''' <param name="StyleName">The name of the style for which to set the gradient direction.</param>
    Private Sub SetGradientDirection(ByVal StyleName As String)

        ' A True result keeps the current direction as the designer set it. No skin value is
        ' applied.
        If ShouldSerializeGradientDirection() Then
            Return
        End If

        ' Skin names are matched ordinally and case-insensitively, so "caramel" and "Caramel" take
        ' the same branch.
        If StyleName.Equals("Caramel", StringComparison.OrdinalIgnoreCase) Then
            _GradientDirection = Drawing2D.LinearGradientMode.ForwardDiagonal
        ElseIf StyleName.Equals("Money Twins", StringComparison.OrdinalIgnoreCase) Then
            _GradientDirection = Drawing2D.LinearGradientMode.ForwardDiagonal
        ElseIf StyleName.Equals("Lilian", StringComparison.OrdinalIgnoreCase) Then
            _GradientDirection = Drawing2D.LinearGradientMode.ForwardDiagonal
        ElseIf StyleName.Equals("The Asphalt World", StringComparison.OrdinalIgnoreCase) Then
            _GradientDirection = Drawing2D.LinearGradientMode.ForwardDiagonal
        ElseIf StyleName.Equals("iMaginary", StringComparison.OrdinalIgnoreCase) Then
            _GradientDirection = Drawing2D.LinearGradientMode.Vertical
        ElseIf StyleName.Equals("Coffee", StringComparison.OrdinalIgnoreCase) Then
            _GradientDirection = Drawing2D.LinearGradientMode.ForwardDiagonal
        ElseIf StyleName.Equals("Liquid Sky", StringComparison.OrdinalIgnoreCase) Then
            _GradientDirection = Drawing2D.LinearGradientMode.Vertical
        ElseIf StyleName.Equals("London Liquid Sky", StringComparison.OrdinalIgnoreCase) Then
            _GradientDirection = Drawing2D.LinearGradientMode.Vertical
        ElseIf StyleName.Equals("Glass Oceans", StringComparison.OrdinalIgnoreCase) Then
            _GradientDirection = Drawing2D.LinearGradientMode.Vertical
        ElseIf StyleName.Equals("Stardust", StringComparison.OrdinalIgnoreCase) Then
            _GradientDirection = Drawing2D.LinearGradientMode.Vertical
        End If

    End Sub

    ''' <summary>
    ''' Sets the value of Shadow to a value borrowed from the current skin when the shadow is enabled.
    ''' </summary>
    ''' <param name="StyleName">The name of the style for which to set the shadow.</param>
    Private Sub SetShadow(ByVal StyleName As String)

        ' Unlike the other Set methods, this one ignores serialization state. It acts only while
        ' the shadow is on, so a skin can turn the shadow off but never on. For example, Shadow
        ' True with "iMaginary" paints without a shadow, while Shadow False stays False for every
        ' skin.
        If Not _Shadow Then
            Return
        End If

        If StyleName.Equals("Caramel", StringComparison.OrdinalIgnoreCase) Then
            _Shadow = True
        ElseIf StyleName.Equals("Money Twins", StringComparison.OrdinalIgnoreCase) Then
            _Shadow = True
        ElseIf StyleName.Equals("Lilian", StringComparison.OrdinalIgnoreCase) Then
            _Shadow = True
        ElseIf StyleName.Equals("The Asphalt World", StringComparison.OrdinalIgnoreCase) Then
            _Shadow = True
        ElseIf StyleName.Equals("iMaginary", StringComparison.OrdinalIgnoreCase) Then
            _Shadow = False
        ElseIf StyleName.Equals("Coffee", StringComparison.OrdinalIgnoreCase) Then
            _Shadow = True
        ElseIf StyleName.Equals("Liquid Sky", StringComparison.OrdinalIgnoreCase) Then
            _Shadow = False
        ElseIf StyleName.Equals("London Liquid Sky", StringComparison.OrdinalIgnoreCase) Then
            _Shadow = False
        ElseIf StyleName.Equals("Glass Oceans", StringComparison.OrdinalIgnoreCase) Then
            _Shadow = True
        ElseIf StyleName.Equals("Stardust", StringComparison.OrdinalIgnoreCase) Then
            _Shadow = True
        End If

    End Sub

    ''' <summary>
    ''' Sets the value of PrimaryGradient to a color borrowed from the current skin unless a color
    ''' was specified in the property value. This functionality preserves the designer color if the 
    ''' user opts to serialize it at assignment.
    ''' </summary>
    ''' <param name="StyleName">The name of the style for which to set the color.</param>
    Private Sub SetPrimaryGradient(ByVal StyleName As String)

        If ShouldSerializePrimaryGradient() Then
            Return
        End If

        ' Skipped when the designer colour is to be serialized. Only the skins listed here replace
        ' the primary gradient colour.
        If StyleName.Equals("Caramel", StringComparison.OrdinalIgnoreCase) Then
            _PrimaryGradient = Color.FromArgb(180, 146, 73)
        ElseIf StyleName.Equals("Money Twins", StringComparison.OrdinalIgnoreCase) Then
            _PrimaryGradient = Color.FromArgb(52, 108, 198)
        ElseIf StyleName.Equals("Lilian", StringComparison.OrdinalIgnoreCase) Then
            _PrimaryGradient = Color.FromArgb(122, 150, 223)
        ElseIf StyleName.Equals("The Asphalt World", StringComparison.OrdinalIgnoreCase) Then
            _PrimaryGradient = Color.FromArgb(13, 130, 192)
        ElseIf StyleName.Equals("iMaginary", StringComparison.OrdinalIgnoreCase) Then
            _PrimaryGradient = Color.FromArgb(95, 182, 245)
        ElseIf StyleName.Equals("Coffee", StringComparison.OrdinalIgnoreCase) Then
            _PrimaryGradient = Color.FromArgb(148, 128, 75)
        ElseIf StyleName.Equals("Liquid Sky", StringComparison.OrdinalIgnoreCase) Then
            _PrimaryGradient = Color.FromArgb(135, 182, 236)
        ElseIf StyleName.Equals("London Liquid Sky", StringComparison.OrdinalIgnoreCase) Then
            _PrimaryGradient = Color.FromArgb(167, 181, 201)
        ElseIf StyleName.Equals("Glass Oceans", StringComparison.OrdinalIgnoreCase) Then
            _PrimaryGradient = Color.FromArgb(106, 207, 255)
        ElseIf StyleName.Equals("Stardust", StringComparison.OrdinalIgnoreCase) Then
            _PrimaryGradient = Color.FromArgb(66, 86, 145)
        End If

    End Sub

    ''' <summary>
    ''' Sets the value of SecondaryGradient to a color borrowed from the current skin unless a color
    ''' was specified in the property value. This functionality preserves the designer color if the 
    ''' user opts to serialize it at assignment.
    ''' </summary>
    ''' <param name="StyleName">The name of the style for which to set the color.</param>
    Private Sub SetSecondaryGradient(ByVal StyleName As String)

        If ShouldSerializeSecondaryGradient() Then
            Return
        End If

        ' Each skin's secondary colour pairs with its primary colour above to form the gradient.
        If StyleName.Equals("Caramel", StringComparison.OrdinalIgnoreCase) Then
            _SecondaryGradient = Color.FromArgb(219, 202, 168)
        ElseIf StyleName.Equals("Money Twins", StringComparison.OrdinalIgnoreCase) Then
            _SecondaryGradient = Color.FromArgb(153, 182, 234)
        ElseIf StyleName.Equals("Lilian", StringComparison.OrdinalIgnoreCase) Then
            _SecondaryGradient = Color.FromArgb(223, 226, 237)
        ElseIf StyleName.Equals("The Asphalt World", StringComparison.OrdinalIgnoreCase) Then
            _SecondaryGradient = Color.FromArgb(209, 237, 252)
        ElseIf StyleName.Equals("iMaginary", StringComparison.OrdinalIgnoreCase) Then
            _SecondaryGradient = Color.FromArgb(230, 241, 252)
        ElseIf StyleName.Equals("Coffee", StringComparison.OrdinalIgnoreCase) Then
            _SecondaryGradient = Color.FromArgb(196, 188, 166)
        ElseIf StyleName.Equals("Liquid Sky", StringComparison.OrdinalIgnoreCase) Then
            _SecondaryGradient = Color.FromArgb(219, 244, 255)
        ElseIf StyleName.Equals("London Liquid Sky", StringComparison.OrdinalIgnoreCase) Then
            _SecondaryGradient = Color.FromArgb(220, 225, 233)
        ElseIf StyleName.Equals("Glass Oceans", StringComparison.OrdinalIgnoreCase) Then
            _SecondaryGradient = Color.FromArgb(21, 161, 244)
        ElseIf StyleName.Equals("Stardust", StringComparison.OrdinalIgnoreCase) Then
            _SecondaryGradient = Color.FromArgb(154, 170, 212)
        End If

    End Sub

    ''' <summary>
    ''' Sets the value of TitleColor to a color borrowed from the current skin unless a color
    ''' was specified in the property value. This functionality preserves the designer color if the 
    ''' user opts to serialize it at assignment.
    ''' </summary>
    ''' <param name="StyleName">The name of the style for which to set the color.</param>
    Private Sub SetTitleColor(ByVal StyleName As String)

        If ShouldSerializeTitleColor() Then
            Return
        End If


        ' Black is used only for "iMaginary", "Liquid Sky" and "London Liquid Sky". Every other
        ' listed skin gets white.
        If StyleName.Equals("Caramel", StringComparison.OrdinalIgnoreCase) Then
            _TitleColor = Color.White
        ElseIf StyleName.Equals("Money Twins", StringComparison.OrdinalIgnoreCase) Then
            _TitleColor = Color.White
        ElseIf StyleName.Equals("Lilian", StringComparison.OrdinalIgnoreCase) Then
            _TitleColor = Color.White
        ElseIf StyleName.Equals("The Asphalt World", StringComparison.OrdinalIgnoreCase) Then
            _TitleColor = Color.White
        ElseIf StyleName.Equals("iMaginary", StringComparison.OrdinalIgnoreCase) Then
            _TitleColor = Color.Black
        ElseIf StyleName.Equals("Coffee", StringComparison.OrdinalIgnoreCase) Then
            _TitleColor = Color.White
        ElseIf StyleName.Equals("Liquid Sky", StringComparison.OrdinalIgnoreCase) Then
            _TitleColor = Color.Black
        ElseIf StyleName.Equals("London Liquid Sky", StringComparison.OrdinalIgnoreCase) Then
            _TitleColor = Color.Black
        ElseIf StyleName.Equals("Glass Oceans", StringComparison.OrdinalIgnoreCase) Then
            _TitleColor = Color.White
        ElseIf StyleName.Equals("Stardust", StringComparison.OrdinalIgnoreCase) Then
            _TitleColor = Color.White
        End If

    End Sub

    ''' <summary>
    ''' Sets the value of LineColor to a color borrowed from the current skin unless a color
    ''' was specified in the property value. This functionality preserves the designer color if the 
    ''' user opts to serialize it at assignment.
    ''' </summary>
    ''' <param name="StyleName">The name of the style for which to set the color.</param>
    Private Sub SetLineColor(ByVal StyleName As String)

        If ShouldSerializeLineColor() Then
            Return
        End If

        ' For "Caramel", "Money Twins" and "The Asphalt World", the line colour equals that skin's
        ' primary gradient colour.
        If StyleName.Equals("Caramel", StringComparison.OrdinalIgnoreCase) Then
            _LineColor = Color.FromArgb(180, 146, 73)
        ElseIf StyleName.Equals("Money Twins", StringComparison.OrdinalIgnoreCase) Then
            _LineColor = Color.FromArgb(52, 108, 198)
        ElseIf StyleName.Equals("Lilian", StringComparison.OrdinalIgnoreCase) Then
            _LineColor = Color.FromArgb(84, 97, 155)
        ElseIf StyleName.Equals("The Asphalt World", StringComparison.OrdinalIgnoreCase) Then
            _LineColor = Color.FromArgb(13, 130, 192)
        ElseIf StyleName.Equals("iMaginary", StringComparison.OrdinalIgnoreCase) Then
            _LineColor = Color.FromArgb(79, 189, 32)
        ElseIf StyleName.Equals("Coffee", StringComparison.OrdinalIgnoreCase) Then
            _LineColor = Color.FromArgb(117, 101, 30)
        ElseIf StyleName.Equals("Liquid Sky", StringComparison.OrdinalIgnoreCase) Then
            _LineColor = Color.FromArgb(255, 171, 63)
        ElseIf StyleName.Equals("London Liquid Sky", StringComparison.OrdinalIgnoreCase) Then
            _LineColor = Color.FromArgb(255, 171, 63)
        ElseIf StyleName.Equals("Glass Oceans", StringComparison.OrdinalIgnoreCase) Then
            _LineColor = Color.FromArgb(10, 103, 154)
        ElseIf StyleName.Equals("Stardust", StringComparison.OrdinalIgnoreCase) Then
            _LineColor = Color.FromArgb(70, 96, 164)
        End If

    End Sub

    ''' <summary>
    ''' Invalidate only queues a repaint. The new skin name is read in the next OnPaint.
    ''' </summary>
    Private Sub HandleStyleChanged(ByVal sender As Object, ByVal e As EventArgs)
        Invalidate()
    End Sub

    Private Sub AddHandlers()
        ' The handler stays attached for the control's lifetime. Both the control and the
        ' look-and-feel object it owns share that lifetime.
        AddHandler _LookandFeel.StyleChanged, AddressOf HandleStyleChanged
    End Sub

End Class
