<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DetailForm
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.BtnNext = New System.Windows.Forms.Button()
        Me.BtnExit = New System.Windows.Forms.Button()
        Me.BtnBack = New System.Windows.Forms.Button()
        Me.LblLogo = New System.Windows.Forms.Label()
        Me.KeyGroup = New System.Windows.Forms.GroupBox()
        Me.LblTable = New System.Windows.Forms.Label()
        Me.CboTable = New System.Windows.Forms.ComboBox()
        Me.LblAttribute = New System.Windows.Forms.Label()
        Me.LblColumn = New System.Windows.Forms.Label()
        Me.LblKey1 = New System.Windows.Forms.Label()
        Me.LblKey2 = New System.Windows.Forms.Label()
        Me.LblKey3 = New System.Windows.Forms.Label()
        Me.CboAttribute1 = New System.Windows.Forms.ComboBox()
        Me.CboAttribute2 = New System.Windows.Forms.ComboBox()
        Me.CboAttribute3 = New System.Windows.Forms.ComboBox()
        Me.CboColumn1 = New System.Windows.Forms.ComboBox()
        Me.CboColumn2 = New System.Windows.Forms.ComboBox()
        Me.CboColumn3 = New System.Windows.Forms.ComboBox()
        Me.KeyGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnNext
        '
        Me.BtnNext.Location = New System.Drawing.Point(499, 330)
        Me.BtnNext.Name = "BtnNext"
        Me.BtnNext.Size = New System.Drawing.Size(94, 29)
        Me.BtnNext.TabIndex = 2
        Me.BtnNext.Text = "Next >"
        '
        'BtnExit
        '
        Me.BtnExit.Location = New System.Drawing.Point(179, 330)
        Me.BtnExit.Name = "BtnExit"
        Me.BtnExit.Size = New System.Drawing.Size(94, 29)
        Me.BtnExit.TabIndex = 4
        Me.BtnExit.Text = "Exit"
        '
        'BtnBack
        '
        Me.BtnBack.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnBack.Location = New System.Drawing.Point(399, 330)
        Me.BtnBack.Name = "BtnBack"
        Me.BtnBack.Size = New System.Drawing.Size(94, 29)
        Me.BtnBack.TabIndex = 3
        Me.BtnBack.Text = "< Back"
        '
        'LblLogo
        '
        Me.LblLogo.BackColor = System.Drawing.Color.White
        Me.LblLogo.Image = Global.Active_Directory_2._0.Properties.Resources.AboutLogo2
        Me.LblLogo.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.LblLogo.Location = New System.Drawing.Point(2, 2)
        Me.LblLogo.Name = "LblLogo"
        Me.LblLogo.Size = New System.Drawing.Size(166, 360)
        '
        'LblTable
        '
        Me.LblTable.Location = New System.Drawing.Point(9, 24)
        Me.LblTable.Name = "LblTable"
        Me.LblTable.Size = New System.Drawing.Size(80, 16)
        Me.LblTable.Text = "Table:"
        '
        'CboTable
        '
        Me.CboTable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboTable.Location = New System.Drawing.Point(95, 21)
        Me.CboTable.Name = "CboTable"
        Me.CboTable.Size = New System.Drawing.Size(305, 21)
        Me.CboTable.TabIndex = 0
        '
        'LblAttribute
        '
        Me.LblAttribute.Location = New System.Drawing.Point(95, 66)
        Me.LblAttribute.Name = "LblAttribute"
        Me.LblAttribute.Size = New System.Drawing.Size(150, 16)
        Me.LblAttribute.Text = "Directory attribute"
        '
        'LblColumn
        '
        Me.LblColumn.Location = New System.Drawing.Point(255, 66)
        Me.LblColumn.Name = "LblColumn"
        Me.LblColumn.Size = New System.Drawing.Size(145, 16)
        Me.LblColumn.Text = "Column"
        '
        'LblKey1
        '
        Me.LblKey1.Location = New System.Drawing.Point(9, 88)
        Me.LblKey1.Name = "LblKey1"
        Me.LblKey1.Size = New System.Drawing.Size(80, 16)
        Me.LblKey1.Text = "First key:"
        '
        'LblKey2
        '
        Me.LblKey2.Location = New System.Drawing.Point(9, 118)
        Me.LblKey2.Name = "LblKey2"
        Me.LblKey2.Size = New System.Drawing.Size(80, 16)
        Me.LblKey2.Text = "Second key:"
        '
        'LblKey3
        '
        Me.LblKey3.Location = New System.Drawing.Point(9, 148)
        Me.LblKey3.Name = "LblKey3"
        Me.LblKey3.Size = New System.Drawing.Size(80, 16)
        Me.LblKey3.Text = "Third key:"
        '
        'CboAttribute1
        '
        Me.CboAttribute1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAttribute1.Location = New System.Drawing.Point(95, 85)
        Me.CboAttribute1.Name = "CboAttribute1"
        Me.CboAttribute1.Size = New System.Drawing.Size(150, 21)
        Me.CboAttribute1.TabIndex = 1
        '
        'CboAttribute2
        '
        Me.CboAttribute2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAttribute2.Location = New System.Drawing.Point(95, 115)
        Me.CboAttribute2.Name = "CboAttribute2"
        Me.CboAttribute2.Size = New System.Drawing.Size(150, 21)
        Me.CboAttribute2.TabIndex = 3
        '
        'CboAttribute3
        '
        Me.CboAttribute3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAttribute3.Location = New System.Drawing.Point(95, 145)
        Me.CboAttribute3.Name = "CboAttribute3"
        Me.CboAttribute3.Size = New System.Drawing.Size(150, 21)
        Me.CboAttribute3.TabIndex = 5
        '
        'CboColumn1
        '
        Me.CboColumn1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboColumn1.Location = New System.Drawing.Point(255, 85)
        Me.CboColumn1.Name = "CboColumn1"
        Me.CboColumn1.Size = New System.Drawing.Size(145, 21)
        Me.CboColumn1.TabIndex = 2
        '
        'CboColumn2
        '
        Me.CboColumn2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboColumn2.Location = New System.Drawing.Point(255, 115)
        Me.CboColumn2.Name = "CboColumn2"
        Me.CboColumn2.Size = New System.Drawing.Size(145, 21)
        Me.CboColumn2.TabIndex = 4
        '
        'CboColumn3
        '
        Me.CboColumn3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboColumn3.Location = New System.Drawing.Point(255, 145)
        Me.CboColumn3.Name = "CboColumn3"
        Me.CboColumn3.Size = New System.Drawing.Size(145, 21)
        Me.CboColumn3.TabIndex = 6
        '
        'KeyGroup
        '
        Me.KeyGroup.Controls.Add(Me.LblTable)
        Me.KeyGroup.Controls.Add(Me.CboTable)
        Me.KeyGroup.Controls.Add(Me.LblAttribute)
        Me.KeyGroup.Controls.Add(Me.LblColumn)
        Me.KeyGroup.Controls.Add(Me.LblKey1)
        Me.KeyGroup.Controls.Add(Me.LblKey2)
        Me.KeyGroup.Controls.Add(Me.LblKey3)
        Me.KeyGroup.Controls.Add(Me.CboAttribute1)
        Me.KeyGroup.Controls.Add(Me.CboColumn1)
        Me.KeyGroup.Controls.Add(Me.CboAttribute2)
        Me.KeyGroup.Controls.Add(Me.CboColumn2)
        Me.KeyGroup.Controls.Add(Me.CboAttribute3)
        Me.KeyGroup.Controls.Add(Me.CboColumn3)
        Me.KeyGroup.Location = New System.Drawing.Point(179, 1)
        Me.KeyGroup.Name = "KeyGroup"
        Me.KeyGroup.Size = New System.Drawing.Size(414, 323)
        Me.KeyGroup.TabIndex = 1
        Me.KeyGroup.TabStop = False
        Me.KeyGroup.Text = "Table and the keys that find each user"
        '
        'DetailForm
        '
        Me.AcceptButton = Me.BtnNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtnBack
        Me.ClientSize = New System.Drawing.Size(605, 365)
        Me.Controls.Add(Me.LblLogo)
        Me.Controls.Add(Me.KeyGroup)
        Me.Controls.Add(Me.BtnNext)
        Me.Controls.Add(Me.BtnBack)
        Me.Controls.Add(Me.BtnExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "DetailForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Choose the table and keys"
        Me.KeyGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents BtnNext As System.Windows.Forms.Button
    Private WithEvents BtnExit As System.Windows.Forms.Button
    Private WithEvents BtnBack As System.Windows.Forms.Button
    Private LblLogo As System.Windows.Forms.Label
    Private KeyGroup As System.Windows.Forms.GroupBox
    Private LblTable As System.Windows.Forms.Label
    Public WithEvents CboTable As System.Windows.Forms.ComboBox
    Private LblAttribute As System.Windows.Forms.Label
    Private LblColumn As System.Windows.Forms.Label
    Private LblKey1 As System.Windows.Forms.Label
    Private LblKey2 As System.Windows.Forms.Label
    Private LblKey3 As System.Windows.Forms.Label
    Private CboAttribute1 As System.Windows.Forms.ComboBox
    Private CboAttribute2 As System.Windows.Forms.ComboBox
    Private CboAttribute3 As System.Windows.Forms.ComboBox
    Private CboColumn1 As System.Windows.Forms.ComboBox
    Private CboColumn2 As System.Windows.Forms.ComboBox
    Private CboColumn3 As System.Windows.Forms.ComboBox
End Class
