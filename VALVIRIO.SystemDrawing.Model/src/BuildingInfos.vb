''' <summary>
''' Two building choices with implicit numbers: the first member is 0 and the second is 1.
''' </summary>
Public Enum BuildingInfos
    新築
    既築
End Enum
