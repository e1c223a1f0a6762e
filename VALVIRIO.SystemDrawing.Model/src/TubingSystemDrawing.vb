' Keeps the tubing system to draw and a language resource utility, both set by the constructor,
' plus a see-through paper color.
Option Explicit On

Imports System.Drawing

Partial Public Class TubingSystemDrawing


    Protected _tubingSystem As VALVIRIO.SystemDrawing.Model.TubingSystem = Nothing
    Private _langUty As MultiLanguageUtility.ResourceUtility = Nothing
    ''' <summary>
    ''' Alpha 160 of 255 lets content beneath the paper color partly show through.
    ''' </summary>
    Private TranslucentColor As Color = System.Drawing.Color.FromArgb(160, GlobalModule.SpgDrawingConfig.PaperColor)

    Public Sub New(ByVal ts As TubingSystem)
        _tubingSystem = ts
        _langUty = MultiLanguageUtility.ResourceUtility.GetInstance()
    End Sub

End Class
