Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' A container for detail controls that paints a vertical gradient inside a one-pixel border.
    ''' </summary>
    Public Class ThemedDetailWindow
        Inherits System.Windows.Forms.UserControl

#Region " Declarations "

        Private Shared ReadOnly DefaultPrimaryGradient As Color = Color.FromArgb(155, 185, 230)
        Private Shared ReadOnly DefaultSecondaryGradient As Color = Color.FromArgb(232, 240, 252)
        Private Shared ReadOnly DefaultBorderColor As Color = Color.FromArgb(59, 97, 156)

        ''' <summary>
        ''' The colour fields are read and written directly by subclasses that swap in skin colours
        ''' for the length of one paint.
        ''' </summary>
        Protected _PrimaryGradient As Color = DefaultPrimaryGradient
        Protected _SecondaryGradient As Color = DefaultSecondaryGradient
        Protected _BorderColor As Color = DefaultBorderColor

#End Region

#Region " Constructors "

        Public Sub New()
            MyBase.New()
            Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            ' Docked children stay inside the border.
            Me.Padding = New Padding(1)
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' The colour at the top of the gradient.
        ''' </summary>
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

        ''' <summary>
        ''' The colour at the bottom of the gradient.
        ''' </summary>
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
        Public Property BorderColor() As Color
            Get
                Return _BorderColor
            End Get
            Set(ByVal value As Color)
                _BorderColor = value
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
            Return _PrimaryGradient <> DefaultPrimaryGradient
        End Function

        Protected Sub ResetPrimaryGradient()
            Me.PrimaryGradient = DefaultPrimaryGradient
        End Sub

        Protected Function ShouldSerializeSecondaryGradient() As Boolean
            Return _SecondaryGradient <> DefaultSecondaryGradient
        End Function

        Protected Sub ResetSecondaryGradient()
            Me.SecondaryGradient = DefaultSecondaryGradient
        End Sub

        Protected Function ShouldSerializeBorderColor() As Boolean
            Return _BorderColor <> DefaultBorderColor
        End Function

        Protected Sub ResetBorderColor()
            Me.BorderColor = DefaultBorderColor
        End Sub

#End Region

#Region " Painting "

        ''' <summary>
        ''' Paints from the fields as they are at this moment, so a subclass may swap colours in
        ''' around the call.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            Dim Bounds As Rectangle = Me.ClientRectangle

            If Bounds.Width > 0 AndAlso Bounds.Height > 0 Then
                Using Brush As New LinearGradientBrush(Bounds, _PrimaryGradient, _SecondaryGradient, LinearGradientMode.Vertical)
                    e.Graphics.FillRectangle(Brush, Bounds)
                End Using
                Using BorderPen As New Pen(_BorderColor)
                    e.Graphics.DrawRectangle(BorderPen, 0, 0, Bounds.Width - 1, Bounds.Height - 1)
                End Using
            End If

            MyBase.OnPaint(e)
        End Sub

#End Region

    End Class

End Namespace
