''' <summary>
''' Members without a value count up from the one before. 室外機 is 1, 室内機 is 2, 全熱交換ユニット is pinned
''' at 3, and 氷蓄熱ユニット follows as 4. Every later member has an implicit number, so inserting or
''' removing one renumbers all members after it. The drop guide's names PageBreakS, HeaderJointLine,
''' HeaderJointTubeChange and CompIn3 are the placed kinds (PageBreak, エンドキャップ, ボールバルブ, シャットオフバルブ)
''' whose drop it checks; the member after each keeps its number.
''' </summary>
Public Enum ObjectTypeKeys

    ''' <summary>
    ''' TagItem and Merge are negative, so they cannot collide with None or any counted member.
    ''' </summary>
    TagItem = -2
    Merge = -1

    ''' <summary>
    ''' None is pinned at 0, so counting restarts here after the negative members.
    ''' </summary>
    None = 0                '' 使用可

    室外機                    '' 使用可

    室内機              '' 使用可

    全熱交換ユニット = 3        '' 使用可

    氷蓄熱ユニット

    '' Y型分岐
    ''' <summary>
    ''' 分岐管
    ''' </summary>
    ''' <remarks>使用可</remarks>
    分岐菅

    ''' <summary>
    ''' トリプル管
    ''' </summary>
    ''' <remarks>使用可</remarks>
    トリプル

    ''' <summary>
    ''' ヘッダー
    ''' </summary>
    ''' <remarks>使用可</remarks>
    ヘッダー

    ''' <summary>
    ''' 電磁弁
    ''' </summary>
    ''' <remarks>使用可</remarks>
    電磁弁

    ''' <summary>
    ''' 集合電磁弁
    ''' </summary>
    ''' <remarks></remarks>
    集合電磁弁

    HRBox

    ''' <summary>
    ''' ボールバルブ
    ''' </summary>
    ''' <remarks>使用可</remarks>
    ボールバルブ

    ''' <summary>
    ''' ガス管弁キット
    ''' </summary>
    ''' <remarks></remarks>
    ガス管弁キット

    ''' <summary>
    ''' EEEバルブ
    ''' </summary>
    ''' <remarks></remarks>
    EEEバルブ

    ''' <summary>
    ''' 電動弁
    ''' </summary>
    ''' <remarks></remarks>
    電動弁

    ''' <summary>
    ''' パイプ
    ''' </summary>
    ''' <remarks></remarks>
    配管

    ''' <summary>
    ''' レデューサー
    ''' </summary>
    ''' <remarks></remarks>
    レデューサー

    操作配線

    ''' <summary>
    ''' コントローラ
    ''' </summary>
    ''' <remarks></remarks>
    コントローラ_使用禁止

    ''' <summary>
    ''' インテリジェントコントローラ
    ''' </summary>
    ''' <remarks></remarks>
    インテリジェントコントローラ_使用禁止

    マルチコントローラ

    ''' <summary>
    ''' システムコントローラ
    ''' </summary>
    ''' <remarks></remarks>
    システムコントローラ_使用禁止

    ''' <summary>
    ''' スケジュールタイマー
    ''' </summary>
    ''' <remarks></remarks>
    スケジュールタイマー_使用禁止

    ''' <summary>
    ''' ゲートウェイ
    ''' </summary>
    ''' <remarks></remarks>
    ゲートウェイ_使用禁止

    ''' <summary>
    ''' 通信アダプタ
    ''' </summary>
    ''' <remarks></remarks>
    通信アダプタ_使用禁止

    ''' <summary>
    ''' リンク配線
    ''' </summary>
    ''' <remarks></remarks>
    リンク配線

    ''' <summary>
    ''' 電源配線
    ''' </summary>
    ''' <remarks></remarks>
    電源配線

    ''' <summary>
    ''' 電源開閉器
    ''' </summary>
    ''' <remarks></remarks>
    電源開閉器

    ELB

    テキスト              '' 使用可

    ''' <summary>
    ''' Like the other _使用禁止 members, this one keeps its slot. Deleting it would renumber every
    ''' member that follows.
    ''' </summary>
    ONOFF集中コントローラ_使用禁止

    PMVキット

    ''' <summary>
    ''' エンドキャップ
    ''' </summary>
    ''' <remarks></remarks>
    エンドキャップ        '' 使用可

    ''' <summary>
    ''' 配管交差
    ''' </summary>
    ''' <remarks></remarks>
    配管交差

    集中制御コントローラー

    ERVKit

    立ち管

    PageBreak

    エキスパンダー

    FLEXAIR内部室内機

    シャットオフバルブ

    ''' <summary>
    ''' 取り扱い説明書アイコンイメージ 
    ''' </summary>
    ''' <remarks></remarks>
    RLアイコンイメージ

    ''' <summary>
    ''' Add new members after this one so that existing numbers stay unchanged.
    ''' </summary>
    LeakDetectorIF
    コントロールボックス
    ドレン

    ' Names that the print-item editor, the instrument-diagram tool and the drag code of VALVIRIO.SystemDrawing compare with.
    Arc
    Area
    Arrow
    BCU
    BackupOperationSwitch
    BpMpi
    BranchFitting
    BranchText
    BypassDamper
    C4RemoteController
    C4RemoteControllerSub
    CenterHole
    CenterLine
    CheckComment
    CompIn3 = シャットオフバルブ
    ContinueLine = 60
    ControlModule
    Controller
    Damper
    DecorationLine
    ELBOW
    ENUM_PAC
    ElementDiagram
    EnergyCharge
    ExtendTube
    FanCoilText
    FanVibrationProofBase
    FillArea
    FlowSensor
    GasHorizontalHeader
    HeaderJointLine = エンドキャップ
    HeaderJointTubeChange = ボールバルブ
    HeatSourceIDU = 77
    Hole
    HotWaterBax
    HotWaterIDU
    IGBT
    InstDiagSdoIdfKey20
    Instrument
    IuAccIcon
    ManualOperationSwitch
    MessagePanel
    ObverseCoord
    OriginSheet
    PMV
    PageBreakS = PageBreak
    Refrigerant = 91
    RefrigeratingPipe
    RegistanceTable
    RemoteController
    ReviseCoord
    RiserName
    RiserSymbol
    Room
    RoughField
    Scale
    ScanHole
    Series
    SharedTank
    SharedWaterCirculationUnit
    Symbol
    Tolerance
    TypeOtherPorkingHub
    U1U2TextShape
    UserConnectionUnit
    WaterCirculationUnit
    WaterHoodArea
    ZoneController
    othersSymbol
    ' Names that the central-control paste code and TubingSystem's shape collection compare with.
    ブリッジコントローラ
    接点
End Enum
