Namespace Global.VelmeNex.StrataFrame.Business

    ''' <summary>
    ''' A control whose business object is looked up once, on first read.
    ''' </summary>
    Public Interface IInitializeBusinessObject

        ''' <summary>
        ''' True once the lookup has run; False makes the next read repeat it.
        ''' </summary>
        Property BusinessObjectEvaluated() As Boolean

    End Interface

End Namespace
