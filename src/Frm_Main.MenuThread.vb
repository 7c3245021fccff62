' Builds thumbnail display data on a background thread for whichever menu radio button is
' selected. Each item's result is passed to the UI thread with Invoke, while blnThr01Run and
' intThr01Suspend let other code watch, pause or stop the loop. The settings button opens a dialog
' and then re-reads a map-display flag from a data file under local application data. At load, the
' registry is checked for the WebView2 runtime, and the user is offered a download and install
' when it is missing. A cross-thread control refresh helper and the form's Dispose override
' complete the class.
Imports System.IO
Imports System.Net
Imports System.Threading
Imports Microsoft.Win32

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

#Region "メニューボタン押下で表示イメージの変更"
    ''' <summary>
    ''' When Btn_Setting shows this image key, the button counts as inactive and its click does
    ''' nothing.
    ''' </summary>
    Private Const DEF_IMG_SETTING_INA As String = "setting_gy.png"
#End Region


#Region "RadioButtonメニュー処理"

    ''' <summary>
    ''' 第２スレッドstrThreadOpeProcess01からコールされるサブルーチン
    ''' </summary>
    ''' <remarks>Read Alarm Comment,make dspdata for each event</remarks>
    Private Sub PrSubMakeDspData_Thread()
        ' Maps the selected radio button to a mode ID: buttons 1 to 4 give 0 to 3, button 7 gives
        ' 6 and button 8 gives 7. With none of these selected the mode falls back to 0.
        Dim pintSwID As Integer

        If RadioButton1.Checked = True Then    'ZoomIn
            pintSwID = 0
        ElseIf RadioButton2.Checked = True Then    'ZoomOut
            pintSwID = 1
        ElseIf RadioButton3.Checked = True Then    'ShowIni
            pintSwID = 2
        ElseIf RadioButton4.Checked = True Then    'ShowGroup
            pintSwID = 3
        ElseIf RadioButton7.Checked = True Then 'コンビナート期間帳票
            pintSwID = 6
        ElseIf RadioButton8.Checked = True Then    '請負会社別作業実績
            pintSwID = 7
        Else
            pintSwID = 0
        End If

        ' Counts down from the second-dimension upper bound minus 6, so the last six columns of
        ' structFileNo are never visited. For example, an upper bound of 105 visits 99 down to 0,
        ' and an upper bound below 6 runs no passes.
        For intFileCnt As Integer = UBound(mdlAvi.Sys.structFileNo, 2) - 6 To 0 Step -1

            ' Each pass rechecks that the button which chose the mode is still checked. Switching
            ' menus mid-run ends this loop instead of adding items for a mode no longer shown.
            If pintSwID = 0 Then    'ZoomIn
                If RadioButton1.Checked = False Then
                    Exit For
                End If

            ElseIf pintSwID = 1 Then    'ZoomOut
                If RadioButton2.Checked = False Then
                    Exit For
                End If

            ElseIf pintSwID = 2 Then    'ShowIni
                If RadioButton3.Checked = False Then
                    Exit For
                End If

            ElseIf pintSwID = 3 Then    'ShowGroup
                If RadioButton4.Checked = False Then
                    Exit For
                End If

            ElseIf pintSwID = 6 Then    'コンビナート期間帳票
                If RadioButton7.Checked = False Then
                    Exit For
                End If

            ElseIf pintSwID = 7 Then    '請負会社別作業実績
                If RadioButton8.Checked = False Then
                    Exit For
                End If

            End If

            ' Set on every item, and cleared while paused or once the loop ends.
            blnThr01Run = True
            Dim strFileName As String = mdlAvi.Sys.strRootDir
            ' Data is built only when strPersonalDir compares equal to Nothing, which for a VB
            ' String also matches an empty string. Otherwise the item is skipped, but the scroll
            ' nudge and suspend check below still run.
            If mdlAvi.Sys.strPersonalDir = Nothing Then
                ' Modes 0 and 6 key the file by intStart, the others by intEvent. Each mode takes
                ' its title from its own array at the same index.
                If pintSwID = 0 Then    'ZoomIn
                    ' The path is the root plus the hundreds part as a folder and the remainder as
                    ' the file name, e.g. intStart 1205 gives "12\5.dat" with no leading zero.
                    strFileName &= CStr(Int(mdlAvi.Sys.structFileNo(0, intFileCnt).intStart / 100)) & "\" & CStr(Int(mdlAvi.Sys.structFileNo(0, intFileCnt).intStart Mod 100)) & ".dat"
                    mdlAvi.PuFncThumbnail_MkAvi(strFileName, mdlAvi.Sys.structFileNo(0, intFileCnt).intStart, pintSwID, intFileCnt, strAllTitle_Al(intFileCnt))
                    ' Invoke blocks until the UI thread has shown this item, so thumbnails appear
                    ' one at a time in loop order.
                    Invoke(New SetDelegate(AddressOf PrSubMakeDspData_Thumbnail), pintSwID)
                ElseIf pintSwID = 6 Then
                    strFileName &= CStr(Int(mdlAvi.Sys.structFileNo(0, intFileCnt).intStart / 100)) & "\" & CStr(Int(mdlAvi.Sys.structFileNo(0, intFileCnt).intStart Mod 100)) & ".dat"
                    mdlAvi.PuFncThumbnail_MkAvi(strFileName, mdlAvi.Sys.structFileNo(0, intFileCnt).intStart, pintSwID, intFileCnt, strAllTitle_Pa(intFileCnt))
                    Invoke(New SetDelegate(AddressOf PrSubMakeDspData_Thumbnail), pintSwID)
                Else
                    ' Same folder and file scheme as above, but keyed by intEvent; for example,
                    ' 307 gives "3\7.dat".
                    strFileName &= CStr(Int(mdlAvi.Sys.structFileNo(0, intFileCnt).intEvent / 100)) & "\" & CStr(Int(mdlAvi.Sys.structFileNo(0, intFileCnt).intEvent Mod 100)) & ".dat"
                    If pintSwID = 1 Then    'ZoomOut
                        mdlAvi.PuFncThumbnail_MkAvi(strFileName, mdlAvi.Sys.structFileNo(0, intFileCnt).intEvent, pintSwID, intFileCnt, strAllTitle_SW(intFileCnt))
                        Invoke(New SetDelegate(AddressOf PrSubMakeDspData_Thumbnail), pintSwID)
                    ElseIf pintSwID = 2 Then    'ShowIni
                        mdlAvi.PuFncThumbnail_MkAvi(strFileName, mdlAvi.Sys.structFileNo(0, intFileCnt).intEvent, pintSwID, intFileCnt, strAllTitle_Ev(intFileCnt))
                        Invoke(New SetDelegate(AddressOf PrSubMakeDspData_Thumbnail), pintSwID)
                    ElseIf pintSwID = 3 Then    'ShowGroup
                        mdlAvi.PuFncThumbnail_MkAvi(strFileName, mdlAvi.Sys.structFileNo(0, intFileCnt).intEvent, pintSwID, intFileCnt, strAllTitle_Sp(intFileCnt))
                        Invoke(New SetDelegate(AddressOf PrSubMakeDspData_Thumbnail), pintSwID)
                    ElseIf pintSwID = 7 Then
                        mdlAvi.PuFncThumbnail_MkAvi(strFileName, mdlAvi.Sys.structFileNo(0, intFileCnt).intEvent, pintSwID, intFileCnt, strAllTitle_Pe(intFileCnt))
                        Invoke(New SetDelegate(AddressOf PrSubMakeDspData_Thumbnail), pintSwID)
                    End If
                End If

            End If

            ' When neither RadioButton5 nor RadioButton6 is checked, the scrollbar is nudged on
            ' the UI thread so its ValueChanged handling redraws the list after each item.
            If ((RadioButton5.Checked = False) And (RadioButton6.Checked = False)) Then  'no zoom mode
                Invoke(New SetDelegate(AddressOf VScrBar_DummyValueChanged), pintSwID)
            End If

            ' Suspend protocol: 0 goes on to the next item. 1 pauses, clearing blnThr01Run and
            ' polling every 300 ms until the value becomes 0 (resume) or 2 (abandon). Any other
            ' value ends the loop at once.
            If intThr01Suspend = 0 Then
                '何もすることはなし
            ElseIf intThr01Suspend = 1 Then
                blnThr01Run = False
                Do
                    If intThr01Suspend = 0 Then
                        Exit Do
                    End If
                    If intThr01Suspend = 2 Then
                        Exit For   'ForNext脱却
                    End If
                    Thread.Sleep(300)
                Loop
            Else
                Exit For   'ForNext脱却
            End If

        Next

        ' Cleared on every exit path, whether the loop finished, was abandoned or the mode
        ' changed.
        blnThr01Run = False
    End Sub
    ''' <summary>
    ''' Moves the value by 3 and back, so it ends unchanged but ValueChanged fires twice. The
    ''' direction keeps it from going below 0: a value of 1 goes to 4 and back to 1, while 10 goes
    ''' to 7 and back to 10.
    ''' </summary>
    Private Sub VScrBar_DummyValueChanged(ByVal pintType As Integer)
        If VScrBar.Visible = True Then
            If VScrBar.Value >= 3 Then
                VScrBar.Value -= 3
                VScrBar.Value += 3
            Else
                VScrBar.Value += 3
                VScrBar.Value -= 3
            End If
        End If
    End Sub

#End Region

#Region "Picturesボタン押下で表示イメージの変更"
    Private Sub Btn_Setting_Click(sender As Object, e As EventArgs) Handles Btn_Setting.Click

        ' After the modal dialog closes, it is disposed and the map flag is re-read, so
        ' intGmapDispON reflects the file on disk at that moment.
        If Btn_Setting.ImageKey <> DEF_IMG_SETTING_INA Then
            frmMainSetting.ShowDialog()
            frmMainSetting.Dispose()

            intGmapDispON = PrFncCheckGmapDisp()

        End If

    End Sub

    ''' <summary>
    ''' Returns 1 when the first byte of GMapInfo.dat in the PRO4View folder is nonzero. It returns
    ''' 0 when the folder or file is absent or that byte is zero.
    ''' </summary>
    Private Function PrFncCheckGmapDisp() As Integer
        PrFncCheckGmapDisp = 0

        'setting load
        Dim strDirName As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\" & "PRO4View"
        ' Dir returns an empty string when nothing matches, and VB treats that as equal to Nothing
        ' in a String comparison.
        If Dir(strDirName, vbDirectory) = Nothing Then
            Exit Function
        End If

        If Dir(strDirName & "\GMapInfo.dat") = Nothing Then
            Exit Function
        End If

        Dim bData As Byte() = IO.File.ReadAllBytes(strDirName & "\" & "GMapInfo.dat")
        If bData(0) = 0 Then
            PrFncCheckGmapDisp = 0
        Else
            PrFncCheckGmapDisp = 1
        End If

    End Function


#End Region

#Region "ロード後の処理"
    ''' <summary>
    ''' Looks for the runtime's "pv" version value in four places in order: machine then user under
    ''' WOW6432Node, then machine then user under the native key. The first hit ends the search. If
    ''' found, the browser is initialised; if not, the user is asked whether to install.
    ''' </summary>
    Private Sub CheckWebView2Runtime()
        'レジストリにWebView2ランタイムのバージョンが登録されているか確認する
        Dim blnChk As Boolean = False

        ' Nested Using blocks close each key. An inner key is opened only when the outer key or
        ' its "pv" value is missing.
        Using regKeyCL As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\WOW6432Node\Microsoft\EdgeUpdate\Clients\{F3017226-FE2A-4295-8BDF-00C3A9A7E4C5}")
            If regKeyCL Is Nothing OrElse regKeyCL.GetValue("pv") Is Nothing Then
                Using regKeyCU As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\WOW6432Node\Microsoft\EdgeUpdate\Clients\{F3017226-FE2A-4295-8BDF-00C3A9A7E4C5}")
                    If regKeyCU Is Nothing OrElse regKeyCU.GetValue("pv") Is Nothing Then
                        Using regKeyHL As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\EdgeUpdate\Clients\{F3017226-FE2A-4295-8BDF-00C3A9A7E4C5}")
                            If regKeyHL Is Nothing OrElse regKeyHL.GetValue("pv") Is Nothing Then
                                Using regKeyHU As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\EdgeUpdate\Clients\{F3017226-FE2A-4295-8BDF-00C3A9A7E4C5}")
                                    If regKeyHU Is Nothing OrElse regKeyHU.GetValue("pv") Is Nothing Then
                                        blnChk = False
                                    Else
                                        blnChk = True
                                    End If
                                End Using
                            Else
                                blnChk = True
                            End If
                        End Using
                    Else
                        blnChk = True
                    End If
                End Using
            Else
                blnChk = True
            End If
        End Using

        If blnChk = False Then
            'エラーのため インストールを促す

            Dim result = MessageBox.Show("WebView2Runtimeがインストールされていないため地図が表示できない可能性があります。" &
                                         "ランタイムをインストールしますか？",
                                   "WebView2ランタイムのインストール",
                                   MessageBoxButtons.YesNo,
                                   MessageBoxIcon.Exclamation,
                                   MessageBoxDefaultButton.Button2)
            'インストーラーダウンロードからインストール
            If result = DialogResult.Yes Then

                ' Downloads the bootstrapper into a temporary folder, runs it with /install, waits
                ' for it to exit, then deletes that folder together with the installer.
                Try
                    Const _EDGE_RUNTIME_URL = "https://go.microsoft.com/fwlink/p/?LinkId=2124703"
                    Dim t__EDGE_RUNTIME_PATH As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "tmp\"
                    Const _EDGE_RUNTIME_EXE = "MicrosoftEdgeWebview2Setup.exe"
                    Const _EDGE_RUNTIME_ARG = "/install"
                    Dim ts__EDGE_RUNTIME_FILE As String = t__EDGE_RUNTIME_PATH + _EDGE_RUNTIME_EXE


                    Directory.CreateDirectory(t__EDGE_RUNTIME_PATH)

                    Using wc As New WebClient
                        wc.DownloadFile(_EDGE_RUNTIME_URL, ts__EDGE_RUNTIME_FILE)
                    End Using

                    Dim process__ As New Process
                    ' The "RunAs" verb asks the shell to start the installer with elevation.
                    process__.StartInfo.Verb = "RunAs"
                    process__.StartInfo.FileName = ts__EDGE_RUNTIME_FILE
                    process__.StartInfo.Arguments = _EDGE_RUNTIME_ARG
                    process__.Start()

                    ' インストール完了まで待機
                    process__.WaitForExit()
                    process__.Close()

                    Directory.Delete(t__EDGE_RUNTIME_PATH, True)
                Catch

                    ' Any failure in the download, launch, wait or cleanup reaches this message.
                    MessageBox.Show("インストールを停止しました。ソフトを終了します",
                             "WebView2ランタイムのインストール",
                             MessageBoxButtons.OK,
                             MessageBoxIcon.Exclamation,
                             MessageBoxDefaultButton.Button2)
                Finally
                    'シャットダウン処理(リソース開放）
                    PrSubSetCtrls()
                    ' Inside Finally, so after a Yes answer the application closes whether or not
                    ' the install succeeded. Application.Exit does not stop this method, so the
                    ' lines after the Try still run.
                    System.Windows.Forms.Application.Exit()

                End Try

            ElseIf result = DialogResult.No Then
                ' Choosing No only writes to the console; the form keeps running without the map
                ' browser.
                Console.WriteLine("「いいえ」が選択されました")
            End If

            ' Reached after both answers, so InitializeAsync is skipped whenever the runtime was
            ' not found at start.
            EdgeBrowser = False
            Exit Sub

        End If

        ' EdgeBrowser becomes True only after InitializeAsync returns control here.
        InitializeAsync()
        EdgeBrowser = True

    End Sub


#End Region

#Region "別スレッドからのフォームコントロールの操作"
    ' ウィンドウコントロールを更新する処理を委譲する
    Public Sub RefreshWindow(ByVal window As Control)
        ' Invoke runs Refreshing on the form's own thread and blocks the caller until it finishes,
        ' letting worker threads repaint controls.
        Dim d As New RefreshDel(AddressOf Refreshing)
        Invoke(d, window)
    End Sub

    ''' <summary>
    ''' ウィンドウコントロールを更新する
    ''' </summary>
    ''' <param name="window">更新するウィンドウコントロール</param>
    Public Sub Refreshing(ByVal window As Control)
        window.Refresh()
    End Sub
#End Region

    <DebuggerNonUserCode>
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Components are released only on an explicit Dispose, not when called from the finalizer.
        If disposing AndAlso (Not components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
