Imports System.Windows.Forms

''' <summary>
''' The page's drawing area. The page paints it from its devices and reads keys from it, so it
''' must be able to take the focus, which a plain PictureBox cannot.
''' </summary>
Public Class WindowPictureBox
    Inherits PictureBox
    Public Sub New()
        Me.SetStyle(ControlStyles.Selectable, True)
        ' The page already paints from its own back surface; under Mono the control's own double
        ' buffer never reaches the screen.
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, False)
        Me.TabStop = True
    End Sub
End Class
