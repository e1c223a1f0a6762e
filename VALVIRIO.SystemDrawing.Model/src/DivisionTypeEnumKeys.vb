''' <summary>
''' 室内機区分・室外機区分の TypeEnum の値 (図面出力で比較する区分)
''' </summary>
Public Enum DivisionModels
    MCAFK
End Enum

Public Enum 六分岐出目金具
    FS06YA = -1 ' not set by this program's data: 0 is every ordinary division's
End Enum

Public Enum IndoorUnitGroupTypes
    Watercirculator = -1 ' not set by this program's data: 0 is every ordinary division's
End Enum
