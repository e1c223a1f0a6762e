' Lays out a large PAC system on the first drawing page. Outdoor units of up to three systems go
' left to right, and one indoor unit sits to their left. When piping is shown, each system's units
' are joined through T-branch shapes and routed to the indoor unit. When wiring is shown, power,
' U3-U4, U5-U6 and U1-U2 control lines and a controller link are drawn. Shape lists built in the
' first passes (unit shapes per system, T-branch shapes per system) are reused by the later piping
' and wiring passes, so those passes must run in this order. The outdoor-unit caption, title and
' comment point are placed last, relative to the last outdoor unit drawn.
Imports System.Math
Imports System.Drawing
Imports Belnedex.DrawingObjects

Imports Belnedex.DrawingObjects.BaseCollections
Imports Belnedex.CadDrawing
Imports Belnedex.ExBook.EC
Imports Belnedex.Win.Drawing
Imports MultiLanguageUtility

Partial Public Class CadDataExportPage


#Region "大型PACシステム描画"

    ''' <summary>
    ''' Requires at least one indoor unit, because item 0 is taken without a check; the last unit of
    ''' each system also fixes where the caption text goes.
    ''' </summary>
    Private Sub SetLargePACSystem(ByVal sys As TubingSystem,
                                 ByVal sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape), ByVal minScale As Double)
        Dim page = _sdoPageList(0)
        ''前横の間隔
        Dim uHInterval As Double = 20
        ' The names are crossed: uVInterval is the gap between units within one system and
        ' uHInterval the extra gap added after each system.
        Dim uVInterval As Double = 10
        ' Distance from a unit's RectRegion.Y1 to its T-branch pin; the single-unit route also
        ' uses it for its bend.
        Dim tubeHeight As Integer = 100
        Dim tubeTbranchHGap As Integer = 30
        ' tubeTbranchHGap shifts tube and branch points right of a unit's pin X, and
        ' tubeTbranchWGap is the horizontal run from that point toward the indoor side.
        Dim tubeTbranchWGap As Integer = 100

        ''各室外機の最大幅を合計する
        '''幅の始点
        Dim startW As Double = 598
        ' Keeps the start X of the last outdoor unit placed in any system; it stays 0 if no system
        ' has units.
        Dim lastW As Double = 0
        ''各ヘッダー毎のOutShapeList
        Dim sysOutShapeListDic As New Dictionary(Of GlobalModule.LargePACSysPos, List(Of SdoShape))
        '室外機の配置
        ''○---室外機の配置
        For sysPos As GlobalModule.LargePACSysPos = GlobalModule.LargePACSysPos.System1 To GlobalModule.LargePACSysPos.System3
            ' Systems without units get no entry in sysOutShapeListDic, so every later pass only
            ' sees systems that were actually drawn.
            If sys.LargePACUnits(sysPos).Units.Any Then
                Dim sysOutShapeList As New List(Of SdoShape)
                For Each unit As OutdoorUnit In sys.LargePACUnits(sysPos).Units
                    ' Each unit's next X is its pin X plus its width plus 10; for example, a
                    ' 100-wide unit pinned at 598 moves the next start to 708, and the end of a
                    ' system adds 20 more.
                    Dim ouP0 As New SdoPoint(startW, 2770 - ConstructionParam.OutDoorUnitStartHeight)
                    Dim ouShape = DrawLargePACOuShape(page, ouP0, unit)
                    sysOutShapeList.Add(ouShape)

                    lastW = startW
                    startW = ouShape.Pin.X + ouShape.Width + uVInterval
                Next
                sysOutShapeListDic.Add(sysPos, sysOutShapeList)
                ''ヘッダー間で少し間隔を開ける
                startW += uHInterval
            End If
        Next

        ''前面配管タブの配置
        Dim sysOutBranchShapeDic As New Dictionary(Of GlobalModule.LargePACSysPos, List(Of SdoShape))
        If ViewPiping Then
            For Each kvpSysOutShapeList In sysOutShapeListDic
                ' A system with n units gets n-1 T-branches, one per OuBranches entry, with
                ' T-branch i sitting above unit i; single-unit systems get no list.
                If kvpSysOutShapeList.Value.Count >= 2 Then
                    Dim tList As New List(Of SdoShape)
                    For i As Integer = 0 To kvpSysOutShapeList.Value.Count - 2
                        Dim unitShape As SdoShape = kvpSysOutShapeList.Value(i)
                        Dim ouBranch As Branch = sys.LargePACUnits(kvpSysOutShapeList.Key).OuBranches.ItemAt(i)
                        ''T分岐管の描画
                        Dim tBranchShape = CreateTBranch(page)
                        ' Connect points are added in a fixed order that later code indexes: 0 is
                        ' the top middle, 1 the left end and 2 the right end, each set 6 in from
                        ' the full height.
                        tBranchShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, _TbranchSize.Width / 2, 0, 0)
                        tBranchShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, 0, -(_TbranchSize.Height - 6), 0)
                        tBranchShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, _TbranchSize.Width, -(_TbranchSize.Height - 6), 0)
                        ' The pin shares the X of the tube that leaves the unit (pin X plus 30),
                        ' so the unit-to-branch tube drawn later is a straight vertical line.
                        tBranchShape.Pin = New SdoPoint(unitShape.Pin.X + tubeTbranchHGap, unitShape.RectRegion.Y1 - tubeHeight)
                        tBranchShape.Refresh()
                        tList.Add(tBranchShape)
                        ''T分岐管の文字
                        Dim tBranchStartPoint As New SdoPoint(tBranchShape.RectRegion.X1 - 20, tBranchShape.RectRegion.Y1)
                        CreateText(page, ouBranch, tBranchStartPoint, tBranchShape.Height, BranchLayerName)
                    Next
                    sysOutBranchShapeDic.Add(kvpSysOutShapeList.Key, tList)
                End If
            Next
        End If


        ''---○室内機の配置
        Dim iuP0 = New SdoPoint(398, 2770 - ConstructionParam.IndoorUnitStartHeight)
        '室内機の配置は最も左へ
        Dim indoorUnit As IndoorUnit = sys.IndoorUnits.ItemAt(0)
        ' The indoor unit is placed at X 398, left of the first outdoor unit at 598, so every main
        ' tube runs leftward to its right edge.
        Dim iuShape = DrawLargePACIuShape(page, iuP0, indoorUnit)
        iuShape.Tag = indoorUnit

        Dim iuTextPoint As New SdoPoint
        iuTextPoint.X = iuShape.Pin.X - iuShape.Width / 2 + ConstructionParam.IndoorUnitTextOffset.X
        ' The text point is lifted by the remote controller height so the label clears the remote
        ' shapes that AddRemote adds next.
        iuTextPoint.Y = iuShape.Pin.Y + ConstructionParam.IndoorUnitTextOffset.Y - _remoteSize.Height
        CreateIndoorUnitText(page, indoorUnit, iuTextPoint, iuShape.Height)
        AddRemote(iuShape, indoorUnit.RemoteControllers, indoorUnit.WirelessSender,
                  indoorUnit.ScheduleTimer)

        ' With wiring hidden, a small circled "R" at the indoor unit's top-left corner stands in
        ' for the remote controller lines; circle and letter are grouped on the indoor text layer.
        If Not ViewWiring AndAlso indoorUnit.RemoteControllers.Count >= 1 Then
            Dim unitPoint As New SdoPoint(iuShape.Pin.X - iuShape.Width / 2 + 15, iuShape.Pin.Y + iuShape.Height / 2 + 10)
            Dim remoteCircle As SdoCircleShape = page.Shapes.AddCircle(unitPoint, 7,
                                                    page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
            Dim remoteText = AddText(page, "R", UnitLayerName, unitPoint,
                                     SdoShapePinTypes.CenterMiddle, 0.8)
            remoteText.Refresh()
            Dim shapeList = New SdoShapeList()
            shapeList.Add(remoteText)
            shapeList.Add(remoteCircle)
            page.Shapes.AddGroup(shapeList, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key).Refresh()
        End If


        '''各形状間に冷媒別取後面の分岐管
        ''---○冷媒管の配置
        If ViewPiping Then
            ' The tube lookups here rely on the T-branch lists built above under the same
            ' ViewPiping flag.
            For Each kvpSysOutShapeList In sysOutShapeListDic
                ''各室外機毎の管を繋ぐ
                Dim outUnitShapeDic As New Dictionary(Of Integer, Tube)
                Dim branchList As New List(Of Tube)
                Dim vtxList As List(Of SdoPoint)
                For Each t In sys.LargePACUnits(kvpSysOutShapeList.Key).OuTubes
                    ' Only the first in and out item of each tube are checked; tubes from an
                    ' outdoor unit are keyed by that unit's index, and branch-to-branch tubes keep
                    ' their order in branchList.
                    Dim inType As ObjectTypeKeys = GetObjectType(t.InItems(0))
                    Dim outType As ObjectTypeKeys = GetObjectType(t.OutItems(0))
                    If inType = ObjectTypeKeys.室外機 Then
                        Dim unit As OutdoorUnit = t.InItems(0)
                        outUnitShapeDic.Add(unit.IndexOf, t)
                    ElseIf outType = ObjectTypeKeys.分岐菅 AndAlso inType = ObjectTypeKeys.分岐菅 Then
                        ''前面、後面ともに分岐するパターンは無い
                        branchList.Add(t)
                    End If
                Next
                ' Each unit's tube runs up to its own T-branch's top point; the last unit has no
                ' branch of its own, so its tube bends at the last branch's right-point height and
                ' ends at that point.
                If kvpSysOutShapeList.Value.Count > 1 Then
                    For i As Integer = 0 To kvpSysOutShapeList.Value.Count - 1
                        Dim unitShape = kvpSysOutShapeList.Value(i)
                        vtxList = New List(Of SdoPoint)
                        ''室外機から
                        vtxList.Add(New SdoPoint(unitShape.Pin.X + tubeTbranchHGap, unitShape.RectRegion.Y1))
                        ''タブまで
                        If i <= sysOutBranchShapeDic(kvpSysOutShapeList.Key).Count - 1 Then
                            Dim tBranchShape = sysOutBranchShapeDic(kvpSysOutShapeList.Key)(i)
                            vtxList.Add(tBranchShape.FunctionPoints(0).Location)
                        Else
                            Dim lastOuShape = sysOutBranchShapeDic(kvpSysOutShapeList.Key).Last
                            vtxList.Add(New SdoPoint(unitShape.Pin.X + tubeTbranchHGap, lastOuShape.FunctionPoints(2).Location.Y))
                            vtxList.Add(lastOuShape.FunctionPoints(2).Location)
                        End If

                        ' The label uses outUnitShapeDic(i), so a unit's IndexOf must equal its
                        ' position in the system's unit list.
                        Dim pTube As SdoPolylineShape = CreateTube(page, vtxList, Nothing, Nothing, True)
                        '号口描画
                        DrawLargePACTubeText(page, pTube, outUnitShapeDic(i), True)

                        ''タブから
                        If i < sysOutBranchShapeDic(kvpSysOutShapeList.Key).Count - 1 Then
                            ' T-branch i's right point is joined to T-branch i+1's left point,
                            ' labelled with branchList(i); this assumes branchList holds the
                            ' branch-to-branch tubes in left-to-right order.
                            Dim tBranchShapeFr = sysOutBranchShapeDic(kvpSysOutShapeList.Key)(i)
                            Dim tBranchShapeTo = sysOutBranchShapeDic(kvpSysOutShapeList.Key)(i + 1)

                            vtxList = New List(Of SdoPoint)
                            vtxList.Add(tBranchShapeFr.FunctionPoints(2).Location)
                            vtxList.Add(tBranchShapeTo.FunctionPoints(1).Location)

                            pTube = CreateTube(page, vtxList, Nothing, Nothing, True)
                            '号口描画
                            DrawLargePACTubeText(page, pTube, branchList(i), True)
                        End If
                    Next
                End If

                ''室外機から

                Dim sysOutShape = kvpSysOutShapeList.Value.First
                vtxList = New List(Of SdoPoint)


                Dim toPoint As SdoPoint
                ' With several units the main tube leaves the first T-branch's left point; with
                ' one unit it leaves the unit itself and rises by tubeHeight. Either way it ends
                ' 70 left of the first unit's pin X (30 - 100).
                If kvpSysOutShapeList.Value.Count > 1 Then
                    Dim t_second_branch_shape = sysOutBranchShapeDic(kvpSysOutShapeList.Key).First
                    vtxList.Add(t_second_branch_shape.FunctionPoints(1).Location)
                    toPoint = New SdoPoint(sysOutShape.Pin.X + tubeTbranchHGap - tubeTbranchWGap, t_second_branch_shape.FunctionPoints(1).Location.Y)

                Else
                    vtxList.Add(New SdoPoint(sysOutShape.Pin.X + tubeTbranchHGap, sysOutShape.RectRegion.Y1))
                    vtxList.Add(New SdoPoint(sysOutShape.Pin.X + tubeTbranchHGap, sysOutShape.RectRegion.Y1 - tubeHeight))
                    toPoint = New SdoPoint(sysOutShape.Pin.X + tubeTbranchHGap - tubeTbranchWGap, sysOutShape.RectRegion.Y1 - tubeHeight)
                End If
                vtxList.Add(toPoint)

                Dim tSecondTube As SdoPolylineShape = CreateTube(page, vtxList, Nothing, Nothing, True)

                ' Systems share one level band centred on the indoor pin Y, 40 apart; with three
                ' systems vElement is 80, so system key k runs at pinY + 40 - 40k.
                Dim vHeight As Double = iuShape.Pin.Y
                If sysOutShapeListDic.Count > 1 Then
                    Dim vElement = 40 * (sysOutShapeListDic.Count - 1)
                    vHeight = vHeight + vElement / 2 - vElement / (sysOutShapeListDic.Count - 1) * kvpSysOutShapeList.Key
                End If

                vtxList = New List(Of SdoPoint)
                vtxList.Add(toPoint)
                vtxList.Add(New SdoPoint(sysOutShape.Pin.X + tubeTbranchHGap - tubeTbranchWGap, vHeight))
                vtxList.Add(New SdoPoint(iuShape.RectRegion.X2, vHeight))

                ' The tSecondTube from the first leg is replaced here, so only this leg, which
                ' ends at the indoor unit's right edge, gets the main-tube label.
                tSecondTube = CreateTube(page, vtxList, Nothing, Nothing, True)

                ''室内機
                Dim pacMainTube As Tube = Nothing
                ' Each system key has its own main tube on the TubingSystem, so the label shows
                ' that system's main pipe.
                Select Case kvpSysOutShapeList.Key
                    Case GlobalModule.LargePACSysPos.System1
                        pacMainTube = sys.PacMainTube_1
                    Case GlobalModule.LargePACSysPos.System2
                        pacMainTube = sys.PacMainTube_2
                    Case GlobalModule.LargePACSysPos.System3
                        pacMainTube = sys.PacMainTube_3
                End Select
                DrawLargePACTubeText(page, tSecondTube, pacMainTube, False)
            Next
        End If

        ''---○制御線の配置
        ''16- 前後面に1本しかない時の折り返し点
        If ViewWiring Then
            ''U3U4 方向転換スター前の点
            Dim startPoint As SdoPoint
            Dim unitPoint As SdoPoint
            ' Makes the indoor unit join the power-supply dictionary of the first system only; the
            ' flag is never reset.
            Dim pacIs2and3 = False
            ''室内機から電源線を前面最後まで引き始める点
            Dim startIuPoint As New SdoPoint

            ''電源線は各PAC内の一番前面/後面機から用意する必要がある
            For Each kvpSysOutShapeList In sysOutShapeListDic
                ' Units are paired with shapes by position, so the unit collection and the shape
                ' list must share their order.
                Dim cUnitNodeDic As New Dictionary(Of CadUnitLinkTree.CadNode, SdoShape)
                For i As Integer = 0 To kvpSysOutShapeList.Value.Count - 1
                    cUnitNodeDic.Add(New CadUnitLinkTree.CadNode(sys.LargePACUnits(kvpSysOutShapeList.Key).Units.ItemAt(i)), kvpSysOutShapeList.Value(i))
                Next
                ''室内機
                If Not pacIs2and3 Then
                    cUnitNodeDic.Add(New CadUnitLinkTree.CadNode(sys.IndoorUnits.ItemAt(0)), iuShape)
                    pacIs2and3 = True
                End If

                AddPowerSupplyWiring(cUnitNodeDic, sys, kvpSysOutShapeList.Key)
            Next

            For Each kvpSysOutShapeList In sysOutShapeListDic
                Dim iuShape_y = 14
                Dim shape_y As Double = 30
                Dim preUnitPoint As New SdoPoint
                Dim controlPoly As SdoPolylineShape
                For i As Integer = 0 To kvpSysOutShapeList.Value.Count - 1
                    Dim unitShape = kvpSysOutShapeList.Value(i)
                    ' U3-U4 lines are drawn only for systems that are not cooling-only and only
                    ' when more than one system exists; they chain the first unit of each system
                    ' to the next system's first unit.
                    If Not sys.LargePACDetail.OutdoorUnit.IsCoolingOnly AndAlso sysOutShapeListDic.Count > 1 Then
                        If i = 0 Then
                            ' startPoint still holds the stub end left by the previous system, so
                            ' the stub is joined to this system's first unit and then cleared to
                            ' prevent a second join.
                            If Not startPoint.IsZero Then
                                Dim iu_uPolyLine As SdoPolylineShape = page.Shapes.AddPolyline()
                                InitializeShape(iu_uPolyLine, UnitLayerName)
                                iu_uPolyLine.Vertexes.Add(New SdoPoint(unitShape.Pin.X, unitShape.RectRegion.Y2))
                                iu_uPolyLine.Vertexes.Add(New SdoPoint(unitShape.Pin.X - iuShape_y, startPoint.Y))
                                iu_uPolyLine.Refresh()

                                iu_uPolyLine = page.Shapes.AddPolyline()
                                InitializeShape(iu_uPolyLine, UnitLayerName)
                                iu_uPolyLine.Vertexes.Add(startPoint)
                                iu_uPolyLine.Vertexes.Add(New SdoPoint(unitShape.Pin.X - iuShape_y, startPoint.Y))
                                iu_uPolyLine.Refresh()
                                startPoint = New SdoPoint
                                '' U3・U4
                                AddLargePACWiringMarkAndText(page, iu_uPolyLine, U3U4Str, UnitLayerName)
                                _u3u4ExistFlag = True
                            End If

                            ' Every system except the last leaves a stub 14 right of its first
                            ' unit's top and 60 beyond it; the next system's first unit picks that
                            ' stub up.
                            If Not sysOutShapeListDic.Last.Equals(kvpSysOutShapeList) Then
                                Dim uPolyLine As SdoPolylineShape = page.Shapes.AddPolyline()
                                InitializeShape(uPolyLine, UnitLayerName)
                                uPolyLine.Vertexes.Add(New SdoPoint(unitShape.Pin.X, unitShape.RectRegion.Y2))
                                startPoint = New SdoPoint(unitShape.Pin.X + iuShape_y, unitShape.RectRegion.Y2 + shape_y * 2)
                                uPolyLine.Vertexes.Add(startPoint)
                                uPolyLine.Refresh()
                            End If
                        End If
                    End If

                    ''制御線
                    controlPoly = page.Shapes.AddPolyline()
                    InitializeShape(controlPoly, ControlWiringLayerName)
                    controlPoly.Vertexes.Add(New SdoPoint(unitShape.Pin.X, unitShape.Pin.Y - unitShape.Height / 2))
                    Dim shapeU1twPoint As New SdoPoint(controlPoly.Vertexes.Item(0))
                    ' The extra offset uses the standard outdoor height minus this unit's height,
                    ' so fold points of shorter units line up with those of full-size units.
                    shapeU1twPoint.Offset(-iuShape_y, -shape_y - (_outDoorUnitSize.Height - unitShape.Height) / 2)
                    controlPoly.Vertexes.Add(shapeU1twPoint)
                    If i = 0 Then
                        ' The first unit's line goes 80 further left to startIuPoint, where the
                        ' U1-U2 line from the indoor unit ends; it is reset for each system.
                        startIuPoint = New SdoPoint(shapeU1twPoint.X - 80, shapeU1twPoint.Y)
                        controlPoly.Vertexes.Add(startIuPoint)
                        controlPoly.Refresh()
                    Else
                        ' preUnitPoint is the right fold point left by the previous unit; joining
                        ' it to this unit's left fold point makes the U5-U6 link between
                        ' neighbours.
                        If Not preUnitPoint.IsZero Then
                            controlPoly.Refresh()
                            '2度目の折り返し点にlineを引く
                            ''制御線
                            controlPoly = page.Shapes.AddPolyline()
                            InitializeShape(controlPoly, ControlWiringLayerName)
                            controlPoly.Vertexes.Add(shapeU1twPoint)
                            controlPoly.Vertexes.Add(preUnitPoint)
                            controlPoly.Refresh()
                            preUnitPoint = New SdoPoint
                            '' U5・U6
                            AddLargePACWiringMarkAndText(page, controlPoly, U5U6Str, ControlWiringLayerName)
                            _u5u6ExistFlag = True
                        End If
                    End If

                    ''U5 U6 の時の折り返し点
                    If Not i = kvpSysOutShapeList.Value.Count - 1 Then
                        ''制御線
                        controlPoly = page.Shapes.AddPolyline()
                        InitializeShape(controlPoly, ControlWiringLayerName)
                        ' Every unit except the last leaves a right fold point 14 to the right;
                        ' the first unit's start is shifted 12 to the right as well.
                        unitPoint = New SdoPoint(unitShape.Pin.X, unitShape.Pin.Y - unitShape.Height / 2)
                        ''前面配管がある場合、前面作業スペースを設けたいのでずらす
                        If i = 0 Then
                            unitPoint.Offset(12, 0)
                        End If
                        controlPoly.Vertexes.Add(unitPoint)
                        preUnitPoint = New SdoPoint(unitPoint)
                        preUnitPoint.Offset(iuShape_y, -shape_y - (_outDoorUnitSize.Height - unitShape.Height) / 2)
                        controlPoly.Vertexes.Add(preUnitPoint)
                        controlPoly.Refresh()
                    End If
                Next

                Dim unit_uu As Double = 30
                controlPoly = page.Shapes.AddPolyline()
                InitializeShape(controlPoly, ControlWiringLayerName)
                ' Each system's drop leaves the indoor unit 30*k to the right and runs 30*(count -
                ' k) long, where k is the key value; with two systems, keys 0 and 1 would give
                ' drops of 60 and 30, so the horizontal runs do not overlap.
                controlPoly.Vertexes.Add(iuShape.Pin.X + unit_uu * kvpSysOutShapeList.Key, iuShape.Pin.Y + iuShape.Height / 2)
                unitPoint = New SdoPoint(controlPoly.Vertexes.Item(0))
                unitPoint.Offset(0, unit_uu * (sysOutShapeListDic.Count - kvpSysOutShapeList.Key))
                controlPoly.Vertexes.Add(unitPoint)
                controlPoly.Refresh()


                '次の制御線
                controlPoly = page.Shapes.AddPolyline()
                InitializeShape(controlPoly, ControlWiringLayerName)
                controlPoly.Vertexes.Add(unitPoint)
                ' The horizontal U1-U2 run ends below startIuPoint, and the next line closes the
                ' gap up to that point.
                Dim secondStartPoint As New SdoPoint(startIuPoint.X, unitPoint.Y)
                controlPoly.Vertexes.Add(secondStartPoint)
                controlPoly.Refresh()
                ''制御線文字 U1-U2
                AddLargePACWiringMarkAndText(page, controlPoly, U1U2Str, ControlWiringLayerName)
                _u1u2ExistFlag = True

                ''次の制御線
                controlPoly = page.Shapes.AddPolyline()
                InitializeShape(controlPoly, ControlWiringLayerName)
                controlPoly.Vertexes.Add(startIuPoint)
                controlPoly.Vertexes.Add(secondStartPoint)
                controlPoly.Refresh()
            Next

            '''リモコン－室内機
            If sysOutShapeListDic.Any Then
                ''リモコン－室内機　制御線は最初の一番前面にしか配置しない
                Dim firstSysPos = sysOutShapeListDic.Keys.First
                ' Only the first unit of the first system is linked; Exit For ends the loop after
                ' one pass, so unitLastIndex only bounds that pass.
                Dim unitLastIndex As Integer = sysOutShapeListDic(firstSysPos).Count - 1
                For unitIndex As Integer = 0 To unitLastIndex
                    Dim fromNode = New CadUnitLinkTree.CadNode(sys.LargePACUnits(firstSysPos).Units.ItemAt(unitIndex))
                    Dim uDic As New Dictionary(Of CadUnitLinkTree.CadNode, SdoShape)
                    uDic.Add(fromNode, sysOutShapeListDic(firstSysPos)(unitIndex))
                    ' The node is registered in _cadUnitLinkTree.NodeDic before AddController
                    ' receives it.
                    _cadUnitLinkTree.NodeDic.Add(sys.LargePACUnits(firstSysPos).Units.ItemAt(unitIndex), fromNode)
                    AddController(uDic, sys, fromNode, Nothing)
                    Exit For
                Next
            End If
        End If

        ' The caption goes 100 right of the last unit's start X, at the outdoor row's mid-height.
        Dim U1U2ShapeElement As SdoShape
        ''---○文字配置
        ''室外機の説明
        U1U2ShapeElement = CreateOutDootUnitsText(page, New SdoPoint(lastW + 100, 2770 - ConstructionParam.OutDoorUnitStartHeight + _outDoorUnitSize.Height / 2), UnitLayerName)

        ''名称文字
        CreateTitle(page, New SdoPoint(U1U2ShapeElement.Pin.X, U1U2ShapeElement.Pin.Y + U1U2ShapeElement.Height))

        ' The comment point sits below the caption by the caption's height plus 23, mirroring the
        ' title placed above it.
        _commentPoint = New SdoPoint(U1U2ShapeElement.Pin.X, U1U2ShapeElement.Pin.Y - U1U2ShapeElement.Height - 23)
    End Sub

#End Region

End Class
