' Builds the ordered list of shapes that a wiring route visits on one unit layer. Special system
' types are handed to dedicated routing functions. Otherwise the function gathers indoor units (or
' ventilators and ERV kits), leak detector interfaces, optional risers, and point shapes it
' generates beside flow selectors and shutoff valves. The outdoor unit, or a riser used in its
' place, heads the list and decides whether the route starts from the left or right end of a row;
' that choice also ends up in the rootingType field. The remaining shapes are then taken greedily,
' row by row from the largest Y down, flipping horizontal direction whenever the route leaves a
' row, so the result snakes through the layout.
Option Strict Off
Imports System.Data.OleDb
Imports ST.Common.FSO.FSO
Imports Belnedex.DrawingObjects
Imports System.Math
Imports C1.Win.C1FlexGrid
Imports Belnedex.ExBook.EC
Imports Belnedex.CadDrawing
Imports ST.Common.Base.PropertyBag
Imports ST.Common.FSO
Imports ST.Common
Imports System.Linq
Partial Public Class AutoWiring

    'ConvertToIDorLC用独自ロジック
    Protected Function getRootingList(ByVal floorkey As Integer, Optional ByVal isVentilator As Boolean = False, Optional ByVal alwayStartLeft As Boolean = False, Optional ByVal drawMode As Integer = 0, Optional ByVal includeRiserAtIndoors As Boolean = False) As List(Of SdoShape)

        'RACの輸送コンプレッサー用ルーティングロジック----
        Dim retList As New List(Of SdoShape)
        ' Each of these branches returns a list built by a dedicated routing function, so the
        ' general algorithm below runs only for systems matching none of them.
        If _ts.IsLC OrElse _ts.IsRAC Then
            retList = GetRootingListForLC(floorkey, alwayStartLeft, drawMode, True)
            Return retList
        ElseIf _ts.IsIMS Then
            retList = GetRootingListForIMS(floorkey)
            Return retList
        ElseIf _ts.isLargePAC Then
            retList = GetRootingListForPAC(floorkey)
            Return retList
        ElseIf Me.isIndividualFloors AndAlso _ts.Floors.Count >= 2 Then
            ' With separate floors on two or more floors, ventilator routing gets an empty list
            ' here; only non-ventilator routing is delegated.
            If Not isVentilator Then
                retList = GetRootingListForSeparateFloor(floorkey, isVentilator, alwayStartLeft, drawMode, includeRiserAtIndoors)
            End If
            Return retList
        End If

        'オンライン/ファン分離/スプリットオンライン外機間BP――――――――――――――――――---

        Dim OutdoorUnit As SdoShape = Nothing
        ' These are the candidate stops still to be placed; the final loop removes each one as it
        ' is appended to retList.
        Dim AddElementList As New List(Of SdoShape)

        ' Left is the default direction; the checks below may change it to LeftToRight or Right,
        ' and the field keeps the final value after this function returns.
        Me.rootingType = RootingTypes.Left

        'Online,Splitcassette以外は自由な位置にあればよし。オンラインと外機だけは端で。
        Dim unitLayerKey As GlobalModule.ReservedLayerKeys = GlobalModule.ReservedLayerKeys.Unit
        If Me.isIndividualFloors Then
            ' On separate floors the unit layer key is translated to this floor's key, so every
            ' query below only sees shapes of the requested floor.
            unitLayerKey = _ts.convertToFloorLayerKey(unitLayerKey, floorkey)
        End If

        ' Risers are sorted by Type descending; on separate floors without an outdoor unit, the
        ' first riser in this order heads the route.
        Dim riserList = From item In _ts.Risers Where item.Shape.LayerKey = CInt(unitLayerKey) Order By item.Type Descending

        If includeRiserAtIndoors Then
            For Each r In riserList
                AddElementList.Add(r.Shape)
            Next
        End If

        For Each s As SdoShape In (From item As SdoShape In _ts.SdoPage.Shapes Where item.LayerKey = CInt(unitLayerKey))
            ' Shapes without a Tag are skipped because the Tag's type decides what each shape is.
            If IsNothing(s.Tag) Then
                Continue For
            End If
            If isVentilator Then
                If TypeOf s.Tag Is Ventilator Then
                    AddElementList.Add(s)
                End If
                If TypeOf s.Tag Is ERVKit Then
                    AddElementList.Add(s)
                End If
            Else
                If TypeOf s.Tag Is OutdoorUnit Then
                    ' If several outdoor unit shapes exist, the last one enumerated is kept.
                    OutdoorUnit = s
                ElseIf TypeOf s.Tag Is IndoorUnit Then
                    ' With alwayStartLeft, drawMode 1 keeps only indoor units whose master
                    ' division is RaccParallel, and any other mode drops those units; units with
                    ' no master division are kept in both cases.
                    If alwayStartLeft Then 'ロンネットルーティング用
                        Dim tempII As IndoorUnit = CType(s.Tag, IndoorUnit)
                        If drawMode = 1 Then
                            If Not IsNothing(tempII.MasterDivision) Then
                                If tempII.MasterDivision.TypeEnum <> DivisionsEnum.RaccParallel Then
                                    Continue For
                                End If
                            End If
                        Else
                            If Not IsNothing(tempII.MasterDivision) Then
                                If tempII.MasterDivision.TypeEnum = DivisionsEnum.RaccParallel Then
                                    Continue For
                                End If
                            End If
                        End If
                    End If
                    AddElementList.Add(s)
                End If
            End If
        Next

        ' Leak detector interface shapes on this layer join the stops after the units.
        Dim LeakDetectorIFdata As IEnumerable(Of LeakDetectorIF) = From item In _ts.LeakDetectorIFs Where item.Shape.LayerKey = CInt(unitLayerKey)

        '漏洩検知器のリストを生成
        Dim LDIs As New List(Of SdoShape)
        For Each item In LeakDetectorIFdata
            If IsNothing(item.Shape) Then

                Continue For
            End If
            LDIs.Add(item.Shape)
        Next

        If LDIs.Any Then
            AddElementList.AddRange(LDIs)
        End If

        Dim fsList As IEnumerable(Of FlowSelector) = From item As FlowSelector In _ts.FlowSelectors Where item.Shape.LayerKey = CInt(unitLayerKey)
        For Each fs As FlowSelector In fsList
            ' Flow selectors are not routed directly: a new point shape is added on the decoration
            ' layer 15 units left of their leak detector interface point, tagged "uvLDI", and that
            ' point joins the route instead.
            Dim pt As SdoPoint = getLeakDetectorIFPoint(fs.Shape)
            pt.X -= 15
            Dim ptShape As SdoPointShape = _ts.SdoPage.Shapes.AddPoint(pt, decorationLayer)
            ptShape.Tag = "uvLDI"
            If Not ptShape Is Nothing Then
                AddElementList.Add(ptShape)
            End If
        Next

        Dim shutlist As IEnumerable(Of ShutoffValve) = From item As ShutoffValve In _ts.ShutoffValves Where item.Shape.LayerKey = CInt(unitLayerKey)
        For Each sv As ShutoffValve In shutlist
            ' Shutoff valves use the same placement, so they also enter the route through a
            ' generated point.
            Dim pt As SdoPoint = getLeakDetectorIFPoint(sv.Shape)
            pt.X -= 15
            Dim ptShape As SdoPointShape = _ts.SdoPage.Shapes.AddPoint(pt, decorationLayer)
            ptShape.Tag = "uvLDI"
            If Not ptShape Is Nothing Then
                AddElementList.Add(ptShape)
            End If
        Next

        If isVentilator Then
            '換気扇
            If AddElementList.Count > 0 Then
            Else
                ' Ventilator routing has no outdoor unit, so with nothing collected there is
                ' nothing to route.
                Return retList
            End If
        Else
            If Me.isIndividualFloors AndAlso riserList.Any Then
                If OutdoorUnit Is Nothing Then
                    ' With no outdoor unit on this floor, the first riser takes its place as the
                    ' head of the route and the others become ordinary stops.
                    For Each r1 In riserList
                        If OutdoorUnit Is Nothing Then
                            OutdoorUnit = r1.Shape
                        Else
                            AddElementList.Add(r1.Shape)

                        End If
                    Next
                Else
                    For Each r1 In riserList
                        AddElementList.Add(r1.Shape)
                    Next
                End If
            End If

            ' A route needs a head and at least one stop; otherwise an empty list is returned.
            If OutdoorUnit Is Nothing OrElse AddElementList.Count <= 0 Then
                Return retList
            End If

            ' LeftToRight is chosen when the outdoor unit lies inside the stops' bounding box:
            ' within their X span inclusive and strictly between their smallest and largest Y.
            ' Example: stops spanning X 0..100 and Y 50..300 with the outdoor unit at (60, 200)
            ' qualify.
            If AddElementList.Min(Function(item As SdoShape) item.Pin.X) <= OutdoorUnit.Pin.X AndAlso _
                AddElementList.Max(Function(item As SdoShape) item.Pin.X) >= OutdoorUnit.Pin.X AndAlso _
                AddElementList.Min(Function(item As SdoShape) item.Pin.Y) < OutdoorUnit.Pin.Y AndAlso _
                AddElementList.Max(Function(item As SdoShape) item.Pin.Y) > OutdoorUnit.Pin.Y Then

                Me.rootingType = RootingTypes.LeftToRight

            End If
        End If


        ' Only stops left of the outdoor unit can start the route; without an outdoor unit
        ' (ventilator routing) every stop counts.
        Dim LeftElements As IEnumerable(Of SdoShape) = From items As SdoShape In AddElementList Where OutdoorUnit Is Nothing OrElse items.Pin.X < OutdoorUnit.Pin.X
        If Not LeftElements.Any Then
            '全て外機より右であれば
            Return retList
        End If

        ' The wiring starts on the row of the left elements with the largest Y and then moves to rows with smaller Y.
        Dim lowestYPoint As Double = LeftElements.Max(Function(item As SdoShape) item.Pin.Y)
        ' This is the X span of the left stops, used to compare the outdoor unit's position
        ' against their midpoint.
        Dim width1 As Double = LeftElements.Min(Function(i As SdoShape) i.Pin.X)
        Dim width2 As Double = LeftElements.Max(Function(i As SdoShape) i.Pin.X)

        Dim firstXPos As Integer = CInt(width1)

        Dim StartRight As Boolean = False

        If isVentilator Then
            Me.rootingType = RootingTypes.Left
        Else
            If Me.rootingType = RootingTypes.LeftToRight Then
                ' These are the distinct row Y values, largest first; UnderYPoints are the rows
                ' with Y below the outdoor unit's. LeftToRight already guarantees at least one
                ' such row, so Last and Max below have values.
                Dim YPoints As IEnumerable(Of Double) = From item As SdoShape In AddElementList Select itemY = item.Pin.Y Order By itemY Descending Distinct
                Dim UnderYPoints = From item In YPoints Where item < OutdoorUnit.Pin.Y
                Dim count As Integer = UnderYPoints.Count
                ' An odd number of rows below the outdoor unit makes the route fall back to Left.
                If count Mod 2 = 1 AndAlso YPoints.Count >= count Then
                    Me.rootingType = RootingTypes.Left
                Else
                    ' When no stop shares the outdoor unit's row, the row with the smallest Y and
                    ' the nearest row below the outdoor unit are checked; if both begin right of
                    ' the outdoor unit, LeftToRight is dropped for Left.
                    If (From item In AddElementList Where item.Pin.Y = OutdoorUnit.Pin.Y).Any = False AndAlso OutdoorUnit.Pin.Y <= YPoints.Max Then

                        '外機と同じラインにあるやつを優先でやる
                        Dim underOutdoorUnitList = From item In AddElementList Where item.Pin.Y = UnderYPoints.Last
                        Dim highestruleline = YPoints.Where(Function(y) y < OutdoorUnit.Pin.Y).Max
                        Dim aboveOutdoorUnitListt = From item In AddElementList Where item.Pin.Y = highestruleline
                        If underOutdoorUnitList.Any AndAlso aboveOutdoorUnitListt.Any Then

                            If underOutdoorUnitList.Min(Function(item As SdoShape) item.Pin.X) > OutdoorUnit.Pin.X Then
                                If aboveOutdoorUnitListt.Min(Function(item As SdoShape) item.Pin.X) > OutdoorUnit.Pin.X Then
                                    Me.rootingType = RootingTypes.Left
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' The route starts from the right end when routing LeftToRight or when the outdoor
            ' unit lies right of the middle of the left stops' X span. Example: left stops at X 10
            ' and 30 have midpoint 20, so an outdoor unit at X 50 starts from the right and sets
            ' Right.
            If rootingType = RootingTypes.LeftToRight OrElse OutdoorUnit.Pin.X > (width1 + (width2 - width1) / 2) Then
                '外機が右側に位置している場合、または右回りでやる場合
                firstXPos = CInt(width2)
                StartRight = True
                If Me.rootingType <> RootingTypes.LeftToRight Then
                    Me.rootingType = RootingTypes.Right
                End If
            End If

            'ロンネットは必ず左から
            If alwayStartLeft Then
                ' alwayStartLeft overrides every direction chosen above.
                firstXPos = CInt(width1)
                StartRight = False
                rootingType = RootingTypes.Left
            End If

            ' For non-ventilator routes the outdoor unit, or its substitute riser, is the first
            ' entry.
            retList.Add(OutdoorUnit)
        End If


        ' The first stop is the first left stop, in collection order, on the row with the largest
        ' Y; it is removed so it is not visited twice.
        Dim firstShape As SdoShape = (From item In LeftElements Where item.Pin.Y = lowestYPoint).First
        retList.Add(firstShape)
        AddElementList.Remove(firstShape)

        ' Each pass appends exactly one remaining shape, because the last fallback searches all of
        ' them, so the loop ends when AddElementList is empty.
        While AddElementList.LongCount > 0

            Dim direction As RootingDirection = RootingDirection.None
            Dim serchList As IEnumerable(Of SdoShape) = Nothing

            ' Candidates are searched in this order: first the rest of the current row in the
            ' current direction, then lower rows on the forward side, then any lower row, and
            ' finally any remaining shape.
            If StartRight Then
                serchList = AddElementList.Where(Function(item As SdoShape) item.Pin.Y = firstShape.Pin.Y AndAlso item.Pin.X < firstShape.Pin.X)
            Else
                serchList = AddElementList.Where(Function(item As SdoShape) item.Pin.Y = firstShape.Pin.Y AndAlso item.Pin.X > firstShape.Pin.X)
            End If

            If direction = RootingDirection.None AndAlso serchList.Any Then
                direction = RootingDirection.Horizontal
            End If

            If serchList.Any = False Then
                If StartRight = False Then
                    serchList = AddElementList.Where(Function(item As SdoShape) item.Pin.Y < firstShape.Pin.Y AndAlso item.Pin.X >= firstShape.Pin.X)
                Else
                    serchList = AddElementList.Where(Function(item As SdoShape) item.Pin.Y < firstShape.Pin.Y AndAlso item.Pin.X <= firstShape.Pin.X)
                End If
            End If

            If direction = RootingDirection.None AndAlso serchList.Any Then
                direction = RootingDirection.Horizontal
            End If

            If serchList.Any = False Then
                serchList = AddElementList.Where(Function(item As SdoShape) item.Pin.Y < firstShape.Pin.Y)
            End If

            If direction = RootingDirection.None AndAlso serchList.Any Then
                direction = RootingDirection.Vertical
            End If

            If serchList.Any = False Then
                serchList = AddElementList.Where(Function(item As SdoShape) True)
                direction = RootingDirection.All
            End If

            '同一軸上が既に見つかっている

            Dim past_X As Double = firstShape.Pin.X
            Dim past_Y As Double = firstShape.Pin.Y

            ' The highest remaining row comes first. Within it, a vertical step picks the row end
            ' the next pass travels away from (rightmost when moving right, leftmost when moving
            ' left), and other steps pick the shape nearest in X. Ties keep collection order.
            Dim orderedSerchItem As IOrderedEnumerable(Of SdoShape) = serchList.OrderByDescending(Function(item As SdoShape) item.Pin.Y)

            '縦軸接続は、縦の上、下の順序で確定
            If direction = RootingDirection.Vertical Then
                If StartRight = False Then
                    orderedSerchItem = orderedSerchItem.ThenByDescending(Function(item As SdoShape) item.Pin.X)
                Else
                    orderedSerchItem = orderedSerchItem.ThenBy(Function(item As SdoShape) item.Pin.X)
                End If
            Else
                orderedSerchItem = orderedSerchItem.ThenBy(Function(item As SdoShape) Abs(item.Pin.X - firstShape.Pin.X))
            End If

            firstShape = orderedSerchItem.First

            ' The direction flips whenever a step leaves the current row or goes against the
            ' current direction. Example: moving left from (30,200), reaching (10,200) keeps the
            ' direction; dropping to (10,100) then flips it, so (30,100) is reached next while
            ' moving right.
            If StartRight Then
                If firstShape.Pin.X >= past_X OrElse Not firstShape.Pin.Y = past_Y Then
                    StartRight = Not StartRight
                End If
            Else
                If firstShape.Pin.X <= past_X OrElse Not firstShape.Pin.Y = past_Y Then
                    StartRight = Not StartRight
                End If
            End If


            retList.Add(firstShape)
            AddElementList.Remove(firstShape)

        End While

        Return retList
    End Function


End Class
