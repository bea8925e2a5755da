Imports System.DirectoryServices
Imports System.IO

''' <summary>
''' The SQL Server jobs against the stand-ins (stubs/sql, stubs/directory): server discovery, the
''' database list, and behind the licence check the tables, the mapping forms and the update.
''' </summary>
<TestFixture>
Public Class SqlTests
    ''' <summary>
    ''' Shared by the SQL login in the connect tests and by the directory bind in Phone and in the
    ''' update test's directory settings.
    ''' </summary>
    Private Const Password As String = "Pa55word.2026"

    ''' <summary>Connect with SQL login when a user is given, Windows login otherwise.</summary>
    Private Shared Function Connect(ByVal main As DirectoryForm, ByVal server As String, ByVal user As String, ByVal pw As String) As List(Of String)
        ' Nothing for the user chooses Windows login; any string, even an empty one, chooses SQL
        ' login, which is what lets an empty user name be tested.
        Ui.Field(Of RadioButton)(main, If(user Is Nothing, "rdoWindowsAuth", "rdoSqlAuth")).Checked = True
        Ui.Field(Of ComboBox)(main, "cboServer").Text = server
        ' If turns Nothing into an empty string, so each call overwrites whatever user and
        ' password an earlier attempt left in the boxes.
        Ui.Field(Of TextBox)(main, "txtUserName").Text = If(user, "")
        main.PasswordTextBox.Text = If(pw, "")
        ' The click runs inside Ui.Run, so every message box is answered with OK and its text is
        ' returned; an empty list means the connect showed no message.
        Return Ui.Run(Sub() Ui.Raise(main, "btnConnect_Click"))
    End Function

    <Test>
    Public Sub SqlPageListsTheServerAndConnectListsItsDatabases()
        Dim main = Ui.ModePage(0)
        Dim servers = Ui.Field(Of ComboBox)(main, "cboServer")
        Assert.That(servers.Items, Has.Member("localhost"))
        ' CStr(Nothing) gives both tuples String items, so the first pass uses Windows login and
        ' the second SQL login as sa; the user name labels a failing assertion.
        For Each login In {Tuple.Create(CStr(Nothing), CStr(Nothing)), Tuple.Create("sa", Password)}
            Assert.That(Connect(main, "localhost", login.Item1, login.Item2), [Is].Empty, login.Item1)
            Assert.That(Ui.Field(Of ComboBox)(main, "cboDatabase").Items, [Is].EqualTo({StringTable.ᤀᙅ, "HR", "Payroll"}), login.Item1)
        Next
        ' A server typed by hand with none discovered; a list longer than the first answer's buffer.
        servers.Items.Clear()
        ' The path climbs four levels from the test output directory; the count check below
        ' expects each .db file placed in this folder to be listed as a database.
        Dim data = Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../.run/sql/data")
        ' Range(10, 25) yields Archive10 through Archive34, each padded with 40 x characters;
        ' added to the three entries expected above, that makes the 28 items counted below.
        Dim many = Enumerable.Range(10, 25).Select(Function(i) "Archive" & i & "_" & New String("x"c, 40)).ToList()
        Try
            ' The files are written inside Try, so Finally removes them even when an assertion
            ' fails and later tests see the usual list.
            many.ForEach(Sub(n) File.WriteAllBytes(Path.Combine(data, n & ".db"), {}))
            Assert.That(Connect(main, "localhost", Nothing, Nothing), [Is].Empty)
            ' many.Last() is the Archive34 name, so finding it shows the end of the long list was
            ' read and not just its first part.
            Assert.That(Ui.Field(Of ComboBox)(main, "cboDatabase").Items, Has.Member("HR").And.Member("Payroll").And.Member(many.Last()).And.Count.EqualTo(28))
        Finally
            many.ForEach(Sub(n) File.Delete(Path.Combine(data, n & ".db")))
        End Try
        ' A hidden form is skipped by the timer in any later Ui.Run.
        main.Hide()
    End Sub

    <Test>
    Public Sub ConnectRefusesAnEmptyServerAnEmptyUserAndAWrongLogin()
        Dim main = Ui.ModePage(0)
        ' Each tuple holds server, user, password and the single message expected: empty server
        ' with Windows login, empty user with SQL login, then sa with a wrong password.
        For Each attempt In {Tuple.Create("", CStr(Nothing), "", StringTable.ᤔᙅ),
                             Tuple.Create("localhost", "", Password, StringTable.ᤖᙅ),
                             Tuple.Create("localhost", "sa", "wrong", StringTable.adi)}
            Assert.That(Connect(main, attempt.Item1, attempt.Item2, attempt.Item3), [Is].EqualTo({attempt.Item4}), attempt.Item4)
            Assert.That(Ui.Field(Of ComboBox)(main, "cboDatabase").Items, [Is].Empty)
        Next
        main.Hide()
    End Sub

    ''' <summary>The directory's telephoneNumber of the user with this employeeID.</summary>
    Private Shared Function Phone(ByVal id As String, Optional ByVal value As Object = "") As String
        ' The id is concatenated into the filter, and FindOne takes the first match; with no match
        ' it returns Nothing and the next line throws.
        Using root As New DirectoryEntry("LDAP://ad.test", "Administrator@ad.test", Password), searcher As New DirectorySearcher(root, "(employeeID=" & id & ")")
            Dim user As DirectoryEntry = searcher.FindOne().GetDirectoryEntry()
            ' The default empty string only reads; Nothing clears the attribute and any other
            ' value writes it, committed before the read-back.
            If value Is Nothing OrElse CStr(value) <> "" Then
                user.Properties("telephoneNumber").Value = value
                user.CommitChanges()
            End If
            Return CStr(user.Properties("telephoneNumber").Value)
        End Using
    End Function

    ''' <summary>The mapping combo whose key writes this attribute in the SQL Server update.</summary>
    Private Shared Function ComboFor(ByVal group As Control, ByVal attribute As String) As ComboBox
        ' Finds the SqlSet field whose value is the attribute and keeps what follows its six
        ' letters; for SqlSet3 that is "3", so the combo name comes from SqlKey3.
        Dim nn = GetType(StringTable).GetFields().First(Function(f) f.Name.StartsWith("SqlSet") AndAlso CStr(f.GetValue(Nothing)) = attribute).Name.Substring(6)
        Dim name = CStr(GetType(StringTable).GetField("SqlKey" & nn).GetValue(Nothing))
        ' Single throws unless exactly one combo in the group has that name.
        Return group.Controls.OfType(Of ComboBox)().Single(Function(c) c.Name = name)
    End Function

    ''' <summary>
    ''' Behind the licence check: the state Next sets for HR with Windows login, then DetailForm,
    ''' MainForm, SearchCriteriaForm, MainForm2 and DetailForm2's Update, which writes each row's
    ''' Phone to the user whose employeeID is the row's EmployeeID.
    ''' </summary>
    <Test>
    Public Sub UpdateFromASqlTableWritesTheMappedColumnToTheMatchingUsers()
        Ui.Reset(0)
        Dim data As New DataSourceService
        data.ConnectionString = "Data Source=localhost;Initial Catalog=HR;Integrated Security=SSPI;"
        data.DatabaseName = "HR"
        data.DirectoryServer = "ad.test"
        data.DirectoryUser = "Administrator@ad.test"
        data.DirectoryPassword = Password
        Dim ids = {"1001", "1002", "1003"}
        ' The phones are read before anything changes so Finally can restore them.
        Dim before = ids.Select(Function(id) Phone(id)).ToArray()
        Dim previous As New Form
        AppState.CachedItems.Add(previous)
        Dim detail As New DetailForm
        Try
            detail.LoadTables()
            detail.Visible = True
            Assert.That(detail.CboTable.Items, Has.Member("Users"))
            detail.CboTable.SelectedItem = "Users"
            ' Each column combo must list strNone first, then the seven columns in this order.
            Dim columns = {StringTable.strNone, "EmployeeID", "FirstName", "LastName", "Department", "Title", "Phone", "Mail"}
            For Each name In {"CboColumn1", "CboColumn2", "CboColumn3"}
                Assert.That(Ui.Field(Of ComboBox)(detail, name).Items, [Is].EqualTo(columns), name)
            Next
            ' The employeeID to EmployeeID pair is the key that matches rows to users.
            Ui.Field(Of ComboBox)(detail, "CboAttribute1").SelectedItem = "employeeID"
            Ui.Field(Of ComboBox)(detail, "CboColumn1").SelectedItem = "EmployeeID"
            Ui.Raise(detail, "BtnNext_Click")

            Dim mapping = Ui.Opened(Of MainForm)()
            Dim phoneCombo = ComboFor(mapping.CriteriaGroup, "telephoneNumber")
            Assert.That(phoneCombo.Items, [Is].EqualTo(columns))
            phoneCombo.SelectedItem = "Phone"
            Ui.Raise(mapping, "OkButton_Click")
            ' Each OK opens the next form, which Ui.Opened then finds as the last open form of its
            ' type.
            Ui.Raise(Ui.Opened(Of SearchCriteriaForm)(), "btnOk_Click")
            Ui.Raise(Ui.Opened(Of MainForm2)(), "BtnOk_Click")
            Dim run = Ui.Opened(Of DetailForm2)()
            ' Signed in as a user who may change only himself: the others' failures are logged.
            Dim logBefore = Ui.LogSize()
            ' Only jdoe's result line is expected and the log must grow, so the other two rows
            ' fail under this directory user.
            data.DirectoryUser = "jdoe@ad.test"
            Ui.Raise(run, "BtnRun_Click")
            Assert.That({Ui.Field(Of TextBox)(run, "TxtResult").Text, Ui.LogSize() > logBefore}, [Is].EqualTo({StringTable.SqlResultPrefix & "jdoe" & StringTable.SqlResultSuffix, True}))
            data.DirectoryUser = "Administrator@ad.test"
            ' After this second run the text lists all three users and no longer holds the first
            ' run's jdoe line on its own, so each run replaces the result.
            Ui.Raise(run, "BtnRun_Click")
            run.Hide()

            Dim written = String.Concat({"jdoe", "asmith", "bwong"}.Select(Function(u) StringTable.SqlResultPrefix & u & StringTable.SqlResultSuffix))
            Assert.That(Ui.Field(Of TextBox)(run, "TxtResult").Text, [Is].EqualTo(written))
            Assert.That(ids.Select(Function(id) Phone(id)), [Is].EqualTo({"+1 555 0101", "+1 555 0102", "+1 555 0103"}))
        Finally
            For i = 0 To ids.Length - 1
                ' A user with no phone beforehand gets Nothing, which clears the written number;
                ' otherwise the old number is written back.
                Phone(ids(i), If(before(i), CObj(Nothing)))
            Next
        End Try
    End Sub
End Class
