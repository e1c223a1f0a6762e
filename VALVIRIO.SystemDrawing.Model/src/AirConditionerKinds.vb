''' <summary>
''' 室内機 SpecialActionKey の値
''' </summary>
Public Enum AirConditionerKinds
    Hub
End Enum
