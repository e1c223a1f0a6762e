''' <summary>
''' Holds one indoor-unit specification row, keyed by an integer, as read-only text values plus
''' decimal height, width and depth. ReadFieldXML fills every field from a DataRow through
''' FixedDatas.ReadFixedDataString and then derives the three decimals from the text it has just
''' stored. ReLinkRelation is a separate later step that turns IndoorUnitKey into a FixedIndoorUnit
''' from FixedDatas.IndoorUnits, so it gives a result only once that collection holds the unit. In
''' debug builds most text getters halt on an empty value; the key, decimal, unit and four Plus
''' pressure and power getters have no such check.
''' </summary>
<Serializable()>
Public Class FixedIndoorUnitProperty
    Inherits DataFixedKeyObjectItemBase(Of FixedIndoorUnitProperties, Integer, FixedIndoorUnitProperty)


    ''' <summary>
    ''' Key into FixedDatas.IndoorUnits. It stays 0 until ReadFieldXML parses it, and ReLinkRelation
    ''' uses it to find the unit.
    ''' </summary>
    Private _indoorUnitKey As Integer = 0
    ''' <summary>
    ''' Every text field starts as String.Empty, so any checked getter called before ReadFieldXML
    ''' has filled it halts in a debug build.
    ''' </summary>
    Private _powerSupply As String = String.Empty
    Private _runningCurrent As String = String.Empty
    Private _powerConsumption As String = String.Empty
    Private _startingCurrent As String = String.Empty
    Private _appearance As String = String.Empty
    Private _appearanceMainUnit As String = String.Empty
    Private _ceilingPanelColor As String = String.Empty
    Private _outerDimensions As String = String.Empty
    ''' <summary>
    ''' Height, width and depth are kept as the text read from the row; their numeric forms are held
    ''' in the three Decimal fields below.
    ''' </summary>
    Private _height As String = String.Empty
    Private _width As String = String.Empty
    Private _depth As String = String.Empty
    ''' <summary>
    ''' Numeric forms of _height, _width and _depth. They are written only inside ReadFieldXML,
    ''' after the text, and hold 0 until then.
    ''' </summary>
    Private _heightDecimal As Decimal = New Decimal
    Private _widthDecimal As Decimal = New Decimal
    Private _depthDecimal As Decimal = New Decimal
    Private _ceilingPanelHeight As String = String.Empty
    ''' <summary>
    ''' The field, the property and the column string in ReadFieldXML all use the spelling Witdh;
    ''' the column string has to keep that spelling to match the data's column name.
    ''' </summary>
    Private _ceilingPanelWitdh As String = String.Empty
    Private _ceilingPanelDepth As String = String.Empty
    Private _totalWeight As String = String.Empty
    Private _totalWeightMainUnit As String = String.Empty
    Private _ceilingPanel As String = String.Empty
    Private _heatExchanger As String = String.Empty
    Private _soundproofHeatInsulatingMaterial As String = String.Empty
    Private _fanUnit As String = String.Empty
    Private _fanType As String = String.Empty
    Private _airflowHigh As String = String.Empty
    Private _airflowMediumPlus As String = String.Empty
    Private _airflowMedium As String = String.Empty
    Private _airflowLowPlus As String = String.Empty
    Private _airflowLow As String = String.Empty
    Private _motorOutputW As String = String.Empty
    Private _externalStaticPressureFactoryPa As String = String.Empty
    Private _externalStaticPressurePa As String = String.Empty
    Private _airFlowLimit As String = String.Empty
    Private _airFilter As String = String.Empty
    Private _controller As String = String.Empty
    Private _piping As String = String.Empty
    Private _drainDiameter As String = String.Empty
    Private _drainLift As String = String.Empty
    Private _refrigerant As String = String.Empty
    Private _soundPressureLevel As String = String.Empty
    Private _pressureMedium As String = String.Empty
    Private _pressureLow As String = String.Empty
    Private _soundPowerLevel As String = String.Empty
    Private _powerMedium As String = String.Empty
    Private _powerLow As String = String.Empty
    Private _series As String = String.Empty
    Private _limits As String = String.Empty
    Private _maxThisTypeCount As String = String.Empty
    Private _minCapacityRatio As String = String.Empty
    Private _maxCapacityRatio As String = String.Empty
    Private _maxPercentOutdoor As String = String.Empty
    Private _minPercentOtherIndoor As String = String.Empty
    Private _maxHeightDifThisType As String = String.Empty
    Private _hotWater As String = String.Empty
    Private _hotWaterFlowRate As String = String.Empty
    Private _hotWaterFilter As String = String.Empty
    Private _hotWaterPIpeInlet As String = String.Empty
    Private _hotWaterPIpeOutlet As String = String.Empty

    ''' <summary>
    ''' These four are Protected, unlike the rest, so a derived class can assign them. Their getters
    ''' skip the debug empty check, so a blank plus-step value passes silently.
    ''' </summary>
    Protected _pressureMediumPlus As String = ""    '中+風量/静圧
    Protected _pressureLowPlus As String = ""      '低+風量/静圧
    Protected _powerMediumPlus As String = ""       '中＋消費電力
    Protected _powerLowPlus As String = ""         '低＋消費電力
    ''' <summary>
    ''' The linked indoor unit. It stays Nothing until ReLinkRelation finds _indoorUnitKey in
    ''' FixedDatas.IndoorUnits, and it stays Nothing when the key is absent.
    ''' </summary>
    Private _indoorUnit As FixedIndoorUnit = Nothing

#Region "Public Property"
#Region "ReadOnly"
    ''' <summary>
    ''' Returns the raw key even when no unit was linked; check IndoorUnit to learn whether the key
    ''' resolved.
    ''' </summary>
    Public ReadOnly Property IndoorUnitKey As Integer
        Get
            Return Me._indoorUnitKey
        End Get
    End Property
    ''' <summary>
    ''' Electrical values such as PowerSupply, RunningCurrent and StartingCurrent are handed out as
    ''' the row's text without parsing; the getter adds only the debug-build empty check.
    ''' </summary>
    Public ReadOnly Property PowerSupply As String
        Get
#If DEBUG Then
            ' Under VB string comparison Nothing equals the empty string, so this Stop fires for
            ' both and breaks into the debugger whenever the column was blank or ReadFieldXML has
            ' not run yet. The check is compiled out of release builds, which just return the
            ' empty text.
            If Me._powerSupply = Nothing Then Stop
#End If
            Return Me._powerSupply
        End Get
    End Property
    Public ReadOnly Property RunningCurrent As String
        Get
#If DEBUG Then
            If Me._runningCurrent = Nothing Then Stop
#End If
            Return Me._runningCurrent
        End Get
    End Property
    Public ReadOnly Property PowerConsumption As String
        Get
#If DEBUG Then
            If Me._powerConsumption = Nothing Then Stop
#End If
            Return Me._powerConsumption
        End Get
    End Property
    Public ReadOnly Property StartingCurrent As String
        Get
#If DEBUG Then
            If Me._startingCurrent = Nothing Then Stop
#End If
            Return Me._startingCurrent
        End Get
    End Property
    Public ReadOnly Property Appearance As String
        Get
#If DEBUG Then
            If Me._appearance = Nothing Then Stop
#End If
            Return Me._appearance
        End Get
    End Property
    Public ReadOnly Property AppearanceMainUnit As String
        Get
#If DEBUG Then
            If Me._appearanceMainUnit = Nothing Then Stop
#End If
            Return Me._appearanceMainUnit
        End Get
    End Property
    Public ReadOnly Property CeilingPanelColor As String
        Get
#If DEBUG Then
            If Me._ceilingPanelColor = Nothing Then Stop
#End If
            Return Me._ceilingPanelColor
        End Get
    End Property
    ''' <summary>
    ''' OuterDimensions is read from its own column, separate from Height, Width and Depth. Nothing
    ''' here keeps them consistent, so a change to one in the data does not reach the others.
    ''' </summary>
    Public ReadOnly Property OuterDimensions As String
        Get
#If DEBUG Then
            If Me._outerDimensions = Nothing Then Stop
#End If
            Return Me._outerDimensions
        End Get
    End Property
    ''' <summary>
    ''' For arithmetic use HeightDecimal. It is derived from this text in ReadFieldXML, and both
    ''' fields are written only there, so they never drift apart.
    ''' </summary>
    Public ReadOnly Property Height As String
        Get
#If DEBUG Then
            If Me._height = Nothing Then Stop
#End If
            Return Me._height
        End Get
    End Property
    Public ReadOnly Property Width As String
        Get
#If DEBUG Then
            If Me._width = Nothing Then Stop
#End If
            Return Me._width
        End Get
    End Property
    Public ReadOnly Property Depth As String
        Get
#If DEBUG Then
            If Me._depth = Nothing Then Stop
#End If
            Return Me._depth
        End Get
    End Property
    ''' <summary>
    ''' The Decimal getters have no debug check, so an item that was never read returns 0 here
    ''' without halting.
    ''' </summary>
    Public ReadOnly Property HeightDecimal As Decimal
        Get
            Return Me._heightDecimal
        End Get
    End Property
    Public ReadOnly Property WidthDecimal As Decimal
        Get
            Return Me._widthDecimal
        End Get
    End Property
    Public ReadOnly Property DepthDecimal As Decimal
        Get
            Return Me._depthDecimal
        End Get
    End Property
    Public ReadOnly Property CeilingPanelHeight As String
        Get
#If DEBUG Then
            If Me._ceilingPanelHeight = Nothing Then Stop
#End If
            Return Me._ceilingPanelHeight
        End Get
    End Property
    Public ReadOnly Property CeilingPanelWitdh As String
        Get
#If DEBUG Then
            If Me._ceilingPanelWitdh = Nothing Then Stop
#End If
            Return Me._ceilingPanelWitdh
        End Get
    End Property
    Public ReadOnly Property CeilingPanelDepth As String
        Get
#If DEBUG Then
            If Me._ceilingPanelDepth = Nothing Then Stop
#End If
            Return Me._ceilingPanelDepth
        End Get
    End Property
    ''' <summary>
    ''' TotalWeight and TotalWeightMainUnit come from distinct columns, as do Appearance and
    ''' AppearanceMainUnit; neither value is derived from the other.
    ''' </summary>
    Public ReadOnly Property TotalWeight As String
        Get
#If DEBUG Then
            If Me._totalWeight = Nothing Then Stop
#End If
            Return Me._totalWeight
        End Get
    End Property
    Public ReadOnly Property TotalWeightMainUnit As String
        Get
#If DEBUG Then
            If Me._totalWeightMainUnit = Nothing Then Stop
#End If
            Return Me._totalWeightMainUnit
        End Get
    End Property
    Public ReadOnly Property CeilingPanel As String
        Get
#If DEBUG Then
            If Me._ceilingPanel = Nothing Then Stop
#End If
            Return Me._ceilingPanel
        End Get
    End Property
    Public ReadOnly Property HeatExchanger As String
        Get
#If DEBUG Then
            If Me._heatExchanger = Nothing Then Stop
#End If
            Return Me._heatExchanger
        End Get
    End Property
    Public ReadOnly Property SoundproofHeatInsulatingMaterial As String
        Get
#If DEBUG Then
            If Me._soundproofHeatInsulatingMaterial = Nothing Then Stop
#End If
            Return Me._soundproofHeatInsulatingMaterial
        End Get
    End Property
    Public ReadOnly Property FanUnit As String
        Get
#If DEBUG Then
            If Me._fanUnit = Nothing Then Stop
#End If
            Return Me._fanUnit
        End Get
    End Property
    Public ReadOnly Property FanType As String
        Get
#If DEBUG Then
            If Me._fanType = Nothing Then Stop
#End If
            Return Me._fanType
        End Get
    End Property
    ''' <summary>
    ''' Airflow runs in five steps: High, MediumPlus, Medium, LowPlus, Low. Unlike
    ''' PressureMediumPlus and PressureLowPlus, both Plus airflow getters keep the debug empty
    ''' check, so a blank plus-step airflow still halts a debug session.
    ''' </summary>
    Public ReadOnly Property AirflowHigh As String
        Get
#If DEBUG Then
            If Me._airflowHigh = Nothing Then Stop
#End If
            Return Me._airflowHigh
        End Get
    End Property
    Public ReadOnly Property AirflowMediumPlus As String
        Get
#If DEBUG Then
            If Me._airflowMediumPlus = Nothing Then Stop
#End If
            Return Me._airflowMediumPlus
        End Get
    End Property
    Public ReadOnly Property AirflowMedium As String
        Get
#If DEBUG Then
            If Me._airflowMedium = Nothing Then Stop
#End If
            Return Me._airflowMedium
        End Get
    End Property
    Public ReadOnly Property AirflowLowPlus As String
        Get
#If DEBUG Then
            If Me._airflowLowPlus = Nothing Then Stop
#End If
            Return Me._airflowLowPlus
        End Get
    End Property
    Public ReadOnly Property AirflowLow As String
        Get
#If DEBUG Then
            If Me._airflowLow = Nothing Then Stop
#End If
            Return Me._airflowLow
        End Get
    End Property
    Public ReadOnly Property MotorOutputW As String
        Get
#If DEBUG Then
            If Me._motorOutputW = Nothing Then Stop
#End If
            Return Me._motorOutputW
        End Get
    End Property
    ''' <summary>
    ''' The factory and the general external static pressure are two separate columns, both kept as
    ''' unparsed text; unlike the dimensions, they get no numeric conversion.
    ''' </summary>
    Public ReadOnly Property ExternalStaticPressureFactoryPa As String
        Get
#If DEBUG Then
            If Me._externalStaticPressureFactoryPa = Nothing Then Stop
#End If
            Return Me._externalStaticPressureFactoryPa
        End Get
    End Property
    Public ReadOnly Property ExternalStaticPressurePa As String
        Get
#If DEBUG Then
            If Me._externalStaticPressurePa = Nothing Then Stop
#End If
            Return Me._externalStaticPressurePa
        End Get
    End Property
    Public ReadOnly Property AirFlowLimit As String
        Get
#If DEBUG Then
            If Me._airFlowLimit = Nothing Then Stop
#End If
            Return Me._airFlowLimit
        End Get
    End Property
    Public ReadOnly Property AirFilter As String
        Get
#If DEBUG Then
            If Me._airFilter = Nothing Then Stop
#End If
            Return Me._airFilter
        End Get
    End Property
    Public ReadOnly Property Controller As String
        Get
#If DEBUG Then
            If Me._controller = Nothing Then Stop
#End If
            Return Me._controller
        End Get
    End Property
    Public ReadOnly Property Piping As String
        Get
#If DEBUG Then
            If Me._piping = Nothing Then Stop
#End If
            Return Me._piping
        End Get
    End Property
    Public ReadOnly Property DrainDiameter As String
        Get
#If DEBUG Then
            If Me._drainDiameter = Nothing Then Stop
#End If
            Return Me._drainDiameter
        End Get
    End Property
    Public ReadOnly Property DrainLift As String
        Get
#If DEBUG Then
            If Me._drainLift = Nothing Then Stop
#End If
            Return Me._drainLift
        End Get
    End Property
    Public ReadOnly Property Refrigerant As String
        Get
#If DEBUG Then
            If Me._refrigerant = Nothing Then Stop
#End If
            Return Me._refrigerant
        End Get
    End Property
    ''' <summary>
    ''' SoundPressureLevel and SoundPowerLevel are single text values; the per-step figures are in
    ''' the Pressure and Power getters that follow.
    ''' </summary>
    Public ReadOnly Property SoundPressureLevel As String
        Get
#If DEBUG Then
            If Me._soundPressureLevel = Nothing Then Stop
#End If
            Return Me._soundPressureLevel
        End Get
    End Property
    ''' <summary>
    ''' Returns the Protected _pressureMediumPlus with no debug check, so unlike PressureMedium it
    ''' quietly returns an empty string when the column was blank.
    ''' </summary>
    Public ReadOnly Property PressureMediumPlus As String
        Get
            Return Me._pressureMediumPlus
        End Get
    End Property
    Public ReadOnly Property PressureMedium As String
        Get
#If DEBUG Then
            If Me._pressureMedium = Nothing Then Stop
#End If
            Return Me._pressureMedium
        End Get
    End Property
    Public ReadOnly Property PressureLowPlus As String
        Get
            Return Me._pressureLowPlus
        End Get
    End Property
    Public ReadOnly Property PressureLow As String
        Get
#If DEBUG Then
            If Me._pressureLow = Nothing Then Stop
#End If
            Return Me._pressureLow
        End Get
    End Property
    Public ReadOnly Property SoundPowerLevel As String
        Get
#If DEBUG Then
            If Me._soundPowerLevel = Nothing Then Stop
#End If
            Return Me._soundPowerLevel
        End Get
    End Property
    ''' <summary>
    ''' PowerMediumPlus and PowerLowPlus follow the same unchecked pattern as the Plus pressure
    ''' getters, while PowerMedium and PowerLow keep the check.
    ''' </summary>
    Public ReadOnly Property PowerMediumPlus As String
        Get
            Return Me._powerMediumPlus
        End Get
    End Property
    Public ReadOnly Property PowerMedium As String
        Get
#If DEBUG Then
            If Me._powerMedium = Nothing Then Stop
#End If
            Return Me._powerMedium
        End Get
    End Property
    Public ReadOnly Property PowerLowPlus As String
        Get
            Return Me._powerLowPlus
        End Get
    End Property
    Public ReadOnly Property PowerLow As String
        Get
#If DEBUG Then
            If Me._powerLow = Nothing Then Stop
#End If
            Return Me._powerLow
        End Get
    End Property
    Public ReadOnly Property Series As String
        Get
#If DEBUG Then
            If Me._series = Nothing Then Stop
#End If
            Return Me._series
        End Get
    End Property
    Public ReadOnly Property Limits As String
        Get
#If DEBUG Then
            If Me._limits = Nothing Then Stop
#End If
            Return Me._limits
        End Get
    End Property
    ''' <summary>
    ''' The limit values, the maximum count, the capacity ratios, the percentages and the height
    ''' difference, are kept as text; nothing here parses them, so a caller that compares them must
    ''' convert them itself.
    ''' </summary>
    Public ReadOnly Property MaxThisTypeCount As String
        Get
#If DEBUG Then
            If Me._maxThisTypeCount = Nothing Then Stop
#End If
            Return Me._maxThisTypeCount
        End Get
    End Property
    Public ReadOnly Property MinCapacityRatio As String
        Get
#If DEBUG Then
            If Me._minCapacityRatio = Nothing Then Stop
#End If
            Return Me._minCapacityRatio
        End Get
    End Property
    Public ReadOnly Property MaxCapacityRatio As String
        Get
#If DEBUG Then
            If Me._maxCapacityRatio = Nothing Then Stop
#End If
            Return Me._maxCapacityRatio
        End Get
    End Property
    Public ReadOnly Property MaxPercentOutdoor As String
        Get
#If DEBUG Then
            If Me._maxPercentOutdoor = Nothing Then Stop
#End If
            Return Me._maxPercentOutdoor
        End Get
    End Property
    Public ReadOnly Property MinPercentOtherIndoor As String
        Get
#If DEBUG Then
            If Me._minPercentOtherIndoor = Nothing Then Stop
#End If
            Return Me._minPercentOtherIndoor
        End Get
    End Property
    Public ReadOnly Property MaxHeightDifThisType As String
        Get
#If DEBUG Then
            If Me._maxHeightDifThisType = Nothing Then Stop
#End If
            Return Me._maxHeightDifThisType
        End Get
    End Property
    ''' <summary>
    ''' The five hot-water values are plain text columns. HotWaterPIpeInlet and HotWaterPIpeOutlet
    ''' keep the PIpe capitalisation in the field, the property and the column string, and the
    ''' column string has to match the data.
    ''' </summary>
    Public ReadOnly Property HotWater As String
        Get
#If DEBUG Then
            If Me._hotWater = Nothing Then Stop
#End If
            Return Me._hotWater
        End Get
    End Property
    Public ReadOnly Property HotWaterFlowRate As String
        Get
#If DEBUG Then
            If Me._hotWaterFlowRate = Nothing Then Stop
#End If
            Return Me._hotWaterFlowRate
        End Get
    End Property
    Public ReadOnly Property HotWaterFilter As String
        Get
#If DEBUG Then
            If Me._hotWaterFilter = Nothing Then Stop
#End If
            Return Me._hotWaterFilter
        End Get
    End Property
    Public ReadOnly Property HotWaterPIpeInlet As String
        Get
#If DEBUG Then
            If Me._hotWaterPIpeInlet = Nothing Then Stop
#End If
            Return Me._hotWaterPIpeInlet
        End Get
    End Property
    Public ReadOnly Property HotWaterPIpeOutlet As String
        Get
#If DEBUG Then
            If Me._hotWaterPIpeOutlet = Nothing Then Stop
#End If
            Return Me._hotWaterPIpeOutlet
        End Get
    End Property
    ''' <summary>
    ''' Nothing until ReLinkRelation has run and found the key, so a caller must test for Nothing
    ''' before using it.
    ''' </summary>
    Public ReadOnly Property IndoorUnit As FixedIndoorUnit
        Get
            Return Me._indoorUnit
        End Get
    End Property
#End Region
#End Region

    ''' <summary>
    ''' Passes only the owner collection and the key to the base class; every data field keeps its
    ''' default until ReadFieldXML is called on the new item.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As FixedIndoorUnitProperties, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' Copies one row into the fields, fetching each column by name with an empty string as the
    ''' fallback argument. Apart from the three decimal conversions, the order of these plain copies
    ''' does not matter.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)

        ' CInt throws InvalidCastException on blank or non-numeric text, so a row with a blank
        ' IndoorUnitKey throws out of the collection constructor; "3" becomes 3. CInt rounds
        ' fractional text to the nearest even number, so "2.5" gives 2.
        Me._indoorUnitKey = CInt(FixedDatas.ReadFixedDataString(dt, dr, "IndoorUnitKey", ""))
        Me._powerSupply = FixedDatas.ReadFixedDataString(dt, dr, "PowerSupply", "")
        Me._runningCurrent = FixedDatas.ReadFixedDataString(dt, dr, "RunningCurrent", "")
        Me._powerConsumption = FixedDatas.ReadFixedDataString(dt, dr, "PowerConsumption", "")
        Me._startingCurrent = FixedDatas.ReadFixedDataString(dt, dr, "StartingCurrent", "")
        Me._appearance = FixedDatas.ReadFixedDataString(dt, dr, "Appearance", "")
        Me._appearanceMainUnit = FixedDatas.ReadFixedDataString(dt, dr, "AppearanceMainUnit", "")
        Me._ceilingPanelColor = FixedDatas.ReadFixedDataString(dt, dr, "CeilingPanelColor", "")
        Me._outerDimensions = FixedDatas.ReadFixedDataString(dt, dr, "OuterDimensions", "")
        Me._height = FixedDatas.ReadFixedDataString(dt, dr, "Height", "")
        Me._width = FixedDatas.ReadFixedDataString(dt, dr, "Width", "")
        Me._depth = FixedDatas.ReadFixedDataString(dt, dr, "Depth", "")
        ' These three lines must come after Height, Width and Depth are read, because they convert
        ' the fields just stored; placed earlier they would convert the initial empty strings.
        Me._heightDecimal = TextTools.GetDecimalText(_height)
        Me._widthDecimal = TextTools.GetDecimalText(_width)
        Me._depthDecimal = TextTools.GetDecimalText(_depth)
        Me._ceilingPanelHeight = FixedDatas.ReadFixedDataString(dt, dr, "CeilingPanelHeight", "")
        Me._ceilingPanelWitdh = FixedDatas.ReadFixedDataString(dt, dr, "CeilingPanelWitdh", "")
        Me._ceilingPanelDepth = FixedDatas.ReadFixedDataString(dt, dr, "CeilingPanelDepth", "")
        Me._totalWeight = FixedDatas.ReadFixedDataString(dt, dr, "TotalWeight", "")
        Me._totalWeightMainUnit = FixedDatas.ReadFixedDataString(dt, dr, "TotalWeightMainUnit", "")
        Me._ceilingPanel = FixedDatas.ReadFixedDataString(dt, dr, "CeilingPanel", "")
        Me._heatExchanger = FixedDatas.ReadFixedDataString(dt, dr, "HeatExchanger", "")
        Me._soundproofHeatInsulatingMaterial = FixedDatas.ReadFixedDataString(dt, dr, "SoundproofHeatInsulatingMaterial", "")
        Me._fanUnit = FixedDatas.ReadFixedDataString(dt, dr, "FanUnit", "")
        Me._fanType = FixedDatas.ReadFixedDataString(dt, dr, "FanType", "")
        Me._airflowHigh = FixedDatas.ReadFixedDataString(dt, dr, "AirflowHigh", "")
        Me._airflowMediumPlus = FixedDatas.ReadFixedDataString(dt, dr, "AirflowMediumPlus", "")
        Me._airflowMedium = FixedDatas.ReadFixedDataString(dt, dr, "AirflowMedium", "")
        Me._airflowLowPlus = FixedDatas.ReadFixedDataString(dt, dr, "AirflowLowPlus", "")
        Me._airflowLow = FixedDatas.ReadFixedDataString(dt, dr, "AirflowLow", "")
        Me._motorOutputW = FixedDatas.ReadFixedDataString(dt, dr, "MotorOutputW", "")
        Me._externalStaticPressureFactoryPa = FixedDatas.ReadFixedDataString(dt, dr, "ExternalStaticPressureFactoryPa", "")
        Me._externalStaticPressurePa = FixedDatas.ReadFixedDataString(dt, dr, "ExternalStaticPressurePa", "")
        Me._airFlowLimit = FixedDatas.ReadFixedDataString(dt, dr, "AirFlowLimit", "")
        Me._airFilter = FixedDatas.ReadFixedDataString(dt, dr, "AirFilter", "")
        ' This is the only column name here that starts with a lower-case letter; keep that
        ' spelling unless ReadFixedDataString is known to ignore case.
        Me._controller = FixedDatas.ReadFixedDataString(dt, dr, "controller", "")
        Me._piping = FixedDatas.ReadFixedDataString(dt, dr, "Piping", "")
        Me._drainDiameter = FixedDatas.ReadFixedDataString(dt, dr, "DrainDiameter", "")
        Me._drainLift = FixedDatas.ReadFixedDataString(dt, dr, "DrainLift", "")
        Me._refrigerant = FixedDatas.ReadFixedDataString(dt, dr, "Refrigerant", "")
        Me._soundPressureLevel = FixedDatas.ReadFixedDataString(dt, dr, "SoundPressureLevel", "")
        Me._pressureMedium = FixedDatas.ReadFixedDataString(dt, dr, "PressureMedium", "")
        Me._pressureLow = FixedDatas.ReadFixedDataString(dt, dr, "PressureLow", "")
        Me._soundPowerLevel = FixedDatas.ReadFixedDataString(dt, dr, "SoundPowerLevel", "")
        Me._powerMedium = FixedDatas.ReadFixedDataString(dt, dr, "PowerMedium", "")
        Me._powerLow = FixedDatas.ReadFixedDataString(dt, dr, "PowerLow", "")
        Me._series = FixedDatas.ReadFixedDataString(dt, dr, "Series", "")
        Me._limits = FixedDatas.ReadFixedDataString(dt, dr, "Limits", "")
        Me._maxThisTypeCount = FixedDatas.ReadFixedDataString(dt, dr, "MaxThisTypeCount", "")
        Me._minCapacityRatio = FixedDatas.ReadFixedDataString(dt, dr, "MinCapacityRatio", "")
        Me._maxCapacityRatio = FixedDatas.ReadFixedDataString(dt, dr, "MaxCapacityRatio", "")
        Me._maxPercentOutdoor = FixedDatas.ReadFixedDataString(dt, dr, "MaxPercentOutdoor", "")
        Me._minPercentOtherIndoor = FixedDatas.ReadFixedDataString(dt, dr, "MinPercentOtherIndoor", "")
        Me._maxHeightDifThisType = FixedDatas.ReadFixedDataString(dt, dr, "MaxHeightDifThisType", "")
        Me._hotWater = FixedDatas.ReadFixedDataString(dt, dr, "HotWater", "")
        Me._hotWaterFlowRate = FixedDatas.ReadFixedDataString(dt, dr, "HotWaterFlowRate", "")
        Me._hotWaterFilter = FixedDatas.ReadFixedDataString(dt, dr, "HotWaterFilter", "")
        Me._hotWaterPIpeInlet = FixedDatas.ReadFixedDataString(dt, dr, "HotWaterPIpeInlet", "")
        Me._hotWaterPIpeOutlet = FixedDatas.ReadFixedDataString(dt, dr, "HotWaterPIpeOutlet", "")
        ' The Plus pressure and power columns are read last into the Protected fields, so any
        ' value a derived class assigned before this call is overwritten.
        Me._pressureMediumPlus = FixedDatas.ReadFixedDataString(dt, dr, "PressureMediumPlus", "")
        Me._pressureLowPlus = FixedDatas.ReadFixedDataString(dt, dr, "PressureLowPlus", "")
        Me._powerMediumPlus = FixedDatas.ReadFixedDataString(dt, dr, "PowerMediumPlus", "")
        Me._powerLowPlus = FixedDatas.ReadFixedDataString(dt, dr, "PowerLowPlus", "")

    End Sub

    ''' <summary>
    ''' Link step that FixedIndoorUnitProperties.ReLinkRelation calls for every item once the fixed
    ''' data is loaded. Calling it again after IndoorUnits changes picks up the unit now stored
    ''' under the same key.
    ''' </summary>
    Public Sub ReLinkRelation()

        ' When the key is missing the field is left as it was rather than cleared, so an earlier
        ' link survives a later failed lookup. With key 0 from a row never read, nothing is linked
        ' unless IndoorUnits holds key 0.
        If FixedDatas.IndoorUnits.Contains(Me._indoorUnitKey) = True Then
            Me._indoorUnit = FixedDatas.IndoorUnits.Item(Me._indoorUnitKey)
        End If

    End Sub

End Class
