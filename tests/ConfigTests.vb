Imports PRO4View

''' <summary>本体設定: FrmConfig (model 3), FrmConfig_Pr4 (model 4), FrmID in set mode, on CardMaker
''' cards; Answerer answers the forms' questions inside their modal loops.</summary>
Public Class ConfigTests

    Private Shared ReadOnly Mdl As Type = GetType(Frm_Main).Assembly.GetType("PRO4View.mdlAvi")
    Private Const ASKSAVE = "設定を変更しますか？", WRITTEN = "書き込みが終了しました。", ERASEQ = "設定変更を行うと録画データが消去されます。"

    'Answers message boxes from Replies (No when empty; texts to Asked), FrmID with Code (パスワード
    '解除 when ""); a failure is added to Asked.
    Private Class Answerer
        Implements IDisposable
        Public ReadOnly Asked As New List(Of String), Replies As New Queue(Of DialogResult)
        Public Code As String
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
                        Dim boxes() As TextBox = Helpers.Field(fo, "TextBoxs")
                        For i = 0 To 3 : boxes(i).Text = If(Code = "", "", Code(i)) : Next
                        Helpers.CallPrivate(fo, If(Code = "", "BtnOnOff_Click", "Btn_OK_Click"), fo, EventArgs.Empty)
                    Else
                        Done.Remove(fo)
                        Continue For
                    End If
                Catch ex As Exception
                    Asked.Add(ex.ToString())
                    fo.Close()
                End Try
                Exit For
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            T.Dispose()
        End Sub
    End Class

    Private Shared Sub SetField(name As String, field As String, value As Object)
        Dim s As ValueType = Helpers.Field(Mdl, name)
        s.GetType().GetField(field).SetValue(s, value)
        Mdl.GetField(name).SetValue(Nothing, s)
    End Sub

    'The default main window the dialogs centre on; its view timer must not tick without card lists.
    Private Shared Function MainForm() As Frm_Main
        Dim forms = Mdl.Assembly.GetType("PRO4View.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        MainForm = forms.GetType().GetProperty("Frm_Main").GetValue(forms)
        DirectCast(Helpers.Field(MainForm, "Timer_View"), Timer).Enabled = False
    End Function

    'A card (root) with setup_b.dat. Forms write setup(_b).dat, the viewer reads Setup(_b).dat: one
    'file each on a card, two here (CardCheck copies them).
    Private Shared Function NewCard(model As Integer) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "cfgtest" & Guid.NewGuid().ToString("N"), "card"), root = dir & "/"
        CardMaker.Write(dir, model)
        File.Copy(root & "setup.dat", root & "setup_b.dat")
        SetField("Sys", "strRootDir", dir & "\")
        SetField("Sys", "intAllDataZero", 0)
        Mdl.GetField("mintModel").SetValue(Nothing, model)
        'model 4 stores these sizes/rates above their list indexes
        If model = 4 Then Patch(root, 4, 30, 2, 31, 2, 79, 1)
        Return root
    End Function

    'Sets setup bytes (offset, value pairs) in both files and seals the settings part again.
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

    'Opens the form as PrSubSet_SDConfig does, no password pending (as after Frm_Main_Load); form
    'names another settings form of that model.
    Private Shared Function Open(model As Integer, Optional form As String = Nothing) As Form
        MainForm()
        SetField("SetUp_PW_Set", "blnPwInOK", False)
        Open = Activator.CreateInstance(Mdl.Assembly.GetType("PRO4View." & If(form, If(model = 4, "FrmConfig_Pr4", "FrmConfig"))), True)
        Open.Show()
    End Function

    'Runs act with the questions answered in turn; returns what was asked.
    Private Shared Function Answer(act As Action, ParamArray replies() As DialogResult) As List(Of String)
        Using a As New Answerer()
            For Each r In replies : a.Replies.Enqueue(r) : Next
            act()
            Return a.Asked
        End Using
    End Function

    'The viewer's setup.dat check at card load; returns the write count of Setup_b.dat.
    Private Shared Function CardCheck(root As String) As Long
        For Each n In {"etup.dat", "etup_b.dat"} : File.Copy(root & "s" & n, root & "S" & n, True) : Next
        Assert.True(Helpers.CallPrivate(MainForm(), "PrFncIniChkSetupData", 0, &H1234ABCDUI))
        Return Helpers.CallPrivate(MainForm(), "PrFncChkSetupFile", 0, &H1234ABCDUI, "Setup_b.dat")
    End Function

    Private Shared Function Ctl(f As Form, name As String) As Object
        Return Helpers.Field(f, name)
    End Function

    Private Shared Function Rb(f As Form, i As Integer) As RadioButton
        Return Helpers.Field(f, "RadioButs")(i)
    End Function

    Private Shared Function Checks(f As Form) As String 'RadioButs checked as 1/0
        Return String.Concat(DirectCast(Ctl(f, "RadioButs"), RadioButton()).Select(Function(r) If(r.Checked, "1", "0")))
    End Function

    'Changed bytes lie in extra (from-to pairs) or where every save writes: change counter, log
    'slot 0 and count, the three write counts (old + 1), the four sums. setup_b.dat = setup.dat.
    Private Shared Function SavedExactly(before As Byte(), root As String, model As Integer, ParamArray extra() As Integer) As Byte()
        Dim P = If(model = 4, &H7A00, &H1A00), L = P + &H200, N = P + &H2800
        Dim b = File.ReadAllBytes(root & "setup.dat"), w = DirectCast(before.Clone(), Byte())
        Assert.Equal(b, File.ReadAllBytes(root & "setup_b.dat"))
        Dim r = {24, 24, P - 12, P - 1, L - 4, L + 7, L + &H70, L + &HCF, N - 12, N - 1, N + &H1F4, N + &H1FF}.Concat(extra).ToArray()
        For i = 0 To r.Length - 1 Step 2 : Array.Copy(b, r(i), w, r(i), r(i + 1) - r(i) + 1) : Next
        Assert.Equal(w, b)
        For Each o In {P - 12, N - 12, N + &H1F4}
            Assert.Equal(BitConverter.ToUInt32(before, P - 12) + 1UI, BitConverter.ToUInt32(b, o))
        Next
        Assert.Equal({1S, CShort(Now.Year)}, {BitConverter.ToInt16(b, L + 6), BitConverter.ToInt16(b, L + &H72)})
        Assert.Equal(b.Skip(24).Take(80), b.Skip(L + &H80).Take(80))
        Dim e = {0, P, L, N, N + &H200}
        For k = 1 To 4 : Assert.Equal(Sum(b, e(k - 1), e(k) - 4), BitConverter.ToUInt32(b, e(k) - 4)) : Next
        Return b
    End Function

    'Model 3: controls show their bytes; LED on + いいえ writes nothing, + はい exactly that byte and
    'the common save bytes (log kind 2), and the viewer's check takes the file.
    <Fact>
    Public Sub ModelThreeShowsTheCardAndSavesOneChangeExactly()
        Dim root = NewCard(3)
        Patch(root, 3, 25, 1, 26, 1, 27, 6, 28, 1, 30, 2, 31, 2, 32, 1, 33, 7, 34, 3, 36, 4,
              38, 5, 40, &H87, 41, &HD6, 42, &H12, 44, 2, 45, 1, 46, 8, 47, 1)
        Dim before = File.ReadAllBytes(root & "setup.dat")
        Dim f = Open(3)
        Assert.Equal("1010100110011010", Checks(f))
        Assert.Equal({6, 2, 1, 3, 7, 5, 4, 2, 8}, {1, 2, 9, 4, 3, 5, 6, 7, 8}.Select(Function(n) Ctl(f, "ComboBox" & n).SelectedIndex))
        Assert.True(DirectCast(Ctl(f, "ChkButs"), CheckBox()).All(Function(c) c.Checked))
        Assert.Equal("1234.57 Km", Ctl(f, "Label19").Text)
        Assert.Equal("SYNTH-CARD", Ctl(f, "txtSdName").Text.TrimEnd(ChrW(0)))

        Rb(f, 10).PerformClick()
        Assert.Equal({ASKSAVE}, Answer(AddressOf f.Close, DialogResult.No))
        Assert.Equal(before, File.ReadAllBytes(root & "setup.dat"))

        f = Open(3)
        Rb(f, 10).PerformClick()
        Assert.Equal({ASKSAVE, WRITTEN}, Answer(AddressOf f.Close, DialogResult.Yes))
        Dim s = SavedExactly(before, root, 3, 35, 35)
        Assert.Equal({1, 1, 2}, {s(35), s(24), s(&H1C7C)})
        Assert.Equal(2, CardCheck(root))
    End Sub

    'Model 4: both pages (btnPage swaps them) and the firmware version; parking shock level saved.
    <Fact>
    Public Sub ModelFourShowsBothPagesAndSavesOneChangeExactly()
        Dim root = NewCard(4)
        Patch(root, 4, 26, 1, 27, 9, 29, 1, 31, 3, 33, 4, 46, 3, 76, 2, 77, 1, 78, 1, 79, 2, 80, 2,
              81, 1, 82, 4, 83, 1, 84, 3, 85, 1, 86, 4, 87, 1, 89, 1, 90, 2, &H7980, 5, &H7981, 1)
        Dim before = File.ReadAllBytes(root & "setup.dat")
        Dim f = Open(4)
        Assert.Equal("0110011001010101101010", Checks(f))
        Assert.Equal({9, 1, 1, 0, 4, 0, 3, 1, 1, 1, 1, 4, 1, 3, 1, 4, 1, 0, 2},
                     {1, 2, 9, 4, 3, 5, 8, 10, 11, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22}.Select(Function(n) Ctl(f, "ComboBox" & n).SelectedIndex))
        Assert.Equal("01.05", Ctl(f, "Label37").Text)
        Dim top = Ctl(f, "Panel34").Top
        Ctl(f, "btnPage").PerformClick()
        Assert.Equal(top, Ctl(f, "Panel35").Top)

        Ctl(f, "ComboBox15").SelectedIndex = 2
        Assert.Equal({ASKSAVE, WRITTEN}, Answer(AddressOf f.Close, DialogResult.Yes))
        Assert.Equal(2, SavedExactly(before, root, 4, 82, 82)(82))
        Assert.Equal(2, CardCheck(root))
    End Sub

    'A code set in FrmID (set mode, pasted in lowercase) is the one the card check and FrmID check
    'mode take, a symbol failing; パスワード解除 writes the off state; both are logged.
    <Fact>
    Public Sub PasswordSetInTheDialogIsTheCardsPassword()
        For Each model In {3, 4}
            Dim root = NewCard(model)
            For Each code In {"1a2z", ""}  'pasted lowercase is taken as the capital
                Dim f = Open(model)
                Using a As New Answerer With {.Code = code}
                    Helpers.CallPrivate(f, "BtnSetPass_Click", f, EventArgs.Empty)
                End Using
                Assert.False(Ctl(f, "BtnSetPass").Enabled)
                Assert.Equal({"パスワード設定を変更しますか？", WRITTEN}, Answer(AddressOf f.Close, DialogResult.Yes))
                CardCheck(root)
                Assert.Equal(If(code = "", &HAA, &H55), CInt(Helpers.Field(Helpers.Field(Mdl, "SetUp_PW"), "PWOnOff")))
                If code = "" Then Exit For
                Mdl.GetField("intPWNGCnt").SetValue(Nothing, 0) 'as PrFncCheckPassWord before FrmID
                SetField("SetUp_PW", "blnPwInOK", False)
                Using id As New FrmID()
                    Helpers.CallPrivate(id, "FrmID_Load", id, EventArgs.Empty)
                    Dim boxes() As TextBox = Helpers.Field(id, "TextBoxs")
                    For Each tried In {"1A2Y", "1A2!", "1A2Z"}
                        For i = 0 To 3 : boxes(i).Text = tried(i) : Next
                        Helpers.CallPrivate(id, "Btn_OK_Click", id, EventArgs.Empty)
                        Assert.Equal(tried = code.ToUpper(), CBool(Helpers.Field(Helpers.Field(Mdl, "SetUp_PW"), "blnPwInOK")))
                    Next
                End Using
                SetField("SetUp_PW", "blnPwInOK", False) 'as before the card check, for other tests
            Next
            Dim log = File.ReadAllBytes(root & "setup.dat").Skip(If(model = 4, &H7C70, &H1C70)).Take(192).ToArray()
            Assert.Equal({8, 1, 10, 2, 35, 8, 255, 255, 255, 255}, {12, 10, 11, 14, 15, 108, 106, 107, 110, 111}.Select(Function(i) CInt(log(i))))
        Next
    End Sub

    'Model 3: check box and list go together; speed event on turns the alarm on (100km/h), off again
    'when the erase question is declined; a kind changed from the file asks the erase question
    '(いいえ undoes it, はい marks byte 4); all kinds off is refused. 録画データ消去 joins the save
    'question; the log kind is 2 + &H20.
    <Fact>
    Public Sub ControlRulesHoldAndTheEraseAnswerIsSaved()
        Dim root = NewCard(3)
        Patch(root, 3, 26, 1, 29, 1)
        Dim f = Open(3)
        Assert.Equal({ERASEQ}, Answer(Sub() Rb(f, 4).PerformClick(), DialogResult.No))
        Assert.Equal({False, 0}, {Ctl(f, "CheckBox5").Checked, Ctl(f, "ComboBox8").SelectedIndex})
        Helpers.CallPrivate(Ctl(f, "CheckBox2"), "OnClick", EventArgs.Empty)
        Assert.Equal({1, True}, {Ctl(f, "ComboBox5").SelectedIndex, Ctl(f, "ComboBox5").Enabled})
        Ctl(f, "ComboBox5").SelectedIndex = 0
        Assert.Equal({False, False}, {Ctl(f, "CheckBox2").Checked, Ctl(f, "ComboBox5").Enabled})

        Dim asked = Answer(Sub()
                               Rb(f, 4).PerformClick()  'speed event on: はい
                               Rb(f, 7).PerformClick()  'always-record off: いいえ
                               Assert.True(Rb(f, 6).Checked)
                               Rb(f, 5).PerformClick()  'speed event back to the file's off
                               Rb(f, 3).PerformClick()  'shock off: はい
                               Rb(f, 7).PerformClick()  'the last kind on: refused
                           End Sub, DialogResult.Yes, DialogResult.No, DialogResult.Yes)
        Assert.Equal({ERASEQ, ERASEQ, ERASEQ, "再生設定をすべてOFFすることはできません。"}, asked)
        Assert.True(Rb(f, 6).Checked)
        Assert.Equal({True, 10}, {Ctl(f, "CheckBox5").Checked, Ctl(f, "ComboBox8").SelectedIndex})
        Assert.False(Ctl(f, "ComboBox1").Enabled)

        Ctl(f, "BtnSetDataClr").PerformClick()
        Assert.Equal("録画したデータを消去し、" & vbCrLf & ASKSAVE, Answer(AddressOf f.Close, DialogResult.Yes)(0))
        Dim s = File.ReadAllBytes(root & "setup.dat")
        Assert.Equal({&H55, 0, 0, 1, 10, &H22}, {s(4), s(26), s(28), s(29), s(46), s(&H1C7C)})
    End Sub

    'Model 3: SD名称 and odometer clear write the UTF-16 name and 0 km (log kind 2 + &H80); 工場出荷時
    'に戻す the defaults, reset marks, counter 1, password off, no name. Model 4: a card that cannot
    'be written stays as it was and both copies go to the desktop.
    <Fact>
    Public Sub ButtonsWriteWhatTheirHandlersSetAndTheDesktopIsTheFallback()
        Dim root = NewCard(3)
        Patch(root, 3, 26, 1, 29, 1, 40, 9, 42, 1)
        Dim before = File.ReadAllBytes(root & "setup.dat")
        Dim f = Open(3)
        Ctl(f, "txtSdName").Text = "営業車7"
        Ctl(f, "BtnClrOdd").PerformClick()
        Assert.Equal("0.00 Km", Ctl(f, "Label19").Text)
        Answer(AddressOf f.Close, DialogResult.Yes)
        Dim s = SavedExactly(before, root, 3, 40, 43, &H4200, &H43FB)
        Assert.Equal("営業車7", Text.Encoding.Unicode.GetString(s, &H4200, 500).TrimEnd(ChrW(0)))
        Assert.Equal({0UI, &H11223344UI}, {BitConverter.ToUInt32(s, 40), BitConverter.ToUInt32(s, &H43F8)})
        Assert.Equal(&H82, s(&H1C7C))
        For Each model In {3, 4}  'a name over 32 Shift_JIS bytes is cut at a whole character
            root = NewCard(model)
            f = Open(model)
            Ctl(f, "txtSdName").Text = New String("営"c, 17)
            Answer(AddressOf f.Close, DialogResult.Yes)
            s = File.ReadAllBytes(root & "setup.dat")
            Assert.Equal(New String("営"c, 16), Text.Encoding.Unicode.GetString(s, If(model = 4, &HA200, &H4200), 500).TrimEnd(ChrW(0)))
        Next

        root = NewCard(3)
        Patch(root, 3, 25, 1, 33, 2, 46, 3)
        f = Open(3)
        Assert.EndsWith("工場出荷時の状態に戻しますか？", Answer(Sub() Ctl(f, "BtnSetInit").PerformClick(), DialogResult.Yes)(0))
        s = File.ReadAllBytes(root & "setup.dat")
        Assert.Equal({&H55, &H55, &H55, 1, 1, 1, 4, 0, 1, 1, 1, 5, 8, &HFF, &HFF, 0, 0, &HFF, &HAA},
                     {4, 5, 7, 24, 25, 26, 27, 28, 29, 30, 31, 33, 34, 37, 39, 46, 40, 51, &H1A19}.Select(Function(i) CInt(If(i = &H1A19, s(i) Xor s(&H1A14) Xor s(&H1A15), s(i)))))
        Assert.True(s.Skip(&H4200).Take(&H1F4).All(Function(x) x = 0))
        Assert.Equal(&H10 Or &H20 Or 2 Or &H80, CInt(s(&H1C7C)))
        Assert.StartsWith("録画データクリアまたは、出荷状態設定を検出", Answer(Sub() Open(3)).Single())

        root = NewCard(4)
        File.Delete(root & "setup_b.dat")
        before = File.ReadAllBytes(root & "setup.dat")
        Dim desk = root & "desk", was = Environment.GetEnvironmentVariable("XDG_DESKTOP_DIR")
        Directory.CreateDirectory(desk)
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", desk)
        Try
            f = Open(4)
            Rb(f, 14).PerformClick()
            Assert.StartsWith("SDカードに書き込みができませんでした。", Answer(AddressOf f.Close, DialogResult.Yes)(1))
        Finally
            Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", was)
        End Try
        Assert.Equal(before, File.ReadAllBytes(root & "setup.dat"))
        File.Copy(desk & "/setup.dat", root & "setup_b.dat")
        File.Copy(desk & "/setup_b.dat", root & "setup.dat", True)
        Assert.Equal(1, SavedExactly(before, root, 4, 47, 47)(47))

        For Each model In {3, 4}  'the desktop cannot be written either: the form says so
            root = NewCard(model)
            File.Delete(root & "setup_b.dat")
            Directory.CreateDirectory(root & "desk/setup.dat")
            Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", root & "desk")
            Try
                f = Open(model)
                Rb(f, 14).PerformClick()
                Assert.Equal({ASKSAVE, "書き込みができません。"}, Answer(AddressOf f.Close, DialogResult.Yes))
            Finally
                Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", was)
            End Try
        Next
    End Sub

    'A setup.dat whose log sum fails opens on zeros the size of the whole file, and closing writes
    'nothing; so does a missing setup.dat in the model-3 forms (no End); model 4's frame-rate byte 1
    'shows the first rate.
    <Fact>
    Public Sub BadSumOpensOnZerosAndFrameRateOneIsTheFirstRate()
        For Each model In {3, 4}
            Dim root = NewCard(model), L = If(model = 4, &H7C08, &H1C08)
            Dim s = File.ReadAllBytes(root & "setup.dat")
            s(L) = s(L) Xor 1
            File.WriteAllBytes(root & "setup.dat", s)
            Dim f = Open(model)
            Assert.Equal(If(model = 4, &HA400, &H4400), DirectCast(Ctl(f, "bytSetUp"), Byte()).Length)
            Answer(AddressOf f.Close)
            Assert.Equal(s, File.ReadAllBytes(root & "setup.dat"))
        Next
        Dim root3 = NewCard(3)
        For Each name In {"setup.dat", "Setup.dat"} : File.Delete(root3 & name) : Next
        For Each form In {"FrmConfig", "FrmConfig_v"}
            Dim f3 = Open(3, form)
            Assert.Equal(&H4400, DirectCast(Ctl(f3, "bytSetUp"), Byte()).Length)
            Answer(AddressOf f3.Close)
            Assert.False(File.Exists(root3 & "setup.dat"))
        Next
        Dim root4 = NewCard(4)
        Patch(root4, 4, 31, 1)
        Dim f4 = Open(4)
        Assert.Equal(0, Ctl(f4, "ComboBox9").SelectedIndex)
        Answer(AddressOf f4.Close)
    End Sub

End Class
