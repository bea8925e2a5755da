' Collects a directory login, either as user@server in one box or as a user plus a separate
' domain, and checks it through DataSourceService. On success, the form adds itself to
' AppState.CachedItems and clears exitOnClose. It then moves and refreshes the DirectoryForm held
' at index 0 of that list and closes itself. If the form closes while exitOnClose is still set,
' the application exits and the first cached form is closed. Pressing Enter in the domain or
' password box runs the same path as OK.
Partial Public Class LoginForm
    Public DatabaseIndex As Integer
    Public DatabaseName As String
    Public SqlUserName As String
    Public SqlPassword As String
    Public ServerAddress As String
    Public Title As String = ""
    Public Subtitle As String = ""
    ''' <summary>
    ''' Holds the parsed server, user and password that btnOk_Click and ParseEmail fill before the
    ''' validation call reads them back.
    ''' </summary>
    Dim dataService As New DataSourceService
    ''' <summary>
    ''' Stays True until a login succeeds, and login_FormClosed uses it to decide whether closing
    ''' this form ends the application.
    ''' </summary>
    Dim exitOnClose As Boolean = True
    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.


    End Sub
    ''' <summary>
    ''' Returns False and focuses the box at fault when the user is blank, or when the domain is
    ''' blank and the user has no "@". A user such as "ann@corp" needs no domain.
    ''' </summary>
    Private Function CheckFields() As Boolean

        If txtUser.Text.Trim = "" Then
            MessageBox.Show(StringTable.pq, OdbcDsnInfo.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtUser.Focus()
            Return False
        End If
        If txtDomain.Text.Trim = "" Then
            If IsPlainUserName() Then
                MessageBox.Show(StringTable.pr, OdbcDsnInfo.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtDomain.Focus()
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Takes the most recently cached form off the list, closes this form and shows the one it
    ''' removed.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lastIndex As Integer = AppState.CachedItems.Count - 1
        Dim f As Form = CType(AppState.CachedItems(lastIndex), Form)
        AppState.CachedItems.RemoveAt(lastIndex)
        Me.Close()
        f.Show()
    End Sub
    ''' <summary>
    ''' The first piece split on "@" becomes DirectoryUser and the last piece becomes
    ''' DirectoryServer. For example, "ann@corp" gives user "ann" and server "corp", and "a@b@c"
    ''' gives user "a" and server "c".
    ''' </summary>
    Public Function ParseEmail() As Boolean
        Dim str As String = txtUser.Text.Trim
        Dim cnt As Integer = 0
        If str.Contains("@") = False Then
            Return False
        End If
        For Each strTemp As String In str.Split(New [Char]() {"@"c})
            If cnt = 0 Then
                dataService.DirectoryUser = strTemp
            End If
            cnt = cnt + 1
            dataService.DirectoryServer = strTemp
        Next
        Return True
    End Function
    ''' <summary>
    ''' Checks the untrimmed text, so it returns True whenever no "@" is present.
    ''' </summary>
    Private Function IsPlainUserName() As Boolean
        Dim temp As String
        temp = txtUser.Text
        Dim sta As Boolean = False
        If temp.Contains("@") = False Then
            sta = True
        End If
        Return sta
    End Function
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The fields are filled before CheckFields runs, so a failed check still leaves them set
        ' from this attempt.
        If txtUser.Text.Trim.Contains("@") Then
            ParseEmail()
        Else
            dataService.DirectoryServer = txtDomain.Text.Trim
            dataService.DirectoryUser = txtUser.Text.Trim
        End If
        dataService.DirectoryPassword = _passwordTextBox.Text
        If CheckFields() = False Then
            Exit Sub
        End If
        Dim valid As Boolean
        Dim f As Form
        Try
            valid = dataService.ValidateDomainLogin(dataService.DirectoryServer, dataService.DirectoryUser.Trim(), dataService.DirectoryPassword)
            If valid = False Then
                MessageBox.Show(StringTable.pt, OdbcDsnInfo.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' Caching this form and clearing exitOnClose before Close lets login_FormClosed skip
            ' the application exit.
            AppState.CachedItems.Add(Me)
            exitOnClose = False
            ' Index 0 is expected to hold a DirectoryForm; TryCast yields Nothing for any other
            ' form type.
            f = CType(AppState.CachedItems(0), Form)
            f.Location = New System.Drawing.Point(Me.Location.X, Me.Location.Y)
            TryCast(f, DirectoryForm).PopulateModes()
            f.Visible = True
            Me.Close()
        Catch ex As Exception
            ' One known exception message is replaced by a friendlier string, and any other
            ' message is shown as it is.
            If ex.Message.ToString = StringTable.pv Then
                MessageBox.Show(StringTable.px, OdbcDsnInfo.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(ex.Message, OdbcDsnInfo.MessageCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Exit Sub
        End Try
        ' Runs only after a successful login, since every failure path exits the method earlier.
        Dim frmStart As Form = CType(AppState.CachedItems(0), Form)
        TryCast(frmStart, DirectoryForm).SelectModeCombo()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub txtUser_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' The domain box is editable only while the user text lacks "@", which matches the two
        ' login shapes CheckFields accepts.
        If txtUser.Text.IndexOf("@"c) = -1 Then
            txtDomain.Enabled = True
        Else
            txtDomain.Enabled = False
        End If
    End Sub

    Private Sub txtDomain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            btnOk_Click(sender, e)
        End If
    End Sub

    Private Sub PasswordTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            btnOk_Click(sender, e)
        End If
    End Sub
    Private Sub login_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Registers this form in PendingItems each time it loads.
        AppState.PendingItems.Add(Me)
    End Sub

    Private Sub login_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        ' Only a form that never finished a login reaches this branch. It asks the application to
        ' exit and also closes the first cached form.
        If exitOnClose = True Then
            System.Windows.Forms.Application.Exit()
            exitOnClose = False
            Dim f As Form = CType(AppState.CachedItems(0), Form)
            f.Close()
        End If
    End Sub

    ''' <summary>
    ''' Closes the first cached form and exits, whereas btnCancel_Click returns to the previously
    ''' cached form.
    ''' </summary>
    Private Sub btncancel_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim F As Form = CType(AppState.CachedItems(0), Form)
        F.Close()
        System.Windows.Forms.Application.Exit()
    End Sub

    Private Sub btnhelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Starts the help target named in StringTable, passing another StringTable entry as its
        ' argument.
        System.Diagnostics.Process.Start(StringTable.qb, StringTable.pz)
    End Sub
End Class
