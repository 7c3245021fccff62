' Parses a raw system-data byte array into the shared `Sys` structure's per-chapter tables. There
' are three builders, each selected by the caller for its data layout. `PrSubSetSysData_All` reads
' fixed offsets, `PrSubSetSysData_All_Pr4` reads a record area chosen by `pID`, and
' `PrSubSetSysData_Trg` copies 312-byte chapter blocks directly. The first two walk chapter slots
' from the first-chapter index, keep only play-permitted chapters that contain a flagged file, and
' compact them into consecutive entries before trimming every table to the kept count. They rely
' on small predicates that read 24-byte file entries, and their behaviour depends on the
' module-level `mintModel` and `blnDataDamage`.
Option Strict Off
Option Explicit On

Imports PRO4View.mdlMain
Imports PRO4View.clsCtlOption

Partial Module mdlAvi

    'ブロック定義



    'システムデータ格納変数

    'データ破損フラグ(true=破損　false=非破損)

    'システムデータセット
    Private Sub PrSubSetSysData_All(ByVal pbytData() As Byte)

        Dim i As Integer    'カウンタ
        Dim j As Integer    'カウンタ
        Dim k As Integer    'カウンタ
        Dim l As Integer    'カウンタ

        ' When nonzero, this is the file number after which the file scan wraps; zero means the
        ' chapter's range runs upward without wrapping.
        Dim intChNo As Integer      'コピー元
        ' Chapter slot being read; it starts at the first chapter and wraps from 999 back to 0, so
        ' it can differ from the loop counter i.
        Dim intCpArea As Integer    'コピーエリア開始
        Dim intStart As Integer     'チャプタ開始
        Dim intEnd As Integer       'チャプタ終了
        Dim intEvent As Integer     'チャプタイベント

        ' Number of chapters kept so far and the index of the next entry to fill; skipped slots do
        ' not advance it, so the finished tables are densely packed.
        Dim intLoopNo As Integer    '直接ループ番号
        Dim AllData() As DatFileInfo

        With Sys
            ' Maximum file number, first chapter slot and chapter count are read as little-endian
            ' 16-bit values from the head of the data.
            .intMaxFileNo = BitConverter.ToInt16(pbytData, 4)
            .intFistChapter = BitConverter.ToInt16(pbytData, 20)
            .intCountChapter = BitConverter.ToInt16(pbytData, DEF_AOF_CPCNT)
            .intNoDateTitleCnt = 0

            ' Tables are sized for every chapter slot here and trimmed to the kept count after the
            ' loop; structAllUseFile starts with a single column and only grows.
            ReDim .structFileNo(0 To 1, 0 To .intCountChapter - 1)
            ReDim .structEncTime(0 To 1, 0 To .intCountChapter - 1)
            ReDim .intMkComp(0 To .intCountChapter - 1)
            ReDim .intMkSaveNo(0 To .intCountChapter - 1)
            ReDim .intCameraMode(0 To .intCountChapter - 1)
            ReDim .structAllUseFile(0 To .intCountChapter - 1, 0)

            ReDim .intCheckSave(0 To .intCountChapter - 1)

            'PRO4用(データは必要無し)
            .structOfsAdr = Nothing
            .structIdxAdr = Nothing
            .structJpgSiz = Nothing

            ' The walk starts at the first chapter slot rather than at 0, so chapters are stored
            ' in the order they follow from that slot.
            intCpArea = .intFistChapter
            intLoopNo = 0
            For i = 0 To .intCountChapter - 1

                ' Repaints the main form once per chapter while the background status is nonzero
                ' and the wait picture is shown, keeping the window painted during long parses.
                If mBGW_Status <> 0 Then
                    If Frm_Main.PicWait.Visible = True Then
                        Frm_Main.Refresh()
                    End If
                End If

                ' A chapter is kept only when byte +6 of its 8-byte record is exactly 1; its
                ' camera mode comes from byte +7 of the same record.
                If PrFncChkPlyPmit(pbytData, intCpArea) = 1 Then
                    .intCameraMode(intLoopNo) = PrFncChkCamMode(pbytData, intCpArea)

                    ' Each chapter record holds start file, end file and event value as 16-bit
                    ' values at +0, +2 and +4.
                    intStart = BitConverter.ToInt16(pbytData, DEF_AOF_CPADR + 8 * intCpArea + 0)
                    intEnd = BitConverter.ToInt16(pbytData, DEF_AOF_CPADR + 8 * intCpArea + 2)
                    intEvent = BitConverter.ToInt16(pbytData, DEF_AOF_CPADR + 8 * intCpArea + 4)
                    ' ReDim Preserve may only change the last dimension, so the chapter dimension
                    ' stays at intCountChapter and only the column count grows, here to intEvent
                    ' columns.
                    If intEvent > .structAllUseFile.GetLength(1) Then
                        ReDim Preserve .structAllUseFile(0 To .intCountChapter - 1, 0 To intEvent - 1)
                    End If

                    ' For damaged data, a chapter whose end equals the 16-bit value at offset 6
                    ' takes its end from offset 8 instead; if that value is 65535 the chapter is
                    ' skipped.
                    If (blnDataDamage = True) Then
                        If (intEnd = BitConverter.ToUInt16(pbytData, 6)) Then
                            If (BitConverter.ToUInt16(pbytData, 8) = 65535) Then
                                ' The jump lands on Next_CpArea, which still advances the chapter
                                ' slot but adds no entry.
                                GoTo Next_CpArea
                            Else
                                intEnd = BitConverter.ToUInt16(pbytData, 8)
                            End If
                        End If
                    End If


                    ' A start above the end means the range wraps, for example start 98, end 2 and
                    ' wrap value 99 scan files 98, 99, 0, 1, 2.
                    intChNo = 0
                    If intStart > intEnd Then
                        intChNo = BitConverter.ToInt16(pbytData, 4)
                    ElseIf intStart = intEnd Then
                        ' A single-file chapter whose recording spans less than 1000 is dropped.
                        ' Continue For bypasses the Next_CpArea label, so the slot must be
                        ' advanced here as well.
                        If PrFncRecSetTime(pbytData, intStart) = False Then
                            If intCpArea = 999 Then
                                intCpArea = 0
                            Else
                                intCpArea = intCpArea + 1
                            End If
                            Continue For
                        End If
                    End If

                    ''チャプターの全撮影データを集める
                    AllData = PrfncGetAllUse_Data(pbytData, intStart, intEnd)
                    ' AllData always has at least one element, because PrfncGetAllUse_Data returns
                    ' one default element when no file is flagged.
                    If AllData.Length > .structAllUseFile.GetLength(1) Then
                        ReDim Preserve .structAllUseFile(0 To .intCountChapter - 1, 0 To AllData.Length - 1)
                    End If
                    ' Entries past AllData's length in this chapter's row keep whatever values the
                    ' array already holds.
                    For l = 0 To AllData.Length - 1
                        .structAllUseFile(intLoopNo, l).FileNo = AllData(l).FileNo
                        .structAllUseFile(intLoopNo, l).RecTime = AllData(l).RecTime
                    Next

                    ' Finds the first file in the chapter's range whose all-use flag is set, and
                    ' that file becomes the stored start; both rows 0 and 1 get identical values.
                    j = intStart
                    .structFileNo(0, intLoopNo).intStart = j
                    .structFileNo(1, intLoopNo).intStart = j

                    Do
                        If PrFncChkAllUse(pbytData, j) = 1 Then
                            .structFileNo(0, intLoopNo).intStart = j
                            .structFileNo(0, intLoopNo).intEnd = intEnd
                            .structFileNo(0, intLoopNo).intEvent = intEvent
                            .structFileNo(1, intLoopNo).intStart = j
                            .structFileNo(1, intLoopNo).intEnd = intEnd
                            .structFileNo(1, intLoopNo).intEvent = intEvent

                            ' Encoder times are set to -1 with a zero duration, because this
                            ' layout carries no encoder data; compare PrSubSetSysData_Trg, which
                            ' reads them.
                            .structEncTime(0, intLoopNo).lngStartEnc = -1
                            .structEncTime(0, intLoopNo).lngEndEnc = -1
                            .structEncTime(0, intLoopNo).lngDevTim = 0
                            .structEncTime(1, intLoopNo).lngStartEnc = -1
                            .structEncTime(1, intLoopNo).lngEndEnc = -1
                            .structEncTime(1, intLoopNo).lngDevTim = 0

                            .intMkComp(intLoopNo) = 0
                            .intMkSaveNo(intLoopNo) = 0

                            .intCheckSave(intLoopNo) = 0

                            ' Only here does a chapter count as kept; if the scan reaches intEnd
                            ' without a flagged file, the slot leaves no entry.
                            intLoopNo = intLoopNo + 1
                            Exit Do
                        ElseIf j = intEnd Then
                            Exit Do
                        End If
                        ' The step wraps to 0 after passing intChNo; the scan ends only on
                        ' reaching intEnd.
                        If intChNo = 0 Then
                            j = j + 1
                        ElseIf j < intChNo Then
                            j = j + 1
                        Else
                            j = 0
                        End If
                    Loop
                End If

Next_CpArea:
                ' Chapter slots run 0 to 999 and wrap, so a first chapter near the top continues
                ' from slot 0.
                If intCpArea = 999 Then
                    intCpArea = 0
                Else
                    intCpArea = intCpArea + 1
                End If
            Next i

            'いらないファイルを廃棄
            ReDim Preserve .structFileNo(0 To 1, 0 To intLoopNo - 1)
            ' Along with structFileNo, the per-chapter arrays are cut to the kept count.
            ' structAllUseFile is left at full height because Preserve cannot shrink its first
            ' dimension.
            ReDim Preserve .structEncTime(0 To 1, 0 To intLoopNo - 1)
            ReDim Preserve .intCameraMode(0 To intLoopNo - 1)
            ReDim Preserve .intMkComp(0 To intLoopNo - 1)
            ReDim Preserve .intMkSaveNo(0 To intLoopNo - 1)
            ReDim Preserve .intCheckSave(0 To intLoopNo - 1)

            ' strAllTitle is re-created without Preserve, so any earlier titles are cleared; it is
            ' sized to the kept chapters.
            ReDim .strAllTitle(0 To intLoopNo - 1)
        End With
    End Sub

    'システムデータセット
    Private Sub PrSubSetSysData_All_Pr4(ByVal pbytData() As Byte, ByVal pID As Integer)

        Dim i As Integer    'カウンタ
        Dim j As Integer    'カウンタ
        Dim k As Integer    'カウンタ
        Dim l As Integer    'カウンタ

        Dim intChNo As Integer      'コピー元
        Dim intCpArea As Integer    'コピーエリア開始
        Dim intStart As Integer     'チャプタ開始
        Dim intEnd As Integer       'チャプタ終了
        Dim intEvent As Integer     'チャプタイベント

        Dim intLoopNo As Integer    '直接ループ番号
        Dim AllData() As DatFileInfo

        With Sys
            ' With pID 6 the header is read from the park record area, otherwise from the all
            ' record area; minimum file number, maximum file number and first chapter sit at +4,
            ' +6 and +24.
            If pID = 6 Then
                .intMinFileNo = BitConverter.ToInt16(pbytData, intRecInfoParkStart + 4)
                .intMaxFileNo = BitConverter.ToInt16(pbytData, intRecInfoParkStart + 6)
                .intFistChapter = BitConverter.ToInt16(pbytData, intRecInfoParkStart + 24)
                .intCountChapter = BitConverter.ToInt16(pbytData, intRecInfoParkStart + DEF_HOF_PREVNO)
            Else
                .intMinFileNo = BitConverter.ToInt16(pbytData, intRecInfoAllStart + 4)
                .intMaxFileNo = BitConverter.ToInt16(pbytData, intRecInfoAllStart + 6)
                .intFistChapter = BitConverter.ToInt16(pbytData, intRecInfoAllStart + 24)
                .intCountChapter = BitConverter.ToInt16(pbytData, intRecInfoAllStart + DEF_HOF_PREVNO)
            End If
            .intNoDateTitleCnt = 0

            ReDim .structFileNo(0 To 1, 0 To .intCountChapter - 1)
            ReDim .structEncTime(0 To 1, 0 To .intCountChapter - 1)
            ReDim .intMkComp(0 To .intCountChapter - 1)
            ReDim .intMkSaveNo(0 To .intCountChapter - 1)
            ReDim .intCameraMode(0 To .intCountChapter - 1)
            ReDim .structAllUseFile(0 To .intCountChapter - 1, 0)

            ReDim .intCheckSave(0 To .intCountChapter - 1)

            'PRO4用(データは必要無し)
            .structOfsAdr = Nothing
            .structIdxAdr = Nothing
            .structJpgSiz = Nothing

            ' The walk, skip rules and compaction match PrSubSetSysData_All, but chapter records
            ' here are 16 bytes, starting 368 bytes past the chosen area.
            intCpArea = .intFistChapter
            intLoopNo = 0
            For i = 0 To .intCountChapter - 1

                If mBGW_Status <> 0 Then
                    If Frm_Main.PicWait.Visible = True Then
                        Frm_Main.Refresh()
                    End If
                End If

                If PrFncChkPlyPmit_Pr4(pbytData, intCpArea, pID) = 1 Then
                    .intCameraMode(intLoopNo) = PrFncChkCamMode_Pr4(pbytData, intCpArea, pID)

                    If pID = 6 Then
                        intStart = BitConverter.ToInt16(pbytData, intRecInfoParkStart + 368 + (16 * intCpArea) + 0)
                        intEnd = BitConverter.ToInt16(pbytData, intRecInfoParkStart + 368 + (16 * intCpArea) + 2)
                        intEvent = BitConverter.ToInt16(pbytData, intRecInfoParkStart + 368 + (16 * intCpArea) + 4)
                    Else
                        intStart = BitConverter.ToInt16(pbytData, intRecInfoAllStart + 368 + (16 * intCpArea) + 0)
                        intEnd = BitConverter.ToInt16(pbytData, intRecInfoAllStart + 368 + (16 * intCpArea) + 2)
                        intEvent = BitConverter.ToInt16(pbytData, intRecInfoAllStart + 368 + (16 * intCpArea) + 4)
                    End If
                    If intEvent > .structAllUseFile.GetLength(1) Then
                        ReDim Preserve .structAllUseFile(0 To .intCountChapter - 1, 0 To intEvent - 1)
                    End If

                    ' Same damaged-data rule as the non-Pr4 builder, with the comparison value at
                    ' +8 and the replacement end at +10 of the chosen area.
                    If (blnDataDamage = True) Then
                        If pID = 6 Then
                            If (intEnd = BitConverter.ToUInt16(pbytData, intRecInfoParkStart + 8)) Then
                                If (BitConverter.ToUInt16(pbytData, intRecInfoParkStart + 10) = 65535) Then
                                    GoTo Next_CpArea
                                Else
                                    intEnd = BitConverter.ToUInt16(pbytData, intRecInfoParkStart + 10)
                                End If
                            End If
                        Else
                            If (intEnd = BitConverter.ToUInt16(pbytData, intRecInfoAllStart + 8)) Then
                                If (BitConverter.ToUInt16(pbytData, intRecInfoAllStart + 10) = 65535) Then
                                    GoTo Next_CpArea
                                Else
                                    intEnd = BitConverter.ToUInt16(pbytData, intRecInfoAllStart + 10)
                                End If
                            End If
                        End If
                    End If


                    intChNo = 0
                    If intStart > intEnd Then
                        ' The wrap point comes from absolute offset 6, and after passing it the
                        ' scan restarts at the value at absolute offset 4 instead of 0.
                        intChNo = BitConverter.ToInt16(pbytData, 6)
                    ElseIf intStart = intEnd Then
                        If PrFncRecSetTime(pbytData, intStart) = False Then
                            If intCpArea = 999 Then
                                intCpArea = 0
                            Else
                                intCpArea = intCpArea + 1
                            End If
                            Continue For
                        End If
                    End If

                    ''チャプターの全撮影データを集める
                    AllData = PrfncGetAllUse_Data(pbytData, intStart, intEnd)
                    If AllData.Length > .structAllUseFile.GetLength(1) Then
                        ReDim Preserve .structAllUseFile(0 To .intCountChapter - 1, 0 To AllData.Length - 1)
                    End If
                    For l = 0 To AllData.Length - 1
                        ' File numbers below the minimum are shifted up by it, for example minimum
                        ' 100 and file 3 stores 103, while RecTime is copied unchanged.
                        If Sys.intMinFileNo > AllData(l).FileNo Then
                            .structAllUseFile(intLoopNo, l).FileNo = AllData(l).FileNo + Sys.intMinFileNo
                            .structAllUseFile(intLoopNo, l).RecTime = AllData(l).RecTime
                        Else
                            .structAllUseFile(intLoopNo, l).FileNo = AllData(l).FileNo
                            .structAllUseFile(intLoopNo, l).RecTime = AllData(l).RecTime
                        End If
                    Next

                    j = intStart

                    .structFileNo(0, intLoopNo).intStart = j
                    .structFileNo(1, intLoopNo).intStart = j

                    Do
                        If PrFncChkAllUse(pbytData, j) = 1 Then
                            .structFileNo(0, intLoopNo).intStart = j
                            .structFileNo(0, intLoopNo).intEnd = intEnd
                            .structFileNo(0, intLoopNo).intEvent = intEvent
                            .structFileNo(1, intLoopNo).intStart = j
                            .structFileNo(1, intLoopNo).intEnd = intEnd
                            .structFileNo(1, intLoopNo).intEvent = intEvent

                            .structEncTime(0, intLoopNo).lngStartEnc = -1
                            .structEncTime(0, intLoopNo).lngEndEnc = -1
                            .structEncTime(0, intLoopNo).lngDevTim = 0
                            .structEncTime(1, intLoopNo).lngStartEnc = -1
                            .structEncTime(1, intLoopNo).lngEndEnc = -1
                            .structEncTime(1, intLoopNo).lngDevTim = 0

                            .intMkComp(intLoopNo) = 0
                            .intMkSaveNo(intLoopNo) = 0

                            .intCheckSave(intLoopNo) = 0

                            intLoopNo = intLoopNo + 1
                            Exit Do
                        ElseIf j = intEnd Then
                            Exit Do
                        End If
                        If intChNo = 0 Then
                            j = j + 1
                        ElseIf j < intChNo Then
                            j = j + 1
                        Else
                            ' Unlike the non-Pr4 builder, the wrap restarts at the 16-bit value at
                            ' offset 4 rather than at file 0.
                            j = BitConverter.ToInt16(pbytData, 4)
                        End If
                    Loop
                End If

Next_CpArea:
                If intCpArea = 999 Then
                    intCpArea = 0
                Else
                    intCpArea = intCpArea + 1
                End If

            Next i

            'いらないファイルを廃棄
            ReDim Preserve .structFileNo(0 To 1, 0 To intLoopNo - 1)
            ' Trimming works as in PrSubSetSysData_All; entries beyond intLoopNo are discarded.
            ReDim Preserve .structEncTime(0 To 1, 0 To intLoopNo - 1)
            ReDim Preserve .intCameraMode(0 To intLoopNo - 1)
            ReDim Preserve .intMkComp(0 To intLoopNo - 1)
            ReDim Preserve .intMkSaveNo(0 To intLoopNo - 1)
            ReDim Preserve .intCheckSave(0 To intLoopNo - 1)

            ReDim .strAllTitle(0 To intLoopNo - 1)
        End With
    End Sub

    '再生許可チェック
    Private Function PrFncChkPlyPmit(ByVal pbytData() As Byte, ByVal pintNo As Integer) As Integer

        Dim intPadr As Integer

        ' Chapter records are 8 bytes from DEF_AOF_CPADR; only a byte value of exactly 1 at +6
        ' grants play, and any other value gives 0.
        intPadr = DEF_AOF_CPADR + (8 * pintNo)
        If pbytData(intPadr + 6) = 1 Then
            PrFncChkPlyPmit = 1
        Else
            PrFncChkPlyPmit = 0
        End If
    End Function

    '再生許可チェック
    Private Function PrFncChkPlyPmit_Pr4(ByVal pbytData() As Byte, ByVal pintNo As Integer, ByVal pID As Integer) As Integer

        Dim intPadr As Integer

        ' The record address follows the same area choice and 16-byte stride as
        ' PrSubSetSysData_All_Pr4, so the two must stay in step.
        If pID = 6 Then
            intPadr = intRecInfoParkStart + 368 + (16 * pintNo)
        Else
            intPadr = intRecInfoAllStart + 368 + (16 * pintNo)
        End If
        If pbytData(intPadr + 6) = 1 Then
            PrFncChkPlyPmit_Pr4 = 1
        Else
            PrFncChkPlyPmit_Pr4 = 0
        End If
    End Function

    'カメラモード取得
    '0:1/3 1:2/3
    Private Function PrFncChkCamMode(ByVal pbytData() As Byte, ByVal pintNo As Integer) As Integer

        Dim intPadr As Integer

        ' Any byte other than 1 at +7 is reported as mode 0.
        intPadr = DEF_AOF_CPADR + (8 * pintNo)
        If pbytData(intPadr + 7) = 1 Then
            PrFncChkCamMode = 1
        Else
            PrFncChkCamMode = 0
        End If
    End Function

    'カメラモード取得
    '0:1/3 1:2/3
    Private Function PrFncChkCamMode_Pr4(ByVal pbytData() As Byte, ByVal pintNo As Integer, ByVal pID As Integer) As Integer

        Dim intPadr As Integer

        ' Uses the same 368-byte offset and 16-byte stride as the play-permission check, reading
        ' byte +7.
        If pID = 6 Then
            intPadr = intRecInfoParkStart + 368 + (16 * pintNo)
        Else
            intPadr = intRecInfoAllStart + 368 + (16 * pintNo)
        End If

        If pbytData(intPadr + 7) = 1 Then
            PrFncChkCamMode_Pr4 = 1
        Else
            PrFncChkCamMode_Pr4 = 0
        End If
    End Function

    '時間取得判定
    Private Function PrFncRecSetTime(ByVal pbytData() As Byte, ByVal pintNo As Integer) As Boolean

        Dim intPadr As Integer      '参照アドレス
        Dim lngStartTime As Long

        ' File entries are 24 bytes, starting at 496 when mintModel is 4 and at DEF_AOF_FLADR
        ' otherwise; PrFncChkAllUse and PrfncGetAllUse_Data use the same base.
        If mintModel = 4 Then
            intPadr = 496 + (24 * pintNo)
        Else
            intPadr = DEF_AOF_FLADR + (24 * pintNo)
        End If
        ' The entry holds a 64-bit start at +0 and a 64-bit end at +8; for example start 5000 and
        ' end 5800 differ by 800, which is under 1000 and returns False.
        lngStartTime = BitConverter.ToInt64(pbytData, intPadr + 0)
        If (BitConverter.ToInt64(pbytData, intPadr + 8) - lngStartTime) >= 1000 Then
            PrFncRecSetTime = True
        Else
            PrFncRecSetTime = False
        End If

    End Function

    ' 全撮影チェック
    Private Function PrFncChkAllUse(ByVal pbytData() As Byte, ByVal pintNo As Integer) As Integer

        Dim intPadr As Integer

        If mintModel = 4 Then
            intPadr = 496 + (24 * pintNo)
        Else
            intPadr = DEF_AOF_FLADR + (24 * pintNo)
        End If
        ' The all-use flag is byte +20 of the 24-byte entry, and only the value 1 counts.
        If pbytData(intPadr + 20) = 1 Then
            PrFncChkAllUse = 1
        Else
            PrFncChkAllUse = 0
        End If
    End Function

    'チャプターの全撮影データを集める
    Private Function PrfncGetAllUse_Data(ByVal pbytData() As Byte, ByVal pintStartNo As Integer, ByVal pintEndNo As Integer) As DatFileInfo()

        Dim intLoopNo As Integer
        Dim intCopyNo As Integer
        Dim AllData() As DatFileInfo
        Dim intBaseDt As Integer

        ' Walks files from start to end inclusive and collects each flagged file's number and its
        ' duration, end minus start.
        intLoopNo = pintStartNo
        intCopyNo = -1
        ' The array starts with one default element and intCopyNo at -1, so the first hit
        ' overwrites element 0; with no hits the caller gets one zeroed element.
        ReDim AllData(0)
        If mintModel = 4 Then
            intBaseDt = 496
        Else
            intBaseDt = DEF_AOF_FLADR
        End If

        ' The loop ends only on reaching pintEndNo, so the end must lie on the walk's path.
        Do
            If PrFncChkAllUse(pbytData, intLoopNo) = 1 Then
                intCopyNo += 1
                ReDim Preserve AllData(intCopyNo)
                AllData(intCopyNo).FileNo = intLoopNo
                AllData(intCopyNo).RecTime = BitConverter.ToInt64(pbytData, intBaseDt + (24 * intLoopNo) + 8) - BitConverter.ToInt64(pbytData, intBaseDt + (24 * intLoopNo))
            End If
            If intLoopNo = pintEndNo Then Exit Do
            intLoopNo += 1
            ' Past intMaxFileNo the walk wraps to 0, except when mintModel is 4 and intMinFileNo
            ' is positive, where it wraps to intMinFileNo; for example max 9 and start 8 to end 1
            ' visits 8, 9, 0, 1.
            If intLoopNo > Sys.intMaxFileNo Then
                If (mintModel <> 4) Then
                    intLoopNo = 0
                ElseIf Sys.intMinFileNo > 0 Then
                    intLoopNo = Sys.intMinFileNo
                Else
                    intLoopNo = 0
                End If
            End If
        Loop
        Return AllData
    End Function

    'システムデータセット
    Private Sub PrSubSetSysData_Trg(ByVal pbytData() As Byte, ByVal pintID As Integer)

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim intChNo As Integer
        Dim intBaseAdr As Integer

        With Sys
            ' Unlike the other builders, every chapter slot is copied and none is skipped, so the
            ' tables keep their full intCountChapter size.
            .intMaxFileNo = 0
            .intFistChapter = BitConverter.ToInt16(pbytData, 4)
            .intCountChapter = BitConverter.ToInt16(pbytData, 6)
            .intNoDateTitleCnt = 0

            ' The offset, index and JPEG-size tables are filled only by this builder; the other
            ' two set them to Nothing.
            ReDim .structFileNo(0 To 1, 0 To .intCountChapter - 1)
            ReDim .structOfsAdr(0 To 1, 0 To .intCountChapter - 1)
            ReDim .structIdxAdr(0 To 1, 0 To .intCountChapter - 1)
            ReDim .structJpgSiz(0 To 1, 0 To .intCountChapter - 1)
            ReDim .structEncTime(0 To 1, 0 To .intCountChapter - 1)
            ReDim .strAllTitle(0 To .intCountChapter - 1)

            ReDim .intCameraMode(0 To .intCountChapter - 1)
            ReDim .intMkComp(0 To .intCountChapter - 1)
            ReDim .intMkSaveNo(0 To .intCountChapter - 1)

            ReDim .intEventMode(0 To .intCountChapter - 1)
            ReDim .dblEventGMax(0 To .intCountChapter - 1)
            ReDim .intEventSMax(0 To .intCountChapter - 1)
            ReDim .strEventTime(0 To .intCountChapter - 1)
            ReDim .intEventProtect(0 To .intCountChapter - 1, 0 To 20)

            ReDim .intCheckSave(0 To .intCountChapter - 1)

            ' j is the chapter block being read, starting at the first chapter and wrapping to 0
            ' after intChNo.
            j = .intFistChapter

            ' pintID selects the wrap point and base address; any other ID leaves both at 0, so
            ' every chapter reads block 0 from the data's start.
            If pintID = 1 Then
                intChNo = 9
                intBaseAdr = DEF_SOF_DTADR
            ElseIf pintID = 2 Then
                intChNo = DEF_HOF_SAFCTD
                intBaseAdr = 16
                If mintModel = 4 Then
                    intBaseAdr = 528
                End If
            ElseIf pintID = 3 Then
                intChNo = 4
                intBaseAdr = DEF_OOF_DTADR
            ElseIf pintID = 7 Then
                intChNo = DEF_HOF_SAFCTD
                intBaseAdr = 528
            End If
            For i = 0 To Sys.intCountChapter - 1
                ' Chapter blocks are 312 bytes each, and all offsets below are relative to the
                ' start of block j.
                Dim nowAdd As Integer = intBaseAdr + (j * 312)
                Sys.intEventMode(i) = pbytData(10 + nowAdd)
                ' The 32-bit value is square-rooted, truncated, then divided by 100; for example
                ' 2500000 gives sqrt 1581.1, then 1581, then 15.81.
                Sys.dblEventGMax(i) = Fix(Math.Sqrt(BitConverter.ToInt32(pbytData, 12 + nowAdd))) / 100.0
                Sys.intEventSMax(i) = BitConverter.ToInt16(pbytData, 16 + nowAdd)
                Sys.intCameraMode(i) = pbytData(9 + nowAdd)
                ' When byte +60 is 2, a 16-bit value at +62 is written in decimal and followed by
                ' five bytes from +64 as two-digit fields; for example 1234 with bytes 1 to 5
                ' gives "12340102030405".
                If pbytData(nowAdd + 60) = 2 Then
                    Sys.strEventTime(i) = CStr(BitConverter.ToInt16(pbytData, nowAdd + 60 + 2))
                    Sys.strEventTime(i) += pbytData(nowAdd + 60 + 4).ToString("00")
                    Sys.strEventTime(i) += pbytData(nowAdd + 60 + 4 + 1).ToString("00")
                    Sys.strEventTime(i) += pbytData(nowAdd + 60 + 4 + 2).ToString("00")
                    Sys.strEventTime(i) += pbytData(nowAdd + 60 + 4 + 3).ToString("00")
                    Sys.strEventTime(i) += pbytData(nowAdd + 60 + 4 + 4).ToString("00")
                Else
                    ' Otherwise a 14-digit zero string is stored, matching the length produced by
                    ' a four-digit first field.
                    Sys.strEventTime(i) = "00000000000000"
                End If


                ' Row 0 takes start, event and end file numbers from +72, +112 and +152; row 1
                ' reads the same fields 120 bytes further on.
                With .structFileNo(0, i)
                    .intStart = BitConverter.ToInt16(pbytData, 72 + nowAdd)
                    .intEvent = BitConverter.ToInt16(pbytData, 112 + nowAdd)
                    .intEnd = BitConverter.ToInt16(pbytData, 152 + nowAdd)
                End With

                With .structOfsAdr(0, i)
                    .intStart = BitConverter.ToInt32(pbytData, 76 + nowAdd)
                    ' Only row 0's event field shifts by 12 bytes when mintModel is 4, while row 1
                    ' always uses the fixed offsets; the same applies to the index and size tables
                    ' below.
                    If mintModel = 4 Then
                        .intEvent = BitConverter.ToInt32(pbytData, 128 + nowAdd)
                    Else
                        .intEvent = BitConverter.ToInt32(pbytData, 116 + nowAdd)
                    End If
                    .intEnd = BitConverter.ToInt32(pbytData, 156 + nowAdd)
                End With

                With .structIdxAdr(0, i)
                    .intStart = BitConverter.ToInt32(pbytData, 80 + nowAdd)
                    If mintModel = 4 Then
                        .intEvent = BitConverter.ToInt32(pbytData, 132 + nowAdd)
                    Else
                        .intEvent = BitConverter.ToInt32(pbytData, 120 + nowAdd)
                    End If
                    .intEnd = BitConverter.ToInt32(pbytData, 160 + nowAdd)
                End With

                With .structJpgSiz(0, i)
                    .intStart = BitConverter.ToInt32(pbytData, 84 + nowAdd)
                    If mintModel = 4 Then
                        .intEvent = BitConverter.ToInt32(pbytData, 136 + nowAdd)
                    Else
                        .intEvent = BitConverter.ToInt32(pbytData, 124 + nowAdd)
                    End If
                    .intEnd = BitConverter.ToInt32(pbytData, 164 + nowAdd)
                End With

                ' The duration is end minus start encoder time, and the event offset is event
                ' minus start; for example start 100, event 400 and end 1100 give 1000 and 300.
                With .structEncTime(0, i)
                    .lngStartEnc = BitConverter.ToInt64(pbytData, 104 + nowAdd)
                    .lngEndEnc = BitConverter.ToInt64(pbytData, 184 + nowAdd)
                    .lngDevTim = .lngEndEnc - .lngStartEnc
                    .lngEvntEnc = BitConverter.ToInt64(pbytData, 144 + nowAdd)
                    .lngEDevTim = .lngEvntEnc - .lngStartEnc
                End With

                With .structFileNo(1, i)
                    .intStart = BitConverter.ToInt16(pbytData, 192 + nowAdd)
                    .intEvent = BitConverter.ToInt16(pbytData, 232 + nowAdd)
                    .intEnd = BitConverter.ToInt16(pbytData, 272 + nowAdd)
                End With

                With .structOfsAdr(1, i)
                    .intStart = BitConverter.ToInt32(pbytData, 196 + nowAdd)
                    .intEvent = BitConverter.ToInt32(pbytData, 236 + nowAdd)
                    .intEnd = BitConverter.ToInt32(pbytData, 276 + nowAdd)
                End With

                With .structIdxAdr(1, i)
                    .intStart = BitConverter.ToInt32(pbytData, 200 + nowAdd)
                    .intEvent = BitConverter.ToInt32(pbytData, 240 + nowAdd)
                    .intEnd = BitConverter.ToInt32(pbytData, 280 + nowAdd)
                End With

                With .structJpgSiz(1, i)
                    .intStart = BitConverter.ToInt32(pbytData, 204 + nowAdd)
                    .intEvent = BitConverter.ToInt32(pbytData, 244 + nowAdd)
                    .intEnd = BitConverter.ToInt32(pbytData, 284 + nowAdd)
                End With

                With .structEncTime(1, i)
                    .lngStartEnc = BitConverter.ToInt64(pbytData, 224 + nowAdd)
                    .lngEndEnc = BitConverter.ToInt64(pbytData, 304 + nowAdd)
                    .lngDevTim = .lngEndEnc - .lngStartEnc
                    .lngEvntEnc = BitConverter.ToInt64(pbytData, 264 + nowAdd)
                    .lngEDevTim = .lngEvntEnc - .lngStartEnc
                End With

                'イベントプロテクトセット
                With Sys
                    ' 21 unsigned 16-bit protect values are read at 2-byte steps from
                    ' DEF_EOF_PROTECT within the block.
                    For k = 0 To 20
                        .intEventProtect(i, k) = BitConverter.ToUInt16(pbytData, DEF_EOF_PROTECT + (k * 2) + nowAdd)
                    Next
                End With

                .intMkComp(i) = 0
                .intMkSaveNo(i) = 0

                .intCheckSave(i) = 0

                ' After block intChNo the next chapter reads block 0, so a first chapter near the
                ' end wraps around.
                If j = intChNo Then
                    j = 0
                Else
                    j = j + 1
                End If
            Next
        End With
    End Sub

End Module
