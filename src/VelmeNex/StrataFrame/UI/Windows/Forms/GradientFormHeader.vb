Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' A form header that paints a gradient with a title, a line of detail text, an image on the
    ''' right and a line along the bottom.
    ''' </summary>
    Public Class GradientFormHeader
        Inherits System.Windows.Forms.UserControl
        Implements ILocalizable, IInitOnFormLoad

#Region " Declarations "

        ''' <summary>
        ''' The colour defaults are Shared ReadOnly because Color cannot be a VB Const. The
        ''' ShouldSerialize methods compare against these same values and the Reset methods restore
        ''' them, so changing one changes both the starting look and what the designer writes out.
        ''' </summary>
        Private Shared ReadOnly DefaultPrimaryGradient As Color = Color.FromArgb(59, 97, 156)
        Private Shared ReadOnly DefaultSecondaryGradient As Color = Color.FromArgb(214, 226, 244)
        Private Shared ReadOnly DefaultTitleColor As Color = Color.White
        Private Shared ReadOnly DefaultLineColor As Color = Color.FromArgb(40, 64, 104)
        ''' <summary>
        ''' The enum and Boolean defaults can be Const. ShouldSerializeGradientDirection and
        ''' ShouldSerializeShadow compare against them.
        ''' </summary>
        Private Const DefaultGradientDirection As LinearGradientMode = LinearGradientMode.Horizontal
        Private Const DefaultShadow As Boolean = True

        ''' <summary>
        ''' The colour fields are read and written directly by subclasses that swap in skin colours
        ''' for the length of one paint.
        ''' </summary>
        Protected _PrimaryGradient As Color = DefaultPrimaryGradient
        Protected _SecondaryGradient As Color = DefaultSecondaryGradient
        Protected _TitleColor As Color = DefaultTitleColor
        Protected _LineColor As Color = DefaultLineColor
        Protected _GradientDirection As LinearGradientMode = DefaultGradientDirection
        Protected _Shadow As Boolean = DefaultShadow

        Private _Title As String = "Title"
        Private _DetailText As String = ""
        ''' <summary>
        ''' This font belongs to the detail line only. The control's own Font, set in the
        ''' constructor, is the title font. OnPaint skips the detail line when this is Nothing.
        ''' </summary>
        Private _DetailFont As Font = New Font("Microsoft Sans Serif", 8.25!, FontStyle.Regular)
        Private _HeaderImage As Image
        Private _LocalizationKey As String = ""
        ''' <summary>
        ''' Starts as "Title", which is one of the two names SetLocalization accepts.
        ''' </summary>
        Private _PropertyToLocalize As String = "Title"
        ''' <summary>
        ''' Only stored and returned here through IInitOnFormLoad.InitializationPriority.
        ''' </summary>
        Private _InitializationPriority As Integer = 100
        ''' <summary>
        ''' Set explicitly, or filled lazily from the designer host by the ParentContainer getter.
        ''' </summary>
        Private _ParentContainer As IContainerControl

        ''' <summary>
        ''' Raised only by RaiseParentFormLoadingEvent, which can be called only through the
        ''' IInitOnFormLoad interface.
        ''' </summary>
        Public Event ParentFormLoading() Implements IInitOnFormLoad.ParentFormLoading

#End Region

#Region " Constructors "

        Public Sub New()
            MyBase.New()
            ' UserPaint with AllPaintingInWmPaint and OptimizedDoubleBuffer lets OnPaint draw the
            ' whole header into one buffer with no separate background erase. ResizeRedraw
            ' repaints the whole control on every resize, which the gradient and the right-aligned
            ' image need because both depend on the full width.
            Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            ' OnPaint takes the title row height from this font, so a larger Font pushes the
            ' detail text further down.
            Me.Font = New Font("Microsoft Sans Serif", 12.0!, FontStyle.Bold)
            Me.Size = New Size(400, 60)
        End Sub

        ''' <summary>
        ''' Creates the header and adds it to the given container, which disposes it.
        ''' </summary>
        Public Sub New(ByVal Container As IContainer)
            ' Chaining to New() first gives both constructors the same paint styles, font and
            ' size.
            Me.New()
            ' A Nothing container is allowed and simply leaves the header unowned.
            If Container IsNot Nothing Then Container.Add(Me)
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' The large text at the top left.
        ''' </summary>
        <Category("Appearance")> _
        Public Property Title() As String
            Get
                Return _Title
            End Get
            Set(ByVal value As String)
                _Title = value
                ' Each appearance setter calls Invalidate, so the next paint uses the new value.
                ' Assigning the field directly, as subclasses may, does not trigger a redraw.
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The text drawn below the title in DetailFont.
        ''' </summary>
        <Category("Appearance")> _
        Public Property DetailText() As String
            Get
                Return _DetailText
            End Get
            Set(ByVal value As String)
                _DetailText = value
                Me.Invalidate()
            End Set
        End Property

        <Category("Appearance")> _
        Public Property DetailFont() As Font
            Get
                Return _DetailFont
            End Get
            Set(ByVal value As Font)
                ' Nothing is accepted here. OnPaint then draws no detail text.
                _DetailFont = value
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The image drawn at the right, centred vertically; Nothing draws none.
        ''' </summary>
        <Category("Appearance")> _
        Public Property HeaderImage() As Image
            Get
                Return _HeaderImage
            End Get
            Set(ByVal value As Image)
                _HeaderImage = value
                Me.Invalidate()
            End Set
        End Property

        <Category("Appearance")> _
        Public Property PrimaryGradient() As Color
            Get
                Return _PrimaryGradient
            End Get
            Set(ByVal value As Color)
                _PrimaryGradient = value
                Me.Invalidate()
            End Set
        End Property

        <Category("Appearance")> _
        Public Property SecondaryGradient() As Color
            Get
                Return _SecondaryGradient
            End Get
            Set(ByVal value As Color)
                _SecondaryGradient = value
                Me.Invalidate()
            End Set
        End Property

        <Category("Appearance")> _
        Public Property TitleColor() As Color
            Get
                Return _TitleColor
            End Get
            Set(ByVal value As Color)
                _TitleColor = value
                Me.Invalidate()
            End Set
        End Property

        <Category("Appearance")> _
        Public Property LineColor() As Color
            Get
                Return _LineColor
            End Get
            Set(ByVal value As Color)
                _LineColor = value
                Me.Invalidate()
            End Set
        End Property

        <Category("Appearance")> _
        Public Property GradientDirection() As LinearGradientMode
            Get
                Return _GradientDirection
            End Get
            Set(ByVal value As LinearGradientMode)
                ' Passed unchanged to LinearGradientBrush. For example, Horizontal runs from
                ' PrimaryGradient at the left edge to SecondaryGradient at the right.
                _GradientDirection = value
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' True draws a shadow behind the title.
        ''' </summary>
        <Category("Appearance")> _
        Public Property Shadow() As Boolean
            Get
                Return _Shadow
            End Get
            Set(ByVal value As Boolean)
                _Shadow = value
                Me.Invalidate()
            End Set
        End Property

#End Region

#Region " Serialization "

        ''' <summary>
        ''' Each ShouldSerialize method returns True when the field deviates from its default, which
        ''' is also how subclasses tell a designer value from one they may replace.
        ''' </summary>
        Protected Function ShouldSerializePrimaryGradient() As Boolean
            ' The designer finds these Protected methods by their ShouldSerialize and Reset name
            ' pattern. Color's equality operator compares the colour's name and state as well as
            ' its ARGB value. So Color.FromArgb(255, 255, 255) is not equal to Color.White and
            ' would be serialized.
            Return _PrimaryGradient <> DefaultPrimaryGradient
        End Function

        Protected Sub ResetPrimaryGradient()
            ' Each Reset method goes through the property setter rather than the field, so the
            ' header is redrawn with the default value.
            Me.PrimaryGradient = DefaultPrimaryGradient
        End Sub

        Protected Function ShouldSerializeSecondaryGradient() As Boolean
            Return _SecondaryGradient <> DefaultSecondaryGradient
        End Function

        Protected Sub ResetSecondaryGradient()
            Me.SecondaryGradient = DefaultSecondaryGradient
        End Sub

        Protected Function ShouldSerializeTitleColor() As Boolean
            Return _TitleColor <> DefaultTitleColor
        End Function

        Protected Sub ResetTitleColor()
            Me.TitleColor = DefaultTitleColor
        End Sub

        Protected Function ShouldSerializeLineColor() As Boolean
            Return _LineColor <> DefaultLineColor
        End Function

        Protected Sub ResetLineColor()
            Me.LineColor = DefaultLineColor
        End Sub

        Protected Function ShouldSerializeGradientDirection() As Boolean
            Return _GradientDirection <> DefaultGradientDirection
        End Function

        Protected Sub ResetGradientDirection()
            Me.GradientDirection = DefaultGradientDirection
        End Sub

        Protected Function ShouldSerializeShadow() As Boolean
            Return _Shadow <> DefaultShadow
        End Function

        Protected Sub ResetShadow()
            Me.Shadow = DefaultShadow
        End Sub

#End Region

#Region " ILocalizable "

        ''' <summary>
        ''' At run time the text is applied as soon as the key is set; InitializeObject applies it
        ''' again when the form loads.
        ''' </summary>
        <Category("Localization")> _
        Public Property LocalizationKey() As String Implements ILocalizable.LocalizationKey
            Get
                Return _LocalizationKey
            End Get
            Set(ByVal value As String)
                _LocalizationKey = value
                ' In design mode the key is only stored, so no localized text is pushed into the
                ' Title or DetailText being edited.
                If Not Me.DesignMode Then Localization.SetLocalizationOnControl(Me)
            End Set
        End Property

        <Category("Localization")> _
        Public Property PropertyToLocalize() As String Implements ILocalizable.PropertyToLocalize
            Get
                Return _PropertyToLocalize
            End Get
            Set(ByVal value As String)
                _PropertyToLocalize = value
            End Set
        End Property

        <Browsable(False)> _
        Public ReadOnly Property HasAdditionalLocalizations() As Boolean Implements ILocalizable.HasAdditionalLocalizations
            Get
                ' Always False. Only the single PropertyToLocalize is reported, even though
                ' SetLocalization accepts both Title and DetailText.
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Sets Title or DetailText; any other name returns False.
        ''' </summary>
        Public Function SetLocalization(ByVal PropertyName As String, ByVal LocalizedText As String) As Boolean Implements ILocalizable.SetLocalization
            ' String.Equals without a comparison argument is ordinal and case-sensitive, so
            ' "title" matches nothing and the method returns False. The matching branches set the
            ' text through the properties, which also repaints the header.
            If String.Equals(PropertyName, "Title") Then
                Me.Title = LocalizedText
                Return True
            ElseIf String.Equals(PropertyName, "DetailText") Then
                Me.DetailText = LocalizedText
                Return True
            End If
            Return False
        End Function

#End Region

#Region " IInitOnFormLoad "

        ''' <summary>
        ''' The form or user control that localizes this header when it loads. At run time a
        ''' container that is set registers the header with AddObjectToInitOnLoad; in the designer
        ''' the root component is taken when it is a container.
        ''' </summary>
        <Category("Localization")> _
        Public Property ParentContainer() As IContainerControl Implements IInitOnFormLoad.ParentContainer
            Get
                ' Runs only in design mode while no container is stored. It takes the host's root
                ' component, the form or user control being designed, unless that root is this
                ' header itself. Storing it in the field means later reads skip the service
                ' lookup.
                If _ParentContainer Is Nothing AndAlso Me.DesignMode Then
                    Dim Host As System.ComponentModel.Design.IDesignerHost = CType(Me.GetService(GetType(System.ComponentModel.Design.IDesignerHost)), System.ComponentModel.Design.IDesignerHost)
                    If Host IsNot Nothing AndAlso Host.RootComponent IsNot Me AndAlso TypeOf Host.RootComponent Is IContainerControl Then
                        _ParentContainer = CType(Host.RootComponent, IContainerControl)
                    End If
                End If
                Return _ParentContainer
            End Get
            Set(ByVal value As IContainerControl)
                ' Registration happens only at run time and only for a non-Nothing value. Every
                ' such assignment calls AddObjectToInitOnLoad again.
                If Not Me.DesignMode AndAlso value IsNot Nothing Then value.AddObjectToInitOnLoad(Me)
                _ParentContainer = value
            End Set
        End Property

        <Browsable(False)> _
        Public Property InitializationPriority() As Integer Implements IInitOnFormLoad.InitializationPriority
            Get
                Return _InitializationPriority
            End Get
            Set(ByVal value As Integer)
                _InitializationPriority = value
            End Set
        End Property

        ''' <summary>
        ''' Private, so only code that holds the header as IInitOnFormLoad can raise
        ''' ParentFormLoading.
        ''' </summary>
        Private Sub RaiseParentFormLoadingEvent() Implements IInitOnFormLoad.RaiseParentFormLoadingEvent
            RaiseEvent ParentFormLoading()
        End Sub

        Protected Sub InitializeObject() Implements IInitOnFormLoad.InitializeObject
            ' Re-applies localization at load time, when LocalizationKey and PropertyToLocalize
            ' both hold their final values. The LocalizationKey setter applies localization
            ' immediately, so if the key is assigned before PropertyToLocalize, that first pass
            ' used the previous property name.
            Localization.SetLocalizationOnControl(Me)
        End Sub

#End Region

#Region " Painting "

        ''' <summary>
        ''' Paints from the fields as they are at this moment, so a subclass may swap colours in
        ''' around the call.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            ' For a 400x60 header with no image, the title box spans x 12 to 388, starting at y 8.
            Dim Bounds As Rectangle = Me.ClientRectangle
            Dim TextLeft As Integer = 12
            Dim TextRight As Integer = Bounds.Width - 12
            Dim TitleHeight As Integer

            ' An empty client area, for example a collapsed header, skips all drawing.
            ' LinearGradientBrush rejects a rectangle with zero width or height.
            If Bounds.Width > 0 AndAlso Bounds.Height > 0 Then
                Using Brush As New LinearGradientBrush(Bounds, _PrimaryGradient, _SecondaryGradient, _GradientDirection)
                    e.Graphics.FillRectangle(Brush, Bounds)
                End Using

                If _HeaderImage IsNot Nothing Then
                    ' The image is scaled to the height less 4 px above and below, never enlarged,
                    ' with its aspect ratio kept. A 48x32 image in a 30-high header gives
                    ' ImageHeight = Min(32, 22) = 22 and ImageWidth = CInt(48 * 22 / 32) = 33. The
                    ' Max(..., 1) calls keep the height positive and the divisor non-zero.
                    Dim ImageHeight As Integer = Math.Min(_HeaderImage.Height, Math.Max(Bounds.Height - 8, 1))
                    Dim ImageWidth As Integer = CInt(_HeaderImage.Width * ImageHeight / Math.Max(_HeaderImage.Height, 1))
                    ' The text ends 8 px left of the image. With a 400 px width and the 33 px
                    ' image above, TextRight = 388 - 41 = 347.
                    TextRight -= ImageWidth + 8
                    ' The image's right edge sits 8 px in from the control's right edge. It is
                    ' centred vertically using integer division.
                    e.Graphics.DrawImage(_HeaderImage, Bounds.Width - ImageWidth - 8, (Bounds.Height - ImageHeight) \ 2, ImageWidth, ImageHeight)
                End If

                ' Set before measuring and drawing, so it applies to the title, the shadow and the
                ' detail text.
                e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
                ' The title row height is the font's line height on this Graphics, rounded up to
                ' whole pixels.
                TitleHeight = CInt(Math.Ceiling(Me.Font.GetHeight(e.Graphics)))
                ' The width is clamped to at least 1, so a narrow header with a wide image still
                ' gives a valid rectangle.
                Dim TitleBounds As New RectangleF(TextLeft, 8, Math.Max(TextRight - TextLeft, 1), TitleHeight)
                Using Format As New StringFormat(StringFormatFlags.NoWrap)
                    ' NoWrap with EllipsisCharacter keeps the title on one line and cuts it with
                    ' an ellipsis when it is too long.
                    Format.Trimming = StringTrimming.EllipsisCharacter
                    If _Shadow Then
                        ' The shadow is the same text offset 2 px right and down, in black at
                        ' alpha 110 of 255. It is drawn first so the title lands on top of it.
                        Using ShadowBrush As New SolidBrush(Color.FromArgb(110, Color.Black))
                            e.Graphics.DrawString(_Title, Me.Font, ShadowBrush, New RectangleF(TitleBounds.X + 2, TitleBounds.Y + 2, TitleBounds.Width, TitleBounds.Height), Format)
                        End Using
                    End If
                    Using TitleBrush As New SolidBrush(_TitleColor)
                        e.Graphics.DrawString(_Title, Me.Font, TitleBrush, TitleBounds, Format)
                        ' The detail text is drawn with the title's brush but no StringFormat, so
                        ' unlike the title it wraps. Its box starts 8 px further right and 2 px
                        ' below the title row and ends 6 px above the bottom, each size clamped to
                        ' at least 1.
                        If Not String.IsNullOrEmpty(_DetailText) AndAlso _DetailFont IsNot Nothing Then
                            e.Graphics.DrawString(_DetailText, _DetailFont, TitleBrush, New RectangleF(TextLeft + 8, TitleBounds.Bottom + 2, Math.Max(TextRight - TextLeft - 8, 1), Math.Max(Bounds.Height - TitleBounds.Bottom - 6, 1)))
                        End If
                    End Using
                End Using

                Using LineBrush As New SolidBrush(_LineColor)
                    ' The 2 px bottom line is drawn last, over the gradient and over any detail
                    ' text that reaches that far.
                    e.Graphics.FillRectangle(LineBrush, 0, Bounds.Height - 2, Bounds.Width, 2)
                End Using
            End If

            ' The base call comes after the custom drawing, so Paint handlers draw on top of the
            ' header.
            MyBase.OnPaint(e)
        End Sub

#End Region

    End Class

End Namespace
