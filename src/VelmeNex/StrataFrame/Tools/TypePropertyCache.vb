Imports System.Reflection

Namespace Global.VelmeNex.StrataFrame.Tools

    ''' <summary>
    ''' Looks up the public properties of types, keeping each one found so that it is
    ''' reflected only once.
    ''' </summary>
    Public NotInheritable Class TypePropertyCache

#Region " Declarations "

        Private Shared ReadOnly _Properties As New Dictionary(Of Type, Dictionary(Of String, PropertyInfo))

#End Region

#Region " Constructors "

        Private Sub New()
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Returns the public property of the object's type with the given name, or Nothing
        ''' when the type has no such property.
        ''' </summary>
        Public Shared Function GetPropertyInfo(ByVal Instance As Object, ByVal PropertyName As String) As PropertyInfo
            Dim InstanceType As Type = Instance.GetType()
            Dim TypeProperties As Dictionary(Of String, PropertyInfo) = Nothing
            Dim Info As PropertyInfo = Nothing

            SyncLock _Properties
                If Not _Properties.TryGetValue(InstanceType, TypeProperties) Then
                    TypeProperties = New Dictionary(Of String, PropertyInfo)
                    _Properties.Add(InstanceType, TypeProperties)
                End If
                If Not TypeProperties.TryGetValue(PropertyName, Info) Then
                    Info = InstanceType.GetProperty(PropertyName)
                    TypeProperties.Add(PropertyName, Info)
                End If
            End SyncLock

            Return Info
        End Function

#End Region

    End Class

End Namespace
