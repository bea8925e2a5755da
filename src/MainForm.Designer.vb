Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Public CriteriaGroup As System.Windows.Forms.GroupBox
    Private ComboBox1 As System.Windows.Forms.ComboBox
    Private ComboBox2 As System.Windows.Forms.ComboBox
    Private ComboBox3 As System.Windows.Forms.ComboBox
    Private ComboBox4 As System.Windows.Forms.ComboBox
    Private ComboBox5 As System.Windows.Forms.ComboBox
    Private ComboBox6 As System.Windows.Forms.ComboBox
    Private ComboBox7 As System.Windows.Forms.ComboBox
    Private ComboBox8 As System.Windows.Forms.ComboBox
    Private ComboBox10 As System.Windows.Forms.ComboBox
    Private ComboBox11 As System.Windows.Forms.ComboBox
    Private ComboBox12 As System.Windows.Forms.ComboBox
    Private ComboBox13 As System.Windows.Forms.ComboBox
    Private ComboBox14 As System.Windows.Forms.ComboBox
    Private ComboBox15 As System.Windows.Forms.ComboBox
    Private ComboBox16 As System.Windows.Forms.ComboBox
    Private ComboBox17 As System.Windows.Forms.ComboBox
    Private ComboBox18 As System.Windows.Forms.ComboBox
    Private ComboBox19 As System.Windows.Forms.ComboBox
    Private ComboBox20 As System.Windows.Forms.ComboBox
    Private ComboBox21 As System.Windows.Forms.ComboBox
    Private ComboBox22 As System.Windows.Forms.ComboBox
    Private ComboBox23 As System.Windows.Forms.ComboBox
    Private Label1 As System.Windows.Forms.Label
    Private Label2 As System.Windows.Forms.Label
    Private Label3 As System.Windows.Forms.Label
    Private Label4 As System.Windows.Forms.Label
    Private Label5 As System.Windows.Forms.Label
    Private Label6 As System.Windows.Forms.Label
    Private Label7 As System.Windows.Forms.Label
    Private Label8 As System.Windows.Forms.Label
    Private Label9 As System.Windows.Forms.Label
    Private Label10 As System.Windows.Forms.Label
    Private Label11 As System.Windows.Forms.Label
    Private Label12 As System.Windows.Forms.Label
    Private Label13 As System.Windows.Forms.Label
    Private Label14 As System.Windows.Forms.Label
    Private Label15 As System.Windows.Forms.Label
    Private Label16 As System.Windows.Forms.Label
    Private Label17 As System.Windows.Forms.Label
    Private Label18 As System.Windows.Forms.Label
    Private Label19 As System.Windows.Forms.Label
    Private Label20 As System.Windows.Forms.Label
    Private Label21 As System.Windows.Forms.Label
    Private Label22 As System.Windows.Forms.Label
    Private Label23 As System.Windows.Forms.Label
    Private OkButton As System.Windows.Forms.Button
    Private ClearButton As System.Windows.Forms.Button
    Private CancelFormButton As System.Windows.Forms.Button
    Private Label24 As System.Windows.Forms.Label
    Private LogoLabel As System.Windows.Forms.Label
    Private components As System.ComponentModel.Container

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Me.components Is Nothing) Then
                Me.components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.CriteriaGroup = New System.Windows.Forms.GroupBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ComboBox23 = New System.Windows.Forms.ComboBox
        Me.ComboBox22 = New System.Windows.Forms.ComboBox
        Me.ComboBox21 = New System.Windows.Forms.ComboBox
        Me.ComboBox20 = New System.Windows.Forms.ComboBox
        Me.ComboBox19 = New System.Windows.Forms.ComboBox
        Me.ComboBox18 = New System.Windows.Forms.ComboBox
        Me.ComboBox17 = New System.Windows.Forms.ComboBox
        Me.ComboBox16 = New System.Windows.Forms.ComboBox
        Me.ComboBox15 = New System.Windows.Forms.ComboBox
        Me.ComboBox14 = New System.Windows.Forms.ComboBox
        Me.ComboBox13 = New System.Windows.Forms.ComboBox
        Me.ComboBox12 = New System.Windows.Forms.ComboBox
        Me.ComboBox11 = New System.Windows.Forms.ComboBox
        Me.ComboBox10 = New System.Windows.Forms.ComboBox
        Me.ComboBox8 = New System.Windows.Forms.ComboBox
        Me.ComboBox6 = New System.Windows.Forms.ComboBox
        Me.ComboBox5 = New System.Windows.Forms.ComboBox
        Me.ComboBox4 = New System.Windows.Forms.ComboBox
        Me.ComboBox3 = New System.Windows.Forms.ComboBox
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.ComboBox7 = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.OkButton = New System.Windows.Forms.Button
        Me.ClearButton = New System.Windows.Forms.Button
        Me.CancelFormButton = New System.Windows.Forms.Button
        Me.Label24 = New System.Windows.Forms.Label
        Me.LogoLabel = New System.Windows.Forms.Label
        Dim comboBox9 As System.Windows.Forms.ComboBox = New System.Windows.Forms.ComboBox
        Me.CriteriaGroup.SuspendLayout()
        Me.SuspendLayout()
        ' 
        'comboBox9
        ' 
        comboBox9.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        comboBox9.Location = New System.Drawing.Point(84, 216)
        comboBox9.Name = "ᝌᙆ"
        comboBox9.Size = New System.Drawing.Size(110, 21)
        comboBox9.TabIndex = 8
        ' 
        'CriteriaGroup
        ' 
        Me.CriteriaGroup.Controls.Add(Me.Label23)
        Me.CriteriaGroup.Controls.Add(Me.Label22)
        Me.CriteriaGroup.Controls.Add(Me.Label21)
        Me.CriteriaGroup.Controls.Add(Me.Label20)
        Me.CriteriaGroup.Controls.Add(Me.Label19)
        Me.CriteriaGroup.Controls.Add(Me.Label18)
        Me.CriteriaGroup.Controls.Add(Me.Label17)
        Me.CriteriaGroup.Controls.Add(Me.Label16)
        Me.CriteriaGroup.Controls.Add(Me.Label15)
        Me.CriteriaGroup.Controls.Add(Me.Label14)
        Me.CriteriaGroup.Controls.Add(Me.Label13)
        Me.CriteriaGroup.Controls.Add(Me.Label12)
        Me.CriteriaGroup.Controls.Add(Me.Label11)
        Me.CriteriaGroup.Controls.Add(Me.Label10)
        Me.CriteriaGroup.Controls.Add(Me.Label9)
        Me.CriteriaGroup.Controls.Add(Me.Label8)
        Me.CriteriaGroup.Controls.Add(Me.Label7)
        Me.CriteriaGroup.Controls.Add(Me.Label6)
        Me.CriteriaGroup.Controls.Add(Me.Label5)
        Me.CriteriaGroup.Controls.Add(Me.Label3)
        Me.CriteriaGroup.Controls.Add(Me.Label2)
        Me.CriteriaGroup.Controls.Add(Me.Label1)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox23)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox22)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox21)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox20)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox19)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox18)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox17)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox16)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox15)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox14)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox13)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox12)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox11)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox10)
        Me.CriteriaGroup.Controls.Add(comboBox9)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox8)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox6)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox5)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox4)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox3)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox2)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox1)
        Me.CriteriaGroup.Controls.Add(Me.ComboBox7)
        Me.CriteriaGroup.Controls.Add(Me.Label4)
        Me.CriteriaGroup.Location = New System.Drawing.Point(179, 1)
        Me.CriteriaGroup.Name = "ដᙄ"
        Me.CriteriaGroup.Size = New System.Drawing.Size(414, 323)
        Me.CriteriaGroup.TabIndex = 32
        Me.CriteriaGroup.TabStop = False
        ' 
        'Label23
        ' 
        Me.Label23.Location = New System.Drawing.Point(207, 10)
        Me.Label23.Name = "មᙄ"
        Me.Label23.Size = New System.Drawing.Size(86, 16)
        Me.Label23.TabIndex = 45
        Me.Label23.Text = "ูณ้ำ"
        ' 
        'Label22
        ' 
        Me.Label22.Location = New System.Drawing.Point(206, 38)
        Me.Label22.Name = "ត"
        Me.Label22.Size = New System.Drawing.Size(86, 16)
        Me.Label22.TabIndex = 44
        Me.Label22.Text = "ตำแหน่ง"
        ' 
        'Label21
        ' 
        Me.Label21.Location = New System.Drawing.Point(206, 89)
        Me.Label21.Name = "បᙄ"
        Me.Label21.Size = New System.Drawing.Size(86, 16)
        Me.Label21.TabIndex = 43
        Me.Label21.Text = "แผนก"
        ' 
        'Label20
        ' 
        Me.Label20.Location = New System.Drawing.Point(206, 238)
        Me.Label20.Name = "កᙄ"
        Me.Label20.Size = New System.Drawing.Size(86, 16)
        Me.Label20.TabIndex = 42
        Me.Label20.Text = "ประเภท"
        ' 
        'Label19
        ' 
        Me.Label19.Location = New System.Drawing.Point(207, 214)
        Me.Label19.Name = "យᙄ"
        Me.Label19.Size = New System.Drawing.Size(86, 16)
        Me.Label19.TabIndex = 41
        Me.Label19.Text = "บริษัท"
        ' 
        'Label18
        ' 
        Me.Label18.Location = New System.Drawing.Point(207, 189)
        Me.Label18.Name = "ហᙄ"
        Me.Label18.Size = New System.Drawing.Size(86, 16)
        Me.Label18.TabIndex = 40
        Me.Label18.Text = "โทร"
        ' 
        'Label17
        ' 
        Me.Label17.Location = New System.Drawing.Point(207, 169)
        Me.Label17.Name = "ឤᙄ"
        Me.Label17.Size = New System.Drawing.Size(86, 16)
        Me.Label17.TabIndex = 39
        Me.Label17.Text = "ชื่อหัว"
        ' 
        'Label16
        ' 
        Me.Label16.Location = New System.Drawing.Point(206, 139)
        Me.Label16.Name = "ឨᙄ"
        Me.Label16.Size = New System.Drawing.Size(86, 16)
        Me.Label16.TabIndex = 38
        Me.Label16.Text = "ชื่อกลาง"
        ' 
        'Label15
        ' 
        Me.Label15.Location = New System.Drawing.Point(206, 116)
        Me.Label15.Name = "ឬᙄ"
        Me.Label15.Size = New System.Drawing.Size(86, 16)
        Me.Label15.TabIndex = 37
        Me.Label15.Text = "ชื่อจริง"
        ' 
        'Label14
        ' 
        Me.Label14.Location = New System.Drawing.Point(9, 238)
        Me.Label14.Name = "ឰᙄ"
        Me.Label14.Size = New System.Drawing.Size(69, 16)
        Me.Label14.TabIndex = 36
        Me.Label14.Text = "อื่นๆ"
        ' 
        'Label13
        ' 
        Me.Label13.Location = New System.Drawing.Point(9, 293)
        Me.Label13.Name = "ts"
        Me.Label13.Size = New System.Drawing.Size(69, 16)
        Me.Label13.TabIndex = 35
        Me.Label13.Text = "โน๊ต"
        ' 
        'Label12
        ' 
        Me.Label12.Location = New System.Drawing.Point(9, 266)
        Me.Label12.Name = "tw"
        Me.Label12.Size = New System.Drawing.Size(69, 16)
        Me.Label12.TabIndex = 34
        Me.Label12.Text = "ตู้ไปรษณีย์"
        ' 
        'Label11
        ' 
        Me.Label11.Location = New System.Drawing.Point(9, 214)
        Me.Label11.Name = "ua"
        Me.Label11.Size = New System.Drawing.Size(69, 16)
        Me.Label11.TabIndex = 33
        Me.Label11.Text = "สำนักงาน"
        ' 
        'Label10
        ' 
        Me.Label10.Location = New System.Drawing.Point(207, 266)
        Me.Label10.Name = "ue"
        Me.Label10.Size = New System.Drawing.Size(86, 16)
        Me.Label10.TabIndex = 32
        Me.Label10.Text = "โทรสาร"
        ' 
        'Label9
        ' 
        Me.Label9.Location = New System.Drawing.Point(9, 189)
        Me.Label9.Name = "ui"
        Me.Label9.Size = New System.Drawing.Size(69, 16)
        Me.Label9.TabIndex = 31
        Me.Label9.Text = "เงื่อนไข"
        ' 
        'Label8
        ' 
        Me.Label8.Location = New System.Drawing.Point(206, 64)
        Me.Label8.Name = "ul"
        Me.Label8.Size = New System.Drawing.Size(86, 16)
        Me.Label8.TabIndex = 30
        Me.Label8.Text = "ต่อท้าย"
        ' 
        'Label7
        ' 
        Me.Label7.Location = New System.Drawing.Point(9, 169)
        Me.Label7.Name = "up"
        Me.Label7.Size = New System.Drawing.Size(69, 16)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "เบอร์"
        ' 
        'Label6
        ' 
        Me.Label6.Location = New System.Drawing.Point(9, 139)
        Me.Label6.Name = "ut"
        Me.Label6.Size = New System.Drawing.Size(69, 16)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "นามสกุล"
        ' 
        'Label5
        ' 
        Me.Label5.Location = New System.Drawing.Point(9, 116)
        Me.Label5.Name = "ux"
        Me.Label5.Size = New System.Drawing.Size(69, 16)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "ชื่อ"
        ' 
        'Label3
        ' 
        Me.Label3.Location = New System.Drawing.Point(9, 64)
        Me.Label3.Name = "vb"
        Me.Label3.Size = New System.Drawing.Size(69, 16)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "คำนำหน้า"
        ' 
        'Label2
        ' 
        Me.Label2.Location = New System.Drawing.Point(9, 38)
        Me.Label2.Name = "vf"
        Me.Label2.Size = New System.Drawing.Size(69, 16)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "ชื่อๆ"
        ' 
        'Label1
        ' 
        Me.Label1.Location = New System.Drawing.Point(9, 11)
        Me.Label1.Name = "vj"
        Me.Label1.Size = New System.Drawing.Size(69, 16)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "ชื่อ บ.ก."
        ' 
        'ComboBox23
        ' 
        Me.ComboBox23.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox23.Location = New System.Drawing.Point(298, 265)
        Me.ComboBox23.Name = "vm"
        Me.ComboBox23.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox23.TabIndex = 22
        ' 
        'ComboBox22
        ' 
        Me.ComboBox22.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox22.Location = New System.Drawing.Point(298, 240)
        Me.ComboBox22.Name = "vo"
        Me.ComboBox22.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox22.TabIndex = 21
        ' 
        'ComboBox21
        ' 
        Me.ComboBox21.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox21.Location = New System.Drawing.Point(298, 216)
        Me.ComboBox21.Name = "vq"
        Me.ComboBox21.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox21.TabIndex = 20
        ' 
        'ComboBox20
        ' 
        Me.ComboBox20.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox20.Location = New System.Drawing.Point(298, 191)
        Me.ComboBox20.Name = "vs"
        Me.ComboBox20.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox20.TabIndex = 19
        ' 
        'ComboBox19
        ' 
        Me.ComboBox19.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox19.Location = New System.Drawing.Point(298, 166)
        Me.ComboBox19.Name = "vu"
        Me.ComboBox19.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox19.TabIndex = 18
        ' 
        'ComboBox18
        ' 
        Me.ComboBox18.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox18.Location = New System.Drawing.Point(298, 140)
        Me.ComboBox18.Name = "vw"
        Me.ComboBox18.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox18.TabIndex = 17
        ' 
        'ComboBox17
        ' 
        Me.ComboBox17.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox17.Location = New System.Drawing.Point(298, 115)
        Me.ComboBox17.Name = "vy"
        Me.ComboBox17.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox17.TabIndex = 16
        ' 
        'ComboBox16
        ' 
        Me.ComboBox16.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox16.Location = New System.Drawing.Point(298, 88)
        Me.ComboBox16.Name = "wa"
        Me.ComboBox16.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox16.TabIndex = 15
        ' 
        'ComboBox15
        ' 
        Me.ComboBox15.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox15.Location = New System.Drawing.Point(298, 61)
        Me.ComboBox15.Name = "manager2"
        Me.ComboBox15.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox15.TabIndex = 14
        ' 
        'ComboBox14
        ' 
        Me.ComboBox14.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox14.Location = New System.Drawing.Point(298, 35)
        Me.ComboBox14.Name = "wd"
        Me.ComboBox14.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox14.TabIndex = 13
        ' 
        'ComboBox13
        ' 
        Me.ComboBox13.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox13.Location = New System.Drawing.Point(298, 11)
        Me.ComboBox13.Name = "wf"
        Me.ComboBox13.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox13.TabIndex = 12
        ' 
        'ComboBox12
        ' 
        Me.ComboBox12.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox12.Location = New System.Drawing.Point(84, 291)
        Me.ComboBox12.Name = "wh"
        Me.ComboBox12.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox12.TabIndex = 11
        ' 
        'ComboBox11
        ' 
        Me.ComboBox11.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox11.Location = New System.Drawing.Point(84, 265)
        Me.ComboBox11.Name = "wi"
        Me.ComboBox11.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox11.TabIndex = 10
        ' 
        'ComboBox10
        ' 
        Me.ComboBox10.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox10.Location = New System.Drawing.Point(84, 240)
        Me.ComboBox10.Name = "wk"
        Me.ComboBox10.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox10.TabIndex = 9
        ' 
        'ComboBox8
        ' 
        Me.ComboBox8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox8.Location = New System.Drawing.Point(84, 191)
        Me.ComboBox8.Name = "wm"
        Me.ComboBox8.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox8.TabIndex = 7
        ' 
        'ComboBox6
        ' 
        Me.ComboBox6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox6.Location = New System.Drawing.Point(84, 140)
        Me.ComboBox6.Name = "wo"
        Me.ComboBox6.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox6.TabIndex = 5
        ' 
        'ComboBox5
        ' 
        Me.ComboBox5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox5.Location = New System.Drawing.Point(84, 115)
        Me.ComboBox5.Name = "department"
        Me.ComboBox5.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox5.TabIndex = 4
        ' 
        'ComboBox4
        ' 
        Me.ComboBox4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox4.Location = New System.Drawing.Point(84, 88)
        Me.ComboBox4.Name = "title"
        Me.ComboBox4.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox4.TabIndex = 3
        ' 
        'ComboBox3
        ' 
        Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox3.Location = New System.Drawing.Point(84, 61)
        Me.ComboBox3.Name = "manager1"
        Me.ComboBox3.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox3.TabIndex = 2
        ' 
        'ComboBox2
        ' 
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.Location = New System.Drawing.Point(84, 35)
        Me.ComboBox2.Name = "description"
        Me.ComboBox2.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox2.TabIndex = 1
        ' 
        'ComboBox1
        ' 
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(84, 11)
        Me.ComboBox1.Name = "displayName"
        Me.ComboBox1.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox1.TabIndex = 0
        ' 
        'ComboBox7
        ' 
        Me.ComboBox7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox7.Location = New System.Drawing.Point(84, 166)
        Me.ComboBox7.Name = "company"
        Me.ComboBox7.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox7.TabIndex = 6
        ' 
        'Label4
        ' 
        Me.Label4.Location = New System.Drawing.Point(9, 88)
        Me.Label4.Name = "department2"
        Me.Label4.Size = New System.Drawing.Size(69, 27)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "ตำแหน่ง"
        ' 
        'OkButton
        ' 
        Me.OkButton.Location = New System.Drawing.Point(499, 330)
        Me.OkButton.Name = "ᝰᙄ"
        Me.OkButton.Size = New System.Drawing.Size(94, 29)
        Me.OkButton.TabIndex = 37
        Me.OkButton.Text = "ตกลง"
        AddHandler Me.OkButton.Click, New System.EventHandler(AddressOf Me.OkButton_Click)
        ' 
        'ClearButton
        ' 
        Me.ClearButton.Location = New System.Drawing.Point(179, 330)
        Me.ClearButton.Name = "ᡂᙄ"
        Me.ClearButton.Size = New System.Drawing.Size(94, 29)
        Me.ClearButton.TabIndex = 39
        Me.ClearButton.Text = "เคลียร์"
        AddHandler Me.ClearButton.Click, New System.EventHandler(AddressOf Me.ClearButton_Click)
        ' 
        'CancelFormButton
        ' 
        Me.CancelFormButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelFormButton.Location = New System.Drawing.Point(399, 330)
        Me.CancelFormButton.Name = "ᡆᙄ"
        Me.CancelFormButton.Size = New System.Drawing.Size(94, 29)
        Me.CancelFormButton.TabIndex = 38
        Me.CancelFormButton.Text = "ยกเลิก"
        AddHandler Me.CancelFormButton.Click, New System.EventHandler(AddressOf Me.CancelFormButton_Click)
        ' 
        'Label24
        ' 
        Me.Label24.Location = New System.Drawing.Point(0, 0)
        Me.Label24.Name = "ᡊᙄ"
        Me.Label24.Size = New System.Drawing.Size(100, 23)
        Me.Label24.TabIndex = 0
        ' 
        'LogoLabel
        ' 
        Me.LogoLabel.BackColor = System.Drawing.Color.White
        Me.LogoLabel.Font = New System.Drawing.Font("Arial Narrow", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LogoLabel.ForeColor = System.Drawing.Color.Black
        Me.LogoLabel.Image = Global.Active_Directory_2._0.Properties.Resources.AboutLogo2
        Me.LogoLabel.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.LogoLabel.Location = New System.Drawing.Point(2, 2)
        Me.LogoLabel.Name = "ᡎᙄ"
        Me.LogoLabel.Size = New System.Drawing.Size(166, 360)
        Me.LogoLabel.TabIndex = 40
        ' 
        'MainForm
        ' 
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.CancelFormButton
        Me.ClientSize = New System.Drawing.Size(605, 365)
        Me.Controls.Add(Me.LogoLabel)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.CriteriaGroup)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.ClearButton)
        Me.Controls.Add(Me.CancelFormButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "ឍᙆ"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "เพิ่มข้อมูล"
        AddHandler Me.FormClosed, New System.Windows.Forms.FormClosedEventHandler(AddressOf Me.MainForm_FormClosed)
        AddHandler Me.Load, New System.EventHandler(AddressOf Me.MainForm_Load)
        Me.CriteriaGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
