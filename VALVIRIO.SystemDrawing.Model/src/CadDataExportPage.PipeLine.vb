' Builds pipe polylines on an SdoPage from a main outdoor unit node to the first non-tube node
' after it, choosing the route shape from that node's ObjectType, its input count and, for
' branches, the Branch direction. Each route is a list of SdoPoints that mostly bends through the
' vertical column at ConstructionParam.PipeStartX and through horizontal levels of 2770 minus
' BranchStartHeight or TBranchStartHeight. Routes that touch an outdoor or indoor unit shape go
' through ProcessPointList with those shapes before CreateTube draws them with the tubes from
' GetTubeList. Both entry methods call AddOutdoorUnitsPipeLine first, then draw the trunk, then
' pass nextItem to AddIndoorUnitsPipeLine. The IMS variant repeats the trunk step once per outdoor
' function point instead of using the outdoor Pin once.
Partial Public Class CadDataExportPage

    ''' <summary>
    ''' Only outList(0), the first non-tube output of the main outdoor unit, is routed here.
    ''' sysShapeDic must hold a shape for every node it is indexed with, or the Dictionary indexer
    ''' throws KeyNotFoundException. After the trunk, AddIndoorUnitsPipeLine runs with nextItem
    ''' whether or not outList is empty.
    ''' </summary>
    Private Sub AddPipeLine(ByVal page As Belnedex.DrawingObjects.SdoPage, ByVal sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, Belnedex.DrawingObjects.SdoShape), ByVal mainOutDoorUnitItem As CadUnitLinkTree.CadNode, ByVal nextItem As CadUnitLinkTree.CadNode)
        '室外機 - 配管 - ヘッダー or 室内機 or 切換ユニット or 分岐菅 or ﾌｪｲｽバルブ
        Dim outDoorUnitNodeList As New List(Of CadUnitLinkTree.CadNode)
        ' Outdoor-unit lines are drawn before the trunk. The list passed in is created new for
        ' this call and is not read again in this method.
        AddOutdoorUnitsPipeLine(page, sysShapeDic, mainOutDoorUnitItem, outDoorUnitNodeList)

        '左から配管を引くのは、すべての分岐菅のみ
        Dim outList As List(Of CadUnitLinkTree.CadNode) = CadUnitLinkTree.GetNonTubeOutItemList(mainOutDoorUnitItem)
        ' An outdoor unit with no non-tube output draws no trunk, and control falls through to the
        ' indoor-unit step.
        If outList.Count > 0 Then
            ' A branch with more than one input is not fed from the outdoor pin. Its route starts
            ' at the branch's connection point 1 from GetPoint, runs left to PipeStartX and
            ' continues to the node after the branch. This test comes before the Direction checks
            ' below, so a multi-input branch lands here whatever its direction.
            If outList(0).ObjectType = ObjectTypeKeys.分岐菅 AndAlso outList(0).InItems.Count > 1 Then
                ' Only the branch's first non-tube output is considered. If it has none, or its
                ' type matches no case below, nothing is drawn for this branch.
                Dim outList2 As List(Of CadUnitLinkTree.CadNode) = CadUnitLinkTree.GetNonTubeOutItemList(outList(0))
                If outList2.Count > 0 Then
                    If outList2(0).ObjectType = ObjectTypeKeys.室内機 Then
                        Dim hokanTubeY As Integer = ConvertValue.RoundDown(sysShapeDic(outList2(0)).Pin.Y / 200, 0)
                        ' Five points: branch point 1, across to PipeStartX, along the column to
                        ' the level 2770 − BranchStartHeight, across to the indoor unit's Pin.X,
                        ' then to the Pin itself.
                        Dim tubePoints As New List(Of Belnedex.DrawingObjects.SdoPoint)
                        tubePoints.Add(GetPoint(sysShapeDic, outList(0), 1))
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, GetPoint(sysShapeDic, outList(0), 1).Y))
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, 2770 - ConstructionParam.BranchStartHeight))
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(outList2(0)).Pin.X, 2770 - ConstructionParam.BranchStartHeight))
                        tubePoints.Add(sysShapeDic(outList2(0)).Pin)
                        Dim functionIndoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                        functionIndoorUnitList.Add(sysShapeDic(outList2(0)))
                        ' Only the indoor shape is passed, since the first point lies on the
                        ' branch rather than on the outdoor unit.
                        ProcessPointList(Nothing, functionIndoorUnitList, tubePoints)
                        CreateTube(page, tubePoints, GetTubeList(outList(0), outList2(0)), sysShapeDic, True, True)
                    ElseIf outList2(0).ObjectType = ObjectTypeKeys.分岐菅 AndAlso outList2(0).InItems.Count = 1 Then
                        Dim tubePoints As New List(Of Belnedex.DrawingObjects.SdoPoint)
                        tubePoints.Add(GetPoint(sysShapeDic, outList(0), 1))
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, GetPoint(sysShapeDic, outList(0), 1).Y))
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, GetPoint(sysShapeDic, outList2(0), 2).Y))
                        tubePoints.Add(GetPoint(sysShapeDic, outList2(0), 2))
                        CreateTube(page, tubePoints, GetTubeList(outList(0), outList2(0)), sysShapeDic, True, True)
                    ElseIf outList2(0).ObjectType = ObjectTypeKeys.ヘッダー OrElse GetMoreThanOneFS(outList2(0)) Then
                        Dim tubePoints As New List(Of Belnedex.DrawingObjects.SdoPoint)
                        tubePoints.Add(GetPoint(sysShapeDic, outList(0), 1))
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, GetPoint(sysShapeDic, outList(0), 1).Y))
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, sysShapeDic(outList2(0)).FunctionPoints(0).Location.Y))
                        tubePoints.Add(sysShapeDic(outList2(0)).FunctionPoints(0).Location)
                        CreateTube(page, tubePoints, GetTubeList(outList(0), outList2(0)), sysShapeDic, True, True)
                    ElseIf GetIsSingleFS(outList2(0)) OrElse outList2(0).ObjectType = ObjectTypeKeys.シャットオフバルブ Then
                        Dim tubePoints As New List(Of Belnedex.DrawingObjects.SdoPoint)
                        tubePoints.Add(GetPoint(sysShapeDic, outList(0), 1))

                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, GetPoint(sysShapeDic, outList(0), 1).Y))

                        ' Example with BranchStartHeight 770, so L = 2000. A target Y of 2300 is
                        ' greater, so the column runs straight to Y 2300 and then to the target. A
                        ' target Y of 1500 (or exactly 2000) instead turns at (PipeStartX, 2000),
                        ' crosses to (target X, 2000), then reaches the target.
                        If sysShapeDic(outList2(0)).FunctionPoints(0).Location.Y > 2770 - ConstructionParam.BranchStartHeight Then
                            tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, sysShapeDic(outList2(0)).FunctionPoints(0).Location.Y))
                        Else
                            tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, 2770 - ConstructionParam.BranchStartHeight))
                            tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(outList2(0)).FunctionPoints(0).Location.X, 2770 - ConstructionParam.BranchStartHeight))
                        End If

                        tubePoints.Add(sysShapeDic(outList2(0)).FunctionPoints(0).Location)
                        ' The main outdoor shape is passed here as well, although the route starts
                        ' on the branch; the multi-input indoor case above passes no outdoor
                        ' shape.
                        Dim functionOutdoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                        functionOutdoorUnitList.Add(sysShapeDic(mainOutDoorUnitItem))
                        Dim functionIndoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                        functionIndoorUnitList.Add(sysShapeDic(outList2(0)))
                        ProcessPointList(functionOutdoorUnitList, functionIndoorUnitList, tubePoints)
                        CreateTube(page, tubePoints, GetTubeList(outList(0), outList2(0)), sysShapeDic, True, True)
                    End If
                End If
            ElseIf outList(0).ObjectType = ObjectTypeKeys.分岐菅 AndAlso outList(0).InItems.Count = 1 AndAlso CType(outList(0).SystemObject, Branch).Direction <> GlobalModule.ManualBranchDirectionKeys.Triple Then
                Dim hokanTubeY As Integer = ConvertValue.RoundDown(sysShapeDic(mainOutDoorUnitItem).Pin.Y / 200, 0)
                Dim tubePoints As New List(Of Belnedex.DrawingObjects.SdoPoint)
                ' Route: 30 right of the outdoor Pin, along to 2770 − TBranchStartHeight, across
                ' to PipeStartX, along the column to branch point 2's Y, then to point 2. For Pin
                ' (500, 2400) and TBranchStartHeight 700, the first three points are (530, 2400),
                ' (530, 2070) and (PipeStartX, 2070).
                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(mainOutDoorUnitItem).Pin.X + 30, sysShapeDic(mainOutDoorUnitItem).Pin.Y))
                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(mainOutDoorUnitItem).Pin.X + 30, 2770 - ConstructionParam.TBranchStartHeight))
                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, 2770 - ConstructionParam.TBranchStartHeight))
                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, GetPoint(sysShapeDic, outList(0), 2).Y))
                tubePoints.Add(GetPoint(sysShapeDic, outList(0), 2))
                Dim functionOutDoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                functionOutDoorUnitList.Add(sysShapeDic(mainOutDoorUnitItem))
                ' Only the outdoor shape is passed, because this route ends on a branch rather
                ' than on a unit.
                ProcessPointList(functionOutDoorUnitList, Nothing, tubePoints)
                CreateTube(page, tubePoints, GetTubeList(mainOutDoorUnitItem, outList(0)), sysShapeDic, True, True)
            ElseIf outList(0).ObjectType = ObjectTypeKeys.ヘッダー OrElse (outList(0).ObjectType = ObjectTypeKeys.分岐菅 AndAlso CType(outList(0).SystemObject, Branch).Direction = GlobalModule.ManualBranchDirectionKeys.Triple) OrElse GetMoreThanOneFS(outList(0)) Then
                Dim hokanTubeY As Integer = ConvertValue.RoundDown(sysShapeDic(mainOutDoorUnitItem).Pin.Y / 200, 0)
                Dim tubePoints As New List(Of Belnedex.DrawingObjects.SdoPoint)
                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(mainOutDoorUnitItem).Pin.X + 30, sysShapeDic(mainOutDoorUnitItem).Pin.Y))
                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(mainOutDoorUnitItem).Pin.X + 30, 2770 - ConstructionParam.TBranchStartHeight))
                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, 2770 - ConstructionParam.TBranchStartHeight))
                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, sysShapeDic(outList(0)).FunctionPoints(0).Location.Y))
                tubePoints.Add(sysShapeDic(outList(0)).FunctionPoints(0).Location)
                Dim functionOutDoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                functionOutDoorUnitList.Add(sysShapeDic(mainOutDoorUnitItem))
                ProcessPointList(functionOutDoorUnitList, Nothing, tubePoints)
                CreateTube(page, tubePoints, GetTubeList(mainOutDoorUnitItem, outList(0)), sysShapeDic, True, True)
            ElseIf outList(0).ObjectType = ObjectTypeKeys.室内機 Then
                Dim tubePoints As New List(Of Belnedex.DrawingObjects.SdoPoint)
                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(mainOutDoorUnitItem).Pin.X + 30, sysShapeDic(mainOutDoorUnitItem).Pin.Y))
                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(outList(0)).Pin.X + 30, sysShapeDic(outList(0)).Pin.Y))
                Dim functionOutDoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                functionOutDoorUnitList.Add(sysShapeDic(mainOutDoorUnitItem))
                Dim functionIndoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                functionIndoorUnitList.Add(sysShapeDic(outList(0)))
                ProcessPointList(functionOutDoorUnitList, functionIndoorUnitList, tubePoints)
                CreateTube(page, tubePoints, GetTubeList(mainOutDoorUnitItem, outList(0)), sysShapeDic, True, True)
            ElseIf GetIsSingleFS(outList(0)) OrElse outList(0).ObjectType = ObjectTypeKeys.シャットオフバルブ Then
                Dim tubePoints As New List(Of Belnedex.DrawingObjects.SdoPoint)
                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(mainOutDoorUnitItem).Pin.X + 30, sysShapeDic(mainOutDoorUnitItem).Pin.Y))
                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(mainOutDoorUnitItem).Pin.X + 30, 2770 - ConstructionParam.TBranchStartHeight))
                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, 2770 - ConstructionParam.TBranchStartHeight))

                ' The comparison is strict: a target Y equal to 2770 − BranchStartHeight takes the
                ' two-point detour.
                If sysShapeDic(outList(0)).FunctionPoints(0).Location.Y > 2770 - ConstructionParam.BranchStartHeight Then
                    tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, sysShapeDic(outList(0)).FunctionPoints(0).Location.Y))
                Else
                    tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, 2770 - ConstructionParam.BranchStartHeight))
                    tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(outList(0)).FunctionPoints(0).Location.X, 2770 - ConstructionParam.BranchStartHeight))
                End If
                tubePoints.Add(sysShapeDic(outList(0)).FunctionPoints(0).Location)
                Dim functionOutDoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                functionOutDoorUnitList.Add(sysShapeDic(mainOutDoorUnitItem))
                Dim functionIndoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                functionIndoorUnitList.Add(sysShapeDic(outList(0)))
                ProcessPointList(functionOutDoorUnitList, functionIndoorUnitList, tubePoints)
                CreateTube(page, tubePoints, GetTubeList(mainOutDoorUnitItem, outList(0)), sysShapeDic, True, True)
            End If
        End If

        '室内機接続以降から考える
        AddIndoorUnitsPipeLine(page, sysShapeDic, nextItem)
    End Sub    'AddPipeLine

    ''' <summary>
    ''' Draws the same trunk shapes as AddPipeLine, but pairs output index count with
    ''' FunctionPoints(count) of the main outdoor shape, and starts outdoor-fed routes from that
    ''' point instead of the Pin. AddIndoorUnitsPipeLine is called only when the outdoor unit has at
    ''' least one non-tube output.
    ''' </summary>
    Private Sub AddPipeLineIMS(ByVal page As Belnedex.DrawingObjects.SdoPage, ByVal sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, Belnedex.DrawingObjects.SdoShape), ByVal mainOutDoorUnitItem As CadUnitLinkTree.CadNode, ByVal nextItem As CadUnitLinkTree.CadNode)
        '室外機 - 配管 - ヘッダー or 室内機 or 切換ユニット or 分岐菅 or ﾌｪｲｽバルブ
        Dim outDoorUnitNodeList As New List(Of CadUnitLinkTree.CadNode)
        ' As in AddPipeLine, outdoor-unit lines are drawn before any trunk route.
        AddOutdoorUnitsPipeLine(page, sysShapeDic, mainOutDoorUnitItem, outDoorUnitNodeList)

        '左から配管を引くのは、すべての分岐菅のみ
        Dim outList As List(Of CadUnitLinkTree.CadNode) = CadUnitLinkTree.GetNonTubeOutItemList(mainOutDoorUnitItem)
        ' With no non-tube outputs, neither the per-point routes nor the indoor-unit step run.
        If outList.Count > 0 Then
            ' The loop bound is the number of function points, not outputs, so outputs and points
            ' are matched by position in their lists.
            For count As Integer = 0 To sysShapeDic(mainOutDoorUnitItem).FunctionPoints.Count - 1
                ' Function points without a matching output are skipped, and outputs past the last
                ' function point are never drawn. Example: with 3 function points and 2 outputs,
                ' counts 0 and 1 draw and count 2 is skipped.
                If outList.Count - 1 >= count Then
                    ' A multi-input branch still starts from its own point 1 and ignores
                    ' FunctionPoints(count), so each such output is routed as in AddPipeLine.
                    If outList(count).ObjectType = ObjectTypeKeys.分岐菅 AndAlso outList(count).InItems.Count > 1 Then
                        Dim outList2 As List(Of CadUnitLinkTree.CadNode) = CadUnitLinkTree.GetNonTubeOutItemList(outList(count))
                        If outList2.Count > 0 Then
                            If outList2(0).ObjectType = ObjectTypeKeys.室内機 Then
                                Dim hokanTubeY As Integer = ConvertValue.RoundDown(sysShapeDic(outList2(0)).Pin.Y / 200, 0)
                                Dim tubePoints As New List(Of Belnedex.DrawingObjects.SdoPoint)
                                tubePoints.Add(GetPoint(sysShapeDic, outList(count), 1))
                                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, GetPoint(sysShapeDic, outList(count), 1).Y))
                                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, 2770 - ConstructionParam.BranchStartHeight))
                                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(outList2(0)).Pin.X, 2770 - ConstructionParam.BranchStartHeight))
                                tubePoints.Add(sysShapeDic(outList2(0)).Pin)
                                Dim functionIndoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                                functionIndoorUnitList.Add(sysShapeDic(outList2(0)))
                                ProcessPointList(Nothing, functionIndoorUnitList, tubePoints)
                                CreateTube(page, tubePoints, GetTubeList(outList(count), outList2(0)), sysShapeDic, True, True)
                            ElseIf outList2(0).ObjectType = ObjectTypeKeys.分岐菅 AndAlso outList2(0).InItems.Count = 1 Then
                                Dim tubePoints As New List(Of Belnedex.DrawingObjects.SdoPoint)
                                tubePoints.Add(GetPoint(sysShapeDic, outList(count), 1))
                                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, GetPoint(sysShapeDic, outList(count), 1).Y))
                                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, GetPoint(sysShapeDic, outList2(0), 2).Y))
                                tubePoints.Add(GetPoint(sysShapeDic, outList2(0), 2))
                                CreateTube(page, tubePoints, GetTubeList(outList(count), outList2(0)), sysShapeDic, True, True)
                            ElseIf outList2(0).ObjectType = ObjectTypeKeys.ヘッダー OrElse GetMoreThanOneFS(outList2(0)) Then
                                Dim tubePoints As New List(Of Belnedex.DrawingObjects.SdoPoint)
                                tubePoints.Add(GetPoint(sysShapeDic, outList(count), 1))
                                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, GetPoint(sysShapeDic, outList(count), 1).Y))
                                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, sysShapeDic(outList2(0)).FunctionPoints(0).Location.Y))
                                tubePoints.Add(sysShapeDic(outList2(0)).FunctionPoints(0).Location)
                                CreateTube(page, tubePoints, GetTubeList(outList(count), outList2(0)), sysShapeDic, True, True)
                            ElseIf GetIsSingleFS(outList2(0)) OrElse outList2(0).ObjectType = ObjectTypeKeys.シャットオフバルブ Then
                                Dim tubePoints As New List(Of Belnedex.DrawingObjects.SdoPoint)
                                tubePoints.Add(GetPoint(sysShapeDic, outList(count), 1))

                                tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, GetPoint(sysShapeDic, outList(count), 1).Y))

                                If sysShapeDic(outList2(0)).FunctionPoints(0).Location.Y > 2770 - ConstructionParam.BranchStartHeight Then
                                    tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, sysShapeDic(outList2(0)).FunctionPoints(0).Location.Y))
                                Else
                                    tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, 2770 - ConstructionParam.BranchStartHeight))
                                    tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(outList2(0)).FunctionPoints(0).Location.X, 2770 - ConstructionParam.BranchStartHeight))
                                End If

                                tubePoints.Add(sysShapeDic(outList2(0)).FunctionPoints(0).Location)
                                Dim functionOutdoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                                functionOutdoorUnitList.Add(sysShapeDic(mainOutDoorUnitItem))
                                Dim functionIndoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                                functionIndoorUnitList.Add(sysShapeDic(outList2(0)))
                                ProcessPointList(functionOutdoorUnitList, functionIndoorUnitList, tubePoints)
                                CreateTube(page, tubePoints, GetTubeList(outList(count), outList2(0)), sysShapeDic, True, True)
                            End If
                        End If
                    ElseIf outList(count).ObjectType = ObjectTypeKeys.分岐菅 AndAlso outList(count).InItems.Count = 1 AndAlso CType(outList(count).SystemObject, Branch).Direction <> GlobalModule.ManualBranchDirectionKeys.Triple Then
                        Dim hokanTubeY As Integer = ConvertValue.RoundDown(sysShapeDic(mainOutDoorUnitItem).FunctionPoints(count).Location.Y / 200, 0)
                        Dim tubePoints As New List(Of Belnedex.DrawingObjects.SdoPoint)
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(mainOutDoorUnitItem).FunctionPoints(count).Location.X + 30, sysShapeDic(mainOutDoorUnitItem).FunctionPoints(count).Location.Y))
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(mainOutDoorUnitItem).FunctionPoints(count).Location.X + 30, 2770 - ConstructionParam.TBranchStartHeight))
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, 2770 - ConstructionParam.TBranchStartHeight))
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, GetPoint(sysShapeDic, outList(count), 2).Y))
                        tubePoints.Add(GetPoint(sysShapeDic, outList(count), 2))
                        Dim functionOutDoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                        functionOutDoorUnitList.Add(sysShapeDic(mainOutDoorUnitItem))
                        ProcessPointList(functionOutDoorUnitList, Nothing, tubePoints)
                        CreateTube(page, tubePoints, GetTubeList(mainOutDoorUnitItem, outList(count)), sysShapeDic, True, True)
                    ElseIf outList(count).ObjectType = ObjectTypeKeys.ヘッダー OrElse (outList(count).ObjectType = ObjectTypeKeys.分岐菅 AndAlso CType(outList(count).SystemObject, Branch).Direction = GlobalModule.ManualBranchDirectionKeys.Triple) OrElse GetMoreThanOneFS(outList(count)) Then
                        Dim hokanTubeY As Integer = ConvertValue.RoundDown(sysShapeDic(mainOutDoorUnitItem).FunctionPoints(count).Location.Y / 200, 0)
                        Dim tubePoints As New List(Of Belnedex.DrawingObjects.SdoPoint)
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(mainOutDoorUnitItem).FunctionPoints(count).Location.X + 30, sysShapeDic(mainOutDoorUnitItem).FunctionPoints(count).Location.Y))
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(mainOutDoorUnitItem).FunctionPoints(count).Location.X + 30, 2770 - ConstructionParam.TBranchStartHeight))
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, 2770 - ConstructionParam.TBranchStartHeight))
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, sysShapeDic(outList(count)).FunctionPoints(0).Location.Y))
                        tubePoints.Add(sysShapeDic(outList(count)).FunctionPoints(0).Location)
                        Dim functionOutDoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                        functionOutDoorUnitList.Add(sysShapeDic(mainOutDoorUnitItem))
                        ProcessPointList(functionOutDoorUnitList, Nothing, tubePoints)
                        CreateTube(page, tubePoints, GetTubeList(mainOutDoorUnitItem, outList(count)), sysShapeDic, True, True)
                    ElseIf outList(count).ObjectType = ObjectTypeKeys.室内機 Then
                        Dim tubePoints As New List(Of Belnedex.DrawingObjects.SdoPoint)
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(mainOutDoorUnitItem).FunctionPoints(count).Location.X - 40, sysShapeDic(mainOutDoorUnitItem).FunctionPoints(count).Location.Y))
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(mainOutDoorUnitItem).FunctionPoints(count).Location.X - 40, sysShapeDic(outList(count)).Pin.Y + 240 + (count * 40)))
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(outList(count)).Pin.X, sysShapeDic(outList(count)).Pin.Y + 240 + (count * 40)))
                        ' The last point is rebuilt from the Pin's coordinates, so every segment
                        ' of this four-point route is horizontal or vertical.
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(outList(count)).Pin.X, sysShapeDic(outList(count)).Pin.Y))
                        Dim functionOutDoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                        functionOutDoorUnitList.Add(sysShapeDic(mainOutDoorUnitItem))
                        Dim functionIndoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                        functionIndoorUnitList.Add(sysShapeDic(outList(count)))
                        ProcessPointList(functionOutDoorUnitList, functionIndoorUnitList, tubePoints)
                        CreateTube(page, tubePoints, GetTubeList(mainOutDoorUnitItem, outList(count)), sysShapeDic, True, True)
                    ElseIf GetIsSingleFS(outList(count)) OrElse outList(count).ObjectType = ObjectTypeKeys.シャットオフバルブ Then
                        Dim tubePoints As New List(Of Belnedex.DrawingObjects.SdoPoint)
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(mainOutDoorUnitItem).FunctionPoints(count).Location.X + 30, sysShapeDic(mainOutDoorUnitItem).FunctionPoints(count).Location.Y))
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(mainOutDoorUnitItem).FunctionPoints(count).Location.X + 30, 2770 - ConstructionParam.TBranchStartHeight))
                        tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, 2770 - ConstructionParam.TBranchStartHeight))

                        If sysShapeDic(outList(count)).FunctionPoints(0).Location.Y > 2770 - ConstructionParam.BranchStartHeight Then
                            tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, sysShapeDic(outList(count)).FunctionPoints(0).Location.Y))
                        Else
                            tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(ConstructionParam.PipeStartX, 2770 - ConstructionParam.BranchStartHeight))
                            tubePoints.Add(New Belnedex.DrawingObjects.SdoPoint(sysShapeDic(outList(count)).FunctionPoints(0).Location.X, 2770 - ConstructionParam.BranchStartHeight))
                        End If
                        tubePoints.Add(sysShapeDic(outList(count)).FunctionPoints(0).Location)
                        Dim functionOutDoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                        functionOutDoorUnitList.Add(sysShapeDic(mainOutDoorUnitItem))
                        Dim functionIndoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                        functionIndoorUnitList.Add(sysShapeDic(outList(count)))
                        ' Both the outdoor shape and the target shape go to ProcessPointList
                        ' before CreateTube draws the span from the outdoor node to this output.
                        ProcessPointList(functionOutDoorUnitList, functionIndoorUnitList, tubePoints)
                        CreateTube(page, tubePoints, GetTubeList(mainOutDoorUnitItem, outList(count)), sysShapeDic, True, True)
                    End If
                End If
            Next
            '室内機接続以降から考える
            AddIndoorUnitsPipeLine(page, sysShapeDic, nextItem)
        End If
    End Sub
End Class
