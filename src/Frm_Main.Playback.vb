' Drives playback on the main form: clicks on the graph picture seek the video or toggle graph
' channels, and two timers refresh the position text, track bar, status bar, map route and graph
' picture. Two pairs of DirectShow graphs are kept, and mintGraphState picks the active pair: 1
' means mGrp with mGrp3 as the second camera, otherwise mGrp2 with mGrp4. On each Timer_View tick,
' PrSubActGrpNext gets the active pair first, so near the end of a file it can load the next file
' into the idle pair and flip mintGraphState. PrFncAllPlay_GetTBarPos maps a position inside the
' current file onto a track bar that spans all files; both the click handler and the tick use it.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Drawing.Imaging
Imports System.Data.OleDb
Imports PRO4View.Commmonfnc
Imports PRO4View.SQLAccess
Imports Microsoft.Web.WebView2
Imports System.Runtime.InteropServices


Partial Class Frm_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Seeks on a click in the plot strip, or toggles channel flags on a click in the legend
    ''' column. mintGraphState decides which graph pair is moved.
    ''' </summary>
    Private Sub PicGraph_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicGraph.MouseDown
        ' Does nothing unless the menu panel is slid fully off the left edge (Left equals minus
        ' Width).
        If Pnl_Menu.Left <> -Pnl_Menu.Width Then
            Exit Sub
        End If
        ' マウスダウン時
        Dim tmpDblRead As Double
        ' Set only when the click falls in an accepted region. A click anywhere else on the
        ' picture is ignored.
        Dim Blnchg As Boolean = False
        If mintModel = 4 Then
            ' The hit area is the plot strip or the legend column at X 1 to 28. Only model 4 also
            ' accepts the legend row between Y 20 and 30.
            If eventArgs.X > DEF_POSX_START And eventArgs.X < sngPicGraphMouseDownXEnd And eventArgs.Y > 0 And eventArgs.Y < 100 Or eventArgs.X > 1 And eventArgs.X < 28 And (eventArgs.Y > DEF_POSY_END And eventArgs.Y < 100 Or eventArgs.Y > 20 And eventArgs.Y < 30) Then
                Blnchg = True
            End If
        Else
            If eventArgs.X > DEF_POSX_START And eventArgs.X < sngPicGraphMouseDownXEnd And eventArgs.Y > 0 And eventArgs.Y < 100 Or eventArgs.X > 1 And eventArgs.X < 28 And (eventArgs.Y > DEF_POSY_END And eventArgs.Y < 100) Then
                Blnchg = True
            End If
        End If
        If Blnchg = True Then
            ' This handler clears blnGraphchange and never sets it, so each further click is
            ' ignored until other code sets it back to True.
            If blnGraphchange = True Then
                blnGraphchange = False
                PrSubSetDisplayLoading(True)
                ' ステータラインマウスダウン時
                If gintGrStep <> 0# Then
                    ' Integer division turns the pixel offset into a position in graph time. For
                    ' example, with gintGrStep 10, a click 25 pixels right of DEF_POSX_START gives
                    ' 2. A click left of the start gives a negative value, which leads to the
                    ' legend branch below.
                    intDrawCnt = (eventArgs.X - DEF_POSX_START) \ gintGrStep
                    ' Stays True while the track bar value and graph positions are set here, and
                    ' is cleared once they are done.
                    mEventCancel = True
                    If intDrawCnt >= 0 Then
                        If mintGraphState = 1 Then
                            If SBLbl_Status.Text = "一時停止中" Then
                                tmpDblRead = mGrp.Duration
                            Else
                                ' When the status is not the paused text, the last 0.6 of the
                                ' duration is not a valid target.
                                tmpDblRead = mGrp.Duration - 0.6
                            End If
                            ' A click beyond the playable end keeps the current position instead
                            ' of seeking past it.
                            If intDrawCnt > tmpDblRead Then intDrawCnt = mGrp.CurrentPosition
                        Else
                            If SBLbl_Status.Text = "一時停止中" Then
                                tmpDblRead = mGrp2.Duration
                            Else
                                tmpDblRead = mGrp2.Duration - 0.6
                            End If
                            If intDrawCnt > tmpDblRead Then intDrawCnt = mGrp2.CurrentPosition
                        End If
                        With TBar_Position
                            ' Event states other than 0 and 6 use a track bar scaled to this file
                            ' alone (position × POSITIONBIAS), and out-of-range values are
                            ' skipped. States 0 and 6 map the position onto the all-files track
                            ' bar.
                            If Sys.intEventState <> 0 And Sys.intEventState <> 6 Then
                                If .Minimum <= intDrawCnt * POSITIONBIAS And .Maximum >= intDrawCnt * POSITIONBIAS Then
                                    .Value = intDrawCnt * POSITIONBIAS
                                End If
                            Else
                                .Value = PrFncAllPlay_GetTBarPos(intDrawCnt)


                            End If
                        End With

                        If mintGraphState = 1 Then
                            mGrp.CurrentPosition = intDrawCnt
                            ' A seek at or past the end is pulled back to 2.5 before the end, so
                            ' the graph is not parked at its final frame. The same applies to the
                            ' second-camera graph.
                            If mGrp.CurrentPosition >= mGrp.Duration Then mGrp.CurrentPosition = mGrp.Duration - 2.5
                            mGrp3.CurrentPosition = intDrawCnt
                            If mGrp3.CurrentPosition >= mGrp3.Duration Then mGrp3.CurrentPosition = mGrp3.Duration - 2.5
                        Else
                            mGrp2.CurrentPosition = intDrawCnt
                            If mGrp2.CurrentPosition >= mGrp2.Duration Then mGrp2.CurrentPosition = mGrp2.Duration - 2.5
                            mGrp4.CurrentPosition = intDrawCnt
                            If mGrp4.CurrentPosition >= mGrp4.Duration Then mGrp4.CurrentPosition = mGrp4.Duration - 2.5
                        End If
                    Else
                        ' A negative draw count means the click was in the legend column. The Y
                        ' band then picks which DspSet flag to invert.
                        If eventArgs.X < 28 Then
                            If (eventArgs.Y >= DEF_POSY_END And eventArgs.Y < 70) Then
                                If DspSet.blnG_X = True Then
                                    DspSet.blnG_X = False
                                Else
                                    DspSet.blnG_X = True
                                End If
                            ElseIf (eventArgs.Y >= 70 And eventArgs.Y < 80) Then
                                If DspSet.blnG_Y = True Then
                                    DspSet.blnG_Y = False
                                Else
                                    DspSet.blnG_Y = True
                                End If
                            ElseIf (eventArgs.Y >= 80 And eventArgs.Y < 90) Then
                                If DspSet.blnG_Z = True Then
                                    DspSet.blnG_Z = False
                                Else
                                    DspSet.blnG_Z = True
                                End If
                            ElseIf (eventArgs.Y >= 90 And eventArgs.Y < 100) Then
                                If DspSet.blnG_C = True Then
                                    DspSet.blnG_C = False
                                Else
                                    DspSet.blnG_C = True
                                End If
                            ElseIf (eventArgs.Y >= 20 And eventArgs.Y < 30) Then
                                ' The 20–30 band switches D mode. Turning it on clears X, Y, Z and
                                ' C. Turning it off restores X, Y and Z and leaves C off.
                                If DspSet.blnG_D = True Then
                                    DspSet.blnG_D = False
                                    DspSet.blnG_X = True
                                    DspSet.blnG_Y = True
                                    DspSet.blnG_Z = True
                                    DspSet.blnG_C = False
                                Else
                                    DspSet.blnG_D = True
                                    DspSet.blnG_X = False
                                    DspSet.blnG_Y = False
                                    DspSet.blnG_Z = False
                                    DspSet.blnG_C = False
                                End If
                            End If

                        End If
                    End If
                    mEventCancel = False
                Else
                    ' Used when no step width is known yet, so the click X is scaled directly. For
                    ' example, X = 100 gives 100 / 10 × 2 − 6 = 14.
                    intDrawCnt = eventArgs.X / 10 * 2 - 6
                    With TBar_Position
                        If Sys.intEventState <> 0 And Sys.intEventState <> 6 Then
                            If .Minimum <= CInt(intDrawCnt * POSITIONBIAS) And .Maximum >= CInt(intDrawCnt * POSITIONBIAS) Then
                                .Value = intDrawCnt * POSITIONBIAS
                            End If
                        Else
                            .Value = PrFncAllPlay_GetTBarPos(intDrawCnt)
                        End If
                    End With
                End If
                If intDrawCnt < 0 Then intDrawCnt = 0
            End If
        End If
    End Sub


    ''' <summary>
    ''' Converts a position inside the current file into a value on a track bar divided into
    ''' intSaveNo + 1 equal segments, one per file. For example, with a range of 0–1000, intSaveNo
    ''' 4, file "2" of duration 50 and position 25: the segment is 200, the offset is 25 × 200 / 50
    ''' = 100, and the result is 200 × 2 + 100 = 500. The result is clamped to the track bar range.
    ''' </summary>
    Private Function PrFncAllPlay_GetTBarPos(ByVal pintDrawCnt As Single) As Integer
        Dim pintDrawCnt_SG As Integer
        ' When the menu panel is visible, or hidden while PicWait shows, nothing is computed and
        ' the Integer default of 0 is returned.
        If Pnl_Menu.Left <> -Pnl_Menu.Width OrElse Pnl_Menu.Left = -Pnl_Menu.Width And PicWait.Visible Then

        Else
            ' 通常モード
            If SBLbl_Status.ForeColor <> System.Drawing.Color.Red Then
                Dim pXn, pYn As Double

                With TBar_Position
                    pXn = CDbl(.Maximum - .Minimum) / CDbl(Sys.MkAvi.intSaveNo + 1)
                    pYn = CDbl(pintDrawCnt * (pXn / DbDurat(CInt(mstrFileName))))
                    If CInt(pXn * CInt(mstrFileName) + pYn) < .Minimum Then
                        pintDrawCnt_SG = .Minimum
                    ElseIf CInt(pXn * CInt(mstrFileName) + pYn) <= .Maximum Then
                        pintDrawCnt_SG = CInt(pXn * CInt(mstrFileName) + pYn)
                    Else
                        pintDrawCnt_SG = .Maximum
                    End If
                End With
            Else
                ' A red status text leaves the track bar where it is.
                pintDrawCnt_SG = TBar_Position.Value
            End If
        End If
        Return pintDrawCnt_SG
    End Function

    ''' <summary>
    ''' プレイ表示及びタイマーイベント
    ''' </summary>
    Private Sub Timer_View_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer_View.Tick
        ' Receives the graph volume from get_Volume, which is then compared against the -30 marker
        ' that PrSubActGrpNext writes.
        Dim tmpSngRead As Integer
        Dim tmpDblRead As Double
        Dim tmpIntRead As Integer

        ' プレイ時イベント処理

        If Pnl_Menu.Left = -Pnl_Menu.Width Then
            If gblnWLine = False Then
                Exit Sub
            End If

            ' 画像キャプチャーのためのタイマー止める
            Timer_View.Enabled = False
            ' プレイ時イベント処理
            If Sys.intMkComp(Sys.MkAvi.intArrayNo) = 0 Then
                ' The interval depends on the completion flag of the current array entry. The
                ' fast-forward check and play mode 1 can override it; play mode 1 wins because it
                ' is tested last.
                Timer_View.Interval = 500 'msec
            Else
                Timer_View.Interval = 100 'msec
            End If
            ' 早送り中は少しスピードを落とす
            If SBLbl_Status.Text.IndexOf("早送り再生中") >= 0 Then Timer_View.Interval = 600 'msec
            If Sys.intPlayMode = 1 Then
                Timer_View.Interval = 200
            End If

            ' 画像キャプチャーのためのタイマー動かす
            Timer_View.Enabled = True

            ' A pending jump (status 3) to a completed track sets the current file name to the
            ' target's neighbour, then does one step toward the target, as described by the
            ' argument comment below. The jump request is then cleared.
            If (Sys.intEventState = 0 Or Sys.intEventState = 6) AndAlso intJumpPlayStatus = 3 AndAlso Sys.intMkCompTrack(intJumpPlayTrack) = 1 Then
                ' 強制JUMPプレイの表示処理
                If intJumpPlayTrack > CInt(mstrFileName) Then
                    mstrFileName = (intJumpPlayTrack - 1).ToString
                    Call PrSubTrackMove(1)
                ElseIf intJumpPlayTrack < CInt(mstrFileName) Then
                    mstrFileName = (intJumpPlayTrack + 1).ToString
                    Call PrSubTrackMove(0) ' 1：次の走行へ移動 0：前の走行へ移動
                End If
                intJumpPlayStatus = 0
                intJumpPlayTrack = 0
            End If

            Try
                If mintGraphState = 1 Then
                    tmpDblRead = mGrp.CurrentPosition
                    ' With a second camera active, the two graphs are resynced if they drift more
                    ' than 1 apart. While the 600 ms fast-forward interval is in force, the main
                    ' graph follows the secondary one; otherwise the secondary follows the main.
                    If Sys.intCameraMode(Sys.MkAvi.intArrayNo) <> 0 AndAlso Math.Abs((mGrp.CurrentPosition - mGrp3.CurrentPosition)) > 1.0# Then
                        If Timer_View.Interval = 600 Then
                            mGrp.CurrentPosition = mGrp3.CurrentPosition
                        Else
                            mGrp3.CurrentPosition = mGrp.CurrentPosition
                        End If
                    End If
                Else
                    tmpDblRead = mGrp2.CurrentPosition
                    If Sys.intCameraMode(Sys.MkAvi.intArrayNo) <> 0 AndAlso Math.Abs((mGrp2.CurrentPosition - mGrp4.CurrentPosition)) > 1.0# Then
                        If Timer_View.Interval = 600 Then
                            mGrp2.CurrentPosition = mGrp4.CurrentPosition
                        Else
                            mGrp4.CurrentPosition = mGrp2.CurrentPosition
                        End If
                    End If
                End If

                Dim tmp_Date_Int As Integer
                tmp_Date_Int = CInt(Fix(tmpDblRead))

                If mintGraphState > 0 Then
                    Dim tmpTime As Integer
                    ' The total time is lngDevTime divided by 1000 and truncated. Adding
                    ' intTotalTime turns the in-file position into an all-run position, which is
                    ' capped at the total when the total is non-zero.
                    tmpTime = CInt(Fix(Sys.MkAvi.lngDevTime / 1000))
                    tmp_Date_Int = tmp_Date_Int + intTotalTime
                    If tmpTime < tmp_Date_Int AndAlso tmpTime <> 0 Then tmp_Date_Int = tmpTime : TBar_Position.Value = TBar_Position.Maximum

                    ' On the last file, a position equal to the duration, or equal to it at 0.1
                    ' resolution, shows the full total and puts the track bar at its maximum.
                    If CInt(mstrFileName) = Sys.MkAvi.intSaveNo And (tmpDblRead = DbDurat(CInt(mstrFileName)) Or Fix(tmpDblRead * 10.0#) = Fix(DbDurat(CInt(mstrFileName)) * 10.0#)) Then
                        If tmpTime <> 0 And DbDurat(CInt(mstrFileName)) <> 0.0# Then tmp_Date_Int = tmpTime
                        TBar_Position.Value = TBar_Position.Maximum
                    End If

                    Dim tmpDspHour_Int, tmpDspMin_Int, tmpDspSec_Int As Integer
                    ' Splits whole seconds into h:m:s, for example 3725 gives 01:02:05.
                    tmpDspHour_Int = tmp_Date_Int \ 3600
                    tmpDspMin_Int = (tmp_Date_Int \ 60) Mod 60
                    tmpDspSec_Int = tmp_Date_Int Mod 60

                    ' The colour of the position text signals whether intOverWrite is 1.
                    If Sys.MkAvi.intOverWrite = 1 Then
                        SBLbl_Position.ForeColor = System.Drawing.Color.DarkOrange
                    Else
                        SBLbl_Position.ForeColor = System.Drawing.Color.WhiteSmoke
                    End If
                    SBLbl_Position.Text = Format(tmpDspHour_Int, "00") & ":" _
                                     & Format(tmpDspMin_Int, "00") & ":" _
                                     & Format(tmpDspSec_Int, "00") & " / " _
                                     & Format(tmpTime \ 3600, "00") & ":" _
                                     & Format(tmpTime \ 60 Mod 60, "00") & ":" _
                                     & Format(tmpTime Mod 60, "00")

                End If

                ' Comments are shown only when JpgComm has entries above index 0, and the position
                ' is passed in milliseconds.
                If tmpDblRead >= 0 And UBound(JpgComm) > 0 Then
                    Call PrSubJpgCommentDspOut(CInt(tmpDblRead * 1000))
                Else
                    Call PrSubInfoDisplayChange(False, True)
                End If
                ' 長押しが可能な程度の再生が行えた場合
                If tmpDblRead >= 1.2 Then
                    ' 前へ移動、または次へ移動ボタンの長押しの場合
                    If RadioButton1.Checked = True Or RadioButton7.Checked = True Then
                        ' After 1.2 of playback, the fore and back buttons return from their
                        ' inactive image, but only while the menu button is active.
                        If Btn_Fore.ImageKey = DEF_IMG_FORE_INA And Btn_Menu.ImageKey = DEF_IMG_MENU_ACT Then
                            Btn_Fore.ImageKey = DEF_IMG_FORE_ACT
                        End If
                        If Btn_Back.ImageKey = DEF_IMG_BACK_INA And Btn_Menu.ImageKey = DEF_IMG_MENU_ACT Then
                            Btn_Back.ImageKey = DEF_IMG_BACK_ACT
                        End If
                    End If
                    ' 頭出しボタンの機能復活
                    If Btn_ReStart.ImageKey = DEF_IMG_RESTART_INA Then
                        If Btn_Play.ImageKey = DEF_IMG_PLAY_ACT Or Btn_Play.ImageKey = DEF_IMG_PAUSE_ACT Then
                            Btn_ReStart.ImageKey = DEF_IMG_RESTART_ACT
                        End If
                    End If
                End If

                ' The active pair goes first and the idle pair second, so PrSubActGrpNext can
                ' preload the next file into the idle pair.
                If tmpDblRead > 0 Then
                    If mintGraphState = 1 Then
                        Call PrSubActGrpNext(mGrp, mGrp2, mGrp3, mGrp4, tmpDblRead)
                    Else
                        Call PrSubActGrpNext(mGrp2, mGrp, mGrp4, mGrp3, tmpDblRead)
                    End If
                End If


                ' Track bar syncing is skipped once intfrmMainStatus is 3 or more, the states
                ' PrSubActGrpNext uses while switching files.
                If LblDspSpd.Text <> vbNullString AndAlso intfrmMainStatus < 3 Then
                    mEventCancel = True
                    If Sys.intEventState <> 0 And Sys.intEventState <> 6 Then
                        TBar_Position.Value = tmpDblRead * POSITIONBIAS
                    Else
                        ' Skipped while the user holds the track bar, so the tick does not fight
                        ' the drag.
                        If Not blnTBar_MouseDown Then

                            TBar_Position.Value = PrFncAllPlay_GetTBarPos(tmpDblRead)
                        End If
                    End If

                    mEventCancel = False
                    ' Keeps the click handler's draw count in step with playback.
                    intDrawCnt = tmpDblRead
                End If

            Catch ex As Exception
                ' Any failure in the tick body shows the error text in place of the position.
                SBLbl_Position.ForeColor = System.Drawing.Color.WhiteSmoke
                SBLbl_Position.Text = "error!"
                Trace.WriteLine("error!　NG")
            End Try
        End If
        ' ステータスバーに現在の再生状態を表示
        Try
            If mintGraphState > 0 Then
                Dim st As DirectShowUtility.FilterGraphManager.GraphState
                Dim dbl As Double
                Dim dbl2 As Integer
                If mintGraphState = 1 Then
                    st = mGrp.State
                    dbl = mGrp.CurrentRate
                    ' The current rate and volume are read from the active graph only.
                    Call mGrp.IBasicAudio.get_Volume(tmpSngRead)
                Else
                    st = mGrp2.State
                    dbl = mGrp2.CurrentRate
                    Call mGrp2.IBasicAudio.get_Volume(tmpSngRead)
                End If
                dbl2 = tmpSngRead

                Select Case st
                    Case DirectShowUtility.FilterGraphManager.GraphState.Play
                        ' At normal rate the volume is forced to 0 and at other rates to -10000,
                        ' the DirectShow value for silence. The -30 end-of-file marker is left
                        ' alone.
                        If dbl = 1.0# Then
                            SBLbl_Status.Text = "再生中"
                            If dbl2 <> -30 And dbl2 <> 0 Then
                                dbl2 = 0
                            End If
                        ElseIf dbl = 0.2 Then
                            SBLbl_Status.Text = "スロー再生中"
                            If dbl2 <> -30 And dbl2 <> -10000 Then
                                dbl2 = -10000
                            End If
                        Else
                            SBLbl_Status.Text = "早送り再生中 × " & dbl.ToString
                            If dbl2 <> -30 And dbl2 <> -10000 Then
                                dbl2 = -10000
                            End If
                        End If
                        ' put_Volume is called only when the wanted volume differs from the one
                        ' read.
                        If tmpSngRead <> dbl2 Then
                            If mintGraphState = 1 Then
                                mGrp.IBasicAudio.put_Volume(dbl2)
                            Else
                                mGrp2.IBasicAudio.put_Volume(dbl2)
                            End If
                        End If
                    Case DirectShowUtility.FilterGraphManager.GraphState.Pause
                        ' A pause while the AVI-making text is shown leaves that text in place.
                        If SBLbl_Status.Text <> "AVIファイル作成中..." Then
                            SBLbl_Status.Text = "一時停止中"
                            Btn_Play.ImageKey = DEF_IMG_PLAY_ACT
                        End If
                    Case DirectShowUtility.FilterGraphManager.GraphState.Stop
                        If SBLbl_Status.Text = "データ読み込み中" Then

                        Else
                            SBLbl_Status.Text = "停止中"
                        End If
                    Case DirectShowUtility.FilterGraphManager.GraphState.Unknown
                        SBLbl_Status.Text = "不明"
                    Case Else
                        ' Unlisted states are tested for the Busy bit.
                        If (st And DirectShowUtility.FilterGraphManager.GraphState.Busy) <> 0 Then
                            SBLbl_Status.Text = "..."
                        Else
                            SBLbl_Status.Text = ""
                        End If
                End Select
            End If
        Catch ex As Exception
            SBLbl_Status.Text = ex.Message
        End Try

        If LblDspSpd.Text <> vbNullString Then
            ' intTmEventCnt alternates between 0 and 1, so the comment blink and map update run on
            ' every second tick.
            If intTmEventCnt = 0 Then
                ' タイマーイベント回数カウント
                intTmEventCnt = intTmEventCnt + 1
            Else
                intTmEventCnt = 0
                If mintGraphState = 1 Then
                    tmpDblRead = mGrp.CurrentPosition
                Else
                    tmpDblRead = mGrp2.CurrentPosition
                End If
                If tmpDblRead >= 0 And UBound(JpgComm) > 0 Then
                    Call PrSubJpgCommentDspOut_Wink(CInt(tmpDblRead * 1000))
                End If

                If SBLbl_Status.Text = "再生中" Or SBLbl_Status.Text = "一時停止中" Then
                    ' Map work stops when the browser is hidden, shows the isfv_op2.html page, or
                    ' has no path.
                    If Not PrSubBrowserVisibleGet(EdgeBrowser) OrElse PrSubBrowserGetPath(EdgeBrowser) = "isfv_op2.html" OrElse PrSubBrowserGetPath(EdgeBrowser) Is Nothing Then
                        Exit Sub
                    End If
                    If PrSubBrowserGetPath(EdgeBrowser) <> "isfv_op.html" Then
                        ' The route is redrawn only when the whole-second position differs from
                        ' intGmapTime, the second drawn last.
                        If CInt(tmpDblRead) <= 0 OrElse intGmapTime = CInt(Fix(tmpDblRead)) Then
                            Exit Sub
                        End If
                        Call Map_PointClear(EdgeBrowser)
                        ' Resetting intGmapTime before the loop makes the route always rebuild
                        ' from point 0.
                        intGmapTime = 0
                        For tmpIntRead = intGmapTime To CInt(Fix(tmpDblRead)) + 1

                            ' mapPoints holds two values per second, at indexes 2i and 2i+1, which
                            ' are passed in reverse order. For example, at 5.4 the points for
                            ' seconds 0 to 6 are pushed, and second 6 is marked and centred.
                            Call Map_PointPush(mapPoints(tmpIntRead * 2 + 1), mapPoints(tmpIntRead * 2), EdgeBrowser)
                        Next
                        Call Map_PointOut(EdgeBrowser)
                        tmpIntRead = CInt(Fix(tmpDblRead)) + 1
                        Call Map_PointMark(mapPoints(tmpIntRead * 2 + 1), mapPoints(tmpIntRead * 2), EdgeBrowser)
                        Call Map_PanTo(mapPoints(tmpIntRead * 2 + 1), mapPoints(tmpIntRead * 2), EdgeBrowser)

                        intGmapTime = CInt(Fix(tmpDblRead))
                    End If
                End If
                If SBLbl_Status.Text = "再生中" Then
                    ' While playing, every tenth counted pass advances intGmapTime by one.
                    If intGmap1sCnt >= 9 Then
                        intGmapTime = intGmapTime + 1
                        intGmap1sCnt = 0
                    Else
                        intGmap1sCnt = intGmap1sCnt + 1
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' タイマーエレメントの状況によりコマーシャルサーチのカーソルバーの表示が必要な時はこのタイマー内で移動処理を行う
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Private Sub Timer_Draw_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer_Draw.Tick
        ' 再生中のみ処理を動かす
        If LblDspSpd.Text <> vbNullString Then
            ' 画像キャプチャーのためのタイマー止める
            Timer_Draw.Enabled = False
            ' プレイ時イベント処理
            If Sys.intMkComp(Sys.MkAvi.intArrayNo) = 0 Then
                ' Uses the same interval choice as Timer_View, except 200 ms instead of 100 ms
                ' when the completion flag is set.
                Timer_Draw.Interval = 500 'msec
            Else
                Timer_Draw.Interval = 200 'msec
            End If
            ' 早送り中は少しスピードを落とす
            If SBLbl_Status.Text.IndexOf("早送り再生中") >= 0 Then Timer_Draw.Interval = 600 'msec
            If Sys.intPlayMode = 1 Then
                Timer_Draw.Interval = 200
            End If

            ' 画像キャプチャーのためのタイマー動かす
            Timer_Draw.Enabled = True
            ' picgraphFlg asks for one repaint. The flag is cleared first and the loading panel
            ' hidden, then Refresh repaints PicGraph right away.
            If picgraphFlg Then

                If Pnl_loading.Visible Then
                    PrSubSetDisplayLoading(False)
                End If

                picgraphFlg = False

                PicGraph.Refresh()
            End If
        End If

    End Sub

    ''' <summary>
    ''' pGrp1 and pGrp2 are the active main and second-camera graphs, and pNGrp1 and pNGrp2 are the
    ''' idle ones. Near the end of a file, the next file is built into the idle pair, the active
    ''' pair is torn down, and mintGraphState is flipped.
    ''' </summary>
    Private Sub PrSubActGrpNext(pGrp1 As DirectShowUtility.FilterGraphManager, pNGrp1 As DirectShowUtility.FilterGraphManager, pGrp2 As DirectShowUtility.FilterGraphManager, pNGrp2 As DirectShowUtility.FilterGraphManager, ByVal pps As Double)
        ' 距離データ更新
        Dim strFName As String = Nothing
        Dim strFName2 As String = Nothing
        ' A switch state recorded at a later time than the current position means playback has
        ' gone back, so the state returns to 1.
        If intfrmMainStatus >= 3 Then
            If dblfrmMainStatusTime > pps Then
                intfrmMainStatus = 1
            End If
        End If
        ' At or past the end both graphs are paused. If the play button is not already showing
        ' play, the idle-state buttons are restored.
        If pGrp1 IsNot Nothing And pps >= pGrp1.Duration Then
            Call pGrp1.Pause()
            If pGrp2 IsNot Nothing Then Call pGrp2.Pause()

            If Btn_Play.ImageKey <> DEF_IMG_PLAY_ACT Then
                Btn_Play.ImageKey = DEF_IMG_PLAY_ACT
                ' 表示ﾃﾞｰﾀｾｯﾄ
                If Sys.strPersonalDir = vbNullString Then
                    With BtnMkData
                        .ImageKey = DEF_IMG_AVIOUT_ACT
                        .Visible = True
                        ToolTip1.SetToolTip(BtnMkData, "動画（AVI）保存")
                    End With
                End If
                Btn_MkJpg.Visible = True
                Btn_BSlw.ImageKey = DEF_IMG_FWFAST_INA
                Btn_FSlw.ImageKey = DEF_IMG_FWSLOW_INA
            End If

        End If
        ' The handover starts within 0.7 of the end.
        If pps >= pGrp1.Duration - 0.7 Then
            ' オーバーラン時処理
            If mstrFileName <> vbNullString Then
                Dim vl As Integer
                Dim pdt As String
                Call pGrp1.IBasicAudio.get_Volume(vl)
                ' A volume of -30 marks a handover already started for this file, so later ticks
                ' skip this block. Setting it here also mutes the tail.
                If vl <> -30 Then
                    Call pGrp1.IBasicAudio.put_Volume(-30)
                    With Sys.MkAvi
                        ' The next file name is the current file number plus one. pdt is the save
                        ' path plus the first 14 characters of the title.
                        mstrNextFileName = CStr(CInt(mstrFileName) + 1)
                        pdt = .strSavePath & Sys.strAllTitle(.intArrayNo).Substring(0, 14)

                        intfrmMainStatus = 3
                        dblfrmMainStatusTime = pps
                        Call PrSubBrowserStop(EdgeBrowser)

                        If Sys.strPersonalDir = vbNullString Then
                            strFName = pdt & "_" & CStr(0) & "_" & mstrNextFileName & ".avi"
                        Else
                            ' An index beyond the second dimension of StructAviPlayInfo gives an
                            ' empty name, which leads to the branch for when no next file exists.
                            If StructAviPlayInfo.GetLength(1) > CInt(mstrNextFileName) Then
                                strFName = StructAviPlayInfo(Sys.MkAvi.intArrayNo, CInt(mstrNextFileName)).strFullPath_1st
                            Else
                                strFName = vbNullString
                            End If
                        End If
                        intTmEventCnt = 0
                        ' Timer_View stays stopped during the switch, so no tick runs while the
                        ' graphs are being replaced.
                        Timer_View.Enabled = False
                        If strFName <> vbNullString And IO.File.Exists(strFName) Then
                            If intfrmMainStatus < 3 Then
                                pGrp1.CurrentPosition = pGrp1.Duration - 1.2
                                Trace.WriteLine("表示ﾃﾞｰﾀ2作成終了: " & Now)
                                Timer_View.Enabled = True
                                intTmEventCnt = 0
                                Exit Sub
                            End If
                            ' Status 4 with the switch position lets the check at the top reset to
                            ' 1 once the new file plays from its start.
                            intfrmMainStatus = 4
                            dblfrmMainStatusTime = pps

                            If Me.WindowState <> FormWindowState.Maximized Then
                                Call PrSubSetDisplayLoading(True)
                            End If

                            mstrFileName = mstrNextFileName
                            Call PrSubBrowserStop(EdgeBrowser)
                            ' The running offset for the new file; Timer_View adds it to in-file
                            ' positions.
                            intTotalTime = PrFncTotalTime(CInt(mstrNextFileName))

                            Call PrSubBrowserViewSelect(EdgeBrowser)
                            Call PrSubSetPlayData(Sys, mstrNextFileName, PicGmpClose.Visible)
                            If Sys.intCameraMode(Sys.MkAvi.intArrayNo) <> 0 Then
                                If Sys.strPersonalDir = vbNullString Then
                                    strFName2 = pdt & "_" & CStr(1) & "_" & mstrNextFileName & ".avi"
                                Else
                                    strFName2 = StructAviPlayInfo(Sys.MkAvi.intArrayNo, CInt(mstrNextFileName)).strFullPath_2nd
                                End If

                                If strFName2 <> vbNullString Then

                                    ' The old secondary graph is destroyed before the idle
                                    ' secondary graph is built from the second-camera file.
                                    pGrp2.Stop() : pGrp2.Destroy()
                                    CreateGraphFromFile_SubDsp(strFName2, pNGrp2)

                                End If
                            End If
                            ' In event states other than 0, the old main graph is released before
                            ' the new one is created.
                            If Sys.intEventState <> 0 Then
                                pGrp1.Stop()
                                pGrp1.Destroy()
                            End If
                            CreateGraphFromFile(strFName, pNGrp1)
                            pNGrp1.Play()
                            If Sys.intCameraMode(Sys.MkAvi.intArrayNo) <> 0 Then
                                If strFName2 <> vbNullString Then pNGrp2.Play()
                            End If


                            Btn_Play.ImageKey = DEF_IMG_PAUSE_ACT

                            ' Receives both the old and the new graphs while the old ones still
                            ' exist; they are stopped and destroyed only afterwards.
                            Call PrSubKeepPlaySpeed(pGrp1, pGrp2, pNGrp1, pNGrp2)
                            Call pGrp1.Stop()
                            If pGrp2 IsNot Nothing Then
                                Call pGrp2.Stop()
                                Call pGrp2.Destroy()
                            End If

                            Call pGrp1.Destroy()

                            ' Flipping the state makes the idle pair the active one for every
                            ' other handler.
                            If mintGraphState = 1 Then mintGraphState = 2 Else mintGraphState = 1

                        Else
                            ' 表示ﾃﾞｰﾀｾｯﾄ
                            If Sys.strPersonalDir = vbNullString Then
                                With BtnMkData
                                    .ImageKey = DEF_IMG_AVIOUT_ACT
                                    .Visible = True
                                    ToolTip1.SetToolTip(BtnMkData, "動画（AVI）保存")
                                End With
                            End If
                            Btn_MkJpg.Visible = True
                            Btn_BSlw.ImageKey = DEF_IMG_FWFAST_INA
                            Btn_FSlw.ImageKey = DEF_IMG_FWSLOW_INA
                            ' With no next file, the volume read before the marker is restored, so
                            ' the next tick near the end runs this check again.
                            pGrp1.IBasicAudio.put_Volume(vl)
                        End If

                        Timer_View.Enabled = True
                        intTmEventCnt = 0
                    End With
                End If
            End If
        Else
            ' Until the last 0.7 of the file, each call only refreshes the browser view selection.
            Call PrSubBrowserViewSelect(EdgeBrowser)
        End If
    End Sub

End Class
