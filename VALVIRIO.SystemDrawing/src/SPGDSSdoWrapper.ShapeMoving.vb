' Validates and adjusts a shape move on the active drawing page before it is applied, by handling
' the page's ShapeMoving event and setting e.Cancel to reject it. Moves on the central-controls
' page go to CentralControl with the vertical position held. Elsewhere each moved shape is checked
' by its object type, and then the whole move goes through this class's position-check methods. A
' move that passes has its decoration lines parked in InterlockingDeleteLines and its stranded
' comments deleted, its shapes are snapped to the grid, and the tubes connected to it are
' trial-rerouted and checked. The position-check cancel paths that run after
' InterlockingDeleteLines is filled clear it again.
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

#Region " メソッド "

    '=========================================================================
    '機能  : SdoDocumentの更新イベント
    'PARAM : sender  (I)　　発生イベント
    '      : e       (I)　　発生イベントの引数
    'RET   : なし
    '=========================================================================
    Private Sub _sdoActivePage_ShapeMoving(sender As Object, e As SdoOffsetCancelShapesEventArgs) Handles _sdoActivePage.ShapeMoving
        ' Riser handling runs first, for every move and ahead of the mode and page checks below.
        ' It is given the stored click position and click-shape pin fields.
        If _activeSystem IsNot Nothing AndAlso _activeSystem.Risers IsNot Nothing Then
            _activeSystem.Risers.ShapeMoving(sender, e, _clickPosition, _clickShapePin)
        End If

        ' For a Large PAC system the input mode is checked first. BlockEdit lets the move go on to
        ' the checks below, LayerEdit rejects any move, and FloorEdit rejects the move when a
        ' moved shape is drawn in the ControlWire_U3U4 colour.
        If Not _activeSystem Is Nothing AndAlso _activeSystem.isLargePAC Then
            Select Case InputMode
                Case GlobalModule.InputModeTypes.BlockEdit
                Case GlobalModule.InputModeTypes.LayerEdit
                    ' LayerEdit leaves the handler here, so none of the page or type checks below
                    ' run.
                    e.Cancel = True
                    Exit Sub
                Case GlobalModule.InputModeTypes.FloorEdit
                    ' The first matching shape is enough to reject the whole move.
                    For Each targetShape As SdoShape In e.ShapeList
                        ' Colours are compared as ARGB integers, so a match needs the same alpha
                        ' as well as the same RGB value.
                        Dim labelColor As Integer = targetShape.LineColor.ToArgb
                        If labelColor.Equals(GlobalModule.SpgDrawingConfig.ControlWire_U3U4.ToArgb) Then
                            e.Cancel = True
                            Exit Sub
                        ElseIf TypeOf targetShape.Tag Is TubingSystem.U1U2TextData Then
                            ' U1U2 label text keeps its colour in TextColor rather than LineColor,
                            ' so the same test is repeated on the text colour. The cast assumes
                            ' that every shape tagged U1U2TextData is an SdoTextShape.
                            labelColor = CType(targetShape, SdoTextShape).TextColor.ToArgb
                            If labelColor.Equals(GlobalModule.SpgDrawingConfig.ControlWire_U3U4.ToArgb) Then
                                e.Cancel = True
                                Exit Sub
                            End If
                        End If
                    Next
            End Select
        End If

        ' The central-controls page is recognised by identity with the SdoPage of the tubing
        ' system found under the text "Central Controls". A move on that page is handled only in
        ' this branch and skips all the per-type checks, snapping and comment cleanup further
        ' down.
        If _sdoActivePage.Equals(_activeSystem.Document.TubingSystems.ItemOfText("Central Controls").SdoPage) Then
            ' When _ccMoveCancel is set, every move on this page is rejected before the selection
            ' is examined.
            If _ccMoveCancel Then
                e.Cancel = True
            ElseIf e.ShapeList.Count = 1 AndAlso _sdoActivePage.Selection.Count = 1 Then
                If TypeOf (e.ShapeList(0)) Is SdoImageShape Then
                    ' The previous cursor is saved so that the Finally block can restore it even
                    ' if CentralControl.ShapeMoving throws.
                    Dim beforeCur As Cursor = Cursor.Current
                    Try
                        Cursor.Current = Cursors.WaitCursor

                        ' The Y of the stored selected-image pin is reused, so the image keeps its
                        ' row and only X follows the drag. The pin is copied before the next line
                        ' overwrites it, and both the copy and the stored pin are passed on.
                        Dim shapePin As Double = _selectSdoImageShapePin.Y
                        Dim beforeShapePin As SdoPoint = New SdoPoint(e.ShapeList(0).Pin.X, e.ShapeList(0).Pin.Y)
                        e.ShapeList(0).Pin = New SdoPoint(e.ShapeList(0).Pin.X, shapePin)
                        ' CentralControl, obtained for the active system, receives the image, the
                        ' stored pin, the pin as it was before the Y reset, the event args and
                        ' _dragStateBak.
                        CentralControl.GetInstance(_activeSystem).ShapeMoving(CType(e.ShapeList(0), SdoImageShape), _selectSdoImageShapePin, beforeShapePin, e, _dragStateBak)
                    Finally
                        Cursor.Current = beforeCur
                    End Try
                ElseIf e.ShapeList.Any AndAlso TypeOf (e.ShapeList(0)) Is SdoTextShape Then
                    ' A lone text shape on the central-controls page is never moved.
                    e.Cancel = True
                End If
            Else
                ' Any other selection on this page, including a multi-shape drag, shows the
                ' resource message and is rejected.
                MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().[GetString]("D0077M0011"))
                e.Cancel = True
            End If
        Else
            ' An IMS system rejects a partial selection. If every outdoor unit that has a shape is
            ' selected, then every tube that has a shape must be selected too; otherwise shapes
            ' are removed with RemoveAll and the move is cancelled.
            If _activeSystem.IsIMS Then
                Dim outdoorChk As Boolean = True
                Dim tubeChk As Boolean = True
                For Each ou As OutdoorUnit In _activeSystem.OutdoorUnits
                    If ou.Shape IsNot Nothing AndAlso _sdoActivePage.Selection.Contains(ou.Shape) = False Then
                        outdoorChk = False
                    End If
                Next
                ' With no outdoor-unit shapes at all, outdoorChk stays True and the tube test
                ' still runs. With even one outdoor unit left unselected, the tube test is skipped
                ' and the move continues.
                If outdoorChk = True Then
                    For Each tb As Tube In _activeSystem.Tubes
                        If tb.Shape IsNot Nothing AndAlso _sdoActivePage.Selection.Contains(tb.Shape) = False Then
                            tubeChk = False
                            Exit For
                        End If
                    Next
                    If tubeChk = False Then
                        ' The removal happens before the cancel, so it takes effect even though
                        ' the move itself is rejected.
                        _sdoActivePage.Shapes.RemoveAll(109)
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            End If

            'add 2017/09/22 Largeパターン対応 高低差で移動したときにつじつま会わせる Largeの場合高低差関連でどうこうなることはないと思う SPG-510 2017/10/3
            Dim largeFlg As Boolean = False
            ' largeFlg only records isLargePAC. Further down it selects LargePACMoving instead of
            ' the unit and shape position checks.
            If Not _activeSystem Is Nothing AndAlso _activeSystem.isLargePAC Then
                largeFlg = True
            End If
            '-------------------------------------------------------------------

            For Each targetShape As SdoShape In e.ShapeList
                ' Each moved shape is checked against the rules for its type. The first shape that
                ' fails shows a message and cancels the whole move, so later shapes in the list
                ' are not examined, and types with no case here pass unchecked.
                Dim tagTypes As ObjectTypeKeys = GetObjectType(targetShape.Tag)

                ' add start 2017/08/28 Largeモードでの移動をキャンセルにするための処理追加 SPG-510
                Select Case tagTypes
                    Case ObjectTypeKeys.電磁弁

                        ' Three probes are taken at the selector's pin: coShape is any shape on
                        ' the TubeLine layer, and coShape2 and coShape3 are images on the two U3U4
                        ' control-wire layers. Despite its name, isPair = True below means the
                        ' move is rejected.
                        Dim pinPoint As SdoPoint = targetShape.Pin
                        Dim coShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, pinPoint, GlobalModule.ReservedLayerKeys.TubeLine, SdoShapeTypes.None, Nothing, 1)
                        Dim coShape2 As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, pinPoint, GlobalModule.ReservedLayerKeys.ControlWireU3U4, SdoShapeTypes.イメージ, Nothing, 1)
                        Dim coShape3 As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, pinPoint, GlobalModule.ReservedLayerKeys.ControlWireCoreU3U4, SdoShapeTypes.イメージ, Nothing, 1)

                        'ペア選択がある場合ペア相手が一緒に移動されているとき
                        '異常終了が発生するため回避する処理追加
                        Dim isPair As Boolean = False
                        ' The Tag is assigned to a FlowSelector with no type check, so this case
                        ' relies on every ObjectTypeKeys.電磁弁 tag being a FlowSelector.
                        Dim fs As FlowSelector = targetShape.Tag
                        ' When the selector's master is multi, the move is flagged if any U3U4
                        ' control-wire image other than the target passes SdoTools.RectInRect
                        ' against the target's rectangle.
                        If fs.Master IsNot Nothing AndAlso fs.Master.IsMulti Then
                            Dim listMulti = From item In _sdoActivePage.Shapes Where item.ShapeType = SdoShapeTypes.イメージ AndAlso (item.LayerKey = GlobalModule.ReservedLayerKeys.ControlWireU3U4 OrElse item.LayerKey = GlobalModule.ReservedLayerKeys.ControlWireCoreU3U4)
                            If listMulti.Any Then
                                For Each shape In listMulti
                                    If Not shape Is targetShape AndAlso SdoTools.RectInRect(targetShape.RectRegion, shape.RectRegion) Then
                                        isPair = True
                                        Exit For
                                    End If
                                Next
                            End If
                        End If

                        '元のロジックにペア判定を追加
                        If coShape Is Nothing AndAlso (fs.Master Is Nothing OrElse fs.Master.IsMulti = False) Then
                            ' With no tube under the pin, a selector whose master is missing or
                            ' not multi is rejected. A multi-master selector that is off a tube
                            ' goes on to the remaining tests.
                            isPair = True
                        ElseIf coShape2 IsNot Nothing OrElse (coShape3 IsNot Nothing AndAlso Not coShape3.Equals(targetShape)) Then
                            ' A U3U4 control-wire image at the pin rejects the move, and so does a
                            ' core-wire image there that is not the target itself.
                            isPair = True
                        Else
                            ' From here each test runs only while isPair is still False, and
                            ' nothing resets it, so the first hit decides. The order is tube
                            ' endpoint, PMV kit pin, ball-valve contact, shutoff-valve pin,
                            ' page-break contact, then FSPipingConnectingCheck.
                            If coShape IsNot Nothing Then
                                If coShape.Tag IsNot Nothing Then
                                    If GetObjectType(coShape.Tag) = ObjectTypeKeys.配管 Then
                                        ' The pin must not sit exactly on the first or last vertex
                                        ' of the tube beneath it, compared with Identical. For
                                        ' example, a tube from (0,0) to (100,0) rejects a pin at
                                        ' (100,0) but accepts one at (50,0).
                                        If coShape.Vertexes.Item(0).Identical(pinPoint) OrElse coShape.Vertexes.Item(coShape.Vertexes.Count - 1).Identical(pinPoint) Then
                                            isPair = True
                                        End If
                                    End If
                                End If
                            End If

                            If isPair = False Then
                                ' PMV kits and shutoff valves are compared by exact pin equality,
                                ' while ball valves and page breaks are compared by rectangle
                                ' contact. A selector that touches a ball valve's outline is
                                ' therefore rejected even when their pins differ.
                                For Each actKit In _activeSystem.PMVKits
                                    If actKit.Shape IsNot Nothing Then
                                        Dim tempPinPoint As SdoPoint = CType(actKit.Shape, SdoShape).Pin
                                        '64433_問2
                                        If tempPinPoint.Identical(pinPoint) Then
                                            isPair = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If

                            If isPair = False Then
                                '64433_問1,64433_問2
                                For Each actBV In _activeSystem.BallValves
                                    If actBV.Shape IsNot Nothing Then
                                        ' Contact is tested on the bounding rectangles of the ball
                                        ' valve's region and the selector's region.
                                        Dim rectRegion As SdoRectRegion = CType(actBV.Shape, SdoShape).GetRegion.GetRectRegion
                                        Dim targetRectRegion As SdoRectRegion = targetShape.GetRegion.GetRectRegion
                                        If SdoTools.RectContactRect(rectRegion, targetRectRegion) Then
                                            isPair = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If

                            '2017/7/25追加
                            If isPair = False Then
                                For Each actSH In _activeSystem.ShutoffValves
                                    If actSH.Shape IsNot Nothing Then
                                        Dim tempPinPoint As SdoPoint = CType(actSH.Shape, SdoShape).Pin
                                        '64433_問2
                                        If tempPinPoint.Identical(pinPoint) Then
                                            isPair = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If

                            '2017/7/25追加
                            If isPair = False Then
                                '64433_問1,64433_問2
                                For Each actPB In _activeSystem.PageBreaks
                                    If actPB.Shape IsNot Nothing Then
                                        Dim rectRegion As SdoRectRegion = CType(actPB.Shape, SdoShape).GetRegion.GetRectRegion
                                        Dim targetRectRegion As SdoRectRegion = targetShape.GetRegion.GetRectRegion
                                        If SdoTools.RectContactRect(rectRegion, targetRectRegion) Then
                                            isPair = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If

                            ' The last test applies only to a selector with a non-multi master: if
                            ' FSPipingConnectingCheck returns False, the move is rejected.
                            If (isPair = False AndAlso targetShape IsNot Nothing AndAlso targetShape.Tag IsNot Nothing) Then
                                Dim selector As FlowSelector = CType(targetShape.Tag, FlowSelector)
                                If selector.Master IsNot Nothing AndAlso selector.Master.IsMulti = False Then
                                    If (FSPipingConnectingCheck(targetShape) = False) Then
                                        isPair = True
                                    End If
                                End If
                            End If
                        End If

                        ' A single failing selector cancels the move for the whole list. It also
                        ' leaves the method before any decoration line or comment is touched.
                        If isPair = True Then
                            'ペアが存在しない場合移動をキャンセルにする
                            MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().[GetString]("D0077M0012"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            e.Cancel = True
                            Exit Sub
                        End If

                    Case ObjectTypeKeys.配管
                        ' Tubes cannot be dragged while the wrapper is in the 配管長入力 action mode.
                        If _sdoWrapperActionMode = SdoWrapperActionModeKeys.配管長入力 Then
                            e.Cancel = True
                            Exit Sub
                        End If

                    Case ObjectTypeKeys.室内機
                        ' 2018/09/21 高低差や室内アドレスが乗っている場合に入口経路分岐で移動できるよう対応 63142_63110_63118_不具合対応
                        If _sdoWrapperActionMode = SdoWrapperActionModeKeys.高低差入力 OrElse _sdoWrapperActionMode = SdoWrapperActionModeKeys.室内アドレス入力 Then
                            ' Indoor units are locked in the 高低差入力 and 室内アドレス入力 action modes. In
                            ' any other mode they pass this step unchecked.
                            e.Cancel = True
                            Exit Sub
                        End If

                    Case ObjectTypeKeys.ヘッダー
                        'ペア対象がほかの画像と同時に移動したとき、エラーとするようにする、問答無用で、
                        ' PhantomLineの動きをキャンセルする
                        Dim existOthers As Boolean = False
                        ' A header is rejected when any image on the two U3U4 control-wire layers,
                        ' other than the header itself, passes SdoTools.RectInRect against the
                        ' header's rectangle. Unlike the selector case, this applies whatever the
                        ' master.
                        Dim listMulti = From sdoPg In _sdoActivePage.Shapes Where sdoPg.ShapeType = SdoShapeTypes.イメージ AndAlso (sdoPg.LayerKey = GlobalModule.ReservedLayerKeys.ControlWireU3U4 OrElse sdoPg.LayerKey = GlobalModule.ReservedLayerKeys.ControlWireCoreU3U4)
                        If listMulti.Any Then
                            For Each shape In listMulti
                                If Not shape Is targetShape AndAlso SdoTools.RectInRect(targetShape.RectRegion, shape.RectRegion) Then
                                    existOthers = True
                                    Exit For
                                End If
                            Next
                        End If

                        If existOthers Then
                            MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().[GetString]("D0077M0012"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            e.Cancel = True
                            Exit Sub
                        End If
                    Case ObjectTypeKeys.シャットオフバルブ
                        ' A shutoff valve must lie on a tube. It uses the same three probes as the
                        ' selector case, but with no tube at its pin it is rejected outright, with
                        ' no multi-master exception.
                        Dim pinPoint As SdoPoint = targetShape.Pin
                        Dim coShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, pinPoint, GlobalModule.ReservedLayerKeys.TubeLine, SdoShapeTypes.None, Nothing, 1)
                        Dim coShape2 As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, pinPoint, GlobalModule.ReservedLayerKeys.ControlWireU3U4, SdoShapeTypes.イメージ, Nothing, 1)
                        Dim coShape3 As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, pinPoint, GlobalModule.ReservedLayerKeys.ControlWireCoreU3U4, SdoShapeTypes.イメージ, Nothing, 1)

                        ' selectError only ever goes from False to True, and each later test is
                        ' skipped once it is set.
                        Dim selectError As Boolean = False

                        If coShape Is Nothing Then
                            selectError = True
                        ElseIf (Not coShape2 Is Nothing) OrElse (Not coShape3 Is Nothing AndAlso Not coShape3.Equals(targetShape)) Then
                            selectError = True
                        Else
                            ' The valve must carry a ShutoffValve tag and the tube under it a Tube
                            ' tag. sh and tb are then used by the exclusion and connection tests
                            ' below.
                            Dim sh As ShutoffValve = TryCast(targetShape.Tag, ShutoffValve)
                            Dim tb As Tube = TryCast(coShape.Tag, Tube)
                            If sh Is Nothing OrElse tb Is Nothing Then
                                selectError = True
                            End If

                            If selectError = False Then
                                'add start  2016/12/15　Sdo修正
                                If Not coShape Is Nothing AndAlso GetObjectType(coShape.Tag) = ObjectTypeKeys.配管 Then
                                    'アドレス設定線の端点に乗せた場合
                                    If coShape.Vertexes.Item(0).Identical(pinPoint) OrElse coShape.Vertexes.Item(coShape.Vertexes.Count - 1).Identical(pinPoint) Then
                                        selectError = True
                                    End If
                                End If

                                If selectError = False Then
                                    ' Flow selectors, PMV kits and other shutoff valves reject the
                                    ' move on exact pin equality. Ball valves and page breaks
                                    ' reject it on rectangle contact.
                                    For Each actKit In _activeSystem.FlowSelectors
                                        If Not actKit.Shape Is Nothing Then
                                            Dim tempPinPoint As SdoPoint = CType(actKit.Shape, SdoShape).Pin
                                            '64433_問2
                                            If tempPinPoint.Identical(pinPoint) Then
                                                selectError = True
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If

                                '2017/7/25追加
                                If selectError = False Then
                                    For Each actKit In _activeSystem.PMVKits
                                        If Not actKit.Shape Is Nothing Then
                                            Dim tempPinPoint As SdoPoint = CType(actKit.Shape, SdoShape).Pin
                                            '64433_問2
                                            If tempPinPoint.Identical(pinPoint) Then
                                                selectError = True
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If

                                If selectError = False Then
                                    '64433_問1,64433_問2
                                    For Each actBV In _activeSystem.BallValves
                                        If actBV.Shape IsNot Nothing Then
                                            Dim rectRegion As SdoRectRegion = CType(actBV.Shape, SdoShape).GetRegion.GetRectRegion
                                            Dim targetRectRegion As SdoRectRegion = targetShape.GetRegion.GetRectRegion
                                            If SdoTools.RectContactRect(rectRegion, targetRectRegion) Then
                                                selectError = True
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If

                                '64433_問1,64433_問2
                                '2017/7/25追加
                                If selectError = False Then
                                    For Each actSH In _activeSystem.ShutoffValves
                                        ' The valve being moved is skipped so that it is not
                                        ' matched against its own pin.
                                        If Not actSH Is sh Then
                                            If actSH.Shape Is Nothing = False Then
                                                Dim tempPinPoint As SdoPoint = CType(actSH.Shape, SdoShape).Pin
                                                If tempPinPoint.Identical(pinPoint) Then
                                                    selectError = True
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                                '2017/7/25追加
                                If selectError = False Then
                                    '64433_問1,64433_問2
                                    For Each actPB In _activeSystem.PageBreaks
                                        If actPB.Shape IsNot Nothing Then
                                            Dim rectRegion As SdoRectRegion = CType(actPB.Shape, SdoShape).GetRegion.GetRectRegion
                                            Dim targetRectRegion As SdoRectRegion = targetShape.GetRegion.GetRectRegion
                                            If SdoTools.RectContactRect(rectRegion, targetRectRegion) Then
                                                selectError = True
                                                Exit For
                                            End If
                                        End If
                                    Next

                                    '既に室外機,室内機,換気扇に接続しなければOK'入口経路分岐を移動するときは移動先のPhantomが繋がっていないか確認する
                                    If selectError = False Then

                                        ' A tube of type Fitting cannot hold the valve.
                                        If tb.Type = GlobalModule.TubeTypes.Fitting Then
                                            'フィッティングの場合
                                            selectError = True
                                        Else
                                            ' Walking upstream from tb must find either no shutoff
                                            ' valve or only this one. For example, {sh} passes,
                                            ' while {sh, other} or {other} is rejected; an empty
                                            ' result also goes on to the downstream test.
                                            Dim shs As List(Of ShutoffValve) = _activeSystem.Connection.FindUpperShuroffValves(tb, Nothing)
                                            'tbから何もつながっていない場合でもエラーとする
                                            Dim foundok As Boolean = False
                                            If shs.Any Then
                                                If shs.Count = 1 AndAlso shs.First Is sh Then
                                                    foundok = True
                                                Else
                                                    selectError = True
                                                End If
                                            Else
                                                foundok = True
                                            End If

                                            If selectError = False Then
                                                If foundok = True Then
                                                    shs.Clear()

                                                    ' The same rule holds downstream: the list may be
                                                    ' empty or may contain only sh.
                                                    shs = _activeSystem.Connection.FindDownerShutoffValves(tb, Nothing)
                                                    If shs.Any Then
                                                        If shs.Count = 1 AndAlso shs.First Is sh Then
                                                            foundok = True
                                                        Else
                                                            selectError = True
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                    'end  2016/12/15
                                End If
                            End If
                        End If

                        ' A rejected shutoff valve ends the handler with the same message as the
                        ' selector and header cases.
                        If selectError = True Then
                            MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().[GetString]("D0077M0012"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            e.Cancel = True
                            Exit Sub
                        End If
                End Select
                ' add end 2017/08/28

            Next

            ' The decoration lines are copied into a list first because e.ShapeList is changed
            ' inside the loop. Enumerating the Where query directly would mean removing items from
            ' the collection being enumerated.
            Dim retDecoreShapes As New List(Of SdoShape)
            retDecoreShapes.AddRange(e.ShapeList.Where(Function(row) Not row.Tag Is Nothing AndAlso TypeOf row.Tag Is TubingSystem.DecorationLineData))
            ' InterlockingDeleteLines is rebuilt for each move. Decoration and power-decoration
            ' lines are taken out of the move and the page selection and parked here, and the
            ' failing position checks below clear the list again.
            _activeSystem.InterlockingDeleteLines.Clear()
            For Each row In retDecoreShapes
                If _activeSystem.SdoPage.Selection.Contains(row) Then
                    _activeSystem.SdoPage.Selection.Remove(row)
                End If

                _activeSystem.InterlockingDeleteLines.Add(row)
                e.ShapeList.Remove(row)
            Next

            Dim retDecoreShapesPower As New List(Of SdoShape)
            ' Power-decoration lines get the same treatment. They are gathered into their own list
            ' from e.ShapeList after the first removals.
            retDecoreShapesPower.AddRange(e.ShapeList.Where(Function(row) Not row.Tag Is Nothing AndAlso TypeOf row.Tag Is TubingSystem.PowerDecorationLineData))
            ' After this loop the list holds both the decoration lines added above and the power
            ' decoration lines.
            For Each row In retDecoreShapesPower
                If _activeSystem.SdoPage.Selection.Contains(row) Then
                    _activeSystem.SdoPage.Selection.Remove(row)
                End If

                _activeSystem.InterlockingDeleteLines.Add(row)
                e.ShapeList.Remove(row)
            Next

            ' LargePACMoving returns True to reject, which is the opposite sense of the check
            ' methods in the Else branch.
            If largeFlg Then
                If LargePACMoving(e) Then
                    _activeSystem.InterlockingDeleteLines.Clear()
                    If _activeSystem.IsEditable Then
                        ' After a rejection, the information layer is refreshed only when the
                        ' system is editable and the mode is FloorEdit or LayerEdit.
                        If _inputMode = GlobalModule.InputModeTypes.FloorEdit OrElse _inputMode = GlobalModule.InputModeTypes.LayerEdit Then _activeSystem.Drawing.RefreshInformationLayer(False, False)
                    End If

                    e.Cancel = True
                    Exit Sub
                End If
            Else
                ' アドレス配置完了後、かつアドレス設定の独自配管処理中以外の場合チェック処理実行
                If UnitShapePositionCheck(e) = False Then
                    ' UnitShapePositionCheck runs before ShapePositionCheckByShape. Only its
                    ' failure refreshes the information layer; a failure of the second check just
                    ' clears the list and cancels.
                    _activeSystem.InterlockingDeleteLines.Clear()
                    If _activeSystem.IsEditable Then
                        If _inputMode = GlobalModule.InputModeTypes.FloorEdit OrElse _inputMode = GlobalModule.InputModeTypes.LayerEdit Then _activeSystem.Drawing.RefreshInformationLayer(False, False)
                    End If

                    e.Cancel = True
                    Exit Sub
                ElseIf ShapePositionCheckByShape(e) = False Then
                    _activeSystem.InterlockingDeleteLines.Clear()
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            ' Comments are collected first and deleted only after both scans, so e.ShapeList is
            ' not changed while it is being enumerated. This scan picks comments whose owner is
            ' moving without the comment's own shape; for example, an indoor unit dragged alone
            ' loses its comment, while dragging the unit together with the comment keeps it.
            Dim deleteComment As New List(Of Comment)
            For Each targetShape As SdoShape In e.ShapeList
                Dim tagTypes As ObjectTypeKeys = GetObjectType(targetShape.Tag)
                Select Case tagTypes
                    Case ObjectTypeKeys.室外機, ObjectTypeKeys.室内機, ObjectTypeKeys.全熱交換ユニット, ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー _
                      , ObjectTypeKeys.電磁弁, ObjectTypeKeys.ERVKit, ObjectTypeKeys.シャットオフバルブ, ObjectTypeKeys.Damper
                        For Each cmt As Comment In _activeSystem.Comments
                            If cmt.OwnerObject Is targetShape.Tag Then
                                If e.ShapeList.Contains(cmt.Shape) = False Then
                                    'ラインがあってもいいのではないだろうか
                                    deleteComment.Add(cmt)
                                End If
                            End If
                        Next
                End Select
            Next

            'add start  2016/12/02　Sdo修正
            Dim commentShape = From item In e.ShapeList Where item.Tag IsNot Nothing AndAlso TypeOf item.Tag Is Comment AndAlso (GetObjectType(CType(item.Tag, Comment).OwnerObject) = ObjectTypeKeys.分岐菅 OrElse GetObjectType(CType(item.Tag, Comment).OwnerObject) = ObjectTypeKeys.電磁弁 OrElse GetObjectType(CType(item.Tag, Comment).OwnerObject) = ObjectTypeKeys.シャットオフバルブ) Select item
            ' The second scan covers moving comments that belong to a 分岐菅, 電磁弁 or シャットオフバルブ. Such
            ' a comment is deleted when a tube attached to its owner moves with it, or, for a
            ' branch, when the branch is connected to nothing.
            If commentShape.Any Then
                For Each cmts In commentShape
                    Dim cmt As Comment = TryCast(cmts.Tag, Comment)

                    If cmt Is Nothing Then Continue For

                    Select Case GetObjectType(cmt.OwnerObject)
                        Case ObjectTypeKeys.分岐菅

                            Dim ownerBranch As Branch = cmt.OwnerObject

                            ' A branch with no in or out items has nothing to hold its comment in
                            ' place, so the comment is deleted.
                            If ownerBranch.InItems.Count = 0 AndAlso ownerBranch.OutItems.Count = 0 Then
                                'どこにも繋がっていない分岐にくいついているコメントは削除する
                                deleteComment.Add(cmt)
                            Else
                                ' The Select maps non-tube shapes to Nothing, which is why the
                                ' IsNot Nothing test follows. The first moved tube found among the
                                ' branch's in or out items marks the comment and stops the search.
                                For Each movedTube As Tube In e.ShapeList.Select(Function(sdo) If(TypeOf (sdo.Tag) Is Tube, DirectCast(sdo.Tag, Tube), Nothing))
                                    If movedTube IsNot Nothing Then
                                        Dim chk As Boolean = False
                                        If ownerBranch.OutItems.Count > 0 AndAlso ownerBranch.OutItems.Contains(movedTube) Then
                                            chk = True
                                        ElseIf ownerBranch.InItems.Count > 0 AndAlso ownerBranch.InItems.Contains(movedTube) Then
                                            chk = True
                                        End If
                                        If chk = True Then
                                            'end  2016/12/15
                                            'コメントを削除するための処理
                                            deleteComment.Add(cmt)
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If

                        Case ObjectTypeKeys.電磁弁

                            Dim selector As FlowSelector = cmt.OwnerObject

                            ' Only a selector with a non-multi master loses its comment this way;
                            ' a selector with a multi master or no master keeps it.
                            If Not selector Is Nothing AndAlso Not selector.Master Is Nothing AndAlso selector.Master.IsMulti = False Then

                                For Each movedTube As Tube In e.ShapeList.Select(Function(sdo) If(TypeOf (sdo.Tag) Is Tube, DirectCast(sdo.Tag, Tube), Nothing))
                                    If movedTube IsNot Nothing Then
                                        Dim chk As Boolean = False
                                        If selector.OutItems.Count > 0 AndAlso selector.OutItems.Contains(movedTube) Then
                                            chk = True
                                        ElseIf selector.InItems.Count > 0 AndAlso selector.InItems.Contains(movedTube) Then
                                            chk = True
                                        End If

                                        If chk = True Then
                                            'end  2016/12/15
                                            'コメントを削除するための処理
                                            deleteComment.Add(cmt)
                                            Exit For
                                        End If
                                    End If
                                Next

                            End If

                        Case ObjectTypeKeys.シャットオフバルブ
                            Dim ownerValve As ShutoffValve = cmt.OwnerObject

                            If Not ownerValve Is Nothing AndAlso Not ownerValve.Master Is Nothing Then
                                For Each movedTube As Tube In e.ShapeList.Select(Function(sdo) If(TypeOf (sdo.Tag) Is Tube, DirectCast(sdo.Tag, Tube), Nothing))
                                    If movedTube IsNot Nothing Then
                                        Dim chk As Boolean = False
                                        Dim tembTube As Tube = Nothing

                                        ' Only the valve's first in item and first out item are
                                        ' compared with the moved tube, and the valve needs a
                                        ' master for this test to run.
                                        If ownerValve.InItems.Count > 0 Then
                                            tembTube = TryCast(ownerValve.InItems(0), Tube)

                                            If Not tembTube Is Nothing AndAlso tembTube Is movedTube Then
                                                chk = True
                                            End If
                                        End If

                                        If chk = False Then
                                            If ownerValve.OutItems.Count > 0 Then
                                                tembTube = TryCast(ownerValve.OutItems(0), Tube)

                                                If Not tembTube Is Nothing AndAlso tembTube Is movedTube Then
                                                    chk = True
                                                End If
                                            End If
                                        End If

                                        If chk = True Then
                                            'end  2016/12/15
                                            'コメントを削除するための処理
                                            deleteComment.Add(cmt)
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                    End Select

                Next
            End If
            'end  2016/12/02

            For Each actDeleteComment As Comment In deleteComment
                ' How the owner's reference is cleared depends on the owner type. Unit-like owners
                ' and dampers lose the comment's parent shape and lead line from the page,
                ' branches and headers have NameText cleared, and selectors and valves clear
                ' RoomNameText when the comment's key is the room-name key, or NameText otherwise.
                Dim typeKey As ObjectTypeKeys = GetObjectType(actDeleteComment.OwnerObject)
                Select Case typeKey
                    Case ObjectTypeKeys.室外機,
                         ObjectTypeKeys.室内機,
                         ObjectTypeKeys.全熱交換ユニット,
                         ObjectTypeKeys.ERVKit

                        ' The parent shape is removed from the selection before it is removed from
                        ' the page, so the selection is not left holding a shape that has left the
                        ' page.
                        If Not actDeleteComment.Shape.ParentShape Is Nothing Then
                            If _activeSystem.SdoPage.Selection.Contains(actDeleteComment.Shape.ParentShape) Then
                                _activeSystem.SdoPage.Selection.Remove(actDeleteComment.Shape.ParentShape)
                            End If
                            _activeSystem.SdoPage.Shapes.Remove(actDeleteComment.Shape.ParentShape, True)
                        End If

                        If Not actDeleteComment.LeadLine Is Nothing Then
                            ' The lead line is removed by key, taken through a cast to SdoShape.
                            _activeSystem.SdoPage.Shapes.Remove(CType(actDeleteComment.LeadLine, SdoShape).Key, True)
                        End If
                    Case ObjectTypeKeys.分岐菅
                        Dim ownerBranch As Branch = actDeleteComment.OwnerObject
                        ownerBranch.NameText = Nothing
                    Case ObjectTypeKeys.ヘッダー
                        Dim ownerJoint As HeaderJoint = actDeleteComment.OwnerObject
                        ownerJoint.NameText = Nothing
                    Case ObjectTypeKeys.電磁弁
                        Dim ownerSelector As FlowSelector = actDeleteComment.OwnerObject
                        ' A selector owns two labels, and comparing RoomNameShapeKey with the
                        ' comment's Key tells which of the two this comment was.
                        If ownerSelector.RoomNameShapeKey = actDeleteComment.Key Then
                            ownerSelector.RoomNameText = Nothing
                        Else
                            ownerSelector.NameText = Nothing
                        End If
                    Case ObjectTypeKeys.シャットオフバルブ
                        Dim ownerValve As ShutoffValve = actDeleteComment.OwnerObject
                        If ownerValve.RoomNameShapeKey = actDeleteComment.Key Then
                            ownerValve.RoomNameText = Nothing
                        Else
                            ownerValve.NameText = Nothing
                        End If
                    Case ObjectTypeKeys.Damper

                        If Not actDeleteComment.Shape.ParentShape Is Nothing Then
                            If _activeSystem.SdoPage.Selection.Contains(actDeleteComment.Shape.ParentShape) Then
                                _activeSystem.SdoPage.Selection.Remove(actDeleteComment.Shape.ParentShape)
                            End If
                            _activeSystem.SdoPage.Shapes.Remove(actDeleteComment.Shape.ParentShape, True)
                        End If

                        If Not actDeleteComment.LeadLine Is Nothing Then
                            _activeSystem.SdoPage.Shapes.Remove(CType(actDeleteComment.LeadLine, SdoShape).Key, True)
                        End If
                End Select

                ' For every owner type, including types with no case above, the comment shape is
                ' taken out of the selection, the move list, the page and Comments. A balloon's
                ' image shape is deselected only when the comment shape itself was selected, but
                ' it is removed from the page either way.
                If _activeSystem.SdoPage.Selection.Contains(actDeleteComment.Shape) Then
                    _activeSystem.SdoPage.Selection.Remove(actDeleteComment.Shape)

                    '吹き出しの場合イメージシェイプの選択をはずす
                    If Not actDeleteComment.ImageShape Is Nothing Then
                        _activeSystem.SdoPage.Selection.Remove(actDeleteComment.ImageShape)
                    End If
                End If
                ' Dropping the shape from e.ShapeList keeps the deleted shape out of the snapping
                ' and checks that follow.
                If e.ShapeList.Contains(actDeleteComment.Shape) Then
                    e.ShapeList.Remove(actDeleteComment.Shape)
                End If
                ' The shape is removed from the page only after its selection and move-list
                ' entries are gone.
                _activeSystem.SdoPage.Shapes.Remove(actDeleteComment.Shape, True)

                '吹き出しの場合イメージシェイプを削除する
                If Not actDeleteComment.ImageShape Is Nothing Then
                    _activeSystem.SdoPage.Shapes.Remove(actDeleteComment.ImageShape, True)
                End If
                ' The comment is removed from Comments last, so the owner-type lookups above still
                ' see it whole.
                _activeSystem.Comments.Remove(actDeleteComment)
            Next

            ' linkModeFlag and dragPin decide between moving the whole list by one anchor shape's
            ' correction and snapping each shape on its own.
            Dim linkModeFlag As Boolean = False
            Dim dragPin As SdoPoint = Nothing
            For Each targetShape As SdoShape In e.ShapeList
                Select Case targetShape.ShapeType
                    Case SdoShapeTypes.イメージ
                        ' Images tagged with ShapeTagItem never become the anchor. They are
                        ' snapped individually further down, but only when no other shape anchors
                        ' the move.
                        If Not TypeOf targetShape.Tag Is GlobalModule.ShapeTagItem Then
                            Dim sdoType As ObjectTypeKeys = GetObjectType(targetShape.Tag)
                            Select Case sdoType
                                Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.BranchFitting
                                    ''根元管隠し機能
                                Case ObjectTypeKeys.全熱交換ユニット, ObjectTypeKeys.ERVKit
                                    ' dragPin is how far the pin sits from the centre of its
                                    ' 200-unit cell. For example, Pin.X = 537 gives 537 \ 200 = 2,
                                    ' then 2*200+100 = 500, so dragPin.X = 37; CLng rounds a
                                    ' fractional pin first. Exit For makes this shape the anchor
                                    ' for the whole move.
                                    dragPin = New SdoPoint(targetShape.Pin.X - ((CLng(targetShape.Pin.X) \ 200) * 200 + 100), targetShape.Pin.Y - ((CLng(targetShape.Pin.Y) \ 200) * 200 + 100))
                                    linkModeFlag = True
                                    Exit For
                                Case ObjectTypeKeys.室外機, ObjectTypeKeys.室内機, ObjectTypeKeys.ヘッダー
                                    ' ヘッダーの移動は一つだけ移動するように対象
                                    If (Control.ModifierKeys And Keys.Control) <> Keys.Control Then
                                        dragPin = New SdoPoint(targetShape.Pin.X - ((CLng(targetShape.Pin.X) \ 200) * 200 + 100), targetShape.Pin.Y - ((CLng(targetShape.Pin.Y) \ 200) * 200 + 100))
                                        linkModeFlag = True
                                        Exit For
                                    End If
                                Case ObjectTypeKeys.ヘッダー
                                    If (Control.ModifierKeys And Keys.Control) <> Keys.Control Then
                                        Dim retPoint As SdoPoint = GetCorrectedPoint(targetShape.Pin, targetShape.Tag)
                                        dragPin = New SdoPoint(targetShape.Pin.X - retPoint.X, targetShape.Pin.Y - retPoint.Y)
                                        linkModeFlag = True
                                    End If
                            End Select
                        End If
                    Case SdoShapeTypes.テキスト
                        ' A circuit-breaker text becomes an anchor using the offset from
                        ' GetCorrectedPoint. There is no Exit For here, so a later anchor in the
                        ' list overwrites dragPin.
                        If targetShape.Tag IsNot Nothing AndAlso TypeOf targetShape.Tag Is TubingSystem.CircuitBreakerData Then
                            Dim retPoint As SdoPoint = GetCorrectedPoint(targetShape.Pin, targetShape.Tag)
                            dragPin = New SdoPoint(targetShape.Pin.X - retPoint.X, targetShape.Pin.Y - retPoint.Y)
                            linkModeFlag = True
                        End If
                End Select
            Next

            ' This is computed before the comment images are dropped from the list near the end.
            Dim isAllUnitSelected As Boolean = AllUnitSelected(e.ShapeList)
            '他に画像が連動して動くべきものがある場合それらを取得する
            Dim retImageShapes As New List(Of SdoShape)()
            ' In link mode every shape is shifted by the same dragPin, so the anchor lands on its
            ' corrected point and the other shapes keep their spacing from it. For example,
            ' dragPin (37, -12) subtracts 37 from every X and adds 12 to every Y.
            For Each targetShape As SdoShape In e.ShapeList
                If linkModeFlag Then
                    targetShape.Pin = New SdoPoint(targetShape.Pin.X - dragPin.X, targetShape.Pin.Y - dragPin.Y)
                    targetShape.Refresh()
                Else

                    ' With no anchor, each shape is snapped on its own according to its shape
                    ' type; shape types not listed here keep their dragged position.
                    Select Case targetShape.ShapeType
                        Case SdoShapeTypes.線分, SdoShapeTypes.直角ポリライン, SdoShapeTypes.ポリライン
                            If targetShape.LayerKey <> GlobalModule.ReservedLayerKeys.ControlWireU1U2 Then
                                ' Lines other than those on ControlWireU1U2 are shifted so that
                                ' their first vertex lands on the nearest multiple of 10. For
                                ' example, X = 123 gives (128 \ 10)*10 = 120, a shift of -3, and X
                                ' = 127 gives 130, a shift of +3.
                                Dim dragPinTemp As New SdoPoint(targetShape.Vertexes.Item(0).X - (CLng(targetShape.Vertexes.Item(0).X + 5) \ 10) * 10, targetShape.Vertexes.Item(0).Y - (CLng(targetShape.Vertexes.Item(0).Y + 5) \ 10) * 10)
                                targetShape.Pin = New SdoPoint(targetShape.Pin.X - dragPinTemp.X, targetShape.Pin.Y - dragPinTemp.Y)

                                'adds start 2019/03/07 SPG-533
                                targetShape.Refresh()

                                ' A moved tube line has its size text flagged for reset.
                                If targetShape.LayerKey = GlobalModule.ReservedLayerKeys.TubeLine AndAlso TypeOf targetShape.Tag Is Tube Then
                                    CType(targetShape.Tag, Tube).SizeTextResetFlg = True
                                End If
                            End If

                        Case SdoShapeTypes.イメージ
                            'サイズテキストを元に戻します
                            If TypeOf targetShape.Tag Is GlobalModule.ShapeTagItem Then
                                Dim eraseCondition As ObjectTypeKeys = CType(targetShape.Tag, GlobalModule.ShapeTagItem).ItemType
                                Select Case eraseCondition
                                    Case ObjectTypeKeys.室外機, ObjectTypeKeys.室内機
                                        ' Units tagged with ShapeTagItem go to the centre of their
                                        ' 200-unit cell. For example, 537 becomes 500 and 612
                                        ' becomes 700.
                                        targetShape.Pin = New SdoPoint((CLng(targetShape.Pin.X) \ 200) * 200 + 100, (CLng(targetShape.Pin.Y) \ 200) * 200 + 100)
                                    Case ObjectTypeKeys.ヘッダー, ObjectTypeKeys.BranchFitting, ObjectTypeKeys.電磁弁, ObjectTypeKeys.PMVキット, ObjectTypeKeys.ボールバルブ, ObjectTypeKeys.PageBreak, ObjectTypeKeys.MessagePanel
                                        targetShape.Pin = GetCorrectedPoint(targetShape.Pin, Nothing)
                                End Select
                            Else
                                ' Other images are snapped by tag type. Branches, headers and
                                ' selectors pass their tag to GetCorrectedPoint, the listed
                                ' fittings and valves pass Nothing, and anything else is rounded
                                ' to the nearest 10.
                                Select Case GetObjectType(targetShape.Tag)
                                    Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー, ObjectTypeKeys.電磁弁
                                        targetShape.Pin = GetCorrectedPoint(targetShape.Pin, targetShape.Tag)
                                    Case ObjectTypeKeys.BranchFitting, ObjectTypeKeys.PMVキット, ObjectTypeKeys.ボールバルブ, ObjectTypeKeys.PageBreak, ObjectTypeKeys.MessagePanel, ObjectTypeKeys.シャットオフバルブ
                                        targetShape.Pin = GetCorrectedPoint(targetShape.Pin, Nothing)
                                    Case Else
                                        ' For example, Pin.X = 1234 gives (1239 \ 10)*10 = 1230
                                        ' and a dragPinTemp of 4, so X becomes 1230.
                                        Dim dragPinTemp As New SdoPoint(targetShape.Pin.X - (CLng(targetShape.Pin.X + 5) \ 10) * 10, targetShape.Pin.Y - (CLng(targetShape.Pin.Y + 5) \ 10) * 10)
                                        targetShape.Pin = New SdoPoint(targetShape.Pin.X - dragPinTemp.X, targetShape.Pin.Y - dragPinTemp.Y)
                                End Select
                            End If
                            targetShape.Refresh()

                    End Select
                End If

                '関連する画像(吹き出しの要素等)を取得する
                Select Case targetShape.ShapeType
                    ' This second pass runs in both modes. It re-flags tube size text and gathers
                    ' into retImageShapes the comment shapes whose owner's shape is part of the
                    ' same move.
                    Case SdoShapeTypes.線分, SdoShapeTypes.直角ポリライン, SdoShapeTypes.ポリライン
                        If targetShape.LayerKey <> GlobalModule.ReservedLayerKeys.ControlWireU1U2 AndAlso targetShape.LayerKey = GlobalModule.ReservedLayerKeys.TubeLine AndAlso TypeOf targetShape.Tag Is Tube Then
                            CType(targetShape.Tag, Tube).SizeTextResetFlg = True
                        End If
                    Case SdoShapeTypes.イメージ
                        ' For an image tagged Comment, the owner's shape is looked up only for
                        ' outdoor units, indoor units, ventilators and ERV kits. Any other owner
                        ' leaves imageshapeFromComnt as Nothing before the Contains test.
                        Dim ownerComment As Comment = TryCast(targetShape.Tag, Comment)
                        If ownerComment IsNot Nothing Then
                            Dim imageshapeFromComnt As SdoShape = Nothing
                            Select Case GetObjectType(ownerComment.OwnerObject)
                                Case ObjectTypeKeys.室外機
                                    imageshapeFromComnt = CType(ownerComment.OwnerObject, OutdoorUnit).Shape
                                Case ObjectTypeKeys.室内機
                                    imageshapeFromComnt = CType(ownerComment.OwnerObject, IndoorUnit).Shape
                                Case ObjectTypeKeys.全熱交換ユニット
                                    imageshapeFromComnt = CType(ownerComment.OwnerObject, Ventilator).Shape
                                Case ObjectTypeKeys.ERVKit
                                    imageshapeFromComnt = CType(ownerComment.OwnerObject, ERVKit).Shape
                            End Select
                            ' Continue For moves on to the next shape of the outer loop.
                            If Not e.ShapeList.Contains(imageshapeFromComnt) Then Continue For
                            '選択対象にコメントへのリンク矢印を乗せる
                            retImageShapes.Add(targetShape)

                        End If
                    Case SdoShapeTypes.テキスト
                        Dim retComment As Comment = TryCast(targetShape.Tag, Comment)
                        If retComment IsNot Nothing Then
                            Dim imageshapeFromComnt As SdoShape = Nothing
                            Select Case GetObjectType(retComment.OwnerObject)
                                Case ObjectTypeKeys.配管
                                    'チューブの場合は必要に応じてリンク矢印も選択し直す
                                    imageshapeFromComnt = CType(retComment.OwnerObject, Tube).Shape
                            End Select

                            ' Text comments are gathered only when they belong to a tube whose
                            ' shape is also moving.
                            If e.ShapeList.Contains(imageshapeFromComnt) Then
                                retImageShapes.Add(targetShape)
                            End If
                        End If

                End Select
            Next

            'マウスによる移動以外の画像移動を認めない
            If LineShapePositionCheck(e) = False Then
                ' The line position checks run after snapping, so they see the corrected pins.
                ' Unlike the earlier failures, the information layer is refreshed here only in
                ' FloorEdit.
                If _activeSystem.IsEditable AndAlso _inputMode = GlobalModule.InputModeTypes.FloorEdit Then _activeSystem.Drawing.RefreshInformationLayer(False, False)
                _activeSystem.InterlockingDeleteLines.Clear()
                e.Cancel = True
            ElseIf LineShapePositionCheckByShape(e, False) = False Then
                If _activeSystem.IsEditable AndAlso _inputMode = GlobalModule.InputModeTypes.FloorEdit Then _activeSystem.Drawing.RefreshInformationLayer(False, False)
                _activeSystem.InterlockingDeleteLines.Clear()
                e.Cancel = True
            Else
                'アドレス接続
                If _sdoActivePage.Root.IsAutoLineTipConnection Then
                    ' This runs when auto line-tip connection is on for the page root and the
                    ' system is LC, RAC or IMS. Each tube connected to a moved shape but not
                    ' moving itself has the vertex at its stored function-point index, for the
                    ' matching start or end key, moved to the shape's pin, and the result is
                    ' checked; any failure cancels the move.
                    If _activeSystem.IsLC OrElse _activeSystem.IsRAC OrElse _activeSystem.IsIMS Then
                        For Each shape As SdoShape In e.ShapeList
                            Dim sysObj As ISystemObject = TryCast(shape.Tag, ISystemObject)
                            ' Shapes for which Tube.GetConnectedShape returns no connected shape
                            ' are skipped.
                            Dim ghostShape As SdoShape = Tube.GetConnectedShape(sysObj)

                            If Not ghostShape Is Nothing Then
                                If sysObj.InItems.Count > 0 Then
                                    For Each item In sysObj.InItems
                                        'まったき親
                                        Dim tmpTube As Tube = TryCast(CType(item, ISystemObject), Tube)
                                        ' Tubes that are themselves part of the move are left to
                                        ' the line checks above and are not rerouted here.
                                        If Not tmpTube Is Nothing AndAlso Not tmpTube.Shape Is Nothing AndAlso Not e.ShapeList.Contains(tmpTube.Shape) Then
                                            Dim points As New SdoPointCollection
                                            ' The trial works on a new collection filled from the
                                            ' tube's vertices, and both position checks run on
                                            ' that collection.
                                            points.Import(CType(tmpTube.Shape, SdoShape).Vertexes)
                                            ' Right-angle polylines and plain lines each use their
                                            ' own MoveVertexePoint; any other tube shape type is
                                            ' checked with its vertices unchanged.
                                            If tmpTube.Shape.ShapeType = SdoShapeTypes.直角ポリライン Then
                                                If tmpTube.StartConnectedShapeKey = shape.Key Then
                                                    SdoRightAnglePolylineShape.MoveVertexePoint(points, tmpTube.StartConnectedFunctionPointIndex, shape.Pin)
                                                ElseIf tmpTube.EndConnectedShapeKey = shape.Key Then
                                                    SdoRightAnglePolylineShape.MoveVertexePoint(points, tmpTube.EndConnectedFunctionPointIndex, shape.Pin)
                                                End If
                                            ElseIf tmpTube.Shape.ShapeType = SdoShapeTypes.線分 Then
                                                If tmpTube.StartConnectedShapeKey = shape.Key Then
                                                    SdoLineShape.MoveVertexePoint(points, tmpTube.StartConnectedFunctionPointIndex, shape.Pin)
                                                ElseIf tmpTube.EndConnectedShapeKey = shape.Key Then
                                                    SdoLineShape.MoveVertexePoint(points, tmpTube.EndConnectedFunctionPointIndex, shape.Pin)
                                                End If
                                            End If
                                            ' Exit For leaves only the in-item loop. The out-item
                                            ' loop is guarded by e.Cancel, and the shape loop
                                            ' exits on it below.
                                            If Not SdoPointCollectionPositionCheck(points, tmpTube.Shape.ShapeType, CType(tmpTube.Shape, SdoShape).Key) Then e.Cancel = True : Exit For
                                            If Not SdoPointCollectionPositionCheckByShape(points, False) Then e.Cancel = True : Exit For
                                        End If
                                    Next
                                End If

                                ' Out items get the same trial reroute and checks, but only when
                                ' the in items have not already cancelled the move.
                                If e.Cancel = False AndAlso sysObj.OutItems.Count > 0 Then
                                    For Each item In sysObj.OutItems

                                        Dim tmpTube As Tube = TryCast(CType(item, ISystemObject), Tube)
                                        If Not tmpTube Is Nothing AndAlso Not tmpTube.Shape Is Nothing AndAlso Not e.ShapeList.Contains(tmpTube.Shape) Then
                                            Dim points As New SdoPointCollection
                                            points.Import(CType(tmpTube.Shape, SdoShape).Vertexes)
                                            If tmpTube.Shape.ShapeType = SdoShapeTypes.直角ポリライン Then
                                                If tmpTube.StartConnectedShapeKey = shape.Key Then
                                                    SdoRightAnglePolylineShape.MoveVertexePoint(points, tmpTube.StartConnectedFunctionPointIndex, shape.Pin)
                                                ElseIf tmpTube.EndConnectedShapeKey = shape.Key Then
                                                    SdoRightAnglePolylineShape.MoveVertexePoint(points, tmpTube.EndConnectedFunctionPointIndex, shape.Pin)
                                                End If
                                            ElseIf tmpTube.Shape.ShapeType = SdoShapeTypes.線分 Then
                                                If tmpTube.StartConnectedShapeKey = shape.Key Then
                                                    SdoLineShape.MoveVertexePoint(points, tmpTube.StartConnectedFunctionPointIndex, shape.Pin)
                                                ElseIf tmpTube.EndConnectedShapeKey = shape.Key Then
                                                    SdoLineShape.MoveVertexePoint(points, tmpTube.EndConnectedFunctionPointIndex, shape.Pin)
                                                End If
                                            End If

                                            If Not SdoPointCollectionPositionCheck(points, tmpTube.Shape.ShapeType, CType(tmpTube.Shape, SdoShape).Key) Then e.Cancel = True : Exit For
                                            If Not SdoPointCollectionPositionCheckByShape(points, False) Then e.Cancel = True : Exit For
                                        End If
                                    Next
                                End If
                            End If

                            'キャンセル時に終了
                            If e.Cancel = True Then Exit For
                        Next
                    End If
                End If

                'チェックに乗った画像を選択から外します
                For Each removeImage In retImageShapes
                    ' The gathered comment shapes leave the move list only on this accepted path;
                    ' when the move is cancelled they stay in it.
                    e.ShapeList.Remove(removeImage)
                Next

                ' isAllUnitSelected was computed before these removals and before snapping.
                If isAllUnitSelected Then
                    'ユニットだけを選択している場合

                    If linkModeFlag Then
                        ' dragPin is turned into the event offset minus the anchor's correction.
                        ' For example, Offset.X = 40 and dragPin.X = 37 give 3.
                        dragPin.X = e.Offset.X - dragPin.X
                        dragPin.Y = e.Offset.Y - dragPin.Y

                        'PMVの場合とかでコメントを含めて移動したいケースがある
                        _directShapeMoved = True
                    End If
                End If
            End If

        End If
    End Sub

#End Region  'プライベートメソッド

End Class  'SPGDSSdoWrapper
