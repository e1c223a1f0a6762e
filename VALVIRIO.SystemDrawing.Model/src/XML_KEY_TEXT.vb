''' <summary>
''' Gathers XML name strings as Const members, so they are fixed at compile time and can be read
''' without an instance. Several share a stem and come in sets, such as Address with AddressKey and
''' AddressValue, or JoinRs485 with its Key and Value forms. XML names compare by exact case, so
''' isInterfaceDrawHorizon must keep its lower-case start. Changing any value stops it matching
''' names already written with the old one.
''' </summary>
Public Structure XML_KEY_TEXT
    Public Const KEY As String = "Key"
    Public Const MASTER_KEY As String = "MasterKey"
    Public Const IMAGE_SHAPE_KEY As String = "ImageShapeKey"
    Public Const IMAGE_SHAPE As String = "ImageShape"
    Public Const GROUP_KEY As String = "GroupKey"
    Public Const GROUP_KEY_LINESETTING As String = "GroupKeyLineSetting"
    Public Const PARENT_TOP As String = "ParentTop"
    Public Const PARENT_KEY As String = "ParentKey"
    Public Const PARENT_VALUE As String = "ParentValue"
    Public Const CHILD_KEY As String = "ChildKey"
    Public Const CHILD_VALUE As String = "ChildValue"
    Public Const OWNER_CONNECT_WIRE_TYPE As String = "OwnerConnectWireType"
    Public Const IS_INTERFACE_DRAW_HORIZON As String = "isInterfaceDrawHorizon"
    Public Const IS_SCHEDULETIMER_DRAW_HORIZON As String = "isScheduleTimerDrawHorizon"
    Public Const ADDRESS As String = "Address"
    Public Const ADDRESS_KEY As String = "AddressKey"
    Public Const ADDRESS_VALUE As String = "AddressValue"
    Public Const NETRELAY_NAME As String = "NetRelayName"
    Public Const NETRELAY_ADDRESS As String = "NetRelayAddress"
    Public Const JOIN_RS485 As String = "JoinRs485"
    Public Const JOIN_RS485_KEY As String = "JoinRs485Key"
    Public Const JOIN_RS485_VALUE As String = "JoinRs485Value"
    Public Const SYSTEM_NAME As String = "SystemName"
    Public Const NAME As String = "Name"

End Structure
