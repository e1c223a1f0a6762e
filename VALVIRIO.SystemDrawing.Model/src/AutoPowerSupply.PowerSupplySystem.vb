' Rebuilds the power-supply wiring drawing for one floor on the drawing page held by _ts, choosing
' between two paths by the floor's manual power-wiring flag. With the flag off, it removes the
' floor's stored power wires, circuit breakers, decoration lines, texts and pull boxes (unless
' DrawReport is set). It then regenerates wiring through CreatePowerWire_PAC for large PAC
' systems, or through routing lists fed to createPowerSupplyLines, drawingPowerWiring and
' drawPullBoxGroup for VRF, FlexAir and LC systems, followed by drawOutdoorSupply. With the flag
' on, it redraws the stored items as they are, shifted right by a fixed X offset. In the
' VRF/FlexAir/LC branch and in the manual path, it then scans the floor's unit layer, copies riser
' units onto the main layer, draws FS units and shutoff valves, and places model-number labels on
' the decoration layer.
Option Strict Off
Option Explicit On

Imports ST.Common
Imports Belnedex.Win.Drawing
Imports System.Drawing.Drawing2D
Imports C1.Win.C1FlexGrid

Partial Public Class AutoPowerSupply
    Inherits AutoWiring

    ''' <summary>
    ''' isDrawOption controls whether bent isolator wiring is built in the manual path and is
    ''' forwarded to the generators in the automatic path. A negative floorkey is replaced by the
    ''' active floor only just before the unit scan, so the routing and filtering steps before that
    ''' point still see the original value.
    ''' </summary>
    Private Sub drawPowerSupplySystem(ByVal isDrawOption As Boolean, ByVal floorkey As Integer, Optional ByVal isReport As Boolean = False)

        Dim targetFloorkey As Integer = floorkey
        ' Snapshot of mainLayer, used as the layer for generated wiring, pull-box groups, pull
        ' boxes and the outdoor supply drawing.
        Dim ReservedLayerKey As Integer = mainLayer

        ' Emptied on every call so that keys recorded during an earlier drawing pass do not carry
        ' over into this one.
        drawnFlowSelectorKeys.Clear()

        'フロア別電源配線のチェックボックス
        If (_ts.SeparateFloorManualPowerWiringFlag(targetFloorkey) = False) Then
            ' When DrawReport is True, the floor's stored items are left untouched; otherwise
            ' every item of the five kinds below that belongs to this floor is discarded before
            ' wiring is regenerated.
            If DrawReport = False Then

                '電源配線を削除
                Dim powerWireList As List(Of PowerWire) = New List(Of PowerWire)
                For Each elem As PowerWire In _ts.PowerWires
                    If elem.FloorKey = targetFloorkey Then
                        powerWireList.Add(elem)
                    End If
                Next

                For Each elem As PowerWire In powerWireList
                    ' Each wire's links are cleared, its shape is taken off the page if the page
                    ' still holds it, and its shape reference is set to Nothing before the wire
                    ' leaves the model, so no page shape stays tied to deleted data.
                    elem.InItems.Clear()
                    elem.OutItems.Clear()
                    If _ts.SdoPage.Shapes.Contains(elem.Shape) Then
                        _ts.SdoPage.Shapes.Remove(elem.Shape, True)
                    End If
                    elem.Shape = Nothing
                    _ts.PowerWires.Remove(elem)
                Next

                'ブレーカーデータ削除
                Dim breakerDataList As List(Of TubingSystem.CircuitBreakerData) = New List(Of TubingSystem.CircuitBreakerData)
                For Each elem As TubingSystem.CircuitBreakerData In _ts.CircuitBreakerDataList
                    If elem.FloorKey = targetFloorkey Then
                        breakerDataList.Add(elem)
                    End If
                Next

                For Each elem As TubingSystem.CircuitBreakerData In breakerDataList
                    If _ts.SdoPage.Shapes.Contains(elem.Shape) Then
                        _ts.SdoPage.Shapes.Remove(elem.Shape, True)
                    End If
                    elem.Shape = Nothing
                    _ts.CircuitBreakerDataList.Remove(elem)
                Next

                '電源飾り罫線データ削除
                Dim decorationLineList As List(Of TubingSystem.PowerDecorationLineData) = New List(Of TubingSystem.PowerDecorationLineData)
                For Each elem As TubingSystem.PowerDecorationLineData In _ts.PowerDecorationLineDataList
                    If elem.FloorKey = targetFloorkey Then
                        decorationLineList.Add(elem)
                    End If
                Next

                For Each elem As TubingSystem.PowerDecorationLineData In decorationLineList
                    If _ts.SdoPage.Shapes.Contains(elem.Shape) Then
                        _ts.SdoPage.Shapes.Remove(elem.Shape, True)
                    End If
                    elem.Shape = Nothing
                    _ts.PowerDecorationLineDataList.Remove(elem)
                Next

                '電源テキストデータ削除
                Dim textDataList As List(Of TubingSystem.PowerSupplyTextData) = New List(Of TubingSystem.PowerSupplyTextData)
                For Each elem As TubingSystem.PowerSupplyTextData In _ts.PowerSupplyTextDataList
                    If elem.FloorKey = targetFloorkey Then
                        textDataList.Add(elem)
                    End If
                Next

                For Each elem As TubingSystem.PowerSupplyTextData In textDataList
                    If _ts.SdoPage.Shapes.Contains(elem.Shape) Then
                        _ts.SdoPage.Shapes.Remove(elem.Shape, True)
                    End If
                    elem.Shape = Nothing
                    _ts.PowerSupplyTextDataList.Remove(elem)
                Next

                'プルボックスデータ削除
                Dim pullBoxList As List(Of TubingSystem.PullBoxData) = New List(Of TubingSystem.PullBoxData)
                For Each elem As TubingSystem.PullBoxData In _ts.PullBoxDataList
                    If elem.FloorKey = targetFloorkey Then
                        pullBoxList.Add(elem)
                    End If
                Next

                For Each elem As TubingSystem.PullBoxData In pullBoxList
                    If _ts.SdoPage.Shapes.Contains(elem.Shape) Then
                        _ts.SdoPage.Shapes.Remove(elem.Shape, True)
                    End If
                    elem.Shape = Nothing
                    _ts.PullBoxDataList.Remove(elem)
                Next
            End If

            ' Large PAC systems are handed entirely to CreatePowerWire_PAC, which also receives
            ' isReport; drawOutdoorSupply is not called for them.
            If _ts.isLargePAC = True Then

                Call CreatePowerWire_PAC(isDrawOption, targetFloorkey, isReport)
            Else

                'VRFまたはFlexAir　もしくはLCの場合
                If (_ts.IsVRF OrElse _ts.isFlexAir OrElse _ts.IsLC) Then
                    Dim coodiIndex As Integer

                    ' The loop below reads only entries 0 and 1, so pass 0 draws in
                    ' defaultLineColor and pass 1 draws in DarkSlateGray.
                    Dim flowSelectorColors() As Object =
                     New Object() {
                         defaultLineColor,                                      '全熱交換ユニット用
                         Color.DarkSlateGray, '換気扇用
                         Color.DarkSlateGray,
                       Color.DeepPink,
                       Color.OrangeRed
                     }

                    ' Each pass asks getRootingList for one route group, selected by index, and
                    ' draws it in that pass's color.
                    For index As Integer = 0 To 1
                        Dim flowColor As Object = flowSelectorColors(index)
                        Dim rootingList1 = getRootingList(targetFloorkey,
                                                      False,
                                                      True,
                         index, True)
                        ' A route list with fewer than two entries, or with no entry whose Tag is
                        ' an IndoorUnit, produces nothing for that pass.
                        If rootingList1.Count >= 2 Then
                            If (rootingList1.Any(Function(item) TypeOf item.Tag Is IndoorUnit) = True) Then
                                ' Passed in empty; createPowerSupplyLines fills it, and every
                                ' point it holds afterwards receives a pull-box group drawn in the
                                ' same color.
                                Dim powerSupplyVertex As New List(Of Point)   '配線頂点
                                ''電源系
                                Dim powerSupplyList As List(Of List(Of Point)) = createPowerSupplyLines(
                                                targetFloorkey,
                                                ReservedLayerKey,
                                                rootingList1,
                                                isDrawOption,
                                                flowColor,
                                                index,
                                                powerSupplyVertex)
                                ' Draws the computed polylines on the reserved layer for this
                                ' floor in the pass color.
                                drawingPowerWiring(ReservedLayerKey, powerSupplyList, flowColor, targetFloorkey,
                                                   Nothing, GlobalModule.InstDiagramViewOption.none, Nothing, False)

                                For Each vertex As Point In powerSupplyVertex
                                    drawPullBoxGroup(ReservedLayerKey,
                                                     vertex,
                                                     flowColor, targetFloorkey)
                                Next vertex
                            End If
                        End If
                    Next

                    Dim indoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                    Dim exclusionIndoorUnitList As New List(Of Belnedex.DrawingObjects.SdoShape)
                    Dim outdoorUnitShape As Belnedex.DrawingObjects.SdoShape = Nothing

                    ' The active floor replaces a negative key here, after routing has already
                    ' run, so that the layer conversion and riser lookup use a real floor.
                    If targetFloorkey < 0 Then
                        targetFloorkey = _ts.ActiveFloorKey
                    End If

                    Dim unitLayerKey As GlobalModule.ReservedLayerKeys = GlobalModule.ReservedLayerKeys.Unit

                    ' For a building with floors, the generic Unit layer key is converted to this
                    ' floor's layer; otherwise the shared Unit layer is scanned.
                    If _ts.FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso
                       _ts.Floors.Any() Then
                        unitLayerKey = _ts.ConvertToFloorLayerKey(unitLayerKey, targetFloorkey)

                        ' Riser units that appear on this floor are copied onto the page. Each
                        ' copy is placed on the main layer, move-locked and refreshed, so it
                        ' appears on this floor's diagram but cannot be dragged.
                        Dim riserList = _ts.Risers.Where(Function(item) item.IsRisersUnitInFloor(targetFloorkey))

                        If riserList.Any() Then

                            For Each riserItem In riserList
                                Dim copiedShapeList =
                                _ts.SdoPage.Shapes.AddShapeCopy(riserItem.Shape, Nothing, Nothing, True)

                                For Each copiedShape In copiedShapeList
                                    '室内ユニットの移動禁止
                                    copiedShape.LayerKey = mainLayer
                                    copiedShape.MoveLocked = True
                                    copiedShape.Refresh()
                                Next

                            Next
                        End If
                    End If

                    ' Shapes on the unit layer are sorted by the type of their Tag; shapes without
                    ' a Tag are ignored, and only the first OutdoorUnit shape found is kept.
                    For Each shapeItem In _ts.SdoPage.Shapes.Where(Function(item) item.LayerKey = unitLayerKey OrElse item.LayerKey = unitLayerKey)

                        If shapeItem.Tag Is Nothing = False Then
                            If TypeOf (shapeItem.Tag) Is IndoorUnit Then
                                indoorUnitList.Add(shapeItem)
                            End If
                            If TypeOf (shapeItem.Tag) Is Ventilator Then
                                exclusionIndoorUnitList.Add(shapeItem)
                            End If
                            If TypeOf (shapeItem.Tag) Is ERVKit Then
                                exclusionIndoorUnitList.Add(shapeItem)
                            End If
                            If outdoorUnitShape Is Nothing AndAlso TypeOf (shapeItem.Tag) Is OutdoorUnit Then
                                outdoorUnitShape = shapeItem
                            End If

                        End If

                    Next

                    ' Flow-selector units, shutoff valves and the leak-detector interfaces are
                    ' drawn after the unit scan; the manual path below calls only drawFSUnit and
                    ' drawShutoffValve.
                    drawFSUnit(targetFloorkey)
                    drawFSOptionLeakDetectorIF(targetFloorkey)
                    drawShutoffValve(targetFloorkey)
                    drawSVOptionLeakDetectorIF(targetFloorkey)                'リーク検知器インターフェース
                    drawLeakDetectorIF(targetFloorkey)
                    drawIUOptionLeakDetectorIF(targetFloorkey)                'リーク検知器インターフェース

                    For Each indoorUnitShape In indoorUnitList
                        ' Indoor model numbers honour isReport. Each label is moved to
                        ' decorationLayer and refreshed so the layer change takes effect on the
                        ' page.
                        Dim modelNoList = drawModelNo(indoorUnitShape, isReport)
                        For Each modelNo In modelNoList
                            '機種名の移動禁止
                            modelNo.LayerKey = decorationLayer
                            modelNo.Refresh()
                        Next
                    Next
                    '室外機型式表示 注意：配管系統のプロシージャでも実行されている
                    If outdoorUnitShape Is Nothing = False Then
                        ' The outdoor unit's model number is always drawn with False, whatever
                        ' isReport holds.
                        Dim modelNoList = drawModelNo(outdoorUnitShape, False)
                        For Each modelNo In modelNoList
                            '機種名の移動禁止
                            modelNo.LayerKey = decorationLayer
                            modelNo.Refresh()
                        Next
                    End If

                End If
                '室外機の描画
                drawOutdoorSupply(ReservedLayerKey, targetFloorkey, _ts, GlobalModule.LargePACSysPos.none)
            End If
            Exit Sub
        End If

        'フロア別電源配線のチェック ON
        'フロア別電源配線の場合
        Dim targetOUList As IEnumerable(Of OutdoorUnit)
        ' In the manual path, the first outdoor unit whose FloorKey matches supplies
        ' targetOUShape; it stays Nothing when the floor has none.
        targetOUList = _ts.OutdoorUnits.Where(Function(ou) ou.FloorKey = targetFloorkey)
        Dim targetOUShape As Belnedex.DrawingObjects.SdoShape = Nothing
        If targetOUList.Any Then
            targetOUShape = targetOUList.First.Shape
        End If

        ' -------------------------------------------------------------
        ' 追加処理　外気処理室のMFSに行く分岐用の配線
        ' -------------------------------------------------------------
        Dim powerDirectWriteOnList As New List(Of List(Of Point))   '直流になる配線座標
        Dim powerDirectWriteOffList As New List(Of List(Of Point))  '直流にならない配線座標
        ' Every stored coordinate in this path is shifted right by 200 on X while Y is unchanged.
        ' For example, a wire pin at (1000, 500) is drawn at (1200, 500), and the same shift
        ' applies to decoration lines, texts, breakers and pull boxes.
        Dim MoveMFSOffsetY As Integer = 200

        Dim powerWireList2 As New List(Of PowerWire)

        For Each elem As PowerWire In _ts.PowerWires
            ' A floor key of 0 matches items of every floor, so all stored wiring is redrawn.
            If targetFloorkey = 0 OrElse elem.FloorKey = targetFloorkey Then
                Dim onelinewiring As New List(Of Point)
                Dim isCheckWireDrawModeChk As Boolean = False     '配線を折り曲げる場合 

                ' The wire colour comes from its DrawColorType through the shared PowerBaseData
                ' lookup.
                Dim powerDrawColor As Color = TubingSystem.PowerBaseData.GetDrawColor(elem.DrawColorType)

                ' 配線部の作成
                If (isDrawOption = True) Then
                    Dim wiringWork = 0
                    ' With DrawReport set, GetIsolatorWireVertex receives -200 instead of 0 as its
                    ' first offset argument.
                    If DrawReport = True Then wiringWork = -MoveMFSOffsetY
                    Dim WiringVertex As List(Of Belnedex.DrawingObjects.SdoPoint) = elem.GetIsolatorWireVertex(True, wiringWork, 0)
                    ' Nothing means the wire has no bent isolator form, so the straight
                    ' Pin1-to-Pin2 fallback below is used.
                    If WiringVertex IsNot Nothing Then

                        '折り曲げる場合の配線
                        Dim onLineWiringVertex As Belnedex.DrawingObjects.SdoPoint = GetUnitVector(
                            WiringVertex(1),                  '内の点 
                            WiringVertex(0))                  '内からに向かう単位ベクトルの点座標
                        Dim onMoveValue As Integer = MoveMFSOffsetX
                        Dim directOnPoint As New Belnedex.DrawingObjects.SdoPoint(
                            WiringVertex(1).X + (onLineWiringVertex.X * onMoveValue),
                            WiringVertex(1).Y + (onLineWiringVertex.Y * onMoveValue))

                        ' ここからの座標は画面に表示していないdummy用
                        onelinewiring.Add(New Point(WiringVertex(1).X + MoveMFSOffsetY, WiringVertex(1).Y))
                        ' The first polyline runs from vertex 1 to directOnPoint, both shifted on
                        ' X.
                        onelinewiring.Add(New Point(directOnPoint.X + MoveMFSOffsetY, directOnPoint.Y))
                        powerDirectWriteOnList.Add(onelinewiring)

                        Dim offWiringVertex As New List(Of Point)
                        Dim listLineVartex As New List(Of Belnedex.DrawingObjects.SdoPoint)
                        listLineVartex.Add(WiringVertex(0))
                        listLineVartex.Add(directOnPoint)
                        ' The second polyline is the segment from vertex 0 to directOnPoint,
                        ' rotated about vertex 0 by ShortAngle using CalcRotationLineVertex.
                        Dim ShortAngle = 10
                        Dim offCalVertex As List(Of Belnedex.DrawingObjects.SdoPoint) = CalcRotationLineVertex(listLineVartex, listLineVartex(0), ShortAngle)
                        For Each Vertex As Belnedex.DrawingObjects.SdoPoint In offCalVertex
                            offWiringVertex.Add(New Point(Vertex.X + MoveMFSOffsetY, Vertex.Y))
                        Next
                        powerDirectWriteOnList.Add(offWiringVertex)

                        '折り曲げる場合のアイソレーターボックス
                        Dim isolatorVertex As New List(Of Point)
                        ' The isolator box outline is derived from the rotated segment, so the box
                        ' follows the bent line.
                        Dim isolator As List(Of Belnedex.DrawingObjects.SdoPoint) = CalcRotationIsolatorBoxVertex(offCalVertex)
                        For Each Vertex As Belnedex.DrawingObjects.SdoPoint In isolator
                            isolatorVertex.Add(New Point(Vertex.X + MoveMFSOffsetY, Vertex.Y))
                        Next
                        powerDirectWriteOnList.Add(isolatorVertex)
                        ' Setting this flag suppresses the straight fallback, leaving the three
                        ' polylines (straight part, rotated part and box) to be drawn together in
                        ' a single call.
                        isCheckWireDrawModeChk = True
                    End If
                End If

                'なにもチェックがついていない場合
                If (isCheckWireDrawModeChk = False) Then
                    ' ここからの座標は画面に表示していないdummy用
                    onelinewiring.Add(New Point(elem.Pin1.X + MoveMFSOffsetY, elem.Pin1.Y))
                    onelinewiring.Add(New Point(elem.Pin2.X + MoveMFSOffsetY, elem.Pin2.Y))
                    powerDirectWriteOnList.Add(onelinewiring)
                End If

                powerWireList2.Add(elem)
                ' Each wire is drawn in its own call and the list is cleared afterwards; without
                ' the Clear, every later call would redraw all earlier wires' polylines.
                ' SetOrderBack is passed through as the last argument.
                drawingWiring(mainLayer,
                                        powerDirectWriteOnList,
                                        powerDrawColor,
                                        Nothing,
                                        GlobalModule.InstDiagramViewOption.none,
                                        Nothing,
                                        elem.SetOrderBack)
                powerDirectWriteOnList.Clear()

            End If
        Next

        For Each elem As TubingSystem.PowerDecorationLineData In _ts.PowerDecorationLineDataList
            If targetFloorkey = 0 OrElse elem.FloorKey = targetFloorkey Then
                Dim onelinewiring As New List(Of Point)
                onelinewiring.Add(New Point(elem.Pin1.X + MoveMFSOffsetY, elem.Pin1.Y))
                onelinewiring.Add(New Point(elem.Pin2.X + MoveMFSOffsetY, elem.Pin2.Y))
                ' Decoration lines use the same draw-then-clear pattern, with the item's own
                ' colour and False as the last argument.
                powerDirectWriteOffList.Add(onelinewiring)
                drawingWiring(mainLayer,
                                      powerDirectWriteOffList,
                                      elem.GetDrawColor,
                                      Nothing,
                                      GlobalModule.InstDiagramViewOption.none,
                                      Nothing,
                                      False)
                powerDirectWriteOffList.Clear()
            End If
        Next

        For Each elem As TubingSystem.PowerSupplyTextData In _ts.PowerSupplyTextDataList
            If targetFloorkey = 0 OrElse elem.FloorKey = targetFloorkey Then
                Dim dispString As String = elem.Text
                Dim moveplus As Double = elem.Pin.Y
                ' Only texts of the 特殊 colour type can gain an MCA/MOCP line. This requires a
                ' system master outdoor unit, isShowMcaMocp to be on, and at least one of the two
                ' values to be nonzero.
                If elem.DrawColorType = TubingSystem.PowerBaseData.ColorType.特殊 Then
                    Dim targetOu As FixedOutdoorUnit = _ts.GetSystemOuMaster
                    If targetOu IsNot Nothing AndAlso
                    Me.isShowMcaMocp Then
                        If targetOu.MCA <> 0 OrElse targetOu.MOCAP <> 0 Then
                            dispString += Environment.NewLine
                            ' For example, MCA 20 and MOCAP 25 become "20" and "25" each followed
                            ' by ampereUnit, inserted into mcaMocpTextFormat on a new line.
                            dispString += String.Format(Me.mcaMocpTextFormat,
                                                            targetOu.MCA.ToString + Me.ampereUnit,
                                                            targetOu.MOCAP.ToString + Me.ampereUnit)
                            ' When the extra line is appended, the text's Y position is raised by
                            ' 10.
                            moveplus += 10
                        End If
                    End If
                End If
                drawWiringText(elem.Pin.X + MoveMFSOffsetY,
                              moveplus,
                              dispString,
                              mainLayer,
                              elem.GetDrawColor,
                              elem.PinType,
                              False)
            End If
        Next

        For Each elem As TubingSystem.CircuitBreakerData In _ts.CircuitBreakerDataList
            If targetFloorkey = 0 OrElse elem.FloorKey = targetFloorkey Then
                ' The breaker rectangle is centred on Pin using half of its size. For example, Pin
                ' (300, 400) with size 40×20 gives corners (480, 410) and (520, 390) after the 200
                ' X shift.
                Dim MinWidth As Double = elem.Size.Width / 2
                Dim MinHeight As Double = elem.Size.Height / 2

                Dim rectangleShape As Belnedex.DrawingObjects.SdoRectangleShape

                rectangleShape = _ts.SdoPage.Shapes.AddRectangle(
                    elem.Pin.X - MinWidth + MoveMFSOffsetY,
                    elem.Pin.Y + MinHeight,
                    elem.Pin.X + MinWidth + MoveMFSOffsetY,
                    elem.Pin.Y - MinHeight,
                    mainLayer)
                rectangleShape.FillDraw = True
                rectangleShape.LineColor = elem.GetDrawColor
                rectangleShape.FillColor = Color.White
                rectangleShape.LineWidth = Me.lineWidth
                rectangleShape.LinePrintWidth.Items.Clear()
                ' The rectangle is filled white, outlined in the item colour and rotated by the
                ' stored angle before it is refreshed.
                rectangleShape.Angle = CType(elem.Angle, Double)
                rectangleShape.Refresh()
            End If
        Next

        For Each elem As TubingSystem.PullBoxData In _ts.PullBoxDataList
            If targetFloorkey = 0 OrElse elem.FloorKey = targetFloorkey Then
                Dim pullBoxPoint As New Point
                ' CType converts the shifted coordinates to Integer, rounding any fractional value
                ' to the nearest whole number.
                pullBoxPoint.X = CType(elem.Pin.X + MoveMFSOffsetY, Integer)
                pullBoxPoint.Y = CType(elem.Pin.Y, Integer)

                drawPullBox(ReservedLayerKey,
                                pullBoxPoint,
                            elem.GetDrawColor)
            End If
        Next

        Dim indoorUnitList2 As New List(Of Belnedex.DrawingObjects.SdoShape)
        Dim exUnitList2 As New List(Of Belnedex.DrawingObjects.SdoShape)
        Dim outdoorUnit2 As Belnedex.DrawingObjects.SdoShape = Nothing

        ' From here on, the manual path repeats the automatic path's unit scan and riser copying
        ' for the chosen floor.
        If targetFloorkey < 0 Then
            targetFloorkey = _ts.ActiveFloorKey
        End If

        Dim unitLayerKey2 As GlobalModule.ReservedLayerKeys = GlobalModule.ReservedLayerKeys.Unit

        If _ts.FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso
           _ts.Floors.Any() Then
            unitLayerKey2 = _ts.ConvertToFloorLayerKey(unitLayerKey2, targetFloorkey)

            Dim riserList = _ts.Risers.Where(Function(item) item.IsRisersUnitInFloor(targetFloorkey))

            If riserList.Any() Then

                For Each riserItem In riserList
                    Dim copiedShapeList =
                        _ts.SdoPage.Shapes.AddShapeCopy(riserItem.Shape, Nothing, Nothing, True)

                    For Each copiedShape In copiedShapeList
                        '室内ユニットの移動禁止
                        copiedShape.LayerKey = mainLayer
                        copiedShape.MoveLocked = True
                        copiedShape.Refresh()
                    Next

                Next
            End If
        End If

        ' The scan sorts shapes on the floor's unit layer by Tag type and keeps only the first
        ' OutdoorUnit shape found, exactly as in the automatic path.
        For Each shapeItem In _ts.SdoPage.Shapes.Where(Function(item) item.LayerKey = unitLayerKey2 OrElse item.LayerKey = unitLayerKey2)

            If shapeItem.Tag Is Nothing = False Then
                If TypeOf (shapeItem.Tag) Is IndoorUnit Then
                    indoorUnitList2.Add(shapeItem)
                End If
                If TypeOf (shapeItem.Tag) Is Ventilator Then
                    exUnitList2.Add(shapeItem)
                End If
                If TypeOf (shapeItem.Tag) Is ERVKit Then
                    exUnitList2.Add(shapeItem)
                End If

                If outdoorUnit2 Is Nothing AndAlso TypeOf (shapeItem.Tag) Is OutdoorUnit Then
                    outdoorUnit2 = shapeItem
                End If

            End If

        Next


        ' Only flow-selector units and shutoff valves are drawn here; the leak-detector interfaces
        ' drawn in the automatic path are not.
        drawFSUnit(targetFloorkey)
        drawShutoffValve(targetFloorkey)

        For Each indoorUnitShape In indoorUnitList2
            ' Indoor model numbers are always drawn with False in this path, unlike the automatic
            ' path, which passes isReport.
            Dim modelNoList = drawModelNo(indoorUnitShape, False)
            For Each modelNo In modelNoList
                '機種名の移動禁止
                modelNo.LayerKey = decorationLayer
                modelNo.Refresh()
            Next
        Next

        ' The outdoor model number is drawn only when the unit-layer scan found an outdoor unit
        ' shape.
        If Not (outdoorUnit2 Is Nothing) Then

            Dim modelNoList = drawModelNo(outdoorUnit2, False)
            For Each modelNo In modelNoList
                '機種名の移動禁止
                modelNo.LayerKey = decorationLayer
                modelNo.Refresh()
            Next

        End If

    End Sub

End Class
