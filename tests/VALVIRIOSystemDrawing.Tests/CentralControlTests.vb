Imports Belnedex.DrawingObjects

''' <summary>
''' The Central Controls tab of a drag and drop project: each system shows there as a thumbnail,
''' central controllers are dropped from its tool box onto a thumbnail, and the page's context menu
''' sets addresses, links systems on one TCC link and joins relay interfaces with RS485.
''' </summary>
<Collection("program")>
Public Class CentralControlTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    ''' <summary>A new drag and drop project whose first system has an outdoor and an indoor unit.</summary>
    Public Sub New(program As ProgramUnderTest)
        _program = program
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Dim link = _program.Control(Of LinkLabel)("_startDragAndDropModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
        AddUnits()
    End Sub

    ''' <summary>File ▸ Close, answering No to the save question.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

#Region "driving"
    Private ReadOnly Property Doc As Document
        Get
            Return _program.Window.ActiveDocument
        End Get
    End Property

    Private ReadOnly Property Central As CentralControl
        Get
            Return CentralControl.GetInstance(Doc.TubingSystems.ItemOfText("Central Controls"))
        End Get
    End Property

    Private Sub AddUnits()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 300, 350)
    End Sub

    ''' <summary>System ▸ New System, confirming its properties, with an outdoor and an indoor unit.</summary>
    Private Function NewSystem() As TubingSystem
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_systemAddRibbonButton").PerformClick()
        AddUnits()
        Return _program.Control(Of TubingSystem)("_activeSystem")
    End Function

    Private Sub Mouse(onMethod As String, button As MouseButtons, pt As Point)
        ProgramUnderTest.Raise(_program.Page.WindowClient, onMethod, New MouseEventArgs(button, 1, pt.X, pt.Y, 0))
    End Sub

    Private Sub ShowTab(text As String)
        Dim tab = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
        tab.SelectedTab = tab.TabPages.Cast(Of C1.Win.C1Command.C1DockingTabPage)().First(Function(p) CType(p.Tag, TubingSystem).Text = text)
        Application.DoEvents()
    End Sub

    Private Function ThumbnailOf(system As TubingSystem) As SdoImageShape
        Return CentralControl.GetThumbnailImageGroup(system.Key.ToString).Items.Single(Function(t) t.SystemKey = system.Key.ToString).tagetObject
    End Function

    ''' <summary>Whether the thumbnail's image has anything drawn on it (neither white nor transparent).</summary>
    Private Shared Function Drawn(thumbnail As SdoImageShape) As Boolean
        Dim bmp = New Bitmap(thumbnail.Image)
        Return (From x In Enumerable.Range(0, bmp.Width) From y In Enumerable.Range(0, bmp.Height) Let c = bmp.GetPixel(x, y) Where c.A > 0 AndAlso c.ToArgb() <> Color.White.ToArgb()).Any()
    End Function

    ''' <summary>Sets the cell of column (a ColumnKeys name) in each row whose address item matches (none if no row does).</summary>
    Private Shared Sub SetCell(dialog As AddressSettingDialog, column As String, row As Func(Of ControllerAddressItem, Boolean), value As String)
        Dim grid = ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_mainGrid")
        Dim col = ProgramUnderTest.Field(Of IDictionary)(dialog, "_cols").Keys.Cast(Of Object)().Select(Function(k) k.ToString()).ToList().IndexOf(column)
        For Each r In Enumerable.Range(1, grid.Rows.Count - 1).Where(Function(i) row(CType(grid.GetUserData(i, 0), ControllerAddressItem)))
            grid(r, col) = value
        Next
    End Sub

    ''' <summary>Clicks a context menu item whose dialog edit then confirms (cancels where OK is disabled).</summary>
    Private Sub MenuItem(Of T As Form)(name As String, edit As Action(Of T))
        ProgramUnderTest.WhenShown(Of T)(Sub(dialog)
                                             edit(dialog)
                                             Dim ok = ProgramUnderTest.Field(Of Button)(dialog, "_okButton")
                                             If Not ok.Enabled Then ok = ProgramUnderTest.Field(Of Button)(dialog, "_cancelButton")
                                             ok.PerformClick()
                                         End Sub)
        _program.MenuItem(name)
    End Sub

    ''' <summary>Context menu ▸ Property of an indoor unit of the active system: header of a new group, or follower of one.</summary>
    Private Sub SetGroupControl(unit As IndoorUnit, radio As String, group As String)
        _program.RightClick(unit.Shape)
        ProgramUnderTest.WhenShown(Of IndoorUnitProperty)(
            Sub(dialog)
                ProgramUnderTest.Field(Of RadioButton)(dialog, radio).Checked = True
                Dim combo = ProgramUnderTest.Field(Of ComboBox)(dialog, "_groupComboBox")
                If radio = "_ctlHeaderRadioButton" Then combo.Text = group Else combo.SelectedItem = group
                ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
            End Sub)
        _program.MenuItem("_propertyMenuItem")
    End Sub
#End Region

    ''' <summary>
    ''' Showing the Central Controls tab gives every system a thumbnail drawn from its page, a new
    ''' system one more, right of the first.
    ''' </summary>
    <Fact>
    Public Sub ShowingTheTabGivesEachSystemAThumbnailOfItsDrawing()
        Dim first = _program.Control(Of TubingSystem)("_activeSystem")
        ShowTab("Central Controls")
        Dim thumbnail = ThumbnailOf(first)
        Assert.Contains(thumbnail, _program.Page.Shapes.Cast(Of SdoShape)())
        Assert.True(Drawn(thumbnail))

        ShowTab(first.Text)
        Dim second = NewSystem()
        thumbnail.Image = New Bitmap(260, 260)
        ShowTab("Central Controls")
        Assert.Equal(2, CentralControl.GetThumbnailGroups().Count)
        Assert.True(Drawn(thumbnail))
        Assert.True(ThumbnailOf(second).Pin.X > ThumbnailOf(first).Pin.X)
    End Sub

    ''' <summary>
    ''' Leaving the Central Controls tab for a system brings the system back in its initial piping view,
    ''' with the tool box's units usable.
    ''' </summary>
    <Fact>
    Public Sub LeavingTheTabReturnsTheSystemToPipingView()
        Dim system = _program.Control(Of TubingSystem)("_activeSystem")
        ShowTab("Central Controls")
        Assert.True(_program.Control(Of C1.Win.C1Ribbon.RibbonToggleButton)("_wireViewRibbonToggleButton").Pressed)
        ShowTab(system.Text)
        Assert.True(_program.Control(Of C1.Win.C1Ribbon.RibbonToggleButton)("_pipeViewRibbonToggleButton").Pressed)
        Assert.Equal(GlobalModule.InputModeTypes.Normal, _program.Control(Of SPGDSSdoWrapper)("_sdoWrapper").InputMode)
        Assert.True(_program.Control(Of ListView)("_unitListView").Enabled)
        ' Its tabs can be moved again, as before the Central Controls tab (they stayed fixed until the next switch).
        Assert.True(_program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab").CanMoveTabs)
    End Sub

    ''' <summary>
    ''' A central controller dropped onto a system's thumbnail gives the system's outdoor unit its
    ''' U3,U4 central control line on the system's page.
    ''' </summary>
    <Fact>
    Public Sub SystemUnderACentralControllerIsWiredToIt()
        Dim system = _program.Control(Of TubingSystem)("_activeSystem")
        ShowTab("Central Controls")
        _program.DropController(2, ThumbnailOf(system))
        ShowTab(system.Text)
        ' Its units and controller are all new: the line is U3,U4, not the mixed Uh(U3,U4).
        Assert.Contains(system.SdoPage.Shapes.OfType(Of SdoTextShape)(), Function(t) t.Text.StartsWith("U3,U4"))
    End Sub

    ''' <summary>
    ''' Deleting a system (the tab's Delete System) takes its thumbnail off the Central Controls page,
    ''' with the controllers of the group it leaves empty.
    ''' </summary>
    <Fact>
    Public Sub DeletingASystemTakesItsThumbnailAndItsGroupsControllers()
        Dim first = _program.Control(Of TubingSystem)("_activeSystem")
        Dim second = NewSystem()
        ShowTab("Central Controls")
        Dim thumbnail = ThumbnailOf(second)
        Dim manager = _program.DropController(2, thumbnail)
        ShowTab(second.Text)
        ProgramUnderTest.Answer("Yes")
        _program.Control(Of ToolStripMenuItem)("_deleteSystemMenuItem").PerformClick()
        ShowTab("Central Controls")
        Assert.Null(CentralControl.GetThumbnailImageGroup(second.Key.ToString))
        Assert.Single(CentralControl.GetThumbnailGroups())
        Assert.DoesNotContain(thumbnail, _program.Page.Shapes.Cast(Of SdoShape)())
        Assert.DoesNotContain(manager, Central.ControllerImages)
        Assert.DoesNotContain(manager.ImageShape, _program.Page.Shapes.Cast(Of SdoShape)())
        Assert.Contains(ThumbnailOf(first), _program.Page.Shapes.Cast(Of SdoShape)())
    End Sub

    ''' <summary>
    ''' A central controller dropped from the tool box onto a system's thumbnail heads that system's
    ''' TCC link, wired down to the thumbnail.
    ''' </summary>
    <Fact>
    Public Sub ControllerDroppedOnAThumbnailHeadsItsSystem()
        Dim system = _program.Control(Of TubingSystem)("_activeSystem")
        ShowTab("Central Controls")
        Dim wires = _program.Page.Shapes.Cast(Of SdoShape)().Count(Function(s) TypeOf s.Tag Is ControlWire)
        Dim manager = _program.DropController(2, ThumbnailOf(system))
        Assert.True(manager.IsManager)
        Assert.Equal(CentralControl.GetThumbnailImageGroup(system.Key.ToString).Key, manager.GroupKey)
        Assert.Same(manager, CentralControl.SearchParentMost(system.Key))
        Assert.True(_program.Page.Shapes.Cast(Of SdoShape)().Count(Function(s) TypeOf s.Tag Is ControlWire) > wires)
    End Sub

    ''' <summary>
    ''' Address setting from a thumbnail's context menu sets the system address of its outdoor unit;
    ''' that of the manager on it lists the system's indoor unit and sets its central address.
    ''' </summary>
    <Fact>
    Public Sub AddressSettingOnAThumbnailSetsItsSystemAddress()
        Dim system = _program.Control(Of TubingSystem)("_activeSystem")
        ShowTab("Central Controls")
        Assert.Contains("_addressSettingMenuItem", _program.RightClick(ThumbnailOf(system)))
        MenuItem(Of AddressSettingDialog)("_addressSettingMenuItem", Sub(dialog) SetCell(dialog, "系統アドレス", Function(a) a.LinkedObjectType = ObjectTypeKeys.室外機, "5"))
        Assert.Equal("5", system.OutdoorUnits.First.Address.SystemAddress)

        Dim manager = _program.DropController(2, ThumbnailOf(system))
        Assert.Contains("_addressSettingMenuItem", _program.RightClick(manager.ImageShape))
        Dim unit = system.IndoorUnits.First
        MenuItem(Of AddressSettingDialog)("_addressSettingMenuItem", Sub(dialog) SetCell(dialog, "集中アドレス", Function(a) a.LinkedObject Is unit, "3"))
        Dim items = ProgramUnderTest.Field(Of List(Of ControllerAddressItems))(Central, "_controllerAddress")(manager.AddressKey)
        Assert.Equal("3", items.Single(Function(a) a.LinkedObject Is unit).CentralizationAddress)
    End Sub

    ''' <summary>
    ''' Smart managers on two systems' thumbnails head a line each: no line limit error, and the second one's
    ''' context menu offers Address Setting.
    ''' </summary>
    <Fact>
    Public Sub ManagersOfTwoSystemsHeadALineEach()
        Dim first = _program.Control(Of TubingSystem)("_activeSystem")
        Dim second = NewSystem()
        ShowTab("Central Controls")
        _program.DropController(2, ThumbnailOf(first))
        Dim manager = _program.DropController(2, ThumbnailOf(second))
        Dim lineLimit = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0063M0016")
        Assert.DoesNotContain(Doc.TubingSystems.ItemOfText("Central Controls").ErrorLists, Function(e) e.ErrorMessage = lineLimit)
        Assert.Contains("_addressSettingMenuItem", _program.RightClick(manager.ImageShape))
    End Sub

    ''' <summary>
    ''' Two controllers of the first system's group set to the lines of the second's and the third's groups to its
    ''' right: both of those groups are checked, the second's 65 indoor units over the 64 of its link (only the
    ''' group of the last controller was checked, and the other went unchecked).
    ''' </summary>
    <Fact>
    Public Sub EachGroupThatALineIsSetToIsChecked()
        Dim first = _program.Control(Of TubingSystem)("_activeSystem")
        Dim second = NewSystem()
        For i = 0 To 63
            _program.DropFromToolBox(1, 40 + (i Mod 16) * 70, 450 + (i \ 16) * 70)
        Next
        Assert.Equal(65, second.IndoorUnits.Count)
        Dim third = NewSystem()
        ShowTab("Central Controls")
        Dim manager = _program.DropController(2, ThumbnailOf(first))
        Dim controllers = {manager, _program.DropController(2, manager.ImageShape)}
        Assert.Equal(manager.GroupKey, controllers(1).GroupKey)
        ' The second, on top, dragged with the mouse onto the third's group on its right. The first lies under it at
        ' the same pin, out of the mouse's reach, so its move onto the second's group goes to LineSetting as the
        ' move handler passes it.
        Dim start = _program.Middle(controllers(1).ImageShape)
        Dim target = _program.Middle(ThumbnailOf(third))
        _program.ClickPage(start)
        Mouse("OnMouseDown", MouseButtons.Left, start)
        Mouse("OnMouseMove", MouseButtons.Left, target)
        Mouse("OnMouseUp", MouseButtons.Left, target)
        Dim groups = CentralControl.GetThumbnailGroups()
        Dim afterPin = ThumbnailOf(second).Pin
        Central.ControllerImages.LineSetting(controllers(0).ImageShape.Pin, afterPin, controllers(0).ImageShape, groups.GetGroup(afterPin), groups.Max(Function(g) g.MaxX))
        Assert.Equal(Of Integer?)(CentralControl.GetThumbnailImageGroup(second.Key.ToString).Key, controllers(0).GroupKeyLineSetting)
        Assert.Equal(Of Integer?)(CentralControl.GetThumbnailImageGroup(third.Key.ToString).Key, controllers(1).GroupKeyLineSetting)
        CentralControl.ErrorCheckCentralControls()
        Dim overLink = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0063M0248")
        Assert.Contains(Doc.TubingSystems.ItemOfText("Central Controls").ErrorLists, Function(e) e.ErrorMessage.StartsWith(overLink) AndAlso e.RelatedObjects.Contains(ThumbnailOf(second)))
    End Sub

    ''' <summary>The relay interface's context menu names it and sets its address.</summary>
    <Fact>
    Public Sub RelayInterfaceAddressIsSetFromItsContextMenu()
        Dim system = _program.Control(Of TubingSystem)("_activeSystem")
        ShowTab("Central Controls")
        Dim relay = _program.DropController(3, ThumbnailOf(system))
        Assert.Contains("_settingOfRelayIFAddressToolStripMenuItem", _program.RightClick(relay.ImageShape))
        MenuItem(Of RelayInterfaceDialog)("_settingOfRelayIFAddressToolStripMenuItem",
                                          Sub(dialog)
                                              ProgramUnderTest.Field(Of TextBox)(dialog, "_netRelayNameTextBox").Text = "Relay A"
                                              ProgramUnderTest.Field(Of NumericUpDown)(dialog, "_netRelayAddress").Value = 3
                                          End Sub)
        Assert.Equal("Relay A", relay.NetRelayName)
        Assert.Equal(3, relay.NetRelayAddress)
    End Sub

    ''' <summary>
    ''' The manager's address table keeps its rows' relay interface address (none, 0, where its group
    ''' has no relay interface) when its Address Setting is opened again: the line number stays out of it.
    ''' </summary>
    <Fact>
    Public Sub ReopenedAddressSettingKeepsTheRelayInterfaceAddress()
        Dim system = _program.Control(Of TubingSystem)("_activeSystem")
        ShowTab("Central Controls")
        Dim manager = _program.DropController(2, ThumbnailOf(system))
        Dim unit = system.IndoorUnits.First
        For Each time In {1, 2}
            Assert.Contains("_addressSettingMenuItem", _program.RightClick(manager.ImageShape))
            MenuItem(Of AddressSettingDialog)("_addressSettingMenuItem", Sub(dialog) Return)
        Next
        Dim items = ProgramUnderTest.Field(Of List(Of ControllerAddressItems))(Central, "_controllerAddress")(manager.AddressKey)
        Assert.Equal("0", items.Single(Function(a) a.LinkedObject Is unit).RelayInterfaceAddress)
    End Sub

    ''' <summary>
    ''' Relay interfaces of two systems selected together are joined with RS485; two thumbnails
    ''' selected together go onto one TCC link.
    ''' </summary>
    <Fact>
    Public Sub RelayInterfacesJoinWithRs485AndSystemsShareATccLink()
        Dim first = _program.Control(Of TubingSystem)("_activeSystem")
        ShowTab(first.Text)
        Dim second = NewSystem()
        ShowTab("Central Controls")
        Dim relays = {_program.DropController(3, ThumbnailOf(first)), _program.DropController(3, ThumbnailOf(second))}
        Assert.Contains("_joinWithRS485MenuItem", _program.RightClick(relays(0).ImageShape, relays(1).ImageShape))
        _program.MenuItem("_joinWithRS485MenuItem")
        Dim joined = Central.ControllerImages.JoinRs485Setting
        Assert.Equal(joined(relays(0).Key), joined(relays(1).Key))

        Assert.Contains("_makeTCCLinkMenuItem", _program.RightClick(ThumbnailOf(first), ThumbnailOf(second)))
        _program.MenuItem("_makeTCCLinkMenuItem")
        Assert.Same(CentralControl.GetThumbnailImageGroup(first.Key.ToString), CentralControl.GetThumbnailImageGroup(second.Key.ToString))
        ' The shared group's rectangle spans from its first thumbnail to its last (its width was their sum).
        Dim group = CentralControl.GetThumbnailImageGroup(first.Key.ToString)
        Assert.Equal(group.MaxX - group.MinX, group.Rect.Width)
    End Sub

    ''' <summary>
    ''' Relay interfaces joined with RS485 are linked on the Central Controls page: two by one wire, a
    ''' third joined to them by a second.
    ''' </summary>
    <Fact>
    Public Sub RelayInterfacesJoinedWithRs485AreWiredTogether()
        Dim systems = {_program.Control(Of TubingSystem)("_activeSystem"), NewSystem(), NewSystem()}
        ShowTab("Central Controls")
        Dim relays = systems.Select(Function(s) _program.DropController(3, ThumbnailOf(s))).ToArray()
        Dim wires = Function() _program.Page.Shapes.Cast(Of SdoShape)().Count(Function(s) TypeOf s.Tag Is ControlWire AndAlso CType(s.Tag, ControlWire).Type = GlobalModule.ControlWireTypeKeys.CentralControl_ConnectNetRelayWire)
        _program.RightClick(relays(0).ImageShape, relays(1).ImageShape)
        _program.MenuItem("_joinWithRS485MenuItem")
        Assert.Equal(1, wires())
        _program.RightClick(relays(1).ImageShape, relays(2).ImageShape)
        _program.MenuItem("_joinWithRS485MenuItem")
        Assert.Equal(2, wires())
    End Sub

    ''' <summary>
    ''' Editing a system's properties keeps the Central Controls page: its thumbnail and the
    ''' controller on it stay.
    ''' </summary>
    <Fact>
    Public Sub SystemPropertiesKeepTheSystemsControllers()
        Dim system = _program.Control(Of TubingSystem)("_activeSystem")
        ShowTab("Central Controls")
        Dim manager = _program.DropController(2, ThumbnailOf(system))
        ShowTab(system.Text)
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog) ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick())
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_systemRibbonButton").PerformClick()
        ShowTab("Central Controls")
        Assert.Same(manager, CentralControl.SearchParentMost(system.Key))
        Assert.Contains(manager.ImageShape, _program.Page.Shapes.Cast(Of SdoShape)())
    End Sub

    ''' <summary>
    ''' A saved project opens with its Central Controls page: the system's thumbnail, the
    ''' controller that heads it and its one link line (the redraw on opening kept the saved line
    ''' and drew a second).
    ''' </summary>
    <Fact>
    Public Sub SavedProjectOpensWithItsThumbnailsAndControllers()
        Dim system = _program.Control(Of TubingSystem)("_activeSystem")
        ShowTab("Central Controls")
        _program.DropController(2, ThumbnailOf(system))
        Dim target = IO.Path.Combine(_program.UserFolder, Guid.NewGuid().ToString("N") & Document.DefaultFileExtension)
        ProgramUnderTest.ChooseFile(target)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_appMenu_SaveAs").PerformClick()
        _program.CloseProject()

        ProgramUnderTest.ChooseFile(target)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_appMenu_Open").PerformClick()
        Dim opened = Doc.TubingSystems.Item(system.Key)
        ShowTab("Central Controls")
        Assert.Single(CentralControl.GetThumbnailGroups())
        Assert.Contains(ThumbnailOf(opened), _program.Page.Shapes.Cast(Of SdoShape)())
        Assert.True(CentralControl.SearchParentMost(opened.Key).IsManager)
        Dim central = Doc.TubingSystems.ItemOfText("Central Controls")
        Assert.Single(central.ControlWires.Cast(Of ControlWire)())
        Assert.Single(central.SdoPage.Shapes.Cast(Of SdoShape)(), Function(s) TypeOf s.Tag Is ControlWire)
    End Sub

    ''' <summary>
    ''' Each ventilator placed from the Ventilators tab gets a thumbnail of its own (key "HE" and its key),
    ''' right of the others and showing its image: a central controller dropped onto the second's heads
    ''' that ventilator, wired down to it, and the thumbnail's address setting lists the ventilator's row.
    ''' </summary>
    <Fact>
    Public Sub VentilatorThumbnailTakesACentralControllerAndItsAddress()
        ShowTab("Ventilators")
        _program.Drop(300, 200, "_heatExchangerListView", Function(tag) True)
        _program.Drop(500, 200, "_heatExchangerListView", Function(tag) True)
        Dim ventilator = _program.Control(Of TubingSystem)("_activeSystem").Ventilators.Cast(Of Ventilator)().Last()
        ' Its model's remote controllers are linked to the controller table (they stayed Nothing).
        Assert.NotEmpty(ventilator.Master.RemoteControllers)
        Assert.All(ventilator.Master.RemoteControllers, Sub(rc) Assert.Same(FixedDatas.RemoteControllers(rc.Key), rc.Value))
        ShowTab("Central Controls")
        Dim thumbnail = CentralControl.GetThumbnailImageGroup("HE" & ventilator.Key).Items.Single().tagetObject
        Assert.Same(ventilator.Shape.Image, thumbnail.Image)
        Dim wires = _program.Page.Shapes.Cast(Of SdoShape)().Count(Function(s) TypeOf s.Tag Is ControlWire)
        Dim manager = _program.DropController(2, thumbnail)
        Assert.Same(manager, CentralControl.SearchParentMostVentilator(ventilator.Key, False))
        Assert.True(_program.Page.Shapes.Cast(Of SdoShape)().Count(Function(s) TypeOf s.Tag Is ControlWire) > wires)

        Assert.Contains("_addressSettingMenuItem", _program.RightClick(thumbnail))
        MenuItem(Of AddressSettingDialog)("_addressSettingMenuItem", Sub(dialog) SetCell(dialog, "室内アドレス", Function(a) a Is ventilator.Address, "7"))
        Assert.Equal("7", ventilator.Address.IndoorUnitAddress)
    End Sub

    ''' <summary>
    ''' Address setting of a smart manager on the thumbnail of a system with an indoor unit lists that
    ''' unit, its outdoor unit name and model left empty.
    ''' </summary>
    <Fact>
    Public Sub AddressSettingListsTheIndoorUnitOfASystemWithoutOutdoorUnit()
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_systemAddRibbonButton").PerformClick()
        _program.DropFromToolBox(1, 300, 350)
        Dim system = _program.Control(Of TubingSystem)("_activeSystem")
        Assert.Empty(system.OutdoorUnits)
        ShowTab("Central Controls")
        Dim manager = _program.DropController(2, ThumbnailOf(system))
        Assert.Contains("_addressSettingMenuItem", _program.RightClick(manager.ImageShape))
        Dim unit = system.IndoorUnits.First
        Dim listed As Boolean = False
        MenuItem(Of AddressSettingDialog)("_addressSettingMenuItem", Sub(dialog)
                                                                         Dim grid = ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_mainGrid")
                                                                         listed = Enumerable.Range(1, grid.Rows.Count - 1).Any(Function(r) CType(grid.GetUserData(r, 0), ControllerAddressItem).LinkedObject Is unit)
                                                                     End Sub)
        Assert.True(listed)
    End Sub

    ''' <summary>
    ''' The outdoor unit of a system whose indoor unit follows a group headed in another system is
    ''' deleted: the checks that follow run through, and on the Central Controls tab a manager dropped
    ''' on the first system's thumbnail heads it.
    ''' </summary>
    <Fact>
    Public Sub OutdoorUnitOfASystemInAnotherSystemsGroupIsDeleted()
        Dim first = _program.Control(Of TubingSystem)("_activeSystem")
        SetGroupControl(first.IndoorUnits.First, "_ctlHeaderRadioButton", "G1")
        Dim second = NewSystem()
        SetGroupControl(second.IndoorUnits.First, "_ctlFollowerRadioButton", "G1")
        _program.RightClick(second.OutdoorUnits.First.Shape)
        _program.MenuItem("_deleteMenuItem")
        Assert.Empty(second.OutdoorUnits)
        Assert.Equal({"G1", "G1"}, {first.IndoorUnits.First.GroupName, second.IndoorUnits.First.GroupName})
        ShowTab("Central Controls")
        Dim manager = _program.DropController(2, ThumbnailOf(first))
        Assert.Same(manager, CentralControl.SearchParentMost(first.Key))
    End Sub
End Class
