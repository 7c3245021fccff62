Imports PRO4View

''' <summary>Opening a card folder as Timer_Status_Tick does: model check, PrFncCheckSystemFiles,
''' the category lists and the thumbnail list, on cards that CardMaker writes.</summary>
Public Class CardTests
    Implements IDisposable

    Private Shared ReadOnly Mdl As Type = GetType(Frm_Main).Assembly.GetType("PRO4View.mdlAvi")

    'mdlAvi is Friend: its Sys structure and fields are reached by reflection.
    Private Shared Function SysOf(name As String) As Object
        Return Helpers.Field(Helpers.Field(Mdl, "Sys"), name)
    End Function

    Private Shared Sub SetSys(name As String, value As Object)
        Dim s As ValueType = Helpers.Field(Mdl, "Sys") 'typed, so VB does not copy the boxed structure
        s.GetType().GetField(name).SetValue(s, value)
        Mdl.GetField("Sys").SetValue(Nothing, s)
    End Sub

    Private ReadOnly made As New List(Of String)

    Private Function NewCard(model As Integer, Optional password As String = Nothing) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "cardtest_" & Guid.NewGuid().ToString("N"))
        made.Add(dir)
        CardMaker.Write(Path.Combine(dir, "card"), model, password)
        Return Path.Combine(dir, "card") & "\"
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Helpers.DisposeDefaultMain()    'FrmID_Load centres the box on it
        For Each d In made : Directory.Delete(d, True) : Next
    End Sub

    'The form as Timer_Status_Tick leaves it before the checks: root set, model read from setup.dat.
    Private Shared Function OpenForm(root As String) As Frm_Main
        Dim f As New Frm_Main()
        Helpers.CallPrivate(f, "PrSubSetCtrls")
        SetSys("strRootDir", root)
        SetSys("strPersonalDir", Nothing)
        Assert.True(Helpers.CallPrivate(f, "PrFncChkModel", root & "setup.dat"))
        Mdl.GetField("mintModel").SetValue(Nothing, Helpers.CallPrivate(f, "PrFncGetModel", root & "setup.dat"))
        Return f
    End Function

    'A model-3 card passes the checks and lists its three recordings (newest first, each with a
    'frame grabbed through the graph as thumbnail), the card's name and its one shock event.
    <Fact>
    Public Sub ModelThreeCardListsItsRecordingsThumbnailsAndEvent()
        Dim root = NewCard(3)
        Using f = OpenForm(root)
            Assert.Equal(3, Helpers.Field(Mdl, "mintModel"))
            Dim a() As Object = {0UI}
            Assert.True(Helpers.CallPrivate(f, "PrFncCheckSystemFiles", a))
            Assert.Equal(&H1234ABCDUI, CUInt(a(0)))
            Assert.Equal("SYNTH-CARD", DirectCast(Helpers.Field(f, "LblSDCard"), Label).Text)

            Dim temp = Path.GetDirectoryName(root.TrimEnd("\"c)) & "\prov\"
            SetSys("strTempDir", temp)
            Helpers.MakeApTemp(f, temp)
            Dim h = f.Handle 'PrSubMakeDspData hands each frame grab to the form through Invoke
            Mdl.GetField("mBGW_Status").SetValue(Nothing, 0)    'no worker job yet, as at the program's start (see PlaybackTests)
            Helpers.CallPrivate(Mdl, "PuSubReadSystemFile", 0)
            Assert.Equal(3, SysOf("intCountChapter"))
            Helpers.CallPrivate(f, "PrSubMakeDspData_Ini", 0)
            Helpers.CallPrivate(f, "PrSubMakeDspData", 0, 6)
            Helpers.CallPrivate(f, "PrSubSetMenuClear")
            Helpers.CallPrivate(f, "PrSubDspMenu", 0)
            Assert.Equal({"20240517102000", "20240517102020", "20240517102040"}, SysOf("strAllTitle"))
            Dim labels() As Label = Helpers.Field(f, "Labels")
            Dim pics() As PictureBox = Helpers.Field(f, "PictBoxs")
            Assert.Equal("2024/05/17  10:20:40", labels(0).Text)
            Assert.Equal("2024/05/17  10:20:00", labels(2).Text)
            Assert.Equal("", labels(3).Text)
            For i = 0 To 2
                Dim px = DirectCast(pics(i).Image, Bitmap).GetPixel(2, 2)
                Assert.True(px.R > 200 AndAlso px.G < 60 AndAlso px.B < 60, px.ToString())
            Next

            Helpers.CallPrivate(Mdl, "PuSubReadSystemFile", 2)
            Assert.Equal(1, SysOf("intCountChapter"))
            Assert.Equal(5.0, SysOf("dblEventGMax")(0), 2)
            Assert.Equal(55, SysOf("intEventSMax")(0))
        End Using
    End Sub

    'The checks of PrFncCheckSystemFiles, without its message boxes: a system.sys whose checksum
    'fails, a setup.dat whose checksum fails, and a system.sys whose pass key is not the card's.
    <Fact>
    Public Sub DamagedFilesAndForeignPassKeyAreRefused()
        Dim key As UInteger
        Dim root = NewCard(3)
        Using f = OpenForm(root)
            Assert.True(CheckFile(f, "PrFncIniChkSystem", key))
            Assert.True(CheckFile(f, "PrFncIniChkSetupData", key))

            Dim sys = File.ReadAllBytes(root & "System.sys")
            sys(100) = sys(100) Xor &HFF
            WriteBoth(root, "ystem.sys", sys)
            Assert.False(CheckFile(f, "PrFncIniChkSystem", key))

            sys(100) = sys(100) Xor &HFF
            BitConverter.GetBytes(&H55555555UI).CopyTo(sys, 36)
            BitConverter.GetBytes(CUInt(Helpers.CallPrivate(f, "PrFncAddSum", sys, 0, 106492))).CopyTo(sys, 106492)
            WriteBoth(root, "ystem.sys", sys)
            Assert.True(CheckFile(f, "PrFncIniChkSystem", key))
            Assert.Equal(&H55555555UI, key)
            Assert.False(CheckFile(f, "PrFncIniChkSetupData", key))

            Dim setup = File.ReadAllBytes(root & "Setup.dat")
            setup(200) = setup(200) Xor &HFF
            WriteBoth(root, "etup.dat", setup)
            Assert.False(CheckFile(f, "PrFncIniChkSetupData", &H1234ABCDUI))
        End Using
    End Sub

    'A folder of saved clips (PrFncGetFileInfo): a last file without the recorder's marker is
    'skipped, not the whole folder, and an 80-minute clip keeps its length (33,333 us x 144,000).
    <Fact>
    Public Sub FolderOfClipsSkipsAForeignFileAndKeepsLongLengths()
        Dim dir = NewCard(3) & "saved"
        Directory.CreateDirectory(dir)
        Dim names = {"a_0_0.avi", "a_0_1.avi", "zz.avi"}
        For i = 0 To 2
            Dim b(1023) As Byte
            BitConverter.GetBytes(33333UI).CopyTo(b, &H20)
            BitConverter.GetBytes(144000UI).CopyTo(b, &H30)
            BitConverter.GetBytes(CShort(2024)).CopyTo(b, 512)
            b(514) = 5 : b(515) = 17 : b(516) = 10 : b(517) = 20
            b(520) = i Mod 2                                       'track number
            If i < 2 Then BitConverter.GetBytes(&H12345678UI).CopyTo(b, 1020)  'the recorder's marker
            File.WriteAllBytes(Path.Combine(dir, names(i)), b)
        Next
        Using f As New Frm_Main()
            DirectCast(Helpers.Field(f, "Timer_View"), Timer).Enabled = False
            Assert.True(Helpers.CallPrivate(f, "PrFncGetFileInfo", New Object() {names.Select(Function(n) Path.Combine(dir, n)).ToArray()}))
            Dim first = DirectCast(Helpers.Field(f, "StructAviFileInfo"), Array).GetValue(0, 0)
            Assert.Equal(33333L * 144000, CLng(Helpers.Field(first, "lngTrTime")))
        End Using
    End Sub

    'A password card (setup.dat &H55) is opened by its four characters in FrmID; a wrong one is
    'refused, counted in intPWNGCnt and the boxes are emptied for the next try.
    <Fact>
    Public Sub PasswordCardAsksForItsCode()
        Dim key As UInteger
        Using f = OpenForm(NewCard(3, "1A2Z")), id As New FrmID()
            Assert.True(CheckFile(f, "PrFncIniChkSystem", key))
            Assert.True(CheckFile(f, "PrFncIniChkSetupData", key))
            Assert.Equal(&H55, CInt(Helpers.Field(Helpers.Field(Mdl, "SetUp_PW"), "PWOnOff")))

            Mdl.GetField("intPWNGCnt").SetValue(Nothing, 0)
            Helpers.CallPrivate(id, "FrmID_Load", id, EventArgs.Empty)
            Dim boxes() As TextBox = Helpers.Field(id, "TextBoxs")
            For Each code In {"1A2Y", "1A2Z"}
                For i = 0 To 3 : boxes(i).Text = code(i) : Next
                Helpers.CallPrivate(id, "Btn_OK_Click", id, EventArgs.Empty)
                If code = "1A2Y" Then
                    Assert.Equal(1, Helpers.Field(Mdl, "intPWNGCnt"))
                    Assert.False(Helpers.Field(Helpers.Field(Mdl, "SetUp_PW"), "blnPwInOK"))
                    Assert.Equal("", boxes(0).Text)
                End If
            Next
            Assert.True(Helpers.Field(Helpers.Field(Mdl, "SetUp_PW"), "blnPwInOK"))
        End Using
    End Sub

    Private Shared Function CheckFile(f As Frm_Main, name As String, ByRef key As UInteger) As Boolean
        Dim a() As Object = {0, key}
        CheckFile = Helpers.CallPrivate(f, name, a)
        key = a(1)
    End Function

    Private Shared Sub WriteBoth(root As String, name As String, data As Byte())
        File.WriteAllBytes(root & "S" & name, data)
        File.WriteAllBytes(root & "s" & name, data)
    End Sub

End Class
