' Builds the exported drawing's control wires, power wires, ball valves, PMV kits and end caps as
' new shapes on an SdoPage, using the positions of the model objects' existing shapes. Each wire
' becomes a polyline. Its ends are clipped by ProcessPointList to the outline of the shapes in
' _contactCheckShapeList that it crosses. The exception is a crossed shape tagged with an indoor
' unit chosen for FlexAir or DX kit detail output: the wire is then queued in that unit's
' _drawDetailData entry and that shape is not used for clipping. Valves and kits are groups
' rotated to the angle of the tube segment under them, and CorrectTube then cuts the tube so it
' ends at the group's connect points.
Option Strict On

Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports VALVIRIO.SystemDrawing.Model.Standard
Imports Belnedex.ExBook
Imports Belnedex.DrawingObjects.SdoDrawingObjectCreater
Imports C1.C1Zip
Imports C1.C1Excel
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model.Standard.ValveUtility
Imports C1.Win.C1Chart

Partial Public Class CadDataExportDrawingPage

    ''' <summary>
    ''' Draws a control wire and returns its polyline. The ByRef isMoveUh is set True when a U3U4
    ''' wire was lowered below a shape it crossed.
    ''' </summary>
    Private Function AddControlWire(page As SdoPage, cw As ControlWire, Optional ByRef sc As SdoPointCollection = Nothing, Optional ByRef isMoveUh As Boolean = False) As SdoShape
        Dim shape As SdoShape = page.Shapes.AddPolyline(page.Layers.ItemOfText(ControlLayerName).Key)
        InitializeShape(shape, ControlWiringLayerName)

        Dim ptc As New SdoPointCollection
        ptc.Add(cw.Pin1)
        ptc.Add(cw.Pin2)

        ' Caller-supplied points replace the default two-point path entirely. All crossing and
        ' distance tests below still use cw.Pin1 and cw.Pin2, not sc.
        If sc IsNot Nothing Then
            ptc = sc
        End If

        ' up3up4Shape ends up as a crossed shape nearer Pin1, and upAreaShape as one nearer Pin2.
        ' When several shapes qualify for the same end, the last one in list order is kept.
        Dim up3up4Shape As SdoShape = Nothing
        Dim upAreaShape As SdoShape = Nothing

        For Each contactCheckShape As SdoShape In _contactCheckShapeList

            If SdoTools.LineInRect(contactCheckShape.RectRegion, cw.Pin1, cw.Pin2) Then
                ' A horizontal U3U4 wire drawn with its default points is moved to 10 units below
                ' the crossed rectangle's Y2. This is accepted only if the moved line no longer
                ' crosses that rectangle; otherwise the wire falls through to the normal handling.
                If sc Is Nothing AndAlso
                   cw.Type = ControlWireTypeKeys.U3U4 AndAlso
                   cw.Pin1.Y = cw.Pin2.Y Then

                    ' U3U4 でU3とU4が同じ高さにある場合

                    Dim newPin1 As New SdoPoint(cw.Pin1.X, contactCheckShape.RectRegion.Y2 + 10)
                    Dim newPin2 As New SdoPoint(cw.Pin2.X, contactCheckShape.RectRegion.Y2 + 10)

                    If Not SdoTools.LineInRect(contactCheckShape.RectRegion, newPin1, newPin2) Then
                        ' Continue For skips clipping against this shape. Later shapes are still
                        ' tested against the unmoved pins, so a later match can still clip the
                        ' moved points.
                        ptc.Clear()

                        ptc.Add(newPin1)
                        ptc.Add(newPin2)

                        isMoveUh = True
                        Continue For
                    End If
                End If

                Dim distancePin1 As Double
                Dim distancePin2 As Double

                ' These distances are only used at the end of the loop body, to decide which wire
                ' end this shape clips.
                distancePin1 = SdoTools.GetPointDistance(contactCheckShape.Pin, cw.Pin1)
                distancePin2 = SdoTools.GetPointDistance(contactCheckShape.Pin, cw.Pin2)

                If _drawTargetData.DrawFlexAirDetail Then

                    Dim iu As IndoorUnit

                    '  重複しているShapeがFlexAirのもの ＝ 移動対象となる場合
                    '  タグを元にFlexAirの対象のIndoorUnitを取得する
                    iu = TryCast(contactCheckShape.Tag, IndoorUnit)

                    If iu IsNot Nothing AndAlso _outputFlexAir AndAlso IsUnitSizeMoveFlexAirIU(iu) Then
                        Dim dd As DrawDetailData = Nothing

                        ' Gets or creates the unit's detail entry. CenterPin copies the unit's
                        ' current pin. AfterPin is filled only when the unit already has an
                        ' exported shape in _sysShapeDic.
                        If Not _drawDetailData.ContainsKey(iu) Then
                            dd = New DrawDetailData
                            _drawDetailData.Add(iu, dd)
                            dd.CenterPin = New SdoPoint(iu.Shape.Pin)
                            If _sysShapeDic.ContainsKey(iu) Then
                                dd.AfterPin = New SdoPoint(_sysShapeDic(iu).Pin)
                            End If
                            dd.TargetIndoorUnit = iu
                        Else
                            dd = _drawDetailData(iu)
                        End If

                        ' The Contains check keeps a wire from being listed twice when it crosses
                        ' several shapes tagged with the same unit.
                        If Not dd.ControlWireList.Contains(cw) Then
                            dd.ControlWireList.Add(cw)
                        End If

                        ' FlexAir対象の場合は通常の描写処理を行わない
                        Continue For

                    End If

                End If

                ' Same bookkeeping as the FlexAir branch, for DX kit units. It is reached only
                ' when the FlexAir branch did not take the shape.
                If _drawTargetData.DrawDxKitDetail Then

                    Dim iu As IndoorUnit

                    iu = TryCast(contactCheckShape.Tag, IndoorUnit)

                    If iu IsNot Nothing AndAlso _outputDx AndAlso IsValveSizeMoveDxKitIU(iu) Then
                        Dim dd As DrawDetailData = Nothing

                        If Not _drawDetailData.ContainsKey(iu) Then
                            dd = New DrawDetailData
                            _drawDetailData.Add(iu, dd)
                            dd.CenterPin = New SdoPoint(iu.Shape.Pin)
                            If _sysShapeDic.ContainsKey(iu) Then
                                dd.AfterPin = New SdoPoint(_sysShapeDic(iu).Pin)
                            End If
                            dd.TargetIndoorUnit = iu
                        Else
                            dd = _drawDetailData(iu)
                        End If

                        If Not dd.ControlWireList.Contains(cw) Then
                            dd.ControlWireList.Add(cw)
                        End If

                        ' ユニット対象の場合は通常の描写処理を行わない
                        Continue For

                    End If

                End If

                ' Ties go to Pin1. For example, a shape pin 5 units from Pin1 and 40 from Pin2
                ' becomes up3up4Shape, so the wire end nearest that shape is clipped to its
                ' outline.
                If distancePin1 <= distancePin2 Then
                    up3up4Shape = contactCheckShape
                Else
                    upAreaShape = contactCheckShape
                End If
            End If
        Next

        ProcessPointList(up3up4Shape, upAreaShape, ptc)

        shape.Vertexes.AddRange(ptc)
        ' The shape is tagged with itself, as every shape built in this class is.
        shape.Tag = shape
        shape.Refresh()

        Return shape
    End Function

    ''' <summary>
    ''' Draws a power wire on layerName and returns its polyline, or Nothing when the wire lies
    ''' wholly inside a contact-check shape. Unlike the control wire, it tests crossings against a
    ''' box enlarged by 10 units on every side.
    ''' </summary>
    Private Function AddPowerWire(page As SdoPage, pw As PowerWire, Optional ByRef layerName As String = "POWER_SUPPLY_IU", Optional ByRef sc As SdoPointCollection = Nothing) As SdoShape
        Dim shape As SdoShape = page.Shapes.AddPolyline(page.Layers.ItemOfText(layerName).Key)
        InitializeShape(shape, layerName)

        Dim ptc As New SdoPointCollection
        ptc.Add(pw.Pin1)
        ptc.Add(pw.Pin2)

        If sc IsNot Nothing Then
            ptc = sc
        End If

        Dim up3up4List As SdoShape = Nothing
        Dim upAreaList As SdoShape = Nothing

        For Each contactCheckShape As SdoShape In _contactCheckShapeList

            ' Example: a rectangle (0,0)-(50,30) gives an insideRect of (-10,-10)-(60,40).
            Dim insideRect As New SdoRectRegion(contactCheckShape.RectRegion.X1 - 10, contactCheckShape.RectRegion.Y1 - 10, contactCheckShape.RectRegion.X2 + 10, contactCheckShape.RectRegion.Y2 + 10)
            Dim iunit As IndoorUnit = TryCast(contactCheckShape.Tag, IndoorUnit)

            ' For an indoor unit, the enlarged box is built around the unit's model shape instead
            ' of the contact-check shape.
            If iunit IsNot Nothing AndAlso iunit.Shape IsNot Nothing Then
                insideRect = New SdoRectRegion(iunit.Shape.RectRegion.X1 - 10, iunit.Shape.RectRegion.Y1 - 10, iunit.Shape.RectRegion.X2 + 10, iunit.Shape.RectRegion.Y2 + 10)
            End If

            ' Both ends inside the unenlarged rectangle: the new polyline is removed from the page
            ' and Nothing is returned, so callers must handle Nothing. Any clip shapes matched in
            ' earlier iterations are dropped.
            If SdoTools.PointInRect(contactCheckShape.RectRegion, pw.Pin1) AndAlso SdoTools.PointInRect(contactCheckShape.RectRegion, pw.Pin2) Then

                page.Shapes.Remove(shape, True)
                Return Nothing

            End If

            ' The ElseIf chain below means a shape taken for FlexAir or DX detail is never also
            ' used for clipping, even though the loop does not continue.
            If SdoTools.LineInRect(insideRect, pw.Pin1, pw.Pin2) Then

                Dim distance1 As Double = SdoTools.GetPointDistance(contactCheckShape.Pin, pw.Pin1)
                Dim distance2 As Double = SdoTools.GetPointDistance(contactCheckShape.Pin, pw.Pin2)

                ' 追加 FLEXAIR_IU上でも分岐して電源線が伸びていた場合追加
                If _drawTargetData.DrawFlexAirDetail AndAlso iunit IsNot Nothing AndAlso _outputFlexAir AndAlso IsUnitSizeMoveFlexAirIU(iunit) Then

                    Dim dd As DrawDetailData = Nothing


                    If Not _drawDetailData.ContainsKey(iunit) Then
                        dd = New DrawDetailData
                        _drawDetailData.Add(iunit, dd)
                        dd.CenterPin = New SdoPoint(iunit.Shape.Pin)
                        If _sysShapeDic.ContainsKey(iunit) Then

                            dd.AfterPin = New SdoPoint(_sysShapeDic(iunit).Pin)
                        End If
                        dd.TargetIndoorUnit = iunit
                    Else
                        dd = _drawDetailData(iunit)
                    End If

                    ' The Contains check keeps a wire from being listed twice for the same unit.
                    If Not dd.PowerWireList.Contains(pw) Then
                        dd.PowerWireList.Add(pw)
                    End If

                ElseIf _drawTargetData.DrawDxKitDetail AndAlso iunit IsNot Nothing AndAlso _outputDx AndAlso IsValveSizeMoveDxKitIU(iunit) Then

                    Dim dd As DrawDetailData = Nothing

                    If Not _drawDetailData.ContainsKey(iunit) Then
                        dd = New DrawDetailData
                        _drawDetailData.Add(iunit, dd)
                        dd.CenterPin = New SdoPoint(iunit.Shape.Pin)
                        If _sysShapeDic.ContainsKey(iunit) Then

                            dd.AfterPin = New SdoPoint(_sysShapeDic(iunit).Pin)
                        End If
                        dd.TargetIndoorUnit = iunit
                    Else
                        dd = _drawDetailData(iunit)
                    End If

                    If Not dd.PowerWireList.Contains(pw) Then
                        dd.PowerWireList.Add(pw)
                    End If

                ElseIf distance1 <= distance2 Then
                    up3up4List = contactCheckShape
                Else
                    upAreaList = contactCheckShape
                End If
            End If
        Next

        ' The end nearer Pin1 is clipped by up3up4List, and the other end by upAreaList, when set.
        ProcessPointList(up3up4List, upAreaList, ptc)

        shape.Vertexes.AddRange(ptc)
        shape.Tag = shape
        shape.Refresh()

        Return shape
    End Function

    ''' <summary>
    ''' Collects the non-null shapes, start first, and clips the path to each in turn.
    ''' </summary>
    Private Shared Sub ProcessPointList(startShape As SdoShape, endShape As SdoShape, ByRef points As SdoPointCollection)
        Dim startShapes As New List(Of SdoShape)()
        If startShape IsNot Nothing Then startShapes.Add(startShape)
        If endShape IsNot Nothing Then startShapes.Add(endShape)
        ProcessPointList(startShapes, points)
    End Sub

    ''' <summary>
    ''' For each shape, the path end nearer the shape's pin is moved onto the shape's outline. Fewer
    ''' than two points, or a Nothing list, leaves the path unchanged. The collection is modified in
    ''' place.
    ''' </summary>
    Private Shared Sub ProcessPointList(startShapes As List(Of SdoShape), ByRef points As SdoPointCollection)
        If points.Count > 1 AndAlso startShapes IsNot Nothing Then

            For Each upAreaList As SdoShape In startShapes

                ' -1 means no intersection was found yet, because real distances are never
                ' negative.
                Dim minDistance As Decimal = -1
                Dim targetPosition As New SdoPoint
                Dim targetIndex As Integer = 0

                Dim pt1 As SdoPoint = points.Item(0)
                Dim pt2 As SdoPoint = points.Item(1)

                Dim baseDistance As Double = SdoTools.GetPointDistance(pt1, upAreaList.Pin)
                ' The last point is chosen only when strictly nearer the pin. The segment used is
                ' then the final one, from the last point back to the second-to-last.
                If SdoTools.GetPointDistance(points.Item(points.Count - 1), upAreaList.Pin) < baseDistance Then
                    targetIndex = points.Count - 1
                    pt1 = points.Item(points.Count - 1)
                    pt2 = points.Item(points.Count - 2)
                End If

                ' The intersection kept is the one farthest from the endpoint. Example: endpoint
                ' (0,0), next point (100,0), and edges crossing at (0,0) and (10,0) give distances
                ' 0 and 10, so the endpoint becomes (10,0).
                For Each ln As SdoLine In upAreaList.GetAllLineList
                    Dim p As New SdoPoint
                    If SdoTools.GetLineIntersectPoint(ln.P1, ln.P2, pt1, pt2, p) Then
                        Dim distance As Decimal = CDec(SdoTools.GetPointDistance(p, pt1))
                        If minDistance < distance Then
                            targetPosition = p
                            minDistance = distance
                        End If
                    End If
                Next

                ' When no outline line intersects the segment, the endpoint stays where it was.
                If minDistance <> -1 Then
                    points.Item(targetIndex) = targetPosition
                End If

            Next

        End If
    End Sub

    ''' <summary>
    ''' The ball valve is aligned to its owning tube's drawn polyline and then splits it. The lookup
    ''' assumes the tube was drawn into _sysShapeDic first.
    ''' </summary>
    Private Function AddBallBalve(page As SdoPage, bv As BallValve) As SdoShape
        Dim lineShape As SdoShape = _sysShapeDic(bv.OwnerTube)

        Dim la As Double = 0
        ' The first tube segment whose band of LineWidth contains the valve pin sets the angle. If
        ' none matches, the angle stays 0 and the valve is not rotated.
        For Each ln As SdoLine In lineShape.GetAllLineList
            If Tube.PointOnLine(bv.Shape.Pin, ln.P1, ln.P2, lineShape.LineWidth) Then
                la = ln.GetAngle()
                Exit For
            End If
        Next

        ' GetAngle is converted with SdoMath.Degrees because the group's Angle is set in degrees.
        Dim shape As SdoShape = CreateBallValve(page, bv.Shape.RectRegion.ToSize, SdoMath.Degrees(la))
        shape.Pin = bv.Shape.Pin
        shape.Tag = shape
        shape.Refresh()

        ' This must run after the pin is set and the shape refreshed, because the cut uses the
        ' group's connect point locations.
        CorrectTube(page, shape, lineShape)

        Return shape
    End Function

    ''' <summary>
    ''' Builds the valve symbol around the origin, so that setting Pin afterwards places it.
    ''' </summary>
    Private Function CreateBallValve(page As SdoPage, size As SdoSize, lineAngle As Double) As SdoShape
        Dim valveSList As New SdoShapeList

        Dim s As SdoPolylineShape = page.Shapes.AddRightAnglePolylineShape()
        InitializeShape(s, BallValueLayerName)
        ' The four vertices, closed, form two triangles meeting at the origin. For a 20x10 size
        ' they are (-10,5), (10,-5), (10,5) and (-10,-5).
        s.Vertexes.Add(New SdoPoint(-size.Width / 2, size.Height / 2))
        s.Vertexes.Add(New SdoPoint(size.Width / 2, -size.Height / 2))
        s.Vertexes.Add(New SdoPoint(size.Width / 2, size.Height / 2))
        s.Vertexes.Add(New SdoPoint(-size.Width / 2, -size.Height / 2))
        s.Closed = True
        s.Refresh()
        valveSList.Add(s)

        ' A white-filled circle with a radius of a quarter of the width sits over the point where
        ' the triangles meet.
        Dim c As SdoCircleShape = page.Shapes.AddCircle(New SdoPoint(0, 0), size.Width / 4)
        InitializeShape(c, BallValueLayerName)
        c.FillDraw = True
        c.FillColor = Color.White
        c.Refresh()
        valveSList.Add(c)

        Dim group As SdoGroupShape = page.Shapes.AddGroup(valveSList)
        InitializeShape(group, BallValueLayerName)

        ' The connect points are the pipe ends at (∓Width/2, 0). CorrectTube reads them in this
        ' order, item 0 then item 1.
        group.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, -size.Width / 2, 0)
        group.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, size.Width / 2, 0)

        ' A zero angle leaves Angle untouched, keeping the horizontal layout.
        If lineAngle <> 0 Then
            group.Angle = lineAngle
        End If

        Return group
    End Function

    ''' <summary>
    ''' The kit is aligned and the tube cut only when the owning indoor unit is PMV-connected and
    ''' its connect tube has been drawn. Otherwise the kit is drawn horizontally and no tube is
    ''' changed.
    ''' </summary>
    Private Function AddPmvKit(page As SdoPage, pmv As PmvKit) As SdoShape
        Dim lineShape As SdoShape = Nothing
        Dim iunit As IndoorUnit = pmv.OwnerIndoorUnit
        ' Only PMV-connected units have a connect tube to look up.
        If iunit.PMVConnect Then
            Dim t As Tube = iunit.GetConnectTube()
            If _sysShapeDic.ContainsKey(t) Then
                lineShape = _sysShapeDic(t)
            End If
        End If

        Dim la As Double = 0
        ' The angle is found the same way as for the ball valve: the first tube segment under the
        ' kit pin sets it, and it stays 0 when none matches.
        If lineShape IsNot Nothing Then
            For Each ln As SdoLine In lineShape.GetAllLineList
                If Tube.PointOnLine(pmv.Shape.Pin, ln.P1, ln.P2, lineShape.LineWidth) Then
                    la = ln.GetAngle()
                    Exit For
                End If
            Next
        End If

        Dim shape As SdoShape = CreatePmvKit(page, pmv.Shape.RectRegion.ToSize, SdoMath.Degrees(la))
        shape.Pin = pmv.Shape.Pin
        shape.Tag = shape
        shape.Refresh()

        ' With no drawn connect tube there is nothing to cut.
        If lineShape IsNot Nothing Then
            CorrectTube(page, shape, lineShape)
        End If

        Return shape
    End Function

    ''' <summary>
    ''' Builds the PMV symbol around the origin: a circle of half the width, crossed by two
    ''' diagonals.
    ''' </summary>
    Private Function CreatePmvKit(page As SdoPage, size As SdoSize, lineAngle As Double) As SdoShape
        Dim pmvSList As New SdoShapeList

        Dim c2 As SdoCircleShape = page.Shapes.AddCircle(New SdoPoint(0, 0), size.Width / 2)
        pmvSList.Add(c2)

        InitializeShape(c2, PmvLayerName)

        ' The diagonals join the circle points at 45° and 225°, then at 135° and 315°, drawing an
        ' X inside the circle.
        Dim p As SdoPoint = SdoTools.GetCircleOnPoint(New SdoPoint(0, 0), size.Width / 2, SdoMath.Radians(45))
        Dim p1 As SdoPoint = SdoTools.GetCircleOnPoint(New SdoPoint(0, 0), size.Width / 2, SdoMath.Radians(225))

        Dim s1 As SdoShape = page.Shapes.AddLine(p, p1)
        InitializeShape(s1, PmvLayerName)
        s1.Refresh()
        pmvSList.Add(s1)

        p = SdoTools.GetCircleOnPoint(New SdoPoint(0, 0), size.Width / 2, SdoMath.Radians(135))
        p1 = SdoTools.GetCircleOnPoint(New SdoPoint(0, 0), size.Width / 2, SdoMath.Radians(315))

        Dim s2 As SdoShape = page.Shapes.AddLine(p, p1)
        InitializeShape(s2, PmvLayerName)
        s2.Refresh()
        pmvSList.Add(s2)

        c2.Closed = True
        c2.Refresh()

        Dim gp As SdoGroupShape = page.Shapes.AddGroup(pmvSList)
        ' Before rotation, the pipe ends lie on the X axis at (∓Width/2, 0), as for the ball valve.
        gp.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, -size.Width / 2, 0)
        gp.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, size.Width / 2, 0)

        If lineAngle <> 0 Then
            gp.Angle = lineAngle
        End If

        gp.Refresh()

        Return gp
    End Function

    ''' <summary>
    ''' Splits a tube polyline at the part covered by userShape. The first part stays in lineshape,
    ''' ending at connect point 0. The remainder, starting at connect point 1, becomes a new
    ''' polyline on the pipe layer. userShape needs at least two function points.
    ''' </summary>
    Private Sub CorrectTube(page As SdoPage, userShape As SdoShape, lineshape As SdoShape)
        If userShape Is Nothing OrElse
           lineshape Is Nothing Then Return

        Dim ptc As New SdoPointCollection
        Dim ptc2 As New SdoPointCollection
        ' Example: tube (0,0)-(100,0) with a 20-wide unrotated valve at (50,0), so connect points
        ' (40,0) and (60,0). ptc becomes (0,0),(40,0) and ptc2 becomes (60,0),(100,0), leaving a
        ' gap where the valve is drawn.
        For Each ln As SdoLine In lineshape.GetAllLineList
            If SdoTools.LineOverlap(ln.P1, ln.P2, userShape.FunctionPoints.Item(0).Location, userShape.FunctionPoints.Item(1).Location) Then
                ptc.Add(ln.P1)
                ptc.Add(userShape.FunctionPoints.Item(0).Location)
                ptc2.Add(userShape.FunctionPoints.Item(1).Location)
                ptc2.Add(ln.P2)
            Else
                ' Segments that do not overlap the valve go to the part before it until the split
                ' has happened, and to the part after it from then on. Each segment adds both of
                ' its endpoints.
                If ptc2.Count > 0 Then
                    ptc2.Add(ln.P1)
                    ptc2.Add(ln.P2)
                Else
                    ptc.Add(ln.P1)
                    ptc.Add(ln.P2)
                End If
            End If
        Next

        ' The original tube shape keeps only the part before the valve.
        lineshape.Vertexes.Clear()
        lineshape.Vertexes = ptc
        lineshape.Refresh()

        ' A new pipe polyline is added only when a split happened.
        If ptc2.Count >= 1 Then
            Dim s As SdoShape = page.Shapes.AddPolyline()
            InitializeShape(s, PipeLayerName)
            s.Vertexes = ptc2
            s.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' A variant of CorrectTube for a shape with four function points. Points 0 and 1 cut a
    ''' vertical overlap, and points 2 and 3 cut a horizontal one. With any other function point
    ''' count, the tube is rebuilt unchanged and no new shape is added.
    ''' </summary>
    Private Sub CorrectTubeSHV(page As SdoPage, userShape As SdoShape, lineshape As SdoShape)
        If userShape Is Nothing OrElse
           lineshape Is Nothing Then Return

        Dim ptc As New SdoPointCollection
        Dim ptc2 As New SdoPointCollection
        For Each ln As SdoLine In lineshape.GetAllLineList
            Dim isAdd As Boolean = False

            If userShape.FunctionPoints.Count = 4 Then

                Dim point(3) As SdoPoint

                point(0) = userShape.FunctionPoints.Item(0).Location
                point(1) = userShape.FunctionPoints.Item(1).Location
                point(2) = userShape.FunctionPoints.Item(2).Location
                point(3) = userShape.FunctionPoints.Item(3).Location

                ' When a segment overlaps both pairs, the vertical pair is used and the horizontal
                ' result is ignored.
                Dim versical As Boolean = SdoTools.LineOverlap(ln.P1, ln.P2, point(0), point(1))
                isAdd = SdoTools.LineOverlap(ln.P1, ln.P2, point(2), point(3))

                If versical Then
                    ptc.Add(ln.P1)

                    ' The order of points 0 and 1 in the two parts depends on whether the segment
                    ' runs toward smaller or larger Y. This keeps each part continuous along the
                    ' segment's direction.
                    If ln.P1.Y > ln.P2.Y Then
                        ptc.Add(point(0))
                        ptc2.Add(point(1))
                    Else
                        ptc.Add(ln.P1)
                        ptc.Add(point(1))
                        ptc2.Add(point(0))
                    End If

                    ptc2.Add(ln.P2)

                ElseIf isAdd Then
                    ptc.Add(ln.P1)
                    ' Likewise, the order of points 2 and 3 depends on whether the segment runs
                    ' toward larger or smaller X.
                    If ln.P1.X < ln.P2.X Then
                        ptc.Add(point(2))
                        ptc2.Add(point(3))
                    Else
                        ptc.Add(ln.P1)
                        ptc.Add(point(3))
                        ptc2.Add(point(2))
                    End If

                    ptc2.Add(ln.P2)
                Else
                    ' As in CorrectTube, segments after a split go to the remainder.
                    If ptc2.Count > 0 Then
                        ptc2.Add(ln.P1)
                        ptc2.Add(ln.P2)
                    Else
                        ptc.Add(ln.P1)
                        ptc.Add(ln.P2)
                    End If

                End If
            Else
                ptc.Add(ln.P1)
                ptc.Add(ln.P2)
            End If
        Next

        lineshape.Vertexes.Clear()
        lineshape.Vertexes = ptc
        lineshape.Refresh()

        ' Here the remainder needs at least two points before a new pipe polyline is added.
        If ptc2.Count > 1 Then
            Dim s As SdoShape = page.Shapes.AddPolyline()
            InitializeShape(s, PipeLayerName)
            s.Vertexes = ptc2
            s.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' End caps are placed at the model shape's pin and oriented by ec.Direction. No tube is cut
    ''' for them.
    ''' </summary>
    Private Function AddEndCap(page As SdoPage, ec As EndCap) As SdoShape
        Dim shape As SdoShape = CreateEndCapShape(page, ec.Shape.RectRegion.ToSize, ec.Direction)
        shape.Pin = ec.Shape.Pin
        shape.Tag = shape
        shape.Refresh()

        Return shape
    End Function

End Class
