' Collects every priced component of a quotation by walking each tubing system of _document and
' passing each part to AddComponentItemList as a category text from getString, a model, a type
' text, a UnitPriceObjectKeys kind, a key and a quantity. For each system it first decides whether
' the system is an LC pair, then picks one outdoor line and adds outdoor options. It then adds
' indoor units with their accessories, remotes and panels, followed by ventilators, ERV kits,
' joints, branches, flow selectors, leak detector IFs, PMV kits and valves. The local setDatas
' list ties the steps together: for an LC pair it is filled with the set's remotes and panel
' before the indoor-unit loop, which checks it to avoid listing those parts twice. Central
' controllers are added once, after all systems.
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class ProjectQuotationDialog
    Inherits DialogBase

    'ComponentsItem_for_ComponentsItemDatas用
    Private Sub GetComponentsItemDatas()
        ' The field is replaced by a new empty dictionary on each call, so nothing held from an
        ' earlier call remains in it.
        _componentsItemDatas = New Dictionary(Of String, ComponetsItemValue)

        '連通管のペアのループ
        For Each tubingSystem In _document.TubingSystems
            Dim isLCPair As Boolean = False
            ' isLCPair is True only for a custom system whose LC_DifferCombi is False. It later
            ' decides which outdoor line is used, whether setDatas gets filled, and whether indoor
            ' bodies, header joints and branch kits are listed.
            If tubingSystem.IsCustom AndAlso Not tubingSystem.LC_DifferCombi Then isLCPair = True

            '連通管単位の機器
            Dim outdoorUnit As FixedOutdoorUnit = Nothing
            Dim lcDetail As FixedLCDetail_JP = Nothing
            Dim outDoorModelName As String = ""
            ' The outdoor unit is chosen by priority: an explicitly set outdoor unit wins, then
            ' the LC detail of an LC pair, then the master of the first entry in OutdoorUnits. If
            ' none applies, outdoorUnit stays Nothing and the model name stays empty.
            If tubingSystem.SetOutdoorUnit IsNot Nothing Then
                outdoorUnit = tubingSystem.SetOutdoorUnit
                ' The model name passed to the list depends on the system's AntiCorrosion setting.
                outDoorModelName = tubingSystem.SetOutdoorUnit.ModelName(tubingSystem.AntiCorrosion)
            ElseIf tubingSystem.IsCustom AndAlso isLCPair = True Then
                lcDetail = tubingSystem.LCDetailsJP
                outdoorUnit = lcDetail.OutdoorUnit
                ' For an LC pair, the set number of the LC detail is listed as the model name
                ' instead of the outdoor unit's own model.
                outDoorModelName = lcDetail.SetNumber
            ElseIf tubingSystem.OutdoorUnits IsNot Nothing AndAlso (tubingSystem.OutdoorUnits.Count > 0) Then
                ' Only the first outdoor unit gives the single outdoor line. For example, a system
                ' with three outdoor units and no SetOutdoorUnit lists one line for the first
                ' unit's master, while all three still add their options below.
                outdoorUnit = (tubingSystem.OutdoorUnits.ItemAt(0)).Master
                outDoorModelName = (tubingSystem.OutdoorUnits.ItemAt(0)).GetModelName()
            End If

            ' Exactly one outdoor line with quantity 1 is added per system, at most. The isLCPair
            ' check comes before isLargePAC, so a system that is both is listed under
            ' FixedLCDetail_JP.
            If isLCPair Then
                AddComponentItemList(getString("D0050F0034"), outDoorModelName, outdoorUnit.Division.DivisionName, GlobalModule.UnitPriceObjectKeys.FixedLCDetail_JP, tubingSystem.LCDetailsJP.Key, 1)
            ElseIf tubingSystem.isLargePAC Then
                ' For a large PAC system, the unit and model found above are overwritten with
                ' those of LargePACDetail.
                outdoorUnit = tubingSystem.LargePACDetail.OutdoorUnit
                outDoorModelName = tubingSystem.LargePACDetail.PACModelName
                AddComponentItemList(getString("D0050F0034"), outDoorModelName, outdoorUnit.Division.DivisionName, GlobalModule.UnitPriceObjectKeys.FixedLargePACDetail, tubingSystem.LargePACDetail.Key, 1)
            Else
                ' In the plain case, a system where no outdoor unit was found adds no outdoor line
                ' at all.
                If outdoorUnit IsNot Nothing Then
                    AddComponentItemList(getString("D0039F0013"), outDoorModelName, outdoorUnit.Division.DivisionName, GlobalModule.UnitPriceObjectKeys.FixedOutdoorUnit, outdoorUnit.Key, 1)
                End If
            End If

            '連通管の台数で基本室内機台数(比率台数)を変える機器
            If tubingSystem.OutdoorUnits IsNot Nothing Then
                '連通管内のOutdoorUnitのループ
                For Each o In tubingSystem.OutdoorUnits
                    For Each ouo In o.OptionBords
                        ' Each option board is listed with quantity 1 for each outdoor unit that
                        ' carries it. Only the Value of each dictionary pair is used.
                        AddComponentItemList(getString("D0020F0044"), ouo.Value.ModelNumberAndName, ouo.Value.TypeName, GlobalModule.UnitPriceObjectKeys.FixedOutdoorUnit_Option, ouo.Value.Key, 1)
                    Next
                Next
                For Each o In tubingSystem.OutdoorUnits
                    ' Options maps each option to an inner dictionary of option key and quantity.
                    ' Each key is looked up in FixedDatas.OutdoorUnit_Options, and only positive
                    ' quantities are listed. For example, {12: 2, 15: 0} adds option 12 with
                    ' quantity 2 and skips option 15.
                    For Each no As KeyValuePair(Of FixedOutdoorUnit_Option2, Dictionary(Of Integer, Integer)) In o.Options
                        For Each nooq As KeyValuePair(Of Integer, Integer) In no.Value
                            Dim fouo = FixedDatas.OutdoorUnit_Options.Item(nooq.Key)
                            Dim qty As Integer = nooq.Value
                            If 0 < qty Then AddComponentItemList(getString("D0020F0044"), fouo.ModelNumber, fouo.TypeName, GlobalModule.UnitPriceObjectKeys.FixedOutdoorUnit_Option, fouo.Key, qty)
                        Next
                    Next
                Next
            End If

            '高効率ユニット用(基本の台数決定は"AggregationQuantitiesForCatalogue")
            If tubingSystem.isLargePAC Then
                ' The loop runs over every LargePACSysPos value from SysLeft to SysRight
                ' inclusive. Unit options in each position follow the same positive-quantity rule
                ' as above.
                For i As LargePACSysPos = LargePACSysPos.SysLeft To LargePACSysPos.SysRight
                    For Each outUnit In tubingSystem.LargePACUnits(i).Units
                        For Each no As KeyValuePair(Of FixedOutdoorUnit_Option2, Dictionary(Of Integer, Integer)) In outUnit.Options
                            For Each nooq As KeyValuePair(Of Integer, Integer) In no.Value
                                Dim fouo = FixedDatas.OutdoorUnit_Options.Item(nooq.Key)
                                Dim qty As Integer = nooq.Value
                                If 0 < qty Then AddComponentItemList(getString("D0020F0044"), fouo.ModelNumber, fouo.TypeName, GlobalModule.UnitPriceObjectKeys.FixedOutdoorUnit_Option, fouo.Key, qty)
                            Next
                        Next
                    Next
                Next
            End If


            ' setDatas is rebuilt for every tubing system and is filled only for LC pairs. For any
            ' other system it stays empty, so every later Contains check on it returns False.
            Dim setDatas As New List(Of Object)
            If isLCPair Then
                Dim lcDetails = tubingSystem.LCDetailsJP
                Dim rmcWired As FixedRemoteController = Nothing
                Dim rmcWlessSend As FixedRemoteController = Nothing
                Dim rmcWlessRecv As FixedRemoteController = Nothing

                If lcDetails IsNot Nothing Then
                    rmcWired = lcDetails.GetRMCWired
                    rmcWlessSend = lcDetails.GetRMCWlessSend
                    rmcWlessRecv = lcDetails.GetRMCWlessRecv
                    ' With wireless use, the set's sender and receiver are both recorded, each
                    ' only if present. Otherwise only the wired controller is recorded.
                    If tubingSystem.LC_UseWireless Then
                        If rmcWlessSend IsNot Nothing Then setDatas.Add(rmcWlessSend)
                        If rmcWlessRecv IsNot Nothing Then setDatas.Add(rmcWlessRecv)
                    Else
                        If rmcWired IsNot Nothing Then setDatas.Add(rmcWired)
                    End If
                End If

                Dim lcPanelKey = lcDetails.PanelKey
                ' The panel key must be present in IndoorUnit_Options before Item is read. The
                ' panel is only recorded here, so the indoor-unit loop can skip it; it is not
                ' listed at this point.
                If FixedDatas.IndoorUnit_Options.Contains(lcPanelKey) = True Then
                    Dim panel = FixedDatas.IndoorUnit_Options.Item(lcPanelKey)
                    If panel IsNot Nothing Then
                        setDatas.Add(panel)
                    End If
                End If
            End If

            '室内機が所属する連通管につく機器
            '（室内機と連動して決定してしまう機器など。機種によってとりうる設定が大きく変わるもの）
            If tubingSystem.IndoorUnits IsNot Nothing Then
                ' This flag lives across all indoor units of the current system. It remembers
                ' whether a wireless sender that also appears in setDatas has already been met,
                ' which decides whether later senders are listed.
                Dim isExistTypeIBWirelessSender_JPCO As Boolean = False     'タイプIのみのシステムでワイヤレス受縮が試運転時発注の設定だった場合
                For Each indoorUnit In tubingSystem.IndoorUnits.GetIndoorUnits
                    '削除になった室内機
                    If indoorUnit.isDummy = True Then Continue For

                    If indoorUnit.IsDxKit AndAlso indoorUnit.Master(False).isLC = False Then
                        ' A non-LC DX kit is not listed as an indoor body. Instead, each
                        ' controller and valve of its DXKit_Details entry is listed with quantity
                        ' 1. If no entry exists, nothing is added for the body.
                        Dim dxkitDetail = FixedDatas.DXKit_Details.GetItem(indoorUnit.Master(False).Key)
                        If dxkitDetail IsNot Nothing Then

                            For Each c In dxkitDetail.Controllers
                                AddComponentItemList(getString("D0108F0000"), c.ModelName, c.TypeName, GlobalModule.UnitPriceObjectKeys.FixedDXKit_Detail, c.Key, 1)
                            Next
                            For Each c In dxkitDetail.Valves
                                AddComponentItemList(getString("D0108F0000"), c.ModelName, c.TypeName, GlobalModule.UnitPriceObjectKeys.FixedDXKit_Detail, c.Key, 1)
                            Next
                        End If
                    Else
                        ' For LC pairs and large PAC systems, indoor bodies are not listed. Only
                        ' the set or PAC line added at the top stands for them.
                        If isLCPair = False AndAlso tubingSystem.isLargePAC = False Then
                            AddComponentItemList(getString("D0039F0020"), indoorUnit.Master(False).ModelName, indoorUnit.MasterDivision.TypeName, GlobalModule.UnitPriceObjectKeys.FixedIndoorUnit, indoorUnit.Master(False).Key, 1)
                        End If
                    End If

                    'INDOOR_OPTION
                    For Each ioItem In indoorUnit.Accessories
                        ' Accessories that IsJpCustomAccPanel reports as the custom system's panel
                        ' are left out; every other accessory is listed once.
                        If ioItem.IsJpCustomAccPanel(tubingSystem) = False Then
                            AddComponentItemList(getString("D0020F0044"), ioItem.ModelNumber, ioItem.Name, GlobalModule.UnitPriceObjectKeys.FixedIndoorUnit_Option, ioItem.Key, 1)
                        End If
                    Next
                    'リモコンはRemoteControllers(すべて表示)から削除されているので、ここに表示されない
                    Dim firstRemocon As Boolean = False
                    ' firstRemocon marks that the first set-supplied remote has been skipped.
                    ' groupRemocon marks that one remote has already been skipped as belonging to
                    ' the model or group.
                    Dim groupRemocon As Boolean = False
                    ' While firstRemocon is False and the master has no included remote, the first
                    ' remote that is in setDatas is skipped for a non-individual group. After
                    ' that, one remote equal to the master's included remote is skipped. For
                    ' example, under group control with remotes [W, X], where W is in setDatas, W
                    ' is skipped and X is listed.
                    For Each c In indoorUnit.RemoteControllers
                        If firstRemocon = False Then
                            If indoorUnit.Master(False)?.IncludeRemoteController Is Nothing Then
                                If setDatas.Contains(c) AndAlso indoorUnit.GroupControl <> GlobalModule.GroupControlStats.Individual Then
                                    firstRemocon = True
                                    If c Is indoorUnit.Master(False)?.IncludeRemoteController Then
                                        groupRemocon = True
                                        Continue For
                                    End If
                                    Continue For
                                End If
                            End If
                        End If
                        If groupRemocon = False Then
                            ' The included remote is skipped only once, when the system is not
                            ' custom or the group control is not individual. Because groupRemocon
                            ' is then True, a second reference to the same remote would be listed.
                            If c Is indoorUnit.Master(False)?.IncludeRemoteController Then
                                If Not tubingSystem.IsCustom OrElse indoorUnit.GroupControl <> GlobalModule.GroupControlStats.Individual Then
                                    groupRemocon = True
                                    Continue For
                                End If
                            End If
                        End If

                        AddComponentItemList(getString("D0088F0001"), c.ModelNumber, c.Name, GlobalModule.UnitPriceObjectKeys.FixedRemoteController, c.Key, 1)
                    Next
                    If indoorUnit.IsFlexAirStand Then
                        ' For a FlexAir stand unit, the first and second remotes of every
                        ' FlexAirUnits entry are listed, each only when present.
                        For Each item In indoorUnit.FlexAirUnits.Values
                            If item.Remocon1st IsNot Nothing Then AddComponentItemList(getString("D0088F0001"), item.Remocon1st.ModelNumber, item.Remocon1st.Name, GlobalModule.UnitPriceObjectKeys.FixedRemoteController, item.Remocon1st.Key, 1)
                            If item.Remocon2nd IsNot Nothing Then AddComponentItemList(getString("D0088F0001"), item.Remocon2nd.ModelNumber, item.Remocon2nd.Name, GlobalModule.UnitPriceObjectKeys.FixedRemoteController, item.Remocon2nd.Key, 1)
                        Next
                    End If
                    If indoorUnit.WirelessSender IsNot Nothing Then
                        ' For non-LC systems the sender is always listed. For an LC pair, a sender
                        ' missing from setDatas is listed. A sender found in setDatas is listed
                        ' only after the flag has been set, and an individual unit sets it first.
                        ' Trace: group units A then B with the set sender give A unlisted with the
                        ' flag set, then B listed.
                        If isLCPair Then
                            If setDatas.Contains(indoorUnit.WirelessSender) = False Then
                                AddComponentItemList(getString("D0088F0001"), indoorUnit.WirelessSender.ModelNumber, indoorUnit.WirelessSender.Name, GlobalModule.UnitPriceObjectKeys.FixedRemoteController, indoorUnit.WirelessSender.Key, 1)
                            Else
                                If indoorUnit.GroupControl = GlobalModule.GroupControlStats.Individual Then
                                    isExistTypeIBWirelessSender_JPCO = True
                                End If
                                If isExistTypeIBWirelessSender_JPCO Then
                                    AddComponentItemList(getString("D0088F0001"), indoorUnit.WirelessSender.ModelNumber, indoorUnit.WirelessSender.Name, GlobalModule.UnitPriceObjectKeys.FixedRemoteController, indoorUnit.WirelessSender.Key, 1)
                                Else
                                    '先に発見したワイヤレス受縮対象indoorUnitの方でワイヤレス受縮具を追加するのでこのindoorUnitでは追加しない
                                    isExistTypeIBWirelessSender_JPCO = True
                                End If
                            End If
                        Else
                            AddComponentItemList(getString("D0088F0001"), indoorUnit.WirelessSender.ModelNumber, indoorUnit.WirelessSender.Name, GlobalModule.UnitPriceObjectKeys.FixedRemoteController, indoorUnit.WirelessSender.Key, 1)
                        End If
                    End If
                    ' The schedule timer is listed once for each indoor unit that has one.
                    If indoorUnit.ScheduleTimer IsNot Nothing Then AddComponentItemList(getString("D0088F0001"), indoorUnit.ScheduleTimer.ModelNumber, indoorUnit.ScheduleTimer.Name, GlobalModule.UnitPriceObjectKeys.FixedRemoteController, indoorUnit.ScheduleTimer.Key, 1)

                    ' Only models with a DefaultPanel get a panel line. The unit's CeilingPanel is
                    ' used when set, with DefaultPanel as the fallback. For an LC pair, a panel
                    ' already in setDatas is skipped.
                    If indoorUnit.Master(False).DefaultPanel IsNot Nothing Then
                        Dim isSetPanel As Boolean = False
                        Dim iuPanel = indoorUnit.CeilingPanel
                        ' Nothing is never added to setDatas, so a unit without a CeilingPanel
                        ' always falls through to listing DefaultPanel.
                        If isLCPair = True AndAlso setDatas.Contains(iuPanel) Then
                            isSetPanel = False
                        Else
                            isSetPanel = True
                        End If

                        If isSetPanel = True Then
                            Dim Panel = iuPanel
                            If Panel Is Nothing Then Panel = indoorUnit.Master(False).DefaultPanel

                            AddComponentItemList(getString("D0020F0044"), Panel.ModelNumber, Panel.Name, GlobalModule.UnitPriceObjectKeys.FixedIndoorUnit_Option, Panel.Key, 1)
                        End If
                    End If
                Next
            End If

            '換気が所属する連通管につく機器
            '(本体数量に影響※自動)
            If tubingSystem.Ventilators IsNot Nothing Then
                For Each v In tubingSystem.Ventilators
                    ' Each ventilator body is listed with quantity 1, then its accessories,
                    ' schedule timer and remotes, one line each.
                    AddComponentItemList(getString("D0001F0505"), v.Master.ModelName, v.MasterDivision.TypeName, GlobalModule.UnitPriceObjectKeys.FixedVentilator, v.Master.Key, 1)

                    '本体に所属する機器はRemoteControllers(すべて表示)にも含まれないので、ここで追加
                    'Accessory
                    For Each a In v.Accessories
                        AddComponentItemList(getString("D0020F0044"), a.ModelNumber, a.Name, GlobalModule.UnitPriceObjectKeys.FixedIndoorUnit_Option, a.Key, 1)
                    Next
                    If v.ScheduleTimer IsNot Nothing Then AddComponentItemList(getString("D0088F0001"), v.ScheduleTimer.ModelNumber, v.ScheduleTimer.Name, GlobalModule.UnitPriceObjectKeys.FixedRemoteController, v.ScheduleTimer.Key, 1)
                    For Each r In v.RemoteControllers
                        AddComponentItemList(getString("D0088F0001"), r.ModelNumber, r.Name, GlobalModule.UnitPriceObjectKeys.FixedRemoteController, r.Key, 1)
                    Next

                    '### From Here 2017 CAD ###
                    '#####ERV#####
                Next
            End If
            If tubingSystem.ERVKits IsNot Nothing Then
                For Each v In tubingSystem.ERVKits
                    ' Each ERV kit lists its master body, then its remotes, then its timer if
                    ' present.
                    AddComponentItemList(getString("D0088F0002"), v.Master.ModelName, v.Master.TypeName, GlobalModule.UnitPriceObjectKeys.FixedERVKit, v.Master.Key, 1)

                    For Each r In v.RemoteControllers
                        AddComponentItemList(getString("D0088F0001"), r.ModelNumber, r.Name, GlobalModule.UnitPriceObjectKeys.FixedRemoteController, r.Key, 1)
                    Next

                    If v.ScheduleTimer IsNot Nothing Then AddComponentItemList(getString("D0088F0001"), v.ScheduleTimer.ModelNumber, v.ScheduleTimer.Name, GlobalModule.UnitPriceObjectKeys.FixedRemoteController, v.ScheduleTimer.Key, 1)
                Next
            End If
            '### To Here 2017 CAD ###


            'COOL_HEATありの連通管で使われる機器
            If Not isLCPair Then
                '室内機と連動しないで連通管の台数でjointとbranchの被覆管本数が決まる機器

                'Joint
                If tubingSystem.HeaderJoints IsNot Nothing Then
                    ' Header joints are listed only for non-LC systems, and joints without a
                    ' Master are skipped.
                    For Each i In tubingSystem.HeaderJoints
                        If i.Master IsNot Nothing Then
                            AddComponentItemList(getString("D0088F0003"), i.Master.Model, i.Master.Description, GlobalModule.UnitPriceObjectKeys.FixedHeaderBranch, i.Master.Key, 1)
                        End If
                    Next
                End If
            End If
            '### From Here 2017CAD ###
            'FlexAirInnerHeader
            For Each indoor As IndoorUnit In tubingSystem.IndoorUnits
                If indoor.IsFlexAirStand AndAlso indoor.FlexAirInnerHeader IsNot Nothing Then
                    AddComponentItemList(getString("D0088F0003"), indoor.FlexAirInnerHeader.model, indoor.FlexAirInnerHeader.description, GlobalModule.UnitPriceObjectKeys.FixedHeaderBranch, indoor.FlexAirInnerHeader.key, 1)
                End If
            Next
            '### To Here 2017CAD ###

            'OU_Connect_Branch
            If tubingSystem.OuConnectBranches IsNot Nothing Then
                For Each b In tubingSystem.OuConnectBranches
                    ' Outdoor connection branches are listed once each when they have a Master.
                    If b.Master IsNot Nothing Then AddComponentItemList(getString("D0088F0004"), b.Master.ModelName, b.Master.Description, GlobalModule.UnitPriceObjectKeys.FixedBranch, b.Master.Key, 1)
                Next
            End If
            '### From Here 2017CAD ###
            If tubingSystem.GetDxKitBranches IsNot Nothing Then
                ' Unlike the other branch lines, each DX kit branch carries its count from
                ' pair.Value as the quantity instead of 1.
                For Each pair In tubingSystem.GetDxKitBranches
                    AddComponentItemList(getString("D0088F0005"), pair.Key.Model, pair.Key.Description, GlobalModule.UnitPriceObjectKeys.FixedBranch, pair.Key.Key, pair.Value)
                Next
            End If
            '### To Here 2017CAD ###
            For Each indoor As IndoorUnit In tubingSystem.IndoorUnits
                If indoor.IsFlexAirStand Then
                    '****FlexAirのBranchKit(共用枝管はOU_Connect_Branchにつくので条件はUseBranchが設定している時)
                    If indoor.FlexAirUseBranch = FlexAirInternalBranch.UseInnerBranch Then
                        ' FlexAir inner branches are listed only when FlexAirUseBranch is set to
                        ' UseInnerBranch.
                        For Each br In indoor.FlexAirInnerBranch
                            AddComponentItemList(getString("D0088F0005"), br.Model, br.Description, GlobalModule.UnitPriceObjectKeys.FixedBranch, br.Key, 1)
                        Next
                    End If
                End If
            Next
            'Branch_Kit
            If Not isLCPair AndAlso tubingSystem.Branches IsNot Nothing Then
                ' When IsLCBranchKit is True, the loop stops at the first branch that has a
                ' Master, so at most one branch kit is listed. For example, branches [no master,
                ' B1, B2] give only B1.
                Dim isLCBranchKit As Boolean = tubingSystem.IsLCBranchKit '機器類A
                For Each j In tubingSystem.Branches
                    If j.Master IsNot Nothing Then
                        AddComponentItemList(getString("D0088F0005"), j.Master.Model, j.Master.Description, GlobalModule.UnitPriceObjectKeys.FixedBranch, j.Master.Key, 1)
                        '### MOD Start 2016/11/07 ###
                        '高効率ユニットはOUCBが１つなのでBranchKitは1本まで
                        If isLCBranchKit Then Exit For
                        '### MOD End 2016/11/07 ###
                    End If
                Next
            End If

            'Flow_Selector
            If tubingSystem.FlowSelectors IsNot Nothing Then
                For Each f In tubingSystem.FlowSelectors
                    ' If a downstream DX indoor unit is found, its inner FS units are listed in
                    ' place of the selector's own master. The selector's options and leak
                    ' detectors are listed in both cases.
                    Dim indoor As IndoorUnit = f.GetDownStreamDx()
                    If indoor Is Nothing Then
                        AddComponentItemList(getString("D0088F0006"), f.Master.Model, f.Master.Description, GlobalModule.UnitPriceObjectKeys.FixedFlowSelector, f.Master.Key, 1)
                    Else
                        For Each fs In indoor.GetDxInnerFsUnits
                            AddComponentItemList(getString("D0088F0006"), fs.Model, fs.Description, GlobalModule.UnitPriceObjectKeys.FixedFlowSelector, fs.Key, 1)
                        Next
                    End If
                    'FLOWSELECTORに付く機器
                    For Each fo In f.Options
                        AddComponentItemList(getString("D0020F0044"), fo.ModelNumber, fo.Name, GlobalModule.UnitPriceObjectKeys.FixedIndoorUnit_Option, fo.Key, 1)
                    Next
                    For Each fo In f.LeakDetectors
                        AddComponentItemList(getString("D0020F0044"), fo.ModelNumber, fo.Name, GlobalModule.UnitPriceObjectKeys.FixedIndoorUnit_Option, fo.Key, 1)
                    Next
                Next
            End If

            'LeakDetectorIF
            If tubingSystem.LeakDetectorIFs IsNot Nothing Then
                For Each t In tubingSystem.LeakDetectorIFs
                    ' Each leak detector IF lists its body. It also lists the master's
                    ' LeakDetector, but only when HasLeakDetector is True, and then each of its
                    ' options.
                    AddComponentItemList(getString("D0001F1489"), t.Master.ModelName, t.Master.Description, GlobalModule.UnitPriceObjectKeys.FixedLeakDetectorIF, t.Master.Key, 1)
                    If t.HasLeakDetector Then
                        Dim l = t.Master.LeakDetector
                        AddComponentItemList(getString("D0020F0044"), l.ModelNumber, l.Name, GlobalModule.UnitPriceObjectKeys.FixedIndoorUnit_Option, l.Key, 1)
                    End If
                    For Each o In t.Options
                        AddComponentItemList(getString("D0020F0044"), o.ModelNumber, o.Name, GlobalModule.UnitPriceObjectKeys.FixedIndoorUnit_Option, o.Key, 1)
                    Next
                Next
            End If
            'PMV_Kit
            If tubingSystem.PMVKits IsNot Nothing Then
                For Each p In tubingSystem.PMVKits
                    ' A PMV kit is listed only when it has a Master whose model name is not blank.
                    If p.Master IsNot Nothing Then
                        If Not String.IsNullOrWhiteSpace(p.Master.ModelName) Then
                            AddComponentItemList(getString("D0020F0044"), p.Master.ModelName, p.Master.Description, GlobalModule.UnitPriceObjectKeys.FixedPMVKit, p.Master.Key, 1)
                        End If
                    End If
                Next
            End If
            'BallValve
            If tubingSystem.BallValves IsNot Nothing Then
                For Each v In tubingSystem.BallValves
                    ' Ball valves and end caps have no master record. Each instance is listed with
                    ' the same getString text as both model and type, 0 as kind and key, and
                    ' quantity 1, so three ball valves give three calls.
                    AddComponentItemList(getString("D0020F0044"), getString("D0001F0230"), getString("D0001F0230"), 0, 0, 1)
                Next
            End If
            'EndCap
            If tubingSystem.EndCaps IsNot Nothing Then
                For Each v In tubingSystem.EndCaps
                    AddComponentItemList(getString("D0020F0044"), getString("D0001F0503"), getString("D0001F0503"), 0, 0, 1)
                Next
            End If
            'ShutoffValve
            If tubingSystem.ShutoffValves IsNot Nothing Then
                For Each v In tubingSystem.ShutoffValves
                    ' A shutoff valve, its options and its leak detectors are listed only when the
                    ' valve has a Master with a non-blank model.
                    If v.Master IsNot Nothing Then
                        If Not String.IsNullOrWhiteSpace(v.Master.Model) Then
                            AddComponentItemList(getString("D0020F0044"), v.Master.Model, v.Master.Description, GlobalModule.UnitPriceObjectKeys.FixedShutoffValve, v.Master.Key, 1)
                            'INDOOR_OPTION
                            For Each item In v.Options
                                AddComponentItemList(getString("D0020F0044"), item.ModelNumber, item.Name, GlobalModule.UnitPriceObjectKeys.FixedIndoorUnit_Option, item.Key, 1)
                            Next
                            'LeakDetector
                            For Each item In v.LeakDetectors
                                AddComponentItemList(getString("D0020F0044"), item.ModelNumber, item.Name, GlobalModule.UnitPriceObjectKeys.FixedIndoorUnit_Option, item.Key, 1)
                            Next
                        End If
                    End If
                Next
            End If
        Next

        '### From Here 2017CAD ###
        '#####CentralControl#####
        For Each cc In CentralControl.GetReportControllerData(_document)
            ' Central controllers belong to the whole document, not to one tubing system. They are
            ' taken from CentralControl.GetReportControllerData after the system loop and listed
            ' once each.
            AddComponentItemList(getString("D0088F0007"), cc.ModelNumber, cc.Name, GlobalModule.UnitPriceObjectKeys.FixedCentralController, cc.Key, 1)
        Next
        '### To Here 2017CAD ###
    End Sub

End Class
