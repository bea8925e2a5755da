<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm2))
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.BtnExit = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.LblLogo = New System.Windows.Forms.Label()
        Me.ComboField1 = New System.Windows.Forms.ComboBox()
        Me.ComboField2 = New System.Windows.Forms.ComboBox()
        Me.ComboField3 = New System.Windows.Forms.ComboBox()
        Me.ComboLevel4 = New System.Windows.Forms.ComboBox()
        Me.ComboLevel3 = New System.Windows.Forms.ComboBox()
        Me.ComboLevel5 = New System.Windows.Forms.ComboBox()
        Me.ComboField7 = New System.Windows.Forms.ComboBox()
        Me.ComboField8 = New System.Windows.Forms.ComboBox()
        Me.ComboField9 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.FilterGroup = New System.Windows.Forms.GroupBox()
        Me.FilterGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnOk
        '
        Me.BtnOk.Location = New System.Drawing.Point(499, 330)
        Me.BtnOk.Name = StringTable.OkButtonName
        Me.BtnOk.Size = New System.Drawing.Size(94, 29)
        Me.BtnOk.TabIndex = 49
        Me.BtnOk.Text = StringTable.OkButtonText
        '
        'BtnExit
        '
        Me.BtnExit.Location = New System.Drawing.Point(179, 330)
        Me.BtnExit.Name = StringTable.ExitButtonName
        Me.BtnExit.Size = New System.Drawing.Size(94, 29)
        Me.BtnExit.TabIndex = 51
        Me.BtnExit.Text = StringTable.ExitButtonText
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(399, 330)
        Me.BtnCancel.Name = StringTable.CancelButtonName
        Me.BtnCancel.Size = New System.Drawing.Size(94, 29)
        Me.BtnCancel.TabIndex = 50
        Me.BtnCancel.Text = StringTable.CancelButtonText
        '
        'LblLogo
        '
        Me.LblLogo.BackColor = System.Drawing.Color.White
        Me.LblLogo.Font = New System.Drawing.Font(StringTable.LogoFontName, 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblLogo.ForeColor = System.Drawing.Color.Black
        Me.LblLogo.Image = Active_Directory_2._0.Properties.Resources.AboutLogo2
        Me.LblLogo.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.LblLogo.Location = New System.Drawing.Point(2, 2)
        Me.LblLogo.Name = StringTable.LogoLabelName
        Me.LblLogo.Size = New System.Drawing.Size(166, 360)
        Me.LblLogo.TabIndex = 52
        '
        'ComboField1
        '
        Me.ComboField1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboField1.Location = New System.Drawing.Point(84, 11)
        Me.ComboField1.Name = StringTable.Combo1Name
        Me.ComboField1.Size = New System.Drawing.Size(110, 21)
        Me.ComboField1.TabIndex = 0
        '
        'ComboField2
        '
        Me.ComboField2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboField2.Location = New System.Drawing.Point(84, 35)
        Me.ComboField2.Name = StringTable.Combo2Name
        Me.ComboField2.Size = New System.Drawing.Size(110, 21)
        Me.ComboField2.TabIndex = 1
        '
        'ComboField3
        '
        Me.ComboField3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboField3.Location = New System.Drawing.Point(84, 61)
        Me.ComboField3.Name = StringTable.Combo3Name
        Me.ComboField3.Size = New System.Drawing.Size(110, 21)
        Me.ComboField3.TabIndex = 2
        '
        'ComboLevel4
        '
        Me.ComboLevel4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboLevel4.Location = New System.Drawing.Point(84, 88)
        Me.ComboLevel4.Name = StringTable.Combo4Name
        Me.ComboLevel4.Size = New System.Drawing.Size(110, 21)
        Me.ComboLevel4.TabIndex = 3
        '
        'ComboLevel3
        '
        Me.ComboLevel3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboLevel3.Location = New System.Drawing.Point(84, 115)
        Me.ComboLevel3.Name = StringTable.Combo5Name
        Me.ComboLevel3.Size = New System.Drawing.Size(110, 21)
        Me.ComboLevel3.TabIndex = 4
        '
        'ComboLevel5
        '
        Me.ComboLevel5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboLevel5.Location = New System.Drawing.Point(298, 11)
        Me.ComboLevel5.Name = StringTable.Combo6Name
        Me.ComboLevel5.Size = New System.Drawing.Size(110, 21)
        Me.ComboLevel5.TabIndex = 5
        '
        'ComboField7
        '
        Me.ComboField7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboField7.Location = New System.Drawing.Point(298, 35)
        Me.ComboField7.Name = StringTable.Combo7Name
        Me.ComboField7.Size = New System.Drawing.Size(110, 21)
        Me.ComboField7.TabIndex = 7
        '
        'ComboField8
        '
        Me.ComboField8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboField8.Location = New System.Drawing.Point(298, 61)
        Me.ComboField8.Name = StringTable.Combo8Name
        Me.ComboField8.Size = New System.Drawing.Size(110, 21)
        Me.ComboField8.TabIndex = 9
        '
        'ComboField9
        '
        Me.ComboField9.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboField9.Location = New System.Drawing.Point(298, 88)
        Me.ComboField9.Name = StringTable.Combo9Name
        Me.ComboField9.Size = New System.Drawing.Size(110, 21)
        Me.ComboField9.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(9, 12)
        Me.Label1.Name = StringTable.Label1Name
        Me.Label1.Size = New System.Drawing.Size(68, 16)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = StringTable.Label1Text
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(9, 29)
        Me.Label2.Name = StringTable.Label2Name
        Me.Label2.Size = New System.Drawing.Size(68, 26)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = StringTable.Label2Text
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(9, 56)
        Me.Label3.Name = StringTable.Label3Name
        Me.Label3.Size = New System.Drawing.Size(72, 26)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = StringTable.Label3Text
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(9, 84)
        Me.Label4.Name = StringTable.Label4Name
        Me.Label4.Size = New System.Drawing.Size(72, 26)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = StringTable.Label4Text
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(9, 110)
        Me.Label5.Name = StringTable.Label5Name
        Me.Label5.Size = New System.Drawing.Size(72, 26)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = StringTable.Label5Text
        '
        'Label6
        '
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(207, 12)
        Me.Label6.Name = StringTable.Label6Name
        Me.Label6.Size = New System.Drawing.Size(85, 26)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = StringTable.Label6Text
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(207, 38)
        Me.Label7.Name = StringTable.Label7Name
        Me.Label7.Size = New System.Drawing.Size(77, 29)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = StringTable.Label7Text
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(207, 87)
        Me.Label8.Name = StringTable.Label8Name
        Me.Label8.Size = New System.Drawing.Size(68, 30)
        Me.Label8.TabIndex = 34
        Me.Label8.Text = StringTable.Label8Text
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(207, 67)
        Me.Label9.Name = StringTable.Label9Name
        Me.Label9.Size = New System.Drawing.Size(68, 18)
        Me.Label9.TabIndex = 36
        Me.Label9.Text = StringTable.Label9Text
        '
        'FilterGroup
        '
        Me.FilterGroup.Controls.Add(Me.Label9)
        Me.FilterGroup.Controls.Add(Me.Label8)
        Me.FilterGroup.Controls.Add(Me.Label7)
        Me.FilterGroup.Controls.Add(Me.Label6)
        Me.FilterGroup.Controls.Add(Me.Label5)
        Me.FilterGroup.Controls.Add(Me.Label4)
        Me.FilterGroup.Controls.Add(Me.Label3)
        Me.FilterGroup.Controls.Add(Me.Label2)
        Me.FilterGroup.Controls.Add(Me.Label1)
        Me.FilterGroup.Controls.Add(Me.ComboField9)
        Me.FilterGroup.Controls.Add(Me.ComboField8)
        Me.FilterGroup.Controls.Add(Me.ComboField7)
        Me.FilterGroup.Controls.Add(Me.ComboLevel5)
        Me.FilterGroup.Controls.Add(Me.ComboLevel3)
        Me.FilterGroup.Controls.Add(Me.ComboLevel4)
        Me.FilterGroup.Controls.Add(Me.ComboField3)
        Me.FilterGroup.Controls.Add(Me.ComboField2)
        Me.FilterGroup.Controls.Add(Me.ComboField1)
        Me.FilterGroup.Location = New System.Drawing.Point(179, 1)
        Me.FilterGroup.Name = StringTable.GroupName
        Me.FilterGroup.Size = New System.Drawing.Size(414, 323)
        Me.FilterGroup.TabIndex = 48
        Me.FilterGroup.TabStop = False
        '
        'MainForm2
        '
        Me.AcceptButton = Me.BtnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(605, 365)
        Me.Controls.Add(Me.LblLogo)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.BtnExit)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.FilterGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject(StringTable.IconKey), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = StringTable.FormName
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = StringTable.FormTitle
        Me.FilterGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents BtnOk As System.Windows.Forms.Button
    Private WithEvents BtnExit As System.Windows.Forms.Button
    Private WithEvents BtnCancel As System.Windows.Forms.Button
    Private WithEvents LblLogo As System.Windows.Forms.Label
    Private WithEvents ComboField1 As System.Windows.Forms.ComboBox
    Private WithEvents ComboField2 As System.Windows.Forms.ComboBox
    Private WithEvents ComboField3 As System.Windows.Forms.ComboBox
    Private WithEvents ComboLevel4 As System.Windows.Forms.ComboBox
    Private WithEvents ComboLevel3 As System.Windows.Forms.ComboBox
    Private WithEvents ComboLevel5 As System.Windows.Forms.ComboBox
    Private WithEvents ComboField7 As System.Windows.Forms.ComboBox
    Private WithEvents ComboField8 As System.Windows.Forms.ComboBox
    Private WithEvents ComboField9 As System.Windows.Forms.ComboBox
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents Label8 As System.Windows.Forms.Label
    Private WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents FilterGroup As System.Windows.Forms.GroupBox
End Class
