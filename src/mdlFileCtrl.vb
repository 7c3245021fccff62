' Helpers for file, folder, drive and window work in a Windows Forms program: the startup path,
' drive capacity, folder listing, copying, sizing and deletion, single-file copy, move and delete,
' fixed-width hex text, a routine that toggles a form's title-bar style through Win32 window
' styles, and media eject through DeviceIoControl. Apart from constants, the methods share no
' state. CopyDirectory_All calls CopyDirectory for each level and then recurses. PuFncChkFreeArea
' measures a folder through PuFncGetDirSize and PrFncGetDirectorySize, then empties it with
' PuSubDlDir and PuSubMkDir. Eject issues its device requests in a fixed order on a single volume
' handle.
Imports System.Runtime.InteropServices

Module mdlFileCtrl

    '--------------------------------------------------------------------------------------------
    'タイトルバー
    '--------------------------------------------------------------------------------------------
    Private Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    ''' <summary>
    ''' Both window-long calls use the ANSI entry points and take the handle as a 32-bit Integer,
    ''' which is why sTitleReleace2 passes Handle.ToInt32.
    ''' </summary>
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer) As Integer
    Private Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
    Private Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Integer) As Integer
    Private Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef Destination As Byte, ByVal Source As Byte, ByVal Length As Integer)

    '--------------------------------------------------------------------------------------------
    '定数定義
    '--------------------------------------------------------------------------------------------
    ' Win32API定数
    Private Const GENERIC_READ As Integer = &H80000000
    Private Const OPEN_EXISTING As Integer = 3
    Private Const FILE_SHARE_READ As Integer = 1
    ''' <summary>
    ''' Eject uses these codes in a fixed sequence: lock the volume, dismount it, lift the removal
    ''' prevention, then eject the media. Each step runs only after the previous one returned True.
    ''' </summary>
    Private Const FSCTL_LOCK_VOLUME As Integer = &H90018
    Private Const FSCTL_DISMOUNT_VOLUME As Integer = &H90020
    Private Const IOCTL_STORAGE_EJECT_MEDIA As Integer = &H2D4808
    Private Const IOCTL_STORAGE_LOAD_MEDIA As Integer = &H2D480C
    Private Const IOCTL_STORAGE_MEDIA_REMOVAL As Integer = &H2D4804

    ' Win32API変数
    Private ReadOnly INVALID_HANDLE_VALUE As IntPtr = New IntPtr(-1)

    ' GetDriveType関数の戻り値
    Private Const DRIVE_UNKNOWN As Integer = 0
    Private Const DRIVE_NO_ROOT_DIR As Integer = 1
    Private Const DRIVE_REMOVABLE As Integer = 2
    Private Const DRIVE_FIXED As Integer = 3
    Private Const DRIVE_REMOTE As Integer = 4
    Private Const DRIVE_CDROM As Integer = 5
    Private Const DRIVE_RAMDISK As Integer = 6

    ''' <summary>
    ''' Closing fragment of an HTML page. It starts with "];" and the end of a CDATA-wrapped script,
    ''' so it has to be appended right after text that has opened a script block and an array
    ''' literal. The body wires the onLoad/onUnLoad handlers and holds a full-width, 258-pixel-high
    ''' div named map_canvas.
    ''' </summary>
    Public Const DEF_HTML_END As String = _
        "];" & ControlChars.NewLine & _
        "   //]]>" & ControlChars.NewLine & _
        ControlChars.Tab & "</script>" & ControlChars.NewLine & _
        ControlChars.Tab & "</head>" & ControlChars.NewLine & _
        ControlChars.Tab & "<body bgcolor=""#000000"" onload=""onLoad()"" onunload=""onUnLoad()"">" & ControlChars.NewLine & _
        ControlChars.Tab & ControlChars.Tab & "<div id=""map_canvas"" style=""width:100%; height:258px;"" scroll=""no""></div>" & ControlChars.NewLine & _
        ControlChars.Tab & "</body>" & ControlChars.NewLine & _
        ControlChars.Tab & "</html>" & ControlChars.NewLine

    '----------------------------------------------------------------------------------------------
    'プロジェクト起動パス取得
    '----------------------------------------------------------------------------------------------
    Public Function PuFncAppPath() As String

        Dim lstrFncPath As String

        ' Returns the startup folder with exactly one trailing backslash so callers can append a
        ' file name directly. For example, C:\App becomes C:\App\, and C:\App\ is left as it is.
        lstrFncPath = Application.StartupPath
        '末尾がパス区切り開業に該当する場合
        If Right(lstrFncPath, 1) = "\" Then
            'そのまま返す
            PuFncAppPath = lstrFncPath
        Else
            '末尾に付与
            PuFncAppPath = lstrFncPath & "\"
        End If
    End Function

    '----------------------------------------------------------------------------------------------
    'ドライブの空き容量/全体容量を取得
    '----------------------------------------------------------------------------------------------
    Public Function PuFncGetDrvFree(ByVal pDrive As String, ByVal pId As Integer) As String

        ' pDrive goes straight to DriveInfo, so it must name a drive such as "C" or "C:\". All
        ' sizes are byte counts converted to strings.
        Dim ldriFnc As New System.IO.DriveInfo(pDrive)

        ' pId selects the output: 1 gives the total size, 2 gives the space available to the
        ' current user, and any other value gives "free/total", e.g. "1000/4000".
        If pId = 1 Then
            PuFncGetDrvFree = CStr(ldriFnc.TotalSize)
        ElseIf pId = 2 Then
            PuFncGetDrvFree = CStr(ldriFnc.AvailableFreeSpace)
        Else
            PuFncGetDrvFree = CStr(ldriFnc.AvailableFreeSpace) & "/" & CStr(ldriFnc.TotalSize)
        End If

    End Function

    ' ------------------------------------------------
    ' フォルダの配下全てのフォルダ名を取得
    ' pstrPath   :対象となるフォルダパス
    ' pblnAll    :再帰的に対象とするか
    ' pintDirCnt :ディレクトリ数格納参照渡し
    Public Function PuFncGetDirName(ByVal pstrPath As String _
                                  , ByVal pblnAll As Boolean _
                                  , ByRef pintDirCnt As Integer _
                                  ) As String()

        Dim plstFolder As String() = Nothing

        ' 配下のフォルダのフォルダ名(パス)文字列配列を取得
        If pblnAll Then
            ' With pblnAll the search descends through every nesting level; otherwise only direct
            ' children are returned. Both forms return full paths, not bare names.
            plstFolder = System.IO.Directory.GetDirectories(pstrPath, "*", System.IO.SearchOption.AllDirectories)
        Else
            plstFolder = System.IO.Directory.GetDirectories(pstrPath, "*")
        End If

        ' フォルダ数を取得
        pintDirCnt = plstFolder.Length

        ' pintDirCnt has already been set to this array's length, so a folder with no subfolders
        ' gives 0 and an empty array.
        PuFncGetDirName = plstFolder

    End Function

    ''' <summary>
    ''' Delegates to the VB runtime copy, which shows the shell's progress and error dialogs. With
    ''' UICancelOption.DoNothing, a user cancel ends the copy without raising an exception.
    ''' </summary>
    Public Sub PuSubCopyFolder(ByVal pstrCopyFrom As String, ByVal pstrCopyTo As String)

        My.Computer.FileSystem.CopyDirectory(pstrCopyFrom, pstrCopyTo, FileIO.UIOption.AllDialogs, FileIO.UICancelOption.DoNothing)

    End Sub
    ''' <summary>
    ''' Copies only the files directly inside pstrSourcePath, never its subfolders;
    ''' CopyDirectory_All supplies the recursion. When the destination is missing it is created and
    ''' the overwrite flag is forced on, since nothing there can clash.
    ''' </summary>
    Public Sub CopyDirectory(ByVal pstrSourcePath As String _
                           , ByVal pstrDestPath As String _
                           , ByVal pblnOverwrite As Boolean)

        ' フォルダの場合
        If Not System.IO.Directory.Exists(pstrDestPath) Then
            ' コピー先のフォルダが存在しない場合に作成する
            System.IO.Directory.CreateDirectory(pstrDestPath)
            ' The new folder takes the source folder's attributes, such as Hidden or ReadOnly,
            ' before any file is copied into it.
            System.IO.File.SetAttributes(pstrDestPath, System.IO.File.GetAttributes(pstrSourcePath))
            pblnOverwrite = True

        End If

        ' 配下のファイルをコピー
        ' 上書きの場合
        If (pblnOverwrite) Then
            ' 配下のファイルのコピー(上書き)
            Dim files As String() = System.IO.Directory.GetFiles(pstrSourcePath)
            For Each file In files
                Dim destPath As String = System.IO.Path.Combine(pstrDestPath, System.IO.Path.GetFileName(file))
                ' In overwrite mode, any same-named file in the destination is replaced.
                System.IO.File.Copy(file, destPath, True)
            Next file
        Else
            '上書きしない場合は存在しない場合のみコピー
            ' 配下のファイルのコピー
            Dim files As String() = System.IO.Directory.GetFiles(pstrSourcePath)
            ' Without overwrite, files already in the destination are left untouched and only
            ' missing ones are copied. A rerun therefore adds new files but keeps older copies of
            ' changed ones.
            For Each file In files
                ' コピー先のパスを取得
                ' ファイルパスを取得
                Dim destPath As String = System.IO.Path.Combine(pstrDestPath, _
                       System.IO.Path.GetFileName(file))

                ' ファイルがコピー先に存在しない場合コピーを行う
                If Not System.IO.File.Exists(destPath) Then
                    ' コピーを行う
                    System.IO.File.Copy(file, destPath, False)
                Else
                    ' ファイルがコピー先に存在する場合
                    ' コピーを行わない
                End If
            Next file
        End If

    End Sub
    ' ------------------------------------------------
    ' フォルダをコピー
    ' pstrSourcePath:コピー元フォルダパス
    ' pstrDestPath  :コピー先フォルダパス
    Public Sub CopyDirectory_All(ByVal pstrSourcePath As String _
                               , ByVal pstrDestPath As String)
        ' Overwrite is always on here, so every pass replaces existing files at every level.
        Dim pblnOverwrite = True

        ' The files of the current level are copied first. This call also creates the destination
        ' folder before the loop below descends into it.
        CopyDirectory(pstrSourcePath, pstrDestPath, pblnOverwrite)

        ' 配下のフォルダに対し再帰呼び出し
        Dim subdirs As String() = System.IO.Directory.GetDirectories(pstrSourcePath)
        For Each subdir In subdirs
            ' Each subfolder maps to the same name under the destination. For example, source
            ' C:\a\b with destination D:\x copies into D:\x\b. Recursion continues depth-first
            ' until a folder has no subfolders.
            Dim nextPath = System.IO.Path.Combine(pstrDestPath, System.IO.Path.GetFileName(subdir))
            CopyDirectory_All(subdir, nextPath)
        Next subdir
    End Sub
    '----------------------------------------------------------------------------------------------
    'ファイル容量チェック（バッファは除く）
    '----------------------------------------------------------------------------------------------
    Public Function PuFncChkFreeArea(ByVal pstrPath As String, ByVal pintFree As Integer) As Boolean

        ' Stays False, and the folder is left alone, while its size is below the limit.
        PuFncChkFreeArea = False

        ' pintFree is a size in megabytes. The byte total from PuFncGetDirSize is divided by
        ' 1,048,576 and CInt rounds half to even. For example, 5,767,168 bytes is 5.5 MB and
        ' rounds to 6, so with pintFree = 6 the folder counts as full.
        If Val(CInt(CLng(PuFncGetDirSize(pstrPath)) / (1024 * 1024)).ToString) >= pintFree Then

            ' Once the limit is reached, the folder and everything below it is deleted, then
            ' recreated empty at the same path after an 80 ms pause, so later writes to that path
            ' still find the folder.
            PuSubDlDir(pstrPath)
            System.Threading.Thread.Sleep(80)
            PuSubMkDir(pstrPath)

            PuFncChkFreeArea = True

        End If

    End Function
    '----------------------------------------------------------------------------------------------
    'フォルダサイズ取得
    '----------------------------------------------------------------------------------------------
    Public Function PuFncGetDirSize(ByVal pstrPath As String) As String

        ' Returns the total bytes of all files in the folder tree as a decimal string;
        ' PuFncChkFreeArea converts it back to a number.
        PuFncGetDirSize = PrFncGetDirectorySize(New IO.DirectoryInfo(pstrPath)).ToString()

    End Function
    '----------------------------------------------------------------------------------------------
    'DirSize内部処理関数
    '----------------------------------------------------------------------------------------------
    Private Function PrFncGetDirectorySize(ByVal dirInfo As System.IO.DirectoryInfo) As Long

        Dim folderSize As Long = 0
        Dim filInfo As System.IO.FileInfo

        Dim dirInfos As System.IO.DirectoryInfo

        ' Adds up the file lengths at this level, then adds each subfolder's total through
        ' recursion, so the result covers the whole tree. An empty folder returns 0.
        For Each filInfo In dirInfo.GetFiles()
            folderSize += filInfo.Length
        Next

        For Each dirInfos In dirInfo.GetDirectories()
            folderSize += PrFncGetDirectorySize(dirInfos)
        Next

        PrFncGetDirectorySize = folderSize

    End Function
    '----------------------------------------------------------------------------------------------
    'フォルダ存在チェック
    '----------------------------------------------------------------------------------------------
    Public Function PuFncDirExist(ByVal pPath As String) As Boolean

        If System.IO.Directory.Exists(pPath) Then
            PuFncDirExist = True
        Else
            PuFncDirExist = False
        End If

    End Function
    '----------------------------------------------------------------------------------------------
    'フォルダ作成
    '----------------------------------------------------------------------------------------------
    Public Sub PuSubMkDir(ByVal pPath As String)

        ' CreateDirectory also creates any missing parent folders and does nothing if the folder
        ' already exists.
        System.IO.Directory.CreateDirectory(pPath)

    End Sub
    '----------------------------------------------------------------------------------------------
    'フォルダ削除（サブフォルダも含む）
    '----------------------------------------------------------------------------------------------
    Public Sub PuSubDlDir(ByVal pPath As String)

        ' The True argument deletes all files and subfolders as well. Without it, a non-empty
        ' folder would make the call fail.
        System.IO.Directory.Delete(pPath, True)

    End Sub
    '----------------------------------------------------------------------------------------------
    'ファイル存在チェック
    '----------------------------------------------------------------------------------------------
    Public Function PuFncFileExist(ByVal pPath As String) As Boolean

        If System.IO.File.Exists(pPath) Then
            PuFncFileExist = True
        Else
            PuFncFileExist = False
        End If

    End Function
    '----------------------------------------------------------------------------------------------
    'ファイル削除
    '----------------------------------------------------------------------------------------------
    Public Sub PuSubDlFile(ByVal pPath As String)

        System.IO.File.Delete(pPath)

    End Sub
    '----------------------------------------------------------------------------------------------
    'ファイル複製
    '----------------------------------------------------------------------------------------------
    Public Sub PuSubCpFile(ByVal pPath1 As String, ByVal pPath2 As String)

        ' An existing file at pPath2 is overwritten.
        System.IO.File.Copy(pPath1, pPath2, True)

    End Sub
    '----------------------------------------------------------------------------------------------
    'ファイル移動
    '----------------------------------------------------------------------------------------------
    Public Sub PuSubMvFile(ByVal pPath1 As String, ByVal pPath2 As String)

        ' The move happens only when the destination is free. If pPath2 exists, nothing is moved,
        ' the source file stays where it is, and no error is raised.
        If Not System.IO.File.Exists(pPath2) Then

            System.IO.File.Move(pPath1, pPath2)

        End If

    End Sub
    '----------------------------------------------------------------------------------------------
    'HEX変換
    '----------------------------------------------------------------------------------------------
    Public Function Hex8(ByVal pVal As Integer) As String

        ' Hex gives at most eight digits for an Integer, and a negative value gives the full
        ' eight-digit two's-complement form. Padding with seven zeros and taking the right eight
        ' fixes the width: 255 gives "FF", then "0000000FF", then "000000FF".
        Hex8 = Right("0000000" & Hex(pVal), 8)

    End Function
    ''' <summary>
    ''' Toggles the caption-and-border style bits of a form's window and changes its outer size by
    ''' the frame and title-bar metrics in the same direction. Calling it again flips the bits back
    ''' and undoes the size change.
    ''' </summary>
    Public Sub sTitleReleace2(ByRef myForm As Form, Optional ByVal blnMenu As Boolean = False)
        Dim t As Integer
        Dim FBtype As Short
        Dim pw As Integer
        Dim ph As Integer
        Dim mo As Integer
        Dim mt As Integer
        Dim h1 As Integer

        With myForm '引数.Frm に基づいた With 文の開始
            ' FormBorderStyle values are 0 None, 1 FixedSingle, 2 Fixed3D, 3 FixedDialog, 4
            ' Sizable, 5 FixedToolWindow and 6 SizableToolWindow.
            FBtype = .FormBorderStyle  '枠スタイル格納（1～6）
            If FBtype = 0 Then  'フォームではないのでExit
                ' A borderless form is left alone unless blnMenu is True. In that case it is
                ' handled like FixedSingle, so it can be given a title bar.
                If Not blnMenu Then GoTo Exit_Sub Else FBtype = 1
            ElseIf ((Not .ControlBox) And (Len(.Text) = 0)) Then
                'ｺﾝﾄﾛｰﾙﾎﾞｯｸｽ=false かつ タイトルなし -> Exit
                GoTo Exit_Sub
            End If
            pw = .Width
            ph = .Height
            ' The style is read with index -16, and the xor flips the bits the code's comments
            ' name as &HC00000. A window that had both bits loses them, and one that had neither
            ' gains them.
            mt = GetWindowLong(.Handle.ToInt32, -16)
            mt = mt Xor &HC00000
            ' Fixed frames (1, 5) take their frame size from a single pair of system metrics,
            ' while sizable ones (4, 6) use the difference between two pairs. Fixed3D and
            ' FixedDialog get no frame adjustment, so mo and h1 stay 0.
            Select Case FBtype
                Case 1, 5   '標準,ツール枠の時
                    mo = GetSystemMetrics(7)
                    h1 = GetSystemMetrics(8)
                    ' After the xor, both bits set means the frame is being added, so the window
                    ' grows by twice the frame on each axis. Otherwise it shrinks by the same
                    ' amount.
                    If (mt And &HC00000) = &HC00000 Then '&hC00000=WS_SIZEBOX or WS_BORDER
                        pw = pw + mo * 2
                        ph = ph + mo * 2
                    Else
                        pw = pw - mo * 2
                        ph = ph - mo * 2
                    End If
                Case 4, 6
                    mo = GetSystemMetrics(32) - GetSystemMetrics(7)
                    h1 = GetSystemMetrics(33) - GetSystemMetrics(8)
                    If (mt And &HC00000) = &HC00000 Then '&hC00000=WS_SIZEBOX or WS_BORDER
                        pw = pw + mo * 2
                        ph = ph + h1 * 2
                    Else
                        pw = pw - mo * 2
                        ph = ph - h1 * 2
                    End If
            End Select

            ' The title-bar height comes from one metric for normal frames (1, 3, 4) and another
            ' for tool windows (5, 6). Fixed3D leaves t at 0.
            Select Case FBtype
                Case 1, 3, 4 'タイトルバー位置
                    t = GetSystemMetrics(4)
                Case 5, 6
                    t = GetSystemMetrics(51)
            End Select
            ' Worked example for a sizable frame with mo = 3, h1 = 3 and t = 23: a 300 x 200
            ' window whose bits are being cleared becomes 294 x 171, since 200 - 6 - 23 = 171.
            If (mt And &HC00000) = &HC00000 Then '&hC00000=WS_SIZEBOX or WS_BORDER
                ph = ph + t
            Else
                ph = ph - t
            End If
            ' The new style is written before SetWindowPos, so the frame-changed flag in &H26
            ' makes Windows recompute the non-client area with the new bits. Position and z-order
            ' stay unchanged.
            mt = SetWindowLong(.Handle.ToInt32, -16, mt)
            mt = SetWindowPos(.Handle.ToInt32, 0, 0, 0, pw, ph, &H26) ' 0x26=SWP_NOMOVE or SWP_NOZORDER or SWP_FRAMECHANGED
        End With
Exit_Sub:
    End Sub

#Region "SD取り出し"
    ' Win32API関数宣言
    <DllImport("kernel32.dll", EntryPoint:="CreateFile")>
    Private Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Integer, ByVal dwFLagsAndAttributes As Integer, ByVal hTemplateFile As IntPtr) As IntPtr
    End Function
    <DllImport("kernel32.dll", EntryPoint:="CloseHandle")>
    Private Function CloseHandle(ByVal hObject As IntPtr) As Boolean
    End Function
    <DllImport("kernel32.dll", EntryPoint:="DeviceIoControl")>
    Private Function DeviceIoControl(ByVal hDevice As IntPtr, ByVal dwIoControlCode As Integer, ByVal lpInBuffer As IntPtr, ByVal nInBufferSize As Integer, ByVal lpOutBuffer As IntPtr, ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByVal lpOverlapped As IntPtr) As Boolean
    End Function
    <DllImport("kernel32.dll", EntryPoint:="GetDriveType")>
    Private Function GetDriveType(ByVal nDrive As String) As Integer
    End Function


    ' -----------------------------------------------------
    ' 指定したドライブのメディアを排出 or ロードする関数
    ' -----------------------------------------------------
    Public Sub Eject(ByVal drive As String)
        ' drive is inserted into \\.\{0} to open the volume itself, so it needs a form such as
        ' "E:". If the open fails, an IOException is thrown before there is any handle to close.
        System.Console.WriteLine("ドライブ{0}のメディアを排出", drive) ' デバッグ時はコメント

        ' ボリュームをオープン
        Dim hVolume As IntPtr = CreateFile(
            String.Format("\\.\{0}", drive), GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, Nothing, IntPtr.Zero)

        ' オープンに失敗した場合はエラー検出
        If INVALID_HANDLE_VALUE.Equals(hVolume) Then Throw New System.IO.IOException("CreateFile failed")

        ' Up to 20 attempts are made (iTry 0 to 19). A failed lock waits 25 ms before the next
        ' try, so a busy volume is retried for about half a second in total.
        Dim iTry As Integer = 0
        Do Until iTry > 19
            ' 一時的に排他制御を設定
            If DeviceIoControl(hVolume, FSCTL_LOCK_VOLUME, IntPtr.Zero, 0, Nothing, 0, Nothing, IntPtr.Zero) = True Then
                ' アンマウント
                If DeviceIoControl(hVolume, FSCTL_DISMOUNT_VOLUME, IntPtr.Zero, 0, Nothing, 0, Nothing, IntPtr.Zero) = True Then
                    ' 取り外し禁止を解除して排出
                    Dim pRemoval As IntPtr = Marshal.AllocHGlobal(1)
                    ' A one-byte buffer holding 0 tells the removal request to allow the media to
                    ' be taken out.
                    Marshal.WriteByte(pRemoval, 0)
                    If DeviceIoControl(hVolume, IOCTL_STORAGE_MEDIA_REMOVAL, pRemoval, 1, Nothing, 0, Nothing, IntPtr.Zero) = True Then
                        ' The eject is sent only after the removal request succeeded.
                        DeviceIoControl(hVolume, IOCTL_STORAGE_EJECT_MEDIA, IntPtr.Zero, 0, Nothing, 0, Nothing, IntPtr.Zero)
                    End If
                    ' The buffer is freed and the loop ends after any successful dismount,
                    ' whatever the removal and eject calls returned.
                    Marshal.FreeHGlobal(pRemoval)
                    Exit Do
                End If
            Else
                Threading.Thread.Sleep(25)
            End If
            ' A successful lock followed by a failed dismount also reaches this line, so the next
            ' pass retries the lock without sleeping.
            iTry += 1
        Loop
        ' The volume handle is closed whether the loop ended by success or by running out of
        ' attempts.
        CloseHandle(hVolume)
    End Sub
#End Region

End Module
