Imports System.Runtime.InteropServices

''' <summary>
''' DirectShow の COM 定義。各インターフェースは呼び出すメンバーまで vtable の順に並べ、
''' 呼び出さないメンバーは位置を保つための引数なしの枠として置く。
''' </summary>
Public Module DirectShowDefine

	''' <summary>
	''' The strings are kept as constants so the same text can serve both as attribute arguments and
	''' as input to the runtime's GUID parsing; the interface GUID matches the Guid attribute on
	''' IAMVideoProcAmp.
	''' </summary>
	Public Class GUIDString
		Public Const CLSID_FilterGraph As String = "e436ebb3-524f-11ce-9f53-0020af0ba770"
		Public Class InterfaceGUID
			Public Const IID_IAMVideoProcAmp As String = "c6e13360-30ac-11d0-a18c-00a0c9118956"
		End Class
	End Class

	''' <summary>
	''' The E_ codes have the high bit set, so as Integer they are negative. They compare directly
	''' with the Integer results of the PreserveSig members below.
	''' </summary>
	Public Enum DirectShowHRESULT As Integer
		S_OK = 0
		E_NOTIMPL = &H80004001
		E_NOINTERFACE = &H80004002
		E_FAIL = &H80004005
		E_INVALIDARG = &H80070057
	End Enum

	<ComImport(), Guid("56a8689f-0ad4-11ce-b03a-0020af0ba770"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
	Public Interface IFilterGraph
	End Interface

	''' <summary>
	''' IGraphBuilder is declared with no base interface, so its first eight placeholders fill the
	''' slots it inherits from IFilterGraph. Connect and Render follow them, which puts RenderFile
	''' in its eleventh slot.
	''' </summary>
	<ComImport(), Guid("56a868a9-0ad4-11ce-b03a-0020af0ba770"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
	Public Interface IGraphBuilder
		Sub AddFilter()
		Sub RemoveFilter()
		Sub EnumFilters()
		Sub FindFilterByName()
		Sub ConnectDirect()
		Sub Reconnect()
		Sub Disconnect()
		Sub SetDefaultSyncSource()
		Sub Connect()
		Sub Render()
		''' <summary>
		''' PreserveSig makes the HRESULT come back as the Integer result instead of being thrown.
		''' Both strings are passed as null-terminated UTF-16 pointers.
		''' </summary>
		<PreserveSig()> Function RenderFile(<MarshalAs(UnmanagedType.LPWStr)> ByVal lpcwstrFile As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpcwstrPlayList As String) As Integer
	End Interface

	''' <summary>
	''' InterfaceIsDual makes the runtime reserve the IUnknown and IDispatch slots, so Run is the
	''' first slot that needs to be listed here.
	''' </summary>
	<ComImport(), Guid("56a868b1-0ad4-11ce-b03a-0020af0ba770"), InterfaceType(ComInterfaceType.InterfaceIsDual)>
	Public Interface IMediaControl
		<PreserveSig()> Function Run() As Integer
		<PreserveSig()> Function Pause() As Integer
		<PreserveSig()> Function [Stop]() As Integer
		''' <summary>
		''' msTimeout is in milliseconds. The graph state is written back through the ByRef pfs.
		''' </summary>
		<PreserveSig()> Function GetState(ByVal msTimeout As Integer, ByRef pfs As Integer) As Integer
		Sub RenderFile()
		Sub AddSourceFilter()
		Sub get_FilterCollection()
		Sub get_RegFilterCollection()
		<PreserveSig()> Function StopWhenReady() As Integer
	End Interface

	<ComImport(), Guid("56a868b2-0ad4-11ce-b03a-0020af0ba770"), InterfaceType(ComInterfaceType.InterfaceIsDual)>
	Public Interface IMediaPosition
		''' <summary>
		''' The positions and durations in IMediaPosition are REFTIME values: seconds held in a
		''' Double.
		''' </summary>
		<PreserveSig()> Function get_Duration(ByRef plength As Double) As Integer
		<PreserveSig()> Function put_CurrentPosition(ByVal llTime As Double) As Integer
		<PreserveSig()> Function get_CurrentPosition(ByRef pllTime As Double) As Integer
		Sub get_StopTime()
		Sub put_StopTime()
		Sub get_PrerollTime()
		Sub put_PrerollTime()
		<PreserveSig()> Function put_Rate(ByVal dRate As Double) As Integer
		<PreserveSig()> Function get_Rate(ByRef pdRate As Double) As Integer
	End Interface

	''' <summary>
	''' The fourteen placeholders exist only so that SetRate and GetRate land in their vtable
	''' positions.
	''' </summary>
	<ComImport(), Guid("36b73880-c2c8-11cf-8b46-00805f6cef60"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
	Public Interface IMediaSeeking
		Sub GetCapabilities()
		Sub CheckCapabilities()
		Sub IsFormatSupported()
		Sub QueryPreferredFormat()
		Sub GetTimeFormat()
		Sub IsUsingTimeFormat()
		Sub SetTimeFormat()
		Sub GetDuration()
		Sub GetStopPosition()
		Sub GetCurrentPosition()
		Sub ConvertTimeFormat()
		Sub SetPositions()
		Sub GetPositions()
		Sub GetAvailable()
		<PreserveSig()> Function SetRate(ByVal dRate As Double) As Integer
		<PreserveSig()> Function GetRate(ByRef pdRate As Double) As Integer
	End Interface

	<ComImport(), Guid("329bb360-f6ea-11d1-9038-00a0c9697298"), InterfaceType(ComInterfaceType.InterfaceIsDual)>
	Public Interface IBasicVideo2
		Sub get_AvgTimePerFrame()
		Sub get_BitRate()
		Sub get_BitErrorRate()
		Sub get_VideoWidth()
		Sub get_VideoHeight()
		Sub put_SourceLeft()
		Sub get_SourceLeft()
		Sub put_SourceWidth()
		''' <summary>
		''' The width and height getters sit among their put/get partners, so every other
		''' source-rectangle member stays as a placeholder.
		''' </summary>
		<PreserveSig()> Function get_SourceWidth(ByRef pSourceWidth As Integer) As Integer
		Sub put_SourceTop()
		Sub get_SourceTop()
		Sub put_SourceHeight()
		<PreserveSig()> Function get_SourceHeight(ByRef pSourceHeight As Integer) As Integer
		Sub put_DestinationLeft()
		Sub get_DestinationLeft()
		Sub put_DestinationWidth()
		Sub get_DestinationWidth()
		Sub put_DestinationTop()
		Sub get_DestinationTop()
		Sub put_DestinationHeight()
		Sub get_DestinationHeight()
		Sub SetSourcePosition()
		Sub GetSourcePosition()
		Sub SetDefaultSourcePosition()
		Sub SetDestinationPosition()
		Sub GetDestinationPosition()
		Sub SetDefaultDestinationPosition()
		Sub GetVideoSize()
		Sub GetVideoPaletteEntries()
		''' <summary>
		''' pBufferSize is ByRef, so the callee can write a size back to the caller. pDIBImage is a
		''' raw pointer to memory that the caller allocates and owns.
		''' </summary>
		<PreserveSig()> Function GetCurrentImage(ByRef pBufferSize As Integer, ByVal pDIBImage As IntPtr) As Integer
	End Interface

	<ComImport(), Guid("56a868b3-0ad4-11ce-b03a-0020af0ba770"), InterfaceType(ComInterfaceType.InterfaceIsDual)>
	Public Interface IBasicAudio
		''' <summary>
		''' The volume is passed and returned as a plain 32-bit integer.
		''' </summary>
		<PreserveSig()> Function put_Volume(ByVal lVolume As Integer) As Integer
		<PreserveSig()> Function get_Volume(ByRef plVolume As Integer) As Integer
	End Interface

	<ComImport(), Guid("56a868b4-0ad4-11ce-b03a-0020af0ba770"), InterfaceType(ComInterfaceType.InterfaceIsDual)>
	Public Interface IVideoWindow
		Sub put_Caption()
		Sub get_Caption()
		<PreserveSig()> Function put_WindowStyle(ByVal WindowStyle As Integer) As Integer
		Sub get_WindowStyle()
		Sub put_WindowStyleEx()
		Sub get_WindowStyleEx()
		Sub put_AutoShow()
		Sub get_AutoShow()
		Sub put_WindowState()
		Sub get_WindowState()
		Sub put_BackgroundPalette()
		Sub get_BackgroundPalette()
		Sub put_Visible()
		Sub get_Visible()
		Sub put_Left()
		Sub get_Left()
		Sub put_Width()
		Sub get_Width()
		Sub put_Top()
		Sub get_Top()
		Sub put_Height()
		Sub get_Height()
		''' <summary>
		''' The owner and the message drain are window handles passed as IntPtr. get_Owner returns
		''' the handle through ByRef.
		''' </summary>
		<PreserveSig()> Function put_Owner(ByVal Owner As IntPtr) As Integer
		<PreserveSig()> Function get_Owner(ByRef Owner As IntPtr) As Integer
		<PreserveSig()> Function put_MessageDrain(ByVal Drain As IntPtr) As Integer
		Sub get_MessageDrain()
		Sub get_BorderColor()
		Sub put_BorderColor()
		Sub get_FullScreenMode()
		Sub put_FullScreenMode()
		Sub SetWindowForeground()
		Sub NotifyOwnerMessage()
		''' <summary>
		''' SetWindowPosition is the last member needed, so nothing after NotifyOwnerMessage has to
		''' be declared.
		''' </summary>
		<PreserveSig()> Function SetWindowPosition(ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer) As Integer
	End Interface

	<ComImport(), Guid("c6e13360-30ac-11d0-a18c-00a0c9118956"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
	Public Interface IAMVideoProcAmp
		Sub GetRange()
		''' <summary>
		''' The two enum arguments are marshalled as their underlying integer values. GetRange is
		''' kept only to hold the first slot.
		''' </summary>
		<PreserveSig()> Function [Set](ByVal [Property] As VideoProcAmpProperty, ByVal lValue As Integer, ByVal Flags As VideoProcAmpFlags) As Integer
	End Interface

End Module
