' Nested in a partial keyed collection class, declares a private enum of controller kinds and a
' public structure holding a group key, line number and relay address.
Partial Public Class CentralControllerImages
    Inherits SpgDocumentCountKeyCollectionBase(Of CentralControllerImages, CentralControllerImage)

#Region "Enum (ファイル内で使用)"

    Private Enum ControllerTypes
        PC
        HUB
        TOUCHSCREEN
        RELAYIF
        MANAGER
        CONTROLLER
        OldBaCNet
    End Enum

    Public Structure ConnectLineNoInfo
        Public GroupKey As Integer
        Public LineNo As Integer
        Public RelayAddress As Integer
    End Structure

#End Region

End Class
