' Works out, for one tubing system, how new and old equipment mix on each control line, and
' whether the address kit can be used, by comparing the AgeNumber of controllers, outdoor units,
' indoor units, ventilators and their remotes, timers and wireless senders. GetControlLineState
' and GetAddressState both call GroupHasOldFactor, which scans the groups of this system's indoor
' units through the document's IndoorUnitGroups. A second part fills a power switch's breaker and
' leakage texts from fixed capacity tables. The last method reads the power wire crossing setting
' from the representative or first outdoor unit. The methods share the partial class's fields
' _indoorUnits, _outdoorUnits, _ownerCollection and _key.
Imports C1.Win.C1FlexGrid
Imports MultiLanguageUtility
Imports System.Collections.Generic


Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

    ''' <summary>
    ''' 制御系統線状態の取得
    ''' </summary>
    ''' <returns>(0) 中央制御(1) グループ制御(2) 個別制御</returns>
    Public Function GetControlLineState() As AgeNumber()
        ' Every element starts as TypeOld_1, so any slot that no branch below reaches is reported
        ' as TypeOld_1. For example, index 1 stays TypeOld_1 when there is no thumbnail group, and
        ' indexes 0 and 2 stay TypeOld_1 when the system has no outdoor master.
        Dim result As AgeNumber() = New AgeNumber() {AgeNumber.TypeOld_1, AgeNumber.TypeOld_1, AgeNumber.TypeOld_1}
        ' When the whole document is of the new age, all three slots are TypeNew and no equipment
        ' is inspected.
        If MyBase.Document.AgeNumber = AgeNumber.TypeNew Then
            result(0) = AgeNumber.TypeNew
            result(1) = AgeNumber.TypeNew
            result(2) = AgeNumber.TypeNew
            Return result
        End If
        ' Systems with these texts skip every check and return three TypeOld_1 values.
        Select Case Me.Text
            Case "Central Controls", "3D View", "Ventilators", "ERV"
                Return result
        End Select
        'サムネイル情報を取得する
        Dim thumbGroup As ThumbnailImageGroup = CentralControl.GetThumbnailImageGroup(Me._key)
        ' ageNum sums up the controllers found. It stays TypeNew unless a controller with a master
        ' says otherwise, so it only has meaning together with isSysOldWait.
        Dim ageNum As AgeNumber = AgeNumber.TypeNew
        Dim isSysOldWait As Boolean = False
        'システムを制御する集中コントローラを検索し故障チェックを行う
        Dim allBUSControllerImageList As List(Of CentralControllerImage) = New List(Of CentralControllerImage)()
        ' The list passed in is read afterwards as the set of central controllers attached to this
        ' system.
        CentralControl.ExistsController(Me._key.ToString(), False, False, allBUSControllerImageList)
        If thumbGroup IsNot Nothing Then
            ' isSysOldWait records that at least one controller was found. It is only set when a
            ' thumbnail group exists, so without one the index 0 and 2 logic below behaves as if
            ' there were no controllers.
            isSysOldWait = allBUSControllerImageList.Any
            If allBUSControllerImageList.Any Then
                '集中コントローラが定義されている場合、集中コントローラの経年変化を調べる()
                'MultiUpdateでシステムを作成する場合、集中コントローラが選択された前提
                Dim Existsinstance0Of1 As Boolean = False
                ' Controllers without a master, or with an OutScope master, set neither flag. If
                ' every controller is like that, ageNum stays TypeNew.
                Dim ExistsinstanceNot0Or1 As Boolean = False
                For Each cuci As CentralControllerImage In allBUSControllerImageList
                    ''設定されている集中コントローライメージの数だけ処理を繰り返す
                    If cuci.Master IsNot Nothing Then
                        '集中コントローラが選択されている場合
                        Select Case cuci.Master.AgeNumber
                            Case AgeNumber.OutScope
                            Case AgeNumber.TypeNew
                                Existsinstance0Of1 = True
                            Case AgeNumber.TypeOld_1
                                ExistsinstanceNot0Or1 = True
                        End Select
                    End If
                Next
                ' Example: one controller with a TypeNew master and one with a TypeOld_1 master
                ' set both flags, so ageNum becomes Mixed0and1. Only TypeOld_1 masters give
                ' TypeOld_1.
                If (Existsinstance0Of1 AndAlso ExistsinstanceNot0Or1) Then
                    ageNum = AgeNumber.Mixed0and1
                ElseIf (Existsinstance0Of1 AndAlso Not ExistsinstanceNot0Or1) Then
                    ageNum = AgeNumber.TypeNew
                ElseIf (Not Existsinstance0Of1 AndAlso ExistsinstanceNot0Or1) Then
                    ageNum = AgeNumber.TypeOld_1
                End If
            End If
            '一般室外機が配置されている場合
            Dim ouTypeNew As Integer = 0
            Dim ouTypeOld As Integer = 0
            ' Outdoor units with no master are counted in neither total.
            If thumbGroup.OutdoorUnits IsNot Nothing Then
                Dim outt0 As Integer = (From item As OutdoorUnit In thumbGroup.OutdoorUnits Where item IsNot Nothing AndAlso item.Master IsNot Nothing AndAlso item.Master.AgeNumber = AgeNumber.TypeNew).Count()
                If outt0 > 0 Then
                    ouTypeNew = outt0
                End If
                ' Any age other than TypeNew, including OutScope or Mixed0and1, counts as old
                ' here.
                Dim outt1 As Integer = (From item As OutdoorUnit In thumbGroup.OutdoorUnits Where item IsNot Nothing AndAlso item.Master IsNot Nothing AndAlso item.Master.AgeNumber <> AgeNumber.TypeNew).Count()
                If outt1 > 0 Then
                    ouTypeOld = outt1
                End If
            End If
            '一般室内機が配置されている場合
            Dim inTypeNew As Integer = 0
            Dim inTypeOld As Integer = 0
            If thumbGroup.TubingSystemKeys IsNot Nothing AndAlso thumbGroup.TubingSystemKeys.Any Then
                'barr0
                Dim barr0 As IEnumerable(Of String) = thumbGroup.TubingSystemKeys.Where(Function(key) key.StartsWith("HE"))
                If barr0.Any() Then
                    ' If no system has the text "Ventilators", every HE key is ignored.
                    Dim tvens As TubingSystem = Me._ownerCollection.ItemOfText("Ventilators")
                    If tvens IsNot Nothing Then
                        For Each barr0Item In barr0
                            Dim veno As Integer = 0
                            If Int32.TryParse(barr0Item.Replace("HE", ""), veno) AndAlso tvens.Ventilators.Contains(veno) Then
                                Dim ven As Ventilator = tvens.Ventilators.Item(veno)
                                If ven.Master IsNot Nothing Then
                                    ' A group header stands for its whole group: the group counts
                                    ' once as old if any member's master is not TypeNew, otherwise
                                    ' once as new. Other ventilators count by their own master,
                                    ' and ventilators with no master are not counted.
                                    If ven.GroupControl = GroupControlStats.Header Then
                                        Dim venList As List(Of Ventilator) = Me.Document.IndoorUnitGroups.GetVentilatorList(ven.GroupName, 0)
                                        If venList.Where(Function(vt) vt.Master IsNot Nothing AndAlso vt.Master.AgeNumber <> AgeNumber.TypeNew).Any() Then
                                            inTypeOld += 1
                                        Else
                                            inTypeNew += 1
                                        End If
                                    Else
                                        Select Case ven.Master.AgeNumber
                                            Case AgeNumber.TypeNew
                                                inTypeNew += 1
                                            Case Else
                                                inTypeOld += 1
                                        End Select
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
                ' In this branch four more counters collect indoor units, ventilators and their
                ' remotes, timers and wireless senders. They come from this system, from its
                ' groups and from the other systems listed in the thumbnail group. These counters
                ' can only block a pure TypeNew or TypeOld_1 result below; they never create one.
                If Me.IsLC Then
                    Dim inInstanceNew As Integer = 0
                    Dim inInstanceOld As Integer = 0
                    Dim renInstanceNew As Integer = 0
                    Dim renInstanceOld As Integer = 0
                    '一般室内機が単独で配置されている場合
                    'リモコン配置台数
                    For Each iuType0 As IndoorUnit In Me._indoorUnits
                        ' Each own indoor unit adds its master (only isLC or isRAC masters), every
                        ' fixed remote controller, and its schedule timer and wireless sender when
                        ' present.
                        If iuType0.Master(False) IsNot Nothing Then
                            'マスタが選択されている場合、判定
                            If iuType0.Master(False).isLC OrElse iuType0.Master(False).isRAC Then
                                Select Case iuType0.Master(False).AgeNumber
                                    Case AgeNumber.TypeNew
                                        inInstanceNew += 1
                                    Case Else
                                        inInstanceOld += 1
                                End Select
                            End If
                        End If
                        For Each remote As FixedRemoteController In iuType0.RemoteControllers
                            Select Case remote.AgeNumber
                                Case AgeNumber.TypeNew
                                    renInstanceNew += 1
                                Case Else
                                    renInstanceOld += 1
                            End Select
                        Next
                        If iuType0.ScheduleTimer IsNot Nothing Then
                            Select Case iuType0.ScheduleTimer.AgeNumber
                                Case AgeNumber.TypeNew
                                    renInstanceNew += 1
                                Case Else
                                    renInstanceOld += 1
                            End Select
                        End If
                        If iuType0.WirelessSender IsNot Nothing Then
                            Select Case iuType0.WirelessSender.AgeNumber
                                Case AgeNumber.TypeNew
                                    renInstanceNew += 1
                                Case Else
                                    renInstanceOld += 1
                            End Select
                        End If
                        ' For a named group, every member found for this system key is counted,
                        ' here with only isLC masters. The group's ventilators follow.
                        If iuType0.GroupName IsNot Nothing AndAlso iuType0.GroupName.Length > 0 Then
                            For Each newitem As IndoorUnit In Me._ownerCollection.Document.IndoorUnitGroups.GetIndoorUnitList(iuType0.GroupName, Me._key)
                                If newitem.Master(False) IsNot Nothing Then
                                    If newitem.Master(False).isLC Then
                                        Select Case newitem.Master(False).AgeNumber
                                            Case AgeNumber.TypeNew
                                                inInstanceNew += 1
                                            Case Else
                                                inInstanceOld += 1
                                        End Select
                                    End If
                                End If
                                For Each remote As FixedRemoteController In newitem.RemoteControllers
                                    Select Case remote.AgeNumber
                                        Case AgeNumber.TypeNew
                                            renInstanceNew += 1
                                        Case Else
                                            renInstanceOld += 1
                                    End Select
                                Next
                                If newitem.ScheduleTimer IsNot Nothing Then
                                    Select Case newitem.ScheduleTimer.AgeNumber
                                        Case AgeNumber.TypeNew
                                            renInstanceNew += 1
                                        Case Else
                                            renInstanceOld += 1
                                    End Select
                                End If
                                If newitem.WirelessSender IsNot Nothing Then
                                    Select Case newitem.WirelessSender.AgeNumber
                                        Case AgeNumber.TypeNew
                                            renInstanceNew += 1
                                        Case Else
                                            renInstanceOld += 1
                                    End Select
                                End If
                            Next
                            ' Ventilators of the group count their master in the instance counters
                            ' and their remotes and timer in the remote counters. Wireless senders
                            ' are not read for them.
                            For Each ventilator As Ventilator In Me._ownerCollection.Document.IndoorUnitGroups.GetVentilatorList(iuType0.GroupName, Me._key)
                                If ventilator.Master IsNot Nothing Then
                                    Select Case ventilator.Master.AgeNumber
                                        Case AgeNumber.TypeNew
                                            inInstanceNew += 1
                                        Case Else
                                            inInstanceOld += 1
                                    End Select
                                End If
                                For Each remote As FixedRemoteController In ventilator.RemoteControllers
                                    Select Case remote.AgeNumber
                                        Case AgeNumber.TypeNew
                                            renInstanceNew += 1
                                        Case Else
                                            renInstanceOld += 1
                                    End Select
                                Next
                                If ventilator.ScheduleTimer IsNot Nothing Then
                                    Select Case ventilator.ScheduleTimer.AgeNumber
                                        Case AgeNumber.TypeNew
                                            renInstanceNew += 1
                                        Case Else
                                            renInstanceOld += 1
                                    End Select
                                End If
                            Next
                        End If
                    Next
                    For Each addrkey In thumbGroup.Items
                        Dim addrkeyk As Integer = 0
                        ' Thumbnail items whose SystemKey parses as an integer naming another
                        ' system in the owner collection add all of that system's units, with no
                        ' isLC filter. Excluding the own key keeps this system's units from being
                        ' counted again through its thumbnail items.
                        If Integer.TryParse(addrkey.SystemKey, addrkeyk) AndAlso addrkeyk <> Me._key AndAlso Me._ownerCollection.Contains(addrkeyk) Then
                            Dim tubeSystemItem As TubingSystem = Me._ownerCollection(addrkeyk)
                            For Each iuItem As IndoorUnit In tubeSystemItem.IndoorUnits
                                If iuItem.Master(False) IsNot Nothing Then
                                    If iuItem.Master(False) IsNot Nothing Then
                                        Select Case iuItem.Master(False).AgeNumber
                                            Case AgeNumber.TypeNew
                                                inInstanceNew += 1
                                            Case Else
                                                inInstanceOld += 1
                                        End Select
                                    End If
                                End If
                                For Each remote As FixedRemoteController In iuItem.RemoteControllers
                                    Select Case remote.AgeNumber
                                        Case AgeNumber.TypeNew
                                            renInstanceNew += 1
                                        Case Else
                                            renInstanceOld += 1
                                    End Select
                                Next
                                If iuItem.ScheduleTimer IsNot Nothing Then
                                    Select Case iuItem.ScheduleTimer.AgeNumber
                                        Case AgeNumber.TypeNew
                                            renInstanceNew += 1
                                        Case Else
                                            renInstanceOld += 1
                                    End Select
                                End If
                                If iuItem.WirelessSender IsNot Nothing Then
                                    Select Case iuItem.WirelessSender.AgeNumber
                                        Case AgeNumber.TypeNew
                                            renInstanceNew += 1
                                        Case Else
                                            renInstanceOld += 1
                                    End Select
                                End If
                            Next
                        End If
                    Next
                    ' Select Case True picks the first Case whose Boolean expression is True. The
                    ' cases are tested in order, and Case Else catches the rest.
                    Dim whiClass As Boolean = True
                    Select Case whiClass
                        ' Pure new needs at least one new outdoor unit or ventilator and zero in
                        ' every old counter. Example: ouTypeNew = 2 with all old counts 0 enters
                        ' here. With controllers present and ageNum TypeOld_1 the slot becomes
                        ' Mixed0and1; with ageNum TypeNew it stays TypeNew.
                        Case (ouTypeNew + inTypeNew > 0) AndAlso (ouTypeOld + inTypeOld + inInstanceOld + renInstanceOld = 0)
                            If isSysOldWait Then
                                Select Case ageNum
                                    Case AgeNumber.TypeNew
                                        result(1) = AgeNumber.TypeNew
                                    Case AgeNumber.TypeOld_1, AgeNumber.Mixed0and1
                                        result(1) = AgeNumber.Mixed0and1
                                    Case Else
                                End Select
                            Else
                                result(1) = AgeNumber.TypeNew
                            End If
                        ' Pure old mirrors the case above: a TypeNew or Mixed0and1 controller set
                        ' turns it into Mixed0and1.
                        Case (ouTypeOld + inTypeOld > 0) AndAlso (ouTypeNew + inTypeNew + inInstanceNew + renInstanceNew = 0)
                            If isSysOldWait Then
                                Select Case ageNum
                                    Case AgeNumber.TypeNew, AgeNumber.Mixed0and1
                                        result(1) = AgeNumber.Mixed0and1
                                    Case AgeNumber.TypeOld_1
                                        result(1) = AgeNumber.TypeOld_1
                                    Case Else
                                End Select
                            Else
                                result(1) = AgeNumber.TypeOld_1
                            End If
                        ' Reached with any mix of ages, and also when no outdoor unit or
                        ' ventilator was counted at all, since both cases above need a nonzero
                        ' total.
                        Case Else
                            result(1) = AgeNumber.Mixed0and1
                    End Select
                Else
                    ' Without IsLC, only the outdoor unit and ventilator counts decide the slot,
                    ' with the same order and controller rules as the branch above.
                    Dim whiAddress As Boolean = True
                    Select Case whiAddress
                        Case (ouTypeOld + inTypeOld = 0) AndAlso (ouTypeNew + inTypeNew > 0)
                            If isSysOldWait Then
                                Select Case ageNum
                                    Case AgeNumber.TypeNew
                                        result(1) = AgeNumber.TypeNew
                                    Case AgeNumber.TypeOld_1, AgeNumber.Mixed0and1
                                        result(1) = AgeNumber.Mixed0and1
                                    Case Else
                                End Select
                            Else
                                result(1) = AgeNumber.TypeNew
                            End If
                        Case (ouTypeNew + inTypeNew = 0) AndAlso (ouTypeOld + inTypeOld > 0)
                            If isSysOldWait Then
                                Select Case ageNum
                                    Case AgeNumber.TypeNew, AgeNumber.Mixed0and1
                                        result(1) = AgeNumber.Mixed0and1
                                    Case AgeNumber.TypeOld_1
                                        result(1) = AgeNumber.TypeOld_1
                                    Case Else
                                End Select
                            Else
                                result(1) = AgeNumber.TypeOld_1
                            End If
                        Case Else
                            result(1) = AgeNumber.Mixed0and1
                    End Select
                End If
            End If
        End If
        ' Indexes 0 and 2 depend on the system's outdoor master. When GetSystemOuMaster returns
        ' Nothing they keep TypeOld_1.
        Dim masterou As FixedOutdoorUnit = Me.GetSystemOuMaster()
        If masterou IsNot Nothing Then
            ' fc is a deferred query, evaluated afresh by each Any and Count below. It yields the
            ' indoor units that head a group with a group master.
            Dim fc As IEnumerable(Of IndoorUnit) = Me._indoorUnits.Where(Function(iu) iu.GroupControl = GroupControlStats.Header AndAlso iu.HasGroupMaster())
            ' With a new outdoor master, index 0 starts as TypeNew, and each check below can only
            ' lower it to Mixed0and1. The checks are: a group header, controllers not all new, an
            ' old device on an own indoor unit, or an old factor in a group.
            If masterou.AgeNumber = AgeNumber.TypeNew Then
                If fc.Any Then
                    result(0) = AgeNumber.Mixed0and1
                Else
                    result(0) = AgeNumber.TypeNew
                    If isSysOldWait AndAlso ageNum <> AgeNumber.TypeNew Then
                        result(0) = AgeNumber.Mixed0and1
                    End If
                    ' A unit matches when any of its remote controllers is not TypeNew. Otherwise
                    ' it matches when its schedule timer or its wireless sender exists and is not
                    ' TypeNew; AndAlso binds tighter than OrElse here.
                    If Me._indoorUnits.Where(Function(iu As IndoorUnit) If(iu.RemoteControllers.Any() AndAlso iu.RemoteControllers.Where(Function(rm As FixedRemoteController) rm.AgeNumber <> AgeNumber.TypeNew).Any(), True, iu.ScheduleTimer IsNot Nothing AndAlso iu.ScheduleTimer.AgeNumber <> AgeNumber.TypeNew OrElse iu.WirelessSender IsNot Nothing AndAlso iu.WirelessSender.AgeNumber <> AgeNumber.TypeNew)).Any() Then
                        result(0) = AgeNumber.Mixed0and1
                    End If
                    If Me.GroupHasOldFactor() Then
                        result(0) = AgeNumber.Mixed0and1
                    End If
                End If
                ' Index 2 is mixed only when controllers exist and ageNum is TypeOld_1. A
                ' Mixed0and1 controller set leaves it TypeNew.
                If isSysOldWait AndAlso ageNum = AgeNumber.TypeOld_1 Then
                    result(2) = AgeNumber.Mixed0and1
                Else
                    result(2) = AgeNumber.TypeNew
                End If
            Else
                ' With an old outdoor master, index 0 is Mixed0and1 unless every indoor unit is a
                ' group header with a group master. Zero indoor units keep Mixed0and1 because
                ' fc.Any is False. Example: 3 units of which 3 match give TypeOld_1, or Mixed0and1
                ' if the controllers are all new.
                result(0) = AgeNumber.Mixed0and1
                If fc.Any AndAlso fc.Count = Me._indoorUnits.Count Then
                    If isSysOldWait AndAlso ageNum = AgeNumber.TypeNew Then
                        result(0) = AgeNumber.Mixed0and1
                    Else
                        result(0) = AgeNumber.TypeOld_1
                    End If
                End If
                ' Index 2 follows the outdoor master as TypeOld_1. It becomes Mixed0and1 only when
                ' controllers exist and ageNum is TypeNew.
                result(2) = AgeNumber.TypeOld_1
                If isSysOldWait AndAlso ageNum = AgeNumber.TypeNew Then
                    result(2) = AgeNumber.Mixed0and1
                End If
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' グループ管理を行っている室内機が存在している場合、true
    ''' </summary>
    ''' <returns></returns>
    Public Function GroupHasOldFactor() As Boolean
        Dim result As Boolean = False
        ' Only indoor units that take part in group control and have a group name are checked.
        ' Units sharing a name repeat the same lookups without changing the outcome.
        Dim fiu = Me._indoorUnits.Where(Function(iu) iu.GroupControl <> GroupControlStats.None AndAlso Not String.IsNullOrEmpty(iu.GroupName))
        If fiu.Any Then
            For Each item In fiu
                ' Each group is looked up under this system's key. The loop stops at the first
                ' group that shows an old factor; otherwise the result stays False.
                Dim gr As List(Of IndoorUnit) = Me.Document.IndoorUnitGroups.GetIndoorUnitList(item.GroupName, Me.Key)
                If gr.Any Then
                    If gr.Where(Function(iu) iu.Master IsNot Nothing AndAlso iu.Master.AgeNumber <> AgeNumber.TypeNew).Any Then
                        result = True
                        Exit For
                    End If
                End If
                Dim vens As List(Of Ventilator) = Me.Document.IndoorUnitGroups.GetVentilatorList(item.GroupName, Me.Key)
                ' A ventilator counts as old when its master is set and not TypeNew. When it has
                ' no master or a TypeNew one, it counts only if a remote controller or its
                ' schedule timer is not TypeNew.
                If vens.Any() AndAlso vens.Where(Function(item2 As Ventilator) If(item2.Master Is Nothing OrElse item2.Master IsNot Nothing AndAlso item2.Master.AgeNumber = AgeNumber.TypeNew, item2.RemoteControllers.Any() AndAlso item2.RemoteControllers.Where(Function(rm As FixedRemoteController) rm.AgeNumber <> AgeNumber.TypeNew).Any() OrElse item2.ScheduleTimer IsNot Nothing AndAlso item2.ScheduleTimer.AgeNumber <> AgeNumber.TypeNew, True)).Any() Then
                    result = True
                    Exit For
                End If
                Dim ervs As List(Of ERVKit) = Me.Document.IndoorUnitGroups.GetERVKitList(item.GroupName, Me.Key)
                ' Any ERV kit in the group counts as an old factor, whatever its age.
                If ervs.Any() Then
                    result = True
                    Exit For
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' アドレスキット自動割振利用チェック
    ''' </summary>
    ''' <returns></returns>
    Public Function GetAddressState() As Boolean
        ' A missing outdoor master does not block the check; only a master that is not TypeNew
        ' does.
        Dim ouMaster As FixedOutdoorUnit = Me.GetSystemOuMaster()
        If ouMaster IsNot Nothing AndAlso ouMaster.AgeNumber <> AgeNumber.TypeNew Then
            Return False
        End If
        ' Every indoor unit must be a Follwer; one unit with any other GroupControl value returns
        ' False. With no indoor units this check passes.
        If Me._indoorUnits.Where(Function(iu) iu.GroupControl <> GroupControlStats.Follwer).Any Then
            Return False
        End If
        ' Finally the groups of the units are scanned, and any old factor found there returns
        ' False.
        If Me.GroupHasOldFactor() Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' ブレーカ配線の線種選択を行う
    ''' </summary>
    Public Sub SelectPowerWiringTypeKey()
    End Sub

    ''' <summary>
    ''' アンビルの容量の再計算を行う
    ''' </summary>
    Public Sub RefreshELBandPowerSwitchCapacity()
        ' Without an outdoor unit or an indoor unit, every power switch shows "- / -" for both
        ' texts. Otherwise this method leaves the texts unchanged.
        If Me._outdoorUnits.Count = 0 OrElse Me._indoorUnits.GetIndoorUnits().Count = 0 Then
            For Each ps As PowerSwitch In Me._powerSwitches
                ps.ELBText = "- / -"
                ps.SwitchText = "- / -"
            Next
        End If
    End Sub

    ''' <summary>
    ''' 遮断器、開閉器の容量を決める
    ''' </summary>
    ''' <param name="ps">電源設置</param>
    Private Sub GetSyadankiKaiheikiSize(ps As Model.PowerSwitch)
        Dim phase_lengthStr As [String] = ""
        Dim totalElectricCurrent As Double = 0
        Dim maxElectricCurrent As Double = 0

        ' Both texts are cleared first, so every call rebuilds them from the tables.
        ps.ELBText = ""
        ps.SwitchText = ""

        ' The phase type defaults to 単相 and is replaced only when the first outgoing item is a
        ' PowerWire. 単相 gives the "2P" prefix and any other type gives "3P".
        Dim pwt As PowerWireTypeKeys = PowerWireTypeKeys.単相

        If ps.PWOutItems.Count > 0 Then
            If TypeOf ps.PWOutItems(0) Is PowerWire Then
                pwt = CType(ps.PWOutItems(0), PowerWire).Type
            End If
        End If

        ' The total current covers everything connected below the switch. maxElectricCurrent is
        ' the largest MaxCompressorCapa over all outdoor units of this system, and it stays 0
        ' unless the switch feeds 室外機.
        totalElectricCurrent = Me.Connection.GetBottomConnectedTotalElectricCurrent(ps, Nothing)
        maxElectricCurrent = 0
        If Me.Connection.GetPowerSupplyWiringBottomConnectedObjectType(ps, Nothing) = ObjectTypeKeys.室外機 Then
            For Each ou As OutdoorUnit In Me._outdoorUnits
                If ou.Master.MaxCompressorCapa > maxElectricCurrent Then
                    maxElectricCurrent = ou.Master.MaxCompressorCapa
                End If
            Next
        End If


        If pwt = PowerWireTypeKeys.単相 Then
            phase_lengthStr = "2P"
        Else
            phase_lengthStr = "3P"
        End If


        Dim psbc As FixedPowerSupplyBreakerCapacity = Nothing
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer
        ' The fixed tables are read from index 1 to Count. psbc ends as the first row whose
        ' MaxElectricCurrent is at least the total, or as the last row if none is. Example: row
        ' limits 20, 30, 40 with a total of 25 stop at i = 2.
        For i = 1 To FixedDatas.PowerSupplyBreakerCapacity.Count
            psbc = FixedDatas.PowerSupplyBreakerCapacity(i)
            If psbc.MaxElectricCurrent >= totalElectricCurrent Then Exit For
        Next

        ' j becomes the first compressor column whose value exceeds the largest compressor
        ' current. A row's capacity arrays are zero-based, hence j - 1 below.
        For j = 1 To FixedDatas.PowerSupplyBreakerCompressorCapacity.Count
            If FixedDatas.PowerSupplyBreakerCompressorCapacity(j) > maxElectricCurrent Then Exit For
        Next

        ' Steps j down past columns where both the switch and the ELB capacity are 0, so the text
        ' uses the nearest column at or below j that has a value.
        Do
            If j < 1 OrElse (psbc.SwitchCapa(j - 1) <> 0 Or psbc.ELBCapa(j - 1) <> 0) Then Exit Do
            j -= 1
        Loop Until j < 1

        ' Example: a 単相 wire with switch capacity 30 and ELB capacity 20 in the chosen column
        ' gives "2P30A/f20A".
        ps.SwitchText = phase_lengthStr + psbc.SwitchCapa(j - 1).ToString() + "A/f" + psbc.ELBCapa(j - 1).ToString() + "A"

        ' The ELB column is chosen again from its own table, this time at the first value at least
        ' the largest current. It is read from the ELB capacity row with the same index i as the
        ' breaker row.
        For j = 1 To FixedDatas.PowerSupplyELBCompressorCapacity.Count
            If FixedDatas.PowerSupplyELBCompressorCapacity(j) >= maxElectricCurrent Then Exit For
        Next

        ' Zero ELB entries in that row are skipped downward in the same way.
        Do
            If Not (j >= 1 AndAlso FixedDatas.PowerSupplyELBCapacity(i).ELBCapa(j - 1) = 0) Then Exit Do
            j -= 1
        Loop Until j < 1

        ps.ELBText = phase_lengthStr + FixedDatas.PowerSupplyELBCapacity(i).ELBCapa(j - 1).ToString() + "A"

        '漏電電流の判定
        For k = 1 To FixedDatas.PowerSupplyELBLeakCurrent.Count
            If FixedDatas.PowerSupplyELBLeakCurrent(k).Capacity > FixedDatas.PowerSupplyELBCapacity(i).ELBCapa(j - 1) Then Exit For
        Next
        ps.ELBText &= "/" + FixedDatas.PowerSupplyELBLeakCurrent(k).LeakElectricCurrent.ToString() + "mA"
    End Sub

    ''' <summary>
    ''' 室外機の動力線クロス設定を取得する
    ''' </summary>
    ''' <returns>クロスする場合 true</returns>
    Public Function IsEnablePowerWireCrossingOU() As Boolean
        '代表室外機を設定する機能の追加
        If SetOutdoorUnit IsNot Nothing Then
            ' A representative outdoor unit, when set, decides the crossing setting before any
            ' unit in the collection is consulted.
            Return SetOutdoorUnit.PowerWireCrossing
        ElseIf Me.OutdoorUnits.Count >= 1 AndAlso Not Me.OutdoorUnits.First().Master Is Nothing Then
            ' Otherwise the first outdoor unit's master decides. With no outdoor units, or no
            ' master on the first one, the result is False.
            Return Me.OutdoorUnits.First().Master.PowerWireCrossing
        End If
        Return False
    End Function


End Class
