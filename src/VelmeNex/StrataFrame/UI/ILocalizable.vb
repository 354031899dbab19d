Namespace Global.VelmeNex.StrataFrame.UI

    ''' <summary>
    ''' A control whose text is looked up by key when its form loads.
    ''' </summary>
    Public Interface ILocalizable

        ''' <summary>
        ''' The key of the text in the application's localization table.
        ''' </summary>
        Property LocalizationKey() As String

        ''' <summary>
        ''' The property that receives the localized text.
        ''' </summary>
        Property PropertyToLocalize() As String

        ''' <summary>
        ''' True when the control localizes more than its PropertyToLocalize.
        ''' </summary>
        ReadOnly Property HasAdditionalLocalizations() As Boolean

        ''' <summary>
        ''' Sets the localized text on the named property; returns True when it was set.
        ''' </summary>
        Function SetLocalization(ByVal PropertyName As String, ByVal LocalizedText As String) As Boolean

    End Interface

End Namespace
