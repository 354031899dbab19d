Imports System.ComponentModel

Namespace Global.VelmeNex.StrataFrame.Messaging

    ''' <summary>
    ''' Where a message window appears within the screen or its form.
    ''' </summary>
    Public Enum MessagingCardinalPosition
        ''' <summary>
        ''' Each name pairs a row (Top, Middle, Bottom) with a column (Left, Center, Right);
        ''' GetLocation reads the two parts separately.
        ''' </summary>
        TopLeft
        TopCenter
        TopRight
        MiddleLeft
        MiddleCenter
        MiddleRight
        BottomLeft
        BottomCenter
        BottomRight
    End Enum

    ''' <summary>
    ''' A small window showing a Title and a Message, shown by ShowWaitWindow and closed by
    ''' HideWaitWindow while the caller works.
    ''' </summary>
    Public Class WaitWindow
        Inherits Component

#Region " Declarations "

        ''' <summary>
        ''' Margin in pixels around the text; half of it separates the title from the message.
        ''' </summary>
        Private Const Spacing As Integer = 12
        ''' <summary>
        ''' Client size used when AutoSizeForm is False.
        ''' </summary>
        Private Shared ReadOnly DefaultSize As New Size(300, 80)

        ''' <summary>
        ''' The window on screen, or Nothing when none is; each ShowWaitWindow builds a new one and
        ''' HideWaitWindow disposes it.
        ''' </summary>
        Private _Window As Form
        Private _AutoSizeForm As Boolean = True
        Private _DisplayTitle As Boolean = True
        Private _Title As String = ""
        Private _Message As String = ""
        ''' <summary>
        ''' The labels take these fonts when the window is built, so a font changed later shows on
        ''' the next ShowWaitWindow.
        ''' </summary>
        Private _TitleFont As Font = New Font("Arial", 10.0!, FontStyle.Bold)
        Private _MessageFont As Font = New Font("Arial", 9.0!)
        Private _ShowInScreen As Boolean = False
        ''' <summary>
        ''' Only a Form here gives the window an owner and bounds; any other ISynchronizeInvoke is
        ''' treated as none.
        ''' </summary>
        Private _SynchronizingObject As ISynchronizeInvoke
        Private _WaitWindowLocation As MessagingCardinalPosition = MessagingCardinalPosition.MiddleCenter

#End Region

#Region " Constructors "

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Creates the wait window and adds it to the given container.
        ''' </summary>
        Public Sub New(ByVal Container As IContainer)
            ' Being in the container means disposing the container disposes this component, which
            ' closes any shown window.
            Me.New()
            If Container IsNot Nothing Then Container.Add(Me)
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' When True, the window is sized to its text; otherwise it is 300 x 80.
        ''' </summary>
        <Category("Appearance"), DefaultValue(True)> _
        Public Property AutoSizeForm() As Boolean
            Get
                Return _AutoSizeForm
            End Get
            Set(ByVal value As Boolean)
                ' Read only when a window is built; a window already shown keeps its size.
                _AutoSizeForm = value
            End Set
        End Property

        ''' <summary>
        ''' When True, the Title is shown above the Message.
        ''' </summary>
        <Category("Appearance"), DefaultValue(True)> _
        Public Property DisplayTitle() As Boolean
            Get
                Return _DisplayTitle
            End Get
            Set(ByVal value As Boolean)
                _DisplayTitle = value
            End Set
        End Property

        <Category("Appearance"), DefaultValue("")> _
        Public Property Title() As String
            Get
                Return _Title
            End Get
            Set(ByVal value As String)
                _Title = value
            End Set
        End Property

        <Category("Appearance"), DefaultValue("")> _
        Public Property Message() As String
            Get
                Return _Message
            End Get
            Set(ByVal value As String)
                ' Title and Message are copied into labels when the window is built, so changing
                ' them while it shows has no effect until ShowWaitWindow runs again.
                _Message = value
            End Set
        End Property

        <Category("Appearance")> _
        Public Property TitleFont() As Font
            Get
                Return _TitleFont
            End Get
            Set(ByVal value As Font)
                _TitleFont = value
            End Set
        End Property

        <Category("Appearance")> _
        Public Property MessageFont() As Font
            Get
                Return _MessageFont
            End Get
            Set(ByVal value As Font)
                _MessageFont = value
            End Set
        End Property

        ''' <summary>
        ''' When True, the window is placed within the screen; otherwise within the form of the
        ''' SynchronizingObject (the screen when there is none).
        ''' </summary>
        <Category("Behavior"), DefaultValue(False)> _
        Public Property ShowInScreen() As Boolean
            Get
                Return _ShowInScreen
            End Get
            Set(ByVal value As Boolean)
                _ShowInScreen = value
            End Set
        End Property

        ''' <summary>
        ''' The form that owns the window.
        ''' </summary>
        <Browsable(False), DefaultValue(CType(Nothing, Object))> _
        Public Property SynchronizingObject() As ISynchronizeInvoke
            Get
                Return _SynchronizingObject
            End Get
            Set(ByVal value As ISynchronizeInvoke)
                _SynchronizingObject = value
            End Set
        End Property

        ''' <summary>
        ''' Where the window appears.
        ''' </summary>
        <Category("Behavior"), DefaultValue(MessagingCardinalPosition.MiddleCenter)> _
        Public Property WaitWindowLocation() As MessagingCardinalPosition
            Get
                Return _WaitWindowLocation
            End Get
            Set(ByVal value As MessagingCardinalPosition)
                _WaitWindowLocation = value
            End Set
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' Shows the window with the current Title and Message and paints it at once.
        ''' </summary>
        Public Sub ShowWaitWindow()
            ' TryCast gives Nothing for a missing or non-form SynchronizingObject, which then
            ' leaves the window without an owner.
            Dim Owner As Form = TryCast(_SynchronizingObject, Form)
            Dim Bounds As Rectangle
            ' Closing an earlier window first keeps one window per component, so calling again
            ' rebuilds it with the current text.
            Me.HideWaitWindow()

            ' Built before placing because GetLocation needs its final size, which CreateWindow
            ' has already set.
            _Window = Me.CreateWindow()
            ' A hidden owner is treated like no owner for placement; ShowInScreen uses the primary
            ' screen's working area but still lets a visible owner own the window.
            If _ShowInScreen OrElse Owner Is Nothing OrElse Not Owner.Visible Then
                Bounds = Screen.PrimaryScreen.WorkingArea
            Else
                Bounds = Owner.Bounds
            End If
            ' Set before Show; the Manual start position from CreateWindow keeps it.
            _Window.Location = GetLocation(Bounds, _Window.Size)
            ' Show is modeless, so this returns at once; with an owner the window stays above that
            ' form.
            If Owner IsNot Nothing AndAlso Owner.Visible Then
                _Window.Show(Owner)
            Else
                _Window.Show()
            End If
            ' Refresh paints now rather than waiting for messages to be processed, so the text
            ' appears even while the caller keeps the thread busy.
            _Window.Refresh()
        End Sub

        ''' <summary>
        ''' Closes the window, when it is shown.
        ''' </summary>
        Public Sub HideWaitWindow()
            ' Does nothing when no window is shown, so it can be called more than once.
            If _Window Is Nothing Then Exit Sub
            _Window.Close()
            _Window.Dispose()
            ' Clearing the field marks the window hidden so the next call exits early.
            _Window = Nothing
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' Only a disposing call touches the window; finalization leaves it alone.
            If disposing Then Me.HideWaitWindow()
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' A borderless window holding the title (when shown) above the message.
        ''' </summary>
        Private Function CreateWindow() As Form
            Dim Window As New Form()
            Dim TitleLabel As New Label()
            Dim MessageLabel As New Label()
            ' Top holds the y position of the next label.
            Dim Top As Integer = Spacing

            ' With no control box and empty text the form shows no caption, leaving only a thin
            ' border.
            Window.FormBorderStyle = FormBorderStyle.FixedSingle
            Window.ControlBox = False
            Window.Text = ""
            Window.ShowInTaskbar = False
            Window.StartPosition = FormStartPosition.Manual
            Window.BackColor = SystemColors.Info

            If _DisplayTitle Then
                TitleLabel.AutoSize = True
                TitleLabel.Font = _TitleFont
                TitleLabel.Text = _Title
                TitleLabel.Location = New Point(Spacing, Top)
                Window.Controls.Add(TitleLabel)
                ' The message sits half a Spacing under the title: a title 16 high puts it at 12 +
                ' 16 + 6 = 34.
                Top += TitleLabel.PreferredHeight + Spacing \ 2
            End If
            MessageLabel.AutoSize = True
            MessageLabel.Font = _MessageFont
            MessageLabel.Text = _Message
            MessageLabel.Location = New Point(Spacing, Top)
            Window.Controls.Add(MessageLabel)

            If _AutoSizeForm Then
                ' Width fits the wider label plus Spacing each side; height reaches the message's
                ' bottom plus Spacing. Title 150 wide, message 200 by 15 and Top 34 give 224 x 61;
                ' without the title Top is 12 and the height 39.
                Window.ClientSize = New Size(Math.Max(If(_DisplayTitle, TitleLabel.PreferredWidth, 0), MessageLabel.PreferredWidth) + Spacing * 2, _
                                             Top + MessageLabel.PreferredHeight + Spacing)
            Else
                Window.ClientSize = DefaultSize
            End If
            Return Window
        End Function

        ''' <summary>
        ''' The top-left corner that puts a window of the given size at WaitWindowLocation within the bounds.
        ''' </summary>
        Private Function GetLocation(ByVal Bounds As Rectangle, ByVal WindowSize As Size) As Point
            Dim X As Integer
            Dim Y As Integer
            ' The column part picks X: centering a 224-wide window in bounds from 0, 1920 wide,
            ' gives (1920 - 224) \ 2 = 848.
            Select Case _WaitWindowLocation
                Case MessagingCardinalPosition.TopLeft, MessagingCardinalPosition.MiddleLeft, MessagingCardinalPosition.BottomLeft
                    X = Bounds.Left
                Case MessagingCardinalPosition.TopRight, MessagingCardinalPosition.MiddleRight, MessagingCardinalPosition.BottomRight
                    ' Right is one past the last pixel, so this puts the window's right edge on
                    ' the bounds' right edge.
                    X = Bounds.Right - WindowSize.Width
                Case Else
                    X = Bounds.Left + (Bounds.Width - WindowSize.Width) \ 2
            End Select
            Select Case _WaitWindowLocation
                Case MessagingCardinalPosition.TopLeft, MessagingCardinalPosition.TopCenter, MessagingCardinalPosition.TopRight
                    Y = Bounds.Top
                Case MessagingCardinalPosition.BottomLeft, MessagingCardinalPosition.BottomCenter, MessagingCardinalPosition.BottomRight
                    Y = Bounds.Bottom - WindowSize.Height
                Case Else
                    ' Centering a 61-high window in bounds from 0, 1040 high, gives (1040 - 61) \
                    ' 2 = 489, integer division dropping the half.
                    Y = Bounds.Top + (Bounds.Height - WindowSize.Height) \ 2
            End Select
            Return New Point(X, Y)
        End Function

#End Region

    End Class

End Namespace
