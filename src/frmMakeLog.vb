' Drives the daily driving-report workflow: btnOK_Click prepares a folder under local application
' data, extracts the Excel template if absent, has Frm_Main write the CSV drive log, then starts
' tmr_DataSet. The timer tick reads the company, office, driver and vehicle lists from the
' template's settings sheet into the combo boxes and enables Panel2. BtnSearch_Click loads the
' chosen day's CSV records into DvLog and turns them into editable stop rows in DataGridView1.
' BtnSave_Click validates the grid, writes it into a copy of the template through late-bound Excel
' automation, and saves it under a unique name. The xl* fields hold one open workbook at a time,
' so every PrSubXlsOpen or PrSubXlsOpen_Report must be matched by a PrSubXlsClose before the next
' open.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Public Class frmMakeLog

    '**************************************************************************
    '   機能        : 定数
    '   備考        :
    '**************************************************************************
    Private Const DEF_FILE_NAME_BASE As String = "運転日報.xls"                        '出力元テンプレートファイル名
    ''' <summary>
    ''' Written by Frm_Main.PuFncMkCsvTravel2 in btnOK_Click and read back line by line in
    ''' BtnSearch_Click, both from the same application-data folder.
    ''' </summary>
    Private Const DEF_FILE_NAME_LOG As String = "DV0001.csv"                           'ログファイル名
    ''' <summary>
    ''' Compared with the number in cell I2 of the template's settings sheet on each timer tick; any
    ''' other value, including a blank cell read as 0, makes the tick replace the template from
    ''' resources.
    ''' </summary>
    Private Const DEF_XLS_FILE_VER As Integer = 101                                    'テンプレートファイルバージョン
    ''' <summary>
    ''' Size of DvLog's first dimension; BtnSearch_Click copies CSV fields by position, so a line
    ''' with more than this many fields would index past the array.
    ''' </summary>
    Private Const DEF_CNT_CSV_ITEM As Integer = 18                                     'ログファイル カラム数

    ''' <summary>
    ''' Zero-based field positions within one CSV line and within DvLog's first index; the counter
    ''' methods also read fields 4 to 9 by literal number, so renumbering these constants does not
    ''' move those reads.
    ''' </summary>
    Private Const DEF_COL_NO_DAY_ON As Integer = 0      '出発日付
    Private Const DEF_COL_NO_TIME_ON As Integer = 1     '出発時刻
    Private Const DEF_COL_NO_DAY_OFF As Integer = 2     '到着日付
    Private Const DEF_COL_NO_TIME_OFF As Integer = 3    '到着時刻
    Private Const DEF_COL_NO_MILEAGE As Integer = 4     '走行距離
    Private Const DEF_COL_NO_CNT_SHOCK As Integer = 5   '振動回数(TV)
    Private Const DEF_COL_NO_CNT_SW As Integer = 6      '振動回数(スイッチ)

    Private Const DEF_COL_NO_TIME_IDL As Integer = 7    'アイドリング時間
    Private Const DEF_COL_NO_TIME_OVER As Integer = 8   '最高速度超過時間
    Private Const DEF_COL_NO_CNT_OVER As Integer = 9    '回数(オーバースピード)
    Private Const DEF_COL_NO_CNT_SAFE As Integer = 10   '回数(急加速)
    Private Const DEF_COL_NO_SPEED_MAX As Integer = 11  '速度
    Private Const DEF_COL_NO_SPEED_AVE As Integer = 12  '速度平均

    ''' <summary>
    ''' Fields 13 to 17 are summed only when mintModel is 4.
    ''' </summary>
    Private Const DEF_COL_NO_DSM_SLEEP As Integer = 13    '居眠り判定
    Private Const DEF_COL_NO_DSM_MOVE As Integer = 14     '移動判定
    Private Const DEF_COL_NO_DSM_CLOSE As Integer = 15    '閉眼判定
    Private Const DEF_COL_NO_DSM_LOOK As Integer = 16     '脇見判定
    Private Const DEF_COL_NO_DSM_CNT As Integer = 17      '回数

    '**************************************************************************
    '   機能        : 変数
    '   備考        :
    '**************************************************************************
    Public gintEditKindNo As Integer                                        'EDIT内容
    ''' <summary>
    ''' Filled from the settings sheet on the timer tick and from txtCorporate just before saving;
    ''' PrSubSaveItemData and PrSubXlsSetCellData write it to cell C2.
    ''' </summary>
    Public gstrCorporate As String                                          '会社名
    ''' <summary>
    ''' These arrays come from PrFncXlsGetCellData, which always leaves one unused trailing element,
    ''' so a length above 1 means at least one value was read.
    ''' </summary>
    Public gstrOffice() As String                                           '営業所名
    Public gstrDriver() As String                                           'ドライバー
    Public gstrCarNo() As String                                            '車両
    ''' <summary>
    ''' Button1 to Button3 in fixed order, so Btns_Click can pass a button's position as
    ''' gintEditKindNo.
    ''' </summary>
    Private Btns As Button()
    ''' <summary>
    ''' Indexed (field, record); records are the last dimension because ReDim Preserve can only grow
    ''' the last one.
    ''' </summary>
    Private DvLog(,) As String                                              '対象日付ドライブログ
    ''' <summary>
    ''' Set only in btnOK_Click; the timer tick, search and save all build paths from it, so they
    ''' rely on btnOK_Click having run first.
    ''' </summary>
    Dim strAppDataPath As String


    '##変数追加
    Private xlApp As Object
    ''' <summary>
    ''' Together with xlApp these hold the single Excel session; xlSheet is repointed by several
    ''' methods, so each writer acts on whichever sheet was assigned last.
    ''' </summary>
    Private xlBooks As Object
    Private xlBook As Object
    Private xlSheets As Object
    Private xlSheet As Object
    '##

    '**************************************************************************
    '   機能        : フォームイニシャライズ処理
    '   関数名      :
    '   引数        :
    '   戻り値      :
    '   備考        :
    '**************************************************************************
    Private Sub frmMakeLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load                         'フォーム起動
        ' Parks the result panel just off the left edge so only the confirmation panel shows at
        ' start-up.
        With Panel2                                                                                             '完了パネル
            .Left = -.Width - 20
        End With
        ' Sizes the form to Panel1 plus a 40-pixel margin on each axis, after placing Panel1 at a
        ' 20-pixel inset.
        With Panel1                                                                                             '確認パネル
            .Top = 20
            .Left = 20
            Me.Width = .Width + 80
            Me.Height = .Height + 80
            .Visible = True
        End With
        ' Centres the form over Frm_Main, shifted 20 pixels to the right.
        Me.Left = CInt((Frm_Main.Width - Me.Width) / 2) + 20 + Frm_Main.Left
        Me.Top = CInt((Frm_Main.Height - Me.Height) / 2) + Frm_Main.Top
        Me.Text = "ロ グ 出 力"

        ' The data-loading timer stays off until btnOK_Click chooses report creation.
        tmr_DataSet.Enabled = False


    End Sub

    '**************************************************************************
    '   機能        : フォームクローズ処理
    '   関数名      :
    '   引数        : (I)イベント
    '   戻り値      :
    '   備考        :
    '
    '**************************************************************************
    Private Sub frmMakeLog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing   'フォームクローズ
        ' Only closes of type UserClosing are checked; other close reasons pass straight through.
        If e.CloseReason = CloseReason.UserClosing Then                                                     'ユーザーの操作によるクローズ
            ' Panel2 is disabled from btnOK_Click until the timer tick finishes reading the
            ' template, so the form cannot be closed while that load runs.
            If Panel2.Enabled = False Then                                                                  'データ取込中
                e.Cancel = True                                                                             'キャンセル
                Exit Sub
            End If
            ' The exit confirmation is asked only in report-creation mode (mREP_Status 1).
            If mREP_Status = 1 Then                                                                         '日報作成メニュー
                If MessageBox.Show("編集を終了しますか？", "終了確認",
                               MessageBoxButtons.YesNo, MessageBoxIcon.None) = Windows.Forms.DialogResult.No Then
                    e.Cancel = True                                                                     'キャンセル
                End If
            End If
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' With RadioButton1 checked the form records the log-output choice in mREP_Status and
        ' closes without touching Excel or the CSV.
        If RadioButton1.Checked Then
            mREP_Status = 2                                                                                 'ログ出力メニュー
            Me.Close()

            Exit Sub
        End If
        ' From here the form switches to report creation: Panel1 is hidden off-screen and Panel2
        ' replaces it, disabled until loading ends.
        mREP_Status = 1                                                                                     '作成メニュー
        Me.Text = "運 転 日 報 作 成"
        With Panel1                                                                                         '確認パネル
            .Visible = False
            .Left = -Me.Width - 20
        End With
        With Panel2                                                                                         '完了パネル
            .Top = 20
            .Left = 20
            Me.Width = .Width + 80 - 20
            Me.Height = .Height + 80 - 10                                                                   'サイズ調整
            .Enabled = False
        End With


        Me.Left = CInt((Frm_Main.Width - Me.Width) / 2) + 20 + Frm_Main.Left                                '完了パネルへ
        Me.Top = CInt((Frm_Main.Height - Me.Height) / 2) + Frm_Main.Top
        Dim intCnt As Integer
        ' Wires the three edit buttons to one shared handler.
        ReDim Btns(2)                                                                                       'ボタンの生成
        Btns(0) = Button1
        Btns(1) = Button2
        Btns(2) = Button3
        For intCnt = 0 To Btns.Length - 1
            AddHandler Btns(intCnt).Click, AddressOf Btns_Click
        Next
        ' Starts DvLog as a single empty record so GetLength(1) is 1 before any search.
        ReDim DvLog(DEF_CNT_CSV_ITEM - 1, 0)                                                                'ログデータ初期化
        Call PrSubCreateDataGridView()
        TextBox1.ReadOnly = True
        BtnSave.Enabled = False
        ' Dir returns an empty string when the folder is missing, which triggers its creation
        ' through PuSubMkDir.
        Const DEF_PATH_PRO4View As String = "\PRO4View"                                                     'Appディレクトリ
        Dim strAppDataPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + DEF_PATH_PRO4View
        If Dir(strAppDataPath, FileAttribute.Directory) = vbNullString Then
            Call PuSubMkDir(strAppDataPath)
        End If

        ' The template is extracted only when no file exists; the version check in the timer tick
        ' can still replace an outdated one.
        If Dir(strAppDataPath + "\" + DEF_FILE_NAME_BASE, FileAttribute.Normal) = vbNullString Then
            'リソースファイルからテンプレートの書き込み
            PrSubMakeResourceData(strAppDataPath, DEF_FILE_NAME_BASE)
        End If
        ' The local of the same name shadows the field, so the path is copied into the field
        ' explicitly for the timer, search and save handlers.
        Me.strAppDataPath = strAppDataPath
        ' The CSV log is produced here, once per entry into report mode, before any search can
        ' read it.
        Call Frm_Main.PuFncMkCsvTravel2(strAppDataPath + "\" + DEF_FILE_NAME_LOG)

        ' Running the Excel read from a 200 ms timer defers it until after this handler returns,
        ' so the loading text set below is shown first.
        tmr_DataSet.Interval = 200
        tmr_DataSet.Enabled = True
        txtCorporate.Text = "データ読み込み中..."
    End Sub

    Private Sub BtnSearch_Click(sender As Object, e As EventArgs) Handles BtnSearch.Click
        ' The log is read as Shift-JIS text.
        Dim sr As StreamReader = New StreamReader(strAppDataPath + "\" + DEF_FILE_NAME_LOG, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim strLine, strLinDecord() As String, strTmp As String = Nothing
        Dim intCnt As Integer, intDataCnt As Integer
        Dim time_str As String = DateTimePicker1.Value.ToShortDateString
        TextBox1.Text = Nothing
        'csvファイルは一度に全部読み込むのではなく、先頭から１行ずつ読み込む。
        intDataCnt = 0  'データ数
        strLine = sr.ReadLine
        ' ReadLine returns Nothing at end of file, which VB's string equality treats as "", so the
        ' loop stops at end of file or at the first blank line.
        Do Until strLine = ""
            strLinDecord = Split(strLine, ",")
            ' A record matches when its first field equals the picker's date in the current
            ' culture's short-date format, so the CSV must use that same format.
            If strLinDecord(0) = time_str Then
                ' Each match grows the record dimension to intDataCnt + 1, so DvLog ends sized
                ' exactly to the matches and any extra records from an earlier search are dropped.
                ReDim Preserve DvLog(DEF_CNT_CSV_ITEM - 1, intDataCnt)                                          'データ格納
                For intCnt = 0 To strLinDecord.GetLength(0) - 1
                    ' Builds a debug view such as "[0]…[1]…" with one line per record; TextBox1
                    ' also serves as the "found anything" flag tested after the loop.
                    strTmp = strTmp & "[" & intCnt & "]"
                    strTmp = strTmp + strLinDecord(intCnt)
                    DvLog(intCnt, intDataCnt) = strLinDecord(intCnt)                                            'データ格納
                Next
                strTmp = strTmp + vbCrLf
                TextBox1.Text = strTmp
                intDataCnt = intDataCnt + 1                                                                     'データインクリメント
            End If
            strLine = sr.ReadLine
        Loop
        sr.Close()
        ' No record matched: the grid and DvLog are reset so a stale result cannot be saved.
        If TextBox1.Text = Nothing Then
            DataGridView1.Rows.Clear()
            ReDim DvLog(DEF_CNT_CSV_ITEM - 1, 0)
            BtnSave.Enabled = False
            TextBox1.Text = "データなし"
            MessageBox.Show(Me, "記録データがありません", "設定日を確認してください", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            Call PrSubDspLogData()
            BtnSave.Enabled = True
        End If


    End Sub

    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles BtnSave.Click
        Dim strSavePath As String = Nothing
        Dim strSaveFile As String = Nothing
        Dim strScanFilepath As String = Nothing
        Dim strTmp As String = Nothing
        ' Validation also normalises time cells and trims rows after the 終了 row, so it must run
        ' before anything reads the grid.
        If PrFncCheckGridData() = False Then
            MessageBox.Show("到着時間および、出発時間に無効データがあります。", "入力データ確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Exit Sub
        End If
        Dim fbd As FolderBrowserDialog = New FolderBrowserDialog
        fbd.Description = "フォルダを指定してください。"
        fbd.RootFolder = Environment.SpecialFolder.Desktop
        fbd.SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        fbd.ShowNewFolderButton = True
        If fbd.ShowDialog(Me) = DialogResult.OK Then
            Console.WriteLine(fbd.SelectedPath)
            ' The trailing backslash lets the file name be appended directly below.
            strSavePath = fbd.SelectedPath + "\"
            ' First pass: the settings sheet records the chosen folder and the company name, and
            ' the template itself is saved over (passing True to PrSubXlsClose saves).
            Call PrSubXlsOpen(strAppDataPath + "\" + DEF_FILE_NAME_BASE, "設定")
            Call PrSubXlsSetCellData(strSavePath)
            Call PrSubXlsClose(strAppDataPath + "\" + DEF_FILE_NAME_BASE, True)
            ' Base name is "Dr_" + yyMMdd of the picker date + "_" + driver; a driver name
            ' containing "/" becomes "_" in strTmp.
            strSaveFile = "Dr_" + DateTimePicker1.Value.Date.ToString("yyMMdd") + "_" + cmbDriver.Text + ".xls"
            Call PrSubReplaceInvalidFileChar(strSaveFile, strTmp)
            Try
            ' Second pass reopens the template, deletes the settings sheet and the layout for the
            ' other model, and fills the report; it is saved under a new name, so the template
            ' stays unchanged.
            Call PrSubXlsOpen_Report(strAppDataPath + "\" + DEF_FILE_NAME_BASE, "設定")
            Call PrSubXlsSet_Report()
            ' mintModel 4 selects the layout whose summary cells sit in columns AL, AV, R and AB;
            ' otherwise AQ, S and AE are used.
            If mintModel = 4 Then
                Call PrSubXlsCounterCalc_Pro4()
            Else
                Call PrSubXlsCounterCalc()
            End If
            Call PrSubXlsDataGridCalc()
            Call PrSubMakeBarGraph()

            Dim intPageCnt As Integer
            ' RowCount - 1 excludes the new-row placeholder, and each page holds 20 rows; e.g. 45
            ' data rows give 45 \ 20 + 1 = 3 pages, while exactly 40 give 2.
            If DataGridView1.RowCount - 1 > 20 Then
                If (DataGridView1.RowCount - 1) Mod 20 = 0 Then
                    intPageCnt = (DataGridView1.RowCount - 1) / 20
                Else
                    intPageCnt = ((DataGridView1.RowCount - 1) \ 20) + 1
                End If
                ' Sheets are copied after the header, totals and graph are written, so every page
                ' carries them; only the row blocks differ per page.
                Call PrSubXlsCopySheet(intPageCnt - 1)
                Dim intLoop As Integer
                For intLoop = 0 To intPageCnt - 1
                    ' Page n uses sheet n + 1 (Excel collections are 1-based) and grid rows from
                    ' 20 * n.
                    xlSheet = xlSheets(intLoop + 1)
                    Call PrSubXlsSetDataGridData(20 * intLoop, DataGridView1.RowCount - 2, intPageCnt)
                Next
            Else
                Call PrSubXlsSetDataGridData(0, DataGridView1.RowCount - 2, 1)
            End If
            strScanFilepath = strSavePath + strTmp
            ' If the name is taken, "(1)", "(2)" and so on are appended until Dir finds no such
            ' file, e.g. Dr_…_name(1).xls.
            If Dir(strScanFilepath) <> vbNullString Then
                strSaveFile = "Dr_" + DateTimePicker1.Value.Date.ToString("yyMMdd") + "_" + cmbDriver.Text
                Call PrSubReplaceInvalidFileChar(strSaveFile, strTmp)
                Dim intCnt As Integer = 0
                Do
                    intCnt = intCnt + 1
                    strScanFilepath = strSavePath + strTmp + "(" + intCnt.ToString + ")" + ".xls"
                Loop Until Dir(strScanFilepath) = vbNullString
            End If
            ' SaveAs to the chosen unique path, then all Excel objects are released.
            Call PrSubXlsClose(strScanFilepath)
            Catch
                ' On any failure Excel is closed without saving so no process is left running, and
                ' the exception is rethrown to the caller.
                If xlApp IsNot Nothing Then Call PrSubXlsClose(strScanFilepath, False)
                Throw
            End Try
            MessageBox.Show("ファイル作成終了しました。", "作成終了", MessageBoxButtons.OK, MessageBoxIcon.None)
        End If
        fbd.Dispose()
        fbd = Nothing
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub Btns_Click(sender As Object, e As EventArgs)                                                    'ボタン群クリックイベント
        ' Finds which of the three buttons raised the event; its position becomes gintEditKindNo
        ' for frmItemEdit.
        For intCnt As Integer = 0 To Btns.Length - 1
            If Btns(intCnt).Equals(sender) Then
                gintEditKindNo = intCnt
                ' Modal edit; afterwards the combos are cleared and the timer re-enabled so the
                ' lists reload from the template.
                Dim frmMake As New frmItemEdit
                frmMake.ShowDialog()
                txtCorporate.Text = "データ読み込み中..."
                cmbOffice.Items.Clear()
                cmbDriver.Items.Clear()
                cmbCarNo.Items.Clear()
                tmr_DataSet.Enabled = True
                frmMake.Dispose()
            End If
        Next
    End Sub

    '##
    Private Sub tmr_DataSet_Tick(sender As Object, e As EventArgs) Handles tmr_DataSet.Tick                                    'タイマーイベント
        ' Runs once per enabling: loads the settings lists, checks the template version and
        ' finally unlocks Panel2.
        Dim intCnt As Integer
        Dim intVerNo As Integer
        ' Disabled first so the 200 ms interval cannot fire again while Excel is being read.
        tmr_DataSet.Enabled = False
        Call PrSubXlsOpen(strAppDataPath + "\" + DEF_FILE_NAME_BASE, "設定")
        ' Columns 3 to 6 of the settings sheet hold, from row 2 down, the company name, offices,
        ' drivers and vehicles.
        Dim strCorporate() As String = PrFncXlsGetCellData(3) '会社名
        txtCorporate.Text = strCorporate(0)
        gstrCorporate = strCorporate(0)
        gstrOffice = PrFncXlsGetCellData(4) '営業所名
        ' Fills the combo only when something was read, skips empty entries, and preselects the
        ' first item.
        If gstrOffice.GetLength(0) - 1 > 0 Then                                                                 'データ取得
            cmbOffice.BeginUpdate()
            For intCnt = 0 To gstrOffice.GetLength(0) - 1
                If gstrOffice(intCnt) <> vbNullString Then
                    cmbOffice.Items.Add(gstrOffice(intCnt))
                End If
            Next
            cmbOffice.EndUpdate()
            cmbOffice.SelectedIndex = 0
        End If
        gstrDriver = PrFncXlsGetCellData(5) '運転者名
        If gstrDriver.GetLength(0) - 1 > 0 Then                                                                 'データ取得
            cmbDriver.BeginUpdate()
            For intCnt = 0 To gstrDriver.GetLength(0) - 1
                If gstrDriver(intCnt) <> vbNullString Then
                    cmbDriver.Items.Add(gstrDriver(intCnt))
                End If
            Next
            cmbDriver.EndUpdate()
            cmbDriver.SelectedIndex = 0
        End If
        gstrCarNo = PrFncXlsGetCellData(6) '車両No
        If gstrCarNo.GetLength(0) - 1 > 0 Then                                                                  'データ取得
            cmbCarNo.BeginUpdate()
            For intCnt = 0 To gstrCarNo.GetLength(0) - 1
                If gstrCarNo(intCnt) <> vbNullString Then
                    cmbCarNo.Items.Add(gstrCarNo(intCnt))
                End If
            Next
            cmbCarNo.EndUpdate()
            cmbCarNo.SelectedIndex = 0
        End If
        ' The template version is read from I2; an empty cell counts as 0 and therefore as
        ' outdated.
        If CStr(xlSheet.Cells(2, 9).value) = vbNullString Then                                                  'バージョンの確認
            intVerNo = 0                                                                                        'バージョン番号：不明
        Else
            intVerNo = xlSheet.Cells(2, 9).value                                                                'バージョン番号：取得
        End If
        ' On a mismatch the template is overwritten from resources, then the lists just read are
        ' written into the fresh copy and saved, so user-entered lists survive the update.
        If Not intVerNo = DEF_XLS_FILE_VER Then                                                                 'テンプレートファイルの更新
            Call PrSubXlsClose(strAppDataPath + "\" + DEF_FILE_NAME_BASE, False)                                'エクセルの（XLSファイル）閉じる
            PrSubMakeResourceData(strAppDataPath, DEF_FILE_NAME_BASE)                                           'テンプレートファイルの再展開

            Call PrSubXlsOpen(strAppDataPath + "\" + DEF_FILE_NAME_BASE, "設定")                                'テンプレートファイルを開く
            Call PrSubSaveItemData()                                                                            '保存
            Call PrSubXlsClose(strAppDataPath + "\" + DEF_FILE_NAME_BASE, True)                                 'エクセルの（XLSファイル）閉じる
        Else
            Call PrSubXlsClose(strAppDataPath + "\" + DEF_FILE_NAME_BASE, False)                                'エクセルの（XLSファイル）閉じる
        End If
        ' Loading is done; the form may now be closed and the report controls used.
        Panel2.Enabled = True


    End Sub

    Private Sub PrSubSaveItemData()
        Dim intCnt As Integer
        ' Writes the same cells PrFncXlsGetCellData reads: C2 for the company and columns D, E and
        ' F from row 2; the trailing empty element blanks the cell after each list.
        xlSheet.Cells(2, 3).value = gstrCorporate   '会社名
        If gstrOffice.GetLength(0) - 1 > 0 Then                                                                 'データ取得
            For intCnt = 0 To gstrOffice.GetLength(0) - 1
                xlSheet.Cells(intCnt + 2, 4).value = gstrOffice(intCnt)
            Next
        End If
        If gstrDriver.GetLength(0) - 1 > 0 Then                                                                 'データ取得
            For intCnt = 0 To gstrDriver.GetLength(0) - 1
                xlSheet.Cells(intCnt + 2, 5).value = gstrDriver(intCnt)
            Next
        End If
        If gstrCarNo.GetLength(0) - 1 > 0 Then                                                                  'データ取得
            For intCnt = 0 To gstrCarNo.GetLength(0) - 1
                xlSheet.Cells(intCnt + 2, 6).value = gstrCarNo(intCnt)
            Next
        End If
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Try
            ' With no current cell CurrentCell is Nothing, so the resulting exception is swallowed
            ' and nothing happens; otherwise a blank row is inserted above the current one.
            Dim row_at As Integer = DataGridView1.CurrentCell.RowIndex
            DataGridView1.Rows.Insert(row_at)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnDel_Click(sender As Object, e As EventArgs) Handles btnDel.Click
        Try
            Dim row_at As Integer = DataGridView1.CurrentCell.RowIndex
            ' Selects the current row, then removes every selected row except the new-row
            ' placeholder; any exception is swallowed.
            DataGridView1.Rows(row_at).Selected = True
            For Each cells As DataGridViewRow In DataGridView1.SelectedRows
                If cells.IsNewRow = False Then
                    DataGridView1.Rows.Remove(cells)
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub

    Public Sub PuSubGetCompanyName()                                            '　会社名　取得
        gstrCorporate = txtCorporate.Text
    End Sub

    Private Sub PrSubMakeResourceData(ByVal pstrTargetDir As String, ByVal pstrFileName As String)
        'リソースに追加された日報をファイルに出力する
        Dim Out_csv As String = "運転日報"
        ' Writes the embedded resource named 運転日報 as bytes to the target path, replacing any
        ' existing file because append is False.
        Dim text As Object = My.Resources.ResourceManager.GetObject(Out_csv)
        Call My.Computer.FileSystem.WriteAllBytes(System.IO.Path.Combine(pstrTargetDir, pstrFileName), text, False)
    End Sub

    '**************************************************************************
    '   機能        : ファイル名に使用できない文字を置換する
    '   関数名      :
    '   引数        :   (I)置換前文字列
    '                   (O)置換後文字列
    '   戻り値      :
    '   備考        :
    '**************************************************************************

    Private Sub PrSubReplaceInvalidFileChar(ByVal strOrg As String, ByRef strDest As String, Optional ByVal chrReplace As Char = "_"c)
        'ファイル名に使える文字かチェックする
        For Each c As Char In System.IO.Path.GetInvalidFileNameChars()
            ' Each character Path reports as invalid in file names is replaced, e.g. "A/B" becomes
            ' "A_B".
            strOrg = strOrg.Replace(c, chrReplace)
        Next
        strDest = strOrg
    End Sub

    Private Sub PrSubCreateDataGridView()                                       'グリットビュー作成
        ' Columns by index: 0 №, 1 作業項目, 2 到着時間, 3 出発時間, 4 作業時間, 5 メモ, 6 通行料, 7 走行距離; other
        ' methods read cells by these indices.
        DataGridView1.Font = New System.Drawing.Font(DataGridView1.Font.Name, 10)
        DataGridView1.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        DataGridView1.ColumnCount = 8
        DataGridView1.Columns(0).Name = "№"
        DataGridView1.Columns(1).Name = "作業項目"
        DataGridView1.Columns(2).Name = "到着時間"
        DataGridView1.Columns(3).Name = "出発時間"
        DataGridView1.Columns(4).Name = "作業時間"
        DataGridView1.Columns(5).Name = "メモ"
        DataGridView1.Columns(6).Name = "通行料"
        DataGridView1.Columns(7).Name = "走行距離"
        ' The combo lists the work kinds that PrSubXlsDataGridCalc and PrSubMakeBarGraph classify
        ' by exact text.
        Dim cCombo As New DataGridViewComboBoxColumn                                                       'コンボボックス追加
        cCombo.Items.Add("開始")                                                                            '項目追加
        cCombo.Items.Add("荷積")
        cCombo.Items.Add("荷卸")
        cCombo.Items.Add("交代")
        cCombo.Items.Add("待機")
        cCombo.Items.Add("休憩")
        cCombo.Items.Add("その他")
        cCombo.Items.Add("終了")
        cCombo.DataPropertyName = "作業項目"                                                                'データ項目設定
        ' The combo is inserted at the text column's index, so it takes index 1 once that column
        ' is removed.
        DataGridView1.Columns.Insert(DataGridView1.Columns("作業項目").Index, cCombo)
        DataGridView1.Columns.Remove("作業項目")
        ' Named only after the removal so Remove("作業項目") cannot match the combo instead of the
        ' text column.
        cCombo.Name = "作業項目"


    End Sub

    Private Sub DataGridView1_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DataGridView1.CellFormatting         'セルフォーマットイベント
        ' The № column shows the display row number at paint time; nothing is stored in it.
        If DataGridView1.Columns(e.ColumnIndex).Name = "№" Then                                            '№列だったら
            e.Value = (e.RowIndex + 1).ToString()                                                           '値に行番号を表示
            e.FormattingApplied = True                                                                      'フォーマット済にする
        End If
    End Sub

    Private Function PrFncGetDataGridCnt() As Integer                           'データグリットビュー　データ数
        ' Includes the new-row placeholder, if any.
        PrFncGetDataGridCnt = DataGridView1.RowCount
    End Function

    Private Sub PrSubDspLogData()
        Dim strDepartureDate As String = Nothing
        Dim strDepartureTime As String = Nothing
        Dim strArrivalDate As String = Nothing
        Dim strArrivalTime As String = Nothing
        Dim strWorkTime As String = Nothing
        DataGridView1.Rows.Clear()
        ' Each grid row is a stop between two trips: arrival is the previous record's arrival
        ' time, departure is this record's departure time, and column 7 holds this record's
        ' distance.
        For intCnt As Integer = 0 To DvLog.GetLength(1) - 1                                                         'データ取得
            strDepartureDate = Nothing
            strDepartureTime = Nothing
            strArrivalDate = Nothing
            strArrivalTime = Nothing
            ' The first row has no previous trip, so its arrival stays empty and no stay time is
            ' computed.
            If intCnt <> 0 Then

                strDepartureDate = DvLog(3, intCnt - 1)
            End If


            ' E.g. records A (on 08:00, off 09:30, 12 km) and B (on 10:00, off 11:00, 5 km) give
            ' rows [–, 08:00, –, 12], [09:30, 10:00, 00:30, 5] and the final [11:00, –, –, –].
            strDepartureTime = DvLog(1, intCnt)
            strArrivalTime = DvLog(4, intCnt)
            If strDepartureDate <> Nothing Then
                ' The stay length goes to column 4 as "HH:mm", from the previous record's arrival
                ' date-time to this record's departure date-time; an empty previous arrival equals
                ' Nothing in VB, so no span is computed.
                strArrivalDate = DateTimeAndTimeSpan(DvLog(2, intCnt - 1) & " " & DvLog(3, intCnt - 1), DvLog(0, intCnt) & " " & DvLog(1, intCnt), strWorkTime)
            End If
            '添付画像形式に合わせる
            DataGridView1.Rows.Add({"", "", strDepartureDate, strDepartureTime, strArrivalDate, "", "", strArrivalTime})
            DataGridView1.RowsDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next                                                                                                    'データ表示
        ' A closing row carries only the last record's arrival time.
        strDepartureDate = DvLog(3, DvLog.GetLength(1) - 1)
        strDepartureTime = Nothing
        strArrivalDate = Nothing
        strArrivalTime = Nothing
        DataGridView1.Rows.Add({"", "", strDepartureDate, strDepartureTime, strArrivalDate, "", "", strArrivalTime})
        DataGridView1.RowsDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns(0).ReadOnly = True
        ' The first row is marked 開始 and the last data row 終了; RowCount - 2 is treated everywhere
        ' as the last data row, the final row being the new-row placeholder.
        DataGridView1.Item(1, 0).Value = "開始"
        DataGridView1.Item(1, DataGridView1.RowCount - 2).Value = "終了"
    End Sub

    Private Function DateTimeAndTimeSpan(ByVal pstrStart As String,
                                         ByVal pstrEnd As String,
                                         ByRef pstrTime As String) As String
        ' Both strings must be parseable by DateTime.Parse.
        Dim DateTime_Start As Date = DateTime.Parse(pstrStart)
        Dim DateTime_End As Date = DateTime.Parse(pstrEnd)
        Dim SpanTime As System.TimeSpan = DateTime_End.Subtract(DateTime_Start)
        Dim intDifference As Integer
        Dim SpanDays As Integer = SpanTime.Days
        ' Whole days are folded into the hours of pstrTime only; e.g. 22:15 on one day to 01:45
        ' the next gives "3時間30分", and 26h10m gives "26時間10分".
        If SpanDays > 0 Then                                                                                        '日を跨っている

            intDifference = SpanDays * 24 + SpanTime.Hours
        Else
            intDifference = SpanTime.Hours
        End If
        If intDifference = 0 Then
            pstrTime = SpanTime.Minutes.ToString() + "分"
        Else
            pstrTime = intDifference.ToString() + "時間" + SpanTime.Minutes.ToString() + "分"
        End If
        ' The return value uses only the 0–23 hour component, e.g. "02:10" for 26h10m; callers
        ' parse it back with TimeSpan.Parse.
        DateTimeAndTimeSpan = SpanTime.Hours.ToString("00") & ":" & SpanTime.Minutes.ToString("00")
    End Function

    Private Sub PrSubXlsOpen(pFilePath As String, pSheetName As String)             'Excel操作
        ' Each call starts its own Excel instance; the named sheet becomes xlSheet.
        xlApp = CreateObject("Excel.Application")
        xlBooks = xlApp.Workbooks
        xlBook = xlBooks.Open(pFilePath)
        xlSheets = xlBook.Worksheets
        xlSheet = xlSheets(pSheetName)
    End Sub

    Private Sub PrSubXlsOpen_Report(pFilePath As String, pSheetName As String)
        xlApp = CreateObject("Excel.Application")
        xlBooks = xlApp.Workbooks
        ' Alerts are turned off so the sheet deletions below do not ask for confirmation.
        xlApp.DisplayAlerts = False
        xlBook = xlBooks.Open(pFilePath)
        xlSheets = xlBook.Worksheets
        ' After removing the settings sheet, model 4 drops the "DN-PRO3" layout and other models
        ' drop "運転日報", leaving the layout the report methods fill as sheet 1.
        xlSheets(pSheetName).Delete()
        If mintModel = 4 Then
            xlSheets("DN-PRO3").Delete()
        Else
            xlSheets("運転日報").Delete()
        End If

    End Sub


    ''' <summary>
    ''' With CancelSave True the workbook is saved as FilePath first; in both cases the sheet,
    ''' sheets, book, books and application objects are released in that order.
    ''' </summary>
    Private Sub PrSubXlsClose(FilePath As String, Optional CancelSave As Boolean = True)        'エクセル（おそらく全部の）終了
        xlApp.DisplayAlerts = False
        If CancelSave = True Then
            Try
                ' Alerts are off, so SaveAs overwrites an existing file without prompting.
                xlBook.SaveAs(Filename:=FilePath)
            Catch ex As Exception
                ' If saving fails, the recursive call closes without saving to release Excel, and
                ' the exception is rethrown.
                Call PrSubXlsClose(FilePath, False)
                Throw
            End Try
        End If
        ' ReleaseComObject returns the remaining reference count; a non-zero count is dropped to
        ' zero with FinalReleaseComObject.
        If Marshal.IsComObject(xlSheet) AndAlso Marshal.ReleaseComObject(xlSheet) <> 0 Then Marshal.FinalReleaseComObject(xlSheet)
        If Marshal.IsComObject(xlSheets) AndAlso Marshal.ReleaseComObject(xlSheets) <> 0 Then Marshal.FinalReleaseComObject(xlSheets)
        xlSheet = Nothing
        xlSheets = Nothing
        ' The book is closed only after its sheet wrappers are released.
        xlBook.Close()
        If Marshal.IsComObject(xlBook) AndAlso Marshal.ReleaseComObject(xlBook) <> 0 Then Marshal.FinalReleaseComObject(xlBook)
        If Marshal.IsComObject(xlBooks) AndAlso Marshal.ReleaseComObject(xlBooks) <> 0 Then Marshal.FinalReleaseComObject(xlBooks)
        xlBook = Nothing
        xlBooks = Nothing
        ' Quit is called on the application before its own wrapper is released.
        xlApp.Quit()
        xlApp.DisplayAlerts = True

        If Marshal.IsComObject(xlApp) AndAlso Marshal.ReleaseComObject(xlApp) <> 0 Then Marshal.FinalReleaseComObject(xlApp)
        xlApp = Nothing
        ' Collects leftover runtime wrappers from chained calls such as xlSheet.Range(…).Value,
        ' which are never released explicitly.
        GC.Collect()                                   'RCWを強制的にはずす

    End Sub

    Private Sub PrSubXlsCopySheet(pintCntCopy As Integer)                           'シートをコピーする

        Dim intLoop As Integer
        Dim strName As String

        xlApp.DisplayAlerts = False
        ' Sheet 1 is the page already filled with header, totals and graph.
        xlSheet = xlSheets(1)
        strName = xlSheet.Name
        ' Each copy is placed right after the original, giving pintCntCopy + 1 identical sheets.
        For intLoop = 0 To pintCntCopy - 1
            xlSheet.Copy(After:=xlBook.Worksheets(strName))
        Next
        ' Renames the first pintCntCopy + 1 sheets "name 1", "name 2", …; e.g. pintCntCopy 2
        ' yields three pages.
        For intLoop = 0 To pintCntCopy
            xlSheet = xlSheets(intLoop + 1)
            xlSheet.Name = strName + " " + (intLoop + 1).ToString
        Next
        xlSheet = xlSheets(1)
        xlSheet.Activate()
    End Sub

    '**************************************************************************
    '   機能        : Excelシートより情報を取り出す
    '   関数名      :
    '   引数        : (I)列番号
    '   引数        : (O)データ
    '   戻り値      :
    '   備考        :
    '**************************************************************************
    Private Function PrFncXlsGetCellData(pColNo As Integer) As String()
        ' Reads column pColNo from row 2 downward.
        Const DEF_CALC_START_ROW As Integer = 0
        Dim i, intRow As Integer
        Dim objZiem, objTarget, objXlsCell As Object
        Dim strCell() As String
        intRow = DEF_CALC_START_ROW

        ReDim strCell(intRow)
        objZiem = xlSheet.Cells
        objTarget = objZiem(intRow + 3, pColNo)
        ' Stops only when two consecutive cells are empty; a single blank followed by a value is
        ' kept as an empty entry, e.g. A, blank, B, blank, blank returns {A, "", B, Nothing}.
        Do
            objXlsCell = xlSheet.Cells(intRow + 3, pColNo)
            ' An empty cell's Value compares equal to vbNullString in late-bound comparison.
            If objXlsCell.value = vbNullString Then 'データ継続確認
                objXlsCell = xlSheet.Cells(intRow + 2, pColNo)
                If objXlsCell.value = vbNullString Then

                    Exit Do 'データなしの場合にデータの終わりを認める
                End If
            End If
            ' The array is grown after each stored value, which leaves the trailing unused element
            ' that callers count on.
            strCell(intRow) = xlSheet.Cells(intRow + 2, pColNo).value
            intRow = intRow + 1
            ReDim Preserve strCell(intRow)
        Loop
        i = If(Marshal.IsComObject(objTarget), Marshal.ReleaseComObject(objTarget), 0)
        If i <> 0 Then
            Marshal.FinalReleaseComObject(objTarget)
        End If
        i = If(Marshal.IsComObject(objZiem), Marshal.ReleaseComObject(objZiem), 0)
        If i <> 0 Then
            Marshal.FinalReleaseComObject(objZiem)
        End If
        objTarget = Nothing
        objZiem = Nothing
        ' The two Cells wrappers are released before the array is returned.
        PrFncXlsGetCellData = strCell
    End Function
    Private Sub PrSubXlsSetCellData(pstrSavePath As String)                                                                 'データセット　保存先・会社名
        Dim objZiem As Object
        objZiem = xlSheet.Cells
        ' B2 keeps the last save folder and C2 the company name; each is rewritten only when it
        ' differs.
        If CStr(xlSheet.Cells(2, 2).Value) <> pstrSavePath Then
            xlSheet.Cells(2, 2).Value = pstrSavePath
        End If
        Call PuSubGetCompanyName()
        ' PuSubGetCompanyName copies txtCorporate into gstrCorporate first, so any edit in the
        ' text box is what gets stored.
        If CStr(xlSheet.Cells(2, 3).Value) <> gstrCorporate Then

            xlSheet.Cells(2, 3).Value = gstrCorporate
        End If
        If Marshal.IsComObject(objZiem) AndAlso Marshal.ReleaseComObject(objZiem) <> 0 Then Marshal.FinalReleaseComObject(objZiem)
        objZiem = Nothing
    End Sub
    Private Sub PrSubXlsSet_Report()
        Dim DateTime_Start As Date
        Dim DateTime_End As Date
        Dim strNaLog As String = Nothing
        xlApp.DisplayAlerts = False
        xlSheet = xlSheets(1)
        ' Header cells on sheet 1: G6 date, G8 company, G9 office, G10 driver, G11 vehicle.
        xlSheet.Range("G6").Value = DateTimePicker1.Value.Date                                                  '日付
        xlSheet.Range("G8").Value = txtCorporate.Text                                                           '会社名
        xlSheet.Range("G9").Value = cmbOffice.Text                                                              '営業所
        xlSheet.Range("G10").Value = cmbDriver.Text                                                             '乗務員
        xlSheet.Range("G11").Value = cmbCarNo.Text                                                              '車両

        ' First row's departure and last data row's arrival; PrFncCheckGridData has already made
        ' both parseable.
        DateTime_Start = DataGridView1.Item(3, 0).Value                                                         '開始時間
        xlSheet.Range("G12").Value = DateTimePicker1.Value.Date & " " & DateTime_Start.ToString("HH:mm")        '出庫時間
        DateTime_End = DataGridView1.Item(2, DataGridView1.RowCount - 2).Value                                  '終了時間
        Dim date_end As Date = DateTimePicker1.Value.Date
        ' An end earlier than the start is taken as the next day, e.g. start 22:00, end 02:30 puts
        ' G13 on the following date, so the span below is "4時間30分".
        If DateTime_Start > DateTime_End Then date_end = date_end.AddDays(1)
        xlSheet.Range("G13").Value = date_end & " " & DateTime_End.ToString("HH:mm")                           '入庫時間

        ' The span is computed from the displayed text of G12 and G13, so those cells' formats
        ' must stay parseable as date-times.
        DateTime_End = DateTimeAndTimeSpan(xlSheet.Range("G12").Text, xlSheet.Range("G13").Text, strNaLog)     '時間差

        ' The total shift time goes to R8 for model 4, otherwise to S8.
        If mintModel = 4 Then
            xlSheet.Range("R8").Value = strNaLog                                                                '出庫～入庫時間
        Else
            xlSheet.Range("S8").Value = strNaLog
        End If

        ' BA1 gets the creation date as text after a label.
        xlSheet.Range("BA1").Value = "作成日　：　" & Now.Date                                                  '作成日
    End Sub

    Private Sub PrSubXlsCounterCalc()
        Dim i As Integer
        Dim intAccelerationCnt As Integer = 0                                   '急加速
        Dim intDecelerationCnt As Integer = 0                                   '急減速
        Dim intDsmSleepCnt As Integer = 0                                       '居眠り判定
        Dim intTravelCnt As Integer = 0                                         '走行時間中
        Dim intSwitchCnt As Integer = 0
        Dim intTotalCnt As Integer = 0
        Dim dblTotalMileage As Double = 0                                       '走行距離
        Dim dayTotalTraveling, dayTotalOverSpeed, dayTotalDriving As TimeSpan
        Dim strWorkTime As String = Nothing                                     '作業時間
        Dim strSpanTime As String = Nothing                                     '時間差
        Dim timeLongestDriving As TimeSpan = TimeSpan.Parse("00:00:00")
        Dim dblMaxSpeed As Double = 0                                           '最高速
        Dim dblAveSpeed As Double = 0                                           '平均速度
        'DvLog
        For i = 0 To DvLog.GetLength(1) - 1
            ' Sums per-trip values over every DvLog record; empty fields are skipped, and any
            ' non-numeric text makes CInt or CDbl throw.
            If DvLog(5, i) <> vbNullString Then                                'セルに値があったら
                intAccelerationCnt = intAccelerationCnt + CInt(DvLog(5, i))    '出力
            End If
            If DvLog(6, i) <> vbNullString Then                                'セルに値があったら
                intDecelerationCnt = intDecelerationCnt + CInt(DvLog(6, i))    '出力
            End If
            ' Field 10 feeds intTotalCnt and field 9 feeds intSwitchCnt, written to AQ10 and AQ11.
            If DvLog(DEF_COL_NO_CNT_SAFE, i) <> vbNullString Then              'セルに値があったら
                intTotalCnt = intTotalCnt + CInt(DvLog(DEF_COL_NO_CNT_SAFE, i))          '出力
            End If
            If DvLog(9, i) <> vbNullString Then                                'セルに値があったら
                intSwitchCnt = intSwitchCnt + CInt(DvLog(9, i))                '出力
            End If
            If DvLog(4, i) <> vbNullString Then                                'セルに値があったら
                ' Val reads the leading number, so text after the number is ignored.
                dblTotalMileage = dblTotalMileage + Val(DvLog(4, i))            '出力
            End If
            If DvLog(8, i) <> vbNullString Then                                'セルに値があったら
                ' Field 8 accumulates into dayTotalTraveling (AE11) and field 7 into
                ' dayTotalOverSpeed (AE9); both must be in TimeSpan.Parse form such as "hh:mm:ss".
                dayTotalTraveling = dayTotalTraveling + TimeSpan.Parse(DvLog(8, i))  '出力
            End If
            If DvLog(7, i) <> vbNullString Then                                'セルに値があったら
                dayTotalOverSpeed = dayTotalOverSpeed + TimeSpan.Parse(DvLog(7, i))     '出力
            End If

            If DvLog(DEF_COL_NO_SPEED_AVE, i) <> vbNullString Then                                  '速度平均
                dblAveSpeed = dblAveSpeed + CDbl(DvLog(DEF_COL_NO_SPEED_AVE, i))
            End If

            If DvLog(DEF_COL_NO_SPEED_MAX, i) <> vbNullString Then                                      '最高速
                ' Compares the field text with a Double through implicit conversion, keeping the
                ' largest value.
                If DvLog(DEF_COL_NO_SPEED_MAX, i) > dblMaxSpeed Then dblMaxSpeed = DvLog(DEF_COL_NO_SPEED_MAX, i)
            End If

            If mintModel = 4 Then
                '運転日報Pro4用
                If DvLog(DEF_COL_NO_DSM_SLEEP, i) <> vbNullString Then     '居眠り判定
                    intDsmSleepCnt = intDsmSleepCnt + CInt(DvLog(DEF_COL_NO_DSM_SLEEP, i))
                End If
                If DvLog(DEF_COL_NO_DSM_CNT, i) <> vbNullString Then                                'セルに値があったら
                    intTravelCnt = intTravelCnt + CInt(DvLog(DEF_COL_NO_DSM_CNT, i))
                End If
            End If
            ' A trip with all four date and time fields gives one driving span, used for the
            ' longest drive (AE10) and the total (S9).
            If DvLog(0, i) <> vbNullString And DvLog(1, i) <> vbNullString Then   'セルに値があったら
                If DvLog(2, i) <> vbNullString And DvLog(3, i) <> vbNullString Then   'セルに値があったら
                    strSpanTime = DateTimeAndTimeSpan(DvLog(0, i) & " " & DvLog(1, i), DvLog(2, i) & " " & DvLog(3, i), strWorkTime)

                    ' The "HH:mm" string from DateTimeAndTimeSpan parses back as hours and
                    ' minutes.
                    If timeLongestDriving < TimeSpan.Parse(strSpanTime) Then timeLongestDriving = TimeSpan.Parse(strSpanTime)       '出力
                    dayTotalDriving = dayTotalDriving + TimeSpan.Parse(strSpanTime)                       '出力

                End If
            End If
        Next
        ' Each count is written as text with a " 回" suffix.
        xlSheet.Range("AQ8").Value = intAccelerationCnt.ToString + " 回"      '合計件数
        xlSheet.Range("AQ9").Value = intDecelerationCnt.ToString + " 回"      '交換回数
        xlSheet.Range("AQ10").Value = intTotalCnt.ToString + " 回"            '運転時間超過判定2H件数検知
        xlSheet.Range("AQ11").Value = intSwitchCnt.ToString + " 回"           'サイドブレーキ件数

        ' Hours is the TimeSpan's 0–23 component; under one hour only minutes are shown, e.g.
        ' "45分".
        If dayTotalDriving.Hours = 0 Then   '運転時間
            xlSheet.Range("S9").Value = dayTotalDriving.Minutes.ToString + "分"
        Else
            xlSheet.Range("S9").Value = dayTotalDriving.Hours.ToString + "時間" + dayTotalDriving.Minutes.ToString + "分"
        End If
        ' Mileage total as text with " km".
        xlSheet.Range("S10").Value = dblTotalMileage.ToString + " km"                      '走行距離（総計）

        If dayTotalTraveling.Hours <= 0 Then
            xlSheet.Range("AE11").Value = dayTotalTraveling.Minutes.ToString + "分"
        Else
            xlSheet.Range("AE11").Value = dayTotalTraveling.Hours.ToString + "時間" + dayTotalTraveling.Minutes.ToString + "分"
        End If


        If timeLongestDriving.Hours <= 0 Then
            xlSheet.Range("AE10").Value = timeLongestDriving.Minutes.ToString + "分"
        Else
            xlSheet.Range("AE10").Value = timeLongestDriving.Hours.ToString + "時間" + timeLongestDriving.Minutes.ToString + "分"
        End If
        If dayTotalOverSpeed.Hours <= 0 Then
            xlSheet.Range("AE9").Value = dayTotalOverSpeed.Minutes.ToString + "分"
        Else
            xlSheet.Range("AE9").Value = dayTotalOverSpeed.Hours.ToString + "時間" + dayTotalOverSpeed.Minutes.ToString + "分"
        End If

        ' Average of the per-record averages over all records, e.g. 40 and 60 give 50; records
        ' with an empty speed still count in the divisor, and CInt rounds half to even.
        xlSheet.Range("AE12").Value = CInt(dblAveSpeed / DvLog.GetLength(1)).ToString + " km/h"              '平均速度
        xlSheet.Range("AE13").Value = CInt(dblMaxSpeed).ToString + " km/h"                      '最大速度

    End Sub

    Private Sub PrSubXlsCounterCalc_Pro4()
        Dim i As Integer
        Dim intAccelerationCnt As Integer = 0                                   '急加速
        Dim intDecelerationCnt As Integer = 0                                   '急減速
        Dim intDsmSleepCnt As Integer = 0                                       '居眠り判定
        Dim intTravelCnt As Integer = 0                                         '走行時間中
        Dim intSwitchCnt As Integer = 0
        Dim intTotalCnt As Integer = 0
        Dim intDSM_circ As Integer = 0
        Dim intDSM_move As Integer = 0
        Dim intDSM_eye As Integer = 0
        Dim dblTotalMileage As Double = 0                                       '走行距離
        Dim dayTotalTraveling, dayTotalOverSpeed, dayTotalDriving As TimeSpan
        Dim strWorkTime As String = Nothing                                     '作業時間
        Dim strSpanTime As String = Nothing                                     '時間差
        Dim timeLongestDriving As TimeSpan = TimeSpan.Parse("00:00:00")
        Dim dblMaxSpeed As Double = 0                                           '最高速
        Dim dblAveSpeed As Double = 0                                           '平均速度
        'DvLog
        For i = 0 To DvLog.GetLength(1) - 1
            ' Same accumulation as PrSubXlsCounterCalc, but it writes the model-4 cells AL, R and
            ' AB.
            If DvLog(5, i) <> vbNullString Then                                'セルに値があったら
                intAccelerationCnt = intAccelerationCnt + CInt(DvLog(5, i))    '出力
            End If
            If DvLog(6, i) <> vbNullString Then                                'セルに値があったら
                intDecelerationCnt = intDecelerationCnt + CInt(DvLog(6, i))    '出力
            End If
            If DvLog(DEF_COL_NO_CNT_SAFE, i) <> vbNullString Then              'セルに値があったら
                intTotalCnt = intTotalCnt + CInt(DvLog(DEF_COL_NO_CNT_SAFE, i))          '出力
            End If
            If DvLog(9, i) <> vbNullString Then                                'セルに値があったら
                intSwitchCnt = intSwitchCnt + CInt(DvLog(9, i))                '出力
            End If
            If DvLog(4, i) <> vbNullString Then                                'セルに値があったら
                dblTotalMileage = dblTotalMileage + Val(DvLog(4, i))            '出力
            End If
            If DvLog(8, i) <> vbNullString Then                                'セルに値があったら
                dayTotalTraveling = dayTotalTraveling + TimeSpan.Parse(DvLog(8, i))  '出力
            End If
            If DvLog(7, i) <> vbNullString Then                                'セルに値があったら
                dayTotalOverSpeed = dayTotalOverSpeed + TimeSpan.Parse(DvLog(7, i))     '出力
            End If

            If DvLog(DEF_COL_NO_SPEED_AVE, i) <> vbNullString Then                                  '速度平均
                dblAveSpeed = dblAveSpeed + CDbl(DvLog(DEF_COL_NO_SPEED_AVE, i))
            End If

            If DvLog(DEF_COL_NO_SPEED_MAX, i) <> vbNullString Then                                      '最高速
                If DvLog(DEF_COL_NO_SPEED_MAX, i) > dblMaxSpeed Then dblMaxSpeed = DvLog(DEF_COL_NO_SPEED_MAX, i)
            End If

            If mintModel = 4 Then
                '運転日報Pro4用
                If DvLog(DEF_COL_NO_DSM_SLEEP, i) <> vbNullString Then     '居眠り判定
                    intDsmSleepCnt = intDsmSleepCnt + CInt(DvLog(DEF_COL_NO_DSM_SLEEP, i))
                End If
                ' Fields 13 to 16 add the four DSM counts; field 17 feeds intTravelCnt, which is
                ' not written.
                If DvLog(DEF_COL_NO_DSM_MOVE, i) <> vbNullString Then     '移動判定
                    intDSM_move = intDSM_move + CInt(DvLog(DEF_COL_NO_DSM_MOVE, i))
                End If

                If DvLog(DEF_COL_NO_DSM_CLOSE, i) <> vbNullString Then    '閉眼判定
                    intDSM_circ = intDSM_circ + CInt(DvLog(DEF_COL_NO_DSM_CLOSE, i))
                End If
                If DvLog(DEF_COL_NO_DSM_LOOK, i) <> vbNullString Then    '脇見判定
                    intDSM_eye = intDSM_eye + CInt(DvLog(DEF_COL_NO_DSM_LOOK, i))
                End If
                If DvLog(DEF_COL_NO_DSM_CNT, i) <> vbNullString Then                                'セルに値があったら
                    intTravelCnt = intTravelCnt + CInt(DvLog(DEF_COL_NO_DSM_CNT, i))
                End If
            End If
            If DvLog(0, i) <> vbNullString And DvLog(1, i) <> vbNullString Then   'セルに値があったら
                If DvLog(2, i) <> vbNullString And DvLog(3, i) <> vbNullString Then   'セルに値があったら
                    strSpanTime = DateTimeAndTimeSpan(DvLog(0, i) & " " & DvLog(1, i), DvLog(2, i) & " " & DvLog(3, i), strWorkTime)

                    If timeLongestDriving < TimeSpan.Parse(strSpanTime) Then timeLongestDriving = TimeSpan.Parse(strSpanTime)       '出力
                    dayTotalDriving = dayTotalDriving + TimeSpan.Parse(strSpanTime)                       '出力

                End If
            End If
        Next
        ' Counts go to AL8–AL11 on the model-4 layout.
        xlSheet.Range("AL8").Value = intAccelerationCnt.ToString + " 回"      '合計件数
        xlSheet.Range("AL9").Value = intDecelerationCnt.ToString + " 回"      '交換回数
        xlSheet.Range("AL10").Value = intTotalCnt.ToString + " 回"            '運転時間超過判定2H件数検知
        xlSheet.Range("AL11").Value = intSwitchCnt.ToString + " 回"           'サイドブレーキ件数
        If mintModel = 4 Then
            ' AV10 takes the field-16 total and AV11 the field-15 total.
            xlSheet.Range("AV8").Value = intDsmSleepCnt.ToString + " 回"    '居眠り判定
            xlSheet.Range("AV9").Value = intDSM_move.ToString + " 回"        '移動判定
            xlSheet.Range("AV10").Value = intDSM_eye.ToString + " 回"        '脇見判定
            xlSheet.Range("AV11").Value = intDSM_circ.ToString + " 回"       '閉眼判定


        End If

        If dayTotalDriving.Hours = 0 Then   '運転時間
            xlSheet.Range("R9").Value = dayTotalDriving.Minutes.ToString + "分"
        Else
            xlSheet.Range("R9").Value = dayTotalDriving.Hours.ToString + "時間" + dayTotalDriving.Minutes.ToString + "分"
        End If
        xlSheet.Range("R10").Value = dblTotalMileage.ToString + " km"                      '走行距離（総計）

        If dayTotalTraveling.Hours <= 0 Then
            xlSheet.Range("AB11").Value = dayTotalTraveling.Minutes.ToString + "分"
        Else
            xlSheet.Range("AB11").Value = dayTotalTraveling.Hours.ToString + "時間" + dayTotalTraveling.Minutes.ToString + "分"
        End If


        If timeLongestDriving.Hours <= 0 Then
            xlSheet.Range("AB10").Value = timeLongestDriving.Minutes.ToString + "分"
        Else
            xlSheet.Range("AB10").Value = timeLongestDriving.Hours.ToString + "時間" + timeLongestDriving.Minutes.ToString + "分"
        End If
        If dayTotalOverSpeed.Hours <= 0 Then
            xlSheet.Range("AB9").Value = dayTotalOverSpeed.Minutes.ToString + "分"
        Else
            xlSheet.Range("AB9").Value = dayTotalOverSpeed.Hours.ToString + "時間" + dayTotalOverSpeed.Minutes.ToString + "分"
        End If

        ' Same averaging as the other layout, written to AB12.
        xlSheet.Range("AB12").Value = CInt(dblAveSpeed / DvLog.GetLength(1)).ToString + " km/h"              '平均速度
        xlSheet.Range("AB13").Value = CInt(dblMaxSpeed).ToString + " km/h"                      '最大速度

    End Sub

    Private Sub PrSubXlsDataGridCalc()
        ' Stay times from grid column 4 are bucketed by the kind in column 1.
        Dim rect As TimeSpan = TimeSpan.Parse("00:00:00")                          '休憩
        Dim standby As TimeSpan = TimeSpan.Parse("00:00:00")                       '待機
        Dim huriwake As TimeSpan = TimeSpan.Parse("00:00:00")                      '振分
        Dim tiem_sa As TimeSpan = TimeSpan.Parse("00:00:00")                       '荷積・荷卸
        Dim str_Kbn As String
        Dim strToll As String = Nothing

        Dim intTollTotalFee As Integer = 0                    '通行料合計
        ' Rows 0 to RowCount - 2 cover every data row and skip the placeholder.
        For loop_cnt As Integer = 0 To DataGridView1.RowCount - 2
            strToll = DataGridView1.Item(6, loop_cnt).Value
            ' Toll text is added when its first character is a digit, with Val reading the leading
            ' number, e.g. "1200円" adds 1200.
            If Char.IsDigit(strToll) Then                                           '数値なら
                intTollTotalFee = intTollTotalFee + Val(strToll)                    '通行料
            End If

            str_Kbn = DataGridView1.Item(1, loop_cnt).FormattedValue
            ' The toll is added before this check, so a row with a toll but no stay time still
            ' counts toward the fee.
            If CStr(DataGridView1.Item(4, loop_cnt).FormattedValue) = vbNullString Then Continue For
            ' 休憩 goes to rest, 交代 or その他 to huriwake, 荷積 or 荷卸 to tiem_sa and 待機 to standby; 開始
            ' and 終了 rows are ignored.
            If Not (str_Kbn = "待機") Then
                If str_Kbn = "休憩" Then
                    rect += TimeSpan.Parse(CStr(DataGridView1.Item(4, loop_cnt).FormattedValue))
                ElseIf str_Kbn = "交代" OrElse str_Kbn = "その他" Then
                    huriwake += TimeSpan.Parse(CStr(DataGridView1.Item(4, loop_cnt).FormattedValue))
                ElseIf str_Kbn = "荷積" OrElse str_Kbn = "荷卸" Then
                    tiem_sa += TimeSpan.Parse(CStr(DataGridView1.Item(4, loop_cnt).FormattedValue))
                End If
            Else
                standby += TimeSpan.Parse(CStr(DataGridView1.Item(4, loop_cnt).FormattedValue))
            End If
        Next
        ' Each bucket is written as "N分" below one hour, else "H時間M分", to R for model 4 and S
        ' otherwise (huriwake to AB8 or AE8).
        If tiem_sa.Hours <= 0 Then
            If mintModel = 4 Then
                xlSheet.Range("R11").Value = tiem_sa.Minutes.ToString + "分"                     '荷積・荷卸時間
            Else
                xlSheet.Range("S11").Value = tiem_sa.Minutes.ToString + "分"                     '荷積・荷卸時間
            End If
        Else
            If mintModel = 4 Then
                xlSheet.Range("R11").Value = tiem_sa.Hours.ToString + "時間" + tiem_sa.Minutes.ToString + "分"    '荷積・荷卸時間
            Else
                xlSheet.Range("S11").Value = tiem_sa.Hours.ToString + "時間" + tiem_sa.Minutes.ToString + "分"    '荷積・荷卸時間
            End If
        End If
        If rect.Hours <= 0 Then
            If mintModel = 4 Then
                xlSheet.Range("R12").Value = rect.Minutes.ToString + "分"                      '休憩時間
            Else
                xlSheet.Range("S12").Value = rect.Minutes.ToString + "分"                      '休憩時間
            End If
        Else
            If mintModel = 4 Then
                xlSheet.Range("R12").Value = rect.Hours.ToString + "時間" + rect.Minutes.ToString + "分"     '休憩時間
            Else
                xlSheet.Range("S12").Value = rect.Hours.ToString + "時間" + rect.Minutes.ToString + "分"     '休憩時間
            End If
        End If

        If standby.Hours <= 0 Then
            If mintModel = 4 Then
                xlSheet.Range("R13").Value = standby.Minutes.ToString + "分"                      '待機時間
            Else
                xlSheet.Range("S13").Value = standby.Minutes.ToString + "分"                      '待機時間
            End If
        Else
            If mintModel = 4 Then
                xlSheet.Range("R13").Value = standby.Hours.ToString + "時間" + standby.Minutes.ToString + "分"      '待機時間
            Else
                xlSheet.Range("S13").Value = standby.Hours.ToString + "時間" + standby.Minutes.ToString + "分"      '待機時間

            End If
        End If


        If huriwake.Hours <= 0 Then                                  '振り分け時間
            If mintModel = 4 Then
                xlSheet.Range("AB8").Value = huriwake.Minutes.ToString + "分"
            Else
                xlSheet.Range("AE8").Value = huriwake.Minutes.ToString + "分"
            End If
        Else                                                        '時間指定
            If mintModel = 4 Then
                xlSheet.Range("AB8").Value = huriwake.Hours.ToString + "時間" + huriwake.Minutes.ToString + "分"
            Else
                xlSheet.Range("AE8").Value = huriwake.Hours.ToString + "時間" + huriwake.Minutes.ToString + "分"
            End If
        End If
        ' The toll total goes to AL12 for model 4, otherwise AQ12.
        If mintModel = 4 Then
            xlSheet.Range("AL12").Value = intTollTotalFee.ToString + " 円"          '通行料
        Else
            xlSheet.Range("AQ12").Value = intTollTotalFee.ToString + " 円"          '通行料
        End If
    End Sub

    Private Function PrFncCheckGridData() As Boolean                            'グリットデータ確認
        ' False unless the loop completes; every early exit leaves it False.
        PrFncCheckGridData = False
        ' The first row must be 開始 with a departure time.
        If CStr(DataGridView1.Item(1, 0).FormattedValue) = "開始" Then          'データ取得
            Dim row As Integer
            Dim strCnt As String = DataGridView1.Item(3, 0).FormattedValue
            If strCnt = vbNullString Then
                Exit Function
            End If
            ' Converts full-width characters to half-width and writes them back to the cell, e.g.
            ' "１０：００" becomes "10:00", so later parsing sees plain ASCII.
            Dim strTmp As String = StrConv(strCnt, vbNarrow, 0)
            DataGridView1.Item(3, 0).Value = strTmp
            Dim DT_start As Date
            If DateTime.TryParse(strTmp, DT_start) Then
                ' Every following row needs a parseable arrival, and a departure too unless it is
                ' the 終了 row.
                For row = 1 To DataGridView1.RowCount - 2
                    strCnt = DataGridView1.Item(2, row).FormattedValue
                    If strCnt = vbNullString Then
                        Exit Function
                    End If
                    strTmp = StrConv(strCnt, vbNarrow, 0)
                    DataGridView1.Item(2, row).Value = strTmp
                    If Not DateTime.TryParse(strTmp, DT_start) Then
                        Exit Function
                    End If
                    ' At the first 終了 row its departure is not checked, and the rows after it are
                    ' deleted.
                    If CStr(DataGridView1.Item(1, row).FormattedValue) = "終了" Then

                        If row >= DataGridView1.RowCount - 2 Then
                            Exit For
                        End If
                        ' Rows are removed from the last one backward so indices still to be
                        ' removed do not shift; e.g. 開始, 荷積, 終了, 休憩 removes only row 3.
                        Dim Drop_len As Integer = DataGridView1.RowCount - 2 - row  '終了以降の行数（後ろから削除）
                        For loop_cnt As Integer = row + Drop_len To row + 1 Step -1
                            DataGridView1.Rows.RemoveAt(loop_cnt)
                        Next
                        Exit For
                    End If
                    ' The departure of a non-final row is required and must parse.
                    strCnt = DataGridView1.Item(3, row).FormattedValue
                    If strCnt = vbNullString Then
                        Exit Function
                    End If
                    strTmp = StrConv(strCnt, vbNarrow, 0)
                    DataGridView1.Item(3, row).Value = strTmp
                    If Not DateTime.TryParse(strTmp, DT_start) Then
                        Exit Function
                    End If
                Next
                ' Reached only when no row failed.
                PrFncCheckGridData = True
            End If
        End If
    End Function

    Private Sub PrSubMakeBarGraph()
        Dim time_str_Start As String
        Dim time_str_End As String
        Dim str_span As String
        Dim str_Kbn As String
        Dim tmp_col As Integer
        Dim DEF_COL_NO_ON As Integer
        Dim DEF_COL_NO_END As Integer
        Dim row As Integer
        Dim i As Integer
        Dim value As Integer
        Dim strTmp As String = Nothing
        Dim intStart As Integer = 0                                             'グラフ範囲：開始位置
        Dim intEnd As Integer = 0                                               'グラフ範囲：終了位置
        Dim strSpanCalcTmp As String = Nothing                                  '計算用

        ' The timeline is 48 half-hour columns starting at 06:00, offset from F28; row offsets are
        ' 0 departure, 1 end, 2 travel, 3 to 6 stop kinds and 7 the longest trip.
        time_str_Start = DataGridView1.Item(3, 0).FormattedValue                '出発
        ' E.g. a first departure at 08:10 maps to column (8 - 6) * 2 = 4.
        tmp_col = PrFncTimeGetColNo(time_str_Start)                             '出発（列指定）
        Call PrSubXlsSetBackColor(0, tmp_col, True)
        For row = 1 To DataGridView1.RowCount - 2
            time_str_End = DataGridView1.Item(2, row).FormattedValue            '到着
            DEF_COL_NO_ON = PrFncTimeGetColNo(time_str_End)                     '移動（終了）
            ' An arrival on the hour ends the travel bar one column earlier, e.g. 09:00 maps to
            ' column 6, so travel fills 4 to 5; 06:00 wraps to 47.
            Dim tmp_span As TimeSpan = TimeSpan.Parse(time_str_End)
            If tmp_span.Minutes = 0 Then                                        '0分
                If DEF_COL_NO_ON > 0 Then                                       '列位置が0以外
                    DEF_COL_NO_END = DEF_COL_NO_ON - 1                          '区画終了位置
                Else
                    DEF_COL_NO_END = 47
                End If
            Else                                                                '0分以外
                DEF_COL_NO_END = DEF_COL_NO_ON                                  '区画終了位置
            End If
            For i = tmp_col To DEF_COL_NO_END                                   'GRAPH:移動時間（設定）
                Call PrSubXlsSetBackColor(2, i, True)
            Next
            ' For a trip across midnight both ends shift 12 hours, e.g. 23:00 to 01:00 becomes
            ' 11:00 to 13:00, giving a positive "02:00".
            If CDate(time_str_Start) > CDate(time_str_End) Then                 '日を跨いでいる
                time_str_Start = CDate(time_str_Start).AddHours(-12)
                time_str_End = CDate(time_str_End).AddHours(12)
            End If

            ' Only the "HH:mm" return value is used here.
            str_span = DateTimeAndTimeSpan(time_str_Start, time_str_End, strSpanCalcTmp)
            ' Zero-padded "HH:mm" strings compare correctly as text; strTmp starts as Nothing,
            ' which compares as "", so the first span always becomes the peak.
            If strTmp < str_span Then                                                                                       'ピーク
                strTmp = str_span                                                                                           'ピークタイム
                intStart = tmp_col                                                                                          'ピーク開始位置
                intEnd = DEF_COL_NO_END                                                                                     'ピーク終了位置
            End If
            time_str_Start = DataGridView1.Item(3, row).FormattedValue         '出発
            ' A stop with a departure colours from its arrival column to the departure column,
            ' e.g. 09:40 maps to 7, so a 荷積 stop arriving 09:00 fills 6 to 7.
            If time_str_Start <> vbNullString Then
                tmp_col = PrFncTimeGetColNo(time_str_Start)
                tmp_span = TimeSpan.Parse(time_str_Start)
                If tmp_span.Minutes = 0 Then                                        '0分
                    If tmp_col > 0 Then                                       '列位置が0以外
                        DEF_COL_NO_END = tmp_col - 1                          '区画終了位置
                    Else
                        DEF_COL_NO_END = 47
                    End If
                Else                                                                '0分以外
                    DEF_COL_NO_END = tmp_col                                  '区画終了位置
                End If
            Else
                ' With no departure (the closing row) the next span starts at the arrival column.
                tmp_col = DEF_COL_NO_ON
                DEF_COL_NO_END = DEF_COL_NO_ON
            End If

            str_Kbn = DataGridView1.Item(1, row).FormattedValue                 '種類
            ' Kinds choose graph rows; 開始 and unknown kinds fall to row 3 with 荷積 and 荷卸.
            Select Case str_Kbn
                Case "荷積", "荷卸"
                    value = 3
                Case "待機"
                    value = 4
                Case "休憩"
                    value = 5
                Case "交代", "その他"
                    value = 6
                Case "終了"
                    value = 1
                Case Else
                    value = 3
            End Select
            ' 終了 marks just the arrival column in row 1; every other kind fills a range.
            If value > 1 Then
                For i = DEF_COL_NO_ON To DEF_COL_NO_END
                    Call PrSubXlsSetBackColor(value, i, True)
                Next
            Else
                Call PrSubXlsSetBackColor(value, DEF_COL_NO_ON, True)
            End If
        Next
        ' The longest trip is marked again in row 7; with no trips, intStart and intEnd are both
        ' 0, so only column 0 is marked.
        For i = intStart To intEnd
            Call PrSubXlsSetBackColor(7, i, True)
        Next

    End Sub

    Private Sub PrSubXlsSetBackColor(pintRow As Integer, pintCol As Integer, pblnSet As Boolean)
        Dim XlsCelll, objInterior As Object
        ' Cells are addressed relative to F28 so graph row and column start at 0.
        XlsCelll = xlSheet.Range("F28").Offset(RowOffset:=pintRow, ColumnOffset:=pintCol)
        objInterior = XlsCelll.Interior
        If pblnSet = True Then
            ' Palette index 44 fills the cell, while -4142 is Excel's value for no fill; every
            ' call shown passes True.
            objInterior.ColorIndex = 44
        Else
            objInterior.ColorIndex = -4142
        End If
        If Marshal.IsComObject(objInterior) AndAlso Marshal.ReleaseComObject(objInterior) <> 0 Then Marshal.FinalReleaseComObject(objInterior)
        If Marshal.IsComObject(XlsCelll) AndAlso Marshal.ReleaseComObject(XlsCelll) <> 0 Then Marshal.FinalReleaseComObject(XlsCelll)
        objInterior = Nothing
        XlsCelll = Nothing
    End Sub

    Private Function PrFncTimeGetColNo(pstrTime As String) As Integer
        Dim intColNo As Integer
        Dim TimeSpan_Frg = TimeSpan.Parse(pstrTime)
        Dim intHrs = TimeSpan_Frg.Hours
        Dim intMins = TimeSpan_Frg.Minutes
        ' Half-hour slots from 06:00, with hours before 6 placed after 23:00, e.g. 05:45 maps to
        ' (18 + 5) * 2 + 1 = 47.
        If intHrs >= 6 Then                                                     '6時以降
            intColNo = (intHrs - 6) * 2
        Else                                                                    '6時前
            intColNo = (18 + intHrs) * 2
        End If

        ' Only minutes above 30 take the second slot, so 06:30 maps to 0 and 14:31 to 17.
        If intMins > 30 Then                                                    '30分超
            intColNo = intColNo + 1
        End If
        PrFncTimeGetColNo = intColNo
    End Function

    Private Sub PrSubXlsSetDataGridData(pintStartNo As Integer, pintEndNo As Integer, pintPage As Integer)

        Dim objTarget As Object
        Dim intCnt, intEndCnt As Integer


        ' The left block holds up to 10 rows from C16; e.g. rows 0 to 14 put 0 to 9 on the left.
        If (pintEndNo - pintStartNo) < 10 Then                              '10行未満
            intEndCnt = pintEndNo - pintStartNo
        Else
            intEndCnt = 9
        End If
        objTarget = xlSheet.Range("C16").Offset(RowOffset:=intCnt, ColumnOffset:=0)
        For intCnt = 0 To intEndCnt
            objTarget = xlSheet.Range("C16").Offset(RowOffset:=intCnt, ColumnOffset:=0)
            objTarget.Value = DataGridView1.Item(1, pintStartNo + intCnt).FormattedValue '作業項目
            objTarget = xlSheet.Range("F16").Offset(RowOffset:=intCnt, ColumnOffset:=0)
            objTarget.Value = DataGridView1.Item(2, pintStartNo + intCnt).FormattedValue '到着(b)
            objTarget = xlSheet.Range("I16").Offset(RowOffset:=intCnt, ColumnOffset:=0)
            objTarget.Value = DataGridView1.Item(3, pintStartNo + intCnt).FormattedValue '出発(c)
            objTarget = xlSheet.Range("L16").Offset(RowOffset:=intCnt, ColumnOffset:=0)
            objTarget.Value = DataGridView1.Item(4, pintStartNo + intCnt).FormattedValue '作業時間
            objTarget = xlSheet.Range("O16").Offset(RowOffset:=intCnt, ColumnOffset:=0)
            objTarget.Value = DataGridView1.Item(5, pintStartNo + intCnt).FormattedValue 'メモ
            objTarget = xlSheet.Range("U16").Offset(RowOffset:=intCnt, ColumnOffset:=0)
            objTarget.Value = DataGridView1.Item(6, pintStartNo + intCnt).FormattedValue '通行料
            objTarget = xlSheet.Range("X16").Offset(RowOffset:=intCnt, ColumnOffset:=0)
            If DataGridView1.Item(7, pintStartNo + intCnt).FormattedValue <> vbNullString Then
                objTarget.Value = DataGridView1.Item(7, pintStartNo + intCnt).FormattedValue & " km" '距離
            End If
        Next
        ' The right block takes rows from pintStartNo + 10 at AD16, e.g. 14 - 0 - 10 = 4 writes
        ' rows 10 to 14; with 10 rows or fewer the count is negative and the loop does nothing.
        If (pintEndNo - pintStartNo) < 20 Then                              '開始行から20行未満
            intEndCnt = pintEndNo - pintStartNo - 10
        Else
            intEndCnt = 9
        End If
        For intCnt = 0 To intEndCnt
            objTarget = xlSheet.Range("AD16").Offset(RowOffset:=intCnt, ColumnOffset:=0)
            objTarget.Value = DataGridView1.Item(1, pintStartNo + 10 + intCnt).FormattedValue          '作業項目
            objTarget = xlSheet.Range("AG16").Offset(RowOffset:=intCnt, ColumnOffset:=0)
            objTarget.Value = DataGridView1.Item(2, pintStartNo + 10 + intCnt).FormattedValue          '到着(b)
            objTarget = xlSheet.Range("AJ16").Offset(RowOffset:=intCnt, ColumnOffset:=0)
            objTarget.Value = DataGridView1.Item(3, pintStartNo + 10 + intCnt).FormattedValue          '出発(c)
            objTarget = xlSheet.Range("AM16").Offset(RowOffset:=intCnt, ColumnOffset:=0)
            objTarget.Value = DataGridView1.Item(4, pintStartNo + 10 + intCnt).FormattedValue          '作業時間
            objTarget = xlSheet.Range("AP16").Offset(RowOffset:=intCnt, ColumnOffset:=0)
            objTarget.Value = DataGridView1.Item(5, pintStartNo + 10 + intCnt).FormattedValue          'メモ
            objTarget = xlSheet.Range("AV16").Offset(RowOffset:=intCnt, ColumnOffset:=0)
            objTarget.Value = DataGridView1.Item(6, pintStartNo + 10 + intCnt).FormattedValue          '通行料
            objTarget = xlSheet.Range("AY16").Offset(RowOffset:=intCnt, ColumnOffset:=0)
            If DataGridView1.Item(7, pintStartNo + 10 + intCnt).FormattedValue <> vbNullString Then
                objTarget.Value = DataGridView1.Item(7, pintStartNo + 10 + intCnt).FormattedValue & " km"          '距離
            End If
        Next
        ' The leading apostrophe makes Excel store "p / n" as text; the page number is pintStartNo
        ' \ 20 + 1, e.g. start 40 is page 3.
        xlSheet.Range("AZ48").Value = "'" + (pintStartNo \ 20 + 1).ToString + " / " + pintPage.ToString                              'ページ

        If Marshal.IsComObject(objTarget) AndAlso Marshal.ReleaseComObject(objTarget) <> 0 Then Marshal.FinalReleaseComObject(objTarget)
        objTarget = Nothing
    End Sub
End Class
