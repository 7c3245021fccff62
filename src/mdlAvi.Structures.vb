' Holds the data records used when reading and rewriting AVI byte buffers, and the routines that
' work on those buffers. The file-rebuild path starts in blnFnFileCleanOutput, which walks the
' index, has infFnStreamCopy copy each chunk that still matches its index entry, then has
' blnFnIndexMake copy the index and recompute its offsets. That last check only passes if the
' copied chunk sizes add up to where writing stopped. PuFncSetGrphData separately splits a buffer
' of fixed-size metadata records into JpgComm and arrEvSet, tracking counters in evCnt and the
' peak G value in intGrMaxG; all four are module-level state that every call resets.
Partial Module mdlAvi
    '管理ファイル情報をネイティブ構造体に定義
    Public Structure SystemData
        Dim strRootDir As String                '動作ファイル格納先

        Dim strAppDir As String                 '本体ファイル格納先
        Dim strPersonalDir As String            '本体データ情報格納先

        Dim strTempDir As String                '起動時一時ファイル格納先


        Dim intEventState As Integer            'イベント状態


        Dim intMinFileNo As Integer             '最小インデックス番号
        Dim intMaxFileNo As Integer             '管理データ数補正（PuntData数 + 1）

        Dim intFistChapter As Integer           '開始チャプター番号（抽出データの開始番号）
        Dim intCountChapter As Integer          '開始チャプターカウント
        Dim intPlayLatest As Integer            '最新データ表示・再生フラグ

        Dim uintSavPassKey As UInteger          '今回暗証番号（セッション中保持）
        Dim uintSavPassKey2 As UInteger         '前回暗証番号（セッション中保持）
        Dim intScrollVal As Integer             'スクロールバーの値
        Dim intCameraMode() As Integer          'カメラモード
        Dim intEventMode() As Integer           'イベントモード
        Dim dblEventGMax() As Double            'イベントGMax値
        Dim intEventSMax() As Integer           'イベント速度headder
        Dim strEventTime() As String            'イベント時刻
        Dim structAllUseFile(,) As DatFileInfo  '全使用ファイル格納場所情報

        Dim structFileNo(,) As SysFileItem      'データファイル番号
        Dim structOfsAdr(,) As SysFileItem      'データofs格納先
        Dim structIdxAdr(,) As SysFileItem      'データ格納場所
        Dim structJpgSiz(,) As SysFileItem      'データサイズ
        Dim structEncTime(,) As SysEncTime      '時刻情報

        Dim intMkComp() As Integer              'ムービー作成事のデータ
        Dim intMkSaveNo() As Integer            'ムービー作成保存先状況(1～5,0:なし)
        Dim intMkCompTrack() As Integer         '作成ムービー保存track(9ならトリップ外)
        Dim strAllTitle() As String             '現在のタイトル
        Dim intEventProtect(,) As Integer       'イベント保護状態(1～5,0:なし)
        Dim intCheckSave() As Integer           '既存avi焼きこみ状況整理用(trackの数)

        Dim MkAvi As DatData                    'データファイル管理チャンク
        Dim intErrorNo As Integer

        Dim intPlayMode As Integer              '再生モード（ノーマル、イベント、登録)

        Dim intFirmVer As Integer

        Dim intNoDateTitleCnt As Integer        '工場出荷時のタイトルNo設定（Report出力区別用）
        Dim strSdCardName As String             'SDカード名（Report出力用）
        Dim intAllDataZero As Integer

        Public Class SubForm
            ''' <summary>
            ''' The values jump from 3 to 6, so converting 4 or 5 to this enum yields a value with
            ''' no name.
            ''' </summary>
            Public Enum Frames
                Al = 0
                Sw = 1
                Ev = 2
                Sp = 3
                Pa = 6
                Pe = 7
            End Enum
        End Class
    End Structure




    ''' <summary>
    ''' One element per metadata record; PuFncSetGrphData fills it. Fields after intExEvCnt are read
    ''' only when mintModel is 4 and otherwise stay at zero.
    ''' </summary>
    Public Structure JpgComment         'データヘッダ
        Dim strGpsido_G As String       '直緯度
        Dim strGpskei_G As String       '経度
        Dim intSenX_G As Integer       'センサーX値
        Dim intSenY_G As Integer       'センサーY値
        Dim intSenZ_G As Integer       'センサーZ値
        Dim intSenC_G As Integer       'センサー合成値
        Dim intSfEvCnt As Integer       'セーフティコントロール値
        Dim intShckCnt As Integer       'ショック値
        Dim intSwEvCnt As Integer       'スイッチ値
        Dim intSmEvCnt As Integer
        Dim intSpEvCnt As Integer
        Dim intTmEvCnt As Integer
        Dim intSuEvCnt As Integer
        Dim intSdEvCnt As Integer
        Dim intExEvCnt As Integer
        Dim intIMTUKARE As Integer          '瞬き
        Dim intIMNEMUKE As Integer          '眠気
        Dim intIMEYECLOSE As Integer        '目とじ
        Dim intIMSLEEP As Integer           '居眠り
        Dim intIMOPERATE As Integer         'LMT233 素手脇見危険　20240828
        Dim intIMOUTSIDE As Integer         'LMT234 車外　対象事象拡張　20240828追加
        Dim intIMDRVMONO As Integer         'LMT235 ドライバーモニタリング無効（遮蔽）　20240828
        Dim intIMDRVTELP As Integer         'LMT236 携帯電話confirmed　20240828
        Dim intIMNOTFACE As Integer         'LMT237 顔領域認識失敗（画像破損）　20240828
        Dim intIMFMUPSTAT As Integer        'LMT238 ファームアップ状態通知　20240828
        Dim intIMFMUPCOMP As Integer        'LMT239 ファームアップ完了通知　20240828
        Dim intIMRESERVE As Integer         'LMT240 予備　20240828
        Dim intDSMNEMUKE As Integer         '眠気
        Dim intDSMPOSTUR As Integer         '姿勢
        Dim intDSMEYECLOSE As Integer       '目とじ
        Dim intDSMDWNSIDE As Integer        '横向き俯く
        Dim intDSMUPSIDE As Integer         '上向き
        Dim intDSMRIGSIDE As Integer        '右向き
        Dim intDSMLEFSIDE As Integer        '左向き
        Dim intDSMRESERVE As Integer        'Reserve
        Dim intOPCAMVER As Integer          '第二カメラ接続可否（前照灯制御）
        Dim intOPCAMSIZE As Integer         '第二カメラ画像フレームサイズ(width)
        Dim intIMRESERVE1 As Integer        '予備　20250603追加
        Dim intIMRESERVE2 As Integer        '予備　20250603追加
        Dim intLMT84DCKRTEMPSENSOR As Integer      '20241023LMT84DCKRヒータシンク温度センサー追加
        Dim intIMX7TEMPSENSOR As Integer    'IMHd800からIMX7温度センサー追加
        Dim intINPUTVOLTAGEMONITOR As Integer  '人間系入力電力モニター値追加　1バイトHEX 20241205

    End Structure
    ''' <summary>
    ''' Highest counter value seen so far for each event kind in the current PuFncSetGrphData call;
    ''' a record counts as an event only when its counter rises above the stored value.
    ''' </summary>
    Public Structure intPreEvCnt
        Dim intPreSfEvCnt As Integer       'セーフティコントロール値
        Dim intPreShckCnt As Integer       'ショック値
        Dim intPreSwEvCnt As Integer       'スイッチ値
        Dim intPreSmEvCnt As Integer
        Dim intPreSpEvCnt As Integer
        Dim intPreTmEvCnt As Integer
        Dim intPreSuEvCnt As Integer
        Dim intPreSdEvCnt As Integer
        Dim intPreExEvCnt As Integer
        Dim intPreIMTUKARE As Integer          '瞬き
        Dim intPreIMNEMUKE As Integer          '眠気
        Dim intPreIMEYECLOSE As Integer        '目とじ
        Dim intPreIMSLEEP As Integer           '居眠り
        Dim intPreIMOPERATE As Integer         'LMT233 素手脇見危険　20240828
        Dim intPreIMOUTSIDE As Integer         'LMT234 車外　対象事象拡張　20240828追加
        Dim intPreIMDRVMONO As Integer         'LMT235 ドライバーモニタリング無効（遮蔽）　20240828
        Dim intPreIMDRVTELP As Integer         'LMT236 携帯電話confirmed　20240828
        Dim intPreIMNOTFACE As Integer         'LMT237 顔領域認識失敗（画像破損）　20240828
        Dim intPreIMFMUPSTAT As Integer        'LMT238 ファームアップ状態通知　20240828
        Dim intPreIMFMUPCOMP As Integer        'LMT239 ファームアップ完了通知　20240828
    End Structure
    ''' <summary>
    ''' 4byteCopy Junk
    ''' </summary>
    Private Function PrFncSetData_JUNK(ByVal pintDataLen As Integer) As Byte()
        ' An eight-byte chunk header: a four-byte ID followed by a four-byte length. The caller
        ' supplies the body that the length describes.
        Dim bytJUNK(7) As Byte
        ' Converts with BitConverter's byte order, which is little-endian on usual platforms,
        ' matching how the rest of this module reads sizes with ToInt32.
        Dim bytLen() As Byte = BitConverter.GetBytes(pintDataLen)
        bytJUNK(0) = &H4A   'J
        bytJUNK(1) = &H55   'U
        bytJUNK(2) = &H4E   'N
        bytJUNK(3) = &H4B   'K
        Buffer.BlockCopy(bytLen, 0, bytJUNK, 4, 4)
        Return bytJUNK
    End Function
    ''' <summary>
    ''' Changes the first four bytes of up to three chunks to the JUNK ID in place. The array is a
    ''' reference type, so the caller's buffer changes even though it is passed ByVal.
    ''' </summary>
    Private Sub PrSubOverWrite_Junk(ByVal pbytAvi() As Byte, ByVal pintAvi_Next_Offset As Integer)
        Dim Indx As Integer
        Dim intStart As Integer
        Dim i As Integer
        Dim intCounter As Integer = 0

        ' The table's byte length sits at offset+4, and its 16-byte entries start at offset+8.
        intStart = pintAvi_Next_Offset + 8
        ' Steps through 16-byte entries; for example, a length of 48 visits i = 0, 16 and 32.
        For i = 0 To BitConverter.ToInt32(pbytAvi, intStart - 4) - 1 Step 16
            ' Only entries whose ID starts with two ASCII '0' characters (&H30) are relabelled.
            If pbytAvi(intStart + i) = &H30 And pbytAvi(intStart + i + 1) = &H30 Then
                ' The entry's stored position plus 508 gives the chunk's place in the buffer, the
                ' same rule infFnStreamCopy uses. On the same buffer, a relabelled chunk then no
                ' longer matches its index ID and is not copied.
                Indx = BitConverter.ToInt32(pbytAvi, intStart + i + 8) + 508
                pbytAvi(Indx) = &H4A    'J
                pbytAvi(Indx + 1) = &H55    'U
                pbytAvi(Indx + 2) = &H4E    'N
                pbytAvi(Indx + 3) = &H4B    'K
                intCounter += 1
            End If
            ' The check runs after every entry, so the loop stops right after the third match even
            ' if more entries remain.
            If intCounter >= 3 Then Exit For
        Next
    End Sub

    '***********************************************************
    '* 関数名     SUM計算
    '* 処理       指定範囲のUint32データ加算処理
    '* 戻り値     UInt32形式のSUM値
    '* 備考       Ref.PrFncSum
    '***********************************************************
    Private Function PrFncAddSum(ByVal bytData() As Byte, ByVal pFrom As Integer, ByVal pTo As Integer) As UInt32
        ' A 64-bit accumulator keeps the running total from overflowing while 32-bit words are
        ' added.
        Dim uAddSum As Int64
        Dim uComp As UInt32
        Dim i As Integer

        uAddSum = 0
        ' Reads whole 32-bit words while i <= pTo-4, so pTo is effectively an exclusive end. A
        ' range shorter than 4 bytes adds nothing, and the function then returns 1.
        For i = pFrom To pTo - 4 Step 4
            uAddSum = uAddSum + BitConverter.ToUInt32(bytData, i)
        Next i
        ' The result is the word sum plus one, not the plain sum.
        uAddSum = uAddSum + 1
        ' Takes the first four bytes of the 64-bit value, which are the low 32 bits on a
        ' little-endian machine. For example, 0xFFFFFFFF + 0x2 + 1 = 0x100000002 gives 2.
        uComp = BitConverter.ToUInt32(BitConverter.GetBytes(uAddSum), 0)

        Return uComp
    End Function

    ''' <summary>
    ''' Returns the number of bytes written to pbytOutputData, or 0 if the rebuilt index fails its
    ''' offset check. The output buffer must already be large enough, since none of the routines
    ''' here resize it.
    ''' </summary>
    Private Function blnFnFileCleanOutput(ByRef pbytInputData As Byte(), ByRef pbytOutputData As Byte()) As Integer
        '最終コピー出来たサイズ
        blnFnFileCleanOutput = 0

        Dim intStartAddress As Integer
        Dim intMoviSize As Integer
        '
        Dim intStart As Integer
        Dim intInfo As Integer
        Dim intAddr As Integer
        Dim intWrite As Integer

        'LIST移動アドレスの取得
        intStartAddress = BitConverter.ToInt32(pbytInputData, &H1F8)
        'MOVIサイズの取得
        intMoviSize = BitConverter.ToInt32(pbytInputData, intStartAddress + 512)

        ' The index chunk header sits at intStartAddress+508; skipping its 8-byte header gives the
        ' first 16-byte entry. The size read above comes from that header's length field.
        intStart = intStartAddress + 508 + 8
        ' Output chunks are written from offset 512, so the first 512 bytes of the output are left
        ' for the caller to fill.
        intWrite = 512
        ' One step per 16-byte index entry; a size of 32 gives two iterations.
        For intInfo = 0 To (intMoviSize) - 16 Step 16
            intAddr = infFnStreamCopy(pbytInputData, intStart + intInfo, pbytOutputData, intWrite)
            ' Advances past the copied data plus its 8-byte chunk header.
            intWrite = intWrite + intAddr + 8
        Next
        ' Writes intWrite+intMoviSize at offset 4, which equals the final return value minus 8.
        PrFnSetValue(pbytOutputData, 4, 4, intWrite + intMoviSize)
        ' Mirrors how the input was read: the new index then sits at (intWrite-508)+508 =
        ' intWrite, right after the last copied chunk.
        PrFnSetValue(pbytOutputData, &H1F8, 4, intWrite - 508)

        ' Passes intStart-8 so the index header is copied too; the copy length is the entry bytes
        ' plus that 8-byte header.
        If blnFnIndexMake(pbytInputData, (intStart - 8), pbytOutputData, intWrite, intMoviSize + 8) = True Then
            intWrite = intWrite + intMoviSize + 8
            ' Total size = chunk area end + index entries + index header.
            blnFnFileCleanOutput = intWrite
        End If
    End Function
    ''' <summary>
    ''' Copies one chunk, header included, only if its header ID and length match the index entry
    ''' and it fits in both buffers. Returns the chunk's data length, or 0 when nothing is copied.
    ''' </summary>
    Private Function infFnStreamCopy(ByRef pbytInputData() As Byte, ByVal intIndexPoint As Integer, ByRef pbytOutputData() As Byte, _
                                     ByVal intOutputPoint As Integer) As Integer
        '-JUNKエリアは無視
        infFnStreamCopy = 0
        Dim I As Integer
        Dim strID As String = Nothing
        Dim strIDI As String
        Dim intSize As Integer
        Dim intStart As Integer
        Dim intIndxSize As Integer


        ' Builds the four-character ID from the index entry's first four bytes.
        For I = 0 To 3
            strID = strID & Chr(pbytInputData(intIndexPoint + 0 + I))
        Next
        ' As elsewhere in this module, stored positions are relative, so 508 is added to reach the
        ' buffer position; the length is at entry+12.
        intStart = BitConverter.ToInt32(pbytInputData, intIndexPoint + 8) + 508
        intSize = BitConverter.ToInt32(pbytInputData, intIndexPoint + 12)
        If strID <> "" And intSize <> 0 Then
            strIDI = Nothing
            For I = 0 To 3
                strIDI = strIDI & Chr(pbytInputData(intStart + 0 + I))
            Next
            intIndxSize = BitConverter.ToInt32(pbytInputData, intStart + 4)
            ' A chunk whose ID or length differs from its index entry, such as one changed to
            ' JUNK, is skipped.
            If strID = strIDI And intSize = intIndxSize Then
                ' Checks the input bounds first, so a stored position or length that runs past the
                ' input cannot be read.
                If intStart + (intIndxSize + 8) <= pbytInputData.Length Then
                    If intOutputPoint + (intIndxSize + 8) <= pbytOutputData.Length Then
                        Buffer.BlockCopy(pbytInputData, intStart, pbytOutputData, intOutputPoint, intIndxSize + 8)
                        ' Returns the data length only; the caller adds the 8 header bytes itself.
                        infFnStreamCopy = intIndxSize
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Copies the index chunk unchanged, then rewrites each entry's position field so it points at
    ''' the compacted chunk layout. Returns True only when the positions add up to intOutputPoint.
    ''' </summary>
    Private Function blnFnIndexMake(ByRef pbytInputData() As Byte, ByVal intInputPoint As Integer, _
                                    ByRef pbytOutputData() As Byte, ByVal intOutputPoint As Integer, ByVal intCopySize As Integer) As Boolean
        Dim I As Integer
        Dim intStart As Integer
        Dim intIndxStart As Integer
        Dim intIndxMot As Integer
        Dim intInfo As Integer

        blnFnIndexMake = False

        ' Check input data exist check
        If intInputPoint + intCopySize > pbytInputData.Length Then Exit Function
        ' Check output data exist check
        If intOutputPoint + intCopySize > pbytOutputData.Length Then Exit Function

        ' The copy keeps IDs, flags and lengths; only the position fields are overwritten below.
        Buffer.BlockCopy(pbytInputData, intInputPoint, pbytOutputData, intOutputPoint, intCopySize)

        'idx1作成
        intStart = intInputPoint + 8
        ' Points past the 8-byte header of the copied index.
        intIndxStart = intOutputPoint + 8
        ' The first chunk's position is 4, which maps to 4+508 = 512, the write start used by
        ' blnFnFileCleanOutput.
        intIndxMot = 4
        ' Visits (intCopySize-8)/16 entries, with intCopySize including the 8-byte header.
        For I = 0 To intCopySize - 8 - 16 Step 16
            ' Position field at entry+8.
            Buffer.BlockCopy(BitConverter.GetBytes(intIndxMot), 0, pbytOutputData, intIndxStart + I + 8, 4)
            ' Length at entry+12, read from the input copy of the same entry.
            intInfo = BitConverter.ToInt32(pbytInputData, intStart + I + 12)
            intIndxMot = intIndxMot + intInfo + 8
        Next

        ' Example: lengths 100 and 200 give positions 4 and 112, with the running value reaching
        ' 320. 320+508 = 828 = 512+108+208, where copying stopped. If any chunk copy was rejected,
        ' the cursor grew by only 8 for that entry, so the totals differ and the result stays
        ' False.
        If intIndxMot + 508 = intOutputPoint Then
            blnFnIndexMake = True
        End If
    End Function

    Public Sub PrFnSetValue(ByRef pbytOutputData() As Byte, ByVal intBufNo As Integer, ByVal bytCnt As Byte, ByVal intValue As Integer)
        ' Copies the low bytCnt bytes of the value in BitConverter's byte order; GetBytes yields 4
        ' bytes, so bytCnt above 4 throws.
        Buffer.BlockCopy(BitConverter.GetBytes(intValue), 0, pbytOutputData, intBufNo, bytCnt)
    End Sub

    ''' <summary>
    ''' Start, event and end values for one file slot, stored in SystemData's two-dimensional
    ''' arrays.
    ''' </summary>
    Public Structure SysFileItem
        Dim intStart As Integer
        Dim intEvent As Integer
        Dim intEnd As Integer
    End Structure
    Public Structure SysEncTime
        Dim lngStartEnc As Long
        Dim lngEndEnc As Long
        Dim lngDevTim As Long
        Dim lngEvntEnc As Long
        Dim lngEDevTim As Long
    End Structure
    ''' <summary>
    ''' Per-movie output settings kept in SystemData.MkAvi.
    ''' </summary>
    Public Structure DatData
        Dim intArrayNo As Integer
        Dim intNextNo As Integer
        Dim intEndNo As Integer
        Dim intSaveNo As Integer
        Dim strSavePath As String
        Dim intFramerate As Integer
        Dim lngDevTime As Long
        Dim intRecMode As Integer
        Dim intRecMode2 As Integer
        Dim intOverWrite As Integer
        Dim dblFramerate As Double
        Dim intFrameCount As Integer
    End Structure
    Public Structure GraphData
        Dim intGMax_X As Integer
        Dim intGMax_Y As Integer
        Dim intGMax_Z As Integer
    End Structure
    ''' <summary>
    ''' Pairs a file number with its recording time for SystemData.structAllUseFile.
    ''' </summary>
    Public Structure DatFileInfo
        Dim FileNo As Integer     ''ファイル番号
        Dim RecTime As Double    ''録画時刻
    End Structure
    Public Structure SetUp
        Dim blnPwInOK As Boolean
        Dim PassKey As UInteger
        Dim PWOnOff As Byte
        Dim PWord01 As Byte
        Dim PWord02 As Byte
        Dim PWord03 As Byte
        Dim PWord04 As Byte
    End Structure

    ''' <summary>
    ''' Parses the buffer as consecutive records of mintArea104 bytes. Returns the number of
    ''' records. The initial -1 is replaced on every path that finishes normally.
    ''' </summary>
    Public Function PuFncSetGrphData(ByVal pbytData As Byte()) As Integer
        Dim I As Integer
        Dim s As Integer
        Dim intPlus As Integer
        Dim intDataSize As Integer
        Dim intJpgSet As Integer
        intPlus = 0
        PuFncSetGrphData = -1
        ' In event states 6 and 7, only the acceleration fields are read 60 bytes further into
        ' each record; event counters and GPS use unshifted offsets.
        If Sys.intEventState = 6 Or Sys.intEventState = 7 Then
            intPlus = 60
        End If
        ' Integer division drops a trailing partial record. A buffer shorter than one record gives
        ' 0, empty arrays and a return value of 0.
        intDataSize = pbytData.Length \ mintArea104

        ' Both arrays are recreated on every call, so the DSM flags and unflagged arrEvSet slots
        ' start at their default values.
        ReDim JpgComm(intDataSize - 1)
        ReDim arrEvSet(intDataSize - 1)

        '毎回0から始めるように修正
        evCnt.intPreSfEvCnt = 0
        ' Counters are reset at the start of each call, so the first nonzero counter in a buffer
        ' is always flagged as an event.
        evCnt.intPreShckCnt = 0
        evCnt.intPreSwEvCnt = 0
        evCnt.intPreSmEvCnt = 0
        evCnt.intPreSpEvCnt = 0
        evCnt.intPreTmEvCnt = 0
        evCnt.intPreSuEvCnt = 0
        evCnt.intPreSdEvCnt = 0
        evCnt.intPreExEvCnt = 0

        'IMデータ初期化更新
        evCnt.intPreIMTUKARE = 0
        evCnt.intPreIMNEMUKE = 0
        evCnt.intPreIMEYECLOSE = 0
        evCnt.intPreIMSLEEP = 0
        evCnt.intPreIMOPERATE = 0   'LMT233
        evCnt.intPreIMOUTSIDE = 0   'LMT234
        evCnt.intPreIMDRVMONO = 0   'LMT235
        evCnt.intPreIMDRVTELP = 0   'LMT236
        evCnt.intPreIMNOTFACE = 0   'LMT237
        evCnt.intPreIMFMUPSTAT = 0   'LMT238
        evCnt.intPreIMFMUPCOMP = 0   'LMT239
        ' Reset each call; by the end of the loop it holds the largest G value across all records.
        intGrMaxG = 0
        '1抹きjpgデータのコメントを抽出
        For I = 0 To JpgComm.Length - 1
            s = I * mintArea104

            ' Axis values are signed 16-bit fields.
            JpgComm(I).intSenX_G = BitConverter.ToInt16(pbytData, s + DEF_JCM_ACSENX + intPlus)
            JpgComm(I).intSenY_G = BitConverter.ToInt16(pbytData, s + DEF_JCM_ACSENY + intPlus)
            JpgComm(I).intSenZ_G = BitConverter.ToInt16(pbytData, s + DEF_JCM_ACSENZ + intPlus)
            ' Square root of the 32-bit value after the Z field, rounded when stored in an
            ' Integer; for example, 1000 gives 31.62, stored as 32.
            JpgComm(I).intSenC_G = Math.Sqrt(BitConverter.ToInt32(pbytData, s + DEF_JCM_ACSENZ + 2 + intPlus))

            ' Each event counter is one byte. A record is flagged when its counter is nonzero and
            ' higher than the last stored value; for example, the sequence 0,1,1,2 flags the
            ' second and fourth records.
            JpgComm(I).intSfEvCnt = pbytData(s + DEF_HOF_SAFCTD)
            If JpgComm(I).intSfEvCnt <> 0 Then
                If evCnt.intPreSfEvCnt < JpgComm(I).intSfEvCnt Then
                    arrEvSet(I) = 1
                    evCnt.intPreSfEvCnt = JpgComm(I).intSfEvCnt
                End If
            End If
            JpgComm(I).intShckCnt = pbytData(s + DEF_HOF_SHOCTD)
            If JpgComm(I).intShckCnt <> 0 Then
                If evCnt.intPreShckCnt < JpgComm(I).intShckCnt Then
                    arrEvSet(I) = 1
                    evCnt.intPreShckCnt = JpgComm(I).intShckCnt
                End If
            End If
            JpgComm(I).intSwEvCnt = pbytData(s + DEF_HOF_SWTCTD)
            If JpgComm(I).intSwEvCnt <> 0 Then
                If evCnt.intPreSwEvCnt < JpgComm(I).intSwEvCnt Then
                    arrEvSet(I) = 1
                    evCnt.intPreSwEvCnt = JpgComm(I).intSwEvCnt
                End If
            End If
            JpgComm(I).intSmEvCnt = pbytData(s + DEF_HOF_SMACTD)
            If JpgComm(I).intSmEvCnt <> 0 Then
                If evCnt.intPreSmEvCnt < JpgComm(I).intSmEvCnt Then
                    arrEvSet(I) = 1
                    evCnt.intPreSmEvCnt = JpgComm(I).intSmEvCnt
                End If
            End If
            JpgComm(I).intSpEvCnt = pbytData(s + DEF_HOF_SPDCTD)
            If JpgComm(I).intSpEvCnt <> 0 Then
                If evCnt.intPreSpEvCnt < JpgComm(I).intSpEvCnt Then
                    arrEvSet(I) = 1
                    evCnt.intPreSpEvCnt = JpgComm(I).intSpEvCnt
                End If
            End If
            JpgComm(I).intTmEvCnt = pbytData(s + DEF_HOF_DTMCTD)
            If JpgComm(I).intTmEvCnt <> 0 Then
                If evCnt.intPreTmEvCnt < JpgComm(I).intTmEvCnt Then
                    arrEvSet(I) = 1
                    evCnt.intPreTmEvCnt = JpgComm(I).intTmEvCnt
                End If
            End If
            JpgComm(I).intSuEvCnt = pbytData(s + DEF_HOF_QUPCTD)
            If JpgComm(I).intSuEvCnt <> 0 Then
                If evCnt.intPreSuEvCnt < JpgComm(I).intSuEvCnt Then
                    arrEvSet(I) = 1
                    evCnt.intPreSuEvCnt = JpgComm(I).intSuEvCnt
                End If
            End If
            ' Read from the fixed offset &H67 rather than a named constant, but handled like the
            ' other counters.
            JpgComm(I).intSdEvCnt = pbytData(s + &H67)
            If JpgComm(I).intSdEvCnt <> 0 Then
                If evCnt.intPreSdEvCnt < JpgComm(I).intSdEvCnt Then
                    arrEvSet(I) = 1
                    evCnt.intPreSdEvCnt = JpgComm(I).intSdEvCnt
                End If
            End If
            ' All fields in this block, including the extra counter, are read only for model 4;
            ' other models leave them at zero.
            If mintModel = 4 Then
                JpgComm(I).intExEvCnt = pbytData(s + DEF_HOF_EXTCTD)
                If JpgComm(I).intExEvCnt <> 0 Then
                    If evCnt.intPreExEvCnt < JpgComm(I).intExEvCnt Then
                        arrEvSet(I) = 1
                        evCnt.intPreExEvCnt = JpgComm(I).intExEvCnt
                    End If
                End If


                '渡す瞬間にDSMをコンコチェックの値に加算　20240819
                If pbytData(s + &HAB - 4) = 4 Then
                    ' Used only when the byte 4 bytes before &HAB equals 4. Each bit of the byte 4
                    ' before &HB0 sets one flag to 1, and the low four bits together set
                    ' intDSMDWNSIDE. These flags do not mark arrEvSet.
                    If (pbytData(s + &HB0 - 4) And &H40) = &H40 Then JpgComm(I).intDSMNEMUKE = 1    '20240825 眠気
                    If (pbytData(s + &HB0 - 4) And &H20) = &H20 Then JpgComm(I).intDSMPOSTUR = 1                        '20240825 姿勢
                    If (pbytData(s + &HB0 - 4) And &H10) = &H10 Then JpgComm(I).intDSMEYECLOSE = 1                      '20240825 目とじ
                    If (pbytData(s + &HB0 - 4) And &HF) <> 0 Then JpgComm(I).intDSMDWNSIDE = 1                          '20240825 横向きor下向き
                End If

                'NEW DSMイベント追加　20240709
                JpgComm(I).intIMTUKARE = pbytData(s + DEF_HOF_IMTUKARE)
                ' An Integer used as a condition is true when nonzero.
                If JpgComm(I).intIMTUKARE Then
                    ' Besides a rising counter, a value of 255 (a byte cannot exceed &HFF) flags
                    ' the record each time, even if it repeats.
                    If evCnt.intPreIMTUKARE < JpgComm(I).intIMTUKARE Or (JpgComm(I).intIMTUKARE >= &HFF) Then
                        arrEvSet(I) = 1
                        evCnt.intPreIMTUKARE = JpgComm(I).intIMTUKARE
                    End If
                End If
                JpgComm(I).intIMNEMUKE = pbytData(s + DEF_HOF_IMNEMUKE)
                If JpgComm(I).intIMNEMUKE Then
                    If evCnt.intPreIMNEMUKE < JpgComm(I).intIMNEMUKE Or (JpgComm(I).intIMNEMUKE >= &HFF) Then
                        arrEvSet(I) = 1
                        evCnt.intPreIMNEMUKE = JpgComm(I).intIMNEMUKE
                    End If
                End If
                JpgComm(I).intIMEYECLOSE = pbytData(s + DEF_HOF_IMEYECLOSE)
                If JpgComm(I).intIMEYECLOSE Then
                    If evCnt.intPreIMEYECLOSE < JpgComm(I).intIMEYECLOSE Or (JpgComm(I).intIMEYECLOSE >= &HFF) Then
                        arrEvSet(I) = 1
                        evCnt.intPreIMEYECLOSE = JpgComm(I).intIMEYECLOSE
                    End If
                End If
                JpgComm(I).intIMSLEEP = pbytData(s + DEF_HOF_IMSLEEP)
                If JpgComm(I).intIMSLEEP Then
                    If evCnt.intPreIMSLEEP < JpgComm(I).intIMSLEEP Or (JpgComm(I).intIMSLEEP >= &HFF) Then
                        arrEvSet(I) = 1
                        evCnt.intPreIMSLEEP = JpgComm(I).intIMSLEEP

                    End If
                End If
                JpgComm(I).intIMOPERATE = pbytData(s + DEF_HOF_IMOPERATE)
                If JpgComm(I).intIMOPERATE Then
                    If evCnt.intPreIMOPERATE < JpgComm(I).intIMOPERATE Or (JpgComm(I).intIMOPERATE >= &HFF) Then
                        arrEvSet(I) = 1
                        evCnt.intPreIMOPERATE = JpgComm(I).intIMOPERATE
                    End If
                End If
                JpgComm(I).intIMOUTSIDE = pbytData(s + DEF_HOF_IMOUTSIDE)
                If JpgComm(I).intIMOUTSIDE Then
                    If evCnt.intPreIMOUTSIDE < JpgComm(I).intIMOUTSIDE Or (JpgComm(I).intIMOUTSIDE >= &HFF) Then
                        arrEvSet(I) = 1
                        evCnt.intPreIMOUTSIDE = JpgComm(I).intIMOUTSIDE
                    End If
                End If
                JpgComm(I).intIMDRVMONO = pbytData(s + DEF_HOF_IMDRVMONO)
                If JpgComm(I).intIMDRVMONO Then
                    If evCnt.intPreIMDRVMONO < JpgComm(I).intIMDRVMONO Or (JpgComm(I).intIMDRVMONO >= &HFF) Then
                        arrEvSet(I) = 1
                        evCnt.intPreIMDRVMONO = JpgComm(I).intIMDRVMONO
                    End If
                End If
                JpgComm(I).intIMDRVTELP = pbytData(s + DEF_HOF_IMDRVTELP)
                If JpgComm(I).intIMDRVTELP Then
                    If evCnt.intPreIMDRVTELP < JpgComm(I).intIMDRVTELP Or (JpgComm(I).intIMDRVTELP >= &HFF) Then
                        arrEvSet(I) = 1
                        evCnt.intPreIMDRVTELP = JpgComm(I).intIMDRVTELP
                    End If
                End If
                JpgComm(I).intIMNOTFACE = pbytData(s + DEF_HOF_IMNOTFACE)
                If JpgComm(I).intIMNOTFACE Then
                    If evCnt.intPreIMNOTFACE < JpgComm(I).intIMNOTFACE Or (JpgComm(I).intIMNOTFACE >= &HFF) Then
                        arrEvSet(I) = 1
                        evCnt.intPreIMNOTFACE = JpgComm(I).intIMNOTFACE
                    End If
                End If
                JpgComm(I).intIMFMUPSTAT = pbytData(s + DEF_HOF_IMFMUPSTAT)
                If JpgComm(I).intIMFMUPSTAT Then
                    ' Unlike the counters above, the two firmware counters have no 255 rule and
                    ' flag only on a rise.
                    If evCnt.intPreIMFMUPSTAT < JpgComm(I).intIMFMUPSTAT Then
                        arrEvSet(I) = 1
                        evCnt.intPreIMFMUPSTAT = JpgComm(I).intIMFMUPSTAT
                    End If
                End If
                JpgComm(I).intIMFMUPCOMP = pbytData(s + DEF_HOF_IMFMUPCOMP)
                If JpgComm(I).intIMFMUPCOMP Then
                    If evCnt.intPreIMFMUPCOMP < JpgComm(I).intIMFMUPCOMP Then
                        arrEvSet(I) = 1
                        evCnt.intPreIMFMUPCOMP = JpgComm(I).intIMFMUPCOMP
                    End If
                End If
                ' These fields are stored as read and are not used for event detection.
                JpgComm(I).intIMRESERVE1 = pbytData(s + DEF_HOF_IMRESERVE1)             '20250530追加
                JpgComm(I).intIMRESERVE2 = pbytData(s + DEF_HOF_IMRESERVE2)             '20250530追加
                JpgComm(I).intLMT84DCKRTEMPSENSOR = pbytData(s + DEF_HOF_LMT84DCKRTEMPSENSOR)   '20241023追加
                JpgComm(I).intIMX7TEMPSENSOR = pbytData(s + DEF_HOF_IMX7TEMPSENSOR)   'IMHd800からIMX7温度センサー追加
                JpgComm(I).intINPUTVOLTAGEMONITOR = pbytData(s + DEF_HOF_INPUTVOLTAGEMONITOR)   '人間系入力電力モニター値追加　1バイトHEX 20241205

                JpgComm(I).intOPCAMVER = pbytData(s + DEF_HOF_OPCAMERAVERSION)
                JpgComm(I).intOPCAMSIZE = pbytData(s + DEF_HOF_OPCAMERASIZE)
            End If

            ' The byte 4 before the latitude field must be 1 for the GPS data to be used;
            ' otherwise both coordinates get a fixed zero string.
            If pbytData(s + DEF_JCM_GPSIDO - 4) = 1 Then
                ' Each coordinate is a 32-bit value divided by 100 and formatted with two decimals
                ' (3541 becomes "35.41"), plus the next 32-bit value formatted to four digits.
                ' Both strings go to PrFncConvGpsData.
                JpgComm(I).strGpsido_G = PrFncConvGpsData(CSng(BitConverter.ToInt32(pbytData, s + DEF_JCM_GPSIDO) / 100).ToString("#00.00"), BitConverter.ToInt32(pbytData, s + DEF_JCM_GPSIDO + 4).ToString("0000"))
                JpgComm(I).strGpskei_G = PrFncConvGpsData(CSng(BitConverter.ToInt32(pbytData, s + DEF_JCM_GPSKEI) / 100).ToString("000.00"), BitConverter.ToInt32(pbytData, s + DEF_JCM_GPSKEI + 4).ToString("0000"))
            Else
                JpgComm(I).strGpsido_G = "0.000000"
                JpgComm(I).strGpskei_G = "0.000000"
            End If

            ' Takes the larger of |Z| and the composite value as this record's candidate. For
            ' example, Z = -40 and composite 32 give 40.
            If Math.Abs(JpgComm(I).intSenZ_G) > JpgComm(I).intSenC_G Then
                If intGrMaxG < Math.Abs(JpgComm(I).intSenZ_G) Then intGrMaxG = Math.Abs(JpgComm(I).intSenZ_G)
            Else
                If intGrMaxG < JpgComm(I).intSenC_G Then intGrMaxG = JpgComm(I).intSenC_G
            End If
        Next
        ' Returns the record count, which equals the length of JpgComm and arrEvSet.
        PuFncSetGrphData = JpgComm.Length
    End Function

End Module
