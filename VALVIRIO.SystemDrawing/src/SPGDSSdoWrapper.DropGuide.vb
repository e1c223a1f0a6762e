' Decides whether a dragged drawing object may be dropped at a world point on the active page, and
' draws a small guide image there when it may. DrawDropGuide first clears any earlier guide and
' rejects points outside the canvas or on a page that forbids moving shapes. It then picks a rule
' set by the dragged object's type, probing the Tube, LocalUnit and OtherLocalUnit layers through
' SearchSdoShapeEx. A case that accepts the drop either draws its own guide into _guideShape or
' leaves guideImg empty, so that the shared block at the end draws a 20x20 green guide at the
' corrected point.
Imports Belnedex.DrawingObjects
Imports ST.Common.Util
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports Belnedex.DrawingObjects.SdoShapeTypes
Imports Belsara.Properties

Partial Public Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

    ''' <summary>
    ''' Returns True when the drop is allowed. As a side effect, _guideShape is replaced by a new
    ''' guide image on the active page whenever the result is True.
    ''' </summary>
    Private Function DrawDropGuide(dragObj As Object, worldPt As SdoPoint, Optional isToolDrag As Boolean = False) As Boolean
        Dim bRet As Boolean = False

        Dim guideImg As Image = Nothing

        ' The old guide is removed before any early return, so a rejected point never keeps
        ' showing a guide from an earlier call.
        ClearGuideShape()
        '表示ブロック最大数を超える場所への配置はNG
        If worldPt.X < 0 OrElse (worldPt.Y < 0 AndAlso _activeSystem.CanvasBlockCount_Y = 32) Then
            Return bRet
        ElseIf (worldPt.X >= 6400) OrElse
                (worldPt.Y >= (_activeSystem.CanvasBlockCount_Y * 200)) Then
            Return bRet
        End If
        ' When the page does not allow shapes to move, nothing may be dropped, whatever the object
        ' type.
        If _sdoActivePage.AllowShapeMove = False Then
            Return bRet
        End If
        ' The object type chosen here decides which Case below applies and which layers are
        ' probed.
        Dim dragObjType As ObjectTypeKeys = GlobalModule.GetObjectType(dragObj)
        Select Case dragObjType
            Case ObjectTypeKeys.室外機, ObjectTypeKeys.室内機, ObjectTypeKeys.PMV, ObjectTypeKeys.Damper

                If dragObjType = VALVIRIO.SystemDrawing.Model.ObjectTypeKeys.室内機 AndAlso
                  isToolDrag = True AndAlso
                  _activeSystem.isFlexAir Then

                    _activeSystem.IndoorUnits.Any()

                End If


                ' In either of the two indoor/outdoor edit modes, an outdoor or indoor unit whose
                ' own shape is MoveLocked cannot be placed. The check only looks at the dragged
                ' object itself.
                If _activeSystem.IsEditable Then

                    '#2940 室外機、室内機にBlock削除されているときは配置不可
                    If (_activeSystem.InputMode = InputModeTypes.EditIndoorOutdoor) OrElse (_activeSystem.InputMode = InputModeTypes.EditIndoorPipeing) Then
                        Dim dragObj_OutdoorUnit As OutdoorUnit = TryCast(dragObj, OutdoorUnit)
                        If dragObj_OutdoorUnit IsNot Nothing Then
                            If dragObj_OutdoorUnit.Shape.MoveLocked Then

                                '配置不可処理
                                Return bRet
                            End If
                        End If

                        Dim dragObj_IndoorUnit As IndoorUnit = TryCast(dragObj, IndoorUnit)
                        If dragObj_IndoorUnit IsNot Nothing Then
                            If dragObj_IndoorUnit.Shape.MoveLocked Then

                                '配置不可処理
                                Return bRet
                            End If
                        End If

                    End If
                End If

                'LC,RACはCanvas上のブロック座標に対してのみ配置指示が可能
                If _activeSystem.IsLC OrElse _activeSystem.IsRAC Then
                    If dragObjType = ObjectTypeKeys.室内機 Then
                        If isToolDrag Then
                            ' For LC and RAC systems, an indoor unit dragged from the tool is only
                            ' accepted on a block that already holds an indoor unit. The drop
                            ' point is snapped to that block's centre before the lookup.
                            Dim newPt As New SdoPoint
                            Dim FancoilInUnitShape As SdoShape = Nothing

                            ' Snaps to the block centre, so for example X = 530 gives (530 \ 200)
                            ' * 200 + 100 = 500.
                            newPt.X = ((worldPt.X \ 200) * 200) + 100

                            'LC,RACはY座標については正負に関係の無い扱いとする
                            If worldPt.Y < 0 Then
                                newPt.Y = -1 * ((((-1 * worldPt.Y) \ 200) * 200) + 100)
                            Else
                                newPt.Y = ((worldPt.Y \ 200) * 200) + 100
                            End If
                            FancoilInUnitShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, newPt, ReservedLayerKeys.LocalUnit, ArcType, Nothing, 1)
                            If FancoilInUnitShape IsNot Nothing AndAlso
                                GetObjectType(FancoilInUnitShape.Tag) = ObjectTypeKeys.室内機 Then

                                ' Setting guideImg here stops the shared block at the end from
                                ' drawing a second guide. Exit Select then skips the general
                                ' indoor/outdoor checks below.
                                bRet = True
                                guideImg = _root.ImageManager.GetImage("addok2")
                                _guideShape = _sdoActivePage.Shapes.AddImage(newPt, guideImg, 109)
                                _guideShape.Width = 40
                                _guideShape.Height = 40
                                _guideShape.PinType = SdoShapePinTypes.CenterMiddle
                                _guideShape.SizeLocked = True
                                _guideShape.MoveLocked = True
                                _guideShape.Refresh()

                            End If
                            ' This is reached whether or not a unit was found, so an LC/RAC tool
                            ' drop on an empty block returns False.
                            Exit Select
                        End If
                    End If
                End If

                ' --> Changed for Ticket#1426
                Dim avoid As Boolean = ((Control.ModifierKeys And Keys.Control) = Keys.Control AndAlso
                    (dragObjType = ObjectTypeKeys.室内機 OrElse dragObjType = ObjectTypeKeys.室外機))
                Dim newWorldPt As New SdoPoint
                Dim hitShape As SdoShape = Nothing

                '2012.07.03 KSJH055-034
                If _activeSystem.IsLC OrElse _activeSystem.IsRAC Then
                    ' LC and RAC never use the avoid mode, so they always fall through to
                    ' block-centre snapping.
                    avoid = False
                End If

                If avoid Then
                    ' In avoid mode, a shape only blocks the drop if its pin is identical to the
                    ' corrected point. The loop re-searches with the previous hit passed in, and
                    ' stops at such a pin or when the search returns Nothing.
                    newWorldPt = GetCorrectedPoint(worldPt, Nothing)
                    hitShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, newWorldPt, ReservedLayerKeys.LocalUnit, ArcType, Nothing, 1)
                    While hitShape IsNot Nothing
                        Dim p3 As SdoPoint
                        p3 = hitShape.Pin
                        If p3.Identical(newWorldPt) Then
                            Exit While
                        End If
                        hitShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, newWorldPt, ReservedLayerKeys.LocalUnit, ArcType, hitShape, 1)
                    End While
                    ' The OtherLocalUnit layer is probed only when no exactly pinned local unit
                    ' was found, using the same pin-matching loop.
                    If hitShape Is Nothing Then
                        hitShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, newWorldPt, ReservedLayerKeys.OtherLocalUnit, ArcType, Nothing, 1)
                        While hitShape IsNot Nothing
                            Dim p3 As SdoPoint
                            p3 = hitShape.Pin
                            If p3.Identical(newWorldPt) Then
                                Exit While
                            End If
                            hitShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, newWorldPt, ReservedLayerKeys.OtherLocalUnit, ArcType, hitShape, 1)
                        End While
                    End If
                Else
                    ' Without avoid mode, the point snaps to the block centre, as in the LC/RAC
                    ' case. Any local or other-local shape found at that centre blocks the drop,
                    ' whatever its pin.
                    newWorldPt.X = ((worldPt.X \ 200) * 200) + 100

                    '2012.07.17 position Y is not correct when mouse wheel
                    If worldPt.Y < 0 Then
                        newWorldPt.Y = -1 * ((((-1 * worldPt.Y) \ 200) * 200) + 100)
                    Else
                        newWorldPt.Y = ((worldPt.Y \ 200) * 200) + 100
                    End If

                    hitShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, newWorldPt, ReservedLayerKeys.LocalUnit, ArcType, Nothing, 1)
                    If hitShape Is Nothing Then
                        hitShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, newWorldPt, ReservedLayerKeys.OtherLocalUnit, ArcType, Nothing, 1)
                    End If
                End If

                ' A tube found at the point only blocks the drop when the point is not one of its
                ' two end vertexes. Ends are valid spots where a unit can attach.
                If hitShape Is Nothing Then
                    hitShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, newWorldPt, ReservedLayerKeys.Tube, LineType, Nothing, 1)
                    If hitShape IsNot Nothing Then
                        If GetObjectType(hitShape.Tag) = ObjectTypeKeys.配管 Then
                            Dim tubeObj As Tube = CType(hitShape.Tag, Tube)
                            If newWorldPt.Identical(tubeObj.Shape.Vertexes.Item(0)) OrElse newWorldPt.Identical(tubeObj.Shape.Vertexes.Item(tubeObj.Shape.Vertexes.Count - 1)) Then hitShape = Nothing
                        End If
                    End If
                End If
                ' Also checks every tube's vertex list for the point, so a bend in the middle of a
                ' tube blocks the drop even when the layer search missed it. First and last
                ' vertexes are again allowed.
                If hitShape Is Nothing Then
                    For Each tubeObj As Tube In _activeSystem.Tubes
                        If tubeObj.Shape.Vertexes.Contains(newWorldPt, True) Then
                            If Not newWorldPt.Identical(tubeObj.Shape.Vertexes.Item(0)) AndAlso Not newWorldPt.Identical(tubeObj.Shape.Vertexes.Item(tubeObj.Shape.Vertexes.Count - 1)) Then

                                'T2節の場合にStoryPolicyとぶつかるところにはおけない様に修正
                                '2013.02.28 KSJH056-131
                                If _activeSystem.FloorStructure = FloorStructureKey.StoryPolicy AndAlso
                                    _activeSystem.Floors.Any AndAlso
                                    tubeObj.FloorKey <> _activeSystem.ActiveFloorKey Then
                                    Continue For
                                End If

                                hitShape = tubeObj.Shape
                                Exit For
                            End If
                        End If
                    Next
                End If
                ' In avoid mode no 40x40 guide is drawn, so guideImg stays Nothing. The shared
                ' block at the end then draws the 20x20 guide at the corrected point instead of
                ' the block centre.
                If hitShape Is Nothing Then
                    bRet = True
                    '壁の中に入れた際にisToolDragと判断はしない
                    If avoid = False Then
                        guideImg = _root.ImageManager.GetImage("addok2")
                        _guideShape = _sdoActivePage.Shapes.AddImage(newWorldPt, guideImg, 109)
                        _guideShape.Width = 40
                        _guideShape.Height = 40
                        _guideShape.PinType = SdoShapePinTypes.CenterMiddle
                        _guideShape.SizeLocked = True
                        _guideShape.MoveLocked = True
                        _guideShape.Refresh()
                    End If
                End If
                '2013.04.11 KSJH057-181
            Case ObjectTypeKeys.PMVキット
                ' A PMV kit must be dropped onto an indoor unit found at the raw world point, not
                ' the corrected one.
                Dim hitShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, worldPt, ReservedLayerKeys.LocalUnit, ArcType, Nothing, 1)

                If hitShape IsNot Nothing AndAlso TypeOf hitShape.Tag Is IndoorUnit Then
                    Dim indoorUnitObj As IndoorUnit = DirectCast(hitShape.Tag, IndoorUnit)
                    ' Every listed condition must hold: the unit has no PMV yet, it has a
                    ' connected tube, and it has a master that accepts a PMV for this system
                    ' division. The guide then takes the unit's size and position.
                    If indoorUnitObj.PMVConnect = False AndAlso indoorUnitObj.GetConnectTube() IsNot Nothing AndAlso indoorUnitObj.Master(False) IsNot Nothing AndAlso indoorUnitObj.Master(False).ConnectablePMV(_activeSystem.SystemDivision) Then
                        guideImg = _root.ImageManager.GetImage("addok2")
                        _guideShape = _sdoActivePage.Shapes.AddImage(indoorUnitObj.Shape.Pin, guideImg, 109)
                        _guideShape.Width = indoorUnitObj.Shape.Width
                        _guideShape.Height = indoorUnitObj.Shape.Height
                        _guideShape.PinType = SdoShapePinTypes.CenterMiddle
                        _guideShape.SizeLocked = True
                        _guideShape.MoveLocked = True
                        _guideShape.Refresh()
                        bRet = True
                    End If
                End If

            Case ObjectTypeKeys.HeaderJointTubeChange, ObjectTypeKeys.CompIn3
                ' These two items must sit on a tube at the corrected point, with no local or
                ' other-local unit at the same point.
                Dim lineShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, GetCorrectedPoint(worldPt, Nothing), ReservedLayerKeys.Tube, LineType, Nothing, 1)
                Dim hitShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, GetCorrectedPoint(worldPt, Nothing), ReservedLayerKeys.LocalUnit, ArcType, Nothing, 1)
                Dim fanShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, GetCorrectedPoint(worldPt, Nothing), ReservedLayerKeys.OtherLocalUnit, ArcType, Nothing, 1)

                If lineShape IsNot Nothing AndAlso TypeOf lineShape.Tag Is Tube Then
                    If hitShape Is Nothing AndAlso fanShape Is Nothing Then bRet = True
                    ' CompIn3 is additionally refused on a HeaderJoint tube, even when the tube
                    ' and empty-unit checks passed.
                    If dragObjType = ObjectTypeKeys.CompIn3 Then
                        If DirectCast(lineShape.Tag, Tube).Type = TubeTypes.HeaderJoint Then
                            bRet = False
                        End If
                    End If
                End If

            Case ObjectTypeKeys.HeaderJointLine
                ' Unlike most cases, both probes here use the raw world point. The loop keeps only
                ' a hit whose tag is a header; if none of the OtherLocalUnit hits is a header,
                ' fanShape ends as Nothing.
                Dim lineShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, worldPt, ReservedLayerKeys.Tube, LineType, Nothing, 1)
                Dim fanShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, worldPt, ReservedLayerKeys.OtherLocalUnit, ArcType, Nothing, 1)
                While fanShape IsNot Nothing
                    If GetObjectType(fanShape.Tag) = ObjectTypeKeys.ヘッダー Then
                        Exit While
                    End If
                    fanShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, worldPt, ReservedLayerKeys.OtherLocalUnit, ArcType, fanShape, 1)
                End While
                ' A tube hit takes priority. Only a tube with inputs but no outputs qualifies, and
                ' its guide goes to its unconnected point. When a tube is hit but fails this test,
                ' the header branch is not tried.
                If lineShape IsNot Nothing AndAlso TypeOf lineShape.Tag Is Tube Then
                    Dim tubeObj As Tube = CType(lineShape.Tag, Tube)
                    If tubeObj.InItems.Count > 0 AndAlso tubeObj.OutItems.Count = 0 Then
                        '不完全な配管を検索
                        Dim noConnectPt As SdoPoint = tubeObj.GetNoConnectPoint()
                        guideImg = Resources.curGreen
                        _guideShape = _sdoActivePage.Shapes.AddImage(noConnectPt, guideImg, 109)
                        _guideShape.Width = 20
                        _guideShape.Height = 20
                        _guideShape.PinType = SdoShapePinTypes.CenterMiddle
                        _guideShape.SizeLocked = True
                        _guideShape.MoveLocked = True
                        _guideShape.Refresh()
                        bRet = True
                    End If
                ElseIf fanShape IsNot Nothing AndAlso TypeOf fanShape.Tag Is HeaderJoint Then
                    Dim headerJointObj As HeaderJoint = CType(fanShape.Tag, HeaderJoint)
                    '2節目から
                    For i As Integer = 2 To CType(fanShape.Tag, HeaderJoint).Shape.FunctionPoints.Count - 1
                        If headerJointObj.Shape.FunctionPoints(i).Location.Identical(GetCorrectedPoint(worldPt, Nothing)) Then
                            'ファンクションポイントの座標に一列伸ばした末端座標を求める
                            Dim newEndLine As New SdoPoint
                            newEndLine = headerJointObj.Shape.FunctionPoints(i).Location
                            ' The end point is pushed one 20-unit step outward in the header's
                            ' direction. For example, a point at (300, 500) facing Up gives (300,
                            ' 520).
                            Select Case headerJointObj.Direction
                                Case HeaderJointDirectionKeys.Up
                                    newEndLine.Y += 20 '書き込む箇所は1mm単位のため
                                Case HeaderJointDirectionKeys.Down
                                    newEndLine.Y -= 20
                                Case HeaderJointDirectionKeys.Left
                                    newEndLine.X -= 20
                                Case HeaderJointDirectionKeys.Right
                                    newEndLine.X += 20
                            End Select
                            ' Allowed only if that next point holds neither a tube nor any arc
                            ' shape. No guide image is set here, so the final block draws the
                            ' 20x20 guide.
                            If _activeSystem.SearchSdoShapeEx(_sdoActivePage, newEndLine, ReservedLayerKeys.Tube, LineType, Nothing, 1) Is Nothing AndAlso _activeSystem.SearchSdoShapeEx(_sdoActivePage, newEndLine, ReservedLayerKeys.None, ArcType, Nothing, 1) Is Nothing Then
                                '終端には配管が無い
                                bRet = True
                            End If
                        End If
                    Next
                End If

            Case ObjectTypeKeys.電磁弁
                Dim joinShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, GetCorrectedPoint(worldPt, Nothing), ReservedLayerKeys.Tube, LineType, Nothing, 1)
                Dim localShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, GetCorrectedPoint(worldPt, Nothing), ReservedLayerKeys.LocalUnit, ArcType, Nothing, 1)
                Dim fanShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, GetCorrectedPoint(worldPt, Nothing), ReservedLayerKeys.OtherLocalUnit, ArcType, Nothing, 1)

                Dim flowSelector As FixedFlowSelector = Nothing
                ' The selector settings come either from a dragged FlowSelector's Master or
                ' directly from a dragged FixedFlowSelector.
                Dim dragFlowSelector As FlowSelector = TryCast(dragObj, FlowSelector)
                If dragFlowSelector IsNot Nothing Then
                    flowSelector = dragFlowSelector.Master
                Else
                    flowSelector = TryCast(dragObj, FixedFlowSelector)
                End If

                ' A single-branch selector must be inserted into a tube that is connected at both
                ' ends, with no units at the spot. A multi-branch selector needs a completely
                ' empty spot. A BranchCount of 0 or less never passes.
                If flowSelector.BranchCount = 1 Then
                    If joinShape IsNot Nothing AndAlso TypeOf joinShape.Tag Is Tube Then
                        Dim tubeObj As Tube = CType(joinShape.Tag, Tube)
                        If tubeObj.InItems.Count > 0 AndAlso tubeObj.OutItems.Count > 0 Then
                            If localShape Is Nothing AndAlso fanShape Is Nothing Then bRet = True
                        End If
                    End If
                ElseIf flowSelector.BranchCount > 1 Then
                    If joinShape Is Nothing AndAlso localShape Is Nothing AndAlso fanShape Is Nothing Then bRet = True
                End If

            Case ObjectTypeKeys.PageBreakS
                Dim joinShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, GetCorrectedPoint(worldPt, Nothing), ReservedLayerKeys.Tube, LineType, Nothing, 1)
                Dim localShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, GetCorrectedPoint(worldPt, Nothing), ReservedLayerKeys.LocalUnit, ArcType, Nothing, 1)
                Dim fanShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, GetCorrectedPoint(worldPt, Nothing), ReservedLayerKeys.OtherLocalUnit, ArcType, Nothing, 1)

                ' The tube must be connected at both ends and not yet carry a page break, and no
                ' unit may sit at the point.
                If joinShape IsNot Nothing AndAlso TypeOf joinShape.Tag Is Tube Then
                    Dim tubeObj As Tube = CType(joinShape.Tag, Tube)
                    If localShape Is Nothing AndAlso fanShape Is Nothing AndAlso tubeObj.PageBreakConnected = False _
                      AndAlso tubeObj.InItems.Count > 0 AndAlso tubeObj.OutItems.Count > 0 Then
                        '接続判断
                        Select Case GetObjectType(tubeObj.InItems.Item(0))
                            Case ObjectTypeKeys.室外機, ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー, ObjectTypeKeys.電磁弁, ObjectTypeKeys.PageBreak
                                Select Case GetObjectType(tubeObj.OutItems.Item(0))
                                    Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー, ObjectTypeKeys.PageBreak
                                        bRet = True
                                    Case ObjectTypeKeys.電磁弁
                                        Dim nextFlowSelector As FlowSelector = CType(tubeObj.OutItems.Item(0), FlowSelector)
                                        If nextFlowSelector.Master IsNot Nothing AndAlso nextFlowSelector.Master.IsMulti Then
                                            bRet = True
                                        End If
                                End Select
                        End Select
                    End If
                End If

            Case ObjectTypeKeys.PageBreak
                Dim joinShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, GetCorrectedPoint(worldPt, Nothing), ReservedLayerKeys.Tube, LineType, Nothing, 1)
                Dim localShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, GetCorrectedPoint(worldPt, Nothing), ReservedLayerKeys.LocalUnit, ArcType, Nothing, 1)
                Dim fanShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, GetCorrectedPoint(worldPt, Nothing), ReservedLayerKeys.OtherLocalUnit, ArcType, Nothing, 1)

                ' For PageBreak, dragObj is cast to an AccessoriesEnum value, which selects which
                ' neighbouring floors must be checked.
                If dragObjType = ObjectTypeKeys.PageBreak AndAlso joinShape Is Nothing AndAlso localShape Is Nothing AndAlso fanShape Is Nothing Then
                    'New Logic Changes Calculate
                    Dim sortedFloor = From row In _activeSystem.Floors
                                      Order By row.Elevation
                    ' index is the position of the active floor among floors sorted by elevation.
                    ' For elevations 0, 3000 and 6000 with the active floor at 3000, index is 1.
                    ' If the active floor is not in the list, index ends equal to the floor count.
                    Dim index As Integer = 0
                    For Each sortedLine As Floor In sortedFloor
                        If _activeSystem.ActiveFloorKey = sortedLine.Key Then
                            Exit For
                        End If
                        index += 1
                    Next
                    Select Case DirectCast(dragObj, GlobalModule.AccessoriesEnum)
                        Case AccessoriesEnum.StoryPolicyUpper, AccessoriesEnum.StoryPolicyUpperLower
                            ' Upper variants are refused on the topmost floor. Otherwise, the
                            ' floor just above is checked at the raw world point, and a zero
                            ' condition from checkExistsShapeInFloorDetail refuses the drop.
                            If index = (sortedFloor.Count - 1) Then
                                Return bRet
                            Else
                                If (index + 1 < sortedFloor.Count) Then
                                    Dim guideComChk As Risers.disposeCondition = _activeSystem.Risers.checkExistsShapeInFloorDetail(worldPt, sortedFloor(index + 1).Key)
                                    If guideComChk = 0 Then
                                        Return bRet
                                    End If
                                End If
                            End If
                    End Select
                    Select Case DirectCast(dragObj, GlobalModule.AccessoriesEnum)
                        Case AccessoriesEnum.StoryPolicyLower, AccessoriesEnum.StoryPolicyUpperLower
                            ' Lower variants are refused on the lowest floor (index 0), and
                            ' otherwise check the floor just below the same way. UpperLower runs
                            ' both this check and the upper one.
                            If index = 0 Then
                                Return bRet
                            Else
                                If ((index - 1) >= 0) Then
                                    Dim guideComChk As Risers.disposeCondition = _activeSystem.Risers.checkExistsShapeInFloorDetail(worldPt, sortedFloor(index - 1).Key)
                                    If guideComChk = 0 Then
                                        Return bRet
                                    End If
                                End If
                            End If
                    End Select
                End If
                ' After the floor checks pass, the spot itself must be free of tubes and units.
                If joinShape Is Nothing AndAlso localShape Is Nothing AndAlso fanShape Is Nothing Then
                    bRet = True
                End If
            Case Else
                ' Any other object type needs a spot with no tube, local unit or other-local unit
                ' at the corrected point.
                Dim lineShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, GetCorrectedPoint(worldPt, Nothing), ReservedLayerKeys.Tube, LineType, Nothing, 1)
                Dim localShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, GetCorrectedPoint(worldPt, Nothing), ReservedLayerKeys.LocalUnit, ArcType, Nothing, 1)
                Dim fanShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, GetCorrectedPoint(worldPt, Nothing), ReservedLayerKeys.OtherLocalUnit, ArcType, Nothing, 1)
                If lineShape Is Nothing AndAlso localShape Is Nothing AndAlso fanShape Is Nothing Then
                    bRet = True
                End If
        End Select

        ' This shared guide runs for every accepted drop whose case did not set its own image. It
        ' is always a 20x20 green marker centred on the corrected point.
        If bRet AndAlso guideImg Is Nothing Then
            guideImg = Resources.curGreen
            _guideShape = _sdoActivePage.Shapes.AddImage(GetCorrectedPoint(worldPt, Nothing), guideImg, 109)
            _guideShape.Width = 20
            _guideShape.Height = 20
            _guideShape.PinType = SdoShapePinTypes.CenterMiddle
            _guideShape.SizeLocked = True
            _guideShape.MoveLocked = True
            _guideShape.Refresh()
        End If

        Return bRet
    End Function

End Class
