' Defines byte offsets, sizes and folder names for a recorder's system file and its locally saved
' recordings, plus the shared state that reading them fills, chiefly the Sys structure.
' PuSubReadSystemFile is the entry point. IDs of 10 and above scan a local folder of saved
' chapters. Lower IDs read one slice of System.sys or System_b.sys through PrFncReadSysData, or
' through PrFncReadSysData_Pr4 when mintModel is 4, and hand it to a parser chosen by ID. Both
' readers load bytes with PrFncFileRead and also rebuild the module-level bytFileManage table from
' the same buffer, so callers see that table change on every system-file read.
Imports System.IO

Partial Friend Module mdlAvi

    'Definition
    Public Const DEF_VIEWER_1000 As String = "PRO4View"
    Public Const DEF_VIEWER_SMAS As String = "SmartDriveView2"
    ''' <summary>
    ''' Unlike its neighbours this is a variable, not a Const, so it can be changed at run time.
    ''' </summary>
    Public DEF_CNT_FILE_CONNECT As Integer = 5

    ''' <summary>
    ''' Both readers below choose between the plain and the _b system file names through
    ''' intSystemFileNo.
    ''' </summary>
    Public Const DEF_FNAME_SYS_FILE As String = "System.sys"
    Public Const DEF_FNAME_SYSBFILE As String = "System_b.sys"
    Public Const DEF_FNAME_SET_FILE As String = "Setup.dat"
    Public Const DEF_FNAME_SETBFILE As String = "Setup_b.dat"
    Public Const DEF_SDFILE_EXTENSION As String = ".dat"

    'Management File'
    ' Address File
    Private Const DEF_AOF_FLMAX As Integer = 4
    Private Const DEF_AOF_CPOLD As Integer = 20
    Private Const DEF_AOF_CPCNT As Integer = 22
    Private Const DEF_AOF_CPADR As Integer = 176
    Private Const DEF_AOF_CPSIZ As Integer = 8
    Private Const DEF_AOF_FNOST As Integer = 0
    Private Const DEF_AOF_FNOED As Integer = 2
    Private Const DEF_AOF_CPMAX As Integer = 4
    Private Const DEF_AOF_CPPMT As Integer = 6
    Private Const DEF_AOF_CAMMO As Integer = 7
    ''' <summary>
    ''' These two locate the file-management table that PrFncReadSysData copies into bytFileManage:
    ''' 4096 records of 24 bytes from byte 8176, ending at byte 106479, 16 bytes before
    ''' DEF_SOF_START.
    ''' </summary>
    Private Const DEF_AOF_FLADR As Integer = 8176
    Private Const DEF_AOF_FLSIZ As Integer = 24
    Private Const DEF_AOF_STSTM As Integer = 0
    Private Const DEF_AOF_EDSTM As Integer = 8
    Private Const DEF_AOF_OFADR As Integer = 16
    Private Const DEF_AOF_ALUSE As Integer = 20

    'System File
    Private Const DEF_SOF_START As Integer = &H1A000
    ''' <summary>
    ''' DEF_SOF_START, DEF_EOF_START, DEF_OOF_START and DEF_POF_START split the first &amp;H23000
    ''' bytes of the system file into consecutive ranges, which PrFncReadSysData returns for IDs 0
    ''' to 3.
    ''' </summary>
    Private Const DEF_SOF_DTMAX As Integer = 10
    Private Const DEF_SOF_DTADR As Integer = &H1C0
    'Event File
    Private Const DEF_EOF_START As Integer = &H1AE00
    Private Const DEF_EOF_DTMAX As Integer = 100
    Private Const DEF_EOF_DTADR As Integer = &H10

    Private Const DEF_OOF_START As Integer = &H22800
    Private Const DEF_OOF_DTMAX As Integer = 5
    Private Const DEF_OOF_DTADR As Integer = &H1D8

    ' Frame Address
    Private Const DEF_EOF_CPOLD As Integer = 4
    Private Const DEF_EOF_CPCNT As Integer = 6
    Private Const DEF_EOF_ECPNO As Integer = 0
    Private Const DEF_EOF_CAMMO As Integer = 9
    Private Const DEF_EOF_EVTMO As Integer = 10
    Private Const DEF_EOF_EVGMAX As Integer = 12
    Private Const DEF_EOF_EVSMAX As Integer = 16
    Private Const DEF_EOF_PROTECT As Integer = 18
    Private Const DEF_EOF_TIMST As Integer = 60

    Private Const DEF_EOF_FNOST_1 As Integer = 72
    Private Const DEF_EOF_FOFST_1 As Integer = 76
    Private Const DEF_EOF_IOFST_1 As Integer = 80
    Private Const DEF_EOF_JPGST_1 As Integer = 84
    Private Const DEF_EOF_JPEST_1 As Integer = 104
    Private Const DEF_EOF_FNOTR_1 As Integer = 112
    Private Const DEF_EOF_FOFTR_1 As Integer = 116
    Private Const DEF_EOF_IOFTR_1 As Integer = 120
    Private Const DEF_EOF_JPGTR_1 As Integer = 124
    Private Const DEF_EOF_JPETR_1 As Integer = 144
    Private Const DEF_EOF_FNOED_1 As Integer = 152
    Private Const DEF_EOF_FOFED_1 As Integer = 156
    Private Const DEF_EOF_IOFED_1 As Integer = 160
    Private Const DEF_EOF_JPGED_1 As Integer = 164
    Private Const DEF_EOF_JPEED_1 As Integer = 184

    Private Const DEF_EOF_FNOST_2 As Integer = 192
    Private Const DEF_EOF_FOFST_2 As Integer = 196
    Private Const DEF_EOF_IOFST_2 As Integer = 200
    Private Const DEF_EOF_JPGST_2 As Integer = 204
    Private Const DEF_EOF_JPEST_2 As Integer = 224
    Private Const DEF_EOF_FNOTR_2 As Integer = 232
    Private Const DEF_EOF_FOFTR_2 As Integer = 236
    Private Const DEF_EOF_IOFTR_2 As Integer = 240
    Private Const DEF_EOF_JPGTR_2 As Integer = 244
    Private Const DEF_EOF_JPETR_2 As Integer = 264
    Private Const DEF_EOF_FNOED_2 As Integer = 272
    Private Const DEF_EOF_FOFED_2 As Integer = 276
    Private Const DEF_EOF_IOFED_2 As Integer = 280
    Private Const DEF_EOF_JPGED_2 As Integer = 284
    Private Const DEF_EOF_JPEED_2 As Integer = 304
    'Parking File
    Private Const DEF_POF_START As Integer = 143360 '&H23000
    Private Const DEF_POF_ONOFF As Integer = 25
    Private Const DEF_POF_WORD1 As Integer = &H76
    Private Const DEF_POF_WORD2 As Integer = &HDB
    Private Const DEF_POF_WORD3 As Integer = &H1BC
    Private Const DEF_POF_WORD4 As Integer = &H1C7
    Private Const DEF_POF_SUMAD As Integer = &H1F8
    Private Const DEF_POF_CKSUM As Integer = 508
    'User File
    Private Const DEF_UOF_PSTART As Integer = &H200
    'Debug File
    Private Const DEF_DOF_START As Integer = &H23000
    'Header
    Private Const DEF_LEN_HEADER As Integer = &H200

    Private Const DEF_HOF_PREVNO As Integer = 26
    Private Const DEF_HOF_NEXTNO As Integer = 28

    Private Const DEF_HOF_FCAMADR As Integer = 64
    Private Const DEF_HOF_RCAMADR As Integer = 128
    Private Const DEF_HOF_FCAMINF As Integer = 192
    Private Const DEF_HOF_RCAMINF As Integer = 288
    Private Const DEF_HOF_FCAMINF_P4 As Integer = 320
    Private Const DEF_HOF_RCAMINF_P4 As Integer = 416


    Private Const DEF_HOF_AVISIZ As Integer = 0
    Private Const DEF_HOF_1FPUS1 As Integer = 4
    Private Const DEF_HOF_1SBMAX As Integer = 8
    Private Const DEF_HOF_ALLFRC As Integer = 12
    Private Const DEF_HOF_STREAM As Integer = 16
    Private Const DEF_HOF_BUFSIZ As Integer = 20
    Private Const DEF_HOF_MOVSIZ As Integer = 24
    Private Const DEF_HOF_INDXST As Integer = 28
    Private Const DEF_HOF_INDXSZ As Integer = 32

    Private Const DEF_HOF_PWIDTH As Integer = 36
    Private Const DEF_HOF_PHEIGHT As Integer = 40
    Private Const DEF_HOF_CODEC As Integer = 44
    Private Const DEF_HOF_DWSCALE As Integer = 48
    Private Const DEF_HOF_DWRATE As Integer = 52
    Private Const DEF_HOF_SOUSIZ As Integer = 56

    Private Const DEF_HOF_AVIREF As Integer = 40
    Private Const DEF_HOF_JPGSTA As Integer = 0
    Private Const DEF_HOF_JPGSIZ As Integer = 4
    Private Const DEF_HOF_JPGIND As Integer = 8
    Private Const DEF_HOF_JPGTIM As Integer = 32
    Private Const DEF_HOF_JPGSET As Integer = 216
    Private Const DEF_HOF_JPGEET As Integer = 264
    Private Const DEF_HOF_JPGREF As Integer = 96
    Private Const DEF_HOF_RECMOD As Integer = 391
    Private Const DEF_HOF_RECAUD As Integer = 392
    Private Const DEF_HOF_SPDMAX As Integer = 464
    Private Const DEF_HOF_GMAX_X As Integer = 466
    Private Const DEF_HOF_GMAX_Y As Integer = 468
    Private Const DEF_HOF_GMAX_Z As Integer = 470
    Private Const DEF_HOF_SHOCNT As Integer = 484
    Private Const DEF_HOF_SWTCNT As Integer = 486
    Private Const DEF_HOF_SAFCNT As Integer = 487
    Private Const DEF_HOF_SHOCTD As Integer = 96
    Private Const DEF_HOF_SMACTD As Integer = 97
    Private Const DEF_HOF_SWTCTD As Integer = 98
    Private Const DEF_HOF_SAFCTD As Integer = 99
    Private Const DEF_HOF_SPDCTD As Integer = 100
    Private Const DEF_HOF_DTMCTD As Integer = 101
    Private Const DEF_HOF_QUPCTD As Integer = 102
    Private Const DEF_HOF_QDWCTD As Integer = 103
    Private Const DEF_HOF_QBRCTD As Integer = 103
    Private Const DEF_HOF_EXTCTD As Integer = 104
    Private Const DEF_HOF_IMTUKARE As Integer = 105
    Private Const DEF_HOF_IMNEMUKE As Integer = 106
    Private Const DEF_HOF_IMEYECLOSE As Integer = 107
    Private Const DEF_HOF_IMSLEEP As Integer = 108
    Private Const DEF_HOF_IMOPERATE As Integer = 109
    Private Const DEF_HOF_IMOUTSIDE As Integer = 110
    Private Const DEF_HOF_IMDRVMONO As Integer = 111
    Private Const DEF_HOF_IMDRVTELP As Integer = 112
    Private Const DEF_HOF_IMNOTFACE As Integer = 113
    Private Const DEF_HOF_IMFMUPSTAT As Integer = 114
    Private Const DEF_HOF_IMFMUPCOMP As Integer = 115
    Private Const DEF_HOF_IMRESERVE1 As Integer = 116
    Private Const DEF_HOF_IMRESERVE2 As Integer = 117

    Private Const DEF_HOF_LMT84DCKRTEMPSENSOR As Integer = 118
    Private Const DEF_HOF_IMX7TEMPSENSOR As Integer = 119
    Private Const DEF_HOF_INPUTVOLTAGEMONITOR As Integer = 120

    Private Const DEF_HOF_DSMNEMUKE As Integer = 121
    Private Const DEF_HOF_DSMPOSTUR As Integer = 122
    Private Const DEF_HOF_DSMEYECLOSE As Integer = 123
    Private Const DEF_HOF_DSMDWNSIDE As Integer = 124
    Private Const DEF_HOF_DSMUPSIDE As Integer = 125
    Private Const DEF_HOF_DSMRIGSIDE As Integer = 126
    Private Const DEF_HOF_DSMLEFSIDE As Integer = 127
    Private Const DEF_HOF_DSMRESERVE As Integer = 128

    Private Const DEF_HOF_OPCAMERAVERSION As Integer = 192
    Private Const DEF_HOF_OPCAMERASIZE As Integer = 193

    'Header Member
    Private Const DEF_JCM_ENCTIM As Integer = 24
    Private Const DEF_JCM_EXTINP As Integer = 32
    Private Const DEF_JCM_RECTIM As Integer = 42
    Private Const DEF_JCM_DSPSPD As Integer = 52
    Private Const DEF_JCM_GPSIDO As Integer = 60
    Private Const DEF_JCM_GPSKEI As Integer = 72
    Private Const DEF_JCM_ACSENX As Integer = 86
    Private Const DEF_JCM_ACSENY As Integer = 88
    Private Const DEF_JCM_ACSENZ As Integer = 90
    Private Const DEF_JCM_GPSDIR As Integer = 381
    Private Const DEF_JCM_GPSSPD As Integer = 383
    Private Const DEF_JCM_WKLLOG As Integer = 100
    Private Const DEF_JCM_WKRLOG As Integer = 102

    Private Const DEF_LEN_AVIHEAD As Integer = &H1FC

    Private Const DEF_AVH_AVISIZ As Integer = 4
    Private Const DEF_AVH_HDRLSZ As Integer = 16
    Private Const DEF_AVH_1FPUS1 As Integer = 32
    Private Const DEF_AVH_1FPUS2 As Integer = 128
    Private Const DEF_AVH_1SBMAX As Integer = 36
    Private Const DEF_AVH_ALLFRC As Integer = 48
    Private Const DEF_AVH_ALLFRC2 As Integer = 140
    Private Const DEF_AVH_STREAM As Integer = 56
    Private Const DEF_AVH_BUFSZ1 As Integer = 60
    Private Const DEF_AVH_BUFSZ2 As Integer = 144
    Private Const DEF_AVH_MOVSIZ As Integer = &H1F8


    Private Const DEF_AVI_FILE_SIZE As Integer = &H3200000
    Private Const DEF_AVI_FILE_SIZE_SW As Integer = &H880000
    Private Const DEF_AVI_HEAD_SIZE As Integer = &H200
    Private Const DEF_AVI_IDX1_SIZE As Integer = &H400000
    Private Const DEF_AVI_DATA_SIZE_EV As Integer = &H300000
    Private Const DEF_AVI_DATA_SIZE As Integer = &H1000000

    Private Const DEF_AVI_EXFILE_SIZE As Long = &H4000000L
    Private Const DEF_AVI_EXHEAD_SIZE As Integer = &H200
    Private Const DEF_AVI_EXIDX1_SIZE As Integer = &H2000000

    'Avi File  Managemant
    Public Const DEF_DIR_TMNAME As String = "prov\"
    Public Const DEF_DIR_TMP As String = "ApTemp\"
    Public Const DEF_DIR_SDTMP As String = "SdTemp\"
    ''' <summary>
    ''' PrSubSetSysData_Local builds the Al, Sw, Ev and Sp folder names from its own literals, so
    ''' renaming these constants does not change the folders it scans.
    ''' </summary>
    Public Const DEF_DIR_TMP_AL As String = "Al\"
    Public Const DEF_DIR_TMP_SW As String = "Sw\"
    Public Const DEF_DIR_TMP_EV As String = "Ev\"
    Public Const DEF_DIR_TMP_SP As String = "Sp\"
    Public Const DEF_DIR_TMP_PA As String = "Pa\"
    Public Const DEF_DIR_TMP_PE As String = "Pe\"

    Public Const DEF_OUT_FRAMERATE As Double = 22.00148365

    Public Const DEF_PLAYMODE_NORMAL As Integer = 0
    Public Const DEF_PLAYMODE_BURST As Integer = 1

    Public Const DEF_EXTIN_ACTIVE As Integer = 0

    'Basic Management File'
    Public Const DEF_AOF_GEN_SIZE_32 As Integer = 98816
    ''' <summary>
    ''' The general sizes equal a 512-byte block plus 24-byte records: 512 + 24 * 4096 = 98816 and
    ''' 512 + 24 * 32768 = 786944.
    ''' </summary>
    Public Const DEF_AOF_GEN_SIZE_64 As Integer = 786944
    Public Const DEF_AOF_FMD_CNT_32 As Integer = 4096
    Public Const DEF_AOF_FMD_CNT_64 As Integer = 32768  'DEF_AOF_FMD_CNT_32 * 4 * 2'
    Public Const DEF_AOF_ALL_SIZE As Integer = (1024 * 16)  '16Sector
    Public Const DEF_AOF_PAK_SIZE As Integer = (1024 * 16)  '16Sector

    ''' <summary>
    ''' These Integer constants come from Double products converted at compile time; each gives a
    ''' whole number here, for example 1024 * 3.5 = 3584, 1024 * 117.5 = 120320 and 1024 * 74.5 =
    ''' 76288.
    ''' </summary>
    Public Const DEF_SWI_EVT_SIZE As Integer = (1024 * 3.5)
    Public Const DEF_SHK_ALL_SIZE As Integer = (1024 * 31)
    Public Const DEF_SHK_PAK_SIZE As Integer = (1024 * 31)
    Public Const DEF_SPO_EVT_SIZE As Integer = (1024 * 2)

    Public Const DEF_TRL_NML_SIZE As Integer = (1024 * 117.5)
    Public Const DEF_TRL_EVT_SIZE As Integer = (1024 * 74.5)
    Public Const DEF_PRL_NML_SIZE As Integer = (1024 * 88)
    Public Const DEF_PRL_EVT_SIZE As Integer = (1024 * 74.5)

    ''' <summary>
    ''' The readers in this module write their results into Sys, and Sys.strRootDir must be set
    ''' before any read because every path here is built on it.
    ''' </summary>
    Public Sys As SystemData
    Public JpgComm() As JpgComment
    Public HdGraph As GraphData
    Public HdGraph_OUT As GraphData
    Public SetUp_PW As SetUp
    Public SetUp_PW_Set As SetUp

    Public intPWNGCnt As Integer
    Public intDspAbort As Integer

    ''' <summary>
    ''' A value of 0 selects System.sys; any other value selects System_b.sys.
    ''' </summary>
    Public intSystemFileNo As Integer

    Public DbDurat() As Double

    Public lngTotalTime_Local As Long
    Public intSetRecInfo As Integer
    Public intGrMaxG As Integer
    Public blnDataDamage As Boolean

    Public mBGW_Status As Integer
    Public mBGW_SubStatus As Integer
    Public mBGW_Data_Path As String

    Public mREP_Status As Integer

    Public mintModel As Integer
    Public mintPro4Model As Integer
    Public mintArea104 As Integer

    Private bytAvi() As Byte
    Private bytIdx1() As Byte
    Private bytIdx2() As Byte
    Private bytAviHead2() As Byte
    Private bytOutPut() As Byte

    Private intAvi_Next_Offset As Integer
    Private intIdx_Next_Offset As Integer
    Private intIdx2_Next_Offset As Integer
    Private intOutPut_Next_Offset As Integer
    Private intThumbnail_Next_Offset As Integer

    ''' <summary>
    ''' Each system-file read rebuilds this table, and its layout depends on the reader: 4096
    ''' records from byte 8176, or intRecFlMngDtCnt records from byte 496 on the model 4 path.
    ''' </summary>
    Private bytFileManage() As Byte

    Public arrEvSet() As Integer
    Public evCnt As intPreEvCnt

    Public ErrorNum As Integer

    ''' <summary>
    ''' PrFncReadSysData_Pr4 sizes its read from intTravelLogStart and takes its region bounds from
    ''' these start fields, so they must be set before it runs. While intTravelLogStart is 0, the
    ''' read is empty.
    ''' </summary>
    Public intRecInfoGenStart As Integer
    Public intRecInfoAllStart As Integer
    Public intRecInfoParkStart As Integer
    Public intSwEvInfoStart As Integer
    Public intShockEvInfoAllStart As Integer
    Public intShockEvInfoParkStart As Integer
    Public intSpdOverEvInfoStart As Integer
    Public intTravelLogStart As Integer
    Public intTravelEvLogStart As Integer
    Public intParkingLogStart As Integer
    Public intParkingEvLogStart As Integer
    Public intRecInfoGenSize As Integer
    Public intRecInfoGenWrCntAdr As Integer
    Public intRecInfoGenChkSumAdr As Integer
    Public intRecFlMngDtCnt As Integer


#Region "  System File Initialize"

    ''' <summary>
    ''' Routes by ID. Values of 10 and above go to the local-folder scan, which leaves
    ''' strPersonalDir pointing at the scanned folder. Below 10 the system file is read and
    ''' strPersonalDir is reset to Nothing afterwards. When mintModel is 4, IDs 0 and 6 go to the
    ''' full parser; otherwise only ID 0 does. Every other ID goes to the targeted parser.
    ''' </summary>
    Public Sub PuSubReadSystemFile(pintID As Integer)

        Dim tmpBuf As Byte()

        If pintID >= 10 Then
            PrSubSetSysData_Local(pintID)

        Else
            If mintModel = 4 Then
                tmpBuf = PrFncReadSysData_Pr4(pintID)

                If pintID = 0 Or pintID = 6 Then
                    PrSubSetSysData_All_Pr4(tmpBuf, pintID)
                Else
                    PrSubSetSysData_Trg(tmpBuf, pintID)
                End If

            Else
                tmpBuf = PrFncReadSysData(pintID)

                If pintID = 0 Then
                    PrSubSetSysData_All(tmpBuf)
                Else
                    PrSubSetSysData_Trg(tmpBuf, pintID)
                End If

            End If

            ' Cleared only on the system-file path; the local path sets this field to the folder
            ' it scanned.
            Sys.strPersonalDir = Nothing

        End If

        Return

    End Sub
    ''' <summary>
    ''' Builds the chapter list from the subfolders of one folder under Sys.strRootDir. ID 11 uses
    ''' Sw, 12 uses Ev, 13 uses Sp, and 10 or any other value uses Al. Only subfolders accepted by
    ''' PrFncGetDirTitle are kept, and each kept chapter gets its per-chapter Sys arrays sized to
    ''' the new count.
    ''' </summary>
    Private Sub PrSubSetSysData_Local(pintID As Integer)

        Dim strDirPath As String = Nothing
        Dim intCntChapter As Integer = 0
        Dim strDirInfo() As String
        Dim i As Integer
        Dim tmpStr As String
        Dim arrTmp() As String
        Dim intCntAlChapter As Integer

        Select Case pintID
            Case 10
                strDirPath = Sys.strRootDir & "Al"

            Case 11
                strDirPath = Sys.strRootDir & "Sw"

            Case 12
                strDirPath = Sys.strRootDir & "Ev"

            Case 13
                strDirPath = Sys.strRootDir & "Sp"

            Case Else
                strDirPath = Sys.strRootDir & "Al"

        End Select

        ' A missing folder gives zero chapters and clears structFileNo, leaving the other Sys
        ' arrays as they were.
        If PuFncDirExist(strDirPath) = False Then
            Sys.intCountChapter = 0
            Sys.structFileNo = Nothing
            Return
        End If

        strDirInfo = PuFncGetDirName(strDirPath, False, intCntChapter)

        intCntAlChapter = 0
        ' With no subfolders the upper bound is -1, which gives an empty array, and the loop below
        ' runs zero times.
        ReDim arrTmp((intCntChapter - 1))

        ' Rejected folders leave no gaps. If five folders are found and the second fails,
        ' arrTmp(0) to arrTmp(3) hold the other four in order and intCntAlChapter ends at 4.
        For i = 0 To (intCntChapter - 1)
            tmpStr = PrFncGetDirTitle(strDirInfo(i))

            If tmpStr <> Nothing Then
                arrTmp(intCntAlChapter) = tmpStr
                intCntAlChapter = intCntAlChapter + 1
            End If
        Next

        If intCntChapter <> intCntAlChapter Then
            intCntChapter = intCntAlChapter
        End If

        With Sys
            .strPersonalDir = strDirPath & "\"
            .intCountChapter = intCntChapter

            If .intCountChapter > 0 Then
                ReDim .intMkComp((.intCountChapter - 1))
                ReDim .intMkSaveNo((.intCountChapter - 1))
                ReDim .intCameraMode((.intCountChapter - 1))

                ReDim .strAllTitle((.intCountChapter - 1))
                ReDim .structEncTime(1, (.intCountChapter - 1))
                ReDim .structFileNo(1, (.intCountChapter - 1))

                ReDim .dblEventGMax((.intCountChapter - 1))
                ReDim .intEventSMax((.intCountChapter - 1))
                ReDim .intEventMode((.intCountChapter - 1))
                ReDim .strEventTime((.intCountChapter - 1))

                ReDim .intCheckSave((.intCountChapter - 1))


                If pintID = 0 Then
                    .structOfsAdr = Nothing
                    .structIdxAdr = Nothing
                    .structJpgSiz = Nothing
                Else
                    ReDim .structOfsAdr(1, (.intCountChapter - 1))
                    ReDim .structIdxAdr(1, (.intCountChapter - 1))
                    ReDim .structJpgSiz(1, (.intCountChapter - 1))
                End If
                ' Only titles and intMkComp get values here. The other arrays keep the zero or
                ' Nothing defaults from ReDim until the .bas reads below run.
                For i = 0 To (.intCountChapter - 1)
                    .strAllTitle(i) = arrTmp(i)
                    .intMkComp(i) = 1
                Next

            Else
                ' With no accepted chapters the earlier arrays keep their old contents and only
                ' structFileNo is cleared.
                .structFileNo = Nothing

            End If
        End With

        ' ID 10 skips the .bas reads. Any ID above 10 performs them, including IDs above 13 that
        ' scanned the Al folder. Substring(0, 14) cannot fail here because PrFncGetDirTitle
        ' accepts only titles of at least 14 characters.
        If pintID > 10 Then
            For i = 0 To (Sys.intCountChapter - 1)

                ' For a chapter titled ABCDEFGHIJKLMNOP under Sw, this gives Sys.strRootDir &
                ' "Sw\ABCDEFGHIJKLMNOP\ABCDEFGHIJKLMN_0_0.bas".
                tmpStr = Sys.strPersonalDir & Sys.strAllTitle(i) & "\" & Sys.strAllTitle(i).Substring(0, 14) & "_0_0.bas"

                PuSubReadSubData_Trg(tmpStr, i)

            Next

        End If

        Return

    End Sub
    ''' <summary>
    ''' Returns the last path segment when the folder qualifies, else Nothing. If the path has no
    ''' backslash, LastIndexOf gives -1 and the whole string becomes the title.
    ''' </summary>
    Private Function PrFncGetDirTitle(pstrDirPath As String) As String

        Dim intStart As Integer
        Dim TitleStr As String
        Dim tmpName As String = Nothing
        Dim tmpStr As String

        intStart = pstrDirPath.LastIndexOf("\")
        TitleStr = pstrDirPath.Substring(intStart + 1)

        tmpName = Nothing

        ' A folder counts only if it holds jpg\Tr0001.jpg plus the .avi, .bas and .dat files named
        ' from its first 14 characters and "_0_0". Dir returns an empty string for a missing file,
        ' so any absence leaves the result Nothing. A name shorter than 14 characters is not
        ' counted either.
        tmpStr = Dir(pstrDirPath & "\jpg\Tr0001.jpg")
        If tmpStr = "Tr0001.jpg" AndAlso TitleStr.Length >= 14 Then
            tmpStr = Dir(pstrDirPath & "\" & TitleStr.Substring(0, 14) & "_0_0.avi")
            If tmpStr = TitleStr.Substring(0, 14) & "_0_0.avi" Then
                tmpStr = Dir(pstrDirPath & "\" & TitleStr.Substring(0, 14) & "_0_0.bas")
                If tmpStr = TitleStr.Substring(0, 14) & "_0_0.bas" Then
                    tmpStr = Dir(pstrDirPath & "\" & TitleStr.Substring(0, 14) & "_0_0.dat")
                    If tmpStr = TitleStr.Substring(0, 14) & "_0_0.dat" Then
                        tmpName = TitleStr
                    End If
                End If
            End If
        End If

        PrFncGetDirTitle = tmpName

    End Function

    ''' <summary>
    ''' Reads the first DEF_POF_START bytes of the selected system file and returns one region by
    ''' ID. ID 0 returns up to DEF_SOF_START, 1 up to DEF_EOF_START, 2 up to DEF_OOF_START, and 3 to
    ''' the end of the read. ID 4, or any ID without a Case, keeps the initial bounds and returns
    ''' the whole read.
    ''' </summary>
    Private Function PrFncReadSysData(pID As Integer) As Byte()
        Dim tmpAdr As Integer
        Dim intSize As Integer
        Dim tmpState As Integer
        Dim strSysName As String
        Dim tmpBuf As Byte()
        Dim tmpbuf2 As Byte()

        '----------------'
        '### Read Buff ###'

        If intSystemFileNo = 0 Then
            strSysName = DEF_FNAME_SYS_FILE
        Else
            strSysName = DEF_FNAME_SYSBFILE
        End If

        tmpAdr = 0
        ' intSize is a last index, so the buffer below holds 143360 bytes, offsets 0 through
        ' &H22FFF.
        intSize = mdlAvi.DEF_POF_START - 1
        tmpState = intSize

        ReDim tmpBuf(intSize - tmpAdr)

        Try

            ' Any exception from opening or reading the file reaches the Catch, whose End
            ' statement stops the whole application instead of returning.
            tmpBuf = mdlAvi.PrFncFileRead(Sys.strRootDir & strSysName, tmpAdr, tmpBuf.Length)

        Catch ex As Exception
            End
        End Try

        ' For ID 1, tmpAdr = &H1A000 (106496) and tmpState = &H1ADFF (110079), so 3584 bytes are
        ' returned.
        Select Case pID
            Case 0
                tmpAdr = 0
                tmpState = DEF_SOF_START - 1

            Case 1
                tmpAdr = mdlAvi.DEF_SOF_START
                tmpState = mdlAvi.DEF_EOF_START - 1

            Case 2
                tmpAdr = mdlAvi.DEF_EOF_START
                tmpState = mdlAvi.DEF_OOF_START - 1

            Case 3
                tmpAdr = mdlAvi.DEF_OOF_START
                tmpState = intSize

            Case 4

        End Select

        ReDim tmpbuf2(tmpState - tmpAdr)

        ' The copy length is tmpState - tmpAdr + 1, which fills the ReDim'd array through its last
        ' element.
        Buffer.BlockCopy(tmpBuf, tmpAdr, tmpbuf2, 0, tmpState - tmpAdr + 1)

        PrFncReadSysData = tmpbuf2

        ' ReDim takes an upper bound, so the array has 98305 elements. The copy fills the first
        ' 98304 from byte 8176 and the last one stays zero.
        ReDim bytFileManage(DEF_AOF_FLSIZ * DEF_AOF_FMD_CNT_32)
        Buffer.BlockCopy(tmpBuf, DEF_AOF_FLADR, bytFileManage, 0, DEF_AOF_FLSIZ * DEF_AOF_FMD_CNT_32)

        tmpBuf = Nothing
        tmpBuf = Nothing
        tmpbuf2 = Nothing
        tmpbuf2 = Nothing

    End Function

    ''' <summary>
    ''' Follows the same flow as PrFncReadSysData, but the read length and region bounds come from
    ''' the module-level start fields rather than constants. IDs 0 and 6 both return from byte 0
    ''' through intRecInfoParkStart + 16384 - 1. IDs 1, 2, 3 and 7 each return one fixed-size event
    ''' block. IDs 4, 5 or any other ID return the whole read.
    ''' </summary>
    Private Function PrFncReadSysData_Pr4(pID As Integer) As Byte()
        Dim tmpAdr As Integer
        Dim intSize As Integer
        Dim tmpState As Integer
        Dim strSysName As String
        Dim tmpBuf As Byte()
        Dim tmpbuf2 As Byte()

        '----------------'
        '### Read Buff ###'

        If intSystemFileNo = 0 Then
            strSysName = DEF_FNAME_SYS_FILE
        Else
            strSysName = DEF_FNAME_SYSBFILE
        End If

        tmpAdr = 0
        ' Every region chosen below must end before intTravelLogStart. Otherwise Buffer.BlockCopy
        ' throws an ArgumentException, because the source buffer is only intTravelLogStart bytes
        ' long.
        intSize = intTravelLogStart - 1
        tmpState = intSize

        ReDim tmpBuf(intSize - tmpAdr)

        Try

            tmpBuf = mdlAvi.PrFncFileRead(Sys.strRootDir & strSysName, tmpAdr, tmpBuf.Length)

        Catch ex As Exception
            End
        End Try

        ' For example, ID 1 with intSwEvInfoStart = 20000 returns bytes 20000 through 23583, which
        ' is DEF_SWI_EVT_SIZE or 3584 bytes.
        Select Case pID
            Case 0
                tmpAdr = 0
                tmpState = intRecInfoParkStart + DEF_AOF_PAK_SIZE - 1

            Case 1
                tmpAdr = intSwEvInfoStart
                tmpState = intSwEvInfoStart + DEF_SWI_EVT_SIZE - 1

            Case 2
                tmpAdr = intShockEvInfoAllStart
                tmpState = intShockEvInfoAllStart + DEF_SHK_ALL_SIZE - 1

            Case 3
                tmpAdr = intSpdOverEvInfoStart
                tmpState = intSpdOverEvInfoStart + DEF_SPO_EVT_SIZE - 1

            Case 4

            Case 5

            Case 6
                tmpAdr = 0
                tmpState = intRecInfoParkStart + DEF_AOF_PAK_SIZE - 1

            Case 7
                tmpAdr = intShockEvInfoParkStart
                tmpState = intShockEvInfoParkStart + DEF_SHK_PAK_SIZE - 1

        End Select

        ReDim tmpbuf2(tmpState - tmpAdr)

        Buffer.BlockCopy(tmpBuf, tmpAdr, tmpbuf2, 0, tmpState - tmpAdr + 1)

        PrFncReadSysData_Pr4 = tmpbuf2

        ' Here the table starts at offset 496 and its record count comes from intRecFlMngDtCnt,
        ' which must be set first. With a count of 0 nothing is copied.
        ReDim bytFileManage(24 * intRecFlMngDtCnt)
        Buffer.BlockCopy(tmpBuf, 496, bytFileManage, 0, 24 * intRecFlMngDtCnt)

        tmpBuf = Nothing
        tmpBuf = Nothing
        tmpbuf2 = Nothing
        tmpbuf2 = Nothing

    End Function

    ''' <summary>
    ''' Opens the file read-only, seeks to pintStart and makes a single Read call for up to
    ''' pintGetSize bytes. The array is new, so any byte the one Read does not deliver, including
    ''' bytes past the end of the file, stays zero. Exceptions from opening the file pass to the
    ''' caller.
    ''' </summary>
    Private Function PrFncFileRead(pstrFleName As String, pintStart As Integer, pintGetSize As Integer) As Byte()

        Dim tmpFileData As FileStream = New FileStream(pstrFleName, FileMode.Open, FileAccess.Read)

        Dim tmpIntArray As Integer

        Dim tmpbuf2 As Byte()

        ' A pintGetSize of 0 gives an upper bound of -1, which means an empty array and a
        ' zero-byte read.
        ReDim tmpbuf2(pintGetSize - 1)

        tmpFileData.Seek(pintStart, SeekOrigin.Begin)

        tmpIntArray = tmpFileData.Read(tmpbuf2, 0, tmpbuf2.Length)
        tmpFileData.Close()

        ' A zero-byte read leaves the array all zero, and the Clear keeps it that way.
        If tmpIntArray = 0 Then
            Array.Clear(tmpbuf2, 0, tmpbuf2.Length)
        End If

        PrFncFileRead = tmpbuf2

        tmpbuf2 = Nothing
        tmpbuf2 = Nothing

    End Function

#End Region


End Module
