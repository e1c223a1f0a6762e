''' <summary>
''' Remote controller types numbered 1 to 3, with None set apart at -1.
''' </summary>
Public Enum RemoteControllerTypeKeys
    None = -1
    ワイヤードリモコン = 1
    ワイヤレスリモコン = 2
    リモートセンサー = 3
End Enum
