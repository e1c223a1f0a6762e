''' <summary>
''' Holds one row of combined outdoor-unit and indoor-unit specification data and exposes it through
''' read-only properties. The owning FixedLCunit_Properties collection creates each item through
''' CreateItem with the row's integer key, then calls ReadFieldXML with the table and row. That call
''' is the only code here that assigns the backing fields, so an item that has not been read reports
''' empty strings and zeros. Most properties return a stored value unchanged. The sound properties
''' append a "dBA" suffix or join several values with " / ", and Iu_FanUnit builds one text from the
''' airflow steps and the motor output, leaving out zero values.
''' </summary>
<Serializable()> _
Public Class FixedLCunit_Property
    Inherits DataFixedKeyObjectItemBase(Of FixedLCunit_Properties, Integer, FixedLCunit_Property)

#Region "Declarations"
    Protected _lcDetail As FixedLC_Detail = Nothing
    Protected _lcOu As FixedOutdoorUnit = Nothing
    Protected _lcIu As FixedIndoorUnit = Nothing

    ''' <summary>
    ''' Suffix that the individual sound getters append only when the raw value is non-empty, so a
    ''' missing reading shows as an empty string instead of a bare unit.
    ''' </summary>
    Protected Const dBAStr = "dBA"

    ''' <summary>
    ''' For an Integer, Nothing is 0, which matches the fallback that ReadFieldXML passes when it
    ''' reads "DetailKey".
    ''' </summary>
    Protected _lcDetailKey As Integer = Nothing
    ''' <summary>
    ''' Filled from the "UnitType" column, not a column named after the field.
    ''' </summary>
    Protected _systemUnitType As String = ""
    Protected _startingCurrent As String = ""

    '-----------------------OutdoorUnit-------------------------------'
    '------------------LCunit_Property + OU_Description---------------'
    '------------------LCunit_Property + OU_RegionCode----------------'
    Protected _ou_Description As String = ""
    Protected _ou_RegionCode As String = ""
    ''' <summary>
    ''' Every dimension and weight field starts at 0, and ReadFieldXML passes 0D as the fallback for
    ''' each of them, so a value of 0 cannot be told apart from a value the reader did not supply.
    ''' </summary>
    Protected _ou_PackingDepth As Decimal = 0
    Protected _ou_PackingWidth As Decimal = 0
    Protected _ou_PackingHeight As Decimal = 0
    Protected _ou_UnitDepth As Decimal = 0
    Protected _ou_UnitWidth As Decimal = 0
    Protected _ou_UnitHeight As Decimal = 0
    Protected _ou_WeightPacking As Decimal = 0
    Protected _ou_WeightUnit As Decimal = 0
    Protected _ou_Color As String = ""
    Protected _ou_CompressorType As String = ""
    Protected _ou_CompressorMotor As String = ""
    Protected _ou_FanType As String = ""
    Protected _ou_FanMotor As String = ""
    Protected _ou_FanAir As Decimal = 0
    Protected _ou_HeatExchanger As String = ""
    Protected _highPressureSwitch As String = ""
    Protected _ou_WiringUpto1000 As String = ""
    Protected _ou_WiringUpto2000 As String = ""
    Protected _ou_GasConnection As String = ""
    Protected _ou_LiquidConnection As String = ""
    ''' <summary>
    ''' Sound values are kept as raw text without a unit. The getters below decide whether to add
    ''' "dBA" or to join cooling and heating values.
    ''' </summary>
    Protected _ou_SoundPuressureCooling As String = ""
    Protected _ou_SoundPuressureHeating As String = ""
    Protected _ou_SoundPowerCooling As String = ""
    Protected _ou_SoundPowerHeating As String = ""
#Region "Additional"
    Protected _ou_NoUnits As String = ""
    Protected _ou_Series As String = ""
#End Region
    '----------------------IndoorUnit------------------------------'
    '-----------LCunit_Property + IU_AppearanceMainUnit-----------'
    '-----------LCunit_Property + IU_PanelModel --------------------'
    '-----------LCunit_Property + IU_PanelColor--------------------'
    Protected _iu_AppearanceMainunit As String = ""
    Protected _iu_PanelModel As String = ""
    Protected _iu_PanelColor As String = ""
    Protected _iu_Height As Decimal = 0
    Protected _iu_Width As Decimal = 0
    Protected _iu_Depth As Decimal = 0
    Protected _panelHeight As Decimal = 0
    Protected _panelWidth As Decimal = 0
    Protected _panelDepth As Decimal = 0
    Protected _iu_Weight As Decimal = 0
    Protected _panelWeight As Decimal = 0
    Protected _iu_HeatExchanger As String = ""
    Protected _iu_SoundProof As String = ""
    Protected _iu_FanType As String = ""
    ''' <summary>
    ''' These five airflow steps are read from the columns suffixed H, MH, M, ML and L. Any step
    ''' equal to 0 is left out of Iu_FanUnit.
    ''' </summary>
    Protected _iu_AirHigh As Decimal = 0
    Protected _iu_AirMidPlus As Decimal = 0
    Protected _iu_AirMid As Decimal = 0
    Protected _iu_AirLowPlus As Decimal = 0
    Protected _iu_AirLow As Decimal = 0
    Protected _iu_FanMotorOutput As Decimal = 0
    Protected _iu_ExternalStaticPressureFactory As Decimal = 0
    Protected _iu_ExternalStaticPressure As Decimal = 0
    Protected _iu_AirFilter As String = ""
    Protected _iu_Controller As String = ""
    Protected _drainDiameter As String = ""
    Protected _drainLift As Decimal = 0
    ''' <summary>
    ''' Raw sound-pressure text for each fan step, with no unit attached. The per-step getters add
    ''' "dBA", and Iu_SoundPressureLevel joins all five without it.
    ''' </summary>
    Protected _iu_SoundPressureHi As String = ""
    Protected _iu_SoundPressureMidPlus As String = ""
    Protected _iu_SoundPressureMid As String = ""
    Protected _iu_SoundPressureLowPlus As String = ""
    Protected _iu_SoundPressureLow As String = ""
    Protected _iu_SoundPowerHi As String = ""
    Protected _iu_SoundPowerMidPlus As String = ""
    Protected _iu_SoundPowerMid As String = ""
    Protected _iu_SoundPowerLowPlus As String = ""
    Protected _iu_SoundPowerLow As String = ""
#Region "Additional"
    Protected _iu_Series As String = ""
#End Region
#End Region

#Region "Properties"
    Public ReadOnly Property LcDetailKey As Integer
        Get
            Return _lcDetailKey
        End Get
    End Property
    Public ReadOnly Property SystemUnitType() As String
        Get
            Return _systemUnitType
        End Get
    End Property
    Public ReadOnly Property StartingCurrent As String
        Get
            Return _startingCurrent
        End Get
    End Property

#Region "Outdoor unit"
#Region "Outdoor unit~Packaging Info"
    Public ReadOnly Property Ou_Description As String
        Get
            Return _ou_Description
        End Get
    End Property
    Public ReadOnly Property Ou_RegionCode As String
        Get
            Return _ou_RegionCode
        End Get
    End Property
    Public ReadOnly Property Ou_PackingDepth As Decimal
        Get
            Return _ou_PackingDepth
        End Get
    End Property
    Public ReadOnly Property Ou_PackingWidth As Decimal
        Get
            Return _ou_PackingWidth
        End Get
    End Property
    Public ReadOnly Property Ou_PackingHeight As Decimal
        Get
            Return _ou_PackingHeight
        End Get
    End Property
    Public ReadOnly Property Ou_UnitDepth As Decimal
        Get
            Return _ou_UnitDepth
        End Get
    End Property
    Public ReadOnly Property Ou_UnitWidth As Decimal
        Get
            Return _ou_UnitWidth
        End Get
    End Property
    Public ReadOnly Property Ou_UnitHeight As Decimal
        Get
            Return _ou_UnitHeight
        End Get
    End Property
    Public ReadOnly Property Ou_WeightPacking As Decimal
        Get
            Return _ou_WeightPacking
        End Get
    End Property
    Public ReadOnly Property Ou_WeightUnit As Decimal
        Get
            Return _ou_WeightUnit
        End Get
    End Property
    Public ReadOnly Property Ou_Color As String
        Get
            Return _ou_Color
        End Get
    End Property
#End Region
#Region "Outdoor unit~Operation range & Electrical characteristic"
    Public ReadOnly Property Ou_CompressorType As String
        Get
            Return _ou_CompressorType
        End Get
    End Property
    Public ReadOnly Property Ou_CompressorMotor As String
        Get
            Return _ou_CompressorMotor
        End Get
    End Property

    Public ReadOnly Property Ou_FanType As String
        Get
            Return _ou_FanType
        End Get
    End Property
    Public ReadOnly Property Ou_FanMotor As String
        Get
            Return _ou_FanMotor
        End Get
    End Property
    Public ReadOnly Property Ou_FanAir As Decimal
        Get
            Return _ou_FanAir
        End Get
    End Property
    Public ReadOnly Property Ou_HeatExchanger As String
        Get
            Return _ou_HeatExchanger
        End Get
    End Property
    Public ReadOnly Property HighPressureSwitch As String
        Get
            Return _highPressureSwitch
        End Get
    End Property
    Public ReadOnly Property Ou_WiringUpto1000 As String
        Get
            Return _ou_WiringUpto1000
        End Get
    End Property
    Public ReadOnly Property Ou_WiringUpto2000 As String
        Get
            Return _ou_WiringUpto2000
        End Get
    End Property
    Public ReadOnly Property Ou_GasConnection As String
        Get
            Return _ou_GasConnection
        End Get
    End Property
    Public ReadOnly Property Ou_LiquidConnection As String
        Get
            Return _ou_LiquidConnection
        End Get
    End Property


    ''' <summary>
    ''' Joins the raw cooling and heating values without the unit, for example "48" and "50" give
    ''' "48 / 50". If both are empty the result is still " / ", so callers cannot test this property
    ''' for emptiness.
    ''' </summary>
    Public ReadOnly Property Ou_SoundPuressure As String
        Get
            Return _ou_SoundPuressureCooling & " / " & _ou_SoundPuressureHeating
        End Get
    End Property
    ''' <summary>
    ''' Adds "dBA" directly after a non-empty value with no space, so "48" becomes "48dBA". An empty
    ''' value stays empty.
    ''' </summary>
    Public ReadOnly Property Ou_SoundPuressureCool As String
        Get
            Return _ou_SoundPuressureCooling & If(_ou_SoundPuressureCooling <> "", dBAStr, "")
        End Get
    End Property
    Public ReadOnly Property Ou_SoundPuressureHeat As String
        Get
            Return _ou_SoundPuressureHeating & If(_ou_SoundPuressureHeating <> "", dBAStr, "")
        End Get
    End Property

    ''' <summary>
    ''' Builds the same cooling " / " heating pair as Ou_SoundPuressure, using the sound-power
    ''' fields.
    ''' </summary>
    Public ReadOnly Property Ou_SoundPower As String
        Get
            Return _ou_SoundPowerCooling & " / " & _ou_SoundPowerHeating
        End Get
    End Property
    ''' <summary>
    ''' Gives "" when the cooling sound-power text is empty, otherwise the text followed by "dBA".
    ''' </summary>
    Public ReadOnly Property Ou_SoundPowerCool As String
        Get
            Return _ou_SoundPowerCooling & If(_ou_SoundPowerCooling <> "", dBAStr, "")
        End Get
    End Property

    ''' <summary>
    ''' Applies the same empty check and "dBA" suffix to the heating sound-power text.
    ''' </summary>
    Public ReadOnly Property Ou_SoundPowerHeat As String
        Get
            Return _ou_SoundPowerHeating & If(_ou_SoundPowerHeating <> "", dBAStr, "")
        End Get
    End Property
#End Region
#Region "Additional"
    Public ReadOnly Property Ou_NoUnits As String
        Get
            Return _ou_NoUnits
        End Get
    End Property
    Public ReadOnly Property Ou_Series As String
        Get
            Return _ou_Series
        End Get
    End Property
#End Region
#End Region

#Region "Indoor unit"
#Region "Indoor uint~Appearance"
    Public ReadOnly Property Iu_AppearanceMainUnit As String
        Get
            Return _iu_AppearanceMainunit
        End Get
    End Property
    Public ReadOnly Property Iu_PanelModel As String
        Get
            Return _iu_PanelModel
        End Get
    End Property
    Public ReadOnly Property Iu_PanelColor As String
        Get
            Return _iu_PanelColor
        End Get
    End Property
    Public ReadOnly Property Iu_Height As Decimal
        Get
            Return _iu_Height
        End Get
    End Property
    Public ReadOnly Property Iu_Width As Decimal
        Get
            Return _iu_Width
        End Get
    End Property
    Public ReadOnly Property Iu_Depth As Decimal
        Get
            Return _iu_Depth
        End Get
    End Property

    Public ReadOnly Property PanelHeight As Decimal
        Get
            Return _panelHeight
        End Get
    End Property
    Public ReadOnly Property PanelWidth As Decimal
        Get
            Return _panelWidth
        End Get
    End Property
    Public ReadOnly Property PanelDepth As Decimal
        Get
            Return _panelDepth
        End Get
    End Property

    Public ReadOnly Property Iu_Weight As Decimal
        Get
            Return _iu_Weight
        End Get
    End Property

    Public ReadOnly Property PanelWeight As Decimal
        Get
            Return _panelWeight
        End Get
    End Property

    Public ReadOnly Property Iu_HeatExchanger As String
        Get
            Return _iu_HeatExchanger
        End Get
    End Property
#End Region
#Region "Indoor uint~Fan unit"
    Public ReadOnly Property Iu_SoundProof As String
        Get
            Return _iu_SoundProof
        End Get
    End Property

    ''' <summary>
    ''' Each non-zero airflow step is written with "/" after it. The low step is followed by ", "
    ''' instead, and the motor output is added last. For example, High 12, MidPlus 0, Mid 10,
    ''' LowPlus 0, Low 8 and motor 30 give "12/10/8, 30". Decimal.ToString follows the current
    ''' culture, so the decimal separator depends on the machine.
    ''' </summary>
    Public ReadOnly Property Iu_FanUnit As String
        Get
            Return (If(_iu_AirHigh <> 0, _iu_AirHigh.ToString & "/", "") _
                           & If(_iu_AirMidPlus <> 0, _iu_AirMidPlus.ToString & "/", "") _
                           & If(_iu_AirMid <> 0, _iu_AirMid.ToString & "/", "") _
                           & If(_iu_AirLowPlus <> 0, _iu_AirLowPlus.ToString & "/", "") _
                           & If(_iu_AirLow <> 0, _iu_AirLow.ToString & ", ", "") _
                           & If(_iu_FanMotorOutput <> 0, _iu_FanMotorOutput.ToString, ""))
        End Get
    End Property

    Public ReadOnly Property Iu_FanType As String
        Get
            Return _iu_FanType
        End Get
    End Property

    Public ReadOnly Property Iu_AirHigh As Decimal
        Get
            Return _iu_AirHigh
        End Get
    End Property

    Public ReadOnly Property Iu_AirMidPlus As Decimal
        Get
            Return _iu_AirMidPlus
        End Get
    End Property

    Public ReadOnly Property Iu_AirMid As Decimal
        Get
            Return _iu_AirMid
        End Get
    End Property

    Public ReadOnly Property Iu_AirLowPlus As Decimal
        Get
            Return _iu_AirLowPlus
        End Get
    End Property

    Public ReadOnly Property Iu_AirLow As Decimal
        Get
            Return _iu_AirLow
        End Get
    End Property

    Public ReadOnly Property Iu_FanMotorOutput As Decimal
        Get
            Return _iu_FanMotorOutput
        End Get
    End Property

    Public ReadOnly Property Iu_ExternalStaticPressureFactory As Decimal
        Get
            Return _iu_ExternalStaticPressureFactory
        End Get
    End Property

    Public ReadOnly Property Iu_ExternalStaticPressure As Decimal
        Get
            Return _iu_ExternalStaticPressure
        End Get
    End Property
    Public ReadOnly Property Iu_AirFilter As String
        Get
            Return _iu_AirFilter
        End Get
    End Property
    Public ReadOnly Property Iu_Controller As String
        Get
            Return _iu_Controller
        End Get
    End Property

    Public ReadOnly Property DrainDiameter As String
        Get
            Return _drainDiameter
        End Get
    End Property

    Public ReadOnly Property DrainLift As Decimal
        Get
            Return _drainLift
        End Get
    End Property

#End Region
#Region "Indoor"
    ''' <summary>
    ''' Joins all five raw steps even when some are empty, so High "40", MidPlus "", Mid "35",
    ''' LowPlus "" and Low "30" give "40 /  / 35 /  / 30". The dBA suffix is not added here.
    ''' </summary>
    Public ReadOnly Property Iu_SoundPressureLevel As String
        Get
            Return _iu_SoundPressureHi & " / " & _iu_SoundPressureMidPlus & " / " & _iu_SoundPressureMid & " / " & _iu_SoundPressureLowPlus & " / " & _iu_SoundPressureLow
        End Get
    End Property
    ''' <summary>
    ''' The per-step getters from here on apply the dBA rule to one value each, so an empty step
    ''' stays empty.
    ''' </summary>
    Public ReadOnly Property Iu_SoundPressureHi As String
        Get
            Return _iu_SoundPressureHi & If(_iu_SoundPressureHi <> "", dBAStr, "")
        End Get
    End Property
    Public ReadOnly Property Iu_SoundPressureMidPlus As String
        Get
            Return _iu_SoundPressureMidPlus & If(_iu_SoundPressureMidPlus <> "", dBAStr, "")
        End Get
    End Property
    Public ReadOnly Property Iu_SoundPressureMid As String
        Get
            Return _iu_SoundPressureMid & If(_iu_SoundPressureMid <> "", dBAStr, "")
        End Get
    End Property
    Public ReadOnly Property Iu_SoundPressureLowPlus As String
        Get
            Return _iu_SoundPressureLowPlus & If(_iu_SoundPressureLowPlus <> "", dBAStr, "")
        End Get
    End Property
    Public ReadOnly Property Iu_SoundPressureLow As String
        Get
            Return _iu_SoundPressureLow & If(_iu_SoundPressureLow <> "", dBAStr, "")
        End Get
    End Property
    ''' <summary>
    ''' Same five-part join as Iu_SoundPressureLevel, using the sound-power fields, with empty steps
    ''' kept as blank slots.
    ''' </summary>
    Public ReadOnly Property Iu_SoundPowerLevel As String
        Get
            Return _iu_SoundPowerHi & " / " & _iu_SoundPowerMidPlus & " / " & _iu_SoundPowerMid & " / " & _iu_SoundPowerLowPlus & " / " & _iu_SoundPowerLow
        End Get
    End Property
    ''' <summary>
    ''' For example, a raw high-step sound power of "52" is returned as "52dBA".
    ''' </summary>
    Public ReadOnly Property Iu_SoundPowerHi As String
        Get
            Return _iu_SoundPowerHi & If(_iu_SoundPowerHi <> "", dBAStr, "")
        End Get
    End Property
    Public ReadOnly Property Iu_SoundPowerMidPlus As String
        Get
            Return _iu_SoundPowerMidPlus & If(_iu_SoundPowerMidPlus <> "", dBAStr, "")
        End Get
    End Property
    Public ReadOnly Property Iu_SoundPowerMid As String
        Get
            Return _iu_SoundPowerMid & If(_iu_SoundPowerMid <> "", dBAStr, "")
        End Get
    End Property
    Public ReadOnly Property Iu_SoundPowerLowPlus As String
        Get
            Return _iu_SoundPowerLowPlus & If(_iu_SoundPowerLowPlus <> "", dBAStr, "")
        End Get
    End Property
    ''' <summary>
    ''' The last per-step getter, following the same rule as the others.
    ''' </summary>
    Public ReadOnly Property Iu_SoundPowerLow As String
        Get
            Return _iu_SoundPowerLow & If(_iu_SoundPowerLow <> "", dBAStr, "")
        End Get
    End Property
#End Region
#Region "Additional"
    Public ReadOnly Property Iu_Series As String
        Get
            Return _iu_Series
        End Get
    End Property
#End Region

#End Region

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Only passes the owner collection and the key to the base class. Every specification field
    ''' keeps its declared default until ReadFieldXML runs.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As FixedLCunit_Properties, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

#End Region

#Region "Functions"

    ''' <summary>
    ''' Reads each column of the given row through the FixedDatas helpers by column name, passing ""
    ''' or 0 as the fallback for each field. The table is passed with the row, and its reference is
    ''' not reassigned here. The reads are independent of each other, so their order does not
    ''' matter. The owning collection calls this once per row, in ascending integer-key order.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As System.Data.DataTable, ByVal dr As Data.DataRow)
        ' Column names often differ from field names, so a renamed column in the data must be
        ' changed in the matching string here.
        _lcDetailKey = FixedDatas.ReadFixedDataInteger(dt, dr, "DetailKey", 0)
        _systemUnitType = FixedDatas.ReadFixedDataString(dt, dr, "UnitType", "")
        _startingCurrent = FixedDatas.ReadFixedDataString(dt, dr, "StartingCurrent", "")

        _ou_Description = FixedDatas.ReadFixedDataString(dt, dr, "Ou_Description", "")
        ' The region code column carries no "Ou_" prefix even though it fills an outdoor field.
        _ou_RegionCode = FixedDatas.ReadFixedDataString(dt, dr, "RegionCode", "")
        ' The packing columns use the short form "Pack", for example "Ou_PackDepth" fills
        ' _ou_PackingDepth.
        _ou_PackingDepth = FixedDatas.ReadFixedDataDecimal(dt, dr, "Ou_PackDepth", 0D)
        _ou_PackingWidth = FixedDatas.ReadFixedDataDecimal(dt, dr, "Ou_PackWidth", 0D)
        _ou_PackingHeight = FixedDatas.ReadFixedDataDecimal(dt, dr, "Ou_PackHeight", 0D)
        _ou_UnitDepth = FixedDatas.ReadFixedDataDecimal(dt, dr, "Ou_UnitDepth", 0D)
        _ou_UnitWidth = FixedDatas.ReadFixedDataDecimal(dt, dr, "Ou_UnitWidth", 0D)
        _ou_UnitHeight = FixedDatas.ReadFixedDataDecimal(dt, dr, "Ou_UnitHeight", 0D)
        _ou_WeightPacking = FixedDatas.ReadFixedDataDecimal(dt, dr, "Ou_WeightPack", 0D)
        _ou_WeightUnit = FixedDatas.ReadFixedDataDecimal(dt, dr, "Ou_WeightUnit", 0D)
        _ou_Color = FixedDatas.ReadFixedDataString(dt, dr, "Ou_Color", "")
        _ou_CompressorType = FixedDatas.ReadFixedDataString(dt, dr, "Ou_CompressorType", "")
        _ou_CompressorMotor = FixedDatas.ReadFixedDataString(dt, dr, "Ou_CompressorMotor", "")
        _ou_FanType = FixedDatas.ReadFixedDataString(dt, dr, "Ou_FanType", "")
        _ou_FanMotor = FixedDatas.ReadFixedDataString(dt, dr, "Ou_FanMotor", "")
        _ou_FanAir = FixedDatas.ReadFixedDataDecimal(dt, dr, "Ou_FanAir", 0D)
        ' "Ou_HeatEx" fills the heat-exchanger field, and "Ou_HPSwitch" on the next line fills
        ' _highPressureSwitch.
        _ou_HeatExchanger = FixedDatas.ReadFixedDataString(dt, dr, "Ou_HeatEx", "")
        _highPressureSwitch = FixedDatas.ReadFixedDataString(dt, dr, "Ou_HPSwitch", "")
        ' The two wiring columns have no "Ou_" prefix.
        _ou_WiringUpto1000 = FixedDatas.ReadFixedDataString(dt, dr, "Wire_Up1000", "")
        _ou_WiringUpto2000 = FixedDatas.ReadFixedDataString(dt, dr, "Wire_Up2000", "")
        _ou_GasConnection = FixedDatas.ReadFixedDataString(dt, dr, "Ou_GasConnect", "")
        _ou_LiquidConnection = FixedDatas.ReadFixedDataString(dt, dr, "Ou_LiquidConnect", "")

        ' The column names here are spelled "Pressure", while the fields keep the spelling
        ' "Puressure".
        _ou_SoundPuressureCooling = FixedDatas.ReadFixedDataString(dt, dr, "Ou_SoundPressureCool", "")
        _ou_SoundPuressureHeating = FixedDatas.ReadFixedDataString(dt, dr, "Ou_SoundPressureHeat", "")
        _ou_SoundPowerCooling = FixedDatas.ReadFixedDataString(dt, dr, "Ou_SoundPowerCool", "")
        _ou_SoundPowerHeating = FixedDatas.ReadFixedDataString(dt, dr, "Ou_SoundPowerHeat", "")
#Region "Additional"
        ' "Ou_NoUnits" is read as text, so any numeric meaning is left to the caller.
        _ou_NoUnits = FixedDatas.ReadFixedDataString(dt, dr, "Ou_NoUnits", "")
        _ou_Series = FixedDatas.ReadFixedDataString(dt, dr, "Ou_Series", "")
#End Region


        ' Indoor-unit reads start here and use the "Iu_" prefix, except for the panel, drain,
        ' filter and controller columns.
        _iu_AppearanceMainunit = FixedDatas.ReadFixedDataString(dt, dr, "Iu_AppearanceMainUnit", "")
        _iu_PanelModel = FixedDatas.ReadFixedDataString(dt, dr, "Iu_PanelModel", "")
        _iu_PanelColor = FixedDatas.ReadFixedDataString(dt, dr, "Iu_PanelColor", "")
        _iu_Height = FixedDatas.ReadFixedDataDecimal(dt, dr, "Iu_Height", 0D)
        _iu_Width = FixedDatas.ReadFixedDataDecimal(dt, dr, "Iu_Width", 0D)
        _iu_Depth = FixedDatas.ReadFixedDataDecimal(dt, dr, "Iu_Depth", 0D)
        ' Panel dimensions come from unprefixed "Panel…" columns and are kept separate from the
        ' indoor body dimensions above.
        _panelHeight = FixedDatas.ReadFixedDataDecimal(dt, dr, "PanelHeight", 0D)
        _panelWidth = FixedDatas.ReadFixedDataDecimal(dt, dr, "PanelWidth", 0D)
        _panelDepth = FixedDatas.ReadFixedDataDecimal(dt, dr, "PanelDepth", 0D)
        _iu_Weight = FixedDatas.ReadFixedDataDecimal(dt, dr, "Iu_Weight", 0D)
        _panelWeight = FixedDatas.ReadFixedDataDecimal(dt, dr, "PanelWeight", 0D)
        _iu_HeatExchanger = FixedDatas.ReadFixedDataString(dt, dr, "Iu_HeatEx", "")
        ' The sound-proof value is read from "Iu_SoundProofMaterial".
        _iu_SoundProof = FixedDatas.ReadFixedDataString(dt, dr, "Iu_SoundProofMaterial", "")
        _iu_FanType = FixedDatas.ReadFixedDataString(dt, dr, "Iu_FanType", "")

        ' The suffixes H, MH, M, ML and L fill the High, MidPlus, Mid, LowPlus and Low airflow
        ' fields in that order, and Iu_FanUnit reads them in the same order.
        _iu_AirHigh = FixedDatas.ReadFixedDataDecimal(dt, dr, "Iu_AirH", 0D)
        _iu_AirMidPlus = FixedDatas.ReadFixedDataDecimal(dt, dr, "Iu_AirMH", 0D)
        _iu_AirMid = FixedDatas.ReadFixedDataDecimal(dt, dr, "Iu_AirM", 0D)
        _iu_AirLowPlus = FixedDatas.ReadFixedDataDecimal(dt, dr, "Iu_AirML", 0D)
        _iu_AirLow = FixedDatas.ReadFixedDataDecimal(dt, dr, "Iu_AirL", 0D)
        ' "Iu_Motor" fills the motor output that Iu_FanUnit places after the comma.
        _iu_FanMotorOutput = FixedDatas.ReadFixedDataDecimal(dt, dr, "Iu_Motor", 0D)
        ' Two separate static-pressure values are read: "Iu_PressureFactory" and "Iu_Pressure".
        _iu_ExternalStaticPressureFactory = FixedDatas.ReadFixedDataDecimal(dt, dr, "Iu_PressureFactory", 0D)
        _iu_ExternalStaticPressure = FixedDatas.ReadFixedDataDecimal(dt, dr, "Iu_Pressure", 0D)
        ' This column name contains a space, "Air Filter", and has to match the data exactly.
        ' "Controller" on the next line has no prefix.
        _iu_AirFilter = FixedDatas.ReadFixedDataString(dt, dr, "Air Filter", "")
        _iu_Controller = FixedDatas.ReadFixedDataString(dt, dr, "Controller", "")

        ' The drain diameter is kept as text, while the drain lift is read as a Decimal.
        _drainDiameter = FixedDatas.ReadFixedDataString(dt, dr, "DrainDiameter", "")
        _drainLift = FixedDatas.ReadFixedDataDecimal(dt, dr, "DrainLift", 0D)

        ' The sound-pressure columns use the same H, MH, M, ML and L suffixes as the airflow
        ' columns.
        _iu_SoundPressureHi = FixedDatas.ReadFixedDataString(dt, dr, "Iu_SoundPressureH", "")
        _iu_SoundPressureMidPlus = FixedDatas.ReadFixedDataString(dt, dr, "Iu_SoundPressureMH", "")
        _iu_SoundPressureMid = FixedDatas.ReadFixedDataString(dt, dr, "Iu_SoundPressureM", "")
        _iu_SoundPressureLowPlus = FixedDatas.ReadFixedDataString(dt, dr, "Iu_SoundPressureML", "")
        _iu_SoundPressureLow = FixedDatas.ReadFixedDataString(dt, dr, "Iu_SoundPressureL", "")
        ' The sound-power columns follow the same suffix mapping, and their getters add "dBA" to
        ' non-empty values.
        _iu_SoundPowerHi = FixedDatas.ReadFixedDataString(dt, dr, "Iu_SoundPowerH", "")
        _iu_SoundPowerMidPlus = FixedDatas.ReadFixedDataString(dt, dr, "Iu_SoundPowerMH", "")
        _iu_SoundPowerMid = FixedDatas.ReadFixedDataString(dt, dr, "Iu_SoundPowerM", "")
        _iu_SoundPowerLowPlus = FixedDatas.ReadFixedDataString(dt, dr, "Iu_SoundPowerML", "")
        _iu_SoundPowerLow = FixedDatas.ReadFixedDataString(dt, dr, "Iu_SoundPowerL", "")
#Region "Additional"
        ' Read last. The indoor series is stored apart from the outdoor series read above.
        _iu_Series = FixedDatas.ReadFixedDataString(dt, dr, "Iu_Series", "")
#End Region
    End Sub

#End Region

End Class
