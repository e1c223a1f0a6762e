' Draws the signal wiring for group-controlled units. Indoor units, or ventilators and ERV kits,
' are gathered into groups by group name. Each group's shapes are ordered and linked to their
' neighbours, either by a direct stepped line or by a pair of open stubs. A stub's label names the
' neighbouring system, found by walking the owner systems in index order. Every polyline is
' appended to the shared lines list passed ByRef, and its mark and label are drawn as it is built.
' Short CN connectors are also drawn between PMV kits and their owner indoor units when the two
' are aligned horizontally or vertically.
Imports Belnedex.DrawingObjects
Imports System.Windows.Forms
Imports System.Linq


Partial Public Class AutoWiring

    ''' <summary>
    ''' 結線処理（リモコンセンサーボックス）
    ''' </summary>
    Private Sub drawGroupSettingsVentilators(
        inUnitShapes As List(Of SdoShape),
        targetLayer As GlobalModule.ReservedLayerKeys,
        ByRef lines As List(Of List(Of Point)))

        ' Maps each group name to its member shapes in list order; shapes whose group control is
        ' none get no entry, so they get no group wiring.
        Dim groups As New Dictionary(Of String, List(Of SdoShape))

        For Each sdoShape In inUnitShapes
            Dim awt As IAutoWiringTarget = Nothing
            ' Wraps Ventilator and ERVKit tags in AutoWiringTarget so both expose GroupControl and
            ' GroupName alike; any other tag leaves awt Nothing and the shape is skipped.
            If TypeOf sdoShape.Tag Is Ventilator Then
                awt = New AutoWiringTarget(Of Ventilator)(CType(sdoShape.Tag, Ventilator))
            ElseIf TypeOf sdoShape.Tag Is ERVKit Then
                awt = New AutoWiringTarget(Of ERVKit)(CType(sdoShape.Tag, ERVKit))
            End If
            If awt IsNot Nothing AndAlso awt.GroupControl <> GlobalModule.GroupControlStats.none Then
                If groups.ContainsKey(awt.GroupName) = False Then
                    groups(awt.GroupName) = New List(Of SdoShape)
                End If
                groups(awt.GroupName).Add(sdoShape)
            End If

        Next
        ' The full shape list is passed along with the groups because the blocking check in
        ' drawGroupSettings looks at every in-unit shape, not only group members.
        drawGroupSettings(inUnitShapes, targetLayer, lines, groups)

    End Sub
    ''' <summary>
    ''' 結線処理（リモコンセンサーボックス）
    ''' </summary>
    Private Sub drawGroupSettingsIndoors(
        inUnitShapes As List(Of SdoShape),
        targetLayer As GlobalModule.ReservedLayerKeys,
        ByRef lines As List(Of List(Of Point)))

        Dim groups As New Dictionary(Of String, List(Of SdoShape))

        For Each sdoShape In inUnitShapes
            ' Shapes with no Tag, or whose Tag is not an IndoorUnit, are ignored.
            If sdoShape.Tag IsNot Nothing Then
                If TypeOf sdoShape.Tag Is IndoorUnit Then
                    Dim indoorUnit = CType(sdoShape.Tag, IndoorUnit)
                    If indoorUnit.GroupControl <> GlobalModule.GroupControlStats.none Then
                        If groups.ContainsKey(indoorUnit.GroupName) = False Then
                            groups(indoorUnit.GroupName) = New List(Of SdoShape)
                        End If
                        groups(indoorUnit.GroupName).Add(sdoShape)
                    End If
                End If
            End If
        Next

        drawGroupSettings(inUnitShapes, targetLayer, lines, groups)
    End Sub
    ''' <summary>
    '''  結線処理（リモコンセンサーボックス）
    ''' </summary>
    Private Sub drawGroupSettings(
        inUnitShapes As List(Of SdoShape),
        targetLayer As GlobalModule.ReservedLayerKeys,
        ByRef lines As List(Of List(Of Point)),
        groupUnits As Dictionary(Of String, List(Of SdoShape)))

        Dim indoorGroups = _ts.Document.IndoorUnitGroups

        For Each grp In groupUnits
            ' Orders by Pin.Y largest first, then by Pin.X smallest first. Example: pins
            ' (200,100), (50,300) and (100,300) are visited as (50,300), (100,300), (200,100).
            Dim orderedIdxs = grp.Value.OrderByDescending(Function(x) x.Pin.Y).ThenBy(Function(x) x.Pin.X)
            Dim prevShape As SdoShape = Nothing
            For Each indoor In orderedIdxs
                If prevShape Is Nothing Then
                    ' The first shape opens the chain with a left stub whose name label is shown.
                    drawWarpLine(lines, indoorGroups, indoor, False, targetLayer, True)
                Else
                    ' Only neighbours with equal Y can be joined directly; a change of Y always
                    ' splits the chain into a right stub on the previous shape and a left stub on
                    ' the current one.
                    If prevShape.Pin.Y = indoor.Pin.Y Then
                        ' Even when Y is equal, a blocker reported by existOtherIndoors splits the
                        ' chain in the same way.
                        If existOtherIndoors(inUnitShapes, indoor, prevShape.Pin) Then
                            drawWarpLine(lines, indoorGroups, prevShape, True, targetLayer)
                            drawWarpLine(lines, indoorGroups, indoor, False, targetLayer)
                        Else
                            drawConnectedGroupLine(prevShape, indoor, indoorGroups, targetLayer, lines)
                        End If
                    Else
                        drawWarpLine(lines, indoorGroups, prevShape, True, targetLayer)
                        drawWarpLine(lines, indoorGroups, indoor, False, targetLayer)
                    End If
                End If
                prevShape = indoor
            Next
            ' The last shape closes the chain with a right stub whose name label is shown;
            ' prevShape is Nothing here only for an empty group list.
            If prevShape IsNot Nothing Then
                drawWarpLine(lines, indoorGroups, prevShape, True, targetLayer, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a four-point stepped line: from prevShape's pin, to that pin offset by (40,-40),
    ''' across to 40 short of nextShape's X, then to nextShape's pin. The mark and an empty label
    ''' sit on the crossing run. Example: pins (100,200) and (300,200) give (100,200), (140,160),
    ''' (260,160), (300,200).
    ''' </summary>
    Private Sub drawConnectedGroupLine(prevShape As SdoShape, nextShape As SdoShape, indoorGroups As IndoorUnitGroups, targetLayer As GlobalModule.ReservedLayerKeys, ByRef lines As List(Of List(Of Point)))
        Dim listItem = New List(Of Point)
        Dim centerPos = New Point(0, 0)
        Dim linePos = New Point(0, 0)

        Dim shapeOffset = New Point(40, -40)
        centerPos = prevShape.Pin.ToPoint
        listItem.Add(centerPos)
        centerPos += shapeOffset
        listItem.Add(centerPos)
        linePos = centerPos
        centerPos.X = CInt(nextShape.Pin.X - shapeOffset.X)
        listItem.Add(centerPos)
        centerPos = nextShape.Pin.ToPoint
        listItem.Add(centerPos)

        ' centerPos now holds nextShape's pin, so the label goes halfway between the bend and
        ' nextShape's X. Example above: 140 + (300 - 140) / 2 = 220.
        linePos.X = CInt(linePos.X + (centerPos.X - linePos.X) / 2)


        createLineMark(linePos, lines, LineMarkType.Horizontal)
        drawWiringGroupText(linePos.X, linePos.Y,
                            nextShape, targetLayer, indoorGroups, "")
        lines.Add(listItem)
    End Sub
    ''' <summary>
    ''' 次のINDOORピンより上にOUTドアかインドアがあるか、同じ座標上に並んでいる場合は
    ''' その間の対象にならないので結線は引けない
    ''' </summary>
    ''' <param name="nextIndoorShape">次のINDOORのシェイプ</param>
    ''' <param name="pin">現在のINDOORのピン</param>
    Private Function existOtherIndoors(inUnitShapes As List(Of SdoShape), nextIndoorShape As SdoShape, pin As SdoPoint) As Boolean
        'INDOORの探索範囲をOUTDOORまでとする
        If (From ou In _ts.OutdoorUnits
                  Where ou.Shape.Pin.X = pin.X AndAlso ou.Shape.Pin.Y <= pin.Y AndAlso ou.Shape.Pin.Y >= nextIndoorShape.Pin.Y
                      ).Any Then
            ' An outdoor unit at pin's X whose Y lies from nextIndoorShape's Y to pin's Y, both
            ' ends included, blocks the direct line.
            Return True
        End If
        ' As with the outdoor check above, any in-unit shape at pin.X whose Y lies between the
        ' next shape's Y and pin's Y blocks the direct line. The next shape's end is inclusive;
        ' pin's own Y is excluded so the shape at pin does not block itself.
        If (From i In inUnitShapes
                  Where i.Pin.X = pin.X AndAlso i.Pin.Y < pin.Y AndAlso i.Pin.Y >= nextIndoorShape.Pin.Y).Any Then
            Return True
        End If

        ' No blocker was found, so drawGroupSettings may join the two shapes with
        ' drawConnectedGroupLine.
        Return False
    End Function

    ''' <summary>
    ''' 結線（REMCON、リモコン、センサー、ドレンアップモニター）を描く
    ''' </summary>
    Private Sub drawWarpLine(ByRef lines As List(Of List(Of Point)), indoorGroups As IndoorUnitGroups, follwer As SdoShape, isLineRight As Boolean, targetLayer As GlobalModule.ReservedLayerKeys, Optional isShowName As Boolean = False, Optional compulsionShowName As Boolean = False)
        ' Both directions begin with the pin and a bend moved 40 in X and -40 in Y; the helper
        ' then adds the end point, the mark and the label.
        Dim listItem = New List(Of Point)
        Dim centerPos As Point
        Dim shapeOffset = New Point(40, -40)
        If isLineRight = True Then
            centerPos = follwer.Pin.ToPoint
            listItem.Add(centerPos)
            centerPos += shapeOffset
            listItem.Add(centerPos)
            drawWiringWarpLineRight(lines, listItem, indoorGroups, follwer, centerPos, targetLayer, isShowName, compulsionShowName)
        Else
            centerPos = follwer.Pin.ToPoint
            listItem.Add(centerPos)
            ' shapeOffset.Y is -40, so Y moves as on the right side while X is mirrored by
            ' subtracting.
            centerPos.Y += shapeOffset.Y
            centerPos.X -= shapeOffset.X
            listItem.Add(centerPos)
            drawWiringWarpLineLeft(lines, listItem, indoorGroups, follwer, centerPos, targetLayer, isShowName, compulsionShowName)
        End If
    End Sub

    ''' <summary>
    ''' Finishes a left stub. When the shape is a header or follower, or compulsionShowName is set,
    ''' it takes the group name and labels the stub with the previous system in the chain. The line
    ''' ends 70 left of the pin.
    ''' </summary>
    Private Sub drawWiringWarpLineLeft(ByRef lines As List(Of List(Of Point)), ByRef listItem As List(Of Point), groupNameList As IndoorUnitGroups, ByRef shape As SdoShape, ByVal targetPos As Point, ByVal targetLayer As GlobalModule.ReservedLayerKeys, ByVal isShowFromName As Boolean, ByVal compulsionShowName As Boolean)
        Dim labelPos = targetPos
        Dim fromText = String.Empty

        If isShowFromName = True Then
            Dim leftSystemName As String = String.Empty
            ' Only IndoorUnit, Ventilator and ERVKit tags supply a name; for any other tag
            ' leftSystemName stays empty.
            If TypeOf shape.Tag Is IndoorUnit AndAlso
                (compulsionShowName OrElse
                 CType(shape.Tag, IndoorUnit).GroupControl = GlobalModule.GroupControlStats.Follwer OrElse
                 CType(shape.Tag, IndoorUnit).GroupControl = GlobalModule.GroupControlStats.Header) Then
                leftSystemName = CType(shape.Tag, IndoorUnit).GroupName
            ElseIf TypeOf shape.Tag Is Ventilator AndAlso
                (compulsionShowName OrElse
                 CType(shape.Tag, Ventilator).GroupControl = GlobalModule.GroupControlStats.Follwer OrElse
                 CType(shape.Tag, Ventilator).GroupControl = GlobalModule.GroupControlStats.Header) Then
                leftSystemName = CType(shape.Tag, Ventilator).GroupName
            ElseIf TypeOf shape.Tag Is ERVKit AndAlso
                (compulsionShowName OrElse
                 CType(shape.Tag, ERVKit).GroupControl = GlobalModule.GroupControlStats.Follwer OrElse
                 CType(shape.Tag, ERVKit).GroupControl = GlobalModule.GroupControlStats.Header) Then
                leftSystemName = CType(shape.Tag, ERVKit).GroupName
            End If

            fromText = getPrevSystemName(leftSystemName, _ts.SystemName)
            ' With no previous system the stub is not drawn and nothing is added to lines, unless
            ' compulsionShowName forces it.
            If String.IsNullOrEmpty(fromText) AndAlso Not compulsionShowName Then
                Exit Sub
            End If
        End If

        ' The end point's Y is rebuilt from the pin plus the Y of _groupOffsetPoint and
        ' _groupSlashPoint, rather than keeping the bend's Y as the right stub does.
        targetPos.X = CInt(shape.Pin.X - 70)
        targetPos.Y = CInt(shape.Pin.Y + _groupOffsetPoint.Y + _groupSlashPoint.Y)
        listItem.Add(targetPos)
        ' Example: pin (100,200) gives a bend at (60,160) and an end X of 30, so the label X is 60
        ' + (30 - 60) / 2 = 45.
        labelPos.X = CInt(labelPos.X + (targetPos.X - labelPos.X) / 2)

        createLineMark(labelPos, lines, LineMarkType.Horizontal)
        drawWiringGroupText(labelPos.X, labelPos.Y,
                            shape, targetLayer, groupNameList, fromText)
        lines.Add(listItem)

    End Sub

    Private Sub drawWiringWarpLineRight(ByRef lines As List(Of List(Of Point)), ByRef listItem As List(Of Point), groupNameList As IndoorUnitGroups, ByRef shape As SdoShape, ByVal targetPos As Point, ByVal targetLayer As GlobalModule.ReservedLayerKeys, ByVal isShowToName As Boolean, ByVal compulsionShowName As Boolean)
        Dim labelPos = targetPos
        Dim toText = String.Empty
        If isShowToName = True Then
            Dim rightSystemName As String = String.Empty
            If TypeOf shape.Tag Is IndoorUnit AndAlso
                (compulsionShowName OrElse
                 CType(shape.Tag, IndoorUnit).GroupControl = GlobalModule.GroupControlStats.Follwer OrElse
                 CType(shape.Tag, IndoorUnit).GroupControl = GlobalModule.GroupControlStats.Header) Then
                rightSystemName = CType(shape.Tag, IndoorUnit).GroupName
            ElseIf TypeOf shape.Tag Is Ventilator AndAlso
                (compulsionShowName OrElse
                 CType(shape.Tag, Ventilator).GroupControl = GlobalModule.GroupControlStats.Follwer OrElse
                 CType(shape.Tag, Ventilator).GroupControl = GlobalModule.GroupControlStats.Header) Then
                rightSystemName = CType(shape.Tag, Ventilator).GroupName
            ElseIf TypeOf shape.Tag Is ERVKit AndAlso
                (compulsionShowName OrElse
                 CType(shape.Tag, ERVKit).GroupControl = GlobalModule.GroupControlStats.Follwer OrElse
                 CType(shape.Tag, ERVKit).GroupControl = GlobalModule.GroupControlStats.Header) Then
                rightSystemName = CType(shape.Tag, ERVKit).GroupName
            End If

            ' An empty group name skips the lookup, so toText stays empty and the stub is still
            ' drawn; the left stub does the lookup even then.
            If Not String.IsNullOrEmpty(rightSystemName) Then
                toText = getNextSystemName(rightSystemName, _ts.SystemName)
                If String.IsNullOrEmpty(toText) AndAlso Not compulsionShowName Then
                    Exit Sub
                End If
            End If
        End If

        ' The end lies 70, less the summed X of _groupOffsetPoint and _groupSlashPoint, right of
        ' the bend, at the bend's Y. Example: bend (140,160) with offsets summing to 10 gives end
        ' (200,160) and label X 170.
        targetPos.X = CInt(targetPos.X + (70 - (_groupOffsetPoint.X + _groupSlashPoint.X)))
        listItem.Add(targetPos)

        labelPos.X = CInt(labelPos.X + (targetPos.X - labelPos.X) / 2)
        createLineMark(labelPos, lines, LineMarkType.Horizontal)
        drawWiringGroupText(labelPos.X, labelPos.Y, shape, targetLayer, groupNameList, toText)
        lines.Add(listItem)
    End Sub

    ''' <summary>
    ''' Returns the entry before systemName in the getSystemNames chain, or empty when systemName is
    ''' first or absent. Example: chain A, B, C gives A for B and empty for A.
    ''' </summary>
    Private Function getPrevSystemName(groupName As String, systemName As String) As String
        Dim resultName = String.Empty
        Dim names = getSystemNames(groupName)

        If names.Contains(systemName) Then
            ' IndexOf returns the first match, so for a repeated name its earliest position is
            ' used.
            Dim index = names.IndexOf(systemName)
            If index >= 1 Then
                resultName = names(index - 1)
            End If
        End If
        Return resultName
    End Function

    ''' <summary>
    ''' Mirrors getPrevSystemName: chain A, B, C gives C for B, and empty for C or for an absent
    ''' name.
    ''' </summary>
    Private Function getNextSystemName(groupName As String, systemName As String) As String
        Dim resultName = String.Empty
        Dim names = getSystemNames(groupName)

        If names.Contains(systemName) Then
            Dim index = names.IndexOf(systemName)
            If index < names.Count - 1 Then
                resultName = names(index + 1)
            End If
        End If
        Return resultName
    End Function

    ''' <summary>
    ''' Builds the ordered chain of system names sharing groupName: an owner system if one is found,
    ''' then qualifying later systems, then possibly "Ventilators".
    ''' </summary>
    Private Function getSystemNames(groupName As String) As List(Of String)
        Dim names = New List(Of String)
        Dim ownerTs As TubingSystem = Nothing

        ' An owner system whose SystemGroupName matches comes first; only the first such system is
        ' used.
        Dim fltSystems = _ts.OwnerCollection.Where(Function(ts) ts.SystemGroupName = groupName)
        If fltSystems.Any Then
            ownerTs = fltSystems.First
            names.Add(ownerTs.SystemName)
        Else
            ' Otherwise the owner is the first flex-air system holding a flex-air-stand indoor
            ' unit with a flex-air unit that heads this group. The Exit For checks leave all three
            ' loops at that match, and with no match no owner name is added.
            For Each ts In _ts.OwnerCollection.Where(Function(t) t.isFlexAir)
                For Each indoor In ts.IndoorUnits.Where(Function(iu) iu.IsFlexAirStand)
                    For Each fa In indoor.FlexAirUnits.Values
                        If fa.GroupName = groupName AndAlso fa.GroupState = GlobalModule.GroupControlStats.Header Then
                            If Not fltSystems.Contains(ts) Then
                                ownerTs = ts
                                names.Add(ownerTs.SystemName)
                                Exit For
                            End If
                        End If
                    Next
                    If ownerTs IsNot Nothing Then
                        Exit For
                    End If
                Next
                If ownerTs IsNot Nothing Then
                    Exit For
                End If
            Next
        End If


        ' Scans only systems whose IndexOf exceeds the current one's, in ascending order. A system
        ' with no matching non-flex-air indoor unit is passed over. The scan stops at the first
        ' system where any matching unit is not a follower.
        For Each ts In _ts.OwnerCollection.Where(Function(t) t.IndexOf > _ts.IndexOf).OrderBy(Function(t) t.IndexOf)
            Dim fltIndoors As IEnumerable(Of IndoorUnit) =
                ts.IndoorUnits.Where(Function(item) ((item.GroupName = groupName AndAlso item.IsFlexAirStand = False)))
            If fltIndoors.Any Then
                If fltIndoors.Where(Function(item) item.GroupControl <> GlobalModule.GroupControlStats.Follwer).Any Then
                    Exit For
                End If
                names.Add(ts.SystemName)
            End If
        Next

        ' Flex-air-stand ventilators in this group add the literal "Ventilators" entry at the end.
        If _ts.OwnerCollection.ItemOfText("Ventilators").Ventilators.Where(Function(ventilator) ventilator.GroupName = groupName AndAlso ventilator.IsFlexAirStand).Any Then
            names.Add("Ventilators")
        End If

        Return names
    End Function

    ''' <summary>
    ''' Gathers a connector for each PMV kit whose owner indoor unit's floor name equals floorkey.
    ''' Kits aligned with their unit in neither X nor Y get no line. All connectors are drawn in one
    ''' call in signalColor after the loop.
    ''' </summary>
    Private Sub drawSinglePMVKit(targetLayer As GlobalModule.ReservedLayerKeys, floorkey As Integer)
        Dim lines = New List(Of List(Of Point))

        For Each pmvKit In _ts.PMVKits.Where(Function(item) item.OwnerIndoorUnit IsNot Nothing AndAlso
                                                                (item.OwnerIndoorUnit.OwnerFloor.FloorName = floorkey OrElse
                                                                 (Util.IsDuplicated2FKey(item.OwnerIndoorUnit.OwnerFloor) AndAlso item.OwnerIndoorUnit.OwnerFloor.FloorName = floorkey))
                                                                )
            Dim indoorShape = pmvKit.OwnerIndoorUnit.Shape
            Dim indoorPin = indoorShape.Pin.ToPoint
            Dim pmvKitShape = pmvKit.Shape
            Dim pmvKitPin = pmvKitShape.Pin.ToPoint

            ' X equality is tested first, so a kit at exactly its unit's pin takes the vertical
            ' path.
            If pmvKitPin.X = indoorPin.X Then
                drawSinglePMVKitVertical(targetLayer, indoorShape, pmvKitShape, lines)
            ElseIf pmvKitPin.Y = indoorPin.Y Then
                drawSinglePMVKitHorizontal(targetLayer, indoorShape, pmvKitShape, lines)
            End If
        Next
        drawingWiring(targetLayer, lines, signalColor, Nothing, GlobalModule.InstDiagramViewOption.none, Nothing, False)
    End Sub

    Private Sub drawSinglePMVKitVertical(targetLayer As GlobalModule.ReservedLayerKeys, indoorShape As SdoShape, pmvKitShape As SdoShape, ByRef lines As List(Of List(Of Point)))
        Dim listItem = New List(Of Point)

        Dim indoorPin = indoorShape.Pin.ToPoint
        Dim pmvKitPin = pmvKitShape.Pin.ToPoint

        Dim nextPos As Point
        nextPos = indoorPin
        ' Example: unit pin (100,100) with height 40 and kit pin (100,300) with height 20 give
        ' points (105,120), (80,130), (80,290) and (100,300).
        nextPos.Y = CInt(nextPos.Y + indoorShape.Height / 2)
        nextPos.X = CInt(nextPos.X + 5)
        listItem.Add(nextPos)
        nextPos.X -= 25
        nextPos.Y += 10
        listItem.Add(nextPos)
        Dim startLinePos = nextPos

        nextPos.Y = CInt(pmvKitPin.Y - pmvKitShape.Height / 2)
        listItem.Add(nextPos)
        ' Holds the length of the run from the bend to the kit's edge, 160 in the example. It
        ' centres the marks at Y 130 + 80 + 5 = 215, and at 100 or more it lowers the CN text by
        ' 8, to (90,223).
        Dim pmvKitHeight = nextPos.Y - startLinePos.Y
        startLinePos.Y = CInt(startLinePos.Y + pmvKitHeight / 2)
        startLinePos.Y += 5
        Dim markCount = 2
        ' Units 50 or taller get one mark instead of two, placed 2 further along.
        If indoorShape.Height >= 50 Then
            markCount = 1
            startLinePos.Y += 2
        End If
        drawLine5Mark(targetLayer, startLinePos, markCount, signalColor, LineMarkType.Vertical)
        Dim diff = 0
        If pmvKitHeight >= 100 Then
            diff += 8
        End If
        drawWiringText(nextPos.X + 10, startLinePos.Y + diff, "CN", targetLayer, signalColor, SdoShapePinTypes.CenterMiddle, False)

        nextPos.X = pmvKitPin.X
        nextPos.Y = pmvKitPin.Y
        listItem.Add(nextPos)

        lines.Add(listItem)
    End Sub

    Private Sub drawSinglePMVKitHorizontal(targetLayer As GlobalModule.ReservedLayerKeys, indoorShape As SdoShape, pmvKitShape As SdoShape, ByRef lines As List(Of List(Of Point)))
        Dim listItem = New List(Of Point)

        Dim nextPos As Point
        Dim indoorPin = indoorShape.Pin.ToPoint
        Dim pmvKitPin = pmvKitShape.Pin.ToPoint

        Dim direction = 1
        ' direction is 1 when the unit's X is at or beyond the kit's and -1 otherwise, so each end
        ' attaches to the side facing the other shape.
        If indoorPin.X - pmvKitPin.X < 0 Then
            direction = -1
        End If

        nextPos = indoorPin
        ' Example: unit pin (300,100) with width 60 and kit pin (100,100) with width 40 give
        ' direction 1 and points (270,105), (260,115), (120,115), (100,100).
        nextPos.X = CInt(nextPos.X - (indoorShape.Width / 2) * direction)
        nextPos.Y = CInt(nextPos.Y + 5)
        listItem.Add(nextPos)
        nextPos.Y += 10
        nextPos.X -= 10 * direction
        listItem.Add(nextPos)
        Dim startLinePos = nextPos
        nextPos.X = CInt(pmvKitPin.X + (pmvKitShape.Width / 2) * direction)
        listItem.Add(nextPos)

        startLinePos.X = CInt(startLinePos.X + (nextPos.X - startLinePos.X) / 2)
        Dim markCount = 2
        ' Moves the mark start by half of markCount * 5 in the -direction X sense. Example above:
        ' midpoint 190 becomes 185, and CN is drawn at (185,127).
        startLinePos.X = CInt(startLinePos.X - (markCount * 5) / 2 * direction)
        drawLine5Mark(targetLayer, startLinePos, markCount, signalColor, LineMarkType.Horizontal)
        drawWiringText(startLinePos.X, startLinePos.Y + 12, "CN", targetLayer, signalColor, SdoShapePinTypes.CenterMiddle, False)

        nextPos.X = pmvKitPin.X
        nextPos.Y = pmvKitPin.Y
        listItem.Add(nextPos)

        lines.Add(listItem)
    End Sub

End Class

Friend Module Util
    ''' <summary>階キーが2階と重複しているか (not set by this program's data)</summary>
    Public Function IsDuplicated2FKey(ByVal floor As Floor) As Boolean
        ' Returns False for any floor, so drawSinglePMVKit picks kits only by FloorName equal to
        ' floorkey.
        Return False
    End Function
End Module
