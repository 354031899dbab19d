Namespace Global.VelmeNex.StrataFrame.UI

    ''' <summary>
    ''' Looks localization keys up in the key-to-text table that the application fills and
    ''' hands the text to the controls.
    ''' </summary>
    Public NotInheritable Class Localization

#Region " Properties "

        Private Shared ReadOnly _LocalizedTexts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>
        ''' The application's table of localized texts, by key.
        ''' </summary>
        Public Shared ReadOnly Property LocalizedTexts() As Dictionary(Of String, String)
            Get
                Return _LocalizedTexts
            End Get
        End Property

#End Region

#Region " Methods "

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Sets the text found under the control's LocalizationKey on its PropertyToLocalize.
        ''' A control without a key, or whose key is not in the table, is left as it is.
        ''' </summary>
        Public Shared Sub SetLocalizationOnControl(ByVal Control As ILocalizable)
            Dim LocalizedText As String = Nothing
            If Control Is Nothing OrElse String.IsNullOrEmpty(Control.LocalizationKey) Then Exit Sub
            If _LocalizedTexts.TryGetValue(Control.LocalizationKey, LocalizedText) Then
                Control.SetLocalization(Control.PropertyToLocalize, LocalizedText)
            End If
        End Sub

#End Region

    End Class

End Namespace
