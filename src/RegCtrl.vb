' Makes a given executable's embedded browser use a chosen Internet Explorer emulation mode by
' writing a per-executable value under the current user's FEATURE_BROWSER_EMULATION key, and reads
' the installed IE version from the local machine. PuFncRegistryRegistration turns
' PrFncRegKey_SetValue's Boolean into Nothing on success or "*" on failure.
Imports Microsoft.Win32

Module RegCtrl

    Public Const DEF_APPNAME_PRO4 As String = "PRO4View.exe"
    Public Const DEF_APPNAME_PRO3 As String = "PRO3View.exe"
    Public Const DEF_APPNAME_DR1000 As String = "iSafeView2.exe"
    Public Const DEF_APPNAME_DR350 As String = "iSafeView.exe"
    Public Const DEF_APPNAME_SMAS As String = "SmartDriveView.exe"
    Public Const DEF_APPNAME_SMAS2 As String = "SmartDriveView2.exe"

    '↓↓↓20191028_163579 
    Public Const DEF_SETVALUE_IE10 As Integer = 10001
    Public Const DEF_SETVALUE_IE11 As Integer = 11001
    ''' <summary>
    ''' Hive-qualified path, as Registry.GetValue and SetValue require.
    ''' </summary>
    Private Const DEF_REGISTRY_KEY As String = "HKEY_CURRENT_USER\Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION"
    Private Const DEF_REGISTRY_KEY_NO_CURRENT_USER As String = "Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION"

    ''' <summary>
    ''' レジストリ登録
    ''' </summary>
    ''' <param name="pstrAppName">登録項目名</param>
    ''' <param name="pintSetValue">登録項目値</param>
    ''' <returns>Nothing:正常終了 "*":異常終了</returns>
    Public Function PuFncRegistryRegistration(ByVal pstrAppName As String, ByVal pintSetValue As Integer) As String
        'レジストリ設定実行（IEバージョン設定）
        If PrFncRegKey_SetValue(pstrAppName, pintSetValue) = False Then
            Return "*"
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' レジストリ設定
    ''' </summary>
    ''' <param name="pstrAppName">登録項目名</param>
    ''' <param name="pintSetValue">登録項目値</param>
    ''' <returns>True:正常終了 False:異常終了</returns>
    Private Function PrFncRegKey_SetValue(ByVal pstrAppName As String, ByVal pintSetValue As Integer) As Boolean
        Try
            'レジストリ読込み
            If CInt(Registry.GetValue(DEF_REGISTRY_KEY, pstrAppName, 0)) <> pintSetValue Then
                ' An Integer is stored as a DWORD, and the key is created if absent.
                Registry.SetValue(DEF_REGISTRY_KEY, pstrAppName, pintSetValue)
            End If
            Return True
        Catch ex As Exception
            '処理なし
            Return False
        End Try
    End Function
    '↑↑↑20191028_163579

    ''' <summary>
    ''' IEバージョン取得
    ''' </summary>
    ''' <returns>IEバージョン</returns>
    Private Function PrFncRegValue_GetIEVersion() As String
        Try
            '20180125_160388 upd start
            ' IEバージョン取得
            Using regkey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Internet Explorer")
                ' ie>11になると"Version"の値が9999固定になるので、regkey.GetValue("svcVersion")も見る
                Return Fix(Val(CStr(If(regkey.GetValue("svcVersion"), regkey.GetValue("Version")))))
                '20180125_160388 upd end
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Module
