Imports System.Drawing
Imports System.Drawing.Drawing2D


''' <summary>
''' 図形描画パラメータ
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoShapeDrawArgs
	Implements IDisposable


	''' <summary>
	''' 描画デバイス
	''' </summary>
	''' <remarks>
	''' <para>描画デバイスを示す</para>
	''' </remarks>
	<NonSerialized()> _
	Public Device As SdoDevice = Nothing


	''' <summary>
	''' 接続点の描画ペン
	''' </summary>
	''' <remarks>
	''' <para>接続点の描画時に使用</para>
	''' </remarks>
	Public ConnectPointDrawPen As New Pen(Color.Blue, 0)

	''' <summary>
	''' 接続点の描画背景ペン
	''' </summary>
	''' <remarks>
	''' <para>接続点の描画背景時に使用</para>
	''' </remarks>
	Public ConnectPointBackPen As New Pen(Color.White, 3)

	''' <summary>
	''' 座標点の描画ペン
	''' </summary>
	''' <remarks>
	''' <para>補完時の座標点の描画時に使用</para>
	''' </remarks>
	Public LocationPointDrawPen As New Pen(Color.Red, 0)

	''' <summary>
	''' 座標点の描画塗りブラシ
	''' </summary>
	''' <remarks>
	''' <para>補完時の座標点の描画時に使用</para>
	''' </remarks>
	Public LocationPointFillBrash As Brush = New SolidBrush(Color.Red)

	''' <summary>
	''' 用紙を描画するか
	''' </summary>
	''' <remarks></remarks>
	Public PaperDraw As Boolean = True

	''' <summary>
	''' グリッドを描画するか
	''' </summary>
	''' <remarks></remarks>
	Public GridDraw As Boolean = True

	''' <summary>
	''' 印刷モードか
	''' </summary>
	''' <remarks>
	''' <para>印刷時の描画ならTrue</para>
	''' </remarks>
	Public PrintMode As Boolean = False


	''' <summary>
	''' 図形描画色
	''' </summary>
	''' <remarks>
	''' <para>図形の描画色が設定されている場合、この色で描画されます</para>
	''' </remarks>
	Public ShapeColor As Color = Color.Empty

	''' <summary>
	''' 図形の線幅を描画するか
	''' </summary>
	''' <remarks>
	''' <para>図形の線幅を描画するか示します</para>
	''' </remarks>
	Public LineWidthDraw As Boolean = True

	''' <summary>
	''' 図形の線幅の縁を描画するか
	''' </summary>
	''' <remarks>
	''' <para>図形の線幅の縁を描画するか示します</para>
	''' </remarks>
	Public LineWidthEdgeDraw As Boolean = False

	''' <summary>
	''' 塗りを描画するか
	''' </summary>
	''' <remarks>
	''' <para>塗りの部分を描画するか示します</para>
	''' </remarks>
	Public FillDraw As Boolean = True

	''' <summary>
	''' 開始点を強調表示するか
	''' </summary>
	''' <remarks>
	''' </remarks>
	Public StartingPointDraw As Boolean = True

	''' <summary>
	''' 機能点を強調表示するか
	''' </summary>
	''' <remarks>
	''' </remarks>
	Public FunctionPointsDraw As Boolean = True

	''' <summary>
	''' 用紙の右側の描画色を示す
	''' </summary>
	''' <remarks>相対角度に対する色を用いる必要に応じて設定((/p,p/)近傍と、(p,/p)近傍などに使用</remarks>
	Public PaperColorRightDarkMode As SdoColorRightDarkModes = SdoColorRightDarkModes.Dark

	''' <summary>
	''' 色をモノクロか
	''' </summary>
	''' <remarks></remarks>
	Public Monochrome As Boolean = False


	''' <summary>
	''' イメージの拡大表示時の補間品質
	''' </summary>
	Public ImageZoomQuality As New ImageZoomQuality()


	''' <summary>
	''' Disposeされたかどうかを示す
	''' </summary>
	''' <remarks></remarks>
	Protected _isDisposed As Boolean = False

	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="device">描画デバイス</param>
	''' <remarks></remarks>
	Public Sub New(ByVal device As SdoDevice)
		' Only the device is set here. Every other setting keeps its field default: paper,
		' grid, line widths, fill, starting point and function points are drawn, the paper
		' mode is Dark, and monochrome is off.
		Me.Device = device
	End Sub

	''' <summary>
	''' コピーコンストラクタ
	''' </summary>
	''' <param name="device">描画デバイス</param>
	''' <param name="d">コピー元の値、該当コンストラクタは行わない</param>
	''' <remarks></remarks>
	Public Sub New(ByVal device As SdoDevice, ByVal d As SdoShapeDrawArgs)
		' Chains to the single-argument constructor, so the device comes from the device
		' argument and never from d. d must not be Nothing, or the first read of its fields
		' throws.
		Me.New(device)
		' The pens and the brush are assigned, not copied. This instance and d hold the same
		' Pen and Brush objects, so changing a pen's colour or width through one is seen by
		' the other.
		Me.ConnectPointDrawPen.Dispose()
		Me.ConnectPointBackPen.Dispose()
		Me.LocationPointDrawPen.Dispose()
		Me.LocationPointFillBrash.Dispose()
		Me.ConnectPointDrawPen = d.ConnectPointDrawPen
		Me.ConnectPointBackPen = d.ConnectPointBackPen
		Me.LocationPointDrawPen = d.LocationPointDrawPen
		Me.LocationPointFillBrash = d.LocationPointFillBrash
		Me.PaperDraw = d.PaperDraw
		Me.GridDraw = d.GridDraw
		Me.PrintMode = d.PrintMode
		Me.ShapeColor = d.ShapeColor
		Me.LineWidthDraw = d.LineWidthDraw
		Me.LineWidthEdgeDraw = d.LineWidthEdgeDraw
		Me.FillDraw = d.FillDraw
		Me.StartingPointDraw = d.StartingPointDraw
		Me.FunctionPointsDraw = d.FunctionPointsDraw
		Me.PaperColorRightDarkMode = d.PaperColorRightDarkMode
		Me.Monochrome = d.Monochrome
		' ImageZoomQuality is the one member rebuilt as a new object. Replacing or changing it
		' here leaves the object held by d untouched.
		Me.ImageZoomQuality = New ImageZoomQuality(d.ImageZoomQuality)
	End Sub


	''' <summary>
	''' すでにDispose済みかどうか
	''' </summary>
	''' <returns>既にDispose済みならTrue</returns>
	''' <remarks></remarks>
	Public Function IsDisposed() As Boolean
		Return Me._isDisposed
	End Function

	''' <summary>
	''' Disposeする
	''' </summary>
	''' <param name="disposing">Disposeを行うならTrue</param>
	''' <remarks></remarks>
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		' The flag makes every call after the first do nothing. The fields are only cleared
		' and Dispose is not called on the pens or the brush. Another instance built by the
		' copy constructor can still hold and use the same objects.
		If Me._isDisposed = False Then
			Me.Device = Nothing
			Me.ConnectPointBackPen = Nothing
			Me.ConnectPointDrawPen = Nothing
			Me.LocationPointDrawPen = Nothing
			Me.LocationPointFillBrash = Nothing
			Me._isDisposed = True
		End If
	End Sub

	''' <summary>
	''' リソースの解放
	''' </summary>
	''' <remarks>リソースの解放</remarks>
	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		' The class declares no finalizer. Suppressing finalization only matters for a
		' subclass that adds one.
		GC.SuppressFinalize(Me)
	End Sub
End Class

''' <summary>
''' マウスアクションによる処理を考慮した描画パラメータ
''' </summary>
''' <remarks></remarks>
Public Class SdoMouseActionDrawArgs
	Inherits SdoShapeDrawArgs

	''' <summary>
	''' 描画に使われるふでを表す
	''' </summary>
	''' <remarks>操作している図形の描画、編集時にのみ有効な値</remarks>
	Public DrawPen As Pen = Nothing

	''' <summary>
	''' 補助線描画に使われるふでを表す
	''' </summary>
	''' <remarks>操作している図形の描画、編集時にのみ有効な値</remarks>
	Public SupportDrawPen As Pen = Nothing

	''' <summary>
	''' 極線の描画に使われるふでを表す
	''' </summary>
	''' <remarks></remarks>
	Public PoleLinePen As Pen = Nothing

	''' <summary>
	''' 範囲選択枠の描画に使われるふでを表す
	''' </summary>
	''' <remarks></remarks>
	Public SelectionRectPen As Pen = Nothing

	''' <summary>
	''' スナップグリッドの描画に使われるふでを表す
	''' </summary>
	''' <remarks></remarks>
	Public SnapGridPen As Pen = Nothing

	''' <summary>
	''' 交点表示に使われるふでを表す
	''' </summary>
	''' <remarks></remarks>
	Public SnapIntersectPointPen As Pen = Nothing

	''' <summary>
	''' 先端部表示に使われるふでを表す
	''' </summary>
	''' <remarks></remarks>
	Public SnapTipPointPen As Pen = Nothing

	''' <summary>
	''' 中点表示に使われるふでを表す
	''' </summary>
	''' <remarks></remarks>
	Public SnapMiddlePointPen As Pen = Nothing

	''' <summary>
	''' 線上表示に使われるふでを表す
	''' </summary>
	''' <remarks></remarks>
	Public SnapOnLinePointPen As Pen = Nothing

	''' <summary>
	''' 接続点表示に使われるふでを表す
	''' </summary>
	''' <remarks></remarks>
	Public SnapConnectPointPen As Pen = Nothing

	''' <summary>
	''' 図形の接続点表示に使われるふでを表す
	''' </summary>
	''' <remarks></remarks>
	Public SnapConnectPointShapePen As Pen = Nothing

	''' <summary>
	''' 標的接続点付近の直角表示に使われるふでを表す
	''' </summary>
	''' <remarks></remarks>
	Public SnapRightAngleNearConnectPointPen As Pen = Nothing

	''' <summary>
	''' 線の等間隔点表示に使われるふでを表す
	''' </summary>
	''' <remarks></remarks>
	Public SnapLineIntervalPointPen As Pen = Nothing

	''' <summary>
	''' 極線上点表示に使われるふでを表す
	''' </summary>
	''' <remarks></remarks>
	Public SnapPoleLineOnPointPen As Pen = Nothing


	''' <summary>
	''' 対象図形に適合する接続点表示に使われるふでを表す
	''' </summary>
	''' <remarks></remarks>
	Public FitConnectPointBrush As Brush = Nothing


	''' <summary>
	''' 操作編集ハンドル描画に使われるブラシを表す
	''' </summary>
	''' <remarks></remarks>
	Public ActiveEditHandleBrush As Brush = Nothing


	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="device">描画デバイス</param>
	''' <param name="shapeDrawArgs">図形描画処理にわたすパラメータ</param>
	''' <remarks></remarks>
	Public Sub New(ByVal device As SdoDevice, ByVal shapeDrawArgs As SdoShapeDrawArgs)
		' The settings come from shapeDrawArgs through the base copy constructor. Every pen
		' and brush declared in this class starts as Nothing until the caller assigns it.
		MyBase.New(device, shapeDrawArgs)
	End Sub

	''' <summary>
	''' Disposeする
	''' </summary>
	''' <param name="disposing">Disposeを行うならTrue</param>
	''' <remarks></remarks>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' The subclass fields are cleared before the base runs. The base checks the same flag
		' and sets it itself, so on the first call both parts are cleared.
		If Me._isDisposed = False Then
			Me.DrawPen = Nothing
			Me.SupportDrawPen = Nothing
			Me.PoleLinePen = Nothing
			Me.SelectionRectPen = Nothing
			Me.SnapGridPen = Nothing
			Me.SnapIntersectPointPen = Nothing
			Me.SnapTipPointPen = Nothing
			Me.SnapMiddlePointPen = Nothing
			Me.SnapOnLinePointPen = Nothing
			Me.SnapConnectPointPen = Nothing
			Me.SnapConnectPointShapePen = Nothing
			Me.SnapRightAngleNearConnectPointPen = Nothing
			Me.SnapLineIntervalPointPen = Nothing
			Me.SnapPoleLineOnPointPen = Nothing
			Me.FitConnectPointBrush = Nothing
			Me.ActiveEditHandleBrush = Nothing

			' Keep this call last and leave _isDisposed to the base. If the flag were set here
			' first, the base would see it and skip clearing the device and its own pens.
			MyBase.Dispose(disposing)
		End If
	End Sub

End Class

''' <summary>
''' 図形の選択状態描画のための描画パラメータ
''' </summary>
Public Class SdoShapeSelectionDrawArgs
	Implements IDisposable

	''' <summary>
	''' This flag is separate from the one in SdoShapeDrawArgs, because this class does not
	''' derive from it.
	''' </summary>
	Protected _disposed As Boolean = False

	Public Device As SdoDevice = Nothing
	Public DrawPenOfBase As Pen = Nothing

	''' <summary>
	''' 図形編集点描画用の図形の範囲用ブラシ
	''' </summary>
	Public DrawPen As Pen = Nothing

	''' <summary>
	''' 図形編集点描画用の図形の範囲用ブラシ
	''' </summary>
	Public RegionBrush As Brush = Nothing

	''' <summary>
	''' 編集点描画用のペン
	''' </summary>
	Public EditHandleOuterPen As Pen = Nothing

	''' <summary>
	''' 操作ピン編集ハンドル描画用の図形の描画用ペン
	''' </summary>
	Public EditHandlePinPen As Pen = Nothing

	''' <summary>
	''' 移動編集ハンドル描画用の図形の描画用ペン
	''' </summary>
	Public EditHandleMovePen As Pen = Nothing

	''' <summary>
	''' 変形編集ハンドル描画用の図形の描画用ペン
	''' </summary>
	Public EditHandleDeformPen As Pen = Nothing

	''' <summary>
	''' 調整編集ハンドル描画用の図形の描画用ペン
	''' </summary>
	Public EditHandleAdjustPen As Pen = Nothing

	''' <summary>
	''' 編集点描画用の塗りブラシ
	''' </summary>
	''' <remarks></remarks>
	Public EditHandleLockedBrush As Brush = Nothing

	''' <summary>
	''' Only the device is set. All pens and brushes stay Nothing until assigned.
	''' </summary>
	Public Sub New(ByVal device As SdoDevice)
		Me.Device = device
	End Sub

	''' <summary>
	''' This is a shallow copy. The device, pens and brushes are the same objects as in d, and d
	''' must not be Nothing.
	''' </summary>
	Public Sub New(ByVal d As SdoShapeSelectionDrawArgs)
		Me.Device = d.Device
		Me.DrawPenOfBase = d.DrawPenOfBase
		Me.DrawPen = d.DrawPen
		Me.RegionBrush = d.RegionBrush
		Me.EditHandleOuterPen = d.EditHandleOuterPen
		Me.EditHandlePinPen = d.EditHandlePinPen
		Me.EditHandleMovePen = d.EditHandleMovePen
		Me.EditHandleDeformPen = d.EditHandleDeformPen
		Me.EditHandleAdjustPen = d.EditHandleAdjustPen
		Me.EditHandleLockedBrush = d.EditHandleLockedBrush
	End Sub

	Public Sub New(ByVal d As SdoShapeDrawArgs,
				   ByVal shapeDrawArgs As SdoShapeDrawArgs,
				   ByVal drawPenOfBase As Pen,
				   ByVal drawPen As Pen,
				   ByVal regionBrush As Brush,
				   ByVal editHandleOuterPen As Pen,
				   ByVal editHandlePinPen As Pen,
				   ByVal editHandleMovePen As Pen,
				   ByVal editHandleDeformPen As Pen,
				   ByVal editHandleAdjustPen As Pen,
				   ByVal editHandleLockedBrash As Brush)
		' Only the device is taken from d, so d must not be Nothing. The pens and brushes are
		' stored exactly as passed, including Nothing.
		Me.Device = d.Device
		Me.DrawPen = drawPen
		Me.DrawPenOfBase = drawPenOfBase
		Me.RegionBrush = regionBrush
		Me.EditHandleOuterPen = editHandleOuterPen
		Me.EditHandlePinPen = editHandlePinPen
		Me.EditHandleMovePen = editHandleMovePen
		Me.EditHandleDeformPen = editHandleDeformPen
		Me.EditHandleAdjustPen = editHandleAdjustPen
		Me.EditHandleLockedBrush = editHandleLockedBrash
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

	''' <summary>
	''' Repeated calls do nothing after the first. References are dropped without disposing the
	''' pens or brushes, so any other holder of them can keep drawing.
	''' </summary>
	Protected Overridable Sub Dispose(disposing As Boolean)
		If Not _disposed Then
			Me.Device = Nothing

			Me.DrawPenOfBase = Nothing
			Me.DrawPen = Nothing
			Me.RegionBrush = Nothing
			Me.EditHandleOuterPen = Nothing
			Me.EditHandlePinPen = Nothing
			Me.EditHandleMovePen = Nothing
			Me.EditHandleDeformPen = Nothing
			Me.EditHandleAdjustPen = Nothing
			Me.EditHandleLockedBrush = Nothing

			_disposed = True
		End If
	End Sub
End Class


''' <summary>
''' ペン
''' </summary>
<Serializable()> _
Public Class SdoDrawPen
	Implements IDisposable

	''' <summary>
	''' 描画用ペン
	''' </summary>
	Public Pen As Pen = Nothing

	''' <summary>
	''' 新しいカスタムライン開始キャップ（矢印形状）
	''' </summary>
	''' <remarks></remarks>
	Private _newCustomStartCap As CustomLineCap = Nothing

	''' <summary>
	''' 新しいカスタムライン終了キャップ（矢印形状）
	''' </summary>
	''' <remarks></remarks>
	Private _newCustomEndCap As CustomLineCap = Nothing


	''' <summary>
	''' Disposeされたかどうかを示す
	''' </summary>
	''' <remarks></remarks>
	Private _isDisposed As Boolean = False

	''' <summary>
	''' ペンをこのインスタンスが所有しているか
	''' </summary>
	Private _ownsPen As Boolean = False

	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="pen"></param>
	''' <param name="newCustomStartCap"></param>
	''' <param name="newCustomEndCap"></param>
	''' <remarks></remarks>
	Public Sub New(ByVal pen As Pen,
				   ByVal newCustomStartCap As CustomLineCap,
				   ByVal newCustomEndCap As CustomLineCap)
		' The pen and caps are stored as given, not copied.
		Me.Pen = pen
		Me._newCustomStartCap = newCustomStartCap
		Me._newCustomEndCap = newCustomEndCap
	End Sub

	''' <summary>
	''' Disposeする
	''' </summary>
	''' <param name="disposing">Disposeを行うならTrue</param>
	''' <remarks></remarks>
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		' The references are cleared. The Pen is disposed only when it was created by
		' FromParam; the CustomLineCap objects are not disposed here.
		If Me._isDisposed = False Then
			If Me._ownsPen AndAlso Me.Pen IsNot Nothing Then
				Me.Pen.Dispose()
			End If
			Me.Pen = Nothing
			Me._newCustomStartCap = Nothing
			Me._newCustomEndCap = Nothing

			Me._isDisposed = True
		End If
	End Sub

	''' <summary>
	''' リソースの解放
	''' </summary>
	''' <remarks>リソースの解放</remarks>
	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub


	''' <summary>
	''' すでにDispose済みかどうか
	''' </summary>
	''' <returns>既にDispose済みならTrue</returns>
	''' <remarks></remarks>
	Public Function IsDisposed() As Boolean
		Return Me._isDisposed
	End Function

	''' <summary>
	''' ペンの太さを取得する
	''' </summary>
	''' <param name="lineWidth">ペン幅</param>
	''' <param name="d">描画パラメータ</param>
	''' <returns>描画パラメータを考慮したペンの太さ</returns>
	''' <remarks></remarks>
	Public Shared Function GetDrawPenWidth(ByVal lineWidth As Single, ByVal d As SdoShapeDrawArgs) As Single
		' Returns 0 when d is Nothing or LineWidthDraw is off. Otherwise the width is scaled
		' by the X factor alone: lineWidth 0.5 with ViewWorldPerDeviceX 4 gives 2. When
		' LineWidthDraw is on, d.Device must be set.
		Dim width As Single = 0

		If d IsNot Nothing Then
			If d.LineWidthDraw Then
				width = CSng(lineWidth * d.Device.ViewWorldPerDeviceX)
			End If
		End If

		Return width
	End Function

	''' <summary>
	''' 描画するペンを作成する
	''' </summary>
	''' <param name="d">描画パラメータ</param>
	''' <param name="layer">描画するレイヤー</param>
	''' <param name="lineColor">線の色</param>
	''' <param name="lineStyle">線のスタイル</param>
	''' <param name="lineWidth">ペン幅</param>
	''' <param name="lineWidthIsPixel">ペン幅をピクセル指定なら特</param>
	''' <returns>描画するペン</returns>
	''' <remarks></remarks>
	Public Shared Function FromParam(ByVal d As SdoShapeDrawArgs,
									 ByVal layer As SdoLayer,
									 ByVal lineColor As Color,
									 ByVal lineStyle As DashStyle,
									 ByVal lineWidth As Single,
									 ByVal lineWidthIsPixel As Boolean) As SdoDrawPen
		' With no tip style information, both ends keep the round caps set in the full
		' overload.
		Return FromParam(d, layer, lineColor, lineStyle, lineWidth, lineWidthIsPixel, Nothing, Nothing)
	End Function

	''' <summary>
	''' 描画するペンを作成する
	''' </summary>
	''' <param name="d">描画パラメータ</param>
	''' <param name="layer">描画するレイヤー</param>
	''' <param name="lineColor">線の色</param>
	''' <param name="lineStyle">線のスタイル</param>
	''' <param name="lineWidth">ペン幅</param>
	''' <param name="lineWidthIsPixel">ペン幅をピクセル指定なら特</param>
	''' <param name="lineStartTipPointStyleInfo">線開始点の先端部装飾の情報、利用しない場合、Nothing</param>
	''' <param name="lineEndTipPointStyleInfo">線終了点の先端部装飾の情報、利用しない場合、Nothing</param>
	''' <returns>描画するペン</returns>
	''' <remarks></remarks>
	Public Shared Function FromParam(ByVal d As SdoShapeDrawArgs,
									 ByVal layer As SdoLayer,
									 ByVal lineColor As Color,
									 ByVal lineStyle As DashStyle,
									 ByVal lineWidth As Single,
									 ByVal lineWidthIsPixel As Boolean,
									 ByVal lineStartTipPointStyleInfo As SdoLineTipPointStyleInfo,
									 ByVal lineEndTipPointStyleInfo As SdoLineTipPointStyleInfo) As SdoDrawPen
		' Precedence is d.ShapeColor when it is not empty, else layer.DrawColor when a layer
		' is given and its colour is not empty, else lineColor. Unlike GetDrawPenWidth, d must
		' not be Nothing here.
		Dim drawColor As Color = lineColor

		If Not (SdoTools.IsColorEmpty(d.ShapeColor)) Then
			'図形に描画色が設定されていればそれを使う
			drawColor = d.ShapeColor
		Else
			If layer IsNot Nothing AndAlso Not (SdoTools.IsColorEmpty(layer.DrawColor)) Then
				'図形より優先して、レイヤーに色設定があればそれをつかう
				drawColor = layer.DrawColor
			End If
		End If

		' Grey conversion runs before the black and white test below, so that test sees the
		' converted colour.
		If d.Monochrome Then
			drawColor = SdoTools.ConvGrayScaleColor(drawColor)
		End If

		' Compared through ToArgb because Color equality also compares names.
		' Color.FromArgb(0, 0, 0) matches Color.Black here, but a black with alpha below 255
		' does not.
		If drawColor.ToArgb() = Color.Black.ToArgb() Then
			Dim mode As SdoColorRightDarkModes = d.PaperColorRightDarkMode
			' Dark mode turns pure black into white, and Light mode turns pure white into
			' black. Any other colour or mode leaves drawColor unchanged.
			If mode = SdoColorRightDarkModes.Dark Then
				drawColor = Color.White
			End If
		ElseIf drawColor.ToArgb() = Color.White.ToArgb() Then
			Dim mode As SdoColorRightDarkModes = d.PaperColorRightDarkMode
			If mode = SdoColorRightDarkModes.Light Then
				drawColor = Color.Black
			End If
		End If

		Dim drawPen As Pen = Nothing
		' A pixel width is used as is, while a world width is scaled through GetDrawPenWidth.
		' A lineWidth of 0, or LineWidthDraw off, uses the Pen constructor without a width,
		' which gives width 1.
		If d.LineWidthDraw AndAlso lineWidth <> 0 Then
			If lineWidthIsPixel = True Then
				drawPen = New Pen(drawColor, lineWidth)
			Else
				drawPen = New Pen(drawColor, SdoDrawPen.GetDrawPenWidth(lineWidth, d))
			End If
		Else
			'幅0の場合スクリーン座標系で自動的決まる太さで描く
			drawPen = New Pen(drawColor)
		End If
		' Round join and round caps are the defaults for both ends. The tip styles below can
		' override the start and end separately.
		drawPen.DashStyle = lineStyle
		drawPen.LineJoin = LineJoin.Round
		drawPen.StartCap = LineCap.Round
		drawPen.EndCap = LineCap.Round

		Dim customStartCap As CustomLineCap = Nothing
		Dim customEndCap As CustomLineCap = Nothing

		' Each end is handled on its own. A Nothing info or a Nothing style keeps the round
		' cap, an arrow style gets Flat, and any other style takes its own LineCap.
		If lineStartTipPointStyleInfo IsNot Nothing Then
			Dim lineTipPointStyle As SdoLineTipPointStyle = lineStartTipPointStyleInfo.LineTipPointStyle
			If lineTipPointStyle IsNot Nothing Then
				If lineTipPointStyle.AdjustableArrowCapUse = True Then
					'矢印キャップの場合
					drawPen.StartCap = LineCap.Flat	'デフォルトをフラット
				Else
					drawPen.StartCap = lineTipPointStyle.LineCap
				End If
			End If
		End If
		If lineEndTipPointStyleInfo IsNot Nothing Then
			Dim lineTipPointStyle As SdoLineTipPointStyle = lineEndTipPointStyleInfo.LineTipPointStyle
			If lineTipPointStyle IsNot Nothing Then
				If lineTipPointStyle.AdjustableArrowCapUse = True Then
					'矢印キャップの場合
					drawPen.EndCap = LineCap.Flat	'デフォルトをフラット
				Else
					drawPen.EndCap = lineTipPointStyle.LineCap
				End If
			End If
		End If

		' The pen is built fresh on every call. Disposing the returned SdoDrawPen also
		' disposes this Pen.
		Dim result As New SdoDrawPen(drawPen, customStartCap, customEndCap)
		result._ownsPen = True
		Return result
	End Function

End Class
