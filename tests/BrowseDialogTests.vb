Imports Microsoft.Win32
Imports VelmeNex.StrataFrame.UI

''' <summary>
''' The browse dialog over the test customers: searching, picking, cancelling, the remembered
''' layout and the field selection.
''' </summary>
Public Class BrowseDialogTests

#Region " Helpers "

    ''' <summary>
    ''' A dialog over Customers with a Name text field and a CustomerType enum field, results in
    ''' one Name column ordered by Name.
    ''' </summary>
    Private Shared Function NewDialog(ByVal Customers As CustomersBO, Optional ByVal RegistryKey As String = "") As BrowseDialog
        ' Ordering by Name is what makes every expected result string below run alphabetically,
        ' e.g. "Brown, Dana|Jones, Bob|Smith, Anna|Smithers, Carl" for a search with no criteria.
        Dim Dialog As New BrowseDialog With {.BusinessObjectToPopulate = Customers, .RegistryKey = RegistryKey, .OrderBy = "Name"}
        ' Field order sets the N of the txtN and lblN controls the tests look up: Name starts as
        ' field 0 and CustomerType as field 1.
        Dialog.SearchFields.Add(New SearchFieldItem With {.FieldName = "Name", .FieldLabelText = "Name:"})
        ' CustomerType is given as an enum type by full name, so the tests fill it with the enum's
        ' integer value through the ComboBox branch of Fill.
        Dialog.SearchFields.Add(New SearchFieldItem With {.FieldName = "CustomerType", .FieldLabelText = "Type:", .EnumType = GetType(CustomerTypes).FullName, .TopMostText = "(Any)"})
        ' One display field and one column, so Search reduces each result row to just the
        ' customer's name.
        Dialog.BrowseResultsLayout.DisplayFieldNames.Add("Name")
        Dialog.BrowseResultsLayout.BrowseColumns.Add(New BrowseColumnItem With {.ColumnHeaderText = "Name", .FormatString = "{0}"})
        Return Dialog
    End Function

    ''' <summary>
    ''' Runs ShowDialog and acts on the window once it shows; the act must close it.
    ''' </summary>
    Private Shared Function RunDialog(ByVal Dialog As BrowseDialog, ByVal Act As Action(Of BrowseDialogWindow)) As DialogResult
        ' Failure carries an exception out of the timer handler, which runs inside ShowDialog's
        ' message loop, so it can be rethrown after the dialog has closed.
        Dim Failure As Exception = Nothing
        Dim Result As DialogResult

        ' A Windows Forms timer ticks on the UI thread while ShowDialog pumps messages, so the act
        ' runs against the live modal window; the Using disposes the timer however ShowDialog
        ' ends.
        Using Tick As New Timer With {.Interval = 100}
            AddHandler Tick.Tick, Sub()
                                      ' Last takes the most recently opened browse window, which
                                      ' is taken as the one this ShowDialog put up.
                                      Dim Window As BrowseDialogWindow = Application.OpenForms.OfType(Of BrowseDialogWindow).Last
                                      ' Stopping first makes the act run once, even if it pumps
                                      ' messages for longer than the 100 ms interval.
                                      Tick.Stop()
                                      Try
                                          Act(Window)
                                      Catch ex As Exception
                                          Failure = ex
                                          ' Setting DialogResult ends the modal loop, so a failing
                                          ' act does not leave ShowDialog waiting; an act that
                                          ' returns without closing the window still would.
                                          Window.DialogResult = DialogResult.Abort
                                      End Try
                                  End Sub
            Tick.Start()
            Result = Dialog.ShowDialog()
        End Using
        ' The failure is rethrown wrapped, with the original as inner exception, so the test fails
        ' instead of seeing the Abort result.
        If Failure IsNot Nothing Then Throw New InvalidOperationException(Failure.Message, Failure)
        Return Result
    End Function

    Private Shared Function Shown(ByVal Dialog As BrowseDialog) As BrowseDialogWindow
        ' Opened modelessly, so a test can drive the window step by step without a timer; callers
        ' close it by disposing it in a Using block.
        Dim Window As New BrowseDialogWindow(Dialog, False)
        Window.Show()
        Return Window
    End Function

    Private Shared Iterator Function AllControls(ByVal Parent As Control) As IEnumerable(Of Control)
        ' Depth first, each control before its own children; the parent itself is not yielded.
        For Each Child As Control In Parent.Controls
            Yield Child
            For Each Descendant As Control In AllControls(Child)
                Yield Descendant
            Next
        Next
    End Function

    Private Shared Function Find(ByVal Parent As Control, ByVal Name As String) As Control
        ' Searches all descendants by Name and gives Nothing when none matches, which the txt2
        ' check in the field selection test relies on.
        Return Parent.Controls.Find(Name, True).FirstOrDefault
    End Function

    ''' <summary>
    ''' The toolbar or status bar item with the caption ("" for the status text).
    ''' </summary>
    Private Shared Function BarItem(ByVal Window As Form, ByVal Caption As String) As ToolStripItem
        ' Searches every ToolStrip in control order; an empty caption takes the first
        ' ToolStripLabel as the status text, and First throws InvalidOperationException when
        ' nothing matches.
        Return AllControls(Window).OfType(Of ToolStrip).SelectMany(Function(Strip) Strip.Items.Cast(Of ToolStripItem)).First(Function(Item) If(Caption = "", TypeOf Item Is ToolStripLabel, Item.Text = Caption))
    End Function

    ''' <summary>
    ''' Types a value into the search field with the index as a user would.
    ''' </summary>
    Private Shared Sub Fill(ByVal Window As Form, ByVal Index As Integer, ByVal Value As String)
        ' Index is the N of txtN, the position the window gave the field, so after a reorder or a
        ' field selection it follows the new order.
        Dim Input As Control = Find(Window, "txt" & Index)
        If TypeOf Input Is DateTimePicker Then
            ' Date.Parse reads the text in the current culture; Checked is set too because a
            ' picker showing a check box reports no value while unchecked.
            CType(Input, DateTimePicker).Value = Date.Parse(Value)
            CType(Input, DateTimePicker).Checked = True
        ElseIf TypeOf Input Is ComboBox Then
            ' The combo's values are integers, so Value must be numeric text such as
            ' CInt(CustomerTypes.Government).ToString; other text makes CInt throw
            ' InvalidCastException.
            CType(Input, ComboBox).SelectedValue = CInt(Value)
        Else
            ' Setting Text raises TextChanged just as typing would.
            Input.Text = Value
        End If
    End Sub

    ''' <summary>
    ''' Clicks Search and returns the rows of the results, their columns joined by "/".
    ''' </summary>
    Private Shared Function Search(ByVal Window As Form) As String
        Dim Results As DataTable

        ' The click runs the search before returning, so the list's data source already holds the
        ' new results on the next line.
        BarItem(Window, "Search").PerformClick()
        Results = CType(AllControls(Window).OfType(Of EnhancedList).First.DataSource, DataTable)
        ' Columns before ColTag are the shown ones, so a row ("Smith, Anna", "Retail", then tag
        ' columns) gives "Smith, Anna/Retail"; no rows give "", which the tests use for an empty
        ' result.
        Return String.Join("|", Results.Rows.Cast(Of DataRow).Select(Function(Row) String.Join("/", Row.ItemArray.Take(Results.Columns.IndexOf("ColTag")))))
    End Function

    ''' <summary>
    ''' Opens the Search Fields drop-down, acts on its selection list, and closes it.
    ''' </summary>
    Private Shared Sub SelectFields(ByVal Window As Form, ByVal Act As Action(Of DevExpress.XtraEditors.CheckedListBoxControl, Control))
        Dim Button As ToolStripSplitButton = CType(BarItem(Window, "Search Fields"), ToolStripSplitButton)
        Dim Selection As Control

        ' The drop-down is shown first so its hosted panel is laid out on screen, which the Reset
        ' bounds check in the field selection test needs.
        Button.ShowDropDown()
        ' The first drop-down item hosts the whole selection panel; lstFields and the buttons are
        ' looked up inside it.
        Selection = CType(Button.DropDown.Items(0), ToolStripControlHost).Control
        Act(CType(Find(Selection, "lstFields"), DevExpress.XtraEditors.CheckedListBoxControl), Selection)
        ' Assertions after SelectFields see the window once the drop-down has closed; if the act
        ' throws, the drop-down is left open.
        Button.HideDropDown()
    End Sub

#End Region

    <Fact>
    Public Sub SearchFindsTheSmithsAndOkCopiesThemOnTheSelectedRow()
        Using Connection = TestDatabase.Open()
            Dim Customers As New CustomersBO
            Dim Found As String = "", Status As String = ""
            ' The act fills Name with "Sm", searches, reads the status text, focuses a row and
            ' clicks OK, which must close the dialog for RunDialog to return.
            Dim Result As DialogResult = RunDialog(NewDialog(Customers), Sub(Window)
                                                                             Fill(Window, 0, "Sm")
                                                                             Found = Search(Window)
                                                                             Status = BarItem(Window, "").Text
                                                                             ' Row handle 1 is the second row of the Name-ordered
                                                                             ' results, Smithers, Carl; after OK the business
                                                                             ' object holds both found rows and must sit on this
                                                                             ' one.
                                                                             AllControls(Window).OfType(Of EnhancedList).First.InternalGridView.FocusedRowHandle = 1
                                                                             CType(Find(Window, "cmdOK"), Button).PerformClick()
                                                                         End Sub)

            Assert.Equal(DialogResult.OK, Result)
            Assert.Equal("Smith, Anna|Smithers, Carl", Found)
            ' \S+ accepts any elapsed time text, since the seconds vary from run to run.
            Assert.Matches("^2 results found in \S+ seconds$", Status)
            Assert.Equal(2, Customers.Count)
            Assert.Equal("Smithers, Carl", Customers.Name)
        End Using
    End Sub

    <Fact>
    Public Sub ASecondWindowShowsTheFieldOrderAndSplitterTheFirstSaved()
        ' A fresh key per run, the Guid in N format, keeps this test from reading a layout saved
        ' by an earlier run or another test.
        Dim Key As String = "Software\VelmeNexTests\Browse" & Guid.NewGuid().ToString("N")

        Try
            Using Connection = TestDatabase.Open()
                Using First As BrowseDialogWindow = Shown(NewDialog(New CustomersBO, Key))
                    ' Moving the selected second field up swaps the order, so CustomerType becomes
                    ' field 0 and Name field 1.
                    SelectFields(First, Sub(List, Selection)
                                            List.SelectedIndex = 1
                                            CType(Find(Selection, "cmdMoveUp"), Button).PerformClick()
                                        End Sub)
                    CType(Find(First, "LeftSplit"), DevExpress.XtraEditors.SplitContainerControl).SplitterPosition = 120
                    ' The first window is closed before the second opens, so whatever it stores
                    ' under Key is in place when the second reads it.
                    First.Close()
                End Using
                Using Second As BrowseDialogWindow = Shown(NewDialog(New CustomersBO, Key))
                    Assert.Equal("Type:", Find(Second, "lbl0").Text)
                    Assert.Equal("Name:", Find(Second, "lbl1").Text)
                    Assert.Equal(120, CType(Find(Second, "LeftSplit"), DevExpress.XtraEditors.SplitContainerControl).SplitterPosition)
                End Using
            End Using
        Finally
            ' False lets the cleanup pass silently when nothing was written under Key.
            Registry.CurrentUser.DeleteSubKeyTree(Key, False)
        End Try
    End Sub

    ''' <summary>
    ''' The Id cases show the test data: 1 Smith, Anna, 2 Jones, Bob, 3 Smithers, Carl, 4 Brown,
    ''' Dana; e.g. LessThanOrEqualTo 2 gives ids 1 and 2, listed by name as Jones, Bob then Smith,
    ''' Anna.
    ''' </summary>
    <Theory>
    <InlineData("Name", BrowseDialogAllSearchTypes.Exact, "Jones, Bob", "Jones, Bob")>
    <InlineData("Name", BrowseDialogAllSearchTypes.BeginsWith, "Smith", "Smith, Anna|Smithers, Carl")>
    <InlineData("Name", BrowseDialogAllSearchTypes.EndsWith, "Dana", "Brown, Dana")>
    <InlineData("Name", BrowseDialogAllSearchTypes.Contains, "ne", "Jones, Bob")>
    <InlineData("CustomerId", BrowseDialogAllSearchTypes.Equals, "2", "Jones, Bob")>
    <InlineData("CustomerId", BrowseDialogAllSearchTypes.GreaterThan, "2", "Brown, Dana|Smithers, Carl")>
    <InlineData("CustomerId", BrowseDialogAllSearchTypes.GreaterThanOrEqualTo, "4", "Brown, Dana")>
    <InlineData("CustomerId", BrowseDialogAllSearchTypes.LessThan, "2", "Smith, Anna")>
    <InlineData("CustomerId", BrowseDialogAllSearchTypes.LessThanOrEqualTo, "2", "Jones, Bob|Smith, Anna")>
    <InlineData("Since", BrowseDialogAllSearchTypes.GreaterThan, "2021-01-01", "Brown, Dana|Jones, Bob")>
    <InlineData("Since", BrowseDialogAllSearchTypes.Equals, "2020-01-15 14:30", "Smith, Anna")>
    Public Sub EachSearchTypeAddsItsCriterion(ByVal FieldName As String, ByVal SearchType As BrowseDialogAllSearchTypes, ByVal Value As String, ByVal Expected As String)
        Using Connection = TestDatabase.Open()
            Dim Dialog As BrowseDialog = NewDialog(New CustomersBO)
            ' The one remaining field becomes field 0, so its input is txt0 and its search type
            ' combo adv0.
            Dialog.SearchFields.Clear()
            Dialog.SearchFields.Add(New SearchFieldItem With {.FieldName = FieldName, .FieldLabelText = FieldName})
            Using Window As BrowseDialogWindow = Shown(Dialog)
                ' Advanced mode is switched on so the per-field search type combo is used; its
                ' SelectedValue takes the enum value.
                CType(Find(Window, "chkAdvanced"), CheckEdit).Checked = True
                CType(Find(Window, "adv0"), ComboBox).SelectedValue = SearchType
                Fill(Window, 0, Value)
                Assert.Equal(Expected, Search(Window))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub EmptyFieldsAddNoCriterionOkWaitsForRowsAndClearEmptiesTheFields()
        Using Connection = TestDatabase.Open(), Window As BrowseDialogWindow = Shown(NewDialog(New CustomersBO))
            ' With no rows yet, OK starts disabled.
            Assert.False(Find(Window, "cmdOK").Enabled)
            ' Blank Name and an unchosen type add no criterion, so all four customers come back.
            Assert.Equal("Brown, Dana|Jones, Bob|Smith, Anna|Smithers, Carl", Search(Window))
            Fill(Window, 1, CInt(CustomerTypes.WholesaleBuyer).ToString)
            Assert.Equal("Jones, Bob", Search(Window))
            Fill(Window, 0, "Sm")
            ' Name "Sm" and the WholesaleBuyer type must both hold and no customer matches both,
            ' so OK stays disabled with an empty result.
            Assert.Equal("", Search(Window))
            Assert.False(Find(Window, "cmdOK").Enabled)
            BarItem(Window, "Clear").PerformClick()
            Assert.Equal("", Find(Window, "txt0").Text)
            ' All four rows again shows Clear reset the type field too, since the type filter
            ' alone would leave only Jones, Bob.
            Assert.Equal(4, Search(Window).Split("|"c).Length)
        End Using
    End Sub

    <Fact>
    Public Sub AHiddenFieldLeavesEachCriterionOnItsFieldAndABadNumberClosesTheWaitWindow()
        Using Connection = TestDatabase.Open()
            Dim Dialog As BrowseDialog = NewDialog(New CustomersBO)
            ' Name stays in SearchFields but hidden, so CustomerType keeps index 1 and the added
            ' CustomerId gets index 2.
            Dialog.SearchFields(0).Visible = False
            Dialog.SearchFields.Add(New SearchFieldItem With {.FieldName = "CustomerId", .FieldLabelText = "Id:"})
            Using Window As BrowseDialogWindow = Shown(Dialog)
                Fill(Window, 1, CInt(CustomerTypes.Government).ToString)
                ' Government matches only Smithers, Carl, which shows the value went to
                ' CustomerType and not to a shifted field.
                Assert.Equal("Smithers, Carl", Search(Window))
                Fill(Window, 2, "x")
                ' Non-numeric text for the id field makes the search throw FormatException out of
                ' the click, and no owned form may remain open afterwards.
                Assert.Throws(Of FormatException)(Sub() Search(Window))
                Assert.Empty(Window.OwnedForms)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub CancelLeavesTheBusinessObjectAlone()
        Using Connection = TestDatabase.Open()
            Dim Customers As New CustomersBO
            ' Preloading the business object with the one WholesaleBuyer customer gives a state
            ' Cancel must not change.
            Customers.FillByType(CustomerTypes.WholesaleBuyer)
            Dim Result As DialogResult = RunDialog(NewDialog(Customers), Sub(Window)
                                                                             Fill(Window, 0, "Sm")
                                                                             Search(Window)
                                                                             CType(Find(Window, "cmdCancel"), Button).PerformClick()
                                                                         End Sub)

            Assert.Equal(DialogResult.Cancel, Result)
            ' Still one row, Jones, Bob, though the dialog had found Smith, Anna and Smithers,
            ' Carl before Cancel.
            Assert.Equal(1, Customers.Count)
            Assert.Equal("Jones, Bob", Customers.Name)
        End Using
    End Sub

    <Fact>
    Public Sub ExplicitColumnsTakeTheTextRowPopulatingGives()
        Using Connection = TestDatabase.Open()
            Dim Dialog As BrowseDialog = NewDialog(New CustomersBO)
            Dim Found As String = ""
            ' The explicit column is column 1, after Name, and gets its text only from the
            ' RowPopulating handler.
            Dialog.BrowseResultsLayout.BrowseColumns.Add(New BrowseColumnItem With {.ColumnHeaderText = "Type", .PopulationType = ListViewColumnPopulationType.Explicit})
            ' Casting the stored CustomerType to the enum turns it into its name, e.g. Retail.
            AddHandler Dialog.RowPopulating, Sub(e) e.Values.ItemByColumnIndex(1).DisplayValue = CType(e.BusinessObject("CustomerType"), CustomerTypes).ToString
            RunDialog(Dialog, Sub(Window)
                                  Fill(Window, 0, "Smith")
                                  Found = Search(Window)
                                  ' Closing the window ends ShowDialog; its result is not checked
                                  ' here.
                                  Window.Close()
                              End Sub)

            Assert.Equal("Smith, Anna/Retail|Smithers, Carl/Government", Found)
        End Using
    End Sub

    <Fact>
    Public Sub FieldSelectionRebuildsTheVisibleFieldsFirst()
        Using Connection = TestDatabase.Open()
            Dim Dialog As BrowseDialog = NewDialog(New CustomersBO)
            ' A third field, CustomerId, so unchecking Name leaves two fields to renumber.
            Dialog.SearchFields.Add(New SearchFieldItem With {.FieldName = "CustomerId", .FieldLabelText = "Id:"})
            Using Window As BrowseDialogWindow = Shown(Dialog)
                SelectFields(Window, Sub(List, Selection)
                                         Dim Reset As Control = Find(Selection, "cmdResetFields")
                                         ' The drop-down is a top-level window whose Bounds are in
                                         ' screen coordinates, so the Reset button's screen
                                         ' rectangle must lie within it.
                                         Assert.True(Selection.Parent.Bounds.Contains(Reset.RectangleToScreen(Reset.ClientRectangle)), "Reset lies outside the drop-down")
                                         ' Unchecking item 0 leaves Type and Id, which the window
                                         ' renumbers from 0, so txt2 no longer exists.
                                         List.SetItemChecked(0, False)
                                     End Sub)

                Assert.Equal("Type:", Find(Window, "lbl0").Text)
                Assert.Equal("Id:", Find(Window, "lbl1").Text)
                Assert.Null(Find(Window, "txt2"))
                ' Index 1 is now Id, and id 3 is Smithers, Carl.
                Fill(Window, 1, "3")
                Assert.Equal("Smithers, Carl", Search(Window))
            End Using
        End Using
    End Sub

End Class
