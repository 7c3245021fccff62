Imports PRO4View

''' <summary>Saving what is seen: the CSV logs of travel and events, the AVI copy and the JPEG still.</summary>
Public Class SaveTests
    Implements IDisposable

    Private Shared ReadOnly Avi As Type = GetType(Frm_Main).Assembly.GetType("PRO4View.mdlAvi")
    Private Shared ReadOnly SJis As Text.Encoding = Text.Encoding.GetEncoding("shift_jis")

    Private Shared Sub SetModule(name As String, value As Object)
        Avi.GetField(name, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, value)
    End Sub

    'Opens a generated card as Frm_Main.CardLoad does: root folder, then the model from setup.dat.
    Private Shared Function OpenCard(f As Frm_Main, dir As String) As Integer
        Dim sys As ValueType = Helpers.Field(Avi, "Sys")
        sys.GetType().GetField("strRootDir").SetValue(sys, dir & Path.DirectorySeparatorChar)
        SetModule("Sys", sys)
        Dim model As Integer = Helpers.CallPrivate(f, "PrFncGetModel", Path.Combine(dir, "setup.dat"))
        SetModule("mintModel", model)
        Return model
    End Function

    Private ReadOnly Dirs As New List(Of String)

    Private Function TempDir() As String
        Dim d = Path.Combine(Path.GetTempPath(), "save_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Dirs.Add(d)
        Return d
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Helpers.DisposeDefaultMain()
        For Each d In Dirs : Directory.Delete(d, True) : Next
    End Sub

    'The log choice of frmMakeLog, then the travel and event CSV of a model-3 card: one row per trip
    'and one per event, in Shift_JIS, under the headers the writers give.
    <Fact>
    Public Sub CsvOfModel3CardHoldsItsTripsAndEvents()
        Using lg As New frmMakeLog()
            CType(Helpers.Field(lg, "RadioButton1"), RadioButton).Checked = True
            Helpers.CallPrivate(lg, "btnOK_Click", lg, EventArgs.Empty)
            Assert.Equal(2, Helpers.Field(Avi, "mREP_Status"))
        End Using
        Dim card = TempDir(), outDir = TempDir()
        CardMaker.Write(card, 3)
        Using f As New Frm_Main()
            Assert.Equal(3, OpenCard(f, card))
            Assert.True(Helpers.CallPrivate(f, "PrFncMkCsvTravel", Path.Combine(outDir, "Dv.csv")))
            Assert.True(Helpers.CallPrivate(f, "PrFncMkCsvEvent", Path.Combine(outDir, "Ev.csv")))
        End Using
        Assert.Equal({"電源ON時刻,電源OFF時刻,走行距離（km）,衝撃イベント回数,SWイベント回数,アイドリング時間,速度超過時間,速度超過回数,安全運転報知回数",
                      "2024/05/17  10:15:00,2024/05/17  10:45:30,12.3,1,0,00:02:05,00:01:05,2,1",
                      "2024/05/17  13:00:00,2024/05/17  14:10:20,45.6,0,1,1:02:05,00:00:00,0,0"},
                     File.ReadAllLines(Path.Combine(outDir, "Dv.csv"), SJis))
        Assert.Equal({"発生種別,発生時刻,発生場所（緯度）,発生場所（経度）,発生時加速度_前後（X）,発生時加速度_左右（Y）,発生時加速度_上下（Z）,発生時加速度_合成（C）,発生時速度",
                      "衝撃検出,2024/05/17  10:20:25,N 035.686111,E 139.755556,-3.00 G,4.00 G,0.00 G,5.00 G,55 km/h",
                      "手動スイッチ,2024/05/17  13:30:00,N 035.666667,E 139.747222,0.10 G,-0.05 G,1.00 G,1.01 G,0 km/h"},
                     File.ReadAllLines(Path.Combine(outDir, "Ev.csv"), SJis))
    End Sub

    'A model-4 card adds the driver-monitor columns (a byte count of 255 reads 255以上), its own
    'event names, and the parking sessions (Pa_) and parking events (Pe_, without GPS and speed).
    <Fact>
    Public Sub CsvOfModel4CardAddsParkingLogs()
        Dim card = TempDir(), outDir = TempDir()
        CardMaker.Write(card, 4)
        Using f As New Frm_Main()
            Assert.Equal(4, OpenCard(f, card))
            'The section starts Frm_Main.CardLoad sets for the small model-4 layout.
            SetModule("intTravelLogStart", 200704) : SetModule("intTravelEvLogStart", 321024)
            SetModule("intParkingLogStart", 397312) : SetModule("intParkingEvLogStart", 487424)
            For Each kind In {"Travel", "Event", "Parking", "EventParking"}
                Assert.True(Helpers.CallPrivate(f, "PrFncMkCsv" & kind, Path.Combine(outDir, kind & ".csv")))
            Next
        End Using
        Dim read = Function(kind As String) File.ReadAllLines(Path.Combine(outDir, kind & ".csv"), SJis)
        Assert.Equal("電源ON時刻,電源OFF時刻,走行距離（km）,衝撃イベント回数,SWイベント回数,アイドリング時間,速度超過時間,速度超過回数,安全運転報知回数,あくび/閉眼の検出警報合計回数,わき見検出警報回数,タバコ/携帯電話の検出警報合計回数,継続的顔未検出回数", read("Travel")(0))
        Assert.Equal({"2024/05/17  10:15:00,2024/05/17  10:45:30,12.3,1,0,00:02:05,00:01:05,2,1,1,2,0,255以上",
                      "2024/05/17  13:00:00,2024/05/17  14:10:20,45.6,0,1,1:02:05,00:00:00,0,0,0,0,3,0"}, read("Travel").Skip(1))
        Assert.Equal({"衝撃検出(運行中),2024/05/17  10:20:25,N 035.686111,E 139.755556,-3.00 G,4.00 G,0.00 G,5.00 G,55 km/h",
                      "手動スイッチ,2024/05/17  13:30:00,N 035.666667,E 139.747222,0.10 G,-0.05 G,1.00 G,1.01 G,0 km/h"}, read("Event").Skip(1))
        Assert.Equal({"開始時刻,終了時刻,終了判定,衝撃イベント回数,", "2024/05/17  10:46:00,2024/05/17  12:59:30,IG_ON,1"}, read("Parking"))
        Assert.Equal({"発生種別,発生時刻,発生時加速度_前後（X）,発生時加速度_左右（Y）,発生時加速度_上下（Z）,発生時加速度_合成（C）,",
                      "衝撃検出(駐車中),2024/05/17  11:30:05,1.20 G,-0.80 G,0.90 G,1.70 G"}, read("EventParking"))
    End Sub

    'The daily report's trip log (18 columns): a trip whose power-off stamp is not set keeps its
    'placeholder in the date column and an empty time column, so the later columns stay in place.
    <Fact>
    Public Sub TripLogPlaceholderKeepsDateAndTimeColumns()
        Dim card = TempDir(), outDir = TempDir()
        CardMaker.Write(card, 3)
        Dim sysFile = Path.Combine(card, "system.sys")
        Dim b = File.ReadAllBytes(sysFile)
        b(&H23000 + 80 + 68 + 12) = 0      'second trip: power-off stamp flag
        Using f As New Frm_Main()
            OpenCard(f, card)
            BitConverter.GetBytes(CUInt(Helpers.CallPrivate(f, "PrFncAddSum", b, &H23000, &H23000 + 68092))).CopyTo(b, &H23000 + 68092)
            File.WriteAllBytes(sysFile, b)
            Assert.True(f.PuFncMkCsvTravel2(Path.Combine(outDir, "DV.csv")))
        End Using
        Dim rows = File.ReadAllLines(Path.Combine(outDir, "DV.csv"), SJis)
        Assert.Equal(18, rows(0).Split(","c).Length)
        Assert.Equal({"2024/05/17", "13:00:00", "時刻情報がありません", "", "45.6"}, rows(2).Split(","c).Take(5))
        Assert.Equal(18, rows(2).Split(","c).Length)
    End Sub

    'A block whose sum fails in system.sys is read from system_b.sys instead; a block with no
    'records writes no file.
    <Fact>
    Public Sub CsvFallsBackToSystemBAndSkipsEmptyLog()
        Dim card = TempDir(), outDir = TempDir()
        CardMaker.Write(card, 3)
        Dim sysFile = Path.Combine(card, "system.sys")
        Dim good = File.ReadAllBytes(sysFile), bad = CType(good.Clone(), Byte())
        bad(&H23000 + 100) = bad(&H23000 + 100) Xor &HFF
        File.WriteAllBytes(sysFile, bad)
        File.WriteAllBytes(Path.Combine(card, "system_b.sys"), good)
        Using f As New Frm_Main()
            OpenCard(f, card)
            Assert.True(Helpers.CallPrivate(f, "PrFncMkCsvTravel", Path.Combine(outDir, "Dv.csv")))
            Assert.Equal(3, File.ReadAllLines(Path.Combine(outDir, "Dv.csv"), SJis).Length)
            'An event block whose record count is 0 (its sum kept right) gives no Ev file.
            Dim ev = &H33A00
            BitConverter.GetBytes(CShort(0)).CopyTo(good, ev + 6)
            BitConverter.GetBytes(CUInt(Helpers.CallPrivate(f, "PrFncAddSum", good, ev, ev + 76284))).CopyTo(good, ev + 76284)
            File.WriteAllBytes(sysFile, good)
            Assert.True(Helpers.CallPrivate(f, "PrFncMkCsvEvent", Path.Combine(outDir, "Ev.csv")))
            Assert.False(File.Exists(Path.Combine(outDir, "Ev.csv")))
        End Using
    End Sub

    'A card's first recording (20240517102000: blocks 0 and 1, red and blue frames in turn) built
    'into its clip by the program's own code, as the list click does, opened on the form.
    Private Shared Function BuildClip(card As String) As Frm_Main
        CardMaker.Write(card, 3)
        Dim f As New Frm_Main()
        DirectCast(Helpers.Field(f, "Timer_View"), Timer).Enabled = False    'as Frm_Main_Load does
        Helpers.CallPrivate(f, "PrSubSetCtrls")
        OpenCard(f, card)
        Dim sys As ValueType = Helpers.Field(Avi, "Sys")
        sys.GetType().GetField("strRootDir").SetValue(sys, card & "\")
        sys.GetType().GetField("strTempDir").SetValue(sys, card & "\prov\")
        SetModule("Sys", sys)
        Assert.True(Helpers.CallPrivate(f, "PrFncCheckSystemFiles", New Object() {0UI}))
        Directory.CreateDirectory(Path.Combine(card, "prov", "ApTemp", "Al"))
        Dim h = f.Handle
        SetModule("mBGW_Status", 0)     'no worker job yet, as at the program's start (see PlaybackTests)
        Helpers.CallPrivate(Avi, "PuSubReadSystemFile", 0)
        Helpers.CallPrivate(f, "PrSubMakeDspData_Ini", 0)
        Helpers.CallPrivate(f, "PrSubMakeDspData", 0, 6)
        Helpers.CallPrivate(f, "PrSubMakeResourceData", card & "\prov\ApTemp\", "NowLoading.jpg")
        Helpers.CallPrivate(f, "PrSubDspMenu", 0)
        Helpers.CallPrivate(Avi, "PuSubMkAvi_ini", 0, 0)
        Helpers.CallPrivate(Avi, "PuSubMkAvi", 0, 0)
        Return f
    End Function

    Private Shared Function SavePath() As String
        Return Helpers.Field(Helpers.Field(Avi, "Sys"), "MkAvi").strSavePath
    End Function

    'The JPEG button on a paused clip writes the frame of the big view, full size, to the desktop
    'as yyMMdd_HHmmss.jpg: at 1.0 s (frame 11) the blue frame, at 1.1 s (frame 12) the red one.
    <Fact>
    Public Sub JpegStillIsThePausedFrameOnTheDesktop()
        Dim card = TempDir()
        Dim desk = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        Directory.CreateDirectory(desk)
        Using f = BuildClip(card)
            Dim g As DirectShowUtility.FilterGraphManager = Helpers.Field(f, "mGrp")
            g.OpenFile(SavePath() & "20240517102000_0_0.avi")
            g.Pause()
            f.GetType().GetField("mintGraphState", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, 1)
            CType(Helpers.Field(f, "Btn_MkJpg"), Button).ImageKey = "JPGOut.png"
            For Each c In {Color.Blue, Color.Red}
                g.CurrentPosition = If(c = Color.Blue, 1.0, 1.1)
                Dim before = Directory.GetFiles(desk, "*.jpg")
                Helpers.CallPrivate(f, "Btn_MkJpg_Click", f, EventArgs.Empty)
                Dim made = Directory.GetFiles(desk, "*.jpg").Except(before).Single()
                Assert.Matches("^\d{6}_\d{6}\.jpg$", Path.GetFileName(made))
                Using bmp As New Bitmap(made)
                    Assert.Equal(New Size(64, 48), bmp.Size)
                    Dim px = bmp.GetPixel(32, 24)
                    Assert.True(Math.Abs(CInt(px.R) - c.R) < 40 AndAlso Math.Abs(CInt(px.B) - c.B) < 40, px.ToString())
                End Using
                File.Delete(made)
                Threading.Thread.Sleep(1000)
            Next
        End Using
    End Sub

    'The AVI dialog (FrmConfig_PC) makes one thumbnail per track of the clip through the graph
    '(thumb\<title14>_0_N.jpg, half size plus 4 rows) and lists the tracks to choose from.
    <Fact>
    Public Sub AviDialogListsTheClipTracksWithThumbnails()
        Dim card = TempDir()
        Using f = BuildClip(card), dlg = CType(Activator.CreateInstance(Avi.Assembly.GetType("PRO4View.FrmConfig_PC"), True), Form)
            Dim h = dlg.Handle
            Helpers.CallPrivate(dlg, "PrSubMakeDspThumbnail", SavePath())
            Using bmp As New Bitmap(Path.GetFullPath(SavePath() & "thumb\20240517102000_0_0.jpg"))
                Assert.Equal(New Size(32, 28), bmp.Size)
                Assert.True(bmp.GetPixel(16, 14).R > 200, bmp.GetPixel(16, 14).ToString())
            End Using
            Helpers.CallPrivate(dlg, "PrSubSetTrackData")
            Dim lv As ListView = Helpers.Field(dlg, "ListView1")
            Assert.Equal({"Track 1"}, lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Assert.Equal(New Size(142, 80), lv.LargeImageList.Images(0).Size)
        End Using
    End Sub

End Class
