Partial Class SearchCriteriaForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SearchCriteriaForm))
        Dim cmd_ComponentDB As System.Windows.Forms.ComboBox
        Me.lblGmEmail = New System.Windows.Forms.Label
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblEngineerEmail = New System.Windows.Forms.Label
        Me.lblTlEmail = New System.Windows.Forms.Label
        Me.lblEmployeeType = New System.Windows.Forms.Label
        Me.lblShEmail = New System.Windows.Forms.Label
        Me.lblDnLocation = New System.Windows.Forms.Label
        Me.lblAdName = New System.Windows.Forms.Label
        Me.lblServerName = New System.Windows.Forms.Label
        Me.cboProtectTestEmail = New System.Windows.Forms.ComboBox
        Me.cboQueryCom = New System.Windows.Forms.ComboBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.cboAllServer = New System.Windows.Forms.ComboBox
        Me.cboFilterName = New System.Windows.Forms.ComboBox
        Me.cboFilterType = New System.Windows.Forms.ComboBox
        Me.cboFilterCount = New System.Windows.Forms.ComboBox
        Me.cboOperationCom = New System.Windows.Forms.ComboBox
        Me.cboDepartmentCode = New System.Windows.Forms.ComboBox
        Me.cboDescription = New System.Windows.Forms.ComboBox
        Me.cboGmEmailAlt = New System.Windows.Forms.ComboBox
        Me.cboServiceTag = New System.Windows.Forms.ComboBox
        Me.lblFilterCom = New System.Windows.Forms.Label
        Me.cboFilterCom = New System.Windows.Forms.ComboBox
        Me.lblServiceTag = New System.Windows.Forms.Label
        Me.lblGmEmailAlt = New System.Windows.Forms.Label
        Me.lblDepartmentCode = New System.Windows.Forms.Label
        Me.lblQueryCom = New System.Windows.Forms.Label
        Me.lblAllServer = New System.Windows.Forms.Label
        Me.lblFilterName = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblFilterType = New System.Windows.Forms.Label
        Me.lblFilterCount = New System.Windows.Forms.Label
        Me.lblOperationCom = New System.Windows.Forms.Label
        Me.lblTeamEmail = New System.Windows.Forms.Label
        Me.lblFilterEmail = New System.Windows.Forms.Label
        Me.lblSmEmail = New System.Windows.Forms.Label
        Me.lblFilterTitle = New System.Windows.Forms.Label
        Me.lblProtectTestEmail = New System.Windows.Forms.Label
        Me.cboFilterEmail = New System.Windows.Forms.ComboBox
        Me.cboSmEmail = New System.Windows.Forms.ComboBox
        Me.cboTeamEmail = New System.Windows.Forms.ComboBox
        Me.cboShEmail = New System.Windows.Forms.ComboBox
        Me.cboDnLocation = New System.Windows.Forms.ComboBox
        Me.cboAdName = New System.Windows.Forms.ComboBox
        Me.cboServerName = New System.Windows.Forms.ComboBox
        Me.cboEngineerEmail = New System.Windows.Forms.ComboBox
        Me.cboGmEmail = New System.Windows.Forms.ComboBox
        Me.cboTlEmail = New System.Windows.Forms.ComboBox
        Me.optionsGroup = New System.Windows.Forms.GroupBox
        Me.cboEmployeeType = New System.Windows.Forms.ComboBox
        Me.lblLogo = New System.Windows.Forms.Label
        cmd_ComponentDB = New System.Windows.Forms.ComboBox
        Me.optionsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmd_ComponentDB
        '
        cmd_ComponentDB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cmd_ComponentDB.Location = New System.Drawing.Point(84, 216)
        cmd_ComponentDB.Name = "អ"
        cmd_ComponentDB.Size = New System.Drawing.Size(110, 21)
        cmd_ComponentDB.TabIndex = 8
        '
        'lblGmEmail
        '
        Me.lblGmEmail.Location = New System.Drawing.Point(9, 190)
        Me.lblGmEmail.Name = "ᡊ"
        Me.lblGmEmail.Size = New System.Drawing.Size(70, 27)
        Me.lblGmEmail.TabIndex = 31
        Me.lblGmEmail.Text = "GM  Email"
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(207, 60)
        Me.lblDescription.Name = "ᥙ"
        Me.lblDescription.Size = New System.Drawing.Size(74, 18)
        Me.lblDescription.TabIndex = 30
        Me.lblDescription.Text = "ADescription"
        '
        'lblEngineerEmail
        '
        Me.lblEngineerEmail.Location = New System.Drawing.Point(9, 163)
        Me.lblEngineerEmail.Name = "ៀ"
        Me.lblEngineerEmail.Size = New System.Drawing.Size(75, 29)
        Me.lblEngineerEmail.TabIndex = 29
        Me.lblEngineerEmail.Text = "Engineer Email"
        '
        'lblTlEmail
        '
        Me.lblTlEmail.Location = New System.Drawing.Point(9, 135)
        Me.lblTlEmail.Margin = New System.Windows.Forms.Padding(0)
        Me.lblTlEmail.Name = "ᝍ"
        Me.lblTlEmail.Size = New System.Drawing.Size(75, 26)
        Me.lblTlEmail.TabIndex = 28
        Me.lblTlEmail.Text = "TL Email"
        Me.lblTlEmail.UseCompatibleTextRendering = True
        '
        'lblEmployeeType
        '
        Me.lblEmployeeType.Location = New System.Drawing.Point(9, 107)
        Me.lblEmployeeType.Name = "ៈ"
        Me.lblEmployeeType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEmployeeType.Size = New System.Drawing.Size(70, 27)
        Me.lblEmployeeType.TabIndex = 27
        Me.lblEmployeeType.Text = "EmployeeType"
        '
        'lblShEmail
        '
        Me.lblShEmail.Location = New System.Drawing.Point(9, 81)
        Me.lblShEmail.Name = "ៀ"
        Me.lblShEmail.Size = New System.Drawing.Size(70, 27)
        Me.lblShEmail.TabIndex = 26
        Me.lblShEmail.Text = "SH Email"
        '
        'lblDnLocation
        '
        Me.lblDnLocation.Location = New System.Drawing.Point(9, 60)
        Me.lblDnLocation.Name = "ᯀ"
        Me.lblDnLocation.Size = New System.Drawing.Size(72, 19)
        Me.lblDnLocation.TabIndex = 25
        Me.lblDnLocation.Text = "DN Location"
        '
        'lblAdName
        '
        Me.lblAdName.Location = New System.Drawing.Point(9, 29)
        Me.lblAdName.Name = "ឤ"
        Me.lblAdName.Size = New System.Drawing.Size(74, 26)
        Me.lblAdName.TabIndex = 24
        Me.lblAdName.Text = "(D) AD Name"
        '
        'lblServerName
        '
        Me.lblServerName.Location = New System.Drawing.Point(9, 12)
        Me.lblServerName.Name = "ᯌ"
        Me.lblServerName.Size = New System.Drawing.Size(74, 16)
        Me.lblServerName.TabIndex = 23
        Me.lblServerName.Text = "Server Name"
        '
        'cboProtectTestEmail
        '
        Me.cboProtectTestEmail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProtectTestEmail.Location = New System.Drawing.Point(298, 265)
        Me.cboProtectTestEmail.Name = "ᯌ"
        Me.cboProtectTestEmail.Size = New System.Drawing.Size(110, 21)
        Me.cboProtectTestEmail.TabIndex = 22
        '
        'cboQueryCom
        '
        Me.cboQueryCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboQueryCom.Location = New System.Drawing.Point(298, 240)
        Me.cboQueryCom.Name = "ᯎ"
        Me.cboQueryCom.Size = New System.Drawing.Size(110, 21)
        Me.cboQueryCom.TabIndex = 21
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(499, 330)
        Me.btnOk.Name = "ᯰ"
        Me.btnOk.Size = New System.Drawing.Size(94, 29)
        Me.btnOk.TabIndex = 45
        Me.btnOk.Text = "OK"
        AddHandler Me.btnOk.Click, AddressOf Me.btnOk_Click
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(179, 330)
        Me.btnExit.Name = "គ"
        Me.btnExit.Size = New System.Drawing.Size(94, 29)
        Me.btnExit.TabIndex = 47
        Me.btnExit.Text = "Exit"
        AddHandler Me.btnExit.Click, AddressOf Me.btnExit_Click
        '
        'cboAllServer
        '
        Me.cboAllServer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAllServer.Location = New System.Drawing.Point(298, 216)
        Me.cboAllServer.Name = "ឆ"
        Me.cboAllServer.Size = New System.Drawing.Size(110, 21)
        Me.cboAllServer.TabIndex = 20
        '
        'cboFilterName
        '
        Me.cboFilterName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFilterName.Location = New System.Drawing.Point(298, 191)
        Me.cboFilterName.Name = "ឈ"
        Me.cboFilterName.Size = New System.Drawing.Size(110, 21)
        Me.cboFilterName.TabIndex = 19
        '
        'cboFilterType
        '
        Me.cboFilterType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFilterType.Location = New System.Drawing.Point(298, 166)
        Me.cboFilterType.Name = "ដ"
        Me.cboFilterType.Size = New System.Drawing.Size(110, 21)
        Me.cboFilterType.TabIndex = 18
        '
        'cboFilterCount
        '
        Me.cboFilterCount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFilterCount.Location = New System.Drawing.Point(298, 140)
        Me.cboFilterCount.Name = "ម"
        Me.cboFilterCount.Size = New System.Drawing.Size(110, 21)
        Me.cboFilterCount.TabIndex = 17
        '
        'cboOperationCom
        '
        Me.cboOperationCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOperationCom.Location = New System.Drawing.Point(298, 115)
        Me.cboOperationCom.Name = "ណ"
        Me.cboOperationCom.Size = New System.Drawing.Size(110, 21)
        Me.cboOperationCom.TabIndex = 16
        '
        'cboDepartmentCode
        '
        Me.cboDepartmentCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDepartmentCode.Location = New System.Drawing.Point(298, 88)
        Me.cboDepartmentCode.Name = "ᯗ"
        Me.cboDepartmentCode.Size = New System.Drawing.Size(110, 21)
        Me.cboDepartmentCode.TabIndex = 15
        '
        'cboDescription
        '
        Me.cboDescription.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDescription.Location = New System.Drawing.Point(298, 61)
        Me.cboDescription.Name = "ធ"
        Me.cboDescription.Size = New System.Drawing.Size(110, 21)
        Me.cboDescription.TabIndex = 14
        '
        'cboGmEmailAlt
        '
        Me.cboGmEmailAlt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGmEmailAlt.Location = New System.Drawing.Point(298, 35)
        Me.cboGmEmailAlt.Name = "ប"
        Me.cboGmEmailAlt.Size = New System.Drawing.Size(110, 21)
        Me.cboGmEmailAlt.TabIndex = 13
        '
        'cboServiceTag
        '
        Me.cboServiceTag.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboServiceTag.Location = New System.Drawing.Point(298, 11)
        Me.cboServiceTag.Name = "ព"
        Me.cboServiceTag.Size = New System.Drawing.Size(110, 21)
        Me.cboServiceTag.TabIndex = 12
        '
        'lblFilterCom
        '
        Me.lblFilterCom.Location = New System.Drawing.Point(207, 294)
        Me.lblFilterCom.Name = "ក"
        Me.lblFilterCom.Size = New System.Drawing.Size(77, 18)
        Me.lblFilterCom.TabIndex = 47
        Me.lblFilterCom.Text = "Filter COM"
        '
        'cboFilterCom
        '
        Me.cboFilterCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFilterCom.Location = New System.Drawing.Point(298, 291)
        Me.cboFilterCom.Name = "យ"
        Me.cboFilterCom.Size = New System.Drawing.Size(110, 21)
        Me.cboFilterCom.TabIndex = 46
        '
        'lblServiceTag
        '
        Me.lblServiceTag.Location = New System.Drawing.Point(207, 12)
        Me.lblServiceTag.Name = "ឞ"
        Me.lblServiceTag.Size = New System.Drawing.Size(78, 18)
        Me.lblServiceTag.TabIndex = 45
        Me.lblServiceTag.Text = "Service Tag"
        '
        'lblGmEmailAlt
        '
        Me.lblGmEmailAlt.Location = New System.Drawing.Point(207, 35)
        Me.lblGmEmailAlt.Name = "អ"
        Me.lblGmEmailAlt.Size = New System.Drawing.Size(80, 14)
        Me.lblGmEmailAlt.TabIndex = 44
        Me.lblGmEmailAlt.Text = "GMEmail"
        '
        'lblDepartmentCode
        '
        Me.lblDepartmentCode.ForeColor = System.Drawing.Color.Black
        Me.lblDepartmentCode.Location = New System.Drawing.Point(207, 83)
        Me.lblDepartmentCode.Name = "ឦ"
        Me.lblDepartmentCode.Size = New System.Drawing.Size(73, 26)
        Me.lblDepartmentCode.TabIndex = 43
        Me.lblDepartmentCode.Text = "Department Code"
        Me.lblDepartmentCode.UseCompatibleTextRendering = True
        '
        'lblQueryCom
        '
        Me.lblQueryCom.Location = New System.Drawing.Point(207, 242)
        Me.lblQueryCom.Name = "ឪ"
        Me.lblQueryCom.Size = New System.Drawing.Size(73, 13)
        Me.lblQueryCom.TabIndex = 42
        Me.lblQueryCom.Text = "Query COM"
        '
        'lblAllServer
        '
        Me.lblAllServer.Location = New System.Drawing.Point(207, 217)
        Me.lblAllServer.Name = "ឮ"
        Me.lblAllServer.Size = New System.Drawing.Size(75, 18)
        Me.lblAllServer.TabIndex = 41
        Me.lblAllServer.Text = "All Server"
        '
        'lblFilterName
        '
        Me.lblFilterName.BackColor = System.Drawing.Color.Transparent
        Me.lblFilterName.Location = New System.Drawing.Point(207, 192)
        Me.lblFilterName.Name = "ឲ"
        Me.lblFilterName.Size = New System.Drawing.Size(83, 15)
        Me.lblFilterName.TabIndex = 40
        Me.lblFilterName.Text = "Filter Name"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(399, 330)
        Me.btnCancel.Name = "ᯣ"
        Me.btnCancel.Size = New System.Drawing.Size(94, 29)
        Me.btnCancel.TabIndex = 46
        Me.btnCancel.Text = "Cancel"
        AddHandler Me.btnCancel.Click, AddressOf Me.btnCancel_Click
        '
        'lblFilterType
        '
        Me.lblFilterType.ForeColor = System.Drawing.Color.Black
        Me.lblFilterType.Location = New System.Drawing.Point(207, 168)
        Me.lblFilterType.Name = "ᯧ"
        Me.lblFilterType.Size = New System.Drawing.Size(73, 18)
        Me.lblFilterType.TabIndex = 39
        Me.lblFilterType.Text = "Filter Type"
        '
        'lblFilterCount
        '
        Me.lblFilterCount.Location = New System.Drawing.Point(207, 147)
        Me.lblFilterCount.Name = "ᯫ"
        Me.lblFilterCount.Size = New System.Drawing.Size(73, 15)
        Me.lblFilterCount.TabIndex = 38
        Me.lblFilterCount.Text = "Filter Count"
        '
        'lblOperationCom
        '
        Me.lblOperationCom.ForeColor = System.Drawing.Color.Black
        Me.lblOperationCom.Location = New System.Drawing.Point(207, 113)
        Me.lblOperationCom.Name = "ᯯ"
        Me.lblOperationCom.Size = New System.Drawing.Size(80, 34)
        Me.lblOperationCom.TabIndex = 37
        Me.lblOperationCom.Text = "Operation(Active/" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "  Reset) COM"
        '
        'lblTeamEmail
        '
        Me.lblTeamEmail.Location = New System.Drawing.Point(9, 239)
        Me.lblTeamEmail.Name = "᯳"
        Me.lblTeamEmail.Size = New System.Drawing.Size(71, 27)
        Me.lblTeamEmail.TabIndex = 36
        Me.lblTeamEmail.Text = "Team Email"
        '
        'lblFilterEmail
        '
        Me.lblFilterEmail.ForeColor = System.Drawing.Color.DarkRed
        Me.lblFilterEmail.Location = New System.Drawing.Point(9, 290)
        Me.lblFilterEmail.Name = "᯵"
        Me.lblFilterEmail.Size = New System.Drawing.Size(71, 26)
        Me.lblFilterEmail.TabIndex = 35
        Me.lblFilterEmail.Text = "Filter Email"
        '
        'lblSmEmail
        '
        Me.lblSmEmail.Location = New System.Drawing.Point(9, 266)
        Me.lblSmEmail.Name = "៏"
        Me.lblSmEmail.Size = New System.Drawing.Size(69, 27)
        Me.lblSmEmail.TabIndex = 34
        Me.lblSmEmail.Text = "SM Email"
        '
        'lblFilterTitle
        '
        Me.lblFilterTitle.Location = New System.Drawing.Point(9, 215)
        Me.lblFilterTitle.Name = "ᰉ"
        Me.lblFilterTitle.Size = New System.Drawing.Size(69, 28)
        Me.lblFilterTitle.TabIndex = 33
        Me.lblFilterTitle.Text = "Filter Title"
        '
        'lblProtectTestEmail
        '
        Me.lblProtectTestEmail.Location = New System.Drawing.Point(207, 263)
        Me.lblProtectTestEmail.Name = "ᰐ"
        Me.lblProtectTestEmail.Size = New System.Drawing.Size(77, 29)
        Me.lblProtectTestEmail.TabIndex = 32
        Me.lblProtectTestEmail.Text = "Protect Test Email"
        '
        'cboFilterEmail
        '
        Me.cboFilterEmail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFilterEmail.Enabled = False
        Me.cboFilterEmail.Location = New System.Drawing.Point(84, 291)
        Me.cboFilterEmail.Name = "ᰕ"
        Me.cboFilterEmail.Size = New System.Drawing.Size(110, 21)
        Me.cboFilterEmail.TabIndex = 11
        '
        'cboSmEmail
        '
        Me.cboSmEmail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSmEmail.Location = New System.Drawing.Point(84, 265)
        Me.cboSmEmail.Name = "ᰗ"
        Me.cboSmEmail.Size = New System.Drawing.Size(110, 21)
        Me.cboSmEmail.TabIndex = 10
        '
        'cboTeamEmail
        '
        Me.cboTeamEmail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTeamEmail.Location = New System.Drawing.Point(84, 240)
        Me.cboTeamEmail.Name = "ᰛ"
        Me.cboTeamEmail.Size = New System.Drawing.Size(110, 21)
        Me.cboTeamEmail.TabIndex = 9
        '
        'cboShEmail
        '
        Me.cboShEmail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboShEmail.Location = New System.Drawing.Point(84, 88)
        Me.cboShEmail.Name = "ព"
        Me.cboShEmail.Size = New System.Drawing.Size(110, 21)
        Me.cboShEmail.TabIndex = 3
        '
        'cboDnLocation
        '
        Me.cboDnLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDnLocation.Location = New System.Drawing.Point(84, 61)
        Me.cboDnLocation.Name = "ព"
        Me.cboDnLocation.Size = New System.Drawing.Size(110, 21)
        Me.cboDnLocation.TabIndex = 2
        '
        'cboAdName
        '
        Me.cboAdName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAdName.Location = New System.Drawing.Point(84, 35)
        Me.cboAdName.Name = "ព"
        Me.cboAdName.Size = New System.Drawing.Size(110, 21)
        Me.cboAdName.TabIndex = 1
        '
        'cboServerName
        '
        Me.cboServerName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboServerName.Location = New System.Drawing.Point(84, 11)
        Me.cboServerName.Name = "ព"
        Me.cboServerName.Size = New System.Drawing.Size(110, 21)
        Me.cboServerName.TabIndex = 0
        '
        'cboEngineerEmail
        '
        Me.cboEngineerEmail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEngineerEmail.Location = New System.Drawing.Point(84, 166)
        Me.cboEngineerEmail.Name = "ច"
        Me.cboEngineerEmail.Size = New System.Drawing.Size(110, 21)
        Me.cboEngineerEmail.TabIndex = 6
        '
        'cboGmEmail
        '
        Me.cboGmEmail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGmEmail.Location = New System.Drawing.Point(84, 191)
        Me.cboGmEmail.Name = "ឆ"
        Me.cboGmEmail.Size = New System.Drawing.Size(110, 21)
        Me.cboGmEmail.TabIndex = 7
        '
        'cboTlEmail
        '
        Me.cboTlEmail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTlEmail.Location = New System.Drawing.Point(84, 140)
        Me.cboTlEmail.Name = "ដ"
        Me.cboTlEmail.Size = New System.Drawing.Size(110, 21)
        Me.cboTlEmail.TabIndex = 5
        '
        'optionsGroup
        '
        Me.optionsGroup.Controls.Add(Me.lblFilterCom)
        Me.optionsGroup.Controls.Add(Me.cboFilterCom)
        Me.optionsGroup.Controls.Add(Me.lblServiceTag)
        Me.optionsGroup.Controls.Add(Me.lblGmEmailAlt)
        Me.optionsGroup.Controls.Add(Me.lblDepartmentCode)
        Me.optionsGroup.Controls.Add(Me.lblQueryCom)
        Me.optionsGroup.Controls.Add(Me.lblAllServer)
        Me.optionsGroup.Controls.Add(Me.lblFilterName)
        Me.optionsGroup.Controls.Add(Me.lblFilterType)
        Me.optionsGroup.Controls.Add(Me.lblFilterCount)
        Me.optionsGroup.Controls.Add(Me.lblOperationCom)
        Me.optionsGroup.Controls.Add(Me.lblTeamEmail)
        Me.optionsGroup.Controls.Add(Me.lblFilterEmail)
        Me.optionsGroup.Controls.Add(Me.lblSmEmail)
        Me.optionsGroup.Controls.Add(Me.lblFilterTitle)
        Me.optionsGroup.Controls.Add(Me.lblProtectTestEmail)
        Me.optionsGroup.Controls.Add(Me.lblGmEmail)
        Me.optionsGroup.Controls.Add(Me.lblDescription)
        Me.optionsGroup.Controls.Add(Me.lblEngineerEmail)
        Me.optionsGroup.Controls.Add(Me.lblTlEmail)
        Me.optionsGroup.Controls.Add(Me.lblEmployeeType)
        Me.optionsGroup.Controls.Add(Me.lblShEmail)
        Me.optionsGroup.Controls.Add(Me.lblDnLocation)
        Me.optionsGroup.Controls.Add(Me.lblAdName)
        Me.optionsGroup.Controls.Add(Me.lblServerName)
        Me.optionsGroup.Controls.Add(Me.cboProtectTestEmail)
        Me.optionsGroup.Controls.Add(Me.cboQueryCom)
        Me.optionsGroup.Controls.Add(Me.cboAllServer)
        Me.optionsGroup.Controls.Add(Me.cboFilterName)
        Me.optionsGroup.Controls.Add(Me.cboFilterType)
        Me.optionsGroup.Controls.Add(Me.cboFilterCount)
        Me.optionsGroup.Controls.Add(Me.cboOperationCom)
        Me.optionsGroup.Controls.Add(Me.cboDepartmentCode)
        Me.optionsGroup.Controls.Add(Me.cboDescription)
        Me.optionsGroup.Controls.Add(Me.cboGmEmailAlt)
        Me.optionsGroup.Controls.Add(Me.cboServiceTag)
        Me.optionsGroup.Controls.Add(Me.cboFilterEmail)
        Me.optionsGroup.Controls.Add(Me.cboSmEmail)
        Me.optionsGroup.Controls.Add(Me.cboTeamEmail)
        Me.optionsGroup.Controls.Add(cmd_ComponentDB)
        Me.optionsGroup.Controls.Add(Me.cboGmEmail)
        Me.optionsGroup.Controls.Add(Me.cboTlEmail)
        Me.optionsGroup.Controls.Add(Me.cboEmployeeType)
        Me.optionsGroup.Controls.Add(Me.cboShEmail)
        Me.optionsGroup.Controls.Add(Me.cboDnLocation)
        Me.optionsGroup.Controls.Add(Me.cboAdName)
        Me.optionsGroup.Controls.Add(Me.cboServerName)
        Me.optionsGroup.Controls.Add(Me.cboEngineerEmail)
        Me.optionsGroup.Location = New System.Drawing.Point(179, 1)
        Me.optionsGroup.Name = "ᰥ"
        Me.optionsGroup.Size = New System.Drawing.Size(414, 323)
        Me.optionsGroup.TabIndex = 44
        Me.optionsGroup.TabStop = False
        '
        'cboEmployeeType
        '
        Me.cboEmployeeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEmployeeType.Location = New System.Drawing.Point(84, 115)
        Me.cboEmployeeType.Name = "ᰧ"
        Me.cboEmployeeType.Size = New System.Drawing.Size(110, 21)
        Me.cboEmployeeType.TabIndex = 4
        '
        'lblLogo
        '
        Me.lblLogo.BackColor = System.Drawing.Color.White
        Me.lblLogo.Font = New System.Drawing.Font("Times New Roman", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogo.ForeColor = System.Drawing.Color.Black
        Me.lblLogo.Image = Global.Active_Directory_2._0.Properties.Resources.AboutLogo2
        Me.lblLogo.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblLogo.Location = New System.Drawing.Point(2, 2)
        Me.lblLogo.Name = "ᠾ"
        Me.lblLogo.Size = New System.Drawing.Size(166, 360)
        Me.lblLogo.TabIndex = 48
        '
        'Options
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(605, 365)
        Me.Controls.Add(Me.lblLogo)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.optionsGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Options"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "ADU"
        AddHandler Me.FormClosed, AddressOf Me.SearchCriteriaForm_FormClosed
        AddHandler Me.Load, AddressOf Me.SearchCriteriaForm_Load
        Me.optionsGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private lblGmEmail As System.Windows.Forms.Label
    Private lblDescription As System.Windows.Forms.Label
    Private lblEngineerEmail As System.Windows.Forms.Label
    Private lblTlEmail As System.Windows.Forms.Label
    Private lblEmployeeType As System.Windows.Forms.Label
    Private lblShEmail As System.Windows.Forms.Label
    Private lblDnLocation As System.Windows.Forms.Label
    Private lblAdName As System.Windows.Forms.Label
    Private lblServerName As System.Windows.Forms.Label
    Private cboProtectTestEmail As System.Windows.Forms.ComboBox
    Private cboQueryCom As System.Windows.Forms.ComboBox
    Private btnOk As System.Windows.Forms.Button
    Private btnExit As System.Windows.Forms.Button
    Private cboAllServer As System.Windows.Forms.ComboBox
    Private cboFilterName As System.Windows.Forms.ComboBox
    Private cboFilterType As System.Windows.Forms.ComboBox
    Private cboFilterCount As System.Windows.Forms.ComboBox
    Private cboOperationCom As System.Windows.Forms.ComboBox
    Private cboDepartmentCode As System.Windows.Forms.ComboBox
    Private cboDescription As System.Windows.Forms.ComboBox
    Private cboGmEmailAlt As System.Windows.Forms.ComboBox
    Private cboServiceTag As System.Windows.Forms.ComboBox
    Private lblFilterCom As System.Windows.Forms.Label
    Private cboFilterCom As System.Windows.Forms.ComboBox
    Private lblServiceTag As System.Windows.Forms.Label
    Private lblGmEmailAlt As System.Windows.Forms.Label
    Private lblDepartmentCode As System.Windows.Forms.Label
    Private lblQueryCom As System.Windows.Forms.Label
    Private lblAllServer As System.Windows.Forms.Label
    Private lblFilterName As System.Windows.Forms.Label
    Private btnCancel As System.Windows.Forms.Button
    Private lblFilterType As System.Windows.Forms.Label
    Private lblFilterCount As System.Windows.Forms.Label
    Private lblOperationCom As System.Windows.Forms.Label
    Private lblTeamEmail As System.Windows.Forms.Label
    Private lblFilterEmail As System.Windows.Forms.Label
    Private lblSmEmail As System.Windows.Forms.Label
    Private lblFilterTitle As System.Windows.Forms.Label
    Private lblProtectTestEmail As System.Windows.Forms.Label
    Private cboFilterEmail As System.Windows.Forms.ComboBox
    Private cboSmEmail As System.Windows.Forms.ComboBox
    Private cboTeamEmail As System.Windows.Forms.ComboBox
    Private cboShEmail As System.Windows.Forms.ComboBox
    Private cboDnLocation As System.Windows.Forms.ComboBox
    Private cboAdName As System.Windows.Forms.ComboBox
    Private cboServerName As System.Windows.Forms.ComboBox
    Private cboEngineerEmail As System.Windows.Forms.ComboBox
    Private cboGmEmail As System.Windows.Forms.ComboBox
    Private cboTlEmail As System.Windows.Forms.ComboBox
    Public optionsGroup As System.Windows.Forms.GroupBox
    Private cboEmployeeType As System.Windows.Forms.ComboBox
    Private lblLogo As System.Windows.Forms.Label

End Class
