' Splits tube and wire polylines where another line's open end lands partway along them, tidies
' their vertexes, sets the stacking order of image, riser and comment shapes, and creates and sets
' up drawing pages. CollectPolygonShapes_PowerWire wraps CollectPolygonShapesProc_PowerWire and,
' for a building with floors, runs it once per floor by switching the shared ActiveFloor. This
' works because every layer lookup goes through ConvertToActiveFloorLayerKey, which follows the
' active floor. The procedure calls SplitSdoPolyline_PowerWire repeatedly, and each call cuts one
' polyline in two and carries wire type, style, floor and layer over to the new piece.
Imports Belnedex.DrawingObjects
Imports Belnedex.DrawingObjects.BaseCollections

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "配管実田追加"
    Public Sub CollectPolygonShapes_PowerWire(ByVal shapes As SdoShapeCollection, ByVal checkShapeList As List(Of SdoShape), ByVal layerKey As GlobalModule.ReservedLayerKeys, Optional ByVal inputMode As GlobalModule.InputModeTypes = GlobalModule.InputModeTypes.None)
        ' Returns before any layer or floor state is touched, so a system whose Text is "Central
        ' Controls" gets no splitting and no vertex cleanup.
        If Text = "Central Controls" Then Return ' ★★★クローン(Central Controls)用処理
        ' A building with at least one floor is processed floor by floor; otherwise, including an
        ' empty Floors, the procedure runs once against whatever floor is active.
        If FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso Floors.Any Then
            ' コネクタの開始点、終了点を判定する処理の都合上、
            ' 基準レイヤのVisibleをonにする必要がある。
            Dim visibleOrg1 As Boolean = SdoPage.Layers(ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.圧力損失計算基準)).Visible
            ' The flags read here come from the entry floor's layers, because
            ' ConvertToActiveFloorLayerKey resolves against the current ActiveFloor; they are
            ' written back only after ActiveFloor is restored, so the same two layers receive
            ' them.
            SdoPage.Layers(ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.圧力損失計算基準)).Visible = False
            Dim visibleOrg2 As Boolean = SdoPage.Layers(ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.電源配線ID16)).Visible
            SdoPage.Layers(ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.電源配線ID16)).Visible = False


            ' ActiveFloor is shared state read by the procedure and by every
            ' ConvertToActiveFloorLayerKey call, so it is saved here, reassigned per floor and put
            ' back after the loop.
            Dim activeFloorOrg = ActiveFloor


            ' 全操作の場合はすべての階床に対して処理を行う
            For Each targetFloor In Floors
                ' 処理系統のアクティブフロアを設定
                ActiveFloor = targetFloor
                ' Both layers are shown only for the duration of the call for this floor and
                ' hidden right after it.
                SdoPage.Layers(ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.圧力損失計算基準)).Visible = True
                SdoPage.Layers(ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.電源配線ID16)).Visible = True

                CollectPolygonShapesProc_PowerWire(shapes, checkShapeList, layerKey, inputMode)
                SdoPage.Layers(ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.圧力損失計算基準)).Visible = False
                SdoPage.Layers(ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.電源配線ID16)).Visible = False

            Next

            ' アクティブフロアをもとに戻す
            ActiveFloor = activeFloorOrg


            ' Visible状態を戻す
            SdoPage.Layers(ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.圧力損失計算基準)).Visible = visibleOrg1
            ' After this, layers of floors other than the entry floor stay hidden as the loop left
            ' them; only the entry floor's two layers return to their saved state.
            SdoPage.Layers(ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.電源配線ID16)).Visible = visibleOrg2

        Else
            ' Without floors, layer visibility is left exactly as it is.
            CollectPolygonShapesProc_PowerWire(shapes, checkShapeList, layerKey, inputMode)
        End If
    End Sub

    ''' <summary>
    ''' Checks both end points of each open tube polyline in checkShapeList, on the active floor's
    ''' copy of layerKey, against every other open tube polyline in shapes. Where PointOnSdoPolyline
    ''' places an end point on another polyline with its en flag unset, that polyline is split
    ''' there. Once no more splits occur, every tube shape on the layer loses repeated vertexes and
    ''' the middle vertexes of straight horizontal or vertical runs.
    ''' </summary>
    Public Sub CollectPolygonShapesProc_PowerWire(ByVal shapes As SdoShapeCollection, ByVal checkShapeList As List(Of SdoShape), ByVal layerKey As GlobalModule.ReservedLayerKeys, Optional ByVal inputMode As GlobalModule.InputModeTypes = GlobalModule.InputModeTypes.None)
        ' 引数inputModeを設定なしで呼び出した場合は、システムの入力モードをデフォルトとして処理する、
        If inputMode = GlobalModule.InputModeTypes.None Then
            inputMode = _inputMode
        End If

        ' retry marks that a split changed the geometry. Each pass then starts over from the first
        ' check shape, and the counter stops the loop after 3000 passes even if splits keep
        ' succeeding.
        Dim retry As Boolean = False
        Dim retryCount As Integer = 0
        Do
            retryCount += 1
            If retryCount > 3000 Then
                Exit Do
            End If
            ' Reset at the start of each pass; only a successful split sets it, so a pass that
            ' splits nothing ends the loop.
            retry = False
            For Each checkShape In checkShapeList
                ' 条件：処理対象のレイヤにある配管線であること。
                ' 条件：かつ配管線が未閉領域であること。
                If checkShape.LayerKey = ConvertToActiveFloorLayerKey(layerKey) AndAlso Tube.IsTubeShape(checkShape) AndAlso Not checkShape.Vertexes.Item(0).Identical(checkShape.Vertexes.Item(checkShape.Vertexes.Count - 1)) Then
                    ' i = 0 tests the first vertex and i = 1 the last. A closed polyline, whose
                    ' first and last vertexes are identical, was already skipped by the condition
                    ' above because it has no free ends.
                    For i = 0 To 1
                        Dim count As Integer = 0
                        Dim en As Boolean = False

                        ' 未閉領域の場合は、始点または終点を用いて配管線がどこかに接続していないかを確認する。
                        Dim pt As SdoPoint
                        If i = 0 Then
                            pt = checkShape.Vertexes.Item(0)
                        Else
                            pt = checkShape.Vertexes.Item(checkShape.Vertexes.Count - 1)
                        End If
                        ' Each candidate must pass the same layer, tube and open-end tests as the
                        ' check shape and must not be the check shape itself before its geometry
                        ' is tested.
                        For Each shape As SdoShape In shapes
                            ' 条件：ポリゴン一覧がポリゴンの前提であるため、塗り書きの判定は不要。
                            ' 条件：処理対象のレイヤにある配管線であること。
                            ' 条件：かつ未閉領域であること。
                            ' 条件：最初に探し当てた自分以外の配管線であること。

                            If shape.LayerKey = ConvertToActiveFloorLayerKey(layerKey) AndAlso Tube.IsTubeShape(shape) AndAlso shape IsNot checkShape AndAlso Not shape.Vertexes.Item(0).Identical(shape.Vertexes.Item(shape.Vertexes.Count - 1)) Then
                                ' 操作配線を操作配線記号に、同条件で被る操作配線記号である場合はTRUE
                                Dim isDublicateDoubleRoutCcwc As Boolean = False
                                ' 被るヘッダーの同定し、同定出来た場合はTRUE
                                Dim isDublicateHead As Boolean = False
                                ' CheckTubeOverlap is consulted only when both tags are of object
                                ' type 配管; a True result excludes the pair from both splitting and
                                ' end counting.
                                If GlobalModule.GetObjectType(checkShape.Tag) = ObjectTypeKeys.配管 AndAlso GlobalModule.GetObjectType(shape.Tag) = ObjectTypeKeys.配管 Then
                                    isDublicateHead = Me.CheckTubeOverlap(checkShape, shape)
                                End If

                                ' A DecorationLineData or PowerDecorationLineData tag on either
                                ' side also excludes the pair. As a result, this procedure never
                                ' cuts a decoration line and never cuts a line at a decoration's
                                ' end.
                                If TypeOf checkShape.Tag Is DecorationLineData OrElse TypeOf shape.Tag Is DecorationLineData Then
                                    isDublicateDoubleRoutCcwc = True
                                End If

                                If TypeOf checkShape.Tag Is PowerDecorationLineData OrElse TypeOf shape.Tag Is PowerDecorationLineData Then
                                    isDublicateDoubleRoutCcwc = True
                                End If


                                If isDublicateHead = False AndAlso isDublicateDoubleRoutCcwc = False Then
                                    ' A negative index means pt is not on shape; the split is
                                    ' attempted only for a non-negative index with en left False.
                                    If Me.PointOnSdoPolyline(pt, shape, en) >= 0 AndAlso Not en Then
                                        ' A successful split rewrites shape's vertexes and creates
                                        ' a second piece through shapes. The scan of shapes is
                                        ' therefore abandoned at once and the whole pass restarts
                                        ' on fresh geometry. A refused split falls through to the
                                        ' end-point count.
                                        If SplitSdoPolyline_PowerWire(shapes, shape, pt) Then
                                            retry = True
                                            Exit For
                                        End If
                                    End If

                                    ' 他の配管線が当該配管線の始点か終点を通っているならば、その配管線の端点数を+1する
                                    If pt.Identical(shape.Vertexes.Item(0)) Or pt.Identical(shape.Vertexes.Item(shape.Vertexes.Count - 1)) Then
                                        count += 1
                                    End If
                                End If

                            End If
                        Next
                        ' The Exit For is repeated at each loop level so that control reaches the
                        ' Do loop, which then restarts.
                        If retry Then
                            Exit For
                        End If

                        ' 例) 当該配管線A：未閉領域、始点と終点がE-F間で途切れている状態
                        '     配管線aが始点と終点にその点を終端としてつながっている状態         　　  
                        ' 　　　　　　　　　　　　　　F
                        '     　　　　　　　＼　　　　　｜　　／
                        '     　　　　　　　　＼　a　a　｜　／
                        '              A　╋╋╋╋╋E╋╋╋╋╋╋ｐ
                        '     　　　　　　　　／　　　＼｜　　＼
                        '     　　　　　　　／　　　　　a　a＼
                        '           　　　　　　　　　　　　　　　　G
                        ' ループの実行結果
                        ' 　ループ１回目：当該配管線Aの始点が配管線aに、かつ配管線aの端点になっているため、配管線aの端点数を+1する。
                        ' 　ループ２回目：当該配管線Aの終点が配管線aに、かつ配管線aの端点になっているため、配管線aの端点数を+1する。
                    Next
                    If retry Then
                        Exit For
                    End If
                End If
            Next
        Loop While retry

        ' Cleanup covers every tube shape on the layer, open or closed, not only those in
        ' checkShapeList; ix is the vertex compared with its predecessor.
        For Each shape As SdoShape In shapes
            If shape.LayerKey = ConvertToActiveFloorLayerKey(layerKey) AndAlso Tube.IsTubeShape(shape) Then
                Dim ix As Integer = 1
                Do
                    ' A two-vertex line whose vertexes coincide is left as it is. Together with
                    ' the checks below, this means the loop never reduces a polyline below two
                    ' vertexes.
                    If shape.Vertexes.Count = 2 AndAlso shape.Vertexes.Item(ix).Identical(shape.Vertexes.Item(ix - 1)) Then
                        Exit Do
                    ElseIf ix <= shape.Vertexes.Count - 1 AndAlso shape.Vertexes.Item(ix).Identical(shape.Vertexes.Item(ix - 1)) Then
                        ' Removing a repeat does not advance ix, so the vertex that slides into
                        ' position ix is compared with the same predecessor. For example,
                        ' (0,0),(5,5),(5,5),(9,0) loses the repeat at index 2 and becomes
                        ' (0,0),(5,5),(9,0).
                        shape.Vertexes.Remove(ix)
                        shape.Refresh()
                        If TypeOf shape.Tag Is Tube Then
                            ' SizeTextResetFlg is raised only for repeat removal, not for the
                            ' straight-run removal below.
                            CType(shape.Tag, Tube).SizeTextResetFlg = True
                        End If
                        retry = True
                    ElseIf ix + 1 > shape.Vertexes.Count - 1 Then
                        ' ix is the last vertex, so no third point exists for the straight-run
                        ' test.
                        Exit Do
                    ElseIf shape.Vertexes.Item(ix - 1).X = shape.Vertexes.Item(ix).X And shape.Vertexes.Item(ix).X = shape.Vertexes.Item(ix + 1).X Or _
                                shape.Vertexes.Item(ix - 1).Y = shape.Vertexes.Item(ix).Y And shape.Vertexes.Item(ix).Y = shape.Vertexes.Item(ix + 1).Y Then
                        ' The middle of three vertexes is dropped when all three share an X or all
                        ' three share a Y, since And binds tighter than Or. For example,
                        ' (0,0),(0,5),(0,10) becomes (0,0),(0,10), while diagonal points such as
                        ' (0,0),(5,5),(10,10) are kept.
                        shape.Vertexes.Remove(ix)
                        shape.Refresh()
                        retry = True
                    Else
                        ix += 1
                    End If
                Loop While ix <= shape.Vertexes.Count - 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True after cutting polyline at splitPt. It returns False without changes when the
    ''' point is not on the polyline or lies at either end. The original keeps the part from its
    ''' first vertex up to the cut, and a new polyline made by SpgAddSdoPolylineShape receives the
    ''' part from the cut to the last vertex.
    ''' </summary>
    Protected Function SplitSdoPolyline_PowerWire(ByVal shapes As SdoShapeCollection, ByVal polyline As SdoShape, ByVal splitPt As SdoPoint) As Boolean
        Dim ok As Boolean

        Dim forward As Boolean = False
        ' As the vertex copying below shows, forward decides whether the cut point is vertex ix
        ' itself or splitPt inserted after vertex ix.
        Dim ix As Integer = Me.PointOnSdoPolyline(splitPt, polyline, forward)
        If ix >= 0 Then
            ' A cut at the last vertex, or at vertex 0 when forward is set, would leave one piece
            ' with a single vertex, so it is refused.
            If ix = polyline.Vertexes.Count - 1 Or (ix = 0 And forward) Then
                ok = False
            ElseIf SdoTools.GetPointDistance(polyline.Vertexes.Item(0), splitPt) = 0 Or SdoTools.GetPointDistance(polyline.Vertexes.Item(polyline.Vertexes.Count - 1), splitPt) = 0 Then
                ok = False
            Else
                ' The vertexes are copied before polyline is cleared, so both pieces are built
                ' from the original list.
                Dim vertexes As New SdoPointCollection(polyline.Vertexes)
                Dim splitFlg As Integer = 0
                Dim iType As GlobalModule.InputModeTypes = _inputMode
                ' When _inputMode is 冷媒配管 and the polyline is a ポリライン, the new piece is created
                ' with 冷媒配管_斜め instead.
                If iType = GlobalModule.InputModeTypes.冷媒配管 AndAlso polyline.ShapeType = SdoShapeTypes.ポリライン Then
                    iType = GlobalModule.InputModeTypes.冷媒配管_斜め
                End If

                Dim addShape As SdoPolylineShape
                addShape = SpgAddSdoPolylineShape(shapes, iType, 0)

                ' These mode checks read the system's _inputMode, not the inputMode argument of
                ' the calling procedure. The new piece copies the wire Type only when both tags
                ' are of the matching wire class, but it always copies colour, style and width and
                ' has its LinePrintWidth items cleared.
                If _inputMode = GlobalModule.InputModeTypes.操作配線 Then

                    Dim fromShape As ControlWire = TryCast(polyline.Tag, ControlWire)
                    Dim toShape As ControlWire = TryCast(addShape.Tag, ControlWire)

                    If Not fromShape Is Nothing AndAlso Not toShape Is Nothing Then
                        toShape.Type = fromShape.Type
                    End If

                    addShape.LineColor = polyline.LineColor
                    addShape.LineStyle = polyline.LineStyle
                    addShape.LineWidth = polyline.LineWidth
                    addShape.LinePrintWidth.Items.Clear()
                    addShape.Refresh()
                End If

                If _inputMode = GlobalModule.InputModeTypes.電源配線 Then
                    Dim fromShape As PowerWire = TryCast(polyline.Tag, PowerWire)
                    Dim toShape As PowerWire = TryCast(addShape.Tag, PowerWire)

                    If Not fromShape Is Nothing AndAlso Not toShape Is Nothing Then
                        toShape.Type = fromShape.Type
                    End If

                    addShape.LineColor = polyline.LineColor
                    addShape.LineStyle = polyline.LineStyle
                    addShape.LineWidth = polyline.LineWidth
                    addShape.LinePrintWidth.Items.Clear()
                    addShape.Refresh()
                End If

                If splitFlg <> 0 Then
                    polyline.Vertexes.Clear()
                    If forward Then
                        polyline.Vertexes.Add(vertexes.Item(ix))
                    Else
                        polyline.Vertexes.Add(splitPt)
                    End If
                    For ix2 As Integer = ix + 1 To vertexes.Count - 1
                        polyline.Vertexes.Add(vertexes.Item(ix2))
                    Next
                    For ix2 As Integer = 0 To ix
                        addShape.Vertexes.Add(vertexes.Item(ix2))
                    Next
                    If Not forward Then
                        addShape.Vertexes.Add(splitPt)
                    End If
                    addShape.Refresh()

                Else
                    ' Example: with vertexes (0,0),(10,0),(10,10), splitPt (10,5), ix 1 and
                    ' forward False, the new piece gets (10,5),(10,10) and polyline keeps
                    ' (0,0),(10,0),(10,5). With forward True, both pieces instead share vertex ix.
                    If forward Then
                        addShape.Vertexes.Add(vertexes.Item(ix))
                    Else
                        addShape.Vertexes.Add(splitPt)
                    End If

                    For ix2 As Integer = ix + 1 To vertexes.Count - 1
                        addShape.Vertexes.Add(vertexes.Item(ix2))
                    Next
                    addShape.Refresh()

                    polyline.Vertexes.Clear()
                    For ix2 As Integer = 0 To ix
                        polyline.Vertexes.Add(vertexes.Item(ix2))
                    Next
                    If Not forward Then
                        polyline.Vertexes.Add(splitPt)
                    End If
                End If

                polyline.Refresh()

                ' Here fromShape is the new piece's wire and toShape is the original's. The new
                ' piece takes the original's floor key and moves to that floor's 操作配線 layer before
                ' both pieces re-read their shape parameters.
                If TypeOf addShape.Tag Is ControlWire AndAlso TypeOf polyline.Tag Is ControlWire Then
                    Dim fromShape As ControlWire = CType(addShape.Tag, ControlWire)
                    Dim toShape As ControlWire = CType(polyline.Tag, ControlWire)

                    fromShape.FloorKey = toShape.FloorKey

                    addShape.LayerKey = ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.操作配線, toShape.FloorKey)

                    fromShape.TakeInShapeParam()
                    toShape.TakeInShapeParam()

                End If

                ' The same handover for power wires, except that the new piece moves to the
                ' floor's 電源配線 layer.
                If TypeOf addShape.Tag Is PowerWire AndAlso TypeOf polyline.Tag Is PowerWire Then
                    Dim fromShape As PowerWire = CType(addShape.Tag, PowerWire)
                    Dim toShape As PowerWire = CType(polyline.Tag, PowerWire)

                    fromShape.FloorKey = toShape.FloorKey

                    addShape.LayerKey = ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.電源配線, toShape.FloorKey)

                    ' DrawColorType and SetOrderBack are read from the original before
                    ' TakeInShapeParam and written to both pieces afterwards, so both end with the
                    ' original's values whatever TakeInShapeParam sets.
                    Dim tempDrawColorType As PowerBaseData.ColorType = toShape.DrawColorType
                    Dim tempSetOrderBack As Boolean = toShape.SetOrderBack
                    fromShape.TakeInShapeParam()
                    toShape.TakeInShapeParam()

                    fromShape.DrawColorType = tempDrawColorType
                    toShape.DrawColorType = tempDrawColorType

                    fromShape.SetOrderBack = tempSetOrderBack
                    toShape.SetOrderBack = tempSetOrderBack

                End If

                ok = True

            End If
        Else
            ok = False
        End If
        Return ok

    End Function
#End Region


#Region " protected プロシージャ（ＯＫ） "

    ''' <summary>
    ''' 図面オブジェクトの順序調整
    ''' </summary>
    ''' <param name="shapes"></param>
    ''' <returns></returns>
    ''' <remarks>最初に見つかった図面オブジェクトのZ順序をキープするため、他の図面オブジェクトをその後ろに移動する</remarks>
    Public Sub CollectShapeOrder(ByVal shapes As SdoShapeCollection)
        Dim refShape As SdoShape = Nothing
        Dim pipeMarkShapeList As New SdoShapeList
        Dim retFlg As Boolean = False
        ' pipeMarkShapeList holds only image shapes, in the order they appear in shapes.
        For Each shape In shapes
            If shape.ShapeType = SdoShapeTypes.イメージ Then
                pipeMarkShapeList.Add(shape)
            End If
        Next
        Dim tmpFlg1 As Boolean = False
        Dim tmpFlg2 As Boolean = False

        ' Sensor and adapter images, recognised by their tag text, and Reducer images are left out
        ' of this pass and placed later; every other image is stacked against the first one found.
        For Each pipeMarkShape In pipeMarkShapeList
            If pipeMarkShape.Tag Is Nothing = False AndAlso pipeMarkShape.Tag.ToString() = "econavi_sensor" Then
                tmpFlg1 = True
            ElseIf pipeMarkShape.Tag Is Nothing = False AndAlso pipeMarkShape.Tag.ToString() = "s_link_adapter" Then
                tmpFlg2 = True
            Else
                If TypeOf pipeMarkShape.Tag Is Reducer Then
                    retFlg = True
                Else
                    If refShape Is Nothing Then
                        pipeMarkShape.ZOrder(0)
                        refShape = pipeMarkShape
                    ElseIf shapes.Contains(refShape) Then
                        ' If the reference image has left shapes, the remaining images of this
                        ' group keep their place.
                        shapes.SetOrderBack(pipeMarkShape, refShape)
                    End If
                End If
            End If
        Next

        ' Iu_RemoteController and Iu_LeacDetectorr icons were already placed in the group pass;
        ' calling ZOrder(0) on them again here makes this later call take effect over that
        ' placement.
        For Each pipeMarkShape In pipeMarkShapeList
            '図形にタグが設定されているかを確認
            If pipeMarkShape.Tag Is Nothing = False Then
                Dim IuAcc As GlobalModule.IuAccIcon = TryCast(pipeMarkShape.Tag, GlobalModule.IuAccIcon)
                If IuAcc IsNot Nothing Then
                    Select Case IuAcc.Type
                        Case GlobalModule.IuAccType.Iu_RemoteController
                            pipeMarkShape.ZOrder(0)
                        Case GlobalModule.IuAccType.Iu_LeacDetectorr
                            pipeMarkShape.ZOrder(0)
                    End Select
                End If
            End If
        Next

        '異径管の図面オブジェクトの順序調整
        If retFlg = True Then
            ' retFlg records that at least one Reducer image exists; reducers get ZOrder(0) after
            ' the icons.
            For Each pipeMarkShape In pipeMarkShapeList
                If TypeOf pipeMarkShape.Tag Is Reducer Then
                    pipeMarkShape.ZOrder(0)
                End If
            Next
        End If

        '前面制御の図面オブジェクトの順序調整
        If tmpFlg1 Or tmpFlg2 Then
            ' The econavi_sensor and s_link_adapter images get ZOrder(0) last among the image
            ' passes.
            For Each pipeMarkShape In pipeMarkShapeList
                If pipeMarkShape.Tag Is Nothing = False Then
                    Dim tagText As String = pipeMarkShape.Tag.ToString()
                    If tagText = "econavi_sensor" OrElse tagText = "s_link_adapter" Then
                        pipeMarkShape.ZOrder(0)
                    End If
                End If
            Next
        End If

        ' Riser shapes of any shape type are grouped in the same way, with their own reference
        ' shape.
        Dim shuntJointList As New SdoShapeList
        refShape = Nothing
        For Each shape As SdoShape In shapes
            If TypeOf shape.Tag Is Riser Then
                shuntJointList.Add(shape)
            End If
        Next
        For Each shape As SdoShape In shuntJointList
            If refShape Is Nothing Then
                shape.ZOrder(0)
                refShape = shape
            ElseIf shapes.Contains(refShape) Then
                shapes.SetOrderBack(shape, refShape)
            End If
        Next

        ' Only Comment shapes on the active floor's 備考, 情報シンボル内蔵記号 and 文消しの四角 layers are ordered.
        Dim commentList As New SdoShapeList
        refShape = Nothing
        For Each shape As SdoShape In shapes
            If TypeOf shape.Tag Is Comment Then
                If shape.LayerKey = ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.備考) OrElse shape.LayerKey = ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.情報シンボル内蔵記号) OrElse shape.LayerKey = ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.文消しの四角) Then
                    commentList.Add(shape)
                End If
            End If
        Next
        For Each shape As SdoShape In commentList
            Dim refShapeImg As SdoImageShape = Nothing
            ' A text comment with its leader line drawn is tied to the image of its owning branch,
            ' header, flow selector or shutoff valve. A トリプル owner, like any comment without a
            ' leader line, gets no owner image and joins the common comment group.
            If TypeOf shape Is SdoTextShape AndAlso CType(shape, SdoTextShape).TextDrawerLineDraw = True Then
                Dim commentItem As Comment = CType(shape.Tag, Comment)
                Select Case GlobalModule.GetObjectType(commentItem.OwnerObject)
                    Case ObjectTypeKeys.トリプル
                    Case ObjectTypeKeys.分岐菅
                        refShapeImg = CType(commentItem.OwnerObject, Branch).Shape
                    Case ObjectTypeKeys.ヘッダー
                        refShapeImg = CType(commentItem.OwnerObject, HeaderJoint).Shape
                    Case ObjectTypeKeys.電磁弁
                        refShapeImg = CType(commentItem.OwnerObject, FlowSelector).Shape
                    Case ObjectTypeKeys.シャットオフバルブ
                        refShapeImg = CType(commentItem.OwnerObject, ShutoffValve).Shape
                End Select
            End If

            ' If the owner image is no longer in shapes, the comment is taken off the page and
            ' dropped from Comments instead of being reordered.
            If refShapeImg IsNot Nothing Then
                If shapes.Contains(refShapeImg) Then
                    shapes.SetOrderBack(shape, refShapeImg)
                Else
                    Dim child As Comment = CType(shape.Tag, Comment)
                    If Me._sdoPage.Shapes.Contains(child.Shape) Then
                        Me._sdoPage.Shapes.Remove(child.Shape, True)
                        child.Shape = Nothing
                    End If
                    Me.Comments.Remove(CType(shape.Tag, Comment))
                End If
            Else
                If refShape Is Nothing Then
                    shape.ZOrder(0)
                    refShape = shape
                ElseIf shapes.Contains(refShape) Then
                    shapes.SetOrderBack(shape, refShape)
                End If
            End If
        Next

        ' Every tube in Tubes gets rounded corners of radius 10, whatever shapes were passed in.
        For Each tubeItem As Tube In Me.Tubes
            tubeItem.Shape.VertexCornerType = SdoVertexCornerTypes.丸
            tubeItem.Shape.VertexCornerRadius = 10
            tubeItem.Shape.Refresh()
        Next

        ' IMS pipe marks get ZOrder(0) as the final step, after all other ordering.
        If IsIMS Then
            For Each shape As SdoShape In IMSPipeMarkList
                shape.ZOrder(0)
            Next
        End If
    End Sub
#End Region


#Region " Public プロシージャ（?） "

    ''' <summary>
    ''' 図面ページの生成
    ''' </summary>
    ''' <param name="ts">生成する図面ページを持つシステム設定</param>
    ''' <param name="container">生成するドキュメントページを保持したコンテナコントロール</param>
    ''' <returns>生成した図面ページ</returns>
    ''' <remarks></remarks>
    Public Overridable Function AddSdoPage(ByVal ts As TubingSystem, ByVal container As Control, Optional ByVal initializeCancel As Boolean = False) As SdoPage
        Dim newPage As SdoPage
        ' With a CustomSdoRoot, the page is built on that root and _isTempTubingSystem is set
        ' True; otherwise the page belongs to the owning document's SdoRoot and the flag is
        ' cleared.
        If Not CustomSdoRoot Is Nothing Then
            newPage = New SdoPage(CustomSdoRoot)
            _isTempTubingSystem = True
        Else
            newPage = New SdoPage(Me._ownerCollection.Document.SdoRoot)
            _isTempTubingSystem = False
        End If
        ' The page's Tag is ts, which need not be Me.
        newPage.Tag = ts
        newPage.OwnerContainer = container
        ' With initializeCancel True, the page is returned without any of InitializeSdoPage's
        ' paper, layer, background or handle settings.
        If initializeCancel = False Then
            InitializeSdoPage(newPage, True)
        End If
        Return newPage
    End Function

    ''' <summary>
    ''' Shared, so it can prepare any page. It applies fixed paper at scale 1, anchored on all four
    ''' sides, then layers, an optional background and the editing settings, and finally zooms to
    ''' fit.
    ''' </summary>
    Public Shared Sub InitializeSdoPage(ByVal sdoPage As SdoPage, Optional ByVal initializeBackground As Boolean = True)

        '図面ページの初期設定 --------------------------------------------
        sdoPage.PaperKey = SdoPaperKeys.Original
        sdoPage.PaperScale = 1
        sdoPage.PaperAnchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
        ' Layers are created before the background, and the background is drawn only when
        ' initializeBackground is True.
        InitializeLayers(sdoPage)
        If initializeBackground Then
            InitializeSdoPageBackGround(sdoPage)
        End If

        sdoPage.IsRAPolylineMoveEndpointsAddVertexesMode = True
        sdoPage.IsPinHandleHidden = True
        sdoPage.IsResizeHandleHidden = True
        sdoPage.AllowShapeControlCopy = False


        ' ZoomAll runs last, after the paper, layers and background are in place.
        sdoPage.ZoomAll()

    End Sub

#End Region

End Class
