' Holds the state of the main viewer form. It declares constants for layout positions, button
' captions, the title prefix, image file names and four hex addresses. Its fields cover DirectShow
' filter graph managers, arrays that group labels, picture boxes and buttons, and counters and
' flags for playback, graph drawing, sorting, map display and a worker thread. It also holds the
' designer-created controls, including a WinForms timer, a WebBrowser and a WebView2 control, plus
' a kernel32 GetTickCount import that returns milliseconds. All of it is constants and fields,
' shared through the form instance.
Imports System.Runtime.InteropServices
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms

<System.Runtime.InteropServices.ComVisible(True)>
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frm_Main
   Inherits System.Windows.Forms.Form

   Const POSITIONBIAS = 100.0        'ボタンの座標ポジションバイアス(変更すると見た目が変わる。大きい程離れる)

   Const DEF_POSX_END = 860                         '読込終了の座標Ｘ(画面上部の区切り位置)
   Const DEF_POSY_START = 0                 '読込開始の座標Ｙ
   ''' <summary>
   ''' Public, so code outside this form can read these two captions; any text comparison against
   ''' them needs the half-width katakana exactly as written.
   ''' </summary>
   Public Const DEF_BTN_MKAVI = "AVIﾃﾞｰﾀ出力"
   Public Const DEF_BTN_MKDAT = "管理ﾃﾞｰﾀ出力"

   Const DEF_TITLE_VER_SMAS = "Smart Drive Viewer2  Ver."    '「Ver.1.000」等を除く。又、ProⅣによりIDバージョン毎に異なる。(SmartID)
   ''' <summary>
   ''' Each Pr4 address sits &amp;H6000 above its plain counterpart (&amp;H1A00 + &amp;H6000 =
   ''' &amp;H7A00, &amp;H1C00 + &amp;H6000 = &amp;H7C00), and in both pairs the LOG address is
   ''' &amp;H200 above the PAS address.
   ''' </summary>
   Const DEF_UOF_PASADR = &H1A00
   Const DEF_UOF_LOGADR = &H1C00
   Const DEF_UOF_Pr4_PASADR = &H7A00
   Const DEF_UOF_Pr4_LOGADR = &H7C00

   ''' <summary>
   ''' Each inactive image name is the active name with Gray added before the extension; the fast,
   ''' swap and setting images add _gy instead. The code sets no inactive Pause image.
   ''' </summary>
   Const DEF_IMG_PLAY_ACT = "Play.png"
   Const DEF_IMG_PLAY_INA = "PlayGray.png"
   Const DEF_IMG_FORE_ACT = "Fore.png"
   Const DEF_IMG_FORE_INA = "ForeGray.png"
   Const DEF_IMG_BACK_ACT = "Back.png"
   Const DEF_IMG_BACK_INA = "BackGray.png"
   ''' <summary>
   ''' Fast-forward, slow-forward, restart, display-swap, AVI-out and CSV-out have only an inactive
   ''' image constant in this class, while Play, Fore, Back, Menu and JPGOut have both an active and
   ''' an inactive one.
   ''' </summary>
   Const DEF_IMG_FWFAST_INA = "fw_fast_gy.png"
   Const DEF_IMG_FWSLOW_INA = "FwSlowGray.png"

   Const DEF_IMG_RESTART_INA = "ReStartGray.png"

   Const DEF_IMG_MENU_ACT = "Menu.png"
   Const DEF_IMG_MENU_INA = "MenuGray.png"

   Const DEF_IMG_DSPSWAP_INA = "dsp_swap_gy.png"

   Const DEF_IMG_JPGOUT_ACT = "JPGOut.png"
   Const DEF_IMG_JPGOUT_INA = "JPGOutGray.png"

   Const DEF_IMG_AVIOUT_INA = "AVIOutGray.png"

   Const DEF_IMG_CSVOUT_INA = "CSVOutGray.png"

   Const DEF_NAME_GMAPINI = "GMapInfo.dat"   'Googlemaps用ini

   ''' <summary>
   ''' mMGrp and mGrp through mGrp4 are created by their field initializers each time a Frm_Main is
   ''' constructed, so they already exist before any form event runs.
   ''' </summary>
   Dim mMGrp As New DirectShowUtility.FilterGraphManager
   ''' <summary>
   ''' Declared without New, so mMGrp2 is Nothing until something assigns it; calling a member on it
   ''' before then throws NullReferenceException.
   ''' </summary>
   Dim mMGrp2 As DirectShowUtility.FilterGraphManager

   Dim mGrp As New DirectShowUtility.FilterGraphManager
   Dim mGrp2 As New DirectShowUtility.FilterGraphManager
   Dim mGrp3 As New DirectShowUtility.FilterGraphManager
   Dim mGrp4 As New DirectShowUtility.FilterGraphManager
   Private PrVarDatfilepath As String

   Private mEventCancel As Boolean                                                  'イベントキャンセル
   Private mstrFileName As String                                                   '再生するファイル名
   Private mstrNextFileName As String                                               '次の再生するファイル名
   Private mintGraphState As Integer                                                'ｸﾞﾗﾌ状態(ｽﾄｯﾌﾟ・再生・一時停止)
   ''' <summary>
   ''' These control arrays are Nothing until assigned or ReDim'ed; indexing one before then throws
   ''' NullReferenceException, and an index past its upper bound throws IndexOutOfRangeException.
   ''' </summary>
   Private Labels() As Label                                                        '数値表示ラベル
   Private G_Labels() As Label                                                      'Gｸﾞﾗﾌ数値ラベル
   Private S_Labels() As Label                                                      '状態表示ラベル
   Private Sdn_Labels() As Label                                                    '運転SDNデータ時間
   Private PictBoxs() As PictureBox                                                 'アイコン用ピクチャ
   Private V_PictBoxs() As PictureBox                                               'ボックスアイコン表示キー
   Private RadioButs() As RadioButton                                               '各要素のオン・オフ出力ラジオボタン
   Private CheckBoxs() As CheckBox                                                  '各要素のオン・オフ出力チェックボックス
   Private Ckbs() As CheckBox                                                       'グラフトレースフラグチェックボックス
   Private ToolTip1 As System.Windows.Forms.ToolTip                                 'ツールチップ格納場所
   Private ToolTip2 As System.Windows.Forms.ToolTip                                 'ツールチップ格納場所
   Private DspSet As MainDspData                                                    'メイン画面の表示ファイル情報
   ''' <summary>
   ''' Declared Single despite the int prefix, as is gintGrStep below, so both can carry fractional
   ''' values rather than whole counts.
   ''' </summary>
   Private intDrawCnt As Single                                                     'グラフ描画数
   Private gintGrStep As Single
   Private gblnWLine As Boolean
   ''' <summary>
   ''' Every flag from ckb_tsukareFlg to ckb_mikenFlg starts False; all but ckb_tsukareFlg and
   ''' ckb_inemuriFlg share their name stem with a ckb_ CheckBox field declared further down.
   ''' </summary>
   Private ckb_tsukareFlg As Boolean                                                'グラフ表記選択用フラグ(index14)
   Private ckb_heiganFlg As Boolean
   Private ckb_inemuriFlg As Boolean
   Private ckb_tabakoFlg As Boolean
   Private ckb_denwaFlg As Boolean
   Private ckb_wakimiFlg As Boolean
   Private ckb_tanchoFlg As Boolean
   Private ckb_mikenFlg As Boolean
   Private picgraphFlg As Boolean                                          'グラフ枠表示・非表示フラグ

   Private intTotalTime As Integer                                                  ' RadioButton_clickで計算に使用
   Private intJsCounter As Integer                                                  ' RadioButton_clickで計算に使用
   Private intfrmMainStatus As Integer                                              'Timer_statusでステータス表示に使用
   Private dblfrmMainStatusTime As Double
   ''' <summary>
   ''' Integer, the same type GetTickCount is declared to return at the end of the class, so a tick
   ''' reading can be stored here without conversion.
   ''' </summary>
   Private intTickCount As Integer                                                  'フリーズ手動再生用
   Private intforcedTerm As Integer                                                 'フリーズ手動再生用
   ''' <summary>
   ''' The only Public field in the class, so code outside the form can read and change it directly.
   ''' </summary>
   Public intAllDataZero As Integer                                                 'RadioButton_click ,MainDisplayで使用
   Private intAllDataClear As Integer                                               'ccEventListener で使用
   Private intOutGrpFlg As Integer                                                  'MakeAviData,MakeGmapI (未使用)
   Private intDsp_ArrNo As Integer                                                  '現在の表示行
   Private intWnk_BitCnt As Integer
   Private intDsp_SortType As Integer
   Private Tbl_Sort_Data() As Tbl_SortData
   Private SortG_Data() As String
   Private SortArrayNo() As String
   Private bytDspData() As Byte
   Private intTmEventCnt As Integer                                                 'MainDisplay で使用
   ''' <summary>
   ''' Two-dimensional arrays: both indexes must be in range, and ReDim Preserve can resize only the
   ''' last dimension.
   ''' </summary>
   Private StructAviFileInfo(,) As SysFileItem                                      'ムービー用のFileInfo
   Private StructAviPlayInfo(,) As AviPlayInfo                                      'AVIの情報
   Private intAviPlayTrComp() As Integer                                            'MainDisplayで使用
   Private intJumpPlayStatus As Integer                                             'MenuPlayToStartで使用 0=未実施 1=1,2=2,3=3
   Private intJumpPlayTrack As Integer                                              'MenuPlayToStartで使用
   Private strAllTitle_Al() As String
   Private strAllTitle_SW() As String
   Private strAllTitle_Ev() As String
   Private strAllTitle_Sp() As String
   Private strAllTitle_Pa() As String
   Private strAllTitle_Pe() As String
   Private blnTBar_MouseDown As Boolean                                             'Timer_View_Tick, TBar_Position_MouseDown で使用
   Private mapPoints() As Double
   Private mapMarks() As Double
   Private InitialZoom As Integer
   Private InitialLongitude As Double
   Private InitialLatitude As Double
   Private InitialMapType As GMapType
   Private InitialTilt As Integer
   Private intGmapTime As Integer                                                   'Googlemaps用タイマ
   Private intGmap1sCnt As Integer                                                  'Googlemaps用カウンタ
   Private intGmapZoom As Integer
   Private GmapTypeID As GMapType
   Private intGmapLoad As Integer
   Private intGmapTilt As Integer
   Private intGmapDispON As Integer
   ''' <summary>
   ''' thr01 is Nothing until a Thread is created and assigned; blnThr01Run starts False and
   ''' intThr01Suspend starts at 0, which equals DEF_THRSTATE_RUN.
   ''' </summary>
   Private thr01 As System.Threading.Thread
   Private blnThr01Run As Boolean
   Private intThr01Suspend As Integer
   Const DEF_THRSTATE_RUN As Integer = 0
   Const DEF_THRSTATE_SUSPEND As Integer = 1
   Const DEF_THRSTATE_SUSPEND_EXIT As Integer = 2

   Private intRadioBtn_Now As Integer
   Private intMakeAvi_Ratio As Integer
   Private intZoomCounter As Integer
   Private intOldTrackNo As Integer
   Private intNowTrackNo As Integer

   ''' <summary>
   ''' Designer container field; it stays Nothing until something assigns it.
   ''' </summary>
   Private components As System.ComponentModel.IContainer

   ''' <summary>
   ''' Friend WithEvents lets handlers bind through Handles clauses: assigning a new control to one
   ''' of these fields detaches those handlers from the old control and attaches them to the new
   ''' one.
   ''' </summary>
   Friend WithEvents Label8 As System.Windows.Forms.Label
   Friend WithEvents Label12 As System.Windows.Forms.Label
   Friend WithEvents Label11 As System.Windows.Forms.Label
   Friend WithEvents Label10 As System.Windows.Forms.Label
   Friend WithEvents Label9 As System.Windows.Forms.Label
   Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
   Friend WithEvents PictureBox12 As System.Windows.Forms.PictureBox
   Friend WithEvents PictureBox11 As System.Windows.Forms.PictureBox
   Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
   Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
   Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
   Friend WithEvents Label16 As System.Windows.Forms.Label
   Friend WithEvents Label15 As System.Windows.Forms.Label
   Friend WithEvents Label14 As System.Windows.Forms.Label
   Friend WithEvents Label13 As System.Windows.Forms.Label
   Friend WithEvents Label18 As System.Windows.Forms.Label
   Friend WithEvents Label17 As System.Windows.Forms.Label
   Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
   Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
   Friend WithEvents LblArrow1 As System.Windows.Forms.Label
   Friend WithEvents LblArrow2 As System.Windows.Forms.Label
   Friend WithEvents LblSDCard As System.Windows.Forms.Label
   Friend WithEvents PicGps As System.Windows.Forms.PictureBox
   Friend WithEvents SBLbl_DataSave As System.Windows.Forms.ToolStripStatusLabel
   Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
   Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
   Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
   Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
   Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
   Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
   Friend WithEvents Label19 As System.Windows.Forms.Label
   Friend WithEvents Label20 As System.Windows.Forms.Label
   Friend WithEvents Label24 As System.Windows.Forms.Label
   Friend WithEvents Label23 As System.Windows.Forms.Label
   Friend WithEvents Label22 As System.Windows.Forms.Label
   Friend WithEvents Label21 As System.Windows.Forms.Label
   Friend WithEvents ckbALL As System.Windows.Forms.CheckBox
   Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
   Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
   Friend WithEvents PicExtIn As System.Windows.Forms.PictureBox
   Friend WithEvents PicRev As System.Windows.Forms.PictureBox
   Friend WithEvents PicSpeed As System.Windows.Forms.PictureBox
   Friend WithEvents PicDSM As System.Windows.Forms.PictureBox
   Friend WithEvents Btn_Setting As System.Windows.Forms.Button
   Friend WithEvents lblRecMode2_1 As System.Windows.Forms.Label
   Friend WithEvents lblRecMode2_2 As System.Windows.Forms.Label
   Friend WithEvents ckb_wakimi As System.Windows.Forms.CheckBox
   Friend WithEvents ckb_tancho As System.Windows.Forms.CheckBox
   Friend WithEvents ckb_tabako As System.Windows.Forms.CheckBox
   Friend WithEvents ckb_denwa As System.Windows.Forms.CheckBox
   Friend WithEvents ckb_miken As System.Windows.Forms.CheckBox
   Friend WithEvents ckb_heigan As System.Windows.Forms.CheckBox
   Friend WithEvents ckb_akubi As System.Windows.Forms.CheckBox
   Friend WithEvents PicGraphIcon As System.Windows.Forms.PictureBox
   ''' <summary>
   ''' A WinForms Timer raises Tick on the UI thread, so its handler can touch controls directly,
   ''' but the form stops responding while the handler runs.
   ''' </summary>
   Friend WithEvents Timer_Draw As System.Windows.Forms.Timer
   Friend WithEvents lbl_loadtext As System.Windows.Forms.Label
   Friend WithEvents Pnl_loading As System.Windows.Forms.Panel
   Friend WithEvents Pnl_Hide As System.Windows.Forms.Panel
   Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
   ''' <summary>
   ''' WebView2 exposes CoreWebView2 only after its environment has been initialized, for example by
   ''' EnsureCoreWebView2Async; WebBrowser1 above needs no such step.
   ''' </summary>
   Friend WithEvents WebView21 As Microsoft.Web.WebView2.WinForms.WebView2

   ''' <summary>
   ''' GetTickCount returns milliseconds since system start, and Integer is signed 32-bit. The value
   ''' therefore turns negative after 2,147,483,647 ms (about 24.9 days of uptime) and wraps to 0
   ''' after about 49.7 days. Subtracting two readings taken on either side of the sign change
   ''' overflows Integer when overflow checks are on.
   ''' </summary>
   Private Declare Function GetTickCount Lib "kernel32" () As Integer
End Class
