''' <summary>
''' 室内機区分・室外機区分の TypeEnum の値 (図面出力で比較する区分)
''' </summary>
Public Enum DivisionModels
    MCAFK
End Enum

Public Enum 六分岐出目金具
    FS06YA
End Enum

Public Enum IndoorUnitGroupTypes
    Watercirculator
End Enum
