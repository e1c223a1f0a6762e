' Dialog that charts seasonal power-consumption results for one tubing system: average daily
' outdoor temperature by season, operation days, capacity against building load, monthly and
' weekly power and energy cost, annual energy use and cost, hours per outdoor temperature, and
' active hours per temperature. The constructor copies this system's periods, run times and
' thermo-off values from DataSPC into a CalSPC calculator, then fills the combo box; each
' selection change clears the chart and calls one Set routine. Most Set routines ask CalSPC for a
' result only while the matching ResultSPC collection is still empty, build a DataTable once into
' a per-chart DataSet, then bind it and style the single chart area. The public Get routines store
' a standalone bitmap copy of a chart on the SeasonalPowerConsumption object; all but
' GetAverageChart redraw their chart first. Closing the dialog disposes the cached DataSets.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports System.Data
Imports System.Windows.Forms.DataVisualization.Charting
Imports VALVIRIO.Common.Controls

Public Class GraphDialog_2

    Inherits DialogBaseBase

#Region "Private Consts And Enums"

    ''' <summary>
    ''' Load while the constructor runs and ProcessEnd otherwise; the constructor is the only code
    ''' here that changes it.
    ''' </summary>
    Private Enum ProcessMode
        ProcessEnd
        Load
        ChangeGraphType
    End Enum

    Private Enum AirConditionType
        Heating = 0
        Cooling = 1
    End Enum

    Private Enum ActiveHoursType
        Cooling = 1
        Heating = 2
    End Enum


    ''' <summary>
    ''' Its values are compared with the combo box SelectedIndex, so the member order must match the
    ''' order in which SetComboBox adds the names.
    ''' </summary>
    Public Enum ChartType
        AverageDailyTemperature
        OperationDays
        MonthlyPowerConsumptionTrend
        WeeklyPowerConsumptionTrend
        CapacityTrend
        MonthlyEnergyCostTrend
        WeeklyEnergyCostTrend
        AnnualEnergyCost
        YearlyOutdoorTemperatureCondition
        AnnualOutdoorActiveHours
    End Enum

    Private Enum EnergyCostType
        EnergyUse
        EnergyCost
    End Enum

    ''' <summary>
    ''' Column layout of the average-temperature table. SetAverageDailyTemperature adds the columns
    ''' in this order and later reads Columns(n) by the same position, so member order and column
    ''' order must stay aligned.
    ''' </summary>
    Private Enum AverageDailyTemperatureCols
        DayNumber
        OutsideTempHeating
        OutsideTempCooling
        OutsideTemp
        ThremoOffHeating
        ThremoOffCooling
    End Enum

    ''' <summary>
    ''' Column layout of the capacity table. The two cooling members come last and are dropped when
    ''' cooling is off; SetCapacityTrend depends on that, because skipping trailing members leaves
    ''' the indices of the earlier columns unchanged.
    ''' </summary>
    Private Enum CapacityTrendCols
        TemperatureName
        CapacityHeating
        BuildingLoadHeating
        CapacityCooling
        BuildingLoadCooling
    End Enum

    ''' <summary>
    ''' Name given to the one chart area added on every reset; each Set routine then styles it as
    ''' ChartAreas(0).
    ''' </summary>
    Private Const _areaName As String = "Area"

#End Region

#Region "Private Member Variables"

    Private _processMode As ProcessMode = ProcessMode.ProcessEnd
    Private _dataSPC As DataSPC = Nothing
    Private _seasonalPowerConsumption As SeasonalPowerConsumption = Nothing
    Private _calSPC As CalSPC = Nothing
    ''' <summary>
    ''' Outdoor temperatures keyed by month, then day, then reading within the day; the
    ''' daily-average and temperature-hours charts walk it in dictionary order.
    ''' </summary>
    Private _weatherData As Dictionary(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal))) = Nothing
    Private _outdoorUnit As FixedOutdoorUnit = Nothing
    Private _firstHeatingPeriod As DataSPC.Period = Nothing
    Private _secondHeatingPeriod As DataSPC.Period = Nothing
    Private _coolingPeriod As DataSPC.Period = Nothing
    Private _secondCoolingPeriod As DataSPC.Period = Nothing
    ''' <summary>
    ''' With _isUseCooling, decides which periods the average temperature chart tests and whether
    ''' its cooling columns get values.
    ''' </summary>
    Private _isUseSecondCoolingPeriod As Boolean = False
    Private _heatingRunTimes As Dictionary(Of DataSPC.Weekly, DataSPC.SetTime) = Nothing
    Private _coolingRunTimes As Dictionary(Of DataSPC.Weekly, DataSPC.SetTime) = Nothing
    ''' <summary>
    ''' Drives the cooling columns and series of the capacity chart, the cooling bar of the
    ''' operation days chart and the cooling thermo-off line.
    ''' </summary>
    Private _isUseCooling As Boolean = False
    Private _tubingSystem As TubingSystem = Nothing
    ''' <summary>
    ''' One DataSet per chart, created empty in InitializeData. A Set routine adds its single table
    ''' on first draw and reuses it on later selections, with Tables.Count = 0 as the not-built-yet
    ''' test; GraphDialog_Closed clears and disposes each.
    ''' </summary>
    Private _averageDailyTemperatureDataSet As DataSet = Nothing
    Private _operationDaysDataSet As DataSet = Nothing
    Private _capacityTrendDataSet As DataSet = Nothing
    Private _monthlyPowerConsumptionTrendDataSet As DataSet = Nothing
    Private _weeklyPowerConsumptionTrendDataSet As DataSet = Nothing
    Private _monthlyEnergyCostTrendDataSet As DataSet = Nothing
    Private _weeklyEnergyCostTrendDataSet As DataSet = Nothing
    Private _annualEnergyCostDataSet As DataSet = Nothing
    Private _annualOutdoorActiveHoursDataSet As DataSet = Nothing

    Private _heatingName As String = ""
    Private _coolingName As String = ""
    Private _energyUseName As String = ""
    Private _energyCostName As String = ""
    Private _heatingHours As String = ""
    Private _coolingHours As String = ""
    ''' <summary>
    ''' Whole-number temperature bounds converted from the constructor's texts; they set the
    ''' temperature axes, the X step and the range of rows in the capacity table.
    ''' </summary>
    Private _minTemperature As Decimal = Decimal.Zero
    Private _maxTemperature As Decimal = Decimal.Zero

    ''' <summary>
    ''' When True, axis titles, chart titles and legends get larger Arial fonts, for images meant
    ''' for output.
    ''' </summary>
    Private _isOutput As Boolean = False

    'グラフ種類名称
    Private _averageDailyTemperature As String = ""
    Private _operationDays As String = ""
    Private _capacityTrend As String = ""
    Private _monthlyPowerConsumptionTrend As String = ""
    Private _weeklyPowerConsumptionTrend As String = ""
    Private _monthlyEnergyCostTrend As String = ""
    Private _weeklyEnergyCostTrend As String = ""
    Private _annualEnergyCost As String = ""
    Private _yearlyOutdoorTemperatureCondition As String = ""
    Private _annualOutdoorActiveHours As String = ""

    ''' <summary>
    ''' Set True after the block-rate warning; while True, both energy-cost routines skip their
    ''' drawing block, and nothing in these routines sets it back to False.
    ''' </summary>
    Private _blockChargeInsuffecient As Boolean = False
    ''' <summary>
    ''' Marks that the debug grid has been filled, so it is filled at most once.
    ''' </summary>
    Private _setSpcDebugDataFlg As Boolean = False

#End Region

    ''' <summary>
    ''' Runs its steps in a fixed order: SetGraphPartName first, since SetComboBox adds those names
    ''' as items; InitializeData second, since selecting the first combo item raises
    ''' SelectedIndexChanged, which draws the average temperature chart and needs the DataSets and
    ''' the calculator ready; SetComboBox last.
    ''' </summary>
    Public Sub New(ByVal dataSPC As DataSPC, ByVal seasonalPowerConsumption As SeasonalPowerConsumption, ByVal weatherData As Dictionary(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal))), ByVal ts As TubingSystem, ByVal minTemperatureText As String, ByVal maxTemperatureText As String, Optional ByVal isOutput As Boolean = False)
        InitializeComponent()
        MyBase.initializeWindow(Me)
        ' A form with TopLevel False can be placed inside another container control instead of
        ' appearing as a separate window.
        Me.TopLevel = False
        ' The debug grid starts hidden; ShowSpcDebugScreen toggles it.
        _debugSpcGrid.Visible = False

        _processMode = ProcessMode.Load

        _dataSPC = dataSPC
        _seasonalPowerConsumption = seasonalPowerConsumption
        _weatherData = weatherData
        ' The typical fixed outdoor unit supplies the nominal data and the division type set in
        ' InitializeData.
        _outdoorUnit = ts.GetTypicalFixedOutdoorUnit
        _tubingSystem = ts
        ' CInt turns the text into a whole number, rounding a fraction to the nearest integer with
        ' halves going to even (2.5 becomes 2), and throws InvalidCastException for text that is
        ' not numeric.
        _minTemperature = CInt(minTemperatureText)
        _maxTemperature = CInt(maxTemperatureText)
        ' CalSPC writes its results into the ResultSPC of this SeasonalPowerConsumption object,
        ' which is where every chart routine reads them.
        _calSPC = New CalSPC(_seasonalPowerConsumption, False, ts)
        _isOutput = isOutput
        ' Every per-system setting in DataSPC is looked up with this key.
        Dim key As Integer = ts.Key
        _firstHeatingPeriod = _dataSPC.FirstHeatingPeriod(key)
        _secondHeatingPeriod = _dataSPC.SecondHeatingPeriod(key)
        _coolingPeriod = _dataSPC.CoolingPeriod(key)
        _secondCoolingPeriod = _dataSPC.SecondCoolingPeriod(key)
        _heatingRunTimes = _dataSPC.HeatingRunTimes(key)
        _coolingRunTimes = _dataSPC.CoolingRunTimes(key)
        _isUseCooling = _dataSPC.UseCoolingSetting(key)
        _isUseSecondCoolingPeriod = _dataSPC.UseSecondCoolingPeriod(key)
        Call SetGraphPartName()
        Call InitializeData(key)
        Call SetComboBox()
        _processMode = ProcessMode.ProcessEnd

    End Sub
    ''' <summary>
    ''' Casts the selected index to ChartType and draws from scratch: series, titles and areas are
    ''' removed and one area named _areaName is added, because each Set routine adds its own series
    ''' and a title and styles ChartAreas(0), and would otherwise stack onto the previous chart. The
    ''' Try filter catches NotImplementedException only when ChartCannotDraw; any other exception,
    ''' or this one while drawing is possible, still propagates.
    ''' </summary>
    Private Sub ChartTypeComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _chartTypeComboBox.SelectedIndexChanged
        ' Mono difference (GlobalModule.ChartCannotDraw): Mono's Chart has no titles and takes no
        ' area or series. Each chart routine below builds its table and binds it (DataSource)
        ' before its first series, where Mono's Chart throws; the drawing stops there. Titles are
        ' added as New Title(text), as Titles.Add(text) does: Mono's TitleCollection lacks
        ' Add(String), and a call to it would keep the whole routine from running.
        If Not ChartCannotDraw Then
            _chart.Series.Clear()
            _chart.Titles.Clear()
            _chart.ChartAreas.Clear()
            _chart.ChartAreas.Add(_areaName)
        End If
        Try
        Select Case _chartTypeComboBox.SelectedIndex
            Case CInt(ChartType.AverageDailyTemperature)
                Call SetAverageDailyTemperature()

            Case CInt(ChartType.OperationDays)
                Call SetOperationDays()

            Case CInt(ChartType.CapacityTrend)
                Call SetCapacityTrend()

            Case CInt(ChartType.MonthlyPowerConsumptionTrend)
                Call SetMonthlyPowerConsumptionTrend()

            Case CInt(ChartType.WeeklyPowerConsumptionTrend)
                Call SetWeeklyPowerConsumptionTrend()

            Case CInt(ChartType.MonthlyEnergyCostTrend)
                ' Cost charts are drawn here with False, so a block-rate error shows the warning
                ' box.
                Call SetMonthlyEnergyCostTrend(False)

            Case CInt(ChartType.WeeklyEnergyCostTrend)
                Call SetWeeklyEnergyCostTrend(False)

            Case CInt(ChartType.AnnualEnergyCost)
                Call SetAnnualEnergyCost()

            Case CInt(ChartType.YearlyOutdoorTemperatureCondition)
                ' The temperature-hours routine takes its bounds as arguments; the dialog passes
                ' its own fields.
                Call SetTotalTemperatureChart(_minTemperature, _maxTemperature)

            Case CInt(ChartType.AnnualOutdoorActiveHours)
                Call SetAnnualOutdoorActiveHours()

        End Select
        Catch ex As NotImplementedException When ChartCannotDraw
        End Try

    End Sub

    ''' <summary>
    '''     LegendボタンClickイベントハンドラ
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub LegendButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _legendButton.Click

        ' legendType is always True, so the loop flips each legend: shown ones are hidden and
        ' hidden ones shown. When the collection is empty, as after the yearly temperature chart
        ' cleared it, a click changes nothing.
        Dim legendType As Boolean = True
        ' Mono difference: Mono's Chart has no legends (GlobalModule.ChartCannotDraw).
        If ChartCannotDraw Then Return

        For Each legend As Legend In _chart.Legends
            If legend.Enabled = legendType Then
                legend.Enabled = False
            ElseIf legend.Enabled <> legendType Then
                legend.Enabled = True
            End If
        Next

    End Sub

    ''' <summary>
    ''' Releases the nine cached DataSets. The temperature-hours chart builds a local DataSet on
    ''' each draw, which is not among them.
    ''' </summary>
    Private Sub GraphDialog_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed

        If _averageDailyTemperatureDataSet IsNot Nothing Then
            _averageDailyTemperatureDataSet.Clear()
            _averageDailyTemperatureDataSet.Dispose()
        End If
        If _operationDaysDataSet IsNot Nothing Then
            _operationDaysDataSet.Clear()
            _operationDaysDataSet.Dispose()
        End If
        If _capacityTrendDataSet IsNot Nothing Then
            _capacityTrendDataSet.Clear()
            _capacityTrendDataSet.Dispose()
        End If
        If _monthlyPowerConsumptionTrendDataSet IsNot Nothing Then
            _monthlyPowerConsumptionTrendDataSet.Clear()
            _monthlyPowerConsumptionTrendDataSet.Dispose()
        End If
        If _weeklyPowerConsumptionTrendDataSet IsNot Nothing Then
            _weeklyPowerConsumptionTrendDataSet.Clear()
            _weeklyPowerConsumptionTrendDataSet.Dispose()
        End If
        If _monthlyEnergyCostTrendDataSet IsNot Nothing Then
            _monthlyEnergyCostTrendDataSet.Clear()
            _monthlyEnergyCostTrendDataSet.Dispose()
        End If
        If _weeklyEnergyCostTrendDataSet IsNot Nothing Then
            _weeklyEnergyCostTrendDataSet.Clear()
            _weeklyEnergyCostTrendDataSet.Dispose()
        End If
        If _annualEnergyCostDataSet IsNot Nothing Then
            _annualEnergyCostDataSet.Clear()
            _annualEnergyCostDataSet.Dispose()
        End If
        If _annualOutdoorActiveHoursDataSet IsNot Nothing Then
            _annualOutdoorActiveHoursDataSet.Clear()
            _annualOutdoorActiveHoursDataSet.Dispose()
        End If
    End Sub
    '#Initialize
    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    ''' <param name="key"></param>
    ''' <remarks></remarks>
    Private Sub InitializeData(ByVal key As Integer)
        ' The thread culture is switched to ja-JP for the whole setup, so culture-dependent
        ' conversions done here or inside the calculator calls run under one fixed culture; the
        ' Finally restores the caller's culture even when a call throws.
        Dim currentCulture As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
        System.Globalization.CultureInfo.CurrentCulture = New Globalization.CultureInfo("ja-JP")
        Try
            '計算結果クリア
            _seasonalPowerConsumption.ResultSPC.ClearResult()
            ' Fresh empty DataSets make each chart build its table on first view. With the result
            ' clear above, the Set routines, which call CalSPC only while the matching result is
            ' empty, recompute for this system.
            _averageDailyTemperatureDataSet = New DataSet
            _operationDaysDataSet = New DataSet
            _capacityTrendDataSet = New DataSet
            _monthlyPowerConsumptionTrendDataSet = New DataSet
            _weeklyPowerConsumptionTrendDataSet = New DataSet
            _monthlyEnergyCostTrendDataSet = New DataSet
            _weeklyEnergyCostTrendDataSet = New DataSet
            _annualEnergyCostDataSet = New DataSet
            _annualOutdoorActiveHoursDataSet = New DataSet
            ' Every calculator input is assigned before the two calculator calls below and before
            ' any chart routine asks CalSPC for a result.
            _calSPC.weatherData = _weatherData
            _calSPC.heatingThermoOff = _dataSPC.HeatingThermoOffValues(key)
            _calSPC.coolingThermoOff = _dataSPC.CoolingThermoOffValues(key)
            _calSPC.heatingFirstPeriod = _dataSPC.FirstHeatingPeriod(key)
            _calSPC.heatingSecondPeriod = _dataSPC.SecondHeatingPeriod(key)
            _calSPC.coolingPeriod = _dataSPC.CoolingPeriod(key)
            _calSPC.coolingSecondPeriod = _dataSPC.SecondCoolingPeriod(key)
            _calSPC.heatingRunTime = _heatingRunTimes
            _calSPC.coolingRunTime = _coolingRunTimes
            ' Indoor conditions use the cooling wet-bulb and heating dry-bulb; the outdoor design
            ' temperatures use the heating wet-bulb and cooling dry-bulb.
            _calSPC.indoorWBCooling = _tubingSystem.InnerDesignCondition.WB.Cooling
            _calSPC.indoorDBHeating = _tubingSystem.InnerDesignCondition.DB.Heating
            _calSPC.designTemperatureHeating = _tubingSystem.OuterDesignCondition.WB.Heating
            _calSPC.designTemperatureCooling = _tubingSystem.OuterDesignCondition.DB.Cooling
            _calSPC.isUseCooling = _isUseCooling
            _calSPC.isUseCoolingSecondPeriod = _isUseSecondCoolingPeriod
            _calSPC.correctedCapacityHeating = _tubingSystem.CorrectedOUCapacityHeat
            _calSPC.correctedCapacityCooling = _tubingSystem.CorrectedOUCapacityCool
            ' Runs after the corrected capacities above are assigned.
            _calSPC.CalCorrectedMaximumCapacity(_tubingSystem)
            _calSPC.SetNominalData(_outdoorUnit)

            ' The division type is set only when the unit's division is registered and its system
            ' category is one of the listed keys; for any other unit the calculator keeps whatever
            ' division type it already holds.
            If FixedDatas.SystemDivisions.Contains(_outdoorUnit.DivisionKey) Then


                Select Case FixedDatas.SystemDivisions(_outdoorUnit.DivisionKey).SystemCategoryKey
                    Case SystemTypeKeys.SMMS_e
                        _calSPC.outdoorUnitDivisionType = CalSPC.OutdoorDivisionType.SMMSe
                    Case SystemTypeKeys.MiNi_SMMS_e, SystemTypeKeys.XCT_Mini2FAN
                        _calSPC.outdoorUnitDivisionType = CalSPC.OutdoorDivisionType.MiNiSMMSe
                    Case SystemTypeKeys.SHRM_e, SystemTypeKeys.CITY_MULTI_SHRMe
                        _calSPC.outdoorUnitDivisionType = CalSPC.OutdoorDivisionType.SHRMe
                    Case SystemTypeKeys.AIR_NET_S_1_e, SystemTypeKeys.AIR_NET_S_FAN_e
                        _calSPC.outdoorUnitDivisionType = CalSPC.OutdoorDivisionType.Sideblow
                End Select
            End If
        Finally
            System.Globalization.CultureInfo.CurrentCulture = currentCulture
        End Try

    End Sub

    ''' <summary>
    ''' Loads the localized strings used as combo items, chart titles, point labels and column
    ''' captions; it must run before SetComboBox and before any chart draws.
    ''' </summary>
    Private Sub SetGraphPartName()
        _heatingName = getString("D0005F0077")
        _coolingName = getString("D0005F0075")
        _averageDailyTemperature = getString("D0066F0020")
        _operationDays = getString("D0066F0021")
        _capacityTrend = getString("D0066F0022")
        _monthlyPowerConsumptionTrend = getString("D0066F0023")
        _weeklyPowerConsumptionTrend = getString("D0066F0024")
        _monthlyEnergyCostTrend = getString("D0066F0025")
        _weeklyEnergyCostTrend = getString("D0066F0026")
        _annualOutdoorActiveHours = getString("D0066F0062")
        _yearlyOutdoorTemperatureCondition = getString("D0066F0027")
        _annualEnergyCost = getString("D0066F0063")
        _energyUseName = getString("D0066F0064")
        _energyCostName = getString("D0066F0065")
        _coolingHours = getString("D0066F0066")
        _heatingHours = getString("D0066F0067")
    End Sub

    '#ComboBox
    ''' <summary>
    ''' ComboBox用の表組を作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetComboBox()
        ' Items go in ChartType order because the change handler compares SelectedIndex with
        ' ChartType values; the fifth item is the capacity trend since CapacityTrend is the fifth
        ' enum member.
        _chartTypeComboBox.Items.Add(_averageDailyTemperature)
        _chartTypeComboBox.Items.Add(_operationDays)
        _chartTypeComboBox.Items.Add(_monthlyPowerConsumptionTrend)
        _chartTypeComboBox.Items.Add(_weeklyPowerConsumptionTrend)
        _chartTypeComboBox.Items.Add(_capacityTrend)
        _chartTypeComboBox.Items.Add(_monthlyEnergyCostTrend)
        _chartTypeComboBox.Items.Add(_weeklyEnergyCostTrend)
        _chartTypeComboBox.Items.Add(_annualEnergyCost)
        _chartTypeComboBox.Items.Add(_yearlyOutdoorTemperatureCondition)
        _chartTypeComboBox.Items.Add(_annualOutdoorActiveHours)
        ' Selecting the first item raises SelectedIndexChanged, which draws the average daily
        ' temperature chart while the constructor is still running.
        _chartTypeComboBox.SelectedItem = _averageDailyTemperature

    End Sub

    ''' <summary>
    ''' Returns the larger of the highest heating value and the highest cooling value over all keys,
    ''' each found by sorting its list and taking the last entry. Example: heating 120 and 80,
    ''' cooling 40 and 150 give maxima 120 and 150, so 150. An empty dictionary leaves both lists
    ''' empty, and indexing Count - 1 throws ArgumentOutOfRangeException.
    ''' </summary>
    Private Function CheckMaxValue(ByVal calResult As Dictionary(Of Integer, ResultSPC.AnnualData)) As Decimal
        Dim maxValue As Decimal
        Dim heatingList As New List(Of Decimal)
        Dim coolingList As New List(Of Decimal)

        For Each month As Integer In calResult.Keys.ToList()
            heatingList.Add(calResult.Item(month).Heating)
            coolingList.Add(calResult.Item(month).Cooling)
        Next
        heatingList.Sort()
        Dim maxHeatingValue As Decimal = heatingList(heatingList.Count - 1)
        coolingList.Sort()
        Dim maxCoolingValue As Decimal = coolingList(coolingList.Count - 1)
        If maxHeatingValue >= maxCoolingValue Then
            maxValue = maxHeatingValue
        ElseIf maxHeatingValue < maxCoolingValue Then
            maxValue = maxCoolingValue
        End If
        Return maxValue

    End Function

    ''' <summary>
    ''' Picks the Y gridline step from how many digits the integer part of maxValue has, with larger
    ''' steps for larger values; callers then set the axis top to maxValue plus this step, leaving
    ''' one free step above the highest bar. Example: 3500 has four digits and lies between 2000 and
    ''' 4000, so the step is 200 and the axis ends at 3700. A zero maximum gives 10.
    ''' </summary>
    Private Function SetAxisYInterval(ByVal maxValue As Decimal) As Double
        Dim returnValue As Double
        Dim specialValueFlg As Boolean = False
        Dim maxValueLength As Integer = 0
        If maxValue = 0 Then
            returnValue = 10
            specialValueFlg = True
        Else
            ' Math.Floor drops the fraction before the characters are counted, so 987.6 counts as
            ' three digits.
            maxValueLength = Math.Floor(maxValue).ToString.Length
        End If

        If specialValueFlg = False Then
            Select Case maxValueLength
                Case 1
                    returnValue = 1
                Case 2
                    returnValue = 10
                Case 3
                    If maxValue <= 500 Then
                        returnValue = 50
                    Else
                        returnValue = 100
                    End If

                Case 4
                    If maxValue < 2000 Then
                        returnValue = 150
                    ElseIf 2000 < maxValue AndAlso maxValue <= 4000 Then
                        returnValue = 200
                    ElseIf 4000 < maxValue AndAlso maxValue <= 6000 Then
                        returnValue = 300
                    ElseIf 6000 < maxValue AndAlso maxValue <= 8000 Then
                        returnValue = 500
                    Else
                        returnValue = 1000
                    End If
                Case 5
                    If maxValue < 30000 Then
                        returnValue = 1500
                    Else
                        returnValue = 2000
                    End If
                ' Six or more digits, that is 100000 and above, all use 5000.
                Case Else
                    returnValue = 5000
            End Select

        End If

        Return returnValue
    End Function

    ''' <summary>
    ''' Chooses the X step from the span between the dialog's temperature bounds: up to 20 degrees
    ''' gives 2, up to 30 gives 4, up to 150 gives 10. Example: bounds -10 and 35 span 45, so 10. A
    ''' span above 150 matches no case and returns 0.
    ''' </summary>
    Private Function SetAxisXInterval() As Integer
        Dim returnValue As Integer = 0
        Dim temperatureRange As Decimal = _maxTemperature - _minTemperature
        Select Case temperatureRange
            Case Is <= 20
                returnValue = 2
            Case Is <= 30
                returnValue = 4
            Case Is <= 150
                returnValue = 10
        End Select
        Return returnValue

    End Function

    ''' <summary>
    ''' Fills the debug grid from the calculator's cooling entries, then its heating entries. The
    ''' power trend calculation runs only when WeeklyPowerConsumption is still empty, and the rows
    ''' are written only once, guarded by _setSpcDebugDataFlg.
    ''' </summary>
    Private Sub GetDebugData()
        Dim calResult As CalSPC.ErrorType
        If _seasonalPowerConsumption.ResultSPC.WeeklyPowerConsumption.Count = 0 Then
            calResult = _calSPC.CalPowerConsumptionTrend()
        End If
        If calResult <> CalSPC.ErrorType.CalculationError AndAlso Not _setSpcDebugDataFlg Then
            Dim rowCounter As Integer = 0
            ' rowCounter is passed ByRef, so the heating rows continue below the cooling rows
            ' instead of overwriting them.
            For Each currentData As CalSPC.spcDebugData In _calSPC.coolDebug.Values
                Call AddRowAndSetDbugSpcGrid(rowCounter, currentData)
            Next
            For Each currentData As CalSPC.spcDebugData In _calSPC.HeatDebug.Values
                Call AddRowAndSetDbugSpcGrid(rowCounter, currentData)
            Next
            _debugSpcGrid.AutoSizeCols()
            _debugSpcGrid.AutoSizeRows()
            _setSpcDebugDataFlg = True
        End If
    End Sub
    ''' <summary>
    ''' Appends one row titled with the entry's title and writes thirteen values into columns 1 to
    ''' 13. rowCounter is raised before writing, so the first entry lands in row 1; this lines up
    ''' with the appended row only while the grid starts with a single row above the data.
    ''' Fractional values are cut toward zero at nine decimals through ToRoundDown and stored as
    ''' Decimal; t_o, NC and n are written as they are.
    ''' </summary>
    Private Sub AddRowAndSetDbugSpcGrid(ByRef rowCounter As Integer, ByVal curentData As CalSPC.spcDebugData)
        _debugSpcGrid.AddItem(curentData.title)
        rowCounter += 1
        _debugSpcGrid.SetData(rowCounter, 1, New Decimal(ToRoundDown(Convert.ToDouble(curentData.alpha), 9)))
        _debugSpcGrid.SetData(rowCounter, 2, New Decimal(ToRoundDown(Convert.ToDouble(curentData.beta), 9)))
        _debugSpcGrid.SetData(rowCounter, 3, curentData.t_o)
        _debugSpcGrid.SetData(rowCounter, 4, New Decimal(ToRoundDown(Convert.ToDouble(curentData.BL), 9)))
        _debugSpcGrid.SetData(rowCounter, 5, New Decimal(ToRoundDown(Convert.ToDouble(curentData.CC), 9)))
        _debugSpcGrid.SetData(rowCounter, 6, New Decimal(ToRoundDown(Convert.ToDouble(curentData.PI), 9)))
        _debugSpcGrid.SetData(rowCounter, 7, New Decimal(ToRoundDown(Convert.ToDouble(curentData.PR), 9)))
        _debugSpcGrid.SetData(rowCounter, 8, New Decimal(ToRoundDown(Convert.ToDouble(curentData.LR), 9)))
        _debugSpcGrid.SetData(rowCounter, 9, New Decimal(ToRoundDown(Convert.ToDouble(curentData.CCd), 9)))
        _debugSpcGrid.SetData(rowCounter, 10, curentData.NC)
        _debugSpcGrid.SetData(rowCounter, 11, New Decimal(ToRoundDown(Convert.ToDouble(curentData.TWB), 9)))
        _debugSpcGrid.SetData(rowCounter, 12, New Decimal(ToRoundDown(Convert.ToDouble(curentData.AP), 9)))
        _debugSpcGrid.SetData(rowCounter, 13, curentData.n)
    End Sub

    ''' <summary>
    ''' Toggles the debug grid; the first time it is shown the grid is filled, later showings reuse
    ''' the rows already there.
    ''' </summary>
    Public Sub ShowSpcDebugScreen()
        If _debugSpcGrid.Visible = True Then
            _debugSpcGrid.Visible = False
        Else
            If Not _setSpcDebugDataFlg Then
                Call GetDebugData()
            End If
            _debugSpcGrid.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' 平均日別温度のグラフを作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetAverageDailyTemperature()


        ' The table is built once per dialog; later selections rebind the cached DataSet.
        If _averageDailyTemperatureDataSet.Tables.Count = 0 Then
            Dim averageDailyTemperatureTable As DataTable = New DataTable
            Dim dayNumber As String = getString("D0066F0033")
            Dim outsideTempHeatingCol As String = getString("D0066F0039")
            Dim outsideTempCoolingCol As String = getString("D0066F0040")
            Dim outsideTempCol As String = getString("D0066F0041")
            ' Commas are stripped from these captions because YValueMembers reads a comma as a
            ' separator between member names, so a caption containing one could not be bound as a
            ' single column.
            Dim thremoOHeatingfOfflCol As String = getString("D0066F0042").Replace(",", "")
            Dim coolingThermoOffCol As String = getString("D0066F0043").Replace(",", "")
            ' Columns are added in AverageDailyTemperatureCols order, so each column's index
            ' equals its enum value.
            For Each temp As AverageDailyTemperatureCols In [Enum].GetValues(GetType(AverageDailyTemperatureCols))
                Select Case temp
                    Case AverageDailyTemperatureCols.DayNumber
                        averageDailyTemperatureTable.Columns.Add(dayNumber, System.Type.GetType("System.Int32"))
                    Case AverageDailyTemperatureCols.OutsideTempHeating
                        averageDailyTemperatureTable.Columns.Add(outsideTempHeatingCol, System.Type.GetType("System.Decimal"))
                    Case AverageDailyTemperatureCols.OutsideTempCooling
                        averageDailyTemperatureTable.Columns.Add(outsideTempCoolingCol, System.Type.GetType("System.Decimal"))
                    Case AverageDailyTemperatureCols.OutsideTemp
                        averageDailyTemperatureTable.Columns.Add(outsideTempCol, System.Type.GetType("System.Decimal"))
                    Case AverageDailyTemperatureCols.ThremoOffHeating
                        averageDailyTemperatureTable.Columns.Add(thremoOHeatingfOfflCol, System.Type.GetType("System.Decimal"))
                    Case AverageDailyTemperatureCols.ThremoOffCooling
                        averageDailyTemperatureTable.Columns.Add(coolingThermoOffCol, System.Type.GetType("System.Decimal"))

                End Select
            Next
            Dim systemKey As Integer = _tubingSystem.Key
            Dim firstHeatingPeriod As DataSPC.Period = _dataSPC.FirstHeatingPeriod(systemKey)
            Dim secondHeatingPeriod As DataSPC.Period = _dataSPC.SecondHeatingPeriod(systemKey)
            Dim coolingPeriod As DataSPC.Period = _dataSPC.CoolingPeriod(systemKey)
            Dim secondCoolingPeriod As DataSPC.Period = _dataSPC.SecondCoolingPeriod(systemKey)
            Dim isUseSecondCoolingPeriod As Boolean = _dataSPC.UseSecondCoolingPeriod(systemKey)
            Dim heatingThermoOffSettings As Decimal = _dataSPC.HeatingThermoOffValues(systemKey)
            Dim coolingThermoOffSettings As Decimal = _dataSPC.CoolingThermoOffValues(systemKey)

            Dim row As DataRow
            Dim month As Integer = 0
            Dim day As Integer = 0
            ' count numbers the days 1, 2, 3 across the whole year in the order _weatherData
            ' yields months and days; it becomes the X value.
            Dim count As Integer = 1

            Dim checkPeriodResult As Boolean = False
            ' Each day's average goes into exactly one of three columns: heating when the day
            ' falls in a heating period, cooling when in a cooling period, otherwise the plain
            ' outside column. The checks run in order and stop at the first match, so a day inside
            ' both a heating and a cooling period counts as heating.
            For Each outsideTemp As KeyValuePair(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal))) In _weatherData
                month = outsideTemp.Key
                For Each dayData As KeyValuePair(Of Integer, Dictionary(Of Integer, Decimal)) In outsideTemp.Value
                    day = dayData.Key
                    row = averageDailyTemperatureTable.NewRow()
                    row(dayNumber) = count
                    checkPeriodResult = CheckPeriod(firstHeatingPeriod, month, day)
                    If checkPeriodResult Then
                        row(outsideTempHeatingCol) = AverageDayTemperature(dayData.Value)
                    End If
                    ' The second heating period is tested only when the second cooling period is
                    ' off.
                    If Not checkPeriodResult AndAlso Not _isUseSecondCoolingPeriod Then
                        checkPeriodResult = CheckPeriod(secondHeatingPeriod, month, day)
                        If checkPeriodResult Then
                            row(outsideTempHeatingCol) = AverageDayTemperature(dayData.Value)
                        End If
                    End If
                    ' Cooling periods are tested only when cooling is on; otherwise a day outside
                    ' the heating periods goes to the plain column.
                    If _isUseCooling AndAlso Not checkPeriodResult Then
                        checkPeriodResult = CheckPeriod(coolingPeriod, month, day)
                        If checkPeriodResult Then
                            row(outsideTempCoolingCol) = AverageDayTemperature(dayData.Value)
                        End If
                    End If
                    If _isUseSecondCoolingPeriod AndAlso Not checkPeriodResult Then
                        checkPeriodResult = CheckPeriod(secondCoolingPeriod, month, day)
                        If checkPeriodResult Then
                            row(outsideTempCoolingCol) = AverageDayTemperature(dayData.Value)
                        End If
                    End If
                    If Not checkPeriodResult Then
                        row(outsideTempCol) = AverageDayTemperature(dayData.Value)
                    End If
                    ' The thermo-off values are written on every row, giving flat reference lines;
                    ' the cooling one only when cooling is on, leaving that column empty
                    ' otherwise.
                    row(thremoOHeatingfOfflCol) = heatingThermoOffSettings
                    If _isUseCooling Then
                        row(coolingThermoOffCol) = coolingThermoOffSettings
                    End If
                    averageDailyTemperatureTable.Rows.Add(row)
                    count += 1
                Next
            Next
            _averageDailyTemperatureDataSet.Tables.Add(averageDailyTemperatureTable)
        End If
        ' The DataSet is bound before the series are added; XValueMember and YValueMembers name
        ' table columns, and DataBind below reads the rows into points.
        _chart.DataSource = _averageDailyTemperatureDataSet

        Dim cnt As Integer = 0
        ' Walks the enum from its first member and skips DayNumber (cnt 0), the X column; cnt then
        ' indexes the table column at the same position, so each series takes its column's caption
        ' as its name.
        For Each setData As AverageDailyTemperatureCols In [Enum].GetValues(GetType(AverageDailyTemperatureCols))
            If cnt = 0 Then
                cnt += 1
                Continue For
            End If
            Dim temp1 As String = _averageDailyTemperatureDataSet.Tables(0).Columns(cnt).ColumnName
            _chart.Series.Add(temp1)
            _chart.Series(temp1).ChartType = SeriesChartType.Line
            _chart.Series(temp1).XValueMember = _averageDailyTemperatureDataSet.Tables(0).Columns(0).ColumnName    '軸
            _chart.Series(temp1).YValueMembers = temp1
            ' Thermo-off reference lines are drawn thinner than the temperature lines.
            If setData = AverageDailyTemperatureCols.ThremoOffCooling OrElse setData = AverageDailyTemperatureCols.ThremoOffHeating Then
                _chart.Series(temp1).BorderWidth = 1
            Else
                _chart.Series(temp1).BorderWidth = 2
            End If

            If setData = AverageDailyTemperatureCols.OutsideTempHeating Then
                _chart.Series(temp1).Color = Color.Red
            ElseIf setData = AverageDailyTemperatureCols.OutsideTempCooling Then
                _chart.Series(temp1).Color = Color.Blue
            ElseIf setData = AverageDailyTemperatureCols.ThremoOffHeating Then
                _chart.Series(temp1).Color = Color.Orange
            ElseIf setData = AverageDailyTemperatureCols.ThremoOffCooling Then
                _chart.Series(temp1).Color = Color.MediumSeaGreen
            Else
                _chart.Series(temp1).Color = Color.Gray
            End If
            cnt += 1
        Next
        ' The area is renamed to a localized string; later code reaches it only as ChartAreas(0),
        ' and the next reset clears it.
        _chart.ChartAreas(0).Name = getString("D0005F0153")

        _chart.ChartAreas(0).AxisX.Title = getString("D0066F0033")
        _chart.ChartAreas(0).AxisY.Title = getString("D0066F0030")

        If _isOutput Then
            _chart.ChartAreas(0).AxisX.TitleFont = New Font("Arial", 15, FontStyle.Regular)
            _chart.ChartAreas(0).AxisY.TitleFont = New Font("Arial", 15, FontStyle.Regular)
        End If

        _chart.ChartAreas(0).AxisX.Minimum = 0
        ' Y runs one degree past each bound; bounds -5 and 35 give -6 to 36 in steps of 5. X
        ' covers days 0 to 365 in steps of 30.
        _chart.ChartAreas(0).AxisY.Minimum = Convert.ToDouble(_minTemperature - 1)

        _chart.ChartAreas(0).AxisX.Maximum = 365
        _chart.ChartAreas(0).AxisY.Maximum = Convert.ToDouble(_maxTemperature + 1)

        _chart.ChartAreas(0).AxisX.Interval = 30
        _chart.ChartAreas(0).AxisY.Interval = 5

        _chart.ChartAreas(0).AxisX.LineWidth = 2
        _chart.ChartAreas(0).AxisY.LineWidth = 2

        _chart.ChartAreas(0).AxisX.MinorGrid.Enabled = False        '補助線非表示
        _chart.ChartAreas(0).AxisY.MinorGrid.Enabled = False        '補助線非表示
        _chart.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash     '補助線色
        _chart.ChartAreas(0).AxisX.MajorGrid.LineColor = Color.Gray
        _chart.ChartAreas(0).AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash     '補助線色
        _chart.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.Gray
        For seriesCnt As Integer = 0 To _chart.Series.Count - 1
            ' EmptyPointValue Zero plots the cells left empty, such as the heating column on a
            ' cooling day, at zero.
            _chart.Series(seriesCnt).Item("EmptyPointValue") = "Zero"
        Next
        _chart.DataBind()
        _chart.Titles.Add(New Title(_averageDailyTemperature))
        If _isOutput Then
            _chart.Titles(0).Font = New Font("Arial", 15, FontStyle.Regular)
        End If

        ' Only legends that already exist are changed; after the yearly temperature chart cleared
        ' the collection there are none to enable.
        For Each legend As Legend In _chart.Legends
            legend.Enabled = True
            legend.Docking = Docking.Bottom
            If _isOutput Then
                legend.Font = New Font("Arial", 10, FontStyle.Regular)
            End If
        Next
        _legendButton.Visible = True
    End Sub

    ''' <summary>
    ''' 平均外気日温度の計算
    ''' </summary>
    ''' <param name="dayTemperatures"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AverageDayTemperature(ByVal dayTemperatures As Dictionary(Of Integer, Decimal)) As Decimal
        Dim returnValue As Decimal
        Dim summation As Decimal = 0
        For Each hourTemperature As KeyValuePair(Of Integer, Decimal) In dayTemperatures
            summation += hourTemperature.Value

        Next
        ' The sum is divided by the number of readings, so 24 readings summing to 240 give 10,
        ' and 12 readings summing to 120 give 10. An empty day gives 0.
        If dayTemperatures.Count > 0 Then returnValue = summation / dayTemperatures.Count

        Return returnValue

    End Function

    ''' <summary>
    ''' 期間チェック処理
    ''' </summary>
    ''' <param name="targetPeriod"></param>
    ''' <param name="month"></param>
    ''' <param name="day"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckPeriod(ByVal targetPeriod As DataSPC.Period, ByVal month As Integer, ByVal day As Integer) As Boolean
        Dim returnValue As Boolean

        '対象月がスタート日からエンド日の間かチェック
        If month >= targetPeriod.StartDate.Month AndAlso month <= targetPeriod.EndDate.Month Then
            ' AndAlso binds tighter than OrElse, so this reads as (start month and day before the
            ' start day) or (end month and day after the end day).
            If month = targetPeriod.StartDate.Month AndAlso day < targetPeriod.StartDate.Day OrElse
               month = targetPeriod.EndDate.Month AndAlso day > targetPeriod.EndDate.Day Then
                returnValue = False
            Else
                returnValue = True
            End If
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Does not redraw: it saves whatever the chart shows, which is the average temperature chart
    ''' right after construction, since selecting the first combo item draws it. The Bitmap read
    ''' from the stream is copied before the stream is disposed, because a GDI+ Bitmap created from
    ''' a stream needs that stream for its whole life; the copy stands alone.
    ''' </summary>
    Public Sub GetAverageChart()
        ' Mono difference (GlobalModule.ChartCannotDraw): Mono's Chart neither draws nor saves a
        ' picture; the report's place for it stays blank.
        If ChartCannotDraw Then Return
        Dim bitmap As Bitmap
        Using memoryStream As New System.IO.MemoryStream()
            _chart.SaveImage(memoryStream, ChartImageFormat.Bmp)
            bitmap = New Bitmap(memoryStream)
        End Using

        _seasonalPowerConsumption.ChartAverageDailyTemperatureBitmap = New Bitmap(bitmap)

    End Sub

    ''' <summary>
    ''' 運転日数表のグラフを作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetOperationDays()
        ' Shows heating and cooling operation days as two bars. CalOparationDays runs only when
        ' both stored counts are zero; a result with either count nonzero is reused as it is.
        Dim heatingOperationDays As Integer
        Dim coolingOperationDays As Integer

        If _operationDaysDataSet.Tables.Count = 0 Then
            If _seasonalPowerConsumption.ResultSPC.OperationDays.Cooling = 0 _
                AndAlso _seasonalPowerConsumption.ResultSPC.OperationDays.Heating = 0 Then
                _calSPC.CalOparationDays()
            End If


            Dim row As DataRow
            Dim operationDaysTable As DataTable = New DataTable
            ' Fixed English column names; the series takes its name from the second column. The
            ' table fills the cached DataSet, while the bars come from the two DataPoints added by
            ' hand below, which read ResultSPC directly.
            operationDaysTable.Columns.Add("Types", System.Type.GetType("System.String"))
            operationDaysTable.Columns.Add("Operation Days", System.Type.GetType("System.Int32"))
            With operationDaysTable
                For setData As Integer = 0 To 1
                    row = .NewRow()

                    Select Case setData
                        Case 0
                            row("Types") = _heatingName
                            row("Operation Days") = _seasonalPowerConsumption.ResultSPC.OperationDays.Heating
                        Case 1
                            row("Types") = _coolingName
                            row("Operation Days") = _seasonalPowerConsumption.ResultSPC.OperationDays.Cooling
                    End Select
                    .Rows.Add(row)
                Next
            End With

            _operationDaysDataSet.Tables.Add(operationDaysTable)
        End If

        heatingOperationDays = _seasonalPowerConsumption.ResultSPC.OperationDays.Heating
        coolingOperationDays = _seasonalPowerConsumption.ResultSPC.OperationDays.Cooling
        _chart.DataSource = _operationDaysDataSet

        Dim temp As String = _operationDaysDataSet.Tables(0).Columns(1).ColumnName
        _chart.Series.Add(temp)
        _chart.Series(temp).ChartType = DataVisualization.Charting.SeriesChartType.Column

        Dim heatingDataPoint As New DataVisualization.Charting.DataPoint()
        Dim heatingValues() As Double = {Convert.ToDouble(heatingOperationDays)}
        heatingDataPoint.AxisLabel = _heatingName
        heatingDataPoint.YValues = heatingValues
        heatingDataPoint.Color = Color.Red
        _chart.Series(temp).Points.Add(heatingDataPoint)
        Dim coolingOperationValue As Integer = 0
        ' Cooling days are charted as 0 when cooling is off, whatever ResultSPC holds.
        If _isUseCooling Then
            coolingOperationValue = coolingOperationDays
        End If
        Dim coolingDataPoint As New DataVisualization.Charting.DataPoint()
        Dim coolingValues() As Double = {Convert.ToDouble(coolingOperationValue)}
        coolingDataPoint.AxisLabel = _coolingName
        coolingDataPoint.YValues = coolingValues
        coolingDataPoint.Color = Color.Blue
        _chart.Series(temp).Points.Add(coolingDataPoint)

        _chart.ChartAreas(0).AxisY.Title = _operationDays

        If _isOutput Then
            _chart.ChartAreas(0).AxisY.TitleFont = New Font("Arial", 15, FontStyle.Regular)
        End If
        _chart.ChartAreas(0).AxisY.Minimum = 0

        Dim maxValue As Double
        ' The axis top is the taller bar plus 10: heating 150 and cooling 90 give an axis from 0
        ' to 160 in steps of 10.
        If heatingOperationDays > coolingOperationValue Then
            maxValue = Convert.ToDouble(heatingOperationDays)
        Else
            maxValue = Convert.ToDouble(coolingOperationValue)
        End If

        _chart.ChartAreas(0).AxisY.Maximum = maxValue + 10
        _chart.ChartAreas(0).AxisX.IsLabelAutoFit = True
        _chart.ChartAreas(0).AxisX.LabelAutoFitStyle = LabelAutoFitStyles.DecreaseFont Or LabelAutoFitStyles.IncreaseFont
        _chart.ChartAreas(0).AxisX.LabelAutoFitMinFontSize = 5
        _chart.ChartAreas(0).AxisX.LabelAutoFitMaxFontSize = 10
        _chart.ChartAreas(0).AxisX.LabelStyle.Interval = 1

        _chart.ChartAreas(0).AxisX.IntervalOffsetType = DataVisualization.Charting.DateTimeIntervalType.Auto
        _chart.ChartAreas(0).AxisY.Interval = 10

        _chart.ChartAreas(0).AxisX.LineWidth = 2
        _chart.ChartAreas(0).AxisY.LineWidth = 2

        _chart.ChartAreas(0).AxisX.MinorGrid.Enabled = False        '補助線非表示
        _chart.ChartAreas(0).AxisY.MinorGrid.Enabled = False        '補助線非表示
        _chart.ChartAreas(0).AxisX.MajorGrid.Enabled = False
        _chart.ChartAreas(0).AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash     '補助線色
        _chart.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.Gray

        '凡例
        For Each legend As Legend In _chart.Legends
            legend.Enabled = False

        Next

        For seriesCnt As Integer = 0 To _chart.Series.Count - 1
            _chart.Series(seriesCnt).Item("PointWidth") = "0.5"      '棒の幅
            _chart.Series(seriesCnt).LabelBackColor = Color.LightYellow
            _chart.Series(seriesCnt).LabelBorderColor = Color.Black
            ' #VALY prints each point's Y value as its label.
            _chart.Series(seriesCnt).Label = "#VALY"
        Next
        _chart.DataBind()
        _chart.Titles.Add(New Title(_operationDays))
        If _isOutput Then
            _chart.Titles(0).Font = New Font("Arial", 15, FontStyle.Regular)
        End If
        _legendButton.Visible = False

    End Sub

    ''' <summary>
    ''' Resets the chart as the combo handler does, draws the operation days chart and stores a
    ''' standalone bitmap copy. Afterwards the dialog shows this chart, whatever the combo box
    ''' names.
    ''' </summary>
    Public Sub GetOperationDaysChart()
        ' Mono difference (GlobalModule.ChartCannotDraw): Mono's Chart neither draws nor saves a
        ' picture; the report's place for it stays blank.
        If ChartCannotDraw Then Return
        _chart.Series.Clear()
        _chart.Titles.Clear()
        _chart.ChartAreas.Clear()
        _chart.ChartAreas.Add(_areaName)
        Call SetOperationDays()

        Dim bitmap As Bitmap
        Using memoryStream As New System.IO.MemoryStream()
            _chart.SaveImage(memoryStream, ChartImageFormat.Bmp)
            bitmap = New Bitmap(memoryStream)
        End Using

        _seasonalPowerConsumption.ChartOperationDaysBitmap = New Bitmap(bitmap)

    End Sub

    ''' <summary>
    ''' Plots system capacity and building load against outdoor temperature. Heating values come
    ''' from CalCapacityTrend over the lower bound up to 0 and cooling values over 0 up to the upper
    ''' bound; each result is a dictionary keyed by temperature.
    ''' </summary>
    Private Sub SetCapacityTrend()
        If _capacityTrendDataSet.Tables.Count = 0 Then
            Dim heatingCapacityTrend As Dictionary(Of Decimal, CalSPC.CapacityTrend) = New Dictionary(Of Decimal, CalSPC.CapacityTrend)
            ' Starts as an empty dictionary so the ContainsKey test below is simply False when
            ' cooling is off and no cooling trend is calculated.
            Dim coolingCapacityTrend As Dictionary(Of Decimal, CalSPC.CapacityTrend) = New Dictionary(Of Decimal, CalSPC.CapacityTrend)
            Dim temperatureNameValue As String = getString("DO001O0024")
            ' Commas are stripped for the same reason as in the average temperature chart:
            ' YValueMembers splits member names at commas.
            Dim capacityHeatingValue As String = getString("D0066F0044").Replace(",", "")
            Dim buildingLoadHeatValue As String = getString("D0066F0045").Replace(",", "")
            Dim capacityCoolingValue As String = getString("D0066F0046").Replace(",", "")
            Dim buildingLoadCoolValue As String = getString("D0066F0047").Replace(",", "")

            Dim row As DataRow
            Dim capacityTrendTable As DataTable = New DataTable
            ' The cooling columns exist only when cooling is on, and then only after the three
            ' heating-side columns.
            For Each temp As CapacityTrendCols In [Enum].GetValues(GetType(CapacityTrendCols))
                Select Case temp
                    Case CapacityTrendCols.TemperatureName
                        capacityTrendTable.Columns.Add(temperatureNameValue, System.Type.GetType("System.Decimal"))
                    Case CapacityTrendCols.CapacityHeating
                        capacityTrendTable.Columns.Add(capacityHeatingValue, System.Type.GetType("System.Decimal"))
                    Case CapacityTrendCols.BuildingLoadHeating
                        capacityTrendTable.Columns.Add(buildingLoadHeatValue, System.Type.GetType("System.Decimal"))
                    Case CapacityTrendCols.CapacityCooling
                        If _isUseCooling Then
                            capacityTrendTable.Columns.Add(capacityCoolingValue, System.Type.GetType("System.Decimal"))
                        End If
                    Case CapacityTrendCols.BuildingLoadCooling
                        If _isUseCooling Then
                            capacityTrendTable.Columns.Add(buildingLoadCoolValue, System.Type.GetType("System.Decimal"))
                        End If
                End Select
            Next
            heatingCapacityTrend = _calSPC.CalCapacityTrend(True, _tubingSystem, _minTemperature, 0)

            If _isUseCooling Then
                coolingCapacityTrend = _calSPC.CalCapacityTrend(False, _tubingSystem, 0, _maxTemperature)
            End If

            ' One row per whole degree from the lower to the upper bound inclusive; bounds -10 and
            ' 35 give 46 rows. Cells with no trend value for that degree stay empty.
            For capacityTrendCnt As Decimal = _minTemperature To _maxTemperature
                row = capacityTrendTable.NewRow
                row(temperatureNameValue) = capacityTrendCnt
                If heatingCapacityTrend.ContainsKey(capacityTrendCnt) Then
                    row(capacityHeatingValue) = heatingCapacityTrend(capacityTrendCnt).SystemCapacity
                    row(buildingLoadHeatValue) = heatingCapacityTrend(capacityTrendCnt).BuildingLoad
                End If

                If coolingCapacityTrend.ContainsKey(capacityTrendCnt) Then
                    row(capacityCoolingValue) = coolingCapacityTrend(capacityTrendCnt).SystemCapacity
                    row(buildingLoadCoolValue) = coolingCapacityTrend(capacityTrendCnt).BuildingLoad
                End If
                capacityTrendTable.Rows.Add(row)
            Next
            _capacityTrendDataSet.Tables.Add(capacityTrendTable)
        End If
        _chart.DataSource = _capacityTrendDataSet

        Dim cnt As Integer = 0
        ' cnt skips TemperatureName, the X column. With cooling off, the two cooling members are
        ' skipped without raising cnt; since they are the last members, the remaining indices
        ' still match the table.
        For Each setData As CapacityTrendCols In [Enum].GetValues(GetType(CapacityTrendCols))
            If cnt = 0 Then
                cnt += 1
                Continue For
            End If
            If Not _isUseCooling Then
                If setData = CapacityTrendCols.BuildingLoadCooling Then
                    Continue For
                ElseIf setData = CapacityTrendCols.CapacityCooling Then
                    Continue For

                End If
            End If
            Dim temp1 As String = _capacityTrendDataSet.Tables(0).Columns(cnt).ColumnName
            _chart.Series.Add(temp1)

            _chart.Series(temp1).ChartType = SeriesChartType.Line
            _chart.Series(temp1).XValueMember = _capacityTrendDataSet.Tables(0).Columns(0).ColumnName.ToString    '軸
            _chart.Series(temp1).YValueMembers = temp1
            _chart.Series(temp1).BorderWidth = 2
            ' Capacity lines are dashed and load lines solid; heating pairs are red, cooling pairs
            ' blue.
            If setData = CapacityTrendCols.CapacityCooling OrElse setData = CapacityTrendCols.CapacityHeating Then
                _chart.Series(temp1).BorderDashStyle = ChartDashStyle.Dash
            End If
            If setData = CapacityTrendCols.CapacityHeating OrElse setData = CapacityTrendCols.BuildingLoadHeating Then
                _chart.Series(temp1).Color = Color.Red
            Else
                _chart.Series(temp1).Color = Color.Blue
            End If
            cnt += 1
        Next

        _chart.ChartAreas(0).AxisX.Title = getString("D0066F0058")
        _chart.ChartAreas(0).AxisY.Title = getString("D0066F0034")

        If _isOutput Then
            _chart.ChartAreas(0).AxisX.TitleFont = New Font("Arial", 15, FontStyle.Regular)
            _chart.ChartAreas(0).AxisY.TitleFont = New Font("Arial", 15, FontStyle.Regular)
        End If

        ' X extends 5 degrees past each bound: with -10 and 35 it runs -15 to 40, in steps of 10
        ' from SetAxisXInterval.
        _chart.ChartAreas(0).AxisX.Minimum = Convert.ToDouble(_minTemperature - 5)
        _chart.ChartAreas(0).AxisY.Minimum = 0
        _chart.ChartAreas(0).AxisX.Maximum = Convert.ToDouble(_maxTemperature + 5)
        _chart.ChartAreas(0).AxisX.Interval = SetAxisXInterval()
        _chart.ChartAreas(0).AxisY.Interval = 5

        _chart.ChartAreas(0).AxisX.LineWidth = 2
        _chart.ChartAreas(0).AxisY.LineWidth = 2

        _chart.ChartAreas(0).AxisX.MinorGrid.Enabled = False        '補助線非表示
        _chart.ChartAreas(0).AxisY.MinorGrid.Enabled = False        '補助線非表示
        _chart.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash     '補助線色
        _chart.ChartAreas(0).AxisX.MajorGrid.LineColor = Color.Gray
        _chart.ChartAreas(0).AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash     '補助線色
        _chart.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.Gray


        For seriesCnt As Integer = 0 To _chart.Series.Count - 1
            _chart.Series(seriesCnt).Item("EmptyPointValue") = "Zero"
        Next

        _chart.DataBind()
        _chart.Titles.Add(New Title(_capacityTrend))
        If _isOutput Then
            _chart.Titles(0).Font = New Font("Arial", 15, FontStyle.Regular)
        End If
        For Each legend As Legend In _chart.Legends
            legend.Enabled = True
            legend.Docking = Docking.Bottom
            If _isOutput Then
                legend.Font = New Font("Arial", 10, FontStyle.Regular)
            End If
        Next
        _legendButton.Visible = True

    End Sub

    ''' <summary>
    ''' Redraws the capacity chart and stores a standalone bitmap copy; the trends are calculated
    ''' only when the capacity table has not been built yet, later calls reuse it.
    ''' </summary>
    Public Sub GetCapacityChart()
        ' Mono difference (GlobalModule.ChartCannotDraw): Mono's Chart neither draws nor saves a
        ' picture; the report's place for it stays blank.
        If ChartCannotDraw Then Return
        _chart.Series.Clear()
        _chart.Titles.Clear()
        _chart.ChartAreas.Clear()
        _chart.ChartAreas.Add(_areaName)
        Call SetCapacityTrend()

        Dim bitmap As Bitmap
        Using memoryStream As New System.IO.MemoryStream()
            _chart.SaveImage(memoryStream, ChartImageFormat.Bmp)
            bitmap = New Bitmap(memoryStream)
        End Using

        _seasonalPowerConsumption.ChartCapacityTrendBitmap = New Bitmap(bitmap)

    End Sub

    ''' <summary>
    ''' One column per month holding heating plus cooling consumption. The trend is calculated only
    ''' when MonthlyPowerConsumption is empty; on CalculationError or with no data the routine
    ''' returns before adding a series, so the reset chart stays blank and untitled.
    ''' </summary>
    Private Sub SetMonthlyPowerConsumptionTrend()

        If _monthlyPowerConsumptionTrendDataSet.Tables.Count = 0 Then
            Dim calResult As CalSPC.ErrorType
            If _seasonalPowerConsumption.ResultSPC.MonthlyPowerConsumption.Count = 0 Then
                calResult = _calSPC.CalPowerConsumptionTrend()
            End If

            If calResult <> CalSPC.ErrorType.CalculationError AndAlso _seasonalPowerConsumption.ResultSPC.MonthlyPowerConsumption.Count > 0 Then
                Dim monthlyPowerTrendTable As DataTable = New DataTable
                ' Fixed column names; Power becomes the series name.
                monthlyPowerTrendTable.Columns.Add("Month", System.Type.GetType("System.Int32"))
                monthlyPowerTrendTable.Columns.Add("Power", System.Type.GetType("System.Decimal"))
                Dim heatingValue As Decimal
                Dim coolingValue As Decimal
                Dim row As DataRow
                ' Reads keys 1 to 12, so the stored result must hold every month; a missing key
                ' throws KeyNotFoundException.
                For setData As Integer = 1 To 12
                    row = monthlyPowerTrendTable.NewRow
                    heatingValue = _seasonalPowerConsumption.ResultSPC.MonthlyPowerConsumption(setData).Heating
                    coolingValue = _seasonalPowerConsumption.ResultSPC.MonthlyPowerConsumption(setData).Cooling
                    row("Month") = setData
                    row("Power") = heatingValue + coolingValue
                    monthlyPowerTrendTable.Rows.Add(row)
                Next
                _monthlyPowerConsumptionTrendDataSet.Tables.Add(monthlyPowerTrendTable)
            Else
                Exit Sub
            End If
        End If

        _chart.DataSource = _monthlyPowerConsumptionTrendDataSet
        ' Each column after the first becomes a series; here that is Power alone.
        For setData As Integer = 1 To _monthlyPowerConsumptionTrendDataSet.Tables(0).Columns.Count - 1
            Dim temp As String = _monthlyPowerConsumptionTrendDataSet.Tables(0).Columns(setData).ColumnName
            _chart.Series.Add(temp)
            _chart.Series(temp).ChartType = SeriesChartType.Column
            _chart.Series(temp).XValueMember = _monthlyPowerConsumptionTrendDataSet.Tables(0).Columns(0).ColumnName.ToString   '軸
            _chart.Series(temp).YValueMembers = temp
        Next
        _chart.ChartAreas(0).AxisY.Title = getString("D0066F0037")
        _chart.ChartAreas(0).AxisX.Title = getString("D0066F0035")

        If _isOutput Then
            _chart.ChartAreas(0).AxisX.TitleFont = New Font("Arial", 15, FontStyle.Regular)
            _chart.ChartAreas(0).AxisY.TitleFont = New Font("Arial", 15, FontStyle.Regular)
        End If

        _chart.ChartAreas(0).AxisY.Minimum = 0
        _chart.ChartAreas(0).AxisX.IsLabelAutoFit = True
        _chart.ChartAreas(0).AxisX.LabelAutoFitStyle = LabelAutoFitStyles.DecreaseFont Or LabelAutoFitStyles.IncreaseFont
        _chart.ChartAreas(0).AxisX.LabelAutoFitMinFontSize = 5
        _chart.ChartAreas(0).AxisX.LabelAutoFitMaxFontSize = 10
        _chart.ChartAreas(0).AxisX.LabelStyle.Interval = 1

        ' The step comes from SetAxisYInterval and the top is the maximum plus one step; a maximum
        ' of 3500 gives a step of 200 and a top of 3700.
        Dim maxValue As Double = Convert.ToDouble(CheckMaxValue(_seasonalPowerConsumption.ResultSPC.MonthlyPowerConsumption))
        Dim interval As Double = SetAxisYInterval(CDec(maxValue))
        _chart.ChartAreas(0).AxisX.IntervalOffsetType = DataVisualization.Charting.DateTimeIntervalType.Auto
        _chart.ChartAreas(0).AxisY.Interval = interval
        _chart.ChartAreas(0).AxisY.Maximum = maxValue + interval

        _chart.ChartAreas(0).AxisX.LineWidth = 2
        _chart.ChartAreas(0).AxisY.LineWidth = 2

        _chart.ChartAreas(0).AxisX.MinorGrid.Enabled = False        '補助線非表示
        _chart.ChartAreas(0).AxisY.MinorGrid.Enabled = False        '補助線非表示
        _chart.ChartAreas(0).AxisX.MajorGrid.Enabled = False
        _chart.ChartAreas(0).AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash     '補助線色
        _chart.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.Gray

        '凡例
        For Each legend As Legend In _chart.Legends
            legend.Enabled = False
        Next

        _chart.DataBind()
        _chart.Titles.Add(New Title(_monthlyPowerConsumptionTrend))
        If _isOutput Then
            _chart.Titles(0).Font = New Font("Arial", 15, FontStyle.Regular)
        End If
        _legendButton.Visible = False

    End Sub

    ''' <summary>
    ''' Redraws the monthly power chart and stores a standalone bitmap copy; when the calculation
    ''' fails the image shows the empty reset area.
    ''' </summary>
    Public Sub GetMonthlyPowerChart()
        ' Mono difference (GlobalModule.ChartCannotDraw): Mono's Chart neither draws nor saves a
        ' picture; the report's place for it stays blank.
        If ChartCannotDraw Then Return
        _chart.Series.Clear()
        _chart.Titles.Clear()
        _chart.ChartAreas.Clear()
        _chart.ChartAreas.Add(_areaName)
        Call SetMonthlyPowerConsumptionTrend()

        Dim bitmap As Bitmap
        Using memoryStream As New System.IO.MemoryStream()
            _chart.SaveImage(memoryStream, ChartImageFormat.Bmp)
            bitmap = New Bitmap(memoryStream)
        End Using

        _seasonalPowerConsumption.ChartMonthlyPowerConsumptionTrendBitmap = New Bitmap(bitmap)

    End Sub

    ''' <summary>
    ''' Weekly counterpart of the monthly power chart, with 54 numbered weeks and labels on every
    ''' fifth week. The calculation runs only when WeeklyPowerConsumption is empty.
    ''' </summary>
    Private Sub SetWeeklyPowerConsumptionTrend()

        If _weeklyPowerConsumptionTrendDataSet.Tables.Count = 0 Then
            Dim calResult As CalSPC.ErrorType
            If _seasonalPowerConsumption.ResultSPC.WeeklyPowerConsumption.Count = 0 Then
                calResult = _calSPC.CalPowerConsumptionTrend()
            End If

            If calResult <> CalSPC.ErrorType.CalculationError AndAlso _seasonalPowerConsumption.ResultSPC.MonthlyPowerConsumption.Count > 0 Then
                Dim weeklyPowerTrendTable As DataTable = New DataTable
                weeklyPowerTrendTable.Columns.Add("Week", System.Type.GetType("System.Int32"))
                weeklyPowerTrendTable.Columns.Add("Power", System.Type.GetType("System.Decimal"))
                Dim heatingValue As Decimal
                Dim coolingValue As Decimal
                Dim row As DataRow
                ' 54 week slots; every key from 1 to 54 must exist in the weekly result, or the
                ' indexer throws.
                For setData As Integer = 1 To 54
                    row = weeklyPowerTrendTable.NewRow
                    heatingValue = _seasonalPowerConsumption.ResultSPC.WeeklyPowerConsumption(setData).Heating
                    coolingValue = _seasonalPowerConsumption.ResultSPC.WeeklyPowerConsumption(setData).Cooling

                    row("Week") = setData
                    row("Power") = heatingValue + coolingValue
                    weeklyPowerTrendTable.Rows.Add(row)

                Next
                _weeklyPowerConsumptionTrendDataSet.Tables.Add(weeklyPowerTrendTable)
            Else
                Exit Sub
            End If
        End If

        _chart.DataSource = _weeklyPowerConsumptionTrendDataSet
        For setData As Integer = 1 To _weeklyPowerConsumptionTrendDataSet.Tables(0).Columns.Count - 1
            Dim temp As String = _weeklyPowerConsumptionTrendDataSet.Tables(0).Columns(setData).ColumnName
            _chart.Series.Add(temp)
            _chart.Series(temp).ChartType = SeriesChartType.Column
            _chart.Series(temp).XValueMember = _weeklyPowerConsumptionTrendDataSet.Tables(0).Columns(0).ColumnName.ToString   '軸
            _chart.Series(temp).YValueMembers = temp

        Next
        _chart.ChartAreas(0).AxisY.Title = getString("D0066F0037")
        _chart.ChartAreas(0).AxisX.Title = getString("D0066F0036")

        If _isOutput Then
            _chart.ChartAreas(0).AxisX.TitleFont = New Font("Arial", 15, FontStyle.Regular)
            _chart.ChartAreas(0).AxisY.TitleFont = New Font("Arial", 15, FontStyle.Regular)
        End If

        _chart.ChartAreas(0).AxisY.Minimum = 0
        _chart.ChartAreas(0).AxisX.IsLabelAutoFit = True
        _chart.ChartAreas(0).AxisX.LabelAutoFitStyle = LabelAutoFitStyles.DecreaseFont Or LabelAutoFitStyles.IncreaseFont
        _chart.ChartAreas(0).AxisX.LabelAutoFitMinFontSize = 5
        _chart.ChartAreas(0).AxisX.LabelAutoFitMaxFontSize = 10
        _chart.ChartAreas(0).AxisX.LabelStyle.Interval = 5

        Dim maxValue As Double = Convert.ToDouble(CheckMaxValue(_seasonalPowerConsumption.ResultSPC.WeeklyPowerConsumption))
        Dim interval As Double
        interval = SetAxisYInterval(CDec(maxValue))

        ' Gridlines and labels every fifth week keep 54 columns readable.
        _chart.ChartAreas(0).AxisX.Interval = 5
        _chart.ChartAreas(0).AxisY.Interval = interval
        _chart.ChartAreas(0).AxisY.Maximum = maxValue + interval

        _chart.ChartAreas(0).AxisX.LineWidth = 2
        _chart.ChartAreas(0).AxisY.LineWidth = 2

        _chart.ChartAreas(0).AxisX.MinorGrid.Enabled = False        '補助線非表示
        _chart.ChartAreas(0).AxisY.MinorGrid.Enabled = False        '補助線非表示
        _chart.ChartAreas(0).AxisX.MajorGrid.Enabled = False
        _chart.ChartAreas(0).AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash     '補助線色
        _chart.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.Gray

        '凡例
        For Each legend As Legend In _chart.Legends
            legend.Enabled = False
        Next

        _chart.DataBind()
        _chart.Titles.Add(New Title(_weeklyPowerConsumptionTrend))
        If _isOutput Then
            _chart.Titles(0).Font = New Font("Arial", 15, FontStyle.Regular)
        End If
        _legendButton.Visible = False

    End Sub

    ''' <summary>
    ''' Redraws the weekly power chart and stores a standalone bitmap copy of it.
    ''' </summary>
    Public Sub GetWeeklyPowerChart()
        ' Mono difference (GlobalModule.ChartCannotDraw): Mono's Chart neither draws nor saves a
        ' picture; the report's place for it stays blank.
        If ChartCannotDraw Then Return
        _chart.Series.Clear()
        _chart.Titles.Clear()
        _chart.ChartAreas.Clear()
        _chart.ChartAreas.Add(_areaName)
        Call SetWeeklyPowerConsumptionTrend()

        Dim bitmap As Bitmap
        Using memoryStream As New System.IO.MemoryStream()
            _chart.SaveImage(memoryStream, ChartImageFormat.Bmp)
            bitmap = New Bitmap(memoryStream)
        End Using

        _seasonalPowerConsumption.ChartWeeklyPowerConsumptionTrendBitmap = New Bitmap(bitmap)

    End Sub

    ''' <summary>
    ''' Draws monthly energy cost only when ElectricityExpenseData exists and has an entry for this
    ''' system; otherwise nothing is added and the reset chart stays blank. isCreateImege True
    ''' suppresses the block-rate warning, and the routine then goes on to build the table from
    ''' whatever MonthlyEnergyCost holds.
    ''' </summary>
    Private Sub SetMonthlyEnergyCostTrend(Optional ByVal isCreateImege As Boolean = False)

        ' Hidden first so it stays hidden on every early exit.
        _legendButton.Visible = False
        If _seasonalPowerConsumption.ElectricityExpenseData IsNot Nothing Then    '電力料金データありでない場合、表示させない。
            If _seasonalPowerConsumption.ElectricityExpenseData.ContainsKey(_tubingSystem.Key) Then    '電力料金データありでない場合、表示させない。

                If _monthlyEnergyCostTrendDataSet.Tables.Count = 0 Then
                    Dim calResult As CalSPC.ErrorType
                    If _seasonalPowerConsumption.ResultSPC.MonthlyEnergyCost.Count = 0 Then
                        If _seasonalPowerConsumption.ResultSPC.MonthlyEnergyCost.Count = 0 Then
                            calResult = _calSPC.CalEnergyCostTrend()
                        End If
                        ' In interactive use a block-rate error shows a warning and sets
                        ' _blockChargeInsuffecient; from then on both cost routines skip the
                        ' drawing block, even once a table exists.
                        If calResult = CalSPC.ErrorType.BlockRateError AndAlso isCreateImege = False Then
                            MessageBox.Show(getString("D0066M0002"), Me.Text, MessageBoxButtons.OK,
                                    MessageBoxIcon.Warning)
                            _blockChargeInsuffecient = True
                            Exit Sub
                        ElseIf calResult = CalSPC.ErrorType.CalculationError Then
                            Exit Sub
                        End If
                    End If

                    ' Twelve rows, each holding heating plus cooling cost for the month; keys 1 to
                    ' 12 must exist in MonthlyEnergyCost.
                    Dim monthlyEnergyCostTable As DataTable = New DataTable
                    monthlyEnergyCostTable.Columns.Add("Month", System.Type.GetType("System.Int32"))
                    monthlyEnergyCostTable.Columns.Add("Cost", System.Type.GetType("System.Decimal"))
                    Dim row As DataRow
                    Dim heatingValue As Decimal
                    Dim coolingValue As Decimal
                    For setData As Integer = 1 To 12
                        row = monthlyEnergyCostTable.NewRow
                        heatingValue = _seasonalPowerConsumption.ResultSPC.MonthlyEnergyCost(setData).Heating
                        coolingValue = _seasonalPowerConsumption.ResultSPC.MonthlyEnergyCost(setData).Cooling
                        row("Month") = setData
                        row("Cost") = heatingValue + coolingValue
                        monthlyEnergyCostTable.Rows.Add(row)

                    Next
                    _monthlyEnergyCostTrendDataSet.Tables.Add(monthlyEnergyCostTable)
                End If

                ' Skips the drawing when the block-rate flag is set, leaving the reset chart
                ' empty.
                If _blockChargeInsuffecient = False Then
                    _chart.DataSource = _monthlyEnergyCostTrendDataSet
                    For setData As Integer = 1 To _monthlyEnergyCostTrendDataSet.Tables(0).Columns.Count - 1
                        Dim temp As String = _monthlyEnergyCostTrendDataSet.Tables(0).Columns(setData).ColumnName
                        _chart.Series.Add(temp)
                        _chart.Series(temp).ChartType = SeriesChartType.Column
                        _chart.Series(temp).XValueMember = _monthlyEnergyCostTrendDataSet.Tables(0).Columns(0).ColumnName.ToString   '軸
                        _chart.Series(temp).YValueMembers = temp

                    Next
                    ' The Y title gets the document's currency unit in parentheses.
                    Dim unitString As String = _tubingSystem.Document.UnitSetting.CurrencyUnitBracketedText("(", ")")
                    _chart.ChartAreas(0).AxisY.Title = getString("D0066F0038") & unitString
                    _chart.ChartAreas(0).AxisX.Title = getString("D0066F0035")

                    If _isOutput Then
                        _chart.ChartAreas(0).AxisX.TitleFont = New Font("Arial", 15, FontStyle.Regular)
                        _chart.ChartAreas(0).AxisY.TitleFont = New Font("Arial", 15, FontStyle.Regular)
                    End If

                    _chart.ChartAreas(0).AxisY.Minimum = 0
                    _chart.ChartAreas(0).AxisX.IsLabelAutoFit = True
                    _chart.ChartAreas(0).AxisX.LabelAutoFitStyle = LabelAutoFitStyles.DecreaseFont Or LabelAutoFitStyles.IncreaseFont
                    _chart.ChartAreas(0).AxisX.LabelAutoFitMinFontSize = 5
                    _chart.ChartAreas(0).AxisX.LabelAutoFitMaxFontSize = 10
                    _chart.ChartAreas(0).AxisX.LabelStyle.Interval = 1

                    Dim maxValue As Double = Convert.ToDouble(CheckMaxValue(_seasonalPowerConsumption.ResultSPC.MonthlyEnergyCost))
                    Dim interval As Double = SetAxisYInterval(CDec(maxValue))
                    _chart.ChartAreas(0).AxisX.IntervalOffsetType = DataVisualization.Charting.DateTimeIntervalType.Auto
                    _chart.ChartAreas(0).AxisY.Interval = interval
                    _chart.ChartAreas(0).AxisY.Maximum = maxValue + interval

                    _chart.ChartAreas(0).AxisX.LineWidth = 2
                    _chart.ChartAreas(0).AxisY.LineWidth = 2

                    _chart.ChartAreas(0).AxisX.MinorGrid.Enabled = False        '補助線非表示
                    _chart.ChartAreas(0).AxisY.MinorGrid.Enabled = False        '補助線非表示
                    _chart.ChartAreas(0).AxisX.MajorGrid.Enabled = False
                    _chart.ChartAreas(0).AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash     '補助線色
                    _chart.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.Gray

                    '凡例
                    For Each legend As Legend In _chart.Legends
                        legend.Enabled = False
                    Next

                    _chart.DataBind()
                    _chart.Titles.Add(New Title(_monthlyEnergyCostTrend))
                    If _isOutput Then
                        _chart.Titles(0).Font = New Font("Arial", 15, FontStyle.Regular)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Passes True so no message box interrupts image creation; when the cost data is missing, the
    ''' saved image shows the empty reset chart.
    ''' </summary>
    Public Sub GetMonthlyCostChart()
        ' Mono difference (GlobalModule.ChartCannotDraw): Mono's Chart neither draws nor saves a
        ' picture; the report's place for it stays blank.
        If ChartCannotDraw Then Return
        _chart.Series.Clear()
        _chart.Titles.Clear()
        _chart.ChartAreas.Clear()
        _chart.ChartAreas.Add(_areaName)
        Call SetMonthlyEnergyCostTrend(True)

        Dim bitmap As Bitmap
        Using memoryStream As New System.IO.MemoryStream()
            _chart.SaveImage(memoryStream, ChartImageFormat.Bmp)
            bitmap = New Bitmap(memoryStream)
        End Using

        _seasonalPowerConsumption.ChartMonthlyEnergyCostTrendBitmap = New Bitmap(bitmap)

    End Sub

    ''' <summary>
    ''' Weekly version of the cost chart, with the same guards, error handling and shared
    ''' _blockChargeInsuffecient flag, but with 54 weekly rows from WeeklyEnergyCost and labels on
    ''' every fifth week.
    ''' </summary>
    Private Sub SetWeeklyEnergyCostTrend(Optional ByVal isCreateImege As Boolean = False)

        _legendButton.Visible = False
        If _seasonalPowerConsumption.ElectricityExpenseData IsNot Nothing Then    '電力料金データありでない場合、表示させない。
            If _seasonalPowerConsumption.ElectricityExpenseData.ContainsKey(_tubingSystem.Key) Then    '電力料金データありでない場合、表示させない。

                If _weeklyEnergyCostTrendDataSet.Tables.Count = 0 Then
                    Dim calResult As CalSPC.ErrorType
                    If _seasonalPowerConsumption.ResultSPC.WeeklyEnergyCost.Count = 0 Then
                        If _seasonalPowerConsumption.ResultSPC.WeeklyEnergyCost.Count = 0 Then
                            calResult = _calSPC.CalEnergyCostTrend()
                        End If
                        If calResult = CalSPC.ErrorType.BlockRateError AndAlso isCreateImege = False Then
                            MessageBox.Show(getString("D0066M0002"), Me.Text, MessageBoxButtons.OK,
                                    MessageBoxIcon.Warning)
                            _blockChargeInsuffecient = True
                            Exit Sub
                        ElseIf calResult = CalSPC.ErrorType.CalculationError Then
                            Exit Sub
                        End If
                    End If

                    ' The local keeps the monthly routine's name but holds the 54 weekly rows.
                    Dim monthlyEnergyCostTable As DataTable = New DataTable
                    monthlyEnergyCostTable.Columns.Add("Week", System.Type.GetType("System.Int32"))
                    monthlyEnergyCostTable.Columns.Add("Cost", System.Type.GetType("System.Decimal"))
                    Dim row As DataRow
                    Dim heatingValue As Decimal
                    Dim coolingValue As Decimal
                    For setData As Integer = 1 To 54
                        row = monthlyEnergyCostTable.NewRow
                        heatingValue = _seasonalPowerConsumption.ResultSPC.WeeklyEnergyCost(setData).Heating
                        coolingValue = _seasonalPowerConsumption.ResultSPC.WeeklyEnergyCost(setData).Cooling

                        row("Week") = setData
                        row("Cost") = heatingValue + coolingValue
                        monthlyEnergyCostTable.Rows.Add(row)

                    Next
                    _weeklyEnergyCostTrendDataSet.Tables.Add(monthlyEnergyCostTable)
                End If

                If _blockChargeInsuffecient = False Then
                    _chart.DataSource = _weeklyEnergyCostTrendDataSet
                    For setData As Integer = 1 To _weeklyEnergyCostTrendDataSet.Tables(0).Columns.Count - 1
                        Dim temp As String = _weeklyEnergyCostTrendDataSet.Tables(0).Columns(setData).ColumnName
                        _chart.Series.Add(temp)
                        _chart.Series(temp).ChartType = SeriesChartType.Column
                        _chart.Series(temp).XValueMember = _weeklyEnergyCostTrendDataSet.Tables(0).Columns(0).ColumnName.ToString   '軸
                        _chart.Series(temp).YValueMembers = temp

                    Next
                    Dim unitString As String = _tubingSystem.Document.UnitSetting.CurrencyUnitBracketedText("(", ")")
                    _chart.ChartAreas(0).AxisY.Title = getString("D0066F0038") & unitString
                    _chart.ChartAreas(0).AxisX.Title = getString("D0066F0036")

                    If _isOutput Then
                        _chart.ChartAreas(0).AxisX.TitleFont = New Font("Arial", 15, FontStyle.Regular)
                        _chart.ChartAreas(0).AxisY.TitleFont = New Font("Arial", 15, FontStyle.Regular)
                    End If

                    _chart.ChartAreas(0).AxisY.Minimum = 0
                    _chart.ChartAreas(0).AxisX.IsLabelAutoFit = True
                    _chart.ChartAreas(0).AxisX.LabelAutoFitStyle = LabelAutoFitStyles.DecreaseFont Or LabelAutoFitStyles.IncreaseFont
                    _chart.ChartAreas(0).AxisX.LabelAutoFitMinFontSize = 5
                    _chart.ChartAreas(0).AxisX.LabelAutoFitMaxFontSize = 10
                    _chart.ChartAreas(0).AxisX.LabelStyle.Interval = 5

                    Dim maxValue As Double = Convert.ToDouble(CheckMaxValue(_seasonalPowerConsumption.ResultSPC.WeeklyEnergyCost))
                    Dim interval As Double = SetAxisYInterval(CDec(maxValue))
                    _chart.ChartAreas(0).AxisX.Interval = 5
                    ' Recomputed from the same maximum, so it equals interval.
                    _chart.ChartAreas(0).AxisY.Interval = SetAxisYInterval(CDec(maxValue))
                    _chart.ChartAreas(0).AxisY.Maximum = maxValue + interval

                    _chart.ChartAreas(0).AxisX.LineWidth = 2
                    _chart.ChartAreas(0).AxisY.LineWidth = 2

                    _chart.ChartAreas(0).AxisX.MinorGrid.Enabled = False        '補助線非表示
                    _chart.ChartAreas(0).AxisY.MinorGrid.Enabled = False        '補助線非表示
                    _chart.ChartAreas(0).AxisX.MajorGrid.Enabled = False
                    _chart.ChartAreas(0).AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash     '補助線色
                    _chart.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.Gray

                    '凡例
                    For Each legend As Legend In _chart.Legends
                        legend.Enabled = False
                    Next

                    _chart.DataBind()
                    _chart.Titles.Add(New Title(_weeklyEnergyCostTrend))
                    If _isOutput Then
                        _chart.Titles(0).Font = New Font("Arial", 15, FontStyle.Regular)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Calls the weekly routine with False, so unlike GetMonthlyCostChart a block-rate error shows
    ''' the warning box while the image is made.
    ''' </summary>
    Public Sub GetWeeklyCostChart()
        ' Mono difference (GlobalModule.ChartCannotDraw): Mono's Chart neither draws nor saves a
        ' picture; the report's place for it stays blank.
        If ChartCannotDraw Then Return
        _chart.Series.Clear()
        _chart.Titles.Clear()
        _chart.ChartAreas.Clear()
        _chart.ChartAreas.Add(_areaName)
        Call SetWeeklyEnergyCostTrend(False)

        Dim bitmap As Bitmap
        Using memoryStream As New System.IO.MemoryStream()
            _chart.SaveImage(memoryStream, ChartImageFormat.Bmp)
            bitmap = New Bitmap(memoryStream)
        End Using

        _seasonalPowerConsumption.ChartWeeklyEnergyCostTrendBitmap = New Bitmap(bitmap)


    End Sub

    ''' <summary>
    ''' Counts how many readings fall on each whole degree over the weather year and draws one blue
    ''' column per degree. Unlike the other charts it rebuilds its table on every call from
    ''' _weatherData and binds a local DataSet that is neither cached nor disposed on close.
    ''' </summary>
    Private Sub SetTotalTemperatureChart(ByVal minTemperature As Decimal, ByVal maxTemperature As Decimal)

        Dim temperatureHoursDataSet As DataSet = New DataSet
        Dim temperatureHoursTable As DataTable = New DataTable
        temperatureHoursTable.Columns.Add("Temperature", System.Type.GetType("System.Decimal"))
        temperatureHoursTable.Columns.Add("Hours", System.Type.GetType("System.Int32"))
        Dim row As DataRow
        Dim totalHoursDictionary As Dictionary(Of Decimal, Integer) = New Dictionary(Of Decimal, Integer)
        Dim temperatureState As Decimal
        Dim tempratureStateFixed As Decimal
        ' TotalTemperatureHours adds each day's readings into the one dictionary, so afterwards
        ' each key holds the yearly count for that degree.
        For Each month As KeyValuePair(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal))) In _weatherData
            For Each day As KeyValuePair(Of Integer, Dictionary(Of Integer, Decimal)) In month.Value
                Call TotalTemperatureHours(totalHoursDictionary, day.Value)

            Next
        Next
        ' Rows follow the dictionary's insertion order, the order in which each degree was first
        ' seen, not sorted by temperature.
        For Each temp As KeyValuePair(Of Decimal, Integer) In totalHoursDictionary
            row = temperatureHoursTable.NewRow
            row("Temperature") = temp.Key
            row("Hours") = temp.Value

            temperatureHoursTable.Rows.Add(row)
        Next
        temperatureHoursDataSet.Tables.Add(temperatureHoursTable)

        _chart.DataSource = temperatureHoursDataSet
        For setData As Integer = 1 To temperatureHoursDataSet.Tables(0).Columns.Count - 1
            Dim temp As String = temperatureHoursDataSet.Tables(0).Columns(setData).ColumnName
            _chart.Series.Add(temp)
            _chart.Series(temp).ChartType = SeriesChartType.Column
            _chart.Series(temp).XValueMember = temperatureHoursDataSet.Tables(0).Columns(0).ColumnName.ToString   '軸
            _chart.Series(temp).YValueMembers = temp
            _chart.Series(temp).Color = Color.Blue

        Next
        _chart.ChartAreas(0).AxisX.Title = getString("D0066F0030")
        _chart.ChartAreas(0).AxisY.Title = getString("D0066F0032")
        If _isOutput Then
            _chart.ChartAreas(0).AxisX.TitleFont = New Font("Arial", 15, FontStyle.Regular)
            _chart.ChartAreas(0).AxisY.TitleFont = New Font("Arial", 15, FontStyle.Regular)
        End If
        ' The bounds are rounded half away from zero, so 12.5 becomes 13 and -12.5 becomes -13,
        ' and the axis reaches one degree past each.
        tempratureStateFixed = Math.Round(minTemperature, MidpointRounding.AwayFromZero)
        _chart.ChartAreas(0).AxisX.Minimum = Convert.ToDouble(tempratureStateFixed - 1)
        _chart.ChartAreas(0).AxisY.Minimum = 0
        temperatureState = Math.Round(maxTemperature, MidpointRounding.AwayFromZero)
        _chart.ChartAreas(0).AxisX.Maximum = Convert.ToDouble(temperatureState + 1)
        ' The Y top is the largest hour count plus 50, in steps of 50; a peak of 420 hours gives
        ' 470.
        _chart.ChartAreas(0).AxisY.Maximum = CheckMaxValue(totalHoursDictionary) + 50

        ' A span under 30 degrees uses X steps of 3, otherwise 5; bounds -5 and 35 span 40, so 5.
        If temperatureState - tempratureStateFixed < 30 Then
            _chart.ChartAreas(0).AxisX.Interval = 3
        Else
            _chart.ChartAreas(0).AxisX.Interval = 5
        End If

        _chart.ChartAreas(0).AxisY.Interval = 50

        _chart.ChartAreas(0).AxisX.LineWidth = 2
        _chart.ChartAreas(0).AxisY.LineWidth = 2

        _chart.ChartAreas(0).AxisX.MinorGrid.Enabled = False        '補助線非表示
        _chart.ChartAreas(0).AxisY.MinorGrid.Enabled = False        '補助線非表示
        _chart.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash     '補助線色
        _chart.ChartAreas(0).AxisX.MajorGrid.LineColor = Color.Gray
        _chart.ChartAreas(0).AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash     '補助線色
        _chart.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.Gray
        For seriesCnt As Integer = 0 To _chart.Series.Count - 1
            _chart.Series(seriesCnt).Item("EmptyPointValue") = "Zero"
        Next

        ' Removes the legend objects from the chart itself, not only for this view.
        ' SetAnnualOutdoorActiveHours adds one back when none is left; the other routines change
        ' only existing legends, and the legend button then has nothing to toggle.
        _chart.Legends.Clear()
        _chart.DataBind()
        _chart.Titles.Add(New Title(getString("D0066F0027")))
        If _isOutput Then
            _chart.Titles(0).Font = New Font("Arial", 15, FontStyle.Regular)
        End If


    End Sub

    ''' <summary>
    ''' Rounds each reading half away from zero to a whole degree and raises that degree's count,
    ''' adding the key with 1 on first sight. Readings 21.4, 21.5 and 20.6 round to 21, 22 and 21,
    ''' so 21 ends with 2 and 22 with 1.
    ''' </summary>
    Private Sub TotalTemperatureHours(ByRef totalHours As Dictionary(Of Decimal, Integer), ByVal dayTemperature As Dictionary(Of Integer, Decimal))
        Dim temperature As Decimal = 0
        Dim value As Integer = 1

        For Each hourTemperature As KeyValuePair(Of Integer, Decimal) In dayTemperature
            temperature = Math.Round(hourTemperature.Value, MidpointRounding.AwayFromZero)
            If totalHours.ContainsKey(temperature) Then
                value = totalHours(temperature)
                value += 1
                totalHours(temperature) = value
            Else
                totalHours.Add(temperature, 1)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the largest hour count, found by sorting the counts and taking the last. The
    ''' dictionary must not be empty: with no readings in _weatherData the list is empty and index
    ''' Count - 1 throws ArgumentOutOfRangeException.
    ''' </summary>
    Private Function CheckMaxValue(ByVal calResult As Dictionary(Of Decimal, Integer)) As Integer
        Dim maxValue As Integer
        Dim temperatureList As New List(Of Integer)

        temperatureList = calResult.Values.ToList()
        temperatureList.Sort()
        maxValue = temperatureList(temperatureList.Count - 1)
        Return maxValue

    End Function

    ''' <summary>
    ''' Recounts the hours from _weatherData with the dialog's bounds, then stores a standalone
    ''' bitmap copy.
    ''' </summary>
    Public Sub GetTotalTemperatureChart()
        ' Mono difference (GlobalModule.ChartCannotDraw): Mono's Chart neither draws nor saves a
        ' picture; the report's place for it stays blank.
        If ChartCannotDraw Then Return
        _chart.Series.Clear()
        _chart.Titles.Clear()
        _chart.ChartAreas.Clear()
        _chart.ChartAreas.Add(_areaName)
        Call SetTotalTemperatureChart(_minTemperature, _maxTemperature)

        Dim bitmap As Bitmap
        Using memoryStream As New System.IO.MemoryStream()
            _chart.SaveImage(memoryStream, ChartImageFormat.Bmp)
            bitmap = New Bitmap(memoryStream)
        End Using

        _seasonalPowerConsumption.ChartYearlyOutdoorTemperatureBitmap = New Bitmap(bitmap)

    End Sub

    ''' <summary>
    ''' Two bars: annual energy use labeled in kW and annual energy cost labeled in the document's
    ''' currency. The calculation runs only when both stored values are zero, and when CalResult is
    ''' not None the routine returns before a table is built or a series added.
    ''' </summary>
    Private Sub SetAnnualEnergyCost()
        Dim CalResult As CalSPC.ErrorType
        ' Energy use is cut to 2 decimals and cost to the document's currency decimals; 1234.5678
        ' at 2 decimals becomes 1234.56.
        Dim energyUseDecimal As Integer = 2
        Dim energyCostDecimal As Integer = _tubingSystem.document.unitsetting.CurrencyDecimal

        If _annualEnergyCostDataSet.Tables.Count = 0 Then
            If _seasonalPowerConsumption.ResultSPC.AnnualEnergyCost.EnergyUse = 0 _
                    AndAlso _seasonalPowerConsumption.ResultSPC.AnnualEnergyCost.aoj = 0 Then
                CalResult = _calSPC.CalAnnualEnergyCost()
            End If
            If CalResult <> CalSPC.ErrorType.None Then
                Exit Sub
            End If

            Dim row As DataRow
            Dim operationDaysTable As DataTable = New DataTable
            operationDaysTable.Columns.Add("Types", System.Type.GetType("System.String"))
            operationDaysTable.Columns.Add("Energy Cost", System.Type.GetType("System.Decimal"))
            With operationDaysTable
                For setData As Integer = 0 To 1
                    row = .NewRow()
                    Select Case setData
                        Case 0
                            row("Types") = _energyUseName
                            row("Energy Cost") = ToRoundDown(Convert.ToDouble(_seasonalPowerConsumption.ResultSPC.AnnualEnergyCost.EnergyUse), energyUseDecimal)

                        Case 1
                            row("Types") = _energyCostName
                            row("Energy Cost") = ToRoundDown(Convert.ToDouble(_seasonalPowerConsumption.ResultSPC.AnnualEnergyCost.aoj), energyCostDecimal)
                    End Select
                    .Rows.Add(row)
                Next
            End With
            _annualEnergyCostDataSet.Tables.Add(operationDaysTable)
        End If

        ' The same truncated values feed the hand-made points, the axis top and the label tests;
        ' the table only fills the cached DataSet.
        Dim energyUse As Decimal = New Decimal(ToRoundDown(Convert.ToDouble(_seasonalPowerConsumption.ResultSPC.AnnualEnergyCost.EnergyUse), energyUseDecimal))
        Dim energyCost As Decimal = New Decimal(ToRoundDown(Convert.ToDouble(_seasonalPowerConsumption.ResultSPC.AnnualEnergyCost.aoj), energyCostDecimal))
        _chart.DataSource = _annualEnergyCostDataSet

        Dim temp As String = _annualEnergyCostDataSet.Tables(0).Columns(1).ColumnName
        _chart.Series.Add(temp)
        _chart.Series(temp).ChartType = DataVisualization.Charting.SeriesChartType.Column

        ' heatingDataPoint carries energy use and coolingDataPoint energy cost.
        Dim heatingDataPoint As New DataVisualization.Charting.DataPoint()
        Dim heatingValues() As Double = {Convert.ToDouble(energyUse)}
        heatingDataPoint.AxisLabel = _energyUseName
        heatingDataPoint.YValues = heatingValues
        heatingDataPoint.Color = Color.Blue
        _chart.Series(temp).Points.Add(heatingDataPoint)
        Dim coolingDataPoint As New DataVisualization.Charting.DataPoint()
        Dim coolingValues() As Double = {Convert.ToDouble(energyCost)}
        coolingDataPoint.AxisLabel = _energyCostName
        coolingDataPoint.YValues = coolingValues
        coolingDataPoint.Color = Color.Red
        _chart.Series(temp).Points.Add(coolingDataPoint)
        If _isOutput Then
            _chart.ChartAreas(0).AxisY.TitleFont = New Font("Arial", 15, FontStyle.Regular)
        End If
        _chart.ChartAreas(0).AxisY.Minimum = 0
        _chart.ChartAreas(0).AxisX.IsLabelAutoFit = True
        _chart.ChartAreas(0).AxisX.LabelAutoFitStyle = LabelAutoFitStyles.DecreaseFont Or LabelAutoFitStyles.IncreaseFont
        _chart.ChartAreas(0).AxisX.LabelAutoFitMinFontSize = 5
        _chart.ChartAreas(0).AxisX.LabelAutoFitMaxFontSize = 10
        _chart.ChartAreas(0).AxisX.LabelStyle.Interval = 1
        Dim maxValue As Double

        ' The axis top is the larger value plus one step: use 5200.35 and cost 8100 give a maximum
        ' of 8100, which has four digits and exceeds 8000, so the step is 1000 and the top 9100.
        If energyUse > energyCost Then
            maxValue = Convert.ToDouble(energyUse)
        Else
            maxValue = Convert.ToDouble(energyCost)
        End If
        Dim interval As Double = SetAxisYInterval(CDec(maxValue))
        _chart.ChartAreas(0).AxisX.IntervalOffsetType = DataVisualization.Charting.DateTimeIntervalType.Auto
        _chart.ChartAreas(0).AxisY.Interval = interval
        _chart.ChartAreas(0).AxisY.Maximum = maxValue + interval

        _chart.ChartAreas(0).AxisX.LineWidth = 2
        _chart.ChartAreas(0).AxisY.LineWidth = 2

        _chart.ChartAreas(0).AxisX.MinorGrid.Enabled = False        '補助線非表示
        _chart.ChartAreas(0).AxisY.MinorGrid.Enabled = False        '補助線非表示
        _chart.ChartAreas(0).AxisX.MajorGrid.Enabled = False        '補助線非表示
        _chart.ChartAreas(0).AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash     '補助線色
        _chart.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.Gray

        '凡例
        For Each legend As Legend In _chart.Legends
            legend.Enabled = False
        Next

        ' Point 0 gets its own kW label only when energy use is positive; when cost is not
        ' positive the loop stops, otherwise the series label with the currency unit is set. A
        ' point's own Label overrides the series Label, so the kW text stays on point 0, while
        ' with energy use not positive point 0 takes the currency label too.
        For seriesCnt As Integer = 0 To _chart.Series.Count - 1
            _chart.Series(seriesCnt).Item("PointWidth") = "0.5"      '棒の幅
            For temp1 As Integer = 0 To 1
                If temp1 = 0 AndAlso energyUse <= 0 Then
                    Continue For
                ElseIf temp1 = 1 AndAlso energyCost <= 0 Then
                    Exit For
                Else
                    _chart.Series(seriesCnt).LabelBackColor = Color.LightYellow
                    _chart.Series(seriesCnt).LabelBorderColor = Color.Black
                End If
                Select Case temp1
                    Case 0
                        _chart.Series(seriesCnt).Points(temp1).Label = "#VALYkW"
                    Case 1
                        _chart.Series(seriesCnt).Label = "#VALY" & _tubingSystem.Document.UnitSetting.CurrencyUnitText
                End Select
            Next
        Next
        _chart.DataBind()
        _chart.Titles.Add(New Title(_annualEnergyCost))
        If _isOutput Then
            _chart.Titles(0).Font = New Font("Arial", 15, FontStyle.Regular)
        End If
        _legendButton.Visible = False

    End Sub

    ''' <summary>
    ''' Cuts toward zero at iDigits decimals: after scaling by 10^iDigits, positive values are
    ''' floored and others ceiled. 3.14159 at 2 gives floor(314.159)/100 = 3.14; -3.14159 gives
    ''' ceiling(-314.159)/100 = -3.14.
    ''' </summary>
    Private Function ToRoundDown(ByVal dValue As Double, ByVal iDigits As Integer) As Double

        Dim dCoef As Double = System.Math.Pow(10, iDigits)

        Return If(dValue > 0, Math.Floor(dValue * dCoef) / dCoef, Math.Ceiling(dValue * dCoef) / dCoef)

    End Function

    ''' <summary>
    ''' Redraws the annual energy chart and stores a standalone bitmap copy; when the calculation
    ''' does not return None, the image shows the empty reset area.
    ''' </summary>
    Public Sub GetAnnualEnergyCostChart()
        ' Mono difference (GlobalModule.ChartCannotDraw): Mono's Chart neither draws nor saves a
        ' picture; the report's place for it stays blank.
        If ChartCannotDraw Then Return
        _chart.Series.Clear()
        _chart.Titles.Clear()
        _chart.ChartAreas.Clear()
        _chart.ChartAreas.Add(_areaName)
        Call SetAnnualEnergyCost()

        Dim bitmap As Bitmap
        Using memoryStream As New System.IO.MemoryStream()
            _chart.SaveImage(memoryStream, ChartImageFormat.Bmp)
            bitmap = New Bitmap(memoryStream)
        End Using

        _seasonalPowerConsumption.ChartAnnualEnergyCostBitmap = New Bitmap(bitmap)

    End Sub

    ''' <summary>
    ''' Plots, per outdoor temperature, the cooling and heating active hours from
    ''' ResultSPC.AnnualOutdoorActiveHours. CalActiveHours runs whenever the table has not been
    ''' built yet, without checking whether the result already holds data, and takes the weather
    ''' object's AnotherTemperatureData rather than _weatherData.
    ''' </summary>
    Private Sub SetAnnualOutdoorActiveHours()
        If _annualOutdoorActiveHoursDataSet.Tables.Count = 0 Then
            _calSPC.CalActiveHours(_seasonalPowerConsumption.weatherData.AnotherTemperatureData)
            Dim annualOutdoorActiveHoursTable As DataTable = New DataTable
            ' Column order is Temperature, cooling hours, heating hours; the series loop below
            ' chooses chart types by column index, so column 1 is the cooling series and column 2
            ' the heating series.
            annualOutdoorActiveHoursTable.Columns.Add("Temperature", System.Type.GetType("System.Int32"))
            annualOutdoorActiveHoursTable.Columns.Add(_coolingHours, System.Type.GetType("System.Int32"))
            annualOutdoorActiveHoursTable.Columns.Add(_heatingHours, System.Type.GetType("System.Int32"))
            Dim annualOutdoorActiveHours As Dictionary(Of Integer, ResultSPC.OperationDaysDetail) = _seasonalPowerConsumption.ResultSPC.AnnualOutdoorActiveHours
            Dim heatingValue As Integer = Nothing
            Dim coolingValue As Integer = Nothing
            Dim row As DataRow

            For Each ActiveHours As KeyValuePair(Of Integer, ResultSPC.OperationDaysDetail) In annualOutdoorActiveHours
                row = annualOutdoorActiveHoursTable.NewRow
                heatingValue = ActiveHours.Value.Heating
                coolingValue = ActiveHours.Value.Cooling
                row("Temperature") = ActiveHours.Key
                row(_coolingHours) = coolingValue
                row(_heatingHours) = heatingValue
                annualOutdoorActiveHoursTable.Rows.Add(row)
            Next

            ' With no active hours, a single all-zero row is added so the chart still has a point
            ' to bind.
            If annualOutdoorActiveHoursTable.Rows.Count <= 0 Then
                row = annualOutdoorActiveHoursTable.NewRow
                row("Temperature") = 0
                row(_coolingHours) = 0
                row(_heatingHours) = 0
                annualOutdoorActiveHoursTable.Rows.Add(row)
            End If

            _annualOutdoorActiveHoursDataSet.Tables.Add(annualOutdoorActiveHoursTable)
        End If
        _chart.DataSource = _annualOutdoorActiveHoursDataSet

        For setData As Integer = 1 To _annualOutdoorActiveHoursDataSet.Tables(0).Columns.Count - 1
            Dim temp As String = _annualOutdoorActiveHoursDataSet.Tables(0).Columns(setData).ColumnName
            _chart.Series.Add(temp)
            ' Heating hours are plain red columns. Cooling hours are blue RangeColumns, drawn
            ' wider (0.7) when the heating thermo-off value is at least the cooling one, otherwise
            ' 0.5.
            If setData = 2 Then
                _chart.Series(temp).ChartType = SeriesChartType.Column
                _chart.Series(temp).Color = Color.Red
                _chart.Series(temp).Item("PointWidth") = "0.5"      '棒の幅
            ElseIf setData = 1 Then
                _chart.Series(temp).ChartType = SeriesChartType.RangeColumn
                _chart.Series(temp).Color = Color.Blue

                Dim systemKey As Integer = _tubingSystem.Key
                If _dataSPC.HeatingThermoOffValues(systemKey) - _
                    _dataSPC.CoolingThermoOffValues(systemKey) >= 0 Then
                    _chart.Series(temp).Item("PointWidth") = "0.7"      '棒の幅
                Else
                    _chart.Series(temp).Item("PointWidth") = "0.5"      '棒の幅
                End If
            End If
            _chart.Series(temp).XValueMember = _annualOutdoorActiveHoursDataSet.Tables(0).Columns(0).ColumnName.ToString   '軸
            _chart.Series(temp).YValueMembers = temp
        Next

        _chart.ChartAreas(0).AxisY.Title = getString("D0066F0032")
        _chart.ChartAreas(0).AxisX.Title = getString("D0066F0030")

        If _isOutput Then
            _chart.ChartAreas(0).AxisX.TitleFont = New Font("Arial", 15, FontStyle.Regular)
            _chart.ChartAreas(0).AxisY.TitleFont = New Font("Arial", 15, FontStyle.Regular)

        End If

        _chart.ChartAreas(0).AxisY.Minimum = 0

        _chart.ChartAreas(0).AxisX.IsLabelAutoFit = True
        _chart.ChartAreas(0).AxisX.LabelAutoFitStyle = LabelAutoFitStyles.DecreaseFont Or LabelAutoFitStyles.IncreaseFont
        _chart.ChartAreas(0).AxisX.LabelAutoFitMinFontSize = 5
        _chart.ChartAreas(0).AxisX.LabelAutoFitMaxFontSize = 10
        _chart.ChartAreas(0).AxisX.LabelStyle.Interval = 2

        ' Only positive hours count toward the maximum; with none it is 0, SetAxisYInterval(0)
        ' gives 10 and the axis runs 0 to 10.
        Dim maxValue As Decimal = CheckMaxValue()
        Dim interval As Double = SetAxisYInterval(maxValue)
        _chart.ChartAreas(0).AxisX.IntervalOffsetType = DataVisualization.Charting.DateTimeIntervalType.Years
        ' The X step follows the span of the dialog's bounds, as in the capacity chart.
        _chart.ChartAreas(0).AxisX.Interval = SetAxisXInterval()
        _chart.ChartAreas(0).AxisY.Interval = interval
        _chart.ChartAreas(0).AxisY.Maximum = Convert.ToDouble(maxValue) + interval

        _chart.ChartAreas(0).AxisX.LineWidth = 2
        _chart.ChartAreas(0).AxisY.LineWidth = 2

        _chart.ChartAreas(0).AxisX.MinorGrid.Enabled = False        '補助線非表示
        _chart.ChartAreas(0).AxisY.MinorGrid.Enabled = False        '補助線非表示
        _chart.ChartAreas(0).AxisX.MajorGrid.Enabled = False        '補助線非表示
        _chart.ChartAreas(0).AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash     '補助線色
        _chart.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.Gray

        _chart.DataBind()
        _chart.Titles.Add(New Title(_annualOutdoorActiveHours))
        If _isOutput Then
            _chart.Titles(0).Font = New Font("Arial", 15, FontStyle.Regular)
        End If

        '凡例
        If _chart.Legends.Count = 0 Then
            ' A legend is created when none exists, which is the case after the yearly temperature
            ' chart cleared the collection; this chart needs it to tell cooling hours from heating
            ' hours.
            Dim legend As New Legend
            _chart.Legends.Add(legend)
        End If
        For Each legend As Legend In _chart.Legends
            legend.Enabled = True
            legend.Docking = Docking.Bottom
            If _isOutput Then
                legend.Font = New Font("Arial", 10, FontStyle.Regular)
            End If
        Next
        _legendButton.Visible = True

    End Sub


    ''' <summary>
    '''     Max値取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckMaxValue() As Integer
        ' Collects every positive heating and cooling count, sorts them and returns the last; zero
        ' and negative counts are ignored, and with none left it returns 0. Example: heating 0 and
        ' 40, cooling 120 and 0 give the list 40, 120, so 120.
        Dim maxValue As Integer
        Dim temperatureList As New List(Of Integer)

        For Each temp As KeyValuePair(Of Integer, ResultSPC.OperationDaysDetail) In _seasonalPowerConsumption.ResultSPC.AnnualOutdoorActiveHours


            If temp.Value.Heating > 0 Then
                temperatureList.Add(temp.Value.Heating)
            End If
            If temp.Value.Cooling > 0 Then
                temperatureList.Add(temp.Value.Cooling)
            End If
        Next
        temperatureList.Sort()
        If temperatureList.Count > 0 Then
            maxValue = temperatureList(temperatureList.Count - 1)
        Else
            maxValue = 0
        End If
        Return maxValue

    End Function

    ''' <summary>
    ''' Redraws the active hours chart and stores a standalone bitmap copy; the first call runs
    ''' CalActiveHours, later calls reuse the cached table.
    ''' </summary>
    Public Sub GetAnnualOutdoorActiveHoursChart()
        ' Mono difference (GlobalModule.ChartCannotDraw): Mono's Chart neither draws nor saves a
        ' picture; the report's place for it stays blank.
        If ChartCannotDraw Then Return
        _chart.Series.Clear()
        _chart.Titles.Clear()
        _chart.ChartAreas.Clear()
        _chart.ChartAreas.Add(_areaName)

        Call SetAnnualOutdoorActiveHours()

        Dim bitmap As Bitmap
        Using memoryStream As New System.IO.MemoryStream()
            _chart.SaveImage(memoryStream, ChartImageFormat.Bmp)
            bitmap = New Bitmap(memoryStream)
        End Using

        _seasonalPowerConsumption.ChartAnnualOutdoorActiveHoursBitmap = New Bitmap(bitmap)

    End Sub

End Class
