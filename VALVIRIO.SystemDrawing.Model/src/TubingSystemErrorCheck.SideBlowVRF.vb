' Checks one system-check item at a time against a limit for side-blow VRF systems, with one
' handler per model variant (402 to 405), all built the same way. Each handler first lets
' SystemCheckByKey_SideBlow_ForHWM claim the item. It then reads the value stored under item key
' 1035 from the shared _results collection and works out whether any indoor unit is PMV-connected.
' From these it picks a limit for the given key, taken from the outdoor unit, from the LimitItem's
' Limit1 or Limit2, or from tubing-system helpers. A shared tail turns that limit into IsError as
' a maximum, a minimum or a negated minimum, then writes the item back into _results under its
' LimitItem.Order. The 402, 403 and 404 handlers have the same body, while 405 gives limits to a
' different set of length keys.
Partial Public Class TubingSystemErrorCheck

    ''' <summary>
    ''' Sets target.Limit for itemKey and then sets target.IsError, so target is both input (Value,
    ''' LimitItem, IsGreater, IsLimitMinus and any Limit it already carries) and output. Keys whose
    ''' Case has no statements keep whatever Limit target arrived with, and the final check still
    ''' runs on that Limit.
    ''' </summary>
    Private Sub SystemCheckByKey_Side_blow_VRF402(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)
        ' When the HWM handler returns True, nothing below runs, including the write-back into
        ' _results, so that handler alone decides the item's outcome.
        If SystemCheckByKey_SideBlow_ForHWM(target, itemKey) Then Return
        ' Stays 0 when no item with key 1035 is found, and that 0 is then what GetCapacityRatioMax
        ' receives for the capacity-ratio key.
        Dim cap_Ou As Decimal = 0
        Dim itm As SystemCheckList.CheckItem
        itm = New SystemCheckList.CheckItem
        Call _results.GetItemByItemKey(1034, itm)
        itm = New SystemCheckList.CheckItem
        ' GetItemByItemKey fills itm and returns True only on a match, so cap_Ou takes the found
        ' item's Value only in that case.
        If _results.GetItemByItemKey(1035, itm) Then
            cap_Ou = itm.Value
        End If

        ' First() throws InvalidOperationException when OutdoorUnits is empty, so this handler
        ' needs at least one outdoor unit to be present.
        Dim _masterOU As Integer = _tubingSystem.OutdoorUnits.First().Master.CapacityCode
        Dim _setOU As Integer = 0
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
            _setOU = _tubingSystem.SetOutdoorUnit.CapacityCode
        End If
        ' Becomes True as soon as one indoor unit has PMVConnect set, and Exit For stops at that
        ' first match. With no indoor units, or none connected, it stays False, and the non-PMV
        ' limits below apply.
        Dim coolOnly As Boolean = False
        For Each item In _tubingSystem.IndoorUnits
            If item.PMVConnect Then
                coolOnly = True
                Exit For
            End If
        Next
        ' In VB a Case ends where the next Case begins, so a key listed with no statements does
        ' not share the following key's code; it just leaves target.Limit as it was.
        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
            Case SystemCheckKeys.Iu_接続台数
                ' The allowed indoor unit count comes from getMaxIndoorCount with fixed arguments,
                ' and the unit label is set alongside it.
                target.Limit = getMaxIndoorCount(False, 0D)
                target.Unit = "Unit"
            Case SystemCheckKeys.Ou_馬力合計
            Case SystemCheckKeys.Ou_冷房合計_kW
            Case SystemCheckKeys.Ou_暖房合計_kW
            Case SystemCheckKeys.Iu_冷房定格合計_kW
            Case SystemCheckKeys.Iu_冷房補正合計_kW
            Case SystemCheckKeys.Iu_暖房定格合計_kW
            Case SystemCheckKeys.Iu_暖房補正合計_kW
            Case SystemCheckKeys.Iu_容量コード合計
            Case SystemCheckKeys.Ou_容量コード合計
            Case SystemCheckKeys.室内外容量比
                ' The ratio is checked in one direction only. Below the minimum, the limit becomes
                ' that minimum and IsGreater makes it a lower bound; otherwise the maximum from
                ' GetCapacityRatioMax is an upper bound. For example, with min 0.5 and Value 0.4,
                ' Limit is 0.5 and IsError becomes True. With Value 1.2 and a maximum of 1.3,
                ' IsError is False.
                Dim min As Double = _tubingSystem.GetCapacityRatioMin(Nothing, False)
                If target.Value < min Then
                    target.Limit = min
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, cap_Ou, False)
                End If
            Case SystemCheckKeys.液管総延長_実長
                ' Without PMV units the liquid-pipe total uses Limit1; with any PMV unit it uses
                ' Limit2.
                If Not coolOnly Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.最遠配管長_実長
                ' The outdoor master's MaxRealLength is the default, and SetOutdoorUnit's value
                ' replaces it when a set unit exists; PMV systems use Limit2 instead.
                If Not coolOnly Then
                    target.Limit = _tubingSystem.OutdoorUnits.First().Master.MaxRealLength
                    If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.最遠配管長_相当長
                ' Same choice as the real length above, but with MaxEquivalentLength, again
                ' letting SetOutdoorUnit override the master.
                If Not coolOnly Then
                    target.Limit = _tubingSystem.OutdoorUnits.First().Master.MaxEquivalentLength
                    If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.第一分岐後の最遠実長
                ' The test is written the other way round here, but the mapping matches the other
                ' keys: Limit2 with PMV units, Limit1 without.
                If coolOnly Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.第一分岐後の最遠相当長Li
            Case SystemCheckKeys.室外機間の最遠相当長LO
            Case SystemCheckKeys.メイン配管最大実長
                ' Main-pipe real length follows the same Limit1/Limit2 split on coolOnly.
                If Not coolOnly Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.メイン配管最大相当長
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                ' This limit is Limit1 whether or not PMV units are present.
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.TU間長さl1_実長
            Case SystemCheckKeys.TU間長さl10_実長
            Case SystemCheckKeys.座標補正用距離_y1
            Case SystemCheckKeys.座標補正用距離_x1
            ' The height-difference keys that have a body take Limit1 directly. Whether a value
            ' below the outdoor unit is compared as a negative number depends on the item's
            ' IsLimitMinus in the tail.
            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou_Iu間落差_H1
            Case SystemCheckKeys.Iu間落差_H2
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou間落差_H3
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
            Case SystemCheckKeys.限界濃度
                ' The limit density comes from the owning document's properties for the
                ' refrigerant type held in _refrigerantType.
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)
            Case SystemCheckKeys.追加冷媒量
            Case SystemCheckKeys.冷媒量合計
                ' Total refrigerant is capped by the master's LimitRefregarant, replaced by
                ' SetOutdoorUnit's when one is set.
                target.Limit = _tubingSystem.OutdoorUnits.First().Master.LimitRefregarant
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
                End If
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
            Case SystemCheckKeys.PMV_Iu最大実長
                ' Without PMV units this key gets no new limit, so any Limit already on target is
                ' still checked below.
                If coolOnly Then
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.PMV_Iu最小実長
                If coolOnly Then
                    ' Limit1 passes through GetValueWithRule before use, and IsGreater makes it a
                    ' minimum, so a value shorter than the limit is an error.
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If
            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1
            Case SystemCheckKeys.TU間最大長L1_ALL外調機用
            Case SystemCheckKeys.TU間最大長L2_ALL外調機用
            Case SystemCheckKeys.TU間最大長L3_ALL外調機用
            Case SystemCheckKeys.TU間最大長L4_ALL外調機用
            Case Else
        End Select

        ' A zero limit means no check, and IsError keeps the value it had on entry. IsLimitMinus
        ' negates the limit and flags values below it: with Limit 40, a Value of -45 is an error
        ' and -30 is not. IsGreater flags values below the limit, and otherwise values above it
        ' are errors.
        If target.Limit <> 0 Then
            ' Converting to Decimal here means the Double ratio limits are compared as Decimal as
            ' well.
            Dim chk_limit As Decimal = target.Limit
            If target.IsLimitMinus Then
                chk_limit = chk_limit * -1
                target.IsError = (target.Value < chk_limit)
            ElseIf target.IsGreater Then
                target.IsError = (target.Value < chk_limit)
            Else
                target.IsError = (target.Value > chk_limit)
            End If
        End If

        ' The item is stored under LimitItem.Order only when that key already exists; an item with
        ' a new order number is never added to _results.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results(target.LimitItem.Order) = target
        End If
    End Sub
    ''' <summary>
    ''' Same steps and key-to-limit rules as the 402 handler; a change to one variant's limits has
    ''' to be copied to each handler that should share it.
    ''' </summary>
    Private Sub SystemCheckByKey_Side_blow_VRF403(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)
        ' A True result from the HWM handler ends this call before any limit, error flag or
        ' write-back is set.
        If SystemCheckByKey_SideBlow_ForHWM(target, itemKey) Then Return
        Dim cap_Ou As Decimal = 0
        Dim itm As SystemCheckList.CheckItem
        itm = New SystemCheckList.CheckItem
        Call _results.GetItemByItemKey(1034, itm)
        itm = New SystemCheckList.CheckItem
        ' cap_Ou is only set on a match, so a missing key-1035 item leaves the ratio maximum
        ' computed with 0.
        If _results.GetItemByItemKey(1035, itm) Then
            cap_Ou = itm.Value
        End If

        ' Needs a non-empty OutdoorUnits, because First() throws otherwise.
        Dim _masterOU As Integer = _tubingSystem.OutdoorUnits.First().Master.CapacityCode
        Dim _setOU As Integer = 0
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
            _setOU = _tubingSystem.SetOutdoorUnit.CapacityCode
        End If
        Dim coolOnly As Boolean = False
        ' A single PMV-connected indoor unit is enough to switch every length key below to its PMV
        ' limit.
        For Each item In _tubingSystem.IndoorUnits
            If item.PMVConnect Then
                coolOnly = True
                Exit For
            End If
        Next
        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
            Case SystemCheckKeys.Iu_接続台数
                target.Limit = getMaxIndoorCount(False, 0D)
                target.Unit = "Unit"
            Case SystemCheckKeys.Ou_馬力合計
            Case SystemCheckKeys.Ou_冷房合計_kW
            Case SystemCheckKeys.Ou_暖房合計_kW
            Case SystemCheckKeys.Iu_冷房定格合計_kW
            Case SystemCheckKeys.Iu_冷房補正合計_kW
            Case SystemCheckKeys.Iu_暖房定格合計_kW
            Case SystemCheckKeys.Iu_暖房補正合計_kW
            Case SystemCheckKeys.Iu_容量コード合計
            Case SystemCheckKeys.Ou_容量コード合計
            Case SystemCheckKeys.室内外容量比
                ' Below the minimum the ratio is checked as a lower bound; otherwise the upper
                ' bound from GetCapacityRatioMax applies.
                Dim min As Double = _tubingSystem.GetCapacityRatioMin(Nothing, False)
                If target.Value < min Then
                    target.Limit = min
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, cap_Ou, False)
                End If
            Case SystemCheckKeys.液管総延長_実長
                If Not coolOnly Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.最遠配管長_実長
                If Not coolOnly Then
                    ' The set outdoor unit, when present, overrides the master's maximum real
                    ' length.
                    target.Limit = _tubingSystem.OutdoorUnits.First().Master.MaxRealLength
                    If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.最遠配管長_相当長
                If Not coolOnly Then
                    target.Limit = _tubingSystem.OutdoorUnits.First().Master.MaxEquivalentLength
                    If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.第一分岐後の最遠実長
                If coolOnly Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.第一分岐後の最遠相当長Li
            Case SystemCheckKeys.室外機間の最遠相当長LO
            Case SystemCheckKeys.メイン配管最大実長
                If Not coolOnly Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.メイン配管最大相当長
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.TU間長さl1_実長
            Case SystemCheckKeys.TU間長さl10_実長
            Case SystemCheckKeys.座標補正用距離_y1
            Case SystemCheckKeys.座標補正用距離_x1
            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou_Iu間落差_H1
            Case SystemCheckKeys.Iu間落差_H2
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou間落差_H3
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
            Case SystemCheckKeys.限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)
            Case SystemCheckKeys.追加冷媒量
            Case SystemCheckKeys.冷媒量合計
                target.Limit = _tubingSystem.OutdoorUnits.First().Master.LimitRefregarant
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
                End If
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
            Case SystemCheckKeys.PMV_Iu最大実長
                If coolOnly Then
                    target.Limit = target.LimitItem.Limit1
                End If
            ' This applies only to PMV systems; elsewhere the incoming Limit is kept, and
            ' IsGreater keeps its incoming value.
            Case SystemCheckKeys.PMV_Iu最小実長
                If coolOnly Then
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If
            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1
            Case SystemCheckKeys.TU間最大長L1_ALL外調機用
            Case SystemCheckKeys.TU間最大長L2_ALL外調機用
            Case SystemCheckKeys.TU間最大長L3_ALL外調機用
            Case SystemCheckKeys.TU間最大長L4_ALL外調機用
            Case Else
        End Select

        ' Zero skips evaluation, so IsError is left unchanged. A nonzero limit is compared as a
        ' negated minimum, a minimum or a maximum, in that order of precedence.
        If target.Limit <> 0 Then
            Dim chk_limit As Decimal = target.Limit
            If target.IsLimitMinus Then
                chk_limit = chk_limit * -1
                target.IsError = (target.Value < chk_limit)
            ElseIf target.IsGreater Then
                target.IsError = (target.Value < chk_limit)
            Else
                target.IsError = (target.Value > chk_limit)
            End If
        End If

        ' The write-back only replaces an existing entry, keyed by LimitItem.Order.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results(target.LimitItem.Order) = target
        End If
    End Sub
    ''' <summary>
    ''' Identical in behaviour to the 402 and 403 handlers, including which keys receive a limit and
    ''' how coolOnly chooses between Limit1 and Limit2.
    ''' </summary>
    Private Sub SystemCheckByKey_Side_blow_VRF404(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)
        ' Items claimed by the HWM handler skip every step below.
        If SystemCheckByKey_SideBlow_ForHWM(target, itemKey) Then Return
        Dim cap_Ou As Decimal = 0
        Dim itm As SystemCheckList.CheckItem
        itm = New SystemCheckList.CheckItem
        Call _results.GetItemByItemKey(1034, itm)
        itm = New SystemCheckList.CheckItem
        ' Only a found item changes cap_Ou from its default of 0.
        If _results.GetItemByItemKey(1035, itm) Then
            cap_Ou = itm.Value
        End If

        Dim _masterOU As Integer = _tubingSystem.OutdoorUnits.First().Master.CapacityCode
        Dim _setOU As Integer = 0
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
            _setOU = _tubingSystem.SetOutdoorUnit.CapacityCode
        End If
        Dim coolOnly As Boolean = False
        ' With an empty IndoorUnits the loop body never runs, and coolOnly stays False.
        For Each item In _tubingSystem.IndoorUnits
            If item.PMVConnect Then
                coolOnly = True
                Exit For
            End If
        Next
        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
            Case SystemCheckKeys.Iu_接続台数
                target.Limit = getMaxIndoorCount(False, 0D)
                target.Unit = "Unit"
            Case SystemCheckKeys.Ou_馬力合計
            Case SystemCheckKeys.Ou_冷房合計_kW
            Case SystemCheckKeys.Ou_暖房合計_kW
            Case SystemCheckKeys.Iu_冷房定格合計_kW
            Case SystemCheckKeys.Iu_冷房補正合計_kW
            Case SystemCheckKeys.Iu_暖房定格合計_kW
            Case SystemCheckKeys.Iu_暖房補正合計_kW
            Case SystemCheckKeys.Iu_容量コード合計
            Case SystemCheckKeys.Ou_容量コード合計
            Case SystemCheckKeys.室内外容量比
                ' The minimum is fetched first and decides the direction of the check. Example:
                ' min 0.5, Value 0.6 and a maximum of 0.55 give Limit 0.55, and IsError is True.
                Dim min As Double = _tubingSystem.GetCapacityRatioMin(Nothing, False)
                If target.Value < min Then
                    target.Limit = min
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, cap_Ou, False)
                End If
            Case SystemCheckKeys.液管総延長_実長
                If Not coolOnly Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.最遠配管長_実長
                If Not coolOnly Then
                    ' This reads the master of the first outdoor unit, and SetOutdoorUnit takes
                    ' precedence when it is set.
                    target.Limit = _tubingSystem.OutdoorUnits.First().Master.MaxRealLength
                    If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.最遠配管長_相当長
                If Not coolOnly Then
                    target.Limit = _tubingSystem.OutdoorUnits.First().Master.MaxEquivalentLength
                    If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.第一分岐後の最遠実長
                If coolOnly Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.第一分岐後の最遠相当長Li
            Case SystemCheckKeys.室外機間の最遠相当長LO
            Case SystemCheckKeys.メイン配管最大実長
                If Not coolOnly Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.メイン配管最大相当長
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.TU間長さl1_実長
            Case SystemCheckKeys.TU間長さl10_実長
            Case SystemCheckKeys.座標補正用距離_y1
            Case SystemCheckKeys.座標補正用距離_x1
            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou_Iu間落差_H1
            Case SystemCheckKeys.Iu間落差_H2
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou間落差_H3
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
            Case SystemCheckKeys.限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)
            Case SystemCheckKeys.追加冷媒量
            Case SystemCheckKeys.冷媒量合計
                ' Refrigerant limit again prefers SetOutdoorUnit over the first unit's master.
                target.Limit = _tubingSystem.OutdoorUnits.First().Master.LimitRefregarant
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
                End If
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
            Case SystemCheckKeys.PMV_Iu最大実長
                If coolOnly Then
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.PMV_Iu最小実長
                If coolOnly Then
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If
            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1
            Case SystemCheckKeys.TU間最大長L1_ALL外調機用
            Case SystemCheckKeys.TU間最大長L2_ALL外調機用
            Case SystemCheckKeys.TU間最大長L3_ALL外調機用
            Case SystemCheckKeys.TU間最大長L4_ALL外調機用
            Case Else
        End Select

        ' IsLimitMinus is tested before IsGreater, so an item with both set is checked against the
        ' negated limit.
        If target.Limit <> 0 Then
            Dim chk_limit As Decimal = target.Limit
            If target.IsLimitMinus Then
                chk_limit = chk_limit * -1
                target.IsError = (target.Value < chk_limit)
            ElseIf target.IsGreater Then
                target.IsError = (target.Value < chk_limit)
            Else
                target.IsError = (target.Value > chk_limit)
            End If
        End If

        ' Existing entries only: the store is never extended here.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results(target.LimitItem.Order) = target
        End If
    End Sub
    ''' <summary>
    ''' Follows the 402 pattern but assigns limits to a different set of keys. Here the first-branch
    ''' equivalent length (Li) and the main-pipe equivalent length get the Limit1/Limit2 split,
    ''' while the first-branch real length and the main-pipe real length have empty Cases and keep
    ''' their incoming Limit.
    ''' </summary>
    Private Sub SystemCheckByKey_Side_blow_VRF405(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)
        ' Returning early here leaves target and _results as the HWM handler left them.
        If SystemCheckByKey_SideBlow_ForHWM(target, itemKey) Then Return
        Dim cap_Ou As Decimal = 0
        Dim itm As SystemCheckList.CheckItem
        itm = New SystemCheckList.CheckItem
        Call _results.GetItemByItemKey(1034, itm)
        itm = New SystemCheckList.CheckItem
        ' cap_Ou comes from the key-1035 item when present, and otherwise stays 0.
        If _results.GetItemByItemKey(1035, itm) Then
            cap_Ou = itm.Value
        End If

        Dim _masterOU As Integer = _tubingSystem.OutdoorUnits.First().Master.CapacityCode
        Dim _setOU As Integer = 0
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
            _setOU = _tubingSystem.SetOutdoorUnit.CapacityCode
        End If
        Dim coolOnly As Boolean = False
        ' The first PMV-connected indoor unit sets coolOnly and ends the scan.
        For Each item In _tubingSystem.IndoorUnits
            If item.PMVConnect Then
                coolOnly = True
                Exit For
            End If
        Next
        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
            Case SystemCheckKeys.Iu_接続台数
                target.Limit = getMaxIndoorCount(False, 0D)
                target.Unit = "Unit"
            Case SystemCheckKeys.Ou_馬力合計
            Case SystemCheckKeys.Ou_冷房合計_kW
            Case SystemCheckKeys.Ou_暖房合計_kW
            Case SystemCheckKeys.Iu_冷房定格合計_kW
            Case SystemCheckKeys.Iu_冷房補正合計_kW
            Case SystemCheckKeys.Iu_暖房定格合計_kW
            Case SystemCheckKeys.Iu_暖房補正合計_kW
            Case SystemCheckKeys.Iu_容量コード合計
            Case SystemCheckKeys.Ou_容量コード合計
            Case SystemCheckKeys.室内外容量比
                ' A ratio under the minimum is flagged against that minimum. Any other ratio is
                ' checked against the maximum derived with cap_Ou.
                Dim min As Double = _tubingSystem.GetCapacityRatioMin(Nothing, False)
                If target.Value < min Then
                    target.Limit = min
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, cap_Ou, False)
                End If
            Case SystemCheckKeys.液管総延長_実長
                If Not coolOnly Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.最遠配管長_実長
                If Not coolOnly Then
                    target.Limit = _tubingSystem.OutdoorUnits.First().Master.MaxRealLength
                    If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.最遠配管長_相当長
                If Not coolOnly Then
                    target.Limit = _tubingSystem.OutdoorUnits.First().Master.MaxEquivalentLength
                    If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            ' This Case is empty, and VB does not fall through to the next Case, so the
            ' first-branch real length keeps its incoming Limit in this variant.
            Case SystemCheckKeys.第一分岐後の最遠実長
            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                ' Only the Li equivalent length receives a limit in this pair: Limit1 without PMV
                ' units and Limit2 with them.
                If Not coolOnly Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.室外機間の最遠相当長LO
            ' Empty as well, so unlike the other handlers the main-pipe real length gets no limit
            ' here.
            Case SystemCheckKeys.メイン配管最大実長
            Case SystemCheckKeys.メイン配管最大相当長
                ' The main-pipe equivalent length takes the coolOnly-based Limit1/Limit2 choice in
                ' this variant.
                If Not coolOnly Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.TU間長さl1_実長
            Case SystemCheckKeys.TU間長さl10_実長
            Case SystemCheckKeys.座標補正用距離_y1
            Case SystemCheckKeys.座標補正用距離_x1
            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou_Iu間落差_H1
            Case SystemCheckKeys.Iu間落差_H2
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou間落差_H3
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
            Case SystemCheckKeys.限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)
            Case SystemCheckKeys.追加冷媒量
            Case SystemCheckKeys.冷媒量合計
                target.Limit = _tubingSystem.OutdoorUnits.First().Master.LimitRefregarant
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
                End If
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
            Case SystemCheckKeys.PMV_Iu最大実長
                If coolOnly Then
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.PMV_Iu最小実長
                If coolOnly Then
                    ' As in the other handlers, the PMV minimum length applies only when coolOnly
                    ' is True.
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If
            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1
            Case SystemCheckKeys.TU間最大長L1_ALL外調機用
            Case SystemCheckKeys.TU間最大長L2_ALL外調機用
            Case SystemCheckKeys.TU間最大長L3_ALL外調機用
            Case SystemCheckKeys.TU間最大長L4_ALL外調機用
            Case Else
        End Select

        ' Same evaluation as the other variants: skipped when the limit is 0, and a negated
        ' minimum, a minimum or a maximum otherwise.
        If target.Limit <> 0 Then
            Dim chk_limit As Decimal = target.Limit
            If target.IsLimitMinus Then
                chk_limit = chk_limit * -1
                target.IsError = (target.Value < chk_limit)
            ElseIf target.IsGreater Then
                target.IsError = (target.Value < chk_limit)
            Else
                target.IsError = (target.Value > chk_limit)
            End If
        End If

        ' target replaces the stored entry only when its order key is already in _results.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results(target.LimitItem.Order) = target
        End If
    End Sub
End Class
