' Estimates the power an outdoor unit draws and what that power costs, hour by hour, and derives a
' design-point power input for reports. InitializeData copies per-city schedules, weather and
' design conditions from a TubingSystem into shared fields, and it must run before the day-level
' methods. Those day-level methods take the hours that a weekday's run schedule enables and feed
' each hourly outdoor temperature to CalActualPowerHeating or CalActualPowerCooling. They then
' either total the power, keeping a debug tally, or price it through GetTypeRate or
' GetBlockCharge. Block pricing carries the running consumption in _totalPower across calls, so
' the order in which days are priced changes the result.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class CalSPC
#Region "Fields"
#End Region

#Region "Initialize"
    ''' <summary>
    ''' Initilize data
    ''' </summary>
    ''' <param name="ts"></param>
    ''' <remarks></remarks>
    Private Sub InitializeData(ts As TubingSystem)
        ' Saves the caller's culture so that the Finally block can put it back after the lookups
        ' below run under ja-JP, whether the method returns normally, returns early or throws.
        Dim current = System.Globalization.CultureInfo.CurrentCulture
        System.Globalization.CultureInfo.CurrentCulture = New System.Globalization.CultureInfo("ja-JP")

        Try
            ' Every per-city lookup below indexes DataSPC by the tubing system's Key. A key
            ' missing from any of these dictionaries throws KeyNotFoundException before the
            ' remaining fields are set.
            Dim data = _seasonalPowerConsumption.DataSPC

            Dim selectedCityKey = ts.Key
            Dim fou = ts.GetTypicalFixedOutdoorUnit()
            Dim fsd = ts.SystemDivision

            ' Without a system division nothing is loaded. All fields keep their earlier values,
            ' and _outdoorDivisionType is not updated.
            If fsd Is Nothing Then
                Return
            End If

            Dim country = data.CountryList(selectedCityKey)
            Dim city = data.CityList(selectedCityKey)

            ' Weather is resolved from the country and city names that the key maps to, not from
            ' the key itself.
            _weatherData = _seasonalPowerConsumption.WeatherData.GetWeatherData(country, city)
            _heatingThermoOff = data.HeatingThermoOffValues(selectedCityKey)
            _coolingThermoOff = data.CoolingThermoOffValues(selectedCityKey)
            _heatingFirstPeriod = data.FirstHeatingPeriod(selectedCityKey)
            _heatingSecondPeriod = data.SecondHeatingPeriod(selectedCityKey)
            _coolingPeriod = data.CoolingPeriod(selectedCityKey)
            _coolingSecondPeriod = data.SecondCoolingPeriod(selectedCityKey)
            _isUseCoolingSecondPeriod = data.UseSecondCoolingPeriod(selectedCityKey)
            _heatingRunTime = data.HeatingRunTimes(selectedCityKey)
            _coolingRunTime = data.CoolingRunTimes(selectedCityKey)
            _indoorWBCooling = ts.InnerDesignCondition.WB.Cooling
            _indoorDBHeating = ts.InnerDesignCondition.DB.Heating
            ' The heating design temperature is taken from the outer condition's WB side, while
            ' the cooling one comes from its DB side.
            _designTemperatureHeating = ts.OuterDesignCondition.WB.Heating
            _designTemperatureCooling = ts.OuterDesignCondition.DB.Cooling
            _isUseCooling = data.UseCoolingSetting(selectedCityKey)
            _correctedCapacityHeating = ts.CorrectedOUCapacityHeat
            _correctedCapacityCooling = ts.CorrectedOUCapacityCool

            ' Called only after all the per-city values and corrected capacities above are stored,
            ' and before the division type below is chosen.
            CalCorrectedMaximumCapacity(ts)
            SetNominalData(fou)

            'Check outdoor unit type
            Select Case fsd.SystemCategoryKey
                ' Categories not listed leave _outdoorDivisionType as it was. No case here sets
                ' Sideblow, although the power methods test for it.
                Case SystemTypeKeys.SMMS_e
                    _outdoorDivisionType = OutdoorDivisionType.SMMSe

                Case SystemTypeKeys.SHRM_5_Model, SystemTypeKeys.SHRM_8_Model
                    _outdoorDivisionType = OutdoorDivisionType.SHRMe

                Case SystemTypeKeys.MiNi_SMMS_e, SystemTypeKeys.XCT_Mini2FAN
                    _outdoorDivisionType = OutdoorDivisionType.MiNiSMMSe
            End Select
        Finally

            System.Globalization.CultureInfo.CurrentCulture = current
        End Try
    End Sub

    ''' <summary>
    ''' Adds each month from the period's start month through its end month, inclusive, skipping
    ''' months already present, so repeated calls build up a set. When the end month is numerically
    ''' before the start month, the loop runs zero times and adds nothing.
    ''' </summary>
    Private Sub CheckTargetMonth(ByRef monthList As List(Of Integer), period As DataSPC.Period)
        Dim startMonth = period.StartDate.Month
        Dim endMonth = period.EndDate.Month

        For i As Integer = startMonth To endMonth
            If Not monthList.Contains(i) Then
                monthList.Add(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns the 24 hourly flags of a SetTime into the list of enabled hours 0–23, in ascending
    ''' order. With no flag set, it returns an empty list.
    ''' </summary>
    Private Function CheckTargetTime(setTime As DataSPC.SetTime) As List(Of Integer)
        Dim targetList As New List(Of Integer)

        '0:00 ~ 0:59
        If setTime.Zero Then
            targetList.Add(0)
        End If

        '1:00 ~ 1:59
        If setTime.One Then
            targetList.Add(1)
        End If

        '2:00 ~ 2:59
        If setTime.Two Then
            targetList.Add(2)
        End If

        '3:00 ~ 3:59
        If setTime.Three Then
            targetList.Add(3)
        End If

        '4:00 ~ 4:59
        If setTime.Four Then
            targetList.Add(4)
        End If

        '5:00 ~ 5:59
        If setTime.Five Then
            targetList.Add(5)
        End If

        '6:00 ~ 6:59
        If setTime.Six Then
            targetList.Add(6)
        End If

        '7:00 ~ 7:59
        If setTime.Seven Then
            targetList.Add(7)
        End If

        '8:00 ~ 8:59
        If setTime.Eight Then
            targetList.Add(8)
        End If

        '9:00 ~ 9:59
        If setTime.Nine Then
            targetList.Add(9)
        End If

        '10:00 ~ 10:59
        If setTime.Ten Then
            targetList.Add(10)
        End If

        '11:00 ~ 11:59
        If setTime.Eleven Then
            targetList.Add(11)
        End If

        '12:00 ~ 12:59
        If setTime.Twelve Then
            targetList.Add(12)
        End If

        '13:00 ~ 13:59
        If setTime.Thirteen Then
            targetList.Add(13)
        End If

        '14:00 ~ 14:59
        If setTime.Fourteen Then
            targetList.Add(14)
        End If

        '15:00 ~ 15:59
        If setTime.Fifteen Then
            targetList.Add(15)
        End If

        '16:00 ~ 16:59
        If setTime.Sixteen Then
            targetList.Add(16)
        End If

        '17:00 ~ 17:59
        If setTime.Seventeen Then
            targetList.Add(17)
        End If

        '18:00 ~ 18:59
        If setTime.Eighteen Then
            targetList.Add(18)
        End If

        '19:00 ~ 19:59
        If setTime.Nineteen Then
            targetList.Add(19)
        End If

        '20:00 ~ 20:59
        If setTime.Twenty Then
            targetList.Add(20)
        End If

        '21:00 ~ 21:59
        If setTime.TwentyOne Then
            targetList.Add(21)
        End If

        '22:00 ~ 22:59
        If setTime.TwentyTwo Then
            targetList.Add(22)
        End If

        '23:00 ~ 23:59
        If setTime.TwentyThree Then
            targetList.Add(23)
        End If

        Return targetList
    End Function

#End Region

#Region "Calculation"

    ''' <summary>
    ''' Sums CalActualPowerHeating over the enabled hours of targetDate's weekday. It returns 0 when
    ''' heating is off that weekday. Hours with no entry in weatherData are skipped, and
    ''' heatingRunTimes must contain the weekday or the lookup throws.
    ''' </summary>
    Private Function CalDayActualPowerHeating(targetDate As Date, weatherData As Dictionary(Of Integer, Decimal), heatingRunTimes As Dictionary(Of DataSPC.Weekly, DataSPC.SetTime)) As Decimal
        Dim total = 0D
        Dim power = 0D

        Dim targetDay = GetWeek(targetDate.DayOfWeek)
        Dim timeList As List(Of Integer) = New List(Of Integer)
        If _isOperateHeating(targetDay) Then
            timeList = CheckTargetTime(heatingRunTimes(targetDay))

            For Each time In timeList
                If weatherData.ContainsKey(time) Then
                    Dim debugStruct = New spcDebugData
                    debugStruct.title = "HEATING"
                    ' When the temperature has no corrected-capacity entry, the callee returns 0
                    ' and replaces debugStruct with a fresh instance. The title assigned above is
                    ' then gone, so the check below leaves that hour out of the tally.
                    power = CalActualPowerHeating(weatherData(time), debugStruct)

                    total += power

                    If debugStruct.title IsNot Nothing Then
                        ' The debug tally is keyed by outdoor dry-bulb temperature. Each key keeps
                        ' the latest hour's values, and n counts how many hours hit that
                        ' temperature across all days processed.
                        If _heatDebug.ContainsKey(debugStruct.t_o) Then
                            debugStruct.n = (_heatDebug(debugStruct.t_o).n + 1)
                            _heatDebug(debugStruct.t_o) = debugStruct
                        Else
                            debugStruct.n = 1
                            _heatDebug.Add(debugStruct.t_o, debugStruct)
                        End If
                    End If
                End If
            Next
        End If

        Return total
    End Function

    ''' <summary>
    ''' Prices each enabled heating hour of the day and returns the summed cost. The debugStruct
    ''' passed down has no title, so the callee fills no debug fields and _heatDebug is not touched.
    ''' </summary>
    Private Function CalDayEnergyCostHeating(targetDate As Date, weatherData As Dictionary(Of Integer, Decimal), heatingRunTimes As Dictionary(Of DataSPC.Weekly, DataSPC.SetTime)) As Decimal
        Dim total = 0D
        Dim power = 0D
        Dim cost = 0D

        Dim typesToApply As ElectricityExpense.TypesToApply
        Dim typeRate = 0D

        Dim rateSettings As New Dictionary(Of Integer, ElectricityExpense.TypesToApply)
        Dim targetDay = GetWeek(targetDate.DayOfWeek)
        Dim timeList As New List(Of Integer)
        If _isOperateHeating(targetDay) Then
            rateSettings = _rateSettings(targetDay)
            timeList = CheckTargetTime(heatingRunTimes(targetDay))

            For Each time In timeList
                If weatherData.ContainsKey(time) Then

                    Dim temp = weatherData(time)

                    Dim debugStruct = New spcDebugData
                    power = CalActualPowerHeating(temp, debugStruct)

                    ' _rateSettings must hold a rate type for every enabled hour of the weekday,
                    ' or this indexer throws.
                    typesToApply = rateSettings(time)

                    ' GetBlockCharge prices the hour against _totalPower as it stood before this
                    ' hour, so the cost must be taken before the power is added. Swapping the two
                    ' lines would count the hour's power twice.
                    If _isBlockCharge Then
                        cost = GetBlockCharge(power, typesToApply)
                        _totalPower += power
                    Else
                        ' Flat pricing does not add to _totalPower, so the running consumption
                        ' only grows while block charging is selected.
                        typeRate = GetTypeRate(typesToApply)
                        cost = power * typeRate
                    End If

                    total += cost
                End If
            Next
        End If

        Return total
    End Function

    ''' <summary>
    ''' Cooling counterpart of CalDayActualPowerHeating. It uses _isOperateCooling, the cooling
    ''' schedule and _coolDebug, and skips and tallies hours in the same way.
    ''' </summary>
    Private Function CalDayActualPowerCooling(targetDate As Date, weatherData As Dictionary(Of Integer, Decimal), coolingRunTimes As Dictionary(Of DataSPC.Weekly, DataSPC.SetTime)) As Decimal
        Dim total = 0D
        Dim power = 0D

        Dim targetDay = GetWeek(targetDate.DayOfWeek)
        Dim timeList As New List(Of Integer)
        If _isOperateCooling(targetDay) Then
            timeList = CheckTargetTime(coolingRunTimes(targetDay))

            For Each time In timeList
                If weatherData.ContainsKey(time) Then

                    Dim debugStruct = New spcDebugData
                    debugStruct.title = "COOLING"
                    power = CalActualPowerCooling(weatherData(time), debugStruct)

                    total += power

                    'Add info to debug data
                    If debugStruct.title IsNot Nothing Then
                        If _coolDebug.ContainsKey(debugStruct.t_o) Then
                            debugStruct.n = (_coolDebug(debugStruct.t_o).n + 1)
                            _coolDebug(debugStruct.t_o) = debugStruct
                        Else
                            debugStruct.n = 1
                            _coolDebug.Add(debugStruct.t_o, debugStruct)
                        End If
                    End If
                End If
            Next
        End If

        Return total
    End Function

    ''' <summary>
    ''' Cooling counterpart of CalDayEnergyCostHeating. Under block charging it adds to the same
    ''' _totalPower, so heating and cooling consumption together decide which block each later hour
    ''' falls into.
    ''' </summary>
    Private Function CalDayEnergyCostCooling(targetDate As Date, weatherData As Dictionary(Of Integer, Decimal), coolingRunTimes As Dictionary(Of DataSPC.Weekly, DataSPC.SetTime)) As Decimal
        Dim total = 0D
        Dim power = 0D
        Dim cost = 0D

        Dim typesToApply As ElectricityExpense.TypesToApply
        Dim typeRate = 0D

        Dim rateSettings As New Dictionary(Of Integer, ElectricityExpense.TypesToApply)
        Dim targetDay = GetWeek(targetDate.DayOfWeek)
        Dim timeList As New List(Of Integer)
        If _isOperateCooling(targetDay) Then
            rateSettings = _rateSettings(targetDay)
            timeList = CheckTargetTime(coolingRunTimes(targetDay))

            For Each time In timeList
                If weatherData.ContainsKey(time) Then

                    Dim temp = weatherData(time)

                    Dim debugStruct = New spcDebugData
                    power = CalActualPowerCooling(temp, debugStruct)

                    typesToApply = rateSettings(time)

                    If _isBlockCharge Then
                        cost = GetBlockCharge(power, typesToApply)
                        _totalPower += power
                    Else
                        typeRate = GetTypeRate(typesToApply)
                        cost = power * typeRate
                    End If

                    total += cost
                End If
            Next
        End If

        Return total
    End Function

    ''' <summary>
    ''' Calculating ActualPowerHeating
    ''' </summary>
    ''' <param name="weatherData"></param>
    ''' <param name="debugStruct"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalActualPowerHeating(weatherData As Decimal, Optional ByRef debugStruct As spcDebugData = Nothing) As Decimal
        Dim actualPowerHeating As Decimal
        Dim correctedMaxCapacity As Decimal

        ' The temperature must match a key exactly. Otherwise the method returns 0 (Nothing for
        ' Decimal) and hands back an untitled debug struct.
        If Not _correctedMaxCapacityHeating.ContainsKey(weatherData) Then
            debugStruct = New spcDebugData()
            Return Nothing
        End If

        correctedMaxCapacity = _correctedMaxCapacityHeating(weatherData)

        Dim tempdB As Decimal = weatherData

        'Calculating the building's load
        Dim buildingLoad As Decimal
        ' weatherData is overwritten with its wet-bulb value here. The load, alpha, beta and the
        ' nominal-capacity threshold below all use wet bulb, while tempdB keeps the dry bulb for
        ' the debug record.
        weatherData = GetToWB(weatherData) 'Convert dB to WB
        buildingLoad = CalBuildingLoad(weatherData, True)

        'Calculating the partial load ratio
        Dim compareBLandCC As Decimal 'To compare building's load with corrected capacity
        If buildingLoad <= correctedMaxCapacity Then
            compareBLandCC = buildingLoad
        Else
            compareBLandCC = correctedMaxCapacity
        End If

        Dim partialLoadRatio As Decimal
        ' This is the building load capped at capacity, divided by capacity, so it lies between 0
        ' and 1 for non-negative loads. Example: capacity 20 and load 10 give 0.5, while load 30
        ' gives 1.
        partialLoadRatio = If(Not correctedMaxCapacity = 0, (compareBLandCC / correctedMaxCapacity), 0)

        'Calculating the load ratio (LR)
        Dim loadRatio As Decimal
        ' Scales the part-load ratio by nominal over corrected capacity. Example: nominal 25,
        ' corrected 20 and ratio 0.5 give 25 × 0.5 / 20 = 0.625.
        loadRatio = If(Not correctedMaxCapacity = 0, _nominalCapacity.Heating * (partialLoadRatio / correctedMaxCapacity), 0)

        ' Only the MiNiSMMSe and Sideblow types raise the load ratio to _minimumLR. Other types
        ' may go lower, down to 0.
        If (Me._outdoorDivisionType = OutdoorDivisionType.MiNiSMMSe) OrElse Me._outdoorDivisionType = OutdoorDivisionType.Sideblow Then
            If loadRatio < Me._minimumLR Then
                loadRatio = Me._minimumLR
            End If
        End If

        'Calculating Alpha and Beta
        Dim alphasum As Boolean = True
        Dim alpha As Decimal
        If (Me._outdoorDivisionType = OutdoorDivisionType.MiNiSMMSe) Then
            alpha = Me.CalcAlphaOrBeta(loadRatio, weatherData, alphasum, 1)
        Else
            alpha = Me.CalcAlphaOrBeta(loadRatio, weatherData, alphasum, 1)
        End If
        Dim beta As Decimal
        beta = Me.CalcAlphaOrBeta(loadRatio, weatherData, alphasum, 2)

        'Calculating the power input
        Dim powerInput As Decimal
        powerInput = _nominalPower.Heating * alpha * beta

        'Calculating the nominal capacity
        Dim nominalCapacity As Decimal
        ' At a wet bulb of 6 or above, nominal capacity is used unchanged. Below 6, it is scaled
        ' by a cubic in wet bulb that is evaluated in Double and narrowed back to Decimal.
        If weatherData >= 6 Then
            nominalCapacity = _nominalCapacity.Heating
        Else
            nominalCapacity = _nominalCapacity.Heating * (CDbl(_heatingK10) * (CDbl(weatherData) ^ 3) + CDbl(_heatingL10) * (CDbl(weatherData) ^ 2) + CDbl(_heatingM10 * weatherData) + CDbl(_heatingN10))
        End If

        'Calculating the actual capacity
        Dim actualCapacity As Decimal = 0D
        If nominalCapacity <> 0 AndAlso partialLoadRatio <> 0 AndAlso powerInput <> 0 Then
            ' Example: nominal capacity 25, part-load ratio 0.5 and power input 5 give 2.5. A
            ' building load of 10 then yields 10 / 2.5 = 4 below.
            actualCapacity = (nominalCapacity * partialLoadRatio) / powerInput
        End If

        'Calculating actual power input
        If actualCapacity <> 0 AndAlso buildingLoad <> 0 Then
            actualPowerHeating = buildingLoad / actualCapacity
        End If

        ' Only callers that set a title get the intermediate values. t_o stores the dry bulb, so
        ' the day-level tallies are keyed the same way as the capacity table.
        If debugStruct.title IsNot Nothing Then
            debugStruct.alpha = alpha
            debugStruct.beta = beta
            debugStruct.t_o = tempdB
            debugStruct.BL = buildingLoad
            debugStruct.CC = correctedMaxCapacity
            debugStruct.PI = powerInput
            debugStruct.PR = partialLoadRatio
            debugStruct.LR = loadRatio
            debugStruct.CCd = _correctedCapacityHeating
            debugStruct.NC = _nominalCapacity.Heating
            debugStruct.TWB = GetToWB(_indoorDBHeating)
            debugStruct.AP = actualPowerHeating
        End If

        Return actualPowerHeating
    End Function

    ''' <summary>
    ''' Get wet bulb (WB - oC) from dry bulb (db - oC)
    ''' </summary>
    ''' <param name="toDB">dry bulb (db - oC)</param>
    ''' <returns>wet bulb (WB - oC)</returns>
    ''' <remarks></remarks>
    Private Shared Function GetToWB(toDB As Decimal) As Decimal
        Dim result As Decimal

        Dim t As Decimal = 16 - toDB
        result = -0.0018 * t ^ 2 - 0.9234 * t + 14.528

        Return result
    End Function

    ''' <summary>
    ''' Calculating ActualPowerCooling
    ''' </summary>
    ''' <param name="weatherData"></param>
    ''' <param name="debugStruct"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalActualPowerCooling(weatherData As Decimal, Optional ByRef debugStruct As spcDebugData = Nothing) As Decimal
        Dim actualPowerCooling As Decimal = 0D
        Dim correctedCapacityCooling As Decimal

        If Not _correctedMaxCapacityCooling.ContainsKey(weatherData) Then
            debugStruct = New spcDebugData()
            Return Nothing
        End If

        correctedCapacityCooling = _correctedMaxCapacityCooling(weatherData)

        'Calculating the building's load
        Dim buildingLoad As Decimal
        buildingLoad = CalBuildingLoad(weatherData, False)

        'Calculating the partial load ratio
        Dim compareBLandCC As Decimal 'To compare building's load with corrected capacity
        If buildingLoad <= correctedCapacityCooling Then
            compareBLandCC = buildingLoad
        Else
            compareBLandCC = correctedCapacityCooling
        End If

        Dim partialLoadRatio As Decimal
        ' Unlike the heating path, there is no zero guard here. Every value in
        ' _correctedMaxCapacityCooling must be nonzero, or the Decimal division throws
        ' DivideByZeroException.
        partialLoadRatio = compareBLandCC / correctedCapacityCooling

        'Calculating the load ratio (LR)
        Dim loadRatio As Decimal
        loadRatio = _nominalCapacity.Cooling * (partialLoadRatio / correctedCapacityCooling)

        If (Me._outdoorDivisionType = OutdoorDivisionType.MiNiSMMSe) OrElse Me._outdoorDivisionType = OutdoorDivisionType.Sideblow Then
            If loadRatio < Me._minimumLR Then
                loadRatio = Me._minimumLR
            End If
        End If

        'Calculating Alpha and Beta
        Dim alphasum As Boolean = False

        Dim defaultAlphaCooling_Value As Decimal = FixedDatas.DefaultValues(59).Value

        Dim alpha As Decimal
        ' Alpha is forced to 1 only when the temperature equals FixedDatas.DefaultValues(59) and
        ' the load ratio is exactly 1.
        If weatherData = defaultAlphaCooling_Value AndAlso loadRatio = 1 Then
            alpha = 1
        Else
            If (Me._outdoorDivisionType = OutdoorDivisionType.MiNiSMMSe) Then
                alpha = Me.CalcAlphaOrBeta(loadRatio, weatherData, alphasum, 1)
            Else
                alpha = Me.CalcAlphaOrBeta(loadRatio, weatherData, alphasum, 1)
            End If
        End If


        Dim beta As Decimal
        beta = Me.CalcAlphaOrBeta(loadRatio, weatherData, alphasum, 2)

        'Calculating the power input
        Dim powerInput As Decimal
        powerInput = _nominalPower.Cooling * alpha * beta

        'Calculating the nominal capacity
        Dim nominalCapacity As Decimal
        ' At 35 or below, nominal capacity is used unchanged. Above 35, it is multiplied by the
        ' cubic built from the _cooling*10 coefficients.
        If weatherData <= 35 Then
            nominalCapacity = _nominalCapacity.Cooling
        Else
            nominalCapacity = _nominalCapacity.Cooling * (CDbl(_coolingK10) * (CDbl(weatherData) ^ 3) + CDbl(_coolingL10) * (CDbl(weatherData) ^ 2) + CDbl(_coolingM10 * weatherData) + CDbl(_coolingN10))
        End If

        'Calculating the actual capacity
        Dim actualCapacity As Decimal = 0D
        If nominalCapacity <> 0 AndAlso partialLoadRatio <> 0 AndAlso powerInput <> 0 Then
            actualCapacity = (nominalCapacity * partialLoadRatio) / powerInput
        End If

        'Calculating actual power input
        If actualCapacity <> 0 AndAlso buildingLoad <> 0 Then
            actualPowerCooling = buildingLoad / actualCapacity
        End If

        If debugStruct.title IsNot Nothing Then
            debugStruct.alpha = alpha
            debugStruct.beta = beta
            debugStruct.t_o = weatherData
            debugStruct.BL = buildingLoad
            debugStruct.CC = correctedCapacityCooling
            debugStruct.PI = powerInput
            debugStruct.PR = partialLoadRatio
            debugStruct.LR = loadRatio
            debugStruct.CCd = _correctedCapacityCooling
            debugStruct.NC = _nominalCapacity.Cooling
            debugStruct.TWB = _indoorWBCooling
            debugStruct.AP = actualPowerCooling
        End If

        Return actualPowerCooling
    End Function

    ''' <summary>
    ''' 最適学習 perkWh - PowerInputReportOU(Cooling)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalActualPowerInputReportOUCooling() As Decimal
        _indoorWBCooling = _ts.InnerDesignCondition.WB.Cooling
        _indoorDBHeating = _ts.InnerDesignCondition.DB.Heating
        _designTemperatureHeating = _ts.OuterDesignCondition.WB.Heating
        _designTemperatureCooling = _ts.OuterDesignCondition.DB.Cooling
        _correctedCapacityHeating = _ts.CorrectedOUCapacityHeat
        _correctedCapacityCooling = _ts.CorrectedOUCapacityCool
        Dim fou = Me._ts.GetTypicalFixedOutdoorUnit
        SetNominalData(fou)

        'Calculating the Partial Load Ratio (PR)
        Dim PR As Decimal
        PR = Me.CalcPICoeff(1)

        Dim PI As Decimal
        PI = Me.CalcPICoeff(2, PR)

        Dim CC As Decimal
        ' Pattern 3 with a third argument of 100 reduces to PI / PR. Because PI comes from pattern
        ' 2 as the smaller of the rated and corrected capacities, this ratio is at most 1 for a
        ' positive PR.
        CC = Me.CalcPICoeff(3, PR, PI, 100)

        'Calculating the AlphaCooling
        Dim AlphaCooling As Decimal
        AlphaCooling = Me.CalcAlphaOrBeta(CC, _designTemperatureCooling, False, 1)

        Dim BetaCooling As Decimal
        BetaCooling = CalcAlphaOrBeta(0, _designTemperatureCooling, False, 2)

        'Calculating the power input
        Dim PowerInputReportOU As Decimal
        PowerInputReportOU = _nominalPower.Cooling * AlphaCooling * BetaCooling

        Return PowerInputReportOU
    End Function

    ''' <summary>
    ''' 最適学習 perkWh - PowerInputReportOU(Heating)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalActualPowerInputReportOUHeating() As Decimal
        _indoorWBCooling = _ts.InnerDesignCondition.WB.Cooling
        _indoorDBHeating = _ts.InnerDesignCondition.DB.Heating
        _designTemperatureCooling = _ts.OuterDesignCondition.DB.Cooling
        _designTemperatureHeating = _ts.OuterDesignCondition.WB.Heating
        _correctedCapacityCooling = _ts.CorrectedOUCapacityCool
        _correctedCapacityHeating = _ts.CorrectedOUCapacityHeat

        Dim fou = Me._ts.GetTypicalFixedOutdoorUnit
        SetNominalData(fou)

        '冷房時の計算ODB⇒OWB
        Dim ODBtoOWB As Decimal
        ODBtoOWB = GetOdbToOwb(_designTemperatureCooling)


        'PR
        Dim PR As Decimal
        PR = Me.CalcPICoeff(4, ODBtoOWB)

        ' PI
        Dim PI As Decimal
        PI = Me.CalcPICoeff(5)

        ' CC
        Dim CC As Decimal
        CC = Me.CalcPICoeff(6, PR, PI, 100)

        ' ALPHA
        Dim Alpha_Heating As Decimal
        Alpha_Heating = CalcAlphaOrBeta(CC, ODBtoOWB, True, 1)

        ' 適用係数 = 1
        Dim default_alpha_cooling As Decimal = FixedDatas.DefaultValues(59).Value
        ' The override is applied after alpha is computed. It is tested against the cooling design
        ' temperature and a load ratio of exactly 1.
        If (_designTemperatureCooling = default_alpha_cooling AndAlso CC = 1) Then
            Alpha_Heating = 1
        End If

        Dim Beta_Heating As Decimal
        Beta_Heating = CalcAlphaOrBeta(0, ODBtoOWB, True, 2)

        'Calculating the power input
        Dim PowerInputReportOU As Decimal
        PowerInputReportOU = Me._nominalPower.Heating * Alpha_Heating * Beta_Heating


        Return PowerInputReportOU
    End Function

    ''' <summary>
    ''' Dispatches on calcPattan. Patterns 1 and 4 give corrected cooling and heating capacities.
    ''' Pattern 2 returns param1 when the rated cooling capacity exceeds its corrected value and the
    ''' rated capacity otherwise. Pattern 5 gives a heating capacity, and patterns 3 and 6 give
    ''' param2 × param3 / 100 / param1, or 0 when param1 is 0. Any other pattern returns 0.
    ''' </summary>
    Private Function CalcPICoeff(calcPattan As Integer, Optional param1 As Decimal = 0D, Optional param2 As Decimal = 0D, Optional param3 As Decimal = 0D) As Decimal
        Dim ret As Decimal = 0D

        Dim fou = _ts.GetTypicalFixedOutdoorUnit

        Select Case calcPattan

            '冷房時の分担率
            Case 1
                ret = _
                    fou.CoolCapacity * _
                    (-0.00058865 * _indoorWBCooling ^ 2D + 0.0533 * _indoorWBCooling + 0.19987) * _
                    (-0.0000018281 * _designTemperatureCooling ^ 3D + -0.000068385 * _designTemperatureCooling ^ 2D + -0.00099522 * _designTemperatureCooling + 1.1968)

                Exit Select

            '室外機能力(冷房)の比較
            Case 2
                ' The comparison repeats the pattern-1 product with its factors swapped. The
                ' caller passes the pattern-1 result as param1, so the outcome is the smaller of
                ' the rated and corrected capacities.
                ret = If(
                    fou.CoolCapacity > CDec(fou.CoolCapacity * (-0.0000018281 * _designTemperatureCooling ^ 3D - 0.000068385 * _designTemperatureCooling ^ 2 - 0.00099522 * _designTemperatureCooling + 1.1968) * (-0.00058865 * _indoorWBCooling ^ 2 + 0.0533 * _indoorWBCooling + 0.19987)),
                    param1,
                    fou.CoolCapacity)

                Exit Select

            ' 比較出力期間平均負荷率LRm(冷房)
            Case 3
                If param1 <> 0 Then
                    ret = param2 * param3 / 100 / param1
                End If

                Exit Select

            '暖房基準運転
            Case 4
                ' The converted value is discarded. Pattern 4 uses the wet bulb passed in as
                ' param1.
                Me.GetOdbToOwb(Me._designTemperatureCooling)

                ret = _
                    fou.HeatCapacity(Me._ts.UseHeatMax) * _
                    (-0.0004444444 * Me._indoorDBHeating ^ 2D + 0.007555555 * Me._indoorDBHeating + 1.0267) * _
                    (0.015385 * param1 + 0.9077)

                Exit Select

            Case 5
                ' Below 7, the heating capacity is scaled by the same linear factor as in pattern
                ' 4, fed with the cooling design temperature. At 7 or above, the unscaled capacity
                ' is returned.
                If _designTemperatureCooling < 7 Then
                    '[冷房基準運転]　外気低温運転の場合
                    ret = fou.HeatCapacity(Me._ts.UseHeatMax) * (0.015385 * Me._designTemperatureCooling + 0.9077)
                Else
                    ret = fou.HeatCapacity(Me._ts.UseHeatMax)
                End If
                Exit Select

            ' 比例加重平均を計算
            Case 6
                If (param1 <> 0) Then
                    ret = param2 * param3 / 100 / param1
                Else
                    ret = 0
                End If
                Exit Select
        End Select

        Return ret
    End Function

    ''' <summary>
    ''' 冷房時の計算ODB⇒OWB
    ''' </summary>
    ''' <param name="odb"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetOdbToOwb(odb As Decimal) As Decimal
        Dim OWB As Decimal
        Dim result = 0D

        Dim aryOdbtoOwb As Decimal(,) = {{15, 13.7}, {13, 11.8}, {11, 9.8}, {9, 7.9}, {7, 6}, {5, 4.1}, {3, 2.2}, {0, -0.7}, {-3, -3.7}, {-5, -5.6}, {-7, -7.6}, {-10, -10.5}, {-14.5, -15}}

        Dim modeGetWB As Integer = aryOdbtoOwb.GetLength(0)

        If aryOdbtoOwb(0, 0) < odb Then
            OWB = aryOdbtoOwb(0, 1)

        ElseIf aryOdbtoOwb(modeGetWB - 1, 0) > odb Then
            OWB = aryOdbtoOwb(modeGetWB - 1, 1)
        Else
            ' Interpolation only happens for i ≥ 1. Row 0 is 15, and an odb of exactly 15 matches
            ' in the equality branch, so i − 1 never goes out of range. Example: 12 falls between
            ' 13 and 11, k = 0.5, and 9.8 + 0.5 × 2.0 = 10.8.
            For i As Integer = 0 To modeGetWB - 1
                If aryOdbtoOwb(i, 0) = odb Then
                    result = aryOdbtoOwb(i, 1)
                    Exit For
                ElseIf aryOdbtoOwb(i, 0) < odb Then 'aryOdbtoOwb(i, 0) < odb < aryOdbtoOwb(i - 1, 0)
                    Dim k As Decimal
                    k = (odb - aryOdbtoOwb(i, 0)) / (aryOdbtoOwb(i - 1, 0) - aryOdbtoOwb(i, 0))
                    Dim DifferenceOWB As Decimal
                    DifferenceOWB = aryOdbtoOwb(i - 1, 1) - aryOdbtoOwb(i, 1)
                    result = aryOdbtoOwb(i, 1) + (DifferenceOWB * k)
                    Exit For
                End If
            Next
            OWB = result
        End If

        Return OWB
    End Function

    ''' <summary>
    ''' Picks the flat price per unit of power. A uniform tariff always uses the High rate, whatever
    ''' the hour's type, and a type outside High, Medium and Low gives 0.
    ''' </summary>
    Private Function GetTypeRate(typesToApply As ElectricityExpense.TypesToApply) As Decimal
        Dim rate = 0D

        If _selectRateType = ElectricityExpense.RateChargeType.UniformRate Then
            rate = _electricityExpense.Rate.High
        Else
            Select Case typesToApply
                Case ElectricityExpense.TypesToApply.High
                    rate = _electricityExpense.Rate.High

                Case ElectricityExpense.TypesToApply.Medium
                    rate = _electricityExpense.Rate.Medium

                Case ElectricityExpense.TypesToApply.Low
                    rate = _electricityExpense.Rate.Low
            End Select
        End If

        Return rate
    End Function

    ''' <summary>
    ''' Calculating Energy Cost use Block Charge
    ''' </summary>
    ''' <param name="power"></param>
    ''' <param name="typesToApply"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetBlockCharge(power As Decimal, typesToApply As ElectricityExpense.TypesToApply) As Decimal
        Dim result = 0D
        Dim index = 0
        Dim target = _totalPower
        Dim blockCharge As New ElectricityExpense.BlockCharge

        Dim total = target + power

        ' Picks the first block whose key is at least the consumption including this hour, so keys
        ' must enumerate in ascending order. Example: keys 100 and 300 with 150 used so far select
        ' the block of key 300.
        For Each energyCharge In _energyChargeSettings
            If total <= energyCharge.Key Then
                blockCharge = energyCharge.Value
                Exit For
            End If
            index += 1
        Next

        ' Running off the end means the consumption including this hour exceeds every key.
        If index = _energyChargeSettings.Count Then
            _errorType = ErrorType.BlockRateError
            Return result
        End If

        Dim isCalculated = False
        Dim rate As Decimal
        If index > 0 Then
            Dim keyList As List(Of Decimal) = _energyChargeSettings.Keys.ToList

            ' compare is how much of the hour still fits below the preceding key. Example: keys
            ' 100 and 300, _totalPower 90 and power 30 give compare 10. That is 10 units at the
            ' first block's rate plus 20 at the second block's rate.
            Dim compare As Decimal = keyList(index - 1) - _totalPower

            If 0 < compare Then

                rate = GetRate(typesToApply, _energyChargeSettings(keyList(index - 1)))
                result += (compare * rate)

                rate = GetRate(typesToApply, blockCharge)
                result += ((power - compare) * rate)

                isCalculated = True
            End If
        End If

        ' Reached when the first block is selected, or when the running total had already passed
        ' the preceding key. The whole hour is then priced at the selected block's rate.
        If Not isCalculated Then
            rate = GetRate(typesToApply, blockCharge)
            result += (power * rate)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Getting rate for Block Charge
    ''' </summary>
    ''' <param name="typesToApply"></param>
    ''' <param name="blockCharge"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRate(typesToApply As ElectricityExpense.TypesToApply, blockCharge As ElectricityExpense.BlockCharge) As Decimal
        Dim rate As Decimal

        If _selectRateType = ElectricityExpense.RateChargeType.UniformRate Then
            rate = blockCharge.Uniform
        Else
            Select Case typesToApply
                Case ElectricityExpense.TypesToApply.High
                    rate = blockCharge.High

                Case ElectricityExpense.TypesToApply.Medium
                    rate = blockCharge.Medium

                Case ElectricityExpense.TypesToApply.Low
                    rate = blockCharge.Low
            End Select
        End If

        Return rate
    End Function

#End Region

End Class
