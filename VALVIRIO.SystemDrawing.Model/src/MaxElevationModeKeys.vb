''' <summary>
''' Maximum elevation mode, with two members numbered 0 and 1 implicitly.
''' </summary>
Public Enum MaxElevationModeKeys
    直接
    計算
End Enum
