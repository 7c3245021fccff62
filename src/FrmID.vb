''' <summary>
''' Dialog that takes a four-character code, one character per text box, and either checks it
''' against the values in SetUp_PW or stores it in SetUp_PW_Set, depending on whether
''' SetUp_PW_Set.PassKey is 65535. Load centers the dialog and attaches one shared KeyPress handler
''' to the boxes. That handler uppercases letters, rejects everything but 0-9 and A-Z, and moves
''' focus forward as each character is typed or back on Backspace. OK needs all four boxes filled
''' and turns each character into a number from 0 to 35. In check mode, failures are counted in
''' intPWNGCnt, and after repeated failures the user is offered to erase the data through the config
''' form.
''' </summary>
Public Class FrmID
    ''' <summary>
    ''' The four boxes in entry order; focus movement and conversion both follow this index order.
    ''' It is filled in Load, so the handlers depend on Load having run.
    ''' </summary>
    Private TextBoxs() As TextBox
#Region "Forms Events"
    Private Sub FrmID_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

        'マルチバイトをカット
        If AscW(e.KeyChar) > 255 Then
            e.Handled = True : Exit Sub
            'ESC
        ElseIf CByte(AscW(e.KeyChar)) = &H1B Then
            Me.Close()
        End If
    End Sub


    Private Sub FrmID_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim i As Integer
        ' Centers the dialog over Frm_Main: with a main width of 800 at Left 100 and a dialog
        ' width of 300, Left becomes 250 + 100 = 350.
        Me.Left = CInt((Frm_Main.Width - Me.Width) / 2) + Frm_Main.Left
        Me.Top = CInt((Frm_Main.Height - Me.Height) / 2) + Frm_Main.Top
        'テキストボックス群を登録
        TextBoxs = New TextBox() {TextBox1, TextBox2, TextBox3, TextBox4}
        'テキストボックス群にイベント付加
        For i = 0 To TextBoxs.Length - 1

            AddHandler TextBoxs(i).KeyPress, AddressOf TextBoxs_KeyPress

        Next

        ' With any PassKey other than 65535 the dialog checks an existing code, so entry is masked
        ' and the on/off button is hidden; with 65535 it registers a new code.
        If SetUp_PW_Set.PassKey <> 65535 Then
            BtnOnOff.Visible = False
            TextBox1.PasswordChar = "*"
            TextBox2.PasswordChar = "*"
            TextBox3.PasswordChar = "*"
            TextBox4.PasswordChar = "*"
        Else
            BtnOnOff.Visible = True
        End If

    End Sub

    Private Sub FrmID_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

    End Sub

#End Region

#Region "Elements"

#Region "TextEvents"
    Private Sub TextBoxs_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' シフト付与処理
        If AscW(e.KeyChar) > 255 Then
            e.Handled = True : Exit Sub
            'BackSpace
        ElseIf CByte(AscW(e.KeyChar)) = &H8 Then
            Dim i As Integer
            For i = 0 To 3
                If TextBoxs(i).Equals(sender) Then
                    TextBoxs(i).Text = Nothing
                    If i > 0 Then
                        TextBoxs(i - 1).Focus()
                        Exit Sub
                    Else
                        Exit Sub
                    End If

                Else
                End If

            Next
        ElseIf e.KeyChar >= "a"c And e.KeyChar <= "z"c Then
            ' Lowercase letters are uppercased here so they pass the A-Z test below.
            e.KeyChar = Char.ToUpper(e.KeyChar)
        End If

        'IME変換後の判定の為OKの可能性に続く
        If (e.KeyChar >= "0"c And e.KeyChar <= "9"c) Or (e.KeyChar >= "A"c And e.KeyChar <= "Z"c) Then
            Dim i As Integer
            For i = 0 To 3

                If TextBoxs(i).Equals(sender) Then
                    ' Emptying the box first means it holds only the newly typed character; focus
                    ' then moves to the next box, or to OK after the fourth.
                    TextBoxs(i).Text = Nothing
                    If i >= 3 Then
                        Btn_OK.Focus()
                        Exit For
                    Else
                        ' Changing the loop variable is harmless because Exit For follows at once.
                        i += 1
                        TextBoxs(i).Focus()
                        Exit For
                    End If
                Else
                End If

            Next
        Else
            ' Any character outside 0-9 and A-Z is swallowed.
            e.Handled = True
        End If

    End Sub
#End Region

#Region "ButtonEvents"
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        '空チェック
        Dim i As Integer
        ' If any box is empty, the click does nothing and shows no message.
        For i = 0 To 3
            If TextBoxs(i).Text = vbNullString Then
                Exit Sub
            End If

        Next


        If SetUp_PW_Set.PassKey <> 65535 Then
            'パスワードの呼出し時動作
            If PrFncChkPassWord() = True Then
                'PW照合OK
                SetUp_PW.blnPwInOK = True
                Me.Close()
            Else
                'NGの場合のカウントアップ
                If intPWNGCnt >= 9 Then
                    'ユーザーが放棄し消去した際の確認
                    If MessageBox.Show("パスワード入力に失敗しました。" & vbCrLf &
                                    "録画したデータを消去し、パスワードを解除しますか？",
                                    "パスワード照合NG",
                                    MessageBoxButtons.YesNo,
                                    MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                        If mintModel = 4 Then
                            '設定画面を開いてイベントを発生させリセットを実行する
                            FrmConfig_Pr4.Show()
                            FrmConfig_Pr4.Hide()
                            'ユーザーが清書放棄した際のパスワードクリア用
                            FrmConfig_Pr4.PuSubSetPassNG_Clr()
                            'デバイスの消去実行
                            FrmConfig_Pr4.Dispose()
                        Else
                            '設定画面を開いてイベントを発生させリセットを実行する
                            FrmConfig.Show()
                            FrmConfig.Hide()
                            'ユーザーが清書放棄した際のパスワードクリア用
                            FrmConfig.PuSubSetPassNG_Clr()
                            'デバイスの消去実行
                            FrmConfig.Dispose()
                        End If
                        intPWNGCnt = -1
                        Me.Close()
                    Else
                        'NG
                        intPWNGCnt = 0
                    End If

                Else

                    intPWNGCnt += 1

                End If

                'ClearAllData
                For i = 0 To TextBoxs.Length - 1
                    TextBoxs(i).Text = vbNullString
                Next
                TextBoxs(0).Focus()

            End If

        Else
            'パスワードの設定画面登録時動作
            Call PrSubSetPassWord()

            Me.Close()

        End If

    End Sub

    Private Function PrFncChkPassWord() As Boolean
        Dim i As Integer
        Dim intPwStr(0 To 3) As Byte
        ' Nothing is False for a Boolean, so any early exit or mismatch reports failure.
        PrFncChkPassWord = Nothing

        For i = 0 To 3
            If TextBoxs(i).Text.ToUpper() >= "A" And TextBoxs(i).Text.ToUpper() <= "Z" Then
                ' The character code minus 55 maps A-Z to 10-35, for example "K" (75) becomes 20;
                ' digits convert to 0-9, so each box becomes one base-36 digit.
                intPwStr(i) = Asc(TextBoxs(i).Text.ToUpper()) - 55
            ElseIf TextBoxs(i).Text >= "0" And TextBoxs(i).Text <= "9" Then
                intPwStr(i) = TextBoxs(i).Text
            Else
                Exit Function
            End If

        Next

        With SetUp_PW
            ' All four values must match; AndAlso stops at the first mismatch.
            If .PWord01 = intPwStr(0) AndAlso .PWord02 = intPwStr(1) AndAlso
                .PWord03 = intPwStr(2) AndAlso .PWord04 = intPwStr(3) Then

                PrFncChkPassWord = True

            End If

        End With

    End Function

    ''' <summary>
    ''' Uses the same conversion as PrFncChkPassWord. Settings are written only after all four boxes
    ''' convert, so an invalid character leaves SetUp_PW_Set unchanged.
    ''' </summary>
    Private Sub PrSubSetPassWord()

        Dim i As Integer
        Dim intPwStr(0 To 3) As Byte

        For i = 0 To 3
            If TextBoxs(i).Text.ToUpper() >= "A" And TextBoxs(i).Text.ToUpper() <= "Z" Then
                intPwStr(i) = Asc(TextBoxs(i).Text.ToUpper()) - 55
            ElseIf TextBoxs(i).Text >= "0" And TextBoxs(i).Text <= "9" Then
                intPwStr(i) = TextBoxs(i).Text
            Else
                Exit Sub
            End If

        Next

        With SetUp_PW_Set
            .PWord01 = intPwStr(0)
            .PWord02 = intPwStr(1)
            .PWord03 = intPwStr(2)
            .PWord04 = intPwStr(3)
            .PWOnOff = 85
            .blnPwInOK = True
        End With


    End Sub


    Private Sub Btn_OK_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Btn_OK.PreviewKeyDown
        ' Backspace on OK returns to the fourth box, continuing the backward navigation of the
        ' text boxes.
        If e.KeyCode = Keys.Back Then
            TextBoxs(3).Focus()
        End If
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        ' Clears the flag on the same object that OK sets: SetUp_PW in check mode, SetUp_PW_Set in
        ' register mode.
        If SetUp_PW_Set.PassKey <> 65535 Then
            SetUp_PW.blnPwInOK = False
        Else
            SetUp_PW_Set.blnPwInOK = False
        End If

        Me.Close()
    End Sub

    Private Sub BtnOnOff_Click(sender As Object, e As EventArgs) Handles BtnOnOff.Click
        ' If PWOnOff is not yet 170, this sets it to 170 and marks the input accepted; if it is
        ' already 170, it only clears the flag. The boxes are emptied before the dialog closes.
        If SetUp_PW_Set.PWOnOff <> 170 Then
            SetUp_PW_Set.PWOnOff = 170
            SetUp_PW_Set.blnPwInOK = True
        Else
            SetUp_PW_Set.blnPwInOK = False
        End If
        TextBox1.Text = vbNullString
        TextBox2.Text = vbNullString
        TextBox3.Text = vbNullString
        TextBox4.Text = vbNullString
        Me.Close()
    End Sub

#End Region

#End Region


End Class
