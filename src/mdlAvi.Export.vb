' Joins consecutive AVI segment files for one camera number into a single AVI, and turns the
' matching fixed-size record files into subtitle text and KML GPS tracks. It also gives per-record
' readers for time, speed, G-sensor and input flags. PuSubMkAvi_Export reads each segment in turn.
' PrFncSetHeader_Export merges the segment's 512-byte header into bytAvi, and
' PrSubSetMovidx_Export appends its index chunk to bytIdx1; then the header, the movie data and
' the index are written out. intAvi_Next_Offset and intIdx_Next_Offset are shared running offsets,
' so they must be reset before the first segment and advanced in file order. PuSubMkAvi_Export2
' calls PuFncMkAviKmlData once per record file, carrying the timestamp forward, and then
' PrSubMkGmapKML wraps the collected coordinates into a finished KML.
Option Strict Off
Option Explicit On

Partial Module mdlAvi


    ''' <summary>
    ''' Segments are read from Sys.MkAvi.strSavePath as &lt;first 14 title characters&gt;_&lt;0 or
    ''' 1&gt;_&lt;n&gt;.avi, starting at n = pintStart. The output goes to pstrSavePath with an F_
    ''' prefix for camera 0 and R_ otherwise. Reading stops when n reaches pintEnd, when the next
    ''' segment is missing, or after the ninth pass of the loop.
    ''' </summary>
    Public Sub PuSubMkAvi_Export(ByVal pstrSavePath As String, ByVal pstrSaveFName As String, ByVal pintStart As Integer, ByVal pintEnd As Integer, ByVal pintCamNo As Integer)

        Dim sa As Integer
        Dim strSaveAvi As String
        Dim i As Integer
        Dim strSaveFName2 As String
        Dim fs As System.IO.FileStream
        Dim src() As Byte
        Dim bytTemp() As Byte

        ' Movie data starts right after the 512-byte header, and no index bytes are collected yet.
        ' PrSubSetMovidx_Export reads and advances both values, so they must be reset before every
        ' export.
        intAvi_Next_Offset = 512
        intIdx_Next_Offset = 0

        With Sys
            ' Substring throws if the title is shorter than 14 characters.
            strSaveFName2 = .MkAvi.strSavePath & Sys.strAllTitle(.MkAvi.intArrayNo).Substring(0, 14)
            If pintCamNo = 0 Then
                strSaveAvi = strSaveFName2 & "_" & 0 & "_" & pintStart.ToString & ".avi"
            Else
                strSaveAvi = strSaveFName2 & "_" & 1 & "_" & pintStart.ToString & ".avi"
            End If
        End With

        ' Header buffer; the first segment fills it, and later segments only update fields in it.
        ReDim bytAvi(512 - 1)

        sa = 0
        i = 0
        Do
            '新しいバイト配列を作成し、パラメータをセット
            bytTemp = Nothing
            ' Each segment is read whole into memory, and a missing file throws here, before the
            ' output file is opened.
            bytTemp = System.IO.File.ReadAllBytes(strSaveAvi)
            If i = 0 Then
                ' The first segment's header is copied as is and becomes the base for all later
                ' merges.
                System.Buffer.BlockCopy(bytTemp, 0, bytAvi, 0, 512)
            Else
                PrFncSetHeader_Export(bytTemp, bytAvi)
            End If
            'DEF_AVI_EXHEADER_SIZE　avi生成の準備終了

            '動画をコピーし、ヘッダをセット
            PrSubSetMovidx_Export(bytTemp, bytAvi, bytIdx1)

            ' The check comes after the merge, so the segment numbered pintEnd is still included.
            If pintStart + i >= pintEnd Then Exit Do

            '次のファイル選択
            With Sys
                If pintCamNo = 0 Then
                    strSaveAvi = strSaveFName2 & "_" & 0 & "_" & (pintStart + sa + 1).ToString & ".avi"
                Else
                    strSaveAvi = strSaveFName2 & "_" & 1 & "_" & (pintStart + sa + 1).ToString & ".avi"
                End If

                ' A gap in the numbering ends the run; only the segments merged so far are
                ' written.
                If Exists(strSaveAvi) = False Then Exit Do

            End With

            ' sa counts the segments merged after the first one. It rises with i, and the write
            ' loop below uses it to re-read the same files.
            sa += 1

            i += 1
        Loop While i <= 8

        bytTemp = Nothing
        ' Offset 504 holds the data length plus 4, the same rule PrSubSetMovidx_Export reads back.
        ' Example: segments with 1000 and 2000 data bytes leave intAvi_Next_Offset at 3512, so
        ' 3004 is stored.
        MI2BArr(intAvi_Next_Offset - 508, bytAvi, 504)
        ' Offset 4 receives the total output length minus 8, as RIFF stores it. Header plus data
        ' end at intAvi_Next_Offset, and the index bytes follow.
        MI2BArr(intAvi_Next_Offset + intIdx_Next_Offset - 8, bytAvi, 4)

        Dim strSaveAvix As String

        If pintCamNo = 0 Then
            strSaveAvix = pstrSavePath & "F_" & Sys.strAllTitle(Sys.MkAvi.intArrayNo) & "_" & pstrSaveFName
        Else
            strSaveAvix = pstrSavePath & "R_" & Sys.strAllTitle(Sys.MkAvi.intArrayNo) & "_" & pstrSaveFName
        End If

        ' The stream below opens in Append mode, so an old file must be removed first. Otherwise
        ' the new content would land after the old content.
        If Exists(strSaveAvix) = True Then
            My.Computer.FileSystem.DeleteFile(strSaveAvix)
        End If

        fs = New System.IO.FileStream(strSaveAvix, _
                                            System.IO.FileMode.Append, _
                                            System.IO.FileAccess.Write)
        Try
        ' The merged header is written first, matching the offsets computed during the merge.
        fs.Write(bytAvi, 0, 512)

        For i = 0 To sa

            bytTemp = Nothing
            If pintCamNo = 0 Then
                strSaveAvi = strSaveFName2 & "_" & 0 & "_" & (pintStart + i).ToString & ".avi"
            Else
                strSaveAvi = strSaveFName2 & "_" & 1 & "_" & (pintStart + i).ToString & ".avi"
            End If
            bytTemp = System.IO.File.ReadAllBytes(strSaveAvi)
            ' Only each segment's movie data after its own 512-byte header is copied. Its own
            ' header and index chunk are skipped, because the merged versions are written
            ' separately.
            fs.Write(bytTemp, 512, BitConverter.ToInt32(bytTemp, 504) - 4)

        Next

        ' bytIdx1 was allocated at DEF_AVI_EXIDX1_SIZE bytes. Trimming it to intIdx_Next_Offset
        ' keeps the unused tail out of the file.
        ReDim src(intIdx_Next_Offset - 1)
        System.Buffer.BlockCopy(bytIdx1, 0, src, 0, intIdx_Next_Offset)
        bytIdx1 = src
        src = Nothing

        fs.Write(bytIdx1, 0, bytIdx1.Length)
        Finally
            ' The stream is closed even when re-reading a segment throws part-way through.
            fs.Close()
        End Try

        bytTemp = Nothing
        bytIdx1 = Nothing
        bytAvi = Nothing
        bytTemp = Nothing
        bytIdx1 = Nothing
        bytAvi = Nothing

    End Sub

    ''' <summary>
    ''' Merges one later segment's header pArr into the accumulated header pAvi. The Int32 at offset
    ''' 48 is summed, and the sum is also written at DEF_AVH_ALLFRC2; for example, 300 and 250 give
    ''' 550. The values at 36 and 60 keep the larger of the two, and a new maximum at 60 is copied
    ''' to 144 too. The result is set to 1 on completion.
    ''' </summary>
    Private Function PrFncSetHeader_Export(ByVal pArr() As Byte, ByRef pAvi() As Byte) As Integer

        PrFncSetHeader_Export = -1

        Dim i1 As Integer
        Dim i2 As Integer
        i1 = BitConverter.ToInt32(pArr, 48)
        i2 = BitConverter.ToInt32(pAvi, 48)
        MI2BArr(i1 + i2, pAvi, 48)

        MI2BArr(i1 + i2, pAvi, DEF_AVH_ALLFRC2)

        i1 = BitConverter.ToInt32(pArr, 36)
        i2 = BitConverter.ToInt32(pAvi, 36)
        If i1 > i2 Then MI2BArr(i1, pAvi, 36)

        i1 = BitConverter.ToInt32(pArr, 60)
        i2 = BitConverter.ToInt32(pAvi, 60)
        If i1 > i2 Then
            MI2BArr(i1, pAvi, 60)
            MI2BArr(i1, pAvi, 144)
        End If

        PrFncSetHeader_Export = 1

    End Function

    ''' <summary>
    ''' Appends one segment's index chunk to pIdx and advances both running offsets. The size at 504
    ''' minus 4 gives the data length i1. The chunk therefore starts at 512 + i1, with its payload
    ''' size at +4 after an 8-byte header.
    ''' </summary>
    Private Sub PrSubSetMovidx_Export(ByVal pArr() As Byte, ByRef pAvi() As Byte, ByRef pIdx() As Byte)

        ' Allocated once per export; PuSubMkAvi_Export clears bytIdx1 when it finishes, so the
        ' next export starts fresh.
        If bytIdx1 Is Nothing = True Then ReDim bytIdx1(DEF_AVI_EXIDX1_SIZE - 1)

        Dim i1 As Integer
        Dim i2 As Integer
        Dim i3 As Integer
        Dim i4 As Integer
        Dim i5 As Integer

        i1 = BitConverter.ToInt32(pArr, 504) - 4
        ' Rejects a data length that is negative or that leaves no room inside the file for the
        ' 8-byte chunk header, so the reads below stay in bounds.
        If i1 < 0 OrElse i1 > pArr.Length - 512 - 8 Then Throw New System.IO.InvalidDataException()
        i5 = i1 + 512

        i2 = BitConverter.ToInt32(pArr, i5 + 4)
        ' The payload must fit in the file and, with its header, in the space left in the index
        ' buffer. InvalidDataException aborts the export before any output is opened.
        If i2 < 0 OrElse i2 > pArr.Length - i5 - 8 OrElse i2 + 8 > pIdx.Length - intIdx_Next_Offset Then Throw New System.IO.InvalidDataException()

        i4 = i5 + i2 + 8

        ' For the first segment the chunk is copied with its 8-byte header, so the merged index
        ' begins with that header.
        If intIdx_Next_Offset = 0 Then
            System.Buffer.BlockCopy(pArr, i5, pIdx, intIdx_Next_Offset, i2 + 8)
            intIdx_Next_Offset = i2 + 8
        Else
            ' For later segments only the 16-byte entries after the header are copied, appended at
            ' the current end of the index.
            System.Buffer.BlockCopy(pArr, i5 + 8, pIdx, intIdx_Next_Offset, i2 + 8 - 8)

            ' In each entry, byte 8 holds a position relative to its own segment's data. Adding
            ' the data already merged (intAvi_Next_Offset - 512) makes it point into the joined
            ' data; for example, with 1000 bytes before it, 4 becomes 1004. i2 is expected to be a
            ' multiple of 16, and CInt rounds otherwise.
            For i3 = 0 To CInt(i2 / 16) - 1

                i4 = BitConverter.ToInt32(bytIdx1, intIdx_Next_Offset + 8 + (16 * i3)) + intAvi_Next_Offset - 512
                MI2BArr(i4, bytIdx1, intIdx_Next_Offset + 8 + (16 * i3))

            Next

            intIdx_Next_Offset = intIdx_Next_Offset + i2
            ' Refreshes the chunk header's size at buffer offset 4: all collected bytes minus the
            ' 8-byte header.
            MI2BArr(intIdx_Next_Offset - 8, bytIdx1, 4)
        End If

        ' This must come after the rebasing above, which needs the offset before this segment's
        ' data is counted.
        intAvi_Next_Offset = intAvi_Next_Offset + i1

    End Sub
    ''' <summary>
    ''' GetAttr raises an error for a missing path, and On Error then jumps to L0 with the result
    ''' still False. A directory also gives False.
    ''' </summary>
    Private Function Exists(ByVal strPathName As String) As Boolean

        On Error GoTo L0

        Exists = False

        If (GetAttr(strPathName) And vbDirectory) <> vbDirectory Then
            Exists = True
        End If
L0:
    End Function
    ''' <summary>
    ''' Wraps the coordinate lines already in pstrPath: the gmap_kml resource text goes in front and
    ''' the closing tags at the end, and the file is rewritten as Shift_JIS. Nothing happens if the
    ''' file is absent, and running it twice on one file would wrap it twice.
    ''' </summary>
    Private Sub PrSubMkGmapKML(ByVal pstrPath As String)

        Dim sjisEnc As System.Text.Encoding = _
          System.Text.Encoding.GetEncoding("shift_jis")

        Dim Data As String = My.Resources.gmap_kml

        If System.IO.File.Exists(pstrPath) = True Then

            Data = Data & System.IO.File.ReadAllText(pstrPath)
            Data = Data & "</coordinates>" & vbCrLf & "</LineString>" & vbCrLf _
                                   & "</Placemark>" & vbCrLf & "</Document>" & vbCrLf & "</kml>"
            System.IO.File.WriteAllText(pstrPath, Data, sjisEnc)

            Data = Nothing
            sjisEnc = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Converts one record file into subtitle text and coordinate lines. Records are mintArea104
    ''' bytes long, one record is sampled every DEF_OUT_FRAMERATE records, and each sample becomes a
    ''' one-second entry. pTime is the starting second and the return value is the second reached,
    ''' so successive calls continue the timeline. pNo = 0 overwrites the outputs; any other value
    ''' appends.
    ''' </summary>
    Public Function PuFncMkAviKmlData(ByVal pPath As String, ByVal pSavePath1 As String, ByVal pSavePath2 As String, ByVal pSavePath3 As String, ByVal pTime As Integer, ByVal pNo As Integer) As Integer

        Dim sjisEnc As System.Text.Encoding = _
          System.Text.Encoding.GetEncoding("shift_jis")
        Dim bytData() As Byte

        bytData = System.IO.File.ReadAllBytes(pPath)

        Dim fsize As Integer

        fsize = bytData.Length

        Dim maxfrms As Integer
        With Sys
            maxfrms = CInt(fsize / mintArea104 / DEF_OUT_FRAMERATE)
        End With

        Dim rp As Integer

        Dim iTimeStamp As Integer

        iTimeStamp = pTime

        'タイムスタンプ先頭
        Dim ss1 As String
        Dim ss2 As String
        Dim ss03 As String

        '時
        ss1 = (iTimeStamp \ 3600).ToString("00")

        '分
        ss2 = ((iTimeStamp Mod 3600) \ 60).ToString("00")

        '秒
        ss03 = (iTimeStamp Mod 60).ToString("00.000")

        Dim SSTime As String

        SSTime = ss1 & ":" & ss2 & ":" & ss03

        Dim RevData As String
        Dim ACSenD As String
        Dim RevData2 As String
        Dim ACSenX As String
        Dim ACSenY As String
        Dim ACSenZ As String
        Dim GpsLatitude As String
        Dim GpsLongitude As String

        RevData = Nothing

        Dim BTGps As String
        BTGps = Nothing

        Dim j As Integer
        j = 0
        rp = 0
        Do

            ' Fix truncates the product, so a fractional rate still lands on a whole record. With
            ' a rate of 29.97, j = 2 gives record 59.
            rp = mintArea104 * Fix(DEF_OUT_FRAMERATE * j)

            ' Stops as soon as the sampled record would not fit completely in the data.
            If rp > fsize - mintArea104 Then Exit Do

            'recordtimeをチェックする
            If bytData(rp + DEF_JCM_RECTIM - 2) = 2 Then
                'year
                RevData2 = BitConverter.ToInt16(bytData, rp + DEF_JCM_RECTIM).ToString("0000") & "/" & _
                                bytData(rp + DEF_JCM_RECTIM + 2).ToString("00") & "/" & _
                                bytData(rp + DEF_JCM_RECTIM + 3).ToString("00") & "  " & _
                                bytData(rp + DEF_JCM_RECTIM + 4).ToString("00") & ":" & _
                                bytData(rp + DEF_JCM_RECTIM + 5).ToString("00") & ":" & _
                                bytData(rp + DEF_JCM_RECTIM + 6).ToString("00")
            Else
                RevData2 = "----/--/--/ --:--:--"
            End If

            ' The flag byte is checked first; the speed itself is the Int16 two bytes further on.
            If bytData(rp + DEF_JCM_DSPSPD) >= 1 Then
                ACSenD = "Speed: " & String.Format(" {0, 4} km/h ", (BitConverter.ToInt16(bytData, rp + DEF_JCM_DSPSPD + 2).ToString("###0")))
            Else
                ACSenD = "Speed:  --- km/h"
            End If

            'counterとsettingをチェックする
            Dim offset As Integer

            offset = 0
            ' In event states 6 and 7 the acceleration fields are read 60 bytes further into the
            ' record. PuFncGetGsenX, Y, Z and C use the same rule.
            If Sys.intEventState = 6 Or Sys.intEventState = 7 Then offset = 60

            ' The raw value is in hundredths of G. The '+' is added by hand because the format
            ' only prints a sign for negatives: -123 gives X: -1.23 G, and 45 gives X: +0.45 G.
            If BitConverter.ToInt16(bytData, rp + DEF_JCM_ACSENX + offset) < 0 Then
                ACSenX = "X: " & CSng(BitConverter.ToInt16(bytData, rp + DEF_JCM_ACSENX + offset) / 100).ToString("#0.00") & " G"
            Else
                ACSenX = "X: +" & CSng(BitConverter.ToInt16(bytData, rp + DEF_JCM_ACSENX + offset) / 100).ToString("#0.00") & " G"
            End If

            If BitConverter.ToInt16(bytData, rp + DEF_JCM_ACSENY + offset) < 0 Then
                ACSenY = "Y: " & CSng(BitConverter.ToInt16(bytData, rp + DEF_JCM_ACSENY + offset) / 100).ToString("#0.00") & " G"
            Else
                ACSenY = "Y: +" & CSng(BitConverter.ToInt16(bytData, rp + DEF_JCM_ACSENY + offset) / 100).ToString("#0.00") & " G"
            End If

            If BitConverter.ToInt16(bytData, rp + DEF_JCM_ACSENZ + offset) < 0 Then
                ACSenZ = "Z: " & CSng(BitConverter.ToInt16(bytData, rp + DEF_JCM_ACSENZ + offset) / 100).ToString("#0.00") & " G"
            Else
                ACSenZ = "Z: +" & CSng(BitConverter.ToInt16(bytData, rp + DEF_JCM_ACSENZ + offset) / 100).ToString("#0.00") & " G"
            End If

            'タイムスタンプ先頭
            Dim SSTime1 As String
            SSTime1 = SSTime

            ' The entry number is the second after incrementing, so numbering starts at pTime + 1.
            ' Each entry spans one second, from SSTime1 to SSTime.
            iTimeStamp += 1

            '時
            ss1 = (iTimeStamp \ 3600).ToString("00")

            '分
            ss2 = ((iTimeStamp Mod 3600) \ 60).ToString("00")

            '秒
            ss03 = (iTimeStamp Mod 60).ToString("00.000")

            SSTime = ss1 & ":" & ss2 & ":" & ss03

            RevData = RevData & iTimeStamp.ToString & vbCrLf & SSTime1 & " --> " & SSTime & vbCrLf _
                                & RevData2 & vbCrLf & ACSenD & vbCrLf & ACSenX & "  " & ACSenY & "  " & ACSenZ & vbCrLf & vbCrLf

            ' A flag of 1 means a GPS fix. Lines are written longitude first, as KML coordinates
            ' expect, with a fixed altitude of 10.
            If bytData(rp + DEF_JCM_GPSIDO - 4) = 1 Then

                GpsLatitude = PrFncConvGpsData(CSng(BitConverter.ToInt32(bytData, rp + DEF_JCM_GPSIDO) / 100).ToString("#00.00"), BitConverter.ToInt32(bytData, rp + DEF_JCM_GPSIDO + 4).ToString("0000"))
                GpsLongitude = PrFncConvGpsData(CSng(BitConverter.ToInt32(bytData, rp + DEF_JCM_GPSKEI) / 100).ToString("000.00"), BitConverter.ToInt32(bytData, rp + DEF_JCM_GPSKEI + 4).ToString("0000"))

                BTGps = BTGps & GpsLongitude & "," & GpsLatitude & ",10" & vbCrLf

            End If

            j += 1

            ' Lets queued UI messages run between samples while a large file is processed.
            My.Application.DoEvents()

        Loop

        ' kmlファイルの保存
        If pNo = 0 Then
            System.IO.File.WriteAllText(pSavePath1, RevData, sjisEnc)
            System.IO.File.WriteAllText(pSavePath2, BTGps, sjisEnc)
            ' Comparing a string with Nothing treats Nothing as empty, so a Nothing or empty third
            ' path skips the extra copy.
            If pSavePath3 <> Nothing Then System.IO.File.WriteAllText(pSavePath3, RevData, sjisEnc)
        Else
            System.IO.File.AppendAllText(pSavePath1, RevData, sjisEnc)
            System.IO.File.AppendAllText(pSavePath2, BTGps, sjisEnc)
            If pSavePath3 <> Nothing Then System.IO.File.AppendAllText(pSavePath3, RevData, sjisEnc)
        End If

        'テンポラリファイルの解放
        bytData = Nothing
        bytData = Nothing

        RevData = Nothing
        RevData2 = Nothing
        SSTime = Nothing

        BTGps = Nothing

        PuFncMkAviKmlData = iTimeStamp

    End Function
    ''' <summary>
    ''' Collects only coordinate lines from an in-memory record array, using the same sampling as
    ''' PuFncMkAviKmlData. pNo 0 overwrites, 1 appends, and any other value writes a finished KML
    ''' built on the gmap_kml template. Returns the number of samples taken before a record would
    ''' run past the array.
    ''' </summary>
    Public Function PuFncMkAviKmlData2(ByVal pbytData() As Byte, ByVal pSavePath2 As String, ByVal pNo As Integer) As Integer

        Dim sjisEnc As System.Text.Encoding = _
          System.Text.Encoding.GetEncoding("shift_jis")

        Dim sGmapKml As String = My.Resources.gmap_kml
        Dim iFLen As Integer
        Dim rp As Integer

        Dim GpsLatitude As String
        Dim GpsLongitude As String
        Dim BTGps As String

        GpsLatitude = Nothing
        GpsLongitude = Nothing
        BTGps = Nothing

        iFLen = pbytData.Length
        Dim iFCnt As Integer
        iFCnt = 0
        rp = 0
        Do

            rp = mintArea104 * Fix(DEF_OUT_FRAMERATE * iFCnt)

            If rp > iFLen - mintArea104 Then Exit Do

            If pbytData(rp + DEF_JCM_GPSIDO - 4) = 1 Then

                GpsLatitude = PrFncConvGpsData(CSng(BitConverter.ToInt32(pbytData, rp + DEF_JCM_GPSIDO) / 100).ToString("#00.00"), BitConverter.ToInt32(pbytData, rp + DEF_JCM_GPSIDO + 4).ToString("0000"))
                GpsLongitude = PrFncConvGpsData(CSng(BitConverter.ToInt32(pbytData, rp + DEF_JCM_GPSKEI) / 100).ToString("000.00"), BitConverter.ToInt32(pbytData, rp + DEF_JCM_GPSKEI + 4).ToString("0000"))

                BTGps = BTGps & GpsLongitude & "," & GpsLatitude & ",10" & vbCrLf

            End If

            iFCnt += 1

            My.Application.DoEvents()

        Loop

        If pNo = 0 Then
            System.IO.File.WriteAllText(pSavePath2, BTGps, sjisEnc)
        ElseIf pNo = 1 Then
            System.IO.File.AppendAllText(pSavePath2, BTGps, sjisEnc)
        Else
            'kmlファイル結合
            sGmapKml = sGmapKml & BTGps & "</coordinates>" & vbCrLf & "</LineString>" & vbCrLf _
                                   & "</Placemark>" & vbCrLf & "</Document>" & vbCrLf & "</kml>"

            ' kmlファイルの保存
            System.IO.File.WriteAllText(pSavePath2, sGmapKml, sjisEnc)

            'テンポラリファイルの解放
            sGmapKml = Nothing
            BTGps = Nothing
            sjisEnc = Nothing

        End If

        PuFncMkAviKmlData2 = iFCnt

    End Function

    ''' <summary>
    ''' Builds subtitle and KML outputs for the same segment range as the AVI export. Record files
    ''' are always read under the _0_ name. The front .srt gets the text, and the rear .srt gets an
    ''' identical copy only when the camera mode is nonzero. The .kml collects bare coordinate lines
    ''' and is wrapped once at the end.
    ''' </summary>
    Public Sub PuSubMkAvi_Export2(ByVal pstrSavePath As String, ByVal pstrSaveFName As String, ByVal pstrSaveFName2 As String, ByVal pintStart As Integer, ByVal pintEnd As Integer)
        Dim strSDFileName1 As String

        Dim strSaveFile1 As String
        Dim strSaveKmlFile As String
        Dim strSaveFile2 As String

        Dim iTimeStamp As Integer
        Dim sa As Integer
        Dim i As Integer

        With Sys
            strSDFileName1 = .MkAvi.strSavePath & .strAllTitle(.MkAvi.intArrayNo).Substring(0, 14) & "_0_" & pintStart.ToString & DEF_SDFILE_EXTENSION

            strSaveFile1 = pstrSavePath & "F_" & .strAllTitle(Sys.MkAvi.intArrayNo).Substring(0, 14) & "_" & pstrSaveFName & ".srt"
            strSaveKmlFile = pstrSavePath & .strAllTitle(Sys.MkAvi.intArrayNo).Substring(0, 14) & "_" & pstrSaveFName2 & ".kml"

            strSaveFile2 = pstrSavePath & "R_" & .strAllTitle(Sys.MkAvi.intArrayNo).Substring(0, 14) & "_" & pstrSaveFName & ".srt"
            ' A Nothing path makes PuFncMkAviKmlData skip the rear output.
            If Sys.intCameraMode(Sys.MkAvi.intArrayNo) = 0 Then strSaveFile2 = Nothing

        End With

        sa = 0
        iTimeStamp = 0
        i = 0
        Do

            ' i doubles as pNo, so the first call (i = 0) overwrites and later calls append. The
            ' returned second feeds the next file.
            iTimeStamp = PuFncMkAviKmlData(strSDFileName1, strSaveFile1, strSaveKmlFile, strSaveFile2, iTimeStamp, i)

            ' Same stopping rules as PuSubMkAvi_Export: end number reached, next file missing, or
            ' nine passes.
            If pintStart + i >= pintEnd Then Exit Do

            '次のファイル選択
            With Sys.MkAvi
                strSDFileName1 = .strSavePath & Sys.strAllTitle(.intArrayNo).Substring(0, 14) & "_0_" & (pintStart + sa + 1).ToString & DEF_SDFILE_EXTENSION

                If Exists(strSDFileName1) = False Then Exit Do
                sa += 1

            End With

            i += 1
        Loop While i <= 8

        ' Must run after all segments; wrapping earlier would leave later coordinates outside the
        ' closing tags.
        PrSubMkGmapKML(strSaveKmlFile)

        strSDFileName1 = Nothing
        strSaveFile1 = Nothing
        strSaveKmlFile = Nothing
    End Sub

    ''' <summary>
    ''' Reads the pintFileNo-th little-endian UInt16 from the start of bytData and multiplies it by
    ''' 512. Example: the bytes 03 00 give 1536.
    ''' </summary>
    Private Function PrFncGetAviBaseDataOffset(ByVal bytData() As Byte, ByVal pintFileNo As Integer) As Integer

        PrFncGetAviBaseDataOffset = BitConverter.ToUInt16(bytData, pintFileNo * 2) * 512

    End Function

    Public Function PuFncGetTime(ByVal pbytData() As Byte, ByVal pintStart As Integer) As String
        Dim strData As String

        ' Same decoding as the loop in PuFncMkAviKmlData: flag 2, then an Int16 year and five
        ' single bytes.
        If pbytData(pintStart + DEF_JCM_RECTIM - 2) = 2 Then
            'year
            strData = BitConverter.ToInt16(pbytData, pintStart + DEF_JCM_RECTIM).ToString("0000") & "/" & _
                            pbytData(pintStart + DEF_JCM_RECTIM + 2).ToString("00") & "/" & _
                            pbytData(pintStart + DEF_JCM_RECTIM + 3).ToString("00") & "  " & _
                            pbytData(pintStart + DEF_JCM_RECTIM + 4).ToString("00") & ":" & _
                            pbytData(pintStart + DEF_JCM_RECTIM + 5).ToString("00") & ":" & _
                            pbytData(pintStart + DEF_JCM_RECTIM + 6).ToString("00")
        Else
            strData = "----/--/--/ --:--:--"
        End If

        PuFncGetTime = strData

    End Function
    Public Function PuFncGetGps(ByVal pbytData() As Byte, ByVal pintStart As Integer) As String
        Dim strData As String

        ' The same GPS flag byte the KML builders test; 1 selects the first status text.
        If pbytData(pintStart + DEF_JCM_GPSIDO - 4) = 1 Then
            strData = "測位中"
        Else
            strData = "未測位"
        End If
        PuFncGetGps = strData

    End Function
    Public Function PuFncGetSpeed(ByVal pbytData() As Byte, ByVal pintStart As Integer) As String
        Dim strData As String

        If pbytData(pintStart + DEF_JCM_DSPSPD) >= 1 Then
            ' Right-aligned in four characters with a space on each side: 60 becomes "   60 ".
            strData = String.Format(" {0, 4} ", (BitConverter.ToInt16(pbytData, pintStart + DEF_JCM_DSPSPD + 2).ToString("###0")))
        Else
            strData = " --- "
        End If

        PuFncGetSpeed = strData

    End Function
    ''' <summary>
    ''' Returns the label text, and through pintVal the raw signed value in hundredths of G for
    ''' callers that need the number.
    ''' </summary>
    Public Function PuFncGetGsenX(ByVal pbytData() As Byte, ByVal pintStart As Integer, ByRef pintVal As Integer) As String
        Dim strData As String

        Dim offset As Integer

        offset = 0
        If Sys.intEventState = 6 Or Sys.intEventState = 7 Then offset = 60

        pintVal = BitConverter.ToInt16(pbytData, pintStart + DEF_JCM_ACSENX + offset)
        If pintVal < 0 Then
            strData = "前後(X): " & CSng(BitConverter.ToInt16(pbytData, pintStart + DEF_JCM_ACSENX + offset) / 100).ToString("#0.00") & " G"
        Else
            strData = "前後(X): +" & CSng(BitConverter.ToInt16(pbytData, pintStart + DEF_JCM_ACSENX + offset) / 100).ToString("#0.00") & " G"
        End If

        PuFncGetGsenX = strData

    End Function
    ''' <summary>
    ''' Same layout as PuFncGetGsenX, using the Y field.
    ''' </summary>
    Public Function PuFncGetGsenY(ByVal pbytData() As Byte, ByVal pintStart As Integer, ByRef pintVal As Integer) As String
        Dim strData As String

        Dim offset As Integer

        offset = 0
        If Sys.intEventState = 6 Or Sys.intEventState = 7 Then offset = 60

        pintVal = BitConverter.ToInt16(pbytData, pintStart + DEF_JCM_ACSENY + offset)
        If pintVal < 0 Then
            strData = "左右(Y): " & CSng(BitConverter.ToInt16(pbytData, pintStart + DEF_JCM_ACSENY + offset) / 100).ToString("#0.00") & " G"
        Else
            strData = "左右(Y): +" & CSng(BitConverter.ToInt16(pbytData, pintStart + DEF_JCM_ACSENY + offset) / 100).ToString("#0.00") & " G"
        End If

        PuFncGetGsenY = strData

    End Function
    ''' <summary>
    ''' Same layout as PuFncGetGsenX, using the Z field.
    ''' </summary>
    Public Function PuFncGetGsenZ(ByVal pbytData() As Byte, ByVal pintStart As Integer, ByRef pintVal As Integer) As String
        Dim strData As String

        Dim offset As Integer

        offset = 0
        If Sys.intEventState = 6 Or Sys.intEventState = 7 Then offset = 60

        pintVal = BitConverter.ToInt16(pbytData, pintStart + DEF_JCM_ACSENZ + offset)
        If pintVal < 0 Then
            strData = "上下(Z): " & CSng(BitConverter.ToInt16(pbytData, pintStart + DEF_JCM_ACSENZ + offset) / 100).ToString("#0.00") & " G"
        Else
            strData = "上下(Z): +" & CSng(BitConverter.ToInt16(pbytData, pintStart + DEF_JCM_ACSENZ + offset) / 100).ToString("#0.00") & " G"
        End If

        PuFncGetGsenZ = strData

    End Function
    Public Function PuFncGetGsenC(ByVal pbytData() As Byte, ByVal pintStart As Integer, ByRef pintVal As Integer) As String
        Dim strData As String

        Dim offset As Integer

        offset = 0
        If Sys.intEventState = 6 Or Sys.intEventState = 7 Then offset = 60

        ' Reads the Int32 two bytes after the Z field and takes its square root, so the stored
        ' value is treated as a squared magnitude. Under Option Strict Off, pintVal gets the root
        ' rounded to an Integer. Example: 2500 gives 50 and +0.50 G.
        pintVal = Math.Sqrt(BitConverter.ToInt32(pbytData, pintStart + DEF_JCM_ACSENZ + 2 + offset))
        strData = "合成(C): +" & CSng(Math.Sqrt(BitConverter.ToInt32(pbytData, pintStart + DEF_JCM_ACSENZ + 2 + offset)) / 100).ToString("#0.00") & " G"

        PuFncGetGsenC = strData


    End Function
    Public Function PuFncGetBrk(ByVal pbytData() As Byte, ByVal pintStart As Integer) As Integer

        Dim val As Integer
        val = 0

        Dim bytetemp As Byte
        bytetemp = &H40

        ' Flag bits in byte 33 differ by model: model 4 uses &H10 for this, other models use
        ' &H40.
        If mintModel = 4 Then bytetemp = &H10
        ' Returns 1 when the chosen bit is set, otherwise 0.
        If (pbytData(pintStart + DEF_JCM_EXTINP + 1) And bytetemp) = bytetemp Then val = 1

        PuFncGetBrk = val

    End Function
    Public Function PuFncGetRev(ByVal pbytData() As Byte, ByVal pintStart As Integer) As Integer

        Dim val As Integer
        val = 0

        ' Only model 4 can return 1; every other model gives 0.
        If mintModel = 4 Then
            ' と 0x20
            If (pbytData(pintStart + DEF_JCM_EXTINP + 1) And &H20) = &H20 Then val = 1
        End If

        PuFncGetRev = val

    End Function
    Public Function PuFncGetExtIn(ByVal pbytData() As Byte, ByVal pintStart As Integer) As Integer

        Dim val As Integer
        val = 0

        ' Model 4 only; this tests the top bit of the byte seven past DEF_JCM_EXTINP.
        If mintModel = 4 Then
            'で 0x80
            If (pbytData(pintStart + DEF_JCM_EXTINP + 7) And &H80) = &H80 Then val = 1
        End If

        PuFncGetExtIn = val

    End Function
    ''' <summary>
    ''' For model 4, returns 1 or 2 when byte 167 is 4 and byte 174 is 0; it is 2 when byte 172 is
    ''' also nonzero. All other cases give 0. These offsets count from pintStart, not from
    ''' DEF_JCM_EXTINP.
    ''' </summary>
    Public Function PuFncGetDSMIn(ByVal pbytData() As Byte, ByVal pintStart As Integer) As Integer

        Dim val As Integer
        val = 0

        If mintModel = 4 Then
            'で[179] = 0x04かつstart[186] = 0なら
            If pbytData(pintStart + 167) = 4 And pbytData(pintStart + 174) = 0 Then
                'そのあと、ならば[184] != 0なら 2
                If pbytData(pintStart + 172) <> 0 Then
                    val = 2
                Else
                    'それ以外は1
                    val = 1
                End If
            Else
                'そのあとは0
                val = 0
            End If
        End If

        PuFncGetDSMIn = val

    End Function
    Public Function PuFncGetWinkL(ByVal pbytData() As Byte, ByVal pintStart As Integer) As Integer

        Dim val As Integer
        val = 0

        Dim bytetemp As Byte
        bytetemp = &H20

        ' Bit &H20 is used normally and &H8 on model 4, in the same byte as PuFncGetBrk.
        If mintModel = 4 Then bytetemp = &H8
        If (pbytData(pintStart + DEF_JCM_EXTINP + 1) And bytetemp) = bytetemp Then val = 1

        PuFncGetWinkL = val

    End Function
    Public Function PuFncGetWinkR(ByVal pbytData() As Byte, ByVal pintStart As Integer) As Integer

        Dim val As Integer
        val = 0

        Dim bytetemp As Byte
        bytetemp = &H10

        ' Bit &H10 is used normally and &H4 on model 4.
        If mintModel = 4 Then bytetemp = &H4

        If (pbytData(pintStart + DEF_JCM_EXTINP + 1) And bytetemp) = bytetemp Then val = 1

        PuFncGetWinkR = val

    End Function
    Public Function PuFncGetInCam(ByVal pbytData() As Byte, ByVal pintStart As Integer) As Integer

        Dim val As Integer
        val = 0

        ' Only model 4 can return 1, when the byte at DEF_HOF_OPCAMERAVERSION is 1 and the byte at
        ' DEF_HOF_OPCAMERASIZE is 0.
        If mintModel = 4 Then

            'で[C0] = 0x01かつstart[C1=193] = 0なら
            If pbytData(pintStart + DEF_HOF_OPCAMERAVERSION) = 1 And pbytData(pintStart + DEF_HOF_OPCAMERASIZE) = 0 Then
                val = 1
            Else
                val = 0
            End If
        End If

        PuFncGetInCam = val

    End Function
    Public Function PuFncGetEncTime(ByVal pbytData() As Byte, ByVal pintStart As Integer) As String

        Dim strData As String

        ' The Int32 is divided by 1000 and shown with three decimals after a leading space: 12345
        ' gives " 12.345".
        strData = " " & (BitConverter.ToInt32(pbytData, pintStart + DEF_JCM_ENCTIM) / 1000).ToString("###0.000")

        PuFncGetEncTime = strData

    End Function
    Public Function PuFncGetStartNo(ByVal pintmmSec As Integer) As Integer

        ' Byte offset of the record for a time in milliseconds, plus two more records. With a rate
        ' of 30, 1500 ms gives Fix(45) + 2 = 47, so the offset is 47 * mintArea104.
        PuFncGetStartNo = mintArea104 * (Fix(DEF_OUT_FRAMERATE * (pintmmSec / 1000)) + 2)

    End Function
End Module
