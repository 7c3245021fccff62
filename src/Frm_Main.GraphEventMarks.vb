' Paints event markers onto a graph of recorded JpgComm records, and also loads playback data,
' handles burst files and runs a background worker for the main form. During a paint,
' PrSubWrGrpEvData and PrSubWrGrpEvDataIcon compare one record with an earlier one and act on each
' flag that goes from zero to nonzero. For model 4, the checkbox-gated flags go through
' PrSubWrGrpEvData2 or PrSubWrGrpEvDataIcon2. Those two share arrPreCnt and arrPrePt to keep
' markers of one kind at least JpgComm.Length/40 records apart. PrSubSetPlayData reads an AVI
' file, copies a block located by the file's trailer into bytDspData, and passes it and the
' trailer to the graph and sub-data readers. The thread helpers start, stop and release thr01, and
' the other methods read a name from setup bytes, open the config dialog, probe the network, and
' delete or check burst files.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading


Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    '20200403音声処理のため、今の位置に追加。ここから２行
    Private Const DEF_UOF_SDNADR As Integer = &H4200
    ''' <summary>
    ''' Offset of the same name field when mintModel is 4.
    ''' </summary>
    Private Const DEF_UOF_Pr4_SDNADR As Integer = &HA200

#Disable Warning CA2235 ' Mark all non-serializable fields
#Enable Warning CA2235 ' Mark all non-serializable fields


    ''' <summary>
    ''' Draws the checkbox-gated model 4 marker pintEv at x position psngPt, thinning repeats.
    ''' arrPreCnt(pintEv) holds the record index of the last marker drawn for that event, and
    ''' arrPrePt(pintEv) holds its x position. A stored index of 0 counts as "no marker yet", so a
    ''' marker placed at record 0 leaves the slot looking empty and the next call draws again
    ''' unconditionally.
    ''' </summary>
    Private Sub PrSubWrGrpEvData2(ByVal psngPt As Single,
                                  ByVal pintNow As Integer,
                                  ByVal pintEv As Integer,
                                  ByVal e As System.Windows.Forms.PaintEventArgs)

        ' The first marker of this kind is always drawn and becomes the reference for later
        ' spacing checks.
        If arrPreCnt(pintEv) = 0 Then
            PrSubWrLine_Event_ANZEN(pintEv, psngPt, e)
            arrPreCnt(pintEv) = pintNow
            arrPrePt(pintEv) = psngPt
        Else
            ' In every case, an unchanged flag value compared with the last marked record draws
            ' nothing. A changed value draws only if more than Length/40 records have passed.
            ' Example: with 4000 records the limit is 100, so after a marker at 120, record 250
            ' (gap 130) is drawn and stored, but record 200 (gap 80) is skipped. Because "/"
            ' yields a Double, the limit is not truncated: 30 records give 0.75.
            With JpgComm
                Select Case pintEv
                    Case 0
                        If (JpgComm(pintNow).intIMTUKARE = JpgComm(arrPreCnt(pintEv)).intIMTUKARE) Then
                        ElseIf pintNow - arrPreCnt(pintEv) > JpgComm.Length() / 40 Then
                            PrSubWrLine_Event_ANZEN(pintEv, psngPt, e)
                            arrPreCnt(pintEv) = pintNow
                            arrPrePt(pintEv) = psngPt
                        End If
                    Case 1
                        If (JpgComm(pintNow).intIMEYECLOSE = JpgComm(arrPreCnt(pintEv)).intIMEYECLOSE) Then
                        ElseIf pintNow - arrPreCnt(pintEv) > JpgComm.Length() / 40 Then
                            PrSubWrLine_Event_ANZEN(pintEv, psngPt, e)
                            arrPreCnt(pintEv) = pintNow
                            arrPrePt(pintEv) = psngPt
                        End If
                    Case 2
                        If (JpgComm(pintNow).intIMSLEEP = JpgComm(arrPreCnt(pintEv)).intIMSLEEP) Then
                        ElseIf pintNow - arrPreCnt(pintEv) > JpgComm.Length() / 40 Then
                            PrSubWrLine_Event_ANZEN(pintEv, psngPt, e)
                            arrPreCnt(pintEv) = pintNow
                            arrPrePt(pintEv) = psngPt
                        End If
                    Case 3
                        If (JpgComm(pintNow).intIMOPERATE = JpgComm(arrPreCnt(pintEv)).intIMOPERATE) Then
                        ElseIf pintNow - arrPreCnt(pintEv) > JpgComm.Length() / 40 Then
                            PrSubWrLine_Event_ANZEN(pintEv, psngPt, e)
                            arrPreCnt(pintEv) = pintNow
                            arrPrePt(pintEv) = psngPt
                        End If
                    Case 4
                        If (JpgComm(pintNow).intIMOUTSIDE = JpgComm(arrPreCnt(pintEv)).intIMOUTSIDE) Then
                        ElseIf pintNow - arrPreCnt(pintEv) > JpgComm.Length() / 40 Then
                            PrSubWrLine_Event_ANZEN(pintEv, psngPt, e)
                            arrPreCnt(pintEv) = pintNow
                            arrPrePt(pintEv) = psngPt
                        End If
                    Case 5
                        If (JpgComm(pintNow).intIMDRVMONO = JpgComm(arrPreCnt(pintEv)).intIMDRVMONO) Then
                        ElseIf pintNow - arrPreCnt(pintEv) > JpgComm.Length() / 40 Then
                            PrSubWrLine_Event_ANZEN(pintEv, psngPt, e)
                            arrPreCnt(pintEv) = pintNow
                            arrPrePt(pintEv) = psngPt
                        End If
                    Case 6
                        If (JpgComm(pintNow).intIMDRVTELP = JpgComm(arrPreCnt(pintEv)).intIMDRVTELP) Then
                        ElseIf pintNow - arrPreCnt(pintEv) > JpgComm.Length() / 40 Then
                            PrSubWrLine_Event_ANZEN(pintEv, psngPt, e)
                            arrPreCnt(pintEv) = pintNow
                            arrPrePt(pintEv) = psngPt
                        End If
                    Case 7
                        If (JpgComm(pintNow).intIMNOTFACE = JpgComm(arrPreCnt(pintEv)).intIMNOTFACE) Then
                        ElseIf pintNow - arrPreCnt(pintEv) > JpgComm.Length() / 40 Then
                            PrSubWrLine_Event_ANZEN(pintEv, psngPt, e)
                            arrPreCnt(pintEv) = pintNow
                            arrPrePt(pintEv) = psngPt
                        End If
                End Select
            End With
        End If

        ' Walks from this event down to event 0. Each stored marker lying within Length/40 records
        ' of pintNow is drawn again at its saved position. The event just stored has a gap of 0,
        ' so it is itself redrawn once more.
        For ii = pintEv To 0 Step -1
            If arrPreCnt(ii) <> 0 Then
                If pintNow - arrPreCnt(ii) < JpgComm.Length() / 40 Then
                    PrSubWrLine_Event_ANZEN(ii, arrPrePt(ii), e)
                    ' Moves the comparison point to the marker just redrawn, so the next lower
                    ' event is tested against it, chaining nearby markers together. pintNow is
                    ' ByVal, so the caller's value is unchanged.
                    pintNow = arrPreCnt(ii)
                End If
            End If
        Next ii
    End Sub

    ''' <summary>
    ''' Draws every marker that starts at record pintNow, where a flag is nonzero now and was zero
    ''' at pintBefore, or pintNow is 0. "Or" does not short-circuit, so JpgComm(pintBefore) is read
    ''' even when pintNow is 0, and pintBefore must be a valid index then as well.
    ''' </summary>
    Private Sub PrSubWrGrpEvData(ByVal psngPt As Single,
                                 ByVal pintNow As Integer,
                                 ByVal pintBefore As Integer,
                                 ByVal e As System.Windows.Forms.PaintEventArgs)

        With JpgComm(pintNow)                                           'データ取得処理

            ' Model 4 only: flags 0 to 7 are drawn only while their arrNowCkbFlg entry is set, and
            ' they pass through the spacing logic of PrSubWrGrpEvData2.
            If mintModel = 4 Then
                If arrNowCkbFlg(0) Then         'とりあえずの実装チェックボックス対応
                    If .intIMTUKARE <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMTUKARE = 0) Then
                        PrSubWrGrpEvData2(psngPt, pintNow, 0, e)
                    End If
                End If
                If arrNowCkbFlg(1) Then         'とりあえずの実装チェックボックス対応
                    If .intIMEYECLOSE <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMEYECLOSE = 0) Then
                        PrSubWrGrpEvData2(psngPt, pintNow, 1, e)
                    End If
                End If
                If arrNowCkbFlg(2) Then         'とりあえずの実装チェックボックス対応
                    If .intIMSLEEP <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMSLEEP = 0) Then
                        PrSubWrGrpEvData2(psngPt, pintNow, 2, e)
                    End If
                End If
                If arrNowCkbFlg(3) Then         'とりあえずの実装チェックボックス対応
                    If .intIMOPERATE <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMOPERATE = 0) Then
                        PrSubWrGrpEvData2(psngPt, pintNow, 3, e)
                    End If
                End If
                If arrNowCkbFlg(4) Then         'とりあえずの実装チェックボックス対応
                    If .intIMOUTSIDE <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMOUTSIDE = 0) Then
                        PrSubWrGrpEvData2(psngPt, pintNow, 4, e)
                    End If
                End If
                If arrNowCkbFlg(5) Then         'とりあえずの実装チェックボックス対応
                    If .intIMDRVMONO <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMDRVMONO = 0) Then
                        PrSubWrGrpEvData2(psngPt, pintNow, 5, e)
                    End If
                End If
                If arrNowCkbFlg(6) Then         'とりあえずの実装チェックボックス対応
                    If .intIMDRVTELP <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMDRVTELP = 0) Then
                        PrSubWrGrpEvData2(psngPt, pintNow, 6, e)
                    End If
                End If
                If arrNowCkbFlg(7) Then         'とりあえずの実装チェックボックス対応
                    If .intIMNOTFACE <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMNOTFACE = 0) Then
                        PrSubWrGrpEvData2(psngPt, pintNow, 7, e)
                    End If
                End If
                ' These three model 4 flags ignore the checkboxes and spacing and go straight to
                ' PrSubWrLine_Event_ANZEN as indices 9, 10 and 11. Index 8 is not drawn on this
                ' path.
                If .intIMFMUPSTAT <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMFMUPSTAT = 0) Then
                    PrSubWrLine_Event_ANZEN(9, psngPt, e)
                End If
                If .intIMFMUPCOMP <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMFMUPCOMP = 0) Then
                    PrSubWrLine_Event_ANZEN(10, psngPt, e)
                End If
                If .intIMRESERVE <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMRESERVE = 0) Then
                    PrSubWrLine_Event_ANZEN(11, psngPt, e)
                End If
            End If

            ' Flags for all models use PrSubWrLine_Event with indices 0 to 7, without any spacing
            ' check.
            If .intSfEvCnt <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intSfEvCnt = 0) Then
                PrSubWrLine_Event(0, psngPt, e)
            End If
            If .intShckCnt <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intShckCnt = 0) Then
                If Sys.intEventState = 7 Then ' "最初にぶつかった"チェックONなら
                    ' With event state 7, the shock marker is drawn only when the record two ahead
                    ' exists and carries the same shock count.
                    If pintNow + 2 < JpgComm.Length AndAlso JpgComm(pintNow + 2).intShckCnt = .intShckCnt Then PrSubWrLine_Event(1, psngPt, e)
                Else
                    PrSubWrLine_Event(1, psngPt, e)
                End If
            End If
            If .intSwEvCnt <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intSwEvCnt = 0) Then
                PrSubWrLine_Event(2, psngPt, e)
            End If
            If .intSmEvCnt <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intSmEvCnt = 0) Then
                PrSubWrLine_Event(3, psngPt, e)
            End If
            If .intSpEvCnt <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intSpEvCnt = 0) Then
                PrSubWrLine_Event(4, psngPt, e)
            End If
            If .intTmEvCnt <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intTmEvCnt = 0) Then
                PrSubWrLine_Event(5, psngPt, e)
            End If
            If .intSuEvCnt <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intSuEvCnt = 0) Then
                PrSubWrLine_Event(6, psngPt, e)
            End If
            If .intSdEvCnt <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intSdEvCnt = 0) Then
                PrSubWrLine_Event(7, psngPt, e)
            End If
            ' Index 8 of PrSubWrLine_Event is drawn only for model 4.
            If mintModel = 4 Then       '4用
                If .intExEvCnt <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intExEvCnt = 0) Then
                    PrSubWrLine_Event(8, psngPt, e)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Icon counterpart of the model 4 checkbox section of PrSubWrGrpEvData, using the same
    ''' rising-edge test and the same pintBefore rule. For other models, and for the non-gated
    ''' flags, it draws nothing.
    ''' </summary>
    Private Sub PrSubWrGrpEvDataIcon(ByVal psngPt As Single, ByVal pintNow As Integer, ByVal pintBefore As Integer, ByVal e As System.Windows.Forms.PaintEventArgs)

        With JpgComm(pintNow)                                           'データ取得処理

            If mintModel = 4 Then
                If arrNowCkbFlg(0) Then         'とりあえずの実装チェックボックス対応
                    If .intIMTUKARE <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMTUKARE = 0) Then
                        PrSubWrGrpEvDataIcon2(psngPt, pintNow, 0, e)
                    End If
                End If
                If arrNowCkbFlg(1) Then         'とりあえずの実装チェックボックス対応
                    If .intIMEYECLOSE <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMEYECLOSE = 0) Then
                        PrSubWrGrpEvDataIcon2(psngPt, pintNow, 1, e)
                    End If
                End If
                If arrNowCkbFlg(2) Then         'とりあえずの実装チェックボックス対応
                    If .intIMSLEEP <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMSLEEP = 0) Then
                        PrSubWrGrpEvDataIcon2(psngPt, pintNow, 2, e)
                    End If
                End If
                If arrNowCkbFlg(3) Then         'とりあえずの実装チェックボックス対応
                    If .intIMOPERATE <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMOPERATE = 0) Then
                        PrSubWrGrpEvDataIcon2(psngPt, pintNow, 3, e)
                    End If
                End If
                If arrNowCkbFlg(4) Then         'とりあえずの実装チェックボックス対応
                    If .intIMOUTSIDE <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMOUTSIDE = 0) Then
                        PrSubWrGrpEvDataIcon2(psngPt, pintNow, 4, e)
                    End If
                End If
                If arrNowCkbFlg(5) Then         'とりあえずの実装チェックボックス対応
                    If .intIMDRVMONO <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMDRVMONO = 0) Then
                        PrSubWrGrpEvDataIcon2(psngPt, pintNow, 5, e)
                    End If
                End If
                If arrNowCkbFlg(6) Then         'とりあえずの実装チェックボックス対応
                    If .intIMDRVTELP <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMDRVTELP = 0) Then
                        PrSubWrGrpEvDataIcon2(psngPt, pintNow, 6, e)
                    End If
                End If
                If arrNowCkbFlg(7) Then         'とりあえずの実装チェックボックス対応
                    If .intIMNOTFACE <> 0 AndAlso (pintNow = 0 Or JpgComm(pintBefore).intIMNOTFACE = 0) Then
                        PrSubWrGrpEvDataIcon2(psngPt, pintNow, 7, e)
                    End If
                End If
            End If

        End With
    End Sub

    ''' <summary>
    ''' Same thinning and redraw rules as PrSubWrGrpEvData2, but drawn with
    ''' PrSubWrLine_Event_ANZEN_Icon. It uses the same arrPreCnt and arrPrePt arrays, so markers
    ''' stored by one method set the spacing reference for the other.
    ''' </summary>
    Private Sub PrSubWrGrpEvDataIcon2(ByVal psngPt As Single, ByVal pintNow As Integer, ByVal pintEv As Integer, ByVal e As System.Windows.Forms.PaintEventArgs)

        If arrPreCnt(pintEv) = 0 Then
            PrSubWrLine_Event_ANZEN_Icon(pintEv, psngPt, e)
            arrPreCnt(pintEv) = pintNow
            arrPrePt(pintEv) = psngPt
        Else
            With JpgComm
                Select Case pintEv
                    Case 0
                        If JpgComm(pintNow).intIMTUKARE = JpgComm(arrPreCnt(pintEv)).intIMTUKARE Then
                        ElseIf (pintNow - arrPreCnt(pintEv)) > JpgComm.Length() / 40 Then
                            PrSubWrLine_Event_ANZEN_Icon(pintEv, psngPt, e)
                            arrPreCnt(pintEv) = pintNow
                            arrPrePt(pintEv) = psngPt
                        End If
                    Case 1
                        If JpgComm(pintNow).intIMEYECLOSE = JpgComm(arrPreCnt(pintEv)).intIMEYECLOSE Then
                        ElseIf (pintNow - arrPreCnt(pintEv)) > JpgComm.Length() / 40 Then
                            PrSubWrLine_Event_ANZEN_Icon(pintEv, psngPt, e)
                            arrPreCnt(pintEv) = pintNow
                            arrPrePt(pintEv) = psngPt
                        End If
                    Case 2
                        If JpgComm(pintNow).intIMSLEEP = JpgComm(arrPreCnt(pintEv)).intIMSLEEP Then
                        ElseIf (pintNow - arrPreCnt(pintEv)) > JpgComm.Length() / 40 Then
                            PrSubWrLine_Event_ANZEN_Icon(pintEv, psngPt, e)
                            arrPreCnt(pintEv) = pintNow
                            arrPrePt(pintEv) = psngPt
                        End If
                    Case 3
                        If JpgComm(pintNow).intIMOPERATE = JpgComm(arrPreCnt(pintEv)).intIMOPERATE Then
                        ElseIf (pintNow - arrPreCnt(pintEv)) > JpgComm.Length() / 40 Then
                            PrSubWrLine_Event_ANZEN_Icon(pintEv, psngPt, e)
                            arrPreCnt(pintEv) = pintNow
                            arrPrePt(pintEv) = psngPt
                        End If
                    Case 4
                        If JpgComm(pintNow).intIMOUTSIDE = JpgComm(arrPreCnt(pintEv)).intIMOUTSIDE Then
                        ElseIf (pintNow - arrPreCnt(pintEv)) > JpgComm.Length() / 40 Then
                            PrSubWrLine_Event_ANZEN_Icon(pintEv, psngPt, e)
                            arrPreCnt(pintEv) = pintNow
                            arrPrePt(pintEv) = psngPt
                        End If
                    Case 5
                        If JpgComm(pintNow).intIMDRVMONO = JpgComm(arrPreCnt(pintEv)).intIMDRVMONO Then
                        ElseIf (pintNow - arrPreCnt(pintEv)) > JpgComm.Length() / 40 Then
                            PrSubWrLine_Event_ANZEN_Icon(pintEv, psngPt, e)
                            arrPreCnt(pintEv) = pintNow
                            arrPrePt(pintEv) = psngPt
                        End If
                    Case 6
                        If JpgComm(pintNow).intIMDRVTELP = JpgComm(arrPreCnt(pintEv)).intIMDRVTELP Then
                        ElseIf (pintNow - arrPreCnt(pintEv)) > JpgComm.Length() / 40 Then
                            PrSubWrLine_Event_ANZEN_Icon(pintEv, psngPt, e)
                            arrPreCnt(pintEv) = pintNow
                            arrPrePt(pintEv) = psngPt
                        End If
                    Case 7
                        If JpgComm(pintNow).intIMNOTFACE = JpgComm(arrPreCnt(pintEv)).intIMNOTFACE Then
                        ElseIf (pintNow - arrPreCnt(pintEv)) > JpgComm.Length() / 40 Then
                            PrSubWrLine_Event_ANZEN_Icon(pintEv, psngPt, e)
                            arrPreCnt(pintEv) = pintNow
                            arrPrePt(pintEv) = psngPt
                        End If
                End Select
            End With
        End If

        ' Redraws nearby lower-numbered icons in the same chained way as the loop in
        ' PrSubWrGrpEvData2.
        For ii = pintEv To 0 Step -1
            If arrPreCnt(ii) <> 0 Then
                If pintNow - arrPreCnt(ii) < JpgComm.Length() / 40 Then
                    PrSubWrLine_Event_ANZEN_Icon(ii, arrPrePt(ii), e)
                    pintNow = arrPreCnt(ii)
                End If
            End If
        Next ii
    End Sub

    ''' <summary>
    ''' Returns the name text stored in the setup buffer. The text is decoded as UTF-16LE, and CR,
    ''' LF, NUL and code 63 characters are stripped and the result trimmed when any NUL is present.
    ''' </summary>
    Private Function PrSubGetSetup_SdName(pbytSetUp() As Byte) As String

        '２次元タグを取得
        '   == 2D
        Dim bytSdName(500) As Byte

        If mintModel = 4 Then
            ' Copies 500 bytes starting at the model's offset. For example, model 4 reads bytes
            ' &HA200 to &HA200+499. The target has 501 elements, so its last byte stays 0.
            ' BlockCopy throws if pbytSetUp is shorter than offset + 500.
            Buffer.BlockCopy(pbytSetUp, DEF_UOF_Pr4_SDNADR, bytSdName, 0, 500)
        Else
            Buffer.BlockCopy(pbytSetUp, DEF_UOF_SDNADR, bytSdName, 0, 500)
        End If

        ' 501 bytes decode to 250 UTF-16 characters plus one extra character for the odd trailing
        ' byte.
        Dim strWork As String = System.Text.Encoding.Unicode.GetString(bytSdName)

        Dim strVal As String
        ' The raw decoded string is the result when it contains no NUL, apart from the final Trim.
        PrSubGetSetup_SdName = strWork

        ' Comparing a string with Nothing in VB treats Nothing as "", so this is a non-empty test.
        If strWork <> Nothing Then
            ' The field is NUL padded: CR, LF, NUL and '?' (code 63, also the odd 501st byte)
            ' are dropped, so the name is left without its padding.
            If strWork.IndexOf(vbNullChar) >= 0 Then
                ' The result is rebuilt character by character from the kept characters. If none
                ' are kept it stays Nothing, and Trim then returns "".
                PrSubGetSetup_SdName = Nothing
                For ii = 0 To strWork.Length - 1
                    strVal = strWork.Substring(ii, 1)
                    If Not (strVal = vbCr Or strVal = vbLf) Then
                        If Not (Asc(strVal) = 63 Or Asc(strVal) = 0) Then
                            PrSubGetSetup_SdName = PrSubGetSetup_SdName & strVal
                        End If
                    End If
                Next
            End If
        End If

        bytSdName = Nothing
        PrSubGetSetup_SdName = Trim(PrSubGetSetup_SdName)

    End Function

    '二度目の再生を押した時にSubjectをセットする
    Private Sub PrSubSetPlayData(ByVal pSys As SystemData,
                                 ByVal pstrFileNo As String,
                                 ByVal pblnGmap As Boolean)


        ' Loads the graph and sub-data for file number pstrFileNo of the selected title, and
        ' optionally rebuilds the map page.
        Dim strAviPath As String
        Dim bytAviData() As Byte

        With pSys.MkAvi

            'Jpegの基本情報を読み込む
            If Sys.strAllTitle(.intArrayNo).Length >= 14 Then
                ' The base path uses at most the first 14 characters of the title, the same naming
                ' PrSubBurstFileDelete uses.
                strAviPath = .strSavePath & Sys.strAllTitle(.intArrayNo).Substring(0, 14)
            Else
                strAviPath = .strSavePath & Sys.strAllTitle(.intArrayNo)
            End If

            ' Without a personal directory the file is <base>_0_<fileNo>.avi. Otherwise the full
            ' path stored in StructAviPlayInfo is used, and CInt throws if pstrFileNo is not
            ' numeric.
            If Sys.strPersonalDir = Nothing Then
                bytAviData = File.ReadAllBytes(strAviPath & "_" & 0 & "_" & pstrFileNo & ".avi")
            Else
                bytAviData = File.ReadAllBytes(StructAviPlayInfo(.intArrayNo, CInt(pstrFileNo)).strFullPath_1st)
            End If
            ' Both Int32 values come from the last &H200 bytes of the file, at +&H18 and +&H1C.
            ' For a file of length &H10000 they are read at &HFE18 and &HFE1C, and
            ' PuSubReadSubData2 gets &HFE20. A file shorter than &H200 makes the index negative
            ' and BitConverter throws.
            Dim intStartAdr As Integer = BitConverter.ToInt32(bytAviData, bytAviData.Length - &H200 + &H18)
            Dim intDspLen As Integer = BitConverter.ToInt32(bytAviData, bytAviData.Length - &H200 + &H1C)

            ' Rejects a negative start, a length below 8, or a block running past the end of the
            ' file. CLng keeps the sum from overflowing Integer.
            If intStartAdr < 0 OrElse intDspLen < 8 OrElse CLng(intStartAdr) + CLng(intDspLen) > bytAviData.Length Then
                Throw New InvalidDataException("AVI data range is out of file bounds.")
            End If

            ' The first 8 bytes of the block are skipped. For example, start &H100 and length &H40
            ' copy 56 bytes from &H108 into the form-level bytDspData.
            ReDim bytDspData(intDspLen - 8 - 1)
            System.Buffer.BlockCopy(bytAviData, intStartAdr + 8, bytDspData, 0, intDspLen - 8)
            PuFncSetGrphData(bytDspData)

            'Jpegを基に3軸加速度データを読み込む
            PuSubReadSubData2(bytAviData, bytAviData.Length - &H200 + &H20)
            bytAviData = Nothing

        End With

        bytAviData = Nothing

        ' The map is rebuilt only when requested. The Edge path runs PrFncMkGmapHtml_Ctrl2 through
        ' Invoke, which executes it on the form's UI thread and waits for it to finish.
        If pblnGmap = True Then
            If EdgeBrowser = True Then
                Dim OpenSub As New Del(AddressOf PrFncMkGmapHtml_Ctrl2)
                Invoke(OpenSub)
            Else
                ' On the other path, a False result from building the page falls back to
                ' navigating to the fixed isfv_op2.html in the temp directory.
                If PrFncMkGmapHtml_Ctrl() = False Then
                    PrSubBrowserNavigate(Sys.strTempDir & "ApTemp\isfv_op2.html", False)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the PC config dialog only for the SBLbl_DataSave item, and only while the SD card
    ''' label is non-empty and the status label reads exactly 一時停止中.
    ''' </summary>
    Private Sub StatusStrip_View_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles StatusStrip_View.ItemClicked
        If e.ClickedItem.Name = "SBLbl_DataSave" Then
            If LblSDCard.Text <> Nothing AndAlso SBLbl_Status.Text = "一時停止中" Then
                FrmConfig_PC.intLoadStatus = 0
                FrmConfig_PC.intPlayStatus = 0
                ' Passes the index of the last checked radio button as the play status, or 0 when
                ' none is checked.
                For ii = 0 To RadioButs.Length - 1 Step 1
                    If RadioButs(ii).Checked Then
                        FrmConfig_PC.intPlayStatus = ii
                    End If
                Next
                ' The dialog is modal, so Dispose runs only after the user closes it.
                FrmConfig_PC.ShowDialog()
                FrmConfig_PC.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the whole file decoded as UTF-16LE. A missing file makes ReadAllBytes throw, and
    ''' Encoding.Unicode.GetString keeps any leading byte-order mark as a character.
    ''' </summary>
    Private Function PrFncGetSavePath(pstrPath As String) As String

        PrFncGetSavePath = Nothing
        Dim bytMkText() As Byte = File.ReadAllBytes(pstrPath)
        PrFncGetSavePath = Encoding.Unicode.GetString(bytMkText)

    End Function

    ''' <summary>
    ''' インターネット接続確認
    ''' </summary>
    ''' <returns></returns>
    Shared Function IsInternetConnected() As Boolean

        ' ResultValue defaults to False, so every failure path below returns False without setting
        ' it.
        Dim ResultValue As Boolean
        Dim SiteUrlString As String = "http://www.google.com/"
        Dim HttpWebReq As HttpWebRequest
        Dim HttpWebRes As HttpWebResponse = Nothing

        ' With no network interface up, no request is sent at all.
        If System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable = False Then
            ResultValue = False
        Else
            Try
                ' A HEAD request fetches only headers. GetResponse throws a WebException for error
                ' statuses and unreachable hosts, and the empty Catch turns that into False.
                HttpWebReq = CType(WebRequest.Create(SiteUrlString), HttpWebRequest)
                HttpWebReq.Method = "HEAD"
                HttpWebRes = CType(HttpWebReq.GetResponse, HttpWebResponse)
                System.Console.WriteLine(CType(HttpWebRes.StatusCode, Integer))
                ResultValue = True
            Catch ex As Exception
            Finally
                ' Closing the response in Finally releases the connection whether or not an
                ' exception occurred.
                If HttpWebRes IsNot Nothing Then HttpWebRes.Close()
            End Try
        End If
        Return ResultValue

    End Function

    ''' <summary>
    ''' Deletes the files for burst number pNo, each only if it exists: the camera 0 AVI and KML,
    ''' and the camera 1 AVI when the title's camera mode is nonzero.
    ''' </summary>
    Private Sub PrSubBurstFileDelete(pNo As Integer)
        Dim strPath As String
        ' Math.Min keeps Substring valid for titles shorter than 14 characters, matching the
        ' naming in PrSubSetPlayData.
        strPath = Sys.MkAvi.strSavePath & Sys.strAllTitle(Sys.MkAvi.intArrayNo).Substring(0, Math.Min(14, Sys.strAllTitle(Sys.MkAvi.intArrayNo).Length))
        If PuFncFileExist(strPath & "_0_" & pNo.ToString & ".avi") Then
            PuSubDlFile(strPath & "_0_" & pNo.ToString & ".avi")
        End If
        If PuFncFileExist(strPath & "_0_" & pNo.ToString & ".kml") Then
            PuSubDlFile(strPath & "_0_" & pNo.ToString & ".kml")
        End If
        If Sys.intCameraMode(Sys.MkAvi.intArrayNo) <> 0 Then
            If PuFncFileExist(strPath & "_1_" & pNo.ToString & ".avi") Then
                PuSubDlFile(strPath & "_1_" & pNo.ToString & ".avi")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when every entry of Sys.intMkCompTrack in a window around the current file
    ''' number is nonzero and no entry outside it equals 1. Outside the window, values other than 0
    ''' and 1 are allowed. An empty array runs no iterations and returns True.
    ''' </summary>
    Private Function PrFncBurstMkFileComp() As Boolean

        PrFncBurstMkFileComp = False
        Dim intStart As Integer
        ' The window runs from file number minus 5 to plus 4, clipped to the array bounds. For
        ' example, "3" with 20 entries gives 0..7, and "18" gives 13..19. CInt throws if
        ' mstrFileName is not numeric.
        If CInt(mstrFileName) - 5 < 0 Then
            intStart = 0
        Else
            intStart = CInt(mstrFileName) - 5
        End If
        Dim intEnd As Integer
        If CInt(mstrFileName) + 4 > Sys.intMkCompTrack.GetLength(0) - 1 Then
            intEnd = Sys.intMkCompTrack.GetLength(0) - 1
        Else
            intEnd = CInt(mstrFileName) + 4
        End If

        ' Any failing entry returns False at once, so later entries are not checked.
        For i = 0 To Sys.intMkCompTrack.GetLength(0) - 1
            If i >= intStart And i <= intEnd Then
                If Sys.intMkCompTrack(i) <> 0 Then
                Else
                    Return False
                End If
            Else
                If Sys.intMkCompTrack(i) = 1 Then
                    Return False
                End If
            End If
        Next i

        Return True

    End Function

    ''' <summary>
    ''' Writes the NowLoading resource bytes to the given directory and file name, overwriting any
    ''' existing file.
    ''' </summary>
    Private Sub PrSubMakeResourceData(ByVal pstrTargetDir As String, ByVal pstrFileName As String)

        Dim bytTarget() As Byte = My.Resources.NowLoading
        File.WriteAllBytes(Path.Combine(pstrTargetDir, pstrFileName), bytTarget)

    End Sub

    ''' <summary>
    ''' Starts a new worker running PrSubMakeDspData_Thread only if none exists or the previous one
    ''' has finished. A running worker is left alone.
    ''' </summary>
    Private Sub PrSubThreadStart()
        If thr01 Is Nothing Then
            ' intThr01Suspend is reset to 0 before Start, so the new thread begins with the flag
            ' cleared.
            PrSubSetThreadSuspend(0)
            thr01 = New Thread(AddressOf PrSubMakeDspData_Thread)
            thr01.Start()
        Else
            If thr01.IsAlive = False Then
                PrSubSetThreadSuspend(0)
                thr01 = New Thread(AddressOf PrSubMakeDspData_Thread)
                thr01.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Requires thr01 to have been created, since a Nothing value throws here. Join blocks until
    ''' the aborted thread has ended. Unlike PrSubThreadClose, the reference is kept.
    ''' </summary>
    Private Sub PrSubThreadAbort()
        If thr01.IsAlive Then
            thr01.Abort()
            thr01.Join()
        End If
    End Sub

    ''' <summary>
    ''' Only stores the value. PrSubThreadStart uses this to clear the flag before each new worker.
    ''' </summary>
    Private Sub PrSubSetThreadSuspend(ByVal pintState As Integer)
        intThr01Suspend = pintState
    End Sub

    ''' <summary>
    ''' Tolerates a missing thread. It aborts and waits for a live worker, then drops the reference.
    ''' </summary>
    Private Sub PrSubThreadClose()
        If thr01 IsNot Nothing Then
            If thr01.IsAlive Then
                thr01.Abort()
                thr01.Join()
            End If
            ' With thr01 set to Nothing, the next PrSubThreadStart takes its first branch and
            ' creates a fresh thread.
            thr01 = Nothing
        End If
    End Sub

End Class
