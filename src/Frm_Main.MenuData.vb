' Builds the menu screen's video thumbnails while a BackgroundWorker runs. For each recording
' category, the worker reads the current settings and fills that category's strAllTitle_* array
' with thumbnail names, newest entry first. It then asks mdlAvi to write thumbnail AVIs for the
' newest entries. After each AVI it switches to the UI thread, where the shared player mMGrp opens
' every AVI in the category's temp folder, exports a JPG and deletes the AVI. PrSubMakeDspData_Ini
' must fill a category's array before PrSubMakeDspData reads it, and any failed JPG export ends
' the program.
Imports System.ComponentModel
Imports PRO4View.ModuleCommon
Imports DirectShowUtility

Partial Public Class Frm_Main
    Inherits Form


    ''' <summary>
    ''' Runs on the worker thread. The SWR2000 model loops up to 7 so that categories 6 and 7 are
    ''' included; other models stop at 3. Progress rises by 20 for each category, then jumps to 100
    ''' at the end.
    ''' </summary>
    Private Sub PrSubBGW_DoWork_Menu(ByVal pWorker As System.ComponentModel.BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim intPer As Integer
        intPer = 0
        Dim intCntMax As Integer

        ' With the loop skipping 4 and 5, SWR2000 handles 0,1,2,3,6,7 (six categories) and other
        ' models handle 0 to 3.
        If mintModel = ModuleCommon.eModel.SWR2000 Then '2014/07/30　ワイヤレスはイベント３もサムネイルを出す
            intCntMax = 7
        Else
            intCntMax = 3
        End If

        'フォルダ情報取得（あり）
        For i As Integer = 0 To intCntMax
            ' Each category reloads its settings before its name array is rebuilt, because the
            ' array size and names come from Sys.structFileNo.
            If i <> 4 And i <> 5 Then
                Call mdlAvi.PuSubReadSystemFile(i)          '現在の設定情報を取得
                Call PrSubMakeDspData_Ini(i)
                ' On SWR2000 the six passes report 20 up to 120; on other models the four passes
                ' report 20 up to 80.
                intPer = intPer + 20
                pWorker.ReportProgress(intPer)
            End If
        Next i

        ' The choice depends on the running assembly's name. One name builds Eve thumbnails and
        ' any other builds Per thumbnails, each for the newest 6 entries and then again for the
        ' newest 1.
        If My.Application.Info.AssemblyName = "SmartDriveView2" Then        'SmartDriveView2
            mdlAvi.PuSubReadSystemFile(ModuleCommon.eType.Eve)          '現在の設定情報を取得
            Call PrSubMakeDspData(ModuleCommon.eType.Eve, 6)            'タイム四角サムネイル(Multi)
            Call PrSubMakeDspData(ModuleCommon.eType.Eve, 1)            'スイッチ全て(Multi)
        Else                                            'SmartDriveView4
            mdlAvi.PuSubReadSystemFile(ModuleCommon.eType.Per)          '現在の設定情報を取得
            Call PrSubMakeDspData(ModuleCommon.eType.Per, 6)            'タイム四角サムネイル(Multi)
            Call PrSubMakeDspData(ModuleCommon.eType.Per, 1)            'スイッチ全て(Multi)
        End If

        '終了前設定
        mBGW_SubStatus = ModuleCommon.eBgw_Sub.End01
        ' The sub-status is set before the final report, so a progress handler that sees 100 also
        ' sees End01.
        pWorker.ReportProgress(100)

    End Sub

    ''' <summary>
    ''' Fills one category's thumbnail-name array and does not create files. A later
    ''' PrSubMakeDspData call uses these names, so only entries named here can be shown.
    ''' </summary>
    Private Sub PrSubMakeDspData_Ini(ByVal pintType As Integer)
        'ＡＶＩファイル作成
        Dim i As Integer
        Dim j As Integer
        Dim strFileName As String

        'サムネイルファイル名
        'この配列にリターンされない限り画面には表示されない
        Select Case pintType
            Case 0 'Al
                ' Each array gets indices 0 to the upper bound of structFileNo's second dimension.
                ' An unmatched type resizes the Al array.
                ReDim strAllTitle_Al(UBound(Sys.structFileNo, 2))             'AVI用のテンプファイル　全て(7.20)
            Case 1 'Sw
                ReDim strAllTitle_SW(UBound(Sys.structFileNo, 2))             'AVI用のテンプファイル　全て(7.20)
            Case 2 'Ev
                ReDim strAllTitle_Ev(UBound(Sys.structFileNo, 2))             'AVI用のテンプファイル　全て(7.20)
            Case 3 'Sp
                ReDim strAllTitle_Sp(UBound(Sys.structFileNo, 2))             'AVI用のテンプファイル　全て(7.20)
            Case 6 'Pa
                ReDim strAllTitle_Pa(UBound(Sys.structFileNo, 2))             'AVI用のテンプファイル　全て(7.20)
            Case 7 'Pe
                ReDim strAllTitle_Pe(UBound(Sys.structFileNo, 2))             'AVI用のテンプファイル　全て(7.20)
            Case Else 'Al
                ReDim strAllTitle_Al(UBound(Sys.structFileNo, 2))             'AVI用のテンプファイル　全て(7.20)
        End Select

        '各 AIV が保存されているフォルダに移動
        i = pintType
        ' Walks from the newest slot down to 0, always reading row 0 of structFileNo.
        For j = UBound(Sys.structFileNo, 2) To 0 Step -1

            'ファイルタイプ
            strFileName = Sys.strRootDir

            ' Names are built only when Sys.strPersonalDir is Nothing; in VB an empty string also
            ' compares equal to Nothing. Otherwise the slot keeps its ReDim default of Nothing.
            If Sys.strPersonalDir = Nothing Then
                'フォルダ名
                If i = 0 Then
                    ' The number is split into folder and file as number\100 and number Mod 100.
                    ' For example, intStart 1234 gives Int(12.34)=12, so the path is root &
                    ' "12\34.dat".
                    strFileName = strFileName & Int(Sys.structFileNo(0, j).intStart / 100) & "\" & Int(Sys.structFileNo(0, j).intStart Mod 100) & ".dat"

                    'サムネイル　ファイル名生成
                    strAllTitle_Al(j) = mdlAvi.PuFncGetAviName(strFileName, Sys.structFileNo(0, j).intStart, pintType, j) '2014/02/26

                ElseIf i = 6 Then
                    strFileName = strFileName & Int(Sys.structFileNo(0, j).intStart / 100) & "\" & Int(Sys.structFileNo(0, j).intStart Mod 100) & ".dat"

                    'サムネイル　ファイル名生成
                    strAllTitle_Pa(j) = mdlAvi.PuFncGetAviName(strFileName, Sys.structFileNo(0, j).intStart, pintType, j) '2014/02/26

                Else
                    ' Types other than 0 and 6 use intEvent instead of intStart, with the same
                    ' folder split.
                    strFileName = strFileName & Int(Sys.structFileNo(0, j).intEvent / 100) & "\" & Int(Sys.structFileNo(0, j).intEvent Mod 100) & ".dat"

                    'サムネイル　ファイル名生成
                    If i = 1 Then
                        strAllTitle_SW(j) = mdlAvi.PuFncGetAviName(strFileName, Sys.structFileNo(0, j).intEvent, pintType, j) 'スイッチ全て(7.46)
                    ElseIf i = 2 Then
                        strAllTitle_Ev(j) = mdlAvi.PuFncGetAviName(strFileName, Sys.structFileNo(0, j).intEvent, pintType, j) 'Event(7.20)
                    ElseIf i = 3 Then
                        strAllTitle_Sp(j) = mdlAvi.PuFncGetAviName(strFileName, Sys.structFileNo(0, j).intEvent, pintType, j) '(7.20)
                    ElseIf i = 7 Then
                        strAllTitle_Pe(j) = mdlAvi.PuFncGetAviName(strFileName, Sys.structFileNo(0, j).intEvent, pintType, j) '2014/02/26
                    Else
                        strAllTitle_Ev(j) = mdlAvi.PuFncGetAviName(strFileName, Sys.structFileNo(0, j).intEvent, pintType, j) 'Event(7.20)
                    End If
                End If
            End If
        Next j
        ' The status label belongs to the UI thread, so the worker marshals the update through
        ' Invoke rather than setting it directly.
        Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf PrSubSetStatus_Thumbnail))

    End Sub

    ''' <summary>
    ''' Runs only through Invoke, so it executes on the UI thread.
    ''' </summary>
    Private Sub PrSubSetStatus_Thumbnail()
        SBLbl_Status.Text = "サムネイル出力中"
    End Sub

    ''' <summary>
    ''' Creates thumbnail AVIs for the newest pintCnt slots of one category, using the names already
    ''' stored by PrSubMakeDspData_Ini. After each AVI, PrSubMakeDspData_Thumbnail runs
    ''' synchronously on the UI thread to turn it into a JPG.
    ''' </summary>
    Private Sub PrSubMakeDspData(ByVal pintType As Integer, ByVal pintCnt As Integer)
        'ＡＶＩファイル作成
        Dim i As Integer
        Dim j As Integer
        Dim strFileName As String
        Dim intStart As Integer
        Dim intEnd As Integer

        i = pintType
        '古いフォルダ内の数の計算(0=No, 1=Sw, 2=Ev, 6=Pa)
        intStart = UBound(Sys.structFileNo, 2) - (pintCnt - 1)
        ' For example, with an upper bound of 9 and pintCnt 6, intStart is 4 and slots 9 down to 4
        ' are processed. With an upper bound of 3, the value -2 is clamped to 0, giving 4 slots.
        ' pintCnt 1 processes only the newest slot.
        If intStart < 0 Then
            intStart = 0
        End If
        intEnd = UBound(Sys.structFileNo, 2)

        '各 AIV が保存されているフォルダに移動
        For j = intEnd To intStart Step -1

            'ファイルタイプ
            strFileName = Sys.strRootDir

            ' As in PrSubMakeDspData_Ini, nothing is produced when a personal directory is set.
            If Sys.strPersonalDir = Nothing Then
                'フォルダ名
                If i = 0 Then
                    strFileName = strFileName & Int(Sys.structFileNo(0, j).intStart / 100) & "\" & Int(Sys.structFileNo(0, j).intStart Mod 100) & ".dat"

                    'サムネイル作成ｍｊｐ
                    'サムネイル　ＡＶＩファイル作成
                    Call mdlAvi.PuFncThumbnail_MkAvi(strFileName, Sys.structFileNo(0, j).intStart, pintType, j, strAllTitle_Al(j)) '2014/02/26
                    ' Invoke blocks until the UI thread has exported and deleted every AVI in the
                    ' folder, so the next AVI is created only after the previous one is gone.
                    Me.Invoke(New SetDelegate(AddressOf PrSubMakeDspData_Thumbnail), i)

                ElseIf i = 6 Then
                    strFileName = strFileName & Int(Sys.structFileNo(0, j).intStart / 100) & "\" & Int(Sys.structFileNo(0, j).intStart Mod 100) & ".dat"

                    'サムネイル作成ｍｊｐ
                    'サムネイル　ＡＶＩファイル作成
                    Call mdlAvi.PuFncThumbnail_MkAvi(strFileName, Sys.structFileNo(0, j).intStart, pintType, j, strAllTitle_Pa(j)) '2014/02/26
                    Me.Invoke(New SetDelegate(AddressOf PrSubMakeDspData_Thumbnail), i)

                Else
                    strFileName = strFileName & Int(Sys.structFileNo(0, j).intEvent / 100) & "\" & Int(Sys.structFileNo(0, j).intEvent Mod 100) & ".dat"

                    If i = 1 Then
                        'サムネイル作成
                        'サムネイル　ＡＶＩファイル作成
                        Call mdlAvi.PuFncThumbnail_MkAvi(strFileName, Sys.structFileNo(0, j).intEvent, pintType, j, strAllTitle_SW(j)) 'スイッチ全て(6)
                        Me.Invoke(New SetDelegate(AddressOf PrSubMakeDspData_Thumbnail), i)

                    ElseIf i = 2 Then
                        'サムネイル作成
                        'サムネイル　ＡＶＩファイル作成
                        Call mdlAvi.PuFncThumbnail_MkAvi(strFileName, Sys.structFileNo(0, j).intEvent, pintType, j, strAllTitle_Ev(j)) 'Event(6)
                        Me.Invoke(New SetDelegate(AddressOf PrSubMakeDspData_Thumbnail), i)

                    ElseIf i = 3 Then
                        'サムネイル作成
                        'サムネイル　ＡＶＩファイル作成
                        Call mdlAvi.PuFncThumbnail_MkAvi(strFileName, Sys.structFileNo(0, j).intEvent, pintType, j, strAllTitle_Sp(j)) '(6)
                        Me.Invoke(New SetDelegate(AddressOf PrSubMakeDspData_Thumbnail), i)

                    ElseIf i = 7 Then
                        'ＳＭＳＰファイルの横四角サムネイル(6)
                        'スピード作成　mjp
                        'サムネイル　ＡＶＩファイルの作成
                        Call mdlAvi.PuFncThumbnail_MkAvi(strFileName, Sys.structFileNo(0, j).intEvent, pintType, j, strAllTitle_Pe(j)) '2014/02/26
                        Me.Invoke(New SetDelegate(AddressOf PrSubMakeDspData_Thumbnail), i)

                    Else
                        'サムネイル作成
                        'サムネイル　ＡＶＩファイル作成
                        Call mdlAvi.PuFncThumbnail_MkAvi(strFileName, Sys.structFileNo(0, j).intEvent, pintType, j, strAllTitle_Ev(j)) 'Event(6)
                        Me.Invoke(New SetDelegate(AddressOf PrSubMakeDspData_Thumbnail), i)
                    End If
                End If

            End If
        Next j
        Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf PrSubSetStatus_Thumbnail))

    End Sub

    ''' <summary>
    ''' Converts one named AVI in the category's temp folder into a JPG of the same base name, then
    ''' deletes the AVI. It does nothing when the AVI is absent.
    ''' </summary>
    Private Sub PrSubMakeDspData_OneTime(ByVal pintType As Integer, ByVal pstrFileName As String)
        'ＡＶＩファイル作成
        Dim strAVIFolder As String '2014/02/26
        Dim strAviFileNameFullPath As String
        Dim blnRet As Boolean

        ' Per and any unmatched type both use the Al folder. The same mapping appears in the
        ' thumbnail and count methods below.
        Select Case pintType
            Case eType.Per
                strAVIFolder = Sys.strTempDir & "ApTemp\Al\"
            Case eType.Sw
                strAVIFolder = Sys.strTempDir & "ApTemp\Sw\"
            Case eType.Eve
                strAVIFolder = Sys.strTempDir & "ApTemp\Ev\"
            Case eType.Sp
                strAVIFolder = Sys.strTempDir & "ApTemp\Sp\"
            Case eType.Pa
                strAVIFolder = Sys.strTempDir & "ApTemp\Pa\"
            Case eType.Pe                                               '2014/02/26
                strAVIFolder = Sys.strTempDir & "ApTemp\Pe\"
            Case Else
                strAVIFolder = Sys.strTempDir & "ApTemp\Al\"
        End Select
        'サムネイル　ファイル名生成 2014/02/26
        strAviFileNameFullPath = strAVIFolder & pstrFileName

        ' Dir returns an empty string when nothing matches, and that compares equal to Nothing, so
        ' this tests that the file exists.
        If Dir(strAviFileNameFullPath & ".avi") <> Nothing Then
            ' The panel stays hidden while the player is attached, so the frame being captured is
            ' not shown on screen.
            Pnl_View2.Visible = False

            '対象のＡＶＩをセットする
            With mMGrp
                .OpenFile(strAviFileNameFullPath & ".avi")
                .SetParentWindow(Pnl_View2, True)
                ' Pausing after opening leaves a frame on screen for PrFncMkJpg_Export to capture.
                .Pause() 'サムネイル表示
            End With

            'サムネイルＪＰＭファイルを作成
            blnRet = PrFncMkJpg_Export(mMGrp, strAviFileNameFullPath & ".jpg", 1)

            ' Cycles the marker ○→△→□→☆→○. Any text without a marker, such as "サムネイル出力中", falls to
            ' the last branch because ○ was already tested, and becomes "○".
            With SBLbl_Status
                If .Text.IndexOf("○") <> -1 Then
                    .Text = "サムネイル作成中 △"
                ElseIf .Text.IndexOf("△") <> -1 Then
                    .Text = "サムネイル作成中 □"
                ElseIf .Text.IndexOf("□") <> -1 Then
                    .Text = "サムネイル作成中 ☆"
                ElseIf .Text.IndexOf("☆") <> -1 Or .Text.IndexOf("○") = -1 Then
                    .Text = "サムネイル作成中 ○"
                End If
                Threading.Thread.Sleep(1)
            End With

            'ＡＶＩを閉じる
            mMGrp.Destroy()

            'サムネイルＡＶＩファイルを消す
            Kill(strAviFileNameFullPath & ".avi")

            '表示に切り替え
            Pnl_View2.Visible = True

            ' The AVI is already deleted and the player destroyed before this check. A failed
            ' export shows the codec message, and End then stops the whole application.
            If blnRet = False Then
                '再生できない場合
                MessageBox.Show("再生するためのコーディックがありません。", "出力エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same as PrSubMakeDspData_OneTime, but it skips the work when the JPG already exists and does
    ''' not animate the status label. If a JPG exists, the AVI is not deleted.
    ''' </summary>
    Private Sub PrSubMakeDspData_OneTime2(ByVal pintType As Integer, ByVal pstrFileName As String)
        'ＡＶＩファイル作成
        Dim strAVIFolder As String '2014/02/26
        Dim strAviFileNameFullPath As String
        Dim blnRet As Boolean

        Select Case pintType
            Case eType.Per
                strAVIFolder = Sys.strTempDir & "ApTemp\Al\"
            Case eType.Sw
                strAVIFolder = Sys.strTempDir & "ApTemp\Sw\"
            Case eType.Eve
                strAVIFolder = Sys.strTempDir & "ApTemp\Ev\"
            Case eType.Sp
                strAVIFolder = Sys.strTempDir & "ApTemp\Sp\"
            Case eType.Pa
                strAVIFolder = Sys.strTempDir & "ApTemp\Pa\"
            Case eType.Pe                                               '2014/02/26
                strAVIFolder = Sys.strTempDir & "ApTemp\Pe\"
            Case Else
                strAVIFolder = Sys.strTempDir & "ApTemp\Al\"
        End Select
        'サムネイル　ファイル名生成 2014/02/26
        strAviFileNameFullPath = strAVIFolder & pstrFileName

        ' AndAlso stops at the first test, so the JPG is looked up only when the AVI exists.
        If Dir(strAviFileNameFullPath & ".avi") <> Nothing AndAlso Dir(strAviFileNameFullPath & ".jpg") = Nothing Then
            Pnl_View2.Visible = False

            '対象のＡＶＩをセットする
            With mMGrp
                .OpenFile(strAviFileNameFullPath & ".avi")
                .SetParentWindow(Pnl_View2, True)
                .Pause() 'サムネイル表示
            End With

            'サムネイルＪＰＭファイルを作成
            blnRet = PrFncMkJpg_Export(mMGrp, strAviFileNameFullPath & ".jpg", 1)

            'ＡＶＩを閉じる
            mMGrp.Destroy()

            'サムネイルＡＶＩファイルを消す
            Kill(strAviFileNameFullPath & ".avi")

            '表示に切り替え
            Pnl_View2.Visible = True

            If blnRet = False Then
                '再生できない場合
                MessageBox.Show("再生するためのコーディックがありません。", "出力エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs on the UI thread through Invoke. It exports a JPG for every AVI under the category
    ''' folder, subfolders included, reusing mMGrp for each file, then deletes all of them.
    ''' </summary>
    Private Sub PrSubMakeDspData_Thumbnail(ByVal pintType As Integer)
        'ＡＶＩファイル作成
        Dim i As Integer
        Dim intCnt As Integer
        Dim strAVIFolder As String
        Dim strAVI() As String
        Dim strCurrentName As String
        Dim blnRet As Boolean

        Select Case pintType
            Case eType.Per
                strAVIFolder = Sys.strTempDir & "ApTemp\Al\"
            Case eType.Sw
                strAVIFolder = Sys.strTempDir & "ApTemp\Sw\"
            Case eType.Eve
                strAVIFolder = Sys.strTempDir & "ApTemp\Ev\"
            Case eType.Sp
                strAVIFolder = Sys.strTempDir & "ApTemp\Sp\"
            Case eType.Pa
                strAVIFolder = Sys.strTempDir & "ApTemp\Pa\"
            Case eType.Pe                                               '2014/02/26
                strAVIFolder = Sys.strTempDir & "ApTemp\Pe\"
            Case Else
                strAVIFolder = Sys.strTempDir & "ApTemp\Al\"
        End Select

        ' Dir checks only the top folder for a first match, but GetFiles below also searches
        ' subfolders.
        If Dir(strAVIFolder & "*.avi") <> Nothing Then
            'サムネイル　ＡＶＩファイル　ファイル数
            blnRet = True
            strAVI = System.IO.Directory.GetFiles(strAVIFolder, "*.avi", IO.SearchOption.AllDirectories)

            ' The panel is hidden for the whole batch and shown again only after every file has
            ' been exported and deleted.
            Pnl_View2.Visible = False
            'ＡＶＩファイルをセット
            For i = strAVI.Length - 1 To 0 Step -1
                'メッセージを表示させる
                PicWait.Refresh()

                ' Each file is opened into the same mMGrp without a Destroy between files; Destroy
                ' is called once after the loop.
                With mMGrp '2014/05/24 現在ファイル処理中画面に表示しない
                    .OpenFile(strAVI(i))
                    .SetParentWindow(Pnl_View2, True)
                    .Pause() 'サムネイル表示
                End With

                'サムネイル作成
                strCurrentName = strAVI(i).Substring(0, strAVI(i).Length - 4)
                ' Dropping the ".avi" suffix (4 characters) gives the JPG name, for example x.avi
                ' → x.jpg. Non-short-circuit And makes every export run even after an earlier one
                ' has failed.
                blnRet = PrFncMkJpg_Export(mMGrp, strCurrentName & ".jpg", 1) And blnRet

                ' The status marker moves only while the wait picture is shown. Me.Refresh
                ' repaints it because the UI thread is busy in this loop.
                If PicWait.Visible = True Then
                    With SBLbl_Status
                        If .Text.IndexOf("○") <> -1 Then
                            .Text = "サムネイル作成中 △"
                        ElseIf .Text.IndexOf("△") <> -1 Then
                            .Text = "サムネイル作成中 □"
                        ElseIf .Text.IndexOf("□") <> -1 Then
                            .Text = "サムネイル作成中 ☆"
                        ElseIf .Text.IndexOf("☆") <> -1 Or .Text.IndexOf("○") = -1 Then
                            .Text = "サムネイル作成中 ○"
                        End If
                        Me.Refresh()
                        Threading.Thread.Sleep(1)
                    End With
                End If
            Next i
            'メインのＡＶＩを閉じる
            mMGrp.Destroy()

            'サムネイルＡＶＩファイルを消す
            For i = strAVI.Length - 1 To 0 Step -1
                'サムネイルＡＶＩファイルを消す
                Kill(strAVI(i))
            Next i

            '表示に切り替え
            Pnl_View2.Visible = True

            'ＡＶＩファイルリストを消す
            strAVI = Nothing

            ' blnRet is False when any export in the loop failed.
            If blnRet = False Then
                '再生できない場合
                MessageBox.Show("再生するためのコーディックがありません。", "出力エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the number of .avi files under the category's temp folder, subfolders included. An
    ''' empty folder gives 0.
    ''' </summary>
    Private Function PrFncMakeDspDataGetCount(ByVal pintType As Integer) As Integer
        'ＡＶＩファイル出力件数

        Dim intRet As Integer
        Dim strAVIFolder As String
        Dim intCount As Integer
        Dim pArray() As String

        Select Case pintType
            Case eType.Per
                strAVIFolder = Sys.strTempDir & "ApTemp\Al\"
            Case eType.Sw
                strAVIFolder = Sys.strTempDir & "ApTemp\Sw\"
            Case eType.Eve
                strAVIFolder = Sys.strTempDir & "ApTemp\Ev\"
            Case eType.Sp
                strAVIFolder = Sys.strTempDir & "ApTemp\Sp\"
            Case eType.Pa
                strAVIFolder = Sys.strTempDir & "ApTemp\Pa\"
            Case eType.Pe                                               '2014/02/26
                strAVIFolder = Sys.strTempDir & "ApTemp\Pe\"
            Case Else
                strAVIFolder = Sys.strTempDir & "ApTemp\Al\"
        End Select

        If Dir(strAVIFolder & "*.avi") = Nothing Then
            intRet = 0
        End If

        'サムネイル　ＡＶＩファイル　ファイル数
        pArray = System.IO.Directory.GetFiles(strAVIFolder, "*.avi", IO.SearchOption.AllDirectories)

        ' The count comes from GetFiles alone, so it replaces the 0 set by the Dir test above.
        intRet = pArray.Length

        Return intRet

    End Function

End Class
