' Draws the internal piping and control wiring of a FlexAir indoor unit onto a CAD page, given the
' shapes already placed for its sub-units. One routine chains Y-branch shapes along a vertical
' line at defaultPin.X, and another fans tubes out from a single header rectangle. Each then looks
' up in _sysShapeDic the system tube whose first out item is the FlexAir unit, and joins that
' tube's nearer end to the first branch or to the header's left edge. Tube labels come from
' GetFlexAirInnerTubeInfoText, with the position in FlexAirInnerTubes taken from the unit's index.
' The control-wire routine gets detail pins from _drawDetailData and builds one polyline that
' visits each sub-unit in sorted order; with two or more wires it removes the first two wires' own
' shapes from the page and from _sysShapeDic.
Imports System.Windows.Forms.DataVisualization.Charting

Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects

Imports ST.Common.BaseClass
Imports VALVIRIO.MultiLanguageSupport
Imports VALVIRIO.SystemDrawing.Controller

Partial Public Class CadDataExportDrawingPage

#Region "System和每一页上对应唯一一个SdoShape的结构"

#End Region  '"System和每一页上对应唯一一个SdoShape的结构"

#Region "绘制室内机的详细信息"
#End Region

#Region "绘制FlexAir时需要特别的处理"
    ''' <summary>
    ''' Lays n-1 Y-branches for n unit shapes, one level with each unit except the last. It then
    ''' draws branch-to-unit and branch-to-branch tubes, and finally links the incoming system tube
    ''' to the first branch. unitShapeList must hold at least two shapes, because the tube loop and
    ''' the final link both index pinList(0).
    ''' </summary>
    Private Sub DrawFlexAirStandUnitBranch(ByRef newPage As SdoPage, ByVal ts As TubingSystem, ByVal iuFA As IndoorUnit, ByVal unitShapeList As List(Of SdoShape), ByVal defaultPin As SdoPoint, ByVal pipeConnect As PipeConnectData)
        Dim unitShape As SdoShape = unitShapeList(0)
        Dim innerBranchNameList As New List(Of String)
        For idx As Integer = 0 To iuFA.FlexAirInnerBranch.Count - 1
            Dim modelName As String = iuFA.FlexAirInnerBranch(idx).ModelName
            innerBranchNameList.Add(modelName)
        Next
        ' Every inner Y-branch is drawn at this fixed 10 x 10 size, which also sets the branch
        ' offset below.
        Dim inneBranchSize As New SdoSize(10, 10)

        Dim headerSize As SdoSize = New SdoSize(inneBranchSize.Width * 0.5, inneBranchSize.Height * 0.5)
        ' first branch to last branch
        '======================================================================================================
        Dim pinList As List(Of SdoShape) = New List(Of SdoShape)()
        'first branch offset y
        Dim branch1Y As Double = unitShape.Height * 0.5
        ' Offset from a unit's pin to its branch is half the first unit's height less the branch
        ' height; a unit 30 high gives 15 - 10 = 5. It is negated when the up/down pipe runs Down,
        ' which puts the branches on the other side of the unit pins.
        Dim branch1ToHeaderDis As Double = branch1Y - inneBranchSize.Height
        Dim fowardY As Double = branch1Y

        Dim fitstBranchPin As SdoPoint = New SdoPoint()
        If (pipeConnect.upDownPipeDir = PipeDirection.Down) Then
            branch1ToHeaderDis = branch1ToHeaderDis * -1.0
            fowardY = fowardY * -1.0
        End If
        'draw inner branch shape
        Dim branchIndex = 0
        ' Units are compared by reference with the list's last item, so the last unit gets no
        ' branch; three units yield two branches, stored in pinList at indexes 0 and 1.
        For Each unitShapeItem As SdoShape In unitShapeList
            If (unitShapeItem Is unitShapeList.Last()) Then
                'don't draw branch shape on last flex air unit
                Exit For
            End If
            ' The Y-branch opens opposite to the pipe: an Up pipe gives a Down branch, and any
            ' other direction gives an Up branch.
            Dim branchDir As GlobalModule.AutomaticBranchDirectionKeys = GlobalModule.AutomaticBranchDirectionKeys.Up
            If (pipeConnect.upDownPipeDir = PipeDirection.Up) Then
                branchDir = GlobalModule.AutomaticBranchDirectionKeys.Down
            End If
            If (branchIndex = 0) Then
                ' Kept so the tube loop can start its vertical run at the first branch's height.
                fitstBranchPin = New SdoPoint(defaultPin.X, unitShapeItem.Pin.Y + branch1ToHeaderDis)
            End If
            Dim branchShape As SdoShape = CreateYBranch(newPage, inneBranchSize, branchDir)
            branchShape.Pin = New SdoPoint(defaultPin.X, unitShapeItem.Pin.Y + branch1ToHeaderDis)
            branchShape.Refresh()
            pinList.Add(branchShape)
            'draw branch name text
            If (branchIndex < innerBranchNameList.Count AndAlso _systemItem.Document.Properties.ShowBranchName) Then
                ' Names are drawn only while a model name exists for this index. The text is
                ' anchored 5 to the right of the branch pin, by its left-bottom corner for an Up
                ' pipe and by its left-top corner otherwise.
                Dim pintype As SdoShapePinTypes = SdoShapePinTypes.LeftTop
                If pipeConnect.upDownPipeDir = PipeDirection.Up Then pintype = SdoShapePinTypes.LeftBottom
                Dim branchName As String = innerBranchNameList(branchIndex)
                DrawText(newPage, BranchLayerName, New SdoPoint(branchShape.Pin.X + 5, branchShape.Pin.Y), pintype, branchName, "ＭＳ Ｐゴシック")
            End If
            branchIndex += 1
        Next
        '======================================================================================================

        'draw branch-tube, tube-unit 

        Dim foward As SdoPoint = New SdoPoint(defaultPin.X, fitstBranchPin.Y)
        Dim tubeName As String = ""
        Dim tubePinType As SdoShapePinTypes = SdoShapePinTypes.CenterTop
        ' branchIndex now counts units rather than branches. Unit k is fed by branch k-1, except
        ' the first unit, which is fed by branch 0; foward holds the previous unit's level on the
        ' branch line.
        branchIndex = 0

        For Each unitShapeItem As SdoShape In unitShapeList
            If (unitShapeItem Is unitShapeList.First) Then
                ' First unit: the tube leaves branch 0, turns at the unit's height and ends on the
                ' unit's pin. Its label sits at the middle of the first leg and uses the
                ' ConnectUnit1 tube data.
                Dim tubeShape As SdoShape = DrawTube(newPage, pinList(branchIndex), unitShape, New SdoPoint(foward.X, unitShapeItem.Pin.Y), unitShape.Pin)
                Dim textPoint As SdoPoint = New SdoPoint((tubeShape.Vertexes.Item(0).X + tubeShape.Vertexes.Item(1).X) * 0.5, tubeShape.Vertexes.Item(1).Y)
                tubePinType = If(pipeConnect.upDownPipeDir = PipeDirection.Up, SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterBottom)
                tubeName = GetFlexAirInnerTubeInfoText(ts, iuFA.FlexAirInnerTubes(GlobalModule.FlexAirTubePos.ConnectUnit1), False)
                DrawText(newPage, ModelLayerName, textPoint, tubePinType, tubeName, "Arial")

            ElseIf (unitShapeItem Is unitShapeList.Last()) Then
                ' Last unit: the tube leaves the last branch, runs from the previous unit's level
                ' along the branch line, turns and ends on the unit pin. Its label is centred on
                ' the second leg and reads tube position 1 + branchIndex, e.g. 3 for the third
                ' unit.
                Dim tubeShape As SdoShape = DrawTube(newPage, pinList(branchIndex - 1), unitShapeItem, foward, New SdoPoint(foward.X, unitShapeItem.Pin.Y), unitShapeItem.Pin)
                Dim textPoint As SdoPoint = New SdoPoint((tubeShape.Vertexes.Item(1).X + tubeShape.Vertexes.Item(2).X) * 0.5, tubeShape.Vertexes.Item(2).Y)
                tubePinType = If(pipeConnect.upDownPipeDir = PipeDirection.Up, SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterBottom)
                tubeName = GetFlexAirInnerTubeInfoText(ts, iuFA.FlexAirInnerTubes(CType(1 + branchIndex, GlobalModule.FlexAirTubePos)), False)
                DrawText(newPage, ModelLayerName, textPoint, tubePinType, tubeName, "Arial")
            Else
                ' Middle unit: one vertical tube joins the previous branch to this unit's branch,
                ' and a second tube runs from this branch to the unit. With three units, unit 1
                ' reads tube position 5 for the vertical link and position 2 for the unit tube.
                Dim tubeShape1 As SdoShape = DrawTube(newPage, pinList(branchIndex - 1), pinList(branchIndex), foward, New SdoPoint(foward.X, unitShapeItem.Pin.Y))
                Dim tubeShape2 As SdoShape = DrawTube(newPage, pinList(branchIndex), unitShapeItem, New SdoPoint(foward.X, unitShapeItem.Pin.Y), unitShapeItem.Pin)
                Dim textPoint As New SdoPoint(tubeShape1.Vertexes.Item(0).X, (tubeShape1.Vertexes.Item(0).Y + tubeShape1.Vertexes.Item(1).Y) * 0.5)

                ' The vertical link's label is anchored right-middle at the tube's first vertex,
                ' for either pipe direction.
                tubePinType = If(pipeConnect.upDownPipeDir = PipeDirection.Up, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightMiddle)
                ' Branch-to-branch tubes use positions counted from 5 and are passed True; unit
                ' tubes use positions counted from 1 and are passed False.
                tubeName = GetFlexAirInnerTubeInfoText(ts, iuFA.FlexAirInnerTubes(CType(5 + (branchIndex - 1), GlobalModule.FlexAirTubePos)), True)
                DrawText(newPage, ModelLayerName, textPoint, tubePinType, tubeName, "Arial")

                Dim tubeTextPoint As New SdoPoint((tubeShape2.Vertexes.Item(0).X + tubeShape2.Vertexes.Item(1).X) * 0.5, tubeShape2.Vertexes.Item(1).Y)
                tubePinType = If(pipeConnect.upDownPipeDir = PipeDirection.Up, SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterBottom)
                tubeName = GetFlexAirInnerTubeInfoText(ts, iuFA.FlexAirInnerTubes(CType(1 + branchIndex, GlobalModule.FlexAirTubePos)), False)
                DrawText(newPage, ModelLayerName, tubeTextPoint, tubePinType, tubeName, "Arial")
            End If
            ' Moves the start of the next vertical run to this unit's level on the branch line.
            foward = New SdoPoint(defaultPin.X, unitShapeItem.Pin.Y)
            branchIndex += 1
        Next

        'draw branch-header
        For Each newUnitShape As KeyValuePair(Of ISystemObject, SdoShape) In _sysShapeDic
            ' Finds the system tube whose first out item is this FlexAir unit; only the first
            ' match in dictionary order is joined, then the loop exits.
            If (TypeOf newUnitShape.Key Is Tube AndAlso newUnitShape.Key.OutItems.Count >= 1 AndAlso newUnitShape.Key.OutItems(0) Is iuFA) Then
                Dim newTube As Tube = CType(newUnitShape.Key, Tube)

                Dim newTubeShape As SdoShape = _sysShapeDic(newTube)
                Dim newTubeP1 As SdoPoint = newTubeShape.Vertexes.Item(0)
                Dim newTubeP2 As SdoPoint = newTubeShape.Vertexes.Item(newTubeShape.Vertexes.Count - 1)

                Dim newUnitShape1 As SdoShape = _sysShapeDic(newTube.OutItems(0))
                Dim distance1 = GetDistanceSquare(newUnitShape1.Pin, newTubeP1)
                Dim distance2 = GetDistanceSquare(newUnitShape1.Pin, newTubeP2)

                ' Of the tube's first and last vertices, the one nearer by squared distance to the
                ' unit's shape pin is the end to extend; on a tie the first vertex wins.
                Dim tubePin As SdoPoint = If(distance1 <= distance2, newTubeP1, newTubeP2)


                ' When the unit has a shape, the link turns at the branch's X before reaching its
                ' pin; otherwise it runs straight from the tube end to the first branch.
                If (iuFA IsNot Nothing AndAlso iuFA.Shape IsNot Nothing) Then
                    DrawTube(newPage, Nothing, pinList(0), tubePin, New SdoPoint(pinList(0).Pin.X, tubePin.Y), pinList(0).Pin)
                Else
                    DrawTube(newPage, Nothing, pinList(0), tubePin, pinList(0).Pin)
                End If

                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' 绘制FlexAir的HeaderBranch
    ''' </summary>
    ''' <param name="newPage"></param>
    ''' <param name="iuFA"></param>
    ''' <param name="unitShapeList">室内机SdoShape，列表</param>
    ''' <param name="defaultPin">如果外部设备的标准SdoShape没有设置Pin的话，就是这个点</param>
    Private Sub DrawFlexAirStandUnitHeader(ByRef newPage As SdoPage, ByVal ts As TubingSystem, ByVal iuFA As IndoorUnit, ByVal unitShapeList As List(Of SdoShape), ByVal defaultPin As SdoPoint, ByVal pipeConnect As PipeConnectData)
        ' Places one header rectangle to the right of defaultPin and draws a separate tube from it
        ' to every unit shape, each leaving the header at its own X. It then routes the incoming
        ' system tube into the header's left edge. Tube exits along the header are spaced 3 apart.
        Dim unitShape As SdoShape = unitShapeList(0)
        Dim unitIndex As Integer = 0
        ' header to unit distance
        Dim distance As Double = 3
        '======================================================================================================
        Dim tubeHeight As Double = 15
        Dim headerShape As SdoShape = Nothing


        ' draw header
        Dim headerSize As SdoSize = _header4Size
        ' Defaults to the 4-way header size; only the Header8way setting switches to the 8-way
        ' size.
        If (iuFA.FlexAirUseBranch = GlobalModule.FlexAirInternalBranch.Header8way) Then
            headerSize = _header8Size
        End If
        ' Header X is defaultPin.X plus half the header width plus 15. Header Y is defaultPin.Y
        ' less the default top-to-first-branch offset, plus half the header and unit heights, plus
        ' 10. A Down out-unit pipe subtracts the offset a second time.
        Dim headerPin As SdoPoint = New SdoPoint(defaultPin.X + headerSize.Width * 0.5 + tubeHeight, defaultPin.Y - _defaultTopToFirstBranchOffsetY + (headerSize.Height * 0.5 + _unitSize.Height * 0.5) + 10)
        If (pipeConnect.outIUPipeDir = PipeDirection.Down) Then
            headerPin.Y -= _defaultTopToFirstBranchOffsetY
        End If
        ' The rectangle is created at the header size and layered, then moved to headerPin;
        ' Refresh follows the pin change.
        headerShape = newPage.Shapes.AddRectangle(Nothing, New SdoPoint(headerSize.Width, headerSize.Height), True)
        InitializeShape(headerShape, HeaderLayerName)
        headerShape.Pin = headerPin
        headerShape.Refresh()

        If (_systemItem.Document.Properties.ShowBranchName) Then
            ' draw header name
            Dim pintype As SdoShapePinTypes = If(pipeConnect.upDownPipeDir = PipeDirection.Up, SdoShapePinTypes.LeftBottom, SdoShapePinTypes.LeftTop)
            Dim headerName As String = iuFA.FlexAirInnerHeader.ModelName
            ' The name starts 30 (distance * 10) in from the header's left edge, at headerPin.Y -
            ' height/2. Its pin type is reset to LeftTop once drawn, whatever the pipe direction.
            Dim txtPoint = New SdoPoint(headerPin.X - headerSize.Width * 0.5 + distance * 10, headerPin.Y - headerSize.Height * 0.5)
            Dim textShape = DrawText(newPage, BranchLayerName, txtPoint, pintype, headerName, "ＭＳ Ｐゴシック")
            textShape.PinType = SdoShapePinTypes.LeftTop
            textShape.Refresh()
        End If
        '======================================================================================================

        'draw header-tube , tube-unit 
        Dim tubeItem As String = ""
        Dim tubePinItem As SdoShapePinTypes = SdoShapePinTypes.CenterTop
        ' The first tube leaves the header 3 * FlexAirUnits.Count to the right of its left edge,
        ' and each later tube leaves 3 further left. With four units and left edge L, the exits
        ' are L+12, L+9, L+6 and L+3.
        Dim foward As SdoPoint = New SdoPoint(headerPin.X - headerSize.Width * 0.5 + distance * iuFA.FlexAirUnits.Count, headerPin.Y - headerSize.Height * 0.5)
        unitIndex = 0
        For Each unitShapeItem As SdoShape In unitShapeList

            ' Each tube runs from its exit point straight to the unit's height, then across to the
            ' unit pin. Its label is centred on that second leg and reads tube position 1 +
            ' unitIndex.
            Dim tubeShape As SdoShape = DrawTube(newPage, headerShape, unitShapeItem, foward, New SdoPoint(foward.X, unitShapeItem.Pin.Y), unitShapeItem.Pin)
            Dim tubeTextPoint As SdoPoint = New SdoPoint((tubeShape.Vertexes.Item(1).X + tubeShape.Vertexes.Item(2).X) * 0.5, tubeShape.Vertexes.Item(2).Y)
            tubePinItem = If(pipeConnect.upDownPipeDir = PipeDirection.Up, SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterBottom)
            tubeItem = GetFlexAirInnerTubeInfoText(ts, iuFA.FlexAirInnerTubes(CType(1 + unitIndex, GlobalModule.FlexAirTubePos)), False)
            DrawText(newPage, ModelLayerName, tubeTextPoint, tubePinItem, tubeItem, "Arial")

            foward.X -= distance
            unitIndex += 1
        Next

        'draw header-tube
        For Each newUnitShape As KeyValuePair(Of ISystemObject, SdoShape) In _sysShapeDic
            If (TypeOf newUnitShape.Key Is Tube AndAlso newUnitShape.Key.OutItems.Count >= 1 AndAlso newUnitShape.Key.OutItems(0) Is iuFA) Then
                Dim newTube As Tube = CType(newUnitShape.Key, Tube)

                Dim newTubeShape As SdoShape = _sysShapeDic(newTube)
                Dim newTubeP1 As SdoPoint = newTubeShape.Vertexes.Item(0)
                Dim newTubeP2 As SdoPoint = newTubeShape.Vertexes.Item(newTubeShape.Vertexes.Count - 1)

                Dim newUnitShape1 As SdoShape = _sysShapeDic(newTube.OutItems(0))
                Dim distance1 = GetDistanceSquare(newUnitShape1.Pin, newTubeP1)
                Dim distance2 = GetDistanceSquare(newUnitShape1.Pin, newTubeP2)

                ' Picks the incoming tube end nearer the unit's shape pin, as in the branch
                ' layout, and routes it to the header's left edge at headerPin.Y.
                Dim tubePin As SdoPoint = If(distance1 <= distance2, newTubeP1, newTubeP2)
                Dim tubePin1 = New SdoPoint(tubePin.X, headerPin.Y)
                Dim tubePin2 = New SdoPoint(headerPin.X - headerSize.Width * 0.5, headerPin.Y)

                Dim points As New List(Of SdoPoint)
                points.Add(tubePin)
                ' When the tube end lies right of the header's left edge, the route first steps
                ' out to the mirror image of that X about the edge, so the tube reaches the edge
                ' from the left. With the edge at 100 and the end at 110 the points are (110,y),
                ' (90,y), (90,headerY), (100,headerY).
                If (tubePin2.X < tubePin.X) Then
                    Dim _dis = tubePin2.X + (tubePin2.X - tubePin.X)
                    points.Add(New SdoPoint(_dis, tubePin.Y))
                    tubePin1 = New SdoPoint(_dis, tubePin1.Y)
                End If

                points.Add(tubePin1)

                points.Add(tubePin2)

                ' The route is drawn as one tube ending on the header shape, with no start shape.
                DrawTube(newPage, Nothing, headerShape, points)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Draws the FlexAir unit's control wiring as one polyline that starts at a detail pin, passes
    ''' every sub-unit and, with exactly two wires, ends at another detail pin. Nothing is drawn
    ''' when the unit has no detail data, when the detail pin list is Nothing, or when no wires are
    ''' returned.
    ''' </summary>
    Private Sub DrawFlexAirStandControlWire(ByRef newPage As SdoPage, ByVal ts As TubingSystem, ByVal iuFA As IndoorUnit, ByVal iuFAPin As SdoPoint, ByVal unitShapeList As List(Of SdoShape))

        ' check detail data
        '-----------------------------------------------------------------------------
        Dim drawDetail As DrawDetailData = Nothing
        If (_drawDetailData.ContainsKey(iuFA)) Then
            drawDetail = _drawDetailData(iuFA)
        End If
        If (drawDetail Is Nothing) Then Exit Sub
        '-----------------------------------------------------------------------------

        ' set the shape pin to control wires
        '-----------------------------------------------------------------------------
        For Each wire0 As ControlWire In ts.ControlWires
            ' Every wire of the tubing system gets CAD pins before the detail pin list is
            ' requested. They come from the first two vertices of the wire's drawn shape, or from
            ' its model Pin1 and Pin2 when it has no shape.
            If (_sysShapeDic.ContainsKey(wire0)) Then
                Dim wireShape As SdoShape = _sysShapeDic(wire0)
                wire0.CadPin1 = wireShape.Vertexes.Item(0)
                wire0.CadPin2 = wireShape.Vertexes.Item(1)
            Else
                wire0.CadPin1 = wire0.Pin1
                wire0.CadPin2 = wire0.Pin2
            End If
        Next
        '-----------------------------------------------------------------------------

        ' get the iuFA outside device pin
        '-----------------------------------------------------------------------------
        Dim iuFAPin1 = iuFA.Shape
        Dim iuFAShape = Nothing
        If (_sysShapeDic.ContainsKey(iuFA)) Then
            iuFAShape = _sysShapeDic(iuFA)
        End If
        '-----------------------------------------------------------------------------

        ' Get the detail pin list and control wire 
        '-----------------------------------------------------------------------------
        Dim detailPin As List(Of SdoPoint) = New List(Of SdoPoint)()
        Dim wireList As List(Of ControlWire) = New List(Of ControlWire)()
        ' Fills detailPin and wireList and returns the side the wiring leaves from; the Select
        ' below reads detailPin indexes 0 to 3 according to that side and the wire count.
        Dim position = drawDetail.GetDrawFlexAirDetailControlWirePinList(iuFAPin, detailPin, wireList)
        Dim wireCount = wireList.Count
        If (detailPin Is Nothing OrElse wireCount = 0) Then Exit Sub

        '-----------------------------------------------------------------------------

        '-----------------------------------------------------------------------------
        '不支持Detail的时候就不要画线了
        '-----------------------------------------------------------------------------
        '-----------------------------------------------------------------------------

        ' x positions
        '-----------------------------------------------------------------------------
        Dim branchYPos As List(Of SdoPoint) = New List(Of SdoPoint)()
        For Each unitShape As SdoShape In unitShapeList
            branchYPos.Add(unitShape.Pin)
        Next

        ' Units are visited in the order given by SdoPoint's own comparison, not in list order.
        branchYPos.Sort()
        '-----------------------------------------------------------------------------

        ' Point list
        '-----------------------------------------------------------------------------
        Dim pointCol = New SdoPointCollection()
        ' A two-point run, starting 100 left of the first sorted unit pin and ending on it, is
        ' passed to ProcessPointList with the last unit shape. xPos1, the X each pass reaches at a
        ' unit, is read from that run's second point afterwards.
        pointCol.Add(New SdoPoint(branchYPos(0).X - 100.0, branchYPos(0).Y))
        pointCol.Add(branchYPos(0))

        ProcessPointList(Nothing, unitShapeList.Last(), pointCol)
        Dim xPos1 = pointCol.Item(1).X
        ' Each return leg is placed 20 left of xPos1 and 8 off the unit's Y.
        Dim xDis = 20.0
        Dim yDis = 8.0




        Dim newPointList As List(Of SdoPoint) = New List(Of SdoPoint)()
        ' In every case the path starts at detailPin(2) (Up, Left) or detailPin(3) (Right, Down)
        ' when there are two or more wires, and at detailPin(1) otherwise.
        Select Case position

            Case WireDirection.Up
                '-----------------------------------------------------------------------------------------------
                '-----------------------------------------------------------------------------------------------
                If (wireCount >= 2) Then
                    newPointList.Add(detailPin(2))
                Else
                    newPointList.Add(detailPin(1))
                End If
                Dim xPos2 = newPointList(0).X
                ' For each unit the path goes to the unit's Y at xPos2, across to xPos1, then back
                ' out to (xPos1 - 20, Y + 8), which becomes the next column. With xPos1 = 200,
                ' start X 150 and unit Ys 50 and 80, this gives (150,50), (200,50), (180,58),
                ' (180,80), (200,80), (180,88).
                For Each ypos As SdoPoint In branchYPos
                    newPointList.Add(New SdoPoint(xPos2, ypos.Y))
                    newPointList.Add(New SdoPoint(xPos1, ypos.Y))

                    ' With a single wire the path stops on the last unit, with no return leg.
                    If (branchYPos.Last.Equals(ypos) AndAlso wireCount = 1) Then
                        Exit For
                    End If

                    xPos2 = xPos1 - xDis
                    newPointList.Add(New SdoPoint(xPos2, ypos.Y + yDis))
                Next

                ' Only exactly two wires get a closing run: across at the last Y to detailPin(3)'s
                ' X, then to detailPin(3).
                If (wireCount = 2) Then
                    newPointList.Add(New SdoPoint(detailPin(3).X, newPointList.Last.Y))
                    newPointList.Add(detailPin(3))
                End If
                '-----------------------------------------------------------------------------------------------
                '-----------------------------------------------------------------------------------------------
            Case WireDirection.Left
                '-----------------------------------------------------------------------------------------------
                '-----------------------------------------------------------------------------------------------

                If (wireCount >= 2) Then
                    newPointList.Add(detailPin(2))
                Else
                    newPointList.Add(detailPin(1))
                End If
                ' Left and Right add a second point at detailPin(0).X on the start pin's Y, and
                ' the unit columns start from that X.
                newPointList.Add(New SdoPoint(detailPin(0).X, newPointList(0).Y))

                Dim xPos2 = newPointList(1).X
                For Each ypos As SdoPoint In branchYPos
                    newPointList.Add(New SdoPoint(xPos2, ypos.Y))
                    newPointList.Add(New SdoPoint(xPos1, ypos.Y))

                    If (branchYPos.Last.Equals(ypos) AndAlso wireCount = 1) Then
                        Exit For
                    End If

                    xPos2 = xPos1 - xDis
                    newPointList.Add(New SdoPoint(xPos2, ypos.Y + yDis))
                Next

                ' The closing run keeps the last column's X and moves to detailPin(3)'s Y before
                ' ending on it.
                If (wireCount = 2) Then
                    newPointList.Add(New SdoPoint(xPos2, detailPin(3).Y))
                    newPointList.Add(detailPin(3))
                End If
                '-----------------------------------------------------------------------------------------------
                '-----------------------------------------------------------------------------------------------
            Case WireDirection.Right
                '-----------------------------------------------------------------------------------------------
                '-----------------------------------------------------------------------------------------------
                If (wireCount >= 2) Then
                    newPointList.Add(detailPin(3))
                Else
                    newPointList.Add(detailPin(1))
                End If
                newPointList.Add(New SdoPoint(detailPin(0).X, newPointList(0).Y))

                Dim xPos2 = newPointList(1).X
                For Each ypos As SdoPoint In branchYPos
                    newPointList.Add(New SdoPoint(xPos2, ypos.Y))
                    newPointList.Add(New SdoPoint(xPos1, ypos.Y))

                    If (branchYPos.Last.Equals(ypos) AndAlso wireCount = 1) Then
                        Exit For
                    End If

                    xPos2 = xPos1 - xDis
                    newPointList.Add(New SdoPoint(xPos2, ypos.Y + yDis))
                Next

                If (wireCount = 2) Then
                    ' Right has the same shape as Left but closes on detailPin(2).
                    newPointList.Add(New SdoPoint(xPos2, detailPin(2).Y))
                    newPointList.Add(detailPin(2))
                End If
                '-----------------------------------------------------------------------------------------------
                '-----------------------------------------------------------------------------------------------
            Case WireDirection.Down
                '-----------------------------------------------------------------------------------------------
                '-----------------------------------------------------------------------------------------------
                If (wireCount >= 2) Then
                    newPointList.Add(detailPin(3))
                Else
                    newPointList.Add(detailPin(1))
                End If

                Dim xPos2 = newPointList(0).X

                For Each ypos As SdoPoint In branchYPos
                    newPointList.Add(New SdoPoint(xPos2, ypos.Y))
                    newPointList.Add(New SdoPoint(xPos1, ypos.Y))

                    If (branchYPos.Last.Equals(ypos) AndAlso wireCount = 1) Then
                        Exit For
                    End If

                    xPos2 = xPos1 - xDis
                    newPointList.Add(New SdoPoint(xPos2, ypos.Y + yDis))
                Next

                If (wireCount = 2) Then
                    ' Down closes like Up, but on detailPin(2).
                    newPointList.Add(New SdoPoint(detailPin(2).X, newPointList.Last.Y))
                    newPointList.Add(detailPin(2))
                End If
                '-----------------------------------------------------------------------------------------------
                '-----------------------------------------------------------------------------------------------
        End Select
        ' The whole path becomes one control-wire shape with no end shapes.
        DrawControlWire(newPage, Nothing, Nothing, newPointList)

        '-----------------------------------------------------------------------------

        If (wireCount < 2) Then Exit Sub

        ' delete extra wire
        '-----------------------------------------------------------------------------
        For idx As Integer = 0 To 1
            ' With two or more wires, the combined path stands in for the first two wires in
            ' wireList. Their shapes are removed from the page when present, and their entries are
            ' removed from _sysShapeDic. Both wires must be keys of _sysShapeDic, because its
            ' indexer is used directly.
            Dim wireShape As SdoShape = _sysShapeDic(wireList(idx))
            If (newPage.Shapes.Contains(wireShape)) Then
                newPage.Shapes.Remove(wireShape, True)
            End If
            _sysShapeDic.Remove(wireList(idx))
        Next



    End Sub
#End Region

End Class
