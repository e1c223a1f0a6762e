''' <summary>
''' Scope of an error check: All is 0, followed by three areas numbered 1 to 3.
''' </summary>
Public Enum ErrorCheckRangeKeys
    All = 0
    冷媒配管 = 1
    操作配線 = 2
    電源配線 = 3
End Enum
