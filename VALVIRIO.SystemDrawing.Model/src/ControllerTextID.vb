''' <summary>
''' Fixed text identifiers for controller kinds, all between 50203 and 50229. The values are neither
''' consecutive nor sorted; for example, RelayInterface's 50208 comes after SmartDeviceControlIF's
''' 50227.
''' </summary>
Public Enum ControllerTextID

    CompliantManager = 50203   'コントローラ,その他コントローラ,
    SmartManger = 50204
    SmartManaer_DataAnalyse = 50205   '20/08/05追加 コントローラ,その他コントローラ,
    TouchScreen = 50206
    LonWorksIF = 50211

    ModBusIF = 50212
    SmartDeviceControlIF = 50227   '20/08/05追加 その他コントローラ,

    RelayInterface = 50208
    AnalogInterface = 50213
    BNInterface = 50224
    IntesisBoxKNX16 = 50225
    IntesisBoxKNX64 = 50226
    PYInterface = 50229

End Enum
