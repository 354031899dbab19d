Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' Anchors the toolbox bitmaps of the library's components: a ToolboxBitmap attribute names
    ''' this type so that the image is looked up in this assembly.
    ''' </summary>
    Public NotInheritable Class IconFinder

        Private Sub New()
        End Sub

    End Class

End Namespace
