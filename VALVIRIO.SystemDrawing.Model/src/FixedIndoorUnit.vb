''' <summary>
''' Holds the fixed data of one indoor unit model and answers selection questions about it.
''' ReadFieldXML fills the fields from one DataTable row. It parses comma-separated key columns into
''' lists, and into dictionaries whose values start as Nothing. ReLinkRelation must run afterwards,
''' once the FixedDatas collections hold their items: it replaces those Nothing values with the
''' linked division, option, panel and remote controller objects, and drops limit entries that have
''' no match. MakeDummyItem instead builds a hidden placeholder linked to every system division. The
''' properties and Get functions pick values by supply cycle, cooling or heating, or system
''' division, with fallbacks when the data is empty.
''' </summary>
<Serializable()>
Public Class FixedIndoorUnit
    Inherits DataFixedKeyObjectItemBase(Of FixedIndoorUnits, Integer, FixedIndoorUnit)

#Region "constructor"

    ''' <summary>
    ''' Passes the owning collection and the integer key to the base item class. Every field keeps
    ''' its declared default until ReadFieldXML or MakeDummyItem runs.
    ''' </summary>
    Public Sub New(ownerCollection As FixedIndoorUnits, key As Integer)

        MyBase.New(ownerCollection, key)

    End Sub

#End Region

#Region "Fields"

    '最低限の内容だけ記載
    Protected _divisionKey As Integer = 0
    ''' <summary>
    ''' Looked up in FixedDatas.IndoorUnitDivisions by _divisionKey, both in ReadFieldXML and in
    ''' ReLinkRelation. It stays Nothing when the key has no entry, and IsTotalHeadExchangeUnit,
    ''' IsDxKit and IndoorType then give their negative result.
    ''' </summary>
    Protected _division As FixedIndoorUnitDivision = Nothing

    Protected _order As Integer = 0
    Protected _typeName As String = ""
    Protected _modelName As String = ""
    Protected _hideFlag As Boolean = False 'HideFlg

    Protected _regionKeys As List(Of SecondRegionKeys) = Nothing
    Protected _cycle As New List(Of Integer)
    ''' <summary>
    ''' Keys are system division keys. ReadFieldXML stores each with a Nothing value, which
    ''' ReLinkRelation replaces with the FixedSystemDivision object; MakeDummyItem stores the
    ''' objects directly.
    ''' </summary>
    Protected _systemDivisions As Dictionary(Of Integer, Object)
    Protected _imageName As String = ""
    Protected _cadNameSys As String = ""
    Protected _cadNameFloor As String = ""
    Protected _capacityRank As Integer = 0
    Protected _capacityCode As Decimal = 0
    Protected _coolCapacity As Decimal = 0
    Protected _senesibleCapacity As Decimal = 0
    Protected _heatCapacity As Decimal = 0
    ''' <summary>
    ''' Read only by HeatCapacity(True), and only when greater than zero; otherwise the plain
    ''' heating capacity is returned.
    ''' </summary>
    Protected _heatCapacityMax As Decimal = 0
    Protected _fanSpeeds As Integer = 0
    Protected _specialActionKey As Integer = 0
    Protected _tCCmountFlag As Boolean = False
    Protected _ld_Include As Boolean = False

    ''' <summary>
    ''' ReadFieldXML fills these four dictionaries with option keys mapped to Nothing.
    ''' ReLinkRelation swaps in the FixedIndoorUnit_Option object for each key found in
    ''' FixedDatas.IndoorUnit_Options and leaves Nothing for the rest.
    ''' </summary>
    Protected _options As Dictionary(Of Integer, FixedIndoorUnit_Option) = Nothing
    Protected _connects As Dictionary(Of Integer, FixedIndoorUnit_Option) = Nothing
    Protected _localOps As Dictionary(Of Integer, FixedIndoorUnit_Option) = Nothing
    Protected _panels As Dictionary(Of Integer, FixedIndoorUnit_Option) = Nothing
    ''' <summary>
    ''' Read from the DefalutPanel column, spelled as in the data. ReLinkRelation resolves it into
    ''' _defaultPanel only when FixedDatas.IndoorUnit_Options holds the key.
    ''' </summary>
    Protected _defaultPanelKey As Integer = 0
    Protected _defaultPanel As Object = Nothing



    Protected _addChargeRefrigerant As Decimal = 0
    Protected _addChargeRefrigerantMini As Decimal = 0
    ''' <summary>
    ''' Parsed from comma-separated integers. Each list pairs with the decimal amount in the
    ''' following field, and both come from their own Ex1 or Ex2 columns.
    ''' </summary>
    Protected _addChargePatternKeyEx1 As List(Of Integer)
    Protected _addChargeRefrigerantEx1 As Decimal = 0
    Protected _addChargePatternKeyEx2 As List(Of Integer)
    Protected _addChargeRefrigerantEx2 As Decimal = 0

    ''' <summary>
    ''' The full controller set that RemoteControllers returns unless the per-division limit
    ''' applies. Keys are loaded with Nothing values and linked in ReLinkRelation.
    ''' </summary>
    Protected _remoteControllers As Dictionary(Of Integer, FixedRemoteController) = Nothing
    Protected _includeRemoteControllerKey As Integer = 0
    Protected _includeRemoteController As FixedRemoteController = Nothing
    ''' <summary>
    ''' System division keys for which ConnectablePMV answers True; any other division, or none,
    ''' gives False.
    ''' </summary>
    Protected _connectablePmvDivisions As List(Of Integer)
    Protected _mandatoryPMV As Boolean = False
    Protected _specificPMV As Integer = 0
    Protected _soundPressyre As String = ""
    Protected _soundPower As String = ""
    Protected _phaseStr As String = ""
    Protected _voltageStr50 As String = ""
    Protected _cycleStr50 As String = ""
    Protected _mOCPValue50 As Decimal = 0
    Protected _mCAValue50 As Decimal = 0
    Protected _voltageStr60 As String = ""
    Protected _cycleStr60 As String = ""
    Protected _mOCPValue60 As Decimal = 0
    Protected _mCAValue60 As Decimal = 0
    Protected _fanPowerText50 As String = ""
    Protected _fanPowerText60 As String = ""

    Protected _accessories As Dictionary(Of Integer, FixedControllerBase) = Nothing
    Protected _defaultRemoteControllers As Dictionary(Of Integer, FixedControllerBase) = Nothing
    Protected _notCombinedTypes As List(Of IndoorunitTypes)


    Protected _controlBoardCount As Integer = 0
    ''' <summary>
    ''' Copied from the isLC argument of ReadFieldXML and forced to True by MakeDummyItem.
    ''' ReLinkRelation clears it when any linked system division has the RAC system model.
    ''' </summary>
    Protected _isLC As Boolean = False
    Protected _nonuseNewtralPoint As Boolean = False
    Protected _capacityinHP As String = ""
    ''' <summary>
    ''' Set only by ReLinkRelation, at the same moment it clears _isLC.
    ''' </summary>
    Protected _isRAC As Boolean = False
    Protected _isIMS As Boolean = False

    Protected _outdoorunitKeys As New List(Of Integer)

    ''' <summary>
    ''' Keeps TypeOld_1 when the data table has no AgeNumber column.
    ''' </summary>
    Protected _ageNumber As AgeNumber = AgeNumber.TypeOld_1
    ''' <summary>
    ''' Five numbered pairs of a pattern key list and a gas amount. Each pair is read from its own
    ''' AddChargeKeysN and AddChargeGasN columns, N from 1 to 5.
    ''' </summary>
    Protected _addChargeKeys1 As List(Of AddChargePatternKeys)
    Protected _addChargeGas1 As Decimal = 0
    Protected _addChargeKeys2 As List(Of AddChargePatternKeys)
    Protected _addChargeGas2 As Decimal = 0
    Protected _addChargeKeys3 As List(Of AddChargePatternKeys)
    Protected _addChargeGas3 As Decimal = 0
    Protected _addChargeKeys4 As List(Of AddChargePatternKeys)
    Protected _addChargeGas4 As Decimal = 0
    Protected _addChargeKeys5 As List(Of AddChargePatternKeys)
    Protected _addChargeGas5 As Decimal = 0

    ''' <summary>シングルシステムに設定可能な接続パイプ</summary>
    Protected _allowSingleSystem As List(Of Integer)
    ''' <summary>
    ''' System division keys for which RemoteControllers returns the limited controller set.
    ''' ReLinkRelation drops every key that FixedDatas.SystemDivisions does not contain.
    ''' </summary>
    Protected _limitRemoteDivisionKeys As List(Of Integer)
    ''' <summary>
    ''' The limited controller set. ReLinkRelation links each key to its controller and removes keys
    ''' missing from FixedDatas.RemoteControllers.
    ''' </summary>
    Protected _limitSystemRemoteControllers As Dictionary(Of Integer, FixedRemoteController)

    ' ### 追加風量計算
    Protected _ductCalcFactor As String = ""

    ' ### 追加 ###
    Protected _ductSensibleFormula As String = ""

    ' ### 20201216 Ver.2.1変更 顕熱比計算式追加 ###
    Protected _coolCapacityMax As Decimal = 0      ' RACの冷房能力上限が別途取得

    ''' <summary>
    ''' Read from the Hex_Volume, Indoor_Volume, FSSV_Liquid, FSSV_Gas and R32mREL columns and
    ''' returned by the properties of those names; the heat-exchanger and indoor-type fields are
    ''' declared in the opposite order to their column names.
    ''' </summary>
    Protected _volume_IndoorType As Decimal = 0
    Protected _volume_HeatEx As Decimal = 0
    Protected _volume_FSSV_Gas As Decimal = 0
    Protected _volume_FSSV_Liq As Decimal = 0
    Protected _r32mREL As Decimal = 0

    ''' <summary>
    ''' ReadFieldXML assigns none of the public fields below, so they hold their declared defaults
    ''' until assigned directly.
    ''' </summary>
    Public ImageKey As String = ""
    Public GenerationKey As IndoorUnitGenerationKeys = IndoorUnitGenerationKeys.First
    Public FrequencyKey As Integer = 0
    Public UnitSize As Integer
    Public HorsePower As Decimal
    Public Cool50Hz As Decimal
    Public Cool60Hz As Decimal
    Public CoolMax As Decimal
    Public CoolMax2 As Decimal
    Public Hot50Hz As Decimal
    Public Hot60Hz As Decimal
    Public HotMax As Decimal
    Public HotMax2 As Decimal
    Public CoolMax50Hz As Decimal = 0
    Public CoolMax60Hz As Decimal = 0
    Public HotMax50Hz As Decimal = 0
    Public HotMax60Hz As Decimal = 0
    Public AddBranchKey11 As Integer = 0
    Public AddBranchKey12 As Integer = 0
    Public AddBranchKey21 As Integer = 0
    Public AddBranchKey22 As Integer = 0
    Public RAPValveKey1 As Integer = 0
    Public RAPValveKey2 As Integer = 0
    Public HideFlg As Boolean = False
    Public HighFreshFlg As Boolean = False
    Public GasPipeSize As Decimal
    Public LiquidPipeSize As Decimal
    Public HeaterCapacity As Decimal
    Public TwinOnly As Boolean = False
    Public PowerSupplyKey As PowerWireTypeKeys = PowerWireTypeKeys.単相
    Public PowerSwitchSizeText As String = ""
    Public ELBSizeText As String = ""
    Public PowerSupplyWiringTypeID As Integer = 0
    ''' <summary>
    ''' Declared with upper bound 3, so the array has four slots, indices 0 to 3, all Nothing until
    ''' assigned.
    ''' </summary>
    Public PowerSupplyWiringItem(3) As IndoorUnitPowerWiringItem
    Public MaxElectricCurrent50Hz As Double = 0
    Public MaxElectricCurrent60Hz As Double = 0
    Private _unSelectableOutdoorUnitDivisions As Dictionary(Of Integer, String) = Nothing
    Public PipeConnectHight As Integer = 0
    Public PipeInnerConnectLengthHorizon As Integer = 0
    Public PipeInnerConnectLengthVartical As Integer = 0
    Public PipeCADLocationX As Integer = 0
    Public PipeCADLocationY As Integer = 0
    Public DxfFileName As String = ""
    Public HasSizeUpMotor As Boolean = False
    Public MotorCapacityText As String = ""
    Public MotorCapacity As Decimal = 0
    Public DefaultMotor As Decimal = 0
    Public WindVolumeBasic As Integer = 0
    Public WindVolumeMin As Integer = 0
    Public WindVolumeMax As Integer = 0
    Public StaticPressure50Hz As Integer = 0
    Public StaticPressure60Hz As Integer = 0
    Public MotorSize50 As Decimal = 0
    Public MotorSize60 As Decimal = 0
    ' Hot-water module, header-branch, sync and fresh-air values: not set by this program's data.
    Public Category As Integer = 0
    Public HotWaterCapacityHP As Decimal = 0
    Public IsHeaderBranchCTSR600r As Boolean = False
    Public IsHeaderBranchKit As Boolean = False
    Public IsSync As Boolean = False
    Public Fan3Volume As Object = Nothing
    Public ApPriceCode As Integer = 0
    Public IsSmallFreshAirInfluence As Boolean = False

    Public Enum CapacityRatioTargetKey
        NONE
    End Enum

#End Region

#Region "Property"

    ''' <summary>
    ''' 汎用ランク項目
    ''' </summary>
    Public ReadOnly Property DivisionKey As Integer
        Get
            Return _divisionKey
        End Get
    End Property
    Public ReadOnly Property Division As FixedIndoorUnitDivision
        Get
            Return _division
        End Get

    End Property
    ''' <summary>
    ''' 汎用ランク
    ''' </summary>
    Public ReadOnly Property Order As Integer
        Get
            Return _order
        End Get
    End Property
    ''' <summary>
    '''  品種名称
    ''' </summary>
    Public ReadOnly Property TypeName As String
        Get
            Return _typeName
        End Get
    End Property
    ''' <summary>
    '''  型式名称
    ''' </summary>
    Public ReadOnly Property ModelName As String
        Get
            Return _modelName
        End Get
    End Property
    ''' <summary>
    '''  システム選択非表示
    ''' </summary>
    Public ReadOnly Property HideFlag As Boolean
        Get
            Return _hideFlag
        End Get
    End Property
    ''' <summary>
    '''  対象地域
    ''' </summary>
    Public ReadOnly Property RegionKeys As List(Of SecondRegionKeys)
        Get
            Return _regionKeys
        End Get

    End Property


    Public ReadOnly Property Cycle As List(Of Integer)
        Get
            Return _cycle
        End Get

    End Property

    ''' <summary>
    ''' 接続可能システム：接続可能システムキーのリスト
    ''' </summary>
    Public ReadOnly Property SystemDivisions As Dictionary(Of Integer, Object)
        Get
            Return _systemDivisions
        End Get

    End Property
    ''' <summary>
    ''' 品番選択画面　隠蔽機種一覧の品番画像表示項目 systeminfrater用(non B1変換)
    ''' </summary>
    Public ReadOnly Property ImageName As String
        Get
            ' An empty image name falls back to the fixed name noimageiu, so callers never receive
            ' an empty string from this property.
            If _imageName = "" Then
                Return "noimageiu"
            Else
                Return _imageName
            End If
        End Get

    End Property

    Public ReadOnly Property AgeNumber As AgeNumber
        Get
            Return _ageNumber
        End Get

    End Property

    ''' <summary>
    ''' 背景読込用CADシステム汎用項目（systeminfrater用）(non B1変換)
    ''' </summary>
    Public ReadOnly Property CadNameSys As String
        Get
            Return _cadNameSys
        End Get
    End Property

    ''' <summary>
    ''' 背景読込用CADフロア汎用項目（systeminfrater用）(non B1変換)
    ''' </summary>
    Public ReadOnly Property CadNameFloor As String
        Get
            Return _cadNameFloor
        End Get

    End Property
    Public ReadOnly Property CapacityRank As Integer
        Get
            Return _capacityRank
        End Get
    End Property
    Public ReadOnly Property CapacityCode As Decimal
        Get
            Return _capacityCode
        End Get

    End Property
    ''' <summary>
    ''' 冷房（暖房）能力(kW)
    ''' </summary>
    Public ReadOnly Property CoolCapacity As Decimal
        Get
            Return _coolCapacity
        End Get

    End Property

    Public ReadOnly Property CoolCapacityMax As Decimal
        Get
            Return _coolCapacityMax
        End Get

    End Property

    ''' <summary>
    ''' 顕熱比
    ''' getは、すべて返す
    ''' </summary>
    Public ReadOnly Property SenesibleCapacity As Decimal
        Get
            Return _senesibleCapacity
        End Get

    End Property

    ''' <summary>
    ''' With _heatCapacityMax at 0, HeatCapacity(True) still returns _heatCapacity. With
    ''' _heatCapacityMax at 12.5 it returns 12.5, and HeatCapacity(False) always returns
    ''' _heatCapacity.
    ''' </summary>
    Public ReadOnly Property HeatCapacity(Optional isMax As Boolean = False) As Decimal
        Get
            If isMax AndAlso _heatCapacityMax > 0 Then
                Return _heatCapacityMax
            Else
                Return _heatCapacity
            End If
        End Get
    End Property
    ''' <summary>
    ''' ファン段数
    ''' </summary>
    Public ReadOnly Property FanSpeeds As Integer
        Get
            Return _fanSpeeds
        End Get
    End Property
    ''' <summary>
    ''' 除湿関連付加機能
    ''' </summary>
    Public ReadOnly Property SpecialActionKey As Integer
        Get
            Return _specialActionKey
        End Get
    End Property
    ''' <summary>
    ''' タイマー・センサー切替BOXマウント可否
    ''' </summary>
    Public ReadOnly Property TCCmountFlag As Boolean
        Get
            Return _tCCmountFlag
        End Get

    End Property
    ''' <summary>
    ''' ローカルとして取り付けるドレンポンプ
    ''' </summary>
    Public ReadOnly Property LD_Include As Boolean
        Get
            Return _ld_Include
        End Get

    End Property

    ''' <summary>
    ''' 屋内機オプション（手前）:FixedIndoorUnit_Optionのリスト
    ''' </summary>
    Public ReadOnly Property Options As Dictionary(Of Integer, FixedIndoorUnit_Option)
        Get
            Return _options
        End Get

    End Property
    ''' <summary>
    ''' 屋内機オプション（奥）:FixedIndoorUnit_Optionのリスト
    ''' </summary>
    Public ReadOnly Property Connects As Dictionary(Of Integer, FixedIndoorUnit_Option)
        Get
            Return _connects

        End Get

    End Property
    ''' <summary>
    ''' ローカル部材（今回のみ）:FixedIndoorUnit_Optionのリスト
    ''' </summary>
    Public ReadOnly Property LocalOps As Dictionary(Of Integer, FixedIndoorUnit_Option)
        Get
            Return _localOps

        End Get

    End Property
    ''' <summary>
    ''' パネル:FixedIndoorUnit_Optionのリスト
    ''' </summary>
    Public ReadOnly Property Panels As Dictionary(Of Integer, FixedIndoorUnit_Option)
        Get
            Return _panels

        End Get

    End Property

    Public ReadOnly Property ContainsPanels As Boolean
        Get
            ' Checks for Nothing first, so a unit whose panels were never created reports False.
            Return _panels IsNot Nothing AndAlso _panels.Count > 0
        End Get
    End Property

    Public ReadOnly Property DefaultPanelKey As Integer
        Get
            Return _defaultPanelKey
        End Get

    End Property
    Public ReadOnly Property DefaultPanel As Object
        Get
            Return _defaultPanel
        End Get

    End Property
    ''' <summary>
    ''' リモートコントローラー：FixedRemoteControllerのリスト
    ''' </summary>
    Public ReadOnly Property RemoteControllers(div As FixedSystemDivision) As Dictionary(Of Integer, FixedRemoteController)
        Get
            ' The limited set applies only when the unit key is positive, a division is given,
            ' both limit collections are non-empty and the division's key is listed. Example:
            ' limit keys {3} with limit controllers {10} and div.Key 3 gives {10}, while div.Key 4
            ' or no div gives the full _remoteControllers. AndAlso stops before the limit
            ' collections when the key is not positive or div is Nothing; otherwise they must
            ' already exist, as ReadFieldXML creates them.
            If _key > 0 AndAlso div IsNot Nothing AndAlso _limitRemoteDivisionKeys.Any AndAlso _limitSystemRemoteControllers.Any AndAlso _limitRemoteDivisionKeys.Contains(div.Key) Then
                Return _limitSystemRemoteControllers
            Else
                Return _remoteControllers
            End If
        End Get
    End Property

    Public ReadOnly Property ContainsRemoteControllers(div As FixedSystemDivision) As Boolean
        Get
            ' Goes through RemoteControllers so the per-division limit is respected; a Nothing or
            ' empty set gives False.
            Dim rcs As Dictionary(Of Integer, FixedRemoteController) = RemoteControllers(div)
            Return rcs IsNot Nothing AndAlso rcs.Count > 0
        End Get
    End Property
    ''' <summary>
    ''' 屋内機に含まれるリモコンキーを指定（リモコンセット）
    ''' </summary>
    Public ReadOnly Property IncludeRemoteControllerKey As Integer
        Get
            Return _includeRemoteControllerKey
        End Get

    End Property
    Public ReadOnly Property IncludeRemoteController As FixedRemoteController
        Get
            Return _includeRemoteController
        End Get

    End Property
    ''' <summary>
    ''' 追加冷媒量
    ''' </summary>
    Public ReadOnly Property AddChargeRefrigerant As Decimal
        Get
            Return _addChargeRefrigerant
        End Get

    End Property

    Public ReadOnly Property AddChargeRefrigerantMini As Decimal
        Get
            Return _addChargeRefrigerantMini
        End Get
    End Property

    Public ReadOnly Property AddChargePatternKeyEx1 As List(Of Integer)
        Get
            Return _addChargePatternKeyEx1
        End Get
    End Property
    Public ReadOnly Property AddChargeRefrigerantEx1 As Decimal
        Get
            Return _addChargeRefrigerantEx1
        End Get
    End Property

    Public ReadOnly Property AddChargePatternKeyEx2 As List(Of Integer)
        Get
            Return _addChargePatternKeyEx2
        End Get
    End Property
    Public ReadOnly Property AddChargeRefrigerantEx2 As Decimal
        Get
            Return _addChargeRefrigerantEx2
        End Get
    End Property

    Public ReadOnly Property AddChargeKeys1 As List(Of AddChargePatternKeys)
        Get
            Return _addChargeKeys1
        End Get

    End Property
    Public ReadOnly Property AddChargeGas1 As Decimal
        Get
            Return _addChargeGas1
        End Get

    End Property

    Public ReadOnly Property AddChargeKeys2 As List(Of AddChargePatternKeys)
        Get
            Return _addChargeKeys2
        End Get

    End Property
    Public ReadOnly Property AddChargeGas2 As Decimal
        Get
            Return _addChargeGas2
        End Get

    End Property
    Public ReadOnly Property AddChargeKeys3 As List(Of AddChargePatternKeys)
        Get
            Return _addChargeKeys3
        End Get

    End Property
    Public ReadOnly Property AddChargeGas3 As Decimal
        Get
            Return _addChargeGas3
        End Get

    End Property
    Public ReadOnly Property AddChargeKeys4 As List(Of AddChargePatternKeys)
        Get
            Return _addChargeKeys4
        End Get

    End Property
    Public ReadOnly Property AddChargeGas4 As Decimal
        Get
            Return _addChargeGas4
        End Get

    End Property
    Public ReadOnly Property AddChargeKeys5 As List(Of AddChargePatternKeys)
        Get
            Return _addChargeKeys5
        End Get

    End Property
    Public ReadOnly Property AddChargeGas5 As Decimal
        Get
            Return _addChargeGas5
        End Get

    End Property
    Public ReadOnly Property MandatoryPMV As Boolean
        Get
            Return _mandatoryPMV
        End Get

    End Property

    Public ReadOnly Property SpecificPMV As Integer
        Get
            Return _specificPMV
        End Get

    End Property

    Public ReadOnly Property SoundPressyre As String
        Get
            Return _soundPressyre
        End Get
    End Property

    Public ReadOnly Property SoundPower As String
        Get
            Return _soundPower
        End Get
    End Property

    Public ReadOnly Property PhaseStr As String
        Get
            Return _phaseStr
        End Get
    End Property

    Public ReadOnly Property VoltageStr50 As String
        Get
            Return _voltageStr50
        End Get
    End Property
    Public ReadOnly Property CycleStr50 As String
        Get
            Return _cycleStr50
        End Get
    End Property
    Public ReadOnly Property MOCPValue50 As Decimal
        Get
            Return _mOCPValue50
        End Get
    End Property
    Public ReadOnly Property MCAValue50 As Decimal
        Get
            Return _mCAValue50
        End Get
    End Property
    Public ReadOnly Property VoltageStr60 As String
        Get
            Return _voltageStr60
        End Get
    End Property
    Public ReadOnly Property CycleStr60 As String
        Get
            Return _cycleStr60
        End Get
    End Property
    Public ReadOnly Property MOCPValue60 As Decimal
        Get
            Return _mOCPValue60
        End Get
    End Property
    Public ReadOnly Property MCAValue60 As Decimal
        Get
            Return _mCAValue60
        End Get
    End Property

    ''' <summary>
    ''' 単一システムで選択できない室外機システム分類のID
    ''' </summary>
    Public ReadOnly Property UnSelectableOutdoorUnitDivisions As Dictionary(Of Integer, String)
        Get
            Return _unSelectableOutdoorUnitDivisions
        End Get
    End Property

    Public ReadOnly Property NotCombinedTypes As List(Of IndoorunitTypes)
        Get
            Return _notCombinedTypes
        End Get

    End Property
    Public ReadOnly Property ControlBoardCount As Integer
        Get
            Return _controlBoardCount
        End Get
    End Property
    Public ReadOnly Property IsTotalHeadExchangeUnit As Boolean
        Get
            Dim b As Boolean = False
            ' True only for a linked division whose CategoryKey is 天井埋込型全熱交換器; a missing division
            ' gives False.
            If _division IsNot Nothing AndAlso _division.CategoryKey = IndoorUnitCategoryKeys.天井埋込型全熱交換器 Then
                b = True
            End If
            Return b
        End Get
    End Property
    Public ReadOnly Property IsDxKit As Boolean
        Get
            Dim b As Boolean = False
            If _division IsNot Nothing Then
                ' Both chamber DX coil types and the TypeEnum value 8 count as a DX kit. Any other
                ' value, or no division, gives False.
                Select Case _division.TypeEnum
                    Case FixedIndoorUnitDivision.TypeEnums.チャンバー付DXコイル
                        b = True
                    Case FixedIndoorUnitDivision.TypeEnums.チャンバーなしDXコイル
                        b = True
                    Case 8
                        b = True
                    Case Else
                End Select
            End If
            Return b
        End Get
    End Property

    ''' <summary>室内機の形 (区分の TypeEnum がカセット形 (CassetTypes) ならば Cassette)</summary>
    Public ReadOnly Property IndoorType As GlobalModule.IduType
        Get
            If _division IsNot Nothing AndAlso [Enum].IsDefined(GetType(FixedIndoorUnitDivision.CassetTypes), _division.TypeEnum) Then
                Return GlobalModule.IduType.Cassette
            End If
            Return GlobalModule.IduType.Other
        End Get
    End Property

    Public ReadOnly Property NonuseNewtralPoint As Boolean
        Get
            Return _nonuseNewtralPoint
        End Get
    End Property

    Public ReadOnly Property isLC As Boolean
        Get
            Return _isLC
        End Get
    End Property

    Public ReadOnly Property CapacityinHP As String
        Get
            Return _capacityinHP
        End Get
    End Property
    Public ReadOnly Property FanPowerText50 As String
        Get
            Return _fanPowerText50
        End Get
    End Property
    Public ReadOnly Property FanPowerText60 As String
        Get
            Return _fanPowerText60
        End Get
    End Property

    Public ReadOnly Property isRAC As Boolean
        Get
            Return _isRAC
        End Get
    End Property
    Public ReadOnly Property isIMS As Boolean
        Get
            Return _isIMS
        End Get
    End Property

    Public ReadOnly Property OutdoorunitKeys As List(Of Integer)
        Get
            Return _outdoorunitKeys
        End Get
    End Property
    Public ReadOnly Property IsFlexAirStand As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Classifies the controllers usable with this unit under system division sysDivKey as wired
    ''' only, wireless only, both or none.
    ''' </summary>
    Public ReadOnly Property RMCUsableType(sysDivKey As Integer) As RMCUsableTypes
        Get
            Dim sysDiv As FixedSystemDivision = Nothing
            ' An unknown sysDivKey leaves sysDiv as Nothing, which makes RemoteControllers return
            ' the unit's full controller set.
            If FixedDatas.SystemDivisions.Contains(sysDivKey) Then
                sysDiv = FixedDatas.SystemDivisions(sysDivKey)
            End If
            Dim rmcKeys = RemoteControllers(sysDiv).Select(Function(row) row.Key)
            If Not rmcKeys.Any Then
                ' Falls back to the division's RemoteControllersNew keys only when the unit's own
                ' set is empty.
                rmcKeys = Division.RemoteControllersNew.Select(Function(row) row.Key)
            End If

            Dim wiredRMC As Boolean = False
            Dim wirelessRMC As Boolean = False
            If rmcKeys.Any Then

                ' A controller that is missing from FixedDatas.RemoteControllers, is Nothing, or
                ' is hidden counts as neither wired nor wireless. Each remaining controller sets
                ' the flag that matches its IsWireless value.
                For Each rmcKey In rmcKeys
                    If FixedDatas.RemoteControllers.Contains(rmcKey) Then
                        Dim rmc = FixedDatas.RemoteControllers(rmcKey)
                        If rmc IsNot Nothing AndAlso rmc.HideFlag = False Then
                            If rmc.IsWireless Then
                                wirelessRMC = True
                            Else
                                wiredRMC = True
                            End If
                        End If
                    End If
                Next
                ' Example: one visible wired and one visible wireless controller give Both, while
                ' a visible wired one plus a hidden wireless one give WiredOnly. When keys exist
                ' but none is visible, no branch returns and the property ends with the enum's
                ' default value, none.
                If wirelessRMC AndAlso wiredRMC Then
                    Return RMCUsableTypes.Both
                ElseIf wirelessRMC AndAlso Not wiredRMC Then
                    Return RMCUsableTypes.WireLessOnly
                ElseIf Not wirelessRMC AndAlso wiredRMC Then
                    Return RMCUsableTypes.WiredOnly
                End If
            Else
                Return RMCUsableTypes.none
            End If
        End Get
    End Property

    ''' <summary>
    ''' none is the first member, value 0, and so is also the default of this enum type.
    ''' </summary>
    Public Enum RMCUsableTypes
        none
        WiredOnly
        WireLessOnly
        Both
    End Enum

    ''' <summary>風速段数 (FanSpeeds)</summary>
    Public Enum FanSpeedTypeEnums
        ''' <summary>
        ''' Member values equal the number of fan stages, so a FanSpeeds value of 1, 2, 3 or 5
        ''' matches a member; there is no member for 4.
        ''' </summary>
        High = 1
        HighToLow = 2
        HighMediumLow = 3
        Five = 5
    End Enum


    ''' <summary>
    ''' シングルシステムに設定可能なシステム接続パイプキーのリスト
    ''' </summary>
    Public ReadOnly Property AllowSingleSystem As List(Of Integer)
        Get
            Return _allowSingleSystem
        End Get

    End Property
    ''' <summary>
    ''' 追加風量計算可否(non B1変換)
    ''' </summary>
    Public ReadOnly Property DuctCalcFactor As String
        Get
            Return _ductCalcFactor
        End Get
    End Property
    ''' <summary>
    ''' 追加風量計算可否(non B1変換)
    ''' </summary>
    Public Function DuctCalc() As Boolean
        ' True only when the formula ID is non-empty and FixedDatas.DuctCalclationFactors holds an
        ' item with the same FormulaID. An empty ID returns False without querying the list.
        If _ductCalcFactor.Length > 0 Then
            Dim result = FixedDatas.DuctCalclationFactors.Where(Function(item) item.FormulaID = _ductCalcFactor)
            If result.Any Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Unlike the other values this one has a setter, so the text read from the DuctSensibleFormula
    ''' column can be replaced after loading.
    ''' </summary>
    Public Property DuctSensibleFormula As String
        Get
            Return _ductSensibleFormula
        End Get
        Set(value As String)
            _ductSensibleFormula = value
        End Set
    End Property

    Public ReadOnly Property Hex_Volume As Decimal
        Get
            Return _volume_HeatEx
        End Get
    End Property
    Public ReadOnly Property Indoor_Volume As Decimal
        Get
            Return _volume_IndoorType
        End Get
    End Property
    Public ReadOnly Property FSSV_Liquid As Decimal
        Get
            Return _volume_FSSV_Liq
        End Get
    End Property
    Public ReadOnly Property FSSV_Gas As Decimal
        Get
            Return _volume_FSSV_Gas
        End Get
    End Property
    Public ReadOnly Property R32mREL As Decimal
        Get
            Return _r32mREL
        End Get
    End Property

#End Region

#Region "Method"

    ''' <summary>
    ''' Fills the fields from row dr through the FixedDatas read helpers; dt is passed ByRef but
    ''' only read. Key-list columns are comma-separated, and any token that Integer.TryParse rejects
    ''' is skipped: "3,,x,7" yields 3 and 7, and an empty column yields an empty collection. isLC
    ''' and isIMS are copied into the unit. Links to other objects are stored only as keys, except
    ''' the division, which is looked up near the end; ReLinkRelation fills in the rest.
    ''' </summary>
    Public Sub ReadFieldXML(ByRef dt As DataTable, dr As DataRow, Optional isLC As Boolean = False, Optional isIMS As Boolean = False)

        _divisionKey = FixedDatas.ReadFixedDataInteger(dt, dr, "DivisionKey", 0)
        _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)
        _typeName = FixedDatas.ReadFixedDataString(dt, dr, "TypeName", "")
        _modelName = FixedDatas.ReadFixedDataString(dt, dr, "ModelName", "")
        _hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False) 'HideFlg
        ' Overwritten only when the column exists, so tables without it keep the TypeOld_1
        ' default.
        If dt.Columns.Contains("AgeNumber") Then
            _ageNumber = FixedDatas.ReadFixedDataInteger(dt, dr, "AgeNumber", 0)
        End If

        _regionKeys = New List(Of SecondRegionKeys)

        ' Each parseable token is added as its original string and converted to SecondRegionKeys
        ' on Add.
        For Each item As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "RegionKeys", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(item, value) Then
                _regionKeys.Add(item)
            End If
        Next

        _cycle = New List(Of Integer)
        For Each item As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "Cycle", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(item, value) Then
                _cycle.Add(item)
            End If
        Next
        _systemDivisions = New Dictionary(Of Integer, Object)
        ' A repeated key makes Dictionary.Add throw here. OptionKeys below skips duplicates
        ' instead.
        For Each item As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "SystemDivisionKeys", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(item, value) Then
                _systemDivisions.Add(item, Nothing)
            End If
        Next
        _notCombinedTypes = New List(Of IndoorunitTypes)
        For Each item As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "NotCombinedTypes", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(item, value) Then
                ' Adds the parsed number, converted to IndoorunitTypes.
                _notCombinedTypes.Add(value)
            End If
        Next

        _imageName = FixedDatas.ReadFixedDataString(dt, dr, "ImageName", "")
        _cadNameSys = FixedDatas.ReadFixedDataString(dt, dr, "CadNameSys", "")
        _cadNameFloor = FixedDatas.ReadFixedDataString(dt, dr, "CadNameFloor", "")
        _capacityRank = FixedDatas.ReadFixedDataInteger(dt, dr, "CapacityRank", 0)
        _capacityCode = FixedDatas.ReadFixedDataDecimal(dt, dr, "CapacityCode", 0)
        _coolCapacity = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolCapacity", 0)
        _coolCapacityMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolCapacityMax", 0)
        _senesibleCapacity = FixedDatas.ReadFixedDataDecimal(dt, dr, "SenesibleCapacity", 0)
        _heatCapacity = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatCapacity", 0)
        _heatCapacityMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatCapacityMax", 0)

        _fanSpeeds = FixedDatas.ReadFixedDataInteger(dt, dr, "FanSpeeds", 0)
        _specialActionKey = FixedDatas.ReadFixedDataInteger(dt, dr, "SpecialActionKey", 0)
        _tCCmountFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "TCCmountFlag", False)
        _ld_Include = FixedDatas.ReadFixedDataBoolean(dt, dr, "LD_Include", False)

        _options = New Dictionary(Of Integer, FixedIndoorUnit_Option)
        For Each item As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "OptionKeys", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(item, value) Then
                ' Duplicate option keys are ignored rather than added twice, so "4,4,9" gives keys
                ' 4 and 9, each mapped to Nothing until ReLinkRelation.
                If Not _options.ContainsKey(value) Then
                    _options.Add(value, Nothing)
                End If
            End If
        Next
        _connects = New Dictionary(Of Integer, FixedIndoorUnit_Option)
        For Each item As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "ConnectKeys", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(item, value) Then
                ' ConnectKeys, LocalopKey and PanelKeys call Dictionary.Add with no duplicate
                ' check, so a repeated key in any of these columns throws.
                _connects.Add(item, Nothing)
            End If
        Next
        _localOps = New Dictionary(Of Integer, FixedIndoorUnit_Option)
        For Each item As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "LocalopKey", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(item, value) Then
                _localOps.Add(item, Nothing)
            End If
        Next
        _panels = New Dictionary(Of Integer, FixedIndoorUnit_Option)
        For Each item As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "PanelKeys", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(item, value) Then
                _panels.Add(item, Nothing)
            End If
        Next
        ' The column name is read exactly as spelled; the value is 0 when the column has no value.
        _defaultPanelKey = FixedDatas.ReadFixedDataInteger(dt, dr, "DefalutPanel", 0)


        _addChargeRefrigerant = FixedDatas.ReadFixedDataDecimal(dt, dr, "AddChargeRefrigerant", 0)
        _addChargeRefrigerantMini = FixedDatas.ReadFixedDataDecimal(dt, dr, "AddChargeRefrigerantMini", 0)
        _addChargePatternKeyEx1 = New List(Of Integer)
        For Each tempstr As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "AddChargePatternKeyEx1", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(tempstr, value) Then
                _addChargePatternKeyEx1.Add(value)
            End If
        Next
        _addChargeRefrigerantEx1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "AddChargeRefrigerantEx1", 0)
        _addChargePatternKeyEx2 = New List(Of Integer)
        For Each tempstr As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "AddChargePatternKeyEx2", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(tempstr, value) Then
                _addChargePatternKeyEx2.Add(value)
            End If
        Next
        _addChargeRefrigerantEx2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "AddChargeRefrigerantEx2", 0)

        ' Controller keys are stored with Nothing values; ReLinkRelation fills those found in
        ' FixedDatas.RemoteControllers.
        _remoteControllers = New Dictionary(Of Integer, FixedRemoteController)
        For Each item As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "RemoteControllerKeys", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(item, value) Then
                _remoteControllers.Add(item, Nothing)
            End If
        Next

        _includeRemoteControllerKey = FixedDatas.ReadFixedDataInteger(dt, dr, "IncludeRemoteControllerKey", 0)

        _connectablePmvDivisions = New List(Of Integer)
        For Each tempstr As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "ConnectablePmvDivisions", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(tempstr, value) Then
                _connectablePmvDivisions.Add(value)
            End If
        Next

        _mandatoryPMV = FixedDatas.ReadFixedDataBoolean(dt, dr, "MandatoryPMV", False)
        _specificPMV = FixedDatas.ReadFixedDataInteger(dt, dr, "SpecificPMV", 0)
        _soundPressyre = FixedDatas.ReadFixedDataString(dt, dr, "SoundPressyre", "")
        _soundPower = FixedDatas.ReadFixedDataString(dt, dr, "SoundPower", "")

        _phaseStr = FixedDatas.ReadFixedDataString(dt, dr, "PhaseStr", "")
        _voltageStr50 = FixedDatas.ReadFixedDataString(dt, dr, "VoltageStr50", "")
        _cycleStr50 = FixedDatas.ReadFixedDataString(dt, dr, "CycleStr50", "")
        _mOCPValue50 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MOCPValue50", 0)
        _mCAValue50 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MCAValue50", 0)
        _voltageStr60 = FixedDatas.ReadFixedDataString(dt, dr, "VoltageStr60", "")
        _cycleStr60 = FixedDatas.ReadFixedDataString(dt, dr, "CycleStr60", "")
        _mOCPValue60 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MOCPValue60", 0)
        _mCAValue60 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MCAValue60", 0)
        _fanPowerText50 = FixedDatas.ReadFixedDataString(dt, dr, "FanPowerText50", "")
        _fanPowerText60 = FixedDatas.ReadFixedDataString(dt, dr, "FanPowerText60", "")

        _controlBoardCount = FixedDatas.ReadFixedDataInteger(dt, dr, "ControlBoardCount", 0)
        ' Kept from the argument here, but ReLinkRelation sets it to False for units linked to a
        ' RAC system division.
        _isLC = isLC
        _nonuseNewtralPoint = FixedDatas.ReadFixedDataBoolean(dt, dr, "NonuseNewtralPoint", False)
        _capacityinHP = FixedDatas.ReadFixedDataString(dt, dr, "CapacityinHP", "")
        _isIMS = isIMS

        _outdoorunitKeys = New List(Of Integer)
        For Each item As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "OutdoorunitKeys", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(item, value) Then
                _outdoorunitKeys.Add(item)
            End If
        Next

        _addChargeKeys1 = New List(Of AddChargePatternKeys)
        For Each tempstr As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "AddChargeKeys1", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(tempstr, value) Then
                _addChargeKeys1.Add(value)
            End If
        Next
        _addChargeGas1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "AddChargeGas1", 0)

        _addChargeKeys2 = New List(Of AddChargePatternKeys)

        For Each tempstr As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "AddChargeKeys2", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(tempstr, value) Then
                _addChargeKeys2.Add(value)
            End If
        Next
        _addChargeGas2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "AddChargeGas2", 0)

        _addChargeKeys3 = New List(Of AddChargePatternKeys)

        For Each tempstr As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "AddChargeKeys3", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(tempstr, value) Then
                _addChargeKeys3.Add(value)
            End If
        Next
        _addChargeGas3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "AddChargeGas3", 0)


        _addChargeKeys4 = New List(Of AddChargePatternKeys)

        For Each tempstr As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "AddChargeKeys4", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(tempstr, value) Then
                _addChargeKeys4.Add(value)
            End If
        Next
        _addChargeGas4 = FixedDatas.ReadFixedDataDecimal(dt, dr, "AddChargeGas4", 0)


        _addChargeKeys5 = New List(Of AddChargePatternKeys)

        For Each tempstr As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "AddChargeKeys5", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(tempstr, value) Then
                _addChargeKeys5.Add(value)
            End If
        Next
        _addChargeGas5 = FixedDatas.ReadFixedDataDecimal(dt, dr, "AddChargeGas5", 0)

        _allowSingleSystem = New List(Of Integer)
        For Each item As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "AllowSingleSystem", ""), ",")
            Dim value As Integer = 0
            If Integer.TryParse(item, value) Then
                _allowSingleSystem.Add(item)
            End If
        Next
        ' Resolves the division already at read time when FixedDatas.IndoorUnitDivisions holds the
        ' key. ReLinkRelation repeats the same lookup, so a later call picks up a division added
        ' after this read.
        If FixedDatas.IndoorUnitDivisions.Contains(_divisionKey) Then
            _division = FixedDatas.IndoorUnitDivisions(_divisionKey)
        End If


        ' ReadFieldXML creates both limit collections even when their columns are empty, so
        ' RemoteControllers can call Any on them.
        _limitRemoteDivisionKeys = New List(Of Integer)
        _limitSystemRemoteControllers = New Dictionary(Of Integer, FixedRemoteController)
        Dim str As String = FixedDatas.ReadFixedDataString(dt, dr, "LimitRemoteDivisionKeys", "")
        ' An empty column skips the loop. A non-empty one still drops the tokens that do not
        ' parse.
        If str.Length > 0 Then
            For Each item As String In Split(str, ",")
                Dim value As Integer = 0
                If Integer.TryParse(item, value) Then
                    _limitRemoteDivisionKeys.Add(value)
                End If
            Next
        End If

        str = FixedDatas.ReadFixedDataString(dt, dr, "LimitSystemRemoteControllers", "")
        If str.Length > 0 Then
            For Each item As String In Split(str, ",")
                Dim value As Integer = 0
                If Integer.TryParse(item, value) Then
                    ' A repeated controller key makes Dictionary.Add throw.
                    _limitSystemRemoteControllers.Add(value, Nothing)
                End If
            Next
        End If

        _ductCalcFactor = FixedDatas.ReadFixedDataString(dt, dr, "DuctCalcFactor", "")

        _ductSensibleFormula = FixedDatas.ReadFixedDataString(dt, dr, "DuctSensibleFormula", "")

        _volume_HeatEx = FixedDatas.ReadFixedDataDecimal(dt, dr, "Hex_Volume", 0)
        _volume_IndoorType = FixedDatas.ReadFixedDataDecimal(dt, dr, "Indoor_Volume", 0)
        _volume_FSSV_Liq = FixedDatas.ReadFixedDataDecimal(dt, dr, "FSSV_Liquid", 0)
        _volume_FSSV_Gas = FixedDatas.ReadFixedDataDecimal(dt, dr, "FSSV_Gas", 0)
        _r32mREL = FixedDatas.ReadFixedDataDecimal(dt, dr, "R32mREL", 0)


    End Sub

    ''' <summary>
    ''' Replaces the stored keys with objects from the FixedDatas collections, so it must run after
    ''' those collections hold their items. _systemDivisions, _options and _remoteControllers are
    ''' used without a Nothing check, so ReadFieldXML or MakeDummyItem must have created them first.
    ''' Unmatched keys keep a Nothing value in the main dictionaries but are removed from the limit
    ''' collections. Running it again overwrites the values by key with the current lookups.
    ''' </summary>
    Public Sub ReLinkRelation()

        If FixedDatas.IndoorUnitDivisions.Contains(_divisionKey) Then
            _division = FixedDatas.IndoorUnitDivisions(_divisionKey)
        End If

        ' Keys.ToList takes a snapshot of the keys, so values can be assigned while looping over
        ' them.
        For Each key As Integer In _systemDivisions.Keys.ToList
            If FixedDatas.SystemDivisions.Contains(key) Then
                _systemDivisions(key) = FixedDatas.SystemDivisions(key)
                ' Any linked RAC division makes the unit a RAC unit and clears _isLC, overriding
                ' the isLC given to ReadFieldXML.
                If FixedDatas.SystemDivisions(key).SystemModelKey = SystemModels.RAC Then
                    _isLC = False
                    _isRAC = True
                End If
            End If
        Next

        For Each key As Integer In _options.Keys.ToList
            If FixedDatas.IndoorUnit_Options.Contains(key) Then
                _options(key) = FixedDatas.IndoorUnit_Options(key)
            End If
        Next
        ' These three dictionaries are checked for Nothing before their keys are walked.
        If _connects IsNot Nothing Then
            For Each key As Integer In _connects.Keys.ToList
                If FixedDatas.IndoorUnit_Options.Contains(key) Then
                    _connects(key) = FixedDatas.IndoorUnit_Options(key)
                End If
            Next
        End If
        If _localOps IsNot Nothing Then
            For Each key As Integer In _localOps.Keys.ToList
                If FixedDatas.IndoorUnit_Options.Contains(key) Then
                    _localOps(key) = FixedDatas.IndoorUnit_Options(key)
                End If
            Next
        End If
        If _panels IsNot Nothing Then
            For Each key As Integer In _panels.Keys.ToList
                If FixedDatas.IndoorUnit_Options.Contains(key) Then
                    _panels(key) = FixedDatas.IndoorUnit_Options(key)
                End If
            Next
        End If
        ' _defaultPanel is assigned only on a match; a missing key leaves its earlier value in
        ' place.
        If FixedDatas.IndoorUnit_Options.Contains(_defaultPanelKey) Then
            _defaultPanel = FixedDatas.IndoorUnit_Options(_defaultPanelKey)
        End If

        For Each key As Integer In _remoteControllers.Keys.ToList
            If FixedDatas.RemoteControllers.Contains(key) Then
                _remoteControllers(key) = FixedDatas.RemoteControllers(key)
            End If
        Next

        ' _includeRemoteController is likewise assigned only when the key is found, so key 0
        ' without a matching controller leaves it Nothing.
        If FixedDatas.RemoteControllers.Contains(_includeRemoteControllerKey) Then
            _includeRemoteController = FixedDatas.RemoteControllers(_includeRemoteControllerKey)

        End If

        ' ReadFieldXML creates both limit collections together. The Nothing check lets a unit from
        ' MakeDummyItem, which creates neither, pass through.
        If _limitRemoteDivisionKeys IsNot Nothing AndAlso _limitSystemRemoteControllers IsNot Nothing Then

            ' Walks backward so RemoveAt does not shift the items still to be visited. Example:
            ' keys {2, 9, 4} with 9 unknown visits 4, removes 9, then checks 2.
            For index = _limitRemoteDivisionKeys.Count - 1 To 0 Step -1
                Dim value = _limitRemoteDivisionKeys(index)
                If FixedDatas.SystemDivisions.Contains(value) = False Then
                    _limitRemoteDivisionKeys.RemoveAt(index)
                End If
            Next

            For index = _limitSystemRemoteControllers.Count - 1 To 0 Step -1
                ' Takes each key by its position in Keys. Going from the last position down means
                ' a removal affects only positions already visited.
                Dim key = _limitSystemRemoteControllers.Keys(index)
                If FixedDatas.RemoteControllers.Contains(key) Then
                    _limitSystemRemoteControllers(key) = FixedDatas.RemoteControllers(key)
                Else
                    _limitSystemRemoteControllers.Remove(key)
                End If
            Next
        End If


    End Sub
    ''' <summary>
    ''' Turns this item into a hidden placeholder named No Indoorunit. It is open to every region
    ''' that has a Region_ModelEnums entry, to every cycle and to every system division, with empty
    ''' option, panel, controller and PMV collections. It does not create the limit collections, the
    ''' add-charge lists or _allowSingleSystem.
    ''' </summary>
    Public Sub MakeDummyItem()

        _divisionKey = 0
        _modelName = "No Indoorunit"
        _hideFlag = True 'HideFlg

        _regionKeys = New List(Of SecondRegionKeys)
        For Each value As SecondRegionKeys In [Enum].GetValues(GetType(SecondRegionKeys))
            ' The value 0 is skipped even when Region_ModelEnums contains it.
            If FixedDatas.Region_ModelEnums.ContainsKey(value) AndAlso value <> 0 Then
                _regionKeys.Add(value)
            End If
        Next
        _cycle = New List(Of Integer)
        ' All three CycleKeys values, None included, are listed.
        _cycle.AddRange({CycleKeys.None, CycleKeys.Hz50, CycleKeys.Hz60})
        _systemDivisions = New Dictionary(Of Integer, Object)
        ' Stores the division objects themselves, so the placeholder needs no ReLinkRelation to
        ' link them.
        For Each div As FixedSystemDivision In FixedDatas.SystemDivisions
            _systemDivisions.Add(div.Key, div)
        Next
        _notCombinedTypes = New List(Of IndoorunitTypes)
        _imageName = "empty"
        _options = New Dictionary(Of Integer, FixedIndoorUnit_Option)
        _connects = New Dictionary(Of Integer, FixedIndoorUnit_Option)
        _localOps = New Dictionary(Of Integer, FixedIndoorUnit_Option)
        _panels = New Dictionary(Of Integer, FixedIndoorUnit_Option)

        _remoteControllers = New Dictionary(Of Integer, FixedRemoteController)
        _connectablePmvDivisions = New List(Of Integer)
        ' Marks the placeholder as LC. A later ReLinkRelation would clear this if any of the
        ' linked divisions has the RAC model.
        _isLC = True
    End Sub

    ''' <summary>
    ''' PMV接続が可能かどうか(non B1変換)
    ''' </summary>
    Public Function ConnectablePMV(Optional div As FixedSystemDivision = Nothing) As Boolean
        ' No division, or a division whose key is not in _connectablePmvDivisions, gives False.
        If div IsNot Nothing Then
            If _connectablePmvDivisions.Contains(div.Key) Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' 表示名の表示
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Shows the model name, which is No Indoorunit for the placeholder item.
        Return _modelName
    End Function
    ''' <summary>
    ''' チューブサイズテキスト取得(non B1変換)
    ''' </summary>
    Public Function GetTubingSizeText() As String
        ' Formats both sizes with one decimal place, gas first; for example, 12.7 and 9.52 give
        ' 12.7 / 9.5.
        Return GasPipeSize.ToString("0.0") & " / " & LiquidPipeSize.ToString("0.0")
    End Function
    Public Function GetVoltageStr(ByVal cycle As CycleKeys) As String
        ' Any cycle other than Hz50, None included, selects the 60 Hz value. GetCycleStr,
        ' GetMOCPValue and GetMCAValue follow the same rule.
        If cycle = CycleKeys.Hz50 Then
            Return _voltageStr50
        Else
            Return _voltageStr60
        End If
    End Function
    Public Function GetCycleStr(ByVal cycle As CycleKeys) As String
        If cycle = CycleKeys.Hz50 Then
            Return _cycleStr50
        Else
            Return _cycleStr60
        End If
    End Function
    Public Function GetMOCPValue(ByVal cycle As CycleKeys) As Decimal
        If cycle = CycleKeys.Hz50 Then
            Return _mOCPValue50
        Else
            Return _mOCPValue60
        End If
    End Function
    Public Function GetMCAValue(ByVal cycle As CycleKeys) As Decimal
        If cycle = CycleKeys.Hz50 Then
            Return _mCAValue50
        Else
            Return _mCAValue60
        End If
    End Function

    Public Function GetCapacity(reidan As CoolHeatKeys, Optional ou As OutdoorUnit = Nothing) As Decimal
        ' Any nonzero CoolHeatKeys value returns the plain heating capacity, never
        ' _heatCapacityMax; only 0 returns the cooling capacity.
        If reidan <> 0 Then
            Return _heatCapacity
        Else
            Return _coolCapacity
        End If

    End Function

    Public Function AutoSizeCapacityRatio(systemDivision As FixedSystemDivision) As Decimal

        ' Gives 100 for every system division.
        Return 100
    End Function

    ''' <summary>この機種の室内機が配管 tb に接続されているか</summary>
    Public Function IsConnectable(ByVal tb As Tube) As Boolean
        ' A Nothing tube is never connected. Otherwise the unit counts as connected when an
        ' IndoorUnit in the tube's InItems or OutItems has, as its Master(False), this exact
        ' object, compared by reference.
        If tb Is Nothing Then Return False
        Return tb.InItems.OfType(Of IndoorUnit).Any(Function(iu) iu.Master(False) Is Me) _
            OrElse tb.OutItems.OfType(Of IndoorUnit).Any(Function(iu) iu.Master(False) Is Me)
    End Function

    Public Function IsAbleDxCoil(dxType As DxIFType, Optional secondRegion As SecondRegionKeys = SecondRegionKeys.None, Optional isDxOnly As Boolean = False) As Boolean

        ' When SelectableDxRegion returns False, every DX interface type is accepted and none of
        ' the checks below run.
        If SelectableDxRegion() = False Then
            Return True
        End If

        ' For the two chamber DX coil types, TCC is refused. ACETC needs SpecialActionKey 冷却除湿
        ' with a chamber and なし without one, and TCTC needs 全熱 in both cases. Any other interface
        ' type goes on to the DXKit_Details check.
        Select Case Me.Division.TypeEnum
            Case FixedIndoorUnitDivision.TypeEnums.チャンバー付DXコイル
                If dxType = DxIFType.TCC Then
                    Return False
                ElseIf dxType = DxIFType.ACETC Then
                    If SpecialActionKey <> DehumidificationType.冷却除湿 Then Return False
                ElseIf dxType = DxIFType.TCTC Then
                    If SpecialActionKey <> DehumidificationType.全熱 Then Return False
                End If
            Case FixedIndoorUnitDivision.TypeEnums.チャンバーなしDXコイル
                If dxType = DxIFType.TCC Then
                    Return False
                ElseIf dxType = DxIFType.ACETC Then
                    If SpecialActionKey <> DehumidificationType.なし Then Return False
                ElseIf dxType = DxIFType.TCTC Then
                    If SpecialActionKey <> DehumidificationType.全熱 Then Return False
                End If
            Case Else
                ' Non-DX divisions return here without the DXKit_Details check: False when only DX
                ' units are wanted, otherwise True.
                If isDxOnly Then
                    Return False
                Else
                    Return True
                End If
        End Select

        ' A chamber DX coil that passed the checks above is accepted only when
        ' FixedDatas.DXKit_Details has a row whose SetKey equals this unit's key.
        If Not FixedDatas.DXKit_Details.Where(Function(dt) dt.SetKey = _key).Any Then Return False Else Return True
    End Function

    Public Function ImageViewName(ByVal isTopView As Boolean) As String

        ' Example: a top view of a unit with key 5 and CadNameFloor ABC gives ABC@TopView, and an
        ' empty CadNameFloor gives an empty string. Key 0, or any non-top view, uses ImageName
        ' with its noimageiu fallback.
        If isTopView Then
            If Me.Key = 0 Then
                Return ImageName()
            Else

                If Me.CadNameFloor.Length > 0 Then
                    Return Me.CadNameFloor & "@TopView"
                Else
                    Return ""
                End If
            End If

        Else
            Return ImageName()
        End If

    End Function

    Public Function FanPowerText(ByVal cycle As CycleKeys) As String
        ' Unlike GetVoltageStr, only Hz60 selects the 60 Hz text. Any other cycle, None included,
        ' gives String.Empty.
        If cycle = CycleKeys.Hz50 Then
            Return _fanPowerText50
        ElseIf cycle = CycleKeys.Hz60 Then
            Return _fanPowerText60
        Else
            Return System.String.Empty
        End If
    End Function
#End Region

End Class
