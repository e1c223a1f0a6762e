''' <summary>
''' 室外機 TypeEnum の値 (既定の室外機として選ぶ種別)
''' </summary>
Public Enum ProductsType
    ODU
    OU
End Enum
