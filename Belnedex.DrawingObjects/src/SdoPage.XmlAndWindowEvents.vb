' Handles the page's window and data plumbing: the auto-scroll and focus-on-enter switches, event
' raisers, XML save and load of page settings with their layers and shapes, snapping tests,
' snap-mark drawing, and keeping the scroll bars in step with the view. Every pixel-to-world
' conversion and every view position goes through _backDevice, so zoom and scroll state live
' there. ClearWindowSurface copies the back surface onto _frontDevice and sets
' _isFrontDeviceActive, and the next Paint shows the front surface once before reverting to the
' back surface. While AdjustScrollBarPos sets a scroll bar, it puts a non-empty Tag on it, and the
' scroll handlers ignore any bar whose Tag is non-empty.
Option Strict On
Option Explicit On

Imports System
Imports System.Xml
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Belnedex.Text
Imports Belnedex.DrawingObjects.Win32
Imports Belnedex.DrawingObjects.Utilities

Partial Public NotInheritable Class SdoPage
  Implements IDisposable

#Region "プロパティ"

  ''' <summary>
  ''' Reading reports whether _autoScrollTimer is running. Writing is ignored unless
  ''' _root.AutoScroll is True, so assigning True can still leave the getter returning False.
  ''' </summary>
  Public Property AutoScroll As Boolean
    Get
      Return _autoScrollTimer.Enabled
    End Get
    Set(value As Boolean)
      If _root.AutoScroll Then
        _autoScrollTimer.Enabled = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Setting True selects the picture box at once. The stored flag is also checked by
  ''' SetWindowFocus each time the mouse enters the picture box.
  ''' </summary>
  Public Property WindowEnterFocus As Boolean
    Get
      Return _windowEnterFocus
    End Get
    Set(value As Boolean)
      _windowEnterFocus = value
      If _windowEnterFocus Then
        _windowPictureBox.Select()
      End If
    End Set
  End Property

#End Region

#Region "イベント:内部"

  ''' <summary>
  ''' Raised directly, and also as a follow-up by the operation-mode, action-mode,
  ''' shape-add-operated, shape-deleted and shape-moved raisers below. A handler here therefore sees
  ''' all of those changes; ShapeAdded is not among them.
  ''' </summary>
  Private Sub OnActivePageStatusChanged(e As EventArgs)
    RaiseEvent ActivePageStatusChanged(Me, e)
  End Sub

  Private Sub OnZoomChanged(e As EventArgs)
    RaiseEvent ZoomChanged(Me, e)
  End Sub

  Private Sub OnActiveLayerChanged(e As EventArgs)
    RaiseEvent ActiveLayerChanged(Me, e)
  End Sub

  Private Sub OnActiveRegionFindLayersChanged(e As EventArgs)
    RaiseEvent ActiveRegionFindLayersChanged(Me, e)
  End Sub

  ''' <summary>
  ''' The specific event is raised before the general status event, so its handlers run first.
  ''' </summary>
  Private Sub OnOperationModeChange(e As EventArgs)
    RaiseEvent OperationModeChange(Me, e)
    OnActivePageStatusChanged(EventArgs.Empty)
  End Sub

  Private Sub OnActionModeChanged(e As EventArgs)
    RaiseEvent ActionModeChanged(Me, e)
    OnActivePageStatusChanged(EventArgs.Empty)
  End Sub

  Private Sub OnWindowClientGotFocus(e As EventArgs)
    RaiseEvent WindowClientGotFocus(Me, e)
  End Sub

  Private Sub OnWindowClientLostFocus(e As EventArgs)
    RaiseEvent WindowClientLostFocus(Me, e)
  End Sub

  ''' <summary>
  ''' The same args object goes to every handler in turn, so the caller reads it back after this
  ''' returns to see what the handlers left in it.
  ''' </summary>
  Private Sub OnShapeAdding(e As SdoCancelShapesEventArgs)
    RaiseEvent ShapeAdding(Me, e)
  End Sub

  ''' <summary>
  ''' Unlike OnShapeDeleted, this does not follow up with ActivePageStatusChanged.
  ''' </summary>
  Public Sub OnShapeAdded(e As SdoShapesEventArgs)
    RaiseEvent ShapeAdded(Me, e)
  End Sub

  Private Sub OnShapeAddOperated(e As EventArgs)
    RaiseEvent ShapeAddOperated(Me, e)
    OnActivePageStatusChanged(EventArgs.Empty)
  End Sub

  Private Sub OnShapeDeleting(e As SdoCancelShapesEventArgs)
    RaiseEvent ShapeDeleting(Me, e)
  End Sub

  Public Sub OnShapeDeleted(e As SdoShapesEventArgs)
    RaiseEvent ShapeDeleted(Me, e)
    OnActivePageStatusChanged(EventArgs.Empty)
  End Sub

  Private Sub OnShapeMoving(e As SdoOffsetCancelShapesEventArgs)
    RaiseEvent ShapeMoving(Me, e)
  End Sub

  Private Sub OnShapeMoved(e As SdoShapesEventArgs)
    RaiseEvent ShapeMoved(Me, e)
    OnActivePageStatusChanged(EventArgs.Empty)
  End Sub

  Private Sub OnShapeEditHandleMovingDraw(e As SdoShapeEditHandleDrawEventArgs)
    RaiseEvent ShapeEditHandleMovingDraw(Me, e)
  End Sub

  Private Sub OnShapeEditHandleMoving(e As SdoCancelShapeEditHandleEventArgs)
    RaiseEvent ShapeEditHandleMoving(Me, e)
  End Sub

#End Region

#Region "データを書く:内部"

  ''' <summary>
  ''' Attributes must come first: an XmlWriter only accepts attributes while it is still on the
  ''' start element, before any child element is written. The caller must already have opened the
  ''' page's element.
  ''' </summary>
  Public Sub WriteXml(writer As XmlWriter, args As SdoWriteXmlIOArgs)
    WriteXmlAttribute(writer, args)
    WriteXmlElement(writer, args)
  End Sub

  ''' <summary>
  ''' Enum fields are written as integers, and LoadXml casts them back with CType, so the enum
  ''' values must stay stable for saved files to load.
  ''' </summary>
  Public Sub WriteXmlAttribute(writer As XmlWriter, args As SdoWriteXmlIOArgs)
    XmlTools.WriteAttribute(writer, "DataVersion", _xmlDataVersion.ToString())
    XmlTools.WriteAttribute(writer, "LineWidthDraw", _lineWidthDraw, True)
    XmlTools.WriteAttribute(writer, "LineWidthEdgeDraw", _lineWidthEdgeDraw)
    XmlTools.WriteAttribute(writer, "PaperKey", CInt(_paper.Key), True)
    XmlTools.WriteAttribute(writer, "PaperOrientation", CInt(_paperOrientation))
    XmlTools.WriteAttribute(writer, "PaperScale", _paperScale)
    XmlTools.WriteAttribute(writer, "PaperOriginalWidth", _paperOriginalSize.Width)
    XmlTools.WriteAttribute(writer, "PaperOriginalHeight", _paperOriginalSize.Height)
    XmlTools.WriteAttribute(writer, "PaperVisible", _paperVisible, True)
    XmlTools.WriteAttribute(writer, "GridVisible", _gridVisible, True)
    XmlTools.WriteAttribute(writer, "GridHorizonInterval", _gridHorizonInterval, True)
    XmlTools.WriteAttribute(writer, "GridVerticalInterval", _gridVerticalInterval, True)
    XmlTools.WriteAttribute(writer, "GridLineColor", _gridLineColor, True)
    XmlTools.WriteAttribute(writer, "GridLineStyle", CInt(_gridLineStyle), True)
    XmlTools.WriteAttribute(writer, "GridLineWidth", _gridLineWidth, True)
    XmlTools.WriteAttribute(writer, "GridStartingPointType", CInt(_gridStartingPointType), True)
  End Sub

  ''' <summary>
  ''' An empty layer or shape collection writes no element at all. LoadXml treats a missing element
  ''' as "clear and load nothing", so an empty page round-trips to an empty page.
  ''' </summary>
  Public Sub WriteXmlElement(writer As XmlWriter, args As SdoWriteXmlIOArgs)
    If _layers.Count <> 0 Then
      writer.WriteStartElement("Layers")
      _layers.WriteXml(writer, args)
      writer.WriteEndElement()
    End If
    If _shapes.Count <> 0 Then
      writer.WriteStartElement("Shapes")
      _shapes.WriteXml(writer, args)
      writer.WriteEndElement()
    End If
  End Sub

#End Region

#Region "データを読む:内部"

  ''' <summary>
  ''' Replaces the page's settings, layers and shapes with the element's contents. The paper and
  ''' line-width attributes are read with the typed getters, while the grid reads pass the field's
  ''' current value into GetAttributeValue as a third argument.
  ''' </summary>
  Public Sub LoadXml(parent As XmlElement, args As SdoReadXmlIOArgs)
    _lineWidthDraw = XmlTools.GetAttributeValueBoolean(parent, "LineWidthDraw")
    _lineWidthEdgeDraw = XmlTools.GetAttributeValueBoolean(parent, "LineWidthEdgeDraw")
    ' The stored integer is cast back to SdoPaperKeys and used as the key into SdoConstants.Papers
    ' to get the paper object.
    Dim paperKey As SdoPaperKeys = CType(XmlTools.GetAttributeValueInteger(parent, "PaperKey"), SdoPaperKeys)
    _paper = SdoConstants.Papers(paperKey)
    _paperOrientation = CType(XmlTools.GetAttributeValueInteger(parent, "PaperOrientation"), SdoPaperOrientations)
    _paperScale = XmlTools.GetAttributeValueDouble(parent, "PaperScale")
    Dim originalWidth As Integer = XmlTools.GetAttributeValueInteger(parent, "PaperOriginalWidth")
    Dim originalHeight As Integer = XmlTools.GetAttributeValueInteger(parent, "PaperOriginalHeight")
    _paperOriginalSize = New Size(originalWidth, originalHeight)
    _paperVisible = XmlTools.GetAttributeValueBoolean(parent, "PaperVisible")
    _gridVisible = XmlTools.GetAttributeValue(parent, "GridVisible", _gridVisible)
    _gridHorizonInterval = XmlTools.GetAttributeValue(parent, "GridHorizonInterval", _gridHorizonInterval)
    _gridVerticalInterval = XmlTools.GetAttributeValue(parent, "GridVerticalInterval", _gridVerticalInterval)
    _gridLineColor = XmlTools.GetAttributeValue(parent, "GridLineColor", _gridLineColor)
    _gridLineStyle = CType(XmlTools.GetAttributeValue(parent, "GridLineStyle", CInt(_gridLineStyle)), System.Drawing.Drawing2D.DashStyle)
    _gridLineWidth = XmlTools.GetAttributeValue(parent, "GridLineWidth", _gridLineWidth)
    _gridStartingPointType = CType(XmlTools.GetAttributeValue(parent, "GridStartingPointType", CInt(_gridStartingPointType)), GridStartingPointTypes)
    ' Layers are cleared even when the element has no Layers child. The active layer and
    ' find-layer keys are only reset inside the If, so without that child they keep their earlier
    ' values.
    _layers.Clear()
    If XmlTools.ContainsChildElement(parent, "Layers") Then
      _layers.LoadXml(parent("Layers"), args)
      ' -1 means "no active layer", the same marker _layers_Changed uses. After a load, the first
      ' loaded layer becomes active, or -1 remains if the list came back empty.
      _activeLayerKey = -1
      If _layers.Count > 0 Then
        _activeLayerKey = _layers.ItemAt(0).Key
      End If
      ' The old find-layer keys referred to the layers just replaced, so they are dropped.
      _activeRegionFindLayerKeys.Clear()
    End If
    ' Clearing first makes a load replace the shapes rather than append to them.
    _shapes.Clear()
    If XmlTools.ContainsChildElement(parent, "Shapes") Then
      _shapes.LoadXml(parent("Shapes"), args)
    End If
  End Sub

#End Region

#Region "デバッグ:内部"

  ''' <summary>
  ''' Both debug properties hand out the live internal objects, so anything done to them affects the
  ''' page itself.
  ''' </summary>
  Public ReadOnly Property DebugFrontGraphics As SdoDevice
    Get
      Return _frontDevice
    End Get
  End Property

  Public ReadOnly Property DebugMouseActionDrawArgs As SdoMouseActionDrawArgs
    Get
      Return _mouseActionDrawArgs
    End Get
  End Property

#End Region

#Region "点の編集処理"

  ''' <summary>
  ''' The pixel margin goes through _backDevice, so the box keeps the same on-screen size at any
  ''' zoom. Example: if GetWorldWidth and GetWorldHeight both return 2 for the margin, point (10,10)
  ''' gives the rectangle (8,8)-(12,12). point is ByRef but is only read.
  ''' </summary>
  Public Function CreateSearchRect(ByRef point As SdoPoint, pixelMargin As Integer) As SdoRectRegion
    Dim marginX As Double = _backDevice.GetWorldWidth(pixelMargin)
    Dim marginY As Double = _backDevice.GetWorldHeight(pixelMargin)
    Return New SdoRectRegion(point.X - marginX, point.Y - marginY, point.X + marginX, point.Y + marginY)
  End Function

  ''' <summary>
  ''' Snaps the end point onto a horizontal or vertical line through the start point. foundPoint
  ''' starts as a copy of the end point, so on False the caller's variable still holds the end
  ''' point. When the end is inside the margin box around the start, nothing is snapped. Otherwise a
  ''' horizontal snap is tried first, then a vertical one. Example with a 3-unit margin and start
  ''' (0,0): end (50,2) gives (50,0) and True; end (1,40) fails the horizontal test and gives
  ''' (0,40).
  ''' </summary>
  Private Function SearchPoleLine(ByRef searchStartPoint As SdoPoint, ByRef searchEndPoint As SdoPoint, ByRef foundPoint As SdoPoint) As Boolean
    Dim found As Boolean = False
    foundPoint = searchEndPoint
    If Not (Math.Abs(searchStartPoint.X - searchEndPoint.X) <= _backDevice.GetWorldWidth(SdoConstants.HitTestPoleMarginPixel) AndAlso Math.Abs(searchStartPoint.Y - searchEndPoint.Y) <= _backDevice.GetWorldHeight(SdoConstants.HitTestPoleMarginPixel)) Then
      Dim marginX As Double = Math.Abs(_backDevice.GetWorldWidth(SdoConstants.HitTestPoleMarginPixel))
      Dim marginY As Double = Math.Abs(_backDevice.GetWorldHeight(SdoConstants.HitTestPoleMarginPixel))
      ' direction only keeps the vertical test from running once the horizontal one has matched.
      Dim direction As Integer = 0
      If Not SdoPoint.IdenticalPointValue(searchStartPoint.X, searchEndPoint.X) AndAlso Math.Abs(searchStartPoint.Y - searchEndPoint.Y) < marginY Then
        foundPoint.Y = searchStartPoint.Y
        direction = 1
        found = True
      End If
      If direction = 0 AndAlso Not SdoPoint.IdenticalPointValue(searchStartPoint.Y, searchEndPoint.Y) AndAlso Math.Abs(searchStartPoint.X - searchEndPoint.X) < marginX Then
        foundPoint.X = searchStartPoint.X
        direction = 2
        found = True
      End If
    End If
    Return found
  End Function

  ''' <summary>
  ''' Unlike SearchPoleLine, this allows no margin on alignment: the two points must share an X or Y
  ''' exactly as IdenticalPointValue judges it. They also must not lie within the margin box of each
  ''' other. Example: (0,0)-(0,40) is True, but (0,0)-(1,40) is False.
  ''' </summary>
  Private Function IsPoleLine(ByRef searchStartPoint As SdoPoint, ByRef searchEndPoint As SdoPoint) As Boolean
    Dim result As Boolean
    If Math.Abs(searchStartPoint.X - searchEndPoint.X) <= _backDevice.GetWorldWidth(SdoConstants.HitTestPoleMarginPixel) AndAlso Math.Abs(searchStartPoint.Y - searchEndPoint.Y) <= _backDevice.GetWorldHeight(SdoConstants.HitTestPoleMarginPixel) Then
      result = False
    ElseIf Not SdoPoint.IdenticalPointValue(searchStartPoint.X, searchEndPoint.X) AndAlso Not SdoPoint.IdenticalPointValue(searchStartPoint.Y, searchEndPoint.Y) Then
      result = False
    Else
      result = True
    End If
    Return result
  End Function

  ''' <summary>
  ''' Snaps the sweep from searchStartPoint to searchEndPoint, measured around centerPt, to a
  ''' multiple of 45°. foundPoint starts as the end point and is replaced only on success. An end
  ''' point inside the margin box of the start never snaps.
  ''' </summary>
  Private Function SearchAngleSnapLine(centerPt As SdoPoint, ByRef searchStartPoint As SdoPoint, ByRef searchEndPoint As SdoPoint, ByRef foundPoint As SdoPoint) As Boolean
    foundPoint = searchEndPoint
    Dim found As Boolean
    If Math.Abs(searchStartPoint.X - searchEndPoint.X) <= _backDevice.GetWorldWidth(SdoConstants.HitTestPoleMarginPixel) AndAlso Math.Abs(searchStartPoint.Y - searchEndPoint.Y) <= _backDevice.GetWorldHeight(SdoConstants.HitTestPoleMarginPixel) Then
      found = False
    Else
      Dim startAngle As Double = SdoMath.RepairRadians(SdoTools.GetLineAngle(centerPt, searchStartPoint))
      Dim endAngle As Double = SdoMath.RepairRadians(SdoTools.GetLineAngle(centerPt, searchEndPoint))
      ' The angle from start to end is rounded to the nearest whole 45° step. For example, start
      ' at 0° and end at 100° gives 100/45 = 2.22, so the step count is 2 and the snap is at 90°.
      Dim stepCount As Integer = CInt(Math.Round(SdoMath.RepairRadians(endAngle - startAngle) / (Math.PI / 4)))
      Dim snapAngle As Double = (Math.PI / 4) * stepCount
      ' The snap candidate is built by turning the start point, not the end point, so its distance
      ' from centerPt is the start point's.
      Dim snapPoint As SdoPoint = searchStartPoint.ToRotation(centerPt, snapAngle)
      ' Both the end point and the candidate are turned by minus endAngle about centerPt. Only the
      ' Y difference after that common rotation is compared with the pixel margin, so the test
      ' ignores how far along the line they lie.
      Dim rotatedEnd As SdoPoint = searchEndPoint.ToRotation(centerPt, -endAngle)
      Dim rotatedSnap As SdoPoint = snapPoint.ToRotation(centerPt, -endAngle)
      Dim marginY As Double = Math.Abs(_backDevice.GetWorldHeight(SdoConstants.HitTestPoleMarginPixel))
      If Math.Abs(rotatedEnd.Y - rotatedSnap.Y) < marginY Then
        foundPoint = snapPoint
        found = True
      Else
        found = False
      End If
    End If
    Return found
  End Function

#End Region

#Region "WM_PAINTを持つメソッド:内部"

  ''' <summary>
  ''' Draws the marker for one snap result at the found point's device position, with a shape and
  ''' pen chosen by SnapType. Squares and circles start half a size up and left and are half*2+1
  ''' pixels wide. With a half size of 4 at device point (100,100), a square starts at (96,96) and
  ''' is 9 pixels wide.
  ''' </summary>
  Friend Sub DrawSnapMark(d As SdoMouseActionDrawArgs, searchFoundPointDatas As SdoSearchFoundPointDatas, poleContact As Boolean)
    Dim halfX As Integer = SdoConstants.DrawSnapMarkHarfPixel
    Dim halfY As Integer = SdoConstants.DrawSnapMarkHarfPixel
    Dim g As Graphics = d.Device.Graph
    Dim pt As Point = d.Device.GetDevicePoint(searchFoundPointDatas.FoundPoint)
    Dim snapType As SdoSnapTypes = searchFoundPointDatas.SnapType
    Select Case snapType
      Case SdoSnapTypes.交点, SdoSnapTypes.グリッド交点
        Dim pen As Pen = d.SnapIntersectPointPen
        g.DrawLine(pen, pt.X - halfX, pt.Y - halfY, pt.X + halfX, pt.Y + halfY)
        g.DrawLine(pen, pt.X - halfX, pt.Y + halfY, pt.X + halfX, pt.Y - halfY)
      Case SdoSnapTypes.端点
        Dim pen As Pen = d.SnapTipPointPen
        g.DrawRectangle(pen, pt.X - halfX, pt.Y - halfY, halfX * 2 + 1, halfY * 2 + 1)
      ' A triangle scaled by 1.2: with a half size of 4, CInt(4.8) = 5, so the apex sits at (x,
      ' y-5) and the base runs from x-5 to x+5 at y+5.
      Case SdoSnapTypes.中点
        Dim pen As Pen = d.SnapMiddlePointPen
        Dim triX As Integer = CInt(halfX * 1.2)
        Dim triY As Integer = CInt(halfY * 1.2)
        g.DrawLine(pen, pt.X, pt.Y - triY, pt.X - triX, pt.Y + triY)
        g.DrawLine(pen, pt.X - triX, pt.Y + triY, pt.X + triX, pt.Y + triY)
        g.DrawLine(pen, pt.X + triX, pt.Y + triY, pt.X, pt.Y - triY)
      Case SdoSnapTypes.中心点
        Dim pen As Pen = d.SnapMiddlePointPen
        g.DrawEllipse(pen, pt.X - halfX, pt.Y - halfY, halfX * 2 + 1, halfY * 2 + 1)
      Case SdoSnapTypes.線上点_直角
        Dim pen As Pen = d.SnapOnLinePointPen
        g.DrawRectangle(pen, pt.X - halfX, pt.Y - halfY, halfX * 2 + 1, halfY * 2 + 1)
        g.DrawLine(pen, pt.X - halfX, pt.Y - halfY, pt.X + halfX, pt.Y + halfY)
        g.DrawLine(pen, pt.X - halfX, pt.Y + halfY, pt.X + halfX, pt.Y - halfY)
      ' A cross plus lines along the bottom and top edges of the marker box. The top line is one
      ' pixel lower and one pixel longer than the bottom line.
      Case SdoSnapTypes.線上点, SdoSnapTypes.グリッド線上点
        Dim pen As Pen = d.SnapOnLinePointPen
        g.DrawLine(pen, pt.X - halfX, pt.Y - halfY, pt.X + halfX, pt.Y + halfY)
        g.DrawLine(pen, pt.X - halfX, pt.Y + halfY, pt.X + halfX, pt.Y - halfY)
        g.DrawLine(pen, pt.X - halfX, pt.Y + halfY, pt.X + halfX, pt.Y + halfY)
        g.DrawLine(pen, pt.X - halfX, pt.Y - halfY + 1, pt.X + halfX + 1, pt.Y - halfY + 1)
      ' When a shape is known, its topmost shape's device rectangle is outlined as well. The
      ' rectangle is moved out by the half size on the left and top and widened by half*2+1, so it
      ' extends half+1 beyond the original right and bottom edges.
      Case SdoSnapTypes.接続点
        If searchFoundPointDatas.Shape IsNot Nothing Then
          Dim topShape As SdoShape = searchFoundPointDatas.Shape.TopMost()
          Dim rect As Rectangle = d.Device.GetDeviceRectangle(topShape.RectRegion)
          rect.X = rect.X - halfX
          rect.Y = rect.Y - halfY
          rect.Width = rect.Width + (halfX * 2 + 1)
          rect.Height = rect.Height + (halfY * 2 + 1)
          g.DrawRectangle(d.SnapConnectPointShapePen, rect)
        End If
        Dim pen As Pen = d.SnapConnectPointPen
        g.DrawRectangle(pen, pt.X - halfX, pt.Y - halfY, halfX * 2 + 1, halfY * 2 + 1)
      Case SdoSnapTypes.指標点
        Dim pen As Pen = d.SnapRightAngleNearConnectPointPen
        g.DrawRectangle(pen, pt.X - halfX, pt.Y - halfY, halfX * 2 + 1, halfY * 2 + 1)
    End Select
    ' Every right-angle near point gets its own square. The cross at the found point is drawn here
    ' only when poleContact is False, because the poleContact block below draws the same cross.
    ' Either way it is drawn once.
    If searchFoundPointDatas.RightAngleNearConnectPoints IsNot Nothing AndAlso searchFoundPointDatas.RightAngleNearConnectPoints.Count <> 0 Then
      Dim nearPen As Pen = d.SnapRightAngleNearConnectPointPen
      For Each nearPoint As SdoPoint In searchFoundPointDatas.RightAngleNearConnectPoints
        Dim nearDevicePoint As Point = d.Device.GetDevicePoint(nearPoint)
        g.DrawRectangle(nearPen, nearDevicePoint.X - halfX, nearDevicePoint.Y - halfY, halfX * 2 + 1, halfY * 2 + 1)
      Next
      If Not poleContact Then
        nearPen = d.SnapPoleLineOnPointPen
        g.DrawLine(nearPen, pt.X - halfX, pt.Y - halfY, pt.X + halfX, pt.Y + halfY)
        g.DrawLine(nearPen, pt.X - halfX, pt.Y + halfY, pt.X + halfX, pt.Y - halfY)
      End If
    End If
    If poleContact Then
      Dim polePen As Pen = d.SnapPoleLineOnPointPen
      g.DrawLine(polePen, pt.X - halfX, pt.Y - halfY, pt.X + halfX, pt.Y + halfY)
      g.DrawLine(polePen, pt.X - halfX, pt.Y + halfY, pt.X + halfX, pt.Y - halfY)
    End If
  End Sub

  ''' <summary>
  ''' UpdateScreenDevice runs before the copy so both devices match the current window. The flag
  ''' then makes the next Paint show this front copy instead of the back surface.
  ''' </summary>
  Public Sub ClearWindowSurface()
    UpdateScreenDevice()
    _backDevice.CopySurface(_frontDevice.Graph, New Rectangle(0, 0, _frontDevice.Bitmap.Width, _frontDevice.Bitmap.Height))
    _isFrontDeviceActive = True
  End Sub

  ''' <summary>
  ''' Invalidate followed by Update makes WinForms paint at once rather than at the next idle
  ''' moment. A missing or hidden picture box is skipped.
  ''' </summary>
  Public Sub RefreshWindowSurface()
    If _windowPictureBox IsNot Nothing AndAlso _windowPictureBox.Visible Then
      _windowPictureBox.Invalidate()
      _windowPictureBox.Update()
    End If
  End Sub

  ''' <summary>
  ''' The scroll range comes from the paper's device size plus _paperMarginPixel on each side, with
  ''' the paper lying in negative pixel Y. Example: a paper of 800x600 with a margin of (50,50)
  ''' gives min (-50,-650) and max (850,50). The range is then widened to take in the current view,
  ''' so a view already past the paper still has a valid position.
  ''' </summary>
  Public Sub AdjustScrollBarPos()
    Dim paperSize As Size = Me.PaperDeviceSize(_backDevice)
    Dim offsetX As Integer = 0
    Dim offsetY As Integer = 0
    Dim minPoint As Point = New Point(0 - _paperMarginPixel.X - offsetX, 0 - paperSize.Height - _paperMarginPixel.Y + offsetY)
    Dim maxPoint As Point = New Point(paperSize.Width + _paperMarginPixel.X - offsetX, _paperMarginPixel.Y + offsetY)
    Dim viewTopLeft As Point = New Point(_backDevice.ViewPixelLeft, _backDevice.ViewPixelTop)
    Dim viewBottomRight As Point = New Point(_backDevice.ViewPixelLeft + _backDevice.ViewDeviceWidth, _backDevice.ViewPixelTop + _backDevice.ViewDeviceHeight)
    If viewTopLeft.X < minPoint.X Then
      minPoint.X = viewTopLeft.X
    End If
    If viewTopLeft.Y < minPoint.Y Then
      minPoint.Y = viewTopLeft.Y
    End If
    If viewBottomRight.X > maxPoint.X Then
      maxPoint.X = viewBottomRight.X
    End If
    If viewBottomRight.Y > maxPoint.Y Then
      maxPoint.Y = viewBottomRight.Y
    End If

    ' SmallChange is a fixed 16 pixels and LargeChange is the view width. A WinForms scroll bar
    ' can only be moved by the user up to Maximum - LargeChange + 1. Because Maximum is at least
    ' the view's right edge, the current left position stays reachable.
    Dim hMaximum As Integer = 0
    Dim hMinimum As Integer = 0
    Dim hValue As Integer = 0
    Dim hSmallChange As Integer = 16
    Dim hLargeChange As Integer = 0
    hMinimum = minPoint.X
    hMaximum = maxPoint.X
    hValue = _backDevice.ViewPixelLeft
    hLargeChange = _backDevice.ViewDeviceWidth
    If hValue < hMinimum Then
      hValue = hMinimum
    End If
    If hValue > hMaximum Then
      hValue = hMaximum
    End If

    Dim vMaximum As Integer = 0
    Dim vMinimum As Integer = 0
    Dim vValue As Integer = 0
    Dim vSmallChange As Integer = 16
    Dim vLargeChange As Integer = 0
    vMinimum = minPoint.Y
    vMaximum = maxPoint.Y
    vValue = _backDevice.ViewPixelTop
    vLargeChange = _backDevice.ViewDeviceHeight
    If vValue < vMinimum Then
      vValue = vMinimum
    End If
    If vValue > vMaximum Then
      vValue = vMaximum
    End If

    If _windowHScrollBar IsNot Nothing Then
      With _windowHScrollBar
        ' The non-empty Tag makes the ValueChanged and Scroll handlers ignore the changes below.
        ' Without it, setting Value would scroll and redraw the page from inside this method.
        .Tag = "1"
        .Minimum = hMinimum
        .Maximum = hMaximum
        .Value = hValue
        .SmallChange = hSmallChange
        .LargeChange = hLargeChange
        .Tag = ""
      End With
    End If
    If _windowVScrollBar IsNot Nothing Then
      With _windowVScrollBar
        .Tag = "1"
        .Minimum = vMinimum
        .Maximum = vMaximum
        .Value = vValue
        .SmallChange = vSmallChange
        .LargeChange = vLargeChange
        .Tag = ""
      End With
    End If

    ' Raised for both directions even when the page has no scroll bars of its own, so a host that
    ' draws its own bars still gets the numbers. Vertical is raised first.
    Dim verticalArgs As New SdoScrollBarSettingChangedEventArgs(SdoScrollBarSettingChangedEventArgs.Orientations.Vertical, vMinimum, vMaximum, vValue, vSmallChange, vLargeChange)
    RaiseEvent ScrollBarSettingChanged(Me, verticalArgs)
    Dim horizontalArgs As New SdoScrollBarSettingChangedEventArgs(SdoScrollBarSettingChangedEventArgs.Orientations.Horizontal, hMinimum, hMaximum, hValue, hSmallChange, hLargeChange)
    RaiseEvent ScrollBarSettingChanged(Me, horizontalArgs)
  End Sub

  ''' <summary>
  ''' The bar value is in device pixels. It is converted to world units through _backDevice before
  ''' the view is moved and redrawn.
  ''' </summary>
  Public Sub SetWindowHScrollBarScroll(newValue As Integer)
    ScreenViewWorldLeft = _backDevice.GetWorldWidth(newValue)
    Draw()
  End Sub

  ''' <summary>
  ''' Negated, unlike the horizontal case, so a larger bar value gives a smaller world top.
  ''' </summary>
  Public Sub SetWindowVScrollBarScroll(newValue As Integer)
    ScreenViewWorldTop = -_backDevice.GetWorldHeight(newValue)
    Draw()
  End Sub

#End Region

#Region "イベントを処理するメソッド:内部"

  ''' <summary>
  ''' A client area with zero width or height is skipped. Otherwise the steps run in order: the
  ''' window is resized, the view scale is rebuilt for the current zoom, and the scroll bars are
  ''' recalculated from the new view. Only then is the page drawn and Resize raised.
  ''' </summary>
  Private Sub _ownerContainer_Resize(sender As Object, e As EventArgs)
    If _windowPanel IsNot Nothing Then
      If _ownerContainer.ClientRectangle.Size.Width <> 0 AndAlso _ownerContainer.ClientRectangle.Size.Height <> 0 Then
        ResizeWindow(_ownerContainer.ClientRectangle.Location, _ownerContainer.ClientRectangle.Size, False)
        RefreshViewScale(_zoom)
        AdjustScrollBarPos()
        Draw()
        OnResize(EventArgs.Empty)
      End If
    End If
  End Sub

  Public Sub _windowPictureBox_GotFocus(sender As Object, e As EventArgs) Handles _windowPictureBox.GotFocus
    WindowPictureBoxFocus = True
    OnWindowClientGotFocus(e)
  End Sub

  ''' <summary>
  ''' Mouse tracking is cleared on focus loss, so a drag that loses focus does not resume on the
  ''' next mouse event.
  ''' </summary>
  Public Sub _windowPictureBox_LostFocus(sender As Object, e As EventArgs) Handles _windowPictureBox.LostFocus
    WindowPictureBoxFocus = False
    ReleaseMouseDown()
    OnWindowClientLostFocus(e)
  End Sub

  ''' <summary>
  ''' Resets every mouse-down and selection-drag field, so the next press starts from a clean state.
  ''' </summary>
  Private Sub ReleaseMouseDown()
    _mouseDownEventArgs = Nothing
    _mouseMoveEventArgs = Nothing
    _mouseDoubleClicked = False
    _actionMouseDownButton = MouseButtons.None
    _actionSelectionMouseDownd = False
    _actionSelectionMouseMoving = False
    _actionSelectionMouseMoved = False
  End Sub

  ''' <summary>
  ''' Acts only when focus-on-enter is on and the picture box is not already marked as focused.
  ''' Focus() is tried if Select() did not take.
  ''' </summary>
  Private Sub SetWindowFocus()
    If _windowEnterFocus AndAlso Not WindowPictureBoxFocus Then
      _windowPictureBox.Select()
      If Not _windowPictureBox.Focused Then
        _windowPictureBox.Focus()
      End If
    End If
  End Sub

  Public Sub _windowPictureBox_MouseEnter(sender As Object, e As EventArgs) Handles _windowPictureBox.MouseEnter
    SetWindowFocus()
    OnMouseEnter(e)
  End Sub

  Public Sub _windowPictureBox_MouseLeave(sender As Object, e As EventArgs) Handles _windowPictureBox.MouseLeave
    OnMouseLeave(e)
  End Sub

  ''' <summary>
  ''' The front surface is shown for exactly one paint after ClearWindowSurface, then the flag is
  ''' cleared. Later paints copy the back surface. Only the clip rectangle is copied either way.
  ''' </summary>
  Public Sub _windowPictureBox_Paint(sender As Object, e As PaintEventArgs) Handles _windowPictureBox.Paint
    UpdateScreenDevice()
    If _isFrontDeviceActive Then
      _frontDevice.CopySurface(e.Graphics, e.ClipRectangle)
      _isFrontDeviceActive = False
      Return
    End If
    _backDevice.CopySurface(e.Graphics, e.ClipRectangle)
  End Sub

  ''' <summary>
  ''' Gives focus straight back to the picture box, so keyboard input stays with the drawing and not
  ''' the bar.
  ''' </summary>
  Private Sub _windowHScrollBar_GotFocus(sender As Object, e As EventArgs) Handles _windowHScrollBar.GotFocus
    _windowPictureBox.Select()
  End Sub

  ''' <summary>
  ''' Skipped while AdjustScrollBarPos has set the Tag, and when the bar has no range.
  ''' </summary>
  Private Sub _windowHScrollBar_ValueChanged(sender As Object, e As EventArgs) Handles _windowHScrollBar.ValueChanged
    Dim bar As HScrollBar = DirectCast(sender, HScrollBar)
    If Len(bar.Tag) = 0 AndAlso bar.Maximum <> bar.Minimum Then
      SetWindowHScrollBarScroll(bar.Value)
    End If
  End Sub

  ''' <summary>
  ''' Also skipped when the new value equals the current one, so a Scroll that does not move the bar
  ''' does not redraw.
  ''' </summary>
  Private Sub _windowHScrollBar_Scroll(sender As Object, e As ScrollEventArgs) Handles _windowHScrollBar.Scroll
    Dim bar As HScrollBar = DirectCast(sender, HScrollBar)
    If Len(bar.Tag) = 0 AndAlso bar.Maximum <> bar.Minimum AndAlso bar.Value <> e.NewValue Then
      SetWindowHScrollBarScroll(e.NewValue)
    End If
  End Sub

  Private Sub _windowVScrollBar_GotFocus(sender As Object, e As EventArgs) Handles _windowVScrollBar.GotFocus
    _windowPictureBox.Select()
  End Sub

  Private Sub _windowVScrollBar_ValueChanged(sender As Object, e As EventArgs) Handles _windowVScrollBar.ValueChanged
    Dim bar As VScrollBar = DirectCast(sender, VScrollBar)
    If Len(bar.Tag) = 0 AndAlso bar.Maximum <> bar.Minimum Then
      SetWindowVScrollBarScroll(bar.Value)
    End If
  End Sub

  Private Sub _windowVScrollBar_Scroll(sender As Object, e As ScrollEventArgs) Handles _windowVScrollBar.Scroll
    Dim bar As VScrollBar = DirectCast(sender, VScrollBar)
    If Len(bar.Tag) = 0 AndAlso bar.Maximum <> bar.Minimum AndAlso bar.Value <> e.NewValue Then
      SetWindowVScrollBarScroll(e.NewValue)
    End If
  End Sub

  ''' <summary>
  ''' Scrolls while the page has focus and the mouse is outside the picture box. Each tick moves by
  ''' SmallChange and stops so that Value + LargeChange stays at or below Maximum, or at Minimum.
  ''' Example: Value 100, SmallChange 16, LargeChange 400 and Maximum 510 give 116, which is cut
  ''' back to 110. Setting .Value fires ValueChanged with an empty Tag, which scrolls the view.
  ''' </summary>
  Private Sub _autoScrollTimer_Tick(eventSender As Object, eventArgs As EventArgs) Handles _autoScrollTimer.Tick
    If AutoScroll AndAlso WindowPictureBoxFocus Then
      Dim mousePoint As Point = _windowPictureBox.PointToClient(Control.MousePosition)
      With _windowHScrollBar
        If .Visible Then
          Dim newValue As Integer = .Value
          If mousePoint.X > _windowPictureBox.ClientSize.Width Then
            If newValue + .LargeChange < .Maximum Then
              newValue = newValue + .SmallChange
              If newValue + .LargeChange > .Maximum Then
                newValue = .Maximum - .LargeChange
              End If
            End If
          ElseIf mousePoint.X <= 0 AndAlso newValue > .Minimum Then
            newValue = newValue - .SmallChange
            If newValue < .Minimum Then
              newValue = .Minimum
            End If
          End If
          If newValue <> .Value Then
            .Value = newValue
          End If
        End If
      End With
      With _windowVScrollBar
        If .Visible Then
          Dim newValue As Integer = .Value
          If mousePoint.Y > _windowPictureBox.ClientSize.Height Then
            If newValue + .LargeChange < .Maximum Then
              newValue = newValue + .SmallChange
              If newValue + .LargeChange > .Maximum Then
                newValue = .Maximum - .LargeChange
              End If
            End If
          ElseIf mousePoint.Y <= 0 AndAlso newValue > .Minimum Then
            newValue = newValue - .SmallChange
            If newValue < .Minimum Then
              newValue = .Minimum
            End If
          End If
          If newValue <> .Value Then
            .Value = newValue
          End If
        End If
      End With
    End If
  End Sub

  ''' <summary>
  ''' Keeps the active layer and find-layer keys pointing only at layers that still exist. A
  ''' vanished active layer falls back to -1 with one ActiveLayerChanged.
  ''' </summary>
  Private Sub _layers_Changed(sender As Object, e As EventArgs) Handles _layers.Changed
    If Not _layers.Contains(_activeLayerKey) AndAlso _activeLayerKey <> -1 Then
      _activeLayerKey = -1
      OnActiveLayerChanged(New EventArgs())
    End If
    Dim removed As Boolean = False
    ' Walking backwards keeps RemoveAt from shifting entries that have not been checked yet.
    ' ActiveRegionFindLayersChanged is raised once at most, however many keys go.
    For i As Integer = _activeRegionFindLayerKeys.Count - 1 To 0 Step -1
      If Not _layers.Contains(_activeRegionFindLayerKeys(i)) Then
        _activeRegionFindLayerKeys.RemoveAt(i)
        removed = True
      End If
    Next
    If removed Then
      OnActiveRegionFindLayersChanged(New EventArgs())
    End If
  End Sub

#End Region

End Class
