Imports DevExpress.LookAndFeel
Imports VelmeNex.StrataFrame.UI.Windows.Forms.DevEx

''' <summary>
''' The painted header and detail window take the active skin's colours for one paint only.
''' </summary>
Public Class HeaderTests

    ''' <summary>
    ''' This is the colour the tests expect the Caramel skin to paint, both for the header's
    ''' gradient start and for the detail window's border.
    ''' </summary>
    Private Shared ReadOnly Caramel As Color = Color.FromArgb(180, 146, 73)

    Private Shared Function PixelAt(ByVal Target As Control, ByVal X As Integer, ByVal Y As Integer) As Color
        ' The control is drawn into a bitmap of its own size, so it needs no parent form and does
        ' not have to be shown.
        Using Shot As New Bitmap(Target.Width, Target.Height)
            Target.DrawToBitmap(Shot, New Rectangle(0, 0, Target.Width, Target.Height))
            Return Shot.GetPixel(X, Y)
        End Using
    End Function

    Private Shared Sub AssertNear(ByVal Expected As Color, ByVal Actual As Color)
        ' Each colour channel may differ by up to 3, to absorb small rendering differences; alpha
        ' is not compared.
        Assert.True(Math.Abs(CInt(Expected.R) - Actual.R) <= 3 AndAlso Math.Abs(CInt(Expected.G) - Actual.G) <= 3 AndAlso Math.Abs(CInt(Expected.B) - Actual.B) <= 3, String.Format("expected {0}, drawn {1}", Expected, Actual))
    End Sub

    ''' <summary>
    ''' Runs the check with the default look and feel on the Caramel skin, then puts it back.
    ''' </summary>
    Private Shared Sub OnCaramel(ByVal Check As Action)
        ' The default look and feel is process-wide, so its skin and style are saved here and
        ' restored in Finally even if the check fails.
        Dim OldStyle As LookAndFeelStyle = UserLookAndFeel.Default.Style
        Dim OldSkin As String = UserLookAndFeel.Default.ActiveSkinName
        UserLookAndFeel.Default.SetSkinStyle("Caramel")
        Try
            Check()
        Finally
            UserLookAndFeel.Default.SetSkinStyle(OldSkin)
            UserLookAndFeel.Default.Style = OldStyle
        End Try
    End Sub

    <Fact>
    Public Sub HeaderPaintsSkinGradientAndKeepsItsOwnColours()
        OnCaramel(Sub()
                      Using Header As New GradientFormHeader() With {.Size = New Size(300, 60), .Title = "Customers"}
                          ' The header's own PrimaryGradient differs from the skin colour. Even
                          ' so, its top-left pixel is painted in the skin colour, and the property
                          ' is unchanged after painting.
                          Dim Own As Color = Header.PrimaryGradient
                          Assert.NotEqual(Caramel, Own)
                          AssertNear(Caramel, PixelAt(Header, 0, 0))
                          Assert.Equal(Own, Header.PrimaryGradient)
                      End Using
                  End Sub)
    End Sub

    <Fact>
    Public Sub HeaderWithItsOwnPrimaryGradientKeepsIt()
        OnCaramel(Sub()
                      ' An explicitly assigned PrimaryGradient is painted instead of the skin
                      ' colour.
                      Using Header As New GradientFormHeader() With {.Size = New Size(300, 60), .PrimaryGradient = Color.FromArgb(20, 120, 40)}
                          AssertNear(Color.FromArgb(20, 120, 40), PixelAt(Header, 0, 0))
                      End Using
                  End Sub)
    End Sub

    <Fact>
    Public Sub DetailWindowBorderTakesSkinPrimaryColour()
        OnCaramel(Sub()
                      Using Window As New ThemedDetailWindow() With {.Size = New Size(200, 400)}
                          ' In a 400-pixel-high window, y 399 is the bottom row and must match the
                          ' skin colour. Two rows above it, at y 397, a different fixed colour is
                          ' expected.
                          AssertNear(Caramel, PixelAt(Window, 100, 399))
                          AssertNear(Color.FromArgb(219, 202, 168), PixelAt(Window, 100, 397))
                      End Using
                  End Sub)
    End Sub

End Class
