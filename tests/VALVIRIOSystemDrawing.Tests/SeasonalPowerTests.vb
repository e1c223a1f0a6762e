Imports System.Data
Imports System.Globalization
Imports System.IO
Imports C1.Win.C1FlexGrid

''' <summary>
''' Seasonal power consumption: the ribbon button opens MainSPC_2, where the active system's seasonal
''' settings are entered, and whose GraphDialog_2 runs CalSPC for the system with its settings.
''' </summary>
<Collection("program")>
Public Class SeasonalPowerTests
    Implements IDisposable
    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    ''' <summary>Closes the project the test made, without saving.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    ''' <summary>A new quotation project of three indoor units and their outdoor unit, as a user makes it.</summary>
    Private Sub NewQuotationProject()
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog) ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick())
        ProgramUnderTest.WhenShown(Of SelectIndoorUnitDialog)(
            Sub(dialog)
                Dim grid = ProgramUnderTest.Field(Of C1FlexGrid)(dialog, "_indoorunitsC1FlexGrid")
                Dim col = Enumerable.Range(5, grid.Cols.Count - 5).First(Function(c) TypeOf grid.GetCellRange(grid.Rows.Fixed, c).UserData Is FixedIndoorUnit)
                grid.SetData(grid.Rows.Fixed + 3, col, 3)
                ProgramUnderTest.WhenShown(Of PipingPatternSelectDialog)(Sub(piping) ProgramUnderTest.Field(Of Button)(piping, "OK_Button").PerformClick())
                ProgramUnderTest.Field(Of Button)(dialog, "_nextButton").PerformClick()
            End Sub)
        Dim link = _program.Control(Of LinkLabel)("_startQuotationModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
    End Sub

    ''' <summary>
    ''' The seasonal settings of the active system as a project file carries them: Berlin, heating in
    ''' January and November, cooling in June and August, run Monday to Friday 8:00-17:00, thermo-off
    ''' at 2 °C heating and 22 °C cooling.
    ''' </summary>
    Private Sub SetSeasonalSettings(useSecondCoolingPeriod As Boolean)
        Dim ts = _program.Window.ActiveDocument.ActiveSystem
        Dim data = _program.Window.ActiveDocument.SeasonalPowerConsumption.DataSPC
        Dim key = ts.Key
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
        data.CoolingPeriod(key) = New DataSPC.Period With {.StartDate = #6/1/2021#, .EndDate = #7/1/2021#}
        data.SecondCoolingPeriod(key) = New DataSPC.Period With {.StartDate = #8/1/2021#, .EndDate = #9/1/2021#}
        data.HeatingRunTimes(key) = week
        data.CoolingRunTimes(key) = week
        data.UseCoolingSetting(key) = True
        data.UseSecondCoolingPeriod(key) = useSecondCoolingPeriod
    End Sub

    ''' <summary>
    ''' Weekdays from first through last on which an hour of Berlin's weather file meets hit.
    ''' </summary>
    Private Shared Function WeatherDays(first As Date, last As Date, hit As Func(Of Decimal, Boolean)) As Integer
        Dim hours = File.ReadAllLines(Path.Combine(Application.StartupPath, "WeatherData", "WeatherData_EU_Germany_Berlin.csv")).
            Select(Function(l) l.Split(";"c)).
            ToLookup(Function(p) p(0).Substring(0, 5), Function(p) Decimal.Parse(p(1), CultureInfo.InvariantCulture))
        Return Enumerable.Range(0, (last - first).Days + 1).Select(Function(i) first.AddDays(i)).
            Count(Function(d) d.DayOfWeek <> DayOfWeek.Saturday AndAlso d.DayOfWeek <> DayOfWeek.Sunday AndAlso
                              hours(d.ToString("MM/dd", CultureInfo.InvariantCulture)).Any(hit))
    End Function

    ''' <summary>
    ''' Clicks the seasonal power button, enters settings in the dialog if enter is given, and picks
    ''' each chart in turn in the dialog's chart list; returns the tables the chart is bound to.
    ''' </summary>
    Private Function ShownTables(enter As Action(Of MainSPC_2), ParamArray charts As GraphDialog_2.ChartType()) As DataTable()
        Dim tables As New List(Of DataTable)
        Dim shown As Boolean = False
        Dim listEnabled As Boolean = False
        ProgramUnderTest.WhenShown(Of MainSPC_2)(
            Sub(dialog)
                shown = True
                Try
                    If enter IsNot Nothing Then enter(dialog)
                    Dim graph = ProgramUnderTest.Field(Of Panel)(dialog, "_graphPanel").Controls.OfType(Of GraphDialog_2)().Single()
                    Dim list = ProgramUnderTest.Field(Of ComboBox)(graph, "_chartTypeComboBox")
                    listEnabled = list.Enabled
                    For Each chart In charts
                        list.SelectedIndex = chart
                        tables.Add(CType(CallByName(ProgramUnderTest.Field(Of Control)(graph, "_chart"), "DataSource", CallType.Get), DataSet).Tables(0).Copy())
                    Next
                Finally
                    dialog.Close()
                End Try
            End Sub)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_spcRibbonButton").PerformClick()
        Assert.True(shown, "MainSPC_2 did not open")
        Assert.True(listEnabled, "the chart list cannot be used")
        Return tables.ToArray()
    End Function

    ''' <summary>The heating and cooling days the operation days chart shows.</summary>
    Private Function ShownOperationDays(Optional enter As Action(Of MainSPC_2) = Nothing) As Integer()
        Return ShownTables(enter, GraphDialog_2.ChartType.OperationDays)(0).Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("Operation Days"))).ToArray()
    End Function

    Private Shared ReadOnly Heat As Func(Of Decimal, Boolean) = Function(t) t < 2D
    Private Shared ReadOnly Cool As Func(Of Decimal, Boolean) = Function(t) t > 22D

    <Fact>
    Public Sub SeasonalPowerButtonShowsTheOperationDaysCalSPCCounts()
        NewQuotationProject()
        SetSeasonalSettings(False)
        ' A run day counts once one hour is below the heating thermo-off (above the cooling one):
        ' every January weekday, late November and late June only.
        Dim heating = WeatherDays(#1/1/2021#, #2/1/2021#, Heat) + WeatherDays(#11/1/2021#, #12/1/2021#, Heat)
        Dim cooling = WeatherDays(#6/1/2021#, #7/1/2021#, Cool)
        Assert.InRange(heating, 22, 40)
        Assert.InRange(cooling, 1, 20)
        Assert.Equal({heating, cooling}, ShownOperationDays())
    End Sub

    <Fact>
    Public Sub SettingsEnteredInTheDialogForANewSystemAreStoredAndCalculated()
        NewQuotationProject()
        ' In a project in °F the thermo-off values are entered in °F: 35.6 °F is 2 °C, 71.6 °F is 22 °C.
        _program.Window.ActiveDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Temperature) = PhysicalUnit.FahrenHeit
        Dim shown = ShownOperationDays(
            Sub(dialog)
                ProgramUnderTest.Field(Of NumericUpDown)(dialog, "_heatingThermoOffNumericUpDown").Value = 35.6D
                ProgramUnderTest.Field(Of NumericUpDown)(dialog, "_coolingThermoOffNumericUpDown").Value = 71.6D
                For Each period In New Dictionary(Of String, Date) From {{"_firstHeatingStartPicker", #1/1/2021#}, {"_firstHeatingEndPicker", #2/1/2021#},
                    {"_secondHeatingStartPicker", #11/1/2021#}, {"_secondHeatingEndPicker", #12/1/2021#}, {"_coolingStartPicker", #6/1/2021#}, {"_coolingEndPicker", #7/1/2021#}}
                    ProgramUnderTest.Field(Of DateTimePicker)(dialog, period.Key).Value = period.Value
                Next
                ' Every hour of the weekdays, none at the weekend.
                For Each grid In {"_heatingRunTimeDataGridView", "_coolingRunTimeDataGridView"}
                    For Each day In {DataSPC.Weekly.Saturday, DataSPC.Weekly.Sunday}
                        For Each cell As DataGridViewCell In ProgramUnderTest.Field(Of DataGridView)(dialog, grid).Rows(day).Cells
                            cell.Value = False
                        Next
                    Next
                Next
                ProgramUnderTest.Field(Of Button)(dialog, "_calculateButton").PerformClick()
            End Sub)
        Dim heating = WeatherDays(#1/1/2021#, #2/1/2021#, Heat) + WeatherDays(#11/1/2021#, #12/1/2021#, Heat)
        Dim cooling = WeatherDays(#6/1/2021#, #7/1/2021#, Cool)
        Assert.Equal({heating, cooling}, shown)
        Assert.Contains(_program.Window.ActiveDocument.ActiveSystem.Key, _program.Window.ActiveDocument.SeasonalPowerConsumption.DataSPC.SystemKeyList)
    End Sub

    <Fact>
    Public Sub SecondCoolingPeriodTakesThePlaceOfTheSecondHeatingPeriod()
        NewQuotationProject()
        SetSeasonalSettings(True)
        Dim heating = WeatherDays(#1/1/2021#, #2/1/2021#, Heat)
        Dim cooling = WeatherDays(#6/1/2021#, #7/1/2021#, Cool) + WeatherDays(#8/1/2021#, #9/1/2021#, Cool)
        Assert.Equal({heating, cooling}, ShownOperationDays())
    End Sub

    <Fact>
    Public Sub AnnualEnergyCostOfASystemWithoutElectricityRatesIsItsEnergyUseAtNoCost()
        NewQuotationProject()
        SetSeasonalSettings(False)
        Dim tables = ShownTables(Nothing, GraphDialog_2.ChartType.MonthlyPowerConsumptionTrend, GraphDialog_2.ChartType.AnnualEnergyCost)
        Dim yearly = tables(0).Rows.Cast(Of DataRow)().Sum(Function(r) CDec(r("Power")))
        Dim annual = tables(1).Rows.Cast(Of DataRow)().Select(Function(r) CDec(r("Energy Cost"))).ToArray()
        Assert.True(yearly > 0)
        Assert.Equal({Math.Floor(yearly * 100) / 100, 0D}, annual)
    End Sub
End Class
