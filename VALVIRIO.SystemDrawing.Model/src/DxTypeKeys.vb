''' <summary>
''' 室内機の DX 種別
''' </summary>
Public Enum DxTypeKeys
    AUTO
End Enum
