''' <summary>
''' Generation of total heat exchange units: First is 0 and Second is 1.
''' </summary>
Public Enum TotalHeatExchangeUnitsUnitGenerationKeys　　'2019/11/19
    First = 0
    Second = 1
End Enum
