' Draws the wiring leaders, line marks and red labels that tie flow selectors, shutoff valves and
' leak detector accessories into the AutoWiring drawing. drawFSInfo and drawFSIndoorUnit compute
' short polylines from a flow selector's or an indoor unit's pin and append them to the caller's
' lines list, together with a line mark and "key-port" text. drawShutoffValve walks the valves of
' one floor and copies each valve onto the decoration layer. It then calls drawShutoffValveLine
' and drawOptLeakDetectors for that valve. drawOptLeakDetectors creates the interface through
' DrawOptLeakDetectorIF, which is placed by getLeakDetectorIFPoint, before the detector, because
' the detector's placement receives the interface shape. All of them share _ts, decorationLayer,
' ldiSize, ABStr, IsVRF and the group offset points.
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports System.Collections.Generic
Imports System.Drawing
Imports ST.Common
Imports ST.SystemDrawing



Partial Public Class AutoWiring

    ''' <summary>
    ''' Builds one three-point leader from a flow selector's pin for port lineIndex of lineCount,
    ''' adds a line mark on its last leg and a red "key-port" label, then appends the leader to the
    ''' caller's lines. Leg lengths grow or shrink with lineIndex, so the leaders of successive
    ''' ports stay nested instead of crossing.
    ''' </summary>
    Private Sub drawFSInfo(ByVal lineIndex As Integer, _
                           ByVal lineCount As Integer, _
                           ByVal flowSelectorInstance As FlowSelector, _
                           ByVal targetLayer As ReservedLayerKeys, _
                           ByRef lines As List(Of List(Of Point)), _
                           ByVal isReport As Boolean, _
                           ByVal portNum As Integer)
        Dim fsCenter As Point = flowSelectorInstance.Shape.Pin.ToPoint

        Dim nLine As New List(Of Point)

        Dim fsPart As Point
        Dim lineMarkPoint As Point
        Dim oLinMarkDirect As LineMarkType = LineMarkType.Horizontal


        ' This mutates the flow selector itself: an unset direction is stored as down, so later
        ' reads of Direction also see down.
        If flowSelectorInstance.Direction = FlowSelectorDirectionKeys.none Then flowSelectorInstance.Direction = FlowSelectorDirectionKeys.down

        ' VB "/" is floating division, so odd counts give half steps. With lineCount 2, index 0
        ' gives -5 and index 1 gives 5. With lineCount 3, the three ports get -10, 0 and 10.
        Dim yIndoorOffset As Decimal = ((-lineCount / 2 + 1 + lineIndex) * 10) - 5
        Dim xOffset As Decimal = ((flowSelectorInstance.Shape.Width) / 2) - 3
        ' Simplifies to (lineCount/2 - lineIndex - 1) * 10. For lineCount 2 this is 0 for index 0
        ' and -10 for index 1, which spaces the side exits ten units apart.
        Dim yOffset As Decimal = ((-lineCount / 2) + lineCount - lineIndex - 1) * 10

        Dim wireText As String = String.Format("{0}-{1}", flowSelectorInstance.Key, portNum)

        Select Case flowSelectorInstance.Direction
            Case FlowSelectorDirectionKeys.down
                ' Starts 10 past the pin in Y, spread sideways by yIndoorOffset. Both legs use 10
                ' * (lineCount - lineIndex), so with lineCount 2 port 0 runs 20 and 20 while port
                ' 1 runs 10 and 10.
                fsPart = (fsCenter + New Point(Convert.ToInt32(yIndoorOffset), 10))

                nLine.Add(fsPart)

                fsPart.Y += (10 * (lineCount - lineIndex))

                nLine.Add(fsPart)

                ' The mark belongs on the second leg: it starts at the corner and is moved halfway
                ' toward the end point once that is known.
                lineMarkPoint = fsPart
                oLinMarkDirect = LineMarkType.Horizontal

                fsPart.X += 10 * (lineCount - lineIndex)

                nLine.Add(fsPart)
                lineMarkPoint.X += (fsPart.X - lineMarkPoint.X) / 2

                drawWiringText(fsPart.X + 10, fsPart.Y + 10, _
                               wireText, targetLayer, Color.Red)
            Case FlowSelectorDirectionKeys.up
                ' Reflected through the pin compared with the down case, and 13 off in Y. Here
                ' both legs use 10 * (lineIndex + 1), so port 0 gets the shortest leader.
                fsPart = (fsCenter - New Point(Convert.ToInt32(yIndoorOffset), 13))

                nLine.Add(fsPart)

                fsPart.Y -= 10 * (lineIndex + 1)

                nLine.Add(fsPart)

                lineMarkPoint = fsPart
                oLinMarkDirect = LineMarkType.Horizontal

                fsPart.X += 10 * (lineIndex + 1)

                nLine.Add(fsPart)
                lineMarkPoint.X += (fsPart.X - lineMarkPoint.X) / 2

                drawWiringText(fsPart.X + 10, fsPart.Y + 10, _
                               wireText, targetLayer, Color.Red)
            Case FlowSelectorDirectionKeys.left '2015/03/05 
                ' Leaves the shape's side at half its width less 3, at the port's yOffset plus 5.
                ' The X leg is 10 * (lineIndex + 1) and the Y leg is one step longer, 10 *
                ' (lineIndex + 2), so the mark is vertical.
                fsPart = (fsCenter + New Point(Convert.ToInt32(xOffset), Convert.ToInt32(yOffset + 5)))

                nLine.Add(fsPart)

                fsPart.X += 10 * (lineIndex + 1)

                nLine.Add(fsPart)

                lineMarkPoint = fsPart
                oLinMarkDirect = LineMarkType.Vertical

                fsPart.Y += 10 * (lineIndex + 2)

                nLine.Add(fsPart)
                lineMarkPoint.Y += (fsPart.Y - lineMarkPoint.Y) / 2

                ' The label sits just before the leader's end in X and passes isReport on to the
                ' vertical text routine.
                drawWiringVerticalText(fsPart.X - (10 / 1.5), fsPart.Y, wireText, targetLayer, Color.Red, isReport)
            Case FlowSelectorDirectionKeys.right '2015/03/05
                ' Reflected through the pin compared with the left case; both legs use 10 *
                ' (lineCount - lineIndex).
                fsPart = (fsCenter - New Point(Convert.ToInt32(xOffset), Convert.ToInt32(yOffset + 5)))

                nLine.Add(fsPart)

                fsPart.X -= 10 * (lineCount - lineIndex)

                nLine.Add(fsPart)

                lineMarkPoint = fsPart
                oLinMarkDirect = LineMarkType.Vertical

                fsPart.Y += 10 * (lineCount - lineIndex)

                nLine.Add(fsPart)
                lineMarkPoint.Y += (fsPart.Y - lineMarkPoint.Y) / 2

                drawWiringVerticalText(fsPart.X - (10 / 1.7), fsPart.Y, wireText, targetLayer, Color.Red, isReport)
        End Select

        ' The mark takes the type chosen in the matched case, and the leader is appended after its
        ' mark.
        createLineMark(lineMarkPoint, lines, oLinMarkDirect)
        lines.Add(nLine)
    End Sub
    '2013/01/22

    '2015/04/23
    Private Sub drawFSIndoorUnit(ByVal lineIndex As Integer, _
                                 ByVal flowSelectorInstance As FlowSelector, _
                                 ByVal targetLayer As ReservedLayerKeys, _
                                 ByRef lines As List(Of List(Of Point)), _
                                 ByVal floorKey As Integer, ByVal portNum As Integer)
        ' Draws the leader from the indoor unit reached through the flow selector's output at
        ' lineIndex, labelled ABStr and "key-port", only when that unit is on floorKey. Every
        ' early Exit Sub leaves lines unchanged, and a non-tube output draws nothing.
        Dim nLine As New List(Of Point)

        Dim indoorPart, linePart As Point

        Dim outItem = flowSelectorInstance.OutItems(lineIndex)

        If TypeOf outItem Is Tube Then
            Dim nTube As Tube = outItem
            ' When the tube leaves the flow selector, the unit comes from its first downstream
            ' item. Otherwise the tube's first upstream item must be an indoor unit.
            If nTube.InItems.Contains(flowSelectorInstance) Then
                If nTube.OutItems.Count <= 0 Then Exit Sub

                Select Case getObjectType(nTube.OutItems(0))
                    Case ObjectTypeKeys.none
                        Exit Sub

                    ' The tube leads straight to an indoor unit, which is used only when its floor
                    ' matches.
                    Case ObjectTypeKeys.室内機
                        Dim indoor As IndoorUnit = nTube.OutItems(0)
                        If indoor.FloorKey <> floorKey Then Exit Sub '如果之前選擇的是indoor出來的話就畫indoor

                        indoorPart = indoor.Shape.Pin.ToPoint

                        '2014/05/02
                    Case Else
                        ' The first downstream item is not an indoor unit itself, so the
                        ' candidates are the indoor units connected below the tube.
                        Dim indoorUnits = _ts.Connection.GetBottomConnectedIndoorUnits(nTube)
                        If 0 < indoorUnits.Count Then
                            ' Keyed by pin X, so enumeration starts at the smallest X. For equal
                            ' X, only the unit with the larger pin Y is kept. For example, units
                            ' at (100,50), (100,80) and (60,40) leave (60,40) first and (100,80)
                            ' second.
                            Dim indoords As New SortedDictionary(Of Double, IndoorUnit)
                            For Each iu In indoorUnits
                                Dim fk = iu.FloorKey
                                Select Case iu.GroupControl
                                    Case GroupControlStats.None, GroupControlStats.Individual, GroupControlStats.Header : If IsNothing(iu.Shape) Then Continue For
                                        If indoords.ContainsKey(iu.Shape.Pin.X) Then
                                            If indoords(iu.Shape.Pin.X).Shape.Pin.Y < iu.Shape.Pin.Y Then indoords(iu.Shape.Pin.X) = iu
                                        Else
                                            indoords.Add(iu.Shape.Pin.X, iu)
                                        End If
                                    ' Followers count only when no header or individual unit is
                                    ' among the candidates. Units without a shape are skipped in
                                    ' both branches, and other group-control states are ignored.
                                    Case GroupControlStats.Follwer
                                        Dim aaa = indoorUnits
                                        If aaa.Where(Function(ckIU) _
                                                         ckIU.GroupControl = GroupControlStats.Header _
                                                         OrElse ckIU.GroupControl = GroupControlStats.Individual).Count _
                                            <= 0 Then
                                            If IsNothing(iu.Shape) Then Continue For
                                            If indoords.ContainsKey(iu.Shape.Pin.X) Then
                                                If indoords(iu.Shape.Pin.X).Shape.Pin.Y < iu.Shape.Pin.Y Then indoords(iu.Shape.Pin.X) = iu
                                            Else
                                                indoords.Add(iu.Shape.Pin.X, iu)
                                            End If
                                        End If
                                End Select
                            Next

                            If indoords.Count = 0 Then Exit Sub

                            ' The floor check applies only to this single leftmost candidate.
                            Dim indoor As IndoorUnit = indoords.First.Value
                            If indoor.FloorKey <> floorKey Then Exit Sub '如果之前選擇的是indoor出來的話就畫indoor

                            indoorPart = indoor.Shape.Pin.ToPoint
                        Else
                            Exit Sub
                        End If
                        'End

                End Select

            Else
                ' This upstream path takes the unit's pin without any floor check.
                If nTube.InItems.Count <= 0 OrElse Not TypeOf nTube.InItems(0) Is IndoorUnit Then Exit Sub

                indoorPart = DirectCast(nTube.InItems(0), IndoorUnit).Shape.Pin.ToPoint
            End If

            'vrf begin

            If IsVRF Then
                ' Traced with pin (x, y), the VRF path yields (x, y+5), (x-30, y-20), (x-60,
                ' y-20). The other path yields (x-20, y-20), (x-30, y-30), (x-60, y-30).
                Dim tempY = indoorPart.Y
                indoorPart.Y += 5
                nLine.Add(indoorPart)
                indoorPart.Y = tempY - 5
                indoorPart.X -= 20
            Else
                indoorPart.X -= 20
                indoorPart.Y -= 20

                nLine.Add(indoorPart) '加入左下角錯誤的
            End If
            ' linePart keeps the first bend so the slash mark can be centred on the diagonal leg
            ' of the non-VRF path; VRF never reads it.
            linePart = indoorPart

            If IsVRF Then
                indoorPart.X -= 10
                indoorPart.Y -= 15

                nLine.Add(indoorPart) '左斷線下方連結線
            Else
                indoorPart.X -= 10
                indoorPart.Y -= 10

                nLine.Add(indoorPart) '左斷線下方連結線
            End If
            'vrf end

            If Not IsVRF Then
                ' With the non-VRF trace above, the slash lands at (x-25, y-25).
                linePart.X += (indoorPart.X - linePart.X) / 2
                linePart.Y += (indoorPart.Y - linePart.Y) / 2
                createLineMark(linePart, lines, LineMarkType.Slash)
            End If

            indoorPart.X -= 30
            nLine.Add(indoorPart)

            If IsVRF Then

                ' The VRF mark sits 10 in from the end of the final leg, at (x-50, y-20) in the
                ' trace above.
                createLineMark(New Point(indoorPart.X + 10, indoorPart.Y), lines, LineMarkType.Horizontal)


                ' VRF stacks both labels 15 and 25 past the last leg's Y. The non-VRF labels go 10
                ' past it and on it.
                Dim y As Double = indoorPart.Y + 15
                drawWiringText(indoorPart.X + 10 + 5, y, ABStr, targetLayer, Color.Red)
                drawWiringText(indoorPart.X + 10, y + 10, String.Format("{0}-{1}", flowSelectorInstance.Key, portNum), targetLayer, Color.Red)
            Else
                drawWiringText(indoorPart.X + 10, indoorPart.Y + 10, ABStr, targetLayer, Color.Red)
                drawWiringText(indoorPart.X, indoorPart.Y, String.Format("{0}-{1}", flowSelectorInstance.Key, portNum), targetLayer, Color.Red)
            End If
            ' The leader is appended only after all its marks and labels, and only inside the tube
            ' branch.
            lines.Add(nLine)
        End If
    End Sub

    '2015/05/29 add
    Private Sub drawShutoffValve(ByVal targetLayer As ReservedLayerKeys, _
                                 ByRef lines As List(Of List(Of Point)), _
                                 ByVal floorkey As Integer)
        ' For each valve on floorkey that has a shape, this places a move-locked copy of its image
        ' and name text on the decoration layer, draws its icons, wires it to one connected indoor
        ' unit and attaches its leak detector accessories.
        Dim svLayer As Integer = decorationLayer

        For Each svInstance In _ts.ShutoffValves.Where(Function(sv) sv.FloorKey = floorkey)
            If IsNothing(svInstance.Shape) Then Continue For

            '將新的固定在同個contrl center，無法移動
            Dim sdoShape As SdoImageShape = _ts.SdoPage.Shapes.AddImage(svInstance.Shape.Pin, _
                                             svInstance.Shape.Image)
            ' The tag ties the copy back to the valve, and size and pin type are taken from the
            ' source shape so the copy matches it.
            sdoShape.Tag = svInstance
            sdoShape.Width = svInstance.Shape.Width
            sdoShape.Height = svInstance.Shape.Height
            sdoShape.PinType = svInstance.Shape.PinType
            sdoShape.MoveLocked = True
            sdoShape.LayerKey = svLayer
            sdoShape.Refresh()

            If Not IsNothing(svInstance.NameText) Then
                ' addShapeCopy yields several shapes; each one is moved to the same layer and
                ' locked.
                For Each item In _ts.SdoPage.Shapes.addShapeCopy(svInstance.NameText.Shape)
                    item.LayerKey = svLayer
                    item.MoveLocked = True
                    item.Refresh()
                Next
            End If

            ' The copied shape is passed in so the icons are placed against it rather than the
            ' source.
            _ts.Drawing.DrawFsSvIcons(Nothing, svInstance, svLayer, False, sdoShape)


            '畫內部連結線
            If svInstance.OutItems.Count > 0 AndAlso TypeOf svInstance.OutItems(0) Is Tube Then
                Dim tube As Tube = svInstance.OutItems(0)

                ' Units without a shape are dropped before ordering, so the chosen shape is never
                ' Nothing. The target is the unit with the largest pin Y, with ties broken by the
                ' smallest X.
                Dim indoorUnits = _ts.Connection.GetBottomConnectedIndoorUnits(tube).Where(Function(iu) Not IsNothing(iu.Shape))
                If indoorUnits.Any() Then _
                    drawShutoffValveLine(targetLayer, svInstance, indoorUnits.OrderByDescending(Function(item) item.Shape.Pin.Y).ThenBy(Function(item) item.Shape.Pin.X).First.Shape)
            End If

            If Not IsNothing(svInstance.Shape) Then
                ' Leak detector marks go into the caller's lines, while drawShutoffValveLine draws
                ' its own list.
                drawOptLeakDetectors(svInstance.Shape, targetLayer, svInstance.HasLeakDetectorInterface, svInstance.HasLeakDetector, svInstance.HasLDIFBatteryKit, lines)
            End If

        Next
    End Sub

    'create shutoff valve line
    Private Sub drawShutoffValveLine(ByVal targetLayer As ReservedLayerKeys, _
                                        ByVal shutoffValveInstance As ShutoffValve, _
                                        ByVal indoorShape As SdoShape)
        ' Draws two labelled leaders, one ending beside the indoor unit and one leaving the valve,
        ' each marked halfway along its last leg and labelled ABStr and "SV:key". Both go into a
        ' local list, which createLineMark also receives, and are drawn in one drawingWiring call
        ' on decorationLayer, while the labels go to targetLayer.
        If IsNothing(shutoffValveInstance) OrElse IsNothing(shutoffValveInstance.Shape) OrElse IsNothing(indoorShape) Then Exit Sub

        Dim nLine As New List(Of Point)
        Dim nWireText, lineMarkPoint As Point
        Dim svName As String = String.Format("SV:{0}", shutoffValveInstance.Key)
        Dim lines As New List(Of List(Of Point))

        'vrf begin

        nWireText = indoorShape.Pin.ToPoint
        ' The first two points step away from the indoor pin by the group offset, then by a third
        ' of the slash offset in X and half of it in Y.
        nWireText.X -= _groupOffsetPoint.X
        nWireText.Y += (_groupOffsetPoint.Y / 2)
        nLine.Add(nWireText)
        nWireText.X -= (_groupSlashPoint.X / 3)
        nWireText.Y += (_groupSlashPoint.Y / 2)
        nLine.Add(nWireText)
        lineMarkPoint = nWireText

        nWireText.X = Math.Floor(indoorShape.Pin.X / 200) * 200 + 10
        nWireText.X = indoorShape.Pin.X - 50

        ' This Y equals the second point's Y, so the final leg is horizontal and ends at the
        ' indoor pin X minus 50.
        nWireText.Y = indoorShape.Pin.Y + (_groupOffsetPoint.Y / 2) + (_groupSlashPoint.Y / 2)

        nLine.Add(nWireText)
        lineMarkPoint.X += (nWireText.X - lineMarkPoint.X) / 2
        createLineMark(lineMarkPoint, lines)
        ' ABStr goes 12 past the mark in Y and the valve name sits on the mark itself; the second
        ' leader repeats this layout.
        drawWiringText(lineMarkPoint.X, lineMarkPoint.Y + 12, ABStr, targetLayer, Color.Red)
        drawWiringText(lineMarkPoint.X, lineMarkPoint.Y, svName, targetLayer, Color.Red)
        lines.Add(nLine)
        'vrf end


        nLine = New List(Of Point)
        Dim linewirePoint = shutoffValveInstance.Shape.Pin.ToPoint
        ' The leader starts half the valve's height from its pin, then steps by (10, 25).
        linewirePoint.Y += shutoffValveInstance.Shape.Height / 2
        nWireText = linewirePoint
        nLine.Add(nWireText)
        nWireText.X += 10
        nWireText.Y += 25

        nLine.Add(nWireText)
        lineMarkPoint = nWireText
        ' Snaps the end to the next multiple of 200 above the start X, capped at 50 beyond it. A
        ' start of 130 gives 200, capped to 180. A start of 170 gives 200 and stays. A start of
        ' exactly 200 gives 400, capped to 250.
        nWireText.X = (Math.Floor(linewirePoint.X / 200) + 1) * 200
        If nWireText.X - linewirePoint.X > 50 Then
            nWireText.X = linewirePoint.X + 50
        End If
        nLine.Add(nWireText)
        lineMarkPoint.X += (nWireText.X - lineMarkPoint.X) / 2
        createLineMark(lineMarkPoint, lines)
        drawWiringText(lineMarkPoint.X, lineMarkPoint.Y + 12, ABStr, targetLayer, Color.Red)
        drawWiringText(lineMarkPoint.X, lineMarkPoint.Y, svName, targetLayer, Color.Red)

        lines.Add(nLine)

        drawingWiring(decorationLayer, lines, Drawing.Color.Red, Nothing, InstDiagramViewOption.none, Nothing, False)
    End Sub


    '2015/08/11
    Private Sub drawOptLeakDetectors(ByVal ownerShape As SdoShape,
                                     ByVal targetLayer As ReservedLayerKeys,
                                     ByVal drawLdIF As Boolean, ByVal drawLd As Boolean, ByVal drawBtKit As Boolean,
                                     ByRef lines As List(Of List(Of Point)))

        ' Creates the interface and/or detector shapes for ownerShape, then draws one red wire
        ' joining them to the owner, a line mark and an ABStr label at wirePoint. The interface
        ' comes first because its shape, or Nothing, is handed to drawOptLeakDetector.
        Dim indoorOptLdiShape As SdoShape = Nothing

        Dim flowSelectorOptLdShape As SdoShape = Nothing

        If drawLdIF Then
            indoorOptLdiShape = DrawOptLeakDetectorIF(ownerShape, targetLayer, drawBtKit)
            indoorOptLdiShape.Refresh() '2014/05/21
        End If

        If drawLd Then
            flowSelectorOptLdShape = drawOptLeakDetector(ownerShape, indoorOptLdiShape, targetLayer)
            flowSelectorOptLdShape.Refresh() '2014/05/21
        End If

        '2014/05/05 prepare one leak for the flowSelector if need
        Dim leakUsed As SdoShape = indoorOptLdiShape
        ' The wire's first target is the interface when present, otherwise the detector. With
        ' neither, nothing more is drawn.
        If IsNothing(leakUsed) Then leakUsed = flowSelectorOptLdShape

        '2014/05/27 use in report
        If Not IsNothing(leakUsed) Then
            Dim wire As New List(Of Point)

            Dim wirePoint As Point
            If TypeOf ownerShape.Tag Is IndoorUnit Then '2014/05/05
                ' For an indoor owner, a centre of (100, 200) and an interface centre of (60, 230)
                ' give the points (80, 205), (60, 205), (60, 230), with the label at (70, 205),
                ' halfway along the first leg.
                wirePoint = New Point(ownerShape.RectRegion.Center.X, ownerShape.RectRegion.Center.Y)
                wirePoint.X -= 20 '五個中的第一個
                wirePoint.Y += 5
                wire.Add(New Point(wirePoint))

                wirePoint.X = leakUsed.RectRegion.Center.X
                wire.Add(New Point(wirePoint))

                wirePoint.Y = leakUsed.RectRegion.Center.Y
                wire.Add(New Point(wirePoint))

                If drawLdIF Then
                    If drawLd Then
                        ' With both accessories, the second run starts 10 before wire(1) in X on
                        ' the same Y, crosses to the detector's centre X and then reaches its
                        ' centre Y. These points follow the interface end in the same list.
                        wirePoint = New Point(wire(1))
                        wirePoint.X -= 10
                        wire.Add(New Point(wirePoint))

                        wirePoint.X = flowSelectorOptLdShape.RectRegion.Center.X
                        wire.Add(New Point(wirePoint))

                        wirePoint.Y = flowSelectorOptLdShape.RectRegion.Center.Y
                        wire.Add(New Point(wirePoint))
                    End If
                End If

                wirePoint = New Point(wire(0).X + ((wire(1).X - wire(0).X) / 2), wire(0).Y)
            ElseIf drawLdIF Then

                ' Other owners get a wire only when both accessories exist. It runs from the
                ' interface centre, to 10 left of it at the owner's centre Y plus 5, across to the
                ' detector's X and then to its centre Y, with the label halfway along the
                ' horizontal leg.
                If drawLd Then
                    wirePoint = New Point(indoorOptLdiShape.RectRegion.Center.ToPoint)
                    wire.Add(New Point(wirePoint))

                    wirePoint.Y = ownerShape.RectRegion.Center.Y + 5
                    wirePoint.X -= 10
                    wire.Add(New Point(wirePoint))

                    wirePoint.X = flowSelectorOptLdShape.RectRegion.Center.X
                    wire.Add(New Point(wirePoint))

                    wirePoint.Y = flowSelectorOptLdShape.RectRegion.Center.Y
                    wire.Add(New Point(wirePoint))
                    wirePoint = New Point(wire(1).X + ((wire(2).X - wire(1).X) / 2), wire(1).Y)
                End If
            End If

            ' Skips the cases that added no points, such as a non-indoor owner with only one
            ' accessory.
            If wire.Any Then
                Dim style = New List(Of List(Of Point)) From {wire}

                drawingWiring(targetLayer, style, Color.Red)
                '2014/05/24
                createLineMark(wirePoint, lines)
                '2014/06/02 fix some line mark can' todo wiring text be convert to shape -S-
                Dim tmpStr As SdoShape = drawWiringText(wirePoint.X, wirePoint.Y, ABStr, targetLayer, Color.Red)
                tmpStr.PinType = SdoShapePinTypes.RightBottom
                tmpStr.Refresh()
                '2014/06/02 fix some line mark can' todo wiring text be convert to shape -E-
            End If

        End If
    End Sub
    ''' <summary>
    ''' Adds the interface image at getLeakDetectorIFPoint with its longer side scaled to ldiSize
    ''' and tags it with an accessory icon naming its owner. When drawBtKit is set, it also adds a
    ''' battery kit image at X1, five short of Y2. It returns the interface shape.
    ''' </summary>
    Public Function DrawOptLeakDetectorIF(ByVal ownerShape As SdoShape,
                                  ByVal targetlayer As ReservedLayerKeys,
                                  ByVal drawBtKit As Boolean) As SdoShape
        Dim getShape = getLeakDetectorIFPoint(ownerShape)

        Dim ldiImage As Image = _ts.Document.ImageManager.GetImage("TCB-LDA1UPE")

        Dim ldiShape As SdoImageShape = _ts.SdoPage.Shapes.AddImage(getShape, ldiImage, targetlayer)
        ldiShape.PinType = SdoShapePinTypes.LeftTop

        ' A 40 by 20 image with ldiSize 30 becomes 30 by 15. A square image takes the else branch
        ' and becomes ldiSize by ldiSize.
        If ldiImage.Width > ldiImage.Height Then

            ldiShape.Width = ldiSize
            ldiShape.Height = ldiSize * (ldiImage.Height / ldiImage.Width)

        Else
            ldiShape.Height = ldiSize
            ldiShape.Width = ldiSize * (ldiImage.Width / ldiImage.Height)
        End If

        ' Owners other than an indoor unit, a flow selector or a shutoff valve leave Tag unset;
        ' the battery kit below follows the same rule.
        If TypeOf ownerShape.Tag Is IndoorUnit Then '2014/05/05
            Dim ldiTitle As New IuAccIcon
            ldiTitle.OwnerIU = ownerShape.Tag
            ldiTitle.Type = IuAccType.Iu_LeacDetectorInterface
            ldiShape.Tag = ldiTitle

        ElseIf TypeOf ownerShape.Tag Is FlowSelector Then '2015/05/29
            Dim ldiTitle As New FsSvAccIcon
            ldiTitle.OwnerFS = ownerShape.Tag
            ldiTitle.Type = FsSvAccType.LeakDetectorInterface
            ldiShape.Tag = ldiTitle

        ElseIf TypeOf ownerShape.Tag Is ShutoffValve Then '2015/05/29
            Dim ldiTitle As New FsSvAccIcon
            ldiTitle.OwnerSV = ownerShape.Tag
            ldiTitle.Type = FsSvAccType.LeakDetectorInterface
            ldiShape.Tag = ldiTitle

        End If

        If drawBtKit Then
            ' Refreshed before RectRegion is read, since the kit's position is computed from that
            ' region.
            ldiShape.Refresh()
            Dim lck As New SdoPoint(ldiShape.RectRegion.X1, ldiShape.RectRegion.Y2 - 5)
            Dim lckImage As Image = My.Resources.d_battery
            Dim lckShape As SdoImageShape = _ts.SdoPage.Shapes.AddImage(lck, lckImage, targetlayer)
            ' The kit has a fixed size of 10 by 10 and is locked against moving and resizing.
            lckShape.Width = 10
            lckShape.Height = 10
            lckShape.PinType = SdoShapePinTypes.LeftBottom
            lckShape.MoveLocked = True
            lckShape.SizeLocked = True

            If TypeOf ownerShape.Tag Is IndoorUnit Then '2014/05/05
                Dim lckTitle As New IuAccIcon
                lckTitle.OwnerIU = ownerShape.Tag
                lckTitle.Type = IuAccType.Iu_BatteryKit
                lckShape.Tag = lckTitle
            ElseIf TypeOf ownerShape.Tag Is FlowSelector Then
                '2015/05/29 add -S-
                Dim lckTitle As New FsSvAccIcon
                lckTitle.OwnerFS = ownerShape.Tag
                lckTitle.Type = FsSvAccType.BatteryKit
                lckShape.Tag = lckTitle
                '2015/05/29 add -E-
            ElseIf TypeOf ownerShape.Tag Is ShutoffValve Then
                '2015/05/29 add -S-
                Dim lckTitle As New FsSvAccIcon
                lckTitle.OwnerSV = ownerShape.Tag
                lckTitle.Type = FsSvAccType.BatteryKit
                lckShape.Tag = lckTitle
                '2015/05/29 add -E-
            End If

            lckShape.Refresh()
        End If
        Return ldiShape
    End Function

    '20131030
    '----------------------------------------------
    Private Function getLeakDetectorIFPoint(ByVal ownerShape As SdoShape) As SdoPoint
        ' Starts half an ldiSize beyond the owner's X1 and Y2, then nudges by owner kind. With
        ' ldiSize 20, X1 100 and Y2 50 the base is (90, 60). An indoor owner moves it to (80, 56),
        ' a multi flow selector to (75, 56), and a single flow selector or a valve to (65, 60).
        Dim resultPoint As New SdoPoint(ownerShape.RectRegion.X1 - (ldiSize / 2), _
                                        ownerShape.RectRegion.Y2 + (ldiSize / 2))
        If TypeOf ownerShape.Tag Is IndoorUnit Then '2014/05/05
            resultPoint.X -= 10
            resultPoint.Y -= 4
        ElseIf TypeOf ownerShape.Tag Is FlowSelector Then '2015/05/29
            If DirectCast(ownerShape.Tag, FlowSelector).Master.IsMulti Then '20151005
                resultPoint.X -= 15
                resultPoint.Y -= 4
            Else
                resultPoint.X -= 25
            End If
        ElseIf TypeOf ownerShape.Tag Is ShutoffValve Then '2015/05/29
            resultPoint.X -= 25
        End If

        Return resultPoint
    End Function


End Class
