''' <summary>
''' Holds a single member, None as 0, so any other value has no name.
''' </summary>
Public Enum ObjectItemKey
    None = 0
End Enum
