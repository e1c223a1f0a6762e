Imports System.Windows.Forms

''' <summary>
''' The page's background panel: it holds the scroll bars, the corner panel and the drawing
''' WindowPictureBox.
''' </summary>
Public Class WindowPanel
    Inherits Panel
End Class
