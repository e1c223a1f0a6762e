' Checks and carries out a delete request on the active drawing page. The handler receives the
' shapes about to be removed and may cancel the request, trim the shape list or add to it, and it
' removes the matching model objects from the active system. Control passes through a fixed series
' of gates: the large-PAC allow list, the Central Controls hand-off, the LC/RAC/IMS whole-system
' prompt, the CCM and Airflow input-mode filters, and the outdoor-unit prompt. A final backward
' pass over the list then does the per-type model cleanup. Every stage reads and writes the same
' e.ShapeList, so a shape dropped by an earlier stage never reaches the cleanup of a later one.
' Shapes inserted during the final pass get their model cleanup at the point of insertion rather
' than a pass of their own.
Option Strict Off
Option Explicit On

Imports MELRERO.Common
Imports Belnedex
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

#Region "Instancs variables"
#End Region

#Region "functions definition"

    ''' <summary>
    ''' Runs for each ShapeDeleting event of the active page. It refuses a request by setting
    ''' e.Cancel and leaving at once. Otherwise the shapes still in e.ShapeList at the end are the
    ''' set to delete, and the model-side removals done here go with them. Most collection removals
    ''' first check Contains by Key or by object, so a model object that an earlier step already
    ''' removed is skipped instead of removed twice.
    ''' </summary>
    Private Sub _sdoActivePage_ShapeDeleting(ByVal sender As Object, ByVal e As SdoCancelShapesEventArgs) Handles _sdoActivePage.ShapeDeleting

        'To be removed
        If _activeSystem.isLargePAC Then
            ' In a large-PAC system only allow-listed kinds may be deleted. Every shape must add
            ' to one of these three tallies, or the whole request is refused after the loop.
            Dim pipingObjCnt As Integer = 0
            Dim flowSwCnt As Integer = 0
            Dim ctrlWireCnt As Integer = 0

            ' Count Piping allow list objects
            For Each shape As SdoShape In e.ShapeList
                ' A shape whose object type matches no Case below stays uncounted, and that alone
                ' is enough to cancel the request at the check after the loop.
                Dim tagType = GlobalModule.GetObjectType(shape.Tag)

                Select Case tagType
                    ' Each matched shape adds exactly one to a single tally, so the tallies can
                    ' never sum to more than the list size.
                    Case ObjectTypeKeys.電磁弁
                        flowSwCnt += 1
                    Case ObjectTypeKeys.電源開閉器
                        pipingObjCnt += 1
                    Case ObjectTypeKeys.操作配線
                        ' Wires of this object type count only when drawn in the configured
                        ' control-wire colour. The ARGB integers are compared, so the check
                        ' matches exact channel values and ignores whether either Color is a named
                        ' colour.
                        Dim lineColor As Integer = shape.LineColor.ToArgb
                        If lineColor.Equals(GlobalModule.SpgDrawingConfig.ControlWire.ToArgb) Then
                            ctrlWireCnt += 1
                        End If

                    Case ObjectTypeKeys.テキスト
                        ' Text-type shapes count only for two tag classes: U1U2 text, judged by
                        ' its text colour, and decoration lines, judged by their line colour. Any
                        ' other text shape leaves all three tallies unchanged and so blocks the
                        ' delete.
                        If TypeOf shape.Tag Is TubingSystem.U1U2TextData Then
                            Dim textColor As Integer = DirectCast(shape, SdoTextShape).TextColor.ToArgb

                            If textColor.Equals(GlobalModule.SpgDrawingConfig.ControlWire.ToArgb) Then
                                ctrlWireCnt += 1
                            End If
                        ElseIf TypeOf shape.Tag Is TubingSystem.DecorationLineData Then
                            Dim lineColor As Integer = shape.LineColor.ToArgb
                            If lineColor.Equals(GlobalModule.SpgDrawingConfig.ControlWire.ToArgb) Then
                                ctrlWireCnt += 1
                            End If
                        End If
                End Select
            Next

            ' Check CB & FS for Piping or Control wire
            If (pipingObjCnt + flowSwCnt + ctrlWireCnt) <> e.ShapeList.Count Then
                e.Cancel = True
                Return
            End If
        End If

        ' The Central Controls page has its own deletion rules. The whole request is handed to the
        ' CentralControl instance for this system, and none of the steps below run for that page.
        If _sdoActivePage.Equals(_activeSystem.Document.TubingSystems.ItemOfText("Central Controls").SdoPage) Then
            CentralControl.GetInstance(_activeSystem).ShapeDeleting(sender, e)
        Else
            ' Set only when the user accepts the whole-system wipe below. The CCM and Airflow
            ' gates later accept it as grounds to let the request through even when no wire or
            ' power object was selected.
            Dim isDeleteTubeEquipment As Boolean = False
            ' Only LC, RAC and IMS systems reach the Else branch. Every other system skips the
            ' whole-system prompt and goes straight to the input-mode gates.
            If Not _activeSystem.IsLC AndAlso Not _activeSystem.IsRAC AndAlso Not _activeSystem.IsIMS Then
                'if system is not LC, RAC, IMS can be delete
            Else
                Dim isExistUnit As Boolean = False
                ' The trigger scan runs only in Piping input mode. In any other mode isExistUnit
                ' stays False and the prompt never appears.
                If _activeSystem.InputMode = GlobalModule.InputModeTypes.Piping Then
                    For Each shape As Belnedex.DrawingObjects.SdoShape In e.ShapeList
                        Dim tagType = GlobalModule.GetObjectType(shape.Tag)
                        ' The first piping-related shape found ends the scan. Control modules and
                        ' zone controllers trigger it only for IMS. The outdoor, indoor and
                        ' shutoff-valve cases are empty, so a selection made only of units never
                        ' starts the wipe.
                        Select Case tagType
                            Case ObjectTypeKeys.配管, _
                            ObjectTypeKeys.U1U2TextShape, _
                            ObjectTypeKeys.DecorationLine, _
                            ObjectTypeKeys.LeakDetectorIF
                                isExistUnit = True
                                Exit For
                            Case ObjectTypeKeys.ControlModule, ObjectTypeKeys.ZoneController
                                If _activeSystem.IsIMS Then
                                    isExistUnit = True
                                    Exit For
                                End If
                            Case ObjectTypeKeys.室外機
                            Case ObjectTypeKeys.室内機
                            Case ObjectTypeKeys.シャットオフバルブ
                        End Select
                    Next
                End If
                If isExistUnit Then
                    If _activeSystem.IsLC OrElse _activeSystem.IsRAC OrElse _activeSystem.IsIMS Then
                        ' When the product has no entry in Region_ModelEnums, systemModel stays
                        ' empty and the prompt shows a blank model name.
                        Dim systemModel As String = String.Empty
                        If FixedDatas.Region_ModelEnums.ContainsKey(_activeSystem.Product) Then
                            systemModel = FixedDatas.Region_ModelEnums(_activeSystem.Product).SystemModelShort
                        End If
                        If MessageBox.Show(String.Format("For {0} type, all equipment and piping will be deleted. Do you want to delete it?", systemModel), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                            ' On Yes, every piping-related shape on the system's page joins the
                            ' request, not just the selected ones. Contains keeps an already
                            ' selected shape from being listed twice. Shapes of type
                            ' ObjectTypeKeys.電磁弁 are swept here as well, although they do not
                            ' trigger the prompt.
                            For Each shape As SdoShape In _activeSystem.SdoPage.Shapes
                                Dim tagType = GlobalModule.GetObjectType(shape.Tag)
                                Select Case tagType
                                    Case ObjectTypeKeys.配管, _
                                    ObjectTypeKeys.U1U2TextShape, _
                                    ObjectTypeKeys.DecorationLine, _
                                    ObjectTypeKeys.LeakDetectorIF, _
                                    ObjectTypeKeys.電磁弁
                                        If Not e.ShapeList.Contains(shape) Then
                                            e.ShapeList.Add(shape)
                                        End If
                                        Continue For
                                    ' Control modules and zone controllers go with the piping only
                                    ' in IMS systems. In LC and RAC systems they stay on the page.
                                    Case ObjectTypeKeys.ControlModule, ObjectTypeKeys.ZoneController
                                        If _activeSystem.IsIMS AndAlso Not e.ShapeList.Contains(shape) Then
                                            e.ShapeList.Add(shape)
                                        End If
                                        Continue For
                                End Select
                            Next
                            ' After the sweep, control wiring is cleared on the model side. Every
                            ' shape of the four line-like shape types is then removed straight
                            ' from the page, outside e.ShapeList, and the information layer is
                            ' redrawn to match.
                            _activeSystem.ClearControlWiringObjects(0, True)
                            _activeSystem.SdoPage.Shapes.RemoveAll(SdoShapeTypes.[円弧])
                            _activeSystem.SdoPage.Shapes.RemoveAll(SdoShapeTypes.スプライン)
                            _activeSystem.SdoPage.Shapes.RemoveAll(SdoShapeTypes.線分)
                            _activeSystem.SdoPage.Shapes.RemoveAll(SdoShapeTypes.ポリライン)
                            _activeSystem.Drawing.RefreshInformationLayer(False, False)
                            isDeleteTubeEquipment = True
                        Else
                            ' Declining refuses the whole request, including the shapes the user
                            ' originally selected, and no later stage runs.
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If
                End If
            End If

            'not allow delete control wire available
            If _activeSystem.IsEditable AndAlso _activeSystem.InputMode = GlobalModule.InputModeTypes.CCM Then
                ' In editable CCM mode, the model side of selected wiring objects is updated
                ' before the list is filtered. If the selection holds none of them and no wipe
                ' happened, the request is cancelled, so a CCM selection made only of tubes or
                ' units is refused.
                Dim isDeleteCallWire As Boolean = False
                For Each shape As SdoShape In e.ShapeList
                    'Check input control wire: LINE
                    If (shape.ShapeType = SdoShapeTypes.線分 OrElse shape.ShapeType = SdoShapeTypes.ポリライン) Then
                        ' A line or polyline tagged with decoration-line data is dropped from
                        ' DecorationLineDataList. One tagged with a ControlWire is handled in the
                        ' Else branch. Line tags of any other type leave the flag unchanged.
                        Dim shapeTag As TubingSystem.DecorationLineData = TryCast(shape.Tag, TubingSystem.DecorationLineData)
                        If shapeTag IsNot Nothing Then
                            If _activeSystem.DecorationLineDataList.Contains(shapeTag) Then
                                _activeSystem.DecorationLineDataList.Remove(shapeTag)
                            End If
                            ' The flag is raised even when the data was already gone from the
                            ' list, because the tag alone shows the shape is wiring.
                            isDeleteCallWire = True
                        Else
                            Dim ctrlWire As ControlWire = TryCast(shape.Tag, ControlWire)
                            If ctrlWire IsNot Nothing Then
                                ' Deleting one segment removes the control wire with its
                                ' Key.
                                Dim delCtrlWireList As New List(Of ControlWire)

                                'Delete all line relation
                                delCtrlWireList.AddRange(From ctrlWireRow As ControlWire In _activeSystem.ControlWires Where ctrlWireRow.Key = ctrlWire.Key)

                                'Main delete
                                For Each ctrlWireRow As ControlWire In delCtrlWireList
                                    ' The matching wires are first copied into delCtrlWireList, so
                                    ' ControlWires is not changed while the query is still reading
                                    ' it. Example: a wire drawn as three segments sharing one Key
                                    ' loses all three entries even if only one segment was
                                    ' selected.
                                    _activeSystem.ControlWires.Remove(ctrlWireRow)
                                Next

                                ' The tagged wire itself is removed last, in case it was not among
                                ' the Key matches. Contains keeps this step from acting on a wire
                                ' that already went.
                                If _activeSystem.ControlWires.Contains(ctrlWire) Then
                                    _activeSystem.ControlWires.Remove(ctrlWire)
                                End If
                                isDeleteCallWire = True
                            End If
                        End If

                        'Check input control wire: Text
                    ElseIf (shape.ShapeType = SdoShapeTypes.テキスト) Then
                        ' Text shapes count only when tagged with U1U2 text data, which then
                        ' leaves U1U2TextDataList. Other texts neither raise the flag nor block
                        ' it.
                        Dim shapeTag As TubingSystem.U1U2TextData = TryCast(shape.Tag, TubingSystem.U1U2TextData)
                        If shapeTag IsNot Nothing Then
                            If _activeSystem.U1U2TextDataList.Contains(shapeTag) Then
                                _activeSystem.U1U2TextDataList.Remove(shapeTag)
                            End If
                            isDeleteCallWire = True
                        End If
                    End If
                Next

                ' A single wiring object in the selection, or an accepted wipe, is enough to let
                ' the whole request through. Without either, nothing is deleted.
                If isDeleteCallWire OrElse isDeleteTubeEquipment Then
                    _root.MainWindow.SetActiveSystemAutomaticWiringButton(True)
                Else
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            ' Airflow mode mirrors the CCM gate for power decoration lines, power wires, power
            ' supply texts and circuit breakers. Objects whose DrawColorType passes
            ' CheckNotMoveColorType, and pull-box groups, are set aside in pullBoxDataRemove. They
            ' neither raise the flag nor lose their model entries.
            If _activeSystem.IsEditable AndAlso _activeSystem.InputMode = GlobalModule.InputModeTypes.Airflow Then
                Dim isDeletePowerObj As Boolean = False
                Dim pullBoxDataRemove As New List(Of SdoShape)
                For Each shape As SdoShape In e.ShapeList
                    ' Untagged shapes are skipped, so they neither raise the flag nor get set
                    ' aside. They stay in the request for the later stages.
                    If shape.Tag Is Nothing Then Continue For
                    Select Case shape.ShapeType
                        Case SdoShapeTypes.線分, SdoShapeTypes.ポリライン
                            ' Select Case on the runtime Type matches the exact classes only. A
                            ' tag of any other type, a subclass included, falls through with no
                            ' effect.
                            Select Case shape.Tag.[GetType]()
                                Case GetType(TubingSystem.PowerDecorationLineData)
                                    Dim shapeTag As TubingSystem.PowerDecorationLineData = TryCast(shape.Tag, TubingSystem.PowerDecorationLineData)
                                    If shapeTag Is Nothing Then Continue For
                                    ' A fixed-colour decoration line is set aside before its list
                                    ' entry is touched, so its data stays in
                                    ' PowerDecorationLineDataList.
                                    If TubingSystem.PowerBaseData.CheckNotMoveColorType(shapeTag.DrawColorType) Then
                                        pullBoxDataRemove.Add(shape)
                                        Continue For
                                    End If
                                    If _activeSystem.PowerDecorationLineDataList.Contains(shapeTag) Then
                                        _activeSystem.PowerDecorationLineDataList.Remove(shapeTag)
                                    End If
                                    isDeletePowerObj = True
                                Case GetType(PowerWire)
                                    ' Power wires follow the control-wire pattern. Every PowerWire
                                    ' sharing the tagged wire's Key is removed through a copied
                                    ' list, and then the tagged wire itself if it is still
                                    ' present.
                                    Dim ctrlWire As PowerWire = TryCast(shape.Tag, PowerWire)
                                    If ctrlWire Is Nothing Then Continue For
                                    If TubingSystem.PowerBaseData.CheckNotMoveColorType(ctrlWire.DrawColorType) Then
                                        pullBoxDataRemove.Add(shape)
                                        Continue For
                                    End If
                                    Dim delCtrlWireList As New List(Of PowerWire)
                                    'Delete all line relation
                                    delCtrlWireList.AddRange(From ctrlWireRow As PowerWire In _activeSystem.PowerWires Where ctrlWireRow.Key = ctrlWire.Key)
                                    'Main delete
                                    For Each ctrlWireRow As PowerWire In delCtrlWireList
                                        _activeSystem.PowerWires.Remove(ctrlWireRow)
                                    Next
                                    If _activeSystem.PowerWires.Contains(ctrlWire) Then
                                        _activeSystem.PowerWires.Remove(ctrlWire)
                                    End If
                                    isDeletePowerObj = True
                            End Select

                        ' Power supply texts are handled like decoration lines: set aside when
                        ' fixed-colour, otherwise removed from PowerSupplyTextDataList.
                        Case SdoShapeTypes.テキスト
                            'U40
                            Dim tagData = TryCast(shape.Tag, TubingSystem.PowerSupplyTextData)
                            If tagData Is Nothing Then Continue For
                            If TubingSystem.PowerBaseData.CheckNotMoveColorType(tagData.DrawColorType) Then
                                pullBoxDataRemove.Add(shape)
                                Continue For
                            End If
                            If _activeSystem.PowerSupplyTextDataList.Contains(tagData) Then
                                _activeSystem.PowerSupplyTextDataList.Remove(tagData)
                            End If
                            isDeletePowerObj = True

                        Case SdoShapeTypes.長方形
                            ' Rectangles count only when tagged with circuit breaker data. Other
                            ' rectangles are skipped.
                            Dim tagData = TryCast(shape.Tag, TubingSystem.CircuitBreakerData)
                            If tagData Is Nothing Then Continue For
                            If TubingSystem.PowerBaseData.CheckNotMoveColorType(tagData.DrawColorType) Then
                                pullBoxDataRemove.Add(shape)
                                Continue For
                            End If
                            If _activeSystem.CircuitBreakerDataList.Contains(tagData) Then
                                _activeSystem.CircuitBreakerDataList.Remove(tagData)
                            End If
                            isDeletePowerObj = True
                        Case SdoShapeTypes.グループ
                            ' Pull-box groups are always set aside, whatever their colour type,
                            ' and never raise the flag.
                            If TypeOf shape.Tag Is TubingSystem.PullBoxData Then
                                pullBoxDataRemove.Add(shape)
                                Continue For
                            End If
                    End Select
                Next

                ' The gate runs before the set-aside shapes are removed, so a selection made only
                ' of pull boxes or fixed-colour objects raises no flag and is cancelled. Example:
                ' two pull boxes plus one movable power wire pass the gate, and the two pull boxes
                ' are then dropped from the list.
                If isDeletePowerObj OrElse isDeleteTubeEquipment Then
                    _root.MainWindow.SetActiveSystemAutomaticPowerWiringButton(True)
                Else
                    e.Cancel = True
                    Exit Sub
                End If

                ' Only now are the set-aside shapes taken out of the request, so they stay on the
                ' page while the rest of the request goes on.
                For Each shape As SdoShape In pullBoxDataRemove
                    e.ShapeList.Remove(shape)
                Next
            End If

            ' The outdoor-unit widening further down in this block runs only for new deletes,
            ' never for undo or redo.
            If e.ActionType <> ShapeEventActionTypes.UndoRedo Then
                Dim isHaveUnit As Boolean = False
                Dim isAllSelected As Boolean = False

                For idxShape As Integer = e.ShapeList.Count - 1 To 0 Step -1
                    Dim shapeDeleting As SdoShape = e.ShapeList.Item(idxShape)

                    Select Case shapeDeleting.ShapeType

                        Case SdoShapeTypes.線分

                        Case SdoShapeTypes.ポリライン
                            If TypeOf shapeDeleting.Tag Is Tube Then
                                isHaveUnit = True
                            End If

                        Case SdoShapeTypes.テキスト

                        Case SdoShapeTypes.グループ
                            If shapeDeleting.Tag IsNot Nothing Then
                                If TypeOf shapeDeleting.Tag Is IndoorUnit Then
                                    Dim indoor As IndoorUnit = CType(shapeDeleting.Tag, IndoorUnit)
                                    If indoor.Master IsNot Nothing AndAlso indoor.Master.IsTotalHeadExchangeUnit = False Then
                                        isHaveUnit = True
                                    End If
                                ElseIf TypeOf shapeDeleting.Tag Is OutdoorUnit Then
                                    isHaveUnit = True
                                ElseIf TypeOf shapeDeleting.Tag Is Branch Then
                                    isHaveUnit = True
                                ElseIf TypeOf shapeDeleting.Tag Is TripleBranch Then
                                    isHaveUnit = True
                                End If
                            End If
                            Exit For
                    End Select
                Next
                If isHaveUnit Then
                    isAllSelected = AllUnitSelected(e.ShapeList)
                    If isAllSelected Then
                        For Each branchRow As Branch In _activeSystem.Branches
                            If branchRow.Shape Is Nothing Then Continue For
                            If Not e.ShapeList.Contains(CType(branchRow.Shape, SdoShape)) Then
                                isAllSelected = False
                                Exit For
                            End If
                        Next
                        If isAllSelected Then
                            For Each tripleBranchRow As TripleBranch In _activeSystem.TripleBranches
                                If tripleBranchRow.Shape Is Nothing Then Continue For
                                If Not e.ShapeList.Contains(CType(tripleBranchRow.Shape, SdoShape)) Then
                                    isAllSelected = False
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If

                ' With an outdoor unit set on the system, deleting any one outdoor unit is widened
                ' to all of them, once the user confirms.
                If _activeSystem.SetOutdoorUnit IsNot Nothing Then
                    Dim isAnyOutdoorUnit As Boolean = False
                    For Each shapeDeleting As SdoShape In e.ShapeList
                        If TypeOf shapeDeleting.Tag Is OutdoorUnit Then
                            isAnyOutdoorUnit = True
                            Exit For
                        End If
                    Next

                    If isAnyOutdoorUnit Then
                        Dim unDeletingOutdoorUnitShapes As New Belnedex.DrawingObjects.SdoShapeList
                        'Check if all tubes and related tubes are NOT selected, it can delete all
                        For Each outdoorUnitRow As OutdoorUnit In _activeSystem.OutdoorUnits
                            ' Outdoor units without a shape are skipped. Every shaped unit that is
                            ' not already in the request is collected.
                            If outdoorUnitRow.Shape Is Nothing Then Continue For
                            If Not e.ShapeList.Contains(CType(outdoorUnitRow.Shape, SdoShape)) Then
                                unDeletingOutdoorUnitShapes.Add(CType(outdoorUnitRow.Shape, SdoShape))
                            End If
                        Next

                        ' Example: with three outdoor units and one selected, two unselected
                        ' shapes are collected. No cancels everything, and Yes appends both so
                        ' that all three go. When every unit is already selected, no prompt is
                        ' shown.
                        If unDeletingOutdoorUnitShapes.Count > 0 Then

                            If MessageBox.Show(ResourceUtility.GetInstance().GetString("D0001M0119"), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                                e.Cancel = True
                                Exit Sub
                            Else
                                e.ShapeList.AddRange(unDeletingOutdoorUnitShapes)
                            End If
                        End If
                    End If
                End If
            End If

            'not allow delete tube in CCM screen
            If _activeSystem.InputMode = GlobalModule.InputModeTypes.CCM AndAlso _activeSystem.IsEditable Then
                ' After the wiring gate, CCM mode strips tube, leak-detector-interface and
                ' ObjectTypeKeys.電源開閉器 shapes from the request, except U1U2 texts of that type, so
                ' these stay on the page. Shapes are gathered first and removed afterwards,
                ' because removing from e.ShapeList inside its own For Each would break the
                ' enumeration.
                Dim tmpShapeRemove As New List(Of SdoShape)
                For Each shape As SdoShape In e.ShapeList
                    Dim tagType = GlobalModule.GetObjectType(shape.Tag)

                    Select Case tagType
                        Case ObjectTypeKeys.配管, ObjectTypeKeys.LeakDetectorIF
                            tmpShapeRemove.Add(shape)
                        Case ObjectTypeKeys.電源開閉器
                            If TypeOf shape.Tag Is TubingSystem.U1U2TextData Then
                            Else
                                tmpShapeRemove.Add(shape)
                            End If
                    End Select
                Next

                'Main remove line object
                For Each shape As SdoShape In tmpShapeRemove
                    e.ShapeList.Remove(shape)
                Next
            End If

            If _activeSystem.InputMode = GlobalModule.InputModeTypes.Airflow AndAlso _activeSystem.IsEditable Then
                ' Airflow mode strips the same kinds plus ObjectTypeKeys.操作配線. Among
                ' ObjectTypeKeys.電源開閉器 shapes it keeps only power supply texts, gathering first
                ' and removing after for the same reason.
                Dim tmpShapeRemove As New List(Of SdoShape)
                For Each shape As SdoShape In e.ShapeList
                    Dim tagType = GlobalModule.GetObjectType(shape.Tag)

                    Select Case tagType
                        Case ObjectTypeKeys.配管, ObjectTypeKeys.LeakDetectorIF, ObjectTypeKeys.操作配線
                            tmpShapeRemove.Add(shape)
                        Case ObjectTypeKeys.電源開閉器
                            If TypeOf shape.Tag Is TubingSystem.PowerSupplyTextData Then
                            Else
                                tmpShapeRemove.Add(shape)
                            End If
                    End Select
                Next

                'Main remove line object
                For Each shape As SdoShape In tmpShapeRemove
                    e.ShapeList.Remove(shape)
                Next
            End If

            If e.ActionType = ShapeEventActionTypes.UndoRedo Then
                ' For undo and redo, the input mode of the restored shapes is settled by
                ' SetInputModeForUndoRedoShape before the cleanup pass starts.
                SetInputModeForUndoRedoShape(e.ShapeList)
            End If

            ' Icon-layer copies of flow selectors and shutoff valves on the active floor, and
            ' IuAccIcon groups, are never deleted on their own. The flow selector and shutoff
            ' valve branches below remove every page shape of the same item on that floor's
            ' icon layer.
            Dim removeShapeList As New List(Of SdoShape)
            ' This is the icon-layer key of the active floor only. Copies on other floors' icon
            ' layers stay in the request here.
            Dim layerKey As Integer = _activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.Icon)
            For Each tmpShape As SdoShape In e.ShapeList
                ' IuAccIcon groups are matched on any layer. Flow selectors and shutoff valves are
                ' matched only when they are tagged and lie on this floor's icon layer.
                If tmpShape.ShapeType = SdoShapeTypes.グループ AndAlso TypeOf tmpShape.Tag Is GlobalModule.IuAccIcon Then
                    removeShapeList.Add(tmpShape)
                ElseIf tmpShape.LayerKey = layerKey AndAlso tmpShape.Tag IsNot Nothing Then
                    If TypeOf tmpShape.Tag Is FlowSelector OrElse TypeOf tmpShape.Tag Is ShutoffValve Then
                        removeShapeList.Add(tmpShape)
                    End If
                End If
            Next
            For Each removeShape As SdoShape In removeShapeList
                e.ShapeList.Remove(removeShape)
            Next

            ' Earlier filters may have emptied the list, in which case the request is cancelled
            ' instead of going on with nothing. Example: a Piping-mode selection holding only one
            ' IuAccIcon group ends here with zero shapes.
            If e.ShapeList.Count <= 0 Then
                e.Cancel = True
                Exit Sub
            End If

            ' The final pass walks backward by index. A shape inserted at IndexOf(deletingShape)
            ' lands at the current index and pushes the current shape up, so the walk continues
            ' below it and never visits it. Removing the current shape leaves lower indices
            ' unchanged, and shapes appended at the end stay above the walk.
            For idxShape As Integer = e.ShapeList.Count - 1 To 0 Step -1
                Dim deletingShape As SdoShape = e.ShapeList.Item(idxShape)

                Select Case deletingShape.ShapeType
                    ' Image shapes carry units and fittings. The runtime type of the Tag picks the
                    ' cleanup, and a tag that matches none of the types below leaves the model
                    ' untouched.
                    Case SdoShapeTypes.イメージ 'Unit & Equipments

                        'U25
                        If TypeOf deletingShape.Tag Is OutdoorUnit Then

                            'Delete the Shape Of Unit And Redirect Tube
                            _activeSystem.DeleteShapeGroupUnitList(CType(deletingShape, SdoShape))
                            ' Of the two unit kinds, only outdoor units refresh SetCanCopy after
                            ' their shape group is removed. Both kinds then go through
                            ' deleteUnitHaveShape.
                            SetCanCopy()
                            deleteUnitHaveShape(deletingShape)

                            'U20, U21
                        ElseIf TypeOf deletingShape.Tag Is IndoorUnit Then

                            'Delete the Shape Of Unit And Redirect Tube
                            _activeSystem.DeleteShapeGroupUnitList(CType(deletingShape, SdoShape))
                            deleteUnitHaveShape(deletingShape)

                        ElseIf TypeOf deletingShape.Tag Is HeaderJoint Then

                            'Delete all related end caps
                            Dim headerJointDeleting As HeaderJoint = CType(deletingShape.Tag, HeaderJoint)
                            ' EndCaps is walked backward by position because entries are removed
                            ' inside the loop. Each end cap owned by this joint has its shape
                            ' inserted into the request and its model entry removed.
                            For i As Integer = _activeSystem.EndCaps.Count - 1 To 0 Step -1
                                Dim endCapRow As EndCap = _activeSystem.EndCaps.ItemAt(i)
                                If endCapRow.OwnerHeaderJoint Is headerJointDeleting Then
                                    e.ShapeList.Insert(e.ShapeList.IndexOf(deletingShape), CType(endCapRow.Shape, SdoShape))

                                    If _activeSystem.EndCaps.Contains(endCapRow.Key) Then
                                        _activeSystem.EndCaps.Remove(endCapRow.Key)
                                    End If
                                End If
                            Next

                            'NameText
                            If headerJointDeleting.NameText IsNot Nothing Then
                                ' The name text is removed only while it is still registered in
                                ' Comments. Its page shape is removed from the page directly, not
                                ' added to the request.
                                If _activeSystem.Comments.Contains(headerJointDeleting.NameText.Key) Then
                                    'Remove name text in page
                                    If _sdoActivePage.Shapes.Contains(CType(headerJointDeleting.NameText.Shape, SdoShape)) Then
                                        _sdoActivePage.Shapes.Remove(CType(headerJointDeleting.NameText.Shape, SdoShape), True)
                                    End If

                                    'Remove name text in array
                                    _activeSystem.Comments.Remove(headerJointDeleting.NameText.Key)
                                End If
                            End If

                            'remove header joint
                            If _activeSystem.HeaderJoints.Contains(headerJointDeleting.Key) Then
                                ' The header joint leaves HeaderJoints only after its end caps and
                                ' name text are gone, so none of them is left pointing at a
                                ' removed joint.
                                _activeSystem.HeaderJoints.Remove(headerJointDeleting.Key)
                            End If
                        ElseIf TypeOf deletingShape.Tag Is FlowSelector Then
                            Dim flowSelectorItem As FlowSelector = CType(deletingShape.Tag, FlowSelector)

                            'NameText
                            If flowSelectorItem.NameText IsNot Nothing Then
                                If _activeSystem.Comments.Contains(flowSelectorItem.NameText.Key) Then
                                    'Remove name text in page
                                    If _sdoActivePage.Shapes.Contains(CType(flowSelectorItem.NameText.Shape, SdoShape)) Then
                                        _sdoActivePage.Shapes.Remove(CType(flowSelectorItem.NameText.Shape, SdoShape), True)
                                    End If

                                    'Remove name text in array
                                    _activeSystem.Comments.Remove(flowSelectorItem.NameText.Key)
                                End If
                            End If

                            'RoomNameText
                            If flowSelectorItem.RoomNameText IsNot Nothing Then
                                If _activeSystem.Comments.Contains(flowSelectorItem.RoomNameText.Key) Then
                                    'Remove name text in page
                                    If _sdoActivePage.Shapes.Contains(CType(flowSelectorItem.RoomNameText.Shape, SdoShape)) Then
                                        _sdoActivePage.Shapes.Remove(CType(flowSelectorItem.RoomNameText.Shape, SdoShape), True)
                                    End If

                                    'Remove name text in array
                                    _activeSystem.Comments.Remove(flowSelectorItem.RoomNameText.Key)
                                End If
                            End If

                            'Flow Selector
                            Dim layerKey2 As Integer = _activeSystem.ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.Icon, flowSelectorItem.FloorKey)
                            ' duplicatedShapes is a deferred query on the selector's own floor,
                            ' and Count and ElementAtOrDefault each re-run it. The loop bound is
                            ' read once, and removing from the highest index down keeps each later
                            ' index valid. With three matches, indices 2, 1 and 0 each still find
                            ' a shape as the result shrinks from three to one.
                            Dim duplicatedShapes = From shapeRow In _sdoActivePage.Shapes Where shapeRow.Tag Is flowSelectorItem AndAlso shapeRow.LayerKey = layerKey2
                            If duplicatedShapes.Any Then
                                For i As Integer = duplicatedShapes.Count - 1 To 0 Step -1
                                    _sdoActivePage.Shapes.Remove(duplicatedShapes.ElementAtOrDefault(i), True)
                                Next
                            End If

                            'remove this Flow Selector
                            If _activeSystem.FlowSelectors.Contains(flowSelectorItem.Key) Then
                                ' The flow selector leaves FlowSelectors only after both texts and
                                ' its icon-layer copies are gone.
                                _activeSystem.FlowSelectors.Remove(flowSelectorItem.Key)
                            End If
                        ElseIf TypeOf deletingShape.Tag Is ShutoffValve Then
                            ' Shutoff valves go through the same three steps as flow selectors:
                            ' both texts, the icon-layer copies on the valve's floor, and then the
                            ' model entry.
                            Dim shutoffValveItem As ShutoffValve = CType(deletingShape.Tag, ShutoffValve)

                            'NameText
                            If shutoffValveItem.NameText IsNot Nothing Then
                                If _activeSystem.Comments.Contains(shutoffValveItem.NameText.Key) Then
                                    'Remove name text in page
                                    If _sdoActivePage.Shapes.Contains(CType(shutoffValveItem.NameText.Shape, SdoShape)) Then
                                        _sdoActivePage.Shapes.Remove(CType(shutoffValveItem.NameText.Shape, SdoShape), True)
                                    End If

                                    'Remove name text in array
                                    _activeSystem.Comments.Remove(shutoffValveItem.NameText.Key)
                                End If
                            End If

                            'RoomNameText
                            If shutoffValveItem.RoomNameText IsNot Nothing Then
                                If _activeSystem.Comments.Contains(shutoffValveItem.RoomNameText.Key) Then
                                    'Remove name text in page
                                    If _sdoActivePage.Shapes.Contains(CType(shutoffValveItem.RoomNameText.Shape, SdoShape)) Then
                                        _sdoActivePage.Shapes.Remove(CType(shutoffValveItem.RoomNameText.Shape, SdoShape), True)
                                    End If

                                    'Remove name text in array
                                    _activeSystem.Comments.Remove(shutoffValveItem.RoomNameText.Key)
                                End If
                            End If

                            'ShutoffValve
                            Dim layerKey2 As Integer = _activeSystem.ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.Icon, shutoffValveItem.FloorKey)
                            Dim duplicatedShapes = From shapeRow In _sdoActivePage.Shapes Where shapeRow.Tag Is shutoffValveItem AndAlso shapeRow.LayerKey = layerKey2

                            If duplicatedShapes.Any Then
                                For i As Integer = duplicatedShapes.Count - 1 To 0 Step -1
                                    _sdoActivePage.Shapes.Remove(duplicatedShapes.ElementAtOrDefault(i), True)
                                Next
                            End If

                            'Remove all
                            If _activeSystem.ShutoffValves.Contains(shutoffValveItem.Key) Then
                                _activeSystem.ShutoffValves.Remove(shutoffValveItem.Key)
                            End If
                        ElseIf TypeOf deletingShape.Tag Is PmvKit Then
                            Dim pmv As PmvKit = CType(deletingShape.Tag, PmvKit)
                            ' The tube is found at the PMV kit's pin on the normal drawing layer,
                            ' with a tolerance of 1.0. If no tube is there, the kit's shape is
                            ' deleted and no model link is changed.
                            Dim sdoTubeShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, CType(pmv.Shape, SdoShape).Pin, GlobalModule.ReservedLayerKeys.DrawingNormal, SdoShapeTypes.None, Nothing, 1.0R)
                            If sdoTubeShape IsNot Nothing AndAlso TypeOf sdoTubeShape.Tag Is Tube Then
                                Dim tubeItem As Tube = CType(sdoTubeShape.Tag, Tube)
                                'U22 
                                If tubeItem.OutItems.Count > 0 AndAlso TypeOf tubeItem.OutItems(0) Is IndoorUnit Then
                                    Dim indoorUnitItem As IndoorUnit = CType(tubeItem.OutItems(0), IndoorUnit)
                                    If indoorUnitItem.Master IsNot Nothing AndAlso indoorUnitItem.Master.MandatoryPMV = False Then
                                        'TH  บางรุ่นIU ของ Master Unit ไม่ appear PMV
                                        indoorUnitItem.PMVConnect = False

                                        'Remove Pmv Room Name Text in collection and indoor unit
                                        Dim commentObj As Comment = indoorUnitItem.PMVRoomNameText
                                        If commentObj IsNot Nothing Then
                                            _activeSystem.Comments.Remove(commentObj)
                                        End If
                                        ' The room-name comment is removed from Comments before
                                        ' the unit forgets it, so the comment is not left
                                        ' registered without an owner reference.
                                        indoorUnitItem.PMVRoomNameText = Nothing

                                        'Remove Pmv Room in indoor Unit
                                        indoorUnitItem.PMVRoom = Nothing

                                        'Remove Owner Indoor Unit in Pmv
                                        pmv.OwnerIndoorUnit = Nothing
                                    End If
                                End If
                            End If

                        ElseIf TypeOf deletingShape.Tag Is BallValve Then
                            'Remove all relate
                            Dim ballValveItem As BallValve = CType(deletingShape.Tag, BallValve)
                            ' The ball valve's tube is found at its pin in the same way, and its
                            ' BallValveConnected flag is cleared before the valve leaves
                            ' BallValves.
                            Dim sdoTubeShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, CType(ballValveItem.Shape, SdoShape).Pin, GlobalModule.ReservedLayerKeys.DrawingNormal, SdoShapeTypes.None, Nothing, 1.0R)
                            If sdoTubeShape IsNot Nothing AndAlso TypeOf sdoTubeShape.Tag Is Tube Then
                                Dim tubeItem As Tube = CType(sdoTubeShape.Tag, Tube)
                                tubeItem.BallValveConnected = False
                            End If

                            'Remove all
                            If _activeSystem.BallValves.Contains(ballValveItem.Key) Then
                                _activeSystem.BallValves.Remove(ballValveItem.Key)
                            End If

                        ElseIf TypeOf deletingShape.Tag Is EndCap Then
                            Dim endCapItem As EndCap = CType(deletingShape.Tag, EndCap)
                            If endCapItem.OwnerTube IsNot Nothing Then
                                ' Clear empties the owner tube's whole out list, not only this end
                                ' cap. A header joint owner loses only this entry.
                                endCapItem.OwnerTube.OutItems.Clear()
                            End If
                            If endCapItem.OwnerHeaderJoint IsNot Nothing Then
                                endCapItem.OwnerHeaderJoint.OutItems.Remove(endCapItem)
                            End If

                            'Remove all
                            If _activeSystem.EndCaps.Contains(endCapItem.Key) Then
                                _activeSystem.EndCaps.Remove(endCapItem.Key)
                            End If

                        ElseIf TypeOf deletingShape.Tag Is PageBreak Then

                            'Remove all relate
                            Dim pageBreakItem As PageBreak = CType(deletingShape.Tag, PageBreak)
                            ' A page break is handled like a ball valve: its tube is found at its
                            ' pin, the tube's PageBreakConnected flag is cleared, and the break
                            ' leaves PageBreaks.
                            Dim sdoTubeShape As SdoShape = _activeSystem.SearchSdoShapeEx(_sdoActivePage, CType(pageBreakItem.Shape, SdoShape).Pin, GlobalModule.ReservedLayerKeys.DrawingNormal, SdoShapeTypes.None, Nothing, 1.0R)
                            If sdoTubeShape IsNot Nothing AndAlso TypeOf sdoTubeShape.Tag Is Tube Then
                                Dim tubeItem As Tube = CType(sdoTubeShape.Tag, Tube)
                                tubeItem.PageBreakConnected = False
                            End If

                            'Remove all
                            If _activeSystem.PageBreaks.Contains(pageBreakItem.Key) Then
                                _activeSystem.PageBreaks.Remove(pageBreakItem.Key)
                            End If

                        ElseIf TypeOf deletingShape.Tag Is TripleBranch Then
                            ' Triple branches, reducers, power switches and ventilators each leave
                            ' only their own keyed collection. No linked object is changed here.
                            Dim tripleBranchItem As TripleBranch = CType(deletingShape.Tag, TripleBranch)

                            'Remove Tees
                            If _activeSystem.TripleBranches.Contains(tripleBranchItem.Key) Then
                                _activeSystem.TripleBranches.Remove(tripleBranchItem.Key)
                            End If
                        ElseIf TypeOf deletingShape.Tag Is Reducer Then
                            Dim reducerItem As Reducer = CType(deletingShape.Tag, Reducer)

                            'Remove Reducers
                            If _activeSystem.Reducers.Contains(reducerItem.Key) Then
                                _activeSystem.Reducers.Remove(reducerItem.Key)
                            End If
                        ElseIf TypeOf deletingShape.Tag Is PowerSwitch Then
                            'Remove Power Swith
                            Dim powerSwith As PowerSwitch = DirectCast(deletingShape.Tag, PowerSwitch)
                            If _activeSystem.PowerSwitches.Contains(powerSwith.Key) Then
                                _activeSystem.PowerSwitches.Remove(powerSwith.Key)
                            End If
                        ElseIf TypeOf deletingShape.Tag Is Branch Then
                            ' Branches are deleted only in LC and RAC systems. In any other system
                            ' the branch shape is taken out of the request, so both the shape and
                            ' its model entry stay.
                            If _activeSystem.IsLC OrElse _activeSystem.IsRAC Then
                                Dim branchItem As Branch = CType(deletingShape.Tag, Branch)

                                'NameText
                                If branchItem.NameText IsNot Nothing Then
                                    If _activeSystem.Comments.Contains(branchItem.NameText.Key) Then
                                        'Remove name text in page
                                        If _sdoActivePage.Shapes.Contains(CType(branchItem.NameText.Shape, SdoShape)) Then
                                            _sdoActivePage.Shapes.Remove(CType(branchItem.NameText.Shape, SdoShape), True)
                                        End If

                                        'Remove name text in array
                                        _activeSystem.Comments.Remove(branchItem.NameText.Key)
                                    End If
                                End If

                                'Remove branches
                                If _activeSystem.Branches.Contains(branchItem.Key) Then
                                    _activeSystem.Branches.Remove(branchItem.Key)
                                End If
                            Else
                                e.ShapeList.Remove(deletingShape)
                            End If

                        ElseIf TypeOf deletingShape.Tag Is Ventilator Then
                            'Remove ventilator
                            Dim ventTilator As Ventilator = CType(deletingShape.Tag, Ventilator)
                            If _activeSystem.Ventilators.Contains(ventTilator.Key) Then
                                _activeSystem.Ventilators.Remove(ventTilator.Key)
                            End If
                        ElseIf TypeOf deletingShape.Tag Is Riser Then
                            Dim RiserObj As Riser = CType(deletingShape.Tag, Riser)
                            If _activeSystem.Risers.Contains(RiserObj.Key) Then
                                ' tmpList holds the risers that share this riser's Shape on the
                                ' same layer. Changing their Type does not affect this filter.
                                Dim tmpList As IEnumerable(Of Riser) = From row As Riser In _activeSystem.Risers Where row.Shape IsNot Nothing AndAlso row.Shape Is RiserObj.Shape AndAlso CType(row.Shape, SdoShape).LayerKey = deletingShape.LayerKey
                                ' Undo and redo repair the risers on neighbouring floors without
                                ' writing to the undo buffer. A normal delete checks the column
                                ' condition first and records each change.
                                If e.ActionType = ShapeEventActionTypes.UndoRedo Then
                                    'Neu hinh da draw bi split -> merge lai thanh 1
                                    If RiserObj.SplitFlag Then
                                        ' A split riser is merged back. Every riser sharing this
                                        ' shape on the same layer becomes Middle, loses its split
                                        ' flag and redraws its image.
                                        For Each riserRowAfter As Riser In tmpList
                                            riserRowAfter.Type = RISER_TYPE_ENUM.Middle
                                            riserRowAfter.SplitFlag = False
                                            riserRowAfter.RefreshShapeImage()
                                        Next
                                        'TH A
                                    ElseIf RiserObj.Type = RISER_TYPE_ENUM.Rise Then
                                        ' Removing a Rise leaves the riser above without its lower
                                        ' link. A Middle above becomes a Rise with no lower key,
                                        ' and a Descent above is removed. A key of 0 or one
                                        ' missing from Risers skips the step.
                                        If RiserObj.UpperFloorRiserKey <> 0 AndAlso _activeSystem.Risers.Contains(RiserObj.UpperFloorRiserKey) Then
                                            Dim riserUpperFloor As Riser = _activeSystem.Risers(RiserObj.UpperFloorRiserKey)
                                            If riserUpperFloor.Type = RISER_TYPE_ENUM.Middle Then
                                                riserUpperFloor.Type = RISER_TYPE_ENUM.Rise
                                                riserUpperFloor.LowerFloorRiserKey = 0
                                            ElseIf riserUpperFloor.Type = RISER_TYPE_ENUM.Descent Then
                                                _activeSystem.Risers.RemoveRiser(riserUpperFloor)
                                            End If
                                        End If
                                        'TH B
                                    ElseIf RiserObj.Type = RISER_TYPE_ENUM.Descent Then
                                        ' This mirrors the Rise case downward: a Middle below
                                        ' becomes a Descent with no upper key, and a Rise below is
                                        ' removed.
                                        If RiserObj.LowerFloorRiserKey <> 0 AndAlso _activeSystem.Risers.Contains(RiserObj.LowerFloorRiserKey) Then
                                            Dim riserLowerFloor As Riser = _activeSystem.Risers(RiserObj.LowerFloorRiserKey)
                                            If riserLowerFloor.Type = RISER_TYPE_ENUM.Middle Then
                                                riserLowerFloor.Type = RISER_TYPE_ENUM.Descent
                                                riserLowerFloor.UpperFloorRiserKey = 0
                                            ElseIf riserLowerFloor.Type = RISER_TYPE_ENUM.Rise Then
                                                _activeSystem.Risers.RemoveRiser(riserLowerFloor)
                                            End If
                                        End If
                                    Else
                                        'TH C
                                        If RiserObj.UpperFloorRiserKey <> 0 AndAlso _activeSystem.Risers.Contains(RiserObj.UpperFloorRiserKey) Then
                                            Dim riserUpperFloor As Riser = _activeSystem.Risers(RiserObj.UpperFloorRiserKey)
                                            If riserUpperFloor.Type = RISER_TYPE_ENUM.Middle Then
                                                riserUpperFloor.Type = RISER_TYPE_ENUM.Rise
                                                riserUpperFloor.LowerFloorRiserKey = 0
                                            ElseIf riserUpperFloor.Type = RISER_TYPE_ENUM.Descent Then
                                                _activeSystem.Risers.RemoveRiser(riserUpperFloor)
                                            End If
                                        End If

                                        If RiserObj.LowerFloorRiserKey <> 0 AndAlso _activeSystem.Risers.Contains(RiserObj.LowerFloorRiserKey) Then
                                            Dim riserLowerFloor As Riser = _activeSystem.Risers(RiserObj.LowerFloorRiserKey)
                                            If riserLowerFloor.Type = RISER_TYPE_ENUM.Middle Then
                                                riserLowerFloor.Type = RISER_TYPE_ENUM.Descent
                                                riserLowerFloor.UpperFloorRiserKey = 0
                                            ElseIf riserLowerFloor.Type = RISER_TYPE_ENUM.Rise Then
                                                _activeSystem.Risers.RemoveRiser(riserLowerFloor)
                                            End If
                                        End If
                                    End If
                                    ' The riser itself is removed last, after its neighbours have
                                    ' been adjusted.
                                    _activeSystem.Risers.RemoveRiser(RiserObj) 'U5.2, U5.3
                                Else
                                    ' The code reads getDeleteRisersCondition as bit flags: bit 1
                                    ' for a Rise, bit 2 for a Descent, and both for a Middle.
                                    ' Example: a code of 2 lets a Descent through because (2 And
                                    ' 2) = 2, but stops a Middle because (2 And 3) = 2, not 3.
                                    Dim RiserDeleteCode As Integer = _activeSystem.Risers.getDeleteRisersCondition(RiserObj.Key)
                                    'Riser Object is anchor Point
                                    Dim bColumn As Boolean = False
                                    If RiserObj.Type = RISER_TYPE_ENUM.Middle Then
                                        If (RiserDeleteCode And 3) = 3 Then
                                            bColumn = True
                                        End If
                                    ElseIf RiserObj.Type = RISER_TYPE_ENUM.Rise Then
                                        If (RiserDeleteCode And 1) = 1 Then
                                            bColumn = True
                                        End If
                                    ElseIf RiserObj.Type = RISER_TYPE_ENUM.Descent Then
                                        If (RiserDeleteCode And 2) = 2 Then
                                            bColumn = True
                                        End If
                                    End If

                                    ' When the condition fails, every riser shape leaves the
                                    ' request and the request is cancelled. The current shape is
                                    ' itself a riser in the list, so this branch always ends in
                                    ' cancellation.
                                    If bColumn = False Then
                                        Dim partsRiserAll As New List(Of SdoShape)

                                        For Each shapeRow As SdoShape In e.ShapeList

                                            If TypeOf shapeRow.Tag Is Riser Then
                                                partsRiserAll.Add(shapeRow)
                                            End If
                                        Next

                                        Dim isDelete As Boolean = False
                                        For Each partsRisers As SdoShape In partsRiserAll

                                            e.ShapeList.Remove(partsRisers)
                                            isDelete = True
                                        Next

                                        If isDelete Then
                                            e.Cancel = True
                                            Exit Sub
                                        End If
                                    End If

                                    If RiserObj.UpperFloorRiserKey > 0 Then
                                        ' A Middle riser above becomes a Rise, and the change is
                                        ' recorded as an Edit in the undo buffer. A riser of any
                                        ' other type above is unlinked both ways and removed
                                        ' through the undo buffer.
                                        Dim upperFloorRiser As Riser = _activeSystem.Risers(RiserObj.UpperFloorRiserKey)
                                        If upperFloorRiser.Type = RISER_TYPE_ENUM.Middle Then
                                            upperFloorRiser.Type = RISER_TYPE_ENUM.Rise
                                            upperFloorRiser.LowerFloorRiserKey = 0
                                            e.UndoBuffer.AddShape(SdoUndoActionTypes.Edit, CType(upperFloorRiser.Shape, SdoShape).Key, False, False)
                                        Else
                                            upperFloorRiser.LowerFloorRiserKey = 0
                                            RiserObj.UpperFloorRiserKey = 0
                                            _activeSystem.Risers.RemoveRiser(upperFloorRiser, e.UndoBuffer)
                                        End If
                                    End If

                                    If RiserObj.LowerFloorRiserKey > 0 Then
                                        ' The floor below mirrors this: a Middle becomes a Descent
                                        ' and is recorded as an Edit, and any other type is
                                        ' unlinked and removed.
                                        Dim lowerFloorRiser As Riser = _activeSystem.Risers(RiserObj.LowerFloorRiserKey)
                                        If lowerFloorRiser.Type = RISER_TYPE_ENUM.Middle Then
                                            lowerFloorRiser.Type = RISER_TYPE_ENUM.Descent
                                            lowerFloorRiser.UpperFloorRiserKey = 0
                                            e.UndoBuffer.AddShape(SdoUndoActionTypes.Edit, CType(lowerFloorRiser.Shape, SdoShape).Key, False, False)
                                        Else
                                            lowerFloorRiser.UpperFloorRiserKey = 0
                                            RiserObj.LowerFloorRiserKey = 0
                                            _activeSystem.Risers.RemoveRiser(lowerFloorRiser, e.UndoBuffer)
                                        End If
                                    End If
                                    _activeSystem.Risers.RemoveRiser(RiserObj, e.UndoBuffer)
                                End If
                            End If

                        ElseIf TypeOf deletingShape.Tag Is LeakDetectorIF Then
                            'U16
                            Dim leakDetectorIfItem As LeakDetectorIF = CType(deletingShape.Tag, LeakDetectorIF)

                            'Remove LeakDetectorIFs
                            If _activeSystem.LeakDetectorIFs.Contains(leakDetectorIfItem.Key) Then
                                _activeSystem.LeakDetectorIFs.Remove(leakDetectorIfItem.Key)
                            End If
                        End If

                    Case SdoShapeTypes.テキスト 'Comment
                        ' A text shape tagged with a Comment is handled here. Its status decides
                        ' what else is cleared before the comment leaves Comments.
                        If deletingShape.Tag IsNot Nothing AndAlso TypeOf deletingShape.Tag Is Comment Then
                            Dim bReturnOK As Boolean = False
                            Dim commentItem As Comment = CType(deletingShape.Tag, Comment)
                            Select Case commentItem.Status
                                Case CommentStatusKeys.TS_Name
                                    ' Deleting the system-name comment also clears the system's
                                    ' NameComment reference.
                                    _activeSystem.NameComment = Nothing
                                Case CommentStatusKeys.Normal
                                    ' A text on the active floor's size text layer that
                                    ' belongs to a tube that stays makes the tube reset its size
                                    ' text.
                                    If deletingShape.LayerKey = _activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.Text) Then
                                        If commentItem.OwnerObject IsNot Nothing AndAlso TypeOf commentItem.OwnerObject Is Tube Then
                                            Dim tubeItem As Tube = CType(commentItem.OwnerObject, Tube)
                                            If _activeSystem.Tubes.Contains(tubeItem.Key) Then
                                                'Check Tube is not deleted
                                                If Not e.ShapeList.Contains(CType(tubeItem.Shape, SdoShape)) Then
                                                    CType(commentItem.OwnerObject, Tube).SizeTextResetFlg = True
                                                End If
                                            End If
                                        End If
                                    End If

                                Case CommentStatusKeys.JointsNumber
                                    ' A joints-number text on the active floor's icon layer is
                                    ' detached from an owner that survives the request, so the
                                    ' owner no longer points at a deleted comment. For flow
                                    ' selectors and shutoff valves, the text's key decides whether
                                    ' NameText or RoomNameText is the reference cleared.
                                    If deletingShape.LayerKey = _activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.Icon) Then
                                        If commentItem.OwnerObject IsNot Nothing Then
                                            Select Case True
                                                Case TypeOf commentItem.OwnerObject Is Branch
                                                    Dim branchItem As Branch = CType(commentItem.OwnerObject, Branch)

                                                    If _activeSystem.Branches.Contains(branchItem.Key) Then
                                                        'Check Branch is not deleted
                                                        If Not e.ShapeList.Contains(CType(branchItem.Shape, SdoShape)) Then
                                                            branchItem.NameText = Nothing
                                                        End If
                                                    End If

                                                Case TypeOf commentItem.OwnerObject Is HeaderJoint
                                                    Dim headerJintItem As HeaderJoint = CType(commentItem.OwnerObject, HeaderJoint)
                                                    If _activeSystem.HeaderJoints.Contains(headerJintItem.Key) Then
                                                        'Check Header Joint is not deleted
                                                        If Not e.ShapeList.Contains(CType(headerJintItem.Shape, SdoShape)) Then
                                                            headerJintItem.NameText = Nothing
                                                        End If
                                                    End If

                                                Case TypeOf commentItem.OwnerObject Is FlowSelector
                                                    Dim flowSelectorItem As FlowSelector = CType(commentItem.OwnerObject, FlowSelector)
                                                    If _activeSystem.FlowSelectors.Contains(flowSelectorItem.Key) Then
                                                        'Check Flow Selector is not deleted
                                                        If Not e.ShapeList.Contains(CType(flowSelectorItem.Shape, SdoShape)) Then
                                                            If flowSelectorItem.NameText IsNot Nothing AndAlso flowSelectorItem.NameText.Key = commentItem.Key Then
                                                                flowSelectorItem.NameText = Nothing
                                                            ElseIf flowSelectorItem.RoomNameText.Key = commentItem.Key Then
                                                                flowSelectorItem.RoomNameText = Nothing
                                                            End If
                                                        End If
                                                    End If

                                                Case TypeOf commentItem.OwnerObject Is ShutoffValve
                                                    Dim shutoffValveItem As ShutoffValve = CType(commentItem.OwnerObject, ShutoffValve)
                                                    If _activeSystem.ShutoffValves.Contains(shutoffValveItem.Key) Then
                                                        'Check Shutoff Valve not deleted
                                                        If Not e.ShapeList.Contains(CType(shutoffValveItem.Shape, SdoShape)) Then
                                                            If shutoffValveItem.NameText IsNot Nothing AndAlso shutoffValveItem.NameText.Key = commentItem.Key Then
                                                                shutoffValveItem.NameText = Nothing
                                                            ElseIf shutoffValveItem.RoomNameText.Key = commentItem.Key Then
                                                                shutoffValveItem.RoomNameText = Nothing
                                                            End If
                                                        End If
                                                    End If
                                            End Select
                                        End If
                                    End If
                            End Select
                            ' bReturnOK is never set in this branch, so the comment always leaves
                            ' Comments when it is registered there.
                            If bReturnOK = False Then
                                If _activeSystem.Comments.Contains(commentItem.Key) Then
                                    _activeSystem.Comments.Remove(commentItem.Key)
                                End If
                            End If
                        End If

                    Case SdoShapeTypes.グループ
                        ' Each child of a group that is a comment and not itself in the request is
                        ' examined. By default it is deleted with the group and appended to the
                        ' list, unless a rule below keeps it.
                        For Each childShapeRow As SdoShape In deletingShape.GetAllChildShapeList
                            If Not e.ShapeList.Contains(childShapeRow) AndAlso TypeOf childShapeRow.Tag Is Comment Then
                                Dim bReturnOK As Boolean = False
                                Dim commentItem As Comment = CType(childShapeRow.Tag, Comment)
                                Select Case commentItem.Status
                                    Case CommentStatusKeys.TS_Name
                                        _activeSystem.NameComment = Nothing
                                    Case CommentStatusKeys.OU_ModelNumber
                                        ' When the owner outdoor unit's shape is also being
                                        ' deleted, the group is dropped from the request and Exit
                                        ' For ends the child scan, so no comment of this group is
                                        ' removed here. Otherwise the model-number comment goes
                                        ' and its lead line is removed from the page by key.
                                        If e.ShapeList.Contains(CType(CType(commentItem.OwnerObject, OutdoorUnit).Shape, SdoShape)) Then 'TH K do 5.4 Bo qua
                                            e.ShapeList.Remove(deletingShape)
                                            Exit For
                                        Else
                                            If commentItem.LeadLine IsNot Nothing Then
                                                _sdoActivePage.Shapes.Remove(CType(commentItem.LeadLine, SdoShape).Key, True)
                                            End If
                                        End If
                                    Case CommentStatusKeys.IU_ModelNumber
                                        ' Indoor-unit model-number texts follow the same rule,
                                        ' checked against the owner indoor unit's shape.
                                        If e.ShapeList.Contains(CType(CType(commentItem.OwnerObject, IndoorUnit).Shape, SdoShape)) Then 'TH L do 5.8 Bo qua
                                            e.ShapeList.Remove(deletingShape)
                                            Exit For
                                        Else
                                            If commentItem.LeadLine IsNot Nothing Then
                                                _sdoActivePage.Shapes.Remove(CType(commentItem.LeadLine, SdoShape).Key, True)
                                            End If
                                        End If

                                    Case CommentStatusKeys.Normal
                                        ' A tube size text whose tube survives is kept. bReturnOK
                                        ' stops the comment from leaving Comments and from being
                                        ' added to the request.
                                        If childShapeRow.LayerKey = _activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.Text) Then
                                            If commentItem.OwnerObject IsNot Nothing AndAlso TypeOf commentItem.OwnerObject Is Tube Then
                                                Dim tubeItem As Tube = CType(commentItem.OwnerObject, Tube)
                                                If _activeSystem.Tubes.Contains(tubeItem.Key) Then
                                                    'Check Tube is not deleted
                                                    If Not e.ShapeList.Contains(CType(tubeItem.Shape, SdoShape)) Then
                                                        'Main set comment is Nothing
                                                        e.ShapeList.Remove(childShapeRow)

                                                        'Set flag
                                                        bReturnOK = True
                                                    End If
                                                End If
                                            End If
                                        End If


                                    Case CommentStatusKeys.JointsNumber
                                        ' Joints-number texts whose branch, header joint or flow
                                        ' selector survives are kept in the same way. Shutoff
                                        ' valves have no case here, so their texts go with the
                                        ' group.
                                        If childShapeRow.LayerKey = _activeSystem.ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.Icon) Then
                                            If commentItem.OwnerObject IsNot Nothing Then
                                                Select Case True
                                                    Case TypeOf commentItem.OwnerObject Is Branch
                                                        If _activeSystem.Branches.Contains(CType(commentItem.OwnerObject, Branch).Key) Then
                                                            'Check Branch is not deleted
                                                            If Not e.ShapeList.Contains(CType(CType(commentItem.OwnerObject, Branch).Shape, SdoShape)) Then
                                                                'Main set comment is Nothing
                                                                e.ShapeList.Remove(childShapeRow)
                                                                bReturnOK = True
                                                            End If
                                                        End If

                                                    Case TypeOf commentItem.OwnerObject Is HeaderJoint
                                                        If _activeSystem.HeaderJoints.Contains(CType(commentItem.OwnerObject, HeaderJoint).Key) Then
                                                            'Check Header Joint is not deleted
                                                            If Not e.ShapeList.Contains(CType(CType(commentItem.OwnerObject, HeaderJoint).Shape, SdoShape)) Then
                                                                'Main set comment is Nothing
                                                                e.ShapeList.Remove(childShapeRow)
                                                                bReturnOK = True
                                                            End If
                                                        End If

                                                    Case TypeOf commentItem.OwnerObject Is FlowSelector
                                                        If _activeSystem.FlowSelectors.Contains(CType(commentItem.OwnerObject, FlowSelector).Key) Then
                                                            'Check Flow Selector is not deleted
                                                            If Not e.ShapeList.Contains(CType(CType(commentItem.OwnerObject, FlowSelector).Shape, SdoShape)) Then
                                                                'Main set comment is Nothing
                                                                e.ShapeList.Remove(childShapeRow)
                                                                bReturnOK = True
                                                            End If
                                                        End If
                                                End Select
                                            End If
                                        End If

                                    Case CommentStatusKeys.LDIF_ModelNumber
                                        ' A leak detector interface's model-number text cannot go
                                        ' while the detector itself is in the request: the group
                                        ' is dropped and the child scan stops. Otherwise the
                                        ' owner's matching NameText or RoomNameText reference is
                                        ' cleared and the lead line is removed.
                                        Dim leakDetector As LeakDetectorIF = CType(commentItem.OwnerObject, LeakDetectorIF)
                                        'TH M Do 5.6 Khong cho phep xoa dinhvi vi tri cua LeakdetectorIF
                                        If e.ShapeList.Contains(CType(leakDetector.Shape, SdoShape)) Then
                                            e.ShapeList.Remove(deletingShape)
                                            Exit For
                                        Else
                                            If leakDetector.NameText IsNot Nothing AndAlso leakDetector.NameText.Key = commentItem.Key Then
                                                leakDetector.NameText = Nothing
                                            ElseIf leakDetector.RoomNameText.Key = commentItem.Key Then
                                                leakDetector.RoomNameText = Nothing
                                            End If

                                            If commentItem.LeadLine IsNot Nothing Then
                                                _sdoActivePage.Shapes.Remove(CType(commentItem.LeadLine, SdoShape).Key, True)
                                            End If
                                        End If
                                End Select
                                ' A comment that was not kept leaves Comments, and its shape is
                                ' appended to the request above the backward walk, so the final
                                ' pass does not visit it.
                                If bReturnOK = False Then

                                    If _activeSystem.Comments.Contains(commentItem.Key) Then
                                        _activeSystem.Comments.Remove(commentItem.Key)
                                    End If
                                    e.ShapeList.Add(childShapeRow)
                                End If
                            End If
                        Next


                    Case SdoShapeTypes.線分, SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン
                        ' Line-type shapes first drop their connected objects through
                        ' RemoveLineConnectedObject. The tag then decides the extra cleanup for
                        ' tubes, control wires and power wires.
                        _activeSystem.RemoveLineConnectedObject(CType(deletingShape, SdoShape))

                        If TypeOf deletingShape.Tag Is Tube Then

                            Dim deletingTube As Tube = CType(deletingShape.Tag, Tube)

                            'Check shutoff valve and add it in the delete array
                            Dim shutoffValveItem As ShutoffValve = Nothing
                            ' A tube's shutoff valve is taken from its first out item, or from its
                            ' first in item when the first out item is not a valve. Items at other
                            ' positions are not checked.
                            If deletingTube.OutItems.Count > 0 Then
                                shutoffValveItem = TryCast(deletingTube.OutItems.Item(0), ShutoffValve)
                            End If

                            If shutoffValveItem Is Nothing Then
                                If deletingTube.InItems.Count > 0 Then
                                    shutoffValveItem = TryCast(deletingTube.InItems.Item(0), ShutoffValve)
                                End If
                            End If

                            ' The valve's shape is inserted below the current index, so it is
                            ' deleted with the tube without being revisited. RemoveBatteryIcon
                            ' sits inside the name-text check, so it runs only when the valve had
                            ' a registered name text.
                            If shutoffValveItem IsNot Nothing Then
                                'Add shutoff valve to remove stack
                                e.ShapeList.Insert(e.ShapeList.IndexOf(deletingShape), CType(shutoffValveItem.Shape, SdoShape))

                                'NameText
                                If shutoffValveItem.NameText IsNot Nothing _
                                    AndAlso _activeSystem.Comments.Contains(shutoffValveItem.NameText.Key) Then

                                    'Remove name text in page
                                    If _sdoActivePage.Shapes.Contains(CType(shutoffValveItem.NameText.Shape, SdoShape)) Then
                                        _sdoActivePage.Shapes.Remove(CType(shutoffValveItem.NameText.Shape, SdoShape), True)
                                    End If

                                    'NameText hide
                                    If _activeSystem.Comments.Contains(shutoffValveItem.NameText.Key) Then
                                        _activeSystem.Comments.Remove(shutoffValveItem.NameText.Key)
                                    End If

                                    'Remote Rectangle
                                    _activeSystem.RemoveBatteryIcon(shutoffValveItem)

                                End If


                                'remove this Shutoff Valve
                                If _activeSystem.ShutoffValves.Contains(shutoffValveItem.Key) Then
                                    _activeSystem.ShutoffValves.Remove(shutoffValveItem.Key)
                                End If

                            End If

                            'End Cap
                            For i As Integer = _activeSystem.EndCaps.Count - 1 To 0 Step -1
                                ' Every end cap and then every ball valve owned by this tube is
                                ' handled like the header joint's end caps: its shape is inserted
                                ' into the request and its model entry removed. Both walks go
                                ' backward by position because the collections shrink during them.
                                Dim endCapRow As EndCap = _activeSystem.EndCaps.ItemAt(i)
                                If endCapRow.OwnerTube Is deletingTube Then
                                    e.ShapeList.Insert(e.ShapeList.IndexOf(deletingShape), CType(endCapRow.Shape, SdoShape))

                                    If _activeSystem.EndCaps.Contains(endCapRow.Key) Then
                                        _activeSystem.EndCaps.Remove(endCapRow.Key)
                                    End If
                                End If
                            Next

                            'BallValve
                            For i As Integer = _activeSystem.BallValves.Count - 1 To 0 Step -1
                                Dim ballValveRow As BallValve = _activeSystem.BallValves.ItemAt(i)
                                If ballValveRow.OwnerTube Is deletingTube Then
                                    e.ShapeList.Insert(e.ShapeList.IndexOf(deletingShape), CType(ballValveRow.Shape, SdoShape))

                                    If _activeSystem.BallValves.Contains(ballValveRow.Key) Then
                                        _activeSystem.BallValves.Remove(ballValveRow.Key)
                                    End If
                                End If
                            Next

                            ' When the deleted tube is the system's main tube, the main-tube
                            ' reference is cleared so it does not keep pointing at a removed tube.
                            If deletingTube.Equals(_activeSystem.MainTube) Then
                                _activeSystem.MainTube = Nothing
                            End If


                        ElseIf TypeOf deletingShape.Tag Is ControlWire Then
                            'Delete all line related
                            Dim ctrlWire As ControlWire = CType(deletingShape.Tag, ControlWire)
                            ' Each decoration line with a shape is tested against the wire with
                            ' RectInRegion. Matches are queued in InterlockingDeleteLines instead
                            ' of being removed here.
                            Dim delCtrlDecorationLineDataList = (From row As TubingSystem.DecorationLineData In _activeSystem.DecorationLineDataList Where row.Shape IsNot Nothing)
                            For Each lineData As TubingSystem.DecorationLineData In delCtrlDecorationLineDataList
                                'MNTC-393 Delete Text U1, U2
                                If deletingShape.RectInRegion(CType(lineData.Shape, SdoShape).RectRegion) Then
                                    _activeSystem.InterlockingDeleteLines.Add(CType(lineData.Shape, SdoShape))
                                End If
                            Next

                            ' This removes only this wire.
                            If _activeSystem.ControlWires.Contains(ctrlWire) Then
                                _activeSystem.ControlWires.Remove(ctrlWire)
                            End If

                        ElseIf TypeOf deletingShape.Tag Is PowerWire Then
                            Dim ctrlWire As PowerWire = CType(deletingShape.Tag, PowerWire)
                            ' Power decoration lines are matched against the power wire in the
                            ' same way and queued in the same InterlockingDeleteLines list.
                            Dim delCtrlDecorationLineDataList = (From row As TubingSystem.PowerDecorationLineData In _activeSystem.PowerDecorationLineDataList Where row.Shape IsNot Nothing)
                            For Each lineData As TubingSystem.PowerDecorationLineData In delCtrlDecorationLineDataList
                                'MNTC-398 Delete Decolation line
                                If deletingShape.RectInRegion(CType(lineData.Shape, SdoShape).RectRegion) Then
                                    _activeSystem.InterlockingDeleteLines.Add(CType(lineData.Shape, SdoShape))
                                End If
                            Next

                            ' Unlike the Airflow pre-pass, this removes only the tagged power
                            ' wire, not the other wires that share its Key.
                            If _activeSystem.PowerWires.Contains(ctrlWire) Then
                                _activeSystem.PowerWires.Remove(ctrlWire)
                            End If
                        End If
                End Select
            Next
        End If
    End Sub
#End Region

End Class
