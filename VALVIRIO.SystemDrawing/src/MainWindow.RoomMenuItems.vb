' Menu handlers that act on the shapes selected on the drawing page: they give rooms to indoor
' units, ventilators and ERV kits, give rooms to flow selectors, shutoff valves, PMV kits and leak
' detector interfaces or mark them unoccupied, and open the accessory dialog for an indoor unit.
' The room handlers read the target Room from the clicked menu item's Tag, and a missing Tag means
' "clear the room". Each handler changes model objects held by _activeSystem and then tells
' _sdoWrapper to refresh the result and error list. It then runs AfterEditProcedure and redraws
' _sdoActivePage, in that order.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing
Imports C1.C1Pdf
Imports C1.C1Report
Imports MELRERO.Common.UI.Legacy
Imports MELRERO.Common.TextFile
Imports MELRERO.Common.Drawing
Imports C1.Win.C1Command

Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

#Region "[private]"

#Region "Upper Grid"

#Region "Indoor"
    ''' <summary>
    ''' Gives the Tag's room to each selected indoor unit, ventilator and ERV kit, or clears their
    ''' room when the Tag is absent or is not a Room. Indoor units of LC or RAC systems are not
    ''' handled one by one; their systems are gathered and handled in the second loop.
    ''' </summary>
    Private Sub _roomToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim menu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

        Dim room As Room = Nothing

        If menu.Tag IsNot Nothing AndAlso TypeOf menu.Tag Is Room Then
            room = CType(menu.Tag, Room)
        End If

        ' Other selected shapes, for example pipes or outdoor units, are filtered out and left
        ' unchanged.
        Dim needsRefreshObjectTypes As New List(Of ObjectTypeKeys) From {ObjectTypeKeys.室内機, ObjectTypeKeys.全熱交換ユニット, ObjectTypeKeys.ERVKit}

        ' Ordering by ObjectType groups the results by kind, in the enum's value order, before the
        ' loop handles them.
        Dim sdos = From sdo In _sdoWrapper.ActivePage.Selection Where needsRefreshObjectTypes.Contains(GetObjectType(sdo.Tag)) Select ObjectType = GetObjectType(sdo.Tag), ObjectUnit = sdo.Tag Order By ObjectType

        Dim ius As New List(Of TubingSystem)

        ' floorElev stays 0 when there is no room or the room has no Floor, so underfloor units
        ' with automatic elevation are then set to 0, as when the room is cleared.
        Dim floorElev As Decimal = 0
        If room IsNot Nothing AndAlso room.Floor IsNot Nothing Then
            floorElev = room.Floor.Elevation
        End If

        For Each result In sdos
            Select Case result.ObjectType
                Case ObjectTypeKeys.室内機
                    Dim iu As IndoorUnit = CType(result.ObjectUnit, IndoorUnit)
                    Dim sys As TubingSystem = iu.TubingSystem

                    ' LC and RAC units are deferred: their system goes into ius, once only because
                    ' of the Contains check. So a system with three selected units is handled
                    ' once, and none of its units get the accessory pruning, R32 refresh or
                    ' leak-detector step below.
                    If sys.IsLC OrElse sys.IsRAC Then
                        If Not ius.Contains(sys) Then
                            ius.Add(sys)
                        End If
                    ElseIf room Is Nothing Then
                        ' Clearing the room also zeroes all three required loads, so the unit no
                        ' longer carries the room's loads.
                        iu.Room = Nothing
                        iu.RequiredCooling = 0
                        iu.RequiredSensible = 0
                        iu.RequiredHeating = 0

                        ' Only units on underfloor tubing systems with automatic elevation follow
                        ' the floor; units with a manual elevation keep theirs.
                        If iu.TubingSystem.FloorStructure = FloorStructureKey.Underfloor AndAlso iu.IsAutomaticElevation Then
                            iu.Elevation = 0
                        End If

                    Else
                        iu.Room = room
                        ' The required loads are set from the room's cooling, sensible and heating
                        ' loads as they stand at the click.
                        iu.RequiredCooling = room.LoadCooling
                        iu.RequiredSensible = room.LoadSensible
                        iu.RequiredHeating = room.LoadHeating

                        '一つするだけでもやる必要が無い場合
                        If Not _activeSystem.NeedCheckEN378Safety(iu.Room) Then
                            ' When the new room needs no EN378 check, leak detector, leak detector
                            ' interface and battery kit accessories are checked again with
                            ' CheckLeakDetectorOption(False, False), and those that fail are
                            ' removed. The loop runs backwards so RemoveAt does not shift the
                            ' indices still to be visited: with Count 3 it visits 2, 1, 0, and
                            ' removing index 2 leaves 0 and 1 in place.
                            Dim ii As Integer
                            For ii = iu.Accessories.Count - 1 To 0 Step -1
                                Dim acc As FixedIndoorUnit_Option = iu.Accessories(ii)
                                If acc.IsLeakDetector OrElse acc.IsLeakDetectorInterface OrElse acc.IsBatteryKit Then
                                    If Not acc.CheckLeakDetectorOption(False, False) Then
                                        iu.Accessories.RemoveAt(ii)
                                    End If
                                End If
                            Next
                        End If


                        ' This runs after the pruning, so the R32 data is rebuilt against the
                        ' accessories that remain on the unit.
                        iu.Room.RefreshR32Info(iu.TubingSystem, False, Nothing)

                        If iu.TubingSystem.FloorStructure = FloorStructureKey.Underfloor AndAlso iu.IsAutomaticElevation Then
                            iu.Elevation = floorElev
                        End If

                        ' The check uses the state after pruning, so a unit whose leak detector
                        ' was just removed also takes this call with False.
                        If Not iu.HasLeakDetector Then
                            _activeSystem.AutoRoomWithin710mofLD(iu, False)
                        End If

                    End If

                Case ObjectTypeKeys.全熱交換ユニット
                    Dim venUnit As Ventilator = CType(result.ObjectUnit, Ventilator)
                    ' Ventilators and ERV kits only take the room, or Nothing; their loads and
                    ' elevation are not touched.
                    venUnit.Room = room

                Case ObjectTypeKeys.ERVKit
                    Dim ervUnit As ERVKit = CType(result.ObjectUnit, ERVKit)
                    ervUnit.Room = room

            End Select

        Next

        'IU弄ってる場合、制御も弄る必要あり
        For Each iuSys As TubingSystem In ius
            ' Every indoor unit of the gathered system gets the room and loads, including units
            ' that were not selected. This keeps a whole LC or RAC system on one room.
            For Each iu As IndoorUnit In iuSys.IndoorUnits
                If room Is Nothing Then
                    iu.Room = Nothing
                    iu.RequiredCooling = 0
                    iu.RequiredSensible = 0
                    iu.RequiredHeating = 0
                    If iu.TubingSystem.FloorStructure = FloorStructureKey.Underfloor AndAlso iu.IsAutomaticElevation Then
                        iu.Elevation = 0
                    End If
                Else
                    iu.Room = room
                    iu.RequiredCooling = room.LoadCooling
                    iu.RequiredSensible = room.LoadSensible
                    iu.RequiredHeating = room.LoadHeating
                    If iu.TubingSystem.FloorStructure = FloorStructureKey.Underfloor AndAlso iu.IsAutomaticElevation Then
                        iu.Elevation = floorElev
                    End If
                End If
            Next
        Next

        ' The same refresh sequence ends each handler in this file. Here it runs even when nothing
        ' in the selection matched.
        _sdoWrapper.SetRefreshFlg_Result(True)
        _sdoWrapper.SetRefreshFlg_ErrorList(True)
        _sdoWrapper.AfterEditProcedure(False)
        _sdoActivePage.Draw()

    End Sub

    ''' <summary>
    ''' Gives the Tag's room to one accessory-type object, or clears it. The object is a flow
    ''' selector, shutoff valve, PMV kit or leak detector interface that is selected either directly
    ''' or through a selected text comment it owns.
    ''' </summary>
    Private Sub _accessoriesRoomToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)

        Dim room As Room = Nothing
        If menu.Tag IsNot Nothing AndAlso TypeOf menu.Tag Is Room Then
            room = DirectCast(menu.Tag, Room)
        End If

        Dim targetUnit As Object = Nothing
        ' Exit For inside the nested Select leaves the For Each, so the first matching shape in
        ' the selection wins. A text comment whose owner is some other type is skipped and the
        ' search goes on.
        For Each sd As Belnedex.DrawingObjects.SdoShape In Me._sdoActivePage.Selection
            Dim ot As ObjectTypeKeys = GetObjectType(sd.Tag)
            Select Case ot
                Case ObjectTypeKeys.電磁弁, ObjectTypeKeys.PMVキット, ObjectTypeKeys.シャットオフバルブ
                    targetUnit = sd.Tag
                    Exit For
                Case ObjectTypeKeys.LeakDetectorIF
                    targetUnit = sd.Tag
                    Exit For
                Case ObjectTypeKeys.テキスト
                    Dim comment As Comment = TryCast(sd.Tag, Comment)
                    If comment IsNot Nothing Then
                        Dim commentOt As ObjectTypeKeys = GetObjectType(comment.OwnerObject)
                        Select Case commentOt
                            Case ObjectTypeKeys.電磁弁, ObjectTypeKeys.PMVキット, ObjectTypeKeys.シャットオフバルブ
                                targetUnit = comment.OwnerObject
                                Exit For
                            Case ObjectTypeKeys.LeakDetectorIF
                                targetUnit = comment.OwnerObject
                                Exit For
                        End Select
                    End If
            End Select
        Next

        ' When no matching object is selected, nothing changes and no refresh runs.
        If targetUnit IsNot Nothing Then
            Dim fs As FlowSelector = Nothing
            Dim sv As ShutoffValve = Nothing

            Select Case GetObjectType(targetUnit)
                Case ObjectTypeKeys.電磁弁
                    fs = DirectCast(targetUnit, FlowSelector)
                    If room IsNot Nothing Then
                        fs.Room = room
                    Else
                        ' Clearing the room also drops its room-name label. The label's shape
                        ' comes off the page and its comment comes out of the system's Comments,
                        ' but only while that key is still registered. The reference is set to
                        ' Nothing in every case.
                        fs.Room = Nothing
                        If fs.RoomNameText IsNot Nothing Then
                            If _activeSystem.Comments.Contains(fs.RoomNameText.Key) Then
                                If _sdoActivePage.Shapes.Contains(fs.RoomNameText.Shape) Then
                                    _sdoActivePage.Shapes.Remove(fs.RoomNameText.Shape, True)
                                End If

                                If _activeSystem.Comments.Contains(fs.RoomNameText.Key) Then
                                    _activeSystem.Comments.Remove(fs.RoomNameText.Key)
                                End If
                            End If
                            fs.RoomNameText = Nothing
                        End If
                    End If

                    ' The check runs on the room just set, or on Nothing. Detectors that fail
                    ' CheckLeakDetectorOption(False, True) are removed, walking backwards so the
                    ' removals keep the indices still to be visited in place.
                    If Not _activeSystem.NeedCheckEN378Safety(fs.Room) Then
                        Dim ii As Integer
                        For ii = fs.LeakDetectors.Count - 1 To 0 Step -1
                            If Not fs.LeakDetectors(ii).CheckLeakDetectorOption(False, True) Then
                                fs.LeakDetectors.RemoveAt(ii)
                            End If
                        Next
                    End If

                    ' Any explicit room choice, including clearing, resets the unoccupied flag, so
                    ' "no room set" stays distinct from "unoccupied room".
                    fs.RoomUnoccupied = False
                Case ObjectTypeKeys.シャットオフバルブ
                    sv = DirectCast(targetUnit, ShutoffValve)
                    If room IsNot Nothing Then
                        sv.Room = room
                    Else
                        sv.Room = Nothing
                        If sv.RoomNameText IsNot Nothing Then
                            If _activeSystem.Comments.Contains(sv.RoomNameText.Key) Then
                                If _sdoActivePage.Shapes.Contains(sv.RoomNameText.Shape) Then
                                    _sdoActivePage.Shapes.Remove(sv.RoomNameText.Shape, True)
                                End If

                                If _activeSystem.Comments.Contains(sv.RoomNameText.Key) Then
                                    _activeSystem.Comments.Remove(sv.RoomNameText.Key)
                                End If
                            End If
                            sv.RoomNameText = Nothing
                        End If
                    End If


                    If Not _activeSystem.NeedCheckEN378Safety(sv.Room) Then
                        Dim ii As Integer
                        For ii = sv.LeakDetectors.Count - 1 To 0 Step -1
                            If Not sv.LeakDetectors(ii).CheckLeakDetectorOption(False, True) Then
                                sv.LeakDetectors.RemoveAt(ii)
                            End If
                        Next
                    End If

                    sv.RoomUnoccupied = False
                Case ObjectTypeKeys.PMVキット
                    ' A PMV kit keeps no room of its own; the room and unoccupied flag go onto its
                    ' owning indoor unit through PMVRoom and PMVRoomUnoccupied.
                    Dim iu As IndoorUnit = CType(targetUnit, PmvKit).OwnerIndoorUnit
                    If room IsNot Nothing Then
                        iu.PMVRoom = room
                    Else
                        iu.PMVRoom = Nothing
                    End If
                    iu.PMVRoomUnoccupied = False
                Case ObjectTypeKeys.LeakDetectorIF
                    ' For a leak detector interface only the room and flag change; there is no
                    ' label removal or detector pruning.
                    Dim leaf As LeakDetectorIF = CType(targetUnit, LeakDetectorIF)
                    If room IsNot Nothing Then
                        leaf.Room = room
                    Else
                        leaf.Room = Nothing
                    End If
                    leaf.RoomUnoccupied = False
                ' targetUnit only ever holds one of the four types above, so this branch returns
                ' without the refresh.
                Case Else
                    Exit Sub
            End Select

            _sdoWrapper.SetRefreshFlg_Result(True)
            _sdoWrapper.SetRefreshFlg_ErrorList(True)
            _sdoWrapper.AfterEditProcedure(False)
            _sdoActivePage.Draw()

        End If

    End Sub

    ''' <summary>
    ''' Marks the one selected accessory-type object as being in an unoccupied room. It finds the
    ''' target the same way as the room handler above, clears any room and room-name label, checks
    ''' detectors again and sets the unoccupied flag to True.
    ''' </summary>
    Private Sub _unoccupiedRoomToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim targetUnit As Object = Nothing
        For Each sd As Belnedex.DrawingObjects.SdoShape In _sdoActivePage.Selection
            Dim ot As ObjectTypeKeys = GetObjectType(sd.Tag)
            Select Case ot
                Case ObjectTypeKeys.電磁弁, ObjectTypeKeys.PMVキット, ObjectTypeKeys.シャットオフバルブ
                    targetUnit = sd.Tag
                    Exit For
                Case ObjectTypeKeys.LeakDetectorIF
                    targetUnit = sd.Tag
                    Exit For
                Case ObjectTypeKeys.テキスト
                    Dim comment As Comment = TryCast(sd.Tag, Comment)
                    If comment IsNot Nothing Then
                        Dim commentOt As ObjectTypeKeys = GetObjectType(comment.OwnerObject)
                        Select Case commentOt
                            Case ObjectTypeKeys.電磁弁, ObjectTypeKeys.PMVキット, ObjectTypeKeys.シャットオフバルブ
                                targetUnit = comment.OwnerObject
                                Exit For
                            Case ObjectTypeKeys.LeakDetectorIF
                                targetUnit = comment.OwnerObject
                                Exit For
                        End Select
                    End If
            End Select

        Next

        If targetUnit IsNot Nothing Then
            Dim fs As FlowSelector = Nothing
            Dim sv As ShutoffValve = Nothing

            Select Case GetObjectType(targetUnit)
                Case ObjectTypeKeys.電磁弁
                    fs = DirectCast(targetUnit, FlowSelector)

                    fs.Room = Nothing
                    If fs.RoomNameText IsNot Nothing Then
                        If _activeSystem.Comments.Contains(fs.RoomNameText.Key) Then
                            If _sdoActivePage.Shapes.Contains(fs.RoomNameText.Shape) Then
                                _sdoActivePage.Shapes.Remove(fs.RoomNameText.Shape, True)
                            End If
                            If _activeSystem.Comments.Contains(fs.RoomNameText.Key) Then
                                _activeSystem.Comments.Remove(fs.RoomNameText.Key)
                            End If
                        End If
                        fs.RoomNameText = Nothing
                    End If
                    ' The room was cleared just above, so NeedCheckEN378Safety is always given
                    ' Nothing here.
                    If Not _activeSystem.NeedCheckEN378Safety(fs.Room) Then
                        Dim ii As Integer
                        For ii = fs.LeakDetectors.Count - 1 To 0 Step -1
                            If Not fs.LeakDetectors(ii).CheckLeakDetectorOption(False, True) Then
                                fs.LeakDetectors.RemoveAt(ii)
                            End If
                        Next
                    End If

                    ' The room is cleared before the flag is set, so the object never holds both a
                    ' room and the unoccupied mark.
                    fs.RoomUnoccupied = True

                Case ObjectTypeKeys.シャットオフバルブ
                    sv = DirectCast(targetUnit, ShutoffValve)

                    sv.Room = Nothing
                    If sv.RoomNameText IsNot Nothing Then
                        If _activeSystem.Comments.Contains(sv.RoomNameText.Key) Then
                            If _sdoActivePage.Shapes.Contains(sv.RoomNameText.Shape) Then
                                _sdoActivePage.Shapes.Remove(sv.RoomNameText.Shape, True)
                            End If

                            If _activeSystem.Comments.Contains(sv.RoomNameText.Key) Then
                                _activeSystem.Comments.Remove(sv.RoomNameText.Key)
                            End If
                        End If
                        sv.RoomNameText = Nothing
                    End If

                    If Not _activeSystem.NeedCheckEN378Safety(sv.Room) Then
                        Dim ii As Integer
                        For ii = sv.LeakDetectors.Count - 1 To 0 Step -1
                            If Not sv.LeakDetectors(ii).CheckLeakDetectorOption(False, True) Then
                                sv.LeakDetectors.RemoveAt(ii)
                            End If
                        Next
                    End If

                    sv.RoomUnoccupied = True

                Case ObjectTypeKeys.PMVキット
                    Dim iu As IndoorUnit = CType(targetUnit, PmvKit).OwnerIndoorUnit

                    iu.PMVRoom = Nothing
                    ' The unoccupied mark for a PMV kit lives on its owning indoor unit, as in the
                    ' room handler.
                    iu.PMVRoomUnoccupied = True
                Case ObjectTypeKeys.LeakDetectorIF
                    Dim leaf As LeakDetectorIF = CType(targetUnit, LeakDetectorIF)
                    leaf.Room = Nothing
                    leaf.RoomUnoccupied = True
                Case Else
                    Exit Sub
            End Select

            _sdoWrapper.SetRefreshFlg_Result(True)
            _sdoWrapper.SetRefreshFlg_ErrorList(True)
            _sdoWrapper.AfterEditProcedure(False)
            _sdoActivePage.Draw()


        End If

    End Sub

#End Region

#Region "Outdoor"

    ''' <summary>
    ''' Opens the accessory dialog for a selected indoor unit. On OK it rebuilds the accessory grid
    ''' and then, as the system needs, the control wiring, leak-detector rooms and remote
    ''' controllers.
    ''' </summary>
    Private Sub _accessoriesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _accessoriesToolStripMenuItem.Click
        Dim firstIndoorUnit As New IndoorUnit
        Dim sdo As Belnedex.DrawingObjects.SdoShape = Nothing
        ' The loop has no Exit For, so the last indoor-unit image in the selection is used. At
        ' least one must be selected, because sdo.Tag is read without a check below.
        For Each sd As Belnedex.DrawingObjects.SdoShape In _sdoActivePage.Selection
            If sd.ShapeType = Belnedex.DrawingObjects.SdoShapeTypes.イメージ AndAlso GetObjectType(sd.Tag) = ObjectTypeKeys.室内機 Then
                sdo = sd
            End If
        Next
        firstIndoorUnit = DirectCast(sdo.Tag, IndoorUnit)

        ' The dialog gets the unit, its master from Master(False), and whether the unit's current
        ' room needs an EN378 check.
        Dim ad As New UnitAccessorieDialog(_root, firstIndoorUnit, firstIndoorUnit.Master(False), Me._activeSystem.NeedCheckEN378Safety(firstIndoorUnit.Room), -1) With {.StartPosition = FormStartPosition.CenterParent}
        If ad.ShowDialog(_root.MainWindow) = DialogResult.OK Then
            'データの更新
            AccessoriesCreator.RefreshSystemInformation(_activeSystem, _root.MainWindow._accessoriesFlexGrid, sdo)

            ' LC systems have their control wiring laid out again, since accessory changes can
            ' affect it.
            If _activeSystem.IsLC = True Then
                _activeSystem.AutoControlWiring()
            End If

            ' For R32 VRF systems the 710 m leak-detector room step runs with True when the unit
            ' now has a leak detector and False when it does not. Only this branch runs the full
            ' refresh and redraw.
            If _activeSystem.IsR32VRF Then
                If firstIndoorUnit.HasLeakDetector Then
                    _activeSystem.AutoRoomWithin710mofLD(firstIndoorUnit, True)
                Else
                    _activeSystem.AutoRoomWithin710mofLD(firstIndoorUnit, False)
                End If

                _sdoWrapper.SetRefreshFlg_Result(True)
                _sdoWrapper.SetRefreshFlg_ErrorList(True)
                _sdoWrapper.AfterEditProcedure(False)
                _sdoActivePage.Draw()
            End If
            ' This runs after any OK, after the R32 step, whatever the system type.
            firstIndoorUnit.CheckRemoteControllers()
        End If

    End Sub

#End Region

#End Region

#End Region

#Region "[protected]"


#End Region

#Region "[friend]"

#End Region

End Class
