''' <summary>
''' Wraps a DirectShow filter graph for opening, playing and laying out video inside a Windows Forms
''' control, and maps HRESULTs to exceptions with readable messages. The module helpers create
''' objects by looking up a class in this assembly by GUID and release COM references.
''' FilterGraphManager creates its graph lazily on first use and casts that one object to each
''' interface it needs. Its calls feed HRESULTs to the CheckHRESULT methods it inherits, which
''' record a DirectShowException and throw it for failure codes. A registered parent control's
''' Resize event drives re-layout through AdjustVideoSize, based on the stored adjust mode.
''' </summary>
Public Module DirectShowUtility

	''' <summary>
	''' DirectShowオブジェクトのインスタンスを作成します。
	''' </summary>
	''' <param name="CLSIDString">クラス識別子</param>
	''' <returns>作成されたオブジェクトへの参照</returns>
	''' <remarks></remarks>
	Public Function CoCreateInstance(ByVal CLSIDString As String) As Object
		' Stays Nothing only until the Try succeeds; a failure never reaches the Return because
		' the Catch rethrows.
		Dim InstanceObj As Object = Nothing

		' Array.Find returns the first class whose GUID matches. When no class matches it returns
		' Nothing, and Activator.CreateInstance then throws; that case is traced and rethrown
		' below as well.
		Try
			' A malformed CLSID string fails in New Guid and is traced and rethrown the same way
			' as a failed creation. The class is the program's own whose Guid is the CLSID.
			InstanceObj = Activator.CreateInstance(Array.Find(GetType(DirectShowUtility).Assembly.GetTypes(), Function(t) t.IsClass AndAlso t.GUID = New Guid(CLSIDString)))
		Catch ex As Exception
			' The trace names the requested string so a failed lookup can be matched to its
			' caller; the bare Throw keeps the original exception and stack.
			Trace.WriteLine("インスタンスを作成できません。- " & CLSIDString)
			Throw
		End Try

		Return InstanceObj
	End Function

	''' <summary>
	''' DirectShowオブジェクトを解放します。
	''' </summary>
	''' <param name="Obj">解放するオブジェクトへの参照</param>
	''' <remarks></remarks>
	Public Sub ReleaseInstance(ByRef Obj As Object)
		If Obj IsNot Nothing Then
			' ReleaseComObject is only called for runtime-callable wrappers; a managed object is
			' just dropped by clearing the reference.
			If System.Runtime.InteropServices.Marshal.IsComObject(Obj) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Obj)
			' Obj is ByRef, so the caller's own variable is cleared. A second ReleaseInstance on
			' the same field therefore does nothing.
			Obj = Nothing
		End If

	End Sub


	''' <summary>
	''' Owns one graph object in mFilterGraph and exposes it through typed interface properties.
	''' Every property that touches the graph goes through FilterGraph, which creates it on first
	''' access. The inherited CheckHRESULT records each checked result in LastException, even when
	''' the failure is swallowed here.
	''' </summary>
	Public Class FilterGraphManager
		Inherits DirectShowExceptionMaker
		Implements IDisposable

#Region "メンバ"
		''' <summary>
		''' Held as Object and converted late to each interface on return from the properties.
		''' Initialize, Destroy and OpenFile replace or clear it.
		''' </summary>
		Protected mFilterGraph As Object
#End Region

#Region "プロパティ"
		''' <summary>
		''' WithEvents, so assigning Nothing unhooks mParentControl_Resize. It is set only when
		''' SetParentWindow is called with AutoResize true.
		''' </summary>
		Protected WithEvents mParentControl As System.Windows.Forms.Control
		''' <summary>
		''' Used for the initial layout in SetParentWindow and for every later resize. Changing it
		''' through AdjustType also re-lays out at once when a parent is tracked.
		''' </summary>
		Protected mAdjustType As AdjustTypeValue = AdjustTypeValue.KeepAspectRate
#End Region

#Region "列挙体"
		''' <summary>
		''' フィルタ グラフの状態
		''' </summary>
		''' <remarks></remarks>
		Public Enum GraphState As Integer
			''' <summary>停止中</summary>
			[Stop] = 0
			''' <summary>一時停止中</summary>
			Pause = 1
			''' <summary>再生中</summary>
			Play = 2
			''' <summary>未知</summary>
			Unknown = &H100
			''' <summary>遷移中</summary>
			Busy = &H80000000
		End Enum

		''' <summary>
		''' ビデオの調整方法
		''' </summary>
		''' <remarks></remarks>
		Public Enum AdjustTypeValue
			''' <summary>調整しない</summary>
			NoAdjust
			''' <summary>標準</summary>
			OriginalSize
			''' <summary>アスペクト比を維持して拡大</summary>
			KeepAspectRate
			''' <summary>フル</summary>
			[Full]
		End Enum
#End Region

#Region "コンストラクタ・デストラクト"
		''' <summary>
		''' コンストラクタ
		''' </summary>
		''' <remarks></remarks>
		Public Sub New()
		End Sub

		''' <summary>
		''' コンストラクタ
		''' </summary>
		''' <param name="Filename">オープンするファイルのパスとファイル名</param>
		''' <remarks></remarks>
		Public Sub New(ByVal Filename As String)
			' OpenFile builds a fresh graph and renders the file. Any failure escapes the
			' constructor as an exception.
			OpenFile(Filename)
		End Sub

		''' <summary>
		''' デストラクト
		''' </summary>
		''' <remarks></remarks>
		Public Sub Dispose() Implements IDisposable.Dispose
			' Clearing the WithEvents field first stops resize events from reaching a graph that
			' is about to be released.
			mParentControl = Nothing
			Destroy()
			GC.SuppressFinalize(Me)
		End Sub
#End Region

#Region "初期設定・終了処理"
		''' <summary>
		''' グラフを構築します。
		''' </summary>
		''' <remarks></remarks>
		Public Sub Initialize()
			' Releases any existing graph so that a second Initialize never leaks the previous COM
			' object.
			Destroy()
			Try
				' A failed lookup or a failed conversion to IFilterGraph both land in the Catch.
				' The original exception is discarded and replaced by the generic one below.
				mFilterGraph = CType(DirectShowUtility.CoCreateInstance(DirectShowDefine.GUIDString.CLSID_FilterGraph), DirectShowDefine.IFilterGraph)
			Catch ex As Exception
				mFilterGraph = Nothing
			End Try
			If mFilterGraph Is Nothing Then
				' Callers see only this message, not the underlying cause.
				Throw New Exception("フィルタグラフマネージャのインスタンスを作成できません。")
			End If
		End Sub

		''' <summary>
		''' グラフを破棄します。
		''' </summary>
		''' <remarks></remarks>
		Public Sub Destroy()
			' Leaves mFilterGraph as Nothing, so the next access through FilterGraph silently
			' builds a new, empty graph.
			DirectShowUtility.ReleaseInstance(mFilterGraph)
		End Sub
#End Region


#Region "インターフェース"

		''' <summary>
		''' フィルタグラフへの参照を取得します。
		''' </summary>
		''' <remarks></remarks>
		Public ReadOnly Property FilterGraph()
			Get
				' Lazy creation: the first interface access builds the graph. Initialize throws if
				' that fails, so FilterGraph never returns Nothing.
				If mFilterGraph Is Nothing Then
					Initialize()
				End If
				Return mFilterGraph
			End Get
		End Property

		''' <summary>
		''' IFilterGraph インターフェースへの参照を取得します。
		''' </summary>
		''' <remarks></remarks>
		Public ReadOnly Property IGraphBuilder() As DirectShowDefine.IGraphBuilder
			Get
				' The conversion to the interface happens on return. If the graph does not support
				' it, the cast exception reaches the caller, unlike the guarded properties below.
				Return FilterGraph
			End Get
		End Property

		''' <summary>
		''' IMediaControl インターフェースへの参照を取得します。
		''' </summary>
		''' <remarks></remarks>
		Public ReadOnly Property IMediaControl() As DirectShowDefine.IMediaControl
			Get
				Return FilterGraph
			End Get
		End Property

		''' <summary>
		''' IMediaPosition インターフェースへの参照を取得します。
		''' </summary>
		''' <remarks></remarks>
		Public ReadOnly Property IMediaPosition() As DirectShowDefine.IMediaPosition
			Get
				Return FilterGraph
			End Get
		End Property

		''' <summary>
		''' IBasicVideo2 インターフェースへの参照を取得します。
		''' </summary>
		''' <remarks></remarks>
		Public ReadOnly Property IBasicVideo2() As DirectShowDefine.IBasicVideo2
			Get
				Dim bv As DirectShowDefine.IBasicVideo2
				Try
					' A failed cast is turned into Nothing. VideoSize relies on this to report 0x0
					' for graphs that have no video interface.
					bv = FilterGraph
				Catch ex As Exception
					bv = Nothing
				End Try
				Return bv
			End Get
		End Property

		''' <summary>
		''' IBasicAudio インターフェースへの参照を取得します。
		''' </summary>
		''' <remarks></remarks>
		Public ReadOnly Property IBasicAudio() As DirectShowDefine.IBasicAudio
			Get
				Dim ba As DirectShowDefine.IBasicAudio
				Try
					ba = FilterGraph
				Catch ex As Exception
					ba = Nothing
				End Try
				Return ba
			End Get
		End Property

		''' <summary>
		''' IVideoWindow インターフェースへの参照を取得します。
		''' </summary>
		''' <remarks></remarks>
		Public ReadOnly Property IVideoWindow() As DirectShowDefine.IVideoWindow
			Get
				Dim vw As DirectShowDefine.IVideoWindow
				Try
					vw = FilterGraph
					' オーナーウィンドウが設定されていない場合、Nothingを返す。
					Dim owner As IntPtr = IntPtr.Zero
					' This particular failure code from get_Owner is treated as "no usable video
					' window". Any exception is also mapped to Nothing, so callers must handle
					' Nothing.
					If vw.get_Owner(owner) = -2147467262 Then
						vw = Nothing
						'ごめんなさい。これしか思いつきませんでした。(^^;)
					End If
				Catch ex As Exception
					vw = Nothing
				End Try
				Return vw
			End Get
		End Property

		''' <summary>
		''' IAMVideoProcAmp インターフェースへの参照を取得します。
		''' </summary>
		''' <remarks></remarks>

		Public ReadOnly Property IAMVideoProcAmp() As DirectShowDefine.IAMVideoProcAmp
			Get
				Dim Vi As DirectShowDefine.IAMVideoProcAmp
				Try
					' Unlike the other interface properties, this one does not use the graph. Each
					' access performs a new lookup by GUID, so consecutive calls get separate
					' objects, and a failed lookup yields Nothing.
					Vi = DirectShowUtility.CoCreateInstance(DirectShowDefine.GUIDString.InterfaceGUID.IID_IAMVideoProcAmp)
				Catch ex As Exception
					Vi = Nothing
				End Try
				Return Vi
			End Get

		End Property

		''' <summary>
		''' IMediaSeeking インターフェースへの参照を取得します。
		''' </summary>
		''' <remarks></remarks>
		Public ReadOnly Property IMediaSeeking() As DirectShowDefine.IMediaSeeking
			Get
				Return FilterGraph
			End Get
		End Property

#End Region

#Region "再生・停止・一時停止"

		''' <summary>
		''' ビデオを再生します。
		''' </summary>
		''' <remarks></remarks>
		Public Sub Play()
			' Resets any rate left by Play_Slow or Play_High before running. HRESULTs from both
			' calls are not checked.
			IMediaPosition.put_Rate(1)
			IMediaControl.Run()
		End Sub

		Public Sub Play_Slow()
			Dim rate As Double
			IMediaPosition.get_Rate(rate)
			' Toggles between 0.2 and normal speed. For example, 1 becomes 0.2, 0.2 becomes 1, and
			' 4 becomes 0.2. The comparison is exact, so a rate read back as anything other than
			' 0.2 switches to slow.
			If rate = 0.2 Then
				rate = 1
			Else
				rate = 0.2
			End If
			IMediaPosition.put_Rate(rate)
			IMediaControl.Run()
		End Sub

		Public Sub Play_High()
			Dim rate As Double
			IMediaPosition.get_Rate(rate)
			' Cycles 1, 2, 4, 8 and back to 1. From 8, doubling gives 16 > 8, so the rate resets
			' to 1; any rate below 1 (for example 0.2) jumps to 1.
			If rate < 1 Then
				rate = 1
			ElseIf rate * 2 <= 8 Then
				rate *= 2
			Else
				rate = 1
			End If
			IMediaPosition.put_Rate(rate)
			IMediaControl.Run()
		End Sub


		''' <summary>
		''' ビデオを停止します。一時停止状態から停止状態へは移行しません。
		''' </summary>
		''' <remarks></remarks>
		Public Sub [Stop]()
			IMediaControl.Stop()
		End Sub

		''' <summary>
		'''ビデオを一時停止します
		''' </summary>
		''' <remarks></remarks>
		Public Sub Pause()
			IMediaControl.Pause()
		End Sub

		''' <summary>
		''' 再生を終了した時点で停止状態に移行するよう設定します。
		''' </summary>
		''' <remarks></remarks>
		Public Sub StopWhenReady()
			IMediaControl.StopWhenReady()
		End Sub

		Public ReadOnly Property CurrentRate As Double
			Get
				Dim rate As Double
				Try
					' On failure the rate is reported as 1 rather than thrown. The failure is
					' still stored in LastException.
					Me.CheckHRESULT(IMediaPosition.get_Rate(rate))
				Catch ex As Exception
					rate = 1
				End Try
				Return rate
			End Get
		End Property


		''' <summary>
		''' 現在の再生位置を取得またはを設定します。
		''' </summary>
		''' <value></value>
		''' <remarks></remarks>
		Public Property CurrentPosition() As Double
			Get
				Dim pos As Double
				Try
					CheckHRESULT(IMediaPosition.get_CurrentPosition(pos))
				Catch ex As Exception
					pos = 0
				End Try
				Return pos
			End Get
			Set(ByVal value As Double)
				Try
					' A failed seek is ignored silently. LastException still holds its HRESULT
					' because CheckHRESULT records it before throwing.
					CheckHRESULT(IMediaPosition.put_CurrentPosition(value))
				Catch ex As Exception

				End Try
			End Set
		End Property

		''' <summary>
		''' 再生時間を取得します。
		''' </summary>
		''' <value></value>
		''' <remarks></remarks>
		Public ReadOnly Property Duration() As Double
			Get
				Dim dur As Double
				Try
					Dim hr As DirectShowDefine.DirectShowHRESULT
					hr = IMediaPosition.get_Duration(dur)
					' E_NOTIMPL is mapped to 0 without calling CheckHRESULT, so LastException
					' keeps its previous value. Other failures are recorded and also end as 0
					' through the Catch.
					If hr = DirectShowDefine.DirectShowHRESULT.E_NOTIMPL Then
						dur = 0
					Else
						Me.CheckHRESULT(hr)
					End If
					Return dur
				Catch ex As Exception
					Return 0
				End Try
			End Get
		End Property

		''' <summary>
		''' グラフの状態を取得します。
		''' </summary>
		''' <value></value>
		''' <remarks></remarks>
		Public ReadOnly Property State() As DirectShowUtility.FilterGraphManager.GraphState
			Get
				Dim st As DirectShowUtility.FilterGraphManager.GraphState
				st = DirectShowUtility.FilterGraphManager.GraphState.Unknown
				Dim fs, hr As Integer
				' A timeout of 0 makes GetState return at once. The filter state from fs becomes
				' the result whatever hr is, and failure codes are not checked.
				hr = IMediaControl.GetState(0, fs)
				st = fs
				' This is the code that Message describes as an incomplete state transition. The
				' Busy flag is the sign bit, so a graph moving to Pause reports Pause Or Busy,
				' which is &H80000001, a negative value.
				If hr = &H40237 Then
					st = st Or GraphState.Busy
				End If
				Return st
			End Get
		End Property

#End Region


#Region "ビデオの設定"

		''' <summary>
		''' ビデオのサイズを取得します。
		''' </summary>
		''' <value></value>
		''' <remarks></remarks>
		Public ReadOnly Property VideoSize() As System.Drawing.Size
			Get
				Dim sz As New System.Drawing.Size(0, 0)
				Dim bv As DirectShowDefine.IBasicVideo2
				bv = IBasicVideo2
				If bv IsNot Nothing Then
					' VB copies the ByRef result back into the Size properties. When IBasicVideo2
					' is Nothing the size stays 0x0, which AdjustVideoSize treats as "nothing to
					' lay out".
					bv.get_SourceWidth(sz.Width)
					bv.get_SourceHeight(sz.Height)
				End If
				Return sz
			End Get
		End Property

		''' <summary>
		''' ビデオのサイズ調整方法を取得または設定します。
		''' </summary>
		''' <value></value>
		''' <remarks></remarks>
		Public Property AdjustType() As AdjustTypeValue
			Get
				Return mAdjustType
			End Get
			Set(ByVal value As AdjustTypeValue)
				mAdjustType = value
				' Re-layout happens only for a parent registered with AutoResize. Otherwise the
				' new mode takes effect the next time AdjustVideoSize is called.
				If mParentControl IsNot Nothing Then
					AdjustVideoSize(mParentControl, mAdjustType)
				End If
			End Set
		End Property
		''' <summary>
		''' ビデオに音量をセットする
		''' </summary>
		''' <value></value>
		''' <remarks></remarks>
		Public WriteOnly Property SetVolume() As Integer
			Set(ByVal value As Integer)
				Try
					CheckHRESULT(IBasicAudio.put_Volume(value))
				Catch
				End Try
			End Set
		End Property

		''' <summary>
		''' ビデオを描画させるウィンドウを設定します。
		''' </summary>
		''' <param name="ParentControl">親コントロール</param>
		''' <param name="AutoResize">親コントロールのリサイズに合わせてビデオサイズを調整させる場合、真を指定します。</param>
		''' <remarks></remarks>
		Public Sub SetParentWindow(ByVal ParentControl As System.Windows.Forms.Control, ByVal AutoResize As Boolean)
			Dim vw As DirectShowDefine.IVideoWindow
			vw = IVideoWindow
			If vw IsNot Nothing Then
				' Forgets the old parent before attaching the new one, so a previous control's
				' resizes stop driving layout. When vw is Nothing, the field is left untouched.
				mParentControl = Nothing
				If ParentControl Is Nothing Then
					' Detaching from the parent does not check the HRESULTs, unlike the attach
					' path.
					vw.put_Owner(IntPtr.Zero)
					vw.put_WindowStyle(&H16CF0000)
				Else
					' If any of these three checks throws, the window is left partly attached and
					' no parent is tracked.
					CheckHRESULT(vw.put_Owner(ParentControl.Handle))
					CheckHRESULT(vw.put_WindowStyle(&H40000000))
					CheckHRESULT(vw.put_MessageDrain(ParentControl.Handle))

					' Without AutoResize there is no tracking and no initial layout; the caller
					' must call AdjustVideoSize itself.
					If AutoResize Then
						mParentControl = ParentControl
						AdjustVideoSize(mParentControl, mAdjustType)
					End If
				End If
			End If
		End Sub

		''' <summary>
		''' ビデオを描画させるウィンドウのサイズが変更されたときに自動的にビデオのサイズ調整を行います。
		''' </summary>
		''' <param name="sender"></param>
		''' <param name="e"></param>
		''' <remarks></remarks>
		Private Sub mParentControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles mParentControl.Resize
			' Runs on every Resize of the tracked control and uses the mode stored in mAdjustType.
			AdjustVideoSize(mParentControl, mAdjustType)
		End Sub

		''' <summary>
		''' 親ウィンドウのサイズに合わせて表示するビデオサイズを調整します。
		''' </summary>
		''' <param name="ParentControl">親コントロール</param>
		''' <param name="AdjustType">サイズの調整方法</param>
		''' <remarks></remarks>
		Public Sub AdjustVideoSize(ByVal ParentControl As System.Windows.Forms.Control, ByVal AdjustType As AdjustTypeValue)
			Dim vSize As System.Drawing.Size = VideoSize
			Dim pSize As System.Drawing.Size


			' An empty size (0x0, as with no video interface) skips layout entirely, so audio-only
			' graphs are left alone.
			If vSize.IsEmpty = False Then
				' 親ウィンドウのサイズを取得
				Try
					pSize = ParentControl.ClientSize
				Catch ex As Exception
					Trace.WriteLine("親ウィンドウのサイズを取得できません。")
					Throw
				End Try

				Dim rect As System.Drawing.Rectangle ' 新しい描画領域

				Select Case AdjustType
					' A value outside these four cases leaves rect all zero, and the window is
					' then set to 0,0,0,0.
					Case AdjustTypeValue.NoAdjust
						' 調整しない場合、左上から元のサイズで描画
						rect.X = 0
						rect.Y = 0
						rect.Width = vSize.Width
						rect.Height = vSize.Height
					Case AdjustTypeValue.OriginalSize
						' Centers the video at its native size. Integer division truncates toward
						' zero. For example, 640x480 in 800x600 gives (80, 60), and 1280x720 in
						' the same parent gives (-240, -60), so oversized video is cropped on both
						' sides.
						rect.X = (pSize.Width - vSize.Width) \ 2
						rect.Y = (pSize.Height - vSize.Height) \ 2
						rect.Width = vSize.Width
						rect.Height = vSize.Height
					Case AdjustTypeValue.KeepAspectRate
						' The video's own ratio picks which side of the parent is filled, and the
						' box drawn keeps that ratio, with 16 pixels trimmed from the width or 9
						' from the height. Example: a 640x480 video in a 1000x500 parent gives
						' height 491, width CInt(654.7) = 655, and position (172, 4). Both
						' divisions are floating point, so a zero parent height gives infinity
						' instead of an exception.
						If vSize.Width / vSize.Height < pSize.Width / pSize.Height Then
							' 親ウィンドウの方が横長
							rect.Height = pSize.Height - 9
							rect.Width = CInt(rect.Height * (vSize.Width / vSize.Height))
						Else
							' 親ウィンドウの方が縦長
							rect.Width = pSize.Width - 16
							rect.Height = CInt(rect.Width * (vSize.Height / vSize.Width))
						End If
						rect.X = (pSize.Width - rect.Width) \ 2
						rect.Y = (pSize.Height - rect.Height) \ 2
					Case AdjustTypeValue.Full
						' 親コントロールの全体に-
						rect.X = 0
						rect.Y = 0
						rect.Width = pSize.Width
						rect.Height = pSize.Height
				End Select

				' IVideoWindow is read again here rather than passed in, so a window that reports
				' no owner gives Nothing at this point.
				CheckHRESULT(IVideoWindow.SetWindowPosition(rect.Left, rect.Top, rect.Width, rect.Height))
			End If
		End Sub

		''' <summary>
		''' 親ウィンドウのサイズに合わせて表示するビデオサイズを座標に合わせて調整します。
		''' </summary>
		''' <param name="ParentControl">親コントロール</param>
		''' <remarks></remarks>
		Public Sub AdjustVideoSize_Point(ByVal ParentControl As System.Windows.Forms.Control, ByVal pX As Integer, ByVal pY As Integer, ByRef pZoom As Integer)

			Dim vSize As System.Drawing.Size = VideoSize
			Dim pSize As System.Drawing.Size
			Dim rect As System.Drawing.Rectangle ' 新しい描画領域
			Dim pH As Single
			Dim pV As Single
			Dim pD As Integer
			If vSize.IsEmpty = False Then
				' 親ウィンドウのサイズを取得
				Try
					pSize = ParentControl.ClientSize
				Catch ex As Exception
					Trace.WriteLine("親ウィンドウのサイズを取得できません。")
					Throw
				End Try
				' Ratios of video size to parent size, used to scale the anchor point. For
				' example, a 640-wide video in an 800-wide parent gives 0.8.
				pH = CSng(vSize.Width) / CSng(pSize.Width)
				pV = CSng(vSize.Height) / CSng(pSize.Height)
				' pZoom is ByRef, so each call advances the caller's zoom step through 1 to 5 and
				' wraps after 5. A caller starting at 0 gets step 1 on the first call; a value
				' left below 0 after the increment matches no case, and pD stays 0.
				pZoom += 1
				If pZoom >= 6 Then
					pZoom = 1
				End If
				' Steps map to scale factors of pD / 10: 1.0, 1.4, 3.0, 4.4 and 6.4.
				Select Case pZoom
					Case 1
						pD = 10
					Case 2
						pD = 14
					Case 3
						pD = 30
					Case 4
						pD = 44
					Case 5
						pD = 64
				End Select
				' Floating division converted to Integer. For example, 640 * 14 / 10 gives 896.
				rect.Width = vSize.Width * pD / 10
				rect.Height = vSize.Height * pD / 10
				' Shifts the window so the point under (pX, pY) scales away from that spot. With
				' pX 400, pD 14 and pH 0.8, Math.Round(448) = 448 and X = -48.
				rect.X = pX - Math.Round(pX * pD / 10 * pH)
				rect.Y = pY - Math.Round(pY * pD / 10 * pV)
				'画面の切り替え
				If vSize.Width > pSize.Width AndAlso pD = 10 Then
					' At 1x, when the video is wider than the parent, the zoom result is replaced
					' by the same aspect fit that KeepAspectRate uses.
					If vSize.Width / vSize.Height < pSize.Width / pSize.Height Then
						' 親ウィンドウの方が横長
						rect.Height = pSize.Height - 9
						rect.Width = CInt(rect.Height * (vSize.Width / vSize.Height))
					Else
						' 親ウィンドウの方が縦長
						rect.Width = pSize.Width - 16
						rect.Height = CInt(rect.Width * (vSize.Height / vSize.Width))
					End If
					rect.X = (pSize.Width - rect.Width) \ 2
					rect.Y = (pSize.Height - rect.Height) \ 2
				End If
				' Applies the result whichever branch ran; the HRESULT is checked and thrown on
				' failure.
				CheckHRESULT(IVideoWindow.SetWindowPosition(rect.Left, rect.Top, rect.Width, rect.Height))
			End If

		End Sub

#End Region

		''' <summary>
		''' ビデオファイルを開きます。
		''' </summary>
		''' <param name="Filename"></param>
		''' <remarks></remarks>
		Public Sub OpenFile(ByVal Filename As String)
			Initialize()
			' Initialize discards any earlier graph first, so each OpenFile starts from an empty
			' graph.
			CheckHRESULT(IGraphBuilder.RenderFile(Filename, ""))

		End Sub
		Public Sub OpenFile2(ByVal Filename As String)
			' Renders into the current graph, or a newly created one if none exists, so filters
			' add to whatever OpenFile already built.
			CheckHRESULT(IGraphBuilder.RenderFile(Filename, ""))

		End Sub

		''' <summary>
		''' 画面の輝度を調整する
		''' </summary>
		''' <param name="Value">輝度</param>
		''' <remarks></remarks>
		Public Sub Brightness(ByVal Value As Integer)
			' Uses a separately created object from IAMVideoProcAmp, with the manual flag; the
			' returned HRESULT is not checked.
			IAMVideoProcAmp.Set(VideoProcAmpProperty.VideoProcAmp_Brightness, Value, VideoProcAmpFlags.VideoProcAmp_Flags_Manual)
		End Sub

	End Class

	''' <summary>
	''' COMExceptionをスローする機能を実装したクラスです。
	''' </summary>
	''' <remarks></remarks>
	Public Class DirectShowExceptionMaker
#Region "メンバ"
		''' <summary>
		''' Replaced on every CheckHRESULT call, success included. So it always describes the most
		''' recent checked result, not the most recent failure.
		''' </summary>
		Protected mLastException As DirectShowException
#End Region
		''' <summary>
		''' 直前のCOMExceptionオブジェクトを参照します。
		''' </summary>
		''' <value></value>
		''' <remarks></remarks>
		Public ReadOnly Property LastException() As DirectShowException
			Get
				' Before any check it reports S_OK instead of Nothing, so callers can read Message
				' or ErrorCode without a null test.
				If mLastException Is Nothing Then
					mLastException = New DirectShowException(DirectShowDefine.DirectShowHRESULT.S_OK)
				End If
				Return mLastException
			End Get
		End Property

		''' <summary>
		''' 関数の戻り値を検査し、失敗している場合 [DirectShowException] をスローします。
		''' </summary>
		''' <param name="HResult">関数の戻り値</param>
		''' <remarks></remarks>
		Protected Sub CheckHRESULT(ByVal HResult As Integer)
			CheckHRESULT(CType(HResult, DirectShowDefine.DirectShowHRESULT))
		End Sub

		''' <summary>
		''' 関数の戻り値を検査し、失敗している場合 [DirectShowException] をスローします。
		''' </summary>
		''' <param name="ErrCode">関数の戻り値</param>
		''' <remarks></remarks>
		Protected Sub CheckHRESULT(ByVal ErrCode As DirectShowDefine.DirectShowHRESULT)
			' Recorded before the test, so success codes such as the positive &H40237 are kept but
			' not thrown.
			mLastException = New DirectShowException(ErrCode)
			' Failure HRESULTs have the sign bit set, so any negative value throws and zero or a
			' positive value returns.
			If ErrCode < 0 Then
				Throw mLastException
			End If

		End Sub

	End Class

	''' <summary>
	''' DirectShowオブジェクトによって引き起こされる例外に関する情報が格納されます。
	''' </summary>
	''' <remarks></remarks>
	Public Class DirectShowException
		Inherits System.Runtime.InteropServices.COMException

		''' <summary>
		''' Copies only the error code; the message of the wrapped exception is not kept, and
		''' Message is rebuilt from the code.
		''' </summary>
		Public Sub New(ByRef ex As System.Runtime.InteropServices.COMException)
			MyBase.New()
			Me.HResult = ex.ErrorCode
		End Sub

		Public Sub New(ByVal HResult As DirectShowDefine.DirectShowHRESULT)
			Me.HResult = HResult
		End Sub

		''' <summary>
		''' エラーの説明をできるだけ取得します。
		''' </summary>
		''' <value></value>
		''' <remarks></remarks>
		Public Overrides ReadOnly Property Message() As String
			Get

				' The &H8… literals are negative Integers in VB, so they match failure codes read
				' from ErrorCode directly.
				Select Case MyBase.ErrorCode

#Region "成功コード"

					Case &H4022D '((long)0x0004022DL)
						Return "同じ名前のフィルタを追加しようとしたところ、名前を変更して処理が成功した。"
					Case &H40237 '((long)0x00040237L)
						Return "状態の移行が完了していない。"
					Case &H40242 '((long)0x00040242L)
						Return "このムービーにサポートされないフォーマットのストリームが含まれている。"
					Case &H40245 '((long)0x00040245L)
						Return "ファイルにいくつかの使用されていないプロパティ設定が含まれている。"
					Case &H40246 '((long)0x00040246L)
						Return "一部の接続が失敗して遅延した。"
					Case &H40250 '((long)0x00040250L)
						Return "指定されたリソースはもはや必要ない。"
					Case &H40254 '((long)0x00040254L)
						Return "永続グラフのメディア タイプに接続できない。"
					Case &H40257 '((long)0x00040257L)
						Return "ビデオ ストリームを再生できない。適切なレンダラが見つからなかった。"
					Case &H40258 '((long)0x00040258L)
						Return "オーディオ ストリームを再生できない。適切なレンダラが見つからなかった。"
					Case &H4025A '((long)0x0004025AL)
						Return "ビデオ ストリームを再生できない。フォーマット 'RPZA' はサポートされていない。"
					Case &H40260 '((long)0x00040260L)
						Return "返された値は予測値である。値の正確さを保証できない。"
					Case &H40263 '((long)0x00040263L)
						Return "この成功コードは、DirectShow の内部処理用に予約されている。"
					Case &H40267 '((long)0x00040267L)
						Return "ストリームがオフになった。"
					Case &H40268 '((long)0x00040268L)
						Return "フィルタはアクティブだが、データを出力することができない。「IMediaFilter::GetState」を参照すること。"

#End Region

#Region "エラーコード"

#Region "DirectShow固有のエラーコード"

					Case &H80040200 '((long)0x80040200L)
						Return "指定されたメディア タイプは無効である。"
					Case &H80040201 '((long)0x80040201L)
						Return "指定されたメディア サブタイプは無効である。"
					Case &H80040202 '((long)0x80040202L)
						Return "このオブジェクトは集成オブジェクトとしてのみ作成できる。"
					Case &H80040203 '((long)0x80040203L)
						Return "列挙オブジェクトの状態が変化して、列挙子の状態との矛盾が発生した。"
					Case &H80040204 '((long)0x80040204L)
						Return "処理に含まれるピンが既に少なくとも 1 つ接続されている。"
					Case &H80040205 '((long)0x80040205L)
						Return "フィルタがアクティブなので、この処理を実行できない。"
					Case &H80040206 '((long)0x80040206L)
						Return "指定されたいずれかのピンがメディア タイプをサポートしていない。"
					Case &H80040207 '((long)0x80040207L)
						Return "これらのピンに共通のメディア タイプがない。"
					Case &H80040208 '((long)0x80040208L)
						Return "同じ方向のピンを 2 つ接続することはできない。"
					Case &H80040209 '((long)0x80040209L)
						Return "ピンが接続されていないため、処理を実行できない。"
					Case &H8004020A '((long)0x8004020AL)
						Return "サンプル バッファ アロケータが利用不可能。"
					Case &H8004020B '((long)0x8004020BL)
						Return "実行時エラーが発生した。"
					Case &H8004020C '((long)0x8004020CL)
						Return "バッファ空間が設定されていない。"
					Case &H8004020D '((long)0x8004020DL)
						Return "バッファの大きさが足りない。"
					Case &H8004020E '((long)0x8004020EL)
						Return "無効なアラインメントが指定された。"
					Case &H8004020F '((long)0x8004020FL)
						Return "アロケータはコミットされなかった。「IMemAllocator::Commit」を参照すること。"
					Case &H80040210 '((long)0x80040210L)
						Return "1 つまたは複数のバッファがアクティブである。"
					Case &H80040211 '((long)0x80040211L)
						Return "アロケータがアクティブでないときはサンプルを割り当てることができない。"
					Case &H80040212 '((long)0x80040212L)
						Return "サイズが設定されていないので、メモリを割り当てることができない。"
					Case &H80040213 '((long)0x80040213L)
						Return "クロックが定義されていないので、同期を行えない。"
					Case &H80040214 '((long)0x80040214L)
						Return "品質シンクが定義されていないので、品質メッセージを送信できない。"
					Case &H80040215 '((long)0x80040215L)
						Return "必要なインターフェイスが実装されていない。"
					Case &H80040216 '((long)0x80040216L)
						Return "オブジェクトまたは名前が見つからなかった。"
					Case &H80040217 '((long)0x80040217L)
						Return "接続を確立する中間フィルタの組み合わせが見つからなかった。"
					Case &H80040218 '((long)0x80040218L)
						Return "ストリームをレンダリングするフィルタの組み合わせが見つからなかった。"
					Case &H80040219 '((long)0x80040219L)
						Return "フォーマットを動的に変更できない。"
					Case &H8004021A '((long)0x8004021AL)
						Return "カラー キーが設定されていない。"
					Case &H8004021B '((long)0x8004021BL)
						Return "現在のピン接続は IOverlay 転送を使っていない。"
					Case &H8004021C '((long)0x8004021CL)
						Return "現在のピン接続は IMemInputPin 転送を使っていない。"
					Case &H8004021D '((long)0x8004021DL)
						Return "カラー キーを設定すると、既に設定されているパレットと矛盾する可能性がある。"
					Case &H8004021E '((long)0x8004021EL)
						Return "パレットを設定すると、既に設定されているカラー キーと矛盾する可能性がある。"
					Case &H8004021F '((long)0x8004021FL)
						Return "一致するカラー キーがない。"
					Case &H80040220 '((long)0x80040220L)
						Return "パレットが利用不可能。"
					Case &H80040221 '((long)0x80040221L)
						Return "ディスプレイはパレットを使わない。"
					Case &H80040222 '((long)0x80040222L)
						Return "現在のディスプレイ設定に対して色が多すぎる。"
					Case &H80040223 '((long)0x80040223L)
						Return "サンプルの処理を待っている間に状態が変化した。"
					Case &H80040224 '((long)0x80040224L)
						Return "フィルタが停止していないので、処理を実行できない。"
					Case &H80040225 '((long)0x80040225L)
						Return "フィルタが停止していないため、処理を実行できなかった。"
					Case &H80040226 '((long)0x80040226L)
						Return "フィルタが実行されていないので、処理を実行できない。"
					Case &H80040227 '((long)0x80040227L)
						Return "フィルタが不正な状態にあるため、処理を実行できなかった。"
					Case &H80040228 '((long)0x80040228L)
						Return "サンプルの開始タイムがサンプルの終了タイムの後になっている。"
					Case &H80040229 '((long)0x80040229L)
						Return "提供された矩形が無効である。"
					Case &H8004022A '((long)0x8004022AL)
						Return "このピンは、提供されたメディア タイプを使えない。"
					Case &H8004022B '((long)0x8004022BL)
						Return "このサンプルはレンダリングできない。"
					Case &H8004022C '((long)0x8004022CL)
						Return "ストリームの終わりに到達しているので、このサンプルをレンダリングできない。"
					Case &H8004022D '((long)0x8004022DL)
						Return "同じ名前のフィルタを追加しようとしたが失敗した。"
					Case &H8004022E '((long)0x8004022EL)
						Return "タイムアウト期間が過ぎた。"
					Case &H8004022F '((long)0x8004022FL)
						Return "ファイル フォーマットが無効である。"
					Case &H80040230 '((long)0x80040230L)
						Return "リストが使い果たされた。"
					Case &H80040231 '((long)0x80040231L)
						Return "フィルタ グラフが循環している。"
					Case &H80040232 '((long)0x80040232L)
						Return "この状態での更新は許されない。"
					Case &H80040233 '((long)0x80040233L)
						Return "過去のタイムのコマンドをキューに入れようとした。"
					Case &H80040234 '((long)0x80040234L)
						Return "キューに入れられたコマンドは既にキャンセルされていた。"
					Case &H80040235 '((long)0x80040235L)
						Return "ファイルが壊れているのでレンダリングできない。"
					Case &H80040236 '((long)0x80040236L)
						Return "IOverlay アドバイズ リンクが既に存在している。"
					Case &H80040238 '((long)0x80040238L)
						Return "フルスクリーン モードは利用できない。"
					Case &H80040239 '((long)0x80040239L)
						Return "このアドバイズは正常に設定されていないのでキャンセルできない。"
					Case &H8004023A '((long)0x8004023AL)
						Return "フルスクリーン モードは利用できない。"
					Case &H8004023B '((long)0x8004023BL)
						Return "フルスクリーン モードでは IVideoWindow メソッドを呼び出せない。"
					Case &H80040240 '((long)0x80040240L)
						Return "このファイルのメディア タイプが認識されない。"
					Case &H80040241 '((long)0x80040241L)
						Return "このファイルのソース フィルタをロードできない。"
					Case &H80040243 '((long)0x80040243L)
						Return "ファイルが不完全である。"
					Case &H80040244 '((long)0x80040244L)
						Return "ファイルのバージョン番号が無効である。"
					Case &H80040247 '((long)0x80040247L)
						Return "このファイルは壊れている。無効なクラス識別子が含まれている。"
					Case &H80040248 '((long)0x80040248L)
						Return "このファイルは壊れている。無効なメディア タイプが含まれている。"
					Case &H80040249 '((long)0x80040249L)
						Return "このサンプルにはタイム スタンプが設定されていない。"
					Case &H80040251 '((long)0x80040251L)
						Return "このサンプルにはメディア タイムが設定されていない。"
					Case &H80040252 '((long)0x80040252L)
						Return "メディア タイム フォーマットが選択されていない。"
					Case &H80040253 '((long)0x80040253L)
						Return "オーディオ デバイスがモノラル専用なので、バランスを変更できない。"
					Case &H80040255 '((long)0x80040255L)
						Return "ビデオ ストリームを再生できない。適切なデコンプレッサが見つからなかった。"
					Case &H80040256 '((long)0x80040256L)
						Return "オーディオ ストリームを再生できない。オーディオ ハードウェアが利用できない、またはハードウェアがサポートされていない。"
					Case &H80040259 '((long)0x80040259L)
						Return "ビデオ ストリームを再生できない。フォーマット 'RPZA' はサポートされていない。"
					Case &H8004025B '((long)0x8004025BL)
						Return "DirectShow はこのプロセッサ上で MPEG ムービーを再生できない。"
					Case &H8004025C '((long)0x8004025CL)
						Return "オーディオ ストリームを再生できない。このオーディオ フォーマットはサポートされていない。"
					Case &H8004025D '((long)0x8004025DL)
						Return "ビデオ ストリームを再生できない。このビデオ フォーマットはサポートされていない。"
					Case &H8004025E '((long)0x8004025EL)
						Return "このビデオ ストリームは規格に準拠していないので DirectShow で再生できない。"
					Case &H8004025F '((long)0x8004025FL)
						Return "フィルタ グラフに存在しないオブジェクトに要求された関数を実行できない。"
					Case &H80040261 '((long)0x80040261L)
						Return "オブジェクトのタイム フォーマットにアクセスできない。"
					Case &H80040262 '((long)0x80040262L)
						Return "ストリームが読み出し専用で、フィルタによってデータが変更されているので、接続を確立できない。"
					Case &H80040264 '((long)0x80040264L)
						Return "バッファが十分に満たされていない。"
					Case &H80040265 '((long)0x80040265L)
						Return "ファイルを再生できない。フォーマットがサポートされていない。"
					Case &H80040266 '((long)0x80040266L)
						Return "同じ転送をサポートしていないのでピンどうしを接続できない。"
					Case &H80040269 '((long)0x80040269L)
						Return "デバイスがビデオ CD を正常に読み出せない、またはビデオ CD のデータが壊れている。"
					Case &H80040270 '((long)0x80040270L)
						Return "サンプルに終了タイムではなく開始タイムが設定されていた。この場合、返される終了タイムは開始タイムに 1 を加えた値に設定される。"
					Case &H80040271 '((long)0x80040271L)
						Return "このディスプレイ解像度と色数に対してビデオ メモリが不十分である。解像度を低くするとよい。"
					Case &H80040272 '((long)0x80040272L)
						Return "ビデオ ポート接続ネゴシエーション プロセスが失敗した。"
					Case &H80040273 '((long)0x80040273L)
						Return "Microsoft DirectDraw がインストールされていない、またはビデオ カードの能力が適切でない。ディスプレイが 16 色モードでないことを確認すること。"
					Case &H80040274 '((long)0x80040274L)
						Return "ビデオ ポート ハードウェアが利用できない、またはハードウェアが応答しない。"
					Case &H80040275 '((long)0x80040275L)
						Return "キャプチャ ハードウェアが利用できない、またはハードウェアが応答しない。"
					Case &H80040276 '((long)0x80040276L)
						Return "この時点でこのユーザー操作は DVD コンテンツによって禁止されている。"
					Case &H80040277 '((long)0x80040277L)
						Return "現在のドメインでこの処理は許可されていない。"
					Case &H80040278 '((long)0x80040278L)
						Return "要求されたボタンが利用できない。"
					Case &H80040279 '((long)0x80040279L)
						Return "DVD-Video 再生グラフが作成されていない。"
					Case &H8004027A '((long)0x8004027AL)
						Return "DVD-Video 再生グラフの作成が失敗した。"
					Case &H8004027B '((long)0x8004027BL)
						Return "デコーダが不十分だったために、DVD-Video 再生グラフが作成できなかった。"
					Case &H8004028B '((long)0x8004028BL)
						Return "DVD ナビゲータはカラオケ モードではない。"
					Case &H8004028E '((long)0x8004028EL)
						Return "コマ送りはサポートされていない。"
					Case &H80040293 '((long)0x80040293L)
						Return "ピンは既に呼び出し元のスレッドでブロックされている。"
					Case &H80040294 '((long)0x80040294L)
						Return "ピンは既に他のスレッドでブロックされている。"
					Case &H80040295 '((long)0x80040295L)
						Return "このフィルタの使用は、ソフトウェア キーによって制限されている。アプリケーションは、フィルタのロックを解除しなければならない。"

#End Region

#Region "共通エラーコード"

					Case &H800403F2 ' ((long)0x800403F2L)
						Return "レジストリ エントリが壊れている。"
					Case &H80004001 '(0x80004001L)
						Return "実装されていません。"
					Case &H8007000E '(0x8007000EL)
						Return "メモリが足りません。"
					Case &H80070057 '(0x80070057L)
						Return "引数が不正です。"
					Case &H80004002 '(0x80004002L)
						Return "インターフェースがありません。"
					Case &H80004003 '(0x80004003L)
						Return "NULLポインタが引数に指定されました。"
					Case &H80070006 '(0x80070006L)
						Return "不正なハンドルです。"
					Case &H80004004 '(0x80004004L)
						Return "操作が中止されました。"
					Case &H80004005 '(0x80004005L)
						Return "失敗しました。"
					Case &H80070005 '(0x80070005L)
						Return "アクセスは拒否されました。"
					Case &H0
						Return "成功"
#End Region

#End Region


					' For example, an unlisted code 80041234 in hex yields "不明なエラーです。(80041234)".
					' Hex prints negative codes in their 8-digit two's-complement form.
					Case Else
						Return "不明なエラーです。(" & Hex(MyBase.ErrorCode) & ")"
				End Select


			End Get
		End Property

		''' <summary>
		''' DirectShowException の例外エラー番号を取得します。
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shadows Function ErrorCode() As DirectShowDefine.DirectShowHRESULT
			' Shadows the base ErrorCode property, so the typed value is seen only through a
			' DirectShowException reference; through a COMException reference the base Integer
			' property is used.
			Dim hr As DirectShowDefine.DirectShowHRESULT = MyBase.ErrorCode
			Return hr
		End Function

	End Class

	''' <summary>
	''' Flag values passed to IAMVideoProcAmp.Set; Brightness always uses the manual value.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(False)>
	Public Enum VideoProcAmpFlags
		VideoProcAmp_Flags_Auto = &H1
		VideoProcAmp_Flags_Manual = &H2
	End Enum

	<System.Runtime.InteropServices.ComVisible(False)>
	Public Enum VideoProcAmpProperty
		''' <summary>
		''' Members number upward from 0 in declaration order, so Contrast is 1 and Gain is 9;
		''' reordering them changes the values passed to Set.
		''' </summary>
		VideoProcAmp_Brightness = 0
		VideoProcAmp_Contrast
		VideoProcAmp_Hue
		VideoProcAmp_Saturation
		VideoProcAmp_Sharpness
		VideoProcAmp_Gamma
		VideoProcAmp_ColorEnable
		VideoProcAmp_WhiteBalance
		VideoProcAmp_BacklightCompensation
		VideoProcAmp_Gain
	End Enum

End Module
