' Draws leak-detector markers next to unit shapes on the CAD export page, and picks the DXF symbol
' for ventilators and ERV kits. Each marker is a rectangle sized by _leakDetectorSize and placed
' from the unit shape's Pin, Width and Height plus _leakDetectorDist, with a grouped circle and
' letter on top. Polylines on AbLineLayerName join the markers to the unit, and each carries the
' two-wire mark and an ABStr label. The flags in _drawTargetData decide what is drawn, and
' _sysShapeDic supplies the unit's shape. Because every position comes from the unit shape, that
' shape must already be placed before these methods run.
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports Belnedex.DrawingObjects.BaseCollections
Imports VALVIRIO.SystemDrawing.Model.CadDataExportDrawingPage

Partial Public Class CadDataExportDrawingPage
#Region "定数"
#End Region

#Region "未使用"
    ''' <summary>
    ''' 漏電遮断器っぽいのを追加
    ''' </summary>
    Private Sub AddOptLeakDetector(ByVal unitInfo As ISystemObject)
        'アクセサリーアイコンを表示する場合は描かない
        If _drawTargetData.DrawAccessoryIcon = True Then
            ' When accessory icons are shown this marker set is skipped entirely, before any cast
            ' or shape creation.
            Exit Sub
        End If

        ' The casts are tested in the order indoor unit, flow selector, shutoff valve. If unitInfo
        ' is none of these, all three flags stay False and nothing is drawn.
        Dim uiModel = TryCast(unitInfo, IndoorUnit)
        Dim fsModel = TryCast(unitInfo, FlowSelector) ' 流水スイッチアダプタはフロセレじゃないよ
        Dim svModel = TryCast(unitInfo, ShutoffValve)

        ' isLD is read from the model in every matching branch, while isRC and isBK are only read
        ' when DrawRemoteController and DrawBTKitIcon are on respectively.
        Dim isLD As Boolean = False 'LDとLDIFの兼用
        Dim isRC As Boolean = False 'RCまたはLDと通信ケーブルで接続された遮断器
        Dim isBK As Boolean = False '漏電遮断器リモコンのバッテリーケースを描く

        If uiModel IsNot Nothing Then
            isLD = uiModel.HasLeakDetectorInterface
            If _drawTargetData.DrawRemoteController = True Then
                isRC = uiModel.HasLeakDetector
            End If
            If _drawTargetData.DrawBTKitIcon = True Then
                ' Indoor units use HasBatteryKit, whereas the flow selector and shutoff valve
                ' branches below use HasLDIFBatteryKit.
                isBK = uiModel.HasBatteryKit
            End If
        ElseIf fsModel IsNot Nothing Then
            '流水スイッチアダプタ
            isLD = fsModel.HasLeakDetectorInterface
            If _drawTargetData.DrawRemoteController = True Then
                isRC = fsModel.HasLeakDetector
            End If
            If _drawTargetData.DrawBTKitIcon = True Then
                isBK = fsModel.HasLDIFBatteryKit
            End If
        ElseIf svModel IsNot Nothing Then
            '遮断弁
            isLD = svModel.HasLeakDetectorInterface
            If _drawTargetData.DrawRemoteController = True Then
                isRC = svModel.HasLeakDetector
            End If
            If _drawTargetData.DrawBTKitIcon = True Then
                isBK = svModel.HasLDIFBatteryKit
            End If
        End If
        ' The = comparison binds tighter than OrElse, so this is true when any flag is set. The
        ' "B" marker is only drawn inside the isLD block, so isBK on its own creates no shapes
        ' here.
        If isLD OrElse isRC OrElse isBK = True Then
            Dim us = _sysShapeDic(unitInfo)
            ' A missing shape value leaves the method without drawing anything.
            If us Is Nothing = False Then
                Dim uPage = us.OwnerCollection.Page
                Dim lineDistance As Double = 5

                ' addPoint starts at the unit's Pin, moved left by half its width. Example: Width
                ' 40, Height 60 gives X -15, Y +20 for an indoor unit (same as the base point in
                ' AddLeakDetector), and X -20, Y unchanged for the other types.
                Dim addPoint As New SdoPoint(us.Pin)
                If uiModel IsNot Nothing Then
                    addPoint.X -= ((us.Width / 2) - 5)
                    addPoint.Y += ((us.Height / 2) - 10)
                Else
                    addPoint.X -= (us.Width / 2)
                End If
                ' Holds the marker rectangles in drawing order, so index 0 is the "I" rectangle
                ' when isLD is set and the "L" rectangle otherwise. The connector code below
                ' relies on Count = 2 meaning both were drawn.
                Dim powerLines As New List(Of SdoShape)

                If isLD = True Then
                    '-----------------------------------------------------------------------------
                    '１．電源ケーブルのライン
                    '-----------------------------------------------------------------------------
                    Dim pwLine = uPage.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(_leakDetectorSize.Width, _leakDetectorSize.Height), -1)
                    InitializeShape(pwLine, ModelLayerName)

                    Dim addPoint2 = New SdoPoint(addPoint.X + _leakDetectorDist.X, addPoint.Y + _leakDetectorDist.Y)
                    If _drawTargetData.DrawPowerWire = True Then
                        ' Extra offsets apply only when power wires are drawn. Indoor units drop
                        ' by half the marker height (Height 20 gives Y +10), a multi flow selector
                        ' shifts right by one full width, and a shutoff valve keeps the base
                        ' position.
                        If uiModel IsNot Nothing Then
                            '室外機と室内機
                            addPoint2.Y += (_leakDetectorSize.Height / 2)
                        ElseIf fsModel IsNot Nothing Then
                            '流水スイッチアダプタ
                            If fsModel.Master.IsMulti = True Then
                                '冷凍サイクル系統
                                addPoint2.X += (_leakDetectorSize.Width)
                            End If
                        Else
                            '遮断弁
                        End If
                    Else
                        '表示してるのがリモコンのみ
                    End If
                    ' Every shape here gets Refresh after its Pin or PinType changes, so the new
                    ' geometry takes effect before later code reads Pin or RectRegion.
                    pwLine.Pin = addPoint2
                    pwLine.Refresh()
                    powerLines.Add(pwLine)

                    '-----------------------------------------------------------------------------
                    ' 漏電遮断器I（テキスト）
                    '-----------------------------------------------------------------------------
                    '丸
                    Dim shape1 = uPage.Shapes.AddCircle(pwLine.Pin, lineDistance, uPage.Layers.ItemOfText(ModelLayerName).Key)
                    InitializeShape(shape1, ModelLayerName)
                    shape1.PinType = SdoShapePinTypes.Custom            'Pin固定
                    shape1.Refresh()
                    'テキスト　
                    Dim textShape = uPage.Shapes.AddText(pwLine.Pin, "I", uPage.Layers.ItemOfText(ModelLayerName).Key)
                    textShape.TextFontHeight = 10 'シェイプのサイズを大きくすると文字も一緒に大きくなってしまうので文字のサイズは別で指定
                    InitializeShape(textShape, ModelLayerName)
                    textShape.PinType = SdoShapePinTypes.Custom            'Pin固定
                    textShape.Refresh()
                    '-----------------------------------------------------------------------------
                    '丸とテキストをグループ化
                    '-----------------------------------------------------------------------------
                    Dim group As New SdoShapeList
                    group.Add(shape1)
                    group.Add(textShape)
                    Dim newShape = uPage.Shapes.AddGroup(group, uPage.Layers.ItemOfText(ModelLayerName).Key)
                    newShape.Pin = pwLine.Pin
                    newShape.Refresh()

                    If isBK = True Then
                        '-----------------------------------------------------------------------------
                        '漏電遮断器B（テキスト）
                        '-----------------------------------------------------------------------------
                        Dim circleRadius2 As Double = 3 'テキスト用の丸の半径
                        ' The "B" circle is anchored at the rectangle's RectRegion corner (X1,
                        ' Y2), offset by the radius in X and radius+1 in Y. Example: X1 100, Y2 50
                        ' gives centre (103, 54).
                        Dim circleBPoint As New SdoPoint(pwLine.RectRegion.X1, pwLine.RectRegion.Y2)
                        circleBPoint.Offset(circleRadius2, circleRadius2 + 1)
                        '丸
                        Dim shapeB1 = uPage.Shapes.AddCircle(circleBPoint, circleRadius2, uPage.Layers.ItemOfText(ModelLayerName).Key)
                        InitializeShape(shapeB1, ModelLayerName)
                        shapeB1.PinType = SdoShapePinTypes.Custom            'Pin固定
                        shapeB1.Refresh()
                        'テキスト　
                        Dim textShapeB1 = uPage.Shapes.AddText(circleBPoint, "B", uPage.Layers.ItemOfText(ModelLayerName).Key)
                        ' Font height 6 matches the smaller radius-3 circle, against 10 for the
                        ' radius-5 markers.
                        textShapeB1.TextFontHeight = 6 'シェイプのサイズを大きくすると文字も一緒に大きくなってしまうので文字のサイズは別で指定
                        InitializeShape(textShapeB1, ModelLayerName)
                        textShapeB1.PinType = SdoShapePinTypes.Custom            'Pin固定
                        textShapeB1.Refresh()
                        '-----------------------------------------------------------------------------
                        '丸とテキストをグループ化
                        '-----------------------------------------------------------------------------
                        Dim groupB As New SdoShapeList
                        groupB.Add(shapeB1)
                        groupB.Add(textShapeB1)
                        Dim newShapeB = uPage.Shapes.AddGroup(groupB, uPage.Layers.ItemOfText(ModelLayerName).Key)
                        ' Unlike the other groups, this one is pinned to its own circle's Pin,
                        ' because it sits off the rectangle's centre.
                        newShapeB.Pin = shapeB1.Pin
                        newShapeB.Refresh()

                    End If

                End If

                If isRC = True Then
                    '-----------------------------------------------------------------------------
                    '２．リモコンライン
                    '-----------------------------------------------------------------------------

                    Dim pwLine2 = uPage.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(_leakDetectorSize.Width, _leakDetectorSize.Height), -1)
                    InitializeShape(pwLine2, ModelLayerName)


                    ' Starts from the same point as the "I" rectangle. When that one exists, this
                    ' moves down by the marker height plus 10 so the two stack, and flow selector
                    ' or shutoff valve markers also shift 20 left. Example: Height 20 gives Y +30.
                    Dim addPoint3 = New SdoPoint(addPoint.X + _leakDetectorDist.X, addPoint.Y + _leakDetectorDist.Y)
                    If isLD = True Then
                        '表示上は電源ケーブルのラインはあり
                        addPoint3.Y += (_leakDetectorSize.Height + 10)
                        If fsModel IsNot Nothing OrElse svModel IsNot Nothing Then
                            '流水SWアダプタとフロセレはライン無し
                            addPoint3.X -= 20
                        End If
                    End If

                    pwLine2.Pin = addPoint3
                    pwLine2.Refresh()

                    ' This becomes powerLines(1) when the "I" rectangle was added first, otherwise
                    ' powerLines(0).
                    powerLines.Add(pwLine2)
                    '-----------------------------------------------------------------------------
                    ' 漏電遮断器L（テキスト）
                    '-----------------------------------------------------------------------------
                    '丸
                    Dim shape2 = uPage.Shapes.AddCircle(pwLine2.Pin, lineDistance, uPage.Layers.ItemOfText(ModelLayerName).Key)
                    InitializeShape(shape2, ModelLayerName)
                    shape2.PinType = SdoShapePinTypes.Custom            'Pin固定
                    shape2.Refresh()
                    'テキスト　
                    Dim textShape2 = uPage.Shapes.AddText(pwLine2.Pin, "L", uPage.Layers.ItemOfText(ModelLayerName).Key)
                    textShape2.TextFontHeight = 10 'シェイプのサイズを大きくすると文字も一緒に大きくなってしまうので文字のサイズは別で指定
                    InitializeShape(textShape2, ModelLayerName)
                    textShape2.PinType = SdoShapePinTypes.Custom            'Pin固定
                    textShape2.Refresh()
                    '-----------------------------------------------------------------------------
                    '丸とテキストをグループ化
                    '-----------------------------------------------------------------------------
                    Dim group As New SdoShapeList
                    group.Add(shape2)
                    group.Add(textShape2)
                    Dim newShape = uPage.Shapes.AddGroup(group, uPage.Layers.ItemOfText(ModelLayerName).Key)
                    newShape.Pin = pwLine2.Pin
                    newShape.Refresh()

                End If


                ' Connector lines are drawn only with the remote controller flag on and at least
                ' one marker present.
                If _drawTargetData.DrawRemoteController = True Then
                    If powerLines.Any = True Then
                        If uiModel IsNot Nothing Then
                            '室内機のみ線追加する

                            '表示上の漏電遮断器の四角から線を引く
                            Dim acLine = uPage.Shapes.AddPolyline
                            InitializeShape(acLine, AbLineLayerName)
                            acLine.Vertexes.Add(New SdoPoint(addPoint.X, addPoint.Y))
                            acLine.Vertexes.Add(New SdoPoint(powerLines(0).Pin.X, addPoint.Y))
                            acLine.Vertexes.Add(New SdoPoint(powerLines(0).Pin.X, powerLines(0).Pin.Y - (_leakDetectorSize.Height / 2 + 0)))
                            acLine.Refresh()

                            '-----------------------------------------------------------------------------
                            ' 電源配線のマークを見つける
                            '-----------------------------------------------------------------------------
                            AddMarkForPowerSupplyWiring(acLine, WireTypeKeys.二本, AbLineLayerName)

                            ' The ABStr label goes at the middle of the polyline's longest
                            ' segment, offset +10 in Y.
                            Dim linaPonit = acLine.Vertexes.GetMaxDistanceLine(False).GetMiddlePoint()
                            CType(AddText(uPage, ABStr, AbLineLayerName, New SdoPoint(linaPonit.X, linaPonit.Y + 10), SdoShapePinTypes.Custom, 0.7), SdoShape).Refresh()

                            ' With both markers present, a straight line joins the "L" marker's
                            ' edge at Pin.Y - H/2 to the "I" marker's edge at Pin.Y + H/2.
                            ' Example: "I" Pin.Y 100, H 20, "L" Pin.Y 130 gives a segment from
                            ' 130-10 = 120 to 100+10 = 110, bridging the 10-unit gap.
                            If powerLines.Count = 2 Then
                                '漏電リモコンライン追加の場合だけ
                                Dim acLine2 = uPage.Shapes.AddPolyline
                                InitializeShape(acLine2, AbLineLayerName)
                                acLine2.Vertexes.Add(New SdoPoint(powerLines(1).Pin.X, powerLines(1).Pin.Y - (_leakDetectorSize.Height / 2 + 0)))
                                acLine2.Vertexes.Add(New SdoPoint(powerLines(0).Pin.X, powerLines(0).Pin.Y + (_leakDetectorSize.Height / 2 + 0)))
                                acLine2.Refresh()

                            End If

                        ElseIf fsModel IsNot Nothing OrElse svModel IsNot Nothing Then
                            '流水スイッチアダプタまたは遮断弁
                            If powerLines.Count = 2 Then
                                '漏電リモコンラインのみ追加
                                Dim acLine2 = uPage.Shapes.AddPolyline
                                InitializeShape(acLine2, AbLineLayerName)
                                acLine2.Vertexes.Add(New SdoPoint(powerLines(1).Pin.X, powerLines(1).Pin.Y - (_leakDetectorSize.Height / 2 + 0)))
                                acLine2.Vertexes.Add(New SdoPoint(powerLines(1).Pin.X, powerLines(0).Pin.Y))
                                acLine2.Vertexes.Add(New SdoPoint(powerLines(0).Pin.X - (_leakDetectorSize.Width / 2 + 0), powerLines(0).Pin.Y))
                                acLine2.Refresh()

                                '-----------------------------------------------------------------------------
                                ' 電源配線のマークを見つける
                                '-----------------------------------------------------------------------------
                                AddMarkForPowerSupplyWiring(acLine2, WireTypeKeys.二本, AbLineLayerName)

                                Dim linaPonit = acLine2.Vertexes.GetMaxDistanceLine(False).GetMiddlePoint()
                                ' This label is offset -20 in Y from the longest segment's
                                ' midpoint, the opposite direction from the indoor-unit label.
                                CType(AddText(uPage, ABStr, AbLineLayerName, New SdoPoint(linaPonit.X, linaPonit.Y - 20), SdoShapePinTypes.Custom, 0.7), SdoShape).Refresh()

                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>漏電遮断器を追加します。 </summary>
    Private Sub AddLeakDetector(ByVal unitShape As SdoShape)
        ' Works directly from a placed shape rather than a _sysShapeDic lookup, and always draws
        ' the "L" marker with its connector.
        Dim page = unitShape.OwnerCollection.Page
        Dim lineDistance As Double = 5

        '-----------------------------------------------------------------------------
        '１．「I」などが入っているシェイプを描く
        '-----------------------------------------------------------------------------
        Dim y = unitShape.Pin.Y + (unitShape.Height / 2)
        Dim x = unitShape.Pin.X - (unitShape.Width / 2)
        ' The base point is the left edge +5 and the top (Pin.Y + Height/2) -10, the same corner
        ' AddOptLeakDetector uses for indoor units. Example: Pin (200,100), Width 40, Height 60
        ' gives (185,120).
        Dim basePoint As New SdoPoint(x + 5, y - 10) '高さは無視する

        Dim LDShape As SdoShape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(_leakDetectorSize.Width, _leakDetectorSize.Height), -1)
        InitializeShape(LDShape, ModelLayerName)
        ' The marker is placed only by _leakDetectorDist from the base point, with no
        ' flag-dependent adjustment.
        LDShape.Pin = New SdoPoint(basePoint.X + _leakDetectorDist.X, basePoint.Y + _leakDetectorDist.Y)
        LDShape.Refresh()


        '１−２　丸とテキストをグループ化
        Dim shape1 = page.Shapes.AddCircle(LDShape.Pin, lineDistance, page.Layers.ItemOfText(ModelLayerName).Key)
        InitializeShape(shape1, ModelLayerName)
        shape1.PinType = SdoShapePinTypes.Custom            'Pin固定

        ' The letter drawn here is "L".
        Dim textShape = page.Shapes.AddText(LDShape.Pin, "L", page.Layers.ItemOfText(ModelLayerName).Key)
        textShape.TextFontHeight = 10 'シェイプのサイズを大きくすると文字も一緒に大きくなってしまうので文字のサイズは別で指定
        InitializeShape(textShape, ModelLayerName)
        textShape.PinType = SdoShapePinTypes.Custom            'Pin固定
        ' Both refreshes run after the text exists, so circle and text are updated together before
        ' grouping.
        shape1.Refresh()                                        '更新
        textShape.Refresh()                                     '更新

        '-----------------------------------------------------------------------------
        '丸とテキストをグループ化
        Dim group As New SdoShapeList
        group.Add(shape1)
        group.Add(textShape)
        Dim newShape = page.Shapes.AddGroup(group, page.Layers.ItemOfText(ModelLayerName).Key)
        newShape.Pin = LDShape.Pin
        newShape.Refresh()

        '-----------------------------------------------------------------------------
        '２．漏電遮断器とERVキットをつなぐ「I」を外部入力ラインで接続する
        '-----------------------------------------------------------------------------
        Dim acLine = page.Shapes.AddPolyline
        InitializeShape(acLine, AbLineLayerName)
        acLine.Vertexes.Add(New SdoPoint(basePoint.X, basePoint.Y))
        acLine.Vertexes.Add(New SdoPoint(LDShape.Pin.X, basePoint.Y))
        acLine.Vertexes.Add(New SdoPoint(LDShape.Pin.X, LDShape.Pin.Y - (_leakDetectorSize.Height / 2 + 0)))
        acLine.Refresh()

        ' Wire mark and ABStr label follow the same steps as in AddOptLeakDetector, with the label
        ' offset +10 in Y.
        AddMarkForPowerSupplyWiring(acLine, WireTypeKeys.二本, AbLineLayerName)

        Dim linaPonit = acLine.Vertexes.GetMaxDistanceLine(False).GetMiddlePoint()
        CType(AddText(page, ABStr, AbLineLayerName, New SdoPoint(linaPonit.X, linaPonit.Y + 10), SdoShapePinTypes.Custom, 0.7), SdoShape).Refresh()
    End Sub

    ''' <summary>
    ''' Handles outdoor units, placing the "L" marker to the left of the unit with a single straight
    ''' connector.
    ''' </summary>
    Private Sub AddOuLeakDetector(ByVal ou As OutdoorUnit)
        ' An outdoor unit with no placed shape is skipped, since its position is needed for every
        ' coordinate below.
        If _sysShapeDic.ContainsKey(ou) = False Then Exit Sub 'あり得ない

        Dim us = _sysShapeDic(ou)
        Dim page = us.OwnerCollection.Page
        Dim lineDistance As Double = 5

        '-----------------------------------------------------------------------------
        '１．「I」などが入っているシェイプを描く
        '-----------------------------------------------------------------------------
        Dim y = us.Pin.Y + (us.Height / 2)
        Dim x = us.Pin.X - (us.Width / 2)
        ' The base point sits on the left edge, 12 below the top, with no X inset.
        Dim basePoint As New SdoPoint(x, y - 12) '高さは無視する

        Dim LDShape As SdoShape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(_leakDetectorSize.Width, _leakDetectorSize.Height), -1)
        InitializeShape(LDShape, ModelLayerName)
        ' The marker sits 30 left of the base point at the same Y, not at the _leakDetectorDist
        ' offset. Example: base (180,118) gives Pin (150,118).
        LDShape.Pin = New SdoPoint(basePoint.X - 30, basePoint.Y) 'ERVの時と同じ位置だとズレる
        LDShape.Refresh()


        '１−２　丸とテキストをグループ化
        Dim shape1 = page.Shapes.AddCircle(LDShape.Pin, lineDistance, page.Layers.ItemOfText(ModelLayerName).Key)
        InitializeShape(shape1, ModelLayerName)
        shape1.PinType = SdoShapePinTypes.Custom            'Pin固定

        Dim textShape = page.Shapes.AddText(LDShape.Pin, "L", page.Layers.ItemOfText(ModelLayerName).Key)
        textShape.TextFontHeight = 10 'シェイプのサイズを大きくすると文字も一緒に大きくなってしまうので文字のサイズは別で指定
        InitializeShape(textShape, ModelLayerName)
        textShape.PinType = SdoShapePinTypes.Custom            'Pin固定
        shape1.Refresh()                                        '更新
        textShape.Refresh()                                     '更新

        '-----------------------------------------------------------------------------
        '丸とテキストをグループ化
        Dim group As New SdoShapeList
        group.Add(shape1)
        group.Add(textShape)
        Dim newShape = page.Shapes.AddGroup(group, page.Layers.ItemOfText(ModelLayerName).Key)
        newShape.Pin = LDShape.Pin
        newShape.Refresh()

        '-----------------------------------------------------------------------------
        '２．漏電遮断器と室外機を外部入力ラインで接続する
        '-----------------------------------------------------------------------------
        Dim acLine = page.Shapes.AddPolyline
        InitializeShape(acLine, AbLineLayerName)
        acLine.Vertexes.Add(New SdoPoint(basePoint.X, basePoint.Y))
        ' The two-vertex line runs horizontally from the base point to the marker's right edge.
        ' Example: Width 20 and Pin.X 150 ends at 160, a 20-unit segment.
        acLine.Vertexes.Add(New SdoPoint(LDShape.Pin.X + _leakDetectorSize.Width / 2, LDShape.Pin.Y)) '漏電の丁度真ん中から出る
        acLine.Refresh()

        AddMarkForPowerSupplyWiring(acLine, WireTypeKeys.二本, AbLineLayerName)

        Dim linaPonit = acLine.Vertexes.GetMaxDistanceLine(False).GetMiddlePoint()
        ' With only one segment, the label midpoint is the centre of that horizontal line, offset
        ' +10 in Y.
        CType(AddText(page, ABStr, AbLineLayerName, New SdoPoint(linaPonit.X, linaPonit.Y + 10), SdoShapePinTypes.Custom, 0.7), SdoShape).Refresh()
    End Sub

    ''' <summary>換気扇を追加します。 </summary>
    Private Function AddVentilator(ByVal page As SdoPage, ByVal ts As TubingSystem, ByVal vt As Ventilator) As SdoShape
        Dim shapes As New SdoShapeList
        ' ShowTopView selects the floor drawing name (CadNameFloor) over the system drawing name
        ' (CadNameSys).
        Dim useLineShape = ts.Document.Properties.ShowTopView

        Dim cadName As String = vt.Master.CadNameSys
        If useLineShape Then
            cadName = vt.Master.CadNameFloor
        End If
        ' The fallback to MasterDivision triggers when the chosen name is empty. It picks the same
        ' kind of name, so a Master with only a system name still falls back in top view.
        If cadName.Length = 0 Then
            cadName = vt.MasterDivision.CadNameSys
            If useLineShape Then
                cadName = vt.MasterDivision.CadNameFloor
            End If
        End If

        ' The symbol is loaded from the DXF name at vt.Shape on the indoor unit layer, and the
        ' created shape is returned.
        Return AddDxfFileShape(page, vt.Shape, cadName, IndoorUnitLayerName, 0, 0)
    End Function

    ''' <summary>ERVキットを追加します。 </summary>
    Private Function AddERVKit(ByVal page As SdoPage, ByVal ts As TubingSystem, ByVal erv As ERVKit) As SdoShape
        Dim shapes As New SdoShapeList
        ' Uses the same name selection as AddVentilator: floor name in top view, system name
        ' otherwise.
        Dim useLineShape = ts.Document.Properties.ShowTopView

        Dim cadName As String = erv.Master.CadNameSys
        If useLineShape Then
            cadName = erv.Master.CadNameFloor
        End If
        ' An empty name from Master falls back to MasterDivision, using the same floor or system
        ' choice.
        If cadName.Length = 0 Then
            cadName = erv.MasterDivision.CadNameSys
            If useLineShape Then
                cadName = erv.MasterDivision.CadNameFloor
            End If
        End If

        ' Inserts the ERV kit's DXF symbol at erv.Shape on the indoor unit layer and returns it.
        Return AddDxfFileShape(page, erv.Shape, cadName, IndoorUnitLayerName, 0, 0)
    End Function
#End Region


#Region "メンバ"

#End Region

End Class
