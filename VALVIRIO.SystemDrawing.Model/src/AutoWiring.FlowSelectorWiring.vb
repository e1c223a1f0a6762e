' Draws the control wiring between flow selectors and indoor units on a diagram page, handling
' selectors marked single and multi separately. For single selectors, drawSingleFS pairs each
' selector on the given floor with one indoor unit. It tries a direct tube connection first, then
' a bounded downstream search. It then calls a Series3 or Series4 routine chosen by the master's
' SeriesKey. Those routines build point lists, add five-stroke line marks and text labels, and
' pass the polylines to drawingWiring on the decoration layer. drawMultiFS walks each outlet of a
' multi selector, and both entry points then draw each selector's leak detector options.
Option Strict Off
Imports System.Drawing
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports Belnedex.CadDrawing.Wiring
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model.DataModule
Imports VALVIRIO.SystemDrawing.Model.CoordinateModule

Partial Public Class AutoWiring

#Region "Fields"

#End Region

#Region "Draw FlowSlector"
    Private Sub drawSingleFS(targetLayer As GlobalModule.ReservedLayerKeys, ByRef lines As List(Of List(Of Point)), floorkey As Integer)
        '// (FS - RoomAC)　個別配線
        Dim singleFss = _ts.FlowSelectors.Where(Function(item) item.Master.IsMulti = False).Where(Function(fs) fs.FloorKey = floorkey)
        If singleFss.Any Then
            ' Selectors are removed from this copy, not from the singleFss query, so the later
            ' loops over singleFss still visit every single selector on the floor.
            Dim _currentFSs As List(Of FlowSelector) = singleFss.ToList
            '// (fs  - Header押し) 押しの室内ユニット
            Dim _currentIndoors As List(Of IndoorUnit) = _ts.IndoorUnits.Where(Function(item) Not (item.Shape Is Nothing)).ToList

            '// fsが接続しているPrimaryチューブを探す
            For Each fs In singleFss
                ' A selector with no tube on its pin is skipped here and left out of the second
                ' pass, which would find no tube for it either.
                Dim conectPrimaryTube = _ts.Tubes.Where(Function(t) t.CheckConnection(fs.Shape.Pin))
                If Not conectPrimaryTube.Any Then
                    _currentFSs.Remove(fs)
                    Continue For
                End If

                '//Primaryチューブに直接繋がっている押しの室内を、特定した（連結の場合はチェックなし）
                Dim _downIndoor As IndoorUnit = Nothing
                ' Takes the first IndoorUnit among the out items of the connected tubes, in tube
                ' order. Units reached only through branches, joints or further tubes are left for
                ' the second pass.
                For Each t In conectPrimaryTube
                    For Each obj In t.OutItems
                        If TypeOf obj Is IndoorUnit Then
                            _downIndoor = DirectCast(obj, IndoorUnit)
                            Exit For
                        End If
                    Next
                    If _downIndoor IsNot Nothing Then
                        Exit For
                    End If
                Next

                '// 支配ユニットの情報に基づいて配線処理を行う。
                If Not _downIndoor Is Nothing Then
                    ' SeriesKey 3 uses the Series3 routine and 1, 4 and 5 use the Series4 routine.
                    ' Any other key draws nothing, yet the selector and unit are still removed
                    ' below, so neither is retried.
                    Dim fs_type As Integer = fs.Master.SeriesKey
                    Select Case fs_type
                        Case 3
                            drawSingleFSSeries3(targetLayer, fs, _downIndoor.Shape)
                        Case 1, 4, 5
                            drawSingleFSSeries4(targetLayer, fs, _downIndoor.Shape)
                    End Select
                    _currentFSs.Remove(fs)
                    _currentIndoors.Remove(_downIndoor)
                End If
            Next
            '// Draw OPT
            For Each fs In singleFss
                ' Leak detector options are drawn for every single selector on the floor that has
                ' a shape, whether or not it was paired with a unit.
                If Not fs.Shape Is Nothing Then
                    drawOptLeakDetectors(fs.Shape, targetLayer, fs.HasLeakDetectorInterface, fs.HasLeakDetector, fs.HasLDIFBatteryKit, lines)
                End If
            Next
            '// (押し:室内Series3を また がないようにTubeをたどる
            For Each fs In _currentFSs
                '// fsが繋がっているtubeをみつける
                Dim connectedTubes = _ts.Tubes.Where(Function(t) t.CheckConnection(fs.Shape.Pin))
                If Not connectedTubes.Any Then
                    Exit Sub
                End If
                Dim _currentList As New List(Of IndoorUnit)
                Dim _downIndoor As IndoorUnit = Nothing
                ' Tubes are searched in order, and the search stops at the first tube whose
                ' downstream tree yields any candidate. The helper's return value is ignored, so
                ' units it collected before hitting its depth limit are still used.
                For Each _currentTube In connectedTubes
                    If _currentTube.OutItems.Count > 0 Then
                        Me.drawSingleFSTargetIndoors(_currentTube.OutItems, _currentList, _currentIndoors, 0)
                    End If
                    If _currentList.Any Then
                        Exit For
                    End If
                Next
                If _currentList.Any Then
                    ' The candidate with the largest pin Y wins, and ties go to the smallest X.
                    ' For example, units at (300,500), (100,500) and (200,400) give (100,500).
                    _downIndoor = _currentList.OrderByDescending(Function(item) item.Shape.Pin.Y).ThenBy(Function(item) item.Shape.Pin.X).First
                    Dim fs_type As Integer = fs.Master.SeriesKey
                    Select Case fs_type
                        Case 3
                            drawSingleFSSeries3(targetLayer, fs, _downIndoor.Shape)
                        Case 1, 4, 5
                            drawSingleFSSeries4(targetLayer, fs, _downIndoor.Shape)
                    End Select
                Else
                    ' Fallback when the bounded search found nothing. This list comes from the
                    ' connection model and is not checked here against _currentIndoors or for
                    ' follower units.
                    _currentList = _ts.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)
                    If _currentList.Any Then
                        _downIndoor = _currentList.OrderByDescending(Function(item) item.Shape.Pin.Y).ThenBy(Function(item) item.Shape.Pin.X).First
                        Dim fs_type As Integer = fs.Master.SeriesKey
                        Select Case fs_type
                            Case 3
                                drawSingleFSSeries3(targetLayer, fs, _downIndoor.Shape)
                            Case 1, 4, 5
                                drawSingleFSSeries4(targetLayer, fs, _downIndoor.Shape)
                        End Select
                    End If
                End If
                ' When no unit was found, _downIndoor is Nothing and this Remove changes nothing.
                _currentIndoors.Remove(_downIndoor)
            Next

        End If
    End Sub
    ''' <summary>
    ''' Depth-first walk that adds to targetIndoors each indoor unit that is in IndoorUnits and is
    ''' not a group follower. deepCount is passed by value, so each nesting level counts separately:
    ''' a first call with 0 works at level 1, and a call reaching level 10 returns False. Every
    ''' caller up the chain returns that False at once, dropping the rest of the walk, while units
    ''' already added stay in targetIndoors.
    ''' </summary>
    Private Function drawSingleFSTargetIndoors(ByVal outItems As ArrayList, ByRef targetIndoors As List(Of IndoorUnit), ByVal IndoorUnits As List(Of IndoorUnit), ByVal deepCount As Integer) As Boolean
        '// 現在地を加算する
        Dim _currentIndoor As IndoorUnit = Nothing
        deepCount += 1
        '// チェックの深さ制限（10個まで）
        If deepCount >= 10 Then Return False
        For Each item In outItems
            ' Matching is on the exact runtime type, so an item of any other type, including a
            ' derived one, matches no case and is ignored.
            Select Case item.GetType
                Case GetType(IndoorUnit)
                    _currentIndoor = DirectCast(item, IndoorUnit)
                    If _currentIndoor.GroupControl = GroupControlStats.Follwer Then
                        _currentIndoor = Nothing
                    ElseIf Not IndoorUnits.Contains(_currentIndoor) Then
                        _currentIndoor = Nothing
                    Else
                        targetIndoors.Add(_currentIndoor)
                    End If
                Case GetType(Branch)
                    Dim _currentBranch As Branch = DirectCast(item, Branch)
                    ' Branches, joints and tubes with no out items are passed over without
                    ' recursing, so they use up no depth.
                    If Not _currentBranch.OutItems.Count > 0 Then
                        Continue For
                    End If
                    If Not drawSingleFSTargetIndoors(_currentBranch.OutItems, targetIndoors, IndoorUnits, deepCount) Then
                        Return False
                    End If
                Case GetType(HeaderJoint)
                    Dim _currentHj As HeaderJoint = DirectCast(item, HeaderJoint)
                    If Not _currentHj.OutItems.Count > 0 Then
                        Continue For
                    End If
                    If Not drawSingleFSTargetIndoors(_currentHj.OutItems, targetIndoors, IndoorUnits, deepCount) Then
                        Return False
                    End If
                Case GetType(Tube)
                    Dim _currentTube As Tube = DirectCast(item, Tube)
                    If _currentTube.OutItems.Count > 0 Then
                        If Not drawSingleFSTargetIndoors(_currentTube.OutItems, targetIndoors, IndoorUnits, deepCount) Then
                            Return False
                        End If
                    End If
            End Select
        Next
        Return True
    End Function
    ''' <summary>
    ''' 　SeriesIIIの配線描画sub function
    ''' </summary>
    ''' <param name="targetLayer"></param>
    ''' <param name="flowSelectorInstance"></param>
    ''' <param name="indoorShape"></param>
    ''' <remarks></remarks>
    Private Sub drawSingleFSSeries3(targetLayer As GlobalModule.ReservedLayerKeys, flowSelectorInstance As FlowSelector, indoorShape As SdoShape)
        Dim _drawColor As Color = Me.signalColor
        '// FlowSelector(EH) と　押下ユニットのX軸で同じ処理をするため、Offset分を考慮しない 
        '      押下室外機at. x = 210; flowselectorEHat.x = 200
        '      押下室外機at. x = 220; flowselectorEHat.x = 200
        If Math.Abs(flowSelectorInstance.Shape.Pin.X - indoorShape.Pin.X) <= 10 Then
            drawSingleFSSeries3ConnectLine(targetLayer, flowSelectorInstance, indoorShape, _drawColor)
        Else
            drawSingleFSSeries3NotConnectLine(targetLayer, flowSelectorInstance, indoorShape, _drawColor)
        End If
    End Sub
    ''' <summary>
    ''' 　押下ユニットと直接接続されているSeriesIIIのflowselectorの配線描画処理を行う
    ''' </summary>
    ''' <param name="targetLayer"></param>
    ''' <param name="flowSelectorInstance"></param>
    ''' <param name="indoorShape"></param>
    ''' <param name="drawColor"></param>
    ''' <remarks></remarks>
    Private Sub drawSingleFSSeries3ConnectLine(targetLayer As GlobalModule.ReservedLayerKeys, flowSelectorInstance As FlowSelector, indoorShape As SdoShape, drawColor As Color)
        ' Builds one polyline of four points: just off the unit's pin, a jog 30 left and 10
        ' further in Y, a straight run at that X to the selector's pin Y minus half its height,
        ' then across to the selector's pin.
        Dim lines As New List(Of List(Of Point))
        Dim fsPointA As Point = flowSelectorInstance.Shape.Pin.ToPoint    '//元の開始点
        Dim indNewP = indoorShape.Pin.ToPoint

        Dim pntCol As New List(Of Point)
        Dim cP As Point = indNewP
        ' The division yields a Double, which Option Strict Off converts back to Integer with
        ' banker's rounding. So a height of 45 adds 22 and a height of 47 adds 24.
        cP.Y += indoorShape.Height / 2
        cP.X += 5
        pntCol.Add(cP)

        cP.X -= 30
        cP.Y += 10
        pntCol.Add(cP)

        Dim jdugepoint As Point = cP
        cP.Y = flowSelectorInstance.Shape.Pin.Y - flowSelectorInstance.Shape.Height / 2
        pntCol.Add(cP)

        '// CN text paint
        drawWiringText(cP.X + 12, cP.Y - 12, "CN", targetLayer, drawColor, SdoShapePinTypes.CenterBottom, False)

        ' The mark sits halfway along the vertical run. For example, a jog at Y 130 and an end at
        ' 330 put it at 230.
        jdugepoint.Y = jdugepoint.Y + (cP.Y - jdugepoint.Y) / 2
        ' A mark landing 100 to 110 past the unit's pin Y is nudged by 10. For example, a unit at
        ' Y 125 and a mark at 230 give a distance of -5, so the mark moves to 240.
        Dim distance As Integer = indNewP.Y + 100 - jdugepoint.Y
        If distance <= 0 AndAlso Math.Abs(distance) <= 10 Then
            jdugepoint.Y += 10
        End If
        Dim lwidth As Integer = 2
        ' For units 50 or more high, the strokes are spaced 1 apart instead of 2, and the mark
        ' shifts 2 more in Y.
        If indoorShape.Height >= 50 Then
            lwidth = 1
            jdugepoint.Y += 2
        End If
        drawLine5Mark(targetLayer, jdugepoint, lwidth, drawColor, LineMarkType.Vertical)
        cP.X = flowSelectorInstance.Shape.Pin.X
        cP.Y = flowSelectorInstance.Shape.Pin.Y
        pntCol.Add(cP)
        lines.Add(pntCol)
        ' The wire goes to decorationLayer, while the mark and the CN text above went to
        ' targetLayer.
        drawingWiring(decorationLayer, lines, drawColor, Nothing, GlobalModule.InstDiagramViewOption.none, Nothing, False)
    End Sub
    ''' <summary>
    ''' 　押下ユニットとSeriesIIIのflowselectorとの間に配線を追加されていると
    ''' </summary>
    ''' <param name="targetLayer"></param>
    ''' <param name="flowSelectorInstance"></param>
    ''' <param name="indoorShape"></param>
    ''' <param name="drawColor"></param>
    ''' <remarks></remarks>
    Private Sub drawSingleFSSeries3NotConnectLine(targetLayer As GlobalModule.ReservedLayerKeys, flowSelectorInstance As FlowSelector, indoorShape As SdoShape, drawColor As Color)
        Dim lines As New List(Of List(Of Point))
        Dim fsPointA As Point = flowSelectorInstance.Shape.Pin.ToPoint    '//元の開始点
        Dim indNewP = indoorShape.Pin.ToPoint

        Dim pntCol As New List(Of Point)

        Dim pointY As Integer
        Dim startPoint As Point
        Dim currentPoint As Point

        ' Both stubs are labelled with "FS3:" followed by the selector key, and CN is drawn 12
        ' beyond it in Y.
        Dim s = String.Format("FS3:{0}", flowSelectorInstance.Key)
        ' The unit stub starts at the pin shifted by _groupOffsetPoint. It slants by a third of
        ' _groupSlashPoint's X and half its Y, then runs to a column snapped to a 200-wide grid.
        startPoint = indoorShape.Pin.ToPoint
        startPoint.X -= _groupOffsetPoint.X
        startPoint.Y += _groupOffsetPoint.Y / 2
        pntCol.Add(startPoint)

        startPoint.X -= _groupSlashPoint.X / 3
        startPoint.Y += _groupSlashPoint.Y / 2
        pntCol.Add(startPoint)

        currentPoint = startPoint
        ' Snaps to the start of the 200-wide cell containing the unit, plus 10. For example, pin X
        ' 455 gives 410.
        startPoint.X = Math.Floor(indoorShape.Pin.X / 200) * 200 + 10
        startPoint.Y = indoorShape.Pin.Y + _groupOffsetPoint.Y / 2 + _groupSlashPoint.Y / 2
        pntCol.Add(startPoint)

        pointY = 2
        ' The mark and both labels sit halfway along the snapped segment, measured from the end of
        ' the slant.
        currentPoint.X += (startPoint.X - currentPoint.X) / 2
        drawLine5Mark(targetLayer, currentPoint, pointY, drawColor, LineMarkType.Horizontal)
        drawWiringText(currentPoint.X, currentPoint.Y + 12, "CN", targetLayer, drawColor, SdoShapePinTypes.CenterBottom, False)
        drawWiringText(currentPoint.X, currentPoint.Y, s, targetLayer, drawColor, SdoShapePinTypes.CenterBottom, False)

        lines.Add(pntCol)

        '///
        pntCol = New List(Of Point)

        Dim flPoint As Point = flowSelectorInstance.Shape.Pin.ToPoint
        ' The selector stub starts half the selector's height from its pin and slants the opposite
        ' way to the unit stub.
        flPoint.Y += flowSelectorInstance.Shape.Height / 2

        startPoint = flPoint
        pntCol.Add(startPoint)

        startPoint.X += _groupSlashPoint.X / 3
        startPoint.Y -= _groupSlashPoint.Y
        pntCol.Add(startPoint)

        currentPoint = startPoint
        ' The stub runs to the next multiple of 200, but never more than 50 past the pin. For
        ' example, pin X 455 gives 600, capped to 505, while pin X 580 gives 600.
        startPoint.X = (Math.Floor(flPoint.X / 200) + 1) * 200
        If startPoint.X - flPoint.X > 50 Then
            startPoint.X = flPoint.X + 50
        End If
        pntCol.Add(startPoint)

        pointY = 2
        currentPoint.X += (startPoint.X - currentPoint.X) / 2
        drawLine5Mark(targetLayer, currentPoint, pointY, drawColor, LineMarkType.Horizontal)
        drawWiringText(currentPoint.X, currentPoint.Y + 12, "CN", targetLayer, drawColor, SdoShapePinTypes.CenterBottom, False)
        drawWiringText(currentPoint.X, currentPoint.Y, s, targetLayer, drawColor, SdoShapePinTypes.CenterBottom, False)

        lines.Add(pntCol)

        drawingWiring(decorationLayer, lines, drawColor, Nothing, GlobalModule.InstDiagramViewOption.none, Nothing, False)
    End Sub
    ''' <summary>
    ''' Draws five short strokes, each its own polyline centred along a line from targetPos. The
    ''' centres step lineSpace along X for a horizontal mark, or lineSpace toward smaller Y for a
    ''' vertical one.
    ''' </summary>
    Private Sub drawLine5Mark(targetLayer As GlobalModule.ReservedLayerKeys, targetPos As Point, lineSpace As Integer, drawColor As Color, Optional markType As LineMarkType = LineMarkType.Horizontal)
        Dim _degrees As Decimal = 0.0
        Dim _targetPoint As Point = targetPos
        Dim currentPosStep As Point = New Point(0, 0)
        Select Case markType
            Case LineMarkType.Horizontal
                _degrees = 45
                currentPosStep.X = lineSpace
            Case LineMarkType.Vertical
                _degrees = 70
                currentPosStep.Y = (-1) * lineSpace
        End Select

        ' Each stroke reaches ld on either side of its centre at the angle measured from the Y
        ' axis. At 45 degrees both offsets are about 1.41; at 70 degrees the X offset is about
        ' 1.88 and the Y offset about 0.68.
        Dim rad As Double = CDbl(_degrees) * Math.PI / 180
        Dim ld As Integer = 2

        Dim x As Double = Math.Sin(rad) * ld
        Dim y As Double = Math.Cos(rad) * ld

        For idx As Integer = 0 To 4
            Dim markL As SdoShape = DirectCast(_ts.SdoPage.Shapes.AddPolyline(targetLayer), SdoShape)
            markL.Vertexes.Add(_targetPoint.X + x, _targetPoint.Y + y)
            markL.Vertexes.Add(_targetPoint.X - x, _targetPoint.Y - y)
            markL.LineColor = drawColor
            ' Stroke width comes from the lineWidth member, while lineSpace only sets the spacing
            ' between strokes.
            markL.LineWidth = lineWidth
            markL.LinePrintWidth.Items.Clear()
            markL.LineStyle = Drawing2D.DashStyle.Solid
            markL.Refresh()

            ' Converting the step to Size lets Point plus Size move the centre for the next
            ' stroke.
            _targetPoint += CType(currentPosStep, Size)
        Next
    End Sub
    ''' <summary>
    ''' Series IVのflowselctor配線表示を行うため
    ''' </summary>
    ''' <param name="targetLayer"></param>
    ''' <param name="flowSelectorInstance"></param>
    ''' <param name="indoorShape"></param>
    ''' <remarks></remarks>
    Private Sub drawSingleFSSeries4(targetLayer As GlobalModule.ReservedLayerKeys, flowSelectorInstance As FlowSelector, indoorShape As SdoShape)
        ' Builds the same two-stub layout as the Series3 NotConnect case, but in red, with ABStr
        ' beside the key label. Marks are added through createLineMark into the same lines list.
        Dim _currentPoints As New List(Of Point)()
        Dim lines As New List(Of List(Of Point))

        Dim _currentPoint As Point
        Dim s = String.Format("FS4:{0}", flowSelectorInstance.Key)
        ' The label prefix follows SeriesKey: FS1 or FS5 for those keys, otherwise FS4.
        If flowSelectorInstance.Master.SeriesKey = 1 Then
            s = String.Format("FS1:{0}", flowSelectorInstance.Key)
        ElseIf flowSelectorInstance.Master.SeriesKey = 5 Then
            s = String.Format("FS5:{0}", flowSelectorInstance.Key)
        End If

        _currentPoint = indoorShape.Pin.ToPoint
        _currentPoint.X -= _groupOffsetPoint.X
        _currentPoint.Y += _groupOffsetPoint.Y / 2
        ' The unit stub is shifted 10 further in Y than the Series3 stub, and its slant end is
        ' pulled back 10 in both X and Y.
        _currentPoint.Y += 10
        _currentPoints.Add(_currentPoint)

        _currentPoint.X -= _groupSlashPoint.X / 3
        _currentPoint.Y += _groupSlashPoint.Y / 2
        _currentPoint.X -= 10
        _currentPoint.Y -= 10

        _currentPoints.Add(_currentPoint)

        Dim _currentPoint0 As Point = _currentPoint
        _currentPoint.X = Math.Floor(indoorShape.Pin.X / 200) * 200 + 10

        ' The stub ends 60 to the left of the unit's pin, at the same Y as the Series3 stub end.
        ' For example, pin X 455 gives 395.
        _currentPoint.X = indoorShape.Pin.X - 50
        _currentPoint.X -= 10
        _currentPoint.Y = indoorShape.Pin.Y + _groupOffsetPoint.Y / 2 + _groupSlashPoint.Y / 2
        _currentPoints.Add(_currentPoint)

        ' The mark and labels sit halfway between the slant end and the stub end.
        _currentPoint0.X += (_currentPoint.X - _currentPoint0.X) / 2
        createLineMark(_currentPoint0, lines, LineMarkType.Horizontal)
        drawWiringText(_currentPoint0.X, _currentPoint0.Y + 12, Me.ABStr, targetLayer, Color.Red, SdoShapePinTypes.CenterBottom, False)
        drawWiringText(_currentPoint0.X, _currentPoint0.Y, s, targetLayer, Color.Red, SdoShapePinTypes.CenterBottom, False)

        lines.Add(_currentPoints)

        '//
        _currentPoints = New List(Of Point)()

        Dim currentPoint2 As Point = flowSelectorInstance.Shape.Pin.ToPoint
        currentPoint2.Y += flowSelectorInstance.Shape.Height / 2

        _currentPoint = currentPoint2
        _currentPoints.Add(_currentPoint)

        ' The selector stub moves 10 in X and 25 in Y before running to the next 200 column,
        ' capped at 50 past the pin as in Series3.
        _currentPoint.X += 10
        _currentPoint.Y += 25
        _currentPoints.Add(_currentPoint)

        _currentPoint0 = _currentPoint
        _currentPoint.X = (Math.Floor(currentPoint2.X / 200) + 1) * 200
        If _currentPoint.X - currentPoint2.X > 50 Then
            _currentPoint.X = currentPoint2.X + 50
        End If
        _currentPoints.Add(_currentPoint)

        _currentPoint0.X += (_currentPoint.X - _currentPoint0.X) / 2
        createLineMark(_currentPoint0, lines, LineMarkType.Horizontal)
        drawWiringText(_currentPoint0.X, _currentPoint0.Y + 12, Me.ABStr, targetLayer, Color.Red, SdoShapePinTypes.CenterBottom, False)
        drawWiringText(_currentPoint0.X, _currentPoint0.Y, s, targetLayer, Color.Red, SdoShapePinTypes.CenterBottom, False)

        lines.Add(_currentPoints)

        drawingWiring(decorationLayer, lines, Color.Red, Nothing, GlobalModule.InstDiagramViewOption.none, Nothing, False)
    End Sub
    ''' <summary>
    ''' For each multi selector, walks outlets 0 to BranchCount minus 1. It finds the tube leaving
    ''' each outlet, then draws info and unit wiring for the outlets that pass the filters below.
    ''' </summary>
    Private Sub drawMultiFS(targetLayer As GlobalModule.ReservedLayerKeys, ByRef lines As List(Of List(Of Point)), floorkey As Integer, isReport As Boolean)
        ' Unlike the single case, selectors on every floor are walked. floorkey only gates
        ' drawFSInfo and is forwarded to drawFSIndoorUnit.
        Dim multiFss = _ts.FlowSelectors.Where(Function(item) item.Master.IsMulti)

        If multiFss.Any Then
            For Each fs In multiFss
                '//br 多数RoomAC,台数カウントを入れる、タスク No.405 
                If fs.Master Is Nothing Then
                    Continue For
                End If

                Dim secondaryCount As Integer = fs.Master.BranchCount
                Dim seriesIFS As New SortedList(Of Integer, Branch)
                Dim chameleonSeriesIFlg As Boolean = (fs.Master.SeriesKey = 1 OrElse fs.Master.SeriesKey = 5)
                For pointindex As Integer = 0 To fs.Master.BranchCount - 1
                    If fs.Shape Is Nothing Then
                        Exit For
                    End If

                    Dim flg As Boolean = True
                    ' br is the one-based outlet number passed to both drawing calls.
                    Dim br As Integer = pointindex + 1 '//多数、少数台数グループロジックに１系統と数える

                    ' Outlet locations start at function point 2 of the selector's shape, so
                    ' outlet 0 uses point 2.
                    Dim fsPoint As SdoPoint = fs.Shape.FunctionPoints(2 + pointindex).Location
                    Dim outTubeIndex As Integer = 0
                    Dim outTube As Tube = Nothing
                    For tbn As Integer = 0 To fs.OutItems.Count - 1
                        Dim tuben As Tube = TryCast(fs.OutItems(tbn), Tube)
                        If tuben IsNot Nothing AndAlso tuben.Shape IsNot Nothing Then
                            ' Only a tube with exactly one out item that touches this outlet's
                            ' point is taken. The first match in OutItems wins, and its index is
                            ' passed on.
                            If tuben.OutItems.Count = 1 AndAlso tuben.CheckConnection(fsPoint) Then
                                outTube = tuben
                                outTubeIndex = tbn
                                Exit For
                            End If
                        End If
                    Next

                    If outTube IsNot Nothing AndAlso outTube.Shape IsNot Nothing Then
                        ' For SeriesKey 1 or 5, outlets are paired: the branch fed from an even
                        ' outlet is recorded, and the next odd outlet is skipped when its tube
                        ' feeds that same Branch instance. For example, outlets 0 and 1 both
                        ' reaching branch B draw only outlet 0.
                        If chameleonSeriesIFlg Then
                            Dim outBranch As Branch = TryCast(outTube.OutItems(0), Branch)
                            If outBranch IsNot Nothing Then
                                If pointindex Mod 2 = 0 Then
                                    If Not seriesIFS.ContainsKey(pointindex) Then
                                        seriesIFS.Add(pointindex, outBranch)
                                    End If
                                ElseIf seriesIFS.ContainsKey(pointindex - 1) AndAlso seriesIFS(pointindex - 1) Is outBranch Then
                                    flg = False
                                End If
                            End If

                        End If

                        If flg Then
                            '//上で繋がれているユニットがみんな従属ユニットなら、追加しない、タスク No.452
                            Dim dws As List(Of IndoorUnit) = _ts.Connection.GetBottomConnectedIndoorUnits(outTube, Nothing)
                            If dws.Any Then
                                If dws.Where(Function(iiu) iiu.GroupControl = GroupControlStats.Follwer).Count = dws.Count Then
                                    flg = False
                                End If
                            End If
                        End If

                        If flg Then
                            If fs.FloorKey = floorkey Then
                                drawFSInfo(pointindex, secondaryCount, fs, targetLayer, lines, isReport, br)
                            End If
                            drawFSIndoorUnit(outTubeIndex, fs, targetLayer, lines, floorkey, br)
                        End If
                    End If
                Next
                ' Leak detector options are drawn once per multi selector that has a shape, after
                ' all its outlets.
                If fs.Shape IsNot Nothing Then
                    drawOptLeakDetectors(fs.Shape, targetLayer, fs.HasLeakDetectorInterface, fs.HasLeakDetector, fs.HasLDIFBatteryKit, lines)
                End If
            Next
        End If
    End Sub
#End Region

End Class
