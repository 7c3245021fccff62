' Declares the form's WebView2 setup routine plus the delegate, structure and enum types its other
' parts use; the setup has to finish before CoreWebView2 is touched, and the nested data types
' carry no behaviour of their own.
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Win32

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

#Region "WebView2"
    ''' <summary>
    ''' This is an Async Sub, so callers cannot await it, and code that reaches
    ''' WebView21.CoreWebView2 right after calling it may run before initialization has finished.
    ''' </summary>
    Private Async Sub InitializeAsync()
        Await WebView21.EnsureCoreWebView2Async(Nothing)
        ' The settings are applied only after the await because CoreWebView2 is Nothing until
        ' EnsureCoreWebView2Async completes.
        WebView21.CoreWebView2.Settings.AreDevToolsEnabled = False
        WebView21.CoreWebView2.Settings.AreDefaultContextMenusEnabled = False
        WebView21.CoreWebView2.Settings.AreBrowserAcceleratorKeysEnabled = False
    End Sub

#End Region

#Region "Delegate"

    'デリゲート
    Public Delegate Sub RefreshDel(ByVal window As Control)
    Public Delegate Function Del() As Boolean
    Public Delegate Sub SetDelegate(ByVal pintType As Integer)
    Public Delegate Sub SetDelegate2(ByVal pintType As Integer, ByVal pstrFileName As String)
#End Region

#Region "Sub Class"
    ''' <summary>
    ''' As a value type, assigning an item copies all its fields, so changing a copy does not change
    ''' the stored original.
    ''' </summary>
    Private Structure AviPlayInfo
        Public intID As Integer              'インデックスNo
        Public intTrCnt As Integer               'トラック数
        Public CamSet As Integer                     'カメラセット番号
        Public strFullPath_1st As String      '前カメラファイルフルパス
        Public strFullPath_2nd As String        '後カメラフルパス
        Public strFullPath_jpg As String        'サムネイルjpgパス
        Public lng1st_TrTime As Long       '前カメラ最初トラック時間
        Public strSDName As String              'SD名
        Public intModel As Integer               '型式

    End Structure

    Private Structure SysFileItem
        Public IndexNo As Integer
        Public EventNo As Integer
        Public TrackNo As Integer
        Public CamNo As Integer

        Public CamSet As Integer
        Public strDayTime As String
        Public strPath As String
        Public strFileName As String
        Public strFullPath As String
        Public lngTrTime As Long
        Public strSDName As String

        Public intModel As Integer               '型式
    End Structure

#End Region

#Region "Enum"
    ''' <summary>
    ''' None is declared first, so it is the zero value that a new or unset GMapType holds.
    ''' </summary>
    Public Enum GMapType
        None
        RoadMap
        Terrain
        Hybrid
        Satellite
    End Enum

#End Region

#Region "構造体"
    ''' <summary>
    ''' A newly declared MainDspData starts with every display flag set to False.
    ''' </summary>
    Public Structure MainDspData
        'プロット表示
        Public blnG_X As Boolean
        Public blnG_Y As Boolean
        Public blnG_Z As Boolean

        'カーソル/ドロップバー表示
        Public blnG_C As Boolean
        Public blnG_D As Boolean
    End Structure


#End Region

End Class
