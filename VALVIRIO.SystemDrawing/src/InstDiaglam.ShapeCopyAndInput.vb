' Copies the drawing shapes of one tubing system, or of the units in a ventilator or ERV kit
' group, into a user shape collection. It also handles the toolbox controls that choose the
' wiring, piping or user shape drawing mode, and that drag branch or legend items onto the page.
' CopyDiaglamShape creates each copy in userShapes and also appends it to shapeCollection, so the
' two grow together. The checkbox handlers share _eventCancel and _chkBoxes so the checkboxes act
' as a mutually exclusive set, and setWireKind turns the chosen checkbox and combo text into
' WireKind. The drag handlers pair a MouseDown flag with a MouseMove that starts at most one drag
' per press.
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Runtime.InteropServices

Partial Public Class InstDiaglam
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only one source is used, tested in the order ts, vent, erv; when all three are Nothing
    ''' nothing is copied. Each copy goes on the Wire layer unless it is control wiring tagged for a
    ''' view option. When sItem is given, it records which source was used.
    ''' </summary>
    Private Sub CopyDiaglamShape(ByRef userShapes As SdoShapeCollection, ByRef shapeCollection As SdoShapeList, ByVal locallayers As List(Of Integer), ByVal ts As TubingSystem, ByVal ventTs As TubingSystem, vent As Ventilator, erv As ERVKit,
                          Optional ByRef sItem As VALVIRIO.SystemDrawing.Model.SysItem = Nothing)

        If ts IsNot Nothing Then
            If sItem IsNot Nothing Then
                sItem.TubingSystemKey = ts.Key
            End If
            ' Region and spline shapes are left out of the copy; every other shape on the tubing
            ' system page is a candidate.
            For Each shp As SdoShape In From s As SdoShape In ts.SdoPage.Shapes Where Not TypeOf s Is SdoRegionShape AndAlso Not TypeOf s Is SdoSplineShape

                '層を描画するか確認する
                Dim co As Boolean = shp.LayerKey Mod 1000 = ReservedLayerKeys.ControlWiring

                ' co compares the layer key modulo 1000, so layer keys that differ by a multiple
                ' of 1000 all count as control wiring. Control-wiring text in the ControlWire_U3U4
                ' text colour, and line segments in that line colour, are dropped before any copy
                ' is made.
                If co = True Then
                    If shp.ShapeType = SdoShapeTypes.テキスト Then
                        If CType(shp, SdoTextShape).TextColor = SpgDrawingConfig.ControlWire_U3U4 Then
                            Continue For
                        End If
                    ElseIf shp.ShapeType = SdoShapeTypes.線分 Then
                        If shp.LineColor = SpgDrawingConfig.ControlWire_U3U4 Then
                            Continue For
                        End If
                    End If
                End If

                ' Add with -1, -1 creates a blank shape of the same type in userShapes, and Import
                ' then fills it from the source shape. Each shape that passes the filter above
                ' produces one copy here.
                Dim nsShp As SdoShape = userShapes.Add(shp.ShapeType, -1, -1)
                nsShp.Import(shp)
                ' Import keeps the source page's child keys, which are not keys of userShapes; AddGroup parents every copy.
                nsShp.ChildShapeKeys.Clear()
                ' Wire is the default layer; control-wiring copies may be moved to another layer
                ' below.
                nsShp.LayerKey = InstDiagramConst.LayerKeys.Wire

                Select Case GlobalModule.GetObjectType(shp.Tag)
                    Case ObjectTypeKeys.ManualOperationSwitch, _
                         ObjectTypeKeys.BackupOperationSwitch, _
                         ObjectTypeKeys.RegistanceTable, _
                         ObjectTypeKeys.C4RemoteController, _
                         ObjectTypeKeys.C4RemoteControllerSub
                        ' For the listed switch, table and remote controller objects, a single
                        ' function point that is not at the shape's pin is replaced by one
                        ' LocationPoint at the pin. Shapes with zero or several points keep them
                        ' as imported.
                        If shp.FunctionPoints.Count = 1 Then
                            If shp.FunctionPoints.First.Location.Identical(shp.Pin) = False Then
                                nsShp.FunctionPoints.Clear()
                                nsShp.FunctionPoints.Add(New SdoFunctionPoint(SdoFunctionPointTypes.LocationPoint, shp.Pin))
                            End If
                        End If
                End Select


                ' Control-wiring copies tagged DrawingOut go to TextTemp and those tagged
                ' ServiceReport go to RemoteController. An RmcTagItem tag moves them only for
                ' DrawingOut, and any other tag leaves the Wire layer set above.
                If True = co Then
                    If shp.Tag IsNot Nothing Then
                        If TypeOf shp.Tag Is InstDiagramViewOption Then
                            Select Case CType(shp.Tag, InstDiagramViewOption)
                                Case InstDiagramViewOption.DrawingOut
                                    nsShp.LayerKey = InstDiagramConst.LayerKeys.TextTemp
                                Case InstDiagramViewOption.ServiceReport
                                    nsShp.LayerKey = InstDiagramConst.LayerKeys.RemoteController
                            End Select
                        Else
                            If TypeOf shp.Tag Is RmcTagItem AndAlso CType(shp.Tag, RmcTagItem).InstdDiagramTag = InstDiagramViewOption.DrawingOut Then
                                nsShp.LayerKey = InstDiagramConst.LayerKeys.TextTemp
                            End If
                        End If
                    End If
                End If

                ' Refresh runs after all layer and point changes, so the copy reflects them before
                ' it is added to the caller's list.
                nsShp.Refresh()
                shapeCollection.Add(nsShp)
            Next
        ElseIf vent IsNot Nothing Then
            Dim ventItem As Ventilator
            If sItem IsNot Nothing Then
                sItem.VentilatorKey = vent.Key
                ' The prefix differs between ventilators (HE) and ERV kits (EK), so the two kinds
                ' give different thumbnail keys for the same Key.
                sItem.VentilatorThumKey = "HE" & vent.Key.ToString
            End If

            Dim ventList As New List(Of Ventilator)
            ventList.Add(vent)
            ' In ServiceMode the whole group named by vent.GroupName is copied instead of the
            ' single unit. The list from GetVentilatorList replaces the one built above.
            If vent.GroupControl = GroupControlStats.ServiceMode Then
                ventList.Clear()
                ventList = _doc.IndoorUnitGroups.GetVentilatorList(vent.GroupName, -1)
            End If


            ' When power supply wiring is among the requested layers, power supply wires are drawn
            ' on ventTs for every listed unit that has a shape. This happens before the page is
            ' scanned, so the scan below can pick up those wires.
            Dim isPsd As Boolean = locallayers.Contains(ReservedLayerKeys.PowerSupplyWiring)
            If isPsd = True Then
                Dim shpList As New List(Of SdoShape)
                For Each vt In ventList
                    If vt.Shape IsNot Nothing Then
                        shpList.Add(vt.Shape)
                    End If
                Next
                VALVIRIO.SystemDrawing.Model.AutoWiring.DrawPowerSupply(ventTs, False, -1, False, shpList)
            End If
            ' psdShapes holds the keys of source shapes already copied from ventTs. It lives
            ' outside the unit loop, so a shape near two units of the group is copied only once.
            Dim psdShapes As New List(Of Integer)
            For Each ventItem In ventList
                Dim nsShp = userShapes.Add(ventItem.Shape.ShapeType, -1, -1)
                nsShp.Import(ventItem.Shape)
                nsShp.LayerKey = InstDiagramConst.LayerKeys.Wire
                nsShp.Refresh()
                shapeCollection.Add(nsShp)

                ' pReg is a 200 by 200 square centred on the unit's pin: a pin at (500, 300) gives
                ' X from 400 to 600 and Y from 200 to 400. Only lines and polylines touching this
                ' square are taken as belonging to the unit.
                Dim pReg As New SdoRectRegion(ventItem.Shape.RectRegion)
                pReg.X1 = ventItem.Shape.Pin.X - 100
                pReg.X2 = ventItem.Shape.Pin.X + 100
                pReg.Y1 = ventItem.Shape.Pin.Y - 100
                pReg.Y2 = ventItem.Shape.Pin.Y + 100

                '同一グループ内のすべてのエアコンとインドアユニットの換気が描画されている
                '機器内部配管と配線を抽出している
                For Each shp As SdoShape In From s As SdoShape In ventTs.SdoPage.Shapes Where TypeOf s Is SdoPolylineShape OrElse TypeOf s Is SdoLineShape

                    If isPsd = True Then

                        Select Case shp.LayerKey Mod 1000
                            ' In PSD mode every tubing or power supply wiring shape on the page is copied,
                            ' wherever it lies, and then skips the position test below. psdShapes
                            ' is shared by all units in the list, so each shape is copied once
                            ' even when several units reach it.
                            Case ReservedLayerKeys.RefrigerantTubing, ReservedLayerKeys.PowerSupplyWiring
                                ' A shape already in psdShapes skips this branch and falls through
                                ' to the position test, where the key check below rejects it, so
                                ' it is still copied only once.
                                If psdShapes.Contains(shp.Key) = False Then
                                    psdShapes.Add(shp.Key)
                                    Dim nwp As SdoShape = userShapes.Add(shp.ShapeType, -1, -1)
                                    nwp.Import(shp)
                                    nwp.LayerKey = InstDiagramConst.LayerKeys.Wire
                                    nwp.Refresh()
                                    shapeCollection.Add(nwp)
                                    Continue For
                                End If
                        End Select

                    End If

                    ' The test uses the shape's region rectangle rather than its exact path.
                    If pReg.IsContact(shp.RectRegion) Then
                        If shp.Tag IsNot Nothing Then
                            ' A shape tagged with a Comment owned by a different ventilator is
                            ' skipped for this unit, so labels of neighbouring units in the group
                            ' are not copied with it. Comments owned by no ventilator, or by this
                            ' one, are kept.
                            If TypeOf shp.Tag Is Comment Then
                                Dim ventSys As Ventilator = TryCast(CType(shp.Tag, Comment).OwnerObject, Ventilator)
                                If ventSys IsNot Nothing AndAlso ventSys.Key <> ventItem.Key Then
                                    Continue For
                                End If
                            End If
                        End If
                        If psdShapes.Contains(shp.Key) = False Then
                            ' This is the same control-wiring filter as in the tubing system
                            ' branch: U3U4-coloured text and segments are not copied.
                            Dim co As Boolean = shp.LayerKey Mod 1000 = ReservedLayerKeys.ControlWiring

                            If co = True Then
                                If shp.ShapeType = SdoShapeTypes.テキスト Then
                                    If CType(shp, SdoTextShape).TextColor = SpgDrawingConfig.ControlWire_U3U4 Then
                                        Continue For
                                    End If
                                ElseIf shp.ShapeType = SdoShapeTypes.線分 Then
                                    If shp.LineColor = SpgDrawingConfig.ControlWire_U3U4 Then
                                        Continue For
                                    End If
                                End If
                            End If

                            ' The key is recorded before the copy, so a later unit whose square
                            ' also touches this shape skips it.
                            psdShapes.Add(shp.Key)
                            Dim nwp As SdoShape = userShapes.Add(shp.ShapeType, -1, -1)
                            nwp.Import(shp)
                            nwp.LayerKey = InstDiagramConst.LayerKeys.Wire

                            ' Layer choice for control wiring follows the same tag rules as the
                            ' tubing system branch.
                            If co = True Then
                                If shp.Tag IsNot Nothing Then
                                    If TypeOf shp.Tag Is InstDiagramViewOption Then
                                        Select Case CType(shp.Tag, InstDiagramViewOption)
                                            Case InstDiagramViewOption.DrawingOut
                                                nwp.LayerKey = InstDiagramConst.LayerKeys.TextTemp
                                            Case InstDiagramViewOption.ServiceReport
                                                nwp.LayerKey = InstDiagramConst.LayerKeys.RemoteController
                                        End Select
                                    Else
                                        If TypeOf shp.Tag Is RmcTagItem AndAlso CType(shp.Tag, RmcTagItem).InstdDiagramTag = InstDiagramViewOption.DrawingOut Then
                                            nwp.LayerKey = InstDiagramConst.LayerKeys.TextTemp
                                        End If
                                    End If
                                End If
                            End If

                            nwp.Refresh()
                            shapeCollection.Add(nwp)
                        End If
                    End If
                Next
            Next

        ElseIf erv IsNot Nothing Then
            ' The ERV kit branch repeats the ventilator branch step for step. It uses
            ' GetERVKitList for ServiceMode groups and ERVKit as the Comment owner type, and it
            ' still scans and draws power wiring on ventTs.
            Dim ervItem As ERVKit
            If sItem IsNot Nothing Then
                sItem.VentilatorKey = erv.Key
                sItem.VentilatorThumKey = "EK" & erv.Key.ToString
            End If

            Dim ervList As New List(Of ERVKit)
            ervList.Add(erv)
            If erv.GroupControl = GroupControlStats.ServiceMode Then
                ervList.Clear()
                ervList = _doc.IndoorUnitGroups.GetERVKitList(erv.GroupName, -1)
            End If


            Dim isPsd As Boolean = locallayers.Contains(ReservedLayerKeys.PowerSupplyWiring)
            If isPsd = True Then
                Dim shpList As New List(Of SdoShape)
                For Each vt In ervList
                    If vt.Shape IsNot Nothing Then
                        shpList.Add(vt.Shape)
                    End If
                Next
                VALVIRIO.SystemDrawing.Model.AutoWiring.DrawPowerSupply(ventTs, False, -1, False, shpList)
            End If
            Dim psdShapes As New List(Of Integer)
            For Each ervItem In ervList
                Dim nsShp = userShapes.Add(ervItem.Shape.ShapeType, -1, -1)
                nsShp.Import(ervItem.Shape)
                nsShp.LayerKey = InstDiagramConst.LayerKeys.Wire
                nsShp.Refresh()
                shapeCollection.Add(nsShp)

                ' This is the same 200 by 200 pin-centred square as for ventilators.
                Dim pReg As New SdoRectRegion(ervItem.Shape.RectRegion)
                pReg.X1 = ervItem.Shape.Pin.X - 100
                pReg.X2 = ervItem.Shape.Pin.X + 100
                pReg.Y1 = ervItem.Shape.Pin.Y - 100
                pReg.Y2 = ervItem.Shape.Pin.Y + 100

                '同一グループ内のすべてのエアコンとインドアユニットの換気が描画されている
                '機器内部配管と配線を抽出している
                For Each shp As SdoShape In From s As SdoShape In ventTs.SdoPage.Shapes Where TypeOf s Is SdoPolylineShape OrElse TypeOf s Is SdoLineShape

                    If isPsd = True Then

                        Select Case shp.LayerKey Mod 1000
                            Case ReservedLayerKeys.RefrigerantTubing, ReservedLayerKeys.PowerSupplyWiring
                                If psdShapes.Contains(shp.Key) = False Then
                                    psdShapes.Add(shp.Key)
                                    Dim nwp As SdoShape = userShapes.Add(shp.ShapeType, -1, -1)
                                    nwp.Import(shp)
                                    nwp.LayerKey = InstDiagramConst.LayerKeys.Wire
                                    nwp.Refresh()
                                    shapeCollection.Add(nwp)
                                    Continue For
                                End If
                        End Select

                    End If

                    If pReg.IsContact(shp.RectRegion) Then
                        If shp.Tag IsNot Nothing Then
                            If TypeOf shp.Tag Is Comment Then
                                ' Only Comments owned by a different ERV kit are skipped. A
                                ' Comment owned by a Ventilator fails the TryCast and is kept.
                                Dim ventSys As ERVKit = TryCast(CType(shp.Tag, Comment).OwnerObject, ERVKit)
                                If ventSys IsNot Nothing AndAlso ventSys.Key <> ervItem.Key Then
                                    Continue For
                                End If
                            End If
                        End If
                        If psdShapes.Contains(shp.Key) = False Then
                            Dim co As Boolean = shp.LayerKey Mod 1000 = ReservedLayerKeys.ControlWiring

                            If co = True Then
                                If shp.ShapeType = SdoShapeTypes.テキスト Then
                                    If CType(shp, SdoTextShape).TextColor = SpgDrawingConfig.ControlWire_U3U4 Then
                                        Continue For
                                    End If
                                ElseIf shp.ShapeType = SdoShapeTypes.線分 Then
                                    If shp.LineColor = SpgDrawingConfig.ControlWire_U3U4 Then
                                        Continue For
                                    End If
                                End If
                            End If

                            psdShapes.Add(shp.Key)
                            Dim nwp As SdoShape = userShapes.Add(shp.ShapeType, -1, -1)
                            nwp.Import(shp)
                            nwp.LayerKey = InstDiagramConst.LayerKeys.Wire

                            If co = True Then
                                If shp.Tag IsNot Nothing Then
                                    If TypeOf shp.Tag Is InstDiagramViewOption Then
                                        Select Case CType(shp.Tag, InstDiagramViewOption)
                                            Case InstDiagramViewOption.DrawingOut
                                                nwp.LayerKey = InstDiagramConst.LayerKeys.TextTemp
                                            Case InstDiagramViewOption.ServiceReport
                                                nwp.LayerKey = InstDiagramConst.LayerKeys.RemoteController
                                        End Select
                                    Else
                                        If TypeOf shp.Tag Is RmcTagItem AndAlso CType(shp.Tag, RmcTagItem).InstdDiagramTag = InstDiagramViewOption.DrawingOut Then
                                            nwp.LayerKey = InstDiagramConst.LayerKeys.TextTemp
                                        End If
                                    End If
                                End If
                            End If

                            nwp.Refresh()
                            shapeCollection.Add(nwp)
                        End If
                    End If

                Next
            Next

        End If

    End Sub

    ''' <summary>
    ''' Shared CheckedChanged handler for the four wire checkboxes. Checking one box unchecks every
    ''' other checked box in _chkBoxes and enters 直角ポリライン mode on the Wire layer. Unchecking a box
    ''' returns to 選択 mode.
    ''' </summary>
    Private Sub StartWireAdd(sender As Object, e As System.EventArgs) Handles _abCheck.CheckedChanged, _uvCheck.CheckedChanged, _uhCheck.CheckedChanged, _rs485Check.CheckedChanged

        ' _eventCancel is True while this handler unchecks the other boxes. Their CheckedChanged
        ' events then return here at once, so an unchecked box does not switch the mode back to 選択
        ' after the new mode is set.
        If _eventCancel = True Then Return

        Dim cb As CheckBox = TryCast(sender, CheckBox)
        If cb Is Nothing Then Return

        If cb.Checked = True Then
            _eventCancel = True
            For Each chk As CheckBox In _chkBoxes
                If chk.Checked = True AndAlso chk IsNot cb Then
                    chk.Checked = False
                End If
            Next
            _eventCancel = False

            _sdoActivePage.ActiveLayerKey = InstDiagramConst.LayerKeys.Wire
            SetActionMode(SdoActionModes.直角ポリライン)

            ' WireKind is set last, from the checkbox and the current combo text.
            setWireKind(CType(sender, CheckBox))

        Else
            SetActionMode(SdoActionModes.選択)
        End If

    End Sub

    Private Sub _UhCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _UhCombo.SelectedIndexChanged
        ' The checkbox caption mirrors the combo choice. WireKind is re-derived only while the Uh
        ' checkbox is checked; otherwise the new text is read when the box is next checked.
        _uhCheck.Text = _UhCombo.SelectedItem.ToString
        If _uhCheck.Checked = True Then
            setWireKind(_uhCheck)
        End If
        Return
    End Sub

    Private Sub _UvCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _UvCombo.SelectedIndexChanged
        ' This is the Uv counterpart of the Uh combo handler.
        _uvCheck.Text = _UvCombo.SelectedItem.ToString
        If _uvCheck.Checked = True Then
            setWireKind(_uvCheck)
        End If
        Return
    End Sub

    ''' <summary>
    ''' Maps the checkbox, matched by Name, to WireKind. For Uh and Uv the combo text must equal one
    ''' of the three listed strings exactly. Any other text, or a checkbox not listed here, leaves
    ''' WireKind at its previous value.
    ''' </summary>
    Private Sub setWireKind(cb As CheckBox)
        Select Case cb.Name
            Case _rs485Check.Name
                WireKind = WireKinds.RS485
            Case _uhCheck.Name
                Select Case _UhCombo.Text
                    Case "Uh"
                        WireKind = WireKinds.Uh
                    Case "Uh(U3,U4)"
                        WireKind = WireKinds.UhU3U4
                    Case "U3,U4"
                        WireKind = WireKinds.U3U4
                End Select
            Case _uvCheck.Name
                Select Case _UvCombo.Text
                    Case "Uv"
                        WireKind = WireKinds.Uv
                    Case "Uv(U1,U2)"
                        WireKind = WireKinds.UvU1U2
                    Case "U1,U2"
                        WireKind = WireKinds.U1U2
                End Select
            Case _abCheck.Name
                WireKind = WireKinds.ABWire

        End Select
    End Sub


    ''' <summary>
    ''' Uses the same exclusive-checkbox logic as StartWireAdd, but the action mode comes from the
    ''' checkbox Tag, which must hold an SdoActionModes value. Drawing goes to the UserShape layer,
    ''' and a box without a Tag is ignored.
    ''' </summary>
    Private Sub StartUserShapeMode(sender As Object, e As System.EventArgs)
        If _eventCancel = True Then Return
        Dim cb As CheckBox = TryCast(sender, CheckBox)
        If cb Is Nothing OrElse cb.Tag Is Nothing Then Return

        Dim mode As SdoActionModes = CType(cb.Tag, SdoActionModes)
        If cb.Checked = True Then
            _eventCancel = True
            For Each chk As CheckBox In _chkBoxes
                If chk.Checked = True AndAlso chk IsNot cb Then
                    chk.Checked = False
                End If
            Next
            _eventCancel = False

            _sdoActivePage.ActiveLayerKey = InstDiagramConst.LayerKeys.UserShape
            SetActionMode(mode)

        Else
            SetActionMode(SdoActionModes.選択)
        End If
    End Sub

    ''' <summary>
    ''' Pipe version of StartWireAdd: it always draws GasPipe on the Wire layer and reads no combo.
    ''' </summary>
    Private Sub StartPipeAdd(sender As Object, e As System.EventArgs) Handles _pipeCheck.CheckedChanged

        If _eventCancel = True Then Return
        Dim cb As CheckBox = TryCast(sender, CheckBox)
        If cb Is Nothing Then Return

        If cb.Checked = True Then
            _eventCancel = True
            For Each chk As CheckBox In _chkBoxes
                If chk.Checked = True AndAlso chk IsNot cb Then
                    chk.Checked = False
                End If
            Next
            _eventCancel = False

            _sdoActivePage.ActiveLayerKey = InstDiagramConst.LayerKeys.Wire
            SetActionMode(SdoActionModes.直角ポリライン)
            WireKind = WireKinds.GasPipe
        Else
            SetActionMode(SdoActionModes.選択)
        End If

    End Sub

    ''' <summary>
    ''' Arms a drag only for a left-button press. Any other button disarms it, so a later move
    ''' cannot start a drag.
    ''' </summary>
    Private Sub _brunchBtn_MouseDown(sender As Object, e As MouseEventArgs) Handles _brunchBtn.MouseDown

        brunchDropStart = False
        If e.Button = Windows.Forms.MouseButtons.Left Then
            brunchDropStart = True
        End If

    End Sub

    Private Sub _brunchBtn_MouseMove(sender As Object, e As MouseEventArgs) Handles _brunchBtn.MouseMove

        ' A drag starts on the first move with the left button held after an armed press. If the
        ' branch image is missing, the handler returns before the flag is cleared, so the next
        ' move tries again while the button is held.
        If brunchDropStart = True Then
            If e.Button = Windows.Forms.MouseButtons.Left Then

                Dim img As System.Drawing.Image
                img = _doc.ImageManager.GetImage("tc_branch_Right")
                If img Is Nothing Then
                    Return
                End If

                ' The tool wrapper is pointed at this document, and at the active page if it has
                ' none yet, before drag mode starts.
                _sdoTool.doc = _doc
                If _sdoTool.ActivePage Is Nothing Then
                    _sdoTool.ActivePage = _sdoActivePage
                End If
                _sdoTool.SdoWrapperActionMode = InstDiagramConst.SdoWrapperActionModeKeys.Normal
                _sdoTool.StartDragDropMode(img)
                ' The drag runs only when the page reports the ToolBoxInput operation mode after
                ' StartDragDropMode. DoDragDrop blocks until the drop ends; after that, drag mode,
                ' the guide shape and the page drawing are reset.
                If _sdoActivePage.OperationModeCustomShapeUniqueName = "ToolBoxInput" Then
                    _brunchBtn.DoDragDrop(img, DragDropEffects.All)
                    _sdoTool.EndDragDropMode()
                    _sdoTool.ClearGuideShape()
                    _sdoActivePage.Draw()
                End If
            End If
        End If
        ' The flag is cleared after every attempt that got this far, whether or not a drag ran, so
        ' one press gives at most one drag.
        brunchDropStart = False

        Return
    End Sub

    Private Sub _legendBtn_MouseDown(sender As Object, e As MouseEventArgs) Handles _legendBtn.MouseDown
        ' Uses the same arming rule as the branch button.
        legendDropStart = False
        If e.Button = Windows.Forms.MouseButtons.Left Then
            legendDropStart = True
        End If
        Return
    End Sub

    Private Sub _legendBtn_MouseMove(sender As Object, e As MouseEventArgs) Handles _legendBtn.MouseMove
        If legendDropStart = True Then
            If e.Button = Windows.Forms.MouseButtons.Left Then

                ' The legend is the size legend for the selected AgeNumber. Its Details must be a
                ' two-dimensional array with at least one column; a 3 by 0 array, for example,
                ' returns without dragging and without clearing the flag.
                Dim ld As LegendDatas = GetSizeLegend(CType(_legendCombo.SelectedItem, AgeNumber))

                If Not (ld.Details.Rank = 2 AndAlso ld.Details.GetLength(1) > 0) Then
                    Return
                End If

                _sdoTool.doc = _doc
                If _sdoTool.ActivePage Is Nothing Then
                    _sdoTool.ActivePage = _sdoActivePage
                End If
                _sdoTool.SdoWrapperActionMode = InstDiagramConst.SdoWrapperActionModeKeys.Normal
                ' Follows the same drag sequence as the branch button, with the LegendDatas object
                ' as the drag data instead of an image.
                _sdoTool.StartDragDropMode(ld)
                If _sdoActivePage.OperationModeCustomShapeUniqueName = "ToolBoxInput" Then
                    _legendBtn.DoDragDrop(ld, DragDropEffects.All)
                    _sdoTool.EndDragDropMode()
                    _sdoTool.ClearGuideShape()
                    _sdoActivePage.Draw()
                End If
            End If
        End If
        legendDropStart = False
        Return
    End Sub

End Class
