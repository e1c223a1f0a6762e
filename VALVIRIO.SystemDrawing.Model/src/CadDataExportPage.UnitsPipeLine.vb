' Draws the refrigerant piping between unit shapes that are already placed on the export pages,
' walking a CadUnitLinkTree graph whose nodes map to their shapes through sysShapeDic. The
' outdoor-side routine starts at an outdoor unit, links it to a multi-input branch pipe that lies
' within the unit's width, and recurses into further branch pipes. A list of handled outdoor
' units, shared across the recursion, stops repeats. The indoor-side routine walks out items depth
' first, picks a route shape from the target's type, row and position, and passes each point list
' through ProcessPointList before CreateTube draws it. Unit shapes are only read from sysShapeDic,
' so units must be placed before these routines run.
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility

Partial Public Class CadDataExportPage

#Region "定数"
#Region "共通定数"
#End Region

#End Region

#Region "変数"

#End Region

#Region "ExportAllモード"
#End Region

#Region "Connect Out Units"

    ''' <summary>
    ''' Recursive; distanceOutdoorUnitList is the visited set shared by every level of the
    ''' recursion, so each outdoor unit is routed from at most once per list. sysShapeDic must hold
    ''' currentItem, because the Dictionary indexer throws KeyNotFoundException for a missing key.
    ''' </summary>
    Private Sub AddOutdoorUnitsPipeLine(page As SdoPage, sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape), currentItem As CadUnitLinkTree.CadNode, distanceOutdoorUnitList As List(Of CadUnitLinkTree.CadNode))
        ' The visited check comes before the Add, so a unit that is reached again through another
        ' branch pipe returns at once. This includes units that an earlier level added at the line
        ' further down.
        If distanceOutdoorUnitList.Contains(currentItem) Then
            Return
        End If
        distanceOutdoorUnitList.Add(currentItem)
        For Each childItem In CadUnitLinkTree.GetNonTubeOutItemList(currentItem)
            ' Only branch pipes fed by more than one in item are joined here; other out items are
            ' skipped.
            If childItem.ObjectType = ObjectTypeKeys.分岐菅 AndAlso childItem.InItems.Count > 1 Then
                ' The window is the current unit's pin X plus or minus half the outdoor unit
                ' width, rounded to Integer. Example: pin X 100 and width 60 give leftX 70 and
                ' rightX 130.
                Dim leftX As Integer = sysShapeDic(currentItem).Pin.X - _outDoorUnitSize.Width / 2
                Dim rightX As Integer = sysShapeDic(currentItem).Pin.X + _outDoorUnitSize.Width / 2
                ' A branch pipe with no drawn shape keeps childX = 0. It then falls inside the
                ' window only if leftX is 0 or less.
                Dim childX As Double = 0

                If sysShapeDic.ContainsKey(childItem) Then
                    childX = sysShapeDic(childItem).Pin.X
                End If

                ' Example with the window 70..130: a branch pipe whose pin is at X 110 is joined,
                ' and one at X 200 is left for another unit.
                If childX >= leftX AndAlso childX <= rightX Then
                    Dim ptList = New List(Of SdoPoint)
                    ' The route is a single vertical drop: it starts at the unit's pin height,
                    ' directly above or below the branch pipe's connection point 0, and ends on
                    ' that point.
                    ptList.Add(New SdoPoint(GetPoint(sysShapeDic, childItem, 0).X, sysShapeDic(currentItem).Pin.Y))
                    ptList.Add(GetPoint(sysShapeDic, childItem, 0))

                    Dim tmpShapeList = New List(Of SdoShape)
                    ' The unit's shape goes in the first shape argument of ProcessPointList. The
                    ' other outdoor unit at the line further down goes in the second.
                    tmpShapeList.Add(sysShapeDic(currentItem))

                    Call ProcessPointList(tmpShapeList, Nothing, ptList)

                    CreateTube(page, ptList, GetTubeList(currentItem, childItem), sysShapeDic, True, True)
                    ' The other feeders of the same branch pipe are handled here, excluding the
                    ' unit that was just joined.
                    For Each twoItem In CadUnitLinkTree.GetNonTubeInItemList(childItem)
                        If twoItem IsNot currentItem Then
                            ' A feeding branch pipe is joined from connection 2 of this branch
                            ' pipe to its own connection 1. Each outdoor unit that feeds it then
                            ' starts its own recursive pass.
                            If twoItem.ObjectType = ObjectTypeKeys.分岐菅 AndAlso twoItem.InItems.Count > 1 Then
                                Dim twoPtList = New List(Of SdoPoint)
                                twoPtList.Add(GetPoint(sysShapeDic, childItem, 2))
                                twoPtList.Add(GetPoint(sysShapeDic, twoItem, 1))

                                CreateTube(page, twoPtList, GetTubeList(twoItem, childItem), sysShapeDic, True, True)
                                For Each fourItemm In CadUnitLinkTree.GetNonTubeInItemList(twoItem)
                                    If fourItemm.ObjectType = ObjectTypeKeys.室外機 Then
                                        AddOutdoorUnitsPipeLine(page, sysShapeDic, fourItemm, distanceOutdoorUnitList)
                                    End If
                                Next
                            ElseIf twoItem.ObjectType = ObjectTypeKeys.室外機 AndAlso distanceOutdoorUnitList.Contains(twoItem) = False Then
                                distanceOutdoorUnitList.Add(twoItem)
                                Dim twoPtList = New List(Of SdoPoint)
                                twoPtList.Add(GetPoint(sysShapeDic, childItem, 2))
                                ' This is an L-shaped route: horizontal from connection 2 to 30
                                ' units right of the unit's pin, then vertical to the pin's Y.
                                ' Example: pin (400, 250) and connection 2 at Y 180 give the
                                ' points (c2), (430, 180), (430, 250).
                                twoPtList.Add(New SdoPoint(sysShapeDic(twoItem).Pin.X + 30, GetPoint(sysShapeDic, childItem, 2).Y))
                                twoPtList.Add(New SdoPoint(sysShapeDic(twoItem).Pin.X + 30, sysShapeDic(twoItem).Pin.Y))

                                Dim tmpListTwo = New List(Of SdoShape)
                                tmpListTwo.Add(sysShapeDic(twoItem))

                                Call ProcessPointList(Nothing, tmpListTwo, twoPtList)

                                CreateTube(page, twoPtList, GetTubeList(twoItem, childItem), sysShapeDic, True, True)
                            End If
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 室内機側の配管を作成する
    ''' </summary>
    Private Sub AddIndoorUnitsPipeLine(page As SdoPage, sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape), currentNode As CadUnitLinkTree.CadNode)
        If currentNode.OutItems.Count > 0 Then
            If sysShapeDic.ContainsKey(currentNode) Then
                ' The index into nextItemList is also the connection-point index passed to
                ' GetPoint. An entry of Nothing takes the crossed-stub branch at the end of the
                ' loop.
                Dim nextItemList As List(Of CadUnitLinkTree.CadNode) = GetNextItemList(currentNode)
                ' The marker branches below reassign page, so the node's own page is saved here
                ' and restored at the top of each pass.
                Dim nodePage As SdoPage = page
                For index As Integer = 0 To nextItemList.Count - 1
                    page = nodePage
                    If nextItemList(index) IsNot Nothing Then
                        Dim startPt As SdoPoint = GetPoint(sysShapeDic, currentNode, index)
                        Dim nextItem As CadUnitLinkTree.CadNode = nextItemList(index)
                        If nextItem.ObjectType = ObjectTypeKeys.エンドキャップ Then
                            Dim endCapShape As SdoShape = CreateEndCapShape(page, startPt)
                            InitializeShape(endCapShape, UnitLayerName)
                        Else
                            Dim outItemList As List(Of CadUnitLinkTree.CadNode) = CadUnitLinkTree.GetNonTubeOutItemList(nextItem)
                            ' Only a pipe node with a non-tube out item leads to a routed target.
                            ' Any other next item draws nothing and does not recurse.
                            If nextItem.ObjectType = ObjectTypeKeys.配管 AndAlso outItemList.Count > 0 Then
                                Dim targetItem As CadUnitLinkTree.CadNode = outItemList(0)
                                If targetItem.ObjectType = ObjectTypeKeys.エンドキャップ Then
                                    ' A pipe that ends in an end cap is drawn as a fixed 20-unit
                                    ' horizontal line to the right of the connection point, with
                                    ' the cap at its far end.
                                    Dim endPt As New SdoPoint(startPt.X + 20, startPt.Y)
                                    Dim lineShape As SdoLineShape = page.Shapes.AddLine(startPt, endPt, -1)
                                    InitializeShape(lineShape, RefrigerantPipeLayerName)
                                    Dim tubeEndCapShape As SdoShape = CreateEndCapShape(page, endPt)
                                    InitializeShape(tubeEndCapShape, UnitLayerName)
                                Else
                                    Dim ptList As New List(Of SdoPoint)
                                    If sysShapeDic.ContainsKey(targetItem) Then
                                        ' The route ends at the target's first function point, not
                                        ' at its pin. Both rows come from GetNowRow on the Y
                                        ' values.
                                        Dim targetPt As New SdoPoint(sysShapeDic(targetItem).FunctionPoints(0).Location)
                                        Dim startRow As Integer = GetNowRow(startPt.Y)
                                        Dim targetRow As Integer = GetNowRow(targetPt.Y)
                                        Dim firstTube As SdoPolylineShape = Nothing
                                        Dim lastTube As SdoPolylineShape = Nothing

                                        ' When the target's shape has an entry in
                                        ' _newLineShapeDic, the route is split in two. The first
                                        ' tube runs from the start to the pin of marker 0, and the
                                        ' second runs from the pin of marker 1 to the target. Each
                                        ' tube is drawn on its own marker's page.
                                        If _newLineShapeDic.ContainsKey(sysShapeDic(targetItem)) Then
                                            If targetItem.ObjectType = ObjectTypeKeys.室内機 Then
                                                Dim tubeList As New List(Of CadUnitLinkTree.CadNode)
                                                tubeList.Add(nextItem)
                                                ' The first tube is drawn on marker 0's page and
                                                ' carries an empty node list. Only the second tube
                                                ' gets the pipe node in tubeList.
                                                page = _newLineShapeDic(sysShapeDic(targetItem))(0).OwnerCollection.Page
                                                Dim firstPtList As New List(Of SdoPoint)
                                                firstPtList.AddRange(CreateTubePoint(startPt, True, _newLineShapeDic(sysShapeDic(targetItem))(0).Pin, False))
                                                firstTube = CreateTube(page, firstPtList, New List(Of CadUnitLinkTree.CadNode), sysShapeDic, True, True)
                                                ' The page parameter itself is reassigned here. The
                                                ' second tube, the detail piping and the recursive
                                                ' call for the target use the page of the second
                                                ' marker. Later connection points of currentNode in
                                                ' this loop start again from the node's own page.
                                                page = _newLineShapeDic(sysShapeDic(targetItem))(1).OwnerCollection.Page
                                                startPt = _newLineShapeDic(sysShapeDic(targetItem))(1).Pin
                                                startRow = GetNowRow(startPt.Y)
                                                ' The horizontal run of the second tube sits at Y =
                                                ' 2770 − BranchStartHeight + offset, where offset is
                                                ' marker 1's X distance from _newShapeMainX.
                                                ' Example: marker X 530 and _newShapeMainX 500 give
                                                ' offset 30. Markers at different X positions
                                                ' therefore get different run levels.
                                                Dim offset As Integer = CInt(startPt.X - _newShapeMainX)
                                                Dim secondPtList As New List(Of SdoPoint)
                                                ' _pageRowDic must contain this page, or the indexer
                                                ' throws. GetNewLineList takes over only when the
                                                ' target is exactly one row below the marker and the
                                                ' page's entry is 1.
                                                If startRow + 1 = targetRow AndAlso _pageRowDic(page) = 1 Then
                                                    secondPtList.Add(startPt)
                                                    secondPtList.AddRange(GetNewLineList(page, New SdoPoint(startPt.X, 2770 - ConstructionParam.BranchStartHeight + offset), targetPt, targetItem, sysShapeDic))
                                                Else
                                                    secondPtList.Add(startPt)
                                                    secondPtList.Add(New SdoPoint(startPt.X, 2770 - ConstructionParam.BranchStartHeight + offset))
                                                    ' The vertical drop stops 12 units plus half the
                                                    ' target shape's width to the left of targetPt.
                                                    ' Example: targetPt.X 800 and width 40 give a drop
                                                    ' at X 768, followed by a final horizontal stub into
                                                    ' the target.
                                                    secondPtList.Add(New SdoPoint(targetPt.X - 12 - sysShapeDic(targetItem).Width / 2, 2770 - ConstructionParam.BranchStartHeight + offset))
                                                    secondPtList.Add(New SdoPoint(targetPt.X - 12 - sysShapeDic(targetItem).Width / 2, targetPt.Y))
                                                    secondPtList.Add(targetPt)
                                                End If
                                                Dim unitShapeList As List(Of SdoShape) = Nothing
                                                If targetItem.ObjectType = ObjectTypeKeys.室内機 Then
                                                    unitShapeList = New List(Of SdoShape)
                                                    unitShapeList.Add(sysShapeDic(targetItem))
                                                End If
                                                Call ProcessPointList(Nothing, unitShapeList, secondPtList)
                                                lastTube = CreateTube(page, secondPtList, tubeList, sysShapeDic, True, True)
                                            ElseIf GetIsSingleFS(targetItem) OrElse targetItem.ObjectType = ObjectTypeKeys.シャットオフバルブ Then
                                                Dim tubeList As New List(Of CadUnitLinkTree.CadNode)
                                                tubeList.Add(nextItem)
                                                page = _newLineShapeDic(sysShapeDic(targetItem))(0).OwnerCollection.Page
                                                Dim firstPtList As New List(Of SdoPoint)
                                                firstPtList.AddRange(CreateTubePoint(startPt, True, _newLineShapeDic(sysShapeDic(targetItem))(0).Pin, False))
                                                firstTube = CreateTube(page, firstPtList, New List(Of CadUnitLinkTree.CadNode), sysShapeDic, True, True)
                                                page = _newLineShapeDic(sysShapeDic(targetItem))(1).OwnerCollection.Page
                                                startPt = _newLineShapeDic(sysShapeDic(targetItem))(1).Pin
                                                startRow = GetNowRow(startPt.Y)
                                                Dim offset As Integer = CInt(startPt.X - _newShapeMainX)
                                                Dim secondPtList As New List(Of SdoPoint)
                                                Dim targetOutItemList As List(Of CadUnitLinkTree.CadNode) = CadUnitLinkTree.GetNonTubeOutItemList(targetItem)
                                                ' If the target has no non-tube out items,
                                                ' secondPtList stays empty and CreateTube receives
                                                ' an empty list.
                                                If targetOutItemList.Count > 0 Then
                                                    If targetOutItemList(0).ObjectType = ObjectTypeKeys.室内機 Then
                                                        If startRow + 1 = targetRow AndAlso _pageRowDic(page) = 1 Then
                                                            secondPtList.Add(startPt)
                                                            secondPtList.AddRange(GetNewLineList(page, New SdoPoint(startPt.X, 2770 - ConstructionParam.BranchStartHeight + offset), targetPt, targetItem, sysShapeDic))
                                                        Else
                                                            secondPtList.Add(startPt)
                                                            secondPtList.Add(New SdoPoint(startPt.X, 2770 - ConstructionParam.BranchStartHeight + offset))
                                                            secondPtList.Add(New SdoPoint(targetPt.X, 2770 - ConstructionParam.BranchStartHeight + offset))
                                                            secondPtList.Add(targetPt)
                                                        End If
                                                        Dim unitShapeList As List(Of SdoShape) = Nothing
                                                        If targetItem.ObjectType = ObjectTypeKeys.室内機 Then
                                                            unitShapeList = New List(Of SdoShape)
                                                            unitShapeList.Add(sysShapeDic(targetItem))
                                                        End If
                                                        Call ProcessPointList(Nothing, unitShapeList, secondPtList)
                                                    ElseIf startRow + 1 = targetRow AndAlso _pageRowDic(page) = 1 Then
                                                        secondPtList.Add(startPt)
                                                        secondPtList.AddRange(GetNewLineList(page, New SdoPoint(startPt.X, 2770 - ConstructionParam.BranchStartHeight + offset + 6.0), targetPt, targetItem, sysShapeDic))
                                                    Else
                                                        secondPtList.Add(startPt)
                                                        ' targetPt equals this function-point location, so
                                                        ' this compares the run level with the target's Y.
                                                        ' When they match, the route is built straight along
                                                        ' that level. Otherwise it drops 12 units to the
                                                        ' left of the target and then enters it.
                                                        If 2770 - ConstructionParam.BranchStartHeight + offset + 6.0 <> sysShapeDic(targetItem).FunctionPoints(0).Location.Y Then
                                                            secondPtList.AddRange(CreateTubePoint(New SdoPoint(startPt.X, 2770 - ConstructionParam.BranchStartHeight + offset + 6.0), True, New SdoPoint(targetPt.X - 12, targetPt.Y), False))
                                                            secondPtList.Add(targetPt)
                                                        Else
                                                            secondPtList.AddRange(CreateTubePoint(New SdoPoint(startPt.X, 2770 - ConstructionParam.BranchStartHeight + offset + 6.0), False, targetPt, True))
                                                        End If
                                                    End If
                                                End If
                                                lastTube = CreateTube(page, secondPtList, tubeList, sysShapeDic, True, True)
                                            Else
                                                ' All other marker targets use the same +6 run level
                                                ' and left-approach rules as the single-FS case, but
                                                ' without checking the target's out items.
                                                Dim tubeList As New List(Of CadUnitLinkTree.CadNode)
                                                tubeList.Add(nextItem)
                                                page = _newLineShapeDic(sysShapeDic(targetItem))(0).OwnerCollection.Page
                                                Dim firstPtList As New List(Of SdoPoint)
                                                firstPtList.AddRange(CreateTubePoint(startPt, True, _newLineShapeDic(sysShapeDic(targetItem))(0).Pin, False))
                                                firstTube = CreateTube(page, firstPtList, New List(Of CadUnitLinkTree.CadNode), sysShapeDic, True, True)
                                                page = _newLineShapeDic(sysShapeDic(targetItem))(1).OwnerCollection.Page
                                                startPt = _newLineShapeDic(sysShapeDic(targetItem))(1).Pin
                                                startRow = GetNowRow(startPt.Y)
                                                Dim offset As Integer = CInt(startPt.X - _newShapeMainX)
                                                Dim secondPtList As New List(Of SdoPoint)
                                                If startRow + 1 = targetRow AndAlso _pageRowDic(page) = 1 Then
                                                    secondPtList.Add(startPt)
                                                    secondPtList.AddRange(GetNewLineList(page, New SdoPoint(startPt.X, 2770 - ConstructionParam.BranchStartHeight + offset + 6.0), targetPt, targetItem, sysShapeDic))
                                                Else
                                                    secondPtList.Add(startPt)
                                                    If 2770 - ConstructionParam.BranchStartHeight + offset + 6.0 <> sysShapeDic(targetItem).FunctionPoints(0).Location.Y Then
                                                        secondPtList.AddRange(CreateTubePoint(New SdoPoint(startPt.X, 2770 - ConstructionParam.BranchStartHeight + offset + 6.0), True, New SdoPoint(targetPt.X - 12, targetPt.Y), False))
                                                        secondPtList.Add(targetPt)
                                                    Else
                                                        secondPtList.AddRange(CreateTubePoint(New SdoPoint(startPt.X, 2770 - ConstructionParam.BranchStartHeight + offset + 6.0), False, targetPt, True))
                                                    End If
                                                End If
                                                lastTube = CreateTube(page, secondPtList, tubeList, sysShapeDic, True, True)
                                            End If
                                        Else
                                            Dim isAddText As Boolean = False
                                            ' Without markers, a row change on a page whose
                                            ' _pageRowDic entry is 1 is routed by GetNewLineList.
                                            ' Its tube text is placed separately by
                                            ' AddTubeTextLongSideCenter further down.
                                            If startRow <> targetRow AndAlso _pageRowDic(page) = 1 Then
                                                ptList = GetNewLineList(page, startPt, targetPt, targetItem, sysShapeDic)
                                                isAddText = True
                                            ElseIf startPt.X > targetPt.X Then
                                                ptList.Add(startPt)
                                                ptList.AddRange(CreateTubePoint(New SdoPoint(startPt.X + 12, startPt.Y), False, New SdoPoint(targetPt.X - 12 - sysShapeDic(targetItem).Width / 2, targetPt.Y), False))
                                                ptList.Add(targetPt)
                                            ElseIf startPt.X <> targetPt.X Then
                                                If targetItem.ObjectType = ObjectTypeKeys.室内機 Then
                                                    ' Toward an indoor unit, a single-FS or
                                                    ' shut-off-valve source is routed directly by
                                                    ' CreateTubePoint to targetPt. Any other source
                                                    ' stops short on the left and adds targetPt as a
                                                    ' separate final point.
                                                    If GetIsSingleFS(currentNode) OrElse currentNode.ObjectType = ObjectTypeKeys.シャットオフバルブ Then
                                                        ptList.AddRange(CreateTubePoint(startPt, False, targetPt, True))
                                                    Else
                                                        ptList.AddRange(CreateTubePoint(startPt, True, New SdoPoint(targetPt.X - 12 - sysShapeDic(targetItem).Width / 2, targetPt.Y), False))
                                                        ptList.Add(targetPt)
                                                    End If
                                                ElseIf targetItem.ObjectType = ObjectTypeKeys.分岐菅 OrElse targetItem.ObjectType = ObjectTypeKeys.ヘッダー OrElse GetMoreThanOneFS(targetItem) Then
                                                    If startPt.X >= targetPt.X Then
                                                        If targetItem.ObjectType = ObjectTypeKeys.分岐菅 Then
                                                            ptList.Add(startPt)
                                                            ptList.AddRange(CreateTubePoint(New SdoPoint(startPt.X + 12, startPt.Y), False, New SdoPoint(targetPt.X - 12, targetPt.Y), False))
                                                        Else
                                                            ptList.AddRange(CreateTubePoint(startPt, True, New SdoPoint(targetPt.X - 12, targetPt.Y), False))
                                                        End If
                                                    ElseIf startPt.Y = targetPt.Y Then
                                                        ptList.Add(startPt)
                                                    Else
                                                        ' The route starts above the start point by half the
                                                        ' current node's shape height. Example: start Y 300
                                                        ' and height 40 give an upper point at Y 280.
                                                        Dim upperPt As New SdoPoint(startPt.X, startPt.Y - sysShapeDic(currentNode).Height / 2)
                                                        ptList.AddRange(CreateTubePoint(upperPt, True, New SdoPoint(targetPt.X - 12, targetPt.Y), False))
                                                    End If
                                                    ptList.Add(targetPt)
                                                ElseIf GetIsSingleFS(targetItem) OrElse targetItem.ObjectType = ObjectTypeKeys.シャットオフバルブ Then
                                                    If startPt.Y = targetPt.Y Then
                                                        ptList.Add(startPt)
                                                        ptList.Add(targetPt)
                                                    Else
                                                        ptList.AddRange(CreateTubePoint(startPt, True, targetPt, False))
                                                    End If
                                                End If
                                            ElseIf targetItem.ObjectType = ObjectTypeKeys.室内機 Then
                                                ptList.Add(startPt)
                                                ptList.Add(targetPt)
                                            Else
                                                ptList.AddRange(CreateTubePoint(startPt, True, targetPt, True))
                                            End If

                                            Dim unitShapeList As List(Of SdoShape) = Nothing
                                            ' Tube text is requested for indoor-unit, single-FS
                                            ' and shut-off-valve targets, as well as for
                                            ' GetNewLineList routes. For any other target it stays
                                            ' off.
                                            If targetItem.ObjectType = ObjectTypeKeys.室内機 Then
                                                unitShapeList = New List(Of SdoShape)
                                                unitShapeList.Add(sysShapeDic(targetItem))
                                                isAddText = True
                                            ElseIf GetIsSingleFS(targetItem) OrElse targetItem.ObjectType = ObjectTypeKeys.シャットオフバルブ Then
                                                isAddText = True
                                            End If
                                            Call ProcessPointList(Nothing, unitShapeList, ptList)
                                            ' The row-change case draws the tube with its own text
                                            ' placement turned off. AddTubeTextLongSideCenter then
                                            ' adds the text using the same point list and node
                                            ' list.
                                            If startRow <> targetRow AndAlso _pageRowDic(page) = 1 Then
                                                firstTube = CreateTube(page, ptList, GetTubeList(currentNode, targetItem), sysShapeDic, isAddText, False)
                                                AddTubeTextLongSideCenter(firstTube, ptList, GetTubeList(currentNode, targetItem), isAddText)
                                            Else
                                                firstTube = CreateTube(page, ptList, GetTubeList(currentNode, targetItem), sysShapeDic, isAddText, True)
                                            End If
                                            lastTube = firstTube
                                        End If

                                        ' The detail piping starts from the last vertex of the
                                        ' tube drawn into the target. If no tube exists or it has
                                        ' no vertices, it falls back to targetPt.
                                        Dim lastPt As SdoPoint = targetPt
                                        If lastTube IsNot Nothing AndAlso lastTube.Vertexes.Count >= 1 Then
                                            lastPt = lastTube.Vertexes.Item(lastTube.Vertexes.Count - 1)
                                        End If
                                        DrawFlexAirStandUnitDetailPipeLine(page, sysShapeDic, targetItem, lastPt)
                                    End If
                                    ' Recursion continues even when the target has no drawn shape.
                                    ' The nested call then takes the pass-through branch at the
                                    ' bottom of this method.
                                    AddIndoorUnitsPipeLine(page, sysShapeDic, targetItem)
                                End If
                            End If
                        End If
                    Else
                        ' An empty connection slot gets a 12-unit stub tube, a 10×10 cross
                        ' centered 5 units past the stub's end, and a label to the right. All of
                        ' these are drawn on the current node shape's own page.
                        Dim crossStartPt As SdoPoint = GetPoint(sysShapeDic, currentNode, index)
                        Dim crossPt As New SdoPoint(crossStartPt.X + 12, crossStartPt.Y)
                        Dim crossPtList As New List(Of SdoPoint)
                        crossPtList.Add(crossStartPt)
                        crossPtList.Add(crossPt)
                        CreateTube(sysShapeDic(currentNode).OwnerCollection.Page, crossPtList, Nothing, sysShapeDic, True, True)
                        ' Example: a start at X 100 gives a stub to X 112 and a cross centered at
                        ' X 117. The two diagonals then run between X 112 and X 122.
                        crossPt = New SdoPoint(crossPt.X + 5, crossPt.Y)

                        Dim crossLine1 As SdoPolylineShape = sysShapeDic(currentNode).OwnerCollection.Page.Shapes.AddPolyline(-1)
                        InitializeShape(crossLine1, UnitLayerName)
                        crossLine1.Vertexes.Add(New SdoPoint(crossPt.X - 5, crossPt.Y - 5))
                        crossLine1.Vertexes.Add(New SdoPoint(crossPt.X + 5, crossPt.Y + 5))
                        crossLine1.Refresh()

                        Dim crossLine2 As SdoPolylineShape = sysShapeDic(currentNode).OwnerCollection.Page.Shapes.AddPolyline(-1)
                        InitializeShape(crossLine2, UnitLayerName)
                        crossLine2.Vertexes.Add(New SdoPoint(crossPt.X - 5, crossPt.Y + 5))
                        crossLine2.Vertexes.Add(New SdoPoint(crossPt.X + 5, crossPt.Y - 5))
                        crossLine2.Refresh()

                        ' The label text comes from the localized resources via ResourceUtility,
                        ' using the key D0002F0018.
                        Dim textShape As SdoTextShape = sysShapeDic(currentNode).OwnerCollection.Page.Shapes.AddText(crossPt.X, crossPt.Y, ResourceUtility.GetInstance().GetString("D0002F0018"), -1)
                        InitializeShape(textShape, UnitLayerName)
                        textShape.PinType = SdoShapePinTypes.CenterMiddle
                        textShape.TextFontName = _textFontName
                        textShape.TextFontHeight = 10
                        textShape.Refresh()
                        ' The pin is the text's center, so a shift of half its width plus 10 puts
                        ' the left edge 10 units right of the cross center. With the cross
                        ' centered at X 117, that edge lands at X 127.
                        textShape.Pin = New SdoPoint(textShape.Pin.X + textShape.Width / 2 + 10, textShape.Pin.Y)
                        textShape.Refresh()
                    End If
                Next
            Else
                ' A node without its own shape is passed through only when it is a pipe, single FS
                ' or shut-off valve. The walk then continues from its first raw out item, which
                ' may itself be a tube. Any other shapeless node ends the walk.
                If currentNode.OutItems.Count > 0 Then
                    If currentNode.ObjectType = ObjectTypeKeys.配管 OrElse GetIsSingleFS(currentNode) OrElse currentNode.ObjectType = ObjectTypeKeys.シャットオフバルブ Then
                        AddIndoorUnitsPipeLine(page, sysShapeDic, currentNode.OutItems(0))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' エンドキャップ図形を作成する
    ''' </summary>
    Private Function CreateEndCapShape(page As SdoPage, pt As SdoPoint) As SdoShape
        ' The end cap is a bracket open to the left, made of three 5-unit and 10-unit segments
        ' built around the origin. Grouping the segments lets a single Pin assignment move the
        ' whole bracket onto pt.
        Dim shapeList As New SdoShapeList
        ' UnitLayerName must name an existing layer on the page, because its Key is read for each
        ' line and for the group.
        shapeList.Add(page.Shapes.AddLine(New SdoPoint(0, 5), New SdoPoint(5, 5), page.Layers.ItemOfText(UnitLayerName).Key))
        shapeList.Add(page.Shapes.AddLine(New SdoPoint(5, 5), New SdoPoint(5, -5), page.Layers.ItemOfText(UnitLayerName).Key))
        shapeList.Add(page.Shapes.AddLine(New SdoPoint(5, -5), New SdoPoint(0, -5), page.Layers.ItemOfText(UnitLayerName).Key))
        Dim groupShape As SdoShape = page.Shapes.AddGroup(shapeList, page.Layers.ItemOfText(UnitLayerName).Key)
        groupShape.Pin = pt
        groupShape.Refresh()
        Return groupShape
    End Function
#End Region

End Class
