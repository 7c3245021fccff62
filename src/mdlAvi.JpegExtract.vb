Imports System.IO

Partial Module mdlAvi


    ''' <summary>
    ''' Builds a one-image .avi: a 512-byte header patched from the file's record, then the image
    ''' bytes, then a 24-byte trailing record. It is written to a subfolder of the temp directory
    ''' chosen by pState. It needs bytFileManage loaded for pFileNo. For a pState other than 0 it
    ''' also needs Sys.structJpgSiz, Sys.structOfsAdr and Sys.strEventTime filled for pintNo.
    ''' Returns the file name without extension; each undated name advances Sys.intNoDateTitleCnt.
    ''' </summary>
    Public Function PuFncGetJpg22(ByVal pPath As String, ByVal pFileNo As Integer, ByVal pState As Integer, ByVal pintNo As Integer) As String
        Dim bytAllFile() As Byte
        Dim bytJpg() As Byte
        Dim bytAviHeader() As Byte
        Dim bytData() As Byte
        Dim bytIdx() As Byte
        Dim pInt As Integer
        Dim ofs As Integer

        Dim strJpgName As String
        Dim pStart As Integer
        Dim j As Integer
        Dim strSaveDir As String
        Dim Index As Integer

        'Jpgファイルを開く
        bytAllFile = IO.File.ReadAllBytes(pPath)
        bytAviHeader = My.Resources.AviHeader_m
        ' Starts at 10001 bytes. It is enlarged below when the image would not leave 600 bytes
        ' spare, and cut to the exact size before writing.
        ReDim bytData(10000)

        ' Management entries are 24 bytes apart and this Int32 sits 16 bytes into each, so pFileNo
        ' 3 reads bytes 88 to 91; PuFncGetStartAddr_dat uses the same formula.
        Index = BitConverter.ToInt32(bytFileManage, 16 + 24 * pFileNo)
        ofs = Index + DEF_HOF_FCAMADR

        ' Each 4-byte field of the record is copied to a fixed template position, some to two
        ' positions. Every copy stays inside the first 512 bytes that are later taken into
        ' bytData.
        Buffer.BlockCopy(bytAllFile, ofs + 0, bytAviHeader, 4, 4)
        Buffer.BlockCopy(bytAllFile, ofs + 4, bytAviHeader, &H20, 4)
        Buffer.BlockCopy(bytAllFile, ofs + 8, bytAviHeader, &H24, 4)
        Buffer.BlockCopy(bytAllFile, ofs + 12, bytAviHeader, &H30, 4)
        Buffer.BlockCopy(bytAllFile, ofs + 12, bytAviHeader, DEF_AVH_ALLFRC2, 4)
        Buffer.BlockCopy(bytAllFile, ofs + 20, bytAviHeader, &H3C, 4)
        Buffer.BlockCopy(bytAllFile, ofs + 20, bytAviHeader, &H90, 4)
        Buffer.BlockCopy(bytAllFile, ofs + 36, bytAviHeader, &H40, 4)
        Buffer.BlockCopy(bytAllFile, ofs + 36, bytAviHeader, &HB0, 4)
        Buffer.BlockCopy(bytAllFile, ofs + 40, bytAviHeader, &H44, 4)
        Buffer.BlockCopy(bytAllFile, ofs + 40, bytAviHeader, &HB4, 4)
        Buffer.BlockCopy(bytAllFile, ofs + DEF_HOF_CODEC, bytAviHeader, &H70, 4)
        Buffer.BlockCopy(bytAllFile, ofs + DEF_HOF_CODEC, bytAviHeader, &HBC, 4)

        Buffer.BlockCopy(bytAllFile, ofs + 48, bytAviHeader, &H80, 4)
        Buffer.BlockCopy(bytAllFile, ofs + 52, bytAviHeader, &H84, 4)
        Buffer.BlockCopy(bytAllFile, ofs + 56, bytAviHeader, &H10C, 4)

        Buffer.BlockCopy(bytAllFile, ofs + 24, bytAviHeader, &H1F8, 4) '分割

        ' Writes the Int32 1 at both places that just received the value from ofs + 12, replacing
        ' it; the hex string MI2BArr returns is not used.
        MI2BArr(1, bytAviHeader, 48) 'MEDIA1（分割）
        MI2BArr(1, bytAviHeader, DEF_AVH_ALLFRC2) 'VIDEO1（分割）
        bytAviHeader(16) = &HC0
        bytAviHeader(17) = 0
        ' Clears bytes 212 to 319. After the four ID bytes and the two bytes set below, bytes 218
        ' and 219 stay 0, so bytes 216 to 219 read as the Int32 &H118 (280).
        For j = 212 To 319
            bytAviHeader(j) = 0
        Next j
        Buffer.BlockCopy(Text.Encoding.GetEncoding("Shift_JIS").GetBytes("JUNK"), 0, bytAviHeader, 212, 4)

        bytAviHeader(216) = &H18
        bytAviHeader(217) = 1

        ' Only the first 512 template bytes are used, so the image always starts at offset 512 of
        ' the output.
        Buffer.BlockCopy(bytAviHeader, 0, bytData, 0, 512)

        '**************************************************
        If mintModel = 4 Then
            ofs = Index + DEF_HOF_FCAMINF_P4
        Else
            ofs = Index + &HC0
        End If
        ' Values outside 0 to 3 fall back to the same folder as 0. Only pState 0 takes the image
        ' position from the file itself; the other states use the tables indexed by pintNo.
        Select Case pState
            Case 0 'alarm
                strSaveDir = Sys.strTempDir & DEF_DIR_TMP & "Al" & "\"
            Case 1 'sw
                strSaveDir = Sys.strTempDir & DEF_DIR_TMP & "Sw" & "\"
            Case 2 'Event
                strSaveDir = Sys.strTempDir & DEF_DIR_TMP & "Ev" & "\"
            Case 3 'sample
                strSaveDir = Sys.strTempDir & DEF_DIR_TMP & "Sp" & "\"
            Case Else 'alarm
                strSaveDir = Sys.strTempDir & DEF_DIR_TMP & "Al" & "\"
        End Select
        If pState = 0 Then
            ' PrFncChkLen throws InvalidDataException when the stored length is negative or
            ' exceeds the file size, and a length of 0 gives an empty bytJpg. pStart is then
            ' reused to hold the start offset.
            pStart = PrFncChkLen(BitConverter.ToInt32(bytAllFile, ofs + &H4), bytAllFile.Length)
            ReDim bytJpg(pStart - 1)
            pStart = BitConverter.ToInt32(bytAllFile, ofs + &H0)
        Else
            pStart = PrFncChkLen(Sys.structJpgSiz(0, pintNo).intEvent, bytAllFile.Length)
            ReDim bytJpg(pStart - 1)
            pStart = Sys.structOfsAdr(0, pintNo).intEvent
        End If
        ' Example: a 20000-byte image gives bytData(20600), which is 20601 bytes, so the image at
        ' 512 and the 24-byte record after it both fit.
        If (bytData.Length - 600) < bytJpg.Length Then
            ReDim Preserve bytData(bytJpg.Length + 600)
        End If
        ' The source position is pStart + 508, the 508 base that stored offsets use in this
        ' module; PuFncGetJpg reads from 8 bytes further on for the same kind of offset.
        Buffer.BlockCopy(bytAllFile, 512 + pStart - 4, bytJpg, 0, bytJpg.Length)
        Buffer.BlockCopy(bytJpg, 0, bytData, 512, bytJpg.Length)

        ' The 24-byte record has a fixed 20-byte prefix. Its last four bytes receive the image
        ' length, and the record is placed right after the image.
        ReDim bytIdx(23)
        bytIdx(0) = &H69
        bytIdx(1) = 100
        bytIdx(2) = 120
        bytIdx(3) = &H31
        bytIdx(4) = &H10
        bytIdx(5) = &H0
        bytIdx(6) = &H0
        bytIdx(7) = &H0
        bytIdx(8) = &H30
        bytIdx(9) = &H30
        bytIdx(10) = 100
        bytIdx(11) = &H63
        bytIdx(12) = &H10
        bytIdx(13) = &H0
        bytIdx(14) = &H0
        bytIdx(15) = &H0
        bytIdx(16) = &H4
        bytIdx(17) = &H0
        bytIdx(18) = &H0
        bytIdx(19) = &H0
        MI2BArr(bytJpg.Length, bytIdx, 20)
        Buffer.BlockCopy(bytIdx, 0, bytData, 512 + bytJpg.Length, 24)

        If pState = 0 Then
            '時間
            If mintModel = 4 Then
                ofs = Index + DEF_HOF_FCAMINF_P4
            Else
                ofs = Index + &HC0
            End If
            ' A marker byte of 2 means a stored time: the Int16 at &H22 is turned into text,
            ' followed by five bytes each written as two digits. Example: 2024 and bytes 5, 6, 7,
            ' 8, 9 give 20240506070809.
            If bytAllFile(ofs + &H20) = &H2 Then
                strJpgName = BitConverter.ToInt16(bytAllFile, ofs + &H22)
                For pInt = 0 To 4
                    strJpgName = strJpgName & bytAllFile(ofs + &H24 + pInt).ToString("00")
                Next pInt
            Else
                ' Without a stored time, the session counter is padded to 14 digits (7 gives
                ' 00000000000007). It is then advanced so the next undated image gets a different
                ' name.
                strJpgName = "00000000000000"
                strJpgName = Right("00000000000000" & Sys.intNoDateTitleCnt, 14)
                Sys.intNoDateTitleCnt += 1
            End If
        Else
            strJpgName = Sys.strEventTime(pintNo)
            ' The all-zero time string is treated as no time and replaced by the counter, as in
            ' the pState 0 branch.
            If strJpgName = "00000000000000" Then
                strJpgName = Right("00000000000000" & Sys.intNoDateTitleCnt, 14)
                Sys.intNoDateTitleCnt += 1
            End If
        End If
        '**************************************************
        '*===========(サイズ)==========*
        MI2BArr((512 + bytJpg.Length - 508), bytData, &H1F8)
        ' With a 20000-byte image, the field at &H1F8 written above holds 20004, which plus the
        ' 508 base points at the trailing record at 20512. Offset 4 gets 20528, the 20536-byte
        ' total less 8, and the array is then cut to 20536 bytes.
        MI2BArr((512 + bytJpg.Length + 24 - 8), bytData, 4)
        ReDim Preserve bytData(512 + bytJpg.Length + 24 - 1)
        ' WriteAllBytes replaces an existing file of the same name and throws when the subfolder
        ' does not exist.
        IO.File.WriteAllBytes(strSaveDir & strJpgName & ".avi", bytData)
        PuFncGetJpg22 = strJpgName

        strJpgName = Nothing
        bytAllFile = Nothing
        bytData = Nothing
        bytAviHeader = Nothing
        bytJpg = Nothing
        bytIdx = Nothing

        bytAllFile = Nothing
        bytData = Nothing
        bytAviHeader = Nothing
        bytJpg = Nothing
        bytIdx = Nothing
    End Function
    ''' <summary>
    ''' Writes only the stored image bytes, without any header, under an .avi name in the pState
    ''' subfolder; the name, counter and table lookups follow PuFncGetJpg22.
    ''' </summary>
    Public Function PuFncGetJpg(ByVal pPath As String, ByVal pFileNo As Integer, ByVal pState As Integer, ByVal pintNo As Integer) As String
        Dim bytAllFile() As Byte
        Dim bytData() As Byte
        Dim pInt As Integer
        Dim ofs As Integer
        Dim strJpgName As String
        Dim pStart As Integer
        Dim strSaveDir As String
        Dim Index As Integer

        'Jpgファイルを開く
        bytAllFile = IO.File.ReadAllBytes(pPath)

        ' Here ofs goes straight to the camera information block, while PuFncGetJpg22 first adds
        ' DEF_HOF_FCAMADR to read the header fields.
        Index = BitConverter.ToInt32(bytFileManage, 16 + 24 * pFileNo)
        If mintModel = 4 Then
            ofs = Index + DEF_HOF_FCAMINF_P4
        Else
            ofs = Index + &HC0
        End If

        Select Case pState
            Case 0 'alarm
                strSaveDir = Sys.strTempDir & DEF_DIR_TMP & "Al" & "\"
            Case 1 'sw
                strSaveDir = Sys.strTempDir & DEF_DIR_TMP & "Sw" & "\"
            Case 2 'Event
                strSaveDir = Sys.strTempDir & DEF_DIR_TMP & "Ev" & "\"
            Case 3 'sample
                strSaveDir = Sys.strTempDir & DEF_DIR_TMP & "Sp" & "\"
            Case Else 'alarm
                strSaveDir = Sys.strTempDir & DEF_DIR_TMP & "Al" & "\"
        End Select
        If pState = 0 Then
            pStart = PrFncChkLen(BitConverter.ToInt32(bytAllFile, ofs + &H4), bytAllFile.Length)
            ReDim bytData(pStart - 1)
            pStart = BitConverter.ToInt32(bytAllFile, ofs + &H0)
        Else
            pStart = PrFncChkLen(Sys.structJpgSiz(0, pintNo).intEvent, bytAllFile.Length)
            ReDim bytData(pStart - 1)
            pStart = Sys.structOfsAdr(0, pintNo).intEvent
        End If

        ' The copy starts at pStart + 516, which is 8 bytes past the 508-based position.
        ' Buffer.BlockCopy throws ArgumentException if the range runs past the end of the file.
        Buffer.BlockCopy(bytAllFile, 512 + pStart + 4, bytData, 0, bytData.Length)

        If pState = 0 Then
            '時間
            If mintModel = 4 Then
                ofs = Index + DEF_HOF_FCAMINF_P4
            Else
                ofs = Index + &HC0
            End If
            If bytAllFile(ofs + &H20) = &H2 Then
                strJpgName = BitConverter.ToInt16(bytAllFile, ofs + &H22)
                For pInt = 0 To 4
                    strJpgName = strJpgName & bytAllFile(ofs + &H24 + pInt).ToString("00")
                Next pInt
            Else
                strJpgName = "00000000000000"
                strJpgName = Right("00000000000000" & Sys.intNoDateTitleCnt, 14)
                Sys.intNoDateTitleCnt += 1
            End If
        Else
            strJpgName = Sys.strEventTime(pintNo)
            If strJpgName = "00000000000000" Then
                strJpgName = Right("00000000000000" & Sys.intNoDateTitleCnt, 14)
                Sys.intNoDateTitleCnt += 1
            End If
        End If
        IO.File.WriteAllBytes(strSaveDir & strJpgName & ".avi", bytData)
        PuFncGetJpg = strJpgName

        strJpgName = Nothing
        bytAllFile = Nothing
        bytData = Nothing

        bytAllFile = Nothing
        bytData = Nothing
    End Function
    '拡張子をjpgにしただけ
    Public Function PuFncGetJpg_ALL_Track(ByVal pPath As String, ByVal pintCnt As Integer, ByVal pintTrackNo As Integer) As String
        ' Reads the length from bytes 4 to 7 and the start from bytes 0 to 3 of the file itself,
        ' not from a management record. The result is saved under the jpg subfolder of
        ' Sys.MkAvi.strSavePath, which PuSubMkAvi_ini sets and which must already exist.
        Dim bytAllFile() As Byte
        Dim bytData() As Byte
        Dim pintLen As Integer
        Dim strJpgName As String
        'Jpgファイルを開く
        bytAllFile = IO.File.ReadAllBytes(pPath)

        'sd保存イメージの時
        pintLen = PrFncChkLen(System.BitConverter.ToInt32(bytAllFile, &H4), bytAllFile.Length)
        ReDim bytData(pintLen)
        pintLen = System.BitConverter.ToInt32(bytAllFile, &H0)
        ' A stored start of 0 is treated as 4.
        If pintLen = 0 Then
            pintLen = &H4
        End If
        ' When the four bytes at the current position match the fixed pattern, the start moves 8
        ' bytes further, so the copy skips them and the 4 bytes that follow.
        If (bytAllFile(512 + pintLen + 4) = &H30 And bytAllFile(512 + pintLen + 4 + 1) = &H30) AndAlso (bytAllFile(512 + pintLen + 4 + 2) = &H64 And bytAllFile(512 + pintLen + 4 + 3) = &H63) Then
            pintLen = pintLen + 8
        End If
        System.Buffer.BlockCopy(bytAllFile, 512 + pintLen + 4, bytData, 0, UBound(bytData))
        ' Track numbers count from 1 in the name, so pintTrackNo 0 gives Tr0001.
        strJpgName = "Tr" & (pintTrackNo + 1).ToString("0000")
        IO.File.WriteAllBytes(Sys.MkAvi.strSavePath & "jpg" & "\" & strJpgName & ".jpg", bytData)
        PuFncGetJpg_ALL_Track = strJpgName
        strJpgName = Nothing
        bytAllFile = Nothing
        bytData = Nothing
        bytAllFile = Nothing
        bytData = Nothing
    End Function
    ''' <summary>
    ''' Takes position and length from Sys.structOfsAdr(0, pNo) and Sys.structJpgSiz(0, pNo) and
    ''' copies from 516 bytes past the stored offset. The result is saved as a .jpg directly in the
    ''' temp folder, not in a state subfolder.
    ''' </summary>
    Public Function PuFncGetJpg_Trg(ByVal pPath As String, ByVal pNo As Integer) As String
        Dim bytAllFile() As Byte
        Dim bytData() As Byte
        Dim pint As Integer
        Dim strJpgName As String
        'Jpgファイルを開く
        bytAllFile = IO.File.ReadAllBytes(pPath)
        With Sys
            ReDim bytData(PrFncChkLen(.structJpgSiz(0, pNo).intEvent, bytAllFile.Length))
            System.Buffer.BlockCopy(bytAllFile, 512 + .structOfsAdr(0, pNo).intEvent + 4, bytData, 0, UBound(bytData))

            '時間
            If bytData(64) = &H2 Then
                ' The time is read from inside the copied bytes: marker 2 at 64, the Int16 at 66,
                ' and five two-digit bytes from 68.
                strJpgName = BitConverter.ToInt16(bytData, 66)
                For pint = 0 To 4
                    strJpgName = strJpgName & bytData(68 + pint).ToString("00")
                Next pint
            Else
                strJpgName = "00000000000000"
                Do
                    ' Dir returns an empty string when no file matches, and VB compares that equal
                    ' to Nothing, so the loop stops at the first free name.
                    If Dir(Sys.strTempDir & DEF_DIR_TMP & strJpgName & ".jpg") = Nothing Then
                        Exit Do
                    Else
                        ' The + binds tighter than &, so Val adds 1 before padding. Example: if
                        ' 00000000000000.jpg and 00000000000001.jpg exist, the name becomes
                        ' 00000000000002.
                        strJpgName = Right("00000000000000" & Val(strJpgName) + 1, 14)
                    End If
                Loop
            End If
            IO.File.WriteAllBytes(Sys.strTempDir & DEF_DIR_TMP & strJpgName & ".jpg", bytData)
            PuFncGetJpg_Trg = strJpgName
        End With
        strJpgName = Nothing
        bytAllFile = Nothing
        bytData = Nothing
        bytAllFile = Nothing
        bytData = Nothing
    End Function

    ''' <summary>
    ''' Reads the whole file to return one Int32, the field at DEF_HOF_FCAMADR + 12 past pDataAddr;
    ''' PuFncGetJpg22 copies the same field from its ofs + 12.
    ''' </summary>
    Public Function PuFncGetAllFrame(ByVal pPath As String, ByVal pFileNo As Integer, ByVal pDataAddr As Integer) As Integer
        Dim bytData() As Byte

        'Jpgファイルを開く
        bytData = IO.File.ReadAllBytes(pPath)

        PuFncGetAllFrame = BitConverter.ToInt32(bytData, pDataAddr + DEF_HOF_FCAMADR + &HC)

        bytData = Nothing
        bytData = Nothing
    End Function

    Private Function PrFncChkLen(ByVal pLen As Integer, ByVal pLimit As Integer) As Integer
        ' A length equal to pLimit passes, so a 5000-byte file accepts lengths 0 to 5000.
        If pLen < 0 OrElse pLen > pLimit Then
            Throw New IO.InvalidDataException()
        End If
        Return pLen
    End Function

    ''' <summary>
    ''' Stores pVal as 4 bytes in machine order (little-endian on Windows x86 and x64) at pIndex and
    ''' returns them as hyphenated hex, so 1 gives 01-00-00-00. pArr must have room for 4 bytes at
    ''' pIndex.
    ''' </summary>
    Private Function MI2BArr(ByVal pVal As Integer, ByRef pArr() As Byte, ByVal pIndex As Integer) As String
        Dim wk() As Byte : ReDim wk(-1)
        wk = BitConverter.GetBytes(pVal)
        Buffer.BlockCopy(wk, 0, pArr, pIndex, 4)
        MI2BArr = System.BitConverter.ToString(wk)
    End Function

    Public Function PuFncGetStartAddr_dat(ByVal pFNo As Integer) As Integer
        PuFncGetStartAddr_dat = BitConverter.ToInt32(bytFileManage, 16 + 24 * pFNo)
    End Function

    ''' <summary>
    ''' Prepares movie creation for title pintcnt and camera pintCamNo. It recreates an empty folder
    ''' named after the title, sets the group size and loads the file range into Sys.MkAvi. When no
    ''' encoded times are stored, it derives lngDevTime from the first and last files and fills the
    ''' track tables through PrSubGetTrackTime.
    ''' </summary>
    Public Sub PuSubMkAvi_ini(ByVal pintcnt As Integer, ByVal pintCamNo As Integer)
        Dim strJpgDir As String
        Dim bytTemp() As Byte
        Dim lngFirstRecTime As Long
        Dim lngLastRecTime As Long
        Dim pinti As Integer
        Dim pintAddr As Integer

        strJpgDir = Sys.strTempDir & DEF_DIR_SDTMP & Sys.strAllTitle(pintcnt)
        ' Any error while deleting the old folder is ignored, and PuSubMkDir runs regardless.
        Try
            If PuFncDirExist(strJpgDir) = True Then
                PuSubDlDir(strJpgDir)
                Threading.Thread.Sleep(80)
            End If
        Catch ex As Exception
        End Try
        PuSubMkDir(strJpgDir)
        ReDim Sys.intMkCompTrack(0)
        ' This is the group size PrSubGetTrackTime reads: 8 files per track, or 5 for model 4 in
        ' event states 6 and 7. It must be set before that call below.
        DEF_CNT_FILE_CONNECT = 8
        If (mintModel = 4) Then
            If ((Sys.intEventState = 6) Or (Sys.intEventState = 7)) Then
                DEF_CNT_FILE_CONNECT = 5
            End If
        End If
        With Sys.MkAvi
            .strSavePath = strJpgDir & "\"
            .intNextNo = Sys.structFileNo(pintCamNo, pintcnt).intStart
            .intEndNo = Sys.structFileNo(pintCamNo, pintcnt).intEnd
            .intSaveNo = 0
            Try
                ' Both stored encoded times at -1 mean none are known. In any other case no file
                ' is read, PrSubGetTrackTime is not called and MkAvi keeps only the range set
                ' above.
                If (Sys.structEncTime(pintCamNo, pintcnt).lngStartEnc = -1 And Sys.structEncTime(pintCamNo, pintcnt).lngEndEnc = -1) Then
                    pintAddr = BitConverter.ToInt32(bytFileManage, 16 + 24 * .intNextNo)
                    ' Data files sit in folders of 100: under Sys.strRootDir, file 1234 is read
                    ' from 12\34 plus the extension.
                    bytTemp = IO.File.ReadAllBytes(Sys.strRootDir & Int(.intNextNo / 100) & "\" & Int(.intNextNo Mod 100) & DEF_SDFILE_EXTENSION)
                    If (mintModel = 4) Then
                        If (Sys.intEventState = 7) Then
                            lngFirstRecTime = BitConverter.ToInt64(bytTemp, pintAddr + 512 + DEF_HOF_JPGSET - 192)
                            lngLastRecTime = BitConverter.ToInt64(bytTemp, pintAddr + 512 + DEF_HOF_JPGSET - 192 + 96)
                        Else
                            lngFirstRecTime = BitConverter.ToInt64(bytTemp, pintAddr + DEF_HOF_FCAMINF_P4 + DEF_HOF_JPGSET - 192)
                            lngLastRecTime = BitConverter.ToInt64(bytTemp, pintAddr + DEF_HOF_FCAMINF_P4 + DEF_HOF_JPGSET - 192 + 96)
                        End If
                    Else
                        lngFirstRecTime = BitConverter.ToInt64(bytTemp, pintAddr + DEF_HOF_JPGSET)
                        lngLastRecTime = BitConverter.ToInt64(bytTemp, pintAddr + DEF_HOF_JPGSET + 96)
                    End If
                    bytTemp = Nothing
                    ' Walks back from intEndNo. A file whose last time reads 0 is replaced by the
                    ' previous file number stored at DEF_HOF_PREVNO, until a file with a nonzero
                    ' time is found. Read errors pass on through the rethrowing Catch below.
                    Do
                        pintAddr = BitConverter.ToInt32(bytFileManage, 16 + 24 * .intEndNo)
                        bytTemp = IO.File.ReadAllBytes(Sys.strRootDir & Int(.intEndNo / 100) & "\" & Int(.intEndNo Mod 100) & DEF_SDFILE_EXTENSION)
                        If (mintModel = 4) Then
                            If (Sys.intEventState = 7) Then
                                lngLastRecTime = BitConverter.ToInt64(bytTemp, pintAddr + 512 + &H108 - 192)
                                pinti = BitConverter.ToInt16(bytTemp, pintAddr + DEF_HOF_PREVNO)
                            Else
                                lngLastRecTime = BitConverter.ToInt64(bytTemp, pintAddr + DEF_HOF_FCAMINF_P4 + &H108 - 192)
                                pinti = BitConverter.ToInt16(bytTemp, pintAddr + DEF_HOF_PREVNO)
                            End If
                        Else
                            lngLastRecTime = BitConverter.ToInt64(bytTemp, pintAddr + &H108)
                            pinti = BitConverter.ToInt16(bytTemp, pintAddr + DEF_HOF_PREVNO)
                        End If

                        bytTemp = Nothing
                        If Not lngLastRecTime = 0 Then 'intEndNo使用可能な一ファイルが見つかりタイムスタンプが取得できた場合抜ける
                            Exit Do 'ループを抜ける

                        Else 'intEndNo使用不可なファイルと判断しintEndNoを一つずらす(前のファイルに移動させる)
                            .intEndNo = pinti 'pintiは、ワード  前ファイルNo
                        End If
                    Loop

                    ' States 0 and 6 keep the last time itself; other states use the span, so a
                    ' first time of 1000 and a last time of 61000 give 60000.
                    If (Sys.intEventState = 0 Or Sys.intEventState = 6) Then
                        .lngDevTime = lngLastRecTime
                    Else
                        .lngDevTime = lngLastRecTime - lngFirstRecTime '差を求める 
                    End If
                    Sys.structEncTime(pintCamNo, pintcnt).lngDevTim = .lngDevTime
                    Call PrSubGetTrackTime(pintcnt)
                    If pintCamNo = 0 Then
                        ' Set only for camera 0: a nonzero first time sets the flag to 1,
                        ' otherwise 0.
                        If (Not lngFirstRecTime = 0) Then 'オーバーライトあり
                            .intOverWrite = 1
                        Else 'オーバーライトなし
                            .intOverWrite = 0
                        End If
                    End If
                End If
            Catch ex As Exception
                Throw
            End Try
            bytTemp = Nothing
        End With
    End Sub

    '''<summary>
    '''pintCnt番目のタイトルのトラック時間を計算する
    '''</summary>
    '''<param name="pintCnt">
    '''タイトル番号
    '''</param>
    '''<remarks></remarks>
    Private Sub PrSubGetTrackTime(ByVal pintCnt As Integer)
        Dim pintTrackState As Boolean
        pintTrackState = False
        Dim lngTotalTrack As Double
        Dim pint As Integer
        Dim pInt2 As Integer

        Dim intCount_Track As Integer
        ' Reset on each call; for states other than 0 and 6, this one-element array is the only
        ' result.
        ReDim Sys.intMkCompTrack(0)

        'Appの改造によりトラック機能にてイベント・SWタイトルは化ける事は無くなった
        If (Sys.intEventState = 0) Or (Sys.intEventState = 6) Then
            ' DbDurat gets one entry per group plus a trailing 0. Each entry is the summed RecTime
            ' of that group divided by 1000.
            ReDim DbDurat(0)
            DbDurat(0) = 0

            With Sys
                '今あるAll使用可能なファイル数ごとに処理を行う
                For pint = 0 To .structAllUseFile.GetLength(1) - 1 Step DEF_CNT_FILE_CONNECT

                    ' Each pass of the enclosing loop covers one group of columns in row pintCnt.
                    ' The sum restarts here, and the inner loop stops at the last column.
                    lngTotalTrack = 0
                    '同時処理するファイルのループ
                    For pInt2 = 0 To DEF_CNT_FILE_CONNECT - 1
                        'AVIのファイル数限界だったらプログレスバーだけ加算して終わり(AVI最後は処理始まらないため)
                        If pint + pInt2 > .structAllUseFile.GetLength(1) - 1 Then
                            Exit For
                        End If

                        'ファイル途中で途切れた時タイトル終了(プロテクトがないまたは、ファイル０になったらVB6からの移行に伴いビットレート計算をスキップ)
                        If .structAllUseFile(pintCnt, pint + pInt2).FileNo = 0 And .structAllUseFile(pintCnt, pint + pInt2).RecTime = 0 Then
                            intCount_Track = (pint + pInt2) \ DEF_CNT_FILE_CONNECT
                            If (pint + pInt2) Mod DEF_CNT_FILE_CONNECT <> 0 Then
                                intCount_Track = intCount_Track + 1
                            End If
                            ReDim Sys.intMkCompTrack(intCount_Track - 1)
                            pintTrackState = True
                            Exit For
                        Else
                            lngTotalTrack = lngTotalTrack + .structAllUseFile(pintCnt, pint + pInt2).RecTime
                        End If
                    Next pInt2

                    ' pint is a multiple of the group size, so the division is exact. The slot is
                    ' the 0 appended by the previous group, so each group writes its sum and
                    ' appends a new 0. Example: sums of 8000 and 4000 give 8, 4, 0.
                    If DbDurat(CInt(pint / DEF_CNT_FILE_CONNECT)) = 0 Then
                        DbDurat(CInt(pint / DEF_CNT_FILE_CONNECT)) = lngTotalTrack / 1000
                        ReDim Preserve DbDurat(CInt(pint / DEF_CNT_FILE_CONNECT) + 1)
                        DbDurat(CInt(pint / DEF_CNT_FILE_CONNECT) + 1) = 0
                    End If

                    '途中でプロテクト無しは抜ける((VB6からの移行に伴いプロテクトをなくした)
                    If pintTrackState = True Then Exit For

                Next pint

                'All使用可能なファイル数の最後が、使用可能かチェックしてプロテクト無しNGやRec時間0はNG
                '今あるAll使用可能なファイル数のプロテクトチェック最後のOKがあれば５で割った値をバッファオーバーしているので＋１する
                If Not .structAllUseFile(pintCnt, .structAllUseFile.GetLength(1) - 1).FileNo = 0 And _
                    Not .structAllUseFile(pintCnt, .structAllUseFile.GetLength(1) - 1).RecTime = 0 Then
                    ' When the last column holds a file number and a time, the count is recomputed
                    ' from all columns, rounded up, and replaces any earlier size: 20 columns in
                    ' groups of 8 give 3.
                    intCount_Track = Sys.structAllUseFile.GetLength(1) \ DEF_CNT_FILE_CONNECT
                    If Sys.structAllUseFile.GetLength(1) Mod DEF_CNT_FILE_CONNECT <> 0 Then
                        intCount_Track = intCount_Track + 1
                    End If
                    ReDim Sys.intMkCompTrack(intCount_Track - 1)
                End If

            End With
        End If
    End Sub

End Module
