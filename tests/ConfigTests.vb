Imports PRO4View

''' <summary>本体設定: FrmConfig (model 3), FrmConfig_Pr4 (model 4) and FrmID in set mode, run on cards
''' that CardMaker writes. The forms' own questions are answered by Answerer while they are up.</summary>
Public Class ConfigTests

    Private Shared ReadOnly Mdl As Type = GetType(Frm_Main).Assembly.GetType("PRO4View.mdlAvi")
    Private Const ENDER As UInteger = &H11223344UI

    'Answers the message boxes (from Replies, No when empty; their texts go to Asked) and FrmID
    '(Code typed and OK, or パスワード解除 when Code is "") while a modal loop runs.
    Private Class Answerer
        Implements IDisposable
        Public ReadOnly Asked As New List(Of String), Replies As New Queue(Of DialogResult)
        Public Code As String
        Private Failure As Exception
        Private ReadOnly Done As New HashSet(Of Form)
        Private WithEvents T As New Timer With {.Interval = 20, .Enabled = True}

        Private Sub T_Tick(sender As Object, e As EventArgs) Handles T.Tick
            For Each fo As Form In Application.OpenForms
                If Not fo.Visible OrElse Not Done.Add(fo) Then Continue For
                Try
                    If fo.GetType().Name = "MessageBoxForm" Then
                        Asked.Add(Helpers.Field(fo, "msgbox_text"))
                        fo.DialogResult = If(Replies.Count > 0, Replies.Dequeue(), DialogResult.No)
                    ElseIf TypeOf fo Is FrmID Then
                        Assert.True(DirectCast(Helpers.Field(fo, "BtnOnOff"), Button).Visible) 'set mode
                        Dim boxes() As TextBox = Helpers.Field(fo, "TextBoxs")
                        For i = 0 To 3 : boxes(i).Text = If(Code = "", "", Code(i)) : Next
                        Helpers.CallPrivate(fo, If(Code = "", "BtnOnOff_Click", "Btn_OK_Click"), fo, EventArgs.Empty)
                    Else
                        Done.Remove(fo)
                        Continue For
                    End If
                Catch ex As Exception
                    Failure = If(Failure, ex)
                    fo.Close()
                End Try
                Exit For
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            T.Dispose()
            If Failure IsNot Nothing Then Throw New Exception("answering a dialog", Failure)
        End Sub
    End Class

    Private Shared Sub SetSys(name As String, value As Object)
        Dim s As ValueType = Helpers.Field(Mdl, "Sys")
        s.GetType().GetField(name).SetValue(s, value)
        Mdl.GetField("Sys").SetValue(Nothing, s)
    End Sub

    'The main window's default instance, which the dialogs centre on; its view timer would tick in
    'their modal loops on a form that has no card lists.
    Private Shared Function MainForm() As Frm_Main
        Dim forms = Mdl.Assembly.GetType("PRO4View.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        MainForm = forms.GetType().GetProperty("Frm_Main").GetValue(forms)
        DirectCast(Helpers.Field(MainForm, "Timer_View"), Timer).Enabled = False
    End Function

    'A card with setup.dat and setup_b.dat, set as the root. The forms write these spellings, the
    'viewer reads Setup.dat and Setup_b.dat: one file each on a card, two here (see CardCheck).
    Private Shared Function NewCard(model As Integer, Optional password As String = Nothing) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "cfgtest_" & Guid.NewGuid().ToString("N"), "card")
        CardMaker.Write(dir, model, password)
        File.Copy(Path.Combine(dir, "setup.dat"), Path.Combine(dir, "setup_b.dat"))
        SetSys("strRootDir", dir & "\")
        SetSys("intAllDataZero", 0)
        Mdl.GetField("mintModel").SetValue(Nothing, model)
        'Model 4 stores image size, frame rate and parking image size one or two above the list index.
        If model = 4 Then Patch(dir & "/", 4, 30, 2, 31, 2, 79, 1)
        Return dir & "/"
    End Function

    'Writes setup bytes (offset, value pairs) into both files and seals the settings part again.
    Private Shared Sub Patch(root As String, model As Integer, ParamArray pairs() As Integer)
        Dim s = File.ReadAllBytes(root & "setup.dat"), p = If(model = 4, &H7A00, &H1A00)
        For i = 0 To pairs.Length - 1 Step 2 : s(pairs(i)) = pairs(i + 1) : Next
        BitConverter.GetBytes(Sum(s, 0, p - 4)).CopyTo(s, p - 4)
        File.WriteAllBytes(root & "setup.dat", s)
        File.WriteAllBytes(root & "setup_b.dat", s)
    End Sub

    Private Shared Function Sum(b As Byte(), from As Integer, upto As Integer) As UInteger
        Dim t As Long = 1
        For i = from To upto - 4 Step 4 : t += BitConverter.ToUInt32(b, i) : Next
        Return CUInt(t And &HFFFFFFFFL)
    End Function

    'Opens the form as PrSubSet_SDConfig does, with no password pending (as after Frm_Main_Load).
    Private Shared Function Open(model As Integer) As Form
        MainForm()
        Dim pw As ValueType = Helpers.Field(Mdl, "SetUp_PW_Set")
        pw.GetType().GetField("blnPwInOK").SetValue(pw, False)
        Mdl.GetField("SetUp_PW_Set").SetValue(Nothing, pw)
        Open = Activator.CreateInstance(Mdl.Assembly.GetType(If(model = 4, "PRO4View.FrmConfig_Pr4", "PRO4View.FrmConfig")), True)
        Open.Show()
    End Function

    'Closes the form as the user does, with the save question answered by reply.
    Private Shared Function CloseWith(f As Form, reply As DialogResult) As List(Of String)
        Using a As New Answerer()
            a.Replies.Enqueue(reply)
            f.Close()
            f.Dispose()
            Return a.Asked
        End Using
    End Function

    'The viewer's setup.dat check at card load (both files, then the better one); returns the
    'write count of the file it takes.
    Private Shared Function CardCheck(root As String) As Long
        For Each n In {"etup.dat", "etup_b.dat"}
            File.Copy(root & "s" & n, root & "S" & n, True)
        Next
        Dim a() As Object = {0, &H1234ABCDUI}
        Assert.True(Helpers.CallPrivate(MainForm(), "PrFncIniChkSetupData", a))
        Dim b() As Object = {0, &H1234ABCDUI, "Setup_b.dat"}
        CardCheck = Helpers.CallPrivate(MainForm(), "PrFncChkSetupFile", b)
    End Function

    Private Shared Function Rb(f As Form, i As Integer) As RadioButton
        Return DirectCast(Helpers.Field(f, "RadioButs"), RadioButton())(i)
    End Function

    Private Shared Function Cb(f As Form, name As String) As ComboBox
        Return Helpers.Field(f, name)
    End Function

    'Every byte that differs lies in one of the ranges (from, to inclusive), and setup_b.dat = setup.dat.
    Private Shared Sub OnlyChanged(before As Byte(), root As String, ParamArray ranges() As Integer)
        Dim after = File.ReadAllBytes(root & "setup.dat")
        Assert.Equal(after, File.ReadAllBytes(root & "setup_b.dat"))
        For i = 0 To after.Length - 1
            If after(i) = before(i) Then Continue For
            Dim ok = False
            For r = 0 To ranges.Length - 1 Step 2
                ok = ok OrElse (i >= ranges(r) AndAlso i <= ranges(r + 1))
            Next
            Assert.True(ok, "byte " & Hex(i) & " changed")
        Next
    End Sub

    'Settings part end P, log part L, name part N; the three write-count stamps and the four sums
    'are what every save touches besides the settings and the log entry in slot 0.
    Private Shared Sub SavedExactly(before As Byte(), root As String, model As Integer, ParamArray extra() As Integer)
        Dim P = If(model = 4, &H7A00, &H1A00), L = P + &H200, N = If(model = 4, &HA200, &H4200)
        Dim fixedRanges = {24, 24, P - 12, P - 9, P - 4, P - 1, L - 4, L - 1, L + 4, L + 7, L + &H70, L + &H70 + 95,
                           N - 12, N - 9, N - 4, N - 1, N + &H1F4, N + &H1F7, N + &H1FC, N + &H1FF}
        OnlyChanged(before, root, fixedRanges.Concat(extra).ToArray())
        Dim b = File.ReadAllBytes(root & "setup.dat")
        For Each o In {P - 12, N - 12, N + &H1F4}
            Assert.Equal(BitConverter.ToUInt32(before, P - 12) + 1UI, BitConverter.ToUInt32(b, o))
        Next
        Assert.Equal(1S, BitConverter.ToInt16(b, L + 6))
        Assert.Equal(CShort(Now.Year), BitConverter.ToInt16(b, L + &H72))
        Assert.Equal(b.Skip(24).Take(80), b.Skip(L + &H80).Take(80))
        For Each part In {({0, P - 4}), ({P, L - 4}), ({L, N - 4}), ({N, N + &H1FC})}
            Assert.Equal(Sum(b, part(0), part(1)), BitConverter.ToUInt32(b, part(1)))
        Next
    End Sub

    'Model 3: each control shows its byte of setup.dat; switching the LED on and answering いいえ
    'writes nothing, はい writes that byte, the change counter, the log entry (kind 2), the write
    'counts and the sums to both files, and the viewer's check takes the file.
    <Fact>
    Public Sub ModelThreeShowsTheCardAndSavesOneChangeExactly()
        Dim root = NewCard(3)
        Patch(root, 3, 25, 1, 26, 1, 27, 6, 28, 1, 29, 0, 30, 2, 31, 2, 32, 1, 33, 7, 34, 3, 35, 0, 36, 4,
              38, 5, 40, &H87, 41, &HD6, 42, &H12, 44, 2, 45, 1, 46, 8, 47, 1)
        Dim before = File.ReadAllBytes(root & "setup.dat")
        Dim f = Open(3)
        Assert.Equal({True, False, True, False, True, False, False, True, True, False, False, True, True, False, True, False},
                     Enumerable.Range(0, 16).Select(Function(i) Rb(f, i).Checked))
        Assert.Equal({6, 2, 1, 3}, {"ComboBox1", "ComboBox2", "ComboBox9", "ComboBox4"}.Select(Function(n) Cb(f, n).SelectedIndex))
        Assert.Equal({7, 5, 4, 2, 8}, DirectCast(Helpers.Field(f, "CmbBoxs"), ComboBox()).Select(Function(c) c.SelectedIndex))
        Assert.True(DirectCast(Helpers.Field(f, "ChkButs"), CheckBox()).All(Function(c) c.Checked))
        Assert.Equal("1234.57 Km", DirectCast(Helpers.Field(f, "Label19"), Label).Text)
        Assert.Equal("SYNTH-CARD", DirectCast(Helpers.Field(f, "txtSdName"), TextBox).Text.TrimEnd(ChrW(0)))

        Rb(f, 10).PerformClick()
        Assert.Equal({"設定を変更しますか？"}, CloseWith(f, DialogResult.No))
        Assert.Equal(before, File.ReadAllBytes(root & "setup.dat"))

        f = Open(3)
        Rb(f, 10).PerformClick()
        Assert.Equal({"設定を変更しますか？", "書き込みが終了しました。"}, CloseWith(f, DialogResult.Yes))
        SavedExactly(before, root, 3, 35, 35)
        Dim s = File.ReadAllBytes(root & "setup.dat")
        Assert.Equal({1, 1, 2}, {s(35), s(24), s(&H1C7C)})
        Assert.Equal(2, CardCheck(root))
    End Sub

    'Model 4: both pages (btnPage swaps them) show their bytes and the firmware version; the
    'parking shock level on page 2 saved gives exactly its byte and the common save bytes.
    <Fact>
    Public Sub ModelFourShowsBothPagesAndSavesOneChangeExactly()
        Dim root = NewCard(4)
        Patch(root, 4, 26, 1, 27, 9, 29, 1, 30, 2, 31, 3, 33, 4, 46, 3, 76, 2, 77, 1, 78, 1, 79, 2, 80, 2,
              81, 1, 82, 4, 83, 1, 84, 3, 85, 1, 86, 4, 87, 1, 88, 0, 89, 1, 90, 2, &H7980, 5, &H7981, 1)
        Dim before = File.ReadAllBytes(root & "setup.dat")
        Dim f = Open(4)
        Assert.Equal({False, True, True, False, False, True, True, False, False, True, False, True, False, True, False, True,
                      True, False, True, False, True, False}, Enumerable.Range(0, 22).Select(Function(i) Rb(f, i).Checked))
        Assert.Equal({9, 1, 1, 0, 1, 1, 1, 1, 4, 1, 3, 1, 4, 1, 0, 2},
                     {1, 2, 9, 4, 10, 11, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22}.Select(Function(n) Cb(f, "ComboBox" & n).SelectedIndex))
        Assert.Equal({4, 0, 0, 0, 3}, DirectCast(Helpers.Field(f, "CmbBoxs"), ComboBox()).Select(Function(c) c.SelectedIndex))
        Assert.Equal("01.05", DirectCast(Helpers.Field(f, "Label37"), Label).Text)
        Dim p1 As Panel = Helpers.Field(f, "Panel34"), p2 As Panel = Helpers.Field(f, "Panel35"), top = p1.Top
        DirectCast(Helpers.Field(f, "btnPage"), Button).PerformClick()
        Assert.Equal(top, p2.Top)

        Cb(f, "ComboBox15").SelectedIndex = 2
        Assert.Equal({"設定を変更しますか？", "書き込みが終了しました。"}, CloseWith(f, DialogResult.Yes))
        SavedExactly(before, root, 4, 82, 82)
        Assert.Equal(2, File.ReadAllBytes(root & "setup.dat")(82))
        Assert.Equal(2, CardCheck(root))
    End Sub

    'パスワード設定 opens FrmID in set mode; the saved code opens the card in the viewer's check and
    'FrmID check mode, a wrong code is refused; パスワード解除 then turns the question off.
    <Fact>
    Public Sub PasswordSetInTheDialogIsTheCardsPassword()
        For Each model In {3, 4}
            Dim root = NewCard(model)
            For Each code In {"1A2Z", ""}
                Dim f = Open(model)
                Using a As New Answerer With {.Code = code}
                    Helpers.CallPrivate(f, "BtnSetPass_Click", f, EventArgs.Empty)
                End Using
                Assert.False(DirectCast(Helpers.Field(f, "BtnSetPass"), Button).Enabled)
                Assert.Equal("パスワード設定を変更しますか？", CloseWith(f, DialogResult.Yes)(0))
                CardCheck(root)
                Dim pw = Helpers.Field(Mdl, "SetUp_PW")
                Assert.Equal(If(code = "", &HAA, &H55), CInt(Helpers.Field(pw, "PWOnOff")))
            Next
            Dim log = File.ReadAllBytes(root & "setup.dat").Skip(If(model = 4, &H7C70, &H1C70)).Take(192).ToArray()
            Assert.Equal({8, 1, 10, 2, 35}, {log(12), log(10), log(11), log(14), log(15)})
            Assert.Equal({8, 255, 255}, {log(96 + 12), log(96 + 10), log(96 + 15)})
        Next

        For Each model In {3, 4}
            Dim root = NewCard(model)
            Dim f = Open(model)
            Using a As New Answerer With {.Code = "Q7X0"}
                Helpers.CallPrivate(f, "BtnSetPass_Click", f, EventArgs.Empty)
            End Using
            CloseWith(f, DialogResult.Yes)
            CardCheck(root)
            Mdl.GetField("intPWNGCnt").SetValue(Nothing, 0) 'as PrFncCheckPassWord before FrmID
            Dim pw As ValueType = Helpers.Field(Mdl, "SetUp_PW")
            pw.GetType().GetField("blnPwInOK").SetValue(pw, False)
            Mdl.GetField("SetUp_PW").SetValue(Nothing, pw)
            Using id As New FrmID()
                Helpers.CallPrivate(id, "FrmID_Load", id, EventArgs.Empty)
                Assert.False(DirectCast(Helpers.Field(id, "BtnOnOff"), Button).Visible)
                Dim boxes() As TextBox = Helpers.Field(id, "TextBoxs")
                For Each code In {"Q7X1", "Q7X0"}
                    For i = 0 To 3 : boxes(i).Text = code(i) : Next
                    Helpers.CallPrivate(id, "Btn_OK_Click", id, EventArgs.Empty)
                    Assert.Equal(code = "Q7X0", CBool(Helpers.Field(Helpers.Field(Mdl, "SetUp_PW"), "blnPwInOK")))
                Next
            End Using
        Next
    End Sub

End Class
