''' <summary>
''' None is 0 and the types count up in declaration order, so CoolOnly is 1 and HighCapacity is
''' 7. Reordering or inserting a member changes every number after it.
''' </summary>
Public Enum UnitTypeKeys
    None = 0

    ''' <summary>
    ''' 冷房専用形
    ''' </summary>
    ''' <remarks></remarks>
    CoolOnly

    ''' <summary>
    ''' 省エネ形
    ''' </summary>
    ''' <remarks></remarks>
    HighEfficiency

    ''' <summary>
    ''' 冷房専用形　省エネ形
    ''' </summary>
    ''' <remarks></remarks>
    CoolOnly_with_HighEfficiency

    ''' <summary>
    ''' 高暖房仕様形
    ''' </summary>
    ''' <remarks></remarks>
    HighHeatingMode

    ''' <summary>
    ''' 寒冷地仕様形
    ''' </summary>
    ''' <remarks></remarks>
    ColdRegionSpec

    ''' <summary>
    ''' 省スペース形
    ''' </summary>
    ''' <remarks></remarks>
    SpaceSaving

    ''' <summary>
    ''' 大容量
    ''' </summary>
    ''' <remarks></remarks>
    HighCapacity

    PUMH
    SHRM
    DD
    FreeCombination
    IMS
    Siesta
    SiestaHex
    Heat_Pump
    Simultaneous
    Cooling
    Heating
    Special
    HeatPump_HeatOnly
    CoolingandRecovery
    FreshAir
    AllAir
    Twin
    AllAirDetailed
    Individual
    TwinDetailed
    HeatRecovery
    Combination
    DirectExpansionCoil
    NormalHear
    HighEfficiency_with_FreeCombi
    HighEfficiencyPump

End Enum
