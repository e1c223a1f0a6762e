Imports C1.Win.C1FlexGrid
Imports Belnedex.DrawingObjects

''' <summary>
''' The model's lists and refrigerant checks on a drag-and-drop project (one outdoor and three indoor
''' units dropped from the tool box, Automatic Piping), each from the main window's trigger: kit list,
''' unit properties and accessories, unit prices in the project quotation, the rooms' R32 limits in
''' the system properties and the R454B charge.
''' </summary>
<Collection("program")>
Public Class ModelTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    Private ReadOnly Property System As TubingSystem
        Get
            Return _program.Control(Of TubingSystem)("_activeSystem")
        End Get
    End Property

    Private Shared Function Text(id As String) As String
        Return MultiLanguageUtility.ResourceUtility.GetInstance().GetString(id)
    End Function

    ''' <summary>
    ''' New drag-and-drop project of the system type of that refrigerant, four units dropped, then
    ''' Automatic Piping.
    ''' </summary>
    Private Sub PlaceUnitsAndPipe(Optional refrigerant As RefrigerantTypeKeys = RefrigerantTypeKeys.R32)
        _program.NewDragAndDropProject(Function(d) d.RefrigerantType = refrigerant)
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        _program.DropFromToolBox(2, 450, 350)
        _program.DropFromToolBox(1, 700, 350)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        _program.Control(Of Object)("_autoTubeRibbonButton").PerformClick()
    End Sub

    ''' <summary>Clicks the unit's icon, then right-clicks it (the context menu is closed again).</summary>
    Private Sub RightClick(shape As SdoShape)
        Dim page = System.SdoPage
        Dim r = shape.RectRegion
        ' The upper part of the icon: its name label lies over the middle.
        Dim pt = page.ScreenDevice.GetDevicePoint((r.X1 + r.X2) / 2, (r.Y1 + r.Y2 * 3) / 4)
        For Each button In {MouseButtons.Left, MouseButtons.Right}
            ProgramUnderTest.Raise(page.WindowClient, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, pt.X, pt.Y, 0))
            ProgramUnderTest.Raise(page.WindowClient, "OnMouseDown", New MouseEventArgs(button, 1, pt.X, pt.Y, 0))
            ProgramUnderTest.Raise(page.WindowClient, "OnMouseUp", New MouseEventArgs(button, 1, pt.X, pt.Y, 0))
            Application.DoEvents()
        Next
        _program.Control(Of ContextMenuStrip)("_editContextMenuStrip").Close()
    End Sub

    ''' <summary>Column <paramref name="col"/> of the grid row whose column <paramref name="keyCol"/> reads key.</summary>
    Private Shared Function Cell(grid As C1FlexGrid, keyCol As Integer, key As String, col As Integer) As Object
        Dim row = Enumerable.Range(0, grid.Rows.Count).Single(Function(r) CStr(grid(r, keyCol)) = key)
        Return grid(row, col)
    End Function

    ''' <summary>A new room of the active system with the indoor units put into it from their context menu.</summary>
    Private Function RoomOf(name As String, area As Decimal, volume As Decimal, ParamArray units As IndoorUnit()) As Room
        Dim room = System.Rooms.Add()
        room.RoomName = name
        room.Area = area
        room.Volume = volume
        For Each iu In units
            RightClick(iu.Shape)
            _program.Control(Of ToolStripMenuItem)("_roomToolStripMenuItem").DropDownItems.Cast(Of ToolStripItem)().Single(Function(i) i.Tag Is room).PerformClick()
        Next
        Return room
    End Function

    <Fact>
    Public Sub KitListHoldsTheBranchKitsPipesAndChargeOfThePipedSystem()
        PlaceUnitsAndPipe()
        For Each t As Tube In System.Tubes
            t.Length = 10D
        Next
        ' The list's sort button lists it again.
        ProgramUnderTest.Raise(_program.Control(Of Button)("_ListKitTypeOrder"), "OnClick", EventArgs.Empty)
        Dim grid = _program.Control(Of C1FlexGrid)("_kitListFlexGrid")

        For Each kit In System.Branches.Cast(Of Branch)().GroupBy(Function(b) b.Master.Model)
            Assert.Equal(CDec(kit.Count()), CDec(Cell(grid, 3, kit.Key, 2)))
        Next
        ' The indoor units are listed by model too.
        For Each units In System.IndoorUnits.Cast(Of IndoorUnit)().GroupBy(Function(iu) iu.Master(False).ModelName)
            Assert.Equal(CDec(units.Count()), CDec(Cell(grid, 3, units.Key, 2)))
        Next
        ' Gas and liquid line of every 10 m tube, summed per diameter.
        Dim tubes = System.Tubes.Cast(Of Tube)().ToList()
        For Each d In tubes.SelectMany(Function(t) {t.BasePipes.Gaz, t.BasePipes.Liquid}).Distinct()
            Dim metres = 10D * tubes.Sum(Function(t) If(t.BasePipes.Gaz = d, 1, 0) + If(t.BasePipes.Liquid = d, 1, 0))
            Assert.Equal(metres, CDec(Cell(grid, 3, FixedDatas.GetPipeDiameterText(System.Document, d), 2)))
        Next
        ' The refrigerant row holds the additional charge: per metre of liquid line by its diameter,
        ' times the system type's coefficient (the units themselves add none here).
        Dim pattern = CType(System.GetSystemOuMaster().AddChargePattern, AddChargePatternKeys)
        Dim perMetre = tubes.Sum(Function(t) 10D * FixedDatas.GetAddRefByLiquidDiameter(t.BasePipes.Liquid, pattern, AddChargePipePosition.none))
        Dim charge = CDec(Cell(grid, 4, FixedDatas.Region_ModelEnums(System.SystemDivision.RefrigerantType).SystemModelFull, 2))
        Assert.True(charge > 0)
        Assert.Equal(perMetre * System.SystemDivision.AddChargeCalcCoef, charge, 2)
    End Sub

    <Fact>
    Public Sub UnitPropertiesAndAccessoriesShowTheUnitConfirmedInItsDialogs()
        PlaceUnitsAndPipe()
        Dim props = _program.Control(Of C1FlexGrid)("_unitPropertiesFlexGrid")
        Dim iu As IndoorUnit = System.IndoorUnits.Cast(Of IndoorUnit)().First()
        RightClick(iu.Shape)
        ProgramUnderTest.WhenShown(Of IndoorUnitProperty)(Sub(d) ProgramUnderTest.Field(Of Button)(d, "_okButton").PerformClick())
        _program.MenuItem("_propertyMenuItem")
        Assert.Equal(iu.Master(False).ModelName, Cell(props, 1, Text("D0001F0332"), 2))
        Assert.Equal(iu.Master(False).CoolCapacity.ToString("0.0") & " kW", Cell(props, 1, "    " & Text("D0019F0039"), 2))

        Dim ou As OutdoorUnit = System.OutdoorUnits.Cast(Of OutdoorUnit)().Single()
        RightClick(ou.Shape)
        ProgramUnderTest.WhenShown(Of OutdoorUnitProperty)(Sub(d) ProgramUnderTest.Field(Of Button)(d, "_okButton").PerformClick())
        _program.MenuItem("_propertyMenuItem")
        Assert.Equal(ou.Master.CoolCapacity.ToString("0.0") & " kW", Cell(props, 1, "    " & Text("D0019F0039"), 2))

        RightClick(iu.Shape)
        ProgramUnderTest.WhenShown(Of UnitAccessorieDialog)(
            Sub(dialog)
                Dim grid = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_accGrid")
                grid.SetCellCheck(Enumerable.Range(1, grid.Rows.Count - 1).First(Function(r) TypeOf grid.GetUserData(r, 0) Is FixedIndoorUnit_Option), 0, CheckEnum.Checked)
                ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
            End Sub)
        _program.MenuItem("_accessoriesToolStripMenuItem")
        Dim chosen As FixedIndoorUnit_Option = Assert.Single(iu.Accessories)
        Dim accessories = _program.Control(Of C1FlexGrid)("_accessoriesFlexGrid")
        Assert.Equal(1D, CDec(Cell(accessories, 2, chosen.ModelNumber, 1)))
        Assert.Equal(chosen.Name, Cell(accessories, 2, chosen.ModelNumber, 3))
        ' Its section heading is a text, not the IDs it is made of.
        Assert.DoesNotMatch("D\d{4}F\d{4}", CStr(accessories(accessories.Rows.Fixed, 1)))
    End Sub

    ''' <summary>Sets prices by model number in the price list the quotation's Edit opens, and saves it.</summary>
    Private Shared Sub EditPrices(quotation As Form, prices As Dictionary(Of String, Decimal))
        ProgramUnderTest.WhenShown(Of UnitPricing)(
            Sub(dialog)
                Dim grid = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_priceFlexGrid")
                For r = 1 To grid.Rows.Count - 1
                    If prices.ContainsKey(CStr(grid(r, 0))) Then grid(r, 3) = prices(CStr(grid(r, 0)))
                Next
                ProgramUnderTest.Field(Of Button)(dialog, "_saveButton").PerformClick()
            End Sub)
        ProgramUnderTest.Field(Of ToolStripItem)(quotation, "_editToolStripButton").PerformClick()
    End Sub

    <Fact>
    Public Sub PricesOfThePriceListAreAppliedToTheProjectQuotationByGet()
        PlaceUnitsAndPipe()
        Dim prices As New Dictionary(Of String, Decimal) From {{"OU-V080", 1000D}, {"IU-C028", 123.5D}, {"BJ-S", 20D}}
        Dim expected As Decimal = 0
        Dim total As String = Nothing
        ProgramUnderTest.WhenShown(Of ProjectQuotationDialog)(
            Sub(dialog)
                Dim grid = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_componentsGrid")
                EditPrices(dialog, prices)
                ProgramUnderTest.Field(Of ToolStripItem)(dialog, "_getToolStripButton").PerformClick()
                For r = grid.Rows.Fixed To grid.Rows.Count - 1
                    If grid.Rows(r).IsNode OrElse Not prices.ContainsKey(CStr(grid(r, 2))) Then Continue For
                    Assert.Equal(prices(CStr(grid(r, 2))), CDec(grid(r, 4)))
                    expected += CDec(grid(r, 3)) * prices(CStr(grid(r, 2)))
                Next
                total = ProgramUnderTest.Field(Of TextBox)(dialog, "_totalTextBox").Text
                ' The default price list is kept with the settings; it is left as it was found.
                EditPrices(dialog, prices.ToDictionary(Function(p) p.Key, Function(p) 0D))
                dialog.Close()
            End Sub)
        _program.Control(Of Object)("_projectQuotationRibbonButton").PerformClick()
        Assert.Equal(1000D + 2 * 123.5D + 20D, expected)
        Assert.Equal(expected, Decimal.Parse(total, Globalization.NumberStyles.Any))
    End Sub

    ''' <summary>
    ''' The R32 charge a room may take under line A (0.25 of the room's LFL mass) or B (0.5), or
    ''' the IEC 60335 term 2.5 x LFL^1.25 x h0 x sqrt(area) where that is larger, floored to 0.01 kg.
    ''' </summary>
    Private Shared Function RoomLimit(area As Decimal, volume As Decimal, division As FixedIndoorUnitDivision, share As Decimal) As Decimal
        Const lfl = 0.307D
        Dim h = Math.Min(volume / area, division.R32CoefGG104)
        Dim h0 = If(volume / area > h, h, division.R32Coef)
        Dim term = Math.Min(CDec(2.5 * lfl ^ 1.25 * h0 * Math.Sqrt(area)), area * h * 0.75D * lfl)
        Return Math.Floor(Math.Max(area * h * share * lfl, term) * 100) / 100
    End Function

    <Fact>
    Public Sub RoomR32LimitsAndDensityCheckFollowTheRoomSizeAgainstTheSystemCharge()
        PlaceUnitsAndPipe()
        Dim units = System.IndoorUnits.Cast(Of IndoorUnit)().ToArray()
        Dim small = RoomOf("Small", 10D, 22D, units(0))
        Dim large = RoomOf("Large", 100D, 250D, units(1), units(2))
        Dim charge = CDec(System.AdditionalChargeAmount(True))
        Dim cells As New Dictionary(Of String, String())
        ProgramUnderTest.WhenShown(Of FileProperty)(
            Sub(dialog)
                Dim grid = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_roomsGrid")
                For r = grid.Rows.Fixed To grid.Rows.Count - 1
                    cells(CStr(grid(r, 2))) = Enumerable.Range(23, 6).Select(Function(c) CStr(grid(r, c))).ToArray()
                Next
                ' Under EN378 the charge over each room's volume is checked against the limit density.
                ProgramUnderTest.Field(Of CheckBox)(dialog, "_legEN378Check").Checked = True
                ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
            End Sub)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_systemRibbonButton").PerformClick()

        For Each room In {small, large}
            Dim division = System.IndoorUnits.Cast(Of IndoorUnit)().First(Function(iu) iu.Room Is room).MasterDivision
            Dim lineA = RoomLimit(room.Area, room.Volume, division, 0.25D)
            Dim lineB = RoomLimit(room.Area, room.Volume, division, 0.5D)
            Assert.Equal("<=" & lineA.ToString("0.00") & "kg", cells(room.RoomName)(0))
            Assert.Equal("<=" & lineB.ToString("0.00") & "kg", cells(room.RoomName)(1))
        Next
        ' The small room, no higher than the units' 2.2 m installation height, gives the IEC term with that height on both lines (2.5 x 0.307^1.25 x 2.2 x sqrt(10)).
        Assert.Equal({"<=3.97kg", "<=3.97kg"}, cells("Small").Take(2))
        ' The small room's limits are below the charge: zone (c), pump-down; the large room takes it all.
        Assert.True(charge > RoomLimit(10D, 22D, units(0).MasterDivision, 0.5D))
        Assert.Equal({"(c)", Text("D0005F0216"), Text("D0005F0209")}, cells("Small").Skip(3))
        Assert.True(charge <= RoomLimit(100D, 250D, units(1).MasterDivision, 0.25D))
        Assert.Equal({"(a)", "n/a", "n/a"}, cells("Large").Skip(3))

        ' Only the small room's density (charge / volume) is above the limit density of 0.3 kg/m³.
        Assert.True(charge / small.Volume > 0.3D AndAlso charge / large.Volume < 0.3D)
        Dim densityError = Function(room As Room) Text("D0063M0470").Replace("$1", room.RoomName)
        Dim found = System.ErrorLists.Cast(Of ErrorListItem)().Where(Function(e) e.ErrorMessage = densityError(small) OrElse e.ErrorMessage = densityError(large))
        Assert.Equal(densityError(small), Assert.Single(found).ErrorMessage)
    End Sub

    ''' <summary>
    ''' A heat recovery R32 system: the small room's unit sits behind a flow selector, so its safety measure is
    ''' chosen in the project's rooms grid; Pump down chosen stays shown and becomes the room's measure.
    ''' </summary>
    <Fact>
    Public Sub RoomSafetyMeasureChosenInTheRoomsGridIsKept()
        _program.NewDragAndDropProject(Function(d) d.Is3way)
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        _program.Control(Of Object)("_autoTubeRibbonButton").PerformClick()
        Dim room = RoomOf("Small", 10D, 25D, System.IndoorUnits.Cast(Of IndoorUnit)().Single())
        Dim shown As Object = Nothing
        ProgramUnderTest.WhenShown(Of FileProperty)(
            Sub(dialog)
                Dim grid = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_roomsGrid")
                Dim row = Enumerable.Range(grid.Rows.Fixed, grid.Rows.Count - grid.Rows.Fixed).Single(Function(r) CStr(grid(r, 2)) = "Small")
                grid(row, 28) = 1
                shown = grid(row, 28)
                ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
            End Sub)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_systemRibbonButton").PerformClick()

        Assert.Equal(1, CInt(shown))
        Assert.Equal(R32SafetyMeasurements.PumpDown, room.R32Safety)
    End Sub

    ''' <summary>
    ''' The same room with the individual measure chosen in the rooms grid: it stays chosen when the system
    ''' properties are opened and confirmed again, and stays the room's measure.
    ''' </summary>
    <Fact>
    Public Sub RoomIndividualSafetyMeasureChosenInTheRoomsGridIsKeptOnReopening()
        _program.NewDragAndDropProject(Function(d) d.Is3way)
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        _program.Control(Of Object)("_autoTubeRibbonButton").PerformClick()
        Dim room = RoomOf("Small", 10D, 25D, System.IndoorUnits.Cast(Of IndoorUnit)().Single())
        Dim shown As New List(Of Integer)
        For Each choice In {0, -1}
            ProgramUnderTest.WhenShown(Of FileProperty)(
                Sub(dialog)
                    Dim grid = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_roomsGrid")
                    Dim row = Enumerable.Range(grid.Rows.Fixed, grid.Rows.Count - grid.Rows.Fixed).Single(Function(r) CStr(grid(r, 2)) = "Small")
                    If choice >= 0 Then grid(row, 28) = choice
                    shown.Add(CInt(grid(row, 28)))
                    ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                End Sub)
            _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_systemRibbonButton").PerformClick()
        Next

        Assert.Equal({0, 0}, shown)
        Assert.Equal(R32SafetyMeasurements.Individual, room.R32Safety)
    End Sub

    <Fact>
    Public Sub R454BChargeFollowsTheChosenStandard()
        PlaceUnitsAndPipe(RefrigerantTypeKeys.R454B)
        Assert.True(System.isR454BVRF)
        Assert.Empty(System.ShutoffValves)
        Dim value = Function(key As FixedDefaultValue.AppSetTempLimits) FixedDefaultValue.GetValue(key)
        ' Heat exchanger and unit volumes of every indoor unit; no shut-off valves, so no pipe part.
        Dim volumes = System.IndoorUnits.Cast(Of IndoorUnit)().Sum(Function(iu) value(FixedDefaultValue.AppSetTempLimits.熱交換器容量) + iu.Master(False).Hex_Volume + iu.Master(False).Indoor_Volume + value(FixedDefaultValue.AppSetTempLimits.室内機容量))

        Dim ashrae15 = value(FixedDefaultValue.AppSetTempLimits.Area_eh) + value(FixedDefaultValue.AppSetTempLimits.heat_loss_ms) * value(FixedDefaultValue.AppSetTempLimits.heating_capacity_qh) + value(FixedDefaultValue.AppSetTempLimits.位置係数) * volumes
        Assert.Equal(Math.Round(ashrae15, 4), CalcR454Refrigerant.Calc_mREL(System, R454B_CalcType.ASHRE150_tr1_120))

        ' ASHRAE 15.2: the largest of the three refrigerants' masses, plus 6.8 g per unit of heat loss.
        Dim perimeter = {FixedDefaultValue.AppSetTempLimits.冷媒流通断面周長_R407C, FixedDefaultValue.AppSetTempLimits.冷媒流通断面周長_R410A, FixedDefaultValue.AppSetTempLimits.冷媒流通断面周長_R453a}.Max(Function(k) value(k))
        Dim ashrae152 = volumes * perimeter + 6.8D * value(FixedDefaultValue.AppSetTempLimits.heat_loss_ms) / 1000D
        Assert.Equal(Math.Round(ashrae152, 4), CalcR454Refrigerant.Calc_mREL(System, R454B_CalcType.ASHRE152))
    End Sub

    ''' <summary>File ▸ Close, answering No to the save question.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub
End Class
