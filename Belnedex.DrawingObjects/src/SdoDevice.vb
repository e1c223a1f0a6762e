''' <summary>SdoDeviceの機能を持つクラス</summary>
''' <remarks>Device座標は、int型で表現され、Pixel精度!。</remarks>
<Serializable()>
Public NotInheritable Class SdoDevice
    Implements IDisposable

    '#### カスタムDrawing Device ####''
    Private Const _deviceMaxValue As Integer = 8388607
    Private Const _deviceMinValue As Integer = -8388607


    '▼▼▼▼▼▼ コンストラクタ ▼▼▼▼▼▼'
    Public Sub New(ByVal size As Size, ByVal isSharedSurface As Boolean)
        ' The flag is stored before allocating so that Dispose can tell whether this device owns
        ' the surface: a shared surface is only dropped by reference, an owned one is disposed.
        MyClass._isSharedSurface = isSharedSurface
        Allocate(size)
    End Sub
    Public Sub New(ByVal size As SizeF, ByVal isSharedSurface As Boolean)
        MyClass._isSharedSurface = isSharedSurface
        ' SizeF.ToSize truncates fractional pixels, so 640.9 x 480.5 becomes a 640 x 480 bitmap.
        Allocate(size.ToSize) '←将来はSizeFに切り替える。
    End Sub

    ''' <summary>外部Bitmapをそのまま使う</summary>
    ''' <param name="deviceSurface"></param>
    ''' <param name="isSharedSurface"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal deviceSurface As SdoDeviceSurface, ByVal isSharedSurface As Boolean)
        MyClass._isSharedSurface = isSharedSurface
        ' Allocate ignores Nothing. The device then has no surface, and the viewport setters,
        ' which touch _surface.Graph, need one.
        Allocate(deviceSurface)
    End Sub
    '▲▲▲▲▲▲ コンストラクタ ▲▲▲▲▲▲'


    '▼▼▼▼▼▼ Dispose ▼▼▼▼▼▼'
    Dim _isDisposed As Boolean = False
    Private Sub Dispose(disposing As Boolean)
        ' The guard turns repeated Dispose calls into no-ops.
        If Not MyClass._isDisposed Then
            If disposing Then
                ' ここでオブジェクトを分解
                If _isSharedSurface Then
                    ' For a shared surface only this reference is released; whoever supplied the
                    ' surface keeps it and its Graphics.
                    _surface = Nothing
                Else
                    DisposeImage()
                End If
            End If
            _isDisposed = True
        End If
    End Sub
    ''' <summary>リソースを解放</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    '▲▲▲▲▲▲ Dispose ▲▲▲▲▲▲'



#Region "プロパティ・メンバ変数"
    Dim _isSharedSurface As Boolean = False

    '####　イメージプロパティ(Bitmap, Surface) ####''
    Dim _surface As SdoDeviceSurface = Nothing
    ''' <summary>
    ''' Pixel size used as the divisor in every world/device conversion. Only Allocate updates it,
    ''' but the scale factors are computed from it only when ViewWorldWidth/Height are set, so set
    ''' the view size again after a resize to keep scale and size in step.
    ''' </summary>
    Private _graphicsSize As Size = New Size
    Public ReadOnly Property Surface As SdoDeviceSurface
        Get
            Return _surface
        End Get
    End Property
    Public ReadOnly Property Bitmap As Bitmap
        Get
            Return _surface.Bitmap
        End Get
    End Property
    Public ReadOnly Property Graph As System.Drawing.Graphics
        Get
            Return _surface.Graph
        End Get
    End Property

    '------------------------------------------------------------------
    '#### ビューポートプロパティ ####

    'ビューポート
    Private _viewWorldLeft As Double = 0
    Private _viewWorldTop As Double = 0
    Public Property ViewWorldLeft As Double
        Get
            Return _viewWorldLeft
        End Get
        Set(value As Double)
            ' NaN becomes 0. An unchanged value returns early, so the cached region and the
            ' rendering origin are not recomputed needlessly.
            If (Double.IsNaN(value)) Then : value = 0 : End If
            If (value = _viewWorldLeft) Then : Return : End If
            _viewWorldLeft = value
            _isViewWorldRectRegionEmpty = True
            ' RenderingOrigin anchors hatch brush and dither patterns. Putting it at the device
            ' position of world (0,0) keeps patterns fixed to the world, so they do not slide when
            ' the view scrolls.
            _surface.Graph.RenderingOrigin = GetDevicePoint(0, 0) 'アトリビュートの基点と元のW基準点をあわせる。
        End Set
    End Property
    Public Property ViewWorldTop As Double
        Get
            Return _viewWorldTop
        End Get
        Set(value As Double)
            If (Double.IsNaN(value)) Then : value = 0 : End If
            If (value = _viewWorldTop) Then : Return : End If
            _viewWorldTop = value
            _isViewWorldRectRegionEmpty = True
            _surface.Graph.RenderingOrigin = GetDevicePoint(0, 0) 'アトリビュートの基点と元のW基準点をあわせる。
        End Set
    End Property
    Public WriteOnly Property ViewWorldLeftTop As SdoPoint
        Set(value As SdoPoint)
            ViewWorldLeft = value.X
            ViewWorldTop = value.Y
        End Set
    End Property
    Public ReadOnly Property ViewPixelLeft As Integer
        Get
            ' World left times the absolute X scale, rounded: left 100 at 4 px per unit gives 400.
            Return GetDeviceWidth(_viewWorldLeft)
        End Get
    End Property
    Public ReadOnly Property ViewPixelTop As Integer
        Get
            ' Always zero or negative whatever the sign of top: top 50 at a Y scale of -4 gives
            ' GetDeviceHeight 200, returned as -200.
            Return -Math.Abs(GetDeviceHeight(_viewWorldTop))
        End Get
    End Property

    '------------------------------------------------------------------
    'ビューポート用の物
    Private _viewWorldWidth As Double = 0
    Private _viewWorldHeight As Double = 0
    Public Property ViewWorldWidth As Double
        Get
            Return _viewWorldWidth
        End Get
        Set(value As Double)
            _viewWorldWidth = value
            ' Despite the name this is pixels per world unit: 800 px over a world width of 200
            ' gives 4. A width of 0 gives Infinity by Double division, which GetDevicePoint later
            ' clamps. Unlike Left/Top, no NaN or unchanged check is made here.
            _viewWorldPerDeviceX = _graphicsSize.Width / value
            _surface.Graph.RenderingOrigin = GetDevicePoint(0, 0) 'アトリビュートの基点と元のW基準点をあわせる。
            _isViewWorldRectRegionEmpty = True
        End Set
    End Property
    Public Property ViewWorldHeight As Double
        Get
            Return _viewWorldHeight
        End Get
        Set(value As Double)
            _viewWorldHeight = value
            ' Negated because world Y grows upward while device Y grows downward. 600 px over a
            ' height of 150 gives -4, so a point 10 world units above the top lands 40 px above
            ' the bitmap.
            _viewWorldPerDeviceY = -(_graphicsSize.Height / value)
            _surface.Graph.RenderingOrigin = GetDevicePoint(0, 0) 'アトリビュートの基点と元のW基準点をあわせる。
            _isViewWorldRectRegionEmpty = True
        End Set
    End Property
    Public Property ViewWorldSize As SdoSize
        Get
            Return New SdoSize(_viewWorldWidth, _viewWorldHeight)
        End Get
        Set(value As SdoSize)
            ' Each setter recomputes its own scale and the rendering origin, so after the second
            ' call the origin reflects both new scales.
            ViewWorldWidth = value.Width
            ViewWorldHeight = value.Height
        End Set
    End Property

    'ビューポート1Pixel用の物
    Private _viewWorldPerDeviceX As Double = 1
    Private _viewWorldPerDeviceY As Double = 1
    ''' <summary>
    ''' Signed; for positive heights the Y value is negative, so callers needing a length take
    ''' Math.Abs, as GetDeviceHeight does.
    ''' </summary>
    Public ReadOnly Property ViewWorldPerDeviceX As Double
        Get
            Return _viewWorldPerDeviceX
        End Get
    End Property
    Public ReadOnly Property ViewWorldPerDeviceY As Double
        Get
            Return _viewWorldPerDeviceY
        End Get
    End Property

    '####　サーフェスプロパティ(Width, Height) ####'
    Public ReadOnly Property ViewDeviceWidth As Integer
        Get
            Return _graphicsSize.Width
        End Get
    End Property
    Public ReadOnly Property ViewDeviceHeight As Integer
        Get
            Return _graphicsSize.Height
        End Get
    End Property
    Private _viewWorldRectRegion As SdoRectRegion = New SdoRectRegion(0, 0, 0, 0)
    Private _isViewWorldRectRegionEmpty As Boolean = True
    Public ReadOnly Property ViewWorldRectRegion As SdoRectRegion
        Get
            ' Lazily rebuilt from device corners (0,0) and (W,H) whenever a setter or Allocate has
            ' raised the flag. With left 100, top 50, 800x600 px and a 200x150 world, the region
            ' is (100,50)-(300,-100).
            If _isViewWorldRectRegionEmpty Then
                _isViewWorldRectRegionEmpty = False
                _viewWorldRectRegion = New SdoRectRegion(GetWorldPoint(0, 0), _
                    GetWorldPoint(ViewDeviceWidth, ViewDeviceHeight))
            End If
            Return _viewWorldRectRegion
        End Get
    End Property
    Public ReadOnly Property ViewWorldCenter As SdoPoint
        Get
            Return Me.GetWorldPoint(Me.ViewDeviceCenter)
        End Get
    End Property
    Public ReadOnly Property ViewDeviceCenter As Point
        Get
            ' Integer / gives a Double, which is converted back with rounding to even: 801/2 =
            ' 400.5 becomes 400, and 803/2 = 401.5 becomes 402.
            Return New Point(Me.ViewDeviceWidth / 2, Me.ViewDeviceHeight / 2)
        End Get
    End Property
#End Region


#Region "メソッド"


    '▼▼▼▼▼▼ 初期化メソッド ▼▼▼▼▼▼'
#Region "初期化前にサーフェスが生成されていることが前提のメソッド"
    Public Shared Sub DebugProcessInfo(ByVal title As String)
        Dim proc As Process = Process.GetCurrentProcess
        proc.Refresh()
    End Sub
    Public Sub Allocate(ByVal size As Size)
        ' A bitmap is created only on first use or on a real size change, so repeated calls with
        ' the same size keep the existing pixels.
        If _surface Is Nothing OrElse _surface.Size <> size Then
            Dim bmp As Bitmap = New Bitmap(size.Width, size.Height, Imaging.PixelFormat.Format24bppRgb)
            '↓gdiDc=IntPtr.Zero
            '↓初期化時だけでなくどのタイミングでも変更可能とする。
            If _surface Is Nothing Then
                _surface = New SdoDeviceSurface(bmp)
            Else
                ' The existing surface object is kept, so references to it stay valid. Its Bitmap
                ' setter releases the old Graphics and GDI snapshot and makes a new Graphics whose
                ' RenderingOrigin is (0,0), until a viewport setter moves it again.
                _surface.Bitmap = bmp
            End If
            ' The scale factors are not recomputed here; they still use the size in force when
            ' ViewWorldWidth/Height were last set.
            _graphicsSize = size
            _isViewWorldRectRegionEmpty = True
        End If
    End Sub
    Public Sub Allocate(ByVal deviceSurface As SdoDeviceSurface)
        If deviceSurface Is Nothing Then : Return : End If

        '↓初期化時だけでなくどのタイミングでも変更可能とする。
        _surface = deviceSurface
        ' The size comes from the given surface; as in the other overload, the scale factors stay
        ' as they were.
        _graphicsSize = deviceSurface.Size
        _isViewWorldRectRegionEmpty = True
    End Sub
    Private Sub DisposeImage()
        If _surface IsNot Nothing Then
            _surface.Dispose()
            _surface = Nothing
        End If
    End Sub
#End Region
    '▲▲▲▲▲▲ 初期化メソッド ▲▲▲▲▲▲'


    Public Sub DrawScreenGdiBitmap()
        ' GetHbitmap copies the bitmap's pixels at this moment. CopySurface's BitBlt path
        ' therefore shows only drawing done before this call, so call it again after drawing to
        ' refresh.
        _surface.CreateScreenGdiBitmap()
    End Sub
    Public Sub CopySurface(destGraphics As Graphics, destRect As System.Drawing.Rectangle)
        ' The GDI snapshot is used when present; otherwise the GDI+ Bitmap is drawn. A surface
        ' built on an external Graphics has neither, and nothing is copied.
        If _surface.GdiDc <> IntPtr.Zero Then
            Dim hdc As IntPtr = destGraphics.GetHdc()
            ' Source and destination share the same x,y, so a region of the surface is copied to
            ' the same position on the target, e.g. for repainting only an invalidated rectangle.
            Gdi32.BitBlt(hdc, destRect.X, destRect.Y, destRect.Width, destRect.Height, _
                _surface.GdiDc, destRect.X, destRect.Y, Gdi32.Rops.SRCCOPY)
            ' The hdc must be released before destGraphics is used for anything else.
            destGraphics.ReleaseHdc(hdc)
        ElseIf _surface.Bitmap IsNot Nothing Then
            destGraphics.DrawImage(_surface.Bitmap, destRect, destRect, GraphicsUnit.Pixel)
        End If
    End Sub


#Region "座標系変換・取得用メソッド"
#Region "Worldから逆算（Width, Height）"
    '■GetWorldWidth
    Public Function GetWorldWidth(ByVal width As Integer) As Double
        ' Converts a pixel length to a world length with no origin or sign: 41 px at 800 px per
        ' 200 world units gives 10.25.
        Return width * _viewWorldWidth / _graphicsSize.Width
    End Function
    Public Function GetWorldWidth(ByVal width As Single) As Double
        Return width * _viewWorldWidth / _graphicsSize.Width
    End Function
    '■GetWorldHeight
    Public Function GetWorldHeight(ByVal height As Integer) As Double
        Return height * _viewWorldHeight / _graphicsSize.Height
    End Function
    Public Function GetWorldHeight(ByVal height As Single) As Double
        Return height * _viewWorldHeight / _graphicsSize.Height
    End Function
#End Region
#Region "WorldからDevice座標へ変換"
    'Width/Height
    Public Function GetDeviceSize(ByVal width As Double, ByVal height As Double) As Size
        Return New Size(Me.GetDeviceWidth(width), Me.GetDeviceHeight(height))
    End Function
    Public Function GetDeviceSize(ByRef size As SdoSize) As Size
        Return New Size(Me.GetDeviceWidth(size.Width), Me.GetDeviceHeight(size.Height))
    End Function
    Public Function GetDeviceWidth(ByVal width As Double) As Integer
        ' Abs makes the result a length on both axes. CType rounds to nearest (even on .5) and is
        ' not clamped, so a product outside the Integer range throws OverflowException.
        Return CType(width * Math.Abs(_viewWorldPerDeviceX), Integer)
    End Function
    Public Function GetDeviceHeight(ByVal height As Double) As Integer
        Return CType(height * Math.Abs(_viewWorldPerDeviceY), Integer)
    End Function
    'Point
    Public Function GetWorldPoint(ByRef dp As Point) As SdoPoint
        Return GetWorldPoint(dp.X, dp.Y)
    End Function
    Public Function GetWorldPoint(ByVal dx As Integer, ByVal dy As Integer) As SdoPoint
        ' Inverse of GetDevicePoint. With left 100, top 50, 800x600 px and a 200x150 world, device
        ' (400,300) gives world (200,-25).
        Return New SdoPoint(_viewWorldLeft + dx * _viewWorldWidth / _graphicsSize.Width, _
            _viewWorldTop - dy * _viewWorldHeight / _graphicsSize.Height)

    End Function
#End Region
#Region "Worldから１ピクセル座標系を持つDevice座標へ変換"
    Public Function GetPixelPoint(ByRef wp As SdoPoint) As Point
        ' Scales the coordinates as lengths without subtracting the viewport origin and without
        ' flipping Y, so the result is measured in pixels from the world origin.
        Return New Point(GetDeviceWidth(wp.X), GetDeviceHeight(wp.Y))
    End Function
    Public Function GetPixelPoint(ByRef dp As Point) As Point
        ' Device to world, then scaled: device (400,300) in the example view gives world
        ' (200,-25), then pixel (800,-100).
        Return GetPixelPoint(Me.GetWorldPoint(dp))
    End Function
#End Region
#Region "WorldからDevice座標へ変換"
    Public Function GetDevicePoint(ByRef wp As SdoPoint) As Point
        Return GetDevicePoint(wp.X, wp.Y)
    End Function
    Public Function GetDevicePoint(ByVal wx As Double, ByVal wy As Double) As Point
        'デバイス座標は-8388607から8388607の範囲(8388607)
        Dim dx As Double = (wx - _viewWorldLeft) * _viewWorldPerDeviceX
        ' The Y flip happens here through the negative Y scale.
        Dim dy As Double = (wy - _viewWorldTop) * _viewWorldPerDeviceY
        ' Comparisons with NaN are false, so NaN passes both range tests, reaches the IsNaN branch
        ' and becomes 0. Infinity is clamped like any other large value.
        If (dx > _deviceMaxValue) Then
            dx = _deviceMaxValue
        ElseIf (dx < _deviceMinValue) Then
            dx = _deviceMinValue
        ElseIf Double.IsNaN(dx) Then
            dx = 0
        End If
        If (dy > _deviceMaxValue) Then
            dy = _deviceMaxValue
        ElseIf (dy < _deviceMinValue) Then
            dy = _deviceMinValue
        ElseIf Double.IsNaN(dy) Then
            dy = 0
        End If
        ' After clamping the conversion cannot overflow; it rounds half to even.
        Return New Point(CType(dx, Integer), CType(dy, Integer))
    End Function
    Public Function GetDevicePointReal(ByVal wp As SdoPoint) As SdoPoint
        Return GetDevicePointReal(wp.X, wp.Y)
    End Function
    Public Function GetDevicePointReal(ByVal wx As Double, ByVal wy As Double) As SdoPoint
        ' Same mapping but unrounded, for sub-pixel work. NaN is not replaced here and passes
        ' through.
        Dim dx As Double = (wx - _viewWorldLeft) * _viewWorldPerDeviceX
        Dim dy As Double = (wy - _viewWorldTop) * _viewWorldPerDeviceY
        If (dx > _deviceMaxValue) Then
            dx = _deviceMaxValue
        ElseIf (dx < _deviceMinValue) Then
            dx = _deviceMinValue
        End If
        If (dy > _deviceMaxValue) Then
            dy = _deviceMaxValue
        ElseIf (dy < _deviceMinValue) Then
            dy = _deviceMinValue
        End If
        Return New SdoPoint(dx, dy)
    End Function

    Public Function GetDevicePoints(ByVal ps As SdoPointCollection) As Point()
        Dim dps() As Point = Nothing
        ' An empty collection returns Nothing rather than an empty array; DrawLines and the first
        ' DrawPolygon overload test for it.
        If ps.Count > 0 Then
            ReDim dps(ps.Count - 1)
            For i As Integer = 0 To ps.Count - 1
                dps(i) = GetDevicePoint(ps.Item(i).X, ps.Item(i).Y)
            Next
        End If
        Return dps
    End Function
    Public Function GetDevicePoints(ByVal ps As SdoPointCollection, offsetX As Double, offsetY As Double) As Point()
        Dim dps() As Point = Nothing
        If ps.Count > 0 Then
            ReDim dps(ps.Count - 1)
            For i As Integer = 0 To ps.Count - 1
                ' The offset is added in world units before mapping, so it moves points by a world
                ' distance.
                dps(i) = GetDevicePoint(ps.Item(i).X + offsetX, ps.Item(i).Y + offsetY)
            Next
        End If
        Return dps
    End Function
#End Region
#Region "WorldからWorldへ変換"
    Public Function AdjustWorldPoint(ByRef wp As SdoPoint) As SdoPoint
        Return New SdoPoint(AdjustWorldX(wp.X), AdjustWorldY(wp.Y))
    End Function
    Public Function AdjustWorldX(ByVal wx As Double) As Double
        ' Snaps a world length to whole pixels: at 4 px per unit, 10.3 becomes 41.2, then 41 px,
        ' then 10.25. Negative values keep their sign.
        Return Me.GetWorldWidth(Me.GetDeviceWidth(wx))
    End Function
    Public Function AdjustWorldY(ByVal wy As Double) As Double
        Return Me.GetWorldHeight(Me.GetDeviceHeight(wy))
    End Function
#End Region
#Region "WorldからDevice座標へ変換して範囲座標を作る"
    Public Function GetDeviceRectangleF(ByRef p1 As SdoPoint, ByRef p2 As SdoPoint) As RectangleF
        Dim p As System.Drawing.Rectangle = Me.GetDeviceRectangle(Me.GetDevicePoint(p1), _
                                                                  Me.GetDevicePoint(p2))
        ' Built from the Integer rectangle, so every value is a whole pixel, including the minimum
        ' size of 1.
        Return New RectangleF(CType(p.X, Single), CType(p.Y, Single), CType(p.Width, Single), CType(p.Height, Single))
    End Function
    Public Function GetDeviceRectangle(ByRef p1 As SdoPoint, ByRef p2 As SdoPoint) As System.Drawing.Rectangle
        Return GetDeviceRectangle(GetDevicePoint(p1), GetDevicePoint(p2))
    End Function
    Public Function GetDeviceRectangle(ByRef rectRegion As SdoRectRegion) As System.Drawing.Rectangle
        Return GetDeviceRectangle(rectRegion.X1, rectRegion.Y1, rectRegion.X2, rectRegion.Y2)
    End Function
    Public Function GetDeviceRectangle(ByVal x1 As Double, ByVal y1 As Double, _
                                       ByVal x2 As Double, ByVal y2 As Double) _
                                       As System.Drawing.Rectangle
        Dim p1 As Point = GetDevicePoint(x1, y1)
        Dim p2 As Point = GetDevicePoint(x2, y2)
        Return GetDeviceRectangle(p1, p2)
    End Function
    Public Function GetDeviceRectangle(ByRef p1 As Point, ByRef p2 As Point) As System.Drawing.Rectangle

        Dim r As System.Drawing.Rectangle

        ' Corners may arrive in any order and the smaller coordinate becomes the origin: p1
        ' (10,20) and p2 (4,20) give X 4, width 6, Y 20, height 0, raised to 1 below.
        If p1.X <= p2.X Then
            r.X = p1.X : r.Width = p2.X - p1.X
        Else
            r.X = p2.X : r.Width = p1.X - p2.X
        End If

        If p1.Y <= p2.Y Then
            r.Y = p1.Y : r.Height = p2.Y - p1.Y
        Else
            r.Y = p2.Y : r.Height = p1.Y - p2.Y
        End If

        'GDI+は横と高さが0以下の時にエラーが出る。
        If r.Width <= 0 Then
            r.Width = 1
        End If
        If r.Height <= 0 Then
            r.Height = 1
        End If

        Return r
    End Function
#End Region
#End Region

    '☆描画メソッド
#Region "オブジェクト情報の作成"
#Region "Device座標系に変換して実際にオブジェクト描画"
    Public Sub Clear(ByVal color As Color)
        ' Fills the whole bitmap, regardless of the viewport.
        _surface.Graph.Clear(color)
    End Sub
    Public Function IsZoomIn() As Boolean
        ' True when one world unit spans more than 0.1 px: 800 px over 10000 world units is 0.08,
        ' so it is false.
        Return Math.Abs(_viewWorldPerDeviceX) > 0.1
    End Function
    Public Sub DrawLine(pen As Pen, x1 As Double, y1 As Double, x2 As Double, y2 As Double)
        Me.DrawLineDevice(pen, Me.GetDevicePoint(x1, y1), Me.GetDevicePoint(x2, y2))
    End Sub
    Public Sub DrawLine(pen As Pen, ByRef p1 As SdoPoint, ByRef p2 As SdoPoint)
        Me.DrawLineDevice(pen, Me.GetDevicePoint(p1), Me.GetDevicePoint(p2))
    End Sub
    Public Sub DrawLines(pen As Pen, ps As SdoPointCollection)
        Dim dpList() As Point = Me.GetDevicePoints(ps)
        If dpList Is Nothing Then : Return : End If
        ' Exactly two points go through DrawLineDevice, so a zero-length segment still appears as
        ' a dot.
        If dpList.Length = 2 Then
            Me.DrawLineDevice(pen, dpList(0), dpList(1))
        Else
            Me.Graph.DrawLines(pen, dpList)
        End If
    End Sub
    Public Sub DrawLineDevice(pen As Pen, dp1 As Point, dp2 As Point)
        '実際に描画
        If dp1 = dp2 Then
            Dim brush As SolidBrush = New SolidBrush(pen.Color)
            Dim w As Single = pen.Width / 2
            Me.Graph.FillEllipse(brush, dp1.X - w, dp1.Y - w, w * 2, w * 2)
            brush.Dispose()
        Else
            Me.Graph.DrawLine(pen, dp1, dp2)
        End If
    End Sub
    Public Sub DrawPolygon(pen As Pen, region As SdoRegion)
        Dim dps() As Point = Me.GetDevicePoints(region.Points)
        ' DrawLines leaves each ring open unless its last point repeats the first. The outer ring
        ' is drawn first, then each child ring.
        If dps IsNot Nothing Then Me._surface.Graph.DrawLines(pen, dps)
        For i As Integer = 0 To region.ChildPointCount - 1
            dps = Me.GetDevicePoints(region.ChildPoints(i))
            If dps IsNot Nothing Then Me._surface.Graph.DrawLines(pen, dps)
        Next
    End Sub
    Public Sub DrawPolygon(pen As Pen, region As SdoRegion, offsetX As Double, offsetY As Double)
        Me._surface.Graph.DrawLines(pen, Me.GetDevicePoints(region.Points, offsetX, offsetY))
        For i As Integer = 0 To region.ChildPointCount - 1
            Me._surface.Graph.DrawLines(pen, Me.GetDevicePoints(region.ChildPoints(i), offsetX, offsetY))
        Next
    End Sub

    Public Sub DrawRectangle(pen As Pen, ByRef p1 As SdoPoint, ByRef p2 As SdoPoint)
        Me._surface.Graph.DrawRectangle(pen, Me.GetDeviceRectangle(p1, p2))
    End Sub
    Public Sub DrawRectangle(pen As Pen, ByVal rectRegion As SdoRectRegion)
        Me._surface.Graph.DrawRectangle(pen, Me.GetDeviceRectangle(rectRegion))
    End Sub
    Public Sub DrawRectangle(pen As Pen, x1 As Double, y1 As Double, x2 As Double, y2 As Double)
        Me._surface.Graph.DrawRectangle(pen, Me.GetDeviceRectangle(x1, y1, x2, y2))
    End Sub
    Public Sub DrawEllipse(pen As Pen, ByRef p1 As SdoPoint, ByRef p2 As SdoPoint)
        Me._surface.Graph.DrawEllipse(pen, Me.GetDeviceRectangle(p1, p2))
    End Sub
    Public Sub DrawEllipse(pen As Pen, x1 As Double, y1 As Double, x2 As Double, y2 As Double)
        Me._surface.Graph.DrawEllipse(pen, Me.GetDeviceRectangle(x1, y1, x2, y2))
    End Sub

    Public Sub DrawCircle(pen As Pen, ByRef center As SdoPoint, radius As Double)
        ' The box is the centre ± radius in world units, and GetDeviceRectangle orders the
        ' corners, so the Y flip needs no handling. Radius 5 at 4 px per unit gives a 40x40 px
        ' box.
        Me._surface.Graph.DrawEllipse(pen, Me.GetDeviceRectangle(center.X - radius, center.Y - radius, _
                                                                center.X + radius, center.Y + radius))
    End Sub
    Public Sub DrawCircle(pen As Pen, centerX As Double, centerY As Double, radius As Double)
        Me._surface.Graph.DrawEllipse(pen, Me.GetDeviceRectangle(centerX - radius, centerY - radius, _
                                                                centerX + radius, centerY + radius))
    End Sub
    Public Sub FillRectangle(brush As Brush, ByRef p1 As SdoPoint, ByRef p2 As SdoPoint)
        Me._surface.Graph.FillRectangle(brush, Me.GetDeviceRectangle(p1, p2))
    End Sub
    Public Sub FillRectangle(brush As Brush, x1 As Double, y1 As Double, x2 As Double, y2 As Double)
        Me._surface.Graph.FillRectangle(brush, Me.GetDeviceRectangle(x1, y1, x2, y2))
    End Sub
    Public Sub FillCircle(brush As Brush, ByRef center As SdoPoint, radius As Double)
        FillCircle(brush, center.X, center.Y, radius)
    End Sub
    Public Sub FillCircle(brush As Brush, x As Double, y As Double, radius As Double)
        Me._surface.Graph.FillEllipse(brush, Me.GetDeviceRectangle(x - radius, y - radius, _
                                                                  x + radius, y + radius))
    End Sub
    Public Sub FillEllipse(brush As Brush, ByRef p1 As SdoPoint, ByRef p2 As SdoPoint)
        Me._surface.Graph.FillEllipse(brush, Me.GetDeviceRectangle(p1, p2))
    End Sub
    Public Sub FillEllipse(brush As Brush, x1 As Double, y1 As Double, x2 As Double, y2 As Double)
        Me._surface.Graph.FillEllipse(brush, Me.GetDeviceRectangle(x1, y1, x2, y2))
    End Sub
    Public Sub FillPolygon(brush As Brush, ps As SdoPointCollection)
        Me._surface.Graph.FillPolygon(brush, Me.GetDevicePoints(ps))
    End Sub
    Public Sub DrawString(s As String, font As Font, brush As Brush, ByRef p As SdoPoint)
        ' The text's top-left corner is placed at the device point of p, so the text extends
        ' downward on screen.
        Me._surface.Graph.DrawString(s, font, brush, Me.GetDevicePoint(p))
    End Sub
    Public Function MeasureString(text As String, font As Font) As SizeF
        ' The result is in device pixels; convert it with GetWorldWidth/GetWorldHeight to get
        ' world units.
        Return Me._surface.Graph.MeasureString(text, font)
    End Function


#End Region
#End Region
#End Region

End Class
