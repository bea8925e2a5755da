Partial Class RecordListForm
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
    Private WithEvents btnOK As System.Windows.Forms.Button
    Private WithEvents btnCancel As System.Windows.Forms.Button
    Private Label3 As System.Windows.Forms.Label
    Private WithEvents BtnAddExchange As System.Windows.Forms.Button
    Private WithEvents BtnDeleteExchange As System.Windows.Forms.Button
    Private WithEvents BtnUpDateExchange As System.Windows.Forms.Button
    Private Label4 As System.Windows.Forms.Label
    Private Label5 As System.Windows.Forms.Label
    Private groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents dgExchange As System.Windows.Forms.DataGridView

    'Windows Form Designer requires the following procedure
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RecordListForm))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BtnAddExchange = New System.Windows.Forms.Button()
        Me.BtnDeleteExchange = New System.Windows.Forms.Button()
        Me.BtnUpDateExchange = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.dgExchange = New System.Windows.Forms.DataGridView()
        Me.groupBox1.SuspendLayout()
        CType(Me.dgExchange, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.CausesValidation = False
        Me.btnOK.Location = New System.Drawing.Point(503, 330)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(94, 29)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.CausesValidation = False
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(403, 330)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(94, 29)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Ακύρωση"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(273, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(123, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Exchange Server"
        '
        'BtnAddExchange
        '
        Me.BtnAddExchange.CausesValidation = False
        Me.BtnAddExchange.Location = New System.Drawing.Point(6, 280)
        Me.BtnAddExchange.Name = "BtnAddExchange"
        Me.BtnAddExchange.Size = New System.Drawing.Size(56, 29)
        Me.BtnAddExchange.TabIndex = 1
        Me.BtnAddExchange.Text = "Προσθήκη"
        '
        'BtnDeleteExchange
        '
        Me.BtnDeleteExchange.CausesValidation = False
        Me.BtnDeleteExchange.Location = New System.Drawing.Point(68, 280)
        Me.BtnDeleteExchange.Name = "BtnDeleteExchange"
        Me.BtnDeleteExchange.Size = New System.Drawing.Size(56, 29)
        Me.BtnDeleteExchange.TabIndex = 2
        Me.BtnDeleteExchange.Text = "Διαγραφή"
        '
        'BtnUpDateExchange
        '
        Me.BtnUpDateExchange.CausesValidation = False
        Me.BtnUpDateExchange.Location = New System.Drawing.Point(130, 280)
        Me.BtnUpDateExchange.Name = "BtnUpDateExchange"
        Me.BtnUpDateExchange.Size = New System.Drawing.Size(59, 29)
        Me.BtnUpDateExchange.TabIndex = 3
        Me.BtnUpDateExchange.Text = "Επεξεργασία"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 23)
        Me.Label4.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.White
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Image = Global.Active_Directory_2._0.Properties.Resources.AboutLogo2
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label5.Location = New System.Drawing.Point(2, 2)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(166, 360)
        Me.Label5.TabIndex = 49
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.dgExchange)
        Me.groupBox1.Controls.Add(Me.BtnAddExchange)
        Me.groupBox1.Controls.Add(Me.BtnDeleteExchange)
        Me.groupBox1.Controls.Add(Me.BtnUpDateExchange)
        Me.groupBox1.Location = New System.Drawing.Point(174, 9)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(427, 315)
        Me.groupBox1.TabIndex = 50
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Εισαγωγή Επεξεργασία Exchange Server"
        '
        'dgExchange
        '
        Me.dgExchange.AllowUserToAddRows = False
        Me.dgExchange.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dgExchange.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgExchange.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgExchange.Location = New System.Drawing.Point(6, 19)
        Me.dgExchange.MultiSelect = False
        Me.dgExchange.Name = "dgExchange"
        Me.dgExchange.ReadOnly = True
        Me.dgExchange.RowHeadersWidth = 20
        Me.dgExchange.RowTemplate.ReadOnly = True
        Me.dgExchange.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgExchange.ShowEditingIcon = False
        Me.dgExchange.Size = New System.Drawing.Size(415, 255)
        Me.dgExchange.TabIndex = 1
        '
        'Exchange
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(605, 365)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Exchange"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Active Directory Given Data"
        Me.groupBox1.ResumeLayout(False)
        CType(Me.dgExchange, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
