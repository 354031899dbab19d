Imports System.ComponentModel.Design

Namespace Global.VelmeNex.StrataFrame.Business

    ''' <summary>
    ''' Helpers shared by the bound controls.
    ''' </summary>
    Public NotInheritable Class BusinessBasics

        Private Sub New()
        End Sub

        ''' <summary>
        ''' In design mode, an unset business object becomes the primary business object of the
        ''' form being designed; otherwise the object stays as it is.
        ''' </summary>
        Public Shared Sub DefaultBusinessObjectToFormPrimary(ByVal DesignMode As Boolean, ByRef BusinessObject As BusinessLayerBase, ByVal Host As IDesignerHost)
            Dim RootForm As UI.Windows.Forms.BaseForm
            If Not DesignMode OrElse BusinessObject IsNot Nothing OrElse Host Is Nothing Then Exit Sub
            RootForm = TryCast(Host.RootComponent, UI.Windows.Forms.BaseForm)
            If RootForm IsNot Nothing AndAlso RootForm.PrimaryBusinessObject IsNot Nothing Then
                BusinessObject = RootForm.PrimaryBusinessObject
            End If
        End Sub

    End Class

End Namespace
