<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainSetting
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.Btn_Start2 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtAPIKey = New System.Windows.Forms.TextBox()
        Me.rdoGMap2 = New System.Windows.Forms.RadioButton()
        Me.rdoGMap1 = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.chkDSSelect3 = New System.Windows.Forms.CheckBox()
        Me.lblCaution = New System.Windows.Forms.Label()
        Me.chkDSSelect2 = New System.Windows.Forms.CheckBox()
        Me.chkDSSelect1 = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Btn_Start1 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.RadioB_GMOff = New System.Windows.Forms.RadioButton()
        Me.RadioB_GMOn = New System.Windows.Forms.RadioButton()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExit.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExit.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.btnExit.Location = New System.Drawing.Point(510, 17)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.btnExit.Size = New System.Drawing.Size(79, 35)
        Me.btnExit.TabIndex = 3
        Me.btnExit.Text = "閉じる"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Btn_Start2)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.txtAPIKey)
        Me.Panel1.Controls.Add(Me.rdoGMap2)
        Me.Panel1.Controls.Add(Me.rdoGMap1)
        Me.Panel1.Location = New System.Drawing.Point(28, 532)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(544, 220)
        Me.Panel1.TabIndex = 4
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.Button1)
        Me.Panel3.Controls.Add(Me.Label5)
        Me.Panel3.Controls.Add(Me.Label6)
        Me.Panel3.Controls.Add(Me.TextBox1)
        Me.Panel3.Controls.Add(Me.RadioButton1)
        Me.Panel3.Controls.Add(Me.RadioButton2)
        Me.Panel3.Location = New System.Drawing.Point(-1, -1)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(544, 220)
        Me.Panel3.TabIndex = 10
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button1.Location = New System.Drawing.Point(351, 156)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(160, 40)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "登　録"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(49, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(90, 16)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "APIキー入力"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(14, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(164, 16)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Google Map表示設定"
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(145, 117)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(382, 23)
        Me.TextBox1.TabIndex = 6
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton1.Location = New System.Drawing.Point(32, 82)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(291, 20)
        Me.RadioButton1.TabIndex = 5
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "APIキーを取得し、Google Mapを表示する"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton2.Location = New System.Drawing.Point(32, 46)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(187, 20)
        Me.RadioButton2.TabIndex = 4
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "Google Mapを表示しない"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'Btn_Start2
        '
        Me.Btn_Start2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_Start2.Location = New System.Drawing.Point(351, 156)
        Me.Btn_Start2.Name = "Btn_Start2"
        Me.Btn_Start2.Size = New System.Drawing.Size(160, 40)
        Me.Btn_Start2.TabIndex = 9
        Me.Btn_Start2.Text = "登　録"
        Me.Btn_Start2.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(49, 120)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "APIキー入力"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(14, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(164, 16)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Google Map表示設定"
        '
        'txtAPIKey
        '
        Me.txtAPIKey.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAPIKey.Location = New System.Drawing.Point(145, 117)
        Me.txtAPIKey.Name = "txtAPIKey"
        Me.txtAPIKey.Size = New System.Drawing.Size(382, 23)
        Me.txtAPIKey.TabIndex = 6
        '
        'rdoGMap2
        '
        Me.rdoGMap2.AutoSize = True
        Me.rdoGMap2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoGMap2.Location = New System.Drawing.Point(32, 82)
        Me.rdoGMap2.Name = "rdoGMap2"
        Me.rdoGMap2.Size = New System.Drawing.Size(291, 20)
        Me.rdoGMap2.TabIndex = 5
        Me.rdoGMap2.TabStop = True
        Me.rdoGMap2.Text = "APIキーを取得し、Google Mapを表示する"
        Me.rdoGMap2.UseVisualStyleBackColor = True
        '
        'rdoGMap1
        '
        Me.rdoGMap1.AutoSize = True
        Me.rdoGMap1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoGMap1.Location = New System.Drawing.Point(32, 46)
        Me.rdoGMap1.Name = "rdoGMap1"
        Me.rdoGMap1.Size = New System.Drawing.Size(187, 20)
        Me.rdoGMap1.TabIndex = 4
        Me.rdoGMap1.TabStop = True
        Me.rdoGMap1.Text = "Google Mapを表示しない"
        Me.rdoGMap1.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.chkDSSelect3)
        Me.Panel2.Controls.Add(Me.lblCaution)
        Me.Panel2.Controls.Add(Me.chkDSSelect2)
        Me.Panel2.Controls.Add(Me.chkDSSelect1)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.Btn_Start1)
        Me.Panel2.Location = New System.Drawing.Point(28, 239)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(544, 228)
        Me.Panel2.TabIndex = 5
        '
        'chkDSSelect3
        '
        Me.chkDSSelect3.AutoSize = True
        Me.chkDSSelect3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkDSSelect3.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.chkDSSelect3.Location = New System.Drawing.Point(32, 126)
        Me.chkDSSelect3.Name = "chkDSSelect3"
        Me.chkDSSelect3.Size = New System.Drawing.Size(419, 20)
        Me.chkDSSelect3.TabIndex = 12
        Me.chkDSSelect3.Text = "駐車録画時の 車外または、車内カメラ の映像が再生できない"
        Me.chkDSSelect3.UseVisualStyleBackColor = True
        '
        'lblCaution
        '
        Me.lblCaution.AutoSize = True
        Me.lblCaution.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCaution.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblCaution.Location = New System.Drawing.Point(12, 175)
        Me.lblCaution.Name = "lblCaution"
        Me.lblCaution.Size = New System.Drawing.Size(317, 19)
        Me.lblCaution.TabIndex = 11
        Me.lblCaution.Text = "ffdshowがインストールされていません。"
        '
        'chkDSSelect2
        '
        Me.chkDSSelect2.AutoSize = True
        Me.chkDSSelect2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkDSSelect2.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.chkDSSelect2.Location = New System.Drawing.Point(32, 91)
        Me.chkDSSelect2.Name = "chkDSSelect2"
        Me.chkDSSelect2.Size = New System.Drawing.Size(337, 20)
        Me.chkDSSelect2.TabIndex = 10
        Me.chkDSSelect2.Text = "運転録画時の 車内カメラ の映像が再生できない"
        Me.chkDSSelect2.UseVisualStyleBackColor = True
        '
        'chkDSSelect1
        '
        Me.chkDSSelect1.AutoSize = True
        Me.chkDSSelect1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkDSSelect1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.chkDSSelect1.Location = New System.Drawing.Point(32, 55)
        Me.chkDSSelect1.Name = "chkDSSelect1"
        Me.chkDSSelect1.Size = New System.Drawing.Size(337, 20)
        Me.chkDSSelect1.TabIndex = 9
        Me.chkDSSelect1.Text = "運転録画時の 車外カメラ の映像が再生できない"
        Me.chkDSSelect1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label2.Location = New System.Drawing.Point(13, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(418, 16)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "ffdshowをインストールしても正常に動画が再生されない場合"
        '
        'Btn_Start1
        '
        Me.Btn_Start1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Start1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_Start1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Btn_Start1.Location = New System.Drawing.Point(351, 165)
        Me.Btn_Start1.Name = "Btn_Start1"
        Me.Btn_Start1.Size = New System.Drawing.Size(160, 40)
        Me.Btn_Start1.TabIndex = 2
        Me.Btn_Start1.Text = "実　行"
        Me.Btn_Start1.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label4.Location = New System.Drawing.Point(24, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(90, 19)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "PC設定　"
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.btnSave)
        Me.Panel4.Controls.Add(Me.Label8)
        Me.Panel4.Controls.Add(Me.RadioB_GMOff)
        Me.Panel4.Controls.Add(Me.RadioB_GMOn)
        Me.Panel4.Location = New System.Drawing.Point(28, 58)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(544, 175)
        Me.Panel4.TabIndex = 7
        '
        'btnSave
        '
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.btnSave.Location = New System.Drawing.Point(351, 112)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(160, 40)
        Me.btnSave.TabIndex = 9
        Me.btnSave.Text = "登　録"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label8.Location = New System.Drawing.Point(14, 10)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(164, 16)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Google Map表示設定"
        '
        'RadioB_GMOff
        '
        Me.RadioB_GMOff.AutoSize = True
        Me.RadioB_GMOff.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioB_GMOff.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.RadioB_GMOff.Location = New System.Drawing.Point(32, 82)
        Me.RadioB_GMOff.Name = "RadioB_GMOff"
        Me.RadioB_GMOff.Size = New System.Drawing.Size(187, 20)
        Me.RadioB_GMOff.TabIndex = 5
        Me.RadioB_GMOff.TabStop = True
        Me.RadioB_GMOff.Text = "Google Mapを表示しない"
        Me.RadioB_GMOff.UseVisualStyleBackColor = True
        '
        'RadioB_GMOn
        '
        Me.RadioB_GMOn.AutoSize = True
        Me.RadioB_GMOn.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioB_GMOn.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.RadioB_GMOn.Location = New System.Drawing.Point(32, 46)
        Me.RadioB_GMOn.Name = "RadioB_GMOn"
        Me.RadioB_GMOn.Size = New System.Drawing.Size(174, 20)
        Me.RadioB_GMOn.TabIndex = 4
        Me.RadioB_GMOn.TabStop = True
        Me.RadioB_GMOn.Text = "Google Mapを表示する"
        Me.RadioB_GMOn.UseVisualStyleBackColor = True
        '
        'frmMainSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(616, 491)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMainSetting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnExit As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Btn_Start1 As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents txtAPIKey As TextBox
    Friend WithEvents rdoGMap2 As RadioButton
    Friend WithEvents rdoGMap1 As RadioButton
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Btn_Start2 As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents chkDSSelect2 As CheckBox
    Friend WithEvents chkDSSelect1 As CheckBox
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Button1 As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents Panel4 As Panel
    Friend WithEvents btnSave As Button
    Friend WithEvents Label8 As Label
    Friend WithEvents RadioB_GMOff As RadioButton
    Friend WithEvents RadioB_GMOn As RadioButton
    Friend WithEvents lblCaution As Label
    Friend WithEvents chkDSSelect3 As CheckBox
End Class
