Partial Class Frm_Main
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Main))
        Me.Panel_Control = New System.Windows.Forms.Panel()
        Me.Btn_Setting = New System.Windows.Forms.Button()
        Me.ImgList_View = New System.Windows.Forms.ImageList(Me.components)
        Me.Btn_Swap = New System.Windows.Forms.Button()
        Me.Btn_BSlw = New System.Windows.Forms.Button()
        Me.Btn_FSlw = New System.Windows.Forms.Button()
        Me.Btn_MkJpg = New System.Windows.Forms.Button()
        Me.BtnMkData = New System.Windows.Forms.Button()
        Me.Btn_Back = New System.Windows.Forms.Button()
        Me.Btn_Fore = New System.Windows.Forms.Button()
        Me.Btn_Menu = New System.Windows.Forms.Button()
        Me.TBar_Position = New System.Windows.Forms.TrackBar()
        Me.Btn_ReStart = New System.Windows.Forms.Button()
        Me.Btn_Play = New System.Windows.Forms.Button()
        Me.Pnl_View = New System.Windows.Forms.Panel()
        Me.LblSDCard = New System.Windows.Forms.Label()
        Me.PicWait = New System.Windows.Forms.PictureBox()
        Me.Pnl_Menu = New System.Windows.Forms.Panel()
        Me.RadioButton8 = New System.Windows.Forms.RadioButton()
        Me.RadioButton7 = New System.Windows.Forms.RadioButton()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.LblArrow2 = New System.Windows.Forms.Label()
        Me.LblArrow1 = New System.Windows.Forms.Label()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PictureBox12 = New System.Windows.Forms.PictureBox()
        Me.PictureBox11 = New System.Windows.Forms.PictureBox()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.VScrBar = New System.Windows.Forms.VScrollBar()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Timer_View = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_Status = New System.Windows.Forms.Timer(Me.components)
        Me.BgWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.PicGraph = New System.Windows.Forms.PictureBox()
        Me.PnlDsp = New System.Windows.Forms.Panel()
        Me.PicGps = New System.Windows.Forms.PictureBox()
        Me.lblRecMode = New System.Windows.Forms.Label()
        Me.lblRecMode2_2 = New System.Windows.Forms.Label()
        Me.PicLev_X = New System.Windows.Forms.PictureBox()
        Me.lblRecMode2_1 = New System.Windows.Forms.Label()
        Me.PicLev_Z = New System.Windows.Forms.PictureBox()
        Me.PicLev_Y = New System.Windows.Forms.PictureBox()
        Me.PicSpeak = New System.Windows.Forms.PictureBox()
        Me.LblDsp = New System.Windows.Forms.Label()
        Me.SBLbl_Position = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SBLbl_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip_View = New System.Windows.Forms.StatusStrip()
        Me.SBLbl_DataSave = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PicGmpClose = New System.Windows.Forms.PictureBox()
        Me.Pnl_View2 = New System.Windows.Forms.Panel()
        Me.PnlDspMt = New System.Windows.Forms.Panel()
        Me.PicDSM = New System.Windows.Forms.PictureBox()
        Me.LblDspSpd = New System.Windows.Forms.Label()
        Me.PicSpeed = New System.Windows.Forms.PictureBox()
        Me.PicRev = New System.Windows.Forms.PictureBox()
        Me.PicExtIn = New System.Windows.Forms.PictureBox()
        Me.LblDspInfo = New System.Windows.Forms.Label()
        Me.PicWinkR = New System.Windows.Forms.PictureBox()
        Me.PicWinkL = New System.Windows.Forms.PictureBox()
        Me.PicBrk = New System.Windows.Forms.PictureBox()
        Me.lblDsp_ido = New System.Windows.Forms.Label()
        Me.ckbALL = New System.Windows.Forms.CheckBox()
        Me.ckb_wakimi = New System.Windows.Forms.CheckBox()
        Me.ckb_tancho = New System.Windows.Forms.CheckBox()
        Me.ckb_tabako = New System.Windows.Forms.CheckBox()
        Me.ckb_denwa = New System.Windows.Forms.CheckBox()
        Me.ckb_miken = New System.Windows.Forms.CheckBox()
        Me.ckb_heigan = New System.Windows.Forms.CheckBox()
        Me.ckb_akubi = New System.Windows.Forms.CheckBox()
        Me.PicGraphIcon = New System.Windows.Forms.PictureBox()
        Me.Timer_Draw = New System.Windows.Forms.Timer(Me.components)
        Me.lbl_loadtext = New System.Windows.Forms.Label()
        Me.Pnl_loading = New System.Windows.Forms.Panel()
        Me.Pnl_Hide = New System.Windows.Forms.Panel()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.WebView21 = New Microsoft.Web.WebView2.WinForms.WebView2()
        Me.Panel_Control.SuspendLayout()
        CType(Me.TBar_Position, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pnl_View.SuspendLayout()
        CType(Me.PicWait, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pnl_Menu.SuspendLayout()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicGraph, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlDsp.SuspendLayout()
        CType(Me.PicGps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicLev_X, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicLev_Z, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicLev_Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicSpeak, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip_View.SuspendLayout()
        CType(Me.PicGmpClose, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlDspMt.SuspendLayout()
        CType(Me.PicDSM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicRev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicExtIn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicWinkR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicWinkL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicBrk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicGraphIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pnl_loading.SuspendLayout()
        CType(Me.WebView21, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel_Control
        '
        Me.Panel_Control.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Panel_Control.Controls.Add(Me.Btn_Setting)
        Me.Panel_Control.Controls.Add(Me.Btn_Swap)
        Me.Panel_Control.Controls.Add(Me.Btn_BSlw)
        Me.Panel_Control.Controls.Add(Me.Btn_FSlw)
        Me.Panel_Control.Controls.Add(Me.Btn_MkJpg)
        Me.Panel_Control.Controls.Add(Me.BtnMkData)
        Me.Panel_Control.Controls.Add(Me.Btn_Back)
        Me.Panel_Control.Controls.Add(Me.Btn_Fore)
        Me.Panel_Control.Controls.Add(Me.Btn_Menu)
        Me.Panel_Control.Controls.Add(Me.TBar_Position)
        Me.Panel_Control.Controls.Add(Me.Btn_ReStart)
        Me.Panel_Control.Controls.Add(Me.Btn_Play)
        Me.Panel_Control.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_Control.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Panel_Control.Location = New System.Drawing.Point(0, 694)
        Me.Panel_Control.Name = "Panel_Control"
        Me.Panel_Control.Size = New System.Drawing.Size(1000, 33)
        Me.Panel_Control.TabIndex = 6
        '
        'Btn_Setting
        '
        Me.Btn_Setting.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Setting.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Setting.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Setting.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Setting.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Setting.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_Setting.ForeColor = System.Drawing.Color.LightGray
        Me.Btn_Setting.ImageKey = "setting.png"
        Me.Btn_Setting.ImageList = Me.ImgList_View
        Me.Btn_Setting.Location = New System.Drawing.Point(938, 0)
        Me.Btn_Setting.Name = "Btn_Setting"
        Me.Btn_Setting.Size = New System.Drawing.Size(38, 33)
        Me.Btn_Setting.TabIndex = 11
        Me.Btn_Setting.TabStop = False
        Me.Btn_Setting.UseVisualStyleBackColor = False
        '
        'ImgList_View
        '
        Me.ImgList_View.ImageStream = CType(resources.GetObject("ImgList_View.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgList_View.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImgList_View.Images.SetKeyName(0, "Play.png")
        Me.ImgList_View.Images.SetKeyName(1, "Pause.png")
        Me.ImgList_View.Images.SetKeyName(2, "Fore.png")
        Me.ImgList_View.Images.SetKeyName(3, "Back.png")
        Me.ImgList_View.Images.SetKeyName(4, "Menu.png")
        Me.ImgList_View.Images.SetKeyName(5, "AVIOut.png")
        Me.ImgList_View.Images.SetKeyName(6, "JPGOut.png")
        Me.ImgList_View.Images.SetKeyName(7, "Home.png")
        Me.ImgList_View.Images.SetKeyName(8, "FwSlow.png")
        Me.ImgList_View.Images.SetKeyName(9, "BkSlow.png")
        Me.ImgList_View.Images.SetKeyName(10, "ReStart.png")
        Me.ImgList_View.Images.SetKeyName(11, "ForeGray.png")
        Me.ImgList_View.Images.SetKeyName(12, "BackGray.png")
        Me.ImgList_View.Images.SetKeyName(13, "FwSlowGray.png")
        Me.ImgList_View.Images.SetKeyName(14, "BkSlow30.png")
        Me.ImgList_View.Images.SetKeyName(15, "ReStartGray.png")
        Me.ImgList_View.Images.SetKeyName(16, "CSVOutGray.png")
        Me.ImgList_View.Images.SetKeyName(17, "PlayGray.png")
        Me.ImgList_View.Images.SetKeyName(18, "Pause30.png")
        Me.ImgList_View.Images.SetKeyName(19, "MenuGray.png")
        Me.ImgList_View.Images.SetKeyName(20, "JPGOutGray.png")
        Me.ImgList_View.Images.SetKeyName(21, "dsp_swap.png")
        Me.ImgList_View.Images.SetKeyName(22, "dsp_swap_gy.png")
        Me.ImgList_View.Images.SetKeyName(23, "fw_fast.png")
        Me.ImgList_View.Images.SetKeyName(24, "fw_fast_gy.png")
        Me.ImgList_View.Images.SetKeyName(25, "AVIOutGray.png")
        Me.ImgList_View.Images.SetKeyName(26, "setting.png")
        Me.ImgList_View.Images.SetKeyName(27, "setting_gy.png")
        Me.ImgList_View.Images.SetKeyName(28, "CSVOut.png")
        '
        'Btn_Swap
        '
        Me.Btn_Swap.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Swap.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Swap.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Swap.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Swap.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Swap.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_Swap.ForeColor = System.Drawing.Color.LightGray
        Me.Btn_Swap.ImageKey = "dsp_swap.png"
        Me.Btn_Swap.ImageList = Me.ImgList_View
        Me.Btn_Swap.Location = New System.Drawing.Point(900, 0)
        Me.Btn_Swap.Name = "Btn_Swap"
        Me.Btn_Swap.Size = New System.Drawing.Size(38, 33)
        Me.Btn_Swap.TabIndex = 9
        Me.Btn_Swap.TabStop = False
        Me.Btn_Swap.UseVisualStyleBackColor = False
        '
        'Btn_BSlw
        '
        Me.Btn_BSlw.BackColor = System.Drawing.Color.Transparent
        Me.Btn_BSlw.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_BSlw.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_BSlw.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_BSlw.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_BSlw.ImageKey = "fw_fast.png"
        Me.Btn_BSlw.ImageList = Me.ImgList_View
        Me.Btn_BSlw.Location = New System.Drawing.Point(157, 0)
        Me.Btn_BSlw.Name = "Btn_BSlw"
        Me.Btn_BSlw.Size = New System.Drawing.Size(38, 33)
        Me.Btn_BSlw.TabIndex = 3
        Me.Btn_BSlw.TabStop = False
        Me.Btn_BSlw.UseVisualStyleBackColor = False
        '
        'Btn_FSlw
        '
        Me.Btn_FSlw.BackColor = System.Drawing.Color.Transparent
        Me.Btn_FSlw.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_FSlw.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_FSlw.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_FSlw.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_FSlw.ImageKey = "FwSlow.png"
        Me.Btn_FSlw.ImageList = Me.ImgList_View
        Me.Btn_FSlw.Location = New System.Drawing.Point(119, 0)
        Me.Btn_FSlw.Name = "Btn_FSlw"
        Me.Btn_FSlw.Size = New System.Drawing.Size(38, 33)
        Me.Btn_FSlw.TabIndex = 4
        Me.Btn_FSlw.TabStop = False
        Me.Btn_FSlw.UseVisualStyleBackColor = False
        '
        'Btn_MkJpg
        '
        Me.Btn_MkJpg.BackColor = System.Drawing.Color.Transparent
        Me.Btn_MkJpg.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_MkJpg.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_MkJpg.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_MkJpg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_MkJpg.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_MkJpg.ForeColor = System.Drawing.SystemColors.Control
        Me.Btn_MkJpg.ImageKey = "JPGOut.png"
        Me.Btn_MkJpg.ImageList = Me.ImgList_View
        Me.Btn_MkJpg.Location = New System.Drawing.Point(271, 0)
        Me.Btn_MkJpg.Name = "Btn_MkJpg"
        Me.Btn_MkJpg.Size = New System.Drawing.Size(38, 33)
        Me.Btn_MkJpg.TabIndex = 7
        Me.Btn_MkJpg.TabStop = False
        Me.Btn_MkJpg.UseVisualStyleBackColor = False
        '
        'BtnMkData
        '
        Me.BtnMkData.BackColor = System.Drawing.Color.Transparent
        Me.BtnMkData.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.BtnMkData.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.BtnMkData.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.BtnMkData.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnMkData.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnMkData.ForeColor = System.Drawing.SystemColors.Control
        Me.BtnMkData.ImageKey = "AVIOut.png"
        Me.BtnMkData.ImageList = Me.ImgList_View
        Me.BtnMkData.Location = New System.Drawing.Point(309, 0)
        Me.BtnMkData.Name = "BtnMkData"
        Me.BtnMkData.Size = New System.Drawing.Size(38, 33)
        Me.BtnMkData.TabIndex = 8
        Me.BtnMkData.TabStop = False
        Me.BtnMkData.UseVisualStyleBackColor = False
        '
        'Btn_Back
        '
        Me.Btn_Back.BackColor = System.Drawing.Color.Transparent
        Me.Btn_Back.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Back.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Back.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Back.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Back.ImageKey = "Back.png"
        Me.Btn_Back.ImageList = Me.ImgList_View
        Me.Btn_Back.Location = New System.Drawing.Point(43, 0)
        Me.Btn_Back.Name = "Btn_Back"
        Me.Btn_Back.Size = New System.Drawing.Size(38, 33)
        Me.Btn_Back.TabIndex = 2
        Me.Btn_Back.TabStop = False
        Me.Btn_Back.UseVisualStyleBackColor = False
        '
        'Btn_Fore
        '
        Me.Btn_Fore.BackColor = System.Drawing.Color.Transparent
        Me.Btn_Fore.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Fore.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Fore.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Fore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Fore.ImageKey = "Fore.png"
        Me.Btn_Fore.ImageList = Me.ImgList_View
        Me.Btn_Fore.Location = New System.Drawing.Point(195, 0)
        Me.Btn_Fore.Name = "Btn_Fore"
        Me.Btn_Fore.Size = New System.Drawing.Size(38, 33)
        Me.Btn_Fore.TabIndex = 5
        Me.Btn_Fore.TabStop = False
        Me.Btn_Fore.UseVisualStyleBackColor = False
        '
        'Btn_Menu
        '
        Me.Btn_Menu.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Menu.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Menu.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Menu.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Menu.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Menu.ImageKey = "Menu.png"
        Me.Btn_Menu.ImageList = Me.ImgList_View
        Me.Btn_Menu.Location = New System.Drawing.Point(233, 0)
        Me.Btn_Menu.Name = "Btn_Menu"
        Me.Btn_Menu.Size = New System.Drawing.Size(38, 33)
        Me.Btn_Menu.TabIndex = 6
        Me.Btn_Menu.TabStop = False
        Me.Btn_Menu.UseVisualStyleBackColor = False
        '
        'TBar_Position
        '
        Me.TBar_Position.Location = New System.Drawing.Point(354, 0)
        Me.TBar_Position.Maximum = 0
        Me.TBar_Position.Name = "TBar_Position"
        Me.TBar_Position.Size = New System.Drawing.Size(542, 45)
        Me.TBar_Position.SmallChange = 0
        Me.TBar_Position.TabIndex = 10
        Me.TBar_Position.TabStop = False
        Me.TBar_Position.TickFrequency = 0
        Me.TBar_Position.TickStyle = System.Windows.Forms.TickStyle.Both
        '
        'Btn_ReStart
        '
        Me.Btn_ReStart.BackColor = System.Drawing.Color.Transparent
        Me.Btn_ReStart.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_ReStart.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_ReStart.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_ReStart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_ReStart.ImageKey = "ReStart.png"
        Me.Btn_ReStart.ImageList = Me.ImgList_View
        Me.Btn_ReStart.Location = New System.Drawing.Point(5, 0)
        Me.Btn_ReStart.Name = "Btn_ReStart"
        Me.Btn_ReStart.Size = New System.Drawing.Size(38, 33)
        Me.Btn_ReStart.TabIndex = 1
        Me.Btn_ReStart.TabStop = False
        Me.Btn_ReStart.UseVisualStyleBackColor = False
        '
        'Btn_Play
        '
        Me.Btn_Play.BackColor = System.Drawing.Color.Transparent
        Me.Btn_Play.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Play.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Play.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Btn_Play.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Play.ImageKey = "Play.png"
        Me.Btn_Play.ImageList = Me.ImgList_View
        Me.Btn_Play.Location = New System.Drawing.Point(81, 0)
        Me.Btn_Play.Name = "Btn_Play"
        Me.Btn_Play.Size = New System.Drawing.Size(38, 33)
        Me.Btn_Play.TabIndex = 0
        Me.Btn_Play.TabStop = False
        Me.Btn_Play.UseVisualStyleBackColor = False
        '
        'Pnl_View
        '
        Me.Pnl_View.BackColor = System.Drawing.Color.Black
        Me.Pnl_View.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pnl_View.Controls.Add(Me.LblSDCard)
        Me.Pnl_View.Controls.Add(Me.PicWait)
        Me.Pnl_View.Controls.Add(Me.Pnl_Menu)
        Me.Pnl_View.Location = New System.Drawing.Point(0, 0)
        Me.Pnl_View.Margin = New System.Windows.Forms.Padding(0)
        Me.Pnl_View.Name = "Pnl_View"
        Me.Pnl_View.Size = New System.Drawing.Size(704, 428)
        Me.Pnl_View.TabIndex = 7
        '
        'LblSDCard
        '
        Me.LblSDCard.AutoSize = True
        Me.LblSDCard.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblSDCard.ForeColor = System.Drawing.SystemColors.Control
        Me.LblSDCard.Location = New System.Drawing.Point(24, 0)
        Me.LblSDCard.Name = "LblSDCard"
        Me.LblSDCard.Size = New System.Drawing.Size(44, 12)
        Me.LblSDCard.TabIndex = 11
        Me.LblSDCard.Text = "SD名称"
        '
        'PicWait
        '
        Me.PicWait.BackColor = System.Drawing.Color.Transparent
        Me.PicWait.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PicWait.Image = CType(resources.GetObject("PicWait.Image"), System.Drawing.Image)
        Me.PicWait.Location = New System.Drawing.Point(320, 210)
        Me.PicWait.Name = "PicWait"
        Me.PicWait.Size = New System.Drawing.Size(182, 82)
        Me.PicWait.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PicWait.TabIndex = 10
        Me.PicWait.TabStop = False
        '
        'Pnl_Menu
        '
        Me.Pnl_Menu.AutoScroll = True
        Me.Pnl_Menu.BackColor = System.Drawing.Color.Black
        Me.Pnl_Menu.Controls.Add(Me.RadioButton8)
        Me.Pnl_Menu.Controls.Add(Me.RadioButton7)
        Me.Pnl_Menu.Controls.Add(Me.Label24)
        Me.Pnl_Menu.Controls.Add(Me.Label23)
        Me.Pnl_Menu.Controls.Add(Me.Label22)
        Me.Pnl_Menu.Controls.Add(Me.Label21)
        Me.Pnl_Menu.Controls.Add(Me.Label20)
        Me.Pnl_Menu.Controls.Add(Me.Label19)
        Me.Pnl_Menu.Controls.Add(Me.CheckBox6)
        Me.Pnl_Menu.Controls.Add(Me.CheckBox5)
        Me.Pnl_Menu.Controls.Add(Me.CheckBox4)
        Me.Pnl_Menu.Controls.Add(Me.CheckBox3)
        Me.Pnl_Menu.Controls.Add(Me.CheckBox2)
        Me.Pnl_Menu.Controls.Add(Me.CheckBox1)
        Me.Pnl_Menu.Controls.Add(Me.LblArrow2)
        Me.Pnl_Menu.Controls.Add(Me.LblArrow1)
        Me.Pnl_Menu.Controls.Add(Me.RadioButton6)
        Me.Pnl_Menu.Controls.Add(Me.RadioButton5)
        Me.Pnl_Menu.Controls.Add(Me.Label18)
        Me.Pnl_Menu.Controls.Add(Me.Label17)
        Me.Pnl_Menu.Controls.Add(Me.Label16)
        Me.Pnl_Menu.Controls.Add(Me.Label15)
        Me.Pnl_Menu.Controls.Add(Me.Label14)
        Me.Pnl_Menu.Controls.Add(Me.Label13)
        Me.Pnl_Menu.Controls.Add(Me.PictureBox12)
        Me.Pnl_Menu.Controls.Add(Me.PictureBox11)
        Me.Pnl_Menu.Controls.Add(Me.PictureBox10)
        Me.Pnl_Menu.Controls.Add(Me.PictureBox9)
        Me.Pnl_Menu.Controls.Add(Me.PictureBox8)
        Me.Pnl_Menu.Controls.Add(Me.PictureBox7)
        Me.Pnl_Menu.Controls.Add(Me.Label12)
        Me.Pnl_Menu.Controls.Add(Me.Label11)
        Me.Pnl_Menu.Controls.Add(Me.Label10)
        Me.Pnl_Menu.Controls.Add(Me.Label9)
        Me.Pnl_Menu.Controls.Add(Me.Label8)
        Me.Pnl_Menu.Controls.Add(Me.Label7)
        Me.Pnl_Menu.Controls.Add(Me.RadioButton4)
        Me.Pnl_Menu.Controls.Add(Me.VScrBar)
        Me.Pnl_Menu.Controls.Add(Me.RadioButton3)
        Me.Pnl_Menu.Controls.Add(Me.RadioButton2)
        Me.Pnl_Menu.Controls.Add(Me.RadioButton1)
        Me.Pnl_Menu.Controls.Add(Me.Label6)
        Me.Pnl_Menu.Controls.Add(Me.Label5)
        Me.Pnl_Menu.Controls.Add(Me.Label4)
        Me.Pnl_Menu.Controls.Add(Me.PictureBox6)
        Me.Pnl_Menu.Controls.Add(Me.PictureBox5)
        Me.Pnl_Menu.Controls.Add(Me.PictureBox4)
        Me.Pnl_Menu.Controls.Add(Me.Label3)
        Me.Pnl_Menu.Controls.Add(Me.PictureBox3)
        Me.Pnl_Menu.Controls.Add(Me.Label2)
        Me.Pnl_Menu.Controls.Add(Me.Label1)
        Me.Pnl_Menu.Controls.Add(Me.PictureBox2)
        Me.Pnl_Menu.Controls.Add(Me.PictureBox1)
        Me.Pnl_Menu.Location = New System.Drawing.Point(5, 14)
        Me.Pnl_Menu.Name = "Pnl_Menu"
        Me.Pnl_Menu.Size = New System.Drawing.Size(696, 470)
        Me.Pnl_Menu.TabIndex = 8
        '
        'RadioButton8
        '
        Me.RadioButton8.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton8.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadioButton8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton8.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton8.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton8.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.RadioButton8.Location = New System.Drawing.Point(598, 3)
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.Size = New System.Drawing.Size(82, 22)
        Me.RadioButton8.TabIndex = 47
        Me.RadioButton8.TabStop = True
        Me.RadioButton8.Text = "駐車衝撃"
        Me.RadioButton8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton8.UseVisualStyleBackColor = False
        '
        'RadioButton7
        '
        Me.RadioButton7.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton7.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadioButton7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton7.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton7.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton7.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.RadioButton7.Location = New System.Drawing.Point(514, 3)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.Size = New System.Drawing.Size(82, 22)
        Me.RadioButton7.TabIndex = 46
        Me.RadioButton7.TabStop = True
        Me.RadioButton7.Text = "駐車常時"
        Me.RadioButton7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton7.UseVisualStyleBackColor = False
        '
        'Label24
        '
        Me.Label24.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label24.ForeColor = System.Drawing.SystemColors.Control
        Me.Label24.Location = New System.Drawing.Point(457, 365)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(208, 13)
        Me.Label24.TabIndex = 45
        Me.Label24.Text = "12345678901234567890123456789012"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label23
        '
        Me.Label23.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label23.ForeColor = System.Drawing.SystemColors.Control
        Me.Label23.Location = New System.Drawing.Point(243, 365)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(208, 13)
        Me.Label23.TabIndex = 44
        Me.Label23.Text = "12345678901234567890123456789012"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label22.ForeColor = System.Drawing.SystemColors.Control
        Me.Label22.Location = New System.Drawing.Point(29, 365)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(208, 13)
        Me.Label22.TabIndex = 43
        Me.Label22.Text = "12345678901234567890123456789012"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.Control
        Me.Label21.Location = New System.Drawing.Point(457, 176)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(208, 13)
        Me.Label21.TabIndex = 42
        Me.Label21.Text = "12345678901234567890123456789012"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label20.ForeColor = System.Drawing.SystemColors.Control
        Me.Label20.Location = New System.Drawing.Point(243, 176)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(208, 13)
        Me.Label20.TabIndex = 41
        Me.Label20.Text = "12345678901234567890123456789012"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label19.ForeColor = System.Drawing.SystemColors.Control
        Me.Label19.Location = New System.Drawing.Point(29, 176)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(208, 13)
        Me.Label19.TabIndex = 40
        Me.Label19.Text = "12345678901234567890123456789012"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Location = New System.Drawing.Point(458, 381)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox6.TabIndex = 39
        Me.CheckBox6.TabStop = False
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(244, 381)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox5.TabIndex = 38
        Me.CheckBox5.TabStop = False
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(30, 381)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox4.TabIndex = 37
        Me.CheckBox4.TabStop = False
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(458, 192)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox3.TabIndex = 36
        Me.CheckBox3.TabStop = False
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(244, 192)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox2.TabIndex = 35
        Me.CheckBox2.TabStop = False
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.FlatAppearance.CheckedBackColor = System.Drawing.Color.White
        Me.CheckBox1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.CheckBox1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox1.Location = New System.Drawing.Point(30, 192)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox1.TabIndex = 34
        Me.CheckBox1.TabStop = False
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'LblArrow2
        '
        Me.LblArrow2.AutoSize = True
        Me.LblArrow2.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblArrow2.ForeColor = System.Drawing.SystemColors.Control
        Me.LblArrow2.Location = New System.Drawing.Point(10, 208)
        Me.LblArrow2.Name = "LblArrow2"
        Me.LblArrow2.Size = New System.Drawing.Size(16, 11)
        Me.LblArrow2.TabIndex = 33
        Me.LblArrow2.Text = "▲"
        '
        'LblArrow1
        '
        Me.LblArrow1.AutoSize = True
        Me.LblArrow1.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblArrow1.ForeColor = System.Drawing.SystemColors.Control
        Me.LblArrow1.Location = New System.Drawing.Point(10, 194)
        Me.LblArrow1.Name = "LblArrow1"
        Me.LblArrow1.Size = New System.Drawing.Size(16, 11)
        Me.LblArrow1.TabIndex = 32
        Me.LblArrow1.Text = "▲"
        '
        'RadioButton6
        '
        Me.RadioButton6.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton6.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadioButton6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton6.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton6.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton6.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.RadioButton6.Location = New System.Drawing.Point(430, 3)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(82, 22)
        Me.RadioButton6.TabIndex = 5
        Me.RadioButton6.TabStop = True
        Me.RadioButton6.Text = "PC設定"
        Me.RadioButton6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton6.UseVisualStyleBackColor = False
        '
        'RadioButton5
        '
        Me.RadioButton5.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton5.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadioButton5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton5.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton5.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.RadioButton5.Location = New System.Drawing.Point(346, 3)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(82, 22)
        Me.RadioButton5.TabIndex = 4
        Me.RadioButton5.TabStop = True
        Me.RadioButton5.Text = "本体設定"
        Me.RadioButton5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton5.UseVisualStyleBackColor = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.Control
        Me.Label18.Location = New System.Drawing.Point(558, 395)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(0, 13)
        Me.Label18.TabIndex = 31
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.Control
        Me.Label17.Location = New System.Drawing.Point(344, 395)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(0, 13)
        Me.Label17.TabIndex = 30
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.Control
        Me.Label16.Location = New System.Drawing.Point(130, 395)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(0, 13)
        Me.Label16.TabIndex = 29
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.Control
        Me.Label15.Location = New System.Drawing.Point(558, 206)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(0, 13)
        Me.Label15.TabIndex = 28
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.Control
        Me.Label14.Location = New System.Drawing.Point(344, 206)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(0, 13)
        Me.Label14.TabIndex = 27
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.Control
        Me.Label13.Location = New System.Drawing.Point(130, 206)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(0, 13)
        Me.Label13.TabIndex = 26
        '
        'PictureBox12
        '
        Me.PictureBox12.Image = Global.PRO4View.My.Resources.Resources.caution
        Me.PictureBox12.Location = New System.Drawing.Point(642, 381)
        Me.PictureBox12.Name = "PictureBox12"
        Me.PictureBox12.Size = New System.Drawing.Size(17, 17)
        Me.PictureBox12.TabIndex = 25
        Me.PictureBox12.TabStop = False
        '
        'PictureBox11
        '
        Me.PictureBox11.Image = Global.PRO4View.My.Resources.Resources.caution
        Me.PictureBox11.Location = New System.Drawing.Point(428, 381)
        Me.PictureBox11.Name = "PictureBox11"
        Me.PictureBox11.Size = New System.Drawing.Size(17, 17)
        Me.PictureBox11.TabIndex = 24
        Me.PictureBox11.TabStop = False
        '
        'PictureBox10
        '
        Me.PictureBox10.Image = Global.PRO4View.My.Resources.Resources.caution
        Me.PictureBox10.Location = New System.Drawing.Point(214, 381)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(17, 17)
        Me.PictureBox10.TabIndex = 23
        Me.PictureBox10.TabStop = False
        '
        'PictureBox9
        '
        Me.PictureBox9.Image = Global.PRO4View.My.Resources.Resources.caution
        Me.PictureBox9.Location = New System.Drawing.Point(642, 192)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(17, 17)
        Me.PictureBox9.TabIndex = 22
        Me.PictureBox9.TabStop = False
        '
        'PictureBox8
        '
        Me.PictureBox8.Image = Global.PRO4View.My.Resources.Resources.caution
        Me.PictureBox8.Location = New System.Drawing.Point(428, 192)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(17, 17)
        Me.PictureBox8.TabIndex = 21
        Me.PictureBox8.TabStop = False
        '
        'PictureBox7
        '
        Me.PictureBox7.Image = Global.PRO4View.My.Resources.Resources.caution
        Me.PictureBox7.Location = New System.Drawing.Point(214, 192)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(17, 17)
        Me.PictureBox7.TabIndex = 20
        Me.PictureBox7.TabStop = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.Control
        Me.Label12.Location = New System.Drawing.Point(458, 395)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(0, 13)
        Me.Label12.TabIndex = 19
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.Control
        Me.Label11.Location = New System.Drawing.Point(244, 395)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(0, 13)
        Me.Label11.TabIndex = 18
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.Control
        Me.Label10.Location = New System.Drawing.Point(30, 395)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(0, 13)
        Me.Label10.TabIndex = 17
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.Control
        Me.Label9.Location = New System.Drawing.Point(458, 206)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(0, 13)
        Me.Label9.TabIndex = 16
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.Control
        Me.Label8.Location = New System.Drawing.Point(244, 206)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(0, 13)
        Me.Label8.TabIndex = 15
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.Control
        Me.Label7.Location = New System.Drawing.Point(30, 206)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(0, 13)
        Me.Label7.TabIndex = 14
        '
        'RadioButton4
        '
        Me.RadioButton4.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton4.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadioButton4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton4.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton4.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton4.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.RadioButton4.Location = New System.Drawing.Point(178, 3)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(82, 22)
        Me.RadioButton4.TabIndex = 3
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.Text = "SPEED"
        Me.RadioButton4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton4.UseVisualStyleBackColor = False
        '
        'VScrBar
        '
        Me.VScrBar.LargeChange = 6
        Me.VScrBar.Location = New System.Drawing.Point(676, 24)
        Me.VScrBar.Name = "VScrBar"
        Me.VScrBar.Size = New System.Drawing.Size(16, 384)
        Me.VScrBar.SmallChange = 3
        Me.VScrBar.TabIndex = 6
        '
        'RadioButton3
        '
        Me.RadioButton3.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton3.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadioButton3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton3.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton3.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.RadioButton3.Location = New System.Drawing.Point(94, 3)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(82, 22)
        Me.RadioButton3.TabIndex = 1
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "EVENT"
        Me.RadioButton3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton3.UseVisualStyleBackColor = False
        '
        'RadioButton2
        '
        Me.RadioButton2.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadioButton2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton2.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton2.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.RadioButton2.Location = New System.Drawing.Point(262, 3)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(82, 22)
        Me.RadioButton2.TabIndex = 0
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "SWITCH"
        Me.RadioButton2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton2.UseVisualStyleBackColor = False
        '
        'RadioButton1
        '
        Me.RadioButton1.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RadioButton1.Checked = True
        Me.RadioButton1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadioButton1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RadioButton1.ForeColor = System.Drawing.SystemColors.Control
        Me.RadioButton1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.RadioButton1.Location = New System.Drawing.Point(10, 3)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(82, 22)
        Me.RadioButton1.TabIndex = 2
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "ALL"
        Me.RadioButton1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RadioButton1.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.Control
        Me.Label6.Location = New System.Drawing.Point(478, 381)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(0, 13)
        Me.Label6.TabIndex = 11
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.Control
        Me.Label5.Location = New System.Drawing.Point(264, 381)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(0, 13)
        Me.Label5.TabIndex = 10
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.Control
        Me.Label4.Location = New System.Drawing.Point(50, 381)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(0, 13)
        Me.Label4.TabIndex = 9
        '
        'PictureBox6
        '
        Me.PictureBox6.Location = New System.Drawing.Point(458, 243)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(210, 120)
        Me.PictureBox6.TabIndex = 8
        Me.PictureBox6.TabStop = False
        '
        'PictureBox5
        '
        Me.PictureBox5.Location = New System.Drawing.Point(244, 243)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(210, 120)
        Me.PictureBox5.TabIndex = 7
        Me.PictureBox5.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Location = New System.Drawing.Point(30, 243)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(210, 120)
        Me.PictureBox4.TabIndex = 6
        Me.PictureBox4.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.Control
        Me.Label3.Location = New System.Drawing.Point(478, 192)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(0, 13)
        Me.Label3.TabIndex = 5
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(458, 51)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(210, 120)
        Me.PictureBox3.TabIndex = 4
        Me.PictureBox3.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.Control
        Me.Label2.Location = New System.Drawing.Point(264, 192)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(0, 13)
        Me.Label2.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.Control
        Me.Label1.Location = New System.Drawing.Point(50, 192)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 2
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(244, 51)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(210, 120)
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(30, 51)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(210, 120)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Timer_View
        '
        Me.Timer_View.Enabled = True
        Me.Timer_View.Interval = 250
        '
        'Timer_Status
        '
        Me.Timer_Status.Interval = 500
        '
        'PicGraph
        '
        Me.PicGraph.BackColor = System.Drawing.Color.Transparent
        Me.PicGraph.Location = New System.Drawing.Point(8, 548)
        Me.PicGraph.Name = "PicGraph"
        Me.PicGraph.Size = New System.Drawing.Size(892, 112)
        Me.PicGraph.TabIndex = 13
        Me.PicGraph.TabStop = False
        '
        'PnlDsp
        '
        Me.PnlDsp.Controls.Add(Me.PicGps)
        Me.PnlDsp.Controls.Add(Me.lblRecMode)
        Me.PnlDsp.Controls.Add(Me.lblRecMode2_2)
        Me.PnlDsp.Controls.Add(Me.PicLev_X)
        Me.PnlDsp.Controls.Add(Me.lblRecMode2_1)
        Me.PnlDsp.Controls.Add(Me.PicLev_Z)
        Me.PnlDsp.Controls.Add(Me.PicLev_Y)
        Me.PnlDsp.Controls.Add(Me.PicSpeak)
        Me.PnlDsp.Controls.Add(Me.LblDsp)
        Me.PnlDsp.Location = New System.Drawing.Point(704, 455)
        Me.PnlDsp.Name = "PnlDsp"
        Me.PnlDsp.Size = New System.Drawing.Size(290, 70)
        Me.PnlDsp.TabIndex = 11
        '
        'PicGps
        '
        Me.PicGps.BackColor = System.Drawing.Color.Transparent
        Me.PicGps.Image = Global.PRO4View.My.Resources.Resources.GpsRecv
        Me.PicGps.Location = New System.Drawing.Point(194, 44)
        Me.PicGps.Name = "PicGps"
        Me.PicGps.Size = New System.Drawing.Size(24, 24)
        Me.PicGps.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicGps.TabIndex = 24
        Me.PicGps.TabStop = False
        '
        'lblRecMode
        '
        Me.lblRecMode.BackColor = System.Drawing.Color.Transparent
        Me.lblRecMode.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblRecMode.ForeColor = System.Drawing.Color.White
        Me.lblRecMode.Location = New System.Drawing.Point(182, 2)
        Me.lblRecMode.Name = "lblRecMode"
        Me.lblRecMode.Size = New System.Drawing.Size(110, 17)
        Me.lblRecMode.TabIndex = 23
        Me.lblRecMode.Text = "ノーマル"
        Me.lblRecMode.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblRecMode2_2
        '
        Me.lblRecMode2_2.BackColor = System.Drawing.Color.Transparent
        Me.lblRecMode2_2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblRecMode2_2.ForeColor = System.Drawing.Color.White
        Me.lblRecMode2_2.Location = New System.Drawing.Point(228, 20)
        Me.lblRecMode2_2.Name = "lblRecMode2_2"
        Me.lblRecMode2_2.Size = New System.Drawing.Size(64, 18)
        Me.lblRecMode2_2.TabIndex = 27
        Me.lblRecMode2_2.Text = "/ -----"
        Me.lblRecMode2_2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PicLev_X
        '
        Me.PicLev_X.BackColor = System.Drawing.Color.Transparent
        Me.PicLev_X.Image = Global.PRO4View.My.Resources.Resources.M0044_12
        Me.PicLev_X.Location = New System.Drawing.Point(108, 3)
        Me.PicLev_X.Name = "PicLev_X"
        Me.PicLev_X.Size = New System.Drawing.Size(64, 12)
        Me.PicLev_X.TabIndex = 22
        Me.PicLev_X.TabStop = False
        '
        'lblRecMode2_1
        '
        Me.lblRecMode2_1.BackColor = System.Drawing.Color.Transparent
        Me.lblRecMode2_1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblRecMode2_1.ForeColor = System.Drawing.Color.White
        Me.lblRecMode2_1.Location = New System.Drawing.Point(171, 20)
        Me.lblRecMode2_1.Name = "lblRecMode2_1"
        Me.lblRecMode2_1.Size = New System.Drawing.Size(62, 18)
        Me.lblRecMode2_1.TabIndex = 26
        Me.lblRecMode2_1.Text = "SD固定"
        Me.lblRecMode2_1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PicLev_Z
        '
        Me.PicLev_Z.BackColor = System.Drawing.Color.Transparent
        Me.PicLev_Z.Image = Global.PRO4View.My.Resources.Resources.M0044_12
        Me.PicLev_Z.Location = New System.Drawing.Point(108, 29)
        Me.PicLev_Z.Name = "PicLev_Z"
        Me.PicLev_Z.Size = New System.Drawing.Size(64, 12)
        Me.PicLev_Z.TabIndex = 21
        Me.PicLev_Z.TabStop = False
        '
        'PicLev_Y
        '
        Me.PicLev_Y.BackColor = System.Drawing.Color.Transparent
        Me.PicLev_Y.Image = Global.PRO4View.My.Resources.Resources.M0044_12
        Me.PicLev_Y.Location = New System.Drawing.Point(108, 16)
        Me.PicLev_Y.Name = "PicLev_Y"
        Me.PicLev_Y.Size = New System.Drawing.Size(64, 12)
        Me.PicLev_Y.TabIndex = 20
        Me.PicLev_Y.TabStop = False
        '
        'PicSpeak
        '
        Me.PicSpeak.BackColor = System.Drawing.Color.Transparent
        Me.PicSpeak.Image = Global.PRO4View.My.Resources.Resources.Speaker
        Me.PicSpeak.Location = New System.Drawing.Point(234, 44)
        Me.PicSpeak.Name = "PicSpeak"
        Me.PicSpeak.Size = New System.Drawing.Size(24, 24)
        Me.PicSpeak.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicSpeak.TabIndex = 19
        Me.PicSpeak.TabStop = False
        '
        'LblDsp
        '
        Me.LblDsp.AutoSize = True
        Me.LblDsp.BackColor = System.Drawing.Color.Transparent
        Me.LblDsp.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblDsp.ForeColor = System.Drawing.Color.White
        Me.LblDsp.Location = New System.Drawing.Point(6, 2)
        Me.LblDsp.Name = "LblDsp"
        Me.LblDsp.Size = New System.Drawing.Size(31, 13)
        Me.LblDsp.TabIndex = 16
        Me.LblDsp.Text = "DSP"
        '
        'SBLbl_Position
        '
        Me.SBLbl_Position.AutoSize = False
        Me.SBLbl_Position.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.SBLbl_Position.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.SBLbl_Position.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.SBLbl_Position.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SBLbl_Position.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SBLbl_Position.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.SBLbl_Position.Margin = New System.Windows.Forms.Padding(10, 3, 0, 2)
        Me.SBLbl_Position.Name = "SBLbl_Position"
        Me.SBLbl_Position.Size = New System.Drawing.Size(160, 21)
        Me.SBLbl_Position.Text = "00:00:00 / 00:00:00"
        '
        'SBLbl_Status
        '
        Me.SBLbl_Status.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.SBLbl_Status.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.SBLbl_Status.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SBLbl_Status.Name = "SBLbl_Status"
        Me.SBLbl_Status.Size = New System.Drawing.Size(726, 21)
        Me.SBLbl_Status.Spring = True
        '
        'StatusStrip_View
        '
        Me.StatusStrip_View.AutoSize = False
        Me.StatusStrip_View.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.StatusStrip_View.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SBLbl_Position, Me.SBLbl_Status, Me.SBLbl_DataSave})
        Me.StatusStrip_View.Location = New System.Drawing.Point(0, 727)
        Me.StatusStrip_View.Margin = New System.Windows.Forms.Padding(2)
        Me.StatusStrip_View.Name = "StatusStrip_View"
        Me.StatusStrip_View.Size = New System.Drawing.Size(1000, 26)
        Me.StatusStrip_View.SizingGrip = False
        Me.StatusStrip_View.TabIndex = 4
        Me.StatusStrip_View.Text = "StatusStrip1"
        '
        'SBLbl_DataSave
        '
        Me.SBLbl_DataSave.BackColor = System.Drawing.Color.Red
        Me.SBLbl_DataSave.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.SBLbl_DataSave.BorderStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me.SBLbl_DataSave.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SBLbl_DataSave.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.SBLbl_DataSave.Name = "SBLbl_DataSave"
        Me.SBLbl_DataSave.Size = New System.Drawing.Size(89, 21)
        Me.SBLbl_DataSave.Text = "　　保　存　　"
        '
        'PicGmpClose
        '
        Me.PicGmpClose.Image = CType(resources.GetObject("PicGmpClose.Image"), System.Drawing.Image)
        Me.PicGmpClose.Location = New System.Drawing.Point(982, 8)
        Me.PicGmpClose.Name = "PicGmpClose"
        Me.PicGmpClose.Size = New System.Drawing.Size(17, 17)
        Me.PicGmpClose.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicGmpClose.TabIndex = 14
        Me.PicGmpClose.TabStop = False
        '
        'Pnl_View2
        '
        Me.Pnl_View2.Location = New System.Drawing.Point(706, 276)
        Me.Pnl_View2.Name = "Pnl_View2"
        Me.Pnl_View2.Size = New System.Drawing.Size(288, 176)
        Me.Pnl_View2.TabIndex = 15
        '
        'PnlDspMt
        '
        Me.PnlDspMt.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PnlDspMt.Controls.Add(Me.PicDSM)
        Me.PnlDspMt.Controls.Add(Me.LblDspSpd)
        Me.PnlDspMt.Controls.Add(Me.PicSpeed)
        Me.PnlDspMt.Controls.Add(Me.PicRev)
        Me.PnlDspMt.Controls.Add(Me.PicExtIn)
        Me.PnlDspMt.Controls.Add(Me.LblDspInfo)
        Me.PnlDspMt.Controls.Add(Me.PicWinkR)
        Me.PnlDspMt.Controls.Add(Me.PicWinkL)
        Me.PnlDspMt.Controls.Add(Me.PicBrk)
        Me.PnlDspMt.Location = New System.Drawing.Point(6, 440)
        Me.PnlDspMt.Name = "PnlDspMt"
        Me.PnlDspMt.Size = New System.Drawing.Size(696, 34)
        Me.PnlDspMt.TabIndex = 16
        '
        'PicDSM
        '
        Me.PicDSM.Image = Global.PRO4View.My.Resources.Resources.dsm_Off
        Me.PicDSM.Location = New System.Drawing.Point(290, 2)
        Me.PicDSM.Name = "PicDSM"
        Me.PicDSM.Size = New System.Drawing.Size(80, 32)
        Me.PicDSM.TabIndex = 30
        Me.PicDSM.TabStop = False
        '
        'LblDspSpd
        '
        Me.LblDspSpd.AutoSize = True
        Me.LblDspSpd.BackColor = System.Drawing.Color.Transparent
        Me.LblDspSpd.Font = New System.Drawing.Font("MS UI Gothic", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblDspSpd.ForeColor = System.Drawing.Color.Black
        Me.LblDspSpd.Location = New System.Drawing.Point(400, 4)
        Me.LblDspSpd.Name = "LblDspSpd"
        Me.LblDspSpd.Size = New System.Drawing.Size(54, 27)
        Me.LblDspSpd.TabIndex = 18
        Me.LblDspSpd.Text = "100"
        Me.LblDspSpd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PicSpeed
        '
        Me.PicSpeed.BackgroundImage = CType(resources.GetObject("PicSpeed.BackgroundImage"), System.Drawing.Image)
        Me.PicSpeed.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PicSpeed.Location = New System.Drawing.Point(375, 0)
        Me.PicSpeed.Name = "PicSpeed"
        Me.PicSpeed.Size = New System.Drawing.Size(106, 36)
        Me.PicSpeed.TabIndex = 29
        Me.PicSpeed.TabStop = False
        '
        'PicRev
        '
        Me.PicRev.Image = Global.PRO4View.My.Resources.Resources.reves_Off
        Me.PicRev.Location = New System.Drawing.Point(156, 2)
        Me.PicRev.Name = "PicRev"
        Me.PicRev.Size = New System.Drawing.Size(32, 32)
        Me.PicRev.TabIndex = 28
        Me.PicRev.TabStop = False
        '
        'PicExtIn
        '
        Me.PicExtIn.Image = Global.PRO4View.My.Resources.Resources.ext_Off
        Me.PicExtIn.Location = New System.Drawing.Point(247, 2)
        Me.PicExtIn.Name = "PicExtIn"
        Me.PicExtIn.Size = New System.Drawing.Size(32, 32)
        Me.PicExtIn.TabIndex = 20
        Me.PicExtIn.TabStop = False
        '
        'LblDspInfo
        '
        Me.LblDspInfo.AutoSize = True
        Me.LblDspInfo.BackColor = System.Drawing.Color.Transparent
        Me.LblDspInfo.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblDspInfo.ForeColor = System.Drawing.Color.White
        Me.LblDspInfo.Location = New System.Drawing.Point(488, 2)
        Me.LblDspInfo.Name = "LblDspInfo"
        Me.LblDspInfo.Size = New System.Drawing.Size(38, 16)
        Me.LblDspInfo.TabIndex = 27
        Me.LblDspInfo.Text = "DSP"
        '
        'PicWinkR
        '
        Me.PicWinkR.Image = Global.PRO4View.My.Resources.Resources.wink_r_off
        Me.PicWinkR.Location = New System.Drawing.Point(204, 2)
        Me.PicWinkR.Name = "PicWinkR"
        Me.PicWinkR.Size = New System.Drawing.Size(32, 32)
        Me.PicWinkR.TabIndex = 26
        Me.PicWinkR.TabStop = False
        '
        'PicWinkL
        '
        Me.PicWinkL.Image = Global.PRO4View.My.Resources.Resources.wink_l_off
        Me.PicWinkL.Location = New System.Drawing.Point(20, 2)
        Me.PicWinkL.Name = "PicWinkL"
        Me.PicWinkL.Size = New System.Drawing.Size(32, 32)
        Me.PicWinkL.TabIndex = 25
        Me.PicWinkL.TabStop = False
        '
        'PicBrk
        '
        Me.PicBrk.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PicBrk.Image = Global.PRO4View.My.Resources.Resources.Brk_Off
        Me.PicBrk.Location = New System.Drawing.Point(66, 2)
        Me.PicBrk.Name = "PicBrk"
        Me.PicBrk.Size = New System.Drawing.Size(80, 32)
        Me.PicBrk.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicBrk.TabIndex = 19
        Me.PicBrk.TabStop = False
        '
        'lblDsp_ido
        '
        Me.lblDsp_ido.AutoSize = True
        Me.lblDsp_ido.BackColor = System.Drawing.Color.Transparent
        Me.lblDsp_ido.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDsp_ido.ForeColor = System.Drawing.Color.White
        Me.lblDsp_ido.Location = New System.Drawing.Point(708, 288)
        Me.lblDsp_ido.Name = "lblDsp_ido"
        Me.lblDsp_ido.Size = New System.Drawing.Size(33, 14)
        Me.lblDsp_ido.TabIndex = 17
        Me.lblDsp_ido.Text = "DSP"
        '
        'ckbALL
        '
        Me.ckbALL.AutoSize = True
        Me.ckbALL.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckbALL.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.ckbALL.Location = New System.Drawing.Point(30, 491)
        Me.ckbALL.Name = "ckbALL"
        Me.ckbALL.Size = New System.Drawing.Size(125, 20)
        Me.ckbALL.TabIndex = 18
        Me.ckbALL.Text = "すべて選択する"
        Me.ckbALL.UseVisualStyleBackColor = True
        '
        'ckb_wakimi
        '
        Me.ckb_wakimi.AutoSize = True
        Me.ckb_wakimi.Checked = True
        Me.ckb_wakimi.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckb_wakimi.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckb_wakimi.ForeColor = System.Drawing.Color.Cyan
        Me.ckb_wakimi.Location = New System.Drawing.Point(477, 665)
        Me.ckb_wakimi.Name = "ckb_wakimi"
        Me.ckb_wakimi.Size = New System.Drawing.Size(106, 23)
        Me.ckb_wakimi.TabIndex = 19
        Me.ckb_wakimi.TabStop = False
        Me.ckb_wakimi.Text = "◆：わき見"
        Me.ckb_wakimi.UseVisualStyleBackColor = True
        Me.ckb_wakimi.Visible = False
        '
        'ckb_tancho
        '
        Me.ckb_tancho.AutoSize = True
        Me.ckb_tancho.Checked = True
        Me.ckb_tancho.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckb_tancho.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckb_tancho.ForeColor = System.Drawing.Color.Magenta
        Me.ckb_tancho.Location = New System.Drawing.Point(589, 665)
        Me.ckb_tancho.Name = "ckb_tancho"
        Me.ckb_tancho.Size = New System.Drawing.Size(133, 23)
        Me.ckb_tancho.TabIndex = 19
        Me.ckb_tancho.TabStop = False
        Me.ckb_tancho.Text = "▼：単調運転"
        Me.ckb_tancho.UseVisualStyleBackColor = True
        Me.ckb_tancho.Visible = False
        '
        'ckb_tabako
        '
        Me.ckb_tabako.AutoSize = True
        Me.ckb_tabako.Checked = True
        Me.ckb_tabako.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckb_tabako.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckb_tabako.ForeColor = System.Drawing.Color.Crimson
        Me.ckb_tabako.Location = New System.Drawing.Point(232, 665)
        Me.ckb_tabako.Name = "ckb_tabako"
        Me.ckb_tabako.Size = New System.Drawing.Size(99, 23)
        Me.ckb_tabako.TabIndex = 19
        Me.ckb_tabako.TabStop = False
        Me.ckb_tabako.Text = "▲：タバコ"
        Me.ckb_tabako.UseVisualStyleBackColor = True
        Me.ckb_tabako.Visible = False
        '
        'ckb_denwa
        '
        Me.ckb_denwa.AutoSize = True
        Me.ckb_denwa.Checked = True
        Me.ckb_denwa.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckb_denwa.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckb_denwa.ForeColor = System.Drawing.Color.Crimson
        Me.ckb_denwa.Location = New System.Drawing.Point(337, 665)
        Me.ckb_denwa.Name = "ckb_denwa"
        Me.ckb_denwa.Size = New System.Drawing.Size(133, 23)
        Me.ckb_denwa.TabIndex = 19
        Me.ckb_denwa.TabStop = False
        Me.ckb_denwa.Text = "★：携帯電話"
        Me.ckb_denwa.UseVisualStyleBackColor = True
        Me.ckb_denwa.Visible = False
        '
        'ckb_miken
        '
        Me.ckb_miken.AutoSize = True
        Me.ckb_miken.Checked = True
        Me.ckb_miken.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckb_miken.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckb_miken.ForeColor = System.Drawing.Color.SpringGreen
        Me.ckb_miken.Location = New System.Drawing.Point(728, 665)
        Me.ckb_miken.Name = "ckb_miken"
        Me.ckb_miken.Size = New System.Drawing.Size(190, 23)
        Me.ckb_miken.TabIndex = 19
        Me.ckb_miken.TabStop = False
        Me.ckb_miken.Text = "☆：継続的顔未検出"
        Me.ckb_miken.UseVisualStyleBackColor = True
        Me.ckb_miken.Visible = False
        '
        'ckb_heigan
        '
        Me.ckb_heigan.AutoSize = True
        Me.ckb_heigan.Checked = True
        Me.ckb_heigan.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckb_heigan.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckb_heigan.ForeColor = System.Drawing.Color.Gold
        Me.ckb_heigan.Location = New System.Drawing.Point(131, 665)
        Me.ckb_heigan.Name = "ckb_heigan"
        Me.ckb_heigan.Size = New System.Drawing.Size(95, 23)
        Me.ckb_heigan.TabIndex = 19
        Me.ckb_heigan.TabStop = False
        Me.ckb_heigan.Text = "○：閉眼"
        Me.ckb_heigan.UseVisualStyleBackColor = True
        Me.ckb_heigan.Visible = False
        '
        'ckb_akubi
        '
        Me.ckb_akubi.AutoSize = True
        Me.ckb_akubi.Checked = True
        Me.ckb_akubi.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckb_akubi.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ckb_akubi.ForeColor = System.Drawing.Color.Gold
        Me.ckb_akubi.Location = New System.Drawing.Point(26, 665)
        Me.ckb_akubi.Name = "ckb_akubi"
        Me.ckb_akubi.Size = New System.Drawing.Size(99, 23)
        Me.ckb_akubi.TabIndex = 19
        Me.ckb_akubi.TabStop = False
        Me.ckb_akubi.Text = "●：あくび"
        Me.ckb_akubi.UseVisualStyleBackColor = True
        Me.ckb_akubi.Visible = False
        '
        'PicGraphIcon
        '
        Me.PicGraphIcon.BackColor = System.Drawing.Color.Transparent
        Me.PicGraphIcon.Location = New System.Drawing.Point(8, 528)
        Me.PicGraphIcon.Name = "PicGraphIcon"
        Me.PicGraphIcon.Size = New System.Drawing.Size(892, 20)
        Me.PicGraphIcon.TabIndex = 0
        Me.PicGraphIcon.TabStop = False
        '
        'Timer_Draw
        '
        Me.Timer_Draw.Interval = 200
        '
        'lbl_loadtext
        '
        Me.lbl_loadtext.AutoSize = True
        Me.lbl_loadtext.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_loadtext.ForeColor = System.Drawing.Color.White
        Me.lbl_loadtext.Location = New System.Drawing.Point(401, 61)
        Me.lbl_loadtext.Name = "lbl_loadtext"
        Me.lbl_loadtext.Size = New System.Drawing.Size(89, 19)
        Me.lbl_loadtext.TabIndex = 0
        Me.lbl_loadtext.Text = "Loading…"
        Me.lbl_loadtext.Visible = False
        '
        'Pnl_loading
        '
        Me.Pnl_loading.Controls.Add(Me.lbl_loadtext)
        Me.Pnl_loading.Location = New System.Drawing.Point(8, 529)
        Me.Pnl_loading.Name = "Pnl_loading"
        Me.Pnl_loading.Size = New System.Drawing.Size(892, 131)
        Me.Pnl_loading.TabIndex = 28
        Me.Pnl_loading.Visible = False
        '
        'Pnl_Hide
        '
        Me.Pnl_Hide.Location = New System.Drawing.Point(0, 0)
        Me.Pnl_Hide.Name = "Pnl_Hide"
        Me.Pnl_Hide.Size = New System.Drawing.Size(999, 753)
        Me.Pnl_Hide.TabIndex = 29
        Me.Pnl_Hide.Visible = False
        '
        'WebBrowser1
        '
        Me.WebBrowser1.AllowWebBrowserDrop = False
        Me.WebBrowser1.CausesValidation = False
        Me.WebBrowser1.IsWebBrowserContextMenuEnabled = False
        Me.WebBrowser1.Location = New System.Drawing.Point(704, 3)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScrollBarsEnabled = False
        Me.WebBrowser1.Size = New System.Drawing.Size(276, 270)
        Me.WebBrowser1.TabIndex = 11
        Me.WebBrowser1.TabStop = False
        Me.WebBrowser1.WebBrowserShortcutsEnabled = False
        '
        'WebView21
        '
        Me.WebView21.BackColor = System.Drawing.Color.White
        Me.WebView21.CreationProperties = Nothing
        Me.WebView21.DefaultBackgroundColor = System.Drawing.Color.White
        Me.WebView21.Location = New System.Drawing.Point(707, 1)
        Me.WebView21.Name = "WebView21"
        Me.WebView21.Size = New System.Drawing.Size(274, 269)
        Me.WebView21.TabIndex = 30
        Me.WebView21.ZoomFactor = 1R
        '
        'Frm_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(1000, 753)
        Me.Controls.Add(Me.WebView21)
        Me.Controls.Add(Me.Pnl_loading)
        Me.Controls.Add(Me.PicGraphIcon)
        Me.Controls.Add(Me.ckb_akubi)
        Me.Controls.Add(Me.ckb_heigan)
        Me.Controls.Add(Me.ckbALL)
        Me.Controls.Add(Me.ckb_miken)
        Me.Controls.Add(Me.lblDsp_ido)
        Me.Controls.Add(Me.ckb_denwa)
        Me.Controls.Add(Me.Pnl_View2)
        Me.Controls.Add(Me.ckb_tabako)
        Me.Controls.Add(Me.PicGmpClose)
        Me.Controls.Add(Me.ckb_tancho)
        Me.Controls.Add(Me.Panel_Control)
        Me.Controls.Add(Me.ckb_wakimi)
        Me.Controls.Add(Me.StatusStrip_View)
        Me.Controls.Add(Me.PnlDsp)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.PicGraph)
        Me.Controls.Add(Me.Pnl_View)
        Me.Controls.Add(Me.PnlDspMt)
        Me.Controls.Add(Me.Pnl_Hide)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "Frm_Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "iSafe Viewer"
        Me.Panel_Control.ResumeLayout(False)
        Me.Panel_Control.PerformLayout()
        CType(Me.TBar_Position, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pnl_View.ResumeLayout(False)
        Me.Pnl_View.PerformLayout()
        CType(Me.PicWait, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pnl_Menu.ResumeLayout(False)
        Me.Pnl_Menu.PerformLayout()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicGraph, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlDsp.ResumeLayout(False)
        Me.PnlDsp.PerformLayout()
        CType(Me.PicGps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicLev_X, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicLev_Z, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicLev_Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicSpeak, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip_View.ResumeLayout(False)
        Me.StatusStrip_View.PerformLayout()
        CType(Me.PicGmpClose, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlDspMt.ResumeLayout(False)
        Me.PnlDspMt.PerformLayout()
        CType(Me.PicDSM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicRev, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicExtIn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicWinkR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicWinkL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicBrk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicGraphIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pnl_loading.ResumeLayout(False)
        Me.Pnl_loading.PerformLayout()
        CType(Me.WebView21, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout

End Sub

End Class
