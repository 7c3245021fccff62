' Steps playback to the neighbouring recording and, from a one-shot status timer, finds the data
' source, checks it and builds the start-up screen. Both jump routines turn the index held as a
' string in mstrFileName into the next or previous index and find that recording's main file, plus
' its second file when the camera mode is non-zero. They then build and start the new filter
' graphs, stop and destroy the old ones, and flip mintGraphState. Timer_Status_Tick picks a
' removable drive or a chosen folder and uses GoTo labels to take either the card path (model
' check, record-area offsets, system-file check) or the folder path. It then loads the menu data,
' waits for the thumbnail worker in card mode and sets up the buttons. Both parts share Sys,
' StructAviPlayInfo and the status label, and Timer_View is kept off while graphs or data are
' being swapped.
Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Window caption, reset in Timer_Status_Tick before a model suffix may be appended.
    ''' </summary>
    Private Const DEF_TITLE_VER_1000 As String = "PROⅣ View"




    ''' <summary>
    ''' Image keys for the buttons: the play button gets the pause image once a jump has started
    ''' playback, and the other two are applied when the menu is loaded.
    ''' </summary>
    Private Const DEF_IMG_PAUSE_ACT As String = "Pause.png"
    Private Const DEF_IMG_CSVOUT_ACT As String = "CSVOut.png"
    Private Const DEF_IMG_SETTING_ACT As String = "setting.png"



    ''' <summary>
    ''' Moves playback one recording forward when pDirect is 1, or back for any other value,
    ''' stopping at index 0. pGrp1 and pGrp2 are the graphs now playing, and pNGrp1 and pNGrp2 are
    ''' the ones to build. Nothing switches unless the main file exists. Sys.MkAvi.strSavePath and
    ''' intArrayNo select the folder and title, so they must be set before the call.
    ''' </summary>
    Private Sub PrSubActGrpJump(ByVal pGrp1 As DirectShowUtility.FilterGraphManager, ByVal pNGrp1 As DirectShowUtility.FilterGraphManager, ByVal pGrp2 As DirectShowUtility.FilterGraphManager, ByVal pNGrp2 As DirectShowUtility.FilterGraphManager, ByVal pDirect As Integer)
        Dim strFileNameBak As String = Nothing
        Dim strFileNameBak_Sub As String = Nothing

        ' An empty current index means nothing is loaded, so there is nothing to step from, and
        ' the timer is left untouched on this exit.
        If mstrFileName = vbNullString Then Exit Sub

        ' Its tick is held off until the switch ends, when it is turned back on whether or not a
        ' file was found.
        Timer_View.Enabled = False

        With Sys.MkAvi

            If pDirect = 1 Then
                If SBLbl_Status.ForeColor <> Color.Red Then
                    ' mstrFileName holds an index as a string: CInt parses it and the sum is
                    ' stored back as a string, e.g. "5" becomes "6".
                    mstrNextFileName = CInt(mstrFileName) + 1
                Else
                    mstrNextFileName = CInt(mstrFileName) + 1
                End If
            Else
                ' Stepping back never goes below 0: "0" stays "0", and that same file is reloaded
                ' if it exists.
                If CInt(mstrFileName) <= 0 Then
                    mstrNextFileName = 0
                Else
                    mstrNextFileName = CInt(mstrFileName) - 1
                End If
            End If

            ' Card naming uses the save path plus the first 14 characters of the title, so the
            ' title needs at least 14 characters or Substring throws. E.g. a next index of 6 gives
            ' the save path, that prefix and _0_6.avi for the main camera, and _1_6.avi for the
            ' second.
            Dim strFileNameBakster As String = .strSavePath + Sys.strAllTitle(.intArrayNo).Substring(0, 14)

            If Sys.strPersonalDir = vbNullString Then
                strFileNameBak = strFileNameBakster & "_" & 0 & "_" & mstrNextFileName & ".avi"
            Else

                ' In folder mode the paths come from StructAviPlayInfo instead, and only indexes
                ' up to intSaveNo are looked up.
                If CInt(mstrNextFileName) <= Sys.MkAvi.intSaveNo Then
                    ' If the index is outside StructAviPlayInfo, strFileNameBak stays Nothing and
                    ' nothing changes.
                    Try
                        strFileNameBak = StructAviPlayInfo(Sys.MkAvi.intArrayNo, mstrNextFileName).strFullPath_1st
                    Catch ex As Exception
                        strFileNameBak = Nothing
                    End Try
                End If

            End If


            ' File.Exists returns False for Nothing, so a missing or skipped path ends the method
            ' with the old graphs still playing.
            If System.IO.File.Exists(strFileNameBak) Then

                PrSubBrowserViewSelect(EdgeBrowser)

                ' Play data is prepared for the new index before mstrFileName is moved to it.
                PrSubSetPlayData(Sys, mstrNextFileName, PicGmpClose.Visible)

                ' A non-zero camera mode for the current array entry means a second stream is
                ' shown in the sub display.
                If Sys.intCameraMode(Sys.MkAvi.intArrayNo) <> 0 Then

                    If Sys.strPersonalDir = vbNullString Then
                        strFileNameBak_Sub = strFileNameBakster & "_" & 1 & "_" & mstrNextFileName & ".avi"
                    Else
                        strFileNameBak_Sub = StructAviPlayInfo(Sys.MkAvi.intArrayNo, mstrNextFileName).strFullPath_2nd
                    End If

                    ' The old sub graph is torn down only when a second path was obtained; in card
                    ' mode that path string is always built, whether or not the file is there.
                    If strFileNameBak_Sub <> vbNullString Then
                        pGrp2.Stop()
                        pGrp2.Destroy()
                        CreateGraphFromFile_SubDsp(strFileNameBak_Sub, pNGrp2)
                    End If
                End If
                mstrFileName = mstrNextFileName
                ' intTotalTime is recomputed for the new index right after mstrFileName moves to
                ' it.
                intTotalTime = PrFncTotalTime(mstrNextFileName)
                ' When intEventState is non-zero, the old main graph is stopped before the new one
                ' is built; after the new graph starts, it is stopped and destroyed again in every
                ' case.
                If Sys.intEventState <> 0 Then
                    pGrp1.Stop()
                    pGrp1.Destroy()
                End If
                CreateGraphFromFile(strFileNameBak, pNGrp1)
                pNGrp1.Play()

                If Sys.intCameraMode(Sys.MkAvi.intArrayNo) <> 0 Then
                    If strFileNameBak_Sub <> vbNullString Then
                        pNGrp2.Play()
                    End If
                End If
                ' The play button shows the pause image because the new graph is already playing.
                Btn_Play.ImageKey = DEF_IMG_PAUSE_ACT
                pGrp1.Stop()
                pGrp1.Destroy()


                ' Only the sub graph is checked for Nothing before this final teardown.
                If pGrp2 IsNot Nothing Then
                    pGrp2.Stop()
                    pGrp2.Destroy()
                End If

                ' Flips between 1 and 2 on each successful switch; any other starting value
                ' becomes 1.
                If mintGraphState = 1 Then
                    mintGraphState = 2
                Else
                    mintGraphState = 1
                End If
            End If

            Timer_View.Enabled = True
            ' The event counter restarts from 0 after every attempt, whether a file was found or
            ' not.
            intTmEventCnt = 0
        End With
    End Sub

    ''' <summary>
    ''' The same jump as PrSubActGrpJump, with three differences. The forward step ignores the
    ''' status colour. The step onto index intSaveNo is refused while intMkComp for the array entry
    ''' is 0. The browser view is stopped before it is reselected.
    ''' </summary>
    Private Sub PrSubActGrpJump2(ByVal pGrp1 As DirectShowUtility.FilterGraphManager, ByVal pNGrp1 As DirectShowUtility.FilterGraphManager, ByVal pGrp2 As DirectShowUtility.FilterGraphManager, ByVal pNGrp2 As DirectShowUtility.FilterGraphManager, ByVal pDirect As Integer)
        Dim strFileNameBak As String = Nothing
        Dim strFileNameBak_Sub As String = Nothing

        If mstrFileName = vbNullString Then Exit Sub

        Timer_View.Enabled = False

        With Sys.MkAvi

            If pDirect = 1 Then
                mstrNextFileName = CInt(mstrFileName) + 1

            Else
                If CInt(mstrFileName) <= 0 Then
                    mstrNextFileName = 0
                Else
                    mstrNextFileName = CInt(mstrFileName) - 1
                End If
            End If
            ' While intMkComp is 0, the step onto index intSaveNo is refused. Timer_View is
            ' turned back on before this exit.
            If Sys.intMkComp(Sys.MkAvi.intArrayNo) = 0 Then
                ' E.g. with intSaveNo 12, a forward step from 11 is refused, and so is a step back
                ' from 13.
                If Sys.MkAvi.intSaveNo = CInt(mstrNextFileName) Then

                    Timer_View.Enabled = True
                    Exit Sub

                End If
            End If

            Dim strFileNameBakster As String = .strSavePath + Sys.strAllTitle(.intArrayNo).Substring(0, 14)

            If Sys.strPersonalDir = vbNullString Then
                strFileNameBak = strFileNameBakster & "_" & 0 & "_" & mstrNextFileName & ".avi"
            Else
                strFileNameBak = StructAviPlayInfo(Sys.MkAvi.intArrayNo, mstrNextFileName).strFullPath_1st
            End If

            If System.IO.File.Exists(strFileNameBak) Then

                PrSubBrowserStop(EdgeBrowser)

                PrSubBrowserViewSelect(EdgeBrowser)

                PrSubSetPlayData(Sys, mstrNextFileName, PicGmpClose.Visible)

                If Sys.intCameraMode(Sys.MkAvi.intArrayNo) <> 0 Then

                    If Sys.strPersonalDir = vbNullString Then
                        strFileNameBak_Sub = strFileNameBakster & "_" & 1 & "_" & mstrNextFileName & ".avi"
                    Else
                        strFileNameBak_Sub = StructAviPlayInfo(Sys.MkAvi.intArrayNo, mstrNextFileName).strFullPath_2nd
                    End If

                    If strFileNameBak_Sub <> vbNullString Then
                        pGrp2.Stop()
                        pGrp2.Destroy()
                        CreateGraphFromFile_SubDsp(strFileNameBak_Sub, pNGrp2)
                    End If
                End If
                mstrFileName = mstrNextFileName
                intTotalTime = PrFncTotalTime(mstrNextFileName)
                If Sys.intEventState <> 0 Then
                    pGrp1.Stop()
                    pGrp1.Destroy()
                End If
                CreateGraphFromFile(strFileNameBak, pNGrp1)
                pNGrp1.Play()

                If Sys.intCameraMode(Sys.MkAvi.intArrayNo) <> 0 Then
                    If strFileNameBak_Sub <> vbNullString Then
                        pNGrp2.Play()
                    End If
                End If
                Btn_Play.ImageKey = DEF_IMG_PAUSE_ACT
                pGrp1.Stop()
                pGrp1.Destroy()

                If pGrp2 IsNot Nothing Then
                    pGrp2.Stop()
                    pGrp2.Destroy()
                End If

                If mintGraphState = 1 Then
                    mintGraphState = 2
                Else
                    mintGraphState = 1
                End If

            End If

            Timer_View.Enabled = True
            intTmEventCnt = 0
        End With
    End Sub

    ''' <summary>
    ''' Runs once per arming: it disables itself first and is re-armed only when the search-retry
    ''' dialog answers Yes, so each further attempt happens on a later tick. Every failure path that
    ''' closes the form calls PrSubSetControlForExit and sets intforcedTerm to 1 before Close.
    ''' </summary>
    Private Sub Timer_Status_Tick(sender As Object, e As EventArgs) Handles Timer_Status.Tick
        Dim strChkPath As String
        Dim strString() As String

        Timer_Status.Enabled = False

        PrSubBtnImageChange(False)
        Me.Refresh()

        ' While loading, the menu panel is moved fully past the left edge, and PicWait is centred
        ' horizontally and placed a third of the way down the form.
        Pnl_Menu.Left = 0 - Pnl_Menu.Width

        With PicWait
            .Left = Me.Width / 2 - .Width / 2
            .Top = Me.Height / 3
            .Visible = True
            .BringToFront()
        End With

        '■指定先捜査
        '   指定指定ドライブが優先
        '   ない場合、各種リムーバルドライブを捜査

        'リムーバル捜査
        If RadioButton6.Checked = False Then
            '指定先緑色表示
            With SBLbl_Status
                ' The drive search runs only when RadioButton6 is unchecked, and the label is
                ' painted before the possibly slow check.
                .Text = "SDカードドライブ検索中..."
                .ForeColor = Color.LimeGreen
                Me.Refresh()
            End With

            Dim intRet As Integer = 0

            ' A removable drive found by PrFncChkDrvTyp_Remv skips the folder loop and goes to the
            ' capacity check at RoadInfo. Otherwise the retry dialog decides: Yes re-arms the
            ' timer and leaves, Cancel jumps to RootCheck, and any other answer falls into the
            ' folder loop.
            If PrFncChkDrvTyp_Remv() = True Then
                GoTo RoadInfo
            Else
                intRet = PrFncSearSD_Retry()
                If intRet = MsgBoxResult.Yes Then
                    Timer_Status.Enabled = True
                    Exit Sub
                ElseIf intRet = MsgBoxResult.Cancel Then '再捜査キャンセル
                    GoTo RootCheck
                End If
            End If
        End If

        Do While True
            Me.Refresh()
            Dim strPath As String = Nothing
            'パス情報（ディレクトリ）入力

            strPath = Sys.strPersonalDir
            ' The folder prompt starts from the current Sys.strPersonalDir. A False return leaves
            ' the loop for RootCheck, which reuses a previously loaded root or closes the form.
            If PrFncfbdCtrl(strPath) = False Then Exit Do

            ' A trailing backslash is added so file and folder names can be appended directly,
            ' e.g. D:\data becomes D:\data\.
            If strPath.Substring(strPath.Length - 1) <> "\" Then
                strPath = strPath + "\"
            End If
            '■データ捜査処理


            '■起動フォルダ解析
            '   　存在なし　の場合、終了処理
            '   　指定フォルダ無い場合に限り、ドライブ捜査を行う
            '   　ドライブ捜査継続：　Y：PASSWORDファイルのみあり及び、有効なファイルなし
            '   　　　　　　　  　N：PASSWORDファイルのみあり／無し
            '
            '■指定先に有効なデータが無い場合
            '　→Windowsエクスプローラより捜査
            '　*Moload  *Move  *2分割  *FullMove
            '
            '■指定先とフォルダパスが異なった場合
            '   　再捜査

            If PuFncFileExist(strPath + "system.sys") = True Then
                '■SystemFileの存在
                '   　PROⅢデータ処理
                If (PuFncDirExist(strPath + "0") = False) Or (PuFncDirExist(strPath + "1") = False) Then
                    '■存在なし　→　終了処理
                    GoTo ForcedExit
                End If
                ' A folder with system.sys must also hold the 0 and 1 subfolders and a setup.dat
                ' that PrFncChkModel accepts; failing either check closes the form instead of
                ' prompting again.
                If PrFncChkModel(strPath + "setup.dat") = False Then
                    '      PROⅢではない
                    GoTo ForcedExit
                End If
                '0と1フォルダのみ有り
                '■都合のいいパスを設定する


                Sys.strRootDir = strPath
                ' Card layout: the root is kept and the personal directory cleared, which every
                ' later step reads as card mode. The capacity check is called here with 1, while
                ' the drive path at RoadInfo uses 0.
                Sys.strPersonalDir = vbNullString
                If PrFncCheckUseSize(1) = True Then
                    '容量値判定　OK
                    GoTo PRO3_Pass
                Else
                    '容量値判定　NG
                    PrSubSetControlForExit()
                    intforcedTerm = 1
                    Me.Close()
                    Exit Sub
                End If
            Else
                ' With Al and Ev subfolders, the folder becomes both root and personal directory
                ' and the card name is read from it. The code then goes straight to PRO4_Pass,
                ' skipping the model and capacity checks.
                If (PuFncDirExist(strPath + "Al") = True) And (PuFncDirExist(strPath + "Ev") = True) Then
                    'AL,EVフォルダのみのの場合
                    '■SystemFileの存在
                    '   　PROⅣWindowsVer
                    '■都合のいいパスを設定する


                    Sys.strRootDir = strPath
                    Sys.strPersonalDir = strPath
                    LblSDCard.Text = PrFncGetSDName(strPath)
                    Sys.strSdCardName = LblSDCard.Text
                    GoTo PRO4_Pass
                Else
                    ' Loose .avi files in the folder itself are used only when the assembly name
                    ' differs from the one string checked. The search then covers all subfolders,
                    ' and the sorted list goes to PrFncGetFileInfo; a False result shows the
                    ' message and prompts again.
                    If (My.Application.Info.AssemblyName <> "SmartDriveView2") And (Dir(strPath + "*.avi") <> vbNullString) Then
                        strString = System.IO.Directory.GetFiles(strPath, "*.avi", System.IO.SearchOption.AllDirectories)

                        System.Array.Sort(strString)

                        If PrFncGetFileInfo(strString) = False Then
                            MessageBox.Show("指定先に有効なデータはありません。" + vbCrLf +
                                           "指定先を確認してください。",
                                           "有効なデータが見つかりません",
                                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Continue Do
                        End If

                        Sys.strPersonalDir = strPath

                        PrSubSetMenuClear()

                        ' Data is loaded here with the index from PrFncGetAVIFile_Event, but with
                        ' 0 on the subfolder path below.
                        PrSubSetSysData_AVIFILE(PrFncGetAVIFile_Event())

                        GoTo PRO4_Pass
                    Else
                        ' With no top-level .avi, subfolders are searched only when the folder is
                        ' not a drive root. A root such as D:\ goes to the message and a new
                        ' prompt. Any exception from the recursive search, such as an unreadable
                        ' subfolder, also prompts again.
                        strChkPath = System.IO.Path.GetPathRoot(strPath)
                        If strChkPath <> strPath Then
                            Try
                                If System.IO.Directory.GetFiles(strPath, "*.avi", System.IO.SearchOption.AllDirectories).Length > 0 Then
                                    strString = System.IO.Directory.GetFiles(strPath, "*.avi", System.IO.SearchOption.AllDirectories)
                                    System.Array.Sort(strString)
                                    If PrFncGetFileInfo(strString) = False Then
                                        MessageBox.Show("指定先に有効なデータはありません。" + vbCrLf +
                                                    "指定先を確認してください。",
                                                    "有効なデータが見つかりません",
                                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        Continue Do
                                    End If
                                    Sys.strPersonalDir = strPath

                                    '指定先青色表示
                                    With SBLbl_Status
                                        .Text = "データ読み込み中"
                                        .ForeColor = Color.Blue
                                    End With

                                    PrSubSetMenuClear()
                                    PrSubSetSysData_AVIFILE(0)
                                    GoTo PRO4_Pass
                                Else
                                    MessageBox.Show("指定先に有効なデータはありません。" + vbCrLf +
                                                    "指定先を確認してください。",
                                                    "有効なデータが見つかりません",
                                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    Continue Do
                                End If
                            Catch ex As Exception
                                MessageBox.Show("指定先に有効なデータはありません。" + vbCrLf +
                                       "指定先を確認してください。",
                                       "有効なデータが見つかりません",
                                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Continue Do
                            End Try
                        End If
                    End If

                    MessageBox.Show("指定先に有効なデータはありません。" + vbCrLf +
                                "指定先を確認してください。",
                                "有効なデータが見つかりません",
                                 MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Continue Do

                End If

            End If



        Loop

' Reached when the search is cancelled or the prompt is closed. An earlier load's strRootDir is
' reused, going to PRO3_Pass when no personal directory is set and to PRO4_Pass otherwise; with no
' root, control falls through to ForcedExit.
RootCheck:
        If Sys.strRootDir IsNot Nothing Then

            PicWait.Visible = False

            If Sys.strPersonalDir = vbNullString Then
                GoTo PRO3_Pass

            Else
                PicWait.Visible = True

                GoTo PRO4_Pass
            End If

        End If

ForcedExit:
        '   　Sys.strRootDir = Nothing  　の場合、終了処理
        PrSubSetControlForExit()
        intforcedTerm = 1
        Me.Close()
        Exit Sub

        '読み込み解析開始

RoadInfo:

        ' Capacity check for the drive found by the search; on success control falls through into
        ' PRO3_Pass.
        If PrFncCheckUseSize(0) = True Then
            '容量値判定　OK
        Else
            '容量値判定　NG
            PrSubSetControlForExit()
            intforcedTerm = 1
            Me.Close()
            Exit Sub
        End If

PRO3_Pass:
        '容量値判定　以降、通常

        With SBLbl_Status
            .Text = "SDカード内データ照合中..."
            .ForeColor = Color.LimeGreen
        End With

        PicWait.Visible = True

        Me.Refresh()

        Threading.Thread.Sleep(500)                                     'これは早すぎる場合にCPU落とす

        '   モデル機種判定
        mintModel = PrFncGetModel(Sys.strRootDir + "setup.dat")
        ' The model value from PrFncGetModel decides what happens. 0 or less means setup.dat had
        ' nothing usable, and 1 and 2 are rejected with a message pointing to other software; each
        ' of these closes the form. Values of 3 and up continue, and 4 also lays out the record
        ' areas.
        If mintModel <= 0 Then
            MessageBox.Show("setup.datにデータがありません。" + vbCrLf + "確認してください。",
                                "有効なデータが見つかりません",
                                 MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            PrSubSetControlForExit()
            intforcedTerm = 1
            Me.Close()
            Exit Sub
        End If
        If mintModel = 2 Then
            MessageBox.Show("本ソフトには対応していないデータです。" + vbCrLf + "DC-DR1000用ソフトを使用してください。",
                                "有効なデータが見つかりません",
                                 MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            PrSubSetControlForExit()
            intforcedTerm = 1
            Me.Close()
            Exit Sub
        End If
        If (mintModel = 0) Or (mintModel = 1) Then
            MessageBox.Show("本ソフトには対応していないデータです。" + vbCrLf + "DC-DR350用ソフトを使用してください。",
                                "有効なデータが見つかりません",
                                 MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            PrSubSetControlForExit()
            intforcedTerm = 1
            Me.Close()
            Exit Sub
        End If
        '■ＰＲＯⅣの場合

        If mintModel = 4 Then

            ' The sub-model picks the record-info block size and the file-management entry count.
            ' 1 gives &H18200 (98816 bytes) and 4096 entries; any other positive value gives
            ' &HC0200 (786944) and 32768; 0 or less closes the form.
            mintPro4Model = PrFncGetPro4Model(Sys.strRootDir + "setup.dat")

            If mintPro4Model <= 0 Then

                MessageBox.Show("setup.datにデータがありません。" + vbCrLf + "確認してください。",
                                    "有効なデータが見つかりません",
                                     MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                PrSubSetControlForExit()
                intforcedTerm = 1
                Me.Close()
                Exit Sub
            End If

            If mintPro4Model = 1 Then

                intRecInfoGenSize = &H18200
                intRecFlMngDtCnt = 4096
            Else

                intRecInfoGenSize = &HC0200
                intRecFlMngDtCnt = 32768
            End If

            ' The write count and checksum sit 12 and 4 bytes before the end of the block, i.e.
            ' 98804 and 98812 for the smaller size.
            intRecInfoGenWrCntAdr = intRecInfoGenSize - 12                  'イベント書込み回数（2バイト）,
            intRecInfoGenChkSumAdr = intRecInfoGenSize - 4

            intRecInfoGenStart = 0                                          '->REC_INFO_GEN
            ' Areas are laid out back to back, each start being the previous start plus that
            ' area's fixed size, so changing one size moves every later start. For sub-model 1 the
            ' starts run 98816, 115200, 131584, 135168, 166912, 198656, 200704, 321024, 397312 and
            ' 487424.
            intRecInfoAllStart = intRecInfoGenStart + intRecInfoGenSize     '->REC_INFO_ALL
            intRecInfoParkStart = intRecInfoAllStart + 16384                   '->REC_INFO_PARK
            intSwEvInfoStart = intRecInfoParkStart + 16384                     '->EV_SWEV_INFO
            intShockEvInfoAllStart = intSwEvInfoStart + 3584                      '->EV_SHOCKEV_INFO_ALL
            intShockEvInfoParkStart = intShockEvInfoAllStart + 31744 '->EV_SHOCKEV_INFO_PARK
            intSpdOverEvInfoStart = intShockEvInfoParkStart + 31744 '->EV_SPDOVEREV_INFO
            intTravelLogStart = intSpdOverEvInfoStart + 2048                    '->TRIP_LOG
            intTravelEvLogStart = intTravelLogStart + 120320             '->TRIP_EVLOG
            intParkingLogStart = intTravelEvLogStart + 76288           '->PARK_LOG
            intParkingEvLogStart = intParkingLogStart + 90112        '->PARK_EVLOG

        End If
        ' The caption is reset before the model 3 suffix is added, so repeated loads do not stack
        ' suffixes.
        Me.Text = DEF_TITLE_VER_1000
        If mintModel = 3 Then
            Me.Text = Me.Text + "  ～ PROⅢMode"
        End If


        Dim intFileCnt As UInteger

        ' A False result ends the tick without closing the form; Timer_Status stays off, so
        ' nothing retries by itself.
        If PrFncCheckSystemFiles(intFileCnt) = False Then
            Exit Sub
        End If


PRO4_Pass:


        ' Folder-layout loads join here. Timer_View is held off while reading, intTmEventCnt
        ' restarts and intPlayLatest is set to -1.
        Timer_View.Enabled = False

        intTmEventCnt = 0


        Sys.intPlayLatest = -1

        '指定先緑色表示
        With SBLbl_Status
            .Text = "システムファイル読み込み中"
            .ForeColor = Color.LimeGreen
            PicWait.Refresh()

        End With

        intAllDataZero = 0

        ' The matching assembly name selects data set 2 and RadioButton3; any other name selects
        ' set 0 and RadioButton1. Card mode reads the system file, while folder mode loads the
        ' .avi data and sets intAllDataZero to 1 when no chapters were found.
        If My.Application.Info.AssemblyName = "SmartDriveView2" Then
            If RadioButton3.Checked = False Then
                RadioButton3.Checked = True

            End If
            intRadioBtn_Now = 2
            If Sys.strPersonalDir = vbNullString Then

                PuSubReadSystemFile(2)
            Else
                PrSubSetSysData_AVIFILE(2)
                If Sys.intCountChapter = 0 Then
                    'ファイルの中にデータ無し
                    intAllDataZero = 1

                End If
            End If
        Else
            If RadioButton1.Checked = False Then
                RadioButton1.Checked = True

            End If
            intRadioBtn_Now = 0
            If Sys.strPersonalDir = vbNullString Then

                PuSubReadSystemFile(0)
            Else
                PrSubSetSysData_AVIFILE(0)
                If Sys.intCountChapter = 0 Then
                    'ファイルの中にデータ無し
                    intAllDataZero = 1

                End If
            End If

        End If

        ' Waits at least 800 ms, painting PicWait and pumping messages every 80 ms so the window
        ' keeps responding.
        Dim cnt As Integer = My.Computer.Clock.TickCount


        Do While True
            If My.Computer.Clock.TickCount > cnt + 800 Then
                Exit Do
            End If
            Threading.Thread.Sleep(80)
            PicWait.Refresh()
            System.Windows.Forms.Application.DoEvents()
        Loop

        Timer_View.Enabled = True




        If Sys.strPersonalDir = vbNullString Then
            'ＳＤ指定
            'サムネイル作成及び、スリープコントロールのスレッドをスタートする

            mBGW_Status = 0         'ワーカースレッドステータス初期化
            ' Only card mode starts BgWorker1 and the wait below. That loop spins with DoEvents
            ' until mBGW_Status becomes 1, and this method never sets that value after resetting
            ' it to 0.
            mBGW_SubStatus = 0       'ワーカースレッドステータス初期化

            With BgWorker1
                ' BackgroundWorkerがキャンセルをサポートするように設定
                .WorkerSupportsCancellation = True
                '  進捗状況の報告をサポート
                .WorkerReportsProgress = True
                '  バックグラウンド処理の開始
                .RunWorkerAsync()
            End With

            SBLbl_Status.Text = "サムネイル作成中"

            Do While True

                'ステータスが１の時点でチェック終了
                If mBGW_Status = 1 Then
                    Exit Do
                End If
                PicWait.Refresh()
                System.Windows.Forms.Application.DoEvents()

            Loop


            ' thr01 is started when it is missing or has finished, and resumed through
            ' PrSubSetThreadSuspend(0) when intThr01Suspend is 1 or more; a thread that is alive
            ' and not suspended is left alone.
            If thr01 Is Nothing Then
                PrSubThreadStart()
            ElseIf Not thr01.IsAlive Then
                PrSubThreadStart()
            ElseIf intThr01Suspend >= 1 Then
                PrSubSetThreadSuspend(0)
            End If

        End If

        PicWait.Refresh()


        ' intAllDataZero 0 builds and shows the menu. 1 shows an empty menu panel with the export
        ' button hidden and the arrow labels cleared.
        If intAllDataZero = 0 Then


            Pnl_Menu.Left = 0
            With SBLbl_Status
                .Text = "データ読み込み中"
                .ForeColor = Color.Blue

            End With
            VScrBar.Visible = False
            ' The menu is disabled and hidden while PrSubDspMenu fills it, then re-enabled once
            ' the radio buttons are synced. In folder mode, except for the matching assembly name,
            ' the first entry's intID picks both the menu and the checked radio button, so
            ' StructAviPlayInfo(0, 0) must be filled.
            Pnl_Menu.Enabled = False
            Pnl_Menu.Visible = False
            intDsp_SortType = 0
            PrSubSetMenuClear()
            If Sys.strPersonalDir = vbNullString Then
                If My.Application.Info.AssemblyName = "SmartDriveView2" Then
                    If RadioButton3.Checked = False Then
                        RadioButton3.Checked = True

                    End If
                    PrSubDspMenu(2)
                Else

                    If RadioButton1.Checked = False Then
                        RadioButton1.Checked = True

                    End If
                    PrSubDspMenu(0)
                End If

            Else

                If My.Application.Info.AssemblyName = "SmartDriveView2" Then

                    PrSubDspMenu(2)
                Else

                    PrSubDspMenu(StructAviPlayInfo(0, 0).intID)

                End If
            End If
            PrSubSetDisplayMode(1)
            If Sys.strPersonalDir = vbNullString Then
                If My.Application.Info.AssemblyName = "SmartDriveView2" Then
                    If RadioButton3.Checked = False Then
                        RadioButton3.Checked = True

                    End If
                Else
                    If RadioButton1.Checked = False Then
                        RadioButton1.Checked = True

                    End If
                End If
            Else

                If My.Application.Info.AssemblyName = "SmartDriveView2" Then

                    RadioButs(2).Checked = True
                    intRadioBtn_Now = 2

                Else

                    RadioButs(StructAviPlayInfo(0, 0).intID).Checked = True
                    intRadioBtn_Now = StructAviPlayInfo(0, 0).intID

                End If
            End If
            Pnl_Menu.Enabled = True
            Btn_MkJpg.Visible = False


            With BtnMkData
                .ImageKey = DEF_IMG_CSVOUT_ACT
                ' The export button is hidden when ProductName matches the string or in folder
                ' mode; this check reads ProductName, while the others read AssemblyName.
                If My.Application.Info.ProductName = "SmartDriveView2" Then
                    .Visible = False
                Else
                    If Sys.strPersonalDir = vbNullString Then
                        .Visible = True
                    Else
                        .Visible = False
                    End If
                End If
            End With

            ToolTip1.SetToolTip(BtnMkData, "ログファイル（CSV）保存")

            With Btn_Setting
                .ImageKey = DEF_IMG_SETTING_ACT
                .Visible = True
            End With


            Panel_Control.Focus()
        Else
            PrSubSetDisplayMode(1)
            Pnl_Menu.Left = 0
            VScrBar.Visible = False
            Pnl_Menu.Visible = True
            PicWait.Visible = False
            BtnMkData.Visible = False
            Btn_Setting.Visible = True
            LblArrow1.Text = Nothing
            LblArrow2.Text = Nothing
        End If
        ' Every path that reaches the end leaves the status label on the stopped text in a neutral
        ' colour and sets intfrmMainStatus to vbEmpty, which is 0.
        With SBLbl_Status
            .ForeColor = Color.WhiteSmoke
            .Text = "停止中"
        End With
        PrSubPicOutInfo()
        intfrmMainStatus = vbEmpty
    End Sub

End Class
