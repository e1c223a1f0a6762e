Imports Belnedex.DrawingObjects

''' <summary>
''' Units on the drawing of a drag-and-drop project: dropped from the tool box, then selected,
''' moved, rotated, deleted, cut, copied, pasted, undone and redone as a user does it with the
''' mouse, the unit context menu and the ribbon's Edit group; the context menu's dialogs.
''' </summary>
<Collection("program")>
Public Class UnitTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
        ' The new project dialog is accepted as it opens; the start link then builds the system.
        _program.NewDragAndDropProject()
    End Sub

    ''' <summary>File ▸ Close, answering No to the save question.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    Private ReadOnly Property System As TubingSystem
        Get
            Return _program.Control(Of TubingSystem)("_activeSystem")
        End Get
    End Property

    Private Function IndoorUnit() As IndoorUnit
        Return System.IndoorUnits.Cast(Of IndoorUnit)().First()
    End Function

    ''' <summary>
    ''' Drags the tool box item whose tag is a <typeparamref name="T"/> onto client point (x, y) of
    ''' the drawing: the list's drag start (its click handler), then the drop on the page window,
    ''' then what the list does when DoDragDrop returns.
    ''' </summary>
    Private Sub Drop(Of T)(x As Integer, y As Integer)
        _program.Drop(x, y, "_unitListView", Function(tag) TypeOf tag Is T)
    End Sub

    Private Sub Mouse(onMethod As String, button As MouseButtons, pt As Point)
        ProgramUnderTest.Raise(_program.Page.WindowClient, onMethod, New MouseEventArgs(button, 1, pt.X, pt.Y, 0))
    End Sub

    Private Sub Ribbon(name As String)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)(name).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Ends the page's paste mode with Escape, as a user does after placing the copies.</summary>
    Private Sub Escape()
        ProgramUnderTest.Raise(_program.Page.WindowClient, "OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Escape))
    End Sub

    ''' <summary>Runs <paramref name="action"/> on the next modal dialog shown, from its message loop.</summary>
    Private Shared Sub OnDialog(action As Action(Of Form))
        ProgramUnderTest.WhenShown(Function(f) f.Modal, action)
    End Sub

    <Fact>
    Public Sub UnitsDroppedFromTheToolBoxJoinTheSystemWhereTheyAreDropped()
        Drop(Of FixedOutdoorUnit)(200, 100)
        Drop(Of FixedIndoorUnit)(450, 300)
        Dim ou As OutdoorUnit = System.OutdoorUnits.Cast(Of OutdoorUnit)().Single()
        Dim iu = IndoorUnit()
        Assert.Single(System.IndoorUnits)
        ' Each unit stands on the unit layer where the drop guide shows it: the centre of the block it was dropped on.
        Dim guide = GlobalModule.GetBlockCenter(_program.Page.ScreenDevice.GetWorldPoint(450, 300))
        Assert.Equal({guide.X, guide.Y}, {iu.Shape.Pin.X, iu.Shape.Pin.Y})
        Assert.NotEqual(ou.Shape.Pin.Y, iu.Shape.Pin.Y)
        Assert.All({CType(ou.Shape, SdoShape), iu.Shape}, Sub(s) Assert.Equal(CInt(ReservedLayerKeys.Unit), s.LayerKey))
        Assert.Same(iu, iu.Shape.Tag)
        ' Each unit's first capacity line stands under its model line, not over it.
        Dim box = Function(owner As Object, status As CommentStatusKeys) System.Comments.Cast(Of Comment)().Single(Function(c) c.OwnerObject Is owner AndAlso c.Status = status).Shape.RectRegion
        Assert.InRange(box(ou, CommentStatusKeys.OU_CorrectedCooling).Y2, Double.MinValue, box(ou, CommentStatusKeys.OU_ModelNumber).Y1 + 0.001)
        Assert.InRange(box(iu, CommentStatusKeys.IU_CorrectedCooling).Y2, Double.MinValue, box(iu, CommentStatusKeys.IU_ModelNumber).Y1 + 0.001)
        Assert.True(_program.Page.CanUndo)
    End Sub

    ''' <summary>
    ''' An indoor unit dropped level with the outdoor unit on its left, no unit on the outdoor unit's right: it joins the
    ''' system with its control wiring (the wiring drawn on the drop looked for a unit on the right, then one left of the
    ''' indoor unit, and failed).
    ''' </summary>
    <Fact>
    Public Sub IndoorUnitDroppedLevelWithTheOutdoorUnitOnItsLeftIsWired()
        Drop(Of FixedOutdoorUnit)(600, 300)
        Drop(Of FixedIndoorUnit)(300, 300)
        Assert.Equal(System.OutdoorUnits.Cast(Of OutdoorUnit)().Single().Shape.Pin.Y, IndoorUnit().Shape.Pin.Y)
        Assert.NotEmpty(System.ControlWires)
    End Sub

    <Fact>
    Public Sub SelectedUnitMovesRotatesAndIsDeletedFromItsContextMenu()
        Drop(Of FixedIndoorUnit)(200, 300)
        Dim iu = IndoorUnit()
        Dim shape As SdoShape = iu.Shape
        Dim x = shape.Pin.X

        Dim start = _program.Middle(shape)
        _program.ClickPage(start)
        Assert.Same(shape, _program.Page.Selection.Cast(Of SdoShape)().Single())
        Mouse("OnMouseDown", MouseButtons.Left, start)
        For i = 1 To 10
            Mouse("OnMouseMove", MouseButtons.Left, New Point(start.X + i * 20, start.Y))
        Next
        Mouse("OnMouseUp", MouseButtons.Left, New Point(start.X + 200, start.Y))
        Assert.True(shape.Pin.X > x)

        Assert.Contains("_RotationToolStripMenuItem", _program.RightClick(shape))
        _program.MenuItem("_RotationLeft90ToolStripMenuItem")
        Assert.Equal(90, iu.RotateAngle)
        Assert.Equal(90.0, shape.Angle)

        Assert.Contains("_deleteMenuItem", _program.RightClick(shape))
        _program.MenuItem("_deleteMenuItem")
        Assert.Empty(System.IndoorUnits)
        Assert.False(_program.Page.Shapes.Contains(shape))
    End Sub

    <Fact>
    Public Sub UndoAfterDeleteRestoresTheUnitAndRedoDeletesItAgain()
        Drop(Of FixedIndoorUnit)(200, 300)
        Dim key = IndoorUnit().Key
        _program.RightClick(IndoorUnit().Shape)
        _program.MenuItem("_deleteMenuItem")
        Assert.Empty(System.IndoorUnits)
        Ribbon("_undoRibbonButton")
        Assert.Equal(key, IndoorUnit().Key)
        Assert.True(_program.Page.Shapes.Contains(IndoorUnit().Shape))
        Ribbon("_redoRibbonButton")
        Assert.Empty(System.IndoorUnits)

        ' An outdoor unit comes back too (the page's adding handler took it out of what the undo adds).
        Drop(Of FixedOutdoorUnit)(200, 100)
        Dim ou = System.OutdoorUnits.Cast(Of OutdoorUnit)().Single()
        _program.RightClick(ou.Shape)
        _program.MenuItem("_deleteMenuItem")
        Assert.Empty(System.OutdoorUnits)
        Ribbon("_undoRibbonButton")
        Dim back = System.OutdoorUnits.Cast(Of OutdoorUnit)().Single()
        Assert.Equal(ou.Key, back.Key)
        Assert.Same(ou.Master, back.Master)
        Assert.True(_program.Page.Shapes.Contains(back.Shape))
        Ribbon("_redoRibbonButton")
        Assert.Empty(System.OutdoorUnits)

        ' A rubber band around a unit and its labels: Redo deletes them again and the history stays (the label
        ' group, left on the page by the delete and so in its undo step, was dropped when Undo brought it back,
        ' and Redo stopped at its key).
        Drop(Of FixedIndoorUnit)(200, 300)
        Dim m = _program.Middle(IndoorUnit().Shape)
        Mouse("OnMouseDown", MouseButtons.Left, m + New Size(200, 120))
        For Each pt In {m, m - New Size(80, 140)}
            Mouse("OnMouseMove", MouseButtons.Left, pt)
        Next
        Mouse("OnMouseUp", MouseButtons.Left, m - New Size(80, 140))
        Assert.Contains(_program.Page.Selection.Cast(Of SdoShape)(), Function(s) s.ShapeType = SdoShapeTypes.グループ AndAlso TypeOf s.Tag Is Comment)
        Ribbon("_deleteRibbonButton")
        Ribbon("_undoRibbonButton")
        Assert.Single(System.IndoorUnits)
        Ribbon("_redoRibbonButton")
        Assert.Empty(System.IndoorUnits)
        Assert.True(_program.Page.CanUndo)
    End Sub

    <Fact>
    Public Sub PastedCopyIsANewUnitWithANewKeyAndUndoTakesItAway()
        Drop(Of FixedIndoorUnit)(200, 300)
        Dim original = IndoorUnit()
        _program.ClickPage(_program.Middle(original.Shape))
        Ribbon("_copyRibbonButton")
        Ribbon("_pasteRibbonButton")
        _program.ClickPage(_program.Middle(original.Shape))
        Assert.Single(System.IndoorUnits)
        ' Beside it the copy would stand on its cell centre across the original's edge: refused too.
        _program.ClickPage(_program.Middle(original.Shape) + New Size(60, 0))
        Assert.Single(System.IndoorUnits)
        _program.ClickPage(New Point(450, 300))
        Escape()
        Assert.Equal(2, System.IndoorUnits.Count)
        Dim copy = System.IndoorUnits.Cast(Of IndoorUnit)().Single(Function(u) u IsNot original)
        Assert.NotEqual(original.Key, copy.Key)
        ' The copy is the system's second unit (its unit number in address lists), not a second first.
        Assert.Equal({1, 2}, {original.Order, copy.Order})
        Assert.Same(original.Master(False), copy.Master(False))
        Assert.Same(copy, copy.Shape.Tag)
        Assert.NotEqual(original.Shape.Pin.X, copy.Shape.Pin.X)
        ' The copy gets its labels.
        Assert.True(_program.Page.Shapes.Contains(System.Comments.Cast(Of Comment)().Single(Function(c) c.OwnerObject Is copy AndAlso c.Status = CommentStatusKeys.IU_ModelNumber).Shape))
        Ribbon("_undoRibbonButton")
        Assert.Same(original, Assert.Single(System.IndoorUnits))
        Ribbon("_redoRibbonButton")
        Assert.Equal(2, System.IndoorUnits.Count)
    End Sub

    ''' <summary>
    ''' With the numbering of pasted indoor units on, a copy of a unit named with a number too long for an Integer is pasted
    ''' (the paste stopped: reading the name's digits one by one ran past its start).
    ''' </summary>
    <Fact>
    Public Sub PastedCopyOfAUnitNamedWithALongNumberIsPasted()
        Dim config = _program.AppConfig
        Dim wasOn = config.AutoNumberIU
        Try
            config.AutoNumberIU = True
            Drop(Of FixedOutdoorUnit)(200, 100)
            Drop(Of FixedIndoorUnit)(200, 300)
            Dim original = IndoorUnit()
            _program.RightClick(original.Shape)
            OnDialog(Sub(dialog)
                         ProgramUnderTest.Field(Of TextBox)(dialog, "_iuNameTextBox").Text = "12345678901"
                         ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                     End Sub)
            _program.MenuItem("_propertyMenuItem")
            Assert.Equal("12345678901", original.UnitName)
            _program.ClickPage(_program.Middle(original.Shape))
            Ribbon("_copyRibbonButton")
            Ribbon("_pasteRibbonButton")
            _program.ClickPage(New Point(450, 300))
            Escape()
            Dim copy = Assert.Single(System.IndoorUnits.Cast(Of IndoorUnit)(), Function(u) u IsNot original)
            Assert.StartsWith("1", copy.UnitName)
        Finally
            config.AutoNumberIU = wasOn
        End Try
    End Sub

    ''' <summary>A copied header branch kit pasted onto an indoor unit is refused with a message that says why (it was empty).</summary>
    <Fact>
    Public Sub HeaderBranchKitPastedOntoAUnitIsRefusedWithItsReason()
        Drop(Of FixedIndoorUnit)(450, 500)
        _program.Drop(150, 300, "_accessoryListView", Function(tag) TypeOf tag Is FixedHeaderBranch)
        _program.ClickPage(_program.Middle(System.HeaderJoints.Cast(Of HeaderJoint)().First().Shape))
        Ribbon("_copyRibbonButton")
        Ribbon("_pasteRibbonButton")
        Dim text As String = Nothing
        ProgramUnderTest.Answer("OK", Sub(box) text = ProgramUnderTest.Field(Of String)(box, "msgbox_text"))
        _program.ClickPage(_program.Middle(IndoorUnit().Shape))
        Escape()
        Assert.Single(System.HeaderJoints)
        Assert.False(String.IsNullOrEmpty(text))
    End Sub

    <Fact>
    Public Sub CutUnitCanBePastedBack()
        Drop(Of FixedIndoorUnit)(200, 300)
        Dim master = IndoorUnit().Master(False)
        _program.ClickPage(_program.Middle(IndoorUnit().Shape))
        Ribbon("_cutRibbonButton")
        Assert.Empty(System.IndoorUnits)
        Ribbon("_pasteRibbonButton")
        _program.ClickPage(New Point(300, 300))
        Escape()
        Assert.Same(master, IndoorUnit().Master(False))
        Assert.True(_program.Page.Shapes.Contains(IndoorUnit().Shape))
    End Sub
    <Fact>
    Public Sub UnitContextMenuOpensThePropertyAndAccessoryDialogsAndSetsTheRoom()
        Drop(Of FixedOutdoorUnit)(200, 100)
        Drop(Of FixedIndoorUnit)(200, 300)
        Dim iu = IndoorUnit()
        Dim room = System.Rooms.Add()
        room.RoomName = "Office"

        Assert.Equal({"_deleteMenuItem", "_toolStripSeparator2", "_roomToolStripMenuItem", "_RotationToolStripMenuItem", "_accessoriesToolStripMenuItem", "_propertyMenuItem"}, _program.RightClick(iu.Shape))
        OnDialog(Sub(dialog)
                     Assert.IsType(Of IndoorUnitProperty)(dialog)
                     ProgramUnderTest.Field(Of TextBox)(dialog, "_iuNameTextBox").Text = "IU Office"
                     ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                 End Sub)
        _program.MenuItem("_propertyMenuItem")
        Assert.Equal("IU Office", iu.UnitName)

        _program.RightClick(iu.Shape)
        OnDialog(Sub(dialog)
                     Dim grid = ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_accGrid")
                     Dim row = Enumerable.Range(1, grid.Rows.Count - 1).First(Function(r) TypeOf grid.GetUserData(r, 0) Is FixedIndoorUnit_Option)
                     ' Ticked as a user does: a click on the middle of the 13-pixel box the check
                     ' cell (also the tree column) shows, which must lie inside that cell.
                     Dim cell = grid.GetCellRect(row, 0)
                     Dim y = cell.Top + cell.Height \ 2
                     Dim x = Enumerable.Range(cell.Left, cell.Width).First(Function(px) grid.HitTest(px, y).Type = C1.Win.C1FlexGrid.HitTestTypeEnum.Checkbox) + 6
                     For Each m In {"OnMouseDown", "OnMouseUp"}
                         ProgramUnderTest.Raise(grid, m, New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
                     Next
                     ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                 End Sub)
        _program.MenuItem("_accessoriesToolStripMenuItem")
        Assert.Equal("DP-1", Assert.Single(iu.Accessories).ModelNumber)

        _program.RightClick(iu.Shape)
        Dim rooms = _program.Control(Of ToolStripMenuItem)("_roomToolStripMenuItem").DropDownItems
        rooms.Cast(Of ToolStripItem)().Single(Function(i) i.Tag Is room).PerformClick()
        Assert.Same(room, iu.Room)

        Dim ou As OutdoorUnit = System.OutdoorUnits.Cast(Of OutdoorUnit)().Single()
        Assert.Equal({"_deleteMenuItem", "_toolStripSeparator2", "_propertyMenuItem"}, _program.RightClick(ou.Shape))
        OnDialog(Sub(dialog)
                     Assert.IsType(Of OutdoorUnitProperty)(dialog)
                     ProgramUnderTest.Field(Of TextBox)(dialog, "_outdoornameTextbox").Text = "Roof"
                     ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                 End Sub)
        _program.MenuItem("_propertyMenuItem")
        Assert.Equal("Roof", ou.DrawingNumber)
        ' A name typed and cancelled is not kept.
        _program.RightClick(ou.Shape)
        OnDialog(Sub(dialog)
                     ProgramUnderTest.Field(Of TextBox)(dialog, "_outdoornameTextbox").Text = "Basement"
                     ProgramUnderTest.Field(Of Button)(dialog, "_cancelButton").PerformClick()
                 End Sub)
        _program.MenuItem("_propertyMenuItem")
        Assert.Equal("Roof", ou.DrawingNumber)
    End Sub

    ''' <summary>
    ''' Two piped indoor units sharing a room in a project in kBTU/h: the property dialog adds the other unit's corrected
    ''' capacities to its own in kBTU/h, so the room's load, which they cover, is shown as no shortfall (it added them in kW);
    ''' so is, with Load Sharing and in °F, the capacity break of one unit that borrows the other's surplus (it added it in kW, and
    ''' passed °F into the °C sensible ratio).
    ''' </summary>
    <Fact>
    Public Sub PropertyDialogInKbtuCountsTheRoomsOtherUnitInKbtu()
        Drop(Of FixedOutdoorUnit)(300, 100)
        Drop(Of FixedIndoorUnit)(150, 350)
        Drop(Of FixedIndoorUnit)(450, 350)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Ribbon("_autoTubeRibbonButton")
        Dim room = System.Rooms.Add()
        room.RoomName = "Hall"
        room.CoolDB = 27D : room.CoolWB = 19D : room.CoolRH = 47D : room.HeatDB = 20D
        room.LoadCooling = 4.4D : room.LoadSensible = 3D : room.LoadHeating = 5D
        For Each iu As IndoorUnit In System.IndoorUnits
            iu.Room = room
        Next
        _program.Window.ActiveDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Capacity) = PhysicalUnit.kBTU_h
        Dim shortfall As Boolean() = Nothing
        For Each sharing In {False, True}
            ' With Load Sharing, the unit alone in a warm room, in °F too, may borrow the other unit's surplus (as in kW / °C).
            If sharing Then
                System.LoadSharing = True
                _program.Window.ActiveDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Temperature) = PhysicalUnit.FahrenHeit
                Dim other = System.IndoorUnits.Cast(Of IndoorUnit)().Last()
                other.Room = Nothing : other.RequiredCooling = 0D : other.RequiredHeating = 0D
                room.CoolDB = 30D : room.CoolWB = 23D : room.HeatDB = 10D
                room.LoadCooling = 3.12D : room.LoadSensible = 2.03D : room.LoadHeating = 3.6D
            End If
            _program.RightClick(IndoorUnit().Shape)
            OnDialog(Sub(dialog)
                         shortfall = {"_coolingErrLabel", "_sensibleErrLabel", "_heatingErrLabel"}.Select(Function(name) ProgramUnderTest.Field(Of Label)(dialog, name).Visible).ToArray()
                         ProgramUnderTest.Field(Of Button)(dialog, "_cancelButton").PerformClick()
                     End Sub)
            _program.MenuItem("_propertyMenuItem")
            Assert.Equal({False, False, False}, shortfall)
        Next
    End Sub

    ''' <summary>
    ''' The property dialog's remote controllers: the header and follower remotes picked in their combos are
    ''' the unit's after OK, and the dialog opened again shows them, so a second OK keeps them.
    ''' </summary>
    <Fact>
    Public Sub PropertyDialogShowsTheRemoteControllersChosenWhenOpenedAgain()
        Drop(Of FixedOutdoorUnit)(200, 100)
        Drop(Of FixedIndoorUnit)(200, 300)
        Dim iu = IndoorUnit()
        Dim shown As String = Nothing
        For Each pick In {True, False}
            _program.RightClick(iu.Shape)
            OnDialog(Sub(dialog)
                         For Each name In {"_rmHeaderC1Combo", "_rmFollwerC1Combo"}
                             Dim combo = ProgramUnderTest.Field(Of C1.Win.C1List.C1Combo)(dialog, name)
                             If pick Then
                                 combo.SelectedIndex = Enumerable.Range(0, combo.ListCount).First(Function(i) CStr(combo.GetItemText(i, 0)) = If(name = "_rmHeaderC1Combo", "RC-W1", "RC-R1"))
                                 ProgramUnderTest.Raise(combo, "OnSelectionChangeCommitted", EventArgs.Empty)
                             Else
                                 shown &= combo.Text & "/" & CStr(combo.GetItemText(combo.SelectedIndex, 1)) & " "
                             End If
                         Next
                         ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                     End Sub)
            _program.MenuItem("_propertyMenuItem")
        Next
        Assert.Equal("RC-W1/Wired remote controller RC-R1/Wireless remote controller ", shown)
        Assert.Equal({"RC-W1", "RC-R1"}, iu.RemoteControllers.Select(Function(r) r.ModelNumber))
    End Sub

    <Fact>
    Public Sub ModelChangeInThePropertyDialogKeepsTheUnitsConnections()
        Drop(Of FixedOutdoorUnit)(200, 100)
        Drop(Of FixedIndoorUnit)(150, 300)
        Drop(Of FixedIndoorUnit)(400, 300)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Ribbon("_autoTubeRibbonButton")
        Dim ou As OutdoorUnit = System.OutdoorUnits.Cast(Of OutdoorUnit)().Single()
        Dim before = ou.Master
        Dim tubes = System.Tubes.Cast(Of Tube)().ToList()
        _program.RightClick(ou.Shape)
        OnDialog(Sub(dialog)
                     Dim types = ProgramUnderTest.Field(Of ComboBox)(dialog, "_typeCombobox")
                     types.SelectedIndex = (types.SelectedIndex + 1) Mod types.Items.Count
                     ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                 End Sub)
        _program.MenuItem("_propertyMenuItem")
        Assert.NotSame(before, ou.Master)
        Assert.Same(ou, Assert.Single(System.OutdoorUnits))
        Assert.Equal(tubes, System.Tubes.Cast(Of Tube)().ToList())
        Assert.Same(ou, Assert.Single(System.MainTube.InItems))
        Assert.All(System.IndoorUnits.Cast(Of IndoorUnit)(), Sub(u) Assert.IsType(Of Tube)(Assert.Single(u.InItems)))
    End Sub

    ''' <summary>Group control set on two units selected in the wiring view (the follower loses the schedule timer and wireless sender it held; a copy of the header, pasted, stays out of the group); Release Group Control on the header alone releases the follower too.</summary>
    <Fact>
    Public Sub GroupControlIsSetOnIndoorUnitsSelectedInTheWiringViewAndReleasedThroughItsHeader()
        Drop(Of FixedOutdoorUnit)(200, 100)
        Drop(Of FixedIndoorUnit)(150, 300)
        Drop(Of FixedIndoorUnit)(400, 300)
        _program.Control(Of C1.Win.C1Ribbon.RibbonToggleButton)("_wireViewRibbonToggleButton").PerformClick()
        ' A rubber band around both indoor units.
        Dim a = _program.Middle(System.IndoorUnits.Cast(Of IndoorUnit)().First().Shape)
        Dim b = _program.Middle(System.IndoorUnits.Cast(Of IndoorUnit)().Last().Shape)
        Dim from As New Point(Math.Min(a.X, b.X) - 60, Math.Min(a.Y, b.Y) - 60)
        Dim [to] As New Point(Math.Max(a.X, b.X) + 60, Math.Max(a.Y, b.Y) + 60)
        Mouse("OnMouseDown", MouseButtons.Left, from)
        Mouse("OnMouseMove", MouseButtons.Left, New Point((from.X + [to].X) \ 2, (from.Y + [to].Y) \ 2))
        Mouse("OnMouseMove", MouseButtons.Left, [to])
        Mouse("OnMouseUp", MouseButtons.Left, [to])
        Assert.Equal(2, _program.Page.Selection.Count)
        _program.ClickPage(a, MouseButtons.Right)
        Dim menu = _program.Control(Of ContextMenuStrip)("_editContextMenuStrip")
        Assert.True(_program.Control(Of ToolStripMenuItem)("_setGroupControlMenuItem").Available)
        menu.Close()
        Dim units = System.IndoorUnits.Cast(Of IndoorUnit)().ToList()
        Dim timer = FixedDatas.CentralControllers(1)
        Dim wireless = FixedDatas.RemoteControllers(2)
        For Each u In units
            u.ScheduleTimer = timer
            u.WirelessSender = wireless
        Next
        _program.MenuItem("_setGroupControlMenuItem")
        Assert.Single(units, Function(u) u.GroupControl = GroupControlStats.Header)
        Assert.Single(units, Function(u) u.GroupControl = GroupControlStats.Follwer)
        Assert.Single(units.Select(Function(u) u.GroupName).Distinct())
        Dim header = units.Single(Function(u) u.GroupControl = GroupControlStats.Header)
        Dim follower = units.Single(Function(u) u.GroupControl = GroupControlStats.Follwer)
        Assert.Equal(Of Object)({timer, wireless, Nothing, Nothing}, {header.ScheduleTimer, header.WirelessSender, follower.ScheduleTimer, follower.WirelessSender})
        Dim view = Sub(name As String) _program.Control(Of C1.Win.C1Ribbon.RibbonToggleButton)(name).PerformClick()
        view("_pipeViewRibbonToggleButton")
        _program.ClickPage(_program.Middle(header.Shape))
        Ribbon("_copyRibbonButton")
        Ribbon("_pasteRibbonButton")
        _program.ClickPage(New Point(450, 450))
        Escape()
        Dim copy = System.IndoorUnits.Cast(Of IndoorUnit)().Single(Function(u) Not units.Contains(u))
        Assert.Equal(Of Object)({GroupControlStats.Individual, ""}, {copy.GroupControl, copy.GroupName})
        ' The header's Group Info (property dialog) lists each unit of the group once, not again from the dialog's copy of the system.
        Dim members = 0
        _program.RightClick(header.Shape)
        OnDialog(Sub(dialog)
                     ProgramUnderTest.WhenShown(Of GroupInformationDialog)(Sub(info)
                                                                               members = ProgramUnderTest.Field(Of ListBox)(info, "_memberListBox").Items.Count
                                                                               info.Close()
                                                                           End Sub)
                     ProgramUnderTest.Field(Of Button)(dialog, "_groupInfoButton").PerformClick()
                     ProgramUnderTest.Field(Of Button)(dialog, "_cancelButton").PerformClick()
                 End Sub)
        _program.MenuItem("_propertyMenuItem")
        Assert.Equal(2, members)
        view("_wireViewRibbonToggleButton")
        Assert.Contains("_releaseGroupControlMenuItem", _program.RightClick(header.Shape))
        _program.MenuItem("_releaseGroupControlMenuItem")
        Assert.All(units, Sub(u) Assert.Equal(GroupControlStats.Individual, u.GroupControl))
        Assert.All(units, Sub(u) Assert.Equal(String.Empty, u.GroupName))
    End Sub

    ''' <summary>Two units of one group side by side in a row are joined by one wire between them in the wiring view (each got a stub of its own, as if a unit stood between them).</summary>
    <Fact>
    Public Sub GroupOfTwoUnitsInARowIsWiredStraightAcross()
        Drop(Of FixedOutdoorUnit)(200, 100)
        Drop(Of FixedIndoorUnit)(150, 300)
        Drop(Of FixedIndoorUnit)(400, 300)
        Dim view = Sub(name As String) _program.Control(Of C1.Win.C1Ribbon.RibbonToggleButton)(name).PerformClick()
        view("_wireViewRibbonToggleButton")
        For Each iu As IndoorUnit In System.IndoorUnits
            _program.Page.Selection.Add(iu.Shape)
        Next
        _program.MenuItem("_setGroupControlMenuItem")
        view("_pipeViewRibbonToggleButton")
        view("_wireViewRibbonToggleButton")
        Dim pins = System.IndoorUnits.Cast(Of IndoorUnit)().Select(Function(u) u.Shape.Pin.ToPoint()).OrderBy(Function(p) p.X).ToList()
        Assert.Contains(System.SdoPage.Shapes.OfType(Of SdoPolylineShape)(), Function(l) l.Vertexes.Count = 2 AndAlso
            l.Vertexes.Item(0).X = pins(0).X + 40 AndAlso l.Vertexes.Item(1).X = pins(1).X - 40 AndAlso l.Vertexes.Item(1).Y = pins(1).Y - 40)
    End Sub

    ''' <summary>A ventilator heading a group keeps it past an indoor unit's property dialog: a second ventilator's Follower list offers it.</summary>
    <Fact>
    Public Sub VentilatorGroupOutlivesAnIndoorUnitPropertyDialog()
        Drop(Of FixedOutdoorUnit)(200, 100)
        Drop(Of FixedIndoorUnit)(200, 300)
        Dim tabs = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
        Dim show = Sub(name As String) tabs.SelectedTab = tabs.TabPages.Cast(Of C1.Win.C1Command.C1DockingTabPage)().First(Function(p) CType(p.Tag, TubingSystem).Text = name)
        Dim first = System.Text
        show("Ventilators")
        _program.Drop(300, 200, "_heatExchangerListView", Function(tag) True)
        _program.Drop(500, 200, "_heatExchangerListView", Function(tag) True)
        Dim vents = System.Ventilators.Cast(Of Ventilator)().ToList()
        _program.RightClick(vents(0).Shape)
        OnDialog(Sub(d)
                     ProgramUnderTest.Field(Of RadioButton)(d, "_headerRadio").Checked = True
                     ProgramUnderTest.Field(Of ComboBox)(d, "_groupComboBox").Text = "Group1"
                     ProgramUnderTest.Field(Of Button)(d, "_okButton").PerformClick()
                 End Sub)
        _program.MenuItem("_propertyMenuItem")
        show(first)
        _program.RightClick(IndoorUnit().Shape)
        OnDialog(Sub(d) ProgramUnderTest.Field(Of Button)(d, "_cancelButton").PerformClick())
        _program.MenuItem("_propertyMenuItem")
        show("Ventilators")
        Dim offered As New List(Of Object)
        _program.RightClick(vents(1).Shape)
        OnDialog(Sub(d)
                     ProgramUnderTest.Field(Of RadioButton)(d, "_followerRadio").Checked = True
                     offered.AddRange(ProgramUnderTest.Field(Of ComboBox)(d, "_groupComboBox").Items.Cast(Of Object)())
                     ProgramUnderTest.Field(Of Button)(d, "_cancelButton").PerformClick()
                 End Sub)
        _program.MenuItem("_propertyMenuItem")
        Assert.Equal({"Group1"}, offered)
    End Sub

    ''' <summary>
    ''' The Rooms button of the property dialog of a ventilator without a room can be pressed twice (the second press
    ''' looked up the room of an empty selection, which the first leaves, and failed). Asked for by the ventilator's
    ''' shape, the dialog opens on that ventilator (no dialog was made for a shape, and the call failed).
    ''' </summary>
    <Fact>
    Public Sub VentilatorPropertyDialogsRoomsButtonWorksTwiceWithoutARoom()
        Drop(Of FixedOutdoorUnit)(200, 100)
        Dim tabs = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
        tabs.SelectedTab = tabs.TabPages.Cast(Of C1.Win.C1Command.C1DockingTabPage)().First(Function(p) CType(p.Tag, TubingSystem).Text = "Ventilators")
        _program.Drop(300, 200, "_heatExchangerListView", Function(tag) True)
        Dim vent = System.Ventilators.Cast(Of Ventilator)().Single()
        Assert.Null(vent.Room)
        Dim failure As Exception = Nothing
        Dim roomDialogs = 0
        _program.RightClick(vent.Shape)
        OnDialog(Sub(d)
                     Try
                         For Each press In {1, 2}
                             ProgramUnderTest.WhenShown(Of FileProperty)(Sub(rooms)
                                                                             roomDialogs += 1
                                                                             ProgramUnderTest.Field(Of Button)(rooms, "_cancelButton").PerformClick()
                                                                         End Sub)
                             ProgramUnderTest.Field(Of Button)(d, "_roomsButton").PerformClick()
                         Next
                     Catch ex As Exception
                         failure = ex
                     End Try
                     ProgramUnderTest.Field(Of Button)(d, "_cancelButton").PerformClick()
                 End Sub)
        _program.MenuItem("_propertyMenuItem")
        Assert.Null(failure)
        Assert.Equal(2, roomDialogs)

        Dim shown As Ventilator = Nothing
        OnDialog(Sub(d)
                     shown = ProgramUnderTest.Field(Of Ventilator)(d, "_tarGetUnit")
                     ProgramUnderTest.Field(Of Button)(d, "_cancelButton").PerformClick()
                 End Sub)
        _program.Control(Of SPGDSSdoWrapper)("_sdoWrapper").ShowProperty(vent.Shape)
        Assert.Same(vent, shown)
    End Sub

    ''' <summary>A unit dragged with the mouse keeps its labels beside it, also when the ribbon's Undo and Redo move it back and forth.</summary>
    <Fact>
    Public Sub UnitDraggedWithTheMouseKeepsItsLabelsBesideIt()
        Drop(Of FixedIndoorUnit)(200, 300)
        Dim iu = IndoorUnit()
        Dim label = Function() System.Comments.Cast(Of Comment)().Single(Function(c) c.OwnerObject Is iu AndAlso c.Status = CommentStatusKeys.IU_ModelNumber).Shape
        Dim offset = label().Pin.X - iu.Shape.Pin.X
        Dim home = iu.Shape.Pin.X
        Dim start = _program.Middle(iu.Shape)
        _program.ClickPage(start)
        Mouse("OnMouseDown", MouseButtons.Left, start)
        For i = 1 To 10
            Mouse("OnMouseMove", MouseButtons.Left, New Point(start.X + i * 20, start.Y))
        Next
        Mouse("OnMouseUp", MouseButtons.Left, New Point(start.X + 200, start.Y))
        Assert.True(_program.Page.Shapes.Contains(label()))
        Assert.Equal(iu.Shape.Pin.X + offset, label().Pin.X)
        Dim moved = iu.Shape.Pin.X
        Assert.NotEqual(home, moved)

        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_undoRibbonButton").PerformClick()
        Assert.Equal(home, iu.Shape.Pin.X)
        Assert.True(_program.Page.Shapes.Contains(label()))
        Assert.Equal(home + offset, label().Pin.X)

        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_redoRibbonButton").PerformClick()
        Assert.Equal(moved, iu.Shape.Pin.X)
        Assert.Equal(moved + offset, label().Pin.X)
    End Sub

    ''' <summary>A label dragged away from its unit gets a lead line; Reset the position, and deleting the unit, take the line off the page.</summary>
    <Fact>
    Public Sub LabelLeadLineGoesWithResetAndWithItsUnit()
        Drop(Of FixedIndoorUnit)(200, 300)
        Dim iu = IndoorUnit()
        Dim lines = Function() _program.Page.Shapes.Cast(Of SdoShape)().Count(Function(s) s.LayerKey = ReservedLayerKeys.LeadLine)
        For Each menuItem In {"_resetMenuItem", "_deleteMenuItem"}
            Dim group = CType(System.Comments.Cast(Of Comment)().Single(Function(c) c.OwnerObject Is iu AndAlso c.Status = CommentStatusKeys.IU_ModelNumber).Shape.ParentShape, SdoShape)
            Dim start = _program.Middle(group)
            _program.ClickPage(start)
            Mouse("OnMouseDown", MouseButtons.Left, start)
            Mouse("OnMouseMove", MouseButtons.Left, New Point(start.X + 75, start.Y + 50))
            Mouse("OnMouseUp", MouseButtons.Left, New Point(start.X + 150, start.Y + 100))
            Assert.Equal(1, lines())
            _program.RightClick(If(menuItem = "_resetMenuItem", group, iu.Shape))
            _program.MenuItem(menuItem)
            Assert.Equal(0, lines())
        Next
        Assert.DoesNotContain(_program.Page.Shapes.Cast(Of SdoShape)(), Function(s) TypeOf s.Tag Is Comment AndAlso CType(s.Tag, Comment).OwnerObject Is iu)
    End Sub

    ' The drop refreshes the control wiring, which routes from the lowest row of the units left of the
    ' outdoor unit; here the lowest row holds only a unit right of it.
    <Fact>
    Public Sub UnitDroppedLeftOfTheOutdoorUnitAboveTheLowestRowJoinsTheSystem()
        _program.Drop(300, 100, "_unitListView", Function(tag) TypeOf tag Is FixedOutdoorUnit)
        _program.Drop(450, 250, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit)
        _program.Drop(150, 400, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit)
        Assert.Equal(2, System.IndoorUnits.Count)
    End Sub

    ' The drop guide looks for a unit's image under the point: a page break, ball valve or end cap is refused on an indoor unit.
    <Fact>
    Public Sub AccessoryIsRefusedOnAnIndoorUnit()
        Drop(Of FixedIndoorUnit)(200, 300)
        Dim pt = _program.Page.WindowClient.PointToScreen(_program.Middle(IndoorUnit().Shape))
        Dim list = _program.Control(Of ListView)("_accessoryListView")
        Dim items = list.Items.Cast(Of ListViewItem)().Where(Function(i) TypeOf i.Tag Is AccessoriesEnum).ToList()
        Assert.NotEmpty(items)
        For Each item In items
            Assert.Equal(DragDropEffects.None, DragOver(item, pt))
        Next
    End Sub

    ''' <summary>What the drop guide lets the accessory tool box item do when it is dragged over screen point pt.</summary>
    Private Function DragOver(item As ListViewItem, pt As Point) As DragDropEffects
        Dim list = _program.Control(Of ListView)("_accessoryListView")
        list.SelectedItems.Clear()
        item.Selected = True
        GetType(MainWindow).GetMethod("_unitListView_Click", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(_program.Window, {list, EventArgs.Empty})
        Dim e As New DragEventArgs(New DataObject(item), 0, pt.X, pt.Y, DragDropEffects.All, DragDropEffects.None)
        ProgramUnderTest.Raise(_program.Page.WindowClient, "OnDragOver", e)
        _program.Control(Of SPGDSSdoWrapper)("_sdoWrapper").EndDragDropMode()
        Return e.Effect
    End Function

    ' The guide finds the pipes (right-angle polylines) under the point: a ball valve or shut-off valve goes on a
    ' pipe, a page break only on the pipe from the outdoor unit to a branch, and none of them beside the pipes. An end
    ' cap goes on a new header kit's free outlet and closes a pipe 20 below it (it was refused, and dropped inside the kit),
    ' and on the open lower end of a deleted indoor unit's pipe with its image (it was dropped without image, or nowhere).
    <Fact>
    Public Sub PipeAccessoriesAreGuidedOntoThePipes()
        Drop(Of FixedOutdoorUnit)(300, 100)
        Drop(Of FixedIndoorUnit)(150, 400)
        Drop(Of FixedIndoorUnit)(450, 400)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Ribbon("_autoTubeRibbonButton")
        Dim onPipe = Function(fromOutdoorUnit As Boolean)
                         Dim tube = System.Tubes.Cast(Of Tube)().First(Function(t) TypeOf t.InItems(0) Is OutdoorUnit = fromOutdoorUnit)
                         Dim line = tube.Shape.Vertexes.ToLineList(False).OrderByDescending(Function(l) l.Length).First()
                         Return _program.Page.WindowClient.PointToScreen(_program.Page.ScreenDevice.GetDevicePoint((line.P1.X + line.P2.X) / 2, (line.P1.Y + line.P2.Y) / 2))
                     End Function
        Dim beside = _program.Page.WindowClient.PointToScreen(New Point(600, 600))
        Dim item = Function(text As String) _program.Control(Of ListView)("_accessoryListView").Items.Cast(Of ListViewItem)().First(Function(i) i.Text.StartsWith(text))
        For Each valve In {"Ball Valve", "Shut-off valve"}
            Assert.Equal({DragDropEffects.Move, DragDropEffects.None}, {DragOver(item(valve), onPipe(False)), DragOver(item(valve), beside)})
        Next
        Assert.Equal({DragDropEffects.Move, DragDropEffects.None, DragDropEffects.None}, {DragOver(item("Page Break"), onPipe(True)), DragOver(item("Page Break"), onPipe(False)), DragOver(item("Page Break"), beside)})
        _program.Drop(600, 250, "_accessoryListView", Function(tag) TypeOf tag Is FixedHeaderBranch)
        Dim outlet = System.HeaderJoints.Cast(Of HeaderJoint)().Single().Shape.FunctionPoints(2).Location
        Dim atOutlet = _program.Page.ScreenDevice.GetDevicePoint(outlet.X, outlet.Y)
        Assert.Equal(DragDropEffects.Move, DragOver(item("End Cap"), _program.Page.WindowClient.PointToScreen(atOutlet)))
        _program.Drop(atOutlet.X, atOutlet.Y, "_accessoryListView", Function(tag) GetObjectType(tag) = ObjectTypeKeys.エンドキャップ)
        Assert.Equal(outlet.Y - 20, System.EndCaps.Cast(Of EndCap)().Single().Shape.Pin.Y)
        _program.RightClick(System.IndoorUnits.Cast(Of IndoorUnit)().First().Shape)
        _program.MenuItem("_deleteMenuItem")
        Dim openEnd = System.Tubes.Cast(Of Tube)().Single(Function(t) t.InItems.Count > 0 AndAlso t.OutItems.Count = 0).GetNoConnectPoint()
        Dim atEnd = _program.Page.ScreenDevice.GetDevicePoint(openEnd.X, openEnd.Y)
        _program.Drop(atEnd.X, atEnd.Y, "_accessoryListView", Function(tag) GetObjectType(tag) = ObjectTypeKeys.エンドキャップ)
        Assert.NotNull(System.EndCaps.Cast(Of EndCap)().Single(Function(c) c.Shape.Pin.Equals(openEnd)).Shape.Image)
    End Sub

    ' The Delete key is the shortcut of the ribbon's hidden delete button.
    <Fact>
    Public Sub DeleteKeyDeletesTheSelectedUnit()
        _program.Drop(200, 300, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit)
        _program.ClickPage(_program.Middle(System.IndoorUnits.Cast(Of IndoorUnit)().First().Shape))
        Dim key = Message.Create(_program.Page.WindowClient.Handle, &H100, New IntPtr(Keys.Delete), IntPtr.Zero)
        Dim args As Object() = {key, Keys.Delete}
        Dim handled = GetType(C1.Win.C1Ribbon.C1RibbonForm).GetMethod("ProcessCmdKey", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(_program.Window, args)
        Assert.True(CBool(handled))
        Assert.Empty(System.IndoorUnits)
    End Sub

    ''' <summary>
    ''' An outdoor unit model that is a set of two units, chosen in the unit's property dialog, is drawn
    ''' as one shape; deleting that shape takes every unit of the set out of the system (removing
    ''' only the drawn unit left outdoor units without shapes).
    ''' </summary>
    <Fact>
    Public Sub DeletedOutdoorUnitSetLeavesNoOutdoorUnit()
        Drop(Of FixedOutdoorUnit)(200, 100)
        Dim ou As OutdoorUnit = System.OutdoorUnits.Cast(Of OutdoorUnit)().Single()
        _program.RightClick(ou.Shape)
        OnDialog(Sub(dialog)
                     Dim types = ProgramUnderTest.Field(Of ComboBox)(dialog, "_typeCombobox")
                     Dim setModel = FixedDatas.OutdoorUnits.Cast(Of FixedOutdoorUnit)().First(Function(f) f.SetFlag)
                     types.SelectedItem = types.Items.Cast(Of Object)().First(Function(i) i.ToString() = setModel.ModelName)
                     ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                 End Sub)
        _program.MenuItem("_propertyMenuItem")
        Assert.Equal(2, System.OutdoorUnits.Count)
        ou = System.OutdoorUnits.Cast(Of OutdoorUnit)().Single(Function(u) u.Shape IsNot Nothing)
        Assert.Contains("_deleteMenuItem", _program.RightClick(ou.Shape))
        _program.MenuItem("_deleteMenuItem")
        Assert.Empty(System.OutdoorUnits)
    End Sub

    ''' <summary>
    ''' An outdoor unit dropped on 2F (3.5 m) of a system drawn per floor: OK to the question moves every floor down so
    ''' that 2F stands at 0 m, and the floor grids above the drawing show the new heights (they kept 3.50 and 0.00).
    ''' </summary>
    <Fact>
    Public Sub OutdoorUnitDroppedOnAnUpperFloorShowsTheFloorsNewHeights()
        _program.SeparateDrawingsForTwoFloors()
        _program.ShowFloor("2F")
        ProgramUnderTest.Answer("OK")
        _program.DropFromToolBox(0, 300, 100)
        Dim shown = _program.Control(Of Panel)("_floorPanel").Controls.OfType(Of C1.Win.C1FlexGrid.C1FlexGrid)().Where(Function(g) TypeOf g.GetUserData(0, 0) Is Floor)
        Assert.Equal({"0.00", "-3.50"}, shown.OrderBy(Function(g) CType(g.GetUserData(0, 0), Floor).FloorName = "1F").Select(Function(g) CStr(g(1, 1))))
    End Sub

    ''' <summary>
    ''' A system drawn per floor, piped (the outdoor unit and an indoor unit on 1F, an indoor unit on 2F): with 1F
    ''' shown, a rubber band around 2F's indoor unit takes nothing (it took the unit and its label, which Delete removed).
    ''' </summary>
    <Fact>
    Public Sub RubberBandTakesNothingOfTheFloorNotShown()
        _program.SeparateDrawingsForTwoFloors()
        _program.PipeTwoFloors()
        _program.ShowFloor("1F")
        Dim upstairs = System.IndoorUnits.Cast(Of IndoorUnit)().Single(Function(iu) iu.Shape.LayerKey \ 1000 = 2)
        ' Dropped on 2F, the unit stands at 2F's elevation.
        Assert.Equal(3.5D, upstairs.Elevation)
        Dim m = _program.Middle(upstairs.Shape)
        Mouse("OnMouseDown", MouseButtons.Left, m - New Size(60, 60))
        Mouse("OnMouseMove", MouseButtons.Left, m)
        Mouse("OnMouseMove", MouseButtons.Left, m + New Size(60, 60))
        Mouse("OnMouseUp", MouseButtons.Left, m + New Size(60, 60))
        Assert.Empty(_program.Page.Selection)
    End Sub

    ''' <summary>
    ''' An indoor unit dragged onto another, or short of it into its block (ShapeMoving then puts it on the block
    ''' centre), stays where it was, and a piped system taken whole by a rubber band is dragged one block with its
    ''' pipes (the move was refused): the position checks offset the shapes the page had already moved once more,
    ''' and read a unit where the drag left it, not on the block centre it then stands on.
    ''' </summary>
    <Fact>
    Public Sub UnitIsNotDraggedOntoAnotherAndABandedPipedSystemMovesWhole()
        Dim drag = Sub(from As Point, [to] As Point)
                       Mouse("OnMouseDown", MouseButtons.Left, from)
                       Mouse("OnMouseMove", MouseButtons.Left, New Point((from.X + [to].X) \ 2, (from.Y + [to].Y) \ 2))
                       Mouse("OnMouseMove", MouseButtons.Left, [to])
                       Mouse("OnMouseUp", MouseButtons.Left, [to])
                   End Sub
        Drop(Of FixedOutdoorUnit)(200, 100)
        Drop(Of FixedIndoorUnit)(150, 350)
        Drop(Of FixedIndoorUnit)(350, 350)
        Dim ius = System.IndoorUnits.Cast(Of IndoorUnit)().ToList()
        Dim pin = ius(0).Shape.Pin.X
        _program.ClickPage(_program.Middle(ius(0).Shape))
        drag(_program.Middle(ius(0).Shape), _program.Middle(ius(1).Shape))
        Assert.Equal(pin, ius(0).Shape.Pin.X)
        ' Let go short of the other unit but in its block, the unit would stand on it at the block centre.
        drag(_program.Middle(ius(0).Shape), _program.Middle(ius(1).Shape) - New Size(80, 0))
        Assert.Equal(pin, ius(0).Shape.Pin.X)

        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Ribbon("_autoTubeRibbonButton")
        Dim ou = System.OutdoorUnits.Cast(Of OutdoorUnit)().Single()
        pin = ou.Shape.Pin.X
        Dim sizeTexts = Function() System.Tubes.Cast(Of Tube)().Select(Function(t) CType(t.SizeText.Shape, SdoShape).Pin.X & "," & CType(t.SizeText.Shape, SdoShape).Pin.Y).ToList()
        Dim texts = sizeTexts()
        drag(New Point(20, 20), New Point(600, 500))
        drag(_program.Middle(ius(0).Shape), _program.Middle(ius(0).Shape) + New Size(200, 200))
        Assert.NotEqual(pin, ou.Shape.Pin.X)
        Assert.Contains(System.Tubes.Cast(Of Tube)(), Function(t) CType(t.Shape, SdoShape).Vertexes.Item(0).Identical(ou.Shape.Pin))
        ' Undo puts the pipes back with their size texts beside them (the texts stayed where the move had put them).
        Ribbon("_undoRibbonButton")
        Assert.Equal(pin, ou.Shape.Pin.X)
        Assert.Equal(texts, sizeTexts())
    End Sub

End Class
