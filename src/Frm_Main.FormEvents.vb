' Handles the main window's lifecycle and its playback buttons. Load prepares the temporary
' folders, the map browser, the controls and the timers. Closing asks for confirmation. Closed
' frees the DirectShow graphs, deletes the temporary folders and ejects the SD card. Playback runs
' on one of two graph pairs, chosen by mintGraphState: 1 selects mGrp with mGrp3, and any other
' value selects mGrp2 with mGrp4. Every button handler first checks its own ImageKey, which serves
' as its enabled/disabled state. It also checks that Pnl_Menu.Left equals -Pnl_Menu.Width, the
' panel position in which playback commands are accepted. blnGraphchange acts as a busy flag
' shared by ReStart, Back and Fore.
Option Strict On
Option Explicit On
Option Infer Off '型推論がONのときは、ローカル変数の型指定が省略可能となるが、明示を徹底するためOFFを指定

Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports System.Threading
Imports System.Windows.Forms.WebBrowser
Imports System.Drawing.Drawing2D
Imports DirectShowUtility
Imports PRO4View.mdlAvi
Imports Microsoft.Web.WebView2.Core


Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

#Region " Handles句"
    Private Sub Frm_Main_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Characters above code 255 are swallowed so that only low codes reach the byte conversion
        ' below.
        If e.KeyChar > ChrW(255) Then
            e.Handled = True
            Exit Sub
        End If
        ' The earlier guard keeps AscW at or below 255, so CByte cannot overflow; code 27 is the
        ' Escape key, which closes the form.
        Select Case CByte(AscW(e.KeyChar))
            Case 27
                Me.Close()
        End Select
    End Sub
    Private Sub Frm_Main_Load(sender As Object, e As EventArgs) Handles Me.Load
        System.Diagnostics.Trace.Listeners.Add(New System.Diagnostics.TextWriterTraceListener(Console.Out))
        PuFncRegistryRegistration("PRO4View.exe", 11001)

        ' The minor and build numbers are concatenated with no separator between them, so version
        ' 1.2.3 gives "1.23".
        Dim strVersion As String = My.Application.Info.Version.Major.ToString + "." + My.Application.Info.Version.Minor.ToString + My.Application.Info.Version.Build.ToString
        If My.Application.Info.AssemblyName <> "SmartDriveView2" Then
            Me.Text = DEF_TITLE_VER_1000
        End If

        ' -1 is lower than any display state, so the map redraw in Resize, which needs at least
        ' FirstDisplay, stays off until a later step raises this value.
        intfrmMainStatus = -1
        JpgComm = New JpgComment(0) {}
        Me.MaximizeBox = False
        ' This places the panel 100 pixels beyond -Width. It therefore does not match the exact
        ' -Width position that the handlers test, and they treat the form as not being in the
        ' playback state.
        Me.Pnl_Menu.Left = -Pnl_Menu.Width - 100

        Me.PicWait.Visible = False
        Me.VScrBar.Visible = False
        Me.PicGmpClose.Visible = False
        Me.SBLbl_DataSave.Visible = False
        Me.Btn_Setting.Visible = False
        Me.BtnMkData.Visible = False
        Me.Btn_MkJpg.Visible = False
        Me.ckbALL.Visible = False

        ' The speed label is reparented into PicSpeed, so its Left of 8 is measured from the
        ' picture box rather than from the form.
        PicSpeed.Controls.Add(LblDspSpd)
        LblDspSpd.Left = 8

        Call PrSubBtnImageChange(False)
        Call PrSubInfoDisplayChange(False, True)
        Me.LblSDCard.Text = Nothing
        Me.LblArrow1.Text = Nothing
        Me.LblArrow2.Text = Nothing

        ' The SD card name starts out empty because the label text was cleared just above.
        Sys.strSdCardName = Me.LblSDCard.Text
        intforcedTerm = 0

        Pnl_View.BorderStyle = BorderStyle.None
        Pnl_View2.BorderStyle = BorderStyle.None

        TBar_Position.Maximum = 100
        TBar_Position.Value = 0

        ' The duration array starts with a single zero entry, and the total time starts at zero,
        ' before any file is loaded.
        DbDurat = New Double(0) {}
        DbDurat(0) = 0.0R
        intTotalTime = 0


        With SetUp_PW_Set
            .blnPwInOK = False
            .PassKey = 0
        End With

        Me.DoubleBuffered = True

        Sys.strAppDir = PuFncAppPath()

        Sys.intPlayLatest = -1
        Sys.intAllDataZero = 0

        ' When the program runs from drive C, the work area goes under the system temp path;
        ' otherwise it sits beside the executable. For example, an app directory of "D:\Tools\"
        ' gives "D:\Tools\prov\".
        If Sys.strAppDir.Substring(0, 3).ToUpper = "C:\" Then
            Sys.strTempDir = Path.GetTempPath & "prov\"
        Else

            Sys.strTempDir = Sys.strAppDir & "prov\"
        End If

        ' Dir with vbDirectory returns a non-empty name only if ApTemp exists. Folders left over
        ' from a previous run are therefore removed, with short pauses, before the tree is rebuilt
        ' below.
        If Dir(Sys.strTempDir & "ApTemp\", vbDirectory) <> Nothing Then
            PuSubDlDir(Sys.strTempDir & "ApTemp\")
            System.Threading.Thread.Sleep(100)
            PuSubDlDir(Sys.strTempDir & "SdTemp\")
            System.Threading.Thread.Sleep(200)
        End If
        ' The folder tree is recreated from the parent down, so each subfolder's parent already
        ' exists when the subfolder is made.
        PuSubMkDir(Sys.strTempDir & "ApTemp\")
        PuSubMkDir(Sys.strTempDir & "ApTemp\Al\")
        PuSubMkDir(Sys.strTempDir & "ApTemp\Sw\")
        PuSubMkDir(Sys.strTempDir & "ApTemp\Ev\")
        PuSubMkDir(Sys.strTempDir & "ApTemp\Sp\")
        PuSubMkDir(Sys.strTempDir & "ApTemp\Pa\")
        PuSubMkDir(Sys.strTempDir & "ApTemp\Pe\")
        PuSubMkDir(Sys.strTempDir & "SdTemp\")

        'Google map用インターネットエクスプローラーの領域変更
        Call PrSubInitGmapArea("isfv_op")

        ' Micrsoft Edgeのランタイムが導入されているか確認する
        Call CheckWebView2Runtime()

        '地図設定
        Call PrSubBrowserVisibleSet(False, True)
        ' Both browser kinds are hidden first, and then only the one selected by EdgeBrowser is
        ' shown. EdgeBrowser comes from the runtime check above and defaults to False.
        Call PrSubBrowserVisibleSet(False, False)
        Call PrSubBrowserVisibleSet(True, EdgeBrowser)
        Call PrSubBrowserRefresh(EdgeBrowser)
        ' Script error suppression is set only on the WebBrowser1 control path; the Edge path
        ' skips it.
        If EdgeBrowser = False Then

            Me.WebBrowser1.ScriptErrorsSuppressed = True
        End If

        ' The map page is loaded from the ApTemp folder that was just recreated, so this step must
        ' come after the folder setup above.
        Call PrSubBrowserNavigate(Sys.strTempDir & "ApTemp\" & "isfv_op" & ".html", EdgeBrowser)
        Call PrSubMakeResourceData(Sys.strTempDir & "ApTemp\", "NowLoading.jpg")
        Me.Refresh()

        '地図設定
        intGmapDispON = PrFncCheckGmapDisp()

        Call PrSubSetCtrls()

        Dim intI As Integer
        ' Indexes 0 through 5 are hidden, so V_PictBoxs must already hold at least six entries by
        ' the time PrSubSetCtrls has run.
        For intI = 0 To 5
            V_PictBoxs(intI).Visible = False
        Next
        Call PrSubSetToolTip()
        Call PrSubSetDisplayMode(0) '暫定

        ' The X, Y and Z graph traces start enabled, and the C and D traces start disabled.
        With DspSet
            .blnG_X = True
            .blnG_Y = True
            .blnG_Z = True
            .blnG_C = False
            .blnG_D = False
        End With

        Call PrSubSetDisplayCkb(0)
        ' Both check-flag arrays have eight elements (0 to 7), and every element starts True.
        For intI = 0 To arrNowCkbFlg.Length - 1
            arrNowCkbFlg(intI) = True
        Next
        For intI = 0 To arrPreCkbFlg.Length - 1
            arrPreCkbFlg(intI) = True
        Next

        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        ' The drawing timer gets its interval now but stays off; only the status timer starts
        ' ticking at load.
        Timer_View.Interval = 100   '描画タイマのインターバルを100msに変更
        Timer_View.Enabled = False  '描画タイマをOFF
        Timer_Status.Interval = 100   'タイマのインターバルを100msに設定
        Timer_Status.Enabled = True     '状態表示タイマ起動
    End Sub
    Private Sub Frm_Main_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Select Case e.CloseReason
            ' The close is first cancelled while the panel is in the playback position. Btn_Menu
            ' is clicked instead, so the user must close a second time from the other state.
            Case CloseReason.UserClosing
                System.Console.WriteLine("ユーザーインターフェイスによる")     'Xボタンenableがtrueになっていると実行されない。
                If Me.Pnl_Menu.Left = -Pnl_Menu.Width Then
                    Call Me.Btn_Menu.PerformClick() ''メニューをしまってから終了する
                    PrSubSetDisplayCkb(0)
                    e.Cancel = True
                    Exit Sub
                End If
                '終了前の処理を追加
                If Me.SBLbl_Status.Text <> Nothing And Me.SBLbl_Status.ForeColor <> System.Drawing.Color.WhiteSmoke Then
                    e.Cancel = True
                    Exit Sub
                End If
                ' The confirmation dialog appears only when intforcedTerm is 0; any other value
                ' lets the close proceed without asking.
                If intforcedTerm = 0 Then
                    If MessageBox.Show("本アプリを終了します。" & vbCrLf _
                                       & vbCrLf & "※終了に時間がかかる場合があります。", "アプリ終了", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then
                        e.Cancel = True
                        Me.Refresh()
                        Call PrSubPicOutInfo()
                        Exit Sub
                    End If
                End If
            ' Closes not started by the user are logged and never cancelled.
            Case CloseReason.ApplicationExitCall
                System.Console.WriteLine("Application.Exitによる")              'Xボタンenableがtrueの場合は実行されない。
                Exit Sub
            Case CloseReason.TaskManagerClosing
                System.Console.WriteLine("タスクマネージャによる")
                Exit Sub
            Case CloseReason.WindowsShutDown
                System.Console.WriteLine("OSのシャットダウンによる")
                Exit Sub
            Case CloseReason.None
                System.Console.WriteLine("未知の理由")
                Exit Sub
            Case Else
                System.Console.WriteLine("それ以外")

        End Select
    End Sub
    Private Sub Frm_Main_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The wait picture and a red status message appear before the slow cleanup, and Refresh
        ' paints them while the UI thread is busy.
        PicWait.Visible = True
        Me.SBLbl_Status.ForeColor = System.Drawing.Color.Red
        Me.SBLbl_Status.Text = "終了処理中です。しばらくお待ちください。"
        Me.Refresh()

        ' All four graphs are destroyed before their references are cleared. The release thread is
        ' closed only after a half-second pause.
        mGrp.Destroy() 'ビデオ用グラフの削除
        mGrp2.Destroy() 'ビデオ用グラフの削除
        mGrp3.Destroy() 'ビデオ用グラフの削除
        mGrp4.Destroy() 'ビデオ用グラフの削除

        DestroyGraph()

        mGrp = Nothing
        mGrp2 = Nothing
        mGrp3 = Nothing
        mGrp4 = Nothing

        Pnl_Menu.Visible = False

        ckbALL.Visible = False

        PrSubSetMenuClear()

        Me.Refresh()

        Thread.Sleep(500)

        'ダイレクトショー解放用スレッドの終了
        PrSubThreadClose()

        Try

            'ワークディレクトリのファイルは帰る
            Me.Refresh()

            With Sys

                ' Dir returns the first matching file each time it is called. The loop therefore
                ' deletes one 0000*.jpg file per pass until Dir returns an empty name.
                Do

                    Dim strFileName As String = Dir(.strTempDir & "ApTemp\" & "0000*.jpg")

                    If strFileName = Nothing Then
                        Exit Do
                    Else
                        My.Computer.FileSystem.DeleteFile(.strTempDir & "ApTemp\" & strFileName)
                    End If


                Loop


                Me.Refresh()
                System.Threading.Thread.Sleep(200)

                PuSubDlDir(.strTempDir & "SdTemp\")
                Me.Refresh()
                System.Threading.Thread.Sleep(200)

                PuSubDlDir(.strTempDir & "ApTemp\")

                ' The temp root itself is deleted only when "prov\" is not found at position 0 of
                ' the path string.
                If .strTempDir.IndexOf("prov\") <> 0 Then
                    PuSubDlDir(.strTempDir)
                End If

                PicWait.Visible = False

                Me.SBLbl_Status.ForeColor = System.Drawing.Color.Blue
                Me.SBLbl_Status.Text = "終了します。"

                Me.Refresh()
                System.Threading.Thread.Sleep(200)

            End With


        Catch ex As Exception
            ' A failure anywhere in the folder cleanup is only traced, and the SD eject below is
            ' still attempted.
            Trace.WriteLine("Folder Del error!!")

        End Try

        Try

            'SDカード自動イジェクト
            mdlFileCtrl.Eject(Sys.strRootDir.Substring(0, 2))

        Catch ex As Exception
            Trace.WriteLine("SD Eject error!!")
        End Try

    End Sub
    Private Sub Frm_Main_Move(sender As Object, e As EventArgs) Handles Me.Move

        ' Only the active pair is checked. A graph that is already in the Stop state is sent
        ' StopWhenReady, while paused or running graphs are left alone.
        If Me.mintGraphState = 1 Then

            With mGrp
                If .State = FilterGraphManager.GraphState.Stop Then
                    .StopWhenReady()
                End If
            End With

            With mGrp3
                If .State = FilterGraphManager.GraphState.Stop Then
                    .StopWhenReady()
                End If
            End With

        Else

            With mGrp2
                If .State = FilterGraphManager.GraphState.Stop Then
                    .StopWhenReady()
                End If
            End With

            With mGrp4
                If .State = FilterGraphManager.GraphState.Stop Then
                    .StopWhenReady()
                End If
            End With

        End If
    End Sub

    Private Sub Frm_Main_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        ' Only the Maximized and Normal states are handled; minimizing changes no layout.
        Select Case Me.WindowState
            Case System.Windows.Forms.FormWindowState.Maximized
                Me.PicGmpClose.Visible = False
                Call Me.SetAdjustType(FilterGraphManager.AdjustTypeValue.Full)
                ' Pnl_Hide covers the form while the view is resized, and it is hidden again once
                ' the browser and info area have been switched off.
                Me.Pnl_Hide.Visible = True
                Me.Pnl_Hide.BringToFront()

                With Pnl_View

                    .Left = 0
                    .Top = 0
                    .Width = Me.Width
                    ' 76 and 30 are subtracted from the form height to leave room
                    ' below the video for the controls.
                    .Height = Me.Height - 76 - 30

                End With

                Call PrSubInfoAreaChange(False)
                Call PrSubBrowserVisibleSet(False, EdgeBrowser)
                Call PrSubBrowserStop(EdgeBrowser)
                Call PrSubSetDisplayCkb(0)
                Me.Pnl_Hide.Visible = False

            Case System.Windows.Forms.FormWindowState.Normal

                ' The Normal layout of 692x420 at (6,6) with the aspect ratio kept is applied only
                ' while the panel is in the playback position.
                Me.Enabled = False   '画面がちらつくため一時DISABLEにする
                If Me.Pnl_Menu.Left = -Pnl_Menu.Width Then
                    With Pnl_View
                        .Width = 692
                        .Height = 420
                        .Left = 6
                        .Top = 6
                        Call Me.SetAdjustType(FilterGraphManager.AdjustTypeValue.KeepAspectRate)
                    End With
                End If
                Call PrSubInfoAreaChange(True)

                Btn_Setting.Visible = False

                Call PrSubBrowserVisibleSet(True, EdgeBrowser)
                Call PrSubBrowserRefresh(EdgeBrowser)


                ' The map is redrawn only after the screen has reached FirstDisplay and the panel
                ' is in the playback position.
                If Me.intfrmMainStatus >= int1000SetMode.FirstDisplay Then
                    If Me.Pnl_Menu.Left = -Pnl_Menu.Width Then
                        Call PrSubBrowserMkGmap(EdgeBrowser)        '地図表示処理
                    End If
                End If
                Call Me.CenterToScreen()
                Me.Enabled = True			'enabled を設定

                ' Outside the playback position, the info picture is redrawn only when the status
                ' reads 停止中.
                If Me.Pnl_Menu.Left <> -Pnl_Menu.Width Then
                    If Me.SBLbl_Status.Text = "停止中" Then '20160913Add

                        Call PrSubPicOutInfo()

                    End If

                End If

        End Select

    End Sub

    Private Sub Frm_Main_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel

        ' The wheel scrolls VScrBar only outside the playback position.
        If Me.Pnl_Menu.Left = -Pnl_Menu.Width Then
            Return
        End If

        With VScrBar

            If .Visible = True Then

                ' Each notch moves the bar by 3 and clamps it to the range Minimum to Maximum-2.
                ' For example, with a Maximum of 50 and a Value of 47, scrolling down gives 48
                ' rather than 50.
                If e.Delta < 0 Then
                    If .Value + 3 <= .Maximum - 2 Then
                        .Value += 3

                    Else
                        .Value = .Maximum - 2

                    End If
                Else
                    If .Value - 3 >= .Minimum Then
                        .Value -= 3
                    Else
                        .Value = .Minimum
                    End If

                End If

            End If

        End With

    End Sub

    Private Sub Btn_Play_Click(sender As Object, e As EventArgs) Handles Btn_Play.Click

        With Btn_Play

            ' The button's image key doubles as its state: the INA image means disabled, and
            ' PAUSE_ACT means playback is currently running.
            If .ImageKey <> DEF_IMG_PLAY_INA Then

                If Me.Pnl_Menu.Left <> -Pnl_Menu.Width Then
                    Return
                End If

                Select Case .ImageKey
                    Case DEF_IMG_PAUSE_ACT
                        ' The primary graph of the active pair is used without a null check, while
                        ' the secondary graph (rear camera) is paused only if it exists.
                        If Me.mintGraphState = 1 Then
                            Me.mGrp.Pause()


                            If Me.mGrp3 IsNot Nothing Then
                                Me.mGrp3.Pause()
                            End If

                        Else

                            Me.mGrp2.Pause()

                            If Me.mGrp4 IsNot Nothing Then
                                Me.mGrp4.Pause()
                            End If

                        End If
                        .ImageKey = DEF_IMG_PLAY_ACT
                        With BtnMkData
                            ' While paused, the AVI save button appears only when strPersonalDir
                            ' is empty; the JPG button appears in either case.
                            If Sys.strPersonalDir = Nothing Then
                                .ImageKey = DEF_IMG_AVIOUT_ACT
                                .Visible = True
                                ToolTip1.SetToolTip(BtnMkData, "動画（AVI）保存")

                            End If
                        End With
                        Btn_MkJpg.Visible = True

                        Btn_BSlw.ImageKey = DEF_IMG_FWFAST_INA
                        Btn_FSlw.ImageKey = DEF_IMG_FWSLOW_INA


                    Case Else
                        If Me.mintGraphState = 1 Then
                            With mGrp
                                ' Rate 1 is restored before Play, so resuming after slow playback
                                ' returns to normal speed.
                                .IMediaSeeking.SetRate(1) '//再生速度を１に戻す！
                                .Play()
                            End With
                            If Me.mGrp3 IsNot Nothing Then
                                With Me.mGrp3
                                    .IMediaSeeking.SetRate(1) '//再生速度を１に戻す！
                                    .Play()
                                End With
                            End If

                        Else
                            With mGrp2
                                .IMediaSeeking.SetRate(1) '//再生速度を１に戻す！
                                .Play()
                            End With
                            If Me.mGrp4 IsNot Nothing Then
                                With Me.mGrp4
                                    .IMediaSeeking.SetRate(1) '//再生速度を１に戻す！
                                    .Play()
                                End With
                            End If
                        End If

                        .ImageKey = DEF_IMG_PAUSE_ACT

                        With BtnMkData
                            .ImageKey = DEF_IMG_AVIOUT_ACT
                            .Visible = False
                            ToolTip1.SetToolTip(BtnMkData, "動画（AVI）保存")
                        End With
                        Btn_MkJpg.Visible = False

                        Btn_BSlw.ImageKey = DEF_IMG_FWFAST_ACT
                        Btn_FSlw.ImageKey = DEF_IMG_FWSLOW_ACT


                        With SBLbl_DataSave
                            If .Visible = True Then
                                .Visible = False
                            End If
                        End With

                End Select

                Me.Panel_Control.Focus()

            End If


        End With


    End Sub
    ''' <summary>
    ''' Restarting replays the current recording from file 0: the active graph pair is destroyed,
    ''' new graphs are built and playback starts.
    ''' </summary>
    Private Sub Btn_ReStart_Click(sender As Object, e As EventArgs) Handles Btn_ReStart.Click
        If Btn_ReStart.ImageKey <> DEF_IMG_RESTART_INA Then
            If Me.Pnl_Menu.Left <> -Pnl_Menu.Width Then
                Return
            End If

            If Sys.intPlayMode <> 1 Then  'スロー再生、コマ送り中は巻き戻し禁止とする


                ' blnGraphchange is cleared to block the other actions. In maximized mode it is
                ' set back True at once; otherwise it stays False after this handler, so ReStart,
                ' Back and Fore do nothing until something else sets it True.
                If blnGraphchange = True Then

                    blnGraphchange = False

                    If Me.WindowState <> FormWindowState.Maximized Then

                        Call PrSubSetDisplayLoading(True)

                    Else

                        blnGraphchange = True

                    End If

                    Btn_Play.ImageKey = DEF_IMG_PLAY_ACT
                    Call PrSubBrowserStop(EdgeBrowser)
                    With BtnMkData
                        .ImageKey = DEF_IMG_AVIOUT_ACT
                        .Visible = False
                        ToolTip1.SetToolTip(BtnMkData, "動画（AVI）保存")
                    End With
                    Btn_MkJpg.Visible = False

                    'SBLbl_DataSaveを初期に戻す
                    With SBLbl_DataSave
                        If .Visible = True Then
                            .Visible = False
                        End If
                    End With

                    Call PrSubBtnImageChange(False)
                    Me.Refresh()

                    If Me.mintGraphState = 1 Then

                        With Me.mGrp
                            .Stop()
                        End With
                        With Me.mGrp3
                            .Stop()
                        End With

                        ' The view panels are disabled while the graphs are destroyed, and enabled
                        ' again afterwards.
                        Pnl_View.Enabled = False
                        Pnl_View2.Enabled = False
                        Me.mGrp.Destroy()
                        Me.mGrp3.Destroy()
                        Pnl_View.Enabled = True
                        Pnl_View2.Enabled = True
                    Else

                        With Me.mGrp2
                            .Stop()
                        End With
                        With Me.mGrp4
                            .Stop()
                        End With

                        Pnl_View.Enabled = False
                        Pnl_View2.Enabled = False
                        Me.mGrp2.Destroy()
                        Me.mGrp4.Destroy()
                        Pnl_View.Enabled = True
                        Pnl_View2.Enabled = True
                    End If

                    ' After a restart, playback always uses mGrp and mGrp3, whichever pair was
                    ' active before.
                    Me.mintGraphState = 1

                    ' Both the current and the next file names become "0", and the JPEG comment
                    ' array and the position bar are reset to match.
                    Me.mstrFileName = 0.ToString()
                    Me.mstrNextFileName = Me.mstrFileName
                    ReDim JpgComm(0)
                    Me.TBar_Position.Value = 0

                    With Sys

                        ' The map close picture is shown only when the map display is off and the
                        ' form is not maximized.
                        If intGmapDispON = 1 Then
                            Me.PicGmpClose.Visible = False
                        Else
                            Me.PicGmpClose.Visible = True
                        End If

                        '［OFF］モードでフォームサイズMAXの場合は［CLOSE］ボタン消去
                        If Me.WindowState = FormWindowState.Maximized Then
                            Me.PicGmpClose.Visible = False
                        End If

                        Call PrSubBrowserStop(EdgeBrowser)
                        Call PrSubSetPlayData(mdlAvi.Sys, Me.mstrNextFileName, PicGmpClose.Visible)

                        Call PrSubInfoDisplayChange(True, True)
                        Call PrSubBtnImageChange(True)


                        Me.intTotalTime = PrFncTotalTime(CInt(Me.mstrNextFileName))

                        '再生
                        If .strPersonalDir = Nothing Then

                            Dim firstPath As String

                            firstPath = .MkAvi.strSavePath & .strAllTitle(.MkAvi.intArrayNo).Substring(0, 14)

                            CreateGraphFromFile(firstPath & "_" & Me.mstrFileName & "_" & Me.mstrNextFileName & ".avi", Me.mGrp)

                            ' A camera mode other than 0 means a second camera. Its graph is
                            ' started before the main graph, and the swap button is enabled.
                            If .intCameraMode(.MkAvi.intArrayNo) <> 0 Then
                                CreateGraphFromFile_SubDsp(firstPath & "_" & int1000Camera.Rear & "_" & Me.mstrNextFileName & ".avi", Me.mGrp3)
                                Me.mGrp3.Play()

                                Btn_Swap.ImageKey = DEF_IMG_DSPSWAP_ACT

                            End If

                            Me.mGrp.Play()

                            Me.Btn_Play.ImageKey = DEF_IMG_PAUSE_ACT

                        Else

                            Dim firstPath As String

                            firstPath = .MkAvi.strSavePath & .strAllTitle(.MkAvi.intArrayNo).Substring(0, 14)

                            ' With a personal directory, the paths come from StructAviPlayInfo,
                            ' indexed by recording and file number. The rear graph is built only
                            ' if its path is not empty.
                            CreateGraphFromFile(StructAviPlayInfo(.MkAvi.intArrayNo, CInt(Me.mstrNextFileName)).strFullPath_1st, Me.mGrp)

                            If .intCameraMode(.MkAvi.intArrayNo) <> 0 Then

                                If StructAviPlayInfo(.MkAvi.intArrayNo, CInt(Me.mstrNextFileName)).strFullPath_2nd <> Nothing Then

                                    CreateGraphFromFile_SubDsp(StructAviPlayInfo(.MkAvi.intArrayNo, CInt(Me.mstrNextFileName)).strFullPath_2nd, Me.mGrp3)
                                    Me.mGrp3.Play()

                                    Btn_Swap.ImageKey = DEF_IMG_DSPSWAP_ACT

                                End If

                            End If


                            Me.mGrp.Play()

                            Me.Btn_Play.ImageKey = DEF_IMG_PAUSE_ACT

                        End If

                    End With


                    Btn_BSlw.ImageKey = DEF_IMG_FWFAST_ACT
                    Btn_FSlw.ImageKey = DEF_IMG_FWSLOW_ACT

                    Btn_ReStart.ImageKey = DEF_IMG_RESTART_INA
                    Btn_Play.ImageKey = DEF_IMG_PAUSE_ACT
                    ' Back and Fore stay enabled after a restart only when RadioButton1 or
                    ' RadioButton7 is checked.
                    If RadioButton1.Checked = False And RadioButton7.Checked = False Then
                        Btn_Fore.ImageKey = DEF_IMG_FORE_INA 'それぞれのフォワード時にDisableになる
                        Btn_Back.ImageKey = DEF_IMG_BACK_INA 'それぞれのフォワード時にDisableになる
                    End If

                End If

            End If

        End If

    End Sub
    Private Sub Btn_Back_Click(sender As Object, e As EventArgs) Handles Btn_Back.Click
        If Btn_Back.ImageKey <> DEF_IMG_BACK_INA Then
            If Me.Pnl_Menu.Left <> -Pnl_Menu.Width Then
                Return
            End If
            ' Stepping to the previous or next file is allowed only while RadioButton1 or
            ' RadioButton7 is checked.
            If RadioButton1.Checked = False And RadioButton7.Checked = False Then 'それぞれのフォワード時にDisableになる
                Return
            End If
            If blnGraphchange = True Then
                blnGraphchange = False
                If Me.WindowState <> FormWindowState.Maximized Then
                    Call PrSubSetDisplayLoading(True)
                Else
                    blnGraphchange = True
                End If
                Btn_Back.ImageKey = DEF_IMG_BACK_INA
                Btn_Back.Refresh()
                If Me.mintGraphState = 1 Then

                    ' The active pair is passed first and the idle pair second, so the jump can
                    ' load the other pair; 0 asks for the previous file.
                    Call PrSubActGrpJump(Me.mGrp, Me.mGrp2, Me.mGrp3, Me.mGrp4, 0)

                Else

                    Call PrSubActGrpJump(Me.mGrp2, Me.mGrp, Me.mGrp4, Me.mGrp3, 0)

                End If

                BtnMkData.Visible = False
                Btn_MkJpg.Visible = False
                With SBLbl_DataSave
                    If .Visible = True Then
                        .Visible = False
                    End If
                End With

                Btn_BSlw.ImageKey = DEF_IMG_FWFAST_ACT
                Btn_FSlw.ImageKey = DEF_IMG_FWSLOW_ACT

            End If
        End If
    End Sub
    Private Sub Btn_Fore_Click(sender As Object, e As EventArgs) Handles Btn_Fore.Click
        If Btn_Fore.ImageKey <> DEF_IMG_FORE_INA Then
            If Me.Pnl_Menu.Left <> -Pnl_Menu.Width Then
                Return
            End If
            If RadioButton1.Checked = False And RadioButton7.Checked = False Then 'それぞれのフォワード時にDisableになる
                Return
            End If
            If blnGraphchange = True Then
                blnGraphchange = False
                If Me.WindowState <> FormWindowState.Maximized Then

                    Call PrSubSetDisplayLoading(True)

                Else
                    blnGraphchange = True
                End If


                ' A red status means event data is still being created. If the next file's
                ' completion flag is 0, the jump is abandoned and the busy flag is restored. For
                ' example, a current file of "3" checks intMkCompTrack(4).
                If SBLbl_Status.ForeColor = System.Drawing.Color.Red Then 'イベント作成中の場合にイベント作成完了フラグを監視し、作成完了している時には次のファイルに飛ばす
                    If Sys.intMkCompTrack(CInt(mstrFileName) + 1) = 0 Then
                        If Me.WindowState <> FormWindowState.Maximized Then
                            Call PrSubSetDisplayLoading(False)
                        End If
                        blnGraphchange = True
                        Exit Sub
                    End If
                End If

                Btn_Fore.ImageKey = DEF_IMG_FORE_INA
                Btn_Fore.Refresh()

                If Me.mintGraphState = 1 Then

                    ' The same call as in Back, with 1 asking for the next file.
                    Call PrSubActGrpJump(Me.mGrp, Me.mGrp2, Me.mGrp3, Me.mGrp4, 1)

                Else

                    Call PrSubActGrpJump(Me.mGrp2, Me.mGrp, Me.mGrp4, Me.mGrp3, 1)

                End If

                BtnMkData.Visible = False
                Btn_MkJpg.Visible = False
                'SBLbl_DataSaveを初期に戻す
                With SBLbl_DataSave
                    If .Visible = True Then
                        .Visible = False
                    End If
                End With

                Btn_BSlw.ImageKey = DEF_IMG_FWFAST_ACT
                Btn_FSlw.ImageKey = DEF_IMG_FWSLOW_ACT

            End If
        End If

    End Sub
#End Region
#Region "フィールド"
    ''' <summary>
    ''' False selects the WebBrowser1 control for the map; the load-time runtime check decides which
    ''' browser is used.
    ''' </summary>
    Dim EdgeBrowser As Boolean = False

    ''' <summary>
    ''' The arrays declared with (7) hold eight elements, indices 0 through 7.
    ''' </summary>
    Dim arrPreCnt(7) As Integer
    Dim arrPrePt(7) As Single

    Dim arrNowCkbFlg(7) As Boolean
    Dim arrPreCkbFlg(7) As Boolean

    ''' <summary>
    ''' Starts with a count of 1, so a single Signal releases any Wait on it.
    ''' </summary>
    Dim condition As New Threading.CountdownEvent(1)

    Dim dblPicGraphMouseDownX As Double = 0
    Dim dblPicGraphMouseDownY As Double = 0

    Dim sngPicGraphMouseDownXEnd As Single = 0

    ''' <summary>
    ''' True means no file change is in progress; ReStart, Back and Fore act only while it is True.
    ''' </summary>
    Dim blnGraphchange As Boolean = True

#End Region
End Class
