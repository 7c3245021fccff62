' Builds temporary AVI files and their names from a recorded data file, putting them in the ApTemp
' subfolder chosen by a frame or state code. PuFncGetThumbnail, PuFncThumbnail_MkAvi_Ov and
' PuFncThumbnail_MkAvi read the whole file at pPath, with PuFncThumbnail_MkAvi skipping this when
' a matching .jpg exists. Each finds the record's start through the shared bytFileManage table and
' copies camera fields from that record into the 512-byte AviHeader_m resource. PuFncGetThumbnail
' writes a copy of the whole loaded file with that header laid over its first 512 bytes. The two
' MkAvi builders write a compact file of header, one JPEG (range-checked by PrFncJpgSize) and a
' 24-byte trailer. PuFncGetAviName only derives a name, and all four read shared state set
' elsewhere: bytFileManage, mintModel and Sys values such as strEventTime, structOfsAdr and
' structJpgSiz.
Imports System.IO

Partial Module mdlAvi

#Region "Const"
#End Region

    '*同期*
    ' 同期用メモリファイル

#Region "サムネイル作成"

    '   サムネイル作成
    '   戻り：作成したtempファイル名
    '   引数：pFileNo  = ファイル番号
    '        ：pintNo   = 画像 イベント時のみカメラNo
    '                     (0:的中カメラのAVIのJPEG,1:会議カメラのAVIのJPEG
    '                     (1:的中カメラマニュアルのJPEG,2:会議カメラマニュアルのJPEG)
    '        ：pintStatus   = 'はAviフォルダかEvフォルダか
    '0.フルスクリーン(すべてのフォルダ)から
    '1.的中画像表示(すべてのフォルダ)から
    '2.イベント一覧表示(Evフレーム)

    Public Function PuFncGetThumbnail(ByVal pPath As String, _
                                      ByVal pFileNo As Integer, _
                                      ByVal pState As Integer, _
                                      ByVal pintNo As Integer, _
                                      ByVal pintStatus As Integer) As String
        Dim bytData As Byte() = Nothing         'データファイル読込結果Byte配列
        Dim strTimeRes As String                '日時データ
        Dim ii As Integer
        Dim intFrmStart As Integer              'フレームスタート番地
        Dim bytAvi As Byte() = Nothing          'AVIヘッダー結果Byte配列
        ' Points first at the camera fields; the pState 0 branch below moves it to the info block
        ' that holds the date stamp.
        Dim intFCamOffset As Integer            'フレームオフセット
        Dim intAviSize As Integer               'AVI全体サイズ
        Dim strTempPath As String               'テンポラリデータ用パス

        'データTemp0000.datを読み込む
        bytData = File.ReadAllBytes(pPath)

        ' The resource supplies the fixed header layout. The copies below patch fields into it at
        ' fixed offsets, and only its first 512 bytes are later laid over the data.
        bytAvi = My.Resources.AviHeader_m     'コンバート用にヘッダを追記する

        'フレームの情報取得
        intFrmStart = System.BitConverter.ToInt32(bytFileManage, (24 * pFileNo) + 16)  'ファイルデータの先頭位置取得
        ' bytFileManage holds 24-byte entries, one per file number, with the record start as an
        ' Int32 at +16; for pFileNo 3 that is bytes 88 to 91.
        intFCamOffset = intFrmStart + DEF_HOF_FCAMADR

        'fccType vidc
        System.Buffer.BlockCopy(bytData, intFCamOffset + 0, bytAvi, 4, 4)
        'Frame Count 
        System.Buffer.BlockCopy(bytData, intFCamOffset + 4, bytAvi, 32, 4)
        'Width
        System.Buffer.BlockCopy(bytData, intFCamOffset + 8, bytAvi, 36, 4)
        'Height
        System.Buffer.BlockCopy(bytData, intFCamOffset + 12, bytAvi, 48, 4)
        ' Several source fields go to two header slots each: +12 to 48 and 140, +20 to 60 and 144,
        ' +36 to 64 and 176, +40 to 68 and 180, +44 to 112 and 188. A layout change must update
        ' both targets.
        System.Buffer.BlockCopy(bytData, intFCamOffset + 12, bytAvi, 140, 4)
        'Color Depth
        System.Buffer.BlockCopy(bytData, intFCamOffset + 20, bytAvi, 60, 4)
        System.Buffer.BlockCopy(bytData, intFCamOffset + 20, bytAvi, 144, 4)
        '左位置
        System.Buffer.BlockCopy(bytData, intFCamOffset + 36, bytAvi, 64, 4)
        System.Buffer.BlockCopy(bytData, intFCamOffset + 36, bytAvi, 176, 4)
        '上位置
        System.Buffer.BlockCopy(bytData, intFCamOffset + 40, bytAvi, 68, 4)
        System.Buffer.BlockCopy(bytData, intFCamOffset + 40, bytAvi, 180, 4)
        '右位置
        System.Buffer.BlockCopy(bytData, intFCamOffset + 44, bytAvi, 112, 4)
        System.Buffer.BlockCopy(bytData, intFCamOffset + 44, bytAvi, 188, 4)
        'タイプ（1,2）
        System.Buffer.BlockCopy(bytData, intFCamOffset + 48, bytAvi, 128, 4)
        System.Buffer.BlockCopy(bytData, intFCamOffset + 52, bytAvi, 132, 4)
        '画像反転
        System.Buffer.BlockCopy(bytData, intFCamOffset + 56, bytAvi, 268, 4)
        ' イベントフレームサイズ
        System.Buffer.BlockCopy(bytData, intFCamOffset + 24, bytAvi, 504, 4) 'イベントフレームサイズ
        '動画データフレームサイズ
        intAviSize = (System.BitConverter.ToInt32(bytData, intFCamOffset + 36) * System.BitConverter.ToInt32(bytData, intFCamOffset + 40) * 2)
        ' The value at 192 is the Int32 at +36 times the Int32 at +40 times 2; for example, 640
        ' and 480 give 614400.
        System.Buffer.BlockCopy(System.BitConverter.GetBytes(intAviSize), 0, bytAvi, (192), 4)
        'bytData0にbytAviヘッダーをコピー
        System.Buffer.BlockCopy(bytAvi, 0, bytData, 0, 512)

        strTimeRes = Nothing
        ' Any pintStatus other than Al, Sw, Ev and Sp falls back to the Al folder.
        Select Case pintStatus
            Case Sys.SubForm.Frames.Al
                strTempPath = Sys.strTempDir & "ApTemp\Al\"
            Case Sys.SubForm.Frames.Sw
                strTempPath = Sys.strTempDir & "ApTemp\Sw\"
            Case Sys.SubForm.Frames.Ev
                strTempPath = Sys.strTempDir & "ApTemp\Ev\"
            Case Sys.SubForm.Frames.Sp
                strTempPath = Sys.strTempDir & "ApTemp\Sp\"
            Case Else
                strTempPath = Sys.strTempDir & "ApTemp\Al\"
        End Select

        ' When structIdxAdr is Nothing, no index entry is written and strTimeRes stays Nothing.
        ' No file is then written and Nothing is returned.
        If pState <> 0 Then
            If Not Sys.structIdxAdr Is Nothing Then
                ' The 16-byte entry goes just past the event frame. With an event frame size of
                ' 1000 at +24, intAviSize becomes 1508 and the bytes land at 1516 through 1531 of
                ' the loaded data, so a size reaching past the file makes the indexing throw.
                intAviSize = System.BitConverter.ToInt32(bytData, intFCamOffset + 24)
                intAviSize = intAviSize + 512 - 4
                bytData(intAviSize + 8) = &H30
                bytData(intAviSize + 9) = &H30
                bytData(intAviSize + 10) = &H64
                bytData(intAviSize + 11) = &H63
                ' Bytes 12 to 15 of the entry hold 16 as a little-endian Int32. Bytes 16 to 23
                ' take this camera's event offset and JPEG size from row 0, column pintNo of
                ' Sys.structOfsAdr and Sys.structJpgSiz.
                bytData(intAviSize + 12) = &H10
                bytData(intAviSize + 13) = &H0
                bytData(intAviSize + 14) = &H0
                bytData(intAviSize + 15) = &H0
                System.Buffer.BlockCopy(System.BitConverter.GetBytes(Sys.structOfsAdr(0, pintNo).intEvent), 0, bytData, intAviSize + 16, 4)
                System.Buffer.BlockCopy(System.BitConverter.GetBytes(Sys.structJpgSiz(0, pintNo).intEvent), 0, bytData, intAviSize + 16 + 4, 4)
                strTimeRes = Sys.strEventTime(pintNo)
                ' A non-zero event time is used as is, so the write below replaces any file of
                ' that name. Fourteen zeros start a search that steps the name until neither .avi
                ' nor .jpg of it is in the folder, for example to 00000000000001; & binds looser
                ' than +, so Val + 1 is added before padding.
                If strTimeRes = "00000000000000" Then
                    Do
                        If Dir(strTempPath & strTimeRes & ".avi", FileAttribute.Normal) = vbNullString And Dir(strTempPath & strTimeRes & ".jpg", FileAttribute.Normal) = vbNullString Then
                            Exit Do
                        Else
                            strTimeRes = Right("00000000000000" & Val(strTimeRes) + 1, 14)
                        End If
                    Loop
                End If
            End If
        Else
            ' With pState 0 the name comes from the record's info block, at DEF_HOF_FCAMINF_P4
            ' past the start on model 4 and at 0xC0 otherwise.
            If mintModel = 4 Then
                intFCamOffset = intFrmStart + DEF_HOF_FCAMINF_P4 ' &H140
            Else
                intFCamOffset = intFrmStart + &HC0
            End If

            ' When the byte at +32 is 2, the stored date-time is used. The Int16 at +34 is written
            ' as is, then five bytes from +36 as two digits each, so 2010 followed by 3, 21, 14, 5
            ' and 9 gives 20100321140509.
            If bytData(intFCamOffset + 32) = &H2 Then
                strTimeRes = BitConverter.ToInt16(bytData, intFCamOffset + 32 + 2)
                For ii = 0 To 4
                    strTimeRes = strTimeRes & bytData(intFCamOffset + 32 + 4 + ii).ToString("00")
                Next
            Else
                ' Without the date, the same free-name search starts from fourteen zeros. Unlike
                ' PuFncGetAviName, it checks the folder and leaves Sys.intNoDateTitleCnt alone.
                strTimeRes = "00000000000000"
                Do
                    If Dir(strTempPath & strTimeRes & ".avi", FileAttribute.Normal) = vbNullString And Dir(strTempPath & strTimeRes & ".jpg", FileAttribute.Normal) = vbNullString Then
                        Exit Do
                    Else
                        strTimeRes = Right("00000000000000" & Val(strTimeRes) + 1, 14)
                    End If
                Loop
            End If
        End If

        'AVIヘッダー＋イベントJPGパス
        If strTimeRes IsNot Nothing Then
            ' The data written is the whole loaded file, including the laid-over header and, in
            ' the event branch, the 16-byte entry. An existing file of that name is replaced.
            File.WriteAllBytes(strTempPath & strTimeRes & ".avi", bytData)
        End If
        ' Returns the bare name without folder or extension, or Nothing when no file was written.
        PuFncGetThumbnail = strTimeRes

        strTimeRes = Nothing

        bytData = Nothing
        bytAvi = Nothing
        Erase bytData, bytAvi
    End Function

    '
    '   AVIファイル名取得　'20100321
    '
    '   戻り：作成したtempファイル名
    '   引数：pFileNo  = ファイル番号
    '        ：pintNo   = 画像 イベント時のみカメラNo
    '                     (0:的中カメラのAVIのJPEG,1:会議カメラのAVIのJPEG
    '                     (1:的中カメラマニュアルのJPEG,2:会議カメラマニュアルのJPEG)
    '0.フルスクリーン(すべてのフォルダ)から
    '1.的中画像表示(すべてのフォルダ)から
    '2.イベント一覧表示(Evフレーム)
    '3.サーバー画像一覧

    Public Function PuFncGetAviName(ByVal pPath As String, _
                                    ByVal pFileNo As Integer, _
                                    ByVal pState As Integer, _
                                    ByVal pintNo As Integer) As String

        Dim bytData As Byte() = Nothing         'データファイル読込結果Byte配列
        Dim strTimeRes As String                '日時データ
        Dim i As Integer
        Dim j As Integer
        Dim intFrmStart As Integer              'フレームスタート番地


        intFrmStart = System.BitConverter.ToInt32(bytFileManage, (24 * pFileNo) + 16)  'ファイルデータの先頭位置取得

        ' For Al and Pa the name comes from the record's info block, at DEF_HOF_FCAMINF_P4 past
        ' the start on model 4 and 0xC0 otherwise. Only 0x60 bytes are requested from
        ' PrFncFileRead, so the indexes below are relative to that block.
        If pState = Sys.SubForm.Frames.Al Or pState = Sys.SubForm.Frames.Pa Then
            If mintModel = 4 Then
                j = intFrmStart + DEF_HOF_FCAMINF_P4 ' &H140
            Else
                j = intFrmStart + &HC0
            End If

            ' A read failure is passed on to the caller.
            bytData = PrFncFileRead(pPath, j, &H60)

            ' Same date layout as in PuFncGetThumbnail: flag 2 at 32, the Int16 at 34, and
            ' two-digit bytes at 36 to 40.
            If bytData(32) = &H2 Then
                strTimeRes = BitConverter.ToInt16(bytData, 34)
                For i = 0 To 4
                    strTimeRes = strTimeRes & bytData(36 + i).ToString("00")
                Next
            Else
                strTimeRes = "00000000000000"
                ' Without a date, the name is the shared Sys.intNoDateTitleCnt padded to 14
                ' digits, so 7 gives 00000000000007. The counter is then bumped so the next call
                ' gets a new name, but no folder is checked.
                strTimeRes = Right("00000000000000" & Sys.intNoDateTitleCnt, 14)
                Sys.intNoDateTitleCnt += 1
            End If
        Else
            ' Other states take the camera's event time, with the same counter fallback when it is
            ' fourteen zeros.
            strTimeRes = Sys.strEventTime(pintNo)
            If strTimeRes = "00000000000000" Then
                strTimeRes = Right("00000000000000" & Sys.intNoDateTitleCnt, 14)
                Sys.intNoDateTitleCnt += 1
            End If
        End If

        PuFncGetAviName = strTimeRes

        strTimeRes = Nothing

        bytData = Nothing
        Erase bytData
    End Function

    '   サムネイル作成
    '   
    '   戻り：作成したtempファイル名
    '   引数：pFileNo  = ファイル番号
    '        ：pintNo   = 画像 イベント時のみカメラNo
    '                     (0:的中カメラのAVIのJPEG,1:会議カメラのAVIのJPEG
    '                     (1:的中カメラマニュアルのJPEG,2:会議カメラマニュアルのJPEG)
    '0.フルスクリーン(すべてのフォルダ)から
    '1.的中画像表示(すべてのフォルダ)から
    '2.イベント一覧表示(Evフレーム)
    '7.プレゼン
    '20100528 AL内イベント部　同期しているイベントデータ後に「JUNK」を挿入

    Public Function PuFncThumbnail_MkAvi_Ov(ByVal pPath As String, _
                                            ByVal pFileNo As Integer, _
                                            ByVal pState As Integer, _
                                            ByVal pintNo As Integer, _
                                            ByVal pstrFileName As String) As String
        Dim bytData As Byte() = Nothing         'データファイル読込結果Byte配列
        Dim bytAvi As Byte() = Nothing          'AVIヘッダー結果Byte配列
        Dim bytTemp As Byte()                   'テンポラリーコピー配列
        Dim bytJunk As Byte()                   'ヘッダー配列
        Dim intJpgInt As Integer                'JPGのある位置
        Dim strTempPath As String               '一時ファイルパス

        ' Unlike PuFncGetThumbnail, the folder follows pState and also covers Pa and Pe; other
        ' values fall back to Al.
        Select Case pState
            Case Sys.SubForm.Frames.Al
                strTempPath = Sys.strTempDir & "ApTemp\Al\"
            Case Sys.SubForm.Frames.Sw
                strTempPath = Sys.strTempDir & "ApTemp\Sw\"
            Case Sys.SubForm.Frames.Ev
                strTempPath = Sys.strTempDir & "ApTemp\Ev\"
            Case Sys.SubForm.Frames.Sp
                strTempPath = Sys.strTempDir & "ApTemp\Sp\"
            Case Sys.SubForm.Frames.Pa
                strTempPath = Sys.strTempDir & "ApTemp\Pa\"
            Case Sys.SubForm.Frames.Pe
                strTempPath = Sys.strTempDir & "ApTemp\Pe\"
            Case Else
                strTempPath = Sys.strTempDir & "ApTemp\Al\"
        End Select

        'データTemp0000.datを読み込む
        bytData = File.ReadAllBytes(pPath)

        bytAvi = My.Resources.AviHeader_m     'コンバート用にヘッダを追記する

        bytTemp = New Byte(10000) {}
        Dim intFrmStart As Integer              'フレームスタート番地
        Dim intFileTop As Integer               'ファイルデータの先頭位置

        'フレームの情報取得

        intFileTop = System.BitConverter.ToInt32(bytFileManage, (24 * pFileNo) + 16)  'ファイルデータの先頭位置取得
        ' Header fields come from 0xC0 past the record start when Sys.intEventState is Pe, and
        ' from DEF_HOF_FCAMADR otherwise. This choice uses the shared event state, not pState.
        If Sys.intEventState = Sys.SubForm.Frames.Pe Then   'プレゼン時
            intFrmStart = intFileTop + &HC0
        Else
            intFrmStart = intFileTop + DEF_HOF_FCAMADR
        End If

        'fccType vidc
        System.Buffer.BlockCopy(bytData, intFrmStart + 0, bytAvi, 4, 4)
        'Frame Count 
        System.Buffer.BlockCopy(bytData, intFrmStart + 4, bytAvi, 32, 4)
        'Width
        System.Buffer.BlockCopy(bytData, intFrmStart + 8, bytAvi, 36, 4)
        'Height
        System.Buffer.BlockCopy(bytData, intFrmStart + 12, bytAvi, 48, 4)
        System.Buffer.BlockCopy(bytData, intFrmStart + 12, bytAvi, 140, 4)
        'Color Depth
        System.Buffer.BlockCopy(bytData, intFrmStart + 20, bytAvi, 60, 4)
        System.Buffer.BlockCopy(bytData, intFrmStart + 20, bytAvi, 144, 4)
        '左位置
        System.Buffer.BlockCopy(bytData, intFrmStart + 36, bytAvi, 64, 4)
        System.Buffer.BlockCopy(bytData, intFrmStart + 36, bytAvi, 176, 4)
        '上位置
        System.Buffer.BlockCopy(bytData, intFrmStart + 40, bytAvi, 68, 4)
        System.Buffer.BlockCopy(bytData, intFrmStart + 40, bytAvi, 180, 4)
        '右位置
        System.Buffer.BlockCopy(bytData, intFrmStart + 44, bytAvi, 112, 4)
        System.Buffer.BlockCopy(bytData, intFrmStart + 44, bytAvi, 188, 4)
        'タイプ（1,2）
        System.Buffer.BlockCopy(bytData, intFrmStart + 48, bytAvi, 128, 4)
        System.Buffer.BlockCopy(bytData, intFrmStart + 52, bytAvi, 132, 4)
        '画像反転
        System.Buffer.BlockCopy(bytData, intFrmStart + 56, bytAvi, 268, 4)
        ' イベントフレームサイズ
        System.Buffer.BlockCopy(bytData, intFrmStart + 24, bytAvi, 504, 4) 'イベントフレームサイズ
        ' Offsets 0x30 and 0x8C (48 and 140) are the two slots filled from source offset +12
        ' above. MI2BArr is then given the value 1 for both slots.
        MI2BArr(1, bytAvi, &H30)
        MI2BArr(1, bytAvi, &H8C)

        ' These two bytes are set after the copies, so they do not depend on the source record.
        bytAvi(&H10) = &HC0
        bytAvi(&H11) = &H0

        ' Clears bytes 212 to 319 before the JUNK chunk is laid in; bytes 320 to 511 keep what the
        ' resource and the copies left there.
        For lo = &HD4 To &H13F
            bytAvi(lo) = 0
        Next

        System.Buffer.BlockCopy(System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes("JUNK"), 0, bytAvi, (&HD4), 4)    'JUNKヘッダー

        ' Read with the cleared 0xDA and 0xDB, these bytes give the little-endian value 280
        ' (0x118) after the JUNK tag. As a RIFF chunk size, that pads from 0xDC up to 0x1F4,
        ' offset 500.
        bytAvi(&HD8) = &H18 'JPG MARK
        bytAvi(&HD9) = &H1  'JPG MARK

        'bytData0にbytAviヘッダーをコピー  512byte
        System.Buffer.BlockCopy(bytAvi, 0, bytTemp, 0, 512)

        '---
        If mintModel = 4 Then
            ' Finds the JPEG pointer block. Model 4 uses DEF_HOF_FCAMINF_P4, plus two 0x60 blocks
            ' (0xC0 more) in presentation state; other models use 0xC0.
            If Sys.intEventState = Sys.SubForm.Frames.Pe Then   'プレゼン時
                intFrmStart = intFileTop + DEF_HOF_FCAMINF_P4 + &H60 + &H60

            Else
                intFrmStart = intFileTop + DEF_HOF_FCAMINF_P4
            End If
        Else
            intFrmStart = intFileTop + &HC0
        End If

        'JPGのある位置を計算　（先頭+x2＋y2の位置）
        If pState = 0 Or pState = Sys.SubForm.Frames.Pa Then
            ' For pState 0 and Pa, the JPEG offset and length are the two Int32 values at the
            ' block start. Other states take this camera's event offset and size from
            ' Sys.structOfsAdr and Sys.structJpgSiz. PrFncJpgSize throws before allocation when
            ' the range leaves the data, and a length of 0 gives an empty array.
            intJpgInt = System.BitConverter.ToInt32(bytData, intFrmStart)
            bytJunk = New Byte(PrFncJpgSize(bytData, intJpgInt, System.BitConverter.ToInt32(bytData, intFrmStart + 4)) - 1) {}
        Else
            intJpgInt = Sys.structOfsAdr(0, pintNo).intEvent
            bytJunk = New Byte(PrFncJpgSize(bytData, intJpgInt, Sys.structJpgSiz(0, pintNo).intEvent) - 1) {}
        End If

        ' New Byte(10000) holds 10001 bytes. Header, JPEG and trailer need 512 + length + 24, so
        ' 600 spare bytes are kept. A 9500-byte JPEG leaves only 501 spare, so the array grows to
        ' 10101. The array is cut to 512 + length + 24 bytes before it is written.
        If (bytTemp.Length - 600) < bytJunk.Length Then
            ReDim Preserve bytTemp(bytJunk.Length + 600)
        End If

        ' Copies from 512 + offset - 4 in the loaded data, the same start PrFncJpgSize checked,
        ' and places the bytes right after the 512-byte header.
        System.Buffer.BlockCopy(bytData, 512 + intJpgInt - 4, bytJunk, 0, bytJunk.Length)
        System.Buffer.BlockCopy(bytJunk, 0, bytTemp, 512, bytJunk.Length)

        'JUNK書込み@bytData
        Dim bytP0 As Byte()
        ' The 24-byte trailer follows the JPEG. Bytes 4 to 7 and 12 to 15 each hold 16
        ' little-endian, bytes 8 to 10 repeat the first three marker bytes of the entry
        ' PuFncGetThumbnail writes, and bytes 16 to 19 hold 4. Bytes 20 to 23 are passed to
        ' MI2BArr with the JPEG length.
        bytP0 = New Byte(23) {}
        bytP0(0) = DEF_HOF_IMTUKARE
        bytP0(1) = 100
        bytP0(2) = 120
        bytP0(3) = &H31
        bytP0(4) = &H10
        bytP0(5) = &H0
        bytP0(6) = &H0
        bytP0(7) = &H0
        bytP0(8) = &H30
        bytP0(9) = &H30
        bytP0(10) = &H64
        bytP0(11) = DEF_HOF_SAFCTD
        bytP0(12) = &H10
        bytP0(13) = &H0
        bytP0(14) = &H0
        bytP0(15) = &H0
        bytP0(16) = &H4
        bytP0(17) = 0
        bytP0(DEF_EOF_PROTECT) = 0
        bytP0(19) = 0
        MI2BArr(bytJunk.Length, bytP0, 20)

        System.Buffer.BlockCopy(bytP0, 0, bytTemp, (512 + bytJunk.Length), 24)
        '全体サイズを算出
        MI2BArr(512 + bytJunk.Length - &H1FC, bytTemp, &H1F8)
        'サイズを算出
        MI2BArr(512 + bytJunk.Length + &H18 - 8, bytTemp, &H4)
        ' The value at 0x1F8 is the JPEG length + 4, the span from 0x1FC to the JPEG end. The
        ' value at offset 4 is the final file length minus 8; a 3000-byte JPEG gives 3004 and 3528
        ' in a 3536-byte file. This cut drops the spare bytes so the array is exactly that length.
        ReDim Preserve bytTemp(512 + bytJunk.Length + 24 - 1)
        ' An existing .avi of that name is replaced, and pstrFileName is returned unchanged.
        File.WriteAllBytes(strTempPath & pstrFileName & ".avi", bytTemp)

        PuFncThumbnail_MkAvi_Ov = pstrFileName

        bytData = Nothing
        bytTemp = Nothing
        bytAvi = Nothing
        bytJunk = Nothing
        bytP0 = Nothing
        Erase bytData, bytTemp, bytAvi, bytJunk, bytP0

    End Function

    '   サムネイル作成
    '   
    '   戻り：作成したtempファイル名
    '   引数：pFileNo  = ファイル番号
    '        ：pintNo   = 画像 イベント時のみカメラNo
    '                     (0:的中カメラのAVIのJPEG,1:会議カメラのAVIのJPEG
    '                     (1:的中カメラマニュアルのJPEG,2:会議カメラマニュアルのJPEG)
    '0.フルスクリーン(すべてのフォルダ)から
    '1.的中画像表示(すべてのフォルダ)から
    '2.イベント一覧表示(Evフレーム)
    '7.プレゼン
    'JPGファイルが既にある場合は作成しない

    Public Function PuFncThumbnail_MkAvi(ByVal pPath As String, _
                                         ByVal pFileNo As Integer, _
                                         ByVal pState As Integer, _
                                         ByVal pintNo As Integer, _
                                         ByVal pstrFileName As String) As String
        Dim bytData As Byte() = Nothing         'データファイル読込結果Byte配列
        Dim bytAvi As Byte() = Nothing          'AVIヘッダー結果Byte配列
        Dim bytTemp As Byte()                   'テンポラリーコピー配列
        Dim bytJunk As Byte()                   'ヘッダー配列

        Dim intJpgInt As Integer                'JPGのある位置
        Dim strTempPath As String               '一時ファイルパス

        Select Case pState
            Case Sys.SubForm.Frames.Al
                strTempPath = Sys.strTempDir & "ApTemp\Al\"
            Case Sys.SubForm.Frames.Sw
                strTempPath = Sys.strTempDir & "ApTemp\Sw\"
            Case Sys.SubForm.Frames.Ev
                strTempPath = Sys.strTempDir & "ApTemp\Ev\"
            Case Sys.SubForm.Frames.Sp
                strTempPath = Sys.strTempDir & "ApTemp\Sp\"
            Case Sys.SubForm.Frames.Pa
                strTempPath = Sys.strTempDir & "ApTemp\Pa\"
            Case Sys.SubForm.Frames.Pe
                strTempPath = Sys.strTempDir & "ApTemp\Pe\"
            Case Else
                strTempPath = Sys.strTempDir & "ApTemp\Al\"
        End Select
        ' This is the only difference from PuFncThumbnail_MkAvi_Ov: when a .jpg of that name is
        ' already in the chosen folder, nothing is read or written and the name is returned at
        ' once.
        If File.Exists(strTempPath & pstrFileName & ".jpg") Then
            Return pstrFileName

        End If

        'データTemp0000.datを読み込む
        bytData = File.ReadAllBytes(pPath)

        bytAvi = My.Resources.AviHeader_m     'コンバート用にヘッダを追記する

        bytTemp = New Byte(10000) {}
        Dim intFrmStart As Integer              'フレームスタート番地
        Dim intFileTop As Integer               'ファイルデータの先頭位置

        'フレームの情報取得
        intFileTop = System.BitConverter.ToInt32(bytFileManage, (24 * pFileNo) + 16)  'ファイルデータの先頭位置取得
        ' From here the steps match PuFncThumbnail_MkAvi_Ov: header fields chosen by
        ' Sys.intEventState, JPEG location by mintModel and pState, a 24-byte trailer, and a file
        ' of 512 + JPEG length + 24 bytes.
        If Sys.intEventState = Sys.SubForm.Frames.Pe Then   'プレゼン時
            intFrmStart = intFileTop + &HC0
        Else
            intFrmStart = intFileTop + DEF_HOF_FCAMADR
        End If

        'fccType vidc
        System.Buffer.BlockCopy(bytData, intFrmStart + 0, bytAvi, 4, 4)
        'Frame Count 
        System.Buffer.BlockCopy(bytData, intFrmStart + 4, bytAvi, 32, 4)
        'Width
        System.Buffer.BlockCopy(bytData, intFrmStart + 8, bytAvi, 36, 4)
        'Height
        System.Buffer.BlockCopy(bytData, intFrmStart + 12, bytAvi, 48, 4)
        System.Buffer.BlockCopy(bytData, intFrmStart + 12, bytAvi, 140, 4)
        'Color Depth
        System.Buffer.BlockCopy(bytData, intFrmStart + 20, bytAvi, 60, 4)
        System.Buffer.BlockCopy(bytData, intFrmStart + 20, bytAvi, 144, 4)
        '左位置
        System.Buffer.BlockCopy(bytData, intFrmStart + 36, bytAvi, 64, 4)
        System.Buffer.BlockCopy(bytData, intFrmStart + 36, bytAvi, 176, 4)
        '上位置
        System.Buffer.BlockCopy(bytData, intFrmStart + 40, bytAvi, 68, 4)
        System.Buffer.BlockCopy(bytData, intFrmStart + 40, bytAvi, 180, 4)
        '右位置
        System.Buffer.BlockCopy(bytData, intFrmStart + 44, bytAvi, 112, 4)
        System.Buffer.BlockCopy(bytData, intFrmStart + 44, bytAvi, 188, 4)
        'タイプ（1,2）
        System.Buffer.BlockCopy(bytData, intFrmStart + 48, bytAvi, 128, 4)
        System.Buffer.BlockCopy(bytData, intFrmStart + 52, bytAvi, 132, 4)
        '画像反転
        System.Buffer.BlockCopy(bytData, intFrmStart + 56, bytAvi, 268, 4)
        ' イベントフレームサイズ
        System.Buffer.BlockCopy(bytData, intFrmStart + 24, bytAvi, 504, 4) 'イベントフレームサイズ


        ' As in PuFncThumbnail_MkAvi_Ov, the two slots filled from source offset +12 get 1, bytes
        ' 0x10 and 0x11 are fixed, and 0xD4 to 0x13F is cleared for a JUNK chunk of size 280.
        MI2BArr(1, bytAvi, &H30)
        MI2BArr(1, bytAvi, &H8C)
        bytAvi(&H10) = &HC0
        bytAvi(&H11) = &H0

        For lo = &HD4 To &H13F
            bytAvi(lo) = 0
        Next

        System.Buffer.BlockCopy(System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes("JUNK"), 0, bytAvi, &HD4, 4)    'JUNKヘッダー

        bytAvi(&HD8) = &H18
        bytAvi(&HD9) = &H1

        'bytData0にbytAviヘッダーをコピー  512byte
        System.Buffer.BlockCopy(bytAvi, 0, bytTemp, 0, 512)

        '---
        If mintModel = 4 Then
            If Sys.intEventState = Sys.SubForm.Frames.Pe Then   'プレゼン時
                intFrmStart = intFileTop + DEF_HOF_FCAMINF_P4 + &H60 + &H60

            Else
                intFrmStart = intFileTop + DEF_HOF_FCAMINF_P4
            End If
        Else
            intFrmStart = intFileTop + &HC0
        End If

        'JPGのある位置を計算　（先頭+x2＋y2の位置）
        If pState = 0 Or pState = Sys.SubForm.Frames.Pa Then
            intJpgInt = System.BitConverter.ToInt32(bytData, intFrmStart)
            bytJunk = New Byte(PrFncJpgSize(bytData, intJpgInt, System.BitConverter.ToInt32(bytData, intFrmStart + 4)) - 1) {}
        Else
            intJpgInt = Sys.structOfsAdr(0, pintNo).intEvent
            bytJunk = New Byte(PrFncJpgSize(bytData, intJpgInt, Sys.structJpgSiz(0, pintNo).intEvent) - 1) {}
        End If

        ' Grows bytTemp when fewer than 600 spare bytes would remain; header and trailer together
        ' need 536.
        If (bytTemp.Length - 600) < bytJunk.Length Then
            ReDim Preserve bytTemp(bytJunk.Length + 600)
        End If

        ' The copy start 512 + offset - 4 matches the range PrFncJpgSize checked, so a bad record
        ' fails there rather than here.
        System.Buffer.BlockCopy(bytData, 512 + intJpgInt - 4, bytJunk, 0, bytJunk.Length)
        System.Buffer.BlockCopy(bytJunk, 0, bytTemp, 512, bytJunk.Length)

        'JUNK書込み@bytData
        Dim bytP0 As Byte()
        bytP0 = New Byte(23) {}
        bytP0(0) = DEF_HOF_IMTUKARE
        bytP0(1) = 100
        bytP0(2) = 120
        bytP0(3) = &H31
        bytP0(4) = &H10
        bytP0(5) = &H0
        bytP0(6) = &H0
        bytP0(7) = &H0
        bytP0(8) = &H30
        bytP0(9) = &H30
        bytP0(10) = &H64
        bytP0(11) = DEF_HOF_SAFCTD
        bytP0(12) = &H10
        bytP0(13) = &H0
        bytP0(14) = &H0
        bytP0(15) = &H0
        bytP0(16) = &H4
        bytP0(17) = 0
        bytP0(DEF_EOF_PROTECT) = 0
        bytP0(19) = 0
        MI2BArr(bytJunk.Length, bytP0, 20)

        System.Buffer.BlockCopy(bytP0, 0, bytTemp, (512 + bytJunk.Length), 24)
        '全体サイズを算出
        MI2BArr(512 + bytJunk.Length - &H1FC, bytTemp, &H1F8)
        'サイズを算出
        MI2BArr(512 + bytJunk.Length + &H18 - 8, bytTemp, &H4)
        ' Cut to the exact length so the value at offset 4 equals the file length minus 8; the
        ' write then replaces any .avi of that name.
        ReDim Preserve bytTemp(512 + bytJunk.Length + 24 - 1)
        File.WriteAllBytes(strTempPath & pstrFileName & ".avi", bytTemp)

        PuFncThumbnail_MkAvi = pstrFileName

        bytData = Nothing
        bytTemp = Nothing
        bytAvi = Nothing
        bytJunk = Nothing
        bytP0 = Nothing
        Erase bytData, bytTemp, bytAvi, bytJunk, bytP0

    End Function

    '   JPGサイズ取得（データ範囲内であることを確認）
    Private Function PrFncJpgSize(ByVal pbytData As Byte(), ByVal pintOffset As Integer, ByVal pintSize As Integer) As Integer
        ' Computed as Long so a large pintOffset cannot overflow Integer before the check. It
        ' mirrors the copy start that both MkAvi builders use.
        Dim lngStart As Long = 512L + pintOffset - 4
        ' Rejects a negative size, a start before the array, or an end past it. A 20000-byte file
        ' with offset 1000 and size 3000 spans 1508 to 4507 and passes; size 19000 would end at
        ' 20508 and throws.
        If pintSize < 0 OrElse lngStart < 0 OrElse lngStart + pintSize > pbytData.Length Then
            Throw New InvalidDataException()
        End If
        ' A valid size is returned unchanged and used directly as the buffer length, so 0 yields
        ' an empty JPEG buffer.
        Return pintSize
    End Function
#End Region

End Module
