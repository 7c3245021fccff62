' When the user closes the form with its close button, the handler compares the edited setup
' buffer with the one first loaded, asks for confirmation and writes the edited buffer out. If the
' SD card write fails, it falls back to the desktop. intLoop2 works as a bit set: 1 for changed
' setup bytes, 4 for a changed SD name and 2 for a password change. It sets the prompt text, the
' counter update and the log call. A nonzero intCloseNo (1, 2 or 3) picks other prompts and forces
' one even with no edits, and e.Cancel is never set, so the form closes on every path.
Partial Friend Class FrmConfig_Pr4
    Inherits System.Windows.Forms.Form

    '2020 追加
    Private Sub FrmConfig_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        '閉じる(X)ボタン押下での終了
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                Console.WriteLine("ユーザーインターフェイスによる")

                ' With no loaded setup buffer there is nothing to compare, so only the notice is
                ' shown and the form closes without saving.
                If bytSetUp Is Nothing Then
                    MessageBox.Show("録画データクリアまたは、出荷状態設定を検出しました。" & vbCrLf & "本体にSDカードを挿入し、起動すると自動的に設定変更を行います。", "データクリア設定検出", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                Dim intNum As Integer
                Dim intLoop As Integer = 0
                Dim intLoop2 As Integer = 0

                ' Runs before the comparison loop, which reads bytSetUp_Update.
                Call PrSubDspGetUpdate()

                ' Stops at the first differing byte in the range, and only then do the three
                ' dependent checks run. Offsets &H30 to &H33 are skipped, so an edit to byte &H31
                ' alone counts as no change.
                For intLoop = DEF_UOF_SWEVST To DEF_UOF_EXTEVT
                    If (intLoop < &H30) OrElse (intLoop >= &H34) Then
                        If bytSetUp(intLoop) <> bytSetUp_Update(intLoop) Then
                            intLoop2 = 1
                            If bytSetUp(DEF_UOF_OILCHG) <> bytSetUp_Update(DEF_UOF_OILCHG) Then
                                bytSetUp_Update(DEF_UOF_OILANA) = &HFF
                            End If

                            If bytSetUp(DEF_UOF_12TSET) <> bytSetUp_Update(DEF_UOF_12TSET) Then
                                bytSetUp_Update(DEF_UOF_12TANA) = &HFF
                            End If

                            If bytSetUp(DEF_UOF_CPULST) <> bytSetUp_Update(DEF_UOF_CPULST) Then
                                bytSetUp_Update(5) = &H55   '2018.12.13
                            End If
                            Exit For
                        End If
                    End If
                Next

                ' A changed SD name sets bit 4 and stamps the four bytes just after the counter
                ' copy at &HA3F4.
                If txtSdName.Text <> strSave_SdName Then
                    Call PrSubGet_Input_SdName()
                    ' The four bytes written are &H44, &H33, &H22 and &H11, in that order.
                    bytSetUp_Update(&HA3F8) = &H44
                    bytSetUp_Update(&HA3F9) = &H33
                    bytSetUp_Update(&HA3FA) = &H22
                    bytSetUp_Update(&HA3FB) = &H11
                    intLoop2 = intLoop2 + 4
                End If

                Dim strMssg As String = "設定を変更しますか？"
                ' A pending password change adds bit 2, and the wording depends on whether
                ' settings changed too.
                If SetUp_PW_Set.blnPwInOK = True Then
                    If intLoop2 = 0 Then
                        strMssg = "パスワード設定を変更しますか？"
                    Else
                        strMssg = "設定およびパスワードを変更しますか？"
                    End If
                    intLoop2 = intLoop2 + 2
                End If

                ' Mode 0 with no changes closes without a prompt and without writing.
                If intCloseNo = 0 And intLoop2 = 0 Then
                    Exit Sub
                End If

                If intLoop2 And 1 Then
                    ' Counts up from the original value and is capped at &HFF so the byte never
                    ' wraps: &HFE becomes &HFF, and &HFF stays &HFF.
                    If bytSetUp(DEF_UOF_PCSCNT) < &HFF Then
                        bytSetUp_Update(DEF_UOF_PCSCNT) = bytSetUp(DEF_UOF_PCSCNT) + 1
                    End If
                End If

                If bytSetUp_Update(7) = &H55 Then
                    bytSetUp_Update(DEF_UOF_PCSCNT) = 1
                End If

                ' Receives the whole bit set, for example 7 when settings, password and SD name
                ' all changed.
                Call PrFncSetLog_ReNew(intLoop2)

                ' Reads the four-byte counter at &H79F4 from the original buffer, adds one and
                ' writes it into the edited buffer at three offsets in the machine's byte order,
                ' so a stored 5 becomes 6 in all three places.
                Dim bytData() As Byte = BitConverter.GetBytes(CType(BitConverter.ToUInt32(bytSetUp, &H79F4) + 1, UInt32)) '2018.08.06
                Buffer.BlockCopy(bytData, 0, bytSetUp_Update, &H79F4, 4)   '2018.08.06
                Buffer.BlockCopy(bytData, 0, bytSetUp_Update, &HA1F4, 4)   '2018.08.09
                'SD名称変更
                Buffer.BlockCopy(bytData, 0, bytSetUp_Update, &HA3F4, 4)   '2018.11.14

                '強制リセット～旧データ削除確認
                If intCloseNo = 1 Then
                    If intLoop2 = 0 Then
                        strMssg = "録画したデータを消去しますか？"
                    Else
                        strMssg = "録画したデータを消去し、" & vbCrLf & strMssg
                    End If
                ElseIf intCloseNo = 2 Then
                    strMssg = "録画したデータを消去し、" & vbCrLf & "工場出荷時の状態に戻しますか？"
                ElseIf intCloseNo = 3 Then
                    strMssg = "パスワードクリア設定を保存しますか？"
                End If

                ' Button2 makes No the default, so pressing Enter does not save.
                intNum = MessageBox.Show(strMssg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) '2018.08.02

                ' On No, a pending password change is dropped, and on either branch the handler
                ' ends without writing.
                If intNum <> DialogResult.Yes Then
                    intDspAbort = 0
                    If SetUp_PW_Set.blnPwInOK = True Then
                        SetUp_PW_Set.blnPwInOK = False
                        Exit Sub
                    End If
                    GoTo Pr_CheckRec  '2018.07.20
                End If
                Me.Refresh()

                ' The byte at &H7A19 becomes &HAA Xor byte &H7A14 Xor byte &H7A15, so bytes &H01
                ' and &H02 give &HA9.
                If bytSetUp_Update(7) = &H55 Or intCloseNo = 3 Then  '2018.10.01
                    '最大速度、または、工場出荷状態設定変更時の有効性の暗号を追加
                    Dim bytData1 As Byte = &HAA
                    bytData1 = bytData1 Xor bytSetUp_Update(&H7A14)
                    bytSetUp_Update(&H7A19) = bytData1 Xor bytSetUp_Update(&H7A15)
                End If

                ' Tries the SD card first, then the desktop copy, and shows a separate message for
                ' each outcome.
                If PrFncWriteSetupData(bytSetUp_Update) Then
                    MessageBox.Show("書き込みが終了しました。", "書き込み完了", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Exit Sub
                Else
                    If PrFncWriteSetupData_DeskTop(bytSetUp_Update) Then
                        MessageBox.Show("SDカードに書き込みができませんでした。" & vbCrLf & vbCrLf & "「setup.dat, setup_b.dat｣をデスクトップに保存しました。" & vbCrLf & "SDカードに上書きコピーしてください。", "デスクトップに保存しました", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        MessageBox.Show("書き込みができません。", "書き込みNG", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                End If

            ' Closes not started by the user are only logged, and nothing is compared or saved.
            Case CloseReason.ApplicationExitCall
                Console.WriteLine("Application.Exitによる")
                Exit Sub

            Case CloseReason.TaskManagerClosing
                Console.WriteLine("タスクマネージャによる")
                Exit Sub

            Case CloseReason.WindowsShutDown
                Console.WriteLine("OSのシャットダウンによる")
                Exit Sub

            Case CloseReason.None
                Console.WriteLine("未知の理由")
                Exit Sub

            Case Else
                Console.WriteLine("それ以外")
        End Select
Pr_CheckRec:
    End Sub

End Class
