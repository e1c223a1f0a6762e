''' <summary>
''' Empty class with no members, fields or behavior yet.
''' </summary>
Public Class DebugInformation
End Class
