' Converts binary log blocks stored in system.sys into Shift_JIS CSV files: travel records, travel
' and parking event records, and parking records. Each exporter function reads the whole file and
' cuts out one block at a fixed offset. It checks that block against the checksum in its last four
' bytes and, on mismatch, retries the same block from system_b.sys; if both fail it shows a
' warning and returns False. A block that passes goes to a matching writer. The writer reads the
' first slot and the record count from Int16s at offsets 4 and 6, overwrites the CSV with a header
' row, then appends rows while walking the slots as a ring that wraps to slot 0. Record layouts,
' columns and ring sizes depend on mintModel (4 or other) and on whether the running assembly is
' named SmartDriveView2.
Imports System.IO
Imports System.Security.Permissions
Imports System.Text
Imports System.Windows.Forms.AxHost
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Menu
Imports Microsoft.Win32

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the travel block to pstrPath with one row per visited slot. Slots whose iKm byte is
    ''' not 1 still get a row, but every column after the power-on time is empty. For example, a
    ''' start of 998 with a count of 4 on a non-model-4 block visits slots 998, 999, 0 and 1.
    ''' </summary>
    Private Sub PrSubWrTravelData(ByVal pbytDat() As Byte, ByVal pstrPath As String)

        Const DEF_SEC_PER_MIN As Integer = 60

        Dim intRec As Integer
        Dim intRecCnt As Integer
        Dim i As Integer

        Dim strOnTime As String
        Dim strOffTime As String
        Dim strKm As String
        Dim strOnTimeA As String
        Dim strOffTimeA As String

        Dim iSDCardLogCnt As Integer
        Dim irecoffset As Integer
        Dim itempLogCnt As Integer

        Dim strTravelDataA As String

        Dim iKm As Integer

        Dim iContinueCntA As Integer
        Dim iContinueCntB As Integer
        Dim iContinueCntC As Integer
        Dim iContinueCntD As Integer

        Dim iEndLogCnt As Integer

        Dim strContinueCntA As String = ""
        Dim strContinueCntB As String = ""
        Dim strContinueCntC As String = ""
        Dim strContinueCntD As String = ""

        Dim strCountA As String
        Dim strCountB As String
        Dim strCountC As String
        Dim strCountD As String

        Dim encode As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")

        ' BitConverter reads in the machine's byte order. These two header Int16s give the first
        ' slot to emit and the number of slots to emit.
        intRec = BitConverter.ToInt16(pbytDat, 4)
        intRecCnt = BitConverter.ToInt16(pbytDat, 6)

        ' Only a count of exactly 0 returns early, and it does so before any file is created. A
        ' negative count still writes one row, because the loop decrements before it tests.
        If intRecCnt = 0 Then

            Exit Sub
        End If

        ' Header columns must match the row built below for the same case: five columns for
        ' SmartDriveView2, thirteen for model 4, nine otherwise. The assembly-name test takes
        ' precedence over the model.
        If My.Application.Info.AssemblyName = "SmartDriveView2" Then strTravelDataA = "電源ON時刻,電源OFF時刻,走行距離（km）,衝撃イベント回数,SWイベント回数" & vbCrLf Else If mintModel = 4 Then strTravelDataA = "電源ON時刻,電源OFF時刻,走行距離（km）,衝撃イベント回数,SWイベント回数,アイドリング時間,速度超過時間,速度超過回数,安全運転報知回数,あくび/閉眼の検出警報合計回数,わき見検出警報回数,タバコ/携帯電話の検出警報合計回数,継続的顔未検出回数" & vbCrLf Else strTravelDataA = "電源ON時刻,電源OFF時刻,走行距離（km）,衝撃イベント回数,SWイベント回数,アイドリング時間,速度超過時間,速度超過回数,安全運転報知回数" & vbCrLf
        ' WriteAllText replaces any existing file, so each export starts fresh; rows are then
        ' added one at a time with AppendAllText.
        File.WriteAllText(pstrPath, strTravelDataA, encode)

        ' Model 4 records start at byte 304 in 80-byte slots; other models start at byte 80 in
        ' 68-byte slots. Their 1500 or 1000 slots end at 120304 or 68080, inside the 120320-byte
        ' or 68096-byte blocks cut out by the exporters.
        If mintModel = 4 Then
            iSDCardLogCnt = 300 + 4
            itempLogCnt = &H50
        Else
            iSDCardLogCnt = 80
            itempLogCnt = 68
        End If

        i = intRec
        Do While (True)

            If mintModel = 4 Then
                ' Rows get the power-off, distance and counter columns only when this byte equals
                ' 1; its offset within the slot is +63 on model 4 and +67 otherwise.
                iKm = pbytDat(iSDCardLogCnt + 63 + i * itempLogCnt)
            Else
                iKm = pbytDat(iSDCardLogCnt + 67 + i * itempLogCnt)
            End If

            ' Timestamp layout: a flag byte at slot+0 must equal 2. It is followed by an Int16
            ' year at +2 and single bytes for month, day, hour, minute and second at +4 to +8. The
            ' output is yyyy/MM/dd, two spaces, HH:mm:ss; any other flag value gives the
            ' placeholder text.
            If pbytDat(iSDCardLogCnt + (i * itempLogCnt)) = 2 Then
                strOnTime = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 2 + i * itempLogCnt).ToString("0000") & "/" & pbytDat(iSDCardLogCnt + 2 + i * itempLogCnt + 2).ToString("00") & "/" & pbytDat(iSDCardLogCnt + 2 + i * itempLogCnt + 3).ToString("00") & "  " & pbytDat(iSDCardLogCnt + 2 + i * itempLogCnt + 4).ToString("00") & ":" & pbytDat(iSDCardLogCnt + 2 + i * itempLogCnt + 5).ToString("00") & ":" & pbytDat(iSDCardLogCnt + 2 + i * itempLogCnt + 6).ToString("00")
            Else
                strOnTime = "時刻情報がありません"
            End If

            If iKm = 1 Then
                ' The power-off time uses the same layout shifted by 12 bytes: the flag is at +12
                ' and the year at +14.
                If pbytDat(iSDCardLogCnt + 12 + i * itempLogCnt) = 2 Then
                    strOffTime = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 14 + i * itempLogCnt).ToString("0000") & "/" & pbytDat(iSDCardLogCnt + 14 + i * itempLogCnt + 2).ToString("00") & "/" & pbytDat(iSDCardLogCnt + 14 + i * itempLogCnt + 3).ToString("00") & "  " & pbytDat(iSDCardLogCnt + 14 + i * itempLogCnt + 4).ToString("00") & ":" & pbytDat(iSDCardLogCnt + 14 + i * itempLogCnt + 5).ToString("00") & ":" & pbytDat(iSDCardLogCnt + 14 + i * itempLogCnt + 6).ToString("00")
                Else
                    strOffTime = "時刻情報がありません"
                End If

                ' Distance is an Int32 at +24, shown to one decimal by truncating division rather
                ' than rounding. For example, 12345 gives "12" & "." & "3" = "12.3", and 999 gives
                ' "0.9".
                irecoffset = BitConverter.ToInt32(pbytDat, iSDCardLogCnt + 24 + i * itempLogCnt)
                strKm = (irecoffset \ 1000).ToString & "." & ((irecoffset Mod 1000) \ 100).ToString

                ' Durations are Int32 seconds at +28 and +32. From one hour up, the hour count is
                ' unpadded: 3725 gives "1:02:05". Below one hour the text starts with a literal
                ' "00:": 125 gives "00:02:05".
                irecoffset = BitConverter.ToInt32(pbytDat, iSDCardLogCnt + 28 + i * itempLogCnt)
                If irecoffset >= 3600 Then
                    strOnTimeA = (irecoffset \ 3600).ToString & ":" & ((irecoffset \ DEF_SEC_PER_MIN Mod DEF_SEC_PER_MIN)).ToString("00") & ":" & ((irecoffset Mod DEF_SEC_PER_MIN)).ToString("00")
                Else
                    strOnTimeA = "00:" & ((irecoffset \ DEF_SEC_PER_MIN Mod DEF_SEC_PER_MIN)).ToString("00") & ":" & ((irecoffset Mod DEF_SEC_PER_MIN)).ToString("00")
                End If

                irecoffset = BitConverter.ToInt32(pbytDat, iSDCardLogCnt + 32 + i * itempLogCnt)
                If irecoffset >= 3600 Then
                    strOffTimeA = (irecoffset \ 3600).ToString & ":" & ((irecoffset \ DEF_SEC_PER_MIN Mod DEF_SEC_PER_MIN)).ToString("00") & ":" & ((irecoffset Mod DEF_SEC_PER_MIN)).ToString("00")
                Else
                    strOffTimeA = "00:" & ((irecoffset \ DEF_SEC_PER_MIN Mod DEF_SEC_PER_MIN)).ToString("00") & ":" & ((irecoffset Mod DEF_SEC_PER_MIN)).ToString("00")
                End If

                ' The four Int16 counters at +36, +38, +40 and +42 are turned into text by
                ' implicit conversion. They are written out of order below: C and D come before
                ' the durations, A and B after them.
                strCountA = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 36 + i * itempLogCnt)
                strCountB = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 38 + i * itempLogCnt)
                strCountC = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 40 + i * itempLogCnt)
                strCountD = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 42 + i * itempLogCnt)

                ' Model 4 only: four single-byte counters sit at +76 to +79. A byte of 255, the
                ' largest value, is shown as text with the 以上 suffix instead of as a plain number.
                If mintModel = 4 Then
                    iContinueCntA = pbytDat(iSDCardLogCnt + 76 + i * itempLogCnt)
                    If iContinueCntA < 255 Then
                        strContinueCntA = iContinueCntA.ToString()
                    Else
                        strContinueCntA = "255以上"
                    End If
                    iContinueCntB = pbytDat(iSDCardLogCnt + 77 + i * itempLogCnt)
                    If iContinueCntB < 255 Then
                        strContinueCntB = iContinueCntB.ToString()
                    Else
                        strContinueCntB = "255以上"
                    End If
                    iContinueCntC = pbytDat(iSDCardLogCnt + 78 + i * itempLogCnt)
                    If iContinueCntC < 255 Then
                        strContinueCntC = iContinueCntC.ToString()
                    Else
                        strContinueCntC = "255以上"
                    End If
                    iContinueCntD = pbytDat(iSDCardLogCnt + 79 + i * itempLogCnt)
                    If iContinueCntD < 255 Then
                        strContinueCntD = iContinueCntD.ToString()
                    Else
                        strContinueCntD = "255以上"
                    End If
                End If
            Else
                ' Nothing concatenates as an empty string, so the row still goes out with only the
                ' power-on time filled in. The continue strings are reset so that values from an
                ' earlier slot do not leak into this row.
                strOffTime = Nothing
                strKm = Nothing
                strOnTimeA = Nothing
                strOffTimeA = Nothing
                strCountA = Nothing
                strCountB = Nothing
                strCountC = Nothing
                strCountD = Nothing

                iContinueCntA = 0
                iContinueCntB = 0
                iContinueCntC = 0
                iContinueCntD = 0

                strContinueCntA = ""
                strContinueCntB = ""
                strContinueCntC = ""
                strContinueCntD = ""
            End If


            ' Each branch must list the same columns, in the same order, as the header line chosen
            ' above.
            If My.Application.Info.AssemblyName = "SmartDriveView2" Then
                strTravelDataA = (strOnTime & "," & strOffTime & "," & strKm & "," & strCountC & "," & strCountD) & vbCrLf
            ElseIf mintModel = 4 Then
                strTravelDataA = (strOnTime & "," & strOffTime & "," & strKm & "," & strCountC & "," & strCountD & "," & strOnTimeA & "," & strOffTimeA & "," & strCountA & "," & strCountB & "," & strContinueCntA & "," & strContinueCntB & "," & strContinueCntC & "," & strContinueCntD) & vbCrLf
            Else
                strTravelDataA = (strOnTime & "," & strOffTime & "," & strKm & "," & strCountC & "," & strCountD & "," & strOnTimeA & "," & strOffTimeA & "," & strCountA & "," & strCountB) & vbCrLf
            End If

            ' Every visited slot produces a row here, unlike PrSubWrTravelData2, which drops slots
            ' whose iKm byte is not 1.
            File.AppendAllText(pstrPath, strTravelDataA, encode)

            ' This is the last slot index before wrapping to 0: 999 for 1000 slots, or 1499 for
            ' model 4's 1500 slots.
            iEndLogCnt = 999
            If mintModel = 4 Then
                iEndLogCnt = 1499
            End If
            ' The count is decremented before the wrap, so the loop stops after exactly intRecCnt
            ' rows for any positive count. A count larger than the slot total revisits slots.
            intRecCnt -= 1
            If intRecCnt <= 0 Then
                Exit Do
            End If
            If i >= iEndLogCnt Then
                i = 0
            Else
                i += 1
            End If

        Loop

    End Sub

    ''' <summary>
    ''' Exports travel data to pcsvPath through PrSubWrTravelData2. It returns False only when
    ''' neither system.sys nor system_b.sys passes the checksum. It returns True even when the
    ''' record count is zero and no CSV is created. Exceptions from reading the files or from
    ''' BlockCopy on a file that is too short propagate to the caller.
    ''' </summary>
    Public Function PuFncMkCsvTravel2(pcsvPath As String) As Boolean
        Dim encode As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
        Dim result As Boolean = False
        Dim bytAllDat() As Byte
        Dim bytTravelDat() As Byte
        Dim intTravelStart As Integer
        Dim intTravelEnd As Integer
        bytAllDat = System.IO.File.ReadAllBytes(Sys.strRootDir & "system.sys")

        ' Model 4 takes its start offset from intTravelLogStart, which is set outside this method;
        ' other models use the fixed 0x23000. The lengths 120320 and 68096 include the trailing
        ' four-byte checksum.
        If mintModel = 4 Then
            intTravelStart = intTravelLogStart
            intTravelEnd = intTravelStart + 120320
        Else
            intTravelStart = &H23000
            intTravelEnd = intTravelStart + 68096
        End If
        ' ReDim takes an upper bound, so the array is one byte longer than the block. That extra
        ' last byte stays 0 and is read by neither the checksum test nor the writer.
        ReDim bytTravelDat(intTravelEnd - intTravelStart)

        System.Buffer.BlockCopy(bytAllDat, intTravelStart, bytTravelDat, 0, intTravelEnd - intTravelStart)

        ' The UInt32 in the block's last four bytes must equal PrFncAddSum over the bytes before
        ' it. On mismatch, the same range is reloaded from system_b.sys at the same offset.
        If PrFncAddSum(bytTravelDat, 0, intTravelEnd - intTravelStart - 4) <> BitConverter.ToUInt32(bytTravelDat, intTravelEnd - intTravelStart - 4) Then
            Erase bytAllDat
            Erase bytTravelDat

            bytAllDat = System.IO.File.ReadAllBytes(Sys.strRootDir & "system_b.sys")
            ReDim bytTravelDat(intTravelEnd - intTravelStart)

            System.Buffer.BlockCopy(bytAllDat, intTravelStart, bytTravelDat, 0, intTravelEnd - intTravelStart)
            If PrFncAddSum(bytTravelDat, 0, intTravelEnd - intTravelStart - 4) <> BitConverter.ToUInt32(bytTravelDat, intTravelEnd - intTravelStart - 4) Then
                ' Both copies failed: the user is warned and result stays False. No CSV is created
                ' or changed.
                MessageBox.Show("運行データの異常を検出しました。" & vbCrLf & "本体にSDカードを挿入し、起動すると自動的に修復を行います。", "運行データ異常検出", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Erase bytAllDat
                Erase bytTravelDat

                Exit Function
            End If
        End If

        ' Only a block that passed the check reaches the writer.
        PrSubWrTravelData2(bytTravelDat, pcsvPath)

        result = True

        Erase bytAllDat
        Erase bytTravelDat

        Return (result)
    End Function


    ''' <summary>
    ''' Writes the travel block like PrSubWrTravelData, with the same ring walk and slot geometry,
    ''' but differs in three ways. It appends only slots whose iKm byte is 1. It splits each
    ''' timestamp into separate date and time columns unless the assembly is SmartDriveView2. It
    ''' adds speed columns and, for model 4, further counters and their total.
    ''' </summary>
    Private Sub PrSubWrTravelData2(ByVal pbytDat() As Byte, ByVal pstrPath As String)

        Const DEF_SEC_PER_MIN As Integer = 60

        Dim intRec As Integer
        Dim intRecCnt As Integer
        Dim i As Integer

        Dim strOnTime As String
        Dim strOffTime As String
        Dim strKm As String
        Dim strOnTimeA As String
        Dim strOffTimeA As String

        Dim strCount1 As String
        Dim strCount2 As String
        Dim strCount3 As String
        Dim strCount4 As String
        Dim strSokudo_Max As String
        Dim strSokudo_Ave As String
        Dim strDsm As String
        Dim strCount5 As String
        Dim strCount6 As String
        Dim strCount7 As String
        Dim strCount8 As String

        Dim intHit As Boolean
        Dim strTravelDataA As String

        Dim iKm As Integer
        Dim iSDCardLogCnt As Integer
        Dim itempLogCnt As Integer
        Dim iEndLogCnt As Integer
        Dim iTempCnt As Integer
        Dim irecoffset As Integer

        Dim encode As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")

        intRec = BitConverter.ToInt16(pbytDat, 4)
        intRecCnt = BitConverter.ToInt16(pbytDat, 6)

        ' A zero count returns before the file is created; a negative count behaves as in
        ' PrSubWrTravelData.
        If intRecCnt = 0 Then

            Exit Sub
        End If

        ' The non-SmartDriveView2 header has 18 columns. Rows reach 18 only because each timestamp,
        ' or its placeholder, supplies both a date column and a time column.
        If My.Application.Info.AssemblyName = "SmartDriveView2" Then strTravelDataA = "電源ON時刻,電源OFF時刻,走行距離（km）,衝撃イベント回数,SWイベント回数" & vbCrLf Else strTravelDataA = "電源ON日付,電源ON時刻,電源OFF日付,電源OFF時刻,走行距離（km）,衝撃イベント回数,SWイベント回数,アイドリング時間,速度超過時間,速度超過回数,安全運転報知回数,最大速度,平均速度,眠気警報,姿勢崩れ警報,閉眼警報,脇見警報,DSM警報合計回数" & vbCrLf
        File.WriteAllText(pstrPath, strTravelDataA, encode)


        If mintModel = 4 Then
            iSDCardLogCnt = 300 + 4
            itempLogCnt = &H50
        Else
            iSDCardLogCnt = 80
            itempLogCnt = 68
        End If


        i = intRec
        Do While (True)

            If mintModel = 4 Then
                iKm = pbytDat(iSDCardLogCnt + 63 + i * itempLogCnt)
            Else
                iKm = pbytDat(iSDCardLogCnt + 67 + i * itempLogCnt)
            End If

            ' Date and time are joined with a comma so they land in two columns. The placeholder
            ' carries its own trailing comma for the same reason, except under SmartDriveView2,
            ' whose single time column gets no comma.
            If pbytDat(iSDCardLogCnt + (i * itempLogCnt)) = 2 Then
                strOnTime = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 2 + i * itempLogCnt).ToString("0000") & "/" & pbytDat(iSDCardLogCnt + 2 + i * itempLogCnt + 2).ToString("00") & "/" & pbytDat(iSDCardLogCnt + 2 + i * itempLogCnt + 3).ToString("00") & "," & pbytDat(iSDCardLogCnt + 2 + i * itempLogCnt + 4).ToString("00") & ":" & pbytDat(iSDCardLogCnt + 2 + i * itempLogCnt + 5).ToString("00") & ":" & pbytDat(iSDCardLogCnt + 2 + i * itempLogCnt + 6).ToString("00")
            Else
                strOnTime = "時刻情報がありません" & If(My.Application.Info.AssemblyName = "SmartDriveView2", "", ",")
            End If

            If iKm = 1 Then
                If pbytDat(iSDCardLogCnt + 12 + i * itempLogCnt) = 2 Then
                    strOffTime = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 14 + i * itempLogCnt).ToString("0000") & "/" & pbytDat(iSDCardLogCnt + 14 + i * itempLogCnt + 2).ToString("00") & "/" & pbytDat(iSDCardLogCnt + 14 + i * itempLogCnt + 3).ToString("00") & "," & pbytDat(iSDCardLogCnt + 14 + i * itempLogCnt + 4).ToString("00") & ":" & pbytDat(iSDCardLogCnt + 14 + i * itempLogCnt + 5).ToString("00") & ":" & pbytDat(iSDCardLogCnt + 14 + i * itempLogCnt + 6).ToString("00")
                Else
                    strOffTime = "時刻情報がありません" & If(My.Application.Info.AssemblyName = "SmartDriveView2", "", ",")
                End If
                ' Distance and durations are formatted exactly as in PrSubWrTravelData, e.g. 12345
                ' gives "12.3" and 3725 gives "1:02:05".
                irecoffset = BitConverter.ToInt32(pbytDat, iSDCardLogCnt + 24 + i * itempLogCnt)
                strKm = (irecoffset \ 1000).ToString & "." & ((irecoffset Mod 1000) \ 100).ToString

                irecoffset = BitConverter.ToInt32(pbytDat, iSDCardLogCnt + 28 + i * itempLogCnt)
                If irecoffset >= 3600 Then
                    strOnTimeA = (irecoffset \ 3600).ToString & ":" & ((irecoffset \ DEF_SEC_PER_MIN Mod DEF_SEC_PER_MIN)).ToString("00") & ":" & ((irecoffset Mod DEF_SEC_PER_MIN)).ToString("00")
                Else
                    strOnTimeA = "00:" & ((irecoffset \ DEF_SEC_PER_MIN Mod DEF_SEC_PER_MIN)).ToString("00") & ":" & ((irecoffset Mod DEF_SEC_PER_MIN)).ToString("00")
                End If

                irecoffset = BitConverter.ToInt32(pbytDat, iSDCardLogCnt + 32 + i * itempLogCnt)
                If irecoffset >= 3600 Then
                    strOffTimeA = (irecoffset \ 3600).ToString & ":" & ((irecoffset \ DEF_SEC_PER_MIN Mod DEF_SEC_PER_MIN)).ToString("00") & ":" & ((irecoffset Mod DEF_SEC_PER_MIN)).ToString("00")
                Else
                    strOffTimeA = "00:" & ((irecoffset \ DEF_SEC_PER_MIN Mod DEF_SEC_PER_MIN)).ToString("00") & ":" & ((irecoffset Mod DEF_SEC_PER_MIN)).ToString("00")
                End If

                strCount1 = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 36 + i * itempLogCnt)
                strCount2 = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 38 + i * itempLogCnt)
                strCount3 = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 40 + i * itempLogCnt)
                strCount4 = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 42 + i * itempLogCnt)

                ' The speed pair is two Int16s at +68/+70 on model 4 and +62/+64 otherwise,
                ' written as bare numbers with no unit.
                If mintModel = 4 Then
                    strSokudo_Max = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 68 + i * itempLogCnt)
                    strSokudo_Ave = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 70 + i * itempLogCnt)
                Else
                    strSokudo_Max = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 62 + i * itempLogCnt)
                    strSokudo_Ave = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 64 + i * itempLogCnt)
                End If
                If mintModel = 4 Then
                    ' The model 4 Int16 counters at +48, +50 and +52 fill the next three columns.
                    ' strCount8 is the sum of the four Int16s at +54, +56, +58 and +60.
                    strCount5 = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 48 + i * itempLogCnt)
                    strCount6 = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 50 + i * itempLogCnt)
                    strCount7 = BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 52 + i * itempLogCnt)
                    iTempCnt = 0
                    For j As Integer = 0 To 6 Step 2
                        iTempCnt = iTempCnt + BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 54 + j + i * itempLogCnt)
                    Next j
                    strCount8 = iTempCnt

                    ' strDsm sums all seven Int16s from +48 to +60, so it always equals strCount5
                    ' + strCount6 + strCount7 + strCount8. For example, values 1, 2, 0, 3, 0, 1, 0
                    ' give strCount8 = 4 and strDsm = 7.
                    iTempCnt = 0
                    For j As Integer = 0 To 12 Step 2
                        iTempCnt = iTempCnt + BitConverter.ToInt16(pbytDat, iSDCardLogCnt + 48 + j + i * itempLogCnt)
                    Next j
                    strDsm = iTempCnt
                Else
                    ' Other models have no such fields. These columns are filled with 0 so the row
                    ' keeps the header's column count.
                    strCount5 = 0
                    strCount6 = 0
                    strCount7 = 0
                    strCount8 = 0
                    strDsm = 0
                End If
                ' intHit gates the append below; rows built for slots where it is False are
                ' discarded.
                intHit = True
            Else

                strOffTime = Nothing
                strKm = Nothing
                strOnTimeA = Nothing
                strOffTimeA = Nothing
                strCount1 = Nothing
                strCount2 = Nothing
                strCount3 = Nothing
                strCount4 = Nothing
                strSokudo_Max = Nothing
                strSokudo_Ave = Nothing
                strCount5 = Nothing
                strCount6 = Nothing
                strCount7 = Nothing
                strCount8 = Nothing
                strDsm = Nothing

                intHit = False
            End If

            ' For SmartDriveView2 the comma inside each timestamp is turned back into two spaces,
            ' so date and time share one column, matching the five-column header.
            If My.Application.Info.AssemblyName = "SmartDriveView2" Then
                strTravelDataA = (Strings.Replace(strOnTime, ",", "  ") & "," & Strings.Replace(strOffTime, ",", "  ") & "," & strKm & "," & strCount3 & "," & strCount4) & vbCrLf
            Else
                strTravelDataA = (strOnTime & "," & strOffTime & "," & strKm & "," & strCount3 & "," & strCount4 & "," & strOnTimeA & "," & strOffTimeA & "," & strCount1 & "," & strCount2 & "," & strSokudo_Max & "," & strSokudo_Ave & "," & strCount5 & "," & strCount6 & "," & strCount7 & "," & strCount8 & "," & strDsm) & vbCrLf
            End If

            ' Skipped slots still count toward intRecCnt below, so fewer than intRecCnt rows can
            ' be written.
            If intHit = True Then
                File.AppendAllText(pstrPath, strTravelDataA, encode)
            End If

            ' Wrap limits are the same as in PrSubWrTravelData: 1000 slots, or 1500 for model 4.
            iEndLogCnt = 999
            If mintModel = 4 Then
                iEndLogCnt = 1499
            End If

            intRecCnt -= 1
            If intRecCnt <= 0 Then
                Exit Do
            End If
            If i >= iEndLogCnt Then
                i = 0
            Else
                i += 1
            End If

        Loop

    End Sub

    ''' <summary>
    ''' Exports the travel event block through PrSubWrEventData with kind 0, which includes location
    ''' and speed columns. It uses the same checksum and system_b.sys fallback as PuFncMkCsvTravel2
    ''' and returns False only when both copies fail.
    ''' </summary>
    Private Function PrFncMkCsvEvent(ByVal pcsvPath As String) As Boolean

        Dim encode As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
        Dim result As Boolean = False
        Dim bytAllDat() As Byte
        Dim bytEvDat() As Byte
        Dim intEvStart As Integer
        Dim intEvEnd As Integer
        bytAllDat = System.IO.File.ReadAllBytes(Sys.strRootDir & "system.sys")

        ' Model 4 starts at intTravelEvLogStart, and other models at 0x33A00. The block length is
        ' 76288 on every model, so the checksum offset is fixed at 76284 = 76288 − 4.
        If mintModel = 4 Then
            intEvStart = intTravelEvLogStart
        Else
            intEvStart = &H33A00
        End If
        intEvEnd = intEvStart + 76288

        ' As in PuFncMkCsvTravel2, the array has one spare trailing byte that nothing reads.
        ReDim bytEvDat(intEvEnd - intEvStart)

        System.Buffer.BlockCopy(bytAllDat, intEvStart, bytEvDat, 0, intEvEnd - intEvStart)

        If PrFncAddSum(bytEvDat, 0, 76284) <> BitConverter.ToUInt32(bytEvDat, 76284) Then
            Erase bytAllDat
            Erase bytEvDat

            bytAllDat = System.IO.File.ReadAllBytes(Sys.strRootDir & "system_b.sys")
            ReDim bytEvDat(intEvEnd - intEvStart)

            System.Buffer.BlockCopy(bytAllDat, intEvStart, bytEvDat, 0, intEvEnd - intEvStart)
            If PrFncAddSum(bytEvDat, 0, 76284) <> BitConverter.ToUInt32(bytEvDat, 76284) Then
                MessageBox.Show("イベントデータの異常を検出しました。" & vbCrLf & "本体にSDカードを挿入し、起動すると自動的に修復を行います。", "イベントデータ異常検出", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Erase bytAllDat
                Erase bytEvDat

                Exit Function
            End If
        End If

        PrSubWrEventData(bytEvDat, pcsvPath, 0)

        result = True

        Erase bytAllDat
        Erase bytEvDat

        Return (result)

    End Function

    ''' <summary>
    ''' Works like PrFncMkCsvEvent, with two differences. On model 4 it reads from
    ''' intParkingEvLogStart, and the writer gets kind 1, which leaves out location and speed. On
    ''' other models it reads the same 0x33A00 block as PrFncMkCsvEvent.
    ''' </summary>
    Private Function PrFncMkCsvEventParking(ByVal pcsvPath As String) As Boolean

        Dim encode As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
        Dim result As Boolean = False
        Dim bytAllDat() As Byte
        Dim bytEvDat() As Byte
        Dim intEvStart As Integer
        Dim intEvEnd As Integer
        bytAllDat = System.IO.File.ReadAllBytes(Sys.strRootDir & "system.sys")

        If mintModel = 4 Then
            intEvStart = intParkingEvLogStart
        Else
            intEvStart = &H33A00
        End If

        intEvEnd = intEvStart + 76288

        ReDim bytEvDat(intEvEnd - intEvStart)

        System.Buffer.BlockCopy(bytAllDat, intEvStart, bytEvDat, 0, intEvEnd - intEvStart)

        If PrFncAddSum(bytEvDat, 0, 76284) <> BitConverter.ToUInt32(bytEvDat, 76284) Then
            Erase bytAllDat
            Erase bytEvDat

            bytAllDat = System.IO.File.ReadAllBytes(Sys.strRootDir & "system_b.sys")
            ReDim bytEvDat(intEvEnd - intEvStart)

            System.Buffer.BlockCopy(bytAllDat, intEvStart, bytEvDat, 0, intEvEnd - intEvStart)
            If PrFncAddSum(bytEvDat, 0, 76284) <> BitConverter.ToUInt32(bytEvDat, 76284) Then
                MessageBox.Show("イベントデータの異常を検出しました。" & vbCrLf & "本体にSDカードを挿入し、起動すると自動的に修復を行います。", "イベントデータ異常検出", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Erase bytAllDat
                Erase bytEvDat

                Exit Function
            End If
        End If

        PrSubWrEventData(bytEvDat, pcsvPath, 1)

        result = True

        Erase bytAllDat
        Erase bytEvDat

        Return (result)

    End Function


    ''' <summary>
    ''' Writes the event block as CSV. On every model the block holds 1000 slots of 76 bytes
    ''' starting at byte 272; they end at 76272, before the checksum at 76284. Slots are walked as a
    ''' ring from the header's start slot for the header's count. pintKind 0 writes nine columns
    ''' including latitude, longitude and speed; any other value writes the six-column form.
    ''' </summary>
    Private Sub PrSubWrEventData(ByVal pbytDat() As Byte, ByVal pstrPath As String, ByVal pintKind As Integer)

        Dim intRec As Integer
        Dim intRecCnt As Integer
        Dim i As Integer

        Dim strEvKindA As String
        Dim strTime As String
        Dim strGpsIdoA As String
        Dim strGpsKeidoA As String
        Dim strAccX As String
        Dim strAccY As String
        Dim strAccZ As String
        Dim strAccC As String
        Dim strSpeedA As String

        Dim strEvKind() As String
        Dim strEventA As String

        Dim encode As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")

        ' These tables map the event-type byte to a label. Model 4 has 19 entries (indexes 0–18);
        ' other models have 8 (indexes 0–7).
        If mintModel = 4 Then
            strEvKind = New String() {"安全運転報知", "衝撃検出(運行中)", "衝撃検出(駐車中)", "車載機要求", "手動スイッチ", "速度超過", "運転時間超過", "急加速", "急減速", "外部入力", "あくび検出警報", "眠気検出", "閉眼検出警報", "閉眼検出警報", "タバコ検出警報", "わき見検出警報", "単調運転検出警報", "携帯電話検出警報", "継続的顔未検出"}
        Else
            strEvKind = New String() {"安全運転報知", "衝撃検出", "車載機要求", "手動スイッチ", "速度超過", "運転時間超過", "急加速", "急減速"}
        End If

        ' The ring header is read as in the travel writers; a zero count returns before any file
        ' is created.
        intRec = BitConverter.ToInt16(pbytDat, 4)
        intRecCnt = BitConverter.ToInt16(pbytDat, 6)

        If intRecCnt = 0 Then
            Exit Sub
        End If

        ' The header choice must match the row format picked by the same pintKind test near the
        ' end of the loop.
        If pintKind = 0 Then
            strEventA = "発生種別,発生時刻,発生場所（緯度）,発生場所（経度）,発生時加速度_前後（X）,発生時加速度_左右（Y）,発生時加速度_上下（Z）,発生時加速度_合成（C）,発生時速度" & vbCrLf
        Else
            strEventA = "発生種別,発生時刻,発生時加速度_前後（X）,発生時加速度_左右（Y）,発生時加速度_上下（Z）,発生時加速度_合成（C）," & vbCrLf
        End If
        File.WriteAllText(pstrPath, strEventA, encode)

        i = intRec
        Do While (True)
            Try
                ' The event-type byte is at slot+0. A value of 11 is always given the undefined
                ' label, even though the model 4 table has an entry at index 11. A value past the
                ' end of the table throws IndexOutOfRangeException, which the Catch turns into the
                ' same label; on other models this happens for 8 or more.
                If pbytDat(272 + (i * 76)) <> 11 Then
                    strEvKindA = strEvKind(pbytDat(272 + (i * 76)))
                Else
                    strEvKindA = "未定義イベント"
                End If
            Catch ex As Exception
                strEvKindA = "未定義イベント"
            End Try

            ' The time flag at +4 must equal 2. It is followed by an Int16 year at +6 and single
            ' bytes for month, day, hour, minute and second at +8 to +12, in the same text format
            ' as the travel times.
            If pbytDat(276 + (i * 76)) = 2 Then
                strTime = BitConverter.ToInt16(pbytDat, 278 + (i * 76)).ToString("0000") & "/" & pbytDat(278 + (i * 76) + 2).ToString("00") & "/" & pbytDat(278 + (i * 76) + 3).ToString("00") & "  " & pbytDat(278 + (i * 76) + 4).ToString("00") & ":" & pbytDat(278 + (i * 76) + 5).ToString("00") & ":" & pbytDat(278 + (i * 76) + 6).ToString("00")
            Else
                strTime = "時刻情報がありません"
            End If

            ' Position columns get real values only when the byte at +16 equals 1.
            If pbytDat(288 + (i * 76)) = 1 Then

                ' Each coordinate is written as the character byte (+28 for latitude, +40 for
                ' longitude), a space, then PrFncConvGPSData's result. That function takes an
                ' Int32 in hundredths (+20 or +32) formatted "000.00" and an Int32 (+24 or +36)
                ' formatted "0000". For example, 13945 and 3000 become "139.45" and "3000", then
                ' "139.758333".
                strGpsIdoA = Chr(pbytDat(300 + (i * 76))).ToString & " " & PrFncConvGPSData(CSng(BitConverter.ToInt32(pbytDat, 292 + (i * 76)) / 100).ToString("000.00"), BitConverter.ToInt32(pbytDat, 296 + (i * 76)).ToString("0000"))

                strGpsKeidoA = Chr(pbytDat(312 + (i * 76))).ToString & " " & PrFncConvGPSData(CSng(BitConverter.ToInt32(pbytDat, 304 + (i * 76)) / 100).ToString("000.00"), BitConverter.ToInt32(pbytDat, 308 + (i * 76)).ToString("0000"))
            Else
                strGpsIdoA = "緯度情報がありません"
                strGpsKeidoA = "経度情報がありません"
            End If

            ' Each acceleration axis is an Int16 in hundredths of G (+46, +48, +50), so -125
            ' becomes "-1.25 G".
            strAccX = CSng(BitConverter.ToInt16(pbytDat, 318 + (i * 76)) / 100).ToString("#0.00") & " G"
            strAccY = CSng(BitConverter.ToInt16(pbytDat, 320 + (i * 76)) / 100).ToString("#0.00") & " G"
            strAccZ = CSng(BitConverter.ToInt16(pbytDat, 322 + (i * 76)) / 100).ToString("#0.00") & " G"
            ' The combined value is the square root of the Int32 at +52, read in hundredths of G:
            ' 10000 gives 100, which is written as "1.00 G".
            strAccC = CSng(Math.Sqrt(BitConverter.ToInt32(pbytDat, 324 + (i * 76))) / 100).ToString("##0.00") & " G"

            ' The speed flag byte is at +56, and any nonzero value enables the Int16 at 0x14A −
            ' 272 = +58, shown in km/h.
            If pbytDat(328 + (i * 76)) >= 1 Then
                strSpeedA = (BitConverter.ToInt16(pbytDat, &H14A + (i * 76))).ToString("###0") & " km/h"
            Else
                strSpeedA = "速度情報がありません"
            End If

            ' Kind 1 rows leave out latitude, longitude and speed even though they were computed
            ' above.
            If pintKind = 0 Then
                strEventA = strEvKindA & "," & strTime & "," & strGpsIdoA & "," & strGpsKeidoA & "," & strAccX & "," & strAccY & "," & strAccZ & "," & strAccC & "," & strSpeedA & vbCrLf
            Else
                strEventA = strEvKindA & "," & strTime & "," & strAccX & "," & strAccY & "," & strAccZ & "," & strAccC & vbCrLf
            End If

            File.AppendAllText(pstrPath, strEventA, encode)

            intRecCnt -= 1
            If intRecCnt <= 0 Then
                Exit Do
            End If
            ' The event ring always wraps after slot 999, regardless of model.
            If i >= 999 Then
                i = 0
            Else
                i += 1
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Exports the parking log block to CSV through PrSubWrParkingData. It uses the same checksum
    ''' test and system_b.sys fallback as the other exporters and returns True once the writer has
    ''' run.
    ''' </summary>
    Private Function PrFncMkCsvParking(ByVal pcsvPath As String) As Boolean

        Dim encode As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
        Dim result As Boolean = False
        Dim bytAllDat() As Byte
        Dim bytParkingDat() As Byte
        Dim intParkingLogStart As Integer
        Dim intParkingLogEnd As Integer
        bytAllDat = System.IO.File.ReadAllBytes(Sys.strRootDir & "system.sys")

        ' Block bounds are set only for model 4: the start comes from mdlAvi.intParkingLogStart
        ' and the length is 90112, with the checksum in the last four bytes. The local
        ' intParkingLogStart hides the member of the same name, so the mdlAvi qualifier is needed
        ' to reach it.
        If mintModel = 4 Then
            intParkingLogStart = mdlAvi.intParkingLogStart
            intParkingLogEnd = intParkingLogStart + 90112
        End If
        ReDim bytParkingDat(intParkingLogEnd - intParkingLogStart)

        System.Buffer.BlockCopy(bytAllDat, intParkingLogStart, bytParkingDat, 0, intParkingLogEnd - intParkingLogStart)

        ' The UInt32 in the last four bytes must equal PrFncAddSum over the bytes before it, as in
        ' PuFncMkCsvTravel2.
        If PrFncAddSum(bytParkingDat, 0, intParkingLogEnd - intParkingLogStart - 4) <> BitConverter.ToUInt32(bytParkingDat, intParkingLogEnd - intParkingLogStart - 4) Then
            Erase bytAllDat
            Erase bytParkingDat

            bytAllDat = System.IO.File.ReadAllBytes(Sys.strRootDir & "system_b.sys")
            ReDim bytParkingDat(intParkingLogEnd - intParkingLogStart)

            System.Buffer.BlockCopy(bytAllDat, intParkingLogStart, bytParkingDat, 0, intParkingLogEnd - intParkingLogStart)
            If PrFncAddSum(bytParkingDat, 0, intParkingLogEnd - intParkingLogStart - 4) <> BitConverter.ToUInt32(bytParkingDat, intParkingLogEnd - intParkingLogStart - 4) Then
                MessageBox.Show("運行データの異常を検出しました。" & vbCrLf & "本体にSDカードを挿入し、起動すると自動的に修復を行います。", "運行データ異常検出", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Erase bytAllDat
                Erase bytParkingDat

                Exit Function
            End If
        End If

        PrSubWrParkingData(bytParkingDat, pcsvPath)

        result = True

        Erase bytAllDat
        Erase bytParkingDat

        Return (result)
    End Function


    ''' <summary>
    ''' Writes parking records as CSV from 60-byte slots starting at byte 96: 1000 slots, or 1500 on
    ''' model 4. These end at 60096 or 90096, within the 90108 bytes before the checksum. Each row
    ''' holds the start time, end time, an end-reason label and an Int16 value.
    ''' </summary>
    Private Sub PrSubWrParkingData(ByVal pbytDat() As Byte, ByVal pstrPath As String)


        Dim intRec As Integer
        Dim intRecCnt As Integer
        Dim i As Integer

        Dim strStartTime As String
        Dim strEndTime As String
        Dim strEndJudgeA As String
        Dim strEndGps As String
        Dim strEventA As String

        Dim iAddTemp As Integer
        Dim iTempLogCnt As Integer
        Dim iEndLogCnt As Integer

        Dim strEndJudge() As String

        Dim encode As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")

        ' The table is indexed by the end-reason byte. Entries 4 and 5 are empty, so those values
        ' produce an empty column. Values of 14 and above throw IndexOutOfRangeException, which
        ' this method does not catch.
        strEndJudge = New String() {"なし", "IG_OFF", "IG_ON", "設定時間経過", "", "", "SW長押し", "ｽﾗｲﾄﾞSW_REC", "ﾊﾞｯﾃﾘｰ電圧低下", "ｻﾌﾞ通信ﾘｾｯﾄ判定", "ｻﾌﾞ電源ONﾓｰﾄﾞ異常", "SDﾌｫｰﾏｯﾄ異常", "+B_OFF", "異常"}

        intRec = BitConverter.ToInt16(pbytDat, 4)
        intRecCnt = BitConverter.ToInt16(pbytDat, 6)

        If intRecCnt = 0 Then
            Exit Sub
        End If

        strEventA = "開始時刻,終了時刻,終了判定,衝撃イベント回数," & vbCrLf
        File.WriteAllText(pstrPath, strEventA, encode)

        iAddTemp = 96
        iTempLogCnt = 60

        i = intRec
        Do While (True)

            ' The start time uses a flag at +0 (must equal 2), an Int16 year at +2 and bytes at +4
            ' to +8. The end time below uses the same layout at +12 and +14.
            If pbytDat(iAddTemp + (i * iTempLogCnt)) = 2 Then
                strStartTime = BitConverter.ToInt16(pbytDat, iAddTemp + 2 + i * iTempLogCnt).ToString("0000") & "/" & pbytDat(iAddTemp + 2 + i * iTempLogCnt + 2).ToString("00") & "/" & pbytDat(iAddTemp + 2 + i * iTempLogCnt + 3).ToString("00") & "  " & pbytDat(iAddTemp + 2 + i * iTempLogCnt + 4).ToString("00") & ":" & pbytDat(iAddTemp + 2 + i * iTempLogCnt + 5).ToString("00") & ":" & pbytDat(iAddTemp + 2 + i * iTempLogCnt + 6).ToString("00")
            Else
                strStartTime = "時刻情報がありません"
            End If

            If pbytDat(iAddTemp + 12 + i * iTempLogCnt) = 2 Then
                strEndTime = BitConverter.ToInt16(pbytDat, iAddTemp + 14 + i * iTempLogCnt).ToString("0000") & "/" & pbytDat(iAddTemp + 14 + i * iTempLogCnt + 2).ToString("00") & "/" & pbytDat(iAddTemp + 14 + i * iTempLogCnt + 3).ToString("00") & "  " & pbytDat(iAddTemp + 14 + i * iTempLogCnt + 4).ToString("00") & ":" & pbytDat(iAddTemp + 14 + i * iTempLogCnt + 5).ToString("00") & ":" & pbytDat(iAddTemp + 14 + i * iTempLogCnt + 6).ToString("00")
            Else
                strEndTime = "時刻情報がありません"
            End If

            ' The end-reason byte is at +28.
            strEndJudgeA = strEndJudge(pbytDat(iAddTemp + 28 + i * iTempLogCnt))

            ' The fourth column is the Int16 at +40, turned into text by implicit conversion.
            strEndGps = BitConverter.ToInt16(pbytDat, iAddTemp + 40 + i * iTempLogCnt)

            strEventA = strStartTime & "," & strEndTime & "," & strEndJudgeA & "," & strEndGps & vbCrLf
            File.AppendAllText(pstrPath, strEventA, encode)

            ' Wrap limits are the same as the travel writers: 1000 slots, or 1500 for model 4.
            iEndLogCnt = 999
            If mintModel = 4 Then
                iEndLogCnt = 1499
            End If

            ' The count is decremented before the wrap, so a positive count yields exactly that
            ' many rows.
            intRecCnt -= 1
            If intRecCnt <= 0 Then
                Exit Do
            End If
            If i >= iEndLogCnt Then
                i = 0
            Else
                i += 1
            End If
        Loop


    End Sub

    ''' <summary>
    ''' Converts a degrees-and-minutes string plus a hundredths-of-seconds string into
    ''' decimal-degree text with six decimals. In pData1, the integer part is whole degrees and the
    ''' two decimals are whole minutes; pData2 divided by 100 gives seconds.
    ''' </summary>
    Private Function PrFncConvGPSData(ByVal pData1 As String, ByVal pData2 As String) As String

        Dim idData1H As Integer
        Dim idata1L As Integer
        Dim dData2 As Double
        Dim dData3 As Double
        Dim strData As String

        ' Fix truncates toward zero, and CInt rounds the minute part, so a floating-point result
        ' such as 44.9999 still gives 45. Val reads only a leading number and uses "." as the
        ' decimal point.
        idData1H = CInt(Fix(Val(pData1)))
        idata1L = CInt((Val(pData1) - idData1H) * 100)
        dData2 = Val(pData2) / 100

        ' The result is degrees + (minutes × 60 + seconds) / 3600. For example, "139.45" and
        ' "3000" give 139 + (2700 + 30) / 3600 = 139.758333. Both branches compute this same sum.
        If idData1H < 100 Then
            dData3 = idData1H + ((idata1L * 60) + dData2) / 3600
        Else
            dData3 = idData1H + ((idata1L * 60) + dData2) / 3600
        End If

        ' The format pads to at least three integer digits, so 35.5 becomes "035.500000".
        strData = dData3.ToString("000.000000")

        Return (strData)

    End Function

End Class
