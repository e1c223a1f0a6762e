''' <summary>
''' Groups for length checks, numbered 1 to 3, with None set apart at -1.
''' </summary>
Public Enum LengthCheckGorupKeys
    None = -1
    冷暖切替_5シリーズ = 1
    更新冷暖切替_5シリーズ = 2
    冷暖フレックス_5シリーズ = 3
End Enum
