' Selects candidate outdoor models from the fixed master data, reads connection limits, builds the
' list of remote controllers a unit may take as a second remote, totals outdoor option counts, and
' computes pipe lengths from the outdoor units to an indoor unit. Capacity selection filters
' FixedDatas.OutdoorUnits against the system division and the requested model flags, and ranks the
' survivors with CalculateAutoSizeNextMinimumCapacity. The two farthest-length methods first find
' the main tube, marking it through IsMainTube, and then add GetOutdoorUnitConnectLength for each
' outdoor unit to lengths from Connection. Most queries read the system's own outdoor and indoor
' unit collections, OuConnectTubes, Tubes and the owning Document, and RefreshBranch switches
' ActiveFloor in turn before it refreshes each floor.
Imports C1.Win.C1FlexGrid
Imports System.Collections.Generic
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "データ操作"

    ''' <summary>
    ''' Returns outdoor models from the master data that can serve as the next step of automatic
    ''' sizing. The result is sorted by capacity code, then by cooling capacity, then by the
    ''' capacity each model must reach. The cycle and iuCoolCapacitySumStd parameters are not read
    ''' in the shown body. If this system already has two or more outdoor units, the first filter
    ''' term rejects every model, so the list is empty.
    ''' </summary>
    Public Function GetNextMinimumCapacity(ByVal secondRegion As SecondRegionKeys, _
        ByVal sdv As FixedSystemDivision, ByVal isCoolingOnly As Boolean, ByVal isColdRegionSpec As Boolean, _
        ByVal isHighEfficienty As Boolean, ByVal cycle As Integer, _
        ByVal autoSizeOptionKey As AutoSizeOptionKey, ByVal iuCoolCodeSum As Decimal, _
        ByVal iuCoolCapacitySumStd As Decimal, _
        ByVal iuHeatCapacitySumStd As Decimal, ByVal autoSizeRatio As Decimal, ByVal H2 As Decimal, _
        ByVal isAntiCorrosion As Boolean) As List(Of FixedOutdoorUnit)

        ' Filter terms, combined with And: at most one placed outdoor unit; MinCoolCapacity <=
        ' model capacity < MaxCoolCapacity; cooling-only requests keep only cooling-only models.
        ' Outside FarEast without a cold-region request only non-cold models pass, FarEast passes
        ' any model, and a cold-region request keeps cold models. In the last term the second
        ' alternative repeats the first one's efficiency match, so a model passes when its
        ' high-efficiency flag equals the request. Otherwise it passes only as a cold model on a
        ' cold request, and under CoolCodeComparison it also needs a required capacity of at least
        ' MaxCoolCapacity.
        Dim ret As List(Of FixedOutdoorUnit) = (From o As FixedOutdoorUnit In FixedDatas.OutdoorUnits _
             Where (Me.OutdoorUnits Is Nothing OrElse Me.OutdoorUnits.Count = 0 OrElse Me.OutdoorUnits.Count = 1) _
            And (sdv.MaxCoolCapacity > o.CoolCapacity) And (sdv.MinCoolCapacity <= o.CoolCapacity) _
            And ((isCoolingOnly AndAlso o.IsCoolingOnly) OrElse Not isCoolingOnly) _
            And (secondRegion <> SecondRegionKeys.FarEast AndAlso Not isColdRegionSpec AndAlso Not o.IsColdResionSpecmodel OrElse secondRegion = SecondRegionKeys.FarEast OrElse isColdRegionSpec AndAlso o.IsColdResionSpecmodel) _
            And (((Not isHighEfficienty AndAlso Not o.IsHighEfficienty OrElse isHighEfficienty AndAlso o.IsHighEfficienty)) OrElse ((Not isHighEfficienty AndAlso Not o.IsHighEfficienty OrElse isHighEfficienty AndAlso o.IsHighEfficienty) AndAlso sdv.MaxCoolCapacity > o.CoolCapacity AndAlso (Not autoSizeOptionKey = AutoSizeOptionKey.CoolCodeComparison OrElse Not (sdv.MaxCoolCapacity > CalculateAutoSizeNextMinimumCapacity(secondRegion, isHighEfficienty, o.CoolCapacity, o.HeatCapacity, iuCoolCodeSum, autoSizeRatio, H2, isAntiCorrosion)))) _
                        OrElse (isColdRegionSpec AndAlso o.IsColdResionSpecmodel AndAlso sdv.MaxCoolCapacity > o.CoolCapacity AndAlso (Not autoSizeOptionKey = AutoSizeOptionKey.CoolCodeComparison OrElse Not (sdv.MaxCoolCapacity > CalculateAutoSizeNextMinimumCapacity(secondRegion, isHighEfficienty, o.CoolCapacity, o.HeatCapacity, iuCoolCodeSum, autoSizeRatio, H2, isAntiCorrosion)))))).ToList

        ' The third sort key calls the calculation without isAntiCorrosion, so the optional False
        ' applies. The calculation does not read that flag, so the ranking is the same as in the
        ' filter.
        Return ret.OrderBy(Function(o) o.CapacityCode) _
            .ThenBy(Function(o) o.CoolCapacity) _
            .ThenBy(Function(o) CalculateAutoSizeNextMinimumCapacity(secondRegion, isHighEfficienty, o.CoolCapacity, o.HeatCapacity, iuCoolCodeSum, autoSizeRatio, H2)).ToList
    End Function

    ''' <summary>
    ''' The cooling capacity an outdoor model must reach for the indoor capacity code total at the
    ''' auto-size ratio (percent), never below the model's own cooling capacity. A ratio of 0
    ''' leaves the model's capacity.
    ''' </summary>
    Private Function CalculateAutoSizeNextMinimumCapacity(ByVal secondRegion As SecondRegionKeys, ByVal isHighEfficienty As Boolean,
        ByVal coolCapacity As Decimal, ByVal heatCapacity As Decimal, ByVal iuCoolCodeSum As Decimal, ByVal autoSizeRatio As Decimal,
        ByVal H2 As Decimal, Optional ByVal isAntiCorrosion As Boolean = False) As Decimal
        ' A zero ratio would make the division below fail, so the model's own capacity is returned
        ' unchanged.
        If autoSizeRatio = 0 Then Return coolCapacity
        ' Example: a code sum of 112 at a ratio of 80 gives 112 * 100 / 80 = 140. A model rated
        ' 125 then needs 140, while a model rated 160 keeps 160.
        Return Math.Max(coolCapacity, iuCoolCodeSum * 100D / autoSizeRatio)
    End Function

    ''' <summary>
    ''' このシステムの最大接続可能機数を返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MaxOutdoorUnits() As Integer
        ' Uses this system's own outdoor units as the items to scan.
        Return MaxOutdoorUnits(Me._outdoorUnits)
    End Function

    ''' <summary>
    ''' 指定した室外のコレクションにとって、このシステムの最大接続可能機数を返す
    ''' </summary>
    ''' <param name="items"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MaxOutdoorUnits(ByVal items As IEnumerable(Of OutdoorUnit)) As Integer
        ' The first unit in enumeration order whose master has a nonzero limit decides the result.
        ' Units without a master, or with a limit of 0, are passed over.
        Dim ret As Integer = 0

        For Each o As OutdoorUnit In items
            If o.Master IsNot Nothing AndAlso o.Master.MaxOutdoorUnits <> 0 Then
                ret = o.Master.MaxOutdoorUnits
                Exit For
            End If
        Next

        ' If no unit gives a limit, including an empty collection, the system division's limit is
        ' used. With no division either, the result stays 0.
        If ret = 0 AndAlso Me.SystemDivision IsNot Nothing Then
            ret = Me.SystemDivision.MaxOutdoorUnits
        End If

        Return ret
    End Function

    ''' <summary>
    ''' 室内機接続可能数
    ''' </summary>
    ''' <param name="items"></param>
    ''' <returns></returns>
    ''' <remarks>適用範囲　:このシステムとEx</remarks>
    Public Function MaxIndoorUnits(ByVal items As IEnumerable(Of OutdoorUnit)) As Integer
        ' Unlike MaxOutdoorUnits there is no fallback to the system division, so 0 means no unit
        ' master gives a nonzero indoor limit.
        Dim ret As Integer = 0

        For Each o As OutdoorUnit In items
            If o.Master IsNot Nothing AndAlso o.Master.MaxIndoorunits <> 0 Then
                ret = o.Master.MaxIndoorunits
                Exit For
            End If
        Next

        Return ret
    End Function


    ''' <summary>
    ''' 外部にリモコンを接続する場合、⑧　適用範囲　：このシステムとEx
    ''' あらかじめセットされているリモコンは除外したリストか？
    ''' </summary>
    ''' <param name="checkIU"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Get2ndRemoteList(ByVal checkIU As IndoorUnit) As Dictionary(Of String, FixedRemoteController)
        ' The function name serves as the result variable, and every early exit returns this
        ' dictionary keyed by ModelNumber. Callers therefore get an empty dictionary rather than
        ' Nothing.
        Get2ndRemoteList = New Dictionary(Of String, FixedRemoteController)
        Get2ndRemoteList.Clear()

        ' Without the unit, its master division or its master, no combination rules can be
        ' checked, so the result is empty.
        If checkIU Is Nothing Then
            Return Get2ndRemoteList
        End If
        If checkIU.MasterDivision Is Nothing Then
            Return Get2ndRemoteList
        End If
        If checkIU.Master Is Nothing Then
            Return Get2ndRemoteList
        End If

        Dim firstRemocon As FixedRemoteController = Nothing

        ' A follower unit takes its primary remote from the group's header unit. Every other unit
        ' uses its own first remote, if it has one.
        If checkIU.GroupControl = GroupControlStats.Follwer Then
            'フォロ-機なら単機で制御が始動機のリモコンを取得する。
            Dim indoorunitGroup As List(Of IndoorUnit) = _
            Document.IndoorUnitGroups.GetIndoorUnitList(checkIU.GroupName, CInt(GroupControlStats.Header))
            ' Only the first header found is used. If that header has no remote, firstRemocon
            ' stays Nothing and the list below comes back empty.
            For Each leaderIU As IndoorUnit In indoorunitGroup
                If leaderIU.GroupControl = GroupControlStats.Header Then
                    If leaderIU.RemoteControllers.Count < 1 Then '親機なしエラーなはず
                        Exit For
                    Else
                        firstRemocon = leaderIU.RemoteControllers(0)
                        Exit For
                    End If
                End If
            Next
        ElseIf checkIU.RemoteControllers.Count >= 1 Then
            firstRemocon = checkIU.RemoteControllers(0)
        End If

        ' The secondary choices depend on the primary remote's exclusion list, so no primary means
        ' no choices.
        If firstRemocon Is Nothing Then
            Return Get2ndRemoteList
        End If

        Dim myDivision As FixedIndoorUnitDivision = checkIU.MasterDivision
        Dim checkIUMaster As FixedIndoorUnit = checkIU.Master
        Dim systemProduct As ProductEnum = Me.Product
        Dim secondRegion As SecondRegionKeys = Document.Properties.SecondRegion
        Dim cycle As CycleKeys = Document.Properties.Cycle
        ' The unit master's bundled remote is offered first, unless it is the same object as the
        ' primary remote. The dictionary is still empty at this point, so this Add cannot hit a
        ' duplicate key.
        If checkIUMaster.IncludeRemoteController IsNot Nothing AndAlso firstRemocon IsNot checkIUMaster.IncludeRemoteController Then
            Get2ndRemoteList.Add(checkIUMaster.IncludeRemoteController.ModelNumber, checkIUMaster.IncludeRemoteController)
        End If

        ' A master remote is kept only if every check passes. It must combine with the product,
        ' region and cycle, and the primary remote must not exclude it. None of the unit's
        ' accessories may be on its exclusion list, and it must be allowed for this unit.
        For Each remoteController As FixedRemoteController In FixedDatas.RemoteControllers
            Dim ret As Boolean = remoteController.CheckCombined(systemProduct, secondRegion, cycle, False)
            If ret AndAlso firstRemocon.NotCombiRemocons.ContainsKey(remoteController.Key) Then
                ret = False
            End If

            If ret Then
                For Each o As FixedIndoorUnit_Option In checkIU.Accessories
                    If remoteController.NotCombiOptions.ContainsKey(o.Key) Then
                        ret = False
                        Exit For
                    End If
                Next

            End If

            If ret Then
                ' The allowed set is the unit master's list for this system division. When that
                ' list is empty, the master division's RemoteControllersNew list is used instead.
                If checkIUMaster.RemoteControllers(Me._systemDivision).Count > 0 Then
                    ret = checkIUMaster.RemoteControllers(Me._systemDivision).ContainsKey(remoteController.Key)
                Else
                    ret = myDivision.RemoteControllersNew.ContainsKey(remoteController.Key)

                End If
            End If


            ' The primary model may be chosen again as a second remote only when its Maxcount is
            ' not 1.
            If ret AndAlso remoteController.Key = firstRemocon.Key AndAlso firstRemocon.Maxcount = 1 Then '1次指定している２次は不可
                ret = False
            End If

            If ret Then
                ' Entries are keyed by ModelNumber and the first one added stays. A bundled remote
                ' added above is therefore not replaced by a catalogue entry with the same model
                ' number.
                If Not Get2ndRemoteList.ContainsKey(remoteController.ModelNumber) Then
                    Get2ndRemoteList.Add(remoteController.ModelNumber, remoteController)
                End If
            End If
        Next

        Return Get2ndRemoteList
    End Function

    Public Function IsAttachOUOption2(ByVal category As OuOptionCategory) As Boolean
        ' Only the first outdoor unit's Options are read. First throws on an empty collection, so
        ' the system needs at least one outdoor unit. Each Option2 maps option keys to selected
        ' counts.
        For Each opt As KeyValuePair(Of FixedOutdoorUnit_Option2, Dictionary(Of Integer, Integer)) In Me.OutdoorUnits.First.Options
            For Each option2Selected As KeyValuePair(Of Integer, Integer) In opt.Value
                Dim optio As FixedOutdoorUnit_Option = FixedDatas.OutdoorUnit_Options(option2Selected.Key)
                ' True as soon as any option of the category has a count of 1 or more. Keys whose
                ' lookup gives Nothing are skipped.
                If optio IsNot Nothing AndAlso optio.Category = category AndAlso option2Selected.Value >= 1 Then
                    Return True
                End If
            Next
        Next

        Return False
    End Function

    ''' <summary>
    ''' Gets the attach count of Option2 of the category.
    ''' </summary>
    ''' <param name="category">The category of Option2.</param>
    ''' <param name="pacSysPos">The system position of large PAC</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAttachOUOption2Count(ByVal category As OuOptionCategory, Optional ByVal pacSysPos As LargePACSysPos = LargePACSysPos.none) As Integer
        Dim totalValue As Integer = 0

        Dim units As OutdoorUnits = Me._outdoorUnits
        ' For a large PAC position, the units of that position are read instead of the system's
        ' own outdoor units.
        If pacSysPos <> LargePACSysPos.none Then
            units = Me._largePACUnits(pacSysPos).Units
        End If

        ' Only the first unit of the chosen set is read, and it must exist. Counts are summed
        ' across every Option2 entry. For example, counts of 1 and 2 in the same category give 3.
        For Each opt As KeyValuePair(Of FixedOutdoorUnit_Option2, Dictionary(Of Integer, Integer)) In units.First.Options
            For Each option2Selected As KeyValuePair(Of Integer, Integer) In opt.Value
                Dim optio As FixedOutdoorUnit_Option = FixedDatas.OutdoorUnit_Options(option2Selected.Key)
                If optio IsNot Nothing AndAlso optio.Category = category Then
                    totalValue += option2Selected.Value
                End If
            Next
        Next

        Return totalValue

    End Function

#End Region


    ''' <summary>
    ''' スマートカセットの室内機が含まれているか
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Function IsMixedSmartCassette() As Boolean
        ' Only the three standard series can report True. Every other system returns False without
        ' looking at its indoor units.
        If Not Me.IsSMMS_u_Standard AndAlso Not Me.IsSMMS_Infinity_Standard AndAlso Not Me.IsSHRM_Advance_Standard Then
            Return False
        End If
        Dim divisionKey As Integer = 0
        ' True when any indoor unit has a master division with key 8. Units without a master
        ' division are ignored.
        divisionKey = 8
        Return Me._indoorUnits.Where(Function(unit) unit.MasterDivision IsNot Nothing AndAlso unit.MasterDivision.Key = divisionKey).Any
    End Function

    ''' <summary>
    ''' ミニSMMSe(2ファン)でスマートカセットの室内機があるか
    ''' </summary>
    ''' <param name="heCount">該当する室内機の台数</param>
    ''' <returns><c>true</c> if [is any smart cassette _ mi ni2 fan] [the specified he count]; otherwise, <c>false</c>.</returns>
    Public Function IsAnySmartCassette_MiNi2Fan(Optional ByRef heCount As Integer = 0) As Boolean
        ' heCount is set only when a match is found. On False the caller's variable keeps whatever
        ' value it had before the call.
        If Me.IsMiNiSMMSe_2Fan Then
            Dim divisionKey As Integer = 9
            Dim smartCassettes As IEnumerable(Of IndoorUnit) = Me._indoorUnits.Where(Function(unit) unit.MasterDivision IsNot Nothing AndAlso unit.MasterDivision.Key = divisionKey)
            ' Matches indoor units whose master division key is 9. heCount receives the number of
            ' matches.
            If smartCassettes.Any Then
                heCount = smartCassettes.Count
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Gets the shutoff valve that is connected for tube.
    ''' </summary>
    ''' <param name="tb">The tb.</param>
    ''' <returns>ShutoffValve.</returns>
    Public Function GetTubeConnectedShutoffValve(ByVal tb As Tube) As ShutoffValve
        ' Only the first in-item of the tube is examined. TryCast gives Nothing when that item is
        ' not a ShutoffValve, and a tube with no in-items also gives Nothing.
        If 0 < tb.InItems.Count Then
            Return TryCast(tb.InItems(0), ShutoffValve)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' 単一接続システムのチェックキーを返す
    ''' </summary>
    ''' <param name="con1to1">1対1接続の場合</param>
    ''' <returns></returns>
    Public Function GetSingleConnectSystemCheckKey(Optional ByRef con1to1 As Boolean = False) As Integer
        ' Returns 0 in every case and leaves con1to1 unchanged. 0 is SystemCheckLeastKeys.None.
        Return 0
    End Function

    ''' <summary>
    ''' GetSingleConnectSystemCheckKey の戻り値: 0 はチェック対象外(呼び出し側は 0 以外を True として扱う)
    ''' </summary>
    Public Enum SystemCheckLeastKeys
        None = 0
    End Enum


    ''' <summary>
    ''' DX空調機を1対1で接続している場合
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Function IsAHU1on1Connect() As Boolean
        ' Exactly one indoor unit, and it must be a DX kit. Two or more units, or a unit that is
        ' not a DX kit, give False.
        If Me.IndoorUnits.Count = 1 AndAlso Me.IndoorUnits.ItemAt(0).IsDxKit Then '１台なら1対1接続
            ' Among single DX kit systems, only interface types TCC, TCTC and none count as a
            ' one-to-one connection.
            If Me.DxIfType = GlobalModule.DxIFType.TCC OrElse Me.DxIfType = GlobalModule.DxIFType.TCTC OrElse Me.DxIfType = GlobalModule.DxIFType.none Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' AutoRoomWithin710mofLD
    ''' </summary>
    ''' <param name="indoorUnit">The indoor unit.</param>
    ''' <param name="isTargetAll">if set to <c>true</c> [is target all].</param>
    Public Sub AutoRoomWithin710mofLD(indoorUnit As IndoorUnit, Optional isTargetAll As Boolean = True)
        ' Units outside group control, or with a room key of 0, are left as they are, since the
        ' list overload could never match them.
        If indoorUnit IsNot Nothing AndAlso indoorUnit.GroupControl <> GroupControlStats.none AndAlso indoorUnit.RoomKey <> 0 Then
            ' Loads the unit's group by GroupName, passing -1 as the second argument.
            Dim groupUnits As List(Of IndoorUnit) = Me.Document.IndoorUnitGroups.GetIndoorUnitList(indoorUnit.GroupName, -1)
            If groupUnits.Any Then
                ' With isTargetAll the whole group is re-evaluated. Otherwise only the given unit
                ' can get its flag set, though the whole group still serves as the source of leak
                ' detectors.
                If isTargetAll Then
                    Me.AutoRoomWithin710mofLD(groupUnits)
                Else
                    Me.AutoRoomWithin710mofLD(groupUnits, indoorUnit)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' リークディテクターを搭載した室内機から710mの範囲にある室内機に RoomWithin710mofLD をセットする
    ''' </summary>
    ''' <param name="indoorUnits">The indoor units.</param>
    ''' <param name="targetIdu">The target idu.</param>
    Public Sub AutoRoomWithin710mofLD(indoorUnits As List(Of IndoorUnit), Optional targetIdu As IndoorUnit = Nothing)
        ' Source units must have a leak detector, be under group control and have a nonzero room
        ' key. The Where is lazy, so the filter runs again on every Any call below.
        Dim hasLeakDetector_indoorUnits = indoorUnits.Where( _
        Function(item)
            If item.HasLeakDetector = False Then
                Return False
            End If
            If item.GroupControl = GroupControlStats.none Then
                Return False
            End If
            If item.RoomKey = 0 Then
                Return False
            End If
            Return True
        End Function)

        ' With no source units, no flag is touched. The method only ever sets RoomWithin710mofLD
        ' to True and never clears it.
        If hasLeakDetector_indoorUnits.Any Then
            'リーク検出ユニットに対して
            Dim targetIndoorUnits As List(Of IndoorUnit)
            ' When a single target is given, only that unit is checked. It does not need to belong
            ' to indoorUnits.
            If targetIdu IsNot Nothing Then
                targetIndoorUnits = New List(Of IndoorUnit)
                targetIndoorUnits.Add(targetIdu)
            Else
                '全IDuが対象の場合
                targetIndoorUnits = indoorUnits
            End If

            ' Targets that already have a leak detector, or are outside group control, are
            ' skipped. A target with room key 0 never matches, because every source has a nonzero
            ' key.
            For Each targetIndoorUnit As IndoorUnit In targetIndoorUnits
                'リークディテクター無し、集中コン制御がある
                If targetIndoorUnit.HasLeakDetector = False _
                    AndAlso targetIndoorUnit.GroupControl <> GroupControlStats.none Then

                    ' A target is flagged when any source unit passes isWithin710m for its room.
                    ' For example, a target in room 5 is flagged when a detector unit is also in
                    ' room 5.
                    If hasLeakDetector_indoorUnits.Any( _
                        Function(item2) isWithin710m(targetIndoorUnit.RoomKey, item2.RoomKey) _
                        ) Then
                        '710mの範囲にリークディテクターを搭載した室内機がある
                        targetIndoorUnit.RoomWithin710mofLD = True
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 2つの部屋が710mの範囲にあるか（部屋には位置を持たないため、同じ部屋の場合のみ）
    ''' </summary>
    Private Function isWithin710m(ByVal roomKey1 As Integer, ByVal roomKey2 As Integer) As Boolean
        ' Rooms carry no position, so two keys are within range only when they are equal.
        Return roomKey1 = roomKey2
    End Function

    ''' <summary>
    ''' Refreshes the result.
    ''' </summary>
    Public Sub RefreshResult()

    End Sub

    ''' <summary>
    ''' Gets the non tube and reducer list.
    ''' </summary>
    ''' <param name="item">The item.</param>
    ''' <param name="isInItem">if set to <c>true</c> [is in item].</param>
    ''' <returns>List(Of ISystemObject).</returns>
    Public Function GetNonTubeAndReducerList(ByVal item As ISystemObject, ByVal isInItem As Boolean) As List(Of ISystemObject)
        ' Walks in one direction only: InItems when isInItem is True, OutItems otherwise. Each
        ' Tube or Reducer is passed through recursively, and the first other object on each path
        ' is collected.
        Dim list As New List(Of ISystemObject)

        If isInItem Then
            For Each unitItem As ISystemObject In item.InItems
                ' Example: item -> Tube -> Reducer -> Branch adds only the Branch. If two paths
                ' reach the same object, it appears twice.
                If TypeOf unitItem Is Tube OrElse TypeOf unitItem Is Reducer Then
                    '配管と減径を除く
                    '再帰
                    list.AddRange(GetNonTubeAndReducerList(unitItem, isInItem))
                Else
                    list.Add(unitItem)
                End If
            Next
        Else
            For Each unitItem As ISystemObject In item.OutItems
                If TypeOf unitItem Is Tube OrElse TypeOf unitItem Is Reducer Then
                    '配管と減径を除く
                    '再帰
                    list.AddRange(GetNonTubeAndReducerList(unitItem, isInItem))
                Else
                    list.Add(unitItem)
                End If
            Next
        End If

        Return list
    End Function

    ''' <summary>
    ''' Gets the outdoor unit connect length.
    ''' </summary>
    ''' <param name="ou">The ou.</param>
    ''' <param name="isEquiv">if set to <c>true</c> [is equiv].</param>
    ''' <returns>Decimal.</returns>
    Public Function GetOutdoorUnitConnectLength(ByVal ou As OutdoorUnit, ByVal isEquiv As Boolean) As Decimal
        'OuConnectTubesの順番
        'OuConnectTubesの扱いについて：
        '・室外機台数2台の場合が1台目が近接、2台目が遠隔になってる
        '・2台より多い場合が逆になってる
        'こんな仕様で設計されているシステムなのでGlobalModule.IsNearestにはその考慮がされているがいじれないため
        'より複雑な計算に突入、Logic I don't care.
        If Me.SetOutdoorUnit Is Nothing Then
            ' Without a set outdoor unit there is nothing to measure, so the length is 0.
            Return 0
        End If

        Dim retLen As Decimal = 0

        ' The equivalent and real branches use the same tube layout. A system of n outdoor units
        ' (2 to 5) must have 2 * (n - 1) connecting tubes, otherwise the result is 0. Unit 0 uses
        ' only tube 0. Other units add their own tube to the shared tubes that follow the per-unit
        ' tubes.
        If isEquiv Then
            '機器相当長さ
            Select Case Me.OutdoorUnits.Count
                ' A unit not found in OutdoorUnits (IndexOf gives -1), or a single-unit system,
                ' matches no Case and gets 0.
                Case 2
                    If Me.OuConnectTubes.Count = 2 Then
                        Select Case Me.OutdoorUnits.IndexOf(ou)
                            Case 0
                                '近い方で接続
                                retLen = Me.OuConnectTubes.ItemAt(0).EquivalentLength
                            Case 1
                                '遠い方で接続
                                retLen = Me.OuConnectTubes.ItemAt(1).EquivalentLength
                        End Select
                    End If
                Case 3
                    If Me.OuConnectTubes.Count = 4 Then
                        Select Case Me.OutdoorUnits.IndexOf(ou)
                            Case 0
                                '近い方で接続
                                '親機・近→近
                                retLen = Me.OuConnectTubes.ItemAt(0).EquivalentLength
                            Case 1
                                '遠い方で接続
                                '親機・近→遠
                                retLen = Me.OuConnectTubes.ItemAt(1).EquivalentLength _
                                    + Me.OuConnectTubes.ItemAt(3).EquivalentLength
                            Case 2
                                '親機・遠→遠
                                retLen = Me.OuConnectTubes.ItemAt(2).EquivalentLength _
                                    + Me.OuConnectTubes.ItemAt(3).EquivalentLength
                        End Select
                    End If
                ' Example with four units and six tubes: unit 2 gets tube 2 + tube 4 + tube 5,
                ' while unit 1 gets only tube 1 + tube 4.
                Case 4
                    If Me.OuConnectTubes.Count = 6 Then
                        Select Case Me.OutdoorUnits.IndexOf(ou)
                            Case 0
                                retLen = Me.OuConnectTubes.ItemAt(0).EquivalentLength
                            Case 1
                                '親機・近→遠
                                retLen = Me.OuConnectTubes.ItemAt(1).EquivalentLength _
                                    + Me.OuConnectTubes.ItemAt(4).EquivalentLength
                            Case 2
                                '親機・遠→遠
                                retLen = Me.OuConnectTubes.ItemAt(2).EquivalentLength _
                                    + Me.OuConnectTubes.ItemAt(4).EquivalentLength _
                                    + Me.OuConnectTubes.ItemAt(5).EquivalentLength
                            Case 3
                                '親機・遠→遠
                                retLen = Me.OuConnectTubes.ItemAt(3).EquivalentLength _
                                    + Me.OuConnectTubes.ItemAt(4).EquivalentLength _
                                    + Me.OuConnectTubes.ItemAt(5).EquivalentLength
                        End Select
                    End If
                ' With five units and eight tubes, units 3 and 4 both add tubes 5, 6 and 7 to
                ' their own tube, while unit 2 adds only tubes 5 and 6.
                Case 5
                    If Me.OuConnectTubes.Count = 8 Then
                        Select Case Me.OutdoorUnits.IndexOf(ou)
                            Case 0
                                retLen = Me.OuConnectTubes.ItemAt(0).EquivalentLength
                            Case 1
                                '親機・近→遠
                                retLen = Me.OuConnectTubes.ItemAt(1).EquivalentLength _
                                    + Me.OuConnectTubes.ItemAt(5).EquivalentLength
                            Case 2
                                '親機・遠→遠
                                retLen = Me.OuConnectTubes.ItemAt(2).EquivalentLength _
                                    + Me.OuConnectTubes.ItemAt(5).EquivalentLength _
                                    + Me.OuConnectTubes.ItemAt(6).EquivalentLength
                            Case 3
                                '親機・遠→遠
                                retLen = Me.OuConnectTubes.ItemAt(3).EquivalentLength _
                                    + Me.OuConnectTubes.ItemAt(5).EquivalentLength _
                                    + Me.OuConnectTubes.ItemAt(6).EquivalentLength _
                                    + Me.OuConnectTubes.ItemAt(7).EquivalentLength
                            Case 4
                                '親機・遠→遠
                                retLen = Me.OuConnectTubes.ItemAt(4).EquivalentLength _
                                    + Me.OuConnectTubes.ItemAt(5).EquivalentLength _
                                    + Me.OuConnectTubes.ItemAt(6).EquivalentLength _
                                    + Me.OuConnectTubes.ItemAt(7).EquivalentLength
                        End Select
                    End If
            End Select

            Return retLen
        Else
            '実長
            Select Case Me.OutdoorUnits.Count
                ' Same index pattern as the equivalent-length branch, but using each tube's real
                ' Length and returning directly from each Case.
                Case 2
                    If Me.OuConnectTubes.Count = 2 Then
                        Select Case Me.OutdoorUnits.IndexOf(ou)
                            Case 0
                                '近い方で接続
                                Return Me.OuConnectTubes.ItemAt(0).Length
                            Case 1
                                '遠い方で接続
                                Return Me.OuConnectTubes.ItemAt(1).Length
                        End Select
                    End If
                Case 3
                    If Me.OuConnectTubes.Count = 4 Then
                        Select Case Me.OutdoorUnits.IndexOf(ou)
                            Case 0
                                '近い方で接続
                                Return Me.OuConnectTubes.ItemAt(0).Length
                            Case 1
                                '遠い方で接続
                                Return Me.OuConnectTubes.ItemAt(1).Length _
                                    + Me.OuConnectTubes.ItemAt(3).Length
                            Case 2
                                Return Me.OuConnectTubes.ItemAt(2).Length _
                                    + Me.OuConnectTubes.ItemAt(3).Length
                        End Select
                    End If
                Case 4
                    If Me.OuConnectTubes.Count = 6 Then
                        Select Case Me.OutdoorUnits.IndexOf(ou)
                            Case 0
                                Return Me.OuConnectTubes.ItemAt(0).Length
                            Case 1
                                Return Me.OuConnectTubes.ItemAt(1).Length _
                                    + Me.OuConnectTubes.ItemAt(4).Length
                            Case 2
                                Return Me.OuConnectTubes.ItemAt(2).Length _
                                    + Me.OuConnectTubes.ItemAt(4).Length _
                                    + Me.OuConnectTubes.ItemAt(5).Length
                            Case 3
                                Return Me.OuConnectTubes.ItemAt(3).Length _
                                    + Me.OuConnectTubes.ItemAt(4).Length _
                                    + Me.OuConnectTubes.ItemAt(5).Length
                        End Select
                    End If
                Case 5
                    If Me.OuConnectTubes.Count = 8 Then
                        Select Case Me.OutdoorUnits.IndexOf(ou)
                            Case 0
                                Return Me.OuConnectTubes.ItemAt(0).Length
                            Case 1
                                Return Me.OuConnectTubes.ItemAt(1).Length _
                                    + Me.OuConnectTubes.ItemAt(5).Length
                            Case 2
                                Return Me.OuConnectTubes.ItemAt(2).Length _
                                    + Me.OuConnectTubes.ItemAt(5).Length _
                                    + Me.OuConnectTubes.ItemAt(6).Length
                            Case 3
                                Return Me.OuConnectTubes.ItemAt(3).Length _
                                    + Me.OuConnectTubes.ItemAt(5).Length _
                                    + Me.OuConnectTubes.ItemAt(6).Length _
                                    + Me.OuConnectTubes.ItemAt(7).Length
                            Case 4
                                Return Me.OuConnectTubes.ItemAt(4).Length _
                                    + Me.OuConnectTubes.ItemAt(5).Length _
                                    + Me.OuConnectTubes.ItemAt(6).Length _
                                    + Me.OuConnectTubes.ItemAt(7).Length
                        End Select
                    End If
            End Select

            ' Reached when the unit count, the tube count or the unit's index matches no Case.
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Gets the index door unit farthest eqv length.
    ''' </summary>
    ''' <param name="iu">The iu.</param>
    ''' <returns>Decimal.</returns>
    Public Function GetIndoorUnitFarthestEqvLength(ByVal iu As IndoorUnit) As Decimal
        ' Finds the main tube: the first tube with no in-items, or whose first in-item is an
        ' outdoor unit or an outdoor-connecting branch. The match is marked IsMainTube = True, and
        ' flags on other tubes are not cleared.
        Dim mainTube As Tube = Nothing
        For Each tb As Tube In Me.Tubes
            If tb.InItems.Count = 0 Then
                tb.IsMainTube = True
                mainTube = tb

                Exit For
            End If

            ' A tube that starts from a branch not connected to the outdoor side is skipped at
            ' once. It never reaches the outdoor-unit test below.
            Dim item = tb.InItems.Item(0)
            If GetObjectType(item) = ObjectTypeKeys.分岐菅 Then
                If CType(item, Branch).IsOuConnect Then
                    tb.IsMainTube = True
                    mainTube = tb
                    Exit For
                Else
                    Continue For
                End If
            End If

            If GetObjectType(item) = ObjectTypeKeys.室外機 Then
                tb.IsMainTube = True
                mainTube = tb

                Exit For
            End If
        Next

        ' With no main tube, or no outdoor units, the result is 0.
        Dim retVal As Decimal = 0
        If mainTube IsNot Nothing Then
            ' For each outdoor unit, sums its connection length, the length from the indoor unit
            ' to the main tube, the main tube and the unit's connection length to the indoor unit.
            ' The largest total is kept.
            For Each ou As OutdoorUnit In Me.OutdoorUnits
                Dim sum As Decimal = 0
                '室外機接続部分
                sum = Me.GetOutdoorUnitConnectLength(ou, True)
                ' This term and the main tube length do not depend on the outdoor unit. Only the
                ' first and last terms change the maximum between units.
                Dim woLeng As Decimal = Connection.GetTopConnectedTubeLength(iu, mainTube, True, Nothing)

                Dim sec As Decimal = Connection.GetConnectEquivalentLength(False, iu, False, ou, Nothing)

                If sum + woLeng + mainTube.EquivalentLength + sec > retVal Then
                    retVal = sum + woLeng + mainTube.EquivalentLength + sec
                End If
            Next
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Gets the index door unit farthest real length.
    ''' </summary>
    ''' <param name="iu">The iu.</param>
    ''' <returns>Decimal.</returns>
    Public Function GetIndoorUnitFarthestRealLength(ByVal iu As IndoorUnit) As Decimal
        ' Same main-tube search as the equivalent-length method, with the same side effect on
        ' IsMainTube.
        Dim mainTube As Tube = Nothing
        For Each tb As Tube In Me.Tubes
            If tb.InItems.Count = 0 Then
                tb.IsMainTube = True
                mainTube = tb

                Exit For
            End If

            Dim item = tb.InItems.Item(0)
            If GetObjectType(item) = ObjectTypeKeys.分岐菅 Then
                If CType(item, Branch).IsOuConnect Then
                    tb.IsMainTube = True
                    mainTube = tb
                    Exit For
                Else
                    Continue For
                End If
            End If

            If GetObjectType(item) = ObjectTypeKeys.室外機 Then
                tb.IsMainTube = True
                mainTube = tb
                Exit For
            End If
        Next

        If mainTube Is Nothing Then
            Return 0
        End If

        ' Unlike the equivalent version, this takes the longest outdoor connection on its own and
        ' adds the other terms once. It has no per-unit connection term.
        Dim sum As Decimal = 0
        Dim main As Decimal = 0

        '室外機接続部分
        For Each ou As OutdoorUnit In Me.OutdoorUnits
            '室外機接続部分
            Dim outConn As Decimal = Me.GetOutdoorUnitConnectLength(ou, False)
            If sum < outConn Then
                sum = outConn
            End If
        Next

        ' Example: outdoor connections of 3 and 5 give 5; with 20 up to the main tube and a 10
        ' main tube, the result is 35.
        main = Connection.GetTopConnectedTubeLength(iu, mainTube, False, Nothing)
        '室内側分岐を無視する
        Return sum + main + mainTube.Length
    End Function
#Region "ingore"
    ''' <summary>
    ''' 分岐管を更新する
    ''' </summary>
    Public Sub RefreshBranch()
        ' No refresh happens without an image manager, in control-wiring or power-wiring input
        ' mode, or for LC, RAC or IMS systems.
        If Me.Document.ImageManager Is Nothing Then
            Exit Sub
        End If
        If Me.InputMode = InputModeTypes.操作配線 Then
            Exit Sub
        End If
        If Me.InputMode = InputModeTypes.電源配線 Then
            Exit Sub
        End If
        If Me.IsLC Then
            Exit Sub
        End If
        If Me.IsRAC Then
            Exit Sub
        End If
        If Me.IsIMS Then
            Exit Sub
        End If

        ' For a building with floors, each floor is made active in turn before
        ' RefreshBranchByFloor runs, and the previous active floor is restored afterwards. Other
        ' layouts refresh once on the current state.
        If Me.FloorStructure = FloorStructureKey.Building AndAlso Me.Floors.Any Then
            Dim oldflFlr As Floor = Me.ActiveFloor
            For Each f In Me.Floors
                Me.ActiveFloor = f
                RefreshBranchByFloor()
            Next
            Me.ActiveFloor = oldflFlr
        Else
            RefreshBranchByFloor()
        End If
    End Sub

#End Region

End Class
