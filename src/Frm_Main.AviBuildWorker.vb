' Runs a BackgroundWorker job that builds a recording's tracks one by one through PuSubMkAvi,
' flags each finished track in Sys.intMkCompTrack, and picks the next track from the shared
' jump-play state and the track on screen (mstrFileName). The worker and the UI thread coordinate
' through progress values: 10 makes the progress handler open and play the first track and advance
' Sys.MkAvi.intSaveNo, which releases the worker's wait loop; 80 reports cancellation and 100
' reports the end. The rest of the file opens DirectShow graphs into the view panels, appends an
' entry to an error log ring inside a setup file and writes it back, and finds the removable drive
' that holds the recordings.
Option Strict Off
Option Explicit On
Imports System.IO
Imports Microsoft.Win32
Imports System.Threading
Imports System.ComponentModel
Imports System.Text

Imports System.Drawing.Drawing2D

Imports System.Runtime.InteropServices

Imports Microsoft.Web.WebView2.Core
Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    ' DirectShow クラスの作成

    'ビデオメモリ書き込みON時にgoogleMAP表示を行うか(0:Noマップ表示,1:マップ表示あり)

    Private Const DEF_IMG_FWFAST_ACT As String = "fw_fast.png"
    ''' <summary>
    ''' Image-list keys assigned to button ImageKey properties; CreateGraphFromFile puts the fast
    ''' key on Btn_BSlw and the slow key on Btn_FSlw.
    ''' </summary>
    Private Const DEF_IMG_FWSLOW_ACT As String = "FwSlow.png"
    Private Const DEF_IMG_RESTART_ACT As String = "ReStart.png"
    Private Const DEF_IMG_DSPSWAP_ACT As String = "dsp_swap.png"
    Private Const DEF_IMG_AVIOUT_ACT As String = "AVIOut.png"

    ''' <summary>
    ''' Worker body. It builds track 0, waits for the UI thread to start playback, then keeps
    ''' building incomplete tracks until every track is flagged or cancellation is requested. Each
    ''' track index in Sys.MkAvi.intSaveNo is paired with its first source file number in intNextNo.
    ''' </summary>
    Private Sub PrSubBGW_DoWork_Avi(ByVal pWorker As BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Set to 1 when no incomplete track was found near the shown track, so the next pass
        ' clears space around the shown track instead of building.
        Dim intFailFlg As Integer

        Dim i As Integer
        Dim j As Integer

        Dim intRangeS As Integer
        Dim intRangeE As Integer

        ' Holds either a track index from PrFncCheckTrackComp (-1 when all are done) or, in the
        ' burst loop, 1 for found and 0 for not found.
        Dim intCompTrack As Integer

        '初期設定

        intFailFlg = 0

        Sys.intErrorNo = 0
        ' DbDurat is cut back to a single zero slot; CreateGraphFromFile grows it as track
        ' durations become known.
        ReDim DbDurat(0)
        DbDurat(0) = 0

        intTotalTime = 0
        gblnWLine = False

        'AVI動画のファイル名称文字列、圧縮データの作成、及び書き込み用Streamの初期化
        With Sys.MkAvi
            Call PuSubMkAvi_ini(.intArrayNo, 0)
            Call PuSubMkAvi(.intArrayNo, 0)


            ' Track 0 counts as complete only when building it raised no error. The third argument
            ' to PrSubSetPlayData is the inverse of the map display flag.
            If Sys.intErrorNo = 0 Then
                Sys.intMkCompTrack(0) = 1
                If intGmapDispON = 1 Then
                    Call PrSubSetPlayData(Sys, CStr(.intSaveNo), False)
                Else
                    Call PrSubSetPlayData(Sys, CStr(.intSaveNo), True)
                End If

            End If


            ReDim JpgComm(0)
            '参照・処理

            If Sys.intErrorNo = 1 Then
                ' The wait loop below sees the pending cancel, reports 80 and leaves, so an error
                ' ends the job before any waiting.
                pWorker.CancelAsync()
            Else
                gblnWLine = True
                Timer_View.Enabled = True

                ' Value 10 falls in the 10–50 band that makes the progress handler, when
                ' mBGW_Status is 1, open and play the built track and then add one to intSaveNo.
                pWorker.ReportProgress(10)
                System.Threading.Thread.Sleep(10)
                ' 55 lies outside every band the handler acts on when mBGW_Status is 1, so at that
                ' status it changes nothing.
                pWorker.ReportProgress(55)
            End If

            ' Spins with no sleep until the progress-10 handler raises intSaveNo from 0 to 1, or
            ' until cancellation. Without that handler step the worker stays here.
            While .intSaveNo < 1
                'キャンセルが保留中かどうかを確認します
                If pWorker.CancellationPending Then
                    pWorker.ReportProgress(80)
                    e.Cancel = True
                    Exit Sub
                End If
            End While

            ' In mode 0 the tracks are only marked done here when all are already complete;
            ' otherwise the second loop further down builds the rest.
            If Sys.intPlayMode = 0 Then
                '通常モードの場合、
                intCompTrack = PrFncCheckTrackComp()
                If intCompTrack = -1 Then
                    '全てのトラックが作成完了の場合
                    Sys.intMkComp(.intArrayNo) = 1
                    ' Set to 1 here, but the final Else branch subtracts one, so the stored save
                    ' number ends as 0.
                    .intSaveNo = 1
                    Sys.intMkSaveNo(.intArrayNo) = .intSaveNo
                End If
            Else
                '全てのAVI動画ファイルの生成を、完了していない、最後を除くAVI動画ファイル全て
                While True
                    'AVI動画の作成処理中止処理
                    If Sys.intErrorNo = 1 Then
                        pWorker.CancelAsync()
                    End If

                    'キャンセルが保留中かどうかを確認します
                    If pWorker.CancellationPending Then
                        pWorker.ReportProgress(80)
                        e.Cancel = True
                        Exit Sub

                    Else
                        If intFailFlg = 0 Then
                            '前回の処理でエラーがなしの場合

                            'AVI動画の作成処理
                            Call PuSubMkAvi(Sys.MkAvi.intArrayNo, 0)

                            '作成が完了した場合
                            With Sys.MkAvi

                                ' The track just built is flagged; the index chosen on the
                                ' previous pass is the one PuSubMkAvi worked on.
                                Sys.intMkCompTrack(.intSaveNo) = 1

                                ' Status 1 means a jump to intJumpPlayTrack was requested. If that
                                ' track is ready, the status goes to 3 and the neighbour after it
                                ' is built next, or the one before it when it is the last. If it
                                ' is not ready, it is built next and the status goes to 2.
                                If intJumpPlayStatus = 1 Then

                                    If Sys.intMkCompTrack(intJumpPlayTrack) = 1 Then

                                        intJumpPlayStatus = 3

                                        ' GetLength(0) - 1 is the last track index. With 8 tracks
                                        ' and a target of 7, 7 >= 8 fails, so track 6 is chosen
                                        ' instead.
                                        If Sys.intMkCompTrack.GetLength(0) - 1 >= intJumpPlayTrack + 1 Then

                                            .intSaveNo = intJumpPlayTrack + 1

                                            ' Each track starts DEF_CNT_FILE_CONNECT source
                                            ' entries after the previous one, so track n reads its
                                            ' first file number from column n ×
                                            ' DEF_CNT_FILE_CONNECT.
                                            .intNextNo = Sys.structAllUseFile(.intArrayNo, .intSaveNo * DEF_CNT_FILE_CONNECT).FileNo

                                        Else
                                            .intSaveNo = intJumpPlayTrack - 1

                                            .intNextNo = Sys.structAllUseFile(.intArrayNo, .intSaveNo * DEF_CNT_FILE_CONNECT).FileNo

                                        End If
                                    Else
                                        .intSaveNo = intJumpPlayTrack
                                        .intNextNo = Sys.structAllUseFile(.intArrayNo, intJumpPlayTrack * DEF_CNT_FILE_CONNECT).FileNo

                                        intJumpPlayStatus = 2
                                    End If

                                ElseIf intJumpPlayStatus = 2 Then

                                    ' In status 2 the status moves to 3 once the target is built,
                                    ' but the next track is still the target's neighbour, as in
                                    ' status 1.
                                    If Sys.intMkCompTrack(intJumpPlayTrack) = 1 Then
                                        intJumpPlayStatus = 3
                                    End If

                                    If Sys.intMkCompTrack.GetLength(0) - 1 >= intJumpPlayTrack + 1 Then
                                        .intSaveNo = intJumpPlayTrack + 1
                                        .intNextNo = Sys.structAllUseFile(.intArrayNo, .intSaveNo * DEF_CNT_FILE_CONNECT).FileNo
                                    Else
                                        .intSaveNo = intJumpPlayTrack - 1
                                        .intNextNo = Sys.structAllUseFile(.intArrayNo, .intSaveNo * DEF_CNT_FILE_CONNECT).FileNo

                                    End If

                                Else


                                    '画面の後ろのファイルで生成が終わっていないファイルを検出
                                    'Fwdを優先
                                    intCompTrack = Nothing

                                    ' Searches forward first, from the shown track through four
                                    ' tracks after it. With mstrFileName "3" and 10 tracks, tracks
                                    ' 3 to 7 are tested and the first unflagged one is built.
                                    For j = 0 To 4

                                        If CInt(mstrFileName) + j <= Sys.intMkCompTrack.GetLength(0) - 1 Then
                                            If Sys.intMkCompTrack(CInt(mstrFileName) + j) = 0 Then

                                                .intSaveNo = CInt(mstrFileName) + j
                                                .intNextNo = Sys.structAllUseFile(.intArrayNo, .intSaveNo * DEF_CNT_FILE_CONNECT).FileNo
                                                intCompTrack = 1
                                                Exit For
                                            Else
                                                intCompTrack = Nothing
                                            End If
                                        End If
                                    Next

                                    ' Only when no forward track qualified, tracks 1 to 5 before
                                    ' the shown one are tested, stopping at index 0.
                                    If intCompTrack = 0 Then
                                        For j = 1 To 5

                                            If CInt(mstrFileName) - j >= 0 Then

                                                If Sys.intMkCompTrack(CInt(mstrFileName) - j) = 0 Then
                                                    .intSaveNo = CInt(mstrFileName) - j
                                                    .intNextNo = Sys.structAllUseFile(.intArrayNo, .intSaveNo * DEF_CNT_FILE_CONNECT).FileNo

                                                    intCompTrack = 1
                                                    Exit For
                                                Else
                                                    intCompTrack = Nothing
                                                End If
                                            End If
                                        Next


                                    End If

                                    ' Nothing unbuilt within the window from five tracks before to
                                    ' four tracks after the shown track, so the next pass clears
                                    ' space instead.
                                    If intCompTrack = 0 Then
                                        intFailFlg = 1
                                    End If

                                End If


                            End With
                        ElseIf intJumpPlayStatus = 1 Or intJumpPlayStatus = 2 Then
                            ' A pending jump overrides the failure; the flag is cleared so the
                            ' next pass builds again and follows the jump branch.
                            intFailFlg = 0

                        Else
                            '前回の処理でエラーありの場合

                            If CInt(mstrFileName) - 5 < 0 Then
                                ' The window is clamped to the array. With the shown track at 2
                                ' and 10 tracks, the window runs from 0 to 6; at 8 it runs from 3
                                ' to 9.
                                intRangeS = 0
                            Else
                                intRangeS = CInt(mstrFileName) - 5
                            End If

                            If CInt(mstrFileName) + 4 > Sys.intMkCompTrack.GetLength(0) - 1 Then
                                intRangeE = Sys.intMkCompTrack.GetLength(0) - 1
                            Else
                                intRangeE = CInt(mstrFileName) + 4
                            End If

                            '範囲外の完了してしまったファイルを削除後、範囲内で未完了のファイルを生成

                            '範囲外の削除
                            For i = 0 To Sys.intMkCompTrack.GetLength(0) - 1
                                ' Completed tracks outside the window have their files deleted and
                                ' their flags cleared, which can make them candidates again when
                                ' the view moves back.
                                If Sys.intMkCompTrack(i) = 1 Then
                                    If i < intRangeS Or i > intRangeE Then
                                        Call PrSubBurstFileDelete(i)
                                        Sys.intMkCompTrack(i) = 0
                                    End If
                                End If
                            Next

                            ' Scans from the top of the window down, so the highest unbuilt track
                            ' in range is built next. If none is found, the fail flag stays set
                            ' and the clearing repeats on the next pass.
                            For i = intRangeE To intRangeS Step -1
                                If Sys.intMkCompTrack(i) = 0 Then
                                    Sys.MkAvi.intSaveNo = i
                                    Sys.MkAvi.intNextNo = Sys.structAllUseFile(Sys.MkAvi.intArrayNo, Sys.MkAvi.intSaveNo * DEF_CNT_FILE_CONNECT).FileNo
                                    intFailFlg = 0
                                    Exit For

                                End If
                            Next

                        End If

                    End If

                    ' Polling interval. This loop has no exit other than the cancellation path, so
                    ' in this mode the code after it is not reached.
                    System.Threading.Thread.Sleep(100)

                End While
            End If

            ' Builds the remaining tracks when mode 0 did not find them all complete. The loop
            ' exits only when PrFncCheckTrackComp returns -1, or returns from the method on
            ' cancellation.
            If Sys.intMkComp(Sys.MkAvi.intArrayNo) <> 1 Then
                '未完成のトラックが無くなり、作成完了のマークがされるまで処理を繰り返す
                While True
                    'AVI動画の作成処理中止処理
                    If Sys.intErrorNo = 1 Then
                        pWorker.CancelAsync()
                    End If

                    'キャンセルが保留中かどうかを確認します
                    If pWorker.CancellationPending Then
                        pWorker.ReportProgress(80)
                        e.Cancel = True
                        Exit Sub
                    End If
                    Call PuSubMkAvi(Sys.MkAvi.intArrayNo, 0)

                    With Sys.MkAvi
                        Sys.intMkCompTrack(.intSaveNo) = 1

                        ' Returns the lowest unflagged index, which becomes the wrap-around target
                        ' below.
                        intCompTrack = PrFncCheckTrackComp()
                        If intCompTrack = -1 Then
                            '全てのトラックが作成完了の場合
                            Sys.intMkComp(.intArrayNo) = 1

                            ' After everything is built, the save number points at the last track.
                            .intSaveNo = Sys.intMkCompTrack.GetLength(0) - 1

                            Sys.intMkSaveNo(.intArrayNo) = .intSaveNo

                            If intJumpPlayStatus > 0 Then
                                intJumpPlayStatus = 3

                            End If

                            Exit While
                        Else
                            '現在のファイルをスキップして作成を行うモード

                            If intJumpPlayStatus = 1 Then
                                '特定位置に飛ぶモード
                                If Sys.intMkCompTrack(intJumpPlayTrack) = 1 Then
                                    'すでに作成済みの特定位置に飛んだ場合

                                    intJumpPlayStatus = 3

                                    intCompTrack = PrFncCheckTrackComp()

                                    ' Once the jump target is ready, building goes back to the
                                    ' lowest unbuilt track when the last track was just done;
                                    ' otherwise it takes the next index, raised to at least the
                                    ' lowest unbuilt one.
                                    If .intSaveNo = Sys.intMkCompTrack.GetLength(0) - 1 Then
                                        .intSaveNo = intCompTrack
                                        .intNextNo = Sys.structAllUseFile(.intArrayNo, intCompTrack * DEF_CNT_FILE_CONNECT).FileNo

                                    Else
                                        '作成完了の次のトラック番号に飛ぶ
                                        .intSaveNo = .intSaveNo + 1
                                        ' This step does not test whether the new index is already
                                        ' flagged; the status is now 3, so later passes use the Do
                                        ' loop below.
                                        If .intSaveNo < intCompTrack Then
                                            .intSaveNo = intCompTrack
                                        End If
                                        .intNextNo = Sys.structAllUseFile(.intArrayNo, .intSaveNo * DEF_CNT_FILE_CONNECT).FileNo

                                    End If
                                Else
                                    '未作成の特定位置に飛ぶモードの場合
                                    .intSaveNo = intJumpPlayTrack
                                    .intNextNo = Sys.structAllUseFile(.intArrayNo, intJumpPlayTrack * DEF_CNT_FILE_CONNECT).FileNo

                                    intJumpPlayStatus = 2

                                End If
                            Else
                                '画面を移行しないように未完成のトラックを作成するモードの場合

                                '作成完了したトラックを抽出し、続きのトラックから作成する

                                Do
                                    ' Advances to the next unflagged track and wraps to the lowest
                                    ' unflagged one after the last index. Example: flags
                                    ' [1,1,1,1,0,1] after building 2 give first incomplete 4; 3 is
                                    ' raised to 4, which is unflagged, so 4 is next. Building 5
                                    ' with first incomplete 2 wraps to 2.
                                    If .intSaveNo = Sys.intMkCompTrack.GetLength(0) - 1 Then
                                        '最後のトラックの場合、未完成の最初のトラックに戻る
                                        .intSaveNo = intCompTrack
                                        Exit Do
                                    End If

                                    '作成完了の次のトラック番号に飛ぶ
                                    .intSaveNo = .intSaveNo + 1
                                    If .intSaveNo < intCompTrack Then
                                        .intSaveNo = intCompTrack
                                    End If

                                Loop While Sys.intMkCompTrack(.intSaveNo) <> 0

                                '未完成トラックを発見
                                .intNextNo = Sys.structAllUseFile(.intArrayNo, .intSaveNo * DEF_CNT_FILE_CONNECT).FileNo

                            End If
                        End If

                    End With
                    ' A status-2 jump is finished once its target is flagged, even when this pass
                    ' built another track.
                    If intJumpPlayStatus = 2 Then
                        If Sys.intMkCompTrack(intJumpPlayTrack) = 1 Then
                            intJumpPlayStatus = 3

                        End If
                    End If

                    System.Threading.Thread.Sleep(100)
                End While
            Else
                '全てのカメラ動画ファイルを保存済みの状態で

                With Sys.MkAvi

                    ' All tracks were already marked done, so the stored save number is one below
                    ' the current one.
                    .intSaveNo = Sys.MkAvi.intSaveNo - 1

                    Sys.intMkSaveNo(.intArrayNo) = .intSaveNo

                End With

            End If

            ' 100 resets the status label colour in the progress handler at status 1; at status 2
            ' any value of 90 or more runs the completion steps.
            pWorker.ReportProgress(100)

        End With

    End Sub

    ''' <summary>
    ''' Returns the index of the first unflagged track, or -1 when every entry is nonzero. An empty
    ''' array also yields -1, because the loop never runs and the counter stays 0, which equals the
    ''' length.
    ''' </summary>
    Private Function PrFncCheckTrackComp() As Integer

        With Sys
            For PrFncCheckTrackComp = 0 To .intMkCompTrack.GetLength(0) - 1
                If .intMkCompTrack(PrFncCheckTrackComp) = 0 Then

                    Exit For
                End If

            Next
            ' When the For loop runs to the end without Exit For, the function-name counter is
            ' left one past the upper bound, equal to the length. Example: [1,1,0,1] stops at 2;
            ' [1,1,1] ends at 3 and becomes -1.
            If PrFncCheckTrackComp = .intMkCompTrack.GetLength(0) Then
                PrFncCheckTrackComp = -1
            End If

        End With

    End Function
    ''' <summary>
    ''' Same search as PrFncCheckTrackComp, exposed publicly for callers outside this form.
    ''' </summary>
    Public Function PuFncCheckTrackComp() As Integer

        With Sys
            For PuFncCheckTrackComp = 0 To .intMkCompTrack.GetLength(0) - 1
                If .intMkCompTrack(PuFncCheckTrackComp) = 0 Then

                    Exit For
                End If

            Next
            If PuFncCheckTrackComp = .intMkCompTrack.GetLength(0) Then
                PuFncCheckTrackComp = -1
            End If

        End With

    End Function


    ''' <summary>
    ''' Same search again; the same -1 rule for all-complete or empty arrays applies.
    ''' </summary>
    Private Function PrFncCheckTrackComp_Burst() As Integer

        With Sys
            For PrFncCheckTrackComp_Burst = 0 To .intMkCompTrack.GetLength(0) - 1
                If .intMkCompTrack(PrFncCheckTrackComp_Burst) = 0 Then

                    Exit For
                End If

            Next
            If PrFncCheckTrackComp_Burst = .intMkCompTrack.GetLength(0) Then
                PrFncCheckTrackComp_Burst = -1
            End If

        End With

    End Function

    ''' <summary>
    ''' Runs on the UI thread for each ReportProgress. mBGW_Status 0 ignores every value, 2 drives
    ''' the movie-output screen, and any other status handles values 10–50 (start playback), 80
    ''' (cancel or error) and 100 (done).
    ''' </summary>
    Private Sub BgWorker1_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BgWorker1.ProgressChanged
        Dim strFDay As String
        Dim intWaitSet As Integer
        Dim i As Integer

        If mBGW_Status = 0 Then
            Exit Sub
        Else
            'AVI動画作成
            If mBGW_Status = 2 Then

                ' From 90 upward the output job counts as finished, and the controls are restored
                ' for normal viewing.
                If e.ProgressPercentage >= 90 Then

                    Call PrSubPicOutMakeAvi_Comp()
                    intWaitSet = My.Computer.Clock.TickCount

                    ' Waits about one second while pumping messages, so the completion display
                    ' stays visible without blocking the form.
                    While My.Computer.Clock.TickCount <= intWaitSet + 1000
                        Thread.Sleep(300)
                        Application.DoEvents()
                    End While

                    Pnl_Menu.Left = 0

                    PicWait.Visible = False

                    ' Clicks again the RadioButs entry that matches the checked radio button,
                    ' reapplying that channel selection.
                    If RadioButton2.Checked = True Then
                        RadioButs(1).PerformClick()    'デジタル１

                    ElseIf RadioButton3.Checked = True Then
                        RadioButs(2).PerformClick()    'デジタル２

                    ElseIf RadioButton4.Checked = True Then
                        RadioButs(3).PerformClick()    'デジタル３

                    ElseIf RadioButton7.Checked = True Then
                        RadioButs(6).PerformClick()    '赤外線

                    ElseIf RadioButton8.Checked = True Then
                        RadioButs(7).PerformClick()    'ラジエータ

                    End If

                    ' Clears all eight channel check boxes and resets the select-all box to its
                    ' unchecked caption.
                    For i = 0 To 7
                        CheckBoxs(i).Checked = False
                    Next


                    With ckbALL
                        .Checked = False
                        .Text = "すべて選択する"
                        .Visible = True
                    End With


                    SBLbl_Status.Text = "停止中"

                    Call PrSubPicOutInfo()

                    Call PrSubSetThreadSuspend(0)
                Else

                    Call PrSubPicOutMakeAvi_Info(intMakeAvi_Ratio)

                    SBLbl_Status.Text = "動画作成中"

                End If
            Else

                ' Only value 10 is reported inside this band. The extra status check makes a late
                ' report after the worker has finished do nothing.
                If e.ProgressPercentage >= 10 And e.ProgressPercentage <= 50 Then

                    If mBGW_Status <> 1 Then
                        Exit Sub
                    End If

                    With Sys.MkAvi

                        intDsp_ArrNo = 0

                        mintGraphState = 1

                        ' Resets the view to track 0 on the main graph set (mintGraphState 1)
                        ' before opening files.
                        mstrFileName = 0
                        Call PrSubSetPlayData(Sys, CStr(.intSaveNo), False)

                        Call PrSubInfoDisplayChange(True, True)

                        intTotalTime = PrFncTotalTime(0)

                        intOutGrpFlg = 0

                        ' The first 14 characters of the title serve as a file prefix, so track n
                        ' of camera 0 is strFDay & "_0_n.avi" and camera 1 uses "_1_n.avi".
                        strFDay = .strSavePath & Sys.strAllTitle(.intArrayNo).Substring(0, 14)

                        ' The second camera file is opened only when the camera mode is nonzero.
                        ' Because intOutGrpFlg was set to 0 just above, it goes to Pnl_View2 and
                        ' the main file to Pnl_View.
                        If Sys.intCameraMode(Sys.MkAvi.intArrayNo) <> 0 Then
                            Call CreateGraphFromFile_SubDsp(strFDay & "_" & 1 & "_" & CStr(.intSaveNo) & ".avi", mGrp3)

                            mGrp3.Play()


                            Btn_Swap.ImageKey = DEF_IMG_DSPSWAP_ACT
                        End If

                        Call CreateGraphFromFile(strFDay & "_" & 0 & "_" & CStr(.intSaveNo) & ".avi", mGrp)

                        mGrp.Play()
                        Btn_Play.ImageKey = DEF_IMG_PAUSE_ACT


                        ' In the maximized window the video panel fills the form, leaving 76
                        ' pixels at the bottom, and the map browser is hidden and stopped.
                        If Me.WindowState = FormWindowState.Maximized Then
                            Call SetAdjustType(DirectShowUtility.FilterGraphManager.AdjustTypeValue.KeepAspectRate)

                            With Pnl_View
                                .Left = 0
                                .Top = 0
                                .Width = Me.Width
                                .Height = Me.Height - 76
                            End With
                            Call PrSubInfoAreaChange(False)

                            PicGmpClose.Visible = False

                            Call PrSubBrowserVisibleSet(False, EdgeBrowser)

                            Call PrSubBrowserStop(EdgeBrowser)

                        End If

                        ' This increment ends the worker's wait loop on intSaveNo < 1; it must
                        ' follow the graph setup so the worker does not move ahead first.
                        .intSaveNo = .intSaveNo + 1

                        PicWait.Visible = False

                        Btn_ReStart.ImageKey = DEF_IMG_RESTART_ACT

                        MaximizeBox = True

                    End With
                ElseIf e.ProgressPercentage = 80 Then
                    SBLbl_Status.ForeColor = Color.WhiteSmoke

                    If PicWait.Visible Then
                        PicWait.Visible = False
                    End If

                    ' An error value of 1 means a data fault ended the job, so the repair flag is
                    ' written to the setup file before the user is told.
                    If Sys.intErrorNo = 1 Then
                        'intErrorNoを1(異常データ)で終了した場合

                        Call PrSubSetRepair()

                        If True Then

                            MessageBox.Show("データの異常を検出しました。" & vbCrLf _
                                            & "本体にSDカードを挿入し、起動すると自動的に修復を行います。", _
                                            "データ異常検出", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                        End If


                    End If


                ElseIf e.ProgressPercentage = 100 Then
                    SBLbl_Status.ForeColor = Color.WhiteSmoke

                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Any finished run, cancelled or not, returns the state to 1, which is the state in which the
    ''' progress handler acts on 10.
    ''' </summary>
    Private Sub BgWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BgWorker1.RunWorkerCompleted

        mBGW_Status = 1

    End Sub


    ''' <summary>
    ''' Chooses the newer valid setup file, marks it for repair, appends an error log entry, raises
    ''' the log counter and writes the data back. If both checks return -1, nothing is written.
    ''' </summary>
    Private Sub PrSubSetRepair()

        Dim bytcWriteData() As Byte

        Dim intSave As Long
        Dim intPickUp As Long

        Dim strSetupFileName As String

        Dim uintLogCount As UInteger
        Dim bytcCountData() As Byte

        'まずsetup.datが有効か否かを探す
        intSystemFileNo = 0
        ' PrFncChkSetupFile returns -1 for an unusable file. When both are usable the larger
        ' result wins and a tie keeps Setup.dat.
        intSave = PrFncChkSetupFile(0, Sys.uintSavPassKey2, "Setup.dat")
        intPickUp = PrFncChkSetupFile(0, Sys.uintSavPassKey2, "Setup_b.dat")
        If intSave <> -1 Then
            If intPickUp <> -1 Then
                If intSave >= intPickUp Then
                    intSystemFileNo = 0
                Else
                    intSystemFileNo = 1
                End If
            Else
                intSystemFileNo = 0
            End If
        Else
            If intPickUp <> -1 Then
                intSystemFileNo = 1
            Else
                Exit Sub

            End If
        End If

        If intSystemFileNo = 0 Then
            strSetupFileName = "Setup.dat"
        Else
            strSetupFileName = "Setup_b.dat"
        End If

        bytcWriteData = System.IO.File.ReadAllBytes(Sys.strRootDir & strSetupFileName)

        ' Byte 8 receives the marker value and offset 22 the first two bytes of ErrorNum; the log
        ' entry written next copies the 80 bytes from offset 24 onward.
        bytcWriteData(8) = &H55
        System.Buffer.BlockCopy(System.BitConverter.GetBytes(ErrorNum), 0, bytcWriteData, 22, 2)

        Call PrFncSetLog_ReNew(&H40, bytcWriteData)


        ' The 32-bit counter at &H19F4 is raised by one and the same value is written to &H19F4,
        ' &H41F4 and &H43F4, keeping all three copies equal.
        uintLogCount = BitConverter.ToUInt32(bytcWriteData, &H19F4)
        uintLogCount = uintLogCount + 1

        '書き込み準備


        bytcCountData = BitConverter.GetBytes(uintLogCount)

        System.Buffer.BlockCopy(bytcCountData, 0, bytcWriteData, &H19F4, 4)

        System.Buffer.BlockCopy(bytcCountData, 0, bytcWriteData, &H41F4, 4)
        System.Buffer.BlockCopy(bytcCountData, 0, bytcWriteData, &H43F4, 4)

        ' Target 0 is tried first; target 1 is used only when that fails, and its success produces
        ' the message about files saved to the desktop.
        If PrFncWriteSetupData(bytcWriteData, 0) = False Then

            If PrFncWriteSetupData(bytcWriteData, 1) = True Then

                MessageBox.Show("SDカードに書き込みができませんでした。" & vbCrLf & vbCrLf _
                                   & "「setup.dat, setup_b.dat｣をデスクトップに保存しました。" & vbCrLf _
                                   & "SDカードに上書きコピーしてください。", "デスクトップに保存しました", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                MessageBox.Show("書き込みができません。", "書き込みNG", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If
        End If

    End Sub
    'エラーログデータのセット(追記)
    Private Function PrFncSetLog_ReNew(ByRef pbytCheck As Byte, ByRef pbytData() As Byte) As Integer
        ' Log ring of 100 entries of 96 bytes from &H1C70. The Int16 at &H1C04 is the oldest entry
        ' and the one at &H1C06 the entry count. Expects the pointer in 0–99 and the count in
        ' 0–100.
        Dim intSavePtr As Short
        Dim intSaveCount As Short
        Dim intPosPtr As Short

        intSavePtr = System.BitConverter.ToInt16(pbytData, &H1C04)
        intSaveCount = System.BitConverter.ToInt16(pbytData, &H1C06)
        ' Next free slot is (pointer + count) mod 100. A single subtraction is enough within those
        ' ranges: pointer 95 and count 100 give 95, which overwrites the oldest entry.
        intPosPtr = intSavePtr + intSaveCount

        If intPosPtr > 99 Then
            intPosPtr = intPosPtr - 100

        End If

        'ポインタ位置を書き換え
        'log-Dataへ直接追記
        System.Buffer.BlockCopy(PrFncGetDateTime(), 0, pbytData, &H1C70 + 96 * intPosPtr, 12)
        ' Entry layout: 12 bytes of timestamp, the check byte at 12, and from byte 16 a copy of
        ' bytes 24–103 of the same buffer.
        pbytData(&H1C70 + 96 * intPosPtr + 12) = pbytCheck
        System.Buffer.BlockCopy(pbytData, 24, pbytData, &H1C70 + 96 * intPosPtr + 16, 80)

        ' When the ring is full (count 100), the pointer moves past the overwritten oldest entry
        ' and wraps from 99 to 0; otherwise only the count grows.
        If intSaveCount > 99 Then
            intSavePtr = intSavePtr + 1
            If intSavePtr > 99 Then
                intSavePtr = 0
            End If

        Else
            intSaveCount = intSaveCount + 1
        End If

        System.Buffer.BlockCopy(System.BitConverter.GetBytes(intSavePtr), 0, pbytData, &H1C04, 2)
        System.Buffer.BlockCopy(System.BitConverter.GetBytes(intSaveCount), 0, pbytData, &H1C06, 2)

    End Function

    '日時の書込
    Private Function PrFncGetDateTime() As Byte()

        Dim strSplitDate() As String
        ' Upper bound 12 gives 13 bytes, all zero at first; callers copy the first 12.
        Dim bytData(12) As Byte
        Dim dtBuffer As Date
        Dim i As Integer

        dtBuffer = DateTime.Now
        strSplitDate = dtBuffer.ToString("yyyy,MM,dd,HH,mm,ss").Split(",")

        'タイプ・戻り値
        bytData(0) = 2
        bytData(9) = 0

        '年号
        System.Buffer.BlockCopy(System.BitConverter.GetBytes(CType(strSplitDate(0), Short)), 0, bytData, 2, 2)

        ' Bytes 4–8 receive month, day, hour, minute and second in that order; for example
        ' 14:05:09 gives bytes 6–8 = 14, 5, 9. Byte 1 stays 0.
        For i = 0 To strSplitDate.Length - 2
            bytData(4 + i) = CType(strSplitDate(i + 1), Byte)
        Next

        PrFncGetDateTime = bytData

    End Function

    ''' <summary>
    ''' Gives both graphs of the main set the same sizing mode; SetAdjustType2 does the same for
    ''' mGrp3 and mGrp4.
    ''' </summary>
    Private Sub SetAdjustType(ByVal Value As DirectShowUtility.FilterGraphManager.AdjustTypeValue)
        mGrp.AdjustType = Value
        mGrp2.AdjustType = Value
    End Sub
    Private Sub SetAdjustType2(ByVal Value As DirectShowUtility.FilterGraphManager.AdjustTypeValue)
        mGrp3.AdjustType = Value
        mGrp4.AdjustType = Value
    End Sub
    'video
    Private Sub DestroyGraph()
        ' mintGraphState 1 selects mGrp and mGrp3; any other value destroys mGrp2 and mGrp4,
        ' whichever graph actually failed.
        If mintGraphState = 1 Then
            mGrp.Destroy()
            mGrp3.Destroy()
        Else
            mGrp2.Destroy()
            mGrp4.Destroy()
        End If
    End Sub


    ''' <summary>
    ''' Opens a file into pGrp paused, routes its video window by intOutGrpFlg (0 means Pnl_View),
    ''' sizes the position trackbar and caches the track duration in DbDurat at index mstrFileName.
    ''' </summary>
    Private Sub CreateGraphFromFile(ByVal Filename As String, ByVal pGrp As DirectShowUtility.FilterGraphManager)
        Try

            With pGrp

                'グラフの構築
                .OpenFile(Filename)
                'Video ウインドウの親ウインドウを指定
                If intOutGrpFlg = 0 Then
                    Call SetAdjustType(DirectShowUtility.FilterGraphManager.AdjustTypeValue.KeepAspectRate)
                    .SetParentWindow(Pnl_View, True)
                Else
                    Call SetAdjustType2(DirectShowUtility.FilterGraphManager.AdjustTypeValue.KeepAspectRate)
                    .SetParentWindow(Pnl_View2, True)
                End If

                '一時停止
                .Pause()

            End With

            ' mEventCancel is held True while the trackbar's Maximum and Value are rewritten, and
            ' set back to False afterwards.
            mEventCancel = True

            If Sys.intEventState <> 0 And Not Sys.intEventState = 6 Then
                With TBar_Position
                    '最大時間の設定
                    .Maximum = pGrp.Duration * POSITIONBIAS
                    .Value = 0

                    ' Caches the duration only once and, for a nonzero duration, grows DbDurat by
                    ' one zero slot. Example: with DbDurat = (0) and track 0 of duration d, it
                    ' becomes (d, 0).
                    If DbDurat(mstrFileName) = 0 Then

                        If pGrp.Duration <> 0 Then

                            DbDurat(mstrFileName) = pGrp.Duration

                            ReDim Preserve DbDurat(CInt(mstrFileName) + 1)

                            DbDurat(CInt(mstrFileName) + 1) = 0

                        End If
                    End If
                End With
            Else
                ' For event state 0 or 6 the bar runs from 0 to 100. DbDurat is updated in place
                ' when long enough, or resized to end exactly at this index and filled even with a
                ' zero duration.
                TBar_Position.Maximum = 100

                If DbDurat.Length > CInt(mstrFileName) Then

                    If pGrp.Duration <> 0 Then

                        DbDurat(mstrFileName) = pGrp.Duration
                    End If

                Else

                    ReDim Preserve DbDurat(mstrFileName)

                    DbDurat(mstrFileName) = pGrp.Duration
                End If
            End If
            mEventCancel = False

            '一般編集ボタン・ツールチップ表示
            With BtnMkData
                .ImageKey = DEF_IMG_AVIOUT_ACT
                .Visible = False

            End With
            ToolTip1.SetToolTip(BtnMkData, "動画（AVI）保存")
            Btn_MkJpg.Visible = False

            Btn_BSlw.ImageKey = DEF_IMG_FWFAST_ACT
            Btn_FSlw.ImageKey = DEF_IMG_FWSLOW_ACT

            intJsCounter = 0

            System.Threading.Thread.Sleep(100)

        Catch ex As Exception
            MessageBox.Show("ファイルを開けません。" & vbCrLf & ex.Message)
            ' Any failure while opening or sizing shows the exception text and tears down the
            ' graph set chosen by mintGraphState.
            DestroyGraph()
        End Try
    End Sub


    ''' <summary>
    ''' Mirror of CreateGraphFromFile for the second camera: with intOutGrpFlg 0 it goes to
    ''' Pnl_View2, and it skips the trackbar and duration handling.
    ''' </summary>
    Private Sub CreateGraphFromFile_SubDsp(ByVal Filename As String, ByVal pGrp As DirectShowUtility.FilterGraphManager)

        Try

            With pGrp

                'グラフの構築
                .OpenFile(Filename)
                'Video ウインドウの親ウインドウを指定
                If intOutGrpFlg = 0 Then
                    Call SetAdjustType2(DirectShowUtility.FilterGraphManager.AdjustTypeValue.KeepAspectRate)
                    .SetParentWindow(Pnl_View2, True)
                Else
                    Call SetAdjustType(DirectShowUtility.FilterGraphManager.AdjustTypeValue.KeepAspectRate)
                    .SetParentWindow(Pnl_View, True)
                End If

                '一時停止
                .Pause()
                ' -10000 is the lowest IBasicAudio volume, which silences this graph so only the
                ' main graph is heard.
                .IBasicAudio.put_Volume(-10000)


            End With

        Catch ex As Exception
            MessageBox.Show("ファイルを開けません。" & vbCrLf & ex.Message)
            DestroyGraph()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when some ready removable drive has system.sys, folders 0 and 1, and a
    ''' setup.dat accepted by PrFncChkModel. The loop does not stop at a match, so the last matching
    ''' drive becomes Sys.strRootDir.
    ''' </summary>
    Private Function PrFncChkDrvTyp_Remv() As Boolean

        Dim drives As DriveInfo() = System.IO.DriveInfo.GetDrives
        Dim dInfo As DriveInfo
        Dim bExist As Boolean = False

        For Each dInfo In drives

            If dInfo.DriveType = DriveType.Removable Then
                'リムーバブルメディアであれば

                'USBフラッシュドライブ（システムボリューム情報）有無
                If dInfo.IsReady AndAlso PuFncFileExist(dInfo.Name & "system.sys") = True _
                    AndAlso (PuFncDirExist(dInfo.Name & "0") And PuFncDirExist(dInfo.Name & "1")) _
                    AndAlso PrFncChkModel(dInfo.Name & "setup.dat") = True Then

                    bExist = True

                    ' DriveInfo.Name ends with a backslash (for example "E:\"), so the file names
                    ' above are appended without a separator.
                    Sys.strRootDir = dInfo.Name

                End If

            End If
        Next dInfo

        PrFncChkDrvTyp_Remv = bExist
    End Function

End Class
