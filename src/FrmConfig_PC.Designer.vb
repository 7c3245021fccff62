<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmConfig_PC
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmConfig_PC))
        Me.Btn_Close = New System.Windows.Forms.Button()
        Me.pnlPCConfig = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblSD_ID = New System.Windows.Forms.Label()
        Me.btn_SaveData = New System.Windows.Forms.Button()
        Me.btnBrowse1 = New System.Windows.Forms.Button()
        Me.txtSavePath = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pnlAviSave = New System.Windows.Forms.Panel()
        Me.btn_SelectAll = New System.Windows.Forms.Button()
        Me.btn_AviOut = New System.Windows.Forms.Button()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.tim_DspRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.Pnl_View = New System.Windows.Forms.Panel()
        Me.tim_MsgRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.pnlPCConfig.SuspendLayout()
        Me.pnlAviSave.SuspendLayout()
        Me.SuspendLayout()
        '
        'Btn_Close
        '
        Me.Btn_Close.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Close.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Close.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_Close.ForeColor = System.Drawing.SystemColors.Control
        Me.Btn_Close.Location = New System.Drawing.Point(740, 12)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(90, 37)
        Me.Btn_Close.TabIndex = 0
        Me.Btn_Close.Text = "閉じる"
        Me.Btn_Close.UseVisualStyleBackColor = False
        '
        'pnlPCConfig
        '
        Me.pnlPCConfig.Controls.Add(Me.Label2)
        Me.pnlPCConfig.Controls.Add(Me.lblSD_ID)
        Me.pnlPCConfig.Controls.Add(Me.btn_SaveData)
        Me.pnlPCConfig.Controls.Add(Me.btnBrowse1)
        Me.pnlPCConfig.Controls.Add(Me.txtSavePath)
        Me.pnlPCConfig.Controls.Add(Me.Label1)
        Me.pnlPCConfig.Location = New System.Drawing.Point(27, 54)
        Me.pnlPCConfig.Name = "pnlPCConfig"
        Me.pnlPCConfig.Size = New System.Drawing.Size(640, 212)
        Me.pnlPCConfig.TabIndex = 24
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.Control
        Me.Label2.Location = New System.Drawing.Point(26, 2)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 16)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "SD名称"
        '
        'lblSD_ID
        '
        Me.lblSD_ID.AutoSize = True
        Me.lblSD_ID.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSD_ID.ForeColor = System.Drawing.SystemColors.Control
        Me.lblSD_ID.Location = New System.Drawing.Point(34, 24)
        Me.lblSD_ID.Name = "lblSD_ID"
        Me.lblSD_ID.Size = New System.Drawing.Size(60, 16)
        Me.lblSD_ID.TabIndex = 17
        Me.lblSD_ID.Text = "SD名称"
        '
        'btn_SaveData
        '
        Me.btn_SaveData.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_SaveData.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn_SaveData.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.btn_SaveData.Location = New System.Drawing.Point(434, 150)
        Me.btn_SaveData.Name = "btn_SaveData"
        Me.btn_SaveData.Size = New System.Drawing.Size(101, 36)
        Me.btn_SaveData.TabIndex = 4
        Me.btn_SaveData.Text = "保存"
        Me.btn_SaveData.UseVisualStyleBackColor = True
        '
        'btnBrowse1
        '
        Me.btnBrowse1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBrowse1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnBrowse1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.btnBrowse1.Location = New System.Drawing.Point(541, 82)
        Me.btnBrowse1.Name = "btnBrowse1"
        Me.btnBrowse1.Size = New System.Drawing.Size(56, 26)
        Me.btnBrowse1.TabIndex = 3
        Me.btnBrowse1.Text = "参照"
        Me.btnBrowse1.UseVisualStyleBackColor = True
        '
        'txtSavePath
        '
        Me.txtSavePath.BackColor = System.Drawing.SystemColors.Control
        Me.txtSavePath.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSavePath.Location = New System.Drawing.Point(29, 82)
        Me.txtSavePath.Multiline = True
        Me.txtSavePath.Name = "txtSavePath"
        Me.txtSavePath.ReadOnly = True
        Me.txtSavePath.Size = New System.Drawing.Size(506, 48)
        Me.txtSavePath.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.Control
        Me.Label1.Location = New System.Drawing.Point(26, 54)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(393, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "SDカードデータ保存（録画データの保存先を指定してください）"
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle.ForeColor = System.Drawing.SystemColors.Control
        Me.lblTitle.Location = New System.Drawing.Point(12, 16)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(79, 21)
        Me.lblTitle.TabIndex = 41
        Me.lblTitle.Text = "PC設定"
        '
        'pnlAviSave
        '
        Me.pnlAviSave.Controls.Add(Me.btn_SelectAll)
        Me.pnlAviSave.Controls.Add(Me.btn_AviOut)
        Me.pnlAviSave.Controls.Add(Me.lblMsg)
        Me.pnlAviSave.Controls.Add(Me.ListView1)
        Me.pnlAviSave.Location = New System.Drawing.Point(18, 327)
        Me.pnlAviSave.Name = "pnlAviSave"
        Me.pnlAviSave.Size = New System.Drawing.Size(826, 186)
        Me.pnlAviSave.TabIndex = 42
        '
        'btn_SelectAll
        '
        Me.btn_SelectAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_SelectAll.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn_SelectAll.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.btn_SelectAll.Location = New System.Drawing.Point(722, 79)
        Me.btn_SelectAll.Name = "btn_SelectAll"
        Me.btn_SelectAll.Size = New System.Drawing.Size(90, 37)
        Me.btn_SelectAll.TabIndex = 1
        Me.btn_SelectAll.Text = "すべて選択"
        Me.btn_SelectAll.UseVisualStyleBackColor = True
        '
        'btn_AviOut
        '
        Me.btn_AviOut.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_AviOut.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn_AviOut.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.btn_AviOut.Location = New System.Drawing.Point(722, 23)
        Me.btn_AviOut.Name = "btn_AviOut"
        Me.btn_AviOut.Size = New System.Drawing.Size(90, 37)
        Me.btn_AviOut.TabIndex = 2
        Me.btn_AviOut.Text = "保存"
        Me.btn_AviOut.UseVisualStyleBackColor = True
        '
        'lblMsg
        '
        Me.lblMsg.AutoSize = True
        Me.lblMsg.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMsg.ForeColor = System.Drawing.SystemColors.Control
        Me.lblMsg.Location = New System.Drawing.Point(19, 9)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(34, 16)
        Me.lblMsg.TabIndex = 18
        Me.lblMsg.Text = "Msg"
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListView1.ForeColor = System.Drawing.SystemColors.Control
        Me.ListView1.Location = New System.Drawing.Point(19, 48)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(698, 123)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'tim_DspRefresh
        '
        '
        'Pnl_View
        '
        Me.Pnl_View.Location = New System.Drawing.Point(708, 121)
        Me.Pnl_View.Name = "Pnl_View"
        Me.Pnl_View.Size = New System.Drawing.Size(160, 90)
        Me.Pnl_View.TabIndex = 44
        '
        'tim_MsgRefresh
        '
        '
        'FrmConfig_PC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(850, 540)
        Me.ControlBox = False
        Me.Controls.Add(Me.Pnl_View)
        Me.Controls.Add(Me.pnlAviSave)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.pnlPCConfig)
        Me.Controls.Add(Me.Btn_Close)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmConfig_PC"
        Me.Text = "Configuration"
        Me.pnlPCConfig.ResumeLayout(False)
        Me.pnlPCConfig.PerformLayout()
        Me.pnlAviSave.ResumeLayout(False)
        Me.pnlAviSave.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Btn_Close As System.Windows.Forms.Button
    Friend WithEvents pnlPCConfig As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSavePath As System.Windows.Forms.TextBox
    Friend WithEvents btn_SaveData As System.Windows.Forms.Button
    Friend WithEvents btnBrowse1 As System.Windows.Forms.Button
    Friend WithEvents pnlAviSave As System.Windows.Forms.Panel
    Friend WithEvents lblSD_ID As System.Windows.Forms.Label
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btn_AviOut As System.Windows.Forms.Button
    Friend WithEvents tim_DspRefresh As Timer
    Friend WithEvents Label2 As Label
    Friend WithEvents Pnl_View As Panel
    Friend WithEvents btn_SelectAll As Button
    Friend WithEvents tim_MsgRefresh As Timer
End Class
