Namespace Global.VelmeNex.StrataFrame.Data

    ''' <summary>
    ''' One criterion of a query: its fields compared with its values.
    ''' </summary>
    Public Class WhereStatement

#Region " Properties "

        ''' <summary>
        ''' The fields compared; each must match (AND).
        ''' </summary>
        Public Property Fields() As String()

        ''' <summary>
        ''' The values compared with; several values with Equal mean any of them (IN).
        ''' </summary>
        Public Property Parameters() As IList

        Public Property WhereType() As WhereStatementTypeOptions

        ''' <summary>
        ''' When True, text is compared without regard to case.
        ''' </summary>
        Public Property ForceCaseInsensitive() As Boolean

#End Region

#Region " Constructors "

        Public Sub New(ByVal Fields() As String, ByVal Parameters As IList, ByVal WhereType As WhereStatementTypeOptions, ByVal ForceCaseInsensitive As Boolean)
            Me.Fields = Fields
            Me.Parameters = Parameters
            Me.WhereType = WhereType
            Me.ForceCaseInsensitive = ForceCaseInsensitive
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' The criteria of a query, all of which must match.
    ''' </summary>
    Public Class WhereStatementCollection
        Inherits List(Of WhereStatement)
    End Class

End Namespace
