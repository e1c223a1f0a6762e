' Judges one system check item against its limit, in four variant methods that differ in which
' keys they handle and where each key's limit comes from. Each method reads totals that earlier
' checks already stored in _results and gets the outdoor master from _tubingSystem. Three of them
' also note whether any indoor unit has PMVConnect set. Each then picks a Limit for the item's
' key, setting IsGreater when that limit is a minimum, and a shared comparison sets IsError. The
' updated item is written back to _results under LimitItem.Order only if that order is still
' present, so an entry removed during the Select is not restored.
Partial Public Class TubingSystemErrorCheck


#Region "fields"

#End Region

#Region "method"

#Region "固定機種　チェック"

    ''' <summary>
    ''' Sets the limit for one check item and judges it. Most length keys use LimitItem.Limit1
    ''' without PMV and Limit2 with PMV; 最遠配管長 keys use the outdoor master's lengths instead of
    ''' Limit1. target is passed ByRef, so the caller's variable sees the new Limit, IsGreater and
    ''' IsError.
    ''' </summary>
    Private Sub SystemCheckByKey_MiNi_SMMS_502(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)
        Dim iuTotalCooling As Decimal = 0
        Dim ouItem As New SystemCheckList.CheckItem
        Dim syukeiTotalCooling As Decimal = 0

        Dim tempItem As New SystemCheckList.CheckItem
        ' Reads a total that must already be in _results; if the key is absent the value stays 0.
        ' The same tempItem is reused for the next lookup.
        If (_results.GetItemByItemKey(SystemCheckKeys.Iu_冷房補正合計_kW, tempItem) = True) Then
            iuTotalCooling = tempItem.Value
        End If
        ' This total is passed to GetCapacityRatioMax, so the item holding it must be computed
        ' before this check; otherwise a total of 0 is passed.
        If (_results.GetItemByItemKey(SystemCheckKeys.集計機器の冷房補正kWの合計, tempItem) = True) Then
            syukeiTotalCooling = tempItem.Value
        End If
        Dim ouMaster As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster
        ' Without an outdoor master, the method returns before any limit is set or written back,
        ' so _results keeps whatever entry it already had for this order.
        If ouMaster Is Nothing Then Exit Sub
        Dim ouCapacityCode As Integer = ouMaster.CapacityCode


        ''PMV一台でもあったらtrue
        Dim PMVUnit As Boolean = False
        ' Stops at the first indoor unit with PMVConnect; an empty IndoorUnits collection leaves
        ' PMVUnit False.
        For Each iu In _tubingSystem.IndoorUnits
            If iu.PMVConnect = True Then
                PMVUnit = True
                Exit For
            End If
        Next

        Select Case itemKey
            Case SystemCheckKeys.Ou_台数 ''台数（接続可への表記変更）
                target.Unit = "Unit"

            Case SystemCheckKeys.Iu_接続台数 ''台数（接続可への表記変更）ユニット数
                ' Upper bound on the indoor unit count, taken from getMaxIndoorCount with False
                ' and zero as arguments.
                target.Limit = getMaxIndoorCount(False, 0D)
                target.Unit = "Unit"

            Case SystemCheckKeys.室内外容量比 ''室内外容量比

                Dim minCapacityRatio As Double = _tubingSystem.GetCapacityRatioMin()

                ' Chooses one side of the range. Below the minimum, the minimum becomes the limit
                ' and IsGreater makes the comparison a lower-bound test. Otherwise the maximum
                ' applies. For example, with a minimum of 50 and a value of 45, Limit becomes 50
                ' and the check fails.
                If Convert.ToDouble(target.Value) < minCapacityRatio Then
                    target.Limit = minCapacityRatio
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, syukeiTotalCooling)
                End If

            Case SystemCheckKeys.液管総延長_実長 ''実長チェック

                If PMVUnit = False Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If

            ' Without PMV, the outdoor master's own real-length maximum replaces LimitItem.Limit1
            ' for this key.
            Case SystemCheckKeys.最遠配管長_実長 ''実長チェック
                If PMVUnit = False Then
                    target.Limit = ouMaster.MaxRealLength
                Else
                    target.Limit = target.LimitItem.Limit2
                End If

            Case SystemCheckKeys.最遠配管長_相当長 ''相当長チェック
                If PMVUnit = False Then
                    target.Limit = ouMaster.MaxEquivalentLength
                Else
                    target.Limit = target.LimitItem.Limit2
                End If

            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                If PMVUnit = False Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If

            Case SystemCheckKeys.メイン配管最大相当長
                If PMVUnit = False Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2

                End If
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Iu間落差_H2
                target.Limit = target.LimitItem.Limit1
            ' The limit depends on the document-wide properties and on _refrigerantType.
            Case SystemCheckKeys.限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)

            Case SystemCheckKeys.冷媒量合計
                target.Limit = ouMaster.LimitRefregarant

            ' Without PMV, Limit is left as it arrived, so this item is only judged if it already
            ' carried a nonzero limit.
            Case SystemCheckKeys.PMV_Iu最大実長
                If PMVUnit = True Then
                    target.Limit = target.LimitItem.Limit1
                End If

            Case SystemCheckKeys.PMV_Iu最小実長
                If PMVUnit = True Then
                    ' The minimum is passed through GetValueWithRule rather than taken directly
                    ' from Limit1.
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If


        End Select
        ' A zero Limit means no check: IsError keeps its previous value. Ou_台数, for example, only
        ' sets Unit here.
        If target.Limit <> 0 Then
            Dim limit As Decimal = target.Limit
            ' IsLimitMinus turns the limit into a negative floor. For example, a Limit of 40
            ' becomes -40, and a Value of -45 is an error.
            If target.IsLimitMinus Then
                limit = limit * -1
                target.IsError = target.Value < limit
            Else
                ' IsGreater treats the limit as a minimum (a Value of 48 against 50 fails).
                ' Otherwise it is a maximum (55 against 50 fails). A Value equal to the limit
                ' passes both ways.
                If target.IsGreater Then
                    target.IsError = target.Value < limit
                Else
                    target.IsError = target.Value > limit
                End If
            End If
        End If
        ' Only replaces an existing entry and never adds one, so the item must already be
        ' registered under its LimitItem.Order.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results.Item(target.LimitItem.Order) = target
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the 502 variant, with these differences. The indoor count limit comes from the
    ''' outdoor master's MaxIndoorunits. The Iu_冷房補正合計_kW total is not read. メイン配管最大実長 is checked
    ''' instead of メイン配管最大相当長.
    ''' </summary>
    Private Sub SystemCheckByKey_MiNiSMMS_R32_503(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)
        Dim iuTotalCooling As Decimal = 0
        Dim ouItem As New SystemCheckList.CheckItem
        Dim syukeiTotalCooling As Decimal = 0

        Dim tempItem As New SystemCheckList.CheckItem
        If (_results.GetItemByItemKey(SystemCheckKeys.集計機器の冷房補正kWの合計, tempItem) = True) Then
            syukeiTotalCooling = tempItem.Value
        End If
        Dim ouMaster As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster
        If ouMaster Is Nothing Then Exit Sub
        Dim ouCapacityCode As Integer = ouMaster.CapacityCode


        ''PMV一台でもあったらtrue
        Dim PMVUnit As Boolean = False
        For Each iu In _tubingSystem.IndoorUnits
            If iu.PMVConnect = True Then
                PMVUnit = True
                Exit For
            End If
        Next

        Select Case itemKey
            Case SystemCheckKeys.Ou_台数 ''台数（接続可への表記変更）
                target.Unit = "Unit"

            Case SystemCheckKeys.Iu_接続台数 ''台数（接続可への表記変更）ユニット数
                ' The maximum comes straight from the outdoor master, not from getMaxIndoorCount.
                target.Limit = ouMaster.MaxIndoorunits
                target.Unit = "Unit"

            Case SystemCheckKeys.室内外容量比 ''室内外容量比

                Dim minCapacityRatio As Double = _tubingSystem.GetCapacityRatioMin()

                If Convert.ToDouble(target.Value) < minCapacityRatio Then
                    target.Limit = minCapacityRatio
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, syukeiTotalCooling)
                End If

            Case SystemCheckKeys.液管総延長_実長 ''実長チェック

                If PMVUnit = False Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If

            Case SystemCheckKeys.最遠配管長_実長 ''実長チェック
                If PMVUnit = False Then
                    target.Limit = ouMaster.MaxRealLength
                Else
                    target.Limit = target.LimitItem.Limit2
                End If

            Case SystemCheckKeys.最遠配管長_相当長 ''相当長チェック
                If PMVUnit = False Then
                    target.Limit = ouMaster.MaxEquivalentLength
                Else
                    target.Limit = target.LimitItem.Limit2
                End If

            ' Neither branch assigns anything, so this key keeps the Limit it arrived with.
            Case SystemCheckKeys.第一分岐後の最遠実長

                If PMVUnit = True Then


                End If

            ' Limit2 applies when any indoor unit has PMV; otherwise Limit1 applies.
            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                If PMVUnit = True Then
                    target.Limit = target.LimitItem.Limit2

                Else
                    target.Limit = target.LimitItem.Limit1

                End If

            Case SystemCheckKeys.メイン配管最大実長
                If PMVUnit = True Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit1
                End If

            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Iu間落差_H2
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)

            Case SystemCheckKeys.冷媒量合計
                target.Limit = ouMaster.LimitRefregarant

            Case SystemCheckKeys.PMV_Iu最大実長
                If PMVUnit = True Then
                    target.Limit = target.LimitItem.Limit1
                End If

            Case SystemCheckKeys.PMV_Iu最小実長
                If PMVUnit = True Then
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If

        End Select
        ' The same comparison as the other variants: a zero Limit skips judging, IsLimitMinus
        ' negates the limit as a floor, and IsGreater selects a minimum test.
        If target.Limit <> 0 Then
            Dim limit As Decimal = target.Limit
            If target.IsLimitMinus Then
                limit = limit * -1
                target.IsError = target.Value < limit
            Else
                If target.IsGreater Then
                    target.IsError = target.Value < limit
                Else
                    target.IsError = target.Value > limit
                End If
            End If
        End If
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results.Item(target.LimitItem.Order) = target
        End If
    End Sub


    ''' <summary>
    ''' The most conditional variant. The indoor count gets a lower bound when all indoor units
    ''' share one capacity. Several length checks switch between a plain row and a 上下限制限 row
    ''' depending on MixedFreshAirIndoorUnitCount_Utype. The height checks depend on the outdoor
    ''' unit position or on the fresh-air indoor unit's elevation. Keys listed near the end with no
    ''' body keep their incoming Limit.
    ''' </summary>
    Private Sub SystemCheckByKey_SideBlowVRF_R32_504(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)
        Dim iuTotalCooling As Decimal = 0
        Dim ouItem As New SystemCheckList.CheckItem
        Dim syukeiTotalCooling As Decimal = 0

        Dim tempItem As New SystemCheckList.CheckItem
        If (_results.GetItemByItemKey(SystemCheckKeys.Iu_冷房補正合計_kW, tempItem) = True) Then
            iuTotalCooling = tempItem.Value
        End If
        If (_results.GetItemByItemKey(SystemCheckKeys.集計機器の冷房補正kWの合計, tempItem) = True) Then
            syukeiTotalCooling = tempItem.Value
        End If
        Dim ouMaster As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster
        If ouMaster Is Nothing Then Exit Sub


        ''PMV一台でもあったらtrue
        Dim PMVUnit As Boolean = False
        For Each iu In _tubingSystem.IndoorUnits
            If iu.PMVConnect = True Then
                PMVUnit = True
                Exit For
            End If
        Next

        Select Case itemKey
            Case SystemCheckKeys.Ou_台数 ''台数（接続可への表記変更）
                target.Unit = "Unit"

            Case SystemCheckKeys.Iu_接続台数 ''台数（接続可への表記変更）ユニット数
                Dim lowerLimit As Decimal = 0
                Dim upperLimit As Decimal = getMaxIndoorCount(False, 0D)
                ' The lower bound applies only when LimitItem.Condi2 is nonzero and
                ' IsAllSameCapacityIndoorunits(Condi2) is True. Otherwise lowerLimit stays 0 and
                ' only the upper bound from getMaxIndoorCount is used.
                If target.LimitItem.Condi2 <> 0 Then
                    If _tubingSystem.IsAllSameCapacityIndoorunits(target.LimitItem.Condi2) = True Then
                        lowerLimit = target.LimitItem.Limit2

                        ' With the lower bound active, capacity codes 4, 5 and 6 cap the count at
                        ' 8, 10 and 13. Any other code keeps the getMaxIndoorCount value.
                        Select Case ouMaster.CapacityCode
                            Case 4
                                upperLimit = 8
                            Case 5
                                upperLimit = 10
                            Case 6
                                upperLimit = 13
                        End Select
                    End If
                End If
                ' For example, with capacity code 5, Limit2 of 2 and a Value of 1, Limit becomes 2
                ' with IsGreater, so the check fails. A Value of 11 gets Limit 10 and also fails.
                If lowerLimit > 0 Then
                    If target.Value < lowerLimit Then
                        target.Limit = lowerLimit
                        target.IsGreater = True
                    Else
                        target.Limit = upperLimit
                    End If
                Else
                    target.Limit = upperLimit
                End If
                ' LowerLimit and UpperLimit are stored only when a lower bound exists. Without
                ' one, they keep whatever the item already held.
                If lowerLimit > 0 Then
                    target.LowerLimit = lowerLimit
                    target.UpperLimit = upperLimit
                End If
                target.Unit = "Unit"

            Case SystemCheckKeys.室内外容量比 ''室内外容量比

                Dim minCapacityRatio As Double = _tubingSystem.GetCapacityRatioMin()

                If Convert.ToDouble(target.Value) < minCapacityRatio Then
                    target.Limit = minCapacityRatio
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, syukeiTotalCooling)
                End If

            Case SystemCheckKeys.液管総延長_実長 ''実長チェック

                ' The plain row is used only when MixedFreshAirIndoorUnitCount_Utype is zero.
                ' Otherwise the row is removed from _results, so the write-back at the end skips
                ' it and the 上下限制限 row is used instead.
                If _tubingSystem.MixedFreshAirIndoorUnitCount_Utype = 0 Then
                    If PMVUnit = False Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        target.Limit = target.LimitItem.Limit2
                    End If
                Else
                    _results.Remove(target.LimitItem.Order)
                End If

            Case SystemCheckKeys.液管総延長_実長_上下限制限

                ' This is the mirror of the plain row: it is removed when the count is zero and
                ' judged as a range otherwise.
                If _tubingSystem.MixedFreshAirIndoorUnitCount_Utype = 0 Then
                    _results.Remove(target.LimitItem.Order)

                Else
                    Dim limit1 As Decimal = target.LimitItem.Limit1
                    Dim limit2 As Decimal = target.LimitItem.Limit2

                    ' Below Limit1, the check becomes a minimum test against Limit1; otherwise it
                    ' is a maximum test against Limit2. For example, with Limit1 10, Limit2 50 and
                    ' a Value of 8, the check fails against 10.
                    If target.Value < limit1 Then
                        target.Limit = limit1
                        target.IsGreater = True
                    Else
                        target.Limit = limit2
                    End If
                End If

            Case SystemCheckKeys.最遠配管長_実長 ''実長チェック

                ' The same split as the total liquid length. The plain row is kept only without
                ' mixed units and uses the master's MaxRealLength, or Limit2 when PMV is present.
                If _tubingSystem.MixedFreshAirIndoorUnitCount_Utype = 0 Then
                    If PMVUnit = False Then
                        target.Limit = ouMaster.MaxRealLength
                    Else
                        target.Limit = target.LimitItem.Limit2
                    End If
                Else
                    _results.Remove(target.LimitItem.Order)
                End If

            Case SystemCheckKeys.最遠配管長_実長_上下限制限

                If _tubingSystem.MixedFreshAirIndoorUnitCount_Utype = 0 Then
                    _results.Remove(target.LimitItem.Order)
                Else
                    Dim limit1 As Decimal = target.LimitItem.Limit1
                    Dim limit2 As Decimal = target.LimitItem.Limit2

                    If target.Value < limit1 Then
                        target.Limit = limit1
                        target.IsGreater = True
                    Else
                        target.Limit = limit2
                    End If
                End If

            Case SystemCheckKeys.最遠配管長_相当長 ''相当長チェック
                ' This row is never removed. When the count is nonzero, Limit3 applies regardless
                ' of PMV.
                If _tubingSystem.MixedFreshAirIndoorUnitCount_Utype = 0 Then
                    If PMVUnit = False Then
                        target.Limit = ouMaster.MaxEquivalentLength
                    Else
                        target.Limit = target.LimitItem.Limit2
                    End If
                Else
                    target.Limit = target.LimitItem.Limit3
                End If

            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                If PMVUnit = False Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2

                End If

            Case SystemCheckKeys.メイン配管最大実長
                ' Limit2 applies only to a single indoor unit counted as a mixed unit. In every
                ' other case Limit keeps its incoming value.
                If _tubingSystem.IndoorUnits.Count = 1 AndAlso
                    _tubingSystem.MixedFreshAirIndoorUnitCount_Utype = 1 Then
                    target.Limit = target.LimitItem.Limit2
                End If

            Case SystemCheckKeys.メイン配管最大相当長
                If _tubingSystem.IndoorUnits.Count = 1 AndAlso
                    _tubingSystem.MixedFreshAirIndoorUnitCount_Utype = 1 Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.Ou_Iu間落差_H1

                ' Limit2 applies when the outdoor unit position is AboveLower or AboveLevel; every
                ' other position uses Limit1.
                Select Case _tubingSystem.OutdoorunitPosition(False)
                    Case GlobalModule.OuPositions.AboveLower, GlobalModule.OuPositions.AboveLevel
                        target.Limit = target.LimitItem.Limit2
                    Case Else
                        target.Limit = target.LimitItem.Limit1
                End Select

            Case SystemCheckKeys.外気処理ユニット室外機間落差
                ' Only the first indoor unit for which IsAllFreshAir_Utype(True) holds decides the
                ' limit. An elevation of zero or above selects Limit2, a negative one selects
                ' Limit1. If no unit matches, Limit is unchanged.
                For Each iu In _tubingSystem.IndoorUnits

                    If iu.IsAllFreshAir_Utype(True) Then
                        If iu.Elevation >= 0 Then
                            target.Limit = target.LimitItem.Limit2
                        Else
                            target.Limit = target.LimitItem.Limit1
                        End If
                        Exit For
                    End If
                Next

            Case SystemCheckKeys.Iu間落差_H2
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)

            Case SystemCheckKeys.冷媒量合計
                target.Limit = ouMaster.LimitRefregarant

            Case SystemCheckKeys.PMV_Iu最大実長
                If PMVUnit = True Then
                    target.Limit = target.LimitItem.Limit1
                End If

            Case SystemCheckKeys.PMV_Iu最小実長
                If PMVUnit = True Then
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If

            ' The keys from here down are accepted without changes, so each is judged only if it
            ' already carries a nonzero Limit.
            Case SystemCheckKeys.Ou_馬力合計

            Case SystemCheckKeys.Ou_冷房合計_kW

            Case SystemCheckKeys.Ou_暖房合計_kW

            Case SystemCheckKeys.Iu_冷房定格合計_kW


            Case SystemCheckKeys.Iu_冷房補正合計_kW

            Case SystemCheckKeys.Iu_暖房定格合計_kW

            Case SystemCheckKeys.Iu_暖房補正合計_kW


            Case SystemCheckKeys.Iu_容量コード合計

            Case SystemCheckKeys.Ou_容量コード合計

            Case SystemCheckKeys.第一分岐後の最遠実長

            Case SystemCheckKeys.室外機間の最遠相当長LO

            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長


            Case SystemCheckKeys.シングルFSユニットから分岐後のFS_室内ユニット最大相当長

            Case SystemCheckKeys.FSユニット3シリーズ_Iu間の最大実長

            Case SystemCheckKeys.FSユニット4シリーズ_Iu間の最大実長

            Case SystemCheckKeys.分岐管_FSユニット4シリーズ間の最遠相当長

            Case SystemCheckKeys.マルチポートFS_Iu最大実長
            Case SystemCheckKeys.Ou_接続配管_最大相当長

            Case SystemCheckKeys.分岐部間の最大相当長

            Case SystemCheckKeys.Ou_落差最大値

            Case SystemCheckKeys.Ou_落差最小値

            Case SystemCheckKeys.Iu_落差最大値_Ouより上


            Case SystemCheckKeys.Iu_落差最小値_Ouより下
            Case SystemCheckKeys.Ou間落差_H3
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4

            Case SystemCheckKeys.追加冷媒量

            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート

        End Select
        ' A zero Limit still skips judging, including for rows that set nothing above.
        If target.Limit <> 0 Then
            Dim limit As Decimal = target.Limit
            If target.IsLimitMinus Then
                limit = limit * -1
                target.IsError = target.Value < limit
            Else
                If target.IsGreater Then
                    target.IsError = target.Value < limit
                Else
                    target.IsError = target.Value > limit
                End If
            End If
        End If
        ' Rows removed in the Select fail this test and therefore stay out of _results.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results.Item(target.LimitItem.Order) = target
        End If
    End Sub


    ''' <summary>
    ''' A variant with no PMV handling and no Iu_冷房補正合計_kW lookup. Most keys use LimitItem.Limit1 or
    ''' outdoor master values. The main-pipe minimum is chosen from bands of the outdoor heating
    ''' wet-bulb temperature.
    ''' </summary>
    Private Sub SystemCheckByKey_MiNi_SMMS_AFA_302(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)
        Dim iuTotalCooling As Decimal = 0
        Dim syukeiTotalCooling As Decimal = 0

        Dim tempItem As New SystemCheckList.CheckItem
        ' As in the other variants, a missing total leaves 0, which is then passed to
        ' GetCapacityRatioMax.
        If (_results.GetItemByItemKey(SystemCheckKeys.集計機器の冷房補正kWの合計, tempItem) = True) Then
            syukeiTotalCooling = tempItem.Value
        End If

        Dim ouMaster As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster
        If ouMaster Is Nothing Then Exit Sub
        Dim ouCapacityCode As Integer = ouMaster.CapacityCode

        Select Case itemKey
            Case SystemCheckKeys.Ou_台数 ''台数（接続可への表記変更）
                target.Unit = "Unit"

            Case SystemCheckKeys.Iu_接続台数 ''台数（接続可への表記変更）ユニット数
                target.Limit = getMaxIndoorCount(False, 0D)
                target.Unit = "Unit"

            Case SystemCheckKeys.室内外容量比 ''室内外容量比

                Dim minCapacityRatio As Double = _tubingSystem.GetCapacityRatioMin()

                If Convert.ToDouble(target.Value) < minCapacityRatio Then
                    target.Limit = minCapacityRatio
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, syukeiTotalCooling)
                End If

            Case SystemCheckKeys.液管総延長_実長 ''実長チェック
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.最遠配管長_実長 ''実長チェック

                target.Limit = ouMaster.MaxRealLength

            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)

            Case SystemCheckKeys.冷媒量合計
                target.Limit = ouMaster.LimitRefregarant

            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e
                target.Limit = target.LimitItem.Limit1


            Case SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e
                ' The band is chosen from the heating WB of the outer design condition.
                Dim wb As Decimal = _tubingSystem.OuterDesignCondition.WB.Heating

                ' The bands are tested in order, so Condi1 must be below Condi2 for the middle
                ' band to be reachable. For example, with Condi1 -10, Condi2 -5 and a WB of -7,
                ' Limit2 becomes a minimum.
                If wb < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                    target.IsGreater = True
                ElseIf wb < target.LimitItem.Condi2 Then
                    target.Limit = target.LimitItem.Limit2
                    target.IsGreater = True
                Else
                    ' In the top band, IsGreater is not set, so Limit3 is treated as a maximum
                    ' rather than a minimum.
                    target.Limit = target.LimitItem.Limit3
                End If

        End Select
        ' The shared limit comparison, with the same zero, negative-floor and minimum rules as the
        ' other variants.
        If target.Limit <> 0 Then
            Dim limit As Decimal = target.Limit
            If target.IsLimitMinus Then
                limit = limit * -1
                target.IsError = target.Value < limit
            Else
                If target.IsGreater Then
                    target.IsError = target.Value < limit
                Else
                    target.IsError = target.Value > limit
                End If
            End If
        End If
        ' The write-back happens only if the order is still present in _results, matching the
        ' other variants.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results.Item(target.LimitItem.Order) = target
        End If
    End Sub


#End Region

#End Region
End Class
