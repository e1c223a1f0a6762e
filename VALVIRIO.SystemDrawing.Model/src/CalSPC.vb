' Computes seasonal power consumption figures for one tubing system from per-day weather data,
' weekday run-time schedules and the electricity-rate settings read in the constructor. The
' constructor pulls this system's ElectricityExpense entry out of the shared
' SeasonalPowerConsumption and orders its block charges by energy charge. Callers set the periods,
' thermo-off temperatures and run times through the properties before calling the calculation
' methods. CalCapacityTrend copies the tubing system into a temporary one, sweeps an outdoor
' design temperature one degree at a time, and pairs the corrected capacity with the building
' load. CalPowerConsumptionTrend walks the weather data day by day over the heating and cooling
' periods and writes monthly and weekly totals into the ResultSPC of the SeasonalPowerConsumption.
Imports VALVIRIO.SystemDrawing.Model.DataSPC
Imports VALVIRIO.SystemDrawing.Model.ElectricityExpense
Imports VALVIRIO.SystemDrawing.Model.ResultSPC

Partial Public Class CalSPC
    ''' <summary>
    ''' Default Data of Caplculate
    ''' </summary>
    Private _heatingD10 As Decimal = 1174649 * 0.000000001
    Private _heatingE10 As Decimal = 19969031 * (-0.000000001)
    ''' <summary>
    ''' Each default coefficient is an integer times a power-of-ten literal. An unsuffixed literal
    ''' such as 0.0001 is a Double, so the product is computed in Double and converted to Decimal on
    ''' assignment; for example, 9295 * 0.0001 gives 0.9295 here.
    ''' </summary>
    Private _heatingF10 As Decimal = 9295 * 0.0001
    Private _heatingG10 As Decimal = 0.0
    Private _heatingH10Morethan6Degrees As Decimal = 16 * 0.0001
    Private _heatingJ10Morethan6Degrees As Decimal = 9904 * 0.0001
    Private _heatingH10_1 As Decimal = 3 * 0.001
    Private _heatingJ10_1 As Decimal = 982 * 0.001
    Private _heatingH10_2 As Decimal = 4 * 0.001
    Private _heatingJ10_2 As Decimal = 976 * 0.001
    Private _heatingK10 As Decimal = 0.0
    Private _heatingL10 As Decimal = 0.0
    Private _heatingM10 As Decimal = 15385 * 0.000001
    Private _heatingN10 As Decimal = 9077 * 0.0001

    ''' <summary>
    ''' A factor written as (-0.000…) makes that coefficient negative; for example, 207086 *
    ''' (-0.000000001) gives -0.000207086 for _coolingD10.
    ''' </summary>
    Private _coolingD10 As Decimal = 207086 * (-0.000000001)
    Private _coolingE10 As Decimal = 18751148 * 0.000000001
    Private _coolingF10 As Decimal = 718 * 0.001
    Private _coolingG10 As Decimal = 4936 * (-0.00000001)
    Private _coolingH10 As Decimal = 198815 * 0.0000001
    Private _coolingJ10 As Decimal = 3646 * 0.0001
    Private _coolingK10 As Decimal = 18281 * (-0.0000000001)
    Private _coolingL10 As Decimal = 68385 * (-0.000000001)
    Private _coolingM10 As Decimal = 99522 * (-0.00000001)
    Private _coolingN10 As Decimal = 11968 * 0.0001

    ''' <summary>
    ''' This is the object passed to the constructor: its ElectricityExpenseData supplies the rate
    ''' settings, and its ResultSPC receives the monthly and weekly totals from
    ''' CalPowerConsumptionTrend.
    ''' </summary>
    Private _seasonalPowerConsumption As SeasonalPowerConsumption = Nothing
    ''' <summary>
    ''' Indexed first by month number and then by day of month; the innermost dictionary for a day
    ''' is handed whole to CalDayActualPowerHeating or CalDayActualPowerCooling.
    ''' CalPowerConsumptionTrend reads _weatherData(month) for every month in a walked range, so
    ''' each of those months must be present or the lookup throws.
    ''' </summary>
    Private _weatherData As Dictionary(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal))) = Nothing
    ''' <summary>
    ''' The expense, rate type, block flag and block settings keep these defaults when
    ''' ElectricityExpenseData has no entry for the system's key.
    ''' </summary>
    Private _electricityExpense As ElectricityExpense = Nothing
    Private _selectRateType As ElectricityExpense.RateChargeType = ElectricityExpense.RateChargeType.UniformRate
    Private _isBlockCharge As Boolean = False
    ''' <summary>
    ''' Block charges keyed by EnergyCharge and added in ascending charge order by the constructor;
    ''' this stays empty unless block rates are applied.
    ''' </summary>
    Private _energyChargeSettings As Dictionary(Of Decimal, BlockCharge) = New Dictionary(Of Decimal, BlockCharge)
    ''' <summary>
    ''' Set value using seasonalPowerConsumption's rateSetting(max only include peak so key TypeToApply's value is max 3) 
    ''' Key:DataSPC.Weekly
    ''' Value.Key:  1:At Capacity
    '''                        2:Up to Capaciy
    '''                        3:Below Capacity 
    '''           Value        :  ElectricityExpense.TypmeToApply
    ''' </summary>
    ''' <remarks></remarks>
    Private _rateSettings As Dictionary(Of DataSPC.Weekly, Dictionary(Of Integer, ElectricityExpense.TypesToApply)) = Nothing

    ''' <summary>
    ''' The thermo-off temperatures bound the CalCapacityTrend sweeps: the heating sweep runs up to
    ''' _heatingThermoOff, and the cooling sweep starts from _coolingThermoOff.
    ''' </summary>
    Private _heatingThermoOff As Decimal = 0.0
    Private _coolingThermoOff As Decimal = 0.0
    ''' <summary>
    ''' When _isUseCoolingSecondPeriod is True, the heating second period is never walked and the
    ''' cooling period supplies the years used to build dates. Otherwise the heating first-period
    ''' start year and the heating second-period end year are used.
    ''' </summary>
    Private _heatingFirstPeriod As DataSPC.Period = Nothing
    Private _heatingSecondPeriod As DataSPC.Period = Nothing
    Private _coolingPeriod As DataSPC.Period = Nothing
    Private _coolingSecondPeriod As DataSPC.Period = Nothing
    Private _isUseCoolingSecondPeriod As Boolean = False
    ''' <summary>
    ''' Run-time settings keyed by weekday. They are passed to CheckWorkingDays once and to the
    ''' daily power calculation for every walked day.
    ''' </summary>
    Private _heatingRunTime As Dictionary(Of DataSPC.Weekly, SetTime) = Nothing
    Private _coolingRunTime As Dictionary(Of DataSPC.Weekly, SetTime) = Nothing
    ''' <summary>
    ''' Assigning Nothing to a Decimal gives 0, so these four values start at zero.
    ''' </summary>
    Private _indoorWBCooling As Decimal = Nothing
    Private _indoorDBHeating As Decimal = Nothing
    Private _designTemperatureHeating As Decimal = Nothing
    Private _designTemperatureCooling As Decimal = Nothing
    Private _isOperateHeating As Dictionary(Of DataSPC.Weekly, Boolean) = Nothing
    Private _isOperateCooling As Dictionary(Of DataSPC.Weekly, Boolean) = Nothing
    ''' <summary>
    ''' These flags let CalPowerConsumptionTrend call CheckWorkingDays at most once per instance for
    ''' each mode.
    ''' </summary>
    Private _isExistOperateHeating As Boolean = False
    Private _isExistOperateCooling As Boolean = False
    Private _correctedCapacityHeating As Decimal = 0.0
    Private _correctedCapacityCooling As Decimal = 0.0
    Private _correctedMaxCapacityHeating As Dictionary(Of Decimal, Decimal) = Nothing   '0:OutDoorNum, 1:Capacity(kW)
    Private _correctedMaxCapacityCooling As Dictionary(Of Decimal, Decimal) = Nothing   '0:OutDoorNum, 1:Capacity(kW)
    Private _nominalCapacity As DecimalValueSet = Nothing
    Private _nominalPower As DecimalValueSet = Nothing
    Private _coefficient As Coefficient = Nothing
    Private _miniCoefficient As MiNiCoefficient = Nothing
    Private _miniHP As MiNiHP = Nothing
    Private _miniType As MiNiOutdoorType = MiNiOutdoorType.HS8E
    Private _minimumLR As Decimal = 0.25 '0.1 = 0.25, 0.2 = 0.5, 0.3 = 0.75, 0.2 over = 1.0
    Private _isUseCooling As Boolean = False
    Private _totalPower As Decimal = 0.0
    Private _outdoorDivisionType As OutdoorDivisionType = OutdoorDivisionType.SMMSe
    Private _errorType As ErrorType = ErrorType.None
    Private _capacityDecimalLength As Integer = 0
    Private _priceDecimalLength As Integer = 0
    ''' <summary>
    ''' The constructor replaces both debug lists with new empty lists as its last step.
    ''' </summary>
    Private _coolDebug As SortedList(Of Decimal, spcDebugData)
    Private _heatDebug As SortedList(Of Decimal, spcDebugData)

    ''' <summary>
    ''' This is the tubing system given to the constructor; CalCapacityTrend works from its own ts
    ''' argument instead.
    ''' </summary>
    Private _ts As TubingSystem = Nothing
    ''' <summary>
    ''' NaN文字
    ''' </summary>
    ''' <remarks></remarks>
    Private _nan As String = "NaN"

    Public Property WeatherData() As Dictionary(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal)))
        Get
            Return _weatherData
        End Get
        Set(ByVal Value As Dictionary(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal))))
            _weatherData = Value
        End Set
    End Property
    Public Property HeatingThermoOff() As Decimal
        Get
            Return _heatingThermoOff
        End Get
        Set(ByVal Value As Decimal)
            _heatingThermoOff = Value
        End Set
    End Property
    Public Property CoolingThermoOff() As Decimal
        Get
            Return _coolingThermoOff
        End Get
        Set(ByVal Value As Decimal)
            _coolingThermoOff = Value
        End Set
    End Property
    Public Property HeatingFirstPeriod() As DataSPC.Period
        Get
            Return _heatingFirstPeriod
        End Get
        Set(ByVal Value As DataSPC.Period)
            _heatingFirstPeriod = Value
        End Set
    End Property
    Public Property HeatingSecondPeriod() As DataSPC.Period
        Get
            Return _heatingSecondPeriod
        End Get
        Set(ByVal Value As DataSPC.Period)
            _heatingSecondPeriod = Value
        End Set
    End Property
    Public Property CoolingPeriod() As DataSPC.Period
        Get
            Return _coolingPeriod
        End Get
        Set(ByVal Value As DataSPC.Period)
            _coolingPeriod = Value
        End Set
    End Property
    Public Property CoolingSecondPeriod() As DataSPC.Period
        Get
            Return _coolingSecondPeriod
        End Get
        Set(ByVal Value As DataSPC.Period)
            _coolingSecondPeriod = Value
        End Set
    End Property
    ''' <summary>
    ''' This flag switches the date years to the cooling period, skips the heating second-period
    ''' walk, and reverses when the open week is written at each period end.
    ''' </summary>
    Public Property IsUseCoolingSecondPeriod() As Boolean
        Get
            Return _isUseCoolingSecondPeriod
        End Get
        Set(ByVal Value As Boolean)
            _isUseCoolingSecondPeriod = Value
        End Set
    End Property
    Public Property HeatingRunTime() As Dictionary(Of DataSPC.Weekly, DataSPC.SetTime)
        Get
            Return _heatingRunTime
        End Get
        Set(ByVal Value As Dictionary(Of DataSPC.Weekly, DataSPC.SetTime))
            _heatingRunTime = Value
        End Set
    End Property
    Public Property CoolingRunTime() As Dictionary(Of DataSPC.Weekly, DataSPC.SetTime)
        Get
            Return _coolingRunTime
        End Get
        Set(ByVal Value As Dictionary(Of DataSPC.Weekly, DataSPC.SetTime))
            _coolingRunTime = Value
        End Set
    End Property
    Public Property IndoorWBCooling() As Decimal
        Get
            Return _indoorWBCooling
        End Get
        Set(ByVal Value As Decimal)
            _indoorWBCooling = Value
        End Set
    End Property
    Public Property IndoorDBHeating() As Decimal
        Get
            Return _indoorDBHeating
        End Get
        Set(ByVal Value As Decimal)
            _indoorDBHeating = Value
        End Set
    End Property
    Public Property DesignTemperatureHeating() As Decimal
        Get
            Return _designTemperatureHeating
        End Get
        Set(ByVal Value As Decimal)
            _designTemperatureHeating = Value
        End Set
    End Property
    Public Property DesignTemperatureCooling() As Decimal
        Get
            Return _designTemperatureCooling
        End Get
        Set(ByVal Value As Decimal)
            _designTemperatureCooling = Value
        End Set
    End Property
    Public Property CorrectedCapacityHeating() As Decimal
        Get
            Return _correctedCapacityHeating
        End Get
        Set(ByVal Value As Decimal)
            _correctedCapacityHeating = Value
        End Set
    End Property
    Public Property CorrectedCapacityCooling() As Decimal
        Get
            Return _correctedCapacityCooling
        End Get
        Set(ByVal Value As Decimal)
            _correctedCapacityCooling = Value
        End Set
    End Property
    Public Property IsUseCooling() As Boolean
        Get
            Return _isUseCooling
        End Get
        Set(ByVal Value As Boolean)
            _isUseCooling = Value
        End Set
    End Property
    Public Property OutdoorUnitDivisionType() As CalSPC.OutdoorDivisionType
        Get
            Return _outdoorDivisionType
        End Get
        Set(ByVal Value As CalSPC.OutdoorDivisionType)
            _outdoorDivisionType = Value
        End Set
    End Property
    Public Property CoolDebug As SortedList(Of Decimal, spcDebugData)
        Get
            Return _coolDebug
        End Get
        Set(value As SortedList(Of Decimal, CalSPC.spcDebugData))
            _coolDebug = value
        End Set
    End Property
    Public Property HeatDebug As SortedList(Of Decimal, spcDebugData)
        Get
            Return _heatDebug
        End Get
        Set(value As SortedList(Of Decimal, CalSPC.spcDebugData))
            _heatDebug = value
        End Set
    End Property

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="seasonalPowerConsumption"></param>
    ''' <remarks></remarks>
    Public Sub New(ByRef seasonalPowerConsumption As SeasonalPowerConsumption, ByVal isInitialize As Boolean, ByVal ts As TubingSystem)
        ' The shared SeasonalPowerConsumption is kept so that the rate lookup below and the later
        ' result writes use the same object.
        _seasonalPowerConsumption = seasonalPowerConsumption
        _isOperateHeating = New Dictionary(Of DataSPC.Weekly, Boolean)
        _isOperateCooling = New Dictionary(Of DataSPC.Weekly, Boolean)
        _nominalCapacity = New DecimalValueSet()
        _nominalPower = New DecimalValueSet()
        _ts = ts

        ' Rate data is looked up by ts.Key. If the dictionary is empty or has no entry for this
        ' system, the expense fields keep their defaults and _rateSettings stays Nothing.
        If _seasonalPowerConsumption.ElectricityExpenseData.Count > 0 Then
            If _seasonalPowerConsumption.ElectricityExpenseData.ContainsKey(ts.Key) Then
                _electricityExpense = _seasonalPowerConsumption.ElectricityExpenseData(ts.Key)
                _selectRateType = _electricityExpense.SelectRateChargeType
                If _electricityExpense.IsBlockRateApplied = True Then
                    _isBlockCharge = True
                End If
                If _isBlockCharge = True Then
                    _energyChargeSettings = New Dictionary(Of Decimal, BlockCharge)
                    Dim chargeDic As Dictionary(Of Decimal, Integer) = New Dictionary(Of Decimal, Integer)
                    ' Block charges are re-keyed by EnergyCharge. Of two blocks with the same
                    ' EnergyCharge, only the one enumerated later is kept.
                    For Each pair As KeyValuePair(Of Integer, BlockCharge) In _electricityExpense.BlockChargeTypes
                        chargeDic(pair.Value.EnergyCharge) = pair.Key
                    Next
                    If chargeDic.Count > 0 Then
                        ' Sorting the distinct EnergyCharge values orders the additions. For
                        ' example, blocks 1→charge 20 and 2→charge 15 are added as key 15 (block
                        ' 2) and then key 20 (block 1).
                        Dim sortedKeyList As List(Of Decimal) = chargeDic.Keys.ToList()
                        sortedKeyList.Sort()
                        Dim blockDicKey As Integer = Nothing
                        For Each key As Decimal In sortedKeyList
                            blockDicKey = chargeDic(key)
                            _energyChargeSettings.Add(key, _electricityExpense.BlockChargeTypes(blockDicKey))
                        Next
                    End If
                End If

                ' _rateSettings ends up holding the expense's RateSetting value, keyed by weekday
                ' as the field's summary describes.
                _rateSettings = New Dictionary(Of DataSPC.Weekly, Dictionary(Of Integer, TypesToApply))
                _rateSettings = _electricityExpense.RateSetting
            End If
        End If

        ' InitializeData runs only when the caller asks for it, and it runs before the debug lists
        ' below are created.
        If isInitialize Then
            InitializeData(ts)
        End If
        ' Because these are assigned last, each new instance finishes construction with empty
        ' debug lists whatever happened earlier in the constructor.
        _coolDebug = New SortedList(Of Decimal, spcDebugData)
        _heatDebug = New SortedList(Of Decimal, spcDebugData)
    End Sub

    ''' <summary>
    ''' Caluculate Capacity Trend
    ''' </summary>
    ''' <param name="isHeating"></param>
    ''' <returns></returns>
    ''' Heating : Thermo Off temperature ~ 1 degree lower than the outdoor design temperature
    ''' Cooling : Thermo Off temperature ~ 1 degree higher than the outdoor design temperature
    ''' <remarks></remarks>
    Public Function CalCapacityTrend(ByVal isHeating As Boolean, ByVal ts As TubingSystem, _
                                     Optional minTemperature As Decimal = 0.0D, Optional maxTemperature As Decimal = 0.0D) _
                                     As Dictionary(Of Decimal, CapacityTrend)
        ' The result is keyed by the outdoor temperature of each sweep step.
        Dim result As Dictionary(Of Decimal, CapacityTrend) = New Dictionary(Of Decimal, CapacityTrend)
        Dim tmpCapacityTrend As CapacityTrend
        ' doc is taken from ts before the temporary system exists, and the temporary system is
        ' later removed from this document's TubingSystems.
        Dim doc As Document = ts.Document
        Dim tmpTs As TubingSystem = Nothing

        ' CustomSdoRoot is shared state that is in effect while the collection adds a new system.
        ' It is therefore built from ts's page root just before Add and cleared right after, while
        ' NowShowProperty stays True until cleanup.
        TubingSystem.CustomSdoRoot = TubingSystem.CreateSdoRoot(ts.SdoPage.Root)
        Document.NowShowProperty = True
        tmpTs = ts.OwnerCollection.Add()

        TubingSystem.CustomSdoRoot = Nothing
        ' The temporary system is filled from ts, and the sweep changes only tmpTs's outdoor
        ' design condition, never ts's.
        Call tmpTs.Import(ts, False, True, True)

        If isHeating = True Then
            ' A Decimal For loop steps by 1 from minTemperature. For example, -3 up to a
            ' thermo-off of 2 gives keys -3, -2, -1, 0, 1 and 2, while -2.5 up to 1 gives -2.5,
            ' -1.5, -0.5 and 0.5. With the default minTemperature of 0 and a negative thermo-off,
            ' no rows are produced.
            For i As Decimal = minTemperature To _heatingThermoOff
                tmpCapacityTrend = New CapacityTrend
                ' Capacity is recalculated at wet-bulb temperature i, and CalBuildingLoad is
                ' called with the same i, so both values in a row share one temperature.
                tmpTs.OuterDesignCondition.WB.Heating = i
                tmpTs.Calculation()
                tmpCapacityTrend.SystemCapacity = tmpTs.CorrectedOUCapacityHeat
                tmpCapacityTrend.BuildingLoad = Me.CalBuildingLoad(i, True)
                result.Add(i, tmpCapacityTrend)
            Next
        Else
            ' The cooling sweep sets the dry-bulb temperature from _coolingThermoOff up to
            ' maxTemperature. The default maxTemperature of 0 yields no rows when the thermo-off
            ' temperature is above 0.
            For i As Decimal = _coolingThermoOff To maxTemperature
                tmpTs.OuterDesignCondition.DB.Cooling = i
                tmpTs.Calculation()
                tmpCapacityTrend.SystemCapacity = tmpTs.CorrectedOUCapacityCool
                tmpCapacityTrend.BuildingLoad = Me.CalBuildingLoad(i, False)
                result.Add(i, tmpCapacityTrend)
            Next
        End If
        ' Cleanup removes the temporary system from the document and disposes it, and only then
        ' turns NowShowProperty back off.
        If tmpTs IsNot Nothing Then
            doc.TubingSystems.Remove(tmpTs)
            tmpTs.Dispose()
            tmpTs = Nothing
        End If
        Document.NowShowProperty = False
        Return result
    End Function

    ''' <summary>
    ''' Calculate Power Consumption Trend
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalPowerConsumptionTrend() As ErrorType
        ' _errorType is reset here, and whatever it holds at the end is what this method returns.
        _errorType = ErrorType.None
        Dim heatingMonthlyItems As Dictionary(Of Integer, Decimal) = New Dictionary(Of Integer, Decimal)
        Dim coolingMonthlyItems As Dictionary(Of Integer, Decimal) = New Dictionary(Of Integer, Decimal)
        Dim heatingWeeklyItems As Dictionary(Of Integer, Decimal) = New Dictionary(Of Integer, Decimal)
        Dim coolingWeeklyItems As Dictionary(Of Integer, Decimal) = New Dictionary(Of Integer, Decimal)
        ' This method calls CheckWorkingDays for a mode only while that mode's flag is False, and
        ' it sets the flag afterwards so repeated calls skip the check.
        If _isExistOperateHeating = False Then
            CheckWorkingDays(_heatingRunTime, True)
            _isExistOperateHeating = True
        End If
        If _isExistOperateCooling = False Then
            CheckWorkingDays(_coolingRunTime, False)
            _isExistOperateCooling = True
        End If

        '' target month
        Dim targetHeatingFirstMonth As List(Of Integer) = New List(Of Integer)
        Dim targetHeatingSecondMonth As List(Of Integer) = New List(Of Integer)
        ' CheckTargetMonth fills the month list for a period. The loops below read the first and
        ' last elements, so every list used must be non-empty. After sorting, a loop covers every
        ' month number between the smallest and the largest; for example, [11, 12, 1, 2] sorts to
        ' [1, 2, 11, 12] and covers months 1 through 12.
        CheckTargetMonth(targetHeatingFirstMonth, _heatingFirstPeriod)
        If _isUseCoolingSecondPeriod = False Then
            CheckTargetMonth(targetHeatingSecondMonth, _heatingSecondPeriod)
        End If
        targetHeatingFirstMonth.Sort()
        targetHeatingSecondMonth.Sort()

        '''' date
        Dim monthlyData As Dictionary(Of Integer, Dictionary(Of Integer, Decimal)) = New Dictionary(Of Integer, Dictionary(Of Integer, Decimal))

        Dim isSetStartDay As Boolean = False
        Dim isSetEndDay As Boolean = False
        Dim dtmp As Date = Nothing
        Dim dpcp As Decimal = 0.0
        Dim mapcp As Decimal = 0.0
        Dim wapcp As Decimal = 0.0
        ' iweek is the week whose total is building up in wapcp, and mapcp is the running month
        ' total. Because iweek starts at 1, a first counted day in a later week writes a 0 entry
        ' for week 1 when that day is reached.
        Dim iweek As Integer = 1
        Dim iweeknum As Integer = 0

        ' When the two years differ, January dates use the end year and every other month uses the
        ' start year. For example, start year Y and end year Y+1 put January days in Y+1 and
        ' December days in Y.
        Dim yearTitlestr As String = _heatingFirstPeriod.StartDate.Year.ToString()
        Dim yearTitleeendstr As String = _heatingSecondPeriod.EndDate.Year.ToString()

        If _isUseCoolingSecondPeriod Then
            yearTitlestr = _coolingPeriod.StartDate.Year.ToString()
            yearTitleeendstr = _coolingPeriod.EndDate.Year.ToString()
        End If

        Dim isDiffYear As Boolean = False
        If Not yearTitlestr.Equals(yearTitleeendstr) Then
            isDiffYear = True
        End If

        Dim yearstr As String


        ' The first heating period is walked month by month. The start check compares only the day
        ' number, so accumulation begins at the first enumerated day of the first walked month
        ' that equals StartDate.Day. If that month has no such day, the search carries on into the
        ' following months.
        For i As Integer = targetHeatingFirstMonth(0) To targetHeatingFirstMonth(targetHeatingFirstMonth.Count - 1)
            monthlyData = _weatherData(i)
            If isDiffYear AndAlso i = 1 Then
                yearstr = yearTitleeendstr
            Else
                yearstr = yearTitlestr
            End If

            For Each pair As KeyValuePair(Of Integer, Dictionary(Of Integer, Decimal)) In monthlyData
                If isSetStartDay = False Then
                    If Not _heatingFirstPeriod.StartDate.Day = pair.Key Then
                        Continue For
                    Else
                        isSetStartDay = True
                    End If
                End If

                ' The date text is year/month/day, so year Y, month 3 and day 7 give "Y/3/7",
                ' which is parsed under the current culture.
                dtmp = Date.Parse(yearstr + "/" + i.ToString + "/" + pair.Key.ToString)
                dpcp = CalDayActualPowerHeating(dtmp, pair.Value, _heatingRunTime)
                mapcp = mapcp + dpcp
                ' With the FirstDay rule and Monday as the first day, week 1 is the week that
                ' holds 1 January, and each new week begins on a Monday. A leap year that starts
                ' on a Sunday reaches week 54 on 31 December, which is why weeks 1 to 54 are
                ' written out below.
                iweeknum = Globalization.DateTimeFormatInfo.CurrentInfo.Calendar.GetWeekOfYear(dtmp, System.Globalization.CalendarWeekRule.FirstDay, DayOfWeek.Monday)
                ' When the week changes, the finished week's total is written under its number and
                ' wapcp restarts with today's value. The current week is written only when a later
                ' week begins or a period end writes it.
                If iweek = iweeknum Then
                    wapcp = wapcp + dpcp
                Else
                    heatingWeeklyItems.Add(iweek, (wapcp))
                    wapcp = dpcp
                    iweek = iweeknum
                End If

                ' The end check needs both the month and the day. When the heating second period
                ' follows, the open week stays in iweek and wapcp and carries into that period.
                ' With a cooling second period, the open week is written here because no more
                ' heating days are walked.
                If _heatingFirstPeriod.EndDate.Month = i AndAlso _heatingFirstPeriod.EndDate.Day = pair.Key Then
                    isSetEndDay = True
                    If _isUseCoolingSecondPeriod = False Then
                        Exit For
                    Else
                        heatingWeeklyItems.Add(iweek, (wapcp))
                        Exit For
                    End If
                End If
            Next

            ' A month's total is stored only after accumulation has started; mapcp is then reset
            ' for the next month.
            If isSetStartDay = True Then
                If heatingMonthlyItems.ContainsKey(i) = False Then
                    heatingMonthlyItems.Add(i, mapcp)
                End If
                mapcp = 0.0
            End If
            If isSetEndDay = True Then
                Exit For
            End If

        Next

        ' Only the start and end flags are cleared. iweek and wapcp carry over, so the last week
        ' of the first period is written once the second period reaches a new week.
        isSetStartDay = False
        isSetEndDay = False

        If _isUseCoolingSecondPeriod = False Then

            ' The second heating period follows the same start-day, end-day and weekly rules as
            ' the first.
            For i As Integer = targetHeatingSecondMonth(0) To targetHeatingSecondMonth(targetHeatingSecondMonth.Count - 1)
                monthlyData = _weatherData(i)
                If isDiffYear AndAlso i = 1 Then
                    yearstr = yearTitleeendstr
                Else
                    yearstr = yearTitlestr
                End If

                For Each pair As KeyValuePair(Of Integer, Dictionary(Of Integer, Decimal)) In monthlyData
                    If isSetStartDay = False Then
                        If Not _heatingSecondPeriod.StartDate.Day = pair.Key Then
                            Continue For
                        Else
                            isSetStartDay = True
                        End If
                    End If

                    dtmp = Date.Parse(yearstr + "/" + i.ToString + "/" + pair.Key.ToString)
                    dpcp = CalDayActualPowerHeating(dtmp, pair.Value, _heatingRunTime)
                    mapcp = mapcp + dpcp
                    iweeknum = Globalization.DateTimeFormatInfo.CurrentInfo.Calendar.GetWeekOfYear(dtmp, System.Globalization.CalendarWeekRule.FirstDay, DayOfWeek.Monday)
                    If iweek = iweeknum Then
                        wapcp = wapcp + dpcp
                    Else
                        heatingWeeklyItems.Add(iweek, (wapcp))
                        wapcp = dpcp
                        iweek = iweeknum
                    End If

                    If _heatingSecondPeriod.EndDate.Month = i AndAlso _heatingSecondPeriod.EndDate.Day = pair.Key Then
                        ' The period end writes the open week because no later heating day will
                        ' write it.
                        heatingWeeklyItems.Add(iweek, (wapcp))

                        isSetEndDay = True
                        Exit For
                    End If
                Next

                ' A month that both heating periods touch gets the two partial sums added; for
                ' example, 120 from the end of the first period plus 80 from the start of the
                ' second gives 200.
                If isSetStartDay = True Then
                    If heatingMonthlyItems.ContainsKey(i) = False Then
                        heatingMonthlyItems.Add(i, mapcp)
                    Else
                        heatingMonthlyItems(i) = heatingMonthlyItems(i) + mapcp
                    End If
                    mapcp = 0.0
                End If
                If isSetEndDay = True Then
                    Exit For
                End If
            Next
        End If

        Dim targetCoolingFirstMonth As List(Of Integer) = New List(Of Integer)
        Dim targetCoolingSecondMonth As List(Of Integer) = New List(Of Integer)
        ' Cooling is walked only when _isUseCooling is True; otherwise every month and week is
        ' written with 0 for cooling.
        If _isUseCooling = True Then
            CheckTargetMonth(targetCoolingFirstMonth, _coolingPeriod)
            ' The week tracker restarts so that cooling weeks are summed apart from heating weeks;
            ' mapcp is already 0 after the last heating month.
            iweek = 1
            wapcp = 0.0

            isSetStartDay = False
            isSetEndDay = False
            For i As Integer = targetCoolingFirstMonth(0) To targetCoolingFirstMonth(targetCoolingFirstMonth.Count - 1)
                monthlyData = _weatherData(i)
                If isDiffYear AndAlso i = 1 Then
                    yearstr = yearTitleeendstr
                Else
                    yearstr = yearTitlestr
                End If

                For Each pair As KeyValuePair(Of Integer, Dictionary(Of Integer, Decimal)) In monthlyData
                    If isSetStartDay = False Then
                        If Not _coolingPeriod.StartDate.Day = pair.Key Then
                            Continue For
                        Else
                            isSetStartDay = True
                        End If
                    End If

                    dtmp = Date.Parse(yearstr + "/" + i.ToString + "/" + pair.Key.ToString)
                    dpcp = CalDayActualPowerCooling(dtmp, pair.Value, _coolingRunTime)
                    mapcp = mapcp + dpcp
                    iweeknum = Globalization.DateTimeFormatInfo.CurrentInfo.Calendar.GetWeekOfYear(dtmp, System.Globalization.CalendarWeekRule.FirstDay, DayOfWeek.Monday)
                    If iweek = iweeknum Then
                        wapcp = wapcp + dpcp
                    Else
                        coolingWeeklyItems.Add(iweek, (wapcp))
                        wapcp = dpcp
                        iweek = iweeknum
                    End If

                    ' The week writing here is the reverse of heating: without a cooling second
                    ' period the open week is written now, and with one it carries into that
                    ' period.
                    If _coolingPeriod.EndDate.Month = i AndAlso _coolingPeriod.EndDate.Day = pair.Key Then
                        If _isUseCoolingSecondPeriod = False Then
                            coolingWeeklyItems.Add(iweek, (wapcp))
                        End If
                        isSetEndDay = True
                        Exit For
                    End If
                Next

                If isSetStartDay = True Then
                    ' Add is used directly here because the first cooling period is the first to
                    ' write coolingMonthlyItems and each month is visited only once.
                    coolingMonthlyItems.Add(i, mapcp)
                    mapcp = 0.0
                End If
                If isSetEndDay = True Then
                    Exit For
                End If
            Next

            ' The second cooling period uses the same week tracker, which continues from the first
            ' cooling period.
            If _isUseCoolingSecondPeriod = True Then
                CheckTargetMonth(targetCoolingSecondMonth, _coolingSecondPeriod)
                isSetStartDay = False
                isSetEndDay = False
                For i As Integer = targetCoolingSecondMonth(0) To targetCoolingSecondMonth(targetCoolingSecondMonth.Count - 1)
                    monthlyData = _weatherData(i)
                    If isDiffYear AndAlso i = 1 Then
                        yearstr = yearTitleeendstr
                    Else
                        yearstr = yearTitlestr
                    End If

                    For Each pair As KeyValuePair(Of Integer, Dictionary(Of Integer, Decimal)) In monthlyData
                        If isSetStartDay = False Then
                            If Not _coolingSecondPeriod.StartDate.Day = pair.Key Then
                                Continue For
                            Else
                                isSetStartDay = True
                            End If
                        End If

                        dtmp = Date.Parse(yearstr + "/" + i.ToString + "/" + pair.Key.ToString)
                        dpcp = CalDayActualPowerCooling(dtmp, pair.Value, _coolingRunTime)
                        mapcp = mapcp + dpcp
                        iweeknum = Globalization.DateTimeFormatInfo.CurrentInfo.Calendar.GetWeekOfYear(dtmp, System.Globalization.CalendarWeekRule.FirstDay, DayOfWeek.Monday)
                        If iweek = iweeknum Then
                            wapcp = wapcp + dpcp
                        Else
                            coolingWeeklyItems.Add(iweek, (wapcp))
                            wapcp = dpcp
                            iweek = iweeknum
                        End If

                        If _coolingSecondPeriod.EndDate.Month = i AndAlso _coolingSecondPeriod.EndDate.Day = pair.Key Then
                            coolingWeeklyItems.Add(iweek, (wapcp))
                            isSetEndDay = True
                            Exit For
                        End If
                    Next

                    ' A month that both cooling periods touch gets the two partial sums added, in
                    ' the same way as for heating.
                    If isSetStartDay = True Then
                        If Not coolingMonthlyItems.ContainsKey(i) Then
                            coolingMonthlyItems.Add(i, mapcp)
                        Else
                            coolingMonthlyItems(i) = coolingMonthlyItems(i) + mapcp
                        End If
                        mapcp = 0.0
                    End If
                    If isSetEndDay = True Then
                        Exit For
                    End If
                Next
            End If
        End If

        ' Months 1 to 12 are each written with a heating and a cooling figure, using 0 where a
        ' month accumulated nothing.
        For num As Integer = 1 To 12
            Dim annualdata As ResultSPC.AnnualData = Nothing
            If heatingMonthlyItems.ContainsKey(num) Then

                annualdata.Heating = heatingMonthlyItems(num)
            Else
                annualdata.Heating = 0.0
            End If
            If coolingMonthlyItems.ContainsKey(num) Then
                annualdata.Cooling = coolingMonthlyItems(num)
            Else
                annualdata.Cooling = 0.0
            End If
            _seasonalPowerConsumption.ResultSPC.MonthlyPowerConsumption.Add(num, annualdata)
        Next
        ' Weeks 1 to 54 cover every week number that GetWeekOfYear can return under the rule
        ' above, and weeks with no accumulated power get 0.
        For num As Integer = 1 To 54
            Dim annualdata As ResultSPC.AnnualData = Nothing
            If heatingWeeklyItems.ContainsKey(num) Then
                annualdata.Heating = heatingWeeklyItems(num)
            Else
                annualdata.Heating = 0.0
            End If
            If coolingWeeklyItems.ContainsKey(num) Then
                annualdata.Cooling = coolingWeeklyItems(num)
            Else
                annualdata.Cooling = 0.0
            End If
            _seasonalPowerConsumption.ResultSPC.WeeklyPowerConsumption.Add(num, annualdata)
        Next
        ' The caller receives the error state left when both walks and the result writes finish.
        Return _errorType
    End Function

End Class
