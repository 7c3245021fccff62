' Turns the frame records in bytDspData and JpgComm into on-screen status: text labels, switch
' icons, level-meter bars and painted G-sensor and DSM curves. PrSubSort rebuilds parallel key and
' item arrays from Tbl_Sort_Data and sorts them together. PrSubJpgCommentDspOut turns a frame
' number into a byte offset with PuFncGetStartNo and reads each field through PuFnc* helpers;
' PrSubJpgCommentDspOut_Wink repeats only the switch-icon part. The two paint routines walk the
' frames in steps of 100 and move the x position by gintGrStep/10 per step, drawing curves or
' event markers on the PaintEventArgs they are given. Form-level state such as intOldTrackNo,
' blnGraphchange, picgraphFlg and arrPreCkbFlg carries over between calls.
Option Strict Off
Option Explicit On

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    ' データ配列

    'ナビゲーションで移動した場合の対応

    '前回の状態の保持

    'グラフのトラックからの移動の検知




    Private Sub PrSubSort(ByVal pintDir As Integer)

        ' PrSubSetSortData must run first because it reallocates SortG_Data and SortArrayNo from
        ' the current Tbl_Sort_Data. A pintDir of 1 uses the default ordering, and any other value
        ' passes the Descend comparer.
        Call PrSubSetSortData()
        'STEP2データソート
        Call PrSubArraySort(SortG_Data, SortArrayNo, pintDir)

    End Sub


    '*************************************************************************************
    '関数名       :PrSubSetSortData
    '機能         :データをソート用に再定義する
    '返り値       :
    '機能説明     :field Tbl_Sort_Dataに格納されているデータをソート用に再定義する
    '備考         :
    '*************************************************************************************
    Private Sub PrSubSetSortData()

        Dim intLoop As Integer

        'データの確保
        ReDim SortArrayNo(Tbl_Sort_Data.Length - 1)
        ' ReDim without Preserve throws away earlier contents, so each call rebuilds both arrays
        ' at the current table size. An empty Tbl_Sort_Data gives an upper bound of -1, which
        ' makes zero-length arrays, and the loop below then does not run.
        ReDim SortG_Data(Tbl_Sort_Data.Length - 1)

        'ソート用データの作成
        For intLoop = 0 To Tbl_Sort_Data.Length - 1
            ' Index intLoop in both arrays comes from the same row, so each G value stays paired
            ' with its ArrayNo until the sort.
            With Tbl_Sort_Data(intLoop)
                SortG_Data(intLoop) = .G_Val
                SortArrayNo(intLoop) = .ArrayNo
            End With
        Next

    End Sub

    ''' <summary>
    ''' Array.Sort(keys, items) moves pItem in step with pKey, so after the call SortArrayNo lists
    ''' array numbers in the order of their G values. The keys are String, so they compare as text
    ''' and not as numbers: "10" sorts before "9".
    ''' </summary>
    Private Sub PrSubArraySort(ByVal pKey() As String, ByVal pItem() As String, ByVal pintDir As Integer)

        Dim DescObj As New Descend
        If pintDir = 1 Then
            Array.Sort(pKey, pItem)
        Else
            Array.Sort(pKey, pItem, DescObj)
        End If

    End Sub

    Private Sub PrSubJpgCommentDspOut(pNo As Integer)

        Dim intX_Pos As Integer = 0
        Dim intY_Pos As Integer = 0
        Dim intZ_Pos As Integer = 0
        Dim strDrive As String
        Dim StartNo As Integer
        Dim intno As Integer
        Dim intDtNo As Integer

        StartNo = PuFncGetStartNo(pNo)
        ' An offset at or past the end of the buffer leaves every label and icon showing the
        ' previous frame.
        If StartNo >= bytDspData.Length Then Exit Sub

        ' A red status label marks the data-creation state. In that state the info text turns
        ' yellow and shows progress instead of the track count.
        If (SBLbl_Status.ForeColor <> Color.Red) Then
            LblDspInfo.ForeColor = Color.White
            ' mstrFileName holds a zero-based track number as text, and intSaveNo is the last
            ' zero-based index, so both get +1 for display. For example, "2" with intSaveNo 4
            ' shows "Track No.  3  /  5".
            LblDspInfo.Text = "Track No.  " & (CInt(mstrFileName) + 1).ToString & "  /  " & (Sys.MkAvi.intSaveNo + 1).ToString & vbNewLine & PuFncGetTime(bytDspData, StartNo)
        Else
            intno = Sys.structFileNo(0, Sys.MkAvi.intArrayNo).intEvent
            ' Ceiling division gives how many connected files intno events fill. If
            ' DEF_CNT_FILE_CONNECT were 10, intno 30 gives 3 through the exact branch and intno 25
            ' gives Fix(2.5)+1 = 3.
            If intno Mod DEF_CNT_FILE_CONNECT = 0 Then
                intDtNo = CInt(intno / DEF_CNT_FILE_CONNECT)
            Else
                intDtNo = Fix(intno / DEF_CNT_FILE_CONNECT) + 1
            End If
            LblDspInfo.ForeColor = Color.Yellow
            LblDspInfo.Text = "No. " & (CInt(mstrFileName) + 1).ToString & " ﾃﾞｰﾀ作成中(" & (Sys.MkAvi.intSaveNo + 1).ToString & "/" & intDtNo.ToString & ")" & vbNewLine & _
                PuFncGetTime(bytDspData, StartNo)
        End If

        'ナビゲーションで移動した場合の対応
        intNowTrackNo = CInt(mstrFileName) + 1
        ' PrSubSetDisplayCkb(0) runs once per track change, not on every frame, because
        ' intOldTrackNo keeps the last track shown.
        If (intOldTrackNo <> intNowTrackNo) Then
            Call PrSubSetDisplayCkb(0)
            intOldTrackNo = intNowTrackNo
        End If

        LblDspSpd.Text = PuFncGetSpeed(bytDspData, StartNo)
        LblDspSpd.BringToFront()
        ' LblDsp copies the colour chosen above, so it is white normally and yellow while data is
        ' being created.
        LblDsp.ForeColor = LblDspInfo.ForeColor

        '▽DSポイント表示コメント(各軸)
        LblDsp.Text = PuFncGetGsenX(bytDspData, StartNo, intX_Pos) & vbNewLine _
                    & PuFncGetGsenY(bytDspData, StartNo, intY_Pos) & vbNewLine _
                    & PuFncGetGsenZ(bytDspData, StartNo, intZ_Pos)

        '▽GPS中の場合、測位中マークを表示
        If PuFncGetGps(bytDspData, StartNo) = "測位中" Then

            ' The GPS icon is visible only when the helper returns exactly the text "測位中". Any
            ' other text hides it.
            PicGps.Image = My.Resources.GpsRecv
            PicGps.Visible = True

        Else

            PicGps.Image = My.Resources.GpsNone
            PicGps.Visible = False

        End If

        '▽同期スイッチ(1:OFF/0:ON)を表示
        If PuFncGetBrk(bytDspData, StartNo) = 1 Then
            PicBrk.Image = My.Resources.Brk_On
        Else
            PicBrk.Image = My.Resources.Brk_Off
        End If
        PicBrk.Refresh()

        '▽ウィンク(左目)スイッチ(1:OFF/0:ON)を表示
        If PuFncGetWinkL(bytDspData, StartNo) = 1 Then
            PicWinkL.Image = My.Resources.wink_l_on
        Else
            PicWinkL.Image = My.Resources.wink_l_off
        End If
        PicWinkL.Refresh()

        '▽ウィンク(右目)スイッチ(1:OFF/0:ON)を表示
        If PuFncGetWinkR(bytDspData, StartNo) = 1 Then
            PicWinkR.Image = My.Resources.wink_r_on
        Else
            PicWinkR.Image = My.Resources.wink_r_off
        End If
        PicWinkR.Refresh()

        '▽リバススイッチ(1:ON/0:OFF)を表示
        If PuFncGetRev(bytDspData, StartNo) = 1 Then
            PicRev.Image = My.Resources.reves_On
        Else
            PicRev.Image = My.Resources.reves_Off
        End If
        PicRev.Refresh()


        '▽DSMの場合、DSM中アイコンを表示
        If PuFncGetDSMIn(bytDspData, StartNo) = 0 Then
            ' DSM input values 0 and 1 both show the off image, and only other values show dsm_On.
            ' The icon is made visible in all three branches.
            PicDSM.Visible = True
            PicDSM.Image = My.Resources.dsm_Off
        ElseIf PuFncGetDSMIn(bytDspData, StartNo) = 1 Then
            PicDSM.Visible = True
            PicDSM.Image = My.Resources.dsm_Off
        Else
            PicDSM.Visible = True
            PicDSM.Image = My.Resources.dsm_On
        End If
        PicDSM.Refresh()

        'レベルメーター

        With PicLev_X
            ' Bar width is |position| × 0.64, and the Double is rounded when it goes into the
            ' Integer Width. For example, -50 gives 32 px and 33 gives 21.12, which becomes 21 px.
            ' intX_Pos, intY_Pos and intZ_Pos are passed to the Gsen helpers above, so if those
            ' helpers leave them at 0 the bars have zero width.
            .Width = Math.Abs(intX_Pos) * 2 * 0.32
            .BringToFront()
        End With

        With PicLev_Y
            .Width = Math.Abs(intY_Pos) * 2 * 0.32
            .BringToFront()
        End With

        With PicLev_Z
            .Width = Math.Abs(intZ_Pos) * 2 * 0.32
            .BringToFront()
        End With

        ''▽動画記録モードを表示
        If mintModel <> 4 Then

            ' Bits 2–3 of intRecMode (mask &HC) pick the resolution and bits 0–1 (mask &H3) pick
            ' the frame rate. For example, &H9 gives 8 and 1, which shows "  FHD / 11fps" here.
            ' Outside model 4, the value &HC has no name and shows "????p".
            If (Sys.MkAvi.intRecMode And &HC) = &H0 Then
                strDrive = "   SD"
            ElseIf (Sys.MkAvi.intRecMode And &HC) = &H4 Then
                strDrive = "   HD"
            ElseIf (Sys.MkAvi.intRecMode And &HC) = &H8 Then
                strDrive = "  FHD"
            Else
                strDrive = "????p"
            End If

            '「1fps」の場合
            If (Sys.MkAvi.intRecMode And &H3) = &H0 Then
                lblRecMode.Text = strDrive & " /  1fps"
                '「11fps」の場合
            ElseIf (Sys.MkAvi.intRecMode And &H3) = &H1 Then
                lblRecMode.Text = strDrive & " / 11fps"
                '「22fps」の場合
            ElseIf (Sys.MkAvi.intRecMode And &H3) = &H2 Then
                lblRecMode.Text = strDrive & " / 22fps"
            Else
                lblRecMode.Text = strDrive & " / ??fps"
            End If

        Else
            ' Model 4 maps the same resolution bits differently: 4 is QHD, 8 is HD, and &HC is FHD
            ' instead of unknown.
            If (Sys.MkAvi.intRecMode And &HC) = &H0 Then
                strDrive = "   SD "
            ElseIf (Sys.MkAvi.intRecMode And &HC) = &H4 Then
                strDrive = "  QHD "
            ElseIf (Sys.MkAvi.intRecMode And &HC) = &H8 Then
                strDrive = "   HD "
            Else
                strDrive = "  FHD "
            End If

            ' In event state 7 the frame rate comes from the low two bits of byte 198 of the
            ' current frame record and not from the recorder setting. Code 3 falls into the last
            ' branch and shows 22fps.
            If Sys.intEventState = 7 Then
                If ((bytDspData(StartNo + 198) And &H3) = &H0) Then
                    lblRecMode.Text = strDrive & " /  1fps"
                    '「5.5fps」の場合
                ElseIf ((bytDspData(StartNo + 198) And &H3) = &H1) Then
                    lblRecMode.Text = strDrive & " / 5.5fps"
                    '「11fps」の場合
                ElseIf ((bytDspData(StartNo + 198) And &H3) = &H2) Then
                    lblRecMode.Text = strDrive & " / 11fps"
                    '「22fps」の場合
                Else
                    lblRecMode.Text = strDrive & " / 22fps"
                End If
            Else
                If (Sys.MkAvi.intRecMode And &H3) = &H0 Then
                    lblRecMode.Text = strDrive & " /  1fps"
                    '「5.5fps」の場合
                ElseIf (Sys.MkAvi.intRecMode And &H3) = &H1 Then
                    lblRecMode.Text = strDrive & " / 5.5fps"
                    '「11fps」の場合
                ElseIf (Sys.MkAvi.intRecMode And &H3) = &H2 Then
                    lblRecMode.Text = strDrive & " / 11fps"
                    '「22fps」の場合
                Else
                    lblRecMode.Text = strDrive & " / 22fps"
                End If
            End If
        End If




        ' The label is brought forward after any branch so that the level bars, which were raised
        ' above, do not cover it.
        lblRecMode.BringToFront()

        ' The second-camera labels are updated only for model 4 when the camera mode for the
        ' current array is not zero. Otherwise they keep whatever text they last had.
        If (mintModel = 4) And (Sys.intCameraMode(Sys.MkAvi.intArrayNo) <> 0) Then

            ' When the frame's in-camera flag is 1, the resolution is shown as a fixed red "SD固定"
            ' and PrSubSetDisplayCkb(1) runs. Otherwise the resolution comes from bits 2–3 of
            ' intRecMode2.
            If PuFncGetInCam(bytDspData, StartNo) = 1 Then
                lblRecMode2_1.ForeColor = Color.Red
                lblRecMode2_1.Text = "SD固定"
                Call PrSubSetDisplayCkb(1)
            Else

                lblRecMode2_1.ForeColor = Color.White

                If (Sys.MkAvi.intRecMode2 And &HC) = &H0 Then
                    lblRecMode2_1.Text = "   SD"
                ElseIf (Sys.MkAvi.intRecMode2 And &HC) = &H4 Then
                    lblRecMode2_1.Text = "  QHD"
                ElseIf (Sys.MkAvi.intRecMode2 And &HC) = &H8 Then
                    lblRecMode2_1.Text = "   HD"
                Else
                    lblRecMode2_1.Text = "  FHD"
                End If


            End If


            ' In state 6, a zero byte at offset 196 of the frame replaces both second-camera
            ' labels with dashes, even when the resolution text was set just above. When that byte
            ' is not zero, the rate comes from the low bits of intRecMode, not intRecMode2.
            If Sys.intEventState = 6 Then

                If (bytDspData(StartNo + 196) = &H0) Then
                    lblRecMode2_1.Text = "  --- "
                    lblRecMode2_2.Text = "/ -----"

                ElseIf (Sys.MkAvi.intRecMode And &H3) = &H0 Then
                    lblRecMode2_2.Text = " /  1fps"
                    '「5.5fps」の場合
                ElseIf (Sys.MkAvi.intRecMode And &H3) = &H1 Then
                    lblRecMode2_2.Text = " / 5.5fps"
                    '「11fps」の場合
                ElseIf (Sys.MkAvi.intRecMode And &H3) = &H2 Then
                    lblRecMode2_2.Text = " / 11fps"
                    '「22fps」の場合
                Else
                    lblRecMode2_2.Text = " / 22fps"
                End If

            Else

                ' In state 7 the second camera always shows 11fps unless byte 196 is zero. In any
                ' other state the rate comes from the low two bits of intRecMode2.
                If (Sys.intEventState = 7) Then

                    If (bytDspData(StartNo + 196) = &H0) Then
                        lblRecMode2_1.Text = "  --- "
                        lblRecMode2_2.Text = "/ -----"
                    Else

                        lblRecMode2_2.Text = " / 11fps"

                    End If

                Else

                    '「1fps」の場合
                    If (Sys.MkAvi.intRecMode2 And &H3) = &H0 Then
                        lblRecMode2_2.Text = " /  1fps"
                        '「5.5fps」の場合
                    ElseIf (Sys.MkAvi.intRecMode2 And &H3) = &H1 Then
                        lblRecMode2_2.Text = "/ 5.5fps"
                        '「11fps」の場合
                    ElseIf (Sys.MkAvi.intRecMode2 And &H3) = &H2 Then
                        lblRecMode2_2.Text = " / 11fps"
                        '「22fps」の場合
                    Else
                        lblRecMode2_2.Text = " / 22fps"
                    End If
                End If
            End If

            lblRecMode2_1.BringToFront()
            lblRecMode2_2.BringToFront()
        End If

        '▽Speakアイコンを表示
        If ((Sys.MkAvi.intRecMode And &H10) = &H10) Then
            ' Bit &H10 of intRecMode alone decides whether the speaker icon shows.
            PicSpeak.Visible = True
            PicSpeak.BringToFront()
        Else
            PicSpeak.Visible = False
        End If

        '▽自動起動時の時間表示
        If (Sys.intEventState = 0) Or (Sys.intEventState = 6) Then
            ' The unsigned 64-bit value at offset 24 of the frame and lngDevTime are both divided
            ' by 1000 and rounded by CInt to whole seconds. For example, 125400 becomes 125, which
            ' TimeSpan prints as "00:02:05". The status text is updated only in states 0 and 6.
            Dim position As New TimeSpan(0, 0, CInt(BitConverter.ToUInt64(bytDspData, StartNo + 24) / 1000))
            Dim stPosition As String = position.ToString()

            Dim devtime As New TimeSpan(0, 0, CInt(Sys.MkAvi.lngDevTime / 1000))
            Dim stTime As String = devtime.ToString()


            SBLbl_Position.Text = stPosition & " / " & stTime
        End If

    End Sub

    ''' <summary>
    ''' Uses the same offset guard as PrSubJpgCommentDspOut but refreshes only the sync and wink
    ''' icons, for callers that need those icons without rebuilding every label.
    ''' </summary>
    Private Sub PrSubJpgCommentDspOut_Wink(pNo As Integer)

        Dim StartNo As Integer

        StartNo = PuFncGetStartNo(pNo)
        If StartNo >= bytDspData.Length Then Exit Sub


        '▽同期スイッチ(1:OFF/0:ON)を表示
        If PuFncGetBrk(bytDspData, StartNo) = 1 Then
            PicBrk.Image = My.Resources.Brk_On
        Else
            PicBrk.Image = My.Resources.Brk_Off
        End If
        PicBrk.Refresh()

        '▽ウィンク(左目)スイッチ(1:OFF/0:ON)を表示
        If PuFncGetWinkL(bytDspData, StartNo) = 1 Then
            PicWinkL.Image = My.Resources.wink_l_on
        Else
            PicWinkL.Image = My.Resources.wink_l_off
        End If
        PicWinkL.Refresh()

        '▽ウィンク(右目)スイッチ(1:OFF/0:ON)を表示
        If PuFncGetWinkR(bytDspData, StartNo) = 1 Then
            PicWinkR.Image = My.Resources.wink_r_on
        Else
            PicWinkR.Image = My.Resources.wink_r_off
        End If
        PicWinkR.Refresh()


    End Sub

    ''' <summary>
    ''' Draws the enabled G-sensor curves (X, Y, Z, C) and, for model 4, four DSM flag lines. Each
    ''' segment runs from the previous sample at intTopFr to the current one at intTopFr +
    ''' gintGrStep/10, with y measured upward from DEF_POSY_END.
    ''' </summary>
    Private Sub PrSubWrGrpData(pintKind As Integer, e As PaintEventArgs)

        Dim fntMaxG As New Font("MS UI Gothic", 8)
        Dim penGrp As New Pen(Color.SpringGreen, 1.5)

        Dim i As Integer
        Dim j As Integer
        Dim stPos As Integer

        Dim intTopFr As Single
        Dim intNum As Integer
        Dim intJpgComm As Integer

        Dim intEndPos As Integer
        Dim intScaleG As Single

        Dim intSenX_G As Integer
        Dim intSenY_G As Integer
        Dim intSenZ_G As Integer
        Dim intSenC_G As Integer
        Dim X_Val As Integer
        Dim Y_Val As Integer
        Dim Z_Val As Integer
        Dim C_Val As Integer

        Dim intDSM_NEMUKE As Integer
        Dim intDSM_POSTUR As Integer
        Dim intDSM_EYECLOSE As Integer
        Dim intDSM_DWNSIDE As Integer

        Dim intDSMNEMUKE As Integer
        Dim intDSMPOSTUR As Integer
        Dim intDSMEYECLOSE As Integer
        Dim intDSMDWNSIDE As Integer

        Try
            With HdGraph_OUT
                If .intGMax_X > .intGMax_Y Then
                    If .intGMax_X > .intGMax_Z Then
                    End If
                Else
                    Dim intpPoint As Integer
                    intpPoint = .intGMax_Y

                    Dim intpPoint2 As Integer
                    intpPoint2 = .intGMax_Z
                End If
            End With

            ' intGrMaxG picks the scale label, the pixel factor and an offset that is added to
            ' every raw value before scaling. With factor 0.2 and offset 50, a raw 30 plots
            ' (50+30)×0.2 = 16 px above DEF_POSY_END. With 0.8 and 12, it plots 33.6, which rounds
            ' to 34 px.
            If intGrMaxG > 100 Then
                e.Graphics.DrawString("2.00", fntMaxG, Brushes.WhiteSmoke, 5.0!, 5.0!)
                e.Graphics.DrawString("0.00", fntMaxG, Brushes.White, 5.0!, 45.0!)

                intScaleG = 0.2
                intJpgComm = 50
            ElseIf intGrMaxG > 50 Then
                e.Graphics.DrawString("1.00", fntMaxG, Brushes.WhiteSmoke, 5.0!, 5.0!)
                e.Graphics.DrawString("0.00", fntMaxG, Brushes.White, 5.0!, 45.0!)

                intScaleG = 0.4
                intJpgComm = 25
            Else
                e.Graphics.DrawString("0.50", fntMaxG, Brushes.WhiteSmoke, 5.0!, 5.0!)
                e.Graphics.DrawString("0.00", fntMaxG, Brushes.White, 5.0!, 45.0!)

                intScaleG = 0.8
                intJpgComm = 12
            End If

            penGrp.DashStyle = Drawing2D.DashStyle.Solid

            i = 0
            j = 0
            stPos = 0
            intNum = 0

            '各点グラフ配列
            intTopFr = 30

            ' Both arrays are reset at the start of every paint. The 30 written into arrPrePt
            ' matches the starting x held in intTopFr.
            For intEndPos = 0 To UBound(arrPreCnt)
                arrPreCnt(intEndPos) = 0
            Next
            For intEndPos = 0 To UBound(arrPrePt)
                arrPrePt(intEndPos) = 30
            Next

            ' The previous values are seeded from record 0, so the first segment starts at the
            ' first sample's own level and not at the baseline.
            intSenX_G = intJpgComm + JpgComm(i).intSenX_G
            intSenY_G = intJpgComm + JpgComm(i).intSenY_G
            intSenZ_G = intJpgComm + JpgComm(i).intSenZ_G
            intSenC_G = intJpgComm + JpgComm(i).intSenC_G

            If mintModel = 4 Then

                ' These seeds only set where the first DSM segment starts, using the same levels
                ' as each line uses in the loop.
                intDSM_NEMUKE = If(JpgComm(i).intDSMNEMUKE = 1, 200, 0)
                intDSM_POSTUR = If(JpgComm(i).intDSMPOSTUR = 1, 150, -50)
                intDSM_EYECLOSE = If(JpgComm(i).intDSMEYECLOSE = 1, 50, -150)
                intDSM_DWNSIDE = If(JpgComm(i).intDSMDWNSIDE = 1, 100, -100)

            End If

            ' Event markers for the starting x are drawn once before the loop. Inside the loop,
            ' markers are drawn after x has moved forward.
            Call PrSubWrGrpEvData(intTopFr, i, j, e)

            stPos = stPos + 1

            Do
                ' PuFncGetStartNo turns frame number stPos×100 into a byte offset, and dividing by
                ' mintArea104 turns that into an index into JpgComm. The "/" gives a Double, which
                ' is rounded when stored into the Integer, not truncated. j keeps the index of the
                ' previous step.
                i = PuFncGetStartNo(stPos * 100) / mintArea104
                If i > 0 Then
                    j = PuFncGetStartNo((stPos - 1) * 100) / mintArea104
                End If

                ' The loop ends once the computed index passes the last JpgComm entry. Because
                ' intNum starts at 0, the test exits on the first such step.
                If i > UBound(JpgComm) Then
                    If intNum >= 0 Then Exit Do
                    i = j
                    stPos = stPos - 1
                    intNum = intNum + 1
                End If

                With DspSet
                    If .blnG_X Then

                        ' The axis letters are drawn at fixed rows 61, 71, 81 and 91 on every
                        ' pass, so they overlap themselves without any visible change.
                        e.Graphics.DrawString("X: ", fntMaxG, Brushes.White, 2.0!, 61.0!)
                        penGrp.Brush = Brushes.Lime
                        X_Val = intJpgComm + JpgComm(i).intSenX_G

                        e.Graphics.DrawLine(penGrp, intTopFr, DEF_POSY_END - CInt(intSenX_G * intScaleG), intTopFr + gintGrStep / 10, DEF_POSY_END - CInt(X_Val * intScaleG))
                        intSenX_G = X_Val
                    End If

                    If .blnG_Y Then
                        e.Graphics.DrawString("Y: ", fntMaxG, Brushes.White, 2.0!, 71.0!)
                        penGrp.Brush = Brushes.DeepSkyBlue
                        Y_Val = intJpgComm + JpgComm(i).intSenY_G

                        e.Graphics.DrawLine(penGrp, intTopFr, DEF_POSY_END - CInt(intSenY_G * intScaleG), intTopFr + gintGrStep / 10, DEF_POSY_END - CInt(Y_Val * intScaleG))
                        intSenY_G = Y_Val
                    End If

                    If .blnG_Z Then
                        e.Graphics.DrawString("Z: ", fntMaxG, Brushes.White, 2.0!, 81.0!)
                        penGrp.Brush = Brushes.Orchid
                        Z_Val = intJpgComm + JpgComm(i).intSenZ_G

                        e.Graphics.DrawLine(penGrp, intTopFr, DEF_POSY_END - CInt(intSenZ_G * intScaleG), intTopFr + gintGrStep / 10, DEF_POSY_END - CInt(Z_Val * intScaleG))
                        intSenZ_G = Z_Val
                    End If

                    If .blnG_C Then
                        e.Graphics.DrawString("C: ", fntMaxG, Brushes.White, 2.0!, 91.0!)
                        penGrp.Brush = Brushes.DarkOrange
                        C_Val = intJpgComm + JpgComm(i).intSenC_G
                        ' For C, the plotted value is the larger of this record and the next one,
                        ' so a short peak is not lost between steps. The check on UBound keeps i +
                        ' 1 inside the array at the last record.
                        If ((UBound(JpgComm) >= i + 1)) Then
                            If C_Val < intJpgComm + JpgComm(i + 1).intSenC_G Then
                                C_Val = intJpgComm + JpgComm(i + 1).intSenC_G
                            End If
                        End If

                        ' Math.Ceiling rounds C up before CInt, so a small positive value never
                        ' drops to the baseline. For example, 37 × 0.4 = 14.8 becomes 15.
                        e.Graphics.DrawLine(penGrp, intTopFr, DEF_POSY_END - CInt(Math.Ceiling(intSenC_G * intScaleG)), intTopFr + gintGrStep / 10, DEF_POSY_END - CInt(Math.Ceiling(C_Val * intScaleG)))
                        intSenC_G = C_Val
                    End If


                    ' The DSM flags use a fixed factor of 0.2 with separate on and off levels:
                    ' NEMUKE 40/0 px, POSTUR 30/−10, DWNSIDE 20/−20 and EYECLOSE 10/−30. Each flag
                    ' steps between its own two heights, so the four lines stay in separate bands.
                    If mintModel = 4 And .blnG_D Then

                        e.Graphics.DrawString("DSM ", fntMaxG, Brushes.White, 2.0!, 21.0!)
                        penGrp.Brush = Brushes.Orchid

                        penGrp.Brush = Brushes.DeepSkyBlue
                        intDSMNEMUKE = If(JpgComm(i).intDSMNEMUKE = 1, 200, 0)
                        e.Graphics.DrawLine(penGrp, intTopFr, DEF_POSY_END - CInt(intDSM_NEMUKE * 0.2), _
                                                intTopFr + gintGrStep / 10, DEF_POSY_END - CInt(intDSMNEMUKE * 0.2))
                        intDSM_NEMUKE = intDSMNEMUKE

                        penGrp.Brush = Brushes.Pink
                        intDSMPOSTUR = If(JpgComm(i).intDSMPOSTUR = 1, 150, -50)
                        e.Graphics.DrawLine(penGrp, intTopFr, DEF_POSY_END - CInt(intDSM_POSTUR * 0.2), _
                                                intTopFr + gintGrStep / 10, DEF_POSY_END - CInt(intDSMPOSTUR * 0.2))
                        intDSM_POSTUR = intDSMPOSTUR

                        penGrp.Brush = Brushes.Lime
                        intDSMDWNSIDE = If(JpgComm(i).intDSMDWNSIDE = 1, 100, -100)
                        e.Graphics.DrawLine(penGrp, intTopFr, DEF_POSY_END - CInt(intDSM_DWNSIDE * 0.2), _
                                                intTopFr + gintGrStep / 10, DEF_POSY_END - CInt(intDSMDWNSIDE * 0.2))
                        intDSM_DWNSIDE = intDSMDWNSIDE

                        penGrp.Brush = Brushes.Orange
                        intDSMEYECLOSE = If(JpgComm(i).intDSMEYECLOSE = 1, 50, -150)
                        e.Graphics.DrawLine(penGrp, intTopFr, DEF_POSY_END - CInt(intDSM_EYECLOSE * 0.2), _
                                                intTopFr + gintGrStep / 10, DEF_POSY_END - CInt(intDSMEYECLOSE * 0.2))
                        intDSM_EYECLOSE = intDSMEYECLOSE

                    End If

                End With

                ' stPos and x move forward together, so each frame step of 100 takes gintGrStep/10
                ' pixels.
                stPos = stPos + 1
                intTopFr = intTopFr + gintGrStep / 10
                ' Markers are redrawn when the current record or one of the two before it has
                ' arrEvSet = 1. The checks for i = 0 and i = 1 keep i - 1 and i - 2 from going
                ' below zero.
                If i = 0 Then
                    Call PrSubWrGrpEvData(intTopFr, i, j, e)
                ElseIf i = 1 Then
                    If arrEvSet(i) = 1 Or arrEvSet(i - 1) = 1 Then
                        Call PrSubWrGrpEvData(intTopFr, i, j, e)
                    End If
                Else
                    If arrEvSet(i) = 1 Or arrEvSet(i - 1) = 1 Or arrEvSet(i - 2) = 1 Then
                        Call PrSubWrGrpEvData(intTopFr, i, j, e)
                    End If
                End If

            Loop


            'ラベルの変更を読み込み中以外の時に実行
            If SBLbl_Status.ForeColor <> Color.Red Then
                ' Draws a "≫ next track" hint at the end of the curve when there is a later track.
                ' For example, mstrFileName "2" with intSaveNo 4 draws "≫ 4" just left of the last
                ' x.
                If CInt(mstrFileName) + 1 < Sys.MkAvi.intSaveNo + 1 Then
                    e.Graphics.DrawString("≫ " & (CInt(mstrFileName) + 2).ToString, fntMaxG, Brushes.LawnGreen, intTopFr - 5, 115.0!)
                End If
            End If
            PicGraphIcon.Refresh()

        Catch ex As Exception

        End Try

        ' These run after the Try, so the font and pen are disposed even when drawing stops on an
        ' exception.
        fntMaxG.Dispose()
        fntMaxG = Nothing
        penGrp.Dispose()
        penGrp = Nothing


    End Sub

    ''' <summary>
    ''' Walks the frames exactly as PrSubWrGrpData does, with the same index mapping, end test and
    ''' arrEvSet rule, but draws only event markers through PrSubWrGrpEvDataIcon. It then records
    ''' that the graph has been painted.
    ''' </summary>
    Private Sub PrSubWrGrpDataIcon(pintKind As Integer, e As PaintEventArgs)

        Dim fntMaxG As New Font("MS UI Gothic", 8)
        Dim penGrp As New Pen(Color.SpringGreen, 1.5)

        Dim i As Integer
        Dim j As Integer
        Dim stPos As Integer
        Dim intNum As Integer
        Dim intTopFr As Single
        Dim intEndPos As Integer

        Try

            i = 0
            j = 0
            stPos = 0
            intNum = 0

            '各点グラフ配列
            intTopFr = 30

            For intEndPos = 0 To UBound(arrPreCnt)
                arrPreCnt(intEndPos) = 0
            Next
            For intEndPos = 0 To UBound(arrPrePt)
                arrPrePt(intEndPos) = 30
            Next

            Call PrSubWrGrpEvDataIcon(intTopFr, i, j, e)

            stPos = stPos + 1
            Do
                i = PuFncGetStartNo(stPos * 100) / mintArea104
                If i > 0 Then
                    j = PuFncGetStartNo((stPos - 1) * 100) / mintArea104
                End If

                If i > UBound(JpgComm) Then
                    If intNum >= 0 Then Exit Do
                    i = j
                    stPos = stPos - 1
                    intNum = intNum + 1
                End If


                stPos = stPos + 1
                intTopFr = intTopFr + gintGrStep / 10

                If i = 0 Then
                    Call PrSubWrGrpEvDataIcon(intTopFr, i, j, e)
                ElseIf i = 1 Then
                    If arrEvSet(i) = 1 Or arrEvSet(i - 1) = 1 Then
                        Call PrSubWrGrpEvDataIcon(intTopFr, i, j, e)
                    End If
                Else
                    If arrEvSet(i) = 1 Or arrEvSet(i - 1) = 1 Or arrEvSet(i - 2) = 1 Then
                        Call PrSubWrGrpEvDataIcon(intTopFr, i, j, e)
                    End If
                End If

            Loop

            ' picgraphFlg and blnGraphchange are set only when the walk finishes without an
            ' exception. An exception skips them and the copy below.
            picgraphFlg = True

            'グラフのトラックからの移動の検知
            If blnGraphchange = False Then
                blnGraphchange = True
            End If

            '前回の状態の保持
            For i = 0 To UBound(arrNowCkbFlg)
                arrPreCkbFlg(i) = arrNowCkbFlg(i)
            Next i

        Catch ex As Exception

        End Try

        ' The font and pen here are created and disposed but not used for drawing, so this cleanup
        ' only frees them.
        fntMaxG.Dispose()
        fntMaxG = Nothing
        penGrp.Dispose()
        penGrp = Nothing

    End Sub

End Class
