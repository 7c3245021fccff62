' Handles the main form's menu clicks: choosing a thumbnail to start playback, switching data
' categories with the radio buttons, and ticking per-item check boxes for saving. The thumbnail
' click maps the clicked slot, through the scroll bar value and the current sort order, to an
' index into Sys.structFileNo. It then either starts BgWorker1 when Sys.intMkComp marks the item
' as not prepared, or builds DbDurat from the AVI files and starts the DirectShow graphs mGrp and
' mGrp3. The category click reloads the list from the temp folders when Sys.strPersonalDir is
' empty, and from AVI file information otherwise. Both data paths ask the background thread thr01
' to suspend and wait up to 12 seconds for blnThr01Run to clear before touching shared data.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Resources

Imports DirectShowUtility.FilterGraphManager

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    '#######################################################################################
    Private Sub PictBoxs_Click(sender As Object, e As EventArgs)
        '#######################################################################################

        If BgWorker1.IsBusy = True Then Exit Sub

        Dim lngStartTime As Integer
        Dim intIndexNo As Integer
        Dim strDrc_Index As String
        Dim intDiskSize As Integer
        Dim intFreeSize_Mb As Integer

        ' Resets playback state before a new item is chosen: device time, trackbar drag flag and
        ' local total time start from zero, and playback defaults to whole-data mode with track 1
        ' current.
        Sys.MkAvi.lngDevTime = 0
        blnTBar_MouseDown = False   '--- set form '21/02/23 ---
        lngTotalTime_Local = 0      '--- set form '21/02/10 ---

        Sys.intPlayMode = PlayMode.ALL_DATA
        intOldTrackNo = 1
        intNowTrackNo = 1

        ' Restores the scroll bar to the stored Sys.intScrollVal when the bar is shown, so the
        ' slot-to-item mapping below uses that position.
        If VScrBar.Visible = True Then VScrBar.Value = Sys.intScrollVal

        ' Clears the highlight on every label; only the clicked slot is turned blue below.
        For i = 0 To PictBoxs.Length - 1
            Labels(i).BackColor = Color.Black
        Next

        For i = 0 To PictBoxs.Length - 1
            ' Finds the clicked slot by reference; an empty label means the slot holds no item, so
            ' the click does nothing further.
            If PictBoxs(i).Equals(sender) = True Then
                If Labels(i).Text = Nothing Then
                    Exit For
                End If
                Labels(i).BackColor = Color.Blue
                Refresh()

                ' Clamps the scroll value to the last column of Sys.structFileNo, or to 0 when the
                ' array has no columns (UBound gives -1), so the index computed next does not
                ' start past the data.
                If VScrBar.Value > UBound(Sys.structFileNo, 2) Then
                    If UBound(Sys.structFileNo, 2) < 0 Then
                        VScrBar.Value = 0
                    Else
                        VScrBar.Value = UBound(Sys.structFileNo, 2)
                    End If
                End If

                ' Maps slot i to a data index. Recent order counts back from the end: with UBound
                ' 20, scroll value 3 and slot 2 the index is 20-3-2=15. Old order counts forward,
                ' giving 3+2=5. Any other sort type looks up SortArrayNo at position 5.
                If intDsp_SortType = 0 Then         '--- recent ---
                    Sys.MkAvi.intArrayNo = UBound(Sys.structFileNo, 2) - VScrBar.Value - i
                ElseIf intDsp_SortType = 1 Then     '--- old ---
                    Sys.MkAvi.intArrayNo = VScrBar.Value + i
                Else                                '--- comment ---
                    Sys.MkAvi.intArrayNo = SortArrayNo(VScrBar.Value + i)
                End If
                ' Sys.intPlayLatest keeps the chosen index for later use.
                Sys.intPlayLatest = Sys.MkAvi.intArrayNo

                '-- Shuusei 11/24 --
                If Sys.strPersonalDir = Nothing Then
                    ' An empty Sys.strPersonalDir selects the temp-folder data path. The
                    ' background thread is asked to suspend, then this loop polls every 300 ms,
                    ' repainting PicWait and pumping messages, until blnThr01Run goes False or
                    ' 12000 ms pass; on timeout it carries on anyway.
                    PrSubSetThreadSuspend(1)    '--- set form '21/02/23 ---
                    lngStartTime = My.Computer.Clock.TickCount
                    Do While True
                        If blnThr01Run = False Then Exit Do
                        If My.Computer.Clock.TickCount > lngStartTime + 12000 Then Exit Do
                        System.Threading.Thread.Sleep(300)
                        PicWait.Refresh()
                        Application.DoEvents()
                    Loop

                    ' DoEvents in the loop above can let another handler start BgWorker1, so it is
                    ' checked again before shared data is changed.
                    If BgWorker1.IsBusy = True Then Exit Sub
                    '--- set form '21/01/23 ---
                    If RadioButton1.Checked = True Then
                        ' The checked radio button selects a category code and its thumbnail
                        ' folder under ApTemp. Codes 4 and 5 have no branch here, so when no
                        ' listed button is checked the code falls back to 0 and the Al folder.
                        intIndexNo = 0 : strDrc_Index = Sys.strTempDir + "ApTemp\Al\"
                    ElseIf RadioButton2.Checked = True Then
                        intIndexNo = 1 : strDrc_Index = Sys.strTempDir + "ApTemp\Sw\"
                    ElseIf RadioButton3.Checked = True Then
                        intIndexNo = 2 : strDrc_Index = Sys.strTempDir + "ApTemp\Ev\"
                    ElseIf RadioButton4.Checked = True Then
                        intIndexNo = 3 : strDrc_Index = Sys.strTempDir + "ApTemp\Sp\"
                    ElseIf RadioButton7.Checked = True Then
                        intIndexNo = 6 : strDrc_Index = Sys.strTempDir + "ApTemp\Pa\"
                    ElseIf RadioButton8.Checked = True Then
                        intIndexNo = 7 : strDrc_Index = Sys.strTempDir + "ApTemp\Pe\"
                    Else
                        intIndexNo = 0 : strDrc_Index = Sys.strTempDir + "ApTemp\Al\"
                    End If

                    Dim thumbnail_DataPath As String                    '--- set form '-- Shuusei 12/02 --
                    ' The data file's folder is the value divided by 100 and truncated.
                    ' Its name is the value Mod 100, so a value of 1234 gives 34.dat. Categories 0
                    ' and 6 use intStart; the others use intEvent.
                    If intIndexNo = 0 Or intIndexNo = 6 Then            '-- Shuusei 12/02 --
                        '---  サムネール用データファイル名生成 ---        '-- Shuusei 12/02 --
                        thumbnail_DataPath = Sys.strRootDir + Int(Sys.structFileNo(0, Sys.MkAvi.intArrayNo).intStart / 100).ToString + "\" + Int(Sys.structFileNo(0, Sys.MkAvi.intArrayNo).intStart Mod 100).ToString + ".dat" '-- Shuusei 12/02 --
                    Else                                                '-- Shuusei 12/02 --
                        thumbnail_DataPath = Sys.strRootDir + Int(Sys.structFileNo(0, Sys.MkAvi.intArrayNo).intEvent / 100).ToString + "\" + Int(Sys.structFileNo(0, Sys.MkAvi.intArrayNo).intEvent Mod 100).ToString + ".dat" '-- Shuusei 12/02 --
                    End If                                              '-- Shuusei 12/02 --
                    Try
                        ' Releases the slot's current image before the thumbnail is regenerated
                        ' and reloaded; any exception is swallowed, including one from a slot with
                        ' no image.
                        PictBoxs(i).Image.Dispose()
                    Catch ex As Exception
                    End Try

                    '---  サムネール生成 ---                              '-- Shuusei 12/02 --
                    If intIndexNo = 0 Or intIndexNo = 6 Then                                     '-- Shuusei 12/02 --
                        ' Regenerates the thumbnail from the data file, passing the same start or
                        ' event value that built the path, after which PrSubMakeDspData_OneTime
                        ' refreshes the display data for this item.
                        PuFncThumbnail_MkAvi_Ov(thumbnail_DataPath, Sys.structFileNo(0, Sys.MkAvi.intArrayNo).intStart, intIndexNo, Sys.MkAvi.intArrayNo, Sys.strAllTitle(Sys.MkAvi.intArrayNo))    '-- Shuusei 12/02 --
                    Else                                                                            '-- Shuusei 12/02 --
                        PuFncThumbnail_MkAvi_Ov(thumbnail_DataPath, Sys.structFileNo(0, Sys.MkAvi.intArrayNo).intEvent, intIndexNo, Sys.MkAvi.intArrayNo, Sys.strAllTitle(Sys.MkAvi.intArrayNo))    '-- Shuusei 12/02 --
                    End If                                                                          '-- Shuusei 12/02 --

                    PrSubMakeDspData_OneTime(intIndexNo, Sys.strAllTitle(Sys.MkAvi.intArrayNo))

                    SBLbl_Status.Text = "停止中"
                    With PictBoxs(i)
                        ' Loads the regenerated JPEG, named by the item's title, from the category
                        ' folder and stretches it to fill the slot.
                        .Image = Image.FromFile(IO.Path.GetFullPath(strDrc_Index + Sys.strAllTitle(Sys.MkAvi.intArrayNo) + ".jpg"))
                        .SizeMode = PictureBoxSizeMode.StretchImage
                    End With

                    '-- Shuusei 2021/04/05 --
                    If RadioButton1.Checked = True Or RadioButton7.Checked = True Then
                        ' Estimates the MB needed to unpack the item. Categories 0 and 6 use ten
                        ' times intEvent, so intEvent 30 gives 300. The other categories use a
                        ' flat 200. A nonzero camera mode doubles the figure, so 300 becomes 600.
                        intDiskSize = Sys.structFileNo(0, Sys.MkAvi.intArrayNo).intEvent * 10
                    Else
                        intDiskSize = 200
                    End If
                    If Sys.intCameraMode(Sys.MkAvi.intArrayNo) <> 0 Then
                        intDiskSize = intDiskSize * 2
                    End If
                    ' Free space of the drive holding the application, converted from bytes to MB.
                    intFreeSize_Mb = CLng(PuFncGetDrvFree(Application.StartupPath, 2)) / (1024 * 1024)
                    ' When space is short, PuFncChkFreeArea is tried on the SdTemp folder. If it
                    ' returns True, Sys.intMkComp is reallocated to all zeros, so every item
                    ' counts as not prepared. Free space is then measured again.
                    If intFreeSize_Mb < intDiskSize Then

                        If PuFncChkFreeArea(Sys.strTempDir + "SdTemp\", intDiskSize) = True Then
                            ReDim Sys.intMkComp(Sys.intCountChapter - 1)
                        End If
                        intFreeSize_Mb = CLng(PuFncGetDrvFree(Application.StartupPath, 2)) / (1024 * 1024)
                        If intFreeSize_Mb < intDiskSize Then
                            ' If space is still short but more than 2000 MB are free, playback
                            ' drops to single-data mode. With 2000 MB or less, a warning showing
                            ' the needed size appears and the click is abandoned.
                            If intFreeSize_Mb > 2000 Then
                                Sys.intPlayMode = PlayMode.SINGLE_DATA
                            Else
                                MessageBox.Show("データを展開する為の空き容量が十分ではありません。" + vbCrLf +
                                        "ソフトを終了し、空き容量を確保するか、別ドライブからソフトを起動してください。" + vbCrLf + vbCrLf +
                                        "必要空きサイズ：" + intDiskSize.ToString + "(MB)",
                                        "ＰＣハードディスク容量確認!!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Sub
                            End If
                        End If
                    End If
                End If


                ' Slides the menu panel out of view to the left; RadioButs_Click checks for this
                ' exact position to ignore clicks during playback.
                Pnl_Menu.Left = 0 - Pnl_Menu.Width

                ' Starting playback cancels any multi-selection: the check boxes of filled slots
                ' and every Sys.intCheckSave entry are cleared, and the select-all box is hidden.
                If ckbALL.Visible = True Then
                    For j = 0 To CheckBoxs.Length - 1
                        If Labels(j).Text <> Nothing Then CheckBoxs(j).Checked = False
                    Next

                    For j = 0 To Sys.intCountChapter - 1
                        Sys.intCheckSave(j) = 0
                    Next
                    With ckbALL
                        .Checked = False : .Visible = False
                    End With
                End If

                ' Resets the zoom counter and the map-load flag for the new playback.
                intZoomCounter = 1
                intGmapLoad = 0

                PrSubBtnImageChange(True)       '--- set form '21/02/28 ---

                '--- set form '21/02/28 ---
                If RadioButton1.Checked = True Or RadioButton7.Checked = True Then
                    ' The forward and back buttons get their active images only for categories 0
                    ' and 6 (RadioButton1 and RadioButton7).
                    Btn_Fore.ImageKey = DEF_IMG_FORE_ACT
                    Btn_Back.ImageKey = DEF_IMG_BACK_ACT
                Else
                    Btn_Fore.ImageKey = DEF_IMG_FORE_INA
                    Btn_Back.ImageKey = DEF_IMG_BACK_INA
                End If

                ' The data-output button is given the AVI image and tooltip but stays hidden
                ' during playback, as do the JPEG and setting buttons.
                With BtnMkData
                    '--- set form '21/01/28 ---
                    .ImageKey = DEF_IMG_AVIOUT_ACT
                    .Visible = False
                    ToolTip1.SetToolTip(BtnMkData, "動画（AVI）保存")
                End With

                Btn_MkJpg.Visible = False
                Btn_Setting.Visible = False

                ' Sets a fixed size and position for the video panel in normal window state;
                ' further down it is resized to the whole form when maximized.
                With Pnl_View
                    .Width = 692
                    .Height = 420

                    .Left = 6
                    .Top = 6
                End With

                ' Centres the wait picture horizontally at a third of the form height and
                ' repaints, so it shows before the slow steps below.
                With PicWait
                    .Left = (Me.Width / 2) - (.Width / 2)
                    .Top = Me.Height / 3
                    .Visible = True
                    .BringToFront()
                End With
                Refresh()

                ' A zero in Sys.intMkComp means the item's data is not prepared yet. The pass key
                ' must match first; if it does not, the menu is restored, the status timer
                ' restarts and the handler exits. When it matches, BgWorker1 starts with
                ' mBGW_Status 1 and the loop ends, leaving the rest to the worker's handlers.
                If Sys.intMkComp(Sys.MkAvi.intArrayNo) = 0 Then
                    '-- Shuusei 2021/02/16 --
                    If PrFncChkSystem_PassKey() = False Then
                        PrSubSetMenuClear()
                        Timer_Status.Enabled = True
                        Exit Sub
                    End If

                    Btn_ReStart.ImageKey = DEF_IMG_RESTART_INA          '--- set form '21/03/31 ---

                    SBLbl_Status.ForeColor = Color.Red
                    PicGmpClose.Visible = False

                    mBGW_Status = 1
                    With BgWorker1
                        .WorkerSupportsCancellation = True                         ' キャンセル可
                        .WorkerReportsProgress = True                              ' 処理の進行状況の報告を行う
                        .RunWorkerAsync()                                        ' ワーカースレッド開始
                    End With

                    Exit For
                End If

                ' The item is already prepared, so the durations, total time and comment list are
                ' reset before the AVI parts are read.
                ReDim DbDurat(0) : DbDurat(0) = 0 : intTotalTime = 0    '--- set form '21/02/10 ---
                ReDim JpgComm(0)
                PicWait.Refresh()

                With Sys.MkAvi
                    '----------------------------------------------------------------
                    Dim fn As String

                    If Sys.strPersonalDir = vbNullString Then   '-- Shuusei 11/05 --
                        '-- Shuusei 11/05 --
                        .strSavePath = Sys.strTempDir + "SdTemp\" + Sys.strAllTitle(.intArrayNo) + "\" '-- Shuusei 12/02 --
                        Dim DirPath As String
                        DirPath = .strSavePath

                        ' Temp-folder files live in SdTemp under the item's title and are named
                        ' from the first 14 characters of that title plus camera and part
                        ' suffixes; Substring needs a title at least 14 characters long.
                        fn = DirPath + Sys.strAllTitle(.intArrayNo).Substring(0, 14) '-- Shuusei 12/02 --
                        PrSubSetDbDurat1(.strSavePath, fn)

                    Else                                        '-- Shuusei 11/05 --
                        ' Mod Start 20220926 ------------------------------------------
                        .strSavePath = StructAviPlayInfo(.intArrayNo, 0).strFullPath_1st
                        Dim DirPath As String
                        ' In the personal-folder path, the folder of the first part's full path
                        ' becomes the save path, and the item's recorded camera setting overwrites
                        ' Sys.intCameraMode.
                        DirPath = Path.GetDirectoryName(StructAviPlayInfo(.intArrayNo, 0).strFullPath_1st)
                        fn = DirPath
                        ' Mod End 20220926 --------------------------------------------
                        gblnWLine = True '20120503

                        Sys.intCameraMode(.intArrayNo) = StructAviPlayInfo(.intArrayNo, 0).CamSet   '--- set form '21/02/19 ---

                        '-- Shuusei 2022/06/06 --
                        Sys.MkAvi.strSavePath = DirPath + "\"
                        ' Model value 4 sets mintArea104 to 204; every other model sets 104.
                        mintModel = StructAviPlayInfo(.intArrayNo, 0).intModel			        ''機種の判定
                        If mintModel = 4 Then
                            mintArea104 = 204
                        Else
                            mintArea104 = 104
                        End If

                        ' Durations come from the per-part paths, and lngTotalTime_Local is the
                        ' sum of the parts' track times computed by PrFncGetTotalTime.
                        PrSubSetDbDurat2(.intArrayNo)
                        lngTotalTime_Local = PrFncGetTotalTime(.intArrayNo) '--- set form 21/02/02 ---

                        LblSDCard.Text = StructAviPlayInfo(.intArrayNo, 0).strSDName
                    End If

                    ' Copies the item's save number from Sys.intMkSaveNo.
                    .intSaveNo = Sys.intMkSaveNo(.intArrayNo)

                    ' The map close picture is shown only when intGmapDispON is not 1, and that
                    ' visibility is passed on to PrSubSetPlayData.
                    If intGmapDispON = 1 Then
                        PicGmpClose.Visible = False
                    Else
                        PicGmpClose.Visible = True
                    End If

                    PrSubSetPlayData(Sys, 0, PicGmpClose.Visible)

                    '20120903
                    PrSubInfoDisplayChange(True, True)
                    ' Any existing graph is destroyed before new ones are built. mstrFileName 0
                    ' selects the first part, and intTotalTime is computed from it.
                    DestroyGraph()
                    mstrFileName = 0
                    intTotalTime = PrFncTotalTime(0)    '--- set form '21/02/10 ---

                    If Sys.strPersonalDir = vbNullString Then
                        '1stObject
                        CreateGraphFromFile(fn + "_0_0.avi", mGrp)
                        '2ndObject
                        If Sys.intCameraMode(.intArrayNo) <> 0 Then
                            ' A nonzero camera mode means a second camera file ending in
                            ' "_1_0.avi", played in the sub display with the swap button made
                            ' active; the main graph starts after it.
                            CreateGraphFromFile_SubDsp(fn + "_1_0.avi", mGrp3)
                            mGrp3.Play()                                        '--- set form '21/01/28 ---
                            Btn_Swap.ImageKey = DEF_IMG_DSPSWAP_ACT
                        End If

                        mGrp.Play()
                        Btn_Play.ImageKey = DEF_IMG_PAUSE_ACT

                    Else
                        '1stObject
                        CreateGraphFromFile(StructAviPlayInfo(.intArrayNo, 0).strFullPath_1st, mGrp)
                        '2ndObject
                        If Sys.intCameraMode(.intArrayNo) <> 0 Then
                            '-- Shuusei 11/16 --
                            If StructAviPlayInfo(.intArrayNo, 0).strFullPath_2nd <> vbNullString Then
                                ' The second graph is created only when a second-camera path was
                                ' recorded. This branch also enables the view timer.
                                CreateGraphFromFile_SubDsp(StructAviPlayInfo(.intArrayNo, 0).strFullPath_2nd, mGrp3)
                                mGrp3.Play()                                        '--- set form '21/01/28 ---
                                Btn_Swap.ImageKey = DEF_IMG_DSPSWAP_ACT
                            End If
                        End If

                        mGrp.Play()
                        Btn_Play.ImageKey = DEF_IMG_PAUSE_ACT
                        If Timer_View.Enabled = False Then Timer_View.Enabled = True
                    End If

                    ' When maximized, the video keeps its aspect ratio and the panel fills the
                    ' form except 76 pixels at the bottom, while the info area, map picture and
                    ' browser are hidden and the browser is stopped.
                    If Me.WindowState = FormWindowState.Maximized Then
                        SetAdjustType(DirectShowUtility.FilterGraphManager.AdjustTypeValue.KeepAspectRate)

                        With Pnl_View
                            .Left = 0
                            .Top = 0
                            .Width = Me.Width
                            .Height = Me.Height - 76
                        End With
                        PrSubInfoAreaChange(False)     '--- set form 21/02/02 ---
                        PicGmpClose.Visible = False
                        PrSubBrowserVisibleSet(False, EdgeBrowser)
                        PrSubBrowserStop(EdgeBrowser)
                    End If
                End With

                PicWait.Visible = False

                ' Records the current part as the next one, sets graph state 1 and allows
                ' maximizing now that playback is running.
                mstrNextFileName = mstrFileName
                mintGraphState = 1
                Me.MaximizeBox = True

                Exit For
            End If
        Next

        ' Runs whenever the loop finishes without an early exit, including when no slot matched or
        ' the slot was empty.
        If Timer_Draw.Enabled = False Then Timer_Draw.Enabled = True '-- Shuusei 2023/04/21 --

    End Sub

    '#######################################################################################
    Private Function PrFncGetTotalTime(pintArrayNo As Integer) As Long
        '#######################################################################################
        '--- データファイル内の１分間データ数を取得（set form 21/02/02）---

        Dim lngTotal As Long

        ' Adds each part's lng1st_TrTime divided by 1000 and truncated: 61500 and 30900 give 61 +
        ' 30 = 91. Every column of the second dimension is added, including unfilled ones.
        For i = 0 To StructAviPlayInfo.GetLength(1) - 1
            lngTotal += CLng(Fix(StructAviPlayInfo(pintArrayNo, i).lng1st_TrTime / 1000))
        Next

        Return lngTotal

    End Function

    '#######################################################################################
    Private Sub PrSubSetDbDurat1(pstrSavePath As String, pstrBasePath As String)
        '#######################################################################################
        'double model

        Dim strBasePath_01 As String = pstrBasePath + "_0_"

        Dim lngDurat As Long
        Dim strAviFileName As String
        Dim cnt As Integer = 0

        ' Builds DbDurat for temp-folder data by probing "<base>_0_0.avi", "<base>_0_1.avi" and so
        ' on with Dir until one is missing.
        ReDim DbDurat(0)

        Do While True
            strAviFileName = Dir(pstrBasePath + "_0_" + cnt.ToString + ".avi")
            If strAviFileName = vbNullString Then Exit Do

            ' Dir returns only the file name, so it is joined to the save folder before the time
            ' is read.
            lngDurat = PrfncGetAviFileTime(pstrSavePath + strAviFileName)
            ' The file time is divided by 1000 and rounded by CInt, then divided by 1000 again:
            ' 12345678 gives 12346 and then 12.346. A zero entry is always appended after each
            ' file, so n files give n+1 elements.
            DbDurat(cnt) = CInt(lngDurat / 1000) / 1000
            cnt += 1
            ReDim Preserve DbDurat(cnt) : DbDurat(cnt) = 0
        Loop

    End Sub

    '#######################################################################################
    Private Sub PrSubSetDbDurat2(pintArrayNo As Integer)
        '#######################################################################################

        Dim lngDurat As Long

        ' Same layout as PrSubSetDbDurat1, taken from the item's per-part paths. It stops at the
        ' first empty path, and each filled entry is followed by a trailing zero.
        ReDim DbDurat(0)

        For i = 0 To StructAviPlayInfo.GetLength(1) - 1

            If StructAviPlayInfo(pintArrayNo, i).strFullPath_1st = vbNullString Then Exit Sub

            lngDurat = PrfncGetAviFileTime(StructAviPlayInfo(pintArrayNo, i).strFullPath_1st)
            DbDurat(i) = CInt(lngDurat / 1000) / 1000
            ReDim Preserve DbDurat(i + 1) : DbDurat(i + 1) = 0
        Next

    End Sub

    '-- Shuusei 2021/02/16 --
    '#######################################################################################
    Private Function PrFncChkSystem_PassKey() As Boolean    'Mod2021/02/16
        '#######################################################################################
        'V2.0.3.0 コード改修
        Dim Buf() As Byte
        Dim fn As String
        Dim strDrive As String
        Dim blnRtn As Boolean = False   'Mod2021/02/16



        strDrive = Sys.strRootDir

        ' Returns True without reading anything when the root drive is not reported as removable.
        ' Otherwise it reads System.sys or System_b.sys, chosen by intSystemFileNo, from the root,
        ' and compares Sys.uintSavPassKey with the 4-byte unsigned value at offset 32 for model 4
        ' or offset 36 for other models.
        If PrFncChkDrvTyp_Remv() = True Then
            If strDrive = Sys.strRootDir Then

                If intSystemFileNo = 0 Then
                    fn = "System.sys"
                Else
                    fn = "System_b.sys"
                End If
                ' File.ReadAllBytes throws if the file is missing; this function does not catch
                ' the exception.
                Buf = File.ReadAllBytes(Sys.strRootDir & fn)

                If mintModel = 4 Then
                    If Sys.uintSavPassKey = BitConverter.ToUInt32(Buf, 32) Then
                        blnRtn = True   'Mod2021/02/16
                    End If
                Else
                    If Sys.uintSavPassKey = BitConverter.ToUInt32(Buf, 36) Then
                        blnRtn = True   'Mod2021/02/16
                    End If
                End If

                Buf = Nothing
            Else

                Sys.strRootDir = strDrive

                blnRtn = True
            End If
        Else

            Sys.strRootDir = strDrive

            blnRtn = True
        End If

        Buf = Nothing 'Add2021/02/16

        Return blnRtn   'Mod2021/02/16

    End Function

    Private Sub RadioButs_Click(sender As Object, e As EventArgs)

        ' Ignores clicks while the menu is slid out for playback.
        If Pnl_Menu.Left = 0 - Pnl_Menu.Width Then Exit Sub

        ' Clears the select-all box and button images and hides the JPEG button, restoring its
        ' JPEG tooltip.
        With ckbALL
            .Checked = False : .Visible = False
        End With
        PrSubBtnImageChange(False)      '--- set form '21/02/28 ---

        If Btn_MkJpg.Visible = True Then
            Btn_MkJpg.Visible = False
            ToolTip1.SetToolTip(Btn_MkJpg, "静止画（JPEG）保存")
        End If

        For i = 0 To RadioButs.Length - 1
            If RadioButs(i).Equals(sender) = True Then
                ' Clicking the category that is already current does nothing further.
                If intRadioBtn_Now = i Then Exit For

                intRadioBtn_Now = i

                ' Buttons 4 and 5 are actions rather than categories. Button 4 opens the SD
                ' configuration and then reads the card name from Setup.dat, but only when the
                ' root drive is removable and temp-folder data is in use. Otherwise it warns and
                ' selects a default category, which depends on the assembly name.
                If i = 4 Or i = 5 Then  '4:SDcard / 5:PCdata

                    If i = 4 Then
                        If PrFncDrvIsRemovable(Sys.strRootDir) = True And Sys.strPersonalDir = vbNullString Then
                            PrSubSet_SDConfig()
                            Dim Buf As Byte() = File.ReadAllBytes(Sys.strRootDir + "Setup.dat")
                            LblSDCard.Text = PrSubGetSetup_SdName(Buf)
                            Sys.strSdCardName = LblSDCard.Text
                            Buf = Nothing
                        Else
                            MessageBox.Show("PCに保存されているデータのため、設定変更はできません。",
                                            "注意", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            If My.Application.Info.AssemblyName = "SmartDriveView2" Then
                                RadioButton3.Select() 'Add2021/02/16
                            Else
                                RadioButton1.Select() 'Add2021/02/16
                            End If
                        End If
                    Else
                        ' Button 5 hides every category button, clears the menu, restarts the
                        ' status timer, clears the card name and stops the view timer.
                        RadioButton1.Visible = False
                        RadioButton2.Visible = False
                        RadioButton3.Visible = False
                        RadioButton4.Visible = False
                        RadioButton5.Visible = False
                        RadioButton6.Visible = False

                        RadioButton7.Visible = False
                        RadioButton8.Visible = False

                        gblnWLine = False
                        PrSubSetMenuClear()
                        Timer_Status.Enabled = True
                        LblSDCard.Text = Nothing
                        Sys.strSdCardName = LblSDCard.Text
                        Timer_View.Enabled = False
                    End If

                    Refresh()

                Else

                    ' Any other button loads a category: the wait picture is shown, and the menu
                    ' is cleared, disabled and hidden while data is read.
                    With PicWait
                        .Left = (Me.Width / 2) - (.Width / 2)
                        .Top = Me.Height / 3
                        .Visible = True
                        .BringToFront()
                    End With

                    PrSubSetMenuClear()

                    With SBLbl_Status
                        .Text = "データ読み込み中"
                        .ForeColor = Color.Blue
                    End With

                    Pnl_Menu.Enabled = False
                    Refresh()

                    Pnl_Menu.Visible = False

                    ' intPlayLatest -1 means nothing from the new list has been played yet;
                    ' Sys.intEventState records the category index.
                    Sys.intPlayLatest = -1
                    Sys.intEventState = i

                    '----- PC Data -----
                    If Sys.strPersonalDir = vbNullString Then
                        ' Uses the same suspend-and-wait as PictBoxs_Click, then reads the
                        ' category's system file and display data. Afterwards the background
                        ' thread is started when it is missing or dead, or resumed when it is
                        ' suspended.
                        Dim lngStartTime As Integer
                        PrSubSetThreadSuspend(2)    '--- set form '21/02/23 ---
                        lngStartTime = My.Computer.Clock.TickCount
                        Do While True
                            If blnThr01Run = False Then Exit Do
                            If My.Computer.Clock.TickCount > lngStartTime + 12000 Then Exit Do
                            System.Threading.Thread.Sleep(300)
                            Application.DoEvents()
                        Loop
                        PuSubReadSystemFile(i)

                        PrSubMakeDspData(i, 6)

                        If thr01 Is Nothing Then
                            PrSubThreadStart()
                        ElseIf thr01.IsAlive = False Then
                            PrSubThreadStart()
                        ElseIf intThr01Suspend >= 1 Then
                            PrSubSetThreadSuspend(0)    '--- set form '21/02/23 ---
                        End If

                    Else    '----- SD Card Data -----
                        ' Builds the category list from the AVI play information.
                        PrSubSetSysData_AVIFILE(i)      '--- set form 21/02/02 ---
                    End If

                    ' With no chapters the menu is shown again, empty. Otherwise the sort order
                    ' resets to recent and PrSubDspMenu fills the slots.
                    If Sys.intCountChapter = 0 Then
                        Pnl_Menu.Visible = True : Pnl_Menu.Enabled = True '--- set form '21/02/28 ---
                        PicWait.Visible = False
                        With SBLbl_Status
                            .ForeColor = Color.WhiteSmoke
                            .Text = "停止中"
                        End With
                        Exit For

                    Else
                        intDsp_SortType = 0     '--- recent (added 2021.12.11)---
                        PicWait.Refresh()

                        PrSubDspMenu(i)

                        With SBLbl_Status
                            .ForeColor = Color.WhiteSmoke
                            .Text = "停止中"
                        End With
                        Pnl_Menu.Enabled = True     '--- set form '21/02/28 ---
                        Panel_Control.Focus()       '--- set form '21/02/15 ---
                    End If

                End If

                PrSubPicOutInfo()       '--- set form '21/02/02 ---

            End If
        Next

        ' Whenever the click passes the menu-position check, the output button switches to the CSV
        ' log image and tooltip, even when the category was unchanged.
        BtnMkData.ImageKey = DEF_IMG_CSVOUT_ACT
        ToolTip1.SetToolTip(BtnMkData, "ログファイル（CSV）保存")

        Btn_Setting.ImageKey = DEF_IMG_SETTING_ACT

    End Sub

    Private Sub CheckBoxs_Click(sender As Object, e As EventArgs)

        For i = 0 To CheckBoxs.Length - 1
            If CheckBoxs(i).Equals(sender) = True Then
                If Labels(i).Text <> Nothing Then

                    ' Applies the same clamp and slot-to-index mapping as PictBoxs_Click, so the
                    ' check box marks the item shown in its slot.
                    If VScrBar.Value > UBound(Sys.structFileNo, 2) Then
                        If UBound(Sys.structFileNo, 2) < 0 Then
                            VScrBar.Value = 0
                        Else
                            VScrBar.Value = UBound(Sys.structFileNo, 2)
                        End If
                    End If

                    If intDsp_SortType = 0 Then         '--- recent ---
                        Sys.MkAvi.intArrayNo = UBound(Sys.structFileNo, 2) - VScrBar.Value - i
                    ElseIf intDsp_SortType = 1 Then     '--- old ---
                        Sys.MkAvi.intArrayNo = VScrBar.Value + i
                    Else
                        '--- comment ---
                        Sys.MkAvi.intArrayNo = SortArrayNo(VScrBar.Value + i)
                    End If


                    ' Stores 1 or 0 for that item in Sys.intCheckSave.
                    If CheckBoxs(i).Checked = True Then
                        Sys.intCheckSave(Sys.MkAvi.intArrayNo) = 1
                    Else
                        Sys.intCheckSave(Sys.MkAvi.intArrayNo) = 0
                    End If

                    ' The JPEG button doubles as the AVI save for checked items. It gets the AVI
                    ' image and is shown only while at least one entry is 1, and it is hidden when
                    ' none is.
                    Dim xbln As Boolean = False
                    For j = 0 To Sys.intCheckSave.Length - 1
                        If Sys.intCheckSave(j) = 1 Then
                            xbln = True : Exit For
                        End If
                    Next

                    If xbln = True Then
                        Btn_MkJpg.ImageKey = DEF_IMG_AVIOUT_ACT
                        ToolTip1.SetToolTip(Btn_MkJpg, "動画（AVI）保存")
                    Else
                        ToolTip1.SetToolTip(Btn_MkJpg, "静止画（JPEG）保存")
                    End If

                    Btn_MkJpg.Visible = xbln
                End If
                ' Focus returns to the menu panel for any matched check box, including one in an
                ' empty slot.
                Pnl_Menu.Focus()    '--- set form '21/02/15 ---
            End If
        Next

    End Sub

End Class
