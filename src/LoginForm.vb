Partial Public Class LoginForm
    Public FailedAttempts As Integer
    Public UserName As String
    Public Password As String
    Public Domain As String
    Public ServerAddress As String
    Public Title As String = ""
    Public Subtitle As String = ""
    Dim uaaa As New DataSourceService
    Dim chkf As Boolean = True
    Dim m As Boolean
    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.


    End Sub
    ''' <summary>
    ''' Requires a non-blank first box always, and a domain only when that box holds no "@". An
    ''' address carries its own domain.
    ''' </summary>
    Private Function TXTCheck() As Boolean

        If txtUEMAIL.Text.Trim = "" Then
            MessageBox.Show(StringTable.pq, OdbcDsnInfo.DefaultSetting, MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtUEMAIL.Focus()
            Return False
        End If
        If txtUID.Text.Trim = "" Then
            If IsEmail() Then
                MessageBox.Show(StringTable.pr, OdbcDsnInfo.DefaultSetting, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtUID.Focus()
                Return False
            End If
        End If
        Return True
    End Function
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim count2 As Integer = AppState.CachedItems.Count - 1
        Dim f As Form = CType(AppState.CachedItems(count2), Form)
        AppState.CachedItems.RemoveAt(count2)
        Me.Close()
        f.Show()
    End Sub
    Public Function ParseEmail() As Boolean
        Dim str As String = txtUEMAIL.Text.Trim
        Dim cnt As Integer = 0
        If str.Contains("@") = False Then
            Return False
        End If
        For Each strTemp As String In str.Split(New [Char]() {"@"c})
            If cnt = 0 Then
                uaaa.DirectoryUser = strTemp
            End If
            cnt = cnt + 1
            uaaa.DirectoryServer = strTemp
        Next
        Return True
    End Function
    ''' <summary>
    ''' Returns True when the text has no "@", so a True result means a plain user name that needs a
    ''' domain.
    ''' </summary>
    Private Function IsEmail() As Boolean
        Dim temp As String
        temp = txtUEMAIL.Text
        Dim sta As Boolean = False
        If temp.Contains("@") = False Then
            sta = True
        End If
        Return sta
    End Function
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim obj1 As New DetailForm
        Dim objC As New DirectoryForm

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The fields are filled before TXTCheck runs, so a failed check still leaves them set from
        ' this attempt.
        If txtUEMAIL.Text.Trim.Contains("@") Then
            m = ParseEmail()
        Else
            uaaa.DirectoryServer = txtUID.Text.Trim
            uaaa.DirectoryUser = txtUEMAIL.Text.Trim
        End If
        uaaa.DirectoryPassword = _passwordTextBox.Text
        If TXTCheck() = False Then
            Exit Sub
        End If
        Dim temp As Boolean
        Dim f As Form
        Try
            temp = True
            temp = uaaa.ValidateDomainLogin(uaaa.DirectoryServer, uaaa.DirectoryUser.Trim(), uaaa.DirectoryPassword)
            If temp = False Then
                MessageBox.Show(StringTable.pt, OdbcDsnInfo.DefaultSetting, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            AppState.CachedItems.Add(Me)
            ' Cleared before Close so login_FormClosed does not exit the application after a
            ' successful sign-in.
            chkf = False
            ' CachedItems(0) is taken to be the DirectoryForm, so it must be cached before this
            ' form opens.
            f = CType(AppState.CachedItems(0), Form)
            f.Location = New System.Drawing.Point(Me.Location.X, Me.Location.Y)
            TryCast(f, DirectoryForm).PopulateModes()
            f.Visible = True
            Me.Close()
        Catch ex As Exception
            If ex.Message.ToString = StringTable.pv Then
                MessageBox.Show(StringTable.px, OdbcDsnInfo.DefaultSetting, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(ex.Message, OdbcDsnInfo.DefaultSetting, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Exit Sub
        End Try
        Dim frmStart As Form = CType(AppState.CachedItems(0), Form)
        TryCast(frmStart, DirectoryForm).SelectModeCombo()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub txtUEMAIL_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' The domain box is disabled while the first box holds an "@", since the domain then comes
        ' from the address.
        If txtUEMAIL.Text.IndexOf("@"c) = -1 Then
            txtUID.Enabled = True
        Else
            txtUID.Enabled = False
        End If
    End Sub

    Private Sub txtUID_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            btnOk_Click(sender, e)
        End If
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            btnOk_Click(sender, e)
        End If
    End Sub
    Private Sub login_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        AppState.PendingItems.Add(Me)
    End Sub

    Private Sub login_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        ' Only a close without a successful sign-in reaches here, and it ends the application.
        If chkf = True Then
            System.Windows.Forms.Application.Exit()
            chkf = False
            Dim f As Form = CType(AppState.CachedItems(0), Form)
            f.Close()
        End If
    End Sub

    Private Sub btncancel_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim F As Form = CType(AppState.CachedItems(0), Form)
        F.Close()
        System.Windows.Forms.Application.Exit()
    End Sub

    Private Sub btnhelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim uu As String = StringTable.pz
        Dim startinfo As String = uu
        System.Diagnostics.Process.Start(StringTable.qb, startinfo)
    End Sub
End Class
