Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' One search field of a browse dialog: the business object field it searches, its label,
    ''' and how its input is shown and compared.
    ''' </summary>
    Public Class SearchFieldItem

#Region " Properties "

        ''' <summary>
        ''' The business object property (and table field) that the search compares.
        ''' </summary>
        Public Property FieldName() As String = ""

        ''' <summary>
        ''' The text of the label shown before the input.
        ''' </summary>
        Public Property FieldLabelText() As String = ""

        ''' <summary>
        ''' Whether the field has an input in the dialog.
        ''' </summary>
        Public Property Visible() As Boolean = True

        ''' <summary>
        ''' The full name of an Enum type; when set, the input is a combo of its values.
        ''' </summary>
        Public Property EnumType() As String = ""

        ''' <summary>
        ''' The text of the first item of an enum combo, which searches on any value.
        ''' </summary>
        Public Property TopMostText() As String = ""

        ''' <summary>
        ''' The value the input starts with: text, a date, or the enum value as an Integer.
        ''' </summary>
        Public Property InitialValue() As String = ""

        ''' <summary>
        ''' The mask of a text input.
        ''' </summary>
        Public Property FieldMask() As String = ""

        ''' <summary>
        ''' Whether the field gets a search-type combo when advanced options are shown.
        ''' </summary>
        Public Property AllowAdvanced() As Boolean = True

        ''' <summary>
        ''' How the value is compared with the field.
        ''' </summary>
        Public Property DefaultSearchStyle() As UI.BrowseDialogAllSearchTypes = UI.BrowseDialogAllSearchTypes.BeginsWith

#End Region

#Region " Methods "

        ''' <summary>
        ''' Returns a copy of the item, so that a dialog can change it without touching the
        ''' settings it came from.
        ''' </summary>
        Public Function Clone() As SearchFieldItem
            Return CType(Me.MemberwiseClone(), SearchFieldItem)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' The search fields of a browse dialog, in display order.
    ''' </summary>
    Public Class SearchFieldCollection
        Inherits List(Of SearchFieldItem)

        ''' <summary>
        ''' The field with the given field name; throws when there is none.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal FieldName As String) As SearchFieldItem
            Get
                For Each Field As SearchFieldItem In Me
                    If Field.FieldName = FieldName Then Return Field
                Next
                Throw New ArgumentException("There is no search field named [" & FieldName & "].", "FieldName")
            End Get
        End Property

        ''' <summary>
        ''' Whether a field has the given field name.
        ''' </summary>
        Public Overloads Function Contains(ByVal FieldName As String) As Boolean
            Return Me.Exists(Function(Field As SearchFieldItem) Field.FieldName = FieldName)
        End Function

    End Class

End Namespace
