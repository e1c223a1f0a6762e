''' <summary>
''' 固定 DX 系統図パネルの寸法 (DxKitProperty3 の描画が参照する)
''' </summary>
Public Class PanelFixedDxDiagram
    Public Shared ReadOnly GRID_WIDTH As Integer
    Public Shared ReadOnly PAGE_HEIGHT As Integer
    Public Shared ReadOnly TITLE_HEIGHT As Integer
End Class
