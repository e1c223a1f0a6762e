''' <summary>
''' Frequency choice with implicit numbers: none is 0, Hz50 is 1 and Hz60 is 2.
''' </summary>
Public Enum CycleKeys
    none
    Hz50    '' 50Hz
    Hz60
End Enum
