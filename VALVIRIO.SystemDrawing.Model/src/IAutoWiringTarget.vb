''' <summary>
''' Gives wiring code one view of any target: its shape, group settings and fixed remote
''' controllers.
''' </summary>
Public Interface IAutoWiringTarget

    ReadOnly Property Shape As Belnedex.DrawingObjects.SdoShape
    Property GroupControl As GroupControlStats
    Property GroupName As String
    ReadOnly Property RemoteControllers As List(Of FixedRemoteController)

End Interface
