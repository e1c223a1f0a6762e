' Loads outdoor-unit specification rows from a named DataTable into keyed, read-only objects, and
' links each object to an outdoor unit by key. The collection's constructor first finds the data
' set and table by name and sorts the rows by their Key column read as an integer. It then adds
' one item per key, and each item copies its row's columns into string fields, deriving decimal
' copies of selected numeric texts. After that pass, and once FixedDatas.OutdoorUnits holds its
' units, ReLinkRelation on the collection turns each item's OutdoorUnitKey into a FixedOutdoorUnit
' reference. EER and COP can come from either of two column pairs: the EER and COP columns are
' preferred, with EERCooling and EERHeating as the fallback.
Imports System
Imports System.Data
Imports System.Xml
Imports VALVIRIO.SystemDrawing

''' <summary>
''' One specification row, identified by an Integer key and owned by a FixedOutdoorUnitProperties
''' collection. Every value is exposed through a read-only property, and the private fields are
''' assigned only in ReadFieldXML and ReLinkRelation, so an item reflects the row it was last read
''' from.
''' </summary>
<Serializable> _
Public Class FixedOutdoorUnitProperty
    Inherits DataFixedKeyObjectItemBase(Of FixedOutdoorUnitProperties, Integer, FixedOutdoorUnitProperty)
#Region "Properties"
    ''' <summary>
    ''' Key into FixedDatas.OutdoorUnits, which ReLinkRelation uses to fill _outdoorUnit; it stays
    ''' zero until ReadFieldXML runs.
    ''' </summary>
    Private _outdoorUnitKey As Integer = 0
    ''' <summary>
    ''' Text fields start as String.Empty rather than Nothing. Until ReadFieldXML runs, the Length
    ''' tests in EER and COP and any caller reading an unloaded item therefore see an empty string,
    ''' not a null reference.
    ''' </summary>
    Private _description As String = String.Empty
    Private _pipeLength As String = String.Empty
    Private _elevation As String = String.Empty
    Private _regionCode As String = String.Empty
    Private _unitType As String = String.Empty
    Private _coolingModelNo1 As String = String.Empty
    Private _heatPumpModelNo1 As String = String.Empty
    Private _coolingModelNo2 As String = String.Empty
    Private _heatPumpModelNo2 As String = String.Empty
    Private _coolingModelNo3 As String = String.Empty
    Private _heatPumpModelNo3 As String = String.Empty
    Private _coolingModelNo4 As String = String.Empty
    Private _heatPumpModelNo4 As String = String.Empty
    Private _antiCorrosionCoolingModelNo1 As String = String.Empty
    Private _antiCorrosionHeatPumpModelNo1 As String = String.Empty
    Private _antiCorrosionCoolingModelNo2 As String = String.Empty
    Private _antiCorrosionHeatPumpModelNo2 As String = String.Empty
    Private _antiCorrosionCoolingModelNo3 As String = String.Empty
    Private _antiCorrosionHeatPumpModelNo3 As String = String.Empty
    Private _antiCorrosionCoolingModelNo4 As String = String.Empty
    Private _antiCorrosionHeatPumpModelNo4 As String = String.Empty
    Private _powerRequirement As String = String.Empty
    Private _neutral As String = String.Empty
    Private _runningCurrentCooling As String = String.Empty
    Private _runningCurrentHeatPump As String = String.Empty
    ''' <summary>
    ''' Decimal companions are computed once in ReadFieldXML from the string field just read, and
    ''' stay zero before that.
    ''' </summary>
    Private _runningCurrentCoolingDecimal As Decimal = 0
    Private _runningCurrentHeatPumpDecimal As Decimal = 0
    Private _powerConsumptionCooling As String = String.Empty
    Private _powerConsumptionHeatPump As String = String.Empty
    Private _powerConsumptionCoolingDecimal As Decimal = 0
    Private _powerConsumptionHeatPumpDecimal As Decimal = 0
    Private _powerFactorCooling As String = String.Empty
    Private _powerFactorHeatPump As String = String.Empty
    Private _eERCooling As String = String.Empty
    Private _eERHeating As String = String.Empty
    Private _eERCoolingDecimal As Decimal = 0
    Private _eERHeatingDecimal As Decimal = 0

    ''' <summary>
    ''' EER and COP read from their own columns, declared Protected so derived classes can read or
    ''' set them. The EER, COP, EERDecimal and COPDecimal properties prefer these values over the
    ''' _eERCooling and _eERHeating pair.
    ''' </summary>
    Protected _eer As String = String.Empty
    Protected _cop As String = String.Empty
    Protected _eerDecimal As Decimal = 0
    Protected _copDecimal As Decimal = 0

    Private _startingCurrent As String = String.Empty
    Private _dimensionsPacking As String = String.Empty
    Private _packingDepth As String = String.Empty
    Private _packingWidth As String = String.Empty
    Private _packingHeight As String = String.Empty
    Private _dimensionsUnit As String = String.Empty
    Private _unitDepth As String = String.Empty
    Private _unitWidth As String = String.Empty
    Private _unitHeight As String = String.Empty
    Private _unitHeightDecimal As Decimal = 0
    Private _unitWidthDecimal As Decimal = 0
    Private _unitDepthDecimal As Decimal = 0
    Private _weightPacking As String = String.Empty
    Private _weightPackingHeatPump As String = String.Empty
    Private _weightPackingCooling As String = String.Empty
    Private _weightUnit As String = String.Empty
    Private _weightUnitHeatPump As String = String.Empty
    Private _weightUnitCooling As String = String.Empty
    Private _color As String = String.Empty
    Private _compressor As String = String.Empty
    Private _compressorType As String = String.Empty
    Private _compressorMotorOutput As String = String.Empty
    Private _fan As String = String.Empty
    Private _fanType As String = String.Empty
    Private _fanMotorOutput As String = String.Empty
    Private _airVolume As String = String.Empty
    Private _heatExchanger As String = String.Empty
    Private _refrigerant As String = String.Empty
    Private _highPressureSwitch As String = String.Empty
    Private _controlWiring As String = String.Empty
    Private _upto1000m As String = String.Empty
    Private _upto2000m As String = String.Empty
    Private _gasConnection As String = String.Empty
    Private _dischargeConnection As String = String.Empty
    Private _liquidConnection As String = String.Empty
    Private _balanceConnection As String = String.Empty
    Private _maxExternalStaticPressure As String = String.Empty
    Private _minTotalIndoorCapacity As String = String.Empty
    Private _maxTotalIndoorCapacity As String = String.Empty
    Private _noUnits As String = String.Empty
    Private _series As String = String.Empty

    ''' <summary>
    ''' Resolved FixedOutdoorUnit for _outdoorUnitKey; it stays Nothing until ReLinkRelation finds
    ''' the key in FixedDatas.OutdoorUnits.
    ''' </summary>
    Private _outdoorUnit As FixedOutdoorUnit = Nothing

    ''' <summary>
    ''' Key of the linked outdoor unit as read from the row, available even when OutdoorUnit is
    ''' Nothing because the key was not found.
    ''' </summary>
    Public ReadOnly Property OutdoorUnitKey() As Integer
        Get
            Return Me._outdoorUnitKey
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return Me._description
        End Get
    End Property

    Public ReadOnly Property PipeLength() As String
        Get
            Return Me._pipeLength
        End Get
    End Property

    Public ReadOnly Property Elevation() As String
        Get
            Return Me._elevation
        End Get
    End Property

    Public ReadOnly Property RegionCode() As String
        Get
            Return Me._regionCode
        End Get
    End Property

    Public ReadOnly Property UnitType() As String
        Get
            Return Me._unitType
        End Get
    End Property

    ''' <summary>
    ''' Model numbers come in four numbered cooling and heat-pump pairs, each read from the column
    ''' of the same name.
    ''' </summary>
    Public ReadOnly Property CoolingModelNo1() As String
        Get
            Return Me._coolingModelNo1
        End Get
    End Property

    Public ReadOnly Property HeatPumpModelNo1() As String
        Get
            Return Me._heatPumpModelNo1
        End Get
    End Property

    Public ReadOnly Property CoolingModelNo2() As String
        Get
            Return Me._coolingModelNo2
        End Get
    End Property

    Public ReadOnly Property HeatPumpModelNo2() As String
        Get
            Return Me._heatPumpModelNo2
        End Get
    End Property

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

    ''' <summary>
    ''' Backed by the CoolingAntiCorrosionN and HeatPumpAntiCorrosionN columns, whose names differ
    ''' from these property names. Renaming either the property or the column means updating the
    ''' matching line in ReadFieldXML.
    ''' </summary>
    Public ReadOnly Property AntiCorrosionCoolingModelNo1() As String
        Get
            Return Me._antiCorrosionCoolingModelNo1
        End Get
    End Property

    Public ReadOnly Property AntiCorrosionHeatPumpModelNo1() As String
        Get
            Return Me._antiCorrosionHeatPumpModelNo1
        End Get
    End Property

    Public ReadOnly Property AntiCorrosionCoolingModelNo2() As String
        Get
            Return Me._antiCorrosionCoolingModelNo2
        End Get
    End Property

    Public ReadOnly Property AntiCorrosionHeatPumpModelNo2() As String
        Get
            Return Me._antiCorrosionHeatPumpModelNo2
        End Get
    End Property

    Public ReadOnly Property AntiCorrosionCoolingModelNo3() As String
        Get
            Return Me._antiCorrosionCoolingModelNo3
        End Get
    End Property

    Public ReadOnly Property AntiCorrosionHeatPumpModelNo3() As String
        Get
            Return Me._antiCorrosionHeatPumpModelNo3
        End Get
    End Property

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

    Public ReadOnly Property PowerRequirement() As String
        Get
            Return Me._powerRequirement
        End Get
    End Property

    Public ReadOnly Property Neutral() As String
        Get
            Return Me._neutral
        End Get
    End Property

    Public ReadOnly Property RunningCurrentCooling() As String
        Get
            Return Me._runningCurrentCooling
        End Get
    End Property

    ''' <summary>
    ''' Numeric form of RunningCurrentCooling, produced by TextTools.GetDecimalText when the row is
    ''' read and not recomputed afterward.
    ''' </summary>
    Public ReadOnly Property RunningCurrentCoolingDecimal() As Decimal
        Get
            Return Me._runningCurrentCoolingDecimal
        End Get
    End Property

    Public ReadOnly Property RunningCurrentHeatPump() As String
        Get
            Return Me._runningCurrentHeatPump
        End Get
    End Property

    Public ReadOnly Property RunningCurrentHeatPumpDecimal() As Decimal
        Get
            Return Me._runningCurrentHeatPumpDecimal
        End Get
    End Property

    Public ReadOnly Property PowerConsumptionCooling() As String
        Get
            Return Me._powerConsumptionCooling
        End Get
    End Property

    Public ReadOnly Property PowerConsumptionHeatPumpDecimal() As Decimal
        Get
            Return Me._powerConsumptionHeatPumpDecimal
        End Get
    End Property

    Public ReadOnly Property PowerConsumptionCoolingDecimal() As Decimal
        Get
            Return Me._powerConsumptionCoolingDecimal
        End Get
    End Property

    Public ReadOnly Property PowerConsumptionHeatPump() As String
        Get
            Return Me._powerConsumptionHeatPump
        End Get
    End Property

    Public ReadOnly Property PowerFactorCooling() As String
        Get
            Return Me._powerFactorCooling
        End Get
    End Property

    Public ReadOnly Property PowerFactorHeatPump() As String
        Get
            Return Me._powerFactorHeatPump
        End Get
    End Property

    ''' <summary>
    ''' Returns the EER column text when it is non-empty, otherwise EERCooling. Length is an Integer
    ''' converted to Boolean, so any length above zero counts as present. Example: EER empty and
    ''' EERCooling "3.21" gives "3.21"; EER "3.40" gives "3.40" whatever EERCooling holds.
    ''' </summary>
    Public ReadOnly Property EER() As String
        Get
            If Me._eer.Length Then
                Return Me._eer
            End If
            Return Me._eERCooling
        End Get
    End Property

    ''' <summary>
    ''' Same fallback as EER, with the COP column first and EERHeating second, so a row that fills
    ''' only EERHeating still reports a COP.
    ''' </summary>
    Public ReadOnly Property COP() As String
        Get
            If Me._cop.Length Then
                Return Me._cop
            End If
            Return Me._eERHeating
        End Get
    End Property

    ''' <summary>
    ''' Chooses by value, not by text: a zero EER decimal falls through to the EERCooling decimal.
    ''' If TextTools.GetDecimalText yields 0 for a non-empty EER text, EER returns that text while
    ''' EERDecimal returns the EERCooling number, so the two results can come from different
    ''' columns.
    ''' </summary>
    Public ReadOnly Property EERDecimal() As Decimal
        Get
            If Not Me._eerDecimal = 0 Then
                Return Me._eerDecimal
            End If
            Return Me._eERCoolingDecimal
        End Get
    End Property

    ''' <summary>
    ''' Same value-based fallback as EERDecimal, going from the COP decimal to the EERHeating
    ''' decimal; the result can likewise differ in source from COP.
    ''' </summary>
    Public ReadOnly Property COPDecimal() As Decimal
        Get
            If Not Me._copDecimal = 0 Then
                Return Me._copDecimal
            End If
            Return Me._eERHeatingDecimal
        End Get
    End Property

    Public ReadOnly Property StartingCurrent() As String
        Get
            Return Me._startingCurrent
        End Get
    End Property

    Public ReadOnly Property DimensionsPacking() As String
        Get
            Return Me._dimensionsPacking
        End Get
    End Property

    Public ReadOnly Property PackingDepth() As String
        Get
            Return Me._packingDepth
        End Get
    End Property

    Public ReadOnly Property PackingWidth() As String
        Get
            Return Me._packingWidth
        End Get
    End Property

    Public ReadOnly Property PackingHeight() As String
        Get
            Return Me._packingHeight
        End Get
    End Property

    Public ReadOnly Property DimensionsUnit() As String
        Get
            Return Me._dimensionsUnit
        End Get
    End Property

    Public ReadOnly Property UnitDepth() As String
        Get
            Return Me._unitDepth
        End Get
    End Property

    Public ReadOnly Property UnitWidth() As String
        Get
            Return Me._unitWidth
        End Get
    End Property

    Public ReadOnly Property UnitHeight() As String
        Get
            Return Me._unitHeight
        End Get
    End Property

    ''' <summary>
    ''' Numeric unit dimensions derived from UnitDepth, UnitWidth and UnitHeight; the packing
    ''' dimensions and the weights have no numeric form here.
    ''' </summary>
    Public ReadOnly Property UnitDepthDecimal() As Decimal
        Get
            Return Me._unitDepthDecimal
        End Get
    End Property

    Public ReadOnly Property UnitWidthDecimal() As Decimal
        Get
            Return Me._unitWidthDecimal
        End Get
    End Property

    Public ReadOnly Property UnitHeightDecimal() As Decimal
        Get
            Return Me._unitHeightDecimal
        End Get
    End Property

    Public ReadOnly Property WeightPacking() As String
        Get
            Return Me._weightPacking
        End Get
    End Property

    Public ReadOnly Property WeightPackingHeatPump() As String
        Get
            Return Me._weightPackingHeatPump
        End Get
    End Property

    Public ReadOnly Property WeightPackingCooling() As String
        Get
            Return Me._weightPackingCooling
        End Get
    End Property

    Public ReadOnly Property WeightUnit() As String
        Get
            Return Me._weightUnit
        End Get
    End Property

    Public ReadOnly Property WeightUnitHeatPump() As String
        Get
            Return Me._weightUnitHeatPump
        End Get
    End Property

    Public ReadOnly Property WeightUnitCooling() As String
        Get
            Return Me._weightUnitCooling
        End Get
    End Property

    Public ReadOnly Property Color() As String
        Get
            Return Me._color
        End Get
    End Property

    Public ReadOnly Property Compressor() As String
        Get
            Return Me._compressor
        End Get
    End Property

    Public ReadOnly Property CompressorType() As String
        Get
            Return Me._compressorType
        End Get
    End Property

    Public ReadOnly Property CompressorMotorOutput() As String
        Get
            Return Me._compressorMotorOutput
        End Get
    End Property

    Public ReadOnly Property Fan() As String
        Get
            Return Me._fan
        End Get
    End Property

    Public ReadOnly Property FanType() As String
        Get
            Return Me._fanType
        End Get
    End Property

    Public ReadOnly Property FanMotorOutput() As String
        Get
            Return Me._fanMotorOutput
        End Get
    End Property

    Public ReadOnly Property AirVolume() As String
        Get
            Return Me._airVolume
        End Get
    End Property

    Public ReadOnly Property HeatExchanger() As String
        Get
            Return Me._heatExchanger
        End Get
    End Property

    Public ReadOnly Property Refrigerant() As String
        Get
            Return Me._refrigerant
        End Get
    End Property

    Public ReadOnly Property HighPressureSwitch() As String
        Get
            Return Me._highPressureSwitch
        End Get
    End Property

    Public ReadOnly Property ControlWiring() As String
        Get
            Return Me._controlWiring
        End Get
    End Property

    Public ReadOnly Property Upto1000m() As String
        Get
            Return Me._upto1000m
        End Get
    End Property

    Public ReadOnly Property Upto2000m() As String
        Get
            Return Me._upto2000m
        End Get
    End Property

    Public ReadOnly Property GasConnection() As String
        Get
            Return Me._gasConnection
        End Get
    End Property

    Public ReadOnly Property DischargeConnection() As String
        Get
            Return Me._dischargeConnection
        End Get
    End Property

    Public ReadOnly Property LiquidConnection() As String
        Get
            Return Me._liquidConnection
        End Get
    End Property

    Public ReadOnly Property BalanceConnection() As String
        Get
            Return Me._balanceConnection
        End Get
    End Property

    Public ReadOnly Property MaxExternalStaticPressure() As String
        Get
            Return Me._maxExternalStaticPressure
        End Get
    End Property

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

    Public ReadOnly Property NoUnits() As String
        Get
            Return Me._noUnits
        End Get
    End Property

    Public ReadOnly Property Series() As String
        Get
            Return Me._series
        End Get
    End Property

    ''' <summary>
    ''' Nothing until ReLinkRelation runs and finds OutdoorUnitKey in FixedDatas.OutdoorUnits, and
    ''' still Nothing afterward if the key is absent, so callers must check before use.
    ''' </summary>
    Public ReadOnly Property OutdoorUnit() As FixedOutdoorUnit
        Get
            Return Me._outdoorUnit
        End Get
    End Property
#End Region

#Region "Contructor / Read DB/XML"
    ''' <summary>
    ''' Only records the owner and key through the base class; every data field keeps its empty
    ''' default until ReadFieldXML is called on the new item.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As FixedOutdoorUnitProperties, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' Copies every column of one row into the fields, passing an empty default to
    ''' FixedDatas.ReadFixedDataString for each column. The table is passed ByRef alongside the row,
    ''' though this method never reassigns it. Each decimal is derived right after its source
    ''' string, so moving a parse above its read would convert the old field value instead of the
    ''' row's.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        ' CInt throws InvalidCastException when the text read is empty or not numeric, so every
        ' row needs a numeric OutdoorUnitKey or the exception leaves the collection constructor
        ' unfinished.
        Me._outdoorUnitKey = CInt(FixedDatas.ReadFixedDataString(dt, dr, "OutdoorUnitKey", ""))
        Me._description = FixedDatas.ReadFixedDataString(dt, dr, "Description", "")
        Me._pipeLength = FixedDatas.ReadFixedDataString(dt, dr, "PipeLength", "")
        Me._elevation = FixedDatas.ReadFixedDataString(dt, dr, "Elevation", "")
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
        ' Anti-corrosion column names put AntiCorrosion after Cooling or HeatPump and omit
        ' ModelNo, unlike the field names.
        Me._antiCorrosionCoolingModelNo1 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingAntiCorrosion1", "")
        Me._antiCorrosionHeatPumpModelNo1 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpAntiCorrosion1", "")
        Me._antiCorrosionCoolingModelNo2 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingAntiCorrosion2", "")
        Me._antiCorrosionHeatPumpModelNo2 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpAntiCorrosion2", "")
        Me._antiCorrosionCoolingModelNo3 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingAntiCorrosion3", "")
        Me._antiCorrosionHeatPumpModelNo3 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpAntiCorrosion3", "")
        Me._antiCorrosionCoolingModelNo4 = FixedDatas.ReadFixedDataString(dt, dr, "CoolingAntiCorrosion4", "")
        Me._antiCorrosionHeatPumpModelNo4 = FixedDatas.ReadFixedDataString(dt, dr, "HeatPumpAntiCorrosion4", "")
        Me._powerRequirement = FixedDatas.ReadFixedDataString(dt, dr, "PowerRequirement", "")
        Me._neutral = FixedDatas.ReadFixedDataString(dt, dr, "Neutral", "")
        Me._runningCurrentCooling = FixedDatas.ReadFixedDataString(dt, dr, "RunningCurrentCooling", "")
        Me._runningCurrentHeatPump = FixedDatas.ReadFixedDataString(dt, dr, "RunningCurrentHeatPump", "")
        ' Converted from the fields just assigned, not read from the row again, so both texts must
        ' be set before these two lines.
        Me._runningCurrentCoolingDecimal = TextTools.GetDecimalText(Me._runningCurrentCooling)
        Me._runningCurrentHeatPumpDecimal = TextTools.GetDecimalText(Me._runningCurrentHeatPump)
        Me._powerConsumptionCooling = FixedDatas.ReadFixedDataString(dt, dr, "PowerConsumptionCooling", "")
        Me._powerConsumptionHeatPump = FixedDatas.ReadFixedDataString(dt, dr, "PowerConsumptionHeatPump", "")
        Me._powerConsumptionCoolingDecimal = TextTools.GetDecimalText(Me._powerConsumptionCooling)
        Me._powerConsumptionHeatPumpDecimal = TextTools.GetDecimalText(Me._powerConsumptionHeatPump)
        Me._powerFactorCooling = FixedDatas.ReadFixedDataString(dt, dr, "PowerFactorCooling", "")
        Me._powerFactorHeatPump = FixedDatas.ReadFixedDataString(dt, dr, "PowerFactorHeatPump", "")
        Me._eERCooling = FixedDatas.ReadFixedDataString(dt, dr, "EERCooling", "")
        Me._eERHeating = FixedDatas.ReadFixedDataString(dt, dr, "EERHeating", "")

        ' Parsed after both EER texts are read; EERDecimal and COPDecimal fall back to these when
        ' the preferred EER or COP decimal is zero.
        Me._eERCoolingDecimal = TextTools.GetDecimalText(Me._eERCooling)
        Me._eERHeatingDecimal = TextTools.GetDecimalText(Me._eERHeating)

        ' Preferred columns: when either is empty, EER or COP reports the EERCooling or EERHeating
        ' text instead.
        Me._eer = FixedDatas.ReadFixedDataString(dt, dr, "EER", "")
        Me._cop = FixedDatas.ReadFixedDataString(dt, dr, "COP", "")

        ' A nonzero result here makes EERDecimal or COPDecimal ignore the EERCooling or EERHeating
        ' decimal entirely.
        Me._eerDecimal = TextTools.GetDecimalText(Me._eer)
        Me._copDecimal = TextTools.GetDecimalText(Me._cop)

        Me._startingCurrent = FixedDatas.ReadFixedDataString(dt, dr, "StartingCurrent", "")
        Me._dimensionsPacking = FixedDatas.ReadFixedDataString(dt, dr, "DimensionsPacking", "")
        Me._packingDepth = FixedDatas.ReadFixedDataString(dt, dr, "PackingDepth", "")
        Me._packingWidth = FixedDatas.ReadFixedDataString(dt, dr, "PackingWidth", "")
        Me._packingHeight = FixedDatas.ReadFixedDataString(dt, dr, "PackingHeight", "")
        Me._dimensionsUnit = FixedDatas.ReadFixedDataString(dt, dr, "DimensionsUnit", "")
        Me._unitDepth = FixedDatas.ReadFixedDataString(dt, dr, "UnitDepth", "")
        Me._unitWidth = FixedDatas.ReadFixedDataString(dt, dr, "UnitWidth", "")
        Me._unitHeight = FixedDatas.ReadFixedDataString(dt, dr, "UnitHeight", "")

        ' Parsed only after all three unit dimension texts are set; the packing dimensions read
        ' above are not converted.
        Me._unitDepthDecimal = TextTools.GetDecimalText(Me._unitDepth)
        Me._unitWidthDecimal = TextTools.GetDecimalText(Me._unitWidth)
        Me._unitHeightDecimal = TextTools.GetDecimalText(Me._unitHeight)

        Me._weightPacking = FixedDatas.ReadFixedDataString(dt, dr, "WeightPacking", "")
        Me._weightPackingHeatPump = FixedDatas.ReadFixedDataString(dt, dr, "WeightPackingHeatPump", "")
        Me._weightPackingCooling = FixedDatas.ReadFixedDataString(dt, dr, "WeightPackingCooling", "")
        Me._weightUnit = FixedDatas.ReadFixedDataString(dt, dr, "WeightUnit", "")
        Me._weightUnitHeatPump = FixedDatas.ReadFixedDataString(dt, dr, "WeightUnitHeatPump", "")
        Me._weightUnitCooling = FixedDatas.ReadFixedDataString(dt, dr, "WeightUnitCooling", "")
        Me._color = FixedDatas.ReadFixedDataString(dt, dr, "Color", "")
        Me._compressor = FixedDatas.ReadFixedDataString(dt, dr, "Compressor", "")
        Me._compressorType = FixedDatas.ReadFixedDataString(dt, dr, "CompressorType", "")
        Me._compressorMotorOutput = FixedDatas.ReadFixedDataString(dt, dr, "CompressorMotorOutput", "")
        Me._fan = FixedDatas.ReadFixedDataString(dt, dr, "Fan", "")
        Me._fanType = FixedDatas.ReadFixedDataString(dt, dr, "FanType", "")
        Me._fanMotorOutput = FixedDatas.ReadFixedDataString(dt, dr, "FanMotorOutput", "")
        Me._airVolume = FixedDatas.ReadFixedDataString(dt, dr, "AirVolume", "")
        Me._heatExchanger = FixedDatas.ReadFixedDataString(dt, dr, "HeatExchanger", "")
        Me._refrigerant = FixedDatas.ReadFixedDataString(dt, dr, "Refrigerant", "")
        Me._highPressureSwitch = FixedDatas.ReadFixedDataString(dt, dr, "HighPressureSwitch", "")
        Me._controlWiring = FixedDatas.ReadFixedDataString(dt, dr, "ControlWiring", "")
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
    End Sub

    ''' <summary>
    ''' Resolves the stored key against FixedDatas.OutdoorUnits. It needs ReadFieldXML to have set
    ''' the key and the outdoor-unit collection to be loaded first, or the reference stays Nothing.
    ''' </summary>
    Public Sub ReLinkRelation()
        ' The Contains check avoids indexing with a missing key. On a miss, the existing reference
        ' is left unchanged, which is Nothing on a first call.
        If FixedDatas.OutdoorUnits.Contains(Me._outdoorUnitKey) Then
            Me._outdoorUnit = FixedDatas.OutdoorUnits(Me._outdoorUnitKey)
        End If
    End Sub

#End Region

End Class

#Region "Collections"
''' <summary>
''' Keyed collection of FixedOutdoorUnitProperty items built from one named table, with CreateItem
''' supplying new items to the base class.
''' </summary>
<Serializable>
Public Class FixedOutdoorUnitProperties
    Inherits DataFixedKeyCollectionBase(Of FixedOutdoorUnitProperties, Integer, FixedOutdoorUnitProperty)
    ''' <summary>
    ''' Names the constructor looks up; the data set name is compared after upper-casing both sides,
    ''' and the table name is passed to Tables.Contains as written.
    ''' </summary>
    Private Const _xmlDataSetName As String = "07_UnitProperties"
    Private Const _xmlTableName As String = "Outdoorunit_Property"

    ''' <summary>
    ''' Builds the items from the list. If no data set has the matching name, or the data set lacks
    ''' the table, the collection is left empty without an error.
    ''' </summary>
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        ' Upper-casing both names makes this match ignore case; Find returns the first matching
        ' data set, or Nothing when none matches.
        Dim ds As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper() = _xmlDataSetName.ToUpper())
        ' AndAlso skips Tables.Contains when no data set was found, so a missing data set does not
        ' cause a null reference.
        If Not ds Is Nothing AndAlso ds.Tables.Contains(_xmlTableName) Then
            Dim dt As DataTable = ds.Tables(_xmlTableName)

            ' Adds a computed Int32 copy of Key so the rows sort numerically. Compared as text,
            ' keys "10" and "9" put 10 first, while by IKey 9 comes first. The column is added to
            ' the caller's own table, so building a second collection from the same table fails
            ' with a duplicate column name.
            dt.Columns.Add("IKey", GetType(Int32), "Convert(Key, 'System.Int32')")
            ' An empty filter selects every row, returned in ascending IKey order; this fixes the
            ' order in which items are added.
            Dim drc As DataRow() = dt.[Select]("", "IKey ASC")
            For Each r As DataRow In drc
                ' The item key is read from the original Key column and converted with CType, not
                ' taken from IKey.
                Dim iKey As Integer = CType(r("Key"), Integer)
                ' Add returns the new item, which then fills its own fields from this row through
                ' ReadFieldXML.
                Me.Add(iKey).ReadFieldXML(dt, r)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Second pass after construction that links each item to its outdoor unit; call it once
    ''' FixedDatas.OutdoorUnits is loaded. Calling it again links items whose keys have since
    ''' appeared and leaves existing links in place when a key is missing.
    ''' </summary>
    Public Sub ReLinkRelation()
        For Each item As FixedOutdoorUnitProperty In Me
            item.ReLinkRelation()
        Next
    End Sub

    ''' <summary>
    ''' Factory override that hands the base collection a new item owned by this collection with the
    ''' given key; the item's fields stay empty until ReadFieldXML runs.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedOutdoorUnitProperty(Me, key)
    End Function
End Class

#End Region
