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

    ''' <summary>Drags the item of a tool box list that <paramref name="isItem"/> picks onto client point <paramref name="pt"/> of the drawing.</summary>
    Private Sub Drop(pt As Point, listName As String, isItem As Func(Of Object, Boolean))
        Dim list = _program.Control(Of ListView)(listName)
        Dim item = list.Items.Cast(Of ListViewItem)().First(Function(i) isItem(i.Tag))
        list.SelectedItems.Clear()
        item.Selected = True
        GetType(MainWindow).GetMethod("_unitListView_Click", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(_program.Window, {list, EventArgs.Empty})
        Dim screen = Page.WindowClient.PointToScreen(pt)
        Dim e As New DragEventArgs(New DataObject(item), 0, screen.X, screen.Y, DragDropEffects.All, DragDropEffects.None)
        ProgramUnderTest.Raise(Page.WindowClient, "OnDragEnter", e)
        ProgramUnderTest.Raise(Page.WindowClient, "OnDragOver", e)
        ProgramUnderTest.Raise(Page.WindowClient, "OnDragDrop", e)
        Dim wrapper = _program.Control(Of SPGDSSdoWrapper)("_sdoWrapper")
        wrapper.EndDragDropMode()
        wrapper.clearGuideShape()
    End Sub

    Private Sub Drop(Of T)(x As Integer, y As Integer, Optional listName As String = "_unitListView")
        Drop(New Point(x, y), listName, Function(tag) TypeOf tag Is T)
    End Sub

    Private Sub Mouse(onMethod As String, button As MouseButtons, pt As Point)
        ProgramUnderTest.Raise(Page.WindowClient, onMethod, New MouseEventArgs(button, 1, pt.X, pt.Y, 0))
    End Sub

    Private Sub Click(pt As Point, Optional button As MouseButtons = MouseButtons.Left)
        Mouse("OnMouseMove", MouseButtons.None, pt)
        Mouse("OnMouseDown", button, pt)
        Mouse("OnMouseUp", button, pt)
        Application.DoEvents()
    End Sub

    Private Function Middle(shape As SdoShape) As Point
        Dim r = shape.RectRegion
        Return Page.ScreenDevice.GetDevicePoint(r.X1 + 2, (r.Y1 + r.Y2) / 2)
    End Function

    ''' <summary>Selects <paramref name="shape"/> and right-clicks it; returns the names of the context menu items shown, sub-items included.</summary>
    Private Function RightClick(shape As SdoShape) As List(Of String)
        Dim menu = _program.Control(Of ContextMenuStrip)("_editContextMenuStrip")
        Click(Middle(shape))
        Click(Middle(shape), MouseButtons.Right)
        Dim shown = menu.Items.OfType(Of ToolStripMenuItem)().Where(Function(i) i.Available).
            SelectMany(Function(i) {i}.Concat(i.DropDownItems.OfType(Of ToolStripMenuItem)().Where(Function(s) s.Available))).Select(Function(i) i.Name).ToList()
        menu.Close()
        Return shown
    End Function

    Private Sub MenuItem(name As String)
        _program.Control(Of ToolStripMenuItem)(name).PerformClick()
        Application.DoEvents()
    End Sub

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

    ''' <summary>Outdoor unit above, indoor units below, then Automatic Piping.</summary>
    Private Sub PlaceUnitsAndPipe(ParamArray indoorX As Integer())
        Drop(Of FixedOutdoorUnit)(300, 100)
        For Each x In indoorX
            Drop(Of FixedIndoorUnit)(x, 400)
        Next
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Ribbon("_autoTubeRibbonButton")
    End Sub

    ''' <summary>The middle of the longest straight run of the pipe that feeds <paramref name="iu"/>, on screen.</summary>
    Private Function OnPipeTo(iu As IndoorUnit) As Point
        Dim pipe = System.Tubes.Cast(Of Tube)().First(Function(t) t.OutItems.Contains(iu))
        Dim v = Enumerable.Range(0, pipe.Shape.Vertexes.Count).Select(Function(k) pipe.Shape.Vertexes.Item(k)).ToList()
        Dim i = Enumerable.Range(0, v.Count - 1).OrderByDescending(Function(k) Math.Abs(v(k + 1).X - v(k).X) + Math.Abs(v(k + 1).Y - v(k).Y)).First()
        Return Page.ScreenDevice.GetDevicePoint((v(i).X + v(i + 1).X) / 2, (v(i).Y + v(i + 1).Y) / 2)
    End Function

    Private Function DropValveOnPipeTo(iu As IndoorUnit) As ShutoffValve
        Drop(OnPipeTo(iu), "_accessoryListView", Function(tag) TypeOf tag Is FixedShutoffValve)
        Return System.ShutoffValves.Cast(Of ShutoffValve)().Single()
    End Function

    <Fact>
    Public Sub ShutoffValveDroppedOnAPipeIsConnectedAndItsContextMenuChangesIt()
        PlaceUnitsAndPipe(150, 450)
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
                                                             Dim combo = Field(Of ComboBox)(dialog, "_no1Combo")
                                                             combo.SelectedItem = combo.Items.OfType(Of FixedIndoorUnit_Option)().First()
                                                             Field(Of Button)(dialog, "_okButton").PerformClick()
                                                         End Sub)
        MenuItem("_fssvBTMenu")
        Assert.Equal("BK-1", Assert.Single(sv.Options).ModelNumber)

        RightClick(sv.Shape)
        ProgramUnderTest.WhenShown(Of UnitAccessorieDialog)(Sub(dialog)
                                                                 Dim grid = Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_accGrid")
                                                                 Dim row = Enumerable.Range(1, grid.Rows.Count - 1).First(Function(r) TypeOf grid.GetUserData(r, 0) Is FixedIndoorUnit_Option)
                                                                 grid.SetCellCheck(row, 0, C1.Win.C1FlexGrid.CheckEnum.Checked)
                                                                 Field(Of Button)(dialog, "_okButton").PerformClick()
                                                             End Sub)
        MenuItem("_fssvACCMenu")
        Assert.Equal("LDIF-K1", Assert.Single(sv.LeakDetectors).ModelNumber)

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
        ProgramUnderTest.WhenShown(Of FS_SV_PipeLimitDialog)(Sub(dialog)
                                                                  Dim tabControl = Field(Of TabControl)(dialog, "_mainTabControl")
                                                                  tabs = tabControl.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text).ToArray()
                                                                  Dim chart = tabControl.TabPages(0).Controls(0)
                                                                  limits = CType(chart.GetType().GetProperty("DataSource").GetValue(chart), DataSet).Tables(0)
                                                                  dialog.Close()
                                                              End Sub)
        MenuItem("_fssv_GraphMenu")
        Assert.Equal({"Office"}, tabs)
        Dim limit = Function(area As Integer) limits.Rows.Cast(Of DataRow)().Where(Function(r) CInt(r("Area")) = area).Select(Function(r) CDec(r("Limit"))).Single()
        Assert.InRange(limit(100), 1D, 499D)
        Assert.Equal(500D, limits.Rows.Cast(Of DataRow)().Max(Function(r) CDec(r("Limit"))))
    End Sub

    ''' <summary>
    ''' The R32 limit of the pipe length below a shutoff valve grows with the floor area of the
    ''' room it serves: a small room's limit is 0 (every length exceeds it), a large room's is not.
    ''' </summary>
    <Fact>
    Public Sub ShutoffValveDownLengthLimitIsExceededInASmallRoomOnly()
        PlaceUnitsAndPipe(150, 450)
        Dim iu = System.IndoorUnits.Cast(Of IndoorUnit)().OrderBy(Function(u) u.Shape.Pin.X).First()
        DropValveOnPipeTo(iu)
        Dim room = System.Rooms.Add()
        room.RoomName = "Office"
        iu.Room = room

        room.Area = 10
        System.ErrorCheck()
        Assert.True(room.FsSvLengthError)
        Assert.Equal(0D, room.R32Information.LimitLength)

        room.Area = 100
        System.ErrorCheck()
        Assert.False(room.FsSvLengthError)
        Assert.True(room.R32Information.LimitLength > 0D)
    End Sub
End Class
