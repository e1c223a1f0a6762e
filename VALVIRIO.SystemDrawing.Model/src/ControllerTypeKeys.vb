''' <summary>
''' The numbers have gaps: 1 to 3, 10 to 18, 50 to 52 and 101 to 128. None is -1. The address setting
''' dialog reads the controller type GetAddressType gives by the names after リモートセンサー; those
''' at the end name the types the code ties them to (a manager of TextID 50204).
''' </summary>
Public Enum ControllerTypeKeys

    None = -1
    空調管理コントローラー = 1
    省エネシーマス = 2
    Web対応集中コントローラー = 3
    BACnetローカルサーバー = 10
    一発節電集中コントローラー = 11
    ONOFFコントローラー = 12
    中継インターフェース = 13
    LNインターフェース = 14
    Modbusインターフェース = 15
    TCC_LINKアダプター = 16
    汎用制御機器IF = 17
    WiFiコントローラ = 18
    デジタル入出力インターフェース = 50
    電力用インターフェース = 51
    スケジュールタイマー = 52
    ワイヤードリモコン = 101
    ワイヤレスリモコン = 102
    リモートセンサー = 103
    ExControllerA
    MultiPurposeController
    MultiPurposeControllerLite
    ExControllerB
    CentralRemoteController
    Router
    TouchScreenController
    PACKAGE_AIR_CONDITIONER
    SHP_V
    AHP_V
    HHP_V
    SHP_H
    HHP_H
    AHP_H
    DMS501B51
    DMS502B51
    K_Manager
    MELANS
    BM_ADMS502B51
    ATC_000A
    ATC_001A
    DTC_002
    DTC_002A
    UTC_001
    UTC_002
    ''' <summary>Column layout with relay I/F, TCC line and tenant columns (a manager).</summary>
    MasterCC = Web対応集中コントローラー
    ''' <summary>Lists every unit, followers too, as the layout's parent number column reads.</summary>
    TCC_LINK_C = Web対応集中コントローラー
    ''' <summary>Fills the layout's outdoor unit name and model columns.</summary>
    CentralController = Web対応集中コントローラー

End Enum
