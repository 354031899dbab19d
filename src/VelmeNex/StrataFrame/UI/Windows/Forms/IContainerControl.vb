Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' A form or container that initializes the objects registered with it when it loads.
    ''' </summary>
    Public Interface IContainerControl

        ''' <summary>
        ''' Registers an object to be initialized when the container loads.
        ''' </summary>
        Sub AddObjectToInitOnLoad(ByVal ObjectToInit As IInitOnFormLoad)

    End Interface

End Namespace
