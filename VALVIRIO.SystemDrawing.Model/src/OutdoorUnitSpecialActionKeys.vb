''' <summary>
''' Special outdoor unit actions: None is 0 and the only other member is 1.
''' </summary>
Public Enum OutdoorUnitSpecialActionKeys
    None
    GHP_SGWH850orSGWZ850
End Enum
