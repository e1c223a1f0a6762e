Imports Belnedex.DrawingObjects

''' <summary>
''' Shutoff valves on pipes: dropped from the tool box onto a pipe of a drag and drop project,
''' connected and given a model, and their context menu items (battery kit, safety accessories,
''' safety device location).
''' </summary>
<Collection("program")>
Public Class ValveTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
        _program.NewDragAndDropProject()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    Private ReadOnly Property System As TubingSystem
        Get
            Return _program.Control(Of TubingSystem)("_activeSystem")
        End Get
    End Property

    Private Sub Ribbon(name As String)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)(name).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Selects <paramref name="shape"/> and right-clicks it near a corner (the middle of a
    ''' valve lies under its pipe and texts); returns the names of the menu items shown, sub-items
    ''' included.
    ''' </summary>
    Private Function RightClick(shape As SdoShape) As List(Of String)
        Dim r = shape.RectRegion
        Dim pt = _program.Page.ScreenDevice.GetDevicePoint(r.X1 + 1, r.Y1 + 1)
        Dim menu = _program.Control(Of ContextMenuStrip)("_editContextMenuStrip")
        _program.ClickPage(pt)
        _program.ClickPage(pt, MouseButtons.Right)
        Dim shown = menu.Items.OfType(Of ToolStripMenuItem)().Where(Function(i) i.Available).
            SelectMany(Function(i) {i}.Concat(i.DropDownItems.OfType(Of ToolStripMenuItem)().Where(Function(s) s.Available))).Select(Function(i) i.Name).ToList()
        menu.Close()
        Return shown
    End Function

    ''' <summary>Outdoor unit above, two indoor units below, then Automatic Piping.</summary>
    Private Sub PlaceUnitsAndPipe()
        _program.Drop(300, 100, "_unitListView", Function(tag) TypeOf tag Is FixedOutdoorUnit)
        _program.Drop(150, 400, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit)
        _program.Drop(450, 400, "_unitListView", Function(tag) TypeOf tag Is FixedIndoorUnit)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Ribbon("_autoTubeRibbonButton")
    End Sub

    ''' <summary>The middle of the longest straight run of the pipe that feeds <paramref name="iu"/>, on screen.</summary>
    Private Function OnPipeTo(iu As IndoorUnit) As Point
        Dim pipe = System.Tubes.Cast(Of Tube)().First(Function(t) t.OutItems.Contains(iu))
        Dim v = Enumerable.Range(0, pipe.Shape.Vertexes.Count).Select(Function(k) pipe.Shape.Vertexes.Item(k)).ToList()
        Dim i = Enumerable.Range(0, v.Count - 1).OrderByDescending(Function(k) Math.Abs(v(k + 1).X - v(k).X) + Math.Abs(v(k + 1).Y - v(k).Y)).First()
        Return _program.Page.ScreenDevice.GetDevicePoint((v(i).X + v(i + 1).X) / 2, (v(i).Y + v(i + 1).Y) / 2)
    End Function

    Private Function DropValveOnPipeTo(iu As IndoorUnit) As ShutoffValve
        Dim pt = OnPipeTo(iu)
        _program.Drop(pt.X, pt.Y, "_accessoryListView", Function(tag) TypeOf tag Is FixedShutoffValve)
        Return System.ShutoffValves.Cast(Of ShutoffValve)().Single()
    End Function

    <Fact>
    Public Sub ShutoffValveDroppedOnAPipeIsConnectedAndItsContextMenuChangesIt()
        PlaceUnitsAndPipe()
        Dim iu = System.IndoorUnits.Cast(Of IndoorUnit)().OrderBy(Function(u) u.Shape.Pin.X).First()
        Dim sv = DropValveOnPipeTo(iu)
        ' The pipe is cut at the valve: a pipe in, a pipe out to the indoor unit, and a model.
        Assert.IsType(Of Tube)(Assert.Single(sv.InItems))
        Assert.Contains(iu, System.Connection.GetBottomConnectedIndoorUnits(sv, Nothing))
        Assert.Equal("SV-S", sv.Master.Model)

        ' A pipe's text offers the text items, not those of a header branch.
        Dim pipeText = System.Comments.Cast(Of Comment)().First(Function(c) sv.OutItems.Contains(c.OwnerObject))
        Assert.Equal({"_resetMenuItem"}, RightClick(CType(pipeText.Shape, SdoShape)))
        ' Zoomed in, as the valve is small and its pipe and texts run over it.
        For i = 1 To 4
            Ribbon("_zoomInRibbonButton")
        Next
        Assert.Superset(New HashSet(Of String) From {"_fssvAccGroupMenu", "_fssvBTMenu", "_fssvACCMenu", "_fssv_GraphMenu"}, New HashSet(Of String)(RightClick(sv.Shape)))
        ProgramUnderTest.WhenShown(Of BatteryKitDialog)(Sub(dialog)
                                                             Dim combo = ProgramUnderTest.Field(Of ComboBox)(dialog, "_no1Combo")
                                                             combo.SelectedItem = combo.Items.OfType(Of FixedIndoorUnit_Option)().First()
                                                             ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                                                         End Sub)
        _program.MenuItem("_fssvBTMenu")
        Assert.Equal("BK-1", Assert.Single(sv.Options).ModelNumber)

        RightClick(sv.Shape)
        ProgramUnderTest.WhenShown(Of UnitAccessorieDialog)(Sub(dialog)
                                                                 Dim grid = ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_accGrid")
                                                                 Dim row = Enumerable.Range(1, grid.Rows.Count - 1).First(Function(r) TypeOf grid.GetUserData(r, 0) Is FixedIndoorUnit_Option)
                                                                 grid.SetCellCheck(row, 0, C1.Win.C1FlexGrid.CheckEnum.Checked)
                                                                 ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                                                             End Sub)
        _program.MenuItem("_fssvACCMenu")
        Assert.Equal("LDIF-K1", Assert.Single(sv.LeakDetectors).ModelNumber)
        ' The valve's text selected alone offers the same item, which opens the dialog for the valve.
        Dim text = System.Comments.Cast(Of Comment)().First(Function(c) c.OwnerObject Is sv AndAlso c.Shape.LayerKey Mod 1000 = 120)
        Assert.Contains("_resetMenuItem", _program.RightClick(CType(text.Shape, SdoShape)))
        ' The valve stands 40 above its unit, where the pipe's length text covers the middle of its own text.
        _program.Page.Selection.Clear()
        _program.Page.Selection.Add(text.Shape)
        Dim opened As Object = Nothing
        ProgramUnderTest.WhenShown(Of UnitAccessorieDialog)(Sub(dialog)
                                                                 opened = dialog
                                                                 dialog.Close()
                                                             End Sub)
        _program.MenuItem("_fssvACCMenu")
        Assert.NotNull(opened)

        ' Safety Device Location: one tab per room below the valve, with the pipe length limit
        ' worked out over the floor area (a 2.5 m high room) up to the valve's cap of 500 m.
        Dim room = System.Rooms.Add()
        room.RoomName = "Office"
        room.Area = 100
        room.Volume = 250
        iu.Room = room
        Assert.Contains("_fssv_GraphMenu", RightClick(sv.Shape))
        Dim tabs As String() = Nothing
        Dim limits As DataTable = Nothing
        Dim openLimits = Sub()
                             ProgramUnderTest.WhenShown(Of FS_SV_PipeLimitDialog)(Sub(dialog)
                                                                                      Dim tabControl = ProgramUnderTest.Field(Of TabControl)(dialog, "_mainTabControl")
                                                                                      tabs = tabControl.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text).ToArray()
                                                                                      Dim chart = tabControl.TabPages(0).Controls(0)
                                                                                      limits = CType(chart.GetType().GetProperty("DataSource").GetValue(chart), DataSet).Tables(0)
                                                                                      dialog.Close()
                                                                                  End Sub)
                             _program.MenuItem("_fssv_GraphMenu")
                         End Sub
        openLimits()
        Assert.Equal({"Office"}, tabs)
        Dim limit = Function(area As Integer) limits.Rows.Cast(Of DataRow)().Where(Function(r) CInt(r("Area")) = area).Select(Function(r) CDec(r("Limit"))).Single()
        Assert.InRange(limit(100), 1D, 499D)
        ' The error check's limit for the room, worked out over the same units' horsepower.
        System.ErrorCheck()
        Assert.Equal(room.R32Information.LimitLength, limit(100))
        Assert.Equal(500D, limits.Rows.Cast(Of DataRow)().Max(Function(r) CDec(r("Limit"))))
        ' A small room with pump down chosen (the rooms grid's 1): the units' refrigerant goes back to the outdoor
        ' unit, in the dialog as in the check.
        room.Area = 10
        room.R32Safety = R32SafetyMeasurements.PumpDown
        System.ErrorCheck()
        openLimits()
        Assert.Equal(room.R32Information.LimitLength, limit(10))
    End Sub

    ''' <summary>
    ''' The R32 limit of the pipe length below a shutoff valve grows with the floor area of the
    ''' room it serves: 100 m below the valve exceed a 10 m² room's limit (2.5 x 0.307^1.25 x 2.2 m x sqrt(10) less
    ''' 0.2 per HP, over 0.054 kg/m: 69 m), not a 100 m² room's.
    ''' </summary>
    <Fact>
    Public Sub ShutoffValveDownLengthLimitIsExceededInASmallRoomOnly()
        PlaceUnitsAndPipe()
        Dim iu = System.IndoorUnits.Cast(Of IndoorUnit)().OrderBy(Function(u) u.Shape.Pin.X).First()
        Dim sv = DropValveOnPipeTo(iu)
        sv.OutItems.Cast(Of Tube)().Single().Length = 100D
        Dim room = System.Rooms.Add()
        room.RoomName = "Office"
        iu.Room = room

        room.Area = 10
        System.ErrorCheck()
        Assert.True(room.FsSvLengthError)
        Assert.Equal(69D, room.R32Information.LimitLength)

        room.Area = 100
        System.ErrorCheck()
        Assert.False(room.FsSvLengthError)
        Assert.True(room.R32Information.LimitLength > 0D)
        ' Undo of the drop takes the valve off the page with its leak detector icon (the icon stayed).
        Ribbon("_undoRibbonButton")
        Assert.DoesNotContain(_program.Page.Shapes.Cast(Of SdoShape)(), Function(s) s.Tag Is sv)
    End Sub
    ''' <summary>
    ''' Two shutoff valves, each with a battery kit: each shows its own battery icon beside it (the
    ''' second's icons took the first's away, as every valve or flow selector icon on the layer was
    ''' taken for the one being drawn).
    ''' </summary>
    <Fact>
    Public Sub EachShutoffValveKeepsItsOwnBatteryIcon()
        PlaceUnitsAndPipe()
        For Each iu In System.IndoorUnits.Cast(Of IndoorUnit)().OrderBy(Function(u) u.Shape.Pin.X).ToList()
            Dim pt = OnPipeTo(iu)
            _program.Drop(pt.X, pt.Y, "_accessoryListView", Function(tag) TypeOf tag Is FixedShutoffValve)
        Next
        Dim valves = System.ShutoffValves.Cast(Of ShutoffValve)().ToList()
        Assert.Equal(2, valves.Count)
        For i = 1 To 4
            Ribbon("_zoomInRibbonButton")
        Next
        For Each sv In valves
            Assert.Contains("_fssvBTMenu", RightClick(sv.Shape))
            ProgramUnderTest.WhenShown(Of BatteryKitDialog)(Sub(dialog)
                                                                 Dim combo = ProgramUnderTest.Field(Of ComboBox)(dialog, "_no1Combo")
                                                                 combo.SelectedItem = combo.Items.OfType(Of FixedIndoorUnit_Option)().First()
                                                                 ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                                                             End Sub)
            _program.MenuItem("_fssvBTMenu")
            Assert.Single(sv.Options)
        Next
        For Each sv In valves
            Dim icon = Assert.Single(_program.Page.Shapes.Cast(Of SdoShape)().Where(Function(s) s.LayerKey = ReservedLayerKeys.Icon AndAlso TypeOf s Is SdoImageShape AndAlso s.Tag Is sv))
            Assert.Equal({sv.Shape.Pin.X - 10, sv.Shape.Pin.Y + 10}, {icon.Pin.X, icon.Pin.Y})
        Next
    End Sub

    ''' <summary>
    ''' A shutoff valve on the main pipe serving a pump-down room and an individual-measure room of 470 m² each:
    ''' the shorter limit without pump down (497 m, under the valve's cap of 500 m) is exceeded by 499 m of pipe below
    ''' the valve, and the rooms get a floor area they need (the cap reached with pump down was kept, and no area was
    ''' worked out).
    ''' </summary>
    <Fact>
    Public Sub ShutoffValveServingMixedSafetyRoomsGivesTheRoomsANeededArea()
        PlaceUnitsAndPipe()
        Dim v = Enumerable.Range(0, System.MainTube.Shape.Vertexes.Count).Select(Function(k) System.MainTube.Shape.Vertexes.Item(k)).ToList()
        Dim i = Enumerable.Range(0, v.Count - 1).OrderByDescending(Function(k) Math.Abs(v(k + 1).X - v(k).X) + Math.Abs(v(k + 1).Y - v(k).Y)).First()
        Dim pt = _program.Page.ScreenDevice.GetDevicePoint((v(i).X + v(i + 1).X) / 2, (v(i).Y + v(i + 1).Y) / 2)
        _program.Drop(pt.X, pt.Y, "_accessoryListView", Function(tag) TypeOf tag Is FixedShutoffValve)
        Dim sv = System.ShutoffValves.Cast(Of ShutoffValve)().Single()
        Assert.Equal(2, System.Connection.GetBottomConnectedIndoorUnits(sv, Nothing).Count)
        For Each t As Tube In System.Tubes
            t.Length = If(sv.OutItems.Contains(t), 497D, 1D)
        Next
        Dim rooms = New List(Of Room)
        For Each iu As IndoorUnit In System.IndoorUnits
            Dim room = System.Rooms.Add()
            room.RoomName = "Room " & (rooms.Count + 1)
            room.Area = 470
            room.R32Safety = If(rooms.Count = 0, R32SafetyMeasurements.Individual, R32SafetyMeasurements.PumpDown)
            iu.Room = room
            rooms.Add(room)
        Next

        System.ErrorCheck()
        For Each room In rooms
            Assert.Equal(497D, room.R32Information.LimitLength)
            Assert.True(room.FsSvLengthError)
            Assert.True(room.FsSvErrorArea > room.Area)
        Next
    End Sub
    ''' <summary>A ball valve dropped off any pipe is refused with a message that says why (it was empty).</summary>
    <Fact>
    Public Sub BallValveDroppedOffAPipeIsRefusedWithItsReason()
        Dim text As String = Nothing
        ProgramUnderTest.Answer("OK", Sub(box) text = ProgramUnderTest.Field(Of String)(box, "msgbox_text"))
        _program.Drop(450, 500, "_accessoryListView", Function(tag) Equals(tag, AccessoriesEnum.BallValve))
        Assert.Empty(System.BallValves)
        Assert.False(String.IsNullOrEmpty(text))
    End Sub
End Class
