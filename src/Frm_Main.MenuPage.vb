' Drives the main form's thumbnail menu. PrSubDspMenu fills six slots (two rows of three) from the
' entries in mdlAvi.Sys for the chosen category, and VScrBar_ValueChanged refills them row by row
' as the scroll bar moves, so PrSubDspMenu must run first to fill strAllTitle and size the bar.
' The checkboxes and the select-all button record which entries to export in
' mdlAvi.Sys.intCheckSave. The background worker dispatches on mBGW_Status; its AVI path builds
' each marked entry, copies the output folder and reports progress. Small helpers draw status text
' on PicGraph and open the configuration dialogs, and the filter checkboxes are mirrored into
' flags and then into arrNowCkbFlg.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Handles a click on any of the seven Ckbs boxes. The loop only confirms that the sender is
    ''' one of them; all seven boxes are then re-read, not just the clicked one, so every flag and
    ''' text colour matches its box after the click. Box 1 sets two flags, heigan and inemuri,
    ''' together.
    ''' </summary>
    Private Sub Ckbs_Click(sender As Object, e As EventArgs)

        Dim i As Integer

        For i = 0 To Ckbs.Length - 1
            If Ckbs(i).Equals(sender) Then

                If Ckbs(0).Checked Then
                    Ckbs(0).ForeColor = Color.Gold
                    ckb_tsukareFlg = True
                Else
                    Ckbs(0).ForeColor = Color.White
                    ckb_tsukareFlg = False
                End If

                If Ckbs(1).Checked Then
                    Ckbs(1).ForeColor = Color.Gold
                    ckb_heiganFlg = True
                    ckb_inemuriFlg = True
                Else
                    Ckbs(1).ForeColor = Color.White
                    ckb_heiganFlg = False
                    ckb_inemuriFlg = False
                End If

                If Ckbs(2).Checked Then
                    Ckbs(2).ForeColor = Color.Crimson
                    ckb_tabakoFlg = True
                Else
                    Ckbs(2).ForeColor = Color.White
                    ckb_tabakoFlg = False
                End If

                If Ckbs(3).Checked Then
                    Ckbs(3).ForeColor = Color.Crimson
                    ckb_denwaFlg = True
                Else
                    Ckbs(3).ForeColor = Color.White
                    ckb_denwaFlg = False
                End If

                If Ckbs(4).Checked Then
                    Ckbs(4).ForeColor = Color.Cyan
                    ckb_wakimiFlg = True
                Else
                    Ckbs(4).ForeColor = Color.White
                    ckb_wakimiFlg = False
                End If

                If Ckbs(5).Checked Then
                    Ckbs(5).ForeColor = Color.Magenta
                    ckb_tanchoFlg = True
                Else
                    Ckbs(5).ForeColor = Color.White
                    ckb_tanchoFlg = False
                End If

                If Ckbs(6).Checked Then
                    Ckbs(6).ForeColor = Color.SpringGreen
                    ckb_mikenFlg = True
                Else
                    Ckbs(6).ForeColor = Color.White
                    ckb_mikenFlg = False
                End If

                ' Focus goes back to the menu panel once the flags are synced.
                Pnl_Menu.Focus()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Copies the flags set by Ckbs_Click into arrNowCkbFlg. The slot order differs from the Ckbs
    ''' order: heigan and inemuri take slots 1 and 2, so wakimi lands in 4, tancho in 5, denwa in 6
    ''' and miken in 7, although denwa's box is Ckbs(3). Slots 1 and 2 are always equal because both
    ''' flags come from Ckbs(1).
    ''' </summary>
    Private Sub PrSubCkbsget()


        If ckb_tsukareFlg Then
            arrNowCkbFlg(0) = True
        Else
            arrNowCkbFlg(0) = False
        End If

        If ckb_heiganFlg Then
            arrNowCkbFlg(1) = True
        Else
            arrNowCkbFlg(1) = False
        End If

        If ckb_inemuriFlg Then
            arrNowCkbFlg(2) = True
        Else
            arrNowCkbFlg(2) = False
        End If

        If ckb_tabakoFlg Then
            arrNowCkbFlg(3) = True
        Else
            arrNowCkbFlg(3) = False
        End If

        If ckb_wakimiFlg Then
            arrNowCkbFlg(4) = True
        Else
            arrNowCkbFlg(4) = False
        End If

        If ckb_tanchoFlg Then
            arrNowCkbFlg(5) = True
        Else
            arrNowCkbFlg(5) = False
        End If

        If ckb_denwaFlg Then
            arrNowCkbFlg(6) = True
        Else
            arrNowCkbFlg(6) = False
        End If

        If ckb_mikenFlg Then
            arrNowCkbFlg(7) = True
        Else
            arrNowCkbFlg(7) = False
        End If

    End Sub

    ''' <summary>
    ''' Toggles every selection. The button caption doubles as its state: when it shows the
    ''' select-all text, tmpbln is True and everything is checked, otherwise everything is cleared.
    ''' The caption is flipped at the end, so the next click does the reverse.
    ''' </summary>
    Private Sub ckbALL_Click(sender As Object, e As EventArgs) Handles ckbALL.Click

        Dim i As Integer
        Dim tmpbln As Boolean = False
        If ckbALL.Text = "すべて選択する" Then
            tmpbln = True
        End If

        Dim inputCount As Integer = CheckBoxs.Length - 1
        For i = 0 To inputCount

            ' A slot whose date label is empty holds no entry, so its box is left alone.
            If Not Labels(i).Text = Nothing Then
                CheckBoxs(i).Checked = tmpbln
            End If
        Next

        ' intCheckSave is set for every chapter, not only the six on screen, so entries scrolled
        ' out of view are marked or cleared too; the AVI worker later builds exactly the entries
        ' marked 1.
        For i = 0 To mdlAvi.Sys.intCountChapter - 1
            If tmpbln Then
                mdlAvi.Sys.intCheckSave(i) = 1
            Else
                mdlAvi.Sys.intCheckSave(i) = 0
            End If
        Next i

        If tmpbln Then
            ckbALL.Text = "すべてクリアする"
            Btn_MkJpg.ImageKey = DEF_IMG_AVIOUT_ACT
            Me.ToolTip1.SetToolTip(Btn_MkJpg, "動画（AVI）保存")
        Else
            ckbALL.Text = "すべて選択する"
            Me.ToolTip1.SetToolTip(Btn_MkJpg, "静止画（JPEG）保存")
        End If

        ' The save button is shown only after select-all and hidden after clear-all.
        Btn_MkJpg.Visible = tmpbln

        Pnl_Menu.Focus()

    End Sub

    ''' <summary>
    ''' Draws the recorded-entry count on PicGraph. The count is the size of structFileNo's second
    ''' dimension, capped by intCountChapter: with UBound 9 and 8 chapters, 10 is cut to 8. Nothing
    ''' is drawn when the count is 0 or structFileNo is Nothing. Text drawn through CreateGraphics
    ''' is not retained, so a repaint of the picture box wipes it.
    ''' </summary>
    Private Sub PrSubPicOutInfo()

        Dim g As Graphics = Me.PicGraph.CreateGraphics()

        Dim fnt As New Font("MS UI Gothic", 15)

        Dim lngCount As Integer

        If Not mdlAvi.Sys.structFileNo Is Nothing Then

            If UBound(mdlAvi.Sys.structFileNo, 2) >= 0 Then
                lngCount = UBound(mdlAvi.Sys.structFileNo, 2) + 1
            Else
                lngCount = 0
            End If

            If mdlAvi.Sys.intCountChapter < lngCount Then
                lngCount = mdlAvi.Sys.intCountChapter
            End If

            If lngCount > 0 Then
                g.Clear(Color.Black)
                Me.PicGraph.Enabled = True
                g.DrawString("録画件数： " & lngCount.ToString & " 件",
                             fnt, SystemBrushes.Control, 20, 0)
            End If
            fnt.Dispose()
            g.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Shows the AVI build percentage passed in as pintVal. The box is cleared first, so each call
    ''' overwrites the previous percentage.
    ''' </summary>
    Private Sub PrSubPicOutMakeAvi_Info(ByVal pintVal As Integer)

        Dim g As Graphics = Me.PicGraph.CreateGraphics()

        Dim fnt As New Font("MS UI Gothic", 15)

        g.Clear(Color.Black)
        Me.PicGraph.Enabled = True
        g.DrawString("動画作成中： " & pintVal.ToString & " ％",
                     fnt, Brushes.Green, 20, 0)
        fnt.Dispose()
        g.Dispose()

    End Sub

    ''' <summary>
    ''' Replaces the progress text with the build-finished message, using the same drawing pattern
    ''' as the percentage display.
    ''' </summary>
    Private Sub PrSubPicOutMakeAvi_Comp()

        Dim g As Graphics = Me.PicGraph.CreateGraphics()

        Dim fnt As New Font("MS UI Gothic", 15)

        g.Clear(Color.Black)
        Me.PicGraph.Enabled = True
        g.DrawString("動画作成終了 ",
                     fnt, Brushes.Green, 20, 0)
        fnt.Dispose()
        g.Dispose()

    End Sub

    ''' <summary>
    ''' Builds the first page of the thumbnail menu for category pintType and resets the scroll bar.
    ''' Types 0, 1, 2, 3, 6 and 7 map to the Al, Sw, Ev, Sp, Pa and Pe folders; any other value
    ''' falls back to Al and is stored as 0 in intEventState.
    ''' </summary>
    Private Sub PrSubDspMenu(ByVal pintType As Integer)

        Dim strThumbnailImageDir As String = Nothing

        Dim intEvType As Integer = pintType

        ' The down arrow appears only when there are at least two entries (UBound above 0).
        If VB.UBound(mdlAvi.Sys.structFileNo, 2) > 0 Then
            Me.LblArrow1.Text = "▼"
            Me.LblArrow2.Text = Nothing
        End If

        Dim strRootDirProv As String = mdlAvi.Sys.strRootDir

        ' Thumbnail folders are used only when there is no personal directory; with one, image
        ' paths and SD names come from StructAviPlayInfo instead.
        If mdlAvi.Sys.strPersonalDir = Nothing Then

            Select Case intEvType
                Case 0
                    strThumbnailImageDir = mdlAvi.Sys.strTempDir & "ApTemp\Al\"
                Case 1
                    strThumbnailImageDir = mdlAvi.Sys.strTempDir & "ApTemp\Sw\"
                Case 2
                    strThumbnailImageDir = mdlAvi.Sys.strTempDir & "ApTemp\Ev\"
                Case 3
                    strThumbnailImageDir = mdlAvi.Sys.strTempDir & "ApTemp\Sp\"
                Case 6
                    strThumbnailImageDir = mdlAvi.Sys.strTempDir & "ApTemp\Pa\"
                Case 7
                    strThumbnailImageDir = mdlAvi.Sys.strTempDir & "ApTemp\Pe\"
                Case Else
                    strThumbnailImageDir = mdlAvi.Sys.strTempDir & "ApTemp\Al\"
                    intEvType = 0
            End Select
        End If

        mdlAvi.Sys.intEventState = intEvType

        'カテゴリ名（SW,全検知など）の表示位置
        Me.Labels(0).Left = 30
        Me.Labels(1).Left = 244
        Me.Labels(2).Left = 458

        ' Left is reset on every call, so the 20-pixel shift added below for checkboxes never
        ' accumulates across calls.
        Me.Labels(3).Left = 30
        Me.Labels(4).Left = 244
        Me.Labels(5).Left = 458

        Dim strImgFile As String

        Dim intOut As Integer = 0
        Dim i As Integer

        ' Walks the entries from the highest index down, so the last entry fills slot 0. Titles
        ' are copied for every entry, but only the first six visited fill slots; intOut then steps
        ' once from 6 to 7, and after that neither branch runs. Example: with UBound 9, indices 9
        ' to 4 fill slots 0 to 5.
        For i = UBound(mdlAvi.Sys.structFileNo, 2) To 0 Step -1

            ' Forces the wait picture to repaint on each pass of the loop.
            PicWait.Refresh()

            If mdlAvi.Sys.strPersonalDir = Nothing Then
                Select Case intEvType
                    Case 0
                        mdlAvi.Sys.strAllTitle(i) = strAllTitle_Al(i)
                    Case 1
                        mdlAvi.Sys.strAllTitle(i) = strAllTitle_SW(i)
                    Case 2
                        mdlAvi.Sys.strAllTitle(i) = strAllTitle_Ev(i)
                    Case 3
                        mdlAvi.Sys.strAllTitle(i) = strAllTitle_Sp(i)
                    Case 6
                        mdlAvi.Sys.strAllTitle(i) = strAllTitle_Pa(i)
                    Case 7
                        mdlAvi.Sys.strAllTitle(i) = strAllTitle_Pe(i)
                End Select
            End If

            If 5 >= intOut Then

                If mdlAvi.Sys.strPersonalDir = Nothing Then

                    strImgFile = strThumbnailImageDir & mdlAvi.Sys.strAllTitle(i) & ".jpg"

                    ' A missing thumbnail is replaced by the NowLoading image, so FromFile below
                    ' has a file to open in this branch.
                    If Not IO.File.Exists(strImgFile) Then
                        strImgFile = mdlAvi.Sys.strTempDir & "ApTemp\NowLoading.jpg"
                    End If
                    Sdn_Labels(intOut).Text = Nothing
                Else
                    strImgFile = StructAviPlayInfo(i, 0).strFullPath_jpg
                    Sdn_Labels(intOut).Text = StructAviPlayInfo(i, 0).strSDName
                End If
                Labels(intOut).BackColor = Color.Black
                Labels(intOut).ForeColor = SystemColors.Control

                CheckBoxs(intOut).Visible = False

                ' The Max G and speed labels are filled only for types other than 0 and 6, the
                ' same test VScrBar_ValueChanged makes through RadioButs(0) and RadioButs(6).
                If Not (intEvType = 0 Or intEvType = 6) Then

                    G_Labels(intOut).ForeColor = SystemColors.Control
                    G_Labels(intOut).Text = "Max: " & mdlAvi.Sys.dblEventGMax(i).ToString("#0.00") & " G "

                    S_Labels(intOut).ForeColor = SystemColors.Control
                    S_Labels(intOut).Text = "Max: " & mdlAvi.Sys.intEventSMax(i).ToString() & " Km/h "

                    'グラフアイコン表示のフラグ設定
                    If Me.RadioButs(2).Checked Then
                        ' The graph icon is shown for entries whose intEventMode is 3; this method
                        ' only ever sets it visible and never hides it.
                        If Not (intEvType = 0) Then
                            If mdlAvi.Sys.intEventMode(i) = 3 Then
                                V_PictBoxs(intOut).Visible = True
                            End If
                        End If
                    End If

                    'イベントセーブ一覧登録　SD専用機
                    If My.Application.Info.AssemblyName = "GalsaTorView2" Then
                        ' Under the tested assembly name and with no personal directory, the date
                        ' label moves right by 20 to make room for the checkbox, whose state is
                        ' restored from intCheckSave.
                        If mdlAvi.Sys.strPersonalDir = Nothing Then
                            Labels(intOut).Left = Labels(intOut).Left + 20
                            If mdlAvi.Sys.intCheckSave(i) = 1 Then
                                CheckBoxs(intOut).Checked = True
                            Else
                                CheckBoxs(intOut).Checked = False
                            End If
                            CheckBoxs(intOut).Visible = True
                        End If
                    End If

                End If

                ' PrFncGetDate turns the entry title into the label text; the image is then loaded
                ' into the slot by its full path.
                Labels(intOut).Text = PrFncGetDate(mdlAvi.Sys.strAllTitle(i))
                With PictBoxs(intOut)
                    .Image = System.Drawing.Image.FromFile(IO.Path.GetFullPath(strImgFile))
                    .SizeMode = PictureBoxSizeMode.StretchImage
                End With
                intOut = intOut + 1
            ElseIf intOut = 6 Then
                intOut = intOut + 1
            End If
            strImgFile = Nothing

        Next i

        PicWait.Visible = False
        Pnl_Menu.Visible = True

        'SD専用機
        If Not (intEvType = 0) And My.Application.Info.AssemblyName = "GalsaTorView2" Then
            ' Select-all is offered only when slot 0 received a checkbox. Its caption is reset to
            ' the select-all text, so the first ckbALL_Click checks everything.
            If CheckBoxs(0).Visible Then
                ckbALL.Visible = True
                ckbALL.Text = "すべて選択する"
            End If
        Else
            ckbALL.Visible = False
        End If

        ' Map view settings go back to zoom 16, no tilt and road map each time the menu is
        ' rebuilt.
        intGmapZoom = 16
        intGmapTilt = 0
        GmapTypeID = GMapType.RoadMap

        ' Six or fewer entries fit on one page, so the scroll bar is hidden. Otherwise Maximum is
        ' rounded up so the entry count becomes a multiple of three: UBound 9 (10 entries) gives
        ' 10 Mod 3 = 1 and Maximum 9 + 2 = 11, while UBound 8 (9 entries) gives Maximum 8. With
        ' LargeChange 3, the user can reach at most Maximum minus 2.
        If UBound(mdlAvi.Sys.structFileNo, 2) < 6 Then
            Me.VScrBar.Visible = False
            Me.VScrBar.Value = 0
            mdlAvi.Sys.intScrollVal = 0
        Else
            Me.VScrBar.LargeChange = 3
            If (UBound(mdlAvi.Sys.structFileNo, 2) + 1) Mod 3 = 0 Then
                Me.VScrBar.Maximum = UBound(mdlAvi.Sys.structFileNo, 2)
            Else
                Me.VScrBar.Maximum = UBound(mdlAvi.Sys.structFileNo, 2) + (3 - (UBound(mdlAvi.Sys.structFileNo, 2) + 1) Mod 3)
            End If
            Me.VScrBar.Value = 0
            Me.VScrBar.Visible = True
            Me.VScrBar.BringToFront()
            mdlAvi.Sys.intScrollVal = 0
        End If
    End Sub

    ''' <summary>
    ''' Shows the configuration dialog chosen first by assembly name and then by mintModel.
    ''' intDspAbort is cleared beforehand, so a nonzero value after the dialog closes was set while
    ''' it was open. The default form instance is disposed after closing, so My.Forms creates a
    ''' fresh one next time.
    ''' </summary>
    Private Sub PrSubSet_SDConfig()

        mdlAvi.intDspAbort = 0

        If My.Application.Info.AssemblyName = "GalsaTorView2" Then
            My.Forms.FrmConfig_v.ShowDialog()
            My.Forms.FrmConfig_v.Dispose()
        Else

            If mdlAvi.mintModel = 4 Then
                My.Forms.FrmConfig_Pr4.ShowDialog()
                My.Forms.FrmConfig_Pr4.Dispose()
            Else
                My.Forms.FrmConfig.ShowDialog()
                My.Forms.FrmConfig.Dispose()
            End If
        End If

        ' On zero, selects the default category radio button (Ev under the tested assembly name,
        ' Al otherwise). On nonzero, stops the view timer and tears down the menu and graph
        ' controls.
        If mdlAvi.intDspAbort = 0 Then

            If My.Application.Info.AssemblyName = "GalsaTorView2" Then
                Me.RadioButton3.Select() 'Ev
            Else
                Me.RadioButton1.Select() 'Al
            End If
        Else
            Me.Timer_View.Enabled = False

            Call PrSubSetControlForExit()

            Me.BtnMkData.Visible = False
            Call PrSubSetMenuClear()

            Me.PicGraph.Visible = False
            Me.PicGraphIcon.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' Shows the PC output settings dialog with intLoadStatus set to 1 beforehand, then disposes
    ''' the default instance.
    ''' </summary>
    Private Sub PrSubSet_AviOutConfig()

        My.Forms.FrmConfig_PC.intLoadStatus = 1
        My.Forms.FrmConfig_PC.ShowDialog()
        My.Forms.FrmConfig_PC.Dispose()

    End Sub

    ''' <summary>
    ''' Redraws the six slots only when the scroll value is a multiple of 3, the start of a row; any
    ''' other value is ignored. The accepted value is kept in intScrollVal.
    ''' </summary>
    Private Sub VScrBar_ValueChanged(sender As Object, e As EventArgs) Handles VScrBar.ValueChanged

        If Not (Me.VScrBar.Value Mod 3 = 0) Then
            Exit Sub
        End If

        ' A value past the last index is clamped back to it (or to 0 when the list is empty).
        ' Setting Value raises this handler again, and it redraws only if the clamped value is
        ' itself a multiple of 3.
        If Me.VScrBar.Value > UBound(mdlAvi.Sys.structFileNo, 2) Then

            If UBound(mdlAvi.Sys.structFileNo, 2) < 0 Then
                Me.VScrBar.Value = 0
            Else
                Me.VScrBar.Value = UBound(mdlAvi.Sys.structFileNo, 2)
            End If
            Exit Sub
        End If
        mdlAvi.Sys.intScrollVal = Me.VScrBar.Value

        Dim i As Integer
        Dim intListNumber As Integer
        Dim j As Integer = 0
        ' intListNumber is the entry shown in slot 0. Newest first counts down from the end:
        ' UBound 9 and Value 3 give 6, then 5, 4, 3, 2, 1. Oldest first counts up from Value.
        ' Detection order reads SortArrayNo at position Value, and j tracks that position.
        If Me.intDsp_SortType = 0 Then              '新しい順で閲覧

            intListNumber = UBound(mdlAvi.Sys.structFileNo, 2) - Me.VScrBar.Value

        ElseIf Me.intDsp_SortType = 1 Then          '古い順で閲覧

            intListNumber = Me.VScrBar.Value

        Else                                        '検知順で閲覧
            intListNumber = CInt(SortArrayNo(Me.VScrBar.Value))
            j = Me.VScrBar.Value
        End If
        Dim strImgFile As String

        For i = 0 To 5
            ' A negative number means the list has run out, so the slot is cleared.
            If intListNumber < 0 Then
                'イベント無し
                PrSubSetThumbnailClear(i)
            Else

                strImgFile = Nothing


                'データ保存先の決定 
                If mdlAvi.Sys.strPersonalDir = Nothing Then
                    ' If no category button is checked, strImgFile stays Nothing, File.Exists
                    ' returns False, and the NowLoading image is used.
                    If Me.RadioButs(0).Checked Then
                        strImgFile = mdlAvi.Sys.strTempDir & "ApTemp\Al\" & mdlAvi.Sys.strAllTitle(intListNumber) & ".jpg"
                    End If
                    If Me.RadioButs(1).Checked Then
                        strImgFile = mdlAvi.Sys.strTempDir & "ApTemp\Sw\" & mdlAvi.Sys.strAllTitle(intListNumber) & ".jpg"
                    End If
                    If Me.RadioButs(2).Checked Then
                        strImgFile = mdlAvi.Sys.strTempDir & "ApTemp\Ev\" & mdlAvi.Sys.strAllTitle(intListNumber) & ".jpg"
                    End If
                    If Me.RadioButs(3).Checked Then
                        strImgFile = mdlAvi.Sys.strTempDir & "ApTemp\Sp\" & mdlAvi.Sys.strAllTitle(intListNumber) & ".jpg"
                    End If
                    If Me.RadioButs(6).Checked Then
                        strImgFile = mdlAvi.Sys.strTempDir & "ApTemp\Pa\" & mdlAvi.Sys.strAllTitle(intListNumber) & ".jpg"
                    End If
                    If Me.RadioButs(7).Checked Then
                        strImgFile = mdlAvi.Sys.strTempDir & "ApTemp\Pe\" & mdlAvi.Sys.strAllTitle(intListNumber) & ".jpg"
                    End If

                    If Not IO.File.Exists(strImgFile) Then
                        strImgFile = mdlAvi.Sys.strTempDir & "ApTemp\NowLoading.jpg"
                    End If
                Else
                    strImgFile = StructAviPlayInfo(intListNumber, 0).strFullPath_jpg
                End If

                ' The entry equal to intPlayLatest gets a blue date label.
                If Not intListNumber = mdlAvi.Sys.intPlayLatest Then
                    Labels(i).BackColor = Color.Black
                Else
                    Labels(i).BackColor = Color.Blue
                End If

                Labels(i).ForeColor = SystemColors.Control

                If Not Me.RadioButs(0).Checked And Not Me.RadioButs(6).Checked Then

                    G_Labels(i).ForeColor = SystemColors.Control
                    G_Labels(i).Text = "Max: " & mdlAvi.Sys.dblEventGMax(intListNumber).ToString("#0.00") & " G "

                    S_Labels(i).ForeColor = SystemColors.Control
                    S_Labels(i).Text = "Max: " & mdlAvi.Sys.intEventSMax(intListNumber).ToString() & " Km/h "

                    'グラフアイコン表示のフラグ設定
                    If Me.RadioButs(2).Checked Then
                        ' The icon is set both ways here, so a reused slot does not keep the icon
                        ' of the entry it showed before scrolling.
                        If mdlAvi.Sys.intEventMode(intListNumber) = 3 Then
                            V_PictBoxs(i).Visible = True
                        Else
                            V_PictBoxs(i).Visible = False
                        End If
                    End If


                    'イベントセーブ一覧登録　SD専用機
                    If My.Application.Info.AssemblyName = "GalsaTorView2" Then
                        If mdlAvi.Sys.strPersonalDir = Nothing Then
                            If mdlAvi.Sys.intCheckSave(intListNumber) = 1 Then
                                CheckBoxs(i).Checked = True
                            Else
                                CheckBoxs(i).Checked = False
                            End If
                            CheckBoxs(i).Visible = True
                        End If

                    End If

                End If

                Labels(i).Text = PrFncGetDate(mdlAvi.Sys.strAllTitle(intListNumber))

                'データ保存先の決定 
                Sdn_Labels(i).Text = Nothing
                If Not mdlAvi.Sys.strPersonalDir = Nothing Then
                    Sdn_Labels(i).Text = StructAviPlayInfo(intListNumber, 0).strSDName
                End If

                With PictBoxs(i)
                    ' The previous image is disposed before the next one loads, because
                    ' Image.FromFile keeps its file locked until the image is disposed.
                    If Not .Image Is Nothing Then
                        .Image.Dispose()
                    End If

                    .Image = System.Drawing.Image.FromFile(IO.Path.GetFullPath(strImgFile))
                    .SizeMode = PictureBoxSizeMode.StretchImage
                End With

                If Me.intDsp_SortType = 0 Then              '新しい順で閲覧

                    intListNumber = intListNumber - 1

                ElseIf Me.intDsp_SortType = 1 Then          '古い順で閲覧

                    ' Oldest first stops after UBound; newest first reaches -1 on its own after
                    ' index 0.
                    If intListNumber < UBound(mdlAvi.Sys.structFileNo, 2) Then
                        intListNumber = intListNumber + 1
                    Else
                        intListNumber = -1
                    End If

                Else                                        '検知順で閲覧

                    ' Detection order advances j through SortArrayNo and ends with -1 after its
                    ' last position.
                    If j < UBound(mdlAvi.Sys.structFileNo, 2) Then
                        j = j + 1
                        intListNumber = CInt(SortArrayNo(j))
                    Else
                        intListNumber = -1
                    End If

                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and dispatches on mBGW_Status: 0 runs the menu work, 1 runs the
    ''' AVI work, and any other value runs the AVI build.
    ''' </summary>
    Private Sub BgWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BgWorker1.DoWork

        Dim bgWorker As BackgroundWorker = CType(sender, BackgroundWorker)

        If mdlAvi.mBGW_Status = 0 Then
            Call PrSubBGW_DoWork_Menu(bgWorker, e)

        ElseIf mdlAvi.mBGW_Status = 1 Then
            Call PrSubBGW_DoWork_Avi(bgWorker, e)

        Else
            Call PrSubBGW_DoWork_Make_Avi(bgWorker, e)

        End If

    End Sub

    ''' <summary>
    ''' Builds an AVI for each entry marked 1 in intCheckSave and copies each result folder under
    ''' mBGW_Data_Path. The category prefix and folder number come from the checked radio button and
    ''' default to Al and 0. Each flag is cleared as its entry is processed, and the state shared
    ''' with mdlAvi is reset both before and after each build.
    ''' </summary>
    Private Sub PrSubBGW_DoWork_Make_Avi(ByVal pWorker As BackgroundWorker, ByVal e As DoWorkEventArgs)

        Dim StrCopy_Type As String = "Al"
        Dim strCopy_Src As String
        Dim strCopy_Des As String
        Dim strErr_AVI_name As String
        Dim arrAVI_File() As String
        Dim New_AVI_FileName As String
        Dim i As Integer

        Dim intTycokuTotalNo As Integer
        Dim intZikkouNo As Integer

        Dim intAvi_FileCnt As Integer
        Dim intResultNo As Integer
        Dim intCt As Integer
        Dim intCheckNo As Integer

        Dim intDirNo As Integer = 0
        If RadioButton2.Checked Then
            StrCopy_Type = "Sw"
            intDirNo = 1
        ElseIf RadioButton3.Checked Then
            StrCopy_Type = "Ev"
            intDirNo = 2
        ElseIf RadioButton4.Checked Then
            StrCopy_Type = "Sp"
            intDirNo = 3
        ElseIf RadioButton7.Checked Then
            StrCopy_Type = "Pa"
            intDirNo = 6
        ElseIf RadioButton8.Checked Then
            StrCopy_Type = "Pe"
            intDirNo = 7
        End If


        ' Counts the marked entries first, so the progress ratio below has its total.
        intTycokuTotalNo = 0
        intZikkouNo = 0
        For i = 0 To mdlAvi.Sys.intCheckSave.Length - 1
            If mdlAvi.Sys.intCheckSave(i) = 1 Then
                intTycokuTotalNo = intTycokuTotalNo + 1
            End If
        Next i

        For intCheckNo = 0 To mdlAvi.Sys.intCheckSave.Length - 1
            If mdlAvi.Sys.intCheckSave(intCheckNo) = 1 Then


                ' intArrayNo tells the mdlAvi build routines which entry to work on.
                mdlAvi.Sys.MkAvi.intArrayNo = intCheckNo
                'チェックを解除
                mdlAvi.Sys.intCheckSave(intCheckNo) = 0

                'エラーの為に追加
                mdlAvi.Sys.intErrorNo = 0
                ReDim mdlAvi.DbDurat(0)
                mdlAvi.DbDurat(0) = 0
                intTotalTime = 0
                gblnWLine = False

                'チャプター選択時に静止画が無い場合の処理

                With mdlAvi.Sys.MkAvi
                    ' A missing thumbnail is generated from the entry's .dat file first.
                    ' PrSubMakeDspData_OneTime2 then runs on the UI thread through Invoke, which
                    ' waits for it to finish, because this method runs on the worker thread.
                    If Not PrFncChkExistThumbnail(intDirNo, mdlAvi.Sys.strAllTitle(.intArrayNo)) Then
                        If intDirNo = 0 Or intDirNo = 6 Then
                            ' The folder is the position divided by 100 and truncated by
                            ' Int. The file name is the position Mod 100. Types 0 and 6 use
                            ' intStart, the others use intEvent.
                            PrVarDatfilepath = mdlAvi.Sys.strRootDir _
                                & Int(mdlAvi.Sys.structFileNo(0, .intArrayNo).intStart / 100) _
                                & "\" _
                                & Int(mdlAvi.Sys.structFileNo(0, .intArrayNo).intStart Mod 100) & ".dat"
                        Else
                            ' Example: intEvent 1234 gives folder Int(12.34) = 12 and file 34.dat,
                            ' so the path ends in 12\34.dat under strRootDir.
                            PrVarDatfilepath = mdlAvi.Sys.strRootDir _
                                & Int(mdlAvi.Sys.structFileNo(0, .intArrayNo).intEvent / 100) _
                                & "\" _
                                & Int(mdlAvi.Sys.structFileNo(0, .intArrayNo).intEvent Mod 100) & ".dat"
                        End If
                        If intDirNo = 0 Or intDirNo = 6 Then
                            mdlAvi.PuFncThumbnail_MkAvi_Ov(PrVarDatfilepath, mdlAvi.Sys.structFileNo(0, .intArrayNo).intStart, intDirNo, .intArrayNo, mdlAvi.Sys.strAllTitle(.intArrayNo))
                        Else
                            mdlAvi.PuFncThumbnail_MkAvi_Ov(PrVarDatfilepath, mdlAvi.Sys.structFileNo(0, .intArrayNo).intEvent, intDirNo, .intArrayNo, mdlAvi.Sys.strAllTitle(.intArrayNo))
                        End If
                        Invoke(New SetDelegate2(AddressOf PrSubMakeDspData_OneTime2), intDirNo, mdlAvi.Sys.strAllTitle(.intArrayNo))
                    End If
                End With


                ' Initialises and then builds the AVI for the entry. intErrorNo was reset to 0
                ' above, so a value of 1 afterwards comes from this build.
                mdlAvi.PuSubMkAvi_ini(mdlAvi.Sys.MkAvi.intArrayNo, 0)
                mdlAvi.PuSubMkAvi(mdlAvi.Sys.MkAvi.intArrayNo, 0)
                ReDim mdlAvi.JpgComm(0)
                mdlAvi.Sys.intCheckSave(intCheckNo) = 0

                If mdlAvi.Sys.intErrorNo = 1 Then

                    ' CancelAsync only sets CancellationPending. The loop reads it below, so a
                    ' failed build is not copied and later entries are not built.
                    pWorker.CancelAsync()
                End If

                'エラーの為に追加
                mdlAvi.Sys.intErrorNo = 0
                ReDim mdlAvi.DbDurat(0)
                mdlAvi.DbDurat(0) = 0
                intTotalTime = 0
                gblnWLine = False
                If pWorker.CancellationPending Then Exit For

                strCopy_Src = (mdlAvi.Sys.MkAvi.strSavePath)

                ' The destination is the prefix plus the first 14 characters of the title, so the
                ' title must be at least 14 characters long or Substring throws. If that folder
                ' already exists, (1), (2) and so on are appended until a free name is found, for
                ' example Ev plus the 14 characters plus (1).
                strCopy_Des = (mdlAvi.mBGW_Data_Path & StrCopy_Type & mdlAvi.Sys.strAllTitle(mdlAvi.Sys.MkAvi.intArrayNo).Substring(0, 14))

                If Dir(strCopy_Des, vbDirectory) <> Nothing Then

                    intCt = 0
                    Do

                        intCt = intCt + 1
                        strCopy_Des = (mdlAvi.mBGW_Data_Path & StrCopy_Type & mdlAvi.Sys.strAllTitle(mdlAvi.Sys.MkAvi.intArrayNo).Substring(0, 14) & "(" & intCt.ToString() & ")")

                    Loop While Dir(strCopy_Des, vbDirectory) <> Nothing


                End If

                ' The whole build folder is copied, and then every file ending in .0 anywhere in
                ' the copy is renamed to .avi.
                My.Computer.FileSystem.CopyDirectory(strCopy_Src, strCopy_Des, FileIO.UIOption.OnlyErrorDialogs, FileIO.UICancelOption.DoNothing)

                arrAVI_File = System.IO.Directory.GetFiles(strCopy_Des, "*.0", System.IO.SearchOption.AllDirectories)

                For intAvi_FileCnt = 0 To arrAVI_File.Length - 1
                    strErr_AVI_name = arrAVI_File(intAvi_FileCnt)
                    New_AVI_FileName = System.IO.Path.ChangeExtension(strErr_AVI_name, "avi")
                    System.IO.File.Move(strErr_AVI_name, New_AVI_FileName)
                Next

                intZikkouNo = intZikkouNo + 1

            End If

            ' Runs for every index, whether marked or not. Example: 2 of 4 built gives 0.5 times
            ' 90 plus 10, which is 55. intResultNo spreads 90 over all indices: with 10 entries,
            ' index 4 reports 9 times 5, which is 45. Option Strict Off lets the Double result be
            ' stored in an Integer.
            intMakeAvi_Ratio = CInt((intZikkouNo / intTycokuTotalNo) * 90) + 10
            intResultNo = (90 / mdlAvi.Sys.intCheckSave.Length) * (intCheckNo + 1)
            pWorker.ReportProgress(intResultNo)
        Next

        ' A final report of 90 is sent after the loop, including when it exits early on
        ' cancellation.
        pWorker.ReportProgress(90)

    End Sub

    ''' <summary>
    ''' Returns whether the thumbnail for pstrFileName exists in its category folder. It uses the
    ''' same type-to-folder map as PrSubDspMenu, with unknown types falling back to Al. Dir returns
    ''' the matching file's name when the file exists.
    ''' </summary>
    Private Function PrFncChkExistThumbnail(ByVal pintType As Integer, ByVal pstrFileName As String) As Boolean

        Dim strThumbnailImageDir As String

        Select Case pintType
            Case 0
                strThumbnailImageDir = mdlAvi.Sys.strTempDir & "ApTemp\Al\"
            Case 1
                strThumbnailImageDir = mdlAvi.Sys.strTempDir & "ApTemp\Sw\"
            Case 2
                strThumbnailImageDir = mdlAvi.Sys.strTempDir & "ApTemp\Ev\"
            Case 3
                strThumbnailImageDir = mdlAvi.Sys.strTempDir & "ApTemp\Sp\"
            Case 6
                strThumbnailImageDir = mdlAvi.Sys.strTempDir & "ApTemp\Pa\"
            Case 7
                strThumbnailImageDir = mdlAvi.Sys.strTempDir & "ApTemp\Pe\"
            Case Else
                strThumbnailImageDir = mdlAvi.Sys.strTempDir & "ApTemp\Al\"
        End Select

        If Dir(strThumbnailImageDir & pstrFileName & ".jpg") <> Nothing Then
            PrFncChkExistThumbnail = True
        Else
            PrFncChkExistThumbnail = False
        End If

    End Function

End Class
