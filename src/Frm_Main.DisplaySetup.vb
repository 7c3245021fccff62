' Draws the timeline markers on the graph, sets up the form's control arrays and tooltips, and
' switches panels, buttons and labels between the list view and playback view. It also exports
' data: a JPEG taken from the current video frame or from the screen area under the form, and the
' travel log pulled from the system file. The four PrSubWrLine_Event painters are called from a
' Paint handler with an x position and an event kind. They draw nothing unless gintGrStep is
' non-zero, and several branches also depend on mintModel. PrSubSetCtrls must run before
' PrSubSetMenuClear or PrSubSetThumbnailClear, because both index the arrays it builds.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices.ComTypes
Imports System.Security.Permissions

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws one event marker at x = pintDrawCnt on the graph. The glyph goes just under the bottom
    ''' end of a dotted vertical line that runs from y 0 to 100. The glyph sits 5 px to the left of
    ''' x so that it roughly centres on the line. The pen takes the same colour as the glyph through
    ''' its Brush property.
    ''' </summary>
    Private Sub PrSubWrLine_Event(ByVal pintKind As Integer, ByVal pintDrawCnt As Single, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim fnt As New Font("MS UI Gothic", 8)
        Dim fntD As New System.Drawing.Font("MS UI Gothic", 10)
        Dim pen_Read As Pen = New Pen(Color.White, 1)

        ' While gintGrStep is 0 nothing is drawn, but the font and pen objects are still created
        ' and disposed.
        If gintGrStep <> 0 Then
            Select Case pintKind
                Case 0
                    pen_Read.Brush = Brushes.LawnGreen
                    ' The star and the diamond (case 3) are drawn at y 99 instead of 100, which
                    ' shifts them up by one pixel.
                    e.Graphics.DrawString("★", fnt, Brushes.LawnGreen, pintDrawCnt - 5, 100 - 1)

                Case 1
                    pen_Read.Brush = Brushes.OrangeRed
                    e.Graphics.DrawString("Ｇ", fnt, Brushes.OrangeRed, pintDrawCnt - 5, 100)
                Case 2
                    pen_Read.Brush = Brushes.OrangeRed
                    e.Graphics.DrawString("Ｓ", fnt, Brushes.OrangeRed, pintDrawCnt - 5, 100)
                Case 3
                    pen_Read.Brush = Brushes.OrangeRed
                    e.Graphics.DrawString("◆", fnt, Brushes.OrangeRed, pintDrawCnt - 5, 100 - 1)

                Case 4
                    pen_Read.Brush = Brushes.Pink
                    e.Graphics.DrawString("＃", fnt, Brushes.Pink, pintDrawCnt - 5, 100)
                Case 5
                    pen_Read.Brush = Brushes.Pink
                    e.Graphics.DrawString("Ｔ", fnt, Brushes.Pink, pintDrawCnt - 5, 100)
                Case 6
                    pen_Read.Brush = Brushes.Pink
                    e.Graphics.DrawString("▲", fnt, Brushes.Pink, pintDrawCnt - 5, 100)
                Case 7
                    pen_Read.Brush = Brushes.Pink
                    e.Graphics.DrawString("▼", fnt, Brushes.Pink, pintDrawCnt - 5, 100)

                Case Else
                    ' Kind 8 gets its own "Ｅ" glyph only when mintModel is 4. Under any other
                    ' model, kind 8 and every other unlisted kind get the orange square.
                    If mintModel = 4 And pintKind = 8 Then
                        pen_Read.Brush = Brushes.Pink
                        e.Graphics.DrawString("Ｅ", fnt, Brushes.Pink, pintDrawCnt - 5, 100)
                    Else
                        pen_Read.Brush = Brushes.Orange
                        e.Graphics.DrawString("■", fnt, Brushes.Orange, pintDrawCnt - 5, 100)
                    End If
            End Select

            ' The line is dotted so that the waveform drawn behind it stays visible.
            pen_Read.DashStyle = Drawing2D.DashStyle.Dot
            e.Graphics.DrawLine(pen_Read, pintDrawCnt, 0, pintDrawCnt, 100)
        End If

        fnt.Dispose()
        fnt = Nothing
        fntD.Dispose()
        fntD = Nothing
        pen_Read.Dispose()
        pen_Read = Nothing

    End Sub

    ''' <summary>
    ''' Variant of the marker painter that draws its glyph at the top (y 1) rather than the bottom.
    ''' The dotted line from 0 to 100 is drawn for every kind.
    ''' </summary>
    Private Sub PrSubWrLine_Event_ANZEN(ByVal pintKind As Integer, ByVal pintDrawCnt As Single, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim fnt As New Font("MS UI Gothic", 8)
        Dim fntD As New System.Drawing.Font("MS UI Gothic", 14)
        Dim pen_Read As Pen = New Pen(Color.White, 1)

        If gintGrStep <> 0 Then
            ' Kinds 0 to 7 only set the line colour and draw no glyph. Their icons come from
            ' PrSubWrLine_Event_ANZEN_Icon, which is presumably drawn on a separate surface.
            Select Case pintKind
                Case 0
                    pen_Read.Brush = Brushes.Gold
                Case 1
                    pen_Read.Brush = Brushes.Gold
                Case 2
                    pen_Read.Brush = Brushes.Gold
                Case 3
                    pen_Read.Brush = Brushes.Crimson
                Case 4
                    pen_Read.Brush = Brushes.Cyan
                Case 5
                    pen_Read.Brush = Brushes.Magenta
                Case 6
                    pen_Read.Brush = Brushes.Crimson
                Case 7
                    pen_Read.Brush = Brushes.SpringGreen
                Case 9
                    pen_Read.Brush = Brushes.Gold
                    e.Graphics.DrawString("Ｓ", fnt, Brushes.Gold, pintDrawCnt - 5, 1)
                Case 10
                    pen_Read.Brush = Brushes.Gold
                    e.Graphics.DrawString("Ｃ", fnt, Brushes.Gold, pintDrawCnt - 5, 1)
                Case 11
                    pen_Read.Brush = Brushes.Gold
                    e.Graphics.DrawString("※", fnt, Brushes.Gold, pintDrawCnt - 5, 1)
                ' Kind 8 and any kind above 11 or below 0 fall through here and get a gold square.
                Case Else
                    pen_Read.Brush = Brushes.Gold
                    e.Graphics.DrawString("■", fnt, Brushes.Gold, pintDrawCnt - 5, 1)
            End Select

            pen_Read.DashStyle = Drawing2D.DashStyle.Dot
            e.Graphics.DrawLine(pen_Read, pintDrawCnt, 0, pintDrawCnt, 100)
        End If

        fnt.Dispose()
        fnt = Nothing
        fntD.Dispose()
        fntD = Nothing
        pen_Read.Dispose()
        pen_Read = Nothing

    End Sub

    ''' <summary>
    ''' Draws only a 14-pt icon for kinds 0 to 7 and draws no line. Any other kind draws nothing at
    ''' all. Each icon is drawn on a black box that hides whatever was painted there before, so
    ''' icons can overlap cleanly.
    ''' </summary>
    Private Sub PrSubWrLine_Event_ANZEN_Icon(ByVal pintKind As Integer, ByVal pintDrawCnt As Single, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim fnt As New Font("MS UI Gothic", 8)
        Dim fntD As New System.Drawing.Font("MS UI Gothic", 14)
        Dim pen_Read As Pen = New Pen(Color.White, 1)

        If gintGrStep <> 0 Then
            Select Case pintKind
                Case 0
                    pen_Read.Brush = Brushes.Gold
                    ' Kinds 0 to 2 use a 15×15 box starting 8 px left of x. Kinds 3 to 7 use an
                    ' 18×17 box starting 9 px left of x and one pixel higher, to cover their wider
                    ' glyphs.
                    e.Graphics.FillRectangle(Brushes.Black, pintDrawCnt - 8, 3, 15, 15)
                    e.Graphics.DrawString("●", fntD, Brushes.Gold, pintDrawCnt - 11, 1)
                Case 1
                    pen_Read.Brush = Brushes.Gold
                    e.Graphics.FillRectangle(Brushes.Black, pintDrawCnt - 8, 3, 15, 15)
                    e.Graphics.DrawString("○", fntD, Brushes.Gold, pintDrawCnt - 11, 1)
                Case 2
                    pen_Read.Brush = Brushes.Gold
                    e.Graphics.FillRectangle(Brushes.Black, pintDrawCnt - 8, 3, 15, 15)
                    e.Graphics.DrawString("○", fntD, Brushes.Gold, pintDrawCnt - 11, 1)
                Case 3
                    pen_Read.Brush = Brushes.Crimson
                    ' Example: with x = 100, the box covers x 91 to 109 and y 2 to 19, and the
                    ' glyph is drawn from x 89.
                    e.Graphics.FillRectangle(Brushes.Black, pintDrawCnt - 9, 2, 18, 17)
                    e.Graphics.DrawString("▲", fntD, Brushes.Crimson, pintDrawCnt - 11, 1)
                Case 4
                    pen_Read.Brush = Brushes.Cyan
                    e.Graphics.FillRectangle(Brushes.Black, pintDrawCnt - 9, 2, 18, 17)
                    e.Graphics.DrawString("◆", fntD, Brushes.Cyan, pintDrawCnt - 11, 1)
                Case 5
                    pen_Read.Brush = Brushes.Magenta
                    e.Graphics.FillRectangle(Brushes.Black, pintDrawCnt - 9, 2, 18, 17)
                    e.Graphics.DrawString("▼", fntD, Brushes.Magenta, pintDrawCnt - 11, 1)
                Case 6
                    pen_Read.Brush = Brushes.Crimson
                    e.Graphics.FillRectangle(Brushes.Black, pintDrawCnt - 9, 2, 18, 17)
                    e.Graphics.DrawString("★", fntD, Brushes.Crimson, pintDrawCnt - 11, 1)
                Case 7
                    pen_Read.Brush = Brushes.SpringGreen
                    e.Graphics.FillRectangle(Brushes.Black, pintDrawCnt - 9, 2, 18, 17)
                    e.Graphics.DrawString("☆", fntD, Brushes.SpringGreen, pintDrawCnt - 11, 1)
            End Select
        End If

        fnt.Dispose()
        fnt = Nothing
        fntD.Dispose()
        fntD = Nothing
        pen_Read.Dispose()
        pen_Read = Nothing

    End Sub

    ''' <summary>
    ''' Marker painter for the DSM graph. Each kind 0 to 7 draws its own gold character at the top;
    ''' other kinds draw a gold square. A dotted line runs from 0 to 100.
    ''' </summary>
    Private Sub PrSubWrLine_Event_DSM(ByVal pintKind As Integer, ByVal pintDrawCnt As Single, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim fnt As New Font("MS UI Gothic", 8)
        Dim fntD As New System.Drawing.Font("MS UI Gothic", 10)
        Dim pen_Read As Pen = New Pen(Color.White, 1)

        If gintGrStep <> 0 Then
            Select Case pintKind
                Case 0
                    pen_Read.Brush = Brushes.Gold
                    e.Graphics.DrawString("眠", fnt, Brushes.Gold, pintDrawCnt - 5, 1)
                Case 1
                    pen_Read.Brush = Brushes.Gold
                    e.Graphics.DrawString("姿", fnt, Brushes.Gold, pintDrawCnt - 5, 1)
                Case 2
                    pen_Read.Brush = Brushes.Gold
                    e.Graphics.DrawString("閉", fnt, Brushes.Gold, pintDrawCnt - 5, 1)
                Case 3
                    pen_Read.Brush = Brushes.Gold
                    e.Graphics.DrawString("Ｄ", fnt, Brushes.Gold, pintDrawCnt - 5, 1)
                Case 4
                    pen_Read.Brush = Brushes.Gold
                    e.Graphics.DrawString("Ｕ", fnt, Brushes.Gold, pintDrawCnt - 5, 1)
                Case 5
                    pen_Read.Brush = Brushes.Gold
                    e.Graphics.DrawString("Ｒ", fnt, Brushes.Gold, pintDrawCnt - 5, 1)
                Case 6
                    pen_Read.Brush = Brushes.Gold
                    e.Graphics.DrawString("Ｌ", fnt, Brushes.Gold, pintDrawCnt - 5, 1)
                Case 7
                    pen_Read.Brush = Brushes.Gold
                    e.Graphics.DrawString("※", fnt, Brushes.Gold, pintDrawCnt - 5, 1)
                Case Else
                    pen_Read.Brush = Brushes.Gold
                    e.Graphics.DrawString("■", fnt, Brushes.Gold, pintDrawCnt - 5, 1)
            End Select

            pen_Read.DashStyle = Drawing2D.DashStyle.Dot
            e.Graphics.DrawLine(pen_Read, pintDrawCnt, 0, pintDrawCnt, 100)

            ' The "Ｄ" at the bottom is drawn for every kind, in addition to the kind's own glyph
            ' at the top.
            e.Graphics.DrawString("Ｄ", fnt, Brushes.Gold, pintDrawCnt - 5, 100)
        End If

        fnt.Dispose()
        fnt = Nothing
        fntD.Dispose()
        fntD = Nothing
        pen_Read.Dispose()
        pen_Read = Nothing

    End Sub

    ''' <summary>
    ''' Paints the picture box black through a temporary Graphics. This is not kept: the next time
    ''' the control repaints itself, the black is painted over.
    ''' </summary>
    Private Sub PrSubGrapClear(ByVal pPic As PictureBox)
        Dim g As System.Drawing.Graphics = pPic.CreateGraphics()
        g.Clear(Color.Black)
        g.Dispose()

    End Sub

    ''' <summary>
    ''' Collects the numbered designer controls into arrays so that slot i (0 to 5) of each array
    ''' belongs to the same thumbnail. It then hooks one shared Click handler per array, and the
    ''' handler can find the slot by searching the array for the sender.
    ''' </summary>
    Private Sub PrSubSetCtrls()

        Labels = New Label() {Label1, Label2, Label3, Label4, Label5, Label6}
        G_Labels = New Label() {Label7, Label8, Label9, Label10, Label11, Label12}
        S_Labels = New Label() {Label13, Label14, Label15, Label16, Label17, Label18}
        Sdn_Labels = New Label() {Label19, Label20, Label21, Label22, Label23, Label24}
        PictBoxs = New PictureBox() {PictureBox1, PictureBox2, PictureBox3, PictureBox4, PictureBox5, PictureBox6}
        V_PictBoxs = New PictureBox() {PictureBox7, PictureBox8, PictureBox9, PictureBox10, PictureBox11, PictureBox12}
        RadioButs = New RadioButton() {RadioButton1, RadioButton2, RadioButton3, RadioButton4, RadioButton5, RadioButton6, RadioButton7, RadioButton8}
        CheckBoxs = New CheckBox() {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5, CheckBox6}

        Dim i As Integer
        ' AddHandler adds a new subscription on every call. If this method runs twice, each click
        ' raises the handler twice, so it must run only once per form.
        For i = 0 To PictBoxs.Length - 1
            AddHandler PictBoxs(i).Click, New System.EventHandler(AddressOf PictBoxs_Click)
        Next
        For i = 0 To RadioButs.Length - 1
            AddHandler RadioButs(i).Click, New System.EventHandler(AddressOf RadioButs_Click)
        Next
        For i = 0 To CheckBoxs.Length - 1
            AddHandler CheckBoxs(i).Click, New System.EventHandler(AddressOf CheckBoxs_Click)
        Next

        ' Ckbs holds the seven check boxes that PrSubSetDisplayCkb shows or hides. They share
        ' their own Click handler, separate from the thumbnail CheckBoxs.
        Ckbs = New CheckBox() {ckb_akubi, ckb_heigan, ckb_tabako, ckb_denwa, ckb_wakimi, ckb_tancho, ckb_miken}
        For i = 0 To Ckbs.Length - 1
            AddHandler Ckbs(i).Click, New System.EventHandler(AddressOf Ckbs_Click)
        Next

    End Sub

    Private Sub PrSubSetToolTip()

        ' The tooltip is added to the designer's components container, so it is disposed together
        ' with the form. The delays are in milliseconds, and ShowAlways lets tips appear even when
        ' the form is not active.
        ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        With ToolTip1
            .InitialDelay = 800
            .ReshowDelay = 500
            .AutoPopDelay = 4000
            .ShowAlways = True
            .SetToolTip(Btn_Menu, "一覧画面に戻る")
            .SetToolTip(Btn_Play, "再生/一時停止")
            .SetToolTip(Btn_ReStart, "先頭に戻る")
            .SetToolTip(Btn_Back, "前のトラックに戻る")
            .SetToolTip(Btn_Fore, "次のトラックに進む")
            .SetToolTip(Btn_MkJpg, "静止画（JPEG）保存")
            .SetToolTip(BtnMkData, "動画（AVI）保存")
            .SetToolTip(Btn_FSlw, "スロー再生")
            .SetToolTip(Btn_BSlw, "早送り")
            .SetToolTip(Btn_Swap, "画面を切替える")
            .SetToolTip(Btn_Setting, "ソフトの設定を行う")
        End With

    End Sub

    ''' <summary>
    ''' Writes the embedded PNG resource, plus an HTML page that shows it on black, into the ApTemp
    ''' folder under Sys.strTempDir. It then makes a second copy of the page named with a "2"
    ''' suffix. No separator is added before "ApTemp", and File.WriteAllBytes throws if that folder
    ''' does not exist.
    ''' </summary>
    Private Sub PrSubInitGmapArea(ByVal pFlieName As String)
        Dim tmpData As Byte()
        tmpData = My.Resources.isafe_lg

        ' Any existing file with the same name is overwritten.
        File.WriteAllBytes(Sys.strTempDir & "ApTemp\" & pFlieName & ".png", tmpData)
        tmpData = Nothing
        tmpData = Nothing

        Dim strHtml As String
        ' The image is referenced by file name only, so the page works only from the same folder
        ' as the PNG. onSelectStart returning false stops the user from selecting content in the
        ' page.
        strHtml = "<HTML>" & _
                    "<BODY onSelectStart=""return false"" bgcolor=""#000000"" >" & _
                       "<IMG SRC=""" & pFlieName & ".png"" " & _
                       "WIDTH=""220"" HEIGHT=""210"" hspace=""20"" vspace=""20"">" & _
                       "</BODY >" & _
                       "</HTML>"

        File.WriteAllText(Sys.strTempDir & "ApTemp\" & pFlieName & ".html", strHtml)

        strHtml = Nothing
        strHtml = Nothing

        ' The copy is passed to PuSubCpFile as source and destination paths. This gives two
        ' separate page files with identical content, one for each of two places that load them.
        PuSubCpFile(Sys.strTempDir & "ApTemp\" & pFlieName & ".html", Sys.strTempDir & "ApTemp\" & pFlieName & "2.html")

    End Sub

    ''' <summary>
    ''' Puts the form into its idle state for leaving playback: it hides the wait picture, the
    ''' scroll bar and all eight radio buttons, moves the menu panel back to the left edge, and
    ''' blanks the status label.
    ''' </summary>
    Private Sub PrSubSetControlForExit()

        PicWait.Visible = False
        VScrBar.Visible = False

        RadioButton1.Visible = False
        RadioButton2.Visible = False
        RadioButton3.Visible = False
        RadioButton4.Visible = False
        RadioButton5.Visible = False
        RadioButton6.Visible = False
        RadioButton7.Visible = False
        RadioButton8.Visible = False

        Pnl_Menu.Left = 0

        With SBLbl_Status
            .Text = Nothing
            .ForeColor = Color.Black
        End With

    End Sub

    ''' <summary>
    ''' Empties the thumbnail list: it hides the scroll bar, blanks both arrow labels and resets
    ''' every thumbnail slot.
    ''' </summary>
    Private Sub PrSubSetMenuClear()

        VScrBar.Visible = False
        LblArrow1.Text = Nothing
        LblArrow2.Text = Nothing

        Dim i As Integer
        ' The bound 5 matches the six elements of each array built in PrSubSetCtrls.
        For i = 0 To 5
            PrSubSetThumbnailClear(i)
        Next

    End Sub

    ''' <summary>
    ''' Resets one thumbnail slot, pintNo from 0 to 5: it blanks its four labels, hides its marker
    ''' picture and check box, and releases its image. An index outside 0 to 5 throws
    ''' IndexOutOfRangeException on the first array access.
    ''' </summary>
    Private Sub PrSubSetThumbnailClear(ByVal pintNo As Integer)
        Labels(pintNo).BackColor = Color.Black
        Labels(pintNo).ForeColor = SystemColors.Control
        Labels(pintNo).Text = Nothing
        G_Labels(pintNo).ForeColor = SystemColors.Control
        G_Labels(pintNo).Text = Nothing
        S_Labels(pintNo).ForeColor = SystemColors.Control
        S_Labels(pintNo).Text = Nothing
        Sdn_Labels(pintNo).ForeColor = SystemColors.Control
        Sdn_Labels(pintNo).Text = Nothing
        V_PictBoxs(pintNo).Visible = False
        CheckBoxs(pintNo).Visible = False

        With PictBoxs(pintNo)
            ' The image is disposed before it is detached, so that its GDI+ bitmap is released
            ' right away instead of waiting for finalisation. The forced collection then reclaims
            ' the managed wrapper.
            If .Image IsNot Nothing Then
                .Image.Dispose()
                .Image = Nothing
                System.GC.Collect()
            End If
        End With

    End Sub

    ''' <summary>
    ''' Returns the playback start offset of track pTrNo. This is the sum of DbDurat for all earlier
    ''' tracks, truncated to an Integer. Example: with durations 12.5 and 30.7, track 2 gives 43.2,
    ''' which becomes 43.
    ''' </summary>
    Private Function PrFncTotalTime(ByVal pTrNo As Integer) As Integer
        Dim dblTotalTime As Double
        Dim i As Integer

        If pTrNo = 0 Then
            Return 0
        End If

        ' If DbDurat has fewer than pTrNo elements, the result is 0 rather than an exception. A
        ' negative pTrNo skips the loop and also gives 0.
        If UBound(DbDurat) < pTrNo - 1 Then
            Return 0
        End If

        dblTotalTime = 0
        For i = 0 To pTrNo - 1
            dblTotalTime = dblTotalTime + DbDurat(i)
        Next

        ' Fix truncates toward zero, so fractional seconds are always dropped and never rounded
        ' up.
        Return CInt(Fix(dblTotalTime))

    End Function

    ''' <summary>
    ''' When pFlag is False, every button gets its inactive ("_INA") image key; when it is True,
    ''' every button gets its active ("_ACT") key. The keys must exist in the buttons' ImageList.
    ''' </summary>
    Private Sub PrSubBtnImageChange(ByVal pFlag As Boolean)
        'ボタン画像切り替え関連は、個別にする事で余計な再描画を抑制
        If pFlag = False Then
            Btn_ReStart.ImageKey = DEF_IMG_RESTART_INA
            Btn_Back.ImageKey = DEF_IMG_BACK_INA
            Btn_Play.ImageKey = DEF_IMG_PLAY_INA
            Btn_FSlw.ImageKey = DEF_IMG_FWSLOW_INA
            Btn_BSlw.ImageKey = DEF_IMG_FWFAST_INA
            Btn_Fore.ImageKey = DEF_IMG_FORE_INA
            Btn_Menu.ImageKey = DEF_IMG_MENU_INA
            Btn_MkJpg.ImageKey = DEF_IMG_JPGOUT_INA
            BtnMkData.ImageKey = DEF_IMG_CSVOUT_INA
            Btn_Swap.ImageKey = DEF_IMG_DSPSWAP_INA
            Btn_Setting.ImageKey = DEF_IMG_SETTING_INA
        Else
            Btn_ReStart.ImageKey = DEF_IMG_RESTART_ACT
            Btn_Back.ImageKey = DEF_IMG_BACK_ACT
            Btn_Play.ImageKey = DEF_IMG_PLAY_ACT
            Btn_FSlw.ImageKey = DEF_IMG_FWSLOW_ACT
            Btn_BSlw.ImageKey = DEF_IMG_FWFAST_ACT
            Btn_Fore.ImageKey = DEF_IMG_FORE_ACT
            Btn_Menu.ImageKey = DEF_IMG_MENU_ACT
            Btn_MkJpg.ImageKey = DEF_IMG_JPGOUT_ACT
            BtnMkData.ImageKey = DEF_IMG_CSVOUT_ACT
            Btn_Swap.ImageKey = DEF_IMG_DSPSWAP_ACT
            Btn_Setting.ImageKey = DEF_IMG_SETTING_ACT
        End If

    End Sub

    ''' <summary>
    ''' Shows or hides the playback information area as one group. lblDsp_ido is always hidden,
    ''' whatever the flag, and PrSubInfoDisplayChange decides when it becomes visible.
    ''' </summary>
    Private Sub PrSubInfoAreaChange(ByVal pFlag As Boolean)
        PnlDsp.Visible = pFlag
        PicGraph.Visible = pFlag
        PicGraphIcon.Visible = pFlag
        PnlDspMt.Visible = pFlag
        Pnl_View2.Visible = pFlag
        Btn_Swap.Visible = pFlag
        Btn_Setting.Visible = pFlag
        lblDsp_ido.Visible = False
    End Sub

    ''' <summary>
    ''' pFlag switches the basic labels and the level, speaker and GPS pictures. The vehicle signal
    ''' indicators are switched only when pInfoUnit is also True. Every label's text is cleared on
    ''' each call.
    ''' </summary>
    Private Sub PrSubInfoDisplayChange(ByVal pFlag As Boolean, ByVal pInfoUnit As Boolean)

        LblDspSpd.Visible = pFlag
        LblDspInfo.Visible = pFlag
        LblDsp.Visible = pFlag
        lblRecMode.Visible = pFlag
        lblRecMode2_1.Visible = pFlag
        lblRecMode2_2.Visible = pFlag
        lblDsp_ido.Visible = pFlag

        PicLev_X.Visible = pFlag
        PicLev_Y.Visible = pFlag
        PicLev_Z.Visible = pFlag
        PicSpeak.Visible = pFlag
        PicGps.Visible = pFlag

        ' The indicators are shown only when both flags are True. In every other case they are
        ' explicitly hidden, so turning off either flag is enough to remove them.
        If pInfoUnit = True And pFlag = True Then
            PicBrk.Visible = pFlag
            PicWinkL.Visible = pFlag
            PicWinkR.Visible = pFlag
            ' Outside model 4, PicRev and PicDSM are left as they were in this branch. The Else
            ' branch hides them, though, so they stay hidden when they were hidden before.
            If mintModel = 4 Then
                PicRev.Visible = pFlag
                PicDSM.Visible = pFlag
            End If
            PicSpeed.Visible = pFlag
        Else
            PicBrk.Visible = False
            PicWinkL.Visible = False
            PicWinkR.Visible = False
            PicRev.Visible = False
            ' PicExtIn is only ever hidden here, so making it visible is left to other code.
            PicExtIn.Visible = False
            PicDSM.Visible = False
            PicSpeed.Visible = False
        End If

        LblDspSpd.Text = Nothing
        LblDspInfo.Text = Nothing
        LblDsp.Text = Nothing
        lblRecMode.Text = Nothing
        lblRecMode2_1.Text = Nothing
        ' The colour is reset because other code can recolour this label to show a state.
        lblRecMode2_1.ForeColor = Color.White
        lblRecMode2_2.Text = Nothing
        lblDsp_ido.Text = Nothing

    End Sub

    ''' <summary>
    ''' Mode 0 resets the captions of all eight filter radio buttons and hides them. Mode 1 shows
    ''' them and lays them out for the current model. Mode 2 and any other value change nothing.
    ''' </summary>
    Private Sub PrSubSetDisplayMode(ByVal pintMode As Integer)

        Select Case pintMode
            Case 0
                RadioButton1.Text = "オールデータ"
                RadioButton2.Text = "ｽｲｯﾁｲﾍﾞﾝﾄ"
                RadioButton3.Text = "衝撃イベント"
                RadioButton4.Text = "速度超過"
                RadioButton5.Text = "本体設定"
                RadioButton6.Text = " SD ⇔ PC "
                RadioButton7.Text = "駐車常時"
                RadioButton8.Text = "駐車衝撃"
                RadioButton1.Visible = False
                RadioButton2.Visible = False
                RadioButton3.Visible = False
                RadioButton4.Visible = False
                RadioButton5.Visible = False
                RadioButton6.Visible = False
                RadioButton7.Visible = False
                RadioButton8.Visible = False
                ' When the running assembly has this specific name, the first three captions are
                ' replaced with the alternative wording for that build.
                If My.Application.Info.AssemblyName = "SmartDriveView2" Then
                    RadioButton1.Text = "常時録画"
                    RadioButton2.Text = "スイッチ撮影"
                    RadioButton3.Text = "イベント"
                End If
            Case 1
                RadioButton1.Visible = True
                RadioButton2.Visible = True
                RadioButton3.Visible = True
                RadioButton4.Visible = True
                ' Buttons 5 to 8 sit in one row at 84 px spacing. Model 4 places 7 and 8 in the
                ' first two slots (346, 430) and 5 and 6 after them (514, 598). Other models put 5
                ' and 6 at 346 and 430 and leave 7 and 8 unchanged.
                If mintModel = 4 Then
                    With RadioButton5
                        .Left = 514
                        .Top = 3
                        .Visible = True
                    End With
                    With RadioButton6
                        .Left = 598
                        .Top = 3
                        .Visible = True
                    End With
                    With RadioButton7
                        .Left = 346
                        .Top = 3
                        .Visible = True
                    End With
                    With RadioButton8
                        .Left = 430
                        .Top = 3
                        .Visible = True
                    End With
                Else
                    With RadioButton5
                        .Left = 346
                        .Top = 3
                        .Visible = True
                    End With
                    With RadioButton6
                        .Left = 430
                        .Top = 3
                        .Visible = True
                    End With
                End If
            Case 2
        End Select

    End Sub

    ''' <summary>
    ''' Shows or hides the seven check boxes collected in Ckbs. Mode 0 always hides them. Mode 1
    ''' shows them only for model 4 while the form is not maximized, and otherwise leaves them
    ''' unchanged.
    ''' </summary>
    Private Sub PrSubSetDisplayCkb(ByVal pintMode As Integer)

        Select Case pintMode
            Case 0  '全体表示
                ckb_akubi.Visible = False
                ckb_heigan.Visible = False
                ckb_tabako.Visible = False
                ckb_denwa.Visible = False
                ckb_wakimi.Visible = False
                ckb_tancho.Visible = False
                ckb_miken.Visible = False
                Exit Select
            Case 1  '拡大画面（ＰＲＯ４Ｌ）
                ' In the maximized layout the boxes are not shown, so a maximized window keeps
                ' whatever visibility the boxes had before.
                If Me.WindowState <> FormWindowState.Maximized Then
                    If mintModel = 4 Then
                        ckb_akubi.Visible = True
                        ckb_heigan.Visible = True
                        ckb_tabako.Visible = True
                        ckb_denwa.Visible = True
                        ckb_wakimi.Visible = True
                        ckb_tancho.Visible = True
                        ckb_miken.Visible = True
                    End If
                End If
                Exit Select
            Case 2  '再生画面（ＰＲＯ４Ｌ）
                Exit Select
        End Select

    End Sub

    ''' <summary>
    ''' Shows or hides the loading panel and its text together.
    ''' </summary>
    Private Sub PrSubSetDisplayLoading(ByVal pFlag As Boolean)

        If pFlag = False Then
            Pnl_loading.Visible = False
            lbl_loadtext.Visible = False
        Else
            Pnl_loading.Visible = True
            lbl_loadtext.Visible = True
            ' Refresh repaints the label at once, so the text appears even if the UI thread starts
            ' a long task straight after this call and does not process paint messages.
            lbl_loadtext.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Grabs the current frame from the graph's video renderer and saves it as a JPEG. pintKind 0
    ''' saves at full size; any other value saves a thumbnail. Returns True only if the save
    ''' succeeded.
    ''' </summary>
    Private Function PrFncMkJpg_Export(ByVal pGrp As DirectShowUtility.FilterGraphManager, _
                                       ByVal pstrFilePath As String,
                                       ByVal pintKind As Integer) As Boolean

        Dim blnRet As Boolean = False
        Dim ppBitmap As Integer
        ' Passing a null buffer to GetCurrentImage only asks for the required size in bytes, which
        ' is written into ppBitmap.
        pGrp.IBasicVideo2.GetCurrentImage(ppBitmap, IntPtr.Zero)

        Dim lWidth, lHeight As Integer
        Dim lpDiBbuffer As IntPtr
        lpDiBbuffer = Marshal.AllocHGlobal(ppBitmap)

        ' The second call fills the allocated buffer with the packed DIB, whose pixel rows come
        ' last in the buffer.
        pGrp.IBasicVideo2.GetCurrentImage(ppBitmap, lpDiBbuffer)
        pGrp.IBasicVideo2.get_SourceWidth(lWidth)
        pGrp.IBasicVideo2.get_SourceHeight(lHeight)

        ' The function gives up only when both dimensions are non-positive. If just one is,
        ' construction continues to the Bitmap constructor.
        If (lWidth <= 0 And lHeight <= 0) Then Return False

        ' DIB rows are stored bottom-up, so scan0 is pointed at the last row and the stride is
        ' made negative. Assuming 32-bit pixels with no padding, a 640-pixel-wide frame starts
        ' 2560 bytes before the end of the buffer and steps back 2560 bytes per row.
        Dim bmp1 As New System.Drawing.Bitmap(lWidth, lHeight, -1 * lWidth * 4, PixelFormat.Format32bppRgb, IntPtr.Add(lpDiBbuffer, ppBitmap - (lWidth * 4)))
        Dim bmp2 As System.Drawing.Bitmap

        If pintKind = 0 Then
            bmp2 = New System.Drawing.Bitmap(bmp1, lWidth, lHeight)
        Else
            ' Wide sources are divided by 8 and others by 4, giving thumbnails of similar size.
            ' For example, 1280×720 becomes 160×90 and 640×480 becomes 160×120. The Double
            ' quotients are converted back to Integer by the call.
            If lWidth > 640 Then
                bmp2 = New System.Drawing.Bitmap(bmp1, lWidth / 8, lHeight / 8)
            Else
                bmp2 = New System.Drawing.Bitmap(bmp1, lWidth / 4, lHeight / 4)
            End If

        End If

        ' A save exception is caught so that the unmanaged buffer and both bitmaps below are still
        ' released, and the function then returns False.
        Try
            bmp2.Save(IO.Path.GetFullPath(pstrFilePath), System.Drawing.Imaging.ImageFormat.Jpeg)
            blnRet = True
        Catch ex As Exception
            Exit Try
        End Try

        'メモリ確保を解除する
        ' bmp1 reads straight from this buffer, so nothing may draw from bmp1 after this line.
        Marshal.FreeHGlobal(lpDiBbuffer)
        'ビットマップリソースを解放する
        bmp1.Dispose()
        bmp2.Dispose()
        bmp1 = Nothing
        bmp2 = Nothing
        ' The forced collection releases GDI+ memory held by the two large bitmaps straight away.
        System.GC.Collect()

        Return blnRet

    End Function


    ''' <summary>
    ''' Saves a JPEG of whatever is on screen inside the form's bounds, borders and title bar
    ''' included. Windows lying over the form appear in the image too.
    ''' </summary>
    Private Function PrFncMkJpg_Screen(ByVal pstrFilePath As String) As Boolean

        Dim blnRet As Boolean = False

        Dim bmp As System.Drawing.Bitmap
        ' Me.Bounds is in screen coordinates for a top-level form, so it can be used directly as
        ' the CopyFromScreen source.
        Dim getRect As Rectangle = Me.Bounds
        Dim bmp2 As System.Drawing.Bitmap

        'Bitmapオブジェクトの作成
        bmp = New System.Drawing.Bitmap( _
            getRect.Width, getRect.Height)
        'ImageオブジェクトのGraphicsオブジェクトを作成する
        Using g As Graphics = Graphics.FromImage(bmp)
            'Bitmapに描画する
            g.CopyFromScreen(getRect.X, getRect.Y, 0, 0, _
                getRect.Size, CopyPixelOperation.SourceCopy)

        End Using

        ' bmp2 is an independent copy of the same size, and it is the copy that gets saved.
        bmp2 = New System.Drawing.Bitmap(bmp, getRect.Width, getRect.Height)

        ' A save failure is not caught here: the exception reaches the caller, and the bitmaps are
        ' not disposed on that path.
        bmp2.Save(pstrFilePath, System.Drawing.Imaging.ImageFormat.Jpeg)
        blnRet = True

        'ビットマップリソースを解放する
        bmp.Dispose()
        bmp2.Dispose()
        bmp = Nothing

        System.GC.Collect()

        Return blnRet

    End Function

    '運行日誌保存処理
    Private Function PrFncMkCsvTravel(ByVal pcsvPath As String) As Boolean

        Dim enc1 As System.Text.Encoding = Encoding.GetEncoding("shift_jis")

        Dim blnRet As Boolean = False
        Dim sysByte(), TravelByte() As Byte
        Dim lngStart, lngEnd As Integer

        ' ReadAllBytes throws if the file is missing. A file shorter than lngEnd makes BlockCopy
        ' throw ArgumentException.
        sysByte = IO.File.ReadAllBytes(Sys.strRootDir & "system.sys")
        ' Model 4 copies &H1D600 (120320) bytes from intTravelLogStart. Other models copy &H10A00
        ' (68096) bytes from the fixed offset &H23000 (143360).
        If mintModel = 4 Then
            lngStart = intTravelLogStart
            lngEnd = lngStart + &H1D600                  '1Day_Log
        Else
            lngStart = &H23000
            lngEnd = lngStart + &H10A00                  '1Color_Log
        End If
        ReDim TravelByte(lngEnd - lngStart)
        ' The last four bytes of the copied block are the stored checksum. The If that follows
        ' compares it with the value PrFncAddSum returns for the bytes before it.
        Buffer.BlockCopy(sysByte, lngStart, TravelByte, 0, lngEnd - lngStart)

        'バッファチェック
        If PrFncAddSum(TravelByte, 0, lngEnd - lngStart - 4) <> BitConverter.ToUInt32(TravelByte, lngEnd - lngStart - 4) Then
            TravelByte = Nothing
            TravelByte = Nothing
            ' The backup file is read from the same offsets and checked in the same way, so both
            ' files must share one layout.
            sysByte = IO.File.ReadAllBytes(Sys.strRootDir & "system_b.sys")
            ReDim TravelByte(lngEnd - lngStart)
            Buffer.BlockCopy(sysByte, lngStart, TravelByte, 0, lngEnd - lngStart)
            If PrFncAddSum(TravelByte, 0, lngEnd - lngStart - 4) <> BitConverter.ToUInt32(TravelByte, lngEnd - lngStart - 4) Then
                MessageBox.Show("運行データの異常を検出しました。" & vbCrLf & "本体にSDカードを挿入し、起動すると自動的に修復を行います。", "運行データ異常検出", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                TravelByte = Nothing
                TravelByte = Nothing
                ' Exit Function returns the default Boolean, False, so the caller sees a failure
                ' and no CSV is written.
                Exit Function
            End If
        End If
        ' The block is written only after one of the two copies has passed the checksum.
        PrSubWrTravelData(TravelByte, pcsvPath)
        blnRet = True


        TravelByte = Nothing
        TravelByte = Nothing

        Return blnRet


    End Function


End Class
