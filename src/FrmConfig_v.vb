''' <summary>
''' Edits the device settings image setup.dat. Load reads the file and checks its block sums into
''' bytSetUp, clones it into bytSetUp_Update, and pushes the bytes into paired radio buttons, check
''' boxes and combo boxes. Event handlers keep those controls consistent, and they set flag bytes in
''' the working copy for data clear, factory reset and password changes, while intCloseNo records
''' which of these the user asked for. A user-initiated close commits the work: controls are read
''' back, change bits and a log entry are stamped, and after confirmation the four block sums are
''' recomputed and the image is written to setup.dat and setup_b.dat, or to the desktop if that
''' fails.
''' </summary>
Friend Class FrmConfig_v
#Region "定数"
    ''' <summary>
    ''' Worked value: 1024*1024*1024 is 1073741824, integer-divided by 128 gives 8388608, minus 1
    ''' gives 8388607.
    ''' </summary>
    Const DEF_UOF_FILESIZE As Integer = (1024 * 1024 * 1024) \ 128 - 1

    ''' <summary>
    ''' Byte offsets of single-byte flags in the image. The handlers below set them to &amp;H55:
    ''' PCDCLR for a data clear, PCINIT and PULCHG for a factory reset, and PULCHG also when the
    ''' pulse setting changes. FLREPR is only read, when the log kind byte is built.
    ''' </summary>
    Const DEF_UOF_PCDCLR As Integer = 4
    Const DEF_UOF_PULCHG As Integer = 5
    Const DEF_UOF_PCPCHG As Integer = 6
    Const DEF_UOF_PCINIT As Integer = 7
    Const DEF_UOF_FLREPR As Integer = 8

    ''' <summary>
    ''' PCSCNT is the settings counter byte. The offsets after it (25 to 47) are the setting bytes;
    ''' the range from SWEVST to ECOMOD is the one compared on close to detect a change.
    ''' </summary>
    Const DEF_UOF_PCSCNT As Integer = 24
    Const DEF_UOF_SWEVST As Integer = DEF_UOF_PCSCNT + 1
    Const DEF_UOF_SHEVST As Integer = DEF_UOF_PCSCNT + 2
    Const DEF_UOF_SHKLEV As Integer = DEF_UOF_PCSCNT + 3
    Const DEF_UOF_SPEVST As Integer = DEF_UOF_PCSCNT + 4
    Const DEF_UOF_ALLREC As Integer = DEF_UOF_PCSCNT + 5
    Const DEF_UOF_RECSIZ As Integer = DEF_UOF_PCSCNT + 6
    Const DEF_UOF_RECFLM As Integer = DEF_UOF_PCSCNT + 7
    Const DEF_UOF_SRECON As Integer = DEF_UOF_PCSCNT + 8
    Const DEF_UOF_VOLSET As Integer = DEF_UOF_PCSCNT + 9
    Const DEF_UOF_CPULST As Integer = DEF_UOF_PCSCNT + 10
    Const DEF_UOF_LEDSET As Integer = DEF_UOF_PCSCNT + 11
    Const DEF_UOF_12TSET As Integer = DEF_UOF_PCSCNT + 12
    Const DEF_UOF_12TANA As Integer = DEF_UOF_PCSCNT + 13
    Const DEF_UOF_OILCHG As Integer = DEF_UOF_PCSCNT + 14
    Const DEF_UOF_OILANA As Integer = DEF_UOF_PCSCNT + 15
    ''' <summary>
    ''' OILODO is a 4-byte little-endian Int32 (offsets 40 to 43), so the next single-byte setting,
    ''' SAFEST, starts at +20.
    ''' </summary>
    Const DEF_UOF_OILODO As Integer = DEF_UOF_PCSCNT + 16
    Const DEF_UOF_SAFEST As Integer = DEF_UOF_PCSCNT + 20
    Const DEF_UOF_GPSANA As Integer = DEF_UOF_PCSCNT + 21
    Const DEF_UOF_SPDALM As Integer = DEF_UOF_PCSCNT + 22
    Const DEF_UOF_ECOMOD As Integer = DEF_UOF_PCSCNT + 23

    ''' <summary>
    ''' Read only by the hover handlers, to show the pulse count behind the "オート" pulse setting.
    ''' </summary>
    Const DEF_UOF_CARPUL As Integer = 137

    ''' <summary>
    ''' Start offsets of the password, log and SD-name blocks. The image ends at &amp;H4400, giving
    ''' four blocks, and the last 4 bytes of each block hold its PuFncAddSum checksum.
    ''' </summary>
    Const DEF_UOF_PASADR As Integer = 26 * &H100    '6656        
    Const DEF_UOF_LOGADR As Integer = 28 * &H100    '7168
    Const DEF_UOF_SDNADR As Integer = 66 * &H100    '16896
#End Region

    ''' <summary>
    ''' The image as read at load, kept as the baseline for change detection. Load sets it to
    ''' Nothing when a clear or reset is already pending, and the closing handler checks for that.
    ''' </summary>
    Dim bytSetUp() As Byte
    ''' <summary>
    ''' Working copy that every edit goes into and that is written out on close; it starts as a
    ''' byte-for-byte clone of bytSetUp.
    ''' </summary>
    Dim bytSetUp_Update() As Byte
    Dim intStatus As Integer

    ''' <summary>
    ''' Close mode: 0 for a normal close, 1 after BtnSetDataClr, 2 after BtnSetInit, 3 after
    ''' PuSubSetPassNG_Clr. It selects the confirmation text and forces the save prompt even when no
    ''' setting changed.
    ''' </summary>
    Dim intCloseNo As Integer
    ''' <summary>
    ''' True only while Load is building the controls.
    ''' </summary>
    Dim blnEvCancel As Boolean

    ''' <summary>
    ''' The SD name as shown right after load, compared with txtSdName.Text on close to decide
    ''' whether the name block is rewritten.
    ''' </summary>
    Dim strSave_SdName As String
    ''' <summary>
    ''' Sixteen buttons in eight On/Off pairs: each even index is On and the odd index after it is
    ''' Off for the same setting byte.
    ''' </summary>
    Dim RadioButs() As RadioButton
    Dim Labels() As System.Windows.Forms.Label
    Dim Buttons() As System.Windows.Forms.Button
    ''' <summary>
    ''' ChkButs(i) and CmbBoxs(i) are paired by index. A box is enabled only while its check box is
    ''' ticked, and index 0 of each box means OFF.
    ''' </summary>
    Dim ChkButs() As System.Windows.Forms.CheckBox
    Dim CmbBoxs() As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Free space in units of 1024*1024, used only by PrFncModeComment's thresholds.
    ''' </summary>
    Dim intDrvSize As Integer
    ''' <summary>
    ''' Set by BtnClrOdd; the odometer bytes are zeroed only when PrSubDspGetUpdate runs at close.
    ''' </summary>
    Dim blnOddCls As Boolean

    ''' <summary>
    ''' Only CloseReason.UserClosing commits anything, and Me.Close calls from this form's own
    ''' buttons arrive here with that reason as well. The close is never cancelled, so answering No
    ''' discards bytSetUp_Update along with the form.
    ''' </summary>
    Private Sub FrmConfig_v_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                'フォームが閉じようとしているとき、
                'ユーザーがタイトルバーの[×]ボタンや、
                'コントロールボックスの[閉じる]をクリックした
                Console.WriteLine("ユーザーインターフェイスによる")
                ' Load set bytSetUp to Nothing because the file already carries a pending clear or
                ' reset flag; there is no baseline to compare, so the form just warns and closes.
                If bytSetUp Is Nothing Then
                    MessageBox.Show("録画データクリアまたは、出荷状態設定を検出しました。" & vbCrLf &
                                    "本体にSDカードを挿入し、起動すると自動的に設定変更を行います。", "データクリア設定検出",
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                '更新があるか？
                '状態 0 -> 設定が変更されていない
                '     1 -> 設定が変更されている
                '     2 -> パスワードが変更されている
                '     4 -> SD名称が変更されている
                Dim pintStatus As Integer = 0
                ' Controls must be copied into bytSetUp_Update before the comparison, or only
                ' changes made directly by handlers would be seen.
                PrSubDspGetUpdate()
                ' Stops at the first differing byte. The three dependent resets inside run only
                ' when some setting differs, and at that point they compare their own offsets.
                For i = DEF_UOF_SWEVST To DEF_UOF_ECOMOD
                    If bytSetUp(i) <> bytSetUp_Update(i) Then
                        pintStatus = 1
                        ' A changed oil interval resets OILANA to &HFF, a changed 12-month setting
                        ' resets 12TANA to &HFF, and a changed pulse setting sets PULCHG to &H55,
                        ' the same value the pulse hover handlers test.
                        If bytSetUp(DEF_UOF_OILCHG) <> bytSetUp_Update(DEF_UOF_OILCHG) Then
                            bytSetUp_Update(DEF_UOF_OILANA) = &HFF
                        End If
                        If bytSetUp(DEF_UOF_12TSET) <> bytSetUp_Update(DEF_UOF_12TSET) Then
                            bytSetUp_Update(DEF_UOF_12TANA) = &HFF
                        End If
                        If bytSetUp(DEF_UOF_CPULST) <> bytSetUp_Update(DEF_UOF_CPULST) Then
                            bytSetUp_Update(DEF_UOF_PULCHG) = &H55
                        End If
                        Exit For
                    End If
                Next

                ' Rewrites the whole name area and sets four fixed marker bytes at 17400 (&H43F8),
                ' inside the last block before its checksum at &H43FC. Bit value 4 is then added.
                If txtSdName.Text <> strSave_SdName Then
                    PrSubGet_Input_SdName()
                    bytSetUp_Update(17400) = &H44 'D
                    bytSetUp_Update(17401) = &H33 '3
                    bytSetUp_Update(17402) = &H22
                    bytSetUp_Update(17403) = &H11
                    pintStatus = pintStatus + 4
                End If

                Dim pstr As String = "設定を変更しますか？"
                ' blnPwInOK means BtnSetPass completed, and bytSetUp_Update already holds the new
                ' password area. Example: settings changed (1) plus password (2) gives 3 and the
                ' combined prompt; a changed name alone gives 4, so it also takes the combined
                ' wording.
                If SetUp_PW_Set.blnPwInOK Then
                    If pintStatus = 0 Then
                        pstr = "パスワード設定を変更しますか？"
                    Else
                        pstr = "設定およびパスワードを変更しますか？"
                    End If
                    pintStatus = pintStatus + 2
                End If

                ' Returns without writing only when no button requested a clear, reset or password
                ' clear and nothing changed.
                If intCloseNo = 0 And pintStatus = 0 Then
                    '特に変更がない場合には、そのまま終了する
                    Exit Sub
                End If

                '新規の録画ファイルが上書きされないように設定変更に伴う動画ファイル消去を行う
                If (pintStatus And 1) = 1 AndAlso bytSetUp(DEF_UOF_PCSCNT) < &HFF Then
                    ' Saturating increment: a stored 3 becomes 4, and &HFF is left as is. A
                    ' factory reset on the next line overrides it to 1.
                    bytSetUp_Update(DEF_UOF_PCSCNT) = bytSetUp(DEF_UOF_PCSCNT) + 1
                End If
                If bytSetUp_Update(DEF_UOF_PCINIT) = &H55 Then _
            bytSetUp_Update(DEF_UOF_PCSCNT) = &H1

                ' The log entry copies the setting bytes from PCSCNT onward, so the counter update
                ' above must come first.
                PrFncSetLog_ReNew(pintStatus)

                ' A 32-bit counter sits 12 bytes before the end of block 0. It is incremented and
                ' copied to the same relative spot in block 0, the log block (&H41F4) and the name
                ' block (&H43F4). This runs after the name rewrite and before the checksums, so
                ' both the copies and the sums see the final bytes.
                Dim buf() As Byte = BitConverter.GetBytes(CUInt(BitConverter.ToUInt32(bytSetUp, DEF_UOF_PASADR - &HC) + 1))
                Buffer.BlockCopy(buf, 0, bytSetUp_Update, DEF_UOF_PASADR - &HC, &H4)
                Buffer.BlockCopy(buf, 0, bytSetUp_Update, DEF_UOF_SDNADR - &HC, &H4)
                Buffer.BlockCopy(buf, 0, bytSetUp_Update, &H4400 - &HC, &H4)

                If intCloseNo = 1 Then
                    If pintStatus = 0 Then
                        pstr = "録画したデータを消去しますか？"
                    Else
                        pstr = "録画したデータを消去し、" & vbCrLf & pstr
                    End If
                ElseIf intCloseNo = 2 Then
                    pstr = "録画したデータを消去し、" & vbCrLf &
                           "工場出荷時の状態に戻しますか？"
                ElseIf intCloseNo = 3 Then
                    pstr = "パスワードクリア設定を保存しますか？"
                End If

                ' Button2 (No) is the default. Declining resets intDspAbort and the password flag,
                ' and nothing is written.
                If MessageBox.Show(pstr, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    Me.Refresh()
                    ' For a reset or a password clear, the on/off byte at PASADR+&H19 is
                    ' re-encoded for the value &HAA by XOR with bytes &H14 and &H15, the same
                    ' encoding BtnSetPass_Click uses.
                    If bytSetUp_Update(DEF_UOF_PCINIT) = &H55 Or intCloseNo = 3 Then
                        Dim pchk As Byte = &HAA
                        pchk = pchk Xor bytSetUp_Update(DEF_UOF_PASADR + &H14)
                        bytSetUp_Update(DEF_UOF_PASADR + &H19) = pchk Xor bytSetUp_Update(DEF_UOF_PASADR + &H15)
                    End If

                    ' The writer stamps checksums into bytSetUp_Update in place. A failure means
                    ' the sums or the card files could not be handled, and the same buffer is then
                    ' tried on the desktop.
                    If PrFncWriteSetupData(bytSetUp_Update) Then
                        MessageBox.Show("書き込みが終了しました。", "書き込み完了", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Else
                        If PrFncWriteSetupData_DeskTop(bytSetUp_Update) Then
                            MessageBox.Show("SDカードに書き込みができませんでした。" & vbCrLf & vbCrLf &
                               "「setup.dat, setup_b.dat｣をデスクトップに保存しました。" & vbCrLf &
                               "SDカードに上書きコピーしてください。",
                                       "デスクトップに保存しました", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            MessageBox.Show("書き込みができません。", "書き込みNG", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If
                Else
                    ' Clears the value the clear and reset buttons set.
                    intDspAbort = 0 '2024.08
                    If SetUp_PW_Set.blnPwInOK Then
                        SetUp_PW_Set.blnPwInOK = False
                    End If
                End If

            Case CloseReason.ApplicationExitCall
                Console.WriteLine("Application.Exitによる")
                '(キーワード： Application.Exit)
            Case CloseReason.TaskManagerClosing
                Console.WriteLine("タスクマネージャによる")
            Case CloseReason.WindowsShutDown
                Console.WriteLine("OSのシャットダウンによる")
            Case CloseReason.None
                Console.WriteLine("未知の理由")
            Case Else
                Console.WriteLine("それ以外")
        End Select
    End Sub

    ''' <summary>
    ''' Centres the form over Frm_Main, offset 20 pixels to the right.
    ''' </summary>
    Private Sub FrmConfig_v_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Width = 580
        Me.Left = CInt((Frm_Main.Width - Me.Width) / 2) + 20 + Frm_Main.Left
        Me.Top = CInt((Frm_Main.Height - Me.Height) / 2) + Frm_Main.Top
        ' Raised while controls are created and filled, and lowered only after the display
        ' reflects the file.
        blnEvCancel = True

        PrSubSet_CreateCtrl()
        ' pID 0 returns the whole image. On a sum mismatch or a read error a zeroed &H4400-byte
        ' buffer comes back instead, which shows as all settings off.
        bytSetUp = PrFncReadSetupData(0)
        ReDim bytSetUp_Update(bytSetUp.Length - 1)
        Buffer.BlockCopy(bytSetUp, 0, bytSetUp_Update, 0, bytSetUp.Length)

        ' The MiB value feeds PrFncModeComment; a free size of 16000 MiB selects its second tier.
        intDrvSize = CInt(CLng(PuFncGetDrvFree(Sys.strRootDir, 1)) / (1024 * 1024))

        '無効なボタン数を低減する
        Panel2.Visible = False
        Panel8.Visible = False
        Panel11.Visible = False
        Panel12.Visible = False
        Panel13.Visible = False
        Panel14.Visible = False
        Panel15.Visible = False
        Panel17.Visible = False

        '選択済み設定を反映
        PrSubDspRefresh(bytSetUp)
        PrSubSet_Output_SdName()

        ' Resets the close mode and odometer flag after filling the controls, so setting values
        ' during the refresh leaves no request behind.
        intStatus = 0
        intCloseNo = 0
        blnOddCls = False
        blnEvCancel = False

        ' A clear or reset already waiting in the file stops editing. Both arrays are set to
        ' Nothing before Close, so the closing handler takes its warning branch.
        If bytSetUp(DEF_UOF_PCDCLR) = &H55 Or
                   bytSetUp(DEF_UOF_PCINIT) = &H55 Then
            bytSetUp = Nothing
            bytSetUp_Update = Nothing
            bytSetUp = Nothing
            bytSetUp_Update = Nothing
            Me.Close()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The combos must be filled before PrSubDspRefresh assigns SelectedIndex from file bytes. The
    ''' arrays set the index pairing that the shared handlers rely on.
    ''' </summary>
    Private Sub PrSubSet_CreateCtrl()
        PrSubSetItemShockLevel(ComboBox1)
        PrSubSetItemRecMode1(ComboBox2)
        PrSubSetItemRecMode2(ComboBox9)
        PrSubSetItemVolume(ComboBox3)
        PrSubSetItemPULS(ComboBox4)
        PrSubSetItemOIL(ComboBox5)
        PrSubSetItemCheck(ComboBox6)
        PrSubSetItemDSup(ComboBox7)
        PrSubSetItemAlarm(ComboBox8)

        ChkButs = {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5}
        CmbBoxs = {ComboBox3, ComboBox5, ComboBox6, ComboBox7, ComboBox8}
        RadioButs = {RadioButton1, RadioButton2,
            RadioButton3, RadioButton4, RadioButton5, RadioButton6, RadioButton7, RadioButton8,
            RadioButton9, RadioButton10, RadioButton11, RadioButton12, RadioButton13, RadioButton14, RadioButton15, RadioButton16}

        ' Every box starts unchecked, and its combo is disabled; PrSubDspRefresh re-enables those
        ' whose byte is nonzero.
        For i = 0 To ChkButs.Length - 1
            AddHandler ChkButs(i).Click, AddressOf ChkButs_Click
            ChkButs(i).Checked = False
        Next

        For i = 0 To CmbBoxs.Length - 1
            AddHandler CmbBoxs(i).SelectedValueChanged, AddressOf CmbBoxs_SelectedValueChanged
            CmbBoxs(i).Enabled = False
        Next

        For i = 0 To RadioButs.Length - 1
            AddHandler RadioButs(i).Click, AddressOf RadioButs_Click
        Next
    End Sub

    ''' <summary>
    ''' Maps an image onto the controls. It is called with bytSetUp at load and with bytSetUp_Update
    ''' after a factory reset. The selected button of each pair gets SystemColors.Control and its
    ''' partner turns gray.
    ''' </summary>
    Private Sub PrSubDspRefresh(ByVal pbytdata() As Byte)

        ' Any nonzero byte counts as On; PrSubDspGetUpdate writes back exactly 1 or 0.
        If pbytdata(DEF_UOF_SWEVST) <> 0 Then
            RadioButs(0).Checked = True
            RadioButs(0).ForeColor = SystemColors.Control
            RadioButs(1).ForeColor = Color.Gray
        Else
            RadioButs(1).Checked = True
            RadioButs(1).ForeColor = SystemColors.Control
            RadioButs(0).ForeColor = Color.Gray
        End If

        If pbytdata(DEF_UOF_SHEVST) <> 0 Then
            RadioButs(2).Checked = True
            RadioButs(2).ForeColor = SystemColors.Control
            RadioButs(3).ForeColor = Color.Gray
            ComboBox1.Enabled = True
        Else
            RadioButs(3).Checked = True
            RadioButs(3).ForeColor = SystemColors.Control
            RadioButs(2).ForeColor = Color.Gray
            ComboBox1.Enabled = False
        End If

        If pbytdata(DEF_UOF_SPEVST) <> 0 Then
            RadioButs(4).Checked = True
            RadioButs(4).ForeColor = SystemColors.Control
            RadioButs(5).ForeColor = Color.Gray
        Else
            RadioButs(5).Checked = True
            RadioButs(5).ForeColor = SystemColors.Control
            RadioButs(4).ForeColor = Color.Gray
        End If

        If pbytdata(DEF_UOF_ALLREC) <> 0 Then
            RadioButs(6).Checked = True
            RadioButs(6).ForeColor = SystemColors.Control
            RadioButs(7).ForeColor = Color.Gray
        Else
            RadioButs(7).Checked = True
            RadioButs(7).ForeColor = SystemColors.Control
            RadioButs(6).ForeColor = Color.Gray
        End If

        If pbytdata(DEF_UOF_SRECON) <> 0 Then
            RadioButs(8).Checked = True
            RadioButs(8).ForeColor = SystemColors.Control
            RadioButs(9).ForeColor = Color.Gray
        Else
            RadioButs(9).Checked = True
            RadioButs(9).ForeColor = SystemColors.Control
            RadioButs(8).ForeColor = Color.Gray
        End If

        If pbytdata(DEF_UOF_LEDSET) <> 0 Then
            RadioButs(10).Checked = True
            RadioButs(10).ForeColor = SystemColors.Control
            RadioButs(11).ForeColor = Color.Gray
        Else
            RadioButs(11).Checked = True
            RadioButs(11).ForeColor = SystemColors.Control
            RadioButs(10).ForeColor = Color.Gray
        End If

        If pbytdata(DEF_UOF_GPSANA) <> 0 Then
            RadioButs(12).Checked = True
            RadioButs(12).ForeColor = SystemColors.Control
            RadioButs(13).ForeColor = Color.Gray
        Else
            RadioButs(13).Checked = True
            RadioButs(13).ForeColor = SystemColors.Control
            RadioButs(12).ForeColor = Color.Gray
        End If

        If pbytdata(DEF_UOF_ECOMOD) <> 0 Then
            RadioButs(14).Checked = True
            RadioButs(14).ForeColor = SystemColors.Control
            RadioButs(15).ForeColor = Color.Gray
        Else
            RadioButs(15).Checked = True
            RadioButs(15).ForeColor = SystemColors.Control
            RadioButs(14).ForeColor = Color.Gray
        End If

        ' Stored bytes are direct list indexes and must lie within each list, for example 0 to 12
        ' for the shock level.
        ComboBox1.SelectedIndex = pbytdata(DEF_UOF_SHKLEV)
        ComboBox2.SelectedIndex = pbytdata(DEF_UOF_RECSIZ)
        ' RECFLM is stored 1-based: a byte of 1 selects "11fps" at index 0, and 2 selects "22fps".
        ComboBox9.SelectedIndex = pbytdata(DEF_UOF_RECFLM) - 1
        ComboBox4.SelectedIndex = pbytdata(DEF_UOF_CPULST)
        ' SelectedIndex is set before the check box. The change handler may untick the box for 0,
        ' and a nonzero value then ticks it again.
        CmbBoxs(0).SelectedIndex = pbytdata(DEF_UOF_VOLSET)
        If pbytdata(DEF_UOF_VOLSET) <> 0 Then
            ChkButs(0).Checked = True
            CmbBoxs(0).Enabled = True
        End If
        CmbBoxs(1).SelectedIndex = pbytdata(DEF_UOF_OILCHG)
        If pbytdata(DEF_UOF_OILCHG) <> 0 Then
            ChkButs(1).Checked = True
            CmbBoxs(1).Enabled = True
        End If
        CmbBoxs(2).SelectedIndex = pbytdata(DEF_UOF_12TSET)
        If pbytdata(DEF_UOF_12TSET) <> 0 Then
            ChkButs(2).Checked = True
            CmbBoxs(2).Enabled = True
        End If
        CmbBoxs(3).SelectedIndex = pbytdata(DEF_UOF_SAFEST)
        If pbytdata(DEF_UOF_SAFEST) <> 0 Then
            ChkButs(3).Checked = True
            CmbBoxs(3).Enabled = True
        End If
        CmbBoxs(4).SelectedIndex = pbytdata(DEF_UOF_SPDALM)
        If pbytdata(DEF_UOF_SPDALM) <> 0 Then
            ChkButs(4).Checked = True
            CmbBoxs(4).Enabled = True
        Else
            ' A speed alarm of OFF also forces the speed-event pair to Off, overriding the SPEVST
            ' choice made above.
            RadioButs(5).Checked = True
            RadioButs(5).ForeColor = SystemColors.Control
            RadioButs(4).ForeColor = Color.Gray
        End If
        ' Example: a stored 123456 shows as "123.46 Km".
        Label19.Text = (BitConverter.ToInt32(pbytdata, DEF_UOF_OILODO) / 1000).ToString("###0.00") & " Km"
    End Sub

    ''' <summary>
    ''' Inverse of PrSubDspRefresh. Only the On button of each pair is read, and every combo index
    ''' is stored as one byte.
    ''' </summary>
    Private Sub PrSubDspGetUpdate()
        If RadioButs(0).Checked = True Then bytSetUp_Update(DEF_UOF_SWEVST) = &H1 Else bytSetUp_Update(DEF_UOF_SWEVST) = &H0
        If RadioButs(2).Checked = True Then bytSetUp_Update(DEF_UOF_SHEVST) = &H1 Else bytSetUp_Update(DEF_UOF_SHEVST) = &H0
        If RadioButs(4).Checked = True Then bytSetUp_Update(DEF_UOF_SPEVST) = &H1 Else bytSetUp_Update(DEF_UOF_SPEVST) = &H0
        If RadioButs(6).Checked = True Then bytSetUp_Update(DEF_UOF_ALLREC) = &H1 Else bytSetUp_Update(DEF_UOF_ALLREC) = &H0
        If RadioButs(8).Checked = True Then bytSetUp_Update(DEF_UOF_SRECON) = &H1 Else bytSetUp_Update(DEF_UOF_SRECON) = &H0
        If RadioButs(10).Checked = True Then bytSetUp_Update(DEF_UOF_LEDSET) = &H1 Else bytSetUp_Update(DEF_UOF_LEDSET) = &H0
        If RadioButs(12).Checked = True Then bytSetUp_Update(DEF_UOF_GPSANA) = &H1 Else bytSetUp_Update(DEF_UOF_GPSANA) = &H0
        If RadioButs(14).Checked = True Then bytSetUp_Update(DEF_UOF_ECOMOD) = &H1 Else bytSetUp_Update(DEF_UOF_ECOMOD) = &H0

        ' An index of -1 would not fit a Byte, so each combo must have a selection here.
        bytSetUp_Update(DEF_UOF_SHKLEV) = ComboBox1.SelectedIndex
        bytSetUp_Update(DEF_UOF_RECSIZ) = ComboBox2.SelectedIndex
        ' Adds back the 1 that PrSubDspRefresh subtracted.
        bytSetUp_Update(DEF_UOF_RECFLM) = ComboBox9.SelectedIndex + 1
        bytSetUp_Update(DEF_UOF_CPULST) = ComboBox4.SelectedIndex
        bytSetUp_Update(DEF_UOF_VOLSET) = CmbBoxs(0).SelectedIndex
        bytSetUp_Update(DEF_UOF_OILCHG) = CmbBoxs(1).SelectedIndex
        bytSetUp_Update(DEF_UOF_12TSET) = CmbBoxs(2).SelectedIndex
        bytSetUp_Update(DEF_UOF_SAFEST) = CmbBoxs(3).SelectedIndex
        bytSetUp_Update(DEF_UOF_SPDALM) = CmbBoxs(4).SelectedIndex

        ' Zeroes the four odometer bytes only if the clear button was pressed during this session.
        If blnOddCls = True Then
            bytSetUp_Update(DEF_UOF_OILODO) = 0
            bytSetUp_Update(DEF_UOF_OILODO + 1) = 0
            bytSetUp_Update(DEF_UOF_OILODO + 2) = 0
            bytSetUp_Update(DEF_UOF_OILODO + 3) = 0
        End If
    End Sub

    ''' <summary>
    ''' Decodes the name area as UTF-16 LE. The baseline is taken from the text box after
    ''' assignment, so the close comparison sees the same form of the string.
    ''' </summary>
    Private Sub PrSubSet_Output_SdName()
        Dim byt(500) As Byte
        Buffer.BlockCopy(bytSetUp, DEF_UOF_SDNADR, byt, 0, 500)
        Dim str As String = System.Text.Encoding.Unicode.GetString(byt)
        txtSdName.Text = str
        strSave_SdName = txtSdName.Text
        byt = Nothing
    End Sub

    ''' <summary>
    ''' Clears the name area, then stores the name as UTF-16. The length is capped at &amp;H20
    ''' Shift_JIS bytes: 16 kanji (32 bytes) are stored as 32 UTF-16 bytes, and 32 ASCII characters
    ''' as 64.
    ''' </summary>
    Private Sub PrSubGet_Input_SdName()
        Dim byt(500) As Byte
        Array.Clear(byt, 0, byt.Length)
        Buffer.BlockCopy(byt, 0, bytSetUp_Update, DEF_UOF_SDNADR, byt.Length)
        byt = Nothing

        Dim str As String
        ' The key filter blocks typing past the cap, but the name is still truncated here before
        ' it is stored.
        If mLenB(txtSdName.Text) <= &H20 Then
            str = txtSdName.Text
        Else
            str = mMidB(txtSdName.Text, 0, &H20)
            ' Cutting at &H20 bytes can split a two-byte character, so the decoded text is no
            ' longer a prefix of the input; one byte less then ends on a character boundary.
            If Not txtSdName.Text.StartsWith(str, StringComparison.Ordinal) Then str = mMidB(txtSdName.Text, 0, &H1F)
        End If
        byt = System.Text.Encoding.Unicode.GetBytes(str)
        Buffer.BlockCopy(byt, 0, bytSetUp_Update, DEF_UOF_SDNADR, byt.Length)
    End Sub

    ''' <summary>
    ''' Length in Shift_JIS bytes, so a kanji counts 2 and ASCII counts 1.
    ''' </summary>
    Private Function mLenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Substring by Shift_JIS byte offset and count; the result depends on where the cut falls, as
    ''' shown in PrSubGet_Input_SdName.
    ''' </summary>
    Private Function mMidB(ByVal stTarget As String, ByVal iStart As Integer, ByVal iByteSize As Integer) As String
        Dim objEnc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim bytTarget() As Byte = objEnc.GetBytes(stTarget)

        Return objEnc.GetString(bytTarget, iStart, iByteSize)
    End Function


    Private Sub Btn_Close_Click(sender As Object, e As EventArgs) Handles Btn_Close.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only shows zero and sets the flag; the stored odometer stays unchanged until the close
    ''' handler reads the controls back.
    ''' </summary>
    Private Sub BtnClrOdd_Click(sender As Object, e As EventArgs) Handles BtnClrOdd.Click
        Label19.Text = "0.00 Km"
        blnOddCls = True
    End Sub

    ''' <summary>
    ''' Finds the paired combo by index. Ticking it selects index 1, the first non-OFF entry;
    ''' unticking returns it to OFF, which also fires CmbBoxs_SelectedValueChanged.
    ''' </summary>
    Private Sub ChkButs_Click(sender As Object, e As EventArgs)
        For i = 0 To ChkButs.Length - 1
            If ChkButs(i).Equals(sender) Then
                If ChkButs(i).Checked = True Then
                    CmbBoxs(i).SelectedIndex = 1
                    CmbBoxs(i).Enabled = True
                Else
                    CmbBoxs(i).SelectedIndex = 0
                    CmbBoxs(i).Enabled = False
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Picking OFF (index 0) in a paired combo unticks its check box and disables the combo,
    ''' keeping the pair consistent.
    ''' </summary>
    Private Sub CmbBoxs_SelectedValueChanged(sender As Object, e As EventArgs)
        For i = 0 To CmbBoxs.Length - 1
            If CmbBoxs(i).Equals(sender) Then
                If CmbBoxs(i).SelectedIndex = 0 Then
                    CmbBoxs(i).Enabled = False
                    ChkButs(i).Checked = False
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' When a button is switched Off and every Off button would then be checked, the click is
    ''' undone. For the first four pairs (ClickNo &lt; 8), changing the state read from the file
    ''' requires confirming a recording-data clear.
    ''' </summary>
    Private Sub RadioButs_Click(sender As Object, e As EventArgs)
        Dim ClickNo As Integer
        Dim blnAlmSet As Boolean = False
        ' If the sender is not found or is not checked, the loop ends with ClickNo = 16 and the
        ' section after it does nothing.
        For ClickNo = 0 To RadioButs.Length - 1
            If RadioButs(ClickNo).Equals(sender) Then
                If RadioButs(ClickNo).Checked = True Then
                    If ClickNo Mod 2 = 0 Then
                        RadioButs(ClickNo).ForeColor = SystemColors.Control
                        RadioButs(ClickNo + 1).ForeColor = Color.Gray

                        ' Shock On enables the level combo. Speed-event On sets the speed alarm to
                        ' index 10 ("100km/h") if the alarm was off, and blnAlmSet remembers this
                        ' so a declined prompt can undo it.
                        If ClickNo = 2 Then
                            ComboBox1.Enabled = True
                        ElseIf ClickNo = 4 Then
                            If ChkButs(4).Checked = False Then
                                blnAlmSet = True
                                ChkButs(4).Checked = True
                                CmbBoxs(4).SelectedIndex = 10
                                CmbBoxs(4).Enabled = True
                            End If
                        End If
                    Else
                        RadioButs(ClickNo).ForeColor = SystemColors.Control
                        RadioButs(ClickNo - 1).ForeColor = Color.Gray

                        ' Checks Off buttons 1, 3, 5 and 7; pintNo is not used.
                        If PrSubChkRadioButs_AllOff(ClickNo) Then
                            MessageBox.Show("再生設定をすべてOFFすることはできません。", "注意", MessageBoxButtons.OK, MessageBoxIcon.Warning,
                                            MessageBoxDefaultButton.Button1)
                            RadioButs(ClickNo).ForeColor = Color.Gray
                            RadioButs(ClickNo - 1).ForeColor = SystemColors.Control
                            RadioButs(ClickNo - 1).Checked = True
                            Exit Sub
                        End If
                    End If
                    Exit For
                End If
            End If
        Next
        ' The compare is against bytSetUp (the file as loaded), not the working copy. Returning a
        ' pair to its loaded state needs no prompt; for example, a file with SHEVST=1 and a click
        ' on index 3 prompts.
        If ClickNo < 8 Then
            If ClickNo Mod 2 = 0 Then 'On側を選択された
                If ClickNo = 0 Then
                    If bytSetUp(DEF_UOF_SWEVST) = 1 Then Exit Sub
                ElseIf ClickNo = 2 Then
                    If bytSetUp(DEF_UOF_SHEVST) = 1 Then Exit Sub
                ElseIf ClickNo = 4 Then
                    If bytSetUp(DEF_UOF_SPEVST) = 1 Then Exit Sub
                ElseIf ClickNo = 6 Then
                    If bytSetUp(DEF_UOF_ALLREC) = 1 Then Exit Sub
                End If
            Else 'Off側を選択された
                If ClickNo = 1 Then
                    If bytSetUp(DEF_UOF_SWEVST) = 0 Then Exit Sub
                ElseIf ClickNo = 3 Then
                    If bytSetUp(DEF_UOF_SHEVST) = 0 Then Exit Sub
                ElseIf ClickNo = 5 Then
                    If bytSetUp(DEF_UOF_SPEVST) = 0 Then Exit Sub
                ElseIf ClickNo = 7 Then
                    If bytSetUp(DEF_UOF_ALLREC) = 0 Then Exit Sub
                End If
            End If

            ' Yes raises the data clear flag in the working copy. It stays raised even if the pair
            ' is later switched back.
            If MessageBox.Show("設定変更を行うと録画データが消去されます。", "注意", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                bytSetUp_Update(DEF_UOF_PCDCLR) = &H55
                If ClickNo = 3 Then
                    ComboBox1.Enabled = False
                End If
            Else
                ' Declining restores the partner button and colours. The alarm undo sets index 0,
                ' which through the combo handler also unticks and disables its check box.
                If ClickNo Mod 2 = 0 Then
                    RadioButs(ClickNo + 1).Checked = True
                    RadioButs(ClickNo + 1).ForeColor = SystemColors.Control
                    RadioButs(ClickNo).ForeColor = Color.Gray
                Else
                    RadioButs(ClickNo - 1).Checked = True
                    RadioButs(ClickNo - 1).ForeColor = SystemColors.Control
                    RadioButs(ClickNo).ForeColor = Color.Gray
                End If
                If ClickNo = 2 Then
                    ComboBox1.Enabled = False
                End If
                If blnAlmSet Then
                    CmbBoxs(4).SelectedIndex = 0
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the Off buttons of all four recording pairs are checked.
    ''' </summary>
    Private Function PrSubChkRadioButs_AllOff(ByVal pintNo As Integer) As Boolean
        PrSubChkRadioButs_AllOff = False
        For i = 1 To 7 Step 2
            If RadioButs(i).Checked = False Then
                Exit Function
            End If
        Next
        PrSubChkRadioButs_AllOff = True
    End Function

    ''' <summary>
    ''' PassKey is &amp;HFFFF while FrmID runs modally, with this form disabled, and is reset to 0
    ''' afterwards. On success a new password area is built and placed in the working copy.
    ''' </summary>
    Private Sub BtnSetPass_Click(sender As Object, e As EventArgs) Handles BtnSetPass.Click
        With SetUp_PW_Set
            .blnPwInOK = False
            .PassKey = &HFFFF
            Me.Enabled = False
            FrmID.ShowDialog()
            Me.Enabled = True
            FrmID.Dispose()

            .PassKey = 0

            If .blnPwInOK = True Then
                ' 513 bytes, starting with the current block from DEF_UOF_PASADR.
                Dim pwArea(2 * &H100) As Byte
                Buffer.BlockCopy(bytSetUp, DEF_UOF_PASADR, pwArea, 0, pwArea.Length)
                ' Absolute offsets &H1BF4, &H1B94 and &H1AC8 are area offsets &H1F4, &H194 and
                ' &HC8.
                Dim PsKey As UInt32 = BitConverter.ToUInt32(bytSetUp, &H1BF4)

                PsKey = PsKey Xor BitConverter.ToUInt32(bytSetUp, &H1B94)

                PsKey = PsKey Xor BitConverter.ToUInt32(bytSetUp, &H1AC8)

                ' Replaces the first 512 bytes with cryptographic random bytes.
                PrSubSetRandomVal(pwArea)

                ' The new word at &H1F4 is the old XOR of &H1F4, &H194 and &HC8, further XORed
                ' with the new words at &H194 and &HC8. So the XOR of the three words keeps its
                ' value across the re-randomisation.
                PsKey = PsKey Xor BitConverter.ToUInt32(pwArea, &H194)
                PsKey = PsKey Xor BitConverter.ToUInt32(pwArea, &HC8)

                Buffer.BlockCopy(BitConverter.GetBytes(PsKey), 0, pwArea, &H1F8 - 4 * 1, 4)

                ' The word at area offset &H1F8 is carried over unchanged, and the first word is
                ' set to &H80.
                PsKey = BitConverter.ToUInt32(bytSetUp, &H1BF8)
                Buffer.BlockCopy(BitConverter.GetBytes(PsKey), 0, pwArea, &H1FC - 4 * 1, 4)

                PsKey = &H80
                Buffer.BlockCopy(BitConverter.GetBytes(PsKey), 0, pwArea, 0, 4)

                ' Each stored byte is a value XORed with two area bytes; XOR with the same bytes
                ' restores it. Example: &H55 with &H10 and &H03 is stored as &H46.
                Dim sw As Byte = .PWOnOff
                sw = sw Xor pwArea(&H14)
                pwArea(&H19) = sw Xor pwArea(&H15)

                ' The four password bytes are stored only when PWOnOff is &H55. Each uses its own
                ' random byte together with byte &H15, at separate offsets.
                If .PWOnOff = &H55 Then
                    sw = .PWord01
                    sw = sw Xor pwArea(&H12E)
                    pwArea(&H76) = sw Xor pwArea(&H15)

                    sw = .PWord02
                    sw = sw Xor pwArea(&H16)
                    pwArea(&HDB) = sw Xor pwArea(&H15)

                    sw = .PWord03
                    sw = sw Xor pwArea(&H6E)
                    pwArea(&H1BC) = sw Xor pwArea(&H15)

                    sw = .PWord04
                    sw = sw Xor pwArea(&HEA)
                    pwArea(&H1C7) = sw Xor pwArea(&H15)
                End If

                ' Copies the full 513-byte buffer back at DEF_UOF_PASADR.
                Buffer.BlockCopy(pwArea, 0, bytSetUp_Update, DEF_UOF_PASADR, pwArea.Length)
                ' A second entry would re-randomise the area, so the button is disabled after one
                ' success.
                BtnSetPass.Enabled = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Raises all three reset flags, loads the defaults, clears 501 bytes at &amp;H600, shows the
    ''' defaults, then closes with mode 2 so the close handler asks before anything is written.
    ''' </summary>
    Private Sub BtnSetInit_Click(sender As Object, e As EventArgs) Handles BtnSetInit.Click
        bytSetUp_Update(DEF_UOF_PCDCLR) = &H55
        bytSetUp_Update(DEF_UOF_PULCHG) = &H55
        bytSetUp_Update(DEF_UOF_PCINIT) = &H55

        PrSubSetInitSetting()

        Dim pArea(500) As Byte
        Array.Clear(pArea, 0, pArea.Length)
        Buffer.BlockCopy(pArea, 0, bytSetUp_Update, &H600, pArea.Length)
        pArea = Nothing

        ' The controls show the defaults so that PrSubDspGetUpdate at close reads back the same
        ' values instead of the old ones.
        PrSubDspRefresh(bytSetUp_Update)
        ' Unless the stored name was already empty, this differs from the saved name, so an empty
        ' name is written at close.
        txtSdName.Text = Nothing

        ' Value 2 goes to intDspAbort, which this form otherwise sets to 1 for a data clear and to
        ' 0 when a save is declined.
        intDspAbort = 2
        intCloseNo = 2
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes fixed values into the working copy only; the controls are refreshed separately by the
    ''' caller.
    ''' </summary>
    Private Sub PrSubSetInitSetting()

        bytSetUp_Update(DEF_UOF_ALLREC) = &H1                        '常時録画ON
        bytSetUp_Update(DEF_UOF_SHEVST) = &H1                        'ショック設定ON
        bytSetUp_Update(DEF_UOF_SHKLEV) = &H4
        bytSetUp_Update(DEF_UOF_SWEVST) = &H1 'スイッチイベント
        bytSetUp_Update(DEF_UOF_SPEVST) = &H0 '速度超過
        bytSetUp_Update(DEF_UOF_RECSIZ) = &H1                        'HDサイズ
        bytSetUp_Update(DEF_UOF_RECFLM) = &H1
        bytSetUp_Update(DEF_UOF_SRECON) = &H1
        bytSetUp_Update(DEF_UOF_VOLSET) = &H5                        '音声初期設定
        bytSetUp_Update(DEF_UOF_CPULST) = &H8                        'PULS判定
        bytSetUp_Update(DEF_UOF_LEDSET) = &H0                        '威嚇LED OFF
        bytSetUp_Update(DEF_UOF_OILCHG) = &H0              'オイル交換OFF
        bytSetUp_Update(DEF_UOF_12TSET) = &H0              '12か月点検 OFF
        bytSetUp_Update(DEF_UOF_SAFEST) = &H0 '安全運転
        bytSetUp_Update(DEF_UOF_GPSANA) = &H0 'GPS音声
        bytSetUp_Update(DEF_UOF_SPDALM) = &H0
        bytSetUp_Update(DEF_UOF_ECOMOD) = &H0                        'ECOMODE

        ' &HFF in OILANA and 12TANA matches the reset the close handler applies when those
        ' intervals change.
        bytSetUp_Update(DEF_UOF_OILANA) = &HFF
        bytSetUp_Update(DEF_UOF_OILODO + 0) = &H0          'ｵｲﾙ交換距離
        bytSetUp_Update(DEF_UOF_OILODO + 1) = &H0
        bytSetUp_Update(DEF_UOF_OILODO + 2) = &H0
        bytSetUp_Update(DEF_UOF_OILODO + 3) = &H0
        bytSetUp_Update(DEF_UOF_12TANA) = &HFF              'INITIAL 12ヶ月点検
        ' Sets byte &H33 to &HFF and zeroes ten bytes each from &H34 and from &H40.
        bytSetUp_Update(&H33) = &HFF

        For i = 0 To 9
            bytSetUp_Update(&H34 + i) = &H0
            bytSetUp_Update(&H40 + i) = &H0
        Next
    End Sub

    ''' <summary>
    ''' Only marks the clear. The write waits for the close handler, which prefixes its prompt with
    ''' the data clear question.
    ''' </summary>
    Private Sub BtnSetDataClr_Click(sender As Object, e As EventArgs) Handles BtnSetDataClr.Click
        bytSetUp_Update(DEF_UOF_PCDCLR) = &H55
        intDspAbort = 1 '2024.08

        intCloseNo = 1
        BtnSetDataClr.Enabled = False
    End Sub

    ''' <summary>
    ''' Marks a clear and closes with mode 3, so the close prompt asks to save the password clear
    ''' and the on/off byte is re-encoded with &amp;HAA.
    ''' </summary>
    Public Sub PuSubSetPassNG_Clr()
        bytSetUp_Update(DEF_UOF_PCDCLR) = &H55
        intCloseNo = 3
        Me.Close()
    End Sub

    ''' <summary>
    ''' Overwrites the first 512 bytes of the target, so the array must hold at least 512 bytes.
    ''' </summary>
    Private Sub PrSubSetRandomVal(ByRef pbytSet() As Byte)
        Dim rndBuf(511) As Byte
        Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
            rng.GetBytes(rndBuf)
        End Using
        Buffer.BlockCopy(rndBuf, 0, pbytSet, 0, rndBuf.Length)
    End Sub

    ''' <summary>
    ''' Adds the little-endian UInt32 words from pFrom up to but not including pTo, adds 1, and
    ''' keeps the low 32 bits. Example: the words 1 and 2 give 4. The matching sum is stored at pTo.
    ''' </summary>
    Public Function PuFncAddSum(ByVal bytData() As Byte, ByVal pFrom As Integer, ByVal pTo As Integer) As UInt32
        Dim uvalSum As Long = 0
        ' A Long accumulator avoids overflow while summing.
        For i As Integer = pFrom To pTo - 4 Step 4
            uvalSum = uvalSum + BitConverter.ToUInt32(bytData, i)
        Next
        uvalSum = uvalSum + 1
        ' The first four little-endian bytes of the Long are its low 32 bits, so a carry past 2^32
        ' is dropped.
        PuFncAddSum = BitConverter.ToUInt32(BitConverter.GetBytes(uvalSum), 0)
    End Function

    ''' <summary>
    ''' Drops characters that are not allowed in Windows file names, and any new key once the name
    ''' reaches &amp;H20 Shift_JIS bytes. Backspace passes either way.
    ''' </summary>
    Private Sub txtSdName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSdName.KeyPress
        Select Case e.KeyChar
            Case ControlChars.Back
                ' バックスペースは許可
                Exit Sub
            Case """"c, "*"c, "/"c, ":"c, "<"c, ">"c, "?"c, "\"c, "|"c
                e.Handled = True  'キー入力を無効にする
                Exit Sub
        End Select

        If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(txtSdName.Text) >= &H20 Then
            '文字数制限
            e.Handled = True  'キー入力を無効にする
        End If
    End Sub

    ''' <summary>
    ''' Applies only while the loaded pulse setting is 8 ("オート"). CARPUL values 1 to 7 map to the
    ''' same counts as list entries 1 to 7, and PULCHG = &amp;H55 overrides with "判定中".
    ''' </summary>
    Private Sub Label9_MouseHover(sender As Object, e As EventArgs) Handles Label9.MouseHover
        If bytSetUp(DEF_UOF_CPULST) = &H8 Then
            Dim pval As String
            Select Case bytSetUp(DEF_UOF_CARPUL)
                Case = 1
                    pval = " 2パルス"
                Case = 2
                    pval = " 4パルス"
                Case = 3
                    pval = " 6パルス"
                Case = 4
                    pval = " 8パルス"
                Case = 5
                    pval = "16パルス"
                Case = 6
                    pval = "20パルス"
                Case = 7
                    pval = "25パルス"
                Case = 8
                    pval = "判定中"
                Case Else
                    pval = "車速パルス"
            End Select
            If bytSetUp(DEF_UOF_PULCHG) = &H55 Then
                pval = "判定中"
            End If
            Label9.Text = pval
        End If
    End Sub

    ''' <summary>
    ''' Same mapping as Label9_MouseHover, so the hint also appears over the panel.
    ''' </summary>
    Private Sub Panel9_MouseHover(sender As Object, e As EventArgs) Handles Panel9.MouseHover
        If bytSetUp(DEF_UOF_CPULST) = &H8 Then
            Dim pval As String
            Select Case bytSetUp(DEF_UOF_CARPUL)
                Case = 1
                    pval = " 2パルス"
                Case = 2
                    pval = " 4パルス"
                Case = 3
                    pval = " 6パルス"
                Case = 4
                    pval = " 8パルス"
                Case = 5
                    pval = "16パルス"
                Case = 6
                    pval = "20パルス"
                Case = 7
                    pval = "25パルス"
                Case = 8
                    pval = "判定中"
                Case Else
                    pval = "車速パルス"
            End Select
            If bytSetUp(DEF_UOF_PULCHG) = &H55 Then
                pval = "判定中"
            End If
            Label9.Text = pval
        End If
    End Sub

    ''' <summary>
    ''' Restores the caption the hover handlers replaced.
    ''' </summary>
    Private Sub Panel9_MouseLeave(sender As Object, e As EventArgs) Handles Panel9.MouseLeave
        Label9.Text = "車速パルス"
    End Sub

    ''' <summary>
    ''' A UInt64 at &amp;H98 divided by 43200000, shown as a percentage capped at 100. Example:
    ''' 432000000 shows "10%", and 8640000000 (200) shows "100%".
    ''' </summary>
    Private Sub Label10_MouseHover(sender As Object, e As EventArgs) Handles Label10.MouseHover
        Dim pval As String
        Dim backv As Double = BitConverter.ToUInt64(bytSetUp, &H98) / 43200000 '通電速度

        If backv >= 100 Then
            backv = 100
        End If
        pval = backv.ToString("##0") & "%"
        Label10.Text = pval
    End Sub

    ''' <summary>
    ''' Same computation as Label10_MouseHover, for the surrounding panel.
    ''' </summary>
    Private Sub Panel10_MouseHover(sender As Object, e As EventArgs) Handles Panel10.MouseHover
        Dim pval As String
        Dim backv As Double = BitConverter.ToUInt64(bytSetUp, &H98) / 43200000 '通電速度
        If backv >= 100 Then
            backv = 100
        End If
        pval = backv.ToString("##0") & "%"
        Label10.Text = pval
    End Sub

    Private Sub Panel10_MouseLeave(sender As Object, e As EventArgs) Handles Panel10.MouseLeave
        Label10.Text = "威嚇LED"
    End Sub

    ''' <summary>
    ''' Verifies the block sums in file order, then returns the block chosen by pID. Any exception,
    ''' such as a missing or short file, also gives a zeroed &amp;H4400-byte buffer.
    ''' </summary>
    Private Function PrFncReadSetupData(ByVal pID As Integer) As Byte()
        Try
            Dim buf() As Byte = IO.File.ReadAllBytes(Sys.strRootDir & "setup.dat")

            ' Only the first three block sums are checked. A mismatch returns a zeroed buffer of
            ' the full file size instead of the file.
            If PuFncAddSum(buf, 0, DEF_UOF_PASADR - &H4 + 0) <> BitConverter.ToUInt32(buf, DEF_UOF_PASADR - &H4 + 0) Then
                Return New Byte(&H43FF) {} 'NG
            End If

            If PuFncAddSum(buf, DEF_UOF_PASADR, DEF_UOF_LOGADR - &H4 + 0) <> BitConverter.ToUInt32(buf, DEF_UOF_LOGADR - &H4 + 0) Then
                Return New Byte(&H43FF) {} 'NG
            End If

            If PuFncAddSum(buf, DEF_UOF_LOGADR, DEF_UOF_SDNADR - &H4 + 0) <> BitConverter.ToUInt32(buf, DEF_UOF_SDNADR - &H4 + 0) Then
                Return New Byte(&H43FF) {} 'NG
            End If

            ' 0 is the whole file, 1 the password block, 2 the name block up to &H43FF, and 3 the
            ' log block. Any other pID leaves both bounds at 0 and returns one byte.
            Dim FrAdr, ToAdr As Integer
            Select Case pID
                Case 0
                    FrAdr = 0
                    ToAdr = buf.Length - 1
                Case 1
                    FrAdr = DEF_UOF_PASADR
                    ToAdr = DEF_UOF_LOGADR - 1
                Case 2
                    FrAdr = DEF_UOF_SDNADR
                    ToAdr = &H43FF
                Case 3
                    FrAdr = DEF_UOF_LOGADR
                    ToAdr = DEF_UOF_SDNADR - 1
            End Select

            Dim retByt(ToAdr - FrAdr) As Byte
            Buffer.BlockCopy(buf, FrAdr, retByt, 0, ToAdr - FrAdr + 1)
            Return retByt
        Catch ex As Exception
            PrFncReadSetupData = New Byte(&H43FF) {}
        End Try
    End Function

    ''' <summary>
    ''' Writes each block's sum into its last 4 bytes in place, checks it, then writes the identical
    ''' image to setup.dat and setup_b.dat. The caller's buffer keeps the new sums.
    ''' </summary>
    Private Function PrFncWriteSetupData(ByVal pbytData() As Byte) As Boolean
        PrFncWriteSetupData = False
        ' The blocks do not overlap each other's sum slots, so each sum is independent of the
        ' others.
        Buffer.BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, &H0, DEF_UOF_PASADR - &H4 + 0)), 0, pbytData, DEF_UOF_PASADR - &H4 + 0, &H4)

        If PuFncAddSum(pbytData, &H0, DEF_UOF_PASADR - &H4 + 0) <> BitConverter.ToUInt32(pbytData, DEF_UOF_PASADR - &H4 + 0) Then
            Exit Function
        End If
        Buffer.BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, DEF_UOF_PASADR, DEF_UOF_LOGADR - &H4 + 0)), 0, pbytData, DEF_UOF_LOGADR - &H4 + 0, &H4)

        If PuFncAddSum(pbytData, DEF_UOF_PASADR, DEF_UOF_LOGADR - &H4 + 0) <> BitConverter.ToUInt32(pbytData, DEF_UOF_LOGADR - &H4 + 0) Then
            Exit Function
        End If
        Buffer.BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, DEF_UOF_LOGADR, DEF_UOF_SDNADR - &H4)), 0, pbytData, DEF_UOF_SDNADR - &H4, &H4)

        If PuFncAddSum(pbytData, DEF_UOF_LOGADR, DEF_UOF_SDNADR - &H4) <> BitConverter.ToUInt32(pbytData, DEF_UOF_SDNADR - &H4) Then
            Exit Function
        End If
        Buffer.BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, DEF_UOF_SDNADR, &H43FC)), 0, pbytData, &H43FC, &H4)

        If PuFncAddSum(pbytData, DEF_UOF_SDNADR, &H43FC) <> BitConverter.ToUInt32(pbytData, &H43FC) Then
            Exit Function
        End If

        Dim savebuf(pbytData.Length - 1) As Byte
        Buffer.BlockCopy(pbytData, 0, savebuf, 0, pbytData.Length)
        Try
            Dim defSetup As String = Sys.strRootDir & "setup.dat"
            Dim defSetup_b As String = Sys.strRootDir & "setup_b.dat"
            ' GetAttributes throws when either file is missing, which returns False and triggers
            ' the desktop fallback.
            Dim pFileAttributes1 As IO.FileAttributes = IO.File.GetAttributes(defSetup)
            Dim pFileAttributes2 As IO.FileAttributes = IO.File.GetAttributes(defSetup_b)
            pFileAttributes1 = pFileAttributes1 And Not IO.FileAttributes.ReadOnly
            pFileAttributes2 = pFileAttributes2 And Not IO.FileAttributes.ReadOnly
            IO.File.SetAttributes(defSetup, pFileAttributes1)
            IO.File.SetAttributes(defSetup_b, pFileAttributes2)

            ' Read-only is cleared before writing and set again afterwards on both files.
            IO.File.WriteAllBytes(defSetup, savebuf)
            IO.File.WriteAllBytes(defSetup_b, savebuf)

            pFileAttributes1 = IO.File.GetAttributes(defSetup)
            pFileAttributes1 = pFileAttributes1 Or IO.FileAttributes.ReadOnly
            pFileAttributes2 = IO.File.GetAttributes(defSetup_b)
            pFileAttributes2 = pFileAttributes2 Or IO.FileAttributes.ReadOnly
            IO.File.SetAttributes(defSetup, pFileAttributes1)
            IO.File.SetAttributes(defSetup_b, pFileAttributes2)

            PrFncWriteSetupData = True
        Catch
        End Try
        ' The 200 ms pause runs after both success and failure.
        System.Threading.Thread.Sleep(200)

    End Function


    ''' <summary>
    ''' Uses the same stamping as PrFncWriteSetupData. A failed file write returns False.
    ''' </summary>
    Private Function PrFncWriteSetupData_DeskTop(ByVal pbytData() As Byte) As Boolean
        PrFncWriteSetupData_DeskTop = False
        Buffer.BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, &H0, DEF_UOF_PASADR - &H4 + 0)), 0, pbytData, DEF_UOF_PASADR - &H4 + 0, &H4)

        If PuFncAddSum(pbytData, &H0, DEF_UOF_PASADR - &H4 + 0) <> BitConverter.ToUInt32(pbytData, DEF_UOF_PASADR - &H4 + 0) Then
            Exit Function
        End If
        Buffer.BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, DEF_UOF_PASADR, DEF_UOF_LOGADR - &H4 + 0)), 0, pbytData, DEF_UOF_LOGADR - &H4 + 0, &H4)

        If PuFncAddSum(pbytData, DEF_UOF_PASADR, DEF_UOF_LOGADR - &H4 + 0) <> BitConverter.ToUInt32(pbytData, DEF_UOF_LOGADR - &H4 + 0) Then
            Exit Function
        End If
        Buffer.BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, DEF_UOF_LOGADR, DEF_UOF_SDNADR - &H4)), 0, pbytData, DEF_UOF_SDNADR - &H4, &H4)

        If PuFncAddSum(pbytData, DEF_UOF_LOGADR, DEF_UOF_SDNADR - &H4) <> BitConverter.ToUInt32(pbytData, DEF_UOF_SDNADR - &H4) Then
            Exit Function
        End If
        Buffer.BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, DEF_UOF_SDNADR, &H43FC)), 0, pbytData, &H43FC, &H4)

        If PuFncAddSum(pbytData, DEF_UOF_SDNADR, &H43FC) <> BitConverter.ToUInt32(pbytData, &H43FC) Then
            Exit Function
        End If

        Dim savebuf(pbytData.Length - 1) As Byte
        Buffer.BlockCopy(pbytData, 0, savebuf, 0, pbytData.Length)
        Try
        'デスクトップへ書く
        Dim defSetup As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\setup.dat"
        Dim defSetup_b As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\setup_b.dat"
        Dim pFileAttributes1 As IO.FileAttributes
        ' Read-only is cleared only on files that already exist; new files are created by
        ' WriteAllBytes and marked read-only below.
        If IO.File.Exists(defSetup) Then 'ファイルが存在する時
            pFileAttributes1 = IO.File.GetAttributes(defSetup)
            pFileAttributes1 = pFileAttributes1 And Not IO.FileAttributes.ReadOnly
            IO.File.SetAttributes(defSetup, pFileAttributes1)
        End If
        Dim pFileAttributes2 As IO.FileAttributes
        If IO.File.Exists(defSetup_b) Then 'ファイルが存在する時
            pFileAttributes2 = IO.File.GetAttributes(defSetup_b)
            pFileAttributes2 = pFileAttributes2 And Not IO.FileAttributes.ReadOnly
            IO.File.SetAttributes(defSetup_b, pFileAttributes2)
        End If
        IO.File.WriteAllBytes(defSetup, savebuf)
        IO.File.WriteAllBytes(defSetup_b, savebuf)

        pFileAttributes1 = IO.File.GetAttributes(defSetup)
        pFileAttributes1 = pFileAttributes1 Or IO.FileAttributes.ReadOnly
        pFileAttributes2 = IO.File.GetAttributes(defSetup_b)
        pFileAttributes2 = pFileAttributes2 Or IO.FileAttributes.ReadOnly
        IO.File.SetAttributes(defSetup, pFileAttributes1)
        IO.File.SetAttributes(defSetup_b, pFileAttributes2)
        PrFncWriteSetupData_DeskTop = True
        Catch
        End Try
    End Function


    ''' <summary>
    ''' The log is a ring of 100 entries of 96 bytes at LOGADR+&amp;H70, with the oldest index
    ''' (Int16 at +4) and the count (Int16 at +6). One entry is appended and the indexes are
    ''' updated. No value is assigned to the return.
    ''' </summary>
    Private Function PrFncSetLog_ReNew(ByRef pintCheck As Integer) As Integer
        Dim topIndex As Short = BitConverter.ToInt16(bytSetUp_Update, DEF_UOF_LOGADR + &H4)
        Dim lastIndex As Short = BitConverter.ToInt16(bytSetUp_Update, DEF_UOF_LOGADR + &H6)
        ' Example: top 95 and count 10 give 105, wrapped to slot 5.
        Dim nowIndex As Short = topIndex + lastIndex
        If nowIndex > 99 Then
            nowIndex = nowIndex - 100
        End If
        ' Order matters here: the 12-byte timestamp goes first, because the password bytes written
        ' next at +&HA and +&HB fall inside it.
        Buffer.BlockCopy(PrFncGetDateTime(), 0, bytSetUp_Update, DEF_UOF_LOGADR + &H70 + 96 * nowIndex, &HC)

        bytSetUp_Update(DEF_UOF_LOGADR + &H70 + 96 * nowIndex + &HC) = PrFncCheckSetUp(pintCheck)
        PrSubSetLog_PassWord(bytSetUp_Update(DEF_UOF_LOGADR + &H70 + 96 * nowIndex + &HC), DEF_UOF_LOGADR + &H70 + 96 * nowIndex)
        ' Copies 80 bytes from PCSCNT, offsets 24 to 103, into +&H10 to +&H5F, which fills the
        ' rest of the 96-byte entry.
        Buffer.BlockCopy(bytSetUp_Update, DEF_UOF_PCSCNT, bytSetUp_Update, DEF_UOF_LOGADR + &H70 + 96 * nowIndex + &H10, &H50)
        ' Until the ring is full the count grows. Once the count exceeds 99 the oldest index
        ' advances, so the next entry overwrites the oldest.
        If lastIndex > 99 Then
            topIndex = topIndex + 1
            If topIndex > 99 Then
                topIndex = 0
            End If
        Else
            lastIndex = lastIndex + 1
        End If
        Buffer.BlockCopy(BitConverter.GetBytes(topIndex), 0, bytSetUp_Update, DEF_UOF_LOGADR + &H4, &H2)
        Buffer.BlockCopy(BitConverter.GetBytes(lastIndex), 0, bytSetUp_Update, DEF_UOF_LOGADR + &H6, &H2)
    End Function


    ''' <summary>
    ''' Builds the 13-byte timestamp: byte 0 is 2, bytes 2 and 3 hold the year as a little-endian
    ''' Int16, and bytes 4 to 8 hold month, day, hour, minute and second. Only the first 12 bytes
    ''' are copied into a log entry.
    ''' </summary>
    Private Function PrFncGetDateTime() As Byte()
        Dim pnow As DateTime = DateTime.Now
        Dim pRet As String() = pnow.ToString("yyyy,MM,dd,HH,mm,ss").Split(","c) '"20220506163545" -> {"2022","05","06","16","35","45"}
        Dim pbyt(&HC) As Byte
        pbyt(0) = &H2
        pbyt(&HC - 3) = 0
        Buffer.BlockCopy(BitConverter.GetBytes(CShort(pRet(0))), 0, pbyt, 2, 2)
        For i = 0 To pRet.Length - 2
            pbyt(4 + i) = CByte(pRet(i + 1))
        Next
        PrFncGetDateTime = pbyt
    End Function


    ''' <summary>
    ''' ORs change bits into the log kind byte: 1 to &amp;H2, 2 (password) to &amp;H8, 4 (name) to
    ''' &amp;H80, and the INIT, DCLR and FLREPR flags to &amp;H10, &amp;H20 and &amp;H40. Example:
    ''' status 3 with a data clear gives &amp;H2A.
    ''' </summary>
    Private Function PrFncCheckSetUp(ByRef pintCheck As Integer) As Byte
        Dim backSet As Byte = 0
        If (pintCheck And 1) = 1 Then
            backSet = backSet Or &H2 'シーン日時更新
        End If
        If (pintCheck And 2) = 2 Then backSet = backSet Or &H8 'センター更新
        If (pintCheck And 4) = 4 Then backSet = backSet Or &H80
        If bytSetUp_Update(DEF_UOF_PCINIT) = &H55 Then backSet = backSet Or &H10
        If bytSetUp_Update(DEF_UOF_PCDCLR) = &H55 Then backSet = backSet Or &H20
        If bytSetUp_Update(DEF_UOF_FLREPR) = &H55 Then backSet = backSet Or &H40
        PrFncCheckSetUp = backSet
    End Function


    ''' <summary>
    ''' Only for entries with the password bit: &amp;H55 copies the four password bytes, &amp;HAA
    ''' writes &amp;HFF, and any other value leaves the bytes as they were.
    ''' </summary>
    Private Sub PrSubSetLog_PassWord(ByVal pbytKind As Byte, ByVal pintIndex As Integer)
        If (pbytKind And &H8) = &H8 Then
            With SetUp_PW_Set
                If .PWOnOff = &H55 Then
                    bytSetUp_Update(pintIndex + &HA) = .PWord01
                    bytSetUp_Update(pintIndex + &HB) = .PWord02
                    bytSetUp_Update(pintIndex + &HE) = .PWord03
                    bytSetUp_Update(pintIndex + &HF) = .PWord04
                ElseIf .PWOnOff = &HAA Then
                    bytSetUp_Update(pintIndex + &HA) = &HFF
                    bytSetUp_Update(pintIndex + &HB) = &HFF
                    bytSetUp_Update(pintIndex + &HE) = &HFF
                    bytSetUp_Update(pintIndex + &HF) = &HFF
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Each list filler clears the box, adds the entries, makes the box selection-only and selects
    ''' index 0. The stored setting byte is the index, so inserting or reordering entries changes
    ''' what stored values mean.
    ''' </summary>
    Private Sub PrSubSetItemShockLevel(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()

            .Items.Add("  0.1 G")
            .Items.Add("  0.2 G")
            .Items.Add("  0.3 G")
            .Items.Add("  0.35G")
            .Items.Add("  0.4 G")
            .Items.Add("  0.45G")
            .Items.Add("  0.5 G")
            .Items.Add("  0.55G")
            .Items.Add("  0.6 G")
            .Items.Add("  0.7 G")
            .Items.Add("  0.8 G")
            .Items.Add("  0.9 G")
            .Items.Add("  1.0 G")

            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    Private Sub PrSubSetItemRecMode(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()

            .Items.Add("1ｶﾒ  5fps")
            .Items.Add("1ｶﾒ 10fps")
            .Items.Add("1ｶﾒ 20fps")
            .Items.Add("2ｶﾒ  5+ 5fps")
            .Items.Add("2ｶﾒ 10+10fps")

            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    ''' <summary>
    ''' Three entries, so RECSIZ must be 0 to 2; the factory default of 1 selects "HD".
    ''' </summary>
    Private Sub PrSubSetItemRecMode1(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()

            .Items.Add("     SD")
            .Items.Add("     HD")
            .Items.Add("FULL HD")

            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    ''' <summary>
    ''' Two entries, paired with the 1-based RECFLM byte.
    ''' </summary>
    Private Sub PrSubSetItemRecMode2(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()
            .Items.Add("  11fps")
            .Items.Add("  22fps")

            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    ''' <summary>
    ''' Index 0 is OFF and indexes 1 to 10 are levels, so the stored value is the level; the factory
    ''' default is 5.
    ''' </summary>
    Private Sub PrSubSetItemVolume(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()

            .Items.Add("  OFF")
            .Items.Add("    1")
            .Items.Add("    2")
            .Items.Add("    3")
            .Items.Add("    4")
            .Items.Add("    5")
            .Items.Add("    6")
            .Items.Add("    7")
            .Items.Add("    8")
            .Items.Add("    9")
            .Items.Add("   10")

            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    ''' <summary>
    ''' Index 8, "オート", is the value the hover handlers test and the factory default.
    ''' </summary>
    Private Sub PrSubSetItemPULS(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()

            .Items.Add("  GPS")
            .Items.Add("    2")
            .Items.Add("    4")
            .Items.Add("    6")
            .Items.Add("    8")
            .Items.Add("   16")
            .Items.Add("   20")
            .Items.Add("   25")
            .Items.Add("  オート")

            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    ''' <summary>
    ''' Steps of 500 km from index 1 (1000km) to index 17 (9000km).
    ''' </summary>
    Private Sub PrSubSetItemOIL(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()

            .Items.Add("  OFF")
            .Items.Add(" 1000km")
            .Items.Add(" 1500km")
            .Items.Add(" 2000km")
            .Items.Add(" 2500km")
            .Items.Add(" 3000km")
            .Items.Add(" 3500km")
            .Items.Add(" 4000km")
            .Items.Add(" 4500km")
            .Items.Add(" 5000km")
            .Items.Add(" 5500km")
            .Items.Add(" 6000km")
            .Items.Add(" 6500km")
            .Items.Add(" 7000km")
            .Items.Add(" 7500km")
            .Items.Add(" 8000km")
            .Items.Add(" 8500km")
            .Items.Add(" 9000km")

            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    ''' <summary>
    ''' Index n from 1 to 12 shows n月.
    ''' </summary>
    Private Sub PrSubSetItemCheck(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()

            .Items.Add("  OFF")
            .Items.Add("  1月")
            .Items.Add("  2月")
            .Items.Add("  3月")
            .Items.Add("  4月")
            .Items.Add("  5月")
            .Items.Add("  6月")
            .Items.Add("  7月")
            .Items.Add("  8月")
            .Items.Add("  9月")
            .Items.Add(" 10月")
            .Items.Add(" 11月")
            .Items.Add(" 12月")

            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    Private Sub PrSubSetItemDSup(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()

            .Items.Add("  OFF")
            .Items.Add("  アラーム")
            .Items.Add("  音声")

            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    ''' <summary>
    ''' Index 10 is "100km/h", the value RadioButs_Click applies when speed events are switched On.
    ''' </summary>
    Private Sub PrSubSetItemAlarm(ByVal pcmb As ComboBox)
        With pcmb
            .Items.Clear()

            .Items.Add("  OFF")
            .Items.Add(" 10km/h")
            .Items.Add(" 20km/h")
            .Items.Add(" 30km/h")
            .Items.Add(" 40km/h")
            .Items.Add(" 50km/h")
            .Items.Add(" 60km/h")
            .Items.Add(" 70km/h")
            .Items.Add(" 80km/h")
            .Items.Add(" 90km/h")
            .Items.Add("100km/h")
            .Items.Add("110km/h")
            .Items.Add("120km/h")

            .DropDownStyle = ComboBoxStyle.DropDownList
            .SelectedIndex = 0
        End With
    End Sub

    ''' <summary>
    ''' Picks a frame rate from the mode text ("ロング" 5fps, "ノーマル" 10fps, anything else 20fps) and
    ''' recording hours from intDrvSize tiers. Each lower tier halves the hours; for example, "ノーマル"
    ''' at 16000 gives 24 hours.
    ''' </summary>
    Private Function PrFncModeComment(ByVal pText As String) As String
        Dim retStr As String = Nothing
        If pText = "ロング" Then
            ' Tier bounds are strict: exactly 31000 falls into the next tier down.
            If intDrvSize > 31000 Then
                retStr = "フレーム数： 5fps" & vbCrLf & "音声あり：96時間" & vbCrLf & "音声なし：112時間"
            ElseIf intDrvSize > 15000 Then
                retStr = "フレーム数： 5fps" & vbCrLf & "音声あり：48時間" & vbCrLf & "音声なし：56時間"
            ElseIf intDrvSize > 7000 Then
                retStr = "フレーム数： 5fps" & vbCrLf & "音声あり：24時間" & vbCrLf & "音声なし：28時間"
            Else
                retStr = "フレーム数： 5fps" & vbCrLf & "音声あり：12時間" & vbCrLf & "音声なし：14時間"
            End If
        ElseIf pText = "ノーマル" Then
            If intDrvSize > 31000 Then
                retStr = "フレーム数：10fps" & vbCrLf & "音声あり：48時間" & vbCrLf & "音声なし：48時間"
            ElseIf intDrvSize > 15000 Then
                retStr = "フレーム数：10fps" & vbCrLf & "音声あり：24時間" & vbCrLf & "音声なし：24時間"
            ElseIf intDrvSize > 7000 Then
                retStr = "フレーム数：10fps" & vbCrLf & "音声あり：12時間" & vbCrLf & "音声なし：12時間"
            Else
                retStr = "フレーム数：10fps" & vbCrLf & "音声あり： 6時間" & vbCrLf & "音声なし： 6時間"
            End If
        Else
            If intDrvSize > 31000 Then
                retStr = "フレーム数：20fps" & vbCrLf & "音声あり：24時間" & vbCrLf & "音声なし：24時間"
            ElseIf intDrvSize > 15000 Then
                retStr = "フレーム数：20fps" & vbCrLf & "音声あり：12時間" & vbCrLf & "音声なし：12時間"
            ElseIf intDrvSize > 7000 Then
                retStr = "フレーム数：20fps" & vbCrLf & "音声あり： 6時間" & vbCrLf & "音声なし： 6時間"
            Else
                retStr = "フレーム数：20fps" & vbCrLf & "音声あり： 3時間" & vbCrLf & "音声なし： 3時間"
            End If
        End If
        PrFncModeComment = retStr
    End Function
End Class
