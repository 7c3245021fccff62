Imports System.Threading
Partial Module mdlAvi
    ''' <summary>
    ''' AVIデータのない動画でも50/60fpsの別なくAVIヘッダーを作成するように修正
    ''' </summary>
    Private Function PrFncSetHeader(ByVal pArr() As Byte, ByRef pAvi() As Byte, ByVal pintCamNo As Integer, ByRef pintStart As Integer, ByVal pintMax As Integer) As Integer
        Dim PrTmpStr(4) As Byte
        Dim pintRec As Integer
        Dim pintRtn As Integer = -1
        Dim pintNextOfs As Integer
        Dim pintAriff As Integer
        Dim pintAhdr As Integer
        Dim pintAhdr_Frame As Integer
        Dim pintkekka As Integer
        Dim i As Integer = 0
        ' pintStart is the offset of this block's header inside pArr, and every header and
        ' sub-header field below is read relative to it.
        pintNextOfs = 0 + pintStart
        ' A Nothing pAvi marks the first block, so a new header is built from the template.
        ' Otherwise this block's values are merged into the header that already exists in pAvi.
        If pAvi Is Nothing Then
RETRY_POINT:
            Try
                ' Camera 0 gets a buffer large enough for the whole stitched movie. Any other
                ' camera number only needs a 1024-byte header buffer.
                If pintCamNo = 0 Then
                    ' Up to 8 joined segments share a fixed 100 MiB buffer. Above that the size
                    ' grows by DEF_AVI_FILE_SIZE_SW for each segment; for example, pintMax = 10
                    ' asks for ten times that constant.
                    If pintMax <= 8 Then  '<= 8.5m
                        pAvi = New Byte(104857600 - 1) {}   '100M
                    Else
                        pAvi = New Byte(DEF_AVI_FILE_SIZE_SW * pintMax - 1) {}  '8.5m * 連続で繋げるavi数
                    End If
                Else
                    pAvi = New Byte(1023) {}  'page add用
                End If
            Catch ex As Exception
                ' If allocation throws, the code sleeps 20 ms, pumps messages and forces a
                ' collection, then retries up to nine times. After the ninth failure pAvi is still
                ' Nothing, so the copy below throws, the memory warning is shown and the
                ' application ends.
                If i < 9 Then
                    Thread.Sleep(20)   '20ms wait
                    Application.DoEvents()
                    GC.Collect()
                    i += 1
                    GoTo RETRY_POINT
                End If

            End Try

            Try
                ' The 512-byte header template from resources fills pAvi(0..511). The copies that
                ' follow patch individual fields of that template in place.
                Buffer.BlockCopy(My.Resources.AviHeader_m, 0, pAvi, 0, 512)
            Catch ex As Exception
                MessageBox.Show("メモリ不足のため、このアプリケーションを実行できません。" & vbCrLf & _
                                         "他のアプリケーションを終了して空きメモリ容量を増やしてから、再実行してください。",
                                         "空きメモリが不足しています", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End

            End Try

            ' pintAhdr keeps the block header start. Recording-mode and G-max bytes are read
            ' relative to it even after pintNextOfs moves on to the camera sub-header.
            pintAhdr = pintNextOfs
            ' Event state 7 places the camera sub-header at fixed offsets, 192 for the front
            ' camera and 256 for the rear. All other states use the DEF_HOF_FCAMADR or
            ' DEF_HOF_RCAMADR constant.
            If pintCamNo = 0 Then '速度対応 2017 
                If Sys.intEventState = 7 Then
                    pintNextOfs = pintNextOfs + 192 '速度対応
                Else
                    pintNextOfs = pintNextOfs + DEF_HOF_FCAMADR
                End If
            Else
                If Sys.intEventState = 7 Then
                    pintNextOfs = pintNextOfs + 256 '速度対応
                Else
                    pintNextOfs = pintNextOfs + DEF_HOF_RCAMADR
                End If

            End If
            ' Each 4-byte sub-header field is copied unchanged to the template offset named in its
            ' trailing comment. Some fields go to two places, for example the frame count to both
            ' 0x30 and DEF_AVH_ALLFRC2, so the later merge must update both copies.
            Buffer.BlockCopy(pArr, pintNextOfs + 0, pAvi, &H4, &H4)    ' Ofs to dwMicroSecPerFrame
            Buffer.BlockCopy(pArr, pintNextOfs + &H4, pAvi, &H20, &H4)    ' Ofs to dwMaxBytesPerSec
            Buffer.BlockCopy(pArr, pintNextOfs + &H8, pAvi, &H24, &H4)    ' Ofs to dwPaddingGranularity
            Buffer.BlockCopy(pArr, pintNextOfs + &HC, pAvi, &H30, &H4)    ' Ofs to dwTotalFrames
            Buffer.BlockCopy(pArr, pintNextOfs + &HC, pAvi, DEF_AVH_ALLFRC2, &H4)    ' Ofs to dwTotalFrames
            Buffer.BlockCopy(pArr, pintNextOfs + &H14, pAvi, &H3C, &H4)    ' Ofs to dwSuggestedBufferSize
            Buffer.BlockCopy(pArr, pintNextOfs + &H14, pAvi, &H90, &H4)    ' Ofs to dwSuggestedBufferSize
            Buffer.BlockCopy(pArr, pintNextOfs + &H24, pAvi, &H40, &H4)    ' Ofs to biWidth
            Buffer.BlockCopy(pArr, pintNextOfs + &H24, pAvi, &HB0, &H4)    ' Ofs to biWidth
            Buffer.BlockCopy(pArr, pintNextOfs + &H28, pAvi, &H44, &H4)    ' Ofs to biHeight
            Buffer.BlockCopy(pArr, pintNextOfs + &H28, pAvi, &HB4, &H4)    ' Ofs to biHeight
            Buffer.BlockCopy(pArr, pintNextOfs + DEF_HOF_CODEC, pAvi, &H70, &H4)    ' Ofs to biCompression
            Buffer.BlockCopy(pArr, pintNextOfs + DEF_HOF_CODEC, pAvi, &HBC, &H4)    ' Ofs to biCompression
            ' Sub-header bytes 48, 52, 56 and 24 land at template offsets 128, 132, 268 and 504.
            Buffer.BlockCopy(pArr, pintNextOfs + 48, pAvi, 128, 4)     '記録時間
            Buffer.BlockCopy(pArr, pintNextOfs + 52, pAvi, 132, 4)    'フレームレート
            Buffer.BlockCopy(pArr, pintNextOfs + 56, pAvi, 268, 4)     'フレームレート
            Buffer.BlockCopy(pArr, pintNextOfs + 24, pAvi, 504, 4)     '日付時刻
            ' When the recording-mode byte is zero, a JUNK chunk is inserted. Model 4 reads that
            ' byte at header+0x2C0+8; other models read it at DEF_HOF_RECMOD+1. The 16-bit value
            ' 0x00C0 = 192 at offset 16 sets the list size, and in RIFF terms a list starting at
            ' 12 then ends at 20+192 = 0xD4, where the JUNK chunk is written.
            If mintModel = 4 Then
                If pArr(pintAhdr + &H2C0 + 8) = 0 Then
                    pAvi(16) = &HC0   'add JUNK,128+64  '
                    pAvi(17) = 0
                    ' Clears 0xD4..0x13F so no template bytes remain inside the new chunk.
                    For x As Integer = &HD4 To &H13F
                        pAvi(x) = 0
                    Next
                    Buffer.BlockCopy(System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes("JUNK"), 0, pAvi, &HD4, 4)
                    ' Bytes 0x18 and 0x01 form the little-endian size 0x118 = 280. The JUNK
                    ' payload therefore spans 0xDC to 0x1F4 (500), just before the date field at
                    ' 504.
                    pAvi(&HD8) = &H18 '24
                    pAvi(&HD9) = 1
                End If
            Else
                ' Same JUNK insertion as the model 4 branch, but it tests the byte after
                ' DEF_HOF_RECMOD.
                If pArr(pintAhdr + DEF_HOF_RECMOD + 1) = 0 Then
                    pAvi(16) = &HC0   'add JUNK,128+64  '
                    pAvi(17) = 0
                    For x As Integer = &HD4 To &H13F
                        pAvi(x) = 0
                    Next
                    Buffer.BlockCopy(System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes("JUNK"), 0, pAvi, &HD4, 4)
                    pAvi(&HD8) = &H18 '24
                    pAvi(&HD9) = 1
                End If
            End If
            ' Only camera 0 writes the shared Sys.MkAvi values. This keeps the rear-camera pass
            ' from overwriting the front camera's frame rate and mode.
            If pintCamNo = 0 Then  '先に
                With Sys.MkAvi
                    .intFramerate = CInt(1000000 / BitConverter.ToInt32(pArr, pintNextOfs + &H4))
                    If mintModel = 4 Then
                        If Sys.intEventState = 6 Or Sys.intEventState = 7 Then
                            ' In event states 6 and 7 the weight-16 term is the bitwise And of two
                            ' header bytes. intRecMode2 also uses a fixed 2 as its low term
                            ' instead of a header byte.
                            .intRecMode = (pArr(pintAhdr + &H2C0 + 56) + pArr(pintAhdr + &H2C0 + 56 - 1) * 4 + (pArr(pintAhdr + &H2C0 + 56 + 1) And pArr(pintAhdr + &H2C0 + 7 + 1)) * 16)
                            .intRecMode2 = (2 + pArr(pintAhdr + &H2C0 + 53 - 1) * 4 + (pArr(pintAhdr + &H2C0 + 56 + 1) And pArr(pintAhdr + &H2C0 + 7 + 1)) * 16)
                        Else
                            .intRecMode = (pArr(pintAhdr + &H2C0 + 7) + pArr(pintAhdr + &H2C0 + 7 - 1) * 4 + pArr(pintAhdr + &H2C0 + 7 + 1) * 16)
                            .intRecMode2 = (pArr(pintAhdr + &H2C0 + 53) + pArr(pintAhdr + &H2C0 + 53 - 1) * 4 + pArr(pintAhdr + &H2C0 + 7 + 1) * 16)
                        End If
                    Else
                        ' Mode packing: byte at DEF_HOF_RECMOD + byte before it × 4 + byte after
                        ' it × 16. For example, bytes (before, at, after) = (1, 1, 0) give 1+4+0 =
                        ' 5. The low two bits, tested later as intRecMode And 3, come from the
                        ' middle byte when it is below 4.
                        .intRecMode = (pArr(pintAhdr + DEF_HOF_RECMOD) + pArr(pintAhdr + DEF_HOF_RECMOD - 1) * 4 + pArr(pintAhdr + DEF_HOF_RECMOD + 1) * 16)
                    End If
                    .dblFramerate = 1000000 / BitConverter.ToInt32(pArr, pintNextOfs + &H4)
                End With
            End If

            ' The G-max bytes sit relative to the block header start, so pintNextOfs is moved back
            ' there. The first block sets HdGraph outright; later blocks only raise it.
            pintNextOfs = pintAhdr
            With HdGraph
                If mintModel = 4 Then
                    .intGMax_X = pArr(pintNextOfs + 786)
                    .intGMax_Y = pArr(pintNextOfs + 788)
                    .intGMax_Z = pArr(pintNextOfs + 790)
                Else
                    .intGMax_X = pArr(pintNextOfs + DEF_HOF_GMAX_X)
                    .intGMax_Y = pArr(pintNextOfs + DEF_HOF_GMAX_Y)
                    .intGMax_Z = pArr(pintNextOfs + DEF_HOF_GMAX_Z)
                End If
            End With
        Else

            'formbuffer

            pintAhdr = pintNextOfs
            ' Merge path. The sub-header is located the same way as for the first block, but its
            ' fields are folded into the existing pAvi header instead of replacing it.
            If pintCamNo = 0 Then  '先に
                If Sys.intEventState = 7 Then
                    pintNextOfs = pintNextOfs + 192 '速度対応
                Else
                    pintNextOfs = pintNextOfs + DEF_HOF_FCAMADR
                End If
            Else
                If Sys.intEventState = 7 Then
                    pintNextOfs = pintNextOfs + 256 '速度対応
                Else
                    pintNextOfs = pintNextOfs + DEF_HOF_RCAMADR
                End If
            End If


            ' A block whose frame count is zero returns -1 and leaves pAvi and HdGraph unchanged.
            If BitConverter.ToInt32(pArr, pintNextOfs + &HC) = 0 Then   'Replace is 2017
                Return pintRtn
            End If
            pintAhdr_Frame = BitConverter.ToInt32(pArr, pintNextOfs + &HC)  'Parameter changed to BitConverter.ToInt32 @ 2016/07/05
            pintkekka = BitConverter.ToInt32(pAvi, &H30)

            ' Frame counts are summed across blocks and written to both count fields. For example,
            ' an existing 300 plus this block's 150 stores 450 at 0x30 and at DEF_AVH_ALLFRC2.
            MI2BArr(pintAhdr_Frame + pintkekka, pAvi, &H30)
            MI2BArr(pintAhdr_Frame + pintkekka, pAvi, DEF_AVH_ALLFRC2)

            ' The values at 0x24 and 0x3C/0x90 are not summed. Each keeps the largest value seen
            ' over all merged blocks.
            pintAhdr_Frame = BitConverter.ToInt32(pArr, pintNextOfs + 8)  '長さ
            pintkekka = BitConverter.ToInt32(pAvi, &H24)   'BitConverter  reverse Length of frame modified @ 2016/07/05
            If pintAhdr_Frame > pintkekka Then
                MI2BArr(pintAhdr_Frame, pAvi, &H24)
            End If

            pintAhdr_Frame = BitConverter.ToInt32(pArr, pintNextOfs + &H14)   'BitConverter  reverse Length of frame modified @ 2016/07/05
            pintkekka = BitConverter.ToInt32(pAvi, &H3C)
            If pintAhdr_Frame > pintkekka Then
                MI2BArr(pintAhdr_Frame, pAvi, &H3C)
                MI2BArr(pintAhdr_Frame, pAvi, &H90)
            End If
            pintNextOfs = pintAhdr
            ' Running maximum of each G-max byte over all merged blocks.
            With HdGraph

                If mintModel = 4 Then
                    If pArr(pintNextOfs + 786) > .intGMax_X Then
                        .intGMax_X = pArr(pintNextOfs + 786)
                    End If
                    If pArr(pintNextOfs + 788) > .intGMax_Y Then
                        .intGMax_Y = pArr(pintNextOfs + 788)
                    End If
                    If pArr(pintNextOfs + 790) > .intGMax_Z Then
                        .intGMax_Z = pArr(pintNextOfs + 790)
                    End If
                Else
                    If pArr(pintNextOfs + DEF_HOF_GMAX_X) > .intGMax_X Then
                        .intGMax_X = pArr(pintNextOfs + DEF_HOF_GMAX_X)
                    End If
                    If pArr(pintNextOfs + DEF_HOF_GMAX_Y) > .intGMax_Y Then
                        .intGMax_Y = pArr(pintNextOfs + DEF_HOF_GMAX_Y)
                    End If
                    If pArr(pintNextOfs + DEF_HOF_GMAX_Z) > .intGMax_Z Then
                        .intGMax_Z = pArr(pintNextOfs + DEF_HOF_GMAX_Z)
                    End If
                End If
            End With
        End If
        ' Both branches reset pintNextOfs to pintAhdr, so this reads the 16-bit value at block
        ' header + 0x1C. The early exit above is the only path that returns -1.
        pintRtn = BitConverter.ToInt16(pArr, pintNextOfs + &H1C)  ' is image size >3M or else less than 3M
        Return pintRtn
    End Function
    ''' <summary>
    ''' When Sys.structOfsAdr is set, PrFncSearch_Index_00dc is run over pArr. The resulting
    ''' Sys.MkAvi.intFrameCount then replaces, rather than adds to, both total-frame fields. The
    ''' function returns 1 in both cases.
    ''' </summary>
    Private Function PrFncSetHeader_Trg_AllFrame(ByRef pAvi() As Byte, ByVal pArr() As Byte, ByVal pintCnt As Integer) As Integer    'Parameter changed to BitConverter.ToInt32 @ 2016/07/05
        Dim pintRtn As Integer = -1
        Dim pintFrms As Integer
        If Sys.structOfsAdr Is Nothing Then
        Else
            Call PrFncSearch_Index_00dc(pArr)
            pintFrms = Sys.MkAvi.intFrameCount
            MI2BArr(pintFrms, pAvi, &H30)
            MI2BArr(pintFrms, pAvi, DEF_AVH_ALLFRC2)
        End If
        pintRtn = 1
        Return pintRtn
    End Function
    'Get Image Size @ 2016/11/11　
    '-------- Modified on 2016/02/26 -------- Start
    Private Sub PrSubSetMovidx(ByVal pArr() As Byte, ByRef pAvi() As Byte, ByRef pIdx() As Byte, ByVal pintCamNo As Integer, ByRef pintStart As Integer)
        ' Appends one block to the shared outputs. Its movie data goes into pAvi at
        ' intAvi_Next_Offset, its index entries go into bytIdx1 (and bytIdx2 for the rear camera)
        ' with offsets rebased, and per-frame data from each 00dc entry goes into bytOutPut. All
        ' the *_Next_Offset fields carry over between calls, so blocks must be passed in playback
        ' order.
        Dim i As Integer
        Dim pintIdx1Ofs As Integer
        Dim pintIdx1Cnt As Integer
        Dim pintIdx1Sz As Integer
        Dim pintIdx1NxtOfs As Integer
        Dim pintIdx2Ofs As Integer
        Dim pintIdx2Cnt As Integer
        Dim pintIdx2Sz As Integer
        Dim pintIdx2NxtOfs As Integer

        ' Buffers are created only on the first call. That call's camera number alone decides
        ' whether bytIdx2 exists, and every rear-index step below is gated on it.
        If bytIdx1 Is Nothing Then
            bytIdx1 = New Byte(DEF_AVI_IDX1_SIZE - 1) {}  '4M
            If pintCamNo = 0 Then   '前面
                bytIdx2 = Nothing
            Else
                bytIdx2 = New Byte(DEF_AVI_IDX1_SIZE - 1) {}
            End If
        End If

        Dim pintMovOfs As Integer
        pintMovOfs = 0 + pintStart        '開始オフセット　
        pintMovOfs = pintMovOfs + DEF_HOF_FCAMADR         '前面動画　　 
        ' Sub-header +0x18 gives the movie byte count, and +0x1C and +0x20 give the index offset
        ' and size. The offset and size are relative to the data start at pArr(512).
        pintIdx1Cnt = BitConverter.ToInt32(pArr, pintMovOfs + &H18) - 4   'ブロックトータルバイト数(4バイト取り除き) Parameter  BitConverter @ 2016/07/05
        pintIdx1Ofs = BitConverter.ToInt32(pArr, pintMovOfs + &H1C)  ' Parameter  BitConverter @ 2016/07/05
        pintIdx1Sz = BitConverter.ToInt32(pArr, pintMovOfs + &H20)   ' Parameter  BitConverter @ 2016/07/05
        pintIdx1NxtOfs = pintIdx1Ofs + pintIdx1Sz                   '次IDX1オフセット

        ' The index follows the movie data starting at 512+count, so scanning stops at
        ' 512+count+size. For example, count 1000000 and size 4816 give 1005328.
        pintIdx1NxtOfs = pintIdx1Cnt + 512 + pintIdx1Sz               '次IDX1オフセット
        If Not bytIdx2 Is Nothing Then
            pintMovOfs = 0 + pintStart
            ' Here the rear sub-header is read at the fixed offset 128.
            pintMovOfs = pintMovOfs + 128        '後面動画　　
            pintIdx2Ofs = BitConverter.ToInt32(pArr, pintMovOfs + &H1C)   ' Parameter  BitConverter @ 2016/07/05
            pintIdx2Sz = BitConverter.ToInt32(pArr, pintMovOfs + &H20)     ' Parameter  BitConverter @ 2016/07/05
            pintIdx2NxtOfs = pintIdx2Ofs + pintIdx2Sz                   '次IDX1オフセット
        End If

        '追加する
        If bytOutPut Is Nothing Then
            bytOutPut = New Byte(DEF_AVI_DATA_SIZE - 1) {}  '16M
        End If
        Dim pintNextOutPut As Integer
        ' Output resumes where the previous block stopped, so frames from successive blocks land
        ' back to back.
        pintNextOutPut = intOutPut_Next_Offset

        Dim pintAddOfs As Integer
        Dim pintTmpStr As String
        Dim pintTmp As Integer
        Dim cnt As Integer
        Dim pintChkImage As Integer

        ' The extra 8 skips the index chunk's id and size, leaving pintAddOfs on the first 16-byte
        ' entry.
        pintAddOfs = pintIdx1Cnt + 512 + 8

RETRY_POINT:

        pintTmpStr = Nothing
        pintTmp = 0

        For pintTmp = 0 To 3

            ' Builds the entry's four-character id from its raw bytes.
            pintTmpStr = pintTmpStr + Chr(pArr(pintAddOfs + pintTmp))

        Next


        ' For a 00dc entry, the value at entry+8 is an offset from pArr(512). The 32-bit value
        ' found there is skipped along with 8 more bytes to reach a second length-prefixed area,
        ' whose data starts 4 bytes further on.
        If pintTmpStr = "00dc" Then
            pintTmp = BitConverter.ToInt32(pArr, pintAddOfs + 8)   ' Parameter  BitConverter @ 2016/07/05
            pintTmp = pintTmp + 512            '+8でよい

            pintChkImage = BitConverter.ToInt32(pArr, pintTmp)     ' Parameter  BitConverter @ 2016/07/05

            pintTmp = pintTmp + pintChkImage + 8
            'Get Image Size @ 2016/11/11  pArr(pintTmp) is byte to Int32
            pintChkImage = BitConverter.ToInt32(pArr, pintTmp)
            pintTmp = pintTmp + 4    'ofs取得

            ' One copy of mintArea104 bytes is taken per 256-byte step. CType rounds half to even,
            ' so a length of 640 (2.5) gives 2 copies and 896 (3.5) gives 4.
            For cnt = 0 To CType(pintChkImage / 256, Integer) - 1


                Buffer.BlockCopy(pArr, pintTmp + (256 * (cnt + 0)), bytOutPut, pintNextOutPut, mintArea104)
                pintNextOutPut = pintNextOutPut + mintArea104
            Next

        End If

        'Exit loop
        pintAddOfs = pintAddOfs + &H10  '16byte
        If pintAddOfs >= pintIdx1NxtOfs Then
            GoTo END_SKIP_POINT
        End If
        GoTo RETRY_POINT

END_SKIP_POINT:

        'Save paused Buff
        intOutPut_Next_Offset = pintNextOutPut

        'データはどうする？
        Buffer.BlockCopy(pArr, 512, pAvi, intAvi_Next_Offset, pintIdx1Cnt)
        ' The first block copies its index whole, including the 8-byte chunk header.
        If intIdx_Next_Offset = 0 Then
            Buffer.BlockCopy(pArr, 512 + pintIdx1Ofs, pIdx, intIdx_Next_Offset, pintIdx1Sz)
            intIdx_Next_Offset = pintIdx1Sz
            If Not bytIdx2 Is Nothing Then
                Buffer.BlockCopy(pArr, 512 + pintIdx2Ofs, bytIdx2, intIdx2_Next_Offset, pintIdx2Sz)
                intIdx2_Next_Offset = pintIdx2Sz
            End If
        Else
            '相対を変換する 
            Buffer.BlockCopy(pArr, 512 + pintIdx1Ofs + 8, pIdx, intIdx_Next_Offset, pintIdx1Sz - 8)  ' Cut Header 8 byte 
            ' Later blocks drop that header, then add intAvi_Next_Offset − 512 to each entry's
            ' offset field at +8. For example, an offset of 4 appended at 700000 becomes 699492,
            ' so the entry points into the combined movie.
            For i = 0 To CType(pintIdx1Sz / 16, Integer) - 1
                MI2BArr(BitConverter.ToInt32(bytIdx1, intIdx_Next_Offset + 8 + (16 * i)) + intAvi_Next_Offset - 512, bytIdx1, intIdx_Next_Offset + 8 + (16 * i))
            Next
            intIdx_Next_Offset += pintIdx1Sz - 8
            ' Rewrites the chunk size at bytes 4–7 as the bytes used minus the 8-byte header. For
            ' example, 4816 plus 4808 gives 9624 used, stored as 9616.
            MI2BArr(intIdx_Next_Offset - 8, bytIdx1, 4)            '総容量をあげておく Cut Buff Size 
            If Not bytIdx2 Is Nothing Then
                Buffer.BlockCopy(pArr, 512 + pintIdx2Ofs + 8, bytIdx2, intIdx2_Next_Offset, pintIdx2Sz - 8) ' Cut Header 8 byte 
                For i = 0 To CType(pintIdx2Sz / 16, Integer) - 1
                    MI2BArr(BitConverter.ToInt32(bytIdx2, intIdx2_Next_Offset + 8 + (16 * i)) + intAvi_Next_Offset - 512, bytIdx2, intIdx2_Next_Offset + 8 + (16 * i))
                Next
                intIdx2_Next_Offset += pintIdx2Sz - 8
                MI2BArr(intIdx2_Next_Offset - 8, bytIdx2, 4)            '総容量をあげておく Cut Buff Size 
            End If
        End If
        ' Advances the movie write position by this block's data length. The next block's data
        ' copy and offset rebasing depend on this value.
        intAvi_Next_Offset += pintIdx1Cnt

        Return


    End Sub
    ''' <summary>
    ''' Works the same as PrSubSetMovidx, with two differences. For model 4 in event state 7 the
    ''' front sub-header is read at 192. The number of copies per frame also depends on
    ''' Sys.MkAvi.intRecMode, which PrFncSetHeader must have set beforehand.
    ''' </summary>
    Private Sub PrSubSetMovidx_Parking(ByVal pArr() As Byte, ByRef pAvi() As Byte, ByRef pIdx() As Byte, ByVal pintCamNo As Integer, ByRef pintStart As Integer)
        Dim i As Integer
        Dim pintIdx1Ofs As Integer
        Dim pintIdx1Cnt As Integer
        Dim pintIdx1Sz As Integer
        Dim pintIdx1NxtOfs As Integer
        Dim pintIdx2Ofs As Integer
        Dim pintIdx2Cnt As Integer
        Dim pintIdx2Sz As Integer
        Dim pintIdx2NxtOfs As Integer

        If bytIdx1 Is Nothing Then
            bytIdx1 = New Byte(DEF_AVI_IDX1_SIZE - 1) {}  '4M
            If pintCamNo = 0 Then   '前面
                bytIdx2 = Nothing
            Else
                bytIdx2 = New Byte(DEF_AVI_IDX1_SIZE - 1) {}
            End If
        End If

        Dim pintMovOfs As Integer
        pintMovOfs = 0 + pintStart     '開始オフセット　A20-29　N
        ' Both conditions must hold. Model 4 in any other state still uses DEF_HOF_FCAMADR.
        If mintModel = 4 And Sys.intEventState = 7 Then  'Re-assembly A20
            pintMovOfs = pintMovOfs + 192
        Else
            pintMovOfs = pintMovOfs + DEF_HOF_FCAMADR         '前面動画　　 
        End If
        pintIdx1Cnt = BitConverter.ToInt32(pArr, pintMovOfs + &H18) - 4   'ブロックトータルバイト数(4バイト取り除き)  Parameter  BitConverter @ 2016/07/05
        pintIdx1Ofs = BitConverter.ToInt32(pArr, pintMovOfs + &H1C)      '  Parameter  BitConverter @ 2016/07/05
        pintIdx1Sz = BitConverter.ToInt32(pArr, pintMovOfs + &H20)    ' Parameter  BitConverter @ 2016/07/05

        pintIdx1NxtOfs = pintIdx1Ofs + pintIdx1Sz                   '次IDX1オフセット
        pintIdx1NxtOfs = pintIdx1Cnt + 512 + pintIdx1Sz               '次IDX1オフセット
        If Not bytIdx2 Is Nothing Then
            pintMovOfs = 0 + pintStart
            pintMovOfs = pintMovOfs + 128        '後面動画　　
            pintIdx2Ofs = BitConverter.ToInt32(pArr, pintMovOfs + &H1C)   '  Parameter  BitConverter @ 2016/07/05
            pintIdx2Sz = BitConverter.ToInt32(pArr, pintMovOfs + &H20)      '  Parameter  BitConverter @ 2016/07/05
            pintIdx2NxtOfs = pintIdx2Ofs + pintIdx2Sz                   '次IDX1オフセット
        End If


        '追加する
        If bytOutPut Is Nothing Then
            bytOutPut = New Byte(DEF_AVI_DATA_SIZE - 1) {}  '16M
        End If
        Dim pintNextOutPut As Integer
        pintNextOutPut = intOutPut_Next_Offset

        Dim pintAddOfs As Integer
        Dim pintTmpStr As String
        Dim pintTmp As Integer
        Dim cnt As Integer
        Dim pintChkImage As Integer

        pintAddOfs = pintIdx1Cnt + 512 + 8

RETRY_POINT:

        pintTmpStr = Nothing
        pintTmp = 0

        For pintTmp = 0 To 3

            pintTmpStr = pintTmpStr + Chr(pArr(pintAddOfs + pintTmp))

        Next

        If pintTmpStr = "00dc" Then

            pintTmp = BitConverter.ToInt32(pArr, pintAddOfs + 8)    '  Parameter  BitConverter @ 2016/07/05         Memthod Modified 
            pintTmp = pintTmp + 512            '+8でよい
            pintChkImage = BitConverter.ToInt32(pArr, pintTmp)    '  Parameter  BitConverter @ 2016/07/05
            pintTmp = pintTmp + pintChkImage + 8
            pintChkImage = BitConverter.ToInt32(pArr, pintTmp)  'Memthod Modified  '  Parameter  BitConverter @ 2016/07/05
            pintTmp = pintTmp + 4    'ofs取得


            ' Low bits 3 take one copy per 256-byte step, as PrSubSetMovidx does.
            If (Sys.MkAvi.intRecMode And 3) = 3 Then
                For cnt = 0 To CType(pintChkImage / 256, Integer) - 1
                    Buffer.BlockCopy(pArr, pintTmp + (256 * (cnt + 0)), bytOutPut, pintNextOutPut, mintArea104)
                    pintNextOutPut = pintNextOutPut + mintArea104  'Memthod Modified
                Next
            ElseIf Sys.intEventState = 7 And (Sys.MkAvi.intRecMode And 3) = 0 Then   '7Fps No Save A14 code
                Buffer.BlockCopy(pArr, pintTmp + 0, bytOutPut, pintNextOutPut, mintArea104)
                pintNextOutPut = pintNextOutPut + mintArea104  'Memthod Modified
                Buffer.BlockCopy(pArr, pintTmp + 0, bytOutPut, pintNextOutPut, mintArea104)
                pintNextOutPut = pintNextOutPut + mintArea104  'Memthod Modified
            Else   '通常
                ' For all other modes each 256-byte step is written twice, which doubles this
                ' block's output length compared with mode 3.
                For cnt = 0 To CType(pintChkImage / 256, Integer) - 1
                    Buffer.BlockCopy(pArr, pintTmp + (256 * (cnt + 0)), bytOutPut, pintNextOutPut, mintArea104)
                    pintNextOutPut = pintNextOutPut + mintArea104  'Memthod Modified
                    Buffer.BlockCopy(pArr, pintTmp + (256 * (cnt + 0)), bytOutPut, pintNextOutPut, mintArea104)
                    pintNextOutPut = pintNextOutPut + mintArea104  'Memthod Modified
                Next

            End If
        End If

        'skip
        pintAddOfs = pintAddOfs + &H10  '16byte
        If pintAddOfs >= pintIdx1NxtOfs Then
            GoTo END_SKIP_POINT
        End If
        GoTo RETRY_POINT

END_SKIP_POINT:
        intOutPut_Next_Offset = pintNextOutPut
        'データはどうする？
        Buffer.BlockCopy(pArr, 512, pAvi, intAvi_Next_Offset, pintIdx1Cnt)
        If intIdx_Next_Offset = 0 Then
            Buffer.BlockCopy(pArr, 512 + pintIdx1Ofs, pIdx, intIdx_Next_Offset, pintIdx1Sz)
            intIdx_Next_Offset = pintIdx1Sz
            If Not bytIdx2 Is Nothing Then
                Buffer.BlockCopy(pArr, 512 + pintIdx2Ofs, bytIdx2, intIdx2_Next_Offset, pintIdx2Sz)
                intIdx2_Next_Offset = pintIdx2Sz
            End If
        Else
            '相対を変換する 
            Buffer.BlockCopy(pArr, 512 + pintIdx1Ofs + 8, pIdx, intIdx_Next_Offset, pintIdx1Sz - 8)  ' Cut Header 8 byte 
            For i = 0 To CType(pintIdx1Sz / 16, Integer) - 1
                MI2BArr(BitConverter.ToInt32(bytIdx1, intIdx_Next_Offset + 8 + (16 * i)) + intAvi_Next_Offset - 512, bytIdx1, intIdx_Next_Offset + 8 + (16 * i))
            Next
            intIdx_Next_Offset += pintIdx1Sz - 8
            MI2BArr(intIdx_Next_Offset - 8, bytIdx1, 4)            '総容量をあげておく Cut Buff Size 
            If Not bytIdx2 Is Nothing Then
                Buffer.BlockCopy(pArr, 512 + pintIdx2Ofs + 8, bytIdx2, intIdx2_Next_Offset, pintIdx2Sz - 8) ' Cut Header 8 byte 
                For i = 0 To CType(pintIdx2Sz / 16, Integer) - 1
                    MI2BArr(BitConverter.ToInt32(bytIdx2, intIdx2_Next_Offset + 8 + (16 * i)) + intAvi_Next_Offset - 512, bytIdx2, intIdx2_Next_Offset + 8 + (16 * i))
                Next
                intIdx2_Next_Offset += pintIdx2Sz - 8
                MI2BArr(intIdx2_Next_Offset - 8, bytIdx2, 4)            '総容量をあげておく Cut Buff Size 
            End If
        End If
        ' Moves the shared movie offset past this block's data so the next block appends after it.
        intAvi_Next_Offset += pintIdx1Cnt

    End Sub

End Module
