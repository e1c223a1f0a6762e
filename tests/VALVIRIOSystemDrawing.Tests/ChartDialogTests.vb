Imports System.Data
Imports System.IO
Imports System.IO.Compression
Imports System.Text.RegularExpressions
Imports Belnedex.DrawingObjects

''' <summary>
''' The chart dialogs and chart reports under Mono, whose Chart draws nothing
''' (GlobalModule.ChartCannotDraw): the R32 graph from the system properties, the PQ graph from the
''' indoor unit properties, and output with the R32 graph and seasonal power reports ticked. Each
''' test starts an R32 drag-and-drop project (one outdoor, three indoor units, Automatic Piping).
''' </summary>
<Collection("program")>
Public Class ChartDialogTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
        _program.NewDragAndDropProject(Function(d) d.RefrigerantType = RefrigerantTypeKeys.R32)
        _program.DropFromToolBox(0, 300, 100)
        _program.DropFromToolBox(1, 150, 350)
        _program.DropFromToolBox(2, 450, 350)
        _program.DropFromToolBox(1, 700, 350)
        ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(dialog) dialog.DialogResult = DialogResult.OK)
        _program.Control(Of Object)("_autoTubeRibbonButton").PerformClick()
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

    Private Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        Return CType(parent.Controls.Find(name, True).First(Function(c) TypeOf c Is T), T)
    End Function

    ''' <summary>Clicks the unit's icon, then right-clicks it (the context menu is closed again).</summary>
    Private Sub RightClick(iu As IndoorUnit)
        Dim page = System.SdoPage
        Dim r = iu.Shape.RectRegion
        Dim pt = page.ScreenDevice.GetDevicePoint((r.X1 + r.X2) / 2, (r.Y1 * 3 + r.Y2) / 4)
        For Each button In {MouseButtons.Left, MouseButtons.Right}
            ProgramUnderTest.Raise(page.WindowClient, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, pt.X, pt.Y, 0))
            ProgramUnderTest.Raise(page.WindowClient, "OnMouseDown", New MouseEventArgs(button, 1, pt.X, pt.Y, 0))
            ProgramUnderTest.Raise(page.WindowClient, "OnMouseUp", New MouseEventArgs(button, 1, pt.X, pt.Y, 0))
            Application.DoEvents()
        Next
        _program.Control(Of ContextMenuStrip)("_editContextMenuStrip").Close()
    End Sub

    ''' <summary>A new room of the active system with the indoor unit put into it from its context menu.</summary>
    Private Function RoomOf(name As String, area As Decimal, volume As Decimal, iu As IndoorUnit) As Room
        Dim room = System.Rooms.Add()
        room.RoomName = name
        room.Area = area
        room.Volume = volume
        RightClick(iu)
        _program.Control(Of ToolStripMenuItem)("_roomToolStripMenuItem").DropDownItems.Cast(Of ToolStripItem)().Single(Function(i) i.Tag Is room).PerformClick()
        Return room
    End Function

    ''' <summary>
    ''' The graph button of the system properties' rooms tab opens the R32 graph of the first room;
    ''' the chart is bound to the table CalcR32RefrigerantInfo works out for it, whose marker
    ''' stands at the room's area with the system's charge.
    ''' </summary>
    <Fact>
    Public Sub R32GraphButtonShowsTheSystemChargeAtTheRoomsArea()
        RoomOf("Office", 12D, 30D, System.IndoorUnits.Cast(Of IndoorUnit)().First())
        Dim markers As Decimal()() = Nothing
        ProgramUnderTest.WhenShown(Of FileProperty)(
            Sub(dialog)
                ProgramUnderTest.WhenShown(Of R32_GpaphDialog)(
                    Sub(graph)
                        Dim chart = ProgramUnderTest.Field(Of Panel)(graph, "_graphPanel").Controls(0)
                        Dim table = CType(CallByName(chart, "DataSource", CallType.Get), DataSet).Tables(0)
                        markers = table.Rows.Cast(Of DataRow)().Where(Function(r) Not r.IsNull(4)).Select(Function(r) {CDec(r(0)), CDec(r(4))}).ToArray()
                        ProgramUnderTest.Field(Of Button)(graph, "_closeButton").PerformClick()
                    End Sub)
                ' The button lies on the Rooms tab.
                ProgramUnderTest.Raise(ProgramUnderTest.Field(Of Button)(dialog, "_showGraphButton"), "OnClick", EventArgs.Empty)
                dialog.DialogResult = DialogResult.Cancel
            End Sub)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_systemRibbonButton").PerformClick()

        Dim charge = CDec(System.AdditionalChargeAmount(True))
        Assert.True(charge > 0)
        Assert.Equal({12D, charge}, Assert.Single(markers))
    End Sub

    ''' <summary>In an indoor unit's property dialog: the ducted model whose PQ lines the master data holds, at 700 m3/h.</summary>
    Private Shared Sub ChooseDuctedModelWithPQLines(dialog As IndoorUnitProperty)
        ProgramUnderTest.Field(Of ComboBox)(dialog, "_typeComboBox").SelectedItem = "Ducted"
        Dim models = ProgramUnderTest.Field(Of ComboBox)(dialog, "_modelComboBox")
        models.SelectedItem = models.Items.Cast(Of Object)().Single(Function(m) CStr(m).StartsWith("IU-D056 "))
        ProgramUnderTest.Field(Of NumericUpDown)(dialog, "_airVolumeNum").Value = 700
    End Sub

    ''' <summary>
    ''' An indoor unit's properties switched to the ducted model whose PQ lines the master data
    ''' holds: its air volume runs the duct calculation, and the graph button opens the PQ graph
    ''' (blank under Mono) of the unit with the external static pressure that calculation works out.
    ''' </summary>
    <Fact>
    Public Sub PQGraphButtonShowsTheUnitWithItsCalculatedPressure()
        Dim iu = System.IndoorUnits.Cast(Of IndoorUnit)().First()
        Dim graphed As IndoorUnit = Nothing
        RightClick(iu)
        ProgramUnderTest.WhenShown(Of IndoorUnitProperty)(
            Sub(dialog)
                ChooseDuctedModelWithPQLines(dialog)
                ProgramUnderTest.WhenShown(Of PQGraphDialog)(
                    Sub(graph)
                        graphed = ProgramUnderTest.Field(Of IndoorUnit)(graph, "_targetIu")
                        ProgramUnderTest.Field(Of Button)(graph, "_closeButton").PerformClick()
                    End Sub)
                ProgramUnderTest.Field(Of Button)(dialog, "_showGraphButton").PerformClick()
                dialog.DialogResult = DialogResult.Cancel
            End Sub)
        _program.Control(Of ToolStripMenuItem)("_propertyMenuItem").PerformClick()

        Assert.Equal("IU-D056", graphed.Master(False).ModelName)
        ' The fan speed's PQ line of the model is linear: pressure = Factor7 + Factor6 x air volume.
        Dim line = Assert.Single(graphed.DuctResult.FactorList)
        Assert.Equal("DP1", line.FormulaID)
        Assert.True(graphed.RequireAirVolume > 0)
        Assert.Equal(Math.Round(line.Factor7 + line.Factor6 * graphed.RequireAirVolume, 2), graphed.DuctResult.CalcPressure)
        Assert.True(graphed.DuctResult.CalcPressure > 0)
    End Sub

    ''' <summary>
    ''' In a project giving pressures in in.WG, the static pressure typed in the ducted unit's properties is kept as that
    ''' pressure (in Pa), as its duct calculation takes it (OK kept the typed number as Pa: 0.2 in.WG became 0.2 Pa).
    ''' </summary>
    <Fact>
    Public Sub StaticPressureTypedInInchesOfWaterIsKeptAsThatPressure()
        _program.Window.ActiveDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Pressure) = PhysicalUnit.In_WG
        Dim iu = System.IndoorUnits.Cast(Of IndoorUnit)().First()
        RightClick(iu)
        ProgramUnderTest.WhenShown(Of IndoorUnitProperty)(
            Sub(dialog)
                ChooseDuctedModelWithPQLines(dialog)
                ProgramUnderTest.Field(Of NumericUpDown)(dialog, "_staticPressureNum").Value = 0.2D
                ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
            End Sub)
        _program.Control(Of ToolStripMenuItem)("_propertyMenuItem").PerformClick()
        Assert.Equal(Math.Round(0.2D / 0.00401865D, 2), Math.Round(iu.RequireStaticPressure, 2))
    End Sub

    ''' <summary>
    ''' Seasonal settings for the active system as a project file carries them (no dialog of the
    ''' program writes them): Berlin, heating in January and November, cooling in July, weekdays
    ''' 8:00-17:00.
    ''' </summary>
    Private Sub SetSeasonalSettings()
        Dim data = _program.Window.ActiveDocument.SeasonalPowerConsumption.DataSPC
        Dim key = System.Key
        Dim workDay As New DataSPC.SetTime With {.Eight = True, .Nine = True, .Ten = True, .Eleven = True, .Twelve = True, .Thirteen = True,
                                                 .Fourteen = True, .Fifteen = True, .Sixteen = True, .Seventeen = True}
        Dim week As New Dictionary(Of DataSPC.Weekly, DataSPC.SetTime)
        For Each day As DataSPC.Weekly In [Enum].GetValues(GetType(DataSPC.Weekly))
            week(day) = If(day >= DataSPC.Weekly.Saturday, New DataSPC.SetTime(), workDay)
        Next
        data.SystemKeyList.Add(key)
        data.CountryList(key) = "Germany"
        data.CityList(key) = "Berlin"
        data.HeatingThermoOffValues(key) = 2D
        data.CoolingThermoOffValues(key) = 22D
        data.FirstHeatingPeriod(key) = New DataSPC.Period With {.StartDate = #1/1/2021#, .EndDate = #2/1/2021#}
        data.SecondHeatingPeriod(key) = New DataSPC.Period With {.StartDate = #11/1/2021#, .EndDate = #12/1/2021#}
        data.CoolingPeriod(key) = New DataSPC.Period With {.StartDate = #7/1/2021#, .EndDate = #8/1/2021#}
        data.SecondCoolingPeriod(key) = New DataSPC.Period With {.StartDate = #8/1/2021#, .EndDate = #9/1/2021#}
        data.HeatingRunTimes(key) = week
        data.CoolingRunTimes(key) = week
        data.UseCoolingSetting(key) = True
        data.UseSecondCoolingPeriod(key) = False
    End Sub

    ''' <summary>Every text cell and the sheet names of an .xlsx workbook.</summary>
    Private Shared Function WorkbookTexts(path As String) As List(Of String)
        Using zip = ZipFile.OpenRead(path)
            Dim read = Function(entry As String) New StreamReader(zip.GetEntry(entry).Open()).ReadToEnd()
            Return Regex.Matches(read("xl/sharedStrings.xml"), "<t[^>]*>([^<]*)</t>").Cast(Of Match)().Select(Function(m) Net.WebUtility.HtmlDecode(m.Groups(1).Value)).
                Concat(Regex.Matches(read("xl/workbook.xml"), "<sheet [^>]*name=""([^""]*)""").Cast(Of Match)().Select(Function(m) Net.WebUtility.HtmlDecode(m.Groups(1).Value))).ToList()
        End Using
    End Function

    ''' <summary>
    ''' Excel output with the seasonal power report ticked for a system with seasonal settings: the
    ''' table sheet with the electricity CalSPC works out, and the sheet of charts (ReportSheetOf_24,
    ''' its pictures blank under Mono).
    ''' </summary>
    <PrinterFact>
    Public Sub SeasonalPowerReportHoldsItsFiguresAndItsChartSheet()
        SetSeasonalSettings()
        Dim target = Path.Combine(_program.UserFolder, "charts.xlsx")
        ExcelOutput(target, Function(report) report.No = ReportNo.RptSPC01)

        Dim texts = WorkbookTexts(target)
        Assert.Contains(texts, Function(t) t.EndsWith("_" & System.SystemName.Trim & "_" & MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0066F0001").Trim))
        ' The table sheet's cooling, heating and yearly electricity as CalSPC works them out.
        Dim figures = texts.Where(Function(t) Regex.IsMatch(t, "^\d+\.\d\d$")).Select(Function(t) Decimal.Parse(t, Globalization.CultureInfo.InvariantCulture)).ToArray()
        Assert.Equal(3, figures.Length)
        Assert.True(figures(0) > 0 AndAlso figures(1) > 0)
        Assert.InRange(figures(2) - figures(0) - figures(1), -0.01D, 0.01D)
        ' The table sheet and the chart sheet each give the System Name heading right left of the system's name.
        Dim heading = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0004F0024")
        Dim named = OutputTests.SheetCells(target).Where(Function(s) s.Any(Function(c) c.Value = heading)).ToList()
        Assert.Equal(2, named.Count)
        Assert.All(named, Sub(s) Assert.Contains(New KeyValuePair(Of String, String)(OutputTests.Offset(s.First(Function(c) c.Value = heading).Key, 0, 1), System.SystemName), s))
    End Sub

    ''' <summary>
    ''' Excel output offers the system details report (ReportSheetOf_08, report 8) of an R32 system:
    ''' ticked with its safety equipment option, its sheet holds the room and the room's R32 graph
    ''' (a blank picture under Mono).
    ''' </summary>
    <PrinterFact>
    Public Sub PrintDialogOffersTheR32GraphReport()
        RoomOf("Office", 12D, 30D, System.IndoorUnits.Cast(Of IndoorUnit)().First())
        Dim target = Path.Combine(_program.UserFolder, "r32.xlsx")
        ' In a project in feet (the room's 12 m² and 30 m³ in ft² and ft³ below; they read 39.37 and 98.43).
        _program.Window.ActiveDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Length) = PhysicalUnit.feet
        Dim sheet As ReportSheetOf_08 = Nothing
        ExcelOutput(target, Function(report) report.No = ReportNo.Rpt08,
                    Sub(f)
                        Find(Of CheckBox)(f, "sdOption4").Checked = True
                        sheet = Find(Of CheckedListBox)(f, "printItemSelectList").Items.OfType(Of PrintDialog.ReportObject)().Single(Function(r) r.No = ReportNo.Rpt08).Reports.OfType(Of ReportSheetOf_08)().Single()
                    End Sub)

        Assert.True(sheet.ShowSafetyEquipment)
        Assert.False(sheet.ExcludeR32Graph)
        Assert.Contains("Office", WorkbookTexts(target))
        Assert.Contains("129.17", WorkbookTexts(target))
        Assert.Contains("1059.44", WorkbookTexts(target))
        ' Besides each page's header logo in column A, the system details sheet carries the room's R32 graph.
        Dim sheetName = "_" & System.SystemName.Trim & "_" & MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0059F0001").Trim
        Using zip = ZipFile.OpenRead(target)
            Dim read = Function(entry As String) New StreamReader(zip.GetEntry(entry).Open()).ReadToEnd()
            Dim id = Regex.Match(read("xl/workbook.xml"), "<sheet [^>]*name=""\d+" & Regex.Escape(sheetName) & """[^>]*r:id=""(\w+)""").Groups(1).Value
            Dim part = Regex.Match(read("xl/_rels/workbook.xml.rels"), "Id=""" & id & """[^>]*Target=""[^""]*/([^""/]+)""").Groups(1).Value
            Dim drawing = Regex.Match(read("xl/worksheets/_rels/" & part & ".rels"), "Target=""\.\./(drawings/[^""]+)""").Groups(1).Value
            Assert.Contains(Regex.Matches(read("xl/" & drawing), "<xdr:from>\s*<xdr:col>(\d+)<").Cast(Of Match)(), Function(m) m.Groups(1).Value <> "0")
        End Using
    End Sub

    ''' <summary>Excel output of the reports <paramref name="tick"/> picks (after <paramref name="options"/>) into <paramref name="target"/>.</summary>
    Private Sub ExcelOutput(target As String, tick As Func(Of PrintDialog.ReportObject, Boolean), Optional options As Action(Of Form) = Nothing)
        Using ProgramUnderTest.Answering(
            Function(f)
                If TypeOf f Is PrintDialog Then
                    ProgramUnderTest.Raise(Find(Of CheckBox)(f, "selectAllSystemCheck"), "OnClick", EventArgs.Empty)
                    Dim list = Find(Of CheckedListBox)(f, "printItemSelectList")
                    For i = 0 To list.Items.Count - 1
                        Dim report = TryCast(list.Items(i), PrintDialog.ReportObject)
                        If report IsNot Nothing Then list.SetItemChecked(i, tick(report))
                    Next
                    ' Ticking a report selects it, so its options show.
                    If options IsNot Nothing Then options(f)
                    Find(Of Button)(f, "generateButton").PerformClick()
                    f.Close()
                ElseIf f.GetType().FullName.Contains("CommonDialog") Then
                    FindAll(Of ComboBox)(f).First(Function(c) Not c.Text.Contains("(*.")).Text = target
                    FindAll(Of Button)(f).First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
                ElseIf f.GetType().Name = "MessageBoxForm" Then
                    FindAll(Of Button)(f).First(Function(b) {"No", "OK"}.Contains(b.Text.Replace("&", ""))).PerformClick()
                End If
                Return True
            End Function)
            _program.Control(Of Object)("_excelOutButton").PerformClick()
        End Using
    End Sub

    Private Shared Function FindAll(Of T As Control)(parent As Control) As IEnumerable(Of T)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) If(TypeOf c Is T, {CType(c, T)}, Enumerable.Empty(Of T)()).Concat(FindAll(Of T)(c)))
    End Function
End Class
