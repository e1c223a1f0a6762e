' Draws refrigerant pipes as polylines on an SdoPage, labels each pipe with its length, equivalent
' length and tubing size, builds the bent routes for pipes that wrap to another row, and creates
' closed outlines for Y and T branch symbols. GetNewLineList keeps four per-page cursors (left X,
' right X, center Y, bottom Y) in dictionaries, seeds them the first time a page appears and
' shifts them after each call, so successive wrapped routes on one page nest instead of
' overlapping. CreateTube adds the vertices, refreshes the polyline, optionally calls AddTubeText,
' and records the polyline in sysShapeDic, the same dictionary GetNewLineList reads shape widths
' from. AddTubeText chooses a label position from the object types on either side of the pipe,
' falls back to a horizontal segment, then nudges the label until it touches no other text shape.
Option Strict On

Imports Belnedex.DrawingObjects

Partial Public Class CadDataExportPage

    ''' <summary>
    ''' Spacing step for wrapped routes: the X cursors advance by this much per wrap, and the
    ''' first-wrap bottom row is shifted by twice this per count in _newLinePageDic.
    ''' </summary>
    Private Const _intervals As Integer = 12

#Region "Sdo図形用メンバー"

#End Region

    '図面設定

#Region "綴り改行生成用"

    ''' <summary>
    ''' 図形解析時の改行用点列の生成
    ''' </summary>
    Private Function GetNewLineList(ByVal page As SdoPage, ByVal nowPt As SdoPoint, ByVal nextPt As SdoPoint, _
                                    ByVal nextItem As CadUnitLinkTree.CadNode, _
                                    ByVal sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape)) As List(Of SdoPoint)

        Dim newPointList As New List(Of SdoPoint)

        Dim nowPageNo As Integer = GetNowRow(nowPt.Y)
        Dim nextPageNo As Integer = GetNowRow(nextPt.Y)

        ' Each cursor is seeded only when the page has no entry yet, so later calls on the same
        ' page continue from the values advanced at the end of earlier calls.
        If _newLineRowLeftTempXDic.ContainsKey(page) = False Then _newLineRowLeftTempXDic.Add(page, ConstructionParam.PipeStartX)
        If _newLineRowRightTempXDic.ContainsKey(page) = False Then _newLineRowRightTempXDic.Add(page, ConstructionParam.PipeRightStartX + _intervals)
        If _newLineRowCenterTempYDic.ContainsKey(page) = False Then _newLineRowCenterTempYDic.Add(page, 2770 - ConstructionParam.NewLineHeight - 24)
        ' The bottom seed reads _newLinePageDic(page), so that dictionary must already hold the
        ' page; each unit of its value lowers the seed by 24, e.g. a value of 1 gives 2770 -
        ' BranchStartHeight2 + 12 - 24.
        If _newLineRowBottomTempYDic.ContainsKey(page) = False Then _newLineRowBottomTempYDic.Add(page, 2770 - ConstructionParam.BranchStartHeight2 + _intervals - (_newLinePageDic(page) * CadDataExportPage._intervals * 2))

        ' Local copies are taken before the cursors are advanced at the end, so this route uses
        ' the current cursor values while the next route gets shifted ones.
        Dim tempXR As Integer = _newLineRowRightTempXDic(page)
        Dim tempXL As Integer = _newLineRowLeftTempXDic(page)
        Dim tempYC As Integer = _newLineRowCenterTempYDic(page)
        Dim tempYB As Integer = _newLineRowBottomTempYDic(page)

        ' Every route starts at nowPt; the segments that follow are orthogonal, since each new
        ' point keeps either the X or the Y of the one before it.
        newPointList.Add(nowPt)

        If nextItem.ObjectType = ObjectTypeKeys.室内機 Then
            '次が室内機だった場合

            '改行せず、管を左右からひっくり返して接続
            ' ┓
            ' ┃
            ' ┃ ┏
            ' ┃ ┃
            ' ┃ B
            ' ┃
            ' ┃
            ' ┣━━━━━━┓
            ' ┃      ┛
            ' ┃
            ' ┃
            ' ┃
            ' ┛

            newPointList.Add(New SdoPoint(tempXR, nowPt.Y))
            ' The route runs along nowPt's row to the right cursor, over to the center line, back
            ' to the left cursor, then down to the bottom row.
            newPointList.Add(New SdoPoint(tempXR, tempYC))
            newPointList.Add(New SdoPoint(tempXL, tempYC))
            newPointList.Add(New SdoPoint(tempXL, tempYB))
            ' The final approach stops 12 units plus half the target shape's width to the left of
            ' nextPt, e.g. nextPt.X 500 and width 40 give X 468; nextItem must already have a
            ' shape in sysShapeDic or the lookup throws.
            newPointList.Add(New SdoPoint(nextPt.X - _intervals - (sysShapeDic(nextItem).Width / 2), tempYB))

            newPointList.Add(New SdoPoint(nextPt.X - _intervals - (sysShapeDic(nextItem).Width / 2), nextPt.Y))
            newPointList.Add(nextPt)

        Else

            ' Compares the bottom cursor with the target's Y, matching the existing comment's
            ' sense of a target that sits higher; that case still goes through the center and
            ' bottom rows before CreateTubePoint bends toward a point 12 units left of nextPt.
            If tempYB > nextPt.Y Then
                '改行先が高くなるなら改行せず、管を左右からひっくり返して接続
                newPointList.Add(New SdoPoint(tempXR, nowPt.Y))
                newPointList.Add(New SdoPoint(tempXR, tempYC))
                newPointList.Add(New SdoPoint(tempXL, tempYC))
                newPointList.AddRange(CreateTubePoint(New SdoPoint(tempXL, tempYB), True, New SdoPoint(nextPt.X - _intervals, nextPt.Y), False))
                newPointList.Add(nextPt)

            Else
                '通常の改行接続

                ' ┓
                ' ┃
                ' ┃ ┏━━━┓
                ' ┃ ┃   ┃
                ' ┃ B   ┣━━B
                ' ┃     ┃
                ' ┃     ┃
                ' ┣━━━┛
                ' ┃
                ' ┃
                ' ┃
                ' ┛

                newPointList.Add(New SdoPoint(tempXR, nowPt.Y))
                newPointList.Add(New SdoPoint(tempXR, tempYC))
                ' Normal wrap: after the right cursor and center line, CreateTubePoint supplies
                ' the remaining bends from the left cursor on the center line to nextPt.
                newPointList.AddRange(CreateTubePoint(New SdoPoint(tempXL, tempYC), False, nextPt, True))

            End If

            ' Only the non-室内機 paths move the bottom cursor to the target's Y, so the next wrap on
            ' this page is measured from the last target row; the 室内機 path keeps its bottom cursor
            ' and only gets the +24 below.
            _newLineRowBottomTempYDic(page) = CInt(nextPt.Y)
        End If

        _newLineRowRightTempXDic(page) += _intervals
        _newLineRowLeftTempXDic(page) += _intervals
        _newLineRowCenterTempYDic(page) -= 24
        _newLineRowBottomTempYDic(page) += 24

        Return newPointList

    End Function

#End Region


#Region "管描画"

    Private Function CreateTube(ByVal page As SdoPage, ByVal sdoPointList As List(Of SdoPoint), _
                                ByVal tubeList As List(Of CadUnitLinkTree.CadNode), _
                                ByVal sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape), _
                                ByVal isNewLine As Boolean, Optional ByVal isAddText As Boolean = True) As SdoPolylineShape

        ' The polyline is created on the given page and put on the refrigerant pipe layer before
        ' any vertex is added.
        Dim polylineShape As SdoPolylineShape = page.Shapes.AddPolyline(-1)
        InitializeShape(polylineShape, RefrigerantPipeLayerName)
        For Each vertexPoint As SdoPoint In sdoPointList
            polylineShape.Vertexes.Add(vertexPoint)
        Next

        ' Refresh runs after all vertices are in place and before AddTubeText reads Vertexes and
        ' RectRegion from this polyline.
        polylineShape.Refresh()

        If isAddText Then
            AddTubeText(polylineShape, sdoPointList, tubeList, isNewLine)
        End If

        ' Only the first node in tubeList is registered, and an existing entry is never replaced,
        ' so the first shape drawn for a node stays in the dictionary.
        If tubeList IsNot Nothing AndAlso 0 < tubeList.Count Then
            If sysShapeDic.ContainsKey(tubeList(0)) = False Then sysShapeDic.Add(tubeList(0), polylineShape)
        End If

        Return polylineShape
    End Function

    Private Sub AddTubeText(ByVal polylineShape As SdoPolylineShape, ByVal sdoPointList As List(Of SdoPoint), _
                            ByVal tubeList As List(Of CadUnitLinkTree.CadNode), ByVal isNewLine As Boolean)

        ' No label is made when there is no tube node, when the first node's object is not a Tube,
        ' or when the node lacks a neighbour on either side; the later OutItems(0) and InItems(0)
        ' reads rely on this check.
        If tubeList Is Nothing OrElse tubeList.Count <= 0 Then
            Exit Sub
        End If

        Dim tubeNode As CadUnitLinkTree.CadNode = tubeList(0)
        Dim targetTube As Tube = TryCast(tubeNode.SystemObject, Tube)
        If targetTube Is Nothing Then Exit Sub

        If tubeNode.OutItems.Count <= 0 OrElse tubeNode.InItems.Count <= 0 Then Exit Sub

        Dim pipeLength As Double = 0
        Dim tubingEqLength As Double = 0

        ' Tubes flagged IsOuConnect report their own Length and EquivalentLength; any other tube
        ' asks Connection for the length between its neighbours, with False for plain length and
        ' True for equivalent length.
        If targetTube.IsOuConnect Then
            pipeLength = CDbl(targetTube.Length)
            tubingEqLength = CDbl(targetTube.EquivalentLength)
        Else
            Dim outNode As ISystemObject = tubeNode.OutItems(0).SystemObject
            ' A 分岐菅 neighbour is replaced by the riser found for its key, if any, so the length
            ' query runs between the riser and the other end.
            If outNode.ObjectType = ObjectTypeKeys.分岐菅 Then
                Dim outRiser As ISystemObject = _systemItem.Risers.SearchRiserFromBranch(outNode.Key)
                If outRiser IsNot Nothing Then outNode = outRiser
            End If
            Dim inNode As ISystemObject = tubeNode.InItems(0).SystemObject
            If inNode.ObjectType = ObjectTypeKeys.分岐菅 Then
                Dim inRiser As ISystemObject = _systemItem.Risers.SearchRiserFromBranch(inNode.Key)
                If inRiser IsNot Nothing Then inNode = inRiser
            End If
            pipeLength = CDbl(_systemItem.Connection.GetTopConnectedTubeLength(outNode, inNode, False, Nothing))
            tubingEqLength = CDbl(_systemItem.Connection.GetTopConnectedTubeLength(outNode, inNode, True, Nothing))
        End If


        Dim pipeLengthText As String = ""
        Dim offsetPt As SdoPoint = New SdoPoint(0, 0)

        ' The text is assembled as length, then "(equivalent length)" only when that length is
        ' positive, then a line break for new-line pipes or two spaces otherwise, then the merged
        ' size text; with ShowPipeLength off only the separator and size remain.
        If _systemItem.Document.Properties.ShowPipeLength Then
            pipeLengthText = _systemItem.Document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, CDec(pipeLength), False, False)
            If _systemItem.Document.Properties.ShowEquivalentLength AndAlso 0 < tubingEqLength Then
                ' With DiagramTypes 1, a new-line tube running from 電磁弁 to 室内機 gets a break before
                ' the equivalent length and an offset of (12, -10), which only the 室内機 placement
                ' below applies.
                If ConstructionParam.DiagramTypes = 1 Then
                    If isNewLine Then
                        '電磁弁と改行に挟まれた管は上にずらす
                        If tubeNode.InItems(0).ObjectType = ObjectTypeKeys.電磁弁 AndAlso tubeNode.OutItems(0).ObjectType = ObjectTypeKeys.室内機 Then
                            pipeLengthText &= Chr(13) + Chr(10)
                            offsetPt.X = 12
                            offsetPt.Y = -10
                        End If
                    End If
                End If

                pipeLengthText &= "(" & _systemItem.Document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, CDec(tubingEqLength), False, False) & ")"
            End If
        End If

        If isNewLine Then
            pipeLengthText &= Chr(13) + Chr(10)
        Else
            pipeLengthText &= "  "
        End If

        pipeLengthText &= targetTube.GetTubingSizeMergedText("-")

        ' The text is created at the origin and refreshed so its Width and Height can feed the pin
        ' arithmetic that follows.
        Dim resultTextShape As SdoTextShape = polylineShape.OwnerCollection.Page.Shapes.AddText(0, 0, pipeLengthText, -1)
        InitializeShape(resultTextShape, PipeSizeLayerName)
        resultTextShape.TextFontName = _textFontName
        resultTextShape.TextFontHeight = 13
        resultTextShape.Refresh()

        Dim pinPt As New SdoPoint
        Dim roomText As Boolean = False
        Dim isSingleFSOut As Boolean = False

        '単フロースイッチがOut側にある場合 フロースイッチ接続管を参照する
        If tubeNode.OutItems.Count > 0 AndAlso tubeNode.OutItems(0).ObjectType = ObjectTypeKeys.室内機 AndAlso isSingleFSOut = False Then

            If tubeNode.InItems.Count > 0 Then
                If GetIsSingleFS(tubeNode.InItems(0)) OrElse tubeNode.InItems(0).ObjectType = ObjectTypeKeys.シャットオフバルブ Then
                    Dim flowMaxLine As SdoLine = polylineShape.Vertexes.GetMaxDistanceLine(False)
                    Dim flowCenter As SdoPoint = flowMaxLine.GetMiddlePoint()

                    '材料接続管の座標(折れ曲がったポイントごとの線分)のリストの作成
                    Dim upLine As New SdoLine(polylineShape.Vertexes.Item(0), polylineShape.Vertexes.Item(polylineShape.Vertexes.Count - 1))
                    Dim upCenter As SdoPoint = upLine.GetMiddlePoint()

                    ' X is the right edge of the first-to-last vertex box, less half the indoor
                    ' unit width and half the text width plus 12, e.g. edge 800, unit width 100,
                    ' text width 60 gives 708 before the offset.
                    pinPt.X = upLine.ToRectRegion.X2 - (_inDoorUnitSize.Width / 2) - (resultTextShape.Width / 2 + 12) + offsetPt.X
                    pinPt.Y = upLine.P2.Y + 10 + offsetPt.Y

                    resultTextShape.PinType = SdoShapePinTypes.LeftTop
                    resultTextShape.Pin = pinPt
                    resultTextShape.Angle = 0
                    resultTextShape.Refresh()

                    roomText = True
                End If
            End If

            If roomText = False Then

                ' Fallback for a 室内機 out side: the pin sits 220 past the last vertex's Y, moved 10
                ' in X when the system has exactly one indoor unit; for IMS systems it switches to
                ' a RightBottom pin at (P2.X - 10, P2.Y + 160).
                Dim maxLine As SdoLine = polylineShape.Vertexes.GetMaxDistanceLine(False)
                Dim centerPt As SdoPoint = maxLine.GetMiddlePoint()

                Dim upLine As New SdoLine(polylineShape.Vertexes.Item(0), polylineShape.Vertexes.Item(polylineShape.Vertexes.Count - 1))
                Dim upCenter As SdoPoint = upLine.GetMiddlePoint()
                pinPt.X = upLine.P2.X
                pinPt.Y = upLine.P2.Y + 220
                If _systemItem.IndoorUnits.Count = 1 Then
                    pinPt.X += 10
                End If

                resultTextShape.PinType = SdoShapePinTypes.LeftTop
                If _systemItem.IsIMS Then
                    pinPt.X = upLine.P2.X - 10
                    pinPt.Y = upLine.P2.Y + 160
                    resultTextShape.PinType = SdoShapePinTypes.RightBottom
                End If

                resultTextShape.Pin = pinPt
                resultTextShape.Angle = 0
                resultTextShape.Refresh()

                roomText = True
            End If

        ElseIf tubeNode.InItems.Count > 0 AndAlso tubeNode.InItems(0).ObjectType = ObjectTypeKeys.室外機 Then

            ' Case two: an outdoor-side (室外機) in neighbour centers the label on the right edge of
            ' the route's box, at a Y derived from the outdoor unit start height and half the unit
            ' height.
            Dim flowMaxLine As SdoLine = polylineShape.Vertexes.GetMaxDistanceLine(False)
            Dim flowCenter As SdoPoint = flowMaxLine.GetMiddlePoint()

            Dim upLine As New SdoLine(polylineShape.Vertexes.Item(0), polylineShape.Vertexes.Item(polylineShape.Vertexes.Count - 1))
            Dim upCenter As SdoPoint = upLine.GetMiddlePoint()

            pinPt.X = upLine.ToRectRegion.X2 - (resultTextShape.Width / 2)
            If isSingleFSOut Then
                pinPt.Y = 2770 - ConstructionParam.OutDoorUnitStartHeight - (_outDoorUnitSize.Height / 2) - 40
            Else
                pinPt.Y = 2770 - ConstructionParam.OutDoorUnitStartHeight - (_outDoorUnitSize.Height / 2) - 50
            End If

            resultTextShape.PinType = SdoShapePinTypes.CenterBottom
            resultTextShape.Pin = pinPt
            resultTextShape.Angle = 0
            resultTextShape.Refresh()

            roomText = True

        Else

            If tubeNode.OutItems.Count > 0 Then
                '単フロースイッチがIN側にある場合 フロースイッチ接続管を参照する
                If GetIsSingleFS(tubeNode.OutItems(0)) OrElse tubeNode.OutItems(0).ObjectType = ObjectTypeKeys.シャットオフバルブ Then

                    ' Case three looks past the switch or valve on the out side to the next
                    ' non-tube items and places the label only when the first of them is 室内機.
                    Dim nonTubeItems As List(Of CadUnitLinkTree.CadNode) = CadUnitLinkTree.GetNonTubeOutItemList(tubeNode.OutItems(0))

                    If nonTubeItems.Count > 0 AndAlso nonTubeItems(0).ObjectType = ObjectTypeKeys.室内機 Then

                        Dim flowMaxLine As SdoLine = polylineShape.Vertexes.GetMaxDistanceLine(False)
                        Dim flowCenter As SdoPoint = flowMaxLine.GetMiddlePoint()

                        '材料接続管の座標(折れ曲がったポイントごとの線分)のリストの作成
                        Dim upLine As New SdoLine(polylineShape.Vertexes.Item(0), polylineShape.Vertexes.Item(polylineShape.Vertexes.Count - 1))
                        Dim upCenter As SdoPoint = upLine.GetMiddlePoint()

                        ' X is the last vertex less half the indoor unit width and half the text
                        ' width, e.g. vertex 600, unit width 100, text width 60 gives 520; Y is
                        ' 138 past the end.
                        pinPt.X = polylineShape.Vertexes.Item(polylineShape.Vertexes.Count - 1).X - CDbl(_inDoorUnitSize.Width / 2) - (resultTextShape.Width / 2)
                        pinPt.Y = upLine.P2.Y + 138

                        resultTextShape.PinType = SdoShapePinTypes.LeftTop
                        resultTextShape.Pin = pinPt
                        resultTextShape.Angle = 0
                        resultTextShape.Refresh()

                        roomText = True
                    End If
                End If
            End If
        End If

        ' Reaching here means no case above placed the label; from now on roomText means the label
        ' still needs moving.
        If roomText = False Then

            Dim sPointIndex As Integer = 0
            Dim sPointLastIndex As Integer = 0
            Dim sPointAddIndex As Integer = 0

            If isSingleFSOut Then
                sPointIndex = 0
                sPointLastIndex = sdoPointList.Count - 2
                sPointAddIndex = 1
            Else
                ' Walks from the last point back to index 1, pairing each point with its
                ' predecessor, so the horizontal segment nearest the route's end is found first.
                sPointIndex = sdoPointList.Count - 1
                sPointLastIndex = 1
                sPointAddIndex = -1
            End If

            Dim nowRowNo As Integer = GetNowRow(sdoPointList(sPointIndex).Y)

            Dim indoorUnitStartHeight As Integer = 2770 - ConstructionParam.IndoorUnitStartHeight
            Dim branchStartHeight As Integer = CInt(2770 - ConstructionParam.BranchStartHeight + 6)
            ' Row 2 switches both reference heights to their second-row parameters.
            If nowRowNo = 2 Then
                indoorUnitStartHeight = 2770 - ConstructionParam.IndoorUnitStartHeight2
                branchStartHeight = CInt(2770 - ConstructionParam.BranchStartHeight2 + 6)
            End If

            Dim maxDistanceCenterPoint As New SdoPoint

            For i As Integer = sPointIndex To sPointLastIndex Step sPointAddIndex

                ' The first segment whose two ends share a Y is used, and the loop leaves after
                ' handling it.
                If sdoPointList(i + sPointAddIndex).Y = sdoPointList(i).Y Then
                    '長辺のうちのY座標が横並びの辺を見つける

                    Dim maxLine As New SdoLine(sdoPointList(i + sPointAddIndex), sdoPointList(i))

                    'XY座標が重なる点を見つける
                    maxDistanceCenterPoint = maxLine.GetMiddlePoint()
                    Dim radian As Double = SdoMath.Degrees(maxLine.GetAngle())

                    ' A segment angled between 45 and 135 or 225 and 315 degrees centers the text
                    ' on its midpoint; any other angle offsets Y by half the text height plus 1.
                    If (45 < radian AndAlso radian < 135) OrElse (225 < radian AndAlso radian < 315) Then

                        pinPt.X = maxDistanceCenterPoint.X - (resultTextShape.Width / 2)
                        pinPt.Y = maxDistanceCenterPoint.Y

                    Else

                        '室内機の接続なら、長辺の90度より小さい辺の近くに移動
                        If _systemItem.OuConnectTubes.Contains(targetTube) Then
                            ' For a tube in OuConnectTubes the text is shifted toward P1, the
                            ' earlier point of the pair, by half its width instead of centering on
                            ' the midpoint.
                            pinPt.X = maxLine.P1.X + (resultTextShape.Width / 2)
                        Else
                            pinPt.X = maxDistanceCenterPoint.X
                        End If
                        pinPt.Y = maxDistanceCenterPoint.Y + (resultTextShape.Height / 2) + 1

                    End If

                    resultTextShape.PinType = SdoShapePinTypes.CenterBottom
                    resultTextShape.Pin = pinPt
                    resultTextShape.Angle = 0
                    resultTextShape.Refresh()

                    ' A segment shorter than half the text width marks the label for moving
                    ' without checking overlaps.
                    If Math.Abs(maxLine.P1.X - maxLine.P2.X) < resultTextShape.Width / 2 Then
                        roomText = True
                        Exit For
                    End If

                    '他のテキストと重なっていないか
                    For Each page_Shape As SdoShape In polylineShape.OwnerCollection.Page.Shapes

                        ' The overlap test compares the label's rectangle with every other text
                        ' shape on the page through RectContactRect.
                        If page_Shape IsNot resultTextShape AndAlso
                            TypeOf page_Shape Is SdoTextShape AndAlso
                            SdoTools.RectContactRect(resultTextShape.RectRegion, page_Shape.RectRegion) = True Then

                            roomText = True
                            Exit For

                        End If

                    Next

                    Exit For
                End If
            Next

            'サイズ分調整

            Dim moodRoomX As Integer = -100
            Dim moodRoomY As Integer = -50


            If tubeNode.InItems.Count > 0 Then

                ' Default first nudge is (-100, -50); a single flow switch on the in side or a
                ' シャットオフバルブ on the out side uses (_pointLength, -100) instead.
                If GetIsSingleFS(tubeNode.InItems(0)) OrElse tubeNode.OutItems(0).ObjectType = ObjectTypeKeys.シャットオフバルブ Then

                    moodRoomX = _pointLength
                    moodRoomY = -100

                End If
            End If


            Dim loopCnt As Integer = 0

            '入り組んだ場合のエラー  エラーでもいいので10回で抜ける
            While roomText = True AndAlso loopCnt < 10

                resultTextShape.PinType = SdoShapePinTypes.CenterBottom
                resultTextShape.Pin = New SdoPoint(resultTextShape.Pin.X + moodRoomX, resultTextShape.Pin.Y + moodRoomY)
                moodRoomX = 0
                moodRoomY = CInt(-1 * resultTextShape.RectRegion.Height)
                resultTextShape.Refresh()

                roomText = False

                '他のテキストと重なっていないか
                For Each page_Shape As SdoShape In polylineShape.OwnerCollection.Page.Shapes

                    If page_Shape IsNot resultTextShape AndAlso
                            TypeOf page_Shape Is SdoTextShape AndAlso
                            SdoTools.RectContactRect(resultTextShape.RectRegion, page_Shape.RectRegion) = True Then


                        roomText = True
                        Exit For

                    End If

                Next

                '角度リセット
                If roomText = False Then
                    resultTextShape.Angle = 0
                    resultTextShape.TextDrawerLineDraw = True
                    resultTextShape.TextDrawerLineWidth = 0.1F
                    resultTextShape.TextDrawerLinePrintWidth.Items.Clear()
                    resultTextShape.TextDrawerLinePoints = New SdoPointCollection
                    resultTextShape.TextDrawerLinePoints.Add(maxDistanceCenterPoint)
                    resultTextShape.Refresh()
                End If

                loopCnt += 1
            End While

        End If

    End Sub

    ''' <summary>
    ''' 長辺のテキストを中央に配置する
    ''' </summary>
    Private Sub AddTubeTextLongSideCenter(ByVal polylineShape As SdoPolylineShape, ByVal sdoPointList As List(Of SdoPoint), _
                                          ByVal tubeList As List(Of CadUnitLinkTree.CadNode), ByVal isNewLine As Boolean)

        ' Same guards as AddTubeText, but lengths always come from Connection between the
        ' neighbours, with no IsOuConnect case and no line break.
        If tubeList Is Nothing OrElse tubeList.Count <= 0 Then
            Exit Sub
        End If

        Dim tubeNode As CadUnitLinkTree.CadNode = tubeList(0)
        Dim targetTube As Tube = TryCast(tubeNode.SystemObject, Tube)
        If targetTube Is Nothing Then Exit Sub

        If tubeNode.OutItems.Count <= 0 OrElse tubeNode.InItems.Count <= 0 Then Exit Sub

        'パーツ→パーツの管があるか確認
        'パスの検索
        Dim outNode As ISystemObject = tubeNode.OutItems(0).SystemObject
        If outNode.ObjectType = ObjectTypeKeys.分岐菅 Then
            Dim outRiser As ISystemObject = _systemItem.Risers.SearchRiserFromBranch(outNode.Key)
            If outRiser IsNot Nothing Then outNode = outRiser
        End If

        Dim inNode As ISystemObject = tubeNode.InItems(0).SystemObject
        If inNode.ObjectType = ObjectTypeKeys.分岐菅 Then
            Dim inRiser As ISystemObject = _systemItem.Risers.SearchRiserFromBranch(inNode.Key)
            If inRiser IsNot Nothing Then inNode = inRiser
        End If


        Dim pipeLength As Double = CDbl(_systemItem.Connection.GetTopConnectedTubeLength(outNode, inNode, False, Nothing))
        Dim tubingEqLength As Double = CDbl(_systemItem.Connection.GetTopConnectedTubeLength(outNode, inNode, True, Nothing))

        Dim pipeLengthText As String = ""

        If _systemItem.Document.Properties.ShowPipeLength Then
            pipeLengthText = _systemItem.Document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, CDec(pipeLength), False, False)
            If _systemItem.Document.Properties.ShowEquivalentLength AndAlso 0 < tubingEqLength Then
                pipeLengthText &= "(" & _systemItem.Document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, CDec(tubingEqLength), False, False) & ")"
            End If
        End If

        pipeLengthText &= "  "

        pipeLengthText &= targetTube.GetTubingSizeMergedText("-")

        Dim resultTextShape As SdoTextShape = polylineShape.OwnerCollection.Page.Shapes.AddText(0, 0, pipeLengthText, -1)
        InitializeShape(resultTextShape, PipeSizeLayerName)
        resultTextShape.TextFontName = _textFontName
        resultTextShape.TextFontHeight = 13
        resultTextShape.Refresh()

        Dim sPointIndex As Integer = 0
        ' Pairs point i with i + 1 up to Count - 2, keeping both indexes in range; the route needs
        ' at least two points.
        Dim sPointLastIndex As Integer = sdoPointList.Count - 2
        Dim sPointAddIndex As Integer = 1

        Dim maxDistance As Double = 0
        Dim maxDistanceIndex As Integer = 0

        For i As Integer = sPointIndex To sPointLastIndex Step sPointAddIndex
            ' Picks the longest horizontal segment by squared length; dy is zero, so this is dx
            ' squared, and strict < keeps the first of equal lengths.
            If sdoPointList(i + sPointAddIndex).Y = sdoPointList(i).Y Then
                '長辺のうちのY座標が横並びの辺を見つける

                'XY座標が重なる点を見つける
                Dim distance As Double = (sdoPointList(i + sPointAddIndex).X - sdoPointList(i).X) ^ 2 + (sdoPointList(i + sPointAddIndex).Y - sdoPointList(i).Y) ^ 2
                If maxDistance < distance Then
                    maxDistance = distance
                    maxDistanceIndex = i
                End If

            End If
        Next

        ' Example: points (0,0), (100,0), (100,50), (300,50) score 10000 and 40000, so index 2
        ' wins, the midpoint is (200,50) and the pin goes to (200,60); with no horizontal segment,
        ' index 0 pairs points 1 and 0.
        Dim maxDistanceLine As New SdoLine(sdoPointList(maxDistanceIndex + sPointAddIndex), sdoPointList(maxDistanceIndex))
        Dim maxDistanceCenterPoint As SdoPoint = maxDistanceLine.GetMiddlePoint()
        maxDistanceCenterPoint.Y += 10

        resultTextShape.PinType = SdoShapePinTypes.CenterBottom
        resultTextShape.Pin = maxDistanceCenterPoint
        resultTextShape.Angle = 0
        resultTextShape.Refresh()

    End Sub

    ''' <summary>
    ''' Yブランチ図形作成
    ''' </summary>
    Private Function CreateYBranch(ByVal page As SdoPage) As SdoShape
        ' Builds a closed triangle in shape-local coordinates: (W,0), (W,-H) and (0,-6), from the
        ' Y branch size.
        Dim newShape As SdoPolylineShape = page.Shapes.AddRightAnglePolylineShape(-1)
        InitializeShape(newShape, BranchLayerName)
        newShape.Vertexes.Add(New SdoPoint(_YbranchSize.Width, 0))
        newShape.Vertexes.Add(New SdoPoint(_YbranchSize.Width, -_YbranchSize.Height))
        newShape.Vertexes.Add(New SdoPoint(0, -6))

        newShape.Closed = True

        newShape.Refresh()
        Return newShape
    End Function

    ''' <summary>
    ''' Tブランチ図形作成
    ''' </summary>
    Private Function CreateTBranch(ByVal page As SdoPage) As SdoShape
        ' Builds a closed eight-vertex outline: a full-width body from Y -6 to -H over a foot 6
        ' units narrower at each side between Y 0 and -6, e.g. width 40 gives a foot from X 6 to
        ' 34.
        Dim newShape As SdoPolylineShape = page.Shapes.AddRightAnglePolylineShape(-1)
        InitializeShape(newShape, BranchLayerName)
        newShape.Vertexes.Add(New SdoPoint(6, 0))
        newShape.Vertexes.Add(New SdoPoint(6, -6))
        newShape.Vertexes.Add(New SdoPoint(0, -6))
        newShape.Vertexes.Add(New SdoPoint(0, -_TbranchSize.Height))
        newShape.Vertexes.Add(New SdoPoint(_TbranchSize.Width, -_TbranchSize.Height))
        newShape.Vertexes.Add(New SdoPoint(_TbranchSize.Width, -6))
        newShape.Vertexes.Add(New SdoPoint(_TbranchSize.Width - 6, -6))
        newShape.Vertexes.Add(New SdoPoint(_TbranchSize.Width - 6, 0))

        newShape.Closed = True

        newShape.Refresh()

        Return newShape
    End Function

#End Region

End Class
