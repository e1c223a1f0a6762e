''' <summary>
''' Indoor unit generation: First is 0 and Second is 1.
''' </summary>
Public Enum IndoorUnitGenerationKeys   '2019/11/19
    First = 0
    Second = 1
End Enum
