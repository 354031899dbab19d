Namespace Global.VelmeNex.StrataFrame.Extensibility

    ''' <summary>
    ''' Marks a class that is used inside the library only and is not offered to callers as a
    ''' building block of their own.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class, Inherited:=False)> _
    Public NotInheritable Class HideFromExtensibilityAttribute
        Inherits Attribute

    End Class

End Namespace
