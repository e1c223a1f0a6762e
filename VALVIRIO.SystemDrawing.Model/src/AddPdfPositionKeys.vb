''' <summary>
''' Two fixed position keys: StartPosition is 0 and EndPosition is 1.
''' </summary>
Public Enum AddPdfPositionKeys
    StartPosition = 0
    EndPosition = 1
End Enum
