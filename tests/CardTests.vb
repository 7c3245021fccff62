Imports PRO4View

''' <summary>Opening a card folder as Timer_Status_Tick does: model check, PrFncCheckSystemFiles,
''' the category lists and the thumbnail list, on cards that CardMaker writes.</summary>
Public Class CardTests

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

    Private Shared Function NewCard(model As Integer, Optional password As String = Nothing) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "cardtest_" & Guid.NewGuid().ToString("N"), "card")
        CardMaker.Write(dir, model, password)
        Return dir & "\"
    End Function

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
            Assert.Equal("SYNTH-CARD", DirectCast(Helpers.Field(f, "LblSDCard"), Label).Text.Split(ChrW(0))(0))

            Dim temp = Path.GetDirectoryName(root.TrimEnd("\"c)) & "\prov\"
            SetSys("strTempDir", temp)
            For Each d In {"Al", "Sw", "Ev", "Sp", "Pa", "Pe"}
                Directory.CreateDirectory(temp & "ApTemp\" & d)
            Next
            Helpers.CallPrivate(f, "PrSubMakeResourceData", temp & "ApTemp\", "NowLoading.jpg")
            Dim h = f.Handle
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

End Class
