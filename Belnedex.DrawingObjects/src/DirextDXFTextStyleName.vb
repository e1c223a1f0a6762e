''' <summary>
''' Holds two text style names, one for horizontal text and one for vertical text.
''' </summary>
Public Structure DirextDXFTextStyleName

    Public HorizontalName As String
    Public VerticalName As String

End Structure
