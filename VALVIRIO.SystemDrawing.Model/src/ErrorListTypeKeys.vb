''' <summary>
''' Only DesignCondition is pinned at 0. The rest count up by one, so Fs_SvRoom is 21.
''' </summary>
Public Enum ErrorListTypeKeys As Integer
    ''' <summary>
    ''' Names the kinds of error list entries, from design conditions and piping checks through unit
    ''' error types to capacity ratios, each numbered by its position.
    ''' </summary>
    DesignCondition = 0
    PipeZero
    PipeConnect1
    PipeConnect2
    PipeLoop
    RequireCool
    RequireSens
    RequireHeat
    RoomLoadCool
    RoomLoadSens
    RoomLoadHeat
    Header
    FSUnit
    ProxySetting
    GroupSetting
    Control
    SystemError
    SystemInforMation
    PipeDiameterForRenewal     'エラーでは使わない
    ManualWire
    ManualPowerWire
    Fs_SvRoom
    ''' <summary>
    ''' The ErrorType_ members run from 22 to 30.
    ''' </summary>
    ErrorType_ETC
    ErrorType_OU
    ErrorType_IU
    ErrorType_PJCon
    ErrorType_ERV
    ErrorType_Leak
    ErrorType_Ventilator
    ErrorType_Region
    ErrorType_Offline
    SystemCustomModify
    SystemOverflow
    DischargeGas
    SuctionGas
    IsolationGas
    LiquidGas
    CollectiveHeaderPortToUnit
    CollectiveHeaderPortToHeader
    CapacityRatio
    BranchCapacityRatio
    SystemCapacityRatio
    IndoorUnitCapacityRatio
    ''' <summary>
    ''' This member is 43; adding new kinds after it keeps earlier numbers unchanged.
    ''' </summary>
    RefrigerantTypeViolation
End Enum
