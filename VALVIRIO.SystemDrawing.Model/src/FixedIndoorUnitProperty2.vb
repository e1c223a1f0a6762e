' Holds one row of fixed indoor-unit specification data, loaded from an XML-backed DataTable and
' then exposed only through read-only properties. FixedIndoorUnitProperties2 finds the
' "07_UnitProperties" data set among those passed in and takes its "Indoorunit_PropertyNew" table.
' It orders the rows by their key converted to Integer, then for each row adds an item under that
' key and calls ReadFieldXML with the table and row. ReadFieldXML is the only place that assigns
' the fields, so an item read before it runs reports only zeros and empty strings. CreateItem is
' the override through which the base collection gets new items bound to this collection.
Imports System.Data
Imports VALVIRIO.Models

''' <summary>
''' 室内機2情報
''' </summary>
<Serializable()> _
 Public Class FixedIndoorUnitProperty2
    Inherits DataFixedKeyObjectItemBase(Of FixedIndoorUnitProperties2, Integer, FixedIndoorUnitProperty2) 'KEY:IndoorUnit.key -> PropertyKey

#Region " メンバー変数 "
    '----------------------------------------
    'メンバー変数
    '----------------------------------------
    Private _indoorUnitKey As Integer = 0
    ''' <summary>
    ''' String fields keep the raw column text, even where the value is a measurement, so any caller
    ''' needing a number has to parse it; each one stays empty until ReadFieldXML assigns it.
    ''' </summary>
    Private _powerSupply As String = String.Empty
    Private _runningCurrent As String = String.Empty
    Private _powerConsumption As String = String.Empty
    Private _startingCurrent As String = String.Empty
    Private _appearance As String = String.Empty
    Private _appearanceMainUnit As String = String.Empty
    Private _ceilingPanelColor As String = String.Empty
    ''' <summary>
    ''' Decimal fields start at zero and are read in ReadFieldXML with Decimal.Zero as the default
    ''' argument, so a zero here may come from the initializer, from that default, or from the data
    ''' itself.
    ''' </summary>
    Private _height As Decimal = Decimal.Zero
    Private _width As Decimal = Decimal.Zero
    Private _depth As Decimal = Decimal.Zero
    Private _ceilingPanelHeight As Decimal = Decimal.Zero
    ''' <summary>
    ''' This spelling matches the "CeilingPanelWitdh" column read in ReadFieldXML and the public
    ''' property of the same name, so a rename has to change all three together.
    ''' </summary>
    Private _ceilingPanelWitdh As Decimal = Decimal.Zero
    Private _ceilingPanelDepth As Decimal = Decimal.Zero
    Private _totalWeightMainUnit As Decimal = Decimal.Zero
    ''' <summary>
    ''' Holds the value of the "CeilingPanel" column and is exposed as CeilingPanelWeight, not under
    ''' a property of its own name.
    ''' </summary>
    Private _ceilingPanel As Decimal = Decimal.Zero
    Private _heatExchanger As String = String.Empty
    Private _soundproofHeatInsulatingMaterial As String = String.Empty
    Private _fanType As String = String.Empty
    ''' <summary>
    ''' Five airflow levels (High, MediumPlus, Medium, LowPlus, Low) are each filled from the column
    ''' of the same name and are Decimal, while the pressure and power values for the same levels
    ''' below are strings.
    ''' </summary>
    Private _airflowHigh As Decimal = Decimal.Zero
    Private _airflowMediumPlus As Decimal = Decimal.Zero
    Private _airflowMedium As Decimal = Decimal.Zero
    Private _airflowLowPlus As Decimal = Decimal.Zero
    Private _airflowLow As Decimal = Decimal.Zero
    Private _motorOutputW As String = String.Empty
    Private _externalStaticPressureFactoryPa As String = String.Empty
    Private _externalStaticPressurePa As String = String.Empty
    Private _airFlowLimit As String = String.Empty
    Private _airFilter As String = String.Empty
    Private _controller As String = String.Empty
    Private _drainDiameter As String = String.Empty
    Private _drainLift As Decimal = Decimal.Zero
    ''' <summary>
    ''' The MediumPlus and LowPlus pressure and power fields are Protected, unlike their Private
    ''' neighbours, so a derived class can read or replace them after ReadFieldXML has set them.
    ''' </summary>
    Protected _pressureMediumPlus As String = ""
    Private _pressureMedium As String = String.Empty
    Protected _pressureLowPlus As String = ""
    Private _pressureLow As String = String.Empty
    Protected _powerMediumPlus As String = ""
    Private _powerMedium As String = String.Empty
    Protected _powerLowPlus As String = ""
    Private _powerLow As String = String.Empty
    Private _series As String = String.Empty
    Private _limits As String = String.Empty

    ''' <summary>
    ''' Limit-related values such as counts, capacity ratios and percentages are stored as text
    ''' exactly as read and are not checked or converted here.
    ''' </summary>
    Private _maxThisTypeCount As String = String.Empty
    Private _minCapacityRatio As String = String.Empty
    Private _maxCapacityRatio As String = String.Empty
    Private _maxPercentOutdoor As String = String.Empty
    Private _minPercentOtherIndoor As String = String.Empty
    Private _maxHeightDifThisType As String = String.Empty
    ''' <summary>
    ''' The hot-water fields are all strings filled from columns of the same names, including the
    ''' inlet and outlet pipe values.
    ''' </summary>
    Private _hotWater As String = String.Empty
    Private _hotWaterFlowRate As String = String.Empty
    Private _hotWaterFilter As String = String.Empty
    Private _hotWaterPIpeInlet As String = String.Empty
    Private _hotWaterPIpeOutlet As String = String.Empty

#End Region

#Region " プロパティー "
    '----------------------------------------
    'プロパティー
    '----------------------------------------
    Public ReadOnly Property IndoorUnitKey() As Integer
        Get
            ' Comes from the row's IndoorUnitKey column, which is separate from the Key column
            ' that becomes the item's collection key; nothing here requires the two to be equal.
            Return _indoorUnitKey
        End Get
    End Property
    ''' <summary>SMAP名 (not set by this program's data)</summary>
    Private _smapName As String = String.Empty
    ''' <summary>
    ''' Assigned from the SmapName column in ReadFieldXML, like the other string fields, and empty
    ''' until that call.
    ''' </summary>
    Public ReadOnly Property SmapName() As String
        Get
            Return _smapName
        End Get
    End Property
    ''' <summary>
    ''' Electrical values such as supply, currents and consumption are returned as the text read
    ''' from the row.
    ''' </summary>
    Public ReadOnly Property PowerSupply() As String
        Get
            Return _powerSupply
        End Get
    End Property
    Public ReadOnly Property RunningCurrent() As String
        Get
            Return _runningCurrent
        End Get
    End Property
    Public ReadOnly Property PowerConsumption() As String
        Get
            Return _powerConsumption
        End Get
    End Property
    Public ReadOnly Property StartingCurrent() As String
        Get
            Return _startingCurrent
        End Get
    End Property
    Public ReadOnly Property Appearance() As String
        Get
            Return _appearance
        End Get
    End Property
    Public ReadOnly Property AppearanceMainUnit() As String
        Get
            Return _appearanceMainUnit
        End Get
    End Property
    Public ReadOnly Property CeilingPanelColor() As String
        Get
            Return _ceilingPanelColor
        End Get
    End Property
    Public ReadOnly Property Height() As Decimal
        Get
            Return _height
        End Get
    End Property
    ''' <summary>
    ''' Returns the same _height field as Height, so the two properties always agree.
    ''' </summary>
    Public ReadOnly Property HeightDecimal() As Decimal
        Get
            Return _height
        End Get
    End Property
    Public ReadOnly Property Width() As Decimal
        Get
            Return _width
        End Get
    End Property
    ''' <summary>
    ''' Returns the same _width field as Width.
    ''' </summary>
    Public ReadOnly Property WidthDecimal() As Decimal
        Get
            Return _width
        End Get
    End Property
    Public ReadOnly Property Depth() As Decimal
        Get
            Return _depth
        End Get
    End Property
    ''' <summary>
    ''' Returns the same _depth field as Depth.
    ''' </summary>
    Public ReadOnly Property DepthDecimal() As Decimal
        Get
            Return _depth
        End Get
    End Property
    Public ReadOnly Property CeilingPanelHeight() As Decimal
        Get
            Return _ceilingPanelHeight
        End Get
    End Property
    Public ReadOnly Property CeilingPanelWitdh() As Decimal
        Get
            Return _ceilingPanelWitdh
        End Get
    End Property
    Public ReadOnly Property CeilingPanelDepth() As Decimal
        Get
            Return _ceilingPanelDepth
        End Get
    End Property
    ''' <summary>
    ''' Decimal, so it can be added to CeilingPanelWeight directly when a total including the panel
    ''' is needed.
    ''' </summary>
    Public ReadOnly Property TotalWeightMainUnit() As Decimal
        Get
            Return _totalWeightMainUnit
        End Get
    End Property
    Public ReadOnly Property CeilingPanelWeight() As Decimal
        Get
            ' Backed by _ceilingPanel, which comes from the "CeilingPanel" column.
            Return _ceilingPanel
        End Get
    End Property
    Public ReadOnly Property HeatExchanger() As String
        Get
            Return _heatExchanger
        End Get
    End Property
    Public ReadOnly Property SoundproofHeatInsulatingMaterial() As String
        Get
            Return _soundproofHeatInsulatingMaterial
        End Get
    End Property
    Public ReadOnly Property FanType() As String
        Get
            Return _fanType
        End Get
    End Property
    ''' <summary>
    ''' Airflow values come back as Decimal and are ready for arithmetic, unlike the string pressure
    ''' and power values for the same levels.
    ''' </summary>
    Public ReadOnly Property AirflowHigh() As Decimal
        Get
            Return _airflowHigh
        End Get
    End Property
    Public ReadOnly Property AirflowMediumPlus() As Decimal
        Get
            Return _airflowMediumPlus
        End Get
    End Property
    Public ReadOnly Property AirflowMedium() As Decimal
        Get
            Return _airflowMedium
        End Get
    End Property
    Public ReadOnly Property AirflowLowPlus() As Decimal
        Get
            Return _airflowLowPlus
        End Get
    End Property
    Public ReadOnly Property AirflowLow() As Decimal
        Get
            Return _airflowLow
        End Get
    End Property
    Public ReadOnly Property MotorOutputW() As String
        Get
            Return _motorOutputW
        End Get
    End Property
    ''' <summary>
    ''' The factory value and the current external static pressure come from separate columns and
    ''' are both kept as strings.
    ''' </summary>
    Public ReadOnly Property ExternalStaticPressureFactoryPa() As String
        Get
            Return _externalStaticPressureFactoryPa
        End Get
    End Property
    Public ReadOnly Property ExternalStaticPressurePa() As String
        Get
            Return _externalStaticPressurePa
        End Get
    End Property
    Public ReadOnly Property AirFlowLimit() As String
        Get
            Return _airFlowLimit
        End Get
    End Property
    Public ReadOnly Property AirFilter() As String
        Get
            Return _airFilter
        End Get
    End Property
    Public ReadOnly Property Controller() As String
        Get
            Return _controller
        End Get
    End Property
    Public ReadOnly Property DrainDiameter() As String
        Get
            Return _drainDiameter
        End Get
    End Property
    Public ReadOnly Property DrainLift() As Decimal
        Get
            Return _drainLift
        End Get
    End Property
    ''' <summary>
    ''' Backed by a Protected field, so a derived class can make it differ from the value read from
    ''' the row.
    ''' </summary>
    Public ReadOnly Property PressureMediumPlus() As String
        Get
            Return _pressureMediumPlus
        End Get
    End Property
    Public ReadOnly Property PressureMedium() As String
        Get
            Return _pressureMedium
        End Get
    End Property
    Public ReadOnly Property PressureLowPlus() As String
        Get
            Return _pressureLowPlus
        End Get
    End Property
    Public ReadOnly Property PressureLow() As String
        Get
            Return _pressureLow
        End Get
    End Property
    Public ReadOnly Property PowerMediumPlus() As String
        Get
            Return _powerMediumPlus
        End Get
    End Property
    Public ReadOnly Property PowerMedium() As String
        Get
            Return _powerMedium
        End Get
    End Property
    Public ReadOnly Property PowerLowPlus() As String
        Get
            Return _powerLowPlus
        End Get
    End Property
    Public ReadOnly Property PowerLow() As String
        Get
            Return _powerLow
        End Get
    End Property
    Public ReadOnly Property Series() As String
        Get
            Return _series
        End Get
    End Property
    Public ReadOnly Property Limits() As String
        Get
            Return _limits
        End Get
    End Property

    ''' <summary>
    ''' Returned as raw text; any comparison against a count has to parse it first.
    ''' </summary>
    Public ReadOnly Property MaxThisTypeCount() As String
        Get
            Return _maxThisTypeCount
        End Get
    End Property
    Public ReadOnly Property MinCapacityRatio() As String
        Get
            Return _minCapacityRatio
        End Get
    End Property
    Public ReadOnly Property MaxCapacityRatio() As String
        Get
            Return _maxCapacityRatio
        End Get
    End Property

    Public ReadOnly Property MaxPercentOutdoor() As String
        Get
            Return _maxPercentOutdoor
        End Get
    End Property
    Public ReadOnly Property MinPercentOtherIndoor() As String
        Get
            Return _minPercentOtherIndoor
        End Get
    End Property
    Public ReadOnly Property MaxHeightDifThisType() As String
        Get
            Return _maxHeightDifThisType
        End Get
    End Property
    ''' <summary>
    ''' An empty string means the row gave no hot-water value, or ReadFieldXML has not run yet.
    ''' </summary>
    Public ReadOnly Property HotWater() As String
        Get
            Return _hotWater
        End Get
    End Property
    Public ReadOnly Property HotWaterFlowRate() As String
        Get
            Return _hotWaterFlowRate
        End Get
    End Property
    Public ReadOnly Property HotWaterFilter() As String
        Get
            Return _hotWaterFilter
        End Get
    End Property
    Public ReadOnly Property HotWaterPIpeInlet() As String
        Get
            Return _hotWaterPIpeInlet
        End Get
    End Property
    Public ReadOnly Property HotWaterPIpeOutlet() As String
        Get
            Return _hotWaterPIpeOutlet
        End Get
    End Property


#End Region

#Region " コンストラクタ "
    '----------------------------------------
    'コンストラクタ
    '----------------------------------------
    Public Sub New(ByVal ownerCollection As FixedIndoorUnitProperties2, ByVal key As Integer)
        ' Only stores the owner and key in the base item and reads no data, so properties stay at
        ' their defaults until ReadFieldXML is called.
        MyBase.New(ownerCollection, key)
    End Sub

#End Region

#Region " Publicメソッド "

    ''' <summary>
    ''' Copies one row into every field of this item by passing the table, the row, a column name
    ''' and a default to FixedDatas readers; every field is overwritten, so a second call with
    ''' another row replaces all values.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow)
        ' The string reader's result is assigned to an Integer field through Visual Basic's
        ' implicit conversion, unlike the Decimal fields, which use ReadFixedDataDecimal.
        _indoorUnitKey = FixedDatas.ReadFixedDataString(dt, dr, "IndoorUnitKey", "")
        _powerSupply = FixedDatas.ReadFixedDataString(dt, dr, "PowerSupply", "")
        _smapName = FixedDatas.ReadFixedDataString(dt, dr, "SmapName", "")
        _runningCurrent = FixedDatas.ReadFixedDataString(dt, dr, "RunningCurrent", "")
        _powerConsumption = FixedDatas.ReadFixedDataString(dt, dr, "PowerConsumption", "")
        _startingCurrent = FixedDatas.ReadFixedDataString(dt, dr, "StartingCurrent", "")
        _appearance = FixedDatas.ReadFixedDataString(dt, dr, "Appearance", "")
        _appearanceMainUnit = FixedDatas.ReadFixedDataString(dt, dr, "AppearanceMainUnit", "")
        _ceilingPanelColor = FixedDatas.ReadFixedDataString(dt, dr, "CeilingPanelColor", "")
        ' Dimensions and weights use the Decimal reader with a zero default, so callers get
        ' numbers without parsing.
        _height = FixedDatas.ReadFixedDataDecimal(dt, dr, "Height", Decimal.Zero)
        _width = FixedDatas.ReadFixedDataDecimal(dt, dr, "Width", Decimal.Zero)
        _depth = FixedDatas.ReadFixedDataDecimal(dt, dr, "Depth", Decimal.Zero)
        _ceilingPanelHeight = FixedDatas.ReadFixedDataDecimal(dt, dr, "CeilingPanelHeight", Decimal.Zero)
        _ceilingPanelWitdh = FixedDatas.ReadFixedDataDecimal(dt, dr, "CeilingPanelWitdh", Decimal.Zero)
        _ceilingPanelDepth = FixedDatas.ReadFixedDataDecimal(dt, dr, "CeilingPanelDepth", Decimal.Zero)
        _totalWeightMainUnit = FixedDatas.ReadFixedDataDecimal(dt, dr, "TotalWeightMainUnit", Decimal.Zero)
        _ceilingPanel = FixedDatas.ReadFixedDataDecimal(dt, dr, "CeilingPanel", Decimal.Zero)
        _heatExchanger = FixedDatas.ReadFixedDataString(dt, dr, "HeatExchanger", "")
        _soundproofHeatInsulatingMaterial = FixedDatas.ReadFixedDataString(dt, dr, "SoundproofHeatInsulatingMaterial", "")
        _fanType = FixedDatas.ReadFixedDataString(dt, dr, "FanType", "")
        _airflowHigh = FixedDatas.ReadFixedDataDecimal(dt, dr, "AirflowHigh", Decimal.Zero)
        _airflowMediumPlus = FixedDatas.ReadFixedDataDecimal(dt, dr, "AirflowMediumPlus", Decimal.Zero)
        _airflowMedium = FixedDatas.ReadFixedDataDecimal(dt, dr, "AirflowMedium", Decimal.Zero)
        _airflowLowPlus = FixedDatas.ReadFixedDataDecimal(dt, dr, "AirflowLowPlus", Decimal.Zero)
        _airflowLow = FixedDatas.ReadFixedDataDecimal(dt, dr, "AirflowLow", Decimal.Zero)
        _motorOutputW = FixedDatas.ReadFixedDataString(dt, dr, "MotorOutputW", "")
        _externalStaticPressureFactoryPa = FixedDatas.ReadFixedDataString(dt, dr, "ExternalStaticPressureFactoryPa", "")
        _externalStaticPressurePa = FixedDatas.ReadFixedDataString(dt, dr, "ExternalStaticPressurePa", "")
        _airFlowLimit = FixedDatas.ReadFixedDataString(dt, dr, "AirFlowLimit", "")
        _airFilter = FixedDatas.ReadFixedDataString(dt, dr, "AirFilter", "")
        _controller = FixedDatas.ReadFixedDataString(dt, dr, "controller", "")
        _drainDiameter = FixedDatas.ReadFixedDataString(dt, dr, "DrainDiameter", "")
        ' Reads the value as a Decimal, with zero as the default.
        _drainLift = FixedDatas.ReadFixedDataDecimal(dt, dr, "DrainLift", Decimal.Zero)
        ' Pressure and power for each airflow level are read as text, in the same
        ' MediumPlus-to-Low order as the fields.
        _pressureMediumPlus = FixedDatas.ReadFixedDataString(dt, dr, "PressureMediumPlus", "")
        _pressureMedium = FixedDatas.ReadFixedDataString(dt, dr, "PressureMedium", "")
        _pressureLowPlus = FixedDatas.ReadFixedDataString(dt, dr, "PressureLowPlus", "")
        _pressureLow = FixedDatas.ReadFixedDataString(dt, dr, "PressureLow", "")
        _powerMediumPlus = FixedDatas.ReadFixedDataString(dt, dr, "PowerMediumPlus", "")
        _powerMedium = FixedDatas.ReadFixedDataString(dt, dr, "PowerMedium", "")
        _powerLowPlus = FixedDatas.ReadFixedDataString(dt, dr, "PowerLowPlus", "")
        _powerLow = FixedDatas.ReadFixedDataString(dt, dr, "PowerLow", "")
        _series = FixedDatas.ReadFixedDataString(dt, dr, "Series", "")
        _limits = FixedDatas.ReadFixedDataString(dt, dr, "Limits", "")
        ' The limit columns are read verbatim as strings, with no numeric check at load time.
        _maxThisTypeCount = FixedDatas.ReadFixedDataString(dt, dr, "MaxThisTypeCount", "")
        _minCapacityRatio = FixedDatas.ReadFixedDataString(dt, dr, "MinCapacityRatio", "")
        _maxCapacityRatio = FixedDatas.ReadFixedDataString(dt, dr, "MaxCapacityRatio", "")
        _maxPercentOutdoor = FixedDatas.ReadFixedDataString(dt, dr, "MaxPercentOutdoor", "")
        _minPercentOtherIndoor = FixedDatas.ReadFixedDataString(dt, dr, "MinPercentOtherIndoor", "")
        _maxHeightDifThisType = FixedDatas.ReadFixedDataString(dt, dr, "MaxHeightDifThisType", "")
        _hotWater = FixedDatas.ReadFixedDataString(dt, dr, "HotWater", "")
        _hotWaterFlowRate = FixedDatas.ReadFixedDataString(dt, dr, "HotWaterFlowRate", "")
        _hotWaterFilter = FixedDatas.ReadFixedDataString(dt, dr, "HotWaterFilter", "")
        _hotWaterPIpeInlet = FixedDatas.ReadFixedDataString(dt, dr, "HotWaterPIpeInlet", "")
        _hotWaterPIpeOutlet = FixedDatas.ReadFixedDataString(dt, dr, "HotWaterPIpeOutlet", "")
    End Sub

#End Region

End Class

''' <summary>
''' 室内機2情報コレクション
''' </summary>
<Serializable()> _
 Public Class FixedIndoorUnitProperties2
    Inherits DataFixedKeyCollectionBase(Of FixedIndoorUnitProperties2, Integer, FixedIndoorUnitProperty2) 'IKEY:Indoorunit_Property.IndoorUnitKey

#Region " 定数 "
    '----------------------------------------
    '定数
    '----------------------------------------
    Private Const _xmlDataSetName As String = "07_UnitProperties"       'XMLデータセット名
    ''' <summary>
    ''' The data set name is compared case-insensitively in the constructor by upper-casing both
    ''' sides, while this table name is passed unchanged to Tables.Contains and Tables(...).
    ''' </summary>
    Private Const _xmlTableName As String = "Indoorunit_PropertyNew"         'テーブル名
#End Region

#Region " コンストラクタ "
    '----------------------------------------
    'コンストラクタ
    '----------------------------------------
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal xmlDataSets As List(Of DataSet))
        'GUID変換機能なし

        'xmlDataSetsからXMLデータセットを生成する
        Dim dataSet As DataSet = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)
        'KeyがInteger型ではないため特殊な評価を行う
        If Not dataSet Is Nothing AndAlso dataSet.Tables.Contains(_xmlTableName) Then
            ' Reached only when the data set and the table both exist; otherwise the constructor
            ' leaves the collection empty.
            With dataSet.Tables(_xmlTableName)
                ' Adds a computed Integer column "IKey" to the shared DataTable itself, so the
                ' table changes for every other user of this DataSet; a second construction on the
                ' same DataSet would hit an existing IKey column, which DataColumnCollection.Add
                ' rejects.
                .Columns.Add("IKey", GetType(Integer), "Convert(Key, 'System.Int32')")
                ' Sorting on IKey orders rows numerically, whereas a text Key column would sort
                ' "10" before "2"; with keys 1, 2 and 10 the items are added in that order.
                For Each dataRow As DataRow In .Select("", "IKey ASC")
                    ' CInt converts the raw Key value into the collection key, and Add returns the
                    ' new item so the With block can fill it from the same row.
                    With Add(CInt(dataRow.Item("Key")))
                        ' Looks the table up again by name; this is the same DataTable as the With
                        ' target.
                        .ReadFieldXML(dataSet.Tables(_xmlTableName), dataRow)
                    End With
                Next
            End With
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Called by the base collection to create an item bound to this collection and key, with every
    ''' field still at its initial value.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New FixedIndoorUnitProperty2(Me, key)
    End Function
End Class
