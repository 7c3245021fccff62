' Reads a data file header to identify the recorded model and firmware number, builds a
' longitude/latitude track and event markers from the JpgComm records, drives an embedded map in
' either a WebBrowser control or a WebView2 control, and paints the graph frame and
' current-position line. For the map, PrSubBrowserMkGmap picks the engine, PrFncMkGmapHtml_Ctrl or
' PrFncMkGmapHtml_Ctrl2 fills mapPoints and mapMarks through PrFncSetGmapGpsData, stores the
' initial view values and loads the map page once. The completion handler then calls the page's
' Initialize script, moves to the first point and adds the markers. intGmapLoad is the shared
' state: 0 means no map page loaded, 1 means initialization pending, 2 means initialized. The
' public Map_*Changed methods are reachable from page script because the form itself is exposed to
' it, and the values they store seed the next map load.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports PRO4View.mdlAvi
Imports Microsoft.Web.WebView2.Core

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

#Region "変数"

#Region "グラフ"
    ''' <summary>
    ''' Left edge of the plot area in pixels; the legend column (boxes at x=1, width 27) sits to its
    ''' left, and every grid line and the position line are offset by this value.
    ''' </summary>
    Private Const DEF_POSX_START As Integer = 30
    ''' <summary>
    ''' Y where the legend boxes start and where the vertical axis line ends.
    ''' </summary>
    Private Const DEF_POSY_END As Integer = 60

#End Region

#Region "GoogleMap"

#End Region

#End Region

    ''' <summary>
    ''' Returns True only when header byte 16 is 4 or 3, and stores the firmware number in
    ''' Sys.intFirmVer first. For 2, 0 or 1 it shows a message, prepares the controls for exit, sets
    ''' intforcedTerm and closes the form, returning False. Any other value or a missing file
    ''' returns False with no message.
    ''' </summary>
    Private Function PrFncChkModel(ByVal pstrPath As String) As Boolean
        PrFncChkModel = False
        Try
            Dim [cByte] As Byte()

            If PuFncFileExist(pstrPath) Then
                [cByte] = File.ReadAllBytes(pstrPath)

                '4:DC-DR950
                If [cByte](16) = 4 Then
                    ' Byte 169 is the hundreds part and byte 168 the units, e.g. 2 and 5 give 205.
                    Sys.intFirmVer = [cByte](169) * 100 + [cByte](168)
                    Return True
                End If

                '3:DC-DR350
                If [cByte](16) = 3 Then
                    Sys.intFirmVer = [cByte](169) * 100 + [cByte](168)
                    Return True
                End If

                '2:DC-DR1000
                If [cByte](16) = 2 Then
                    MessageBox.Show("本ソフトには対応していないデータです。" & vbCrLf &
                                    "DC-DR1000用ソフトを使用してください。",
                                    "有効なデータが見つかりません",
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Exit preparation and the intforcedTerm flag are both done before Me.Close.
                    Call PrSubSetControlForExit()
                    intforcedTerm = 1
                    Me.Close()
                    Exit Function
                End If

                ' Values 0 and 1 share one message, while 2 has its own.
                If ([cByte](16) = 0 Or [cByte](16) = 1) Then
                    MessageBox.Show("本ソフトには対応していないデータです。" & vbCrLf &
                                    "DC-DR350用ソフトを使用してください。",
                                    "有効なデータが見つかりません",
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Call PrSubSetControlForExit()
                    intforcedTerm = 1
                    Me.Close()
                    Exit Function
                End If
            End If
        Catch Ex As Exception
            ' Reached when the file cannot be read or is shorter than 170 bytes, since the
            ' indexing above then throws.
            MessageBox.Show("setup.datにデータがありません。" & vbCrLf &
                            "確認してください。",
                            "有効なデータが見つかりません",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            PrFncChkModel = False
        End Try
    End Function

    ''' <summary>
    ''' Returns header byte 16 as the model number: 0 if the file is missing, -1 if reading fails.
    ''' Only models 4 and 3 change mintArea104, to 204 and 104; for any other value the previous
    ''' divisor stays. PrFncSetGmapGpsData uses that divisor to turn start numbers into record
    ''' indexes.
    ''' </summary>
    Private Function PrFncGetModel(ByVal pstrPath As String) As Integer
        PrFncGetModel = 0
        Try
            Dim [cByte] As Byte()

            If PuFncFileExist(pstrPath) Then
                [cByte] = File.ReadAllBytes(pstrPath)

                If [cByte](16) = 4 Then
                    '4:DC-DR950
                    PrFncGetModel = 4
                    mintArea104 = 204
                ElseIf [cByte](16) = 3 Then
                    PrFncGetModel = 3
                    '3:DC-DR350
                    mintArea104 = 104
                Else
                    PrFncGetModel = [cByte](16)
                End If
            End If
        Catch Ex As Exception
            PrFncGetModel = -1
        End Try
    End Function

    ''' <summary>
    ''' Classifies by bytes 14 and 12. Byte 14 equal to 1 gives 1 when byte 12 is at most 22 and 2
    ''' otherwise, e.g. byte 12 = 23 gives 2. Byte 14 of 2 or more gives 2. Byte 14 of 0 leaves 0,
    ''' the same as a missing file, and a read failure gives -1.
    ''' </summary>
    Private Function PrFncGetPro4Model(ByVal pstrPath As String) As Integer
        PrFncGetPro4Model = 0
        Try
            Dim [cByte] As Byte()

            If PuFncFileExist(pstrPath) Then
                [cByte] = File.ReadAllBytes(pstrPath)

                If [cByte](14) = 1 Then
                    If [cByte](12) <= 22 Then
                        '1:DC-DR350 (共通モデル)
                        PrFncGetPro4Model = 1
                    Else
                        '2:DC-DR950
                        PrFncGetPro4Model = 2
                    End If
                ElseIf [cByte](14) >= 2 Then
                    'その他
                    PrFncGetPro4Model = 2
                End If
            End If
        Catch Ex As Exception
            PrFncGetPro4Model = -1
        End Try
    End Function

    ''' <summary>
    ''' Matches against DriveInfo.Name, which is a root such as "E:\", so the argument must have the
    ''' same form, trailing separator included. An unknown root returns False.
    ''' </summary>
    Private Function PrFncDrvIsRemovable(ByVal pstrRootDir As String) As Boolean
        Dim d As DriveInfo
        For Each d In DriveInfo.GetDrives()
            If d.Name = pstrRootDir Then
                If d.DriveType = DriveType.Removable Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the DialogResult as an Integer; the caller maps Yes to a rescan of the card, No to
    ''' choosing PC data and Cancel to exit, as the message text promises.
    ''' </summary>
    Public Function PrFncSearSD_Retry() As Integer
        PrFncSearSD_Retry = MessageBox.Show("SDカードを認識できませんでした。" & vbCrLf &
                                            "下記より選択してください。" & vbCrLf &
                                            vbCrLf &
                                            " 「 はい 」： SDカード再読み込み" & vbCrLf &
                                            " 「 いいえ 」： PC内データ指定" & vbCrLf &
                                            " 「 キャンセル 」： プログラム終了",
                                            "データが見つかりません",
                                            MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
    End Function

    ''' <summary>
    ''' Formats a 14-digit packed timestamp by fixed positions, e.g. "12345678901234" becomes
    ''' "1234/56/78  90:12:34". A year part of "0000" yields a dashed placeholder, and input shorter
    ''' than 14 characters yields question marks. Characters beyond 14 are ignored.
    ''' </summary>
    Private Function PrFncGetDate(ByVal pstrData As String) As String
        PrFncGetDate = Nothing
        Dim strRet As String
        If pstrData.Length() >= 14 Then
            strRet = Mid(pstrData, 1, 4)
            If strRet <> "0000" Then
                strRet = strRet & "/" & Mid(pstrData, 5, 2)
                strRet = strRet & "/" & Mid(pstrData, 7, 2)
                strRet = strRet & "  " & Mid(pstrData, 9, 2)
                strRet = strRet & ":" & Mid(pstrData, 11, 2)
                strRet = strRet & ":" & Mid(pstrData, 13, 2)
            Else
                strRet = "----/--/--/--/--/--"
            End If

        Else
            strRet = "????/??/??  ??:??:??"
        End If
        PrFncGetDate = strRet
    End Function

    Private Sub PrSubBrowserViewSelect(edge As Boolean)
        Dim strFile = PrSubBrowserGetPath(edge)

        ' isfv_op.html is the placeholder page, so the close button is shown only over a map page
        ' in a visible browser. A browser with no page (Nothing: no engine under Mono) shows no map.
        If strFile <> "isfv_op.html" AndAlso strFile IsNot Nothing Then
            ' The button is only switched on here; when the browser is hidden its current
            ' visibility is left as it is.
            If PrSubBrowserVisibleGet(edge) Then
                PicGmpClose.Visible = True
            End If
        Else
            PicGmpClose.Visible = False
        End If


    End Sub

    ''' <summary>
    ''' In these helpers edge = True targets the WebView2 control and False the WebBrowser control;
    ''' callers pass EdgeBrowser so one flag selects the engine everywhere.
    ''' </summary>
    Private Sub PrSubBrowserVisibleSet(ByVal status As Boolean, edge As Boolean)
        If edge Then
            WebView21.Visible = status
        Else
            WebBrowser1.Visible = status
        End If
    End Sub

    Private Function PrSubBrowserVisibleGet(edge As Boolean) As Boolean
        If edge Then
            Return WebView21.Visible
        Else
            Return WebBrowser1.Visible
        End If
    End Function

    Private Sub PrSubBrowserStop(edge As Boolean)
        If edge Then
            WebView21.Stop()
        Else
            WebBrowser1.Stop()
        End If
    End Sub

    Private Sub PrSubBrowserRefresh(edge As Boolean)
        If edge Then
            WebView21.Refresh()
        Else
            WebBrowser1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the map only when the current page is not the placeholder, showing the close button
    ''' before the build starts. The WebBrowser branch also skips a browser that has no page.
    ''' </summary>
    Private Sub PrSubBrowserMkGmap(edge As Boolean)
        If edge Then
            If PrSubBrowserGetPath(edge) <> "isfv_op.html" Then
                PicGmpClose.Visible = True
                Call PrFncMkGmapHtml_Ctrl2()
            End If
        Else
            If PrSubBrowserGetPath(edge) <> "isfv_op.html" AndAlso PrSubBrowserGetPath(edge) IsNot Nothing Then
                PicGmpClose.Visible = True
                Call PrFncMkGmapHtml_Ctrl()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns only the file name of the current page, which the callers compare with
    ''' "isfv_op.html". For WebBrowser a Nothing Url yields Nothing through the null-conditional
    ''' access.
    ''' </summary>
    Private Function PrSubBrowserGetPath(edge As Boolean) As String
        If edge Then
            Return IO.Path.GetFileName(WebView21.CoreWebView2.Source)
        Else
            Return IO.Path.GetFileName(WebBrowser1.Url?.LocalPath)
        End If
    End Function

    ''' <summary>
    ''' Fills mapPoints with alternating longitude and latitude strings, one pair per sampled
    ''' record, and mapMarks with pairs for records that carry events. Samples are taken at intPos =
    ''' 0, 1, 2… via index CInt(PuFncGetStartNo(intPos * 1000) / mintArea104) until the index passes
    ''' the last record. Returns True only when at least one record has both coordinates set.
    ''' </summary>
    Private Function PrFncSetGmapGpsData() As Boolean
        Dim strLong As String = Nothing
        Dim strLati As String = Nothing
        Dim blnNoGpsData As Boolean = False
        Dim i As Integer
        Dim blnMarker As Boolean
        Dim marksLength As Integer
        Dim marked As Boolean

        Dim intPos As Integer = 0
        Dim datp As Integer = 0

        'マップマーカーリセット
        mapMarks = Nothing

        'マップマーカーリセット
        mapMarks = Nothing
        ' Upper bound is twice the record count.
        ReDim mapPoints(JpgComm.Length() * 2)
        Try
            ' With three or fewer records the point array is reset to seven empty entries and no
            ' map is shown.
            If JpgComm.Length() <= 3 Then
                ReDim mapPoints(6)
                Array.Clear(mapPoints, 0, mapPoints.Length)
                Return False
            End If

            '開始地点GPS取得
            Do
                ' E.g. if PuFncGetStartNo returns 20800 and mintArea104 is 104, datp is 200. The
                ' first pass stops at the first record whose two coordinates are both non-zero and
                ' not Nothing; blnNoGpsData then means a valid position was found.
                datp = CInt(PuFncGetStartNo(intPos * 1000) / mintArea104)
                If datp > JpgComm.Length() - 1 Then
                    Exit Do
                End If

                With JpgComm(datp)
                    If .strGpskei_G <> "0.000000" And .strGpsido_G <> "0.000000" Then
                        If .strGpskei_G IsNot Nothing And .strGpsido_G IsNot Nothing Then
                            strLong = .strGpskei_G
                            strLati = .strGpsido_G
                            blnNoGpsData = True
                            Exit Do
                        End If
                    End If
                End With

                intPos += 1
            Loop

            ' Second pass restarts the same sampling from the beginning, writing pair i, i+1 for
            ' each sample.
            intPos = 0
            i = 0
            marked = False
            Do
                datp = CInt(PuFncGetStartNo(intPos * 1000) / mintArea104)
                If datp > JpgComm.Length() - 1 Then
                    ' Past the last record the loop stops outright if i has passed the record
                    ' count. Otherwise the last written pair is copied into the next three pairs,
                    ' e.g. with the last pair at 8,9, entries 10–15 repeat it.
                    If JpgComm.Length() - 1 < i Then
                        Exit Do
                    Else
                        mapPoints(i) = mapPoints(i - 2)
                        mapPoints(i + 1) = mapPoints(i - 1)

                        mapPoints(i + 2) = mapPoints(i - 2)
                        mapPoints(i + 3) = mapPoints(i - 1)

                        mapPoints(i + 4) = mapPoints(i - 2)
                        mapPoints(i + 5) = mapPoints(i - 1)
                        Exit Do
                    End If
                End If

                With JpgComm(datp)
                    ' When a valid position exists, samples with a zero coordinate repeat the last
                    ' valid position, so the track never jumps to zero.
                    If blnNoGpsData Then
                        If (.strGpskei_G = "0.000000" Or .strGpsido_G = "0.000000") Then
                            mapPoints(i) = strLong
                            mapPoints(i + 1) = strLati
                        Else
                            strLong = .strGpskei_G
                            strLati = .strGpsido_G
                            mapPoints(i) = strLong
                            mapPoints(i + 1) = strLati
                        End If
                    Else
                        ' With no valid position at all the raw values are copied, though the
                        ' function then returns False.
                        mapPoints(i) = .strGpskei_G
                        mapPoints(i + 1) = .strGpsido_G
                    End If


                    'マップマーカー設定
                    If .strGpskei_G = "0.000000" Or .strGpsido_G = "0.000000" Then
                        '値なしは判定除外
                    Else
                        'マップマーカー設定
                        blnMarker = False
                        ' Any non-zero event or shock counter makes this sample a marker
                        ' candidate.
                        If .intShckCnt <> 0 Then blnMarker = True
                        If .intSwEvCnt <> 0 Then blnMarker = True
                        If .intSmEvCnt <> 0 Then blnMarker = True
                        If .intSpEvCnt <> 0 Then blnMarker = True
                        If .intTmEvCnt <> 0 Then blnMarker = True
                        If .intSuEvCnt <> 0 Then blnMarker = True
                        If .intSdEvCnt <> 0 Then blnMarker = True
                        If blnMarker Then
                            ' marked toggles, so a run of consecutive event samples gets a marker
                            ' on every other one, e.g. events on three consecutive samples mark
                            ' the first and third.
                            If Not marked Then
                                If mapMarks IsNot Nothing Then
                                    marksLength = mapMarks.Length
                                    ' Grows the array by one pair: a length of 2 becomes upper
                                    ' bound 3, length 4, and the new pair goes into entries 2 and
                                    ' 3.
                                    ReDim Preserve mapMarks(marksLength + 1)
                                Else
                                    marksLength = 0
                                    ReDim mapMarks(1)
                                End If
                                mapMarks(marksLength) = .strGpskei_G
                                mapMarks(marksLength + 1) = .strGpsido_G
                                marked = True
                            Else
                                marked = False
                            End If
                        Else
                            marked = False
                        End If
                    End If
                End With

                intPos += 1
                i += 2
            Loop
            PrFncSetGmapGpsData = blnNoGpsData

        Catch ex As Exception
            ' Any exception, such as an out-of-range index, yields False, so callers treat it as
            ' no GPS data.
            Trace.WriteLine("PrFncMkGmapGpsData　NG")
            PrFncSetGmapGpsData = False
        End Try
    End Function

    ''' <summary>
    ''' WebBrowser map build. It gives up without a connection; without GPS data it sets intGmapLoad
    ''' to 0 so the next build reloads the page. The map page is loaded from resources only in state
    ''' 0; in state 2 the state returns to 1, so the next DocumentCompleted repeats the
    ''' initialization on the loaded page.
    ''' </summary>
    Private Function PrFncMkGmapHtml_Ctrl() As Boolean
        Dim enc As Encoding = Encoding.GetEncoding("UTF-8")
        PrFncMkGmapHtml_Ctrl = False

        'ネット接続しているか確認
        If Not IsInternetConnected() Then
            Exit Function
        End If

        '表示するデータが存在するか
        If Not PrFncSetGmapGpsData() Then
            intGmapLoad = 0
            Exit Function
        End If

        intGmapTime = 0

        AddHandler WebBrowser1.DocumentCompleted, AddressOf WebBrowser1_DocumentCompleted

        ' mapPoints(0) and (1) are the first sampled longitude and latitude, so the map opens on
        ' the track's start with the saved zoom, type and tilt.
        InitialZoom = intGmapZoom
        InitialLongitude = mapPoints(0)
        InitialLatitude = mapPoints(1)
        InitialMapType = GmapTypeID
        InitialTilt = intGmapTilt

        ' Exposes the form to page script so the public Map_* callbacks below can be reached from
        ' the page.
        WebBrowser1.ObjectForScripting = Me
        If intGmapLoad = 0 Then
            Dim gMap1 As String = My.Resources.GoogleMap
            WebBrowser1.DocumentText = gMap1
            intGmapLoad = 1
        ElseIf intGmapLoad = 2 Then
            intGmapLoad = 1
        End If

        intGmapTime = 0
        intGmap1sCnt = 0
        PrFncMkGmapHtml_Ctrl = True
    End Function


    ''' <summary>
    ''' Runs the page setup only when the document is fully loaded and a build is pending (state 1).
    ''' Moving to state 2 afterwards keeps later completions from initializing again.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs)

        If WebBrowser1.ReadyState = WebBrowserReadyState.Complete Then

            If intGmapLoad = 1 Then
                '驚きの１行
                Call WebBrowser1.Document.InvokeScript("Initialize", {InitialZoom, InitialLongitude, InitialLatitude, CInt(InitialMapType), InitialTilt})
                ' Points are stored longitude-first, as Initialize takes them, but Map_NextPoint and
                ' Map_AddMark take latitude first, hence the swapped indices below.
                Call Map_NextPoint(mapPoints(1), mapPoints(0), EdgeBrowser)
                If mapMarks IsNot Nothing Then
                    For loopCount = 0 To mapMarks.Length() - 1 Step 2
                        ' mapMarks keeps longitude at even indices, so the odd index is passed as
                        ' latitude.
                        Call Map_AddMark(1, mapMarks(loopCount + 1), mapMarks(loopCount), EdgeBrowser)
                    Next
                End If

                intGmapLoad = 2
            End If
        End If
    End Sub

    ''' <summary>
    ''' WebView2 version of the map build. Unlike the WebBrowser version, it shows the isfv_op2.html
    ''' page when offline or when there is no GPS data. Initial values and intGmapLoad states follow
    ''' the same rules.
    ''' </summary>
    Private Function PrFncMkGmapHtml_Ctrl2() As Boolean
        Dim enc As Encoding = Encoding.GetEncoding("UTF-8")
        PrFncMkGmapHtml_Ctrl2 = False


        If Not IsInternetConnected() Then
            PrSubBrowserNavigate(Sys.strTempDir & "ApTemp\isfv_op2.html", True)
            Exit Function
        End If

        If Not PrFncSetGmapGpsData() Then
            intGmapLoad = 0
            PrSubBrowserNavigate(Sys.strTempDir & "ApTemp\isfv_op2.html", True)
            Exit Function
        End If

        intGmapTime = 0

        AddHandler WebView21.NavigationCompleted, AddressOf WebView2_DocumentCompleted

        InitialZoom = intGmapZoom
        InitialLongitude = mapPoints(0)
        InitialLatitude = mapPoints(1)
        InitialMapType = GmapTypeID
        InitialTilt = intGmapTilt

        ' Registers the form with page script under the name "form1".
        WebView21.CoreWebView2.AddHostObjectToScript("form1", Me)
        If intGmapLoad = 0 Then
            Dim gMap1 As String = My.Resources.GoogleMapEdge
            WebView21.CoreWebView2.NavigateToString(gMap1)
            intGmapLoad = 1
        ElseIf intGmapLoad = 2 Then
            intGmapLoad = 1
        End If

        intGmapTime = 0
        intGmap1sCnt = 0
        PrFncMkGmapHtml_Ctrl2 = True
    End Function

    ''' <summary>
    ''' Logs the result, then calls Signal on condition, pauses 1 ms and calls Reset, in that order.
    ''' </summary>
    Private Sub WebView2_NavigationCompleted(sender As Object, e As CoreWebView2NavigationCompletedEventArgs)
        If e.IsSuccess Then
            Console.WriteLine("complete")
        Else
            Console.WriteLine(e.WebErrorStatus)
        End If
        Me.condition.Signal()
        Threading.Thread.Sleep(1)
        Me.condition.Reset()
    End Sub

    ''' <summary>
    ''' The WebView2 counterpart of WebBrowser1_DocumentCompleted: it acts only on a successful
    ''' navigation with a build pending, and it sends script text because this control has no
    ''' InvokeScript with typed arguments.
    ''' </summary>
    Private Sub WebView2_DocumentCompleted(sender As Object, e As CoreWebView2NavigationCompletedEventArgs)
        If e.IsSuccess Then
            Console.WriteLine("complete")
        Else
            Console.WriteLine(e.WebErrorStatus)
        End If

        If e.IsSuccess Then

            If intGmapLoad = 1 Then
                '驚きの１行
                Dim call_script As String = "Initialize(" & InitialZoom.ToString() & ", " &
                    InitialLongitude.ToString() & "," & InitialLatitude.ToString() & "," & CInt(InitialMapType).ToString() &
                     "," & InitialTilt.ToString() & ")"

                ' The returned task is not awaited, so the calls below are issued without waiting
                ' for Initialize to finish.
                Call WebView21.CoreWebView2.ExecuteScriptAsync(call_script)

                Call Map_NextPoint(mapPoints(1), mapPoints(0), EdgeBrowser)
                If mapMarks IsNot Nothing Then
                    For loopCount = 0 To mapMarks.Length() - 1 Step 2
                        Call Map_AddMark(1, mapMarks(loopCount + 1), mapMarks(loopCount), EdgeBrowser)
                    Next
                End If

                intGmapLoad = 2
            End If
        End If
    End Sub

    ''' <summary>
    ''' Map_TiltChanged and Map_ZoomChanged store the page's current values; the next build copies
    ''' them into InitialTilt and InitialZoom.
    ''' </summary>
    Public Sub Map_TiltChanged(ByVal Tilt As Integer)
        intGmapTilt = Tilt
    End Sub

    Public Sub Map_ZoomChanged(ByVal zoom As Integer)
        intGmapZoom = zoom
    End Sub

    ''' <summary>
    ''' Translates the page's numeric map type (1–4) to GMapType; any other number falls back to
    ''' RoadMap.
    ''' </summary>
    Public Sub Map_TypeIDChanged(ByVal TypeID As Integer)
        Select Case TypeID
            Case 1
                GmapTypeID = GMapType.RoadMap
            Case 2
                GmapTypeID = GMapType.Terrain
            Case 3
                GmapTypeID = GMapType.Hybrid
            Case 4
                GmapTypeID = GMapType.Satellite
            Case Else
                GmapTypeID = GMapType.RoadMap
        End Select
    End Sub

    ''' <summary>
    ''' Map_PointMove takes latitude first; e.g. 1.5 and 2.25 produce "Map_PointMove(1.5, 2.25)".
    ''' The WebBrowser branch passes the same two values as an argument array.
    ''' </summary>
    Public Sub Map_NextPoint(ByVal lat1 As Double, ByVal lng1 As Double, edge As Boolean)
        If edge Then
            Dim call_script As String = "Map_PointMove(" & lat1.ToString() & ", " &
            lng1.ToString() & ")"
            WebView21.CoreWebView2.ExecuteScriptAsync(call_script)
        Else
            Call WebBrowser1.Document.InvokeScript("Map_PointMove", {lat1, lng1})
        End If


    End Sub

    ''' <summary>
    ''' Same pattern as Map_NextPoint, calling the page's Map_PointMark.
    ''' </summary>
    Public Sub Map_PointMark(ByVal lat1 As Double, ByVal lng1 As Double, edge As Boolean)
        If edge Then
            Dim call_script As String = "Map_PointMark(" & lat1.ToString() & ", " &
            lng1.ToString() & ")"
            WebView21.CoreWebView2.ExecuteScriptAsync(call_script)
        Else
            Call WebBrowser1.Document.InvokeScript("Map_PointMark", {lat1, lng1})
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, calling the page's Map_PointPush with latitude first.
    ''' </summary>
    Public Sub Map_PointPush(ByVal lat1 As Double, ByVal lng1 As Double, edge As Boolean)
        If edge Then
            Dim call_script As String = "Map_PointPush(" & lat1.ToString() & ", " &
            lng1.ToString() & ")"
            WebView21.CoreWebView2.ExecuteScriptAsync(call_script)
        Else
            Call WebBrowser1.Document.InvokeScript("Map_PointPush", {lat1, lng1})
        End If
    End Sub

    ''' <summary>
    ''' Calls the page's parameterless Map_PointOut; the WebBrowser branch needs an empty argument
    ''' array.
    ''' </summary>
    Public Sub Map_PointOut(edge As Boolean)
        If edge Then
            Dim call_script As String = "Map_PointOut()"
            WebView21.CoreWebView2.ExecuteScriptAsync(call_script)
        Else
            Call WebBrowser1.Document.InvokeScript("Map_PointOut", New Object() {})
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, calling the page's Map_PanTo with latitude first.
    ''' </summary>
    Public Sub Map_PanTo(ByVal lat1 As Double, ByVal lng1 As Double, edge As Boolean)
        If edge Then
            Dim call_script As String = "Map_PanTo(" & lat1.ToString() & ", " &
            lng1.ToString() & ")"
            WebView21.CoreWebView2.ExecuteScriptAsync(call_script)
        Else
            Call WebBrowser1.Document.InvokeScript("Map_PanTo", {lat1, lng1})
        End If
    End Sub

    ''' <summary>
    ''' Takes the current zoom as the initial zoom before clearing, so a rebuild keeps the user's
    ''' zoom level.
    ''' </summary>
    Public Sub Map_PointClear(edge As Boolean)

        InitialZoom = intGmapZoom

        If edge Then
            Dim call_script As String = "Map_PointClear()"
            WebView21.CoreWebView2.ExecuteScriptAsync(call_script)
        Else
            Call WebBrowser1.Document.InvokeScript("Map_PointClear", New Object() {})
        End If
    End Sub

    ''' <summary>
    ''' AddMarker takes the marker number first, then latitude and longitude.
    ''' </summary>
    Public Sub Map_AddMark(ByVal no As Integer, ByVal lat As Double, ByVal lng As Double, edge As Boolean)

        If edge Then
            Dim call_script As String = "AddMarker(" & no.ToString() & "," & lat.ToString() & ", " &
            lng.ToString() & ")"
            WebView21.CoreWebView2.ExecuteScriptAsync(call_script)
        Else
            Call WebBrowser1.Document.InvokeScript("AddMarker", {no, lat, lng})
        End If
    End Sub

    ''' <summary>
    ''' Replaces the WebBrowser content with the logo resource, but only when a document is already
    ''' loaded.
    ''' </summary>
    Public Sub WriteNewDocument()
        If WebBrowser1.Document IsNot Nothing Then
            Dim l As String = My.Resources.isfvlogo
            WebBrowser1.DocumentText = l
        End If
    End Sub

    ''' <summary>
    ''' Stops loading, then navigates to the placeholder page. Because PrSubBrowserGetPath then
    ''' returns "isfv_op.html", later PrSubBrowserMkGmap and PrSubBrowserViewSelect calls leave the
    ''' map closed.
    ''' </summary>
    Private Sub PicGmpClose_Click(sender As Object, e As EventArgs) Handles PicGmpClose.Click
        Call PrSubBrowserStop(EdgeBrowser)
        If Not EdgeBrowser Then
            WebBrowser1.ScriptErrorsSuppressed = True
        End If

        PrSubBrowserNavigate(Sys.strTempDir & "ApTemp\isfv_op.html", EdgeBrowser)
        PicGmpClose.Visible = False
    End Sub

    ''' <summary>
    ''' Builds a KML file by appending numbered fragment files to the gmap_kml resource. The files
    ''' are named from the save path, the first 14 characters of the selected title, "_" and a
    ''' counter from 0; reading stops at the first missing number. The closing tags are then
    ''' appended and the result is written to test.kml on the desktop in Shift_JIS.
    ''' </summary>
    Private Sub PrSubMkGmapKML()

        Dim enc As Encoding = Encoding.GetEncoding("shift_jis")


        Dim GmapKML As String = My.Resources.gmap_kml
        Dim strReadFileName As String


        Dim i As Integer = 0
        Do
            With Sys.MkAvi
                ' Substring(0, 14) throws if the title is shorter than 14 characters.
                strReadFileName = .strSavePath & Sys.strAllTitle(.intArrayNo).Substring(0, 14) & "_" & i & ".html2"
            End With

            If Not File.Exists(strReadFileName) Then
                Exit Do
            End If

            GmapKML = GmapKML & File.ReadAllText(strReadFileName)
            i = i + 1
        Loop

        GmapKML = GmapKML + "</coordinates>" & vbCrLf &
"</LineString>" & vbCrLf &
"</Placemark>" & vbCrLf &
"</Document>" & vbCrLf &
"</kml>"

        Dim SaveHTMLfile = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\test.kml"
        File.WriteAllText(SaveHTMLfile, GmapKML, enc)

    End Sub

    ''' <summary>
    ''' Paints only when picgraphFlg is False and there are more than two records. The frame is
    ''' always drawn, the position line only when gblnWLine is set and intfrmMainStatus is below 3,
    ''' and the data only while the menu panel is fully slid off to the left.
    ''' </summary>
    Private Sub PicGraph_Paint(sender As Object, e As PaintEventArgs) Handles PicGraph.Paint
        Dim intCnt As Integer
        Dim ckbaridoFlg As Integer = 0
        If Not picgraphFlg Then
            If JpgComm.Length() - 2 > 0 Then
                ' Passing the record count plus 20 keeps the width at 23 or more here, so the
                ' seconds count in PrSubOuterFrame is at least 1.
                Call PrSubOuterFrame(e, JpgComm.Length() + 20)

                If (gblnWLine) Then
                    If intfrmMainStatus < 3 Then
                        Call PrSubWrLine_Now(intDrawCnt, e)
                    End If
                End If

                If Pnl_Menu.Left = (0 - Pnl_Menu.Width) Then
                    'チェックボックス選択情報取得
                    Call PrSubCkbsget()
                    ' Any difference between the current and previous checkbox states turns on the
                    ' loading display before the data is redrawn.
                    For intCnt = 0 To arrNowCkbFlg.Length() - 1
                        If (arrNowCkbFlg(intCnt) <> arrPreCkbFlg(intCnt)) Then
                            ckbaridoFlg = 1
                            Exit For
                        End If
                    Next

                    If (ckbaridoFlg <> 0) Then
                        Call PrSubSetDisplayLoading(True)
                    End If

                    Call PrSubWrGrpData(2, e)
                End If
            End If
        End If

        e.Dispose()
    End Sub


    ''' <summary>
    ''' Draws the icon row under the same record-count and menu-position conditions as the graph.
    ''' </summary>
    Private Sub PicGraphIcon_Paint(sender As Object, e As PaintEventArgs) Handles PicGraphIcon.Paint
        If Not picgraphFlg Then
            If (JpgComm.Length() - 2 > 0) Then
                If Pnl_Menu.Left = (0 - Pnl_Menu.Width) Then
                    Call PrSubWrGrpDataIcon(2, e)
                End If
            End If
        End If

        e.Dispose()
    End Sub
    '----------------------------　グラフ描画　----------------------------

    ' グラフ枠作成
    Private Sub PrSubOuterFrame(ByVal e As System.Windows.Forms.PaintEventArgs, ByVal plength As Integer)

        ' Used as an integer divisor; the "\" operator first rounds it to 22.
        Const gintSecSize As Double = 22.00148365      '１秒ごとの変動幅

        Dim i As Integer
        Dim PosX As Single
        Dim fntTimeFont As New Font("MS UI Gothic", 8)          '//レベル表示用フォント(sub内解放)
        Dim fntTitleFont As New Font("MS UI Gothic", 10)          '//メニュー表示用フォント
        Dim penGrLine As New Pen(Color.DimGray, 1)
        Dim intLastX As Integer    '最大秒数
        Dim sngLastX As Single     '最大位置

        ' E.g. plength 2220 gives 2220 \ 22 = 100.
        intLastX = plength \ gintSecSize    '最大秒数

        ' 5秒(120データ)毎に罫線
        gintGrStep = CInt(8300 / intLastX) / 10

        ' Continuing the example, CInt(8300 / 100) is 83, and dividing by 10 gives a step of 8.3,
        ' within the 1–10 clamp; longer recordings get narrower steps.
        If (gintGrStep >= 10) Then
            gintGrStep = 10
        ElseIf (gintGrStep <= 0) Then
            gintGrStep = 1
        End If

        ' Right end of the plot: 100 × 8.3 + 30 = 860 in the example; it is also stored in
        ' sngPicGraphMouseDownXEnd.
        sngLastX = (intLastX * gintGrStep) + DEF_POSX_START

        sngPicGraphMouseDownXEnd = sngLastX

        penGrLine.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid

        '罫線作成
        For i = 0 To 100 Step 10

            Call e.Graphics.DrawLine(penGrLine, DEF_POSX_START, i, sngLastX, i)
        Next i
        ' Walks the x axis in step-sized increments, stopping at the plot's right end or 880
        ' pixels past the start.
        For PosX = DEF_POSX_START To (DEF_POSX_START + 880) Step gintGrStep

            If PosX >= sngLastX Then
                Exit For
            End If

            '目盛り線
            If (CInt((PosX - DEF_POSX_START) * 10) Mod CInt(gintGrStep * 100.0)) = 0 Then

                penGrLine.Brush = Brushes.DimGray
                Call e.Graphics.DrawLine(penGrLine, PosX, 0, PosX, (100 - 0))
            End If
            penGrLine.Brush = Brushes.DarkCyan

        Next

        penGrLine.Brush = Brushes.DarkGray
        penGrLine.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        ' Horizontal reference lines at y 10, 50 and 90, plus the left axis down to the legend.
        Call e.Graphics.DrawLine(penGrLine, DEF_POSX_START, 10, sngLastX, 10)
        Call e.Graphics.DrawLine(penGrLine, DEF_POSX_START, 50, sngLastX, 50)
        Call e.Graphics.DrawLine(penGrLine, DEF_POSX_START, 90, sngLastX, 90)

        Call e.Graphics.DrawLine(penGrLine, DEF_POSX_START, 0, DEF_POSX_START, DEF_POSY_END)

        '目盛の項目
        Call e.Graphics.DrawString("X: ", fntTimeFont, Brushes.SlateBlue, 2, 61)
        Call e.Graphics.DrawString("Y: ", fntTimeFont, Brushes.SlateBlue, 2, 71)
        Call e.Graphics.DrawString("Z: ", fntTimeFont, Brushes.SlateBlue, 2, 81)
        Call e.Graphics.DrawString("C: ", fntTimeFont, Brushes.SlateBlue, 2, 91)
        ' Model 4 adds a DSM label and box at y 20–30 above the X, Y, Z and C rows.
        If (mintModel = 4) Then
            Call e.Graphics.DrawString("DSM ", fntTimeFont, Brushes.SlateBlue, 2, 21)
        End If

        penGrLine.Brush = Brushes.WhiteSmoke
        Call e.Graphics.DrawRectangle(penGrLine, 1, DEF_POSY_END, 27, 10)
        Call e.Graphics.DrawRectangle(penGrLine, 1, 70, 27, 10)
        Call e.Graphics.DrawRectangle(penGrLine, 1, 80, 27, 10)
        Call e.Graphics.DrawRectangle(penGrLine, 1, 90, 27, 10)

        If (mintModel = 4) Then
            Call e.Graphics.DrawRectangle(penGrLine, 1, 20, 27, 10)
        End If

        ' A short colored sample line is drawn in the legend only for channels enabled in DspSet,
        ' using each channel's color.
        With DspSet

            If .blnG_X Then
                penGrLine.Brush = Brushes.Lime
                Call e.Graphics.DrawLine(penGrLine, 15, 65, 26, 65)
            End If

            If .blnG_Y Then
                penGrLine.Brush = Brushes.DeepSkyBlue
                Call e.Graphics.DrawLine(penGrLine, 15, 75, 26, 75)
            End If

            If .blnG_Z Then
                penGrLine.Brush = Brushes.Orchid
                Call e.Graphics.DrawLine(penGrLine, 15, 85, 26, 85)
            End If

            If .blnG_C Then
                penGrLine.Brush = Brushes.DarkOrange
                Call e.Graphics.DrawLine(penGrLine, 15, 95, 26, 95)
            End If

            '検知表示
            If mintModel = 4 And .blnG_D Then
                Call e.Graphics.DrawString("眠気", fntTitleFont, Brushes.DeepSkyBlue, 30, 1)
                Call e.Graphics.DrawString("姿勢", fntTitleFont, Brushes.Pink, 30, 17)
                Call e.Graphics.DrawString("脇見", fntTitleFont, Brushes.Lime, 30, 33)
                Call e.Graphics.DrawString("閉眼", fntTitleFont, Brushes.Orange, 30, 50)
            End If
        End With

        ' Fonts and pen are created on every paint, so they are disposed here.
        fntTimeFont.Dispose()
        fntTimeFont = Nothing
        fntTitleFont.Dispose()
        fntTitleFont = Nothing
        penGrLine.Dispose()
        penGrLine = Nothing

    End Sub

    ' 現在位置合わせ線
    Private Sub PrSubWrLine_Now(ByVal pintDrawCnt As Single, ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim penDrawColor As Pen = New Pen(Color.White, 1)

        penDrawColor.Brush = Brushes.White

        If gintGrStep <> 0 Then
            Call e.Graphics.DrawLine(penDrawColor, (pintDrawCnt * gintGrStep) + DEF_POSX_START, 0, (pintDrawCnt * gintGrStep) + DEF_POSX_START, 100)
        Else
            Call e.Graphics.DrawLine(penDrawColor, (pintDrawCnt * 5) + DEF_POSX_START, 0, (pintDrawCnt * 5) + DEF_POSX_START, 100)
        End If

        penDrawColor.Dispose()
        penDrawColor = Nothing

    End Sub


End Class
