' Gathers drawing shapes into per-page lists ordered row by row, from the highest Y to the lowest
' and then by ascending X. It also trims polyline end points to shape outlines and picks the
' downstream nodes of a unit link tree. GetPullBoxLists and GetGroupUnitList fill a page → Y → X
' sorted structure seeded from _sdoPageList, then flatten it. While collecting,
' GetPullBoxSortedListAndLineY records the Y of up to two unit rows plus an interval in
' lineY1/lineY2, and CheckPullBoxLineY then puts the upper row first. Shapes are looked up through
' _cadUnitLinkTree.NodeDic and the caller's node-to-shape dictionary, and each collected shape's
' Tag is set to its system object.
Imports VALVIRIO.SystemDrawing.Utility
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects

Partial Public Class CadDataExportPage
#Region "Constructor"

#End Region
#Region "作成図面で変更する所"

    ''' <summary>
    ''' Returns the shapes of one tubing system per page, ordered top row first and left to right.
    ''' lineY1/lineY2 are updated only while they are still zero on entry, and fiu is set to the
    ''' first collected indoor unit only if the caller passed Nothing. In a large-PAC call, a
    ''' Ventilators or ERV system adds nothing, so the result is empty.
    ''' </summary>
    Private Function GetPullBoxLists(ts As TubingSystem,
                                     sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape),
                                     intarvalY As Double,
                                     ByRef lineY1 As Double,
                                     ByRef lineY2 As Double,
                                     ByRef fiu As IndoorUnit,
                                     ByVal isLargePac As Boolean,
                                     Optional specialType As Integer = 0) As Dictionary(Of SdoPage, List(Of SdoShape))


        Dim pullBoxList As New Dictionary(Of SdoPage, List(Of SdoShape))

        ' Only pages in _sdoPageList get an entry, so shapes on any other page are silently
        ' skipped. The Double Y and X values become Decimal keys, and the SortedLists keep both
        ' levels ascending.
        Dim pullBoxTempDic As New Dictionary(Of SdoPage, SortedList(Of Decimal, SortedList(Of Decimal, SdoShape)))
        For Each sdoPage As SdoPage In _sdoPageList
            If pullBoxTempDic.ContainsKey(sdoPage) = False Then
                pullBoxTempDic.Add(sdoPage, New SortedList(Of Decimal, SortedList(Of Decimal, SdoShape)))
            End If
        Next

        ' These hold the pin Y of the shape that set lineY1 and lineY2, so valves and selectors
        ' can later be filed under the same row keys as the units.
        Dim preLineY1 As Double = 0
        Dim preLineY2 As Double = 0

        ' The system's Text chooses the branch. Ventilator and ERV systems are collected only
        ' outside large-PAC mode; every other system is treated as an indoor-unit system.
        If ts.Text = "Ventilators" Then
            If Not isLargePac Then
                For Each item As Ventilator In ts.Ventilators
                    Dim key As CadUnitLinkTree.CadNode = _cadUnitLinkTree.NodeDic(item)
                    If sysShapeDic.ContainsKey(key) Then
                        GetPullBoxSortedListAndLineY(pullBoxTempDic, key, sysShapeDic, intarvalY, lineY1, lineY2, preLineY1, preLineY2)
                        ' The Tag links the shape back to the system object it was collected for.
                        sysShapeDic(key).Tag = item
                    End If
                Next
            End If
        ElseIf ts.Text = "ERV" Then
            If Not isLargePac Then
                For Each item As ERVKit In ts.ERVKits
                    Dim key As CadUnitLinkTree.CadNode = _cadUnitLinkTree.NodeDic(item)
                    If sysShapeDic.ContainsKey(key) Then
                        GetPullBoxSortedListAndLineY(pullBoxTempDic, key, sysShapeDic, intarvalY, lineY1, lineY2, preLineY1, preLineY2)
                        sysShapeDic(key).Tag = item
                    End If
                Next
            End If
        Else
            Dim sUnits As IEnumerable = Nothing
            Dim localIntarvalY As Double = intarvalY
            ' Large PAC keeps only water-circulator indoor units and widens the row interval by
            ' 25. Otherwise every other type is kept. Units with no MasterDivision are excluded in
            ' both cases.
            If isLargePac Then
                sUnits = ts.IndoorUnits.Where(Function(item As IndoorUnit) item.MasterDivision IsNot Nothing AndAlso item.MasterDivision.TypeEnum = IndoorUnitGroupTypes.Watercirculator)
                localIntarvalY += 25
            Else
                sUnits = ts.IndoorUnits.Where(Function(item As IndoorUnit) item.MasterDivision IsNot Nothing AndAlso item.MasterDivision.TypeEnum <> IndoorUnitGroupTypes.Watercirculator)
            End If

            For Each item As ISystemObject In sUnits
                If _cadUnitLinkTree.NodeDic.ContainsKey(item) Then
                    Dim key As CadUnitLinkTree.CadNode = _cadUnitLinkTree.GetNode(item)
                    If sysShapeDic.ContainsKey(key) Then
                        GetPullBoxSortedListAndLineY(pullBoxTempDic, key, sysShapeDic, localIntarvalY, lineY1, lineY2, preLineY1, preLineY2)
                        sysShapeDic(key).Tag = item
                        ' CType assumes every kept item is an IndoorUnit, which holds because
                        ' sUnits comes from ts.IndoorUnits.
                        If fiu Is Nothing Then
                            fiu = CType(item, IndoorUnit)
                        End If
                    End If
                End If
            Next
            ' After the indoor units, the two row lines are ordered so the upper row is in lineY1
            ' before selectors and valves are assigned to rows.
            CheckPullBoxLineY(lineY1, lineY2, preLineY1, preLineY2)

            If Not isLargePac Then
                ' Only FSNQ, FJT and KitBS4Y14 selectors, or ones with more than one branch, are
                ' listed. They are not placed at their own pin Y but are filed under a unit row,
                ' so they sort among that row's units.
                For Each item As FlowSelector In ts.FlowSelectors
                    If (item.Master.SeriesKey = SeriesKeys.Fsnq OrElse item.Master.BranchCount > 1 _
                        OrElse item.Master.SeriesKey = SeriesKeys.Fjt OrElse item.Master.SeriesKey = SeriesKeys.KitBS4Y14) _
                         AndAlso _cadUnitLinkTree.NodeDic.ContainsKey(item) Then
                        Dim key As CadUnitLinkTree.CadNode = _cadUnitLinkTree.NodeDic(item)
                        If sysShapeDic.ContainsKey(key) Then
                            Dim preLineY As Double = 0.0
                            ' A pin above OneRowHeight goes to the first row's key, otherwise to
                            ' the second. For example, with OneRowHeight 100, a pin at Y 150 joins
                            ' preLineY1. If no second row was found, preLineY2 is still 0 and
                            ' becomes the key.
                            If sysShapeDic(key).Pin.Y > ConstructionParam.OneRowHeight Then
                                preLineY = preLineY1
                            Else
                                preLineY = preLineY2
                            End If

                            If pullBoxTempDic.ContainsKey(sysShapeDic(key).OwnerCollection.Page) Then
                                If pullBoxTempDic(sysShapeDic(key).OwnerCollection.Page).ContainsKey(preLineY) = False Then
                                    pullBoxTempDic(sysShapeDic(key).OwnerCollection.Page).Add(preLineY, New SortedList(Of Decimal, SdoShape))
                                End If

                                ' When two shapes share the same X in a row, the first one kept
                                ' wins and later ones are dropped.
                                If pullBoxTempDic(sysShapeDic(key).OwnerCollection.Page)(preLineY).ContainsKey(sysShapeDic(key).Pin.X) = False Then
                                    pullBoxTempDic(sysShapeDic(key).OwnerCollection.Page)(preLineY).Add(sysShapeDic(key).Pin.X, sysShapeDic(key))
                                End If
                            End If
                        End If
                    End If
                Next
                ' Shutoff valves follow the same row assignment and first-at-X rule as the flow
                ' selectors above.
                For Each item As ShutoffValve In ts.ShutoffValves
                    If _cadUnitLinkTree.NodeDic.ContainsKey(item) Then
                        Dim key As CadUnitLinkTree.CadNode = _cadUnitLinkTree.NodeDic(item)
                        If sysShapeDic.ContainsKey(key) Then
                            Dim preLineY As Double = 0.0
                            If sysShapeDic(key).Pin.Y > ConstructionParam.OneRowHeight Then
                                preLineY = preLineY1
                            Else
                                preLineY = preLineY2
                            End If
                            If pullBoxTempDic.ContainsKey(sysShapeDic(key).OwnerCollection.Page) Then
                                If pullBoxTempDic(sysShapeDic(key).OwnerCollection.Page).ContainsKey(preLineY) = False Then
                                    pullBoxTempDic(sysShapeDic(key).OwnerCollection.Page).Add(preLineY, New SortedList(Of Decimal, SdoShape))
                                End If

                                If pullBoxTempDic(sysShapeDic(key).OwnerCollection.Page)(preLineY).ContainsKey(sysShapeDic(key).Pin.X) = False Then
                                    pullBoxTempDic(sysShapeDic(key).OwnerCollection.Page)(preLineY).Add(sysShapeDic(key).Pin.X, sysShapeDic(key))
                                End If
                            End If
                        End If
                    End If
                Next

                ' An indoor-unit system also pulls in the ventilators and ERV kits of sibling
                ' systems in the same owner collection. It uses the same interval and reorders the
                ' row lines after each group.
                If ts.OwnerCollection.ItemOfText("Ventilators") IsNot Nothing Then
                    For Each item As Ventilator In ts.OwnerCollection.ItemOfText("Ventilators").Ventilators
                        Dim key As CadUnitLinkTree.CadNode = _cadUnitLinkTree.NodeDic(item)
                        If sysShapeDic.ContainsKey(key) Then
                            GetPullBoxSortedListAndLineY(pullBoxTempDic, key, sysShapeDic, localIntarvalY, lineY1, lineY2, preLineY1, preLineY2)
                            sysShapeDic(key).Tag = item
                        End If
                    Next
                    CheckPullBoxLineY(lineY1, lineY2, preLineY1, preLineY2)
                End If

                If ts.OwnerCollection.ItemOfText("ERV") IsNot Nothing Then
                    For Each item As ERVKit In ts.OwnerCollection.ItemOfText("ERV").ERVKits
                        Dim key As CadUnitLinkTree.CadNode = _cadUnitLinkTree.NodeDic(item)
                        If sysShapeDic.ContainsKey(key) Then
                            GetPullBoxSortedListAndLineY(pullBoxTempDic, key, sysShapeDic, localIntarvalY, lineY1, lineY2, preLineY1, preLineY2)
                            sysShapeDic(key).Tag = item
                        End If
                    Next
                    CheckPullBoxLineY(lineY1, lineY2, preLineY1, preLineY2)
                End If
            End If

        End If

        ' Flattening writes rows from the highest Y key down, because Reverse inverts the
        ' ascending keys, and each row by ascending X. Pages that received no rows are left out of
        ' the result.
        For Each page As SdoPage In pullBoxTempDic.Keys
            If pullBoxTempDic(page).Count > 0 Then
                If pullBoxList.ContainsKey(page) = False Then
                    pullBoxList.Add(page, New List(Of SdoShape))
                End If
                For Each preLineY As Double In pullBoxTempDic(page).Keys.Reverse
                    For Each posX As Double In pullBoxTempDic(page)(preLineY).Keys
                        pullBoxList(page).Add(pullBoxTempDic(page)(preLineY)(posX))
                    Next
                Next
            End If
        Next

        Return pullBoxList
    End Function

    ''' <summary>
    ''' プルボックス一覧、各行一覧をセットする
    ''' </summary>
    ''' <remarks>プルボックス一覧、各行一覧を再帰してセットする</remarks>
    Private Sub GetPullBoxSortedListAndLineY(ByRef referList As Dictionary(Of SdoPage, SortedList(Of Decimal, SortedList(Of Decimal, SdoShape))),
                                             mainItem As CadUnitLinkTree.CadNode,
                                             sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape),
                                             intarvalY As Double,
                                             ByRef lineY1 As Double,
                                             ByRef lineY2 As Double,
                                             ByRef preLineY1 As Double,
                                             ByRef preLineY2 As Double)

        ' Files the shape under its own pin Y and X and maintains the two row lines. If the
        ' shape's page is not in referList, nothing is stored and preLineY stays 0, so the line
        ' values come from the interval alone.
        Dim shape As SdoShape = sysShapeDic(mainItem)
        Dim [page] As SdoPage = shape.OwnerCollection.Page
        Dim preLineY = CDbl(0.0)
        If referList.ContainsKey(page) Then
            preLineY = shape.Pin.Y
            If Not referList(page).ContainsKey(preLineY) Then
                referList(page).Add(preLineY, New SortedList(Of Decimal, SdoShape))
            End If

            Dim posX As Double = shape.Pin.X
            ' A shape at an already occupied X in the same row is not stored.
            If Not referList(page)(preLineY).ContainsKey(posX) Then
                referList(page)(preLineY).Add(posX, shape)
            End If
        End If

        ' Zero means "not set yet". The first shape fixes lineY1 at its Y plus the interval. The
        ' first later shape giving a different value fixes lineY2, and any third distinct row is
        ' ignored. Example with interval 10: pins at Y 200, 80, 200 and 50 give lineY1 210 and
        ' lineY2 90, with preLineY1 200 and preLineY2 80; Y 50 changes nothing.
        If lineY1 = 0 Then
            lineY1 = preLineY + intarvalY
            preLineY1 = preLineY
        Else
            If lineY1 <> preLineY + intarvalY Then
                If lineY2 = 0 Then
                    lineY2 = preLineY + intarvalY
                    preLineY2 = preLineY
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Swaps the pairs so lineY1 holds the larger value, as the first row from the top. For
    ''' example, lineY1 90 and lineY2 210 become 210 and 90, and the preLineY values swap with them
    ''' to stay matched. If either line is still zero, nothing changes.
    ''' </summary>
    Private Sub CheckPullBoxLineY(ByRef lineY1 As Double,
                                  ByRef lineY2 As Double,
                                  ByRef preLineY1 As Double,
                                  ByRef preLineY2 As Double)

        If lineY1 <> 0 AndAlso lineY2 <> 0 Then
            If lineY1 < lineY2 Then 'lineYは上から1行目、2行目の順
                Dim tempDouble As Double = lineY1
                lineY1 = lineY2
                lineY2 = tempDouble
                tempDouble = preLineY1
                preLineY1 = preLineY2
                preLineY2 = tempDouble
            End If
        End If
    End Sub

    ''' <summary>
    ''' マルチの場合_Sticky拡張ベースでグループごとの機器リストを作る
    ''' </summary>
    Private Sub GetGroupUnitList(Of T As ISystemObject)(ByRef list As Dictionary(Of SdoPage, List(Of SdoShape)),
                                                        items As IEnumerable(Of T),
                                                        sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape))

        ' Uses the same page → Y → X ordering as the pull-box lists, but for any collection of
        ' system objects, and appends to the caller's list. Unlike GetPullBoxLists, every page in
        ' _sdoPageList gets a list entry here, even an empty one.
        Dim temp As New Dictionary(Of SdoPage, SortedList(Of Decimal, SortedList(Of Decimal, SdoShape)))

        For Each sdoPage As SdoPage In _sdoPageList
            If Not temp.ContainsKey(sdoPage) Then
                temp.Add(sdoPage, New SortedList(Of Decimal, SortedList(Of Decimal, SdoShape)))
            End If
        Next

        For Each item As T In items
            If _cadUnitLinkTree.NodeDic.ContainsKey(item) Then
                Dim key As CadUnitLinkTree.CadNode = _cadUnitLinkTree.NodeDic(item)
                If sysShapeDic.ContainsKey(key) Then
                    Dim page As SdoPage = sysShapeDic(key).OwnerCollection.Page
                    If temp.ContainsKey(page) Then
                        Dim posY As Decimal = sysShapeDic(key).Pin.Y
                        If Not temp(page).ContainsKey(posY) Then
                            temp(page).Add(posY, New SortedList(Of Decimal, SdoShape))
                        End If

                        Dim posX As Decimal = sysShapeDic(key).Pin.X
                        If Not temp(page)(posY).ContainsKey(posX) Then
                            temp(page)(posY).Add(posX, sysShapeDic(key))
                            ' The Tag is set only when the shape is newly stored at its X. A later
                            ' item at the same position neither replaces the shape nor retags it.
                            temp(page)(posY)(posX).Tag = item
                        End If
                    End If
                End If
            End If
        Next

        For Each page As SdoPage In temp.Keys
            If Not list.ContainsKey(page) Then
                list.Add(page, New List(Of SdoShape))
            End If
            ' The order is the highest Y row first, then ascending X within a row. The results are
            ' appended after whatever the list already held for that page.
            For Each posY As Double In temp(page).Keys.Reverse
                For Each posX As Double In temp(page)(posY).Keys
                    list(page).Add(temp(page)(posY)(posX))
                Next
            Next
        Next
    End Sub

#End Region

#Region "作成図面で変更しない所"
    ''' <summary>
    ''' 折れ曲がり線の起点と終点を図形の外形線との交点に調整する
    ''' </summary>
    Private Sub ProcessPointList(startShape As SdoShape, endShape As SdoShape, ByRef list As List(Of SdoPoint))
        ' Nothing for either shape becomes an empty list, which leaves that end of the polyline
        ' unchanged.
        Dim startShapes As New List(Of SdoShape)
        Dim endShapes As New List(Of SdoShape)
        If startShape IsNot Nothing Then
            startShapes.Add(startShape)
        End If
        If endShape IsNot Nothing Then
            endShapes.Add(endShape)
        End If
        ProcessPointList(startShapes, endShapes, list)
    End Sub

    ''' <summary>
    ''' 折れ曲がり線の起点と終点を図形の外形線との交点に調整する
    ''' </summary>
    Private Sub ProcessPointList(startShapes As List(Of SdoShape), endShapes As List(Of SdoShape), ByRef list As List(Of SdoPoint))
        ' A non-empty list must hold at least two points, because the first and last segments are
        ' read. For the start, each outline line of every start shape is intersected with the
        ' segment list(0)–list(1). The hit farthest from the original list(0) replaces it; for
        ' example, a start point at a shape's centre moves out to where the first segment crosses
        ' the outline. The distance of -1 marks "no intersection", and then the point is kept.
        If list.Count > 0 Then
            Dim distance As Decimal = -1
            Dim tempPoint As New SdoPoint
            If startShapes IsNot Nothing Then
                For Each startShape As SdoShape In startShapes
                    For Each line As SdoLine In startShape.GetAllLineList()
                        Dim tempNewPoint As New SdoPoint
                        If SdoTools.GetLineIntersectPoint(line.P1, line.P2, list(0), list(1), tempNewPoint) Then
                            Dim intersectDistance As Decimal = SdoTools.GetPointDistance(tempNewPoint, list(0))
                            If distance < intersectDistance Then
                                tempPoint = tempNewPoint
                                distance = intersectDistance
                            End If
                        End If
                    Next
                Next
                If distance <> -1 Then
                    list(0) = tempPoint
                End If
            End If
            ' The reset is needed so the end pass does not reuse the start result. In a two-point
            ' list, list(Count-2) is the already-adjusted start point, so the end intersection is
            ' computed against the trimmed segment.
            distance = -1
            tempPoint = New SdoPoint
            If endShapes IsNot Nothing Then
                For Each endShape As SdoShape In endShapes
                    For Each line As SdoLine In endShape.GetAllLineList()
                        Dim tempNewPoint As New SdoPoint
                        If SdoTools.GetLineIntersectPoint(line.P1, line.P2, list(list.Count - 1), list(list.Count - 2), tempNewPoint) Then
                            Dim intersectDistance As Decimal = SdoTools.GetPointDistance(tempNewPoint, list(list.Count - 1))
                            If distance < intersectDistance Then
                                tempPoint = tempNewPoint
                                distance = intersectDistance
                            End If
                        End If
                    Next
                Next
                If distance <> -1 Then
                    list(list.Count - 1) = tempPoint
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' When IsLC or IsRAC is set, GetNextItemListLC produces the next nodes; otherwise the VRF
    ''' rules below apply.
    ''' </summary>
    Private Shared Function GetNextItemList(node As CadUnitLinkTree.CadNode) As List(Of CadUnitLinkTree.CadNode)
        Dim newList As New List(Of CadUnitLinkTree.CadNode)
        If IsLC OrElse IsRAC Then
            newList = GetNextItemListLC(node)
            Return newList
        End If
        newList = GetNextItemListVRF(node)
        Return newList
    End Function

    ''' <summary>
    ''' PE_HTの出力で使用。パイプの終点から分流した場合の、次の機器を取り出す。PE_INUとPE_OUの接続の取得等で使用
    ''' </summary>
    Private Shared Function GetNextItemListVRF(node As CadUnitLinkTree.CadNode) As List(Of CadUnitLinkTree.CadNode)
        ' The node's shape is taken from whichever of the listed object types it is. A node of any
        ' other type returns an empty list.
        Dim nextnodelist As New List(Of CadUnitLinkTree.CadNode)
        Dim shape As SdoShape = Nothing
        Dim refOU As OutdoorUnit = TryCast(node.SystemObject, OutdoorUnit)
        Dim refIU As IndoorUnit = TryCast(node.SystemObject, IndoorUnit)
        Dim refBranch As Branch = TryCast(node.SystemObject, Branch)
        Dim header As HeaderJoint = TryCast(node.SystemObject, HeaderJoint)
        Dim refFS As FlowSelector = TryCast(node.SystemObject, FlowSelector)
        Dim refReducer As Reducer = TryCast(node.SystemObject, Reducer)
        Dim tempTube As Tube = TryCast(node.SystemObject, Tube)
        Dim refSV As ShutoffValve = TryCast(node.SystemObject, ShutoffValve)
        If refOU IsNot Nothing Then
            shape = refOU.Shape
        ElseIf refIU IsNot Nothing Then
            shape = refIU.Shape
        ElseIf refBranch IsNot Nothing Then
            shape = refBranch.Shape
        ElseIf header IsNot Nothing Then
            shape = header.Shape
        ElseIf refFS IsNot Nothing Then
            shape = refFS.Shape
        ElseIf refReducer IsNot Nothing Then
            shape = refReducer.Shape
        ElseIf tempTube IsNot Nothing Then
            shape = tempTube.Shape
        ElseIf refSV IsNot Nothing Then
            shape = refSV.Shape
        Else
            Return nextnodelist
        End If

        ' For a two-way branch pipe, the outlets are ordered by GetIndoorUnitMinPoint: the higher
        ' Y comes first, and on equal Y the smaller X. For example, (10,50) against (30,20) puts
        ' OutItems(0) first. A branch with one outlet passes it through, and other counts give an
        ' empty list.
        If node.ObjectType = ObjectTypeKeys.分岐菅 Then
            If node.OutItems.Count = 2 Then
                Dim nextFS1Point As SdoPoint = GetIndoorUnitMinPoint(node.OutItems(0))
                Dim nextFS2Point As SdoPoint = GetIndoorUnitMinPoint(node.OutItems(1))
                If nextFS1Point.Y > nextFS2Point.Y OrElse (nextFS1Point.Y = nextFS2Point.Y AndAlso nextFS1Point.X < nextFS2Point.X) Then
                    nextnodelist.Add(node.OutItems(0))
                    nextnodelist.Add(node.OutItems(1))
                Else
                    nextnodelist.Add(node.OutItems(1))
                    nextnodelist.Add(node.OutItems(0))
                End If
            ElseIf node.OutItems.Count = 1 Then
                nextnodelist.Add(node.OutItems(0))
            End If
        ElseIf node.ObjectType = ObjectTypeKeys.ヘッダー Then

            ' Header function points from index 2 onward are treated as outlet ports. Each port
            ' gets the out node whose tube has any vertex on that port, or an EndCap registered to
            ' this header at that port number. If several match, the last one wins. If none
            ' matches, Nothing is added, so list positions stay aligned with port numbers.
            For i As Integer = 2 To shape.FunctionPoints.Count - 1
                Dim matchNode As CadUnitLinkTree.CadNode = Nothing
                For Each outNode As CadUnitLinkTree.CadNode In node.OutItems
                    Dim nextTube As Tube = TryCast(outNode.SystemObject, Tube)
                    If nextTube IsNot Nothing AndAlso nextTube.Shape IsNot Nothing Then
                        For Each pt As SdoPoint In nextTube.Shape.Vertexes.Item
                            If pt.Identical(shape.FunctionPoints(i).Location) Then
                                matchNode = outNode
                            End If
                        Next
                    Else
                        Dim nextEndKit As EndCap = TryCast(outNode.SystemObject, EndCap)
                        If nextEndKit IsNot Nothing AndAlso nextEndKit.Shape IsNot Nothing AndAlso nextEndKit.OwnerHeaderJoint.Key = node.Key AndAlso nextEndKit.OwnerHeaderJointFunctionPointKey = i Then
                            matchNode = outNode
                        End If
                    End If
                Next
                nextnodelist.Add(matchNode)
            Next
        ElseIf node.ObjectType = ObjectTypeKeys.電磁弁 Then
            ' A single flow selector passes on its first outlet. Otherwise, each port from index 2
            ' is matched against only the first and last vertex of each outgoing tube. The rule of
            ' Nothing on no match, and the last match winning, is the same as for headers.
            If GetIsSingleFS(node) Then
                If node.OutItems.Count > 0 Then
                    nextnodelist.Add(node.OutItems(0))
                End If
            Else
                For i As Integer = 2 To shape.FunctionPoints.Count - 1
                    Dim matchNode As CadUnitLinkTree.CadNode = Nothing
                    For Each outNode As CadUnitLinkTree.CadNode In node.OutItems
                        Dim nextTube As Tube = TryCast(outNode.SystemObject, Tube)
                        If nextTube.Shape IsNot Nothing Then
                            For pp As Integer = 0 To 1
                                Dim pt As New SdoPoint
                                If pp = 0 Then
                                    pt = nextTube.Shape.Vertexes.Item(0)
                                Else
                                    pt = nextTube.Shape.Vertexes.Item(nextTube.Shape.Vertexes.Count - 1)
                                End If

                                If pt.Identical(shape.FunctionPoints(i).Location) Then
                                    matchNode = outNode
                                End If
                            Next
                        End If
                    Next
                    nextnodelist.Add(matchNode)
                Next
            End If
        Else
            ' Any other node type continues along its first outgoing item, if it has one.
            If node.OutItems.Count > 0 Then
                nextnodelist.Add(node.OutItems(0))
            End If
        End If

        Return nextnodelist
    End Function

#End Region
End Class
