''' <summary>
''' 室外機区分の属性キー (FixedSystemDivision.PropertyKey)
''' </summary>
Public Enum SystemDivisionPropertyKey
    None = 0
    PP
End Enum
