' Models one indoor unit of a tubing system: it holds the selected fixed model, design
' temperatures, control wiring, duct and capability results, and the remote controllers chosen for
' the unit. Both constructors create empty collections, mark the unit as new and call
' SetDefaultValues, which derives the 1-based order, the design temperatures and the DX correction
' flags from the owning collection's tubing system. Many members fall back to 0, False or Nothing
' when the model, owner collection, tubing system or document is absent. Default remote selection
' starts in SetIndoorunitDefaultRemoteController, which only for a new unit with a model and an
' empty controller list asks GetUsableRMC for one candidate. GetUsableRMC narrows the controller
' catalogue by the model's allowed keys, by CheckLimitedRemoteControllers and by the document's
' age number, then prefers the configured default over a controller matching the model's included
' one.
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports MultiLanguageUtility

Imports ST.Common
Imports ST.Common.Duct

<Serializable()>
Partial Public Class IndoorUnit
    Inherits SpgDocumentCountKeyObjectItemBase(Of IndoorUnits, IndoorUnit)

#Region " プロパティ/メソッド/イベント 変数宣言 "

    ''' <summary>
    ''' GetUsableRMC, SetProjectDefaultFanSpeed and SetIndoorunitDefaultRemoteController read the
    ''' model through this field directly, while the other members here go through Master(...).
    ''' </summary>
    Private _master As FixedIndoorUnit = Nothing
    Private _masterDivision As FixedIndoorUnitDivision = Nothing
    ''' <summary>
    ''' 1-based position of the unit in its owner collection, set by SetDefaultValues only when an
    ''' owner collection exists; otherwise it stays 0.
    ''' </summary>
    Private _order As Integer
    Private _drawingNumber As String = ""
    Private _temperature As TemperatureBase = Nothing
    Private _elevation As Decimal = 0
    Private _isAutomaticElevation As Boolean = False
    Private _timer As Boolean = False
    Private _relayBoard As Boolean = False
    Private _remoteControllerCount As Integer = 0
    Private _controlWiringGroupKey As Integer = 0
    Private _remoteControllerError As RemoteControllerErrorState = RemoteControllerErrorState.None
    Private _groupControlWiringError As Boolean = False
    Public Property TemporaryModelName As String = "" '00000310 AIMS'
    ''' <summary>
    ''' Remote controllers of the unit; both constructors start it empty, and
    ''' SetIndoorunitDefaultRemoteController either clears it (no model) or adds one default
    ''' controller when it is empty.
    ''' </summary>
    Private _rmControllers As List(Of FixedRemoteController) = Nothing

    ''' <summary>
    ''' Both constructors give this an empty list, so it is not Nothing after construction.
    ''' </summary>
    Private _accessories_OLD As List(Of FixedControllerBase) = Nothing

    Public Property Address As ControllerAddressItem = Nothing
    Public Property ShapeGroupKey As String = ""
    Private _isAllFreshAir As Boolean = False
    ''' <summary>
    ''' For a value type, Nothing means the type's default, so this starts at 0; the same holds for
    ''' the Boolean and Decimal members below that are initialised to Nothing (False and 0).
    ''' </summary>
    Public Property WindVolume As Integer = Nothing  ' SWorks 1.51
    ''' <remarks>AIMSコントロールのための変更</remarks>
    <NonSerialized> _
    Private _shape As SdoImageShape = Nothing

#Region "XElement読込-二次変換処理 追加分"

    ''' <summary>
    ''' 所属するRoomのキー値を保持します
    ''' </summary>
    ''' <remarks></remarks>
    Private _room As Room = Nothing
    ''' <summary>
    ''' 所属するRoomのキー値を保持します（XML読込時の一時保管）
    ''' </summary>
    ''' <remarks></remarks>
    Public RoomKey As Integer = 0
    ''' <summary>
    ''' IUが所属するFloorのキー値を保持します
    ''' </summary>
    ''' <remarks></remarks>
    Private _floorKey As Integer = 0

#End Region

#Region "制御融通の選定用"
    ''' <summary>
    ''' Starts as False, because Nothing converts to False for a Boolean.
    ''' </summary>
    Public Property IsControlWiringParent As Boolean = Nothing

    Private _accessories As List(Of FixedIndoorUnit_Option) = Nothing

    Private _scheduleTimer As FixedCentralController = Nothing

    '20122-DI-WirelessRemoconSuffix---
    Private _wirelessSender As FixedRemoteController = Nothing
    '-------------------------------'

#End Region

#Region "設計計算の結果を格納する変数"
    ''' <summary>
    ''' These design results start at 0; only the parameterless constructor seeds
    ''' ForDesignEquivalentRatio from the fixed default values.
    ''' </summary>
    Public Property ForDesignPipeLength As Decimal = Nothing
    Public Property ForDesignEquivalentRatio As Decimal = Nothing
    Public Property ForDesignBendCount As Integer = Nothing
    Public Property ForDesignLongBendCount As Integer = Nothing '   'Ver.0.16

    Public Property ForDesignEquivalentLength As Decimal = Nothing

#End Region

    ' Blend mode, rear block, refnet joints, serial numbers, parallel outdoor units, flow-selector
    ' start/end flags and the other values below: not set by this program's data.
    Private _blendMode As AppConst.IndoorUnitBlend = AppConst.IndoorUnitBlend.Normal
    Public Property IsRearBlock As Boolean
    Public Property SerialNumber As String = ""
    Public Property RefnetJoint As Object = Nothing
    Public Property EquivalentLength As Decimal
    Public Property RealMeasurement As Decimal
    Public Property Limit1 As Decimal
    Public Property System As Integer
    Public Property HeatPump As Boolean
    Public Property FSStartEnd As Boolean
    Public Property FSCommon As Boolean
    Public Property FSStartEndSameLevel As Boolean
    Public Property ParallelOu As Object = Nothing
    Public Property SystemTypeDivisionKey As Integer
    Public Property GetSpacePathShort As String = ""
    Public Property SMAPCode As String = ""
    Public Property RefPort As Object = Nothing
    Public Property LdiKey As Integer
    Public Property IsZbypass As Boolean
    Public Property IsLargeFreshAirInfluence As Boolean
    Public Property IsSmallFreshAirInfluence As Boolean
    Public Property GetCapacityRatioTargetKey As FixedIndoorUnit.CapacityRatioTargetKey = FixedIndoorUnit.CapacityRatioTargetKey.NONE

    Public Property ActualSumCapacity_ForFittings As Decimal

    ''' <summary>
    ''' Compares against _blendMode, which this code initialises to Normal, so IsBlendMode(Normal)
    ''' is True for a freshly built unit.
    ''' </summary>
    Public Function IsBlendMode(ByVal mode As AppConst.IndoorUnitBlend) As Boolean
        Return _blendMode = mode
    End Function

    ''' <summary>
    ''' Returns False when Master(LcDummyToReal) yields Nothing; the flag is passed through to
    ''' Master unchanged and the model is looked up twice.
    ''' </summary>
    Public Function IsHeaderBranchKit(ByVal LcDummyToReal As Boolean) As Boolean
        Return Master(LcDummyToReal) IsNot Nothing AndAlso Master(LcDummyToReal).IsHeaderBranchKit
    End Function

    ''' <summary>Auto-size candidates: fixed models of the same division as this unit's model.</summary>
    Public Function CheckModelName(ByVal fiu As FixedIndoorUnit) As Boolean
        ' Example: this unit's model has DivisionKey 4; a candidate with DivisionKey 4 returns
        ' True and one with 6 returns False; without a model the result is False.
        Return Master(False) IsNot Nothing AndAlso fiu.DivisionKey = Master(False).DivisionKey
    End Function

    ''' <summary>Capacity code of the unit's model; 0 without a model.</summary>
    Public ReadOnly Property ActCapa As Decimal
        Get
            If Master(False) Is Nothing Then Return 0
            Return Master(False).CapacityCode
        End Get
    End Property

    ''' <summary>
    ''' The key argument does not change the result: it returns the same model capacity code as
    ''' ActCapa, or 0 without a model.
    ''' </summary>
    Public Function GetShowCapacity(ByVal key As CapacityCodeKeys) As Decimal
        If Master(False) Is Nothing Then Return 0
        Return Master(False).CapacityCode
    End Function

    Public ReadOnly Property OwnerFloor() As Floor
        Get
            ' Returns Nothing instead of looking up when there is no tubing system, no floor
            ' collection, or FloorKey is not among its floors; the Contains test keeps Item from
            ' being called with a missing key.
            If Me.TubingSystem Is Nothing OrElse Me.TubingSystem.Floors Is Nothing OrElse Not Me.TubingSystem.Floors.Contains(Me.FloorKey) Then Return Nothing
            Return Me.TubingSystem.Floors.Item(Me.FloorKey)
        End Get
    End Property

    ''' <summary>配管データ(DX)を格納するS（詳細ページ用）</summary>
    Private _dxDetailTubes As Dictionary(Of DxInnerMark, DxInnerTube)

    ''' <summary>
    ''' DXコントロール端子台を囲む図形の角度
    ''' </summary>
    ''' <remarks></remarks>
    Private _rotateAngle As Integer = 0

    'P-25.06-DX対応 Add --------------------------------------------------------------------
    Private _roomWithin710mofLD As Boolean = False
    ''' <summary>
    ''' Set to True by both constructors; SetIndoorunitDefaultRemoteController assigns a default
    ''' remote controller only while this is True or when isLcNew is passed.
    ''' </summary>
    Private _isNew As Boolean = False

#Region "ダクト計算結果を格納する変数"
    ''' <summary>要求能力 冷房(W)</summary>
    Private _requiredCooling As Decimal = 0
    ''' <summary>要求能力 冷房潜熱(W)</summary>
    Private _requiredSensible As Decimal = 0
    ''' <summary>要求能力 暖房(W)</summary>
    Private _requiredHeating As Decimal = 0

    ''' <summary>機器補正前の システム能力(冷房 定格)</summary>
    Private _capabilityCooling As Decimal = 0
    ''' <summary>機器補正前の システム能力(冷房 潜熱 定格)</summary>
    Private _capabilitySensible As Decimal = 0
    ''' <summary>機器補正前の システム能力(暖房 定格)</summary>
    Private _capabilityHeating As Decimal = 0

    ''' <summary>機器補正後のシステム能力-冷房(定格)</summary>
    Private _correctedCooling As Decimal = 0
    ''' <summary>機器補正後のシステム能力-冷房 潜熱(定格)</summary>
    Private _correctedSensible As Decimal = 0
    ''' <summary>機器補正後のシステム能力-暖房(定格)</summary>
    Private _correctedHeating As Decimal = 0

    ''' <summary>冷房能力不足フラグ</summary>
    Private _coolingError As Boolean = False
    ''' <summary>顕熱能力不足フラグ</summary>
    Private _sensibleError As Boolean = False
    ''' <summary>暖房能力不足フラグ</summary>
    Private _heatingError As Boolean = False
#End Region

    Private _dxControlName_1 As String = ""
    Private _dxControlName_2 As String = ""
    Private _dxControlName_3 As String = ""
    Private _dxControlName_4 As String = ""
    Private _dxControlName_5 As String = ""
    Private _dxControlName_6 As String = ""
    Private _dxControlElevation_1 As Decimal = 0
    Private _dxControlElevation_2 As Decimal = 0
    Private _dxControlElevation_3 As Decimal = 0
    Private _dxControlElevation_4 As Decimal = 0
    Private _dxControlElevation_5 As Decimal = 0
    Private _dxControlElevation_6 As Decimal = 0

    Private _systemDivisonPipingKey As Integer = 0
    ''' <summary>FlexAirユニットコレクション</summary>
    Private _flexAirUnits As SortedList(Of FlexAirUnitPos, FlexAirUnit)
    ''' <summary>FlexAir合計容量によるBoxブランチコレクション</summary>
    Private _flexAirInnerBranch As List(Of FixedBranch)
    ''' <summary>FlexAir合計容量によるBoxヘッダー</summary>
    Private _flexAirInnerHeader As FixedHeaderBranch = Nothing
    ''' <summary>FlexAir配管データコレクション</summary>
    Private _flexAirInnerTubes As Dictionary(Of FlexAirTubePos, FlexAirTube)

    Private _flexAirUseBranch As FlexAirInternalBranch = FlexAirInternalBranch.BranchY

    ''' <summary>機器補正有り/無し　冷房</summary>
    ''' <remarks></remarks>
    Private _dxCorrect_Cool As Boolean = True

    ''' <summary>機器補正有り/無し　暖房</summary>
    ''' <remarks></remarks>
    Private _dxCorrect_Heat As Boolean = True

    ''' <summary>TCCの配置</summary>
    ''' <remarks>Ver.0.26</remarks>
    Private _tccPosition As TCC_Positions = TCC_Positions.Right

#Region "AHU"
    Private _ahuImageName As String = ""
    Private _ahuWidth As Single = 0.0F
    Private _ahuHeight As Single = 0.0F
#End Region

    ''' <summary>潜熱不足500W以内マージン</summary>
    ''' <remarks></remarks>
    Private _sensibleMargin As Integer = 0

    ''' <summary>冷房不足2000W以内マージン</summary>
    ''' <remarks></remarks>
    Private _coolMargin As Integer = 0

    Private _ductSensible As Decimal = 0
    Private _ductSensibleRate As Decimal = 0
    Private _ductSensibleTD As Decimal = 0

    Private _pmvRoom As Room = Nothing
    Private _pmvRoomUnoccupied As Boolean = False
    Private _pmvRoomNameText As Comment
    Private _pmvRoomNameShapeKey As Integer = 0
    Public PMVRoomKey As Integer = 0

#Region "PMV"
    Protected _pmvConnect As Boolean = Nothing
    Protected _pMVElevation As Decimal = 0
    Protected _pMVtoIULength As Decimal = 0
#End Region


#Region "Optional"

#Region "Draw情報格納"
    Private _showBlowoff As Boolean = False
#End Region
#End Region

    ''' <summary>
    ''' 高潜熱フラグ(顕熱比0.6以下フラグ)
    ''' </summary>
    ''' <remarks></remarks>
    Protected _highSensible As Boolean = False

#Region "PIボタン追加機能(Ver.0.43)"

    ''' <summary>
    ''' XMLのみ保持。DB登録時にはセットしない
    ''' </summary>
    ''' <remarks>比例制御に変更で、不使用となった</remarks>
    Protected _requireAirVolume As Decimal = 0

    ''' <summary>
    ''' XMLのみ保持。DB登録時にはセットしない
    ''' </summary>
    ''' <remarks>比例制御に変更で、不使用となった</remarks>
    Protected _requireStaticPressure As Decimal = 0

    ''' <summary>
    ''' XMLのみ保持。DB登録時にはセットしない
    ''' </summary>
    ''' <remarks>比例制御に変更で、不使用となった</remarks>
    Protected _ductResult As DuctCalcResult = Nothing

#End Region

#End Region


#Region " コンストラクタ "

    '/ <summary>
    '/ デフォルトコンストラクタ
    '/ </summary>
    '/ <remarks></remarks>
    Public Sub New()
        ' No owner and key 0 are passed to the base, so the owner-dependent steps in
        ' SetDefaultValues are skipped and the temperatures keep the TemperatureBase defaults.
        MyBase.New(Nothing, 0)
        Me._accessories_OLD = New List(Of FixedControllerBase)

        Me._accessories = New List(Of FixedIndoorUnit_Option)

        Me.Address = New ControllerAddressItem(Nothing, 0)
        ' With no owner there is no document, so the fan speed detail is built with Nothing.
        Me.FanSpeedDetail = New FanSpeedcoefficient(Nothing)

        Me._rmControllers = New List(Of FixedRemoteController)

        Me.SetDefaultValues()
        ' Only this constructor seeds the design equivalent ratio; it runs after SetDefaultValues,
        ' so the defaults pass cannot overwrite it.
        Me.ForDesignEquivalentRatio = FixedDatas.DefaultValues(1).Value

        Me._dxDetailTubes = New Dictionary(Of DxInnerMark, DxInnerTube)
        Me._flexAirUnits = New SortedList(Of FlexAirUnitPos, FlexAirUnit)
        Me._flexAirInnerBranch = New List(Of FixedBranch)
        Me._flexAirInnerTubes = New Dictionary(Of FlexAirTubePos, FlexAirTube)

        ' Marks the unit as new so a later SetIndoorunitDefaultRemoteController call may assign a
        ' default remote controller.
        Me._isNew = True

    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="ownerCollection">所有者のコレクション</param>
    ''' <param name="key">キー値</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ownerCollection As IndoorUnits, ByVal key As Integer)
        ' The base receives the owner and key; SetDefaultValues below reads that owner back
        ' through MyBase._ownerCollection.
        MyBase.New(ownerCollection, key)

        Me._accessories_OLD = New List(Of FixedControllerBase)

        Me._accessories = New List(Of FixedIndoorUnit_Option)

        Me.Address = New ControllerAddressItem(Nothing, 0)
        ' The fan speed detail is tied to the owner collection's document when an owner exists.
        If IsNothing(ownerCollection) = False Then
            FanSpeedDetail = New FanSpeedcoefficient(ownerCollection.Document)
        Else
            FanSpeedDetail = New FanSpeedcoefficient(Nothing)
        End If

        Me._rmControllers = New List(Of FixedRemoteController)
        Me._dxDetailTubes = New Dictionary(Of DxInnerMark, DxInnerTube)
        Me._flexAirUnits = New SortedList(Of FlexAirUnitPos, FlexAirUnit)
        Me._flexAirInnerBranch = New List(Of FixedBranch)
        Me._flexAirInnerTubes = New Dictionary(Of FlexAirTubePos, FlexAirTube)

        Me._isNew = True
        ' Runs after every collection exists and before the unit name is generated, so the order,
        ' temperatures and correction flags are in place when AutoNaming is called.
        Me.SetDefaultValues()

        Me.UnitName = AutoNaming(True, "", Nothing, Nothing)


    End Sub

    '/ <summary>
    '/ デフォルト値を設定します
    '/ </summary>
    '/ <remarks></remarks>
    Protected Sub SetDefaultValues()

        ' Example: a unit at IndexOf 0 gets _order 1, at IndexOf 2 gets 3; without an owner the
        ' order is left unchanged.
        If IsNothing(MyBase._ownerCollection) = False Then
            Me._order = Me.IndexOf + 1
        End If

        ' A fresh TemperatureBase replaces any existing one before defaults are filled, so calling
        ' SetDefaultValues again discards earlier temperature edits.
        Me._temperature = New TemperatureBase
        Me.SetDefaultTemperature()

        If IsNothing(MyBase._ownerCollection) = False Then
            If IsNothing(MyBase._ownerCollection.TubingSystem) = False Then

                ' Copies the tubing system's DX correction flags; without a tubing system both
                ' keep their initial True.
                Me._dxCorrect_Cool = MyBase._ownerCollection.TubingSystem.DxCorrect_Cool
                Me._dxCorrect_Heat = MyBase._ownerCollection.TubingSystem.DxCorrect_Heat

            End If
        End If

    End Sub

    ''' <summary>
    ''' デフォルト値を設定します
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetDefaultTemperature()

        Dim temp As TemperatureBase = Me._temperature

        ' Nothing is written unless the owner collection, its tubing system and the system
        ' division all exist; in that case the temperatures keep their current values.
        If IsNothing(MyBase._ownerCollection) = False Then
            If IsNothing(MyBase._ownerCollection.TubingSystem) = False Then
                If IsNothing(MyBase._ownerCollection.TubingSystem.SystemDivision) = False Then

                    Dim systemDiv As FixedSystemDivision = MyBase._ownerCollection.TubingSystem.SystemDivision

                    ' The fresh-air conditions apply when the system division is fresh-air or
                    ' chkAFA is set on this unit; otherwise the inner design conditions apply.
                    ' Each branch writes the same four values (DB and WB cooling, RH cooling, DB
                    ' heating); the other temperature fields keep their current values.
                    If systemDiv.IsFreshAir = True OrElse Me.chkAFA = True Then

                        temp.WB.Cooling = MyBase._ownerCollection.TubingSystem.FreshAirCondition.WB.Cooling

                        temp.DB.Heating = MyBase._ownerCollection.TubingSystem.FreshAirCondition.DB.Heating
                        temp.DB.Cooling = MyBase._ownerCollection.TubingSystem.FreshAirCondition.DB.Cooling

                        temp.RH.Cooling = MyBase._ownerCollection.TubingSystem.FreshAirCondition.RH.Cooling

                    Else

                        temp.DB.Cooling = MyBase._ownerCollection.TubingSystem.InnerDesignCondition.DB.Cooling
                        temp.WB.Cooling = MyBase._ownerCollection.TubingSystem.InnerDesignCondition.WB.Cooling
                        temp.RH.Cooling = MyBase._ownerCollection.TubingSystem.InnerDesignCondition.RH.Cooling

                        temp.DB.Heating = MyBase._ownerCollection.TubingSystem.InnerDesignCondition.DB.Heating

                    End If

                End If
            End If
        End If

    End Sub

    ''' <summary>Refフリー対応 プロジェクトデフォルト風量をセットする！</summary>
    ''' <param name="doc"></param>
    ''' <remarks></remarks>
    Public Sub SetProjectDefaultFanSpeed(ByVal doc As Document)
        ' FanSpeed is left unchanged when either the model or the document is Nothing; otherwise
        ' the document picks the project default from the model's own fan speed list.
        If Not Me._master Is Nothing AndAlso Not doc Is Nothing Then
            'プロジェクトデフォルト風量を上書きする（デフォルトは２階で中風量）
            Me.FanSpeed = doc.GetProjectDefaultFanSpeed(Me._master.FanSpeeds)
        End If
    End Sub

#End Region

#Region "GetUsableRMC"
    ''' <summary>
    ''' インドアユニットを制御するのに使用可能なリモコンをあらか“検索"します。
    ''' </summary>
    ''' <returns>台数に関係なく任意の１台目のリモコン</returns>
    ''' <remarks>呼び出し元で台数分のリモコンをセットします。</remarks>
    ''' <histroy>
    ''' 1.2.0 本メソッドの台数に応じてリモコンをセットする不具合の修正
    ''' </histroy> 
    Public Function GetUsableRMC(Optional ByVal appCfgRMC As FixedRemoteController = Nothing) As FixedRemoteController

        ' Any missing link in the owner, tubing system, document chain gives Nothing; the age
        ' number below is then read through the owner collection's Document.
        If Me._ownerCollection Is Nothing Then Return Nothing
        If Me._ownerCollection.TubingSystem Is Nothing Then Return Nothing
        If Me._ownerCollection.TubingSystem.Document Is Nothing Then Return Nothing

        '戻り値変数
        Dim usableRmc As FixedRemoteController = Nothing
        Dim ageNo As AgeNumber = Me._ownerCollection.Document.AgeNumber

        '検索に使用するフィールド
        Dim fxIndoorUnit As FixedIndoorUnit = Me._master
        ' The model is dereferenced below without its own null check, so it must be set before
        ' calling; SetIndoorunitDefaultRemoteController returns early when it is not.
        Dim userate As IEnumerable(Of FixedRemoteController)
        Dim keys As IEnumerable(Of Integer) = Nothing

        'フィルタリングに必要な情報を取得します
        'リモコン制限値
        'ブランチは製品選択中は固定値なので参照しない
        Dim fxSystemDivision As FixedSystemDivision = Nothing
        If If(Me._ownerCollection IsNot Nothing, Me._ownerCollection.TubingSystem, Nothing) IsNot Nothing Then fxSystemDivision = Me._ownerCollection.TubingSystem.SystemDivision


        Dim limitedKeys As IEnumerable(Of Integer) = Nothing
        ' The allowed keys come first from the model's controllers for this system division; only
        ' when that list is empty does it fall back to the keys of the model division's
        ' RemoteControllersNew. If neither yields keys, limitedKeys stays Nothing, keys stays
        ' Nothing and no configured default can be chosen.
        If fxIndoorUnit.RemoteControllers(fxSystemDivision).Count > 0 Then
            limitedKeys = fxIndoorUnit.RemoteControllers(fxSystemDivision).Select(Function(keyValue) keyValue.Key)
        Else

            Dim fxDivision As FixedIndoorUnitDivision = Nothing
            If Not fxIndoorUnit Is Nothing AndAlso Not fxIndoorUnit.Division Is Nothing Then
                fxDivision = fxIndoorUnit.Division
            End If
            If Not fxDivision Is Nothing Then
                'Check.再製品選択時は３ブランチまでなのでデフォルトのブランチに代表のリモコンはない
                limitedKeys = fxDivision.RemoteControllersNew.Select(Function(keyValue) keyValue.Key)
            End If

        End If

        'リモコン使用可能条件が存在するならフィルタリングします（無い場合は１台 )
        If Not limitedKeys Is Nothing AndAlso limitedKeys.Any Then
            ' Candidates are catalogue controllers whose Key is among the allowed keys, then
            ' reduced to those the ceiling panel and options permit.
            userate = FixedDatas.RemoteControllers.Where(
            Function(
                    rmc2) (
                    limitedKeys.Contains(rmc2.Key)))
            userate = userate.Where(Function(rmc2) CheckLimitedRemoteControllers(rmc2))

            'PDM.品管検討No.256-対応.冷媒区分＝NEWの
            If ageNo = AgeNumber.TypeNew Then
                'For PDM_No.256-Wired/Wireless___Start
                Dim NewRemocon As IEnumerable(Of FixedRemoteController) = userate.Where(Function(rmc) rmc.AgeNumber = AgeNumber.TypeNew)
                ' For a document of the new age type only controllers of that same age type
                ' remain; other documents keep every candidate.
                keys = NewRemocon.Select(Function(rmc) (rmc.Key))
                'For PDM_No.256-Wired/Wireless___End
            Else
                keys = userate.Select(Function(rmc) rmc.Key)
            End If
        End If

        'デフォルトリモコン・デフォルト風量対応
        Dim rmcFrAppCfg As FixedRemoteController = Nothing
        ' keys is a deferred LINQ query, so Any and each Contains re-run the whole filter chain
        ' over FixedDatas.RemoteControllers.
        If Not keys Is Nothing AndAlso keys.Any Then

            'App.configと比較して該当する場合のみセット
            If appCfgRMC Is Nothing Then
                ' Example: with keys {3, 5}, a configured default key 5 is taken and key 7 is
                ' ignored; when appCfgRMC is passed the same test is made with its Key instead of
                ' the AppConfig default.
                Dim appCfg As AppConfig = _ownerCollection.TubingSystem.Document.AppConfig
                If Not _ownerCollection.TubingSystem.Document.AppConfig.DefaultRemoteController Is Nothing AndAlso
                keys.Contains(appCfg.DefaultRemoconKey) Then
                    rmcFrAppCfg = appCfg.DefaultRemoteController
                End If
            Else
                If keys.Contains(appCfgRMC.Key) Then
                    rmcFrAppCfg = appCfgRMC
                End If
            End If

        End If

        'リモコン番号対応していないインドアユニットの場合リモコンを含んでいる場合
        Dim rmcFrIncRmc As FixedRemoteController = Nothing
        ' Independent of keys: searches the catalogue for controllers whose IncludeRemoteKeys
        ' contain the model's included controller key, applies the same age filter and takes the
        ' first in catalogue order.
        If fxIndoorUnit.IncludeRemoteController IsNot Nothing Then
            Dim incRmcKey As Integer = fxIndoorUnit.IncludeRemoteController.Key
            Dim incRmc As IEnumerable(Of FixedRemoteController) = FixedDatas.RemoteControllers.Where(Function(rmc As FixedRemoteController) Not rmc.IncludeRemoteKeys Is Nothing AndAlso rmc.IncludeRemoteKeys.Contains(incRmcKey))
            'PDM.品管検討No.256-対応.冷媒区分＝NEWの
            If ageNo = AgeNumber.TypeNew Then
                'For PDM_No.256-Wired/Wireless___Start
                incRmc = incRmc.Where(Function(fxRMC) fxRMC.AgeNumber = AgeNumber.TypeNew)
                'For PDM_No.256-Wired/Wireless___End
            End If
            rmcFrIncRmc = incRmc.Select(Function(rmc) rmc).FirstOrDefault
        End If

        'First or Default ----------------------------------------------------------------------------------------------------------------------------------------------------
        If Not rmcFrAppCfg Is Nothing Then
            ' Priority is the configured default, then the included-controller match, else
            ' Nothing; SetIndoorunitDefaultRemoteController adds nothing when Nothing comes back.
            usableRmc = rmcFrAppCfg
        ElseIf Not rmcFrIncRmc Is Nothing Then
            usableRmc = rmcFrIncRmc
        Else
            usableRmc = Nothing
            'リモコン指定が内蔵の場合は選ぶとエラーになる
        End If

        '戻り'
        Return usableRmc

    End Function
#End Region
#Region "CheckLimitedRemoteControllers"
    ''' <summary>
    ''' 指定されたリモコンが"リモコン最大台数制限-ミ"的に使用可能かを判定します
    ''' </summary>
    ''' <param name="rm">判定に利用する対象のリモコン情報</param>
    ''' <returns>利用可能な場合、Trve</returns>
    ''' <remarks>TCデフォルトリモコン・台数制限:全リモコン</remarks>
    Private Function CheckLimitedRemoteControllers(ByVal rm As FixedRemoteController) As Boolean

        Dim value As Boolean

        '●収集
        Dim limitedRMCs As New List(Of Integer)

        'シーリングパネルの制限リモコン
        If Not Me.CeilingPanel Is Nothing Then
            ' Remote keys restricted by the ceiling panel are gathered first.
            limitedRMCs.AddRange(Me.CeilingPanel.LimitedRemocons)
        End If

        'シーリングパネル以外のオプション品の制限リモコン
        If Not Me.Accessories Is Nothing Then
            ' Each accessory option's restricted keys are appended; duplicates are harmless
            ' because the list is only tested with Any and Contains.
            For Each opt As FixedIndoorUnit_Option In Me.Accessories

                limitedRMCs.AddRange(opt.LimitedRemocons)

            Next
        End If

        '●判定
        If limitedRMCs.Any() Then
            ' Example: panel restrictions {10} and an option's {12} allow keys 10 and 12 and
            ' reject 11; with no restrictions at all every controller passes.
            value = limitedRMCs.Contains(rm.Key)
        Else
            value = True
        End If

        Return value
    End Function
#End Region
#Region "SetIndoorunitDefaultRemoteController"
    ''' <summary>
    ''' インドアユニットを制御するのに使用可能なリモコンをあらかじめ"セット"します。
    ''' </summary>
    ''' <param name="isLcNew">Localインポートの新規追加時にTrueを設定し、通常のDefault設定を上書きします</param>
    ''' <remarks>ユーザーの任意設定で変更されるため。セット前かを必ずチェック</remarks>
    Public Sub SetIndoorunitDefaultRemoteController(Optional ByVal isLcNew As Boolean = False)

        ' 冷媒区分AGE対応で使用可能なリモコンのソートは，冷媒区分で
        If Me._isNew OrElse isLcNew Then

            ' Dummy units and units without the owner, tubing system, document chain are left
            ' untouched.
            If Not Me.isDummy AndAlso Not Me._ownerCollection Is Nothing AndAlso
                Not Me._ownerCollection.TubingSystem Is Nothing AndAlso
                    Not Me._ownerCollection.TubingSystem.Document Is Nothing Then

                '使用可能リモコンの判定時には、現在登録されているリモコンが使用できない可能性が在るので
                '"使用可能な"リモコンセットを作成して、上書きするような形にする。

                Dim iud As FixedIndoorUnit = Me._master
                Dim docuemnt As Document = Me._ownerCollection.TubingSystem.Document

                ' Without a model the controller list is emptied and nothing is chosen; this early
                ' return also keeps GetUsableRMC from being reached with no model.
                If iud Is Nothing Then
                    '台数分右クリック"一括選択"から削除した。
                    '① 通常は必ず設定されているので、PDMのように必ず設定されているようになったら例外を出す。
                    Me._rmControllers.Clear()
                    Return
                End If

                ' A default is added only when the unit has no remote controllers yet and is not a
                ' follower in group control, so a user's existing choice is kept and followers get
                ' none; at most one controller is added here.
                If Me.RemoteControllers.Count = 0 AndAlso Not Me.GroupControl = GlobalModule.GroupControlStats.Follwer Then

                    '2.変更後'
                    Dim rmc As FixedRemoteController = Me.GetUsableRMC(Nothing)
                    'DefaultRmcがStandardでない場合
                    If Not rmc Is Nothing Then Me._rmControllers.Add(rmc)

                End If

            End If
        End If
    End Sub

#End Region

End Class
