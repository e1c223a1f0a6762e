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
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Dim link = _program.Control(Of LinkLabel)("_startDragAndDropModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
    End Sub

    ''' <summary>File ▸ Close, answering No to the save question.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dim handler As EventHandler = Nothing
        handler = Sub(sender, e)
                      Dim box = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm")
                      If box IsNot Nothing Then
                          RemoveHandler Application.Idle, handler
                          box.DialogResult = DialogResult.No
                      End If
                  End Sub
        AddHandler Application.Idle, handler
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_appMenu_Close").PerformClick()
    End Sub

    Private ReadOnly Property System As TubingSystem
        Get
            Return _program.Control(Of TubingSystem)("_activeSystem")
        End Get
    End Property

    Private ReadOnly Property Page As SdoPage
        Get
            Return System.SdoPage
        End Get
    End Property

    ''' <summary>
    ''' Drags the item of tool box list <paramref name="listName"/> whose tag is a
    ''' <typeparamref name="T"/> onto client point (x, y) of the drawing, as UnitTests does.
    ''' </summary>
    Private Sub Drop(Of T)(x As Integer, y As Integer, Optional listName As String = "_unitListView")
        Drop(x, y, listName, Function(tag) TypeOf tag Is T)
    End Sub

    Private Sub Drop(x As Integer, y As Integer, listName As String, isItem As Func(Of Object, Boolean))
        Dim list = _program.Control(Of ListView)(listName)
        Dim item = list.Items.Cast(Of ListViewItem)().First(Function(i) isItem(i.Tag))
        list.SelectedItems.Clear()
        item.Selected = True
        GetType(MainWindow).GetMethod("_unitListView_Click", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(_program.Window, {list, EventArgs.Empty})
        Dim client = Page.WindowClient
        Dim screen = client.PointToScreen(New Point(x, y))
        Dim e As New DragEventArgs(New DataObject(item), 0, screen.X, screen.Y, DragDropEffects.All, DragDropEffects.None)
        ProgramUnderTest.Raise(client, "OnDragEnter", e)
        ProgramUnderTest.Raise(client, "OnDragOver", e)
        ProgramUnderTest.Raise(client, "OnDragDrop", e)
        Dim wrapper = _program.Control(Of SPGDSSdoWrapper)("_sdoWrapper")
        wrapper.EndDragDropMode()
        wrapper.clearGuideShape()
    End Sub

    Private Sub DropAccessory(Of T)(x As Integer, y As Integer)
        Drop(Of T)(x, y, "_accessoryListView")
    End Sub

    Private Function Middle(shape As SdoShape) As Point
        Dim r = shape.RectRegion
        Return Page.ScreenDevice.GetDevicePoint((r.X1 + r.X2) / 2, (r.Y1 + r.Y2) / 2)
    End Function

    Private Sub Mouse(onMethod As String, button As MouseButtons, pt As Point)
        ProgramUnderTest.Raise(Page.WindowClient, onMethod, New MouseEventArgs(button, 1, pt.X, pt.Y, 0))
    End Sub

    Private Sub Click(pt As Point, Optional button As MouseButtons = MouseButtons.Left)
        Mouse("OnMouseMove", MouseButtons.None, pt)
        Mouse("OnMouseDown", button, pt)
        Mouse("OnMouseUp", button, pt)
        Application.DoEvents()
    End Sub

    ''' <summary>Selects <paramref name="shape"/> and right-clicks it; returns the names of the context menu items shown.</summary>
    Private Function RightClick(shape As SdoShape) As List(Of String)
        Dim menu = _program.Control(Of ContextMenuStrip)("_editContextMenuStrip")
        Click(Middle(shape))
        Click(Middle(shape), MouseButtons.Right)
        Dim shown = menu.Items.Cast(Of ToolStripItem)().Where(Function(i) i.Available).Select(Function(i) i.Name).ToList()
        menu.Close()
        Return shown
    End Function

    Private Sub MenuItem(name As String)
        _program.Control(Of ToolStripMenuItem)(name).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>A control of a dialog by its designer name.</summary>
    Private Shared Function Field(Of T)(form As Object, name As String) As T
        Const flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
        Dim p = form.GetType().GetProperty(name, flags)
        Return CType(If(p IsNot Nothing, p.GetValue(form), form.GetType().GetField(name, flags).GetValue(form)), T)
    End Function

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
        Dim wire = System.ControlWires.Cast(Of ControlWire)().First()
        Assert.Contains("_addDecorationMenuItem", RightClick(wire.Shape))
        Dim before = System.DecorationLineDataList.Count
        MenuItem("_addDecorationMenuItem")
        Assert.True(System.DecorationLineDataList.Count > before)
        Assert.All(System.DecorationLineDataList.Skip(before), Sub(d) Assert.True(Page.Shapes.Contains(d.Shape)))
    End Sub

    <Fact>
    Public Sub PowerWireGetsADecorationAndACircuitBreakerFromItsContextMenu()
        PlaceUnitsAndPipe()
        Ribbon("_powerWiringViewRibbonToggleButton")
        Ribbon("_autoPowerWiringRibbonToggleButton")
        ' Indoor unit supply wires long enough for a breaker (two of them: each item on its own wire).
        Dim wires = System.PowerWires.Cast(Of PowerWire)().Where(Function(w) RightClick(w.Shape).Contains("_addCircuitBreakerMenuItem")).Take(2).ToList()
        Assert.Contains("_addPowerDecorationMenuItem", RightClick(wires(0).Shape))
        MenuItem("_addPowerDecorationMenuItem")
        Assert.NotEmpty(System.PowerDecorationLineDataList)

        Dim count = System.PowerWires.Count
        Dim breakers = System.CircuitBreakerDataList.ToList()
        RightClick(wires(1).Shape)
        MenuItem("_addCircuitBreakerMenuItem")
        Dim breaker = Assert.Single(System.CircuitBreakerDataList.Except(breakers))
        Assert.True(Page.Shapes.Contains(breaker.Shape))
        ' The wire is cut in two at the breaker.
        Assert.Equal(count + 1, System.PowerWires.Count)
    End Sub

    <Fact>
    Public Sub RiserDroppedBetweenTwoFloorsIsDeletedFromItsContextMenu()
        ' System properties: separate drawings per floor, two floors.
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog)
                                                        Field(Of RadioButton)(dialog, "_separateDrawing").Checked = True
                                                        Field(Of TabControl)(dialog, "_propertyTab").SelectedTab = Field(Of TabPage)(dialog, "_floorTabPage")
                                                        Dim grid = Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_floorsGrid")
                                                        For Each floor In {"1F", "2F"}
                                                            Field(Of Button)(dialog, "_newFloorButton").PerformClick()
                                                            grid(grid.Rows.Count - 1, 1) = floor
                                                            grid(grid.Rows.Count - 1, 2) = If(floor = "1F", 0D, 3.5D)
                                                        Next
                                                        Field(Of Button)(dialog, "_okButton").PerformClick()
                                                    End Sub)
        Ribbon("_systemRibbonButton")
        Assert.Equal(2, System.Floors.Count)
        Drop(Of FixedOutdoorUnit)(200, 100)
        Dim before = System.Risers.Cast(Of Riser)().ToList()

        Drop(400, 300, "_accessoryListView", Function(tag) AccessoriesEnum.Riser_Up.Equals(tag))
        ' A riser rising from this floor and its partner coming down on the floor above.
        Dim added = System.Risers.Cast(Of Riser)().Except(before).OrderBy(Function(r) r.Floor.Elevation).ToList()
        Assert.Equal(New RISER_TYPE_ENUM() {RISER_TYPE_ENUM.Rise, RISER_TYPE_ENUM.Descent}, added.Select(Function(r) r.Type).ToArray())

        Assert.Contains("_deleteDownRiserToolStripMenuItem", RightClick(added(0).Shape))
        MenuItem("_deleteDownRiserToolStripMenuItem")
        Assert.Equal(before, System.Risers.Cast(Of Riser)().ToList())
    End Sub

    <Fact>
    Public Sub LeakDetectorInterfaceStartsInAnnouncementModeAndIsDeletedFromItsContextMenu()
        Drop(Of FixedOutdoorUnit)(200, 100)
        DropAccessory(Of FixedLeakDetectorIF)(450, 300)
        Dim ld = System.LeakDetectorIFs.Cast(Of LeakDetectorIF)().Single()
        Assert.NotNull(ld.Master)
        ' Announcement mode shows as a disabled state item; room, battery kit and ventilation stay hidden.
        Assert.Equal({"_deleteMenuItem", "_toolStripSeparator3", "_announcementModeOnToolStripMenuItem"}, RightClick(ld.Shape))
        Assert.False(_program.Control(Of ToolStripMenuItem)("_announcementModeOnToolStripMenuItem").Enabled)
        MenuItem("_deleteMenuItem")
        Assert.Empty(System.LeakDetectorIFs)
        Assert.False(Page.Shapes.Contains(ld.Shape))
    End Sub
End Class
