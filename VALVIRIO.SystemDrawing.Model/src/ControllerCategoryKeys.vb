''' <summary>
''' Controller categories numbered 1 to 7, with None set apart at -1.
''' </summary>
Public Enum ControllerCategoryKeys As Integer

    None = -1
    集中制御機器 = 1
    その他コントローラ = 2
    リモコン = 3
    付属品_室外用 = 4
    付属品_室内用 = 5
    その他 = 6
    セットリモコン = 7

End Enum
