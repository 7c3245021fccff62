''' <summary>The daily report (日報): frmMakeLog reads a card's trips, fills its grid and writes the
''' workbook through Excel (here the stand-in on NPOI); frmItemEdit keeps the lists in 設定.</summary>
Public Class ReportTests
    Implements IDisposable

    Private Shared ReadOnly Prog As Assembly = GetType(PRO4View.frmMakeLog).Assembly
    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "report" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mOldXdg As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
    Private ReadOnly mMain As Form = DefaultForm("Frm_Main")
    Private ReadOnly mOldCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    Public Sub New()
        ' The program reads and writes dates as its Japanese culture does (yyyy/MM/dd).
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ja-JP")
        ' The main window's view timer runs for an open card list, which these tests do not load.
        Helpers.Field(mMain, "Timer_View").Enabled = False
        ' LocalApplicationData (the template's folder) is taken from XDG_DATA_HOME under Mono.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(mDir, "xdg"))
        Dim root As String = Path.Combine(mDir, "card") & Path.DirectorySeparatorChar
        CardMaker.Write(root, 3)
        ' What opening the card sets: its folder and the model read from setup.dat.
        Dim avi As Type = Prog.GetType("PRO4View.mdlAvi")
        Dim sys As ValueType = avi.GetField("Sys").GetValue(Nothing)     'a boxed Structure, changed in place
        sys.GetType().GetField("strRootDir").SetValue(sys, root)
        avi.GetField("Sys").SetValue(Nothing, sys)
        avi.GetField("mintModel").SetValue(Nothing, Helpers.CallPrivate(mMain, "PrFncGetModel", root & "setup.dat"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        DefaultForm("frmMakeLog").Dispose()
        mMain.Dispose()
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", mOldXdg)
        Threading.Thread.CurrentThread.CurrentCulture = mOldCulture
        Directory.Delete(mDir, True)
    End Sub

    ' frmItemEdit reaches frmMakeLog through its default instance, so the tests use that one too.
    Private Shared Function DefaultForm(name As String) As Form
        Dim forms As Object = Prog.GetType("PRO4View.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Return forms.GetType().GetProperty(name).GetValue(forms)
    End Function

    ' 日報を出力する, 決定, and the timer's first tick that loads the lists from the template.
    Private Function OpenReport() As PRO4View.frmMakeLog
        Dim f As PRO4View.frmMakeLog = DefaultForm("frmMakeLog")
        f.Show()
        Helpers.Field(f, "RadioButton2").Checked = True
        Helpers.CallPrivate(f, "btnOK_Click", Nothing, EventArgs.Empty)
        Helpers.CallPrivate(f, "tmr_DataSet_Tick", Nothing, EventArgs.Empty)
        Return f
    End Function

    Private Function Search(f As PRO4View.frmMakeLog) As DataGridView
        Helpers.Field(f, "DateTimePicker1").Value = New Date(2024, 5, 17)
        Helpers.CallPrivate(f, "BtnSearch_Click", Nothing, EventArgs.Empty)
        Return Helpers.Field(f, "DataGridView1")
    End Function

    Private Function Template(f As PRO4View.frmMakeLog) As String
        Return Helpers.Field(f, "strAppDataPath") & "\運転日報.xls"
    End Function

    Private Shared Function Items(f As Form, combo As String) As String()
        Return DirectCast(Helpers.Field(f, combo), ComboBox).Items.Cast(Of String)().ToArray()
    End Function

    Private Shared Function ReadBook(file As String) As NPOI.HSSF.UserModel.HSSFWorkbook
        Using fs As New FileStream(file, FileMode.Open, FileAccess.Read)
            Return New NPOI.HSSF.UserModel.HSSFWorkbook(fs)
        End Using
    End Function

    Private Shared Function Cell(sheet As NPOI.SS.UserModel.ISheet, ref As String) As String
        Dim r As New NPOI.SS.Util.CellReference(ref)
        Dim c = sheet.GetRow(r.Row)?.GetCell(r.Col)
        Return New NPOI.SS.UserModel.DataFormatter().FormatCellValue(c)
    End Function

    'The run of 日報作成 after its folder dialog: the report written from the card's day holds the
    'trip times, distances and totals in the cells the code names, and the bar graph.
    <Fact>
    Public Sub ReportFromTheCardHoldsItsTrips()
        Dim f = OpenReport()
        Dim grid = Search(f)
        Assert.Equal(4, grid.RowCount)                  '開始, one stop, 終了 and the new row
        Assert.True(CBool(Helpers.CallPrivate(f, "PrFncCheckGridData")))
        Dim outFile As String = Path.Combine(mDir, "Dr_240517_.xls")
        Helpers.CallPrivate(f, "PrSubXlsOpen_Report", Template(f), "設定")
        Helpers.CallPrivate(f, "PrSubXlsSet_Report")
        Helpers.CallPrivate(f, "PrSubXlsCounterCalc")
        Helpers.CallPrivate(f, "PrSubXlsDataGridCalc")
        Helpers.CallPrivate(f, "PrSubMakeBarGraph")
        Helpers.CallPrivate(f, "PrSubXlsSetDataGridData", 0, grid.RowCount - 2, 1)
        Helpers.CallPrivate(f, "PrSubXlsClose", outFile, True)

        Dim book = ReadBook(outFile)
        Assert.Equal(1, book.NumberOfSheets)
        Dim sh = book.GetSheet("DN-PRO3")
        Assert.Equal("2024/05/17 10:15", Cell(sh, "G12"))
        Assert.Equal("2024/05/17 14:10", Cell(sh, "G13"))
        Assert.Equal("57.9 km", Cell(sh, "S10"))
        Assert.Equal("1時間40分", Cell(sh, "S9"))
        Assert.Equal({"開始", "", "10:15:00", "12.3 km"}, {Cell(sh, "C16"), Cell(sh, "F16"), Cell(sh, "I16"), Cell(sh, "X16")})
        Assert.Equal({"10:45:30", "13:00:00", "02:14", "45.6 km"}, {Cell(sh, "F17"), Cell(sh, "I17"), Cell(sh, "L17"), Cell(sh, "X17")})
        Assert.Equal({"終了", "14:10:20"}, {Cell(sh, "C18"), Cell(sh, "F18")})
        Assert.Equal("1 / 1", Cell(sh, "AZ48"))
        ' Start 10:15 is graph column 8 (F28 + 8 = N28); gold is ColorIndex 44.
        Assert.Equal(NPOI.HSSF.Util.HSSFColor.Gold.Index, sh.GetRow(27).GetCell(13).CellStyle.FillForegroundColor)
    End Sub

    'PrFncCheckGridData refuses a first row that is not 開始 and a stop without an arrival time.
    <Fact>
    Public Sub GridWithoutStartOrArrivalIsRefused()
        Dim f = OpenReport()
        Dim grid = Search(f)
        grid.Item(1, 0).Value = "荷積"
        Assert.False(CBool(Helpers.CallPrivate(f, "PrFncCheckGridData")))
        grid.Item(1, 0).Value = "開始"
        grid.Item(2, 1).Value = Nothing
        Assert.False(CBool(Helpers.CallPrivate(f, "PrFncCheckGridData")))
    End Sub

    ' 編集 for drivers: the rows left in frmItemEdit when it closes are saved into 設定 column E, and
    ' the report form's reload shows them.
    Private Sub EditDrivers(f As PRO4View.frmMakeLog, ParamArray names() As String)
        f.gintEditKindNo = 1
        Using edit As New PRO4View.frmItemEdit
            edit.Show()
            Dim grid As DataGridView = Helpers.Field(edit, "DataGridView1")
            grid.Rows.Clear()
            For Each n In names
                grid.Rows.Add("", n)
            Next
            Helpers.CallPrivate(edit, "btnClose_Click", Nothing, EventArgs.Empty)
        End Using
        Helpers.Field(f, "cmbDriver").Items.Clear()
        Helpers.CallPrivate(f, "tmr_DataSet_Tick", Nothing, EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub DriverListRoundTripsThroughItemEdit()
        Dim f = OpenReport()
        EditDrivers(f, "田中", "鈴木", "佐藤")
        Assert.Equal({"田中", "鈴木", "佐藤"}, Items(f, "cmbDriver"))
        EditDrivers(f, "鈴木")
        Assert.Equal({"鈴木"}, Items(f, "cmbDriver"))
        Dim sh = ReadBook(Template(f)).GetSheet("設定")
        Assert.Equal({"鈴木", "", ""}, {Cell(sh, "E2"), Cell(sh, "E3"), Cell(sh, "E4")})
    End Sub

    'Remove with no current cell (all rows cleared) does nothing; a list read with a gap (E4 empty)
    'whose last item is removed counts as changed.
    <Fact>
    Public Sub ItemEditRemoveAfterClearAndShorterList()
        Dim f = OpenReport()
        f.gintEditKindNo = 1
        Using edit As New PRO4View.frmItemEdit
            edit.Show()
            Dim grid As DataGridView = Helpers.Field(edit, "DataGridView1")
            grid.Rows.Clear()
            Helpers.CallPrivate(edit, "btnRemove_Click", Nothing, EventArgs.Empty)
            Assert.Equal(1, grid.RowCount)
            Assert.False(CBool(Helpers.CallPrivate(edit, "PrFncChkItemData", New String() {"田中", "鈴木", "", "佐藤", ""}, New String() {"田中", "鈴木", Nothing})))
        End Using
    End Sub

    'A template whose I2 is not DEF_XLS_FILE_VER is replaced from the resource, keeping its lists.
    <Fact>
    Public Sub OldTemplateIsReplacedAndKeepsItsLists()
        Dim f As PRO4View.frmMakeLog = DefaultForm("frmMakeLog")
        Dim old As New NPOI.HSSF.UserModel.HSSFWorkbook()
        Dim row = old.CreateSheet("設定").CreateRow(1)
        row.CreateCell(3).SetCellValue("本社")
        row.CreateCell(8).SetCellValue(100)
        Directory.CreateDirectory(Path.Combine(mDir, "xdg\PRO4View"))
        Using fs As New FileStream(Path.Combine(mDir, "xdg\PRO4View\運転日報.xls"), FileMode.Create)
            old.Write(fs)
        End Using
        OpenReport()
        Assert.Equal({"本社"}, Items(f, "cmbOffice"))
        Dim book = ReadBook(Template(f))
        Assert.NotNull(book.GetSheet("運転日報"))
        Assert.Equal({"本社", "101"}, {Cell(book.GetSheet("設定"), "D2"), Cell(book.GetSheet("設定"), "I2")})
    End Sub

End Class
