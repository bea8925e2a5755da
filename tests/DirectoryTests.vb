''' <summary>
''' Sign-in and domain discovery against the directory stand-in (stubs/directory).
''' </summary>
<TestFixture>
Public Class DirectoryTests

    <Test>
    Public Sub SignInByAddressOrByNameAndDomainFillsTheModes()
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
        For Each attempt In {Tuple.Create("", "ad.test", "Pa55word.2026", StringTable.pq),
                             Tuple.Create("jdoe", "", "Pa55word.2026", StringTable.pr),
                             Tuple.Create("jdoe@ad.test", "", "wrong", StringTable.pt)}
            Dim login As New LoginForm
            Ui.Field(Of TextBox)(login, "txtUEMAIL").Text = attempt.Item1
            Ui.Field(Of TextBox)(login, "txtUID").Text = attempt.Item2
            Ui.Field(Of TextBox)(login, "_passwordTextBox").Text = attempt.Item3
            Dim messages = Ui.Run(Sub() Ui.Raise(login, "btnOk_Click"))
            Assert.That(messages, [Is].EqualTo({attempt.Item4}), attempt.Item1)
            Assert.That(AppState.CachedItems, [Is].Empty)
        Next
    End Sub

    <Test>
    Public Sub DiscoverDomainReadsTheDomainOfTheSignedInDirectory()
        Dim data As New DataSourceService
        data.DirectoryServer = "ad.test"
        data.DirectoryUser = "jdoe@ad.test"
        data.DirectoryPassword = "Pa55word.2026"
        OdbcRegistry.PendingStatus = Nothing
        DataSourceService.DiscoveredDomain = Nothing
        data.DiscoverDomain()
        Assert.That(OdbcRegistry.PendingStatus, [Is].EqualTo("ad.test"))
        Assert.That(DataSourceService.DiscoveredDomain, Does.EndWith("@ad.test"))
    End Sub
End Class
