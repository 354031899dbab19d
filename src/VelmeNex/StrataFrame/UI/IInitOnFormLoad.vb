Namespace Global.VelmeNex.StrataFrame.UI

    ''' <summary>
    ''' An object that its container initializes when the parent form loads.
    ''' </summary>
    Public Interface IInitOnFormLoad

        ''' <summary>
        ''' The container (form or user control) that runs the initialization.
        ''' </summary>
        Property ParentContainer() As Windows.Forms.IContainerControl

        ''' <summary>
        ''' The order in which the objects are initialized; low numbers go first.
        ''' </summary>
        Property InitializationPriority() As Integer

        ''' <summary>
        ''' Raised when the parent form is loading, before InitializeObject.
        ''' </summary>
        Event ParentFormLoading()

        Sub RaiseParentFormLoadingEvent()

        Sub InitializeObject()

    End Interface

End Namespace
