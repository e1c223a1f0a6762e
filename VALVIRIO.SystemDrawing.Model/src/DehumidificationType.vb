''' <summary>
''' 室内機 SpecialActionKey の除湿方式 (DX コイル)
''' </summary>
Public Enum DehumidificationType
    なし
    冷却除湿
    全熱
End Enum
