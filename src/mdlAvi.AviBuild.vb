' Builds one video file (and, for two-camera events, a second one) from a chain of source block
' files, then a KML file from the collected output data. PuSubMkAvi reads blocks one at a time,
' starting at Sys.MkAvi.intNextNo. Each block must pass a checksum, number and key check before
' its header and frame index are merged into the module-level buffers bytAvi, bytIdx1, bytIdx2,
' bytAviHead2 and bytOutPut. After the loop, the module-level offset counters decide where each
' trailing section goes: the index, the second-camera header, the output data, the thumbnail JPEG
' and a 512-byte sub-header. The block failure path sets Sys.intErrorNo = 1 and ErrorNum and
' returns before anything is written.
Imports System.Runtime.InteropServices
Imports System.Text

Partial Module mdlAvi

#Region "定数定義"

#Region "ファイルオフセット"

#End Region


#End Region

#Region "変数の宣言"

#End Region
    ''' <summary>
    ''' pintCnt selects the event row used in Sys.strAllTitle, Sys.intEventProtect,
    ''' Sys.intCameraMode and Sys.intEventMode. pintCamNo is passed to the first-stream header
    ''' setup, while the second stream always uses 1.
    ''' </summary>
    Public Sub PuSubMkAvi(ByVal pintCnt As Integer, ByVal pintCamNo As Integer)
        Dim bytJpgFile() As Byte
        Dim pstrSrcFile As String
        Dim pstrDstFile As String
        Dim HofHeaderSize As Integer
        Dim pintFileCount As Integer
        Dim pstrTmp As String
        Dim lngJpgBufTop As Integer

        Dim pintEndfg As Integer

        pintEndfg = 0
        ' Frame data is placed after the first 512 bytes of bytAvi. The other counters start at
        ' zero because the final layout is computed purely by adding them.
        intAvi_Next_Offset = 512
        intIdx_Next_Offset = 0
        intIdx2_Next_Offset = 0
        intOutPut_Next_Offset = 0
        intThumbnail_Next_Offset = 0
        ' A build stopped by the block error leaves its buffers; they are dropped here.
        Erase bytAvi, bytIdx1, bytIdx2, bytOutPut, bytAviHead2
        Trace.WriteLine("★★★StartNo = " & Sys.MkAvi.intNextNo)

        With Sys
            ' Block numbers map to a folder and a file: the folder is the number divided by 100
            ' and the file is the remainder. For example, block 1234 gives "12\34" plus the
            ' extension.
            pstrSrcFile = .strRootDir & Int(Sys.MkAvi.intNextNo / 100) & "\" & Int(Sys.MkAvi.intNextNo Mod 100) & DEF_SDFILE_EXTENSION

            pstrDstFile = .MkAvi.strSavePath & .strAllTitle(pintCnt).Substring(0, 14) & "_" & pintCamNo & DEF_SDFILE_EXTENSION

        End With
        'ファイルポインタ初期化
        Dim pBytDat() As Byte
        HofHeaderSize = 0
        Dim pintCntFile As Integer
        ' Without an offset table, DEF_CNT_FILE_CONNECT blocks are read. Otherwise the count is
        ' the index of the 65535 sentinel in this row, which PrFncSetHeader also takes as the
        ' number of blocks to size bytAvi. The loop stops at the event's end block (intEndNo).
        If Sys.structOfsAdr Is Nothing Then
            pintFileCount = DEF_CNT_FILE_CONNECT - 1
        Else
            ' If no 65535 appears in the row, the For loop leaves pintCntFile at the row length,
            ' so that becomes the count. For a row {3, 5, 65535, ...} the count is 2, and the
            ' block loop below runs for 0, 1 and 2 unless an end condition stops it first.
            For pintCntFile = 0 To Sys.intEventProtect.GetLength(1) - 1
                If Sys.intEventProtect(pintCnt, pintCntFile) = 65535 Then Exit For
            Next
            pintFileCount = pintCntFile
        End If
        ' Reset before the loop so a new build never inherits the frame total of a previous one.
        Sys.MkAvi.intFrameCount = 0
        For pintCntFile = 0 To pintFileCount
            ' Cleared so a failed read cannot leave the previous block's bytes in place.
            pBytDat = Nothing
            Try
                ' A missing or unreadable block stops the build with the block error.
                pBytDat = System.IO.File.ReadAllBytes(pstrSrcFile)
            Catch ex As Exception
                Sys.intErrorNo = 1
                ErrorNum = Sys.MkAvi.intNextNo
                Exit Sub
            End Try

            Dim lngFileTop As Integer
            ' bytFileManage holds a 24-byte record per block number, and the Int32 at +16 is where
            ' that block's header starts. For example, block 10 reads the value at 24*10+16 = 256.
            lngFileTop = BitConverter.ToInt32(bytFileManage, 24 * Sys.MkAvi.intNextNo + 16)
            ' The header is 1024 bytes for model 4 and 512 bytes otherwise. The value PrFncAddSum
            ' computes over the header minus its last four bytes must equal the UInt32 stored in
            ' those four bytes.
            If mintModel = 4 Then
                If PrFncAddSum(pBytDat, lngFileTop, lngFileTop + 1024 - 4) <> BitConverter.ToUInt32(pBytDat, lngFileTop + 1024 - 4) Then
                    Sys.intErrorNo = 1
                    ErrorNum = Sys.MkAvi.intNextNo
                    Exit Sub
                End If
            Else
                If PrFncAddSum(pBytDat, lngFileTop, lngFileTop + 512 - 4) <> BitConverter.ToUInt32(pBytDat, lngFileTop + 512 - 4) Then
                    Sys.intErrorNo = 1
                    ErrorNum = Sys.MkAvi.intNextNo
                    Exit Sub
                End If
            End If
            ' The block number recorded at header offset 24 must equal the number requested, and
            ' the key at offset 36 must equal Sys.uintSavPassKey2. Either mismatch fails the build
            ' like a read error.
            If Sys.MkAvi.intNextNo <> BitConverter.ToInt16(pBytDat, lngFileTop + 24) Then
                Sys.intErrorNo = 1
                ErrorNum = Sys.MkAvi.intNextNo
                Exit Sub
            End If
            If Sys.uintSavPassKey2 <> BitConverter.ToUInt32(pBytDat, lngFileTop + 36) Then
                Sys.intErrorNo = 1
                ErrorNum = Sys.MkAvi.intNextNo
                Exit Sub
            End If
            ' Event state 7 uses a fixed 192-byte header area; other states use DEF_HOF_FCAMADR.
            ' The first frame's Int32 is read 12 bytes past that point.
            If Sys.intEventState = 7 Then
                HofHeaderSize = lngFileTop + 192
            Else
                HofHeaderSize = lngFileTop + DEF_HOF_FCAMADR
            End If
            Call PrFncSetHeader(pBytDat, bytAvi, pintCamNo, lngFileTop, pintFileCount)
            lngJpgBufTop = HofHeaderSize + 12
            ' A non-zero camera mode means a second stream, whose header is built separately in
            ' bytAviHead2.
            If Sys.intCameraMode(pintCnt) <> 0 Then
                Call PrFncSetHeader(pBytDat, bytAviHead2, 1, lngFileTop, pintFileCount)
            End If


            ' A zero first value means the block holds no frames. Marking it as the end block
            ' makes the check below stop the loop without indexing anything.
            If BitConverter.ToInt32(pBytDat, lngJpgBufTop) = 0 Then
                Sys.MkAvi.intEndNo = Sys.MkAvi.intNextNo
            Else
                ' Without an offset table, model 4 parking states 6 and 7 use the parking indexer
                ' and everything else uses PrSubSetMovidx. With an offset table, the single- or
                ' two-camera trigger indexer is chosen by camera mode.
                If Sys.structOfsAdr Is Nothing Then
                    If mintModel = 4 Then
                        If Sys.intEventState = 7 Or Sys.intEventState = 6 Then
                            Call PrSubSetMovidx_Parking(pBytDat, bytAvi, bytIdx1, Sys.intCameraMode(pintCnt), lngFileTop)
                        Else
                            Call PrSubSetMovidx(pBytDat, bytAvi, bytIdx1, Sys.intCameraMode(pintCnt), lngFileTop)
                        End If
                    Else
                        Call PrSubSetMovidx(pBytDat, bytAvi, bytIdx1, Sys.intCameraMode(pintCnt), lngFileTop)
                    End If
                Else

                    If Sys.intCameraMode(pintCnt) = 0 Then
                        Call PrSubSetMovidx_Trg_1Cam(pBytDat, pintCnt, pintCamNo, lngFileTop)
                    Else
                        Call PrSubSetMovidx_Trg_2Cam(pBytDat, pintCnt, pintCamNo, lngFileTop)
                    End If
                End If
            End If

            ' Reaching the end block stops the loop after its frames have been indexed. pintEndfg
            ' later marks the sub-header.
            If Sys.MkAvi.intEndNo = Sys.MkAvi.intNextNo Then
                pintEndfg = 1
                Exit For
            End If

            With Sys.MkAvi
                Dim Ptr As Integer
                Ptr = lngFileTop
                ' The next block number is the Int16 at header offset 28. &HFFFFS is -1 as a
                ' Short, which ends the chain, so bytes FF FF stop the loop.
                If BitConverter.ToInt16(pBytDat, Ptr + 28) = &HFFFFS Then
                    pintEndfg = 1
                    Exit For
                Else
                    .intNextNo = BitConverter.ToInt16(pBytDat, Ptr + 28)
                End If
                pstrSrcFile = Sys.strRootDir & Int(.intNextNo / 100) & "\" & Int(.intNextNo Mod 100) & DEF_SDFILE_EXTENSION

            End With
            Trace.WriteLine("★★★intNextNo = " & Sys.MkAvi.intNextNo)
        Next
        ' Headers are finalised once, after all blocks are merged, so they can reflect every frame
        ' collected.
        Call PrFncSetHeader_Trg_AllFrame(bytAvi, bytIdx1, pintCnt)
        If Sys.intCameraMode(pintCnt) <> 0 Then
            Call PrFncSetHeader_Trg_AllFrame(bytAviHead2, bytIdx2, pintCnt)
        End If
        If Not Sys.structEncTime Is Nothing Then
            Sys.MkAvi.lngDevTime = Sys.structEncTime(0, Sys.MkAvi.intArrayNo).lngDevTim
        End If
        Erase pBytDat
        'idx書込み
        Buffer.BlockCopy(bytIdx1, 0, bytAvi, intAvi_Next_Offset, intIdx_Next_Offset)
        Erase bytIdx1
        If Not bytIdx2 Is Nothing Then
            ' Positions 504 and 4 of the second header are set from the combined offsets before it
            ' is copied in, so the copy carries the final values.
            Call MI2BArr(intAvi_Next_Offset + intIdx_Next_Offset - 508, bytAviHead2, 504)
            Call MI2BArr(intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset - 8, bytAviHead2, 4)

            Buffer.BlockCopy(bytIdx2, 0, bytAvi, intAvi_Next_Offset + intIdx_Next_Offset, intIdx2_Next_Offset)
            Dim pbytJunk() As Byte
            ReDim pbytJunk(7)
            pbytJunk = PrFncSetData_JUNK(512)
            Buffer.BlockCopy(pbytJunk, 0, bytAvi, intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset, 8)
            Buffer.BlockCopy(bytAviHead2, 0, bytAvi, intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset + 8, 512)
            Erase bytAviHead2
        Else
            ' Without a second stream, the 8+512 bytes are still skipped in every position below,
            ' so section offsets are computed the same way in both cases.
            intIdx2_Next_Offset = 0
        End If
        Dim pbytJunk2() As Byte
        ReDim pbytJunk2(7)
        pbytJunk2 = PrFncSetData_JUNK(intOutPut_Next_Offset)
        Buffer.BlockCopy(pbytJunk2, 0, bytAvi, intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset + 8 + 512, 8)

        Buffer.BlockCopy(bytOutPut, 0, bytAvi, intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset + 8 + 512 + 8, intOutPut_Next_Offset)

        ' The thumbnail folder follows the event state. Unlisted states fall back to the same
        ' folder as state 0.
        Select Case Sys.intEventState
            Case 0
                bytJpgFile = System.IO.File.ReadAllBytes(Sys.strTempDir & "ApTemp\Al\" & Sys.strAllTitle(pintCnt) & ".jpg")
            Case 1
                bytJpgFile = System.IO.File.ReadAllBytes(Sys.strTempDir & "ApTemp\Sw\" & Sys.strAllTitle(pintCnt) & ".jpg")
            Case 2
                bytJpgFile = System.IO.File.ReadAllBytes(Sys.strTempDir & "ApTemp\Ev\" & Sys.strAllTitle(pintCnt) & ".jpg")
            Case 3

                bytJpgFile = System.IO.File.ReadAllBytes(Sys.strTempDir & "ApTemp\Sp\" & Sys.strAllTitle(pintCnt) & ".jpg")
            Case 6

                bytJpgFile = System.IO.File.ReadAllBytes(Sys.strTempDir & "ApTemp\Pa\" & Sys.strAllTitle(pintCnt) & ".jpg")
            Case 7

                bytJpgFile = System.IO.File.ReadAllBytes(Sys.strTempDir & "ApTemp\Pe\" & Sys.strAllTitle(pintCnt) & ".jpg")

            Case Else
                bytJpgFile = System.IO.File.ReadAllBytes(Sys.strTempDir & "ApTemp\Al\" & Sys.strAllTitle(pintCnt) & ".jpg")

        End Select

        intThumbnail_Next_Offset = bytJpgFile.Length

        Dim pbytJunk3() As Byte
        ReDim pbytJunk3(7)
        pbytJunk3 = PrFncSetData_JUNK(intThumbnail_Next_Offset)
        Buffer.BlockCopy(pbytJunk3, 0, bytAvi, intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset + 8 + 512 + 8 + intOutPut_Next_Offset, 8)
        Buffer.BlockCopy(bytJpgFile, 0, bytAvi, intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset + 8 + 512 + 8 + intOutPut_Next_Offset + 8, intThumbnail_Next_Offset)

        Dim pbytJunk4() As Byte
        ReDim pbytJunk4(7)

        pbytJunk4 = PrFncSetData_JUNK(512)
        Buffer.BlockCopy(pbytJunk4, 0, bytAvi, intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset + 8 + 512 + 8 + intOutPut_Next_Offset + 8 + intThumbnail_Next_Offset, 8)

        Dim DatSubHed(511) As Byte
        Dim pBytMojitoro() As Byte

        ' The title's first 14 characters are parsed as one four-digit and five two-digit numbers.
        ' Only the low two bytes of the first are kept, little-endian; for example, "1234" gives
        ' bytes D2 04. These use intArrayNo, not pintCnt.
        pBytMojitoro = BitConverter.GetBytes(CInt(Sys.strAllTitle(Sys.MkAvi.intArrayNo).Substring(0, 4)))
        Buffer.BlockCopy(pBytMojitoro, 0, DatSubHed, 0, 2)
        DatSubHed(2) = CByte(Sys.strAllTitle(Sys.MkAvi.intArrayNo).Substring(4, 2))
        DatSubHed(3) = CByte(Sys.strAllTitle(Sys.MkAvi.intArrayNo).Substring(6, 2))
        DatSubHed(4) = CByte(Sys.strAllTitle(Sys.MkAvi.intArrayNo).Substring(8, 2))
        DatSubHed(5) = CByte(Sys.strAllTitle(Sys.MkAvi.intArrayNo).Substring(10, 2))
        DatSubHed(6) = CByte(Sys.strAllTitle(Sys.MkAvi.intArrayNo).Substring(12, 2))

        ' Byte 7 comes from the event mode when an offset table exists. Otherwise it is 0, or 7
        ' for event state 6.
        If Sys.structOfsAdr Is Nothing Then
            DatSubHed(7) = 0
            If Sys.intEventState = 6 Then
                DatSubHed(7) = 7
            End If
        Else
            DatSubHed(7) = CByte(Sys.intEventMode(pintCnt))
        End If
        pBytMojitoro = BitConverter.GetBytes(Sys.MkAvi.intSaveNo)
        Buffer.BlockCopy(pBytMojitoro, 0, DatSubHed, 8, 2)
        ' Bytes 10-11 stay zero when the loop ran through its full count without reaching an end
        ' block.
        If pintEndfg = 1 Then
            DatSubHed(10) = &HFF
            DatSubHed(11) = &HFF
        End If

        DatSubHed(12) = 0
        ' Byte 12 flags the second stream. Bytes 16-23 give the offset of its JUNK header and its
        ' 512-byte size.
        If intIdx2_Next_Offset <> 0 Then
            DatSubHed(12) = 1
            pBytMojitoro = BitConverter.GetBytes(intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset)
            Buffer.BlockCopy(pBytMojitoro, 0, DatSubHed, 16, 4)
            pBytMojitoro = BitConverter.GetBytes(512)
            Buffer.BlockCopy(pBytMojitoro, 0, DatSubHed, 20, 4)
        End If

        ' Bytes 24-31 locate the output section: the offset of its JUNK header and its length
        ' including those 8 bytes.
        pBytMojitoro = BitConverter.GetBytes(intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset + 8 + 512)
        Buffer.BlockCopy(pBytMojitoro, 0, DatSubHed, 24, 4)
        pBytMojitoro = BitConverter.GetBytes(8 + intOutPut_Next_Offset)
        Buffer.BlockCopy(pBytMojitoro, 0, DatSubHed, 28, 4)

        Call PrFncMkSubData(DatSubHed, 32)

        ' Bytes 96-103 locate the thumbnail in the same way, offset and length including the
        ' 8-byte JUNK header.
        pBytMojitoro = BitConverter.GetBytes(intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset + 8 + 512 + 8 + intOutPut_Next_Offset)
        Buffer.BlockCopy(pBytMojitoro, 0, DatSubHed, 96, 4)
        pBytMojitoro = BitConverter.GetBytes(8 + intThumbnail_Next_Offset)
        Buffer.BlockCopy(pBytMojitoro, 0, DatSubHed, 100, 4)

        If Sys.strSdCardName <> vbNullString Then

            Dim SdNo() As Byte
            ' The SD card name is stored as UTF-16 starting at byte 104.
            SdNo = System.Text.Encoding.Unicode.GetBytes(Sys.strSdCardName)
            Buffer.BlockCopy(SdNo, 0, DatSubHed, 104, SdNo.Length)
        End If

        With Sys.MkAvi

            ' The last four bytes of the sub-header are a fixed pattern that depends on the model.
            If mintModel = 4 Then
                DatSubHed(508) = &H12
                DatSubHed(509) = &H90
                DatSubHed(510) = &H78
                DatSubHed(511) = &H56
            Else
                DatSubHed(508) = &H78
                DatSubHed(509) = &H56
                DatSubHed(510) = &H34
                DatSubHed(511) = &H12
            End If

        End With

        Buffer.BlockCopy(DatSubHed, 0, bytAvi, intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset + 8 + 512 + 8 + intOutPut_Next_Offset + 8 + intThumbnail_Next_Offset + 8, 512)
        Try
            ' T is the total laid-out length. Below 52428799 bytes the buffer is cut to exactly T;
            ' otherwise it is cut only if it is longer than T+1. An allocation failure shows a
            ' memory warning and End terminates the application.
            If 52428799 > (intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset + 8 + 512 + 8 + intOutPut_Next_Offset + 8 + intThumbnail_Next_Offset + 8 + 512) Then
                Dim CutJPG() As Byte
                ReDim CutJPG(intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset + 8 + 512 + 8 + intOutPut_Next_Offset + 8 + intThumbnail_Next_Offset + 8 + 512 - 1)
                Buffer.BlockCopy(bytAvi, 0, CutJPG, 0, intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset + 8 + 512 + 8 + intOutPut_Next_Offset + 8 + intThumbnail_Next_Offset + 8 + 512)
                bytAvi = CutJPG
                Erase CutJPG
                Erase CutJPG

            ElseIf bytAvi.GetLength(0) - 1 > intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset + 8 + 512 + 8 + intOutPut_Next_Offset + 8 + intThumbnail_Next_Offset + 8 + 512 Then
                Dim CutJPG(intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset + 8 + 512 + 8 + intOutPut_Next_Offset + 8 + intThumbnail_Next_Offset + 8 + 512 - 1) As Byte
                Buffer.BlockCopy(bytAvi, 0, CutJPG, 0, intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset + 8 + 512 + 8 + intOutPut_Next_Offset + 8 + intThumbnail_Next_Offset + 8 + 512)
                bytAvi = CutJPG
                Erase CutJPG
                Erase CutJPG
            End If
        Catch ex As Exception
            MessageBox.Show("メモリ不足のため、このアプリケーションを実行できません。" + vbCrLf + "他のアプリケーションを終了して空きメモリ容量を増やしてから、再実行してください。", "空きメモリが不足しています", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End

        End Try

        ' These use the final offsets. For example, with intAvi_Next_Offset = 10512 the value
        ' given for position 504 is 10004.
        Call MI2BArr(intAvi_Next_Offset - 508, bytAvi, 504)
        Call MI2BArr(intAvi_Next_Offset + intIdx_Next_Offset - 8, bytAvi, 4)


        With Sys.MkAvi
            pstrTmp = .strSavePath & Sys.strAllTitle(pintCnt).Substring(0, 14)
            ' The first camera's file is named "_0_" plus the save number; the second stream later
            ' uses "_1_".
            pstrDstFile = pstrTmp & "_" & 0 & "_" & .intSaveNo

            Dim bytTemp() As Byte
            bytTemp = CType(bytAvi.Clone, Byte())

            ' For model 4 state 7 the copy is enlarged to 4n+1 bytes, since ReDim gives the upper
            ' bound, not the length.
            If mintModel = 4 And Sys.intEventState = 7 Then
                ReDim Preserve bytTemp(bytTemp.Length * 4)
            End If
            Dim pLngCutSt As Integer
            ' The Integer returned here is used as the position where output, thumbnail and
            ' sub-header are rewritten in bytTemp. Their offsets in DatSubHed are therefore
            ' recomputed from pLngCutSt below.
            pLngCutSt = blnFnFileCleanOutput(bytAvi, bytTemp)
            ReDim pbytJunk3(7)
            pbytJunk3 = PrFncSetData_JUNK(intOutPut_Next_Offset)
            Buffer.BlockCopy(pbytJunk3, 0, bytTemp, pLngCutSt, 8)
            Buffer.BlockCopy(bytOutPut, 0, bytTemp, pLngCutSt + 8, intOutPut_Next_Offset)

            'bytAviの終わりにJpgデータを結合
            intThumbnail_Next_Offset = bytJpgFile.Length

            ReDim pbytJunk3(7)
            pbytJunk3 = PrFncSetData_JUNK(intThumbnail_Next_Offset)
            Buffer.BlockCopy(pbytJunk3, 0, bytTemp, pLngCutSt + 8 + intOutPut_Next_Offset, 8)
            Buffer.BlockCopy(bytJpgFile, 0, bytTemp, pLngCutSt + 8 + intOutPut_Next_Offset + 8, intThumbnail_Next_Offset)
            ReDim pbytJunk4(7)
            pbytJunk4 = PrFncSetData_JUNK(512)
            Buffer.BlockCopy(pbytJunk4, 0, bytTemp, pLngCutSt + 8 + intOutPut_Next_Offset + 8 + intThumbnail_Next_Offset, 8)
            ' サブデータを追記
            ' OP数差し替え用
            pBytMojitoro = BitConverter.GetBytes(pLngCutSt)
            Buffer.BlockCopy(pBytMojitoro, 0, DatSubHed, 24, 4)
            pBytMojitoro = BitConverter.GetBytes(8 + intOutPut_Next_Offset)
            Buffer.BlockCopy(pBytMojitoro, 0, DatSubHed, 28, 4)
            ' Th数差し替え用
            pBytMojitoro = BitConverter.GetBytes(pLngCutSt + 8 + intOutPut_Next_Offset)
            Buffer.BlockCopy(pBytMojitoro, 0, DatSubHed, 96, 4)
            pBytMojitoro = BitConverter.GetBytes(8 + intThumbnail_Next_Offset)
            Buffer.BlockCopy(pBytMojitoro, 0, DatSubHed, 100, 4)
            ' The sub-header goes after output, thumbnail and their three JUNK headers. The array
            ' is then cut to end exactly at its last byte.
            Buffer.BlockCopy(DatSubHed, 0, bytTemp, pLngCutSt + 8 + intThumbnail_Next_Offset + 8 + intOutPut_Next_Offset + 8, 512)
            ReDim Preserve bytTemp(pLngCutSt + 8 + intThumbnail_Next_Offset + 8 + intOutPut_Next_Offset + 8 + 512 - 1)

            System.IO.File.WriteAllBytes(pstrDstFile & ".avi", bytTemp)

            If Not bytIdx2 Is Nothing Then
                Call PrSubOverWrite_Junk(bytAvi, intAvi_Next_Offset)

                ' The second stream's 512-byte header is copied over the start of bytAvi, so the
                ' cleaned copy below has that header at the start.
                Buffer.BlockCopy(bytAvi, intAvi_Next_Offset + intIdx_Next_Offset + intIdx2_Next_Offset + 8, bytAvi, 0, 512)
                Dim bytTemp2() As Byte
                bytTemp2 = CType(bytAvi.Clone, Byte())
                If mintModel = 4 And Sys.intEventState = 7 Then
                    ReDim Preserve bytTemp2(bytTemp2.Length * 4)

                End If
                Dim pLngCutSt2 As Integer
                pLngCutSt2 = blnFnFileCleanOutput(bytAvi, bytTemp2)
                ReDim pbytJunk3(7)
                pbytJunk3 = PrFncSetData_JUNK(512)
                Buffer.BlockCopy(pbytJunk3, 0, bytTemp2, pLngCutSt2, 8)
                Buffer.BlockCopy(DatSubHed, 0, bytTemp2, pLngCutSt2 + 8, 512)
                ReDim Preserve bytTemp2(pLngCutSt2 + 8 + 512 - 1)
                ' The byte five from the end is DatSubHed(507), which distinguishes the
                ' second-camera file's sub-header.
                bytTemp2(bytTemp2.Length - 1 - 4) = &HAA
                pstrDstFile = pstrTmp & "_" & 1 & "_" & .intSaveNo
                System.IO.File.WriteAllBytes(pstrDstFile & ".avi", bytTemp2)
                ' The name is restored to the "_0_" file so the KML file shares the first camera's
                ' base name.
                pstrDstFile = pstrTmp & "_" & 0 & "_" & .intSaveNo
            End If
            Threading.Thread.Sleep(1)
            Call PuFncMkAviKmlData2(bytOutPut, pstrDstFile & ".kml", 2)
            Erase bytOutPut
            Erase bytOutPut
            Erase bytIdx2
            Erase bytAvi
            Erase pBytDat
            Erase bytIdx1
            Erase bytIdx2
            Erase bytAvi
            Erase bytAviHead2
            Trace.WriteLine("★★★ " & pstrDstFile & ".avi ★★★ ")
        End With
    End Sub
    ''' <summary>
    ''' Returns the first index whose Sys.intMkCompTrack entry is 0, or -1 when no entry is 0,
    ''' including when the array is empty.
    ''' </summary>
    Private Function PrFncCheckTrackComp() As Integer
        For pintCnt As Integer = 0 To Sys.intMkCompTrack.GetLength(0) - 1
            If Sys.intMkCompTrack(pintCnt) = 0 Then
                PrFncCheckTrackComp = pintCnt
                Exit Function
            End If
        Next
        PrFncCheckTrackComp = -1
    End Function

End Module
