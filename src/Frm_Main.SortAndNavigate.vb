' Provides a case-insensitive descending comparer, a two-string pair structure for sort data, and
' a routine that opens a path in either the WebView2 control or the WebBrowser control.
Option Explicit On

Imports System.IO
Imports System.Threading
Imports System.Math
Imports PRO4View.ClsMap
Imports PRO4View.ClsHyoujiTbl
Imports PRO4View.ClsRecodeTbl
Imports PRO4View.ClsMark
Imports PRO4View.ClsCalender 'カレンダー

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

#Region "コンストラクタ"

    ''' <summary>
    ''' Case-insensitive comparer for descending sorts.
    ''' </summary>
    Private Class Descend
        Implements IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim comparer As CaseInsensitiveComparer
            comparer = New CaseInsensitiveComparer()
            ' Swapping the arguments inverts the result, so Compare("a", "B") is positive and "B"
            ' sorts before "a".
            Return comparer.Compare(y, x)
        End Function
    End Class

    Private Structure Tbl_SortData
        Public ArrayNo As String        'ソート(Sort Str)を行うConstantNoをセット
        Public G_Val As String         '値が文字列の場合はSortStrにセット
        ''' <summary>
        ''' Fills both fields in one call.
        ''' </summary>
        Public Sub SetSortData(ByVal pNo As String, ByVal pGData As String)
            ArrayNo = pNo
            G_Val = pGData
        End Sub
    End Structure

#End Region

#Region "ウェブページの指定場所に飛ぶ"
    ''' <summary>
    ''' Because this is an Async Sub, callers return before navigation finishes.
    ''' </summary>
    Private Async Sub PrSubBrowserNavigate(path As String, edge As Boolean)

        'EdgeかIEか判定
        If edge = True Then
            ' WebView2の初期化を待ちます。
            Await WebView21.EnsureCoreWebView2Async(Nothing)
            ' コントロールの初期化が終わっているかを確認します。
            If WebView21 Is Nothing = False And WebView21.CoreWebView2 Is Nothing = False Then
                ' URLを開く
                WebView21.CoreWebView2.Navigate(path)
            End If
        Else
            ' The WebBrowser branch navigates immediately, with no initialization to wait for.
            WebBrowser1.Navigate(path)
        End If

    End Sub
#End Region

End Class
