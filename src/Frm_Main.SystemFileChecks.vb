' Validates the paired control files in Sys.strRootDir before playback and writes setup data back,
' alongside the form's video-swap, zoom and sort-label handlers. System.sys/System_b.sys and
' Setup.dat/Setup_b.dat are each checked section by section with PrFncAddSum checksums, DEF_ENDER
' markers and matching count fields. The valid copy with the larger returned count is then reread
' and used, and a tie goes to the first name. mintModel = 4 moves every check to a second set of
' offsets. A key is passed by reference through the system, setup and .dat checks, and each either
' takes it from the file or requires it to match. Results are also left in shared fields such as
' intSystemFileNo, intAllDataZero, intAllDataClear, blnDataDamage, SetUp_PW and members of Sys.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TextBox
Imports PRO4View.mdlAvi
Imports System.Text
Imports System.Linq
Imports System.Threading
Imports System.IO
Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form


    '---------------------------------------------------------------------------------------------
    '　機能：System.sysファイルのチェックサムのチェック
    '　引数：
    '         pID             I   Int32  ID
    '　戻値：True=OK,False=NG
    '---------------------------------------------------------------------------------------------
    Private Function PrFncIniChkSystem(ByVal pID As Integer, ByRef pKey As UInteger) As Boolean
        Dim bytData() As Byte = Nothing
        ' The result starts False and both shared fields start at 0, so leaving before the end
        ' returns False with intAllDataZero and intSystemFileNo both at 0.
        PrFncIniChkSystem = False
        intAllDataZero = 0
        intSystemFileNo = 0
        '==============================================================================================================
        '    「system.sys」と「system_b.sys」の両方とも書き込み中の場合
        '    も可能性がありますが初期処理での再生ですのでないと思われます。
        '==============================================================================================================
        Dim lngy As Long = PrFncChkSystemFile("System.sys")
        Dim lngz As Long = PrFncChkSystemFile("System_b.sys")
        ' PrFncChkSystemFile returns -1 for a missing or rejected file, -2 for a file marked
        ' damaged whose later checks failed, or else the write count. Only -1 counts as absent, so
        ' a -2 copy can still be chosen, but it loses to any valid copy because counts are never
        ' negative. Equal counts pick System.sys: 7 and 7 give intSystemFileNo 0, and -2 and 5
        ' give 1.
        If lngy <> -1 Then
            If lngz <> -1 Then
                '２つともあった場合３２バイト名称辺りに書き込まれた回数が入ってる
                If lngy >= lngz Then
                    intSystemFileNo = 0
                Else
                    intSystemFileNo = 1
                End If
            Else
                intSystemFileNo = 0
            End If
        ElseIf lngz <> -1 Then
            intSystemFileNo = 1
        Else
            ' Neither copy passed, so the function returns False without reading any file.
            Exit Function
        End If

        '==============================================================================================================
        '    情報を読み込んで必要な情報に移す（システムファイル）
        '==============================================================================================================
        Dim strFileName As String
        If intSystemFileNo = 0 Then
            strFileName = "System.sys"
        Else
            strFileName = "System_b.sys"
        End If

        ' The chosen copy is read again in full. An I/O exception here is not caught and reaches
        ' the caller.
        bytData = System.IO.File.ReadAllBytes(Sys.strRootDir & strFileName)
        ' For model 4 the card counts as empty only when both 16-bit fields at offset 26 are zero,
        ' in two blocks 16384 bytes apart starting at intRecInfoGenSize. The key comes from offset
        ' 32 whether or not data is present.
        If mintModel = 4 Then 'Pr5 ADD 2023/11/27
            '再生データなし？
            '部分、全てが無い場合
            If System.BitConverter.ToInt16(bytData, intRecInfoGenSize + 26) = 0 And System.BitConverter.ToInt16(bytData, intRecInfoGenSize + 16384 + 26) = 0 Then
                MessageBox.Show("再生するデータがありません。", "SDカード確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                '2022.08.09
                intAllDataZero = 1
                Sys.intAllDataZero = intAllDataZero
                ' An empty card still returns True, with intAllDataZero = 1 also copied to
                ' Sys.intAllDataZero.
                PrFncIniChkSystem = True
                pKey = BitConverter.ToUInt32(bytData, 32)
                Exit Function
            Else            'Data所有
                pKey = BitConverter.ToUInt32(bytData, 32)
            End If
        Else
            '再生データなし？
            If System.BitConverter.ToInt16(bytData, 22) = 0 Then
                ' The empty case needs the 16-bit field at 22 to be zero and the whole-file
                ' checksum over bytes 0 to 106491 to match. If the field is zero but the checksum
                ' differs, pKey is left unchanged and execution falls through to the code below,
                ' which still returns True.
                If PrFncAddSum(bytData, 0, 106492) = System.BitConverter.ToUInt32(bytData, 106492) Then
                    MessageBox.Show("再生するデータがありません。", "SDカード確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    '2022.08.09
                    intAllDataZero = 1
                    Sys.intAllDataZero = intAllDataZero
                    PrFncIniChkSystem = True
                    pKey = BitConverter.ToUInt32(bytData, 36)
                    Exit Function
                End If
            Else            'Data所有
                ' With data present the key is read from offset 36, four bytes later than in the
                ' model-4 layout.
                pKey = BitConverter.ToUInt32(bytData, 36)
            End If
        End If

        Dim jj As Integer
        If mintModel = 4 Then 'Pr5 ADD 2023/11/27
            ' pID 6 reads the second block, 16384 bytes after the first, and any other pID reads
            ' the first. In either block a zero 32-bit word at +16 selects the 16-bit value at +8,
            ' and any other word selects the one at +6.
            If pID = 6 Then '再生情報更新
                If System.BitConverter.ToUInt32(bytData, intRecInfoGenSize + 16384 + 16) = 0 Then 'DEF_UOF_R_EVENT_UPDATE
                    jj = System.BitConverter.ToInt16(bytData, intRecInfoGenSize + 16384 + 8)
                Else
                    jj = System.BitConverter.ToInt16(bytData, intRecInfoGenSize + 16384 + 6)
                End If
            Else
                If System.BitConverter.ToUInt32(bytData, intRecInfoGenSize + 16) = 0 Then 'DEF_UOF_R_EVENT_UPDATE
                    jj = System.BitConverter.ToInt16(bytData, intRecInfoGenSize + 8)
                Else
                    jj = System.BitConverter.ToInt16(bytData, intRecInfoGenSize + 6)
                End If

            End If
        Else
            ' Older layout: the same choice uses the word at 12 and the 16-bit values at 6 or 4.
            If System.BitConverter.ToUInt32(bytData, 12) = 0 Then 'DEF_UOF_R_EVENT_UPDATE
                jj = System.BitConverter.ToInt16(bytData, 6)
            Else
                jj = System.BitConverter.ToInt16(bytData, 4)
            End If
        End If
        PrFncIniChkSystem = True
        bytData = Nothing
        bytData = Nothing
    End Function

    Private Function PrFncChkSystemFile(ByVal pFileName As String) As Long
        Dim uintWrCnt As UInteger
        Dim strFileName As String
        Dim bytData() As Byte = Nothing
        Dim intLogAdr As Integer

        ' Long is used so that any UInteger write count, up to 4294967295, stays non-negative and
        ' cannot be confused with the -1 and -2 results.
        PrFncChkSystemFile = -1
        ' blnDataDamage is shared and reset on each call, so after both copies are checked it
        ' reflects only the last file examined.
        blnDataDamage = False

        strFileName = Sys.strRootDir & pFileName
        'ファイルがあるかを確認する
        If PuFncFileExist(strFileName) Then

            bytData = System.IO.File.ReadAllBytes(Sys.strRootDir & pFileName)

            ' The header word passes when bit 7 is set or the word is zero. Otherwise bit 4 marks
            ' damage: the result becomes -2 and checking continues, and a later full pass
            ' overwrites it with the count. Without bit 4 the file is rejected with -1.
            If ((System.BitConverter.ToUInt32(bytData, 0) And DEF_BIT7) <> DEF_BIT7) And (System.BitConverter.ToUInt32(bytData, 0) <> 0) Then
                If (System.BitConverter.ToUInt32(bytData, 0) And DEF_BIT4) = DEF_BIT4 Then
                    'データのＨＤが壊れた
                    blnDataDamage = True
                    PrFncChkSystemFile = -2
                Else
                    'System内容が無効
                    Exit Function
                End If
            End If

            '書き込み確定回数
            If mintModel = 4 Then 'Pr5 ADD 2023/11/27
                ' The write count is read before the checksum test because every section must
                ' carry the same count.
                intLogAdr = intRecInfoGenWrCntAdr
            Else
                intLogAdr = 106484
            End If

            uintWrCnt = System.BitConverter.ToUInt32(bytData, intLogAdr)

            If mintModel = 4 Then 'Pr5 ADD 2023/11/27
                intLogAdr = intRecInfoGenChkSumAdr
            Else
                intLogAdr = 106492
            End If
            'チェックサム
            If PrFncAddSum(bytData, 0, intLogAdr) = System.BitConverter.ToUInt32(bytData, intLogAdr) Then
                ' Model 4 checks six sections through PrFncChkSystemFileData, with OrElse stopping
                ' at the first failure. The sections span 16384, 16384, 3584, 31744, 31744 and
                ' 2048 bytes from their start fields.
                If mintModel = 4 Then 'Pr5 ADD 2023/11/27
                    '各部

                    If PrFncChkSystemFileData(intRecInfoAllStart, intRecInfoAllStart + 16384, bytData, uintWrCnt) = False OrElse _
                       PrFncChkSystemFileData(intRecInfoParkStart, intRecInfoParkStart + 16384, bytData, uintWrCnt) = False OrElse _
                       PrFncChkSystemFileData(intSwEvInfoStart, intSwEvInfoStart + 3584, bytData, uintWrCnt) = False OrElse _
                       PrFncChkSystemFileData(intShockEvInfoAllStart, intShockEvInfoAllStart + 31744, bytData, uintWrCnt) = False OrElse _
                       PrFncChkSystemFileData(intShockEvInfoParkStart, intShockEvInfoParkStart + 31744, bytData, uintWrCnt) = False Then
                        Exit Function
                    End If
                    If PrFncChkSystemFileData(intSpdOverEvInfoStart, intSpdOverEvInfoStart + 2048, bytData, uintWrCnt) = False Then
                        Exit Function
                    End If
                Else
                    '各部
                    If ((System.BitConverter.ToUInt32(bytData, 106496) And DEF_BIT7) <> DEF_BIT7) AndAlso (System.BitConverter.ToUInt32(bytData, 106496) <> 0) OrElse
                        uintWrCnt <> System.BitConverter.ToUInt32(bytData, 110068) OrElse
                        PrFncAddSum(bytData, 106496, 110076) <> System.BitConverter.ToUInt32(bytData, 110076) Then
                        Exit Function
                    End If

                    ' Same layout as PrFncChkSystemFileData with end 141312: count at end-12 =
                    ' 141300, DEF_ENDER at end-8 = 141304, checksum at end-4 = 141308.
                    If ((System.BitConverter.ToUInt32(bytData, 110080) And DEF_BIT7) <> DEF_BIT7) AndAlso (System.BitConverter.ToUInt32(bytData, 110080) <> 0) OrElse
                        uintWrCnt <> System.BitConverter.ToUInt32(bytData, 141300) OrElse
                        DEF_ENDER <> System.BitConverter.ToUInt32(bytData, 141304) OrElse
                        PrFncAddSum(bytData, 110080, 141308) <> System.BitConverter.ToUInt32(bytData, 141308) Then
                        Exit Function
                    End If

                    ' Last section, 141312 up to 143360, with the same end-relative layout at
                    ' 143348, 143352 and 143356.
                    If ((System.BitConverter.ToUInt32(bytData, 141312) And DEF_BIT7) <> DEF_BIT7) AndAlso (System.BitConverter.ToUInt32(bytData, 141312) <> 0) OrElse
                            uintWrCnt <> System.BitConverter.ToUInt32(bytData, 143348) OrElse
                            DEF_ENDER <> System.BitConverter.ToUInt32(bytData, 143352) OrElse
                            PrFncAddSum(bytData, 141312, 143356) <> System.BitConverter.ToUInt32(bytData, 143356) Then
                        Exit Function
                    End If
                End If
                ' Only a file whose every section matched reaches here, and the count returned
                ' here decides which copy PrFncIniChkSystem reads.
                PrFncChkSystemFile = uintWrCnt
                bytData = Nothing
                bytData = Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' Checks one section from pintStart up to pintEnd. The header word at pintStart must have bit
    ''' 7 set or be zero, the UInteger at pintEnd-12 must equal the file's write count, DEF_ENDER
    ''' must sit at pintEnd-8, and the checksum of every word before pintEnd-4 must be stored there.
    ''' For a 2048-byte section starting at S these positions are S+2036, S+2040 and S+2044.
    ''' </summary>
    Private Function PrFncChkSystemFileData(ByVal pintStart As Integer, ByVal pintEnd As Integer, ByVal pbytDat() As Byte, ByVal puintWrCnt As UInteger) As Boolean
        PrFncChkSystemFileData = False
        If ((BitConverter.ToUInt32(pbytDat, pintStart) And DEF_BIT7) = DEF_BIT7) OrElse _
        (BitConverter.ToUInt32(pbytDat, pintStart) = 0) Then
            If puintWrCnt = BitConverter.ToUInt32(pbytDat, pintEnd - 12) AndAlso
                    DEF_ENDER = BitConverter.ToUInt32(pbytDat, pintEnd - 8) AndAlso
                    PrFncAddSum(pbytDat, pintStart, pintEnd - 4) = BitConverter.ToUInt32(pbytDat, pintEnd - 4) Then
                PrFncChkSystemFileData = True
            End If
        End If
    End Function

    '---------------------------------------------------------------------------------------------
    '　機能：AVIデータファイルのチェック
    '　引数：
    '         pFNo            I   Int32   ファイル番号
    '         pFlg            I   Boolean True=キー取得,False=キー照合
    '　戻値：True=OK,False=NG
    '---------------------------------------------------------------------------------------------
    Private Function PrFncIniChkAviData01(ByVal pFNo As Integer, ByVal pFlg As Boolean, ByRef pKey As UInteger, ByRef pVer As Integer) As Boolean
        ' Validates the first 512 bytes of a .dat file: header bit 7 set, the file number at 56
        ' equal to pFNo, DEF_ENDER at 504 and the checksum at 508. With pFlg True the key is taken
        ' from offset 24; with False it must match pKey. The check succeeds only if the 16-bit
        ' field at 30 is 1, and pVer is then read from offset 32.
        Dim bytData() As Byte

        PrFncIniChkAviData01 = False
        ' The folder is pFNo divided by 100, rounded down. The file name is the last two
        ' decimal digits, so 1234 gives 34.dat.
        Dim strFileName As String = Sys.strRootDir & CStr(Int(pFNo / 100)) & "\" & CStr(Int(pFNo Mod 100)) & ".dat"
        Try
            ' Any open or read failure, such as a missing folder or file, returns False. ReDim
            ' with upper bound 512 gives 513 elements, and only the first 512 bytes are examined.
            Using fs As New System.IO.FileStream(strFileName, FileMode.Open, FileAccess.Read)
                ReDim bytData(512)
                fs.Read(bytData, 0, bytData.Length)
            End Using
        Catch ex As Exception
            Exit Function
        End Try

        If (System.BitConverter.ToUInt32(bytData, 0) And DEF_BIT7) = DEF_BIT7 AndAlso
            pFNo = System.BitConverter.ToInt32(bytData, 56) AndAlso
            DEF_ENDER = System.BitConverter.ToUInt32(bytData, 504) AndAlso
            PrFncAddSum(bytData, 0, 508) = System.BitConverter.ToUInt32(bytData, 508) Then
            ' In key-taking mode pKey is set before the field at 30 is tested, so it changes even
            ' when the function then returns False.
            If pFlg Then
                pKey = System.BitConverter.ToUInt32(bytData, 24)
            ElseIf pKey <> System.BitConverter.ToUInt32(bytData, 24) Then
                Exit Function
            End If
            ' pVer is set only when this field is 1. Otherwise the result stays False and pVer is
            ' unchanged.
            If System.BitConverter.ToUInt16(bytData, 30) = 1 Then
                pVer = System.BitConverter.ToUInt16(bytData, 32)
                PrFncIniChkAviData01 = True
                bytData = Nothing
                bytData = Nothing
            End If
        End If
    End Function

    '---------------------------------------------------------------------------------------------
    '　機能：AVIデータファイルのチェック
    '　引数：
    '         pFNo            I   Int32   ファイル番号
    '         pFlg            I   Boolean True=キー取得,False=キー照合
    '　戻値：True=OK,False=NG
    '---------------------------------------------------------------------------------------------
    Private Function PrFncIniChkAviData(ByVal pFNo As Integer, ByVal pFlg As Boolean, ByRef pKey As UInteger, ByRef pVer As Integer) As Boolean
        Dim bytData() As Byte
        Dim strFileName As String

        PrFncIniChkAviData = False
        ' Unlike PrFncIniChkAviData01, the header is read at the offset returned by
        ' PuFncGetStartAddr_dat rather than at the file start. The path follows the same
        ' hundreds-folder and two-digit-name rule.
        Dim intStartAdr As Integer = PuFncGetStartAddr_dat(pFNo)
        strFileName = Sys.strRootDir & CStr(Int(pFNo / 100)) & "\" & CStr(Int(pFNo Mod 100)) & ".dat"
        Dim intSize As Integer
        Dim intAdr As Integer
        Try
            Using fs As New System.IO.FileStream(strFileName, FileMode.Open, FileAccess.Read)
                ' Model 4 headers are 1024 bytes and others 512. The buffer gets one extra element
                ' because ReDim takes the upper bound.
                If mintModel = 4 Then
                    intSize = 1024
                Else
                    intSize = 512
                End If
                ReDim bytData(intSize)
                fs.Seek(intStartAdr, SeekOrigin.Begin)
                fs.Read(bytData, 0, bytData.Length)
            End Using
        Catch ex As Exception
            Exit Function
        End Try

        ' The header needs bit 7 at offset 8 and a signed 16-bit file number at 24 equal to pFNo,
        ' so a pFNo above 32767 never matches.
        If (System.BitConverter.ToUInt32(bytData, 8) And DEF_BIT7) = DEF_BIT7 AndAlso
            pFNo = System.BitConverter.ToInt16(bytData, 24) Then
            ' The ender sits 8 bytes before the header end and the checksum 4 bytes before it:
            ' 1016 and 1020 for model 4, 504 and 508 otherwise. The checksum covers everything
            ' before it.
            If mintModel = 4 Then
                intAdr = 1016
            Else
                intAdr = 504
            End If
            If DEF_ENDER = System.BitConverter.ToUInt32(bytData, intAdr) Then
                If mintModel = 4 Then
                    intAdr = 1024
                Else
                    intAdr = 512
                End If
                'チェックサム
                If PrFncAddSum(bytData, 0, intAdr - 4) = System.BitConverter.ToUInt32(bytData, intAdr - 4) Then
                    ' With pFlg True the key at 36 is captured. With False it must equal the
                    ' caller's pKey, so a key taken from one file can be checked against others.
                    If pFlg Then
                        pKey = System.BitConverter.ToUInt32(bytData, 36)
                    ElseIf pKey <> System.BitConverter.ToUInt32(bytData, 36) Then
                        Exit Function
                    End If
                    PrFncIniChkAviData = True
                    bytData = Nothing
                    bytData = Nothing
                End If
            End If
        End If
    End Function

    '---------------------------------------------------------------------------------------------
    '　機能：Setup.datファイルのチェックサムのチェック
    '　引数：
    '         pID             I   Int32  ID
    '　戻値：True=OK,False=NG
    '---------------------------------------------------------------------------------------------
    Private Function PrFncIniChkSetupData(ByVal pID As Integer, ByRef pKey As UInteger) As Boolean

        Dim bytData() As Byte = Nothing

        PrFncIniChkSetupData = False
        ' Because intAllDataZero is cleared here, both PrFncChkSetupFile calls below see 0 and
        ' take the branch that requires pKey to equal the key they derive.
        intAllDataZero = 0
        intSystemFileNo = 0
        '==============================================================================================================
        '    「setup.dat」と「setup_b.dat」の両方とも書き込み中の場合
        '    も可能性がありますが初期処理での再生ですのでないと思われます。
        '==============================================================================================================
        Dim lngx As Long = PrFncChkSetupFile(pID, pKey, "Setup.dat")
        Dim lngy As Long = PrFncChkSetupFile(pID, pKey, "Setup_b.dat")
        ' PrFncChkSetupFile returns -1 on failure, or otherwise the UInteger it found identical at
        ' three offsets. The larger value wins, and a tie picks Setup.dat.
        If lngx <> -1 Then
            If lngy <> -1 Then
                '２つともあった場合３２バイト名称辺りに書き込まれた回数が入ってる
                If lngx >= lngy Then   'x=y
                    intSystemFileNo = 0
                Else
                    intSystemFileNo = 1
                End If
            Else
                intSystemFileNo = 0
            End If
        ElseIf lngy <> -1 Then
            intSystemFileNo = 1
        Else
            ' Neither copy passed, so the function returns False with intSystemFileNo left at 0.
            Exit Function
        End If


        '==============================================================================================================
        '    情報を読み込んで必要な情報に移す（システムファイル）
        '==============================================================================================================
        Dim strFileName As String
        If intSystemFileNo = 0 Then
            strFileName = "Setup.dat"
        Else
            strFileName = "Setup_b.dat"
        End If

        ' Unlike the reads in PrFncChkSetupFile, this read is not wrapped in Try.
        bytData = System.IO.File.ReadAllBytes(Sys.strRootDir & strFileName)

        '=====================================================================================================
        '   ３カード対応
        '=====================================================================================================

        LblSDCard.Text = PrSubGetSetup_SdName(bytData)

        ' The name from PrSubGetSetup_SdName is shown on LblSDCard and kept in Sys.strSdCardName
        ' even when the function then returns False.
        Sys.strSdCardName = LblSDCard.Text
        ' Byte 4 equal to ASCII "U" (85) sets intAllDataClear to 1 and returns False. Any other
        ' value returns True and leaves intAllDataClear at the 0 that PrFncChkSetupFile set.
        If bytData(4) = Asc("U") Then		    'インストレーション依頼だった場合
            intAllDataClear = 1
        Else
            PrFncIniChkSetupData = True
            bytData = Nothing
            bytData = Nothing
        End If

    End Function

    ''' <summary>
    ''' Validates one setup copy and returns the UInteger found equal at three offsets, or -1. Along
    ''' the way it derives the pass key, compares or adopts it, and decodes the on/off flag and four
    ''' password bytes into SetUp_PW.
    ''' </summary>
    Private Function PrFncChkSetupFile(ByVal pID As Integer, ByRef pKey As UInteger, ByVal pFileName As String) As Long
        Dim puintPassKey1 As UInteger
        Dim puintPassKey2 As UInteger
        Dim pbytPassKey As Byte

        Dim strFileName As String
        Dim bytData() As Byte = Nothing

        PrFncChkSetupFile = -1
        ' Reset on every call, so intAllDataClear is 0 after both copies are checked.
        intAllDataClear = 0

        strFileName = Sys.strRootDir & pFileName
        'ファイルがあるかを確認する
        If PuFncFileExist(strFileName) Then
            Try
                ' A read failure on an existing file returns -1.
                bytData = System.IO.File.ReadAllBytes(Sys.strRootDir & pFileName)
            Catch ex As Exception
                Exit Function
            End Try

            ' Unlike the system files, a zero header word is rejected here: bit 7 must be set.
            If (System.BitConverter.ToUInt32(bytData, 0) And DEF_BIT7) = DEF_BIT7 Then
                ' The model-4 checks and decoding match the branch below, with every offset 24576
                ' higher: 6648 becomes 31224, 6677 becomes 31253 and 17396 becomes 41972.
                ' intSetRecInfo is not set on this path.
                If mintModel = 4 Then 'Pr5 ADD 2023/11/27

                    '各部
                    If System.BitConverter.ToUInt32(bytData, 31224) <> DEF_ENDER OrElse
                       PrFncAddSum(bytData, 0, 31228) <> System.BitConverter.ToUInt32(bytData, 31228) OrElse
                       (System.BitConverter.ToUInt32(bytData, DEF_UOF_Pr4_PASADR) And DEF_BIT7) <> DEF_BIT7 OrElse
                    System.BitConverter.ToUInt32(bytData, 31736) <> DEF_ENDER OrElse
                    PrFncAddSum(bytData, DEF_UOF_Pr4_PASADR, 31740) <> System.BitConverter.ToUInt32(bytData, 31740) OrElse
                    System.BitConverter.ToUInt32(bytData, 41976) <> DEF_ENDER OrElse
                    PrFncAddSum(bytData, DEF_UOF_Pr4_SDNADR, 41980) <> System.BitConverter.ToUInt32(bytData, 41980) Then
                        ' Reached when any of the three sections fails, before any key or password
                        ' field is touched.
                        Exit Function
                    End If
                    puintPassKey1 = System.BitConverter.ToUInt32(bytData, 31732)
                    puintPassKey1 = puintPassKey1 Xor System.BitConverter.ToUInt32(bytData, 31636)
                    puintPassKey1 = puintPassKey1 Xor System.BitConverter.ToUInt32(bytData, 31432)

                    Sys.uintSavPassKey2 = puintPassKey1
                    If intAllDataZero = 0 Then
                        '   SetUpPass判定
                        If pKey = puintPassKey1 Then
                            SetUp_PW.PassKey = puintPassKey1
                        Else
                            Exit Function
                        End If
                    Else
                        pKey = puintPassKey1
                        SetUp_PW.PassKey = puintPassKey1
                    End If

                    '暗号化されてようがなかろうが
                    'PassKey


                    ' UOF_PWONOFF
                    pbytPassKey = bytData(31257)
                    pbytPassKey = pbytPassKey Xor bytData(31252)
                    SetUp_PW.PWOnOff = pbytPassKey Xor bytData(31253)

                    ' UOF_PWORD01SET
                    pbytPassKey = bytData(31350)
                    pbytPassKey = pbytPassKey Xor bytData(31534)
                    pbytPassKey = pbytPassKey Xor bytData(31253)
                    SetUp_PW.PWord01 = CByte(pbytPassKey And 255)

                    ' UOF_PWORD02SET
                    pbytPassKey = bytData(31451)
                    pbytPassKey = pbytPassKey Xor bytData(31254)
                    pbytPassKey = pbytPassKey Xor bytData(31253)
                    SetUp_PW.PWord02 = CByte(pbytPassKey And 255)

                    ' UOF_PWORD03SET
                    pbytPassKey = bytData(31676)
                    pbytPassKey = pbytPassKey Xor bytData(31342)
                    pbytPassKey = pbytPassKey Xor bytData(31253)
                    SetUp_PW.PWord03 = CByte(pbytPassKey And 255)

                    ' UOF_PWORD04SET
                    pbytPassKey = bytData(31687)
                    pbytPassKey = pbytPassKey Xor bytData(31466)
                    pbytPassKey = pbytPassKey Xor bytData(31253)
                    SetUp_PW.PWord04 = CByte(pbytPassKey And 255)

                    puintPassKey2 = System.BitConverter.ToUInt32(bytData, 31220)
                    If System.BitConverter.ToUInt32(bytData, 41460) <> puintPassKey2 Then Exit Function
                    If puintPassKey2 <> System.BitConverter.ToUInt32(bytData, 41972) Then Exit Function


                Else
                    ' intSetRecInfo packs the low bit of four bytes: byte 68 as bit 3, 26 as bit
                    ' 2, 25 as bit 1 and 28 as bit 0. For example 1, 0, 1, 1 gives binary 1011 =
                    ' 11.
                    intSetRecInfo = 0
                    intSetRecInfo = bytData(68) And 1
                    intSetRecInfo = (intSetRecInfo << 1) Or (bytData(26) And 1)
                    intSetRecInfo = (intSetRecInfo << 1) Or (bytData(25) And 1)
                    intSetRecInfo = (intSetRecInfo << 1) Or (bytData(28) And 1)

                    '各部
                    If System.BitConverter.ToUInt32(bytData, 6648) <> DEF_ENDER OrElse
                       PrFncAddSum(bytData, 0, 6652) <> System.BitConverter.ToUInt32(bytData, 6652) OrElse
                       (System.BitConverter.ToUInt32(bytData, DEF_UOF_PASADR) And DEF_BIT7) <> DEF_BIT7 OrElse
                    System.BitConverter.ToUInt32(bytData, 7160) <> DEF_ENDER OrElse
                    PrFncAddSum(bytData, DEF_UOF_PASADR, 7164) <> System.BitConverter.ToUInt32(bytData, 7164) OrElse
                    System.BitConverter.ToUInt32(bytData, 17400) <> DEF_ENDER OrElse
                    PrFncAddSum(bytData, DEF_UOF_SDNADR, 17404) <> System.BitConverter.ToUInt32(bytData, 17404) Then
                        ' Reached when any of three sections fails, before any key or password
                        ' field is touched. The sections are 0 up to 6652 with its ender at 6648,
                        ' DEF_UOF_PASADR up to 7164, whose header also needs bit 7, and
                        ' DEF_UOF_SDNADR up to 17404 with its ender at 17400.
                        Exit Function
                    End If
                    ' The pass key is the XOR of three UInt32 fields, for example 0x0F XOR 0xF0
                    ' XOR 0x01 = 0xFE.
                    puintPassKey1 = System.BitConverter.ToUInt32(bytData, 7156)
                    puintPassKey1 = puintPassKey1 Xor System.BitConverter.ToUInt32(bytData, 7060)
                    puintPassKey1 = puintPassKey1 Xor System.BitConverter.ToUInt32(bytData, 6856)

                    ' Sys.uintSavPassKey2 is written before the comparison, so it is updated even
                    ' when the key mismatches and the call returns -1.
                    Sys.uintSavPassKey2 = puintPassKey1
                    ' With intAllDataZero 0 the caller's pKey must equal the derived key.
                    ' Otherwise the derived key is written back into pKey. Either way
                    ' SetUp_PW.PassKey ends up equal to it.
                    If intAllDataZero = 0 Then
                        '   SetUpPass判定
                        If pKey = puintPassKey1 Then
                            SetUp_PW.PassKey = puintPassKey1
                        Else
                            Exit Function
                        End If
                    Else
                        pKey = puintPassKey1
                        SetUp_PW.PassKey = puintPassKey1
                    End If

                    '暗号化されてようがなかろうが
                    'PassKey


                    ' UOF_PWONOFF
                    pbytPassKey = bytData(6681)
                    ' Each setting is the XOR of two or three bytes, and byte 6677 enters every
                    ' one. For example, bytes 6681 = 0x12, 6676 = 0x34 and 6677 = 0x56 give
                    ' PWOnOff 0x12 XOR 0x34 XOR 0x56 = 0x70.
                    pbytPassKey = pbytPassKey Xor bytData(6676)
                    SetUp_PW.PWOnOff = pbytPassKey Xor bytData(6677)

                    ' UOF_PWORD01SET
                    pbytPassKey = bytData(6774)
                    pbytPassKey = pbytPassKey Xor bytData(6958)
                    pbytPassKey = pbytPassKey Xor bytData(6677)
                    SetUp_PW.PWord01 = CByte(pbytPassKey And 255)

                    ' UOF_PWORD02SET
                    pbytPassKey = bytData(6875)
                    pbytPassKey = pbytPassKey Xor bytData(6678)
                    pbytPassKey = pbytPassKey Xor bytData(6677)
                    SetUp_PW.PWord02 = CByte(pbytPassKey And 255)

                    ' UOF_PWORD03SET
                    pbytPassKey = bytData(7100)
                    pbytPassKey = pbytPassKey Xor bytData(6766)
                    pbytPassKey = pbytPassKey Xor bytData(6677)
                    SetUp_PW.PWord03 = CByte(pbytPassKey And 255)

                    ' UOF_PWORD04SET
                    pbytPassKey = bytData(7111)
                    pbytPassKey = pbytPassKey Xor bytData(6890)
                    pbytPassKey = pbytPassKey Xor bytData(6677)
                    SetUp_PW.PWord04 = CByte(pbytPassKey And 255)

                    ' The value at 6644 must equal the copies at 16884 and 17396, and it becomes
                    ' the return value used to choose between the two files. SetUp_PW and the key
                    ' fields are already written when these checks run, so after both calls they
                    ' hold the values of the last copy that got this far.
                    puintPassKey2 = System.BitConverter.ToUInt32(bytData, 6644)
                    If System.BitConverter.ToUInt32(bytData, 16884) <> puintPassKey2 Then Exit Function
                    If puintPassKey2 <> System.BitConverter.ToUInt32(bytData, 17396) Then Exit Function
                End If


                ' puintPassKey2 is a UInteger widened to Long, so a passing file never returns -1.
                PrFncChkSetupFile = puintPassKey2
                bytData = Nothing
                bytData = Nothing
            End If
        End If


    End Function


    '---------------------------------------------------------------------------------------------
    '　機能：チェックサムの計算
    '　引数：
    '         byt()           I   Byte    チェックサムをする対象データ
    '         From            I   Int32   開始位置
    '         To              I   Int32   終了位置
    '　戻値：加算値
    '   備考：
    '---------------------------------------------------------------------------------------------
    Private Function PrFncAddSum(ByVal bytData() As Byte, ByVal pFrom As Integer, ByVal pTo As Integer) As UInteger
        Dim i As Integer
        Dim TtlSum As Long
        TtlSum = 0
        ' Sums the little-endian 32-bit words from pFrom, 4 bytes apart, up to and including the
        ' word at pTo-4, so pTo itself is excluded. Callers pass the checksum's own offset as pTo.
        ' If pTo - pFrom is under 4, no word is read and the result is 1.
        For i = pFrom To pTo - 4 Step 4 '4byte単位
            TtlSum += BitConverter.ToUInt32(bytData, i)
        Next
        ' One is added after the sum: words 1 and 2 over 0 up to 8 give 1 + 2 + 1 = 4.
        TtlSum = TtlSum + 1
        ' On a little-endian machine the first four bytes of the Long are its low 32 bits, so the
        ' result wraps modulo 2^32; a total of 4294967297 becomes 1.
        PrFncAddSum = BitConverter.ToUInt32(BitConverter.GetBytes(TtlSum), 0)
    End Function

    '---------------------------------------------------------------------------------------------
    '　機能：Setup更新
    '　引数：
    '　戻値：
    '   備考：
    '---------------------------------------------------------------------------------------------
    Private Function PrFncWriteSetupData(ByVal pbytData() As Byte, ByVal pintWay As Integer) As Boolean

        Dim bytData(-1) As Byte
        ' Each section checksum is computed, stored into pbytData (the caller's own array), then
        ' recomputed and compared. A mismatch returns False before any file is touched. Model-4
        ' checksum offsets are 24576 higher, e.g. 6652 becomes 31228.
        PrFncWriteSetupData = False

        '--------------------------------------
        '　システム　　テーブル　まとめ
        '--------------------------------------
        If mintModel = 4 Then 'Pr5 ADD 2023/11/27

            'システム情報
            Buffer.BlockCopy(BitConverter.GetBytes(PrFncAddSum(pbytData, 0, 31228)), 0, pbytData, 31228, 4)
            If PrFncAddSum(pbytData, 0, 31228) <> BitConverter.ToUInt32(pbytData, 31228) Then Exit Function

            '操作パス情報
            Buffer.BlockCopy(BitConverter.GetBytes(PrFncAddSum(pbytData, DEF_UOF_Pr4_PASADR, 31740)), 0, pbytData, 31740, 4)
            If PrFncAddSum(pbytData, DEF_UOF_Pr4_PASADR, 31740) <> BitConverter.ToUInt32(pbytData, 31740) Then Exit Function

            '記録情報
            Buffer.BlockCopy(BitConverter.GetBytes(PrFncAddSum(pbytData, DEF_UOF_Pr4_LOGADR, 41468)), 0, pbytData, 41468, 4)
            If PrFncAddSum(pbytData, DEF_UOF_Pr4_LOGADR, 41468) <> BitConverter.ToUInt32(pbytData, 41468) Then Exit Function

            'SD カード情報
            Buffer.BlockCopy(BitConverter.GetBytes(PrFncAddSum(pbytData, DEF_UOF_Pr4_SDNADR, 41980)), 0, pbytData, 41980, 4)
            If PrFncAddSum(pbytData, DEF_UOF_Pr4_SDNADR, 41980) <> BitConverter.ToUInt32(pbytData, 41980) Then Exit Function
        Else

            'oｼｽﾃﾑ情報
            Buffer.BlockCopy(BitConverter.GetBytes(PrFncAddSum(pbytData, 0, 6652)), 0, pbytData, 6652, 4)
            If PrFncAddSum(pbytData, 0, 6652) <> BitConverter.ToUInt32(pbytData, 6652) Then Exit Function

            'o操作パス情報
            Buffer.BlockCopy(BitConverter.GetBytes(PrFncAddSum(pbytData, DEF_UOF_PASADR, 7164)), 0, pbytData, 7164, 4)
            If PrFncAddSum(pbytData, DEF_UOF_PASADR, 7164) <> BitConverter.ToUInt32(pbytData, 7164) Then Exit Function

            'o記録情報
            Buffer.BlockCopy(BitConverter.GetBytes(PrFncAddSum(pbytData, DEF_UOF_LOGADR, 16892)), 0, pbytData, 16892, 4)
            If PrFncAddSum(pbytData, DEF_UOF_LOGADR, 16892) <> BitConverter.ToUInt32(pbytData, 16892) Then Exit Function

            'oSD カード情報	
            Buffer.BlockCopy(BitConverter.GetBytes(PrFncAddSum(pbytData, DEF_UOF_SDNADR, 17404)), 0, pbytData, 17404, 4)
            If PrFncAddSum(pbytData, DEF_UOF_SDNADR, 17404) <> BitConverter.ToUInt32(pbytData, 17404) Then Exit Function

        End If



        ' The bytes written are a copy of pbytData taken after the checksums were stored in it.
        ReDim bytData(pbytData.Length - 1)
        '実際書き込み
        System.Buffer.BlockCopy(pbytData, 0, bytData, 0, pbytData.Length)

        Try
            Dim strFileName As String
            Dim strFileName_b As String
            Dim attr1 As IO.FileAttributes
            Dim attr2 As IO.FileAttributes

            ' pintWay 0 targets the root folder, where both files must already exist:
            ' GetAttributes throws otherwise and the catch returns False. Any other value writes
            ' to the desktop and clears ReadOnly only on files that exist.
            If pintWay = 0 Then
                '通常のデータの場合(predat.datの場合)
                strFileName = Sys.strRootDir & "setup.dat"
                strFileName_b = Sys.strRootDir & "setup_b.dat"

                attr1 = IO.File.GetAttributes(strFileName)
                attr2 = IO.File.GetAttributes(strFileName_b)

                '読み取り専用属性を無効化
                attr1 = attr1 And (Not FileAttributes.ReadOnly)
                attr2 = attr2 And (Not FileAttributes.ReadOnly)

                IO.File.SetAttributes(strFileName, attr1)
                IO.File.SetAttributes(strFileName_b, attr2)
            Else
                '別パスの場合（デスクトップ)
                strFileName = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\" & "setup.dat"
                strFileName_b = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\" & "setup_b.dat"

                If (IO.File.Exists(strFileName) = True) Then
                    attr1 = IO.File.GetAttributes(strFileName)
                    attr1 = attr1 And (Not FileAttributes.ReadOnly)
                    IO.File.SetAttributes(strFileName, attr1)
                End If
                If (IO.File.Exists(strFileName_b) = True) Then
                    attr2 = IO.File.GetAttributes(strFileName_b)
                    attr2 = attr2 And (Not FileAttributes.ReadOnly)
                    IO.File.SetAttributes(strFileName_b, attr2)
                End If

            End If
            ' Both copies receive the same bytes, setup.dat first, and both are set ReadOnly
            ' afterwards. WriteAllBytes fails on a ReadOnly file, which is why the flag is cleared
            ' above.
            IO.File.WriteAllBytes(strFileName, bytData)
            IO.File.WriteAllBytes(strFileName_b, bytData)

            '読み取り専用属性をON
            attr1 = System.IO.File.GetAttributes(strFileName)
            attr1 = attr1 Or FileAttributes.ReadOnly
            attr2 = System.IO.File.GetAttributes(strFileName_b)
            attr2 = attr2 Or FileAttributes.ReadOnly
            IO.File.SetAttributes(strFileName, attr1)
            IO.File.SetAttributes(strFileName_b, attr2)
            PrFncWriteSetupData = True
        Catch ex As Exception

        End Try
        ' Runs whether or not the write succeeded, pausing the calling thread for 200 ms before
        ' returning.
        Thread.Sleep(200)

    End Function

    '2022.03.30,ZoomIn
    Private Sub Btn_Swap_Click(sender As Object, e As EventArgs) Handles Btn_Swap.Click
        '------------------------------------------------
        '   ズーム角度の初期化
        '------------------------------------------------
        If Btn_Swap.ImageKey <> DEF_IMG_DSPSWAP_INA Then

                '------------------------------------------------
                '   ベース
                '------------------------------------------------
                If mintGraphState = 1 Then
                    ' Nothing happens while the button shows DEF_IMG_DSPSWAP_INA. mintGraphState 1
                    ' pairs mGrp with mGrp3, and any other value pairs mGrp2 with mGrp4. This
                    ' block moves the base graph according to intOutGrpFlg: 0 sends it to
                    ' Pnl_View2 and 1 to Pnl_View.
                    With mGrp
                        If intOutGrpFlg = 0 Then

                            Call SetAdjustType(DirectShowUtility.FilterGraphManager.AdjustTypeValue.KeepAspectRate)
                            .SetParentWindow(Pnl_View2, True)
                        Else

                            Call SetAdjustType2(DirectShowUtility.FilterGraphManager.AdjustTypeValue.KeepAspectRate)
                            .SetParentWindow(Pnl_View, True)
                        End If
                    End With
                Else
                    With mGrp2
                        If intOutGrpFlg = 0 Then

                            Call SetAdjustType(DirectShowUtility.FilterGraphManager.AdjustTypeValue.KeepAspectRate)
                            .SetParentWindow(Pnl_View2, True)
                        Else

                            Call SetAdjustType2(DirectShowUtility.FilterGraphManager.AdjustTypeValue.KeepAspectRate)
                            .SetParentWindow(Pnl_View, True)
                        End If
                    End With
                End If

                '------------------------------------------------
                '   入替
                '------------------------------------------------
                If mintGraphState = 1 Then
                    ' The swap graph goes to the opposite panel, and intOutGrpFlg flips only here,
                    ' so the block above must read it before the flip. For example, flag 0 puts
                    ' the base graph in Pnl_View2 and the swap graph in Pnl_View, then sets the
                    ' flag to 1.
                    With mGrp3
                        If intOutGrpFlg = 0 Then
                            Call SetAdjustType(DirectShowUtility.FilterGraphManager.AdjustTypeValue.KeepAspectRate)
                            .SetParentWindow(Pnl_View, True)
                            intOutGrpFlg = 1
                        Else
                            Call SetAdjustType2(DirectShowUtility.FilterGraphManager.AdjustTypeValue.KeepAspectRate)
                            .SetParentWindow(Pnl_View2, True)
                            intOutGrpFlg = 0
                        End If
                    End With
                Else
                    With mGrp4
                        If intOutGrpFlg = 0 Then

                            Call SetAdjustType(DirectShowUtility.FilterGraphManager.AdjustTypeValue.KeepAspectRate)
                            .SetParentWindow(Pnl_View, True)
                            intOutGrpFlg = 1
                        Else

                            Call SetAdjustType2(DirectShowUtility.FilterGraphManager.AdjustTypeValue.KeepAspectRate)
                            .SetParentWindow(Pnl_View2, True)
                            intOutGrpFlg = 0
                        End If
                    End With
                End If
                ' Sleep(0) yields the rest of the time slice before both panels are repainted, and
                ' focus then moves to Panel_Control.
                Thread.Sleep(0)

                Pnl_View.Refresh()
                Pnl_View2.Refresh()

                Panel_Control.Focus()
            End If
    End Sub


    Private Sub Pnl_View_DoubleClick(sender As Object, e As EventArgs) Handles Pnl_View.DoubleClick

    End Sub

    '2022.03.30,ZoomIn
    Private Sub Pnl_View_MouseDown(sender As Object, e As MouseEventArgs) Handles Pnl_View.MouseDown
        ' The cursor is converted to the client coordinates of Pnl_View's parent, not of Pnl_View
        ' itself.
        Dim p As Point = Pnl_View.Parent.PointToClient(Cursor.Position)

        ' Clicks are ignored while PicWait is visible. The target is the graph that intOutGrpFlg
        ' places in Pnl_View: mGrp3 or mGrp4 when the flag is 1, otherwise mGrp or mGrp2, and
        ' intZoomCounter is passed along.
        If PicWait.Visible = False Then
            If mintGraphState = 1 Then
                If intOutGrpFlg = 0 Then
                    Call mGrp.AdjustVideoSize_Point(Pnl_View, p.X, p.Y, intZoomCounter)
                Else
                    Call mGrp3.AdjustVideoSize_Point(Pnl_View, p.X, p.Y, intZoomCounter)
                End If
            Else
                If intOutGrpFlg = 0 Then
                    Call mGrp2.AdjustVideoSize_Point(Pnl_View, p.X, p.Y, intZoomCounter)
                Else
                    Call mGrp4.AdjustVideoSize_Point(Pnl_View, p.X, p.Y, intZoomCounter)
                End If
            End If
        End If
    End Sub

    '2021.12.07
    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

        ' Both arrows are cleared first so only the clicked column shows one. With one chapter or
        ' none, the sort type stays unchanged and no arrow is shown.
        LblArrow1.Text = vbNullString
        LblArrow2.Text = vbNullString
        If Sys.intCountChapter > 1 Then
            ' Toggles between sort types 0 and 1, where 1 shows ▲ and 0 shows ▼. Unlike
            ' Label7_Click, no sort is run here.
            If intDsp_SortType = 0 Then
                intDsp_SortType = 1
                LblArrow1.Text = "▲"
            Else
                intDsp_SortType = 0
                LblArrow1.Text = "▼"
            End If

            ' Setting Value to its current value raises no ValueChanged event, so a bar already at
            ' 0 is moved to 1 and back to 0 to raise the change.
            If VScrBar.Value = 0 Then
                VScrBar.Value = 1
                VScrBar.Value = 0
            Else
                VScrBar.Value = 0
            End If
        End If
    End Sub

    '------------------------------------------------
    '　関数：Label7_Click()
    '
    '　機能：クリック
    '
    '　備考：
    '
    '　戻値 ：
    '　機能：　：None
    '
    '------------------------------------------------
    Private Sub Label7_Click(sender As Object, e As EventArgs) Handles Label7.Click
        ' Acts only while RadioButton1 is unchecked.
        If RadioButton1.Checked = False Then
            LblArrow1.Text = vbNullString
            LblArrow2.Text = vbNullString

            If Sys.intCountChapter > 1 Then
                ' Toggles between sort types 2 and 3, and PrSubSort receives the type minus 2. A
                ' first click from another column gives 2, ▼ and PrSubSort(0); the next click
                ' gives 3, ▲ and PrSubSort(1).
                If intDsp_SortType = 2 Then
                    intDsp_SortType = 3
                    LblArrow2.Text = "▲"
                Else
                    intDsp_SortType = 2
                    LblArrow2.Text = "▼"
                End If
                ' The table is rebuilt from Sys.dblEventGMax before every sort, so each sort
                ' starts from index order.
                PrSub_InitSortData()
                PrSubSort(intDsp_SortType - 2)

                ' Same scroll-bar reset as in Label1_Click.
                If VScrBar.Value = 0 Then
                    VScrBar.Value = 1
                    VScrBar.Value = 0
                Else
                    VScrBar.Value = 0
                End If
            End If
        End If
    End Sub

    '------------------------------------------------
    '　関数：PrSub_InitSortData()
    '
    '　機能：ソート初期化
    '
    '　備考：
    '
    '　戻値 ：
    '　機能：　：None
    '
    '------------------------------------------------
    Private Sub PrSub_InitSortData()
        Dim i As Integer

        ' The table gets the same upper bound as Sys.dblEventGMax. An empty array has UBound -1,
        ' so the ReDim yields an empty table and the loop does not run.
        ReDim Tbl_Sort_Data(UBound(Sys.dblEventGMax))
        ' Each entry holds its own index and the value with two decimals, e.g. 1.5 becomes "1.50"
        ' and 0.004 becomes "0.00". Filling from the end gives the same result, since each index
        ' is written once.
        For i = Sys.dblEventGMax.Length - 1 To 0 Step -1
            Tbl_Sort_Data(i).SetSortData(i.ToString, Sys.dblEventGMax(i).ToString("#0.00"))
        Next

    End Sub
End Class
