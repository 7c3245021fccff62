Option Strict On
Imports System.Runtime.InteropServices

Partial Module mdlAvi






    'aviファイルに設定
    'pArr:バイトデータ
    'pNo:イベント番号
    'pintCamNo:カメラ番号
    'pintStart:開始オフセット
    Private Sub PrSubSetMovidx_Trg_2Cam(ByVal pArr() As Byte, ByVal pNo As Integer, ByVal pintCamNo As Integer, ByRef pintStart As Integer)

        Dim dView As Double
        Dim intStartNo As Integer
        Dim intEndNo As Integer
        Dim intIndexStart2 As Integer
        Dim intIndexEnd2 As Integer

        ' These offsets bound each camera's index entries inside pArr. Each Start is the first
        ' byte copied and each End is the exclusive limit. Entries follow an 8-byte chunk header
        ' and are 16 bytes apart: a 4-char tag, 4 flag bytes, a 32-bit offset and a 32-bit size,
        ' as in an AVI idx1 entry.
        Dim intHodrStart1 As Integer
        Dim intHodrEnd1 As Integer
        Dim intHodrStart2 As Integer
        Dim intHodrEnd2 As Integer
        Dim intHodrSize1 As Integer
        Dim intHodrSize2 As Integer
        Dim intDr As Integer
        Dim intMk As Integer
        Dim intj As Integer
        Dim intk As Integer
        Dim intNo As Integer
        Dim intTag As Integer
        Dim intHeader As Integer
        Dim intSize As Integer
        Dim intBrock As Integer
        Dim intIndexStart As Integer
        Dim intIndexEnd As Integer
        Dim strTag As String
        Dim intOfset As Integer
        Dim intSubSize As Integer
        Dim intStgt As Integer

        ' The index buffers are allocated once and then reused. Their fill positions
        ' (intIdx_Next_Offset, intIdx2_Next_Offset) are module state carried across calls. The
        ' first call, when intIdx_Next_Offset is 0, writes the chunk header. Later calls append
        ' entries after it.
        If bytIdx1 Is Nothing Then
            ReDim bytIdx1(DEF_AVI_IDX1_SIZE - 1)
            ReDim bytIdx2(DEF_AVI_IDX1_SIZE - 1)
        End If

        With Sys

            ' With model 4 in event state 7, camera 1's slot is at pintStart+192; otherwise it is
            ' at pintStart+DEF_HOF_FCAMADR. intOfset starts at 0, so the sum is just that address.
            If mintModel = 4 And Sys.intEventState = 7 Then
                intOfset = intOfset + pintStart + 192
            Else
                intOfset = intOfset + pintStart + DEF_HOF_FCAMADR
            End If
            ' The 32-bit value 24 bytes into the slot, minus 4, is the base of camera 1's index
            ' chunk. For example, a stored 1004 gives a base of 1000.
            intHodrStart1 = System.BitConverter.ToInt32(pArr, intOfset + 24) - 4    '0ffsetを-4補正

            If mintModel = 4 And Sys.intEventState = 7 Then
                intOfset = 0 + pintStart + 256
            Else
                intOfset = 0 + pintStart + 128
            End If
            ' Camera 2's slot is found the same way, at pintStart+256 or pintStart+128.
            intHodrStart2 = System.BitConverter.ToInt32(pArr, intOfset + 24) - 4  '0ffsetを-4補正

            dView = .intEventProtect(pNo, 0)
            dView = .intEventProtect(pNo, 0)

            intSize = 1
            While True
                If intSize > .intEventProtect.GetLength(1) - 1 OrElse
                    .intEventProtect(pNo, intSize) = 65535 Then Exit While
                dView = .intEventProtect(pNo, intSize)
                intSize = intSize + 1
            End While

            ' The index is trimmed only when the file being built (MkAvi.intNextNo) is this
            ' event's first file. structIdxAdr is relative to the first entry, so +8 also skips
            ' the chunk header. A value of 0 means the whole chunk is taken, which is the collect
            ' case.
            If .MkAvi.intNextNo = .structFileNo(0, pNo).intStart Then
                intIndexStart = .structIdxAdr(0, pNo).intStart + 8
            Else
                intIndexStart = 0
            End If

            ' The end is trimmed only in the event's last file. The +8+16 moves past the header
            ' and past the entry that starts at the stored offset. For example, a stored 320 gives
            ' a bound of tag+344, which ends the entry at tag+328.
            If .MkAvi.intNextNo = .structFileNo(0, pNo).intEnd Then
                intIndexEnd = .structIdxAdr(0, pNo).intEnd + 8 + 16
            Else
                intIndexEnd = 0
            End If


            ' Camera 2 uses row 1 of structFileNo and structIdxAdr with the same rules.
            If .MkAvi.intNextNo = .structFileNo(1, pNo).intStart Then
                intIndexStart2 = .structIdxAdr(1, pNo).intStart + 8
            Else
                intIndexStart2 = 0
            End If

            If .MkAvi.intNextNo = .structFileNo(1, pNo).intEnd Then
                intIndexEnd2 = .structIdxAdr(1, pNo).intEnd + 8 + 16
            Else
                intIndexEnd2 = 0
            End If

            '１カメラ目
            intTag = intHodrStart1 + 512 '99nnHODR位置+512
            ' intTag is base+512, the chunk header: a 4-byte tag and then a 4-byte size. With base
            ' 1000 the tag is at 1512 and the size is read from 1516.
            intHodrSize1 = System.BitConverter.ToInt32(pArr, intTag + 4) '99nnHODRサイズ
            ' With no trimming, intHodrStart1 equals intTag, so it still points at the header
            ' rather than the first entry.
            intHodrStart1 = intTag + intIndexStart
            If intIndexEnd <> 0 Then
                intHodrEnd1 = intTag + intIndexEnd
            Else
                ' Untrimmed, the end covers header plus payload. A size of 160 gives tag+168,
                ' which spans ten 16-byte entries.
                intHodrEnd1 = intTag + intHodrSize1 + 4 + 4
            End If

            '２カメラ目
            intTag = intHodrStart2 + 512 '99nnHODR位置+512
            intHodrSize2 = System.BitConverter.ToInt32(pArr, intTag + 4) '99nnHODRサイズ
            intHodrStart2 = intTag + intIndexStart2

            If intIndexEnd2 <> 0 Then
                intHodrEnd2 = intTag + intIndexEnd2
            Else
                intHodrEnd2 = intTag + intHodrSize2 + 4 + 4
            End If

            '２次バッファへの格納
            If bytOutPut Is Nothing Then
                ' bytOutPut is allocated once at DEF_AVI_DATA_SIZE_EV and shared by later calls.
                ' Writes past its length throw.
                ReDim bytOutPut(DEF_AVI_DATA_SIZE_EV - 1)
            End If

            intSubSize = 0
            ' Frame data is appended after whatever earlier calls left, so successive calls
            ' concatenate into bytOutPut.
            intMk = intOutPut_Next_Offset  '横結合の次オフセット

            ' In the untrimmed case, +8 skips the header to reach the first entry. Only camera 1's
            ' entries are walked for bytOutPut.
            If intIndexStart = 0 Then   'collectはオフセット開始位置を99のヘッダー位置とする
                intj = intHodrStart1 + 8
            Else
                intj = intHodrStart1
            End If

            ' The body runs at least once, even if the start is already at or past intHodrEnd1.
            Do
                strTag = Nothing
                For intNo = 0 To 3
                    ' Chr maps each byte to a character, so the first 4 bytes of the entry form
                    ' its tag.
                    strTag = strTag & Chr(pArr(intj + intNo))
                Next

                ' Only "00dc" entries produce output. Any other tag is skipped, but the walk still
                ' advances 16 bytes.
                If strTag = "00dc" Then
                    ' The entry's offset field, +512, points at a header whose first int is a
                    ' block length to skip. After that block (+8) comes the size, and the data
                    ' starts 4 bytes later. For example, offset 2000 gives a header at 2512; a
                    ' block of 40 puts the size at 2560 and the data at 2564.
                    intHeader = System.BitConverter.ToInt32(pArr, intj + 8) '99nnHDR位置
                    intHeader = intHeader + 512
                    intBrock = System.BitConverter.ToInt32(pArr, intHeader)
                    intHeader = intHeader + intBrock + 8
                    intSize = System.BitConverter.ToInt32(pArr, intHeader)
                    intHeader = intHeader + 4

                    ' In model 4, states 6 and 7 write each copied piece twice in a row. In state
                    ' 7, when the low two bits of intRecMode are 0, only the first 256-byte step
                    ' is used, twice, whatever the size.
                    If mintModel = 4 Then
                        If Sys.intEventState = 6 Or Sys.intEventState = 7 Then
                            If Sys.intEventState = 7 And (Sys.MkAvi.intRecMode And &H3) = 0 Then
                                System.Buffer.BlockCopy(pArr, intHeader + 0, bytOutPut, intMk, mintArea104)
                                intMk += mintArea104
                                System.Buffer.BlockCopy(pArr, intHeader + 0, bytOutPut, intMk, mintArea104)
                                intMk += mintArea104
                            Else
                                ' The step count is intSize/256, rounded by CInt, and each step
                                ' copies mintArea104 bytes from the start of a 256-byte stride. A
                                ' size of 1024 gives 4 steps, which is 8 pieces when doubled.
                                For intk = 0 To CInt(intSize / 256) - 1
                                    System.Buffer.BlockCopy(pArr, intHeader + 256 * intk, bytOutPut, intMk, mintArea104)
                                    intMk += mintArea104

                                    System.Buffer.BlockCopy(pArr, intHeader + 256 * intk, bytOutPut, intMk, mintArea104)
                                    intMk += mintArea104
                                Next
                            End If
                        Else
                            For intk = 0 To CInt(intSize / 256) - 1
                                System.Buffer.BlockCopy(pArr, intHeader + 256 * intk, bytOutPut, intMk, mintArea104)
                                intMk += mintArea104
                            Next
                        End If
                    Else
                        For intk = 0 To CInt(intSize / 256) - 1
                            System.Buffer.BlockCopy(pArr, intHeader + 256 * intk, bytOutPut, intMk, mintArea104)
                            intMk += mintArea104
                        Next
                    End If
                End If

                ' Entries are fixed at 16 bytes, so the cursor always moves by 16, whether or not
                ' the tag matched.
                intj = intj + 16

            Loop While intj < intHodrEnd1

            ' The new fill position is saved so that the next call appends after this one.
            intOutPut_Next_Offset = intMk

            'Avi2次バッファへの格納
            With Sys
                ' The last entry's offset (End-8) plus its size (End-4) gives the extent of the
                ' movie data, and +8-4 adjusts it. For example, offset 5000 with size 3000 gives
                ' 8004 bytes copied from position 512.
                If intIndexStart = 0 Then  'collectはオフセット開始位置を99のヘッダー位置とする
                    intDr = System.BitConverter.ToInt32(pArr, intHodrEnd1 - 8) + _
            System.BitConverter.ToInt32(pArr, intHodrEnd1 - 4) + 8 - 4
                    intSubSize = System.BitConverter.ToInt32(pArr, intHodrEnd2 - 8) + _
            System.BitConverter.ToInt32(pArr, intHodrEnd2 - 4) + 8 - 4

                    ' The larger of the two cameras' extents is taken, so one copy covers both
                    ' cameras' data.
                    If intDr < intSubSize Then
                        intDr = intSubSize
                    End If
                    intMk = 512  'HODRの先頭アドレス
                Else
                    ' In the trimmed case, the extent is measured from this camera's structOfsAdr
                    ' start instead of from 0.
                    intDr = System.BitConverter.ToInt32(pArr, intHodrEnd1 - 8) + _
            System.BitConverter.ToInt32(pArr, intHodrEnd1 - 4) - .structOfsAdr(pintCamNo, pNo).intStart + 8
                    intSubSize = System.BitConverter.ToInt32(pArr, intHodrEnd2 - 8) + _
           System.BitConverter.ToInt32(pArr, intHodrEnd2 - 4) - .structOfsAdr(pintCamNo, pNo).intStart + 8

                    If intDr < intSubSize Then
                        intDr = intSubSize
                    End If

                    ' The copy then begins at that start+512-4 rather than at 512.
                    intMk = .structOfsAdr(pintCamNo, pNo).intStart + 512 - 4   'HODRの先頭アドレス
                End If

                ' The data is appended to bytAvi. intDr remains the length just added, and the
                ' index rebasing below relies on it.
                System.Buffer.BlockCopy(pArr, intMk, bytAvi, intAvi_Next_Offset, intDr)
                intAvi_Next_Offset += intDr

            End With

            'Idx1への格納
            If intIdx_Next_Offset = 0 Then '初回
                '１カメラ目マップ設定
                System.Buffer.BlockCopy(pArr, intHodrStart1 - intIndexStart, bytIdx1, intIdx_Next_Offset, 8)
                ' On the first call, the 8 bytes at intHodrStart1-intIndexStart (that is, at
                ' intTag) are the chunk header, copied to offset 0. The selected entries follow at
                ' offset 8.
                System.Buffer.BlockCopy(pArr, intHodrStart1, bytIdx1, intIdx_Next_Offset + 8, intHodrEnd1 - intHodrStart1)
                '２カメラ目マップ設定(intIdx2_Next_Offset)
                System.Buffer.BlockCopy(pArr, intTag, bytIdx2, intIdx2_Next_Offset, 8)
                ' By this point intTag holds camera 2's chunk position, so bytIdx2 receives camera
                ' 2's own header.
                System.Buffer.BlockCopy(pArr, intHodrStart2, bytIdx2, intIdx2_Next_Offset + 8, intHodrEnd2 - intHodrStart2)

                If intIndexStart = 0 Then  'collectはオフセット開始位置を99のヘッダー位置とする
                    ' Untrimmed: the next append position is the chunk size plus the 8-byte
                    ' header.
                    intIdx_Next_Offset = intHodrSize1 + 8
                    intIdx2_Next_Offset = intHodrSize2 + 8
                    'Collect EV Idx1０調整
                Else
                    '２分割以上できた場合は調整開始位置を一番大きいオフセットにする。

                    '基となったHDRより大きいならオフセット補正
                    If .structOfsAdr(0, pNo).intStart <= .structOfsAdr(1, pNo).intStart Then
                        ' The camera with the smaller structOfsAdr start sets intStgt (its start -
                        ' 4). That camera's first entry offset (byte 16 = header 8 + offset field
                        ' 8) is passed to MI2BArr as 4. The other camera's first entry is reduced
                        ' by intStgt.
                        intStgt = .structOfsAdr(0, pNo).intStart - 4
                        '０の時は調整しない
                        MI2BArr(4, bytIdx1, 8 + 8)
                    Else
                        intStgt = .structOfsAdr(1, pNo).intStart - 4
                        ' For example, with starts of 3000 and 5000, intStgt is 2996, and a first
                        ' entry offset of 3500 becomes 504.
                        MI2BArr(System.BitConverter.ToInt32(bytIdx1, intIdx_Next_Offset + 8 + 8) - intStgt, bytIdx1, intIdx_Next_Offset + 8 + 8)
                    End If

                    'Collect Event ddhhH分割補正
                    intNo = CInt((intHodrEnd1 - intHodrStart1) / 16) - 1
                    ' Entries 1..n are rebased by subtracting intStgt, where n is the copied byte
                    ' count divided by 16, minus 1. Entry k's offset field sits at 16+16k.
                    For intk = 1 To intNo
                        '基となったHDRより大きいならオフセット補正
                        MI2BArr(System.BitConverter.ToInt32(bytIdx1, intIdx_Next_Offset + 16 + 16 * intk) - intStgt, bytIdx1, intIdx_Next_Offset + 16 + 16 * intk)
                    Next
                    ' The next position is the copied entry bytes plus the 8-byte header.
                    intIdx_Next_Offset = intHodrEnd1 - intHodrStart1 + 8
                    ' Position 4 is the header's size field. It receives the entry byte total,
                    ' which is the next position minus 8.
                    MI2BArr(intIdx_Next_Offset - 8, bytIdx1, 4)

                    ' Camera 2 repeats the rebasing, with the roles swapped: it gets the 4 when
                    ' its own start is the smaller one.
                    If .structOfsAdr(0, pNo).intStart <= .structOfsAdr(1, pNo).intStart Then
                        intStgt = .structOfsAdr(0, pNo).intStart - 4
                        '基となったHDRより大きいならオフセット補正
                        MI2BArr(System.BitConverter.ToInt32(bytIdx2, intIdx2_Next_Offset + 8 + 8) - intStgt, bytIdx2, intIdx2_Next_Offset + 8 + 8)
                    Else
                        intStgt = .structOfsAdr(1, pNo).intStart - 4
                        MI2BArr(4, bytIdx2, 8 + 8)
                    End If
                    'Collect Event ddhhH分割補正
                    intNo = CInt((intHodrEnd2 - intHodrStart2) / 16) - 1
                    For intk = 1 To intNo
                        '基となったHDRより大きいならオフセット補正
                        MI2BArr(System.BitConverter.ToInt32(bytIdx2, intIdx2_Next_Offset + 16 + 16 * intk) - intStgt, bytIdx2, intIdx2_Next_Offset + 16 + 16 * intk)
                    Next
                    ' This is the same bookkeeping for bytIdx2 as for bytIdx1.
                    intIdx2_Next_Offset = intHodrEnd2 - intHodrStart2 + 8
                    MI2BArr(intIdx2_Next_Offset - 8, bytIdx2, 4)
                End If
            Else
                'Event EV Idx1０調整
                If intIndexStart <> 0 Then
                    ' On later calls with trimming, intHodrStart1 is already past the header, so
                    ' entries are appended directly.
                    System.Buffer.BlockCopy(pArr, intHodrStart1, bytIdx1, intIdx_Next_Offset, intHodrEnd1 - intHodrStart1)
                    System.Buffer.BlockCopy(pArr, intHodrStart2, bytIdx2, intIdx2_Next_Offset, intHodrEnd2 - intHodrStart2)
                Else
                    '２分割以上できた場合の連番
                    System.Buffer.BlockCopy(pArr, intHodrStart1 + 8, bytIdx1, intIdx_Next_Offset, intHodrEnd1 - intHodrStart1 - 8)
                    ' Untrimmed, the header at intHodrStart1 is skipped by starting 8 bytes in.
                    System.Buffer.BlockCopy(pArr, intHodrStart2 + 8, bytIdx2, intIdx2_Next_Offset, intHodrEnd2 - intHodrStart2 - 8)
                End If
                'offsetの書き換え
                'collect_trgは構成に有り
                'INDEX(00dc)REC書き換え
                intNo = CInt(intHodrSize1 / 16) - 1
                ' Each appended entry's offset is shifted by the bytAvi position where this call's
                ' data began (intAvi_Next_Offset-intDr), minus 512. For example, a position of
                ' 14000 after a 4000-byte copy adds 9488. The loop count comes from the full chunk
                ' size, intHodrSize1/16.
                For intk = 0 To intNo
                    MI2BArr(System.BitConverter.ToInt32(bytIdx1, intIdx_Next_Offset + 8 + 16 * intk) + intAvi_Next_Offset - intDr - 512, bytIdx1, intIdx_Next_Offset + 8 + 16 * intk)
                Next
                ' The append position advances by the copied range minus 8.
                intIdx_Next_Offset = intIdx_Next_Offset + intHodrEnd1 - intHodrStart1 - 8
                ' The header size field at byte 4 is refreshed to the running entry total after
                ' each call.
                MI2BArr(intIdx_Next_Offset - 8, bytIdx1, 4)
                'INDEX(00dc)REC書き換え
                intNo = CInt(intHodrSize2 / 16) - 1
                ' Camera 2's entries are shifted by the same bytAvi base, because both cameras
                ' share one copied span.
                For intk = 0 To intNo
                    MI2BArr(System.BitConverter.ToInt32(bytIdx2, intIdx2_Next_Offset + 8 + 16 * intk) + intAvi_Next_Offset - intDr - 512, bytIdx2, intIdx2_Next_Offset + 8 + 16 * intk)
                Next
                intIdx2_Next_Offset = intIdx2_Next_Offset + intHodrEnd2 - intHodrStart2 - 8
                MI2BArr(intIdx2_Next_Offset - 8, bytIdx2, 4)
            End If

        End With

    End Sub

    'aviファイルに設定
    'pArr:バイトデータ
    'pNo:イベント番号
    'pintCamNo:カメラ番号
    'pintStart:開始オフセット
    Private Sub PrSubSetMovidx_Trg_1Cam(ByVal pArr() As Byte, ByVal pNo As Integer, ByVal pintCamNo As Integer, ByRef pintStart As Integer)

        Dim dView As Double
        Dim intStartNo As Integer
        Dim intEndNo As Integer

        ' This is the single-camera variant of the routine above. It uses one index buffer,
        ' bytIdx1, and row 0 of every event table. Rebasing uses only camera 0's start, so the
        ' smaller-start comparison is not needed.
        Dim intHodrStart1 As Integer
        Dim intHodrEnd1 As Integer
        Dim intHodrSize1 As Integer

        Dim intDr As Integer
        Dim intMk As Integer
        Dim intj As Integer
        Dim intk As Integer
        Dim intNo As Integer
        Dim intTag As Integer
        Dim intHeader As Integer
        Dim intSize As Integer
        Dim intBrock As Integer
        Dim intIndexStart As Integer
        Dim intIndexEnd As Integer
        Dim strTag As String
        Dim intOfset As Integer
        Dim intSubSize As Integer
        Dim intStgt As Integer

        If bytIdx1 Is Nothing Then
            ReDim bytIdx1(DEF_AVI_IDX1_SIZE - 1)
        End If

        With Sys

            ' Camera 1's slot is chosen exactly as in the two-camera variant.
            If mintModel = 4 And Sys.intEventState = 7 Then
                intOfset = intOfset + pintStart + 192
            Else
                intOfset = intOfset + pintStart + DEF_HOF_FCAMADR
            End If
            intHodrStart1 = System.BitConverter.ToInt32(pArr, intOfset + 24) - 4    '0ffsetを-4補正


            ' The trimming rule is the same: only the event's first and last files use
            ' structIdxAdr bounds.
            If .MkAvi.intNextNo = .structFileNo(0, pNo).intStart Then
                intIndexStart = .structIdxAdr(0, pNo).intStart + 8
            Else
                intIndexStart = 0
            End If

            If .MkAvi.intNextNo = .structFileNo(0, pNo).intEnd Then
                intIndexEnd = .structIdxAdr(0, pNo).intEnd + 8 + 16
            Else
                intIndexEnd = 0
            End If

            '１カメラ目
            intTag = intHodrStart1 + 512 '99nnHODR位置+512
            intHodrSize1 = System.BitConverter.ToInt32(pArr, intTag + 4) '99nnHODRサイズ
            ' The end bound is either tag+trimmed end or tag+size+8, as in the two-camera variant.
            intHodrStart1 = intTag + intIndexStart
            If intIndexEnd <> 0 Then
                intHodrEnd1 = intTag + intIndexEnd
            Else
                intHodrEnd1 = intTag + intHodrSize1 + 4 + 4
            End If

            '２次バッファへの格納
            If bytOutPut Is Nothing Then
                ReDim bytOutPut(DEF_AVI_DATA_SIZE_EV - 1)
            End If

            intSubSize = 0
            intMk = intOutPut_Next_Offset  '横結合の次オフセット

            ' The walk starts from intTag. The +8 skips the header when untrimmed; otherwise
            ' intTag+intIndexStart equals intHodrStart1.
            If intIndexStart = 0 Then   'collectはオフセット開始位置を99のヘッダー位置とする
                intj = intTag + 8
            Else
                intj = intTag + intIndexStart
            End If

            Do
                strTag = Nothing
                For intNo = 0 To 3
                    strTag = strTag & Chr(pArr(intj + intNo))
                Next

                If strTag = "00dc" Then
                    intHeader = System.BitConverter.ToInt32(pArr, intj + 8) '99nnHDR位置
                    intHeader = intHeader + 512
                    intBrock = System.BitConverter.ToInt32(pArr, intHeader)
                    intHeader = intHeader + intBrock + 8
                    intSize = System.BitConverter.ToInt32(pArr, intHeader)
                    intHeader = intHeader + 4

                    ' The same model-4 duplication rules apply to state 6 and to state 7.
                    If mintModel = 4 Then
                        If Sys.intEventState = 6 Or Sys.intEventState = 7 Then
                            If Sys.intEventState = 7 And (Sys.MkAvi.intRecMode And &H3) = 0 Then
                                System.Buffer.BlockCopy(pArr, intHeader + 0, bytOutPut, intMk, mintArea104)
                                intMk += mintArea104
                                System.Buffer.BlockCopy(pArr, intHeader + 0, bytOutPut, intMk, mintArea104)
                                intMk += mintArea104
                            Else
                                For intk = 0 To CInt(intSize / 256) - 1
                                    System.Buffer.BlockCopy(pArr, intHeader + 256 * intk, bytOutPut, intMk, mintArea104)
                                    intMk += mintArea104

                                    System.Buffer.BlockCopy(pArr, intHeader + 256 * intk, bytOutPut, intMk, mintArea104)
                                    intMk += mintArea104
                                Next
                            End If
                        Else
                            For intk = 0 To CInt(intSize / 256) - 1
                                System.Buffer.BlockCopy(pArr, intHeader + 256 * intk, bytOutPut, intMk, mintArea104)
                                intMk += mintArea104
                            Next
                        End If
                    Else
                        For intk = 0 To CInt(intSize / 256) - 1
                            System.Buffer.BlockCopy(pArr, intHeader + 256 * intk, bytOutPut, intMk, mintArea104)
                            intMk += mintArea104
                        Next
                    End If
                End If

                intj = intj + 16

            Loop While intj < intHodrEnd1

            intOutPut_Next_Offset = intMk

            'Avi2次バッファへの格納
            With Sys
                ' Only camera 1's extent is measured, so no maximum is taken.
                If intIndexStart = 0 Then  'collectはオフセット開始位置を99のヘッダー位置とする
                    intDr = System.BitConverter.ToInt32(pArr, intHodrEnd1 - 8) + System.BitConverter.ToInt32(pArr, intHodrEnd1 - 4) + 8 - 4
                    intMk = 512  'HODRの先頭アドレス
                Else
                    ' The trimmed extent and source start use structOfsAdr row 0, whatever
                    ' pintCamNo is.
                    intDr = System.BitConverter.ToInt32(pArr, intHodrEnd1 - 8) + System.BitConverter.ToInt32(pArr, intHodrEnd1 - 4) - .structOfsAdr(0, pNo).intStart + 8
                    intMk = .structOfsAdr(0, pNo).intStart + 512 - 4   'HODRの先頭アドレス
                End If

                ' Frame data is appended to bytAvi, and intDr is kept for the index rebase below.
                System.Buffer.BlockCopy(pArr, intMk, bytAvi, intAvi_Next_Offset, intDr)
                intAvi_Next_Offset += intDr

            End With

            'Idx1への格納
            If intIdx_Next_Offset = 0 Then '初回
                '１カメラ目マップ設定
                System.Buffer.BlockCopy(pArr, intTag, bytIdx1, intIdx_Next_Offset, 8)
                ' On the first call, the header comes from intTag and the entries follow at offset
                ' 8.
                System.Buffer.BlockCopy(pArr, intHodrStart1, bytIdx1, intIdx_Next_Offset + 8, intHodrEnd1 - intHodrStart1)

                If intIndexStart = 0 Then  'collectはオフセット開始位置を99のヘッダー位置とする
                    ' Untrimmed: the next append position is the chunk size plus the 8-byte
                    ' header.
                    intIdx_Next_Offset = intHodrSize1 + 8
                    'Collect EV Idx1０調整
                Else
                    '２分割以上できた場合は調整開始位置を一番大きいオフセットにする。

                    '基となったHDRより大きいならオフセット補正
                    intStgt = .structOfsAdr(0, pNo).intStart - 4
                    '０の時は調整しない
                    MI2BArr(4, bytIdx1, 8 + 8)
                    'Collect Event ddhhH分割補正
                    intNo = CInt((intHodrEnd1 - intHodrStart1) / 16) - 1
                    ' With intStgt as camera 0's start minus 4, the first entry's offset is set to
                    ' 4 and entries 1..n are reduced by intStgt.
                    For intk = 1 To intNo
                        '基となったHDRより大きいならオフセット補正
                        MI2BArr(System.BitConverter.ToInt32(bytIdx1, intIdx_Next_Offset + 16 + 16 * intk) - intStgt, bytIdx1, intIdx_Next_Offset + 16 + 16 * intk)
                    Next
                    ' The append position becomes entry bytes plus header, and the header size
                    ' field at byte 4 receives the entry total.
                    intIdx_Next_Offset = intHodrEnd1 - intHodrStart1 + 8
                    MI2BArr(intIdx_Next_Offset - 8, bytIdx1, 4)

                End If
            Else
                'Event EV Idx1０調整
                If intIndexStart <> 0 Then
                    ' Trimmed later calls append from intHodrStart1; untrimmed calls skip its
                    ' 8-byte header.
                    System.Buffer.BlockCopy(pArr, intHodrStart1, bytIdx1, intIdx_Next_Offset, intHodrEnd1 - intHodrStart1)
                Else
                    '２分割以上できた場合の連番
                    System.Buffer.BlockCopy(pArr, intHodrStart1 + 8, bytIdx1, intIdx_Next_Offset, intHodrEnd1 - intHodrStart1 - 8)
                End If
                'offsetの書き換え
                'collect_trgは構成に有り
                'INDEX(00dc)REC書き換え
                intNo = CInt(intHodrSize1 / 16) - 1
                ' Offsets are shifted by (bytAvi position before this call's copy) - 512, the same
                ' as for each camera in the two-camera variant.
                For intk = 0 To intNo
                    MI2BArr(System.BitConverter.ToInt32(bytIdx1, intIdx_Next_Offset + 8 + 16 * intk) + intAvi_Next_Offset - intDr - 512, bytIdx1, intIdx_Next_Offset + 8 + 16 * intk)
                Next
                ' The append position advances and the header size at byte 4 is refreshed.
                intIdx_Next_Offset = intIdx_Next_Offset + intHodrEnd1 - intHodrStart1 - 8
                MI2BArr(intIdx_Next_Offset - 8, bytIdx1, 4)

            End If

        End With
    End Sub

    'JPGコメントの保存
    Private Sub PrSubSetJpgComment(ByVal pArr() As Byte, ByVal pPath As String, ByVal pMode As Integer, ByVal pintCamNo As Integer, ByRef pintStart As Integer)
        Dim pStart As Integer
        Dim pEnd As Integer
        Dim pintSizeHODRH As Integer
        Dim intPos As Integer
        Dim intSize As Integer
        Dim intOfset As Integer

        '新HODRH開始位置
        If pintCamNo = 0 Then
            ' Camera 0 uses the slot at DEF_HOF_FCAMADR; any other value uses pintStart+128.
            ' intOfset starts at 0.
            intOfset = intOfset + pintStart + DEF_HOF_FCAMADR
        Else
            intOfset = intOfset + pintStart + 128
        End If
        ' Unlike the trigger variant, the +512-4 is applied here, so this is the chunk header's
        ' position.
        pintSizeHODRH = System.BitConverter.ToInt32(pArr, intOfset + 24) + 512 - 4 '新HODRH開始位置
        intSize = System.BitConverter.ToInt32(pArr, pintSizeHODRH + 4)
        'JPEGの開始と最終塊のオフセット
        pStart = pintSizeHODRH + 8
        ' The scan covers every entry: it starts past the 8-byte header and ends at header+size+8.
        pEnd = pintSizeHODRH + intSize + 8
        ' The returned string is discarded; only the file written by the search matters.
        PrFncSearch_00dc(pArr, pPath, pMode, pStart, pEnd)
    End Sub

    Private Sub PrSubSetJpgComment_Trg(ByVal pArr() As Byte, ByVal pPath As String, ByVal pMode As Integer, ByVal pNo As Integer, ByVal pintCamNo As Integer, ByRef pintStart As Integer)
        Dim pStart As Integer
        Dim pEnd As Integer
        Dim pintSizeHODRH As Integer
        Dim intPos As Integer
        Dim intSize As Integer
        Dim intOfset As Integer
        Dim intSubStart As Integer
        Dim intSubEnd As Integer

        '新HODRH開始位置
        If pintCamNo = 0 Then
            intOfset = intOfset + pintStart + DEF_HOF_FCAMADR
        Else
            intOfset = intOfset + pintStart + 128
        End If
        ' The raw value is kept. The +512-4 is added to each derived position below.
        pintSizeHODRH = System.BitConverter.ToInt32(pArr, intOfset + 24) '新HODRH開始位置

        'SIZE設定
        intSubStart = 0
        intSubEnd = 0

        With Sys
            ' Only the event's first and last files are trimmed. Both start and end are relative
            ' to the first entry, so the +8 in pStart skips the header.
            If .MkAvi.intNextNo = .structFileNo(pintCamNo, pNo).intStart Then
                intSubStart = .structIdxAdr(pintCamNo, pNo).intStart
            End If
            If .MkAvi.intNextNo = .structFileNo(pintCamNo, pNo).intEnd Then
                intSubEnd = .structIdxAdr(pintCamNo, pNo).intEnd + 8 + 16
            End If
        End With


        ' The chunk size is read 4 bytes after the header position (base+512-4).
        intSize = System.BitConverter.ToInt32(pArr, pintSizeHODRH + 512 - 4 + 4)
        'JPEGの開始と最終塊のオフセット
        pStart = pintSizeHODRH + 512 - 4 + intSubStart + 8
        ' A trimmed end already includes +8+16. The untrimmed end is header+size, without the +8
        ' that PrSubSetJpgComment adds.
        If intSubEnd <> 0 Then
            pEnd = pintSizeHODRH + 512 - 4 + intSubEnd
        Else
            pEnd = pintSizeHODRH + 512 - 4 + intSize
        End If

        PrFncSearch_00dc(pArr, pPath, pMode, pStart, pEnd)
    End Sub

    '開始と終了の間にある,00dcのJPEGを引き出す
    Private Function PrFncSearch_00dc(ByVal pArr() As Byte, ByVal pPath As String, ByVal pMode As Integer, ByVal pStart As Integer, ByVal pEnd As Integer) As String
        Dim strTag As String
        Dim intj As Integer
        Dim intk As Integer
        Dim intNo As Integer
        Dim intHeader As Integer
        Dim intBrock As Integer
        Dim intSize As Integer
        Dim fsm As IO.FileMode
        Dim fsTemp As IO.FileStream

        ' The return value is never assigned after this line, so callers always receive Nothing.
        PrFncSearch_00dc = Nothing
        ' pMode 0 creates or truncates the file. Any other value appends, and FileMode.Append also
        ' creates a missing file.
        If pMode = 0 Then
            fsm = IO.FileMode.Create
        Else
            fsm = IO.FileMode.Append
        End If
        ' The stream is opened before Try, so a failure to open throws without reaching Finally.
        ' Once open, Finally closes it even if the scan throws.
        fsTemp = New IO.FileStream(pPath, fsm, IO.FileAccess.Write)
        Try

        ' The walk is a do-while over 16-byte entries from pStart. One entry is always read, even
        ' when pStart >= pEnd.
        intj = pStart
        Do
            strTag = Nothing
            For intNo = 0 To 3
                strTag = strTag & Chr(pArr(intj + intNo))
            Next
            'コレクトはEVの00dcあり
            If strTag = "00dc" Then
                ' This is the same pointer chain as the index copy: entry offset+512, skip the
                ' block, read the size, and the data starts 4 bytes on.
                intHeader = System.BitConverter.ToInt32(pArr, intj + 8) '99nnHDR位置
                intHeader = intHeader + 512
                intBrock = System.BitConverter.ToInt32(pArr, intHeader)
                intHeader = intHeader + intBrock + 8
                intSize = System.BitConverter.ToInt32(pArr, intHeader)
                intHeader = intHeader + 4

                ' Each of the CInt(intSize/256) steps writes mintArea104 bytes from the start of a
                ' 256-byte stride.
                For intk = 0 To CInt(intSize / 256) - 1
                    fsTemp.Write(pArr, intHeader + 256 * intk, mintArea104)
                Next
            End If
            intj = intj + 16
        Loop While (intj < pEnd)

        Finally
            fsTemp.Close()
        End Try


    End Function

    'PrFncSearch_00dc利用で枚数取得
    Private Function PrFncSearch_Index_00dc(ByVal pArr() As Byte) As String
        Dim strTag As String
        Dim intj As Integer
        Dim intk As Integer
        Dim intNo As Integer

        PrFncSearch_Index_00dc = Nothing

        ' Scanning starts at 8, past a chunk header, and steps in 16-byte entries to the end of
        ' the array.
        Dim intStartPoint As Integer = 8
        Dim intFarame As Integer = 0

        ' Counting runs only when event offsets exist. Otherwise intFrameCount keeps its earlier
        ' value, and Nothing is returned in every case.
        If Sys.structOfsAdr Is Nothing = False Then
            intj = intStartPoint
            Do

                strTag = Nothing
                For intNo = 0 To 3
                    strTag = strTag & Chr(pArr(intj + intNo))
                Next
                'コレクトはEVの00dcあり
                If strTag = "00dc" Then
                    ' Each "00dc" entry counts as one frame. Entries with other tags are not
                    ' counted.
                    intFarame += 1
                End If
                intj = intj + 16
            Loop While (intj < pArr.Length)

            ' For example, an array holding 8 header bytes and 160 entry bytes with ten "00dc"
            ' tags gives 10.
            Sys.MkAvi.intFrameCount = intFarame
        End If


    End Function

Private Sub PrSubMkJpgCommCsv(ByVal pPath As String, ByVal pMode As Integer, ByVal pstr As String)
    ' The text is written as Shift_JIS.
    Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
    Dim strView As String
    Dim intFpos As Integer

    '拡張子を変更する
    intFpos = pPath.IndexOf(DEF_SDFILE_EXTENSION)
    ' Everything from the first occurrence of DEF_SDFILE_EXTENSION onward is cut off. pPath must
    ' contain it: if it is absent, IndexOf returns -1 and Substring throws
    ' ArgumentOutOfRangeException.
    strView = pPath.Substring(0, intFpos)
    strView = strView & ".csv"

    ' pMode 0 overwrites the CSV file, and any other value appends to it. Both calls create the
    ' file if it is missing.
    If pMode = 0 Then
        System.IO.File.WriteAllText(strView, pstr, enc)
    Else
        System.IO.File.AppendAllText(strView, pstr, enc)
    End If

    strView = Nothing

End Sub

    Private Function PrFncMkSubData(ByRef pbytData() As Byte, ByVal pintStart As Integer) As Integer
        Dim ByteHeader() As Byte
        Dim intStart As Integer
        Dim intOffset As Integer

        ' The function returns 1 only after all writes succeed. Any exception, for example CByte
        ' on a value outside 0..255, leaves the buffer partly written.
        PrFncMkSubData = 0

        intOffset = pintStart

        ' Byte layout from pintStart: byte 0 record mode, bytes 1-3 graph maxima X/Y/Z, byte 4
        ' overwrite flag, byte 5 second record mode or 0. Bytes 6-7 are left untouched.
        ' PuSubReadSubData2 reads the same positions back.
        pbytData(intOffset) = CByte(Sys.MkAvi.intRecMode)
        pbytData(intOffset + 1) = CByte(HdGraph.intGMax_X)
        pbytData(intOffset + 2) = CByte(HdGraph.intGMax_Y)
        pbytData(intOffset + 3) = CByte(HdGraph.intGMax_Z)
        pbytData(intOffset + 4) = CByte(Sys.MkAvi.intOverWrite)
        ' The second record mode is stored only for model 4. Other models write 0, and
        ' PuSubReadSubData2 ignores the byte for them.
        If mintModel = 4 Then
            pbytData(intOffset + 5) = CByte(Sys.MkAvi.intRecMode2)
        Else
            pbytData(intOffset + 5) = CByte(0)
        End If

        ByteHeader = BitConverter.GetBytes(Sys.MkAvi.dblFramerate)
        System.Buffer.BlockCopy(ByteHeader, 0, pbytData, intOffset + 8, ByteHeader.Length)
        ByteHeader = Nothing

        ' lngDevTime is written at byte 16. PuSubReadSubData2 reads it back as Int64.
        ByteHeader = BitConverter.GetBytes(Sys.MkAvi.lngDevTime)
        System.Buffer.BlockCopy(ByteHeader, 0, pbytData, intOffset + 16, ByteHeader.Length)

        ' The event block is written only when event offsets exist. It holds a Double at +24 and
        ' Int32 values at +32 and +36, taken from the MkAvi.intArrayNo entry. PuSubReadSubData_Trg
        ' reads these three values at the same relative spacing (0, 8, 12) from DEF_AOF_CPCNT.
        If Sys.structOfsAdr Is Nothing = False Then
            'EVFILE作りにハイスピード設定を合わせる
            ByteHeader = Nothing
            ByteHeader = BitConverter.GetBytes(Sys.dblEventGMax(Sys.MkAvi.intArrayNo))
            System.Buffer.BlockCopy(ByteHeader, 0, pbytData, intOffset + 24, ByteHeader.Length)

            ByteHeader = Nothing
            ByteHeader = BitConverter.GetBytes(Sys.intEventSMax(Sys.MkAvi.intArrayNo))
            System.Buffer.BlockCopy(ByteHeader, 0, pbytData, intOffset + 32, ByteHeader.Length)

            ByteHeader = Nothing
            ByteHeader = BitConverter.GetBytes(Sys.intEventMode(Sys.MkAvi.intArrayNo))
            System.Buffer.BlockCopy(ByteHeader, 0, pbytData, intOffset + 36, ByteHeader.Length)

        End If

        ByteHeader = Nothing
        ByteHeader = Nothing

        PrFncMkSubData = 1
    End Function

    Public Sub PuSubReadSubData2(ByVal pbytData() As Byte, ByVal pintStart As Integer)

        Dim intOffset As Integer

        intOffset = pintStart

        ' These are the inverse of PrFncMkSubData's bytes 0-4. The graph maxima go to HdGraph_OUT,
        ' not HdGraph.
        Sys.MkAvi.intRecMode = pbytData(intOffset)
        HdGraph_OUT.intGMax_X = pbytData(intOffset + 1)
        HdGraph_OUT.intGMax_Y = pbytData(intOffset + 2)
        HdGraph_OUT.intGMax_Z = pbytData(intOffset + 3)
        Sys.MkAvi.intOverWrite = pbytData(intOffset + 4)

        ' Byte 5 is read only for model 4, matching the writer, which stores 0 for other models.
        If mintModel = 4 Then
            Sys.MkAvi.intRecMode2 = pbytData(intOffset + 5)
        End If

        Sys.MkAvi.dblFramerate = BitConverter.ToDouble(pbytData, intOffset + 8)
        Sys.MkAvi.lngDevTime = BitConverter.ToInt64(pbytData, intOffset + 16)

        '内部書き換えTotal時間を以前の値へ
        If lngTotalTime_Local <> 0 Then
            ' A nonzero lngTotalTime_Local replaces the stored device time; a value of 0 keeps the
            ' one read from the data.
            Sys.MkAvi.lngDevTime = lngTotalTime_Local
        End If


    End Sub


    Public Sub PuSubReadSubData_Trg(ByVal pPath As String, ByVal pintIndex As Integer)
        Dim pbytData() As Byte
        Dim intStart As Integer
        Dim intOffset As Integer

        ' The whole file is read to take 16 bytes at DEF_AOF_CPCNT. The file must be at least
        ' DEF_AOF_CPCNT+16 bytes long, or BitConverter throws.
        pbytData = IO.File.ReadAllBytes(pPath)
        intOffset = DEF_AOF_CPCNT

        ' pintIndex selects the event slot, so each of the three arrays must already have that
        ' index.
        Sys.dblEventGMax(pintIndex) = BitConverter.ToDouble(pbytData, intOffset)
        Sys.intEventSMax(pintIndex) = BitConverter.ToInt32(pbytData, intOffset + 8)
        Sys.intEventMode(pintIndex) = BitConverter.ToInt32(pbytData, intOffset + 12)

        pbytData = Nothing

        pbytData = Nothing
    End Sub

    Private Function PrFncConvGpsData(ByVal pData1 As String, ByVal pData2 As String) As String

        Dim intData1 As Integer '整数部
        Dim intData2 As Integer '分+秒部

        Dim dblData1 As Double
        Dim dblData2 As Double
        Dim dblData As Double
        Dim dblData3 As Double

        Try

            ' pData1's integer part is taken as whole degrees, its first two fractional digits as
            ' minutes, and pData2 as seconds ×100.
            intData1 = CInt(Fix(Val(pData1)))
            ' The fraction ×100 is rounded by CInt, so "35.40" gives 40 minutes even though the
            ' Double product comes out a little below 40.
            intData2 = CInt((Val(pData1) - intData1) * 100)
            ' For example, "1234" gives 12.34 seconds, so "35.40" with "1234" yields 35 +
            ' (2400+12.34)/3600, which formats as 35.670094.
            dblData2 = (Val(pData2) / 100)

            If intData1 < 100 Then
                dblData3 = intData1 + (intData2 * 60 + dblData2) / (60 * 60)
            Else
                dblData3 = intData1 + (intData2 * 60 + dblData2) / (60 * 60)
            End If
            ' The degrees are formatted with exactly six decimal places.
            PrFncConvGpsData = dblData3.ToString("0.000000")

        Catch ex As Exception
            ' On failure, whatever dblData3 holds is returned, which is "0.000000" if the
            ' exception came before it was set. A trace line is also written.
            PrFncConvGpsData = dblData3.ToString("0.000000")
            Trace.WriteLine("PrFncConvGpsData　NG")
        End Try

    End Function


End Module
