' Traces connections between drawing objects and rebuilds control-wire links from geometry. Two
' recursive walks follow InItems or OutItems from a start object, and each branch gets its own
' copy of the visited-key dictionary. One walk sums equivalent lengths and the other collects
' route objects. Both stop at the first branch that reaches endObj, reported through the ByRef
' hitFlag, or else keep the largest result. RefreshControlWireInOuts works through a fixed order:
' clear the active floor's wire links, attach wires to the outdoor unit or risers, route onward,
' attach dangling ends, repair, then restyle branch end markers.
Option Strict Off
Option Explicit On
Imports Belnedex.DrawingObjects

Partial Public Class TubingSystemConnection

    ''' <summary>
    ''' Walks upstream through InItems when isBottom is False and downstream through OutItems
    ''' otherwise, adding each non-tube object's equivalent length. With endObj, the first branch
    ''' that sets hitFlag supplies the branch value. Without endObj, the largest branch value is
    ''' used, so the result is the length along the longest path.
    ''' </summary>
    Public Function GetConnectEquivalentLength(ByVal isBottom As Boolean, ByVal startObj As Object, ByRef hitFlag As Boolean, Optional ByVal endObj As Object = Nothing, Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing) As Decimal

        Dim reVal As Decimal = 0

        '終端IDと開始IDが同じであれば
        If (startObj Is endObj) Then
            hitFlag = True
            Return reVal
        End If

        ' Only the top-level call arrives with Nothing here, because recursive calls always pass a
        ' per-branch copy.
        If checkedList Is Nothing Then
            checkedList = New Dictionary(Of ObjectTypeKeys, List(Of Integer))
        End If

        Dim objType As ObjectTypeKeys = GlobalModule.GetObjectType(startObj)

        '-- add 2015/02/05
        If objType <> ObjectTypeKeys.配管 Then
            ' GetObjectEquivalentLength as written returns 0 for any object, so this term adds 0.
            reVal += GetObjectEquivalentLength(startObj)
        End If

        '配管系オブジェクトの取得
        Dim item As ISystemObject = TryCast(startObj, ISystemObject)

        ' Visited keys are filed under the current object's type. A neighbor is therefore skipped
        ' only when its key was already recorded under this same type higher up the path.
        Dim startObjType As ObjectTypeKeys = GlobalModule.GetObjectType(startObj)

        If Not item Is Nothing Then
            Dim nextColl As ArrayList = Nothing
            If Not isBottom Then
                nextColl = item.InItems
            Else
                nextColl = item.OutItems
            End If
            If nextColl.Count > 0 Then

                Dim hVal As Decimal = 0
                For Each itemIn As ISystemObject In nextColl
                    ' Each neighbor gets a deep copy, with lists copied and Nothing entries kept.
                    ' Keys added while exploring one neighbor never hide it from a sibling, so
                    ' only ancestors on the current path count as visited, which stops cycles
                    ' without blocking parallel branches.
                    Dim memList As New Dictionary(Of ObjectTypeKeys, List(Of Integer))
                    For Each checkedPair As KeyValuePair(Of ObjectTypeKeys, List(Of Integer)) In checkedList
                        memList.Add(checkedPair.Key, If(checkedPair.Value Is Nothing, Nothing, New List(Of Integer)(checkedPair.Value)))
                    Next
                    If memList.ContainsKey(startObjType) = False Then
                        memList.Add(startObjType, New List(Of Integer))
                    End If

                    If memList(startObjType).Contains(itemIn.Key) = False Then
                        memList(startObjType).Add(itemIn.Key)

                        '接続先に向けこのメソッドを再帰的呼び出し。最も大きい値を格納。
                        Dim wkVal As Decimal = Me.GetConnectEquivalentLength(isBottom, itemIn, hitFlag, endObj, memList)
                        ' hitFlag is shared ByRef with the caller, so a hit anywhere below is
                        ' visible right after the call and the loop stops at that branch. If no
                        ' branch hits, hVal stays 0 and only this object's own length is returned.
                        If Not endObj Is Nothing Then
                            If hitFlag = True Then
                                hVal = wkVal
                                Exit For
                            End If
                        Else
                            ' A strict comparison means the earlier of equal branches wins. If
                            ' every branch yields 0, hVal stays 0.
                            If wkVal > hVal Then
                                hVal = wkVal
                            End If
                        End If
                    End If
                Next
                reVal += hVal
            End If
        End If

        ' Rounding happens at every recursion level, so child values are already rounded up to two
        ' decimals before they are added here.
        Return ConvertValue.RoundUp(reVal, 2)

    End Function
    ''' <summary>
    ''' Returns startObj followed by the first branch reaching endObj (startObj alone when none does),
    ''' or by the longest route below it when no endObj is given. When a branch reaches endObj,
    ''' that call returns an empty list, so endObj itself is never in the route.
    ''' </summary>
    Public Function GetConnectRoute(ByVal isBottom As Boolean, ByVal startObj As Object, ByRef hitFlag As Boolean, Optional ByVal endObj As Object = Nothing, Optional ByVal checkedList As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = Nothing) As ArrayList

        Dim routeList As New ArrayList

        '終端IDと開始IDが同じであれば
        If (startObj Is endObj) Then
            hitFlag = True
            Return routeList
        End If

        If checkedList Is Nothing Then
            checkedList = New Dictionary(Of ObjectTypeKeys, List(Of Integer))
        End If

        routeList.Add(startObj)

        '配管系オブジェクトの取得
        Dim item As ISystemObject = TryCast(startObj, ISystemObject)

        Dim startObjType As ObjectTypeKeys = GlobalModule.GetObjectType(startObj)

        If Not item Is Nothing Then
            Dim nextColl As ArrayList = Nothing
            If Not isBottom Then
                nextColl = item.InItems
            Else
                nextColl = item.OutItems
            End If
            If nextColl.Count > 0 Then

                ' hVal only holds the chosen branch's item count for comparison. The list itself
                ' is kept in hCollection.
                Dim hVal As Decimal = 0
                Dim hCollection As ArrayList = Nothing
                For Each itemIn As ISystemObject In nextColl
                    Dim memList As New Dictionary(Of ObjectTypeKeys, List(Of Integer))
                    For Each checkedPair As KeyValuePair(Of ObjectTypeKeys, List(Of Integer)) In checkedList
                        memList.Add(checkedPair.Key, If(checkedPair.Value Is Nothing, Nothing, New List(Of Integer)(checkedPair.Value)))
                    Next
                    If memList.ContainsKey(startObjType) = False Then
                        memList.Add(startObjType, New List(Of Integer))
                    End If

                    If memList(startObjType).Contains(itemIn.Key) = False Then
                        memList(startObjType).Add(itemIn.Key)

                        '接続先に向けこのメソッドを再帰的呼び出し。最も大きい値を格納。
                        Dim branchHit As Boolean = False
                        Dim wkCollection As ArrayList = Me.GetConnectRoute(isBottom, itemIn, branchHit, endObj, memList)
                        If branchHit = True Then hitFlag = True
                        If Not endObj Is Nothing Then
                            ' The first branch that reaches endObj is kept.
                            If branchHit = True Then
                                hVal = wkCollection.Count
                                hCollection = wkCollection
                                Exit For
                            End If
                        Else
                            ' Because the comparison is strict, the earlier of equally long routes
                            ' is kept, and an empty branch list is never chosen.
                            If wkCollection.Count > hVal Then
                                hVal = wkCollection.Count
                                hCollection = wkCollection
                            End If
                        End If
                    End If
                Next
                ' hCollection stays Nothing when every neighbor was skipped or, with endObj set,
                ' no branch hit. The route is then startObj alone.
                If hCollection IsNot Nothing Then
                    routeList.AddRange(hCollection)
                End If
            End If
        End If

        Return routeList

    End Function
    ''' <summary>
    ''' Ignores startObj, so every call yields 0.
    ''' </summary>
    Public Function GetObjectEquivalentLength(ByVal startObj As Object) As Decimal

        Return 0

    End Function

    ''' <summary>
    ''' Returns 0 without measuring when there is at most one indoor unit. Otherwise it returns the
    ''' maximum over all indoor units, and starting from 0.0 keeps the result from going below 0.
    ''' </summary>
    Public Function GetFarthestLength(ByVal endObj As Object, Optional ByVal equiv As Boolean = False) As Decimal
        Dim maxLength As Decimal = 0.0
        If _tubingSystem.IndoorUnits.Count > 1 Then
            Dim tempLength As Decimal = 0.0

            For Each i As IndoorUnit In _tubingSystem.IndoorUnits
                tempLength = Me.GetTopConnectedTubeLength(i, endObj, equiv, Nothing)
                maxLength = Math.Max(maxLength, tempLength)
            Next
        End If

        Return maxLength
    End Function

    ''' <summary>
    ''' Large PAC systems are handled by a separate routine. Otherwise only control wires on the
    ''' active floor are rebuilt, from the first outdoor unit, and the method exits early when there
    ''' is no outdoor unit, no outdoor shape or no wire on that floor.
    ''' </summary>
    Public Sub RefreshControlWireInOuts()
        If _tubingSystem.isLargePAC Then
            RefreshControlWireInOuts_LargePPAC()
        Else

            If _tubingSystem.OutdoorUnits.Any = False Then Exit Sub

            Dim targetOutdoor As OutdoorUnit = _tubingSystem.OutdoorUnits.First
            If targetOutdoor.Shape Is Nothing Then Exit Sub

            Dim activeFloorKey As Integer = _tubingSystem.ActiveFloorKey

            ' This is a deferred LINQ query, so it is re-evaluated on each loop below against the
            ' same FloorKey filter.
            Dim targetCWs = From cw As ControlWire In _tubingSystem.ControlWires
                            Where (cw.FloorKey = activeFloorKey)
            If targetCWs.Any = False Then Exit Sub

            '（１）操作配線を解除
            For Each cw As ControlWire In targetCWs
                ' Both collections and both tip connection records are cleared first, so every
                ' link below is derived fresh from shape positions and links from moved shapes
                ' cannot survive.
                cw.InItems.Clear()
                cw.OutItems.Clear()
                If cw.Shape IsNot Nothing Then
                    cw.Shape.ClearLineTipConnectedInfo(SdoLineTipConnectionInfo.TipTypes.始点)
                    cw.Shape.ClearLineTipConnectedInfo(SdoLineTipConnectionInfo.TipTypes.終点)
                End If
            Next

            '-- add 2019/09/01 #3883
            Dim outdoorShape As SdoShape = targetOutdoor.Shape

            '（２）初期状態の接続を作成(室外機・立ち管)
            Dim tempRisers = From rsr As Riser In _tubingSystem.Risers
                             Where (rsr.FloorKey = activeFloorKey)

            ' When the outdoor unit sits on another floor, active-floor risers act as the wire
            ' sources instead. Risers are consulted only in that case.
            If targetOutdoor.FloorKey <> activeFloorKey Then
                outdoorShape = Nothing
            End If

            If outdoorShape Is Nothing AndAlso tempRisers.Any = False Then Exit Sub

            Dim routeWire As New Generic.Dictionary(Of ControlWire, SdoPoint)
            For Each cw As ControlWire In targetCWs
                If cw.Shape Is Nothing Then Continue For
                ' These are the first and last vertexes of the polyline, that is, the wire's two
                ' ends.
                Dim sPt As SdoPoint = cw.Shape.Vertexes.Item(0)
                Dim ePt As SdoPoint = cw.Shape.Vertexes.Item(cw.Shape.Vertexes.Count - 1)
                If outdoorShape IsNot Nothing Then
                    Dim oRect As New SdoRectRegion(outdoorShape.RectRegion)
                    ' A margin of 10 is added on each side. Example: an outdoor rectangle spanning
                    ' X 100 to 200 becomes 90 to 210, so a wire end at X 95 within the widened Y
                    ' range attaches.
                    oRect.X1 -= 10 : oRect.X2 += 10 : oRect.Y1 -= 10 : oRect.Y2 += 10
                    ' The start point is tested first, so if both ends fall inside the rectangle
                    ' the start attaches and the end is recorded as the far end to route from.
                    If oRect.InPoint(sPt) Then
                        cw.InItems.Add(outdoorShape.Tag)
                        routeWire.Add(cw, ePt)
                    ElseIf oRect.InPoint(ePt) Then
                        cw.InItems.Add(outdoorShape.Tag)
                        routeWire.Add(cw, sPt)
                    End If
                Else
                    ' Risers use a wider margin of 20. The first riser whose rectangle holds
                    ' either end wins, and Exit For keeps each wire from being added to routeWire
                    ' twice.
                    For Each r As Riser In tempRisers
                        Dim oRect As New SdoRectRegion(r.Shape.RectRegion)
                        Dim fixValue As Double = 20.0
                        oRect.X1 -= fixValue : oRect.X2 += fixValue : oRect.Y1 -= fixValue : oRect.Y2 += fixValue
                        If oRect.InPoint(sPt) Then
                            cw.InItems.Add(r)
                            routeWire.Add(cw, ePt)
                            Exit For
                        ElseIf oRect.InPoint(ePt) Then
                            cw.InItems.Add(r)
                            routeWire.Add(cw, sPt)
                            Exit For
                        End If
                    Next
                End If
            Next

            '（３）rounte条件に該当する操作配線の整理(recursive)
            '        ※recursive処理で、操作配線から終端を結ぶ
            For Each map As KeyValuePair(Of ControlWire, SdoPoint) In routeWire
                ' Routing continues from the far end recorded for each source-attached wire, with
                ' all active-floor wires passed as candidates.
                Dim c_wire As ControlWire = map.Key
                RoutingWire(c_wire, map.Value, targetCWs)
            Next

            '-- add 2023/08/10 #4606
            '繋がっている操作配線は必ず建物RELAY-BOXに接続する修正
            For Each cw As ControlWire In targetCWs
                ' Wires with exactly one input and no output after routing are dangling. Their
                ' free end is looked up against indoor units and, failing that, other-floor
                ' risers.
                If cw.InItems.Count() = 1 AndAlso cw.OutItems.Count = 0 Then
                    ' The first vertex is assumed to be the free end unless one of the checks
                    ' below decides otherwise.
                    Dim ePt As SdoPoint = cw.Shape.Vertexes.Item(0)

                    '-- add 2023/09/06 #4617
                    If routeWire.ContainsKey(cw) Then
                        ePt = routeWire(cw)
                    Else
                        ' If the first vertex coincides with either end of the input wire, that
                        ' vertex is the joint, so the last vertex is taken as the free end.
                        Dim i_cw As ControlWire = TryCast(cw.InItems(0), ControlWire)
                        If (i_cw IsNot Nothing) AndAlso (i_cw.Shape IsNot Nothing) Then
                            If ePt.Identical(i_cw.Shape.Vertexes.Item(0)) OrElse ePt.Identical(i_cw.Shape.Vertexes.Item(i_cw.Shape.Vertexes.Count - 1)) Then
                                ePt = cw.Shape.Vertexes.Item(cw.Shape.Vertexes.Count - 1)
                            End If
                        End If
                    End If
                    '-- add -- 2023/9/6 #4617

                    Dim rcFlg As Boolean = False
                    ' Indoor units are limited to the active floor and use a margin of 10. The
                    ' first unit containing the free end becomes the wire's only output.
                    For Each enditem As IndoorUnit In (From item As IndoorUnit In _tubingSystem.IndoorUnits Where item.FloorKey = _tubingSystem.ActiveFloorKey)
                        Dim oRect As New SdoRectRegion(enditem.Shape.RectRegion)
                        oRect.X1 -= 10 : oRect.X2 += 10 : oRect.Y1 -= 10 : oRect.Y2 += 10
                        If oRect.InPoint(ePt) Then
                            cw.OutItems.Add(enditem)
                            rcFlg = True
                            Exit For
                        End If
                    Next

                    ' Other-floor risers are tried only in building floor structures, with the
                    ' same margin of 20 used for source risers.
                    If rcFlg = False AndAlso _tubingSystem.FloorStructure = GlobalModule.FloorStructureKey.Building Then

                        Dim endRisers = From rsr As Riser In _tubingSystem.Risers
                                        Where (rsr.FloorKey <> activeFloorKey)

                        If endRisers.Any Then
                            For Each endRiser As Riser In endRisers
                                Dim oRect As New SdoRectRegion(endRiser.Shape.RectRegion)
                                Dim fixValue As Double = 20.0
                                oRect.X1 -= fixValue : oRect.X2 += fixValue : oRect.Y1 -= fixValue : oRect.Y2 += fixValue
                                If oRect.InPoint(ePt) Then
                                    cw.OutItems.Add(endRiser)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            Next

            RepairWire(targetCWs)

            For Each cw As ControlWire In targetCWs
                If cw.Shape Is Nothing Then Continue For

                ' Records whether any tip style changed, so the shape is refreshed only when
                ' needed.
                Dim hLineTip As Boolean = False
                If cw.Shape.LineStartTipPointStyleInfo.LineTipPointStyle IsNot Nothing Then
                    ' Any existing tip style is replaced with style key 0 at size 1.0, which
                    ' clears old markers before branch markers are reapplied.
                    cw.Shape.LineStartTipPointStyleInfo = New SdoLineTipPointStyleInfo(0, 1.0, 1.0)
                    hLineTip = True
                End If
                If cw.Shape.LineEndTipPointStyleInfo.LineTipPointStyle IsNot Nothing Then
                    cw.Shape.LineEndTipPointStyleInfo = New SdoLineTipPointStyleInfo(0, 1.0, 1.0)
                    hLineTip = True
                End If

                ' A wire with two or more outputs is a branch point and gets a round marker at one
                ' end. The marker goes at the end away from the wire's input connection.
                If cw.OutItems.Count >= 2 Then
                    Dim lastPoint As SdoPoint = cw.Shape.Vertexes.Item(cw.Shape.Vertexes.Count - 1)

                    Dim pointFlag As Boolean = True
                    Dim ignoreRect As New SdoRectRegion
                    Dim identicalValue As Double = 0
                    ' The first type key chkConItem returns for the wire selects how the input
                    ' side is recognized.
                    Dim targetKey As ObjectTypeKeys = chkConItem(cw)(0)
                    Select Case targetKey
                        Case ObjectTypeKeys.操作配線
                            Dim targetCW As ControlWire = TryCast(cw.InItems(0), ControlWire)
                            If (targetCW IsNot Nothing) AndAlso (targetCW.Shape IsNot Nothing) Then
                                Dim sPoint As SdoPoint = targetCW.Shape.Vertexes.Item(0)
                                Dim ePoint As SdoPoint = targetCW.Shape.Vertexes.Item(targetCW.Shape.Vertexes.Count - 1)
                                ' If the last vertex touches either end of the input wire, the
                                ' last vertex is the input side.
                                If lastPoint.Identical(sPoint) OrElse lastPoint.Identical(ePoint) Then
                                    pointFlag = False
                                End If
                            End If
                        ' The last vertex counts as touching the outdoor unit within a margin of 1
                        ' and a riser within a margin of 15. Example: a riser spanning X 50 to 60
                        ' accepts a last point at X 70, which lies inside 35 to 75.
                        Case ObjectTypeKeys.室外機
                            ignoreRect = New SdoRectRegion(targetOutdoor.Shape.RectRegion)
                            identicalValue = 1
                        Case ObjectTypeKeys.立ち管
                            ignoreRect = New SdoRectRegion(CType(cw.InItems(0), Riser).Shape.RectRegion)
                            identicalValue = 15
                    End Select

                    If identicalValue > 0 Then
                        ignoreRect.X1 -= identicalValue : ignoreRect.X2 += identicalValue
                        ignoreRect.Y1 -= identicalValue : ignoreRect.Y2 += identicalValue
                        If ignoreRect.InPoint(lastPoint) Then pointFlag = False
                    End If

                    ' When pointFlag is True the last vertex is free, so the marker goes on the
                    ' end tip. Otherwise it goes on the start tip.
                    If pointFlag Then
                        If cw.Shape.LineEndTipPointStyleInfo.LineTipPointStyle Is Nothing Then
                            cw.Shape.LineEndTipPointStyleInfo = New SdoLineTipPointStyleInfo(SdoRoot.LineTipPointStyles.ItemOfText("円").Key, 0.015, 0.015)
                        End If
                        ' The round cap is set even when a style already existed, so both new and
                        ' reused markers end up round.
                        cw.Shape.LineEndTipPointStyleInfo.LineTipPointStyle.LineCap = Drawing2D.LineCap.Round
                        hLineTip = True
                    Else
                        If cw.Shape.LineStartTipPointStyleInfo.LineTipPointStyle Is Nothing Then
                            cw.Shape.LineStartTipPointStyleInfo = New SdoLineTipPointStyleInfo(SdoRoot.LineTipPointStyles.ItemOfText("円").Key, 0.015, 0.015)
                        End If
                        cw.Shape.LineStartTipPointStyleInfo.LineTipPointStyle.LineCap = Drawing2D.LineCap.Round
                        hLineTip = True
                    End If
                End If

                ' Only shapes whose tip styles were replaced or marked are redrawn.
                If hLineTip Then
                    cw.Shape.Refresh()
                End If
            Next

        End If
    End Sub

End Class
