Imports System.ComponentModel
Imports VelmeNex.StrataFrame.Win32

Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' A BaseForm that can keep its location in the registry, under RegistryRepositoryKey.
    ''' </summary>
    Public Class StandardForm
        Inherits BaseForm

#Region " Declarations "

        Private Const LeftValueName As String = "FormLeft"
        Private Const TopValueName As String = "FormTop"

        Private _RegistryRepositoryKey As String = ""
        Private _RememberFormLocation As Boolean = True

#End Region

#Region " Properties "

        ''' <summary>
        ''' The registry key (under HKEY_CURRENT_USER) that the form's settings are kept under;
        ''' empty keeps nothing.
        ''' </summary>
        <Category("StrataFrame: Framework"), DefaultValue(""), _
         Description("The registry key under HKEY_CURRENT_USER where the form keeps its settings.")> _
        Public Property RegistryRepositoryKey() As String
            Get
                Return _RegistryRepositoryKey
            End Get
            Set(ByVal value As String)
                _RegistryRepositoryKey = If(value, "")
            End Set
        End Property

        ''' <summary>
        ''' When True, the form opens where it was last closed.
        ''' </summary>
        <Category("StrataFrame: Framework"), DefaultValue(True), _
         Description("When True, the form's location is kept in the registry under the RegistryRepositoryKey.")> _
        Public Property RememberFormLocation() As Boolean
            Get
                Return _RememberFormLocation
            End Get
            Set(ByVal value As Boolean)
                _RememberFormLocation = value
            End Set
        End Property

#End Region

#Region " Form Events "

        ''' <summary>
        ''' Moves the form to its kept location, when there is one.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Dim Repository As RegistryRepository = Me.CreateRepository()
            Dim Left As Integer
            Dim Top As Integer
            If Repository IsNot Nothing Then
                Left = Repository.ReadInt32(LeftValueName, Integer.MinValue)
                Top = Repository.ReadInt32(TopValueName, Integer.MinValue)
                If Left <> Integer.MinValue AndAlso Top <> Integer.MinValue Then
                    Me.StartPosition = FormStartPosition.Manual
                    Me.Location = New Point(Left, Top)
                End If
            End If
            MyBase.OnLoad(e)
        End Sub

        ''' <summary>
        ''' Keeps the form's location.
        ''' </summary>
        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            Dim Repository As RegistryRepository = Me.CreateRepository()
            MyBase.OnFormClosing(e)
            If Repository IsNot Nothing AndAlso Not e.Cancel AndAlso Me.WindowState = FormWindowState.Normal Then
                Repository.WriteValue(LeftValueName, Me.Location.X)
                Repository.WriteValue(TopValueName, Me.Location.Y)
            End If
        End Sub

        ''' <summary>
        ''' A repository over RegistryRepositoryKey, or Nothing when the location is not kept.
        ''' </summary>
        Private Function CreateRepository() As RegistryRepository
            If Not _RememberFormLocation OrElse _RegistryRepositoryKey.Length = 0 OrElse Me.DesignMode Then Return Nothing
            Return New RegistryRepository() With {.RegistryKey = _RegistryRepositoryKey}
        End Function

#End Region

    End Class

End Namespace
