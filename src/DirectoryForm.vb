''' <summary>
''' Acts as the start window. A mode combo chooses between mode 0, which browses a database server
''' through OdbcServerBrowser and builds a connection string, and modes 1 to 3, which list, add,
''' modify and delete data sources through OdbcRegistry and DsnConfigurator. The shared
''' DataSourceService.DatabaseIndex is set from the mode combo and steers the branch taken by
''' RefreshListView, btnSave_Click and btnDelete_Click, so a mode must be chosen before those run.
''' Load shows a LoginForm modally and stores this form in AppState.CachedItems; btnNext_Click and
''' btnBack_Click later hide CachedItems(0) and show another form at its position. LoadDatabases
''' records LastAccount and LastDomain, which btnNext_Click checks against the current fields, and
''' btnModify_Click hands isModifying and originalSourceName to btnSave_Click.
''' </summary>
Public Class DirectoryForm

#Region "membervars"
    ''' <summary>
    ''' Replaced by a new DataSourceService in the mode handler, in Load and on each Next click;
    ''' only the mode 0 path of btnNext_Click fills its ConnectionString and DatabaseName.
    ''' </summary>
    Private dataService As DataSourceService
    ''' <summary>
    ''' Set by btnModify_Click and cleared by btnCancelEdit_Click or a completed modify; while True,
    ''' btnSave_Click removes originalSourceName before adding the edited entry.
    ''' </summary>
    Private isModifying As Boolean
    ''' <summary>
    ''' Name of the list row captured when editing began; it is the entry removed on save even if
    ''' txtSourceName has since been changed.
    ''' </summary>
    Private originalSourceName As String
    Private fieldsModified As Boolean
    ''' <summary>
    ''' Set by LoadDatabases when a failure's Source matches the server marker; btnConnect_Click
    ''' clears it before the call and reads it afterwards to choose where focus goes.
    ''' </summary>
    Public DomainError As Boolean
    ''' <summary>
    ''' Counterpart of DomainError for the account marker; LoadDatabases returns right after setting
    ''' either flag, so at most one is True after a call.
    ''' </summary>
    Public AccountError As Boolean
    ''' <summary>
    ''' Created anew before each remove or add batch in btnSave_Click and btnDelete_Click.
    ''' </summary>
    Private dsnSetup As DsnConfigurator
    ''' <summary>
    ''' Built once with the form and reused by every Next click in modes 1 to 3, whereas mode 0
    ''' builds a fresh DetailForm on each click.
    ''' </summary>
    Private currentDetailForm As DetailForm = New DetailForm()
    Private isFirstLoad As Boolean = True
    ''' <summary>
    ''' Shared so the value outlives this form instance; written only after BrowseConnection returns
    ''' without throwing. An empty value switches off the matching check in btnNext_Click.
    ''' </summary>
    Public Shared LastAccount As String = ""
    ''' <summary>
    ''' Holds the trimmed server text or the selected server item from the last browse;
    ''' btnNext_Click compares it without regard to letter case.
    ''' </summary>
    Public Shared LastDomain As String = ""
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Windows Forms and the folder and file dialogs used by btnBrowse_Click need a single-threaded
    ''' apartment on the UI thread.
    ''' </summary>
    <System.STAThread()>
    Public Shared Sub Main()
        System.Windows.Forms.Application.EnableVisualStyles()
        ' Run returns when this form closes or when Application.Exit is called, which
        ' btnExit_Click and the FormClosed handler both do.
        System.Windows.Forms.Application.Run(New DirectoryForm())
    End Sub

    ''' <summary>
    ''' Puts the data-source editor back into its add state, then shows the page for the chosen
    ''' mode: 0 enables the connection fields and fills cboServer from a server discovery, while 1
    ''' to 3 show the data-source list for that kind.
    ''' </summary>
    Private Sub cboMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
#Region "Find changes "
        ' Same caption and field reset that btnCancelEdit_Click performs; isModifying itself is
        ' left as it was.
        btnSave.Text = StringTable.ᤎᙅ
        btnModify.Enabled = True
        grpSource.Text = StringTable.acv
        lvwDataSources.Focus()
        txtSourceName.Clear()
        txtPath.Clear()
        btnNext.Enabled = True
        btnCancelEdit.Enabled = False
        ' The wait cursor covers server discovery in mode 0 and the list reload in the other
        ' modes, and is set back at the end of the handler.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        dataService = New DataSourceService()
        fieldsModified = False
#End Region
#Region "Update fields according to selected top choice"
        ' FindString returns the index of the first item whose text starts with the typed text, or
        ' -1 when none does; with -1 none of the four branches below run and the visible page
        ' stays as it was.
        DataSourceService.DatabaseIndex = cboMode.FindString(cboMode.Text)
        If DataSourceService.DatabaseIndex = 0 Then
            EnableFields()
            Dim browser As New OdbcServerBrowser()
            ' The discovered names replace the whole server list, and the first is preselected
            ' when there is at least one.
            Dim servers As String() = browser.DiscoverServers()
            cboServer.Items.Clear()
            For Each server As String In servers
                cboServer.Items.Add(server)
            Next
            If cboServer.Items.Count > 0 Then
                cboServer.SelectedIndex = 0
            End If
            tabMain.SelectedTab = tabConnection
        End If
        ' Modes 1, 2 and 3 take identical steps here; RefreshListView reads the DatabaseIndex just
        ' stored to decide which columns of the registry table to show.
        If DataSourceService.DatabaseIndex = 1 Then
            tabMain.SelectedTab = tabDataSources
            RefreshListView()
        End If
        If DataSourceService.DatabaseIndex = 2 Then
            tabMain.SelectedTab = tabDataSources
            RefreshListView()
        End If
        If DataSourceService.DatabaseIndex = 3 Then
            tabMain.SelectedTab = tabDataSources
            RefreshListView()
        End If
        cboMode.Select()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
#End Region
    End Sub

    ''' <summary>
    ''' Hides the tab headers, clears the connection fields when no mode is chosen, creates fresh
    ''' AppState lists, then shows the login dialog modally before this window is first displayed.
    ''' </summary>
    Private Sub DirectoryForm_Load(ByVal sender As Object, ByVal e As System.EventArgs)
#Region "Set All Fields"
        ' A one-pixel fixed item size collapses the tab headers, so pages change only when code
        ' sets tabMain.SelectedTab.
        tabMain.ItemSize = New System.Drawing.Size(0, 1)
        tabMain.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        If cboMode.SelectedIndex = -1 Then
            ResetFields()
        End If
        dataService = New DataSourceService()
        ' Fresh lists on each load drop anything stored before; this form becomes CachedItems(0),
        ' the entry later hidden by btnNext_Click and btnBack_Click.
        AppState.CachedItems = New System.Collections.ArrayList()
        AppState.PendingItems = New System.Collections.ArrayList()
        Dim loginDialog As New LoginForm()
        If AppState.CachedItems.Contains(Me) = False Then
            AppState.CachedItems.Add(Me)
        End If
        loginDialog.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        ' ShowDialog blocks the Load handler until the login dialog closes; its DialogResult is
        ' not examined here.
        loginDialog.ShowDialog(Me)
        AppState.PendingItems.Add(Me)
        ' Any exception raised while reading the current mode selection is appended to the log
        ' under the startup path rather than shown to the user.
        Try
            Dim currentIndex As Integer, currentItem As Object
            currentIndex = cboMode.SelectedIndex
            currentItem = cboMode.SelectedItem
        Catch ex As System.Exception
            Dim logger As New ErrorLogger()
            logger.AppendLogLine(System.Windows.Forms.Application.StartupPath, ex.Message.ToString())
        End Try
#End Region
    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
#Region "Close the Program"
        ' Exit closes every open form, including any hidden DetailForm or LoginForm, and ends the
        ' message loop started in Main.
        System.Windows.Forms.Application.Exit()
#End Region
    End Sub

    Private Sub btnConnect_Click(ByVal sender As Object, ByVal e As System.EventArgs)
#Region "add new account"
        ' Both flags are cleared first so focus moves only for an error raised by this
        ' LoadDatabases call.
        DomainError = False
        AccountError = False
        cboDatabase.Items.Clear()
        LoadDatabases()
        ' Focus goes to the server box for a server failure and to the user name box for an
        ' account failure; LoadDatabases never sets both.
        If DomainError = True Then
            cboServer.Focus()
            If cboServer.Focus() = True Then
                cboServer.Focus()
            End If
        End If
        If AccountError = True Then
            txtUserName.Focus()
            If txtUserName.Focus() = True Then
                txtUserName.Focus()
            End If
        End If
#End Region
    End Sub

    ''' <summary>
    ''' Checks the server box and credentials, asks OdbcServerBrowser.BrowseConnection for database
    ''' names and fills cboDatabase with StringTable.ᤀᙅ followed by every returned name. Failures
    ''' are mapped by exception Source or Message onto a message and, for server or account
    ''' failures, onto DomainError or AccountError.
    ''' </summary>
    Private Sub LoadDatabases()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' A server box holding the marker text counts as no server chosen; the method returns
        ' before any browse is attempted.
        If cboServer.Text = StringTable.ᤒᙅ Then
            System.Windows.Forms.MessageBox.Show(StringTable.ᤔᙅ, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            cboServer.Focus()
            If cboServer.Focus() = True Then
            End If
            Return
        End If
        Dim browser As New OdbcServerBrowser()
        cboDatabase.Items.Clear()
        Try
            ' With SQL authentication an empty trimmed user name stops the browse; with Windows
            ' authentication the user name box is still copied to the browser.
            If rdoSqlAuth.Checked = True Then
                If txtUserName.Text.Trim() = "" Then
                    System.Windows.Forms.MessageBox.Show(StringTable.ᤖᙅ, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                    txtUserName.Focus()
                    If txtUserName.Focus() = True Then
                        Return
                    End If
                    Return
                End If
                ' SelectedIndex above 0 means a listed server other than the first; index 0 and -1
                ' (typed text) both take the trimmed box text, which for index 0 is the same name
                ' anyway.
                If cboServer.SelectedIndex > 0 Then
                    browser.Server = cboServer.SelectedItem.ToString()
                    browser.UserName = txtUserName.Text.Trim()
                    browser.Password = PasswordTextBox.Text.Trim()
                Else
                    browser.Server = cboServer.Text.Trim()
                    browser.UserName = txtUserName.Text.Trim()
                    browser.Password = PasswordTextBox.Text.Trim()
                End If
            Else
                If cboServer.SelectedIndex > 0 Then
                    browser.Server = cboServer.Text.Trim()
                    browser.UserName = txtUserName.Text.Trim()
                    browser.Server = cboServer.SelectedItem.ToString()
                Else
                    browser.Server = cboServer.Text.Trim()
                    browser.UserName = txtUserName.Text.Trim()
                    browser.Password = PasswordTextBox.Text.Trim()
                End If
            End If
            Dim databases As String() = browser.BrowseConnection()

            ' Walks the returned names in order against cboServer items by position: a name equal
            ' to the next server item advances the position and sets the flag False, any other
            ' name sets it True. With servers {A, B}, names {A, B} end False, names {A, X} end
            ' True, names {X, A} end False, and an empty array leaves it False.
            Dim serverIndex As Integer
            serverIndex = 0
            Dim hasDatabases As Boolean = False
            For Each database As String In databases
                If serverIndex < cboServer.Items.Count AndAlso database = cboServer.Items(serverIndex).ToString() Then
                    serverIndex += 1
                    hasDatabases = False
                Else
                    hasDatabases = True
                End If
            Next
            ' The marker entry goes first, so index 0 of cboDatabase is never a real database name
            ' after a successful browse.
            If hasDatabases = True Then
                cboDatabase.Items.Add(StringTable.ᤀᙅ)
                For Each database As String In databases
                    cboDatabase.Items.Add(database)
                Next
            Else
                ' Reached for an empty result or when the last name checked matched the next
                ' server item, as in the walk above.
                System.Windows.Forms.MessageBox.Show(StringTable.ᤚᙅ, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End If
            ' Recorded whenever the browse did not throw, including after the error message above;
            ' btnNext_Click uses these values to insist the fields still match.
            LastAccount = txtUserName.Text.Trim()
            If cboServer.SelectedIndex > 0 Then
                LastDomain = cboServer.SelectedItem.ToString()
            Else
                LastDomain = cboServer.Text.Trim()
            End If
        Catch ex As System.Exception
            ' Server failures are recognised by the exception's Source, account failures likewise,
            ' and one further case by the exact Message text; anything else gets the general
            ' message, and each case returns without filling the list.
            If ex.Source.ToString() = StringTable.ᤙᙅ Then
                System.Windows.Forms.MessageBox.Show(StringTable.ᤞᙅ, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                DomainError = True
                cboServer.Focus()
                Return
            End If
            If ex.Source.ToString() = StringTable.acz Then
                System.Windows.Forms.MessageBox.Show(StringTable.adb, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                AccountError = True
                txtUserName.Focus()
                Return
            End If
            If ex.Message.ToString() = StringTable.ade Then
                System.Windows.Forms.MessageBox.Show(StringTable.adg, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Return
            End If
            System.Windows.Forms.MessageBox.Show(StringTable.adi, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return
        End Try
        ' Preselects the first entry, which is the marker entry when names were added;
        ' btnNext_Click rejects that entry until a real database is picked.
        If cboDatabase.Items.Count > 0 Then
            cboDatabase.SelectedIndex = 0
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' For mode 0, validates the connection fields, builds a connection string and opens a new
    ''' DetailForm; for any other mode, opens the shared DetailForm for the selected list row.
    ''' Either way CachedItems(0) is hidden on success.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Runs on every click, before the mode or any field has been checked.
        LicenseControl.Reg.RegStart(StringTable.adk, 1)
#Region "Save src & add new Account"
        Dim newDetailForm As New DetailForm()
        ' Typed text that is not an exact item only triggers a notice; the handler carries on and
        ' resolves the text by prefix below.
        If cboMode.SelectedIndex = -1 AndAlso cboMode.Text <> "" Then
            System.Windows.Forms.MessageBox.Show(StringTable.adm, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End If
        dataService = New DataSourceService()
        ' The selection snaps to the first item whose text starts with the typed text; -1 when
        ' nothing matches, which later sends the click into the modify-source branch.
        Dim selectedMode As Integer = cboMode.FindString(cboMode.Text)
        cboMode.SelectedIndex = selectedMode
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If cboMode.Text = "" Then
            System.Windows.Forms.MessageBox.Show(StringTable.ado, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            cboMode.Focus()
            Return
        End If
        ' Stored in a shared field before any DetailForm is created.
        DataSourceService.LogFilePath = System.Windows.Forms.Application.StartupPath

        Try
            If selectedMode = 0 Then
                If cboServer.Text = StringTable.adq Then
                    System.Windows.Forms.MessageBox.Show(StringTable.ads, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                    cboServer.Focus()
                    Return
                End If
                If rdoSqlAuth.Checked = True AndAlso txtUserName.Text.Trim() = "" Then
                    System.Windows.Forms.MessageBox.Show(StringTable.adu, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                    txtUserName.Focus()
                    Return
                End If
                ' Compares against the values from the last browse without an exception; the
                ' database list is cleared so Connect must be pressed again. Connecting as "a",
                ' then typing "b" and pressing Next gives the message and an empty list.
                If (LastAccount <> txtUserName.Text.Trim()) AndAlso rdoSqlAuth.Checked = True AndAlso LastAccount <> "" Then
                    System.Windows.Forms.MessageBox.Show(StringTable.adw, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                    txtUserName.Focus()
                    cboDatabase.Items.Clear()
                    Return
                End If

                ' The server check applies under either authentication; "Srv1" against "srv1 "
                ' passes because both sides are lowercased and the box text is trimmed.
                If LastDomain.ToLower() <> cboServer.Text.Trim().ToLower() AndAlso LastDomain <> "" Then

                    System.Windows.Forms.MessageBox.Show(StringTable.ady, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                    cboServer.Focus()
                    cboDatabase.Items.Clear()
                    Return
                End If
                Dim connectionString As String
                connectionString = ""
                ' This LoginForm is never shown here; it only holds the chosen database, server
                ' and credentials.
                Dim loginInfo As New LoginForm()
                ' FindString and the assignment snap the database selection to the first item
                ' starting with the typed text, or to -1 when nothing matches.
                loginInfo.DatabaseIndex = cboDatabase.FindString(cboDatabase.Text)
                cboDatabase.SelectedIndex = loginInfo.DatabaseIndex
                loginInfo.DatabaseName = cboDatabase.Text
                If cboServer.SelectedIndex > 0 Then
                    loginInfo.ServerAddress = cboServer.SelectedItem.ToString()
                Else
                    loginInfo.ServerAddress = cboServer.Text.Trim()
                End If

                ' Check the user Containers for error checking
                If (cboDatabase.Text = StringTable.aea) OrElse (cboDatabase.Text = "") Then
                    ' Blocks both an empty box and the leading marker entry added by
                    ' LoadDatabases.
                    System.Windows.Forms.MessageBox.Show(StringTable.aec, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                    cboDatabase.Focus()
                    Return
                End If
                If cboServer.SelectedIndex > 0 Then
                    ' Server and database come from the selected items; if the typed database text
                    ' matched no item, SelectedItem is Nothing and the exception goes to the Catch
                    ' below, which only logs it.
                    connectionString = StringTable.ᥘᙅ & cboServer.SelectedItem.ToString() & StringTable.aef & cboDatabase.SelectedItem.ToString() & ";"
                Else
                    connectionString = StringTable.aeg & cboServer.Text.Trim() & StringTable.ᥒᙅ & cboDatabase.SelectedItem.ToString() & ";"
                End If

                ' Windows authentication appends a fixed fragment and stores a single semicolon in
                ' both credential fields of loginInfo.
                If rdoWindowsAuth.Checked Then
                    connectionString = connectionString & StringTable.ᥔᙅ
                    loginInfo.SqlUserName = ";"
                    loginInfo.SqlPassword = ";"
                Else
                    ' SQL authentication appends the trimmed user name and password and copies the
                    ' same values into loginInfo.
                    connectionString = connectionString & StringTable.ᥖᙅ & txtUserName.Text.Trim() & StringTable.aeh & PasswordTextBox.Text.Trim() & ";"
                    loginInfo.SqlUserName = txtUserName.Text.Trim()
                    loginInfo.SqlPassword = PasswordTextBox.Text.Trim()
                End If
                dataService.ConnectionString = connectionString
                dataService.DatabaseName = cboDatabase.SelectedItem.ToString()
                ' Each successful Next appends this form again; index 0 remains the entry added by
                ' Load.
                AppState.CachedItems.Add(Me)
                ' The new window opens exactly where this one stands, so the switch between the
                ' two looks like a page change.
                newDetailForm.Location = New System.Drawing.Point(Me.Location.X, Me.Location.Y)
                newDetailForm.LoadTables()
                newDetailForm.Visible = True
                newDetailForm.CboTable.Select()
                Dim firstForm As System.Windows.Forms.Form = CType(AppState.CachedItems(0), System.Windows.Forms.Form)
                firstForm.Visible = False
            End If

        Catch ex As System.Exception
            Dim logger As New ErrorLogger()
            logger.AppendLogLine(System.Windows.Forms.Application.StartupPath, ex.Message.ToString())
        End Try
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
#End Region

#Region " modify source"
        ' Also runs when the typed mode text matched no item, since -1 differs from 0.
        If selectedMode <> 0 Then
            Try
                If lvwDataSources.SelectedItems.Count <> 0 Then
                    ' The selected row's name and its second column, the path, are passed to
                    ' DetailForm through shared fields of OdbcRegistry.
                    OdbcRegistry.SourceName = lvwDataSources.SelectedItems(0).Text
                    OdbcRegistry.SourcePath = lvwDataSources.SelectedItems(0).SubItems(1).Text
                    AppState.CachedItems.Add(Me)
                    currentDetailForm.Location = New System.Drawing.Point(Me.Location.X, Me.Location.Y)
                    currentDetailForm.Visible = True
                    currentDetailForm.CboTable.Focus()
                    currentDetailForm.LoadTables()
                    Dim firstForm As System.Windows.Forms.Form = CType(AppState.CachedItems(0), System.Windows.Forms.Form)
                    firstForm.Visible = False
                Else
                    ' Without a selected row nothing is opened and this form stays visible.
                    System.Windows.Forms.MessageBox.Show(StringTable.ᥚᙅ, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                    Return
                End If
            Catch ex As System.Exception
                Dim logger As New ErrorLogger()
                logger.AppendLogLine(System.Windows.Forms.Application.StartupPath, ex.Message.ToString())
            End Try
        End If
#End Region

    End Sub

    ''' <summary>
    ''' SQL authentication needs a user name and password, so their labels and boxes are enabled.
    ''' </summary>
    Private Sub rdoSqlAuth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        fieldsModified = False
        lblUserName.Enabled = True
        lblPassword.Enabled = True
        txtUserName.Enabled = True
        PasswordTextBox.Enabled = True
    End Sub

    ''' <summary>
    ''' Windows authentication greys out the credential controls and empties the database list, so a
    ''' list browsed with other credentials cannot be carried into Next.
    ''' </summary>
    Private Sub rdoWindowsAuth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        fieldsModified = False
        lblUserName.Enabled = False
        lblPassword.Enabled = False
        txtUserName.Enabled = False
        PasswordTextBox.Enabled = False
        cboDatabase.Items.Clear()
    End Sub

    ''' <summary>
    ''' Any server change empties the database list; Connect and the database box are enabled only
    ''' while the server text is not empty.
    ''' </summary>
    Private Sub cboServer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        fieldsModified = False
        If cboServer.Text <> "" Then
            cboDatabase.Enabled = True
            btnConnect.Enabled = True
        Else
            cboDatabase.Enabled = False
            btnConnect.Enabled = False
        End If
        cboDatabase.Items.Clear()
    End Sub

    Private Sub txtUserName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If fieldsModified Then
            fieldsModified = False
        End If
    End Sub

    Private Sub PasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If fieldsModified Then
            fieldsModified = False
        End If
    End Sub

    ''' <summary>
    ''' Clears and disables every connection control, leaving only the mode combo usable until mode
    ''' 0 calls EnableFields; called by Load when no mode is selected and by PopulateModes.
    ''' </summary>
    Public Sub ResetFields()
        cboServer.Items.Clear()
        cboDatabase.Items.Clear()

        cboServer.Text = ""
        cboDatabase.Text = ""
        tabMain.SelectedTab = tabConnection

        cboServer.Enabled = False
        rdoWindowsAuth.Enabled = False
        rdoSqlAuth.Enabled = False
        txtUserName.Text = ""
        PasswordTextBox.Text = ""
        txtUserName.Enabled = False
        PasswordTextBox.Enabled = False
        cboDatabase.Enabled = False
        btnConnect.Enabled = False
    End Sub

    ''' <summary>
    ''' Re-enables all controls that ResetFields disabled, including the user name and password
    ''' boxes whichever authentication option is checked.
    ''' </summary>
    Public Sub EnableFields()
        cboServer.Enabled = True
        rdoWindowsAuth.Enabled = True
        rdoSqlAuth.Enabled = True
        txtUserName.Enabled = True
        PasswordTextBox.Enabled = True
        cboDatabase.Enabled = True
        btnConnect.Enabled = True
        rdoWindowsAuth.Select()
    End Sub

    Private Sub cboMode_Leave(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btnExit_Leave(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Sends focus to the mode combo whenever the control it is wired to raises its event.
    ''' </summary>
    Private Sub FocusModeCombo(ByVal sender As Object, ByVal e As System.EventArgs)
        cboMode.Focus()
    End Sub

    Private Sub cboDatabase_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub PasswordTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Both branches move focus to the database box, whether or not it holds items.
    ''' </summary>
    Private Sub btnConnect_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If cboDatabase.Items.Count > 0 Then
            cboDatabase.Focus()
        Else
            cboDatabase.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Closing this window ends the whole application, even while a DetailForm or LoginForm opened
    ''' from here is still open.
    ''' </summary>
    Private Sub DirectoryForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        System.Windows.Forms.Application.Exit()
    End Sub

    ''' <summary>
    ''' Reloads the user data sources from OdbcRegistry and fills the list with two columns per row,
    ''' name first and path second, choosing the table columns by mode. btnSave_Click,
    ''' btnModify_Click and btnNext_Click read the path from SubItems(1).
    ''' </summary>
    Public Sub RefreshListView()
        lvwDataSources.Items.Clear()
        OdbcRegistry.GetUserDataSources()
        Dim table As System.Data.DataTable = OdbcRegistry.DataSourceTable
        ' Select with no filter returns every row of the table.
        Dim rows As System.Data.DataRow() = table.Select()
        ' For DatabaseIndex 0 or -1 none of the branches run, so the list stays empty.
        If DataSourceService.DatabaseIndex = 1 Then
            For Each row As System.Data.DataRow In rows
                Dim item As System.Windows.Forms.ListViewItem
                item = lvwDataSources.Items.Add(row(StringTable.ᥙᙅ).ToString())
                item.SubItems.Add(row(StringTable.ᥞᙅ).ToString())
            Next
        End If
        If DataSourceService.DatabaseIndex = 2 Then
            For Each row As System.Data.DataRow In rows
                Dim item As System.Windows.Forms.ListViewItem
                item = lvwDataSources.Items.Add(row(StringTable.ᥠᙅ).ToString())
                item.SubItems.Add(row(StringTable.ᥢᙅ).ToString())
            Next
        End If
        If DataSourceService.DatabaseIndex = 3 Then
            For Each row As System.Data.DataRow In rows
                Dim item As System.Windows.Forms.ListViewItem
                item = lvwDataSources.Items.Add(row(StringTable.ᥤᙅ).ToString())
                item.SubItems.Add(row(StringTable.ᥦᙅ).ToString())
            Next
        End If
        ' The shared registry fields are reset after each read, so the table is not kept from one
        ' refresh to the next.
        OdbcRegistry.DataSourceTable = Nothing
        OdbcRegistry.DataSourceNames = Nothing
        OdbcRegistry.TableInitialized = False
    End Sub

    ''' <summary>
    ''' Requires a selected row with a non-empty name and a Yes confirmation, removes that source by
    ''' mode with an empty path argument, then reloads the list; any exception is only logged.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If lvwDataSources.SelectedItems.Count = 0 Then
                System.Windows.Forms.MessageBox.Show(StringTable.ᥨᙅ, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                btnSave.Focus()
                Return
            End If
            ' A row with a blank name is ignored without a message.
            If lvwDataSources.SelectedItems(0).Text = "" Then
                Return
            End If
            If System.Windows.Forms.MessageBox.Show(StringTable.ᥪᙅ, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                Dim sourceName As String = lvwDataSources.SelectedItems(0).Text
                dsnSetup = New DsnConfigurator()
                ' Mode 3 removes with RemoveAccessDsn, mode 2 with RemoveExcelDsn and mode 1 with
                ' RemoveCsvDsn. btnSave_Click uses the same pairing before re-adding, so the
                ' two must change together.
                If DataSourceService.DatabaseIndex = 3 Then
                    dsnSetup.RemoveAccessDsn(sourceName, "", Me)
                End If
                If DataSourceService.DatabaseIndex = 2 Then
                    dsnSetup.RemoveExcelDsn(sourceName, "", Me)
                End If
                If DataSourceService.DatabaseIndex = 1 Then
                    dsnSetup.RemoveCsvDsn(sourceName, "", Me)
                End If
                RefreshListView()
            End If
        Catch ex As System.Exception
            Dim logger As New ErrorLogger()
            logger.AppendLogLine(System.Windows.Forms.Application.StartupPath, ex.Message.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Trims the name, requires both fields and an existing folder or file at the path, and checks
    ''' every list row for a matching name or path. In modify state it replaces the original entry;
    ''' otherwise it adds a new one only when both name and path are unused, and reports which one
    ''' is taken.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs)
#Region "Modify ,Save , Add"
        Dim selectedIndex As Integer = -1
        ' The trimmed name is written back so the duplicate checks and the stored entry use it;
        ' the path is not trimmed.
        txtSourceName.Text = txtSourceName.Text.Trim()
        If (txtSourceName.Text <> "") AndAlso (txtPath.Text <> "") Then
            Dim sourceName As String = txtSourceName.Text
            Dim sourcePath As String = txtPath.Text
            btnCancelEdit.Enabled = False
            ' Either a folder or a file is accepted here for every mode, whatever kind of source
            ' the mode expects.
            If System.IO.Directory.Exists(sourcePath) OrElse System.IO.File.Exists(sourcePath) Then
                Dim nameIsNew As Boolean = True
                Dim pathIsNew As Boolean = True
                If lvwDataSources.SelectedIndices.Count > 0 Then
                    selectedIndex = lvwDataSources.SelectedIndices(0)
                End If
                ' A flag turns False as soon as any row has the same name or the same path, the
                ' edited row included.
                For index As Integer = 0 To lvwDataSources.Items.Count - 1
                    If lvwDataSources.Items(index).SubItems(1).Text = txtPath.Text Then
                        pathIsNew = False
                    End If
                    If lvwDataSources.Items(index).Text = txtSourceName.Text Then
                        nameIsNew = False
                    End If
                Next
                If selectedIndex > -1 Then
                    lvwDataSources.Items(selectedIndex).Selected = True
                End If
                If isModifying = True Then
                    dsnSetup = New DsnConfigurator()
                    ' Renaming "Sales" to "Sales2" on the same path gives pathIsNew False and
                    ' nameIsNew True, so the original entry is removed and the new one added;
                    ' leaving both unchanged falls to the message below.
                    If pathIsNew = True OrElse nameIsNew = True Then
                        If DataSourceService.DatabaseIndex = 1 Then
                            ' The original entry is removed by its stored name, then re-added
                            ' under the current name; the current path is passed to both calls.
                            dsnSetup.RemoveCsvDsn(originalSourceName, txtPath.Text, Me)
                            dsnSetup.AddCsvDsn(txtSourceName.Text, txtPath.Text, Me)
                        End If
                        If DataSourceService.DatabaseIndex = 2 Then
                            dsnSetup.RemoveExcelDsn(originalSourceName, txtPath.Text, Me)
                            ' The Excel add receives the window handle as an Int32, while the
                            ' other kinds receive the form itself.
                            dsnSetup.AddExcelDsn(txtSourceName.Text, txtPath.Text, Me.Handle.ToInt32())
                        End If
                        If DataSourceService.DatabaseIndex = 3 Then
                            dsnSetup.RemoveAccessDsn(originalSourceName, txtPath.Text, Me)
                            dsnSetup.AddAccessDsn(txtSourceName.Text, txtPath.Text, Me)
                        End If
                        btnSave.Text = StringTable.ᥬᙅ
                        btnModify.Enabled = True
                        grpSource.Text = StringTable.aej
                        txtSourceName.Clear()
                        txtPath.Clear()
                        btnNext.Enabled = True
                        isModifying = False
                    Else
                        ' Reached only when both name and path match existing rows, so the message
                        ' always appears and the edit stays open for Cancel.
                        If pathIsNew <> True Then
                            System.Windows.Forms.MessageBox.Show(StringTable.ᥰᙅ, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                        End If
                        btnCancelEdit.Enabled = True
                    End If
                ElseIf nameIsNew = True AndAlso pathIsNew <> False Then
                    dsnSetup = New DsnConfigurator()
                    If DataSourceService.DatabaseIndex = 1 Then
                        dsnSetup.AddCsvDsn(txtSourceName.Text, txtPath.Text, Me)
                    End If
                    If DataSourceService.DatabaseIndex = 2 Then
                        dsnSetup.AddExcelDsn(txtSourceName.Text, txtPath.Text, Me.Handle.ToInt32())
                    End If
                    If DataSourceService.DatabaseIndex = 3 Then
                        dsnSetup.AddAccessDsn(txtSourceName.Text, txtPath.Text, Me)
                    End If
                    btnSave.Text = StringTable.ᥲᙅ
                    btnModify.Enabled = True
                    grpSource.Text = StringTable.ᙂᙆ
                    txtSourceName.Clear()
                    txtPath.Clear()
                    btnNext.Enabled = True
                Else
                    ' In this branch isModifying is already False, so a taken path is reported
                    ' first and a taken name only when the path is new.
                    If pathIsNew = False AndAlso isModifying = False Then
                        System.Windows.Forms.MessageBox.Show(StringTable.ᙄᙆ, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                    ElseIf nameIsNew = False AndAlso isModifying = False Then
                        System.Windows.Forms.MessageBox.Show(StringTable.ᙆᙆ, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                    End If
                    If nameIsNew = True Then
                        isModifying = False
                    End If
                End If
            Else
                ' The path names neither a folder nor a file; Cancel stays enabled so the edit can
                ' be dropped.
                System.Windows.Forms.MessageBox.Show(StringTable.ᙈᙆ, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                btnCancelEdit.Enabled = True
            End If
            ' The list is rebuilt even when nothing changed; the index saved before the rebuild is
            ' reselected below by position, not by entry.
            RefreshListView()
        Else
            ' An empty name after trimming or an empty path ends here without touching any source.
            System.Windows.Forms.MessageBox.Show(StringTable.ᙊᙆ, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End If
        If selectedIndex > -1 Then
            lvwDataSources.Items(selectedIndex).Selected = True
            lvwDataSources.Select()
        End If
#End Region

    End Sub

    ''' <summary>
    ''' Mode 1 picks a folder; modes 2 and 3 pick a file with their own filter and accept it only if
    ''' its name ends with that mode's marker, otherwise the path box is left unchanged. The mode is
    ''' read from cboMode.SelectedIndex here rather than from DatabaseIndex.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If cboMode.SelectedIndex = 1 Then
            If System.IO.Directory.Exists(txtPath.Text) Then
                dlgFolder.SelectedPath = txtPath.Text
            End If
            dlgFolder.Description = StringTable.ᙘᙆ
            If dlgFolder.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                txtPath.Text = dlgFolder.SelectedPath
            End If
        End If
        If cboMode.SelectedIndex = 2 Then
            If System.IO.File.Exists(txtPath.Text) Then
                dlgOpenFile.FileName = txtPath.Text
            End If
            dlgOpenFile.Filter = StringTable.ᙎᙆ
            If dlgOpenFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' EndsWith with a string argument compares case-sensitively, so a name differing
                ' from the marker only in letter case is rejected.
                If dlgOpenFile.FileName.EndsWith(StringTable.ᙾᙆ) Then
                    txtPath.Text = dlgOpenFile.FileName
                End If
            End If
        End If
        If cboMode.SelectedIndex = 3 Then
            If System.IO.File.Exists(txtPath.Text) Then
                dlgOpenFile.FileName = txtPath.Text
            End If
            dlgOpenFile.Filter = StringTable.ᙒᙆ
            If dlgOpenFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If dlgOpenFile.FileName.EndsWith(StringTable.ᙔᙆ) Then
                    txtPath.Text = dlgOpenFile.FileName
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the selected row into the edit boxes, remembers its name as originalSourceName and
    ''' sets isModifying; Next and Modify stay disabled until a save or cancel finishes the edit.
    ''' </summary>
    Private Sub btnModify_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If lvwDataSources.SelectedItems.Count = 0 Then
            System.Windows.Forms.MessageBox.Show(StringTable.ᙖᙆ, OdbcDsnInfo.MessageCaption, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            btnSave.Focus()
            Return
        End If
        isModifying = True
        If lvwDataSources.SelectedItems.Count <> 0 Then
            originalSourceName = lvwDataSources.SelectedItems(0).Text
            txtSourceName.Text = lvwDataSources.SelectedItems(0).Text
            txtPath.Text = lvwDataSources.SelectedItems(0).SubItems(1).Text
            grpSource.Text = StringTable.ᙀᙆ
            btnSave.Text = StringTable.ᙚᙆ
            btnCancelEdit.Visible = True
            btnSave.Select()
            btnNext.Enabled = False
            btnModify.Enabled = False
            btnCancelEdit.Enabled = True
            ' Focus ends on the path box, after the earlier Select on the Save button.
            txtPath.Select()
        End If
    End Sub

    ''' <summary>
    ''' Drops the edit without touching any stored source and restores the add-state captions and
    ''' buttons.
    ''' </summary>
    Private Sub btnCancelEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        btnSave.Text = StringTable.ᙙᙆ
        btnModify.Enabled = True
        grpSource.Text = StringTable.ᙞᙆ
        lvwDataSources.Focus()
        txtSourceName.Clear()
        txtPath.Clear()
        btnNext.Enabled = True
        btnCancelEdit.Enabled = False
        isModifying = False
    End Sub

    Private Sub txtSourceName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Cr is Enter and 27 is Escape. PerformClick raises nothing while the target button is
        ' disabled.
        If e.KeyChar = ControlChars.Cr Then
            btnSave.PerformClick()
        End If
        If e.KeyChar = ChrW(27) Then
            btnCancelEdit.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Same key handling as the source name box, so Enter saves and Escape cancels from either
    ''' field.
    ''' </summary>
    Private Sub txtPath_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If e.KeyChar = ControlChars.Cr Then
            btnSave.PerformClick()
        End If
        If e.KeyChar = ChrW(27) Then
            btnCancelEdit.PerformClick()
        End If
    End Sub

    Private Sub DirectoryForm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    End Sub

    Private Sub DirectoryForm_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
    End Sub

    ''' <summary>
    ''' Enter on a list row opens that source exactly as clicking Next would.
    ''' </summary>
    Private Sub lvwDataSources_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If e.KeyChar = ControlChars.Cr Then
            btnNext.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Enter in the database box runs the mode 0 Next path.
    ''' </summary>
    Private Sub cboDatabase_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If e.KeyChar = ControlChars.Cr Then
            btnNext.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Opens a new LoginForm without blocking, at the position of CachedItems(0), and hides that
    ''' form; the list must already hold an entry, which Load provides.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs)
#Region "cancel"
        Dim loginDialog As New LoginForm()
        Dim firstForm As System.Windows.Forms.Form = CType(AppState.CachedItems(0), System.Windows.Forms.Form)
        loginDialog.Location = New System.Drawing.Point(firstForm.Location.X, firstForm.Location.Y)
        loginDialog.Show()
        firstForm.Visible = False
#End Region
    End Sub

    ''' <summary>
    ''' Public so other forms can hand focus back to the mode combo.
    ''' </summary>
    Public Sub SelectModeCombo()
        cboMode.Select()
    End Sub

    ''' <summary>
    ''' Clears the connection fields and rebuilds the mode list with four entries; their order gives
    ''' the indices 0 to 3 that every mode check in this class relies on.
    ''' </summary>
    Public Sub PopulateModes()
        ResetFields()
        cboMode.Items.Clear()
        Try
            Dim currentIndex As Integer, currentItem As Object
            currentIndex = cboMode.SelectedIndex
            currentItem = cboMode.SelectedItem
            cboMode.Items.Add(StringTable.ᙠᙆ)
            cboMode.Items.Add(StringTable.ᙢᙆ)
            cboMode.Items.Add(StringTable.ᙤᙆ)
            cboMode.Items.Add(StringTable.ᙦᙆ)
        Catch ex As System.Exception
            Dim logger As New ErrorLogger()
            logger.AppendLogLine(System.Windows.Forms.Application.StartupPath, ex.Message.ToString())
        End Try
    End Sub

End Class
