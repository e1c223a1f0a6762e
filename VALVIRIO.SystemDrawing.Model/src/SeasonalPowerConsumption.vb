' Holds the state of one seasonal power consumption calculation on a drawing: the calculation
' input (DataSPC), the result object, electricity cost data per system key, the calculation
' constants and up to ten chart bitmaps. The constructor builds every non-bitmap member from the
' document, so the dictionaries exist before LoadXml adds to them. LoadXml and AppendXml
' round-trip the input and the per-system cost data as a DataSPC element plus an
' ElectricityExpenseDatas element of Datas children. DeleteSystemSPC keeps DataSPC's per-system
' collections and the cost dictionary in step by removing one system key from all of them, and
' DisposeChartBitmap releases the chart images.
Imports Belnedex.DrawingObjects
Imports ST.Common
Imports System.Drawing

''' <summary>
''' Every field except the chart bitmaps is assigned in the constructor; the bitmaps stay Nothing
''' until a caller sets them through their properties, so each one may be Nothing at any time.
''' </summary>
Public Class SeasonalPowerConsumption
    ''' <summary>
    ''' 図面クラス
    ''' </summary>
    Private _document As Document = Nothing

    ''' <summary>
    ''' 計算データクラス
    ''' </summary>
    Private _dataSPC As DataSPC = Nothing

    ''' <summary>
    ''' 計算結果クラス
    ''' </summary>
    Private _resultSPC As ResultSPC = Nothing

    ''' <summary>
    ''' 季節別電力消費量計算-電力料金の計算に必要なデータの辞書
    ''' </summary>
    Private _electricityExpenseDatas As Dictionary(Of Integer, ElectricityExpense) = Nothing

    ''' <summary>
    ''' グラフ用:日平均気温のBmitmapデータ
    ''' </summary>
    Private _chartAverageDailyTemperatureBitmap As Bitmap = Nothing

    ''' <summary>
    ''' グラフ用:冷房、暖房の稼働日数のBmitmapデータ
    ''' </summary>
    Private _chartOperationDaysBitmap As Bitmap = Nothing

    ''' <summary>
    ''' グラフ用:年間の容量変化のBmitmapデータ
    ''' </summary>
    Private _chartCapacityTrendBitmap As Bitmap = Nothing

    ''' <summary>
    ''' グラフ用:月間電力量消費量推移のBmitmapデータ
    ''' </summary>
    Private _chartMonthlyPowerConsumptionTrendBitmap As Bitmap = Nothing

    ''' <summary>
    ''' グラフ用:週間電力量消費量推移のBmitmapデータ
    ''' </summary>
    Private _chartWeeklyPowerConsumptionTrendBitmap As Bitmap = Nothing

    ''' <summary>
    ''' グラフ用:月間電力料金推移のBmitmapデータ
    ''' </summary>
    Private _chartMonthlyEnergyCostTrendBitmap As Bitmap = Nothing

    ''' <summary>
    ''' グラフ用:週間電力料金推移のBmitmapデータ
    ''' </summary>
    Private _chartWeeklyEnergyCostTrendBitmap As Bitmap = Nothing

    ''' <summary>
    ''' グラフ用:年間外気温度のBmitmapデータ
    ''' </summary>
    Private _chartYearlyOutdoorTemperatureBitmap As Bitmap = Nothing

    ''' <summary>
    ''' グラフ用:年間エネルギーコストのBmitmapデータ
    ''' </summary>
    Private _chartAnnualEnergyCostBitmap As Bitmap = Nothing

    ''' <summary>
    ''' グラフ用:年間外気稼働時間のBmitmapデータ
    ''' </summary>
    Private _chartAnnualOutdoorActiveHoursBitmap As Bitmap = Nothing

    ''' <summary>
    ''' 計算処理で必要な定数値クラス
    ''' </summary>
    Private _calculateSpcDatas As FixedCalcSpcDatas = Nothing

    ''' <summary>
    ''' DataSPC設定
    ''' </summary>
    Public Property DataSPC As DataSPC
        Get
            Return _dataSPC
        End Get
        Set(value As DataSPC)
            ' Replacing the DataSPC makes LoadXml, AppendXml and DeleteSystemSPC work on the new
            ' object from then on; DeleteSystemSPC dereferences it without a Nothing check, so it
            ' must not be set to Nothing before that call.
            _dataSPC = value
        End Set
    End Property

    ''' <summary>
    ''' ResultSPC設定
    ''' </summary>
    Public ReadOnly Property ResultSPC As ResultSPC
        Get
            ' Read-only: the ResultSPC is created once in the constructor and this class never
            ' replaces it.
            Return _resultSPC
        End Get
    End Property

    ''' <summary>
    ''' 電力料金データ
    ''' </summary>
    Public Property ElectricityExpenseData As Dictionary(Of Integer, ElectricityExpense)
        Get
            Return _electricityExpenseDatas
        End Get
        Set(value As Dictionary(Of Integer, ElectricityExpense))
            ' The assigned dictionary is the one LoadXml adds to and DeleteSystemSPC removes from;
            ' both of those dereference it directly, while AppendXml tolerates Nothing and then
            ' writes an empty ElectricityExpenseDatas element.
            _electricityExpenseDatas = value
        End Set
    End Property

    ''' <summary>
    ''' 代表地点の気象情報
    ''' </summary>
    Public ReadOnly Property WeatherData As FixedWeatherData
        Get
            ' Nothing is stored per instance here; each read goes through FixedDatas.WeatherData.
            Return FixedDatas.WeatherData
        End Get
    End Property

    ''' <summary>
    ''' グラフ用:日平均気温のBmitmapデータ
    ''' </summary>
    Public Property ChartAverageDailyTemperatureBitmap As Bitmap
        Get
            Return _chartAverageDailyTemperatureBitmap
        End Get
        Set(value As Bitmap)
            ' The setter overwrites the reference without disposing the previous bitmap, and
            ' DisposeChartBitmap only reaches whatever is assigned at the time it runs; the same
            ' holds for every chart bitmap property below.
            _chartAverageDailyTemperatureBitmap = value
        End Set
    End Property

    ''' <summary>
    ''' グラフ用:冷房、暖房の稼働日数のBmitmapデータ
    ''' </summary>
    Public Property ChartOperationDaysBitmap As Bitmap
        Get
            Return _chartOperationDaysBitmap
        End Get
        Set(value As Bitmap)
            _chartOperationDaysBitmap = value
        End Set
    End Property

    ''' <summary>
    ''' グラフ用:年間の容量変化のBmitmapデータ
    ''' </summary>
    Public Property ChartCapacityTrendBitmap As Bitmap
        Get
            Return _chartCapacityTrendBitmap
        End Get
        Set(value As Bitmap)
            _chartCapacityTrendBitmap = value
        End Set
    End Property

    ''' <summary>
    ''' グラフ用:月間電力量消費量推移のBmitmapデータ
    ''' </summary>
    Public Property ChartMonthlyPowerConsumptionTrendBitmap As Bitmap
        Get
            Return _chartMonthlyPowerConsumptionTrendBitmap
        End Get
        Set(value As Bitmap)
            _chartMonthlyPowerConsumptionTrendBitmap = value
        End Set
    End Property

    ''' <summary>
    ''' グラフ用:週間電力量消費量推移のBmitmapデータ
    ''' </summary>
    Public Property ChartWeeklyPowerConsumptionTrendBitmap As Bitmap
        Get
            Return _chartWeeklyPowerConsumptionTrendBitmap
        End Get
        Set(value As Bitmap)
            _chartWeeklyPowerConsumptionTrendBitmap = value
        End Set
    End Property

    ''' <summary>
    ''' グラフ用:月間電力料金推移のBmitmapデータ
    ''' </summary>
    Public Property ChartMonthlyEnergyCostTrendBitmap As Bitmap
        Get
            Return _chartMonthlyEnergyCostTrendBitmap
        End Get
        Set(value As Bitmap)
            _chartMonthlyEnergyCostTrendBitmap = value
        End Set
    End Property

    ''' <summary>
    ''' グラフ用:週間電力料金推移のBmitmapデータ
    ''' </summary>
    Public Property ChartWeeklyEnergyCostTrendBitmap As Bitmap
        Get
            Return _chartWeeklyEnergyCostTrendBitmap
        End Get
        Set(value As Bitmap)
            _chartWeeklyEnergyCostTrendBitmap = value
        End Set
    End Property

    ''' <summary>
    ''' グラフ用:年間外気温度のBmitmapデータ
    ''' </summary>
    Public Property ChartYearlyOutdoorTemperatureBitmap As Bitmap
        Get
            Return _chartYearlyOutdoorTemperatureBitmap
        End Get
        Set(value As Bitmap)
            _chartYearlyOutdoorTemperatureBitmap = value
        End Set
    End Property

    ''' <summary>
    ''' グラフ用:年間エネルギーコストのBmitmapデータ
    ''' </summary>
    Public Property ChartAnnualEnergyCostBitmap As Bitmap
        Get
            Return _chartAnnualEnergyCostBitmap
        End Get
        Set(value As Bitmap)
            _chartAnnualEnergyCostBitmap = value
        End Set
    End Property

    ''' <summary>
    ''' グラフ用:年間外気稼働時間のBmitmapデータ
    ''' </summary>
    Public Property ChartAnnualOutdoorActiveHoursBitmap As Bitmap
        Get
            Return _chartAnnualOutdoorActiveHoursBitmap
        End Get
        Set(value As Bitmap)
            _chartAnnualOutdoorActiveHoursBitmap = value
        End Set
    End Property

    ''' <summary>
    ''' 計算処理で必要な定数値クラス
    ''' </summary>
    Public Property CaluculateSpcDatas As FixedCalcSpcDatas
        Get
            Return _calculateSpcDatas
        End Get
        Set(value As FixedCalcSpcDatas)
            ' Replaces the constants object created in the constructor; the matching functions
            ' below take their FixedCalcSpcData entries as arguments and do not read this
            ' property.
            _calculateSpcDatas = value
        End Set
    End Property

    ''' <summary>
    ''' 計算定数の条件一致（システム区分・冷暖・地域）
    ''' </summary>
    Public Function MatchCondOfCalution(ByVal data As FixedCalcSpcData, ByVal fou As FixedOutdoorUnit, ByVal processMode As Integer, ByVal targetReg As GlobalModule.SpcRegionEnum) As Boolean
        ' All three conditions must hold: the same system division key as the outdoor unit, the
        ' same cooling/heating mode value, and an exact region match in the entry's region list.
        Return data.DivisionKey = fou.DivisionKey AndAlso data.CoolingOrHeating = processMode AndAlso data.SpcRegionEnumList.Contains(targetReg)
    End Function

    ''' <summary>
    ''' 計算定数の条件一致（地域は±10）
    ''' </summary>
    Public Function MatchCondOfCalutionPlusMinus10(ByVal data As FixedCalcSpcData, ByVal fou As FixedOutdoorUnit, ByVal processMode As Integer, ByVal targetReg As GlobalModule.SpcRegionEnum) As Boolean
        ' Same division and mode test as MatchCondOfCalution, but the region matches when any
        ' listed region's numeric enum value lies within 10 of the target, ends included. For
        ' example, with a target value of 30, a listed value of 20 or 40 matches and 41 does not;
        ' an empty region list never matches.
        Return data.DivisionKey = fou.DivisionKey AndAlso data.CoolingOrHeating = processMode AndAlso data.SpcRegionEnumList.Any(Function(reg) Math.Abs(reg - targetReg) <= 10)
    End Function

    ''' <summary>
    ''' コンストラクタ
    ''' <param name="document">図面クラス</param>
    ''' </summary>
    Public Sub New(document As Document)
        ' The DataSPC is tied to the document given here, and the electricity dictionary starts
        ' empty so LoadXml can add entries without creating it.
        _document = document
        ' 計算データクラス設定
        _dataSPC = New DataSPC(_document)
        ' 計算に必要な定数値クラス初期設定
        _calculateSpcDatas = New FixedCalcSpcDatas
        ' 電力料金データ
        _electricityExpenseDatas = New Dictionary(Of Integer, ElectricityExpense)
        ' 計算結果クラス
        _resultSPC = New ResultSPC
    End Sub

    ''' <summary>
    ''' XML読み込み
    ''' </summary>
    ''' <param name="parent">読み込みデータ</param>
    Public Overridable Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        Dim node As System.Xml.XmlElement = Nothing

        ' DataSPC
        node = parent("DataSPC")
        ' parent("DataSPC") gives the first child element with that name, or Nothing; when it is
        ' absent, the DataSPC built in the constructor is kept unchanged.
        If node IsNot Nothing Then
            Me.DataSPC.LoadXml(node)
        End If

        ' ElectricityExpenseData
        node = parent("ElectricityExpenseDatas")
        If node IsNot Nothing Then
            Dim electricityExpense As ElectricityExpense
            Dim systemKey As Integer

            ' Each child element becomes one ElectricityExpense keyed by its SystemKey, and
            ' entries already in the dictionary are kept.
            For Each xmlNode As Xml.XmlElement In node.ChildNodes
                electricityExpense = New ElectricityExpense
                ' A missing SystemKey attribute yields "0", so such an entry is stored under key
                ' 0; a non-numeric value makes CInt throw.
                systemKey = CInt(XmlTools.GetAttributeValue(xmlNode, "SystemKey", "0"))
                electricityExpense.LoadXml(xmlNode)
                ' Dictionary.Add throws ArgumentException when the key already exists, so two
                ' children with the same SystemKey, or a key that is already loaded, stop the load
                ' partway with earlier entries already added.
                Me.ElectricityExpenseData.Add(systemKey, electricityExpense)
            Next
        End If

    End Sub

    ''' <summary>
    ''' XML書き込み
    ''' </summary>
    ''' <param name="parent">書き込み先</param>
    Public Overridable Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        Dim node As System.Xml.XmlElement = Nothing
        Dim child As System.Xml.XmlElement = Nothing

        ' 計算データ
        If _dataSPC IsNot Nothing Then
            ' The DataSPC element is written only when an input object exists; LoadXml treats a
            ' missing element as "keep the constructed default".
            node = XmlTools.AppendElement(parent, "DataSPC")
            Me.DataSPC.AppendXml(node)
        End If

        ' ElectricityExpenseData
        node = XmlTools.AppendElement(parent, "ElectricityExpenseDatas")
        ' The ElectricityExpenseDatas element is appended above even when the dictionary is
        ' Nothing or empty, so the output always contains it, possibly with no children.
        If Me.ElectricityExpenseData IsNot Nothing Then
            For Each key As KeyValuePair(Of Integer, ElectricityExpense) In Me.ElectricityExpenseData
                ' One Datas child per dictionary entry carries the key as SystemKey, followed by
                ' that entry's own serialized content; LoadXml reads these children back one by
                ' one.
                child = XmlTools.AppendElement(node, "Datas")
                XmlTools.AppendValue(child, "SystemKey", key.Key.ToString())
                key.Value.AppendXml(child)
            Next
        End If

    End Sub

    ''' <summary>
    ''' ChartBitmapの破棄
    ''' </summary>
    Public Sub DisposeChartBitmap()
        ' 日平均気温Bmitmap破棄
        If _chartAverageDailyTemperatureBitmap IsNot Nothing Then
            ' Disposal does not set the fields to Nothing, so the properties still return the
            ' disposed bitmaps; assign new ones before drawing or saving them again. Each Nothing
            ' check lets the method run whether or not a chart was ever created.
            _chartAverageDailyTemperatureBitmap.Dispose()
        End If

        ' 冷房、暖房の稼働日数のBmitmap破棄
        If _chartOperationDaysBitmap IsNot Nothing Then
            _chartOperationDaysBitmap.Dispose()
        End If

        ' 年間の容量変化のBmit破棄
        If _chartCapacityTrendBitmap IsNot Nothing Then
            _chartCapacityTrendBitmap.Dispose()
        End If

        ' 月間電力量消費のBmap破棄
        If _chartMonthlyPowerConsumptionTrendBitmap IsNot Nothing Then
            _chartMonthlyPowerConsumptionTrendBitmap.Dispose()
        End If

        ' 週間電力量消費料のBmitmap破棄
        If _chartWeeklyPowerConsumptionTrendBitmap IsNot Nothing Then
            _chartWeeklyPowerConsumptionTrendBitmap.Dispose()
        End If

        ' 月間電力料金推移のBit破棄
        If _chartMonthlyEnergyCostTrendBitmap IsNot Nothing Then
            _chartMonthlyEnergyCostTrendBitmap.Dispose()
        End If

        ' 週間電力料金推移のBit破棄
        If _chartWeeklyEnergyCostTrendBitmap IsNot Nothing Then
            _chartWeeklyEnergyCostTrendBitmap.Dispose()
        End If

        ' 年間外気温度のBit破棄
        If _chartYearlyOutdoorTemperatureBitmap IsNot Nothing Then
            _chartYearlyOutdoorTemperatureBitmap.Dispose()
        End If

        ' 年間電力料金のBit破棄
        If _chartAnnualEnergyCostBitmap IsNot Nothing Then
            _chartAnnualEnergyCostBitmap.Dispose()
        End If

        ' 年間外気稼働時間のBit破棄
        If _chartAnnualOutdoorActiveHoursBitmap IsNot Nothing Then
            ' This is the last of the ten bitmap fields; a chart bitmap added to the class needs
            ' its own block here to be released.
            _chartAnnualOutdoorActiveHoursBitmap.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' 季節別電力消費量計算-パラメータ/運転条件で、システム選択上限を超える為、システムを破棄する
    ''' </summary>
    ''' <param name="systemKey">破棄するシステムキー</param>
    Public Sub DeleteSystemSPC(ByVal systemKey As Integer)
        ' 既存のシステムの判断の為に設定(_dataSPC)よりシステムキー、その他削除処理
        ' システムキー
        If _dataSPC.SystemKeyList.Contains(systemKey) Then
            ' The new list is discarded at once: the key is removed from the list the getter
            ' returns, and the list is assigned back through the setter. The removal therefore
            ' takes effect whether the getter hands out the stored list or a copy. List.Remove
            ' drops only the first occurrence of the key.
            Dim systemKeyList As New List(Of Integer)
            systemKeyList = _dataSPC.SystemKeyList
            systemKeyList.Remove(systemKey)
            _dataSPC.SystemKeyList = systemKeyList
        End If

        '国
        If _dataSPC.CountryList.ContainsKey(systemKey) Then
            ' Same get, remove and set-back pattern as the key list, applied to the country map;
            ' each block below repeats it for one more per-system dictionary, and a key that is
            ' absent leaves that dictionary untouched.
            Dim countryList As New Dictionary(Of Integer, String)
            countryList = _dataSPC.CountryList
            countryList.Remove(systemKey)
            _dataSPC.CountryList = countryList
        End If

        '都市
        If _dataSPC.CityList.ContainsKey(systemKey) Then
            Dim cityList As New Dictionary(Of Integer, String)
            cityList = _dataSPC.CityList
            cityList.Remove(systemKey)
            _dataSPC.CityList = cityList
        End If

        ' 暖房:サーモオフ [℃]
        If _dataSPC.HeatingThermoOffValues.ContainsKey(systemKey) Then
            Dim heatingThermoOffValues As New Dictionary(Of Integer, Decimal)
            heatingThermoOffValues = _dataSPC.HeatingThermoOffValues
            heatingThermoOffValues.Remove(systemKey)
            _dataSPC.HeatingThermoOffValues = heatingThermoOffValues
        End If

        ' 冷房:サーモオフ [℃]
        If _dataSPC.CoolingThermoOffValues.ContainsKey(systemKey) Then
            Dim coolingThermoOffValues As New Dictionary(Of Integer, Decimal)
            coolingThermoOffValues = _dataSPC.CoolingThermoOffValues
            coolingThermoOffValues.Remove(systemKey)
            _dataSPC.CoolingThermoOffValues = coolingThermoOffValues
        End If

        ' 暖房Period1
        If _dataSPC.FirstHeatingPeriod.ContainsKey(systemKey) Then
            Dim firstHeatingPeriod As New Dictionary(Of Integer, DataSPC.Period)
            firstHeatingPeriod = _dataSPC.FirstHeatingPeriod
            firstHeatingPeriod.Remove(systemKey)
            _dataSPC.FirstHeatingPeriod = firstHeatingPeriod
        End If

        ' 暖房Period2
        If _dataSPC.SecondHeatingPeriod.ContainsKey(systemKey) Then
            Dim secondHeatingPeriod As New Dictionary(Of Integer, DataSPC.Period)
            secondHeatingPeriod = _dataSPC.SecondHeatingPeriod
            secondHeatingPeriod.Remove(systemKey)
            _dataSPC.SecondHeatingPeriod = secondHeatingPeriod
        End If

        ' 冷房Period
        If _dataSPC.CoolingPeriod.ContainsKey(systemKey) Then
            Dim coolingPeriod As New Dictionary(Of Integer, DataSPC.Period)
            coolingPeriod = _dataSPC.CoolingPeriod
            coolingPeriod.Remove(systemKey)
            _dataSPC.CoolingPeriod = coolingPeriod
        End If

        ' 暖房運転時間
        If _dataSPC.HeatingRunTimes.ContainsKey(systemKey) Then
            ' The whole per-weekday run-time table of the system is dropped together with its key.
            Dim heatingRunTimes As New Dictionary(Of Integer, Dictionary(Of DataSPC.Weekly, DataSPC.SetTime))
            heatingRunTimes = _dataSPC.HeatingRunTimes
            heatingRunTimes.Remove(systemKey)
            _dataSPC.HeatingRunTimes = heatingRunTimes
        End If

        ' 冷房運転時間
        If _dataSPC.CoolingRunTimes.ContainsKey(systemKey) Then
            Dim coolingRunTimes As New Dictionary(Of Integer, Dictionary(Of DataSPC.Weekly, DataSPC.SetTime))
            coolingRunTimes = _dataSPC.CoolingRunTimes
            coolingRunTimes.Remove(systemKey)
            _dataSPC.CoolingRunTimes = coolingRunTimes
        End If

        ' 冷房設定使用
        If _dataSPC.UseCoolingSetting.ContainsKey(systemKey) Then
            Dim useCoolingSetting As New Dictionary(Of Integer, Boolean)
            useCoolingSetting = _dataSPC.UseCoolingSetting
            useCoolingSetting.Remove(systemKey)
            _dataSPC.UseCoolingSetting = useCoolingSetting
        End If

        ' The cost dictionary is the field itself, so the removal acts on the stored instance.
        ' After this step the key is gone from the key list, from every per-system dictionary
        ' handled above and from the cost data, so AppendXml no longer writes anything for that
        ' system.
        If _electricityExpenseDatas.ContainsKey(systemKey) Then
            ' 電力料金
            Dim electricityExpenseDatas As New Dictionary(Of Integer, ElectricityExpense)
            electricityExpenseDatas = _electricityExpenseDatas
            electricityExpenseDatas.Remove(systemKey)
            _electricityExpenseDatas = electricityExpenseDatas
        End If

    End Sub

End Class
