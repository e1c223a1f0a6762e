' Works out seasonal results for a heating and cooling system from outdoor temperatures held per
' month, day and hour: energy cost per month and per calendar week, the number of operating days,
' operating hours per rounded outdoor temperature, and annual energy use and cost. Each result is
' written into _seasonalPowerConsumption.ResultSPC. Every public routine first builds the weekday
' maps _isOperateHeating and _isOperateCooling through CheckWorkingDays, once per map, guarded by
' the _isExistOperateHeating and _isExistOperateCooling flags. The flag _isUseCoolingSecondPeriod
' sets the season layout: when False a second heating period is used and the second cooling period
' is ignored, and when True the reverse. CalAnnualEnergyCost runs CalPowerConsumptionTrend and
' CalEnergyCostTrend only while their monthly results are still empty, so their per-month and
' per-week Add calls are not repeated.
Imports System.Globalization
Imports VALVIRIO.Common.SystemDrawing
Imports VALVIRIO.SystemDrawing.Model.DataSPC

Partial Public Class CalSPC

#Region "Fields"

    '                       Dictionary(Of 月, Dictionary(Of 日, Dictionary(Of 時, 温度)))

#End Region

#Region "Functions for Energy Cost"

    ''' <summary>
    ''' 『C.生活性電力消費総額(円)』
    ''' </summary>
    Public Function CalEnergyCostTrend() As CalSPC.ErrorType
        ' _errorType is reset so that an earlier failure is not returned from this run; the method
        ' returns whatever _errorType holds at its end.
        Me._errorType = ErrorType.None

        ' Monthly totals are keyed by month number and weekly totals by week-of-year number, with
        ' one pair for heating and one for cooling; all four are copied into ResultSPC at the end.
        Dim dicEnergyCostHeatingM As New Dictionary(Of Integer, Decimal)
        Dim dicEnergyCostCoolingM As New Dictionary(Of Integer, Decimal)
        Dim dicEnergyCostHeatingW As New Dictionary(Of Integer, Decimal)
        Dim dicEnergyCostCoolingW As New Dictionary(Of Integer, Decimal)

        'If members are not created, create members and set default value
        If Me._isExistOperateHeating = False Then
            ' CheckWorkingDays uses Dictionary.Add for each weekday, so it must run only once per
            ' map; the flag set next keeps later calls from adding the same keys again.
            CheckWorkingDays(Me._heatingRunTime, True)
            Me._isExistOperateHeating = True
        End If

        If Me._isExistOperateCooling = False Then
            CheckWorkingDays(Me._coolingRunTime, False)
            Me._isExistOperateCooling = True
        End If

        '取得暖氣期間的月份
        Dim heatingMonths As New List(Of Integer)
        '取得暖氣第二期間的月份
        Dim coolingMonths As New List(Of Integer)

        ' CheckTargetMonth fills the list with the month numbers the period covers; after sorting,
        ' only the smallest and largest entries are used, as the bounds of a numeric month loop.
        CheckTargetMonth(heatingMonths, Me._heatingFirstPeriod)

        ' The second heating period is read only when the second period belongs to heating; when
        ' _isUseCoolingSecondPeriod is True this list stays empty and its loop is skipped.
        If Me._isUseCoolingSecondPeriod = False Then
            CheckTargetMonth(coolingMonths, Me._heatingSecondPeriod)
        End If

        heatingMonths.Sort()
        coolingMonths.Sort()

        ' Holds one month of weather: day number mapped to a map of hour to temperature.
        Dim dicTempMonths As Dictionary(Of Integer, Dictionary(Of Integer, Decimal)) = New Dictionary(Of Integer, Dictionary(Of Integer, Decimal))

        ' These two flags are reused by every loop. The first turns True on the period's start day
        ' and stays True for later months; the second stops the month loop once the end day is
        ' reached.
        Dim heatingFirstMonthStart As Boolean = False
        Dim heatingSecondMonthStart As Boolean = False

        Dim thisDate As Date
        Dim dataTempStart As Decimal
        dataTempStart = 0

        Dim thisYear As String
        Dim sHeatingFirst As String
        Dim sCoolingSecond As String
        Dim ExistCrossingYear As Boolean
        Dim energy As Decimal
        ' Holds the week-of-year number of the current day, not a month value.
        Dim runMonthEnd As Integer
        Dim weekEnergy As Decimal
        weekEnergy = 0
        Dim currentDayWeatherInfo As KeyValuePair(Of Integer, Dictionary(Of Integer, Decimal))

        Dim annualData As ResultSPC.AnnualData

        ' These are the years used to build each day's date. January takes the second year when
        ' the two differ, and every other month takes the first year. Example: a period from year
        ' Y into year Y+1 dates January in Y+1 and all other months in Y.
        sHeatingFirst = Me._heatingFirstPeriod.StartDate.Year.ToString
        sCoolingSecond = Me._heatingSecondPeriod.EndDate.Year.ToString

        ' When a second cooling period is in use, both years come from the cooling period, and
        ' they then date the heating first period as well.
        If Me._isUseCoolingSecondPeriod = True Then
            sHeatingFirst = Me._coolingPeriod.StartDate.Year.ToString
            sCoolingSecond = Me._coolingPeriod.EndDate.Year.ToString
        End If

        ExistCrossingYear = False
        If sHeatingFirst.Equals(sCoolingSecond) = False Then
            ExistCrossingYear = True
        End If

        '暖氣第一期間計算
        'Parameter
        Dim iweek As Integer
        ' The week counter starts at 1. It is not reset between the two heating loops, so a week
        ' number shared by the end of the first heating period and the start of the second is
        ' summed as one week.
        iweek = 1

        ' The loop runs over every month number from the smallest to the largest in the sorted
        ' list. Each of these months must be a key in _weatherData, or the indexer throws.
        For targetMonth As Integer = heatingMonths(0) To heatingMonths(heatingMonths.Count - 1)
            dicTempMonths = Me._weatherData(targetMonth)

            If ExistCrossingYear = True AndAlso targetMonth = 1 Then
                thisYear = sCoolingSecond
            Else
                thisYear = sHeatingFirst
            End If
            Me._totalPower = Nothing

            For Each currentDayWeatherInfo In dicTempMonths

                ' Days before the period's start day are skipped. Only the day number is compared,
                ' and once matched the flag stays set, so every day of later months is counted.
                If heatingFirstMonthStart = False Then
                    If Me._heatingFirstPeriod.StartDate.Day = currentDayWeatherInfo.Key Then
                        heatingFirstMonthStart = True
                    Else
                        Continue For
                    End If
                End If

                '１日電力消費量
                thisDate = Date.Parse(thisYear & "/" & targetMonth.ToString & "/" & currentDayWeatherInfo.Key.ToString)
                ' The date was parsed from year/month/day text under the current culture. The
                ' heating routine gives the day's cost from its hourly temperatures and the
                ' heating run times, and that cost is added to both the month total and the
                ' running week total.
                dataTempStart = CalDayEnergyCostHeating(thisDate, currentDayWeatherInfo.Value, Me._heatingRunTime)
                '月消費総額
                energy = Decimal.Add(energy, dataTempStart)
                '週消費総額
                runMonthEnd = DateTimeFormatInfo.CurrentInfo.Calendar.GetWeekOfYear(thisDate, CalendarWeekRule.FirstDay, DayOfWeek.Monday)

                '計算週消費の第1週ですか？
                If iweek = runMonthEnd Then
                    '今日のデータを記録する！
                    weekEnergy = Decimal.Add(weekEnergy, dataTempStart)
                Else
                    '第1週の計算が完了しました（日曜日を初めて検出）
                    dicEnergyCostHeatingW.Add(iweek, weekEnergy)
                    ' On a week change, the previous week's total has just been stored under its
                    ' number, and the new week starts with today's cost. Weeks begin on Monday and
                    ' week 1 holds the year's first day, so going from a Sunday to a Monday moves
                    ' from week n to n+1.
                    weekEnergy = dataTempStart
                    iweek = runMonthEnd
                End If

                ' The period ends when both month and day match. With a second cooling period in
                ' use, no second heating period follows, so the open week is stored here;
                ' otherwise it stays open and continues into the second heating loop.
                If Me._heatingFirstPeriod.EndDate.Month = targetMonth AndAlso
                   Me._heatingFirstPeriod.EndDate.Day = currentDayWeatherInfo.Key Then
                    heatingSecondMonthStart = True

                    If (Me._isUseCoolingSecondPeriod = True) Then
                        dicEnergyCostHeatingW.Add(iweek, weekEnergy)
                    End If

                    ' Leaving the day loop still lets the month total be stored below; the stop
                    ' flag then ends the month loop.
                    Exit For
                End If

            Next
            ' A month is recorded only once the start day has been reached, so months iterated
            ' before it get no entry. Setting energy to Nothing makes the Decimal zero for the
            ' next month.
            If heatingFirstMonthStart = True Then
                dicEnergyCostHeatingM.Add(targetMonth, energy)
                '月計算の初期化電力消費量
                energy = Nothing
            End If
            ' The stop flag ends the month loop after the end month's total has been stored.
            If heatingSecondMonthStart = True Then
                Exit For
            End If
        Next

        '暖氣第二期間計算
        heatingFirstMonthStart = False
        ' Both flags are reset so that the second period's start day is searched for again; iweek
        ' and weekEnergy keep their values.
        heatingSecondMonthStart = False

        If Me._isUseCoolingSecondPeriod = False Then
            ' This pass has the same shape as the first heating loop, over the months of the
            ' second heating period.
            For targetMonth As Integer = coolingMonths(0) To coolingMonths(coolingMonths.Count - 1)
                dicTempMonths = Me._weatherData(targetMonth)

                If ExistCrossingYear = True AndAlso targetMonth = 1 Then
                    thisYear = sCoolingSecond
                Else
                    thisYear = sHeatingFirst
                End If
                Me._totalPower = Nothing

                For Each currentDayWeatherInfo In dicTempMonths

                    If heatingFirstMonthStart = False Then
                        ' The second period's start day is matched the same way, by day number
                        ' alone.
                        If Me._heatingSecondPeriod.StartDate.Day = currentDayWeatherInfo.Key Then
                            heatingFirstMonthStart = True
                        Else
                            Continue For
                        End If
                    End If

                    '１日電力消費量
                    thisDate = Date.Parse(thisYear & "/" & targetMonth.ToString & "/" & currentDayWeatherInfo.Key.ToString)
                    dataTempStart = CalDayEnergyCostHeating(thisDate, currentDayWeatherInfo.Value, Me._heatingRunTime)
                    '月消費総額
                    energy = Decimal.Add(energy, dataTempStart)
                    '週消費総額
                    runMonthEnd = DateTimeFormatInfo.CurrentInfo.Calendar.GetWeekOfYear(thisDate, CalendarWeekRule.FirstDay, DayOfWeek.Monday)

                    '計算週消費の第1週ですか？
                    If iweek = runMonthEnd Then
                        '今日のデータを記録する！
                        weekEnergy = Decimal.Add(weekEnergy, dataTempStart)
                    Else
                        '第1週の計算が完了しました（日曜日を初めて検出）
                        dicEnergyCostHeatingW.Add(iweek, weekEnergy)
                        weekEnergy = dataTempStart
                        iweek = runMonthEnd
                    End If

                    If Me._heatingSecondPeriod.EndDate.Month = targetMonth AndAlso
                      Me._heatingSecondPeriod.EndDate.Day = currentDayWeatherInfo.Key Then
                        heatingSecondMonthStart = True
                        ' The second heating period always closes its last open week, since no
                        ' later heating loop follows it.
                        dicEnergyCostHeatingW.Add(iweek, weekEnergy)
                        Exit For
                    End If

                Next
                If heatingFirstMonthStart = True Then
                    '月計算電力消費量
                    If (dicEnergyCostHeatingM.ContainsKey(targetMonth) = False) Then
                        dicEnergyCostHeatingM.Add(targetMonth, energy)
                    Else
                        ' The month already holds a total from the first heating period, such as a
                        ' month where one period ends and the next begins, so this amount is added
                        ' to it; Dictionary.Add would throw on the repeated key.
                        dicEnergyCostHeatingM(targetMonth) = Decimal.Add(dicEnergyCostHeatingM(targetMonth), energy)
                    End If

                    '初始化記錄上個月的總電力消費
                    energy = Nothing
                End If
                If heatingSecondMonthStart = True Then
                    Exit For
                End If
            Next
        End If


        '冷氣計算
        Dim monthes As List(Of Integer) = New List(Of Integer)
        ' Cooling totals are built only when cooling is enabled. Otherwise the cooling month and
        ' week maps stay empty and every cooling result entry takes Nothing.
        If Me._isUseCooling = True Then

            ' Week numbering restarts for cooling and uses its own weekly map, so no heating week
            ' carries in.
            iweek = 1
            weekEnergy = Nothing
            heatingFirstMonthStart = False
            heatingSecondMonthStart = False

            ' These are the months of the first cooling period. The loop matches the heating loops
            ' but uses the cooling daily routine and the cooling run times.
            CheckTargetMonth(monthes, Me._coolingPeriod)

            For targetMonth As Integer = monthes(0) To monthes(monthes.Count - 1)

                dicTempMonths = Me._weatherData(targetMonth)

                If ExistCrossingYear = True AndAlso targetMonth = 1 Then
                    thisYear = sCoolingSecond
                Else
                    thisYear = sHeatingFirst
                End If

                Me._totalPower = Nothing

                For Each currentDayWeatherInfo In dicTempMonths

                    If heatingFirstMonthStart = False Then
                        If Me._coolingPeriod.StartDate.Day = currentDayWeatherInfo.Key Then
                            heatingFirstMonthStart = True
                        Else
                            Continue For
                        End If
                    End If

                    '１日電力消費量
                    thisDate = Date.Parse(thisYear & "/" & targetMonth.ToString & "/" & currentDayWeatherInfo.Key.ToString)
                    ' Daily cost comes from the cooling routine with the cooling run times.
                    dataTempStart = CalDayEnergyCostCooling(thisDate, currentDayWeatherInfo.Value, Me._coolingRunTime)
                    '月消費総額
                    energy = Decimal.Add(energy, dataTempStart)
                    '週消費総額
                    runMonthEnd = DateTimeFormatInfo.CurrentInfo.Calendar.GetWeekOfYear(thisDate, CalendarWeekRule.FirstDay, DayOfWeek.Monday)

                    '計算週消費の第1週ですか？
                    If iweek = runMonthEnd Then
                        '今日のデータを記録する！
                        weekEnergy = Decimal.Add(weekEnergy, dataTempStart)
                    Else
                        '第1週の計算が完了しました（日曜日を初めて検出）
                        dicEnergyCostCoolingW.Add(iweek, weekEnergy)
                        weekEnergy = dataTempStart
                        iweek = runMonthEnd
                    End If

                    If Me._coolingPeriod.EndDate.Month = targetMonth AndAlso
                       Me._coolingPeriod.EndDate.Day = currentDayWeatherInfo.Key Then

                        ' When a second cooling period follows, the open week is not stored here,
                        ' so it continues into that period's loop.
                        If Me._isUseCoolingSecondPeriod = False Then
                            dicEnergyCostCoolingW.Add(iweek, weekEnergy)
                        End If

                        heatingSecondMonthStart = True
                        Exit For
                    End If

                Next
                If heatingFirstMonthStart = True Then
                    ' The first cooling loop is the first writer of the cooling month map, so a
                    ' plain Add is used here; the second cooling loop sums into any month it
                    ' shares.
                    dicEnergyCostCoolingM.Add(targetMonth, energy)
                    '初始化記錄上個月的月計算電力消費量
                    energy = Nothing
                End If
                If heatingSecondMonthStart = True Then
                    Exit For
                End If
            Next


            Dim monthesSecond As List(Of Integer) = New List(Of Integer)

            If Me._isUseCoolingSecondPeriod = True Then

                ' These are the months of the second cooling period. The day and week bookkeeping
                ' carries over from the first cooling loop, and only the start and stop flags are
                ' reset.
                CheckTargetMonth(monthesSecond, Me._coolingSecondPeriod)

                heatingFirstMonthStart = False
                heatingSecondMonthStart = False

                For targetMonth As Integer = monthesSecond(0) To monthesSecond(monthesSecond.Count - 1)

                    dicTempMonths = Me._weatherData(targetMonth)

                    If ExistCrossingYear = True AndAlso targetMonth = 1 Then
                        thisYear = sCoolingSecond
                    Else
                        thisYear = sHeatingFirst
                    End If

                    Me._totalPower = Nothing

                    For Each currentDayWeatherInfo In dicTempMonths

                        If heatingFirstMonthStart = False Then
                            If Me._coolingSecondPeriod.StartDate.Day = currentDayWeatherInfo.Key Then
                                heatingFirstMonthStart = True
                            Else
                                Continue For
                            End If
                        End If

                        '１日電力消費量
                        thisDate = Date.Parse(thisYear & "/" & targetMonth.ToString & "/" & currentDayWeatherInfo.Key.ToString)
                        dataTempStart = CalDayEnergyCostCooling(thisDate, currentDayWeatherInfo.Value, Me._coolingRunTime)
                        '月消費総額
                        energy = Decimal.Add(energy, dataTempStart)
                        '週消費総額
                        runMonthEnd = DateTimeFormatInfo.CurrentInfo.Calendar.GetWeekOfYear(thisDate, CalendarWeekRule.FirstDay, DayOfWeek.Monday)
                        '計算週消費の第1週ですか？
                        If iweek = runMonthEnd Then
                            '今日のデータを記録する！
                            weekEnergy = Decimal.Add(weekEnergy, dataTempStart)
                        Else
                            '第1週の計算が完了しました（日曜日を初めて検出）
                            dicEnergyCostCoolingW.Add(iweek, weekEnergy)
                            weekEnergy = dataTempStart
                            iweek = runMonthEnd
                        End If

                        If Me._coolingSecondPeriod.EndDate.Month = targetMonth AndAlso
                           Me._coolingSecondPeriod.EndDate.Day = currentDayWeatherInfo.Key Then
                            ' The second cooling period always closes its last open week.
                            dicEnergyCostCoolingW.Add(iweek, weekEnergy)
                            heatingSecondMonthStart = True
                            Exit For
                        End If

                    Next
                    If heatingFirstMonthStart = True Then
                        '月計算電力消費量
                        If (dicEnergyCostCoolingM.ContainsKey(targetMonth) = False) Then
                            dicEnergyCostCoolingM.Add(targetMonth, energy)
                        Else
                            ' A month shared with the first cooling period gets this period's
                            ' amount added to its existing total.
                            dicEnergyCostCoolingM(targetMonth) = Decimal.Add(dicEnergyCostCoolingM(targetMonth), energy)
                        End If
                        '初始化記錄上個月的總電力消費
                        energy = Nothing
                    End If
                    If heatingSecondMonthStart = True Then
                        Exit For
                    End If
                Next

            End If

        End If

        '設定結果到 ResultSPC

        For targetMonth As Integer = 1 To 12
            ' Each month gets a fresh AnnualData, filled from the maps or set to Nothing where a
            ' side has no total. MonthlyEnergyCost.Add throws if a month is already present, so
            ' this relies on MonthlyEnergyCost starting empty, which CalAnnualEnergyCost checks
            ' before calling.
            annualData = New ResultSPC.AnnualData
            If dicEnergyCostHeatingM.ContainsKey(targetMonth) = True Then
                annualData.Heating = dicEnergyCostHeatingM(targetMonth)
            Else
                annualData.Heating = Nothing
            End If

            If dicEnergyCostCoolingM.ContainsKey(targetMonth) = True Then
                annualData.Cooling = dicEnergyCostCoolingM(targetMonth)
            Else
                annualData.Cooling = Nothing
            End If

            Me._seasonalPowerConsumption.ResultSPC.MonthlyEnergyCost.Add(targetMonth, annualData)
        Next

        ' GetWeekOfYear with the FirstDay rule and Monday as first weekday returns 1 to at most
        ' 54, so every possible week key is written. Example: a leap year starting on a Sunday has
        ' a one-day week 1 and ends on a Monday in week 54.
        For targetWeek As Integer = 1 To 54
            annualData = New ResultSPC.AnnualData
            If dicEnergyCostHeatingW.ContainsKey(targetWeek) = True Then
                annualData.Heating = dicEnergyCostHeatingW(targetWeek)
            Else
                annualData.Heating = Nothing
            End If

            If dicEnergyCostCoolingW.ContainsKey(targetWeek) = True Then
                annualData.Cooling = dicEnergyCostCoolingW(targetWeek)
            Else
                annualData.Cooling = Nothing
            End If

            Me._seasonalPowerConsumption.ResultSPC.WeeklyEnergyCost.Add(targetWeek, annualData)
        Next

        ' _errorType was set to None at the start of this method.
        Return Me._errorType
    End Function

#End Region

#Region "Generic Function"

#Region "Public"

    ''' <summary>
    ''' 『冷暖房合計運動可能日数(日)』
    ''' </summary>
    Public Sub CalOparationDays()
        ' Counts the days within the configured periods that fall on an operating weekday and have
        ' at least one hour beyond the thermostat-off temperature, for heating and for cooling.
        ' Each day counts once, however many of its hours qualify.
        Dim numHeatingDays As Integer = 0
        Dim numCoolingDays As Integer = 0

        '建立變數 暖氣運作日, 冷氣運作日
        If Me._isExistOperateHeating = False Then
            ' This is the same once-only guard as in the energy cost routine; a second
            ' CheckWorkingDays call would add the same weekday keys again and throw.
            CheckWorkingDays(Me._heatingRunTime, True)
            Me._isExistOperateHeating = True
        End If

        If Me._isExistOperateCooling = False Then
            CheckWorkingDays(Me._coolingRunTime, False)
            Me._isExistOperateCooling = True
        End If

        ' 取出設定期間 天數
        Dim sumHeatingFirstDaysOfPeriod As Integer = CalOparationDays(Me._heatingFirstPeriod)
        ' Each count is (EndDate - StartDate).Days + 1, so the loops visit StartDate through
        ' EndDate. Example: a start on the 1st and an end on the 10th give 10 days, the
        ' 1st through the 10th. An end before the start gives a count of zero or less, and the
        ' loop does not run.
        Dim sumHeatingSecondDaysOfPeriod As Integer = CalOparationDays(Me._heatingSecondPeriod)
        ' Both cooling counts are computed, but the second is used only when
        ' _isUseCoolingSecondPeriod is True.
        Dim sumCoolingDaysOfPeriod As Integer = CalOparationDays(Me._coolingPeriod)
        Dim sumCoolingSecondDaysOfPeriod As Integer = CalOparationDays(Me._coolingSecondPeriod)

        Dim targetDate As Date
        Dim targetWeek As Weekly

        ' 暖氣第一期間 計算
        For i As Integer = 0 To sumHeatingFirstDaysOfPeriod - 1

            ' 取 targetDate
            targetDate = Me._heatingFirstPeriod.StartDate.AddDays(i)
            ' Converts the date's DayOfWeek into the Weekly key used by the operating maps.
            targetWeek = GetWeek(targetDate.DayOfWeek)

            ' 檢查 是否為運行日 true = 運行日：run
            If Me._isOperateHeating(targetWeek) = True Then

                ' 判斷過程：
                Dim isCompleteDay As Boolean = False

                '1. 確認 _weatherData 是否有當日資料
                '2. 檢查是否有滿足條件的時段
                '3. 計算總量 (符合時段數)

                ' 判斷過程
                If Me.CheckWeatherData(targetDate.Month, targetDate.Day) = True Then
                    '只要當日有一時段 符合條件 代表該日有符合條件的單位時間，則會計入『暖房運転日数』數或『冷房運転日数』
                    '缺資料不一定會少1天
                    For Each targetTime As Integer In Me._weatherData(targetDate.Month)(targetDate.Day).Keys

                        ' The heating condition is strictly below _heatingThermoOff, compared as
                        ' Double. Example: with a value of 15, an hour at 14.9 makes the day count
                        ' and an hour at exactly 15 does not.
                        If Convert.ToDouble(Me._weatherData(targetDate.Month)(targetDate.Day)(targetTime)) < Convert.ToDouble(Me._heatingThermoOff) Then

                            ' One qualifying hour is enough, so the scan of the day stops here.
                            isCompleteDay = True
                            Exit For
                        End If
                    Next

                End If

                ' A day for which CheckWeatherData returns False leaves isCompleteDay False and is
                ' not counted.
                If isCompleteDay = True Then
                    numHeatingDays += 1
                End If

            End If

        Next

        ' 暖氣第二期間 計算
        '不用再判斷 this._isUseCooling 會指定給第一期間或第二期間
        '只要用 this._isUseCoolingSecondPeriod 即可
        If Me._isUseCoolingSecondPeriod = False Then
            ' The second heating period uses the same checks as the first and runs only when the
            ' second period belongs to heating.
            For i As Integer = 0 To sumHeatingSecondDaysOfPeriod - 1

                ' 取 targetDate
                targetDate = Me._heatingSecondPeriod.StartDate.AddDays(i)
                targetWeek = GetWeek(targetDate.DayOfWeek)

                ' 檢查 是否為運行日 true = 運行日：run
                If Me._isOperateHeating(targetWeek) = True Then

                    ' 判斷過程：
                    Dim isCompleteDay As Boolean = False


                    '1. 確認 _weatherData 是否有當日資料
                    '2. 檢查是否有滿足條件的時段
                    '3. 計算總量 (符合時段數)

                    ' 判斷過程
                    If Me.CheckWeatherData(targetDate.Month, targetDate.Day) = True Then

                        '只要當日有一時段 符合條件 代表該日有符合條件的單位時間，則會計入『暖房運転日数』數或『冷房運転日数』
                        '缺資料不一定會少1天
                        For Each targetTime As Integer In Me._weatherData(targetDate.Month)(targetDate.Day).Keys

                            If Convert.ToDouble(Me._weatherData(targetDate.Month)(targetDate.Day)(targetTime)) < Convert.ToDouble(Me._heatingThermoOff) Then

                                isCompleteDay = True
                                Exit For
                            End If
                        Next

                    End If

                    If isCompleteDay = True Then
                        numHeatingDays += 1
                    End If

                End If

            Next

        End If

        ' 冷氣第一期間 計算
        For i As Integer = 0 To sumCoolingDaysOfPeriod - 1

            ' 取 targetDate
            targetDate = Me._coolingPeriod.StartDate.AddDays(i)
            targetWeek = GetWeek(targetDate.DayOfWeek)

            ' 檢查 是否為運行日 true = 運行日：run
            If Me._isOperateCooling(targetWeek) = True Then

                ' 判斷過程：
                Dim isCompleteDay As Boolean = False
                '1. 確認 _weatherData 是否有當日資料
                '2. 檢查是否有滿足條件的時段
                '3. 計算總量 (符合時段數)
                ' 判斷過程
                If Me.CheckWeatherData(targetDate.Month, targetDate.Day) = True Then
                    '只要當日有一時段 符合條件 代表該日有符合條件的單位時間，則會計入『暖房運転日数』數或『冷房運転日数』
                    '缺資料不一定會少1天
                    For Each targetTime As Integer In Me._weatherData(targetDate.Month)(targetDate.Day).Keys
                        ' The cooling condition is strictly above _coolingThermoOff. Example: with
                        ' a value of 28, an hour at 28.1 counts and an hour at exactly 28 does
                        ' not.
                        If Convert.ToDouble(Me._weatherData(targetDate.Month)(targetDate.Day)(targetTime)) > Convert.ToDouble(Me._coolingThermoOff) Then
                            isCompleteDay = True
                            Exit For
                        End If
                    Next
                End If
                If isCompleteDay = True Then
                    numCoolingDays += 1
                End If
            End If
        Next

        '冷氣第二期間 計算
        If Me._isUseCoolingSecondPeriod = True Then
            ' The second cooling period is counted only when it is in use.
            For i As Integer = 0 To sumCoolingSecondDaysOfPeriod - 1

                ' 取 targetDate
                targetDate = Me._coolingSecondPeriod.StartDate.AddDays(i)
                targetWeek = GetWeek(targetDate.DayOfWeek)

                ' 檢查 是否為運行日 true = 運行日：run
                If Me._isOperateCooling(targetWeek) = True Then

                    ' 判斷過程：
                    Dim isCompleteDay As Boolean = False


                    '1. 確認 _weatherData 是否有當日資料
                    '2. 檢查是否有滿足條件的時段
                    '3. 計算總量 (符合時段數)

                    ' 判斷過程
                    If Me.CheckWeatherData(targetDate.Month, targetDate.Day) = True Then

                        '只要當日有一時段 符合條件 代表該日有符合條件的單位時間，則會計入『暖房運転日数』數或『冷房運転日数』
                        '缺資料不一定會少1天
                        For Each targetTime As Integer In Me._weatherData(targetDate.Month)(targetDate.Day).Keys

                            If Convert.ToDouble(Me._weatherData(targetDate.Month)(targetDate.Day)(targetTime)) > Convert.ToDouble(Me._coolingThermoOff) Then

                                isCompleteDay = True
                                Exit For
                            End If
                        Next

                    End If

                    If isCompleteDay = True Then
                        numCoolingDays += 1
                    End If

                End If

            Next

        End If

        ' Both totals go into one OperationDaysDetail, which replaces any earlier OperationDays
        ' result.
        Dim opeationDays As New ResultSPC.OperationDaysDetail
        opeationDays.Heating = numHeatingDays
        opeationDays.Cooling = numCoolingDays

        Me._seasonalPowerConsumption.ResultSPC.OperationDays = opeationDays
    End Sub

    ''' <summary>
    ''' 計算 各外氣溫度的運轉時數
    ''' </summary>
    ''' <param name="weatherData">每小時外氣溫度</param>
    ''' <remarks></remarks>
    Public Sub CalActiveHours(ByVal weatherData As Dictionary(Of FixedWeatherData.DateInfo, Decimal))
        ' Counts operating hours per outdoor temperature rounded to a whole degree, split into
        ' heating and cooling and keyed by that rounded temperature.
        Dim dicActiveHours As New Dictionary(Of Integer, ResultSPC.OperationDaysDetail)
        Dim activeHours As ResultSPC.OperationDaysDetail = New ResultSPC.OperationDaysDetail
        Dim outdoorTemperature As Integer = 0
        Dim isCooling As Boolean
        Dim thisDate As Date
        Dim targetTimes As List(Of Integer) = Nothing
        ' The input is copied into a list so it can be sorted without changing the caller's
        ' dictionary.
        Dim sortedWeatherData As New List(Of KeyValuePair(Of FixedWeatherData.DateInfo, Decimal))(weatherData)

        ' Sorting by ascending temperature means new temperature keys are added to dicActiveHours
        ' from coldest to warmest.
        sortedWeatherData.Sort(AddressOf CompareOutdoorTemperature)

        '建立變數 暖氣運作日, 冷氣運作日
        If Me._isExistOperateHeating = False Then
            CheckWorkingDays(Me._heatingRunTime, True)
            Me._isExistOperateHeating = True
        End If

        If Me._isExistOperateCooling = False Then
            CheckWorkingDays(Me._coolingRunTime, False)
            Me._isExistOperateCooling = True
        End If

        For Each hourData As KeyValuePair(Of FixedWeatherData.DateInfo, Decimal) In sortedWeatherData
            ' Math.Round on a Decimal rounds halves to the even neighbour: 2.5 becomes 2, 3.5
            ' becomes 4, and 27.6 becomes 28.
            outdoorTemperature = Convert.ToInt32(Math.Round(hourData.Value))
            ' The year comes from the heating first period's start, and month and day come from
            ' the data; a day 29 of month 2 throws unless that year is a leap year.
            thisDate = New Date(Me._heatingFirstPeriod.StartDate.Year, hourData.Key.Month, hourData.Key.Day)

            ' None means the date lies in no active period, so the hour is ignored.
            Dim withinPeriod As IsWithinThePeriod = JudgeWithinThePeriod(thisDate)
            If withinPeriod <> IsWithinThePeriod.None Then

                If withinPeriod = IsWithinThePeriod.Cooling Then
                    isCooling = True
                Else
                    isCooling = False
                End If

                ' 檢查 外氣溫度是否符合條件
                If isCooling = True Then
                    ' Cooling hours count from _coolingThermoOff upward and heating hours from
                    ' _heatingThermoOff downward. The equal value is included here, unlike the
                    ' strict tests in CalOparationDays.
                    If outdoorTemperature < Me._coolingThermoOff Then
                        Continue For
                    End If
                Else
                    If outdoorTemperature > Me._heatingThermoOff Then
                        Continue For
                    End If
                End If

                ' 檢查 是否為運行日
                Dim targetWeek As DataSPC.Weekly = GetWeek(thisDate.DayOfWeek)
                ' ContainsKey tests only that the weekday has an entry, not its True or False
                ' value. CheckWorkingDays adds all seven weekdays, so once the maps are built, the
                ' run-time hour list below decides which hours count.
                If isCooling = True Then
                    If Me._isOperateCooling.ContainsKey(targetWeek) = False Then
                        Continue For
                    End If
                Else
                    If Me._isOperateHeating.ContainsKey(targetWeek) = False Then
                        Continue For
                    End If
                End If

                ' 取得 運轉時段
                If isCooling = True Then
                    targetTimes = New List(Of Integer)
                    ' CheckTargetTime turns that weekday's SetTime into a list of hour numbers,
                    ' which is matched against the data's Time.
                    targetTimes = CheckTargetTime(Me._coolingRunTime(targetWeek))
                Else
                    targetTimes = New List(Of Integer)
                    targetTimes = CheckTargetTime(Me._heatingRunTime(targetWeek))
                End If

                ' Example: cooling hours at 27.6 and 28.4 both round to 28 and leave Cooling at 2
                ' under key 28.
                If targetTimes.Contains(hourData.Key.Time) Then
                    ' A new detail is filled from the stored counts plus one and put back under
                    ' the same key, so the stored entry is replaced rather than edited in place.
                    activeHours = New ResultSPC.OperationDaysDetail
                    If dicActiveHours.ContainsKey(outdoorTemperature) Then
                        activeHours.Heating = dicActiveHours(outdoorTemperature).Heating
                        activeHours.Cooling = dicActiveHours(outdoorTemperature).Cooling
                        If isCooling = True Then
                            activeHours.Cooling += 1
                        Else
                            activeHours.Heating += 1
                        End If
                        dicActiveHours(outdoorTemperature) = activeHours
                    Else
                        If isCooling = True Then
                            activeHours.Cooling = 1
                        Else
                            activeHours.Heating = 1
                        End If
                        dicActiveHours.Add(outdoorTemperature, activeHours)
                    End If
                End If

            End If
        Next

        ' The counts replace any earlier AnnualOutdoorActiveHours result.
        Me._seasonalPowerConsumption.ResultSPC.AnnualOutdoorActiveHours = dicActiveHours
    End Sub

    ''' <summary>
    ''' 計算 年間電力消費量及費用
    ''' </summary>
    ''' <returns>發生錯誤的類型</returns>
    ''' <remarks></remarks>
    Public Function CalAnnualEnergyCost() As CalSPC.ErrorType
        Me._errorType = ErrorType.None

        ' Monthly power consumption is computed first if it is missing; a failure stops here and
        ' its error type is returned.
        If Me._seasonalPowerConsumption.ResultSPC.MonthlyPowerConsumption.Count = 0 Then
            Me._errorType = CalPowerConsumptionTrend()
            If Me._errorType <> ErrorType.None Then
                Return Me._errorType
            End If
        End If

        ' The cost is worked out only for a system with electricity expense data, as the
        ' constructor reads its rates; without them the rates are Nothing.
        If Me._seasonalPowerConsumption.ElectricityExpenseData.ContainsKey(_ts.Key) AndAlso
           Me._seasonalPowerConsumption.ResultSPC.MonthlyEnergyCost.Count = 0 Then
            ' The empty-result check keeps CalEnergyCostTrend from adding the twelve months and 54
            ' weeks a second time, which would throw.
            Me._errorType = CalEnergyCostTrend()
            If Me._errorType <> ErrorType.None Then
                Return Me._errorType
            End If
        End If

        Dim energyCost As ResultSPC.EnergyCost = New ResultSPC.EnergyCost

        ' EnergyUse is the sum of the heating and cooling amounts over every monthly entry.
        For Each monthlyPower As KeyValuePair(Of Integer, ResultSPC.AnnualData) In Me._seasonalPowerConsumption.ResultSPC.MonthlyPowerConsumption
            energyCost.EnergyUse += monthlyPower.Value.Heating
            energyCost.EnergyUse += monthlyPower.Value.Cooling
        Next

        ' aoj is the sum of the heating and cooling costs over every monthly cost entry.
        If Me._seasonalPowerConsumption.ElectricityExpenseData IsNot Nothing Then
            For Each monthlyCost As KeyValuePair(Of Integer, ResultSPC.AnnualData) In Me._seasonalPowerConsumption.ResultSPC.MonthlyEnergyCost
                energyCost.aoj += monthlyCost.Value.Heating
                energyCost.aoj += monthlyCost.Value.Cooling
            Next
        End If

        ' This replaces any earlier AnnualEnergyCost. _errorType is None at this point, since any
        ' failure above has already returned.
        Me._seasonalPowerConsumption.ResultSPC.AnnualEnergyCost = energyCost

        Return Me._errorType
    End Function

#End Region

#Region "Private"

    ''' <summary>
    ''' 計算 運作總日数(日), 冷氣
    ''' </summary>
    ''' <param name="period"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalOparationDays(ByVal period As DataSPC.Period) As Integer
        ' Counts whole days from the start day through the end day, both included.
        Return (period.EndDate - period.StartDate).Days + 1
    End Function

    ''' <summary>
    ''' 取得星期天數
    ''' </summary>
    ''' <param name="targetWeek">指定星期</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetWeek(ByVal targetWeek As DayOfWeek) As Weekly
        ' Each of the seven DayOfWeek values maps one to one onto Weekly, so week is always
        ' assigned.
        Dim week As Weekly
        Select Case targetWeek
            Case DayOfWeek.Monday
                week = Weekly.Monday
            Case DayOfWeek.Tuesday
                week = Weekly.Tuesday
            Case DayOfWeek.Wednesday
                week = Weekly.Wednesday
            Case DayOfWeek.Thursday
                week = Weekly.Thursday
            Case DayOfWeek.Friday
                week = Weekly.Friday
            Case DayOfWeek.Saturday
                week = Weekly.Saturday
            Case DayOfWeek.Sunday
                week = Weekly.Sunday
        End Select
        Return week
    End Function

    ''' <summary>
    ''' 檢查 星期是否為 運作日
    ''' </summary>
    ''' <param name="Weekly">運算日</param>
    ''' <param name="isHeating">是否為 暖氣；不是就為冷氣</param>
    ''' <remarks></remarks>
    Private Sub CheckWorkingDays(ByVal Weekly As Dictionary(Of DataSPC.Weekly, SetTime), ByVal isHeating As Boolean)
        ' Builds one map from weekday to whether any hour is set, reading all seven keys from the
        ' given run-time map, which must hold every weekday. isHeating chooses the target map. Add
        ' throws if that map already holds a weekday, which is why callers guard with the _isExist
        ' flags.
        If isHeating = True Then
            Me._isOperateHeating.Add(DataSPC.Weekly.Monday, Me.CheckSetTime(Weekly(DataSPC.Weekly.Monday)))
            Me._isOperateHeating.Add(DataSPC.Weekly.Tuesday, Me.CheckSetTime(Weekly(DataSPC.Weekly.Tuesday)))
            Me._isOperateHeating.Add(DataSPC.Weekly.Wednesday, Me.CheckSetTime(Weekly(DataSPC.Weekly.Wednesday)))
            Me._isOperateHeating.Add(DataSPC.Weekly.Thursday, Me.CheckSetTime(Weekly(DataSPC.Weekly.Thursday)))
            Me._isOperateHeating.Add(DataSPC.Weekly.Friday, Me.CheckSetTime(Weekly(DataSPC.Weekly.Friday)))
            Me._isOperateHeating.Add(DataSPC.Weekly.Saturday, Me.CheckSetTime(Weekly(DataSPC.Weekly.Saturday)))
            Me._isOperateHeating.Add(DataSPC.Weekly.Sunday, Me.CheckSetTime(Weekly(DataSPC.Weekly.Sunday)))
        Else
            Me._isOperateCooling.Add(DataSPC.Weekly.Monday, Me.CheckSetTime(Weekly(DataSPC.Weekly.Monday)))
            Me._isOperateCooling.Add(DataSPC.Weekly.Tuesday, Me.CheckSetTime(Weekly(DataSPC.Weekly.Tuesday)))
            Me._isOperateCooling.Add(DataSPC.Weekly.Wednesday, Me.CheckSetTime(Weekly(DataSPC.Weekly.Wednesday)))
            Me._isOperateCooling.Add(DataSPC.Weekly.Thursday, Me.CheckSetTime(Weekly(DataSPC.Weekly.Thursday)))
            Me._isOperateCooling.Add(DataSPC.Weekly.Friday, Me.CheckSetTime(Weekly(DataSPC.Weekly.Friday)))
            Me._isOperateCooling.Add(DataSPC.Weekly.Saturday, Me.CheckSetTime(Weekly(DataSPC.Weekly.Saturday)))
            Me._isOperateCooling.Add(DataSPC.Weekly.Sunday, Me.CheckSetTime(Weekly(DataSPC.Weekly.Sunday)))
        End If
    End Sub

    ''' <summary>
    ''' 檢查該時間設定是否有值，如果有值（已設定時數），代表該日為 運作日，回傳為 true；例外情況為 false
    ''' </summary>
    ''' <param name="setTime">該時間設定值</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckSetTime(ByVal setTime As SetTime) As Boolean
        ' Tests the 24 hourly flags Zero through TwentyThree in order, and once one is True the
        ' rest are skipped. Example: only Eighteen set gives True, and no flag set gives False.
        Dim isCheck As Boolean = False

        If isCheck = False AndAlso setTime.Zero = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.One = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Two = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Three = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Four = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Five = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Six = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Seven = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Eight = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Nine = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Ten = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Eleven = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Twelve = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Thirteen = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Fourteen = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Fifteen = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Sixteen = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Seventeen = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Eighteen = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Nineteen = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.Twenty = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.TwentyOne = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.TwentyTwo = True Then
            isCheck = True
        End If

        If isCheck = False AndAlso setTime.TwentyThree = True Then
            isCheck = True
        End If

        '如果有值（已設定時數），代表該日為 運作日，回傳為 true；例外情況為 false
        Return isCheck
    End Function

    ''' <summary>
    ''' 比較 外氣溫度
    ''' </summary>
    ''' <param name="tempA">比較對象 A</param>
    ''' <param name="tempB">比較對象 B</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CompareOutdoorTemperature(ByVal tempA As KeyValuePair(Of FixedWeatherData.DateInfo, Decimal), ByVal tempB As KeyValuePair(Of FixedWeatherData.DateInfo, Decimal)) As Object
        ' Decimal.CompareTo gives a negative, zero or positive result, which orders the list from
        ' lowest to highest temperature. List.Sort is not stable, so hours with equal temperatures
        ' keep no set order.
        Return tempA.Value.CompareTo(tempB.Value)
    End Function

    ''' <summary>
    ''' 判斷 指定日期屬於 暖氣期間 或 冷氣期間
    ''' </summary>
    ''' <param name="thisDate">指定日期</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function JudgeWithinThePeriod(ByVal thisDate As Date) As CalSPC.IsWithinThePeriod
        ' Checks the periods in a fixed order and keeps the first match: first heating, second
        ' heating when the second period belongs to heating, cooling, then second cooling when it
        ' belongs to cooling. A date in an overlapping heating and cooling period is therefore
        ' Heating.
        Dim withinPeriod As CalSPC.IsWithinThePeriod = IsWithinThePeriod.None
        ' Rebuilding the bounds from year, month and day drops any time of day, so only calendar
        ' dates are compared, year included.
        Dim startDate As Date = New Date(Me._heatingFirstPeriod.StartDate.Year, Me._heatingFirstPeriod.StartDate.Month, Me._heatingFirstPeriod.StartDate.Day)
        Dim endDate As Date = New Date(Me._heatingFirstPeriod.EndDate.Year, Me._heatingFirstPeriod.EndDate.Month, Me._heatingFirstPeriod.EndDate.Day)

        ' 暖氣第一期間
        If ComparePeriod(thisDate, startDate, endDate) Then
            withinPeriod = IsWithinThePeriod.Heating
        End If

        ' 暖氣第二期間
        If withinPeriod = IsWithinThePeriod.None AndAlso Me._isUseCoolingSecondPeriod = False Then
            startDate = New Date(Me._heatingSecondPeriod.StartDate.Year, Me._heatingSecondPeriod.StartDate.Month, Me._heatingSecondPeriod.StartDate.Day)
            endDate = New Date(Me._heatingSecondPeriod.EndDate.Year, Me._heatingSecondPeriod.EndDate.Month, Me._heatingSecondPeriod.EndDate.Day)
            If ComparePeriod(thisDate, startDate, endDate) Then
                withinPeriod = IsWithinThePeriod.Heating
            End If
        End If

        ' 冷氣第一期間
        If withinPeriod = IsWithinThePeriod.None Then
            startDate = New Date(Me._coolingPeriod.StartDate.Year, Me._coolingPeriod.StartDate.Month, Me._coolingPeriod.StartDate.Day)
            endDate = New Date(Me._coolingPeriod.EndDate.Year, Me._coolingPeriod.EndDate.Month, Me._coolingPeriod.EndDate.Day)
            If ComparePeriod(thisDate, startDate, endDate) Then
                withinPeriod = IsWithinThePeriod.Cooling
            End If
        End If

        ' 冷氣第二期間
        If withinPeriod = IsWithinThePeriod.None AndAlso Me._isUseCoolingSecondPeriod = True Then
            startDate = New Date(Me._coolingSecondPeriod.StartDate.Year, Me._coolingSecondPeriod.StartDate.Month, Me._coolingSecondPeriod.StartDate.Day)
            endDate = New Date(Me._coolingSecondPeriod.EndDate.Year, Me._coolingSecondPeriod.EndDate.Month, Me._coolingSecondPeriod.EndDate.Day)
            If ComparePeriod(thisDate, startDate, endDate) Then
                withinPeriod = IsWithinThePeriod.Cooling
            End If
        End If

        Return withinPeriod
    End Function

    ''' <summary>
    ''' 判斷 指定日期是否在期間內
    ''' </summary>
    ''' <param name="thisDate">指定日期</param>
    ''' <param name="startDate">開始日</param>
    ''' <param name="endDate">結束日</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ComparePeriod(ByVal thisDate As Date, ByVal startDate As Date, ByVal endDate As Date) As Boolean
        ' Both ends are included: a date equal to either bound matches, and any other date must be
        ' strictly after the start and strictly before the end. Example: bounds on the 1st and
        ' 30th of a month accept the 1st, the 15th and the 30th.
        Dim isWithin As Boolean = False

        ' Equal bounds make the test fail for every date, so a one-day period matches nothing.
        If Date.Compare(startDate, endDate) <> 0 Then
            If Date.Compare(thisDate, startDate) = 0 OrElse Date.Compare(thisDate, endDate) = 0 Then
                isWithin = True
            End If

            If isWithin = False AndAlso Date.Compare(thisDate, startDate) = 1 AndAlso Date.Compare(thisDate, endDate) = -1 Then
                isWithin = True
            End If
        End If

        Return isWithin
    End Function

#End Region

#End Region

End Class
