' Runs the main form's playback control bar: returning to the menu, the speed buttons, frame, AVI
' and CSV export, and the position track bar. Playback uses pairs of filter graphs selected by
' mintGraphState: a value of 1 drives mGrp with mGrp3, and any other value drives mGrp2 with
' mGrp4. Buttons act as enabled only when their ImageKey is not the inactive image. Pnl_Menu.Left
' equal to -Pnl_Menu.Width marks the playback view as showing, and a red SBLbl_Status marks
' background loading. AVI folder export hands its path to BgWorker1 through mBGW_Status and
' mBGW_Data_Path, and the track bar mouse handlers share blnTBar_MouseDown and ToolTip2.
Imports DirectShowUtility
Imports DirectShowDefine
Imports System.Threading
Imports System.ComponentModel

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

#Region "コントロールイベント"
    '*****************************
    '// Menuボタンをクリック  //
    '*****************************
    Private Sub Btn_Menu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Menu.Click
        ' The button's ImageKey doubles as its enabled state, so a click while it shows the
        ' inactive menu image is ignored.
        If (Btn_Menu.ImageKey <> DEF_IMG_MENU_INA) Then
            ' Acts only while the menu panel sits exactly one width to the left, which is the
            ' playback view's layout. Any other offset, such as the extra shift during export,
            ' blocks returning to the menu.
            If (Pnl_Menu.Left = -Pnl_Menu.Width) Then

                ' Graphs of the active pair that are stopped are rewound to zero and cued with
                ' StopWhenReady before all graphs are destroyed below.
                If (mintGraphState = 1) Then
                    If ((mGrp.State = FilterGraphManager.GraphState.Stop)) Then
                        mGrp.CurrentPosition = 0
                        mGrp.StopWhenReady()
                    End If

                    If ((mGrp3.State = FilterGraphManager.GraphState.Stop)) Then
                        mGrp3.CurrentPosition = 0
                        mGrp3.StopWhenReady()
                    End If
                Else
                    If (mGrp2.State = FilterGraphManager.GraphState.Stop) Then
                        mGrp2.CurrentPosition = 0
                        mGrp2.StopWhenReady()
                    End If

                    If ((mGrp4.State = FilterGraphManager.GraphState.Stop)) Then
                        mGrp4.CurrentPosition = 0
                        mGrp4.StopWhenReady()
                    End If
                End If

                ' A red status label means a background read is running. Cancellation is
                ' requested, and the UI thread pumps messages until the label's colour changes, so
                ' the menu appears only after the worker has finished.
                If (SBLbl_Status.ForeColor = Color.Red) Then
                    BgWorker1.CancelAsync()
                    MessageBox.Show("データ読込み中です。" & vbCrLf & "読込み終了後、メニューに戻ります。", "しばらくお待ちください", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Do While (SBLbl_Status.ForeColor = Color.Red)
                        Application.DoEvents()
                    Loop
                End If

                ' All four graphs are destroyed, whichever pair was active, and each one only if
                ' it is assigned.
                If (Not (mGrp Is Nothing)) Then
                    mGrp.Destroy()
                End If

                If (Not (mGrp2 Is Nothing)) Then
                    mGrp2.Destroy()
                End If

                If (Not (mGrp3 Is Nothing)) Then
                    mGrp3.Destroy()
                End If

                If (Not (mGrp4 Is Nothing)) Then
                    mGrp4.Destroy()
                End If

                ' The menu layout uses a normal, non-maximisable window, and the view panel is set
                ' back to the fixed menu-mode size.
                Me.WindowState = FormWindowState.Normal
                Me.MaximizeBox = False

                '// パネルサイズをもとのサイズに戻す
                With Pnl_View
                    .Left = 0
                    .Top = 0
                    ' 896 - 192 gives 704 pixels wide and 496 - 8 gives 488 pixels high.
                    .Width = 896 - 192
                    .Height = 496 - 8
                End With

                '// メニュータブを表示
                Pnl_Menu.Left = 0
                ' The menu panel has just been moved to Left = 0, which makes the playback-view
                ' test above false from now on.
                Panel_Control.Focus()

                ' Only the legacy WebBrowser has its script errors suppressed and is blanked
                ' first. The menu page from the temp folder is then loaded in whichever browser
                ' EdgeBrowser selects.
                If (EdgeBrowser = False) Then
                    WebBrowser1.ScriptErrorsSuppressed = True
                    PrSubBrowserNavigate("about:blank", EdgeBrowser)
                End If
                PrSubBrowserNavigate(Sys.strTempDir + "ApTemp\isfv_op.html", EdgeBrowser)

                PicGmpClose.Visible = False     '2020.10.02
                '-- 再生情報を表示
                PrSubInfoDisplayChange(False, True)

                PrSubSetDisplayCkb(0)
                sngPicGraphMouseDownXEnd = 0

                ' mEventCancel is raised only for the programmatic reset of the track bar and
                ' lowered straight after.
                mEventCancel = True
                TBar_Position.Value = 0
                mEventCancel = False

                'ReStartボタン、Playボタンを無効とする。
                PrSubBtnImageChange(False)

                ' The CSV button is shown only when the product name differs from the fixed name
                ' and no personal directory is set.
                BtnMkData.ImageKey = DEF_IMG_CSVOUT_ACT
                If (My.Application.Info.ProductName = "SmartDriveView2") Then
                    BtnMkData.Visible = False
                Else
                    If (Sys.strPersonalDir = Nothing) Then
                        BtnMkData.Visible = True
                    Else
                        BtnMkData.Visible = False
                    End If
                End If
                ToolTip1.SetToolTip(BtnMkData, "ログファイル（CSV）保存")

                Btn_MkJpg.Visible = False

                With Btn_Setting
                    .ImageKey = DEF_IMG_SETTING_ACT
                    .Visible = True
                End With

                '-- チェックボックスコントロールの通常モード表示状態に合わせる。
                If (CheckBoxs(0).Visible = True) Then
                    ' ckbALL follows the first chapter checkbox, so it returns only if the chapter
                    ' checkboxes are shown.
                    ckbALL.Visible = True
                End If

                If (Timer_Draw.Enabled = True) Then Timer_Draw.Enabled = False

                If (Pnl_loading.Visible = True) Then
                    PrSubSetDisplayLoading(False)
                End If

                '-- 再生中コントロールunloadでエラーとなるため
                JpgComm = Nothing
                Erase JpgComm

                intDrawCnt = 0
                ReDim JpgComm(0)

                PicGraph.Refresh()

                ' The AVI build offsets are cleared, so the next session starts with no device
                ' time and no overwrite count.
                Sys.MkAvi.lngDevTime = 0
                Sys.MkAvi.intOverWrite = 0

                '// 再生位置を表示
                '// 時間表示をクリア
                SBLbl_Position.ForeColor = Color.WhiteSmoke
                SBLbl_Position.Text = "00:00:00 / 00:00:00"

                If (SBLbl_DataSave.Visible = True) Then
                    SBLbl_DataSave.Visible = False
                End If

                PrSubPicOutInfo()

                'スレッド停止（外部入力・制御部）
                PrSubSetThreadSuspend(0)

                '//2020.03.19 ドライブが大きく追加してしまうので
                If (LblSDCard.Text <> Nothing And Sys.strPersonalDir <> Nothing) Then
                    ' The SD card label is cleared when a personal directory is set, because its
                    ' text is appended to export folder paths.
                    LblSDCard.Text = Nothing
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' The button is compared with the fast-forward inactive image. The click is ignored while
    ''' Btn_Play shows DEF_IMG_PLAY_ACT. Play_High goes to the primary graph of the active pair, and
    ''' to the secondary graph only if it is assigned.
    ''' </summary>
    Private Sub Btn_BSlw_Click(sender As Object, e As EventArgs) Handles Btn_BSlw.Click
        If (Btn_BSlw.ImageKey <> DEF_IMG_FWFAST_INA And Not (Btn_Play.ImageKey = DEF_IMG_PLAY_ACT)) Then
            If (mintGraphState = 1) Then
                mGrp.Play_High()
                If (Not (mGrp3 Is Nothing)) Then
                    mGrp3.Play_High()
                End If

            Else
                mGrp2.Play_High()
                If (Not (mGrp4 Is Nothing)) Then
                    mGrp4.Play_High()
                End If
            End If
        End If

    End Sub

    '*****************************
    '// ｗ按下げボタンクリック  //
    '*****************************
    Private Sub Btn_FSlw_Click(sender As Object, e As EventArgs) Handles Btn_FSlw.Click
        ' This mirrors the fast handler with Play_Slow, under the same ImageKey and Btn_Play
        ' gating.
        If (Btn_FSlw.ImageKey <> DEF_IMG_FWSLOW_INA And Not (Btn_Play.ImageKey = DEF_IMG_PLAY_ACT)) Then
            If (mintGraphState = 1) Then
                mGrp.Play_Slow()
                If (Not (mGrp3 Is Nothing)) Then
                    mGrp3.Play_Slow()
                End If

            Else
                mGrp2.Play_Slow()
                If (Not (mGrp4 Is Nothing)) Then
                    mGrp4.Play_Slow()
                End If
            End If
        End If

    End Sub

    '************************************
    '// 再生速度を各グラフでそろえる  //
    '//  2020.02.28
    '************************************
    Private Sub PrSubKeepPlaySpeed(
        ByVal pGrp As FilterGraphManager,
        ByVal pGrp2 As FilterGraphManager,
        ByVal pNGrp As FilterGraphManager,
        ByVal pNGrp2 As FilterGraphManager
    )

        ' The current rate is read from pGrp, and Play_Slow or Play_High is repeated on pNGrp and
        ' pNGrp2 to match it. A rate of 0.2 gives one Play_Slow call; 2 gives one Play_High call;
        ' 4 gives two; 8 or 10 gives three. Any other rate, including 1, leaves the targets
        ' untouched. The comparisons are exact Double equality, and pGrp2 is not read.
        Dim dblCuRate As Double

        dblCuRate = pGrp.CurrentRate()

        '0.2/2/4/8/10の割合

        If (dblCuRate = 0.2) Then
            pNGrp.Play_Slow()
            pNGrp2.Play_Slow()
        ElseIf (dblCuRate = 2) Then
            pNGrp.Play_High()
            pNGrp2.Play_High()

        ElseIf (dblCuRate = 4) Then
            pNGrp.Play_High()
            pNGrp2.Play_High()
            pNGrp.Play_High()
            pNGrp2.Play_High()

        ElseIf (dblCuRate = 8 Or dblCuRate = 10) Then
            pNGrp.Play_High()
            pNGrp2.Play_High()
            pNGrp.Play_High()
            pNGrp2.Play_High()
            pNGrp.Play_High()
            pNGrp2.Play_High()

        End If

    End Sub

    '************************************
    '// 再生速度を各グラフでそろえる  //
    '//  2020.02.28
    '************************************
    Private Sub PrSubSetSeekRate(
        ByVal pGrp As FilterGraphManager,
        ByVal pBaseRate As Double,
        ByVal pChngRate As Double
        )

        ' The rate toggles between two values through IMediaSeeking. If the current rate equals
        ' pBaseRate it switches to pChngRate; otherwise it returns to pBaseRate. With a base of 1
        ' and a change of 2, a rate of 1 becomes 2, while 2 or 4 become 1.
        Dim pdblRate As Double

        Try
            With pGrp.IMediaSeeking
                .GetRate(pdblRate)
                If (pdblRate = pBaseRate) Then '1倍
                    .SetRate(pChngRate)
                Else
                    .SetRate(pBaseRate)
                End If
            End With

        Catch ex As Exception
            ' A failure in GetRate or SetRate is only traced, and the graph keeps whatever rate it
            ' had.
            Trace.WriteLine(".SetRate NG")
        End Try


    End Sub

    '*****************************
    '// ★☆エクスポートを押下  //
    '*****************************
    Private Sub Btn_MkJpg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_MkJpg.Click
        Dim strDateNowF As String
        Dim strPath As String

        ' With the AVI image, this button exports the selected chapters to a folder through the
        ' background worker. Otherwise it saves a JPEG snapshot of the current frame to the
        ' desktop.
        If (Btn_MkJpg.ImageKey = DEF_IMG_AVIOUT_ACT) Then
            Dim n1 As Integer

            Dim fbd As New FolderBrowserDialog
            'フォルダダイヤログ
            strPath = Nothing

            fbd.Description = "フォルダを指定してください。"
            fbd.RootFolder = Environment.SpecialFolder.Desktop
            fbd.SelectedPath = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            fbd.ShowNewFolderButton = True

            If (fbd.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then
                strPath = fbd.SelectedPath & "\"
            Else
                strPath = Nothing
                ' Cancelling the dialog abandons the selection. The first six chapter checkboxes
                ' and every chapter's save flag are cleared, and the select-all checkbox is
                ' restored.
                For n1 = 0 To 5
                    CheckBoxs(n1).Checked = False
                Next

                For n1 = 0 To Sys.intCountChapter - 1
                    Sys.intCheckSave(n1) = 0
                Next

                Btn_MkJpg.Visible = False
                With ckbALL
                    .Checked = False
                    .Text = "すべて選択する"
                    .Visible = True
                End With

                PrSubPicOutInfo()
            End If
            fbd.Dispose()
            fbd = Nothing

            ' Pnl_Menu is pushed further left than its width, so the Menu button's hidden-panel
            ' test fails and it cannot run while the export is in progress.
            If (Not (strPath = Nothing)) Then
                '// Menuボタンを隠す
                Pnl_Menu.Left = -Pnl_Menu.Width - 200   '思いのほか大きいので

                '// 待機の表示
                With PicWait
                    ' The wait picture is centred horizontally and placed one third of the way
                    ' down the form.
                    .Left = Me.Width / 2 - .Width / 2
                    .Top = Me.Height / 3
                    .Visible = True
                    .BringToFront()
                End With
                ckbALL.Visible = False
                Btn_MkJpg.Visible = False

                intMakeAvi_Ratio = 0
                '// 待機の表示 進行％用
                PrSubPicOutMakeAvi_Info(intMakeAvi_Ratio)
                Application.DoEvents()

                ' Threads are suspended in mode 1. The UI then waits up to 12 seconds for
                ' blnThr01Run to clear, pumping messages every 300 ms.
                Call PrSubSetThreadSuspend(1)
                '// 切り替えの場合(*.jpgファイルを作成する)
                Dim lngStartTime As Integer = My.Computer.Clock.TickCount

                If (blnThr01Run = True) Then
                    Do While (blnThr01Run = True)
                        If (My.Computer.Clock.TickCount > lngStartTime + 12000) Then
                            Exit Do
                        End If
                        Thread.Sleep(300)
                        Application.DoEvents()
                    Loop
                End If

                ' The pause is measured from the same start time, so if the thread wait above
                ' already took more than 0.5 s, this loop exits on its first check.
                Do
                    If (My.Computer.Clock.TickCount > lngStartTime + 500) Then
                        '0.5秒
                        Exit Do
                    End If
                    Thread.Sleep(300)
                    Application.DoEvents()
                Loop

                intMakeAvi_Ratio = 10
                '// 待機の表示 進行％用
                PrSubPicOutMakeAvi_Info(intMakeAvi_Ratio)

                ' The timer restarts here, so this second pause always lasts at least about 0.5 s
                ' before the worker starts.
                lngStartTime = My.Computer.Clock.TickCount

                Do
                    If (My.Computer.Clock.TickCount > lngStartTime + 500) Then
                        '0.5秒
                        Exit Do
                    End If
                    Thread.Sleep(300)
                    Application.DoEvents()
                Loop

                ' The SD card name is added as a subfolder unless the chosen path already contains
                ' it.
                If (Trim(LblSDCard.Text) <> Nothing) Then
                    If (strPath.IndexOf(LblSDCard.Text) < 0) Then
                        strPath += LblSDCard.Text + "\"
                    End If
                End If

                ' Status 2 and the destination path are the worker's inputs. They must be set
                ' before RunWorkerAsync, because the worker reads them once it starts.
                mBGW_Status = 2
                mBGW_Data_Path = strPath

                With BgWorker1
                    .WorkerSupportsCancellation = True
                    .WorkerReportsProgress = True
                    .RunWorkerAsync()
                End With

            End If

        Else
            If (Btn_MkJpg.ImageKey <> DEF_IMG_JPGOUT_INA) Then
                ' The file name is the current time in yyMMdd_HHmmss format, so snapshots taken
                ' within the same second produce the same path.
                strDateNowF = String.Format("{0:yyMMdd_HHmmss}", Now()) + ".jpg"
                strPath = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) + "\" + strDateNowF

                If (mintGraphState = 1) Then
                    ' The secondary graph is used only when intOutGrpFlg is non-zero and that
                    ' graph exists; otherwise the primary graph of the active pair is exported.
                    If (intOutGrpFlg = 0 Or mGrp3 Is Nothing) Then
                        Call PrFncMkJpg_Export(mGrp, strPath, 0)
                    Else
                        Call PrFncMkJpg_Export(mGrp3, strPath, 0)
                    End If
                Else
                    If (intOutGrpFlg = 0 Or mGrp4 Is Nothing) Then
                        Call PrFncMkJpg_Export(mGrp2, strPath, 0)
                    Else
                        Call PrFncMkJpg_Export(mGrp4, strPath, 0)
                    End If
                End If

            End If
        End If

    End Sub

    '*****************************
    '// ☆データ作成押下げボタンクリック  //
    '*****************************
    Private Sub BtnMkData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnMkData.Click
        Dim strPath As String
        Dim strFName As String
        Dim blnMesbox As Boolean

        If (BtnMkData.ImageKey <> DEF_IMG_CSVOUT_INA) Then

            ' In AVI mode, export waits for data creation. In play mode 0, a zero completion flag
            ' for the current array stops with a message. In other modes, completion is checked
            ' twice one second apart, then polled every 1.5 s.
            If (BtnMkData.ImageKey = DEF_IMG_AVIOUT_ACT) Then
                If (Sys.intPlayMode = 0) Then
                    If (Sys.intMkComp(Sys.MkAvi.intArrayNo) = 0) Then
                        MessageBox.Show("データ作成中です。" + vbCrLf + "作成終了後、AVIファイル出力可能です。", "しばらくお待ちください", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                Else
                    If (Not PrFncBurstMkFileComp()) Then
                        Thread.Sleep(1000)
                        If (Not PrFncBurstMkFileComp()) Then
                            MessageBox.Show("データ作成中です。" + vbCrLf + "しばらくお待ちください", "しばらくお待ちください", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Do While (PrFncBurstMkFileComp() = False)
                                Thread.Sleep(1500)
                                Application.DoEvents()
                            Loop
                            ' After waiting for the burst files, the handler only reports
                            ' completion and exits, so the user must click again to save.
                            MessageBox.Show("データ作成ができました。" + vbCrLf + "保存可能です。", "データ作成完了", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                    End If
                End If
            End If

            blnMesbox = True

            ' For RadioButton1 or RadioButton7 in play mode 0 with the playback view showing, the
            ' AVI output settings are opened instead. Timer_View is paused around that call and
            ' always re-enabled, and the handler exits.
            If ((RadioButton1.Checked Or RadioButton7.Checked) And BtnMkData.ImageKey = DEF_IMG_AVIOUT_ACT) Then
                If (Sys.intPlayMode = 0) Then
                    If (Pnl_Menu.Left = -Pnl_Menu.Width) Then
                        If (Timer_View.Enabled = True) Then Timer_View.Enabled = False
                        Call PrSubSet_AviOutConfig()    '2022.07.29
                        Timer_View.Enabled = True
                        Exit Sub
                    End If
                End If
            End If

            ' In CSV mode, the log dialog is shown first. A status of 0 or 1 after it closes means
            ' nothing should be saved, so the status is reset and the handler exits.
            If (My.Application.Info.AssemblyName <> "SmartDriveView2") Then
                If (BtnMkData.ImageKey = DEF_IMG_CSVOUT_ACT) Then
                    mREP_Status = 0
                    frmMakeLog.ShowDialog()
                    frmMakeLog.Dispose()
                    If (mREP_Status <= 1) Then
                        mREP_Status = 0
                        Exit Sub
                    End If
                End If
            End If

            Dim fbd As New FolderBrowserDialog
            'フォルダダイヤログ
            fbd.Description = "フォルダを指定してください。"
            fbd.RootFolder = Environment.SpecialFolder.Desktop
            fbd.SelectedPath = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            fbd.ShowNewFolderButton = True

            If (fbd.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then
                System.Console.WriteLine(fbd.SelectedPath)
                If (BtnMkData.ImageKey = DEF_IMG_AVIOUT_ACT) Then
                    '********************************
                    '// AVIファイル出力イメージキーの場合
                    '********************************
                    Dim strEvi As String

                    ' The folder prefix defaults to Al. The first checked button among
                    ' RadioButton2, 3, 4, 7 and 8, in that order, replaces it.
                    strEvi = "Al"
                    If RadioButton2.Checked Then
                        strEvi = "Sw"
                    ElseIf RadioButton3.Checked Then
                        strEvi = "Ev"
                    ElseIf RadioButton4.Checked Then
                        strEvi = "Sp"
                    ElseIf RadioButton7.Checked Then
                        strEvi = "Pa"
                    ElseIf RadioButton8.Checked Then
                        strEvi = "Pe"
                    End If

                    Dim vFile() As String
                    Dim strPathOld As String
                    Dim strPathNew As String

                    strPath = fbd.SelectedPath & "\"

                    If (Trim(LblSDCard.Text) <> Nothing) Then
                        If (strPath.IndexOf(LblSDCard.Text) < 0) Then
                            strPath += LblSDCard.Text + "\"
                        End If
                    End If

                    Dim strOldDir As String = Sys.MkAvi.strSavePath

                    ' The folder name is the prefix plus the first 14 characters of the current
                    ' title, so the title must have at least 14 characters.
                    strPath = strPath + strEvi + Sys.strAllTitle(Sys.MkAvi.intArrayNo).Substring(0, 14)
                    '************************
                    If (Dir(strPath, FileAttribute.Directory) <> Nothing) Then
                        Dim n As Integer
                        Dim strBasePath As String = strPath
                        n = 0
                        Do
                            n += 1
                            strPath = strBasePath + "(" + n.ToString + ")"
                        Loop While (Dir(strPath, FileAttribute.Directory) <> Nothing)
                    End If

                    '///////////////////////////////////////////
                    With SBLbl_Status
                        ' The status text is saved, shown as busy during the copy, and restored
                        ' after the rename loop.
                        strPathOld = .Text
                        .Text = "AVIファイル作成中..."
                    End With

                    ' RadioButton1 or RadioButton7 shows all copy dialogs, including progress and
                    ' cancel; other choices show only error dialogs. Cancelling does nothing
                    ' rather than throwing.
                    If (RadioButton1.Checked = True Or RadioButton7.Checked = True) Then
                        My.Computer.FileSystem.CopyDirectory(strOldDir, strPath,
                                                             Microsoft.VisualBasic.FileIO.UIOption.AllDialogs,
                                                             Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)
                    Else
                        My.Computer.FileSystem.CopyDirectory(strOldDir, strPath,
                                                             Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs,
                                                             Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)

                    End If
                    '********************************
                    '// 拡張子 .0 を .avi にする。
                    '********************************
                    vFile = System.IO.Directory.GetFiles(strPath, "*.0", System.IO.SearchOption.AllDirectories)

                    ' Every file with the .0 extension, in all subfolders of the copy, is renamed
                    ' to .avi. File.Move throws if an .avi of the same name already exists.
                    For Each strFile As String In vFile
                        strPathNew = System.IO.Path.ChangeExtension(strFile, "avi")
                        System.IO.File.Move(strFile, strPathNew)
                    Next

                    SBLbl_Status.Text = strPathOld

                    ' The control images are re-enabled, and the button is set back to the AVI
                    ' image for the next export.
                    Call PrSubBtnImageChange(True)
                    BtnMkData.ImageKey = DEF_IMG_AVIOUT_ACT
                Else

                    '/////////////////////////////
                    Call PrSubBtnImageChange(False)
                    ' Each CSV file gets its own Now() timestamp, so names of files written across
                    ' a second boundary can differ.
                    Me.Refresh()
                    strFName = "Dv_" + String.Format("{0:yyMMdd_HHmmss}", Now()) + ".csv"
                    strPath = fbd.SelectedPath & "\" & strFName
                    blnMesbox = PrFncMkCsvTravel(strPath)
                    '// 旅程およびイベントファイル作成
                    strFName = "Ev_" + String.Format("{0:yyMMdd_HHmmss}", Now()) + ".csv"
                    strPath = fbd.SelectedPath & "\" & strFName
                    blnMesbox = PrFncMkCsvEvent(strPath)
                    ' Model 4 also writes the parking and parking-event files. blnMesbox keeps
                    ' only the result of the last writer called.
                    If (mdlAvi.mintModel = 4) Then
                        strFName = "Pa_" + String.Format("{0:yyMMdd_HHmmss}", Now()) + ".csv"
                        strPath = fbd.SelectedPath & "\" & strFName
                        blnMesbox = PrFncMkCsvParking(strPath)
                        strFName = "Pe_" + String.Format("{0:yyMMdd_HHmmss}", Now()) + ".csv"
                        strPath = fbd.SelectedPath & "\" & strFName
                        blnMesbox = PrFncMkCsvEventParking(strPath)
                    End If
                    Call PrSubBtnImageChange(True)
                    Btn_MkJpg.ImageKey = DEF_IMG_JPGOUT_ACT
                End If

                ' The completion message depends on the last export result, or stays True on the
                ' AVI path.
                If (blnMesbox = True) Then
                    MessageBox.Show("ファイル作成終了しました。", "作成終了", MessageBoxButtons.OK, MessageBoxIcon.None)
                End If
            End If
            fbd.Dispose()
            fbd = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Copies pstrOrgPath to pstrFName inside pstrPath. File.Copy without overwrite throws if that
    ''' target already exists.
    ''' </summary>
    Private Sub PuSubMkAvi_Export3(ByVal pstrPath As String, ByVal pstrFName As String, ByVal pstrOrgPath As String)
        System.IO.File.Copy(pstrOrgPath, pstrPath + "\" + pstrFName)
    End Sub
    '**************************************************************
    '//  2022.10.10
    '// 前進後退スライドバーボタンをクリック(イベントをキャンセル）  //
    '**************************************************************
    Private Sub TBar_Position_MouseDown(ByVal sender As Object,
                                        ByVal e As System.Windows.Forms.MouseEventArgs) Handles TBar_Position.MouseDown
        ' Seeking by mouse works only in the playback view.
        If (Pnl_Menu.Left <> -Pnl_Menu.Width) Then Exit Sub     '//20220622
        ' The double negation reduces to intEventState being 0 or 6. Any other event state skips
        ' the handler entirely.
        If (Not (Sys.intEventState <> 0 And Not (Sys.intEventState = 6))) Then
            'イベントモードへ移行中の場合スライドボタンを無効にする
            If (Btn_ReStart.ImageKey = DEF_IMG_RESTART_INA) Then
                ' While the ReStart button shows its inactive image, the bar is snapped back to 0
                ' and the drag is not recorded.
                TBar_Position.Value = 0
                Exit Sub
            End If

            ' This flag tells MouseUp that the drag began on this bar, so the segment tooltip
            ' should be shown.
            blnTBar_MouseDown = True
        End If

    End Sub

    '**************************************************************
    '//  2022.10.10
    '// 前進後退スライドバーマウスリーブ  //
    '// ToolTip　継続表示による
    '**************************************************************
    Private Sub TBar_Position_MouseLeave(ByVal sender As Object,
                                         ByVal e As System.EventArgs) Handles TBar_Position.MouseLeave
        ' The balloon tooltip is disposed when the pointer leaves, so it does not stay on screen.
        ' MouseUp creates a new one.
        If (ToolTip2 IsNot Nothing) Then
            ToolTip2.SetToolTip(Me.TBar_Position, "")
            ToolTip2.Dispose()
            ToolTip2 = Nothing
        End If

    End Sub

    '**************************************************************
    '//  2022.10.10
    '// 前進後退スライドバーをクリック(イベントをキャンセル）  //
    '**************************************************************
    Private Sub TBar_Position_MouseUp(ByVal sender As Object,
                                      ByVal e As System.Windows.Forms.MouseEventArgs) Handles TBar_Position.MouseUp

        Dim vA As System.Windows.Forms.TrackBar
        Dim dblValNow As Double
        Dim n As Integer
        Dim intCntAvi As Integer

        ' This uses the same playback-view and event-state gates as MouseDown.
        If (Pnl_Menu.Left <> -Pnl_Menu.Width) Then Exit Sub                                     '//20220622
        If (Not (Sys.intEventState <> 0 And Not (Sys.intEventState = 6))) Then
            'イベントモードへ移行中の場合スライドボタンを無効にする
            If (Btn_ReStart.ImageKey = DEF_IMG_RESTART_INA) Then
                TBar_Position.Value = 0
                Exit Sub
            End If

            If (Sys.strPersonalDir = Nothing) Then
                ' With no personal directory, the segment count is intEvent divided by
                ' DEF_CNT_FILE_CONNECT, rounded up. For example, 13 events with a divisor of 5
                ' give 3 segments. Otherwise it is intSaveNo + 1.
                n = Sys.structFileNo(0, Sys.MkAvi.intArrayNo).intEvent
                If (n Mod DEF_CNT_FILE_CONNECT = 0) Then
                    intCntAvi = n / DEF_CNT_FILE_CONNECT
                Else
                    intCntAvi = Fix(n / DEF_CNT_FILE_CONNECT) + 1
                End If
            Else
                intCntAvi = Sys.MkAvi.intSaveNo + 1
            End If

            '割合を求め配列に設定する
            vA = TBar_Position
            ' The bar value is taken as a fraction of its range. With a range of 0 to 100 and 4
            ' segments, a value of 50 gives 0.5, then Fix(2) + 1 = 3, and the decrement below
            ' makes segment index 2.
            dblValNow = vA.Value / (vA.Maximum - vA.Minimum)
            vA = Nothing
            n = CInt(Fix(dblValNow * intCntAvi)) + 1
            ' Only the far right end reaches intCntAvi + 1. A value of 100 gives 5, which is
            ' pulled back to 4 and then to index 3.
            If (n > intCntAvi) Then
                n -= 1
            End If

            ' The result is a zero-based segment index from 0 to intCntAvi - 1, since a value of 0
            ' gives 1 and then 0.
            If (n > 0) Then
                n -= 1
            End If

            '他コマンドと同じ動きにする。
            If (Sys.intMkComp(Sys.MkAvi.intArrayNo) = 1) Then
                '再生後の判定
                If (n > CInt(mstrFileName)) Then
                    ' mstrFileName holds the current segment number. It is set to the neighbour
                    ' just behind the target in the direction of travel, then PrSubTrackMove is
                    ' called with 1 for forward or 0 for backward.
                    mstrFileName = (n - 1).ToString
                    PrSubTrackMove(1)
                ElseIf (n < CInt(mstrFileName)) Then
                    mstrFileName = (n + 1).ToString
                    PrSubTrackMove(0)
                End If
            Else
                '再生途中

                If (intJumpPlayStatus <> 0) Then
                    ' While a jump is pending, the drag is undone by moving the bar to the saved
                    ' segment's share of the range. For example, intSaveNo 1 with 4 segments and a
                    ' range of 100 gives 25.
                    vA = TBar_Position
                    vA.Value = Sys.MkAvi.intSaveNo / intCntAvi * (vA.Maximum - vA.Minimum)
                    vA = Nothing
                    Exit Sub
                End If
                ' In play mode 0, index 0 restarts playback through the ReStart button. Other
                ' indexes either queue a jump to a segment whose creation is not finished, or move
                ' directly to it.
                If (Sys.intPlayMode = 0) Then
                    If (n <> 0) Then
                        '再生中の判定
                        If (Sys.intMkCompTrack(n) = 0) Then
                            ' A jump is queued only when none is pending, so the first unfinished
                            ' target stays until it is handled.
                            If (intJumpPlayStatus = 0) Then
                                intJumpPlayTrack = n
                                intJumpPlayStatus = 1
                            End If
                        ElseIf (n > CInt(mstrFileName)) Then
                            mstrFileName = (n - 1).ToString
                            PrSubTrackMove(1)
                        ElseIf (n < CInt(mstrFileName)) Then
                            mstrFileName = (n + 1).ToString
                            PrSubTrackMove(0)
                        End If
                    Else
                        Call Btn_ReStart.PerformClick()
                    End If
                Else
                    ' Other play modes have no restart shortcut, so index 0 is handled like any
                    ' other segment.
                    If (Sys.intMkCompTrack(n) = 0) Then
                        If (intJumpPlayStatus = 0) Then
                            intJumpPlayTrack = n
                            intJumpPlayStatus = 1
                        End If
                    ElseIf (n > CInt(mstrFileName)) Then
                        mstrFileName = (n - 1).ToString
                        PrSubTrackMove(1)
                    ElseIf (n < CInt(mstrFileName)) Then
                        mstrFileName = (n + 1).ToString
                        PrSubTrackMove(0)
                    End If

                End If


            End If

            '//////////////////////

            If (blnTBar_MouseDown = True) Then
                ' The tooltip appears only for drags that started with MouseDown on this bar. It
                ' shows the one-based segment number n + 1, and the flag is cleared on every
                ' release.
                If (ToolTip2 Is Nothing) Then
                    ToolTip2 = New ToolTip(components)
                End If

                ToolTip2.IsBalloon = True
                ToolTip2.AutomaticDelay = 100

                ToolTip2.SetToolTip(Me.TBar_Position, (n + 1).ToString)

            End If

            blnTBar_MouseDown = False

        End If

    End Sub
    ''' <summary>
    ''' The active graph pair is passed first and the inactive pair second, so the jump routine
    ''' always gets the visible graphs in the leading arguments.
    ''' </summary>
    Private Sub PrSubTrackMove(ByVal pDirection As Integer)
        If (mintGraphState = 1) Then
            Call PrSubActGrpJump2(mGrp, mGrp2, mGrp3, mGrp4, pDirection)
        Else
            Call PrSubActGrpJump2(mGrp2, mGrp, mGrp4, mGrp3, pDirection)
        End If

    End Sub
    '*****************************
    '// 動画バーをスクロール  //
    '*****************************
    Private Sub TBar_Position_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBar_Position.Scroll
        Dim mGrpw As DirectShowUtility.FilterGraphManager


        ' Scroll seeks only when intEventState is non-zero and not 6, which is the exact opposite
        ' of the mouse up and down gates. Both graphs of the active pair are moved to the same
        ' time.
        If (Sys.intEventState <> 0 And Not (Sys.intEventState = 6)) Then
            'イベントモードへ移行中の場合スライドボタンを無効にする
            If (mintGraphState = 1) Then

                mGrpw = mGrp
                ' Seconds come from integer division by POSITIONBIAS. A target at or past Duration
                ' - 1 is pulled back 0.3 s; for example, with a Duration of 30 a target of 29
                ' becomes 28.7.
                If (TBar_Position.Value \ POSITIONBIAS >= mGrpw.Duration - 1) Then
                    mGrpw.CurrentPosition = TBar_Position.Value \ POSITIONBIAS - 0.3
                Else
                    mGrpw.CurrentPosition = TBar_Position.Value \ POSITIONBIAS
                End If

                ' intDrawCnt takes the position of each graph as it is set, so it ends holding the
                ' secondary graph's position.
                intDrawCnt = mGrpw.CurrentPosition

                ' A stopped graph is cued with StopWhenReady, so the new position is loaded while
                ' it stays stopped.
                If (mGrpw.State = FilterGraphManager.GraphState.Stop) Then
                    mGrpw.StopWhenReady()
                End If

                mGrpw = Nothing

                mGrpw = mGrp3
                If (TBar_Position.Value \ POSITIONBIAS >= mGrpw.Duration - 1) Then
                    mGrpw.CurrentPosition = TBar_Position.Value \ POSITIONBIAS - 0.3
                Else
                    mGrpw.CurrentPosition = TBar_Position.Value \ POSITIONBIAS
                End If

                intDrawCnt = mGrpw.CurrentPosition

                If (mGrpw.State = FilterGraphManager.GraphState.Stop) Then
                    mGrpw.StopWhenReady()
                End If

                mGrpw = Nothing

            Else

                ' This is the same seek for the mGrp2 and mGrp4 pair, with the same end-of-clip
                ' back-off and stopped-state cueing.
                mGrpw = mGrp2
                If (TBar_Position.Value \ POSITIONBIAS >= mGrpw.Duration - 1) Then
                    mGrpw.CurrentPosition = TBar_Position.Value \ POSITIONBIAS - 0.3
                Else
                    mGrpw.CurrentPosition = TBar_Position.Value \ POSITIONBIAS
                End If

                intDrawCnt = mGrpw.CurrentPosition

                If (mGrpw.State = FilterGraphManager.GraphState.Stop) Then
                    mGrpw.StopWhenReady()
                End If

                mGrpw = Nothing

                mGrpw = mGrp4
                If (TBar_Position.Value \ POSITIONBIAS >= mGrpw.Duration - 1) Then
                    mGrpw.CurrentPosition = TBar_Position.Value \ POSITIONBIAS - 0.3
                Else
                    mGrpw.CurrentPosition = TBar_Position.Value \ POSITIONBIAS
                End If

                intDrawCnt = mGrpw.CurrentPosition
                If (mGrpw.State = FilterGraphManager.GraphState.Stop) Then
                    mGrpw.StopWhenReady()
                End If

                mGrpw = Nothing

            End If
        End If

    End Sub

#End Region

End Class
