' Reads recorder AVI files from a card or folder and turns them into the form's playback tables;
' it also checks setup files, the password and free disk space. PrFncGetFileInfo reads each file's
' 512-byte trailer through PrfncGetAviFileInfo and its header through PrfncGetAviFileTime. It
' stores them in StructAviFileInfo, a grid of eight event rows with one column per input file, and
' extracts missing thumbnails. PrSubSetSysData_AVIFILE then takes one event row of that grid,
' groups it into titles and tracks in StructAviPlayInfo, sizes the per-title Sys arrays and fills
' their trigger data from each title's first file. PrFncGetFileInfo must run first, because the
' later routines only read the grid it fills.
Imports PRO4View.mdlAvi
Imports PRO4View.mdlFileCtrl
Imports System.IO
Imports System.Text
Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

#Region "宣言"
    ' <<< 06/03/16 スピードアップ対応 >>>
    ' <<< 06/03/07 スピードアップ対応 >>>
#Region "外部受け渡し用制御データ"
    ' <<< 06/03/07 スピードアップ対応 >>>
#End Region
#End Region

#Region "システムの異常判断・パスワード関連"

    ' 内 容  : （プログレスバーを使った処理）トラックファイル取込
    ' 機 能  : トラックファイル情報取込処理
    ' 返り値  : True  - 読込正常終了 False - 読込エラー
    ' 機能説明: 引き数で渡されたトラックファイル名を読み込み、取得した情報を各配列に格納する。
    '           (1)読込エラー時は例外が発生するので確認が必要
    '           (2)引き数に渡すトラックファイル名はファイルのパス付デ記述しておく事
    ' 備 考  : 下記の配列はその日１日の分
    '           StructAviFileInfo(イベント番号,トラックファイル数)  ファイル情報
    Private Function PrFncGetFileInfo(ByVal pFilePath() As String) As Boolean

        ' Holds the trailer of the file being read; each call to PrfncGetAviFileInfo replaces it
        ' with a new 512-byte array.
        Dim bteChk(511) As Byte                                       'データ格納用
        ' These three arrays are parallel title tables. A title is one distinct combination of
        ' timestamp, save name and directory, stored at the first free index, so there are never
        ' more titles than files.
        Dim pstrDayTime(pFilePath.Length - 1) As String               '年月日時分秒
        Dim pstrSDName(pFilePath.Length - 1) As String                '保存名称
        Dim pstrPath1(pFilePath.Length - 1) As String                 '保存パス
        ' Rows are the mapped event IDs 0 to 7 and columns are slots. Each row has one column per
        ' file and each file takes one slot, so a row never runs out of space. ReDim discards any
        ' grid from an earlier call.
        ReDim StructAviFileInfo(7, pFilePath.Length - 1)              'Aviファイル情報設定（イベント番号0-7,トラック数)
        Dim intCount As Int32                                       '各種カウンタ
        Dim intNo As Int32                                          '番号
        Dim intCam As Int32                                         'カメラ番号
        Dim pstrPath_Idx As Int32                                   '情報格納位置(イベント内)
        Dim blnAll As Boolean = True                                '戻り値用
        pstrPath_Idx = 0
        Dim aryEncode() As Byte                                     '保存名称(Unicode)
        Dim strSDName As String                                     '保存名称
        Dim strDirPath As String                                    'ディレクトリパス
        Dim pbteEID As Byte                                         'イベントID
        Dim pstrDayTime_Idx As Int32                                '情報格納位置(タイトル)

        ' ファイル情報取得
        For intCount = 0 To pFilePath.Length - 1

            ' ファイル内容を出力
            bteChk = PrfncGetAviFileInfo(pFilePath(intCount), 0, 512)

            ' 機種判定処理
            If Not bteChk(511) = 18 Or Not bteChk(510) = 52 Or Not bteChk(509) = 86 Or Not bteChk(508) = 120 Then

                ' Reached when bytes 508 to 511 do not all equal the first signature; a file that
                ' matches neither signature is skipped and gets no slot. Only a failure on the
                ' first file clears blnAll, and any later match sets it again, so the function
                ' returns False only when no file matched.
                If Not bteChk(511) = 86 Or Not bteChk(510) = 120 Or Not bteChk(509) = 144 Or Not bteChk(508) = 18 Then
                    If intCount = 0 Then blnAll = False
                    Continue For
                End If
                ' The second signature sets model 4 and the first sets model 3. mintModel then
                ' selects which event code table below is used, and mintArea104 is set to 204 or
                ' 104 alongside it.
                mintModel = 4
                mintArea104 = 204
            Else
                mintModel = 3
                mintArea104 = 104
            End If

            blnAll = True

            ' 年月日時分秒
            Dim strDayTime As String
            ' Builds a 14-digit timestamp: the little-endian Int16 at offset 0 padded to four
            ' digits, then bytes 2 to 6 as two digits each, so byte values 3 and 9 become "03" and
            ' "09". This string identifies the title and names its thumbnail file.
            strDayTime = BitConverter.ToInt16(bteChk, 0).ToString("0000") & bteChk(2).ToString("00")
            For intNo = 3 To 6
                strDayTime = strDayTime & bteChk(intNo).ToString("00")
            Next intNo

            ' 保存名称
            ReDim aryEncode(63)
            ' The save name is 64 bytes at offset 104 decoded as UTF-16, so it is always 32
            ' characters long. Unused zero bytes stay in the string as null characters and take
            ' part in the title comparison below.
            Buffer.BlockCopy(bteChk, 104, aryEncode, 0, 64)
            strSDName = Encoding.Unicode.GetString(aryEncode)

            ' ディレクトリパス
            strDirPath = Path.GetDirectoryName(pFilePath(intCount))

            ' タイトル番号(0から)
            For intNo = 0 To pFilePath.Length - 1

                ' Scans titles in order. The first empty entry takes a new title, and an entry
                ' with equal timestamp, name and directory reuses its index. Entries fill from
                ' index 0 with no gaps and there are fewer titles than files so far, so one of the
                ' two cases is always reached.
                If pstrDayTime(intNo) = vbNullString And pstrSDName(intNo) = vbNullString Then
                    pstrDayTime(intNo) = strDayTime
                    pstrSDName(intNo) = strSDName
                    pstrPath1(intNo) = strDirPath
                    pstrDayTime_Idx = intNo

                    Exit For
                ElseIf pstrDayTime(intNo) = strDayTime And pstrSDName(intNo) = strSDName And pstrPath1(intNo) = strDirPath Then

                    pstrDayTime_Idx = intNo
                    Exit For
                End If

                ' 応答なし回避
                PicWait.Refresh()
                ' Messages are pumped only when intNo is a multiple of 4 (0, 4, 8, ...), so other
                ' form events can run in the middle of this loop.
                If intNo Mod 4 = 0 Then Application.DoEvents()
            Next intNo

            ' カメラ番号取得
            intCam = 0
            ' Byte 507 equal to 170 marks the second camera; any other value counts as camera
            ' index 0. Only camera-0 records get thumbnails and define tracks later.
            If bteChk(507) = 170 Then
                intCam = 1     ' (カメラ2)
            End If

            ' Maps the raw event code in byte 7 to an event row; code 3 goes to row 2 on model 3
            ' but to row 7 on model 4. A code with no case leaves pbteEID at the previous accepted
            ' file's value, or 0 for the first file. Rows 4 and 5 are never produced.
            If mintModel = 3 Then
                ' 旧モデル(D300)
                Select Case bteChk(7)
                    Case 0
                        pbteEID = bteChk(7)
                    Case 1
                        pbteEID = 3
                    Case 2
                        pbteEID = 2
                    Case 3
                        pbteEID = 2
                    Case 4
                        pbteEID = 1
                    Case Else

                End Select
            Else
                ' 新モデル(D800,D810,D940)
                Select Case bteChk(7)
                    Case 0
                        pbteEID = bteChk(7)
                    Case 1
                        pbteEID = 3
                    Case 2
                        pbteEID = 2
                    Case 3
                        pbteEID = 7
                    Case 4
                        pbteEID = 2
                    Case 5
                        pbteEID = 2
                    Case 6
                        pbteEID = 1
                    Case 7
                        pbteEID = 6
                End Select
            End If

            'イベント内の空き位置を検索
            For intNo = 0 To pFilePath.Length - 1

                ' Finds the first unused column in this event row. Columns fill from the left, so
                ' column 0 is always used before any other, which PrFncGetAVIFile_Event relies on.
                With StructAviFileInfo(pbteEID, intNo)

                    If .strDayTime = vbNullString And .strPath = vbNullString Then
                        pstrPath_Idx = intNo
                        Exit For
                    End If

                End With
            Next intNo

            ' IndexNo is the title index plus one, so that 0 can mean an empty slot in
            ' PrSubSetSysData_AVIFILE; EventNo keeps the unmapped code from byte 7.
            With StructAviFileInfo(pbteEID, pstrPath_Idx)

#Region "D800,D810,D940用"
                .IndexNo = pstrDayTime_Idx + 1
                .EventNo = bteChk(7)
                ' TrackNo is the signed 16-bit value at offsets 8 and 9; it later becomes a column
                ' index into StructAviPlayInfo.
                .TrackNo = BitConverter.ToInt16(bteChk, 8)
                .CamNo = intCam
                .CamSet = bteChk(12)
                .strDayTime = strDayTime
                .strPath = Path.GetDirectoryName(pFilePath(intCount))
                .strFileName = Path.GetFileName(pFilePath(intCount))
                .strFullPath = pFilePath(intCount)
                ' Opens the file a second time to read its header length; this is done for every
                ' accepted file, including camera-1 files.
                .lngTrTime = PrfncGetAviFileTime(.strFullPath)

#End Region

#Region "D300専用"
                .strSDName = strSDName
                .intModel = mintModel
#End Region

            End With

        Next intCount

        'アーカイブ用SDカードの場合、読込んだファイルが全てスキップ情報の場合も抜ける(ファイル数が０になるため）
        If blnAll = False Then
            ' When no file matched a signature, no thumbnail folder is created or checked.
            PrFncGetFileInfo = blnAll
        Else

            ' サムネイル用ディレクトリの有無
            If Dir(Path.GetDirectoryName(pFilePath(0)) & "\jpg", FileAttribute.Directory) = vbNullString Then
                PuSubMkDir(Path.GetDirectoryName(pFilePath(0)) & "\jpg")
            End If

            ' 各カメラNoのサムネイル用ファイル作成
            For intCount = 0 To StructAviFileInfo.GetLength(0) - 1
                For intNo = 0 To StructAviFileInfo.GetLength(1) - 1

                    With StructAviFileInfo(intCount, intNo)

                        ' Only camera-0 records get a thumbnail, and it is named after the title
                        ' timestamp, so the files of one title share one JPEG and an existing one
                        ' is not rebuilt.
                        If .CamNo = 0 Then
                            ' サムネイルが無いなら作る
                            If .strDayTime <> vbNullString And .strFullPath <> vbNullString Then

                                If PuFncFileExist(.strPath & "\jpg\" & .strDayTime & ".jpg") = False Then

                                    ' A record's folder may differ from the first path's folder,
                                    ' so its own jpg subfolder is created here when missing.
                                    If Directory.Exists(.strPath & "\jpg\") = False Then
                                        PuSubMkDir(.strPath & "\jpg")
                                    End If
                                    PrSubMakeThumbnail(.strFullPath, .strPath & "\jpg\" & .strDayTime & ".jpg")
                                End If
                            End If
                        End If

                    End With
                Next intNo
            Next intCount

            ' サムネイルimgが存在しなかったら、フォルダを削除
            If Directory.GetFiles(Path.GetDirectoryName(pFilePath(0)) & "\jpg", "*.jpg", SearchOption.AllDirectories).Length = 0 Then
                PuSubDlDir(Path.GetDirectoryName(pFilePath(0)) & "\jpg")
            End If

            ' 戻り値設定
            PrFncGetFileInfo = blnAll

            ' メモリ開放
            bteChk = Nothing
            aryEncode = Nothing
            bteChk = Nothing
            aryEncode = Nothing
        End If

    End Function

    ' 内 容  : Aviファイル最終部からのデータ出力
    ' 機 能  : Aviファイルの最終部からデータを任意読み込みする
    ' 返り値  : Byte() - 取得情報
    ' 機能説明: 指定されたディレクトリ内の任意のファイルのaviファイル内容を出力する
    ' 備 考  : なし
    Private Function PrfncGetAviFileInfo(ByVal pstrPath As String, _
                                          ByVal pintReadNo As Int32, _
                                          ByVal pintSize As Int32) As Byte()
        ' ファイルストリーム生成
        Dim fs As New FileStream(pstrPath, FileMode.Open, FileAccess.Read)

        ' ファイル内データ出力 
        Dim Chk(pintSize - 1) As Byte

        ' Reads pintSize bytes starting pintReadNo bytes into the final 512 bytes of the file;
        ' with 0 and 512 this is the whole trailer. A file shorter than 512 bytes makes Seek raise
        ' IOException, which reaches the caller after Finally closes the stream. If the range runs
        ' past the end of the file, the remaining bytes stay zero.
        Try
            ' シーク位置変更
            fs.Seek(-512 + pintReadNo, SeekOrigin.End)

            ' ファイルデータを読み込み
            fs.Read(Chk, 0, pintSize)
        Finally
            ' ファイルを閉じる
            fs.Close()
        End Try

        ' 戻り値設定
        PrfncGetAviFileInfo = Chk

        ' メモリ解放
        Chk = Nothing
        Chk = Nothing

    End Function

    ' 内 容  : ファイルの時間を返す
    ' 機 能  : ファイルの時間を返す
    ' 返り値  : Long - 取得情報
    ' 機能説明: 指定されたaviファイルのヘッダからフレーム数とフレーム情報を読み込み、掛け合わせた値を返す
    ' 備 考  : なし
    Private Function PrfncGetAviFileTime(ByVal pstrPath As String) As Long
        ' Unlike the other readers here, this one reads the first 512 bytes of the file instead of
        ' the trailer.
        Dim fs As New FileStream(pstrPath, FileMode.Open, FileAccess.Read)

        Dim intFileSize As Int32  'ファイルサイズ
        intFileSize = 512

        Dim aryByte(intFileSize - 1) As Byte

        Try
            ' If the file is shorter than 52 bytes, the fields read below stay zero and the
            ' returned length is 0.
            fs.Read(aryByte, 0, intFileSize)
        Finally
            fs.Close()
        End Try
        'チャプタ数を１本目の録画時間で取得
        Dim intFrames As UInt32    'フレーム数
        intFrames = BitConverter.ToUInt32(aryByte, &H20) '32
        Dim intFrameRate As UInt32 'FPS
        intFrameRate = BitConverter.ToUInt32(aryByte, &H30) '48
        ' If the file starts with a standard AVI main header, offset 0x20 holds microseconds per
        ' frame and 0x30 holds total frames, so the product is the length in microseconds, e.g.
        ' 33,333 × 300 = 9,999,900 (about 10 s). The multiplication is done in Long, so a
        ' product above 4,294,967,295 is kept as is.
        PrfncGetAviFileTime = CLng(intFrames) * intFrameRate
        aryByte = Nothing
        aryByte = Nothing
    End Function

    ' 内 容  : サムネイル用ファイルを作成する
    ' 機 能  : サムネイル用ファイルを作成する
    ' 返り値  : なし
    ' 機能説明: 指定されたaviファイル内の画像データからサムネイル用ファイルを作成する
    ' 備 考  : なし
    Private Sub PrSubMakeThumbnail(ByVal pstrPath As String, ByVal pstrOutPath As String)

        ' Copies an embedded image out of the AVI file. The trailer at offsets 0x60 and 0x64 gives
        ' a start address and a byte count, and that many bytes, starting 8 past the address, are
        ' written out unchanged as the thumbnail.
        Dim fs As New FileStream(pstrPath, FileMode.Open, FileAccess.Read)

        Dim Chk(511) As Byte

        Try
            fs.Seek(-512, SeekOrigin.End)
            fs.Read(Chk, 0, 512)
            Dim intStartAddr As Int32
            intStartAddr = BitConverter.ToInt32(Chk, &H60)
            Dim intReadSize As Int32
            intReadSize = BitConverter.ToInt32(Chk, &H64)
            ' The stored start address and size must lie inside the file, including the 8 bytes
            ' skipped at the seek below. Otherwise no thumbnail is written. CLng keeps the sum from
            ' overflowing Int32.
            If intReadSize < 0 OrElse intStartAddr < 0 OrElse CLng(intStartAddr) + 8 + intReadSize > fs.Length Then
                Exit Sub
            End If
            ' A stored size of 0 gives an empty array, so an empty JPEG file is written.
            ReDim Chk(intReadSize - 1)

            fs.Seek(intStartAddr + 8, SeekOrigin.Begin)
            fs.Read(Chk, 0, intReadSize)
        Finally
            fs.Close()
        End Try

        ' WriteAllBytes replaces any file already at the path. When the range check above exits
        ' early, no file is created.
        File.WriteAllBytes(pstrOutPath, Chk)

        ' メモリ解放
        Chk = Nothing
        Chk = Nothing

    End Sub

    ' 内 容  : イベント番号を取得
    ' 機 能  : イベント番号を取得する
    ' 返り値  : Int32　- 0以降の数値(該当なし時は99)
    ' 機能説明: データが格納されている最初のイベント番号を取得する
    ' 備 考  : なし
    Private Function PrFncGetAVIFile_Event() As Int32

        Dim intReaddata As Int32 '読み込み用　データ

        intReaddata = 99

        Dim intNo As Int32 '各種カウンタ

        ' Looks only at column 0 of each row, which is enough because PrFncGetFileInfo fills
        ' columns from 0 upward. With rows 0 and 1 empty and row 2 filled, it returns 2; with
        ' every row empty, it returns 99.
        For intNo = 0 To StructAviFileInfo.GetLength(0) - 1
            With StructAviFileInfo(intNo, 0)
                If .strDayTime <> vbNullString And .strFullPath <> vbNullString Then
                    intReaddata = intNo
                    Exit For
                End If
            End With
        Next

        PrFncGetAVIFile_Event = intReaddata
    End Function

    ' 内 容  : イベント番号分の付加情報取得処理
    ' 機 能  : イベント番号分の付加情報(起動トリガ、起動時間)を取得する
    ' 返り値  : なし
    ' 機能説明: ファイル最終部から付加情報を取得する
    ' 備 考  : なし
    Private Sub PrSubGetSubData_Trg(ByVal pstrPath As String, ByVal pintIndex As Int32)

        ' Reads the trailer and stores three values for title pintIndex: a Double at 0x38 and
        ' Int32 values at 0x40 and 0x44. The Sys arrays must already have at least pintIndex + 1
        ' entries, as PrSubSetSysData_AVIFILE sizes them.
        Dim fs As New FileStream(pstrPath, FileMode.Open, FileAccess.Read)

        Dim bteChk(511) As Byte
        Try
            fs.Seek(-512, SeekOrigin.End)
            fs.Read(bteChk, 0, 512)
        Finally
            fs.Close()
        End Try
        Sys.dblEventGMax(pintIndex) = BitConverter.ToDouble(bteChk, &H38) ' 56
        Sys.intEventSMax(pintIndex) = BitConverter.ToInt32(bteChk, &H40) ' 64 07/01/08 サイズはint32
        Sys.intEventMode(pintIndex) = BitConverter.ToInt32(bteChk, &H44) ' 68 06/02/23 イベント録画モード追加
        bteChk = Nothing
        bteChk = Nothing
    End Sub

    ' 内 容  : システムデータ設定処理
    ' 機 能  : Aviファイルからサムネイル用画像の設定、ファイルパス、トラック名等の設定を行う
    ' 返り値  : なし
    ' 機能説明: （プログレスバーを使った処理）
    '           引き数で渡されたイベントIDからシステム設定を行う
    ' 備 考  : なし
    Private Sub PrSubSetSysData_AVIFILE(ByVal pintID As Int32)
        Dim pstrThmPath As String = Nothing '開いているaviファイルのパス(１章目)
        Dim intCount As Int32              'カウンタ
        Dim intNo As Int32                 '比較用番号
        Dim pstrAllTitle() As String       '各チャプタのタイトル
        Dim intAllTrCnt() As Int32         '各チャプタのトラック数

        ' -------------
        ' [D300]
        'pintID
        '0:イベント：非常通報ボタン
        '1:イベント：プレクラッシュデータ
        '7:イベント：通常録画データ

        ' D300以外
        'pintID
        '0:イベント：非常通報ボタン
        '1:イベント：プレクラッシュデータ
        '2:イベント：トリガ録画(キー)
        '3:イベント：映像送信要求による録画
        '6:イベント：異常検知録画(急ブレーキ)・急ハンドル
        '7:イベント：異常検知録画

        Dim intID As Int32

        ' Codes 10 to 13 select the same rows as 0 to 3, and any unlisted code, such as 4 or 5,
        ' falls back to row 0. Later checks still test the raw pintID, so 10 counts as non-zero
        ' there.
        Select Case pintID
            Case 0, 10
                intID = 0                     ' 非常通報
            Case 1, 11
                intID = 1                     ' プレクラッシュ
            Case 2, 12
                intID = 2                     ' トリガ録画
            Case 3, 13
                intID = 3                     ' 映像送信
            Case 6
                intID = 6                     ' 異常検知(急ブレーキ)
            Case 7
                intID = 7                     ' 異常検知(共通)
            Case Else
                intID = 0
        End Select

        Dim intTitleCount As Int32 = 0  ' タイトル数 (カメラ0)

        ' This first pass only asks whether the selected row holds any record. An empty row resets
        ' the chapter count and leaves StructAviPlayInfo and the other Sys arrays as they were.
        For intCount = 0 To StructAviFileInfo.GetLength(1) - 1
            With StructAviFileInfo(intID, intCount)

                If .strDayTime <> vbNullString And .strFullPath <> vbNullString Then
                    intTitleCount = 1
                    Exit For
                End If
            End With

            PicWait.Refresh()
            If intCount Mod 4 = 0 Then Application.DoEvents()
        Next

        If intTitleCount = 0 Then
            ' 動画が1つも無い場合
            If Sys.intCountChapter <> 0 Then
                Sys.intCountChapter = 0
            End If
            Exit Sub
        End If

        'チャプタ数と各チャプタ中のトラック数をとる
        Dim intTotalTrackCount As Int32 = 0
        ' In the second pass a new title starts whenever a slot's IndexNo differs from the last
        ' one seen, so titles are runs of slots in file order. If one title's files were not
        ' adjacent in the input, that title would be counted twice.
        intTitleCount = 0
        intNo = 0
        ReDim pstrAllTitle(intTitleCount)
        ReDim intAllTrCnt(intTitleCount)

        For intCount = 0 To StructAviFileInfo.GetLength(1) - 1

            With StructAviFileInfo(intID, intCount)

                If .IndexNo <> 0 Then

                    If .IndexNo <> intNo Then

                        ' チャプタ変化点
                        intNo = .IndexNo

                        ReDim Preserve pstrAllTitle(intTitleCount)
                        ReDim Preserve intAllTrCnt(intTitleCount)

                        ' タイトル設定
                        ' 月日時間分秒
                        pstrAllTitle(intTitleCount) = .strDayTime
                        ' The count starts at 0 even when the first slot is camera 0, so
                        ' intAllTrCnt counts the camera-0 slots after the first. For example,
                        ' slots cam0 track0, cam1 track0, cam0 track1 give 1.
                        intAllTrCnt(intTitleCount) = 0    ' 01/09/18 追加
                        intTitleCount += 1
                        If .CamNo = 0 Then
                            ' チャプタ内トラック数
                            If .TrackNo > intTotalTrackCount Then
                                ' intTotalTrackCount keeps the highest camera-0 TrackNo across all
                                ' titles, not per title.
                                intTotalTrackCount = .TrackNo
                            End If
                        End If

                    Else

                        ' D800無限対応
                        If .CamNo = 0 Then
                            ' チャプタ内トラック数
                            intAllTrCnt(intTitleCount - 1) += 1
                            If .TrackNo > intTotalTrackCount Then
                                intTotalTrackCount = .TrackNo
                            End If
                        End If              ' D800無限対応

                    End If   ' If .IndexNo <> intNo Then
                End If

                ' 応答なし回避
                PicWait.Refresh()
                If intCount Mod 4 = 0 Then Application.DoEvents()
            End With
        Next

        'チャプタ数＝０の時はすぐに抜ける
        If intTitleCount = 0 Then Exit Sub

        ' The column bound is the larger of the biggest per-title count and the highest TrackNo,
        ' so every camera-0 TrackNo fits. For example, counts 2 and 1 with a top TrackNo of 3 give
        ' columns 0 to 3.
        intNo = 0
        Dim inyTitle As Int32
        For inyTitle = 0 To intAllTrCnt.Length - 1
            If intNo < intAllTrCnt(inyTitle) Then
                intNo = intAllTrCnt(inyTitle)
            End If
        Next inyTitle

        ' 最大トラック数   D800無限対応
        If intTotalTrackCount > intNo Then
            intNo = intTotalTrackCount
        End If

        ' Both arrays are rebuilt from scratch, dropping anything from an earlier call;
        ' StructAviPlayInfo gets intNo + 1 columns.
        ReDim StructAviPlayInfo(pstrAllTitle.Length - 1, intNo) '章数,トラック数
        ReDim intAviPlayTrComp(pstrAllTitle.Length - 1) '章数
        Dim intIndex As Int32 = 0
        Dim intTmpIndexNo As Int32 = 0

        ' The third pass walks the same slots and advances intIndex on each IndexNo change after
        ' the first, so its title numbers line up with the titles counted in the second pass.
        For intCount = 0 To StructAviFileInfo.GetLength(1) - 1
            With StructAviFileInfo(intID, intCount)
                ' タイトル内情報設定
                If .IndexNo <> 0 And .strFullPath <> vbNullString Then
                    If .IndexNo <> intTmpIndexNo Then
                        If intTmpIndexNo <> 0 Then
                            intIndex = intIndex + 1
                        End If
                        intTmpIndexNo = .IndexNo
                    End If

                    ' 01/01/11 カメラ番号情報取り込み処理
                    If .CamNo = 0 Then
                        ' 先頭の情報を設定
                        StructAviPlayInfo(intIndex, .TrackNo).CamSet = .CamSet
                        StructAviPlayInfo(intIndex, .TrackNo).strFullPath_1st = .strFullPath
                        StructAviPlayInfo(intIndex, .TrackNo).intID = intID
                        ' Every camera-0 cell of a title receives the same intTrCnt, the title's
                        ' count from the second pass.
                        StructAviPlayInfo(intIndex, .TrackNo).intTrCnt = intAllTrCnt(intIndex)

                        StructAviPlayInfo(intIndex, .TrackNo).strFullPath_jpg = .strPath & "\jpg\" & .strDayTime & ".jpg"

                        StructAviPlayInfo(intIndex, .TrackNo).lng1st_TrTime = .lngTrTime
                        ' D300
                        StructAviPlayInfo(intIndex, .TrackNo).strSDName = .strSDName
                        StructAviPlayInfo(intIndex, .TrackNo).intModel = .intModel

                        ' The value is overwritten by every camera-0 record with track 0 and
                        ' otherwise set only while empty, so with several folders the last track-0
                        ' record wins. A non-empty value from earlier stays if no track 0 appears.
                        If .TrackNo = 0 Or Sys.strPersonalDir = vbNullString Then
                            Sys.strPersonalDir = .strPath & "\"
                        End If
                    Else
                        ' 01/09/18 ペア比較によるコマンドボタン表示を追加
                        If StructAviPlayInfo.GetLength(1) - 1 >= .TrackNo Then
                            StructAviPlayInfo(intIndex, .TrackNo).strFullPath_2nd = .strFullPath
                        End If
                    End If
                End If

                ' 応答なし回避
                PicWait.Refresh()
                If intCount Mod 2 = 0 Then Application.DoEvents()
            End With
        Next

        ' 01/09/19 対の無いトラックがある場合の対処ルーチンを追加
        For inyTitle = 0 To StructAviPlayInfo.GetLength(0) - 1
            intAviPlayTrComp(inyTitle) = 1
            For intIndex = 0 To StructAviPlayInfo.GetLength(1) - 1
                With StructAviPlayInfo(inyTitle, intIndex)
                    If .strFullPath_1st = vbNullString Then
                        For intTmpIndexNo = intIndex + 1 To StructAviPlayInfo.GetLength(1) - 1
                            If StructAviPlayInfo(inyTitle, intTmpIndexNo).strFullPath_1st <> vbNullString Then
                                .strFullPath_1st = StructAviPlayInfo(inyTitle, intTmpIndexNo).strFullPath_1st
                                .CamSet = StructAviPlayInfo(inyTitle, intTmpIndexNo).CamSet
                                .intID = StructAviPlayInfo(inyTitle, intTmpIndexNo).intID
                                .intTrCnt = StructAviPlayInfo(inyTitle, intTmpIndexNo).intTrCnt
                                .strFullPath_jpg = StructAviPlayInfo(inyTitle, intTmpIndexNo).strFullPath_jpg
                                .strFullPath_2nd = StructAviPlayInfo(inyTitle, intTmpIndexNo).strFullPath_2nd
                                .lng1st_TrTime = StructAviPlayInfo(inyTitle, intTmpIndexNo).lng1st_TrTime
                                ' D300
                                .strSDName = StructAviPlayInfo(inyTitle, intTmpIndexNo).strSDName
                                .intModel = StructAviPlayInfo(inyTitle, intTmpIndexNo).intModel

                                StructAviPlayInfo(inyTitle, intTmpIndexNo).strFullPath_1st = vbNullString
                                StructAviPlayInfo(inyTitle, intTmpIndexNo).CamSet = 0
                                StructAviPlayInfo(inyTitle, intTmpIndexNo).intID = 0
                                StructAviPlayInfo(inyTitle, intTmpIndexNo).intTrCnt = 0
                                StructAviPlayInfo(inyTitle, intTmpIndexNo).strFullPath_jpg = vbNullString
                                StructAviPlayInfo(inyTitle, intTmpIndexNo).strFullPath_2nd = vbNullString
                                StructAviPlayInfo(inyTitle, intTmpIndexNo).lng1st_TrTime = 0
                                ' D300
                                StructAviPlayInfo(inyTitle, intTmpIndexNo).strSDName = Nothing
                                StructAviPlayInfo(inyTitle, intTmpIndexNo).intModel = 0

                                intAviPlayTrComp(inyTitle) = 0
                                Exit For
                            End If
                        Next intTmpIndexNo
                    End If
                End With

                ' 応答なし回避
                PicWait.Refresh()
                If intIndex Mod 4 = 0 Then Application.DoEvents()
            Next intIndex
        Next inyTitle

        'イベント数をセット
        With Sys
            ' The chapter count is the number of titles found in the second pass, and it sizes
            ' every per-title array below.
            .intCountChapter = intTitleCount
            If .intCountChapter > 0 Then

                ReDim .intMkComp(.intCountChapter - 1)
                ReDim .intMkSaveNo(.intCountChapter - 1)
                ReDim .intCameraMode(.intCountChapter - 1)
                ReDim .strAllTitle(.intCountChapter - 1)
                ReDim .structEncTime(1, .intCountChapter - 1)
                '全Title数 * 2 （カメラ０のTitleと１のTitle)
                ReDim .structFileNo(1, .intCountChapter - 1)
                ReDim .dblEventGMax(.intCountChapter - 1)
                ReDim .intEventSMax(.intCountChapter - 1)
                ReDim .intEventMode(.intCountChapter - 1)
                ReDim .strEventTime(.intCountChapter - 1)
                ' Only a raw ID of 0 clears the address arrays; any other value, including 10,
                ' allocates them.
                If pintID = 0 Then

                    .structOfsAdr = Nothing
                    .structIdxAdr = Nothing
                    .structJpgSiz = Nothing

                Else
                    ReDim .structOfsAdr(1, .intCountChapter - 1)
                    ReDim .structIdxAdr(1, .intCountChapter - 1)
                    ReDim .structJpgSiz(1, .intCountChapter - 1)
                End If

                'ワーク用のタイトル数をファイル情報のタイトル数に変換
                For intNo = 0 To .intCountChapter - 1
                    .strAllTitle(intNo) = pstrAllTitle(intNo)
                    .intMkComp(intNo) = 1
                    ' After gap closing, column 0 holds each title's first present track, so
                    ' intMkSaveNo takes that cell's intTrCnt.
                    .intMkSaveNo(intNo) = StructAviPlayInfo(intNo, 0).intTrCnt

                Next intNo
            Else
                .structFileNo = Nothing
            End If

        End With

        ' Trigger data is read for every title unless the raw ID is 0, taken from the file in
        ' column 0. This relies on the Sys event arrays sized just above.
        If pintID > 0 Then
            For inyTitle = 0 To Sys.intCountChapter - 1

                'パス設定
                pstrThmPath = StructAviPlayInfo(inyTitle, 0).strFullPath_1st

                'イベントデータの付加情報取得
                PrSubGetSubData_Trg_Local(pstrThmPath, inyTitle)

                ' 応答なし回避
                PicWait.Refresh()
                If inyTitle Mod 2 = 0 Then Application.DoEvents()
            Next inyTitle
        End If

        ' メモリ解放
        pstrAllTitle = Nothing
        intAllTrCnt = Nothing
        pstrAllTitle = Nothing
        intAllTrCnt = Nothing

    End Sub

    ''' <summary>
    ''' Stores the same three trailer values as PrSubGetSubData_Trg, but loads the whole file and
    ''' takes offsets from its length minus 512. A 10,000-byte file yields the Double at index
    ''' 9,544. A file shorter than 512 bytes makes BitConverter throw.
    ''' </summary>
    Private Sub PrSubGetSubData_Trg_Local(ByVal pPath As String, ByVal pintIndex As Int32)

        ' ファイルをバイト配列で読み込む
        Dim aryAviFileMediaData As Byte() = File.ReadAllBytes(pPath)

        Sys.dblEventGMax(pintIndex) = BitConverter.ToDouble(aryAviFileMediaData, aryAviFileMediaData.Length - 512 + &H38) ' 56
        Sys.intEventSMax(pintIndex) = BitConverter.ToInt32(aryAviFileMediaData, aryAviFileMediaData.Length - 512 + &H40) ' 64 07/01/08 サイズはint32
        Sys.intEventMode(pintIndex) = BitConverter.ToInt32(aryAviFileMediaData, aryAviFileMediaData.Length - 512 + &H44) ' 68 06/02/23 イベント録画モード追加

        aryAviFileMediaData = Nothing
        aryAviFileMediaData = Nothing
    End Sub

    ' 内 容  : システムファイル確認処理
    ' 機 能  : 設定ファイルとパスワードの確認
    ' 返り値  : True - 正常 False - 強制終了
    ' 機能説明: 異常時はメッセージを表示し、フォームを閉じる。
    ' 備 考  : なし
    Private Function PrFncCheckSystemFiles(ByRef puintPassKey As UInt32) As Boolean

        ' Runs the system-file check, the setup-data check and the password prompt in that order
        ' and stops at the first failure. Either file check failing yields -1, and the same key is
        ' passed to all three by reference.
        Dim intRet As Int32
        PrFncCheckSystemFiles = True    '初期設定
        intRet = 0
        If PrFncIniChkSystem(0, puintPassKey) = True Then
            If PrFncIniChkSetupData(0, puintPassKey) = True Then
                intRet = PrFncCheckPassWord(puintPassKey)               ' OKの時初期設定情報取得
            Else
                intRet = -1
                PicWait.Visible = False

            End If
        Else
            intRet = -1
            PicWait.Visible = False

        End If

        ' For -1 the message depends on intAllDataClear: 1 reports a detected data-clear or reset
        ' setting, and any other value reports a data fault. In both cases the form closes and
        ' False tells the caller to stop.
        If intRet = -1 Then         ' 自動起動時設定情報取得失敗ならメッセージ表示

            If intAllDataClear <> 1 Then
                MessageBox.Show("SDカード内のデータ異常を検出しました。" & vbCrLf & _
                           "本体にSDカードを挿入し、起動すると自動的に修復を行います。", _
                           "データ異常検出", _
                           MessageBoxButtons.OK, _
                           MessageBoxIcon.Exclamation)
            Else
                MessageBox.Show("録画データクリアまたは、出荷状態設定を検出しました。" & vbCrLf & _
                           "本体にSDカードを挿入し、起動すると自動的に設定変更を行います。", _
                           "データクリア設定検出", _
                           MessageBoxButtons.OK, _
                           MessageBoxIcon.Exclamation)
            End If
            PrSubSetControlForExit()
            intforcedTerm = 1
            Me.Close()
            PrFncCheckSystemFiles = False

        ElseIf intRet = -2 Or intRet = -3 Then   ''06/03/06 ﾊﾟｽｹｰ対応
            ' A result of -3 closes without a message; only -2 shows one. Timer_View is stopped
            ' only on this path.
            If intRet = -2 Then
                MessageBox.Show("パスワード入力に失敗しました。" & vbCrLf & _
                                "パスワードを確認してください。", _
                                "パスワード照合NG", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation)
            End If
            PrSubSetControlForExit()
            Timer_View.Enabled = False
            intforcedTerm = 1
            Me.Close()
            PrFncCheckSystemFiles = False
        ElseIf blnDataDamage Then
            MessageBox.Show("SDカード内のデータが正常に終了処理されていないことを" & vbCrLf & _
                            "確認しました。" & vbCrLf & _
                            "解決方法を参照し、データの修復作業を行ってください。" & vbCrLf & vbCrLf & _
                            "※正常に終了処理されているデータに関しては再生可能です。" & vbCrLf & vbCrLf & vbCrLf & _
                            "【解決方法】" & vbCrLf & _
                            "  ①本体にSDカードを挿入し、本体を起動してください。" & vbCrLf & _
                            "  ②自動的にデータの修復を開始します。" & vbCrLf & _
                            "  ③本体より｢修復完了しました｣とアナウンスが流れます。" & vbCrLf & _
                            "  ④本体の電源をOFFし、POWERランプのLEDが消灯していることを" & vbCrLf & _
                            "  　確認してからSDカードを取出してください。" & vbCrLf & _
                            "  ⑤ビューワソフトでの再生が可能になります。" & vbCrLf & vbCrLf, _
                            "再生できません", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
        End If

    End Function

    ' 内 容  : アカウント選択・パスワード確認
    ' 機 能  : 入力したパスワードの確認処理
    ' 返り値  : 0 - 正常終了 -2 - パスワード照合NG -3 - 入力キャンセル
    ' 機能説明: パスワード設定の有無により下記の処理を選択する
    '           (1)パスワード設定あり時： 入力画面を表示し、パスワードを照合
    '                                               ＮＧの時：エラー値を返す
    '           (2)パスワード設定なし時： 正常終了
    ' 備 考  : なし
    Private Function PrFncCheckPassWord(ByRef puintPassKey As UInt32) As Int32    ''06/03/06 ﾊﾟｽｹｰ対応
        Dim intRet As Int32              ' 本関数戻り値用
        intRet = 0
        '01/09/05 パスキーデータをSetup構造体とSys構造体に格納するよう変更
        Sys.uintSavPassKey = puintPassKey

        ' 01/01/12 自動起動時の設定ファイル読込失敗コメントをクリア
        With SBLbl_Status
            .Text = vbNullString
            .ForeColor = Color.Black
        End With

        ' The prompt appears only when PWOnOff equals &H55; with any other value the result is 0
        ' and no dialog is shown. FrmID sets blnPwInOK, and it may set intPWNGCnt to -1, which
        ' turns -2 into -3.
        If SetUp_PW.PWOnOff = &H55 Then
            SetUp_PW.blnPwInOK = False
            intPWNGCnt = 0  '' 06/03/14キャンセルが三回押された時の対応
            '最小化されてしまった入力画面を元にもどす
            If WindowState = FormWindowState.Minimized Then
                WindowState = FormWindowState.Normal
            End If
            FrmID.ShowDialog()
            FrmID.Dispose()
            If Not SetUp_PW.blnPwInOK Then                           ' 初期PWと入力キーが異なる時の動作
                intRet = -2
                If intPWNGCnt = -1 Then ''06/03/14キャンセルが三回押された時の対応
                    intRet = -3
                End If
                PicWait.Visible = False

            End If
            Me.Refresh()
        End If

        PrFncCheckPassWord = intRet
    End Function

    ''' <summary>
    ''' Shows a folder picker and returns True with the chosen folder in pstrPath, or False with
    ''' pstrPath set to Nothing on cancel. The start folder is the save path from Sys.ini in the
    ''' program folder, replaced by the first entry PuFncGetDirName returns when there is one.
    ''' Without Sys.ini, the start folder is Documents.
    ''' </summary>
    Private Function PrFncfbdCtrl(ByRef pstrPath As String) As Boolean

        Dim fbdBrowserDialog As New FolderBrowserDialog
        Dim strDefPath As String          ' ボックスデフォルト設定Path
        Dim intRet As Int32              ' 関数戻り値用
        Dim strRetBuf() As String         ' 関数戻り値情報用
        'Sys.iniの保存場所デフォルト表示
        'Sys.iniファイルよりデータ取込を行う
        If Dir(PuFncAppPath() & "Sys.ini") = "Sys.ini" Then
            'Sys.iniファイル取得
            strDefPath = PrFncGetSavePath(PuFncAppPath() & "Sys.ini")
            If Not Directory.Exists(strDefPath) Then
                strDefPath = Nothing
            Else
                intRet = 0
                strRetBuf = PuFncGetDirName(strDefPath, False, intRet)
                If intRet > 0 Then
                    strDefPath = strRetBuf(0)
                End If
            End If
        Else
            strDefPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If

        With fbdBrowserDialog
            .Description = "Aviファイルが保存されているフォルダを指定してください。"
            .RootFolder = Environment.SpecialFolder.Desktop
            ' An empty default, such as a saved folder that no longer exists, falls back to the
            ' caller's pstrPath and otherwise to Documents. A usable Sys.ini path takes priority
            ' over pstrPath.
            If strDefPath = vbNullString Then
                .SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                If pstrPath <> vbNullString Then
                    .SelectedPath = pstrPath
                End If
            Else
                .SelectedPath = strDefPath
            End If
            .ShowNewFolderButton = False

        End With

        Me.Focus()
        If fbdBrowserDialog.ShowDialog(Me) = DialogResult.OK Then
            pstrPath = fbdBrowserDialog.SelectedPath
            PrFncfbdCtrl = True
        Else
            pstrPath = Nothing
            PrFncfbdCtrl = False
        End If
        Console.WriteLine(fbdBrowserDialog.SelectedPath)

        fbdBrowserDialog.Dispose()
        fbdBrowserDialog = Nothing

    End Function
    ''' <summary>
    ''' Returns the card name from a folder path that ends in one separator character, which is
    ''' dropped first. If the version prefix chosen by product name occurs, the text after the
    ''' prefix and one more character is returned; prefix, then "2", then "NAME" gives "NAME".
    ''' Otherwise the last folder name is returned, so "C:\a\b\" gives "b".
    ''' </summary>
    Private Function PrFncGetSDName(ByVal pstrPath As String) As String

        Dim strCheck As String

        Dim strTrkPath As String                 ' ドライブをカットしたファイル名取得用
        strTrkPath = pstrPath.Substring(0, pstrPath.Length - 1)

        Dim strVersion As String                ' 01/09/19 バージョン違い対応
        If My.Application.Info.ProductName = "SmartDriveView" Then
            strVersion = "smartdrive_v"
        Else
            strVersion = "isafe_v"
        End If

        Dim Dirpos As Int32
        Dirpos = strTrkPath.LastIndexOf(strVersion)           ' 01/09/19 バージョン違い対応

        '01/09/19 
        If Dirpos = -1 Then
            Dirpos = strTrkPath.LastIndexOf("\")
            If Dirpos = strTrkPath.Length Then
                strTrkPath = strTrkPath.Substring(0, strTrkPath.Length - 2)
                Dirpos = strTrkPath.LastIndexOf("\")
            End If
            strCheck = strTrkPath.Substring(Dirpos + 1, strTrkPath.Length - (Dirpos + 1))
        Else
            strCheck = strTrkPath.Substring(Dirpos + strVersion.Length + 1, strTrkPath.Length - (Dirpos + strVersion.Length + 1))
        End If

        PrFncGetSDName = strCheck

    End Function
    ' 内 容  : 空き容量確認
    ' 機 能  : SDカード内のデータをシステムドライブに展開する為の空き容量チェック
    ' 返り値  : True - 空き容量あり False - 空き容量不足
    ' 機能説明: なし
    ' 備 考  : なし
    Private Function PrFncCheckUseSize(ByVal pintWay As Int32) As Boolean

        Dim intSDSize As Int32      ' SDカードサイズ
        Dim intSysSize As Int32     ' システムドライブサイズ
        Dim strInfo As String       ' メッセージ出力用

        PrFncCheckUseSize = True

        ' Sizes are converted from bytes to megabytes by dividing by 1,048,576, so 2,147,483,648
        ' bytes gives 2048. pintWay 0 reads the card's free space and 1 reads the size of its data
        ' folder; both read the free space of the program's drive.
        If pintWay = 0 Then
            intSDSize = CLng(PuFncGetDrvFree(Sys.strRootDir, 1)) / 1048576
            intSysSize = CLng(PuFncGetDrvFree(Application.StartupPath, 2)) / 1048576
        ElseIf pintWay = 1 Then
            intSDSize = CLng(PuFncGetDirSize(Sys.strRootDir)) / 1048576
            intSysSize = CLng(PuFncGetDrvFree(Application.StartupPath, 2)) / 1048576
        End If

        ' Only the program drive is tested: below 2000 MB the result is False and the message
        ' shows both figures. A pintWay other than 0 or 1 leaves both sizes at 0, so the check
        ' always fails.
        If intSysSize < 2000 Then
            PrFncCheckUseSize = False
            strInfo = "データを展開する為の空き容量が十分ではありません。" & vbCrLf & _
                      "ドライブ容量を空けるか、別ドライブからソフトを起動してください。" & vbCrLf & _
                      "※最低2GB(:2000MB)以上の空きが必要です。" & vbCrLf & vbCrLf
            If pintWay = 0 Then
                strInfo = strInfo & "SDカード容量          : " & intSDSize & "MB" & vbCrLf & _
                                    "ソフト起動ドライブ容量: " & intSysSize & "MB"
            Else
                strInfo = strInfo & "データ(SDデータ)容量 : " & intSDSize & "MB" & vbCrLf & _
                                    "ソフト起動ドライブ容量: " & intSysSize & "MB"
            End If
            MessageBox.Show(strInfo, _
                            "ＰＣハードディスク容量確認!!", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
        End If

    End Function
#End Region

#Region "Windows フォーム デザイナで生成されたコード "

#End Region
End Class
