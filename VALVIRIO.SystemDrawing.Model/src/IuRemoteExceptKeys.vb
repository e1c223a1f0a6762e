''' <summary>
''' FixedRemoteController.ExceptKey の値
''' </summary>
Public Enum IuRemoteExceptKeys
    WirelessSender_JP
    WirelessReceiver_JP
End Enum
