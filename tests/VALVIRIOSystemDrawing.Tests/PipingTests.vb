Imports Belnedex.DrawingObjects
Imports C1.Win.C1Ribbon

''' <summary>
''' Piping, wiring and view jobs from the main window's ribbon: a drag-and-drop project with one
''' outdoor and three indoor units dropped from the tool box, then the buttons a user clicks.
''' </summary>
<Collection("program")>
Public Class PipingTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
        ' The new project dialog is accepted as it opens (the start link then builds the system).
        _program.NewDragAndDropProject()
    End Sub

    Private ReadOnly Property System As TubingSystem
        Get
            Return _program.Control(Of TubingSystem)("_activeSystem")
        End Get
    End Property

    ''' <summary>Drops tool-box item <paramref name="item"/> at client point (x, y) of the drawing.</summary>
    Private Sub Click(button As String)
        Dim item = _program.Control(Of Object)(button)
        item.PerformClick()
    End Sub

    ''' <summary>Outdoor unit above, three indoor units in a row below, then Automatic Piping.</summary>
    Private Sub PlaceUnitsAndPipe()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        _program.DropFromToolBox(2, 450, 350)
        _program.DropFromToolBox(1, 700, 350)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Click("_autoTubeRibbonButton")
    End Sub

    <Fact>
    Public Sub AutoPipingConnectsEveryIndoorUnit()
        PlaceUnitsAndPipe()
        Assert.Equal(3, System.IndoorUnits.Count)
        Assert.Equal(3, System.IndoorUnits.Select(Function(iu) iu.Shape.Pin.X).Distinct().Count())
        For Each iu As IndoorUnit In System.IndoorUnits
            Assert.IsType(Of Tube)(Assert.Single(iu.InItems))
        Next
        Assert.Same(System.OutdoorUnits.First, Assert.Single(System.MainTube.InItems))
        Assert.Equal(2, System.Branches.Count)
        ' The piping view shows the pipes it drew.
        Assert.True(System.SdoPage.Layers(ReservedLayerKeys.RefrigerantTubing).Visible)
    End Sub

    ''' <summary>
    ''' A 4-branch header kit dropped from the Accessories tool box, Auto Tubing for Header Branch with the indoor units
    ''' selected, and a pipe drawn from the outdoor unit to the header's inlet: the header is fed and feeds every unit,
    ''' as the 4-branch kit (it lay on the units' layer, where the pipes' tracing finds no header, had 8 outlets, a drawn
    ''' pipe was traced only at the next edit, and the data let no header follow the outdoor unit).
    ''' </summary>
    <Fact>
    Public Sub HeaderKitFedByADrawnPipeFeedsItsIndoorUnits()
        _program.DropFromToolBox(0, 300, 100)
        For Each x In {150, 350, 550}
            _program.DropFromToolBox(1, x, 450)
        Next
        _program.Drop(350, 280, "_accessoryListView", Function(tag) TypeOf tag Is FixedHeaderBranch)
        Dim hj = System.HeaderJoints.Cast(Of HeaderJoint)().Single()
        For Each shape In System.IndoorUnits.Cast(Of IndoorUnit)().Select(Function(iu) CType(iu.Shape, SdoShape)).Concat({hj.Shape})
            _program.Page.Selection.Add(shape)
        Next
        _program.MenuItem("_autoTubingForHeaderBranchMenuItem")
        Dim inlet = hj.Shape.FunctionPoints(0).Location, ou = System.OutdoorUnits.First.Shape.Pin
        Click("_pmodeBtn")
        For Each pt In {ou, New SdoPoint(ou.X, inlet.Y), inlet}
            _program.ClickPage(_program.Page.ScreenDevice.GetDevicePoint(pt.X, pt.Y))
        Next
        _program.ClickPage(_program.Page.ScreenDevice.GetDevicePoint(inlet.X, inlet.Y), MouseButtons.Right)
        Assert.Same(System.OutdoorUnits.First, Assert.Single(Assert.IsType(Of Tube)(Assert.Single(hj.InItems)).InItems))
        Assert.Equal(3, hj.OutItems.Count)
        Assert.Equal("HJ-4", hj.ModelName)
        ' The header is fed: a pipe drawn to the other end of its main pipe is refused.
        Dim tubes = System.Tubes.Count, other = hj.Shape.FunctionPoints(1).Location
        For Each pt In {New SdoPoint(other.X + 60, other.Y), other}
            _program.ClickPage(_program.Page.ScreenDevice.GetDevicePoint(pt.X, pt.Y))
        Next
        _program.ClickPage(_program.Page.ScreenDevice.GetDevicePoint(other.X, other.Y), MouseButtons.Right)
        Assert.Equal(tubes, System.Tubes.Count)
    End Sub

    ''' <summary>
    ''' A system drawn per floor, the outdoor unit and an indoor unit on 1F, an indoor unit on 2F: Automatic Piping
    ''' on each floor joins the pipes at the risers the floors got (they lay on the units' layer, where a pipe's end
    ''' finds no riser), and 2F's power wiring view draws (it failed with "Sequence contains no elements").
    ''' </summary>
    <Fact>
    Public Sub AutoPipingOnEachFloorJoinsThePipesAtTheRisers()
        _program.SeparateDrawingsForTwoFloors()
        _program.PipeTwoFloors()

        Assert.Equal(2, System.Risers.Count)
        Assert.All(System.Risers.Cast(Of Riser)(), Sub(r) Assert.True(r.InItems.Count = 1 AndAlso r.OutItems.Count = 1))
        Assert.All(System.Tubes.Cast(Of Tube)(), Sub(t) Assert.True(t.InItems.Count = 1 AndAlso t.OutItems.Count = 1))
        Assert.All(System.IndoorUnits.Cast(Of IndoorUnit)(), Sub(iu) Assert.IsType(Of Tube)(Assert.Single(iu.InItems)))
        Click("_powerWiringViewRibbonToggleButton")
        Assert.True(System.SdoPage.Layers(System.ConvertToActiveFloorLayerKey(ReservedLayerKeys.PowerSupplyWiring)).Visible)
        ' 1F's outdoor unit wires (drawn as 1F's power wiring view opens) stay when Automatic Power Wiring redraws 2F's (all floors' went).
        _program.ShowFloor("1F")
        Click("_pipeViewRibbonToggleButton")
        Click("_powerWiringViewRibbonToggleButton")
        Dim firstFloor = System.ActiveFloorKey
        Dim wires = System.PowerWires.Cast(Of PowerWire)().Where(Function(w) w.FloorKey = firstFloor).ToList()
        Assert.NotEmpty(wires)
        _program.ShowFloor("2F")
        Click("_autoPowerWiringRibbonToggleButton")
        ProgramUnderTest.Answer("Yes")
        Click("_autoPowerWiringRibbonToggleButton")
        Assert.Equal(wires, System.PowerWires.Cast(Of PowerWire)().Where(Function(w) w.FloorKey = firstFloor).ToList())
    End Sub

    ''' <summary>
    ''' A system drawn on three floors, piped on each: 2F's riser feeds 2F's pipe and 3F's riser, and the pipe length
    ''' below the outdoor unit counts its vertical pipe once (it was counted once per output).
    ''' </summary>
    <Fact>
    Public Sub PipeLengthBelowTheOutdoorUnitCountsARiserOnce()
        _program.SeparateDrawingsForTwoFloors(3)
        _program.PipeTwoFloors()
        _program.ShowFloor("3F")
        _program.DropFromToolBox(1, 450, 350)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        Click("_autoTubeRibbonButton")
        Dim risers = System.Risers.Cast(Of Riser)().ToList()
        Assert.Contains(risers, Function(r) r.OutItems.Count = 2 AndAlso r.Tube IsNot Nothing)
        Dim total = System.Tubes.Cast(Of Tube)().Sum(Function(t) t.Length) + risers.Where(Function(r) r.Tube IsNot Nothing).Sum(Function(r) r.Tube.Length)
        Assert.Equal(total, System.Connection.GetBottomConnectedTubeLength(System.OutdoorUnits.First))
    End Sub

    ''' <summary>
    ''' A system drawn per floor and sized by cooling kW, four DX kits on 2F (44.8 kW below the riser): the pipe up
    ''' the riser is cut to the main pipe's sizes, as the floors' pipes are (it kept its kW row's 31.8 / 15.9).
    ''' </summary>
    <Fact>
    Public Sub RiserPipeSizedByKWIsCutToTheMainPipe()
        _program.SeparateDrawingsForTwoFloors()
        System.PipingFactor = PipingFactors.CoolKW
        _program.ShowFloor("1F")
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        _program.ShowFloor("2F")
        For Each x In {100, 300, 500, 700}
            _program.DropFromToolBox(3, x, 350)
        Next
        For Each floor In {"1F", "2F"}
            _program.ShowFloor(floor)
            ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
            Click("_autoTubeRibbonButton")
        Next
        Dim main = System.MainTube.BasePipes, riser = System.Risers.Cast(Of Riser)().Single(Function(r) r.Tube IsNot Nothing).Tube.BasePipes
        Assert.Equal({main.Gaz, main.Liquid}, {riser.Gaz, riser.Liquid})
    End Sub

    ''' <summary>
    ''' A system drawn per floor, piped on 1F and 2F, a pipe of 2F at 0 m: a double click on the error list's zero
    ''' length row while 1F is shown shows 2F with that pipe selected (the floor stayed at 1F).
    ''' </summary>
    <Fact>
    Public Sub ErrorListDoubleClickShowsTheFloorOfThePipe()
        _program.SeparateDrawingsForTwoFloors()
        _program.PipeTwoFloors()
        Dim pipe = System.Tubes.Cast(Of Tube)().First(Function(t) t.FloorKey = System.ActiveFloorKey)
        For Each t As Tube In System.Tubes
            t.Length = If(t Is pipe, 0D, 10D)
        Next
        System.ErrorCheck()
        _program.ShowFloor("1F")
        Dim grid = _program.Control(Of C1.Win.C1FlexGrid.C1FlexGrid)("_errorListC1FlexGrid")
        Dim cell = grid.GetCellRect(Enumerable.Range(0, grid.Rows.Count).First(Function(r) TypeOf grid.GetUserData(r, 0) Is ErrorListItem AndAlso CType(grid.GetUserData(r, 0), ErrorListItem).RelatedObject Is pipe), 0)
        ProgramUnderTest.Raise(grid, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, cell.X + 2, cell.Y + 2, 0))
        Assert.Equal("2F", System.ActiveFloor.FloorName)
        Assert.Same(pipe.Shape, Assert.Single(System.SdoPage.Selection))
    End Sub

    <Fact>
    Public Sub AutoPipingWarnsWithoutUnitsAndDrawsNothingOnCancel()
        Dim warned = False
        ProgramUnderTest.Answer("OK", Sub() warned = True)
        Click("_autoTubeRibbonButton")
        Assert.True(warned)
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.Cancel)
        Click("_autoTubeRibbonButton")
        Assert.Empty(System.Tubes)
    End Sub

    <Fact>
    Public Sub PipeSizeFollowsTheDownstreamCapacity()
        PlaceUnitsAndPipe()
        Dim main = System.MainTube
        Dim between = System.Tubes.Single(Function(t) TypeOf t.InItems(0) Is Branch AndAlso TypeOf t.OutItems(0) Is Branch)
        Dim toUnits = System.Tubes.Where(Function(t) TypeOf t.OutItems(0) Is IndoorUnit).ToList()
        Assert.Equal(3, toUnits.Count)
        ' Three units behind the main pipe, two behind the pipe between the branches, one on each unit pipe.
        Assert.True(main.BasePipes.Gaz > between.BasePipes.Gaz)
        Assert.All(toUnits, Sub(t) Assert.True(between.BasePipes.Gaz > t.BasePipes.Gaz))
        Assert.All(toUnits, Sub(t) Assert.True(t.BasePipes.Liquid > 0))
    End Sub

    <Fact>
    Public Sub OverLongPipeOrHeightPutsAnErrorInTheErrorList()
        PlaceUnitsAndPipe()
        Dim grid = _program.Control(Of C1.Win.C1FlexGrid.C1FlexGrid)("_errorListC1FlexGrid")
        For Each t As Tube In System.Tubes
            t.Length = 10D
        Next
        System.ErrorCheck()
        Dim rowsWithinLimits = grid.Rows.Count
        Assert.DoesNotContain(System.ErrorLists, Function(e) e.ErrorMessage = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0063M0112"))
        Assert.DoesNotContain(System.ErrorLists, Function(e) e.ErrorMessage = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0063M0108"))
        System.MainTube.Length = 300D
        System.ErrorCheck()
        Assert.Contains(System.ErrorLists, Function(e) e.ErrorMessage = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0063M0112"))
        ' 340 m of pipe in all: the total length limit (300 m, the master data's band for every outdoor unit size) is crossed too.
        Assert.Contains(System.ErrorLists, Function(e) e.ErrorMessage = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0063M0108"))
        Assert.True(grid.Rows.Count > rowsWithinLimits)
        ' A 70 m indoor unit pipe: the farthest equivalent length after the first branch (item 1018, limit 65 m) is crossed.
        System.Tubes.Cast(Of Tube)().First(Function(t) TypeOf t.OutItems(0) Is IndoorUnit).Length = 70D
        System.ErrorCheck()
        Assert.Contains(System.ErrorLists, Function(e) e.ErrorMessage = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0063M0116"))
        ' An indoor unit 51 m above, then 51 m below the outdoor unit: this outdoor unit type checks the height
        ' difference by items 1032 / 1033 (limit 50 m, as the data's OU-IU row), which the master data lacked.
        Dim iu = System.IndoorUnits.Cast(Of IndoorUnit)().First()
        For Each elevation In {51D, -51D}
            iu.Elevation = elevation
            System.ErrorCheck()
            Assert.Contains(System.ErrorLists, Function(e) e.ErrorMessage.EndsWith(If(elevation > 0, "(outdoor unit below)", "(outdoor unit above)")))
        Next
        ' One indoor unit 20 m above and one 11 m below the outdoor unit: 31 m between indoor units crosses the
        ' IU-IU limit (item 1035, 30 m) also with the outdoor unit between them (the row had no limit for that case).
        iu.Elevation = 20D
        System.IndoorUnits.Cast(Of IndoorUnit)().Last().Elevation = -11D
        System.ErrorCheck()
        Assert.Contains(System.ErrorLists, Function(e) e.ErrorMessage = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0063M0150"))
    End Sub

    ''' <summary>
    ''' A U-type fresh air unit among the indoor units of a U-series system, in a project in °F: its cooling RH (47 %)
    ''' within the intake air RH limits (20-95 %) puts no RH error in the error list (the limits were turned into
    ''' degrees, 68-203, and the RH in % was compared with them). In an all fresh air system, a unit at 10 % is below
    ''' them and the error shows them in % (it showed 68.0% and 203.0%, the unit's RH turned into degrees too).
    ''' </summary>
    <Fact>
    Public Sub FreshAirUnitsHumidityIsCheckedInPercentInFahrenheit()
        Const flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        PlaceUnitsAndPipe()
        _program.Window.ActiveDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Temperature) = PhysicalUnit.FahrenHeit
        Dim iu = System.IndoorUnits.Cast(Of IndoorUnit)().First()
        Dim category = GetType(FixedSystemDivision).GetField("_systemCategoryKey", flags)
        Dim subCategory = GetType(FixedSystemDivision).GetField("_systemSubCategoryKey", flags)
        Dim type = GetType(FixedIndoorUnitDivision).GetField("_typeEnum", flags)
        Dim given = {category.GetValue(System.SystemDivision), subCategory.GetValue(System.SystemDivision), type.GetValue(iu.MasterDivision)}
        Dim shown As New List(Of String)
        Try
            category.SetValue(System.SystemDivision, SystemTypeKeys.SMMS_u_SystemCategory)
            type.SetValue(iu.MasterDivision, 1)
            System.ErrorCheck()
            Assert.Equal(47D, iu.Temperature.RH.Cooling)
            Assert.DoesNotContain(System.ErrorLists, Function(e) e.SubMessage IsNot Nothing AndAlso e.SubMessage.Contains("%"))
            subCategory.SetValue(System.SystemDivision, SystemSubCategoryKeys.AllFreshAir)
            iu.Temperature.RH.Cooling = 10D
            System.ErrorCheck()
            shown.AddRange(System.ErrorLists.Cast(Of ErrorListItem)().Select(Function(e) e.SubMessage).Where(Function(m) m IsNot Nothing AndAlso m.Contains("%")))
        Finally
            category.SetValue(System.SystemDivision, given(0))
            subCategory.SetValue(System.SystemDivision, given(1))
            type.SetValue(iu.MasterDivision, given(2))
        End Try
        Assert.Contains("20.0%", Assert.Single(shown))
        Assert.Contains("95.0%", shown(0))
    End Sub

    <Fact>
    Public Sub ClearPipingRemovesEveryTubeAndBranch()
        PlaceUnitsAndPipe()
        ProgramUnderTest.Answer("Yes")
        Click("_clearPipeRibbonButton")
        Assert.Empty(System.Tubes)
        Assert.Empty(System.Branches)
        Assert.Equal(3, System.IndoorUnits.Count)
    End Sub

    ' A pipe selected and deleted (the context menu's Delete) leaves the system's pipes (the pipes are right-angle polylines, which the
    ' page's deleting handler did not take out of the system).
    <Fact>
    Public Sub DeletedPipeLeavesTheSystem()
        PlaceUnitsAndPipe()
        Dim pipe = System.Tubes.Cast(Of Tube)().Last(Function(t) t.OutItems.OfType(Of IndoorUnit)().Any())
        _program.Page.Selection.Clear()
        _program.Page.Selection.Add(pipe.Shape)
        _program.MenuItem("_deleteMenuItem")
        Assert.DoesNotContain(pipe, System.Tubes.Cast(Of Tube)())
        Assert.All(System.Tubes.Cast(Of Tube)(), Sub(t) Assert.True(_program.Page.Shapes.Contains(t.Shape)))
    End Sub

    ' A pipe's length entered by a double click on it (with the piping rule check on) in a project in feet: shown
    ' and taken in feet (it was shown and taken as metres).
    <Fact>
    Public Sub PipeLengthEnteredByDoubleClickIsInTheProjectsUnit()
        PlaceUnitsAndPipe()
        _program.Window.ActiveDocument.IsPipingRuleChecked = True
        _program.Window.ActiveDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Length) = PhysicalUnit.feet
        System.MainTube.Length = 10D
        _program.Page.Selection.Clear()
        _program.Page.Selection.Add(System.MainTube.Shape)
        Dim shown As String = Nothing
        ProgramUnderTest.WhenShown(Function(f) f.Controls.OfType(Of TextBox)().Any(), Sub(box)
                                                                                      Dim entry = box.Controls.OfType(Of TextBox)().Single()
                                                                                      shown = entry.Text
                                                                                      entry.Text = "100"
                                                                                      box.AcceptButton.PerformClick()
                                                                                  End Sub)
        _program.Page._windowPictureBox_MouseDoubleClick(Nothing, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
        Assert.Equal("32.81", shown)
        Assert.Equal(30.48D, Math.Round(System.MainTube.Length, 2))
    End Sub

    ' In a project in feet, the pipe into a branch given two bends and no equivalent ratio in the branch's properties
    ' (a double click on it): its equivalent length is its length plus 2 x 0.6 m for its 22.2 mm gas pipe (the allowances
    ' were turned into feet and added to the metres, 2 x 1.97).
    <Fact>
    Public Sub BendsAddTheirAllowanceToTheEquivalentLengthInAProjectInFeet()
        PlaceUnitsAndPipe()
        _program.Window.ActiveDocument.IsPipingRuleChecked = True
        _program.Window.ActiveDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Length) = PhysicalUnit.feet
        System.MainTube.Length = 10D
        Dim branch = CType(System.MainTube.OutItems(0), Branch)
        _program.Page.Selection.Clear()
        _program.Page.Selection.Add(branch.Shape)
        ProgramUnderTest.WhenShown(Of BranchProperty)(Sub(dialog)
                                                          ProgramUnderTest.Field(Of NumericUpDown)(dialog, "_equivalentRatioUpDown").Value = 0
                                                          ProgramUnderTest.Field(Of NumericUpDown)(dialog, "_bendCountNormalUpDown").Value = 2
                                                          ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                                                      End Sub)
        _program.Page._windowPictureBox_MouseDoubleClick(Nothing, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
        Assert.Equal(2, System.MainTube.BendCountNormal)
        Assert.Equal(Math.Round(System.MainTube.Length + 1.2D, 2), Math.Round(System.MainTube.EquivalentLength, 2))
    End Sub

    <Fact>
    Public Sub ControlAndPowerWiringViewAutoAndClear()
        PlaceUnitsAndPipe()
        Dim page = System.SdoPage
        Click("_wireViewRibbonToggleButton")
        Assert.False(page.Layers(ReservedLayerKeys.RefrigerantTubing).Visible)
        Assert.True(page.Layers(ReservedLayerKeys.ControlWiring).Visible)
        ProgramUnderTest.Answer("Yes")
        Click("_clearWireRibbonButton")
        Assert.Empty(System.ControlWires)
        ProgramUnderTest.Answer("Yes")
        Click("_autoWiringRibbonToggleButton")
        Assert.NotEmpty(System.ControlWires)

        Click("_powerWiringViewRibbonToggleButton")
        Assert.True(page.Layers(ReservedLayerKeys.PowerSupplyWiring).Visible)
        Click("_autoPowerWiringRibbonToggleButton")
        Dim wired = System.PowerWires.Count
        Assert.True(wired > 0)
        ' A leak detector interface is drawn only at units that have one (every indoor unit got one: the interface layer key was the units' layer).
        Assert.DoesNotContain(page.Shapes.Cast(Of SdoShape), Function(s) TypeOf s.Tag Is IuAccIcon AndAlso
            CType(s.Tag, IuAccIcon).Type = IuAccType.Iu_LeacDetectorInterface AndAlso Not CType(s.Tag, IuAccIcon).OwnerIU.HasLeakDetectorInterface)
        ProgramUnderTest.Answer("Yes")
        Click("_clearPowerWireRibbonButton")
        Assert.True(System.PowerWires.Count < wired)

        Click("_pipeViewRibbonToggleButton")
        Assert.True(page.Layers(ReservedLayerKeys.RefrigerantTubing).Visible)
        Assert.False(page.Layers(ReservedLayerKeys.PowerSupplyWiring).Visible)
    End Sub

    ''' <summary>
    ''' Automatic Wiring switched off (manual wiring) links the automatic wires from the outdoor unit to the indoor
    ''' units, so the error list tells of no open control wire: the units' images sat above their pins, and the
    ''' first wire, which starts 30 below the outdoor unit's pin, began outside its rectangle.
    ''' </summary>
    <Fact>
    Public Sub ManualWiringKeepsTheAutomaticWiresConnected()
        PlaceUnitsAndPipe()
        Click("_wireViewRibbonToggleButton")
        Click("_autoWiringRibbonToggleButton")
        Assert.True(System.SeparateFloorManualWiringFlag)
        Assert.All(System.ControlWires.Cast(Of ControlWire)(), Sub(cw) Assert.True(cw.InItems.Count > 0 AndAlso cw.OutItems.Count > 0))
        Assert.Contains(System.ControlWires.Cast(Of ControlWire)(), Function(cw) cw.InItems.Contains(System.OutdoorUnits.First))
        Assert.DoesNotContain(System.ErrorLists, Function(e) e.ErrorMessage = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0063M0324"))
        ' Its copy (Duplicate) keeps the wires joined too (they were unlinked until the project was opened again).
        ProgramUnderTest.Answer("OK")
        Click("_systemCopyRibbonButton")
        Assert.All(System.ControlWires.Cast(Of ControlWire)(), Sub(cw) Assert.True(cw.InItems.Count > 0 AndAlso cw.OutItems.Count > 0))
        Assert.DoesNotContain(System.ErrorLists, Function(e) e.ErrorMessage = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0063M0324"))
    End Sub

    <Fact>
    Public Sub ZoomInThenOutReturnsToTheStartZoom()
        Dim page = System.SdoPage
        Dim start = page.Zoom
        Click("_zoomInRibbonButton")
        Assert.Equal(start + 10, page.Zoom)
        Assert.Equal(page.Zoom.ToString("0") & "%", _program.Control(Of RibbonLabel)("_zoomLabel").Text)
        Click("_zoomOutRibbonButton")
        Assert.Equal(start, page.Zoom)
        ' The slider runs from -100 (1%) through 0 (100%) to 100 (800%).
        _program.Control(Of RibbonTrackBar)("_zoomTrackBar").Value = 50
        Assert.Equal(450, page.Zoom)
        Click("_fitPageRibbonButton")
        Assert.True(page.Zoom < 450)
    End Sub

    <Fact>
    Public Sub GridLinesCheckBoxShowsTheGridAndIsKeptInTheProject()
        Dim check = _program.Control(Of RibbonCheckBox)("_showGridLinesRibbonCheckBox")
        check.Checked = True
        Assert.True(System.SdoPage.Layers(ReservedLayerKeys.Grid).Visible)
        Assert.True(System.Document.Properties.ShowGrid)
        check.Checked = False
        Assert.False(System.SdoPage.Layers(ReservedLayerKeys.Grid).Visible)
    End Sub

    ''' <summary>File ▸ Close, answering No to the save question.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    ''' <summary>
    ''' The count of power wiring items drawn (the circuit breakers' and supply texts' numbering)
    ''' comes back from a saved project as saved (it was read as a True/False value).
    ''' </summary>
    <Fact>
    Public Sub PowerWiringCountComesBackFromASavedProject()
        PlaceUnitsAndPipe()
        Click("_powerWiringViewRibbonToggleButton")
        Click("_autoPowerWiringRibbonToggleButton")
        Dim drawn = System.PowerWiringCreateCount
        Assert.True(drawn > 0)
        Dim target = IO.Path.Combine(_program.UserFolder, Guid.NewGuid().ToString("N") & Document.DefaultFileExtension)
        ProgramUnderTest.ChooseFile(target)
        Click("_appMenu_SaveAs")
        _program.CloseProject()
        ProgramUnderTest.ChooseFile(target)
        Click("_appMenu_Open")
        Assert.Equal(drawn, _program.Window.ActiveDocument.TubingSystems.ItemAt(0).PowerWiringCreateCount)
    End Sub

    ' Piped indoor units copied with their pipes and branches are pasted as new pipes of the system: the pipes
    ' are right-angle polylines drawn in the piping view's mode.
    <Fact>
    Public Sub PipedUnitsCopiedWithTheirPipesArePastedAsNewPipes()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        _program.DropFromToolBox(1, 450, 350)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_autoTubeRibbonButton").PerformClick()
        Dim tubes = System.Tubes.Count
        For Each shape As Belnedex.DrawingObjects.SdoShape In _program.Page.Shapes
            If TypeOf shape.Tag Is IndoorUnit OrElse TypeOf shape.Tag Is Branch OrElse (TypeOf shape.Tag Is Tube AndAlso Not CType(shape.Tag, Tube).InItems.OfType(Of OutdoorUnit)().Any()) Then _program.Page.Selection.Add(shape)
        Next
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_copyRibbonButton").PerformClick()
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_pasteRibbonButton").PerformClick()
        _program.ClickPage(New Point(500, 500))
        Assert.Equal(4, System.IndoorUnits.Count)
        Assert.True(System.Tubes.Count > tubes)
        Assert.All(_program.Page.Shapes.Cast(Of Belnedex.DrawingObjects.SdoShape)().Select(Function(s) TryCast(s.Tag, Tube)).Where(Function(t) t IsNot Nothing), Sub(t) Assert.Contains(t, System.Tubes.Cast(Of Tube)()))
    End Sub

    ''' <summary>
    ''' Automatic piping run again (the vertical pattern after the normal one) leaves no length or joint label
    ''' of the replaced pipes and joints: the new ones take the cleared ones' keys, and the labels were
    ''' told from the new by key.
    ''' </summary>
    <Fact>
    Public Sub AutoPipingAgainLeavesNoLabelOfTheReplacedPipes()
        PlaceUnitsAndPipe()
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog)
                                                                      ProgramUnderTest.Field(Of RadioButton)(dialog, "BranchButton").Checked = True
                                                                      dialog.DialogResult = DialogResult.OK
                                                                  End Sub)
        Click("_autoTubeRibbonButton")
        Dim owners = System.SdoPage.Shapes.Cast(Of SdoShape)().Select(Function(s) TryCast(s.Tag, Comment)).Where(Function(c) c IsNot Nothing).Select(Function(c) c.OwnerObject).ToList()
        Assert.Equal(System.Tubes.Count, owners.OfType(Of Tube)().Count())
        Assert.All(owners.OfType(Of Tube)(), Sub(t) Assert.True(System.Tubes.IndexOf(t) >= 0))
        Assert.All(owners.OfType(Of Branch)(), Sub(b) Assert.True(System.Branches.IndexOf(b) >= 0))
    End Sub

    ' A control wire drawn by hand in the wiring view and a power wire drawn in the power wiring view (the P button,
    ' two clicks on the page, a right click to end) become wires of the system.
    <Fact>
    Public Sub WiresDrawnInTheWiringViewsJoinTheSystem()
        PlaceUnitsAndPipe()
        Dim draw = Sub()
                       _program.Control(Of Button)("_pmodeBtn").PerformClick()
                       _program.ClickPage(New Point(200, 250))
                       _program.ClickPage(New Point(600, 250))
                       _program.ClickPage(New Point(600, 250), MouseButtons.Right)
                   End Sub
        Click("_wireViewRibbonToggleButton")
        Dim controlWires = System.ControlWires.Cast(Of ControlWire)().ToList()
        draw()
        Dim drawnControl = Assert.Single(System.ControlWires.Cast(Of ControlWire)().Except(controlWires))
        Assert.Same(drawnControl, drawnControl.Shape.Tag)

        Click("_powerWiringViewRibbonToggleButton")
        Dim powerWires = System.PowerWires.Cast(Of PowerWire)().ToList()
        draw()
        Dim drawnPower = Assert.Single(System.PowerWires.Cast(Of PowerWire)().Except(powerWires))
        Assert.Same(drawnPower, drawnPower.Shape.Tag)
    End Sub

    ' A control wire drawn by hand after Clear from the outdoor unit to an indoor unit is joined to both ends at once, so
    ' the error list does not call it unconnected (it did until the project was opened again).
    <Fact>
    Public Sub WireDrawnFromTheOutdoorUnitToAnIndoorUnitIsConnected()
        PlaceUnitsAndPipe()
        Click("_wireViewRibbonToggleButton")
        ProgramUnderTest.Answer("Yes")
        Click("_clearWireRibbonButton")
        Dim ou = _program.Middle(System.OutdoorUnits.Cast(Of OutdoorUnit)().First().Shape)
        Dim iu = _program.Middle(System.IndoorUnits.Cast(Of IndoorUnit)().OrderBy(Function(u) u.Shape.Pin.X).First().Shape)
        _program.Control(Of Button)("_pmodeBtn").PerformClick()
        ' The real pointer goes onto the drawing, as a user's is: outside it the page's auto-scroll timer scrolls while the wire is drawn.
        Cursor.Position = _program.Page.WindowClient.PointToScreen(New Point(_program.Page.WindowClient.Width \ 2, _program.Page.WindowClient.Height \ 2))
        For Each pt In {ou, New Point(ou.X, iu.Y), iu}
            _program.ClickPage(pt)
        Next
        _program.ClickPage(iu, MouseButtons.Right)
        Assert.NotEmpty(System.ControlWires)
        Assert.All(System.ControlWires.Cast(Of ControlWire)(), Sub(w) Assert.True(w.InItems.Count = 1 AndAlso w.OutItems.Count = 1))
    End Sub

    ''' <summary>A pipe drawn on straight from the end of another joins the system: pipes meeting end to end do not overlap.</summary>
    <Fact>
    Public Sub PipeDrawnOnFromTheEndOfAnotherJoinsTheSystem()
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 400)
        Dim warned = False
        ProgramUnderTest.Answer("OK", Sub(box) warned = True)
        Dim draw = Sub(a As Point, b As Point)
                       _program.Control(Of Button)("_pmodeBtn").PerformClick()
                       _program.ClickPage(a)
                       _program.ClickPage(b)
                       _program.ClickPage(b, MouseButtons.Right)
                   End Sub
        draw(New Point(200, 250), New Point(400, 250))
        Dim vertexes = CType(System.Tubes.Cast(Of Tube)().Single().Shape, SdoShape).Vertexes
        Dim [end] = _program.Page.ScreenDevice.GetDevicePoint(vertexes.Item(vertexes.Count - 1).X, vertexes.Item(vertexes.Count - 1).Y)
        draw([end], New Point([end].X + 200, [end].Y))
        Assert.False(warned)
        ' The two pipes are one now, and it reaches the drawn end.
        Dim far = System.Tubes.Cast(Of Tube)().Select(Function(t) CType(t.Shape, SdoShape).Vertexes).SelectMany(Function(v) Enumerable.Range(0, v.Count).Select(Function(i) v.Item(i).X)).Max()
        Assert.InRange(_program.Page.ScreenDevice.GetDevicePoint(far, 0).X, [end].X + 190, [end].X + 210)
    End Sub

    ''' <summary>
    ''' The power wires stay shown after a tab change (to the 3D View and back) in the power wiring view and in the
    ''' wiring view with its Power Wiring box checked: the tab change hid them but in a mode no view set and showed
    ''' them again only in another such mode.
    ''' </summary>
    <Fact>
    Public Sub PowerWiresStayShownAfterATabChange()
        PlaceUnitsAndPipe()
        Dim ts = System
        Dim power = ts.SdoPage.Layers(ts.ConvertToActiveFloorLayerKey(ReservedLayerKeys.PowerSupplyWiring))
        Dim tab = _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab")
        Dim away = Sub()
                       tab.SelectedTab = _program.Control(Of C1.Win.C1Command.C1DockingTabPage)("_isometricViewC1DockingTabPage")
                       tab.SelectedTab = ts.TabPage
                   End Sub
        Click("_wireViewRibbonToggleButton")
        _program.Control(Of RibbonCheckBox)("_wireVisCheck").Checked = True
        ' The box draws the power wires (there were none before the power wiring view opened); units stay put for hand wiring.
        Assert.NotEmpty(ts.PowerWires)
        Assert.True(ts.IndoorUnits.Cast(Of IndoorUnit)().First().Shape.MoveLocked)
        away()
        Assert.True(power.Visible)
        Assert.True(ts.SdoPage.Layers(ts.ConvertToActiveFloorLayerKey(ReservedLayerKeys.ControlWiring)).Visible)
        Click("_powerWiringViewRibbonToggleButton")
        Click("_autoPowerWiringRibbonToggleButton")
        away()
        Assert.True(power.Visible)
        Assert.True(power.Enabled)
    End Sub

End Class
