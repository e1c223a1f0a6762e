''' <summary>
''' Gathers what a performance display needs: cooling and heating lists of
''' PerformanceTemperatureData built from FixedDatas.PerformanceData rows, a model and capacity
''' caption, set-temperature texts and unit texts. Each constructor runs exactly one import path.
''' These look rows up by an outdoor key, by an LC detail's key, or by the master keys of a
''' TubingSystem's outdoor units, whose rows are merged position by position. The optional
''' UnitSetting is passed into every row and decides the unit texts and the capacity conversion;
''' without it the texts are ℃ and kW and capacities stay unconverted. State is set only during
''' construction, and the list properties return the same list instances the imports filled.
''' </summary>
Public Class PerformanceDispData
    ''' <summary>
    ''' Stays 0 on the TubingSystem path and when the key is not found in FixedDatas.OutdoorUnits.
    ''' </summary>
    Private _outdoorKey As Integer = 0
    ''' <summary>
    ''' Set only by the TubingSystem import; the key-based paths leave it Nothing.
    ''' </summary>
    Private _tubingSystem As TubingSystem = Nothing
    Private _coolingDataList As New List(Of PerformanceTemperatureData)
    Private _heatingDataList As New List(Of PerformanceTemperatureData)
    ''' <summary>
    ''' Remains empty on the key-based paths when the key is unknown, and on the TubingSystem path
    ''' when no caption source is found.
    ''' </summary>
    Private _modelCapacityText As String = ""
    Private _coolIDBText As String = ""
    Private _coolIWBText As String = ""
    Private _heatIDBText As String = ""
    Private _temperatureUnitText As String = ""
    Private _capacityUnitText As String = ""

    Public ReadOnly Property OutdoorKey As Integer
        Get
            Return _outdoorKey
        End Get
    End Property
    Public ReadOnly Property CoolingList As List(Of PerformanceTemperatureData)
        Get
            Return _coolingDataList
        End Get
    End Property

    Public ReadOnly Property HeatingList As List(Of PerformanceTemperatureData)
        Get
            Return _heatingDataList
        End Get
    End Property

    Public ReadOnly Property ModelCapacityText As String
        Get
            Return _modelCapacityText
        End Get
    End Property

    Public ReadOnly Property CoolIDBText As String
        Get
            Return _coolIDBText
        End Get
    End Property

    Public ReadOnly Property CoolIWBText As String
        Get
            Return _coolIWBText
        End Get
    End Property

    Public ReadOnly Property HeatIDBText As String
        Get
            Return _heatIDBText
        End Get
    End Property

    Public ReadOnly Property TemperatureUnitText As String
        Get
            Return _temperatureUnitText
        End Get
    End Property

    Public ReadOnly Property CapacityUnitText As String
        Get
            Return _capacityUnitText
        End Get
    End Property


    Public Sub New(ByVal fouKey As Integer, detail As FixedDatas.LCDetailData, Optional ByVal unitSetting As UnitSetting = Nothing)
        ' In both branches fouKey must exist in FixedDatas.OutdoorUnits for anything beyond the
        ' unit texts to be filled.
        If detail Is Nothing Then
            ' 従来のモデルの登録
            Import(fouKey, unitSetting)
        Else
            ' LC 1/2室用の統合登録
            ImportLC(fouKey, detail, unitSetting)
        End If
    End Sub

    Public Sub New(ByVal ts As TubingSystem, Optional ByVal unitSetting As UnitSetting = Nothing)
        Import(ts, unitSetting)
    End Sub

    Private Sub Import(ByVal fouKey As Integer, Optional ByVal setting As UnitSetting = Nothing)
        ' The unit texts are set before the key check, so they are filled even when the key is
        ' unknown and both lists stay empty.
        _temperatureUnitText = If(setting Is Nothing, "℃", setting.GetUnitText(GlobalModule.PhysicalUnitType.Temperature, False))
        _capacityUnitText = If(setting Is Nothing, "kW", setting.GetUnitText(GlobalModule.PhysicalUnitType.Capacity, False))
        If FixedDatas.OutdoorUnits.Contains(fouKey) Then
            Dim fou As FixedOutdoorUnit = FixedDatas.OutdoorUnits(fouKey)

            ' 性能データの登録
            _outdoorKey = fouKey
            ' Rows are kept in the enumeration order of FixedDatas.PerformanceData; each matching
            ' row becomes its own PerformanceTemperatureData without any merging.
            Dim cooling = From item As FixedPerformanceData In FixedDatas.PerformanceData _
                Where item.OutdoorKey = fouKey AndAlso item.Cool_Heat = 0
            For Each perf As FixedPerformanceData In cooling
                Dim tdt As New PerformanceTemperatureData(perf, setting)
                _coolingDataList.Add(tdt)
            Next
            Dim heating = From item As FixedPerformanceData In FixedDatas.PerformanceData _
                Where item.OutdoorKey = fouKey AndAlso item.Cool_Heat = 1
            For Each perf As FixedPerformanceData In heating
                Dim tdt As New PerformanceTemperatureData(perf, setting)
                _heatingDataList.Add(tdt)
            Next
            ' The rated cooling capacity is converted to the display unit through
            ' BaseUnitToUnitText and back to Decimal. For example, model M with CapacityCode 10
            ' and cap 28 gives "M  (10HP, 28kW system)".
            Dim cap As Decimal = If(setting Is Nothing, fou.CoolCapacity, CDec(setting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, fou.CoolCapacity, False, False)))
            _modelCapacityText = fou.ModelName & "  (" & fou.CapacityCode & "HP, " & cap & _capacityUnitText & " system)"

            ' 設定温度の設定
            Dim tf As String = UnitSetting.PhysicalUnitText(GlobalModule.PhysicalUnit.Celsius)
            Dim coolIDB As Double = Convert.ToDouble(FixedDatas.DefaultValues(53).Value)
            coolIDB = 27.0
            _coolIDBText = coolIDB.ToString("0.0") & tf
            Dim coolIWB As Double = Convert.ToDouble(FixedDatas.DefaultValues(54).Value)
            coolIWB = 19.0
            _coolIWBText = coolIWB.ToString("0.0") & tf
            Dim heatIDB As Double = Convert.ToDouble(FixedDatas.DefaultValues(56).Value)
            heatIDB = 20.0
            _heatIDBText = heatIDB.ToString("0.0") & tf
        End If
    End Sub
    ''' <summary>
    ''' Differs from the key import in three ways: performance rows are selected by detail.Key, the
    ''' capacity comes from detail.CoolRated, and HP comes from CapacityinHP. The model name still
    ''' comes from the unit under fouKey, so an unknown fouKey loads nothing even if detail.Key has
    ''' rows.
    ''' </summary>
    Private Sub ImportLC(ByVal fouKey As Integer, detail As FixedDatas.LCDetailData, Optional ByVal setting As UnitSetting = Nothing)
        _temperatureUnitText = If(setting Is Nothing, "℃", setting.GetUnitText(GlobalModule.PhysicalUnitType.Temperature, False))
        _capacityUnitText = If(setting Is Nothing, "kW", setting.GetUnitText(GlobalModule.PhysicalUnitType.Capacity, False))
        If FixedDatas.OutdoorUnits.Contains(fouKey) Then
            Dim fou As FixedOutdoorUnit = FixedDatas.OutdoorUnits(fouKey)

            ' 性能データの登録
            _outdoorKey = fouKey
            ' The filter uses detail.Key rather than fouKey, so the rows can belong to a different
            ' key from the one stored in _outdoorKey.
            Dim cooling = From item As FixedPerformanceData In FixedDatas.PerformanceData _
                Where item.OutdoorKey = detail.Key AndAlso item.Cool_Heat = 0
            For Each perf As FixedPerformanceData In cooling
                Dim tdt As New PerformanceTemperatureData(perf, setting)
                _coolingDataList.Add(tdt)
            Next
            Dim heating = From item As FixedPerformanceData In FixedDatas.PerformanceData _
                Where item.OutdoorKey = detail.Key AndAlso item.Cool_Heat = 1
            For Each perf As FixedPerformanceData In heating
                Dim tdt As New PerformanceTemperatureData(perf, setting)
                _heatingDataList.Add(tdt)
            Next
            Dim cap As Decimal = If(setting Is Nothing, detail.CoolRated, CDec(setting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, detail.CoolRated, False, False)))
            _modelCapacityText = fou.ModelName & "  (" & fou.CapacityinHP & "HP, " & cap & _capacityUnitText & " system)"

            ' 設定温度の設定
            Dim tf As String = UnitSetting.PhysicalUnitText(GlobalModule.PhysicalUnit.Celsius)
            Dim coolIDB As Double = Convert.ToDouble(FixedDatas.DefaultValues(53).Value)
            coolIDB = 27.0
            _coolIDBText = coolIDB.ToString("0.0") & tf
            Dim coolIWB As Double = Convert.ToDouble(FixedDatas.DefaultValues(54).Value)
            coolIWB = 19.0
            _coolIWBText = coolIWB.ToString("0.0") & tf
            Dim heatIDB As Double = Convert.ToDouble(FixedDatas.DefaultValues(56).Value)
            heatIDB = 20.0
            _heatIDBText = heatIDB.ToString("0.0") & tf
        End If
    End Sub


    ''' <summary>
    ''' Builds one row list per mode across all outdoor units of the tubing system. The first unit
    ''' with a Master creates the rows, and each later unit adds its values into the row at the same
    ''' position.
    ''' </summary>
    Private Sub Import(ByVal ts As TubingSystem, Optional ByVal setting As UnitSetting = Nothing)
        _temperatureUnitText = If(setting Is Nothing, "℃", setting.GetUnitText(GlobalModule.PhysicalUnitType.Temperature, False))
        _capacityUnitText = If(setting Is Nothing, "kW", setting.GetUnitText(GlobalModule.PhysicalUnitType.Capacity, False))
        _tubingSystem = ts
        ' 冷房データの登録
        Dim count As Integer = 0
        ' Units without a Master are skipped and do not advance count, so the first unit that has
        ' one is the one that creates the rows.
        For i As Integer = 0 To ts.OutdoorUnits.Count - 1
            Dim fou As OutdoorUnit = ts.OutdoorUnits.ItemAt(i)
            If fou IsNot Nothing AndAlso fou.Master IsNot Nothing Then
                Dim key As Integer = fou.Master.Key
                ' 性能データの登録
                Dim cooling = From item As FixedPerformanceData In FixedDatas.PerformanceData _
                    Where item.OutdoorKey = key AndAlso item.Cool_Heat = 0
                Dim dataIndex As Integer = 0
                For Each perf As FixedPerformanceData In cooling
                    ' A new row is created for the first contributing unit, or when a later unit
                    ' has more rows than the list. For example, if the first unit has 3 cooling
                    ' rows and the second has 4, the second unit's rows 0–2 go to AddValue and its
                    ' row 3 is appended.
                    If count = 0 OrElse dataIndex >= _coolingDataList.Count Then
                        Dim tdt As New PerformanceTemperatureData(perf, setting)
                        _coolingDataList.Add(tdt)
                    Else
                        ' AddValue receives setting as well, so every unit added to a row
                        ' passes the unit setting into it.
                        _coolingDataList(dataIndex).AddValue(perf, setting)
                    End If
                    dataIndex += 1
                Next

                Dim heating = From item As FixedPerformanceData In FixedDatas.PerformanceData _
                        Where item.OutdoorKey = key AndAlso item.Cool_Heat = 1
                dataIndex = 0
                For Each perf As FixedPerformanceData In heating
                    ' Uses the same count as the cooling loop, so a unit creates heating rows only
                    ' when it also created cooling rows.
                    If count = 0 OrElse dataIndex >= _heatingDataList.Count Then
                        Dim tdt As New PerformanceTemperatureData(perf, setting)
                        _heatingDataList.Add(tdt)
                    Else
                        _heatingDataList(dataIndex).AddValue(perf, setting)
                    End If
                    dataIndex += 1
                Next
                ' Incremented only after both the cooling and heating loops, so both merges see
                ' the same count for one unit.
                count += 1
            End If
        Next

        ' For free combinations or presets the caption is only the model name of SetOutdoorUnit,
        ' with no HP or capacity, and it is empty when no such unit is set.
        If ts IsNot Nothing AndAlso (ts.FreeCombination OrElse ts.UseFreePreset) Then
            ' スイングの場合、セットされている室外機情報より容量を取得するように変更
            If ts.SetOutdoorUnit IsNot Nothing Then
                _modelCapacityText = ts.SetOutdoorUnit.ModelName
            Else
                _modelCapacityText = ""
            End If
        Else
            ' Otherwise the caption describes only the first outdoor unit, even when the rows
            ' merge several units. If that unit has no Master, the caption stays empty.
            Dim fou As OutdoorUnit = ts.OutdoorUnits.ItemAt(0)
            If fou IsNot Nothing AndAlso fou.Master IsNot Nothing Then
                Dim fixedOutdoor As FixedOutdoorUnit = fou.Master
                Dim cap As Decimal = If(setting Is Nothing, fixedOutdoor.CoolCapacity, CDec(setting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, fixedOutdoor.CoolCapacity, False, False)))
                _modelCapacityText = fixedOutdoor.ModelName & "  (" & fixedOutdoor.CapacityCode & "HP, " & cap & _capacityUnitText & " system)"
            End If
        End If

        ' 設定温度の設定
        Dim tf As String = UnitSetting.PhysicalUnitText(GlobalModule.PhysicalUnit.Celsius)
        Dim coolIDB As Double = Convert.ToDouble(FixedDatas.DefaultValues(53).Value)
        coolIDB = 27.0
        _coolIDBText = coolIDB.ToString("0.0") & tf
        Dim coolIWB As Double = Convert.ToDouble(FixedDatas.DefaultValues(54).Value)
        coolIWB = 19.0
        _coolIWBText = coolIWB.ToString("0.0") & tf
        Dim heatIDB As Double = Convert.ToDouble(FixedDatas.DefaultValues(56).Value)
        heatIDB = 20.0
        _heatIDBText = heatIDB.ToString("0.0") & tf
    End Sub

End Class
