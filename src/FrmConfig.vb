' Loads setup.dat from Sys.strRootDir after checking its section sums, shows its setting bytes in
' paired radio buttons, check boxes and combo boxes, and saves edits when the user closes the
' form. bytSetUp keeps the loaded bytes as the baseline, while bytSetUp_Update is the working copy
' that the handlers, the password dialog and the clear and factory-reset buttons write into. On a
' user close, FormClosing gathers the controls into the copy, builds a change mask, appends a
' change-log entry, updates counters and asks for confirmation. It then recomputes all four
' section sums and writes setup.dat and setup_b.dat, falling back to the desktop. Load must build
' the control arrays before filling them, and the name and counter writes at close must keep a
' fixed order because they share the end of the name section.
Imports System.ComponentModel
Imports System.IO
Imports System.IO.File
Imports System.Text
Imports System.Threading
Imports System.Buffer
Friend Class FrmConfig

    ''' <summary>
    ''' Bytes of setup.dat as loaded. No element is ever written, so it serves as the baseline that
    ''' FormClosing and RadioButs_Click compare against. Load sets it to Nothing when a pending
    ''' clear or initialise flag is found, and FormClosing takes that as the signal to warn and skip
    ''' saving.
    ''' </summary>
    Private bytSetUp() As Byte
    ''' <summary>
    ''' Working copy with the same length as bytSetUp. Every handler and button writes its change
    ''' here, and this is the array whose checksums are recomputed and saved.
    ''' </summary>
    Private bytSetUp_Update() As Byte
    Private intStatus As Integer
    ''' <summary>
    ''' Selects the closing path: 0 ordinary, 1 data clear, 2 factory reset, 3 password clear. A
    ''' nonzero value makes FormClosing prompt even when no setting differs, and it picks the
    ''' confirmation text.
    ''' </summary>
    Private intCloseNo As Integer
    ''' <summary>
    ''' True only while Load builds and fills the controls.
    ''' </summary>
    Private blnEvCancel As Boolean
    ''' <summary>
    ''' Name text as first shown in txtSdName. A different text at close means the name section must
    ''' be rewritten.
    ''' </summary>
    Private strSave_SdName As String

    ''' <summary>
    ''' Eight on/off pairs. An even index is the on choice and index+1 is its off partner, mapped in
    ''' order to bytes 25, 26, 28, 29, 32, 35, 45 and 47. The handlers rely on this pairing when
    ''' they use iba+1 and iba-1.
    ''' </summary>
    Private RadioButs() As RadioButton
    Private Labels() As Label
    Private Buttons() As Button
    ''' <summary>
    ''' ChkButs(i) enables CmbBoxs(i). In index order they store bytes 33, 38, 36, 44 and 46,
    ''' matching PrSubDspRefresh.
    ''' </summary>
    Private ChkButs() As CheckBox
    Private CmbBoxs() As ComboBox
    ''' <summary>
    ''' Free-space value of the root drive divided by 1024*1024, compared against the thresholds in
    ''' PrFncModeComment.
    ''' </summary>
    Private intDrvSize As Integer
    ''' <summary>
    ''' Set by BtnClrOdd. PrSubDspGetUpdate then zeroes the four odometer bytes at 40..43.
    ''' </summary>
    Private blnOddCls As Boolean

    Private Const DEF_UOF_FILESIZE As Integer = &H7FFFFF

    ''' <summary>
    ''' Offsets of single request-flag bytes in the setup array. The code sets them to, or tests
    ''' them for, the value &amp;H55.
    ''' </summary>
    Private Const DEF_UOF_PCDCLR As Integer = 4
    Private Const DEF_UOF_PULCHG As Integer = 5
    Private Const DEF_UOF_PCPCHG As Integer = 6
    Private Const DEF_UOF_PCINIT As Integer = 7

    ''' <summary>
    ''' Offsets of the individual setting bytes. FormClosing compares the span from DEF_UOF_SWEVST
    ''' to DEF_UOF_ECOMOD (25..47) between the loaded and edited arrays to detect a settings change.
    ''' </summary>
    Private Const DEF_UOF_FLREPR As Integer = 8
    Private Const DEF_UOF_PCSCNT As Integer = 24
    Private Const DEF_UOF_SWEVST As Integer = 25
    Private Const DEF_UOF_SHEVST As Integer = 26
    Private Const DEF_UOF_SHKLEV As Integer = 27
    Private Const DEF_UOF_SPEVST As Integer = 28
    Private Const DEF_UOF_ALLREC As Integer = 29
    Private Const DEF_UOF_RECSIZ As Integer = 30
    Private Const DEF_UOF_RECFLM As Integer = 31
    Private Const DEF_UOF_SRECON As Integer = 32
    Private Const DEF_UOF_VOLSET As Integer = 33
    Private Const DEF_UOF_CPULST As Integer = 34
    Private Const DEF_UOF_LEDSET As Integer = 35
    Private Const DEF_UOF_12TSET As Integer = 36
    Private Const DEF_UOF_12TANA As Integer = 37
    Private Const DEF_UOF_OILCHG As Integer = 38
    Private Const DEF_UOF_OILANA As Integer = 39
    Private Const DEF_UOF_OILODO As Integer = 40
    Private Const DEF_UOF_SAFEST As Integer = 44
    Private Const DEF_UOF_GPSANA As Integer = 45
    Private Const DEF_UOF_SPDALM As Integer = 46
    Private Const DEF_UOF_ECOMOD As Integer = 47

    Private Const DEF_UOF_CARPUL As Integer = 137

    ''' <summary>
    ''' Start of the second checksummed section (&amp;H1A00..&amp;H1BFF), holding the password
    ''' block. Its sum sits at &amp;H1BFC, and the first section's sum sits at &amp;H19FC.
    ''' </summary>
    Private Const DEF_UOF_PASADR As Integer = &H1A00S

    ''' <summary>
    ''' Start of the third section (&amp;H1C00..&amp;H41FF), holding the ring counters at &amp;H1C04
    ''' and &amp;H1C06 and the change log. Its sum sits at &amp;H41FC.
    ''' </summary>
    Private Const DEF_UOF_LOGADR As Integer = &H1C00S

    ''' <summary>
    ''' Start of the fourth section (&amp;H4200..&amp;H43FF), holding the UTF-16 name. Its sum sits
    ''' at &amp;H43FC, which is why the fallback arrays are sized &amp;H4400.
    ''' </summary>
    Private Const DEF_UOF_SDNADR As Integer = &H4200S

    ''' <summary>
    ''' Saving happens only here, and only for a user close. It gathers the controls into
    ''' bytSetUp_Update and builds a change mask intDif (1 settings, 2 password, 4 name). It then
    ''' logs, bumps counters, asks and writes. Example: a changed setting plus a new name gives 5,
    ''' and a pending password makes it 7. e.Cancel is never set, so answering No still closes the
    ''' form without writing.
    ''' </summary>
    Private Sub FrmConfig_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Dim intDif As Integer = 0
        Dim strSetupQ As String

        Select Case e.CloseReason
            Case CloseReason.UserClosing
                Console.WriteLine("ユーザーインターフェイスによる")
                ' Load nulls bytSetUp when the file already carries a clear or initialise request,
                ' so there is nothing to compare. The user is warned and nothing is written.
                If bytSetUp Is Nothing Then
                    MessageBox.Show("録画データクリアまたは、出荷状態設定を検出しました。" & vbCrLf & _
                                        "本体にSDカードを挿入し、起動すると自動的に設定変更を行います。", _
                                    "データクリア設定検出", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                ' Must come first, because the comparison below only sees edits once the control
                ' state has been copied into bytSetUp_Update.
                Call PrSubDspGetUpdate()
                ' Stops at the first differing byte in 25..47 and sets bit 1. The three checks
                ' inside test their own fields regardless of which byte differed first, and each
                ' resets a dependent byte. A new oil interval sets byte 39 to &HFF, a new byte-36
                ' value sets byte 37 to &HFF, and a new pulse setting sets the flag at offset 5.
                For ib As Integer = DEF_UOF_SWEVST To DEF_UOF_ECOMOD
                    If bytSetUp(ib) <> bytSetUp_Update(ib) Then
                        intDif = 1
                        If bytSetUp(DEF_UOF_OILCHG) <> bytSetUp_Update(DEF_UOF_OILCHG) Then bytSetUp_Update(DEF_UOF_OILANA) = &HFFS
                        If bytSetUp(DEF_UOF_12TSET) <> bytSetUp_Update(DEF_UOF_12TSET) Then bytSetUp_Update(DEF_UOF_12TANA) = &HFFS
                        If bytSetUp(DEF_UOF_CPULST) <> bytSetUp_Update(DEF_UOF_CPULST) Then bytSetUp_Update(DEF_UOF_PULCHG) = &H55S
                        Exit For
                    End If
                Next
                ' PrSubGet_Input_SdName zeroes bytes &H4200..&H43F4. For that reason the counter
                ' copy into &H43F4 further down must come after this call, and the markers at
                ' &H43F8..&H43FB sit just beyond the cleared span.
                If txtSdName.Text <> strSave_SdName Then
                    Call PrSubGet_Input_SdName()

                    bytSetUp_Update(DEF_UOF_SDNADR + &H1F8) = &H44S
                    bytSetUp_Update(DEF_UOF_SDNADR + &H1F9) = &H33
                    bytSetUp_Update(DEF_UOF_SDNADR + &H1FA) = &H22
                    bytSetUp_Update(DEF_UOF_SDNADR + &H1FB) = &H11

                    intDif = intDif + 4
                End If

                strSetupQ = "設定を変更しますか？"
                ' A password accepted through BtnSetPass_Click adds bit 2 and changes the
                ' question. The password block itself was already placed in bytSetUp_Update by
                ' that handler.
                If SetUp_PW_Set.blnPwInOK Then
                    If intDif = 0 Then
                        strSetupQ = "パスワード設定を変更しますか？"
                    Else
                        strSetupQ = "設定およびパスワードを変更しますか？"
                    End If
                    intDif = intDif + 2
                End If

                ' With nothing changed and no special close requested, the form just closes. An
                ' intCloseNo of 1..3 forces the prompt even when intDif is 0.
                If intCloseNo = 0 And intDif = 0 Then Exit Sub

                ' The counter at offset 24 is derived from the loaded value, not the edited one,
                ' and stops at 255. A loaded 254 becomes 255, and a loaded 255 is left as it is.
                If (intDif And 1) = 1 Then
                    If bytSetUp(DEF_UOF_PCSCNT) < 255 Then
                        bytSetUp_Update(DEF_UOF_PCSCNT) = bytSetUp(DEF_UOF_PCSCNT) + 1
                    End If
                End If
                ' A factory reset restarts the counter at 1, overriding the increment above.
                If bytSetUp_Update(7) = &H55S Then bytSetUp_Update(DEF_UOF_PCSCNT) = 1
                ' Runs after the counter update so that the log snapshot, 80 bytes starting at
                ' offset 24, records the new counter. The entry goes into bytSetUp_Update before
                ' the user confirms, and answering No discards it with the rest of the copy.
                Call PrFncSetLog_ReNew(intDif)
                Dim pbytData() As Byte
                ' Reads the 32-bit value at &H19F4 from the loaded bytes, adds one, and writes the
                ' result into three slots: &H19F4, &H41F4 and &H43F4. Example: a loaded 9 gives 10
                ' in all three.
                pbytData = BitConverter.GetBytes(CUInt(BitConverter.ToUInt32(bytSetUp, DEF_UOF_PASADR - &HC) + 1))
                BlockCopy(pbytData, 0, bytSetUp_Update, DEF_UOF_PASADR - &HC, 4)
                BlockCopy(pbytData, 0, bytSetUp_Update, DEF_UOF_SDNADR - &HC, 4)
                BlockCopy(pbytData, 0, bytSetUp_Update, DEF_UOF_SDNADR + &H1F4, 4)

                ' A data clear prepends the erase warning to the question. A factory reset and a
                ' password clear each replace it with their own sentence.
                If intCloseNo = 1 Then
                    If intDif = 0 Then
                        strSetupQ = "録画したデータを消去しますか？"
                    Else
                        strSetupQ = "録画したデータを消去し、" + vbCrLf + strSetupQ
                    End If
                ElseIf intCloseNo = 2 Then
                    strSetupQ = "録画したデータを消去し、" + vbCrLf + "工場出荷時の状態に戻しますか？"
                ElseIf intCloseNo = 3 Then
                    strSetupQ = "パスワードクリア設定を保存しますか？"
                End If

                ' The default button is No, so pressing Enter does not write.
                If (MessageBox.Show(strSetupQ, "確認", MessageBoxButtons.YesNo, _
                                MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes) Then
                    Me.Refresh()

                    ' For a factory reset or password clear, byte &H1A19 is recomputed as &HAA Xor
                    ' byte &H1A14 Xor byte &H1A15. This is the same formula BtnSetPass_Click uses,
                    ' with PWOnOff in place of &HAA.
                    If bytSetUp_Update(DEF_UOF_PCINIT) = &H55S Or intCloseNo = 3 Then
                        Dim bytCalo As Byte = &HAAS
                        bytCalo = bytCalo Xor bytSetUp_Update(DEF_UOF_PASADR + &H14)
                        bytSetUp_Update(DEF_UOF_PASADR + &H19) = bytCalo Xor bytSetUp_Update(DEF_UOF_PASADR + &H15)
                    End If

                    ' The card write recomputes the four section sums inside bytSetUp_Update
                    ' itself, since arrays are reference types. The desktop fallback therefore
                    ' works on the same already-summed data.
                    If (PrFncWriteSetupData(bytSetUp_Update)) Then
                        MessageBox.Show("書き込みが終了しました。", "書き込み完了", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Else
                        If PrFncWriteSetupData_DeskTop(bytSetUp_Update) Then
                            MessageBox.Show("SDカードに書き込みができませんでした。" & vbCrLf & vbCrLf & _
                                            "「setup.dat, setup_b.dat｣をデスクトップに保存しました。" & vbCrLf & _
                                            "SDカードに上書きコピーしてください。", "デスクトップに保存しました", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            MessageBox.Show("書き込みができません。", "書き込みNG", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If
                Else
                    ' Declining resets intDspAbort and the accepted-password flag, and the form
                    ' still closes.
                    intDspAbort = Nothing
                    If SetUp_PW_Set.blnPwInOK Then
                        SetUp_PW_Set.blnPwInOK = False
                    End If
                End If
            ' Closes not started by the user only log their reason to the console and save
            ' nothing.
            Case CloseReason.ApplicationExitCall
                Console.WriteLine("Application.Exitによる")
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

    Private Sub FrmConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Centres the form over Frm_Main, shifted 20 pixels to the right.
        Me.Left = CInt((Frm_Main.Width - Me.Width) / 2) + 20 + Frm_Main.Left
        Me.Top = CInt((Frm_Main.Height - Me.Height) / 2) + Frm_Main.Top

        blnEvCancel = True
        ' The controls and arrays must exist before PrSubDspRefresh indexes RadioButs, ChkButs and
        ' CmbBoxs.
        Call PrSubSet_CreateCtrl()
        ' pID 0 returns the whole file. On a checksum mismatch or read error it returns &H4400
        ' zero bytes, so the form opens with every setting at its zero value.
        bytSetUp = PrFncReadSetupData(&H0S)

        ' ReDim to UBound gives the same length, and BlockCopy fills it. The two arrays start
        ' identical, so any later difference comes from an edit.
        ReDim bytSetUp_Update(UBound(bytSetUp))
        BlockCopy(bytSetUp, 0, bytSetUp_Update, 0, bytSetUp.Length)
        Dim strDrvName As String = Sys.strRootDir
        ' Example: a returned value of 16,106,127,360 becomes 15360, which is above the 15000 tier
        ' in PrFncModeComment.
        intDrvSize = CLng(PuFncGetDrvFree(strDrvName, 1)) / (1024 * 1024)

        Call PrSubDspRefresh(bytSetUp)
        Call PrSubSet_Output_SdName()
        intStatus = Nothing
        intCloseNo = Nothing
        blnOddCls = False
        blnEvCancel = False
        ' A pending clear flag (offset 4) or initialise flag (offset 7) in the loaded file drops
        ' both arrays and closes at once. FormClosing then sees bytSetUp as Nothing and shows its
        ' warning instead of saving.
        If bytSetUp(4) = &H55S Or bytSetUp(7) = &H55S Then
            bytSetUp = Nothing
            bytSetUp_Update = Nothing
            Erase bytSetUp
            Erase bytSetUp_Update
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Fills the combo lists, groups the controls into index-paired arrays and wires the shared
    ''' handlers. Check boxes start unchecked and array combos disabled, and PrSubDspRefresh then
    ''' turns on those whose stored byte is nonzero.
    ''' </summary>
    Private Sub PrSubSet_CreateCtrl()
        Call PrSubSetItemShockLevel(ComboBox1)
        Call PrSubSetItemRecMode1(ComboBox2)
        Call PrSubSetItemRecMode2(ComboBox9)
        Call PrSubSetItemVolume(ComboBox3)
        Call PrSubSetItemPULS(ComboBox4)
        Call PrSubSetItemOIL(ComboBox5)
        Call PrSubSetItemCheck(ComboBox6)
        Call PrSubSetItemDSup(ComboBox7)
        Call PrSubSetItemAlarm(ComboBox8)

        ChkButs = {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5}
        CmbBoxs = {ComboBox3, ComboBox5, ComboBox6, ComboBox7, ComboBox8}
        RadioButs = {RadioButton1, RadioButton2, RadioButton3, RadioButton4, RadioButton5, _
                     RadioButton6, RadioButton7, RadioButton8, RadioButton9, RadioButton10, _
                     RadioButton11, RadioButton12, RadioButton13, RadioButton14, RadioButton15, RadioButton16}
        For ibr As Integer = 0 To ChkButs.Length - 1
            AddHandler ChkButs(ibr).Click, New EventHandler(AddressOf ChkButs_Click)
            ChkButs(ibr).Checked = False
        Next
        For ibr As Integer = 0 To CmbBoxs.Length - 1
            AddHandler CmbBoxs(ibr).SelectedValueChanged, New EventHandler(AddressOf CmbBoxs_SelectedValueChanged)
            CmbBoxs(ibr).Enabled = False
        Next
        For ibr As Integer = 0 To RadioButs.Length - 1
            AddHandler RadioButs(ibr).Click, New EventHandler(AddressOf RadioButs_Click)
        Next
    End Sub

    ''' <summary>
    ''' Shows a settings array in the controls. A nonzero byte selects the even on radio of its pair
    ''' and zero selects the odd off one; the chosen button gets SystemColors.Control text and its
    ''' partner turns gray. Called with bytSetUp at load and with bytSetUp_Update after a factory
    ''' reset.
    ''' </summary>
    Private Sub PrSubDspRefresh(pbytdata() As Byte)
        If pbytdata(DEF_UOF_SWEVST) <> &H0S Then RadioButs(0).Checked = True : RadioButs(0).ForeColor = SystemColors.Control : RadioButs(1).ForeColor = Color.Gray Else RadioButs(1).Checked = True : RadioButs(1).ForeColor = SystemColors.Control : RadioButs(0).ForeColor = Color.Gray
        If pbytdata(DEF_UOF_SHEVST) <> &H0S Then RadioButs(2).Checked = True : RadioButs(2).ForeColor = SystemColors.Control : RadioButs(3).ForeColor = Color.Gray : ComboBox1.Enabled = True Else RadioButs(3).Checked = True : RadioButs(3).ForeColor = SystemColors.Control : RadioButs(2).ForeColor = Color.Gray : ComboBox1.Enabled = False
        If pbytdata(DEF_UOF_SPEVST) <> &H0S Then RadioButs(4).Checked = True : RadioButs(4).ForeColor = SystemColors.Control : RadioButs(5).ForeColor = Color.Gray Else RadioButs(5).Checked = True : RadioButs(5).ForeColor = SystemColors.Control : RadioButs(4).ForeColor = Color.Gray
        If pbytdata(DEF_UOF_ALLREC) <> &H0S Then RadioButs(6).Checked = True : RadioButs(6).ForeColor = SystemColors.Control : RadioButs(7).ForeColor = Color.Gray Else RadioButs(7).Checked = True : RadioButs(7).ForeColor = SystemColors.Control : RadioButs(6).ForeColor = Color.Gray
        If pbytdata(DEF_UOF_SRECON) <> &H0S Then RadioButs(8).Checked = True : RadioButs(8).ForeColor = SystemColors.Control : RadioButs(9).ForeColor = Color.Gray Else RadioButs(9).Checked = True : RadioButs(9).ForeColor = SystemColors.Control : RadioButs(8).ForeColor = Color.Gray
        If pbytdata(DEF_UOF_LEDSET) <> &H0S Then RadioButs(10).Checked = True : RadioButs(10).ForeColor = SystemColors.Control : RadioButs(11).ForeColor = Color.Gray Else RadioButs(11).Checked = True : RadioButs(11).ForeColor = SystemColors.Control : RadioButs(10).ForeColor = Color.Gray
        If pbytdata(DEF_UOF_GPSANA) <> &H0S Then RadioButs(12).Checked = True : RadioButs(12).ForeColor = SystemColors.Control : RadioButs(13).ForeColor = Color.Gray Else RadioButs(13).Checked = True : RadioButs(13).ForeColor = SystemColors.Control : RadioButs(12).ForeColor = Color.Gray
        If pbytdata(DEF_UOF_ECOMOD) <> &H0S Then RadioButs(14).Checked = True : RadioButs(14).ForeColor = SystemColors.Control : RadioButs(15).ForeColor = Color.Gray Else RadioButs(15).Checked = True : RadioButs(15).ForeColor = SystemColors.Control : RadioButs(14).ForeColor = Color.Gray

        ' Combo positions equal the stored byte values, so each byte must lie within its list.
        ' ComboBox9 stores one more than its index, so byte 1 selects index 0 (11fps).
        ComboBox1.SelectedIndex = pbytdata(DEF_UOF_SHKLEV)
        ComboBox2.SelectedIndex = pbytdata(DEF_UOF_RECSIZ)
        ComboBox9.SelectedIndex = pbytdata(DEF_UOF_RECFLM) - 1
        ComboBox4.SelectedIndex = pbytdata(DEF_UOF_CPULST)
        CmbBoxs(0).SelectedIndex = pbytdata(DEF_UOF_VOLSET)
        ' Check boxes are only set here, never cleared. This relies on PrSubSet_CreateCtrl having
        ' unchecked them first.
        If pbytdata(DEF_UOF_VOLSET) <> &H0S Then ChkButs(0).Checked = True : CmbBoxs(0).Enabled = True
        CmbBoxs(1).SelectedIndex = pbytdata(DEF_UOF_OILCHG)
        If pbytdata(DEF_UOF_OILCHG) <> &H0S Then ChkButs(1).Checked = True : CmbBoxs(1).Enabled = True
        CmbBoxs(2).SelectedIndex = pbytdata(DEF_UOF_12TSET)
        If pbytdata(DEF_UOF_12TSET) <> &H0S Then ChkButs(2).Checked = True : CmbBoxs(2).Enabled = True
        CmbBoxs(3).SelectedIndex = pbytdata(DEF_UOF_SAFEST)
        If pbytdata(DEF_UOF_SAFEST) <> &H0S Then ChkButs(3).Checked = True : CmbBoxs(3).Enabled = True
        CmbBoxs(4).SelectedIndex = pbytdata(DEF_UOF_SPDALM)
        ' A zero speed alarm also forces the speed-event pair (buttons 4 and 5) to off, overriding
        ' what DEF_UOF_SPEVST selected above.
        If pbytdata(DEF_UOF_SPDALM) <> &H0S Then
            ChkButs(4).Checked = True : CmbBoxs(4).Enabled = True
        Else
            RadioButs(5).Checked = True
            RadioButs(5).ForeColor = SystemColors.Control
            RadioButs(4).ForeColor = Color.Gray
        End If
        ' Odometer bytes 40..43 are read as a signed 32-bit value and divided by 1000. Example:
        ' 1234567 displays as 1234.57 Km.
        Label19.Text = (BitConverter.ToInt32(pbytdata, DEF_UOF_OILODO) / 1000).ToString("###0.00") & " Km"
    End Sub

    ''' <summary>
    ''' Inverse of PrSubDspRefresh for the bytes FormClosing compares. Each pair is written as
    ''' exactly 1 or 0, taken from its even button.
    ''' </summary>
    Private Sub PrSubDspGetUpdate()
        If RadioButs(0).Checked = True Then bytSetUp_Update(DEF_UOF_SWEVST) = 1 Else bytSetUp_Update(DEF_UOF_SWEVST) = 0
        If RadioButs(2).Checked = True Then bytSetUp_Update(DEF_UOF_SHEVST) = 1 Else bytSetUp_Update(DEF_UOF_SHEVST) = 0
        If RadioButs(4).Checked = True Then bytSetUp_Update(DEF_UOF_SPEVST) = 1 Else bytSetUp_Update(DEF_UOF_SPEVST) = 0
        If RadioButs(6).Checked = True Then bytSetUp_Update(DEF_UOF_ALLREC) = 1 Else bytSetUp_Update(DEF_UOF_ALLREC) = 0
        If RadioButs(8).Checked = True Then bytSetUp_Update(DEF_UOF_SRECON) = 1 Else bytSetUp_Update(DEF_UOF_SRECON) = 0
        If RadioButs(10).Checked = True Then bytSetUp_Update(DEF_UOF_LEDSET) = 1 Else bytSetUp_Update(DEF_UOF_LEDSET) = 0
        If RadioButs(12).Checked = True Then bytSetUp_Update(DEF_UOF_GPSANA) = 1 Else bytSetUp_Update(DEF_UOF_GPSANA) = 0
        If RadioButs(14).Checked = True Then bytSetUp_Update(DEF_UOF_ECOMOD) = 1 Else bytSetUp_Update(DEF_UOF_ECOMOD) = 0

        bytSetUp_Update(DEF_UOF_SHKLEV) = ComboBox1.SelectedIndex
        bytSetUp_Update(DEF_UOF_RECSIZ) = ComboBox2.SelectedIndex
        ' Reverses the minus one applied in PrSubDspRefresh.
        bytSetUp_Update(DEF_UOF_RECFLM) = ComboBox9.SelectedIndex + 1
        bytSetUp_Update(DEF_UOF_CPULST) = ComboBox4.SelectedIndex
        bytSetUp_Update(DEF_UOF_VOLSET) = CmbBoxs(0).SelectedIndex
        bytSetUp_Update(DEF_UOF_OILCHG) = CmbBoxs(1).SelectedIndex
        bytSetUp_Update(DEF_UOF_12TSET) = CmbBoxs(2).SelectedIndex
        bytSetUp_Update(DEF_UOF_SAFEST) = CmbBoxs(3).SelectedIndex
        bytSetUp_Update(DEF_UOF_SPDALM) = CmbBoxs(4).SelectedIndex

        ' BtnClrOdd only sets the flag. The bytes are zeroed here, when FormClosing gathers the
        ' controls.
        If blnOddCls = True Then
            bytSetUp_Update(DEF_UOF_OILODO) = 0
            bytSetUp_Update(DEF_UOF_OILODO + 1) = 0
            bytSetUp_Update(DEF_UOF_OILODO + 2) = 0
            bytSetUp_Update(DEF_UOF_OILODO + 3) = 0
        End If
    End Sub

    ''' <summary>
    ''' Decodes the first 500 bytes of the name section as UTF-16 into txtSdName. The comparison
    ''' copy is read back from the box, so it matches the text the control actually holds.
    ''' </summary>
    Private Sub PrSubSet_Output_SdName()
        Dim bytSet() As Byte
        Dim strSDNA As String
        ReDim bytSet(500)
        BlockCopy(bytSetUp, DEF_UOF_SDNADR, bytSet, 0, 500)
        strSDNA = UnicodeEncoding.Unicode.GetString(bytSet)

        txtSdName.Text = strSDNA
        strSave_SdName = txtSdName.Text
        Erase bytSet
    End Sub

    ''' <summary>
    ''' Zeroes 501 bytes from &amp;H4200 through &amp;H43F4 before writing, so a shorter new name
    ''' leaves no tail of the old one.
    ''' </summary>
    Private Sub PrSubGet_Input_SdName()
        Dim strSDNA As String
        Dim bytSet() As Byte
        Dim bytdata() As Byte


        ReDim bytdata(500)

        Array.Clear(bytdata, 0, bytdata.Length)
        BlockCopy(bytdata, 0, bytSetUp_Update, DEF_UOF_SDNADR, bytdata.Length)
        Erase bytdata

        ' The limit is 32 bytes measured in Shift_JIS, not characters. The result is then stored
        ' as UTF-16 and takes up to 64 bytes.
        If mLenB(txtSdName.Text) <= &H20 Then
            strSDNA = txtSdName.Text
            bytSet = UnicodeEncoding.Unicode.GetBytes(strSDNA)
        Else
            ' Cutting at 32 bytes can split a double-byte character, and then the decoded piece is
            ' no longer a prefix of the text, so the cut moves to 31 bytes. Example: 31 ASCII
            ' characters followed by one kanji make 33 bytes. The 32-byte cut splits the kanji, so
            ' the stored name is the 31 ASCII characters.
            strSDNA = mMidB(txtSdName.Text, 0, &H20)
            If Not txtSdName.Text.StartsWith(strSDNA, StringComparison.Ordinal) Then strSDNA = mMidB(txtSdName.Text, 0, &H1F)
            bytSet = UnicodeEncoding.Unicode.GetBytes(strSDNA)
        End If
        BlockCopy(bytSet, 0, bytSetUp_Update, DEF_UOF_SDNADR, bytSet.Length)

    End Sub

    ''' <summary>
    ''' Length in Shift_JIS bytes, so full-width characters count 2 and ASCII characters count 1.
    ''' </summary>
    Private Function mLenB(ByVal stTarget As String) As Integer
        mLenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Byte-based substring: encodes the whole text in Shift_JIS and decodes iByteSize bytes from
    ''' iStart. A cut through a double-byte character yields a fallback character in place of the
    ''' original one.
    ''' </summary>
    Private Function mMidB(ByVal stTarget As String, ByVal iStart As Integer, ByVal iByteSize As Integer) As String
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim byt As Byte() = enc.GetBytes(stTarget)
        Dim strTemp As String = enc.GetString(byt, iStart, iByteSize)
        mMidB = strTemp
    End Function

    ''' <summary>
    ''' Only closes; whether anything is saved is decided in FormClosing.
    ''' </summary>
    Private Sub Btn_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Close.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the cleared value now but leaves the zeroing to PrSubDspGetUpdate at close.
    ''' </summary>
    Private Sub BtnClrOdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClrOdd.Click
        Label19.Text = "0.00 Km"
        blnOddCls = True
    End Sub

    ''' <summary>
    ''' Finds the clicked box by position and drives the combo with the same index. Checking selects
    ''' item 1 and enables it; unchecking selects item 0 (OFF) and disables it. Selecting item 0
    ''' also raises CmbBoxs_SelectedValueChanged, which leaves the same state.
    ''' </summary>
    Private Sub ChkButs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim iba As Integer
        For iba = 0 To ChkButs.Length - 1
            If ChkButs(iba).Equals(sender) Then
                If ChkButs(iba).Checked Then
                    CmbBoxs(iba).SelectedIndex = 1
                    CmbBoxs(iba).Enabled = True
                Else
                    CmbBoxs(iba).SelectedIndex = 0
                    CmbBoxs(iba).Enabled = False
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Picking OFF (index 0) in an array combo unchecks its paired box and disables the combo, so
    ''' the only way back on is through the check box.
    ''' </summary>
    Private Sub CmbBoxs_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim iba As Integer
        For iba = 0 To CmbBoxs.Length - 1
            If CmbBoxs(iba).Equals(sender) Then
                If CmbBoxs(iba).SelectedIndex = 0 Then
                    CmbBoxs(iba).Enabled = False
                    ChkButs(iba).Checked = False
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Handles all 16 pair buttons. The first loop recolours the pair and ties the shock-level and
    ''' speed-alarm controls to their events. It also refuses an off choice that would leave buttons
    ''' 1, 3, 5 and 7 all checked. The second part asks for confirmation when one of the first four
    ''' pairs moves away from its loaded value.
    ''' </summary>
    Private Sub RadioButs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim iba As Integer
        Dim blnAlmSet As Boolean = False
        For iba = 0 To RadioButs.Length - 1
            If RadioButs(iba).Equals(sender) Then
                If RadioButs(iba).Checked Then
                    If iba Mod 2 = 0 Then
                        RadioButs(iba).ForeColor = SystemColors.Control
                        RadioButs(iba + 1).ForeColor = Color.Gray
                        If iba = 2 Then
                            ComboBox1.Enabled = True
                        ElseIf iba = 4 Then
                            ' Turning speed events on while the alarm is off switches the alarm on
                            ' at item 10 (100km/h). blnAlmSet records this so that a declined
                            ' confirmation can undo it.
                            If ChkButs(4).Checked = False Then
                                blnAlmSet = True
                                ChkButs(4).Checked = True
                                CmbBoxs(4).SelectedIndex = 10
                                CmbBoxs(4).Enabled = True
                            End If
                        End If
                    Else
                        RadioButs(iba).ForeColor = SystemColors.Control
                        RadioButs(iba - 1).ForeColor = Color.Gray
                        ' When all of buttons 1, 3, 5 and 7 would be checked, the pair is put back
                        ' to on and the handler leaves before any confirmation.
                        If PrSubChkRadioButs_AllOff(iba) Then
                            MessageBox.Show("再生設定をすべてOFFすることはできません。", "注意", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            RadioButs(iba).ForeColor = Color.Gray
                            RadioButs(iba - 1).ForeColor = SystemColors.Control
                            RadioButs(iba - 1).Checked = True
                            Exit Sub
                        End If
                    End If
                    ' If no checked sender matches, the loop runs out with iba = 16 and the
                    ' confirmation block below is skipped.
                    Exit For
                End If
            End If
        Next
        ' Only pairs 0..7 (bytes 25, 26, 28, 29) need confirmation. Returning to the loaded state
        ' does not ask; for example, clicking off (iba 1) when byte 25 was loaded as 0 shows no
        ' prompt.
        If iba < 8 Then
            If iba Mod 2 = 0 Then
                Select Case iba
                    Case 0
                        If bytSetUp(DEF_UOF_SWEVST) = 1 Then Exit Sub
                    Case 2
                        If bytSetUp(DEF_UOF_SHEVST) = 1 Then Exit Sub
                    Case 4
                        If bytSetUp(DEF_UOF_SPEVST) = 1 Then Exit Sub
                    Case 6
                        If bytSetUp(DEF_UOF_ALLREC) = 1 Then Exit Sub
                End Select
            Else
                Select Case iba
                    Case 1
                        If bytSetUp(DEF_UOF_SWEVST) = 0 Then Exit Sub
                    Case 3
                        If bytSetUp(DEF_UOF_SHEVST) = 0 Then Exit Sub
                    Case 5
                        If bytSetUp(DEF_UOF_SPEVST) = 0 Then Exit Sub
                    Case 7
                        If bytSetUp(DEF_UOF_ALLREC) = 0 Then Exit Sub
                End Select
            End If
            ' Confirming sets the data-clear flag at offset 4, which the log later records as kind
            ' &H20. Declining puts the pair back and re-disables the shock combo when its on
            ' choice was undone. It also turns off an alarm that was switched on automatically,
            ' and selecting index 0 there unchecks ChkButs(4) through
            ' CmbBoxs_SelectedValueChanged.
            If MessageBox.Show("設定変更を行うと録画データが消去されます。", "注意", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                bytSetUp_Update(DEF_UOF_PCDCLR) = &H55S
                If iba = 3 Then ComboBox1.Enabled = False
            Else
                If iba Mod 2 = 0 Then
                    RadioButs(iba + 1).Checked = True
                    RadioButs(iba + 1).ForeColor = SystemColors.Control
                    RadioButs(iba).ForeColor = Color.Gray
                Else
                    RadioButs(iba - 1).Checked = True
                    RadioButs(iba - 1).ForeColor = SystemColors.Control
                    RadioButs(iba).ForeColor = Color.Gray
                End If
                If iba = 2 Then ComboBox1.Enabled = False
                If blnAlmSet Then CmbBoxs(4).SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' True only when buttons 1, 3, 5 and 7 are all checked. The first unchecked one returns the
    ''' default False through Exit Function.
    ''' </summary>
    Private Function PrSubChkRadioButs_AllOff(ByVal pintNo As Integer) As Boolean
        Dim blnRet As Boolean = False
        For iba = 1 To 7 Step 2
            If Not RadioButs(iba).Checked Then Exit Function
        Next
        blnRet = True
        Return blnRet
    End Function

    ''' <summary>
    ''' Shows FrmID modally with this form disabled. After an accepted entry it builds a new
    ''' password block from random data and re-derives a few words. It then encodes the on/off state
    ''' and four password bytes, places the block in bytSetUp_Update and disables the button.
    ''' </summary>
    Private Sub BtnSetPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSetPass.Click
        With SetUp_PW_Set
            .blnPwInOK = False
            .PassKey = &HFFFF
            Me.Enabled = False
            FrmID.ShowDialog()
            Me.Enabled = True
            FrmID.Dispose()
            .PassKey = Nothing
            If .blnPwInOK Then
                Dim bytSet() As Byte
                ' ReDim &H200 gives &H201 elements, so the copy below reaches &H1C00, the first
                ' byte of the next section. Random data covers only the first &H200 bytes, so that
                ' last byte keeps its loaded value when the block is copied back.
                ReDim bytSet(&H200S)

                BlockCopy(bytSetUp, DEF_UOF_PASADR, bytSet, 0, bytSet.Length)
                ' The word stored at &H1F4 is a running Xor of the old words at +&H1F4, +&H194 and
                ' +&HC8 with the new random words at &H194 and &HC8. The word at +&H1F8 is carried
                ' over unchanged, and word 0 is set to &H80.
                Dim iCheckSum As UInt32 = BitConverter.ToUInt32(bytSetUp, DEF_UOF_PASADR + &H1F4S)
                iCheckSum = iCheckSum Xor BitConverter.ToUInt32(bytSetUp, DEF_UOF_PASADR + &H194S)
                iCheckSum = iCheckSum Xor BitConverter.ToUInt32(bytSetUp, DEF_UOF_PASADR + &HC8S)
                PrSubSetRandomVal(bytSet)
                iCheckSum = iCheckSum Xor BitConverter.ToUInt32(bytSet, &H194S)
                iCheckSum = iCheckSum Xor BitConverter.ToUInt32(bytSet, &HC8S)

                BlockCopy(BitConverter.GetBytes(iCheckSum), 0, bytSet, &H1F4S, 4)
                iCheckSum = BitConverter.ToUInt32(bytSetUp, DEF_UOF_PASADR + &H1F8S)
                BlockCopy(BitConverter.GetBytes(iCheckSum), 0, bytSet, &H1F8S, 4)
                iCheckSum = &H80S
                BlockCopy(BitConverter.GetBytes(iCheckSum), 0, bytSet, 0, 4)
                With SetUp_PW_Set
                    Dim bytCalo As Byte
                    ' Byte &H19 holds PWOnOff Xor bytes &H14 and &H15. With PWOnOff &H55, each
                    ' password byte is likewise Xored with one random byte and byte &H15, then
                    ' stored at its own position.
                    bytCalo = .PWOnOff
                    bytCalo = bytCalo Xor bytSet(&H14S)
                    bytSet(&H19S) = bytCalo Xor bytSet(&H15S)
                    If .PWOnOff = &H55 Then
                        bytCalo = .PWord01
                        bytCalo = bytCalo Xor bytSet(&H12E)
                        bytSet(&H76S) = bytCalo Xor bytSet(&H15S)

                        bytCalo = .PWord02
                        bytCalo = bytCalo Xor bytSet(&H16S)
                        bytSet(&HDBS) = bytCalo Xor bytSet(&H15S)

                        bytCalo = .PWord03
                        bytCalo = bytCalo Xor bytSet(&H6E)
                        bytSet(&H1BC) = bytCalo Xor bytSet(&H15S)

                        bytCalo = .PWord04
                        bytCalo = bytCalo Xor bytSet(&HEA)
                        bytSet(&H1C7S) = bytCalo Xor bytSet(&H15S)

                    End If


                End With
                ' The random fill also covers the section sum at &H1BFC, which the write routines
                ' recompute before saving.
                BlockCopy(bytSet, 0, bytSetUp_Update, DEF_UOF_PASADR, bytSet.Length)
                ' Disabled after one accepted entry.
                BtnSetPass.Enabled = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Overwrites the first 512 entries of the caller's array with cryptographic random bytes, so
    ''' the array must have at least &amp;H200 elements.
    ''' </summary>
    Private Sub PrSubSetRandomVal(ByRef pbytSet() As Byte)
        Dim pRandom As New System.Security.Cryptography.RNGCryptoServiceProvider()
        Dim pbytRnd(&H1FFS) As Byte
        pRandom.GetBytes(pbytRnd)
        For idx As Integer = 0 To &H1FFS
            pbytSet(idx) = pbytRnd(idx)
        Next
    End Sub
    ''' <summary>
    ''' Adds the little-endian 32-bit words from pFrom up to and including the word at pTo - 4, adds
    ''' 1, and keeps the low 32 bits of the Int64 total. Callers pass a section's sum slot as pTo,
    ''' so the slot itself is excluded. Example: words 1 and 2 give 4, a total of &amp;H100000000
    ''' gives 0, and an empty range gives 1.
    ''' </summary>
    Public Function PuFncAddSum(ByVal bytData() As Byte, ByVal pFrom As Integer, ByVal pTo As Integer) As UInt32
        Dim uintSum As UInt32
        Dim iba As Integer
        Dim IChkSm As Int64

        IChkSm = 0
        For iba = pFrom To pTo - 4 Step 4
            IChkSm = IChkSm + BitConverter.ToUInt32(bytData, iba)
        Next
        IChkSm = IChkSm + 1
        uintSum = BitConverter.ToUInt32(BitConverter.GetBytes(IChkSm), 0)
        Return uintSum
    End Function

    ''' <summary>
    ''' Blocks the characters not allowed in Windows file names. The length test uses the text
    ''' before the key is added, so at 31 bytes a double-byte character is still accepted and gives
    ''' 33. PrSubGet_Input_SdName cuts such a name back.
    ''' </summary>
    Private Sub txtSdName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSdName.KeyPress
        '使用不可文字

        Select Case e.KeyChar
            Case """"c, "\"c, "/"c, ":"c, "*"c, "?"c, "<"c, ">"c, "|"c
                e.Handled = True
        End Select
        If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(txtSdName.Text) >= &H20 Then
            '2バイト文字を入力後、バックスペースで消去できます
            If Asc(e.KeyChar) <> 8 Then
                '入力された文字を無効にする
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts factory values and the clear, pulse and initialise flags into bytSetUp_Update, zeroes
    ''' 501 bytes from &amp;H600, and closes with intCloseNo 2. The display is refreshed from the
    ''' updated array first because FormClosing reads the controls back into it. Without the
    ''' refresh, the old control state would overwrite the factory values.
    ''' </summary>
    Private Sub BtnSetInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSetInit.Click

        bytSetUp_Update(DEF_UOF_PCDCLR) = &H55S
        bytSetUp_Update(DEF_UOF_PULCHG) = &H55S '車速パルス出荷時戻す
        bytSetUp_Update(DEF_UOF_PCINIT) = &H55S

        Call PrSubSetInitSetting()
        Dim bytdata() As Byte
        ReDim bytdata(500)

        Array.Clear(bytdata, 0, bytdata.Length)
        BlockCopy(bytdata, 0, bytSetUp_Update, &H600, bytdata.Length)
        Erase bytdata

        Call PrSubDspRefresh(bytSetUp_Update)
        ' Emptying the box makes FormClosing rewrite the name section whenever the loaded name
        ' text was not empty.
        txtSdName.Text = Nothing
        intDspAbort = 2
        intCloseNo = 2
        Me.Close()
    End Sub

    ''' <summary>
    ''' Factory values are stored as combo indices: shock 4 (0.4 G), size 1 (HD), frame byte 1
    ''' (11fps), volume 5 and pulse 8 (オート). The loop zeroes offsets &amp;H34..&amp;H3D and
    ''' &amp;H40..&amp;H49.
    ''' </summary>
    Private Sub PrSubSetInitSetting()
        bytSetUp_Update(DEF_UOF_ALLREC) = 1      'Update byte29
        bytSetUp_Update(DEF_UOF_SHEVST) = 1      'Update byte26
        bytSetUp_Update(DEF_UOF_SHKLEV) = 4     'Update byte27
        bytSetUp_Update(DEF_UOF_SWEVST) = 1      'Update byte25
        bytSetUp_Update(DEF_UOF_SPEVST) = 0     'Update byte28
        bytSetUp_Update(DEF_UOF_RECSIZ) = 1      'Update byte30
        bytSetUp_Update(DEF_UOF_RECFLM) = 1      'Update byte31
        bytSetUp_Update(DEF_UOF_SRECON) = 1      'Update byte32
        bytSetUp_Update(DEF_UOF_VOLSET) = 5      'Update byte33
        bytSetUp_Update(DEF_UOF_CPULST) = 8      'Update byte34
        bytSetUp_Update(DEF_UOF_LEDSET) = 0     'Update byte35
        bytSetUp_Update(DEF_UOF_OILCHG) = 0     'Update byte38
        bytSetUp_Update(DEF_UOF_12TSET) = 0     'Update byte36
        bytSetUp_Update(DEF_UOF_SAFEST) = 0     'Update byte44
        bytSetUp_Update(DEF_UOF_GPSANA) = 0     'Update byte45
        bytSetUp_Update(DEF_UOF_SPDALM) = 0     'Update byte46
        bytSetUp_Update(DEF_UOF_ECOMOD) = 0     'Update byte47
        bytSetUp_Update(DEF_UOF_OILANA) = &HFFS     'Update byte39
        bytSetUp_Update(DEF_UOF_OILODO) = &H0S     'Update byte40
        bytSetUp_Update(DEF_UOF_OILODO + 1) = &H0S     'Update byte41
        bytSetUp_Update(DEF_UOF_OILODO + 2) = &H0S     'Update byte42
        bytSetUp_Update(DEF_UOF_OILODO + 3) = &H0S     'Update byte43
        bytSetUp_Update(DEF_UOF_12TANA) = &HFFS     'Update byte37
        bytSetUp_Update(&H33S) = &HFFS     'Update byte51

        For iba = 0 To 9
            bytSetUp_Update(&H34S + iba) = 0
            bytSetUp_Update(&H40S + iba) = 0
        Next
    End Sub

    ''' <summary>
    ''' Only marks the request; the confirmation and write happen when the user closes the form. The
    ''' button is disabled so the request is made once.
    ''' </summary>
    Private Sub BtnSetDataClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSetDataClr.Click
        bytSetUp_Update(4) = &H55S
        intDspAbort = 1
        intCloseNo = 1
        BtnSetDataClr.Enabled = False
    End Sub

    ''' <summary>
    ''' Public entry that sets the clear flag, selects the password-clear close path and closes.
    ''' FormClosing then recomputes the password on/off byte with &amp;HAA before writing.
    ''' </summary>
    Public Sub PuSubSetPassNG_Clr()
        bytSetUp_Update(4) = &H55S
        intCloseNo = 3
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only with the pulse setting at 8 (the オート item) does hovering show the detected pulse count
    ''' from byte 137. A flag at offset 5 overrides it with 判定中. Values come from the loaded bytes,
    ''' not the current combo, and Panel9_MouseHover repeats this logic, so the two must change
    ''' together.
    ''' </summary>
    Private Sub Label9_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label9.MouseHover
        Dim stCar As String
        If bytSetUp(DEF_UOF_CPULST) = 8 Then
            Select Case bytSetUp(DEF_UOF_CARPUL)
                Case 1
                    stCar = " 2パルス"
                Case 2
                    stCar = " 4パルス"
                Case 3
                    stCar = " 6パルス"
                Case 4
                    stCar = " 8パルス"
                Case 5
                    stCar = "16パルス"
                Case 6
                    stCar = "20パルス"
                Case 7
                    stCar = "25パルス"
                Case 8
                    stCar = "判定中"
                Case Else
                    stCar = "車速パルス"
            End Select
            If bytSetUp(5) = &H55S Then
                stCar = "判定中"
            End If
            Label9.Text = stCar
        End If
    End Sub
    Private Sub Panel9_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel9.MouseHover
        Dim stCar As String
        If bytSetUp(DEF_UOF_CPULST) = 8 Then
            Select Case bytSetUp(DEF_UOF_CARPUL)
                Case 1
                    stCar = " 2パルス"
                Case 2
                    stCar = " 4パルス"
                Case 3
                    stCar = " 6パルス"
                Case 4
                    stCar = " 8パルス"
                Case 5
                    stCar = "16パルス"
                Case 6
                    stCar = "20パルス"
                Case 7
                    stCar = "25パルス"
                Case 8
                    stCar = "判定中"
                Case Else
                    stCar = "車速パルス"
            End Select
            If bytSetUp(5) = &H55S Then
                stCar = "判定中"
            End If
            Label9.Text = stCar
        End If
    End Sub
    ''' <summary>
    ''' Restores the caption after the hover text.
    ''' </summary>
    Private Sub Panel9_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel9.MouseLeave
        Label9.Text = "車速パルス"
    End Sub

    ''' <summary>
    ''' Reads the 64-bit value at &amp;H98, divides it by &amp;H2932E00, and shows the quotient as a
    ''' whole percent capped at 100. Example: a value of 50 times the divisor shows 50%.
    ''' Panel10_MouseHover repeats this logic.
    ''' </summary>
    Private Sub Label10_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label10.MouseHover
        Dim ic As Double
        Dim stCar As String
        ic = BitConverter.ToUInt64(bytSetUp, &H98S) / &H2932E00
        If ic >= 100 Then ic = 100
        stCar = ic.ToString("##0") & "%"
        Label10.Text = stCar
    End Sub
    Private Sub Panel10_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel10.MouseHover
        Dim ic As Double
        Dim stCar As String
        ic = BitConverter.ToUInt64(bytSetUp, &H98S) / &H2932E00
        If ic >= 100 Then ic = 100
        stCar = ic.ToString("##0") & "%"
        Label10.Text = stCar
    End Sub
    ''' <summary>
    ''' Restores the caption after the hover text.
    ''' </summary>
    Private Sub Panel10_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel10.MouseLeave
        Label10.Text = "威嚇LED"
    End Sub

    ''' <summary>
    ''' Returns the byte range chosen by pID: 0 the whole file, 1 &amp;H1A00..&amp;H1BFF, 2
    ''' &amp;H4200..&amp;H43FF, and 3 &amp;H1C00..&amp;H41FF. Any exception, including a missing or
    ''' too-short file, also yields the &amp;H4400 zero-filled array.
    ''' </summary>
    Private Function PrFncReadSetupData(ByVal pID As Integer) As Byte()
        Dim bytSet() As Byte
        Try
            Dim bytRes() As Byte
            Dim iFrom As Integer
            Dim iTo As Integer
            bytRes = File.ReadAllBytes(Sys.strRootDir & "setup.dat")
            ' setup.dat is split at &H1A00, &H1C00 and &H4200, and each part keeps its sum in its
            ' last four bytes. A mismatch in any of the first three returns a zero-filled array of
            ' &H4400 bytes instead of the file.
            If PuFncAddSum(bytRes, 0, DEF_UOF_PASADR - 4S) <> BitConverter.ToUInt32(bytRes, DEF_UOF_PASADR - 4S) Then
                ReDim bytSet(DEF_UOF_SDNADR + &H1FFS)
                Return bytSet
            Else
                If PuFncAddSum(bytRes, DEF_UOF_PASADR, DEF_UOF_LOGADR - 4S) <> BitConverter.ToUInt32(bytRes, DEF_UOF_LOGADR - 4S) Then
                    ReDim bytSet(DEF_UOF_SDNADR + &H1FFS)
                    Return bytSet
                Else
                    If PuFncAddSum(bytRes, DEF_UOF_LOGADR, DEF_UOF_SDNADR - 4S) <> BitConverter.ToUInt32(bytRes, DEF_UOF_SDNADR - 4S) Then
                        ReDim bytSet(DEF_UOF_SDNADR + &H1FFS)
                        Return bytSet
                    End If

                End If
            End If
            ' Any other pID leaves iFrom and iTo at 0 and returns a single byte.
            Select Case pID
                Case 0S
                    iFrom = 0
                    iTo = bytRes.Length - 1
                Case 1S
                    iFrom = DEF_UOF_PASADR
                    iTo = DEF_UOF_LOGADR - 1
                Case 2S
                    iFrom = DEF_UOF_SDNADR
                    iTo = DEF_UOF_SDNADR + &H1FFS
                Case 3S
                    iFrom = DEF_UOF_LOGADR
                    iTo = DEF_UOF_SDNADR - 1
            End Select
            ReDim bytSet(iTo - iFrom)
            BlockCopy(bytRes, iFrom, bytSet, 0, iTo - iFrom + 1)
            Return bytSet
        Catch exc As Exception
            ReDim bytSet(DEF_UOF_SDNADR + &H1FFS)
            PrFncReadSetupData = bytSet
        End Try
    End Function

    Private Function PrFncWriteSetupData(ByVal pbytData() As Byte) As Boolean
        '⑨ チェックサムを再計算する
        '      ３．３４ この時点のチェックサムを計算しなおし、上書き保存する。
        PrFncWriteSetupData = False
        ' Recomputes the four section sums in order into &H19FC, &H1BFC, &H41FC and &H43FC,
        ' reading each back to confirm it, then writes the same bytes to setup.dat and
        ' setup_b.dat. The sums land in the caller's array.
        Call BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, 0, DEF_UOF_PASADR - 4S)), 0, pbytData, DEF_UOF_PASADR - 4S, 4)
        If PuFncAddSum(pbytData, 0, DEF_UOF_PASADR - 4S) = BitConverter.ToUInt32(pbytData, DEF_UOF_PASADR - 4S) Then
            Call BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, DEF_UOF_PASADR, DEF_UOF_LOGADR - 4S)), 0, pbytData, DEF_UOF_LOGADR - 4S, 4)
            If PuFncAddSum(pbytData, DEF_UOF_PASADR, DEF_UOF_LOGADR - 4S) = BitConverter.ToUInt32(pbytData, DEF_UOF_LOGADR - 4S) Then
                Call BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, DEF_UOF_LOGADR, DEF_UOF_SDNADR - 4S)), 0, pbytData, DEF_UOF_SDNADR - 4S, 4)
                If PuFncAddSum(pbytData, DEF_UOF_LOGADR, DEF_UOF_SDNADR - 4S) = BitConverter.ToUInt32(pbytData, DEF_UOF_SDNADR - 4S) Then
                    ' The fourth sum covers &H4200..&H43F8, which includes the name, the counter
                    ' copy and the markers set in FormClosing.
                    Call BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, DEF_UOF_SDNADR, DEF_UOF_SDNADR + &H1FCS)), 0, pbytData, DEF_UOF_SDNADR + &H1FCS, 4)
                    If PuFncAddSum(pbytData, DEF_UOF_SDNADR, DEF_UOF_SDNADR + &H1FCS) = BitConverter.ToUInt32(pbytData, DEF_UOF_SDNADR + &H1FCS) Then
                        Dim bytHead() As Byte
                        ReDim bytHead(pbytData.Length - 1)
                        BlockCopy(pbytData, 0, bytHead, 0, pbytData.Length)

                        Try
                            '写込み時は読込み専用属性をはずす
                            Dim fpath As String = Sys.strRootDir & "setup.dat"
                            Dim fpathB As String = Sys.strRootDir & "setup_b.dat"

                            ' Both files must already exist, because reading their attributes
                            ' throws otherwise and the function returns False. Read-only is
                            ' cleared for the writes and restored afterwards.
                            Dim attribute As FileAttributes = System.IO.File.GetAttributes(fpath)
                            Dim attributeB As FileAttributes = System.IO.File.GetAttributes(fpathB)

                            attribute = attribute And (Not FileAttributes.ReadOnly)
                            attributeB = attributeB And (Not FileAttributes.ReadOnly)

                            System.IO.File.SetAttributes(fpath, attribute)
                            System.IO.File.SetAttributes(fpathB, attributeB)

                            System.IO.File.WriteAllBytes(fpath, bytHead)
                            System.IO.File.WriteAllBytes(fpathB, bytHead)

                            attribute = File.GetAttributes(fpath)
                            attribute = attribute Or (FileAttributes.ReadOnly)
                            attributeB = File.GetAttributes(fpathB)
                            attributeB = attributeB Or (FileAttributes.ReadOnly)
                            File.SetAttributes(fpath, attribute)
                            File.SetAttributes(fpathB, attributeB)

                            ' True only when both writes and every attribute change succeed. The
                            ' 200 ms pause below runs either way.
                            PrFncWriteSetupData = True
                        Catch exc As Exception
                        End Try
                        System.Threading.Thread.Sleep(200S)
                    End If
                End If
            End If
        End If
    End Function

    Private Function PrFncWriteSetupData_DeskTop(ByVal pbytData() As Byte) As Boolean
        '⑨ チェックサムを再計算する
        '      ３．３４ この時点のチェックサムを計算しなおし、上書き保存する。
        PrFncWriteSetupData_DeskTop = False
        ' Same sum recomputation as PrFncWriteSetupData, but the files go to the current user's
        ' desktop. Existing files there have read-only cleared first, missing ones are created,
        ' and both end up read-only.
        Call BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, 0, DEF_UOF_PASADR - 4S)), 0, pbytData, DEF_UOF_PASADR - 4S, 4)
        If PuFncAddSum(pbytData, 0, DEF_UOF_PASADR - 4S) = BitConverter.ToUInt32(pbytData, DEF_UOF_PASADR - 4S) Then
            Call BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, DEF_UOF_PASADR, DEF_UOF_LOGADR - 4S)), 0, pbytData, DEF_UOF_LOGADR - 4S, 4)
            If PuFncAddSum(pbytData, DEF_UOF_PASADR, DEF_UOF_LOGADR - 4S) = BitConverter.ToUInt32(pbytData, DEF_UOF_LOGADR - 4S) Then
                Call BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, DEF_UOF_LOGADR, DEF_UOF_SDNADR - 4S)), 0, pbytData, DEF_UOF_SDNADR - 4S, 4)
                If PuFncAddSum(pbytData, DEF_UOF_LOGADR, DEF_UOF_SDNADR - 4S) = BitConverter.ToUInt32(pbytData, DEF_UOF_SDNADR - 4S) Then
                    Call BlockCopy(BitConverter.GetBytes(PuFncAddSum(pbytData, DEF_UOF_SDNADR, DEF_UOF_SDNADR + &H1FCS)), 0, pbytData, DEF_UOF_SDNADR + &H1FCS, 4)
                    If PuFncAddSum(pbytData, DEF_UOF_SDNADR, DEF_UOF_SDNADR + &H1FCS) = BitConverter.ToUInt32(pbytData, DEF_UOF_SDNADR + &H1FCS) Then
                        Dim bytHead() As Byte
                        ReDim bytHead(pbytData.Length - 1)
                        BlockCopy(pbytData, 0, bytHead, 0, pbytData.Length)

                        Dim fpath As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\setup.dat"
                        Dim fpathB As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\setup_b.dat"

                        Try
                        If System.IO.File.Exists(fpath) Then
                            Dim attribute As FileAttributes = System.IO.File.GetAttributes(fpath)
                            attribute = attribute And (Not FileAttributes.ReadOnly)
                            System.IO.File.SetAttributes(fpath, attribute)
                        End If
                        If System.IO.File.Exists(fpathB) Then
                            Dim attributeB As FileAttributes = System.IO.File.GetAttributes(fpathB)
                            attributeB = attributeB And (Not FileAttributes.ReadOnly)
                            System.IO.File.SetAttributes(fpathB, attributeB)
                        End If

                        System.IO.File.WriteAllBytes(fpath, bytHead)
                        System.IO.File.WriteAllBytes(fpathB, bytHead)

                        Dim attribute2 As FileAttributes = File.GetAttributes(fpath)
                        attribute2 = attribute2 Or (FileAttributes.ReadOnly)
                        Dim attributeB2 As FileAttributes = File.GetAttributes(fpathB)
                        attributeB2 = attributeB2 Or (FileAttributes.ReadOnly)
                        File.SetAttributes(fpath, attribute2)
                        File.SetAttributes(fpathB, attributeB2)
                        PrFncWriteSetupData_DeskTop = True
                        Catch exc As Exception
                        End Try

                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Appends one entry to a 100-slot ring of &amp;H60-byte records starting at &amp;H1C70.
    ''' &amp;H1C04 holds the oldest slot and &amp;H1C06 the count. Example: oldest 5 and count 100
    ''' give slot 5, overwriting the oldest, and the oldest then becomes 6. Slot 99 ends before
    ''' &amp;H41F0, below the counter copy at &amp;H41F4.
    ''' </summary>
    Private Function PrFncSetLog_ReNew(ByRef pintCheck As Integer) As Integer
        Dim iShtNow As Int16
        Dim iShtMax As Int16

        iShtNow = BitConverter.ToInt16(bytSetUp_Update, &H1C04S)
        iShtMax = BitConverter.ToInt16(bytSetUp_Update, &H1C06S)

        Dim iReNow As Int16

        iReNow = iShtNow + iShtMax
        ' The single subtraction of 100 assumes the oldest index stays within 0..99 and the count
        ' within 0..100. Example: oldest 0 and count 40 give slot 40 at &H1C70 + &HF00 = &H2B70.
        If iReNow > &H63S Then iReNow = iReNow - &H64S
        '日付
        BlockCopy(PrFncGetDateTime(), 0, bytSetUp_Update, &H1C70 + (&H60 * iReNow), 12)
        '内容
        bytSetUp_Update(&H1C7C + (&H60 * iReNow)) = PrFncCheckSetUp(pintCheck)

        ' Password bytes go to +&HA, +&HB, +&HE and +&HF of the entry, the first two inside the
        ' zero tail of the date. The 80 settings bytes from offset 24 then fill +&H10..+&H5F.
        PrSubSetLog_PassWord(bytSetUp_Update(&H1C7C + (&H60 * iReNow)), &H1C70 + (&H60 * iReNow))
        '中身
        BlockCopy(bytSetUp_Update, DEF_UOF_PCSCNT, bytSetUp_Update, &H1C80 + (&H60 * iReNow), &H50)
        '内容が得られたので,必要な数値をカウントアップする
        If iShtMax > &H63S Then
            ' Once the ring holds 100 entries the count stays fixed and the oldest index advances,
            ' wrapping from 99 to 0. Until then only the count grows.
            iShtNow = iShtNow + 1
            If iShtNow > &H63S Then
                iShtNow = 0
            End If
        Else
            iShtMax = iShtMax + 1
        End If
        '書き込み
        BlockCopy(BitConverter.GetBytes(iShtNow), 0, bytSetUp_Update, &H1C04S, 2)
        BlockCopy(BitConverter.GetBytes(iShtMax), 0, bytSetUp_Update, &H1C06S, 2)

    End Function

    ''' <summary>
    ''' Builds a 13-byte stamp: byte 0 is 2, bytes 2..3 hold the year as a little-endian Int16, and
    ''' bytes 4..8 hold month, day, hour, minute and second. The rest are zero, and the caller
    ''' copies 12 of them.
    ''' </summary>
    Private Function PrFncGetDateTime() As Byte()
        Dim CurrentTime As System.DateTime
        CurrentTime = System.DateTime.Now
        Dim strarr() As String = CurrentTime.ToString("yyyy,MM,dd,HH,mm,ss").Split(CChar(","))
        Dim bytdata(12) As Byte

        bytdata(0) = 2
        bytdata(9) = 0
        BlockCopy(BitConverter.GetBytes(CType(strarr(0), Int16)), 0, bytdata, 2, 2)

        For ibr As Integer = 0 To strarr.Length - 2
            bytdata(4 + ibr) = CType(strarr(ibr + 1), Byte)
        Next

        Return bytdata
    End Function


    ''' <summary>
    ''' Maps the change mask and request flags to the log kind byte. Mask bit 1 gives &amp;H02, bit
    ''' 2 gives &amp;H08 and bit 4 gives &amp;H80, while &amp;H55 at offsets 7, 4 and 8 gives
    ''' &amp;H10, &amp;H20 and &amp;H40. Example: a settings and name change with a data clear
    ''' pending gives &amp;HA2.
    ''' </summary>
    Private Function PrFncCheckSetUp(ByRef pintCheck As Integer) As Byte
        Dim bytMD As Byte = &H0S
        If (pintCheck And 1) = 1 Then bytMD = bytMD Or &H2S
        If (pintCheck And 2) = 2 Then bytMD = bytMD Or &H8S
        If (pintCheck And 4) = 4 Then bytMD = bytMD Or &H80S
        If bytSetUp_Update(7) = &H55S Then bytMD = bytMD Or &H10S
        If bytSetUp_Update(4) = &H55S Then bytMD = bytMD Or &H20S
        If bytSetUp_Update(8) = &H55S Then bytMD = bytMD Or &H40S
        Return bytMD
    End Function

    ''' <summary>
    ''' Acts only for entries whose kind has &amp;H08. PWOnOff &amp;H55 stores the four password
    ''' bytes, &amp;HAA stores &amp;HFF in the same four places, and any other value leaves them
    ''' unchanged.
    ''' </summary>
    Private Sub PrSubSetLog_PassWord(ByVal pbytKind As Byte, ByVal pintIndex As Integer)
        If (pbytKind And &H8S) = 8 Then
            With SetUp_PW_Set
                If .PWOnOff = &H55S Then
                    bytSetUp_Update(pintIndex + &HAS) = .PWord01
                    bytSetUp_Update(pintIndex + &HBS) = .PWord02
                    bytSetUp_Update(pintIndex + &HES) = .PWord03
                    bytSetUp_Update(pintIndex + &HFS) = .PWord04
                ElseIf .PWOnOff = &HAAS Then
                    bytSetUp_Update(pintIndex + &HAS) = &HFFS
                    bytSetUp_Update(pintIndex + &HBS) = &HFFS
                    bytSetUp_Update(pintIndex + &HES) = &HFFS
                    bytSetUp_Update(pintIndex + &HFS) = &HFFS
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' The item index is the stored byte: 13 levels, from 0 (0.1 G) through 12 (1.0 G).
    ''' DropDownList limits entries to the list.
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
    ''' Index 0..2 is stored directly at offset 30.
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
    ''' Stored at offset 31 as index + 1.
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
    ''' Index 0 is GPS, 1..7 are pulse counts, and 8 is the automatic setting that the hover
    ''' handlers test for.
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
    ''' Index 0 is OFF; otherwise index n means 500 + 500n km, so 1 is 1000km and 17 is 9000km.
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
    ''' Index 0 is OFF, followed by months 1..12 at matching indices.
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
    ''' Index n means 10n km/h, so item 10 is the 100km/h that RadioButs_Click selects.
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
    ''' Returns the frame rate and recording hours for the named mode, with the tier picked by
    ''' intDrvSize: above 31000, above 15000, above 7000, or else the lowest. Each lower tier halves
    ''' the hours, and any text other than ロング or ノーマル gets the 20fps figures. Example: intDrvSize
    ''' 16000 with ノーマル gives 24時間.
    ''' </summary>
    Private Function PrFncModeComment(ByVal pText As String) As String
        Dim stRet As String = Nothing
        If pText = "ロング" Then
            If intDrvSize > 31000 Then
                stRet = "フレーム数： 5fps" & vbCrLf & "音声あり：96時間" & vbCrLf & "音声なし：112時間"
            ElseIf intDrvSize > 15000 Then
                stRet = "フレーム数： 5fps" & vbCrLf & "音声あり：48時間" & vbCrLf & "音声なし：56時間"
            ElseIf intDrvSize > 7000 Then
                stRet = "フレーム数： 5fps" & vbCrLf & "音声あり：24時間" & vbCrLf & "音声なし：28時間"
            Else
                stRet = "フレーム数： 5fps" & vbCrLf & "音声あり：12時間" & vbCrLf & "音声なし：14時間"
            End If
        ElseIf pText = "ノーマル" Then
            If intDrvSize > 31000 Then
                stRet = "フレーム数：10fps" & vbCrLf & "音声あり：48時間" & vbCrLf & "音声なし：48時間"
            ElseIf intDrvSize > 15000 Then
                stRet = "フレーム数：10fps" & vbCrLf & "音声あり：24時間" & vbCrLf & "音声なし：24時間"
            ElseIf intDrvSize > 7000 Then
                stRet = "フレーム数：10fps" & vbCrLf & "音声あり：12時間" & vbCrLf & "音声なし：12時間"
            Else
                stRet = "フレーム数：10fps" & vbCrLf & "音声あり： 6時間" & vbCrLf & "音声なし： 6時間"
            End If
        Else
            If intDrvSize > 31000 Then
                stRet = "フレーム数：20fps" & vbCrLf & "音声あり：24時間" & vbCrLf & "音声なし：24時間"
            ElseIf intDrvSize > 15000 Then
                stRet = "フレーム数：20fps" & vbCrLf & "音声あり：12時間" & vbCrLf & "音声なし：12時間"
            ElseIf intDrvSize > 7000 Then
                stRet = "フレーム数：20fps" & vbCrLf & "音声あり： 6時間" & vbCrLf & "音声なし： 6時間"
            Else
                stRet = "フレーム数：20fps" & vbCrLf & "音声あり： 3時間" & vbCrLf & "音声なし： 3時間"
            End If
        End If

        Return stRet
    End Function
End Class
