''' <summary>
''' Selects the layout calculation mode: Normal is 0 and UX4 is 1.
''' </summary>
Public Enum CalcLayoutModeKeys
    Normal = 0
    UX4 = 1
End Enum
