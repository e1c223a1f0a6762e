' Gathers part-load rows into display data: cooling and heating lists of PartLoadTemperatureData,
' plus header texts for model and capacity, indoor design temperatures and unit labels. One
' constructor works from a single outdoor key and chooses between a standard path and an LC path
' that reads rows by the LC detail key. The other constructor walks every outdoor unit of a tubing
' system and merges their rows position by position. Rows come from FixedDatas.PartLoadTable,
' where Cool_Heat 0 (WET_BULB) marks cooling and 1 (DRY_BULB) marks heating. All state is set
' during construction and exposed read-only.
Imports Belnedex.DrawingObjects
Imports MELRERO.SystemDrawing.Model
Imports MELRERO.Common

Public Class PartLoadDispData
  Private _outdoorKey As Integer = 0
  Private _tubingSystem As TubingSystem = Nothing
  ''' <summary>
  ''' Both lists are created up front, so they are never Nothing even when no rows match; the
  ''' getters return these same instances.
  ''' </summary>
  Private _coolingDataList As List(Of PartLoadTemperatureData) = New List(Of PartLoadTemperatureData)(),
    _heatingDataList As List(Of PartLoadTemperatureData) = New List(Of PartLoadTemperatureData)()

  ''' <summary>
  ''' These texts stay empty when the outdoor key is unknown, except the two unit labels, which are
  ''' set first.
  ''' </summary>
  Private _modelCapacityText As String = "",
      _coolIDBText As String = "",
      _coolIWBText As String = "",
      _heatIDBText As String = "",
      _temperatureUnitText As String = "",
      _capacityUnitText As String = ""

  Public ReadOnly Property OutdoorKey() As Integer
    Get
      Return _outdoorKey
    End Get
  End Property

  Public ReadOnly Property CoolingList() As List(Of PartLoadTemperatureData)
    Get
      Return _coolingDataList
    End Get
  End Property

  Public ReadOnly Property HeatingList() As List(Of PartLoadTemperatureData)
    Get
      Return _heatingDataList
    End Get
  End Property


  Public ReadOnly Property ModelCapacityText() As String
    Get
      Return _modelCapacityText
    End Get
  End Property

  Public ReadOnly Property CoolIDBText() As String
    Get
      Return _coolIDBText
    End Get
  End Property

  Public ReadOnly Property CoolIWBText() As String
    Get
      Return _coolIWBText
    End Get
  End Property

  Public ReadOnly Property HeatIDBText() As String
    Get
      Return _heatIDBText
    End Get
  End Property

  Public ReadOnly Property TemperatureUnitText() As String
    Get
      Return _temperatureUnitText
    End Get
  End Property

  Public ReadOnly Property CapacityUnitText() As String
    Get
      Return _capacityUnitText
    End Get
  End Property


#Region "Contractor"
  ''' <summary>
  ''' A non-null LC detail selects ImportLC, which reads part-load rows under detail.Key; otherwise
  ''' rows are read under fouKey.
  ''' </summary>
  Public Sub New(ByVal fouKey As Integer, ByVal detail As FixedDatas.LCDetailData, Optional ByVal unitSetting As UnitSetting = Nothing)
    If detail Is Nothing Then
      Import(fouKey, unitSetting)
    Else
      ImportLC(fouKey, detail, unitSetting)
    End If
  End Sub
#End Region

#Region "Contractor"
  ''' <summary>
  ''' Aggregates all outdoor units of ts; ts must not be Nothing, because Import reads
  ''' ts.OutdoorUnits before any null check.
  ''' </summary>
  Public Sub New(ByVal ts As TubingSystem, Optional ByVal unitSetting As UnitSetting = Nothing)
    Import(ts, unitSetting)
  End Sub
#End Region

#Region "Single System"
  Private Sub Import(ByVal fouKey As Integer, Optional ByVal unitSetting As UnitSetting = Nothing)
    ' Without a unit setting, the labels default to Celsius and kW.
    _temperatureUnitText = If(unitSetting Is Nothing, "℃", unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Temperature))
    _capacityUnitText = If(unitSetting Is Nothing, "kW", unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Capacity))

    ' An unknown key leaves OutdoorKey at 0 and both lists empty.
    If FixedDatas.OutdoorUnits.Contains(fouKey) Then
      Dim fouData As FixedOutdoorUnit = FixedDatas.OutdoorUnits(fouKey)
      _outdoorKey = fouKey

      ' 暖房は後
      Dim fplt = From item As FixedPartLoadTable In FixedDatas.PartLoadTable
                 Where item.OutdoorKey = fouKey AndAlso item.Cool_Heat = CInt(PerformanceTemperatureData.DataTypes.WET_BULB)
      ' Cooling rows (Cool_Heat = WET_BULB) are added first, in the collection's enumeration
      ' order, and heating rows follow.
      For Each plt As FixedPartLoadTable In fplt
        Dim coolingData As New PartLoadTemperatureData(plt, unitSetting)
        _coolingDataList.Add(coolingData)
      Next

      Dim fpltIsLessEqual As IEnumerable(Of FixedPartLoadTable) = From item As FixedPartLoadTable In FixedDatas.PartLoadTable
                                                                  Where item.OutdoorKey = fouKey AndAlso item.Cool_Heat = CInt(PerformanceTemperatureData.DataTypes.DRY_BULB)
      For Each plt As FixedPartLoadTable In fpltIsLessEqual
        Dim heatingData As New PartLoadTemperatureData(plt, unitSetting)
        _heatingDataList.Add(heatingData)
      Next

      ' The capacity shown is the outdoor unit's cooling capacity, converted only when a unit
      ' setting is given.
      Dim capacity As Decimal = If(unitSetting Is Nothing, fouData.CoolCapacity, unitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, fouData.CoolCapacity))
      ' Example: model name M, capacity code 10 and capacity 28 with kW give "M  (10HP, 28kW
      ' system)"; the Decimal is formatted by the current culture.
      _modelCapacityText = fouData.ModelName & "  (" & fouData.CapacityCode & "HP, " & capacity & _capacityUnitText & " system)"

      Dim unitText As String = UnitSetting.PhysicalUnitText(GlobalModule.PhysicalUnit.Celsius)
      Dim idb As Double = Convert.ToDouble(FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.室内設計温度_冷房O_DB).Value)
      idb = 27.0
      ' The "0.0" format gives one decimal, for example 27.0, followed by the Celsius label.
      _coolIDBText = idb.ToString("0.0") & unitText
      Dim iwb As Double = Convert.ToDouble(FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.室内設計温度_冷房O_WB).Value)
      iwb = 19.0
      _coolIWBText = iwb.ToString("0.0") & unitText
      Dim idbHeat As Double = Convert.ToDouble(FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.室内設計温度_暖房O_DB).Value)
      idbHeat = 20.0
      _heatIDBText = idbHeat.ToString("0.0") & unitText
    End If
  End Sub
#End Region

#Region "Single System(LC)"
  ''' <summary>
  ''' Works like the single-unit Import, but looks up part-load rows by detail.Key and builds the
  ''' capacity text from detail.CoolRated and the unit's CapacityinHP. The model name still comes
  ''' from the fouKey unit, which must exist for anything to be filled.
  ''' </summary>
  Private Sub ImportLC(ByVal fouKey As Integer, ByVal detail As FixedDatas.LCDetailData, Optional ByVal unitSetting As UnitSetting = Nothing)
    _temperatureUnitText = If(unitSetting Is Nothing, "℃", unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Temperature))
    _capacityUnitText = If(unitSetting Is Nothing, "kW", unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Capacity))

    If FixedDatas.OutdoorUnits.Contains(fouKey) Then
      Dim fouData As FixedOutdoorUnit = FixedDatas.OutdoorUnits(fouKey)
      _outdoorKey = fouKey

      ' 暖房は後
      Dim fplt = From item As FixedPartLoadTable In FixedDatas.PartLoadTable
                 Where item.OutdoorKey = detail.Key AndAlso item.Cool_Heat = CInt(PerformanceTemperatureData.DataTypes.WET_BULB)
      ' These rows are matched on detail.Key, not on fouKey.
      For Each plt As FixedPartLoadTable In fplt
        Dim coolingData As New PartLoadTemperatureData(plt, unitSetting)
        _coolingDataList.Add(coolingData)
      Next

      Dim fpltIsLessEqual = From item As FixedPartLoadTable In FixedDatas.PartLoadTable
                            Where item.OutdoorKey = detail.Key AndAlso item.Cool_Heat = CInt(PerformanceTemperatureData.DataTypes.DRY_BULB)
      For Each plt As FixedPartLoadTable In fpltIsLessEqual
        Dim heatingData As New PartLoadTemperatureData(plt, unitSetting)
        _heatingDataList.Add(heatingData)
      Next

      Dim capacity As Decimal = If(unitSetting Is Nothing, detail.CoolRated, unitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, detail.CoolRated))
      _modelCapacityText = fouData.ModelName & "  (" & fouData.CapacityinHP & "HP, " & capacity & _capacityUnitText & " system)"

      Dim unitText As String = UnitSetting.PhysicalUnitText(GlobalModule.PhysicalUnit.Celsius)
      Dim idb As Double = Convert.ToDouble(FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.室内設計温度_冷房O_DB).Value)
      idb = 27.0
      _coolIDBText = idb.ToString("0.0") & unitText
      Dim iwb As Double = Convert.ToDouble(FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.室内設計温度_冷房O_WB).Value)
      iwb = 19.0
      _coolIWBText = iwb.ToString("0.0") & unitText
      Dim idbHeat As Double = Convert.ToDouble(FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.室内設計温度_暖房O_DB).Value)
      idbHeat = 20.0
      _heatIDBText = idbHeat.ToString("0.0") & unitText
    End If
  End Sub
#End Region

#Region "System"
  ''' <summary>
  ''' Merges rows across outdoor units by position. The first unit with a master creates one display
  ''' row per part-load row. Each later unit merges its k-th row into the k-th existing row through
  ''' AddValue, and appends a new row only when it has more rows than the list holds. Example: unit
  ''' A with 3 cooling rows and unit B with 4 give 4 rows; the first three combine both units and
  ''' the fourth comes from B alone.
  ''' </summary>
  Private Sub Import(ByVal ts As TubingSystem, Optional ByVal unitSetting As UnitSetting = Nothing)
    _temperatureUnitText = If(unitSetting Is Nothing, "℃", unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Temperature))
    _capacityUnitText = If(unitSetting Is Nothing, "kW", unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Capacity))

    _tubingSystem = ts
    Dim outdoorCnt As Integer = 0
    For i As Integer = 0 To ts.OutdoorUnits.Count - 1
      Dim ou As OutdoorUnit = ts.OutdoorUnits.ItemAt(i)
      If ou IsNot Nothing Then
        If ou.Master IsNot Nothing Then
          'Single System Return 1 of system
          Dim fouKey As Integer = ou.Master.Key
          ' Cool
          Dim fplt = From item As FixedPartLoadTable In FixedDatas.PartLoadTable
                     Where item.OutdoorKey = fouKey AndAlso item.Cool_Heat = CInt(PerformanceTemperatureData.DataTypes.WET_BULB)
          Dim index1 As Integer = 0
          For Each pltFixed As FixedPartLoadTable In fplt
            ' outdoorCnt counts only units that have a master, so units skipped before the first
            ' master do not change which unit seeds the list.
            If outdoorCnt = 0 OrElse index1 >= _coolingDataList.Count Then
              Dim coolingData As New PartLoadTemperatureData(pltFixed, unitSetting)
              _coolingDataList.Add(coolingData)
            Else
              _coolingDataList(index1).AddValue(pltFixed, Nothing)
            End If
            index1 += 1
          Next
          ' Heat
          Dim fpltIsLessEqual = From item As FixedPartLoadTable In FixedDatas.PartLoadTable
                                Where item.OutdoorKey = fouKey AndAlso item.Cool_Heat = CInt(PerformanceTemperatureData.DataTypes.DRY_BULB)
          Dim index2 As Integer = 0
          ' Heating rows follow the same positional rule, with their own index and list.
          For Each pltFixed As FixedPartLoadTable In fpltIsLessEqual
            If outdoorCnt = 0 OrElse index2 >= _heatingDataList.Count Then
              Dim heatingData As New PartLoadTemperatureData(pltFixed, unitSetting)
              _heatingDataList.Add(heatingData)
            Else
              _heatingDataList(index2).AddValue(pltFixed, Nothing)
            End If
            index2 += 1
          Next
          outdoorCnt += 1
        End If
      End If
    Next

    ' Free-combination and free-preset systems show only the set outdoor unit's model name, or an
    ' empty string, and jump to SkipSingle to skip the capacity text.
    If ts IsNot Nothing Then
      If ts.FreeCombination OrElse ts.UseFreePreset Then
        If ts.SetOutdoorUnit IsNot Nothing Then
          _modelCapacityText = ts.SetOutdoorUnit.ModelName
        Else
          _modelCapacityText = ""
        End If
        GoTo SkipSingle
      End If
    End If

    ' Other systems take the capacity text from the first outdoor unit only, in the same format as
    ' the single-unit Import.
    Dim fou As OutdoorUnit = ts.OutdoorUnits.ItemAt(0)
    If fou IsNot Nothing AndAlso fou.Master IsNot Nothing Then
      'Single System Return 1 of system
      Dim fouData As FixedOutdoorUnit = fou.Master
      Dim capacity As Decimal = If(unitSetting Is Nothing, fouData.CoolCapacity, unitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Capacity, fouData.CoolCapacity))
      _modelCapacityText = fouData.ModelName & "  (" & fouData.CapacityCode & "HP, " & capacity & _capacityUnitText & " system)"
    End If

SkipSingle:
    ' Both paths reach this point, so the indoor design temperature texts are always set, labeled
    ' with the Celsius text.
    Dim unitText As String = UnitSetting.PhysicalUnitText(GlobalModule.PhysicalUnit.Celsius)
    Dim idb As Double = Convert.ToDouble(FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.室内設計温度_冷房O_DB).Value)
    idb = 27.0
    _coolIDBText = idb.ToString("0.0") & unitText
    Dim iwb As Double = Convert.ToDouble(FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.室内設計温度_冷房O_WB).Value)
    iwb = 19.0
    _coolIWBText = iwb.ToString("0.0") & unitText
    Dim idbHeat As Double = Convert.ToDouble(FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.室内設計温度_暖房O_DB).Value)
    idbHeat = 20.0
    _heatIDBText = idbHeat.ToString("0.0") & unitText
  End Sub
#End Region

End Class
