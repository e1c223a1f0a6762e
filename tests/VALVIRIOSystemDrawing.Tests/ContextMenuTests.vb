Imports Belnedex.DrawingObjects

''' <summary>
''' Context menu items beyond those of UnitTests (model, property, accessories, room, group
''' control), each opened by a right click on the item on a drag and drop project's page:
''' decorations on control and power wires, circuit breakers, risers between floors and the
''' leak-detector interface.
''' </summary>
<Collection("program")>
Public Class ContextMenuTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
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

    ''' <summary>
    ''' Drags the item of tool box list <paramref name="listName"/> whose tag is a
    ''' <typeparamref name="T"/> onto client point (x, y) of the drawing, as UnitTests does.
    ''' </summary>
    Private Sub Drop(Of T)(x As Integer, y As Integer, Optional listName As String = "_unitListView")
        _program.Drop(x, y, listName, Function(tag) TypeOf tag Is T)
    End Sub

    Private Sub DropAccessory(Of T)(x As Integer, y As Integer)
        Drop(Of T)(x, y, "_accessoryListView")
    End Sub

    Private Sub Ribbon(name As String)
        Const flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
        Dim field = GetType(MainWindow).GetField(name, flags)
        Dim c = If(field IsNot Nothing, field.GetValue(_program.Window), GetType(MainWindow).GetProperty(name, flags).GetValue(_program.Window))
        c.GetType().GetMethod("PerformClick").Invoke(c, Nothing)
        Application.DoEvents()
    End Sub

    ''' <summary>Outdoor unit above, two indoor units below, then Automatic Piping.</summary>
    Private Sub PlaceUnitsAndPipe()
        Drop(Of FixedOutdoorUnit)(300, 100)
        Drop(Of FixedIndoorUnit)(150, 400)
        Drop(Of FixedIndoorUnit)(450, 400)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Ribbon("_autoTubeRibbonButton")
    End Sub

    <Fact>
    Public Sub ControlWireGetsADecorationFromItsContextMenu()
        PlaceUnitsAndPipe()
        Ribbon("_wireViewRibbonToggleButton")
        Ribbon("_autoWiringRibbonToggleButton")
        ' A right click beside the drawing offers the view's wire input (the menu did not open).
        _program.ClickPage(New Point(700, 600), MouseButtons.Right)
        Assert.True(_program.Control(Of ToolStripMenuItem)("_enterWiringModeMenuItem").Available)
        _program.Control(Of ContextMenuStrip)("_editContextMenuStrip").Close()
        Dim wire = System.ControlWires.Cast(Of ControlWire)().OrderByDescending(Function(w) w.Shape.RectRegion.Height).First()
        Assert.Contains("_addDecorationMenuItem", _program.RightClick(wire.Shape))
        Dim before = System.DecorationLineDataList.Count
        _program.MenuItem("_addDecorationMenuItem")
        Assert.True(System.DecorationLineDataList.Count > before)
        Assert.All(System.DecorationLineDataList.Skip(before), Sub(d) Assert.True(_program.Page.Shapes.Contains(d.Shape)))
        ' Undo takes the decorations out of the system's list too, redo puts them back once.
        Dim added = System.DecorationLineDataList.Count
        _program.ClickPage(New Point(700, 600))
        Ribbon("_undoRibbonButton")
        Assert.Equal(before, System.DecorationLineDataList.Count)
        Ribbon("_redoRibbonButton")
        Assert.Equal(added, System.DecorationLineDataList.Count)
        ' A deleted wire leaves the page with the system.
        _program.Page.Selection.Add(wire.Shape)
        _program.MenuItem("_deleteMenuItem")
        Assert.False(_program.Page.Shapes.Contains(wire.Shape))
        Assert.DoesNotContain(wire, System.ControlWires.Cast(Of ControlWire)())
    End Sub

    <Fact>
    Public Sub PowerWireGetsADecorationAndACircuitBreakerFromItsContextMenu()
        PlaceUnitsAndPipe()
        Ribbon("_powerWiringViewRibbonToggleButton")
        Ribbon("_autoPowerWiringRibbonToggleButton")
        ' A right click beside the drawing offers the view's power wire input (it offered piping input).
        _program.ClickPage(New Point(700, 600), MouseButtons.Right)
        Assert.True(_program.Control(Of ToolStripMenuItem)("_enterPowerWiringModeMenuItem").Available)
        Assert.False(_program.Control(Of ToolStripMenuItem)("_enterPipingModeMenuItem").Available)
        _program.Control(Of ContextMenuStrip)("_editContextMenuStrip").Close()
        ' Indoor unit supply wires long enough for a breaker (two of them: each item on its own wire).
        Dim wires = System.PowerWires.Cast(Of PowerWire)().Where(Function(w) _program.RightClick(w.Shape).Contains("_addCircuitBreakerMenuItem")).Take(2).ToList()
        Assert.Contains("_addPowerDecorationMenuItem", _program.RightClick(wires(0).Shape))
        _program.MenuItem("_addPowerDecorationMenuItem")
        Assert.NotEmpty(System.PowerDecorationLineDataList)

        Dim count = System.PowerWires.Count
        Dim breakers = System.CircuitBreakerDataList.ToList()
        _program.RightClick(wires(1).Shape)
        _program.MenuItem("_addCircuitBreakerMenuItem")
        Dim breaker = Assert.Single(System.CircuitBreakerDataList.Except(breakers))
        Assert.True(_program.Page.Shapes.Contains(breaker.Shape))
        ' The wire is cut in two at the breaker.
        Assert.Equal(count + 1, System.PowerWires.Count)
        ' The decoration on the other wire stays.
        Assert.NotEmpty(System.PowerDecorationLineDataList)
        Assert.All(System.PowerDecorationLineDataList, Sub(d) Assert.True(_program.Page.Shapes.Contains(d.Shape)))
        ' Undo takes the breaker out of the system's list and joins the wire again.
        _program.ClickPage(New Point(700, 600))
        Ribbon("_undoRibbonButton")
        Assert.Equal(breakers, System.CircuitBreakerDataList)
        Assert.Equal(count, System.PowerWires.Count)
        ' The view's power wires stay shown after Undo, and Redo shows the breaker again.
        Assert.All(System.PowerWires.Cast(Of PowerWire)(), Sub(w) Assert.True(_program.Page.Layers(w.Shape.LayerKey).Visible))
        Ribbon("_redoRibbonButton")
        breaker = Assert.Single(System.CircuitBreakerDataList.Except(breakers))
        Assert.True(_program.Page.Shapes.Contains(breaker.Shape) AndAlso _program.Page.Layers(breaker.Shape.LayerKey).Visible)
    End Sub

    <Fact>
    Public Sub RiserDroppedBetweenTwoFloorsIsDeletedFromItsContextMenu()
        _program.SeparateDrawingsForTwoFloors()
        Assert.Equal(2, System.Floors.Count)
        Drop(Of FixedOutdoorUnit)(200, 100)
        Dim before = System.Risers.Cast(Of Riser)().ToList()

        _program.Drop(400, 300, "_accessoryListView", Function(tag) AccessoriesEnum.Riser_Up.Equals(tag))
        ' A riser rising from this floor and its partner coming down on the floor above.
        Dim added = System.Risers.Cast(Of Riser)().Except(before).OrderBy(Function(r) r.Floor.Elevation).ToList()
        Assert.Equal(New RISER_TYPE_ENUM() {RISER_TYPE_ENUM.Rise, RISER_TYPE_ENUM.Descent}, added.Select(Function(r) r.Type).ToArray())
        ' Both on their floor's riser layer, where Automatic Piping joins a pipe's end to a riser (they lay on the units' layer).
        Assert.All(added, Sub(r) Assert.Equal(System.ConvertToFloorLayerKey(ReservedLayerKeys.Riser, r.FloorKey), r.Shape.LayerKey))

        ' Showing the floor empties the undo history; the deletion alone is then undone.
        _program.ShowFloor("1F")
        ' The rising riser itself is clicked (not its partner from the floor above): it offers deleting the riser going up.
        Assert.Contains("_deleteUpRiserToolStripMenuItem", _program.RightClick(added(0).Shape))
        _program.MenuItem("_deleteUpRiserToolStripMenuItem")
        Assert.Equal(before, System.Risers.Cast(Of Riser)().ToList())
        ' Undo, enabled by the deletion, brings both back.
        Ribbon("_undoRibbonButton")
        Assert.Equal(before.Count + 2, System.Risers.Count)
    End Sub

    ''' <summary>
    ''' On four floors with columns of through risers, a through riser whose neighbour below (then above) is a through riser too: Delete Down riser
    ''' (Delete Up riser) makes it the column's end, and deleting it keeps that neighbour (it kept its link to the
    ''' neighbour, and the delete removed the neighbour too). The outdoor unit is gone by then, so nothing rebuilds
    ''' the links from the pins.
    ''' </summary>
    <Fact>
    Public Sub ThroughRiserCutFromAThroughNeighbourKeepsItWhenDeleted()
        _program.SeparateDrawingsForTwoFloors(4)
        Drop(Of FixedOutdoorUnit)(200, 100)
        For Each floor In {"2F", "3F"}
            _program.ShowFloor(floor)
            For Each x In {400, 600}
                _program.Drop(x, 300, "_accessoryListView", Function(tag) AccessoriesEnum.Riser_Through.Equals(tag))
            Next
        Next
        _program.ShowFloor("1F")
        _program.RightClick(System.OutdoorUnits.Cast(Of OutdoorUnit)().Single().Shape)
        _program.MenuItem("_deleteMenuItem")
        For Each cut In {(Floor:="3F", Item:="_deleteDownRiserToolStripMenuItem"), (Floor:="2F", Item:="_deleteUpRiserToolStripMenuItem")}
            _program.ShowFloor(cut.Floor)
            Dim riser = System.Risers.Cast(Of Riser)().First(Function(r) r.Floor.FloorName = cut.Floor AndAlso r.Type = RISER_TYPE_ENUM.Middle)
            Dim neighbour = System.Risers(If(cut.Floor = "3F", riser.LowerFloorRiserKey, riser.UpperFloorRiserKey))
            Assert.Equal(RISER_TYPE_ENUM.Middle, neighbour.Type)
            Assert.Contains(cut.Item, _program.RightClick(riser.Shape))
            _program.MenuItem(cut.Item)
            _program.RightClick(riser.Shape)
            _program.MenuItem("_deleteMenuItem")
            Assert.DoesNotContain(riser, System.Risers.Cast(Of Riser)())
            Assert.Contains(neighbour, System.Risers.Cast(Of Riser)())
        Next
    End Sub

    <Fact>
    Public Sub LeakDetectorInterfaceStartsInAnnouncementModeAndIsDeletedFromItsContextMenu()
        Drop(Of FixedOutdoorUnit)(200, 100)
        DropAccessory(Of FixedLeakDetectorIF)(450, 300)
        Dim ld = System.LeakDetectorIFs.Cast(Of LeakDetectorIF)().Single()
        Assert.NotNull(ld.Master)
        ' Announcement mode shows as a disabled state item; room, battery kit and ventilation stay hidden.
        Assert.Equal({"_deleteMenuItem", "_toolStripSeparator3", "_announcementModeOnToolStripMenuItem"}, _program.RightClick(ld.Shape))
        Assert.False(_program.Control(Of ToolStripMenuItem)("_announcementModeOnToolStripMenuItem").Enabled)
        _program.MenuItem("_deleteMenuItem")
        Assert.Empty(System.LeakDetectorIFs)
        Assert.False(_program.Page.Shapes.Contains(ld.Shape))
    End Sub

    ''' <summary>A header kit turned to 180 and back to 0 degrees from its context menu keeps its inlet and outlets (both turns took them all away).</summary>
    <Fact>
    Public Sub HeaderKitTurnedFromItsContextMenuKeepsItsConnectionPoints()
        Drop(Of FixedOutdoorUnit)(300, 100)
        DropAccessory(Of FixedHeaderBranch)(300, 280)
        Dim hj = System.HeaderJoints.Cast(Of HeaderJoint)().Single()
        Dim points = hj.Shape.FunctionPoints.Count
        For Each turn In {("_headerBranch180DegreeToolStripMenuItem", HeaderJointDirectionKeys.Up), ("_headerBranchDefault0DegreeToolStripMenuItem", HeaderJointDirectionKeys.down)}
            Assert.Contains("_rotatedHeaderBranchMenuItem", _program.RightClick(hj.Shape))
            _program.MenuItem(turn.Item1)
            Assert.Equal(turn.Item2, hj.Direction)
            Assert.Equal(points, hj.Shape.FunctionPoints.Count)
        Next
    End Sub

    ' Temperatures shown in Celsius are checked against the limits in Celsius: the project's own design
    ' conditions are within them.
    <Fact>
    Public Sub IndoorUnitPropertiesShowTheProjectsDesignConditionsWithinTheirLimits()
        _program.Drop(200, 100, "_unitListView", Function(tag) TypeOf tag Is FixedOutdoorUnit)
        _program.Drop(200, 300, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit)
        _program.RightClick(System.IndoorUnits.Cast(Of IndoorUnit)().First().Shape)
        Dim colours As New List(Of Color)
        ProgramUnderTest.WhenShown(Of IndoorUnitProperty)(
            Sub(dialog)
                For Each name In {"_dbCoolingUpDown", "_wbCoolingUpDown", "_dbHeatingUpDown"}
                    colours.Add(ProgramUnderTest.Field(Of NumericUpDown)(dialog, name).BackColor)
                Next
                ProgramUnderTest.Field(Of Button)(dialog, "_cancelButton").PerformClick()
            End Sub)
        _program.MenuItem("_propertyMenuItem")
        Assert.Equal(3, colours.Count)
        Assert.DoesNotContain(Color.Red, colours)
    End Sub

End Class
