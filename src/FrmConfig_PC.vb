' Runs a dialog with two modes, chosen by intLoadStatus before the form loads. With 0 it copies a
' temporary SD card folder into a base folder that is recorded in Sys.ini. With any other value it
' shows thumbnails of the recorded tracks and copies the checked tracks' AVI and KML files to a
' folder the user picks. In the second mode Load only arms tim_DspRefresh, whose single tick
' renders a first-frame JPEG per camera-0 AVI through the filter graph in mMGrp when none exist
' yet, then fills ListView1 so that item index i stands for file suffix i. During long loops
' tim_MsgRefresh blinks lblMsg, and DoEvents lets its ticks run.
Imports DirectShowUtility
Imports System.Drawing.Imaging

Friend Class FrmConfig_PC

    ''' <summary>
    ''' Read by Load to pick the mode: 0 shows the save-folder panel, and any other value shows the
    ''' track list and starts thumbnail loading. The caller sets it before the form loads.
    ''' </summary>
    Friend intLoadStatus As Integer					'表示種判定（ファイル保存時０，ＰＣデータ表示遷移時２）
    ''' <summary>
    ''' Picks the subfolder used in btn_SaveData_Click: 0 gives Al, 1 gives Sw, 2 gives Ev, 3 gives
    ''' Sp, and any other value falls back to Al.
    ''' </summary>
    Friend intPlayStatus As Integer					'再生種（０：連続、１：ＳＷ、２：イベント，３：手動）
    Private intCheckNo As Integer                      '選択されたトラック番号
    Private blnNoEvent As Boolean


    Private Sub FrmConfig_PC_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    End Sub
    ''' <summary>
    ''' Filter graph used by PrSubMakeDspThumbnail to open each AVI and hold its first frame for
    ''' capture; that routine destroys it and sets the field to Nothing.
    ''' </summary>
    Private mMGrp As New FilterGraphManager             'ＤｉｒｅｃｔＸインスタンス宣言

    Private Sub FrmConfig_PC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strWinTitle As String


        ' Both timers are stopped first, so neither ticks before the mode below decides which one
        ' should run.
        tim_DspRefresh.Enabled = False							'タイマー遷移禁止
        tim_MsgRefresh.Enabled = False

        '-----ウインドウ表示 --------------------------------------------- 
        strWinTitle = "データ保存"
        ' The nonzero mode gets the wider 850-pixel window. Both branches center the form on
        ' Frm_Main with a 20-pixel shift right, and the save mode sits 100 pixels lower.
        If intLoadStatus <> 0 Then												                'ＰＣデータ表示遷移時
            strWinTitle = "AVI作成"
            Me.Width = 850
            Me.Left = CInt((Frm_Main.Width - Me.Width) / 2) + 20 + Frm_Main.Left
            Me.Top = CInt((Frm_Main.Height - Me.Height) / 2) + Frm_Main.Top
        Else																					'表示種が保存時
            Btn_Close.Left = 557				                                                                        '閉じるボタン位置変更
            Me.Width = 670
            Me.Left = CInt((Frm_Main.Width - Me.Width) / 2) + 20 + Frm_Main.Left
            Me.Top = CInt((Frm_Main.Height - Me.Height) / 2) + 100 + Frm_Main.Top
        End If

        lblTitle.Text = strWinTitle
        ' Moves the video host panel past the right edge, so the filter graph's window, parented
        ' to it later, renders out of view.
        Pnl_View.Left = Me.Width + 100

        '-----パネル遷移 --------------------------------------------- 
        If strWinTitle = "データ保存" Then										        '表示種が保存時
            '-----パネル指定 --------------------------------------------- 
            pnlAviSave.Left = -1 * pnlAviSave.Width					                    'パネル左側配置位置外し
            ' The unused panel is hidden by moving it left of the form by its own width. The form
            ' height is then cut at the bottom of the save panel.
            Me.Height = pnlPCConfig.Top + pnlPCConfig.Height

            '-----画面表示 -----------------------------------------------
            lblSD_ID.Text = Frm_Main.LblSDCard.Text

            'ワークディレクトリ取得
            If Dir(PuFncAppPath() & "Sys.ini") = "Sys.ini" Then				            'ワークディレクトリあり
                ' Sys.ini holds only the base path as UTF-16 text. PrFncChkFolder returns that
                ' path unchanged when the SD-named subfolders exist, otherwise Nothing, which
                ' leaves the text box empty and makes the save button do nothing.
                Me.txtSavePath.Text = PrFncGetSavePath(PuFncAppPath() & "Sys.ini")
                Me.txtSavePath.Text = PrFncChkFolder(Me.txtSavePath.Text)
            Else
                Me.txtSavePath.Text = vbNullString
            End If

            'PC空き容量チェック
            If Me.txtSavePath.Text <> vbNullString Then			                            '保存先の指定あり
                Dim lngHddFree As Integer  '空き容量
                ' The first three characters give the drive root, such as C:\, and the byte count
                ' divided by 1048576 gives megabytes. For example, 1,073,741,824 free bytes gives
                ' 1024, which is under the 2000 limit, so the warning appears.
                lngHddFree = CLng(PuFncGetDrvFree(Me.txtSavePath.Text.Substring(0, 3), 2)) / 1048576
                If lngHddFree < 2000 Then									            '空き容量不足（2000MB未満）時メッセージ出力
                    MessageBox.Show("PCの空き容量が" & lngHddFree & "MB です。" & vbCrLf & _
                        "空き容量を確保してから保存を行ってください。", "ＰＣハードディスク容量確認!!", _
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' Only returns from Load; the form still opens with the path filled in.
                    Exit Sub
                End If
            End If

        Else																			                '表示種が遷移時
            '-----パネル指定 --------------------------------------------- 
            pnlPCConfig.Left = -1 * pnlPCConfig.Width			                            '条件指定パネル左側移動（非表示）
            pnlAviSave.Top = 54
            pnlAviSave.Left = 18
            ' In track mode the list panel fills the form below the title area, and the list is 60
            ' pixels shorter than its panel.
            pnlAviSave.Height = Me.Height - 100
            ListView1.Height = pnlAviSave.Height - 60

            '-----画面表示 -----------------------------------------------
            lblMsg.ForeColor = System.Drawing.SystemColors.Control
            ' tim_MsgRefresh_Tick toggles the text color between this Control color and cyan, so
            ' the loading message blinks.
            lblMsg.Text = "データ読み込み中．．．"

            '------サムネイルファイル読み込みタイマースタート
            tim_DspRefresh.Enabled = True  '読込時間確保
        End If
    End Sub


    Private Sub Btn_Close_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Btn_Close.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns the chosen folder, or Nothing when the dialog is cancelled. Callers compare the
    ''' result with vbNullString, and Visual Basic treats Nothing as equal to the empty string
    ''' there.
    ''' </summary>
    Private Function PrFncSelectFolder() As String
        Dim dialogFolder As New FolderBrowserDialog()

        ' ダイアログの説明文
        dialogFolder.Description = "フォルダを指定してください。"
        ' ルートディレクトリ
        dialogFolder.RootFolder = System.Environment.SpecialFolder.Desktop
        ' デフォルトで選択するフォルダ
        dialogFolder.SelectedPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
        ' TRUE の場合は新規ボタンを表示する
        dialogFolder.ShowNewFolderButton = True

        ' 実際の処理
        If dialogFolder.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Console.WriteLine(dialogFolder.SelectedPath)
            PrFncSelectFolder = dialogFolder.SelectedPath
        Else
            PrFncSelectFolder = Nothing
        End If
        ' ダイアログの廃棄
        dialogFolder.Dispose()
        dialogFolder = Nothing
    End Function

    '--PuFrmConfigPC　参照ボタン処理
    '	"機能	：PC内保存ディレクトリ選択処理
    '	"
    '	"作成日	：2017/05/15
    '	"更新日	：2017/05/15

    Private Sub btnBrowse1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnBrowse1.Click
        Dim strPath As String	'データ保存先フォルダ


        ' A cancelled dialog yields Nothing, which the next comparison treats as empty, so no
        ' folder is created.
        strPath = PrFncSelectFolder()
        If strPath <> vbNullString Then													                '保存フォルダ名取得
            ' A trailing backslash is ensured so the folder name appended below becomes a child of
            ' the chosen folder.
            If strPath.Substring(strPath.Length - 1) <> "\" Then
                strPath += "\"
            End If

            ' vbNo equals DialogResult.No, so any answer other than No goes ahead.
            If MessageBox.Show("「" & strPath & " 」" & "に保存フォルダを作成し、録画データを保存しますがよろしいですか？", _
                "SDカードデータ保存先作成", MessageBoxButtons.YesNo, MessageBoxIcon.None) <> vbNo Then

                ' The product name picks the name of the base folder created inside the chosen
                ' one. This base, without a trailing backslash, is the value that gets stored.
                Select Case My.Application.Info.ProductName
                    Case "SmartDriveView"
                        strPath += "smartdrive_v"
                    Case Else
                        strPath += "isafe_v"
                End Select

                ' Folders are created parent first: the base, then the SD-name folder, then its
                ' Al, Ev, Sw and Sp children, which is the set PrFncChkFolder later requires. For
                ' example, choosing D:\rec with SD name X gives D:\rec\<base>\X\Al and its
                ' siblings.
                PrFncMakeFolder(strPath)                                                        '保存フォルダ作成
                Dim strSubPath As String = strPath & "\" & lblSD_ID.Text
                PrFncMakeFolder(strSubPath)                                                     'SD名称フォルダ作成
                strSubPath = strPath & "\" & lblSD_ID.Text & "\Al"
                PrFncMakeFolder(strSubPath)                                                     'SD名称フォルダ作成
                strSubPath = strPath & "\" & lblSD_ID.Text & "\Ev"
                PrFncMakeFolder(strSubPath)                                                     'SD名称フォルダ作成
                strSubPath = strPath & "\" & lblSD_ID.Text & "\Sw"
                PrFncMakeFolder(strSubPath)                                                     'SD名称フォルダ作成
                strSubPath = strPath & "\" & lblSD_ID.Text & "\Sp"
                PrFncMakeFolder(strSubPath)                                                     'SD名称フォルダ作成
                ' Stores the base path in Sys.ini and shows the same string in the text box, since
                ' PrFncSetSavePath returns its second argument.
                txtSavePath.Text = PrFncSetSavePath(PuFncAppPath() & "Sys.ini", strPath)							'保存先フォルダ書込
            End If
        End If
    End Sub

    '--PrFncMakeFolder　ディレクトリ生成処理
    '	"機能	：ディレクトリ生成処理
    '	"
    '	"作成日	：2015/08/24
    '	"更新日	：2015/08/24
    '	"戻り値	：True - データ設定成功/False - データ設定失敗
    Private Function PrFncMakeFolder(pstrPath As String) As Boolean
        Dim FblnReturn As Boolean

        FblnReturn = False

        ' Creates the folder only when Dir finds no directory entry with that name, and returns
        ' True in that case. It returns False when the folder already exists; the callers in this
        ' form ignore the result.
        If Dir(pstrPath, FileAttribute.Directory) = vbNullString Then	            'フォルダなし時
            PuSubMkDir(pstrPath)											                    'フォルダ作成
            FblnReturn = True
        End If

        Return FblnReturn
    End Function
    '--PrFncChkFolder　デフォルトディレクトリ存在確認処理
    '	"機能	：デフォルトディレクトリ存在確認処理
    '	"
    '	"作成日	：2017/09/19
    '	"更新日	：2017/09/19
    '	"戻り値	：パス - パスあり/Nothing - パスなし
    Private Function PrFncChkFolder(pstrPath As String) As String
        ' Returns pstrPath unchanged, not its backslash form, only when the base folder exists and
        ' all four of Al, Ev, Sw and Sp exist under the SD name. If the SD folder is missing the
        ' user is asked first, and answering No gives Nothing.
        Dim strReturn As String
        Dim strBasePath As String

        strReturn = Nothing

        ' Adding a missing backslash lets the SD name and subfolder names be joined directly:
        ' D:\rec becomes D:\rec\ and then D:\rec\X\Al.
        If pstrPath.Substring(pstrPath.Length - 1) = "\" Then	                                                    'デフォルトパス末尾\
            strBasePath = pstrPath
        Else
            strBasePath = pstrPath + "\"
        End If

        With strBasePath
            If Dir(.ToString, FileAttribute.Directory) <> vbNullString Then	                                        'デフォルトパス存在時
                ' The prompt appears only when the SD-named folder itself is missing. If that
                ' folder exists but lacks a subfolder, no prompt is shown and the check below
                ' gives Nothing.
                If Dir(.ToString + lblSD_ID.Text, FileAttribute.Directory) = vbNullString Then	                            'SD名称保存フォルダー無し
                    If MessageBox.Show("「" & .ToString & " 」" & "に保存フォルダを作成し、録画データを保存しますがよろしいですか？", _
                        "SDカードデータ保存先作成 ( SD名称追加 ) ", MessageBoxButtons.YesNo, MessageBoxIcon.None) = vbNo Then
                        ' Exit Function returns the implicit function result, which is Nothing, so
                        ' the caller leaves the save path empty.
                        Exit Function
                    End If

                    Dim strPath As String = .ToString & lblSD_ID.Text	'データ保存先フォルダ

                    PrFncMakeFolder(strPath)                                        'SD名称フォルダ作成
                    strPath = .ToString & lblSD_ID.Text & "\Al"
                    PrFncMakeFolder(strPath)                                        'SD名称フォルダ作成
                    strPath = .ToString & lblSD_ID.Text & "\Ev"
                    PrFncMakeFolder(strPath)                                        'SD名称フォルダ作成
                    strPath = .ToString & lblSD_ID.Text & "\Sw"
                    PrFncMakeFolder(strPath)                                        'SD名称フォルダ作成
                    strPath = .ToString & lblSD_ID.Text & "\Sp"
                    PrFncMakeFolder(strPath)                                        'SD名称フォルダ作成
                End If
                ' The subfolders are checked again after creation, so a failed or partial creation
                ' also gives Nothing.
                If Dir(.ToString & lblSD_ID.Text & "\Al", FileAttribute.Directory) <> vbNullString AndAlso _
                    Dir(.ToString & lblSD_ID.Text & "\Ev", FileAttribute.Directory) <> vbNullString AndAlso _
                    Dir(.ToString & lblSD_ID.Text & "\Sw", FileAttribute.Directory) <> vbNullString AndAlso _
                    Dir(.ToString & lblSD_ID.Text & "\Sp", FileAttribute.Directory) <> vbNullString Then					            'デフォルトパス＋（SD名称）にファイルあり
                    strReturn = pstrPath
                End If
            End If
        End With

        Return strReturn
    End Function
    '--PrFncGetSavePath　録画データ保存先ディレクトリ設定呼び出し処理
    '	"機能	：録画データ保存先ディレクトリ設定呼び出し処理
    '	"
    '	"作成日	：2015/12/24
    '	"更新日	：2015/12/24
    '	"戻り値	：存在しない-なし／上記-有
    Private Function PrFncGetSavePath(ByVal pstrPath As String) As String
        Dim strReturn As String
        Dim bHead() As Byte												                            '1バイト読込変数

        ' Reads the whole file and decodes it as UTF-16 little-endian, the same encoding
        ' PrFncSetSavePath writes, so the path comes back exactly as stored.
        bHead = System.IO.File.ReadAllBytes(pstrPath) 					                            '読込データ
        strReturn = System.Text.Encoding.Unicode.GetString(bHead)
        Return strReturn
    End Function

    '--PrFncSetSavePath　録画データ保存先ディレクトリ設定処理
    '	"機能	：録画データ保存先ディレクトリ設定処理
    '	"
    '	"作成日	：2015/12/24
    '	"更新日	：2015/12/24
    '	"戻り値	：ディレクトリ-設定／空-なし
    Private Function PrFncSetSavePath(ByVal pstrPath As String, ByVal pstrSource As String) As String
        Dim bHead() As Byte									                        '1バイト読込変数

        ' Overwrites the whole file with the path as UTF-16 bytes, two per character and with no
        ' byte-order mark. For example, D:\rec\x has 8 characters and becomes 16 bytes.
        bHead = System.Text.Encoding.Unicode.GetBytes(pstrSource)						                            '読込データ
        System.IO.File.WriteAllBytes(pstrPath, bHead)                                  'デフォルトパスにファイル書込
        PrFncSetSavePath = pstrSource

    End Function

    '--btn_AviOut_Click　AVI保存処理
    '	"機能	：指定トラックのAVIファイルを保存先フォルダへコピーする
    '	"
    '	"作成日	：2017/06/5
    '	"更新日	：2017/06/5
    Private Sub btn_AviOut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btn_AviOut.Click
        Dim strDstPath As String
        Dim strSorPath As String
        Dim strOutPath As String
        Dim strPath As String
        Dim intFolderNo As Integer

        ' Nothing happens unless at least one track is checked.
        If ListView1.CheckedItems.Count <> 0 Then
            Dim folderBrowser As New FolderBrowserDialog()
            ' ダイアログの説明文
            folderBrowser.Description = "フォルダを指定してください。"
            ' ルートディレクトリ
            folderBrowser.RootFolder = System.Environment.SpecialFolder.Desktop
            ' デフォルトで選択するフォルダ
            folderBrowser.SelectedPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
            ' TRUE の場合は新規ボタンを表示する
            folderBrowser.ShowNewFolderButton = True

            ' 実際の処理
            If folderBrowser.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Console.WriteLine(folderBrowser.SelectedPath)

                ' The two action buttons are disabled because the loop below calls DoEvents, and
                ' another click could otherwise start a second copy.
                btn_AviOut.Enabled = False												                        '作成ボタン以外使用不可
                btn_SelectAll.Enabled = False
                lblMsg.Text = "AVIファイル作成中..."
                Me.Refresh()													                        'フォームリフレッシュ

                strOutPath = "Al"

                ' The destination is the chosen folder, then the SD label folder unless the label
                ' is blank or already appears in the path, then Al plus the first 14 characters of
                ' the current title. For example, D:\out with label X gives D:\out\X\Al followed
                ' by those 14 characters.
                strDstPath = folderBrowser.SelectedPath & "\"
                If Trim(Frm_Main.LblSDCard.Text) <> vbNullString AndAlso strDstPath.IndexOf(Frm_Main.LblSDCard.Text) < 0 Then
                    strDstPath = strDstPath & Frm_Main.LblSDCard.Text & "\"
                End If
                strDstPath = strDstPath & strOutPath & Sys.strAllTitle(Sys.MkAvi.intArrayNo).Substring(0, 14)						'AVI保存フォルダ作成

                ' If that folder exists, the names (1), (2) and so on are tried until one is free.
                ' When both the plain name and (1) exist, the result ends in (2).
                If Dir(strDstPath, vbDirectory) <> vbNullString Then                                                            '保存ファイル名（フォルダ）が既に存在している場合
                    intFolderNo = 0
                    Dim strBasePath As String = strDstPath
                    Do
                        intFolderNo = intFolderNo + 1
                        strDstPath = strBasePath & "(" & intFolderNo.ToString & ")"
                    Loop While Dir(strDstPath, vbDirectory) <> vbNullString
                End If

                If lblMsg.Text = "AVIファイル作成中..." Then
                    lblMsg.Text = "しばらくお待ちください..."
                Else
                    lblMsg.Text = "AVIファイル作成中..."
                End If
                ' The 1-second tim_MsgRefresh toggles the message color, and its ticks run during
                ' the DoEvents calls in the copy loop.
                lblMsg.ForeColor = System.Drawing.SystemColors.Control
                lblMsg.Update()
                With tim_MsgRefresh
                    .Interval = 1000                                                    'インターバル設定
                    .Enabled = True													    '遷移開始
                End With


                ' The destination folder is created before copying, because File.Copy does not
                ' create folders.
                PuSubMkDir(strDstPath)											                        '保存フォルダー作成

                ' Each checked item's index is the track number in the file names, matching the
                ' order in which PrSubSetTrackData added the items. Item 2 copies the _0_2.avi
                ' file, the _1_2.avi file when the camera mode is not 0, and the _0_2.kml file;
                ' existing files of the same name are overwritten.
                For Each disp As ListViewItem In ListView1.Items												        'リストビュー残り数分繰り返す
                    If disp.Checked = True Then                                         'アイテムにチェックの場合
                        strSorPath = Sys.MkAvi.strSavePath & Sys.strAllTitle(Sys.MkAvi.intArrayNo).Substring(0, 14) & "_" & 0 & "_" & disp.Index & ".avi"
                        strPath = strDstPath & "\" & Sys.strAllTitle(Sys.MkAvi.intArrayNo).Substring(0, 14) & "_" & 0 & "_" & disp.Index & ".avi"
                        System.IO.File.Copy(strSorPath, strPath, True)
                        If Sys.intCameraMode(Sys.MkAvi.intArrayNo) <> 0 Then
                            strSorPath = Sys.MkAvi.strSavePath & Sys.strAllTitle(Sys.MkAvi.intArrayNo).Substring(0, 14) & "_" & 1 & "_" & disp.Index & ".avi"
                            strPath = strDstPath & "\" & Sys.strAllTitle(Sys.MkAvi.intArrayNo).Substring(0, 14) & "_" & 1 & "_" & disp.Index & ".avi"
                            System.IO.File.Copy(strSorPath, strPath, True)
                        End If
                        strSorPath = Sys.MkAvi.strSavePath & Sys.strAllTitle(Sys.MkAvi.intArrayNo).Substring(0, 14) & "_" & 0 & "_" & disp.Index & ".kml"
                        strPath = strDstPath & "\" & Sys.strAllTitle(Sys.MkAvi.intArrayNo).Substring(0, 14) & "_" & 0 & "_" & disp.Index & ".kml"
                        System.IO.File.Copy(strSorPath, strPath, True)
                        System.Windows.Forms.Application.DoEvents()
                    End If
                Next

                tim_MsgRefresh.Enabled = False
                lblMsg.ForeColor = System.Drawing.SystemColors.Control
                lblMsg.Text = "作成終了"
                MessageBox.Show("ファイル作成終了しました。", "作成終了", MessageBoxButtons.OK, MessageBoxIcon.None)
                Me.Close()
            End If
            ' Also reached when the folder dialog is cancelled, in which case the form stays open.
            btn_AviOut.Enabled = True
            btn_SelectAll.Enabled = True
            folderBrowser.Dispose()
            folderBrowser = Nothing

        End If
    End Sub
    ''' <summary>
    ''' Returns a new w by h bitmap owned by the caller, with the image scaled to fit entirely and
    ''' centered on white. Example: 640x480 into 143x80 uses scale min(0.223, 0.167) = 0.167, so the
    ''' image is drawn at 107x80 at x 18, y 0.
    ''' </summary>
    Public Function SubFncCreateThumbnail(ByVal image As System.Drawing.Image,
                                 ByVal w As Integer, ByVal h As Integer) As System.Drawing.Image
        '指定のサイズの空のImageオブジェクトを作成
        Dim canvas As New System.Drawing.Bitmap(w, h)

        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(canvas)

        '背景色で塗りつぶし
        Using brush As New System.Drawing.SolidBrush(System.Drawing.Color.White)
            g.FillRectangle(brush, 0, 0, w, h)
        End Using

        'サムネイルの一番長い部分がWかHにピッタリ等しくなる倍率を求める
        Dim scale As Double = Math.Min(CDbl(w) / CDbl(image.Width), CDbl(h) / CDbl(image.Height))

        '画像サイズをcalcSizeにする
        Dim calcSize As New System.Drawing.Size(CInt(image.Width * scale), CInt(image.Height * scale))

        'canvasの中央に描画するための起点を計算
        Dim dstX As Integer = (w - calcSize.Width) \ 2
        Dim dstY As Integer = (h - calcSize.Height) \ 2

        '画像を縮小して描画
        g.DrawImage(image, dstX, dstY, calcSize.Width, calcSize.Height)

        '後始末
        g.Dispose()
        Return canvas

    End Function
    '----------------------------------------------------------'
    '  トラックサムネール処理
    '----------------------------------------------------------'
    Private Sub PrSubSetTrackData()
        Dim i As Integer
        Dim strPath As String
        Dim intWidth, intHight As Integer

        strPath = Sys.MkAvi.strSavePath & "thumb\"

        ' Masking with 12 keeps the bits of value 4 and 8, and only a result of exactly 8 gives
        ' the 143-pixel width. So a mode of 9 gives 143, while 12 or 13 give 142; the height is 80
        ' either way.
        If (Sys.MkAvi.intRecMode And 12) = 8 Then			        '解析モード時
            intWidth = 143												                    'サムネール幅
            intHight = 80												                    'サムネール高さ
        Else															                    '移動体モード時
            intWidth = 142												                    'サムネール幅
            intHight = 80												                    'サムネール高さ
        End If

        'サムネールファイル存在するか？
        If System.IO.Directory.Exists(strPath) = False Then					                'ファイルが存在しない場合
            lblMsg.ForeColor = Color.Red
            lblMsg.Text = "当該フォルダがありません"						                'ステータスバーへメッセージ表示
            Exit Sub
        End If

        Dim files As String() = System.IO.Directory.GetFiles(strPath, "*.jpg")			    '指定されたトラックが含まれている画像枚数取得

        If files.Length = 0 Then 																			                        '画像枚数ゼロの場合 
            lblMsg.ForeColor = Color.Red
            lblMsg.Text = "当該ファイルがありません。"								                '情報パネル表示（メッセージ）
            Exit Sub
        End If

        ' The image list size is set before any image is added, and the thumbnails are drawn at
        ' exactly this size.
        ImageList1.ImageSize = New Size(intWidth, intHight)					                '画像の横幅をＩｍａｇｅＬｉｓｔへセット
        ListView1.LargeImageList = ImageList1

        'サムネール表示
        For i = 0 To files.Length - 1											            'ビューにサムネイルデータ表示
            ' The JPEG name is rebuilt from the prefix before _0_ with i as its suffix, so images
            ' load in track order 0, 1, 2 rather than in GetFiles order, where _0_10 can sort
            ' before _0_2. List item i then uses image i.
            Dim j As Integer = files(i).LastIndexOf("_0_")
            Dim NewFolder As String = files(i).Substring(0, j) & "_0_" & i.ToString & ".jpg"
            If PuFncFileExist(NewFolder) = True Then
                Dim bmp As System.Drawing.Image = System.Drawing.Image.FromFile(IO.Path.GetFullPath(NewFolder))
                Dim thumb As System.Drawing.Image = SubFncCreateThumbnail(bmp, intWidth, intHight)
                ' The list is given its own copy, as Windows' ImageList makes one: thumb is disposed below.
                ImageList1.Images.Add(CType(thumb.Clone(), System.Drawing.Image))
                ' Captions are one-based, so image and item index 0 show as Track 1.
                ListView1.Items.Add("Track " & (i + 1).ToString, i)
                bmp.Dispose()
                thumb.Dispose()
            Else
                MessageBox.Show("ファイルがありません。", "", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If
            ' DoEvents on every other file keeps the form painting and lets the blink timer tick
            ' during loading.
            If i Mod 2 = 0 Then
                System.Windows.Forms.Application.DoEvents()                             'イベント強制終了
            End If
        Next

        ' Checkboxes are turned on only after all items exist.
        ListView1.CheckBoxes = True
        lblMsg.ForeColor = SystemColors.Control
        lblMsg.Text = "保存したいトラックを選択してください。"				            'ステータスバーへメッセージ表示
    End Sub

    Private Sub ListView1_ItemCheck(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs) Handles ListView1.ItemCheck
    End Sub

    Private Sub ListView1_ItemChecked(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView1.ItemChecked
        ' The button caption follows the checks: with no check it reads select-all, and with any
        ' check it reads clear-all. btn_SelectAll_Click reads that caption to choose its action.
        If ListView1.CheckedItems.Count = 0 Then
            lblMsg.ForeColor = SystemColors.Control
            lblMsg.Text = "保存したいトラックを選択してください。"
            btn_SelectAll.Text = "すべて選択"
        Else
            lblMsg.ForeColor = SystemColors.Control
            lblMsg.Text = "保存ボタンを押すと動画変換（AVI）を開始します。"
            btn_SelectAll.Text = "すべてクリア"
        End If
    End Sub
    '--リストビュークリア処理
    '	"機能	：個別埋め込み時リストのチェックマークをクリアにする
    '	"
    '	"作成日	：2018/12/03
    '	"更新日	：2018/12/03
    Private Sub PrSubListView_CheckClear()
        Dim dispListData As System.Windows.Forms.ListViewItem 	    'リストビューアイテム

        For Each dispListData In ListView1.Items					        'リストビュー残り数分繰り返す

            ' Unchecking each item raises ItemChecked, so the message and the button caption
            ' update as well.
            If dispListData.Checked = True Then										'チェックあり時
                dispListData.Checked = False										    'チェックマークオフ
            End If

        Next dispListData
    End Sub

    Private Sub PrSubListView_ALLCheck(ByVal pblnSet As Boolean)

        For Each disp As ListViewItem In ListView1.Items
            disp.Checked = pblnSet
        Next
    End Sub
    Private Sub PrSubListView_Check_On(ByVal pintStart As Integer, ByVal pintEnd As Integer)
        Dim i As Integer

        ' The bounds are inclusive; an index beyond the list raises ArgumentOutOfRangeException.
        For i = pintStart To pintEnd
            ListView1.Items.Item(i).Checked = True
        Next i

    End Sub
    '-----表示内容更新毎秒タイマー処理 ----------------------------------------- 
    '	作成日	：2017/07/07
    '	更新日   	：2017/07/07
    Private Sub tim_DspRefresh_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tim_DspRefresh.Tick
        ' The timer fires once: it is disabled first so it does not tick again while the long work
        ' below pumps messages through DoEvents.
        tim_DspRefresh.Enabled = False											                        'タイマー遷移禁止

        With tim_MsgRefresh
            .Interval = 1000                                                    'インターバル設定
            .Enabled = True													    '遷移開始
        End With


        '保存対象フォルダー生成
        If PuFncDirExist(Sys.MkAvi.strSavePath & "thumb") = False Or Dir$(Sys.MkAvi.strSavePath & "thumb\*.jpg") = vbNullString Then
            PrSubMakeDspThumbnail(Sys.MkAvi.strSavePath)
        End If
        PrSubSetTrackData()


        ' Stops the blinking once the list is filled.
        tim_MsgRefresh.Enabled = False
    End Sub

    Private Sub btn_SaveData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btn_SaveData.Click
        '保存処理
        If txtSavePath.Text <> vbNullString Then										'保存先の指定あり
            Dim strWorkSD As String

            '保存パス生成
            strWorkSD = Frm_Main.LblSDCard.Text & "\"
            Select Case intPlayStatus
                Case 0
                    strWorkSD = strWorkSD & "Al\"
                Case 1
                    strWorkSD = strWorkSD & "Sw\"
                Case 2
                    strWorkSD = strWorkSD & "Ev\"
                Case 3
                    strWorkSD = strWorkSD & "Sp\"
                Case Else
                    strWorkSD = strWorkSD & "Al\"
            End Select

            Dim strSrcFolder As String
            Dim strDstFolder As String

            ' The temporary copy for the current title goes to the base path plus, in that
            ' example, X\Sw\ and the title.
            strSrcFolder = Sys.strTempDir & "SdTemp" & "\" & Sys.strAllTitle(Sys.MkAvi.intArrayNo)
            strDstFolder = txtSavePath.Text & "\" & strWorkSD & Sys.strAllTitle(Sys.MkAvi.intArrayNo)
            Dim FjStrFind As String = strDstFolder
            Dim FjIntFolderNo As Integer = 0
            ' The plain name is tried first, then suffixes _01, _02 and so on; past 99 the "00"
            ' format gives three digits, such as _100.
            Do
                If PuFncDirExist(FjStrFind) = False Then																						                    'フォルダ存在しない時
                    Exit Do
                End If
                FjIntFolderNo = FjIntFolderNo + 1																					                'フォルダ番号+1
                FjStrFind = txtSavePath.Text & "\" & strWorkSD & Sys.strAllTitle(Sys.MkAvi.intArrayNo) & "_" & FjIntFolderNo.ToString("00")							                    'フォルダ番号+1
            Loop
            strDstFolder = FjStrFind
            Call PuSubCopyFolder(strSrcFolder, strDstFolder)

            MessageBox.Show("データの保存が終了しました。", _
            "データ保存終了", MessageBoxButtons.OK, MessageBoxIcon.None)


            Me.Close()
        End If
    End Sub
    '-----------------------------------------------------------------------'
    '     Ｄｉｒｅｃｔｘフィルタでサムネール作成処理
    '-----------------------------------------------------------------------'
    Private Sub PrSubMakeDspThumbnail(ByVal pstrPath As String)
        Dim strFolder() As String
        Dim strWork As String
        Dim i As Integer

        '------サムネールデスクトップ作成
        If Dir(pstrPath & "*.avi") <> vbNullString Then							'変換対象ファイル及び、変換情報ファイルが有る場合
            'フォーマットフォルダー生成
            PuSubMkDir(pstrPath & "thumb")

            'サムネイル画像DirectShowで生成
            strFolder = System.IO.Directory.GetFiles(pstrPath, "*_0_*.avi", System.IO.SearchOption.AllDirectories)
            For i = 0 To strFolder.Length - 1										'トラック数分繰り返し
                'DirectShow再生
                With mMGrp
                    .OpenFile(strFolder(i))												'ファイルオープン
                    .SetParentWindow(Pnl_View, True)								    '親ウィンドウハンドル設定
                    ' Pausing makes the graph hold the first frame, so GetCurrentImage has a frame
                    ' to return.
                    .Pause()														'一番目のフレームで停止
                End With

                ' Drops .avi and inserts \thumb before the file name, so C:\w\T_0_3.avi becomes
                ' C:\w\thumb\T_0_3.jpg.
                strWork = strFolder(i).Substring(0, strFolder(i).Length - 4)
                strWork = strWork.Insert(strWork.LastIndexOf("\"), "\thumb")
                ' Kind 1 selects the reduced-size output in PrSubMkJpg_Export.
                Call PrSubMkJpg_Export(mMGrp, strWork & ".jpg", 1)					'JPGファイル保存
                If i Mod 2 = 0 Then
                    System.Windows.Forms.Application.DoEvents()							    'イベント強制終了
                End If
            Next

            'Ｄｉｒｅｃｔｘフィルタ削除
            mMGrp.Destroy()
            ' The graph is released after the last file has been captured.
            mMGrp = Nothing
        End If
    End Sub

    '-----------------------------------------------------------------------'
    '     ＪＰＧファイル生成処理
    '-----------------------------------------------------------------------'
    Private Sub PrSubMkJpg_Export(ByVal pGrp As FilterGraphManager, ByVal pstrFilePath As String, ByVal pintKind As Integer)
        ' Captures the paused frame into unmanaged memory and wraps it as a bitmap. It then copies
        ' that into a resized managed bitmap, saves the copy as JPEG and frees the buffer.
        Dim lngBuffSize As Integer
        Dim lngWidth As Integer
        Dim lngHeight As Integer

        Dim MpIntptr As IntPtr
        '------画像取得

        pGrp.IBasicVideo2.GetCurrentImage(lngBuffSize, IntPtr.Zero)					    'データサイズ取得
        MpIntptr = Runtime.InteropServices.Marshal.AllocHGlobal(lngBuffSize)			'イメージキャプチャー用バッファー確保
        pGrp.IBasicVideo2.GetCurrentImage(lngBuffSize, MpIntptr)						'画像取得
        pGrp.IBasicVideo2.get_SourceWidth(lngWidth)						                '画素数取得
        pGrp.IBasicVideo2.get_SourceHeight(lngHeight)


        'ビットマップ生成
        Dim Bm As New Bitmap(lngWidth, lngHeight, -4 * lngWidth, PixelFormat.Format32bppRgb, IntPtr.Add(MpIntptr, lngBuffSize - 4 * lngWidth))
        Dim b As Bitmap
        Select Case pintKind
            Case 0																	'フル画素時
                ' New Bitmap(Bm, w, h) draws a copy, so b no longer depends on the unmanaged
                ' buffer freed below.
                b = New Bitmap(Bm, lngWidth, lngHeight)
            Case Else
                ' Examples: 1280x720 takes the quarter branch and becomes 320x180; 640x480 takes
                ' the half branch and becomes 320x244.
                If lngWidth > 640 Then												'３２０設定可能な場合
                    b = New Bitmap(Bm, lngWidth / 4, lngHeight / 4)					'縮小率　１/４でリサイズ
                Else																'３２０設定不可能な場合
                    b = New Bitmap(Bm, lngWidth / 2, lngHeight / 2 + 4)				'縮小率　１/２でリサイズ
                End If
        End Select

        b.Save(IO.Path.GetFullPath(pstrFilePath), Imaging.ImageFormat.Jpeg)								'ファイル出力
        ' The buffer is freed only after b, which holds copied pixels, has been saved. Bm still
        ' points at this memory but is not used again before it is disposed.
        Runtime.InteropServices.Marshal.FreeHGlobal(MpIntptr)						'イメージキャプチャー用バッファー解放

        'イメージの解放
        Bm.Dispose()													            'ビットマップ用バッファー解放
        b.Dispose()													                'ビットマップ用バッファー解放

        Bm = Nothing
        b = Nothing

    End Sub

    Private Sub btn_SelectAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btn_SelectAll.Click

        Dim blnCheckSet As Boolean

        ' The caption acts as the state: the select-all text checks every item and flips to the
        ' clear-all text, and any other caption unchecks all items.
        If btn_SelectAll.Text = "すべて選択" Then
            blnCheckSet = True
            btn_SelectAll.Text = "すべてクリア"
        Else
            blnCheckSet = False
            btn_SelectAll.Text = "すべて選択"
        End If

        PrSubListView_ALLCheck(blnCheckSet)


    End Sub

    Private Sub tim_MsgRefresh_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tim_MsgRefresh.Tick
        ' Toggles between the Control color and cyan on each tick. Refresh repaints at once, so
        ' the blink shows even while busy loops are running DoEvents.
        If lblMsg.ForeColor = SystemColors.Control Then
            lblMsg.ForeColor = Color.Cyan
        Else
            lblMsg.ForeColor = SystemColors.Control
        End If
        lblMsg.Refresh()
    End Sub
End Class
