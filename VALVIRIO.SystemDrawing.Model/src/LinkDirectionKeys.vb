''' <summary>
''' Link direction with implicit numbers: Left is 0 and Right is 1.
''' </summary>
Public Enum LinkDirectionKeys
    Left
    Right
End Enum
