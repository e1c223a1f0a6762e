''' <summary>
''' Only DesignCondition is pinned at 0. The rest count up by one, so Fs_SvRoom is 21.
''' </summary>
Public Enum ErrorListTypeKeys As Integer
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
End Enum
