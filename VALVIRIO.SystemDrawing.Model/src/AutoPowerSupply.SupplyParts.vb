' Computes the point geometry of power supply lines that run from pull box positions to units, and
' draws pull box symbols at those positions. Per floor, it also places copies of the flow
' selector, shutoff valve and leak detector interface symbols on the decoration layer. Each
' supply-line builder returns its points from the drop point to the unit and appends its first
' point to the caller's pullBoxies list, and the indoor builder can also push finished segments
' into the caller's result list. createSortedPullBoxies then orders the collected points so that a
' line through them snakes from row to row. All drawing goes through the page held by _ts, and
' both drawFSUnit and drawLeakDetectorIF clear the whole decoration layer first, so whichever of
' them runs later removes what the earlier one placed there.
Imports Belnedex.DrawingObjects
Imports System.Drawing.Drawing2D

Partial Public Class AutoPowerSupply
    Inherits AutoWiring

    ''' <summary>
    ''' Create sorted pull points list.
    ''' </summary>
    ''' <param name="pullBoxies">pullBoxies</param>
    ''' <returns>Sorted pullBoxies</returns>
    ''' <remarks></remarks>
    Private Function createSortedPullBoxies(ByVal pullBoxies As List(Of Point)) As List(Of Point)
        ' Orders the points in a serpentine. Rows are the distinct Y values from largest to
        ' smallest; the first row runs left to right by X, the next right to left, and so on. For
        ' example (0,10),(20,10),(5,0),(15,0) come out as (0,10),(20,10),(15,0),(5,0). Points with
        ' identical coordinates are all kept, and an empty input gives an empty list.
        Dim result As New List(Of Point)

        Dim toLeft As Boolean = True
        ' Distinct applies only to the Y values, so each row is visited once however many points
        ' share it.
        For Each yLevel In (From item As Point In pullBoxies Order By item.Y Descending Select item.Y Distinct)
            If toLeft Then
                result.AddRange((From item As Point In pullBoxies Where item.Y = yLevel Order By item.X).ToList)
            Else
                result.AddRange((From item As Point In pullBoxies Where item.Y = yLevel Order By item.X Descending).ToList)
            End If
            ' Flipping after every row makes each row start from the side where the previous row
            ' ended.
            toLeft = Not toLeft
        Next

        Return result
    End Function

    ''' <summary>
    ''' Draw Electrical isolator.
    ''' </summary>
    ''' <param name="result">draw result.</param>
    ''' <param name="targetLinePos">Target line position. Changed to line start position.</param>
    ''' <param name="shape">Target unit shape.</param>
    ''' <returns>Pull box points.</returns>
    ''' <remarks></remarks>
    Private Function drawElectricalIsolator(ByRef result As List(Of List(Of Point)), ByRef targetLinePos As Point, ByVal shape As SdoShape) As List(Of Point)
        ' The unit anchor keeps the line's X but takes its Y from the shape's pin plus half the
        ' shape's height.
        Dim targetUnitPos As Point = targetLinePos
        targetUnitPos.Y = CInt(shape.Pin.ToPoint.Y + shape.Height / 2)

        ' lineY is the span from the anchor to the line position, less 5. The symbol is a
        ' rectangle that long and 2*size wide. For example, with line Y 200, pin Y 100 and height
        ' 40, the anchor Y is 120, lineY is 75 and halfY is 37.5.
        Dim lineY As Integer = targetLinePos.Y - targetUnitPos.Y - 5
        Dim halfY As Double = lineY / 2
        Dim size As Integer = 3
        Dim supplyLine As New List(Of Point)

        Dim c, s As Decimal
        Dim angle As Decimal = CDec(10 * Math.PI / 180)
        s = CDec(Math.Sin(angle))
        c = CDec(Math.Cos(angle))

        ' Each corner is a local (x, y) point rotated 10 degrees as (x*c - y*s, x*s + y*c). rb is
        ' (-size, halfY), ru is (size, halfY), lb is (-size, -halfY) and lu is (size, -halfY). m
        ' is (0, halfY), the rectangle's centre on the rotated axis.
        Dim rb As New Point(CInt(-size * c - halfY * s), CInt(-size * s + halfY * c))
        Dim ru As New Point(CInt(size * c - halfY * s), CInt(size * s + halfY * c))
        Dim lb As New Point(CInt(-size * c - -halfY * s), CInt(-size * s + -halfY * c))
        Dim lu As New Point(CInt(size * c - -halfY * s), CInt(size * s + -halfY * c))
        Dim m As New Point(CInt(0 * c - halfY * s), CInt(0 * s + halfY * c))

        ' m is moved to the anchor and the corners are offset from m, so the rectangle is centred
        ' halfY along the tilted axis from the anchor. In the example, m becomes the anchor plus
        ' (-7, 37).
        m = m + targetUnitPos
        rb = rb + m
        ru = ru + m
        lb = lb + m
        lu = lu + m

        ' Points are added as consecutive pairs (rb-ru, ru-lu, lu-lb, lb-rb), giving the four
        ' sides of the closed outline as separate segments.
        supplyLine.Add(rb)
        supplyLine.Add(ru)
        supplyLine.Add(ru)
        supplyLine.Add(lu)
        supplyLine.Add(lu)
        supplyLine.Add(lb)
        supplyLine.Add(lb)
        supplyLine.Add(rb)
        result.Add(supplyLine)
        supplyLine = New List(Of Point)

        ' The returned line starts at the blade tip, lineY + 5 along the rotated axis. In the
        ' example that is the anchor plus (-14, 79), beside the original line position rather than
        ' on it.
        targetLinePos.X = CInt(targetUnitPos.X - (lineY + 5) * s)
        targetLinePos.Y = CInt(targetUnitPos.Y + (lineY + 5) * c)
        supplyLine.Add(targetLinePos)
        ' The caller's position comes back as the anchor: X unchanged, Y at the pin plus half the
        ' height.
        targetLinePos = targetUnitPos

        Return supplyLine
    End Function

    ''' <summary>
    ''' Draw Indoor unit Power supply line.
    ''' </summary>
    ''' <param name="floorkey"></param>
    ''' <param name="layer">Power supply line layer.</param>
    ''' <param name="shape">Indoor unit shape.</param>
    ''' <param name="pullBoxies">pull points. MainFrameSupplyLine draw using this points.</param>
    ''' <param name="result">Result.</param>
    ''' <param name="isDrawOption">Is draw option.</param>
    ''' <param name="lineColor">Line color.</param>
    ''' <returns>Draw line points.</returns>
    ''' <remarks></remarks>
    Private Function drawPowerSupplyLineIndoor(ByVal floorkey As Integer, ByVal layer As GlobalModule.ReservedLayerKeys, ByVal shape As SdoShape, ByRef pullBoxies As List(Of Point), ByRef result As List(Of List(Of Point)), ByVal isDrawOption As Boolean, ByVal lineColor As Color, ByVal drawMode As Integer) As List(Of Point)
        Dim supplyLine As New List(Of Point)
        Dim toPoint As New Point
        Dim targetPos As Point = shape.Pin.ToPoint
        Dim LinesGap As Integer = 60 'GP-2277 modiry 70->60

        ' For narrow shapes, the gap becomes the smallest multiple of MoveMFSOffsetX strictly
        ' above the width. With an offset of 10, widths 40 and 45 both give (4 + 1) * 10 = 50.
        If shape IsNot Nothing AndAlso shape.Width < 60 Then
            LinesGap = (CInt(Math.Floor(shape.Width / MoveMFSOffsetX)) + 1) * MoveMFSOffsetX
        End If

        ' The drop point sits half the gap plus 10 to the left of the pin and 100 from it in Y,
        ' before the adjustments below.
        toPoint.X = CInt(targetPos.X - LinesGap / 2 - 10)
        toPoint.Y = targetPos.Y + 100  'GP-2277 modiry 80->50 To 100

        ' The extra 10 applies when drawMode is 1, this shape is an indoor unit, and any indoor
        ' unit in _ts (not only this one) has a non-HC master division and a parallel-wired remote
        ' controller.
        If drawMode = 1 AndAlso TypeOf shape.Tag Is IndoorUnit AndAlso _ts.IndoorUnits.Where(Function(item As IndoorUnit) Not item.MasterDivision Is Nothing AndAlso Not item.MasterDivision.TypeEnum = DivisionTypes.HC).Where(Function(item As IndoorUnit) item.RemoteControllers IsNot Nothing AndAlso item.RemoteControllers.Any(Function(i As FixedRemoteController) i.WiringType = WiringTypes.Parallel)).Any Then
            toPoint.Y += 10 * drawMode
        End If

        '20220907
        If _ts.IsLC Then
            ' This takes 60 off the distance from the pin in Y, so 100 becomes 40, or 50 with the
            ' extra 10.
            toPoint.Y -= 60
        End If

        ' The first point is both the start of the line and the pull box position recorded in the
        ' caller's list.
        supplyLine.Add(toPoint)
        pullBoxies.Add(toPoint)
        ' Risers never get the isolator, whatever the caller passed.
        If TypeOf shape.Tag Is Riser Then
            isDrawOption = False
        End If
        ' With the option, the line moves 20 toward the pin and that segment is stored in result.
        ' Drawing then continues from the isolator's blade tip, and toPoint comes back as the unit
        ' anchor.
        If isDrawOption Then
            toPoint.Y -= 20
            supplyLine.Add(toPoint)
            result.Add(supplyLine)
            supplyLine = drawElectricalIsolator(result, toPoint, shape)
        End If
        ' Half the height is rounded to the nearest 10, with halves going up: 23 becomes 20 and 25
        ' becomes 30. The remainder comes from CInt, which rounds to even, so 24.5 gives 24 and
        ' ends at 20.
        Dim offsetY As Double = shape.Height / 2
        If offsetY Mod 10 <> 0 Then
            Dim remainder As Integer = CInt(offsetY) Mod 10
            Dim tens As Integer = CInt(Math.Floor(offsetY / 10))
            If remainder >= 5 Then
                tens += 1
            End If
            offsetY = tens * 10
        End If
        ' The line reaches the unit at pin Y plus the rounded half height, then ends with a
        ' 10-by-10 diagonal step to the right and toward the pin.
        toPoint.Y = CInt(targetPos.Y + offsetY)
        supplyLine.Add(toPoint)
        toPoint.X = toPoint.X + 10
        toPoint.Y = toPoint.Y - 10
        supplyLine.Add(toPoint)

        Return supplyLine
    End Function

    ''' <summary>
    ''' Draw FS units.
    ''' </summary>
    ''' <param name="floorkey"></param>
    ''' <remarks></remarks>
    Private Sub drawFSUnit(ByVal floorkey As Integer)
        ' When FS units are not used, nothing is drawn and the decoration layer is not cleared.
        If _ts.UseFsUnit = GlobalModule.UseFsUnits.none Then Exit Sub

        ' The query is copied to a list first because the loop removes shapes from the same
        ' collection. Every shape on the decoration layer is removed, including shapes placed by
        ' other methods.
        For Each item In (From shape As SdoShape In _ts.SdoPage.Shapes Where shape.LayerKey = decorationLayer).ToList
            _ts.SdoPage.Shapes.Remove(item.Key, True)
        Next
        For Each fs As FlowSelector In (From item As FlowSelector In _ts.FlowSelectors Where item.FloorKey = floorkey)
            ' Each flow selector on this floor gets a move- and size-locked image copy with the
            ' same pin, image, size and pin type, tagged with the selector itself.
            Dim newShape As SdoShape = CType(_ts.SdoPage.Shapes.AddImage(fs.Shape.Pin, fs.Shape.Image, GlobalModule.ReservedLayerKeys.Original_Image), SdoShape)
            newShape.Tag = fs
            newShape.Width = fs.Shape.Width
            newShape.Height = fs.Shape.Height
            newShape.PinType = fs.Shape.PinType
            newShape.MoveLocked = True
            newShape.SizeLocked = True
            newShape.LayerKey = decorationLayer
            newShape.Refresh()
            If Not fs.NameText Is Nothing Then
                ' AddShapeCopy returns a collection, and each copied label is move-locked and
                ' placed on the decoration layer.
                For Each newTextShape In _ts.SdoPage.Shapes.AddShapeCopy(fs.NameText.Shape, Nothing, Nothing)
                    newTextShape.LayerKey = decorationLayer
                    newTextShape.MoveLocked = True
                    newTextShape.Refresh()
                Next
            End If
            If Not fs.RoomNameText Is Nothing Then
                For Each newTextShape In _ts.SdoPage.Shapes.AddShapeCopy(fs.RoomNameText.Shape, Nothing, Nothing)
                    ' Room name copies are tagged with the string "FS"; name copies keep whatever
                    ' tag the copy already has.
                    newTextShape.Tag = "FS"
                    newTextShape.LayerKey = decorationLayer
                    newTextShape.MoveLocked = True
                    newTextShape.Refresh()
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draw 4series FS Power supply line.
    ''' </summary>
    ''' <param name="shape">Indoor unit shape.</param>
    ''' <param name="baseY">Y position of the unit block. MainFrameSupplyLine draw using this points.</param>
    ''' <param name="pullBoxies">pull box points. MainFrameSupplyLine draw to pullBoxies points.</param>
    ''' <returns>Draw line points.</returns>
    ''' <remarks>This method is 4series FS (for FS only)</remarks>
    Private Function drawPowerSupplyLine4seriesFS(ByVal layer As GlobalModule.ReservedLayerKeys, ByVal shape As SdoShape, ByVal baseY As Integer, ByRef pullBoxies As List(Of Point), ByVal lineColor As Color) As List(Of Point)
        Dim supplyLine As New List(Of Point)

        Dim toPoint As New Point
        Dim targetPos As Point = shape.Pin.ToPoint
        ' targetY is measured from baseY, not from the unit, so every line built with the same
        ' baseY starts at the same Y.
        Dim targetY As Integer = baseY + 100   'GP-2277 modiry 80->50 To 100

        ' The start is width/2 + 10 to the left of the pin and is recorded as a pull box position.
        toPoint.X = CInt(targetPos.X - (shape.Width / 2 + 10))
        toPoint.Y = targetY
        supplyLine.Add(toPoint)
        pullBoxies.Add(toPoint)

        '↓ GP-2244 20221004 Image out of shape
        If targetY < targetPos.Y Then
            toPoint.Y = targetPos.Y - 10
        Else
            toPoint.Y = targetPos.Y + 10
        End If
        '↑ GP-2244 20221004 Image out of shape

        supplyLine.Add(toPoint)
        ' The vertical run stops 10 short of the pin's Y on whichever side targetY lies, and the
        ' last point steps 10 right onto the pin's Y. With pin (200,300), width 40 and baseY 150
        ' the points are (170,250), (170,290), (180,300); with baseY 250 they are (170,350),
        ' (170,310), (180,300).
        If targetY < targetPos.Y Then
            toPoint.X = toPoint.X + 10
            toPoint.Y = toPoint.Y + 10
        Else
            toPoint.X = toPoint.X + 10
            toPoint.Y = toPoint.Y - 10
        End If
        supplyLine.Add(toPoint)

        Return supplyLine
    End Function

    ''' <summary>
    ''' Draw shutoff valves.
    ''' </summary>
    ''' <param name="floorkey"></param>
    ''' <remarks></remarks>
    Private Sub drawShutoffValve(ByVal floorkey As Integer)
        ' Unlike drawFSUnit, this method does not clear the decoration layer, so valve copies are
        ' added to whatever is already there.
        Dim layer As Integer = decorationLayer
        For Each sv As ShutoffValve In (From item As ShutoffValve In _ts.ShutoffValves Where item.FloorKey = floorkey)
            ' Each valve on the floor gets a locked image copy tagged with the valve; only its
            ' name label is copied.
            Dim newShape As SdoShape = CType(_ts.SdoPage.Shapes.AddImage(sv.Shape.Pin, sv.Shape.Image, GlobalModule.ReservedLayerKeys.Original_Image), SdoShape)
            newShape.Tag = sv
            newShape.Width = sv.Shape.Width
            newShape.Height = sv.Shape.Height
            newShape.PinType = sv.Shape.PinType
            newShape.MoveLocked = True
            newShape.SizeLocked = True
            newShape.LayerKey = layer
            newShape.Refresh()
            If Not sv.NameText Is Nothing Then
                For Each newTextShape In _ts.SdoPage.Shapes.AddShapeCopy(sv.NameText.Shape, Nothing, Nothing)
                    newTextShape.LayerKey = layer
                    newTextShape.MoveLocked = True
                    newTextShape.Refresh()
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draw leakDetectorIF.
    ''' </summary>
    ''' <param name="floorkey"></param>
    ''' <remarks></remarks>
    Private Sub drawLeakDetectorIF(ByVal floorkey As Integer)
        ' Runs only when _ts.isR32VRF is set, and then clears every decoration-layer shape,
        ' including FS and valve copies.
        If Not _ts.isR32VRF Then Exit Sub

        For Each item In (From shape As SdoShape In _ts.SdoPage.Shapes Where shape.LayerKey = decorationLayer).ToList
            _ts.SdoPage.Shapes.Remove(item.Key, True)
        Next

        For Each ldIF As LeakDetectorIF In (From item As LeakDetectorIF In _ts.LeakDetectorIFs Where item.FloorKey = floorkey)
            ' Interface images are tagged with the string "LdIF" rather than the object, and they
            ' are move-locked but not size-locked.
            Dim newShape As SdoImageShape = _ts.SdoPage.Shapes.AddImage(ldIF.Shape.Pin, ldIF.Shape.Image, GlobalModule.ReservedLayerKeys.Original_Image)
            newShape.Tag = "LdIF"
            newShape.Width = ldIF.Shape.Width
            newShape.Height = ldIF.Shape.Height
            newShape.PinType = ldIF.Shape.PinType
            newShape.MoveLocked = True
            newShape.LayerKey = decorationLayer
            newShape.Refresh()

            If Not ldIF.NameText Is Nothing Then
                For Each newTextShape In _ts.SdoPage.Shapes.AddShapeCopy(ldIF.NameText.Shape, Nothing, Nothing)
                    newTextShape.Tag = "LdIF"
                    newTextShape.LayerKey = decorationLayer
                    newTextShape.MoveLocked = True
                    newTextShape.Refresh()
                Next
            End If

            If Not ldIF.RoomNameText Is Nothing Then
                For Each newTextShape In _ts.SdoPage.Shapes.AddShapeCopy(ldIF.RoomNameText.Shape, Nothing, Nothing)
                    newTextShape.Tag = "LdIF"
                    newTextShape.LayerKey = decorationLayer
                    newTextShape.MoveLocked = True
                    newTextShape.Refresh()
                Next
            End If

            ' Supply wiring is drawn from each image unless the floor uses separate manual power
            ' wiring. The last argument is True here and for FS and valve options, and False for
            ' indoor options.
            If Not _ts.SeparateFloorManualPowerWiringFlag(floorkey) Then
                drawLeakDetectorIFSupply(floorkey, mainLayer, newShape, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draw option leakDetectorIF of indoor.
    ''' </summary>
    ''' <param name="floorkey"></param>
    ''' <remarks></remarks>
    Private Sub drawIUOptionLeakDetectorIF(ByVal floorkey As Integer)
        ' Indoor options are found from shapes on the Indoor_LeakDetectorIF layer whose tag is an
        ' indoor unit on this floor, and the list is built before the loop starts.
        For Each iuLeakOpt As SdoShape In (From shape As SdoShape In _ts.SdoPage.Shapes Where CInt(shape.LayerKey) = GlobalModule.ReservedLayerKeys.Indoor_LeakDetectorIF AndAlso TypeOf shape.Tag Is IndoorUnit AndAlso CType(shape.Tag, IndoorUnit).FloorKey = floorkey).ToList
            ' Each option symbol goes on the decoration layer and is refreshed before its supply
            ' line is drawn.
            Dim leak As SdoShape = DrawOptLeakDetectorIF(iuLeakOpt, decorationLayer, False)
            leak.Refresh()
            If Not _ts.SeparateFloorManualPowerWiringFlag(floorkey) Then
                drawLeakDetectorIFSupply(floorkey, mainLayer, leak, False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draw option leakDetectorIF of FS.
    ''' </summary>
    ''' <param name="floorkey"></param>
    ''' <remarks></remarks>
    Private Sub drawFSOptionLeakDetectorIF(ByVal floorkey As Integer)
        ' Every flow selector is scanned, with the interface and floor filter applied inside the
        ' loop.
        For Each fs As FlowSelector In _ts.FlowSelectors
            If fs.HasLeakDetectorInterface AndAlso fs.FloorKey = floorkey Then
                Dim leak As SdoShape = DrawOptLeakDetectorIF(fs.Shape, decorationLayer, False)
                leak.Refresh()
                If Not _ts.SeparateFloorManualPowerWiringFlag(floorkey) Then
                    drawLeakDetectorIFSupply(floorkey, mainLayer, leak, True)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draw option leakDetectorIF of SV.
    ''' </summary>
    ''' <param name="floorkey"></param>
    ''' <remarks></remarks>
    Private Sub drawSVOptionLeakDetectorIF(ByVal floorkey As Integer)
        ' Same pattern as the FS variant, applied to shutoff valves that have a leak detector
        ' interface.
        For Each sv As ShutoffValve In _ts.ShutoffValves
            If sv.HasLeakDetectorInterface AndAlso sv.FloorKey = floorkey Then
                Dim leak As SdoShape = DrawOptLeakDetectorIF(sv.Shape, decorationLayer, False)
                leak.Refresh()
                If Not _ts.SeparateFloorManualPowerWiringFlag(floorkey) Then
                    drawLeakDetectorIFSupply(floorkey, mainLayer, leak, True)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draw pullbox.
    ''' </summary>
    ''' <param name="layer"></param>
    ''' <param name="targetPos"></param>
    ''' <param name="lineColor"></param>
    ''' <remarks></remarks>
    Private Sub drawPullBox(ByVal layer As GlobalModule.ReservedLayerKeys, ByVal targetPos As Point, ByVal lineColor As Color)
        'Size : 10 * 10 
        Dim size As Integer = 5
        ' size is half a side, so the box is 10 by 10 and centred on targetPos. At (100,200) its
        ' corners are (95,205) and (105,195).
        Dim pullBox As SdoShape = _ts.SdoPage.Shapes.AddRectangle(targetPos.X - size, targetPos.Y + size, targetPos.X + size, targetPos.Y - size, layer)
        pullBox.FillDraw = True
        pullBox.LineColor = lineColor
        pullBox.FillColor = Color.White
        pullBox.LineWidth = lineWidth
        pullBox.LinePrintWidth.Items.Clear()
        pullBox.Refresh()
        ' All three shapes get the same position string as their tag, so they can be matched as
        ' one pull box by position.
        pullBox.Tag = targetPos.ToString

        'cross line
        Dim crossline As SdoShape = CType(_ts.SdoPage.Shapes.AddPolyline(layer), SdoShape)
        ' The two diagonals join opposite corners to form an X across the box: at (100,200),
        ' (95,205)-(105,195) and (105,205)-(95,195).
        crossline.Vertexes.Add(targetPos.X - size, targetPos.Y + size)
        crossline.Vertexes.Add(targetPos.X + size, targetPos.Y - size)
        crossline.LineColor = lineColor
        crossline.LineWidth = lineWidth
        crossline.LinePrintWidth.Items.Clear()
        crossline.LineStyle = DashStyle.Solid
        crossline.Refresh()
        crossline.Tag = targetPos.ToString

        'cross line 2
        Dim crossline2 As SdoShape = CType(_ts.SdoPage.Shapes.AddPolyline(layer), SdoShape)
        crossline2.Vertexes.Add(targetPos.X + size, targetPos.Y + size)
        crossline2.Vertexes.Add(targetPos.X - size, targetPos.Y - size)
        crossline2.LineColor = lineColor
        crossline2.LineWidth = lineWidth
        crossline2.LinePrintWidth.Items.Clear()
        crossline2.LineStyle = DashStyle.Solid
        crossline2.Refresh()
        crossline2.Tag = targetPos.ToString
    End Sub

End Class
