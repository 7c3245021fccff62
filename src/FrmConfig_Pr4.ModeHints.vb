' Builds the recording-time hint for a ring-recording mode and guards two combo boxes whose change
' erases recorded data. The hint depends on the mode text and the form-level drive size
' intDrvSize. Each guard compares the combo's selection with its stored bytSetUp value and asks
' for confirmation. Accepting sets bytSetUp_Update(4) to &H55; declining restores the stored
' selection. Both guards do nothing while blnEvCancel is set, so code that fills the combos should
' set it first. A last handler swaps two panels to page between setting screens.
Partial Class FrmConfig_Pr4
    Inherits System.Windows.Forms.Form

    'リングモード用
    Private Function PrFncModeComment(ByVal pText As String) As String
        ' Only the exact long-mode and normal-mode strings are matched; any other text, including
        ' an empty one, gets the 20 fps figures.
        Select Case pText
            Case "ロング"
                ' The thresholds are strict, so 31000 itself falls to the next tier. For example,
                ' intDrvSize 16000 fails > 31000 and passes > 15000, which gives 48 hours with
                ' audio and 56 without. Each tier halves the hours of the one above.
                If intDrvSize > 31000 Then '32G
                    'ロング（5コマ記録）
                    PrFncModeComment = "フレーム数： 5fps" & vbCrLf _
                                     & "音声あり：96時間" & vbCrLf _
                                     & "音声なし：112時間"
                ElseIf intDrvSize > 15000 Then '16G
                    'ロング（5コマ記録）
                    PrFncModeComment = "フレーム数： 5fps" & vbCrLf _
                                     & "音声あり：48時間" & vbCrLf _
                                     & "音声なし：56時間"
                ElseIf intDrvSize > 7000 Then '8G
                    'ロング（5コマ記録）
                    PrFncModeComment = "フレーム数： 5fps" & vbCrLf _
                                     & "音声あり：24時間" & vbCrLf _
                                     & "音声なし：28時間"
                Else
                    'ロング（5コマ記録）
                    PrFncModeComment = "フレーム数： 5fps" & vbCrLf _
                                     & "音声あり：12時間" & vbCrLf _
                                     & "音声なし：14時間"
                End If
            Case "ノーマル"
                ' This uses the same tiers as long mode; at 10 fps the hours are equal with and
                ' without audio and are half of long mode's with-audio figure.
                If intDrvSize > 31000 Then '32G
                    'ノーマル（10コマ記録）
                    PrFncModeComment = "フレーム数：10fps" & vbCrLf _
                                     & "音声あり：48時間" & vbCrLf _
                                     & "音声なし：48時間"
                ElseIf intDrvSize > 15000 Then '16G
                    'ノーマル（10コマ記録）
                    PrFncModeComment = "フレーム数：10fps" & vbCrLf _
                                     & "音声あり：24時間" & vbCrLf _
                                     & "音声なし：24時間"
                ElseIf intDrvSize > 7000 Then '8G
                    'ノーマル（10コマ記録）
                    PrFncModeComment = "フレーム数：10fps" & vbCrLf _
                                     & "音声あり：12時間" & vbCrLf _
                                     & "音声なし：12時間"
                Else
                    'ノーマル（10コマ記録）
                    PrFncModeComment = "フレーム数：10fps" & vbCrLf _
                                     & "音声あり： 6時間" & vbCrLf _
                                     & "音声なし： 6時間"
                End If
            Case Else  'HQ
                ' At 20 fps the hours halve again relative to normal mode, down to 3 hours below
                ' the 7000 tier.
                If intDrvSize > 31000 Then '32G
                    'ハイクオリティ（20コマ記録）
                    PrFncModeComment = "フレーム数：20fps" & vbCrLf _
                                     & "音声あり：24時間" & vbCrLf _
                                     & "音声なし：24時間"
                ElseIf intDrvSize > 15000 Then '16G
                    'ハイクオリティ（20コマ記録）
                    PrFncModeComment = "フレーム数：20fps" & vbCrLf _
                                     & "音声あり：12時間" & vbCrLf _
                                     & "音声なし：12時間"
                ElseIf intDrvSize > 7000 Then '8G
                    'ハイクオリティ（20コマ記録）
                    PrFncModeComment = "フレーム数：20fps" & vbCrLf _
                                     & "音声あり： 6時間" & vbCrLf _
                                     & "音声なし： 6時間"
                Else
                    'ハイクオリティ（20コマ記録）
                    PrFncModeComment = "フレーム数：20fps" & vbCrLf _
                                     & "音声あり： 3時間" & vbCrLf _
                                     & "音声なし： 3時間"
                End If
        End Select
    End Function

    'パカラの設定にした場合の警告ほか
    Private Sub ComboBox20_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox20.SelectedValueChanged
        If blnEvCancel Then Exit Sub
        ' While RadioButs(20) is unchecked, the combo cannot keep a new value: any change snaps
        ' back to the stored setting without a prompt.
        If RadioButs(20).Checked = False Then
            ComboBox20.SelectedIndex = bytSetUp(DEF_UOF_PAKARA)
        Else
            ' Restoring the stored index below raises this event again, but the index then equals
            ' bytSetUp, so the prompt is not shown twice. The dialog defaults to No, so pressing
            ' Enter keeps the old setting. The prompt is skipped when intAllDataZero is 1.
            If ComboBox20.SelectedIndex <> bytSetUp(DEF_UOF_PAKARA) AndAlso ComboBox20.Equals(sender) AndAlso intAllDataZero <> 1 Then
                If MessageBox.Show("設定変更を行うと録画データが消去されます。", "注意", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    ' Accepting writes &H55 into bytSetUp_Update(4).
                    bytSetUp_Update(4) = &H55 : Exit Sub
                Else
                    'キャンセルの場合想定外のことが起きるのでは・・・
                    ComboBox20.SelectedIndex = bytSetUp(DEF_UOF_PAKARA) : Exit Sub
                End If
            End If
        End If
    End Sub

    'イベント動作変更時の警告
    Private Sub ComboBox22_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox22.SelectedValueChanged
        If blnEvCancel Then Exit Sub
        ' This is the same guard as ComboBox20 but without the radio-button condition, so the
        ' prompt appears whenever the selection moves away from the stored DEF_UOF_EXTEVT value.
        If ComboBox22.SelectedIndex <> bytSetUp(DEF_UOF_EXTEVT) AndAlso ComboBox22.Equals(sender) AndAlso intAllDataZero <> 1 Then
            If MessageBox.Show("設定変更を行うと録画データが消去されます。", "注意", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                ' Only the flag is set here and bytSetUp is unchanged, so switching back to the
                ' stored value later raises no prompt and leaves the flag set.
                bytSetUp_Update(4) = &H55 : Exit Sub
            Else
                'キャンセルの場合想定外のことが起きるのでは・・・
                ComboBox22.SelectedIndex = bytSetUp(DEF_UOF_EXTEVT) : Exit Sub
            End If
        End If
    End Sub

    'ページ1,2の切り替え
    Private Sub btnPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPage.Click
        Dim Temp As Integer
        'ページ1,2の切り替え
        If Panel34.Top < Panel35.Top Then
            ' Swapping the two panels' Top values moves the lower one into the upper position, so
            ' each click toggles the layout without tracking a page number; the caption names the
            ' next action.
            Temp = Panel35.Top : Panel35.Top = Panel34.Top : Panel34.Top = Temp
            btnPage.Text = "先頭に戻る"
        Else
            Temp = Panel34.Top : Panel34.Top = Panel35.Top : Panel35.Top = Temp
            btnPage.Text = "次の設定へ"
        End If
    End Sub
End Class
