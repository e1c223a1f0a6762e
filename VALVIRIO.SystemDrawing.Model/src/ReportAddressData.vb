''' <summary>
''' 通信アドレス設定帳票データのデータクラスです<br/>
''' 通信アドレス設定帳票で使用するデータのプロパティを定義してます<br/>
''' </summary>
Public Class ReportAddressData

    ''' <summary>
    ''' Every String property in this class starts as String.Empty rather than Nothing, so a newly
    ''' created row can be read or concatenated without a null check, and unset cells stay blank.
    ''' </summary>
    Public Property No As String = String.Empty

    Public Property SystemName As String = String.Empty

    Public Property OutdoorUnitCombinationModelName As String = String.Empty

    Public Property IndoorUnitModelName As String = String.Empty

    Public Property LineNo As String = String.Empty

    Public Property InterfaceNo As String = String.Empty

    Public Property CentralAddress As String = String.Empty

    Public Property SystemAddress As String = String.Empty

    Public Property IndoorUnitAddress As String = String.Empty

    Public Property GroupAddress As String = String.Empty

    Public Property ParentIndoorUnitNo As String = String.Empty

    Public Property RCgroupIndoorName As String = String.Empty

    Public Property BlockName As String = String.Empty

    Public Property TenantName As String = String.Empty

    Public Property AreaName As String = String.Empty

    Public Property ControllerBuiltInIOKeyInputChannel As String = String.Empty

    Public Property ControllerBuiltInIOFireAlarmChannel As String = String.Empty

    Public Property DigitalIORelayInterfaceKeyInputChannel As String = String.Empty

    Public Property DigitalIORelayInterfaceFireAlarmChannel As String = String.Empty

    Public Property EnergyMonitoringRelayInterfacePowerMeterIndoorAddressChannel As String = String.Empty

    Public Property EnergyMonitoringRelayInterfacePowerMeterOutdoorAddressChannel As String = String.Empty

    ''' <summary>
    ''' ControllerKey is the only Integer property and has no initializer, so it reads 0 until
    ''' assigned; this class alone cannot tell a key of 0 from an unset one.
    ''' </summary>
    Public Property ControllerKey As Integer

    Public Property OutdoorName As String = String.Empty

    Public Property FloorName As String = String.Empty

    Public Property RoomName As String = String.Empty

    Public Property ControllerSettingFileName As String = String.Empty

    Public Property ModelNumber As String = String.Empty

    Public Property GroupName As String = String.Empty

    Public Property SplitTypeInfo As String = String.Empty


    ''' <summary>
    ''' ControllerMaster has no initializer and stays Nothing until set, so callers must check it
    ''' before reading its members.
    ''' </summary>
    Public Property ControllerMaster As FixedCentralController

    ''' <summary>
    ''' Typed as Object, so any value fits, and callers must cast it back to the type they stored;
    ''' it starts as Nothing.
    ''' </summary>
    Public Property AddressObject As Object = Nothing


End Class
