' Builds the wiring drawings for a tubing system: control wiring, report prints of control and
' power wiring, and power supply wiring, plus removal of unused indoor unit group names from a
' document. Callers first resolve the floor key with GetFloorKey, then set and clear the target
' layers with InitDrawLayer, then draw; the shared entry points run that sequence on an
' AutoPowerSupply instance. The layer fields mainLayer and decorationLayer set by InitDrawLayer
' are what every later drawing call writes to. Each drawing method has two paths: an automatic
' route when the floor has no separate manual wiring, and otherwise a redraw from the stored
' manual wires.
Imports System.Drawing.Imaging
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports Belnedex.ExBook.EC
Imports Belnedex.Win.Drawing
Imports VALVIRIO.SystemDrawing.Global
Partial Public Class AutoWiring
    ''' <summary>
    ''' Only a negative key (for example the default -1) is replaced; zero or positive keys are left
    ''' as passed. In a building whose active floor key is non-negative, the key becomes the
    ''' highest-elevation floor: with floors at elevations 0 and 3000, the key of the 3000 floor is
    ''' returned.
    ''' </summary>
    Public Sub GetFloorKey(ByRef floorKey As Integer)
        'Multiple Level
        If floorKey < 0 Then
            floorKey = _ts.ActiveFloorKey
            If _ts.FloorStructure = GlobalModule.FloorStructureKey.Building Then
                If _ts.Floors.Any AndAlso floorKey >= 0 Then
                    floorKey = _ts.Floors.OrderByDescending(Function(item) item.Elevation).First.Key
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' A floorKey of 0 in the manual branch selects wires from every floor; any other value keeps
    ''' only wires on that floor.
    ''' </summary>
    Public Sub DrawControlWiring(floorKey As Integer)
        Try
            ' These two system types get no control wiring at all, not even decoration.
            If _ts.SystemName = "Ventilators" OrElse _ts.SystemName = "ERV" Then Return
            Dim lines As New List(Of List(Of Point)), lines2 As New List(Of List(Of Point))
            ''顯示個別樓層手動配線的手法
            If Not _ts.SeparateFloorManualWiringFlag(floorKey) Then
                ' Automatic path: computes routes and turns them into polylines, with a second set
                ' filled through lines2 by createLines.
                Dim reshapes = getRootingList(floorKey, False, False, 0, False)
                If reshapes.Any Then
                    lines = createLines(reshapes, lines2, False)
                    ' LC, RAC and IMS systems draw in brown; all others draw in dark green.
                    If _ts.IsLC OrElse _ts.IsRAC OrElse _ts.IsIMS Then
                        drawingWiring(mainLayer, lines, Color.Brown, Nothing, GlobalModule.InstDiagramViewOption.none, Nothing, False)
                        drawingWiring(mainLayer, lines2, Color.Brown, Nothing, GlobalModule.InstDiagramViewOption.none, Nothing, False)
                    Else
                        drawingWiring(mainLayer, lines, Color.DarkGreen, Nothing, GlobalModule.InstDiagramViewOption.none, Nothing, False)
                        drawingWiring(mainLayer, lines2, Color.DarkGreen, Nothing, GlobalModule.InstDiagramViewOption.none, Nothing, False)
                        ' The one-side riser lines are drawn only in the dark-green branch.
                        If riserOneSideAble Then
                            drawingWiring(mainLayer, riserOneSideLinePos, Color.DarkGreen, Nothing, GlobalModule.InstDiagramViewOption.none, Nothing, False)
                        End If
                    End If
                End If
            Else
                ' Manual path: rebuilds two-point polylines from stored wires, decoration lines
                ' and U1U2 labels.
                Dim controlwires As New List(Of ControlWire)
                For Each con In _ts.ControlWires
                    If floorKey = 0 OrElse con.FloorKey = floorKey Then
                        Dim linepin As New List(Of Point)
                        ' X is shifted by 200, the same horizontal amount PowerSupplyShapeOffset
                        ' moves the page shapes.
                        linepin.Add(New Point(con.Pin1.X + 200, con.Pin1.Y))
                        linepin.Add(New Point(con.Pin2.X + 200, con.Pin2.Y))
                        lines.Add(linepin)
                        controlwires.Add(con)
                    End If
                Next
                For Each data As TubingSystem.DecorationLineData In _ts.DecorationLineDataList
                    If floorKey = 0 OrElse data.FloorKey = floorKey Then
                        Dim linepin As New List(Of Point)
                        linepin.Add(New Point(data.Pin1.X + 200, data.Pin1.Y))
                        linepin.Add(New Point(data.Pin2.X + 200, data.Pin2.Y))
                        lines2.Add(linepin)
                    End If
                Next
                For Each text As TubingSystem.U1U2TextData In _ts.U1U2TextDataList
                    If floorKey = 0 OrElse text.FloorKey = floorKey Then
                        ' Each label keeps its own stored colour, independent of the system type
                        ' test below.
                        Dim colot = If(text.IsBrownColor, Color.Brown, Color.DarkGreen)
                        drawWiringText(text.Pin.X + 200, text.Pin.Y, U1U2Str, mainLayer, colot, SdoShapePinTypes.CenterMiddle, False)
                    End If
                Next
                If _ts.IsLC OrElse _ts.IsRAC OrElse _ts.IsIMS Then
                    ' Only the control-wire set passes its ControlWire objects, index-aligned with
                    ' lines, since both lists are filled in the same loop.
                    drawingWiring(mainLayer, lines, Color.Brown, controlwires, GlobalModule.InstDiagramViewOption.none, Nothing, False)
                    drawingWiring(mainLayer, lines2, Color.Brown, Nothing, GlobalModule.InstDiagramViewOption.none, Nothing, False)
                Else
                    drawingWiring(mainLayer, lines, Color.DarkGreen, controlwires, GlobalModule.InstDiagramViewOption.none, Nothing, False)
                    drawingWiring(mainLayer, lines2, Color.DarkGreen, Nothing, GlobalModule.InstDiagramViewOption.none, Nothing, False)
                End If
            End If
            ' Decoration runs after both paths, so it always draws on top of the wires.
            DrawWiringDecoration(True, floorKey)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' 1)初期化処理
    ''' </summary>
    ''' <remarks>Multiplt Level</remarks>
    Public Sub InitDrawLayer(drawMainLayer As Integer, drawDecorationLayer As Integer, floorKey As Integer, Optional notClearShape As Boolean = False)
        ' Floor-specific layer keys are used only for a building that has floors; otherwise the
        ' raw layer numbers are used.
        If _ts.FloorStructure = GlobalModule.FloorStructureKey.Building Then
            If _ts.Floors.Any Then
                mainLayer = _ts.ConvertToFloorLayerKey(drawMainLayer, floorKey)
                decorationLayer = _ts.ConvertToFloorLayerKey(drawDecorationLayer, floorKey)
                isIndividualFloors = True
            Else
                mainLayer = drawMainLayer
                decorationLayer = drawDecorationLayer
            End If
        Else
            mainLayer = drawMainLayer
            decorationLayer = drawDecorationLayer
        End If
        ' With notClearShape the main layer keeps its shapes and only the decoration layer is
        ' emptied.
        If notClearShape Then
            _ts.SdoPage.Shapes.RemoveAll(decorationLayer)
        Else
            _ts.SdoPage.Shapes.RemoveAll(mainLayer)
            _ts.SdoPage.Shapes.RemoveAll(decorationLayer)
        End If
    End Sub
    ''' <summary>
    ''' Report drawing: shifts the page, resolves the floor, prepares layers 520 and 521, then draws
    ''' the selected wiring kinds.
    ''' </summary>
    Public Shared Sub DrawReportWiring(ts As TubingSystem, drawControlWiring As Boolean, drawPowerSupply As Boolean, Optional floorkey As Integer = -1, Optional isDrawOption As Boolean = False, Optional isShowMcaMocp As Boolean = False)
        Try
            Dim ap As New AutoPowerSupply(ts, isShowMcaMocp)
            ' The shift happens before the early return, so it applies even when nothing is drawn.
            Call PowerSupplyShapeOffset(ts)
            If drawControlWiring = False AndAlso drawPowerSupply = False Then Return
            ap.lineWidth = 2
            ' Passed ByRef, so floorkey is resolved here before InitDrawLayer and the drawing
            ' calls use it.
            ap.GetFloorKey(floorkey)
            ap.InitDrawLayer(520, 521, floorkey, False)
            ap.DrawReport = True
            If drawControlWiring = True Then ap.DrawControlWiring(floorkey)
            If drawPowerSupply = True Then
                ap.DrawPowerSupply(isDrawOption, floorkey, Nothing, True)
                ' Risers are copied only when power supply is printed without control wiring, for
                ' a building that has floors.
                If drawControlWiring OrElse ts.FloorStructure <> GlobalModule.FloorStructureKey.Building OrElse ts.Floors.Any = False Then Exit Sub
                '非整棟選択印刷時、依樓層印出立管 #18198
                Dim risers = ts.Risers.Where(Function(rise) rise.FloorKey = floorkey)
                If risers.Any = False Then Exit Sub
                For Each rise In risers
                    ' Each riser's shape is copied onto the report's main layer and locked against
                    ' moving.
                    Dim shapes = ts.SdoPage.Shapes.AddShapeCopy(rise.Shape, Nothing, Nothing, True)
                    For Each shape In shapes
                        shape.LayerKey = ap.mainLayer
                        shape.MoveLocked = True
                        shape.Refresh()
                    Next
                Next
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Power supply drawing on layers 4 and 5 with line width 1; the floor key is resolved first as
    ''' in the report path.
    ''' </summary>
    Public Shared Sub DrawPowerSupply(ts As TubingSystem, Optional isDrawOption As Boolean = False, Optional floorkey As Integer = -1, Optional isReport As Boolean = True, Optional instDiagShapes As List(Of SdoShape) = Nothing)
        Dim ap As New AutoPowerSupply(ts, False)
        Try
            ap.lineWidth = 1
            ap.GetFloorKey(floorkey)
            ''顯示個別樓層手動配線的手法
            If Not ts.SeparateFloorManualPowerWiringFlag(floorkey) Then
                ' Automatic path: previous power wiring for the floor is cleared before the layers
                ' are reset and redrawn.
                ts.ClearPowerWiringObjects(True, floorkey, True) '删除之前电源配线 #19177
                ap.InitDrawLayer(4, 5, floorkey, False)
                ap.DrawPowerSupply(isDrawOption, floorkey, instDiagShapes, False)
            Else
                '''''Multiple Level
                'Case 室外機選択した時, 際し, 既描きの室内機電線が消されてしまいまう不具合を対処
                '        1)port_mapのポートシンボルは消される, 
                '        2)既描きの室内機電線は消さず残す. 
                Dim shapes As New List(Of SdoShape)
                'Powerwire
                For Each wire In ts.PowerWires
                    ' Manual path: keeps this floor's power wires whose colour type is not marked
                    ' as not-moving, so they survive the redraw.
                    If wire.FloorKey = floorkey AndAlso TubingSystem.PowerBaseData.CheckNotMoveColorType(wire.DrawColorType) = False Then
                        shapes.Add(wire.Shape)
                    End If
                Next
                ' True here clears only the decoration layer, leaving existing indoor unit wires
                ' on the main layer.
                ap.InitDrawLayer(4, 5, floorkey, True)
                ap.DrawPowerSupplyOutdoorUnit(isDrawOption, floorkey, instDiagShapes)
                ' The kept wire shapes are then collected with the page shapes into the power
                ' supply wiring layer.
                ts.CollectPolygonShapes_PowerWire(ts.SdoPage.Shapes, shapes, GlobalModule.ReservedLayerKeys.PowerSupplyWiring, GlobalModule.InputModeTypes.None)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Shifts all page shapes right by 200 and adds one canvas block; ResetPowerSupplyShapeOffset
    ''' undoes both.
    ''' </summary>
    Public Shared Sub PowerSupplyShapeOffset(ts As TubingSystem)
        ts.SdoPage.Shapes.MoveOffset(200, 0)
        ts.CanvasBlockCount_X += 1
    End Sub
    Public Shared Sub ResetPowerSupplyShapeOffset(ts As TubingSystem)
        ts.SdoPage.Shapes.MoveOffset(-200, 0)
        ts.CanvasBlockCount_X -= 1
    End Sub
    ''' <summary>
    ''' Starts from every group name in the document, removes each name still in use, then deletes
    ''' what remains. Example: groups A, B, C where only A has a unit with ActCapa 5 and B's units
    ''' have ActCapa 0 leaves B and C to be removed.
    ''' </summary>
    Public Shared Sub RemoveNousedGroupNames(document As Document, Optional isDesign As Boolean = False)
        If document Is Nothing Then Exit Sub
        Dim groups As New List(Of String)
        '所有系统内用到的组名都移除
        For Each indobj As DictionaryEntry In document.IndoorUnitGroups.List
            groups.Add(indobj.Key)
        Next
        ' Central Controls systems are skipped; ventilator and ERV systems are checked through
        ' their own unit lists.
        For Each tubSystem In document.TubingSystems
            Dim usedgroupnames As New List(Of String)
            If tubSystem.SystemName <> "Central Controls" Then
                If tubSystem.SystemName = "Ventilators" Then
                    usedgroupnames.AddRange(tubSystem.Ventilators.Where(Function(v) v.ActCapa > 0).Select(Function(v) v.GroupName).Distinct.ToList)
                ElseIf tubSystem.SystemName = "ERV" Then
                    usedgroupnames.AddRange(tubSystem.ERVKits.Where(Function(v) v.ActCapa > 0).Select(Function(v) v.GroupName).Distinct.ToList)
                Else
                    usedgroupnames.AddRange(tubSystem.IndoorUnits.Where(Function(iu) iu.ActCapa > 0).Select(Function(iu) iu.GroupName).Distinct.ToList)
                    'flex air フロア立ち
                    Dim indoorunitlist = tubSystem.IndoorUnits.Where(Function(iu) iu.IsFlexAirStand)
                    'flex air フロア立ちがある
                    For Each indoorunit In indoorunitlist
                        For Each flexAir In indoorunit.FlexAirUnits.Values
                            ' Flex air units count only when GroupState is non-zero and the name
                            ' is a known document group not already listed.
                            If flexAir.GroupState <> 0 AndAlso groups.Contains(flexAir.GroupName) AndAlso usedgroupnames.Contains(flexAir.GroupName) = False Then
                                usedgroupnames.Add(flexAir.GroupName)
                            End If
                        Next
                    Next
                End If
                For Each usegroupname In usedgroupnames
                    groups.Remove(usegroupname)
                    ' Once no candidates remain, the method exits early because nothing is left to
                    ' delete.
                    If groups.Any = False Then Exit Sub
                Next
            End If
        Next
        ' In design mode, design indoor units with capacity also keep their group names.
        If isDesign Then
            For Each grp In document.ForDesignIndoorUnits.Where(Function(iu) iu.ActCapa > 0).Select(Function(iu) iu.GroupName).Distinct
                groups.Remove(grp)
                If groups.Any = False Then Exit Sub
            Next
        End If
        '剩余的都是未使用的 移除
        For Each group In groups
            ' Every name still in the list had no user above and is removed from the document.
            document.IndoorUnitGroups.Remove(group)
        Next
    End Sub
End Class
