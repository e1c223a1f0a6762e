''' <summary>
''' SPC計算結果格納用クラス
''' </summary>
''' <remarks></remarks>
Public Class ResultSPC

    ''' <summary>
    ''' Occupancy hour
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure OperationDaysDetail
        ''' <summary> Heating：日数 </summary>
        Public Heating As Integer

        ''' <summary> Cooling：日数</summary>
        Public Cooling As Integer
    End Structure
    ''' <summary>
    ''' OperationDaysDetail is a structure, so the property hands out a copy. Change it by assigning
    ''' a whole new value to OperationDays.
    ''' </summary>
    Private _operationDays As OperationDaysDetail


    ''' <summary>
    ''' <para>Alll System Features</para>
    ''' <para>Key : SystemID_HM or SystemID_SHC or SystemID_FC</para>
    ''' <para>------------------------------------ </para>
    ''' <para>▲	Monthly Power Consumption Data aggregation　…　As Heat Need</para>
    ''' <para>▲	Monthly Primary Energy Consumption Data aggregation　…　As Heat Source</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure CapacityValue

        ''' <summary>
        ''' 月別必要負荷
        ''' </summary>
        Public BuildingLoad As Decimal

        ''' <summary>
        ''' 月別システム容量
        ''' </summary>
        Public SystemCapacity As Decimal

    End Structure

    Private _capacityTrend As Dictionary(Of Integer, CapacityValue)


    ''' <summary>
    ''' <para>月別・各システム毎、冷房・暖房の累計電力量 [kW]</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure AnnualData

        ''' <summary>
        ''' 月別暖房値
        ''' </summary>
        ''' <remarks></remarks>
        Public Heating As Decimal

        ''' <summary>
        ''' 月別冷房値
        ''' </summary>
        ''' <remarks></remarks>
        Public Cooling As Decimal

    End Structure

    ''' <summary>
    ''' AnnualData values are structures, so a field cannot be set through the dictionary indexer.
    ''' Read the value, change it and store it back.
    ''' </summary>
    Private _monthlyPowerConsumption As Dictionary(Of Integer, AnnualData)

    ''' <summary>
    ''' <para>週毎・各システム毎、冷房・暖房の累計電力量 [kW]</para>
    ''' </summary>
    ''' <remarks></remarks>
    Private _weeklyPowerConsumption As Dictionary(Of Integer, AnnualData)


    ''' <summary>
    ''' <para>月別・各システム毎、保健会費 [円]、エネルギー費 [円]</para>
    ''' </summary>
    ''' <remarks></remarks>
    Private _monthlyEnergyCost As Dictionary(Of Integer, AnnualData)


    ''' <summary>
    ''' <para>週別・各システム毎、保健会費 [円]、エネルギー費 [円]</para>
    ''' </summary>
    ''' <remarks></remarks>
    Private _weeklyEnergyCost As Dictionary(Of Integer, AnnualData)

    ''' <summary>
    ''' <para>月別。外気で冷房運転可能な日数</para>
    ''' </summary>
    ''' <remarks></remarks>
    Private _annualOutdoorActiveHours As Dictionary(Of Integer, OperationDaysDetail)

    ''' <summary>
    ''' <para>年間・エネルギー費 [円]</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure EnergyCost

        ''' <summary>
        ''' 年間暖房基本料
        ''' </summary>
        ''' <remarks></remarks>
        Public EnergyUse As Decimal

        ''' <summary>
        ''' 月別エネルギー費
        ''' </summary>
        ''' <remarks></remarks>
        Public aoj As Decimal

    End Structure

    ''' <summary>
    ''' EnergyCost is a structure too, so AnnualEnergyCost is read and written as a whole.
    ''' </summary>
    Private _annualEnergyCost As EnergyCost

#Region " プロパティ "

    ''' <summary>
    ''' <para>Operation Days Detail</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public Property OperationDays As OperationDaysDetail
        Get
            Return _operationDays
        End Get
        Set(value As OperationDaysDetail)
            _operationDays = value
        End Set
    End Property

    ''' <summary>
    ''' 月別・各システム毎、冷房・暖房の累計電力量 [kW]
    ''' </summary>
    ''' <remarks></remarks>
    Public Property MonthlyPowerConsumption As Dictionary(Of Integer, AnnualData)
        Get
            ' The getter returns the live dictionary, so adding to it changes this result
            ' directly; the same holds for the other dictionary properties.
            Return _monthlyPowerConsumption
        End Get
        Set(value As Dictionary(Of Integer, AnnualData))
            _monthlyPowerConsumption = value
        End Set
    End Property

    ''' <summary>
    ''' <para>週毎・各システム毎、冷房・暖房の累計電力量 [kW]</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public Property WeeklyPowerConsumption As Dictionary(Of Integer, AnnualData)
        Get
            Return _weeklyPowerConsumption
        End Get
        Set(value As Dictionary(Of Integer, AnnualData))
            _weeklyPowerConsumption = value
        End Set
    End Property

    ''' <summary>
    ''' <para>月別・各システム毎、保健会費 [円]、エネルギー費 [円]</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public Property MonthlyEnergyCost As Dictionary(Of Integer, AnnualData)
        Get
            Return _monthlyEnergyCost
        End Get
        Set(value As Dictionary(Of Integer, AnnualData))
            _monthlyEnergyCost = value
        End Set
    End Property

    ''' <summary>
    ''' <para>週別・各システム毎、保健会費 [円]、エネルギー費 [円]</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public Property WeeklyEnergyCost As Dictionary(Of Integer, AnnualData)
        Get
            Return _weeklyEnergyCost
        End Get
        Set(value As Dictionary(Of Integer, AnnualData))
            _weeklyEnergyCost = value
        End Set
    End Property

    ''' <summary>
    ''' <para>月別。外気で冷房運転可能な日数</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AnnualOutdoorActiveHours As Dictionary(Of Integer, OperationDaysDetail)
        Get
            Return _annualOutdoorActiveHours
        End Get
        Set(value As Dictionary(Of Integer, OperationDaysDetail))
            _annualOutdoorActiveHours = value
        End Set
    End Property

    ''' <summary>
    ''' <para>月別・エネルギー費 [円]</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AnnualEnergyCost As EnergyCost
        Get
            Return _annualEnergyCost
        End Get
        Set(value As EnergyCost)
            _annualEnergyCost = value
        End Set
    End Property

#End Region

#Region " コンストラクタ "

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Every dictionary starts empty, never Nothing, so callers can add entries without checks.
        _operationDays = New ResultSPC.OperationDaysDetail
        _capacityTrend = Nothing
        _monthlyPowerConsumption = Nothing
        _weeklyPowerConsumption = Nothing
        _monthlyEnergyCost = Nothing
        _weeklyEnergyCost = Nothing

        _annualOutdoorActiveHours = Nothing
        _annualEnergyCost = New EnergyCost

        _operationDays = New OperationDaysDetail

        _capacityTrend = New Dictionary(Of Integer, CapacityValue)
        _monthlyPowerConsumption = New Dictionary(Of Integer, AnnualData)
        _weeklyPowerConsumption = New Dictionary(Of Integer, AnnualData)
        _monthlyEnergyCost = New Dictionary(Of Integer, AnnualData)
        _monthlyEnergyCost = New Dictionary(Of Integer, AnnualData)
        _weeklyEnergyCost = New Dictionary(Of Integer, AnnualData)
        _annualOutdoorActiveHours = New Dictionary(Of Integer, OperationDaysDetail)
        _annualEnergyCost = New EnergyCost
    End Sub

#End Region

#Region " 結果データクリア "
    ''' <summary>
    ''' 結果データクリア
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearResult()
        ' New instances are swapped in rather than cleared. Dictionaries read earlier through the
        ' properties keep their old contents.
        _operationDays = New ResultSPC.OperationDaysDetail

        _capacityTrend = New Dictionary(Of Integer, CapacityValue)
        _monthlyPowerConsumption = New Dictionary(Of Integer, AnnualData)
        _weeklyPowerConsumption = New Dictionary(Of Integer, AnnualData)
        _monthlyEnergyCost = New Dictionary(Of Integer, AnnualData)
        _monthlyEnergyCost = New Dictionary(Of Integer, AnnualData)
        _weeklyEnergyCost = New Dictionary(Of Integer, AnnualData)
        _annualOutdoorActiveHours = New Dictionary(Of Integer, OperationDaysDetail)
        _annualEnergyCost = New EnergyCost
    End Sub
#End Region

End Class
