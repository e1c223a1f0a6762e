' Makes room on a system drawing page for DX kit indoor units that carry several valves, then
' draws the extra valve units with their piping and labels. First, the vertices of tube and wiring
' polylines that lie right of each horizontal multi-valve unit are shifted right, and every other
' shape is moved by the amount GetOffsetXForDxValve returns for its X. Next, outdoor and indoor
' units and the sub-shapes in _subShapeDic are moved by the same rule, and each indoor unit's
' shift is recorded in offsetXDic. Then each valve-size DX kit unit is moved 50 up or down, and
' copies of it are added 200 apart starting from its recorded shift. Each copy gets a model-name
' label, and the copies are joined by Y branches, optional flow selector boxes and tubes annotated
' with tube-info text. The per-unit pass reads offsetXDic, so the two shifting passes must run
' before it.
Option Explicit On

Imports System.IO.Compression
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1List
Imports System.Windows.Forms.DataVisualization.Charting
Imports MultiLanguageUtility
Imports Belnedex.ExBook.EC
Imports System.Net.NetworkInformation
Partial Public Class CadDataExportDrawingPage

    ''' <summary>
    ''' floorKey filters the comments moved with a kit unit by layer floor, and a negative floorKey
    ''' turns that filter off. dxManyValveList supplies both the units that push shapes right and
    ''' the units whose extra valves are drawn.
    ''' </summary>
    Private Sub DrawDxKitValve(ByRef newPage As Belnedex.DrawingObjects.SdoPage, ts As TubingSystem, dxManyValveList As List(Of IndoorUnit), floorKey As Integer)

        ' Maps each indoor unit to the horizontal shift applied to its shape. The per-unit pass
        ' later reads it as the starting X for the added valve copies. Add throws on a duplicate
        ' key, and each key is added only once because the two passes over _sysShapeDic handle
        ' disjoint object types.
        Dim offsetXDic As New Dictionary(Of ISystemObject, Double)

        For Each item As KeyValuePair(Of ISystemObject, Belnedex.DrawingObjects.SdoShape) In _sysShapeDic
            If TypeOf item.Value Is Belnedex.DrawingObjects.SdoPolylineShape AndAlso item.Key.ObjectType = ObjectTypeKeys.配管 AndAlso TypeOf item.Key Is Tube OrElse
                item.Key.ObjectType = ObjectTypeKeys.操作配線 AndAlso TypeOf item.Key Is ControlWire OrElse
                item.Key.ObjectType = ObjectTypeKeys.電源配線 AndAlso TypeOf item.Key Is PowerWire Then
                ' Vertex edits go into this array and reach the shape only through the Clear/Add
                ' rebuild at the end of this branch.
                Dim ver() As Belnedex.DrawingObjects.SdoPoint = item.Value.Vertexes.Item

                ' Holds the X shift per vertex index, summed over every horizontal multi-valve
                ' unit. The shifts are applied only after all units are checked, so each threshold
                ' test sees the original positions.
                Dim offsetXList As New Dictionary(Of Integer, Double)

                'Tubeの1つ目の頂点のX座標を10刻みの座標に変換する
                Dim firstVerX As Double = Math.Round(ver(0).X, 0)
                ' Snaps the rounded start X to a multiple of 10 in the direction the first segment
                ' runs. Example: 123.4 rounds to 123, firstCheck is 12, and the result is 120 when
                ' the line heads right or 130 when it heads left. A vertical first segment keeps
                ' 123.
                If firstVerX Mod 10 <> 0 Then
                    Dim firstCheck As Integer = Math.Floor(firstVerX / 10)
                    If ver(0).X < ver(1).X Then '始点が終点より左にある
                        firstVerX = firstCheck * 10
                    ElseIf ver(0).X > ver(1).X Then
                        firstVerX = (firstCheck + 1) * 10
                    End If
                End If

                'tubeの最後の頂点のX座標を10刻みの座標に変換する
                Dim lastVerCount As Integer = item.Value.Vertexes.Count - 1
                ' Needs at least two vertices, because the last point is compared with the one
                ' before it. The snapping is the same as for the start point: it floors when the
                ' last segment ends moving left and ceils when it ends moving right.
                Dim lastVerX As Double = Math.Round(ver(lastVerCount).X, 0)
                If lastVerX Mod 10 <> 0 Then
                    Dim lastCheck As Integer = Math.Floor(lastVerX / 10)
                    If ver(lastVerCount).X < ver(lastVerCount - 1).X Then '始点が終点より左にある
                        lastVerX = lastCheck * 10
                    ElseIf ver(lastVerCount).X > ver(lastVerCount - 1).X Then
                        lastVerX = (lastCheck + 1) * 10
                    End If
                End If

                'tubeが右側室内機に接続するtubeか
                Dim isTubeRightIU As Boolean = False
                Dim tubeLastConCond As Integer = 0
                ' A line counts as feeding a right-piped unit only if its single out item is an
                ' indoor unit that has a MasterDivision, is not a DX kit multi-valve unit, and has
                ' its outlet pipe pointing right.
                If item.Key.OutItems.Count = 1 Then
                    Dim iu As IndoorUnit = TryCast(item.Key.OutItems(0), IndoorUnit)
                    If iu IsNot Nothing Then
                        If iu.MasterDivision IsNot Nothing AndAlso Not IsIndoorUnitDxKitMultiValve(iu) Then
                            If GetIndoorUnitOutPipeDir(iu) = PipeDirection.Right Then
                                isTubeRightIU = True
                                ' The value decides which endpoint is held still further down. A 0
                                ' lets the start vertex keep its place. A 1 lets the last vertex
                                ' keep its place. Both apply only when is90Up is set.
                                tubeLastConCond = GetTubeLastToConnectCondition(item.Key)
                            End If
                        End If
                    End If
                End If

                ' The snapped endpoints stand in for the real ones only during the threshold tests
                ' below. The originals are put back before the offsets are applied.
                Dim tempFirstX As Double = ver(0).X
                ver(0).X = firstVerX
                Dim tempLastX As Double = ver(lastVerCount).X
                ver(lastVerCount).X = lastVerX
                Dim DetailData As DrawDetailData = Nothing
                '↓の部分は一応残しとく。
                If item.Key.ObjectType = ObjectTypeKeys.操作配線 Then
                    For Each dic As KeyValuePair(Of IndoorUnit, DrawDetailData) In _drawDetailData
                        For Each ctrl As ControlWire In dic.Value.ControlWireList
                            If item.Key Is ctrl Then
                                DetailData = dic.Value
                                Exit For
                            End If
                        Next
                        If DetailData IsNot Nothing Then Exit For
                    Next
                ElseIf item.Key.ObjectType = ObjectTypeKeys.電源配線 Then
                    For Each dic As KeyValuePair(Of IndoorUnit, DrawDetailData) In _drawDetailData
                        For Each pw As PowerWire In dic.Value.PowerWireList
                            If item.Key Is pw Then
                                DetailData = dic.Value
                                Exit For
                            End If
                        Next
                        If DetailData IsNot Nothing Then Exit For
                    Next
                End If

                ' Only units that IsMostValveDxHorizon selects push the line. The shifts from
                ' several such units add up in offsetXList.
                For Each iu As IndoorUnit In dxManyValveList
                    If IsMostValveDxHorizon(dxManyValveList, iu) Then
                        Dim is90Up As Boolean = False
                        If isTubeRightIU Then
                            Dim rightIU As IndoorUnit = TryCast(item.Key.OutItems(0), IndoorUnit)
                            Dim iuX = Math.Round(CType(iu.Shape, Belnedex.DrawingObjects.SdoShape).Pin.X)
                            Dim rightIUX = Math.Round(CType(rightIU.Shape, Belnedex.DrawingObjects.SdoShape).Pin.X)
                            ' is90Up needs the two pins to have exactly the same X. The rounded
                            ' iuX and rightIUX are not used in this test.
                            If CType(iu.Shape, Belnedex.DrawingObjects.SdoShape).Pin.X = CType(rightIU.Shape, Belnedex.DrawingObjects.SdoShape).Pin.X Then
                                is90Up = True
                            End If
                        End If

                        ' The shift is one _titleHeight per extra valve. Example: 3 valves with a
                        ' _titleHeight of 20 give 40.
                        Dim moveX As Integer = (iu.GetDxValveCount - 1) * _titleHeight
                        Dim isMoving As Boolean = False
                        ' The threshold is 5 right of the unit's pin. A line starting at or beyond
                        ' it starts in the moving state. Its first vertex is shifted unless is90Up
                        ' holds and tubeLastConCond is 0.
                        If ver(0).X >= CType(iu.Shape, Belnedex.DrawingObjects.SdoShape).Pin.X + 5 Then
                            If Not is90Up OrElse
                               tubeLastConCond <> 0 Then
                                If offsetXList.ContainsKey(0) = True Then
                                    offsetXList(0) += moveX
                                Else
                                    offsetXList.Add(0, moveX)
                                End If
                            End If
                            isMoving = True
                        End If
                        For x As Integer = 1 To lastVerCount
                            ' With is90Up and tubeLastConCond equal to 1, the last vertex is left
                            ' out, so the end attached to the right unit stays put.
                            If Not is90Up OrElse tubeLastConCond <> 1 OrElse x <> lastVerCount Then
                                If isMoving Then
                                    If offsetXList.ContainsKey(x) = True Then
                                        offsetXList(x) += moveX
                                    Else
                                        offsetXList.Add(x, moveX)
                                    End If
                                End If
                                ' The two nested tests together catch a segment that crosses the
                                ' threshold, in either direction. Segments lying fully on one side
                                ' are skipped.
                                If Not (ver(x - 1).X < CType(iu.Shape, Belnedex.DrawingObjects.SdoShape).Pin.X + 5 AndAlso ver(x).X < CType(iu.Shape, Belnedex.DrawingObjects.SdoShape).Pin.X + 5) Then
                                    If Not (ver(x - 1).X >= CType(iu.Shape, Belnedex.DrawingObjects.SdoShape).Pin.X + 5 AndAlso ver(x).X >= CType(iu.Shape, Belnedex.DrawingObjects.SdoShape).Pin.X + 5) Then
                                        Dim newMoveX As Integer = (iu.GetDxValveCount - 1) * _titleHeight
                                        ' When the segment crosses toward the right, vertex x gets
                                        ' +moveX and the moving state starts. When it crosses back
                                        ' toward the left, vertex x has already received +moveX
                                        ' from the moving state, and the -moveX added here brings
                                        ' its net shift to 0. Either way, only vertices right of
                                        ' the threshold end up shifted.
                                        If ver(x).X < ver(x - 1).X Then
                                            newMoveX *= -1
                                        End If
                                        If offsetXList.ContainsKey(x) = True Then
                                            offsetXList(x) += newMoveX
                                        Else
                                            offsetXList.Add(x, newMoveX)
                                        End If
                                        moveX = newMoveX
                                        ' Flipping the state, together with keeping the signed
                                        ' moveX, makes every later vertex on the right side get
                                        ' the same shift.
                                        isMoving = Not isMoving
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
                ' The real endpoints are restored before the summed offsets are added, so snapping
                ' never changes the final geometry.
                ver(0).X = tempFirstX
                ver(lastVerCount).X = tempLastX
                For Each kvp In offsetXList
                    ver(kvp.Key).X += kvp.Value
                Next
                item.Value.Vertexes.Clear()
                For x As Integer = 0 To lastVerCount
                    ' The rebuild stops at the first zero point, dropping it and every vertex
                    ' after it.
                    If (ver(x).IsZero) Then Exit For
                    item.Value.Vertexes.Add(ver(x))
                Next
                item.Value.Refresh()
            ElseIf Not TypeOf item.Key Is OutdoorUnit AndAlso
                    Not TypeOf item.Key Is IndoorUnit Then
                ' Shapes other than lines and units are probed at their pin X minus 1, or at the
                ' pin of the shape held in their Tag when there is one. The Double is narrowed to
                ' Integer here.
                Dim moveX As Integer = item.Value.Pin.X - 1
                Dim shape1 = TryCast(item.Value.Tag, Belnedex.DrawingObjects.SdoShape)
                If shape1 IsNot Nothing Then
                    moveX = shape1.Pin.X - 1
                End If

                ' The value is a horizontal shift despite its name, and it is added to the pin X.
                Dim shiftY As Integer = GetOffsetXForDxValve(dxManyValveList, moveX)

                item.Value.Pin = New Belnedex.DrawingObjects.SdoPoint(item.Value.Pin.X + shiftY, item.Value.Pin.Y)
                If item.Key.ObjectType = ObjectTypeKeys.室内機 Then
                    offsetXDic.Add(item.Key, shiftY)
                End If
            End If
        Next

        '' Dx化する室内機、吸込吹出コメント、キットの枚数に応じて線をオフセット
        For Each item As KeyValuePair(Of ISystemObject, Belnedex.DrawingObjects.SdoShape) In _sysShapeDic
            ' Outdoor and indoor units are shifted in their own pass using the same probe rule.
            ' Unlike the shapes in the first pass, they are refreshed here.
            If TypeOf item.Key Is OutdoorUnit OrElse TypeOf item.Key Is IndoorUnit Then
                Dim moveX As Integer = item.Value.Pin.X - 1
                Dim shape1 = TryCast(item.Value.Tag, Belnedex.DrawingObjects.SdoShape)
                If shape1 IsNot Nothing Then
                    moveX = shape1.Pin.X - 1
                End If

                Dim shiftY As Integer = GetOffsetXForDxValve(dxManyValveList, moveX)

                item.Value.Pin = New Belnedex.DrawingObjects.SdoPoint(item.Value.Pin.X + shiftY, item.Value.Pin.Y)
                If item.Key.ObjectType = ObjectTypeKeys.室内機 Then
                    ' This pass records each indoor unit's shift, and the valve copies drawn below
                    ' are positioned from that record.
                    offsetXDic.Add(item.Key, shiftY)
                End If
                item.Value.Refresh()
            End If
        Next

        For Each kvp In _subShapeDic
            ' Each sub-shape is shifted by the offset for the X stored with it, minus 1. That
            ' stored X is not the shape's current pin.
            Dim xVal As Integer = kvp.Value.X - 1

            Dim shiftX As Integer = GetOffsetXForDxValve(dxManyValveList, xVal)
            kvp.Key.Pin = New Belnedex.DrawingObjects.SdoPoint(kvp.Key.Pin.X + shiftX, kvp.Key.Pin.Y)
        Next
        Dim newShapeDicList As New Dictionary(Of ISystemObject, List(Of Belnedex.DrawingObjects.SdoShape))
        For Each dxVI As IndoorUnit In dxManyValveList
            ' Supplies the per-valve model names used for the labels below.
            Dim xKey As FixedDXKit_Detail = FixedDatas.DXKit_Details.GetItem(dxVI.Master(False).Key)
            ' Only units that pass IsValveSizeMoveDxKitIU get valve copies, branches and tubes.
            If Not IsValveSizeMoveDxKitIU(dxVI) Then Continue For

            Dim outShape As Belnedex.DrawingObjects.SdoShape = _sysShapeDic(dxVI)
            Dim PipeDirection As PipeDirection = GetIndoorUnitOutPipeDir(dxVI)
            Dim islessThan90 As Boolean = False
            Dim isLeftIU As Boolean = False
            ' Left and right outlets are drawn as if the pipe went up. The original side is
            ' remembered so the incoming tube can be rerouted at the end.
            If PipeDirection <> PipeDirection.Up AndAlso PipeDirection <> PipeDirection.Down Then
                islessThan90 = True
                isLeftIU = PipeDirection = PipeDirection.Left
                PipeDirection = PipeDirection.Up
            End If
            Dim valveOffset As Double = 0
            If PipeDirection = PipeDirection.Up Then
                ' Up moves the unit, its comments and its tagged sub-shapes by -50 in Y, and down
                ' moves them by +50.
                valveOffset = -50
            ElseIf PipeDirection = PipeDirection.Down Then
                valveOffset = 50
            End If
            ' This is the pin from before the vertical move. All Y branch and connecting tube
            ' heights are measured from it.
            Dim iuPin As Belnedex.DrawingObjects.SdoPoint = outShape.Pin
            '室内機
            outShape.Pin = New Belnedex.DrawingObjects.SdoPoint(outShape.Pin.X, outShape.Pin.Y + valveOffset)
            outShape.Refresh()

            'コメント
            For Each cmt As Comment In ts.Comments
                If cmt.OwnerObject Is Nothing OrElse cmt.Shape Is Nothing Then Continue For
                If floorKey >= 0 Then
                    ' The floor is the layer key divided by 1000 with integer division. For
                    ' example, a layer key of 3012 belongs to floor 3, so its comment moves only
                    ' when floorKey is 3.
                    If CType(cmt.Shape, Belnedex.DrawingObjects.SdoShape).LayerKey \ 1000 <> floorKey Then
                        Continue For
                    End If
                End If
                If cmt.OwnerObject IsNot Nothing AndAlso cmt.OwnerObject Is dxVI AndAlso _sysShapeDic.ContainsKey(cmt) Then
                    _sysShapeDic(cmt).Pin = New Belnedex.DrawingObjects.SdoPoint(_sysShapeDic(cmt).Pin.X, _sysShapeDic(cmt).Pin.Y + valveOffset)
                    _sysShapeDic(cmt).Refresh()
                End If
            Next

            '配管
            For Each kvp In _subShapeDic
                ' Sub-shapes whose Tag is this unit move vertically with it.
                If kvp.Key.Tag IsNot Nothing AndAlso kvp.Key.Tag Is dxVI Then
                    kvp.Key.Pin = New Belnedex.DrawingObjects.SdoPoint(kvp.Key.Pin.X, kvp.Key.Pin.Y + valveOffset)
                End If
            Next

            Dim xValCount As Integer = dxVI.GetDxValveCount
            ' Throws if the unit was not recorded in the shifting passes. The recorded shift, not
            ' the pin X, is the starting value for the copies.
            Dim nowPosX As Double = offsetXDic(dxVI)
            Dim newShapeList As New List(Of Belnedex.DrawingObjects.SdoShape)
            newShapeList.Add(_sysShapeDic(dxVI))
            '文字
            Dim textY As Double = 30
            ' Labels sit 30 away from the unit on the side away from the outlet: -30 when the pipe
            ' goes up and +30 otherwise.
            If PipeDirection = PipeDirection.Up Then textY *= -1
            Dim valveNameText As Belnedex.DrawingObjects.SdoTextShape = DrawText(newPage, ModelLayerName,
                                                                               New Belnedex.DrawingObjects.SdoPoint(_sysShapeDic(dxVI).Pin.X,
                                                                                                                 _sysShapeDic(dxVI).Pin.Y + textY),
                                                                               Belnedex.DrawingObjects.SdoShapePinTypes.CenterMiddle,
                                                                               xKey.Valves(0).ModelName, "Arial")
            ' Valve 1 reuses the existing shape. Valves 2 and later are new units at shift + 200,
            ' + 400 and so on. For example, a shift of 0 and 3 valves give copies at 200 and 400,
            ' labelled with Valves(1) and Valves(2).
            For valveIndex As Integer = 2 To xValCount
                nowPosX += 200
                Dim newIU As Belnedex.DrawingObjects.SdoShape = AddIndoorUnit(newPage, ts, dxVI, nowPosX, 0)
                newIU.Pin = New Belnedex.DrawingObjects.SdoPoint(newIU.Pin.X, newIU.Pin.Y + valveOffset)
                newShapeList.Add(newIU)
                '文字
                Dim newIUnameText As Belnedex.DrawingObjects.SdoTextShape = DrawText(newPage, ModelLayerName,
                                                                                                           New Belnedex.DrawingObjects.SdoPoint(newIU.Pin.X,
                                                                                                                 newIU.Pin.Y + textY),
                                                                                                           Belnedex.DrawingObjects.SdoShapePinTypes.CenterTop,
                                                                                                           xKey.Valves(valveIndex - 1).ModelName, "Arial")
            Next
            newShapeDicList.Add(dxVI, newShapeList)


            '冷媒分岐器
            Dim flowSelectorShow As Boolean = False
            Dim flowSelectorModelName As String = ""
            ' A flow selector is drawn only when the unit's first in-item is a tube fed by a
            ' non-multi flow selector whose SeriesKey is 1, 3 or 5.
            If dxVI IsNot Nothing AndAlso dxVI.InItems.Count >= 1 Then
                Dim inTube As Tube = TryCast(dxVI.InItems(0), Tube)
                If inTube IsNot Nothing AndAlso inTube.InItems.Count >= 1 Then
                    Dim flowS As FlowSelector = TryCast(inTube.InItems(0), FlowSelector)
                    If flowS IsNot Nothing AndAlso flowS.Master IsNot Nothing AndAlso flowS.Master.IsMulti = False Then
                        If flowS.Master.SeriesKey = 3 OrElse flowS.Master.SeriesKey = 1 OrElse flowS.Master.SeriesKey = 5 Then
                            flowSelectorShow = True
                            flowSelectorModelName = flowS.ModelName
                        End If
                    End If
                End If
            End If

            '分岐器
            Dim xSelect As FixedDXKit_Detail = FixedDatas.DXKit_Details.GetItem(dxVI.Master(False).Key)
            Dim dxParamGetter As DxKitProperty3.DxKitParamGetter = New DxKitProperty3.DxKitParamGetter(dxVI, xSelect)
            Dim branchNameList As New List(Of String)
            Dim searchCount As Integer = 0
            ' Branch names are gathered from three search levels in order, with each name repeated
            ' as many times as its count. Example: counts of 1, 2 and 0 with models A and B give
            ' [A, B, B]. Keys missing from FixedDatas.Branches add nothing.
            While searchCount <= 2
                Dim branchCount As Integer = dxParamGetter.BranchCount(searchCount, flowSelectorShow)
                If branchCount > 0 Then
                    Dim bKey As Integer = dxParamGetter.BranchKey(searchCount, flowSelectorShow)
                    For xLp As Integer = 1 To branchCount
                        If FixedDatas.Branches.Contains(bKey) Then
                            Dim branchName As String = FixedDatas.Branches(bKey).ModelName
                            branchNameList.Add(branchName)
                        End If
                    Next
                End If
                searchCount = searchCount + 1
            End While
            Dim addPipeBranchShapeList As List(Of Belnedex.DrawingObjects.SdoShape) = New List(Of Belnedex.DrawingObjects.SdoShape)
            '分岐器(Y)の表示
            Dim yBranchSize As Belnedex.DrawingObjects.SdoSize = New Belnedex.DrawingObjects.SdoSize(10, 10)
            ' The branch row sits half a unit height minus half a branch height from the original
            ' pin. The flow selector row sits a full half height away. Example: a height of 40
            ' gives +15 and +20, and these become -15 and -20 when the pipe goes down.
            Dim yBranchUpperPos As Double = outShape.Height * 0.5 - yBranchSize.Height * 0.5
            Dim yBranchLowerPos As Double = outShape.Height * 0.5
            If PipeDirection = PipeDirection.Down Then
                yBranchUpperPos = -yBranchUpperPos
                yBranchLowerPos = -yBranchLowerPos
            End If

            Dim branchNameIndex As Integer = 0
            '分岐器(Y)
            For Each newshape As Belnedex.DrawingObjects.SdoShape In newShapeList
                '室内機最後の処理
                If newshape Is newShapeList.Last Then Exit For
                Dim branchPipeDirection As GlobalModule.AutomaticBranchDirectionKeys = GlobalModule.AutomaticBranchDirectionKeys.Right
                ' The first branch opens toward the unit row: down normally, and up when the pipe
                ' goes down. Every later branch opens to the right.
                If branchNameIndex = 0 Then
                    If PipeDirection = PipeDirection.Down Then
                        branchPipeDirection = GlobalModule.AutomaticBranchDirectionKeys.Up
                    Else
                        branchPipeDirection = GlobalModule.AutomaticBranchDirectionKeys.Down
                    End If
                End If
                Dim branchShape As Belnedex.DrawingObjects.SdoShape = CreateYBranch(newPage, yBranchSize, branchPipeDirection)
                branchShape.Pin = New Belnedex.DrawingObjects.SdoPoint(newshape.Pin.X, iuPin.Y + yBranchUpperPos)
                branchShape.Refresh()
                addPipeBranchShapeList.Add(branchShape)

                ' Names are used in list order, one per branch. Branches beyond the end of the
                ' list, or any branch when ShowBranchName is off, get no label.
                If branchNameIndex < branchNameList.Count AndAlso _systemItem.Document.Properties.ShowBranchName = True Then
                    Dim flgPos As Belnedex.DrawingObjects.SdoShapePinTypes = If(PipeDirection = PipeDirection.Up, Belnedex.DrawingObjects.SdoShapePinTypes.LeftBottom, Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop)
                    Dim branchNameText As Belnedex.DrawingObjects.SdoTextShape = DrawText(newPage, BranchLayerName,
                                                                               New Belnedex.DrawingObjects.SdoPoint(branchShape.Pin.X + 5,
                                                                                                                 branchShape.Pin.Y),
                                                                               flgPos, branchNameList(branchNameIndex), "ＭＳ Ｐゴシック")
                End If
                branchNameIndex = branchNameIndex + 1
            Next

            '冷媒分岐器用OutShape
            Dim flowSelectorOutShapeList As New List(Of Belnedex.DrawingObjects.SdoShape)

            '冷媒分岐器があればShapeを書く
            If flowSelectorShow Then
                ' The result is 5, half of a 10-wide box. Each box is centred on the valve's X,
                ' offset from its pin by the selector row minus half the valve offset. Example:
                ' with the pipe up, the offset is -50, so the box centre is at pin Y + 20 + 25.
                Dim flowOffsetX As Integer = 10 * 0.5
                For Each newshape As Belnedex.DrawingObjects.SdoShape In newShapeList
                    Dim topLeft As New Belnedex.DrawingObjects.SdoPoint(newshape.Pin.X - flowOffsetX, newshape.Pin.Y + yBranchLowerPos - valveOffset * 0.5 - flowOffsetX)
                    Dim bottomRight As New Belnedex.DrawingObjects.SdoPoint(newshape.Pin.X + flowOffsetX, newshape.Pin.Y + yBranchLowerPos - valveOffset * 0.5 + flowOffsetX)

                    Dim flowSele As Belnedex.DrawingObjects.SdoShape = newPage.Shapes.AddRectangle(topLeft, bottomRight, -1)
                    InitializeShape(flowSele, FlowSelectorLayerName)
                    ' The box's Tag holds its valve shape, and the tube pass uses it to find the
                    ' box for each valve.
                    flowSele.Tag = newshape
                    flowSele.Refresh()
                    flowSelectorOutShapeList.Add(flowSele)

                    Dim xPos As New Belnedex.DrawingObjects.SdoPoint(flowSele.Pin.X + flowOffsetX, flowSele.Pin.Y)
                    Dim isFist As Belnedex.DrawingObjects.SdoShapePinTypes = Belnedex.DrawingObjects.SdoShapePinTypes.LeftMiddle

                    ' The first valve's model name goes on the left of its box, anchored at the
                    ' right-middle. All other valves' names go on the right, anchored at the
                    ' left-middle.
                    If newshape Is newShapeList.First Then
                        xPos = New Belnedex.DrawingObjects.SdoPoint(flowSele.Pin.X - flowOffsetX, flowSele.Pin.Y)
                        isFist = Belnedex.DrawingObjects.SdoShapePinTypes.RightMiddle
                    End If
                    Dim flowText As Belnedex.DrawingObjects.SdoTextShape = DrawText(newPage, ModelLayerName, xPos, isFist, flowSelectorModelName, "Arial")
                    CType(flowText, Belnedex.DrawingObjects.SdoShape).Tag = flowSele
                Next
            End If

            ' Starts at the original unit's X on the branch row. After each valve, it moves to
            ' that valve's X, so each tube after the first starts at the previous branch.
            Dim inOutShapeYPositoin As Belnedex.DrawingObjects.SdoPoint = New Belnedex.DrawingObjects.SdoPoint(iuPin.X, iuPin.Y + yBranchUpperPos)
            Dim nowX As String = ""
            Dim basePoint As Belnedex.DrawingObjects.SdoShapePinTypes = Belnedex.DrawingObjects.SdoShapePinTypes.CenterTop
            Dim index As Integer = 0
            '吸込みデータ
            '冷媒分岐器あり
            If flowSelectorShow Then
                ' Branches are indexed by the running index. The first valve uses branch 0, the
                ' last uses branch index-1, and each middle valve links branch index-1 to branch
                ' index. This means at least two valve shapes are needed.
                For Each kvp In newShapeList
                    Dim flowOutShape As Belnedex.DrawingObjects.SdoShape = Nothing
                    For Each flowShape As Belnedex.DrawingObjects.SdoShape In flowSelectorOutShapeList
                        If flowShape.Tag Is kvp Then
                            flowOutShape = flowShape
                            Exit For
                        End If
                    Next
                    '一行目
                    If kvp Is newShapeList.First Then
                        ' For the first valve, the route runs from branch 0 down to the selector
                        ' box and then on to the original unit shape. The discharge label goes at
                        ' the branch end and the suction label at the box end.
                        Dim tubeLeft As Belnedex.DrawingObjects.SdoShape = DrawTube(newPage, addPipeBranchShapeList(index), flowOutShape, New Belnedex.DrawingObjects.SdoPoint(kvp.Pin.X, inOutShapeYPositoin.Y), flowOutShape.Pin)
                        Dim tubeRight As Belnedex.DrawingObjects.SdoShape = DrawTube(newPage, flowOutShape, outShape, flowOutShape.Pin, outShape.Pin)
                        basePoint = If(PipeDirection = PipeDirection.Up, Belnedex.DrawingObjects.SdoShapePinTypes.RightTop, Belnedex.DrawingObjects.SdoShapePinTypes.RightBottom)
                        nowX = GetDxInnerTubeInfoText(ts, dxVI, GlobalModule.DxInnerMark.discharge1 + index, True, False)
                        Dim text1 As Belnedex.DrawingObjects.SdoTextShape = DrawText(newPage, ModelLayerName, tubeLeft.Vertexes.Item(0), basePoint, nowX, "Arial")
                        nowX = GetDxInnerTubeInfoText(ts, dxVI, GlobalModule.DxInnerMark.suction1 + index, True, False)
                        Dim text2 As Belnedex.DrawingObjects.SdoTextShape = DrawText(newPage, ModelLayerName, tubeRight.Vertexes.Item(0), basePoint, nowX, "Arial")
                    ElseIf kvp Is newShapeList.Last Then
                        ' For the last valve, the route runs from the previous branch across the
                        ' branch row and into its selector box, then from the box to the new valve
                        ' shape.
                        Dim tubeLeft As Belnedex.DrawingObjects.SdoShape = DrawTube(newPage, addPipeBranchShapeList(index - 1), flowOutShape, inOutShapeYPositoin, New Belnedex.DrawingObjects.SdoPoint(flowOutShape.Pin.X, inOutShapeYPositoin.Y), flowOutShape.Pin)
                        Dim tubeRight As Belnedex.DrawingObjects.SdoShape = DrawTube(newPage, flowOutShape, kvp, flowOutShape.Pin, kvp.Pin)
                        basePoint = If(PipeDirection = PipeDirection.Up, Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop, Belnedex.DrawingObjects.SdoShapePinTypes.LeftBottom)

                        nowX = GetDxInnerTubeInfoText(ts, dxVI, GlobalModule.DxInnerMark.discharge1 + index, True, False)
                        Dim text2 As Belnedex.DrawingObjects.SdoTextShape = DrawText(newPage, ModelLayerName, New Belnedex.DrawingObjects.SdoPoint(tubeRight.Vertexes.Item(0).X, tubeLeft.Vertexes.Item(0).Y), basePoint, nowX, "Arial")
                        nowX = GetDxInnerTubeInfoText(ts, dxVI, GlobalModule.DxInnerMark.suction1 + index, True, False)
                        Dim text1 As Belnedex.DrawingObjects.SdoTextShape = DrawText(newPage, ModelLayerName, tubeRight.Vertexes.Item(0), basePoint, nowX, "Arial")
                    Else
                        ' A middle valve gets three tubes: a horizontal link between branches
                        ' labelled with connection index-1 at its midpoint, a drop to its selector
                        ' box, and a tube from the box to the valve.
                        Dim tubeLeft As Belnedex.DrawingObjects.SdoShape = DrawTube(newPage, addPipeBranchShapeList(index - 1), addPipeBranchShapeList(index), inOutShapeYPositoin, New Belnedex.DrawingObjects.SdoPoint(kvp.Pin.X, inOutShapeYPositoin.Y))
                        Dim tubeCentor As Belnedex.DrawingObjects.SdoShape = DrawTube(newPage, addPipeBranchShapeList(index), flowOutShape, New Belnedex.DrawingObjects.SdoPoint(kvp.Pin.X, inOutShapeYPositoin.Y), flowOutShape.Pin)
                        Dim tubeRight As Belnedex.DrawingObjects.SdoShape = DrawTube(newPage, flowOutShape, kvp, flowOutShape.Pin, kvp.Pin)
                        basePoint = If(PipeDirection = PipeDirection.Up, Belnedex.DrawingObjects.SdoShapePinTypes.LeftBottom, Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop)

                        nowX = GetDxInnerTubeInfoText(ts, dxVI, GlobalModule.DxInnerMark.connection1 + (index - 1), True, True)
                        Dim text2 As Belnedex.DrawingObjects.SdoTextShape = DrawText(newPage, ModelLayerName, New Belnedex.DrawingObjects.SdoPoint((tubeLeft.Vertexes.Item(0).X + tubeLeft.Vertexes.Item(1).X) * 0.5, tubeLeft.Vertexes.Item(0).Y), basePoint, nowX, "Arial")
                        basePoint = If(PipeDirection = PipeDirection.Up, Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop, Belnedex.DrawingObjects.SdoShapePinTypes.LeftBottom)
                        nowX = GetDxInnerTubeInfoText(ts, dxVI, GlobalModule.DxInnerMark.discharge1 + index, True, False)
                        Dim text1 As Belnedex.DrawingObjects.SdoTextShape = DrawText(newPage, ModelLayerName, tubeCentor.Vertexes.Item(0), basePoint, nowX, "Arial")

                        nowX = GetDxInnerTubeInfoText(ts, dxVI, GlobalModule.DxInnerMark.suction1 + index, True, False)
                        Dim text3 As Belnedex.DrawingObjects.SdoTextShape = DrawText(newPage, ModelLayerName, tubeRight.Vertexes.Item(0), basePoint, nowX, "Arial")
                    End If
                    ' Moving the start point here lets the next valve's tube begin under this
                    ' valve's branch.
                    inOutShapeYPositoin = New Belnedex.DrawingObjects.SdoPoint(kvp.Pin.X, iuPin.Y + yBranchUpperPos)
                    index = index + 1
                Next
            Else
                '冷媒分岐器なし
                Dim distance As Double = If(PipeDirection = PipeDirection.Up, 10.0F, 0.0F)
                For Each kvp In newShapeList
                    '一行目
                    If kvp Is newShapeList.First Then
                        ' The first valve is joined from branch 0 directly to the original unit.
                        ' Its suction label sits at the tube's second vertex.
                        Dim tubeShape As Belnedex.DrawingObjects.SdoShape = DrawTube(newPage, addPipeBranchShapeList(index), outShape, New Belnedex.DrawingObjects.SdoPoint(kvp.Pin.X, inOutShapeYPositoin.Y), outShape.Pin)
                        Dim textpoint As Belnedex.DrawingObjects.SdoPoint = New Belnedex.DrawingObjects.SdoPoint(tubeShape.Vertexes.Item(1).X, tubeShape.Vertexes.Item(1).Y + distance)
                        basePoint = If(PipeDirection = PipeDirection.Up, Belnedex.DrawingObjects.SdoShapePinTypes.RightTop, Belnedex.DrawingObjects.SdoShapePinTypes.RightTop)
                        nowX = GetDxInnerTubeInfoText(ts, dxVI, GlobalModule.DxInnerMark.suction1 + index, False, False)
                        Dim newText3 As Belnedex.DrawingObjects.SdoTextShape = DrawText(newPage, ModelLayerName, textpoint, basePoint, nowX, "Arial")
                    ElseIf kvp Is newShapeList.Last Then
                        ' The last valve's tube runs through three points, and its label is placed
                        ' at the third vertex.
                        Dim tubeShape As Belnedex.DrawingObjects.SdoShape = DrawTube(newPage, addPipeBranchShapeList(index - 1), kvp, inOutShapeYPositoin, New Belnedex.DrawingObjects.SdoPoint(kvp.Pin.X, inOutShapeYPositoin.Y), kvp.Pin)
                        Dim textpoint As Belnedex.DrawingObjects.SdoPoint = New Belnedex.DrawingObjects.SdoPoint(tubeShape.Vertexes.Item(2).X, tubeShape.Vertexes.Item(2).Y + distance)
                        basePoint = If(PipeDirection = PipeDirection.Up, Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop, Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop)
                        nowX = GetDxInnerTubeInfoText(ts, dxVI, GlobalModule.DxInnerMark.suction1 + index, False, False)
                        Dim newText1 As Belnedex.DrawingObjects.SdoTextShape = DrawText(newPage, ModelLayerName, textpoint, basePoint, nowX, "Arial")
                    Else
                        ' A middle valve gets a horizontal link labelled with connection index-1
                        ' at its midpoint, plus a vertical tube to the valve with a suction label
                        ' at its second vertex.
                        Dim tubeShape As Belnedex.DrawingObjects.SdoShape = DrawTube(newPage, addPipeBranchShapeList(index - 1), addPipeBranchShapeList(index), inOutShapeYPositoin, New Belnedex.DrawingObjects.SdoPoint(kvp.Pin.X, inOutShapeYPositoin.Y))
                        Dim tubeShape2 As Belnedex.DrawingObjects.SdoShape = DrawTube(newPage, addPipeBranchShapeList(index), kvp, New Belnedex.DrawingObjects.SdoPoint(kvp.Pin.X, inOutShapeYPositoin.Y), kvp.Pin)
                        basePoint = If(PipeDirection = PipeDirection.Up, Belnedex.DrawingObjects.SdoShapePinTypes.LeftBottom, Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop)
                        nowX = GetDxInnerTubeInfoText(ts, dxVI, GlobalModule.DxInnerMark.connection1 + (index - 1), False, True)
                        Dim txtPt As Belnedex.DrawingObjects.SdoPoint = New Belnedex.DrawingObjects.SdoPoint((tubeShape.Vertexes.Item(0).X + tubeShape.Vertexes.Item(1).X) * 0.5, tubeShape.Vertexes.Item(0).Y)
                        Dim newText1 As Belnedex.DrawingObjects.SdoTextShape = DrawText(newPage, ModelLayerName, txtPt, basePoint, nowX, "Arial")
                        Dim textpoint As Belnedex.DrawingObjects.SdoPoint = New Belnedex.DrawingObjects.SdoPoint(tubeShape2.Vertexes.Item(1).X, tubeShape2.Vertexes.Item(1).Y + distance)
                        basePoint = If(PipeDirection = PipeDirection.Up, Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop, Belnedex.DrawingObjects.SdoShapePinTypes.LeftTop)
                        nowX = GetDxInnerTubeInfoText(ts, dxVI, GlobalModule.DxInnerMark.suction1 + index, False, False)
                        Dim createShape1 As Belnedex.DrawingObjects.SdoTextShape = DrawText(newPage, ModelLayerName, textpoint, basePoint, nowX, "Arial")
                    End If
                    inOutShapeYPositoin = New Belnedex.DrawingObjects.SdoPoint(kvp.Pin.X, iuPin.Y + yBranchUpperPos)
                    index = index + 1
                Next
            End If
            '室内機から移動する配管将来的にTerminalを分ける
            If islessThan90 Then
                ' For a unit whose outlet was left or right, only the first tube whose first
                ' out-item is this unit is rerouted. The loop exits after drawing one replacement
                ' tube.
                For Each shapeKvp As KeyValuePair(Of ISystemObject, Belnedex.DrawingObjects.SdoShape) In _sysShapeDic
                    If TypeOf shapeKvp.Key Is Tube AndAlso shapeKvp.Key.OutItems.Count >= 1 AndAlso shapeKvp.Key.OutItems(0) Is dxVI Then
                        Dim piHiTube As Tube = CType(shapeKvp.Key, Tube)
                        Dim tubeShap As Belnedex.DrawingObjects.SdoShape = _sysShapeDic(piHiTube)
                        Dim FirstPointStart As Belnedex.DrawingObjects.SdoPoint = tubeShap.Vertexes.Item(0)
                        Dim firstPointEnd As Belnedex.DrawingObjects.SdoPoint = tubeShap.Vertexes.Item(tubeShap.Vertexes.Count - 1)
                        Dim outShapeIU As Belnedex.DrawingObjects.SdoShape = _sysShapeDic(piHiTube.OutItems(0))
                        Dim firstDistance As Double = GetDistanceSquare(outShapeIU.Pin, FirstPointStart)
                        Dim firstDistanceEnd As Double = GetDistanceSquare(outShapeIU.Pin, firstPointEnd)
                        ' The replacement starts from whichever end of the existing tube is nearer
                        ' the unit's moved pin, compared by squared distance.
                        Dim tubeShapePin As Belnedex.DrawingObjects.SdoPoint = If(firstDistance <= firstDistanceEnd, FirstPointStart, firstPointEnd)
                        If isLeftIU Then
                            ' For a left outlet, the route goes straight to the branch row and
                            ' then along it to the original unit X, ending at branch 0.
                            DrawTube(newPage, Nothing, addPipeBranchShapeList(0), tubeShapePin, New Belnedex.DrawingObjects.SdoPoint(tubeShapePin.X, iuPin.Y + yBranchUpperPos), New Belnedex.DrawingObjects.SdoPoint(iuPin.X, iuPin.Y + yBranchUpperPos))
                            Exit For
                        End If
                        ' For a right outlet, the route drops to 50 from the original pin, crosses
                        ' to the original unit X and then goes to the original pin, with branch 0
                        ' as its end shape.
                        DrawTube(newPage, Nothing, addPipeBranchShapeList(0), tubeShapePin, New Belnedex.DrawingObjects.SdoPoint(tubeShapePin.X, iuPin.Y + 50), New Belnedex.DrawingObjects.SdoPoint(iuPin.X, iuPin.Y + 50), iuPin)
                        Exit For
                    End If
                Next
            End If
        Next

    End Sub

End Class
