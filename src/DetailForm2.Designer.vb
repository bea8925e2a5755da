<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DetailForm2
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.BtnRun = New System.Windows.Forms.Button()
        Me.BtnExit = New System.Windows.Forms.Button()
        Me.BtnBack = New System.Windows.Forms.Button()
        Me.LblLogo = New System.Windows.Forms.Label()
        Me.RunGroup = New System.Windows.Forms.GroupBox()
        Me.LblSummary = New System.Windows.Forms.Label()
        Me.TxtResult = New System.Windows.Forms.TextBox()
        Me.RunGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnRun
        '
        Me.BtnRun.Location = New System.Drawing.Point(499, 330)
        Me.BtnRun.Name = "BtnRun"
        Me.BtnRun.Size = New System.Drawing.Size(94, 29)
        Me.BtnRun.TabIndex = 1
        Me.BtnRun.Text = "Update"
        '
        'BtnExit
        '
        Me.BtnExit.Location = New System.Drawing.Point(179, 330)
        Me.BtnExit.Name = "BtnExit"
        Me.BtnExit.Size = New System.Drawing.Size(94, 29)
        Me.BtnExit.TabIndex = 3
        Me.BtnExit.Text = "Exit"
        '
        'BtnBack
        '
        Me.BtnBack.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnBack.Location = New System.Drawing.Point(399, 330)
        Me.BtnBack.Name = "BtnBack"
        Me.BtnBack.Size = New System.Drawing.Size(94, 29)
        Me.BtnBack.TabIndex = 2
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
        'LblSummary
        '
        Me.LblSummary.Location = New System.Drawing.Point(9, 18)
        Me.LblSummary.Name = "LblSummary"
        Me.LblSummary.Size = New System.Drawing.Size(396, 110)
        '
        'TxtResult
        '
        Me.TxtResult.Location = New System.Drawing.Point(9, 134)
        Me.TxtResult.Multiline = True
        Me.TxtResult.Name = "TxtResult"
        Me.TxtResult.ReadOnly = True
        Me.TxtResult.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtResult.Size = New System.Drawing.Size(396, 180)
        Me.TxtResult.TabIndex = 0
        '
        'RunGroup
        '
        Me.RunGroup.Controls.Add(Me.LblSummary)
        Me.RunGroup.Controls.Add(Me.TxtResult)
        Me.RunGroup.Location = New System.Drawing.Point(179, 1)
        Me.RunGroup.Name = "RunGroup"
        Me.RunGroup.Size = New System.Drawing.Size(414, 323)
        Me.RunGroup.TabIndex = 0
        Me.RunGroup.TabStop = False
        Me.RunGroup.Text = "Update the directory"
        '
        'DetailForm2
        '
        Me.AcceptButton = Me.BtnRun
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtnBack
        Me.ClientSize = New System.Drawing.Size(605, 365)
        Me.Controls.Add(Me.LblLogo)
        Me.Controls.Add(Me.RunGroup)
        Me.Controls.Add(Me.BtnRun)
        Me.Controls.Add(Me.BtnBack)
        Me.Controls.Add(Me.BtnExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "DetailForm2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Run the update"
        Me.RunGroup.ResumeLayout(False)
        Me.RunGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents BtnRun As System.Windows.Forms.Button
    Private WithEvents BtnExit As System.Windows.Forms.Button
    Private WithEvents BtnBack As System.Windows.Forms.Button
    Private LblLogo As System.Windows.Forms.Label
    Private RunGroup As System.Windows.Forms.GroupBox
    Private LblSummary As System.Windows.Forms.Label
    Private TxtResult As System.Windows.Forms.TextBox
End Class
