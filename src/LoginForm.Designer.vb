Partial Class LoginForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoginForm))
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtDomain = New System.Windows.Forms.TextBox
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.txtUser = New System.Windows.Forms.TextBox
        Me._passwordTextBox = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.btnOk = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.White
        Me.Label8.Font = New System.Drawing.Font(StringTable.nv, 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Image = Global.Active_Directory_2._0.Properties.Resources.AboutLogo2
        Me.Label8.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label8.Location = New System.Drawing.Point(2, 2)
        Me.Label8.Name = StringTable.nx
        Me.Label8.Size = New System.Drawing.Size(166, 360)
        Me.Label8.TabIndex = 4
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(176, 135)
        Me.Label9.Name = StringTable.nz
        Me.Label9.Size = New System.Drawing.Size(55, 13)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = StringTable.ob
        '
        'txtDomain
        '
        Me.txtDomain.AccessibleName = "1"
        Me.txtDomain.Location = New System.Drawing.Point(299, 184)
        Me.txtDomain.Name = StringTable.od
        Me.txtDomain.Size = New System.Drawing.Size(261, 20)
        Me.txtDomain.TabIndex = 6
        AddHandler Me.txtDomain.KeyDown, AddressOf Me.txtDomain_KeyDown
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(499, 330)
        Me.btnHelp.Name = StringTable.of
        Me.btnHelp.Size = New System.Drawing.Size(94, 29)
        Me.btnHelp.TabIndex = 11
        Me.btnHelp.Text = StringTable.oh
        Me.btnHelp.UseVisualStyleBackColor = True
        AddHandler Me.btnHelp.Click, AddressOf Me.btnhelp_Click
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(179, 330)
        Me.btnCancel.Name = StringTable.oj
        Me.btnCancel.Size = New System.Drawing.Size(94, 29)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = StringTable.ol
        Me.btnCancel.UseVisualStyleBackColor = True
        AddHandler Me.btnCancel.Click, AddressOf Me.btncancel_Click_1
        '
        'txtUser
        '
        Me.txtUser.AccessibleName = "1"
        Me.txtUser.Location = New System.Drawing.Point(299, 132)
        Me.txtUser.Name = StringTable.oo
        Me.txtUser.Size = New System.Drawing.Size(261, 20)
        Me.txtUser.TabIndex = 2
        AddHandler Me.txtUser.KeyUp, AddressOf Me.txtUser_KeyUp
        '
        '_passwordTextBox
        '
        Me._passwordTextBox.Location = New System.Drawing.Point(299, 158)
        Me._passwordTextBox.Name = StringTable.op
        Me._passwordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me._passwordTextBox.Size = New System.Drawing.Size(261, 20)
        Me._passwordTextBox.TabIndex = 4
        AddHandler Me._passwordTextBox.KeyDown, AddressOf Me.PasswordTextBox_KeyDown
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(174, 187)
        Me.Label10.Name = StringTable.os
        Me.Label10.Size = New System.Drawing.Size(74, 13)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = StringTable.ou
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(176, 161)
        Me.Label11.Name = StringTable.ow
        Me.Label11.Size = New System.Drawing.Size(53, 13)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = StringTable.oy
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(466, 210)
        Me.btnOk.Name = StringTable.pa
        Me.btnOk.Size = New System.Drawing.Size(94, 29)
        Me.btnOk.TabIndex = 7
        Me.btnOk.Text = StringTable.pc
        Me.btnOk.UseVisualStyleBackColor = True
        AddHandler Me.btnOk.Click, AddressOf Me.btnOk_Click
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(StringTable.pe, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label1.Location = New System.Drawing.Point(296, 88)
        Me.Label1.Name = StringTable.pg
        Me.Label1.Size = New System.Drawing.Size(200, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = StringTable.pi
        '
        'LoginForm
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(605, 365)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtDomain)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me._passwordTextBox)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.Label8)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject(StringTable.pk), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = StringTable.pm
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = StringTable.po
        AddHandler Me.Load, AddressOf Me.login_Load
        AddHandler Me.FormClosed, AddressOf Me.login_FormClosed
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private Label8 As System.Windows.Forms.Label
    Private Label9 As System.Windows.Forms.Label
    Private txtDomain As System.Windows.Forms.TextBox
    Private btnHelp As System.Windows.Forms.Button
    Private btnCancel As System.Windows.Forms.Button
    Private txtUser As System.Windows.Forms.TextBox
    Public _passwordTextBox As System.Windows.Forms.TextBox
    Private Label10 As System.Windows.Forms.Label
    Private Label11 As System.Windows.Forms.Label
    Private btnOk As System.Windows.Forms.Button
    Private Label1 As System.Windows.Forms.Label
End Class
