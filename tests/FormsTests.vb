Imports System.Reflection

''' <summary>
''' The start, DetailForm's checks and the mapping forms, driven without a data source: the lists a
''' source would fill are filled by hand.
''' </summary>
<TestFixture>
Public Class FormsTests

    ''' <summary>
    ''' Adds the value last and selects it. An empty combo first gets a "-" entry, so the pick lands
    ''' at index 1 and index 0 stays as the unpicked state, e.g. {"-", "FirstName"} with
    ''' SelectedIndex 1. The combo is returned so calls can be chained.
    ''' </summary>
    Private Shared Function Pick(ByVal combo As ComboBox, ByVal value As String) As ComboBox
        If combo.Items.Count = 0 Then combo.Items.Add("-")
        combo.Items.Add(value)
        combo.SelectedIndex = combo.Items.Count - 1
        Return combo
    End Function

    ''' <summary>
    ''' Only the group's direct children are taken, in the order of its Controls collection.
    ''' </summary>
    Private Shared Function Combos(ByVal group As Control) As List(Of ComboBox)
        Return group.Controls.OfType(Of ComboBox)().ToList()
    End Function

    <Test>
    Public Sub StartShowsTheSignInWindowAndClosingItEndsTheProgram()
        ' The program's entry point is declared on DirectoryForm, so creating and showing that
        ' form is the start being tested.
        Assert.That(GetType(DirectoryForm).Assembly.EntryPoint.DeclaringType, [Is].EqualTo(GetType(DirectoryForm)))
        Dim main As New DirectoryForm
        Dim owner As Form = Nothing
        ' The handler given with formType LoginForm records the sign-in window's owner and closes
        ' it. Closing it without signing in must leave the main form disposed.
        Ui.Run(Sub() main.Show(), handler:=Sub(login)
                                               owner = login.Owner
                                               login.Close()
                                           End Sub, formType:=GetType(LoginForm))
        Assert.That(owner, [Is].SameAs(main))
        Assert.That(AppState.CachedItems(0), [Is].SameAs(main))
        Assert.That(main.IsDisposed, [Is].True)
    End Sub

    <Test>
    Public Sub DetailFormChecksTheTableAndFirstKeyThenStoresThePairs()
        ' A plain form put in AppState.CachedItems before DetailForm opens is the page that Back
        ' must show again at the end.
        Ui.Reset(1)
        Dim previous As New Form
        AppState.CachedItems.Add(previous)
        Dim detail As New DetailForm
        detail.Show()
        Ui.Pump()
        ' Next is tried with nothing picked, then with only the table; each check stops at its own
        ' message.
        Dim messages = Ui.Run(Sub() Ui.Raise(detail, "BtnNext_Click"))
        Assert.That(messages, [Is].EqualTo({"Choose the table to read."}))
        Pick(detail.CboTable, "users.ini")
        Dim column1 = Ui.Field(Of ComboBox)(detail, "CboColumn1")
        messages = Ui.Run(Sub() Ui.Raise(detail, "BtnNext_Click"))
        Assert.That(messages, [Is].EqualTo({"Choose the first key's attribute and column."}))
        Pick(column1, "EmployeeID")
        ' Column 3 is picked but not its attribute. The stored pairs below show such a half pair
        ' is saved as empty strings, while pair 1 keeps whatever attribute1 shows.
        Pick(Ui.Field(Of ComboBox)(detail, "CboColumn3"), "Mail")
        Dim attribute1 = Ui.Field(Of ComboBox)(detail, "CboAttribute1")
        messages = Ui.Run(Sub() Ui.Raise(detail, "BtnNext_Click"))
        Assert.That(messages, [Is].Empty)
        ' A fresh DataSourceService must see the stored values, so they outlive the form and the
        ' instance that set them.
        Dim data As New DataSourceService
        Assert.That({data.TableName, data.KeyAttribute1, data.KeyColumn1, data.KeyAttribute2, data.KeyColumn2, data.KeyAttribute3, data.KeyColumn3},
                    [Is].EqualTo({"users.ini", attribute1.Text, "EmployeeID", "", "", "", ""}))
        ' A passing Next hides DetailForm, puts it last in CachedItems and opens a MainForm;
        ' Cancel there shows DetailForm again.
        Assert.That(detail.Visible, [Is].False)
        Assert.That(AppState.CachedItems(AppState.CachedItems.Count - 1), [Is].SameAs(detail))
        Dim opened = Ui.Opened(Of MainForm)()
        Assert.That(opened.Visible, [Is].True)
        Ui.Raise(opened, "CancelFormButton_Click")
        Assert.That(detail.Visible, [Is].True)
        Ui.Raise(detail, "BtnBack_Click")
        Assert.That(previous.Visible, [Is].True)
        previous.Hide()
    End Sub

    ''' <summary>
    ''' A pick in each mapping form reaches DirectoryMapper under the combo's own key, OK moves on
    ''' and Cancel comes back.
    ''' </summary>
    <Test>
    Public Sub MappingFormsCarryPicksForwardAndCancelGoesBack()
        Ui.Reset(1)
        Dim mainForm As New MainForm
        mainForm.Show()
        Ui.Pump()
        ' The first combo of each page is used whatever its name; its Name is the key expected in
        ' MappingKeys later.
        Dim first = Pick(Combos(mainForm.CriteriaGroup)(0), "FirstName")
        Ui.Raise(mainForm, "OkButton_Click")
        Dim criteria = Ui.Opened(Of SearchCriteriaForm)()
        Assert.That(mainForm.Visible, [Is].False)
        Dim second = Pick(Combos(Ui.Field(Of GroupBox)(criteria, "optionsGroup"))(0), "Department")
        Ui.Raise(criteria, "btnOk_Click")
        Dim last = Ui.Opened(Of MainForm2)()
        Dim third = Pick(Ui.Field(Of ComboBox)(last, "ComboField1"), "Phone")
        Ui.Raise(last, "BtnOk_Click")
        Dim run = Ui.Opened(Of DetailForm2)()
        Assert.That(run.Visible, [Is].True)

        Dim data As New DataSourceService
        ' Keys and columns are joined with commas in page order, e.g. the three picks give
        ' "FirstName,Department,Phone".
        Assert.That(data.MappingKeys, [Is].EqualTo(first.Name & "," & second.Name & "," & third.Name))
        Assert.That(data.MappedColumns, [Is].EqualTo("FirstName,Department,Phone"))
        For Each pair In {Tuple.Create(first.Name, "FirstName"), Tuple.Create(second.Name, "Department"), Tuple.Create(third.Name, "Phone")}
            Assert.That(ColumnFor(pair.Item1), [Is].EqualTo(pair.Item2), pair.Item1)
        Next

        ' Back and Cancel unwind the pages in reverse, each showing the page before it.
        Ui.Raise(run, "BtnBack_Click")
        Assert.That(last.Visible, [Is].True)
        Ui.Raise(last, "BtnCancel_Click")
        Assert.That(criteria.Visible, [Is].True)
        Ui.Raise(criteria, "btnCancel_Click")
        Assert.That(mainForm.Visible, [Is].True)
        mainForm.Hide()
    End Sub

    ''' <summary>The column DirectoryMapper keeps for the key whose ComboKey is this combo name.</summary>
    Private Shared Function ColumnFor(ByVal comboName As String) As String
        ' Finds the StringTable field whose name starts with ComboKey and whose value is the combo
        ' name. It cuts those eight letters off the field name, then reads DirectoryMapper's
        ' static field SourceColumn plus the rest plus Value; ComboKey12 would lead to
        ' SourceColumn12Value.
        For Each key As FieldInfo In GetType(StringTable).GetFields().Where(Function(f) f.Name.StartsWith("ComboKey"))
            If CStr(key.GetValue(Nothing)) = comboName Then
                Return CStr(GetType(DirectoryMapper).GetField("SourceColumn" & key.Name.Substring(8) & "Value").GetValue(Nothing))
            End If
        Next
        ' No matching key gives Nothing, which fails the caller's equality assert.
        Return Nothing
    End Function

    <Test>
    Public Sub MainForm2RefusesNothingMappedAndKeepsItsLevelRules()
        Ui.Reset(1)
        Dim form As New MainForm2
        form.Show()
        Ui.Pump()
        ' With nothing mapped, OK is refused with StringTable.LowLevel and the form stays shown.
        Dim messages = Ui.Run(Sub() Ui.Raise(form, "BtnOk_Click"))
        Assert.That(messages, [Is].EqualTo({StringTable.LowLevel}))
        Assert.That(form.Visible, [Is].True)

        Dim level3 = Pick(Ui.Field(Of ComboBox)(form, "ComboLevel3"), "A")
        Dim level4 = Ui.Field(Of ComboBox)(form, "ComboLevel4")
        Dim level5 = Ui.Field(Of ComboBox)(form, "ComboLevel5")
        ' Level 3 is put back to index 0, the unpicked entry, before levels 4 and 5 are picked.
        level3.SelectedIndex = 0
        Pick(level4, "B")
        messages = Ui.Run(Sub() Pick(level5, "C"))
        ' Picking level 5 while level 3 is unpicked gives OBL1 and resets level 4 to index 0, yet
        ' level 5 keeps its pick.
        Assert.That(messages, [Is].EqualTo({StringTable.OBL1}))
        Assert.That(level4.SelectedIndex, [Is].EqualTo(0))
        Assert.That(level5.SelectedIndex, [Is].GreaterThan(0))
        level4.SelectedIndex = level4.Items.Count - 1
        ' With level 4 set again, picking level 3 gives OBL2 and puts both level 3 and level 4
        ' back to index 0.
        messages = Ui.Run(Sub() level3.SelectedIndex = 1)
        Assert.That(messages, [Is].EqualTo({StringTable.OBL2}))
        Assert.That({level3.SelectedIndex, level4.SelectedIndex}, [Is].EqualTo({0, 0}))
        form.Hide()
    End Sub
End Class
