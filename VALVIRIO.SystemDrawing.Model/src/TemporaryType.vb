''' <summary>
''' Tells whether a temporary item is a File (0) or a Folder (1).
''' </summary>
Public Enum TemporaryType
    File
    Folder
End Enum
