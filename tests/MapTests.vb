Imports PRO4View

''' <summary>The route of a played track (the map's point list and the .kml beside the track) and the
''' map on/off setting of the settings dialog.</summary>
Public Class MapTests

    Private Shared ReadOnly Mdl As Type = GetType(Frm_Main).Assembly.GetType("PRO4View.mdlAvi")

    Private Shared Sub SetSys(name As String, value As Object)
        Dim s As ValueType = Helpers.Field(Mdl, "Sys")   'not Object: VB would copy the boxed structure
        s.GetType().GetField(name).SetValue(s, value)
        Mdl.GetField("Sys").SetValue(Nothing, s)
    End Sub

    Private Shared Function NewDir() As String
        Dim d = Path.Combine(Path.GetTempPath(), "maptest_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    'A card record k (CardMaker) stands at 35°41'(10 + k/100)" N, 139°45'(20 + k/100)" E.
    Private Shared Function Lat(k As Integer) As String
        Return (35 + (41 * 60 + (1000 + k) / 100) / 3600).ToString("0.000000")
    End Function

    Private Shared Function Lng(k As Integer) As String
        Return (139 + (45 * 60 + (2000 + k) / 100) / 3600).ToString("0.000000")
    End Function

    'Opens a model-3 card and builds its first recording (blocks 0 and 1) as a click on it does
    '(PrSubBGW_DoWork_Avi), then reads the built track back as the player does. Returns the .kml.
    Private Shared Function BuildTrack(f As Frm_Main, card As String) As String
        Dim root = card & "\"
        DirectCast(Helpers.Field(f, "Timer_View"), Timer).Enabled = False   'as Frm_Main_Load leaves it
        Helpers.CallPrivate(f, "PrSubSetCtrls")
        SetSys("strRootDir", root)
        SetSys("strPersonalDir", Nothing)
        Assert.True(Helpers.CallPrivate(f, "PrFncChkModel", root & "setup.dat"))
        Mdl.GetField("mintModel").SetValue(Nothing, Helpers.CallPrivate(f, "PrFncGetModel", root & "setup.dat"))
        Assert.True(Helpers.CallPrivate(f, "PrFncCheckSystemFiles", New Object() {0UI}))
        Dim temp = Path.GetDirectoryName(card) & "\prov\"
        SetSys("strTempDir", temp)
        Helpers.MakeApTemp(f, temp)
        Dim h = f.Handle
        Mdl.GetField("mBGW_Status").SetValue(Nothing, 0)    'no worker job yet, as at the program's start (see PlaybackTests)
        Mdl.GetMethod("PuSubReadSystemFile").Invoke(Nothing, {0})
        Helpers.CallPrivate(f, "PrSubMakeDspData_Ini", 0)
        Helpers.CallPrivate(f, "PrSubMakeDspData", 0, 6)
        Helpers.CallPrivate(f, "PrSubSetMenuClear")
        Helpers.CallPrivate(f, "PrSubDspMenu", 0)
        Dim sys = Helpers.Field(Mdl, "Sys")
        Assert.Equal("20240517102000", sys.strAllTitle(0))
        Dim mk = sys.MkAvi
        mk.intArrayNo = 0
        SetSys("MkAvi", mk)
        Mdl.GetMethod("PuSubMkAvi_ini").Invoke(Nothing, {0, 0})
        Mdl.GetMethod("PuSubMkAvi").Invoke(Nothing, {0, 0})
        sys = Helpers.Field(Mdl, "Sys")
        Assert.Equal(0, sys.intErrorNo)
        Helpers.CallPrivate(f, "PrSubSetPlayData", sys, "0", False)
        Return sys.MkAvi.strSavePath & "20240517102000_0_0.kml"
    End Function

    Private Shared Function KmlCoordinates(kml As String) As String()
        Dim x As New Xml.XmlDocument()
        x.Load(kml)
        Dim ns As New Xml.XmlNamespaceManager(x.NameTable)
        ns.AddNamespace("k", "http://www.opengis.net/kml/2.2")
        Dim c = x.SelectSingleNode("/k:kml/k:Document/k:Placemark/k:LineString/k:coordinates", ns)
        Return c.InnerText.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    'The built track's .kml is KML whose line runs through the track's records, one a second
    '(records 0, 22, 44, 66 of blocks 0 and 1: k = 0, 22, 100, 122), as lng,lat,10; the map's
    'point list holds longitude/latitude pairs one a second from record 2 on, the last one repeated
    'three times to end the route.
    <Fact>
    Public Sub BuiltTrackGivesRouteAndKmlOfTheCardsCoordinates()
        Dim card = Path.Combine(NewDir(), "card")
        CardMaker.Write(card, 3)
        Using f As New Frm_Main()
            Dim kml = BuildTrack(f, card)
            Assert.Equal({0, 22, 100, 122}.Select(Function(k) Lng(k) & "," & Lat(k) & ",10").ToArray(), KmlCoordinates(kml))

            Assert.True(Helpers.CallPrivate(f, "PrFncSetGmapGpsData"))
            Dim pts() As Double = Helpers.Field(f, "mapPoints")
            Dim ks = {2, 24, 102, 124, 124, 124, 124}
            For i = 0 To ks.Length - 1
                Assert.Equal(CDbl(Lng(ks(i))), pts(2 * i))
                Assert.Equal(CDbl(Lat(ks(i))), pts(2 * i + 1))
            Next
            Assert.Null(Helpers.Field(f, "mapMarks"))
        End Using
    End Sub

    'Records without a GPS fix: the .kml is still valid KML, with an empty line, and the point list
    'reports no route (the player then shows isfv_op2.html); so does a track of 3 records or fewer.
    <Fact>
    Public Sub TrackWithoutGpsFixGivesNoRoute()
        Dim card = Path.Combine(NewDir(), "card")
        CardMaker.Write(card, 3)
        For Each blk In Directory.GetFiles(Path.Combine(card, "0"))
            Dim b = File.ReadAllBytes(blk)
            For p = 512 To b.Length - 8
                If b(p) = AscW("J"c) AndAlso Text.Encoding.ASCII.GetString(b, p, 4) = "JUNK" AndAlso BitConverter.ToInt32(b, p + 4) = 512 Then
                    b(p + 8 + 56) = 0
                    b(p + 8 + 256 + 56) = 0
                End If
            Next
            File.WriteAllBytes(blk, b)
        Next
        Using f As New Frm_Main()
            Dim kml = BuildTrack(f, card)
            Assert.Empty(KmlCoordinates(kml))
            Assert.False(Helpers.CallPrivate(f, "PrFncSetGmapGpsData"))

            Dim jc = Mdl.GetField("JpgComm").GetValue(Nothing)
            Dim three = Array.CreateInstance(jc.GetType().GetElementType(), 3)
            Array.Copy(jc, three, 3)
            Mdl.GetField("JpgComm").SetValue(Nothing, three)
            Assert.False(Helpers.CallPrivate(f, "PrFncSetGmapGpsData"))
            Assert.Equal(New Double(6) {}, Helpers.Field(f, "mapPoints"))
        End Using
    End Sub

    'The settings dialog's 登録 writes GMapInfo.dat under %LOCALAPPDATA%\PRO4View (byte 0: 1 hide,
    '0 show) and the main window's setting reads it back; with no file the map is shown.
    <Fact>
    Public Sub MapChoiceOfSettingsDialogIsReadByMainWindow()
        Dim old = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", NewDir())
        Try
            Using f As New Frm_Main(), dlg As New frmMainSetting()
                Assert.Equal(0, Helpers.CallPrivate(f, "PrFncCheckGmapDisp"))
                For Each hide In {True, False}
                    DirectCast(Helpers.Field(dlg, If(hide, "RadioB_GMOff", "RadioB_GMOn")), RadioButton).Checked = True
                    Helpers.CallPrivate(dlg, "btnSave_Click", dlg, EventArgs.Empty)
                    Dim dat = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\PRO4View\GMapInfo.dat"
                    Assert.Equal(If(hide, 1, 0), File.ReadAllBytes(dat)(0))
                    Assert.Equal(If(hide, 1, 0), Helpers.CallPrivate(f, "PrFncCheckGmapDisp"))
                    Assert.Equal(If(hide, 1, 0), Helpers.CallPrivate(dlg, "PrFncCheckGmapDisp"))
                Next
            End Using
        Finally
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", old)
        End Try
    End Sub

End Class
