' Reworks an exported drawing page so that FlexAir stand indoor units holding more than one
' sub-unit have room to be drawn as a stack of unit shapes. DrawFlexAirStandUnit first shifts
' shapes in _sysShapeDic and _subShapeDic. Each shape or tube vertex is shifted by _titleHeight
' for every distinct unit row in faManyUnitList that lies at a greater Y. Shapes get their shift
' from GetOffsetYForFlexAirDrawMultiUnit, and polylines get it from a per-vertex row-crossing
' test. Indoor and outdoor units are shifted only after every other shape, and indoor-unit shifts
' are kept in a local dictionary that the final step reads. Each stand accepted by
' IsUnitSizeMoveFlexAirIU is then resized, relocated, given extra unit shapes with name labels,
' and passed to the branch, header, control-wire and power-wire drawing methods.
Option Strict Off
Option Explicit On

Imports ST.Common
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.GlobalModule



Partial Public Class CadDataExportDrawingPage



    ''' <summary>
    ''' トップラインから最初の分岐までのデフォルト高さ
    ''' </summary>
    Private Const _defaultTopToFirstBranchOffsetY As Double = 150.0
    ''' <summary>
    ''' 分岐Y自体が上に高い時 += 分岐タンク基準のオフセットY
    ''' </summary>
    Private Const _defaultTopToFirstBranchUpPipeAddOffsetY As Double = 70.0

#Region "メンバー変数"

#End Region

    ''' <summary>
    ''' Returns how many units before target in faManyUnitList share its exact Pin.Y, so 0 marks the
    ''' first unit of each row in list order; returns -1 when target is not in the list. Example:
    ''' units with Y 500, 500, 800 give indexes 0, 1, 0.
    ''' </summary>
    Private Function GetIndexFlexAirSameVertical(faManyUnitList As List(Of IndoorUnit), target As IndoorUnit) As Integer
        Dim result As Integer = 0
        For Each faManyUnit As IndoorUnit In faManyUnitList
            If faManyUnit.Shape.Pin.Y = target.Shape.Pin.Y Then
                If faManyUnit Is target Then
                    Return result
                Else
                    result += 1
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' True only for a FlexAir stand holding two or more FlexAir units; single-unit stands keep
    ''' their normal size and are not restacked by DrawFlexAirStandUnit.
    ''' </summary>
    Private Function IsUnitSizeMoveFlexAirIU(iu As IndoorUnit) As Boolean
        If iu.IsFlexAirStand = False Then
            Return False
        ElseIf iu.FlexAirUnits.Count <= 1 Then
            Return False
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' Builds a shape from the CAD file name registered for divKey in
    ''' FixedDatas.IndoorUnitDivisions, using its DETAIL block, adds a copy to the page's model
    ''' layer, and returns the shape built from the file.
    ''' </summary>
    Private Function AddIndoorUnitPicFile(ByVal page As Belnedex.DrawingObjects.SdoPage, ByVal divKey As Integer) As Belnedex.DrawingObjects.SdoShape
        Dim fileName = FixedDatas.IndoorUnitDivisions(divKey).CadNameSys
        Dim shape As Belnedex.DrawingObjects.SdoShape = _unitDxfManager.CreateUnitShapeFromFileName(fileName, "DETAIL")
        Dim shapeList As New Belnedex.DrawingObjects.SdoShapeList
        Try
            page.Shapes.AddShapeCopy(shape, page.Layers.ItemOfText(ModelLayerName), Nothing, True)
        Catch ex As Exception
            Throw
        End Try
        Return shape
    End Function


    ''' <summary>
    ''' Builds the size label of an internal FlexAir tube as liquid diameter, a slash, then suction
    ''' diameter, both formatted by FixedDatas.GetPipeDiameterText for the tubing system's document.
    ''' </summary>
    Private Function GetFlexAirInnerTubeInfoText(ts As TubingSystem, tube As IndoorUnit.FlexAirTube, cl As Boolean) As String


        Dim basetext As String = ""
        Dim pipeTubeLengthDisplayText As String = ""
        Dim pipeRoughLengthText As String = ""
        Dim lengthUnitText As String = ""

        pipeRoughLengthText = ts.Document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.Length, tube.Length, False, False) '1225.2
        lengthUnitText = ts.Document.UnitSetting.GetUnitText(PhysicalUnitType.Length, False) 'mm



        Dim suctionDiameterText = FixedDatas.GetPipeDiameterText(ts.Document, tube.SuctionSize, True)
        Dim liquidDiameterText = FixedDatas.GetPipeDiameterText(ts.Document, tube.LiquidSize, True)


        ' The show-length flag comes from _systemItem.Document, while conversion above uses
        ' ts.Document. With length 1225.2 and unit mm, cl True puts the diameters on a new line
        ' after 1225.2mm, and cl False puts a space between them.
        If _systemItem.Document.Properties.ShowPipeLength Then
            If cl Then
                basetext = pipeRoughLengthText + lengthUnitText + vbCrLf + liquidDiameterText + " / " + suctionDiameterText
            Else
                basetext = pipeRoughLengthText + lengthUnitText + " " + liquidDiameterText + " / " + suctionDiameterText
            End If
        Else
            basetext = liquidDiameterText + " / " + suctionDiameterText
        End If
        Return basetext

    End Function

    ''' <summary>
    ''' Returns _titleHeight times the number of distinct unit X values at or below checkUnitX; the
    ''' dictionary keeps one entry per X, so units sharing a column count once. Example: units at X
    ''' 100, 100, 300 with checkUnitX 200 give one column, so one _titleHeight. An empty list gives
    ''' 0.
    ''' </summary>
    Private Function GetOffsetXForFlexAirDrawMultiUnit(faManyUnitList As List(Of IndoorUnit), checkUnitX As Integer) As Integer
        Dim result As Integer = 0
        Dim xyoffsetDic As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)

        For Each iutemp As IndoorUnit In faManyUnitList
            Dim x As Integer = iutemp.Shape.Pin.X
            Dim offset As Integer = _titleHeight
            If Not xyoffsetDic.ContainsKey(x) Then

                xyoffsetDic.Add(x, offset)
            End If
        Next

        For Each pair As KeyValuePair(Of Integer, Integer) In xyoffsetDic
            If pair.Key <= checkUnitX Then
                result += pair.Value
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Same rule on Y: _titleHeight times the number of distinct unit rows whose Y is at least
    ''' checkUnitY. Callers pass a shape's Y plus 1, so the row the shape sits on is excluded. With
    ''' rows at 500 and 800, a shape at 500 checks 501 and shifts by one _titleHeight, while a shape
    ''' at 800 checks 801 and does not move.
    ''' </summary>
    Private Function GetOffsetYForFlexAirDrawMultiUnit(faManyUnitList As List(Of IndoorUnit), checkUnitY As Integer) As Integer
        Dim result As Integer = 0
        Dim xyoffsetDic As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)

        For Each iutemp As IndoorUnit In faManyUnitList
            Dim y As Integer = iutemp.Shape.Pin.Y
            Dim offset As Integer = _titleHeight
            If Not xyoffsetDic.ContainsKey(y) Then
                xyoffsetDic.Add(y, offset)
            End If
        Next

        For Each pair As KeyValuePair(Of Integer, Integer) In xyoffsetDic
            If pair.Key >= checkUnitY Then
                result += pair.Value
            End If
        Next

        Return result
    End Function


    ''' <summary>
    ''' Every stand that passes IsUnitSizeMoveFlexAirIU must have a shape in _sysShapeDic. The shift
    ''' passes must finish before the final loop, which places the stacked units from each stand's
    ''' already shifted pin.
    ''' </summary>
    Private Sub DrawFlexAirStandUnit(ByRef newpage As Belnedex.DrawingObjects.SdoPage,
                                     ts As TubingSystem,
                                     faManyUnitList As List(Of IndoorUnit),
                                     floorKey As Integer)
        ' Y shift applied to each indoor unit. The first pass excludes unit types and the second
        ' pass takes only them, so each key is added at most once.
        Dim anotherSysShapeMoveOffsetDic As Dictionary(Of ISystemObject, Double) = New Dictionary(Of ISystemObject, Double)

        For Each sysAndShape As KeyValuePair(Of ISystemObject, Belnedex.DrawingObjects.SdoShape) In _sysShapeDic
            Dim tmpx As Integer
            Dim tmpshape As Belnedex.DrawingObjects.SdoShape
            Dim moveoffsety As Integer
            ' Tubes, control wires and power wires are shifted vertex by vertex instead of by pin.
            If (TypeOf sysAndShape.Value Is Belnedex.DrawingObjects.SdoPolylineShape AndAlso
                sysAndShape.Key.ObjectType = ObjectTypeKeys.配管 AndAlso TypeOf sysAndShape.Key Is Tube) OrElse
                (sysAndShape.Key.ObjectType = ObjectTypeKeys.操作配線 AndAlso TypeOf sysAndShape.Key Is ControlWire) OrElse
                (sysAndShape.Key.ObjectType = ObjectTypeKeys.電源配線 AndAlso TypeOf sysAndShape.Key Is PowerWire) Then
                Dim drawpoints() As Belnedex.DrawingObjects.SdoPoint = sysAndShape.Value.Vertexes.Item
                Dim moveLineOffsetDiccy As Dictionary(Of Integer, Double) = New Dictionary(Of Integer, Double)
                Dim moved As Double

                ' Snaps the first vertex Y to a multiple of 10 for the crossing tests. It is
                ' rounded, then floored when the next vertex has a greater Y and raised when the
                ' next vertex has a smaller Y; an equal Y keeps the rounded value. Example: 123.4
                ' rounds to 123, then becomes 120 before a higher vertex or 130 before a lower
                ' one. At least two vertices are needed.
                moved = Math.Round(drawpoints(0).Y, 0)
                If moved Mod 10 <> 0 Then
                    Dim movedtemp As Integer = Math.Floor(moved / 10)
                    If drawpoints(0).Y < drawpoints(1).Y Then
                        moved = movedtemp * 10
                    ElseIf drawpoints(0).Y > drawpoints(1).Y Then
                        moved = (movedtemp + 1) * 10
                    End If
                End If

                ' Same snapping for the last vertex, judged against the vertex before it.
                Dim lastIndex = sysAndShape.Value.Vertexes.Count - 1
                Dim lastMoved As Double
                lastMoved = Math.Round(drawpoints(lastIndex).Y, 0)
                If lastMoved Mod 10 <> 0 Then
                    Dim movedtemp As Integer = Math.Floor(lastMoved / 10)
                    If drawpoints(lastIndex).Y < drawpoints(lastIndex - 1).Y Then
                        lastMoved = movedtemp * 10
                    ElseIf drawpoints(lastIndex).Y > drawpoints(lastIndex - 1).Y Then
                        lastMoved = (movedtemp + 1) * 10
                    End If
                End If

                Dim drawop1 As Boolean = False
                Dim op1offset As Integer = 0

                Dim drawop2 As Boolean = False
                Dim op2offset As Integer = 0

                ' drawop1 marks a tube that ends at one indoor unit (not a restacked stand) or
                ' riser whose outgoing pipe points down. op1offset then holds the end connection
                ' condition, which decides below which vertex is protected from shifting.
                If sysAndShape.Key.OutItems.Count = 1 Then
                    Dim outObjiu As IndoorUnit = TryCast(sysAndShape.Key.OutItems(0), IndoorUnit)
                    If outObjiu IsNot Nothing Then
                        If outObjiu.MasterDivision IsNot Nothing Then
                            If Not IsUnitSizeMoveFlexAirIU(outObjiu) Then
                                If GetIndoorUnitOutPipeDir(outObjiu) = PipeDirection.Down Then
                                    drawop1 = True
                                    op1offset = GetTubeLastToConnectCondition(sysAndShape.Key)
                                End If
                            End If
                        End If
                    End If
                    Dim outObjRiser As Riser = TryCast(sysAndShape.Key.OutItems(0), Riser)
                    If outObjRiser IsNot Nothing Then
                        If GetRiserOutPipeDir(outObjRiser) = PipeDirection.Down Then
                            drawop1 = True
                            op1offset = GetTubeLastToConnectCondition(sysAndShape.Key)
                        End If
                    End If
                End If


                ' drawop2 applies the same check to the start of the tube, for a single outdoor
                ' unit or riser feeding it.
                If sysAndShape.Key.InItems.Count = 1 Then
                    Dim inObjou As OutdoorUnit = TryCast(sysAndShape.Key.InItems(0), OutdoorUnit)
                    If inObjou IsNot Nothing Then
                        If inObjou.MasterDivision IsNot Nothing Then
                            If GetOutdoorUnitOutPipeDir(inObjou) = PipeDirection.Down Then
                                drawop2 = True
                                op2offset = GetTubeStartToConnectCondition(sysAndShape.Key)
                            End If
                        End If
                    End If
                    Dim inObjRiser As Riser = TryCast(sysAndShape.Key.InItems(0), Riser)
                    If inObjRiser IsNot Nothing Then
                        If GetRiserOutPipeDir(inObjRiser) = PipeDirection.Down Then
                            drawop2 = True
                            op2offset = GetTubeStartToConnectCondition(sysAndShape.Key)
                        End If
                    End If
                End If

                ' The snapped Y values are used only during the crossing tests below; the original
                ' values are restored before the offsets are applied.
                Dim firstY = drawpoints(0).Y
                drawpoints(0).Y = moved

                Dim lastY = drawpoints(lastIndex).Y
                drawpoints(lastIndex).Y = lastMoved


                ' Only the first unit of each Y row (index 0) is processed, so a row adds at most
                ' one _titleHeight per vertex however many units share it.
                For Each faManyUnit As IndoorUnit In faManyUnitList
                    Dim index As Integer = GetIndexFlexAirSameVertical(faManyUnitList, faManyUnit)
                    If index = 0 Then
                        ' useoo1 is set when the tube's end object sits on this row, comparing
                        ' rounded Y values.
                        Dim useoo1 As Boolean = False
                        If drawop1 Then
                            Dim outobj = TryCast(sysAndShape.Key.OutItems(0), IndoorUnit)
                            If outobj IsNot Nothing Then
                                Dim tankY = Math.Round(faManyUnit.Shape.Pin.Y)
                                Dim lineOutY = Math.Round(outobj.Shape.Pin.Y)
                                If tankY = lineOutY Then
                                    useoo1 = True
                                End If
                            End If

                            Dim outobjriser = TryCast(sysAndShape.Key.OutItems(0), Riser)
                            If outobjriser IsNot Nothing Then
                                Dim tankY = Math.Round(faManyUnit.Shape.Pin.Y)
                                Dim lineOutY = Math.Round(outobjriser.Shape.Pin.Y)
                                If tankY = lineOutY Then
                                    useoo1 = True
                                End If
                            End If
                        End If

                        ' useoo2 does the same for the tube's start object.
                        Dim useoo2 As Boolean = False
                        If drawop2 Then
                            Dim outobj = TryCast(sysAndShape.Key.InItems(0), OutdoorUnit)
                            If outobj IsNot Nothing Then
                                Dim tankY = Math.Round(faManyUnit.Shape.Pin.Y)
                                Dim lineOutY = Math.Round(outobj.Shape.Pin.Y)
                                If tankY = lineOutY Then
                                    useoo2 = True
                                End If
                            End If

                            Dim outobjriser = TryCast(sysAndShape.Key.InItems(0), Riser)
                            If outobjriser IsNot Nothing Then
                                Dim tankY = Math.Round(faManyUnit.Shape.Pin.Y)
                                Dim lineOutY = Math.Round(outobjriser.Shape.Pin.Y)
                                If tankY = lineOutY Then
                                    useoo2 = True
                                End If
                            End If
                        End If

                        ' The 5-unit tolerance means a vertex whose Y is within 5 below the row Y
                        ' counts as on the row and is not shifted.
                        Dim tmpoffsetY As Integer = _titleHeight
                        Dim needAdd As Boolean = False
                        ' A start below the row shifts vertex 0, unless the tube connects on this
                        ' row to an end or start object whose condition is 0. needAdd is set
                        ' either way, so the following vertices keep being shifted until the line
                        ' crosses the row.
                        If drawpoints(0).Y + 5 < faManyUnit.Shape.Pin.Y Then
                            If (Not useoo1) OrElse op1offset <> 0 Then
                                If (Not useoo2) OrElse op2offset <> 0 Then
                                    '分岐管、ユーザー手動の設定を優先します。　ユニット接続時
                                    If moveLineOffsetDiccy.ContainsKey(0) Then
                                        moveLineOffsetDiccy(0) += tmpoffsetY
                                    Else
                                        moveLineOffsetDiccy.Add(0, tmpoffsetY)
                                    End If
                                End If
                            End If
                            needAdd = True
                        End If

                        ' While needAdd holds, each vertex gets tmpoffsetY. When the connected
                        ' object on this row has condition 1, the last vertex is skipped entirely
                        ' and stays in place.
                        For li = 1 To lastIndex
                            If useoo1 AndAlso op1offset = 1 AndAlso li = lastIndex Then
                                Continue For
                            End If
                            If useoo2 AndAlso op2offset = 1 AndAlso li = lastIndex Then
                                Continue For
                            End If

                            If needAdd Then
                                If moveLineOffsetDiccy.ContainsKey(li) Then
                                    moveLineOffsetDiccy(li) += tmpoffsetY
                                Else
                                    moveLineOffsetDiccy.Add(li, tmpoffsetY)
                                End If
                            End If

                            ' A segment lying wholly on one side of the row changes nothing. A
                            ' crossing segment adds _titleHeight to its end vertex when it heads
                            ' to a smaller Y, or subtracts it when it heads to a greater Y, and
                            ' then flips needAdd. Example: with row Y 500 and vertices at 100,
                            ' 100, 900, 900, vertices 0 and 1 get _titleHeight, and vertex 2 gets
                            ' it added and then subtracted, so only the vertices below the row
                            ' move.
                            If drawpoints(li - 1).Y + 5 < faManyUnit.Shape.Pin.Y AndAlso drawpoints(li).Y + 5 < faManyUnit.Shape.Pin.Y Then

                            ElseIf drawpoints(li - 1).Y + 5 >= faManyUnit.Shape.Pin.Y AndAlso drawpoints(li).Y + 5 >= faManyUnit.Shape.Pin.Y Then

                            Else
                                Dim addTmpOffset As Integer = _titleHeight
                                If drawpoints(li).Y > drawpoints(li - 1).Y Then
                                    addTmpOffset = -1 * addTmpOffset
                                End If
                                If moveLineOffsetDiccy.ContainsKey(li) Then
                                    moveLineOffsetDiccy(li) += addTmpOffset
                                Else
                                    moveLineOffsetDiccy.Add(li, addTmpOffset)
                                End If
                                tmpoffsetY = addTmpOffset
                                needAdd = Not needAdd
                            End If
                        Next
                    End If
                Next


                drawpoints(0).Y = firstY
                drawpoints(lastIndex).Y = lastY

                ' Offsets are subtracted, so a vertex lying below N rows ends N times _titleHeight
                ' lower. This matches the shift GetOffsetYForFlexAirDrawMultiUnit gives other
                ' shapes.
                For Each kvp As KeyValuePair(Of Integer, Double) In moveLineOffsetDiccy
                    drawpoints(kvp.Key).Y -= kvp.Value
                Next
                sysAndShape.Value.Vertexes.Clear()

                ' Rebuilding stops at the first zero point, so any vertices after it are dropped
                ' from the line.
                For i = 0 To lastIndex
                    'ブイポイントで0の場合まだセットすると後実寸落とす
                    If drawpoints(i).IsZero Then
                        Exit For
                    End If
                    sysAndShape.Value.Vertexes.Add(drawpoints(i))
                Next

                sysAndShape.Value.Refresh()
            ElseIf TypeOf sysAndShape.Key Is OutdoorUnit OrElse TypeOf sysAndShape.Key Is IndoorUnit Then
            Else
                ' Other shapes are measured from their own Y plus 1, or from the Y plus 1 of a
                ' shape held in their Tag. Units move only in the next pass, so a Tag pointing at
                ' a unit shape still reads the unit's unshifted Y.
                tmpx = sysAndShape.Value.Pin.Y + 1
                tmpshape = TryCast(sysAndShape.Value.Tag, Belnedex.DrawingObjects.SdoShape)
                If tmpshape IsNot Nothing Then
                    tmpx = tmpshape.Pin.Y + 1
                End If

                moveoffsety = GetOffsetYForFlexAirDrawMultiUnit(faManyUnitList, tmpx)
                sysAndShape.Value.Pin = New Belnedex.DrawingObjects.SdoPoint(sysAndShape.Value.Pin.X, sysAndShape.Value.Pin.Y - moveoffsety)
                ' Recorded for the restacking step at the end.
                If sysAndShape.Key.ObjectType = ObjectTypeKeys.室内機 Then
                    anotherSysShapeMoveOffsetDic.Add(sysAndShape.Key, moveoffsety)
                End If
                sysAndShape.Value.Refresh()
            End If
        Next

        ' Second pass moves outdoor and indoor units with the same rule, after every shape that
        ' may measure itself from them through Tag.
        For Each sysAndShape As KeyValuePair(Of ISystemObject, Belnedex.DrawingObjects.SdoShape) In _sysShapeDic
            If TypeOf sysAndShape.Key Is OutdoorUnit OrElse TypeOf sysAndShape.Key Is IndoorUnit Then
                Dim tmpx As Integer = sysAndShape.Value.Pin.Y + 1
                Dim tmpshape = TryCast(sysAndShape.Value.Tag, Belnedex.DrawingObjects.SdoShape)
                If tmpshape IsNot Nothing Then
                    tmpx = tmpshape.Pin.Y + 1
                End If

                Dim moveoffsety = GetOffsetYForFlexAirDrawMultiUnit(faManyUnitList, tmpx)
                sysAndShape.Value.Pin = New Belnedex.DrawingObjects.SdoPoint(sysAndShape.Value.Pin.X, sysAndShape.Value.Pin.Y - moveoffsety)
                ' The final loop looks up this entry for every restacked stand, so such a stand
                ' needs the 室内機 object type or that dictionary lookup throws.
                If sysAndShape.Key.ObjectType = ObjectTypeKeys.室内機 Then
                    anotherSysShapeMoveOffsetDic.Add(sysAndShape.Key, moveoffsety)
                End If
                sysAndShape.Value.Refresh()
            End If
        Next

        ' Sub shapes are measured from their stored reference point rather than from their current
        ' pin.
        For Each sysAndShape As KeyValuePair(Of Belnedex.DrawingObjects.SdoShape, Belnedex.DrawingObjects.SdoPoint) In _subShapeDic
            Dim tmpx As Integer = sysAndShape.Value.Y + 1

            Dim moveoffsety = GetOffsetYForFlexAirDrawMultiUnit(faManyUnitList, tmpx)
            sysAndShape.Key.Pin = New Belnedex.DrawingObjects.SdoPoint(sysAndShape.Key.Pin.X, sysAndShape.Key.Pin.Y - moveoffsety)
        Next

        For Each faManyUnit As IndoorUnit In faManyUnitList
            If IsUnitSizeMoveFlexAirIU(faManyUnit) Then
                Dim uncshape = _sysShapeDic(faManyUnit)
                Dim pipeConnectInfo = New PipeConnectData(faManyUnit)
                ' Reference point for everything stacked below: the stand's pin X, and its pin Y
                ' plus half the shape height.
                Dim basefirstpoint = New Belnedex.DrawingObjects.SdoPoint(uncshape.Pin.X, uncshape.Pin.Y + uncshape.Height * 0.5)

                ' Copy of the shifted pin taken before relocation; it is stored as AfterPin and is
                ' the anchor for the control and power wires.
                Dim lastpin As Belnedex.DrawingObjects.SdoPoint = New Belnedex.DrawingObjects.SdoPoint(uncshape.Pin)
                If _drawDetailData.ContainsKey(faManyUnit) Then
                    _drawDetailData(faManyUnit).AfterPin = lastpin
                End If

                Dim branchoffsetx As Double = 0
                ' The 150 top-to-first-branch default also serves as the X shift of the stacked
                ' units.
                branchoffsetx = _defaultTopToFirstBranchOffsetY
                Dim useBranchoffsety As Double = 0


                ' Step between stacked units: -35 per unit for an up pipe, +35 for a down pipe,
                ' and 0 otherwise.
                If pipeConnectInfo.upDownPipeDir = PipeDirection.Up Then
                    useBranchoffsety = -35
                ElseIf pipeConnectInfo.upDownPipeDir = PipeDirection.Down Then
                    useBranchoffsety = 35
                End If

                Dim branchoffsety As Double
                ' Drop from the reference point to the first unit: 150, or 220 when the stand's
                ' outgoing pipe points down.
                branchoffsety = _defaultTopToFirstBranchOffsetY
                If pipeConnectInfo.outIUPipeDir = PipeDirection.Down Then
                    branchoffsety += _defaultTopToFirstBranchUpPipeAddOffsetY
                End If

                Dim oldpoint = uncshape.Pin

                ' The stand's own shape becomes the first unit: it is resized to _unitSize, moved
                ' 150 in X, and placed at the reference Y minus the drop.
                uncshape.Width = _unitSize.Width
                uncshape.Height = _unitSize.Height
                uncshape.Pin = New Belnedex.DrawingObjects.SdoPoint(uncshape.Pin.X + branchoffsetx, basefirstpoint.Y - branchoffsety)
                uncshape.Refresh()

                Dim tmpunitCount = faManyUnit.FlexAirUnits.Count
                Dim tmpunitOffsetYBase = anotherSysShapeMoveOffsetDic(faManyUnit)
                Dim tmpiunitcurrenty As Double

                Dim unitshapelist As List(Of Belnedex.DrawingObjects.SdoShape) = New List(Of Belnedex.DrawingObjects.SdoShape)
                ' Unit shapes in FlexAir unit order, starting with the stand's shape; the branch,
                ' header and wire methods all receive this list.
                unitshapelist.Add(_sysShapeDic(faManyUnit))

                Dim MarginX As Double = branchoffsetx
                Dim MarginY As Double = 0
                Dim faUnitnameString As String

                faUnitnameString = faManyUnit.FlexAirUnits.Item(FlexAirUnitPos.Unit1).Name
                Dim faUnitname As Belnedex.DrawingObjects.SdoTextShape
                ' The name label is centered over the unit's X, placed with a CenterTop pin, then
                ' switched to CenterMiddle before Refresh.
                faUnitname = DrawText(newpage, ModelLayerName, New Belnedex.DrawingObjects.SdoPoint(basefirstpoint.X + MarginX + _unitSize.Width * 0.5, basefirstpoint.Y - branchoffsety), Belnedex.DrawingObjects.SdoShapePinTypes.CenterTop, faUnitnameString,
                                                   "Arial")
                faUnitname.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.CenterMiddle
                faUnitname.Refresh()

                ' Units 2 to N get new shapes at minus the drop plus (index - 1) times the step.
                ' With drop 150 and a down pipe, unit 2 sits at -115 and unit 3 at -80; with an up
                ' pipe they sit at -185 and -220.
                For faUnitIndex = 2 To tmpunitCount
                    MarginY = branchoffsety * -1 + (faUnitIndex - 1) * useBranchoffsety
                    Dim tmpiunitshape = AddIndoorUnit(newpage, ts, faManyUnit, 0, 0)
                    ' X is offset from the new shape's own pin, while Y is set from the reference
                    ' point.
                    tmpiunitshape.Pin = New Belnedex.DrawingObjects.SdoPoint(tmpiunitshape.Pin.X + MarginX, basefirstpoint.Y + MarginY)
                    tmpiunitshape.Width = _unitSize.Width
                    tmpiunitshape.Height = _unitSize.Height
                    tmpiunitshape.Refresh()
                    unitshapelist.Add(tmpiunitshape)

                    faUnitnameString = faManyUnit.FlexAirUnits.Item(faUnitIndex).Name

                    Dim faUnitname2 As Belnedex.DrawingObjects.SdoTextShape

                    faUnitname2 = DrawText(newpage, ModelLayerName, New Belnedex.DrawingObjects.SdoPoint(basefirstpoint.X + MarginX + _unitSize.Width * 0.5, basefirstpoint.Y + MarginY), Belnedex.DrawingObjects.SdoShapePinTypes.CenterBottom, faUnitnameString,
                                                       "Arial")
                    faUnitname2.PinType = Belnedex.DrawingObjects.SdoShapePinTypes.CenterMiddle
                    faUnitname2.Refresh()
                Next

                ' Both header variants share one drawing method; any other branch kind draws no
                ' internal piping.
                If _drawTargetData.DrawPipe Then
                    Select Case faManyUnit.FlexAirUseBranch
                        Case FlexAirInternalBranch.BranchY
                            DrawFlexAirStandUnitBranch(newpage, ts, faManyUnit, unitshapelist, basefirstpoint, pipeConnectInfo)
                        Case FlexAirInternalBranch.Header4way
                            DrawFlexAirStandUnitHeader(newpage, ts, faManyUnit, unitshapelist, basefirstpoint, pipeConnectInfo)
                        Case FlexAirInternalBranch.Header8way
                            DrawFlexAirStandUnitHeader(newpage, ts, faManyUnit, unitshapelist, basefirstpoint, pipeConnectInfo)
                    End Select
                End If

                ' Wires start from lastpin, the stand's position before the relocation above.
                If _drawTargetData.DrawControlWire Then
                    DrawFlexAirStandControlWire(newpage, ts, faManyUnit, lastpin, unitshapelist)
                End If
                If _drawTargetData.DrawPowerWire Then
                    DrawFlexAirStandPowerWire(newpage, ts, faManyUnit, lastpin, unitshapelist)
                End If
            End If
        Next

    End Sub

End Class
