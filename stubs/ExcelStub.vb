' Excel stand-in (stub). Microsoft Excel, which frmMakeLog and frmItemEdit drive by late binding
' through CreateObject("Excel.Application"), is a host program that is not to be had here. These
' classes stand in for it under the same ProgId, with only the members those forms call and the
' parameter names they pass: Workbooks.Open, Worksheets(name or index), Cells / Cells(r, c),
' Range("A1"), Value, Text, Offset, Interior.ColorIndex, sheet Name, Activate, Copy, Delete,
' SaveAs, Close, DisplayAlerts and Quit. Reading and writing the .xls workbook is handed on to
' NPOI (HSSF). Nothing is shown and nothing prompts, so DisplayAlerts only keeps its value.
<Runtime.InteropServices.ProgId("Excel.Application")>
Public Class ExcelApplicationStub
    Public Property DisplayAlerts As Boolean = True

    Public ReadOnly Property Workbooks As New ExcelWorkbooksStub

    ' Each workbook is read into memory on Open and its file is closed at once, so nothing is left
    ' open to end here.
    Public Sub Quit()
    End Sub
End Class

Public Class ExcelWorkbooksStub
    Public Function Open(Filename As String) As ExcelWorkbookStub
        Using fs As New IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read)
            Return New ExcelWorkbookStub(New NPOI.HSSF.UserModel.HSSFWorkbook(fs))
        End Using
    End Function
End Class

Public Class ExcelWorkbookStub
    Friend ReadOnly Book As NPOI.HSSF.UserModel.HSSFWorkbook
    Private ReadOnly mFills As New Dictionary(Of String, NPOI.SS.UserModel.ICellStyle)   '(元のスタイル, 色) → 塗りつぶしスタイル

    Friend Sub New(pBook As NPOI.HSSF.UserModel.HSSFWorkbook)
        Book = pBook
    End Sub

    Public ReadOnly Property Worksheets As ExcelSheetsStub
        Get
            Return New ExcelSheetsStub(Me)
        End Get
    End Property

    Public Sub SaveAs(Filename As String)
        Using fs As New IO.FileStream(Filename, IO.FileMode.Create, IO.FileAccess.Write)
            Book.Write(fs)
        End Using
    End Sub

    Public Sub Close()
        Book.Close()
    End Sub

    ' Excel's ColorIndex 1-56 are the palette entries 8-63 of the .xls file; -4142 is no fill.
    Friend Function FillStyle(pStyle As NPOI.SS.UserModel.ICellStyle, pColorIndex As Integer) As NPOI.SS.UserModel.ICellStyle
        Dim key As String = pStyle.Index & "," & pColorIndex
        If Not mFills.ContainsKey(key) Then
            Dim style As NPOI.SS.UserModel.ICellStyle = Book.CreateCellStyle()
            style.CloneStyleFrom(pStyle)
            If pColorIndex = -4142 Then
                style.FillPattern = NPOI.SS.UserModel.FillPattern.NoFill
            Else
                style.FillForegroundColor = CShort(pColorIndex + 7)
                style.FillPattern = NPOI.SS.UserModel.FillPattern.SolidForeground
            End If
            mFills(key) = style
        End If
        Return mFills(key)
    End Function
End Class

Public Class ExcelSheetsStub
    Private ReadOnly mBook As ExcelWorkbookStub

    Friend Sub New(pBook As ExcelWorkbookStub)
        mBook = pBook
    End Sub

    ' Index is a sheet name or a 1-based position.
    Default Public ReadOnly Property Item(Index As Object) As ExcelWorksheetStub
        Get
            If TypeOf Index Is String Then
                Return New ExcelWorksheetStub(mBook, mBook.Book.GetSheet(Index))
            End If
            Return New ExcelWorksheetStub(mBook, mBook.Book.GetSheetAt(CInt(Index) - 1))
        End Get
    End Property
End Class

Public Class ExcelWorksheetStub
    Friend ReadOnly Book As ExcelWorkbookStub
    Friend ReadOnly Sheet As NPOI.SS.UserModel.ISheet

    Friend Sub New(pBook As ExcelWorkbookStub, pSheet As NPOI.SS.UserModel.ISheet)
        Book = pBook
        Sheet = pSheet
    End Sub

    Private ReadOnly Property Position As Integer
        Get
            Return Book.Book.GetSheetIndex(Sheet)
        End Get
    End Property

    ' The whole sheet: indexing it with (row, column) gives one cell, counted from 1.
    Public ReadOnly Property Cells As ExcelRangeStub
        Get
            Return New ExcelRangeStub(Me, 0, 0)
        End Get
    End Property

    Public ReadOnly Property Range(Cell1 As Object) As ExcelRangeStub
        Get
            Dim ref As New NPOI.SS.Util.CellReference(CStr(Cell1))
            Return New ExcelRangeStub(Me, ref.Row, ref.Col)
        End Get
    End Property

    Public Property Name As String
        Get
            Return Sheet.SheetName
        End Get
        Set(value As String)
            Book.Book.SetSheetName(Position, value)
        End Set
    End Property

    Public Sub Activate()
        Book.Book.SetActiveSheet(Position)
        Book.Book.SetSelectedTab(Position)
    End Sub

    ' The copy is named as Excel names it ("name (2)") and placed right after the sheet After.
    Public Sub Copy(After As ExcelWorksheetStub)
        Dim copied As NPOI.SS.UserModel.ISheet = Book.Book.CloneSheet(Position)
        Book.Book.SetSheetOrder(copied.SheetName, After.Position + 1)
    End Sub

    Public Sub Delete()
        Book.Book.RemoveSheetAt(Position)
    End Sub
End Class

Public Class ExcelRangeStub
    Private ReadOnly mSheet As ExcelWorksheetStub
    Private ReadOnly mRow As Integer
    Private ReadOnly mCol As Integer

    Friend Sub New(pSheet As ExcelWorksheetStub, pRow As Integer, pCol As Integer)
        mSheet = pSheet
        mRow = pRow
        mCol = pCol
    End Sub

    ' (1, 1) is the range's own top-left cell.
    Default Public ReadOnly Property Item(RowIndex As Object, ColumnIndex As Object) As ExcelRangeStub
        Get
            Return New ExcelRangeStub(mSheet, mRow + CInt(RowIndex) - 1, mCol + CInt(ColumnIndex) - 1)
        End Get
    End Property

    Public Function Offset(RowOffset As Object, ColumnOffset As Object) As ExcelRangeStub
        Return New ExcelRangeStub(mSheet, mRow + CInt(RowOffset), mCol + CInt(ColumnOffset))
    End Function

    Private Function GetCell(pCreate As Boolean) As NPOI.SS.UserModel.ICell
        Dim row As NPOI.SS.UserModel.IRow = mSheet.Sheet.GetRow(mRow)
        If row Is Nothing Then
            If Not pCreate Then Return Nothing
            row = mSheet.Sheet.CreateRow(mRow)
        End If
        Dim cell As NPOI.SS.UserModel.ICell = row.GetCell(mCol)
        If cell Is Nothing AndAlso pCreate Then cell = row.CreateCell(mCol)
        Return cell
    End Function

    ' As Excel gives it: Nothing for an empty cell, a Double, a Date for a date-formatted number or a
    ' String.
    Public Property Value As Object
        Get
            Dim cell As NPOI.SS.UserModel.ICell = GetCell(False)
            If cell Is Nothing Then Return Nothing
            Select Case cell.CellType
                Case NPOI.SS.UserModel.CellType.Numeric
                    If NPOI.SS.UserModel.DateUtil.IsCellDateFormatted(cell) Then Return cell.DateCellValue
                    Return cell.NumericCellValue
                Case NPOI.SS.UserModel.CellType.String
                    Return cell.StringCellValue
            End Select
            Return Nothing
        End Get
        Set(value As Object)
            Dim cell As NPOI.SS.UserModel.ICell = GetCell(True)
            If value Is Nothing Then
                cell.SetBlank()
            ElseIf TypeOf value Is String Then
                ' As in Excel, a leading apostrophe only marks the rest as text.
                cell.SetCellValue(If(CStr(value).StartsWith("'"), CStr(value).Substring(1), CStr(value)))
            ElseIf TypeOf value Is Date Then
                cell.SetCellValue(CDate(value))
            Else
                cell.SetCellValue(CDbl(value))
            End If
        End Set
    End Property

    ' The value as the cell's number format shows it.
    Public ReadOnly Property Text As String
        Get
            Return New NPOI.SS.UserModel.DataFormatter().FormatCellValue(GetCell(False))
        End Get
    End Property

    Public ReadOnly Property Interior As ExcelInteriorStub
        Get
            Return New ExcelInteriorStub(mSheet.Book, GetCell(True))
        End Get
    End Property
End Class

Public Class ExcelInteriorStub
    Private ReadOnly mBook As ExcelWorkbookStub
    Private ReadOnly mCell As NPOI.SS.UserModel.ICell

    Friend Sub New(pBook As ExcelWorkbookStub, pCell As NPOI.SS.UserModel.ICell)
        mBook = pBook
        mCell = pCell
    End Sub

    Public WriteOnly Property ColorIndex As Integer
        Set(value As Integer)
            mCell.CellStyle = mBook.FillStyle(mCell.CellStyle, value)
        End Set
    End Property
End Class
