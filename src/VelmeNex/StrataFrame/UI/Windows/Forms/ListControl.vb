Imports VelmeNex.StrataFrame.Business
Imports VelmeNex.StrataFrame.Tools

Namespace Global.VelmeNex.StrataFrame.UI.Windows.Forms

    ''' <summary>
    ''' Fills list controls from their population settings.
    ''' </summary>
    Public NotInheritable Class ListControl

#Region " Constructors "

        ''' <summary>
        ''' Private, so the class is used only through its Shared members.
        ''' </summary>
        Private Sub New()
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Fills the list as its PopulationType says: from the enum named by PopulationEnumName,
        ''' or from the business object of PopulationDataSourceSettings, whose method gets
        ''' Parameters or, when they are fewer than it takes, the values of ListPopulating. A list
        ''' of PopulationType None is left as it is. Failures raise a UIException holding the cause.
        ''' </summary>
        Public Shared Sub PopulateCombo(ByVal Control As IListControl, ByVal Parameters() As Object)
            ' Any other PopulationType, including None, falls through without touching the list.
            Select Case Control.PopulationType
                Case ListPopulationType.EnumType
                    PopulateFromEnum(Control)
                Case ListPopulationType.BusinessObject
                    PopulateFromBusinessObject(Control, Parameters)
            End Select
        End Sub

        Private Shared Sub PopulateFromEnum(ByVal Control As IListControl)
            ' A name that resolves to nothing, or to a type that is not an enum, throws
            ' UIException before the list is touched.
            Dim EnumType As Type = Common.GetTypeFromReferencedAssemblies(Control.PopulationEnumName)
            Dim SortDirection As SortOrder = SortOrder.None

            If EnumType Is Nothing OrElse Not EnumType.IsEnum Then
                Throw New UIException("Populating the list failed.  The enum '" & Control.PopulationEnumName & "' could not be found.")
            End If
            If Control.Sorted Then SortDirection = Control.SortDirection

            ' EndUpdate sits in Finally, so the control resumes drawing even when building the
            ' list throws.
            Control.BeginUpdate()
            Try
                Common.BuildDataTableFromEnum(EnumType, SortDirection, Control, Control.EnumItemsToOmit, Control.EnumSeparatePascalCase, Control.EnumTreatNumberAsCap, Control.EnumSeparateOccurences, Control.TopMostItem, Control.ValueMemberDataType)
            Finally
                Control.EndUpdate()
            End Try
        End Sub

        ''' <summary>
        ''' Lists the display and value members of each record that the settings' method fills,
        ''' in the method's order, after the top-most item.
        ''' </summary>
        Private Shared Sub PopulateFromBusinessObject(ByVal Control As IListControl, ByVal Parameters() As Object)
            Dim Settings As ListPopulationSettings = Control.PopulationDataSourceSettings
            Dim BusinessObject As BusinessLayer
            Dim Table As New DataTable("ListItems")
            Dim Index As Integer

            Try
                ' Creation and fill share one Try. Any failure becomes one UIException with the
                ' original as InnerException: a type name not found, a type that is not a
                ' BusinessLayer, or a missing method or type. An exception thrown inside the
                ' invoked method reaches here wrapped in a TargetInvocationException.
                BusinessObject = DirectCast(Activator.CreateInstance(Common.GetTypeFromReferencedAssemblies(Settings.BusinessObjectType)), BusinessLayer)
                ExecuteFillMethod(Control, BusinessObject, Settings.MethodToExecute, Parameters)
            Catch ex As Exception
                Throw New UIException("Populating the list failed.  Could not create and fill the business object of type '" & Settings.BusinessObjectType & "'.", ex)
            End Try

            ' The fixed column names "Display" and "Value" are the ones passed to SetDataSource
            ' below. Value is typed Object so it can hold any field type.
            Table.Columns.Add("Display", GetType(String))
            Table.Columns.Add("Value", GetType(Object))
            ' Only the top-most item's value is cast to ValueMemberDataType. Record values are
            ' added exactly as the business object returns them.
            If Control.TopMostItem IsNot Nothing AndAlso Not Control.TopMostItem.IsEmpty Then
                Table.Rows.Add(Control.TopMostItem.Display, Common.CastListValue(Control.TopMostItem.Value, Common.GetListValueType(Control.ValueMemberDataType)))
            End If
            ' Each record is visited by moving the local business object's position. Zero records
            ' leave only the top-most item, if there is one.
            For Index = 0 To BusinessObject.Count - 1
                BusinessObject.MoveAbsolute(Index)
                ' Convert.ToString turns a DBNull display value into an empty string.
                Table.Rows.Add(Convert.ToString(BusinessObject(Settings.DisplayMember)), BusinessObject(Settings.ValueMember))
            Next

            Control.BeginUpdate()
            Try
                Control.SetDataSource(Table, "Display", "Value")
            Finally
                Control.EndUpdate()
            End Try
        End Sub

        ''' <summary>
        ''' Calls the method that MethodToExecute ("Name;Type1,Type2") names on the business object.
        ''' </summary>
        Private Shared Sub ExecuteFillMethod(ByVal Control As IListControl, ByVal BusinessObject As BusinessLayer, ByVal MethodToExecute As String, ByVal Parameters() As Object)
            ' For example, "FillByStatus;System.Int32,System.String" looks up FillByStatus(Int32,
            ' String). Text without ";" looks for a parameterless overload.
            Dim Parts As String() = MethodToExecute.Split(";"c)
            Dim TypeNames As String() = New String() {}
            Dim ParameterTypes As Type()
            Dim Method As System.Reflection.MethodInfo
            Dim Args As ListPopulatingEventArgs
            Dim Index As Integer

            ' RemoveEmptyEntries makes "Name;" or a trailing comma add no types.
            If Parts.Length > 1 Then TypeNames = Parts(1).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            ' With zero type names the upper bound is -1, which gives an empty array, the form
            ' GetMethod needs to find a parameterless overload.
            ReDim ParameterTypes(TypeNames.Length - 1)
            For Index = 0 To TypeNames.Length - 1
                ParameterTypes(Index) = Common.GetTypeFromReferencedAssemblies(TypeNames(Index).Trim())
                If ParameterTypes(Index) Is Nothing Then
                    Throw New UIException("Type '" & TypeNames(Index) & "' could not be found.")
                End If
            Next

            ' GetMethod matches the exact parameter types, so only that overload is taken. The
            ' name match is case-sensitive and covers only public methods.
            Method = BusinessObject.GetType().GetMethod(Parts(0).Trim(), ParameterTypes)
            If Method Is Nothing Then
                Throw New UIException("The business object has no method '" & MethodToExecute & "'.")
            End If

            ' When the method takes parameters and Parameters is Nothing or shorter than that
            ' count, ListPopulating handlers supply every value. The event gets one
            ' ListParameterItem per parameter type. For example, a two-parameter method called
            ' with one value ignores that value.
            If ParameterTypes.Length > 0 AndAlso (Parameters Is Nothing OrElse Parameters.Length < ParameterTypes.Length) Then
                Args = New ListPopulatingEventArgs()
                For Index = 0 To ParameterTypes.Length - 1
                    Args.Parameters.Add(New ListParameterItem(ParameterTypes(Index)))
                Next
                Control.RaiseListPopulatingEvent(Args)
                Method.Invoke(BusinessObject, Args.ToValueArray())
            ElseIf ParameterTypes.Length > 0 Then
                ' Parameters are passed as given. A count different from the method's makes Invoke
                ' throw, which the caller reports as a UIException.
                Method.Invoke(BusinessObject, Parameters)
            Else
                Method.Invoke(BusinessObject, New Object() {})
            End If
        End Sub

#End Region

    End Class

End Namespace
