''' <summary>
''' Edits one of three string lists kept by frmMakeLog (gstrOffice, gstrDriver or gstrCarNo, picked
''' by gintEditKindNo) in a two-column grid, and writes any change back to the "設定" sheet of a
''' workbook under the local application data folder. On load a copy of the chosen list fills the
''' grid. On close the grid is read back and compared with a fresh copy of the same list. Only when
''' they differ is Excel started through COM, the column rewritten, the workbook saved and every COM
''' reference released. The xl fields are shared state: PrSubXlsOpen sets them and PrSubXlsClose
''' clears them, so opening must come before any cell access and closing must come after it.
''' </summary>
Public Class frmItemEdit

    Const DEF_FILE_NAME_BASE = "運転日報.xls"
    Private strAppDataPath As String
    ''' <summary>
    ''' These hold late-bound COM objects and are Nothing outside an open/close pair, which is what
    ''' the Catch in btnClose_Click tests on xlApp.
    ''' </summary>
    Private xlApp
    Private xlBooks
    Private xlBook
    Private xlSheets
    Private xlSheet

    Private Sub frmItemEdit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Label1.Text = "しばらくお待ちください"

        '表示位置をフォーム中央上方とする
        Me.Left = CInt((frmMakeLog.Width - Me.Width) / 2) + frmMakeLog.Left - 40 * 4
        Me.Top = CInt((frmMakeLog.Height - Me.Height) / 2) + frmMakeLog.Top - 40 * 1

        'Excelファイルの格納フォルダを設定
        strAppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\PRO4View"

        'データグリッドビュー初期化
        With DataGridView1
            ' Only the size changes; the face stays whatever font the grid already has.
            .Font = New Font(DataGridView1.Font.Name, 10)     '10ポイントのMS UI Gothicとする
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .ColumnCount = 2        '№と項目の2列とする
            DataGridView1.Columns(0).Name = "№"
            DataGridView1.Columns(1).Name = "項目"
        End With

        Dim OrgData() As String

        ' Any kind other than 0 or 1 falls through to the car-number list.
        If frmMakeLog.gintEditKindNo = 0 Then
            Label1.Text = "営業所名 項目編集"     'フォームヘッダ部の内容
            OrgData = frmMakeLog.gstrOffice.Clone
        ElseIf frmMakeLog.gintEditKindNo = 1 Then
            Label1.Text = "運転者 項目編集"     'フォームヘッダ部の内容
            OrgData = frmMakeLog.gstrDriver.Clone
        Else                      'frmMakeLog.gintEditKindNo = 2 
            Label1.Text = "車両 項目編集"     'フォームヘッダ部の内容
            OrgData = frmMakeLog.gstrCarNo.Clone
        End If

        For ii = 0 To OrgData.GetLength(0) - 1
            ' VB string comparison treats Nothing and "" as equal, so both are skipped and gaps
            ' close up, e.g. {"A", Nothing, "B"} shows as rows 1 A and 2 B.
            If OrgData(ii) <> Nothing Then
                DataGridView1.Rows.Add("", OrgData(ii))
                DataGridView1.RowsDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End If
        Next

    End Sub

    '項目にNo.を振るサブプロ
    Private Sub DataGridView1_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DataGridView1.CellFormatting
        ' 項目行の№列の場合の処理
        If DataGridView1.Columns(e.ColumnIndex).Name = "№" Then
            ' Numbers are computed at paint time from the row index, not stored, so rows renumber
            ' after a deletion; the third row always shows "3".
            e.Value = CStr(e.RowIndex + 1)
            e.FormattingApplied = True
        End If
    End Sub

    ' 更新の必要があれば更新（追加・削除・編集）ってフォームを消す
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Dim NewData() As String
        Dim OrgData() As String

        '現在のデータグリッドビューのデータを取り込む
        NewData = PrFncDataGridGetData()

        ' Takes the same list chosen at load, so the grid is compared against frmMakeLog's current
        ' array.
        If frmMakeLog.gintEditKindNo = 0 Then
            OrgData = frmMakeLog.gstrOffice.Clone
        ElseIf frmMakeLog.gintEditKindNo = 1 Then
            OrgData = frmMakeLog.gstrDriver.Clone
        Else                      'frmMakeLog.gintEditKindNo = 2 
            OrgData = frmMakeLog.gstrCarNo.Clone
        End If

        '以前のデータと現在のデータグリッドビューのデータを比較し、異なれば変更
        If PrFncChkItemData(OrgData, NewData) = False Then
            'データアップデート
            Label1.Text = "データ保存中..."         'フォームヘッダー部表示
            '運転日報のExcelファイルを開く
            PrSubXlsOpen(strAppDataPath & "\" & DEF_FILE_NAME_BASE, "設定")

            Try
                ' Column is kind plus 4, so offices go to column 4, drivers to 5 and cars to 6,
                ' each written from row 2 down.
                PrSubXlsSetCellData(frmMakeLog.gintEditKindNo + 4, OrgData, NewData)

                '運転日報のExcelファイルの保存と表計算アプリの終了
                PrSubXlsClose(strAppDataPath & "\" & DEF_FILE_NAME_BASE, True)
            Catch
                ' On failure the workbook is closed unsaved and Excel is quit, then the exception
                ' is rethrown, so Me.Close is not reached.
                If xlApp IsNot Nothing Then PrSubXlsClose(strAppDataPath & "\" & DEF_FILE_NAME_BASE, False)
                Throw
            End Try
        Else
            '変更なし
        End If

        'このフォームを消す
        Me.Close()

    End Sub

    '項目の追加ボタン処理
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' The added row's item cell is Nothing until edited, and PrFncDataGridGetData passes that
        ' Nothing through.
        DataGridView1.Rows.Add()
    End Sub

    '項目の削除ボタン処理
    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        Dim Fila As DataGridViewRow
        If DataGridView1.CurrentCell Is Nothing Then Exit Sub
        Dim index = DataGridView1.CurrentCell.RowIndex

        ' Forces the current row into the selection so removal works when only a cell is selected;
        ' any other selected rows go too.
        DataGridView1.Rows(index).Selected = True

        For Each Fila In DataGridView1.SelectedRows
            ' The uncommitted new row cannot be removed, so it is skipped.
            If Fila.IsNewRow <> True Then
                DataGridView1.Rows.Remove(Fila)
            End If
        Next
    End Sub

    Private Sub btnAllClear_Click(sender As Object, e As EventArgs) Handles btnAllClear.Click
        ' After this, closing writes a shorter list, and PrSubXlsSetCellData clears the old cells
        ' beyond it.
        DataGridView1.Rows.Clear()
    End Sub

    '運転日報のExcelファイルを開くサブプロ
    Private Sub PrSubXlsOpen(pFilePath As String, pSheetName As String)
        ' Each intermediate object is kept in a field so PrSubXlsClose can release it explicitly,
        ' child objects first.
        xlApp = CreateObject("Excel.Application")  '表計算用オブジェクト起動　エクセルＯＢ生成
        xlBooks = xlApp.Workbooks 'エクセルBooksへの参照を獲得
        xlBook = xlBooks.Open(pFilePath) 'エクセルBookの選択
        xlSheets = xlBook.Worksheets 'エクセルBookのSheets参照を獲得
        xlSheet = xlSheets(pSheetName)
    End Sub

    '運転日報のExcelファイルの保存と表計算アプリの開放・終了サブプロ
    Private Sub PrSubXlsClose(FilePath As String, Optional CancelSave As Boolean = True)

        '表計算上でのメッセージ表示中止
        xlApp.DisplayAlerts = False

        ' True means save; False skips saving and only releases and quits.
        If CancelSave = True Then
            Try
                ' Saving to the opened path overwrites it; DisplayAlerts = False above suppresses
                ' the overwrite prompt.
                xlBook.SaveAs(Filename:=FilePath)
            Catch ex As Exception
                Throw
            End Try
        End If

        'シートオブジェクト破棄
        If Runtime.InteropServices.Marshal.IsComObject(xlSheet) AndAlso Runtime.InteropServices.Marshal.ReleaseComObject(xlSheet) <> 0 Then _
            Runtime.InteropServices.Marshal.FinalReleaseComObject(xlSheet)

        'シートコレクション破棄
        If Runtime.InteropServices.Marshal.IsComObject(xlSheets) AndAlso Runtime.InteropServices.Marshal.ReleaseComObject(xlSheets) <> 0 Then _
            Runtime.InteropServices.Marshal.FinalReleaseComObject(xlSheets)
        ' Cleared after release so no released wrapper is touched again.
        xlSheet = Nothing
        xlSheets = Nothing

        xlBook.Close() 'Bookを閉じる
        'ブックオブジェクト破棄
        If Runtime.InteropServices.Marshal.IsComObject(xlBook) AndAlso Runtime.InteropServices.Marshal.ReleaseComObject(xlBook) <> 0 Then _
            Runtime.InteropServices.Marshal.FinalReleaseComObject(xlBook)

        'ブックコレクション破棄
        If Runtime.InteropServices.Marshal.IsComObject(xlBooks) AndAlso Runtime.InteropServices.Marshal.ReleaseComObject(xlBooks) <> 0 Then _
            Runtime.InteropServices.Marshal.FinalReleaseComObject(xlBooks)
        xlBook = Nothing
        xlBooks = Nothing

        ' Quit comes only after all book and sheet references are released.
        xlApp.Quit() 'Excelを終了

        'アプリケーションオブジェクト破棄
        If Runtime.InteropServices.Marshal.IsComObject(xlApp) AndAlso Runtime.InteropServices.Marshal.ReleaseComObject(xlApp) <> 0 Then _
            Runtime.InteropServices.Marshal.FinalReleaseComObject(xlApp)
        xlApp = Nothing

        ' Sweeps wrappers not held in fields, such as the Cells ranges created while reading or
        ' writing.
        GC.Collect()

    End Sub

    '表計算の指定の列のデータを取得する関数
    Private Function PrFncXlsGetCellData(pColNo As Integer) As String()
        Dim i As Integer
        Dim objCell As Object
        Dim strData() As String

        objCell = xlSheet.Cells
        i = 0
        ReDim strData(i)

        Do While True
            ' Stops only at an empty cell whose next cell is also empty, so a single blank inside
            ' the list is kept. With A in row 2, B in row 3 and rows 4 and 5 empty, the result is
            ' {A, B, Nothing}.
            If CStr(xlSheet.Cells(i + 3, pColNo).Value()) = Nothing Then
                If CStr(xlSheet.Cells(i + 2, pColNo).Value()) = Nothing Then Exit Do
            End If
            strData(i) = xlSheet.Cells(i + 2, pColNo).Value()
            i = i + 1
            ' Growing after each store always leaves one trailing Nothing slot.
            ReDim Preserve strData(i)
        Loop
        i = If(System.Runtime.InteropServices.Marshal.IsComObject(objCell), System.Runtime.InteropServices.Marshal.ReleaseComObject(objCell), 0)
        If i <> 0 Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(objCell)
        objCell = Nothing

        Return strData

    End Function

    ' 表計算の指定の列のデータを設定するサブプロ
    Private Sub PrSubXlsSetCellData(pColNo As Integer, pstrOrg() As String, pstrNew() As String)
        Dim objCell As Object
        Dim ii As Integer

        objCell = xlSheet.Cells

        ' Nothing entries write an empty value, so blank grid rows clear their cells.
        For ii = 0 To pstrNew.GetLength(0) - 1
            xlSheet.Cells(ii + 2, pColNo).Value = pstrNew(ii)
        Next

        ' Handles a shorter new list. With 5 original and 3 new entries, rows 2 to 4 get new
        ' values and rows 5 and 6 are cleared.
        If pstrNew.GetLength(0) < pstrOrg.GetLength(0) Then
            For ii = pstrNew.GetLength(0) To pstrOrg.GetLength(0) - 1
                xlSheet.Cells(ii + 2, pColNo).Value = Nothing        '表計算の戴冠寄り、パラメータの配列が短くなった場合は、余分なセルをクリア
            Next
        End If

        ' The company name goes to row 2, column 3, outside columns 4 to 6 used for the lists, and
        ' is written only when it differs.
        Call frmMakeLog.PuSubGetCompanyName()           '会社名（フルネームと略称）の再読み込み
        If CStr(xlSheet.Cells(2, 3).Value()) <> frmMakeLog.gstrCorporate Then
            xlSheet.Cells(2, 3).Value() = frmMakeLog.gstrCorporate
        End If

        ii = If(System.Runtime.InteropServices.Marshal.IsComObject(objCell), System.Runtime.InteropServices.Marshal.ReleaseComObject(objCell), 0)
        If ii <> 0 Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(objCell)
        objCell = Nothing
    End Sub

    '現在のデータグリッドビューのデータを取り込む関数
    Private Function PrFncDataGridGetData() As String()
        Dim ii As Integer
        Dim iRowCnt As Integer
        Dim strData() As String
        Dim objPos As String

        ' RowCount includes the new-row placeholder when one is shown, so the array then ends with
        ' a Nothing entry.
        iRowCnt = DataGridView1.RowCount  '現在の表の長さを取得
        ReDim strData(iRowCnt - 1)
        For ii = 0 To iRowCnt - 1
            objPos = DataGridView1.Item(1, ii).Value        ' № せず、第２列の「項目」だけを取得
            strData(ii) = objPos
        Next

        Return strData

    End Function

    '以前のデータと現在のデータグリッドビューのデータを比較するサブプロ
    Private Function PrFncChkItemData(pstrOrg() As String, pstrNew() As String) As Boolean
        Dim ii As Integer

        ' True means unchanged; any mismatch sets False and stops.
        PrFncChkItemData = True
        ' Only positions within the original are compared, e.g. Org {"A", "B", Nothing} and New
        ' {"A", "B", "C"} differ at index 2.
        For ii = 0 To pstrOrg.Length - 1
            ' A shorter new list reads as Nothing past its end, so Org {"A", "B"} against New
            ' {"A"} compares "B" with Nothing and returns False.
            Dim strNew As String = If(ii < pstrNew.Length, pstrNew(ii), Nothing)
            If pstrOrg(ii) <> strNew Then
                PrFncChkItemData = False
                Exit For
            End If
        Next
    End Function

End Class
