' Copies the items of one tubing system from its source page onto a new drawing page, limited to
' one floor when a floor is given, and registers the shapes it creates in _sysShapeDic under their
' model item or a fresh registration key. SetTubingSystem first gathers the indoor units that need
' DX kit or FlexAir detail drawings. It then picks the item kinds to draw from the active view and
' adds them in a fixed order: outdoor units, indoor units, ventilators, interfaces, risers,
' branches, headers, flow selectors, valves, tubes, wiring, kits and comments. Connector and group
' lines look up shapes added earlier in the same call, so that order matters. Outdoor unit detail
' drawings and the DX kit and FlexAir detail drawings are placed last, using the page extent and
' the lists gathered at the start.
Option Strict Off
Option Explicit On

Imports VALVIRIO.Base.Model
Imports VALVIRIO.ADVANCEOptions.Model
Imports VALVIRIO.Base
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports MELRERO.Common.CommonFileControl
Imports Belnedex.Win.Drawing
Imports Belnedex.CadDrawing.StCad
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Linq
Imports System.Collections.Generic

Partial Public Class CadDataExportDrawingPage

    ''' <summary>
    ''' 単一系統の指定があった場合の物品配置処理
    ''' </summary>
    Private Sub SetTubingSystem(ByVal ts As TubingSystem, ByVal floor As Floor, ByRef newPage As Belnedex.DrawingObjects.SdoPage)

        ' A floor key of -1 means no floor filter, so every later check of the form "floorKey < 0
        ' OrElse item.FloorKey = floorKey" accepts items on any floor. The DirectCast requires a
        ' given floor to derive from SpgDocumentCountKeyObjectItemBase(Of Floors, Floor).
        Dim floorKey As Integer = If(floor Is Nothing, -1, DirectCast(floor, SpgDocumentCountKeyObjectItemBase(Of Floors, Floor)).Key)
        ' Set only when a multi-unit outdoor group is drawn in the outdoor unit pass; it triggers
        ' the extra outdoor unit detail drawings near the end of the method.
        Dim flag_op As Boolean = False

        '冷媒分岐集合管と弁があっても多岐管単体のDXキットがあるか確認する
        Dim FNoITem As IndoorUnit

        ' The list is cleared on every call, even when DX output is off, so the DX detail step at
        ' the end never sees units left over from a previously exported system.
        _dxManyValveList.Clear()
        If _outputDx Then
            ' Only indoor units that have a shape and lie on the selected floor are tested; those
            ' for which IsValveSizeMoveDxKitIU returns True are kept for the DX detail drawing.
            For Each FNoITem In ts.IndoorUnits
                If FNoITem.Shape IsNot Nothing AndAlso (floorKey < 0 OrElse FNoITem.FloorKey = floorKey) Then
                    '冷媒分岐集合管と弁があっても多岐管単体のDXキットがあるか確認する
                    If IsValveSizeMoveDxKitIU(FNoITem) Then
                        _dxManyValveList.Add(FNoITem)
                    End If
                End If
            Next
            _subShapeDic.Clear()
        End If

        ' Same gathering as for DX kits, this time for FlexAir units through
        ' IsUnitSizeMoveFlexAirIU; the list is cleared whether or not FlexAir output is on.
        _faManyUnitList.Clear()
        If _outputFlexAir Then
            For Each FNoITem In ts.IndoorUnits
                If FNoITem.Shape IsNot Nothing AndAlso (floorKey < 0 OrElse FNoITem.FloorKey = floorKey) Then
                    '多岐管単体でflexAirがあるか確認する
                    If IsUnitSizeMoveFlexAirIU(FNoITem) Then
                        _faManyUnitList.Add(FNoITem)
                    End If
                End If
            Next
            _subShapeDic.Clear()
        End If

        _drawDetailData.Clear()

        ' Each flag is True only when its output option is on and at least one unit was gathered
        ' above; the draw target uses them to decide whether the detail drawings are included.
        Dim isDxUnitExist As Boolean = _outputDx AndAlso (_dxManyValveList.Count >= 1)
        Dim isFaUnitExist As Boolean = _outputFlexAir AndAlso (_faManyUnitList.Count >= 1)

        ' Select Case True runs the first case whose flag is True, so piping wins over control
        ' wiring and control wiring over power wiring when several view flags are set; with none
        ' set, the piping targets are used.
        Select Case True
            Case ViewPiping
                _drawTargetData.SetPiping(isDxUnitExist, isFaUnitExist)
            Case ViewControlWiring
                _drawTargetData.SetControlWire(isDxUnitExist, isFaUnitExist)
            Case ViewPowerWiring
                _drawTargetData.SetPowerWire(isDxUnitExist, isFaUnitExist)
            Case Else
                _drawTargetData.SetPiping(isDxUnitExist, isFaUnitExist)
        End Select

        '室外機
        Dim outUnits As OutdoorUnits
        Dim outUnit As OutdoorUnit

        If _drawTargetData.DrawOutdoorUnit Then
            ' Every LargePACSysPos value is visited. For a large PAC system, positions with no
            ' entry, a Nothing unit list or an empty list are skipped; for other systems only the
            ' none position is used, and it takes the system's own OutdoorUnits.
            For Each sysPosKey As GlobalModule.LargePACSysPos In [Enum].GetValues(GetType(GlobalModule.LargePACSysPos))
                If ts.isLargePAC Then
                    If Not ts.LargePACUnits.ContainsKey(sysPosKey) Then
                        Continue For
                    ElseIf ts.LargePACUnits(sysPosKey)?.Units Is Nothing Then
                        Continue For
                    ElseIf Not ts.LargePACUnits(sysPosKey).Units.Any Then
                        Continue For
                    End If
                    outUnits = ts.LargePACUnits(sysPosKey).Units
                Else
                    If sysPosKey <> GlobalModule.LargePACSysPos.none Then
                        Continue For
                    Else
                        outUnits = ts.OutdoorUnits
                    End If
                End If

                ' A single outdoor unit is drawn on its own by AddOutdoorUnit and, if it passes
                ' the shape and floor checks, registered and added to the contact check list; the
                ' GoTo then skips the group drawing below.
                If outUnits.Count = 1 Then
                    For Each outUnit In outUnits
                        If outUnit.Shape IsNot Nothing Then
                            If floorKey < 0 OrElse outUnit.FloorKey = floorKey Then
                                _sysShapeDic.Add(outUnit, AddOutdoorUnit(newPage, ts, outUnit))
                                _contactCheckShapeList.Add(_sysShapeDic(outUnit))
                            End If
                        End If
                    Next
                    GoTo NEXT_SYS_POS
                End If

                ' With several units, the whole group is drawn once by AddOutdoorUnits inside the
                ' rectangle of the first unit that has a shape and is on the selected floor. Only
                ' that unit becomes the dictionary key, and the GoTo leaves the loop so the others
                ' are not drawn separately. An empty list draws nothing and falls through to the
                ' label.
                For Each outUnit In outUnits
                    If outUnit.Shape IsNot Nothing Then
                        If floorKey < 0 OrElse outUnit.FloorKey = floorKey Then
                            _sysShapeDic.Add(outUnit, AddOutdoorUnits(newPage, ts, DirectCast(outUnit.Shape, Belnedex.DrawingObjects.SdoShape).RectRegion, _unitDxfManager, False, sysPosKey))
                            ' Records that a group drawing was made, which later adds the
                            ' per-position outdoor unit detail cells.
                            flag_op = True
                            _contactCheckShapeList.Add(_sysShapeDic(outUnit))
                            GoTo NEXT_SYS_POS
                        End If
                    End If
                Next

NEXT_SYS_POS:
                ' Only the first unit of the list is examined because of Exit For, and it is not
                ' checked for shape or floor. In control wiring view it gets a leak detector if it
                ' has one; in other views the accessory icon is drawn only when the draw target
                ' asks for it.
                For Each outUnit In outUnits
                    If _drawTargetData.DrawControlWire Then
                        '漏洩検知ができる場合
                        If outUnit.HasLeakDetector Then
                            AddOuLeakDetector(outUnit)
                        End If
                    ElseIf _drawTargetData.DrawAccessoryIcon Then
                        AddOuAccresoryIcon(newPage, outUnit)
                    End If
                    Exit For
                Next
            Next
        End If

        '室内機
        If _drawTargetData.DrawIndoorUnit Then
            Dim myFNoITem As IndoorUnit
            For Each myFNoITem In ts.IndoorUnits
                If myFNoITem.Shape IsNot Nothing Then

                    '指定階以外は無視する
                    If floorKey < 0 OrElse myFNoITem.FloorKey = floorKey Then
                        ' Indoor units are added with zero offsets. The Tag is set to the model
                        ' item so later steps can map the new shape back to its indoor unit; the
                        ' group line pass relies on these registrations.
                        _sysShapeDic.Add(myFNoITem, AddIndoorUnit(newPage, ts, myFNoITem, 0, 0))
                        _sysShapeDic(myFNoITem).Tag = myFNoITem
                        _contactCheckShapeList.Add(_sysShapeDic(myFNoITem))

                        '系統用リモコン
                        If _drawTargetData.DrawRemoteController Then
                            AddRemote(myFNoITem)
                        End If
                        'アクセサリアイコン
                        AddAccresoryIcon(newPage, myFNoITem)

                        '冷媒漏洩検知器(室内機)
                        AddOptLeakDetector(myFNoITem)
                    End If
                End If
            Next
        End If
        Dim myVentilatorItem As Ventilator
        Dim myERVKit As ERVKit
        If _drawTargetData.DrawVentilator Then
            ' Unlike most item kinds, ventilators and ERV kits are not filtered by floor and are
            ' not added to the contact check list.
            For Each myVentilatorItem In ts.Ventilators
                If myVentilatorItem.Shape IsNot Nothing Then
                    _sysShapeDic.Add(myVentilatorItem, AddVentilator(newPage, ts, myVentilatorItem))
                    '系統用リモコン
                    If _drawTargetData.DrawRemoteController Then
                        AddRemote(myVentilatorItem)
                    End If
                End If
            Next
            For Each myERVKit In ts.ERVKits
                If myERVKit.Shape IsNot Nothing Then
                    _sysShapeDic.Add(myERVKit, AddERVKit(newPage, ts, myERVKit))
                    '系統用リモコン
                    If _drawTargetData.DrawRemoteController Then
                        AddRemote(myERVKit)
                    End If
                End If
            Next
        End If
        Dim myLeakDetectorIFItem As LeakDetectorIF

        '室内機
        If _drawTargetData.DrawIndoorUnit Then
            ' Leak detector interfaces are drawn under the indoor unit flag, with the same floor
            ' filter and Tag as indoor units. AddLeakDetector receives the shape just registered,
            ' so registration must come first.
            For Each myLeakDetectorIFItem In ts.LeakDetectorIFs
                If myLeakDetectorIFItem.Shape IsNot Nothing Then
                    '指定階以外は無視する
                    If floorKey < 0 OrElse myLeakDetectorIFItem.FloorKey = floorKey Then
                        _sysShapeDic.Add(myLeakDetectorIFItem, AddLeakDetectorIF(newPage, ts, myLeakDetectorIFItem, 0, 0))
                        _sysShapeDic(myLeakDetectorIFItem).Tag = myLeakDetectorIFItem
                        _contactCheckShapeList.Add(_sysShapeDic(myLeakDetectorIFItem))

                        '系統用リモコン
                        If _drawTargetData.DrawRemoteController AndAlso myLeakDetectorIFItem.HasLeakDetector Then
                            AddLeakDetector(_sysShapeDic(myLeakDetectorIFItem))
                        End If
                        'アクセサリアイコン
                        AddLdIFAccresoryIcon(newPage, myLeakDetectorIFItem)
                    End If
                End If
            Next
        End If

        '立上り
        If _drawTargetData.DrawRiser Then
            ' Risers for which AddRiser returns Nothing are collected here and removed after the
            ' loop, so ts.Risers is not changed while it is being enumerated.
            Dim deleteList As New List(Of Riser)

            Dim myRiserItem As Riser
            For Each myRiserItem In ts.Risers
                If myRiserItem.Shape IsNot Nothing Then

                    '指定階以外は無視する
                    If floorKey < 0 OrElse myRiserItem.FloorKey = floorKey Then
                        Dim NewDoc As Belnedex.DrawingObjects.SdoShape = AddRiser(newPage, myRiserItem)
                        If NewDoc Is Nothing Then
                            deleteList.Add(myRiserItem)
                        Else
                            _sysShapeDic.Add(myRiserItem, NewDoc)
                        End If
                    End If
                End If
            Next

            ' This changes the source system, not only the new page: the riser's shape is removed
            ' from the source page and the riser from ts.Risers, so later calls on the same system
            ' no longer see it.
            For Each myRiserItem In deleteList
                If myRiserItem.Shape IsNot Nothing Then
                    ts.SdoPage.Shapes.Remove(myRiserItem.Shape, True)
                End If
                ts.Risers.Remove(myRiserItem)
            Next
        End If

        '分岐
        If _drawTargetData.DrawBranch Then
            Dim myBranchItem As Branch
            For Each myBranchItem In ts.Branches
                If myBranchItem.Shape IsNot Nothing Then
                    '指定階以外は無視する
                    If floorKey < 0 OrElse myBranchItem.FloorKey = floorKey Then
                        _sysShapeDic.Add(myBranchItem, AddBranch(newPage, myBranchItem))
                    End If
                End If
            Next
        End If

        '多岐管
        If _drawTargetData.DrawHeader Then
            Dim myHeaderJointItem As HeaderJoint
            For Each myHeaderJointItem In ts.HeaderJoints
                If myHeaderJointItem.Shape IsNot Nothing Then
                    '指定階以外は無視する
                    If floorKey < 0 OrElse myHeaderJointItem.FloorKey = floorKey Then
                        _sysShapeDic.Add(myHeaderJointItem, AddHeader(newPage, myHeaderJointItem))
                    End If
                End If
            Next
        End If

        'フローセレクター/多岐管単体
        If _drawTargetData.DrawFlowSelector Then
            Dim myFlowSeleltorItem As FlowSelector
            For Each myFlowSeleltorItem In ts.FlowSelectors
                If myFlowSeleltorItem.Shape IsNot Nothing Then

                    '指定階以外は無視する
                    If floorKey < 0 OrElse myFlowSeleltorItem.FloorKey = floorKey Then
                        'dxkitありのマスターが孫などのdxkitキットを持っているときは出力しない
                        If Not (_outputDx AndAlso myFlowSeleltorItem.Master IsNot Nothing AndAlso Not myFlowSeleltorItem.Master.IsMulti AndAlso (myFlowSeleltorItem.Master.SeriesKey = 3 OrElse myFlowSeleltorItem.Master.SeriesKey = 1 OrElse myFlowSeleltorItem.Master.SeriesKey = 5) AndAlso IsDownItemDxKit(myFlowSeleltorItem)) Then
                            ' Reached unless DX output is on and the master is a single unit of
                            ' series key 3, 1 or 5 whose downstream items carry a DX kit as
                            ' IsDownItemDxKit reports; the same rule hides these flow selectors'
                            ' comments further down.
                            _sysShapeDic.Add(myFlowSeleltorItem, AddFlowSelector(newPage, myFlowSeleltorItem))
                            AddAccresoryIcon(newPage, myFlowSeleltorItem)

                            '冷媒漏洩検知器(室内機)
                            AddOptLeakDetector(myFlowSeleltorItem)

                            ' Connector lines for control wiring need the indoor unit shapes
                            ' registered earlier in this call, so flow selectors must be handled
                            ' after indoor units.
                            If Me.ViewControlWiring AndAlso myFlowSeleltorItem.Master IsNot Nothing Then
                                If Not myFlowSeleltorItem.Master.IsMulti Then

                                    Dim ts_tubes As IEnumerable(Of Tube) = Nothing
                                    ' Selects the tubes whose inlet side holds this flow selector;
                                    ' Where is lazy, so Any and the loop below evaluate the
                                    ' predicate against ts.Tubes.
                                    ts_tubes = ts.Tubes.Where(Function(x) IsLinkTubeFlowSelector(myFlowSeleltorItem, x))

                                    ' With no such tube, Continue For moves on to the next flow
                                    ' selector; nothing further is done for this one.
                                    If ts_tubes.Any = False Then
                                        Continue For
                                    End If

                                    Dim indoorUnits As IndoorUnit = Nothing
                                    Dim ts_tube As Tube
                                    ' Finds the first indoor unit among the outlet items of the
                                    ' connected tubes, in tube order; the inner Exit For stops at
                                    ' the first match and the outer one stops once a unit was
                                    ' found.
                                    For Each ts_tube In ts_tubes
                                        Dim itm As Object
                                        For Each itm In ts_tube.OutItems
                                            If TypeOf itm Is IndoorUnit Then
                                                indoorUnits = CType(itm, IndoorUnit)
                                                Exit For
                                            End If
                                        Next
                                        If indoorUnits IsNot Nothing Then
                                            Exit For
                                        End If
                                    Next

                                    ' Series key 3 passes the indoor unit's source shape; other
                                    ' series draw only when that indoor unit was registered in
                                    ' this call, which leaves out units on other floors.
                                    If indoorUnits IsNot Nothing Then
                                        If myFlowSeleltorItem.Master.SeriesKey = 3 Then
                                            drawSingleFSSeries3ConnectLine(newPage, Me.BranchLayerName, myFlowSeleltorItem, indoorUnits.Shape)
                                        Else
                                            If _sysShapeDic.ContainsKey(indoorUnits) Then
                                                drawSingleFSSeries3NotConnectLine(newPage, myFlowSeleltorItem, indoorUnits)  'バグ22484対応
                                            End If
                                        End If
                                    End If

                                Else
                                    ' For a multi master, myDUnits gets one entry per outlet item
                                    ' of the flow selector, in the same order: the indoor unit
                                    ' when the item is a tube whose first outlet is an indoor unit
                                    ' on the selected floor, otherwise Nothing. For outlet items
                                    ' [tube to unit A on floor 2, tube to unit B on floor 3, tube
                                    ' with no outlets] and floorKey 2 the list is [A, Nothing,
                                    ' Nothing], keeping positions aligned for
                                    ' drawMltiFSConnectLine.
                                    Dim myDUnits As List(Of IndoorUnit) = New List(Of IndoorUnit)

                                    For i As Integer = 0 To myFlowSeleltorItem.OutItems.Count - 1
                                        Dim id As Object = myFlowSeleltorItem.OutItems.Item(i)
                                        If TypeOf id Is Tube Then
                                            Dim myTube As Tube = CType(id, Tube)
                                            If myTube.OutItems.Count > 0 Then
                                                If GetObjectType(myTube.OutItems.Item(0)) = ObjectTypeKeys.室内機 Then
                                                    Dim myFNoITem As IndoorUnit = CType(myTube.OutItems.Item(0), IndoorUnit)
                                                    If floorKey < 0 OrElse myFNoITem.FloorKey = floorKey Then
                                                        myDUnits.Add(myFNoITem)
                                                        ' Skips the Nothing placeholder added below, so each
                                                        ' outlet item contributes exactly one entry.
                                                        Continue For
                                                    End If
                                                End If
                                            End If
                                        End If
                                        myDUnits.Add(Nothing)
                                    Next

                                    drawMltiFSConnectLine(newPage, myFlowSeleltorItem, myDUnits)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If


        If _drawTargetData.DrawShutoffValve Then
            Dim myShutOffValve As ShutoffValve
            For Each myShutOffValve In ts.ShutoffValves
                If myShutOffValve.Shape IsNot Nothing Then
                    '指定階以外は無視する
                    If floorKey < 0 OrElse myShutOffValve.FloorKey = floorKey Then
                        _sysShapeDic.Add(myShutOffValve, AddShutoffValve(newPage, myShutOffValve))
                        AddAccresoryIcon(newPage, myShutOffValve)

                        '冷媒漏洩検知器(室内機)
                        AddOptLeakDetector(myShutOffValve)

                        ' Same lookup as for single-master flow selectors: the first indoor unit
                        ' at the outlet of a tube whose inlet holds this valve; without such a
                        ' tube the next valve is taken.
                        If Me.ViewControlWiring Then
                            Dim ts_tubes As IEnumerable(Of Tube) = Nothing
                            ts_tubes = ts.Tubes.Where(Function(x) IsLinkTubeShutoffValve(myShutOffValve, x))

                            If ts_tubes.Any = False Then
                                Continue For
                            End If

                            Dim indoorUnits As IndoorUnit = Nothing
                            Dim ts_tube As Tube
                            For Each ts_tube In ts_tubes
                                Dim itm As Object
                                For Each itm In ts_tube.OutItems
                                    If TypeOf itm Is IndoorUnit Then
                                        indoorUnits = CType(itm, IndoorUnit)
                                        Exit For
                                    End If
                                Next
                                If indoorUnits IsNot Nothing Then
                                    Exit For
                                End If
                            Next

                            If indoorUnits IsNot Nothing Then
                                ' The line is drawn to the indoor unit's source shape without
                                ' checking that the unit was registered on this page.
                                drawShutoffValveConnectLine(newPage, Me.BranchLayerName, myShutOffValve, indoorUnits.Shape)
                            End If
                        End If
                    End If
                End If
            Next
        End If

        '配管
        If _drawTargetData.DrawPipe Then
            Dim myTubeItem As Tube
            For Each myTubeItem In ts.Tubes
                If myTubeItem.Shape IsNot Nothing Then
                    '指定階以外は無視する
                    If floorKey < 0 OrElse myTubeItem.FloorKey = floorKey Then
                        ' Tubes are added with Nothing as the third argument and registered under
                        ' the tube itself.
                        _sysShapeDic.Add(myTubeItem, AddTube(newPage, myTubeItem, Nothing))
                    End If
                End If
            Next
        End If

        '制御線
        If _drawTargetData.DrawControlWire Then
            ' For large PAC U3U4 wires marked by waru_flg, the vertical distance between the new
            ' first vertex and the wire's Pin1 is stored here, so shapes touching that wire can
            ' follow it.
            Dim adjustWireDic As New Dictionary(Of ControlWire, Double)  '房の点をちょっとずらせばいいかな
            Dim adjustWireShapeList As New List(Of Belnedex.DrawingObjects.SdoPolylineShape)

            Dim myControlWire As ControlWire
            For Each myControlWire In ts.ControlWires
                If myControlWire.Shape IsNot Nothing Then

                    '指定階以外は無視する
                    If floorKey < 0 OrElse myControlWire.FloorKey = floorKey Then

                        ' Reset for each wire and read after AddControlWire to decide whether the
                        ' wire is stored as moved or kept for adjustment.
                        Dim waru_flg As Boolean = False

                        Dim NewDoc As Belnedex.DrawingObjects.SdoShape = AddControlWire(newPage, myControlWire, Nothing, waru_flg)

                        If ts.isLargePAC AndAlso myControlWire.Type = GlobalModule.ControlWireTypeKeys.U3U4 Then
                            If waru_flg Then
                                ' Example: a new first vertex at Y = 105 for a wire whose Pin1.Y
                                ' is 100 stores an offset of 5. NewDoc must not be Nothing here.
                                adjustWireDic.Add(myControlWire, NewDoc.Vertexes.Item(0).Y - myControlWire.Pin1.Y)
                            Else
                                ' Unmarked U3U4 wires are kept so their ends can be moved onto the
                                ' marked wires after all wires exist.
                                adjustWireShapeList.Add(NewDoc)
                            End If
                        End If

                        _sysShapeDic.Add(myControlWire, NewDoc)

                        ' If the source wire has any start tip style, the copy gets the tip style
                        ' named 円 sized 0.015 by 0.015, whatever the source style was; the end tip
                        ' below follows the same rule.
                        If CType(myControlWire.Shape, Belnedex.DrawingObjects.SdoShape).LineStartTipPointStyleInfo.LineTipPointStyle IsNot Nothing Then
                            NewDoc.LineStartTipPointStyleInfo = New Belnedex.DrawingObjects.SdoLineTipPointStyleInfo(Belnedex.DrawingObjects.SdoRoot.LineTipPointStyles.ItemOfText("円").Key, 0.015, 0.015)
                            NewDoc.Refresh()
                        End If

                        If CType(myControlWire.Shape, Belnedex.DrawingObjects.SdoShape).LineEndTipPointStyleInfo.LineTipPointStyle IsNot Nothing Then
                            NewDoc.LineEndTipPointStyleInfo = New Belnedex.DrawingObjects.SdoLineTipPointStyleInfo(Belnedex.DrawingObjects.SdoRoot.LineTipPointStyles.ItemOfText("円").Key, 0.015, 0.015)
                            NewDoc.Refresh()
                        End If

                    End If
                End If
            Next

            '房の点をちょっとずらす
            For Each npShape As Belnedex.DrawingObjects.SdoPolylineShape In adjustWireShapeList
                ' Each unmarked U3U4 wire has its first two vertices compared with the Pin1, then
                ' Pin2, of the marked wires; a vertex at such a pin is shifted by that wire's
                ' stored offset so the end stays joined to the moved wire. With Pin1 at (50, 100)
                ' and offset 5, a vertex at (50, 100) becomes (50, 105). The shape must hold at
                ' least two vertices.
                For i As Integer = 0 To 1

                    Dim vertexPoint As Belnedex.DrawingObjects.SdoPoint = npShape.Vertexes.Item(i)

                    ' When several marked wires share the point, the first key found wins.
                    Dim mCW As ControlWire = adjustWireDic.Keys.FirstOrDefault(Function(x) x.Pin1.Equals(vertexPoint))
                    If mCW Is Nothing Then
                        mCW = adjustWireDic.Keys.FirstOrDefault(Function(x) x.Pin2.Equals(vertexPoint))
                    End If
                    If mCW IsNot Nothing Then

                        Dim newPoint As New Belnedex.DrawingObjects.SdoPoint(CType(npShape.Vertexes.Item(i), Belnedex.DrawingObjects.SdoPoint))
                        newPoint.Offset(0, adjustWireDic(mCW))

                        npShape.Vertexes.Item(i) = newPoint
                        npShape.Refresh()

                    End If
                Next

            Next

            'U1,U2文字
            For Each TextData As TubingSystem.U1U2TextData In ts.U1U2TextDataList
                If TextData.Shape IsNot Nothing Then
                    '指定階以外は無視する
                    If floorKey < 0 OrElse TextData.FloorKey = floorKey Then
                        Dim layerName As String
                        layerName = Me.ControlWiringLayerName
                        Dim newShapes As Belnedex.DrawingObjects.SdoShapeList
                        ' AddShapeCopy can yield several shapes for one text; each copy is moved
                        ' to the control wiring layer, left unfilled and registered under its own
                        ' U1U2線 key.
                        newShapes = newPage.Shapes.AddShapeCopy(TextData.Shape, Nothing, Nothing, True)
                        For Each newShape As Belnedex.DrawingObjects.SdoShape In newShapes
                            Me.InitializeShape(newShape, layerName)
                            newShape.FillDraw = False

                            If ts.isLargePAC Then
                                Dim cmpTxtShape As Belnedex.DrawingObjects.SdoTextShape = CType(newShape, Belnedex.DrawingObjects.SdoTextShape)
                                If cmpTxtShape IsNot Nothing Then
                                    ' In a large PAC system, a text equal to the U3U4 label from
                                    ' CtrlLineName is moved by the offset of the first marked wire
                                    ' whose segment lies within the text's rectangle, so the label
                                    ' follows that wire.
                                    If cmpTxtShape.Text = CtrlLineName(GlobalModule.LineType.U3U4_Uh, GlobalModule.AgeNumber.TypeNew) Then
                                        For Each npShape As KeyValuePair(Of ControlWire, Double) In adjustWireDic
                                            If SdoTools.LineInRect(newShape.RectRegion, npShape.Key.Pin1, npShape.Key.Pin2) Then
                                                Dim newPoint As New Belnedex.DrawingObjects.SdoPoint(newShape.Pin)
                                                newPoint.Offset(0, npShape.Value)
                                                newShape.Pin = newPoint
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                            End If

                            newShape.Refresh()

                            Dim key As New CadDataExportDrawingPage.GeneralRegistTypeData(CadDataExportDrawingPage.GeneralRegistTypeData.Types.U1U2線)
                            _sysShapeDic.Add(key, newShape)
                        Next
                    End If
                End If
            Next

            '装飾線
            For Each deco As TubingSystem.DecorationLineData In ts.DecorationLineDataList
                If deco.Shape IsNot Nothing Then
                    '指定階以外は無視する
                    If floorKey < 0 OrElse deco.FloorKey = floorKey Then
                        Dim layerName As String = Me.ControlWiringLayerName
                        ' Decoration lines are rebuilt as two-point polylines from Pin1 and Pin2
                        ' on the control wiring layer instead of being copied.
                        Dim newPolyline As SdoPolylineShape = newPage.Shapes.AddPolyline(newPage.Layers.ItemOfText(layerName).Key)
                        InitializeShape(newPolyline, layerName)
                        newPolyline.Vertexes.Add(deco.Pin1)
                        newPolyline.Vertexes.Add(deco.Pin2)

                        If ts.isLargePAC Then
                            For Each npShape As KeyValuePair(Of ControlWire, Double) In adjustWireDic
                                ' In a large PAC system, a decoration line touching a marked wire
                                ' is moved as a whole by that wire's offset; only the first
                                ' touching wire counts.
                                If SdoTools.LineContactLine(newPolyline.Vertexes.Item(0), newPolyline.Vertexes.Item(1), npShape.Key.Pin1, npShape.Key.Pin2) Then
                                    newPolyline.Vertexes.Offset(0, npShape.Value)
                                    Exit For
                                End If
                            Next
                        End If

                        newPolyline.Refresh()

                        Dim key As New CadDataExportDrawingPage.GeneralRegistTypeData(CadDataExportDrawingPage.GeneralRegistTypeData.Types.装飾線)
                        _sysShapeDic.Add(key, newPolyline)
                    End If
                End If
            Next


            'グループ線------------------------------------
            If _drawTargetData.DrawGroupLine Then
                '色を決める
                Dim colorName As String = Me.AbLineLayerName

                Dim coupleList As New List(Of Belnedex.DrawingObjects.SdoShape)
                Dim ventilatorList As New List(Of Belnedex.DrawingObjects.SdoShape)

                Dim outShape As Belnedex.DrawingObjects.SdoShape = Nothing
                ' Scans the source page shapes on layer key 10 that carry a Tag. Indoor units are
                ' mapped to their new shapes through _sysShapeDic, which expects the indoor unit
                ' pass above to have registered them; ventilator and ERV kit shapes are collected
                ' as the source shapes themselves.
                For Each shape As Belnedex.DrawingObjects.SdoShape In ts.SdoPage.Shapes.Where(Function(item) item.LayerKey = 10)

                    '一旦今のシステムでなっていたら
                    If shape.Tag IsNot Nothing Then
                        '室内機がつながっていたら
                        If TypeOf shape.Tag Is IndoorUnit Then
                            Dim idu As IndoorUnit = CType(shape.Tag, IndoorUnit)
                            coupleList.Add(_sysShapeDic(idu))
                        End If

                        '室内機以外だった時
                        If TypeOf shape.Tag Is Ventilator Then
                            ventilatorList.Add(shape)
                        End If

                        'JEEベントだったら
                        If TypeOf shape.Tag Is ERVKit Then
                            ventilatorList.Add(shape)
                        End If

                        '室外機だったら
                        If outShape Is Nothing AndAlso TypeOf shape.Tag Is OutdoorUnit Then
                            outShape = shape
                        End If
                    End If

                Next

                Dim LineList As New List(Of List(Of Point))
                Dim mShapes As New List(Of Belnedex.DrawingObjects.SdoShape)

                'グループ線の折れ目配列情報を取得する
                If coupleList.Any Then
                    ' Group lines connect indoor units when any are present; only when none are
                    ' found are ventilators and ERV kits grouped. Both helpers fill LineList with
                    ' the bend points of each line and mShapes with shapes matched to lines by
                    ' index.
                    drawGroupSettingsIndoors(newPage, ts, coupleList, colorName, LineList, mShapes)
                Else
                    drawGroupSettingsVentilators(newPage, ts, ventilatorList, colorName, LineList, mShapes)
                End If

                Dim lineCount As Integer = 0

                ' Each point list becomes one two-point polyline per consecutive pair, so a list
                ' of 4 points gives 3 segments. A list must hold at least one point because
                ' line(0) is read first.
                For Each line As List(Of Point) In LineList
                    Dim preP As Point = line(0)
                    Dim fIShape As SdoShape = Nothing

                    ' Every segment of a list is tagged with the mShapes entry at the same index
                    ' as that list, or Nothing when mShapes is shorter than LineList.
                    If lineCount < mShapes.Count Then
                        fIShape = mShapes(lineCount)
                    End If

                    For i As Integer = 1 To line.LongCount - 1

                        Dim myP As Point = line(i)
                        ' Created with layer key -1 and then given the layer named by colorName
                        ' through InitializeShape.
                        Dim myLine As SdoPolylineShape = newPage.Shapes.AddPolyline(-1)
                        InitializeShape(myLine, colorName)
                        myLine.Vertexes.Add(preP.X, preP.Y)
                        myLine.Vertexes.Add(myP.X, myP.Y)
                        myLine.ZOrder(0)
                        myLine.Refresh()

                        Dim key As New GeneralRegistTypeData(GeneralRegistTypeData.Types.グループライン)

                        myLine.Tag = fIShape
                        _sysShapeDic.Add(key, myLine)

                        preP = myP
                    Next

                    lineCount += 1
                Next
            End If


        End If


        ' Power wiring items take their layer from GetPowerSupplyObjectUseLayerName with each
        ' item's DrawColorType, not from one fixed layer.
        If _drawTargetData.DrawPowerWire Then
            '装飾線
            For Each deco As TubingSystem.PowerDecorationLineData In ts.PowerDecorationLineDataList
                If deco.Shape IsNot Nothing Then
                    '指定階以外は無視する
                    If floorKey < 0 OrElse deco.FloorKey = floorKey Then
                        Dim layerName As String = GetPowerSupplyObjectUseLayerName(deco.DrawColorType)
                        Dim newPolyline As SdoPolylineShape = newPage.Shapes.AddPolyline(newPage.Layers.ItemOfText(layerName).Key)
                        InitializeShape(newPolyline, layerName)
                        newPolyline.Vertexes.Add(deco.Pin1)
                        newPolyline.Vertexes.Add(deco.Pin2)

                        newPolyline.Refresh()

                        Dim key As New CadDataExportDrawingPage.GeneralRegistTypeData(CadDataExportDrawingPage.GeneralRegistTypeData.Types.装飾線)
                        _sysShapeDic.Add(key, newPolyline)
                    End If
                End If
            Next

            '能力文字
            For Each TextData As TubingSystem.PowerSupplyTextData In ts.PowerSupplyTextDataList
                If TextData.Shape IsNot Nothing Then
                    '指定階以外は無視する
                    If floorKey < 0 OrElse TextData.FloorKey = floorKey Then
                        Dim layerName As String = GetPowerSupplyObjectUseLayerName(TextData.DrawColorType)
                        Dim newShapes As Belnedex.DrawingObjects.SdoShapeList
                        newShapes = newPage.Shapes.AddShapeCopy(TextData.Shape, Nothing, Nothing, True)
                        For Each newShape As Belnedex.DrawingObjects.SdoShape In newShapes
                            Me.InitializeShape(newShape, layerName)
                            newShape.FillDraw = False

                            newShape.Refresh()

                            Dim key As New CadDataExportDrawingPage.GeneralRegistTypeData(CadDataExportDrawingPage.GeneralRegistTypeData.Types.能力)
                            _sysShapeDic.Add(key, newShape)
                        Next
                    End If
                End If
            Next

            '漏電ブレーカー
            For Each cb As TubingSystem.CircuitBreakerData In ts.CircuitBreakerDataList
                If cb.Shape IsNot Nothing Then
                    '指定階以外は無視する
                    If floorKey < 0 OrElse cb.FloorKey = floorKey Then
                        Dim layerName As String = GetPowerSupplyObjectUseLayerName(cb.DrawColorType)
                        ' The breaker is rebuilt as a rectangle from its stored bounds and angle,
                        ' with its print width items cleared.
                        Dim rect As SdoRectangleShape = newPage.Shapes.AddRectangle(cb.Left, cb.Top, cb.Right, cb.Bottoom, newPage.Layers.ItemOfText(layerName).Key)
                        rect.Angle = cb.Angle
                        rect.LinePrintWidth.Items.Clear()
                        rect.Refresh()

                        Dim key As New CadDataExportDrawingPage.GeneralRegistTypeData(CadDataExportDrawingPage.GeneralRegistTypeData.Types.漏電ブレーカー)
                        _sysShapeDic.Add(key, rect)
                    End If
                End If
            Next

            'プルボックス
            For Each pull As TubingSystem.PullBoxData In ts.PullBoxDataList
                If pull.Shape IsNot Nothing Then
                    '指定階以外は無視する
                    If floorKey < 0 OrElse pull.FloorKey = floorKey Then
                        Dim layerName As String = GetPowerSupplyObjectUseLayerName(pull.DrawColorType)
                        Dim pullShape As Belnedex.DrawingObjects.SdoShape = AddPulBox(newPage, pull.Pin, layerName)
                        ' Pull boxes are the only power wiring items added to the contact check
                        ' list.
                        _contactCheckShapeList.Add(pullShape)
                        Dim key As New CadDataExportDrawingPage.GeneralRegistTypeData(CadDataExportDrawingPage.GeneralRegistTypeData.Types.プルボックス)
                        _sysShapeDic.Add(key, pullShape)
                    End If
                End If
            Next

            '電源線
            For Each PowerLine As PowerWire In ts.PowerWires
                If PowerLine.Shape IsNot Nothing Then
                    '指定階以外は無視する
                    If floorKey < 0 OrElse PowerLine.FloorKey = floorKey Then
                        Dim layerName As String = GetPowerSupplyObjectUseLayerName(PowerLine.DrawColorType)
                        _sysShapeDic.Add(PowerLine, AddPowerWire(newPage, PowerLine, layerName, Nothing))
                    End If
                End If
            Next
        End If

        'PMVKit
        If _drawTargetData.DrawPMVKit Then
            For Each pmv As PmvKit In ts.PMVKits
                If pmv.Shape IsNot Nothing Then
                    '指定階以外は無視する
                    If floorKey < 0 OrElse pmv.FloorKey = floorKey Then
                        _sysShapeDic.Add(pmv, AddPmvKit(newPage, pmv))
                    End If
                End If
            Next

            'ボールバルブ
            For Each wq As BallValve In ts.BallValves
                If wq.Shape IsNot Nothing Then
                    '指定階以外は無視する
                    If floorKey < 0 OrElse wq.FloorKey = floorKey Then
                        '分岐管に属しているときだけ出力する
                        If wq.OwnerTube IsNot Nothing Then
                            _sysShapeDic.Add(wq, AddBallBalve(newPage, wq))
                        End If
                    End If
                End If
            Next

            '冷媒液止め弁
            For Each wq As EndCap In ts.EndCaps
                If wq.Shape IsNot Nothing Then
                    '指定階以外は無視する
                    If floorKey < 0 OrElse wq.FloorKey = floorKey Then
                        _sysShapeDic.Add(wq, AddEndCap(newPage, wq))
                    End If
                End If
            Next
        End If

        'コメント
        If _drawTargetData.DrawComment Then
            '装飾線だけの場合、ない
            Dim Comment As Comment
            For Each Comment In ts.Comments
                ' A comment needs both an owner and a shape. Its floor is taken from the shape's
                ' layer key by integer division by 1000 rather than from a FloorKey: layer key
                ' 2015 gives floor 2.
                If Comment.OwnerObject IsNot Nothing AndAlso Comment.Shape IsNot Nothing Then
                    '指定階以外は無視する
                    If (floorKey < 0 OrElse CType(Comment.Shape, Belnedex.DrawingObjects.SdoShape).LayerKey \ 1000 = floorKey) Then
                        'dxkitありのマスターが孫などのdxkitキットを持っているときは出力しない
                        If _outputDx AndAlso TypeOf (Comment.OwnerObject) Is FlowSelector Then
                            Dim FS As FlowSelector = CType(Comment.OwnerObject, FlowSelector)
                            If FS.Master IsNot Nothing AndAlso Not FS.Master.IsMulti AndAlso (FS.Master.SeriesKey = 3 OrElse FS.Master.SeriesKey = 1 OrElse FS.Master.SeriesKey = 5) AndAlso IsDownItemDxKit(FS) Then
                                Continue For
                            End If
                        End If
                        ' Comments owned by a branch appear only when the document's
                        ' ShowBranchName property is on; IsDrawComment decides for all comments
                        ' that get this far.
                        If _systemItem.Document.Properties.ShowBranchName OrElse Not (TypeOf Comment.OwnerObject Is Branch) Then
                            If IsDrawComment(Comment) Then
                                _sysShapeDic.Add(Comment, AddText(newPage, Comment))
                            End If
                        End If
                    End If
                End If
            Next

        End If

        If flag_op Then

            ' Refreshed first so GetAllRangeRect measures the page with every shape added above.
            newPage.Shapes.RefreshAll()

            Dim ShapesRange As SdoRectRegion = newPage.Shapes.GetAllRangeRect

            Dim oneSize As Double = 400
            ' The detail area starts 200 left of the page range's X1 and 100 beyond its Y2, in 400
            ' by 400 cells placed side by side with a gap of 10. With X1 = 0 and Y2 = 1000, the
            ' first cell spans (-200, 1100)-(200, 1500) and the second starts at X = 210.
            Dim OneRegion As New SdoRectRegion(ShapesRange.X1 - 200, ShapesRange.Y2 + 100, ShapesRange.X1 - 200 + oneSize, ShapesRange.Y2 + 100 + oneSize)

            ' Same position filter as the outdoor unit pass; each usable position gets one cell
            ' drawn by AddOutdoorUnits with True instead of False, and these shapes are not
            ' registered in _sysShapeDic.
            For Each sysPosKey As GlobalModule.LargePACSysPos In [Enum].GetValues(GetType(GlobalModule.LargePACSysPos))
                If ts.isLargePAC Then
                    If Not ts.LargePACUnits.ContainsKey(sysPosKey) Then
                        Continue For
                    ElseIf ts.LargePACUnits(sysPosKey)?.Units Is Nothing Then
                        Continue For
                    ElseIf Not ts.LargePACUnits(sysPosKey).Units.Any Then
                        Continue For
                    End If
                Else
                    If sysPosKey <> GlobalModule.LargePACSysPos.none Then
                        Continue For
                    End If
                End If

                AddOutdoorUnits(newPage, ts, OneRegion, _unitDxfManager, True, sysPosKey)
                OneRegion.Offset(oneSize + 10, 0)
            Next

        End If

        ' Uses the units gathered at the start of this call, filtered by the same floor key.
        If _drawTargetData.DrawDxKitDetail Then
            '弁複数は３つスペースを開ける。５個以上の場合は縦に並べる
            DrawDxKitValve(newPage, ts, _dxManyValveList, floorKey)
        End If

        If _drawTargetData.DrawFlexAirDetail Then
            '５個以上の場合は縦に並べる
            DrawFlexAirStandUnit(newPage, ts, _faManyUnitList, floorKey)
        End If

    End Sub

    ''' <summary>tb の入口側に fs が接続されているか</summary>
    Private Function IsLinkTubeFlowSelector(fs As FlowSelector, tb As Tube) As Boolean
        ' Used as the Where predicate for flow selector connector lines; True when fs is among the
        ' tube's inlet items.
        Return tb.InItems.Contains(fs)
    End Function

    ''' <summary>tb の入口側に sv が接続されているか</summary>
    Private Function IsLinkTubeShutoffValve(sv As ShutoffValve, tb As Tube) As Boolean
        ' Used as the Where predicate for shutoff valve connector lines; True when sv is among the
        ' tube's inlet items.
        Return tb.InItems.Contains(sv)
    End Function

End Class
