''' <summary>
''' A dialog that sets addresses is prepared through one of four Initialize overloads, picked by the
''' unit or controller it edits. The controller overload also takes the type key.
''' </summary>
Public Interface IAddressSettingDialog

    Sub Initialize(ByVal outdoorUnit As OutdoorUnit)
    Sub Initialize(ByVal ventilator As Ventilator)
    Sub Initialize(ByVal ervkit As ERVKit)
    Sub Initialize(ByVal controllerAddressItems As ControllerAddressItems,
                   ByVal ControllerTypeKey As ControllerTypeKeys,
                   Optional controller As CentralControllerImage = Nothing)

End Interface
