Imports System.ComponentModel

Namespace Global.VelmeNex.StrataFrame.Win32

    ''' <summary>
    ''' Reads and writes named values under one key of HKEY_CURRENT_USER. With an empty
    ''' RegistryKey every read gives its default and nothing is written.
    ''' </summary>
    Public Class RegistryRepository
        Inherits Component

#Region " Declarations "

        Private _RegistryKey As String = ""

#End Region

#Region " Constructors "

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Creates the repository and adds it to the given container.
        ''' </summary>
        Public Sub New(ByVal Container As IContainer)
            Me.New()
            If Container IsNot Nothing Then Container.Add(Me)
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' The path of the key under HKEY_CURRENT_USER, e.g. "Software\Company\Application".
        ''' </summary>
        <Category("StrataFrame: Framework"), DefaultValue(""), _
         Description("The path of the key under HKEY_CURRENT_USER that the values are kept under.")> _
        Public Property RegistryKey() As String
            Get
                Return _RegistryKey
            End Get
            Set(ByVal value As String)
                _RegistryKey = If(value, "")
            End Set
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' The string array kept under the name, or the default when there is none.
        ''' </summary>
        Public Function ReadStringArray(ByVal ValueName As String, ByVal DefaultValue() As String) As String()
            Dim Value As String() = TryCast(ReadValue(ValueName), String())
            If Value Is Nothing Then Return DefaultValue
            Return Value
        End Function

        ''' <summary>
        ''' The integer kept under the name, or the default when there is none.
        ''' </summary>
        Public Function ReadInt32(ByVal ValueName As String, ByVal DefaultValue As Integer) As Integer
            Dim Value As Object = ReadValue(ValueName)
            If TypeOf Value Is Integer Then Return CInt(Value)
            Return DefaultValue
        End Function

        ''' <summary>
        ''' Keeps the value (an Integer, a String or a String array) under the name.
        ''' </summary>
        Public Sub WriteValue(ByVal ValueName As String, ByVal Value As Object)
            If _RegistryKey.Length = 0 Then Exit Sub
            Using Key As Global.Microsoft.Win32.RegistryKey = Global.Microsoft.Win32.Registry.CurrentUser.CreateSubKey(_RegistryKey)
                Key.SetValue(ValueName, Value)
            End Using
        End Sub

        Private Function ReadValue(ByVal ValueName As String) As Object
            If _RegistryKey.Length = 0 Then Return Nothing
            Using Key As Global.Microsoft.Win32.RegistryKey = Global.Microsoft.Win32.Registry.CurrentUser.OpenSubKey(_RegistryKey)
                If Key Is Nothing Then Return Nothing
                Return Key.GetValue(ValueName)
            End Using
        End Function

#End Region

    End Class

End Namespace
