Namespace Global.VelmeNex.StrataFrame.UI

    ''' <summary>
    ''' How a list control fills itself from a business object.
    ''' </summary>
    Public Class ListPopulationSettings

#Region " Properties "

        ''' <summary>
        ''' The full name of the business object type to create.
        ''' </summary>
        Public Property BusinessObjectType() As String = ""

        ''' <summary>
        ''' The fill method and its parameter types as "Name;Type1,Type2", for example
        ''' "FillByType;System.Int32", or "FillAll;" for none.
        ''' </summary>
        Public Property MethodToExecute() As String = ""

        ''' <summary>
        ''' The field shown for each record.
        ''' </summary>
        Public Property DisplayMember() As String = ""

        ''' <summary>
        ''' The field returned as each item's value.
        ''' </summary>
        Public Property ValueMember() As String = ""

#End Region

    End Class

End Namespace
