''' <summary>
''' Extra data kinds: None is -1 and the single kind is 1.
''' </summary>
Public Enum ExtraDataKeys
    None = -1
    システム追加冷媒量 = 1
End Enum
