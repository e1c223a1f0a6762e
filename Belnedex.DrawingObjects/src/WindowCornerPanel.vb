' Panel that paints only a solid BackColor fill over the clip rectangle. The Opaque style skips
' the background erase, so OnPaint alone draws it.
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Drawing

Public Class WindowCornerPanel
    Inherits Panel
    Public Sub New()
        Me.SetStyle(ControlStyles.Opaque, True)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim pc As New SolidBrush(Me.BackColor)
        e.Graphics.FillRectangle(pc, e.ClipRectangle)
        pc.Dispose()
    End Sub
End Class
