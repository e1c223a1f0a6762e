' Turns shapes that the drawing page is about to add into model objects of the active system, and
' refuses adds that break placement rules. A pre-filter first strips outdoor units from the event
' list, then a validation block and paste-only checks can cancel the whole add, and a paste may be
' moved onto a 100-unit grid. The main loop switches on shape type and then on the tag or input
' mode: it creates or re-keys the model object, moves shape.Tag onto it, and may split a drawn
' wire into extra shapes. Queued deletions, the split-off wire parts and the deferred import of
' indoor units that were given a new key are applied only after that loop. The last two rely on
' lists the loop fills.
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

    ''' <summary>
    ''' Runs before shapes are added to the page. Each accepted shape gets a model object in
    ''' _activeSystem as its Tag, and setting e.Cancel refuses the whole add. Validation runs first
    ''' for every action except drag-drop; then shapes are converted one by one; removals, split
    ''' wire parts and deferred indoor imports are applied at the end.
    ''' </summary>
    Private Sub _sdoActivePage_ShapeAdding(sender As Object, e As SdoCancelShapesEventArgs) Handles _sdoActivePage.ShapeAdding

        ' Shapes to drop are collected during the loop and removed from e.ShapeList and the page
        ' only after it.
        Dim deleteShapeList As List(Of SdoShape) = New List(Of SdoShape)()

        ' Outdoor units are stripped from the list unless the argument is "New" or an undo/redo
        ' brings them back. Each is removed from the page and from the list, and a list left empty
        ' cancels the add.
        If (e.Argument IsNot Nothing AndAlso CStr(e.Argument) = "New") OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
        Else
            '衝突した回路図CollectionからOutdoorUnitを全て削除
            If e.ShapeList.Where(Function(item As SdoShape) TypeOf item.Tag Is OutdoorUnit).Any Then
                ' This query is lazy and is evaluated again on each Contains, against the list as
                ' it shrinks.
                Dim yuka_temp2 = e.ShapeList.Where(Function(item As SdoShape) TypeOf item.Tag Is OutdoorUnit)
                ' Walks backwards so RemoveAt does not shift indexes not yet visited.
                For i As Integer = e.ShapeList.Count - 1 To 0 Step -1
                    If Not yuka_temp2.Contains(e.ShapeList(i)) Then
                        Continue For
                    End If
                    ' The shape is taken off the page first and then out of the event list, while
                    ' e.ShapeList(i) still refers to it, so both removals act on the same object.
                    _activeSystem.SdoPage.Shapes.Remove(e.ShapeList(i), True)
                    e.ShapeList.RemoveAt(i)
                Next

                ' An empty list here means every shape in it was an outdoor unit, so nothing is
                ' left to add and the event is refused.
                If e.ShapeList.Count = 0 Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If

        ' Validation is skipped for a tool box drop. Inside this block only Add takes the empty
        ' branches below.
        Dim isToolBoxDrop As Boolean = e.ActionType = ShapeEventActionTypes.Paste AndAlso CType(sender, SdoPage).OperationModeCustomShapeUniqueName = ToolBoxDropMode
        ' isToolBoxDrop is True only for a Paste while the page reports the toolbox-drop mode.
        ' Add, Input, undo/redo and an ordinary paste all run the checks in this block.
        If Not isToolBoxDrop Then

            ' The system is matched by comparing its Text with a literal string. A system with any
            ' other text skips this Ctrl refusal.
            If _activeSystem.Text = "Central Controls" Then
                ' Control.ModifierKeys is the keyboard state when the event runs, not when the
                ' action began. With Ctrl held nothing may be added to the Central Controls
                ' system.
                Dim ctrlPressed As Boolean = (Control.ModifierKeys And Keys.Control) = Keys.Control
                If ctrlPressed Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            ' #3371 imageの貼り付けをCheckする
            If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                ' A lone riser image added with Ctrl held is refused.
                If e.ShapeList.Count = 1 Then
                    ' Both the shape's own type and its tag's type must match. A riser tag on a
                    ' non-image shape, or an image with another tag, passes this test.
                    If TypeOf (e.ShapeList(0)) Is SdoImageShape AndAlso TypeOf (e.ShapeList(0).Tag) Is Riser Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            End If

            ' Refused with a message when OutdoorUnitShapePasteCheckOnly reports true and the
            ' system already has an outdoor unit.
            If Me.OutdoorUnitShapePasteCheckOnly(e) Then
                'DualSystemの貼り付け
                If _activeSystem.OutdoorUnits.Count > 0 Then
                    ' The message is shown and the whole add is refused, even when other shapes in
                    ' the list could have been placed.
                    MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance.GetString(MessageManager.Message.OutdoorUnit_Exists), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            ' The unit position check runs only for VRF and Flex Air systems.
            If (_activeSystem.IsVRF = True OrElse _activeSystem.isFlexAir = True) Then
                ' For an Add action the unit position check is skipped. Any other action type runs
                ' UnitShapePositionCheck, and a False result refuses the whole add.
                If e.ActionType = ShapeEventActionTypes.Add Then
                Else
                    If UnitShapePositionCheck(e) = False Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            End If

            ' Every non-drag-drop add must pass the line position check.
            If LineShapePositionCheck(e) = False Then
                e.Cancel = True
                Exit Sub
            End If
            '#2869回路図CopyにてCheck
            If e.ActionType = ShapeEventActionTypes.Add Then
            Else
                ' Add is exempt here, so a shape added with the Add action faces only
                ' LineShapePositionCheck above. Other actions also run the shape-based line check.
                If LineShapePositionCheckByShape(e, True) = False Then
                    ' A failed shape-based line check is tolerated while drawing control wires or
                    ' decoration lines.
                    If (InputMode <> GlobalModule.InputModeTypes.ControlWire) And (InputMode <> GlobalModule.InputModeTypes.DecorationLine) Then
                        ' The non-short-circuit And evaluates both comparisons. The add is
                        ' cancelled only when the input mode is neither ControlWire nor
                        ' DecorationLine.
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            End If

            ' ShapePositionCheckByShape runs for every action that reached this point, Add
            ' included.
            If ShapePositionCheckByShape(e) = False Then
                e.Cancel = True
                Exit Sub
            End If

            '2022/03/16 追加
            If CheckShapeInputMode(e) Then
                ' Here a True result means refusal, the opposite sense from the position checks
                ' above, which refuse on False.
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' Runs before the per-shape loop, which reads _inputMode for text layers and drawn lines.
        If e.ActionType = ShapeEventActionTypes.UndoRedo _
            OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
            ' Runs only for undo/redo events, and before any shape is converted.
            SetInputModeForUndoRedoShape(e.ShapeList)
        End If

        ' Paste-only refusals: a flow selector into a system that is not 3-way, an outdoor unit
        ' from another division, outside the document's second region or missing from FixedDatas,
        ' and any DX kit indoor unit.
        If e.ActionType = ShapeEventActionTypes.Paste AndAlso Not isToolBoxDrop Then
            '統合空調により追加*****
            If e.ShapeList.Where(Function(item As SdoShape) TypeOf item.Tag Is FlowSelector).Any _
                AndAlso _activeSystem IsNot Nothing AndAlso _activeSystem.SystemDivision IsNot Nothing _
                AndAlso _activeSystem.SystemDivision.Is3way = False Then
                ' The selector is refused only when _activeSystem and its SystemDivision both
                ' exist and the division is not 3-way. Without a division the selector passes this
                ' check.
                MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0001M0110"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True
                Exit Sub
            End If
            'ここまで統合空調により追加*****

            Dim E_Paste_OutdoorUnits = e.ShapeList.Where(Function(item As SdoShape) TypeOf item.Tag Is OutdoorUnit).Where(Function(item As SdoShape) CType(item.Tag, OutdoorUnit).Master.Division.Key <> ActiveSystem.SystemDivision.Key OrElse Not CType(item.Tag, OutdoorUnit).Master.RegionKeys.Contains(CInt(ActiveSystem.Document.Properties.SecondRegion)) OrElse Not FixedDatas.OutdoorUnits.Contains(CType(item.Tag, OutdoorUnit).Master.Key))
            ' Any() evaluates the lazy query here. For each pasted outdoor unit the query reads
            ' its master's division, region keys and key, and ActiveSystem.SystemDivision.Key. One
            ' failing unit refuses the whole paste.
            If E_Paste_OutdoorUnits.Any() Then
                '2477 同じリージョンの室外機のコピペONLY
                MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0001M0156"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True
                Exit Sub
            End If


            '#2717
            If (e.ShapeList.Where(Function(item As SdoShape) TypeOf item.Tag Is IndoorUnit).Where(Function(item As SdoShape) (CType(item.Tag, IndoorUnit).IsDxKit = True)).Any()) Then

                ' One DX kit indoor unit anywhere in the pasted list refuses the whole paste,
                ' whatever else the list holds.
                MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0001M0133"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True
                Exit Sub
            End If

            ' On paste, the first qualifying unit shape picks an offset that moves the whole
            ' pasted set so that this shape's pin lands on the centre of its 100-unit grid cell.
            ' Every shape moves by the same amount, so their positions relative to each other are
            ' kept.
            Dim yuka As Boolean = False
            ' yukaPos holds an offset, not a position. It is the amount subtracted from every
            ' pasted pin in the second loop.
            Dim yukaPos As New SdoPoint
            ' Only image shapes are inspected. The first one whose object type qualifies sets the
            ' offset, and Exit For ends the search, so later shapes never change it.
            For Each item As SdoShape In e.ShapeList

                Select Case item.ShapeType
                    Case SdoShapeTypes.イメージ
                        Select Case GlobalModule.GetObjectType(item.Tag)
                            Case ObjectTypeKeys.室外機, ObjectTypeKeys.室内機, ObjectTypeKeys.全熱交換ユニット
                                ' With Ctrl held, outdoor, indoor and ventilator shapes do not
                                ' pick the offset and the search goes on to the next shape. The
                                ' base, ERV kit and IGBT types below pick it whether Ctrl is held
                                ' or not.
                                If (Control.ModifierKeys And Keys.Control) <> Keys.Control Then
                                    ' Example: pin X 1234 gives 1234 \ 100 * 100 + 50 = 1250 and
                                    ' an offset of -16; subtracting the offset below moves X to
                                    ' 1250. CLng rounds to even at .5 and \ truncates toward zero,
                                    ' so X -1234 gives -1150, the centre of the cell on the zero
                                    ' side.
                                    yukaPos = New SdoPoint(item.Pin.X - ((CLng(item.Pin.X) \ 100L) * 100L + 50L), item.Pin.Y - ((CLng(item.Pin.Y) \ 100L) * 100L + 50L)) '#3346
                                    yuka = True
                                    Exit For
                                End If
                            ' These three types set the offset without the Ctrl test, using the
                            ' same cell-centre formula as the unit types above.
                            Case ObjectTypeKeys.FanVibrationProofBase, ObjectTypeKeys.ERVKit, ObjectTypeKeys.IGBT
                                yukaPos = New SdoPoint(item.Pin.X - ((CLng(item.Pin.X) \ 100L) * 100L + 50L), item.Pin.Y - ((CLng(item.Pin.Y) \ 100L) * 100L + 50L)) '#3346
                                yuka = True
                                Exit For
                        End Select
                End Select
            Next

            ' The second pass applies one offset to every shape in the list, images, text and
            ' lines alike, so nothing moves relative to the rest.
            For Each item As SdoShape In e.ShapeList
                ' yuka stays False when no qualifying shape was found, and then no pasted shape
                ' moves.
                If yuka Then
                    ' Subtracting the offset: with an offset of (-16, 20), a pin at (500, 700)
                    ' moves to (516, 680).
                    item.Pin = New SdoPoint(item.Pin.X - yukaPos.X, item.Pin.Y - yukaPos.Y)
                    item.Refresh()
                End If
            Next
        End If

        ' Reset for every event; only header-joint and leak-detector drops from the toolbox raise
        ' it again.
        _shapeAddChainStopFlg = False

        '#3320
        Dim indoorUnitListDic As New SortedList(Of Double, SortedList(Of Double, IndoorUnit())) ' Key：Y座標 Item_Key:X座標 Item_Value：IndoorUnitList

        ' Holds parts split off drawn wires; they are appended to e.ShapeList only after the loop
        ' over it.
        Dim addShapeList As New List(Of SdoShape)

        ' The loop's own code never adds to or removes from e.ShapeList. Shapes to drop go to
        ' deleteShapeList and split wire parts go to addShapeList, and both are applied after the
        ' loop.
        For Each shape As SdoShape In e.ShapeList

            ' Inside the With block, .ShapeType and .LayerKey refer to this shape. The image case
            ' relies on .LayerKey for the floor conversion at its end.
            With shape

                Select Case .ShapeType

                    Case SdoShapeTypes.テキスト

                        ' On paste, a comment with an owner or with status 300 is dropped; a free
                        ' comment becomes a new Comment in the active system with the same status
                        ' and no owner. Pasted text with any other tag is kept unchanged.
                        If e.ActionType = ShapeEventActionTypes.Paste Then
                            If TypeOf shape.Tag Is Comment Then
                                Dim copiedComment As Comment = CType(shape.Tag, Comment)
                                If copiedComment.OwnerObject IsNot Nothing OrElse copiedComment.Status = 300 Then
                                    deleteShapeList.Add(shape)
                                Else
                                    ' Comments.Add creates the Comment inside the active system
                                    ' first. Status, owner and shape are then filled from the
                                    ' pasted source, so the copy becomes a free comment.
                                    Dim newComment As Comment = Me.ActiveSystem.Comments.Add()
                                    Dim sourceComment As Comment = CType(shape.Tag, Comment)
                                    newComment.Status = sourceComment.Status
                                    newComment.OwnerObject = Nothing
                                    ' The text shape and the new Comment point at each other: the
                                    ' Comment's Shape here, and the shape's Tag on the next line.
                                    newComment.Shape = CType(shape, SdoTextShape)
                                    shape.Tag = newComment
                                End If
                            End If
                        Else
                            ' skipFlg marks text that has already been fully handled or set aside.
                            ' The free-comment conversion below then does not run for it.
                            Dim skipFlg As Boolean = False
                            ' On Undo, a normal comment owned by a tube is taken off the page and
                            ' no Comment is made for it; power-supply and U1U2 text data are
                            ' linked again to their shapes.
                            If e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                ' Select Case True runs the first Case whose test is True, so each
                                ' tag is handled by at most one of these branches.
                                Select Case True
                                    Case TypeOf shape.Tag Is Comment
                                        Dim undoComment As Comment = CType(shape.Tag, Comment)
                                        If undoComment.Status = CommentStatusKeys.Normal AndAlso TypeOf undoComment.OwnerObject Is Tube Then
                                            ' This shape leaves the page here and not through
                                            ' deleteShapeList, so it stays in e.ShapeList for the
                                            ' steps after the loop.
                                            _sdoActivePage.Shapes.Remove(shape, True)
                                            skipFlg = True
                                        End If
                                    Case TypeOf shape.Tag Is TubingSystem.PowerSupplyTextData
                                        Dim powerSupplyTextShape As SdoTextShape = CType(shape, SdoTextShape)
                                        Dim powerSupplyTextData As TubingSystem.PowerSupplyTextData = CType(shape.Tag, TubingSystem.PowerSupplyTextData)
                                        skipFlg = True
                                        ' Matched by reference, not by value; an object already in
                                        ' the list gets the shape again instead of being added
                                        ' twice.
                                        Dim existingTextData As TubingSystem.PowerSupplyTextData = _activeSystem.PowerSupplyTextDataList.Where(Function(item As TubingSystem.PowerSupplyTextData) item Is powerSupplyTextData).FirstOrDefault
                                        ' A restored object that is missing from the list is added
                                        ' back. Either way the shape's Tag ends up on the object
                                        ' held by the list.
                                        If existingTextData Is Nothing Then
                                            _activeSystem.PowerSupplyTextDataList.Add(powerSupplyTextData)
                                            powerSupplyTextShape.Tag = powerSupplyTextData
                                            powerSupplyTextData.Shape = powerSupplyTextShape
                                            ' In both branches TakeInShapeParam is called only
                                            ' after the data object's Shape has been set to the
                                            ' restored text shape.
                                            powerSupplyTextData.TakeInShapeParam()
                                        Else
                                            powerSupplyTextShape.Tag = existingTextData
                                            existingTextData.Shape = powerSupplyTextShape
                                            existingTextData.TakeInShapeParam()
                                        End If
                                    ' Added back only when the same object is not already in the
                                    ' list; either way the shape is linked to it again.
                                    Case TypeOf shape.Tag Is TubingSystem.U1U2TextData
                                        Dim u1u2TextShape As SdoTextShape = CType(shape, SdoTextShape)
                                        Dim u1u2TextData As TubingSystem.U1U2TextData = CType(shape.Tag, TubingSystem.U1U2TextData)
                                        u1u2TextData.Shape = u1u2TextShape
                                        u1u2TextShape.Tag = u1u2TextData
                                        skipFlg = True
                                        If Not _activeSystem.U1U2TextDataList.Where(Function(item As TubingSystem.U1U2TextData) item Is u1u2TextData).Any Then
                                            _activeSystem.U1U2TextDataList.Add(u1u2TextData)
                                        End If
                                        u1u2TextData.TakeInShapeParam()
                                End Select
                            End If

                            ' This covers the non-paste actions. Any owned comment the undo cases
                            ' above did not handle is queued for deletion instead of being copied.
                            If Not skipFlg AndAlso TypeOf shape.Tag Is Comment AndAlso CType(shape.Tag, Comment).OwnerObject IsNot Nothing Then
                                deleteShapeList.Add(shape)
                                skipFlg = True
                            End If

                            ' Text that is drawn, dropped or restored without a special tag
                            ' becomes a free comment with Normal status.
                            If Not skipFlg Then
                                Dim newComment As Comment = Me.ActiveSystem.Comments.Add()
                                ' A Comment tag that reaches this point has no owner, because
                                ' owned comments were set aside just above, so only its status is
                                ' carried over.
                                If TypeOf shape.Tag Is Comment Then
                                    Dim sourceComment As Comment = CType(shape.Tag, Comment)
                                    If sourceComment.OwnerObject IsNot Nothing Then
                                        deleteShapeList.Add(shape)
                                    Else
                                        newComment.Status = sourceComment.Status
                                    End If
                                Else
                                    newComment.Status = CommentStatusKeys.Normal
                                    newComment.OwnerObject = Nothing
                                End If
                                newComment.Shape = CType(shape, SdoTextShape)
                                shape.Tag = newComment

                                ' Text made in tube, control-wire or power-wire mode goes to that
                                ' mode's layer; other modes keep the layer already set. The floor
                                ' conversion at the end of the image case does not apply to text.
                                Select Case _inputMode
                                    Case GlobalModule.InputModeTypes.Tube
                                        ' Layer keys 110, 111 and 112 are used as given. Unlike
                                        ' the wire layers they are not passed through
                                        ' ConvertToActiveFloorLayerKey.
                                        shape.LayerKey = 110
                                    Case GlobalModule.InputModeTypes.ControlWire
                                        shape.LayerKey = 111
                                    Case GlobalModule.InputModeTypes.PowerSupplyWire
                                        shape.LayerKey = 112
                                End Select

                                ' A freshly drawn text opens the editor. An empty text or a closed
                                ' editor cancels the whole event, but the loop still runs for the
                                ' remaining shapes.
                                If e.ActionType = ShapeEventActionTypes.Input Then
                                    If EditFreeText(shape.Pin, CType(shape, SdoTextShape)) Then
                                        ' The length is read after the editor returns, so the text
                                        ' entered in the editor decides whether an empty text
                                        ' refuses the add.
                                        If CType(shape, SdoTextShape).Text.Length = 0 Then
                                            e.Cancel = True
                                        Else
                                            ' A kept text is brought forward with ZOrder(0),
                                            ' whether it was drawn here or restored.
                                            shape.ZOrder(0)
                                        End If
                                    Else
                                        e.Cancel = True
                                    End If
                                Else
                                    shape.ZOrder(0)
                                End If
                            End If
                        End If

                    ' Only circuit-breaker rectangles restored by undo or redo are handled. Every
                    ' other rectangle passes through this case unchanged.
                    Case SdoShapeTypes.長方形

                        ' Exact type match, so a subclass of CircuitBreakerData is not linked
                        ' again. The data object is re-added by reference when missing, otherwise
                        ' the existing one takes the shape.
                        If e.ActionType = ShapeEventActionTypes.UndoRedo AndAlso shape.Tag IsNot Nothing AndAlso shape.Tag.GetType() Is GetType(TubingSystem.CircuitBreakerData) Then
                            Dim breakerShape As SdoRectangleShape = CType(shape, SdoRectangleShape)
                            Dim breakerData As TubingSystem.CircuitBreakerData = CType(breakerShape.Tag, TubingSystem.CircuitBreakerData)
                            ' Matched by reference with Is, as for the text data above. A
                            ' value-equal but distinct object counts as missing.
                            Dim existingBreakerData As TubingSystem.CircuitBreakerData = _activeSystem.CircuitBreakerDataList.Where(Function(item As TubingSystem.CircuitBreakerData) item Is breakerData).FirstOrDefault
                            If existingBreakerData Is Nothing Then
                                _activeSystem.CircuitBreakerDataList.Add(breakerData)
                                shape.Tag = breakerData
                                breakerData.Shape = breakerShape
                                breakerData.TakeInShapeParam()
                            Else
                                breakerShape.Tag = existingBreakerData
                                existingBreakerData.Shape = breakerShape
                                existingBreakerData.TakeInShapeParam()
                            End If
                        End If

                    ' Straight lines, polylines and right-angle polylines share this branch.
                    ' Restored lines are rebuilt from their old tag, and drawn or pasted lines go
                    ' through the input-mode branch.
                    Case SdoShapeTypes.線分, SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン

                        ' undo/redo rebuilds the object from the tag that the restored shape still
                        ' carries. Other actions decide by the current input mode instead.
                        If e.ActionType = ShapeEventActionTypes.UndoRedo Then
                            ' A restored line without a tag is left as it is, apart from the
                            ' ZOrder call after this block.
                            If shape.Tag IsNot Nothing Then
                                ' Tags are matched by exact type. Tube and LinkSystem are rebuilt
                                ' with their old keys; ControlWire and decoration lines get new
                                ' objects; the PowerWire object itself is added back. All wire
                                ' kinds go to the active floor's layer.
                                Dim tagType As Type = shape.Tag.GetType()
                                If tagType Is GetType(Tube) Then
                                    _activeSystem.InitializeSpgSdoPolylineShape(shape, GlobalModule.InputModeTypes.Tube, 0)
                                    Dim undoTube As Tube = CType(shape.Tag, Tube)
                                    ' Tubes.Add gets the old key, so the restored Tube has the
                                    ' same key as the one that was removed.
                                    Dim newTube As Tube = _activeSystem.Tubes.Add(undoTube.Key)
                                    shape.Tag = newTube
                                    newTube.Shape = CType(shape, SdoPolylineShape)
                                    ' The layer of the old shape is copied when there was one.
                                    If undoTube.Shape IsNot Nothing Then
                                        CType(newTube.Shape, SdoShape).LayerKey = CType(undoTube.Shape, SdoShape).LayerKey
                                        CType(newTube.Shape, SdoShape).Refresh()
                                    End If

                                ElseIf tagType Is GetType(ControlWire) Then
                                    _activeSystem.InitializeSpgSdoPolylineShape(shape, GlobalModule.InputModeTypes.ControlWire, 0)
                                    Dim undoWire As ControlWire = CType(shape.Tag, ControlWire)
                                    ' AddControlWireByShape returns the new ControlWire. Of the
                                    ' restored wire only its Type is copied, and the floor key
                                    ' becomes the active floor.
                                    Dim newWire As ControlWire = _activeSystem.AddControlWireByShape(shape)
                                    newWire.Type = undoWire.Type
                                    newWire.FloorKey = _activeSystem.ActiveFloorKey
                                    ' Control wire layers are always the active floor's version of
                                    ' base key 2, never the old shape's layer.
                                    CType(newWire.Shape, SdoShape).LayerKey = _activeSystem.ConvertToActiveFloorLayerKey(2)
                                    If _activeSystem.IsLC OrElse _activeSystem.IsRAC OrElse _activeSystem.IsIMS Then
                                        ' Brown for LC, RAC and IMS systems and DarkGreen for all
                                        ' others. The same colour rule recurs throughout this
                                        ' method for control wires, decoration lines and split
                                        ' wire parts.
                                        shape.LineColor = Color.Brown
                                    Else
                                        shape.LineColor = Color.DarkGreen
                                    End If
                                    CType(newWire.Shape, SdoShape).Refresh()
                                    newWire.TakeInShapeParam()

                                ElseIf tagType Is GetType(TubingSystem.DecorationLineData) Then
                                    ' Decoration lines are initialised with the ControlWire input
                                    ' mode, and they get the same colour and layer as control
                                    ' wires.
                                    _activeSystem.InitializeSpgSdoPolylineShape(shape, GlobalModule.InputModeTypes.ControlWire, 0)
                                    If _activeSystem.IsLC OrElse _activeSystem.IsRAC OrElse _activeSystem.IsIMS Then
                                        shape.LineColor = Color.Brown
                                    Else
                                        shape.LineColor = Color.DarkGreen
                                    End If
                                    ' Entries already pointing at this shape are copied to a
                                    ' separate list first, so removing them does not alter the
                                    ' collection being enumerated.
                                    Dim oldDataList = _activeSystem.DecorationLineDataList.Where(Function(item As TubingSystem.DecorationLineData) item.Shape Is shape)
                                    Dim removeDataList As New List(Of TubingSystem.DecorationLineData)
                                    For Each oldData As TubingSystem.DecorationLineData In oldDataList
                                        removeDataList.Add(oldData)
                                    Next
                                    For Each removeData As TubingSystem.DecorationLineData In removeDataList
                                        If _activeSystem.DecorationLineDataList.Contains(removeData) Then
                                            _activeSystem.DecorationLineDataList.Remove(removeData)
                                        End If
                                    Next
                                    ' After the removal above, the fresh DecorationLineData is the
                                    ' only entry in the list that points at this shape.
                                    Dim newLineData As New TubingSystem.DecorationLineData
                                    _activeSystem.DecorationLineDataList.Add(newLineData)
                                    shape.Tag = newLineData
                                    newLineData.Shape = CType(shape, SdoPolylineShape)
                                    newLineData.FloorKey = _activeSystem.ActiveFloorKey
                                    CType(newLineData.Shape, SdoShape).LayerKey = _activeSystem.ConvertToActiveFloorLayerKey(2)
                                    CType(newLineData.Shape, SdoShape).Refresh()
                                    newLineData.TakeInShapeParam()

                                ElseIf tagType Is GetType(PowerWire) Then
                                    ' Same two-step removal as for decoration lines.
                                    Dim oldWireList = _activeSystem.PowerWires.Where(Function(item As PowerWire) item.Shape Is shape)
                                    Dim removeWireList As New List(Of PowerWire)
                                    For Each oldWire As PowerWire In oldWireList
                                        removeWireList.Add(oldWire)
                                    Next
                                    For Each removeWire As PowerWire In removeWireList
                                        If _activeSystem.PowerWires.Contains(removeWire) Then
                                            _activeSystem.PowerWires.Remove(removeWire)
                                        End If
                                    Next
                                    ' Unlike the other line kinds, the restored PowerWire object
                                    ' itself is added back rather than a new one.
                                    Dim undoPowerWire As PowerWire = CType(shape.Tag, PowerWire)
                                    _activeSystem.PowerWires.Add(undoPowerWire)
                                    shape.Tag = undoPowerWire
                                    undoPowerWire.Shape = CType(shape, SdoPolylineShape)
                                    undoPowerWire.FloorKey = _activeSystem.ActiveFloorKey
                                    ' Power wires use the active floor's version of base key 4.
                                    CType(undoPowerWire.Shape, SdoShape).LayerKey = _activeSystem.ConvertToActiveFloorLayerKey(4)
                                    CType(undoPowerWire.Shape, SdoShape).Refresh()
                                    undoPowerWire.TakeInShapeParam()

                                ElseIf tagType Is GetType(TubingSystem.PowerDecorationLineData) Then
                                    ' Power decoration lines use the same remove-then-rebuild
                                    ' steps. They are not passed through
                                    ' InitializeSpgSdoPolylineShape, and their colour is not set
                                    ' here.
                                    Dim oldPowerDataList = _activeSystem.PowerDecorationLineDataList.Where(Function(item As TubingSystem.PowerDecorationLineData) item.Shape Is shape)
                                    Dim removePowerDataList As New List(Of TubingSystem.PowerDecorationLineData)
                                    For Each oldPowerData As TubingSystem.PowerDecorationLineData In oldPowerDataList
                                        removePowerDataList.Add(oldPowerData)
                                    Next
                                    For Each removePowerData As TubingSystem.PowerDecorationLineData In removePowerDataList
                                        If _activeSystem.PowerDecorationLineDataList.Contains(removePowerData) Then
                                            _activeSystem.PowerDecorationLineDataList.Remove(removePowerData)
                                        End If
                                    Next
                                    Dim newPowerLineData As New TubingSystem.PowerDecorationLineData
                                    _activeSystem.PowerDecorationLineDataList.Add(newPowerLineData)
                                    shape.Tag = newPowerLineData
                                    newPowerLineData.Shape = CType(shape, SdoPolylineShape)
                                    newPowerLineData.FloorKey = _activeSystem.ActiveFloorKey
                                    ' Base layer 4, converted for the active floor, as for power
                                    ' wires.
                                    CType(newPowerLineData.Shape, SdoShape).LayerKey = _activeSystem.ConvertToActiveFloorLayerKey(4)
                                    CType(newPowerLineData.Shape, SdoShape).Refresh()
                                    newPowerLineData.TakeInShapeParam()

                                ElseIf tagType Is GetType(LinkSystem) Then
                                    _activeSystem.InitializeSpgSdoPolylineShape(shape, GlobalModule.InputModeTypes.ControlWire, 0)
                                    Dim undoLink As LinkSystem = CType(shape.Tag, LinkSystem)
                                    ' The old key is reused, as for restored tubes, so the link
                                    ' keeps its previous key.
                                    Dim newLink As LinkSystem = _activeSystem.LinkSystems.Add(undoLink.Key)
                                    ' TubingSystem is resolved by key through OwnerCollection.
                                    ' RefreshLinkSystemShape takes the first vertex, so the line
                                    ' must have at least one.
                                    newLink.TubingSystem = _activeSystem.OwnerCollection(undoLink.TubingSystemKey)
                                    newLink.Direction = undoLink.Direction
                                    RefreshLinkSystemShape(newLink, shape, shape.Vertexes.Item(0))
                                    ' The old layer is copied only when the restored link still
                                    ' had a shape. Otherwise the layer chosen by
                                    ' RefreshLinkSystemShape stays.
                                    If undoLink.Shape IsNot Nothing Then
                                        CType(newLink.Shape, SdoShape).LayerKey = CType(undoLink.Shape, SdoShape).LayerKey
                                        CType(newLink.Shape, SdoShape).Refresh()
                                    End If
                                End If
                            End If
                        Else
                            ' Snapping runs first, so the column check and the wire splitting
                            ' below see grid-aligned vertices.
                            GridSnapPolyLine(shape)

                            ' The current _inputMode decides what a drawn or pasted line becomes.
                            ' Only Tube, ControlWire and PowerSupplyWire are handled, so a line
                            ' drawn in any other mode gets no model object here.
                            Select Case _inputMode
                                Case GlobalModule.InputModeTypes.Tube
                                    ' For IMS systems a drawn tube may not run vertically along
                                    ' the typical outdoor unit's column across its height. The
                                    ' column is the X of its first function point; the height
                                    ' spans from the first to the last function point's Y.
                                    If _activeSystem.IsIMS AndAlso _activeSystem.OutdoorUnits.Any Then
                                        Dim typicalShape As SdoShape = _activeSystem.OutdoorUnits.Typical.Shape
                                        If typicalShape IsNot Nothing Then
                                            Dim unitX As Double = typicalShape.FunctionPoints(0).Location.X
                                            Dim unitTop As Double = typicalShape.FunctionPoints(0).Location.Y
                                            ' The last function point gives unitBottom. A shape
                                            ' with a single function point has unitTop equal to
                                            ' unitBottom.
                                            Dim unitBottom As Double = typicalShape.FunctionPoints(typicalShape.FunctionPoints.Count - 1).Location.Y
                                            Dim verticalSegments As New List(Of Double())
                                            ' Only segments of non-zero length with both ends on
                                            ' the unit's X are collected; segments off that column
                                            ' are never checked.
                                            For vertexIndex As Integer = 0 To shape.Vertexes.Count - 1
                                                Dim startPoint As SdoPoint = shape.Vertexes.Item(vertexIndex)
                                                ' The last vertex has no next point, so it adds no
                                                ' segment. A polyline with n vertices offers at most
                                                ' n - 1 segments.
                                                If vertexIndex < shape.Vertexes.Count - 1 Then
                                                    Dim endPoint As SdoPoint = shape.Vertexes.Item(vertexIndex + 1)
                                                    If Not startPoint.Identical(endPoint) AndAlso startPoint.IdenticalX(unitX) AndAlso endPoint.IdenticalX(unitX) Then
                                                        verticalSegments.Add(New Double() {startPoint.Y, endPoint.Y})
                                                    End If
                                                End If
                                            Next
                                            For Each segment As Double() In verticalSegments
                                                Dim startY As Double = segment(0)
                                                Dim endY As Double = segment(1)
                                                ' Example with unitTop 100 and unitBottom 300: a
                                                ' downward 50 to 150 segment or an upward 400 to 300
                                                ' segment cancels the whole add. A downward 300 to
                                                ' 400 segment passes because its start must be above
                                                ' unitBottom, and an upward 100 to 50 passes because
                                                ' its start must be below unitTop.
                                                If startY < endY Then
                                                    If startY < unitBottom AndAlso endY >= unitTop Then
                                                        e.Cancel = True
                                                        Exit Sub
                                                    End If
                                                ElseIf startY > unitTop AndAlso endY <= unitBottom Then
                                                    e.Cancel = True
                                                    Exit Sub
                                                End If
                                            Next
                                        End If
                                    End If
                                    ' Reached only after the column check passes, so a refused
                                    ' line never creates a Tube.
                                    _activeSystem.InitializeSpgSdoPolylineShape(shape, GlobalModule.InputModeTypes.None, 0)
                                    ' AddTubeByShape creates the Tube for this shape after it has
                                    ' been reset with input mode None.
                                    _activeSystem.AddTubeByShape(shape)

                                Case GlobalModule.InputModeTypes.ControlWire
                                    ' The wire is initialised with input mode None, as drawn tubes
                                    ' are. The wire styling is applied after its object exists.
                                    _activeSystem.InitializeSpgSdoPolylineShape(shape, GlobalModule.InputModeTypes.None, 0)
                                    ' A copied link line gets a new LinkSystem with a new key, the
                                    ' same tubing system and the same direction.
                                    If TypeOf shape.Tag Is LinkSystem Then
                                        Dim sourceLink As LinkSystem = CType(shape.Tag, LinkSystem)
                                        Dim newLink As LinkSystem = _activeSystem.LinkSystems.Add()
                                        newLink.TubingSystem = _activeSystem.OwnerCollection(sourceLink.TubingSystemKey)
                                        newLink.Direction = sourceLink.Direction
                                        RefreshLinkSystemShape(newLink, shape, shape.Vertexes.Item(0))
                                    Else
                                        ' The final colour is set in the With block below by the
                                        ' Brown or DarkGreen rule, after this first assignment
                                        ' from GetControlWireColor.
                                        Dim newWire As ControlWire = _activeSystem.AddControlWireByShape(shape)
                                        CType(newWire.Shape, SdoShape).LineColor = _activeSystem.GetControlWireColor(newWire)
                                        newWire.FloorKey = _activeSystem.ActiveFloorKey
                                        ' TakeInShapeParam runs before the style and layer changes
                                        ' below and is not called again for this wire afterwards.
                                        newWire.TakeInShapeParam()
                                        With newWire.Shape
                                            .LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
                                            .LineWidth = 1
                                            If _activeSystem.IsLC OrElse _activeSystem.IsRAC OrElse _activeSystem.IsIMS Then
                                                .LineColor = Color.Brown
                                            Else
                                                .LineColor = Color.DarkGreen
                                            End If
                                            ' LinePrintWidth items are cleared for the drawn wire
                                            ' and again for every split part.
                                            .LinePrintWidth.Items.Clear()
                                            .LayerKey = _activeSystem.ConvertToActiveFloorLayerKey(2)
                                            .Refresh()
                                        End With

                                        Dim polylineShape As SdoPolylineShape = TryCast(shape, SdoPolylineShape)
                                        ' Only polylines with three or more vertices are split. A
                                        ' two-vertex wire is already one straight run and is left
                                        ' as drawn.
                                        If polylineShape IsNot Nothing AndAlso polylineShape.Vertexes.Count >= 3 Then
                                            ' Taken from the vertex count before the loop. Every
                                            ' vertex after the first two is removed afterwards,
                                            ' leaving the two-vertex first run; with 4 vertices
                                            ' removeCount is 2.
                                            Dim removeCount As Integer = polylineShape.Vertexes.Count - 2
                                            ' partWire and partShape are reassigned for each later
                                            ' run. After the loop they refer only to the last part
                                            ' created.
                                            Dim partWire As ControlWire = Nothing
                                            Dim partShape As SdoPolylineShape = Nothing
                                            ' The colour is set before the loop because every
                                            ' split part copies its colour, width and style from
                                            ' this shape.
                                            If _activeSystem.IsLC OrElse _activeSystem.IsRAC OrElse _activeSystem.IsIMS Then
                                                polylineShape.LineColor = Color.Brown
                                            Else
                                                polylineShape.LineColor = Color.DarkGreen
                                            End If
                                            ' Example: vertices (0,0), (0,100), (0,200), (100,200)
                                            ' give two runs, (0,0)-(0,200) and (0,200)-(100,200).
                                            ' The first stays in this shape and the second becomes
                                            ' a separate ControlWire. Slopes are Doubles compared
                                            ' with "=", so two segments merge only when their
                                            ' slopes are exactly equal.
                                            Dim lastSlope As Double = 0
                                            Dim lastVertical As Boolean = False
                                            Dim started As Boolean = False
                                            Dim segmentStart As SdoPoint
                                            Dim firstStart As SdoPoint
                                            Dim firstEnd As SdoPoint
                                            ' partCount counts the runs closed so far. While it is
                                            ' 0, the next closed run is the first one and stays in
                                            ' the original shape.
                                            Dim partCount As Integer = 0
                                            ' Splits the drawn wire into straight runs. A run
                                            ' keeps growing while the next segment has the same
                                            ' slope (or is also vertical) or has zero length. It
                                            ' closes at the vertex where the direction changes.
                                            ' The last vertex always reaches the emit step below,
                                            ' so at least one run is produced, and firstStart and
                                            ' firstEnd are always set before they are used after
                                            ' the loop.
                                            For vertexIndex As Integer = 0 To polylineShape.Vertexes.Count - 1
                                                ' Both points start at the same vertex. nextPoint
                                                ' moves on only when a following vertex exists, so
                                                ' at the last vertex the two stay equal.
                                                Dim currentPoint As SdoPoint = polylineShape.Vertexes.Item(vertexIndex + 0)
                                                Dim nextPoint As SdoPoint = polylineShape.Vertexes.Item(vertexIndex + 0)
                                                Dim slope As Double = 0
                                                Dim isVertical As Boolean = False
                                                Dim isSamePoint As Boolean = True
                                                ' The last vertex has no following segment, so it
                                                ' keeps slope 0, isVertical False and isSamePoint
                                                ' True, and only closes the open run.
                                                If vertexIndex < polylineShape.Vertexes.Count - 1 Then
                                                    nextPoint = polylineShape.Vertexes.Item(vertexIndex + 1)
                                                    ' A zero X difference is treated as vertical, which
                                                    ' also keeps the slope below from dividing by zero.
                                                    If nextPoint.X - currentPoint.X = 0 Then
                                                        isVertical = True
                                                    Else
                                                        ' Example: from (0,0) to (100,50) the slope is 50 /
                                                        ' 100 = 0.5.
                                                        slope = (nextPoint.Y - currentPoint.Y) / (nextPoint.X - currentPoint.X)
                                                    End If
                                                    isSamePoint = currentPoint.Equals(nextPoint)
                                                End If

                                                ' If no run ever started, the last vertex becomes
                                                ' the start and the emitted run is zero-length.
                                                ' Vertices (5,5), (5,5), (5,5) leave firstStart and
                                                ' firstEnd both at (5,5).
                                                If vertexIndex >= polylineShape.Vertexes.Count - 1 Then
                                                    If Not started Then
                                                        lastSlope = slope
                                                        lastVertical = isVertical
                                                        segmentStart = New SdoPoint(currentPoint.X, currentPoint.Y)
                                                    End If
                                                ElseIf Not started Then
                                                    ' Before a run starts, each vertex is taken as a
                                                    ' candidate start. Leading zero-length steps keep
                                                    ' moving the start forward until a real segment
                                                    ' begins.
                                                    lastSlope = slope
                                                    lastVertical = isVertical
                                                    segmentStart = New SdoPoint(currentPoint.X, currentPoint.Y)
                                                    If Not isSamePoint Then
                                                        started = True
                                                    End If
                                                    Continue For
                                                ElseIf (isVertical = lastVertical AndAlso slope = lastSlope) OrElse isSamePoint Then
                                                    ' Two vertical segments compare equal, because both
                                                    ' keep slope 0 and isVertical True. A horizontal and
                                                    ' a vertical segment differ through isVertical even
                                                    ' though both slopes are 0.
                                                    Continue For
                                                End If

                                                ' The first run is only remembered here and written
                                                ' back into polylineShape after the loop; it does
                                                ' not become a new wire.
                                                If partCount = 0 Then
                                                    firstStart = New SdoPoint(segmentStart.X, segmentStart.Y)
                                                    firstEnd = New SdoPoint(currentPoint.X, currentPoint.Y)
                                                Else
                                                    ' Each later run becomes its own ControlWire with
                                                    ' its own two-vertex polyline on the active floor's
                                                    ' version of layer base 2, and takes the current
                                                    ' floor key.
                                                    partWire = _activeSystem.ControlWires.Add()
                                                    ' The part shape is created on the page directly, so
                                                    ' it is already on the page before it is appended to
                                                    ' e.ShapeList after the loop.
                                                    partShape = _activeSystem.SdoPage.Shapes.AddPolyline(_activeSystem.ConvertToActiveFloorLayerKey(2))
                                                    partShape.Tag = partWire
                                                    partWire.Shape = partShape
                                                    partWire.FloorKey = _activeSystem.ActiveFloorKey
                                                    ' Example: vertices (0,0), (0,100), (0,200),
                                                    ' (100,200), (100,300) give runs (0,0)-(0,200),
                                                    ' (0,200)-(100,200) and (100,200)-(100,300). The
                                                    ' first stays in this shape, and the other two
                                                    ' become parts here.
                                                    partShape.Vertexes.Add(segmentStart)
                                                    partShape.Vertexes.Add(currentPoint)
                                                    partShape.LinePrintWidth.Items.Clear()
                                                    partShape.LineColor = polylineShape.LineColor
                                                    partShape.LineWidth = polylineShape.LineWidth
                                                    partShape.LineStyle = polylineShape.LineStyle
                                                    partShape.LayerKey = _activeSystem.ConvertToActiveFloorLayerKey(2)
                                                    partShape.Refresh()
                                                    ' Parts are collected in addShapeList and appended
                                                    ' to e.ShapeList only after the loop over
                                                    ' e.ShapeList ends.
                                                    addShapeList.Add(partShape)
                                                    ' Each part wire reads its shape parameters only
                                                    ' after every shape setting above has been applied.
                                                    partWire.TakeInShapeParam()
                                                End If
                                                ' The closing vertex becomes the start of the next
                                                ' run, and its outgoing direction becomes the
                                                ' reference for later merges.
                                                lastSlope = slope
                                                lastVertical = isVertical
                                                segmentStart = New SdoPoint(currentPoint.X, currentPoint.Y)
                                                partCount += 1
                                            Next

                                            ' removeCount entries from index 2 on are zeroed
                                            ' first. With 5 vertices removeCount is 3, so indexes
                                            ' 2, 3 and 4 are cleared.
                                            For clearIndex As Integer = 2 To 2 + (removeCount - 1)
                                                polylineShape.Vertexes.Item(clearIndex).X = 0
                                                polylineShape.Vertexes.Item(clearIndex).Y = 0
                                            Next
                                            ' Removing removeCount vertices from index 2 leaves
                                            ' exactly the first two, which are then overwritten
                                            ' with the first run's ends.
                                            polylineShape.Vertexes.Remove(2, removeCount)
                                            ' The shape is cut to two vertices and they are
                                            ' replaced by the endpoints of the first run, so the
                                            ' original polyline covers only that run.
                                            polylineShape.Vertexes.Item(0) = firstStart
                                            polylineShape.Vertexes.Item(1) = firstEnd
                                            polylineShape.Refresh()
                                        End If

                                        ' Reached only for plain control wires, not for link
                                        ' lines.
                                        _root.MainWindow.SetActiveSystemAutomaticWiringButton(True)
                                    End If

                                Case GlobalModule.InputModeTypes.PowerSupplyWire
                                    ' Initialised with the wire type chosen in the main window.
                                    _activeSystem.InitializeSpgSdoPolylineShape(shape, _inputMode, CInt(_activeSystem.PowerSupplyWireTypeByMainWindow))
                                    ' A line tagged as a LinkSystem gets the same copy treatment
                                    ' as in control-wire mode: a new link with a new key, the same
                                    ' tubing system and the same direction.
                                    If TypeOf shape.Tag Is LinkSystem Then
                                        Dim sourceLink As LinkSystem = CType(shape.Tag, LinkSystem)
                                        Dim newLink As LinkSystem = _activeSystem.LinkSystems.Add()
                                        newLink.TubingSystem = _activeSystem.OwnerCollection(sourceLink.TubingSystemKey)
                                        newLink.Direction = sourceLink.Direction
                                        RefreshLinkSystemShape(newLink, shape, shape.Vertexes.Item(0))
                                    Else
                                        ' The colour from PowerSupplyWire_Single is replaced in
                                        ' the With block below, where both branches assign Brown.
                                        Dim newPowerWire As PowerWire = _activeSystem.AddPowerSupplyWireByShape(shape)
                                        CType(newPowerWire.Shape, SdoShape).LineColor = GlobalModule.SpgDrawingConfig.PowerSupplyWire_Single
                                        newPowerWire.FloorKey = _activeSystem.ActiveFloorKey
                                        With newPowerWire.Shape
                                            .LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
                                            .LineWidth = 1
                                            If _activeSystem.IsLC OrElse _activeSystem.IsRAC OrElse _activeSystem.IsIMS Then
                                                .LineColor = Color.Brown
                                            Else
                                                .LineColor = Color.Brown
                                            End If
                                            .LinePrintWidth.Items.Clear()
                                            .LayerKey = _activeSystem.ConvertToActiveFloorLayerKey(4)
                                            .Refresh()
                                        End With
                                        ' Unlike control wires, this wire's TakeInShapeParam runs
                                        ' after its style and layer have been set.
                                        newPowerWire.TakeInShapeParam()

                                        Dim polylineShape As SdoPolylineShape = TryCast(shape, SdoPolylineShape)
                                        ' Only power wires with three or more vertices are split,
                                        ' as with control wires.
                                        If polylineShape IsNot Nothing AndAlso polylineShape.Vertexes.Count >= 3 Then
                                            ' removeCount again keeps only the first two vertices,
                                            ' the first run of the power wire.
                                            Dim removeCount As Integer = polylineShape.Vertexes.Count - 2
                                            Dim partWire As PowerWire = Nothing
                                            Dim partShape As SdoPolylineShape = Nothing
                                            ' The split parts copy the colour set here: Brown for
                                            ' LC, RAC and IMS systems, DarkGreen for all others.
                                            If _activeSystem.IsLC OrElse _activeSystem.IsRAC OrElse _activeSystem.IsIMS Then
                                                polylineShape.LineColor = Color.Brown
                                            Else
                                                polylineShape.LineColor = Color.DarkGreen
                                            End If
                                            Dim lastSlope As Double = 0
                                            Dim lastVertical As Boolean = False
                                            Dim started As Boolean = False
                                            Dim segmentStart As SdoPoint
                                            Dim firstStart As SdoPoint
                                            Dim firstEnd As SdoPoint
                                            Dim partCount As Integer = 0
                                            ' Same run splitting as for control wires above, but
                                            ' each part is a PowerWire on layer base 4.
                                            For vertexIndex As Integer = 0 To polylineShape.Vertexes.Count - 1
                                                Dim currentPoint As SdoPoint = polylineShape.Vertexes.Item(vertexIndex + 0)
                                                Dim nextPoint As SdoPoint = polylineShape.Vertexes.Item(vertexIndex + 0)
                                                Dim slope As Double = 0
                                                Dim isVertical As Boolean = False
                                                Dim isSamePoint As Boolean = True
                                                If vertexIndex < polylineShape.Vertexes.Count - 1 Then
                                                    nextPoint = polylineShape.Vertexes.Item(vertexIndex + 1)
                                                    If nextPoint.X - currentPoint.X = 0 Then
                                                        isVertical = True
                                                    Else
                                                        slope = (nextPoint.Y - currentPoint.Y) / (nextPoint.X - currentPoint.X)
                                                    End If
                                                    isSamePoint = currentPoint.Equals(nextPoint)
                                                End If

                                                If vertexIndex >= polylineShape.Vertexes.Count - 1 Then
                                                    If Not started Then
                                                        lastSlope = slope
                                                        lastVertical = isVertical
                                                        segmentStart = New SdoPoint(currentPoint.X, currentPoint.Y)
                                                    End If
                                                ElseIf Not started Then
                                                    lastSlope = slope
                                                    lastVertical = isVertical
                                                    segmentStart = New SdoPoint(currentPoint.X, currentPoint.Y)
                                                    If Not isSamePoint Then
                                                        started = True
                                                    End If
                                                    Continue For
                                                ElseIf (isVertical = lastVertical AndAlso slope = lastSlope) OrElse isSamePoint Then
                                                    Continue For
                                                End If

                                                If partCount = 0 Then
                                                    firstStart = New SdoPoint(segmentStart.X, segmentStart.Y)
                                                    firstEnd = New SdoPoint(currentPoint.X, currentPoint.Y)
                                                Else
                                                    ' Each later run becomes its own PowerWire with its
                                                    ' own polyline; the first run stays in this shape.
                                                    partWire = _activeSystem.PowerWires.Add()
                                                    ' The power part is created on the page directly, on
                                                    ' base layer 4 converted for the active floor.
                                                    partShape = _activeSystem.SdoPage.Shapes.AddPolyline(_activeSystem.ConvertToActiveFloorLayerKey(4))
                                                    partShape.Tag = partWire
                                                    partWire.Shape = partShape
                                                    partWire.FloorKey = _activeSystem.ActiveFloorKey
                                                    partShape.Vertexes.Add(segmentStart)
                                                    partShape.Vertexes.Add(currentPoint)
                                                    partShape.LinePrintWidth.Items.Clear()
                                                    partShape.LineColor = polylineShape.LineColor
                                                    partShape.LineWidth = polylineShape.LineWidth
                                                    partShape.LineStyle = polylineShape.LineStyle
                                                    partShape.LayerKey = _activeSystem.ConvertToActiveFloorLayerKey(4)
                                                    partShape.Refresh()
                                                    ' Queued like control-wire parts, and appended to
                                                    ' e.ShapeList after the loop.
                                                    addShapeList.Add(partShape)
                                                    partWire.TakeInShapeParam()
                                                End If
                                                lastSlope = slope
                                                lastVertical = isVertical
                                                segmentStart = New SdoPoint(currentPoint.X, currentPoint.Y)
                                                partCount += 1
                                            Next

                                            ' The same clearing of the vertices past index 1 as
                                            ' for control wires, before they are removed.
                                            For clearIndex As Integer = 2 To 2 + (removeCount - 1)
                                                polylineShape.Vertexes.Item(clearIndex).X = 0
                                                polylineShape.Vertexes.Item(clearIndex).Y = 0
                                            Next
                                            ' The shape keeps only the endpoints of the first run.
                                            polylineShape.Vertexes.Remove(2, removeCount)
                                            polylineShape.Vertexes.Item(0) = firstStart
                                            polylineShape.Vertexes.Item(1) = firstEnd
                                            polylineShape.Refresh()
                                        End If

                                        ' Reached only for plain power wires, not for link lines.
                                        _root.MainWindow.SetActiveSystemAutomaticPowerWiringButton(True)
                                    End If
                            End Select
                        End If

                        ' Every line shape, drawn or restored, goes through ZOrder(0).
                        shape.ZOrder(0)

                    Case SdoShapeTypes.イメージ

                        ' Every image branch below works through this typed reference. shape.Tag
                        ' is the same object's Tag until a branch moves it to the new model
                        ' object.
                        Dim imageShape As SdoImageShape = CType(shape, SdoImageShape)

                        ' The page raising the event; its OperationModeCustomShapeUniqueName
                        ' separates toolbox drops from paste, undo and redo.
                        Dim page As SdoPage = CType(sender, SdoPage)

                        '新しく図面を作成するか否か
                        If shape.Tag IsNot Nothing AndAlso page.OperationModeCustomShapeUniqueName = ToolBoxDropMode Then
                            ' GetObjectType maps the toolbox tag to its ObjectTypeKeys case; the
                            ' tag is a master object, or an enum value for risers. A type with no
                            ' case here gets no model object and keeps its toolbox tag.
                            Select Case GlobalModule.GetObjectType(shape.Tag)
                                Case ObjectTypeKeys.室外機

                                    '水平、垂直モードUndo/Redoの場合
                                    If _activeSystem.FloorStructure = GlobalModule.FloorStructureKey.Elevation_along_Floor Then

                                        ' The user is asked only when floors exist and the active
                                        ' floor's elevation is not 0.
                                        If _activeSystem.Floors.Any Then
                                            If _activeSystem.ActiveFloor.Elevation <> 0 Then
                                                Dim title As String = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0001F0482")

                                                ' On OK every floor's elevation is shifted by the
                                                ' active floor's elevation, so the active floor
                                                ' becomes 0. Floors at -3000, 0 and 3000 with 3000
                                                ' active become -6000, -3000 and 0.
                                                If MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().GetString(MessageManager.Message.ReadElevation_AllFloor), title, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then
                                                    ' Captured before the loop, because the active
                                                    ' floor's own Elevation is rewritten inside it.
                                                    ' Reading it in each pass would subtract 0 from the
                                                    ' floors after it.
                                                    Dim currentElevation As Decimal = _activeSystem.ActiveFloor.Elevation

                                                    For Each eachFloor As Floor In _activeSystem.Floors
                                                        eachFloor.Elevation = eachFloor.Elevation - currentElevation
                                                    Next

                                                    _root.MainWindow.FloorGrid_GotFocus(Nothing, Nothing)
                                                    _root.MainWindow.CreateFloors()
                                                Else
                                                    ' Declining refuses the dropped outdoor unit and
                                                    ' leaves every elevation unchanged.
                                                    e.Cancel = True
                                                    Exit Sub
                                                End If
                                            End If
                                        End If
                                    End If

                                    ' The pin is corrected before any unit object exists, so
                                    ' GetCorrectedPoint gets Nothing as its second argument.
                                    imageShape.Pin = GetCorrectedPoint(imageShape.Pin, Nothing)

                                    ' A direct cast: for this object type the toolbox tag must be
                                    ' a FixedOutdoorUnit.
                                    Dim fixedOutdoor As FixedOutdoorUnit = CType(shape.Tag, FixedOutdoorUnit)
                                    ' A dropped outdoor unit replaces every outdoor unit already
                                    ' in the system.
                                    Me.ActiveSystem.OutdoorUnits.Clear()

                                    ' For a set model, SetUnit1 becomes the primary unit drawn by
                                    ' this shape and SetUnit2 to SetUnit5 are added without
                                    ' shapes. If SetUnit1 is Nothing, the shape keeps its
                                    ' FixedOutdoorUnit tag.
                                    If fixedOutdoor.SetFlag Then
                                        ' SetOutdoorUnit records the set model itself, apart from
                                        ' the member units created from it.
                                        Me.ActiveSystem.SetOutdoorUnit = fixedOutdoor
                                        If fixedOutdoor.SetUnit1 IsNot Nothing Then
                                            Dim addedOutdoorUnit As OutdoorUnit = Me.ActiveSystem.OutdoorUnits.Add
                                            addedOutdoorUnit.Master = fixedOutdoor.SetUnit1
                                            addedOutdoorUnit.MasterDivision = fixedOutdoor.Division
                                            addedOutdoorUnit.IsPrimary = True
                                            shape.Tag = addedOutdoorUnit
                                            addedOutdoorUnit.Shape = imageShape
                                        End If
                                        ' SetUnit2 to SetUnit5 are each checked separately, so
                                        ' SetUnit3 being Nothing does not stop SetUnit4 from being
                                        ' added.
                                        If fixedOutdoor.SetUnit2 IsNot Nothing Then
                                            Dim addedOutdoorUnit As OutdoorUnit = Me.ActiveSystem.OutdoorUnits.Add
                                            addedOutdoorUnit.Master = fixedOutdoor.SetUnit2
                                            addedOutdoorUnit.MasterDivision = fixedOutdoor.Division
                                        End If
                                        If fixedOutdoor.SetUnit3 IsNot Nothing Then
                                            Dim addedOutdoorUnit As OutdoorUnit = Me.ActiveSystem.OutdoorUnits.Add
                                            addedOutdoorUnit.Master = fixedOutdoor.SetUnit3
                                            addedOutdoorUnit.MasterDivision = fixedOutdoor.Division
                                        End If
                                        If fixedOutdoor.SetUnit4 IsNot Nothing Then
                                            Dim addedOutdoorUnit As OutdoorUnit = Me.ActiveSystem.OutdoorUnits.Add
                                            addedOutdoorUnit.Master = fixedOutdoor.SetUnit4
                                            addedOutdoorUnit.MasterDivision = fixedOutdoor.Division
                                        End If
                                        If fixedOutdoor.SetUnit5 IsNot Nothing Then
                                            Dim addedOutdoorUnit As OutdoorUnit = Me.ActiveSystem.OutdoorUnits.Add
                                            addedOutdoorUnit.Master = fixedOutdoor.SetUnit5
                                            addedOutdoorUnit.MasterDivision = fixedOutdoor.Division
                                        End If

                                        ' Runs after all set members exist.
                                        Me.ActiveSystem.Connection.RefreshOutdoorUnitConnectionTubes() '#2515 追加の室外機を作成された場合に、表示されていない。

                                    Else
                                        ' A single model becomes one OutdoorUnit drawn by this
                                        ' shape. IsPrimary is not set on this path.
                                        Dim addedOutdoorUnit As OutdoorUnit = Me.ActiveSystem.OutdoorUnits.Add
                                        addedOutdoorUnit.Master = fixedOutdoor
                                        addedOutdoorUnit.MasterDivision = fixedOutdoor.Division
                                        shape.Tag = addedOutdoorUnit
                                        addedOutdoorUnit.Shape = imageShape
                                    End If
                                Case ObjectTypeKeys.室内機

                                    imageShape.Pin = GetCorrectedPoint(imageShape.Pin, Nothing)

                                    ' A FixedIndoorUnit tag comes from the toolbox. An IndoorUnit
                                    ' tag is a copy and is handled in the ElseIf further down.
                                    If TypeOf (shape.Tag) Is FixedIndoorUnit Then

                                        Dim fixedIndoor As FixedIndoorUnit = CType(shape.Tag, FixedIndoorUnit)

                                        ' In LC and RAC systems, dropping an indoor model from the
                                        ' toolbox does not add a unit. Every indoor unit in the
                                        ' system is switched to the dropped model and the add is
                                        ' cancelled at the end of this block.
                                        If _activeSystem.IsLC OrElse _activeSystem.IsRAC Then

                                            ' Every indoor unit in the system, dummy units
                                            ' included, is switched to the dropped model, one unit
                                            ' per pass.
                                            For Each targetUnit As IndoorUnit In Me.ActiveSystem.IndoorUnits

                                                '2017/04/12 PWI/PWID/OC TCC接続により追加 -------------------- sta
                                                Dim tempIsDummy = targetUnit.isDummy
                                                ' Dummy units count as linked, so they receive the
                                                ' default remote controller when they have none;
                                                ' group-controlled units do not receive it here.
                                                Dim tempLinkConnected As Boolean = targetUnit.isDummy
                                                ' This stays False for dummy units, so the TCC
                                                ' unlink step at the end of the pass never runs for
                                                ' them.
                                                Dim tempTCC_LinkConnected As Boolean = False

                                                If _activeSystem.IsLC OrElse _activeSystem.IsRAC Then

                                                    If targetUnit.isDummy = False Then
                                                        ' The TCC link state is taken before the master
                                                        ' changes so the loss of a link can be detected
                                                        ' below.
                                                        tempTCC_LinkConnected = targetUnit.TCC_LinkConnected
                                                    End If

                                                End If
                                                '2017/04/12 PWI/PWID/OC TCC接続により追加 --------------------　end

                                                If targetUnit.isDummy Then
                                                    'DummyCopy
                                                    targetUnit.IsAutomaticElevation = True
                                                End If

                                                If Me.ActiveSystem.IndoorUnits.Count > 0 AndAlso targetUnit.GroupControl = GlobalModule.GroupControlStats.Group Then
                                                    tempLinkConnected = False
                                                End If
                                                '----2965
                                                Dim tempUnitfanSpeed = targetUnit.Master(False).FanSpeeds

                                                ' FanSpeeds of the old master was captured just
                                                ' above, so a change in fan speeds can be detected
                                                ' after the master switch.
                                                targetUnit.MasterDivision = fixedIndoor.Division
                                                ' The division is set before the new master. Every
                                                ' later read of the master in this loop uses
                                                ' Master(False).
                                                targetUnit.Master(True) = fixedIndoor
                                                ' CeilingPanel をfixedIndoorUnit.Indoor_CeilingPanels OP Copied
                                                Dim op_deault_panel As FixedIndoorUnit_Option = CType(targetUnit.Master(False).DefaultPanel, FixedIndoorUnit_Option)

                                                ' The model's default ceiling panel is kept only
                                                ' when CheckCombined accepts it for the document's
                                                ' product, second region and cycle; otherwise the
                                                ' panel is cleared.
                                                If op_deault_panel Is Nothing Then
                                                    targetUnit.CeilingPanel = Nothing
                                                Else
                                                    Dim product As GlobalModule.ProductEnum = Me.ActiveSystem.Product
                                                    Dim region As GlobalModule.SecondRegionKeys = Me.ActiveSystem.Document.Properties.SecondRegion
                                                    Dim cycle As CycleKeys = Me.ActiveSystem.Document.Properties.Cycle
                                                    Dim NotTypeIDU As Boolean = False

                                                    If op_deault_panel.CheckCombined((product), region, cycle, NotTypeIDU) = True Then
                                                        targetUnit.CeilingPanel = op_deault_panel
                                                    Else
                                                        targetUnit.CeilingPanel = Nothing
                                                    End If
                                                End If
                                                ' The unit's image is rebuilt from the new master at
                                                ' the system's indoor unit zoom.
                                                Me.RefreshImageShapeImage(targetUnit.Shape, getIndoorUnitImageName(targetUnit.Master(False)), Me.ActiveSystem.IndoorUnitZoom)
                                                ' デフォルトリモート追加仕様変更

                                                If tempLinkConnected AndAlso targetUnit.RemoteControllers.Count = 0 Then '　新規作成図面上追加時
                                                    targetUnit.SetIndoorunitDefaultRemoteController(True)
                                                End If
                                                ' Dummy units always get the project default fan
                                                ' speed. Other units get it only when the new
                                                ' master's FanSpeeds differs from the value captured
                                                ' before the switch.
                                                If tempIsDummy Then
                                                    targetUnit.SetProjectDefaultFanSpeed(_activeSystem.Document)
                                                ElseIf targetUnit.Master(False).FanSpeeds <> tempUnitfanSpeed Then
                                                    targetUnit.SetProjectDefaultFanSpeed(_activeSystem.Document)
                                                End If
                                                ' Remote controllers are rechecked only for units
                                                ' that were not linked. A DX kit keeps exactly the
                                                ' controller included with the model, and its
                                                ' schedule timer and wireless sender are cleared;
                                                ' another unit whose model includes a controller is
                                                ' reset to the default. Group units and models
                                                ' without an included controller go to the filtering
                                                ' step below.
                                                If tempLinkConnected = False Then
                                                    '　GroupUpdate
                                                    Dim temp_group As Boolean = False
                                                    If targetUnit.GroupControl = GlobalModule.GroupControlStats.Group Then
                                                        temp_group = True
                                                    ElseIf targetUnit.Master(False).IncludeRemoteController IsNot Nothing Then
                                                        '唯一セットされてる　Remoteは　DxKitの場合のみ　遠隔から消す
                                                        If targetUnit.IsDxKit Then
                                                            targetUnit.RemoteControllers.Clear()
                                                            targetUnit.ScheduleTimer = Nothing
                                                            targetUnit.WirelessSender = Nothing

                                                            targetUnit.RemoteControllers.Add(targetUnit.Master(False).IncludeRemoteController)
                                                        Else
                                                            targetUnit.RemoteControllers.Clear()
                                                            targetUnit.SetIndoorunitDefaultRemoteController(True)
                                                        End If
                                                    Else
                                                        temp_group = True
                                                    End If
                                                    If temp_group Then
                                                        ' Without an active system productDivision stays
                                                        ' Nothing and is used as given in the lookup below.
                                                        Dim productDivision As FixedSystemDivision = Nothing
                                                        '2126
                                                        If _activeSystem IsNot Nothing Then
                                                            productDivision = _activeSystem.SystemDivision
                                                        End If
                                                        ' Walks backwards so RemoveAt does not shift indexes
                                                        ' not yet visited. A controller is kept when the
                                                        ' model's list for the system division contains it;
                                                        ' if that list is empty, the division's
                                                        ' RemoteControllersNew list decides; if both are
                                                        ' empty, nothing is removed.
                                                        For rc_number As Integer = targetUnit.RemoteControllers.Count - 1 To 0 Step -1

                                                            Dim rc As FixedRemoteController = targetUnit.RemoteControllers(rc_number)

                                                            If targetUnit.Master(False).RemoteControllers(productDivision).Any = True Then
                                                                If targetUnit.Master(False).RemoteControllers(productDivision).ContainsKey(rc.Key) = False Then
                                                                    targetUnit.RemoteControllers.RemoveAt(rc_number)
                                                                End If
                                                            ElseIf targetUnit.MasterDivision.RemoteControllersNew.Any Then
                                                                If targetUnit.MasterDivision.RemoteControllersNew.ContainsKey(rc.Key) = False Then
                                                                    targetUnit.RemoteControllers.RemoveAt(rc_number)
                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                                ' Accessories the new model no longer offers are
                                                ' removed, walking backwards for the same reason.
                                                For i As Integer = targetUnit.Accessories.Count - 1 To 0 Step -1

                                                    Dim io As FixedIndoorUnit_Option = targetUnit.Accessories(i)

                                                    If targetUnit.Master(False).Options.ContainsKey(io.Key) = False Then
                                                        targetUnit.Accessories.RemoveAt(i)
                                                    End If
                                                Next
                                                '2017/04/12 PWI/PWID/OC TCC接続により追加 --------------------　sta
                                                ' Shape-copy 時　MC　and PC 関連　connection　link
                                                If tempTCC_LinkConnected AndAlso targetUnit.TCC_LinkConnected = False Then
                                                    ' Runs only when the unit was TCC linked before the
                                                    ' master change and is no longer linked after it.
                                                    CentralControl.RemoveThisTCCLinkFromSmartCompliantManagers(targetUnit.TubingSystem)
                                                End If
                                                '2017/04/12 PWI/PWID/OC TCC接続により追加 --------------------　end
                                            Next

                                            ' These flags are set before AfterEditProcedure runs.
                                            _refreshConnection = True
                                            _refreshResult = True
                                            _refreshErrorList = True

                                            ' AfterEditProcedure runs once, after every unit has
                                            ' been switched, not once per unit.
                                            Call AfterEditProcedure(False)

                                            _activeSystem.DrawWiringDecoration(False)

                                            ' The unit property and accessory grids in the main
                                            ' window are refreshed with the dropped shape, which
                                            ' is then discarded.
                                            If shape IsNot Nothing Then
                                                With _root.MainWindow
                                                    Call UnitPropertiesCreator.RefreshSystemInformation(shape, _activeSystem, ._unitPropertiesFlexGrid, _root.AppConfig.FirstRegiron)
                                                    Call AccessoriesCreator.RefreshSystemInformation(_activeSystem, ._accessoriesFlexGrid, shape)
                                                End With
                                            End If

                                            ' The dropped shape is never kept. Leaving here also
                                            ' skips the deleteShapeList, addShapeList and deferred
                                            ' indoor steps at the end of the method.
                                            e.Cancel = True
                                            Exit Sub
                                        End If

                                        ' Outside LC and RAC systems, a toolbox indoor model
                                        ' creates one new IndoorUnit, which this shape draws.
                                        Dim newIndoorUnit As IndoorUnit = Me.ActiveSystem.IndoorUnits.Add()
                                        newIndoorUnit.MasterDivision = fixedIndoor.Division
                                        newIndoorUnit.Master(False) = fixedIndoor
                                        ' Order is the unit count after Add, so a unit added to a
                                        ' system of two units gets 3.
                                        newIndoorUnit.Order = Me.ActiveSystem.IndoorUnits.Count
                                        'LC追加
                                        newIndoorUnit.SetDefaultTemperature()
                                        ' In floor-by-elevation systems a new unit starts at the
                                        ' active floor's elevation.
                                        If _activeSystem.FloorStructure = GlobalModule.FloorStructureKey.Elevation_along_Floor AndAlso _activeSystem.Floors.Any AndAlso _activeSystem.ActiveFloor IsNot Nothing Then
                                            newIndoorUnit.Elevation = _activeSystem.ActiveFloor.Elevation
                                        End If
                                        newIndoorUnit.IsAutomaticElevation = True

                                        shape.Tag = newIndoorUnit
                                        newIndoorUnit.Shape = imageShape

                                        '2017/06 PWI/PWID/OC　LC　TCC接続により追加 -------------------- sta
                                        Dim productB As FixedIndoorUnit_Option = CType(newIndoorUnit.Master(False).DefaultPanel, FixedIndoorUnit_Option)

                                        ' The same default ceiling panel rule as in the LC and RAC
                                        ' bulk switch: the panel is kept only when CheckCombined
                                        ' accepts it.
                                        If productB Is Nothing Then
                                            newIndoorUnit.CeilingPanel = Nothing
                                        Else
                                            Dim product As GlobalModule.ProductEnum = Me.ActiveSystem.Product
                                            Dim region As GlobalModule.SecondRegionKeys = Me.ActiveSystem.Document.Properties.SecondRegion
                                            Dim cycle As CycleKeys = Me.ActiveSystem.Document.Properties.Cycle
                                            Dim NotTypeIDU As Boolean = False

                                            If productB.CheckCombined((product), region, cycle, NotTypeIDU) = True Then
                                                newIndoorUnit.CeilingPanel = productB
                                            Else
                                                newIndoorUnit.CeilingPanel = Nothing
                                            End If

                                        End If
                                        '2017/06 PWI/PWID/OC　LC　TCC接続により追加 --------------------　end

                                    ElseIf shape.Tag IsNot Nothing AndAlso TypeOf (shape.Tag) Is IndoorUnit Then
                                        'コピーの場合
                                        Dim copyedIndoorUnit As IndoorUnit = CType(shape.Tag, IndoorUnit)
                                        ' A copied IndoorUnit in toolbox-drop mode is imported
                                        ' into a new unit with a new key. Neither Shape nor Tag is
                                        ' set on this path.
                                        Dim newIndoorUnit As IndoorUnit = Me.ActiveSystem.IndoorUnits.Add()
                                        newIndoorUnit.Import(copyedIndoorUnit, False, False)
                                        newIndoorUnit.Order = Me.ActiveSystem.IndoorUnits.Count
                                    End If

                                Case ObjectTypeKeys.全熱交換ユニット

                                    ' Snaps the pin to the centre of a 200-unit cell: X 1234
                                    ' becomes 1234 \ 200 * 200 + 100 = 1300. \ truncates toward
                                    ' zero, so X -50 becomes 100.
                                    imageShape.Pin = New SdoPoint((CLng(imageShape.Pin.X) \ 200L) * 200L + 100L, (CLng(imageShape.Pin.Y) \ 200L) * 200L + 100L)

                                    ' A FixedVentilator from the toolbox becomes a new Ventilator
                                    ' drawn by this shape. Its Order is the ventilator count after
                                    ' Add.
                                    If TypeOf (shape.Tag) Is FixedVentilator Then

                                        Dim fixedVent As FixedVentilator = CType(shape.Tag, FixedVentilator)
                                        Dim newVentilator As Ventilator = Me.ActiveSystem.Ventilators.Add()
                                        newVentilator.Master = fixedVent
                                        newVentilator.MasterDivision = fixedVent.Division
                                        newVentilator.Order = Me.ActiveSystem.Ventilators.Count
                                        shape.Tag = newVentilator
                                        newVentilator.Shape = imageShape

                                    ElseIf TypeOf (shape.Tag) Is Ventilator Then
                                        ' A copied Ventilator is imported into a new one. As with
                                        ' copied indoor units here, Shape and Tag are not set.
                                        Dim copyedVentilator As Ventilator = CType(shape.Tag, Ventilator)
                                        Dim newVentilator As Ventilator = Me.ActiveSystem.Ventilators.Add()
                                        newVentilator.Import(copyedVentilator, False)
                                        newVentilator.Order = Me.ActiveSystem.Ventilators.Count

                                    End If

                                Case ObjectTypeKeys.ERVKit

                                    ' Same 200-unit snap as ventilators.
                                    imageShape.Pin = New SdoPoint((CLng(imageShape.Pin.X) \ 200L) * 200L + 100L, (CLng(imageShape.Pin.Y) \ 200L) * 200L + 100L)

                                    ' The same two paths as for ventilators: the master comes from
                                    ' the toolbox tag, or a copied kit is imported without setting
                                    ' Shape or Tag.
                                    If TypeOf (shape.Tag) Is FixedERVKit Then

                                        Dim fixedKit As FixedERVKit = CType(shape.Tag, FixedERVKit)
                                        Dim newERVKit As ERVKit = Me.ActiveSystem.ERVKits.Add()
                                        newERVKit.Master = fixedKit
                                        newERVKit.MasterDivision = fixedKit.Division
                                        newERVKit.Order = Me.ActiveSystem.ERVKits.Count
                                        shape.Tag = newERVKit
                                        newERVKit.Shape = imageShape

                                    ElseIf TypeOf (shape.Tag) Is ERVKit Then
                                        Dim copyedERVKit As ERVKit = CType(shape.Tag, ERVKit)
                                        Dim newERVKit As ERVKit = Me.ActiveSystem.ERVKits.Add()
                                        newERVKit.Import(copyedERVKit, False)
                                        newERVKit.Order = Me.ActiveSystem.ERVKits.Count

                                    End If

                                ' The joint is attached to the shape before GetCorrectedPoint,
                                ' which takes the joint; _shapeAddChainStopFlg is raised after the
                                ' pin is final.
                                Case ObjectTypeKeys.ヘッダー

                                    Dim newHeaderJoint As HeaderJoint = Me.ActiveSystem.HeaderJoints.Add()
                                    Dim headerMaster As FixedHeaderBranch = CType(shape.Tag, FixedHeaderBranch)
                                    newHeaderJoint.Master = headerMaster
                                    newHeaderJoint.Shape = imageShape

                                    shape.Tag = newHeaderJoint
                                    imageShape.Pin = Me.GetCorrectedPoint(imageShape.Pin, newHeaderJoint)
                                    imageShape.Refresh()
                                    _shapeAddChainStopFlg = True

                                Case ObjectTypeKeys.電磁弁

                                    ' All checks use the corrected pin, and the same point becomes
                                    ' the selector's pin below.
                                    Dim correctPin = Me.GetCorrectedPoint(imageShape.Pin, Nothing)

                                    Dim exsistingShape = Me.ActiveSystem.SearchSdoShapeEx(CType(_sdoActivePage, SdoPage), correctPin, GlobalModule.ReservedLayerKeys.FieldUnit, 0, Nothing, 1)

                                    ' The tag is tried both as a toolbox master and as a copied
                                    ' selector, and the code below branches on whichever cast
                                    ' succeeded.
                                    Dim fixedSelector As FixedFlowSelector = TryCast(shape.Tag, FixedFlowSelector)
                                    Dim copiedSelector As FlowSelector = TryCast(shape.Tag, FlowSelector)
                                    ' With no field-unit shape under the pin, a single-branch
                                    ' selector is refused; multi-branch selectors may be placed
                                    ' anywhere.
                                    If exsistingShape Is Nothing Then
                                        If (fixedSelector IsNot Nothing AndAlso fixedSelector.BranchCount = 1) OrElse (copiedSelector IsNot Nothing AndAlso copiedSelector.Master.BranchCount = 1) Then
                                            MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().GetString(MessageManager.Message.InDoorSide_Single_FS_Error), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                            e.Cancel = True
                                            Exit Sub
                                        End If
                                    End If

                                    ' On an existing shape the selector is refused when a selector
                                    ' is upstream, a shutoff valve is up- or downstream, the shape
                                    ' is not a Tube, or the tube's only outgoing item is already a
                                    ' selector.
                                    If exsistingShape IsNot Nothing AndAlso exsistingShape.Tag IsNot Nothing Then
                                        ' With Nothing as the second argument, a non-Nothing
                                        ' result means a selector upstream of the shape, and the
                                        ' drop is refused without a message.
                                        Dim tag = Me.ActiveSystem.Connection.FindUpperFSUnit(exsistingShape.Tag, Nothing)
                                        If tag IsNot Nothing Then
                                            e.Cancel = True
                                            Exit Sub
                                        End If

                                        Dim tag2 = Me.ActiveSystem.Connection.FindUpperShutoffValve(exsistingShape.Tag, Nothing)
                                        Dim tag3 = Me.ActiveSystem.Connection.FindDownerShutoddValve(exsistingShape.Tag, Nothing)
                                        If tag2 IsNot Nothing OrElse tag3 IsNot Nothing Then
                                            'ShutoddValveでコピーアンドペーストは不可
                                            e.Cancel = True
                                            Exit Sub
                                        End If

                                        ' Reached only after the selector and valve searches pass,
                                        ' so a shape that is not a Tube is refused last, also
                                        ' without a message.
                                        Dim targetTube As Tube = TryCast(exsistingShape.Tag, Tube)
                                        If targetTube Is Nothing Then
                                            e.Cancel = True
                                            Exit Sub
                                        End If

                                        Dim tubeType = targetTube.Type
                                        If targetTube.OutItems.Count = 1 AndAlso TypeOf (targetTube.OutItems(0)) Is FlowSelector Then
                                            e.Cancel = True
                                            Exit Sub
                                        End If


                                        ' Downstream selectors are replaced only when none is
                                        ' multi. Each is written to the undo buffer as a delete
                                        ' before RemoveRelevantAll removes it.
                                        Dim flist = Me.ActiveSystem.Connection.FindDownerFSList(exsistingShape.Tag, Nothing)
                                        ' An empty list means no downstream selector needs
                                        ' replacing, and nothing is removed.
                                        If flist.Count > 0 Then
                                            Dim isMulti As Boolean = False
                                            For Each flow As FlowSelector In flist
                                                ' A selector without a Master does not count as
                                                ' multi.
                                                If flow.Master IsNot Nothing AndAlso flow.Master.IsMulti = True Then
                                                    isMulti = True
                                                    Exit For
                                                End If
                                            Next
                                            If isMulti Then
                                                e.Cancel = True
                                                Exit Sub
                                            Else
                                                For Each flow As FlowSelector In flist
                                                    e.UndoBuffer.AddShape(SdoUndoActionTypes.Delete, CType(flow.Shape, SdoShape).Key, False, False) ' #2746
                                                    Me.ActiveSystem.FlowSelectors.RemoveRelevantAll(flow)

                                                Next
                                            End If
                                        End If
                                    End If
                                    ' e.Cancel may already be True from an earlier shape in this
                                    ' event, such as an empty free text; then no selector is
                                    ' created.
                                    If e.Cancel = True Then
                                        Exit Sub
                                    End If

                                    ' The selector object is created only after every check has
                                    ' passed, so a refused drop leaves no FlowSelector behind.
                                    Dim newFlowSelector As FlowSelector = Me.ActiveSystem.FlowSelectors.Add()
                                    imageShape.Pin = correctPin
                                    ' A toolbox master is assigned directly and linked both ways.
                                    ' A copy is only imported, and Shape and Tag are not set here.
                                    If fixedSelector IsNot Nothing Then
                                        newFlowSelector.Master = fixedSelector
                                        newFlowSelector.Shape = imageShape

                                        imageShape.Tag = newFlowSelector
                                    ElseIf copiedSelector IsNot Nothing Then
                                        newFlowSelector.Import(copiedSelector)
                                    End If
                                    ''#2602
                                    If newFlowSelector.Master.BranchCount > 1 Then
                                        imageShape.Pin = Me.GetCorrectedPoint(imageShape.Pin, newFlowSelector)
                                    End If

                                    imageShape.Refresh()

                                Case ObjectTypeKeys.PMVキット

                                    'DxKitの設置
                                    Dim imageShapePin As SdoPoint = Me.GetCorrectedPoint(imageShape.Pin, Nothing)
                                    ' The kit must land on an indoor unit found on the option-box
                                    ' layer under the corrected pin.
                                    Dim zendChen As SdoShape = Me.ActiveSystem.SearchSdoShapeEx(_sdoActivePage, imageShapePin, GlobalModule.ReservedLayerKeys.OptionBox, SdoShapeTypes.イメージ, Nothing, 1)
                                    If zendChen IsNot Nothing AndAlso TypeOf (zendChen.Tag) Is IndoorUnit Then
                                        Dim ownerUnit As IndoorUnit = CType(zendChen.Tag, IndoorUnit)

                                        'indoorUnitでのPMVの接続の確認
                                        If ownerUnit.PMVConnect Then
                                            MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().GetString(MessageManager.Message.Indoorunit_Have_Pmvkit), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                                            e.Cancel = True
                                            Exit Sub
                                        ElseIf ownerUnit.Master(False).ConnectablePMV(_activeSystem.SystemDivision) = False Then
                                            'PMV　Kitsの組み合わせを確認する
                                            MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().GetString(MessageManager.Message.Indoor_Pmv_Incombinations), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                                            e.Cancel = True
                                            Exit Sub
                                        Else
                                            ' The unit must have incoming items. PMVConnect is set
                                            ' before the kit is created.
                                            If ownerUnit.InItems IsNot Nothing AndAlso ownerUnit.InItems.Count > 0 Then
                                                ownerUnit.PMVConnect = True
                                                ' GetConnectTube may return Nothing. The length step
                                                ' is then skipped, and PMVtoIULength keeps its
                                                ' previous value.
                                                Dim indoorunitTube As Tube = ownerUnit.GetConnectTube

                                                ''#3371
                                                If indoorunitTube IsNot Nothing Then
                                                    ' dxLimitValue starts at 0 and takes Limit1 of the
                                                    ' first LimitValues entry with ItemNo 1044.
                                                    ' PMVtoIULength is the smaller of the tube length
                                                    ' and that limit, so a tube of 12 with a limit of 8
                                                    ' stores 8. With no matching entry the limit stays
                                                    ' 0.
                                                    Dim dxLimitValue As Decimal = Nothing
                                                    For Each limitValue In FixedDatas.LimitValues
                                                        If limitValue.ItemNo = 1044 Then
                                                            dxLimitValue = limitValue.Limit1
                                                            Exit For
                                                        End If
                                                    Next
                                                    If indoorunitTube.Length <= dxLimitValue Then
                                                        ownerUnit.PMVtoIULength = indoorunitTube.Length

                                                    Else
                                                        ownerUnit.PMVtoIULength = dxLimitValue
                                                    End If

                                                End If

                                                Dim newPMVKit As PmvKit = Me.ActiveSystem.PMVKits.Add

                                                ' Only a FixedPMVKit tag sets Master and the owner
                                                ' unit.
                                                If TypeOf (shape.Tag) Is FixedPMVKit Then
                                                    Dim fixedKit As FixedPMVKit = CType(shape.Tag, FixedPMVKit)
                                                    newPMVKit.Master = fixedKit
                                                    newPMVKit.OwnerIndoorUnit = ownerUnit
                                                End If

                                                ' Shape, Tag and the corrected pin are set whatever
                                                ' the tag type, so a tag that is not a FixedPMVKit
                                                ' still yields a kit without a Master.
                                                newPMVKit.Shape = imageShape
                                                shape.Tag = newPMVKit
                                                ' The kit goes to the corrected pin worked out at
                                                ' the start of this case, the same point used for
                                                ' the option-box search.
                                                imageShape.Pin = imageShapePin
                                                imageShape.Refresh()
                                            Else
                                                MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0077M0010"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                                                e.Cancel = True
                                                Exit Sub
                                            End If
                                        End If
                                    Else
                                        MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0055M0003"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        e.Cancel = True
                                        Exit Sub
                                    End If

                                Case ObjectTypeKeys.ボールバルブ

                                    ' The pin is corrected once. The same point serves the search,
                                    ' the line test and the final pin.
                                    Dim correctPin = Me.GetCorrectedPoint(imageShape.Pin, Nothing)

                                    Dim exsistingShape = Me.ActiveSystem.SearchSdoShapeEx(CType(_sdoActivePage, SdoPage), correctPin, GlobalModule.ReservedLayerKeys.FieldUnit, 0, Nothing, 1)
                                    ' Refused with a message unless the corrected pin lies on a
                                    ' tube in the field-unit layer.
                                    If exsistingShape IsNot Nothing AndAlso TypeOf (exsistingShape.Tag) Is Tube Then
                                        Dim newBallValve As BallValve = Me.ActiveSystem.BallValves.Add()
                                        Dim targetTube As Tube = CType(exsistingShape.Tag, Tube)
                                        ' The tube is flagged before the valve's image and angle
                                        ' are chosen.
                                        targetTube.BallValveConnected = True

                                        newBallValve.OwnerTube = targetTube

                                        '属するチューブが縦の時、ファイルの選択
                                        For Each line As SdoLine In exsistingShape.Vertexes.ToLineList(exsistingShape.Vertexes.IsClosed)
                                            ' Vertical pieces are passed over, so on a purely
                                            ' vertical tube the image and angle stay as the
                                            ' toolbox set them.
                                            If line.P1.X = line.P2.X Then
                                            Else
                                                ' PointOnLine tests the corrected pin against this
                                                ' piece, with the tube's line width as the last
                                                ' argument.
                                                If Tube.PointOnLine(correctPin, line.P1, line.P2, CDbl(exsistingShape.LineWidth)) Then
                                                    imageShape.Image = _activeSystem.Document.ImageManager.GetImage("tc_ballvalve_h")
                                                    ' The angle is always measured from the left end to
                                                    ' the right end. When P1 lies to the right, the ends
                                                    ' are swapped before GetLineAngle.
                                                    If line.P1.X < line.P2.X Then
                                                        imageShape.Angle = SdoMath.Degrees(line.GetAngle)
                                                    Else
                                                        imageShape.Angle = SdoMath.Degrees(SdoTools.GetLineAngle(line.P2, line.P1))
                                                    End If
                                                    imageShape.Refresh()
                                                    ' Only the first piece that holds the pin sets the
                                                    ' image and the angle.
                                                    Exit For
                                                End If
                                            End If
                                        Next

                                        newBallValve.Shape = imageShape

                                        shape.Tag = newBallValve
                                        imageShape.Pin = correctPin
                                        ' Pinned to the corrected point and move-locked; dropped
                                        ' shutoff valves below are left movable.
                                        imageShape.MoveLocked = True
                                        imageShape.Refresh()

                                    Else
                                        MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().GetString(MessageManager.Message.No_Pipe), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                                        e.Cancel = True
                                        Exit Sub
                                    End If

                                Case ObjectTypeKeys.シャットオフバルブ

                                    Dim correctPin = Me.GetCorrectedPoint(imageShape.Pin, Nothing)

                                    Dim exsistingShape = Me.ActiveSystem.SearchSdoShapeEx(CType(_sdoActivePage, SdoPage), correctPin, GlobalModule.ReservedLayerKeys.FieldUnit, 0, Nothing, 1)
                                    ' With no shape under the pin the drop is refused. A shape
                                    ' that is not a Tube ends this case without a valve and
                                    ' without cancelling, so the shape keeps its toolbox tag.
                                    If exsistingShape IsNot Nothing Then

                                        Dim tag = exsistingShape.Tag
                                        Dim targetTube As Tube = TryCast(tag, Tube)
                                        If targetTube Is Nothing Then
                                            Exit Select
                                        End If

                                        Dim tubeType = targetTube.Type
                                        ' Vapor tubes, tubes with a shutoff valve up- or
                                        ' downstream, and tubes with a selector upstream are
                                        ' refused.
                                        If tubeType = GlobalModule.TubeTypes.Vapor Then
                                            'Vaporではコピーできません。
                                            e.Cancel = True
                                            Exit Sub
                                        Else
                                            If Me.ActiveSystem.Connection.FindDownerShutoddValve(targetTube, Nothing) IsNot Nothing OrElse Me.ActiveSystem.Connection.FindUpperShutoffValve(targetTube, Nothing) IsNot Nothing Then
                                                'ShutoddValveでコピーアンドペーストは不可
                                                e.Cancel = True
                                                Exit Sub
                                            End If
                                            If Me.ActiveSystem.Connection.FindUpperFSUnit(targetTube, Nothing) IsNot Nothing Then
                                                '上流にFlowSelectorがある場合、貼り付けられない。
                                                e.Cancel = True
                                                Exit Sub
                                            End If
                                        End If

                                        ' The valve is created only after all refusals have
                                        ' passed, so a refused drop leaves no ShutoffValve behind.
                                        Dim newShutoffValve As ShutoffValve = Me.ActiveSystem.ShutoffValves.Add()

                                        ' A dropped shutoff valve always takes the same image.
                                        ' Unlike ball valves there is no choice of orientation.
                                        imageShape.Image = _activeSystem.Document.ImageManager.GetImage("shutoffvalve")
                                        newShutoffValve.Shape = imageShape

                                        shape.Tag = newShutoffValve
                                        imageShape.Pin = correctPin
                                        imageShape.MoveLocked = False
                                        imageShape.Refresh()

                                    Else
                                        e.Cancel = True
                                        Exit Sub
                                    End If

                                Case ObjectTypeKeys.エンドキャップ
                                    ' The raw pin is used for both searches. Only the header-joint
                                    ' path below corrects it.
                                    Dim imageShapePin As SdoPoint = imageShape.Pin
                                    'その場所にOpenEndTubeとVirtualTubeがある
                                    'EndCapを設置する
                                    Dim openEndTube As SdoShape = Me.ActiveSystem.SearchSdoShapeEx(CType(_sdoActivePage, SdoPage), imageShapePin, GlobalModule.ReservedLayerKeys.FieldUnit, 0, Nothing, 1)
                                    ' The header-joint search returns image shapes only. The loop
                                    ' that follows steps on until it finds a joint.
                                    Dim zendChen As SdoShape = Me.ActiveSystem.SearchSdoShapeEx(CType(_sdoActivePage, SdoPage), imageShapePin, GlobalModule.ReservedLayerKeys.HeaderJoint, SdoShapeTypes.イメージ, Nothing, 1)

                                    ' SearchSdoShapeEx is called again with the previous hit to
                                    ' step through image shapes on the header-joint layer under
                                    ' the pin, until one tagged as a HeaderJoint is found or none
                                    ' remain.
                                    While zendChen IsNot Nothing

                                        If GlobalModule.GetObjectType(zendChen.Tag) = ObjectTypeKeys.ヘッダー Then
                                            Exit While
                                        End If
                                        zendChen = Me.ActiveSystem.SearchSdoShapeEx(CType(_sdoActivePage, SdoPage), imageShapePin, GlobalModule.ReservedLayerKeys.HeaderJoint, SdoShapeTypes.イメージ, zendChen, 1)

                                    End While

                                    ' A tube under the pin wins over a header joint.
                                    If openEndTube IsNot Nothing Then
                                        'EndCap追加
                                        If openEndTube.Tag Is Nothing OrElse GlobalModule.GetObjectType(openEndTube.Tag) <> ObjectTypeKeys.配管 Then
                                            ' A shape that is not a tube ends the case without
                                            ' cancelling, and the header-joint path is not tried.
                                            Exit Select
                                        End If
                                        Dim targetTube As Tube = CType(openEndTube.Tag, Tube)
                                        targetTube.EndCapConnect = True

                                        ' The cap goes on the tube end that has no connection. Its
                                        ' direction is the opposite of the tube direction there,
                                        ' so a tube running Up gets a Down cap; it is 9 by 9 and
                                        ' centred on that end.
                                        Dim endCapPos As SdoPoint = targetTube.GetNoConnectPoint()
                                        Dim ectsDirection As GlobalModule.TubeDirectionKeys = targetTube.GetEndCapsDirection(endCapPos)

                                        Dim newEndCap As EndCap = Me.ActiveSystem.EndCaps.Add()

                                        Dim newImage As System.Drawing.Image = Nothing
                                        ' A direction outside the four cases leaves newImage
                                        ' Nothing and the cap's Direction unset.
                                        Select Case ectsDirection
                                            Case GlobalModule.TubeDirectionKeys.Up
                                                newEndCap.Direction = GlobalModule.EndCapDirectionKeys.Down
                                                newImage = _activeSystem.Document.ImageManager.GetImage("endcap")
                                            Case GlobalModule.TubeDirectionKeys.Right
                                                newEndCap.Direction = GlobalModule.EndCapDirectionKeys.Left
                                                newImage = _activeSystem.Document.ImageManager.GetImage("endcap_right")
                                            Case GlobalModule.TubeDirectionKeys.Left
                                                newEndCap.Direction = GlobalModule.EndCapDirectionKeys.Right
                                                newImage = _activeSystem.Document.ImageManager.GetImage("endcap_left")
                                            Case GlobalModule.TubeDirectionKeys.Down
                                                newEndCap.Direction = GlobalModule.EndCapDirectionKeys.Up
                                                newImage = _activeSystem.Document.ImageManager.GetImage("endcap_down")
                                        End Select

                                        imageShape.Image = newImage
                                        imageShape.Width = 9
                                        imageShape.Height = 9

                                        newEndCap.OwnerTube = targetTube
                                        ' OwnerHeaderJoint is cleared, because this cap is owned
                                        ' by a tube.
                                        newEndCap.OwnerHeaderJoint = Nothing
                                        newEndCap.Shape = imageShape
                                        shape.Tag = newEndCap

                                        imageShape.Pin = endCapPos
                                        imageShape.PinType = SdoShapePinTypes.CenterMiddle
                                        imageShape.MoveLocked = True
                                        imageShape.Refresh()

                                    Else
                                        'HJにEndCapがあるかを確認する
                                        If zendChen IsNot Nothing AndAlso zendChen.Tag IsNot Nothing AndAlso GlobalModule.GetObjectType(zendChen.Tag) = ObjectTypeKeys.ヘッダー Then
                                            Dim hj As HeaderJoint = CType(zendChen.Tag, HeaderJoint)
                                            Dim direction As GlobalModule.HeaderJointDirectionKeys = hj.Direction

                                            'EndCap追加
                                            Dim newEndCap As EndCap = Me.ActiveSystem.EndCaps.Add()
                                            ' On a header joint a new stub tube is drawn from the
                                            ' corrected pin to a point 20 units off, moved per the
                                            ' joint's direction as listed below, and the cap sits
                                            ' at that point in front of the joint's image.
                                            Dim newTube As Tube = Nothing
                                            Dim newTubeShape As SdoPolylineShape = Nothing

                                            ' Only the header-joint path corrects the pin, and the
                                            ' stub tube starts at this corrected point.
                                            Dim hjcPin As SdoPoint = Me.GetCorrectedPoint(imageShapePin, Nothing)

                                            Dim endCapPin As SdoPoint = hjcPin

                                            newTube = Me.ActiveSystem.Tubes.Add()
                                            newTubeShape = _sdoActivePage.Shapes.AddRightAnglePolylineShape(1)
                                            newTubeShape.Tag = newTube
                                            newTube.Shape = newTubeShape
                                            'Tube
                                            Me.ActiveSystem.InitializeSpgSdoPolylineShape(newTubeShape, GlobalModule.InputModeTypes.Tube, 0)
                                            ' The first vertex is the corrected pin. The direction
                                            ' case below adds the second vertex.
                                            newTubeShape.Vertexes.Add(hjcPin)

                                            Dim endCapImage As System.Drawing.Image = Nothing

                                            ' Example for hjcPin (300,400): a joint facing Up gets
                                            ' a Down cap and a second vertex at (300,420). Right
                                            ' gives (320,400), Left (280,400) and Down (300,380).
                                            Select Case direction
                                                Case GlobalModule.HeaderJointDirectionKeys.Up
                                                    newEndCap.Direction = GlobalModule.EndCapDirectionKeys.Down
                                                    endCapImage = _activeSystem.Document.ImageManager.GetImage("endcap")

                                                    endCapPin.Y += 20

                                                    newTubeShape.Vertexes.Add(endCapPin)
                                                Case GlobalModule.HeaderJointDirectionKeys.Right
                                                    newEndCap.Direction = GlobalModule.EndCapDirectionKeys.Left
                                                    endCapImage = _activeSystem.Document.ImageManager.GetImage("endcap_right")

                                                    endCapPin.X += 20

                                                    newTubeShape.Vertexes.Add(endCapPin)
                                                Case GlobalModule.HeaderJointDirectionKeys.Left
                                                    newEndCap.Direction = GlobalModule.EndCapDirectionKeys.Right
                                                    endCapImage = _activeSystem.Document.ImageManager.GetImage("endcap_left")

                                                    endCapPin.X -= 20

                                                    newTubeShape.Vertexes.Add(endCapPin)
                                                Case GlobalModule.HeaderJointDirectionKeys.Down
                                                    newEndCap.Direction = GlobalModule.EndCapDirectionKeys.Up
                                                    endCapImage = _activeSystem.Document.ImageManager.GetImage("endcap_down")

                                                    endCapPin.Y -= 20

                                                    newTubeShape.Vertexes.Add(endCapPin)
                                            End Select

                                            newTubeShape.Refresh()
                                            imageShape.Image = endCapImage
                                            imageShape.Width = 9
                                            imageShape.Height = 9

                                            newEndCap.OwnerTube = newTube
                                            newEndCap.OwnerHeaderJoint = hj
                                            newEndCap.Shape = imageShape

                                            ' SetOrderFront places the cap image in front of the
                                            ' joint's shape.
                                            _sdoActivePage.Shapes.SetOrderFront(imageShape, hj.Shape)

                                            shape.Tag = newEndCap
                                            imageShape.Pin = endCapPin
                                            imageShape.PinType = SdoShapePinTypes.CenterMiddle
                                            imageShape.MoveLocked = True
                                            imageShape.Refresh()

                                            ' Records the index of the joint's function point that
                                            ' matches the cap's pin. Exit Select here leaves the
                                            ' whole type switch, not only this loop, so anything
                                            ' put after the loop in this case would be skipped on
                                            ' a match. With no match the key is left unset.
                                            Dim count As Integer = 0
                                            For Each fp As SdoFunctionPoint In hj.Shape.FunctionPoints
                                                If fp.Location.Identical(imageShape.Pin) Then
                                                    newEndCap.OwnerHeaderJointFunctionPointKey = count
                                                    Exit Select
                                                End If
                                                count += 1
                                            Next

                                        Else
                                            ' With neither a tube nor a header joint under the
                                            ' pin, the case ends without cancelling and the shape
                                            ' keeps its toolbox tag.
                                            Exit Select
                                        End If
                                    End If

                                Case ObjectTypeKeys.PageBreak

                                    Dim correctPin = Me.GetCorrectedPoint(imageShape.Pin, Nothing)

                                    Dim exsistingShape = Me.ActiveSystem.SearchSdoShapeEx(CType(_sdoActivePage, SdoPage), correctPin, GlobalModule.ReservedLayerKeys.FieldUnit, 0, Nothing, 1)
                                    ' Placed only on a tube; without one the case ends without
                                    ' cancelling and the shape keeps its toolbox tag.
                                    If exsistingShape IsNot Nothing AndAlso TypeOf (exsistingShape.Tag) Is Tube Then
                                        Dim newPageBreak As PageBreak = Me.ActiveSystem.PageBreaks.Add()
                                        Dim targetTube As Tube = CType(exsistingShape.Tag, Tube)
                                        ' The tube is flagged as carrying a page break, as ball
                                        ' valves set BallValveConnected.
                                        targetTube.PageBreakConnected = True

                                        newPageBreak.OwnerTube = targetTube

                                        '属するチューブが縦の時、ファイルの選択
                                        If targetTube.IsVertical(correctPin) Then
                                            ' Only a vertical placement swaps the image. Otherwise
                                            ' the toolbox image stays.
                                            imageShape.Image = _activeSystem.Document.ImageManager.GetImage("PageBreak_forVertical")
                                        End If

                                        newPageBreak.Shape = imageShape

                                        shape.Tag = newPageBreak
                                        imageShape.Pin = correctPin
                                        ' Page breaks are move-locked like ball valves, at the
                                        ' corrected pin on the tube.
                                        imageShape.MoveLocked = True
                                        imageShape.Refresh()
                                    End If

                                Case ObjectTypeKeys.ELB

                                    ' An ELB drop becomes a PowerSwitch with no master. It is
                                    ' tagged before its pin is corrected.
                                    Dim newPowerSwitch As PowerSwitch = Me.ActiveSystem.PowerSwitches.Add()
                                    shape.Tag = newPowerSwitch
                                    newPowerSwitch.Shape = imageShape
                                    imageShape.Pin = Me.GetCorrectedPoint(imageShape.Pin, Nothing) ' #3346
                                    imageShape.Refresh()

                                Case ObjectTypeKeys.立ち管

                                    ' A riser pairs the active floor with a neighbour, so a system
                                    ' with fewer than two floors refuses it.
                                    If _activeSystem.Floors.Count < 2 Then
                                        e.Cancel = True
                                        Exit Sub
                                    End If

                                    ' For a riser the toolbox tag is the AccessoriesEnum value
                                    ' itself, not a master object.
                                    Dim accessorie As GlobalModule.AccessoriesEnum = CInt(shape.Tag)
                                    ' currentFloorIndex is the active floor's position in
                                    ' elevation order, counted from 0 at the lowest floor.
                                    Dim currentFloorIndex As Integer = 0
                                    ' Validate the condition to add a new Accessorie ' PB start
                                    For Each otherFloor In _activeSystem.Floors.OrderBy(Function(row) row.Elevation)
                                        ' Example: with floors at 0, 3000 and 6000, index 0
                                        ' refuses Type A and A_B, and index 2 refuses Type B and
                                        ' A_B.
                                        If _activeSystem.ActiveFloor.Key = otherFloor.Key Then
                                            If currentFloorIndex = 0 Then
                                                If accessorie = GlobalModule.AccessoriesEnum.Riser_Type_A Or accessorie = GlobalModule.AccessoriesEnum.Riser_Type_A_B Then
                                                    e.Cancel = True
                                                    Exit Sub
                                                End If
                                            ElseIf currentFloorIndex = _activeSystem.Floors.Count - 1 Then
                                                If accessorie = GlobalModule.AccessoriesEnum.Riser_Type_B Or accessorie = GlobalModule.AccessoriesEnum.Riser_Type_A_B Then
                                                    e.Cancel = True
                                                    Exit Sub
                                                End If
                                            End If
                                        End If
                                        currentFloorIndex += 1
                                    Next
                                    ' Validate the condition to add a new Accessorie ' PB end

                                    Dim newRisetData As Riser = Me.ActiveSystem.Risers.Add()
                                    shape.Tag = newRisetData
                                    newRisetData.Shape = imageShape
                                    imageShape.Pin = Me.GetCorrectedPoint(imageShape.Pin, Nothing)
                                    newRisetData.FloorKey = _activeSystem.ActiveFloor.Key

                                    ' Type A maps to Descent and Type B to Rise. Any other value,
                                    ' Type A_B included, maps to Middle.
                                    If accessorie = GlobalModule.AccessoriesEnum.Riser_Type_A Then
                                        newRisetData.Type = RISER_TYPE_ENUM.Descent
                                    ElseIf accessorie = GlobalModule.AccessoriesEnum.Riser_Type_B Then
                                        newRisetData.Type = RISER_TYPE_ENUM.Rise
                                    Else ' Riser_Type_A_B
                                        newRisetData.Type = RISER_TYPE_ENUM.Middle
                                    End If

                                    imageShape.Refresh()
                                    ' Add the related Riser on the adjacent floor
                                    Dim lastOtherFloor As Floor = Nothing
                                    ' Walks the floors by elevation again to add the partner
                                    ' risers. Type B adds a Type A riser on the next floor up,
                                    ' Type A adds a Type B on the floor just below, and Type A_B
                                    ' adds both. Example: floors at 0, 3000 and 6000 with 3000
                                    ' active and Type A_B give a Type B at 0 and a Type A at 6000.
                                    ' The partners are added through AddShapeAccessory with
                                    ' e.UndoBuffer.
                                    Dim indexActiveFloor = False
                                    For Each otherFloor In _activeSystem.Floors.OrderBy(Function(row) row.Elevation)
                                        ' indexActiveFloor was set on the previous pass for Type B
                                        ' or A_B, so this pass is the floor directly above the
                                        ' active one.
                                        If indexActiveFloor Then
                                            ' Add a Riser Type A on the floor above the active floor
                                            AddShapeAccessory(page, GlobalModule.AccessoriesEnum.Riser_Type_A, New SdoPoint(imageShape.Pin.X, imageShape.Pin.Y), otherFloor.Key, e.UndoBuffer)
                                            ' Type B on the highest floor was refused above, so a
                                            ' floor above the active one exists whenever this line
                                            ' runs.
                                            Exit For
                                        End If
                                        ' While walking upward by elevation, lastOtherFloor keeps
                                        ' the floor just below the active one.
                                        If otherFloor.Key <> _activeSystem.ActiveFloor.Key Then
                                            lastOtherFloor = otherFloor
                                        ElseIf accessorie = GlobalModule.AccessoriesEnum.Riser_Type_B Then
                                            indexActiveFloor = True
                                        ElseIf accessorie = GlobalModule.AccessoriesEnum.Riser_Type_A Then
                                            ' Add a Riser Type B on the floor below the active floor
                                            AddShapeAccessory(page, GlobalModule.AccessoriesEnum.Riser_Type_B, New SdoPoint(imageShape.Pin.X, imageShape.Pin.Y), lastOtherFloor.Key, e.UndoBuffer)
                                            Exit For
                                        ElseIf accessorie = GlobalModule.AccessoriesEnum.Riser_Type_A_B Then
                                            ' For Type A_B the walk goes on, so the next pass also
                                            ' adds the Type A above. A_B on the highest floor was
                                            ' refused earlier.
                                            AddShapeAccessory(page, GlobalModule.AccessoriesEnum.Riser_Type_B, New SdoPoint(imageShape.Pin.X, imageShape.Pin.Y), lastOtherFloor.Key, e.UndoBuffer)
                                            indexActiveFloor = True
                                        End If
                                    Next


                                Case ObjectTypeKeys.LeakDetectorIF 'PB Start


                                    ' As with header joints, the detector is attached before the
                                    ' pin correction that takes it, and the chain stop flag is
                                    ' raised last.
                                    Dim newLeakDetector As LeakDetectorIF = Me.ActiveSystem.LeakDetectorIFs.Add()
                                    Dim masterLeakDetector As FixedLeakDetectorIF = CType(shape.Tag, FixedLeakDetectorIF)
                                    newLeakDetector.Master = masterLeakDetector
                                    ' Order is the detector count after Add, so the new detector
                                    ' comes last.
                                    newLeakDetector.Order = Me.ActiveSystem.LeakDetectorIFs.Count
                                    newLeakDetector.Shape = imageShape
                                    shape.Tag = newLeakDetector
                                    imageShape.Pin = GetCorrectedPoint(imageShape.Pin, newLeakDetector)
                                    imageShape.Refresh()
                                    _shapeAddChainStopFlg = True
                            End Select
                        Else
                            '新しい図面を作成する以外の場合
                            If TypeOf (imageShape.Tag) Is HeaderJoint OrElse TypeOf (imageShape.Tag) Is FlowSelector Then
                                ' Image shapes on layers 10 and 11 are gathered. These keys are
                                ' compared as literal numbers, not through
                                ' ConvertToActiveFloorLayerKey.
                                Dim imageShapeList As IEnumerable(Of Belnedex.DrawingObjects.SdoShape) = _sdoActivePage.Shapes.Where(Function(sdoPg As Belnedex.DrawingObjects.SdoShape) sdoPg.ShapeType = SdoShapeTypes.イメージ And (sdoPg.LayerKey = 10 Or sdoPg.LayerKey = 11))
                                If imageShapeList.Any Then
                                    For Each componentShape As SdoShape In imageShapeList
                                        ' The shape itself is left out with IsNot. Any other image
                                        ' on those layers for which RectInRect reports True
                                        ' refuses the whole add.
                                        If componentShape IsNot shape AndAlso SdoTools.RectInRect(imageShape.RectRegion, componentShape.RectRegion) Then
                                            MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance.GetString(MessageManager.Message.HJ_FS_Error), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                            e.Cancel = True
                                            Exit Sub
                                        End If
                                    Next
                                End If
                            End If

                            ' Same rebase prompt as on a toolbox drop, except on Undo; Redo still
                            ' asks.
                            If TypeOf shape.Tag Is OutdoorUnit Then
                                '水平、垂直モードUndo/Redoの場合
                                If Not e.ActionType = ShapeEventActionTypes.UndoRedo _
                                    AndAlso _activeSystem.FloorStructure = GlobalModule.FloorStructureKey.Elevation_along_Floor Then
                                    If _activeSystem.Floors.Any Then
                                        If _activeSystem.ActiveFloor.Elevation <> 0 Then
                                            Dim title As String = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0001F0482")

                                            If MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().GetString(MessageManager.Message.ReadElevation_AllFloor), title, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then
                                                Dim currentElevation As Decimal = _activeSystem.ActiveFloor.Elevation

                                                For Each eachFloor As Floor In _activeSystem.Floors
                                                    eachFloor.Elevation = eachFloor.Elevation - currentElevation
                                                Next

                                                _root.MainWindow.FloorGrid_GotFocus(Nothing, Nothing)
                                                _root.MainWindow.CreateFloors()
                                            Else
                                                e.Cancel = True
                                                Exit Sub
                                            End If
                                        End If
                                    End If
                                End If


                                ' The pin is corrected with no owner object, before the master is
                                ' looked up again.
                                imageShape.Pin = GetCorrectedPoint(imageShape.Pin, Nothing)

                                ' The tag still holds the copied or restored OutdoorUnit. Its
                                ' master and division are refreshed in place before it is imported
                                ' into a new unit.
                                Dim copiedOutdoorUnit As OutdoorUnit = CType(imageShape.Tag, OutdoorUnit)

                                Dim fixedOutdoor As FixedOutdoorUnit = Nothing
                                ' The master is looked up again in FixedDatas by key, through
                                ' GetIMSUnit for IMS systems, and the image is taken from it.
                                If copiedOutdoorUnit.Master IsNot Nothing Then
                                    ' A non-empty TemporaryModelName that differs from the current
                                    ' model name makes the master be found by model name under the
                                    ' system's anti-corrosion setting. Only this path can add set
                                    ' members below.
                                    If copiedOutdoorUnit.TemporaryModelName.Length > 0 AndAlso copiedOutdoorUnit.TemporaryModelName <> copiedOutdoorUnit.GetModelName Then
                                        'Undo時
                                        For Each fou As FixedOutdoorUnit In FixedDatas.OutdoorUnits
                                            If fou.ModelName(_activeSystem.AntiCorrosion) = copiedOutdoorUnit.TemporaryModelName Then
                                                fixedOutdoor = fou
                                                Exit For
                                            End If
                                        Next
                                        If _activeSystem.IsIMS Then
                                            copiedOutdoorUnit.Master = FixedDatas.OutdoorUnits.GetIMSUnit(fixedOutdoor.Key)
                                        Else
                                            copiedOutdoorUnit.Master = FixedDatas.OutdoorUnits(fixedOutdoor.Key)
                                        End If
                                        ' On this path MasterDivision comes from the found model's
                                        ' DivisionOld, not from the copied master.
                                        copiedOutdoorUnit.MasterDivision = fixedOutdoor.DivisionOld
                                        imageShape.Image = _root.ImageManager.GetImage(getOutdoorUnitImageName(fixedOutdoor))
                                    Else
                                        If _activeSystem.IsIMS Then
                                            copiedOutdoorUnit.Master = FixedDatas.OutdoorUnits.GetIMSUnit(copiedOutdoorUnit.Master.Key)
                                        Else
                                            copiedOutdoorUnit.Master = FixedDatas.OutdoorUnits(copiedOutdoorUnit.Master.Key)
                                        End If
                                        ' On the plain path the division is the refreshed master's
                                        ' DivisionOld, and the image comes from that master.
                                        copiedOutdoorUnit.MasterDivision = copiedOutdoorUnit.Master.DivisionOld
                                        imageShape.Image = _root.ImageManager.GetImage(getOutdoorUnitImageName(copiedOutdoorUnit.Master))
                                    End If
                                ElseIf copiedOutdoorUnit.MasterDivision IsNot Nothing Then
                                    ' With no master but a division, only the division is
                                    ' refreshed from FixedDatas.SystemDivisions, and the image is
                                    ' taken from it.
                                    copiedOutdoorUnit.MasterDivision = FixedDatas.SystemDivisions(copiedOutdoorUnit.MasterDivision.Key)
                                    imageShape.Image = _root.ImageManager.GetImage(getOutdoorUnitImageName(copiedOutdoorUnit.MasterDivision))
                                End If
                                '統合空調追加***** SM 2016/06/14 統合後の室内機の組み合せのチェック
                                If copiedOutdoorUnit.MasterDivision.Usable(_activeSystem) = False AndAlso _activeSystem.OutdoorUnits.Count = 0 Then '統合後室外機を残しておくONのコピペは過去のモデルを室内機にコピー貼り付ける
                                    'sheet3.Checkする
                                    Dim changedMaster As FixedIndoorUnit
                                    ' Runs only when the copied division is not usable in this
                                    ' system and the system has no outdoor unit yet. Each indoor
                                    ' unit whose model has a replacement is moved to it.
                                    For Each oldMasterUnit As IndoorUnit In _activeSystem.IndoorUnits.GetIndoorUnits()
                                        ' IndoorUnitChangeCheck is asked with the division key and
                                        ' the current model name. Nothing leaves that unit
                                        ' unchanged.
                                        changedMaster = _activeSystem.IndoorUnitChangeCheck(copiedOutdoorUnit.MasterDivision.Key, oldMasterUnit.Master(False).ModelName)

                                        If changedMaster IsNot Nothing Then
                                            ' Master and division are both read from FixedDatas,
                                            ' by the replacement's key and division key.
                                            oldMasterUnit.Master(False) = FixedDatas.IndoorUnits(changedMaster.Key)
                                            oldMasterUnit.MasterDivision = FixedDatas.IndoorUnitDivisions(changedMaster.DivisionKey)
                                        End If
                                    Next
                                End If
                                'ここまで統合空調追加*****
                                Dim newOutdoorUnit As OutdoorUnit = Nothing

                                ' Undo and Redo restore the source key; a normal paste gets a new
                                ' key.
                                If e.ActionType = ShapeEventActionTypes.UndoRedo _
                                    OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                    newOutdoorUnit = Me.ActiveSystem.OutdoorUnits.Add(copiedOutdoorUnit.Key)
                                Else
                                    newOutdoorUnit = Me.ActiveSystem.OutdoorUnits.Add()
                                End If
                                ' The shape is attached before Import.
                                newOutdoorUnit.Shape = imageShape
                                newOutdoorUnit.Import(copiedOutdoorUnit, False)

                                'undo/redo対応 2725
                                If (e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo) AndAlso copiedOutdoorUnit.Shape IsNot Nothing Then
                                    CType(newOutdoorUnit.Shape, SdoShape).LayerKey = CType(copiedOutdoorUnit.Shape, SdoShape).LayerKey
                                    CType(newOutdoorUnit.Shape, SdoShape).Refresh()
                                End If

                                ' The shape's Tag moves from the source unit to the new one only
                                ' after Import and the layer copy.
                                shape.Tag = newOutdoorUnit
                                ' fixedOutdoor is set only on the TemporaryModelName path, so only
                                ' then are the other set members added.
                                If fixedOutdoor IsNot Nothing AndAlso fixedOutdoor.SetFlag Then
                                    Me.ActiveSystem.SetOutdoorUnit = fixedOutdoor

                                    ' SetUnit1 is not added on this path, and the pasted unit is
                                    ' the only one with a shape. Members two to five are added
                                    ' without one.
                                    If fixedOutdoor.SetUnit2 IsNot Nothing Then
                                        Dim setOutdoorUnit As OutdoorUnit = Me.ActiveSystem.OutdoorUnits.Add()
                                        setOutdoorUnit.Master = fixedOutdoor.SetUnit2
                                        setOutdoorUnit.MasterDivision = fixedOutdoor.Division
                                    End If
                                    If fixedOutdoor.SetUnit3 IsNot Nothing Then
                                        Dim setOutdoorUnit As OutdoorUnit = Me.ActiveSystem.OutdoorUnits.Add()
                                        setOutdoorUnit.Master = fixedOutdoor.SetUnit3
                                        setOutdoorUnit.MasterDivision = fixedOutdoor.Division
                                    End If
                                    If fixedOutdoor.SetUnit4 IsNot Nothing Then
                                        Dim setOutdoorUnit As OutdoorUnit = Me.ActiveSystem.OutdoorUnits.Add()
                                        setOutdoorUnit.Master = fixedOutdoor.SetUnit4
                                        setOutdoorUnit.MasterDivision = fixedOutdoor.Division
                                    End If
                                    If fixedOutdoor.SetUnit5 IsNot Nothing Then
                                        Dim setOutdoorUnit As OutdoorUnit = Me.ActiveSystem.OutdoorUnits.Add()
                                        setOutdoorUnit.Master = fixedOutdoor.SetUnit5
                                        setOutdoorUnit.MasterDivision = fixedOutdoor.Division
                                    End If

                                    ' Tubes between outdoor units are refreshed once, after all
                                    ' set members have been added.
                                    Me.ActiveSystem.Connection.RefreshOutdoorUnitConnectionTubes()

                                End If
                            ElseIf TypeOf shape.Tag Is IndoorUnit Then

                                imageShape.Pin = GetCorrectedPoint(imageShape.Pin, Nothing)

                                Dim copiedIndoorUnit As IndoorUnit = CType(imageShape.Tag, IndoorUnit)

                                ' The master is looked up again by key; MasterDivision changes
                                ' only when the lookup finds one.
                                If Me.ActiveSystem.IsIMS Then
                                    copiedIndoorUnit.Master(False) = FixedDatas.IndoorUnits.GetIMSUnit(copiedIndoorUnit.Master(False).Key)
                                Else
                                    copiedIndoorUnit.Master(False) = FixedDatas.IndoorUnits(copiedIndoorUnit.Master(False).Key)
                                End If

                                If copiedIndoorUnit.Master(False) IsNot Nothing Then
                                    copiedIndoorUnit.MasterDivision = copiedIndoorUnit.Master(False).Division
                                End If
                                imageShape.Image = _root.ImageManager.GetImage(getIndoorUnitImageName(copiedIndoorUnit.Master(False)))

                                'undo/redo対応 2725
                                Dim newIndoorUnit As IndoorUnit = Nothing
                                ' tempNewIndoorUnit marks a paste whose source key is already
                                ' taken. Such a unit gets its Import after the loop.
                                Dim tempNewIndoorUnit As Boolean = False
                                ' Undo and Redo always restore the source key.
                                If e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                    newIndoorUnit = Me.ActiveSystem.IndoorUnits.Add(copiedIndoorUnit.Key)
                                Else
                                    '#3345 室内機同士の重なりKEY 既に存在する場合は新たにKEYを起こしコピーペーストを行う
                                    '#2830 PWI/PWID等でKEYを参照している場合はPWI/PWIDも追加
                                    If Me.ActiveSystem.IndoorUnits.Contains(copiedIndoorUnit.Key) Then
                                        newIndoorUnit = Me.ActiveSystem.IndoorUnits.Add()
                                        tempNewIndoorUnit = True
                                    Else
                                        ' When the key is free, the pasted unit keeps the source
                                        ' key.
                                        newIndoorUnit = Me.ActiveSystem.IndoorUnits.Add(copiedIndoorUnit.Key)
                                    End If
                                End If
                                newIndoorUnit.Shape = imageShape

                                '#3320
                                If tempNewIndoorUnit Then

                                    newIndoorUnit.UnitName = "" '別のKEYを起こしたCOPYの場合UnitNameを非反映とする

                                    ' Units are grouped by pin Y and then by pin X. Pins (100,200)
                                    ' and (300,200) share the Y key 200 and sit under X keys 100
                                    ' and 300.
                                    If indoorUnitListDic.ContainsKey(imageShape.Pin.Y) = False Then
                                        indoorUnitListDic.Add(imageShape.Pin.Y, New SortedList(Of Double, IndoorUnit()))
                                    End If

                                    ' A second new unit at exactly the same pin is not recorded,
                                    ' so it is not imported after the loop.
                                    If indoorUnitListDic(imageShape.Pin.Y).ContainsKey(imageShape.Pin.X) = False Then
                                        indoorUnitListDic(imageShape.Pin.Y).Add(imageShape.Pin.X, {newIndoorUnit, copiedIndoorUnit})
                                    End If

                                Else

                                    ' A unit that kept its key is imported at once, with False as
                                    ' the third argument, since tempNewIndoorUnit is False here.
                                    newIndoorUnit.Import(copiedIndoorUnit, False, tempNewIndoorUnit)

                                    'For RMC in RiskReduction ' PCB start
                                    CheckPasteGroupRMC(copiedIndoorUnit, newIndoorUnit)
                                    'For RMC in RiskReduction ' PCB end
                                End If

                                'undo/redo対応 2725
                                If (e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo) AndAlso copiedIndoorUnit.Shape IsNot Nothing Then
                                    CType(newIndoorUnit.Shape, SdoShape).LayerKey = CType(copiedIndoorUnit.Shape, SdoShape).LayerKey
                                    CType(newIndoorUnit.Shape, SdoShape).Refresh()
                                End If

                                ' Only units with automatic elevation move: to the active floor on
                                ' paste and Redo, to their own floor on Undo.
                                If Me.ActiveSystem.Floors.Any AndAlso _activeSystem.FloorStructure = GlobalModule.FloorStructureKey.Elevation_along_Floor AndAlso _activeSystem.ActiveFloor IsNot Nothing Then
                                    If newIndoorUnit.IsAutomaticElevation Then
                                        If Not e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                            newIndoorUnit.Elevation = Me.ActiveSystem.Floors(Me.ActiveSystem.ActiveFloorKey).Elevation
                                        Else
                                            newIndoorUnit.Elevation = Me.ActiveSystem.Floors(newIndoorUnit.FloorKey).Elevation
                                        End If
                                    End If
                                End If

                                ' Undo keeps the imported Order; otherwise the unit goes last.
                                If Not e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                    newIndoorUnit.Order = Me.ActiveSystem.IndoorUnits.Count
                                End If

                                ' The Tag moves to the new unit. On the deferred path it points at
                                ' a unit that is imported only after the loop.
                                shape.Tag = newIndoorUnit

                            ElseIf TypeOf shape.Tag Is Branch Then

                                imageShape.Pin = GetCorrectedPoint(imageShape.Pin, Nothing)

                                Dim copiedBranch As Branch = CType(imageShape.Tag, Branch)

                                Dim newBranch As Branch = Nothing
                                ' Undo and Redo restore the source key; a paste gets a new one.
                                If e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                    newBranch = Me.ActiveSystem.Branches.Add(copiedBranch.Key)
                                Else
                                    newBranch = Me.ActiveSystem.Branches.Add()
                                End If
                                newBranch.Shape = imageShape
                                ' Import runs after Shape is set, as for outdoor units.
                                newBranch.Import(copiedBranch, False)
                                'undo/redo対応 2725
                                If (e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo) AndAlso copiedBranch.Shape IsNot Nothing Then
                                    CType(newBranch.Shape, SdoShape).LayerKey = CType(copiedBranch.Shape, SdoShape).LayerKey
                                    CType(newBranch.Shape, SdoShape).Refresh()
                                End If

                                shape.Tag = newBranch

                            ElseIf TypeOf shape.Tag Is HeaderJoint Then

                                ' The tag may be a restored or a copied joint. Its Master, when
                                ' present, decides the image.
                                Dim copiedJoint As HeaderJoint = CType(imageShape.Tag, HeaderJoint)

                                Dim manager As ImageManager = _root.ImageManager

                                'ImageKey
                                If copiedJoint IsNot Nothing AndAlso copiedJoint.Master IsNot Nothing Then

                                    ' Image by branch count 3, 4 or 8, with Down as the default
                                    ' direction; any other branch count leaves the image as it is.
                                    Select Case copiedJoint.Master.BranchCount
                                        ' Example: BranchCount 4 with Direction Left gives
                                        ' "tc_header4_l"; Down or an unlisted direction keeps the
                                        ' "_d" key.
                                        Case 3
                                            Dim hjImageKey = "tc_header3_d"
                                            Select Case copiedJoint.Direction
                                                Case GlobalModule.HeaderJointDirectionKeys.Down
                                                    hjImageKey = "tc_header3_d"
                                                Case GlobalModule.HeaderJointDirectionKeys.Up
                                                    hjImageKey = "tc_header3_u"
                                                Case GlobalModule.HeaderJointDirectionKeys.Left
                                                    hjImageKey = "tc_header3_l"
                                                Case GlobalModule.HeaderJointDirectionKeys.Right
                                                    hjImageKey = "tc_header3_r"
                                            End Select

                                            imageShape.Image = manager.GetImage(hjImageKey)
                                        Case 4
                                            Dim hjImageKey = "tc_header4_d"
                                            Select Case copiedJoint.Direction
                                                Case GlobalModule.HeaderJointDirectionKeys.Down
                                                    hjImageKey = "tc_header4_d"
                                                Case GlobalModule.HeaderJointDirectionKeys.Up
                                                    hjImageKey = "tc_header4_u"
                                                Case GlobalModule.HeaderJointDirectionKeys.Left
                                                    hjImageKey = "tc_header4_l"
                                                Case GlobalModule.HeaderJointDirectionKeys.Right
                                                    hjImageKey = "tc_header4_r"
                                            End Select

                                            imageShape.Image = manager.GetImage(hjImageKey)
                                        Case 8
                                            Dim hjImageKey = "tc_header8_d"
                                            Select Case copiedJoint.Direction
                                                Case GlobalModule.HeaderJointDirectionKeys.Down
                                                    hjImageKey = "tc_header8_d"
                                                Case GlobalModule.HeaderJointDirectionKeys.Up
                                                    hjImageKey = "tc_header8_u"
                                                Case GlobalModule.HeaderJointDirectionKeys.Left
                                                    hjImageKey = "tc_header8_l"
                                                Case GlobalModule.HeaderJointDirectionKeys.Right
                                                    hjImageKey = "tc_header8_r"
                                            End Select

                                            imageShape.Image = manager.GetImage(hjImageKey)
                                    End Select

                                Else

                                    ' Without a master, LC and RAC systems use the 3-way images.
                                    ' Other systems use the 8-way image when the shape has more
                                    ' than 8 function points and the 4-way image otherwise.
                                    If _activeSystem IsNot Nothing AndAlso (_activeSystem.IsLC OrElse _activeSystem.IsRAC) Then
                                        Dim hjImageKey = "tc_header3_d" '大井川 第2段階適用対応 3way分岐対応
                                        Select Case copiedJoint.Direction
                                            Case GlobalModule.HeaderJointDirectionKeys.Down
                                                hjImageKey = "tc_header3_d" '大井川 第2段階適用対応 3way分岐対応
                                            Case GlobalModule.HeaderJointDirectionKeys.Up
                                                hjImageKey = "tc_header3_u" '大井川 第2段階適用対応 3way分岐対応
                                            Case GlobalModule.HeaderJointDirectionKeys.Left
                                                hjImageKey = "tc_header3_l" '大井川 第2段階適用対応 3way分岐対応
                                            Case GlobalModule.HeaderJointDirectionKeys.Right
                                                hjImageKey = "tc_header3_r" '大井川 第2段階適用対応 3way分岐対応
                                        End Select

                                        imageShape.Image = manager.GetImage(hjImageKey)

                                    Else
                                        '他のダイアグラムで作成の場合、ファンクションポイントでImageKey確定
                                        If imageShape.FunctionPoints.Count > 8 Then
                                            Dim hjImageKey = "tc_header8_d"
                                            Select Case copiedJoint.Direction
                                                Case GlobalModule.HeaderJointDirectionKeys.Down
                                                    hjImageKey = "tc_header8_d"
                                                Case GlobalModule.HeaderJointDirectionKeys.Up
                                                    hjImageKey = "tc_header8_u"
                                                Case GlobalModule.HeaderJointDirectionKeys.Left
                                                    hjImageKey = "tc_header8_l"
                                                Case GlobalModule.HeaderJointDirectionKeys.Right
                                                    hjImageKey = "tc_header8_r"
                                            End Select

                                            imageShape.Image = manager.GetImage(hjImageKey)

                                        Else
                                            Dim hjImageKey = "tc_header4_d"
                                            Select Case copiedJoint.Direction
                                                Case GlobalModule.HeaderJointDirectionKeys.Down
                                                    hjImageKey = "tc_header4_d"
                                                Case GlobalModule.HeaderJointDirectionKeys.Up
                                                    hjImageKey = "tc_header4_u"
                                                Case GlobalModule.HeaderJointDirectionKeys.Left
                                                    hjImageKey = "tc_header4_l"
                                                Case GlobalModule.HeaderJointDirectionKeys.Right
                                                    hjImageKey = "tc_header4_r"
                                            End Select

                                            imageShape.Image = manager.GetImage(hjImageKey)
                                        End If

                                    End If

                                End If

                                Dim newHeaderJoint As HeaderJoint = Nothing
                                'undo/redo対応 2725
                                If e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                    newHeaderJoint = Me.ActiveSystem.HeaderJoints.Add(copiedJoint.Key)
                                Else
                                    newHeaderJoint = Me.ActiveSystem.HeaderJoints.Add()
                                End If
                                newHeaderJoint.Shape = imageShape
                                ' Import runs after Shape is set. The pin correction with the
                                ' joint follows once the tag has moved.
                                newHeaderJoint.Import(copiedJoint, False)
                                'undo/redo対応 2725
                                If (e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo) AndAlso copiedJoint.Shape IsNot Nothing Then
                                    CType(newHeaderJoint.Shape, SdoShape).LayerKey = CType(copiedJoint.Shape, SdoShape).LayerKey
                                    CType(newHeaderJoint.Shape, SdoShape).Refresh()
                                End If

                                shape.Tag = newHeaderJoint
                                ' GetCorrectedPoint receives the new joint here, unlike copied
                                ' outdoor and indoor units, which pass Nothing.
                                imageShape.Pin = Me.GetCorrectedPoint(imageShape.Pin, newHeaderJoint)
                                imageShape.Refresh()

                            ElseIf TypeOf shape.Tag Is FlowSelector Then

                                ' copiedSelector.Master must be set, because its key is read both
                                ' for the IsMulti test and for the refresh below.
                                Dim copiedSelector As FlowSelector = CType(imageShape.Tag, FlowSelector)
                                Dim addFlg As Boolean = False
                                ' The pin is kept uncorrected here. The correction with the new
                                ' selector happens at the end of this branch.
                                Dim pin As SdoPoint = imageShape.Pin
                                ' Accepted on Undo, Redo, for multi selectors, or when the pin
                                ' lies on a field-unit shape; a single selector pasted anywhere
                                ' else is refused.
                                If e.ActionType = ShapeEventActionTypes.UndoRedo _
                                     OrElse e.ActionType = ShapeEventActionTypes.UndoRedo _
                                     OrElse FixedDatas.FlowSelectors(copiedSelector.Master.Key).IsMulti = True Then
                                    addFlg = True
                                Else
                                    Dim oldShape As SdoShape = Me.ActiveSystem.SearchSdoShapeEx(CType(_sdoActivePage, SdoPage), pin, GlobalModule.ReservedLayerKeys.FieldUnit, 0, Nothing, 1)

                                    If oldShape IsNot Nothing Then
                                        addFlg = True
                                    End If
                                End If

                                If addFlg Then
                                    ' The pin is written back unchanged before the image is
                                    ' chosen.
                                    imageShape.Pin = pin
                                    ' The master is replaced by the FixedDatas entry with the same
                                    ' key before its branch count is read.
                                    copiedSelector.Master = FixedDatas.FlowSelectors(copiedSelector.Master.Key)

                                    ' Image by branch count 4, 6, 8 or 12, with Down as the
                                    ' default. Any other count uses the single-selector image
                                    ' chosen by SeriesKey, and a SeriesKey not listed leaves the
                                    ' image unchanged.
                                    Select Case copiedSelector.Master.BranchCount
                                        ' Example: a 6-branch selector facing Left uses
                                        ' "tc_mfs-6_l". Down, or any direction not listed, keeps
                                        ' the base key.
                                        Case 4
                                            Dim imageKey As String = "tc_mfs-4"
                                            Select Case copiedSelector.Direction
                                                Case GlobalModule.FlowSelectorDirectionKeys.Up
                                                    imageKey = "tc_mfs-4_U"
                                                Case GlobalModule.FlowSelectorDirectionKeys.Left
                                                    imageKey = "tc_mfs-4_l"
                                                Case GlobalModule.FlowSelectorDirectionKeys.Right
                                                    imageKey = "tc_mfs-4_r"
                                            End Select

                                            imageShape.Image = _root.ImageManager.GetImage(imageKey)
                                        Case 6
                                            Dim imageKey As String = "tc_mfs-6"
                                            Select Case copiedSelector.Direction
                                                Case GlobalModule.FlowSelectorDirectionKeys.Up
                                                    imageKey = "tc_mfs-6_u"
                                                Case GlobalModule.FlowSelectorDirectionKeys.Left
                                                    imageKey = "tc_mfs-6_l"
                                                Case GlobalModule.FlowSelectorDirectionKeys.Right
                                                    imageKey = "tc_mfs-6_r"
                                            End Select

                                            imageShape.Image = _root.ImageManager.GetImage(imageKey)
                                        Case 8
                                            Dim imageKey As String = "tc_mfs-8"
                                            Select Case copiedSelector.Direction
                                                Case GlobalModule.FlowSelectorDirectionKeys.Up
                                                    imageKey = "tc_mfs-8_U"
                                                Case GlobalModule.FlowSelectorDirectionKeys.Left
                                                    imageKey = "tc_mfs-8_l"
                                                Case GlobalModule.FlowSelectorDirectionKeys.Right
                                                    imageKey = "tc_mfs-8_r"
                                            End Select

                                            imageShape.Image = _root.ImageManager.GetImage(imageKey)
                                        Case 12 '2791
                                            Dim imageKey As String = "tc_mfs-12"
                                            Select Case copiedSelector.Direction
                                                Case GlobalModule.FlowSelectorDirectionKeys.Up
                                                    imageKey = "tc_mfs-12_u"
                                                Case GlobalModule.FlowSelectorDirectionKeys.Left
                                                    imageKey = "tc_mfs-12_l"
                                                Case GlobalModule.FlowSelectorDirectionKeys.Right
                                                    imageKey = "tc_mfs-12_r"
                                            End Select

                                            imageShape.Image = _root.ImageManager.GetImage(imageKey)
                                        Case Else
                                            ' SeriesKey 1, 3 and 5 share the "tc_singlefs_3"
                                            ' image, and 4 has its own.
                                            If copiedSelector.Master.SeriesKey = 3 Then
                                                imageShape.Image = _root.ImageManager.GetImage("tc_singlefs_3")

                                            ElseIf copiedSelector.Master.SeriesKey = 4 Then

                                                imageShape.Image = _root.ImageManager.GetImage("tc_singlefs_4")
                                            ElseIf copiedSelector.Master.SeriesKey = 1 Then

                                                imageShape.Image = _root.ImageManager.GetImage("tc_singlefs_3")
                                            ElseIf copiedSelector.Master.SeriesKey = 5 Then

                                                imageShape.Image = _root.ImageManager.GetImage("tc_singlefs_3")

                                            End If
                                    End Select
                                    Dim newFlowSelector As FlowSelector = Nothing
                                    'undo/redo対応 2725
                                    If e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                        newFlowSelector = Me.ActiveSystem.FlowSelectors.Add(copiedSelector.Key)
                                    Else
                                        newFlowSelector = Me.ActiveSystem.FlowSelectors.Add()
                                    End If
                                    newFlowSelector.Shape = imageShape
                                    ' Import follows the Shape assignment, as for the other copied
                                    ' parts.
                                    newFlowSelector.Import(copiedSelector, False)

                                    'undo/redo対応 2725
                                    If (e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo) AndAlso copiedSelector.Shape IsNot Nothing Then
                                        CType(newFlowSelector.Shape, SdoShape).LayerKey = CType(copiedSelector.Shape, SdoShape).LayerKey
                                        CType(newFlowSelector.Shape, SdoShape).Refresh()
                                    End If

                                    'Undo/Redo対応
                                    If (e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo) _
                                        AndAlso copiedSelector.Shape IsNot Nothing AndAlso copiedSelector.Room IsNot Nothing Then

                                        ' On undo/redo the Room reference is copied after Import
                                        ' and after the layer copy.
                                        newFlowSelector.Room = copiedSelector.Room
                                        CType(newFlowSelector.Shape, SdoShape).Refresh()

                                    End If


                                    shape.Tag = newFlowSelector
                                    ' Corrected with the new selector as its owner, after the Tag
                                    ' has moved to it.
                                    imageShape.Pin = Me.GetCorrectedPoint(imageShape.Pin, newFlowSelector)
                                    imageShape.Refresh()

                                Else
                                    MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().GetString(MessageManager.Message.InDoorSide_Single_FS_Error), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    e.Cancel = True
                                    Exit Sub
                                End If

                            ElseIf TypeOf shape.Tag Is TripleBranch Then

                                Dim copiedTriple As TripleBranch = CType(imageShape.Tag, TripleBranch)

                                ' The image comes from the copied triple's own image key, before
                                ' the master lookup.
                                imageShape.Image = _root.ImageManager.GetImage(copiedTriple.GetImageKey)

                                imageShape.Pin = GetCorrectedPoint(imageShape.Pin, Nothing)

                                If copiedTriple.Master IsNot Nothing Then
                                    ' A triple without a master keeps Nothing. Otherwise the
                                    ' master is replaced by the FixedDatas branch with the same
                                    ' key.
                                    copiedTriple.Master = FixedDatas.Branches(copiedTriple.Master.Key)
                                End If

                                Dim newTripleBranch As TripleBranch = Nothing
                                'undo/redo対応 2725
                                If e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                    newTripleBranch = Me.ActiveSystem.TripleBranches.Add(copiedTriple.Key)
                                Else
                                    newTripleBranch = Me.ActiveSystem.TripleBranches.Add()
                                End If
                                newTripleBranch.Shape = imageShape
                                newTripleBranch.Import(copiedTriple, False)
                                shape.Tag = newTripleBranch

                            ElseIf TypeOf shape.Tag Is Reducer Then

                                Dim copiedReducer As Reducer = CType(imageShape.Tag, Reducer)
                                imageShape.Image = _root.ImageManager.GetImage(copiedReducer.GetImageKey)

                                Dim pasteOKFlag As Boolean = False

                                'Paste先設定　＠＠　コピーと合わせる　２
                                '2560
                                Dim pasteShapePinTemp = Me.GetCorrectedPoint(imageShape.Pin, Nothing)
                                ' Undo and Redo skip the pipe check; a paste needs a field-unit
                                ' shape under the corrected pin.
                                If e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                    'undo/redo対応
                                    pasteOKFlag = True
                                Else
                                    Dim exsistingShape = Me.ActiveSystem.SearchSdoShapeEx(CType(_sdoActivePage, SdoPage), pasteShapePinTemp, GlobalModule.ReservedLayerKeys.FieldUnit, 0, Nothing, 1)
                                    If exsistingShape IsNot Nothing Then
                                        pasteOKFlag = True
                                    End If
                                End If

                                If pasteOKFlag Then
                                    ' The corrected pin is applied only after the check has
                                    ' passed.
                                    imageShape.Pin = pasteShapePinTemp
                                    Dim newReducer As Reducer = Nothing
                                    'undo/redo対応 2725
                                    If e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                        newReducer = Me.ActiveSystem.Reducers.Add(copiedReducer.Key)
                                    Else
                                        newReducer = Me.ActiveSystem.Reducers.Add()
                                    End If
                                    newReducer.Shape = imageShape
                                    newReducer.Import(copiedReducer, False)

                                    shape.Tag = newReducer
                                Else
                                    MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance.GetString(MessageManager.Message.No_Tube), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    e.Cancel = True
                                    Exit Sub
                                End If

                            ElseIf TypeOf shape.Tag Is PowerSwitch Then

                                Dim copiedSwitch As PowerSwitch = CType(imageShape.Tag, PowerSwitch)
                                ' Every copied power switch takes the "power_switch" image,
                                ' whatever its source.
                                imageShape.Image = _root.ImageManager.GetImage("power_switch")

                                imageShape.Pin = GetCorrectedPoint(imageShape.Pin, Nothing)

                                Dim newPowerSwitch As PowerSwitch = Nothing
                                'undo/redo対応 2725
                                If e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                    newPowerSwitch = Me.ActiveSystem.PowerSwitches.Add(copiedSwitch.Key)
                                Else
                                    newPowerSwitch = Me.ActiveSystem.PowerSwitches.Add()
                                End If
                                newPowerSwitch.Shape = imageShape
                                newPowerSwitch.Import(copiedSwitch, False)

                                shape.Tag = newPowerSwitch

                            ElseIf TypeOf shape.Tag Is Ventilator Then

                                Dim copiedVentilator As Ventilator = CType(imageShape.Tag, Ventilator)
                                imageShape.Image = _root.ImageManager.GetImage(getVentilatorImageName(copiedVentilator.Master))

                                ' The same 200-unit snap as dropped ventilators: a pin at (250,
                                ' 450) becomes (300, 500).
                                imageShape.Pin = New SdoPoint((CLng(imageShape.Pin.X) \ 200L) * 200L + 100L, (CLng(imageShape.Pin.Y) \ 200L) * 200L + 100L)
                                Dim newVentilator As Ventilator = Nothing
                                '#2221
                                If e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                    newVentilator = Me.ActiveSystem.Ventilators.Add(copiedVentilator.Key)
                                ElseIf Me.ActiveSystem.Ventilators.Contains(copiedVentilator.Key) Then
                                    newVentilator = Me.ActiveSystem.Ventilators.Add()
                                Else
                                    newVentilator = Me.ActiveSystem.Ventilators.Add(copiedVentilator.Key)
                                End If

                                newVentilator.Shape = imageShape
                                newVentilator.Import(copiedVentilator, False)

                                shape.Tag = newVentilator

                                '#2221
                                Dim refreshRemoteFlg As Boolean = False

                                ' A pasted header becomes a group member when its group already
                                ' has a header unit, or has RC ventilators in group mode. A pasted
                                ' member whose group has no header leaves group control and its
                                ' group name is cleared. Remote controllers and the schedule timer
                                ' are cleared whenever refreshRemoteFlg ends up True.
                                Select Case newVentilator.GroupControl
                                    Case GlobalModule.GroupControlStats.Header
                                        ' GetHeaderUnit is asked for the group name within this
                                        ' system's key.
                                        If _activeSystem.Document.IndoorUnitGroups.GetHeaderUnit(newVentilator.GroupName, _activeSystem.Key) Is Nothing Then
                                            If _activeSystem.Ventilators.Where(Function(V As Ventilator) V.Master.RemoteControllers.Count > 0 AndAlso V.GroupControl = GlobalModule.GroupControlStats.Group AndAlso V.GroupName = newVentilator.GroupName AndAlso V.Key <> newVentilator.Key).Any Then
                                                newVentilator.GroupControl = GlobalModule.GroupControlStats.Group
                                                refreshRemoteFlg = True
                                            End If
                                        Else
                                            newVentilator.GroupControl = GlobalModule.GroupControlStats.Group
                                            refreshRemoteFlg = True
                                        End If

                                    Case GlobalModule.GroupControlStats.Group
                                        'とき Master Unitがない　MasterUnit消した時　残りの同じグループコントロールの ServerUnit二台ほしい場合　cloneにGroupNameを持ち２台うつす　させる。
                                        'PWI
                                        Dim headerUnit = _activeSystem.Document.IndoorUnitGroups.GetHeaderUnit(newVentilator.GroupName, -1)
                                        ' The header lookup for a member passes -1 instead of the
                                        ' system key.
                                        If headerUnit Is Nothing Then
                                            '#2350 Head外して、グループコントロール外す
                                            newVentilator.GroupControl = GlobalModule.GroupControlStats.None
                                            newVentilator.GroupName = ""
                                            refreshRemoteFlg = True
                                        Else
                                            ' With a header found, remotes are cleared when that
                                            ' header is an indoor unit or ventilator holding
                                            ' exactly two remote controllers.
                                            Select Case GlobalModule.GetObjectType(headerUnit)
                                                Case ObjectTypeKeys.室内機
                                                    If CType(headerUnit, IndoorUnit).RemoteControllers.Count = 2 Then
                                                        refreshRemoteFlg = True
                                                    End If
                                                Case ObjectTypeKeys.全熱交換ユニット
                                                    If CType(headerUnit, Ventilator).RemoteControllers.Count = 2 Then
                                                        refreshRemoteFlg = True
                                                    End If
                                            End Select
                                        End If

                                        ' A member that still has remotes also loses them when its
                                        ' group reports a second-remote unit or the system has a
                                        ' sub-unit ventilator.
                                        If refreshRemoteFlg = False Then

                                            If newVentilator.RemoteControllers.Any Then
                                                Dim subUnitCnt As ObjectTypeKeys = Nothing

                                                Dim has2ndRemoteUnit As Object = _activeSystem.Document.IndoorUnitGroups.GetHas2ndRemoteUnit(newVentilator.GroupName, subUnitCnt, _activeSystem.Key)
                                                If has2ndRemoteUnit IsNot Nothing Then
                                                    refreshRemoteFlg = True
                                                ElseIf _activeSystem.Ventilators.Where(Function(V As Ventilator) V.IsSubUnit(True)).Any Then
                                                    refreshRemoteFlg = True
                                                End If
                                            End If
                                        End If

                                End Select

                                If refreshRemoteFlg Then
                                    newVentilator.RemoteControllers.Clear()
                                    newVentilator.ScheduleTimer = Nothing
                                End If

                            ElseIf TypeOf shape.Tag Is BallValve Then

                                Dim ballvavue As BallValve = CType(imageShape.Tag, BallValve)
                                Dim newBallValve As BallValve = Nothing

                                ' The pin is corrected before the valve object is created and
                                ' before the tube search.
                                imageShape.Pin = GetCorrectedPoint(imageShape.Pin, Nothing)
                                'undo/redo対応 2725
                                If e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                    newBallValve = Me.ActiveSystem.BallValves.Add(ballvavue.Key)
                                Else
                                    newBallValve = Me.ActiveSystem.BallValves.Add()
                                End If
                                ' Unlike a toolbox drop, a pasted valve is kept even with no tube
                                ' under its pin. It then has no owner tube and keeps its image.
                                Dim exsistingShape = Me.ActiveSystem.SearchSdoShapeEx(_sdoActivePage, imageShape.Pin, GlobalModule.ReservedLayerKeys.FieldUnit, 0, Nothing, 1)
                                If exsistingShape IsNot Nothing AndAlso TypeOf (exsistingShape.Tag) Is Tube Then
                                    Dim ownerTube As Tube = CType(exsistingShape.Tag, Tube)
                                    newBallValve.OwnerTube = ownerTube
                                    ownerTube.BallValveConnected = True
                                    ' IsVertical picks the vertical or the horizontal image. No
                                    ' rotation angle is set on this path.
                                    If ownerTube.IsVertical(imageShape.Pin) Then
                                        imageShape.Image = _activeSystem.Document.ImageManager.GetImage("tc_ballvalve_v")
                                    Else
                                        imageShape.Image = _activeSystem.Document.ImageManager.GetImage("tc_ballvalve_h")
                                    End If
                                End If
                                newBallValve.Shape = imageShape
                                'undo/redo対応 2725
                                If (e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo) AndAlso ballvavue.Shape IsNot Nothing Then
                                    CType(newBallValve.Shape, SdoShape).LayerKey = CType(ballvavue.Shape, SdoShape).LayerKey
                                    CType(newBallValve.Shape, SdoShape).Refresh()
                                End If
                                shape.Tag = newBallValve

                            ElseIf TypeOf shape.Tag Is EndCap Then

                                Dim copiedEndCap As EndCap = CType(imageShape.Tag, EndCap)
                                Dim newEndCap As EndCap = Nothing
                                ' Placed like a toolbox drop, but the cap object and key exist
                                ' before the search. With neither a tube nor a header joint under
                                ' the pin it stays at the corrected pin.
                                imageShape.Pin = GetCorrectedPoint(imageShape.Pin, Nothing)
                                'undo/redo対応 2725
                                If e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                    newEndCap = Me.ActiveSystem.EndCaps.Add(copiedEndCap.Key)
                                Else
                                    newEndCap = Me.ActiveSystem.EndCaps.Add()
                                End If
                                newEndCap.Shape = imageShape
                                'undo/redo対応 2725
                                If (e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo) AndAlso copiedEndCap.Shape IsNot Nothing Then
                                    CType(newEndCap.Shape, SdoShape).LayerKey = CType(copiedEndCap.Shape, SdoShape).LayerKey
                                    CType(newEndCap.Shape, SdoShape).Refresh()
                                End If
                                ' The Tag moves to the new cap before the position search, so the
                                ' cap exists even if no owner is found.
                                shape.Tag = newEndCap

                                'その場所にOpenEndTubeとVirtualTubeがある
                                'EndCapを設置する
                                Dim imageShapePin As SdoPoint = imageShape.Pin
                                ' Both searches use the corrected pin.
                                Dim openEndTube As SdoShape = Me.ActiveSystem.SearchSdoShapeEx(CType(_sdoActivePage, SdoPage), imageShapePin, GlobalModule.ReservedLayerKeys.FieldUnit, 0, Nothing, 1)
                                Dim zendChen As SdoShape = Me.ActiveSystem.SearchSdoShapeEx(CType(_sdoActivePage, SdoPage), imageShapePin, GlobalModule.ReservedLayerKeys.HeaderJoint, SdoShapeTypes.イメージ, Nothing, 1)

                                While zendChen IsNot Nothing

                                    If GlobalModule.GetObjectType(zendChen.Tag) = ObjectTypeKeys.ヘッダー Then
                                        Exit While
                                    End If
                                    zendChen = Me.ActiveSystem.SearchSdoShapeEx(CType(_sdoActivePage, SdoPage), imageShapePin, GlobalModule.ReservedLayerKeys.HeaderJoint, SdoShapeTypes.イメージ, zendChen, 1)

                                End While

                                If openEndTube IsNot Nothing Then
                                    'EndCap追加
                                    If openEndTube.Tag IsNot Nothing AndAlso GlobalModule.GetObjectType(openEndTube.Tag) = ObjectTypeKeys.配管 Then
                                        Dim targetTube As Tube = CType(openEndTube.Tag, Tube)
                                        targetTube.EndCapConnect = True

                                        ' The same tube-end placement, images and 9 by 9 size as
                                        ' the toolbox drop.
                                        Dim endCapPos As SdoPoint = targetTube.GetNoConnectPoint()

                                        Dim ectsDirection As GlobalModule.TubeDirectionKeys = targetTube.GetEndCapsDirection(endCapPos)

                                        Dim newImage As System.Drawing.Image = Nothing
                                        Select Case ectsDirection
                                            Case GlobalModule.TubeDirectionKeys.Up
                                                newEndCap.Direction = GlobalModule.EndCapDirectionKeys.Down
                                                newImage = _activeSystem.Document.ImageManager.GetImage("endcap")
                                            Case GlobalModule.TubeDirectionKeys.Right
                                                newEndCap.Direction = GlobalModule.EndCapDirectionKeys.Left
                                                newImage = _activeSystem.Document.ImageManager.GetImage("endcap_right")
                                            Case GlobalModule.TubeDirectionKeys.Left
                                                newEndCap.Direction = GlobalModule.EndCapDirectionKeys.Right
                                                newImage = _activeSystem.Document.ImageManager.GetImage("endcap_left")
                                            Case GlobalModule.TubeDirectionKeys.Down
                                                newEndCap.Direction = GlobalModule.EndCapDirectionKeys.Up
                                                newImage = _activeSystem.Document.ImageManager.GetImage("endcap_down")
                                        End Select

                                        imageShape.Image = newImage
                                        imageShape.Width = 9
                                        imageShape.Height = 9

                                        newEndCap.OwnerTube = targetTube
                                        newEndCap.OwnerHeaderJoint = Nothing

                                        imageShape.Pin = endCapPos
                                        imageShape.PinType = SdoShapePinTypes.CenterMiddle
                                        imageShape.MoveLocked = True
                                        imageShape.Refresh()
                                    End If

                                Else

                                    'HJにEndCapがあるかを確認する
                                    If zendChen IsNot Nothing AndAlso zendChen.Tag IsNot Nothing AndAlso GlobalModule.GetObjectType(zendChen.Tag) = ObjectTypeKeys.ヘッダー Then
                                        Dim hj As HeaderJoint = CType(zendChen.Tag, HeaderJoint)
                                        Dim direction As GlobalModule.HeaderJointDirectionKeys = hj.Direction

                                        'EndCap追加
                                        Dim newTube As Tube = Nothing
                                        Dim newTubeShape As SdoPolylineShape = Nothing

                                        ' The pin was already corrected above, and it is corrected
                                        ' again here.
                                        Dim hjcPin As SdoPoint = Me.GetCorrectedPoint(imageShapePin, Nothing)

                                        Dim endCapPin As SdoPoint = hjcPin

                                        newTube = Me.ActiveSystem.Tubes.Add()
                                        newTubeShape = _sdoActivePage.Shapes.AddRightAnglePolylineShape(1)
                                        newTubeShape.Tag = newTube
                                        newTube.Shape = newTubeShape
                                        'Tube
                                        Me.ActiveSystem.InitializeSpgSdoPolylineShape(newTubeShape, GlobalModule.InputModeTypes.Tube, 0)

                                        newTubeShape.Vertexes.Add(hjcPin)

                                        Dim endCapImage As System.Drawing.Image = Nothing
                                        ' Example for hjcPin (300,400): a joint facing Up gets a
                                        ' Down cap and a second vertex at (300,380). Right gives
                                        ' (280,400), Left (320,400) and Down (300,420).
                                        Select Case direction
                                            Case GlobalModule.HeaderJointDirectionKeys.Up
                                                newEndCap.Direction = GlobalModule.EndCapDirectionKeys.Down
                                                endCapImage = _activeSystem.Document.ImageManager.GetImage("endcap")

                                                endCapPin.Y -= 20

                                                newTubeShape.Vertexes.Add(endCapPin)
                                            Case GlobalModule.HeaderJointDirectionKeys.Right
                                                newEndCap.Direction = GlobalModule.EndCapDirectionKeys.Left
                                                endCapImage = _activeSystem.Document.ImageManager.GetImage("endcap_right")

                                                endCapPin.X -= 20

                                                newTubeShape.Vertexes.Add(endCapPin)
                                            Case GlobalModule.HeaderJointDirectionKeys.Left
                                                newEndCap.Direction = GlobalModule.EndCapDirectionKeys.Right
                                                endCapImage = _activeSystem.Document.ImageManager.GetImage("endcap_left")

                                                endCapPin.X += 20

                                                newTubeShape.Vertexes.Add(endCapPin)
                                            Case GlobalModule.HeaderJointDirectionKeys.Down
                                                newEndCap.Direction = GlobalModule.EndCapDirectionKeys.Up
                                                endCapImage = _activeSystem.Document.ImageManager.GetImage("endcap_down")

                                                endCapPin.Y += 20

                                                newTubeShape.Vertexes.Add(endCapPin)
                                        End Select

                                        newTubeShape.Refresh()
                                        imageShape.Image = endCapImage
                                        imageShape.Width = 9
                                        imageShape.Height = 9

                                        newEndCap.OwnerTube = newTube
                                        newEndCap.OwnerHeaderJoint = hj

                                        _sdoActivePage.Shapes.SetOrderFront(imageShape, hj.Shape)

                                        imageShape.Pin = endCapPin
                                        imageShape.PinType = SdoShapePinTypes.CenterMiddle
                                        imageShape.MoveLocked = True
                                        imageShape.Refresh()

                                        Dim count As Integer = 0
                                        ' Exit For here ends only this search, so the case
                                        ' continues normally after a match.
                                        For Each fp As SdoFunctionPoint In hj.Shape.FunctionPoints
                                            If fp.Location.Identical(imageShape.Pin) Then
                                                newEndCap.OwnerHeaderJointFunctionPointKey = count
                                                Exit For
                                            End If
                                            count += 1
                                        Next
                                    End If
                                End If

                            ElseIf TypeOf shape.Tag Is PageBreak Then

                                ' A pasted page break gets no tube check and no owner tube. Only
                                ' its key, shape, layer and tag are set.
                                Dim copiedPageBreak As PageBreak = CType(imageShape.Tag, PageBreak)
                                Dim newPageBreak As PageBreak = Nothing

                                imageShape.Pin = GetCorrectedPoint(imageShape.Pin, Nothing)
                                'undo/redo対応 2725
                                If e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                    newPageBreak = Me.ActiveSystem.PageBreaks.Add(copiedPageBreak.Key)
                                Else
                                    newPageBreak = Me.ActiveSystem.PageBreaks.Add()
                                End If
                                newPageBreak.Shape = imageShape
                                'undo/redo対応 2725
                                If (e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo) AndAlso copiedPageBreak.Shape IsNot Nothing Then
                                    CType(newPageBreak.Shape, SdoShape).LayerKey = CType(copiedPageBreak.Shape, SdoShape).LayerKey
                                    CType(newPageBreak.Shape, SdoShape).Refresh()
                                End If
                                shape.Tag = newPageBreak

                            ElseIf TypeOf shape.Tag Is Comment Then
                                ' Comment-tagged image shapes are always dropped.
                                deleteShapeList.Add(shape) ' - #2353
                            ElseIf TypeOf shape.Tag Is PmvKit Then

                                'DxKitの設置
                                Dim imageShapePin As SdoPoint = Me.GetCorrectedPoint(imageShape.Pin, Nothing)
                                ' The same option-box search as the toolbox drop, at the corrected
                                ' pin.
                                Dim zendChen As SdoShape = Me.ActiveSystem.SearchSdoShapeEx(_sdoActivePage, imageShapePin, GlobalModule.ReservedLayerKeys.OptionBox, SdoShapeTypes.イメージ, Nothing, 1)
                                If zendChen IsNot Nothing AndAlso TypeOf (zendChen.Tag) Is IndoorUnit Then
                                    Dim ownerUnit As IndoorUnit = CType(zendChen.Tag, IndoorUnit)

                                    'indoorUnitでのPMVの接続の確認
                                    If ownerUnit.PMVConnect Then
                                        MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().GetString(MessageManager.Message.Indoorunit_Have_Pmvkit), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        ' Unlike the toolbox drop, these refusals set Cancel
                                        ' without leaving the method, so the remaining shapes are
                                        ' still converted.
                                        e.Cancel = True
                                    ElseIf ownerUnit.Master(False).ConnectablePMV(_activeSystem.SystemDivision) = False Then
                                        'PMV　Kitsの組み合わせを確認する
                                        MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().GetString(MessageManager.Message.Indoor_Pmv_Incombinations), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        e.Cancel = True
                                    ElseIf ownerUnit.InItems IsNot Nothing AndAlso ownerUnit.InItems.Count > 0 Then
                                        ownerUnit.PMVConnect = True
                                        ' The kit object is created only when the indoor unit
                                        ' accepts it.
                                        Dim copiedPMVKit As PmvKit = CType(imageShape.Tag, PmvKit)
                                        Dim newPMVKit As PmvKit = Nothing
                                        'undo/redo対応
                                        If e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                            newPMVKit = Me.ActiveSystem.PMVKits.Add(copiedPMVKit.Key)
                                        Else
                                            newPMVKit = Me.ActiveSystem.PMVKits.Add()
                                        End If
                                        newPMVKit.Shape = imageShape
                                        newPMVKit.Import(copiedPMVKit)
                                        If (e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo) AndAlso copiedPMVKit.Shape IsNot Nothing Then
                                            CType(newPMVKit.Shape, SdoShape).LayerKey = CType(copiedPMVKit.Shape, SdoShape).LayerKey
                                            CType(newPMVKit.Shape, SdoShape).Refresh()
                                        End If
                                        shape.Tag = newPMVKit
                                    Else
                                        MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0077M0010"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        e.Cancel = True
                                    End If
                                ElseIf e.ShapeList.Count > 1 Then
                                    ' In a multi-shape paste, a kit with no indoor unit under it
                                    ' is dropped quietly. A kit pasted alone is refused with a
                                    ' message.
                                    deleteShapeList.Add(imageShape)
                                Else
                                    MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0055M0003"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    e.Cancel = True
                                End If

                            ElseIf TypeOf shape.Tag Is ShutoffValve Then

                                Dim shutoffValue As ShutoffValve = CType(imageShape.Tag, ShutoffValve)
                                Dim newShutoffValve As ShutoffValve = Nothing
                                Dim addFlg As Boolean = False

                                ' The pin is used uncorrected for the search. The correction with
                                ' the new valve comes last.
                                Dim pin As SdoPoint = imageShape.Pin

                                If e.ActionType = ShapeEventActionTypes.UndoRedo _
                                        OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                    addFlg = True
                                Else
                                    Dim oldShape As SdoShape = Me.ActiveSystem.SearchSdoShapeEx(CType(_sdoActivePage, SdoPage), pin, GlobalModule.ReservedLayerKeys.FieldUnit, 0, Nothing, 1)

                                    If oldShape IsNot Nothing Then
                                        addFlg = True
                                    End If
                                End If

                                If addFlg Then
                                    imageShape.Pin = pin

                                    If shutoffValue.Master IsNot Nothing Then
                                        ' The master is refreshed from FixedDatas by key before
                                        ' Import.
                                        shutoffValue.Master = FixedDatas.ShutoffValves(shutoffValue.Master.Key)
                                    End If

                                    'undo/redo対応 2725
                                    If e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                        newShutoffValve = Me.ActiveSystem.ShutoffValves.Add(shutoffValue.Key)
                                    Else
                                        newShutoffValve = Me.ActiveSystem.ShutoffValves.Add()
                                    End If
                                    newShutoffValve.Shape = imageShape
                                    newShutoffValve.Import(shutoffValue, False)
                                    'undo/redo対応 2725
                                    If (e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo) AndAlso shutoffValue.Shape IsNot Nothing Then
                                        CType(newShutoffValve.Shape, SdoShape).LayerKey = CType(shutoffValue.Shape, SdoShape).LayerKey
                                        CType(newShutoffValve.Shape, SdoShape).Refresh()
                                    End If


                                    'Undo/Redo対応
                                    If (e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo) _
                                        AndAlso shutoffValue.Shape IsNot Nothing AndAlso shutoffValue.Room IsNot Nothing Then

                                        ' The Room is copied on undo/redo, as for flow selectors.
                                        newShutoffValve.Room = shutoffValue.Room
                                        CType(newShutoffValve.Shape, SdoShape).Refresh()

                                    End If

                                    shape.Tag = newShutoffValve
                                    imageShape.Pin = Me.GetCorrectedPoint(imageShape.Pin, newShutoffValve)
                                    imageShape.Refresh()

                                Else
                                    ' A pasted shutoff valve with no field-unit shape under its
                                    ' pin refuses the whole add.
                                    e.Cancel = True
                                    Exit Sub
                                End If
                            ElseIf TypeOf shape.Tag Is Riser Then
                                Dim copiedRiser As Riser = CType(imageShape.Tag, Riser)

                                Dim newRiser As Riser = Nothing
                                Dim sameOldRiser As Riser = Nothing

                                ' An existing riser on the same floor that shares a non-zero upper
                                ' or lower partner key is treated as the same riser; a key of 0
                                ' means no partner.
                                For Each oldRiser As Riser In _activeSystem.Risers
                                    If copiedRiser.FloorKey = oldRiser.FloorKey Then
                                        If (copiedRiser.UpperFloorRiserKey <> 0 AndAlso copiedRiser.UpperFloorRiserKey = oldRiser.UpperFloorRiserKey) OrElse (copiedRiser.LowerFloorRiserKey <> 0 AndAlso copiedRiser.LowerFloorRiserKey = oldRiser.LowerFloorRiserKey) Then
                                            sameOldRiser = oldRiser
                                            Exit For
                                        End If
                                    End If
                                Next

                                'undo/redo対応 2725
                                If e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                    newRiser = Me.ActiveSystem.Risers.Add(copiedRiser.Key)
                                Else
                                    newRiser = Me.ActiveSystem.Risers.Add()
                                End If
                                newRiser.Shape = imageShape
                                newRiser.Import(copiedRiser)
                                'undo/redo対応 2725
                                If (e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo) AndAlso copiedRiser.Shape IsNot Nothing Then
                                    CType(newRiser.Shape, SdoShape).LayerKey = CType(copiedRiser.Shape, SdoShape).LayerKey
                                    CType(newRiser.Shape, SdoShape).Refresh()
                                End If
                                shape.Tag = newRiser

                                ' A split riser takes its partner's pin, upper partner first. An
                                ' unsplit copy that matches an existing riser marks both as split.
                                If newRiser.SplitFlag Then
                                    ' The upper partner is looked up by key in the system's
                                    ' Risers, and its shape must exist for the pin to be read.
                                    If newRiser.UpperFloorRiserKey > 0 Then
                                        Dim relativeRiser As Riser = _activeSystem.Risers(newRiser.UpperFloorRiserKey)
                                        CType(newRiser.Shape, SdoShape).Pin = relativeRiser.Shape.Pin
                                    ElseIf newRiser.LowerFloorRiserKey > 0 Then
                                        Dim relativeRiser As Riser = _activeSystem.Risers(newRiser.LowerFloorRiserKey)
                                        CType(newRiser.Shape, SdoShape).Pin = relativeRiser.Shape.Pin
                                    End If

                                Else
                                    If sameOldRiser IsNot Nothing Then
                                        newRiser.SplitFlag = True
                                        sameOldRiser.SplitFlag = True
                                    End If
                                End If
                            ElseIf TypeOf shape.Tag Is LeakDetectorIF Then

                                imageShape.Pin = GetCorrectedPoint(imageShape.Pin, Nothing)

                                Dim copiedDetector As LeakDetectorIF = CType(imageShape.Tag, LeakDetectorIF)
                                ' #2745
                                copiedDetector.Master = FixedDatas.LeakDetectorIFs(copiedDetector.Master.Key)

                                ' The image is refreshed only when the lookup found a master.
                                If copiedDetector.Master IsNot Nothing Then
                                    imageShape.Image = _root.ImageManager.GetImage(copiedDetector.Master.ImageName)    '#2911 REV1065
                                End If

                                Dim newLeakDetectorIF As LeakDetectorIF = Nothing

                                'undo/redo対応
                                ' #2693
                                If e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                    newLeakDetectorIF = Me.ActiveSystem.LeakDetectorIFs.Add(copiedDetector.Key)
                                Else
                                    '#3345 コピーペースト時 既に存在する場合は新たにKEYを起こす
                                    If Me.ActiveSystem.LeakDetectorIFs.Contains(copiedDetector.Key) Then
                                        ' A key already in use gets a new one, as for indoor units
                                        ' and ventilators.
                                        newLeakDetectorIF = Me.ActiveSystem.LeakDetectorIFs.Add()
                                    Else
                                        newLeakDetectorIF = Me.ActiveSystem.LeakDetectorIFs.Add(copiedDetector.Key)
                                    End If
                                End If

                                newLeakDetectorIF.Shape = imageShape
                                newLeakDetectorIF.Import(copiedDetector, False)
                                'undo/redo対応 2725
                                If (e.ActionType = ShapeEventActionTypes.UndoRedo OrElse e.ActionType = ShapeEventActionTypes.UndoRedo) AndAlso copiedDetector.Shape IsNot Nothing Then
                                    CType(newLeakDetectorIF.Shape, SdoShape).LayerKey = CType(copiedDetector.Shape, SdoShape).LayerKey
                                    CType(newLeakDetectorIF.Shape, SdoShape).Refresh()
                                End If

                                ' Undo keeps the imported Order.
                                If e.ActionType <> ShapeEventActionTypes.UndoRedo Then
                                    newLeakDetectorIF.Order = Me.ActiveSystem.LeakDetectorIFs.Count
                                End If

                                shape.Tag = newLeakDetectorIF

                            End If

                        End If

                        ' #3302
                        If e.ActionType <> ShapeEventActionTypes.UndoRedo Then

                            ' Only keys below 1000 are converted, and larger keys are kept. This
                            ' applies to every image shape that reaches here, toolbox drops and
                            ' pastes alike, except on undo/redo.
                            If .LayerKey < 1000 Then
                                .LayerKey = _activeSystem.ConvertToActiveFloorLayerKey(.LayerKey)
                            End If

                        End If

                        ' Every image shape is refreshed, even when its case set nothing.
                        shape.Refresh()

                End Select

            End With

        Next

        '連続貼付を行っていた場合の為、進捗を0にする
        If (strechAddYBlock > 0) Then
            ' strechAddYBlock is not local to this method. When it is positive, each undo buffer
            ' on the page is passed to moveUndoBuffer with it, and then it is reset to 0.
            For Each undoBuff As SdoUndoBuffer In _activeSystem.SdoPage.UndoBuffers
                moveUndoBuffer(undoBuff, strechAddYBlock)
            Next
            strechAddYBlock = 0
        End If

        ' A group is dropped only when every child is queued for deletion. A group with no
        ' children is always dropped, because flg stays True.
        For Each shape As SdoShape In e.ShapeList

            If shape.ShapeType = SdoShapeTypes.グループ Then
                Dim flg = True
                For Each childShape As SdoShape In CType(shape, SdoGroupShape).GetAllChildShapeList
                    If Not deleteShapeList.Contains(childShape) Then
                        flg = False
                        Exit For
                    End If
                Next
                If flg Then
                    If Not deleteShapeList.Contains(shape) Then
                        deleteShapeList.Add(shape)
                    End If
                End If
            End If
        Next

        ' Each queued shape is removed both from the event list and from the page.
        For i As Integer = deleteShapeList.Count - 1 To 0 Step -1

            ' The queue is walked from its last entry. Each removal takes the shape object, not an
            ' index.
            e.ShapeList.Remove(deleteShapeList(i))
            _sdoActivePage.Shapes.Remove(deleteShapeList(i), True)

        Next

        ' Split wire parts are appended after the deletions, so they are never removed by them.
        For i As Integer = 0 To addShapeList.Count - 1

            e.ShapeList.Add(addShapeList(i))

        Next

        ' An event left with nothing to add is cancelled.
        If e.ShapeList.Count = 0 Then
            e.Cancel = True
        End If

        '#3320
        For Each indoorUnitListDicOfY As KeyValuePair(Of Double, SortedList(Of Double, IndoorUnit())) In indoorUnitListDic.Reverse
            ' Rows are taken from the highest Y down, because Reverse flips the ascending Y order
            ' of the SortedList. Within a row, X is ascending.
            For Each indoorUnitList As IndoorUnit() In indoorUnitListDicOfY.Value.Values
                ' Each entry holds the new unit first and the copied unit second.
                If indoorUnitList.Length = 2 Then
                    Dim copyedIndoorUnit As IndoorUnit = indoorUnitList(1)
                    Dim newIndoorUnit As IndoorUnit = indoorUnitList(0)
                    ' True as the third argument marks an Import into a unit that received a new
                    ' key. The unit keeps the Order the loop gave it (last), not the copied unit's.
                    Dim newOrder As Integer = newIndoorUnit.Order
                    newIndoorUnit.Import(copyedIndoorUnit, False, True)
                    newIndoorUnit.Order = newOrder


                    ' Repeated after Import, because the elevation step in the loop ran on this
                    ' unit before it was imported. Only units with automatic elevation move: to
                    ' the active floor, or to their own floor on Undo.
                    If Me.ActiveSystem.Floors.Any AndAlso _activeSystem.FloorStructure = GlobalModule.FloorStructureKey.Elevation_along_Floor AndAlso _activeSystem.ActiveFloor IsNot Nothing Then
                        If newIndoorUnit.IsAutomaticElevation Then
                            If Not e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                newIndoorUnit.Elevation = Me.ActiveSystem.Floors(Me.ActiveSystem.ActiveFloorKey).Elevation
                            Else
                                newIndoorUnit.Elevation = Me.ActiveSystem.Floors(newIndoorUnit.FloorKey).Elevation
                            End If
                        End If
                    End If

                    'For RMC in RiskReduction ' PCB start
                    CheckPasteGroupRMC(copyedIndoorUnit, newIndoorUnit)
                    'For RMC in RiskReduction ' PCB end
                End If
            Next
        Next

    End Sub
End Class
