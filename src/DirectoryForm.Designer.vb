Partial Class DirectoryForm
    Inherits System.Windows.Forms.Form

    Private cboMode As System.Windows.Forms.ComboBox
    Private lblMode As System.Windows.Forms.Label
    Private btnExit As System.Windows.Forms.Button
    Private btnNext As System.Windows.Forms.Button
    Private txtUserName As System.Windows.Forms.TextBox
    Private lblPassword As System.Windows.Forms.Label
    Private lblUserName As System.Windows.Forms.Label
    Private btnConnect As System.Windows.Forms.Button
    Private lblDatabase As System.Windows.Forms.Label
    Private rdoSqlAuth As System.Windows.Forms.RadioButton
    Private rdoWindowsAuth As System.Windows.Forms.RadioButton
    Private cboServer As System.Windows.Forms.ComboBox
    Private lblServer As System.Windows.Forms.Label
    Private lblDescription As System.Windows.Forms.Label
    Public PasswordTextBox As System.Windows.Forms.TextBox
    Private lblLogo As System.Windows.Forms.Label
    Private cboDatabase As System.Windows.Forms.ComboBox
    Private tabMain As System.Windows.Forms.TabControl
    Private tabConnection As System.Windows.Forms.TabPage
    Private tabDataSources As System.Windows.Forms.TabPage
    Private tabSpare As System.Windows.Forms.TabPage
    Private btnDelete As System.Windows.Forms.Button
    Private lvwDataSources As System.Windows.Forms.ListView
    Private colName As System.Windows.Forms.ColumnHeader
    Private colPath As System.Windows.Forms.ColumnHeader
    Private grpSource As System.Windows.Forms.GroupBox
    Private txtPath As System.Windows.Forms.TextBox
    Private lblPath As System.Windows.Forms.Label
    Private btnBrowse As System.Windows.Forms.Button
    Private txtSourceName As System.Windows.Forms.TextBox
    Private lblSourceName As System.Windows.Forms.Label
    Private grpImport As System.Windows.Forms.GroupBox
    Private txtImportPath As System.Windows.Forms.TextBox
    Private lblImportPath As System.Windows.Forms.Label
    Private btnImportBrowse As System.Windows.Forms.Button
    Private txtImportName As System.Windows.Forms.TextBox
    Private lblImportName As System.Windows.Forms.Label
    Private btnImport As System.Windows.Forms.Button
    Private lvwImport As System.Windows.Forms.ListView
    Private colImportName As System.Windows.Forms.ColumnHeader
    Private colImportPath As System.Windows.Forms.ColumnHeader
    Private btnSave As System.Windows.Forms.Button
    Private dlgFolder As System.Windows.Forms.FolderBrowserDialog
    Private btnModify As System.Windows.Forms.Button
    Private btnCancelEdit As System.Windows.Forms.Button
    Private dlgOpenFile As System.Windows.Forms.OpenFileDialog
    Private btnBack As System.Windows.Forms.Button
    Private components As System.ComponentModel.Container

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "init"
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DirectoryForm))
        cboMode = New System.Windows.Forms.ComboBox()
        lblMode = New System.Windows.Forms.Label()
        btnExit = New System.Windows.Forms.Button()
        btnNext = New System.Windows.Forms.Button()
        txtUserName = New System.Windows.Forms.TextBox()
        lblPassword = New System.Windows.Forms.Label()
        lblUserName = New System.Windows.Forms.Label()
        btnConnect = New System.Windows.Forms.Button()
        cboDatabase = New System.Windows.Forms.ComboBox()
        lblDatabase = New System.Windows.Forms.Label()
        rdoSqlAuth = New System.Windows.Forms.RadioButton()
        rdoWindowsAuth = New System.Windows.Forms.RadioButton()
        cboServer = New System.Windows.Forms.ComboBox()
        lblServer = New System.Windows.Forms.Label()
        lblDescription = New System.Windows.Forms.Label()
        PasswordTextBox = New System.Windows.Forms.TextBox()
        lblLogo = New System.Windows.Forms.Label()
        tabMain = New System.Windows.Forms.TabControl()
        tabConnection = New System.Windows.Forms.TabPage()
        tabDataSources = New System.Windows.Forms.TabPage()
        btnModify = New System.Windows.Forms.Button()
        grpSource = New System.Windows.Forms.GroupBox()
        btnCancelEdit = New System.Windows.Forms.Button()
        btnSave = New System.Windows.Forms.Button()
        txtPath = New System.Windows.Forms.TextBox()
        lblPath = New System.Windows.Forms.Label()
        btnBrowse = New System.Windows.Forms.Button()
        txtSourceName = New System.Windows.Forms.TextBox()
        lblSourceName = New System.Windows.Forms.Label()
        btnDelete = New System.Windows.Forms.Button()
        lvwDataSources = New System.Windows.Forms.ListView()
        colName = New System.Windows.Forms.ColumnHeader()
        colPath = New System.Windows.Forms.ColumnHeader()
        grpImport = New System.Windows.Forms.GroupBox()
        txtImportPath = New System.Windows.Forms.TextBox()
        lblImportPath = New System.Windows.Forms.Label()
        btnImportBrowse = New System.Windows.Forms.Button()
        txtImportName = New System.Windows.Forms.TextBox()
        lblImportName = New System.Windows.Forms.Label()
        btnImport = New System.Windows.Forms.Button()
        lvwImport = New System.Windows.Forms.ListView()
        colImportName = New System.Windows.Forms.ColumnHeader()
        colImportPath = New System.Windows.Forms.ColumnHeader()
        dlgFolder = New System.Windows.Forms.FolderBrowserDialog()
        dlgOpenFile = New System.Windows.Forms.OpenFileDialog()
        btnBack = New System.Windows.Forms.Button()
        tabMain.SuspendLayout()
        tabConnection.SuspendLayout()
        tabDataSources.SuspendLayout()
        grpSource.SuspendLayout()
        grpImport.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboMode
        '
        cboMode.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        cboMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cboMode.Location = New System.Drawing.Point(252, 12)
        cboMode.Name = StringTable.ᡒᙅ
        cboMode.Size = New System.Drawing.Size(341, 21)
        cboMode.TabIndex = 2
        AddHandler cboMode.SelectedIndexChanged, AddressOf cboMode_SelectedIndexChanged
        AddHandler cboMode.Leave, AddressOf cboMode_Leave
        '
        'lblMode
        '
        lblMode.Location = New System.Drawing.Point(176, 15)
        lblMode.Name = StringTable.ᡔᙅ
        lblMode.Size = New System.Drawing.Size(70, 17)
        lblMode.TabIndex = 1
        lblMode.Text = StringTable.ᡖᙅ
        '
        'btnExit
        '
        btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        btnExit.Location = New System.Drawing.Point(179, 330)
        btnExit.Name = StringTable.ᡀᙅ
        btnExit.Size = New System.Drawing.Size(94, 29)
        btnExit.TabIndex = 6
        btnExit.Text = StringTable.ᡚᙅ
        AddHandler btnExit.Click, AddressOf btnExit_Click
        AddHandler btnExit.Leave, AddressOf btnExit_Leave
        '
        'btnNext
        '
        btnNext.Location = New System.Drawing.Point(499, 330)
        btnNext.Name = StringTable.ᡙᙅ
        btnNext.Size = New System.Drawing.Size(94, 29)
        btnNext.TabIndex = 4
        btnNext.Text = StringTable.ᡞᙅ
        AddHandler btnNext.Click, AddressOf btnNext_Click
        '
        'txtUserName
        '
        txtUserName.Enabled = False
        txtUserName.Location = New System.Drawing.Point(92, 148)
        txtUserName.Multiline = True
        txtUserName.Name = StringTable.ᡠᙅ
        txtUserName.Size = New System.Drawing.Size(309, 21)
        txtUserName.TabIndex = 6
        AddHandler txtUserName.TextChanged, AddressOf txtUserName_TextChanged
        '
        'lblPassword
        '
        lblPassword.Enabled = False
        lblPassword.Location = New System.Drawing.Point(26, 178)
        lblPassword.Name = StringTable.ᡢᙅ
        lblPassword.Size = New System.Drawing.Size(60, 19)
        lblPassword.TabIndex = 7
        lblPassword.Text = StringTable.ᡤᙅ
        '
        'lblUserName
        '
        lblUserName.Enabled = False
        lblUserName.Location = New System.Drawing.Point(26, 151)
        lblUserName.Name = StringTable.ᡦᙅ
        lblUserName.Size = New System.Drawing.Size(60, 20)
        lblUserName.TabIndex = 5
        lblUserName.Text = StringTable.ᡨᙅ
        '
        'btnConnect
        '
        btnConnect.Enabled = False
        btnConnect.Location = New System.Drawing.Point(217, 214)
        btnConnect.Name = StringTable.ᡪᙅ
        btnConnect.Size = New System.Drawing.Size(64, 21)
        btnConnect.TabIndex = 11
        btnConnect.Text = StringTable.ᡬᙅ
        AddHandler btnConnect.Click, AddressOf btnConnect_Click
        AddHandler btnConnect.TabIndexChanged, AddressOf btnConnect_TabIndexChanged
        '
        'cboDatabase
        '
        cboDatabase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cboDatabase.Enabled = False
        cboDatabase.Location = New System.Drawing.Point(92, 214)
        cboDatabase.Name = StringTable.ᡮᙅ
        cboDatabase.Size = New System.Drawing.Size(117, 21)
        cboDatabase.TabIndex = 10
        AddHandler cboDatabase.Leave, AddressOf cboDatabase_Leave
        AddHandler cboDatabase.KeyPress, AddressOf cboDatabase_KeyPress
        '
        'lblDatabase
        '
        lblDatabase.Location = New System.Drawing.Point(26, 217)
        lblDatabase.Name = StringTable.ᡰᙅ
        lblDatabase.Size = New System.Drawing.Size(57, 20)
        lblDatabase.TabIndex = 9
        lblDatabase.Text = StringTable.ᡲᙅ
        '
        'rdoSqlAuth
        '
        rdoSqlAuth.Location = New System.Drawing.Point(9, 106)
        rdoSqlAuth.Name = StringTable.ᢂᙅ
        rdoSqlAuth.Size = New System.Drawing.Size(224, 24)
        rdoSqlAuth.TabIndex = 4
        rdoSqlAuth.TabStop = True
        rdoSqlAuth.Text = StringTable.ᢄᙅ
        AddHandler rdoSqlAuth.CheckedChanged, AddressOf rdoSqlAuth_CheckedChanged
        '
        'rdoWindowsAuth
        '
        rdoWindowsAuth.Location = New System.Drawing.Point(9, 76)
        rdoWindowsAuth.Name = StringTable.acm
        rdoWindowsAuth.Size = New System.Drawing.Size(232, 24)
        rdoWindowsAuth.TabIndex = 3
        rdoWindowsAuth.TabStop = True
        rdoWindowsAuth.Text = StringTable.ᢈᙅ
        AddHandler rdoWindowsAuth.CheckedChanged, AddressOf rdoWindowsAuth_CheckedChanged
        '
        'cboServer
        '
        cboServer.Location = New System.Drawing.Point(92, 52)
        cboServer.Name = StringTable.ᢊᙅ
        cboServer.Size = New System.Drawing.Size(309, 21)
        cboServer.TabIndex = 2
        AddHandler cboServer.SelectedIndexChanged, AddressOf cboServer_SelectedIndexChanged
        '
        'lblServer
        '
        lblServer.Location = New System.Drawing.Point(26, 55)
        lblServer.Name = StringTable.ᢘᙅ
        lblServer.Size = New System.Drawing.Size(44, 15)
        lblServer.TabIndex = 1
        lblServer.Text = StringTable.ᢎᙅ
        '
        'lblDescription
        '
        lblDescription.Location = New System.Drawing.Point(27, 4)
        lblDescription.Name = StringTable.ᢾᙅ
        lblDescription.Size = New System.Drawing.Size(374, 40)
        lblDescription.TabIndex = 0
        lblDescription.Text = StringTable.ᢒᙅ
        '
        'PasswordTextBox
        '
        PasswordTextBox.Enabled = False
        PasswordTextBox.Location = New System.Drawing.Point(92, 175)
        PasswordTextBox.Name = StringTable.ᢔᙅ
        PasswordTextBox.PasswordChar = "*"c
        PasswordTextBox.Size = New System.Drawing.Size(309, 20)
        PasswordTextBox.TabIndex = 8
        PasswordTextBox.UseSystemPasswordChar = True
        AddHandler PasswordTextBox.TextChanged, AddressOf PasswordTextBox_TextChanged
        AddHandler PasswordTextBox.Leave, AddressOf PasswordTextBox_Leave
        '
        'lblLogo
        '
        lblLogo.BackColor = System.Drawing.Color.White
        lblLogo.Font = New System.Drawing.Font(StringTable.ᢖᙅ, 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblLogo.ForeColor = System.Drawing.Color.Black
        lblLogo.Image = Global.Active_Directory_2._0.Properties.Resources.AboutLogo2
        lblLogo.ImageAlign = System.Drawing.ContentAlignment.TopRight
        lblLogo.Location = New System.Drawing.Point(2, 2)
        lblLogo.Name = StringTable.ᢀᙅ
        lblLogo.Size = New System.Drawing.Size(166, 360)
        lblLogo.TabIndex = 0
        '
        'tabMain
        '
        tabMain.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        tabMain.Controls.Add(tabConnection)
        tabMain.Controls.Add(tabDataSources)
        tabMain.Location = New System.Drawing.Point(174, 42)
        tabMain.Margin = New System.Windows.Forms.Padding(0)
        tabMain.Name = StringTable.ᢚᙅ
        tabMain.Padding = New System.Drawing.Point(0, 0)
        tabMain.SelectedIndex = 0
        tabMain.Size = New System.Drawing.Size(423, 285)
        tabMain.TabIndex = 3
        tabMain.TabStop = False
        '
        'tabConnection
        '
        tabConnection.Controls.Add(txtUserName)
        tabConnection.Controls.Add(rdoWindowsAuth)
        tabConnection.Controls.Add(lblPassword)
        tabConnection.Controls.Add(PasswordTextBox)
        tabConnection.Controls.Add(lblUserName)
        tabConnection.Controls.Add(lblDescription)
        tabConnection.Controls.Add(btnConnect)
        tabConnection.Controls.Add(lblServer)
        tabConnection.Controls.Add(cboDatabase)
        tabConnection.Controls.Add(cboServer)
        tabConnection.Controls.Add(lblDatabase)
        tabConnection.Controls.Add(rdoSqlAuth)
        tabConnection.Location = New System.Drawing.Point(4, 25)
        tabConnection.Name = StringTable.ᢙᙅ
        tabConnection.Padding = New System.Windows.Forms.Padding(3)
        tabConnection.Size = New System.Drawing.Size(415, 256)
        tabConnection.TabIndex = 0
        tabConnection.Text = StringTable.ᢞᙅ
        tabConnection.UseVisualStyleBackColor = True
        '
        'tabDataSources
        '
        tabDataSources.Controls.Add(btnModify)
        tabDataSources.Controls.Add(grpSource)
        tabDataSources.Controls.Add(btnDelete)
        tabDataSources.Controls.Add(lvwDataSources)
        tabDataSources.Location = New System.Drawing.Point(4, 25)
        tabDataSources.Margin = New System.Windows.Forms.Padding(0)
        tabDataSources.Name = StringTable.ᢠᙅ
        tabDataSources.Size = New System.Drawing.Size(415, 256)
        tabDataSources.TabIndex = 1
        tabDataSources.Text = StringTable.ᢢᙅ
        tabDataSources.UseVisualStyleBackColor = True
        '
        'btnModify
        '
        btnModify.Location = New System.Drawing.Point(282, 127)
        btnModify.Name = StringTable.ᢤᙅ
        btnModify.Size = New System.Drawing.Size(62, 23)
        btnModify.TabIndex = 1
        btnModify.Text = StringTable.ᢦᙅ
        btnModify.UseVisualStyleBackColor = True
        AddHandler btnModify.Click, AddressOf btnModify_Click
        '
        'grpSource
        '
        grpSource.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        grpSource.Controls.Add(btnCancelEdit)
        grpSource.Controls.Add(btnSave)
        grpSource.Controls.Add(txtPath)
        grpSource.Controls.Add(lblPath)
        grpSource.Controls.Add(btnBrowse)
        grpSource.Controls.Add(txtSourceName)
        grpSource.Controls.Add(lblSourceName)
        grpSource.Location = New System.Drawing.Point(3, 142)
        grpSource.Name = StringTable.ᢨᙅ
        grpSource.Size = New System.Drawing.Size(412, 111)
        grpSource.TabIndex = 3
        grpSource.TabStop = False
        grpSource.Text = StringTable.ᢪᙅ
        '
        'btnCancelEdit
        '
        btnCancelEdit.Enabled = False
        btnCancelEdit.Location = New System.Drawing.Point(276, 77)
        btnCancelEdit.Name = StringTable.acq
        btnCancelEdit.Size = New System.Drawing.Size(62, 23)
        btnCancelEdit.TabIndex = 6
        btnCancelEdit.Text = StringTable.acs
        btnCancelEdit.UseVisualStyleBackColor = True
        AddHandler btnCancelEdit.Click, AddressOf btnCancelEdit_Click
        '
        'btnSave
        '
        btnSave.Location = New System.Drawing.Point(208, 77)
        btnSave.Name = StringTable.ᢰᙅ
        btnSave.Size = New System.Drawing.Size(62, 23)
        btnSave.TabIndex = 5
        btnSave.Text = StringTable.ᢲᙅ
        btnSave.UseVisualStyleBackColor = True
        AddHandler btnSave.Click, AddressOf btnSave_Click
        '
        'txtPath
        '
        txtPath.Location = New System.Drawing.Point(127, 51)
        txtPath.Name = StringTable.ᣂᙅ
        txtPath.Size = New System.Drawing.Size(211, 20)
        txtPath.TabIndex = 3
        AddHandler txtPath.KeyPress, AddressOf txtPath_KeyPress
        '
        'lblPath
        '
        lblPath.AutoSize = True
        lblPath.Location = New System.Drawing.Point(6, 51)
        lblPath.Name = StringTable.ᣄᙅ
        lblPath.Size = New System.Drawing.Size(113, 13)
        lblPath.TabIndex = 2
        lblPath.Text = StringTable.ᣆᙅ
        '
        'btnBrowse
        '
        btnBrowse.Location = New System.Drawing.Point(344, 51)
        btnBrowse.Name = StringTable.ᣈᙅ
        btnBrowse.Size = New System.Drawing.Size(62, 23)
        btnBrowse.TabIndex = 4
        btnBrowse.Text = StringTable.ᣊᙅ
        btnBrowse.UseVisualStyleBackColor = True
        AddHandler btnBrowse.Click, AddressOf btnBrowse_Click
        '
        'txtSourceName
        '
        txtSourceName.Location = New System.Drawing.Point(127, 19)
        txtSourceName.Name = StringTable.ᣘᙅ
        txtSourceName.Size = New System.Drawing.Size(211, 20)
        txtSourceName.TabIndex = 1
        AddHandler txtSourceName.KeyPress, AddressOf txtSourceName_KeyPress
        '
        'lblSourceName
        '
        lblSourceName.AutoSize = True
        lblSourceName.Location = New System.Drawing.Point(6, 19)
        lblSourceName.Name = StringTable.ᣎᙅ
        lblSourceName.Size = New System.Drawing.Size(101, 13)
        lblSourceName.TabIndex = 0
        lblSourceName.Text = StringTable.act
        '
        'btnDelete
        '
        btnDelete.Location = New System.Drawing.Point(350, 127)
        btnDelete.Name = StringTable.ᣒᙅ
        btnDelete.Size = New System.Drawing.Size(62, 23)
        btnDelete.TabIndex = 2
        btnDelete.Text = StringTable.ᣔᙅ
        btnDelete.UseVisualStyleBackColor = True
        AddHandler btnDelete.Click, AddressOf btnDelete_Click
        '
        'lvwDataSources
        '
        lvwDataSources.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {colName, colPath})
        lvwDataSources.FullRowSelect = True
        lvwDataSources.HideSelection = False
        lvwDataSources.Location = New System.Drawing.Point(1, -1)
        lvwDataSources.MultiSelect = False
        lvwDataSources.Name = StringTable.ᣖᙅ
        lvwDataSources.Size = New System.Drawing.Size(414, 122)
        lvwDataSources.Sorting = System.Windows.Forms.SortOrder.Ascending
        lvwDataSources.TabIndex = 0
        lvwDataSources.UseCompatibleStateImageBehavior = False
        lvwDataSources.View = System.Windows.Forms.View.Details
        AddHandler lvwDataSources.KeyPress, AddressOf lvwDataSources_KeyPress
        '
        'colName
        '
        colName.Text = StringTable.ᣀᙅ
        colName.Width = 120
        '
        'colPath
        '
        colPath.Text = StringTable.ᣚᙅ
        colPath.Width = 287
        '
        'grpImport
        '
        grpImport.Controls.Add(txtImportPath)
        grpImport.Controls.Add(lblImportPath)
        grpImport.Controls.Add(btnImportBrowse)
        grpImport.Controls.Add(txtImportName)
        grpImport.Controls.Add(lblImportName)
        grpImport.Location = New System.Drawing.Point(6, 187)
        grpImport.Name = StringTable.ᣙᙅ
        grpImport.Size = New System.Drawing.Size(406, 66)
        grpImport.TabIndex = 20
        grpImport.TabStop = False
        grpImport.Text = StringTable.ᣞᙅ
        '
        'txtImportPath
        '
        txtImportPath.Location = New System.Drawing.Point(129, 37)
        txtImportPath.Name = StringTable.ᣠᙅ
        txtImportPath.Size = New System.Drawing.Size(193, 20)
        txtImportPath.TabIndex = 14
        '
        'lblImportPath
        '
        lblImportPath.AutoSize = True
        lblImportPath.Location = New System.Drawing.Point(10, 40)
        lblImportPath.Name = StringTable.ᣢᙅ
        lblImportPath.Size = New System.Drawing.Size(113, 13)
        lblImportPath.TabIndex = 13
        lblImportPath.Text = StringTable.ᣤᙅ
        '
        'btnImportBrowse
        '
        btnImportBrowse.Location = New System.Drawing.Point(328, 37)
        btnImportBrowse.Name = StringTable.ᣦᙅ
        btnImportBrowse.Size = New System.Drawing.Size(75, 23)
        btnImportBrowse.TabIndex = 12
        btnImportBrowse.Text = StringTable.ᣨᙅ
        btnImportBrowse.UseVisualStyleBackColor = True
        '
        'txtImportName
        '
        txtImportName.Location = New System.Drawing.Point(130, 15)
        txtImportName.Name = StringTable.ᣪᙅ
        txtImportName.Size = New System.Drawing.Size(192, 20)
        txtImportName.TabIndex = 11
        '
        'lblImportName
        '
        lblImportName.AutoSize = True
        lblImportName.Location = New System.Drawing.Point(10, 18)
        lblImportName.Name = StringTable.ᣬᙅ
        lblImportName.Size = New System.Drawing.Size(101, 13)
        lblImportName.TabIndex = 10
        lblImportName.Text = StringTable.ᣮᙅ
        '
        'btnImport
        '
        btnImport.Location = New System.Drawing.Point(334, 158)
        btnImport.Name = StringTable.ᣰᙅ
        btnImport.Size = New System.Drawing.Size(75, 23)
        btnImport.TabIndex = 19
        btnImport.Text = StringTable.ᣲᙅ
        btnImport.UseVisualStyleBackColor = True
        '
        'lvwImport
        '
        lvwImport.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {colImportName, colImportPath})
        lvwImport.FullRowSelect = True
        lvwImport.Location = New System.Drawing.Point(2, 5)
        lvwImport.MultiSelect = False
        lvwImport.Name = StringTable.ᤂᙅ
        lvwImport.Size = New System.Drawing.Size(409, 151)
        lvwImport.Sorting = System.Windows.Forms.SortOrder.Ascending
        lvwImport.TabIndex = 18
        lvwImport.UseCompatibleStateImageBehavior = False
        lvwImport.View = System.Windows.Forms.View.Details
        '
        'colImportName
        '
        colImportName.Width = 151
        '
        'colImportPath
        '
        colImportPath.Width = 120
        '
        'btnBack
        '
        btnBack.DialogResult = System.Windows.Forms.DialogResult.Cancel
        btnBack.Location = New System.Drawing.Point(399, 330)
        btnBack.Name = StringTable.ᤄᙅ
        btnBack.Size = New System.Drawing.Size(94, 29)
        btnBack.TabIndex = 5
        btnBack.Text = StringTable.ᤆᙅ
        btnBack.UseVisualStyleBackColor = True
        AddHandler btnBack.Click, AddressOf btnBack_Click
        '
        'DirectoryForm
        '
        AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        CancelButton = btnBack
        ClientSize = New System.Drawing.Size(605, 365)
        Me.Controls.Add(btnBack)
        Me.Controls.Add(tabMain)
        Me.Controls.Add(lblLogo)
        Me.Controls.Add(cboMode)
        Me.Controls.Add(lblMode)
        Me.Controls.Add(btnExit)
        Me.Controls.Add(btnNext)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Icon = CType(resources.GetObject(StringTable.ᤈᙅ), System.Drawing.Icon)
        KeyPreview = True
        MaximizeBox = False
        Me.Name = StringTable.ᤊᙅ
        SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = StringTable.ᤘᙅ
        AddHandler Me.Load, AddressOf DirectoryForm_Load
        AddHandler Me.FormClosed, AddressOf DirectoryForm_FormClosed
        AddHandler Me.KeyPress, AddressOf DirectoryForm_KeyPress
        AddHandler Me.PreviewKeyDown, AddressOf DirectoryForm_PreviewKeyDown
        tabMain.ResumeLayout(False)
        tabConnection.ResumeLayout(False)
        tabConnection.PerformLayout()
        tabDataSources.ResumeLayout(False)
        grpSource.ResumeLayout(False)
        grpSource.PerformLayout()
        grpImport.ResumeLayout(False)
        grpImport.PerformLayout()
        Me.ResumeLayout(False)
    End Sub
#End Region

End Class
