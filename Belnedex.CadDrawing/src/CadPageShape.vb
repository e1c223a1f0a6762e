' Places a CAD drawing held in a CadPageData on the editor page as a shape. At draw time a Teigha
' GraphicsPage renders the drawing into the shared surface DC kept by CadPageServices, and the
' pixels under the shape's rectangle are copied onto the device. Shape coordinates map to drawing
' coordinates by adding the view offset, subtracting the rectangle's first corner and adding the
' drawing's minimum extent; snapping and trimming use this mapping. The graphics page is rebuilt
' when the shared DC, background colour, palette or page data changes. When saved, the drawing
' travels as bytes, as an object or as a DWG file shared between shapes.
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports Belnedex.DrawingObjects.Utilities
Imports Belnedex.DrawingObjects
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.GraphicsSystem


''' <summary>
''' CadPage 객체 속성
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class CadPageShape
    Inherits SdoShape

    ''' <summary>
    ''' Only the background colour is kept here; page data is assigned afterwards through PageData,
    ''' so a new shape renders no drawing until then.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As SdoShapeCollection, ByVal key As Integer _
                 , ByVal layerKey As Integer, ByVal backgroundColor As Color)
        MyBase.New(ownerCollection, key, layerKey)
        _backgroundColor = backgroundColor
    End Sub

    ''' <summary>
    ''' Guarded by _isDisposed so repeated calls release the graphics page and call the base only
    ''' once. The page data is dropped, not disposed, because Import and LoadXml can make several
    ''' shapes hold the same CadPageData instance.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not _isDisposed Then
            DisposeGraphicsPage()
            _pageData = Nothing
            _isDisposed = True
            MyBase.Dispose(disposing)
        End If
    End Sub

    Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
        Get
            Return SdoShapeTypes.CADページ
        End Get
    End Property

    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元2
        End Get
    End Property

    ''' <summary>
    ''' The shape refuses copy, resize, rotation, mirroring and scale changes; in this class its
    ''' size is changed by Trimming and TrimmingOld.
    ''' </summary>
    Public Overrides ReadOnly Property IsCopySupported() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property IsResizeSupported() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property IsRotationSupported() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property IsReverseSupported() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property IsChangeScaleSupported() As Boolean
        Get
            Return False
        End Get
    End Property


    ''' <summary>
    ''' Drawing-space distance from the drawing's minimum extent to the point shown at the shape's
    ''' first corner; Trimming sets it and every coordinate conversion adds or subtracts it. It is
    ''' skipped by default serialization and written explicitly by Serialize and WriteXmlElement.
    ''' </summary>
    <NonSerialized()> Private _cadPageViewOffset As SdoPoint = New SdoPoint(0.0D, 0.0D)

    ''' <summary>
    ''' The drawing database wrapper, which several shapes may share after Import or LoadXml.
    ''' </summary>
    <NonSerialized()> Private _pageData As CadPageData = Nothing

    ''' <summary>
    ''' 설정된 CadPageData에 의해 창조되는 GraphicsPage. 객체 복사나 Resize 등의 이유로 Invalidate() 이벤트가
    ''' 발생되는 경우, 다시 Page를 새로 생성해서 이 속성을 갱신해 주어야 한다.
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized()> Private _graphicsPage As GraphicsPage = Nothing

    ''' <summary>
    ''' GraphicsDevice가 위치하는 TargetDevice
    ''' CadPageServices.CommonSufaceDc에 미리 생성해서 가지고 있는 Bitmap.
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized()> Private _surfaceDc As IntPtr = IntPtr.Zero

    Private _backgroundColor As Color = Color.White
    ''' <summary>
    ''' Set by RefreshBefore and cleared by StandardDrawShape after it invalidates the whole view
    ''' once, so a geometry change is fully repainted on the next draw.
    ''' </summary>
    Private _doInvalidate As Boolean = False
    ''' <summary>
    ''' Chooses Teigha's dark palette instead of the light one when the graphics page is built.
    ''' </summary>
    Private _isDarkPalette As Boolean = False
    Private _isDisposed As Boolean = False

    Public Property PageData() As CadPageData
        Get
            Return _pageData
        End Get
        Set(ByVal value As CadPageData)
            ' A different instance makes the current graphics page stale, so it is released and
            ' CreateGraphicsPage rebuilds it on the next draw; assigning the same instance keeps
            ' it.
            If _pageData IsNot value Then DisposeGraphicsPage()
            _pageData = value
            ' A new drawing starts with its minimum extent at the shape's first corner; assigning
            ' Nothing keeps the old offset.
            If _pageData IsNot Nothing Then _cadPageViewOffset = New SdoPoint(0.0D, 0.0D)
        End Set
    End Property


    Friend ReadOnly Property GraphicsPage() As GraphicsPage
        Get
            Return _graphicsPage
        End Get
    End Property

    Public Property BackgroundColor() As Color
        Get
            Return _backgroundColor
        End Get
        Set(ByVal Value As Color)
            If _backgroundColor <> Value Then
                _backgroundColor = Value
                If _graphicsPage IsNot Nothing Then
                    ' DisposeGraphicsPage also resets _surfaceDc, which lets the following
                    ' CreateGraphicsPage pass its early exit and rebuild with the new colour. If
                    ' no page existed, nothing is built here and the next draw builds one.
                    DisposeGraphicsPage()
                    CreateGraphicsPage()
                End If
            End If
        End Set
    End Property

    Public Property IsDarkPalette() As Boolean
        Get
            Return _isDarkPalette
        End Get
        Set(ByVal Value As Boolean)
            If _isDarkPalette <> Value Then
                _isDarkPalette = Value
                If _graphicsPage IsNot Nothing Then
                    ' Same rebuild as for the background colour, so the new palette takes effect
                    ' at once when a page exists.
                    DisposeGraphicsPage()
                    CreateGraphicsPage()
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property CadPageViewOffset() As SdoPoint
        Get
            Return _cadPageViewOffset
        End Get
    End Property

    Public ReadOnly Property SurfaceDc() As IntPtr
        Get
            Return _surfaceDc
        End Get
    End Property

    Public Property LineWeightDisplay() As Boolean
        Get
            ' Reads and writes the database's line-weight display flag directly; without page data
            ' or a database it reads False and writes are ignored.
            If _pageData IsNot Nothing AndAlso _pageData.Database IsNot Nothing Then Return _pageData.Database.LineWeightDisplay
            Return False
        End Get
        Set(ByVal Value As Boolean)
            If _pageData IsNot Nothing AndAlso _pageData.Database IsNot Nothing Then _pageData.Database.LineWeightDisplay = Value
        End Set
    End Property

    Friend Property DoInvalidate() As Boolean
        Get
            Return _doInvalidate
        End Get
        Set(ByVal Value As Boolean)
            _doInvalidate = Value
        End Set
    End Property


    ''' <summary>
    ''' Moving되는 객체 그리기
    ''' </summary>
    ''' <param name="d"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub DrawMovingMe(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double _
                                       , ByVal offsetY As Double)
        DrawMovingRectType(d, offsetX, offsetY)
    End Sub

    ''' <summary>
    ''' 크기조정 EditHandle 그리기
    ''' </summary>
    ''' <param name="d"></param>
    ''' <param name="editHandle"></param>
    ''' <remarks></remarks>
    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs _
         , ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
        DrawEditHandleMovingOfRectType(d, editHandle, offsetX, offsetY)
    End Sub

    ''' <summary>
    ''' Renders the drawing for the shape passed in, which must be a CadPageShape, and then its
    ''' outline; other shape types draw nothing. Steps: size the shared surface to the device, make
    ''' sure a graphics page exists for it, aim the Teigha view, render into the shared bitmap, and
    ''' copy the shape's pixel area onto the device.
    ''' </summary>
    Public Overrides Sub StandardDrawShape(ByVal shape As SdoShape, ByVal d As SdoShapeDrawArgs)
        Dim device As SdoDevice = d.Device
        Dim page1 As CadPageShape = TryCast(shape, CadPageShape)
        If page1 IsNot Nothing Then
            If page1.PageData IsNot Nothing Then

                'Graphics Page 갱신

                'CommonSurfaceDC Size 설정
                Dim surfaceSize As Size = device.Surface.Size
                ' The shared surface follows the device surface size so the rendered bitmap and
                ' the device use one pixel grid, which is why the copy below uses the same
                ' rectangle for source and destination.
                CadPageServices.CreateCommonSurface(surfaceSize)

                ' Does nothing if the page was built for the current shared DC; if the shared DC
                ' differs from the one the page used, the page is rebuilt.
                page1.CreateGraphicsPage()
                ' Stays Nothing when there is no shared DC or Teigha gave no layout helper; then
                ' only the outline is drawn.
                If page1.GraphicsPage IsNot Nothing Then

                    '현재 뷰 변환 및 클리핑 Region 설정
                    Dim gsView As Teigha.GraphicsSystem.View = page1.GraphicsPage.LayoutHelper.ActiveView
                    ' The device's world centre is mapped into drawing coordinates exactly as
                    ' ToCadPageWorldLocation maps a point: plus minimum extent, plus view offset,
                    ' minus the shape's first corner.
                    Dim targetP As SdoPoint = device.ViewWorldCenter
                    targetP.Offset(page1.PageData.Database.Extmin.X, page1.PageData.Database.Extmin.Y)
                    targetP.Offset(page1.CadPageViewOffset)
                    targetP.Subtract(page1.RectRegion.ToPoint1)
                    ' Position and target share X and Y and keep the view's own Z values, so they
                    ' differ only in Z and the view looks along Z at the mapped point.
                    Dim targetOffset As Point3d = New Point3d(targetP.X, targetP.Y, gsView.Position.Z)
                    Dim targetOffset2 As Point3d = New Point3d(targetOffset.X, targetOffset.Y, gsView.Target.Z)
                    Dim upV As Vector3d = gsView.UpVector
                    ' The field size is the surface size in world units; both axes divide by the X
                    ' scale, so one pixel covers the same world distance horizontally and
                    ' vertically.
                    Dim viewWidth As Double = surfaceSize.Width / device.ViewWorldPerDeviceX
                    Dim viewHeight As Double = surfaceSize.Height / device.ViewWorldPerDeviceX
                    ' The view's current projection type is passed back unchanged.
                    Dim projType As Teigha.GraphicsSystem.Projection = If(gsView.IsPerspective, Teigha.GraphicsSystem.Projection.Perspective, Teigha.GraphicsSystem.Projection.Parallel)
                    gsView.SetView(targetOffset, targetOffset2, upV, viewWidth, viewHeight, projType)

                    '재설정된 View를 Graphics에 적용
                    If page1.DoInvalidate Then
                        ' The flag is cleared right away so later draws rely on Update alone until
                        ' RefreshBefore sets it again.
                        gsView.Invalidate(New Rectangle(0, 0, surfaceSize.Width, surfaceSize.Height))
                        page1.DoInvalidate = False
                    End If
                    ' Renders the drawing into the common surface DC, whose bitmap is then copied
                    ' onto the editor's graphics.
                    CType(page1.GraphicsPage.LayoutHelper, Teigha.GraphicsSystem.ImpDevice).Update()

                    'Cad Page 그리기
                    Dim tl2 As SdoPoint = device.GetDevicePointReal(page1.RectRegion.ToPoint1())
                    Dim br2 As SdoPoint = device.GetDevicePointReal(page1.RectRegion.ToPoint2())
                    '내림 및 올림으로 보정 후 자르기
                    Dim tl As Point = New Point(CInt(ConvertValue.RoundDown(tl2.X, 0)), CInt(ConvertValue.RoundUp(tl2.Y, 0)))
                    Dim br As Point = New Point(CInt(ConvertValue.RoundUp(br2.X, 0)), CInt(ConvertValue.RoundDown(br2.Y, 0)))
                    '실제 화면 밖의 영역도 한꺼번에 복사한다.
                    Dim tl3 As Integer = Math.Max(0, tl.X)
                    Dim tl3Y As Integer = Math.Max(0, br.Y)
                    Dim tl4 As Integer = tl3
                    Dim tl4Y As Integer = tl3Y
                    Dim br3 As Integer = Math.Min(surfaceSize.Width - 1, br.X)
                    Dim br3Y As Integer = Math.Min(surfaceSize.Height - 1, tl.Y)
                    Dim srcW As Integer = br3 - tl4 + 1
                    Dim srcH As Integer = br3Y - tl4Y + 1
                    ' Source and destination rectangles match because the shared bitmap and the
                    ' device surface have the same size.
                    device.Graph.DrawImage(CadPageServices.CommonSurfaceBitmap, New Rectangle(tl4, tl4Y, srcW, srcH), New Rectangle(tl3, tl3Y, srcW, srcH), GraphicsUnit.Pixel)
                End If
            End If

            '라인과 주석 그리기
            If page1.LineDraw Then
                Dim pPen As SdoDrawPen = page1.CreateDrawPen(d)
                ' Without rotation items 0 and 2 are opposite corners, so one rectangle call is
                ' enough; otherwise the points are joined in order and the last is joined back to
                ' the first to close the shape.
                If page1.Angle = 0 Then
                    '사각형 그리기
                    device.DrawRectangle(pPen.Pen, page1.WorkDatas.Item(0), page1.WorkDatas.Item(2))
                ElseIf page1.WorkDatas.Count > 0 Then
                    '폴리라인 그리기
                    For n As Integer = 0 To page1.WorkDatas.Count - 2
                        device.DrawLine(pPen.Pen, page1.WorkDatas.Item(n), page1.WorkDatas.Item(n + 1))
                    Next
                    device.DrawLine(pPen.Pen, page1.WorkDatas.Item(page1.WorkDatas.Count - 1), page1.WorkDatas.Item(0))
                End If
                ' The pen is created for each draw and released here.
                pPen.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A line width counts as search tolerance only when the shape has one and the page draws
    ''' widths; otherwise sw stays 0, the value of Nothing for a Double. The result is True only
    ''' when the layer is visible and both region tests pass.
    ''' </summary>
    Public Overrides Function SearchOfVisible(ByRef searchRectOptimize As SdoRectRegion) As Boolean
        Dim b As Boolean = False
        Dim sw As Double = Nothing
        '선폭이 있으면 간편하게 선폭중앙선 검색으로 변환하여 처리
        If Me.LineWidth <> 0 AndAlso Page IsNot Nothing AndAlso Page.LineWidthDraw Then sw = LineWidth
        If Layer.Visible AndAlso ContainsRectRegion(searchRectOptimize, sw) AndAlso _
            RectInRegion(searchRectOptimize) Then
            b = True
        End If
        Return b
    End Function

    ''' <summary>
    ''' Line-tip snapping is not offered on a CAD page; foundPoint is left as passed.
    ''' </summary>
    Public Overrides Function SearchLineTip(ByRef searchStartP As SdoPoint, ByRef searchEndP As SdoPoint _
                                          , ByRef foundPoint As SdoPoint) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Snaps to a tip point of the drawing near searchPoint. foundPoint starts as searchPoint so
    ''' callers get the input back on an early return. The search box is a fixed pixel margin turned
    ''' into world units, clipped to the shape's rectangle so hits outside the shown part are
    ''' ignored, then moved into drawing coordinates.
    ''' </summary>
    Public Overrides Function SearchPointTip(ByRef searchPoint As SdoPoint, ByRef foundPoint As SdoPoint) As Boolean
        Dim b As Boolean = False
        foundPoint = searchPoint
        If _pageData Is Nothing Then Return b
        If Not Me.Layer.CanPointSearch Then Return b

        '히트테스트 마진 정밀도
        Dim marginW As Double = Me.Page.ScreenDevice.GetWorldWidth(SdoConstants.HitTestTipPointMarginPixel)
        Dim marginH As Double = Me.Page.ScreenDevice.GetWorldHeight(SdoConstants.HitTestTipPointMarginPixel)

        Dim r As SdoRectRegion = New SdoRectRegion(searchPoint.X - marginW, searchPoint.Y - marginH _
                                                  , searchPoint.X + marginW, searchPoint.Y + marginH)

        '검색실행
        If r.X1 < RectRegion.X1 Then r.X1 = RectRegion.X1
        If r.Y1 < RectRegion.Y1 Then r.Y1 = RectRegion.Y1
        If r.X2 > RectRegion.X2 Then r.X2 = RectRegion.X2
        If r.Y2 > RectRegion.Y2 Then r.Y2 = RectRegion.Y2

        Dim cadPageSearchLoc As SdoPoint = Me.ToCadPageWorldLocation(searchPoint)
        r = Me.ToCadPageWorldRect(r)

        ' The point found is in drawing coordinates and is converted back below.
        b = _pageData.SearchSnapPoint(cadPageSearchLoc, r, CadPageData.SnapPointTypes.TipPoint, foundPoint)

        '찾은 공간좌표 다시 SdoPoint로 변환
        foundPoint = Me.ToSdoWorldLocation(foundPoint)
        Return b
    End Function

    ''' <summary>
    ''' Same steps as SearchPointTip, but asks CadPageData for intersection points instead of tip
    ''' points.
    ''' </summary>
    Public Overrides Function SearchPointIntersect(ByRef searchPoint As SdoPoint _
                                                 , ByRef foundPoint As SdoPoint) As Boolean
        Dim b As Boolean = False
        foundPoint = searchPoint
        If _pageData Is Nothing Then Return b
        If Not Me.Layer.CanPointSearch Then Return b

        '히트테스트 마진 정밀도
        Dim marginW As Double = Me.Page.ScreenDevice.GetWorldWidth(SdoConstants.HitTestTipPointMarginPixel)
        Dim marginH As Double = Me.Page.ScreenDevice.GetWorldHeight(SdoConstants.HitTestTipPointMarginPixel)
        Dim r As SdoRectRegion = New SdoRectRegion(searchPoint.X - marginW, searchPoint.Y - marginH _
                                                  , searchPoint.X + marginW, searchPoint.Y + marginH)
        '검색실행
        If r.X1 < RectRegion.X1 Then r.X1 = RectRegion.X1
        If r.Y1 < RectRegion.Y1 Then r.Y1 = RectRegion.Y1
        If r.X2 > RectRegion.X2 Then r.X2 = RectRegion.X2
        If r.Y2 > RectRegion.Y2 Then r.Y2 = RectRegion.Y2

        Dim cadPageSearchLoc As SdoPoint = Me.ToCadPageWorldLocation(searchPoint)
        r = Me.ToCadPageWorldRect(r)

        b = _pageData.SearchSnapPoint(cadPageSearchLoc, r, CadPageData.SnapPointTypes.IntersectPoint, foundPoint)

        '찾은 공간좌표 다시 SdoPoint로 변환
        foundPoint = Me.ToSdoWorldLocation(foundPoint)
        Return b
    End Function

    ''' <summary>
    ''' Shape world to drawing: plus view offset, minus first corner, plus minimum extent. With
    ''' offset (5,0), first corner (100,50) and extent minimum (10,20), the point (110,60) maps to
    ''' (25,30).
    ''' </summary>
    Protected Function ToCadPageWorldLocation(ByVal sdoWorldLocation As SdoPoint) As SdoPoint
        Dim p As SdoPoint = sdoWorldLocation
        p.Offset(_cadPageViewOffset)
        p.Subtract(RectRegion.ToPoint1)
        p.Offset(PageData.ExtMin)
        Return p
    End Function

    ''' <summary>
    ''' The same shift is applied to both corners, so the rectangle keeps its size.
    ''' </summary>
    Protected Function ToCadPageWorldRect(ByVal sdoWorldRect As SdoRectRegion) As SdoRectRegion
        Dim r As SdoRectRegion = sdoWorldRect
        r.Offset(_cadPageViewOffset)
        r.Subtract(RectRegion.ToPoint1)
        r.Offset(PageData.ExtMin)
        Return r
    End Function

    ''' <summary>
    ''' Exact inverse of ToCadPageWorldLocation: with the same values (25,30) returns to (110,60).
    ''' PageData must be set.
    ''' </summary>
    Protected Function ToSdoWorldLocation(ByVal cadPageWorldLocation As SdoPoint) As SdoPoint
        Dim p As SdoPoint = cadPageWorldLocation
        p.Subtract(_cadPageViewOffset)
        p.Offset(RectRegion.ToPoint1)
        p.Subtract(PageData.ExtMin)
        Return p
    End Function

    Protected Function ToSdoWorldRect(ByVal cadPageWorldRect As SdoRectRegion) As SdoRectRegion
        Dim r As SdoRectRegion = cadPageWorldRect
        r.Subtract(_cadPageViewOffset)
        r.Offset(RectRegion.ToPoint1)
        r.Subtract(PageData.ExtMin)
        Return r
    End Function

    ''' <summary>
    ''' Dwg Database를 기초로 GraphicsPage 및 GraphicsDevice 객체를 생성
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateGraphicsPage()

        ' Exits when there is no drawing or the page already targets the current shared DC. Since
        ' DisposeGraphicsPage resets _surfaceDc, a released page is rebuilt on the next call
        ' unless the shared DC is IntPtr.Zero as well.
        If _pageData Is Nothing OrElse CadPageServices.CommonSurfaceDc = _surfaceDc Then Exit Sub

        '이전 Page 정리
        DisposeGraphicsPage()

        '창조
        _surfaceDc = CadPageServices.CommonSurfaceDc
        ' With no shared DC no page is made and _surfaceDc stays IntPtr.Zero.
        If _surfaceDc <> IntPtr.Zero Then
            Dim colors() As Color = Teigha.GraphicsSystem.Device.LightPalette
            If _isDarkPalette Then colors = Teigha.GraphicsSystem.Device.DarkPalette
            ' Renders the database's model layout onto the shared DC, with no window handle.
            _graphicsPage = New GraphicsPage(_pageData.Database, _pageData.LayoutSelecter.ModelLayout.ObjectId, colors _
                                           , _backgroundColor, IntPtr.Zero, _surfaceDc)
            ' The layout helper is cast to ImpDevice here and in StandardDrawShape, and is sized
            ' to the shared surface once at creation.
            If _graphicsPage.LayoutHelper IsNot Nothing Then
                'initialize page
                CType(_graphicsPage.LayoutHelper, Teigha.GraphicsSystem.ImpDevice).OnSize(CadPageServices.CommonSurfaceSize)
            Else
                '창조가 실패하면 바로 Disposing
                DisposeGraphicsPage()
            End If
        End If
    End Sub

    ''' <summary>
    ''' GraphicsPage 및 GraphicsDevice Dispose
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisposeGraphicsPage()
        ' Resetting _surfaceDc with the page keeps the two in step: after CreateGraphicsPage a
        ' nonzero _surfaceDc means a page exists for that DC.
        If _graphicsPage IsNot Nothing Then
            _graphicsPage.Dispose()
            _graphicsPage = Nothing 'Disposing은 Dispose()에서 처리하므로 Nothing설정만 수행한다.
            _surfaceDc = IntPtr.Zero
        End If
    End Sub

    ''' <summary>
    ''' Narrows the shown part of the drawing to rect, given in shape world coordinates, without
    ''' editing the database: it moves the view offset and shrinks the shape. tl is the drawing
    ''' coordinate of rect's first corner and br the opposite one, both clamped to the drawing
    ''' extents.
    ''' </summary>
    Public Sub Trimming(ByVal rect As SdoRectRegion)
        If _pageData Is Nothing Then Exit Sub

        Dim cancelP As SdoPoint = rect.ToPoint1
        Dim offsetP As SdoPoint = RectRegion.ToPoint1
        Dim tl As SdoPoint = _pageData.ExtMin
        tl.Offset(cancelP)
        tl.Subtract(offsetP)
        tl.Offset(_cadPageViewOffset)
        Dim br As SdoPoint = tl
        br.Offset(rect.Width, rect.Height)

        '자르는 영역의 쪽수를 원본 영역의 쪽수 내부로 제약한다.
        Dim offset2 As SdoPoint = cancelP
        ' When tl is clamped, the new first corner moves by the same amount so the drawing stays
        ' in place. Example: extents (0,0)-(500,300), first corner (100,100), offset (0,0), rect
        ' from (90,150) of size 200x100: tl (-10,50) becomes (0,50), offset2 becomes (100,150) and
        ' br is (190,150), so the new offset is (0,50) and the size 190x100.
        If tl.X < _pageData.ExtMin.X Then
            offset2.X += _pageData.ExtMin.X - tl.X
            tl.X = _pageData.ExtMin.X
        End If
        If tl.Y < _pageData.ExtMin.Y Then
            offset2.Y += _pageData.ExtMin.Y - tl.Y
            tl.Y = _pageData.ExtMin.Y
        End If
        If br.X > _pageData.ExtMax.X Then
            br.X = _pageData.ExtMax.X
        End If
        If br.Y > _pageData.ExtMax.Y Then
            br.Y = _pageData.ExtMax.Y
        End If

        ' The offset is tl relative to the extent minimum, so it cannot be negative after
        ' clamping.
        _cadPageViewOffset.X = tl.X - _pageData.ExtMin.X
        _cadPageViewOffset.Y = tl.Y - _pageData.ExtMin.Y

        Width = br.X - tl.X
        Height = br.Y - tl.Y
        ' offset2 is the new first corner; adding the pin type's relative location turns it into
        ' the pin position before Refresh is called.
        offset2.Offset(GetPinTypeRelativeLocation(PinType))
        PinDirect = offset2
        Refresh()
    End Sub

    ''' <summary>
    ''' Trims by editing the database: entities in the current space whose bounds have neither
    ''' corner inside rect are erased, the extents are recomputed, and the shape is resized to the
    ''' new extents and centred on them.
    ''' </summary>
    Public Sub TrimmingOld(ByVal rect As SdoRectRegion)
        If _pageData Is Nothing Then Exit Sub

        Dim t As Transaction = _pageData.Database.TransactionManager.StartTransaction
        Dim bit As BlockTableRecord = _pageData.Database.CurrentSpaceId.GetObject(OpenMode.ForWrite)

        Dim cancelP As SdoPoint = RectRegion.ToPoint1
        Dim offsetP As SdoPoint = New SdoPoint(_pageData.Database.Extmin.X, _pageData.Database.Extmin.Y)
        ' rect is moved into drawing coordinates using the old extents: minus the shape's first
        ' corner, plus the old minimum extent; the view offset is not applied here.
        Dim cancelTrim As SdoRectRegion = rect
        cancelTrim.Subtract(cancelP.X, cancelP.Y)
        cancelTrim.Offset(offsetP.X, offsetP.Y)

        '내부 객체들 소거
        Dim cnt As Integer = 0
        For Each id As ObjectId In bit
            Dim obj As DBObject = id.GetObject(OpenMode.ForWrite)
            Dim ent As Entity = TryCast(obj, Entity)
            If ent IsNot Nothing Then
                ' Entities without bounds are kept. An entity is kept if either corner of its
                ' bounds lies inside, so one that only crosses rect with both corners outside is
                ' erased.
                If ent.Bounds IsNot Nothing Then
                    If Not cancelTrim.InPoint(CadPageData.ToSdoPoint(ent.Bounds.Value.MinPoint)) Then
                        If Not cancelTrim.InPoint(CadPageData.ToSdoPoint(ent.Bounds.Value.MaxPoint)) Then
                            ent.Erase()
                        End If
                    End If
                End If
            End If
            ' Each object opened for write is disposed on every pass, whether erased or not.
            obj.Dispose()
            cnt += 1
        Next
        ' Recalculates Extmin and Extmax from the remaining entities; the sizing below reads the
        ' new values.
        _pageData.Database.UpdateExt(True)

        '원본 CadPage 수정
        Dim offset2 As SdoPoint = cancelP
        offset2.Subtract(offsetP.X, offsetP.Y)

        Me.Width = _pageData.Database.Extmax.X - _pageData.Database.Extmin.X
        Me.Height = _pageData.Database.Extmax.Y - _pageData.Database.Extmin.Y
        ' The pin moves to the centre: new minimum extent plus offset2 plus half the size.
        Me.PinTypeDirect = SdoShapePinTypes.CenterMiddle
        Dim p As SdoPoint = New SdoPoint(_pageData.Database.Extmin.X, _pageData.Database.Extmin.Y)
        p.Offset(offset2)
        p.Offset(Me.Width / 2, Me.Height / 2)
        Me.PinDirect = p
        Refresh()

        bit.Dispose()
        '트랜잭션 완료
        t.Commit()
        t.Dispose()
    End Sub

    ''' <summary>
    ''' Rebuilds WorkDatas as the four corners of the unrotated box in the order LT, (RB.X, LT.Y),
    ''' RB, (LT.X, RB.Y), so items 0 and 2 are the opposite corners used by the rectangle draw. It
    ''' also flags a full invalidation for the next draw.
    ''' </summary>
    Protected Overrides Sub RefreshBefore()
        '변환전 사전 작업
        Dim workLT As SdoPoint = Me.GetLeftBottomPoint
        Dim workRB As SdoPoint = New SdoPoint(workLT.X + Me.Width, workLT.Y + Me.Height)
        workLT.Optimize(workRB)
        WorkDatas.Clear()
        WorkDatas.Add(workLT.X, workLT.Y)
        WorkDatas.Add(workRB.X, workLT.Y)
        WorkDatas.Add(workRB.X, workRB.Y)
        WorkDatas.Add(workLT.X, workRB.Y)
        _doInvalidate = True
    End Sub

    ''' <summary>
    ''' The source's CadPageData instance is shared rather than copied, together with its view
    ''' offset, before the base Import runs.
    ''' </summary>
    Public Overrides Sub Import(ByVal sourceItem As SdoShape)
        Dim cadPage As CadPageShape = TryCast(sourceItem, CadPageShape)
        If cadPage IsNot Nothing Then
            _pageData = cadPage._pageData
            _cadPageViewOffset = cadPage._cadPageViewOffset
        End If
        MyBase.Import(sourceItem)
    End Sub

    ''' <summary>
    ''' With isPageDataDeepClone the shared instance is replaced by an independent copy made by
    ''' saving the source to a temporary DWG file and loading it back. sourceItem must then be a
    ''' CadPageShape with page data.
    ''' </summary>
    Public Overloads Sub Import(ByVal sourceItem As SdoShape, ByVal isPageDataDeepClone As Boolean)
        Me.Import(sourceItem)
        If isPageDataDeepClone Then
            Dim cadPage As CadPageShape = sourceItem
            Dim tempFileName As String = Nothing
            ' The temporary file goes next to the source file, with random names tried until one
            ' is free; a drawing without a file path uses a system temporary file instead.
            If cadPage.PageData.FilePath IsNot Nothing Then
                Dim dir As String = IO.Path.GetDirectoryName(cadPage.PageData.FilePath)
                tempFileName = IO.Path.Combine(dir, IO.Path.GetRandomFileName)
                While IO.File.Exists(tempFileName)
                    tempFileName = IO.Path.Combine(dir, IO.Path.GetRandomFileName)
                End While
            Else
                tempFileName = IO.Path.GetTempFileName()
            End If
            Try
                cadPage.PageData.SaveFile(tempFileName, CadPageData.FileFormats.DWG, CadPageData.FileVersions.Latest, False)
                _pageData = New CadPageData()
                _pageData.LoadFile(tempFileName)
            Catch
                If _pageData IsNot cadPage._pageData Then _pageData.Dispose()
                _pageData = Nothing
                Throw
            Finally
                ' The temporary file is removed in every case, including the empty one
                ' GetTempFileName creates when saving then fails.
                If IO.File.Exists(tempFileName) Then IO.File.Delete(tempFileName)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Clipboard copies store the drawing as bytes so it can be rebuilt on its own; other
    ''' serialization stores the object itself. The view offset is always written as bytes.
    ''' </summary>
    Public Overrides Function Serialize(ByVal isClipboardCopy As Boolean) As SdoSerializeData
        Dim datas As SdoSerializeData = MyBase.Serialize(isClipboardCopy)
        If Me._pageData IsNot Nothing Then
            If isClipboardCopy Then
                datas.Add("CadPageData", Me._pageData.ToBytes)
            Else
                datas.AddObject("CadPageData", Me._pageData)
            End If
        End If
        datas.Add("CadPageViewOffset", Me._cadPageViewOffset.ToBytes)
        Return datas
    End Function

    Protected Overrides Sub Deserialize(ByVal datas As SdoSerializeData)
        MyBase.Deserialize(datas)
        ' Accepts either form written by Serialize: an object is used as is, and a byte array is
        ' turned into a new CadPageData.
        Dim temp As Object = datas("CadPageData")
        Dim cadPageDataFromObj As CadPageData = TryCast(temp, CadPageData)
        If cadPageDataFromObj IsNot Nothing Then
            Me._pageData = cadPageDataFromObj
        Else
            Dim cadPageDataFromBytes As Byte() = TryCast(temp, Byte())
            If cadPageDataFromBytes IsNot Nothing Then Me._pageData = CadPageData.FromBytes(cadPageDataFromBytes)
        End If

        Dim bytes As Byte() = TryCast(datas("CadPageViewOffset"), Byte())
        ' Without an offset entry the current offset is kept.
        If bytes IsNot Nothing Then Me._cadPageViewOffset.FromBytes(bytes, 0)
    End Sub

    ''' <summary>
    ''' Reads the drawing file named in the CadPageData element. args.StringToObjectDic caches
    ''' loaded drawings by file name, so shapes that were written with one instance get one shared
    ''' instance back.
    ''' </summary>
    Public Overrides Sub LoadXml(ByVal parent As Xml.XmlElement, ByVal args As SdoReadXmlIOArgs)
        MyBase.LoadXml(parent, args)

        '릴레이션 관련 속성 Load
        Me._pageData = Nothing
        Dim cadPageElem As Xml.XmlElement = XmlTools.GetChildElement(parent, "CadPageData")
        If cadPageElem IsNot Nothing Then
            Dim cadPageDataFileName As String = XmlTools.GetAttributeValueString(cadPageElem, "FileName")

            If args.StringToObjectDic.ContainsKey(cadPageDataFileName) Then
                Me._pageData = TryCast(args.StringToObjectDic(cadPageDataFileName), CadPageData)
            Else
                ' File names that resolve outside the data sub-folder give Nothing, and then no
                ' file is loaded.
                Dim cadPageDataFilePath As String = GetDataSubFolderFilePath(args.DataSubFolderPath, cadPageDataFileName)
                If cadPageDataFilePath IsNot Nothing Then
                    Me._pageData = New CadPageData()
                    Me._pageData.LoadFile(cadPageDataFilePath)
                    args.StringToObjectDic.Add(cadPageDataFileName, Me._pageData)
                End If
            End If
        End If
        _cadPageViewOffset.LoadXml(parent.Item("CadPageViewOffset"))
    End Sub

    ''' <summary>
    ''' 데이터 하위 폴더 안의 파일 경로를 반환한다. 폴더 밖을 가리키면 Nothing을 반환한다.
    ''' </summary>
    Private Shared Function GetDataSubFolderFilePath(ByVal folderPath As String, ByVal fileName As String) As String
        ' Both paths are made full, and the file must start with the folder plus one trailing
        ' separator, compared ignoring case. Example: folder data and name ..\x.dwg resolve to a
        ' file beside data, which lacks the prefix, so Nothing is returned; the separator also
        ' stops a folder data2 from matching. An empty folder path means the current directory.
        Dim combined As String = IO.Path.Combine(folderPath, fileName)
        Dim baseFull As String = IO.Path.GetFullPath(If(String.IsNullOrEmpty(folderPath), ".", folderPath))
        baseFull = baseFull.TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim fullPath As String = IO.Path.GetFullPath(combined)
        If Not fullPath.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Return fullPath
    End Function

    ''' <summary>
    ''' Writes each distinct CadPageData instance once: args.ObjectToStringDic maps an instance to
    ''' its file name, so the first shape holding it saves a DWG into the data sub-folder and later
    ''' shapes only write the name. New names are numbered from the dictionary's size, for example
    ''' CadPageData1.dwg and then CadPageData2.dwg.
    ''' </summary>
    Public Overrides Sub WriteXmlElement(ByVal writer As Xml.XmlWriter, ByVal args As SdoWriteXmlIOArgs)
        MyBase.WriteXmlElement(writer, args)

        If Me._pageData Is Nothing = False Then
            writer.WriteStartElement("CadPageData")
            Dim cadPageDataFileName As String = Nothing
            If args.ObjectToStringDic.ContainsKey(Me._pageData) Then
                cadPageDataFileName = args.ObjectToStringDic(Me._pageData)
            Else
                cadPageDataFileName = "CadPageData" + (args.ObjectToStringDic.Count + 1).ToString + ".dwg"
                args.ObjectToStringDic.Add(Me._pageData, cadPageDataFileName)

                Try
                    If IO.Directory.Exists(args.DataSubFolderPath) = False Then IO.Directory.CreateDirectory(args.DataSubFolderPath)
                Catch ex As Exception
                End Try

                Dim cadPageDataFilePath As String = IO.Path.Combine(args.DataSubFolderPath, cadPageDataFileName)
                Me._pageData.SaveFile(cadPageDataFilePath, CadPageData.FileFormats.DWG, CadPageData.FileVersions.Latest, False)
            End If
            XmlTools.WriteAttribute(writer, "FileName", cadPageDataFileName)
            writer.WriteEndElement()
        End If

        ' The offset is written even without page data, and LoadXml always reads it back.
        writer.WriteStartElement("CadPageViewOffset")
        _cadPageViewOffset.WriteXml(writer, args)
        writer.WriteEndElement()
    End Sub
End Class
