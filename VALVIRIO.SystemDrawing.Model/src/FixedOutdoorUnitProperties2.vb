' Loads outdoor air-conditioning unit specification rows from an XML-backed DataSet into a keyed
' collection of read-only records. The FixedOutdoorUnitProperties2 constructor finds the dataset
' and table by name and sorts the rows by their Key column as an integer. For each row it adds an
' item under that key, then calls the item's ReadFieldXML to fill every field from the row's
' columns. After loading, a FixedOutdoorUnitProperty2 exposes its values only through read-only
' properties, so the row read is the one place its state is set. Several numeric readings are kept
' twice: as the raw text and as a Decimal parsed from that text during the same read.
Imports ST.DrawingModel.Basic
Imports TH.Utility
''' <summary>
''' One outdoor unit's fixed specification record, stored in a FixedOutdoorUnitProperties2 under an
''' Integer key and filled from a single table row by ReadFieldXML.
''' </summary>
<System.Serializable()>
Public Class FixedOutdoorUnitProperty2
  Inherits DataFixedKeyObjectItemBase(Of FixedOutdoorUnitProperties2, Integer, FixedOutdoorUnitProperty2)

  ''' <summary>
  ''' Receives the owning collection and the key under which the item is stored. Every other field
  ''' keeps its initial empty or zero value until ReadFieldXML runs.
  ''' </summary>
  Public Sub New(ByVal ownerCollection As FixedOutdoorUnitProperties2, ByVal key As Integer)
    MyBase.New(ownerCollection, key)
  End Sub

  ''' <summary>
  ''' Read from the OutdoorUnitKey column, which is a different column from the Key column the
  ''' collection uses as this item's key, so the two numbers need not match.
  ''' </summary>
  Protected _outdoorUnitKey As Integer = 0 'KEY
  ''' <summary>
  ''' String fields start as empty text, so a record that never had ReadFieldXML called reports
  ''' empty strings rather than Nothing.
  ''' </summary>
  Protected _regionCode As String = String.Empty
  Protected _unitType As String = String.Empty
  ''' <summary>
  ''' Model numbers come in five cooling and heat-pump pairs for each variant: standard,
  ''' anti-corrosion and heavy anti-corrosion. Each slot is read from its own column.
  ''' </summary>
  Protected _coolingModelNo1 As String = String.Empty
  Protected _heatPumpModelNo1 As String = String.Empty
  Protected _coolingModelNo2 As String = String.Empty
  Protected _heatPumpModelNo2 As String = String.Empty
  Protected _coolingModelNo3 As String = String.Empty
  Protected _heatPumpModelNo3 As String = String.Empty
  Protected _coolingModelNo4 As String = String.Empty
  Protected _heatPumpModelNo4 As String = String.Empty
  Protected _coolingModelNo5 As String = String.Empty
  Protected _heatPumpModelNo5 As String = String.Empty
  Protected _antiCorrosionCoolingModelNo1 As String = String.Empty
  Protected _antiCorrosionHeatPumpModelNo1 As String = String.Empty
  Protected _antiCorrosionCoolingModelNo2 As String = String.Empty
  Protected _antiCorrosionHeatPumpModelNo2 As String = String.Empty
  Protected _antiCorrosionCoolingModelNo3 As String = String.Empty
  Protected _antiCorrosionHeatPumpModelNo3 As String = String.Empty
  Protected _antiCorrosionCoolingModelNo4 As String = String.Empty
  Protected _antiCorrosionHeatPumpModelNo4 As String = String.Empty
  Protected _antiCorrosionCoolingModelNo5 As String = String.Empty
  Protected _antiCorrosionHeatPumpModelNo5 As String = String.Empty
  Protected _heavyAntiCorrosionCoolingModelNo1 As String = String.Empty
  Protected _heavyAntiCorrosionHeatPumpModelNo1 As String = String.Empty
  Protected _heavyAntiCorrosionCoolingModelNo2 As String = String.Empty
  Protected _heavyAntiCorrosionHeatPumpModelNo2 As String = String.Empty
  Protected _heavyAntiCorrosionCoolingModelNo3 As String = String.Empty
  Protected _heavyAntiCorrosionHeatPumpModelNo3 As String = String.Empty
  Protected _heavyAntiCorrosionCoolingModelNo4 As String = String.Empty
  Protected _heavyAntiCorrosionHeatPumpModelNo4 As String = String.Empty
  Protected _heavyAntiCorrosionCoolingModelNo5 As String = String.Empty
  Protected _heavyAntiCorrosionHeatPumpModelNo5 As String = String.Empty
  Protected _neutral As String = String.Empty
  ''' <summary>
  ''' Running current, power consumption, EER and COP are each held as the source text and also as a
  ''' Decimal parsed from that text. The Decimal twins have no column of their own.
  ''' </summary>
  Protected _runningCurrentCooling As String = String.Empty
  Protected _runningCurrentHeatPump As String = String.Empty
  ''' <summary>
  ''' Assigning Nothing to a Decimal in VB gives 0D, so these fields start at zero, the same value
  ''' the Decimal columns below use as their read default.
  ''' </summary>
  Protected _runningCurrentCoolingDecimal As Decimal = Nothing
  Protected _runningCurrentHeatPumpDecimal As Decimal = Nothing
  Protected _powerConsumptionCooling As String = String.Empty
  Protected _powerConsumptionHeatPump As String = String.Empty
  Protected _powerConsumptionCoolingDecimal As Decimal = Nothing
  Protected _powerConsumptionHeatPumpDecimal As Decimal = Nothing
  Protected _powerFactorCooling As String = String.Empty
  Protected _powerFactorHeatPump As String = String.Empty
  Protected _eer As String = String.Empty
  Protected _cop As String = String.Empty
  Protected _eerDecimal As Decimal = Nothing
  Protected _copDecimal As Decimal = Nothing
  Protected _startingCurrent As String = String.Empty
  ''' <summary>
  ''' The packing dimensions are Private while the other size fields are Protected, so derived
  ''' classes can reach them only through the read-only properties.
  ''' </summary>
  Private _packingDepth As Decimal = Nothing
  Private _packingWidth As Decimal = Nothing
  Private _packingHeight As Decimal = Nothing
  Protected _unitDepth As Decimal = Nothing
  Protected _unitWidth As Decimal = Nothing
  Protected _unitHeight As Decimal = Nothing
  Protected _weightPackingHeatPump As Decimal = Nothing
  Protected _weightPackingCooling As Decimal = Nothing
  Protected _weightUnitHeatPump As Decimal = Nothing
  Protected _weightUnitCooling As Decimal = Nothing
  Protected _color As String = String.Empty
  Protected _compressorType As String = String.Empty
  Protected _compressorMotorOutput As String = String.Empty
  Protected _fanType As String = String.Empty
  Protected _fanMotorOutput As String = String.Empty
  Protected _airVolume As Decimal = Nothing
  Protected _heatExchanger As String = String.Empty
  Protected _highPressureSwitch As String = String.Empty
  Protected _upto1000m As String = String.Empty
  Protected _upto2000m As String = String.Empty
  Protected _gasConnection As String = String.Empty
  Protected _dischargeConnection As String = String.Empty
  Protected _liquidConnection As String = String.Empty
  Protected _balanceConnection As String = String.Empty
  Protected _maxExternalStaticPressure As String = String.Empty
  Protected _minTotalIndoorCapacity As String = String.Empty
  Protected _maxTotalIndoorCapacity As String = String.Empty
  Protected _noUnits As String = String.Empty
  Protected _series As String = String.Empty
  ''' <summary>
  ''' Read as a Decimal from the PI_RatedT3 column with Decimal.Zero as the default.
  ''' </summary>
  Protected _pi_RatedT3 As Decimal = Nothing
  ''' <summary>戶外機key</summary>
  Public ReadOnly Property OutdoorUnitKey() As Integer
    Get
      Return Me._outdoorUnitKey
    End Get
  End Property
  ''' <summary>冷匹區區碼</summary>
  Public ReadOnly Property RegionCode() As String
    Get
      Return Me._regionCode
    End Get
  End Property
  ''' <summary>單冷&熱泵</summary>
  Public ReadOnly Property UnitType() As String
    Get
      Return Me._unitType
    End Get
  End Property

  ''' <summary>1.冷專戶外機(值於SheetAddress要再判斷是否有值)</summary>
  Public ReadOnly Property CoolingModelNo1() As String
    Get
      Return Me._coolingModelNo1
    End Get
  End Property

  ''' <summary>2.熱泵戶外機(值於SheetAddress要再判斷是否有值)</summary>
  Public ReadOnly Property HeatPumpModelNo1() As String
    Get
      Return Me._heatPumpModelNo1
    End Get
  End Property

  ''' <summary>1.機體組(值於SheetAddress要再判斷是否有值)</summary>
  Public ReadOnly Property CoolingModelNo2() As String
    Get
      Return Me._coolingModelNo2
    End Get
  End Property

  ''' <summary>
  ''' Second heat-pump model slot, read from the HeatPumpModelNo2 column with an empty-string
  ''' default, in the same way as slot 1.
  ''' </summary>
  Public ReadOnly Property HeatPumpModelNo2() As String
    Get
      Return Me._heatPumpModelNo2
    End Get
  End Property

  ''' <summary>
  ''' Slots 3 to 5 follow the same pattern, each property returning the text read from the column of
  ''' the same name.
  ''' </summary>
  Public ReadOnly Property CoolingModelNo3() As String
    Get
      Return Me._coolingModelNo3
    End Get
  End Property

  Public ReadOnly Property HeatPumpModelNo3() As String
    Get
      Return Me._heatPumpModelNo3
    End Get
  End Property
  Public ReadOnly Property CoolingModelNo4() As String
    Get
      Return Me._coolingModelNo4
    End Get
  End Property

  Public ReadOnly Property HeatPumpModelNo4() As String
    Get
      Return Me._heatPumpModelNo4
    End Get
  End Property
  Public ReadOnly Property CoolingModelNo5() As String
    Get
      Return Me._coolingModelNo5
    End Get
  End Property

  Public ReadOnly Property HeatPumpModelNo5() As String
    Get
      Return Me._heatPumpModelNo5
    End Get
  End Property
  ''' <summary>1.冷房防蝕戶外機組(值於SheetAddress要再判斷是否有值)</summary>
  Public ReadOnly Property AntiCorrosionCoolingModelNo1() As String
    Get
      Return Me._antiCorrosionCoolingModelNo1
    End Get
  End Property

  ''' <summary>2.暖房防蝕戶外機組(值於SheetAddress要再判斷是否有值)</summary>
  Public ReadOnly Property AntiCorrosionHeatPumpModelNo1() As String
    Get
      Return Me._antiCorrosionHeatPumpModelNo1
    End Get
  End Property

  ''' <summary>1.冷房防蝕戶外機組(值於SheetAddress要再判斷是否有值)</summary>
  Public ReadOnly Property AntiCorrosionCoolingModelNo2() As String
    Get
      Return Me._antiCorrosionCoolingModelNo2
    End Get
  End Property

  ''' <summary>2.暖房防蝕戶外機組(值於SheetAddress要再判斷是否有值)</summary>
  Public ReadOnly Property AntiCorrosionHeatPumpModelNo2() As String
    Get
      Return Me._antiCorrosionHeatPumpModelNo2
    End Get
  End Property

  ''' <summary>1.冷房防蝕戶外機組(值於SheetAddress要再判斷是否有值)</summary>
  Public ReadOnly Property AntiCorrosionCoolingModelNo3() As String
    Get
      Return Me._antiCorrosionCoolingModelNo3
    End Get
  End Property

  ''' <summary>2.暖房防蝕戶外機組(值於SheetAddress要再判斷是否有值)</summary>
  Public ReadOnly Property AntiCorrosionHeatPumpModelNo3() As String
    Get
      Return Me._antiCorrosionHeatPumpModelNo3
    End Get
  End Property
  ''' <summary>
  ''' Slots 4 and 5 of the anti-corrosion variant, read from the CoolingAntiCorrosion4/5 and
  ''' HeatPumpAntiCorrosion4/5 columns.
  ''' </summary>
  Public ReadOnly Property AntiCorrosionCoolingModelNo4() As String
    Get
      Return Me._antiCorrosionCoolingModelNo4
    End Get
  End Property

  Public ReadOnly Property AntiCorrosionHeatPumpModelNo4() As String
    Get
      Return Me._antiCorrosionHeatPumpModelNo4
    End Get
  End Property
  Public ReadOnly Property AntiCorrosionCoolingModelNo5() As String
    Get
      Return Me._antiCorrosionCoolingModelNo5
    End Get
  End Property

  Public ReadOnly Property AntiCorrosionHeatPumpModelNo5() As String
    Get
      Return Me._antiCorrosionHeatPumpModelNo5
    End Get
  End Property
  ''' <summary>1.冷房超防蝕戶外機組(值於SheetAddress要再判斷是否有值)</summary>
  Public ReadOnly Property HeavyAntiCorrosionCoolingModelNo1() As String
    Get
      Return Me._heavyAntiCorrosionCoolingModelNo1
    End Get
  End Property

  ''' <summary>2.暖房超防蝕戶外機組(值於SheetAddress要再判斷是否有值)</summary>
  Public ReadOnly Property HeavyAntiCorrosionHeatPumpModelNo1() As String
    Get
      Return Me._heavyAntiCorrosionHeatPumpModelNo1
    End Get
  End Property

  ''' <summary>1.冷房超防蝕戶外機組(值於SheetAddress要再判斷是否有值)</summary>
  Public ReadOnly Property HeavyAntiCorrosionCoolingModelNo2() As String
    Get
      Return Me._heavyAntiCorrosionCoolingModelNo2
    End Get
  End Property

  ''' <summary>2.暖房超防蝕戶外機組(值於SheetAddress要再判斷是否有值)</summary>
  Public ReadOnly Property HeavyAntiCorrosionHeatPumpModelNo2() As String
    Get
      Return Me._heavyAntiCorrosionHeatPumpModelNo2
    End Get
  End Property

  ''' <summary>1.冷房超防蝕戶外機組(值於SheetAddress要再判斷是否有值)</summary>
  Public ReadOnly Property HeavyAntiCorrosionCoolingModelNo3() As String
    Get
      Return Me._heavyAntiCorrosionCoolingModelNo3
    End Get
  End Property

  ''' <summary>2.暖房超防蝕戶外機組(值於SheetAddress要再判斷是否有值)</summary>
  Public ReadOnly Property HeavyAntiCorrosionHeatPumpModelNo3() As String
    Get
      Return Me._heavyAntiCorrosionHeatPumpModelNo3
    End Get
  End Property
  ''' <summary>
  ''' Slots 4 and 5 of the heavy anti-corrosion variant, read from the CoolingHvAntiCorrosion4/5 and
  ''' HeatPumpHvAntiCorrosion4/5 columns.
  ''' </summary>
  Public ReadOnly Property HeavyAntiCorrosionCoolingModelNo4() As String
    Get
      Return Me._heavyAntiCorrosionCoolingModelNo4
    End Get
  End Property

  Public ReadOnly Property HeavyAntiCorrosionHeatPumpModelNo4() As String
    Get
      Return Me._heavyAntiCorrosionHeatPumpModelNo4
    End Get
  End Property
  Public ReadOnly Property HeavyAntiCorrosionCoolingModelNo5() As String
    Get
      Return Me._heavyAntiCorrosionCoolingModelNo5
    End Get
  End Property

  Public ReadOnly Property HeavyAntiCorrosionHeatPumpModelNo5() As String
    Get
      Return Me._heavyAntiCorrosionHeatPumpModelNo5
    End Get
  End Property
  ''' <summary>不知道~有無中屬性</summary>
  Public ReadOnly Property Neutral() As String
    Get
      Return Me._neutral
    End Get
  End Property
  ''' <summary>冷氣運轉電流</summary>
  Public ReadOnly Property RunningCurrentCooling() As String
    Get
      Return Me._runningCurrentCooling
    End Get
  End Property
  ''' <summary>暖氣運轉電流</summary>
  Public ReadOnly Property RunningCurrentHeatPump() As String
    Get
      Return Me._runningCurrentHeatPump
    End Get
  End Property
  ''' <summary>
  ''' 冷氣運轉電流(Decimal)
  ''' </summary>
  Public ReadOnly Property RunningCurrentCoolingDecimal() As Decimal
    Get
      ' Returns the value TextTools.GetDecimalText produced from the running-current text during
      ' ReadFieldXML. It is computed once there and not reparsed on each get.
      Return Me._runningCurrentCoolingDecimal
    End Get
  End Property
  ''' <summary>
  ''' 暖氣運轉電流(Decimal)
  ''' </summary>
  Public ReadOnly Property RunningCurrentHeatPumpDecimal() As Decimal
    Get
      Return Me._runningCurrentHeatPumpDecimal
    End Get
  End Property
  ''' <summary>
  '''RW_LINE_INSTALL(額定配管施工長) `T3-F7(1,0)
  ''' </summary>
  Public ReadOnly Property PI_RatedT3() As Decimal
    Get
      ' Unlike the current and power readings, this value is read directly as a Decimal and has no
      ' text twin.
      Return Me._pi_RatedT3
    End Get
  End Property
  ''' <summary>冷氣消費電力</summary>
  Public ReadOnly Property PowerConsumptionCooling() As String
    Get
      Return Me._powerConsumptionCooling
    End Get
  End Property
  ''' <summary>冷氣消費電力Decimal</summary>
  Public ReadOnly Property PowerConsumptionCoolingDecimal() As Decimal
    Get
      Return Me._powerConsumptionCoolingDecimal
    End Get
  End Property

  ''' <summary>暖氣消費電力</summary>
  Public ReadOnly Property PowerConsumptionHeatPump() As String
    Get
      Return Me._powerConsumptionHeatPump
    End Get
  End Property
  ''' <summary>暖氣消費電力Decimal</summary>
  Public ReadOnly Property PowerConsumptionHeatPumpDecimal() As Decimal
    Get
      Return Me._powerConsumptionHeatPumpDecimal
    End Get
  End Property

  ''' <summary>冷氣力率</summary>
  Public ReadOnly Property PowerFactorCooling() As String
    Get
      Return Me._powerFactorCooling
    End Get
  End Property
  ''' <summary>暖氣力率</summary>
  Public ReadOnly Property PowerFactorHeatPump() As String
    Get
      Return Me._powerFactorHeatPump
    End Get
  End Property

  ''' <summary>EER</summary>
  Public ReadOnly Property EER() As String
    Get
      Return Me._eer
    End Get
  End Property
  ''' <summary>COP</summary>
  Public ReadOnly Property COP() As String
    Get
      Return Me._cop
    End Get
  End Property

  ''' <summary>EERDecimal</summary>
  Public ReadOnly Property EERDecimal() As Decimal
    Get
      ' Parsed from the EER text at load time, so it reflects exactly what EER returns.
      Return Me._eerDecimal
    End Get
  End Property
  ''' <summary>COPDecimal</summary>
  Public ReadOnly Property COPDecimal() As Decimal
    Get
      Return Me._copDecimal
    End Get
  End Property
  ''' <summary>啟動電流</summary>
  Public ReadOnly Property StartingCurrent() As String
    Get
      Return Me._startingCurrent
    End Get
  End Property


  ''' <summary>出貨包裝尺寸(mm) D</summary>
  Public ReadOnly Property PackingDepth() As Decimal
    Get
      ' Read with ReadFixedDataDecimal and a zero default, not parsed from text as the
      ' running-current Decimals are.
      Return Me._packingDepth
    End Get
  End Property

  ''' <summary>出貨包裝尺寸(mm) W</summary>
  Public ReadOnly Property PackingWidth() As Decimal
    Get
      Return Me._packingWidth
    End Get
  End Property

  ''' <summary>出貨包裝尺寸(mm) H</summary>
  Public ReadOnly Property PackingHeight() As Decimal
    Get
      Return Me._packingHeight
    End Get
  End Property

  ''' <summary>本體尺寸(mm) D</summary>
  Public ReadOnly Property UnitDepth() As Decimal
    Get
      Return Me._unitDepth
    End Get
  End Property
  ''' <summary>本體尺寸(mm) D(Decimal)</summary>
  Public ReadOnly Property UnitDepthDecimal() As Decimal
    Get
      ' Returns the same field as UnitDepth, so the two properties always give identical values.
      Return Me._unitDepth
    End Get
  End Property


  ''' <summary>本體尺寸(mm) W </summary>
  Public ReadOnly Property UnitWidth() As Decimal
    Get
      Return Me._unitWidth
    End Get
  End Property
  ''' <summary>
  ''' Returns _unitWidth, the same field as UnitWidth.
  ''' </summary>
  Public ReadOnly Property UnitWidthDecimal() As Decimal
    Get
      Return Me._unitWidth
    End Get
  End Property
  ''' <summary>本體尺寸(mm) H </summary>
  Public ReadOnly Property UnitHeight() As Decimal
    Get
      Return Me._unitHeight
    End Get
  End Property
  ''' <summary>
  ''' Returns _unitHeight, the same field as UnitHeight.
  ''' </summary>
  Public ReadOnly Property UnitHeightDecimal() As Decimal
    Get
      Return Me._unitHeight
    End Get
  End Property
  ''' <summary>暖氣出貨重量(kg)包裝後</summary>
  Public ReadOnly Property WeightPackingHeatPump() As Decimal
    Get
      ' Packed and bare weights are held separately for the heat-pump and cooling versions, giving
      ' four independent Decimals read from four columns.
      Return Me._weightPackingHeatPump
    End Get
  End Property
  ''' <summary>冷氣出貨重量(kg)包裝後 </summary>
  Public ReadOnly Property WeightPackingCooling() As Decimal
    Get
      Return Me._weightPackingCooling
    End Get
  End Property

  ''' <summary>暖氣出貨重量(kg)本體 </summary>
  Public ReadOnly Property WeightUnitHeatPump() As Decimal
    Get
      Return Me._weightUnitHeatPump
    End Get
  End Property

  ''' <summary>冷氣出貨重量(kg)本體 </summary>
  Public ReadOnly Property WeightUnitCooling() As Decimal
    Get
      Return Me._weightUnitCooling
    End Get
  End Property

  ''' <summary>顏色 </summary>
  Public ReadOnly Property Color() As String
    Get
      Return Me._color
    End Get
  End Property

  ''' <summary>壓縮機型式 </summary>
  Public ReadOnly Property CompressorType() As String
    Get
      Return Me._compressorType
    End Get
  End Property

  ''' <summary>壓縮機瓦數 M1 </summary>
  Public ReadOnly Property CompressorMotorOutput() As String
    Get
      Return Me._compressorMotorOutput
    End Get
  End Property

  ''' <summary>風扇型式 </summary>
  Public ReadOnly Property FanType() As String
    Get
      Return Me._fanType
    End Get
  End Property

  ''' <summary>風扇馬達瓦數 M2 </summary>
  Public ReadOnly Property FanMotorOutput() As String
    Get
      Return Me._fanMotorOutput
    End Get
  End Property

  ''' <summary>風量(m3/min) </summary>
  Public ReadOnly Property AirVolume() As Decimal
    Get
      ' One of only a few non-dimension specs read as a Decimal; motor outputs and connection
      ' sizes stay as text.
      Return Me._airVolume
    End Get
  End Property

  ''' <summary>室外熱交(熱傳管形式)</summary>
  Public ReadOnly Property HeatExchanger() As String
    Get
      Return Me._heatExchanger
    End Get
  End Property

  ''' <summary>高低壓開關 </summary>
  Public ReadOnly Property HighPressureSwitch() As String
    Get
      Return Me._highPressureSwitch
    End Get
  End Property

  ''' <summary>Upto 1000m </summary>
  Public ReadOnly Property Upto1000m() As String
    Get
      Return Me._upto1000m
    End Get
  End Property

  ''' <summary>Upto 2000m </summary>
  Public ReadOnly Property Upto2000m() As String
    Get
      Return Me._upto2000m
    End Get
  End Property

  ''' <summary>瓦斯管連接 </summary>
  Public ReadOnly Property GasConnection() As String
    Get
      Return Me._gasConnection
    End Get
  End Property

  ''' <summary>出氣管連接 </summary>
  Public ReadOnly Property DischargeConnection() As String
    Get
      Return Me._dischargeConnection
    End Get
  End Property

  ''' <summary>液體管連接 </summary>
  Public ReadOnly Property LiquidConnection() As String
    Get
      Return Me._liquidConnection
    End Get
  End Property

  ''' <summary>均壓管線連接 </summary>
  Public ReadOnly Property BalanceConnection() As String
    Get
      Return Me._balanceConnection
    End Get
  End Property

  ''' <summary>最大靜壓 </summary>
  Public ReadOnly Property MaxExternalStaticPressure() As String
    Get
      Return Me._maxExternalStaticPressure
    End Get
  End Property

  ''' <summary>
  ''' Minimum and maximum total indoor capacity are kept as the text read, with no numeric parsing,
  ''' so any comparison between them must convert them first.
  ''' </summary>
  Public ReadOnly Property MinTotalIndoorCapacity() As String
    Get
      Return Me._minTotalIndoorCapacity
    End Get
  End Property

  Public ReadOnly Property MaxTotalIndoorCapacity() As String
    Get
      Return Me._maxTotalIndoorCapacity
    End Get
  End Property

  ''' <summary>可容納機組台數 </summary>
  Public ReadOnly Property NoUnits() As String
    Get
      ' Held as text, not as a number, even though the summary describes a count.
      Return Me._noUnits
    End Get
  End Property

  ''' <summary>系列使用 </summary>
  Public ReadOnly Property Series() As String
    Get
      Return Me._series
    End Get
  End Property

  ''' <summary>
  ''' Fills every field from one row. String fields are read through FixedDatas.ReadFixedDataString
  ''' with an empty default. Sizes, weights, air volume and PI_RatedT3 are read through
  ''' FixedDatas.ReadFixedDataDecimal with a zero default. The Decimal twins are then parsed from
  ''' text already stored. dt is declared ByRef but is never reassigned here.
  ''' </summary>
  Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)

    ' CInt converts the column text to an Integer. Blank or non-numeric text makes CInt throw, and
    ' since nothing here catches it, the exception leaves the collection constructor after the
    ' item has already been added.
    Me._outdoorUnitKey = CInt(FixedDatas.ReadFixedDataString(dt, dr, "OutdoorUnitKey", ""))
    Me._regionCode = FixedDatas.ReadFixedDataString(dt, dr, "RegionCode", "")
    Me._unitType = FixedDatas.ReadFixedDataString(dt, dr, "UnitType", "")
    Me._coolingModelNo1 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingModelNo1", "")
    Me._heatPumpModelNo1 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpModelNo1", "")
    Me._coolingModelNo2 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingModelNo2", "")
    Me._heatPumpModelNo2 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpModelNo2", "")
    Me._coolingModelNo3 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingModelNo3", "")
    Me._heatPumpModelNo3 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpModelNo3", "")
    Me._coolingModelNo4 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingModelNo4", "")
    Me._heatPumpModelNo4 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpModelNo4", "")
    Me._coolingModelNo5 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingModelNo5", "")
    Me._heatPumpModelNo5 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpModelNo5", "")
    ' Column names differ from the field names here: anti-corrosion slots come from
    ' CoolingAntiCorrosionN and HeatPumpAntiCorrosionN, so renaming a field does not change which
    ' column it reads.
    Me._antiCorrosionCoolingModelNo1 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingAntiCorrosion1", "")
    Me._antiCorrosionHeatPumpModelNo1 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpAntiCorrosion1", "")
    Me._antiCorrosionCoolingModelNo2 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingAntiCorrosion2", "")
    Me._antiCorrosionHeatPumpModelNo2 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpAntiCorrosion2", "")
    Me._antiCorrosionCoolingModelNo3 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingAntiCorrosion3", "")
    Me._antiCorrosionHeatPumpModelNo3 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpAntiCorrosion3", "")
    Me._antiCorrosionCoolingModelNo4 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingAntiCorrosion4", "")
    Me._antiCorrosionHeatPumpModelNo4 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpAntiCorrosion4", "")
    Me._antiCorrosionCoolingModelNo5 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingAntiCorrosion5", "")
    Me._antiCorrosionHeatPumpModelNo5 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpAntiCorrosion5", "")


    ' Heavy anti-corrosion slots read the CoolingHvAntiCorrosionN and HeatPumpHvAntiCorrosionN
    ' columns, again named differently from the fields they fill.
    Me._heavyAntiCorrosionCoolingModelNo1 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingHvAntiCorrosion1", "")
    Me._heavyAntiCorrosionHeatPumpModelNo1 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpHvAntiCorrosion1", "")
    Me._heavyAntiCorrosionCoolingModelNo2 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingHvAntiCorrosion2", "")
    Me._heavyAntiCorrosionHeatPumpModelNo2 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpHvAntiCorrosion2", "")
    Me._heavyAntiCorrosionCoolingModelNo3 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingHvAntiCorrosion3", "")
    Me._heavyAntiCorrosionHeatPumpModelNo3 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpHvAntiCorrosion3", "")
    Me._heavyAntiCorrosionCoolingModelNo4 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingHvAntiCorrosion4", "")
    Me._heavyAntiCorrosionHeatPumpModelNo4 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpHvAntiCorrosion4", "")
    Me._heavyAntiCorrosionCoolingModelNo5 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingHvAntiCorrosion5", "")
    Me._heavyAntiCorrosionHeatPumpModelNo5 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpHvAntiCorrosion5", "")

    Me._neutral = FixedDatas.ReadFixedDataString(dt, dr, "Neutral", "")
    Me._runningCurrentCooling = FixedDatas.ReadFixedDataString(dt, dr, "RunningCurrentCooling", "")
    Me._runningCurrentHeatPump = FixedDatas.ReadFixedDataString(dt, dr, "RunningCurrentHeatPump", "")
    ' Must stay after the two reads above, because the Decimal is parsed from the text already
    ' held in the field. Moved earlier, it would parse the field's initial empty string instead of
    ' the row's value.
    Me._runningCurrentCoolingDecimal = TextTools.GetDecimalText(Me._runningCurrentCooling)
    Me._runningCurrentHeatPumpDecimal = TextTools.GetDecimalText(Me._runningCurrentHeatPump)
    Me._powerConsumptionCooling = FixedDatas.ReadFixedDataString(dt, dr, "PowerConsumptionCooling", "")
    Me._powerConsumptionHeatPump = FixedDatas.ReadFixedDataString(dt, dr, "PowerConsumptionHeatPump", "")
    ' The same order rule holds: the power-consumption texts must be assigned before they are
    ' parsed here.
    Me._powerConsumptionCoolingDecimal = TextTools.GetDecimalText(Me._powerConsumptionCooling)
    Me._powerConsumptionHeatPumpDecimal = TextTools.GetDecimalText(Me._powerConsumptionHeatPump)
    Me._powerFactorCooling = FixedDatas.ReadFixedDataString(dt, dr, "PowerFactorCooling", "")
    Me._powerFactorHeatPump = FixedDatas.ReadFixedDataString(dt, dr, "PowerFactorHeatPump", "")
    Me._eer = FixedDatas.ReadFixedDataString(dt, dr, "EER", "")
    Me._cop = FixedDatas.ReadFixedDataString(dt, dr, "COP", "")
    ' EER and COP Decimals likewise depend on the text assignments just above them.
    Me._eerDecimal = TextTools.GetDecimalText(Me._eer)
    Me._copDecimal = TextTools.GetDecimalText(Me._cop)
    Me._startingCurrent = FixedDatas.ReadFixedDataString(dt, dr, "StartingCurrent", "")
    ' From here the dimensions and weights are read straight as Decimals, with Decimal.Zero passed
    ' as the default.
    Me._packingDepth = FixedDatas.ReadFixedDataDecimal(dt, dr, "PackingDepth", Decimal.Zero)
    Me._packingWidth = FixedDatas.ReadFixedDataDecimal(dt, dr, "PackingWidth", Decimal.Zero)
    Me._packingHeight = FixedDatas.ReadFixedDataDecimal(dt, dr, "PackingHeight", Decimal.Zero)
    Me._unitDepth = FixedDatas.ReadFixedDataDecimal(dt, dr, "UnitDepth", Decimal.Zero)
    Me._unitWidth = FixedDatas.ReadFixedDataDecimal(dt, dr, "UnitWidth", Decimal.Zero)
    Me._unitHeight = FixedDatas.ReadFixedDataDecimal(dt, dr, "UnitHeight", Decimal.Zero)
    Me._weightPackingHeatPump = FixedDatas.ReadFixedDataDecimal(dt, dr, "WeightPackingHeatPump", Decimal.Zero)
    Me._weightPackingCooling = FixedDatas.ReadFixedDataDecimal(dt, dr, "WeightPackingCooling", Decimal.Zero)
    Me._weightUnitHeatPump = FixedDatas.ReadFixedDataDecimal(dt, dr, "WeightUnitHeatPump", Decimal.Zero)
    Me._weightUnitCooling = FixedDatas.ReadFixedDataDecimal(dt, dr, "WeightUnitCooling", Decimal.Zero)
    ' Descriptive specs such as colour, compressor and fan type, and motor outputs are kept as the
    ' text found in the row.
    Me._color = FixedDatas.ReadFixedDataString(dt, dr, "Color", "")
    Me._compressorType = FixedDatas.ReadFixedDataString(dt, dr, "CompressorType", "")
    Me._compressorMotorOutput = FixedDatas.ReadFixedDataString(dt, dr, "CompressorMotorOutput", "")
    Me._fanType = FixedDatas.ReadFixedDataString(dt, dr, "FanType", "")
    Me._fanMotorOutput = FixedDatas.ReadFixedDataString(dt, dr, "FanMotorOutput", "")
    Me._airVolume = FixedDatas.ReadFixedDataDecimal(dt, dr, "AirVolume", Decimal.Zero)
    Me._heatExchanger = FixedDatas.ReadFixedDataString(dt, dr, "HeatExchanger", "")
    Me._highPressureSwitch = FixedDatas.ReadFixedDataString(dt, dr, "HighPressureSwitch", "")
    Me._upto1000m = FixedDatas.ReadFixedDataString(dt, dr, "Upto1000m", "")
    Me._upto2000m = FixedDatas.ReadFixedDataString(dt, dr, "Upto2000m", "")
    Me._gasConnection = FixedDatas.ReadFixedDataString(dt, dr, "GasConnection", "")
    Me._dischargeConnection = FixedDatas.ReadFixedDataString(dt, dr, "DischargeConnection", "")
    Me._liquidConnection = FixedDatas.ReadFixedDataString(dt, dr, "LiquidConnection", "")
    Me._balanceConnection = FixedDatas.ReadFixedDataString(dt, dr, "BalanceConnection", "")
    Me._maxExternalStaticPressure = FixedDatas.ReadFixedDataString(dt, dr, "MaxExternalStaticPressure", "")
    Me._minTotalIndoorCapacity = FixedDatas.ReadFixedDataString(dt, dr, "MinTotalIndoorCapacity", "")
    Me._maxTotalIndoorCapacity = FixedDatas.ReadFixedDataString(dt, dr, "MaxTotalIndoorCapacity", "")
    Me._noUnits = FixedDatas.ReadFixedDataString(dt, dr, "NoUnits", "")
    Me._series = FixedDatas.ReadFixedDataString(dt, dr, "Series", "")
    ' The last field read; it is the only field here whose column name uses an underscore.
    Me._pi_RatedT3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "PI_RatedT3", Decimal.Zero)
  End Sub
End Class

<System.Serializable()> _
Public Class FixedOutdoorUnitProperties2
  Inherits DataFixedKeyCollectionBase(Of FixedOutdoorUnitProperties2, Integer, FixedOutdoorUnitProperty2)
  ''' <summary>
  ''' Matched against each DataSet's DataSetName with both sides upper-cased, so letter case in the
  ''' source name does not matter.
  ''' </summary>
  Private Const _xmlDataSetName As String = "07_UnitProperties"
  ''' <summary>
  ''' The table inside that dataset whose rows each become one item.
  ''' </summary>
  Private Const _xmlTableName As String = "Outdoorunit_PropertyNew"
  ''' <summary>
  ''' Builds the collection from the first dataset in xmlDataSets whose name matches. If no dataset
  ''' matches, or it lacks the table, no items are added and no error is raised. xmlDataSets itself
  ''' must not be Nothing, since Find is called on it directly.
  ''' </summary>
  Public Sub New(ByVal xmlDataSets As List(Of System.Data.DataSet))
    ' List.Find returns the first match or Nothing, so when several datasets share the name, only
    ' the first one is used.
    Dim ds As DataSet = xmlDataSets.Find(Function(x As DataSet) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
    If (ds IsNot Nothing) Then
      If ds.Tables.Contains(_xmlTableName) Then
        Dim dt As DataTable = ds.Tables(_xmlTableName)
        ' Adds a computed Int32 column converted from Key so rows sort numerically; if Key holds
        ' text, sorting it directly would put "10" before "2". The column is added to the shared
        ' table itself, so the table must not already have an IKey column, as it would after a
        ' second construction over the same DataSet.
        dt.Columns.Add("IKey", GetType(System.Int32), "Convert(Key, 'System.Int32')")
        ' An empty filter selects every row, and the sort string orders them by IKey ascending,
        ' e.g. keys 1, 2, 10. Items are therefore added in numeric key order.
        Dim drs() As DataRow = dt.Select("", "IKey ASC")
        For Each dr As DataRow In drs
          ' Add returns the item created for the row's Key, and ReadFieldXML then fills it from
          ' the same row, so each item is in the collection before its fields are read.
          Add(CType(dr("Key"), Integer)).ReadFieldXML(dt, dr)
        Next dr
      End If
    End If
  End Sub

  ''' <summary>
  ''' Does nothing; the item fields are plain strings, Decimals and an Integer, so there are no
  ''' links to other collections to restore.
  ''' </summary>
  Public Sub ReLinkRelation()
  End Sub

  ''' <summary>
  ''' Returns a new FixedOutdoorUnitProperty2 owned by this collection and carrying the given key,
  ''' with all of its fields still at their initial values.
  ''' </summary>
  Protected Overrides Function CreateItem(ByVal key As Integer) As Object
    Return New FixedOutdoorUnitProperty2(Me, key)
  End Function

End Class
