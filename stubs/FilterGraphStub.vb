' DirectShow stand-in (stub). Windows' DirectShow filter graph manager (CLSID_FilterGraph) is a
' renderer and codec host that is not to be had here. This class stands in for it under the same
' CLSID: it reads the MJPEG AVI files that mdlAvi writes (avih, idx1), keeps the graph state,
' position and rate against real time, and hands out the frame at the current position as a
' packed 32-bpp DIB decoded from its JPEG. It draws nothing into the owner window.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging

<Guid(DirectShowDefine.GUIDString.CLSID_FilterGraph)>
Public Class FilterGraphStub
    Implements DirectShowDefine.IFilterGraph, DirectShowDefine.IGraphBuilder, DirectShowDefine.IMediaControl,
        DirectShowDefine.IMediaPosition, DirectShowDefine.IMediaSeeking, DirectShowDefine.IBasicVideo2,
        DirectShowDefine.IBasicAudio, DirectShowDefine.IVideoWindow

    Private Const S_OK As Integer = DirectShowDefine.DirectShowHRESULT.S_OK

    Private mFile As String
    Private mFrames As New List(Of KeyValuePair(Of Long, Integer))   'JPEG の位置とサイズ
    Private mTotalFrames As Integer
    Private mUsPerFrame As Integer
    Private mWidth As Integer
    Private mHeight As Integer

    Private mState As Integer                    '0:停止 1:一時停止 2:再生
    Private mRate As Double = 1
    Private mPosition As Double                  'mClock 開始時点の位置（秒）
    Private mClock As New Stopwatch
    Private mVolume As Integer
    Private mStyle As Integer
    Private mOwner As IntPtr
    Private mDrain As IntPtr
    Private mWindow As Rectangle

    Private Sub NotCalled() Implements DirectShowDefine.IGraphBuilder.AddFilter, DirectShowDefine.IGraphBuilder.RemoveFilter,
        DirectShowDefine.IGraphBuilder.EnumFilters, DirectShowDefine.IGraphBuilder.FindFilterByName, DirectShowDefine.IGraphBuilder.ConnectDirect,
        DirectShowDefine.IGraphBuilder.Reconnect, DirectShowDefine.IGraphBuilder.Disconnect, DirectShowDefine.IGraphBuilder.SetDefaultSyncSource,
        DirectShowDefine.IGraphBuilder.Connect, DirectShowDefine.IGraphBuilder.Render,
        DirectShowDefine.IMediaControl.RenderFile, DirectShowDefine.IMediaControl.AddSourceFilter, DirectShowDefine.IMediaControl.get_FilterCollection,
        DirectShowDefine.IMediaControl.get_RegFilterCollection,
        DirectShowDefine.IMediaPosition.get_StopTime, DirectShowDefine.IMediaPosition.put_StopTime, DirectShowDefine.IMediaPosition.get_PrerollTime,
        DirectShowDefine.IMediaPosition.put_PrerollTime,
        DirectShowDefine.IMediaSeeking.GetCapabilities, DirectShowDefine.IMediaSeeking.CheckCapabilities, DirectShowDefine.IMediaSeeking.IsFormatSupported,
        DirectShowDefine.IMediaSeeking.QueryPreferredFormat, DirectShowDefine.IMediaSeeking.GetTimeFormat, DirectShowDefine.IMediaSeeking.IsUsingTimeFormat,
        DirectShowDefine.IMediaSeeking.SetTimeFormat, DirectShowDefine.IMediaSeeking.GetDuration, DirectShowDefine.IMediaSeeking.GetStopPosition,
        DirectShowDefine.IMediaSeeking.GetCurrentPosition, DirectShowDefine.IMediaSeeking.ConvertTimeFormat, DirectShowDefine.IMediaSeeking.SetPositions,
        DirectShowDefine.IMediaSeeking.GetPositions, DirectShowDefine.IMediaSeeking.GetAvailable,
        DirectShowDefine.IBasicVideo2.get_AvgTimePerFrame, DirectShowDefine.IBasicVideo2.get_BitRate, DirectShowDefine.IBasicVideo2.get_BitErrorRate,
        DirectShowDefine.IBasicVideo2.get_VideoWidth, DirectShowDefine.IBasicVideo2.get_VideoHeight, DirectShowDefine.IBasicVideo2.put_SourceLeft,
        DirectShowDefine.IBasicVideo2.get_SourceLeft, DirectShowDefine.IBasicVideo2.put_SourceWidth, DirectShowDefine.IBasicVideo2.put_SourceTop,
        DirectShowDefine.IBasicVideo2.get_SourceTop, DirectShowDefine.IBasicVideo2.put_SourceHeight, DirectShowDefine.IBasicVideo2.put_DestinationLeft,
        DirectShowDefine.IBasicVideo2.get_DestinationLeft, DirectShowDefine.IBasicVideo2.put_DestinationWidth, DirectShowDefine.IBasicVideo2.get_DestinationWidth,
        DirectShowDefine.IBasicVideo2.put_DestinationTop, DirectShowDefine.IBasicVideo2.get_DestinationTop, DirectShowDefine.IBasicVideo2.put_DestinationHeight,
        DirectShowDefine.IBasicVideo2.get_DestinationHeight, DirectShowDefine.IBasicVideo2.SetSourcePosition, DirectShowDefine.IBasicVideo2.GetSourcePosition,
        DirectShowDefine.IBasicVideo2.SetDefaultSourcePosition, DirectShowDefine.IBasicVideo2.SetDestinationPosition,
        DirectShowDefine.IBasicVideo2.GetDestinationPosition, DirectShowDefine.IBasicVideo2.SetDefaultDestinationPosition,
        DirectShowDefine.IBasicVideo2.GetVideoSize, DirectShowDefine.IBasicVideo2.GetVideoPaletteEntries,
        DirectShowDefine.IVideoWindow.put_Caption, DirectShowDefine.IVideoWindow.get_Caption, DirectShowDefine.IVideoWindow.get_WindowStyle,
        DirectShowDefine.IVideoWindow.put_WindowStyleEx, DirectShowDefine.IVideoWindow.get_WindowStyleEx, DirectShowDefine.IVideoWindow.put_AutoShow,
        DirectShowDefine.IVideoWindow.get_AutoShow, DirectShowDefine.IVideoWindow.put_WindowState, DirectShowDefine.IVideoWindow.get_WindowState,
        DirectShowDefine.IVideoWindow.put_BackgroundPalette, DirectShowDefine.IVideoWindow.get_BackgroundPalette, DirectShowDefine.IVideoWindow.put_Visible,
        DirectShowDefine.IVideoWindow.get_Visible, DirectShowDefine.IVideoWindow.put_Left, DirectShowDefine.IVideoWindow.get_Left,
        DirectShowDefine.IVideoWindow.put_Width, DirectShowDefine.IVideoWindow.get_Width, DirectShowDefine.IVideoWindow.put_Top,
        DirectShowDefine.IVideoWindow.get_Top, DirectShowDefine.IVideoWindow.put_Height, DirectShowDefine.IVideoWindow.get_Height,
        DirectShowDefine.IVideoWindow.get_MessageDrain, DirectShowDefine.IVideoWindow.get_BorderColor, DirectShowDefine.IVideoWindow.put_BorderColor,
        DirectShowDefine.IVideoWindow.get_FullScreenMode, DirectShowDefine.IVideoWindow.put_FullScreenMode,
        DirectShowDefine.IVideoWindow.SetWindowForeground, DirectShowDefine.IVideoWindow.NotifyOwnerMessage
        ' These members only throw NotImplementedException in this stub, whereas the DirectShow
        ' filter graph manager implements each of them.
        Throw New NotImplementedException()
    End Sub

#Region "IGraphBuilder"
    ''' <summary>
    ''' Unlike DirectShow, which builds a graph for any media type it has filters for, this stub
    ''' reads the whole file into memory and accepts only a RIFF AVI with an avih header and an idx1
    ''' index holding at least one compressed video ("dc") entry; any other file, or any exception
    ''' while parsing, gives E_FAIL. Audio streams are not rendered.
    ''' </summary>
    Public Function RenderFile(lpcwstrFile As String, lpcwstrPlayList As String) As Integer Implements DirectShowDefine.IGraphBuilder.RenderFile
        Try
            Dim b() As Byte = File.ReadAllBytes(lpcwstrFile)
            If Text.Encoding.ASCII.GetString(b, 0, 4) <> "RIFF" OrElse Text.Encoding.ASCII.GetString(b, 8, 4) <> "AVI " Then
                Return DirectShowDefine.DirectShowHRESULT.E_FAIL
            End If
            Dim avih As Integer = FindChunk(b, "avih", 12, b.Length)
            Dim movi As Integer = FindChunk(b, "movi", 12, b.Length)
            Dim idx1 As Integer = FindChunk(b, "idx1", 12, b.Length)
            If avih < 0 OrElse idx1 < 0 Then Return DirectShowDefine.DirectShowHRESULT.E_FAIL
            Dim frames As New List(Of KeyValuePair(Of Long, Integer))
            Dim idxEnd As Integer = Math.Min(b.Length, idx1 + 8 + BitConverter.ToInt32(b, idx1 + 4))
            For i As Integer = idx1 + 8 To idxEnd - 16 Step 16
                If Text.Encoding.ASCII.GetString(b, i + 2, 2) = "dc" Then
                    Dim ofs As Long = BitConverter.ToUInt32(b, i + 8)
                    '索引の位置は movi の識別子から数える。ファイル先頭から数えたものも読む。
                    Dim chunk As Long = If(movi >= 0 AndAlso movi + 8 + ofs + 8 <= b.Length AndAlso
                                           Text.Encoding.ASCII.GetString(b, CInt(movi + 8 + ofs), 4) = Text.Encoding.ASCII.GetString(b, i, 4), movi + 8 + ofs, ofs)
                    frames.Add(New KeyValuePair(Of Long, Integer)(chunk + 8, BitConverter.ToInt32(b, i + 12)))
                End If
            Next
            If frames.Count = 0 Then Return DirectShowDefine.DirectShowHRESULT.E_FAIL
            mUsPerFrame = BitConverter.ToInt32(b, avih + 8)
            mTotalFrames = BitConverter.ToInt32(b, avih + 24)
            If mTotalFrames <= 0 Then mTotalFrames = frames.Count
            mWidth = BitConverter.ToInt32(b, avih + 40)
            mHeight = BitConverter.ToInt32(b, avih + 44)
            mFrames = frames
            mFile = lpcwstrFile
            mState = 0
            mPosition = 0
            mClock.Reset()
            Return S_OK
        Catch ex As Exception
            Return DirectShowDefine.DirectShowHRESULT.E_FAIL
        End Try
    End Function

    '指定チャンク（LIST の場合はリスト種別）の位置を返す
    Private Shared Function FindChunk(b() As Byte, id As String, start As Integer, last As Integer) As Integer
        Dim i As Integer = start
        While i + 12 <= last
            Dim tag As String = Text.Encoding.ASCII.GetString(b, i, 4)
            Dim size As Integer = BitConverter.ToInt32(b, i + 4)
            If tag = id Then Return i
            If tag = "LIST" OrElse tag = "RIFF" Then
                If Text.Encoding.ASCII.GetString(b, i + 8, 4) = id Then Return i
                If Text.Encoding.ASCII.GetString(b, i + 8, 4) <> "movi" Then
                    Dim r As Integer = FindChunk(b, id, i + 12, Math.Min(last, i + 8 + size))
                    If r >= 0 Then Return r
                End If
            End If
            If size < 0 Then Exit While
            i += 8 + size + (size And 1)
        End While
        Return -1
    End Function
#End Region

#Region "IMediaControl"
    Public Function Run() As Integer Implements DirectShowDefine.IMediaControl.Run
        If mState <> 2 Then
            mState = 2
            mClock.Restart()
        End If
        Return S_OK
    End Function

    Public Function Pause() As Integer Implements DirectShowDefine.IMediaControl.Pause
        Hold()
        mState = 1
        Return S_OK
    End Function

    Public Function [Stop]() As Integer Implements DirectShowDefine.IMediaControl.Stop
        Hold()
        mState = 0
        Return S_OK
    End Function

    Public Function StopWhenReady() As Integer Implements DirectShowDefine.IMediaControl.StopWhenReady
        Return [Stop]()
    End Function

    Public Function GetState(msTimeout As Integer, ByRef pfs As Integer) As Integer Implements DirectShowDefine.IMediaControl.GetState
        pfs = mState
        Return S_OK
    End Function

    '再生中に進んだ分を位置に取り込み、時計を止める
    Private Sub Hold()
        mPosition = Position()
        mClock.Reset()
    End Sub

    Private Function Position() As Double
        If mState <> 2 Then Return mPosition
        Return Math.Min(Length(), mPosition + mClock.Elapsed.TotalSeconds * mRate)
    End Function

    Private Function Length() As Double
        Return mTotalFrames * CDbl(mUsPerFrame) / 1000000.0
    End Function
#End Region

#Region "IMediaPosition / IMediaSeeking"
    Public Function get_Duration(ByRef plength As Double) As Integer Implements DirectShowDefine.IMediaPosition.get_Duration
        plength = Length()
        Return S_OK
    End Function

    Public Function put_CurrentPosition(llTime As Double) As Integer Implements DirectShowDefine.IMediaPosition.put_CurrentPosition
        mPosition = Math.Max(0, Math.Min(Length(), llTime))
        If mState = 2 Then mClock.Restart()
        Return S_OK
    End Function

    Public Function get_CurrentPosition(ByRef pllTime As Double) As Integer Implements DirectShowDefine.IMediaPosition.get_CurrentPosition
        pllTime = Position()
        Return S_OK
    End Function

    Public Function put_Rate(dRate As Double) As Integer Implements DirectShowDefine.IMediaPosition.put_Rate, DirectShowDefine.IMediaSeeking.SetRate
        If dRate <= 0 Then Return DirectShowDefine.DirectShowHRESULT.E_INVALIDARG
        mPosition = Position()
        If mState = 2 Then mClock.Restart()
        mRate = dRate
        Return S_OK
    End Function

    Public Function get_Rate(ByRef pdRate As Double) As Integer Implements DirectShowDefine.IMediaPosition.get_Rate, DirectShowDefine.IMediaSeeking.GetRate
        pdRate = mRate
        Return S_OK
    End Function
#End Region

#Region "IBasicVideo2"
    Public Function get_SourceWidth(ByRef pSourceWidth As Integer) As Integer Implements DirectShowDefine.IBasicVideo2.get_SourceWidth
        pSourceWidth = mWidth
        Return S_OK
    End Function

    Public Function get_SourceHeight(ByRef pSourceHeight As Integer) As Integer Implements DirectShowDefine.IBasicVideo2.get_SourceHeight
        pSourceHeight = mHeight
        Return S_OK
    End Function

    Public Function GetCurrentImage(ByRef pBufferSize As Integer, pDIBImage As IntPtr) As Integer Implements DirectShowDefine.IBasicVideo2.GetCurrentImage
        If mFile Is Nothing Then Return DirectShowDefine.DirectShowHRESULT.E_FAIL
        Dim stride As Integer = mWidth * 4
        If pDIBImage = IntPtr.Zero Then
            pBufferSize = 40 + stride * mHeight
            Return S_OK
        End If
        If pBufferSize < 40 + stride * mHeight Then Return DirectShowDefine.DirectShowHRESULT.E_INVALIDARG
        ' The frame shown is the indexed video chunk at floor(position / frame duration), clamped
        ' to the index. For example, at 0.5 s with 40000 µs per frame it is frame 12. The result
        ' is always a bottom-up 32-bpp DIB decoded from that JPEG, whatever the graph's state.
        Dim n As Integer = Math.Max(0, Math.Min(mFrames.Count - 1, CInt(Math.Floor(Position() * 1000000.0 / mUsPerFrame))))
        Dim jpg(mFrames(n).Value - 1) As Byte
        Using fs As New FileStream(mFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            fs.Position = mFrames(n).Key
            fs.Read(jpg, 0, jpg.Length)
        End Using
        Dim head(39) As Byte
        BitConverter.GetBytes(40).CopyTo(head, 0)
        BitConverter.GetBytes(mWidth).CopyTo(head, 4)
        BitConverter.GetBytes(mHeight).CopyTo(head, 8)
        BitConverter.GetBytes(CShort(1)).CopyTo(head, 12)
        BitConverter.GetBytes(CShort(32)).CopyTo(head, 14)
        BitConverter.GetBytes(stride * mHeight).CopyTo(head, 20)
        Marshal.Copy(head, 0, pDIBImage, 40)
        Using src As New Bitmap(New MemoryStream(jpg)), frame As New Bitmap(mWidth, mHeight, PixelFormat.Format32bppRgb)
            Using g As Graphics = Graphics.FromImage(frame)
                g.DrawImage(src, 0, 0, mWidth, mHeight)
            End Using
            Dim bd As BitmapData = frame.LockBits(New Rectangle(0, 0, mWidth, mHeight), ImageLockMode.ReadOnly, PixelFormat.Format32bppRgb)
            Dim row(stride - 1) As Byte
            For y As Integer = 0 To mHeight - 1
                Marshal.Copy(IntPtr.Add(bd.Scan0, y * bd.Stride), row, 0, stride)
                Marshal.Copy(row, 0, IntPtr.Add(pDIBImage, 40 + (mHeight - 1 - y) * stride), stride)
            Next
            frame.UnlockBits(bd)
        End Using
        Return S_OK
    End Function
#End Region

#Region "IBasicAudio"
    ''' <summary>
    ''' The stub only keeps the volume. Nothing is heard, and no range is checked, whereas the
    ''' DirectShow audio renderer applies the value.
    ''' </summary>
    Public Function put_Volume(lVolume As Integer) As Integer Implements DirectShowDefine.IBasicAudio.put_Volume
        mVolume = lVolume
        Return S_OK
    End Function

    Public Function get_Volume(ByRef plVolume As Integer) As Integer Implements DirectShowDefine.IBasicAudio.get_Volume
        plVolume = mVolume
        Return S_OK
    End Function
#End Region

#Region "IVideoWindow"
    Public Function put_WindowStyle(WindowStyle As Integer) As Integer Implements DirectShowDefine.IVideoWindow.put_WindowStyle
        mStyle = WindowStyle
        Return S_OK
    End Function

    Public Function put_Owner(Owner As IntPtr) As Integer Implements DirectShowDefine.IVideoWindow.put_Owner
        mOwner = Owner
        Return S_OK
    End Function

    'ビデオのないグラフには映像ウィンドウがない
    Public Function get_Owner(ByRef Owner As IntPtr) As Integer Implements DirectShowDefine.IVideoWindow.get_Owner
        If mFile Is Nothing Then Return DirectShowDefine.DirectShowHRESULT.E_NOINTERFACE
        Owner = mOwner
        Return S_OK
    End Function

    Public Function put_MessageDrain(Drain As IntPtr) As Integer Implements DirectShowDefine.IVideoWindow.put_MessageDrain
        mDrain = Drain
        Return S_OK
    End Function

    Public Function SetWindowPosition(Left As Integer, Top As Integer, Width As Integer, Height As Integer) As Integer Implements DirectShowDefine.IVideoWindow.SetWindowPosition
        mWindow = New Rectangle(Left, Top, Width, Height)
        Return S_OK
    End Function
#End Region

End Class
