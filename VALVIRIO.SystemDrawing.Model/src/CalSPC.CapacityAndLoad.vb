' Computes corrected maximum heating and cooling capacities for each outdoor temperature found in
' the weather data, fills nominal capacity and power from fixed outdoor-unit data, and scales a
' corrected capacity into a building load for a given temperature. The capacity pass reads the
' shared _weatherData, the heating and cooling periods and the thermo-off values. It runs a
' temporary copy of a tubing system through its Calculation once per distinct temperature. Results
' go into two dictionaries keyed by the raw weather value.
Partial Public Class CalSPC

#Region "データ（落とし込み専用）"

#End Region

#Region "補正最大能力"
    ''' <summary>
    ''' 補正最大能力を求める
    ''' </summary>
    Public Sub CalCorrectedMaximumCapacity(ts As TubingSystem)
        ' Both result dictionaries are rebuilt on every call, so earlier results are discarded.
        _correctedMaxCapacityHeating = New Generic.Dictionary(Of Decimal, Decimal)
        _correctedMaxCapacityCooling = New Generic.Dictionary(Of Decimal, Decimal)

        Dim searchDate As Date
        'thermoData:key=hour
        Dim thermoData As New Generic.Dictionary(Of Integer, Decimal)
        Dim thermo As Decimal = 0
        Dim doc As Document = ts.Document
        Dim tsWork As TubingSystem = Nothing
        ' CustomSdoRoot is set only around the Add call and is cleared before Import, so the copy
        ' is imported without parent information.
        TubingSystem.CustomSdoRoot = TubingSystem.CreateSdoRoot(ts.SdoPage.Root)

        ' NowShowProperty stays True until the end of the method, where it is reset after the work
        ' copy is removed.
        Document.NowShowProperty = True
        tsWork = ts.OwnerCollection.Add()
        '処理対象がワークのため親情報なしインポート
        TubingSystem.CustomSdoRoot = Nothing
        tsWork.Import(ts, False, True, True)


        '暖房、エアコンボンプ最大能力のチェック用にサーモOff(1)のデータを求める
        Dim thermoOff1List As New Generic.List(Of Decimal)
        ' Heating first period: every hourly value is collected with no temperature filter. Days
        ' without weather data are skipped, and the Contains check keeps values distinct in
        ' first-seen order.
        For i As Integer = 0 To CalOparationDays(_heatingFirstPeriod) - 1
            searchDate = _heatingFirstPeriod.StartDate.AddDays(i)
            If CheckWeatherData(searchDate.Month, searchDate.Day) Then
                thermoData = _weatherData(searchDate.Month)(searchDate.Day)
                For h As Integer = 0 To 23
                    thermo = thermoData.Item(h)
                    If thermoOff1List.Contains(thermo) = False Then
                        thermoOff1List.Add(thermo)
                    End If
                Next
            End If
        Next

        Dim operationDays As Integer = CalOparationDays(_heatingSecondPeriod)
        For i As Integer = 0 To operationDays - 1
            ' The second heating period is read only when the second cooling period is not in use;
            ' otherwise the loop exits on its first pass.
            If _isUseCoolingSecondPeriod Then
                Exit For
            End If
            searchDate = _heatingSecondPeriod.StartDate.AddDays(i)
            If CheckWeatherData(searchDate.Month, searchDate.Day) Then
                thermoData = _weatherData(searchDate.Month)(searchDate.Day)
                For h As Integer = 0 To 23
                    thermo = thermoData.Item(h)
                    If thermoOff1List.Contains(thermo) = False Then
                        thermoOff1List.Add(thermo)
                    End If
                Next
            End If
        Next

        '冷房、エアコン最大能力のチェック用にサーモOff以上のデータを求める
        Dim thermoOff1OverList As New Generic.List(Of Decimal)
        For i As Integer = 0 To CalOparationDays(_coolingPeriod) - 1
            searchDate = _coolingPeriod.StartDate.AddDays(i)
            If CheckWeatherData(searchDate.Month, searchDate.Day) Then
                thermoData = _weatherData(searchDate.Month)(searchDate.Day)
                For h As Integer = 0 To 23
                    thermo = thermoData.Item(h)
                    ' Cooling keeps only hourly values at or above _coolingThermoOff, again
                    ' without duplicates, across the cooling period and the optional second
                    ' cooling period.
                    If thermo >= _coolingThermoOff Then
                        If thermoOff1OverList.Contains(thermo) = False Then
                            thermoOff1OverList.Add(thermo)
                        End If
                    End If
                Next
            End If
        Next
        If _isUseCoolingSecondPeriod Then
            For i As Integer = 0 To CalOparationDays(_coolingSecondPeriod) - 1
                searchDate = _coolingSecondPeriod.StartDate.AddDays(i)
                If CheckWeatherData(searchDate.Month, searchDate.Day) Then
                    thermoData = _weatherData(searchDate.Month)(searchDate.Day)
                    For h As Integer = 0 To 23
                        thermo = thermoData.Item(h)
                        If thermo >= _coolingThermoOff Then
                            If thermoOff1OverList.Contains(thermo) = False Then
                                thermoOff1OverList.Add(thermo)
                            End If
                        End If
                    Next
                End If
            Next
        End If

        ' Both lists are walked by the same index, so one Calculation serves both sides. For
        ' example, with 5 heating values and 3 cooling values there are 5 passes, and passes 4 and
        ' 5 are heating only.
        For i As Integer = 0 To Math.Max(thermoOff1List.Count, thermoOff1OverList.Count) - 1
            Dim bHeating As Boolean = False
            Dim bCooling As Boolean = False
            '暖房側
            If i <= thermoOff1List.Count - 1 Then
                ' Heating values are converted with GetToWB and used only when the result is at or
                ' below _heatingThermoOff. The dictionary key stays the unconverted weather value.
                Dim wbThermoOff1 As Decimal = GetToWB(thermoOff1List(i))
                If wbThermoOff1 <= _heatingThermoOff Then
                    tsWork.OuterDesignCondition.WB.Heating = wbThermoOff1
                    bHeating = True
                End If
            End If

            '冷房側
            If i <= thermoOff1OverList.Count - 1 Then
                tsWork.OuterDesignCondition.DB.Cooling = thermoOff1OverList(i)
                bCooling = True
            End If

            ' With neither side applicable, Calculation is skipped for this index.
            If Not bHeating AndAlso Not bCooling Then
                '何れも範囲外
                Continue For
            End If

            tsWork.Calculation()
            If bHeating Then
                ' Keys cannot repeat here because both source lists hold distinct values.
                _correctedMaxCapacityHeating.Add(thermoOff1List(i), tsWork.CorrectedOUCapacityHeat)
            End If
            If bCooling Then
                _correctedMaxCapacityCooling.Add(thermoOff1OverList(i), tsWork.CorrectedOUCapacityCool)
            End If
        Next

        If tsWork IsNot Nothing Then
            doc.TubingSystems.Remove(tsWork)
        End If

        Document.NowShowProperty = False
    End Sub

    ''' <summary>
    ''' 気象データがあるかチェック
    ''' </summary>
    Private Function CheckWeatherData(month As Integer, day As Integer) As Boolean
        ' Both the month and the day key must exist before _weatherData is indexed, which avoids a
        ' missing-key exception.
        Return _weatherData.ContainsKey(month) AndAlso _weatherData(month).ContainsKey(day)
    End Function
#End Region

#Region "公称"
    Public Sub SetNominalData(outdoorUnit As FixedOutdoorUnit)
        _nominalCapacity.Cooling = outdoorUnit.CoolCapacity
        ' Nominal heating capacity depends on the system's UseHeatMax setting.
        _nominalCapacity.Heating = outdoorUnit.HeatCapacity(_ts.UseHeatMax)

        Dim propCool As FixedOutdoorUnitProperty2 = (FixedDatas.OutdoorUnitProperties2.Where(Function(p) p.OutdoorUnitKey = outdoorUnit.Key)).FirstOrDefault()
        ' When the unit has no property record, a placeholder object is used. Each nominal power
        ' below is overwritten only when its source string is non-empty; otherwise the previous
        ' value stays.
        If propCool Is Nothing Then propCool = New FixedOutdoorUnitProperty2(New FixedOutdoorUnitProperties2(New Generic.List(Of DataSet)), 1) '例外的に登録しておく
        If propCool.PowerConsumptionHeatPump.Length > 0 Then
            _nominalPower.Heating = propCool.PowerConsumptionHeatPumpDecimal
        End If
        If propCool.PowerConsumptionCooling.Length > 0 Then
            _nominalPower.Cooling = propCool.PowerConsumptionCoolingDecimal
        End If
        ' For free sets and combinations, the power of each member unit is added to the base
        ' values. The first property of each member unit is used.
        If outdoorUnit.isFreePresetData OrElse outdoorUnit.isFreeCombiSetUnit Then
            For Each propOu As FixedOutdoorUnit In outdoorUnit.SetOutdoorUnits.Values
                Dim properties = FixedDatas.OutdoorUnitProperties2.
                Where(Function(p) p.OutdoorUnitKey = propOu.Key)
                If properties.Any Then
                    Dim prop = properties.FirstOrDefault()
                    If prop IsNot Nothing Then
                        _nominalPower.Heating += prop.PowerConsumptionHeatPumpDecimal
                        _nominalPower.Cooling += prop.PowerConsumptionCoolingDecimal
                    End If
                End If
            Next
        End If
    End Sub
#End Region

#Region "基本負荷"
    ''' <summary>
    ''' 年間冷暖房負荷を求める
    ''' </summary>
    Private Function CalBuildingLoad(weatherData As Decimal, isHeating As Boolean) As Decimal
        Dim buildingLoad As Decimal
        If isHeating Then
            ' The load falls linearly from the full corrected capacity at the design temperature
            ' to zero at thermo-off. For example, capacity 10, thermo-off 16, design 0 and weather
            ' 8 give 10 / 16 × 8 = 5. Equal thermo-off and design temperatures make the divisor
            ' zero, which raises DivideByZeroException for Decimal.
            buildingLoad = _correctedCapacityHeating / (_heatingThermoOff - _designTemperatureHeating) * (_heatingThermoOff - weatherData)
        Else
            ' Cooling uses the same scale with both differences negative. For example, thermo-off
            ' 24, design 35 and weather 30 give capacity × 6/11.
            buildingLoad = _correctedCapacityCooling / (_coolingThermoOff - _designTemperatureCooling) * (_coolingThermoOff - weatherData)
        End If
        Return buildingLoad
    End Function

#End Region


End Class
