' Holds shared constants: property-grid category names, event description texts, registry value
' names, namespace prefixes and assembly names, assembly-qualified type names for editors,
' designers and converters, and integer buffer sizes. The class cannot be inherited or
' instantiated, so every member is reached through the class name. Because these are Const values,
' the compiler copies them into each assembly that uses them, so a changed value reaches another
' assembly only when that assembly is recompiled.
Imports VelmeNex.StrataFrame.UI.Windows.Forms.DevEx
Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    Public NotInheritable Class ControlConstants

#Region " DevEx "

        Public Const DevExpressAssemblyVersion As String = "12.1.5"

#End Region

#Region "Categories"

        ''' <summary>
        ''' Category names group properties by exact text, so spelling and spaces matter.
        ''' SFC_GROUPBOX and SFC_TEXTBOX end with a space, and a category written without that space
        ''' would show as a separate group. SFC_GENERAL has no "StrataFrame: " prefix, so its
        ''' properties group apart from the rest.
        ''' </summary>
        Public Const SFC_STYLE As String = "StrataFrame: Visual Style"
        Public Const SFC_BACKGROUND As String = "StrataFrame: Background"
        Public Const SFC_FOREGROUND As String = "StrataFrame: ForeGround"
        Public Const SFC_BORDER As String = "StrataFrame: Border"
        Public Const SFC_GENERAL As String = "Information"
        Public Const SFC_BUTTON As String = "StrataFrame: Button"
        Public Const SFC_GROUPBOX As String = "StrataFrame: GroupBox "
        Public Const SFC_TEXTBOX As String = "StrataFrame: TextBox "

#Region " DevEx "

        Public Const SFC_APPEARANCE As String = "StrataFrame: Appearance"
        Public Const SFC_FONT As String = "StrataFrame: Fonts"
        Public Const SFC_TEXT As String = "StrataFrame: Text"
        Public Const SFC_IMAGE As String = "StrataFrame: Image"
        Public Const SFC_BEHAVIOR As String = "StrataFrame: Behavior"
        Public Const SFC_TITLE As String = "StrataFrame: Title"
        Public Const SFC_DATA As String = "StrataFrame: Data"
        Public Const SFC_EVENTS As String = "StrataFrame: Events"

#End Region

#End Region

#Region "Descriptions"

        ''' <summary>
        ''' These are plain sentences with no format placeholders, so they can be used as
        ''' description text as written.
        ''' </summary>
        Public Const DESC_ROWPOPULATINGEVENT As String = "Raised for each row when populating the control which allows custom interaction on a per row basis."

        Public Const DESC_LISTPOPULATINGEVENT As String = "Raised once each time the list is being repopulated.  This event allows parameters to be specified to the PopulationDataSource settings method."

        Public Const DESC_ParetFormLoading As String = "Raised when the parent form is loading.  This is a great method to place initialization code."

#End Region

#Region " Registry Settings Constants "

        ''' <summary>
        ''' Registry Setting that stores the position of the side splitter on a browse window.  Used with Register___ methods.
        ''' </summary>
        Public Const REG_Browse_SideSplitterDistance As String = "SideSplitterDistance"

        ''' <summary>
        ''' Registry Setting that stores the position of the left splitter on a browse window.  Used with Register___ methods.
        ''' </summary>
        Public Const REG_Browse_LeftSplitterDistance As String = "LeftSplitterDistance"

        ''' <summary>
        ''' Registry Setting that stores the fields that are searched on a browse window.  Used with Register___ methods.
        ''' </summary>
        Public Const REG_Browse_SearchFields As String = "SearchFields"

#End Region

#Region "Assembly Names"

        ''' <summary>
        ''' The first three prefixes end in a dot, so a type name can be added directly. For
        ''' example, UIFormsNamespace &amp; "ComboBoxItem" gives
        ''' "VelmeNex.StrataFrame.UI.Windows.Forms.ComboBoxItem". ExtendedControlsNamespace at the
        ''' end of this region has no trailing dot, so the caller must add one.
        ''' </summary>
        Public Const UINamespace As String = "VelmeNex.StrataFrame.UI."
        Public Const UIFormsNamespace As String = "VelmeNex.StrataFrame.UI.Windows.Forms."
        Public Const EditorNamespace As String = "VelmeNex.StrataFrame.Extensibility."

        ''' <summary>
        ''' Each suffix starts with ", " so it can follow a full type name and form an
        ''' assembly-qualified name, e.g. UINamespace &amp; "X" &amp; UIAssembly. EditorAssemblyExt
        ''' gives a full identity with version, culture and key token. The other two give only a
        ''' simple assembly name.
        ''' </summary>
        Public Const EditorAssembly As String = ", VelmeNex StrataFrame UI Extended Design"
        Public Const EditorAssemblyExt As String = ", VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7"
        Public Const UIAssembly As String = ", VelmeNex StrataFrame UI"

        Public Const ExtendedControlsNamespace As String = "VelmeNex.StrataFrame.UI.Windows.Forms.Extended"

#End Region

#Region "Editors"

        ''' <summary>
        ''' Each string is a complete type name plus assembly, so the type is found by name when it
        ''' is loaded, not through a compile-time reference. The entries that give version and key
        ''' token must match that assembly's identity exactly. The entries that give only a simple
        ''' name do not pin a version.
        ''' </summary>
        Public Const EDIT_BindingPropertyEditor As String = "VelmeNex.StrataFrame.Extensibility.BindingPropertyEditor, VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7"
        Public Const EDIT_BusinessObjectTypeEditor As String = "VelmeNex.StrataFrame.Extensibility.BusinessObjectTypeEditor, VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7"
        Public Const EDIT_BindingFieldEditor As String = "VelmeNex.StrataFrame.Extensibility.BindingFieldEditor, VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7"
        Public Const EDIT_VisualStyleEditor As String = "VelmeNex.StrataFrame.Extensibility.VisualStyleEditor, VelmeNex StrataFrame UI Extended Design"
        Public Const EDIT_OverridableStyleEditor As String = "VelmeNex.StrataFrame.Extensibility.OverridableStyleValueEditor, VelmeNex StrataFrame UI Extended Design"
        Public Const EDIT_PopupGridEditor As String = "VelmeNex.StrataFrame.Extensibility.PopupGridEditor, VelmeNex StrataFrame UI Extended Design"
        Public Const EDIT_PropertyToLocalizeEditor As String = "VelmeNex.StrataFrame.Extensibility.PropertyToLocalizeEditor, VelmeNex StrataFrame Extensibility, Version=1.7.0.0, Culture=neutral, PublicKeyToken=99fe9917f71608a7"
        Public Const EDIT_LocalizationTypeEditor As String = "VelmeNex.StrataFrame.UI.LocalizationTypeEditor, VelmeNex StrataFrame UI"

#End Region

#Region "Designers"

        ''' <summary>
        ''' These use the same type-name-plus-assembly format as the editors.
        ''' </summary>
        Public Const DESIGN_MultipleAppearanceDesigner As String = "VelmeNex.StrataFrame.Extensibility.MultipleAppearanceDesigner, VelmeNex StrataFrame UI Extended Design"
        Public Const DESIGN_ParentLocalizationDesigner As String = "VelmeNex.StrataFrame.UI.Windows.Forms.ParentLocalizationDesigner, VelmeNex StrataFrame UI"
        Public Const DESIGN_LocalizationDesigner As String = "VelmeNex.StrataFrame.UI.Windows.Forms.LocalizationDesigner, VelmeNex StrataFrame UI"

#End Region

#Region "Converters"

        ''' <summary>
        ''' These use the same format. All three name the assembly by its simple name only.
        ''' </summary>
        Public Const CONVERT_VisualStyleConverter As String = "VelmeNex.StrataFrame.Extensibility.VisualStyleConverter, VelmeNex StrataFrame UI Extended Design"
        Public Const CONVERT_OverridableStyleValueConverter As String = "VelmeNex.StrataFrame.Extensibility.OverridableStyleValueConverter, VelmeNex StrataFrame UI Extended Design"
        Public Const CONVERT_GroupedPropertyConverter As String = "VelmeNex.StrataFrame.Extensibility.GroupedPropertyConverter, VelmeNex StrataFrame UI Extended Design"

#End Region

#Region " Design Constants "

        ''' <summary>
        ''' Flat UI
        ''' </summary>
        Public Const GB_BUFFERFLAT As Integer = 3
        ''' <summary>
        ''' Each _DOUBLED value is its base value times two (3 gives 6). The doubled values are
        ''' separate constants, so changing a base value does not change its doubled value.
        ''' </summary>
        Public Const GB_BUFFERFLAT_DOUBLED As Integer = 6

        ''' <summary>
        ''' Themed UI
        ''' </summary>
        Public Const GB_BUFFERTHEMED As Integer = 2
        ''' <summary>
        ''' Themed and Office use the same numbers (2 and 4), but they are independent constants and
        ''' can be changed one at a time.
        ''' </summary>
        Public Const GB_BUFFERTHEMED_DOUBLED As Integer = 4

        ''' <summary>
        ''' Office 2003 style
        ''' </summary>
        Public Const GB_BUFFEROFFICE As Integer = 2
        Public Const GB_BUFFEROFFICE_DOUBLED As Integer = 4

#End Region

        ''' <summary>
        ''' This private constructor, together with NotInheritable, stops any instance from being
        ''' created.
        ''' </summary>
        Private Sub New()
        End Sub

    End Class

End Namespace
