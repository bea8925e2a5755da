Imports System.DirectoryServices
Imports System.IO
Imports System.Reflection

''' <summary>Modes 1-3: list page, Browse, RecordListForm, update. Own DSNs on copies of the samples.</summary>
<TestFixture>
Public Class OdbcTests
    ''' <summary>
    ''' Hidden reaches the private instance fields and methods of the dialog classes used in the
    ''' Browse test. Password is the one directory password every sign-in here uses.
    ''' </summary>
    Private Const Hidden = BindingFlags.NonPublic Or BindingFlags.Instance, Password = "Pa55word.2026"
    ''' <summary>
    ''' The three arrays are indexed by mode 1 to 3, with an empty entry 0 so a mode number indexes
    ''' them directly. Only mode 1's sample sits in a subfolder, because its source is a folder
    ''' rather than a file.
    ''' </summary>
    Private Shared ReadOnly Samples() As String = {"", "folder/users.ini", "users.xls", "users.mdb"}
    Private Shared ReadOnly Adders() As String = {"", "AddCsvDsn", "AddExcelDsn", "AddAccessDsn"}
    Private Shared ReadOnly Removers() As String = {"", "RemoveCsvDsn", "RemoveExcelDsn", "RemoveAccessDsn"}
    ''' <summary>
    ''' added holds a (mode, name) pair for every name handed out, registered or not, and folders
    ''' every temporary copy; the TearDown empties both.
    ''' </summary>
    Private ReadOnly added As New List(Of Tuple(Of Integer, String)), folders As New List(Of String)

    <TearDown>
    Public Sub RemoveWhatWasAdded()
        ' Each name is removed with its own mode's remover and an empty source; folders are then
        ' deleted with their contents.
        added.ForEach(Sub(d) Configure(Removers(d.Item1), d.Item2, ""))
        folders.ForEach(Sub(d) Directory.Delete(d, True))
        added.Clear()
        folders.Clear()
        ' Forms still open are hidden so the next test starts with nothing visible.
        Application.OpenForms.Cast(Of Form)().ToList().ForEach(Sub(f) f.Hide())
    End Sub

    Private Function NewName(mode As Integer) As String
        ' The name is "OdbcTest", the mode digit and six hex characters of a new GUID. It is
        ' recorded for cleanup before it is used, so even a name whose save fails gets removed.
        added.Add(Tuple.Create(mode, "OdbcTest" & mode & Guid.NewGuid().ToString("N").Substring(0, 6)))
        Return added.Last().Item2
    End Function

    ''' <summary>A copy of the mode's sample in a folder of its own: the folder (mode 1) or the file.</summary>
    Private Function NewSource(mode As Integer) As String
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "odbctest-" & Guid.NewGuid().ToString("N"))).FullName
        folders.Add(folder)
        ' Only the file name is kept, so mode 1's sample lands directly in the new folder without
        ' its subfolder.
        Dim target = Path.Combine(folder, Path.GetFileName(Samples(mode)))
        ' The samples are read from a folder four levels above the test output directory.
        File.Copy(Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../.run/odbc/sample", Samples(mode)), target)
        ' Mode 1 returns the folder, since its source is a folder of text files; modes 2 and 3
        ' return the copied file.
        Return If(mode = 1, folder, target)
    End Function

    ''' <summary>Calls the DsnConfigurator routine the forms call for the mode.</summary>
    Private Shared Sub Configure(routine As String, name As String, source As String)
        ' DsnConfigurator is looked up by name in the program's assembly. Passing True to
        ' CreateInstance allows a non-public constructor.
        Dim configurator = GetType(DirectoryForm).Assembly.GetTypes().First(Function(t) t.Name = "DsnConfigurator")
        Dim method = configurator.GetMethod(routine)
        ' The third argument follows the routine's own signature: 0 when it takes an Integer,
        ' otherwise a new Form.
        method.Invoke(Activator.CreateInstance(configurator, True), {name, source, If(method.GetParameters()(2).ParameterType Is GetType(Integer), CObj(0), New Form)})
    End Sub

    Private Function AddDsn(mode As Integer) As String()
        ' dsn(0) is the name and dsn(1) the source, the same order as a list row, so Join(dsn,
        ' "|") equals that row.
        Dim dsn = {NewName(mode), NewSource(mode)}
        Configure(Adders(mode), dsn(0), dsn(1))
        Return dsn
    End Function

    Private Shared Function Save(main As DirectoryForm, name As String, Optional source As String = Nothing) As List(Of String)
        ' Nothing leaves a box as it is, so a caller editing a source can change only its name or
        ' only its path.
        If name IsNot Nothing Then Ui.Field(Of TextBox)(main, "txtSourceName").Text = name
        If source IsNot Nothing Then Ui.Field(Of TextBox)(main, "txtPath").Text = source
        Return Ui.Run(Sub() Ui.Raise(main, "btnSave_Click"))
    End Function

    Private Shared Function Rows(main As DirectoryForm) As List(Of String)
        ' Each row reads "name|path" from the item text and its first subitem.
        Return Ui.Field(Of ListView)(main, "lvwDataSources").Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "|" & i.SubItems(1).Text).ToList()
    End Function

    Private Shared Sub Choose(main As DirectoryForm, name As String, Optional modify As Boolean = False)
        For Each item As ListViewItem In Ui.Field(Of ListView)(main, "lvwDataSources").Items
            ' Only rows whose text equals the name stay selected; passing Nothing deselects every
            ' row.
            item.Selected = (item.Text = name)
        Next
        If modify Then Ui.Raise(main, "btnModify_Click")
    End Sub

    <Test>
    Public Sub AListModeWithNoDataSourcesShowsAnEmptyList()
        Assert.That(Rows(Ui.ModePage(1)), [Is].Empty)
    End Sub

    <Test>
    Public Sub ListPageShowsAddsRenamesRepointsAndDeletesInEachMode()
        Dim existing = {Nothing, AddDsn(1), AddDsn(2), AddDsn(3)}
        Dim main = Ui.ModePage(1)
        For mode = 1 To 3
            Ui.Field(Of ComboBox)(main, "cboMode").SelectedIndex = mode
            ' mode Mod 3 + 1 gives the next mode round the ring, 1→2, 2→3, 3→1, whose DSN must not
            ' appear on this mode's page.
            Assert.That(Rows(main), Has.Member(Join(existing(mode), "|")).And.No.Member(Join(existing(mode Mod 3 + 1), "|")))
            ' All names and copies are made before any save, so every one is already registered
            ' for cleanup if an assert stops the loop.
            Dim name = NewName(mode), renamed = NewName(mode), source = NewSource(mode), other = NewSource(mode)
            Dim another = NewName(mode), moved = NewName(mode), third = NewSource(mode), fourth = NewSource(mode)
            Assert.That(Save(main, name, source), [Is].Empty)
            Assert.That(Rows(main), Has.Member(name & "|" & source))
            ' Modify with a new name only must keep the path and leave no row under the old name.
            Choose(main, name, True)
            Assert.That(Save(main, renamed), [Is].Empty)
            Assert.That(Rows(main), Has.Member(renamed & "|" & source).And.None.StartsWith(name & "|"))
            Choose(main, renamed, True)
            ' Modify with a new path only keeps the name and drops the old path's row.
            Assert.That(Save(main, Nothing, other), [Is].Empty)
            Assert.That(Rows(main), Has.Member(renamed & "|" & other).And.No.Member(renamed & "|" & source))
            ' The edit is over: a new source is added beside it; renaming and re-pointing at once
            ' leaves one row.
            Assert.That(Save(main, another, third), [Is].Empty)
            Assert.That(Rows(main), Has.Member(renamed & "|" & other).And.Member(another & "|" & third))
            ' The row count is taken here so renaming and re-pointing in one save is shown to
            ' replace the row rather than add one.
            Dim count = Rows(main).Count
            Choose(main, another, True)
            Assert.That(Save(main, moved, fourth), [Is].Empty)
            Assert.That(Rows(main), Has.Member(moved & "|" & fourth).And.None.StartsWith(another & "|"))
            Assert.That(Rows(main).Count, [Is].EqualTo(count))
            Choose(main, renamed)
            ' Delete runs with DialogResult.Yes passed along and must give exactly the message ᥪᙅ,
            ' after which no row carries the name.
            Assert.That(Ui.Run(Sub() Ui.Raise(main, "btnDelete_Click"), DialogResult.Yes), [Is].EqualTo({StringTable.ᥪᙅ}))
            Assert.That(Rows(main), Has.None.StartsWith(renamed & "|"))
        Next
    End Sub

    <Test>
    Public Sub SaveRefusesMissingUnknownAndDuplicateSourcesAndCancelRestoresThePage()
        ' One existing DSN supplies a name and a path that are already taken.
        Dim dsn = AddDsn(1)
        Dim main = Ui.ModePage(1)
        Dim count = Rows(main).Count
        ' Five refusals, one message each: an empty name and an empty path both give ᙊᙆ. The
        ' others are a path with "x" appended to the existing one, the taken name, and the taken
        ' path under a new name.
        For Each attempt In {({"", NewSource(1), StringTable.ᙊᙆ}), ({NewName(1), "", StringTable.ᙊᙆ}), ({NewName(1), dsn(1) & "x", StringTable.ᙈᙆ}),
                             ({dsn(0), NewSource(1), StringTable.ᙆᙆ}), ({NewName(1), dsn(1), StringTable.ᙄᙆ})}
            Assert.That(Save(main, attempt(0), attempt(1)), [Is].EqualTo({attempt(2)}), attempt(2))
            ' A refused save must not change the row count.
            Assert.That(Rows(main).Count, [Is].EqualTo(count))
        Next
        ' With no row selected, Modify and Delete each answer with their own message.
        Choose(main, Nothing)
        Assert.That(Ui.Run(Sub() Ui.Raise(main, "btnModify_Click")), [Is].EqualTo({StringTable.ᙖᙆ}))
        Assert.That(Ui.Run(Sub() Ui.Raise(main, "btnDelete_Click")), [Is].EqualTo({StringTable.ᥨᙅ}))
        Choose(main, dsn(0), True)
        ' Saving while modifying, with nothing typed in, is refused with ᥰᙅ.
        Assert.That(Save(main, Nothing), [Is].EqualTo({StringTable.ᥰᙅ}))
        ' Cancelling the edit clears both boxes and puts the Save and group captions back. It
        ' re-enables Modify and Next, disables itself and leaves the DSN row as it was.
        Ui.Raise(main, "btnCancelEdit_Click")
        ' c reads any named control as Control so Text and Enabled can be compared in one array.
        Dim c = Function(n As String) Ui.Field(Of Control)(main, n)
        Assert.That({c("txtSourceName").Text, c("txtPath").Text, c("btnSave").Text, c("grpSource").Text}, [Is].EqualTo({"", "", StringTable.ᙙᙆ, StringTable.ᙞᙆ}))
        Assert.That({c("btnModify").Enabled, c("btnNext").Enabled, c("btnCancelEdit").Enabled}, [Is].EqualTo({True, True, False}))
        Assert.That(Rows(main), Has.Member(Join(dsn, "|")))
    End Sub

    ''' <summary>Under Mono both dialogs are a CommonDialog.DialogForm: type the choice, click OK / Open.</summary>
    <Test>
    Public Sub BrowsePicksAFolderOrAFileWithTheModesFilter()
        ' DialogForm is a private nested type of CommonDialog, so it is fetched by reflection and
        ' passed as the form type to wait for.
        Dim dialogForm = GetType(CommonDialog).GetNestedType("DialogForm", BindingFlags.NonPublic)
        Dim filters As New List(Of String)
        AddDsn(1)
        Dim main = Ui.ModePage(1)
        For mode = 1 To 3
            Ui.Field(Of ComboBox)(main, "cboMode").SelectedIndex = mode
            Dim target = NewSource(mode)
            ' Later, on the dialog's own loop, so a message box it raises is answered.
            Ui.Run(Sub() Ui.Raise(main, "btnBrowse_Click"), handler:=Sub(f) f.BeginInvoke(New Action(Sub()
                ' The dialog object sits in the form's private owner field. It is typed Object, so
                ' SelectedPath and Filter below are late-bound calls.
                Dim dialog As Object = dialogForm.GetField("owner", Hidden).GetValue(f)
                ' For a folder the path is set and the private OK handler is invoked, as a click
                ' on OK would do.
                If TypeOf dialog Is FolderBrowserDialog Then
                    dialog.SelectedPath = target
                    dialog.GetType().GetMethod("OnClickOKButton", Hidden).Invoke(dialog, {f, EventArgs.Empty})
                    Return
                End If
                ' Only file dialogs reach here, so each records its filter for the check after the
                ' loop.
                filters.Add(dialog.Filter)
                ' Both entries are typed into the private name box and submitted in turn, and
                ' txtPath must then hold the copied file's full path.
                For Each typed In {Path.GetDirectoryName(target), target} ' the folder, then the file
                    CType(GetType(FileDialog).GetField("fileNameComboBox", Hidden).GetValue(dialog), ComboBox).Text = typed
                    GetType(FileDialog).GetMethod("OnClickOpenSaveButton", Hidden).Invoke(dialog, {f, EventArgs.Empty})
                Next
            End Sub)), formType:=dialogForm)
            Assert.That(Ui.Field(Of TextBox)(main, "txtPath").Text, [Is].EqualTo(target))
        Next
        ' Modes 2 and 3 open file dialogs, in that order, so the filters must be ᙎᙆ then ᙒᙆ.
        Assert.That(filters, [Is].EqualTo({StringTable.ᙎᙆ, StringTable.ᙒᙆ}))
    End Sub

    Private Shared Function GridRows(grid As DataGridView) As List(Of String)
        ' Cells 0 and 1 are joined with "|"; an empty cell adds no text, since concatenating
        ' Nothing gives an empty string.
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value & "|" & r.Cells(1).Value)).ToList()
    End Function

    ''' <summary>A RecordListForm's grid in the mode, with the named DSN's row current.</summary>
    Private Shared Function ShowList(mode As Integer, Optional current As String = Nothing) As DataGridView
        Ui.Reset(mode)
        Dim list As New RecordListForm
        list.Show()
        Ui.Pump()
        Dim grid = Ui.Field(Of DataGridView)(list, "dgExchange")
        ChooseRow(grid, current)
        Return grid
    End Function

    Private Shared Sub ChooseRow(grid As DataGridView, name As String)
        For Each row As DataGridViewRow In grid.Rows
            ' Every matching row is made current in turn, so the last match wins.
            If CStr(row.Cells(0).Value) = name Then grid.CurrentCell = row.Cells(0)
        Next
    End Sub

    <Test>
    Public Sub RecordListListsTheModesSourcesEditsDeletesAndAddsNothingUnnamed()
        Dim dsns = {Nothing, AddDsn(1), AddDsn(2), AddDsn(3)}
        For mode = 1 To 3
            Dim rows = GridRows(ShowList(mode))
            For other = 1 To 3
                ' (other = mode) expects a DSN only on the list of its own mode.
                Assert.That(rows.Contains(Join(dsns(other), "|")), [Is].EqualTo(other = mode))
            Next
        Next
        ' Edit configures the DSN with the row's values (on Windows the driver's dialog edits them).
        Dim grid = ShowList(1, dsns(1)(0)), moved = NewSource(1)
        ' The new path is written into the current row's second cell before Update, which must
        ' keep the name and take the new path.
        grid.CurrentRow.Cells(1).Value = moved
        Ui.Raise(grid.FindForm(), "BtnUpDateExchange_Click")
        Assert.That(GridRows(grid), Has.Member(dsns(1)(0) & "|" & moved))
        ' A new list with the DSN current is shown before Delete, so the delete acts on a row just
        ' read from the configuration.
        grid = ShowList(1, dsns(1)(0))
        Assert.That(Ui.Run(Sub() Ui.Raise(grid.FindForm(), "BtnDeleteExchange_Click"), DialogResult.Yes), [Is].EqualTo({StringTable.DeleteQuestion}))
        Assert.That(GridRows(grid), Has.None.StartsWith(dsns(1)(0) & "|"))
        ' Add with no name typed must not grow the grid.
        Dim count = grid.RowCount
        Ui.Raise(grid.FindForm(), "BtnAddExchange_Click")
        Assert.That(grid.RowCount, [Is].EqualTo(count))
        Dim empty = ShowList(0).FindForm()
        ' In mode 0 no row is made current, so Delete, Update and OK each refuse with their own
        ' message.
        For Each pair In {({"BtnDeleteExchange_Click", StringTable.NoRowSelectedDelete}), ({"BtnUpDateExchange_Click", StringTable.NoRowSelectedEdit}), ({"btnOK_Click", StringTable.NoRowSelected})}
            Assert.That(Ui.Run(Sub() Ui.Raise(empty, pair(0))), [Is].EqualTo({pair(1)}))
        Next
    End Sub

    <Test>
    Public Sub RecordListOkOrEnterHandsTheRowToADetailForm()
        Dim dsn = AddDsn(1), other = AddDsn(1)
        ' The second source's file is renamed so its table list differs. A list kept from the
        ' first source would then still show users.ini.
        File.Move(Path.Combine(other(1), "users.ini"), Path.Combine(other(1), "staff.ini"))
        ' Both ways of handing on are tried: the OK button and Return pressed in the grid.
        For Each enter In {False, True}
            ' SourceName is cleared each round so the assert proves this round set it.
            OdbcRegistry.SourceName = Nothing
            Dim grid = ShowList(1, dsn(0)), list = grid.FindForm()
            Dim handOn = Sub()
                             If enter Then Ui.Raise(list, "dgExchange_KeyDown", New KeyEventArgs(Keys.Return)) Else Ui.Raise(list, "btnOK_Click")
                             Ui.Pump()
                         End Sub
            handOn()
            Dim detail = Ui.Field(Of DetailForm)(list, "detailForm")
            ' The chosen row's name and path are what reach OdbcRegistry.
            Assert.That({OdbcRegistry.SourceName, OdbcRegistry.SourcePath}, [Is].EqualTo(dsn))
            Assert.That({detail.Visible, list.Visible}, [Is].EqualTo({True, False}))
            Assert.That(detail.CboTable.Items.Cast(Of String)(), Has.Some.EndsWith("users.ini"))
            ' Back from that DetailForm shows the list again.
            Ui.Raise(detail, "BtnBack_Click")
            ' Back must show the same list undisposed, so the grid and its DetailForm field are
            ' reused below.
            Assert.That({list.Visible, list.IsDisposed, detail.Visible}, [Is].EqualTo({True, False, False}))
            ' OK on another source lists that source's tables, not the first one's.
            ChooseRow(grid, other(0))
            ' The second hand-on goes to the same DetailForm, which must reload its tables for the
            ' new source.
            handOn()
            Assert.That({OdbcRegistry.SourceName, OdbcRegistry.SourcePath}, [Is].EqualTo(other))
            Assert.That(detail.CboTable.Items.Cast(Of String)(), Has.Some.EndsWith("staff.ini").And.None.EndsWith("users.ini"))
        Next
    End Sub

    Private Shared Function User(id As String) As DirectoryEntry
        ' Looks the user up by employeeID. FindOne returns the first match or Nothing, so an
        ' unknown id ends in an exception at GetDirectoryEntry.
        Return New DirectorySearcher(New DirectoryEntry("LDAP://ad.test", "Administrator@ad.test", Password), "(employeeID=" & id & ")").FindOne().GetDirectoryEntry()
    End Function

    ''' <summary>Behind the licence check: Next's state, DetailForm … DetailForm2; the column goes to combo OdbcKey03.</summary>
    <TestCase(1, "users.ini", "EmployeeID", "Title", "1001,1002,1003", "Sales Manager|Controller, Finance|Architect")>
    <TestCase(2, "users|Sheet2", "EmployeeID", "Title", "1001,1002,1003", "Sales Manager|Controller, Finance|Architect")>
    <TestCase(3, "Users", "UserId", "UserName", "1,2,3", "Nuintun|Angela|张三")>
    Public Sub UpdateFromADsnWritesTheMappedColumnToTheUsersTheKeyFinds(mode As Integer, tables As String, key As String, column As String, ids As String, values As String)
        Ui.Reset(mode)
        Dim dsn = AddDsn(mode)
        Dim data As New DataSourceService With {.DirectoryServer = "ad.test", .DirectoryUser = "Administrator@ad.test", .DirectoryPassword = Password}
        OdbcRegistry.SourceName = dsn(0)
        OdbcRegistry.SourcePath = dsn(1)
        ' A plain form in CachedItems serves as the page before DetailForm.
        AppState.CachedItems.Add(New Form)
        ' The log size is kept so the refused run can be shown to add entries and the good run to
        ' add none.
        Dim logBefore = Ui.LogSize()
        Dim detail As New DetailForm With {.Visible = True}
        detail.LoadTables()
        ' A folder's tables are listed as the folder gives its files: here, full paths.
        Dim names = detail.CboTable.Items.Cast(Of String)().Select(Function(t) Path.GetFileName(t)).ToList()
        ' SupersetOf needs every expected name among the listed ones, e.g. both "users" and
        ' "Sheet2" for mode 2.
        Assert.That(names, [Is].SupersetOf(tables.Split("|"c)))
        ' The first expected name is the table selected, e.g. "Users" for mode 3.
        detail.CboTable.SelectedIndex = names.IndexOf(tables.Split("|"c)(0))
        Dim keyColumn = Ui.Field(Of ComboBox)(detail, "CboColumn1")
        ' The key and the column to write must both be offered as columns of that table.
        Assert.That(keyColumn.Items, Has.Member(key).And.Member(column))
        keyColumn.SelectedItem = key
        Ui.Field(Of ComboBox)(detail, "CboAttribute1").SelectedItem = "employeeID"
        Ui.Raise(detail, "BtnNext_Click")
        Dim mainForm = Ui.Opened(Of MainForm)()
        ' Find with True searches nested controls too; the combo named by StringTable.OdbcKey03
        ' must offer the column and gets it as the only mapping.
        Dim combo = CType(mainForm.CriteriaGroup.Controls.Find(StringTable.OdbcKey03, True)(0), ComboBox)
        Assert.That(combo.Items, Has.Member(column))
        combo.SelectedItem = column
        Ui.Raise(mainForm, "OkButton_Click")
        ' The remaining pages are passed with OK and no further picks.
        Ui.Raise(Ui.Opened(Of SearchCriteriaForm)(), "btnOk_Click")
        Ui.Raise(Ui.Opened(Of MainForm2)(), "BtnOk_Click")
        Dim run = Ui.Opened(Of DetailForm2)()
        Dim users = ids.Split(","c).Select(AddressOf User).ToList()
        ' Each user's current value of the attribute is saved so Finally can put it back.
        Dim before = users.Select(Function(u) u.Properties(StringTable.OdbcSet03).Value).ToList()
        ' write sets one property and commits it at once.
        Dim write = Sub(u As DirectoryEntry, value As Object)
                        u.Properties(StringTable.OdbcSet03).Value = value
                        u.CommitChanges()
                    End Sub
        Try
            ' Every user first gets a known marker, so a value found later can only come from the
            ' run.
            users.ForEach(Sub(u) write(u, "before the update"))
            ' Signed in as a user who may not change others: the failures are logged, nobody is listed.
            data.DirectoryUser = "jdoe@ad.test"
            Ui.Run(Sub() Ui.Raise(run, "BtnRun_Click"))
            ' The refused run must leave TxtResult empty and the log longer.
            Assert.That({Ui.Field(Of TextBox)(run, "TxtResult").Text, Ui.LogSize() > logBefore}, [Is].EqualTo({"", True}))
            data.DirectoryUser = "Administrator@ad.test"
            logBefore = Ui.LogSize()
            Ui.Run(Sub() Ui.Raise(run, "BtnRun_Click"))
            ' Each id, in order, must now hold its value, e.g. in mode 1 id 1001 gets "Sales
            ' Manager".
            Assert.That(ids.Split(","c).Select(Function(id) User(id).Properties(StringTable.OdbcSet03).Value), [Is].EqualTo(values.Split("|"c)))
            Assert.That(Ui.LogSize(), [Is].EqualTo(logBefore), "error log")
        Finally
            For i = 0 To users.Count - 1
                ' Each user is looked up again by id and restored from before(i), which follows
                ' the order of ids.
                write(User(ids.Split(","c)(i)), before(i))
            Next
        End Try
    End Sub
End Class
