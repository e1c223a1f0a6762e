''' <summary>
''' Holds the catalog data for one outdoor unit model, or for a combination of several, and answers
''' the selection questions the rest of the program asks about it. ReadFieldXML copies one DataRow
''' into the protected fields, but stores links to divisions, set units and options only as integer
''' keys. ReLinkRelation must then run, once every unit and option is loaded, to turn those keys
''' into object references and gather the unit's limit values. SetFactor instead builds a
''' combination unit in place from member units, summing their capacities and borrowing limits and
''' formulas from a matching catalog unit or from a free-combination property. The read-only
''' properties expose the protected fields, and EnableOu, ImageViewName, UnitCount and
''' GetRankParcent derive answers from them.
''' </summary>
<Serializable()>
Public Class FixedOutdoorUnit

    Inherits DataFixedKeyObjectItemBase(Of FixedOutdoorUnits, Integer, FixedOutdoorUnit)

#Region "定数"
    ''' <summary>この文字列が品番に含まれている場合対塩害仕様モデルとする</summary>
    ''' <remarks>対塩害仕様モデルを示す追加コード</remarks>
    Protected Const _antiSoltDamageModelAdditionalCode As String = "Z"
    ''' <summary>この文字列が品番に含まれている場合重対塩害仕様モデルとする</summary>
    ''' <remarks>重対塩害仕様モデルを示す追加コード</remarks>
    Protected Const _antiHeavySoltDamageModelAdditionalCode As String = "ZG"
    ''' <summary>この文字列が品番に含まれている場合遠冷媒配管モデルとする</summary>
    ''' <remarks>遠冷媒配管モデルを示す追加コード</remarks>
    Protected Const _geckoSpecAdditionalCode As String = "PG"
#End Region

#Region "旧版の定義"
    ''' <summary>(旧)本体方式区分</summary>
    Public DivisionOld As FixedSystemDivision = Nothing
    ''' <summary>(旧)種類区分</summary>
    Public Type As Integer
    ''' <summary>(旧)配管テーブルKey</summary>
    Public TubingTableKey As Integer
#End Region

    ' FlexAir outdoor unit type and capacity: not set by this program's data.
    Public Enum Types
        ''' <summary>
        ''' Only one member is declared, and its value is -1, which differs from the 0 that
        ''' _typeEnum holds when the TypeEnum column reads as its fallback.
        ''' </summary>
        VRF_AIR = -1
    End Enum
    ''' <summary>
    ''' Nested holder for a single capacity code, with one shared instance.
    ''' </summary>
    Public Class FixedCapacities
        ''' <summary>
        ''' The reference is Shared and ReadOnly, so it cannot be replaced, but its Code field is
        ''' public and writable, so a change made through it is seen by every user of Fixed_25.
        ''' </summary>
        Public Shared ReadOnly Fixed_25 As New FixedCapacities()
        ''' <summary>
        ''' -1 is the starting value for every instance, Fixed_25 included.
        ''' </summary>
        Public Code As Decimal = -1
    End Class
    ' Standard connection capacity column: not set by this program's data, so it reads as 0.
    Public StandardConnectionCapacity As Decimal?

    ' ----------------------------------------------------------------
    ' 一般情報
    ' ----------------------------------------------------------------
#Region "一般情報"
    ''' <summary>最大台数</summary>
    Public MaxOutdoorUnits As Integer = Nothing

    ''' <summary>必要氷蓄熱ユニット</summary>
    Public NeedIceThermalUnits As Integer = Nothing

    ''' <summary>適用電源タイプキー</summary>
    Public FrequencyKey As Integer = Nothing

    ''' <summary>単位サイズ</summary>
    Public UnitSize As Integer

    ''' <summary>馬力数</summary>
    Public HorsePower As Double

    ' COP,EER等はＤＢに既に持っています

    ''' <summary>冷房所要入力(50Hz)</summary>
    Public Cool50Hz As Decimal

    ''' <summary>冷房所要入力(60Hz)</summary>
    Public Cool60Hz As Decimal

    ''' <summary>暖房所要入力(50Hz)</summary>
    Public Hot50Hz As Decimal

    ''' <summary>暖房所要入力(60Hz)</summary>
    Public Hot60Hz As Decimal

    ''' <summary>ＭＡＸ暖房所要入力(50Hz)</summary>
    Public HotMax50Hz As Decimal

    ''' <summary>ＭＡＸ暖房所要入力(60Hz)</summary>
    Public HotMax60Hz As Decimal

    ''' <summary>単位係数</summary>
    Public UnitCoef As Decimal

    ''' <summary>最小能力</summary>
    Public MinCapacity As Integer

    ''' <summary>最大能力</summary>
    Public MaxCapacity As Integer

    ''' <summary>最大能力（15馬力超）</summary>
    Public MaxCapacityOver15 As Integer

    ''' <summary>冷房最大能力(50Hz)</summary>
    Public CoolMax50Hz As Decimal

    ''' <summary>冷房最大能力(60Hz)</summary>
    Public CoolMax60Hz As Decimal

    ''' <summary>ガス配管サイズ</summary>
    Public GasPipeSize As Decimal = 0

    ''' <summary>吐出配管サイズ</summary>
    Public DischargePipeSize As Decimal = 0

    ''' <summary>液配管サイズ</summary>
    Public LiquidPipeSize As Decimal = 0

    ''' <summary>ヨコ分岐管サイズ</summary>
    Public ReducerGasPipeSize As Decimal = 0

    ''' <summary>ヨコ分岐吐出配管サイズ</summary>
    Public ReducerDischargePipeSize As Decimal = 0

    ''' <summary>ヨコ分岐管液配管サイズ</summary>
    Public ReducerLiquidPipeSize As Decimal = 0

    ' 2016/02/10 追加
    ' フリーコンビネーション時の一律 能力上限、冷媒充填量

    ' 荷重計算で使用する

    ''' <summary>
    ''' フリーコンビネーション時の一律 能力上限
    ''' </summary>
    ''' <remarks>
    ''' MS-DOS Ace からの移行データなので 一応 保管しておくのだけれど
    ''' </remarks>
    Public LimitedCapacity As Integer = 0

    ''' <remarks>品番見直しで項目復活</remarks>
    Public MaxIndoorUnitCapacity As Integer = 0


    ''' <summary>初期冷媒充填量</summary>
    Public InitialCharge As Double = 0

    ''' <summary>補正冷媒量</summary>
    Public RevisionRefrigerant As Double = 0

    ''' <summary>追加充填量　外気 1台毎</summary>
    Public AdditionalChargeEveryOutdoorUnit As Double = 0

    ''' <summary>追加充填量 追加（RAC)</summary>
    Public AdditionalCharge As Double = 0

    ''' <summary>非充填長さ</summary>
    Public NonFillupLength As Double = 0
#End Region

    ' ----------------------------------------------------------------
    ' 冷媒配管工事
    ' ----------------------------------------------------------------
#Region "冷媒配管工事"
    ''' <summary>配管工事長さ</summary>
    ''' <remarks>基本冷媒</remarks>
    Public BasicRefrigerant As Double = 0


    ''' <summary>増量冷媒</summary>
    Public AddRefrigerant As Double = 0

    ''' <summary>チャージレス長さ（シングル時）</summary>
    Public ChargelessRefrigerantSingle As Integer = 0

    ''' <summary>チャージレス長さ（ツイン時）</summary>
    Public ChargelessRefrigerantTwin As Integer = 0

    ''' <summary>チャージレス長さ（トリプル以上時）</summary>
    Public ChargelessRefrigerantOverTriple As Integer = 0

    ''' <summary>追加充填量(1Kg単位）</summary>
    Public AddChargePerUnit As Double = 0

    ''' <summary>室内.外-各々の最大配管長</summary>
    Public MaxTubeLength As Double = 0

    ''' <summary>室内.外-各々の最大配管長（Sub枝管～）</summary>
    Public MaxTubeLength2 As Double = 0

    ''' <summary>室内-外間の最大配管長(分岐管の分岐数：1～4)</summary>
    Public MaxBranchToIndoor As Double = 0

    ''' <summary>総配管長（実管長）</summary>
    Public MaxTotalTubeLength As Double = 0

    ''' <summary>最小相当管長</summary>
    Public MinEquivLength As Double = 0

    ''' <summary>最大相当管長</summary>
    Public MaxEquivLength As Double = 0

    ''' <summary>室内機～上部第2分岐</summary>
    Public MaxUpper2ndBranchToIndoorUnit As Double = 0

    ''' <summary>外機に対しての室内機の最小高低差</summary>
    Public MinElevation As Double = 0

    ''' <summary>外機に対しての室内機の最大高低差</summary>
    Public MaxElevation As Double = 0

    ''' <summary>最大高低差 直接・間接</summary>
    Public MaxElevationMode As MaxElevationModeKeys = MaxElevationModeKeys.直接

    ''' <summary>室内相互間の最大高低差</summary>
    Public MaxIndoorUnitsElevation As Double = 0

    ''' <summary>単独設置禁止フラグ</summary>
    Public ForbidStandAlone As Boolean = False

    ''' <summary>初期水量</summary>
    ''' <remarks>i-PASSからの取り込み分</remarks>
    Public InitialWaterFlow As Double = 0

    ''' <summary>注釈</summary>
    ''' <remarks>管理簿棚卸 2015/07/16</remarks>
    Public Comment As String = ""

    ''' <summary>管内容積</summary>
    Public MaxRefrigerantAmount(3) As Double
#End Region

    ' ----------------------------------------------------------------
    ' 計算に必要なデ－タ
    ' ----------------------------------------------------------------
#Region "計算に必要なデータ"
    ''' <summary>選定除外フラグ</summary>
    Public Unselect As Boolean = False

    ''' <summary>計上レイアウトモード (検討還水時、階ごと時など)</summary>
    Public CalcLayoutMode As CalcLayoutModeKeys = CalcLayoutModeKeys.Normal

    ''' <summary>特殊動作キー (板張り時、再熱除湿時、蒸発温度－5℃運転時)</summary>
    ''' <remarks>2010.02.25 復活</remarks>
    Public SpecialActionKey As OutdoorUnitSpecialActionKeys = OutdoorUnitSpecialActionKeys.None
#End Region

    ' ----------------------------------------------------------------
    ' 海外モデル(単独計算時Only)
    ' ----------------------------------------------------------------
#Region "海外モデル(単独計算時Only)"
    ''' <summary>冷房入力(W/Hp)</summary>
    Public CoolInput As Decimal = 0

    ''' <summary>冷房高圧(MPaA)</summary>
    Public CoolHighPressure As Decimal = 0

    ''' <summary>冷房低圧(MPaA)</summary>
    Public CoolLowPressure As Decimal = 0

    ''' <summary>冷房ファンの数</summary>
    Public CoolFanCount As Integer = 0

    ''' <summary>冷房ファン風量(m3/min)</summary>
    Public CoolFanRPM As Decimal = 0

    ''' <summary>使用圧力(MPaG)</summary>
    Public MaxPressure As Decimal = 0

    ''' <summary>暖房入力(W/Hp)</summary>
    Public HeatInput As Decimal = 0

    ''' <summary>暖房高圧(MPaA)</summary>
    Public HeatHighPressure As Decimal = 0

    ''' <summary>暖房低圧(MPaA)</summary>
    Public HeatLowPressure As Decimal = 0

    ''' <summary>暖房ファンの数</summary>
    Public HeatFanCount As Integer

    ''' <summary>暖房ファン風量(m3/min)</summary>
    Public HeatFanRPM As Decimal = 0

    ''' <summary>インバータ圧縮機定格周波数(Hz)</summary>
    Public HeatInvCompRatedCycle As Decimal = 0

    ''' <summary>インバータ圧縮機Max周波数(Hz)</summary>
    Public HeatInvCompMaxCycle As Decimal = 0

    ''' <summary>インバータ除外能力(W/Hp)</summary>
    Public HeatInvExclusionCapacity As Decimal = 0

    ''' <summary>定速除外能力1(W/Hp)</summary>
    Public HeatFixedVelocityExclusionCapacity1 As Decimal = 0

    ''' <summary>定速除外能力2(W/Hp)</summary>
    Public HeatFixedVelocityExclusionCapacity2 As Decimal = 0

    ''' <summary>定格能力以上の剰余エネルギー(W/Hp)</summary>
    Public ToRatedCapacitySurplusEnergy50Hz As Decimal = 0

    ''' <summary>定格能力以上の剰余エネルギー(W/Hp)</summary>
    Public ToRatedCapacitySurplusEnergy60Hz As Decimal = 0

    ''' <summary>定格風量(m3/min)</summary>
    Public RatedCirculation50Hz As Decimal = 0

    ''' <summary>ＭＡＸ風量(m3/min)</summary>
    Public MaxCirculation50Hz As Decimal = 0

    ''' <summary>定格風量(m3/min)</summary>
    Public RatedCirculation60Hz As Decimal = 0

    ''' <summary>ＭＡＸ風量(m3/min)</summary>
    Public MaxCirculation60Hz As Decimal = 0

    ''' <summary>圧力比</summary>
    Public PiRatio As Decimal = 130

    ''' <summary>電源最大許容電流(A)</summary>
    Public MaxElectricCurrent As Double = 0

    ''' <summary>最大圧縮機容量(kw)</summary>
    Public MaxCompressorCapa As Double = 0

    ''' <summary>電源スイッチサイズ(A)</summary>
    Public PowerSwitchSizeText As String = ""

    ''' <summary>電源ELBサイズ(A)</summary>
    Public ELBSizeText As String = ""

    ''' <summary>電源サイズ最低幅(mm)</summary>
    Public PowerSourceMinWidth As String = ""

    ''' <summary>電源サイズ幅</summary>
    Public PowerSourceWidth(5) As String

    ''' <summary>電源種類キー</summary>
    Public PowerSupplyKey As PowerWireTypeKeys = PowerWireTypeKeys.単相

#End Region

    ' ----------------------------------------------------------------
    ' 組合せ設定
    ' ----------------------------------------------------------------
#Region "組合せ設定"
    ''' <summary>組合せ設定</summary>
    Public NoMatchGenerationKeys As List(Of IndoorUnitGenerationKeys) = Nothing

    Private _isValidChargelessRerigerant As Boolean = False
#End Region

    ' ----------------------------------------------------------------
    ' 
    ' ----------------------------------------------------------------
#Region "sybase_DB　追加項目"
    ''' <summary>品番のキー</summary>
    Public ImageKey As String

    ''' <summary>天面ラインユニット設定台数</summary>
    Public TopRowUnitCount As Integer

    ''' <summary>ユニット組み合わせ</summary>
    Public SetOutdoorUnits As Hashtable = Nothing
    ''' <summary>
    ''' Comma-separated integer keys of member units that are waiting to be linked.
    ''' RelationSetStockNumber turns each key into an entry of SetOutdoorUnits and then empties this
    ''' string, so a given value is linked only once. It starts empty, and in that case the method
    ''' only resets SetOutdoorUnits.
    ''' </summary>
    Private _setNumbers As String = ""

    ''' <summary>単体設置大型外機に指定の室内機を設置できるか否か</summary>
    ''' <remarks>基本的にTrueで単体設置大型外機に大型外機を設置可能、TRUN用，《设置大型外机》和SetUnits中没有的室内机可直接设置在或不可设置</remarks>
    Public SingleInstallationLargeIndoorUnit As Boolean = False

    ''' <summary>dxfファイル名</summary>
    Public DxfFileName As String = ""

    ''' <summary>標高補正マーク</summary>
    Public ElevationCorrectionMark As String = ""

    ''' <summary>標高補正マーク2</summary>
    Public ElevationCorrectionMark2 As String = ""

    ''' <summary>標高補正基準</summary>
    Public ElevationCorrectionBasis As Decimal = 0

    ''' <summary>パイプ接続位置の高さ(mm)</summary>
    Public PipeConnectHight As Integer = 0

    ''' <summary>パイプ室内機接続距離(横)(mm)</summary>
    Public PipeInnerConnectLengthHorizon As Integer = 0

    ''' <summary>パイプ室内機接続距離(縦)(mm)</summary>
    Public PipeInnerConnectLengthVartical As Integer = 0

    ''' <summary>パイプCAD配置座標X(cm)</summary>
    Public PipeCADLocationX As Integer = 0

    ''' <summary>パイプCAD配置座標Y(cm)</summary>
    Public PipeCADLocationY As Integer = 0

    ''' <summary>主幹線電線ゲージ</summary>
    Public MainWireGauge As Decimal = 0

    ''' <summary>主幹線配線距離(m)</summary>
    Public MainWireRouteLengh As Decimal = 0

    ''' <summary>ハンドブレーカー遮断容量(kA)</summary>
    Public HandBreakerCapacity As Decimal = 0

    ''' <summary>ハンドブレーカーFUSE(A)</summary>
    Public HandBreakerFuze As Decimal = 0

    ''' <summary>ハンドブレーカー接地(Ω)</summary>
    Public HandBreakerGround As Decimal = 0

    ''' <summary>サーキットブレーカー定格(A)</summary>
    Public CircuitBreakerRated As Decimal = 0

    ''' <summary>漏電遮断器感度電流(mA)</summary>
    Public CircuitBreakerSensed As Decimal = 0

    ''' <summary>	回路ブレーカー制御時間</summary>
    Public CircuitBreakerTime As Decimal = 0

    ''' <summary>漏電遮断器感度電流制御時間(mA)</summary>
    Public EarthGround As Decimal = 0

    ''' <summary>予備欄4</summary>
    Public ReferenceCurrent As Decimal = 0

    ''' <summary>分岐点～外機電線ゲージ</summary>
    Public BranchMainWireGauge As Decimal = 0

    ''' <summary>分岐点～外機配線距離(m)</summary>
    Public BranchMainWireRouteLengh As Decimal = 0

    ''' <summary>内機変更後内外通信線ゲージ</summary>
    Public BranchUnitWireGauge As Decimal = 0

    ''' <summary>内機変更後内外通信線距離</summary>
    Public BranchUnitWireRouteLength As Decimal = 0

    ''' <summary>外機重量</summary>
    Public UnitWeight As Integer = 0
#End Region

    ' ----------------------------------------------------------------
    ' 
    ' ----------------------------------------------------------------
#Region "AccessからSybaseにデータ移行するためにITACET　0825版以降追加項目"
    ''' <summary>
    ''' ゲッコ―品番かどうか.
    ''' </summary>
    Public GeckoSpec As Boolean = False    ' 2014/08/07 Option項目のGECKO対応 追加

    '--------------------------------------------------------------------------
    '　ACET独自項目の追加 Ver 1.3.0 以降
    Public CoolSpecDownCoef As String = ""
    ''' <summary>
    ''' The CustomAC fields, from here down to CustomACAddChargeZ2, are public values that
    ''' ReadFieldXML does not fill, so each stays 0 until something assigns it. After the two
    ''' reference lengths they come in pairs by area: a liquid diameter followed by its additional
    ''' charge, for alpha, beta, gamma, Z1 and Z2.
    ''' </summary>
    Public CustomACMainTubeReferLength As Decimal = 0 ' AC主管照合長
    Public CustomACBranchTubeReferLength As Decimal = 0 ' AC枝管照合長
    Public CustomACLiquidDiameterAlpha As Decimal = 0 ' アルファの液径
    Public CustomACAddChargeAlpha As Decimal = 0 ' 任意配管ルートのアルファの追加チャージル
    Public CustomACTubeDiameterBeta As Decimal = 0 ' ベータエリアの液径
    Public CustomACAddChargeBeta As Decimal = 0 ' 任意配管ルートのべータエリアの追加チャージル
    Public CustomACTubeDiameterGamma As Decimal = 0 ' ガンマエリアの液径
    Public CustomACAddChargeGamma As Decimal = 0 ' 任意配管ルートのべータエリアの追加チャージル
    Public CustomACTubeDiameterZ1 As Decimal = 0 ' Z1エリアの液径
    Public CustomACAddChargeZ1 As Decimal = 0 ' 任意配管ルートのへZ1リアの追加チャージル
    Public CustomACTubeDiameterZ2 As Decimal = 0 ' Z2エリアの液径
    Public CustomACAddChargeZ2 As Decimal = 0 ' 任意配管ルートのへZ2リアの追加チャージル

#End Region

    ' ----------------------------------------------------------------
    ' 非DBメンバ
    ' XMLファイル読み込み処理前に
    ' ----------------------------------------------------------------
#Region "非DBメンバ"
    ''' <summary>本体方式区分キー</summary>
    Protected _divisionKey As Integer = 0

    ''' <summary>本体方式区分</summary>
    Protected _division As FixedSystemDivision = Nothing

    ''' <summary>設計上限値オニャンコ</summary>
    ''' <remarks>異常状態の把握に使う</remarks>
    Protected _limitValues As New List(Of FixedLimitValue)

    ''' <summary>表示順序</summary>
    Protected _order As Integer = 0

    ''' <summary>地域キー</summary>
    Protected _regionKeys As New List(Of Integer)

    ''' <summary>種類</summary>
    Protected _typeName As String = ""

    ''' <summary>品名</summary>
    Protected _modelName As String = ""

    ''' <summary>品名(対塩害仕様)</summary>
    Protected _antiCorrosionName As String = ""

    ''' <summary>品名(重対塩害仕様)</summary>
    Protected _heavyAntiCorrosionName As String = ""

    ''' <summary>供給周波数 50/60</summary>
    Protected _cycle As New List(Of Integer)

    ''' <summary>使用する系統計上テーブルキー</summary>
    Protected _systemCheckTableKey As Integer = 0

    ''' <summary>非表示フラグ</summary>
    Protected _hideFlag As Boolean = False

    ''' <summary>タイプ区分キー</summary>
    Protected _typeEnum As Integer = 0

    ''' <summary>位相数キー</summary>
    Protected _phase As Integer = 0

    ''' <summary>電圧キー</summary>
    Protected _voltage As Integer = 0

    ''' <summary>イメージ名称</summary>
    Protected _imageName As String = ""

    ''' <summary>CAD名称-系統</summary>
    Protected _cadNameSys As String = ""

    ''' <summary>CAD名称-フロア</summary>
    Protected _cadNameFloor As String = ""

    ''' <summary>組合せフラグ</summary>
    Protected _setFlag As Boolean = False

    ''' <summary>オプションセットキー１</summary>
    Protected _setUnitKey1 As Integer = 0

    ''' <summary>オプションセットキー2</summary>
    Protected _setUnitKey2 As Integer = 0

    ''' <summary>オプションセットキー3</summary>
    Protected _setUnitKey3 As Integer = 0

    ''' <summary>オプションセットキー4</summary>
    Protected _setUnitKey4 As Integer = 0

    ''' <summary>オプションセットキー5</summary>
    Protected _setUnitKey5 As Integer = 0

    ''' <summary>オプションセット１</summary>
    Protected _setUnit1 As FixedOutdoorUnit = Nothing

    ''' <summary>オプションセット2</summary>
    Protected _setUnit2 As FixedOutdoorUnit = Nothing

    ''' <summary>オプションセット3</summary>
    Protected _setUnit3 As FixedOutdoorUnit = Nothing

    ''' <summary>オプションセット4</summary>
    Protected _setUnit4 As FixedOutdoorUnit = Nothing

    ''' <summary>オプションセット5</summary>
    Protected _setUnit5 As FixedOutdoorUnit = Nothing


    ''' <summary>最大設置台数1(1スロット目)</summary>
    Protected _maxIndoorunits As Integer = 0

    ''' <summary>能力比下限</summary>
    Protected _capacityRatioMin As Decimal = Nothing

    ''' <summary>能力比上限（15馬力)</summary>
    Protected _capacityRatioLess15 As Decimal = Nothing

    ''' <summary>能力比上限(15超馬力)</summary>
    Protected _capacityRatioOver15 As Decimal = Nothing

    ''' <summary>最大設置台数2(2スロット目)</summary>
    Protected _maxIndoorunits2 As Integer = 0

    ''' <summary>能力比上限2</summary>
    Protected _maxCapacityRatio2 As Decimal = Nothing

    ''' <summary>最大設置台数1(3スロット目)</summary>
    Protected _maxIndoorunits3 As Integer = 0

    ''' <summary>能力比上限3</summary>
    Protected _maxCapacityRatio3 As Decimal = Nothing

    ''' <summary>最大実管長(1スロット目)</summary>
    Protected _maxRealLength As Decimal = Nothing

    ''' <summary>最大相当管長(1スロット目)</summary>
    Protected _maxEquivalentLength As Decimal = Nothing


    ''' <summary>冷房使用室内条件　乾球温度</summary>
    Protected _coolIndoorDB As Decimal = Nothing

    ''' <summary>冷房使用室内条件　湿球温度</summary>
    Protected _coolIndoorWB As Decimal = Nothing

    ''' <summary>冷房時外気条件　乾球温度</summary>
    Protected _coolOutdoorDB As Decimal = Nothing

    ''' <summary>暖房時内気条件　乾球温度</summary>
    Protected _heatIndoorDB As Decimal = Nothing

    ''' <summary>暖房時外気条件　乾球温度</summary>
    Protected _heatOutdoorDB As Decimal = Nothing

    ''' <summary>暖房時外気条件　湿球温度</summary>
    Protected _heatOutdoorWB As Decimal = Nothing

    ''' <summary>冷房外気使用範囲(下限)：外気DB</summary>
    ''' <remarks> 基本は -5℃ </remarks>
    Protected _coolOuDBMin As Decimal = Nothing
    ''' <summary>冷房外気使用範囲(上限)：外気DB</summary>
    ''' <remarks> 基本は 43℃ </remarks>
    Protected _coolOuDBMax As Decimal = Nothing

    ''' <summary>冷房内気使用範囲(下限)：内気WB</summary>
    ''' <remarks> 基本は 15℃ (WB) </remarks>
    Protected _coolIuWBMin As Decimal = Nothing
    ''' <summary>冷房内気使用範囲(上限)：内気WB</summary>
    ''' <remarks> 品番により異なる 14～21℃ </remarks>
    Protected _coolIuWBMax As Decimal = Nothing


    ''' <summary>暖房内気使用範囲(下限)：内気DB</summary>
    ''' <remarks> 品番により異なる </remarks>
    Protected _heatIuDBMin As Decimal = Nothing
    ''' <summary>暖房内気使用範囲(上限)：内気DB</summary>
    ''' <remarks> 基本は 28℃（DB）</remarks>
    Protected _heatIuDBMax As Decimal = Nothing

    ''' <summary>暖房外気使用範囲(下限)：外気WB</summary>
    ''' <remarks> 基本は -15℃ </remarks>
    Protected _heatOuWBMin As Decimal = Nothing
    ''' <summary>暖房外気使用範囲(上限)：外気WB</summary>
    ''' <remarks> 基本は 15.5℃ </remarks>
    Protected _heatOuWBMax As Decimal = Nothing

    '2014/09/03 Add, Start
    Protected _coolIuDBMin As Decimal = 999999   '冷房時内気条件 下限(DB)
    ''' <summary>
    ''' ReadFieldXML overwrites _coolIuDBMin and this field only when the table has the CoolIuDBMin
    ''' and CoolIuDBMax columns. For tables without those columns, both getters return the starting
    ''' value 999999 rather than 0.
    ''' </summary>
    Protected _coolIuDBMax As Decimal = 999999   '冷房時内気条件 上限(DB)
    '2014/09/03 Add, End

    ''' <summary>標準の軸のstartX,startY,endX</summary>
    ''' <remarks>unit(c)</remarks>
    '--------------------style改登録　2015/05/07 開始--------------------------
    Protected _diagonalUpperRightIWB1 As Decimal = Nothing
    ''' <summary>
    ''' _diagonalUpperRightIWB1 and this value come from the DiagonalUpperRight columns.
    ''' ReadFieldXML also copies them into the Pro pair when the row has no non-zero CoolOuDBMaxPro.
    ''' </summary>
    Protected _diagonalUpperRightODB2 As Decimal = Nothing

    ''' <summary>選定制限用軸のstartX,startY,endX</summary>
    ''' <remarks>unit(c)</remarks>

    Protected _coolOuDBMaxPro As Decimal = Nothing
    ''' <summary>
    ''' These Pro fields are read from their own columns only when CoolOuDBMaxPro is non-zero.
    ''' Otherwise each one takes the matching standard limit, so for such rows the Pro getters
    ''' return the same values as the standard ones.
    ''' </summary>
    Protected _coolIuWBMaxPro As Decimal = Nothing
    Protected _diagonalUpperRightIWB1Pro As Decimal = Nothing
    Protected _diagonalUpperRightODB2Pro As Decimal = Nothing
    ''' <summary>冷房公称能力</summary>
    ''' <remarks>絶対能力</remarks>
    Protected _coolCapacity As Decimal = Nothing ' As Integer

    ''' <summary>暖房公称能力</summary>
    ''' <remarks>絶対能力</remarks>
    Protected _heatCapacity As Decimal = Nothing ' As Integer

    ''' <summary>暖房公称能力</summary>
    ''' <remarks>絶対能力</remarks>
    Protected _heatCapacityMax As Decimal = Nothing

    ''' <summary>能力コード</summary>
    Protected _capacityCode As Decimal = Nothing ' As Integer

    ''' <summary>初期冷媒充填量</summary>
    Protected _initialRefrigerant As Decimal = Nothing

    ''' <summary>補正冷媒量</summary>
    Protected _correctRefrigerant As Decimal = Nothing

    ''' <summary>規制冷媒量以下</summary>
    Protected _limitRefregarant As Decimal = Nothing

    ''' <summary>追加充填量パターン</summary>
    Protected _addChargePattern As Integer = 0


    ''' <summary>音圧C</summary>
    Protected _soundPressureC As Decimal = Nothing

    ''' <summary>音圧H</summary>
    Protected _soundPressureH As Decimal = Nothing

    ''' <summary>音響パワーC</summary>
    Protected _soundPowerC As Decimal = Nothing

    ''' <summary>音響パワー.H</summary>
    Protected _soundPowerH As Decimal = Nothing

    ''' <summary>MCA</summary>
    Protected _mCA As Decimal = Nothing

    ''' <summary>MOCAP</summary>
    Protected _mOCAP As Decimal = Nothing

    ''' <summary>スロット数</summary>
    Protected _slotCount As Integer = 0

    ''' <summary>オプション一覧 1スロット目</summary>
    Protected _options1 As New Dictionary(Of Integer, FixedOutdoorUnit_Option)
    ''' <summary>オプション一覧 2スロット目</summary>
    Protected _options2 As New Dictionary(Of Integer, FixedOutdoorUnit_Option)
    ''' <summary>オプション一覧 3スロット目</summary>
    Protected _options3 As New Dictionary(Of Integer, FixedOutdoorUnit_Option)
    ''' <summary>オプション一覧 4スロット目</summary>
    Protected _options4 As New Dictionary(Of Integer, FixedOutdoorUnit_Option)
    ''' <summary>オプション一覧 5スロット目</summary>
    Protected _options5 As New Dictionary(Of Integer, FixedOutdoorUnit_Option)


    ''' <summary>計算式A</summary>
    Protected _formulaA As String = ""

    ''' <summary>計算式B</summary>
    Protected _formulaB As String = ""

    ''' <summary>計算式DZ</summary>
    Protected _formulaDZ As String = ""

    ''' <summary>計算式D</summary>
    Protected _formulaD As String = ""

    ''' <summary>計算式D2I</summary>
    Protected _formulaD2I As String = ""

    ''' <summary>計算式D2O</summary>
    Protected _formulaD2O As String = ""

    ''' <summary>計算式E</summary>
    Protected _formulaE As String = ""

    ''' <summary>計算式F</summary>
    Protected _formulaF As String = ""

    ''' <summary>計算式G</summary>
    Protected _formulaG As String = ""

    ''' <summary>計算式G_High</summary>
    Protected _formulaG_High As String = ""

    ''' <summary>計算式I</summary>
    Protected _formulaI As String = ""

    ''' <summary>計算式IZ</summary>
    Protected _formulaIZ As String = ""

    ''' <summary>計算式J</summary>
    Protected _formulaJ As String = ""

    ''' <summary>計算式K</summary>
    Protected _formulaK As String = ""

    ''' <summary>計算式L</summary>
    Protected _formulaL As String = ""

    ''' <summary>計算式M</summary>
    Protected _formulaM As String = ""

    ''' <summary>ETC1</summary>
    Protected _eTC1 As Decimal = Nothing

    ''' <summary>EPI1</summary>
    Protected _ePI1 As Decimal = Nothing

    ''' <summary>EER1</summary>
    Protected _eER1 As Decimal = Nothing

    ''' <summary>ETC2</summary>
    Protected _eTC2 As Decimal = Nothing

    ''' <summary>EPI2</summary>
    Protected _ePI2 As Decimal = Nothing

    ''' <summary>EER2</summary>
    Protected _eER2 As Decimal = Nothing

    ''' <summary>ETC3</summary>
    Protected _eTC3 As Decimal = Nothing

    ''' <summary>EPI3</summary>
    Protected _ePI3 As Decimal = Nothing

    ''' <summary>EER3</summary>
    Protected _eER3 As Decimal = Nothing

    ''' <summary>ETC4</summary>
    Protected _eTC4 As Decimal = Nothing

    ''' <summary>EPI4</summary>
    Protected _ePI4 As Decimal = Nothing

    ''' <summary>EER4</summary>
    Protected _eER4 As Decimal = Nothing

    ''' <summary>ESEER</summary>
    Protected _eSEER As Decimal = Nothing

    ''' <summary>TC1</summary>
    Protected _tC1 As Decimal = Nothing

    ''' <summary>IP1</summary>
    Protected _iP1 As Decimal = Nothing

    ''' <summary>COP1</summary>
    Protected _cOP1 As Decimal = Nothing

    ''' <summary>TC2</summary>
    Protected _tC2 As Decimal = Nothing

    ''' <summary>IP2</summary>
    Protected _iP2 As Decimal = Nothing

    ''' <summary>COP2</summary>
    Protected _cOP2 As Decimal = Nothing

    ''' <summary>TC3</summary>
    Protected _tC3 As Decimal = Nothing

    ''' <summary>IP3</summary>
    Protected _iP3 As Decimal = Nothing

    ''' <summary>COP3</summary>
    Protected _cOP3 As Decimal = Nothing

    ''' <summary>TC4</summary>
    Protected _tC4 As Decimal = Nothing

    ''' <summary>IP4</summary>
    Protected _iP4 As Decimal = Nothing

    ''' <summary>COP4</summary>
    Protected _cOP4 As Decimal = Nothing

    ''' <summary>SCOP</summary>
    Protected _sCOP As Decimal = Nothing

    ''' <summary>ErectricalCaptionOU</summary>
    Protected _erectricalCaptionOU As String = ""

    ''' <summary>ErectricalCaptionOU2</summary>
    Protected _erectricalCaptionOU2 As String = ""

    ''' <summary>ErectricalCaptionIU</summary>
    Protected _erectricalCaptionIU As String = ""

    ''' <summary>最小設置台数1(1スロット目)</summary>
    Protected _minIndoorunits As Integer = 0

    ''' <summary>1対1専用 最小能力比</summary>
    Protected _minCapacityRatio1To1 As Double = 0

    ''' <summary>1対1専用 最大能力比</summary>
    Protected _maxCapacityRatio1To1 As Double = 0

    ''' <summary>1対1専用 室内機タイプキー</summary>
    Protected _Allow1to1IuDivisionKeys As New List(Of Integer)

    ''' <summary>
    ''' Formula text read from the FormulaSensibleLC column and exposed through FormulaSensibleLC.
    ''' SetFactor does not copy it, so a combination unit keeps its starting empty string.
    ''' </summary>
    Protected _formulaSensibleLC As String = ""

    ''' <summary>最小実管長</summary>
    Protected _minRealLength As Decimal = Nothing

    ''' <summary>LC用LC品番かどうか</summary>
    Protected _isLC As Boolean = False

    ''' <summary>SINGLE組合せ可能か</summary>
    Protected _useSingle As Boolean = False

    ''' <summary>TWIN組合せ可能か</summary>
    Protected _useTwin As Boolean = False

    ''' <summary>TRIPLE組合せ可能か</summary>
    Protected _useTriple As Boolean = False

    ''' <summary>W-TWIN組合せ可能か</summary>
    Protected _useWTwin As Boolean = False

    ''' <summary>ツインの場合の高低差一律係数</summary>
    Protected _safetyIWB2 As Decimal = Nothing

    ''' <summary>ツインの場合の高低差一律係数</summary>
    Protected _safetyODB2 As Decimal = Nothing

    ''' <summary>ツインの場合の配管長一律係数</summary>
    Protected _safetyPipe2 As Decimal = Nothing

    ''' <summary>トリプルの場合の高低差一律係数</summary>
    Protected _safetyIWB3 As Decimal = Nothing

    ''' <summary>トリプルの場合の高低差一律係数</summary>
    Protected _safetyODB3 As Decimal = Nothing

    ''' <summary>トリプルの場合の配管長一律係数</summary>
    Protected _safetyPipe3 As Decimal = Nothing

    ''' <summary>能力表記(HP)</summary>
    Protected _capacityinHP As String = ""

    ''' <summary>RAC_MINI用遠冷媒配管モデルかどうか</summary>
    Protected _isRAC As Boolean = False

    ''' <summary>最大室外機室内機高さ制限</summary>
    Protected _elevationLimit As Decimal = Nothing

    ''' <summary>IMS用品番かどうか</summary>
    Protected _isIMS As Boolean = False

    ''' <summary>配管規制テーブルキー</summary>
    Protected _pipingTableKey As Integer = 0

    ''' <summary>１台あたり最大相当管線長</summary>
    Protected _maxLengthperUnit As Decimal = Nothing

    ''' <summary>１台あたり最小相当管線長</summary>
    Protected _minLengthperUnit As Decimal = Nothing

    ''' <summary>配管長最大相当管長の合計</summary>
    Protected _maxTotalLength As Decimal = Nothing

    ''' <summary>チャージレス長さ</summary>
    Protected _chargelessLength As Decimal = Nothing

    ''' <summary>基準面から最上部の室内機との最大高さ</summary>
    Protected _maxHeight As Decimal = Nothing

    ''' <summary>中性点を使うかどうか</summary>
    Protected _nonuseNewtralPoint As Boolean = False

    ''' <summary>高外気温時運転可否:運転能力レンジ：下限(kw)</summary>
    Protected _hiAmbientCapaMin As Decimal = Nothing

    ''' <summary>高外気温時運転可否:運転能力レンジ：上限(kw)</summary>
    Protected _hiAmbientCapaMax As Decimal = Nothing

    ''' <summary>高外気温時運転可否:運転能力レンジ：上限(kw)</summary>
    ''' <remarks>室内機系統毎の処理対象容量が15kW超の場合</remarks>
    Protected _hiAmbientCapaMaxH2over15 As Decimal = Nothing

    ''' <summary>高外気温時運転可否:外気温レンジ：下限</summary>
    Protected _hiAmbientDBMin As Decimal = Nothing

    ''' <summary>高外気温時運転可否:外気温レンジ：上限</summary>
    Protected _hiAmbientDBMax As Decimal = Nothing

    ''' <summary>高外気温時運転可否:外気湿度レンジ：下限</summary>
    Protected _hiAmbientWBMin As Decimal = Nothing

    ''' <summary>高外気温時運転可否:外気湿度レンジ：上限</summary>
    Protected _hiAmbientWBMax As Decimal = Nothing

    ''' <summary>能力コード上限</summary>
    Protected _maxIndoorCapCode As Decimal = Nothing

    ''' <summary>複数台時追加冷媒計算係数</summary>
    Protected _addChargeCalcCoef As Decimal = Nothing

    ''' <summary>RAC電源線駆け巡りフラグ(通常はTrue)</summary>
    Protected _powerWireCrossing As Boolean = False

    ''' <summary>品番区分（新形式は1、新新形式は2）</summary>
    Protected _ageNumber As AgeNumber = AgeNumber.TypeOld_1

    ''' <summary>分岐管に指定したことがある品番</summary>
    Protected _designateYBranch As Integer = 0

    ''' <summary>接続可能なヘッダー管のポート番号</summary>
    Protected _limitHeaderPort As Integer = 0

    ''' <summary>特別計算式のフラグ</summary>
    Protected _spcFormulaFlag As Integer = 0

    ''' <summary>物件概要詳細画面での表示用符番</summary>
    Protected _propertyImageName As String = ""

    ''' <summary>自由組み合わせ可否フラグ</summary>
    Protected _allowFreeCombine As Boolean = False

    ''' <summary>すべて同サイズ室内機設置時の最大設置台数</summary>
    Protected _all03HP_MaxIndoorunits As Integer = 0

    ''' <summary>すべて同サイズ室内機設置時の最小能力比</summary>
    Protected _all03HP_MinCapacityRatio As Decimal = Nothing

    ''' <summary>単体設置可否フラグ</summary>
    Protected _allowSingleSystem As Boolean = False

    ''' <summary>单独设置时判断用品番KEY</summary>
    Protected _singleSystemChkKey As Integer = 0

    ''' <summary>冷房能力 T3条件</summary>
    Protected _coolCapacityT3 As Decimal = Nothing
    ''' <summary>能力ランク</summary>

    Protected _capacityRank As Decimal = Nothing

    ''' <summary>
    ''' For catalog units, _totalRankMin and the next three total-rank fields come from the
    ''' TotalRank columns. For combination units, SetFactor copies them from the chosen catalog unit
    ''' or from the free-combination property.
    ''' </summary>
    Protected _totalRankMin As Decimal = Nothing

    Protected _totalRankLess15_1 As Decimal = Nothing

    Protected _totalRankLess15_2 As Decimal = Nothing

    Protected _totalRankOver15 As Decimal = Nothing
    ''' <summary>80%能力ランク</summary>
    Protected _rank80 As Decimal = Nothing
    ''' <summary>90%能力ランク</summary>
    Protected _rank90 As Decimal = Nothing
    ''' <summary>110%能力ランク</summary>
    Protected _rank110 As Decimal = Nothing
    ''' <summary>120%能力ランク</summary>
    Protected _rank120 As Decimal = Nothing
    ''' <summary>135%能力ランク</summary>
    Protected _rank135 As Decimal = Nothing
#End Region

    ''' <summary>
    ''' Hands the owning collection and the integer key to the base class. Every other field keeps
    ''' its declared starting value until ReadFieldXML or SetFactor fills it. The key is later read
    ''' back as Key, for example by the image fallback in ReadFieldXML and by isFreeCombiSetUnit.
    ''' </summary>
    Public Sub New(ByVal ownerCollection As FixedOutdoorUnits, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub

    ''' <summary>
    ''' Copies one row of the catalog table into the protected fields. Each FixedDatas reader is
    ''' given the table, the row, a column name and a fallback value of the field's type. Relations
    ''' are stored as keys only: _division is cleared, _limitValues is emptied, and the set units
    ''' and option entries hold keys without objects, all to be filled by ReLinkRelation afterwards.
    ''' isLC and isIMS come from the caller, not from the row, and isIMS also chooses which column
    ''' name holds the piping table key.
    ''' </summary>
    Public Overridable Sub ReadFieldXML(ByRef dt As DataTable, ByVal dr As DataRow, Optional ByVal isLC As Boolean = False, Optional ByVal isIMS As Boolean = False)

        ' A key of 0 means no division, and ReLinkRelation skips the lookup for it.
        _divisionKey = FixedDatas.ReadFixedDataInteger(dt, dr, "DivisionKey", 0)
        ' Cleared so that a division linked before a reread does not survive it; ReLinkRelation
        ' links it again from _divisionKey.
        _division = Nothing

        ' 設計上限値オニャンコ
        _limitValues = New List(Of FixedLimitValue)

        ' Becomes the value of Order; SetFactor overwrites it with its order argument for
        ' combination units.
        _order = FixedDatas.ReadFixedDataInteger(dt, dr, "Order", 0)

        ' Region keys arrive as one comma-separated string, and an empty string leaves the list
        ' unchanged.
        Dim region As String = FixedDatas.ReadFixedDataString(dt, dr, "RegionKeys", "")
        If region <> "" Then
            Dim array() As String = region.Split(",")
            For Each regionKey As String In array
                ' Pieces that IsNumeric rejects are skipped, so "1,2,x" adds 1 and 2. EnableOu
                ' later searches this list.
                If IsNumeric(regionKey) Then
                    _regionKeys.Add(Integer.Parse(regionKey))
                End If
            Next
        End If

        ' The frequency list is replaced, not appended to, before the Cycle column is parsed.
        _cycle = New List(Of Integer)
        ' Strings.Split on an empty string yields one empty piece, which fails TryParse and is
        ' dropped, so a missing Cycle leaves the list empty. "50,60" gives 50 and 60.
        For Each cycleItem As String In Split(FixedDatas.ReadFixedDataString(dt, dr, "Cycle", ""), ",")
            Dim chkValue As Integer = 0
            ' The original text is added and converted to Integer on insertion; TryParse has
            ' already shown that it converts.
            If Integer.TryParse(cycleItem, chkValue) Then _cycle.Add(cycleItem)
        Next

        _typeName = FixedDatas.ReadFixedDataString(dt, dr, "TypeName", "")
        _modelName = FixedDatas.ReadFixedDataString(dt, dr, "ModelName", "")
        _antiCorrosionName = FixedDatas.ReadFixedDataString(dt, dr, "AntiCorrosionName", "")
        ' ModelName(True, True) returns this heavy anti-corrosion name before it considers the
        ' anti-corrosion one.
        _heavyAntiCorrosionName = FixedDatas.ReadFixedDataString(dt, dr, "HeavyAntiCorrosionName", "")
        ' Chooses which global limit values belong to this unit: ReLinkRelation keeps each
        ' FixedLimitValue whose SystemCheckTableKey equals this number.
        _systemCheckTableKey = FixedDatas.ReadFixedDataInteger(dt, dr, "SystemCheckTableKey", 0)
        ' Hidden units are rejected by EnableOu, by CanSelectHighAmbient and by the candidate
        ' search in SetFactor.
        _hideFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "HideFlag", False)
        'ADD 2018/4/25  START
        If dt.Columns.Contains("AgeNumber") Then
            ' Read only when the column exists; otherwise the field keeps AgeNumber.TypeOld_1. The
            ' integer is stored into the enum field by implicit conversion.
            _ageNumber = FixedDatas.ReadFixedDataInteger(dt, dr, "AgeNumber", 0)
        End If
        'ADD 2018/4/25  END
        _typeEnum = FixedDatas.ReadFixedDataInteger(dt, dr, "TypeEnum", 0)
        StandardConnectionCapacity = FixedDatas.ReadFixedDataDecimal(dt, dr, "StandardConnectionCapacity", 0)
        ' IsPhazeUsable compares this directly against a PhaseKeys value.
        _phase = FixedDatas.ReadFixedDataInteger(dt, dr, "Phase", 0)
        _voltage = FixedDatas.ReadFixedDataInteger(dt, dr, "Voltage", 0)
        ' ImageViewName returns this when a top view is not requested.
        _imageName = FixedDatas.ReadFixedDataString(dt, dr, "ImageName", "")
        ' 2015/04/23 ファンコイルユニットのイメージ表示
        If Key > 10000000 Then
            ' ファンコイルユニット・ロスナイの場合、イメージ名称が設定されていなければ、未設定イメージを設定する（一回のみでこの場合、管理簿イメージ生成するときにイメージが表示されない）
            If _imageName = "" Then
                ' Only keys above 10000000 get this fallback; for smaller keys an empty ImageName
                ' stays empty.
                _imageName = "ou_noimage"
            End If
        End If
        ' 2015/04/23 ファンコイルユニットのイメージ表示 ここまで
        _cadNameSys = FixedDatas.ReadFixedDataString(dt, dr, "CadNameSys", "")
        ' ImageViewName(True) prefers this floor CAD name, and for combination units it joins the
        ' set units' floor names.
        _cadNameFloor = FixedDatas.ReadFixedDataString(dt, dr, "CadNameFloor", "")
        ' Both ReLinkRelation and SetFactor overwrite this. ReLinkRelation sets it from how many
        ' set units it actually finds, and SetFactor sets it to True.
        _setFlag = FixedDatas.ReadFixedDataBoolean(dt, dr, "SetFlag", False)
        ' Keys of up to five member units, where 0 means the slot is empty. UnitCount reads the
        ' keys directly, and ReLinkRelation resolves them against FixedDatas.OutdoorUnits.
        _setUnitKey1 = FixedDatas.ReadFixedDataInteger(dt, dr, "SetUnit1", 0)
        _setUnitKey2 = FixedDatas.ReadFixedDataInteger(dt, dr, "SetUnit2", 0)
        _setUnitKey3 = FixedDatas.ReadFixedDataInteger(dt, dr, "SetUnit3", 0)
        _setUnitKey4 = FixedDatas.ReadFixedDataInteger(dt, dr, "SetUnit4", 0)
        _setUnitKey5 = FixedDatas.ReadFixedDataInteger(dt, dr, "SetUnit5", 0)

        ' Slot limits: the suffixes 1, 2 and 3 pair each maximum unit count with its
        ' capacity-ratio ceiling.
        _maxIndoorunits = FixedDatas.ReadFixedDataInteger(dt, dr, "MaxIndoorunits", 0)
        _capacityRatioMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "CapacityRatioMin", 0)
        _capacityRatioLess15 = FixedDatas.ReadFixedDataDecimal(dt, dr, "CapacityRatioLess15", 0)
        _capacityRatioOver15 = FixedDatas.ReadFixedDataDecimal(dt, dr, "CapacityRatioOver15", 0)
        _maxIndoorunits2 = FixedDatas.ReadFixedDataInteger(dt, dr, "MaxIndoorunits2", 0)
        _maxCapacityRatio2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MaxCapacityRatio2", 0)
        ' When the first column gives 0, whether because it is absent or because it holds zero,
        ' the value is read again from the MaxCapasityRatio2 column. A row that carries the ratio
        ' under either name therefore fills the field; if both give 0, the field is 0.
        If _maxCapacityRatio2 = 0D Then
            _maxCapacityRatio2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MaxCapasityRatio2", Decimal.Zero)    '2019/07/16
        End If
        _maxIndoorunits3 = FixedDatas.ReadFixedDataInteger(dt, dr, "MaxIndoorunits3", 0)
        _maxCapacityRatio3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MaxCapacityRatio3", 0)

        ' Real and equivalent piping limits. For combination units, SetFactor replaces both with
        ' values from the chosen catalog unit or the free-combination property.
        _maxRealLength = FixedDatas.ReadFixedDataDecimal(dt, dr, "MaxRealLength", 0)        ' 実管長   2013/04/23 add
        _maxEquivalentLength = FixedDatas.ReadFixedDataDecimal(dt, dr, "MaxEquivalentLength", 0)

        _coolIndoorDB = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolIndoorDB", 0)
        _coolIndoorWB = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolIndoorWB", 0)
        _coolOutdoorDB = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolOutdoorDB", 0)
        _heatIndoorDB = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatIndoorDB", 0)
        _heatOutdoorDB = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatOutdoorDB", 0)
        _heatOutdoorWB = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatOutdoorWB", 0)

        '2015/07/07 mod start
        _coolOuDBMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolOuDBMin", 0)
        ' All eight operating-range limits fall back to 0 when the row has nothing. The typical
        ' values in the field remarks are not applied as defaults.
        _coolOuDBMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolOuDBMax", 0)
        _coolIuWBMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolIuWBMin", 0)
        _coolIuWBMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolIuWBMax", 0)
        _heatIuDBMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatIuDBMin", 0)
        _heatIuDBMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatIuDBMax", 0)
        _heatOuWBMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatOuWBMin", 0)
        _heatOuWBMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatOuWBMax", 0)

        '2014/08/22 Add,Start
        If dt.Columns.Contains("CoolIuDBMin") = True Then
            ' When the column exists, the reader's result replaces 999999, with Decimal.Zero as
            ' its fallback. Without the column, 999999 stays.
            _coolIuDBMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolIuDBMin", Decimal.Zero)
        End If

        If dt.Columns.Contains("CoolIuDBMax") = True Then
            _coolIuDBMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolIuDBMax", Decimal.Zero)
        End If
        '2014/08/22 Add,End

        '2015/05/06 style改登録
        _diagonalUpperRightIWB1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "DiagonalUpperRightIWB1", 0)
        _diagonalUpperRightODB2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "DiagonalUpperRightODB2", 0)

        '2015/07/07 mod end

        '2015/05/29　coolOuDBMaxが0でない場合能力proが存在するため
        _coolOuDBMaxPro = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolOuDBMaxPro", 0)
        ' A non-zero CoolOuDBMaxPro marks a row that has its own Pro limits. Example:
        ' CoolOuDBMaxPro 0 and CoolOuDBMax 43 give _coolOuDBMaxPro 43, and the other three Pro
        ' fields copy CoolIuWBMax and the two diagonal values.
        If _coolOuDBMaxPro <> 0 Then
            _coolIuWBMaxPro = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolIuWBMaxPro", 0)
            _diagonalUpperRightIWB1Pro = FixedDatas.ReadFixedDataDecimal(dt, dr, "DiagonalUpperRightIWB1Pro", 0)
            _diagonalUpperRightODB2Pro = FixedDatas.ReadFixedDataDecimal(dt, dr, "DiagonalUpperRightODB2Pro", 0)
        Else
            ' These are the same columns as the standard limits, so for this row the four Pro
            ' getters equal their standard counterparts.
            _coolOuDBMaxPro = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolOuDBMax", 0)
            _coolIuWBMaxPro = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolIuWBMax", 0)
            _diagonalUpperRightIWB1Pro = FixedDatas.ReadFixedDataDecimal(dt, dr, "DiagonalUpperRightIWB1", 0)
            _diagonalUpperRightODB2Pro = FixedDatas.ReadFixedDataDecimal(dt, dr, "DiagonalUpperRightODB2", 0)
        End If

        '2015/05/06 style改登録
        _coolCapacity = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolCapacity", 0)
        ' HeatCapacity(True) returns HeatCapacityMax instead of this value only when the max is
        ' above 0.
        _heatCapacity = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatCapacity", 0)

        _heatCapacityMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "HeatCapacityMax", 0)

        ' SetFactor sums the capacity code over member units, and its candidate search compares a
        ' unit's CapacityCode with the property's HpMax.
        _capacityCode = FixedDatas.ReadFixedDataDecimal(dt, dr, "CapacityCode", 0)

        ' SetFactor also sums the initial and correction refrigerant amounts for combinations.
        _initialRefrigerant = FixedDatas.ReadFixedDataDecimal(dt, dr, "InitialRefrigerant", 0)
        _correctRefrigerant = FixedDatas.ReadFixedDataDecimal(dt, dr, "CorrectRefrigerant", 0)
        _limitRefregarant = FixedDatas.ReadFixedDataDecimal(dt, dr, "LimitRefregarant", 0)
        _addChargePattern = FixedDatas.ReadFixedDataInteger(dt, dr, "AddChargePattern", 0)

        _soundPressureC = FixedDatas.ReadFixedDataDecimal(dt, dr, "SoundPressureC", 0)
        _soundPressureH = FixedDatas.ReadFixedDataDecimal(dt, dr, "SoundPressureH", 0)
        _soundPowerC = FixedDatas.ReadFixedDataDecimal(dt, dr, "SoundPowerC", 0)
        _soundPowerH = FixedDatas.ReadFixedDataDecimal(dt, dr, "SoundPowerH", 0)
        ' SetFactor sums both MCA and MOCAP across member units.
        _mCA = FixedDatas.ReadFixedDataDecimal(dt, dr, "MCA", 0)
        _mOCAP = FixedDatas.ReadFixedDataDecimal(dt, dr, "MOCAP", 0)

        _slotCount = FixedDatas.ReadFixedDataInteger(dt, dr, "SlotCount", 0)

        Dim options As String
        ' Each options column is a comma-separated list of option keys. Every key goes into that
        ' slot's dictionary with Nothing as a placeholder value, and ReLinkRelation later replaces
        ' the placeholder with the option object. Dictionary.Add throws ArgumentException if a key
        ' repeats within one list.
        options = FixedDatas.ReadFixedDataString(dt, dr, "OptionKeys1", "")
        If options <> "" Then
            For Each optionKey As String In options.Split(",")
                ' The string piece is converted to the Integer key type when it is inserted.
                _options1.Add(optionKey, Nothing)
            Next
        End If

        options = FixedDatas.ReadFixedDataString(dt, dr, "OptionKeys2", "")
        If options <> "" Then
            For Each optionKey As String In options.Split(",")
                _options2.Add(optionKey, Nothing)
            Next
        End If

        options = FixedDatas.ReadFixedDataString(dt, dr, "OptionKeys3", "")
        If options <> "" Then
            For Each optionKey As String In options.Split(",")
                _options3.Add(optionKey, Nothing)
            Next
        End If

        options = FixedDatas.ReadFixedDataString(dt, dr, "OptionKeys4", "")
        If options <> "" Then
            For Each optionKey As String In options.Split(",")
                _options4.Add(optionKey, Nothing)
            Next
        End If

        options = FixedDatas.ReadFixedDataString(dt, dr, "OptionKeys5", "")
        If options <> "" Then
            For Each optionKey As String In options.Split(",")
                ' In the fifth slot, pieces that IsNumeric rejects are skipped before parsing.
                If IsNumeric(optionKey) Then
                    _options5.Add(Integer.Parse(optionKey), Nothing)
                End If
            Next
        End If

        ' Formula texts are kept as strings. SetFactor copies formulas A through K from the
        ' matched catalog unit onto a combination unit.
        _formulaA = FixedDatas.ReadFixedDataString(dt, dr, "FormulaA", "")
        _formulaB = FixedDatas.ReadFixedDataString(dt, dr, "FormulaB", "")
        _formulaDZ = FixedDatas.ReadFixedDataString(dt, dr, "FormulaDZ", "")
        _formulaD = FixedDatas.ReadFixedDataString(dt, dr, "FormulaD", "")
        _formulaD2I = FixedDatas.ReadFixedDataString(dt, dr, "FormulaD2I", "")
        _formulaD2O = FixedDatas.ReadFixedDataString(dt, dr, "FormulaD2O", "")
        _formulaE = FixedDatas.ReadFixedDataString(dt, dr, "FormulaE", "")
        _formulaF = FixedDatas.ReadFixedDataString(dt, dr, "FormulaF", "")
        _formulaG = FixedDatas.ReadFixedDataString(dt, dr, "FormulaG", "")
        _formulaG_High = FixedDatas.ReadFixedDataString(dt, dr, "FormulaG_High", "")
        _formulaI = FixedDatas.ReadFixedDataString(dt, dr, "FormulaI", "")
        _formulaIZ = FixedDatas.ReadFixedDataString(dt, dr, "FormulaIZ", "")
        _formulaJ = FixedDatas.ReadFixedDataString(dt, dr, "FormulaJ", "")
        _formulaK = FixedDatas.ReadFixedDataString(dt, dr, "FormulaK", "")
        _formulaL = FixedDatas.ReadFixedDataString(dt, dr, "FormulaL", "")
        _formulaM = FixedDatas.ReadFixedDataString(dt, dr, "FormulaM", "")

        ' The ETC/EPI/EER and TC/IP/COP groups each hold four numbered sets plus one seasonal
        ' figure (ESEER and SCOP), and each falls back to 0.
        _eTC1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "ETC1", 0)
        _ePI1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "EPI1", 0)
        _eER1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "EER1", 0)
        _eTC2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "ETC2", 0)
        _ePI2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "EPI2", 0)
        _eER2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "EER2", 0)
        _eTC3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "ETC3", 0)
        _ePI3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "EPI3", 0)
        _eER3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "EER3", 0)
        _eTC4 = FixedDatas.ReadFixedDataDecimal(dt, dr, "ETC4", 0)
        _ePI4 = FixedDatas.ReadFixedDataDecimal(dt, dr, "EPI4", 0)
        _eER4 = FixedDatas.ReadFixedDataDecimal(dt, dr, "EER4", 0)
        _eSEER = FixedDatas.ReadFixedDataDecimal(dt, dr, "ESEER", 0)

        _tC1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "TC1", 0)
        _iP1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "IP1", 0)
        _cOP1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "COP1", 0)
        _tC2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "TC2", 0)
        _iP2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "IP2", 0)
        _cOP2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "COP2", 0)
        _tC3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "TC3", 0)
        _iP3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "IP3", 0)
        _cOP3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "COP3", 0)
        _tC4 = FixedDatas.ReadFixedDataDecimal(dt, dr, "TC4", 0)
        _iP4 = FixedDatas.ReadFixedDataDecimal(dt, dr, "IP4", 0)
        _cOP4 = FixedDatas.ReadFixedDataDecimal(dt, dr, "COP4", 0)
        _sCOP = FixedDatas.ReadFixedDataDecimal(dt, dr, "SCOP", 0)

        _erectricalCaptionOU = FixedDatas.ReadFixedDataString(dt, dr, "ErectricalCaptionOU", "")
        _erectricalCaptionOU2 = FixedDatas.ReadFixedDataString(dt, dr, "ErectricalCaptionOU2", "")
        _erectricalCaptionIU = FixedDatas.ReadFixedDataString(dt, dr, "ErectricalCaptionIU", "")

        ' Taken from the caller, not from the row. ReLinkRelation resets it to False when the
        ' linked division's SystemModelKey is 104.
        _isLC = isLC
        ' IsUsableLCType reads these four Use flags, one for each LC split arrangement.
        _useSingle = FixedDatas.ReadFixedDataBoolean(dt, dr, "UseSingle", False)
        _useTwin = FixedDatas.ReadFixedDataBoolean(dt, dr, "UseTwin", False)
        _useTriple = FixedDatas.ReadFixedDataBoolean(dt, dr, "UseTriple", False)
        _useWTwin = FixedDatas.ReadFixedDataBoolean(dt, dr, "UseWTwin", False)

        ' SetFactor copies this to combination units from their base unit.
        _minIndoorunits = FixedDatas.ReadFixedDataInteger(dt, dr, "MinIndoorunits", 0)
        ' The Decimal results are stored in Double fields here.
        _minCapacityRatio1To1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MinCapacityRatio1To1", 0)
        _maxCapacityRatio1To1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "MaxCapacityRatio1To1", 0)

        ' Comma-separated list of indoor division keys for one-to-one use. Non-numeric pieces are
        ' skipped, and an empty string adds nothing.
        Dim divType As String = FixedDatas.ReadFixedDataString(dt, dr, "Allow1to1IuDivisionKeys", "")
        If divType <> "" Then
            For Each item As String In divType.Split(",")
                If IsNumeric(item) Then
                    _Allow1to1IuDivisionKeys.Add(Integer.Parse(item))
                End If
            Next
        End If

        _safetyIWB2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "SafetyIWB2", 0)
        ' The ODB coefficients are read from columns named SafeyODB2 and SafeyODB3, and these
        ' names must match the table exactly as written.
        _safetyODB2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "SafeyODB2", 0)
        _safetyPipe2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "SafetyPipe2", 0)

        _safetyIWB3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "SafetyIWB3", 0)
        _safetyODB3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "SafeyODB3", 0)
        _safetyPipe3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "SafetyPipe3", 0)

        _formulaSensibleLC = FixedDatas.ReadFixedDataString(dt, dr, "FormulaSensibleLC", "")
        _minRealLength = FixedDatas.ReadFixedDataDecimal(dt, dr, "MinRealLength", 0)

        _capacityinHP = FixedDatas.ReadFixedDataString(dt, dr, "CapacityinHP", "")

        _isIMS = isIMS
        If isIMS Then
            ' IMS tables carry this key in the column named PipingTabaleKey and other tables in
            ' PipingTableKey; only the isIMS argument decides which is read.
            _pipingTableKey = FixedDatas.ReadFixedDataInteger(dt, dr, "PipingTabaleKey", 0)
        Else
            _pipingTableKey = FixedDatas.ReadFixedDataInteger(dt, dr, "PipingTableKey", 0)
        End If

        _maxLengthperUnit = FixedDatas.ReadFixedDataDecimal(dt, dr, "MaxLengthperUnit", 0)
        _minLengthperUnit = FixedDatas.ReadFixedDataDecimal(dt, dr, "MinLengthperUnit", 0)
        _maxTotalLength = FixedDatas.ReadFixedDataDecimal(dt, dr, "MaxTotalLength", 0)
        _chargelessLength = FixedDatas.ReadFixedDataDecimal(dt, dr, "ChargelessLength", 0)
        _maxHeight = FixedDatas.ReadFixedDataDecimal(dt, dr, "MaxHeight", 0)
        _nonuseNewtralPoint = FixedDatas.ReadFixedDataBoolean(dt, dr, "NonuseNewtralPoint", False)
        ' Seven high-ambient bounds. CanSelectHighAmbient treats any one of them being non-zero as
        ' support.
        _hiAmbientCapaMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "HiAmbientCapaMin", 0)
        _hiAmbientCapaMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "HiAmbientCapaMax", 0)
        _hiAmbientCapaMaxH2over15 = FixedDatas.ReadFixedDataDecimal(dt, dr, "HiAmbientCapaMaxH2over15", 0)
        _hiAmbientDBMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "HiAmbientDBMin", 0)
        _hiAmbientDBMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "HiAmbientDBMax", 0)
        _hiAmbientWBMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "HiAmbientWBMin", 0)
        _hiAmbientWBMax = FixedDatas.ReadFixedDataDecimal(dt, dr, "HiAmbientWBMax", 0)
        ' Read from the column named ElevationLimt.
        _elevationLimit = FixedDatas.ReadFixedDataDecimal(dt, dr, "ElevationLimt", 0)
        _maxIndoorCapCode = FixedDatas.ReadFixedDataDecimal(dt, dr, "MaxIndoorCapCode", 0)
        _addChargeCalcCoef = FixedDatas.ReadFixedDataDecimal(dt, dr, "AddChargeCalcCoef", 0)
        _designateYBranch = FixedDatas.ReadFixedDataInteger(dt, dr, "DesignateYBranch", 0)
        _limitHeaderPort = FixedDatas.ReadFixedDataInteger(dt, dr, "LimitHeaderPort", 0)
        _spcFormulaFlag = FixedDatas.ReadFixedDataInteger(dt, dr, "spcFormulaFlag", 0)
        _propertyImageName = FixedDatas.ReadFixedDataString(dt, dr, "PropertyImageName", "")
        ' SetFactor copies the two All03HP values to combination units from their base unit.
        _allowFreeCombine = FixedDatas.ReadFixedDataBoolean(dt, dr, "AllowFreeCombine", False)
        _all03HP_MaxIndoorunits = FixedDatas.ReadFixedDataInteger(dt, dr, "All03HP_MaxIndoorunits", 0)
        _all03HP_MinCapacityRatio = FixedDatas.ReadFixedDataDecimal(dt, dr, "All03HP_MinCapacityRatio", 0)
        _allowSingleSystem = FixedDatas.ReadFixedDataBoolean(dt, dr, "AllowSingleSystem", False)
        _singleSystemChkKey = FixedDatas.ReadFixedDataInteger(dt, dr, "SingleSystemChkKey", 0)
        _coolCapacityT3 = FixedDatas.ReadFixedDataDecimal(dt, dr, "CoolCapacityT3", 0)
        ' GetRankParcent reads the capacity rank and the percentage ranks below. CapacityRank
        ' answers a ratio of 100 in the B pattern, and the Rank_ columns answer the other ratios.
        _capacityRank = FixedDatas.ReadFixedDataDecimal(dt, dr, "CapacityRank", 0)
        _totalRankMin = FixedDatas.ReadFixedDataDecimal(dt, dr, "TotalRankMin", 0)
        _totalRankLess15_1 = FixedDatas.ReadFixedDataDecimal(dt, dr, "TotalRankLess15_1", 0)
        _totalRankLess15_2 = FixedDatas.ReadFixedDataDecimal(dt, dr, "TotalRankLess15_2", 0)
        _totalRankOver15 = FixedDatas.ReadFixedDataDecimal(dt, dr, "TotalRankOver15", 0)
        _rank80 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Rank_80", 0)
        _rank90 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Rank_90", 0)
        _rank110 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Rank_110", 0)
        _rank120 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Rank_120", 0)
        _rank135 = FixedDatas.ReadFixedDataDecimal(dt, dr, "Rank_135", 0)

    End Sub

#Region "非DBメンバアクセサ"

    ''' <summary>本体方式区分キー</summary>
    Public ReadOnly Property DivisionKey() As Integer
        Get
            ' 0 when the row has no DivisionKey. SetFactor replaces it with the Key of its
            ' division argument, and both EnableOu and the SetFactor search compare against it.
            Return Me._divisionKey
        End Get
    End Property

    ''' <summary>本体方式区分</summary>
    Public ReadOnly Property Division() As FixedSystemDivision
        Get
            ' Nothing until ReLinkRelation finds _divisionKey in the division collection or
            ' SetFactor assigns its division argument.
            Return Me._division
        End Get
    End Property

    ''' <summary>System categories of this unit: the category of its division.</summary>
    Public ReadOnly Property SystemTypeKeys() As List(Of GlobalModule.SystemTypeKeys)
        Get
            ' A new list is built on every call, holding the division's SystemCategoryKey when a
            ' division is linked and nothing otherwise, so callers can change it without affecting
            ' this unit.
            Dim keys As New List(Of GlobalModule.SystemTypeKeys)
            If Me._division IsNot Nothing Then keys.Add(Me._division.SystemCategoryKey)
            Return keys
        End Get
    End Property

    ''' <summary>設計上限値オニャンコ</summary>
    ''' <remarks>先ずはこの外機が使用する設計上限値一式</remarks>
    Public ReadOnly Property LimitValues() As List(Of FixedLimitValue)
        Get
            ' Empty right after ReadFieldXML and filled by ReLinkRelation. The list object itself
            ' is returned, so any change a caller makes is visible here.
            Return Me._limitValues
        End Get
    End Property

    ''' <summary>表示順序</summary>
    Public ReadOnly Property Order() As Integer
        Get
            Return Me._order
        End Get
    End Property

    ''' <summary>地域キー</summary>
    Public ReadOnly Property RegionKeys() As List(Of Integer)
        Get
            ' The live list is returned. EnableOu checks membership in it, and SetFactor's
            ' candidate search compares it, element by element in order, with the IU1 unit's list.
            Return Me._regionKeys
        End Get
    End Property

    ''' <summary>種類</summary>
    Public ReadOnly Property TypeName() As String
        Get
            Return Me._typeName
        End Get
    End Property

    ''' <summary>品名</summary>
    ''' <param name="antiCorrosion">対塩害仕様品名ならTrue</param>
    Public ReadOnly Property ModelName(ByVal antiCorrosion As Boolean) As String
        Get
            ' True picks the anti-corrosion name, which may be empty when the model has none;
            ' there is no fallback to the plain name.
            If antiCorrosion Then
                Return Me._antiCorrosionName
            Else
                Return Me._modelName
            End If
        End Get
    End Property

    ''' <summary>品名</summary>
    Public ReadOnly Property ModelName() As String
        Get
            Return Me._modelName
        End Get
    End Property

    ''' <summary>品名</summary>
    ''' <param name="antiCorrosion">対塩害仕様品名ならTrue</param>
    ''' <param name="heavAntiCorrosion">重対塩害仕様品名ならTrue</param>
    Public ReadOnly Property ModelName(ByVal antiCorrosion As Boolean, ByVal heavAntiCorrosion As Boolean) As String
        Get
            ' The heavy name wins over the plain anti-corrosion name. (True, True) and (False,
            ' True) both return the heavy name, (True, False) returns the anti-corrosion name, and
            ' (False, False) returns the plain name.
            If heavAntiCorrosion Then
                Return Me._heavyAntiCorrosionName
            ElseIf antiCorrosion Then
                Return Me._antiCorrosionName
            Else
                Return Me._modelName
            End If
        End Get
    End Property

    ''' <summary>品名(対塩害仕様)</summary>
    Public ReadOnly Property AntiCorrosionName() As String
        Get
            Return Me._antiCorrosionName
        End Get
    End Property

    ''' <summary>対塩害仕様を選んだときの品名(対塩害仕様)。選ばないときは空</summary>
    Public ReadOnly Property AntiCorrosion(ByVal isAntiCorrosion As Boolean) As String
        Get
            ' Returns String.Empty, not the plain model name, when isAntiCorrosion is False.
            Return If(isAntiCorrosion, Me._antiCorrosionName, String.Empty)
        End Get
    End Property

    ''' <summary>品名(重対塩害仕様)</summary>
    Public ReadOnly Property HeavyAntiCorrosionName() As String
        Get
            Return Me._heavyAntiCorrosionName
        End Get
    End Property

    ''' <summary>対塩害仕様判定</summary>
    ''' <value>対塩害仕様品名があればTrue</value>
    ''' <returns>対塩害仕様品名があればTrue</returns>
    Public ReadOnly Property IsAntiCorrosion() As Boolean
        Get
            Dim ans As Boolean = False

            ' Nothing and the empty string both give False, while any other text, even spaces,
            ' gives True. A combination built by SetFactor holds its own name here, so it reports
            ' True whenever that name is non-empty.
            If _antiCorrosionName Is Nothing OrElse _antiCorrosionName = String.Empty OrElse _antiCorrosionName = "" Then
                ans = False
            Else
                ans = True
            End If

            Return ans
        End Get
    End Property

    ''' <summary>重対塩害仕様判定</summary>
    ''' <value>重対塩害仕様品名があればTrue</value>
    ''' <returns>重対塩害仕様品名があればTrue</returns>
    Public ReadOnly Property IsHeavyAntiCorrosion() As Boolean
        Get
            ' The same test applied to the heavy name, done with String.IsNullOrEmpty.
            Return Not String.IsNullOrEmpty(Me._heavyAntiCorrosionName)
        End Get
    End Property

    ''' <summary>供給周波数 50/60</summary>
    Public ReadOnly Property Cycle() As List(Of Integer)
        Get
            ' Live list of supply frequencies parsed by ReadFieldXML; EnableOu looks up the
            ' requested cycle in it.
            Return Me._cycle
        End Get
    End Property

    ''' <summary>使用する系統計上テーブルキー</summary>
    Public ReadOnly Property SystemCheckTableKey() As Integer
        Get
            Return Me._systemCheckTableKey
        End Get
    End Property

    ''' <summary>非表示フラグ</summary>
    Public ReadOnly Property HideFlag() As Boolean
        Get
            Return Me._hideFlag
        End Get
    End Property

    ''' <summary>タイプ区分キー</summary>
    Public ReadOnly Property TypeEnum() As Integer
        Get
            ' IsCoolingOnly, IsHighEfficienty, IsColdResionSpecmodel and EnableOu compare this raw
            ' integer with UnitTypeKeys values.
            Return Me._typeEnum
        End Get
    End Property

    ''' <summary>イメージ名称</summary>
    Public ReadOnly Property ImageName() As String
        Get
            ' May hold the ou_noimage fallback set in ReadFieldXML, or the name SetFactor chooses
            ' for a combination.
            Return Me._imageName
        End Get
    End Property

    ''' <summary>品番区分（新形式は1、新新形式は2）</summary>
    Public ReadOnly Property AgeNumber() As AgeNumber
        Get
            ' TypeOld_1 unless the AgeNumber column exists; SetFactor takes the value from the
            ' division instead.
            Return Me._ageNumber
        End Get
    End Property

    ''' <summary>位相数キー</summary>
    Public ReadOnly Property Phase() As Integer
        Get
            Return Me._phase
        End Get
    End Property

    Public Function IsPhazeUsable(ByVal phaseKey As GlobalModule.PhaseKeys) As Boolean
        ' Tests exact equality between the stored phase key and the enum value, so a unit read
        ' with phase 0 matches only a PhaseKeys member whose value is 0, if one exists.
        Return Me._phase = phaseKey
    End Function

    ''' <summary>電圧キー</summary>
    Public ReadOnly Property Voltage() As Integer
        Get
            Return Me._voltage
        End Get
    End Property

    ''' <summary>CAD名称-系統</summary>
    Public ReadOnly Property CadNameSys() As String
        Get
            Return Me._cadNameSys
        End Get
    End Property

    ''' <summary>CAD名称-フロア</summary>
    Public ReadOnly Property CadNameFloor() As String
        Get
            Return Me._cadNameFloor
        End Get
    End Property

    ''' <summary>組合せフラグ</summary>
    Public ReadOnly Property SetFlag() As Boolean
        Get
            ' After linking, this reflects ReLinkRelation's count of resolved set units rather
            ' than only the SetFlag column.
            Return Me._setFlag
        End Get
    End Property

    ''' <summary>オプションセットキー１</summary>
    Public ReadOnly Property SetUnitKey1() As Integer
        Get
            Return Me._setUnitKey1
        End Get
    End Property

    ''' <summary>オプションセットキー2</summary>
    Public ReadOnly Property SetUnitKey2() As Integer
        Get
            Return Me._setUnitKey2
        End Get
    End Property

    ''' <summary>オプションセットキー3</summary>
    Public ReadOnly Property SetUnitKey3() As Integer
        Get
            Return Me._setUnitKey3
        End Get
    End Property

    ''' <summary>オプションセットキー4</summary>
    Public ReadOnly Property SetUnitKey4() As Integer
        Get
            Return Me._setUnitKey4
        End Get
    End Property

    ''' <summary>オプションセットキー5</summary>
    Public ReadOnly Property SetUnitKey5() As Integer
        Get
            Return Me._setUnitKey5
        End Get
    End Property

    ''' <summary>オプションセット１</summary>
    Public ReadOnly Property SetUnit1() As FixedOutdoorUnit
        Get
            ' Nothing until ReLinkRelation resolves _setUnitKey1 or SetFactor assigns it.
            ' SetFactor treats this first member as its base unit.
            Return Me._setUnit1
        End Get
    End Property

    ''' <summary>オプションセット2</summary>
    Public ReadOnly Property SetUnit2() As FixedOutdoorUnit
        Get
            Return Me._setUnit2
        End Get
    End Property

    ''' <summary>オプションセット3</summary>
    Public ReadOnly Property SetUnit3() As FixedOutdoorUnit
        Get
            Return Me._setUnit3
        End Get
    End Property

    ''' <summary>オプションセット4</summary>
    Public ReadOnly Property SetUnit4() As FixedOutdoorUnit
        Get
            Return Me._setUnit4
        End Get
    End Property

    ''' <summary>オプションセット5</summary>
    Public ReadOnly Property SetUnit5() As FixedOutdoorUnit
        Get
            Return Me._setUnit5
        End Get
    End Property

    ''' <summary>ユニット数</summary>
    Public ReadOnly Property UnitCount() As Integer
        Get
            ' Without the set flag, the unit counts as one. Otherwise the highest non-zero key
            ' slot gives the count: keys 1, 2 and 3 set with 4 and 5 at 0 give 3. Keys 1 and 3 set
            ' with 2 at 0 also give 3, because only the highest filled slot is checked.
            If Me._setFlag = False Then
                Return 1
            Else
                If Me._setUnitKey5 <> 0 Then
                    Return 5
                ElseIf Me._setUnitKey4 <> 0 Then
                    Return 4
                ElseIf Me._setUnitKey3 <> 0 Then
                    Return 3
                ElseIf Me._setUnitKey2 <> 0 Then
                    Return 2
                Else
                    ' With the set flag on but only slot 1 filled, or no slot filled, the answer
                    ' is still 1.
                    Return 1
                End If
            End If
        End Get
    End Property

    ''' <summary>最大設置台数1(1スロット目)</summary>
    Public ReadOnly Property MaxIndoorunits() As Integer
        Get
            Return Me._maxIndoorunits
        End Get
    End Property

    ''' <summary>能力比下限</summary>
    Public ReadOnly Property CapacityRatioMin() As Decimal
        Get
            ' For combination units, SetFactor copies this from the named catalog unit or from the
            ' property.
            Return Me._capacityRatioMin
        End Get
    End Property

    ''' <summary>能力比上限（15馬力)</summary>
    Public ReadOnly Property CapacityRatioLess15() As Decimal
        Get
            Return Me._capacityRatioLess15
        End Get
    End Property

    ''' <summary>能力比上限(15超馬力)</summary>
    Public ReadOnly Property CapacityRatioOver15() As Decimal
        Get
            Return Me._capacityRatioOver15
        End Get
    End Property

    ''' <summary>最大設置台数2(2スロット目)</summary>
    Public ReadOnly Property MaxIndoorunits2() As Integer
        Get
            Return Me._maxIndoorunits2
        End Get
    End Property

    ''' <summary>能力比上限2</summary>
    Public ReadOnly Property MaxCapacityRatio2() As Decimal
        Get
            ' May hold the value read from the MaxCapasityRatio2 fallback column.
            Return Me._maxCapacityRatio2
        End Get
    End Property

    ''' <summary>最大設置台数1(3スロット目)</summary>
    Public ReadOnly Property MaxIndoorunits3() As Integer
        Get
            Return Me._maxIndoorunits3
        End Get
    End Property

    ''' <summary>能力比上限3</summary>
    Public ReadOnly Property MaxCapacityRatio3() As Decimal
        Get
            Return Me._maxCapacityRatio3
        End Get
    End Property

    ''' <summary>最大実管長(1スロット目)</summary>
    Public ReadOnly Property MaxRealLength() As Decimal
        Get
            Return Me._maxRealLength
        End Get
    End Property

    ''' <summary>最大相当管長(1スロット目)</summary>
    Public ReadOnly Property MaxEquivalentLength() As Decimal
        Get
            Return Me._maxEquivalentLength
        End Get
    End Property

    ''' <summary>最小設置台数1(1スロット目)</summary>
    Public ReadOnly Property MinIndoorunits() As Integer
        Get
            ' For combination units, this comes from the base unit, not from the property.
            Return Me._minIndoorunits
        End Get
    End Property

    ''' <summary>1対1専用 最小能力比</summary>
    Public ReadOnly Property MinCapacityRatio1To1() As Double
        Get
            ' Stored as Double, although it is read as Decimal.
            Return Me._minCapacityRatio1To1
        End Get
    End Property

    ''' <summary>1対1専用 最大能力比</summary>
    Public ReadOnly Property MaxCapacityRatio1To1() As Double
        Get
            Return Me._maxCapacityRatio1To1
        End Get
    End Property

    ''' <summary>1対1専用 室内機タイプキー</summary>
    Public ReadOnly Property Allow1to1IuDivisionKeys() As List(Of Integer)
        Get
            ' Live list, which is empty when the row gave no numeric keys.
            Return Me._Allow1to1IuDivisionKeys
        End Get
    End Property

    ''' <summary>品番変換マスタで使用する能力コードの下限</summary>
    ''' <remarks>項目復活</remarks>
    Public ReadOnly Property MaxIndoorCapCode() As Decimal
        Get
            Return Me._maxIndoorCapCode
        End Get
    End Property

    ''' <summary>分岐管に指定したことがある品番</summary>
    Public ReadOnly Property DesignateYBranch() As Integer
        Get
            Return Me._designateYBranch
        End Get
    End Property

    ''' <summary>接続可能なヘッダー管のポート番号</summary>
    Public ReadOnly Property LimitHeaderPort() As Integer
        Get
            Return Me._limitHeaderPort
        End Get
    End Property

    ' 2013/12/09 Cool能力　上限用　追加 start

    '2014/09/03 Add, Start
    ''' <summary>冷房外気使用範囲(下限)：外気DB</summary>
    ''' <remarks> 基本は -5℃ </remarks>
    Public ReadOnly Property CoolOuDBMin() As Decimal
        Get
            ' The eight range getters return exactly what ReadFieldXML read, which is 0 when the
            ' row had nothing; the typical values in the remarks are not substituted.
            Return Me._coolOuDBMin
        End Get
    End Property
    ''' <summary>冷房外気使用範囲(上限)：外気DB</summary>
    ''' <remarks> 基本は 43℃ </remarks>
    Public ReadOnly Property CoolOuDBMax() As Decimal
        Get
            Return Me._coolOuDBMax
        End Get
    End Property
    ''' <summary>冷房内気使用範囲(下限)：内気WB</summary>
    ''' <remarks> 基本は 15℃ (WB) </remarks>
    Public ReadOnly Property CoolIuWBMin() As Decimal
        Get
            Return Me._coolIuWBMin
        End Get
    End Property
    ''' <summary>冷房内気使用範囲(上限)：内気WB</summary>
    ''' <remarks> 品番により異なる 14～21℃ </remarks>
    Public ReadOnly Property CoolIuWBMax() As Decimal
        Get
            Return Me._coolIuWBMax
        End Get
    End Property

    ''' <summary>暖房内気使用範囲(下限)：内気DB</summary>
    ''' <remarks> 品番により異なる </remarks>
    Public ReadOnly Property HeatIuDBMin() As Decimal
        Get
            Return Me._heatIuDBMin
        End Get
    End Property
    ''' <summary>暖房内気使用範囲(上限)：内気DB</summary>
    ''' <remarks> 基本は 28℃（DB）</remarks>
    Public ReadOnly Property HeatIuDBMax() As Decimal
        Get
            Return Me._heatIuDBMax
        End Get
    End Property
    ''' <summary>暖房外気使用範囲(下限)：外気WB</summary>
    ''' <remarks> 基本は -15℃ </remarks>
    Public ReadOnly Property HeatOuWBMin() As Decimal
        Get
            Return Me._heatOuWBMin
        End Get
    End Property
    ''' <summary>暖房外気使用範囲(上限)：外気WB</summary>
    ''' <remarks> 基本は 15.5℃ </remarks>
    Public ReadOnly Property HeatOuWBMax() As Decimal
        Get
            Return Me._heatOuWBMax
        End Get
    End Property

    '2014/09/03 Add, Start
    Public ReadOnly Property CoolIuDBMin() As Decimal
        Get
            ' Returns 999999 when the table lacked the CoolIuDBMin column.
            Return _coolIuDBMin
        End Get
    End Property

    Public ReadOnly Property CoolIuDBMax() As Decimal
        Get
            Return _coolIuDBMax
        End Get
    End Property
    '2014/09/03 Add, End


    '--------------------style改登録　2015/05/07 開始--------------------------
    '2015/05/06  style改登録
    Public ReadOnly Property DiagonalUpperRightIWB1() As Decimal
        Get
            Return Me._diagonalUpperRightIWB1
        End Get
    End Property

    Public ReadOnly Property DiagonalUpperRightODB2() As Decimal
        Get
            Return Me._diagonalUpperRightODB2
        End Get
    End Property

    Public ReadOnly Property CoolOuDBMaxPro() As Decimal
        Get
            ' Equals CoolOuDBMax for rows whose CoolOuDBMaxPro column gave 0.
            Return Me._coolOuDBMaxPro
        End Get
    End Property
    Public ReadOnly Property CoolIuWBMaxPro() As Decimal
        Get
            Return Me._coolIuWBMaxPro
        End Get
    End Property

    Public ReadOnly Property DiagonalUpperRightIWB1Pro() As Decimal
        Get
            Return Me._diagonalUpperRightIWB1Pro
        End Get
    End Property

    Public ReadOnly Property DiagonalUpperRightODB2Pro() As Decimal
        Get
            Return Me._diagonalUpperRightODB2Pro
        End Get
    End Property

    ''' <summary>冷房公称能力</summary>
    ''' <remarks>絶対能力</remarks>
    Public ReadOnly Property CoolCapacity() As Decimal
        Get
            ' For a combination built by SetFactor, this is the sum of the members' cooling
            ' capacities.
            Return Me._coolCapacity
        End Get
    End Property

    ''' <summary>暖房公称能力</summary>
    ''' <remarks>絶対能力</remarks>
    Public ReadOnly Property HeatCapacity(Optional ByVal isMax As Boolean = False) As Decimal
        Get
            ' The max value is used only when it is requested and positive. Example: heat 28 and
            ' max 0 with isMax True returns 28, while with max 31.5 it returns 31.5. SetFactor
            ' sums the plain value (isMax False).
            If isMax = True AndAlso Me._heatCapacityMax > 0 Then
                Return Me._heatCapacityMax
            Else
                Return Me._heatCapacity
            End If
        End Get
    End Property

    ''' <summary>暖房公称能力MAX</summary>
    Public ReadOnly Property HeatCapacityMax() As Decimal
        Get
            ' The raw max field, 0 when not given; unlike HeatCapacity(True), it has no fallback.
            Return Me._heatCapacityMax
        End Get
    End Property



    ''' <summary>能力コード</summary>
    Public ReadOnly Property CapacityCode() As Decimal
        Get
            Return Me._capacityCode
        End Get
    End Property

    ''' <summary>初期冷媒充填量</summary>
    Public ReadOnly Property InitialRefrigerant() As Decimal
        Get
            ' For combination units, the sum of the members' initial refrigerant.
            Return Me._initialRefrigerant
        End Get
    End Property

    ''' <summary>補正冷媒量</summary>
    Public ReadOnly Property CorrectRefrigerant() As Decimal
        Get
            Return Me._correctRefrigerant
        End Get
    End Property

    ''' <summary>規制冷媒量以下</summary>
    Public ReadOnly Property LimitRefregarant() As Decimal
        Get
            ' For combination units, this is copied from the named catalog unit or the property
            ' rather than summed.
            Return Me._limitRefregarant
        End Get
    End Property

    ''' <summary>追加充填量パターン</summary>
    Public ReadOnly Property AddChargePattern() As Integer
        Get
            ' SetFactor copies this to combination units from their base unit.
            Return Me._addChargePattern
        End Get
    End Property

    Public ReadOnly Property AddChargeCalcCoef() As Decimal
        Get
            Return Me._addChargeCalcCoef
        End Get
    End Property

    ''' <summary>冷房能力 T3条件</summary>
    Public ReadOnly Property CoolCapacityT3() As Decimal
        Get
            Return Me._coolCapacityT3
        End Get
    End Property

    ''' <summary>能力ランク</summary>
    Public ReadOnly Property CapacityRank() As Decimal
        Get
            ' GetRankParcent returns this for a ratio of 100 in the B pattern.
            Return Me._capacityRank
        End Get
    End Property

    Public ReadOnly Property TotalRankMin() As Decimal
        Get
            Return Me._totalRankMin
        End Get
    End Property

    Public ReadOnly Property TotalRankLess15_1() As Decimal
        Get
            Return Me._totalRankLess15_1
        End Get
    End Property

    Public ReadOnly Property TotalRankLess15_2() As Decimal
        Get
            Return Me._totalRankLess15_2
        End Get
    End Property

    Public ReadOnly Property TotalRankOver15() As Decimal
        Get
            Return Me._totalRankOver15
        End Get
    End Property

    ''' <summary>音圧C</summary>
    Public ReadOnly Property SoundPressureC() As Decimal
        Get
            Return Me._soundPressureC
        End Get
    End Property

    ''' <summary>音圧H</summary>
    Public ReadOnly Property SoundPressureH() As Decimal
        Get
            Return Me._soundPressureH
        End Get
    End Property

    ''' <summary>音響パワーC</summary>
    Public ReadOnly Property SoundPowerC() As Decimal
        Get
            Return Me._soundPowerC
        End Get
    End Property

    ''' <summary>音響パワー.H</summary>
    Public ReadOnly Property SoundPowerH() As Decimal
        Get
            Return Me._soundPowerH
        End Get
    End Property

    ''' <summary>MCA</summary>
    Public ReadOnly Property MCA() As Decimal
        Get
            ' For a combination unit, the sum over its members; MOCAP works the same way.
            Return Me._mCA
        End Get
    End Property

    ''' <summary>MOCAP</summary>
    Public ReadOnly Property MOCAP() As Decimal
        Get
            Return Me._mOCAP
        End Get
    End Property

    ''' <summary>スロット数</summary>
    Public ReadOnly Property SlotCount() As Integer
        Get
            Return Me._slotCount
        End Get
    End Property

    ''' <summary>オプション一覧 1スロット目</summary>
    Public ReadOnly Property Options1() As Dictionary(Of Integer, FixedOutdoorUnit_Option)
        Get
            ' The value is Nothing for any key that ReLinkRelation could not find among the option
            ' objects, and for every key before it runs, so callers must expect Nothing values.
            Return Me._options1
        End Get
    End Property

    ''' <summary>オプション一覧 2スロット目</summary>
    Public ReadOnly Property Options2() As Dictionary(Of Integer, FixedOutdoorUnit_Option)
        Get
            Return Me._options2
        End Get
    End Property

    ''' <summary>オプション一覧 3スロット目</summary>
    Public ReadOnly Property Options3() As Dictionary(Of Integer, FixedOutdoorUnit_Option)
        Get
            Return Me._options3
        End Get
    End Property

    ''' <summary>オプション一覧 4スロット目</summary>
    Public ReadOnly Property Options4() As Dictionary(Of Integer, FixedOutdoorUnit_Option)
        Get
            Return Me._options4
        End Get
    End Property

    ''' <summary>オプション一覧 5スロット目</summary>
    Public ReadOnly Property Options5() As Dictionary(Of Integer, FixedOutdoorUnit_Option)
        Get
            ' This is the only slot whose keys were filtered with IsNumeric when read.
            Return Me._options5
        End Get
    End Property

    ''' <summary>計算式A</summary>
    Public ReadOnly Property FormulaA() As String
        Get
            Return Me._formulaA
        End Get
    End Property

    ''' <summary>計算式B</summary>
    Public ReadOnly Property FormulaB() As String
        Get
            Return Me._formulaB
        End Get
    End Property

    ''' <summary>計算式DZ</summary>
    Public ReadOnly Property FormulaDZ() As String
        Get
            Return Me._formulaDZ
        End Get
    End Property

    ''' <summary>計算式D</summary>
    Public ReadOnly Property FormulaD() As String
        Get
            Return Me._formulaD
        End Get
    End Property

    ''' <summary>計算式D2I</summary>
    Public ReadOnly Property FormulaD2I() As String
        Get
            Return Me._formulaD2I
        End Get
    End Property

    ''' <summary>計算式D2O</summary>
    Public ReadOnly Property FormulaD2O() As String
        Get
            Return Me._formulaD2O
        End Get
    End Property

    ''' <summary>計算式E</summary>
    Public ReadOnly Property FormulaE() As String
        Get
            Return Me._formulaE
        End Get
    End Property

    ''' <summary>計算式F</summary>
    Public ReadOnly Property FormulaF() As String
        Get
            Return Me._formulaF
        End Get
    End Property

    ''' <summary>計算式G</summary>
    Public ReadOnly Property FormulaG() As String
        Get
            Return Me._formulaG
        End Get
    End Property

    ''' <summary>計算式G_High</summary>
    Public ReadOnly Property FormulaG_High() As String
        Get
            Return Me._formulaG_High
        End Get
    End Property

    ''' <summary>計算式I</summary>
    Public ReadOnly Property FormulaI() As String
        Get
            Return Me._formulaI
        End Get
    End Property

    ''' <summary>計算式IZ</summary>
    Public ReadOnly Property FormulaIZ() As String
        Get
            Return Me._formulaIZ
        End Get
    End Property

    ''' <summary>計算式J</summary>
    Public ReadOnly Property FormulaJ() As String
        Get
            Return Me._formulaJ
        End Get
    End Property

    ''' <summary>計算式K</summary>
    Public ReadOnly Property FormulaK() As String
        Get
            Return Me._formulaK
        End Get
    End Property

    ''' <summary>計算式L</summary>
    Public ReadOnly Property FormulaL() As String
        Get
            Return Me._formulaL
        End Get
    End Property

    ''' <summary>計算式M</summary>
    Public ReadOnly Property FormulaM() As String
        Get
            Return Me._formulaM
        End Get
    End Property

    ''' <summary>ツインの場合の高低差一律係数</summary>
    Public ReadOnly Property SafetyIWB2() As Decimal
        Get
            Return Me._safetyIWB2
        End Get
    End Property

    ''' <summary>ツインの場合の高低差一律係数</summary>
    Public ReadOnly Property SafetyODB2() As Decimal
        Get
            Return Me._safetyODB2
        End Get
    End Property

    ''' <summary>ツインの場合の配管長一律係数</summary>
    Public ReadOnly Property SafetyPipe2() As Decimal
        Get
            Return Me._safetyPipe2
        End Get
    End Property

    ''' <summary>トリプルの場合の高低差一律係数</summary>
    Public ReadOnly Property SafetyIWB3() As Decimal
        Get
            Return Me._safetyIWB3
        End Get
    End Property

    ''' <summary>トリプルの場合の高低差一律係数</summary>
    Public ReadOnly Property SafetyODB3() As Decimal
        Get
            Return Me._safetyODB3
        End Get
    End Property

    ''' <summary>トリプルの場合の配管長一律係数</summary>
    Public ReadOnly Property SafetyPipe3() As Decimal
        Get
            Return Me._safetyPipe3
        End Get
    End Property

    ''' <summary>ETC1</summary>
    Public ReadOnly Property ETC1() As Decimal
        Get
            Return Me._eTC1
        End Get
    End Property

    ''' <summary>EPI1</summary>
    Public ReadOnly Property EPI1() As Decimal
        Get
            Return Me._ePI1
        End Get
    End Property

    ''' <summary>EER1</summary>
    Public ReadOnly Property EER1() As Decimal
        Get
            Return Me._eER1
        End Get
    End Property

    ''' <summary>ETC2</summary>
    Public ReadOnly Property ETC2() As Decimal
        Get
            Return Me._eTC2
        End Get
    End Property

    ''' <summary>EPI2</summary>
    Public ReadOnly Property EPI2() As Decimal
        Get
            Return Me._ePI2
        End Get
    End Property

    ''' <summary>EER2</summary>
    Public ReadOnly Property EER2() As Decimal
        Get
            Return Me._eER2
        End Get
    End Property

    ''' <summary>ETC3</summary>
    Public ReadOnly Property ETC3() As Decimal
        Get
            Return Me._eTC3
        End Get
    End Property

    ''' <summary>EPI3</summary>
    Public ReadOnly Property EPI3() As Decimal
        Get
            Return Me._ePI3
        End Get
    End Property

    ''' <summary>EER3</summary>
    Public ReadOnly Property EER3() As Decimal
        Get
            Return Me._eER3
        End Get
    End Property

    ''' <summary>ETC4</summary>
    Public ReadOnly Property ETC4() As Decimal
        Get
            Return Me._eTC4
        End Get
    End Property

    ''' <summary>EPI4</summary>
    Public ReadOnly Property EPI4() As Decimal
        Get
            Return Me._ePI4
        End Get
    End Property

    ''' <summary>EER4</summary>
    Public ReadOnly Property EER4() As Decimal
        Get
            Return Me._eER4
        End Get
    End Property

    ''' <summary>ESEER</summary>
    Public ReadOnly Property ESEER() As Decimal
        Get
            Return Me._eSEER
        End Get
    End Property

    ''' <summary>TC1</summary>
    Public ReadOnly Property TC1() As Decimal
        Get
            Return Me._tC1
        End Get
    End Property

    ''' <summary>IP1</summary>
    Public ReadOnly Property IP1() As Decimal
        Get
            Return Me._iP1
        End Get
    End Property

    ''' <summary>COP1</summary>
    Public ReadOnly Property COP1() As Decimal
        Get
            Return Me._cOP1
        End Get
    End Property

    ''' <summary>TC2</summary>
    Public ReadOnly Property TC2() As Decimal
        Get
            Return Me._tC2
        End Get
    End Property

    ''' <summary>IP2</summary>
    Public ReadOnly Property IP2() As Decimal
        Get
            Return Me._iP2
        End Get
    End Property

    ''' <summary>COP2</summary>
    Public ReadOnly Property COP2() As Decimal
        Get
            Return Me._cOP2
        End Get
    End Property

    ''' <summary>TC3</summary>
    Public ReadOnly Property TC3() As Decimal
        Get
            Return Me._tC3
        End Get
    End Property

    ''' <summary>IP3</summary>
    Public ReadOnly Property IP3() As Decimal
        Get
            Return Me._iP3
        End Get
    End Property

    ''' <summary>COP3</summary>
    Public ReadOnly Property COP3() As Decimal
        Get
            Return Me._cOP3
        End Get
    End Property

    ''' <summary>TC4</summary>
    Public ReadOnly Property TC4() As Decimal
        Get
            Return Me._tC4
        End Get
    End Property

    ''' <summary>IP4</summary>
    Public ReadOnly Property IP4() As Decimal
        Get
            Return Me._iP4
        End Get
    End Property

    ''' <summary>COP4</summary>
    Public ReadOnly Property COP4() As Decimal
        Get
            Return Me._cOP4
        End Get
    End Property

    ''' <summary>SCOP</summary>
    Public ReadOnly Property SCOP() As Decimal
        Get
            Return Me._sCOP
        End Get
    End Property

    ''' <summary>ErectricalCaptionOU</summary>
    Public ReadOnly Property ErectricalCaptionOU() As String
        Get
            ' SetFactor copies all three electrical captions from its base unit.
            Return Me._erectricalCaptionOU
        End Get
    End Property

    ''' <summary>ErectricalCaptionOU2</summary>
    Public ReadOnly Property ErectricalCaptionOU2() As String
        Get
            Return Me._erectricalCaptionOU2
        End Get
    End Property

    ''' <summary>ErectricalCaptionIU</summary>
    Public ReadOnly Property ErectricalCaptionIU() As String
        Get
            Return Me._erectricalCaptionIU
        End Get
    End Property

    Public ReadOnly Property NonuseNewtralPoint() As Boolean
        Get
            Return Me._nonuseNewtralPoint
        End Get
    End Property

    Public ReadOnly Property IsCoolingOnly() As Boolean
        Get
            ' CoolOnly and HighEfficiency both count as cooling-only, the same pair EnableOu
            ' accepts when CoolOnly is requested.
            If _typeEnum = UnitTypeKeys.CoolOnly OrElse _typeEnum = UnitTypeKeys.HighEfficiency Then
                Return True
            End If
            Return False
        End Get
    End Property
    Public ReadOnly Property IsHighEfficienty() As Boolean
        Get
            ' HighEfficiency and HighEfficiencyPump count here, so a HighEfficiency unit is both
            ' cooling-only and high-efficiency.
            If _typeEnum = UnitTypeKeys.HighEfficiency OrElse _typeEnum = UnitTypeKeys.HighEfficiencyPump Then
                Return True
            End If
            Return False
        End Get
    End Property
    Public ReadOnly Property IsColdResionSpecmodel() As Boolean
        Get
            ' Only ColdRegionSpec itself qualifies.
            Return _typeEnum = UnitTypeKeys.ColdRegionSpec
        End Get
    End Property

    Public ReadOnly Property FormulaSensibleLC() As String
        Get
            Return _formulaSensibleLC
        End Get
    End Property
    Public ReadOnly Property MinRealLength() As Decimal
        Get
            Return _minRealLength
        End Get
    End Property
    Public ReadOnly Property IsLC() As Boolean
        Get
            ' Once ReLinkRelation has run, this is False for any unit whose division has
            ' SystemModelKey 104, whatever the caller passed.
            Return _isLC
        End Get
    End Property
    Public ReadOnly Property UseSingle() As Boolean
        Get
            Return _useSingle
        End Get
    End Property
    Public ReadOnly Property UseTwin() As Boolean
        Get
            Return _useTwin
        End Get
    End Property
    Public ReadOnly Property UseTriple() As Boolean
        Get
            Return _useTriple
        End Get
    End Property
    Public ReadOnly Property UseWTwin() As Boolean
        Get
            Return _useWTwin
        End Get
    End Property
    ''' <summary>
    ''' Maps each split arrangement to its Use flag: SplitSingle to UseSingle, SplitTwin to UseTwin,
    ''' SplitTriple to UseTriple and SplitDoubleTwin to UseWTwin. Any other LCType value returns
    ''' False.
    ''' </summary>
    Public Function IsUsableLCType(ByVal chkType As LCType) As Boolean
        If chkType = LCType.SplitSingle Then
            Return UseSingle
        ElseIf chkType = LCType.SplitTwin Then
            Return UseTwin
        ElseIf chkType = LCType.SplitTriple Then
            Return UseTriple
        ElseIf chkType = LCType.SplitDoubleTwin Then
            Return UseWTwin
        Else
            Return False
        End If
    End Function
    Public ReadOnly Property CapacityinHP() As String
        Get
            Return Me._capacityinHP
        End Get
    End Property
    Public ReadOnly Property IsRAC() As Boolean
        Get
            ' True only after ReLinkRelation has linked a division with SystemModelKey 104;
            ' ReadFieldXML does not set it.
            Return Me._isRAC
        End Get
    End Property
    Public ReadOnly Property ElevationLimit() As Decimal
        Get
            Return Me._elevationLimit
        End Get
    End Property
    Public ReadOnly Property IsIMS() As Boolean
        Get
            ' Set from the isIMS argument of ReadFieldXML.
            Return Me._isIMS
        End Get
    End Property
    Public ReadOnly Property PipingTableKey() As Integer
        Get
            ' Read from PipingTabaleKey for IMS data and from PipingTableKey otherwise.
            Return Me._pipingTableKey
        End Get
    End Property
    Public ReadOnly Property MaxLengthperUnit() As Decimal
        Get
            Return Me._maxLengthperUnit
        End Get
    End Property
    Public ReadOnly Property MinLengthperUnit() As Decimal
        Get
            Return Me._minLengthperUnit
        End Get
    End Property
    Public ReadOnly Property MaxTotalLength() As Decimal
        Get
            Return Me._maxTotalLength
        End Get
    End Property
    Public ReadOnly Property ChargelessLength() As Decimal
        Get
            Return Me._chargelessLength
        End Get
    End Property
    Public ReadOnly Property MaxHeight() As Decimal
        Get
            Return Me._maxHeight
        End Get
    End Property

    Public ReadOnly Property PowerWireCrossing() As Boolean
        Get
            Return Me._powerWireCrossing    ' ここを変更してコード内条件を変えてもいいかも
        End Get
    End Property
    Public ReadOnly Property HiAmbientCapaMin() As Decimal
        Get
            Return Me._hiAmbientCapaMin
        End Get
    End Property
    Public ReadOnly Property HiAmbientCapaMax() As Decimal
        Get
            Return Me._hiAmbientCapaMax
        End Get
    End Property
    Public ReadOnly Property HiAmbientCapaMaxH2over15() As Decimal
        Get
            Return Me._hiAmbientCapaMaxH2over15
        End Get
    End Property
    Public ReadOnly Property HiAmbientDBMin() As Decimal
        Get
            Return Me._hiAmbientDBMin
        End Get
    End Property
    Public ReadOnly Property HiAmbientDBMax() As Decimal
        Get
            Return Me._hiAmbientDBMax
        End Get
    End Property
    Public ReadOnly Property HighAmbientWBMin() As Decimal
        Get
            Return Me._hiAmbientWBMin
        End Get
    End Property
    Public ReadOnly Property HighAmbientWBMax() As Decimal
        Get
            Return Me._hiAmbientWBMax
        End Get
    End Property

    Public ReadOnly Property CanSelectHighAmbient() As Boolean
        Get
            ' Applies to visible units only. Any one of the seven high-ambient values being
            ' non-zero is enough. All seven at 0 gives False, and a hidden unit gives False
            ' whatever the values are.
            If Me._hideFlag = False AndAlso (Me._hiAmbientCapaMin <> 0 OrElse _
                                     Me._hiAmbientCapaMax <> 0 OrElse _
                                     Me._hiAmbientCapaMaxH2over15 <> 0 OrElse _
                                     Me._hiAmbientDBMin <> 0 OrElse _
                                     Me._hiAmbientDBMax <> 0 OrElse _
                                     Me._hiAmbientWBMin <> 0 OrElse _
                                     Me._hiAmbientWBMax <> 0 _
                                                            ) Then
                Return True
            End If

            Return False
        End Get
    End Property

    Public ReadOnly Property SpcFormulaFlag() As Integer
        Get
            Return Me._spcFormulaFlag
        End Get
    End Property

    ''' <summary>
    ''' SetFactor copies this to combination units from their base unit.
    ''' </summary>
    Public ReadOnly Property PropertyImageName() As String
        Get
            Return Me._propertyImageName
        End Get
    End Property

    Public ReadOnly Property AllowFreeCombine() As Boolean
        Get
            Return Me._allowFreeCombine
        End Get
    End Property

    Public ReadOnly Property All03HP_MaxIndoorunits() As Integer
        Get
            Return Me._all03HP_MaxIndoorunits
        End Get
    End Property

    Public ReadOnly Property All03HP_MinCapacityRatio() As Decimal
        Get
            Return Me._all03HP_MinCapacityRatio
        End Get
    End Property

    Public ReadOnly Property AllowSingleSystem() As Boolean
        Get
            Return Me._allowSingleSystem
        End Get
    End Property

    Public ReadOnly Property SingleSystemChkKey() As Integer
        Get
            Return Me._singleSystemChkKey
        End Get
    End Property

    '2015/06/11　rank80が存在したため
#Region "品番登録収正 2015/06/29"
    ''' <summary>
    ''' In GetRankParcent, Rank_80 answers 80 in the B pattern and 50 in the A pattern. In the same
    ''' way, Rank_90 answers 90 or 75, and Rank_110 answers 110 or 100.
    ''' </summary>
    Public ReadOnly Property Rank_80() As Decimal
        Get
            Return Me._rank80
        End Get
    End Property
#End Region
#Region "品番登録収正 2015/07/08"
    Public ReadOnly Property Rank_90() As Decimal
        Get
            Return Me._rank90
        End Get
    End Property
#End Region
    Public ReadOnly Property Rank_110() As Decimal
        Get
            Return Me._rank110
        End Get
    End Property
    Public ReadOnly Property Rank_120() As Decimal
        Get
            Return Me._rank120
        End Get
    End Property
    Public ReadOnly Property Rank_135() As Decimal
        Get
            Return Me._rank135
        End Get
    End Property

#End Region

    ''' <summary>
    ''' リレーションを再構築します
    ''' </summary>
    ''' <param name="aOutdoorUnitDivisions">本体方式区分　オニャンコ</param>
    ''' <param name="aOutdoorUnit_Options">組合せユニット　オニャンコ</param>
    Public Sub ReLinkRelation( _
                                    ByVal aOutdoorUnitDivisions As FixedSystemDivisions, _
                                    ByVal aOutdoorUnit_Options As FixedOutdoorUnit_Options _
                                   )
        '-----------------------------------------------------------------------

        ''-- FixedOutdoorUnitDivision リンク
        If _divisionKey <> 0 AndAlso aOutdoorUnitDivisions.Contains(_divisionKey) Then
            ' Links only when the key is non-zero and known; otherwise _division keeps its current
            ' value, which is Nothing after ReadFieldXML. The division collection must be complete
            ' before this runs.
            _division = aOutdoorUnitDivisions.Item(_divisionKey)
        End If
        ' 20130904(ヒートホダーのみ) 東北でRACだとDivision区分が104なので条件を追加する
        If _division IsNot Nothing Then
            ' A division with SystemModelKey 104 turns the unit into a RAC unit: IsLC becomes
            ' False and IsRAC becomes True, overriding the isLC the caller passed to ReadFieldXML.
            If _division.SystemModelKey = 104 Then
                _isLC = False
                _isRAC = True
            End If
        End If
        ''-- FixedLimitValue オニャンコ
        _limitValues = New List(Of FixedLimitValue)
        ' The list is rebuilt from scratch on every call, using the global limit list. Each
        ' FixedLimitValue whose SystemCheckTableKey equals this unit's is kept, in the global
        ' list's order. Example: with key 3, every limit value tagged 3 ends up here.
        For Each lmtVal As FixedLimitValue In FixedDatas.LimitValues
            If lmtVal.SystemCheckTableKey = _systemCheckTableKey Then
                _limitValues.Add(lmtVal)
            End If
        Next

        ''-- オプションリスト をセット
        Me.SetOutdoorUnits.Clear()
        ' Set units are looked up in the global FixedDatas.OutdoorUnits, so every unit must be
        ' loaded before any unit is relinked. SetOutdoorUnits must already exist, because Clear is
        ' called on it just above; RelationSetStockNumber and SetFactor are the methods here that
        ' create it.
        If _setUnitKey1 <> 0 AndAlso FixedDatas.OutdoorUnits.Contains(_setUnitKey1) Then
            _setUnit1 = FixedDatas.OutdoorUnits.Item(_setUnitKey1)
            ' Positions are 1-based and compact. If key 1 and key 3 resolve but key 2 does not,
            ' the table holds positions 1 and 2. A key that does not resolve leaves its _setUnit
            ' field unchanged.
            Me.SetOutdoorUnits.Add(Me.SetOutdoorUnits.Count + 1, FixedDatas.OutdoorUnits.Item(_setUnitKey1))
        End If
        If _setUnitKey2 <> 0 AndAlso FixedDatas.OutdoorUnits.Contains(_setUnitKey2) Then
            _setUnit2 = FixedDatas.OutdoorUnits.Item(_setUnitKey2)
            Me.SetOutdoorUnits.Add(Me.SetOutdoorUnits.Count + 1, FixedDatas.OutdoorUnits.Item(_setUnitKey2))
        End If
        If _setUnitKey3 <> 0 AndAlso FixedDatas.OutdoorUnits.Contains(_setUnitKey3) Then
            _setUnit3 = FixedDatas.OutdoorUnits.Item(_setUnitKey3)
            Me.SetOutdoorUnits.Add(Me.SetOutdoorUnits.Count + 1, FixedDatas.OutdoorUnits.Item(_setUnitKey3))
        End If
        If _setUnitKey4 <> 0 AndAlso FixedDatas.OutdoorUnits.Contains(_setUnitKey4) Then
            _setUnit4 = FixedDatas.OutdoorUnits.Item(_setUnitKey4)
            Me.SetOutdoorUnits.Add(Me.SetOutdoorUnits.Count + 1, FixedDatas.OutdoorUnits.Item(_setUnitKey4))
        End If
        If _setUnitKey5 <> 0 AndAlso FixedDatas.OutdoorUnits.Contains(_setUnitKey5) Then
            _setUnit5 = FixedDatas.OutdoorUnits.Item(_setUnitKey5)
            Me.SetOutdoorUnits.Add(Me.SetOutdoorUnits.Count + 1, FixedDatas.OutdoorUnits.Item(_setUnitKey5))
        End If
        ' The flag is recomputed from what actually resolved. A row whose SetFlag column was True
        ' but whose keys are all unknown ends up with SetFlag False, and UnitCount then returns 1.
        _setFlag = Me.SetOutdoorUnits.Count > 0
        ''-- Option オニャンコ
        For Each optionKey As Integer In _options1.Keys.ToList
            ' The keys are copied with ToList before the loop, which keeps the enumeration
            ' independent of the value writes inside it. Key 0 and unknown keys keep their Nothing
            ' value.
            If optionKey <> 0 AndAlso aOutdoorUnit_Options.Contains(optionKey) Then
                _options1.Item(optionKey) = aOutdoorUnit_Options.Item(optionKey)
            End If
        Next
        For Each optionKey As Integer In _options2.Keys.ToList
            If optionKey <> 0 AndAlso aOutdoorUnit_Options.Contains(optionKey) Then
                _options2.Item(optionKey) = aOutdoorUnit_Options.Item(optionKey)
            End If
        Next
        For Each optionKey As Integer In _options3.Keys.ToList
            If optionKey <> 0 AndAlso aOutdoorUnit_Options.Contains(optionKey) Then
                _options3.Item(optionKey) = aOutdoorUnit_Options.Item(optionKey)
            End If
        Next
        For Each optionKey As Integer In _options4.Keys.ToList
            If optionKey <> 0 AndAlso aOutdoorUnit_Options.Contains(optionKey) Then
                _options4.Item(optionKey) = aOutdoorUnit_Options.Item(optionKey)
            End If
        Next
        For Each optionKey As Integer In _options5.Keys.ToList
            If optionKey <> 0 AndAlso aOutdoorUnit_Options.Contains(optionKey) Then
                _options5.Item(optionKey) = aOutdoorUnit_Options.Item(optionKey)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds SetOutdoorUnits from the pending _setNumbers keys. The table is replaced
    ''' unconditionally, so earlier entries are discarded even when nothing is pending.
    ''' </summary>
    Public Sub RelationSetStockNumber()
        Me.SetOutdoorUnits = New Hashtable

        ' 2016/02/10 追加
        ' サムシングがあれば結合しておく
        If _setNumbers.Length <> 0 Then
            ' Example: "12,15" puts the unit with key 12 at position 1 and the unit with key 15 at
            ' position 2. Each piece goes through CInt and is looked up in this unit's owning
            ' collection, not in FixedDatas.OutdoorUnits. The string is emptied afterwards, so a
            ' second call only empties the table.
            Dim nums As String() = Split(_setNumbers, ",")
            For cnt As Integer = 1 To nums.Length
                Dim ou As FixedOutdoorUnit = Me._ownerCollection.Item(CInt(nums(cnt - 1)))
                Me.SetOutdoorUnits.Add(cnt, ou)
            Next
            ' 片付ける
            _setNumbers = ""
        End If
    End Sub

    '' 2014/08/07 Option項目のGECKO対応 追加
    Public Function EnableOu(ByVal secondRegion As String, ByVal cycle As String, ByVal systemDivisionKey As String, ByVal typeEnum As String) As Boolean
        ' Filters this unit against optional criteria, each given as text, where Nothing or an
        ' empty string skips that criterion. Hidden units are always rejected. The division key is
        ' compared after CInt, and the region and cycle texts are converted to Integer for the
        ' list lookups.
        If _hideFlag <> True Then
            If String.IsNullOrEmpty(systemDivisionKey) OrElse Me.DivisionKey = CInt(systemDivisionKey) Then
                ' 本体方式　はこの時点で考慮済み
                ' 地域区分
                If String.IsNullOrEmpty(secondRegion) OrElse _regionKeys.Contains(secondRegion) Then
                    ' 供給周波数
                    If String.IsNullOrEmpty(cycle) OrElse _cycle.Contains(cycle) Then
                        ' タイプ区分
                        If String.IsNullOrEmpty(typeEnum) = True Then
                            ' No type was requested, so every check has passed.
                            Return True
                        Else
                            ' An exact type match is accepted at once. Otherwise the requested
                            ' type decides which other unit types are compatible.
                            If _typeEnum = CInt(typeEnum) Then
                                Return True
                            Else
                                Select Case CType(typeEnum, UnitTypeKeys)
                                    ' A cooling-only request also accepts HighEfficiency units.
                                    Case UnitTypeKeys.CoolOnly
                                        ' 冷房専用
                                        If _typeEnum = UnitTypeKeys.CoolOnly OrElse _typeEnum = UnitTypeKeys.HighEfficiency Then
                                            Return True
                                        End If
                                    ' A cold-region request accepts only cold-region units, which
                                    ' the exact-match test above already covered, so any other
                                    ' unit falls through to False.
                                    Case UnitTypeKeys.ColdRegionSpec
                                        ' 寒冷地仕様
                                        If _typeEnum = UnitTypeKeys.ColdRegionSpec Then
                                            Return True
                                        End If
                                    ' Any other requested type, heat pump included, accepts every
                                    ' unit except CoolOnly and HighEfficiency. Example: a
                                    ' Heat_Pump request returns True for a ColdRegionSpec unit and
                                    ' False for a HighEfficiency unit.
                                    Case Else
                                        ' ヒートポンプ、東北・冷房
                                        ' 冷房専用タイプ以外は、すべて選択可能
                                        If _typeEnum <> UnitTypeKeys.CoolOnly AndAlso _typeEnum <> UnitTypeKeys.HighEfficiency Then
                                            Return True
                                        End If
                                End Select
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Reached when any filter fails or no type rule matches.
        Return False

    End Function

    ''' <summary>
    ''' True when the value equals zero. Decimal comparison ignores scale, so 0.00D also counts.
    ''' </summary>
    Private Function IsZero(ByVal value As Decimal) As Boolean
        Return (value = 0D OrElse value = 0D)
    End Function

    ''' <summary>
    ''' イメージ名称　View 版
    ''' </summary>
    Public Function ImageViewName(ByVal isTopView As Boolean) As String
        ' For a top view, the unit's own floor CAD name wins. Otherwise a combination joins its
        ' members' floor names, and any other unit gets an empty string. Without a top view,
        ' ImageName is returned unchanged.
        If isTopView Then
            ' TopViewの場合
            If Me.CadNameFloor.Length > 0 Then
                ' フロア用名称であればそれを採用
                Return Me.CadNameFloor + "@TopView"
            Else
                ' IMS_MULTI組合せ時
                If Me.SetFlag Then

                    ' 設置されているユニットの内、カバー率が高い順に並び替えたものを順番に表示する
                    ' 20150221 天面台数分は同じ物を並べるように修正
                    Dim unitList As New List(Of String)

                    ' Members are taken in slot order. A Nothing member, or one with a blank floor
                    ' name, is skipped through the null-conditional access and the whitespace
                    ' test.
                    If Not String.IsNullOrWhiteSpace(Me.SetUnit1?.CadNameFloor) Then unitList.Add(Me.SetUnit1?.CadNameFloor)
                    If Not String.IsNullOrWhiteSpace(Me.SetUnit2?.CadNameFloor) Then unitList.Add(Me.SetUnit2?.CadNameFloor)
                    If Not String.IsNullOrWhiteSpace(Me.SetUnit3?.CadNameFloor) Then unitList.Add(Me.SetUnit3?.CadNameFloor)
                    If Not String.IsNullOrWhiteSpace(Me.SetUnit4?.CadNameFloor) Then unitList.Add(Me.SetUnit4?.CadNameFloor)
                    If Not String.IsNullOrWhiteSpace(Me.SetUnit5?.CadNameFloor) Then unitList.Add(Me.SetUnit5?.CadNameFloor)

                    If unitList.Count > 0 Then
                        ' The names are joined with tab characters, and the suffix is added once:
                        ' floor names X and Y give X, a tab, Y, then @TopView.
                        Return String.Join(vbTab, unitList.ToArray) + "@TopView"
                    Else
                        ' A combination whose members have no floor names yields an empty string,
                        ' not a bare suffix.
                        Return ""
                    End If
                Else
                    Return ""
                End If
            End If
        Else
            Return Me.ImageName
        End If
    End Function

    ''' <summary>自由組合せ登録される架空の外機か。</summary>
    Public ReadOnly Property isFreeCombiSetUnit() As Boolean
        Get
            ' True only for Key -100.
            Return Key = -100
        End Get
    End Property

    ''' <summary>
    ''' Set by SetFactor to True when a preTypeEnum other than None is passed; the same flag is
    ''' handed to the free-combination property lookup.
    ''' </summary>
    Protected _isFreePresetData As Boolean = False
    ''' <summary>Preset データからの自由セットデータか</summary>
    Public ReadOnly Property isFreePresetData() As Boolean
        Get
            Return _isFreePresetData
        End Get
    End Property

    ''' <summary>
    ''' Turns this object into a combination unit built from the members in sets, and does nothing
    ''' unless both sets and div are given. Summed values come from the members. Limits, ranks and
    ''' formulas come from a catalog unit chosen through the free-combination property, or from the
    ''' property itself. The remaining values come from a base unit, which starts as the IU1 member,
    ''' so sets is expected to contain IU1.
    ''' </summary>
    Public Sub SetFactor(ByVal name As String, ByVal sets As SortedDictionary(Of UnitIndex, FixedOutdoorUnit), ByVal div As FixedSystemDivision, ByVal antiCor As Boolean, ByVal hvAnticor As Boolean, Optional ByVal preTypeEnum As UnitTypeKeys = UnitTypeKeys.None, Optional ByVal order As Integer = 0)

        If Not sets Is Nothing AndAlso Not div Is Nothing Then

            ' Any explicit preTypeEnum marks the data as coming from a preset, and the same value
            ' later overrides the base unit's type.
            _isFreePresetData = Not preTypeEnum = UnitTypeKeys.None

            ' All three name variants get the same name. ModelName therefore returns it for any
            ' combination of flags, and IsAntiCorrosion and IsHeavyAntiCorrosion both report True
            ' when the name is non-empty.
            _modelName = name
            _antiCorrosionName = name
            _heavyAntiCorrosionName = name

            '' 2014/08/01 品番区分（新形式は1、新新形式は2）に対応
            _ageNumber = div.AgeNumber

            ' 組合せ 項目
            _setFlag = True
            ' The division is linked directly, without the lookup ReLinkRelation would do.
            _divisionKey = div.Key
            _division = div

            ' 能力をセット
            Dim capCode As Decimal = 0D
            ' Accumulators for the values summed over the members.
            Dim coolCap As Decimal = 0D
            Dim hotCap As Decimal = 0D
            Dim hotMaxCap As Decimal = 0D
            Dim correctRefrig As Decimal = 0D
            Dim initialRefrig As Decimal = 0D
            Dim mCA As Decimal = 0D
            Dim mOCAP As Decimal = 0D

            ' 名称も セットしましょう
            ' ついでに最大設置可能台数 とか
            If SetOutdoorUnits Is Nothing Then
                ' Creates the table if it was never made and empties it otherwise, so positions
                ' restart at 1.
                SetOutdoorUnits = New Hashtable
            Else
                SetOutdoorUnits.Clear()
            End If

            ' A SortedDictionary yields entries in UnitIndex order, so table positions follow IU1,
            ' IU2 and so on, with Nothing members skipped. Example: IU1 with capacity code 10 and
            ' IU2 with 8 give _capacityCode 18 and table positions 1 and 2.
            For Each keyPair As KeyValuePair(Of UnitIndex, FixedOutdoorUnit) In sets
                If keyPair.Value IsNot Nothing Then
                    ' HeatCapacity without an argument gives the plain heat capacity, so the max
                    ' value is summed separately on the next lines.
                    capCode += keyPair.Value.CapacityCode
                    coolCap += keyPair.Value.CoolCapacity
                    hotCap += keyPair.Value.HeatCapacity
                    hotMaxCap += keyPair.Value.HeatCapacityMax
                    correctRefrig += keyPair.Value.CorrectRefrigerant
                    initialRefrig += keyPair.Value.InitialRefrigerant
                    mCA += keyPair.Value.MCA
                    mOCAP += keyPair.Value.MOCAP
                    Select Case keyPair.Key
                        Case UnitIndex.IU1
                            _setUnitKey1 = keyPair.Value.Key
                            _setUnit1 = keyPair.Value
                            SetOutdoorUnits.Add(SetOutdoorUnits.Count + 1, _setUnit1)
                        Case UnitIndex.IU2
                            _setUnitKey2 = keyPair.Value.Key
                            _setUnit2 = keyPair.Value
                            SetOutdoorUnits.Add(SetOutdoorUnits.Count + 1, _setUnit2)
                        Case UnitIndex.IU3
                            _setUnitKey3 = keyPair.Value.Key
                            _setUnit3 = keyPair.Value
                            SetOutdoorUnits.Add(SetOutdoorUnits.Count + 1, _setUnit3)
                        Case UnitIndex.IU4
                            _setUnitKey4 = keyPair.Value.Key
                            _setUnit4 = keyPair.Value
                            SetOutdoorUnits.Add(SetOutdoorUnits.Count + 1, _setUnit4)
                        Case UnitIndex.IU5
                            _setUnitKey5 = keyPair.Value.Key
                            _setUnit5 = keyPair.Value
                            SetOutdoorUnits.Add(SetOutdoorUnits.Count + 1, _setUnit5)
                    End Select
                End If
            Next
            ' Each total replaces its field outright, so for a single non-Nothing member the
            ' totals equal that member's own values.
            _capacityCode = capCode
            _coolCapacity = coolCap
            _heatCapacity = hotCap
            _heatCapacityMax = hotMaxCap
            _correctRefrigerant = correctRefrig
            _initialRefrigerant = initialRefrig
            _mCA = mCA
            _mOCAP = mOCAP

            ' 性能情報を引いてくる
            Dim prpFcp As FixedFreeCombiProperty = FixedDatas.FreeCombiProperties.GetData(Me, _isFreePresetData)

            ' 性能情報から関連情報を引いてくる
            Dim baseOu As FixedOutdoorUnit = Me._setUnit1
            ' 2016/03/29 バリデートプロシージャを移動しましたので・。
            Me._typeEnum = If(preTypeEnum = UnitTypeKeys.None, baseOu.TypeEnum, preTypeEnum)

            ' od will hold the catalog unit that supplies the formulas. It stays Nothing unless a
            ' property is found and either names a known unit or the search below finds one. The
            ' property lookup above runs after the sums, set units and preset flag have been
            ' stored on this object. _typeEnum has already been fixed from the IU1 member or
            ' preTypeEnum before baseOu can be replaced below.
            Dim od As FixedOutdoorUnit = Nothing
            ' When a property exists, its image name is used. The limit fields then come from the
            ' catalog unit it names if that key exists, and otherwise from the property's own
            ' values.
            If prpFcp IsNot Nothing Then
                ' R407C 組込み
                Me._imageName = prpFcp.ImageName

                ' ID=919
                ' WY00_PGR * A1 の場合、必要能力が30.1hp 以内は 能力下限はカタログのままを使用し、30.1hp を超える場合は下限能力比(tw)を 0 にする。
                ' WY00_PGR * A2 の場合、必要能力が26.1hp 以内は 能力下限はカタログのままを使用し、26.1hp を超える場合は下限能力比(tw)を 0 にする。
                '
                '                                                        2015/05/15
                ' 2016/02/23 ロジック変更
                ' プリセットからの登録なので振り分けしなくても内容は同じで違いがないならばいちいち読み替えは行わず、プリセットを優先
                If FixedDatas.OutdoorUnits.Contains(prpFcp.OutdoorKey) Then
                    ' The named catalog unit becomes both the base unit for the copies at the end
                    ' and the source of the formulas.
                    baseOu = FixedDatas.OutdoorUnits.Item(prpFcp.OutdoorKey)
                    od = baseOu
                    Me._systemCheckTableKey = od.SystemCheckTableKey

                    ' Unit counts, capacity ratios, pipe lengths, the refrigerant limit and the
                    ' ranks are all copied from the named unit.
                    _maxIndoorunits = od.MaxIndoorunits
                    _capacityRatioMin = od.CapacityRatioMin
                    _capacityRatioLess15 = od.CapacityRatioLess15
                    _capacityRatioOver15 = od.CapacityRatioOver15
                    _maxIndoorunits2 = od.MaxIndoorunits2
                    _maxCapacityRatio2 = od.MaxCapacityRatio2
                    _maxIndoorunits3 = od.MaxIndoorunits3
                    _maxCapacityRatio3 = od.MaxCapacityRatio3
                    _maxRealLength = od.MaxRealLength
                    _maxEquivalentLength = od.MaxEquivalentLength
                    _limitRefregarant = od.LimitRefregarant
                    _capacityRank = od.CapacityRank
                    _totalRankMin = od.TotalRankMin
                    _totalRankLess15_1 = od.TotalRankLess15_1
                    _totalRankLess15_2 = od.TotalRankLess15_2
                    _totalRankOver15 = od.TotalRankOver15

                    '' 他の項目に関しては、旧版でも intelliGENCE_DB の情報が採用されていた。　
                Else
                    ' Without a known catalog unit, the same set of limits comes from the
                    ' property, with MaxIndoorunits converted through Convert.ToInt32.
                    Me._systemCheckTableKey = prpFcp.SystemCheckTableKey

                    _maxIndoorunits = Convert.ToInt32(prpFcp.MaxIndoorunits)
                    _capacityRatioMin = prpFcp.CapacityRatioMin
                    _capacityRatioLess15 = prpFcp.CapacityRatioLess15
                    _capacityRatioOver15 = prpFcp.CapacityRatioOver15
                    _maxIndoorunits2 = prpFcp.MaxIndoorunits2
                    _maxCapacityRatio2 = prpFcp.MaxCapacityRatio2
                    _maxIndoorunits3 = prpFcp.MaxIndoorunits3
                    _maxCapacityRatio3 = prpFcp.MaxCapacityRatio3
                    _maxRealLength = prpFcp.MaxRealLength
                    _maxEquivalentLength = prpFcp.MaxEquivalentLength
                    _limitRefregarant = prpFcp.LimitRefregarant
                    _capacityRank = prpFcp.CapacityRank
                    _totalRankMin = prpFcp.TotalRankMin
                    _totalRankLess15_1 = prpFcp.TotalRankLess15_1
                    _totalRankLess15_2 = prpFcp.TotalRankLess15_2
                    _totalRankOver15 = prpFcp.TotalRankOver15

                End If

                ' Fallback search for a formula source when the property named no known unit. A
                ' candidate must be visible and share IU1's division. Its region and cycle lists
                ' must equal IU1's in the same order, and its CapacityCode must equal the
                ' property's HpMax. It must also carry whichever anti-corrosion names antiCor and
                ' hvAnticor ask for. AndAlso binds tighter than OrElse, so the type test means:
                ' IU1 and the candidate are both in the CoolOnly, HighEfficiency, Heat_Pump group,
                ' or both are ColdRegionSpec.
                If od Is Nothing Then
                    ' 設置えり
                    Dim buf As IEnumerable(Of FixedOutdoorUnit) = From tg As FixedOutdoorUnit In FixedDatas.OutdoorUnits Where Not tg.HideFlag AndAlso tg.DivisionKey = Me._setUnit1.DivisionKey AndAlso tg.RegionKeys.SequenceEqual(Me._setUnit1.RegionKeys) AndAlso tg.Cycle.SequenceEqual(Me._setUnit1.Cycle) AndAlso tg.CapacityCode = prpFcp.HpMax AndAlso ((Me._setUnit1.TypeEnum = UnitTypeKeys.CoolOnly OrElse Me._setUnit1.TypeEnum = UnitTypeKeys.HighEfficiency OrElse Me._setUnit1.TypeEnum = UnitTypeKeys.Heat_Pump) AndAlso (tg.TypeEnum = UnitTypeKeys.CoolOnly OrElse tg.TypeEnum = UnitTypeKeys.HighEfficiency OrElse tg.TypeEnum = UnitTypeKeys.Heat_Pump) OrElse Me._setUnit1.TypeEnum = UnitTypeKeys.ColdRegionSpec AndAlso tg.TypeEnum = UnitTypeKeys.ColdRegionSpec) AndAlso (Not antiCor OrElse tg.AntiCorrosionName.Length <> 0) AndAlso (Not hvAnticor OrElse tg.HeavyAntiCorrosionName.Length <> 0 _
                                                                                                                                                                                                              ) Order By tg.TypeEnum
                    ' 2016/03/29 とりあえずフィルタされた群の中に とりあえずわたしの名前になってたら。
                    If buf.Any Then
                        ' Among the matches, ordered by TypeEnum, one that is itself a combination
                        ' (SetFlag True) is preferred; otherwise the match with the lowest
                        ' TypeEnum is used. If nothing matches, od stays Nothing and the formulas
                        ' are left unchanged.
                        Dim buf2 As IEnumerable(Of FixedOutdoorUnit) = buf.OrderBy(Function(tg) tg.TypeEnum).Where(Function(item) item.SetFlag)
                        If buf2.Any Then
                            od = buf2.First
                        Else
                            od = buf.First
                        End If
                    End If

                End If
                ' Formulas A through K, including DZ, D2I, D2O, G_High and IZ, are copied from the
                ' source unit.
                If od IsNot Nothing Then
                    ' 特記スペック
                    Me._formulaA = od.FormulaA
                    Me._formulaB = od.FormulaB
                    Me._formulaDZ = od.FormulaDZ
                    Me._formulaD = od.FormulaD
                    Me._formulaD2I = od.FormulaD2I
                    Me._formulaD2O = od.FormulaD2O
                    Me._formulaE = od.FormulaE
                    Me._formulaF = od.FormulaF
                    Me._formulaG = od.FormulaG
                    Me._formulaG_High = od.FormulaG_High
                    Me._formulaIZ = od.FormulaIZ
                    Me._formulaI = od.FormulaI
                    Me._formulaJ = od.FormulaJ
                    Me._formulaK = od.FormulaK
                End If
            Else
                ' ５パターンのみ
                Select Case SetOutdoorUnits.Count
                    ' Without a property, the image is chosen by member count: 2 to 5 members each
                    ' get a fixed name, and any other count leaves _imageName unchanged.
                    Case 2
                        Me._imageName = "SMMS-u__1_1"
                    Case 3
                        Me._imageName = "SMMS-u__1_1_1"
                    Case 4
                        Me._imageName = "SMMS-u__1_1_1_1"
                    Case 5
                        ' ↓2014/05/19項目ブランク
                        Me._imageName = "VRF01__1_1_1_1_1"
                    Case Else
                End Select
            End If
            ' Everything below runs in both branches and reads from baseOu, which is the IU1
            ' member unless a property named a known catalog unit.
            Me._order = order   ' 順番をセット
            ' AddRange appends to the lists rather than replacing them. On a fresh object the
            ' lists start empty, so they end up as copies of the base unit's lists.
            Me._regionKeys.AddRange(baseOu.RegionKeys)
            Me._cycle.AddRange(baseOu.Cycle)
            Me._typeName = baseOu.TypeName
            ' This assignment comes last, so the base unit's key replaces the one copied a few
            ' steps earlier from the property or the named unit; when baseOu is the named unit,
            ' the two keys are the same.
            Me._systemCheckTableKey = baseOu.SystemCheckTableKey
            Me._addChargePattern = baseOu.AddChargePattern
            Me._erectricalCaptionOU = baseOu.ErectricalCaptionOU
            Me._erectricalCaptionOU2 = baseOu.ErectricalCaptionOU2
            Me._erectricalCaptionIU = baseOu.ErectricalCaptionIU
            Me._minIndoorunits = baseOu.MinIndoorunits
            Me._propertyImageName = baseOu.PropertyImageName
            Me._all03HP_MaxIndoorunits = baseOu.All03HP_MaxIndoorunits
            Me._all03HP_MinCapacityRatio = baseOu.All03HP_MinCapacityRatio
        End If

    End Sub


    '' 2014/09/19 Style　振り分け等で使用する項目（ランキング）
    Public Function GetRankParcent(ByVal ratio As Decimal, Optional ByVal flexA As Boolean = False) As Decimal

        ' 110%または 100%
        ' ランク数字を使う場所は　5箇所（基本設計書に載せる項目で使ってる物）（順番固定）
        ' AとBからマッチング
        ' Aは0.75パターン（50 75 110）
        ' Bは0.80パターン（80 90 100 120 135）

        If flexA Then   ' 検索が AかBかは、呼び出し元にまかせる
            ' The caller chooses the pattern. With flexA True, the A pattern applies: 50, 75 and
            ' 100 map to the 80, 90 and 110 rank fields. Example: a ratio of 100 gives Rank_110
            ' here but CapacityRank in the B pattern.
            Select Case ratio
                Case 50
                    Return Me._rank80   ' A=50%は50%
                Case 75
                    Return Me._rank90   ' A=75%は75%
                Case 100
                    Return Me._rank110   ' A=100%は110%
            End Select
        Else
            ' In the B pattern, 80, 90, 110, 120 and 135 each pick their own Rank_ field, and 100
            ' picks CapacityRank. Decimal matching is by value, so 100.0 matches 100. A ratio
            ' matching no case in either pattern, such as 95, falls through to 0.
            Select Case ratio
                Case 80
                    Return Me._rank80   ' Aの50%は80%
                Case 90
                    Return Me._rank90   ' Aの75%は90%
                Case 100
                    ' B=100は100%
                    Return Me._capacityRank
                Case 110
                    Return Me._rank110  ' Aの100%は110%
                Case 120
                    Return Me._rank120  ' B=110%は120%
                Case 135
                    Return Me._rank135  ' B=120%は135%
            End Select
        End If
        ' 2014/11/29 戻り値復活
        Return 0
    End Function

End Class
