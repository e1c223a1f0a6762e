Imports C1.Win.C1FlexGrid

''' <summary>
''' Design dialog, select indoor unit dialog, project quotation, electric current information,
''' ESEER / SCOP and actual capacity, each from its main-window trigger on a new quotation project.
''' </summary>
<Collection("program")>
Public Class SelectionTests
    Implements IDisposable
    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    ''' <summary>Closes the project the test made, without saving.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    Private Shared Iterator Function AllControls(parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            Yield c
            For Each child In AllControls(c)
                Yield child
            Next
        Next
    End Function

    ''' <summary>Types a count into the quantity cell of the first indoor unit of the first grid.</summary>
    Private Shared Sub EnterCount(dialog As SelectIndoorUnitDialog, count As Integer)
        Dim grid = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_indoorunitsC1FlexGrid")
        Dim col = Enumerable.Range(5, grid.Cols.Count - 5).First(Function(c) TypeOf grid.GetCellRange(grid.Rows.Fixed, c).UserData Is FixedIndoorUnit)
        grid.SetData(grid.Rows.Fixed + 3, col, count)
    End Sub

    ''' <summary>The outdoor unit the select indoor unit dialog shows, or Nothing.</summary>
    Private Shared Function ShownOutdoorUnit(dialog As SelectIndoorUnitDialog) As String
        Dim ou = TryCast(ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_outdoorunitC1FlexGrid").Tag, FixedOutdoorUnit)
        Return If(ou Is Nothing, Nothing, ou.ModelName(False))
    End Function

    ''' <summary>
    ''' A new quotation project as a user makes it from the start page: the New Project dialog
    ''' confirmed, the count of the first indoor unit entered in the select indoor unit dialog
    ''' (inspect sees the dialog then), Next and the piping pattern (Normal, or vertical with branch) confirmed.
    ''' </summary>
    Private Sub NewQuotationProject(count As Integer, Optional inspect As Action(Of SelectIndoorUnitDialog) = Nothing, Optional refrigerant As RefrigerantTypeKeys = RefrigerantTypeKeys.R32, Optional branch As Boolean = False)
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog)
                                                        Dim type = ProgramUnderTest.Field(Of ComboBox)(dialog, "_typeComboBox")
                                                        type.SelectedItem = type.Items.Cast(Of FixedSystemDivision)().First(Function(d) d.RefrigerantType = refrigerant)
                                                        ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                                                    End Sub)
        ProgramUnderTest.WhenShown(Of SelectIndoorUnitDialog)(
            Sub(dialog)
                If inspect IsNot Nothing Then inspect(dialog)
                EnterCount(dialog, count)
                ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(piping)
                                                                             ProgramUnderTest.Field(Of RadioButton)(piping, "BranchButton").Checked = branch
                                                                             ProgramUnderTest.Field(Of Button)(piping, "OK_Button").PerformClick()
                                                                         End Sub)
                ProgramUnderTest.Field(Of Button)(dialog, "_nextButton").PerformClick()
            End Sub)
        Dim link = _program.Control(Of LinkLabel)("_startQuotationModeLinkLabel")
        Assert.Null(_program.Window.ActiveDocument)
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
        Assert.NotNull(_program.Window.ActiveDocument)
    End Sub

    ''' <summary>Clicks a ribbon button of the main window; action runs on the dialog of type T it opens.</summary>
    Private Sub ClickRibbon(Of T As Form)(button As String, action As Action(Of T))
        Dim shown As Boolean = False
        ProgramUnderTest.WhenShown(Of T)(Sub(dialog)
                                             shown = True
                                             action(dialog)
                                             If dialog.Visible Then dialog.Close()
                                         End Sub)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)(button).PerformClick()
        Assert.True(shown, GetType(T).Name & " did not open")
    End Sub

    <Fact>
    Public Sub SelectIndoorUnitDialogPicksTheSmallestOutdoorUnitThatCoversTheIndoorUnits()
        Dim picked As New List(Of String)
        Dim errorShown As Boolean = False
        Dim nextEnabled As Boolean = True
        NewQuotationProject(9, Sub(dialog)
                                   ' 1.0 HP indoor units against outdoor units of 8, 10, 12 and 20 HP.
                                   For Each count In {8, 9, 13, 21}
                                       EnterCount(dialog, count)
                                       picked.Add(ShownOutdoorUnit(dialog))
                                   Next
                                   errorShown = ProgramUnderTest.Field(Of Label)(dialog, "_errorMessageLabel").Visible
                                   nextEnabled = ProgramUnderTest.Field(Of Button)(dialog, "_nextButton").Enabled
                               End Sub)
        Assert.Equal({"OU-V080", "OU-V100", "OU-V200", Nothing}, picked)
        Assert.True(errorShown)
        Assert.False(nextEnabled)
        Dim ts = _program.Window.ActiveDocument.ActiveSystem
        Assert.Equal(9, ts.IndoorUnits.Count)
        Assert.Equal("OU-V100", ts.OutdoorUnits.Typical.Master.ModelName(False))
        Assert.NotNull(ts.OutdoorUnits.Typical.Shape)
    End Sub

    ''' <summary>
    ''' Two indoor unit divisions of one order (0, as a division without an order reads) each get their rows in the select
    ''' indoor unit dialog.
    ''' </summary>
    <Fact>
    Public Sub SelectIndoorUnitDialogShowsDivisionsThatShareAnOrder()
        Dim order = GetType(FixedIndoorUnitDivision).GetField("_order", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Dim divisions = {FixedDatas.IndoorUnitDivisions(1), FixedDatas.IndoorUnitDivisions(2)}
        Dim given = divisions.Select(Function(d) d.Order).ToArray()
        Dim shown As New List(Of FixedIndoorUnitDivision)
        Try
            Array.ForEach(divisions, Sub(d) order.SetValue(d, 0))
            NewQuotationProject(3, Sub(dialog)
                                       Dim grid = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_indoorunitsC1FlexGrid")
                                       shown.AddRange((From r In Enumerable.Range(0, grid.Rows.Count) From c In Enumerable.Range(0, grid.Cols.Count)
                                                       Let u = TryCast(grid.GetCellRange(r, c).UserData, FixedIndoorUnit) Where u IsNot Nothing Select u.Division).Distinct())
                                   End Sub)
        Finally
            order.SetValue(divisions(0), given(0))
            order.SetValue(divisions(1), given(1))
        End Try
        Assert.Equal(divisions, shown)
    End Sub

    <Fact>
    Public Sub DesignDialogLeavesOutTheSeparateDrawingSystemOfAQuotationAndPipingKeepsIt()
        NewQuotationProject(3)
        Dim ts = _program.Window.ActiveDocument.ActiveSystem
        Dim systemNodes As Integer = -1
        ClickRibbon(Of DesignDialog)("_designRibbonButton",
                                     Sub(dialog)
                                         ' The tree lists the single-drawing systems a design-mode project makes (DesignModeTests).
                                         systemNodes = ProgramUnderTest.Field(Of TreeView)(dialog, "_comboTree").Nodes(0).Nodes.Count
                                         ProgramUnderTest.Raise(ProgramUnderTest.Field(Of Button)(dialog, "_pipingButton"), "OnClick", EventArgs.Empty)
                                         Assert.False(dialog.Visible)
                                     End Sub)
        Assert.Equal(0, systemNodes)
        Assert.Equal(3, ts.IndoorUnits.Count)
    End Sub

    <Fact>
    Public Sub ProjectQuotationTotalIsTheSumOfQuantityTimesUnitPrice()
        NewQuotationProject(3)
        Dim total As String = Nothing
        Dim markedUp As String = Nothing
        Dim expected As Decimal = 0
        ClickRibbon(Of ProjectQuotationDialog)("_projectQuotationRibbonButton",
                                               Sub(dialog)
                                                   Dim grid = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_componentsGrid")
                                                   ' The unit rows, found again after each edit because the subtotal rows move them.
                                                   Dim unitRows As Func(Of Integer()) = Function() Enumerable.Range(grid.Rows.Fixed, grid.Rows.Count - grid.Rows.Fixed).Where(Function(i) Not grid.Rows(i).IsNode AndAlso grid.GetUserData(i, 2) IsNot Nothing).ToArray()
                                                   For k = 0 To unitRows().Length - 1
                                                       Dim row = unitRows()(k)
                                                       Dim price As Decimal = 100 + 250 * k
                                                       expected += CDec(grid(row, 3)) * price
                                                       grid.StartEditing(row, 4)
                                                       grid.Editor.Text = price.ToString()
                                                       grid.FinishEditing()
                                                   Next
                                                   total = ProgramUnderTest.Field(Of TextBox)(dialog, "_totalTextBox").Text
                                                   ' A markup of 15 % raises every line by the same factor.
                                                   ProgramUnderTest.Field(Of NumericUpDown)(dialog, "_markupNumericUpDown").Value = 15
                                                   markedUp = ProgramUnderTest.Field(Of TextBox)(dialog, "_totalTextBox").Text
                                               End Sub)
        Assert.True(expected > 0)
        Assert.Equal(expected, Decimal.Parse(total, Globalization.NumberStyles.Any))
        Assert.Equal(expected * 1.15D, Decimal.Parse(markedUp, Globalization.NumberStyles.Any))
    End Sub

    ''' <summary>Close with a quote number that is no whole number warns and keeps the dialog open; corrected, Close keeps the quotation and its custom item.</summary>
    <Fact>
    Public Sub ProjectQuotationStaysOpenOnABadQuoteNumberAndKeepsTheCorrectedOne()
        NewQuotationProject(3)
        Dim warned As Boolean = False
        Dim answered As Boolean = False
        Dim corrected As Timer = Nothing
        ProgramUnderTest.WhenShown(Of ProjectQuotationDialog)(
            Sub(dialog)
                Dim number = ProgramUnderTest.Field(Of TextBox)(dialog, "_quoteNumberTextBox")
                Dim close = ProgramUnderTest.Field(Of Button)(dialog, "_closeButton")
                number.Text = "Q-7"
                ProgramUnderTest.Answer("OK", Sub(box) warned = True)
                ' The warning answered and the Click done, the dialog is still there: the number put right and Close clicked again.
                corrected = ProgramUnderTest.WhenShown(Function(f) f Is dialog AndAlso answered,
                                                        Sub(f)
                                                            number.Text = "77"
                                                            CustomItem(dialog, "Crane")
                                                            close.PerformClick()
                                                        End Sub)
                close.PerformClick()
                answered = True
            End Sub)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_projectQuotationRibbonButton").PerformClick()
        corrected.Dispose()
        Assert.True(warned)
        Assert.Equal(77, _program.Window.ActiveDocument.Properties.QuotationData.QuoteNumber)
        Dim custom As Object = Nothing
        ClickRibbon(Of ProjectQuotationDialog)("_projectQuotationRibbonButton", Sub(dialog) custom = CustomItem(dialog))
        Assert.Equal("Crane", custom)
    End Sub

    ''' <summary>
    ''' An R454B system's refrigerant lines are priced too (its refrigerant type has its region model row), their
    ''' amounts headed by the weight unit; the pipe grid gives its lengths and price per length in the project's
    ''' length unit (metre); in a project in feet and pounds, lengths in feet and amounts in pounds.
    ''' </summary>
    <Fact>
    Public Sub ProjectQuotationListsTheRefrigerantOfAnR454BSystemAndThePipeLengthUnit()
        NewQuotationProject(3, refrigerant:=RefrigerantTypeKeys.R454B)
        ' Each pipe 10 m long, as its length is entered on the drawing.
        For Each pipe As Tube In _program.Window.ActiveDocument.ActiveSystem.Tubes
            pipe.Length = 10D
        Next
        Dim descriptions As String() = Nothing
        Dim amountCaption As String = Nothing
        Dim caption As String = Nothing
        Dim lengthFormat As String = Nothing
        Dim metres As Decimal
        Dim kilograms As Decimal
        ClickRibbon(Of ProjectQuotationDialog)("_projectQuotationRibbonButton",
                                               Sub(dialog)
                                                   Dim grid = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_refrigerantGrid")
                                                   descriptions = Enumerable.Range(grid.Rows.Fixed, grid.Rows.Count - grid.Rows.Fixed).Select(Function(r) CStr(grid(r, 2))).ToArray()
                                                   amountCaption = grid.Cols(3).Caption
                                                   Dim pipes = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_pipeGrid")
                                                   caption = pipes.Cols(5).Caption
                                                   lengthFormat = pipes.Cols(4).Format
                                                   metres = PipeLength(pipes)
                                                   kilograms = Amount(grid)
                                               End Sub)
        Assert.Contains(_program.Window.ActiveDocument.ActiveSystem.GetSystemOuMaster.Division.DivisionName, descriptions)
        Assert.EndsWith("(" & UnitSetting.PhysicalUnitText(PhysicalUnit.kg) & ")", amountCaption)
        Assert.Equal("Price / m", caption)
        Assert.Equal("#,0.00m", lengthFormat)
        ' In a project in feet and pounds the same pipes are given in feet, the refrigerant in pounds.
        Dim units = _program.Window.ActiveDocument.UnitSetting.UnitSettingDict
        units(PhysicalUnitType.Length) = PhysicalUnit.feet
        units(PhysicalUnitType.Weight) = PhysicalUnit.lbs
        Dim feet As Decimal
        Dim pounds As Decimal
        ClickRibbon(Of ProjectQuotationDialog)("_projectQuotationRibbonButton",
                                               Sub(dialog)
                                                   feet = PipeLength(ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_pipeGrid"))
                                                   pounds = Amount(ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_refrigerantGrid"))
                                               End Sub)
        Assert.True(metres > 0 AndAlso kilograms > 0)
        Assert.Equal(Math.Round(metres / 0.3048D, 2), Math.Round(feet, 2))
        Assert.Equal(Math.Round(kilograms / 0.453592D, 2), Math.Round(pounds, 2))
    End Sub

    ''' <summary>The custom item grid's first item description, set first when a value is given.</summary>
    Private Shared Function CustomItem(dialog As ProjectQuotationDialog, Optional value As String = Nothing) As Object
        Dim grid = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_customGrid")
        Dim row = Enumerable.Range(grid.Rows.Fixed, grid.Rows.Count - grid.Rows.Fixed).First(Function(r) Not grid.Rows(r).IsNode)
        If value IsNot Nothing Then grid(row, 0) = value
        Return grid(row, 0)
    End Function

    ''' <summary>The refrigerant grid's first amount.</summary>
    Private Shared Function Amount(grid As C1FlexGrid) As Decimal
        Return CDec(grid(Enumerable.Range(grid.Rows.Fixed, grid.Rows.Count - grid.Rows.Fixed).First(Function(r) Not grid.Rows(r).IsNode AndAlso grid(r, 3) IsNot Nothing), 3))
    End Function

    ''' <summary>The pipe grid's longest diameter total.</summary>
    Private Shared Function PipeLength(pipes As C1FlexGrid) As Decimal
        Return Enumerable.Range(pipes.Rows.Fixed, pipes.Rows.Count - pipes.Rows.Fixed).Where(Function(r) Not pipes.Rows(r).IsNode).Max(Function(r) CDec(pipes(r, 4)))
    End Function

    <Fact>
    Public Sub ElectricCurrentInformationIsKeptWithTheSystem()
        NewQuotationProject(3)
        ClickRibbon(Of ElectricalInformation)("_currentRibbonButton",
                                              Sub(dialog)
                                                  ProgramUnderTest.Field(Of TextBox)(dialog, "_protectionDeviceOutdoorTextBox").Text = "32 A"
                                                  ProgramUnderTest.Field(Of TextBox)(dialog, "_wireCableIndoorTextBox").Text = "14 AWG"
                                                  ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                                              End Sub)
        Dim ts = _program.Window.ActiveDocument.ActiveSystem
        Assert.Equal("32 A", ts.OutdoorUnits_ProtectionDevicesSize)
        Assert.Equal("14 AWG", ts.IndoorUnits_Wirecablesize_AWG)
        Dim shownAgain As String = Nothing
        ClickRibbon(Of ElectricalInformation)("_currentRibbonButton", Sub(dialog) shownAgain = ProgramUnderTest.Field(Of TextBox)(dialog, "_protectionDeviceOutdoorTextBox").Text)
        Assert.Equal("32 A", shownAgain)
    End Sub

    ''' <summary>Each system gets its tab: a heat pump and, added beside it, a heat recovery system.</summary>
    <Fact>
    Public Sub SeerScopShowsTheValuesOfTheSystemsOutdoorUnitAndIndoorGroup()
        NewQuotationProject(3, Sub(dialog)
                                   EnterCount(dialog, 2)
                                   ProgramUnderTest.WhenShown(Of SelectDesignSystemDialog)(
                                       Sub(d)
                                           Dim type = ProgramUnderTest.Field(Of ComboBox)(d, "_typeComboBox")
                                           type.SelectedItem = type.Items.Cast(Of FixedSystemDivision)().Single(Function(v) v.Is3Way)
                                           ProgramUnderTest.Raise(ProgramUnderTest.Field(Of Button)(d, "_okButton"), "OnClick", EventArgs.Empty)
                                       End Sub)
                                   ProgramUnderTest.Field(Of ToolStripItem)(dialog, "_addSystemButton").PerformClick()
                               End Sub)
        Assert.True(GlobalModule.IsSeerRegion(False))
        Dim texts As String()() = Nothing
        Dim climates As New Dictionary(Of SEERModes, String())
        Dim listed As SEERModes() = Nothing
        ClickRibbon(Of SeerScopDialog)("_essrScopRibbonButton",
                                       Sub(dialog)
                                           Dim pages = ProgramUnderTest.Field(Of C1.Win.C1Command.C1DockingTab)(dialog, "_systemDockingTab").TabPages
                                           texts = pages.Cast(Of Control)().Select(Function(page) AllControls(page).Select(Function(c) c.Text).ToArray()).ToArray()
                                           Dim climate = AllControls(pages(0)).OfType(Of ComboBox)().Single()
                                           listed = climate.Items.Cast(Of SEERModes)().ToArray()
                                           For Each mode In {SEERModes.Cold, SEERModes.Warm}
                                               climate.SelectedItem = mode
                                               climates(mode) = AllControls(pages(0)).Select(Function(c) c.Text).ToArray()
                                           Next
                                       End Sub)
        Assert.Equal({"OU-V080", "OU-R080"}, _program.Window.ActiveDocument.TubingSystems.Cast(Of TubingSystem)().Where(Function(t) t.IsEditable).Select(Function(t) t.GetSystemOuMaster.ModelName))
        ' OU-V080 and OU-R080 with 4-way cassettes (indoor group 1): SEER 6.6, SCOP 4.1 in the SEER/SCOP data.
        Assert.Equal(2, texts.Length)
        Assert.All(texts, Sub(t)
                              Assert.Contains("6.60", t)
                              Assert.Contains("4.10", t)
                          End Sub)
        ' The colder climate as the reports read it (Cold) shows the C columns, SEER 7.1 and SCOP 3.3; the warmer one SEER_H 6.1 and SCOP_W 5.1.
        Assert.Contains("7.10", climates(SEERModes.Cold))
        Assert.Contains("3.30", climates(SEERModes.Cold))
        Assert.Contains("6.10", climates(SEERModes.Warm))
        Assert.Contains("5.10", climates(SEERModes.Warm))
        ' Each climate is listed once, whichever of its names a reader uses.
        Assert.Equal({SEERModes.Average, SEERModes.Warm, SEERModes.Cold}, listed)
    End Sub

    ''' <summary>
    ''' ESEER / SCOP dialog, as the ribbon button opens it outside the SEER region (the build's is always one):
    ''' factors typed for the second system and applied to all are stored on OK, also for the first, whose sum failed.
    ''' </summary>
    <Fact>
    Public Sub EseerScopStoresTheFactorsAppliedToAllSystemsOnOk()
        _program.NewDragAndDropProject()
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(d) d.DialogResult = DialogResult.OK)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_systemAddRibbonButton").PerformClick()
        Using dialog As New EseerScopDialog(ProgramUnderTest.Field(Of Root)(_program.Window, "_root"))
            ' The confirmation of Apply all Systems is answered OK, and so is a reset of failed sums.
            Using ProgramUnderTest.Answering(Function(f)
                                                 If f Is dialog Then
                                                     ProgramUnderTest.Field(Of TextBox)(dialog, "_eer100TextBox").Text = "0.5"
                                                     ProgramUnderTest.Field(Of C1.Win.C1Command.C1DockingTab)(dialog, "C1DockingTab").SelectedIndex = 1
                                                     For Each box In {"_eer100", "_eer75", "_eer50", "_eer25", "_cop100", "_cop75", "_cop50", "_cop25"}
                                                         ProgramUnderTest.Field(Of TextBox)(dialog, box & "TextBox").Text = "0.25"
                                                     Next
                                                     ProgramUnderTest.Field(Of Button)(dialog, "_applyAllSystemsButton").PerformClick()
                                                     ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                                                 ElseIf ProgramUnderTest.IsMessageBox(f) OrElse TypeOf f Is EerCopErrorDialog Then
                                                     f.DialogResult = DialogResult.OK
                                                 End If
                                                 Return True
                                             End Function)
                If dialog.ShowDialog(_program.Window) = DialogResult.OK Then dialog.ReflectionInputData()
            End Using
        End Using
        Assert.Equal({0.25D, 0.25D, 0.25D, 0.25D}, _program.Window.ActiveDocument.TubingSystems.Cast(Of TubingSystem)().Where(Function(t) t.IsEditable).SelectMany(Function(t) {t.EER_A, t.COP_D}))
    End Sub

    <Fact>
    Public Sub ActualCapacityListsTheSystemsIndoorUnits()
        NewQuotationProject(3)
        Dim first = _program.Window.ActiveDocument.TubingSystems.ActiveSystem.IndoorUnits.Cast(Of IndoorUnit)().First()
        first.Temperature.DB.Cooling = 29D
        Dim cells As String() = Nothing
        ClickRibbon(Of actualCapacity_Dialog)("_actualCalcRibbonButton",
                                              Sub(dialog)
                                                  Dim grid = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_resultGrid2")
                                                  cells = (From r In Enumerable.Range(0, grid.Rows.Count), c In Enumerable.Range(0, grid.Cols.Count)
                                                           Select CStr(If(grid(r, c), ""))).ToArray()
                                              End Sub)
        Assert.Equal(3, cells.Count(Function(t) t = "IU-C028"))
        ' The first unit, cooled at 29 °C DB, keeps its sensible capacity corrected for that temperature (2.10 kW x SHC 1.034) through to its final value.
        Assert.Equal(3, cells.Count(Function(t) t = "2.17154 kW"))
    End Sub

    <Fact>
    Public Sub AddSystemInTheSelectIndoorUnitDialogKeepsEachSystemsUnits()
        Dim sizeDownShown As Boolean = True
        NewQuotationProject(3, Sub(dialog)
                                   EnterCount(dialog, 2)
                                   ProgramUnderTest.WhenShown(Of SelectDesignSystemDialog)(Sub(d)
                                                                                               sizeDownShown = ProgramUnderTest.Field(Of CheckBox)(d, "_pipeSizeDownCheckBox").Visible
                                                                                               ProgramUnderTest.Raise(ProgramUnderTest.Field(Of Button)(d, "_okButton"), "OnClick", EventArgs.Empty)
                                                                                           End Sub)
                                   ProgramUnderTest.Field(Of ToolStripItem)(dialog, "_addSystemButton").PerformClick()
                                   Assert.Equal(2, ProgramUnderTest.Field(Of ToolStripComboBox)(dialog, "_systemComboBox").Items.Count)
                               End Sub)
        Dim systems = _program.Window.ActiveDocument.TubingSystems.Cast(Of TubingSystem)().Where(Function(t) t.IsEditable).ToList()
        Assert.Equal({2, 3}, systems.Select(Function(t) t.IndoorUnits.Count))
        Assert.All(systems, Sub(t) Assert.Equal(1, t.OutdoorUnits.Count))
        ' Piping size-down, which the dialog does not take outside the refrigerant saving region, is not offered there.
        Assert.False(sizeDownShown)
        ' The page shown is the active system's, the one the ribbon's commands work on.
        Assert.Same(_program.Window.ActiveDocument.ActiveSystem.TabPage, _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab").SelectedTab)
        ' The added system is drawn per floor as the dialog's one drawing choice says (its System properties read it as a single drawing).
        _program.Control(Of C1.Win.C1Command.C1DockingTab)("_systemC1DockingTab").SelectedTab = systems(1).TabPage
        Dim separate As Boolean = False
        ClickRibbon(Of FileProperty)("_systemRibbonButton", Sub(d) separate = ProgramUnderTest.Field(Of RadioButton)(d, "_separateDrawing").Checked)
        Assert.True(separate)
    End Sub

    ''' <summary>A main pipe length typed above the box's range is taken as its maximum when the box is left (it threw, and the program exited), and Next gives it to the main pipe (it stayed 0 m).</summary>
    <Fact>
    Public Sub ManualMainPipeLengthAboveItsRangeIsTakenAsItsMaximum()
        Dim thrown As Exception = Nothing
        NewQuotationProject(3, Sub(dialog)
                                   ProgramUnderTest.Field(Of RadioButton)(dialog, "_pipeLengthManualRadioButton").Checked = True
                                   Dim box = ProgramUnderTest.Field(Of NumericUpDown)(dialog, "_manualMainNumericUpDown")
                                   box.Text = "130"
                                   thrown = Record.Exception(Sub() ProgramUnderTest.Raise(box, "OnLeave", EventArgs.Empty))
                               End Sub)
        Assert.Null(thrown)
        Assert.Equal(100D, _program.Window.ActiveDocument.ActiveSystem.MainTube.Length)
    End Sub

    ''' <summary>
    ''' Next pipes the system with the farthest length typed in the select dialog split over its pipes, as the
    ''' quotation-only output does (every pipe stayed 0 m): 40 % main, 5 % to each unit, the rest between the
    ''' branches; the additional charge is 0.8 x (20 m x 0.105 + 27.5 m x 0.055 + 7.5 m x 0.025 kg/m) of the
    ''' liquid pipes, 12.7, 9.5 and 6.4 mm.
    ''' </summary>
    <Fact>
    Public Sub NextSplitsTheFarthestLengthOverThePipes()
        NewQuotationProject(3, Sub(dialog) ProgramUnderTest.Field(Of NumericUpDown)(dialog, "_autoFarthestNumericUpDown").Value = 50)
        Dim ts = _program.Window.ActiveDocument.ActiveSystem
        Assert.Equal({20D, 2.5D, 27.5D, 2.5D, 2.5D}, ts.Tubes.Cast(Of Tube)().Select(Function(t) t.Length))
        Assert.Equal(3.04, ts.AdditionalChargeAmount(), 3)
    End Sub

    ''' <summary>
    ''' Next with vertical (with branch) piping of two units, which leaves no pipe between branches: 5 % to each unit
    ''' pipe, the rest of the farthest length on the main pipe (the split divided by the count of pipes between
    ''' branches on the farthest route, 0, and Next threw).
    ''' </summary>
    <Fact>
    Public Sub NextSplitsTheFarthestLengthOfTwoUnitsPipedWithBranch()
        NewQuotationProject(2, Sub(dialog) ProgramUnderTest.Field(Of NumericUpDown)(dialog, "_autoFarthestNumericUpDown").Value = 50, branch:=True)
        Dim ts = _program.Window.ActiveDocument.ActiveSystem
        Assert.Equal({2.5D, 2.5D, 47.5D}, ts.Tubes.Cast(Of Tube)().Select(Function(t) t.Length).OrderBy(Function(l) l))
    End Sub

    ''' <summary>
    ''' With lengths in feet (application settings), a farthest length typed in the select dialog comes back there as typed
    ''' after Back and OK in the New Project dialog (it came back as the metres it is kept in, 15.24), and Next splits it:
    ''' 40 % of 50 ft (15.24 m) on the main pipe.
    ''' </summary>
    <Fact>
    Public Sub FarthestLengthInFeetComesBackAsTypedAfterBack()
        Dim units = _program.AppConfig.UnitSetting.UnitSettingDict
        Dim shown As Decimal
        units(PhysicalUnitType.Length) = PhysicalUnit.feet
        Try
            ProgramUnderTest.WhenShown(Of FileProperty)(Sub(d) ProgramUnderTest.Field(Of Button)(d, "_okButton").PerformClick())
            ProgramUnderTest.WhenShown(Of SelectIndoorUnitDialog)(
                Sub(dialog)
                    EnterCount(dialog, 3)
                    ProgramUnderTest.Field(Of NumericUpDown)(dialog, "_autoFarthestNumericUpDown").Value = 50
                    ProgramUnderTest.WhenShown(Of FileProperty)(Sub(d) ProgramUnderTest.Field(Of Button)(d, "_okButton").PerformClick())
                    ProgramUnderTest.WhenShown(Of SelectIndoorUnitDialog)(
                        Sub(again)
                            shown = ProgramUnderTest.Field(Of NumericUpDown)(again, "_autoFarthestNumericUpDown").Value
                            ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(piping) ProgramUnderTest.Field(Of Button)(piping, "OK_Button").PerformClick())
                            ProgramUnderTest.Field(Of Button)(again, "_nextButton").PerformClick()
                        End Sub)
                    ProgramUnderTest.Field(Of Button)(dialog, "_backButton").PerformClick()
                End Sub)
            Dim link = _program.Control(Of LinkLabel)("_startQuotationModeLinkLabel")
            ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
        Finally
            units(PhysicalUnitType.Length) = PhysicalUnit.metre
        End Try
        Assert.Equal(50D, shown)
        Assert.Equal(6.1D, _program.Window.ActiveDocument.ActiveSystem.MainTube.Length)
    End Sub

    ''' <summary>
    ''' A quantity cell typed twice as a user types it (the first key on the grid opens the editor,
    ''' the next keys go in at the editor's caret, Enter commits) gives the total of each count.
    ''' </summary>
    <Fact>
    Public Sub TypingAQuantityTwiceGivesTheTotalOfEachCount()
        Dim totals As New List(Of String)
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog) ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick())
        ProgramUnderTest.WhenShown(Of SelectIndoorUnitDialog)(
            Sub(dialog)
                Dim grid = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_indoorunitsC1FlexGrid")
                Dim col = Enumerable.Range(5, grid.Cols.Count - 5).First(Function(c) TypeOf grid.GetCellRange(grid.Rows.Fixed, c).UserData Is FixedIndoorUnit)
                For Each count In {"25", "12"}
                    grid.Select(grid.Rows.Fixed + 3, col)
                    ProgramUnderTest.Raise(grid, "OnKeyPress", New KeyPressEventArgs(count(0)))
                    AllControls(grid.Editor).OfType(Of TextBox)().Single().SelectedText = count.Substring(1)
                    ProgramUnderTest.Raise(grid.Editor, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                    totals.Add(CStr(ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_totalC1FlexGrid")(0, 1)))
                Next
                dialog.DialogResult = DialogResult.Cancel
            End Sub)
        Dim link = _program.Control(Of LinkLabel)("_startQuotationModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
        Assert.Equal({"25.00", "12.00"}, totals)
    End Sub

    ' Enter in the select indoor unit dialog's quantity editor moves to the next unit and opens its editor
    ' (the dialog's KeyDownEdit); that editor shows the next unit's own count, not the one just typed.
    <Fact>
    Public Sub EnterAfterAQuantityMovesToTheNextUnitWithItsOwnCount()
        Dim counts As New List(Of Object)
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog) ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick())
        ProgramUnderTest.WhenShown(Of SelectIndoorUnitDialog)(
            Sub(dialog)
                Dim grid = ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_indoorunitsC1FlexGrid")
                Dim units = Enumerable.Range(5, grid.Cols.Count - 5).Where(Function(c) TypeOf grid.GetCellRange(grid.Rows.Fixed, c).UserData Is FixedIndoorUnit).ToList()
                grid.Select(grid.Rows.Fixed + 3, units(0))
                grid.StartEditing()
                grid.Editor.Text = "2"
                Dim type As Type = grid.GetType()
                While type.GetMethod("HandleEditorKey", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) Is Nothing
                    type = type.BaseType
                End While
                type.GetMethod("HandleEditorKey", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(grid, {Keys.Enter})
                grid.FinishEditing()
                counts.AddRange(units.Take(2).Select(Function(c) grid(grid.Rows.Fixed + 3, c)))
                ProgramUnderTest.Field(Of Button)(dialog, "_closeButton").PerformClick()
            End Sub)
        Dim link = _program.Control(Of LinkLabel)("_startQuotationModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
        Assert.Equal({2, 0}, counts.Select(Function(c) CInt(c)))
    End Sub

    ''' <summary>
    ''' 3 typed into the last quantity cell (the last ducted model's) and Enter: the dialog moves the focus out
    ''' of the grid there, which commits the count; Next draws the three units beside the first unit's one.
    ''' </summary>
    <Fact>
    Public Sub EnterInTheLastQuantityCellKeepsItsCount()
        Dim model As String = Nothing
        NewQuotationProject(1, Sub(dialog)
                                   Dim grid = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_indoorunitsC1FlexGrid")
                                   grid.Select(grid.Rows.Count - 1, grid.Cols.Count - 1)
                                   model = DirectCast(grid.GetCellRange(grid.Rows.Count - 4, grid.Cols.Count - 1).UserData, FixedIndoorUnit).ModelName
                                   ProgramUnderTest.Raise(grid, "OnKeyPress", New KeyPressEventArgs("3"c))
                                   ProgramUnderTest.Raise(grid.Editor, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                                   Application.DoEvents()
                               End Sub)
        Assert.Equal(3, _program.Window.ActiveDocument.ActiveSystem.IndoorUnits.Cast(Of IndoorUnit)().Count(Function(u) u.Master(False).ModelName = model))
    End Sub

    ''' <summary>
    ''' With outdoor units of 200/220 V in three and single phase, the voltage choice shows and each choice
    ''' offers the smallest outdoor unit of its voltage and phase; three phase ticked and Next keep that
    ''' choice with the system under the key the dialogs read it back by.
    ''' </summary>
    <Fact>
    Public Sub VoltageChoiceIsKeptWithTheSystemUnderTheKeyItIsReadBy()
        Const flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        Dim ous = FixedDatas.OutdoorUnits.Cast(Of FixedOutdoorUnit)().Where(Function(u) u.ModelName(False) = "OU-V120" OrElse u.ModelName(False) = "OU-V200").ToList()
        Dim voltage = GetType(FixedOutdoorUnit).GetField("_voltage", flags)
        Dim phase = GetType(FixedOutdoorUnit).GetField("_phase", flags)
        Dim shown As Boolean = False
        Dim offered As New List(Of String)
        Try
            ous.ForEach(Sub(u) voltage.SetValue(u, 2))
            phase.SetValue(ous(0), 1)
            NewQuotationProject(9, Sub(dialog)
                                       shown = ProgramUnderTest.Field(Of GroupBox)(dialog, "_ouSelectVoltageGroupBox").Visible
                                       For Each choice In {"_autosizeSinglePhaseRadioButton", "_autosize230VRadioButton"}
                                           ProgramUnderTest.Field(Of RadioButton)(dialog, choice).PerformClick()
                                           EnterCount(dialog, 9)
                                           offered.Add(ShownOutdoorUnit(dialog))
                                       Next
                                   End Sub)
        Finally
            ous.ForEach(Sub(u) voltage.SetValue(u, 0))
            phase.SetValue(ous(0), 0)
        End Try
        Assert.True(shown)
        ' OU-V120 is the 200/220 V single phase unit, OU-V200 the three phase one.
        Assert.Equal({"OU-V120", "OU-V200"}, offered)
        Assert.Equal("OU-V200", _program.Window.ActiveDocument.ActiveSystem.GetSystemOuMaster.ModelName)
        Assert.Equal(GlobalModule.AutoSizeOptionKey.V208_230, _program.Window.ActiveDocument.ActiveSystem.AutosizeOptionKey)
    End Sub

    ''' <summary>
    ''' A discount (negative markup) given in the quotation is kept: opened again, the dialog shows it and prices
    ''' each line with it.
    ''' </summary>
    <Fact>
    Public Sub ProjectQuotationKeepsItsDiscount()
        NewQuotationProject(3)
        Dim markups As New List(Of Decimal)
        Dim total As String = Nothing
        For Each pass In {1, 2}
            ClickRibbon(Of ProjectQuotationDialog)("_projectQuotationRibbonButton",
                                                   Sub(dialog)
                                                       Dim box = ProgramUnderTest.Field(Of NumericUpDown)(dialog, "_markupNumericUpDown")
                                                       If pass = 1 Then
                                                           Dim grid = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_componentsGrid")
                                                           Dim row = Enumerable.Range(grid.Rows.Fixed, grid.Rows.Count - grid.Rows.Fixed).Last(Function(r) Not grid.Rows(r).IsNode AndAlso grid.GetUserData(r, 2) IsNot Nothing)
                                                           grid.StartEditing(row, 4)
                                                           grid.Editor.Text = "1000"
                                                           grid.FinishEditing()
                                                           box.Value = -15
                                                       Else
                                                           total = ProgramUnderTest.Field(Of TextBox)(dialog, "_totalTextBox").Text
                                                       End If
                                                       markups.Add(box.Value)
                                                       ProgramUnderTest.Field(Of Button)(dialog, "_closeButton").PerformClick()
                                                   End Sub)
        Next
        Assert.Equal({-15D, -15D}, markups)
        Assert.Equal(850D, Decimal.Parse(total, Globalization.NumberStyles.Any))
    End Sub

    ''' <summary>
    ''' LC chosen in the Drag &amp; Drop New Project dialog: the tool box lists the LC outdoor unit and the
    ''' indoor unit of its LC details, and the dropped outdoor unit is the system's.
    ''' </summary>
    <Fact>
    Public Sub ToolBoxOfAnLcSystemListsItsLcUnits()
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog)
                                                        ProgramUnderTest.Field(Of ComboBox)(dialog, "_productComboBox").SelectedItem = ProductEnum.LC
                                                        ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                                                    End Sub)
        Dim link = _program.Control(Of LinkLabel)("_startDragAndDropModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
        Dim tags = _program.Control(Of ListView)("_unitListView").Items.Cast(Of ListViewItem)().Select(Function(i) i.Tag).ToList()
        Assert.Equal({"OU-L050", "IU-LC050"}, tags.Select(Function(t) If(TypeOf t Is FixedOutdoorUnit, CType(t, FixedOutdoorUnit).ModelName, CType(t, FixedIndoorUnit).ModelName)))
        _program.Drop(200, 100, "_unitListView", Function(tag) TypeOf tag Is FixedOutdoorUnit)
        Assert.Equal("OU-L050", _program.Window.ActiveDocument.ActiveSystem.OutdoorUnits.Typical.Master.ModelName)
    End Sub

    ''' <summary>
    ''' A quotation-only user's select indoor unit dialog: its Save As keeps the counts typed there, shown when the
    ''' project is opened again (it was saved without them), and its output pipes the system with the farthest length
    ''' given there split over its pipes (main, branches, unit pipes), as the quotation length split reads its pattern
    ''' (the main pipe took all of it, every other pipe 0 m).
    ''' </summary>
    <PrinterFact>
    Public Sub QuotationOnlySaveAsAndOutputKeepTheSelectDialogsInput()
        Dim target = IO.Path.Combine(_program.UserFolder, "quote" & Document.DefaultFileExtensionForQuatationOnly)
        Dim extension = Document.DefaultFileExtension
        Dim reopened As Object = Nothing
        Dim lengths As Decimal() = Nothing
        RootConstants.IsQuotationOnlyUser = True
        Document.DefaultFileExtension = Document.DefaultFileExtensionForQuatationOnly
        Try
            ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog) ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick())
            ProgramUnderTest.WhenShown(Of SelectIndoorUnitDialog)(
                Sub(dialog)
                    EnterCount(dialog, 3)
                    ProgramUnderTest.ChooseFile(target)
                    ProgramUnderTest.Field(Of ToolStripItem)(dialog, "_saveAsButton").PerformClick()
                    ProgramUnderTest.Field(Of NumericUpDown)(dialog, "_autoFarthestNumericUpDown").Value = 50
                    ProgramUnderTest.WhenShown(Of PrintDialog)(Sub(output) output.Close())
                    ProgramUnderTest.Field(Of ToolStripMenuItem)(dialog, "_excelOutMenuItem").PerformClick()
                    lengths = _program.Window.ActiveDocument.ActiveSystem.Tubes.Cast(Of Tube)().Select(Function(t) t.Length).ToArray()
                    ProgramUnderTest.Answer("No")
                    ProgramUnderTest.Field(Of Button)(dialog, "_closeButton").PerformClick()
                End Sub)
            Dim link = _program.Control(Of LinkLabel)("_startQuotationModeLinkLabel")
            ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
            ProgramUnderTest.WhenShown(Of SelectIndoorUnitDialog)(
                Sub(dialog)
                    Dim grid = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_indoorunitsC1FlexGrid")
                    reopened = grid(grid.Rows.Fixed + 3, Enumerable.Range(5, grid.Cols.Count - 5).First(Function(c) TypeOf grid.GetCellRange(grid.Rows.Fixed, c).UserData Is FixedIndoorUnit))
                    ProgramUnderTest.Answer("No")
                    ProgramUnderTest.Field(Of Button)(dialog, "_closeButton").PerformClick()
                End Sub)
            ProgramUnderTest.ChooseFile(target)
            _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_appMenu_Open").PerformClick()
        Finally
            RootConstants.IsQuotationOnlyUser = False
            Document.DefaultFileExtension = extension
        End Try
        Assert.Equal(3, CInt(reopened))
        ' 40 % main pipe, 5 % to each unit, the rest between the branches: 50 m to the farthest unit.
        Assert.Equal({20D, 2.5D, 27.5D, 2.5D, 2.5D}, lengths)
    End Sub

End Class
