' Draws the U3U4 defrost control wiring that links the first unit of each large PAC system, when
' the outdoor unit is not cooling-only and there are at least two systems. It reads the unit
' shapes' pins and sorts the layout into a horizontal row, a vertical stack, or a pair sharing one
' row plus a single unit. It then builds polylines for that layout and passes them to
' drawingWiring. Each link gets a label from drawWiringText and a line mark collected in
' txLMPoints, and all marks are drawn together as decoration lines at the end. Outside mainLayer
' 520, old defrost wiring is cleared first and each label is recorded in _ts.U1U2TextDataList
' under the active floor key.
Option Strict Off
Imports Belnedex.DrawingObjects

Partial Public Class AutoWiring

    ''' <summary>
    ''' Works entirely through side effects on the drawing and on _ts. With Option Strict Off,
    ''' Double expressions such as Pin.X + Width / 2 are narrowed to Integer by implicit rounding
    ''' wherever they are stored in Integer or Point fields.
    ''' </summary>
    Public Sub CreateDefrostLine_PAC(Optional callCreate As Boolean = False)
        ' The clear happens before the cooling-only and system-count checks, so old defrost wiring
        ' is removed even when nothing new gets drawn.
        If mainLayer <> 520 Then
            _ts.ClearControlWiring_Defrost(0, True)
        End If

        If Not _ts.LargePACDetail.OutdoorUnit.IsCoolingOnly Then
            Dim uhPoints As New List(Of List(Of Point))
            Dim txLMPoints As New List(Of List(Of Point))
            ' A single system has nothing to link, so no wiring is produced.
            If _ts.LargePACDetail.SystemCount <= 1 Then
                Return
            End If

            Dim singleLine As New List(Of Point)
            Dim isUh1 As Boolean = False
            Dim isUh2 As Boolean = False

            ' Only the first unit of each system is wired. If a needed shape is missing, the whole
            ' routine gives up rather than drawing a partial link.
            Dim uh1Shape As SdoShape = _ts.LargePACUnits(LargePACSysPos.System1).Units.First.Shape
            Dim uh2Shape As SdoShape = _ts.LargePACUnits(LargePACSysPos.System2).Units.First.Shape
            If uh1Shape Is Nothing OrElse uh2Shape Is Nothing Then
                Return
            End If
            Dim uh3Shape As SdoShape = Nothing
            If _ts.LargePACDetail.SystemCount > 2 Then
                uh3Shape = _ts.LargePACUnits(LargePACSysPos.System3).Units.First.Shape
                If uh3Shape Is Nothing Then
                    Return
                End If
            End If

            ' turnPointX is the shared X of the vertical bus used by the stacked layout. It starts
            ' at the rightmost unit centre.
            Dim turnPointX As Integer = 0
            Dim uh1MidX As Double = uh1Shape.Pin.X + uh1Shape.Width / 2
            Dim uh2MidX As Double = uh2Shape.Pin.X + uh2Shape.Width / 2
            Dim uh3MidX As Double = 0

            Dim uhShapeListVert As New SortedList(Of Double, SdoShape)
            Dim uhShapeListHotri As New SortedList(Of Double, SdoShape)

            turnPointX = Math.Max(uh1MidX, uh2MidX)

            ' isUh1 means every unit shares one Y but sits at a different X (a horizontal row).
            ' isUh2 means the units all sit on different Ys (a vertical stack). Two units at the
            ' exact same pin set neither flag, and then nothing is drawn.
            If uh1Shape.Pin.IdenticalY(uh2Shape.Pin.Y) Then
                isUh1 = Not uh1Shape.Pin.IdenticalX(uh2Shape.Pin.X)
            Else
                isUh2 = True
            End If

            If uh3Shape IsNot Nothing Then
                uh3MidX = uh3Shape.Pin.X + uh3Shape.Width / 2
                turnPointX = Math.Max(turnPointX, uh3MidX)
                If isUh1 Then
                    ' A third unit keeps the row layout only if it shares the row's Y and differs
                    ' in X from both other units.
                    isUh1 = uh3Shape.Pin.IdenticalY(uh1Shape.Pin.Y) AndAlso Not uh3Shape.Pin.IdenticalX(uh1Shape.Pin.X) AndAlso
                    uh3Shape.Pin.IdenticalY(uh2Shape.Pin.Y) AndAlso Not uh3Shape.Pin.IdenticalX(uh2Shape.Pin.X)
                End If
                ' A third unit keeps the stack layout only if its Y differs from both other units.
                ' Otherwise it shares a row with one of them and the mixed branch handles it.
                If isUh2 Then
                    isUh2 = Not uh3Shape.Pin.IdenticalY(uh1Shape.Pin.Y) AndAlso Not uh3Shape.Pin.IdenticalY(uh2Shape.Pin.Y)
                End If
            End If

            ' Puts the bus 20 units right of the rightmost centre, rounded down to a multiple of
            ' 10. For example, a centre at 135 gives (155 \ 10) * 10 = 150.
            turnPointX = ((turnPointX + 20) \ 10) * 10
            ' Both lists are keyed by pin coordinate, so SortedList orders the units top to bottom
            ' or left to right. Within each branch the keys are distinct.
            If isUh2 Then
                uhShapeListVert.Add(uh1Shape.Pin.Y, uh1Shape)
                uhShapeListVert.Add(uh2Shape.Pin.Y, uh2Shape)
                If uh3Shape IsNot Nothing Then
                    uhShapeListVert.Add(uh3Shape.Pin.Y, uh3Shape)
                End If
            End If

            If isUh1 Then
                uhShapeListHotri.Add(uh1Shape.Pin.X, uh1Shape)
                uhShapeListHotri.Add(uh2Shape.Pin.X, uh2Shape)
                If uh3Shape IsNot Nothing Then
                    uhShapeListHotri.Add(uh3Shape.Pin.X, uh3Shape)
                End If
            End If

            If isUh2 Then
                ' Walks from the largest Y to the smallest. Each unit gets a stub from its centre,
                ' 10 below its pin, across to the bus. Every unit except the smallest-Y one also
                ' runs along the bus to the next unit's stub height.
                For index = uhShapeListVert.Count - 1 To 0 Step -1
                    Dim pointPair As New List(Of Point)
                    Dim uhShape As SdoShape = uhShapeListVert.Values(index)
                    Dim uhShapePoint As Integer = uhShape.Pin.X + uhShape.Width / 2

                    Dim otherPoint As Point = uhShape.Pin.ToPoint
                    otherPoint.Y += 10
                    otherPoint.X = uhShapePoint
                    pointPair.Add(otherPoint)

                    otherPoint.X = turnPointX
                    pointPair.Add(otherPoint)

                    ' Adds the vertical bus segment. For example, pins at Y 300 and 100 give
                    ' points (bus, 310) and (bus, 110), with the label at 310 - (310 - 110) / 2 =
                    ' 210.
                    If index > 0 Then
                        Dim preUhSHape As SdoShape = uhShapeListVert.Values(index - 1)
                        otherPoint = preUhSHape.Pin.ToPoint
                        otherPoint.Y += 10
                        otherPoint.X = turnPointX
                        pointPair.Add(otherPoint)

                        Dim uhLMY As Integer
                        uhLMY = pointPair.Item(1).Y - (pointPair.Item(1).Y - pointPair.Item(2).Y) / 2
                        Dim uhLineMarkPoint As New Point(pointPair.Item(1).X, uhLMY)
                        ' The label sits 5 to the right of the bus and is pinned at its left
                        ' middle, so it is centred on the vertical segment.
                        Dim uhText = drawWiringText(uhLineMarkPoint.X + 5, uhLineMarkPoint.Y, CtrlLineName(LineType.U3U4_Uh, AgeNumber.TypeNew), mainLayer, SpgDrawingConfig.ControlWire_U3U4, SdoShapePinTypes.LeftMiddle, False)
                        If mainLayer <> 520 Then
                            Dim data As New TubingSystem.U1U2TextData(uhText, _ts.ActiveFloorKey)
                            _ts.U1U2TextDataList.Add(data)
                        End If
                        ' Line marks are only collected here. They are drawn once, after all
                        ' branches, by drawingWiringAddDecorationLine.
                        createLineMark(uhLineMarkPoint, txLMPoints, LineMarkType.Vertical)
                    End If

                    uhPoints.Add(pointPair)
                Next

                ' All stubs and bus segments for the stack go to the drawing in a single call.
                drawingWiring(mainLayer, uhPoints, SpgDrawingConfig.ControlWire_U3U4, Nothing, InstDiagramViewOption.none, Nothing, False)

            ElseIf isUh1 Then
                ' Goes left to right. Each unit gets a riser: centre stub, a step right to a
                ' multiple of 10, then a drop to about the unit's half height. Every unit but the
                ' last also runs across to the next unit's riser.
                For index = 0 To uhShapeListHotri.Count - 1
                    Dim pointPair As New List(Of Point)
                    Dim uhShape As SdoShape = uhShapeListHotri.Values(index)
                    Dim uhShapePoint As Integer = uhShape.Pin.X + uhShape.Width / 2

                    Dim otherPoint As Point = uhShape.Pin.ToPoint
                    otherPoint.Y += 10
                    otherPoint.X = uhShapePoint
                    pointPair.Add(otherPoint)

                    otherPoint.X = ((uhShapePoint + 20) \ 10) * 10
                    pointPair.Add(otherPoint)
                    ' For example, a pin at (100, 200) with width 40 and height 60 gives a stub at
                    ' (120, 210), a step to ((140) \ 10) * 10 = 140, and a drop to ((210 + 30) \
                    ' 10) * 10 = 240.
                    Dim midPointY As Integer = ((otherPoint.Y + uhShape.Height / 2) \ 10) * 10
                    otherPoint.Y = midPointY
                    pointPair.Add(otherPoint)

                    If index < uhShapeListHotri.Count - 1 Then
                        Dim nextUhShape As SdoShape = uhShapeListHotri.Values(index + 1)
                        otherPoint = nextUhShape.Pin.ToPoint
                        ' The horizontal run ends at the next unit's centre + 20. This X is not
                        ' rounded, unlike the riser X that unit gets on its own iteration.
                        Dim nextUhShapeHafSlotX As Integer = otherPoint.X + uhShapeListHotri.Values(index + 1).Width / 2 + 20
                        otherPoint.X = nextUhShapeHafSlotX
                        otherPoint.Y = midPointY
                        pointPair.Add(otherPoint)
                        ' The label is placed halfway between this unit's centre and the end of
                        ' the run, and pinned at its left bottom so it sits above the line.
                        Dim uhLineMarkX As Integer = uhShapePoint + (nextUhShapeHafSlotX - uhShapePoint) / 2
                        Dim uhLineMarkPoint As New Point(uhLineMarkX, midPointY)

                        Dim uhText = drawWiringText(uhLineMarkPoint.X + 5, uhLineMarkPoint.Y, CtrlLineName(LineType.U3U4_Uh, AgeNumber.TypeNew), mainLayer, SpgDrawingConfig.ControlWire_U3U4, SdoShapePinTypes.LeftBottom, False)
                        If mainLayer <> 520 Then
                            Dim data As New TubingSystem.U1U2TextData(uhText, _ts.ActiveFloorKey)
                            _ts.U1U2TextDataList.Add(data)
                        End If
                        createLineMark(uhLineMarkPoint, txLMPoints, LineMarkType.Horizontal)
                    End If

                    uhPoints.Add(pointPair)
                Next

                drawingWiring(mainLayer, uhPoints, SpgDrawingConfig.ControlWire_U3U4, Nothing, InstDiagramViewOption.none, Nothing, False)
            Else
                Dim uh1 As SdoShape = Nothing
                Dim uh1pair As SdoShape = Nothing
                Dim singelS1 As SdoShape = Nothing
                If uh1Shape.Pin.IdenticalY(uh2Shape.Pin.Y) Then
                    singelS1 = uh3Shape
                    If uh1Shape.Pin.X < uh2Shape.Pin.X Then
                        uh1 = uh1Shape
                        uh1pair = uh2Shape
                    Else
                        uh1 = uh2Shape
                        uh1pair = uh1Shape
                    End If
                ElseIf uh1Shape.Pin.IdenticalY(uh3Shape.Pin.Y) Then
                    singelS1 = uh2Shape
                    If uh1Shape.Pin.X < uh3Shape.Pin.X Then
                        uh1 = uh1Shape
                        uh1pair = uh3Shape
                    Else
                        uh1 = uh3Shape
                        uh1pair = uh1Shape
                    End If
                ElseIf uh2Shape.Pin.IdenticalY(uh3Shape.Pin.Y) Then
                    singelS1 = uh1Shape
                    If uh2Shape.Pin.X < uh3Shape.Pin.X Then
                        uh1 = uh2Shape
                        uh1pair = uh3Shape
                    Else
                        uh1 = uh3Shape
                        uh1pair = uh2Shape
                    End If
                End If

                ' This guard fails when no two units share a Y. It also fails when there are only
                ' two units and they coincide, because singelS1 is then Nothing.
                If uh1 IsNot Nothing AndAlso uh1pair IsNot Nothing AndAlso singelS1 IsNot Nothing Then
                    Dim uh1Point As Point
                    Dim uhList As New List(Of Point)
                    Dim otherPoint As Point
                    Dim uh1MidY As Integer

                    uh1Point = uh1.Pin.ToPoint
                    uh1Point.X = uh1Point.X + uh1.Width / 2
                    uh1Point.Y = uh1Point.Y + 10
                    uhList.Add(uh1Point)

                    uh1Point.X += 20
                    uhList.Add(uh1Point)
                    ' Both risers in the pair drop to the same uh1MidY, which is worked out from
                    ' uh1's height, so the horizontal link between them is level.
                    uh1MidY = ((uh1Point.Y + uh1.Height / 2) \ 10) * 10
                    uh1Point.Y = uh1MidY
                    uhList.Add(uh1Point)

                    uhPoints.Add(uhList)

                    Dim uhlisPair As New List(Of Point)
                    Dim uh1pairPoint As Point

                    uh1pairPoint = uh1pair.Pin.ToPoint
                    uh1pairPoint.X = uh1pairPoint.X + uh1pair.Width / 2
                    uh1pairPoint.Y = uh1pairPoint.Y + 10
                    uhlisPair.Add(uh1pairPoint)

                    uh1pairPoint.X += 20
                    uhlisPair.Add(uh1pairPoint)
                    uh1pairPoint.Y = uh1MidY
                    uhlisPair.Add(uh1pairPoint)

                    uhPoints.Add(uhlisPair)

                    ' singleLine is the horizontal segment between the bottoms of the two risers
                    ' in the pair.
                    singleLine.Clear()
                    singleLine.Add(uh1Point)
                    singleLine.Add(uh1pairPoint)
                    uhPoints.Add(singleLine)

                    Dim uhLineMarkX As Integer
                    uhLineMarkX = uh1Point.X + (uh1pairPoint.X - uh1Point.X) / 2
                    Dim uhLineMarkPoint As New Point(uhLineMarkX, uh1MidY)
                    Dim uhText = drawWiringText(uhLineMarkPoint.X + 5, uhLineMarkPoint.Y, CtrlLineName(LineType.U3U4_Uh, AgeNumber.TypeNew), mainLayer, SpgDrawingConfig.ControlWire_U3U4, SdoShapePinTypes.LeftBottom, False)

                    If mainLayer <> 520 Then
                        Dim data As New TubingSystem.U1U2TextData(uhText, _ts.ActiveFloorKey)
                        _ts.U1U2TextDataList.Add(data)
                    End If
                    createLineMark(uhLineMarkPoint, txLMPoints, LineMarkType.Horizontal)

                    drawingWiring(mainLayer, uhPoints, SpgDrawingConfig.ControlWire_U3U4, Nothing, InstDiagramViewOption.none, Nothing, False)

                    ' The pair's wiring has already been drawn, so the lists are emptied to reuse
                    ' them for the single unit's connection.
                    uhPoints.Clear()
                    singleLine.Clear()

                    Dim uhTurnPoint As Point
                    Dim uhSinglelist As List(Of Point)

                    uhTurnPoint = singelS1.Pin.ToPoint
                    uhSinglelist = New List(Of Point)
                    uhTurnPoint.X = uhTurnPoint.X + singelS1.Width / 2
                    uhTurnPoint.Y = uhTurnPoint.Y + 10
                    uhSinglelist.Add(uhTurnPoint)

                    uhTurnPoint.X += 20
                    uhSinglelist.Add(uhTurnPoint)

                    ' The single unit's riser drops to the pair's link height rather than to its
                    ' own half height.
                    uhTurnPoint.Y = uh1MidY

                    uhSinglelist.Add(uhTurnPoint)
                    ' A riser left of the pair or right of it is extended to the nearest end of
                    ' the pair's link. A riser that falls between the two ends adds no extra
                    ' point.
                    If uhTurnPoint.X < uh1Point.X Then
                        uhSinglelist.Add(uh1Point)
                    ElseIf uhTurnPoint.X > uh1pairPoint.X Then
                        uhSinglelist.Add(uh1pairPoint)
                    End If
                    uhPoints.Add(uhSinglelist)

                    ' uhLineMarkX is reused here as a Y value: the midpoint of the single unit's
                    ' vertical drop, where the vertical line mark and its label go.
                    uhLineMarkX = uhSinglelist.Item(1).Y - (uhSinglelist.Item(1).Y - uhSinglelist.Item(2).Y) / 2
                    uhLineMarkPoint = New Point(uhSinglelist.Item(1).X, uhLineMarkX)
                    uhText = drawWiringText(uhLineMarkPoint.X + 5, uhLineMarkPoint.Y, CtrlLineName(LineType.U3U4_Uh, AgeNumber.TypeNew), mainLayer, SpgDrawingConfig.ControlWire_U3U4, SdoShapePinTypes.LeftMiddle, False)

                    If mainLayer <> 520 Then
                        Dim data As New TubingSystem.U1U2TextData(uhText, _ts.ActiveFloorKey)
                        _ts.U1U2TextDataList.Add(data)
                    End If
                    createLineMark(uhLineMarkPoint, txLMPoints, LineMarkType.Vertical)
                    drawingWiring(mainLayer, uhPoints, SpgDrawingConfig.ControlWire_U3U4, Nothing, InstDiagramViewOption.none, Nothing, False)
                End If
            End If
            ' The line marks collected in every branch are drawn once as decoration lines on the
            ' active floor. If no link was made, this step is skipped.
            If txLMPoints.Any Then
                drawingWiringAddDecorationLine(mainLayer, txLMPoints, SpgDrawingConfig.ControlWire_U3U4, _ts.ActiveFloorKey)
            End If
        End If
    End Sub
End Class
