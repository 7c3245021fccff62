Imports PRO4View

''' <summary>Playing a recording of a CardMaker card as a click on its thumbnail does: BgWorker1 builds
''' the clip (PuSubMkAvi_ini, PuSubMkAvi), the graphs play it on the DirectShow stand-in, and the
''' controls and the end-of-track switch act on the graphs.</summary>
Public Class PlaybackTests

    Private Shared ReadOnly Mdl As Type = GetType(Frm_Main).Assembly.GetType("PRO4View.mdlAvi")

    Private Shared Function SysOf(name As String) As Object
        Return Helpers.Field(Helpers.Field(Mdl, "Sys"), name)
    End Function

    'Held as ValueType: a boxed structure in an Object variable is copied when passed on.
    Private Shared Sub SetSys(name As String, value As Object)
        Dim s As ValueType = Helpers.Field(Mdl, "Sys")
        s.GetType().GetField(name).SetValue(s, value)
        Mdl.GetField("Sys").SetValue(Nothing, s)
    End Sub

    Private Shared Sub SetMkAvi(name As String, value As Object)
        Dim m As ValueType = SysOf("MkAvi")
        m.GetType().GetField(name).SetValue(m, value)
        SetSys("MkAvi", m)
    End Sub

    'A model-3 card opened and listed in its ALL category, as Frm_Main_Load and Timer_Status_Tick
    'leave it.
    Private Shared Function ListedCard() As Frm_Main
        Dim root = Path.Combine(Path.GetTempPath(), "playtest_" & Guid.NewGuid().ToString("N"), "card")
        CardMaker.Write(root, 3)
        root &= "\"
        Dim f As New Frm_Main()
        DirectCast(Helpers.Field(f, "Timer_View"), Timer).Enabled = False    'as Frm_Main_Load does
        'The view timers (Timer_View is on from the designer until Load) must not tick into later tests.
        AddHandler f.Disposed, Sub() Array.ForEach({"Timer_View", "Timer_Draw"}, Sub(t) DirectCast(Helpers.Field(f, t), Timer).Enabled = False)
        Helpers.CallPrivate(f, "PrSubSetCtrls")
        Helpers.CallPrivate(f, "PrSubSetToolTip")
        Dim jc = Mdl.GetField("JpgComm")
        jc.SetValue(Nothing, Array.CreateInstance(jc.FieldType.GetElementType(), 1))
        Mdl.GetField("DbDurat").SetValue(Nothing, New Double() {0})
        SetSys("strRootDir", root)
        SetSys("strPersonalDir", Nothing)
        Assert.True(Helpers.CallPrivate(f, "PrFncChkModel", root & "setup.dat"))
        Mdl.GetField("mintModel").SetValue(Nothing, Helpers.CallPrivate(f, "PrFncGetModel", root & "setup.dat"))
        Assert.True(Helpers.CallPrivate(f, "PrFncCheckSystemFiles", New Object() {0UI}))
        Dim temp = Path.GetDirectoryName(root.TrimEnd("\"c)) & "\prov\"
        SetSys("strTempDir", temp)
        Helpers.MakeApTemp(f, temp)
        Dim h = f.Handle
        'No worker job yet, as at the program's start: with one, PuSubReadSystemFile would refresh
        'the default Frm_Main (a second form whose view timer ticks with no clip data).
        Mdl.GetField("mBGW_Status").SetValue(Nothing, 0)
        Helpers.CallPrivate(Mdl, "PuSubReadSystemFile", 0)
        Helpers.CallPrivate(f, "PrSubMakeDspData_Ini", 0)
        Helpers.CallPrivate(f, "PrSubMakeDspData", 0, 6)
        Helpers.CallPrivate(f, "PrSubSetMenuClear")
        Helpers.CallPrivate(f, "PrSubDspMenu", 0)
        'Timer_Status_Tick turns the view timer on again once the card is read, on this thread (the
        'worker's later Enabled = True then changes nothing).
        DirectCast(Helpers.Field(f, "Timer_View"), Timer).Enabled = True
        Return f
    End Function

    'Builds the clip of list entry 0 (blocks 0 and 1, 2 x 22 frames) with mdlAvi as BgWorker1 job 1
    'does; with blocksPerTrack 1 each block becomes a track of its own.
    Private Shared Function BuildClip(blocksPerTrack As Integer) As String
        SetMkAvi("intArrayNo", 0)
        Helpers.CallPrivate(Mdl, "PuSubMkAvi_ini", 0, 0)
        Mdl.GetField("DEF_CNT_FILE_CONNECT").SetValue(Nothing, blocksPerTrack)
        For t = 0 To 1 \ blocksPerTrack
            SetMkAvi("intSaveNo", t)
            Helpers.CallPrivate(Mdl, "PuSubMkAvi", 0, 0)
        Next
        Return SysOf("MkAvi").strSavePath & "20240517102000_0_"
    End Function

    Private Shared Function Pump(done As Func(Of Boolean), Optional ms As Integer = 20000) As Boolean
        Dim sw = Stopwatch.StartNew()
        While Not done() AndAlso sw.ElapsedMilliseconds < ms
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return done()
    End Function

    Private Shared Function Grab(f As Frm_Main, g As DirectShowUtility.FilterGraphManager) As Color
        Dim jpg = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".jpg")
        Assert.True(Helpers.CallPrivate(f, "PrFncMkJpg_Export", g, jpg, 0))
        Using b As New Bitmap(jpg)
            Return b.GetPixel(b.Width \ 2, b.Height \ 2)
        End Using
    End Function

    'A click on the oldest thumbnail builds its clip in BgWorker1 and plays it: the file has the
    'frames and frame time of its two blocks and ends with the sub-header (title time, chain end,
    'card name, marker); the clock, track, speed, G and mode texts follow the frame records while
    'the status says 再生中; pause and fast act on the graph.
    <Fact>
    Public Sub ThumbnailClickBuildsTheClipAndPlaysIt()
        Using f = ListedCard()
            Dim pics() As PictureBox = Helpers.Field(f, "PictBoxs")
            Dim worker As ComponentModel.BackgroundWorker = Helpers.Field(f, "BgWorker1")
            Dim status As ToolStripStatusLabel = Helpers.Field(f, "SBLbl_Status")
            Helpers.CallPrivate(f, "PictBoxs_Click", pics(2), EventArgs.Empty)
            Assert.True(Pump(Function() Not worker.IsBusy AndAlso status.Text = "再生中"), status.Text)

            Dim avi = File.ReadAllBytes(SysOf("MkAvi").strSavePath & "20240517102000_0_0.avi")
            Assert.True(File.Exists(SysOf("MkAvi").strSavePath & "20240517102000_0_0.kml"))
            Assert.Equal(44, BitConverter.ToInt32(avi, &H30))
            Assert.Equal(1000000 \ 11, BitConverter.ToInt32(avi, &H20))
            Dim trailer = avi.Skip(avi.Length - 512).ToArray()
            Assert.Equal({&HE8, 7, 5, 17, 10, 20, 0}, trailer.Take(7).Select(Function(x) CInt(x)))
            Assert.Equal(&HFFFF, BitConverter.ToUInt16(trailer, 10))
            Assert.Equal("SYNTH-CARD" & ChrW(0), Text.Encoding.Unicode.GetString(trailer, 104, 22))
            Assert.Equal(&H12345678UI, BitConverter.ToUInt32(trailer, 508))

            Dim g As DirectShowUtility.FilterGraphManager = Helpers.Field(f, "mGrp")
            Assert.Equal(4.0, g.Duration, 3)
            Dim info As Label = Helpers.Field(f, "LblDspInfo")
            Assert.True(Pump(Function() g.CurrentPosition > 1.2))
            Pump(Function() False, 300)
            Assert.Matches("^Track No\.  1  /  1\r?\n2024/05/17  10:20:0[1-3]$", info.Text)
            Assert.Equal("/ 00:00:04", DirectCast(Helpers.Field(f, "SBLbl_Position"), ToolStripStatusLabel).Text.Substring(9))
            Assert.Matches("^[45][0-9]$", DirectCast(Helpers.Field(f, "LblDspSpd"), Label).Text.Trim())
            Assert.StartsWith("前後(X): +0.10", DirectCast(Helpers.Field(f, "LblDsp"), Label).Text)
            Assert.Equal("   SD / 11fps", DirectCast(Helpers.Field(f, "lblRecMode"), Label).Text)
            Assert.True(DirectCast(Helpers.Field(Mdl, "JpgComm"), Array).Length > 40)

            Helpers.CallPrivate(f, "Btn_Play_Click", Nothing, EventArgs.Empty)
            Assert.True(Pump(Function() status.Text = "一時停止中"))
            Helpers.CallPrivate(f, "Btn_Play_Click", Nothing, EventArgs.Empty)
            Helpers.CallPrivate(f, "Btn_BSlw_Click", Nothing, EventArgs.Empty)
            Assert.True(Pump(Function() status.Text = "早送り再生中 × 2"), status.Text)
        End Using
    End Sub

    'The stand-in opens the clip mdlAvi built (OpenFile, Pause): its duration is the file's frames
    'times frame time; the position moves with real time while running; and PrFncMkJpg_Export grabs
    'the frame at the position in the colour of its source JPEG (frame 0 red, frame 1 blue), and
    'reports False for a file it could not write.
    <Fact>
    Public Sub StandInPlaysTheBuiltClipAndGrabsItsFrames()
        Using f = ListedCard()
            Dim avi = BuildClip(8) & "0.avi"
            Using g As New DirectShowUtility.FilterGraphManager()
                g.OpenFile(avi)
                g.Pause()
                Assert.Equal(44 * (1000000 \ 11) / 1000000.0, g.Duration, 6)
                Dim c = Grab(f, g)
                Assert.True(c.R > 200 AndAlso c.B < 60, c.ToString())
                g.CurrentPosition = 1.5 / 11
                c = Grab(f, g)
                Assert.True(c.B > 200 AndAlso c.R < 60, c.ToString())
                Assert.False(Helpers.CallPrivate(f, "PrFncMkJpg_Export", g, Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "x.jpg"), 0))
                g.Play()
                Threading.Thread.Sleep(400)
                Assert.InRange(g.CurrentPosition, 0.4, 1.0)
            End Using
        End Using
    End Sub

    'KeepAspectRate fits the card's 4:3 clip (64x48) into a 1000x500 panel at its own ratio (height
    '500 - 9, width 491 * 4 / 3, centred); a zoom back to 1x in a smaller panel fits it the same way.
    <Fact>
    Public Sub FittedVideoKeepsTheClipsRatio()
        Using f = ListedCard()
            Dim avi = BuildClip(8) & "0.avi"
            Using g As New DirectShowUtility.FilterGraphManager(), p As New Panel()
                p.ClientSize = New Size(1000, 500)
                g.OpenFile(avi)
                g.SetParentWindow(p, True)
                Assert.Equal(New Rectangle(172, 4, 655, 491), Helpers.Field(Helpers.Field(g, "mFilterGraph"), "mWindow"))
                p.ClientSize = New Size(40, 20)
                g.AdjustVideoSize_Point(p, 0, 0, 5)
                Assert.Equal(New Rectangle(12, 4, 15, 11), Helpers.Field(Helpers.Field(g, "mFilterGraph"), "mWindow"))
            End Using
        End Using
    End Sub

    'A block missing when the clip is built is the block error (intErrorNo 1, ErrorNum the block),
    'and missing when the clip's times are read an exception for the caller; neither ends the program.
    <Fact>
    Public Sub MissingBlockIsAnErrorNotTheEnd()
        Using f = ListedCard()
            SetMkAvi("intArrayNo", 0)
            Helpers.CallPrivate(Mdl, "PuSubMkAvi_ini", 0, 0)
            File.Delete(Path.Combine(CStr(SysOf("strRootDir")).TrimEnd("\"c), "0", "1.dat"))
            SetSys("intErrorNo", 0)
            Helpers.CallPrivate(Mdl, "PuSubMkAvi", 0, 0)
            Assert.Equal({1, 1}, {CInt(SysOf("intErrorNo")), CInt(Helpers.Field(Mdl, "ErrorNum"))})
            Assert.ThrowsAny(Of Exception)(Sub() Helpers.CallPrivate(Mdl, "PuSubMkAvi_ini", 0, 0))
        End Using
    End Sub

    'The save job (BgWorker1 job 2) builds each checked entry and copies its clip folder to
    '<path>Al<title>; an entry whose build stops on the block error is not copied.
    <Fact>
    Public Sub SaveJobCopiesTheBuiltClipAndNotAFailedOne()
        Using f = ListedCard()
            Dim out = Path.Combine(Path.GetTempPath(), "savejob_" & Guid.NewGuid().ToString("N"))
            Mdl.GetField("mBGW_Data_Path").SetValue(Nothing, out & "\")
            Dim worker As New ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
            For Each key In {SysOf("uintSavPassKey2"), 0UI}
                SetSys("uintSavPassKey2", key)
                DirectCast(SysOf("intCheckSave"), Integer())(0) = 1
                Helpers.CallPrivate(f, "PrSubBGW_DoWork_Make_Avi", worker, Nothing)
            Next
            Assert.Equal({"Al20240517102000"}, Directory.GetDirectories(out).Select(Function(d) Path.GetFileName(d)))
            Assert.True(File.Exists(Path.Combine(out, "Al20240517102000", "20240517102000_0_0.avi")))
        End Using
    End Sub

    'A step onto the track still being made is refused and leaves the view timer running.
    <Fact>
    Public Sub RefusedStepOntoTrackInMakingKeepsTheViewTimer()
        Using f = ListedCard()
            Dim status As ToolStripStatusLabel = Helpers.Field(f, "SBLbl_Status")
            Dim worker As ComponentModel.BackgroundWorker = Helpers.Field(f, "BgWorker1")
            Helpers.CallPrivate(f, "PictBoxs_Click", DirectCast(Helpers.Field(f, "PictBoxs"), PictureBox())(2), EventArgs.Empty)
            Assert.True(Pump(Function() Not worker.IsBusy AndAlso status.Text = "再生中"), status.Text)
            Dim comp() As Integer = SysOf("intMkComp") : comp(0) = 0
            SetMkAvi("intSaveNo", 1)
            Helpers.CallPrivate(f, "PrSubTrackMove", 1)
            Assert.True(DirectCast(Helpers.Field(f, "Timer_View"), Timer).Enabled)
        End Using
    End Sub

    'PrSubKeepPlaySpeed hands the rate of the playing graph to a new pair (0.2, 2, 4, 8; others
    'leave 1), and at the end of a track PrSubActGrpNext opens the next track in the idle pair at
    'that rate and swaps the pairs; at the end of the last track the graph pauses.
    <Fact>
    Public Sub RateIsKeptAndTheNextTrackFollowsAtTheEnd()
        Using f = ListedCard()
            Dim clip = BuildClip(1)
            Dim a As New DirectShowUtility.FilterGraphManager(), n As New DirectShowUtility.FilterGraphManager()
            a.OpenFile(clip & "0.avi")
            For Each r In {0.2, 2.0, 4.0, 8.0, 1.0}
                n.OpenFile(clip & "1.avi")
                a.IMediaPosition.put_Rate(r)
                Helpers.CallPrivate(f, "PrSubKeepPlaySpeed", a, a, n, New DirectShowUtility.FilterGraphManager())
                Assert.Equal(r, n.CurrentRate)
                n.Destroy()
            Next

            'Both tracks built: the click plays track 0 at once.
            Dim comp() As Integer = SysOf("intMkComp") : comp(0) = 1
            Dim saved() As Integer = SysOf("intMkSaveNo") : saved(0) = 1
            SetMkAvi("intSaveNo", 1)
            Helpers.CallPrivate(f, "PictBoxs_Click", DirectCast(Helpers.Field(f, "PictBoxs"), PictureBox())(2), EventArgs.Empty)
            Dim g1 As DirectShowUtility.FilterGraphManager = Helpers.Field(f, "mGrp")
            Dim g2 As DirectShowUtility.FilterGraphManager = Helpers.Field(f, "mGrp2")
            Assert.Equal(2.0, g1.Duration, 3)
            g1.Play_High() : g1.Play_High()
            g1.CurrentPosition = g1.Duration - 0.5
            Helpers.CallPrivate(f, "PrSubActGrpNext", g1, g2, Helpers.Field(f, "mGrp3"), Helpers.Field(f, "mGrp4"), g1.CurrentPosition)
            Assert.Equal(2, Helpers.Field(f, "mintGraphState"))
            Assert.Equal("1", Helpers.Field(f, "mstrFileName"))
            Assert.Equal(DirectShowUtility.FilterGraphManager.GraphState.Play, g2.State)
            Assert.Equal(4.0, g2.CurrentRate)
            Assert.Equal(2.0, g2.Duration, 3)

            g2.CurrentPosition = g2.Duration
            Helpers.CallPrivate(f, "PrSubActGrpNext", g2, g1, Helpers.Field(f, "mGrp4"), Helpers.Field(f, "mGrp3"), g2.Duration)
            Assert.Equal(DirectShowUtility.FilterGraphManager.GraphState.Pause, g2.State)
            Assert.Equal(2, Helpers.Field(f, "mintGraphState"))
        End Using
    End Sub

    'Every play-bar button names an image of its list by the key the code sets, in the list view
    'and while a clip plays.
    <Fact>
    Public Sub PlayBarButtonsShowImagesOfTheirList()
        Dim buttons = {"Btn_Play", "Btn_Fore", "Btn_Back", "Btn_BSlw", "Btn_FSlw", "Btn_ReStart", "Btn_MkJpg", "BtnMkData", "Btn_Menu", "Btn_Swap", "Btn_Setting"}
        Using f = ListedCard()
            Dim status As ToolStripStatusLabel = Helpers.Field(f, "SBLbl_Status")
            For Each playing In {False, True}
                If playing Then
                    Helpers.CallPrivate(f, "PictBoxs_Click", DirectCast(Helpers.Field(f, "PictBoxs"), PictureBox())(2), EventArgs.Empty)
                    Assert.True(Pump(Function() status.Text = "再生中"), status.Text)
                End If
                For Each name In buttons
                    Dim b As Button = Helpers.Field(f, name)
                    Assert.True(b.ImageList.Images.Keys.Contains(b.ImageKey), name & " " & b.ImageKey)
                Next
            Next
        End Using
    End Sub

End Class
