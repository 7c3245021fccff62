Partial Class FrmConfig_Pr4
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmConfig_Pr4))
        Me.Btn_Close = New System.Windows.Forms.Button()
        Me.BtnSetPass = New System.Windows.Forms.Button()
        Me.BtnSetInit = New System.Windows.Forms.Button()
        Me.BtnSetDataClr = New System.Windows.Forms.Button()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.Panel34 = New System.Windows.Forms.Panel()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.ComboBox9 = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.BtnClrOdd = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtSdName = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.RadioButton16 = New System.Windows.Forms.RadioButton()
        Me.RadioButton15 = New System.Windows.Forms.RadioButton()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.ComboBox8 = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.RadioButton14 = New System.Windows.Forms.RadioButton()
        Me.RadioButton13 = New System.Windows.Forms.RadioButton()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.ComboBox7 = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.ComboBox6 = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.ComboBox5 = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.RadioButton12 = New System.Windows.Forms.RadioButton()
        Me.RadioButton11 = New System.Windows.Forms.RadioButton()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.RadioButton10 = New System.Windows.Forms.RadioButton()
        Me.RadioButton9 = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.RadioButton8 = New System.Windows.Forms.RadioButton()
        Me.RadioButton7 = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel35 = New System.Windows.Forms.Panel()
        Me.Panel36 = New System.Windows.Forms.Panel()
        Me.RadioButton22 = New System.Windows.Forms.RadioButton()
        Me.RadioButton21 = New System.Windows.Forms.RadioButton()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Panel33 = New System.Windows.Forms.Panel()
        Me.ComboBox22 = New System.Windows.Forms.ComboBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Panel32 = New System.Windows.Forms.Panel()
        Me.RadioButton20 = New System.Windows.Forms.RadioButton()
        Me.RadioButton19 = New System.Windows.Forms.RadioButton()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Panel29 = New System.Windows.Forms.Panel()
        Me.ComboBox19 = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Panel28 = New System.Windows.Forms.Panel()
        Me.ComboBox18 = New System.Windows.Forms.ComboBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Panel30 = New System.Windows.Forms.Panel()
        Me.ComboBox20 = New System.Windows.Forms.ComboBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Panel26 = New System.Windows.Forms.Panel()
        Me.ComboBox16 = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Panel31 = New System.Windows.Forms.Panel()
        Me.ComboBox21 = New System.Windows.Forms.ComboBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.ComboBox15 = New System.Windows.Forms.ComboBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Panel27 = New System.Windows.Forms.Panel()
        Me.ComboBox17 = New System.Windows.Forms.ComboBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.RadioButton18 = New System.Windows.Forms.RadioButton()
        Me.RadioButton17 = New System.Windows.Forms.RadioButton()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.ComboBox13 = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.ComboBox14 = New System.Windows.Forms.ComboBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.ComboBox10 = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.ComboBox11 = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.btnPage = New System.Windows.Forms.Button()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Panel34.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel35.SuspendLayout()
        Me.Panel36.SuspendLayout()
        Me.Panel33.SuspendLayout()
        Me.Panel32.SuspendLayout()
        Me.Panel29.SuspendLayout()
        Me.Panel28.SuspendLayout()
        Me.Panel30.SuspendLayout()
        Me.Panel26.SuspendLayout()
        Me.Panel31.SuspendLayout()
        Me.Panel25.SuspendLayout()
        Me.Panel27.SuspendLayout()
        Me.Panel24.SuspendLayout()
        Me.Panel22.SuspendLayout()
        Me.Panel23.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.SuspendLayout()
        '
        'Btn_Close
        '
        Me.Btn_Close.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Close.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Close.ForeColor = System.Drawing.SystemColors.Control
        Me.Btn_Close.Location = New System.Drawing.Point(824, 65)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(90, 37)
        Me.Btn_Close.TabIndex = 0
        Me.Btn_Close.Text = "閉じる"
        Me.Btn_Close.UseVisualStyleBackColor = False
        '
        'BtnSetPass
        '
        Me.BtnSetPass.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnSetPass.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSetPass.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.BtnSetPass.Location = New System.Drawing.Point(734, 230)
        Me.BtnSetPass.Name = "BtnSetPass"
        Me.BtnSetPass.Size = New System.Drawing.Size(180, 39)
        Me.BtnSetPass.TabIndex = 29
        Me.BtnSetPass.Text = "パスワード"
        Me.BtnSetPass.UseVisualStyleBackColor = True
        '
        'BtnSetInit
        '
        Me.BtnSetInit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnSetInit.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSetInit.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.BtnSetInit.Location = New System.Drawing.Point(734, 369)
        Me.BtnSetInit.Name = "BtnSetInit"
        Me.BtnSetInit.Size = New System.Drawing.Size(180, 39)
        Me.BtnSetInit.TabIndex = 30
        Me.BtnSetInit.Text = "工場出荷時に戻す"
        Me.BtnSetInit.UseVisualStyleBackColor = True
        '
        'BtnSetDataClr
        '
        Me.BtnSetDataClr.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnSetDataClr.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSetDataClr.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.BtnSetDataClr.Location = New System.Drawing.Point(734, 324)
        Me.BtnSetDataClr.Name = "BtnSetDataClr"
        Me.BtnSetDataClr.Size = New System.Drawing.Size(180, 39)
        Me.BtnSetDataClr.TabIndex = 31
        Me.BtnSetDataClr.Text = "録画データ消去"
        Me.BtnSetDataClr.UseVisualStyleBackColor = True
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle.ForeColor = System.Drawing.SystemColors.Control
        Me.lblTitle.Location = New System.Drawing.Point(12, 16)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(94, 21)
        Me.lblTitle.TabIndex = 41
        Me.lblTitle.Text = "本体設定"
        '
        'Panel34
        '
        Me.Panel34.Controls.Add(Me.Panel18)
        Me.Panel34.Controls.Add(Me.Panel12)
        Me.Panel34.Controls.Add(Me.txtSdName)
        Me.Panel34.Controls.Add(Me.Label18)
        Me.Panel34.Controls.Add(Me.Panel17)
        Me.Panel34.Controls.Add(Me.Panel16)
        Me.Panel34.Controls.Add(Me.Panel15)
        Me.Panel34.Controls.Add(Me.Panel14)
        Me.Panel34.Controls.Add(Me.Panel13)
        Me.Panel34.Controls.Add(Me.Panel11)
        Me.Panel34.Controls.Add(Me.Panel10)
        Me.Panel34.Controls.Add(Me.Panel9)
        Me.Panel34.Controls.Add(Me.Panel8)
        Me.Panel34.Controls.Add(Me.Panel7)
        Me.Panel34.Controls.Add(Me.Panel6)
        Me.Panel34.Controls.Add(Me.Panel5)
        Me.Panel34.Controls.Add(Me.Panel4)
        Me.Panel34.Controls.Add(Me.Panel3)
        Me.Panel34.Controls.Add(Me.Panel2)
        Me.Panel34.Controls.Add(Me.Panel1)
        Me.Panel34.Location = New System.Drawing.Point(35, 40)
        Me.Panel34.Name = "Panel34"
        Me.Panel34.Size = New System.Drawing.Size(689, 506)
        Me.Panel34.TabIndex = 52
        '
        'Panel18
        '
        Me.Panel18.Controls.Add(Me.ComboBox9)
        Me.Panel18.Controls.Add(Me.Label20)
        Me.Panel18.Location = New System.Drawing.Point(15, 306)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(320, 42)
        Me.Panel18.TabIndex = 65
        '
        'ComboBox9
        '
        Me.ComboBox9.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox9.FormattingEnabled = True
        Me.ComboBox9.Location = New System.Drawing.Point(150, 10)
        Me.ComboBox9.Name = "ComboBox9"
        Me.ComboBox9.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox9.TabIndex = 6
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label20.Location = New System.Drawing.Point(5, 10)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(111, 19)
        Me.Label20.TabIndex = 4
        Me.Label20.Text = "フレームレート"
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.BtnClrOdd)
        Me.Panel12.Controls.Add(Me.Label19)
        Me.Panel12.Controls.Add(Me.Label12)
        Me.Panel12.Location = New System.Drawing.Point(341, 114)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(320, 42)
        Me.Panel12.TabIndex = 64
        '
        'BtnClrOdd
        '
        Me.BtnClrOdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnClrOdd.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnClrOdd.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.BtnClrOdd.Location = New System.Drawing.Point(240, 6)
        Me.BtnClrOdd.Name = "BtnClrOdd"
        Me.BtnClrOdd.Size = New System.Drawing.Size(54, 30)
        Me.BtnClrOdd.TabIndex = 6
        Me.BtnClrOdd.Text = "クリア"
        Me.BtnClrOdd.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label19.Location = New System.Drawing.Point(130, 10)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(102, 19)
        Me.Label19.TabIndex = 5
        Me.Label19.Text = "9999.99 km"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label12.Location = New System.Drawing.Point(5, 10)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(85, 19)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "走行距離"
        '
        'txtSdName
        '
        Me.txtSdName.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSdName.Location = New System.Drawing.Point(341, 426)
        Me.txtSdName.MaxLength = 130
        Me.txtSdName.Multiline = True
        Me.txtSdName.Name = "txtSdName"
        Me.txtSdName.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtSdName.Size = New System.Drawing.Size(320, 67)
        Me.txtSdName.TabIndex = 63
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.Control
        Me.Label18.Location = New System.Drawing.Point(341, 402)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(317, 19)
        Me.Label18.TabIndex = 62
        Me.Label18.Text = "SD名称( \ / : * ? "" < > | は使用禁止 )"
        '
        'Panel17
        '
        Me.Panel17.Controls.Add(Me.RadioButton16)
        Me.Panel17.Controls.Add(Me.RadioButton15)
        Me.Panel17.Controls.Add(Me.Label17)
        Me.Panel17.Location = New System.Drawing.Point(341, 354)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(320, 42)
        Me.Panel17.TabIndex = 60
        '
        'RadioButton16
        '
        Me.RadioButton16.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton16.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadioButton16.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton16.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton16.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton16.Location = New System.Drawing.Point(208, 10)
        Me.RadioButton16.Name = "RadioButton16"
        Me.RadioButton16.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton16.TabIndex = 6
        Me.RadioButton16.Text = "Off"
        Me.RadioButton16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton16.UseVisualStyleBackColor = False
        '
        'RadioButton15
        '
        Me.RadioButton15.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton15.Checked = True
        Me.RadioButton15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton15.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton15.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton15.Location = New System.Drawing.Point(130, 10)
        Me.RadioButton15.Name = "RadioButton15"
        Me.RadioButton15.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton15.TabIndex = 5
        Me.RadioButton15.TabStop = True
        Me.RadioButton15.Text = "On"
        Me.RadioButton15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton15.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label17.Location = New System.Drawing.Point(5, 10)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(80, 19)
        Me.Label17.TabIndex = 4
        Me.Label17.Text = "エコモード"
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.CheckBox5)
        Me.Panel16.Controls.Add(Me.ComboBox8)
        Me.Panel16.Controls.Add(Me.Label16)
        Me.Panel16.Location = New System.Drawing.Point(341, 306)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(320, 42)
        Me.Panel16.TabIndex = 58
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(130, 13)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox5.TabIndex = 15
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'ComboBox8
        '
        Me.ComboBox8.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox8.FormattingEnabled = True
        Me.ComboBox8.Location = New System.Drawing.Point(150, 10)
        Me.ComboBox8.Name = "ComboBox8"
        Me.ComboBox8.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox8.TabIndex = 12
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label16.Location = New System.Drawing.Point(5, 10)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(106, 19)
        Me.Label16.TabIndex = 4
        Me.Label16.Text = "車速アラーム"
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.RadioButton14)
        Me.Panel15.Controls.Add(Me.RadioButton13)
        Me.Panel15.Controls.Add(Me.Label15)
        Me.Panel15.Location = New System.Drawing.Point(341, 258)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(320, 42)
        Me.Panel15.TabIndex = 56
        '
        'RadioButton14
        '
        Me.RadioButton14.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton14.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadioButton14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton14.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton14.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton14.Location = New System.Drawing.Point(208, 10)
        Me.RadioButton14.Name = "RadioButton14"
        Me.RadioButton14.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton14.TabIndex = 6
        Me.RadioButton14.Text = "Off"
        Me.RadioButton14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton14.UseVisualStyleBackColor = False
        '
        'RadioButton13
        '
        Me.RadioButton13.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton13.Checked = True
        Me.RadioButton13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton13.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton13.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton13.Location = New System.Drawing.Point(130, 10)
        Me.RadioButton13.Name = "RadioButton13"
        Me.RadioButton13.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton13.TabIndex = 5
        Me.RadioButton13.TabStop = True
        Me.RadioButton13.Text = "On"
        Me.RadioButton13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton13.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label15.Location = New System.Drawing.Point(5, 10)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(117, 19)
        Me.Label15.TabIndex = 4
        Me.Label15.Text = "GPSアナウンス"
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.CheckBox4)
        Me.Panel14.Controls.Add(Me.ComboBox7)
        Me.Panel14.Controls.Add(Me.Label14)
        Me.Panel14.Location = New System.Drawing.Point(341, 210)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(320, 42)
        Me.Panel14.TabIndex = 61
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(130, 13)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox4.TabIndex = 14
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'ComboBox7
        '
        Me.ComboBox7.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox7.FormattingEnabled = True
        Me.ComboBox7.Location = New System.Drawing.Point(150, 10)
        Me.ComboBox7.Name = "ComboBox7"
        Me.ComboBox7.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox7.TabIndex = 11
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label14.Location = New System.Drawing.Point(5, 10)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(123, 19)
        Me.Label14.TabIndex = 4
        Me.Label14.Text = "安全運転報知"
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.CheckBox3)
        Me.Panel13.Controls.Add(Me.ComboBox6)
        Me.Panel13.Controls.Add(Me.Label13)
        Me.Panel13.Location = New System.Drawing.Point(341, 162)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(320, 42)
        Me.Panel13.TabIndex = 59
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(130, 13)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox3.TabIndex = 11
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'ComboBox6
        '
        Me.ComboBox6.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox6.FormattingEnabled = True
        Me.ComboBox6.Location = New System.Drawing.Point(150, 10)
        Me.ComboBox6.Name = "ComboBox6"
        Me.ComboBox6.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox6.TabIndex = 10
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label13.Location = New System.Drawing.Point(5, 10)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(99, 19)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "12ヶ月点検"
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.CheckBox2)
        Me.Panel11.Controls.Add(Me.ComboBox5)
        Me.Panel11.Controls.Add(Me.Label11)
        Me.Panel11.Location = New System.Drawing.Point(341, 66)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(320, 42)
        Me.Panel11.TabIndex = 57
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(130, 13)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox2.TabIndex = 10
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'ComboBox5
        '
        Me.ComboBox5.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox5.FormattingEnabled = True
        Me.ComboBox5.Location = New System.Drawing.Point(150, 10)
        Me.ComboBox5.Name = "ComboBox5"
        Me.ComboBox5.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox5.TabIndex = 9
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label11.Location = New System.Drawing.Point(5, 10)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(92, 19)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "オイル交換"
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.RadioButton12)
        Me.Panel10.Controls.Add(Me.RadioButton11)
        Me.Panel10.Controls.Add(Me.Label10)
        Me.Panel10.Location = New System.Drawing.Point(341, 18)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(320, 42)
        Me.Panel10.TabIndex = 54
        '
        'RadioButton12
        '
        Me.RadioButton12.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton12.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton12.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton12.Location = New System.Drawing.Point(208, 10)
        Me.RadioButton12.Name = "RadioButton12"
        Me.RadioButton12.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton12.TabIndex = 6
        Me.RadioButton12.Text = "Off"
        Me.RadioButton12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton12.UseVisualStyleBackColor = True
        '
        'RadioButton11
        '
        Me.RadioButton11.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton11.Checked = True
        Me.RadioButton11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton11.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton11.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton11.Location = New System.Drawing.Point(130, 10)
        Me.RadioButton11.Name = "RadioButton11"
        Me.RadioButton11.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton11.TabIndex = 5
        Me.RadioButton11.TabStop = True
        Me.RadioButton11.Text = "On"
        Me.RadioButton11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton11.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label10.Location = New System.Drawing.Point(5, 10)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(80, 19)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "威嚇LED"
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.ComboBox4)
        Me.Panel9.Controls.Add(Me.Label9)
        Me.Panel9.Location = New System.Drawing.Point(15, 450)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(320, 42)
        Me.Panel9.TabIndex = 55
        '
        'ComboBox4
        '
        Me.ComboBox4.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox4.FormattingEnabled = True
        Me.ComboBox4.Location = New System.Drawing.Point(150, 10)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox4.TabIndex = 8
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label9.Location = New System.Drawing.Point(5, 10)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(94, 19)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "車速パルス"
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.CheckBox1)
        Me.Panel8.Controls.Add(Me.ComboBox3)
        Me.Panel8.Controls.Add(Me.Label8)
        Me.Panel8.Location = New System.Drawing.Point(15, 402)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(320, 42)
        Me.Panel8.TabIndex = 52
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(130, 13)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox1.TabIndex = 8
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'ComboBox3
        '
        Me.ComboBox3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Location = New System.Drawing.Point(150, 10)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox3.TabIndex = 7
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label8.Location = New System.Drawing.Point(5, 10)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(47, 19)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "音量"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.RadioButton10)
        Me.Panel7.Controls.Add(Me.RadioButton9)
        Me.Panel7.Controls.Add(Me.Label7)
        Me.Panel7.Location = New System.Drawing.Point(15, 354)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(320, 42)
        Me.Panel7.TabIndex = 53
        '
        'RadioButton10
        '
        Me.RadioButton10.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton10.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton10.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton10.Location = New System.Drawing.Point(208, 10)
        Me.RadioButton10.Name = "RadioButton10"
        Me.RadioButton10.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton10.TabIndex = 6
        Me.RadioButton10.Text = "Off"
        Me.RadioButton10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton10.UseVisualStyleBackColor = True
        '
        'RadioButton9
        '
        Me.RadioButton9.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton9.Checked = True
        Me.RadioButton9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton9.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton9.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton9.Location = New System.Drawing.Point(130, 10)
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton9.TabIndex = 5
        Me.RadioButton9.TabStop = True
        Me.RadioButton9.Text = "On"
        Me.RadioButton9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton9.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label7.Location = New System.Drawing.Point(5, 10)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(85, 19)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "音声録音"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.ComboBox2)
        Me.Panel6.Controls.Add(Me.Label6)
        Me.Panel6.Location = New System.Drawing.Point(15, 258)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(320, 42)
        Me.Panel6.TabIndex = 51
        '
        'ComboBox2
        '
        Me.ComboBox2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(150, 10)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox2.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label6.Location = New System.Drawing.Point(5, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(93, 19)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "画像サイズ"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.ComboBox1)
        Me.Panel5.Controls.Add(Me.Label5)
        Me.Panel5.Location = New System.Drawing.Point(15, 210)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(320, 42)
        Me.Panel5.TabIndex = 50
        '
        'ComboBox1
        '
        Me.ComboBox1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(150, 10)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox1.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label5.Location = New System.Drawing.Point(5, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(85, 19)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "衝撃感度"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.RadioButton8)
        Me.Panel4.Controls.Add(Me.RadioButton7)
        Me.Panel4.Controls.Add(Me.Label4)
        Me.Panel4.Location = New System.Drawing.Point(15, 162)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(320, 42)
        Me.Panel4.TabIndex = 49
        '
        'RadioButton8
        '
        Me.RadioButton8.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton8.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton8.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton8.Location = New System.Drawing.Point(208, 10)
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton8.TabIndex = 6
        Me.RadioButton8.Text = "Off"
        Me.RadioButton8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton8.UseVisualStyleBackColor = True
        '
        'RadioButton7
        '
        Me.RadioButton7.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton7.Checked = True
        Me.RadioButton7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton7.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton7.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton7.Location = New System.Drawing.Point(130, 10)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton7.TabIndex = 5
        Me.RadioButton7.TabStop = True
        Me.RadioButton7.Text = "On"
        Me.RadioButton7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton7.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label4.Location = New System.Drawing.Point(5, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 19)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "常時録画"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.RadioButton6)
        Me.Panel3.Controls.Add(Me.RadioButton5)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Location = New System.Drawing.Point(15, 114)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(320, 42)
        Me.Panel3.TabIndex = 48
        '
        'RadioButton6
        '
        Me.RadioButton6.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton6.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton6.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton6.Location = New System.Drawing.Point(208, 10)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton6.TabIndex = 6
        Me.RadioButton6.Text = "Off"
        Me.RadioButton6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'RadioButton5
        '
        Me.RadioButton5.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton5.Checked = True
        Me.RadioButton5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton5.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton5.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton5.Location = New System.Drawing.Point(130, 10)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton5.TabIndex = 5
        Me.RadioButton5.TabStop = True
        Me.RadioButton5.Text = "On"
        Me.RadioButton5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label3.Location = New System.Drawing.Point(5, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(85, 19)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "速度超過"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.RadioButton4)
        Me.Panel2.Controls.Add(Me.RadioButton3)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Location = New System.Drawing.Point(15, 66)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(320, 42)
        Me.Panel2.TabIndex = 47
        '
        'RadioButton4
        '
        Me.RadioButton4.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton4.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadioButton4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton4.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton4.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton4.Location = New System.Drawing.Point(208, 10)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton4.TabIndex = 6
        Me.RadioButton4.Text = "Off"
        Me.RadioButton4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton4.UseVisualStyleBackColor = False
        '
        'RadioButton3
        '
        Me.RadioButton3.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton3.Checked = True
        Me.RadioButton3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton3.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton3.Location = New System.Drawing.Point(130, 10)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton3.TabIndex = 5
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "On"
        Me.RadioButton3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label2.Location = New System.Drawing.Point(5, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 19)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "衝撃イベント"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.RadioButton2)
        Me.Panel1.Controls.Add(Me.RadioButton1)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(15, 18)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(320, 42)
        Me.Panel1.TabIndex = 46
        '
        'RadioButton2
        '
        Me.RadioButton2.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton2.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton2.Location = New System.Drawing.Point(208, 10)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton2.TabIndex = 6
        Me.RadioButton2.Text = "Off"
        Me.RadioButton2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton1.Checked = True
        Me.RadioButton1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton1.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton1.Location = New System.Drawing.Point(130, 10)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton1.TabIndex = 5
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "On"
        Me.RadioButton1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label1.Location = New System.Drawing.Point(5, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(121, 19)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "スイッチイベント"
        '
        'Panel35
        '
        Me.Panel35.Controls.Add(Me.Panel36)
        Me.Panel35.Controls.Add(Me.Panel33)
        Me.Panel35.Controls.Add(Me.Panel32)
        Me.Panel35.Controls.Add(Me.Panel29)
        Me.Panel35.Controls.Add(Me.Panel28)
        Me.Panel35.Controls.Add(Me.Panel30)
        Me.Panel35.Controls.Add(Me.Panel26)
        Me.Panel35.Controls.Add(Me.Panel31)
        Me.Panel35.Controls.Add(Me.Panel25)
        Me.Panel35.Controls.Add(Me.Panel27)
        Me.Panel35.Controls.Add(Me.Panel24)
        Me.Panel35.Controls.Add(Me.Panel22)
        Me.Panel35.Controls.Add(Me.Panel23)
        Me.Panel35.Controls.Add(Me.Panel19)
        Me.Panel35.Controls.Add(Me.Panel20)
        Me.Panel35.Location = New System.Drawing.Point(35, 614)
        Me.Panel35.Name = "Panel35"
        Me.Panel35.Size = New System.Drawing.Size(689, 506)
        Me.Panel35.TabIndex = 53
        '
        'Panel36
        '
        Me.Panel36.Controls.Add(Me.RadioButton22)
        Me.Panel36.Controls.Add(Me.RadioButton21)
        Me.Panel36.Controls.Add(Me.Label36)
        Me.Panel36.Location = New System.Drawing.Point(13, 114)
        Me.Panel36.Name = "Panel36"
        Me.Panel36.Size = New System.Drawing.Size(320, 42)
        Me.Panel36.TabIndex = 50
        '
        'RadioButton22
        '
        Me.RadioButton22.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton22.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton22.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton22.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton22.Location = New System.Drawing.Point(238, 10)
        Me.RadioButton22.Name = "RadioButton22"
        Me.RadioButton22.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton22.TabIndex = 6
        Me.RadioButton22.Text = "Off"
        Me.RadioButton22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton22.UseVisualStyleBackColor = True
        '
        'RadioButton21
        '
        Me.RadioButton21.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton21.Checked = True
        Me.RadioButton21.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton21.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton21.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton21.Location = New System.Drawing.Point(160, 10)
        Me.RadioButton21.Name = "RadioButton21"
        Me.RadioButton21.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton21.TabIndex = 5
        Me.RadioButton21.TabStop = True
        Me.RadioButton21.Text = "On"
        Me.RadioButton21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton21.UseVisualStyleBackColor = True
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label36.Location = New System.Drawing.Point(5, 10)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(85, 19)
        Me.Label36.TabIndex = 4
        Me.Label36.Text = "駐車録画"
        '
        'Panel33
        '
        Me.Panel33.Controls.Add(Me.ComboBox22)
        Me.Panel33.Controls.Add(Me.Label35)
        Me.Panel33.Location = New System.Drawing.Point(339, 208)
        Me.Panel33.Name = "Panel33"
        Me.Panel33.Size = New System.Drawing.Size(320, 42)
        Me.Panel33.TabIndex = 64
        '
        'ComboBox22
        '
        Me.ComboBox22.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox22.FormattingEnabled = True
        Me.ComboBox22.Location = New System.Drawing.Point(180, 10)
        Me.ComboBox22.Name = "ComboBox22"
        Me.ComboBox22.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox22.TabIndex = 6
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label35.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label35.Location = New System.Drawing.Point(5, 10)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(137, 19)
        Me.Label35.TabIndex = 4
        Me.Label35.Text = "EXT入力イベント"
        '
        'Panel32
        '
        Me.Panel32.Controls.Add(Me.RadioButton20)
        Me.Panel32.Controls.Add(Me.RadioButton19)
        Me.Panel32.Controls.Add(Me.Label34)
        Me.Panel32.Location = New System.Drawing.Point(339, 162)
        Me.Panel32.Name = "Panel32"
        Me.Panel32.Size = New System.Drawing.Size(320, 42)
        Me.Panel32.TabIndex = 52
        '
        'RadioButton20
        '
        Me.RadioButton20.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton20.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton20.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton20.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton20.Location = New System.Drawing.Point(238, 10)
        Me.RadioButton20.Name = "RadioButton20"
        Me.RadioButton20.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton20.TabIndex = 6
        Me.RadioButton20.Text = "Low"
        Me.RadioButton20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton20.UseVisualStyleBackColor = True
        '
        'RadioButton19
        '
        Me.RadioButton19.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton19.Checked = True
        Me.RadioButton19.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton19.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton19.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton19.Location = New System.Drawing.Point(160, 10)
        Me.RadioButton19.Name = "RadioButton19"
        Me.RadioButton19.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton19.TabIndex = 5
        Me.RadioButton19.TabStop = True
        Me.RadioButton19.Text = "High"
        Me.RadioButton19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton19.UseVisualStyleBackColor = True
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label34.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label34.Location = New System.Drawing.Point(5, 10)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(136, 19)
        Me.Label34.TabIndex = 4
        Me.Label34.Text = "EXT入力ｱｸﾃｨﾌﾞ"
        '
        'Panel29
        '
        Me.Panel29.Controls.Add(Me.ComboBox19)
        Me.Panel29.Controls.Add(Me.Label31)
        Me.Panel29.Location = New System.Drawing.Point(339, 18)
        Me.Panel29.Name = "Panel29"
        Me.Panel29.Size = New System.Drawing.Size(320, 42)
        Me.Panel29.TabIndex = 65
        '
        'ComboBox19
        '
        Me.ComboBox19.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox19.FormattingEnabled = True
        Me.ComboBox19.Location = New System.Drawing.Point(180, 10)
        Me.ComboBox19.Name = "ComboBox19"
        Me.ComboBox19.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox19.TabIndex = 5
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label31.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label31.Location = New System.Drawing.Point(5, 10)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(135, 19)
        Me.Label31.TabIndex = 4
        Me.Label31.Text = "停止電圧(駐車)"
        '
        'Panel28
        '
        Me.Panel28.Controls.Add(Me.ComboBox18)
        Me.Panel28.Controls.Add(Me.Label30)
        Me.Panel28.Location = New System.Drawing.Point(13, 450)
        Me.Panel28.Name = "Panel28"
        Me.Panel28.Size = New System.Drawing.Size(320, 42)
        Me.Panel28.TabIndex = 62
        '
        'ComboBox18
        '
        Me.ComboBox18.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox18.FormattingEnabled = True
        Me.ComboBox18.Location = New System.Drawing.Point(180, 10)
        Me.ComboBox18.Name = "ComboBox18"
        Me.ComboBox18.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox18.TabIndex = 6
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label30.Location = New System.Drawing.Point(5, 10)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(161, 19)
        Me.Label30.TabIndex = 4
        Me.Label30.Text = "常時録画最大時間"
        '
        'Panel30
        '
        Me.Panel30.Controls.Add(Me.ComboBox20)
        Me.Panel30.Controls.Add(Me.Label32)
        Me.Panel30.Location = New System.Drawing.Point(339, 66)
        Me.Panel30.Name = "Panel30"
        Me.Panel30.Size = New System.Drawing.Size(320, 42)
        Me.Panel30.TabIndex = 61
        '
        'ComboBox20
        '
        Me.ComboBox20.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox20.FormattingEnabled = True
        Me.ComboBox20.Location = New System.Drawing.Point(180, 10)
        Me.ComboBox20.Name = "ComboBox20"
        Me.ComboBox20.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox20.TabIndex = 6
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label32.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label32.Location = New System.Drawing.Point(5, 10)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(161, 19)
        Me.Label32.TabIndex = 4
        Me.Label32.Text = "駐車監視録画領域"
        '
        'Panel26
        '
        Me.Panel26.Controls.Add(Me.ComboBox16)
        Me.Panel26.Controls.Add(Me.Label28)
        Me.Panel26.Location = New System.Drawing.Point(13, 354)
        Me.Panel26.Name = "Panel26"
        Me.Panel26.Size = New System.Drawing.Size(320, 42)
        Me.Panel26.TabIndex = 59
        '
        'ComboBox16
        '
        Me.ComboBox16.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox16.FormattingEnabled = True
        Me.ComboBox16.Location = New System.Drawing.Point(180, 10)
        Me.ComboBox16.Name = "ComboBox16"
        Me.ComboBox16.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox16.TabIndex = 6
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label28.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label28.Location = New System.Drawing.Point(5, 10)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(161, 19)
        Me.Label28.TabIndex = 4
        Me.Label28.Text = "降車時ｷｬﾝｾﾙ時間"
        '
        'Panel31
        '
        Me.Panel31.Controls.Add(Me.ComboBox21)
        Me.Panel31.Controls.Add(Me.Label33)
        Me.Panel31.Location = New System.Drawing.Point(339, 114)
        Me.Panel31.Name = "Panel31"
        Me.Panel31.Size = New System.Drawing.Size(320, 42)
        Me.Panel31.TabIndex = 60
        '
        'ComboBox21
        '
        Me.ComboBox21.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox21.FormattingEnabled = True
        Me.ComboBox21.Location = New System.Drawing.Point(180, 10)
        Me.ComboBox21.Name = "ComboBox21"
        Me.ComboBox21.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox21.TabIndex = 6
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label33.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label33.Location = New System.Drawing.Point(5, 10)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(161, 19)
        Me.Label33.TabIndex = 4
        Me.Label33.Text = "外部連携機器通信"
        '
        'Panel25
        '
        Me.Panel25.Controls.Add(Me.ComboBox15)
        Me.Panel25.Controls.Add(Me.Label27)
        Me.Panel25.Location = New System.Drawing.Point(13, 306)
        Me.Panel25.Name = "Panel25"
        Me.Panel25.Size = New System.Drawing.Size(320, 42)
        Me.Panel25.TabIndex = 57
        '
        'ComboBox15
        '
        Me.ComboBox15.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox15.FormattingEnabled = True
        Me.ComboBox15.Location = New System.Drawing.Point(180, 10)
        Me.ComboBox15.Name = "ComboBox15"
        Me.ComboBox15.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox15.TabIndex = 5
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label27.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label27.Location = New System.Drawing.Point(5, 10)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(135, 19)
        Me.Label27.TabIndex = 4
        Me.Label27.Text = "衝撃感度(駐車)"
        '
        'Panel27
        '
        Me.Panel27.Controls.Add(Me.ComboBox17)
        Me.Panel27.Controls.Add(Me.Label29)
        Me.Panel27.Location = New System.Drawing.Point(13, 402)
        Me.Panel27.Name = "Panel27"
        Me.Panel27.Size = New System.Drawing.Size(320, 42)
        Me.Panel27.TabIndex = 55
        '
        'ComboBox17
        '
        Me.ComboBox17.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox17.FormattingEnabled = True
        Me.ComboBox17.Location = New System.Drawing.Point(180, 10)
        Me.ComboBox17.Name = "ComboBox17"
        Me.ComboBox17.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox17.TabIndex = 6
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label29.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label29.Location = New System.Drawing.Point(5, 10)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(161, 19)
        Me.Label29.TabIndex = 4
        Me.Label29.Text = "乗車時ｷｬﾝｾﾙ時間"
        '
        'Panel24
        '
        Me.Panel24.Controls.Add(Me.RadioButton18)
        Me.Panel24.Controls.Add(Me.RadioButton17)
        Me.Panel24.Controls.Add(Me.Label26)
        Me.Panel24.Location = New System.Drawing.Point(13, 258)
        Me.Panel24.Name = "Panel24"
        Me.Panel24.Size = New System.Drawing.Size(320, 42)
        Me.Panel24.TabIndex = 66
        '
        'RadioButton18
        '
        Me.RadioButton18.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton18.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton18.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton18.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton18.Location = New System.Drawing.Point(238, 10)
        Me.RadioButton18.Name = "RadioButton18"
        Me.RadioButton18.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton18.TabIndex = 6
        Me.RadioButton18.Text = "Off"
        Me.RadioButton18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton18.UseVisualStyleBackColor = True
        '
        'RadioButton17
        '
        Me.RadioButton17.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton17.Checked = True
        Me.RadioButton17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton17.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton17.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton17.Location = New System.Drawing.Point(160, 10)
        Me.RadioButton17.Name = "RadioButton17"
        Me.RadioButton17.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton17.TabIndex = 5
        Me.RadioButton17.TabStop = True
        Me.RadioButton17.Text = "On"
        Me.RadioButton17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton17.UseVisualStyleBackColor = True
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label26.Location = New System.Drawing.Point(5, 10)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(135, 19)
        Me.Label26.TabIndex = 4
        Me.Label26.Text = "音声録音(駐車)"
        '
        'Panel22
        '
        Me.Panel22.Controls.Add(Me.ComboBox13)
        Me.Panel22.Controls.Add(Me.Label24)
        Me.Panel22.Location = New System.Drawing.Point(13, 162)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(320, 42)
        Me.Panel22.TabIndex = 63
        '
        'ComboBox13
        '
        Me.ComboBox13.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox13.FormattingEnabled = True
        Me.ComboBox13.Location = New System.Drawing.Point(180, 10)
        Me.ComboBox13.Name = "ComboBox13"
        Me.ComboBox13.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox13.TabIndex = 6
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label24.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label24.Location = New System.Drawing.Point(5, 10)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(143, 19)
        Me.Label24.TabIndex = 4
        Me.Label24.Text = "画像サイズ(駐車)"
        '
        'Panel23
        '
        Me.Panel23.Controls.Add(Me.ComboBox14)
        Me.Panel23.Controls.Add(Me.Label25)
        Me.Panel23.Location = New System.Drawing.Point(13, 211)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(320, 42)
        Me.Panel23.TabIndex = 58
        '
        'ComboBox14
        '
        Me.ComboBox14.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox14.FormattingEnabled = True
        Me.ComboBox14.Location = New System.Drawing.Point(180, 10)
        Me.ComboBox14.Name = "ComboBox14"
        Me.ComboBox14.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox14.TabIndex = 6
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label25.Location = New System.Drawing.Point(5, 10)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(161, 19)
        Me.Label25.TabIndex = 4
        Me.Label25.Text = "フレームレート(駐車)"
        '
        'Panel19
        '
        Me.Panel19.Controls.Add(Me.ComboBox10)
        Me.Panel19.Controls.Add(Me.Label21)
        Me.Panel19.Location = New System.Drawing.Point(13, 18)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(320, 42)
        Me.Panel19.TabIndex = 54
        '
        'ComboBox10
        '
        Me.ComboBox10.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox10.FormattingEnabled = True
        Me.ComboBox10.Location = New System.Drawing.Point(180, 10)
        Me.ComboBox10.Name = "ComboBox10"
        Me.ComboBox10.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox10.TabIndex = 6
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label21.Location = New System.Drawing.Point(5, 10)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(143, 19)
        Me.Label21.TabIndex = 4
        Me.Label21.Text = "画像サイズ(車内)"
        '
        'Panel20
        '
        Me.Panel20.Controls.Add(Me.ComboBox11)
        Me.Panel20.Controls.Add(Me.Label22)
        Me.Panel20.Location = New System.Drawing.Point(13, 66)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(320, 42)
        Me.Panel20.TabIndex = 53
        '
        'ComboBox11
        '
        Me.ComboBox11.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox11.FormattingEnabled = True
        Me.ComboBox11.Location = New System.Drawing.Point(180, 10)
        Me.ComboBox11.Name = "ComboBox11"
        Me.ComboBox11.Size = New System.Drawing.Size(126, 24)
        Me.ComboBox11.TabIndex = 6
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label22.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label22.Location = New System.Drawing.Point(5, 10)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(161, 19)
        Me.Label22.TabIndex = 4
        Me.Label22.Text = "フレームレート(車内)"
        '
        'btnPage
        '
        Me.btnPage.BackColor = System.Drawing.Color.DimGray
        Me.btnPage.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnPage.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPage.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.btnPage.Location = New System.Drawing.Point(299, 552)
        Me.btnPage.Name = "btnPage"
        Me.btnPage.Size = New System.Drawing.Size(151, 40)
        Me.btnPage.TabIndex = 54
        Me.btnPage.Text = "次の設定へ"
        Me.btnPage.UseVisualStyleBackColor = False
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label23.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label23.Location = New System.Drawing.Point(778, 9)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(92, 13)
        Me.Label23.TabIndex = 55
        Me.Label23.Text = "メインバージョン："
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label37.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label37.Location = New System.Drawing.Point(876, 9)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(38, 13)
        Me.Label37.TabIndex = 56
        Me.Label37.Text = "00.00"
        '
        'FrmConfig_Pr4
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(943, 601)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.btnPage)
        Me.Controls.Add(Me.Panel35)
        Me.Controls.Add(Me.Panel34)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.BtnSetDataClr)
        Me.Controls.Add(Me.BtnSetInit)
        Me.Controls.Add(Me.BtnSetPass)
        Me.Controls.Add(Me.Btn_Close)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmConfig_Pr4"
        Me.Text = "Configuration"
        Me.Panel34.ResumeLayout(False)
        Me.Panel34.PerformLayout()
        Me.Panel18.ResumeLayout(False)
        Me.Panel18.PerformLayout()
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.Panel17.ResumeLayout(False)
        Me.Panel17.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel35.ResumeLayout(False)
        Me.Panel36.ResumeLayout(False)
        Me.Panel36.PerformLayout()
        Me.Panel33.ResumeLayout(False)
        Me.Panel33.PerformLayout()
        Me.Panel32.ResumeLayout(False)
        Me.Panel32.PerformLayout()
        Me.Panel29.ResumeLayout(False)
        Me.Panel29.PerformLayout()
        Me.Panel28.ResumeLayout(False)
        Me.Panel28.PerformLayout()
        Me.Panel30.ResumeLayout(False)
        Me.Panel30.PerformLayout()
        Me.Panel26.ResumeLayout(False)
        Me.Panel26.PerformLayout()
        Me.Panel31.ResumeLayout(False)
        Me.Panel31.PerformLayout()
        Me.Panel25.ResumeLayout(False)
        Me.Panel25.PerformLayout()
        Me.Panel27.ResumeLayout(False)
        Me.Panel27.PerformLayout()
        Me.Panel24.ResumeLayout(False)
        Me.Panel24.PerformLayout()
        Me.Panel22.ResumeLayout(False)
        Me.Panel22.PerformLayout()
        Me.Panel23.ResumeLayout(False)
        Me.Panel23.PerformLayout()
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
