' Builds the wiring polylines for a chain of shapes: one polyline for each consecutive pair in
' rootList, starting at index 1 (or 0 for ventilators), then a final polyline from the outdoor
' unit into the chain. For each row the run direction comes from the parity of its grid row
' number, flipped when the master's row is one of the dead-end rows. Each shape's direction, X, Y
' and run index are recorded as a WiringInformation, and a line mark is added to lineMarks for
' each segment. After the loop, that list fixes the outdoor entry's direction and X, which
' AutoWiringInformation uses for its detour or placement step, a vertical line and a finish line,
' all collected in LineItems.
Imports System.Drawing
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects

Partial Public Class AutoWiring

    ''' <summary>
    ''' Returns one List(Of Point) per polyline, and lineMarks gains one mark per pair plus one on
    ''' the outdoor drop. Any early return yields whatever lines exist so far, possibly none.
    ''' </summary>
    Private Function CreateLinesForLC(ByVal rootList As List(Of SdoShape), ByRef lineMarks As List(Of List(Of Point)), Optional ByVal isVentilator As Boolean = False) As List(Of List(Of Point))

        Dim lineList As New List(Of List(Of Point))
        ' Without a shape tagged OutdoorUnit there is nothing to anchor the outdoor route, so no
        ' lines are produced at all.
        If rootList.Where(Function(n) TypeOf n.Tag Is OutdoorUnit).Count = 0 Then
            Return lineList
        End If

        Dim wiringInformations As New List(Of WiringInformation)

        Dim isUp As Boolean = True
        Dim normalDirectionIndex As Integer = 0
        ' Ventilator chains start wiring at rootList(0); other chains skip index 0 and start at
        ' index 1. The isUp assignment here is overwritten at the first row test below.
        If isVentilator Then
            isUp = True
        Else
            normalDirectionIndex = 1
        End If

        ' Every later geometry query and all outdoor-route state (LinePoint, LineItems,
        ' LineFeedPosition) live in this one object, so it must be created before any point is
        ' normalized.
        Dim autoWiringInformation As New AutoWiringInformation(Me, rootList)
        If autoWiringInformation.IndoorShapes.Count = 0 Then
            Return lineList
        End If

        ' The last argument is True when the outdoor unit sits at the top or bottom end.
        Dim deadIndices As List(Of Integer) = GetDeadEndLineNo(autoWiringInformation.OutdoorBlockPoint, autoWiringInformation.MasterBlockPoint, autoWiringInformation.IsTopEnd_Ou Or autoWiringInformation.IsBottomEnd_Ou)
        ' Distinct indoor block Y values are sorted from largest to smallest, and masterIndex is
        ' the master's position in that order. It is -1 if the master's Y is not among them, in
        ' which case it cannot match a dead-end index.
        Dim masterIndex As Integer = autoWiringInformation.IndoorBlockPoints.GroupBy(Function(n) n.Y).OrderByDescending(Function(k) k.Key).Select(Function(k) k.Key).ToList().IndexOf(autoWiringInformation.MasterBlockPoint.Y)
        Dim isDeadEndMaster As Boolean = deadIndices.Contains(masterIndex)

        '***************** 室外機->ace->室内機の直前行 *****************
        Dim dic As Dictionary(Of Double, Integer) = GetGridRowNoList(rootList)

        ' Row parity picks the direction, and a dead-end master inverts it. For example, an even
        ' row gives Right unless the master is dead-end, and an odd row gives Left unless it is.
        ' The dictionary lookup requires the converted pin Y to be an exact key.
        isUp = dic(GetConvertBlockLineSdoPoint(rootList(normalDirectionIndex).Pin, False).Y) Mod 2 = 0
        If isUp Then
            isUp = Not isDeadEndMaster
        Else
            isUp = If(isDeadEndMaster, True, False)
        End If
        ' The first wired shape opens run 0. Later entries reuse or bump this run index.
        Dim info As New WiringInformation
        info.Y = GetConvertBlockLineSdoPoint(rootList(normalDirectionIndex).Pin, False).Y
        info.X = GetConvertBlockLineSdoPoint(rootList(normalDirectionIndex).Pin, False).X
        info.Vertical = 0
        info.Direction = If(isUp = True, RootingTypes.Right, RootingTypes.Left)
        If GetMaster(autoWiringInformation.IndoorShapes) Is rootList(normalDirectionIndex) Then info.IsMaster = True

        ' These three values track the current run, so consecutive entries with the same Y and
        ' same direction share one Vertical index.
        Dim currentLine As Integer = CType(info.Vertical, Integer)
        Dim currentDirection As RootingTypes = info.Direction
        Dim currentY As Double = info.Y
        wiringInformations.Add(info)

        Dim currentPoint As New Point

        ' Each pass draws from shape iLoop to shape iLoop+1, so the last shape is only ever an end
        ' point. A chain with a single wired shape yields no indoor lines.
        For iLoop As Integer = normalDirectionIndex To rootList.Count - 2
            Dim line As New List(Of Point)
            Dim indoorUnitShape As SdoShape = rootList(iLoop)
            Dim start As SdoPoint = GetConvertBlockLineSdoPoint(rootList(iLoop).Pin, True)
            Dim nextIndoorUnitShape As SdoShape = rootList(iLoop + 1)
            Dim nextEnding As SdoPoint = GetConvertBlockLineSdoPoint(rootList(iLoop + 1).Pin, True)

            ' Start point: pin X minus OffsetValue, at the shape's vertical middle (Height \ 2 is
            ' integer division). The end of each polyline lands on this same spot on the next
            ' shape, so consecutive polylines join.
            currentPoint.X = CInt(indoorUnitShape.Pin.X - autoWiringInformation.OffsetValue)
            currentPoint.Y = CInt(indoorUnitShape.Pin.Y + (indoorUnitShape.Height \ 2))
            line.Add(autoWiringInformation.NormalizationIndoorPoint(currentPoint))

            ' Same parity rule as above, applied to the start row (isUp) and to the next shape's
            ' row (nextIsUp, which sets the recorded direction).
            isUp = dic(start.Y) Mod 2 = 0
            If isUp Then
                isUp = Not isDeadEndMaster
            Else
                isUp = If(isDeadEndMaster, True, False)
            End If
            Dim nextIsUp As Boolean = dic(nextEnding.Y) Mod 2 = 0
            If nextIsUp Then
                nextIsUp = Not isDeadEndMaster
            Else
                nextIsUp = If(isDeadEndMaster, True, False)
            End If

            ' 前回と同様の配線？
            info = New WiringInformation
            info.Y = nextEnding.Y
            info.X = nextEnding.X
            info.Direction = If(nextIsUp = True, RootingTypes.Right, RootingTypes.Left)
            If GetMaster(autoWiringInformation.IndoorShapes) Is nextIndoorUnitShape Then info.IsMaster = True
            ' A new run starts whenever either the direction or the row Y changes. For example,
            ' Right at Y=400 followed by Right at Y=600 gives Vertical 0 then 1.
            If currentDirection = info.Direction AndAlso currentY = info.Y Then
                info.Vertical = currentLine
            Else
                currentLine += 1
                info.Vertical = currentLine
                currentDirection = info.Direction
                currentY = info.Y
            End If
            wiringInformations.Add(info)

            ' Picks the side of the 10-unit diagonal leaving the shape. On an up row only the
            ' first pair checks whether the shape is the master; later up-row pairs always step
            ' right, and down rows always step left.
            Dim direction As Boolean = True
            If isUp Then
                If iLoop = normalDirectionIndex Then
                    direction = (GetMaster(autoWiringInformation.IndoorShapes) Is indoorUnitShape)
                End If
            Else
                direction = False
            End If
            currentPoint.X += 10 * If(direction = True, 1, -1)
            currentPoint.Y += 10
            line.Add(autoWiringInformation.NormalizationIndoorPoint(currentPoint))

            ' Drops to the row's wiring lane, 155 units (200 - 45) below the start block Y.
            currentPoint.Y = start.Y + 200 - 45
            line.Add(autoWiringInformation.NormalizationIndoorPoint(currentPoint))

            Dim pos As Nullable(Of Point) = Nothing
            Dim posType As Boolean = False
            ' On the same row, the next leg simply heads toward the next shape's pin, and isUp now
            ' means "next shape is to the right".
            If start.Y = nextEnding.Y Then
                isUp = currentPoint.X < nextIndoorUnitShape.Pin.X
            Else
                ' Changing rows: the route first runs sideways to just past a 200-unit block edge
                ' beyond the furthest indoor block on that side, then drops to the next row's
                ' lane.
                Dim intTemp As Integer = currentPoint.X
                If isUp Then
                    Dim blockX As Double = 0
                    If intTemp > currentPoint.X Then
                        blockX = intTemp
                    Else
                        ' Takes the largest indoor block X to the right of the start. If no indoor
                        ' block point lies to the right of start.X, Max throws.
                        Dim xValue = autoWiringInformation.IndoorBlockPoints.Where(Function(n) n.X > start.X).Max(Function(i) i.X)
                        If currentPoint.X >= xValue Then
                            blockX = start.X
                        Else
                            blockX = xValue
                        End If
                    End If
                    ' Moves to the right edge of blockX's 200-unit block plus 39. For example,
                    ' blockX=450 gives (2+1)*200-1+40 = 639.
                    currentPoint.X = (Math.Truncate(blockX / 200) + 1) * 200 - 1 + 40
                    autoWiringInformation.NormalizationIndoorPoint(currentPoint)

                    ' Every earlier non-master Right entry at or right of the start is moved onto
                    ' that block edge (600 in the example), so the outdoor logic later sees the
                    ' shifted X.
                    For Each info In wiringInformations.Where(Function(n) n.Direction = RootingTypes.Right AndAlso n.IsMaster = False AndAlso n.X >= start.X)
                        info.X = (Math.Truncate(blockX / 200) + 1) * 200
                    Next
                Else
                    Dim blockX As Double = 0
                    If intTemp < currentPoint.X Then
                        blockX = intTemp
                    Else
                        ' Mirror of the right-hand case: the smallest indoor block X to the left
                        ' of the start. Min throws if none exists.
                        Dim xValue = autoWiringInformation.IndoorBlockPoints.Where(Function(n) n.X < start.X).Min(Function(i) i.X)
                        If currentPoint.X < xValue Then
                            blockX = start.X
                        Else
                            blockX = xValue
                        End If
                    End If
                    ' Moves to the left edge of blockX's block minus 41. For example, blockX=450
                    ' gives 2*200-1-40 = 359, and the entries below are set to 400.
                    currentPoint.X = Math.Truncate(blockX / 200) * 200 - 1 - 40
                    autoWiringInformation.NormalizationIndoorPoint(currentPoint)

                    For Each info In wiringInformations.Where(Function(n) n.Direction = RootingTypes.Left AndAlso n.IsMaster = False AndAlso n.X <= start.X)
                        info.X = Math.Truncate(blockX / 200) * 200
                    Next
                End If
                line.Add(autoWiringInformation.NormalizationIndoorPoint(currentPoint))

                ' The mark sits halfway down the vertical drop and is flagged Vertical. isUp is
                ' then flipped because the next row runs the opposite way.
                pos = New Point(currentPoint.X, currentPoint.Y - (currentPoint.Y - nextIndoorUnitShape.Pin.Y) / 2)
                posType = True
                currentPoint.Y = nextEnding.Y + 200 - 45
                line.Add(autoWiringInformation.NormalizationIndoorPoint(currentPoint))
                isUp = Not isUp
            End If
            If pos Is Nothing Then
                ' For a same-row leg, the mark sits halfway along the horizontal run and is
                ' flagged Horizontal.
                pos = New Point(currentPoint.X - (currentPoint.X - nextIndoorUnitShape.Pin.X) / 2, currentPoint.Y)
                posType = False
            End If

            Dim nextIndoorUnit_YAxix As Double = 0
            ' The approach height is 10 below the next shape's middle, so the closing diagonal
            ' lands exactly on the middle point.
            nextIndoorUnit_YAxix = nextIndoorUnitShape.Pin.Y + 10 + (nextIndoorUnitShape.Height \ 2)

            ' For the final pair, the approach side depends on whether the last shape is the
            ' master. Otherwise it is the opposite of the current isUp.
            Dim nextIndoorUnit_direction As Boolean = True
            If iLoop = rootList.Count - 2 Then
                nextIndoorUnit_direction = (GetMaster(autoWiringInformation.IndoorShapes) Is nextIndoorUnitShape)
            Else
                nextIndoorUnit_direction = Not isUp
            End If
            ' Vertical approach at the next pin X, shifted 10 toward the chosen side and offset
            ' like the start point.
            currentPoint.X = CInt(nextIndoorUnitShape.Pin.X + 10 * If(nextIndoorUnit_direction = True, 1, -1) - autoWiringInformation.OffsetValue)
            line.Add(autoWiringInformation.NormalizationIndoorPoint(currentPoint))

            currentPoint.Y = CInt(nextIndoorUnit_YAxix)
            line.Add(autoWiringInformation.NormalizationIndoorPoint(currentPoint))

            ' The closing diagonal undoes the 10-unit shift in both axes, ending at pin X minus
            ' OffsetValue and pin Y plus Height \ 2.
            currentPoint.X += 10 * If(nextIndoorUnit_direction = True, -1, 1)
            currentPoint.Y -= 10
            line.Add(autoWiringInformation.NormalizationIndoorPoint(currentPoint))
            lineList.Add(line)

            ' pos is set on both branches above, so every pair gets one mark.
            If pos IsNot Nothing Then
                Me.createLineMark(CType(pos, Point), lineMarks, CType(If(posType = True, LineMarkType.Vertical, LineMarkType.Horizontal), LineMarkType))
            End If
        Next

        Dim outDirectionType As AutoWiringInformation.LineFeedDirection = AutoWiringInformation.LineFeedDirection.Right
        ' The outdoor route starts 10 left of the outdoor pin, at the pin's own Y.
        autoWiringInformation.LinePoint.X = CInt(autoWiringInformation.OutdoorUnitShape.Pin.X - 10)
        autoWiringInformation.LinePoint.Y = CInt(autoWiringInformation.OutdoorUnitShape.Pin.Y)
        autoWiringInformation.LineItems.Add(autoWiringInformation.NormalizationOutdoorPoint(autoWiringInformation.LinePoint))

        'Outdoor Shape To Aces Shape
        Dim pos1 As Point = autoWiringInformation.LinePoint
        ' Drops to 35 above the outdoor block Y, clamped to 10 when that would be negative.
        autoWiringInformation.LinePoint.Y = CInt(autoWiringInformation.OutdoorBlockPoint.Y - 35)
        If autoWiringInformation.LinePoint.Y < 0 Then
            autoWiringInformation.LinePoint.Y = 10
        End If
        autoWiringInformation.LineItems.Add(autoWiringInformation.NormalizationOutdoorPoint(autoWiringInformation.LinePoint))

        ' pos1 is a copy of the starting point (Point is a structure). Moving it halfway toward
        ' the new LinePoint gives the drop's midpoint, where the mark shows the control wire
        ' count.
        pos1.X = CInt(pos1.X - (pos1.X - autoWiringInformation.LinePoint.X) / 2)
        pos1.Y = CInt(pos1.Y - (pos1.Y - autoWiringInformation.LinePoint.Y) / 2)
        CreateLineMarkForLC(pos1, lineMarks, _ts.GetLCOutdoorUnitControlWireCount())

        ' outputLine 右消し出す場合
        ' 'masterからoutline垂直の左側にoutlineより上に線があればoutlineの位置は左にある！'
        ' outputLine 左消し出す場合
        ' 'masterからoutline垂直の右側にoutlineより上に線があればoutlineの位置は右にある！'
        Dim info2 As New WiringInformation
        ' This outdoor entry borrows direction and position from the recorded wiring so the line
        ' feed joins the chain from a matching side.
        info2.Y = autoWiringInformation.OutdoorBlockPoint.Y
        Dim Wiring As WiringInformation = Nothing
        ' This takes the first entry in wiring order whose Y equals the outdoor block Y.
        If wiringInformations.Where(Function(n) n.Y = autoWiringInformation.OutdoorBlockPoint.Y).Count > 0 Then
            Wiring = wiringInformations.Where(Function(n) n.Y = autoWiringInformation.OutdoorBlockPoint.Y).First
            info2.Direction = Wiring.Direction
            info2.Vertical = Wiring.Vertical
            info2.X = Wiring.X
        Else
            'Outdoor全て直上の配線より下にある！
            If autoWiringInformation.OutdoorBlockPoint.Y > wiringInformations.Max(Function(n) n.Y) Then
                ' Sorting by the Boolean (Vertical = 0) in descending order puts run-0 entries
                ' first, so this is the first shape wired. The outdoor entry takes the opposite
                ' direction, with X at the matching extreme and Vertical at MinValue.
                Wiring = wiringInformations.OrderByDescending(Function(n) n.Vertical = 0).First
                Select Case Wiring.Direction
                    Case RootingTypes.Left
                        info2.Direction = RootingTypes.Right
                        info2.X = Double.MaxValue
                    Case RootingTypes.Right
                        info2.Direction = RootingTypes.Left
                        info2.X = Double.MinValue
                End Select
                info2.Vertical = Double.MinValue
            Else
                'Outdoor全て直下の部品より上にある！
                If autoWiringInformation.OutdoorBlockPoint.Y < wiringInformations.Min(Function(n) n.Y) Then
                    ' Same opposite-direction rule, based on the entry with the smallest Y.
                    Wiring = wiringInformations.OrderBy(Function(n) n.Y).First
                    Select Case Wiring.Direction
                        Case RootingTypes.Left
                            info2.Direction = RootingTypes.Right
                            info2.X = Double.MaxValue
                        Case RootingTypes.Right
                            info2.Direction = RootingTypes.Left
                            info2.X = Double.MinValue
                    End Select
                    info2.Vertical = Double.MinValue
                Else
                    ' Between the extremes, the outdoor entry copies direction and X from the
                    ' nearest entry with a larger Y. Vertical keeps its default.
                    If wiringInformations.Where(Function(n) n.Y > autoWiringInformation.OutdoorBlockPoint.Y).Count > 0 Then
                        Wiring = wiringInformations.Where(Function(n) n.Y > autoWiringInformation.OutdoorBlockPoint.Y).OrderBy(Function(n) n.Y).First
                    Else
                        Wiring = wiringInformations.Where(Function(n) n.Y <= autoWiringInformation.OutdoorBlockPoint.Y).OrderByDescending(Function(n) n.Y).First
                    End If
                    info2.Direction = Wiring.Direction
                    info2.X = Wiring.X
                End If
            End If
        End If
        ' Only this entry is flagged IsOutdoor here, so the lookup below reads info2's X as the
        ' line-feed position.
        info2.IsOutdoor = True
        wiringInformations.Add(info2)

        outDirectionType = info2.Direction
        ' The X values picked above (including MaxValue or MinValue) become the reference that the
        ' IsOverLineFeed and placement methods work from.
        autoWiringInformation.LineFeedPosition = wiringInformations.Where(Function(n) n.IsOutdoor).First.X

        Dim lineFeedDirectionType_Slave As AutoWiringInformation.LineFeedDirection

        ' The list holds at least the first entry plus info2 at this point. In practice the
        ' master's recorded direction decides the slave side.
        Select Case wiringInformations.Count
            Case 0
                Return lineList
            Case 1
                lineFeedDirectionType_Slave = wiringInformations.First.Direction
            Case Else
                Dim wiringInformations_Master As IEnumerable(Of WiringInformation) = wiringInformations.Where(Function(n) n.IsMaster)
                ' Without a master entry, the outdoor polyline in LineItems is never added, and
                ' only the indoor-to-indoor lines are returned.
                If wiringInformations_Master.Count = 0 Then Return lineList
                lineFeedDirectionType_Slave = wiringInformations_Master.First.Direction
        End Select

        ' Cases mix LineFeedDirection and RootingTypes members and match on enum value. A
        ' direction matching no case skips routing, but AddFinishLine still runs.
        Select Case outDirectionType
            Case AutoWiringInformation.LineFeedDirection.Left
                Select Case lineFeedDirectionType_Slave
                    Case AutoWiringInformation.LineFeedDirection.Left
                        ' Every branch checks placements in the same priority: same vertical, top
                        ' end, bottom end, same horizontal, left end, right end, then the default.
                        ' Each then adds the vertical line at Master_UpSide.
                        If autoWiringInformation.IsSameVertical_OuMu Then
                            ' When out and slave directions agree, an over-feed picks
                            ' SetLeftBestPosition and otherwise detours upper right. The
                            ' opposite-direction cases below swap these two choices.
                            If autoWiringInformation.IsOverLineFeed(outDirectionType, lineFeedDirectionType_Slave) Then
                                autoWiringInformation.SetLeftBestPosition()
                            Else
                                autoWiringInformation.DetourUpperRight()
                            End If

                        ElseIf autoWiringInformation.IsTopEnd_Ou Then
                            autoWiringInformation.DetourFromTop()

                        ElseIf autoWiringInformation.IsBottomEnd_Ou Then
                            autoWiringInformation.DetourUpperLeft()

                        ElseIf autoWiringInformation.IsSameHorizontal_OuMu Then
                            If autoWiringInformation.IsOverLineFeed(outDirectionType, lineFeedDirectionType_Slave) Then
                                autoWiringInformation.SetLeftBestPosition()
                            Else
                                ' Only in this Left/Left same-horizontal case is the upper-right
                                ' detour conditional on IsOverrunVerticalLine.
                                If autoWiringInformation.IsOverrunVerticalLine() Then
                                    autoWiringInformation.DetourUpperRight()
                                End If
                            End If

                        ElseIf autoWiringInformation.IsLeftEnd_Ou Then
                            ' At the left end, a horizontal line at Outdoor_LeftSide is added only
                            ' when IsOuLowerSideMu holds. Otherwise no detour is drawn before the
                            ' vertical line.
                            If autoWiringInformation.IsOuLowerSideMu Then
                                autoWiringInformation.AddHorizontalLine(autoWiringInformation.Outdoor_LeftSide, True)
                            End If

                        ElseIf autoWiringInformation.IsRightEnd_Ou Then
                            autoWiringInformation.DetourUpperRight_OuRightEnd()

                        Else
                            If autoWiringInformation.IsOverLineFeed(outDirectionType, lineFeedDirectionType_Slave) Then
                                autoWiringInformation.SetLeftBestPosition()
                            Else
                                autoWiringInformation.DetourUpperRight()
                            End If
                        End If
                        autoWiringInformation.AddVerticalLine(autoWiringInformation.Master_UpSide)

                    Case RootingTypes.Right
                        If autoWiringInformation.IsSameVertical_OuMu Then
                            If autoWiringInformation.IsOverLineFeed(outDirectionType, lineFeedDirectionType_Slave) Then
                                autoWiringInformation.DetourUpperRight()
                            Else
                                autoWiringInformation.SetLeftBestPosition()
                            End If

                        ElseIf autoWiringInformation.IsTopEnd_Ou Then
                            autoWiringInformation.DetourFromTop()

                        ElseIf autoWiringInformation.IsBottomEnd_Ou Then
                            autoWiringInformation.DetourUpperLeft()

                        ElseIf autoWiringInformation.IsSameHorizontal_OuMu Then
                            If autoWiringInformation.IsOverLineFeed(outDirectionType, lineFeedDirectionType_Slave) Then
                                autoWiringInformation.DetourUpperRight()
                            Else
                                autoWiringInformation.SetLeftBestPosition()
                            End If

                        ElseIf autoWiringInformation.IsLeftEnd_Ou Then
                            If autoWiringInformation.IsOuLowerSideMu Then
                                autoWiringInformation.AddHorizontalLine(autoWiringInformation.Outdoor_LeftSide, True)
                            End If

                        ElseIf autoWiringInformation.IsRightEnd_Ou Then
                            autoWiringInformation.DetourUpperRight_OuRightEnd()

                        Else
                            If autoWiringInformation.IsOverLineFeed(outDirectionType, lineFeedDirectionType_Slave) Then
                                autoWiringInformation.DetourUpperRight()
                            Else
                                autoWiringInformation.SetLeftBestPosition()
                            End If
                        End If
                        autoWiringInformation.AddVerticalLine(autoWiringInformation.Master_UpSide)
                End Select

            ' Mirror of the Left block for an outdoor entry running Right. The same-direction case
            ' is Right/Right below.
            Case RootingTypes.Right
                Select Case lineFeedDirectionType_Slave
                    Case AutoWiringInformation.LineFeedDirection.Left
                        If autoWiringInformation.IsSameVertical_OuMu Then
                            If autoWiringInformation.IsOverLineFeed(outDirectionType, lineFeedDirectionType_Slave) Then
                                autoWiringInformation.DetourUpperRight()
                            Else
                                autoWiringInformation.SetLeftBestPosition()
                            End If

                        ElseIf autoWiringInformation.IsTopEnd_Ou Then
                            autoWiringInformation.DetourFromTop()

                        ElseIf autoWiringInformation.IsBottomEnd_Ou Then
                            autoWiringInformation.DetourUpperLeft()

                        ElseIf autoWiringInformation.IsSameHorizontal_OuMu Then
                            If autoWiringInformation.IsOverLineFeed(outDirectionType, lineFeedDirectionType_Slave) Then
                                autoWiringInformation.DetourUpperRight()
                            Else
                                autoWiringInformation.SetLeftBestPosition()
                            End If

                        ElseIf autoWiringInformation.IsLeftEnd_Ou Then
                            If autoWiringInformation.IsOuLowerSideMu Then
                                autoWiringInformation.AddHorizontalLine(autoWiringInformation.Outdoor_LeftSide, True)
                            End If

                        ElseIf autoWiringInformation.IsRightEnd_Ou Then
                            autoWiringInformation.DetourUpperRight_OuRightEnd()

                        Else
                            If autoWiringInformation.IsOverLineFeed(outDirectionType, lineFeedDirectionType_Slave) Then
                                autoWiringInformation.DetourUpperRight()
                            Else
                                autoWiringInformation.SetLeftBestPosition()
                            End If
                        End If
                        autoWiringInformation.AddVerticalLine(autoWiringInformation.Master_UpSide)

                    Case RootingTypes.Right
                        If autoWiringInformation.IsSameVertical_OuMu Then
                            If autoWiringInformation.IsOverLineFeed(outDirectionType, lineFeedDirectionType_Slave) Then
                                autoWiringInformation.SetLeftBestPosition()
                            Else
                                autoWiringInformation.DetourUpperRight()
                            End If

                        ElseIf autoWiringInformation.IsTopEnd_Ou Then
                            autoWiringInformation.DetourFromTop()

                        ElseIf autoWiringInformation.IsBottomEnd_Ou Then
                            autoWiringInformation.DetourUpperLeft()

                        ElseIf autoWiringInformation.IsSameHorizontal_OuMu Then
                            If autoWiringInformation.IsOverLineFeed(outDirectionType, lineFeedDirectionType_Slave) Then
                                autoWiringInformation.SetLeftBestPosition()
                            Else
                                ' Unlike the Left/Left same-horizontal case, this detour is not
                                ' guarded by IsOverrunVerticalLine.
                                autoWiringInformation.DetourUpperRight()
                            End If

                        ElseIf autoWiringInformation.IsLeftEnd_Ou Then
                            If autoWiringInformation.IsOuLowerSideMu Then
                                autoWiringInformation.AddHorizontalLine(autoWiringInformation.Outdoor_LeftSide, True)
                            End If

                        ElseIf autoWiringInformation.IsRightEnd_Ou Then
                            autoWiringInformation.DetourUpperRight_OuRightEnd()

                        Else
                            If autoWiringInformation.IsOverLineFeed(outDirectionType, lineFeedDirectionType_Slave) Then
                                autoWiringInformation.SetLeftBestPosition()
                            Else
                                autoWiringInformation.DetourUpperRight()
                            End If
                        End If
                        autoWiringInformation.AddVerticalLine(autoWiringInformation.Master_UpSide)
                End Select
        End Select
        ' Closes the outdoor polyline after the detour and vertical segments so LineItems ends on
        ' the chain.
        autoWiringInformation.AddFinishLine()

        ' The outdoor route is always the last polyline in the result, after the indoor pairs in
        ' chain order.
        lineList.Add(autoWiringInformation.LineItems)
        Return lineList

    End Function

End Class
