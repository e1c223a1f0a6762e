' Hosts a drawing page in a Windows Forms control and keeps the page's mouse-driven mode state.
' Setting OwnerContainer disposes any earlier window and builds a panel holding two scroll bars, a
' corner panel and a picture box. ResizeWindow lays these out and then sizes the picture box,
' which in turn allocates the back and front drawing devices and rebuilds every pen and brush from
' the paper colour. Devices can reuse surfaces held on the root, so pages of the same size draw
' into the same memory. Operation mode, action mode and paste setup reset the action shapes and
' may replay a mouse move so a preview appears at the pointer.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Partial Public NotInheritable Class SdoPage
	Implements IDisposable

#Region " アクティブ図面間検索用レイヤーキー "

	''' <summary>選択形状のレイヤーを返します。</summary>
	''' <returns>選択形状のレイヤー</returns>
	Public Function GetSelectedShapeLayer() As SdoLayer

		' The key comes from the selection; a key missing from _layers yields Nothing rather than
		' an exception, so callers must test the result.
		Dim layerKey As Integer = Me.GetSelectedShapeLayerKey()

		If Not _layers.Contains(layerKey) Then
			Return Nothing
		End If

		Return _layers.Item(layerKey)

	End Function

#End Region

#Region " アクティブ図面間検索対象レイヤーキー "

	''' <summary>アクティブ図面間検索対象レイヤーキーを取得または設定します。</summary>
	''' <value>アクティブ図面間検索用レイヤーキー</value>
	''' <returns>アクティブ図面間検索用レイヤーキー</returns>
	Public Property ActiveRegionFindLayerKeys() As Integer()
		Get
			' A copy is returned, so editing the array does not change the stored keys; changes
			' must go through the setter so the change event is raised.
			Return _activeRegionFindLayerKeys.ToArray()
		End Get
		Set(ByVal value As Integer())

			' The event is raised only when the stored keys actually differ from the new value.
			Dim changed As Boolean = False

			If value IsNot Nothing AndAlso value.Length <> 0 Then

				' Keys are compared by position, so the same keys in a different order count as a
				' change: stored {1,2} and new {2,1} differ at index 0, so changed becomes True.
				If _activeRegionFindLayerKeys.Count = value.Length Then
					For i As Integer = 0 To _activeRegionFindLayerKeys.Count - 1
						If _activeRegionFindLayerKeys(i) <> value(i) Then
							changed = True
							Exit For
						End If
					Next
				Else
					' A different length always replaces the whole list.
					changed = True
				End If

				If changed Then
					_activeRegionFindLayerKeys.Clear()
					_activeRegionFindLayerKeys.AddRange(value)
				End If

			Else
				' Nothing and an empty array both mean "no keys"; if the list is already empty,
				' nothing happens and no event is raised.
				If _activeRegionFindLayerKeys.Count <> 0 Then
					_activeRegionFindLayerKeys.Clear()
					changed = True
				End If
			End If

			If changed Then
				Me.OnActiveRegionFindLayersChanged(New EventArgs())
			End If

		End Set
	End Property

	''' <summary>アクティブ図面間検索対象レイヤーコレクションを取得します。</summary>
	''' <value>アクティブ図面間検索対象レイヤーコレクション</value>
	''' <returns>アクティブ図面間検索対象レイヤーコレクション</returns>
	Public ReadOnly Property ActiveRegionFindLayers() As SdoLayer()
		Get
			' Keys with no matching layer in _layers are skipped, so the result can be shorter
			' than ActiveRegionFindLayerKeys; the order follows the key list.
			Dim layers As New List(Of SdoLayer)
			For Each layerKey As Integer In _activeRegionFindLayerKeys
				If _layers.Contains(layerKey) Then
					layers.Add(_layers.Item(layerKey))
				End If
			Next
			Return layers.ToArray()
		End Get
	End Property

#End Region

	Public ReadOnly Property Shapes() As SdoShapeCollection
		Get
			Return _shapes
		End Get
	End Property

	Public ReadOnly Property Selection() As SdoShapeSelection
		Get
			Return _selection
		End Get
	End Property

	Public ReadOnly Property UndoBuffers() As SdoUndoBufferCollection
		Get
			Return _undoBuffers
		End Get
	End Property

	''' <summary>
	''' The given collection is stored as is, so later changes the caller makes to it are seen by
	''' this page.
	''' </summary>
	Public Property ConnectPointLinkPages() As ICollection(Of SdoPage)
		Get
			Return _connectPointLinkPages
		End Get
		Set(ByVal value As ICollection(Of SdoPage))
			_connectPointLinkPages = value
		End Set
	End Property

#Region " 背景レイヤーコレクション "

	''' <summary>背景レイヤーコレクション </summary>
	Public ReadOnly Property ViewBackLayers() As SdoLayerCollection
		Get
			Return _viewBackLayers
		End Get
	End Property

	''' <summary>背景形状コレクション</summary>
	Public ReadOnly Property ViewBackShapes() As SdoShapeCollection
		Get
			Return _viewBackShapes
		End Get
	End Property

#End Region

#Region " 中央レイヤーコレクション "

	''' <summary>中央レイヤーコレクション </summary>
	Public ReadOnly Property ViewMidLayers() As SdoLayerCollection
		Get
			Return _viewMidLayers
		End Get
	End Property

	''' <summary>中央形状コレクション</summary>
	Public ReadOnly Property ViewMidShapes() As SdoShapeCollection
		Get
			Return _viewMidShapes
		End Get
	End Property

#End Region

#Region " 手前レイヤーコレクション "

	''' <summary>手前レイヤーコレクション </summary>
	Public ReadOnly Property ViewFrontLayers() As SdoLayerCollection
		Get
			Return _viewFrontLayers
		End Get
	End Property

	''' <summary>手前形状コレクション</summary>
	Public ReadOnly Property ViewFrontShapes() As SdoShapeCollection
		Get
			Return _viewFrontShapes
		End Get
	End Property

#End Region

#Region " 標準スクリーンイメージ拡大率品質 "

	''' <summary>スクリーンのイメージの標準拡大率品質を取得または設定します。</summary>
	''' <value>標準イメージ拡大率品質</value>
	''' <returns>標準イメージ拡大率品質</returns>
	Public Property DefaultScreenImageZoomQuality() As ImageZoomQuality
		Get
			Return _defaultScreenImageZoomQuality
		End Get
		Set(ByVal value As ImageZoomQuality)
			_defaultScreenImageZoomQuality = value
		End Set
	End Property

#End Region

#Region " 表示先コンテナ "

#Region " 表示先コンテナプロパティ "

	''' <summary>
	''' Assigning the current container again does nothing. Otherwise DisposeWindow runs before
	''' _ownerContainer is replaced, so it still unhooks the Resize handler from the old container.
	''' Assigning Nothing leaves the page with no window.
	''' </summary>
	<System.ComponentModel.Browsable(False)> _
	Public Property OwnerContainer() As Windows.Forms.Control
		Get
			Return _ownerContainer
		End Get
		Set(ByVal value As Windows.Forms.Control)
			If value IsNot _ownerContainer Then
				' 以前の画面用コントロールを破棄する。
				Me.DisposeWindow(True)
				_ownerContainer = value
				If value IsNot Nothing Then

					' 表示先コンテナにコントロールを作成する。
					Me.CreateWindow(_ownerContainer)
					' The panel is placed over the container's client rectangle; isAlways True
					' forces the layout even if the bounds happen to match.
					Dim location As Point = _ownerContainer.ClientRectangle.Location
					Dim size As Size = _ownerContainer.ClientRectangle.Size
					Me.ResizeWindow(location, size, True)
					' The order matters: ZoomAll sets a default view, the root's active page's
					' view location may then replace it, and the scroll bars are positioned last
					' so they match the final view.
					Me.ZoomAll()
					If _root.IsSyncViewLocation Then
						Me.ImportViewLocation(_root.ActivePage)
					End If
					Me.AdjustScrollBarPos()

				End If
			End If
		End Set
	End Property

#End Region

	''' <summary>表示先コンテナのフォームを返します。</summary>
	<EditorBrowsable(EditorBrowsableState.Advanced)> _
	Public ReadOnly Property OwnerForm() As Windows.Forms.Form
		Get

			' With no container there is no form; FindForm also returns Nothing when the container
			' is not yet on a form.
			If _ownerContainer Is Nothing Then
				Return Nothing
			End If

			Return _ownerContainer.FindForm()

		End Get
	End Property

#End Region

#Region " アクティブ化 "

	''' <summary>
	''' Without a container the method returns at once, so the page does not become the root's
	''' active page either.
	''' </summary>
	Public Sub Activate()

		If _ownerContainer Is Nothing Then
			Return
		End If

		Dim redrawViewScale As Boolean = False

		Dim location As Point = _ownerContainer.ClientRectangle.Location
		Dim size As Size = _ownerContainer.ClientRectangle.Size
		' ResizeWindow returns True only when the panel bounds changed, and only then is the view
		' scale recomputed at the current zoom.
		If Me.ResizeWindow(location, size, False) Then
			Me.RefreshViewScale(_zoom)
			redrawViewScale = True
		End If

		' _root.ActivePage is still the previously active page here, because this page becomes
		' active only further down, so the view location is imported from the page being left.
		If _root.IsSyncViewLocation Then
			If Me.ImportViewLocation(_root.ActivePage) Then
				redrawViewScale = True
			End If
		End If

		' The scroll bars are moved only when the scale or location changed, but the page is
		' redrawn on every activation.
		If redrawViewScale Then
			Me.AdjustScrollBarPos()
		End If
		Me.Draw()

		If _windowPanel IsNot Nothing Then
			_windowPanel.Visible = True
		End If

		Me.Root.ActivePage = Me

		' Both events are raised on every activation so listeners refresh for the newly active
		' page even if the modes did not change.
		Me.OnActionModeChanged(New EventArgs())
		Me.OnZoomChanged(New EventArgs())

	End Sub

#End Region

#Region " 画面作成破棄 "

	''' <summary>指定したコントロールを表示先に設定します。</summary>
	''' <param name="ownerContainer">表示先になるコントロール</param>
	Private Sub CreateWindow(ByVal ownerContainer As Windows.Forms.Control)

		' 背景となる Panel を作成する。
		_windowPanel = New WindowPanel
		' The panel is added to the container first, and every other control is then added to the
		' panel.
		_windowPanel.BackColor = System.Drawing.SystemColors.Control
		ownerContainer.Controls.Add(_windowPanel)

		' 縦横スクロールバーを作成する。表示／非表示は ResizeWindow で設定する。
		' 縦スクロールバーを作成する。
		_windowVScrollBar = New VScrollBar
		' Minimum is lowered before Value is set to it and before Maximum drops to 0, so Value
		' stays inside the range at each step; the vertical range ends as -32767 to 0.
		With _windowVScrollBar
			.Minimum = -32767
			.Tag = "1"
			.Value = .Minimum
			.Tag = ""
			.Maximum = 0
		End With
		_windowPanel.Controls.Add(_windowVScrollBar)

		' 横スクロールバーを作成する。
		_windowHScrollBar = New HScrollBar
		' Integer division gives 65535 \ 2 = 32767, so the horizontal range 0 to 32767 spans as
		' many units as the vertical one.
		With _windowHScrollBar
			.Minimum = 0
			.Tag = "1"
			.Value = .Minimum
			.Tag = ""
			.Maximum = UShort.MaxValue \ 2 ' 横スクロールバーの大きさをおおよそ縦スクロールバーの大きさにする。
		End With
		_windowPanel.Controls.Add(_windowHScrollBar)

		' コーナーの PictureBox を作成する。
		_windowCornerPanel = New WindowCornerPanel
		_windowCornerPanel.BackColor = System.Drawing.SystemColors.Control
		_windowPanel.Controls.Add(_windowCornerPanel)

		' 描画を行う PictureBox を作成する。
		_windowPictureBox = New WindowPictureBox
		' Only the key events are wired here; the picture box is placed inside the panel and sized
		' later by ResizeWindowPictureBox.
		AddHandler _windowPictureBox.KeyDown, AddressOf _windowPictureBox_KeyDown
		AddHandler _windowPictureBox.KeyUp, AddressOf _windowPictureBox_KeyUp
		_windowPanel.Controls.Add(_windowPictureBox)

		' タイマーを作成する。
		_autoScrollTimer = New Windows.Forms.Timer
		With _autoScrollTimer
			.Interval = SdoConstants.AutoScrollInterval
			.Enabled = False
		End With

		' 表示先コントロールをリサイズする時のイベントを所得する。
		RemoveHandler _ownerContainer.Resize, AddressOf _ownerContainer_Resize
		AddHandler _ownerContainer.Resize, AddressOf _ownerContainer_Resize

	End Sub

	''' <summary>画面作成用コントロールのリサイズを行います。</summary>
	''' <param name="location">領域の位置</param>
	''' <param name="size">領域の大きさ</param>
	Private Function ResizeWindow(ByRef location As Point, ByRef size As Size, ByVal isAlways As Boolean) As Boolean
		' Returns True only when the layout was applied, which Activate uses to decide whether to
		' recompute the view scale.
		Dim completed As Boolean = False

		' The location and size are passed ByRef but only read.
		If isAlways OrElse _windowPanel.Location <> location OrElse _windowPanel.Size <> size Then

			_windowPanel.Location = location
			_windowPanel.Size = size
			_windowPanel.TabStop = False

			' 縦スクロールバーを作成する場合
			If _windowVScrollBar IsNot Nothing Then
				' The vertical bar stops short of the horizontal bar's height. A panel smaller
				' than the bar thickness gives a negative height, for example 10 - 17 = -7, which
				' is clamped to 1.
				Dim height As Integer = _windowPanel.ClientSize.Height - System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight
				If height <= 0 Then
					height = 1
				End If
				_windowVScrollBar.Size = New Size(System.Windows.Forms.SystemInformation.VerticalScrollBarWidth, height)
				' The bar sits on the right edge, at the panel's client width minus its own width.
				_windowVScrollBar.Location = New System.Drawing.Point(_windowPanel.ClientSize.Width - _windowVScrollBar.Width, 0)
				_windowVScrollBar.Visible = _windowScrollbarVisible
				_windowVScrollBar.TabStop = False
			End If

			' 横スクロールバーを作成する場合
			If _windowHScrollBar IsNot Nothing Then
				' Same clamping as the vertical bar, leaving room for the vertical bar on the
				' right.
				Dim width As Integer = _windowPanel.ClientSize.Width - System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
				If width <= 0 Then
					width = 1
				End If
				_windowHScrollBar.Size = New Size(width, System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight)
				_windowHScrollBar.Location = New Point(0, _windowPanel.ClientSize.Height - _windowHScrollBar.Height)
				_windowHScrollBar.Visible = _windowScrollbarVisible
				_windowHScrollBar.TabStop = False
			End If

			' コーナーパネルを作成する場合
			If _windowCornerPanel IsNot Nothing Then
				' The corner panel fills the square at the bottom right where the two bars would
				' overlap.
				_windowCornerPanel.Size = New Size(System.Windows.Forms.SystemInformation.VerticalScrollBarWidth, System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight)
				_windowCornerPanel.Location = New Point(_windowPanel.ClientSize.Width - _windowCornerPanel.Width, _windowPanel.ClientSize.Height - _windowCornerPanel.Height)
				_windowCornerPanel.Visible = _windowScrollbarVisible
				_windowCornerPanel.TabStop = False
			End If

			' The picture box is sized last because its size subtracts the scroll bar sizes set
			' above.
			Me.ResizeWindowPictureBox()

			completed = True
		End If

		Return completed
	End Function

	''' <summary>
	''' The picture box fills the panel from the origin, minus the bar thickness when the bars are
	''' visible. For example, an 800x600 panel with 17-pixel bars gives a 783x583 picture box, and
	''' each side is clamped to at least 1.
	''' </summary>
	Private Sub ResizeWindowPictureBox()
		With _windowPictureBox
			.Location = New Point(0, 0)
			Dim width As Integer = _windowPanel.ClientSize.Width
			Dim height As Integer = _windowPanel.ClientSize.Height
			If _windowScrollbarVisible Then
				width -= _windowVScrollBar.Width
				height -= _windowHScrollBar.Height
			End If
			If width <= 0 Then
				width = 1
			End If
			If height <= 0 Then
				height = 1
			End If
			.Size = New Size(width, height)
			' The drawing devices are sized to the picture box's client area, so every resize of
			' the picture box can reallocate them.
			Me.AllocateDevice(_windowPictureBox.ClientSize)
		End With
	End Sub

#End Region

#Region " デバイス作成／破棄 "

	''' <summary>デバイスを作成します。</summary>
	''' <param name="size">デバイスの大きさ</param>
	Private Sub AllocateDevice(ByVal size As Size)

		' Nothing happens when the back device already exists at this size. The front device's
		' size is not checked here, so both are assumed to be resized together.
		If _backDevice Is Nothing OrElse _backDevice.ViewDeviceWidth <> size.Width OrElse _backDevice.ViewDeviceHeight <> size.Height Then

			' The draw args hold the devices, so they are released before the devices change and
			' rebuilt afterwards.
			Me.DisposeDrawArgs()

			' 最初の図面の場合
			If _backDevice Is Nothing Then
				' The first page creates its own back surface, or reuses the root's shared
				' surface. If the shared surface has another size, a new surface is allocated and
				' the root slot is cleared so this surface can take its place further down.
				If _root.SharedBackDeviceSurface Is Nothing Then
					_backDevice = New SdoDevice(size, _root.IsSharedDeviceSurface)
				Else
					_backDevice = New SdoDevice(_root.SharedBackDeviceSurface, _root.IsSharedDeviceSurface)
					If _root.SharedBackDeviceSurface.Size <> size Then
						_backDevice.Allocate(size)
						_root.SharedBackDeviceSurface = Nothing
					End If
				End If
			Else
				' An existing device reuses the shared surface only when the sizes match;
				' otherwise it allocates its own surface and clears the shared slot.
				If _root.SharedBackDeviceSurface Is Nothing OrElse _root.SharedBackDeviceSurface.Size <> size Then
					_backDevice.Allocate(size)
					_root.SharedBackDeviceSurface = Nothing
				Else
					_backDevice.Allocate(_root.SharedBackDeviceSurface)
				End If
			End If

			' 最初の図面の場合
			If _frontDevice Is Nothing Then
				' The front device follows exactly the same rules as the back device, using the
				' root's shared front surface.
				If _root.SharedFrontDeviceSurface Is Nothing Then
					_frontDevice = New SdoDevice(size, _root.IsSharedDeviceSurface)
				Else
					_frontDevice = New SdoDevice(_root.SharedFrontDeviceSurface, _root.IsSharedDeviceSurface)
					If _root.SharedFrontDeviceSurface.Size <> size Then
						_frontDevice.Allocate(size)
						_root.SharedFrontDeviceSurface = Nothing
					End If
				End If
			Else
				If _root.SharedFrontDeviceSurface Is Nothing OrElse _root.SharedFrontDeviceSurface.Size <> size Then
					_frontDevice.Allocate(size)
					_root.SharedFrontDeviceSurface = Nothing
				Else
					_frontDevice.Allocate(_root.SharedFrontDeviceSurface)
				End If
			End If

			' When sharing is on, an empty root slot is filled with this page's surface, so the
			' next page of the same size reuses it; a slot that is already filled is left alone.
			If _root.IsSharedDeviceSurface Then
				If _root.SharedBackDeviceSurface Is Nothing Then
					_root.SharedBackDeviceSurface = _backDevice.Surface
				End If
				If _root.SharedFrontDeviceSurface Is Nothing Then
					_root.SharedFrontDeviceSurface = _frontDevice.Surface
				End If
			End If

			Me.AllocateDrawArgs()

			' Both the page flag and the root's shared flag are reset, marking the new surfaces as
			' not yet updated.
			_isDeviceUpdated = False
			_root.IsSharedUpdateDeviceSurface = False

		End If

	End Sub

	''' <summary>描画条件を作成します。</summary>
	Private Sub AllocateDrawArgs()

		' Without a back device nothing is built and any existing draw args stay as they are.
		If _backDevice IsNot Nothing Then

			Me.DisposeDrawArgs()

			' 紙の色を決定する。
			Dim paperColor As Color = EnvironmentColors.Paper

			' ブラシ／ペンを作成する。
			_screenDrawArgs = New SdoShapeDrawArgs(_backDevice)
			With _screenDrawArgs

				' 接続ポイント
				.ConnectPointDrawPen = New Pen(Color.Blue, 2.0F)
				.ConnectPointBackPen = New Pen(paperColor, 4.0F)

				' 所在ポイント
				.LocationPointDrawPen = New Pen(Color.Red, 0.0F)
				.LocationPointFillBrash = New SolidBrush(Color.Red)

				.PaperDraw = _paperVisible
				.GridDraw = _gridVisible
				.LineWidthDraw = _lineWidthDraw
				.LineWidthEdgeDraw = _lineWidthEdgeDraw


				.FillDraw = True	' 塗りつぶしを行う。

				' 起点フラグ、機能点フラグを描画する。
				.StartingPointDraw = True
				.FunctionPointsDraw = True

				' 形状色は空にする。
				.ShapeColor = Color.Empty

				' Paper with a brightness of 0.5 or more counts as light: white (brightness 1.0)
				' gives Light and black (0.0) gives Dark; the selection base pen below depends on
				' this.
				.PaperColorRightDarkMode = If(paperColor.GetBrightness >= 0.5F, SdoColorRightDarkModes.Light, SdoColorRightDarkModes.Dark)

				' 標準イメージ拡大率品質が設定されている場合
				If _defaultScreenImageZoomQuality IsNot Nothing Then
					.ImageZoomQuality = _defaultScreenImageZoomQuality
				End If

			End With

			' 選択形状を描画する描画オブジェクトを作成する。
			_shapeSelectionDrawArgs = New SdoShapeSelectionDrawArgs(_screenDrawArgs.Device)
			With _shapeSelectionDrawArgs
				' The base-line pen is chosen to contrast with the paper: light blue on dark
				' paper, dark blue on light paper.
				If _screenDrawArgs.PaperColorRightDarkMode = SdoColorRightDarkModes.Dark Then
					.DrawPenOfBase = New Pen(Color.LightBlue, 0.0F)	' ベースラインペン
				Else
					.DrawPenOfBase = New Pen(Color.DarkBlue, 0.0F)	' ベースラインペン
				End If
				.DrawPen = New Pen(paperColor, 0.0F)				' 形状ラインペン
				.DrawPen.DashPattern = New Single() {3.0F, 3.0F}
				' The hatch colour is the RGB inverse of the paper at alpha 128, so white paper
				' gives semi-transparent black.
				.RegionBrush = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.BackwardDiagonal, Color.FromArgb(128, 255 - paperColor.R, 255 - paperColor.G, 255 - paperColor.B), Color.Empty)	' 選択範囲塗りブラシ
				.EditHandleOuterPen = New Pen(paperColor, 0.0F)
				.EditHandlePinPen = New Pen(Color.Red, 0.0F)
				.EditHandleMovePen = New Pen(Color.FromArgb(128, 128, 128))
				.EditHandleDeformPen = New Pen(Color.Blue, 0.0F)
				.EditHandleAdjustPen = New Pen(Color.Green, 0.0F)
				.EditHandleLockedBrush = New SolidBrush(Color.FromArgb(192, 192, 192))
			End With

			' マウスアクション時に描画する形状の描画条件を作成する。
			_mouseActionDrawArgs = New SdoMouseActionDrawArgs(_frontDevice, _screenDrawArgs)
			With _mouseActionDrawArgs

				' 線幅、輪郭線の幅は描画しない。
				.LineWidthDraw = False
				.LineWidthEdgeDraw = False

				' ブラシを作成する。
				Dim R As Integer = Not paperColor.R And 255I
				Dim G As Integer = Not paperColor.G And 255I
				Dim B As Integer = Not paperColor.B And 255I
				Dim cursorColor As Color = Color.FromArgb(R, G, B)
				' Most cursor and support pens use the half-transparent colour; only the pole-line
				' snap pen uses the opaque one.
				Dim cursorSupportColor As Color = Color.FromArgb(128, R, G, B)
				.ShapeColor = cursorSupportColor

				' カーソル関係
				.DrawPen = New Pen(cursorSupportColor, 0.0F)
				.SupportDrawPen = New Pen(cursorSupportColor, 0.0F)
				.SupportDrawPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
				.PoleLinePen = New Pen(cursorSupportColor, 0.0F)
				.PoleLinePen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
				.SelectionRectPen = New Pen(cursorSupportColor, 0.0F)
				.SelectionRectPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash

				' スナップペンを作成する。
				.SnapGridPen = New Pen(Color.DarkBlue, 1.0F)
				.SnapIntersectPointPen = New Pen(Color.Blue, 2.0F)
				.SnapTipPointPen = New Pen(Color.Blue, 2.0F)
				.SnapMiddlePointPen = New Pen(Color.Blue, 2.0F)
				.SnapOnLinePointPen = New Pen(Color.Blue, 2.0F)
				.SnapConnectPointPen = New Pen(Color.Red, 2.0F)
				.SnapConnectPointShapePen = New Pen(Color.LightCoral, 2.0F)
				.SnapRightAngleNearConnectPointPen = New Pen(Color.LightSkyBlue, 2.0F)
				.SnapLineIntervalPointPen = New Pen(Color.Blue, 1.0F)
				.SnapPoleLineOnPointPen = New Pen(cursorColor, 0.0F)

				' ブラシを作成する。
				.FitConnectPointBrush = New SolidBrush(Color.Red)
				.ActiveEditHandleBrush = New SolidBrush(Color.Red)

			End With

			' Raised only after all three draw args exist, so handlers can adjust any of them.
			Me.OnDrawArgsInitialized(EventArgs.Empty)

		End If

	End Sub

	''' <summary>画面作成に利用されているコントロールを開放します。</summary>
	''' <param name="disposing">正しく開放する場合は <c>True</c></param>
	Private Sub DisposeWindow(ByVal disposing As Boolean)

		' デバイスを開放する。
		Me.DisposeDevice()

		' 正しく開放する場合
		If disposing Then

			' 正しく開放できない可能性があるので処理はすべて例外を無視する。
			Try
				' コーナーパネルを開放する。
				If _windowCornerPanel IsNot Nothing Then
					' Each child is removed from the panel before it is disposed. Any exception
					' ends the whole block, so the fields after the failing step keep their
					' values.
					If _windowPanel IsNot Nothing AndAlso _windowPanel.Controls.Contains(_windowCornerPanel) Then
						_windowPanel.Controls.Remove(_windowCornerPanel)
					End If
					_windowCornerPanel.Dispose()
					_windowCornerPanel = Nothing
				End If

				' 縦スクロールバーを開放する。
				If _windowVScrollBar IsNot Nothing Then
					If _windowPanel IsNot Nothing AndAlso _windowPanel.Controls.Contains(_windowVScrollBar) Then
						_windowPanel.Controls.Remove(_windowVScrollBar)
					End If
					_windowVScrollBar.Dispose()
					_windowVScrollBar = Nothing
				End If

				' 横スクロールバーを開放する。
				If _windowHScrollBar IsNot Nothing Then
					If _windowPanel IsNot Nothing AndAlso _windowPanel.Controls.Contains(_windowHScrollBar) Then
						_windowPanel.Controls.Remove(_windowHScrollBar)
					End If
					_windowHScrollBar.Dispose()
					_windowHScrollBar = Nothing
				End If

				' PictureBox を開放する。
				If _windowPictureBox IsNot Nothing Then
					If _windowPanel IsNot Nothing AndAlso _windowPanel.Controls.Contains(_windowPictureBox) Then
						_windowPanel.Controls.Remove(_windowPictureBox)
					End If
					_windowPictureBox.Dispose()
					_windowPictureBox = Nothing
				End If

				' フォーカスフラグを下ろす。
				Me.WindowPictureBoxFocus = False

				' タイマーを開放する。
				If _autoScrollTimer IsNot Nothing Then
					_autoScrollTimer.Dispose()
					_autoScrollTimer = Nothing
				End If

				' Panel を開放する。
				If _windowPanel IsNot Nothing Then
					' The panel is detached from the container that is still current, which is why
					' OwnerContainer calls this before assigning the new container.
					If _ownerContainer IsNot Nothing AndAlso _ownerContainer.Controls.Contains(_windowPanel) Then
						_ownerContainer.Controls.Remove(_windowPanel)
					End If
					_windowPanel.Dispose()
					_windowPanel = Nothing
				End If

				' コントロールのサイズ変更を解除する。
				If _ownerContainer IsNot Nothing Then
					RemoveHandler _ownerContainer.Resize, AddressOf Me._ownerContainer_Resize
				End If

			Catch ex As Exception

			End Try

		End If

	End Sub

	''' <summary>デバイスを開放します。</summary>
	Private Sub DisposeDevice()
		' 描画条件を開放する。
		Me.DisposeDrawArgs()
		' デバイスを開放する。
		If _frontDevice IsNot Nothing Then
			' The draw args are released first because they hold these devices; the front device
			' is then released before the back device.
			_frontDevice.Dispose()
			_frontDevice = Nothing
		End If
		If _backDevice IsNot Nothing Then
			_backDevice.Dispose()
			_backDevice = Nothing
		End If
	End Sub

	''' <summary>描画条件を開放します。</summary>
	Private Sub DisposeDrawArgs()
		' 描画条件を開放する。
		If _screenDrawArgs IsNot Nothing Then
			_screenDrawArgs.Dispose()
			_screenDrawArgs = Nothing
		End If
		If _shapeSelectionDrawArgs IsNot Nothing Then
			_shapeSelectionDrawArgs.Dispose()
			_shapeSelectionDrawArgs = Nothing
		End If
		If _mouseActionDrawArgs IsNot Nothing Then
			_mouseActionDrawArgs.Dispose()
			_mouseActionDrawArgs = Nothing
		End If
	End Sub

#End Region

#Region " 画面関係 "

	''' <summary>Panel を取得します。</summary>
	Public ReadOnly Property Window() As System.Windows.Forms.Panel
		Get
			Return _windowPanel
		End Get
	End Property

	''' <summary>PictureBox を取得します。</summary>
	Public ReadOnly Property WindowClient() As System.Windows.Forms.PictureBox
		Get
			Return _windowPictureBox
		End Get
	End Property

	''' <summary>横スクロールバーを取得します。</summary>
	Public ReadOnly Property WindowHScrollBar() As System.Windows.Forms.HScrollBar
		Get
			Return _windowHScrollBar
		End Get
	End Property

	''' <summary>縦スクロールバーを取得します。</summary>
	Public ReadOnly Property WindowVScrollBar() As System.Windows.Forms.VScrollBar
		Get
			Return _windowVScrollBar
		End Get
	End Property

#Region " 縦横スクロールバーの表示／非表示 "

	''' <summary>縦横スクロールバーの表示／非表示を設定します。</summary>
	<DefaultValue(True)> _
	Public Property WindowScrollbarVisible() As Boolean
		Get
			Return _windowScrollbarVisible
		End Get
		Set(ByVal value As Boolean)
			' The value is stored even without a container, and ResizeWindow applies it to the
			' bars later. With a container, the picture box is resized at once, which can also
			' reallocate the devices.
			_windowScrollbarVisible = value
			If _ownerContainer IsNot Nothing Then
				_windowHScrollBar.Visible = value
				_windowVScrollBar.Visible = value
				_windowCornerPanel.Visible = value
				Me.ResizeWindowPictureBox()
			End If
		End Set
	End Property

#End Region

	''' <summary>スクリーン描画デバイスを取得します。</summary>
	Public ReadOnly Property ScreenDevice() As SdoDevice
		Get
			Return _backDevice
		End Get
	End Property

	''' <summary>スクリーン描画条件を取得します。</summary>
	Public ReadOnly Property ScreenDrawArgs() As SdoShapeDrawArgs
		Get
			Return _screenDrawArgs
		End Get
	End Property

	''' <summary>アクション用描画デバイスを取得します。</summary>
	Public ReadOnly Property ActionDevice() As SdoDevice
		Get
			Return _frontDevice
		End Get
	End Property

	''' <summary>アクション用描画条件を取得します。</summary>
	Public ReadOnly Property ActionDrawArgs() As SdoShapeDrawArgs
		Get
			Return _mouseActionDrawArgs
		End Get
	End Property

#Region " マウスポインタ操作モード "

#Region " マウスポインタ操作モード "

	''' <summary> 前回のマウスポインタ操作モードを返します。</summary>
	<Browsable(False)> _
	Public ReadOnly Property PreOperationMode() As SdoOperationModes
		Get
			Return _prePperationMode
		End Get
	End Property

	''' <summary> マウスポインタ操作モードを返します。</summary>
	<Browsable(False)> _
	Public Property OperationMode() As SdoOperationModes
		Get
			Return _operationMode
		End Get
		Set(ByVal value As SdoOperationModes)
			' Assigning the current mode does nothing. On a change the old mode is kept in
			' _prePperationMode, and the hand-scroll and area-zoom sub-modes are ended.
			If value <> _operationMode Then
				' マウスポインタ操作モードを記録する。
				_prePperationMode = _operationMode
				' マウスポインタ操作モードを設定する。
				_operationMode = value
				' サブモードを終了する。
				_handScrolling = False
				_areaZooming = False
				' 表示先を初期化する。
				If _windowPictureBox IsNot Nothing Then
					' The cursor and the surface reset happen only when a window exists, but the
					' change event is raised in every case.
					Select Case _operationMode
						Case SdoOperationModes.HandScroll
							_windowPictureBox.Cursor = SdoConstants.HandOpenCursor
						Case SdoOperationModes.AreaZoom
							_windowPictureBox.Cursor = SdoConstants.AreaZoomCursor
						Case Else
							_windowPictureBox.Cursor = SdoConstants.DefaultCursor
					End Select
					Me.ClearWindowSurface()
					Me.RefreshWindowSurface()
				End If
				' マウスポインタ操作モードが変更されたことを通知する。
				Me.OnOperationModeChange(EventArgs.Empty)
			End If
		End Set
	End Property

#End Region

#Region " 手操作モードの使用可否 "

	<Browsable(False)> _
	<DefaultValue(False)> _
	Public Property IsHandScrollEnabled() As Boolean
		Get
			Return _IsHandScrollEnabled
		End Get
		Set(ByVal value As Boolean)
			_IsHandScrollEnabled = value
		End Set
	End Property

#End Region

#Region " マウスダウン時のマウスポインタ操作モード "

	<Browsable(False)> _
	Public ReadOnly Property OperationModeOfMouseDownTime() As SdoOperationModes
		Get
			Return _operationModeOfMouseDownTime
		End Get
	End Property

#End Region

#End Region

#End Region

#Region " アクションモード＆引数 "

#Region " アクションモード "

	''' <summary>アクションモードと引数を返します。</summary>
	Public Property ActionMode() As SdoActionModes
		Get
			Return _actionMode
		End Get
		Set(ByVal value As SdoActionModes)
			Me.SetActionMode(value, Nothing)
		End Set
	End Property

	<Browsable(False)> _
	Public Property ActionModeEnabled() As Boolean
		Get
			Return _actionModeEnabled
		End Get
		Set(ByVal value As Boolean)
			' The setter only stores the value and triggers nothing else.
			If value <> _actionModeEnabled Then
				_actionModeEnabled = value
			End If
		End Set
	End Property

	''' <summary>アクション情報をリスタートします。</summary>
	Public Sub ActionModeRestart()

		' The old action shapes and their collection are disposed, and a new empty collection
		' owned by this page takes their place, so _activeActionShapes is never left as Nothing
		' after a restart.
		If _activeActionShapes IsNot Nothing Then
			_activeActionShapes.DisposeItems()
			_activeActionShapes.Dispose()
		End If
		_activeActionShape = Nothing
		_activeActionShapes = New SdoShapeCollection(Me)

		_actionMouseDownButton = Windows.Forms.MouseButtons.None

		Me.ClearWindowSurface()
		Me.RefreshWindowSurface()

	End Sub

	' マウスダウン時のアクションモードを返します。
	<Browsable(False)> _
	Public ReadOnly Property ActionModeOfMouseDownTime() As SdoActionModes
		Get
			Return _actionModeOfMouseDownTime
		End Get
	End Property

#End Region

#Region " 引数 "

	''' <summary>現在のアクションモードの引数を取得します。</summary>
	Public ReadOnly Property ActiveActionArgument() As Object
		Get
			Return _activeActionArgument
		End Get
	End Property

#End Region

	<Browsable(False)> _
	Public Property IsActionModeContinue() As Boolean
		Get
			Return _isActionModeContinue
		End Get
		Set(ByVal value As Boolean)
			_isActionModeContinue = value
		End Set
	End Property

	''' <summary>
	''' The argument is stored even when the mode does not change; a call with the same mode updates
	''' only the argument, with no restart, no cursor reset and no event.
	''' </summary>
	Public Sub SetActionMode(ByVal actionMode As SdoActionModes, ByVal argument As Object)

		' 引数を記録する。
		_activeActionArgument = argument

		' アクションモード変更なしの場合は終了する。
		If actionMode <> _actionMode Then

			' 選択形状を処理中から新規として終了する。
			_actionSelectionMouseDownd = False

			_actionMode = actionMode

			' アクションモードをリスタートする。
			Me.ActionModeRestart()

			' AutoScroll is off only for 選択.
			Select Case actionMode
				Case SdoActionModes.選択
					AutoScroll = False
				Case Else
					AutoScroll = True
			End Select

			If _windowPictureBox IsNot Nothing Then
				_windowPictureBox.Cursor = SdoConstants.DefaultCursor
			End If

			' アクションモードが使用可能にする。
			ActionModeEnabled = True

			' 図面内部の検索を許可する。
			Me.ActionSearchPointEnabled = True

			' 図面間表示位置同期の場合
			If actionMode = SdoActionModes.図面間表示位置同期点 Then

				_activeActionShape = _activeActionShapes.Add(SdoShapeTypes.図面間表示位置同期点, -1, -1)
				_pasteShapesPin = _activeActionShape.Pin

				' カーソル移動処理　※但しフォーカスは取得しない
				Dim windowEnterFocus As Boolean = _windowEnterFocus
				_windowEnterFocus = False
				Dim loc As Point = _windowPictureBox.PointToClient(Control.MousePosition)
				Me._windowPictureBox_MouseMove(_windowPictureBox, New MouseEventArgs(Windows.Forms.MouseButtons.None, 0, loc.X, loc.Y, 0))
				_windowEnterFocus = windowEnterFocus

			End If

			' アクションモードが変更されたことを通知する。
			Me.OnActionModeChanged(EventArgs.Empty)

		End If

	End Sub

	Public Function CanActionMode(ByVal actionMode As SdoActionModes) As Boolean

		Dim isEnabled As Boolean = False

		' Only 接続ポイント and 所在ポイント are restricted: they need exactly one selected shape, so a
		' selection of 0 or 2 gives False. Every other mode gives True.
		Select Case actionMode
			Case SdoActionModes.選択
				isEnabled = True
			Case SdoActionModes.貼り付け
				isEnabled = True
			Case SdoActionModes.接続ポイント, SdoActionModes.所在ポイント
				If _selection.Count <> 1 Then
					Exit Select
				Else
					isEnabled = True
				End If
			Case Else
				isEnabled = True
		End Select

		Return isEnabled

	End Function

	''' <summary>起点が設定されているか調べます。</summary>
	Public Function IsStartingPoint() As Boolean
		Return _shapes.IsStartingPoint()
	End Function

	''' <summary>起点を取得します。</summary>
	Public ReadOnly Property StartingPoint() As SdoPoint
		Get
			Return _shapes.StartingPoint
		End Get
	End Property

	''' <summary> 指定されたページからこのページへのオフセットを返します。 </summary>
	''' <param name="page">比較元のページ</param>
	''' <returns>オフセット</returns>
	Public Function GetPageOffset(ByVal page As SdoPage) As SdoPoint

		' The offset is the other page's starting point minus this page's. With this page at
		' (10,20) and the other at (15,5), it is (5,-15). It is (0,0) for the same page, when
		' either page lacks a starting point, or when the points are identical.
		Dim offset As New SdoPoint(0.0R, 0.0R)
		If page IsNot Me AndAlso Me.IsStartingPoint() AndAlso page.IsStartingPoint() Then
			Dim fromStartPoint As SdoPoint = Me.StartingPoint
			Dim contentsStartPoint As SdoPoint = page.StartingPoint
			If Not fromStartPoint.Identical(contentsStartPoint) Then
				offset.X = contentsStartPoint.X - fromStartPoint.X
				offset.Y = contentsStartPoint.Y - fromStartPoint.Y
			End If
		End If
		Return offset

	End Function

	''' <summary>貼り付けアクションを設定します。</summary>
	Public Sub SetPasteAction(ByVal pasteShapes As SdoShapeCollection)
		' These overloads use the pin of the first shape's TopMost and pass -1.0 for both
		' intervals.
		Me.SetPasteAction(pasteShapes, pasteShapes.First.TopMost.Pin, False, False, -1.0R, -1.0R, Nothing)
	End Sub

	''' <summary>貼り付けアクションを設定します。</summary>
	Public Sub SetPasteAction(ByVal pasteShapes As SdoShapeCollection, ByVal argument As Object)
		Me.SetPasteAction(pasteShapes, pasteShapes.First.TopMost.Pin, False, False, -1.0R, -1.0R, argument)
	End Sub

	''' <summary>貼り付けアクションを設定します。</summary>
	''' <param name="pasteShapes">貼付け元の形状コレクション</param>
	''' <param name="extensionOperationX">水平方向はコピー時の動作にする場合は <c>True</c></param>
	''' <param name="extensionOperationY">垂直方向はコピー時の動作にする場合は <c>True</c></param>
	Public Sub SetPasteAction(ByVal pasteShapes As SdoShapeCollection, ByVal extensionOperationX As Boolean, ByVal extensionOperationY As Boolean)
		Me.SetPasteAction(pasteShapes, pasteShapes.First.TopMost.Pin, extensionOperationX, extensionOperationY, -1.0R, -1.0R, Nothing)
	End Sub

	''' <summary>貼り付けアクションを設定します。</summary>
	''' <param name="pasteShapes">貼付け元の形状コレクション</param>
	''' <param name="extensionOperationX">水平方向はコピー時の動作にする場合は <c>True</c></param>
	''' <param name="extensionOperationY">垂直方向はコピー時の動作にする場合は <c>True</c></param>
	''' <param name="argument">引数</param>
	Public Sub SetPasteAction(ByVal pasteShapes As SdoShapeCollection, ByVal extensionOperationX As Boolean, ByVal extensionOperationY As Boolean, ByVal argument As Object)
		Me.SetPasteAction(pasteShapes, pasteShapes.First.TopMost.Pin, extensionOperationX, extensionOperationY, -1.0R, -1.0R, argument)
	End Sub

	Public Sub SetPasteAction(ByVal pasteShapes As SdoShapeCollection, ByVal pasteShapesPin As SdoPoint, ByVal extensionOperationX As Boolean, ByVal extensionOperationY As Boolean)
		Me.SetPasteAction(pasteShapes, pasteShapesPin, extensionOperationX, extensionOperationY, -1.0R, -1.0R, Nothing)
	End Sub

	Public Sub SetPasteAction(ByVal pasteShapes As SdoShapeCollection, ByVal pasteShapesPin As SdoPoint, ByVal extensionOperationX As Boolean, ByVal extensionOperationY As Boolean, ByVal argument As Object)
		Me.SetPasteAction(pasteShapes, pasteShapesPin, extensionOperationX, extensionOperationY, -1.0R, -1.0R, argument)
	End Sub

	Public Sub SetPasteAction(ByVal pasteShapes As SdoShapeCollection, ByVal pasteShapesPin As SdoPoint, ByVal extensionOperationX As Boolean, ByVal extensionOperationY As Boolean, ByVal intervalX As Double, ByVal intervalY As Double)
		Me.SetPasteAction(pasteShapes, pasteShapesPin, extensionOperationX, extensionOperationY, intervalX, intervalY, Nothing)
	End Sub

	Public Sub SetPasteAction(ByVal pasteShapes As SdoShapeCollection, ByVal pasteShapesPin As SdoPoint, ByVal extensionOperationX As Boolean, ByVal extensionOperationY As Boolean, ByVal intervalX As Double, ByVal intervalY As Double, ByVal argument As Object)

		' A Nothing or empty collection does nothing, so the action mode stays unchanged.
		If pasteShapes IsNot Nothing AndAlso pasteShapes.Count > 0 Then

			' アクションモードを貼り付けにする。
			Me.SetActionMode(SdoActionModes.貼り付け, argument)

			' 選択形状をすべて解除する。
			If _selection.Count > 0 Then
				_selection.Clear()
				Me.Draw()
			End If

			' 貼り付け対象の形状を作成する。
			_activeActionShape = Nothing
			' The paste preview is a new collection on the source collection's page, filled by
			' Import, and it replaces whatever SetActionMode left in _activeActionShapes.
			_activeActionShapes = New SdoShapeCollection(pasteShapes.Page)
			_activeActionShapes.Import(pasteShapes)
			_pasteShapesPin = pasteShapesPin
			_pasteShapesExtensionOperationX = extensionOperationX
			_pasteShapesExtensionOperationY = extensionOperationY
			_pasteShapesIntervalX = intervalX
			_pasteShapesIntervalY = intervalY

			' カーソル移動処理　※但しフォーカスは取得しない
			Dim windowEnterFocus As Boolean = _windowEnterFocus
			_windowEnterFocus = False
			Dim loc As Point = _windowPictureBox.PointToClient(Control.MousePosition)
			Me._windowPictureBox_MouseMove(_windowPictureBox, New MouseEventArgs(Windows.Forms.MouseButtons.None, 0, loc.X, loc.Y, 0))
			_windowEnterFocus = windowEnterFocus

		End If

	End Sub

#End Region

#Region " アクション操作中の処理 "

	Public Function IsActionOperating() As Boolean
		Dim ret As Boolean = False
		If _actionMode <> SdoActionModes.選択 Then
			' This is True only outside 選択, and only with an active shape or at least one
			' action shape.
			If _activeActionShape IsNot Nothing OrElse _activeActionShapes.Count <> 0 Then
				ret = True
			End If
		End If
		Return ret
	End Function

#End Region

#Region " 用紙 "

	Public Property PaperKey() As SdoPaperKeys
		Get
			Return _paper.Key
		End Get
		Set(ByVal value As SdoPaperKeys)
			' A new paper is looked up only when the key differs; nothing is redrawn or raised
			' here.
			If _paper.Key <> value Then
				_paper = SdoConstants.Papers.Item(value)
			End If
		End Set
	End Property

	Public ReadOnly Property Paper() As SdoPaper
		Get
			Return _paper
		End Get
	End Property

#End Region

End Class
