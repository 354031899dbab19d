Namespace Global.VelmeNex.StrataFrame.UI

    ''' <summary>
    ''' A list that fills itself when its parent form loads.
    ''' </summary>
    Public Interface IPopulateOnFormLoad
        Inherits IInitOnFormLoad

        ''' <summary>
        ''' Whether the list is filled on load, and how.
        ''' </summary>
        Property PopulateOnLoad() As PopulateOnLoadOptions

    End Interface

End Namespace
