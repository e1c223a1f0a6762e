''' <summary>
''' Declares a class that has no members and no behavior of its own.
''' </summary>
Public Class ProductGroupDlg

End Class
