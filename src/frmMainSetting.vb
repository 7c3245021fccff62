' Settings dialog that places embedded resources (a DirectShow filter tool executable and two
' batch scripts) in the startup folder, runs the chosen scripts and deletes them, and stores a
' map-display on/off flag as the first byte of a file under local application data. On load it
' centers itself over Frm_Main, reads the flag through PrFncCheckGmapDisp to pick a radio button,
' swaps checkbox positions, and enables the codec options only when an uninstall registry key name
' contains "ffdshow". btnSave_Click writes the flag back, using the same folder and file name as
' the reader.
Imports Microsoft.Win32
Imports System.IO
Imports System.Text

Public Class frmMainSetting
    ''' <summary>
    ''' Each constant is both a resource name and a file base name, and the extension is added when
    ''' writing; the literal paths in Btn_Start1_Click repeat these names, so both must change
    ''' together.
    ''' </summary>
    Const DEF_NAME_DSFILTER As String = "Win7DSFilterTweaker_6_3"
    Const DEF_NAME_BATDSFH264 As String = "DSFSetH264"
    Const DEF_NAME_BATDSFMJPG As String = "DSFSetMJPG"
    Const DEF_NAME_GMAPINI As String = "GMapInfo.dat"
    ''' <summary>
    ''' Set once during load from the registry scan.
    ''' </summary>
    Private blnffdshow As Boolean

    '---------------------------------------------------------------------------------------------------------------
    '　フォーム　ロード
    '---------------------------------------------------------------------------------------------------------------
    Private Sub frmMainSetting_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim intLeft As Integer, intTop As Integer

        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        'フォーム表示位置を設定(画面中央)
        Me.Left = CInt((Frm_Main.Width - Me.Width) / 2) + 20 + Frm_Main.Left
        Me.Top = CInt((Frm_Main.Height - Me.Height) / 2) + Frm_Main.Top


        ' 0 means the map is shown, which is also the result when the folder or file is missing.
        If PrFncCheckGmapDisp() = 0 Then
            RadioB_GMOn.Checked = True
        Else
            RadioB_GMOff.Checked = True
        End If

        ' Rotates three positions: chkDSSelect3 takes chkDSSelect2's spot, chkDSSelect2 takes
        ' chkDSSelect1's, and chkDSSelect1 takes chkDSSelect3's original spot, which must be saved
        ' first because it is overwritten.
        intLeft = chkDSSelect3.Left
        intTop = chkDSSelect3.Top

        chkDSSelect3.Left = chkDSSelect2.Left
        chkDSSelect3.Top = chkDSSelect2.Top

        chkDSSelect2.Left = chkDSSelect1.Left
        chkDSSelect2.Top = chkDSSelect1.Top

        chkDSSelect1.Left = intLeft
        chkDSSelect1.Top = intTop

        blnffdshow = PrfncSearchSoftware("ffdshow")
        If Not blnffdshow Then
            'ffdshowがインストールされていない時
            lblCaution.Visible = True
            chkDSSelect1.Enabled = False
            chkDSSelect1.Visible = False
            chkDSSelect2.Enabled = False
            chkDSSelect3.Enabled = False
            Btn_Start1.Enabled = False
        Else
            lblCaution.Visible = False
            chkDSSelect1.Enabled = True
            ' chkDSSelect1 stays hidden in both branches, so the user cannot toggle it on this
            ' form.
            chkDSSelect1.Visible = False
            chkDSSelect2.Enabled = True
            chkDSSelect3.Enabled = True
            Btn_Start1.Enabled = True
        End If
    End Sub

    '-------------------------------------------------------------------------------
    '   動画が再生できない問題の回避
    '-------------------------------------------------------------------------------
    Private Sub Btn_Start1_Click(sender As Object, e As EventArgs) Handles Btn_Start1.Click
        Dim strPath As String
        '   DirectShowフィルタツール本体がない時は作成
        If PuFncFileExist(Application.StartupPath & "\Win7DSFilterTweaker_6_3.exe") = False Then
            PrSubMakeResourceData(Application.StartupPath, DEF_NAME_DSFILTER)
        End If

        '   設定用バッチファイル名がない時は作成

        If PuFncFileExist(Application.StartupPath & "\DSFSetH264.bat") = False Then
            PrSubMakeResourceData(Application.StartupPath, DEF_NAME_BATDSFH264)
        End If
        If PuFncFileExist(Application.StartupPath & "\DSFSetMJPG.bat") = False Then
            PrSubMakeResourceData(Application.StartupPath, DEF_NAME_BATDSFMJPG)
        End If

        If chkDSSelect1.Checked = True Then
            strPath = Application.StartupPath & "\DSFSetH264.bat"
            ' PrSubProcessStart blocks until the script exits, so Kill deletes it only after it
            ' has run; the next click extracts it again, while the executable is left in place.
            PrSubProcessStart(strPath)
            Application.DoEvents()
            Kill(strPath)

        End If

        ' Either MJPG checkbox runs the same script, and only once per click.
        If chkDSSelect2.Checked = True Or _
                chkDSSelect3.Checked = True Then
            strPath = Application.StartupPath & "\DSFSetMJPG.bat"
            PrSubProcessStart(strPath)
            Application.DoEvents()
            Kill(strPath)
        End If

    End Sub
    '-------------------------------------------------------------------------------
    '   Google Map　表示設定
    '-------------------------------------------------------------------------------
    Private Sub Btn_Start2_Click(sender As Object, e As EventArgs)
        If rdoGMap1.Checked = True Then

        Else

        End If
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    'リソースデータからファイルを作成する
    Private Sub PrSubMakeResourceData(ByVal pstrTargetDir As String, ByVal pstrFileName As String)
        Dim strResourceName As String = pstrFileName
        Dim enc As System.Text.Encoding
        ' Only the filter tool resource is read as binary and saved as .exe; every other name is
        ' read as a string resource and saved as .bat.
        If pstrFileName = DEF_NAME_DSFILTER Then
            Dim strResourceObject As Object = My.Resources.ResourceManager.GetObject(strResourceName)

            'リソースの取得
            File.WriteAllBytes(Path.Combine(pstrTargetDir, pstrFileName & ".exe"),
                               CType(strResourceObject, Byte()))
        Else
            ' Shift_JIS is passed explicitly because WriteAllText would otherwise write UTF-8.
            enc = System.Text.Encoding.GetEncoding("shift_jis")

            '文字列リソースを取得する
            Dim resStrings As String = My.Resources.ResourceManager.GetString(strResourceName)
            'ファイルに書き込み
            System.IO.File.WriteAllText(Path.Combine(pstrTargetDir, pstrFileName & ".bat"),
                        resStrings, enc)
        End If
    End Sub
    'プロセスを起動
    Private Sub PrSubProcessStart(ByVal pPath As String)
        ' The Using block releases the process handle after WaitForExit returns.
        Using p As Process = Process.Start(pPath)
            p.WaitForExit()
        End Using
    End Sub
    'ファイルの存在確認
    Function PuFncFileExist(ByVal pPath As String) As Boolean
        If IO.File.Exists(pPath) Then
            PuFncFileExist = True
        Else

            PuFncFileExist = False
        End If
    End Function
    'フォルダの存在確認
    '  return True  フォルダあり
    '         False フォルダなし
    Function PuFncDirExist(ByVal pPath As String) As Boolean
        If System.IO.Directory.Exists(pPath) Then
            PuFncDirExist = True
        Else

            PuFncDirExist = False
        End If
    End Function
    'ソフトウェアの存在確認
    Private Function PrfncSearchSoftware(ByVal pstrSoftName As String) As Boolean
        Dim blnRet As Boolean = False
        ' Matches against registry subkey names, not display names, using a case-insensitive
        ' substring test, so a key such as "ffdshow_is1" counts.
        Dim strStartKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
        Dim regkeyLM As RegistryKey = Registry.LocalMachine
        'Win7はHKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall
        Dim regkey As RegistryKey = regkeyLM.OpenSubKey(strStartKey, False)
        Dim gnames() As String = regkey.GetSubKeyNames()
        Dim gname As String
        ' The loop does not stop at the first match; the result is the same either way.
        For Each gname In gnames
            'KeyNameを調べる
            If gname.IndexOf(pstrSoftName, StringComparison.OrdinalIgnoreCase) >= 0 Then
                blnRet = True
            End If
        Next
        regkey.Close()

        PrfncSearchSoftware = blnRet
    End Function
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim strPath As String
        Dim byt() As Byte
        ' ReDim with upper bound 8 creates nine bytes, all zero; only byt(0) carries the flag.
        ReDim byt(8)
        strPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\PRO4View"
        ' Dir returns an empty string when the folder does not exist.
        If Dir(strPath, FileAttribute.Directory) = vbNullString Then
            PuSubMkDir(strPath)
        End If
        If RadioB_GMOn.Checked = True Then
            ' 0 means on and 1 means off, the same encoding PrFncCheckGmapDisp reads.
            byt(0) = 0
        Else
            byt(0) = 1
        End If
        Call System.IO.File.WriteAllBytes(strPath & "\" & DEF_NAME_GMAPINI, byt)

    End Sub

    Private Function PrFncCheckGmapDisp() As Integer
        Dim byt() As Byte
        Dim strPath As String
        ' Defaults to 0 (show) so a first run with no saved file shows the map.
        PrFncCheckGmapDisp = 0
        strPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\PRO4View"
        If Dir(strPath, FileAttribute.Directory) = vbNullString Then
        Else
            If Dir(strPath & "\" & DEF_NAME_GMAPINI, FileAttribute.Normal) = vbNullString Then
                PrFncCheckGmapDisp = 0
            Else
                byt = System.IO.File.ReadAllBytes(strPath & "\" & DEF_NAME_GMAPINI)
                ' Expects the file written by btnSave_Click, whose first byte holds the flag; any
                ' nonzero value counts as off.
                If byt(0) = 0 Then
                    PrFncCheckGmapDisp = 0
                Else
                    PrFncCheckGmapDisp = 1
                End If
            End If
        End If
    End Function
End Class
