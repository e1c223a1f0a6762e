' Builds, for one floor of a floor-separated drawing, the ordered list of shapes that automatic
' piping links: the outdoor unit (or the floor's start riser), then the floor's indoor-side shapes
' in a back-and-forth order, then the riser the route ends at. GetRootingListForSeparateFloor
' gathers the candidates, reads the floor's riser layout from AnalyzeRiserPosListForSeparateFloor
' to pick the endpoints, and chooses each next shape with the direction predicates below. All of
' those predicates reduce to isCanShapeRooting's sign test on pin coordinates. The method also
' resets and sets class fields (rootingType, riserOneSidePoint, riserOneSideAble,
' riserOneSideLinePos, autoWiringRootGoToIn, autoWiringFirstRootRight) that other members of the
' class can read. PathUtil.IsEqual supplies the layer test behind each filter.
Option Strict On
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports ST.Common.LogUt
Imports ST.Common.PathUt

Partial Public Class AutoWiring

#Region "配管連結の設定"

#Region "空調の配管連結"

#Region "階ごとに独立している空気線図の生成の場合"
    ''' <summary>
    ''' Returns an empty list when there is no riser layout or no usable start shape. Otherwise the
    ''' list begins with the outdoor unit or the start riser. With no floor shapes it ends with a
    ''' riser; with floor shapes it holds every gathered shape once, in visiting order, and ends
    ''' with startFirst when there is one.
    ''' </summary>
    Private Function GetRootingListForSeparateFloor(ByVal floorkey As Integer,
                                                    Optional ByVal isVentilator As Boolean = False,
                                                    Optional alwayStartLeft As Boolean = False,
                                                    Optional ByVal drawMode As Integer = 0,
                                                    Optional ByVal includeRiserAtIndoors As Boolean = False) As System.Collections.Generic.List(Of SdoShape)
        Dim resultList As New System.Collections.Generic.List(Of SdoShape)()
        Dim targetList As New System.Collections.Generic.List(Of SdoShape)
        Dim adjustList As New System.Collections.Generic.List(Of SdoShape)
        Dim outdoorUnitShape As SdoShape = Nothing
        Dim currentFloorList As New System.Collections.Generic.List(Of SdoShape)
        Dim targetRootingList As System.Collections.Generic.IEnumerable(Of SdoShape)
        ' Left is only the value for the early returns; once floor shapes exist it is switched to
        ' LeftToRight further down.
        rootingType = RootingTypes.Left
        Dim autoWiringRiserLayer As GlobalModule.ReservedLayerKeys = GlobalModule.ReservedLayerKeys.Unit
        ' With individual floors, each floor has its own copy of the unit layer, so every layer
        ' filter below must use the converted key.
        If isIndividualFloors Then autoWiringRiserLayer = CType(Me._ts.ConvertToFloorLayerKey(CInt(autoWiringRiserLayer), floorkey), GlobalModule.ReservedLayerKeys)

        'リターン系統にしたい予定はないので全てサプライで行う
        'フロアに属するサプライ系統（通常冷媒の系統）のリスト
        Dim riserList = Me._ts.Risers _
                .Where(Function(item) item.Type <> RISER_TYPE_ENUM.Ventilator _
                        AndAlso PathUtil.IsEqual(item.Shape.Layer, autoWiringRiserLayer) _
                        AndAlso item.Floor IsNot Nothing AndAlso item.Floor.Key = floorkey) _
                .OrderByDescending(Function(item) item.Type)

        ' フロア内の系統判定の制約を緩くする処理を入れる
        If includeRiserAtIndoors Then
            ' Risers join the floor's candidates only on request; they are ordered by Type
            ' descending, so they are added in that order.
            For Each riserItem As Riser In riserList
                currentFloorList.Add(CType(riserItem.Shape, SdoShape))
            Next riserItem
        End If
        'lds
        Dim leakDetectorIfList = Me._ts.LeakDetectorIFs.Where(Function(item) item.Shape IsNot Nothing AndAlso PathUtil.IsEqual(item.Shape.Layer, autoWiringRiserLayer) _
                                                               AndAlso item.MasterFloor IsNot Nothing AndAlso item.MasterFloor.Key = floorkey)
        Dim shapeListOfLDI As New List(Of SdoShape)
        ' The shape is re-checked even though the filter already requires it, so a shape cleared
        ' in between is not added.
        For Each ldi As LeakDetectorIF In leakDetectorIfList
            If ldi.Shape Is Nothing Then Continue For
            shapeListOfLDI.Add(CType(ldi.Shape, SdoShape))
        Next
        If shapeListOfLDI.Any Then
            currentFloorList.AddRange(shapeListOfLDI)
        End If

        ' flow selector
        Dim flowSelectors = Me._ts.FlowSelectors.Where(Function(item) PathUtil.IsEqual(item.Shape.Layer, autoWiringRiserLayer) _
                                                               AndAlso item.MasterFloor IsNot Nothing AndAlso item.MasterFloor.Key = floorkey)
        ' A flow selector is not linked directly: a new point shape is added 15 units left of the
        ' position getLeakDetectorIFPoint returns, on the decoration layer, and that point joins
        ' the candidates.
        For Each flowSelector In flowSelectors
            Dim flowSelectorPoint = Me.getLeakDetectorIFPoint(flowSelector.Shape)
            flowSelectorPoint.X -= 15
            Dim newPoint = Me._ts.SdoPage.Shapes.AddPoint(flowSelectorPoint, decorationLayer)
            newPoint.Tag = "uvLDI"
            If newPoint IsNot Nothing Then
                currentFloorList.Add(CType(newPoint, SdoShape))
            End If
        Next

        ' shutoffvalve
        Dim shutoffValves = Me._ts.ShutoffValves.Where(Function(item) PathUtil.IsEqual(item.Shape.Layer, autoWiringRiserLayer) _
                                                               AndAlso item.MasterFloor IsNot Nothing AndAlso item.MasterFloor.Key = floorkey)
        ' Shutoff valves get the same treatment as flow selectors: a new point 15 units to the
        ' left, tagged the same way.
        For Each shutoffValve In shutoffValves
            Dim flowSelectorPoint = Me.getLeakDetectorIFPoint(shutoffValve.Shape)
            flowSelectorPoint.X -= 15
            Dim newPoint = Me._ts.SdoPage.Shapes.AddPoint(flowSelectorPoint, decorationLayer)
            newPoint.Tag = "uvLDI"
            If newPoint IsNot Nothing Then
                currentFloorList.Add(CType(newPoint, SdoShape))
            End If
        Next
        ' Cleared on every call so one-side riser data from an earlier floor does not carry over
        ' to this one.
        riserOneSidePoint = New SdoPoint
        riserOneSideAble = False
        riserOneSideLinePos.Clear()

        '天井ライン上の図形の探索
        Dim ceilingShapeList = Me._ts.SdoPage.Shapes.Where(Function(item) PathUtil.IsEqual(item.Layer, Me._ts.CeilingLayer))

        ' Only ceiling-layer shapes with a tag count. An OutdoorUnit tag sets outdoorUnitShape,
        ' and if several exist the last one enumerated wins. IndoorUnit shapes become candidates.
        For Each sdoCeilingShape As SdoShape In ceilingShapeList
            If sdoCeilingShape.Tag IsNot Nothing Then
                If TypeOf sdoCeilingShape.Tag Is OutdoorUnit Then
                    '天井ライン上の室外機の設定
                    outdoorUnitShape = sdoCeilingShape
                ElseIf TypeOf sdoCeilingShape.Tag Is IndoorUnit Then
                    '天井ライン上の室内機の設定
                    If alwayStartLeft Then
                        Dim inUnit As IndoorUnit = CType(sdoCeilingShape.Tag, IndoorUnit)
                        ' With alwayStartLeft and drawMode 1, only units with no division or a
                        ' Fresh division are kept. With any other drawMode, Fresh units are
                        ' dropped and units with no division are kept.
                        If drawMode = 1 Then
                            If inUnit.MasterDivision Is Nothing OrElse inUnit.MasterDivision.TypeEnum = FixedIndoorUnitDivision.TypeEnums.Fresh Then
                            Else
                                Continue For
                            End If
                        Else
                            If inUnit.MasterDivision IsNot Nothing AndAlso inUnit.MasterDivision.TypeEnum = FixedIndoorUnitDivision.TypeEnums.Fresh Then Continue For
                        End If
                    End If
                    currentFloorList.Add(CType(sdoCeilingShape, SdoShape))
                End If
            End If
        Next sdoCeilingShape

        ' cList holds per-floor riser layout data; without it no start or end point can be chosen,
        ' so an empty list is returned.
        Dim cList = Me.AnalyzeRiserPosListForSeparateFloor()

        If cList Is Nothing Then
            Return resultList
        End If

        '階番号からリスト番号を割りあてる
        Dim currentListNo As Integer = -1
        ' The list position is matched by floor key, not assumed equal to the floor index. If no
        ' entry matches, currentListNo stays -1.
        For i As Integer = 0 To Me._ts.Floors.Count - 1
            If cList(i)._floorKey = floorkey Then
                currentListNo = i
                Exit For
            End If
        Next
        'エキスパンショエリアから来る場合はoutdoorUnitShape = Nothing
        If outdoorUnitShape Is Nothing AndAlso currentListNo >= 0 AndAlso cList(currentListNo)._setOutdoorUnit = False AndAlso cList(currentListNo)._startKey > 0 Then
            Dim startRiser As Riser = Me._ts.Risers(cList(currentListNo)._startKey)
            outdoorUnitShape = startRiser.Shape
        End If

        ' For floors without their own outdoor unit and with nothing to visit, the result is just
        ' the start and end risers. Middle-riser, top and lowest floors get an empty list instead.
        If cList(currentListNo)._setOutdoorUnit = False Then
            '室外機から配管がない場合
            If outdoorUnitShape Is Nothing Then Return resultList
            If currentFloorList.Count <= 0 Then
                If cList(currentListNo)._useMiddleRiser OrElse cList(currentListNo)._topFloor OrElse cList(currentListNo)._lowestFloor Then Return resultList
                Dim startRiser As Riser = Me._ts.Risers(cList(currentListNo)._startKey)
                resultList.Add(CType(startRiser.Shape, SdoShape))
                Dim endRiser As Riser = Me._ts.Risers(cList(currentListNo)._endKey)
                resultList.Add(CType(endRiser.Shape, SdoShape))
                Return resultList
            End If
        End If

        If outdoorUnitShape Is Nothing Then Return resultList
        ' Nothing to visit: the route is the outdoor unit plus one riser, or an empty list when
        ' the layout provides no usable keys.
        If currentFloorList.Count <= 0 Then
            '室内機とのロータリがない場合

            If cList(currentListNo)._useTwoRiserFloor Then
                'GEシングル山も室外機のすぐ上を通りますバージョン対応
                If cList(currentListNo)._upKey > 0 AndAlso cList(currentListNo)._downKey > 0 Then
                    resultList.Add(outdoorUnitShape)
                    Dim upRiser As Riser = Me._ts.Risers(cList(currentListNo)._upKey)
                    Dim downRiser As Riser = Me._ts.Risers(cList(currentListNo)._downKey)
                    ' Squared distances are enough to compare. For example, outdoor at (0,0), up
                    ' riser at (3,4) gives 25 and down riser at (6,0) gives 36, so the up riser is
                    ' near; ties also go to the up riser.
                    Dim upRiserDis As Double = ((outdoorUnitShape.Pin.X - upRiser.Shape.Pin.X) ^ 2 + (outdoorUnitShape.Pin.Y - upRiser.Shape.Pin.Y) ^ 2)
                    Dim downRiserDis As Double = ((outdoorUnitShape.Pin.X - downRiser.Shape.Pin.X) ^ 2 + (outdoorUnitShape.Pin.Y - downRiser.Shape.Pin.Y) ^ 2)
                    Dim nearRiser As Riser = If(upRiserDis <= downRiserDis, upRiser, downRiser)
                    Dim farRiser As Riser = If(upRiserDis <= downRiserDis, downRiser, upRiser)
                    resultList.Add(nearRiser.Shape)
                    ' The far riser is not put in the list; its pin is kept in riserOneSidePoint,
                    ' with riserOneSideAble set so it can be used later.
                    riserOneSidePoint = farRiser.Shape.Pin
                    riserOneSideAble = True
                End If
            ElseIf cList(currentListNo)._endKey > 0 Then
                resultList.Add(outdoorUnitShape)
                Dim endRiser As Riser = Me._ts.Risers(cList(currentListNo)._endKey)
                resultList.Add(endRiser.Shape)
            End If
            Return resultList
        End If

        rootingType = RootingTypes.LeftToRight

        ' CInt rounds to the nearest integer, so a fractional extreme Y is rounded before the
        ' comparisons below. Those comparisons only exclude whole-number rows.
        Dim maxY As Integer = CInt(currentFloorList.Max(Function(item) item.Pin.Y))
        Dim minY As Integer = CInt(currentFloorList.Min(Function(item) item.Pin.Y))

        'スタートと室内機が上にあるかどうか（室内機が左から順番にグルグルつながれ、最後にスタートにつながれば上とする）
        Dim drawTargetListForFloor = currentFloorList.Where(Function(item) item.Pin.Y - Math.Truncate(item.Pin.Y) = 0 AndAlso item.Pin.Y <> minY)
        Dim minX As Integer = CInt(currentFloorList.Min(Function(i) i.Pin.X))
        Dim maxX As Integer = CInt(currentFloorList.Max(Function(i) i.Pin.X))


        '室内機のため、最後にエンドにつなぐフラグは立てない
        Dim isLastToEnd As Boolean = False

        ' The route always starts at the outdoor unit (or at the start riser that replaced it).
        resultList.Add(outdoorUnitShape)

        ' startFirst is the riser the route returns to at the end. It is appended last, after all
        ' floor shapes.
        Dim startFirst As SdoShape = Nothing
        If currentListNo >= 0 AndAlso cList(currentListNo)._setOutdoorUnit = True Then
            If cList(currentListNo)._useTwoRiserFloor Then
                If cList(currentListNo)._upKey > 0 AndAlso cList(currentListNo)._downKey > 0 Then
                    Dim upRiser As Riser = Me._ts.Risers(cList(currentListNo)._upKey)
                    Dim downRiser As Riser = Me._ts.Risers(cList(currentListNo)._downKey)
                    ' Same nearest-riser choice as above, but here the near riser becomes the
                    ' closing shape instead of being added right away.
                    Dim upRiserDis As Double = ((outdoorUnitShape.Pin.X - upRiser.Shape.Pin.X) ^ 2 + (outdoorUnitShape.Pin.Y - upRiser.Shape.Pin.Y) ^ 2)
                    Dim downRiserDis As Double = ((outdoorUnitShape.Pin.X - downRiser.Shape.Pin.X) ^ 2 + (outdoorUnitShape.Pin.Y - downRiser.Shape.Pin.Y) ^ 2)
                    Dim nearRiser As Riser = If(upRiserDis <= downRiserDis, upRiser, downRiser)
                    Dim farRiser As Riser = If(upRiserDis <= downRiserDis, downRiser, upRiser)
                    startFirst = nearRiser.Shape
                    riserOneSidePoint = farRiser.Shape.Pin
                    riserOneSideAble = True
                End If
            Else
                If cList(currentListNo)._endKey > 0 Then
                    Dim endRiser As Riser = Me._ts.Risers(cList(currentListNo)._endKey)
                    startFirst = endRiser.Shape
                End If
            End If
        ElseIf currentListNo >= 0 AndAlso cList(currentListNo)._setOutdoorUnit = False _
                AndAlso cList(currentListNo)._endKey > 0 Then
            Dim endRiser As Riser = Me._ts.Risers(cList(currentListNo)._endKey)
            startFirst = endRiser.Shape
        End If

        '2015/08/06 室外機を通り抜けて逆に配管するフラグの設定
        Dim isGoNext As Boolean = False
        Dim autoWiringFirstRoot As SdoShape = Nothing
        Me.autoWiringRootGoToIn = False
        Me.autoWiringFirstRootRight = False

        ' With no closing riser, the route always runs in the forward (isGoNext) mode.
        If startFirst Is Nothing Then
            isGoNext = True
            Dim drawTargetListForFloorYList = currentFloorList.Select(Function(item) item.Pin.Y).OrderByDescending(Function(itemY) itemY).Distinct()
            ' Counts the distinct whole-number rows other than the lowest. For rows at Y 10, 20
            ' and 30 with minY 10, the count is 2; because it is even, the route starts at the
            ' rightmost shape of rows 20 and 30.
            Dim lineFloorCount As Integer = drawTargetListForFloorYList.Where(Function(i) Math.Truncate(i) = i AndAlso i <> minY).Count()

            Dim endTargetList As IEnumerable(Of SdoShape) = drawTargetListForFloor
            If lineFloorCount Mod 2 = 0 Then
                ' A count of 0 leaves endTargetList empty (every whole-number row is the one left out),
                ' so the first shape comes from the whole floor, here and in the branches below.
                If lineFloorCount = 0 Then
                    autoWiringFirstRoot = (From item In currentFloorList Order By item.Pin.X Ascending).First
                    isLastToEnd = False
                    Me.autoWiringRootGoToIn = True
                Else
                    autoWiringFirstRoot = (From item In endTargetList Order By item.Pin.X Descending).First
                    isLastToEnd = True
                End If
            Else
                ' An odd count means the first row starts from its left end.
                autoWiringFirstRoot = (From item In endTargetList Order By item.Pin.X Ascending).First
                isLastToEnd = False
                Me.autoWiringRootGoToIn = True
            End If
        Else
            '室外機と室内機が上にあるかどうか（室内機が左から順番にグルグルつながれ、最後に室外機につながれば上とする）
            If outdoorUnitShape.Pin.Y >= startFirst.Pin.Y Then
                isGoNext = True
            End If
            Dim drawTargetListForFloorYList = currentFloorList.Select(Function(itemY) itemY.Pin.Y).OrderByDescending(Function(val) val).Distinct()
            Dim lineFloorCount = drawTargetListForFloorYList.Where(Function(i) Math.Truncate(i) = i AndAlso i <> minY).Count()
            If Not isGoNext Then
                lineFloorCount = drawTargetListForFloorYList.Where(Function(i) Math.Truncate(i) = i AndAlso i <> maxY).Count()
            End If

            Dim isFirstStartLeft As Boolean = False
            isFirstStartLeft = (lineFloorCount Mod 2 = 0)

            If isGoNext Then
                Dim endTargetList As IEnumerable(Of SdoShape) = drawTargetListForFloor
                If isFirstStartLeft Then
                    If lineFloorCount = 0 Then
                        autoWiringFirstRoot = currentFloorList.OrderBy(Function(item) item.Pin.X).First
                        isLastToEnd = False
                        Me.autoWiringRootGoToIn = True
                    Else
                        '先頭の室内機を取得する
                        autoWiringFirstRoot = (From item In endTargetList Order By item.Pin.X Descending).First
                        isLastToEnd = True
                    End If
                Else
                    '先頭の室内機を取得する
                    autoWiringFirstRoot = endTargetList.OrderBy(Function(item) item.Pin.X).First
                    isLastToEnd = False
                    Me.autoWiringRootGoToIn = True
                End If
            Else
                ' 室外機無視でつなげられる室内機のリストを取得する
                Dim endTargetList As IEnumerable(Of SdoShape) = currentFloorList.Where(Function(item) item.Pin.Y - Math.Truncate(item.Pin.Y) = 0 AndAlso item.Pin.Y <> maxY)
                If isFirstStartLeft Then
                    If lineFloorCount = 0 Then
                        autoWiringFirstRoot = (From item In currentFloorList Order By item.Pin.X Ascending).First
                        isLastToEnd = False
                        Me.autoWiringRootGoToIn = True
                    Else
                        '先頭の室内機を取得する
                        autoWiringFirstRoot = (From item In endTargetList Order By item.Pin.X Descending).First
                        isLastToEnd = True
                    End If
                Else
                    '先頭の室内機を取得する
                    autoWiringFirstRoot = (From item In endTargetList Order By item.Pin.X Ascending).First
                    isLastToEnd = False
                    Me.autoWiringRootGoToIn = True
                End If

            End If

            Dim singleLine As Boolean = True
            ' singleLine stays True only when every floor shape shares the Y of both the closing
            ' riser and the outdoor unit.
            For j As Integer = 0 To currentFloorList.Count - 1
                If startFirst.Pin.Y <> currentFloorList(j).Pin.Y OrElse outdoorUnitShape.Pin.Y <> currentFloorList(j).Pin.Y Then
                    singleLine = False
                    Exit For
                End If
            Next
            If singleLine Then
                ' On one shared row with the closing riser left of the outdoor unit, the chain
                ' starts at the rightmost shape and runs leftward. autoWiringFirstRootRight
                ' records this for other members.
                If startFirst.Pin.X < outdoorUnitShape.Pin.X Then
                    '室外機より左にスタートがある場合、右端の室内機からつなげる
                    autoWiringFirstRoot = (From item In currentFloorList Order By item.Pin.X Descending).First
                    isLastToEnd = True
                    Me.autoWiringRootGoToIn = False
                    Me.autoWiringFirstRootRight = True
                End If
            End If
        End If


        ' The first shape is removed from the pool so the loop below never revisits it; each loop
        ' pass removes exactly one shape, so the loop ends.
        resultList.Add(autoWiringFirstRoot)
        currentFloorList.Remove(autoWiringFirstRoot)

        '最後に全ての室内機を結ぶ
        Do While currentFloorList.LongCount > 0

            Dim currentDirection As RootingDirection = RootingDirection.None
            targetRootingList = Nothing
            ' Candidate tiers are tried in order until one is non-empty. Tier one depends on both
            ' flags: right-and-above, straight below, same row to the right, or anywhere below.
            ' The Where queries are lazy and read autoWiringFirstRoot when enumerated, which
            ' happens before it is reassigned.
            If isLastToEnd Then
                If isGoNext Then
                    targetRootingList = currentFloorList.Where(Function(item) Me.isCanRightUpShapeRooting(item, autoWiringFirstRoot))
                Else
                    targetRootingList = currentFloorList.Where(Function(item) Me.isCandownShapeRootingOnlyVertical(item, autoWiringFirstRoot))
                End If
            ElseIf isGoNext Then
                targetRootingList = currentFloorList.Where(Function(item) Me.isCanRightShapeRootingOnlyHorizon(item, autoWiringFirstRoot))
            Else
                targetRootingList = currentFloorList.Where(Function(item) Me.isCandownShapeRooting(item, autoWiringFirstRoot))
            End If
            If currentDirection = RootingDirection.None _
                    AndAlso targetRootingList.Any Then
                currentDirection = RootingDirection.Horizontal
            End If
            If Not targetRootingList.Any Then
                ' Tier two: below-right or above-left when not heading back; same row or anywhere
                ' below when isLastToEnd is set.
                If Not isLastToEnd Then
                    If isGoNext Then
                        targetRootingList = currentFloorList.Where(Function(item) Me.isCanDownShapeRootingToBottomRight(item, autoWiringFirstRoot))
                    Else
                        targetRootingList = currentFloorList.Where(Function(item) Me.isCanDownShapeRootingToTopLeft(item, autoWiringFirstRoot))
                    End If
                ElseIf isGoNext Then
                    targetRootingList = currentFloorList.Where(Function(item) Me.isCanDownShapeRootingOnlyHorizon(item, autoWiringFirstRoot))
                Else
                    targetRootingList = currentFloorList.Where(Function(item) Me.isCanDownShapeRooting(item, autoWiringFirstRoot))
                End If
            End If
            If currentDirection = RootingDirection.None _
                    AndAlso targetRootingList.Any Then
                currentDirection = RootingDirection.Horizontal
            End If
            If Not targetRootingList.Any Then
                ' Tier three takes shapes diagonally left, above in forward mode and below
                ' otherwise, and marks the move as vertical.
                If isGoNext Then
                    targetRootingList = currentFloorList.Where(Function(item) Me.isCanLeftUpShapeRooting(item, autoWiringFirstRoot))
                Else
                    targetRootingList = currentFloorList.Where(Function(item) Me.isCanLeftDownShapeRooting(item, autoWiringFirstRoot))
                End If
            End If
            If currentDirection = RootingDirection.None _
                    AndAlso targetRootingList.Any Then
                currentDirection = RootingDirection.Vertical
            End If
            If Not targetRootingList.Any Then
                ' Last resort: any remaining shape qualifies, ranked only by the ordering below.
                targetRootingList = currentFloorList.Where(Function(item) True)
                currentDirection = RootingDirection.All
            End If

            '2015/08/06 縦横最短
            Dim points As IOrderedEnumerable(Of SdoShape)
            Dim defaultX As Double = autoWiringFirstRoot.Pin.X
            Dim defaultY As Double = autoWiringFirstRoot.Pin.Y
            ' Candidates are ranked by row first, highest first in forward mode and lowest first
            ' otherwise, so rows are finished one at a time.
            points = From item In targetRootingList Order By item.Pin.Y Descending
            If Not isGoNext Then
                points = From item In targetRootingList Order By item.Pin.Y Ascending
            End If
            ' Vertical moves break ties by X, leftmost first when heading back and rightmost
            ' otherwise. Other moves take the nearest shape by squared distance to the current
            ' shape.
            If currentDirection = RootingDirection.Vertical Then
                If isLastToEnd Then
                    points = points.ThenBy(Function(item) item.Pin.X)
                Else
                    points = points.ThenByDescending(Function(item) item.Pin.X)
                End If
            Else
                points = points.ThenBy(Function(item) (item.Pin.Y - autoWiringFirstRoot.Pin.Y) ^ 2 + (item.Pin.X - autoWiringFirstRoot.Pin.X) ^ 2)
            End If
            ' First is evaluated here, before autoWiringFirstRoot changes, so the lazy filters and
            ' the distance key still measure from the previous shape.
            autoWiringFirstRoot = points.First

            '2015/08/25 ロータリースタート直後にI字配管がある室内機が配管を戻る際、横配管中でなおかつ
            'ロータリースタート直後にY座標の差がない場合にロータリースタートを右回転に設定し直す
            If isLastToEnd Then
                If autoWiringFirstRoot.Pin.X >= defaultX _
                        OrElse autoWiringFirstRoot.Pin.Y <> defaultY Then
                    isLastToEnd = Not isLastToEnd
                End If
            Else
                If autoWiringFirstRoot.Pin.X <= defaultX _
                        OrElse autoWiringFirstRoot.Pin.Y <> defaultY Then
                    isLastToEnd = Not isLastToEnd
                End If
            End If
            resultList.Add(autoWiringFirstRoot)
            currentFloorList.Remove(autoWiringFirstRoot)
        Loop

        ' The closing riser goes last, so the route ends at the riser chosen before the loop.
        If startFirst IsNot Nothing Then
            resultList.Add(startFirst)
        End If
        Return resultList
    End Function

    ''' <summary>
    ''' item が root から見て指定方向にあるか。方向は符号（-1:左/下, 0:同じ線上, 1:右/上）、Nothing は問わない
    ''' </summary>
    Private Function isCanShapeRooting(item As SdoShape, root As SdoShape, dirX As Integer?, dirY As Integer?) As Boolean
        ' Math.Sign turns each offset into -1, 0 or 1 and compares it with the requested
        ' direction; Nothing skips that axis. For example, item (10,5) against root (4,5) gives
        ' (1,0), which matches only isCanRightShapeRootingOnlyHorizon. A 0 direction requires
        ' exactly equal coordinates.
        Return (Not dirX.HasValue OrElse Math.Sign(item.Pin.X - root.Pin.X) = dirX.Value) _
            AndAlso (Not dirY.HasValue OrElse Math.Sign(item.Pin.Y - root.Pin.Y) = dirY.Value)
    End Function

    ''' <summary>
    ''' Strictly right of and above root.
    ''' </summary>
    Private Function isCanRightUpShapeRooting(item As SdoShape, root As SdoShape) As Boolean
        Return isCanShapeRooting(item, root, 1, 1)
    End Function

    ''' <summary>
    ''' Same X as root and below it.
    ''' </summary>
    Private Function isCanDownShapeRootingOnlyVertical(item As SdoShape, root As SdoShape) As Boolean
        Return isCanShapeRooting(item, root, 0, -1)
    End Function

    ''' <summary>
    ''' Same Y as root and to its right.
    ''' </summary>
    Private Function isCanRightShapeRootingOnlyHorizon(item As SdoShape, root As SdoShape) As Boolean
        Return isCanShapeRooting(item, root, 1, 0)
    End Function

    ''' <summary>
    ''' Below root at any X.
    ''' </summary>
    Private Function isCanDownShapeRooting(item As SdoShape, root As SdoShape) As Boolean
        Return isCanShapeRooting(item, root, Nothing, -1)
    End Function

    ''' <summary>
    ''' Right of and below root.
    ''' </summary>
    Private Function isCanDownShapeRootingToBottomRight(item As SdoShape, root As SdoShape) As Boolean
        Return isCanShapeRooting(item, root, 1, -1)
    End Function

    ''' <summary>
    ''' Left of and above root: the same test as isCanLeftUpShapeRooting.
    ''' </summary>
    Private Function isCanDownShapeRootingToTopLeft(item As SdoShape, root As SdoShape) As Boolean
        Return isCanShapeRooting(item, root, -1, 1)
    End Function

    ''' <summary>
    ''' Same Y as root at any X; the root itself is no longer in the pool when this is used.
    ''' </summary>
    Private Function isCanDownShapeRootingOnlyHorizon(item As SdoShape, root As SdoShape) As Boolean
        Return isCanShapeRooting(item, root, Nothing, 0)
    End Function

    ''' <summary>
    ''' Left of and above root.
    ''' </summary>
    Private Function isCanLeftUpShapeRooting(item As SdoShape, root As SdoShape) As Boolean
        Return isCanShapeRooting(item, root, -1, 1)
    End Function

    ''' <summary>
    ''' Left of and below root.
    ''' </summary>
    Private Function isCanLeftDownShapeRooting(item As SdoShape, root As SdoShape) As Boolean
        Return isCanShapeRooting(item, root, -1, -1)
    End Function

#End Region

#End Region

#End Region

End Class

''' <summary>
''' 図形のレイヤー判定
''' </summary>
Friend Module PathUtil
    ''' <summary> レイヤーが指定キーのレイヤーか </summary>
    Public Function IsEqual(ByVal layer As SdoLayer, ByVal layerKey As GlobalModule.ReservedLayerKeys) As Boolean
        ' A missing layer gives False rather than an error; otherwise the layer's integer key is
        ' compared with the enum value, including floor-converted keys.
        Return layer IsNot Nothing AndAlso layer.Key = CInt(layerKey)
    End Function
End Module
