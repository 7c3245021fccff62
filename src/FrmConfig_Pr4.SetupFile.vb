' Keeps the setup image bytSetUp_Update for this configuration form. It resets the image to
' defaults, reads and writes setup.dat with per-region additive checksums, adds records to a
' 100-slot circular log inside the same image, and fills the form's combo boxes. Reads go through
' PrFncReadSetupData, which checks three stored checksums and returns a zero image on any mismatch
' or exception. The two writers stamp four checksums into the caller's array, then write it to a
' main and a backup file. Button handlers set flag bytes and the exit codes intDspAbort and
' intCloseNo before the form closes.
Imports System.IO

Partial Friend Class FrmConfig_Pr4
    Inherits System.Windows.Forms.Form

#Region "Event 処理"

    '======================================================================================
    '   機能：ボタン[BtnSetInit]がクリックイベント
    ' 　引数：sender　：イベント発生源
    '   　　：e        ：イベント呼び出し時に渡されたイベントデータを含むオブジェクト
    '======================================================================================
    Private Sub BtnSetInit_Click(sender As System.Object, e As System.EventArgs) Handles BtnSetInit.Click
        ' Stays True through the whole reset and redraw, and is set back to False only after
        ' txtSdName has been emptied.
        blnEvCancel = True
        ' The factory reset marks bytes 4, 5 and 7 with &H55 before the defaults are
        ' applied. PrFncCheckSetUp later reads 4 and 7 as password flags.
        bytSetUp_Update(4) = &H55
        ' Byte 5 is also tested by the Label9 and Panel9 hover handlers, but they read bytSetUp,
        ' not this updated copy, so the mark does not show there until the two are synchronised.
        bytSetUp_Update(5) = &H55
        bytSetUp_Update(7) = &H55
        '--- 初期化 ---
        Call PrSubSetInitSetting()

        ' An array declared 0 To 500 holds 501 bytes, so the copy below zeroes offsets 1536
        ' through 2036 inclusive of bytSetUp_Update.
        Dim bytClr(0 To 500) As Byte    ' 機能クリア時初期化用
        Array.Clear(bytClr, 0, bytClr.Length)
        System.Buffer.BlockCopy(bytClr, 0, bytSetUp_Update, 1536, bytClr.Length)    ' 初期状態クリア
        bytClr = Nothing
        ' Must run after both the defaults and the zeroed block are in place, because it redraws
        ' the controls from bytSetUp_Update as it stands.
        Call PrSubDspRefresh(bytSetUp_Update)                   ' 初期値表示
        txtSdName.Text = Nothing                                    ' 走行日誌名称（既定の名称）を初期化
        blnEvCancel = False

        '--- 機能クリア時初期化させる処理を組込む ---
        intDspAbort = 2                                         ' 初期化（"機能クリア"が行われた場合、【全記録】に戻す）
        ' Exit code 2 marks a factory reset, as opposed to 1 from BtnSetDataClr_Click and 3 from
        ' PuSubSetPassNG_Clr.
        intCloseNo = 2
        Close()
    End Sub

    '======================================================================================
    '   機能：設定値の初期化処理
    ' 　引数：なし
    '======================================================================================
    Private Sub PrSubSetInitSetting()
        ' 全記録タイマーのみ無効
        bytSetUp_Update(DEF_UOF_ALLREC) = &H1
        ' 衝撃タイマーのみ有効
        bytSetUp_Update(DEF_UOF_SHEVST) = &H1
        ' 標準感度
        bytSetUp_Update(DEF_UOF_SHKLEV) = &H4S
        ' 駐車＋衝撃感度
        bytSetUp_Update(DEF_UOF_SWEVST) = &H1
        ' 駐車のみ無効
        bytSetUp_Update(DEF_UOF_SPEVST) = &H0
        ' HD（大きくりフレーム）
        bytSetUp_Update(DEF_UOF_RECSIZ) = &H2S
        ' 0:1ｶﾒ 10fps 1:2ｶﾒ 5+5fps 2:2ｶﾒ 10+10fps
        bytSetUp_Update(DEF_UOF_RECFLM) = &H2S
        ' 記録無効
        bytSetUp_Update(DEF_UOF_SRECON) = &H1S
        ' ブザー音声･ボリューム MAX
        bytSetUp_Update(DEF_UOF_VOLSET) = &H5S
        ' 速度パルス制御設定
        bytSetUp_Update(DEF_UOF_CPULST) = &H8S
        ' LED設定は【ON】
        bytSetUp_Update(DEF_UOF_LEDSET) = &H0
        ' エンジンオイル交換時期は【OFF】
        bytSetUp_Update(DEF_UOF_OILCHG) = &H0
        ' 12Tタイヤ交換時期は【OFF】
        bytSetUp_Update(DEF_UOF_12TSET) = &H0
        ' 安全運転度診断【OFF】
        bytSetUp_Update(DEF_UOF_SAFEST) = &H0
        ' 速度／距離算出【GPS】
        bytSetUp_Update(DEF_UOF_GPSANA) = &H0
        ' 速度超過警告設定【OFF】
        bytSetUp_Update(DEF_UOF_SPDALM) = &H0
        ' ECO診断設定【OFF】
        bytSetUp_Update(DEF_UOF_ECOMOD) = &H0
        ' エンジンオイル解析 高速換算
        bytSetUp_Update(DEF_UOF_OILANA) = &HFFS
        ' エンジンオイル交換距離
        ' オドメータ(km)
        bytSetUp_Update(DEF_UOF_OILODO) = &H0
        ' Offsets 41 to 43 are written by raw index, not by a DEF_UOF_ constant. If the layout
        ' constants move, these indices must be checked by hand.
        bytSetUp_Update(41) = &H0
        bytSetUp_Update(42) = &H0
        bytSetUp_Update(43) = &H0
        ' 12Tタイヤ 標準タイヤ
        bytSetUp_Update(DEF_UOF_12TANA) = &HFFS
        ' AT制御 装着
        bytSetUp_Update(51) = &HFFS
        ' イベント設定 OFF
        For cnt As Integer = 0 To 9
            ' The two runs cover offsets 52–61 and 64–73. Bytes 62 and 63 between them are left as
            ' they were.
            bytSetUp_Update(52 + cnt) = 0
            bytSetUp_Update(64 + cnt) = 0
        Next
        ' 記録領域設定【サイズ】HD（大きい側）
        bytSetUp_Update(DEF_UOF_RECSZI) = &H0
        ' 記録領域設定【フレームレート】 0:1ｶﾒ 10fps 1:2ｶﾒ 5+5fps 2:2ｶﾒ 10+10fps
        bytSetUp_Update(DEF_UOF_RECFMI) = &H2S
        ' 記録モード設定 標準
        bytSetUp_Update(DEF_UOF_PARKIN) = &H0
        '--- 駐車記録 ---
        bytSetUp_Update(DEF_UOF_RECSZP) = &H1S
        ' The parking-record size and frame-rate bytes get their own defaults, separate from the
        ' normal-record pair set above.
        bytSetUp_Update(DEF_UOF_RECFMP) = &H0
        '--- その他 ---
        bytSetUp_Update(DEF_UOF_SREONP) = &H1S
        ' 衝撃設定 MAX
        bytSetUp_Update(DEF_UOF_SHKLVP) = &H3S
        ' 駐車モード 【ON】
        bytSetUp_Update(DEF_UOF_CANTMO) = &H2S
        ' 衝撃モード【OFF】
        bytSetUp_Update(DEF_UOF_CANTMI) = &H2S
        ' 表示を【１時間】に
        bytSetUp_Update(DEF_UOF_MAXTIM) = &H0S
        'パーキング値　モード設定　デフォルトモードに設定
        bytSetUp_Update(DEF_UOF_PAKVAL) = &H2S
        'パーキング値　モード参照先　イベント記録
        bytSetUp_Update(DEF_UOF_PAKARA) = &H0S
        ' 外部入力機能【SW】
        bytSetUp_Update(DEF_UOF_EXTSET) = &H1S
        ' 外部入力対象【記録】
        bytSetUp_Update(DEF_UOF_EXTINT) = &H1S
        ' Last default written. Anything added to the layout needs its default here, or a factory
        ' reset leaves the old value in the image.
        bytSetUp_Update(DEF_UOF_EXTEVT) = &H0S

    End Sub

    '======================================================================================
    '   機能：ボタン[BtnSetDataClr]がクリックイベント
    ' 　引数：sender　：イベント発生源
    '   　　：e        ：イベント呼び出し時に渡されたイベントデータを含むオブジェクト
    '======================================================================================
    Private Sub BtnSetDataClr_Click(sender As System.Object, e As System.EventArgs) Handles BtnSetDataClr.Click

        ' Only byte 4 is marked here, while the factory reset also marks 5 and 7. A later log
        ' entry therefore gets flag 32 from PrFncCheckSetUp, but not 16.
        bytSetUp_Update(4) = &H55

        '--- 走行日誌データクリア時初期化させる処理を組込む ---
        intDspAbort = 1
        ' Exit code 1 marks a log-data clear. The form is not closed here, so the codes take
        ' effect whenever it is closed later; a factory reset pressed afterwards overwrites them
        ' with 2.
        intCloseNo = 1
        ' Disabled so the clear cannot be requested twice while the form stays open.
        BtnSetDataClr.Enabled = False

    End Sub

    '======================================================================================
    '   機能：セットアップ機能　パスワード不一致（パブリッククラス）
    '   :掛けを中止した場合の処理を行う
    ' 　引数：なし
    '======================================================================================
    Public Sub PuSubSetPassNG_Clr()

        ' Public so another class can call it when the password check is abandoned. It marks byte
        ' 4, sets exit code 3 and leaves intDspAbort as it was.
        bytSetUp_Update(4) = &H55
        intCloseNo = 3

        Close()

    End Sub

    '======================================================================================
    '   機能：内部管理情報セットアップ値バイト列、ランダム値設定処理
    ' 　引数：pbytSet - ランダム値セットバイト列
    '======================================================================================
    Private Sub PrSubSetRandomVal(ByRef pbytSet As Byte())
        ' Writes indices 0 to 511, so pbytSet must hold at least 512 bytes or an
        ' IndexOutOfRangeException is thrown. Next(256) yields 0–255, which always fits CByte.
        Dim rnd As New Random()
        For i As Integer = 0 To 511
            ' ０〜２５５の乱数を生成
            pbytSet(i) = CByte(rnd.Next(&H100S))
        Next
    End Sub

    '======================================================================================
    '   機能：チェックサム用加算実行処理（パブリッククラス）
    ' 　引数：bytData - 対象データ
    '       ：pFrom  - 開始位置
    '       ：pTo    - 終了位置
    ' 戻り値：加算結果
    '======================================================================================
    Public Function PuFncAddSum(ByVal bytData() As Byte, ByVal pFrom As Integer, ByVal pTo As Integer) As UInt32
        ' Long is used so the running total cannot overflow: even 10,000 words of 4,294,967,295
        ' each stay far below the Long range.
        Dim lngSum As Long      ' 加算実行対象  LONG 
        Dim ulSum As UInt32     ' 結果格納
        Dim i As Integer        ' カウンタ

        lngSum = 0
        ' Reads 4-byte words in the machine byte order (little-endian on x86/x64) starting at
        ' pFrom. The last word starts at pTo-4, so bytes pFrom through pTo-1 are summed and the
        ' checksum slot at pTo is excluded. Example: (data, 0, 31228) sums the 7807 words at 0, 4,
        ' …, 31224.
        For i = pFrom To pTo - 4 Step 4         ' 4 bytes (1 Long) 毎に加算
            lngSum += BitConverter.ToUInt32(bytData, i)
        Next
        ' The extra 1 makes an all-zero region sum to 1, not 0. A zero-filled image therefore
        ' never matches a zero stored checksum.
        lngSum += 1
        ' GetBytes(Long) gives 8 bytes, and taking the first four keeps the low 32 bits, so the
        ' result is the sum modulo 2^32.
        ulSum = BitConverter.ToUInt32(BitConverter.GetBytes(lngSum), 0)
        Return ulSum
    End Function

    '======================================================================================
    '   機能：走行日誌名称　文字入力
    ' 　引数：sender　：イベント発生源
    '   　　：e        ：イベント呼び出し時に渡されたイベントデータを含むオブジェクト
    '======================================================================================
    Private Sub txtSdName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSdName.KeyPress
        ' Backspace is always let through, even when the name has reached its byte limit.
        If e.KeyChar = ControlChars.Back Then
            '--- バックスペース ---
            Return
        End If
        Select Case e.KeyChar
            ' These are the characters Windows forbids in file names. The string literals "\" and
            ' ":" are one character long and compare as chars.
            Case "\", ":", "*"c, "?"c, """"c, "<"c, ">"c, "|"c, "/"c
                '　入力不可の文字
                e.Handled = True                                '　入力した文字をキャンセル
            Case Else
                ' Counts the Shift_JIS bytes of the text before the new key is added, rejecting
                ' input once it is 32 (&H20) bytes or more. Text of 31 bytes can still take one
                ' double-byte character and reach 33. Pasted text does not pass through KeyPress.
                If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(txtSdName.Text) >= &H20 Then
                    e.Handled = True
                End If
        End Select

    End Sub

    '======================================================================================
    '   機能：速度パルス数の表示_MouseHover
    ' 　引数：sender　：イベント発生源
    '   　　：e        ：イベント呼び出し時に渡されたイベントデータを含むオブジェクト
    '======================================================================================
    Private Sub Label9_MouseHover(sender As Object, e As EventArgs) Handles Label9.MouseHover
        ' 速度パルス制御設定のカスタム項目非表示
        If bytSetUp(DEF_UOF_CPULST) = 8 Then

            ' Every branch of the Select below assigns strc, so it is never read unset.
            Dim strc As String      ' 速度パルス数

            ' Codes 1–7 give the same pulse counts as combo indices 1–7 in PrSubSetItemPULS, and 8
            ' matches its last item. The label changes only when DEF_UOF_CPULST is 8, the value
            ' PrSubSetInitSetting writes as the default.
            Select Case bytSetUp(DEF_UOF_CARPUL)
                Case 1
                    strc = " 2パルス"
                Case 2
                    strc = " 4パルス"
                Case 3
                    strc = " 6パルス"
                Case 4
                    strc = " 8パルス"
                Case 5
                    strc = "16パルス"
                Case 6
                    strc = "20パルス"
                Case 7
                    strc = "25パルス"
                Case 8      ' モード区分
                    strc = "判定中"
                Case Else
                    strc = "車速パルス"
            End Select

            ' When byte 5 holds &H55, "判定中" is shown whatever the pulse code is.
            If bytSetUp(5) = &H55 Then
                strc = "判定中"
            End If

            ' The text comes from bytSetUp, the saved state, so unsaved edits in bytSetUp_Update
            ' are not reflected.
            Label9.Text = strc

        End If

    End Sub
    '======================================================================================
    '   機能：速度パルス数の表示_MouseHover
    ' 　引数：sender　：イベント発生源
    '   　　：e        ：イベント呼び出し時に渡されたイベントデータを含むオブジェクト
    '======================================================================================
    Private Sub Panel9_MouseHover(sender As Object, e As EventArgs) Handles Panel9.MouseHover

        ' 速度パルス制御設定のカスタム項目非表示
        If bytSetUp(DEF_UOF_CPULST) = 8 Then

            Dim strc As String      ' 速度パルス数

            ' Duplicate of the Label9 hover mapping. A change to either code table must be made in
            ' both handlers.
            Select Case bytSetUp(DEF_UOF_CARPUL)
                Case 1
                    strc = " 2パルス"
                Case 2
                    strc = " 4パルス"
                Case 3
                    strc = " 6パルス"
                Case 4
                    strc = " 8パルス"
                Case 5
                    strc = "16パルス"
                Case 6
                    strc = "20パルス"
                Case 7
                    strc = "25パルス"
                Case 8      ' モード区分
                    strc = "判定中"
                Case Else
                    strc = "車速パルス"
            End Select

            ' Same override as the Label9 handler: byte 5 set to &H55 forces "判定中".
            If bytSetUp(5) = &H55 Then
                strc = "判定中"
            End If

            Label9.Text = strc

        End If

    End Sub

    '======================================================================================
    '   機能：速度パルス数の表示_Leave
    ' 　引数：sender　：イベント発生源
    '   　　：e        ：イベント呼び出し時に渡されたイベントデータを含むオブジェクト
    '======================================================================================
    Private Sub Panel9_MouseLeave(sender As Object, e As EventArgs) Handles Panel9.MouseLeave
        ' Restores the default caption. Only the panel's leave resets Label9; hovering the label
        ' itself has no matching reset here.
        Label9.Text = "車速パルス"
    End Sub

#End Region

#Region "ファイル入力処理"

    '======================================================================================
    '   機能：セットアップ情報読み込み処理
    ' 　引数：pID　：読み込み部位設定
    '　　　：0 ⇒ すべて、1 ⇒ パスワード領域のみ、2 ⇒ 走行日誌名称領域のみ、3 ⇒ ログ情報領域
    '  戻り値：読み込みデータ
    '  　　　：エラーが発生した場合、初期化データ
    '======================================================================================
    Private Function PrFncReadSetupData(ByVal pID As Integer) As Byte()
        ' If pID is not 0–3, pFrom and pTo both stay 0, and the copy below returns a 1-byte array
        ' holding byte 0 of the file.
        Dim pFrom As Integer            ' 開始位置
        Dim pTo As Integer              ' 終了位置
        ' This zero array of 41984 bytes, the whole file, is what the caller gets on any checksum
        ' mismatch, whatever pID asked for.
        Dim bytInit(0 To 41983) As Byte ' [異常発生時用]初期化データ　配列インスタンスを生成
        Try
            ' A missing file, or one shorter than 41472 bytes, makes a later ToUInt32 throw. The
            ' Catch then returns bytInit.
            Dim bytSetup() As Byte      ' 読み込みデータ

            ' セットアップファイル読込み
            bytSetup = File.ReadAllBytes(Sys.strRootDir & "setup.dat")

            ' Three regions are checked in order: bytes 0–31227 against the word at 31228,
            ' DEF_UOF_PASADR–31739 against 31740, and DEF_UOF_LOGADR–41467 against 41468. The
            ' diary-name checksum at 41980 is left to the caller.
            If PuFncAddSum(bytSetup, 0, 31228) <> BitConverter.ToUInt32(bytSetup, 31228) Then
                ' ①全体のチェックサム異常
                Return bytInit
            Else
                If PuFncAddSum(bytSetup, DEF_UOF_PASADR, 31740) <> BitConverter.ToUInt32(bytSetup, 31740) Then
                    ' ②パスワード領域のチェックサム異常
                    Return bytInit
                Else
                    If PuFncAddSum(bytSetup, DEF_UOF_LOGADR, 41468) <> BitConverter.ToUInt32(bytSetup, 41468) Then
                        ' ②ログ情報領域のチェックサム異常
                        Return bytInit
                    End If
                End If
                ' 走行日誌のチェックサムは外で行う
            End If

            ' 読み込み開始位置、終了位置を取得
            If pID = 0 Then
                ' すべて
                pFrom = 0
                ' pID 0 returns the whole file as read, so the result can be longer than 41984
                ' bytes if the file is.
                pTo = bytSetup.Length - 1
            ElseIf pID = 1 Then
                ' パスワード
                pFrom = DEF_UOF_PASADR
                ' The range ends at 31743, so the returned password block includes its own
                ' checksum word at 31740–31743.
                pTo = 31743
            ElseIf pID = 2 Then
                ' 走行日誌名称
                pFrom = DEF_UOF_SDNADR
                ' Ends at 41983 so the diary-name block carries its checksum at 41980–41983. A
                ' file shorter than 41984 bytes makes BlockCopy throw, and bytInit is returned.
                pTo = 41983
            ElseIf pID = 3 Then
                ' ログデータ
                pFrom = DEF_UOF_LOGADR
                ' Ends at 41471 so the log block carries its checksum word at 41468.
                pTo = 41471
            End If

            ' 開始位置-終了位置の配列インスタンスを生成
            Dim bytRead(0 To pTo - pFrom) As Byte
            ' 開始位置-終了位置のデータコピー
            Buffer.BlockCopy(bytSetup, pFrom, bytRead, 0, pTo - pFrom + 1)
            ' 戻り値に読み込み結果を設定
            Return bytRead
        Catch ex As Exception
            ' [例外]初期化データを戻り値に
            PrFncReadSetupData = bytInit
        End Try

    End Function

#End Region

#Region "ファイル出力処理"

    '======================================================================================
    '   機能：セットアップ情報書込み処理
    ' 　引数：pbytData　：書込みデータ（全領域分）
    '  戻り値：True　⇒　正常終了、False　⇒　チェックサム/書込みエラー
    '======================================================================================
    Private Function PrFncWriteSetupData(ByVal pbytData() As Byte) As Boolean
        ' Stays a 0-element array unless every checksum step passes.
        Dim bytAttrib() As Byte                                     ' 書込みデータ
        Dim blnRslt As Boolean                                      ' 戻り値
        ReDim bytAttrib(-1)
        ' False is returned when any checksum check fails or any file call below throws.
        blnRslt = False
        ' 全領域のチェックサムを書込み
        Buffer.BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, 0, 31228)), 0, pbytData, 31228, 4)
        ' 全領域のチェックサム
        If PuFncAddSum(pbytData, 0, 31228) = BitConverter.ToUInt32(pbytData, 31228) Then
            ' パスワード領域のチェックサムを書込み
            Buffer.BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, DEF_UOF_PASADR, 31740)), 0, pbytData, 31740, 4)
            ' パスワード領域のチェックサム
            If PuFncAddSum(pbytData, DEF_UOF_PASADR, 31740) = BitConverter.ToUInt32(pbytData, 31740) Then
                ' ログ情報のチェックサムを書込み
                Buffer.BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, DEF_UOF_LOGADR, 41468)), 0, pbytData, 41468, 4)
                ' ログ情報のチェックサム
                If PuFncAddSum(pbytData, DEF_UOF_LOGADR, 41468) = BitConverter.ToUInt32(pbytData, 41468) Then
                    ' 走行日誌名称のチェックサムを書込み
                    Buffer.BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, DEF_UOF_SDNADR, 41980)), 0, pbytData, 41980, 4)
                    ' 走行日誌名称のチェックサム
                    If PuFncAddSum(pbytData, DEF_UOF_SDNADR, 41980) = BitConverter.ToUInt32(pbytData, 41980) Then
                        ' pbytData itself is changed in place: it is an array reference, so the
                        ' caller's buffer ends up holding the stamped checksums even if the write
                        ' fails.
                        ReDim bytAttrib(0 To pbytData.Length - 1)
                        System.Buffer.BlockCopy(pbytData, 0, bytAttrib, 0, pbytData.Length)
                        Try
                            Dim strPath1 As String
                            Dim strPath2 As String

                            strPath1 = Sys.strRootDir & "setup.dat"
                            strPath2 = Sys.strRootDir & "setup_b.dat"
                            ' GetAttributes throws if either file is missing. This writer then
                            ' returns False without creating anything, unlike the desktop variant.
                            Dim attr1 As FileAttributes = IO.File.GetAttributes(strPath1)
                            Dim attr2 As FileAttributes = IO.File.GetAttributes(strPath2)
                            attr1 = attr1 And Not FileAttributes.ReadOnly
                            attr2 = attr2 And Not FileAttributes.ReadOnly
                            IO.File.SetAttributes(strPath1, attr1)
                            ' Read-only is cleared on both files first; WriteAllBytes throws on a
                            ' read-only file.
                            IO.File.SetAttributes(strPath2, attr2)
                            ' セットアップファイル作成
                            File.WriteAllBytes(strPath1, bytAttrib)
                            ' セットアップバックアップファイル作成
                            File.WriteAllBytes(strPath2, bytAttrib)
                            '書き込み禁止
                            attr1 = IO.File.GetAttributes(strPath1)
                            ' Read-only is restored only after both writes succeed. If the second
                            ' write throws, setup.dat is already updated, setup_b.dat is not, and
                            ' neither file is made read-only again.
                            attr1 = attr1 Or FileAttributes.ReadOnly
                            attr2 = IO.File.GetAttributes(strPath2)
                            attr2 = attr2 Or FileAttributes.ReadOnly
                            '書き込み禁止属性の設定
                            IO.File.SetAttributes(strPath1, attr1)
                            IO.File.SetAttributes(strPath2, attr2)
                            ' Reached only when both writes and all four attribute changes
                            ' complete without an exception.
                            blnRslt = True  ' 正常終了
                        Catch
                        End Try
                        ' Blocks the calling thread for 200 ms after every write attempt that
                        ' passed the checksums, whether the write succeeded or not.
                        System.Threading.Thread.Sleep(200)
                    End If
                End If
            End If
        End If
        Return blnRslt
    End Function

    '======================================================================================
    '   機能：セットアップ情報書込み処理（デスクトップ）
    ' 　引数：pbytData　：書込みデータ（全領域分）
    '  戻り値：True　⇒　正常終了、False　⇒　チェックサム/書込みエラー
    '======================================================================================
    Private Function PrFncWriteSetupData_DeskTop(ByVal pbytData() As Byte) As Boolean
        Dim bytAttrib() As Byte                                     ' 書込みデータ
        Dim blnRslt As Boolean                                      ' 戻り値
        ' Same checksum stamping as PrFncWriteSetupData, with the same in-place change to the
        ' caller's array.
        ReDim bytAttrib(-1)
        blnRslt = False
        ' 全領域のチェックサムを書込み
        Buffer.BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, 0, 31228)), 0, pbytData, 31228, 4)
        ' 全領域のチェックサム
        If PuFncAddSum(pbytData, 0, 31228) = BitConverter.ToUInt32(pbytData, 31228) Then
            ' パスワード領域のチェックサムを書込み
            Buffer.BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, DEF_UOF_PASADR, 31740)), 0, pbytData, 31740, 4)
            ' パスワード領域のチェックサム
            If PuFncAddSum(pbytData, DEF_UOF_PASADR, 31740) = BitConverter.ToUInt32(pbytData, 31740) Then
                ' ログ情報のチェックサムを書込み
                Buffer.BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, DEF_UOF_LOGADR, 41468)), 0, pbytData, 41468, 4)
                ' ログ情報のチェックサム
                If PuFncAddSum(pbytData, DEF_UOF_LOGADR, 41468) = BitConverter.ToUInt32(pbytData, 41468) Then
                    ' 走行日誌名称のチェックサムを書込み
                    Buffer.BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, DEF_UOF_SDNADR, 41980)), 0, pbytData, 41980, 4)
                    ' 走行日誌名称のチェックサム
                    If PuFncAddSum(pbytData, DEF_UOF_SDNADR, 41980) = BitConverter.ToUInt32(pbytData, 41980) Then
                        ReDim bytAttrib(0 To pbytData.Length - 1)
                        System.Buffer.BlockCopy(pbytData, 0, bytAttrib, 0, pbytData.Length)
                        Dim strPath1 As String
                        Dim strPath2 As String

                        ' The paths are built by appending "\" to the user's desktop folder, not
                        ' Sys.strRootDir.
                        strPath1 = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\setup.dat"
                        strPath2 = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\setup_b.dat"

                        ' Existence is checked so that new files can be created on the desktop.
                        ' An IO error leaves the result False.
                        Try
                        If File.Exists(strPath1) Then
                            Dim attr1 As FileAttributes = IO.File.GetAttributes(strPath1)
                            attr1 = attr1 And Not FileAttributes.ReadOnly
                            IO.File.SetAttributes(strPath1, attr1)
                        End If
                        If File.Exists(strPath2) Then
                            Dim attr2 As FileAttributes = IO.File.GetAttributes(strPath2)
                            attr2 = attr2 And Not FileAttributes.ReadOnly
                            IO.File.SetAttributes(strPath2, attr2)
                        End If
                        ' セットアップファイル作成
                        File.WriteAllBytes(strPath1, bytAttrib)
                        ' セットアップバックアップファイル作成
                        File.WriteAllBytes(strPath2, bytAttrib)
                        ' Read-only is set on both desktop files after writing. A second export
                        ' must therefore clear it again, which the existence checks above do.
                        Dim attr3 As FileAttributes = IO.File.GetAttributes(strPath1)
                        attr3 = attr3 Or FileAttributes.ReadOnly
                        Dim attr4 As FileAttributes = IO.File.GetAttributes(strPath2)
                        attr4 = attr4 Or FileAttributes.ReadOnly
                        IO.File.SetAttributes(strPath1, attr3)
                        IO.File.SetAttributes(strPath2, attr4)
                        ' No pause follows here, unlike PrFncWriteSetupData.
                        blnRslt = True  ' 正常終了
                        Catch exc As Exception
                        End Try
                    End If
                End If
            End If
        End If
        Return blnRslt
    End Function

#End Region

#Region "ファイル出力処理に関連する処理"

    '======================================================================================
    '   機能：ログ設定時ログ保存処理
    ' 　引数：pintCheck　：チェックマーク
    '  戻り値：書込みログバイト数
    '======================================================================================
    Private Function PrFncSetLog_ReNew(ByRef pintCheck As Integer) As Integer

        ' 変数宣言
        Dim runcnt As Short         ' 0-99 累積件数
        ' The log holds 100 records of 96 bytes at 31856 + 96*index, covering offsets 31856–41455,
        ' before the log checksum at 41468.
        Dim recidx As Short         ' 0-99　書込みインデックス
        Dim delidx As Short         ' 0-99　削除するインデックス

        ' recidx and runcnt are stored as little-endian Int16 values at offsets 31748 and 31750 of
        ' the same image.
        recidx = BitConverter.ToInt16(bytSetUp_Update, 31748)
        runcnt = BitConverter.ToInt16(bytSetUp_Update, 31750)

        ' 削除インデックス計算
        delidx = CShort(runcnt + recidx)

        ' ０リセット
        If delidx > 99 Then
            ' Slot choice, worked: not full, runcnt 5 and recidx 0 give slot 5. Full, runcnt 100
            ' and recidx 37 give 137, which wraps to 37, so the oldest record is overwritten.
            delidx = CShort(delidx - 100)
        End If

        ' 日付情報(年月日時分秒)の設定
        Buffer.BlockCopy(PrFncGetDateTime(), 0, bytSetUp_Update, 31856 + 96 * delidx, 12)
        ' チェック項目の設定(OFF,ON)
        bytSetUp_Update(31856 + 96 * delidx + 12) = PrFncCheckSetUp(pintCheck)
        ' パスワード関連設定
        PrSubSetLog_PassWord(bytSetUp_Update(31856 + 96 * delidx + 12), 31856 + 96 * delidx)
        ' PCSスレッド管理WORDをの設定（DWORD）
        Buffer.BlockCopy(bytSetUp_Update, DEF_UOF_PCSCNT, bytSetUp_Update, 31856 + 96 * delidx + 16, 80)
        ' 書込みインデックスの更新
        If runcnt > 99 Then     ' 領域オーバー
            ' Once runcnt has reached 100 it stays there, and recidx advances instead, so the next
            ' entry overwrites the next-oldest slot.
            recidx = CShort(recidx + 1)             ' 書込み割り込みインデックスをインクリメント
            If recidx > 99 Then
                recidx = 0    ' 0リセット
            End If
        Else                    ' 領域未達
            runcnt = CShort(runcnt + 1)             ' 累積インクリメント
        End If

        ' Written back after the record, so the counters always describe the records now present
        ' in the image.
        Buffer.BlockCopy(BitConverter.GetBytes(recidx), 0, bytSetUp_Update, 31748, 2)
        Buffer.BlockCopy(BitConverter.GetBytes(runcnt), 0, bytSetUp_Update, 31750, 2)

    End Function

    '======================================================================================
    '   機能：ログ保存に必要な日付を返す
    '  戻り値：日付情報（byte 配列）
    '======================================================================================
    Private Function PrFncGetDateTime() As Byte()
        ' 現在の日付を取得
        Dim strDate As DateTime = DateTime.Now
        ' 2013,6,4,17,53,33
        Dim strRet As String() = strDate.ToString("yyyy,MM,dd,HH,mm,ss").Split(New Char() {","c})

        ' Thirteen bytes: byte 0 is 2, byte 1 stays 0, bytes 2–3 hold the year as a little-endian
        ' Short, bytes 4–8 hold month, day, hour, minute and second, and bytes 9–12 are zero.
        Dim bytRet(0 To 12) As Byte

        bytRet(0) = 2
        bytRet(9) = 0
        Buffer.BlockCopy(BitConverter.GetBytes(CShort(strRet(0))), 0, bytRet, 2, 2)

        ' strRet has six parts, so i runs 0–4 and fills bytes 4–8. Example: a month part "06"
        ' becomes CByte 6 in byte 4.
        For i As Integer = 0 To strRet.Length - 2
            bytRet(4 + i) = CByte(strRet(i + 1))
        Next

        Return bytRet
    End Function

    '======================================================================================
    '   機能：ログ保存に必要なセットアップのチェック項目設定（検索機能用）
    ' 　引数：pintCheck ：チェックマーク
    '  戻り値：設定データ　(1 ⇒ 全記録機能 2 ⇒ 衝撃機能 4 ⇒ ヒーター制御停止機能)
    '======================================================================================
    ' 全記録機能     ⇒ 2
    ' 衝撃機能       ⇒ 8
    ' ヒーター制御停止機能 ⇒ 128
    '======================================================================================
    ' パスワード未設定                      ⇒ 16
    ' パスワードが１つでも全記録機能に設定  ⇒ 32
    ' パスワードが１つでも衝撃機能に設定    ⇒ 64
    '======================================================================================
    Private Function PrFncCheckSetUp(ByRef pintCheck As Integer) As Byte

        '　戻り値
        Dim bytRet As Byte = 0

        ' Input bits 1, 2 and 4 become output bits 2, 8 and 128. Example: pintCheck 3 with only
        ' byte 4 marked gives 2 Or 8 Or 32 = 42.
        If (pintCheck And 1) = 1 Then                       ' 全記録
            bytRet = bytRet Or 2
        End If

        ' Bit 8 is the bit PrSubSetLog_PassWord tests before it copies password bytes into the
        ' record.
        If (pintCheck And 2) = 2 Then                       ' 衝撃検知
            bytRet = bytRet Or 8
        End If

        If (pintCheck And 4) = 4 Then                       ' ヒータ制御遅延
            bytRet = bytRet Or 128
        End If

        ' Bytes 7, 4 and 8 of the setup are read as password flags for the log entry.
        ' BtnSetInit_Click sets 4 and 7 to &H55 before the log is written.
        If bytSetUp_Update(7) = &H55 Then         ' パスワード当初無しの場合　（戻り値 Or 16）
            bytRet = bytRet Or 16
        End If

        If bytSetUp_Update(4) = &H55 Then         ' パスワード全記録 　（戻り値 Or 32）
            bytRet = bytRet Or 32
        End If

        If bytSetUp_Update(8) = &H55 Then         ' パスワード衝撃検知　（戻り値 Or 64）
            bytRet = bytRet Or 64
        End If

        Return bytRet

    End Function

    '======================================================================================
    '   機能：ログパスワードのセット
    ' 　引数：pbytKind ：ログの種類
    ' 　引数：pintIndex：格納開始マークのインデックス値
    '======================================================================================
    Private Sub PrSubSetLog_PassWord(ByVal pbytKind As Byte, ByVal pintIndex As Integer)

        ' パスワードの設定確認
        If (pbytKind And 8) = 8 Then

            ' Bytes 10, 11, 14 and 15 of the record are written only when bit 8 is set and PWOnOff
            ' is &H55 (stored values) or &HAA (&HFF filler). Otherwise 10 and 11 keep the zeros
            ' from the date copy, and 14 and 15 keep whatever the reused slot held before.
            With SetUp_PW_Set

                If .PWOnOff = &H55 Then

                    bytSetUp_Update(pintIndex + 10) = .PWord01
                    bytSetUp_Update(pintIndex + 11) = .PWord02
                    bytSetUp_Update(pintIndex + 14) = .PWord03
                    bytSetUp_Update(pintIndex + 15) = .PWord04

                ElseIf .PWOnOff = &HAAS Then                    ' パスワードが空白だった場合

                    bytSetUp_Update(pintIndex + 10) = &HFFS
                    bytSetUp_Update(pintIndex + 11) = &HFFS
                    bytSetUp_Update(pintIndex + 14) = &HFFS
                    bytSetUp_Update(pintIndex + 15) = &HFFS

                End If
            End With
        End If

    End Sub

#End Region

#Region "ComboBox 項目設定"

    '======================================================================================
    '   機能：衝撃感度設定用項目設定
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemShockLevel(ByVal pcmb As ComboBox)
        ' Each filler clears and rebuilds its list, switches to DropDownList so only listed items
        ' can be chosen, and selects a starting index. Setting SelectedIndex raises
        ' SelectedIndexChanged on any attached handler.
        With pcmb
            .Items.Clear()
            .Items.Add("  0.1 G")
            .Items.Add("  0.2 G")
            .Items.Add("  0.3 G")
            .Items.Add("  0.35G")
            .Items.Add("  0.4 G")
            .Items.Add("  0.45G")
            .Items.Add("  0.5 G")
            .Items.Add("  0.55G")
            .Items.Add("  0.6 G")
            .Items.Add("  0.7 G")
            .Items.Add("  0.8 G")
            .Items.Add("  0.9 G")
            .Items.Add("  1.0 G")
            ' Here "OFF" is the last item, index 13, unlike the other lists where OFF is index 0.
            .Items.Add("  OFF")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：記録モード用項目設定
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemRecMode(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("1ｶﾒ  5fps")
            .Items.Add("1ｶﾒ 10fps")
            .Items.Add("1ｶﾒ 20fps")
            .Items.Add("2ｶﾒ  5+ 5fps")
            .Items.Add("2ｶﾒ 10+10fps")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：記録時サイズ用項目設定（優先モード0用）
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemRecMode1(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("QUARTER HD")
            .Items.Add("     HD")
            .Items.Add("FULL HD")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：記録時サイズ用項目設定（優先モード0用）
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemRecMode2(ByVal pcmb As ComboBox)
        ' Only two rates are offered, so a stored index above 1 has no item to select.
        With pcmb
            .Items.Clear()
            .Items.Add("  11fps")
            .Items.Add("  22fps")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：記録時サイズ用項目設定（優先モード2用）
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemRecMode3(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("     SD")
            .Items.Add("     HD")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：記録時フレームレート用項目設定（優先モード0、1用）
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemRecMode4(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("   1fps")
            .Items.Add(" 5.5fps")
            .Items.Add("  11fps")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：記録時サイズ用項目設定（優先モード0用）
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemRecMode5(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("QUARTER HD")
            .Items.Add("     HD")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：記録時フレームレート用項目設定
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemRecMode6(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("   1fps")
            .Items.Add("  11fps")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：衝撃感度連動設定用項目設定
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemShockLevel1(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("    OFF")
            .Items.Add("    鈍感")
            .Items.Add("やや鈍感")
            .Items.Add("    通常")
            .Items.Add("やや敏感")
            .Items.Add("    敏感")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：キャンセル選択ダイアログ表示時間用項目設定
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemCancelTime(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("    OFF")
            .Items.Add(" 30秒間")
            .Items.Add("  1分間")
            .Items.Add("  3分間")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：録画時間用項目設定
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemMaxTime(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("  1時間")
            .Items.Add("  2時間")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：停止電圧用項目設定
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemStopValtage(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("11.6/23.2V")
            .Items.Add("11.8/23.6V")
            .Items.Add("12.0/24.0V")
            .Items.Add("12.2/24.4V")
            .Items.Add("12.4/24.8V")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：記録領域用項目設定
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemRecArea(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("   20％")
            .Items.Add("   50％")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：外部入力方式用項目設定
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemExtItem(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("MINIﾃﾞｼﾞ方式")
            .Items.Add("DSM方式")
            .DropDownStyle = ComboBoxStyle.DropDownList
            ' Starts at index 1, the second method, where every other filler starts at 0.
            .SelectedIndex = 1
        End With
    End Sub

    '======================================================================================
    '   機能：外部入力イベント区分用項目設定
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemExtEvent(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("ｲﾍﾞﾝﾄ無し")
            .Items.Add("LOW⇒HIGH")
            .Items.Add("HIGH⇒LOW")
            .Items.Add("HIGH⇔LOW")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：ボリューム用項目設定
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemVolume(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            ' Index n is volume level n for 1–10; index 0 is OFF.
            .Items.Add("  OFF")
            .Items.Add("    1")
            .Items.Add("    2")
            .Items.Add("    3")
            .Items.Add("    4")
            .Items.Add("    5")
            .Items.Add("    6")
            .Items.Add("    7")
            .Items.Add("    8")
            .Items.Add("    9")
            .Items.Add("   10")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：PULS用項目設定
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemPULS(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("  GPS")
            .Items.Add("    2")
            .Items.Add("    4")
            .Items.Add("    6")
            .Items.Add("    8")
            .Items.Add("   16")
            .Items.Add("   20")
            .Items.Add("   25")
            ' Index 0 is GPS, 1–7 are pulse counts and 8 is automatic, the same code layout the
            ' Label9 hover handlers decode.
            .Items.Add("  オート")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：エンジンオイル用項目設定
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemOIL(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("  OFF")
            ' For n ≥ 1, index n stands for 500*n + 500 km, so index 1 is 1000 km and index 17 is
            ' 9000 km.
            .Items.Add(" 1000km")
            .Items.Add(" 1500km")
            .Items.Add(" 2000km")
            .Items.Add(" 2500km")
            .Items.Add(" 3000km")
            .Items.Add(" 3500km")
            .Items.Add(" 4000km")
            .Items.Add(" 4500km")
            .Items.Add(" 5000km")
            .Items.Add(" 5500km")
            .Items.Add(" 6000km")
            .Items.Add(" 6500km")
            .Items.Add(" 7000km")
            .Items.Add(" 7500km")
            .Items.Add(" 8000km")
            .Items.Add(" 8500km")
            .Items.Add(" 9000km")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：安全運転度診断し届用項目設定
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemCheck(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("  OFF")
            ' Index n is month n, 1–12, and index 0 is OFF.
            .Items.Add("  1月")
            .Items.Add("  2月")
            .Items.Add("  3月")
            .Items.Add("  4月")
            .Items.Add("  5月")
            .Items.Add("  6月")
            .Items.Add("  7月")
            .Items.Add("  8月")
            .Items.Add("  9月")
            .Items.Add(" 10月")
            .Items.Add(" 11月")
            .Items.Add(" 12月")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：運転支援診断し届用項目設定
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemDSup(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("  OFF")
            .Items.Add("  アラーム")
            .Items.Add("  音声")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    '======================================================================================
    '   機能：velacityアラームし届用項目設定
    ' 　引数：pcmb - 対象コンボボックス
    '======================================================================================
    Private Sub PrSubSetItemAlarm(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("  OFF")
            ' Index n is 10*n km/h, so index 12 is 120 km/h; index 0 is OFF.
            .Items.Add(" 10km/h")
            .Items.Add(" 20km/h")
            .Items.Add(" 30km/h")
            .Items.Add(" 40km/h")
            .Items.Add(" 50km/h")
            .Items.Add(" 60km/h")
            .Items.Add(" 70km/h")
            .Items.Add(" 80km/h")
            .Items.Add(" 90km/h")
            .Items.Add("100km/h")
            .Items.Add("110km/h")
            .Items.Add("120km/h")
            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

#End Region

End Class
