''' <summary>
''' Sign-in and domain discovery against the directory stand-in (stubs/directory).
''' </summary>
<TestFixture>
Public Class DirectoryTests

    <Test>
    Public Sub SignInByAddressOrByNameAndDomainFillsTheModes()
        ' Two ways of signing in are tried: a full account address with the domain box left empty,
        ' and a bare user name with the domain given on its own. Both must end on a visible main
        ' form whose mode combo holds exactly four entries.
        For Each account In {Tuple.Create("Administrator@ad.test", ""), Tuple.Create("jdoe", "ad.test")}
            Dim main As DirectoryForm = Ui.SignIn(account.Item1, account.Item2)
            Dim modes = Ui.Field(Of ComboBox)(main, "cboMode")
            Assert.That(modes.Items.Count, [Is].EqualTo(4), account.Item1)
            Assert.That(main.Visible, [Is].True)
            main.Hide()
        Next
    End Sub

    <Test>
    Public Sub SignInRefusesAnEmptyUserAMissingDomainAndAWrongPassword()
        Ui.Reset(0)
        ' Each attempt spoils one thing: an empty user, a bare name with no domain, or a wrong
        ' password. Each expects only the single StringTable message in its fourth item.
        For Each attempt In {Tuple.Create("", "ad.test", "Pa55word.2026", StringTable.pq),
                             Tuple.Create("jdoe", "", "Pa55word.2026", StringTable.pr),
                             Tuple.Create("jdoe@ad.test", "", "wrong", StringTable.pt)}
            Dim login As New LoginForm
            Ui.Field(Of TextBox)(login, "txtUser").Text = attempt.Item1
            Ui.Field(Of TextBox)(login, "txtDomain").Text = attempt.Item2
            Ui.Field(Of TextBox)(login, "_passwordTextBox").Text = attempt.Item3
            Dim messages = Ui.Run(Sub() Ui.Raise(login, "btnOk_Click"))
            Assert.That(messages, [Is].EqualTo({attempt.Item4}), attempt.Item1)
            ' A refused sign-in must leave AppState.CachedItems empty, so no form was registered
            ' on the way.
            Assert.That(AppState.CachedItems, [Is].Empty)
        Next
    End Sub

    ''' <summary>The second server gives the domain controller's account DC1 first.</summary>
    <TestCase("ad.test")>
    <TestCase("ad.test/OU=Domain Controllers,DC=ad,DC=test")>
    Public Sub DiscoverDomainReadsTheDomainOfTheSignedInDirectory(ByVal server As String)
        Dim data As New DataSourceService
        data.DirectoryServer = server
        data.DirectoryUser = "jdoe@ad.test"
        data.DirectoryPassword = "Pa55word.2026"
        ' Both outputs are cleared first, so the asserts can only pass if DiscoverDomain sets them
        ' itself.
        OdbcRegistry.DomainSuffix = Nothing
        DataSourceService.DiscoveredDomain = Nothing
        data.DiscoverDomain()
        ' The server may carry a path after a slash. Either way the suffix must be only the domain
        ' part before it.
        Assert.That(OdbcRegistry.DomainSuffix, [Is].EqualTo("ad.test"))
        Assert.That(DataSourceService.DiscoveredDomain, Does.EndWith("@ad.test"))
    End Sub

    ''' <summary>
    ''' Help hands the help file beside the program to the system's opener, stood in for by a script
    ''' that records what it was given.
    ''' </summary>
    <Test>
    Public Sub SignInHelpOpensTheHelpFileWithTheSystemOpener()
        Dim folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
        Dim record As String = IO.Path.Combine(folder, "opened")
        ' The script writes its working directory joined to its first argument into the record
        ' file, so a relative name handed to the opener still yields a full path.
        IO.File.WriteAllText(IO.Path.Combine(folder, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$PWD/$1"" > " & record & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & folder & "/xdg-open").WaitForExit()
        Dim path As String = Environment.GetEnvironmentVariable("PATH")
        Dim current As String = Environment.CurrentDirectory
        Try
            ' The folder goes first on PATH, with the Unix colon separator, so its xdg-open is
            ' found before any other.
            Environment.SetEnvironmentVariable("PATH", folder & ":" & path)
            ' The current directory is the program's folder, so a help file named relative to it
            ' resolves there, and $PWD in the script points there too.
            Environment.CurrentDirectory = IO.Path.GetDirectoryName(GetType(LoginForm).Assembly.Location)
            Ui.Raise(New LoginForm, "btnhelp_Click")
            ' The opener runs as its own process, so the record is polled up to 50 times at 100
            ' ms, about five seconds in all.
            For i As Integer = 1 To 50
                If IO.File.Exists(record) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.That(IO.File.Exists(IO.File.ReadAllText(record).Trim()), [Is].True)
        Finally
            ' Restored in Finally so later tests see the original PATH and directory even after a
            ' failed assertion.
            Environment.SetEnvironmentVariable("PATH", path)
            Environment.CurrentDirectory = current
        End Try
    End Sub
End Class
