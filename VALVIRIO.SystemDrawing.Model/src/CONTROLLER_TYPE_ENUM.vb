''' <summary>
''' Numbers the controller kinds 0 to 10 in a row, with Other set apart at -1.
''' </summary>
Public Enum CONTROLLER_TYPE_ENUM
    Other = -1
    ScheduleTimer = 0
    Controller = 1
    Manager = 2
    TouchScreen = 3
    Interfaces = 4
    NetRelayInterfaces = 5
    HubSwitch = 6
    Pc = 7
    BACNet = 8
    UnknownController = 9
    OldBACNet = 10
End Enum
