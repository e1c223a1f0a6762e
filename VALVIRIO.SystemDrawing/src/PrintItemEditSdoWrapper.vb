' Hosts an editing page laid out as a square grid of 200-unit blocks and keeps shapes aligned to
' that grid while they are dragged. When the base class builds the page background, BlockCount
' sets both the paper size and the grid lines drawn on the reserved frame layer. Mouse and shape
' events from the active page are handled here. Shapes being moved snap to block centres or to a
' 10-unit grid, and added or moved shapes are mapped to their enclosing block through
' GetBlockRect. Selection, zoom and right-click menu requests are re-raised as this class's own
' events.
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Friend Class PrintItemEditSdoWrapper
    Inherits SdoWrapperBase

    ''' <summary>
    ''' Raised with the first shape of the current selection only.
    ''' </summary>
    Public Event ShapeSelected(ByVal shape As Belnedex.DrawingObjects.SdoShape)
    Public Event ShowPopupMenu(ByVal point As Point)
    ''' <summary>
    ''' Carries the Left/Top corner of the block that encloses newly added shapes.
    ''' </summary>
    Public Event SystemPasted(ByVal point As Belnedex.DrawingObjects.SdoPoint)
    Public Event SystemRemoved()
    Public Event ZoomChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Number of 200-unit blocks per side. The default of 10 gives a 2000 by 2000 page.
    ''' </summary>
    Private _blockCount As Integer = 10

    Public Sub New(ByVal root As Root)
        MyBase.New(root)

    End Sub

    ''' <summary>
    ''' The same count is used for width and height, so the page is always square. The value is read
    ''' only when the background is initialised, so changing it afterwards does not resize an
    ''' existing page.
    ''' </summary>
    Public Property BlockCount() As Integer
        Get
            Return _blockCount
        End Get
        Set(ByVal value As Integer)
            _blockCount = value
        End Set
    End Property

    ''' <summary>
    ''' Clears any earlier grid on the FrameData layer before drawing, so calling this again does
    ''' not stack duplicate lines. Each line gets a fresh key counting up from Integer.MinValue.
    ''' </summary>
    Protected Overrides Sub InitializeSdoPageBackGround(ByVal page As Belnedex.DrawingObjects.SdoPage)

        Dim blockCount_w As Integer = BlockCount
        Dim blockCount_h As Integer = BlockCount
        ' Each block is 200 units wide. For example, BlockCount 10 gives w = h = 2000.
        Dim w As Double = 200 * blockCount_w
        Dim h As Double = 200 * blockCount_h
        page.PaperOriginalSize = New Size(CInt(w), CInt(h))

        page.ScreenDrawArgs.FunctionPointsDraw = False
        _activeSystem.Drawing.RemoveShapesByLayerKey(page, ReservedLayerKeys.FrameData)
        Dim key As Integer = Integer.MinValue
        ' With lineType 0 only, the spacing is 200 and every line uses GridColor.
        For lineType As Integer = 0 To 0
            Dim g_interver As Integer
            If lineType = 0 Then
                g_interver = 200
            Else
                g_interver = 10
            End If
            ' num 0 draws vertical lines at x = i across the full height, and num 1 draws
            ' horizontal lines at y = i. With w = 2000, i runs 0, 200, ..., 2000, giving 11 lines
            ' per direction and 22 in all, including both borders.
            For num As Integer = 0 To 1
                Dim htmp As Double = If(num = 0, w, h)
                For i As Double = 0 To htmp Step g_interver
                    If (lineType = 0) Or ((lineType = 1) And (i Mod 200 > 0)) Then
                        Dim line As Belnedex.DrawingObjects.SdoLineShape = CType(page.Shapes.Add(Belnedex.DrawingObjects.SdoShapeTypes.線分, key, -1), Belnedex.DrawingObjects.SdoLineShape)
                        line.LayerKey = ReservedLayerKeys.FrameData
                        line.Closed = False
                        line.LineColor = If(lineType = 0, SpgDrawingConfig.GridColor, SpgDrawingConfig.GridLightColor)
                        line.Vertexes.Clear()
                        If num = 0 Then
                            line.Vertexes.Add(New Belnedex.DrawingObjects.SdoPoint(i, 0))
                            line.Vertexes.Add(New Belnedex.DrawingObjects.SdoPoint(i, h))
                        Else
                            line.Vertexes.Add(New Belnedex.DrawingObjects.SdoPoint(0, i))
                            line.Vertexes.Add(New Belnedex.DrawingObjects.SdoPoint(w, i))
                        End If
                        ' Locked so that grid lines cannot be dragged along with user shapes.
                        line.MoveLocked = True
                        line.ZOrder(1)
                        line.Refresh()
                        line = Nothing
                        key += 1
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds a detached page on the shared _sdo with undo recording turned off and function points
    ''' hidden on every layer the new page starts with. The caller is responsible for placing it.
    ''' </summary>
    Public Overloads Function AddSdoPage(ByVal container As Control) As Belnedex.DrawingObjects.SdoPage
        Dim sdoPage As Belnedex.DrawingObjects.SdoPage = Nothing

        sdoPage = New Belnedex.DrawingObjects.SdoPage(_sdo)
        sdoPage.Tag = Nothing
        sdoPage.OwnerContainer = container
        sdoPage.UndoBuffers.Enabled = False
        For Each layer As Belnedex.DrawingObjects.SdoLayer In sdoPage.Layers
            layer.FunctionPointsVisible = False
        Next

        Return sdoPage
    End Function

    Private Sub _sdoActivePage_MouseDown(ByVal sender As Object, ByVal e As Belnedex.DrawingObjects.SdoMouseEventArgs) Handles _sdoActivePage.MouseDown
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Right
                If Me._sdoActivePage.OperationMode = Belnedex.DrawingObjects.SdoOperationModes.Shape And Me._sdoActivePage.ActionMode = Belnedex.DrawingObjects.SdoActionModes.選択 Then
                    ' The popup is suppressed while the left button is also held, so a right click
                    ' during a left drag does not open the menu.
                    If (Control.MouseButtons And System.Windows.Forms.MouseButtons.Left) = 0 Then
                        RaiseEvent ShowPopupMenu(e.Location)
                    End If
                End If
            Case Else

        End Select
    End Sub

    Private Sub _sdoActivePage_ShapeAdded(ByVal sender As Object, ByVal e As Belnedex.DrawingObjects.SdoShapesEventArgs) Handles _sdoActivePage.ShapeAdded
        ' Returns the page to selection mode after an add, so the next click selects rather than
        ' adds again.
        Me._sdoActivePage.ActionMode = Belnedex.DrawingObjects.SdoActionModes.選択

        Dim rectRegion As Belnedex.DrawingObjects.SdoRectRegion = New Belnedex.DrawingObjects.SdoRectRegion
        ' Item(0) requires at least one shape in the list. Its bounds seed the union that the loop
        ' widens to cover every added shape.
        rectRegion = e.ShapeList.Item(0).RectRegion

        Dim shp As Belnedex.DrawingObjects.SdoShape
        For i As Integer = 1 To e.ShapeList.Count - 1
            shp = e.ShapeList.Item(i)
            If shp.RectRegion.X1 < rectRegion.X1 Then
                rectRegion.X1 = shp.RectRegion.X1
            End If
            If shp.RectRegion.Y1 < rectRegion.Y1 Then
                rectRegion.Y1 = shp.RectRegion.Y1
            End If
            If shp.RectRegion.X2 > rectRegion.X2 Then
                rectRegion.X2 = shp.RectRegion.X2
            End If
            If shp.RectRegion.Y2 > rectRegion.Y2 Then
                rectRegion.Y2 = shp.RectRegion.Y2
            End If
            shp = Nothing
        Next
        ' The block is looked up from the union's X1/Y2 corner, and its Left/Top is what listeners
        ' receive.
        Dim frameRect As GlobalModule.SdoRectangle = GetBlockRect(New Belnedex.DrawingObjects.SdoPoint(rectRegion.X1, rectRegion.Y2))
        RaiseEvent SystemPasted(New Belnedex.DrawingObjects.SdoPoint(frameRect.Left, frameRect.Top))
    End Sub
    Private Sub _sdoActivePage_ShapeMoved(ByVal sender As Object, ByVal e As Belnedex.DrawingObjects.SdoShapesEventArgs) Handles _sdoActivePage.ShapeMoved
        Dim rectRegion As Belnedex.DrawingObjects.SdoRectRegion = New Belnedex.DrawingObjects.SdoRectRegion
        ' Builds the same bounding union over all moved shapes as the ShapeAdded handler does.
        rectRegion = e.ShapeList.Item(0).RectRegion
        For i As Integer = 1 To e.ShapeList.Count - 1
            Dim shp As Belnedex.DrawingObjects.SdoShape = e.ShapeList.Item(i)
            If shp.RectRegion.X1 < rectRegion.X1 Then
                rectRegion.X1 = shp.RectRegion.X1
            End If
            If shp.RectRegion.Y1 < rectRegion.Y1 Then
                rectRegion.Y1 = shp.RectRegion.Y1
            End If
            If shp.RectRegion.X2 > rectRegion.X2 Then
                rectRegion.X2 = shp.RectRegion.X2
            End If
            If shp.RectRegion.Y2 > rectRegion.Y2 Then
                rectRegion.Y2 = shp.RectRegion.Y2
            End If
            shp = Nothing
        Next
        ' The probe corner is pulled 10 units inside the union on both axes, so it lies within the
        ' shapes' bounds rather than on their edge.
        Dim frameRect As GlobalModule.SdoRectangle = GetBlockRect(New Belnedex.DrawingObjects.SdoPoint(rectRegion.X1 + 10, rectRegion.Y2 - 10))
        Dim shape As Belnedex.DrawingObjects.SdoShape
        shape = e.ShapeList.Item(0)
        If TypeOf shape.Tag Is PrintItemDetail Then
            Dim detail As PrintItemDetail = CType(shape.Tag, PrintItemDetail)
            ' Y is stored measured from the paper height. For example, with a paper height of 2000
            ' and a block Top of 400, Point.Y becomes 1600. Only the first shape's tag is updated.
            detail.Point = New Belnedex.DrawingObjects.SdoPoint(frameRect.Left, _sdoActivePage.PaperSize.Height - frameRect.Top)
            shape.Tag = detail
        End If
    End Sub
    ''' <summary>
    ''' Runs during a drag and rewrites shape pins in place. The first pass looks for an anchor
    ''' image, and the second either shifts every shape by the anchor's offset or snaps each shape
    ''' on its own.
    ''' </summary>
    Private Sub _sdoActivePage_ShapeMoving(ByVal sender As Object, ByVal e As Belnedex.DrawingObjects.SdoCancelShapesEventArgs) Handles _sdoActivePage.ShapeMoving
        Dim isInFrame As Boolean = False
        Dim referPoint As New Belnedex.DrawingObjects.SdoPoint
        For Each shape As Belnedex.DrawingObjects.SdoShape In e.ShapeList
            Select Case shape.ShapeType
                Case Belnedex.DrawingObjects.SdoShapeTypes.グループ
                    If shape.ChildShapeKeys.Count > 0 Then
                        For i As Integer = 0 To shape.ChildShapeKeys.Count - 1
                            Dim childShape As Belnedex.DrawingObjects.SdoShape = _sdoActivePage.Shapes(shape.ChildShapeKeys(i))
                            If childShape.ShapeType = Belnedex.DrawingObjects.SdoShapeTypes.イメージ Then
                                Select Case GetObjectType(childShape.Tag)
                                    Case ObjectTypeKeys.Symbol, ObjectTypeKeys.Arrow, ObjectTypeKeys.OriginSheet
                                        ' The offset is the distance from the pin to its block
                                        ' centre. For example, pin X 537.4 gives CLng 537, then
                                        ' 537 \ 200 = 2, so the centre is 500 and the offset is
                                        ' 37.4.
                                        referPoint = New Belnedex.DrawingObjects.SdoPoint(childShape.Pin.X - ((CLng(childShape.Pin.X) \ 200) * 200 + 100), childShape.Pin.Y - ((CLng(childShape.Pin.Y) \ 200) * 200 + 100))
                                        isInFrame = True
                                End Select
                                ' This only leaves the child-key loop. The outer scan goes on, and
                                ' a later anchor can replace referPoint.
                                If isInFrame = True Then Exit For
                            End If
                        Next
                    End If
                Case Belnedex.DrawingObjects.SdoShapeTypes.イメージ
                    If TypeOf shape.Tag Is ShapeTagItem Then
                    Else
                        Select Case GetObjectType(shape.Tag)
                            Case ObjectTypeKeys.Symbol, ObjectTypeKeys.Arrow, ObjectTypeKeys.OriginSheet
                                referPoint = New Belnedex.DrawingObjects.SdoPoint(shape.Pin.X - ((CLng(shape.Pin.X) \ 200) * 200 + 100), shape.Pin.Y - ((CLng(shape.Pin.Y) \ 200) * 200 + 100))
                                isInFrame = True
                        End Select
                    End If
                    ' An anchor found directly on an image ends the whole scan.
                    If isInFrame = True Then Exit For
            End Select
        Next
        For Each shape As Belnedex.DrawingObjects.SdoShape In e.ShapeList
            If isInFrame Then
                ' Every dragged shape moves by the same offset, so the anchor lands on its block
                ' centre and the other shapes keep their relative positions.
                shape.Pin = New Belnedex.DrawingObjects.SdoPoint(shape.Pin.X - referPoint.X, shape.Pin.Y - referPoint.Y)
                shape.Refresh()
            Else
                Select Case shape.ShapeType
                    Case Belnedex.DrawingObjects.SdoShapeTypes.線分, Belnedex.DrawingObjects.SdoShapeTypes.ポリライン
                        ' Snaps vertex 0 to the nearest multiple of 10. For example, X 123.4 gives
                        ' CLng(128.4) = 128, then 128 \ 10 * 10 = 120, so the offset is 3.4. The
                        ' whole shape is then shifted by that offset.
                        Dim referPoint1 As New Belnedex.DrawingObjects.SdoPoint(shape.Vertexes.Item(0).X - (CLng(shape.Vertexes.Item(0).X + 5) \ 10) * 10, shape.Vertexes.Item(0).Y - (CLng(shape.Vertexes.Item(0).Y + 5) \ 10) * 10)
                        shape.Pin = New Belnedex.DrawingObjects.SdoPoint(shape.Pin.X - referPoint1.X, shape.Pin.Y - referPoint1.Y)
                        shape.Refresh()
                    Case Belnedex.DrawingObjects.SdoShapeTypes.イメージ
                        If TypeOf shape.Tag Is ShapeTagItem Then
                            Select Case CType(shape.Tag, ShapeTagItem).ItemType
                                ' These item types are left exactly where they were dragged.
                                Case ObjectTypeKeys.CenterHole, ObjectTypeKeys.CenterLine, ObjectTypeKeys.Hole, ObjectTypeKeys.ScanHole, ObjectTypeKeys.ReviseCoord, ObjectTypeKeys.ObverseCoord

                                Case ObjectTypeKeys.Symbol, ObjectTypeKeys.Arrow
                                    shape.Pin = New Belnedex.DrawingObjects.SdoPoint((CLng(shape.Pin.X) \ 200) * 200 + 100, (CLng(shape.Pin.Y) \ 200) * 200 + 100)
                                Case ObjectTypeKeys.Tolerance
                                    ' Math.Round uses banker's rounding here. For example, a pin X
                                    ' of 125 gives 12.5, which rounds to 12, so X becomes 120.
                                    shape.Pin = New Belnedex.DrawingObjects.SdoPoint(Math.Round(shape.Pin.X / 10) * 10, Math.Round(shape.Pin.Y / 10) * 10)
                                Case ObjectTypeKeys.FillArea, ObjectTypeKeys.Area, ObjectTypeKeys.WaterHoodArea, ObjectTypeKeys.RoughField, ObjectTypeKeys.Arc, ObjectTypeKeys.ContinueLine
                                    shape.Pin = New Belnedex.DrawingObjects.SdoPoint(Math.Round(shape.Pin.X / 10) * 10, Math.Round(shape.Pin.Y / 10) * 10)
                                Case Else

                            End Select
                        Else
                            ' Images without a ShapeTagItem snap to a block centre when they are
                            ' symbols, arrows or origin sheets, and to the 10-unit grid otherwise.
                            Select Case GetObjectType(shape.Tag)
                                Case ObjectTypeKeys.Symbol, ObjectTypeKeys.Arrow, ObjectTypeKeys.OriginSheet
                                    shape.Pin = New Belnedex.DrawingObjects.SdoPoint((CLng(shape.Pin.X) \ 200) * 200 + 100, (CLng(shape.Pin.Y) \ 200) * 200 + 100)
                                Case Else
                                    shape.Pin = New Belnedex.DrawingObjects.SdoPoint(Math.Round(shape.Pin.X / 10) * 10, Math.Round(shape.Pin.Y / 10) * 10)
                            End Select
                        End If
                        shape.Refresh()
                End Select
            End If
        Next
    End Sub

    Private Sub _sdoActivePage_ShapeSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles _sdoActivePage.ShapeSelected
        ' Only the first selected shape is reported, and nothing is raised when the selection is
        ' empty.
        For Each shape As Belnedex.DrawingObjects.SdoShape In _sdoActivePage.Selection
            RaiseEvent ShapeSelected(shape)
            Exit For
        Next
    End Sub

    Private Sub _sdoActivePage_ZoomChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _sdoActivePage.ZoomChanged
        ' Passes the page's own sender and arguments through unchanged.
        RaiseEvent ZoomChanged(sender, e)
    End Sub

End Class
