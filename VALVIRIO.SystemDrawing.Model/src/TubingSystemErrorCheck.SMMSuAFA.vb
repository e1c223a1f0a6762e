' Holds two check rules for SMMSu systems. Each rule takes one CheckItem by reference with its
' key, chooses a limit for that key, sets IsError by comparing the item's Value with that limit,
' and writes the item back into _results under its LimitItem.Order. The limit comes from the
' outdoor master, from _tubingSystem queries, or from the Limit/Condi tiers of the item's
' LimitItem. Both rules read earlier entries of _results (第一分岐後の最遠実長, and in the first rule
' 室内外容量比), so tiered cases depend on those items being filled first; a missing entry leaves the
' input at 0. The NA variant adds parallel-outdoor, PMV and capacity-ratio branches that the 802
' variant lacks.
Partial Public Class TubingSystemErrorCheck



#Region "チェックルール"

#Region "SMMSu_AFA_適用要件以外モデルチェック_802"
    Private Sub SystemCheckByKey_SMMSuAFA_802(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)
        ' When SystemCheckByKey_SMMSu_ForHWM returns True, this rule returns at once, leaving
        ' target and _results exactly as that call left them.
        If SystemCheckByKey_SMMSu_ForHWM(target, itemKey) Then Exit Sub

        GetBuildRegionKey()

        'ラインの数:L2～L7  ※Lo除く
        Dim L2toN As Decimal = 0
        'ELEVATION(max)-ELEVATION(min)︓りょう点
        Dim H2toNH As Decimal = 0

        Dim item As New SystemCheckList.CheckItem
        ' L2toN and H2toNH stay 0 when the lookup finds nothing, so they then fall below any
        ' positive Condi1 and pick the first tier.
        If _results.GetItemByItemKey(SystemCheckKeys.第一分岐後の最遠実長, item) Then
            L2toN = item.Value
        End If
        item = New SystemCheckList.CheckItem
        If _results.GetItemByItemKey(SystemCheckKeys.室内外容量比, item) Then
            H2toNH = item.Value
        End If

        ' Without an outdoor master, nothing below runs: no limit is chosen, no IsError is set and
        ' _results is not updated for this key.
        Dim ou As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster
        If ou IsNot Nothing Then
            Dim capCode As Integer = ou.CapacityCode

            ' Seeding min with MaxValue and max with MinValue lets the first indoor unit set both;
            ' with no indoor units the seeds stay, max < min, and H2toNH becomes 0.
            Dim minEleOU As Decimal = Decimal.MaxValue
            Dim maxEleOU As Decimal = Decimal.MinValue
            For Each Iu As IndoorUnit In _tubingSystem.IndoorUnits
                minEleOU = Math.Min(minEleOU, Iu.Elevation)
                maxEleOU = Math.Max(maxEleOU, Iu.Elevation)
            Next
            If maxEleOU >= minEleOU Then
                ' This elevation spread replaces the 室内外容量比 value read above, so the Condi1
                ' comparisons and GetCapacityRatioMax receive the indoor height difference.
                H2toNH = Math.Abs(maxEleOU - minEleOU)
            Else
                H2toNH = 0
            End If

            ' Keys listed with an empty body keep whatever Limit target already carried, so the
            ' limit check below acts on that value.
            Select Case itemKey
                Case SystemCheckKeys.Ou_台数
                    target.Unit = "Unit"

                Case SystemCheckKeys.Iu_接続台数
                    target.Limit = getMaxIndoorCount(False, 0)
                    target.Unit = "Unit"

                Case SystemCheckKeys.Ou_馬力合計, SystemCheckKeys.Ou_冷房合計_kW,
                        SystemCheckKeys.Ou_暖房合計_kW, SystemCheckKeys.Iu_冷房定格合計_kW,
                        SystemCheckKeys.Iu_冷房補正合計_kW, SystemCheckKeys.Iu_暖房定格合計_kW,
                        SystemCheckKeys.Iu_暖房補正合計_kW, SystemCheckKeys.Iu_容量コード合計,
                        SystemCheckKeys.Ou_容量コード合計

                Case SystemCheckKeys.室内外容量比
                    ' Below the minimum ratio the item becomes a floor check; otherwise it is a
                    ' ceiling check against the maximum for this H2toNH. Example: min 50, Value 45
                    ' gives Limit 50 with IsGreater, and 45 < 50 is an error; Value 120 gets the
                    ' maximum as Limit and errors only if it exceeds it.
                    Dim min As Double = _tubingSystem.GetCapacityRatioMin()
                    If Convert.ToDouble(target.Value) < min Then
                        target.Limit = min
                        target.IsGreater = True
                    Else
                        target.Limit = _tubingSystem.GetCapacityRatioMax(, H2toNH)
                    End If
                Case SystemCheckKeys.液管総延長_実長
                    ' The master's SetFlag picks between the two liquid-pipe total-length limits:
                    ' Limit1 when False, Limit2 when True.
                    If Not ou.SetFlag Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        target.Limit = target.LimitItem.Limit2
                    End If

                Case SystemCheckKeys.最遠配管長_実長
                    target.Limit = ou.MaxRealLength

                Case SystemCheckKeys.最遠配管長_相当長
                    target.Limit = ou.MaxEquivalentLength

                Case SystemCheckKeys.第一分岐後の最遠実長

                Case SystemCheckKeys.第一分岐後の最遠相当長Li
                    ' Two-tier choice on the real length after the first branch. With Condi1 40
                    ' and Condi2 90, L2toN 35 gives Limit1, 60 gives Limit2, and 95 assigns
                    ' nothing, leaving the incoming Limit.
                    If L2toN < target.LimitItem.Condi1 Then
                        target.Limit = target.LimitItem.Limit1
                    ElseIf L2toN < target.LimitItem.Condi2 Then
                        target.Limit = target.LimitItem.Limit2
                    End If

                Case SystemCheckKeys.室外機間の最遠相当長LO
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.メイン配管最大実長
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.メイン配管最大相当長
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.分岐枝管_最大相当長L20,
                    SystemCheckKeys.分岐枝管_最大相当長L18,
                    SystemCheckKeys.分岐枝管_最大相当長L16,
                    SystemCheckKeys.分岐枝管_最大相当長L14,
                    SystemCheckKeys.分岐枝管_最大相当長L12

                Case SystemCheckKeys.Ou_接続配管_最大相当長
                    target.Limit = target.LimitItem.Limit1
                Case SystemCheckKeys.分岐部間の最大相当長
                    target.Limit = target.LimitItem.Limit1
                Case SystemCheckKeys.Ou_落差最大値, SystemCheckKeys.Ou_落差最小値
                Case SystemCheckKeys.Iu_落差最大値_Ouより上
                    ' Indoor elevation spread below Condi1 selects Limit1, otherwise Limit2; the
                    ' same split is used for the below-outdoor case after it.
                    If H2toNH < target.LimitItem.Condi1 Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        target.Limit = target.LimitItem.Limit2
                    End If
                Case SystemCheckKeys.Iu_落差最小値_Ouより下
                    If H2toNH < target.LimitItem.Condi1 Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        target.Limit = target.LimitItem.Limit2
                    End If
                Case SystemCheckKeys.Ou_Iu間落差_H1, SystemCheckKeys.Iu間落差_H2
                Case SystemCheckKeys.Ou間落差_H3
                    target.Limit = target.LimitItem.Limit1
                Case SystemCheckKeys.ALL外調室内機間落差
                    ' The fresh-air height-difference limit is set only when U-type mixed
                    ' fresh-air units exist or the system is all-fresh AP type; otherwise Limit
                    ' stays as passed in.
                    If _tubingSystem.MixedFreshAirIndoorUnitCount_Utype > 0 OrElse _tubingSystem.isAPtypeAllFresh() Then
                        target.Limit = target.LimitItem.Limit1
                    End If
                Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4

                Case SystemCheckKeys.限界濃度
                    ' The limit density comes from the owning document's properties for the
                    ' refrigerant type held in _refrigerantType.
                    target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)

                Case SystemCheckKeys.追加冷媒量
                Case SystemCheckKeys.冷媒量合計
                    target.Limit = ou.LimitRefregarant

                Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート, SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート

                Case SystemCheckKeys.PMV_Iu最大実長

                Case SystemCheckKeys.PMV_Iu最小実長

                Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1, SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e, SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1, SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e
                Case SystemCheckKeys.Iu_PMV間最大落差
                Case SystemCheckKeys.FSユニットグループ最大相当長

                Case SystemCheckKeys.Iu容量総和に対するWithDXCoil機容量合計の割合

                Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上, SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下
                Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上, SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下
            End Select

            '限界チェック
            If target.Limit <> 0 Then
                ' A Limit of 0 skips this block, so IsError keeps its previous value. IsLimitMinus
                ' negates the limit into a floor: Limit 40 becomes -40, and Value -45 is an error.
                ' IsGreater makes Limit a floor; otherwise it is a ceiling, e.g. Limit 90 with
                ' Value 95 is an error.
                Dim compareLimit As Decimal = target.Limit
                If target.IsLimitMinus Then
                    compareLimit *= -1
                    target.IsError = (target.Value < compareLimit)
                Else
                    If target.IsGreater Then
                        target.IsError = (target.Value < compareLimit)
                    Else
                        target.IsError = (target.Value > compareLimit)
                    End If
                End If
            End If

            'targetに値を反映、最終結果に常にtargetを反映する
            If _results.ContainsKey(target.LimitItem.Order) Then
                ' The item is stored only under an Order key that already exists; target is ByRef,
                ' so the caller sees the changes either way.
                _results(target.LimitItem.Order) = target
            End If
        End If

    End Sub
#End Region

#Region "SMMSu_ForNA_適用要件外モデルチェック_802"
    ''' <summary>
    ''' Same flow as the 802 rule, but with no HWM early exit and no region-key call. The elevation
    ''' spread is computed before the master lookup. The limit check and write-back run even without
    ''' an outdoor master, using the Limit target arrived with.
    ''' </summary>
    Private Sub SystemCheckByKey_SMMSu_NA(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)
        'ラインの数:L2～L7  ※Lo除く
        Dim L2toN As Decimal = 0
        'ELEVATION(max)-ELEVATION(min)︓りょう点
        Dim H2toNH As Decimal = 0

        Dim item As New SystemCheckList.CheckItem
        If _results.GetItemByItemKey(SystemCheckKeys.第一分岐後の最遠実長, item) Then
            L2toN = item.Value
        End If
        ' H2toNH is the elevation spread of the indoor units, which the Condi1 comparisons use.
        Dim minEleOU As Decimal = Decimal.MaxValue
        Dim maxEleOU As Decimal = Decimal.MinValue
        For Each Iu As IndoorUnit In _tubingSystem.IndoorUnits
            minEleOU = Math.Min(minEleOU, Iu.Elevation)
            maxEleOU = Math.Max(maxEleOU, Iu.Elevation)
        Next
        ' No indoor units leaves max at MinValue and min at MaxValue, so this test fails and
        ' H2toNH is 0.
        If maxEleOU >= minEleOU Then
            H2toNH = Math.Abs(maxEleOU - minEleOU)
        Else
            H2toNH = 0
        End If

        Dim ou As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster
        If ou IsNot Nothing Then
            Dim capCode As Integer = ou.CapacityCode

            ' Stops at the first indoor unit with PMVConnect set; the PMV length cases below
            ' assign a limit only when this is True.
            Dim pmvConnected As Boolean = False
            For Each Iu As IndoorUnit In _tubingSystem.IndoorUnits
                If Iu.PMVConnect = True Then
                    pmvConnected = True
                    Exit For
                End If
            Next

            ' Any indoor unit with a ParallelOu switches several cases below to the
            ' higher-numbered Limit fields of the same LimitItem.
            Dim isParallel As Boolean = _tubingSystem.IndoorUnits.Any(Function(x) x.ParallelOu IsNot Nothing)

            Select Case itemKey
                Case SystemCheckKeys.Ou_台数
                    target.Unit = "Unit"

                Case SystemCheckKeys.Iu_接続台数
                    target.Limit = getMaxIndoorCount(False, 0)
                    target.Unit = "Unit"

                Case SystemCheckKeys.Ou_馬力合計, SystemCheckKeys.Ou_冷房合計_kW,
                        SystemCheckKeys.Ou_暖房合計_kW, SystemCheckKeys.Iu_冷房定格合計_kW,
                        SystemCheckKeys.Iu_冷房補正合計_kW, SystemCheckKeys.Iu_暖房定格合計_kW,
                        SystemCheckKeys.Iu_暖房補正合計_kW, SystemCheckKeys.Iu_容量コード合計,
                        SystemCheckKeys.Ou_容量コード合計

                Case SystemCheckKeys.室内外容量比
                    Dim min As Double = _tubingSystem.GetCapacityRatioMin()
                    If Convert.ToDouble(target.Value) < min Then
                        target.Limit = min
                        target.IsGreater = True
                    Else
                        target.Limit = _tubingSystem.GetCapacityRatioMax(, H2toNH)
                    End If


                Case SystemCheckKeys.液管総延長_実長
                    ' With parallel outdoor units Limit3 applies whatever SetFlag says; otherwise
                    ' SetFlag picks Limit1 or Limit2 as in the 802 rule.
                    If isParallel Then
                        target.Limit = target.LimitItem.Limit3
                    Else
                        If Not ou.SetFlag Then
                            target.Limit = target.LimitItem.Limit1
                        Else
                            target.Limit = target.LimitItem.Limit2
                        End If
                    End If


                Case SystemCheckKeys.最遠配管長_実長
                    ' Parallel systems use the item's Limit2 instead of the master's
                    ' MaxRealLength; the equivalent-length case below follows the same pattern
                    ' with MaxEquivalentLength.
                    If isParallel Then
                        target.Limit = target.LimitItem.Limit2
                    Else
                        target.Limit = ou.MaxRealLength
                    End If

                Case SystemCheckKeys.最遠配管長_相当長
                    If isParallel Then
                        target.Limit = target.LimitItem.Limit2
                    Else
                        target.Limit = ou.MaxEquivalentLength
                    End If
                Case SystemCheckKeys.第一分岐後の最遠実長

                Case SystemCheckKeys.第一分岐後の最遠相当長Li
                    ' Parallel systems use the same Condi1/Condi2 tiers but take Limit3 and
                    ' Limit4; at or above Condi2 no limit is assigned in either branch.
                    If isParallel Then
                        If L2toN < target.LimitItem.Condi1 Then
                            target.Limit = target.LimitItem.Limit3
                        ElseIf L2toN < target.LimitItem.Condi2 Then
                            target.Limit = target.LimitItem.Limit4
                        End If
                    Else
                        If L2toN < target.LimitItem.Condi1 Then
                            target.Limit = target.LimitItem.Limit1
                        ElseIf L2toN < target.LimitItem.Condi2 Then
                            target.Limit = target.LimitItem.Limit2
                        End If
                    End If
                Case SystemCheckKeys.室外機間の最遠相当長LO
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.メイン配管最大実長
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.メイン配管最大相当長
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                    ' Parallel selects Limit2, others Limit1; the branch-to-branch case below uses
                    ' the same split.
                    If isParallel Then
                        target.Limit = target.LimitItem.Limit2
                    Else
                        target.Limit = target.LimitItem.Limit1
                    End If

                Case SystemCheckKeys.分岐枝管_最大相当長L20,
                    SystemCheckKeys.分岐枝管_最大相当長L18,
                    SystemCheckKeys.分岐枝管_最大相当長L16,
                    SystemCheckKeys.分岐枝管_最大相当長L14,
                    SystemCheckKeys.分岐枝管_最大相当長L12

                Case SystemCheckKeys.Ou_接続配管_最大相当長
                    target.Limit = target.LimitItem.Limit1
                Case SystemCheckKeys.分岐部間の最大相当長
                    If isParallel Then
                        target.Limit = target.LimitItem.Limit2
                    Else
                        target.Limit = target.LimitItem.Limit1
                    End If

                Case SystemCheckKeys.Ou_落差最大値, SystemCheckKeys.Ou_落差最小値
                Case SystemCheckKeys.Iu_落差最大値_Ouより上
                    ' Limit1 needs three things: the spread is below Condi1, the cooling capacity
                    ' ratio is at most 1.05, and both the master's SetFlag and keika50 are True.
                    ' Any other combination below Condi1 gives Limit2; a spread at or above Condi1
                    ' gives Limit3.
                    Dim single48 As Boolean = (_tubingSystem.CapacityRatio(GlobalModule.CoolHeatKeys.冷房) <= 1.05)
                    If H2toNH < target.LimitItem.Condi1 Then
                        Dim flg As Boolean = ou.SetFlag

                        Dim keika50 As Boolean = False
                        ' AndAlso binds tighter than OrElse, so this counts units with no pipe
                        ' values, no RefnetJoint and Limit1 = 0, plus every unit whose
                        ' SerialNumber starts with "50" or "60".
                        Dim iPipeJudge50 = (From Iu As IndoorUnit In _tubingSystem.IndoorUnits
                                     Where ((Iu.EquivalentLength = 0 OrElse Iu.RealMeasurement = 0) AndAlso
                                             (Iu.RefnetJoint Is Nothing AndAlso Iu.Limit1 = 0) OrElse
                                             (Iu.SerialNumber.StartsWith("50") OrElse Iu.SerialNumber.StartsWith("60"))
                                            )
                                     Select Iu).ToList.Count
                        ' The same count, except a "50" unit is included only when
                        ' EquivalentLength > 0; "60" units are included unconditionally.
                        Dim iPipeJudge50_Eq = (From Iu As IndoorUnit In _tubingSystem.IndoorUnits
                                     Where ((Iu.EquivalentLength = 0 OrElse Iu.RealMeasurement = 0) AndAlso
                                             (Iu.RefnetJoint Is Nothing AndAlso Iu.Limit1 = 0) OrElse
                                             (Iu.EquivalentLength > 0 AndAlso Iu.SerialNumber.StartsWith("50") OrElse Iu.SerialNumber.StartsWith("60")))
                                     Select Iu).ToList.Count

                        ' keika50 holds when at least one unit matched and both counts agree.
                        ' Example: a "50" unit with EquivalentLength 12 and a "60" unit give 2 and
                        ' 2, so True. If that "50" unit had EquivalentLength 0 and a RefnetJoint,
                        ' it would be counted only in the first query: 2 vs 1, so False.
                        If iPipeJudge50 > 0 AndAlso iPipeJudge50 = iPipeJudge50_Eq Then
                            keika50 = True
                        End If


                        If single48 AndAlso flg AndAlso keika50 Then
                            target.Limit = target.LimitItem.Limit1
                        Else
                            target.Limit = target.LimitItem.Limit2
                        End If
                    Else
                        target.Limit = target.LimitItem.Limit3
                    End If
                Case SystemCheckKeys.Iu_落差最小値_Ouより下
                    ' Parallel systems take Limit4 first. Otherwise a main pipe size-up takes
                    ' Limit1, and only then does the Condi1 split on the elevation spread choose
                    ' between Limit2 and Limit3.
                    If isParallel Then
                        target.Limit = target.LimitItem.Limit4
                    Else
                        If _tubingSystem.isSMMSu_MainPipeSizeUp(True) Then
                            target.Limit = target.LimitItem.Limit1
                        Else
                            If H2toNH < target.LimitItem.Condi1 Then
                                target.Limit = target.LimitItem.Limit2
                            Else
                                target.Limit = target.LimitItem.Limit3
                            End If
                        End If
                    End If

                Case SystemCheckKeys.Ou_Iu間落差_H1

                Case SystemCheckKeys.Iu間落差_H2
                    ' Uses the aggregated 室内外容量比 value: above 105 selects Limit2, so 110 gives
                    ' Limit2 while 105 itself gives Limit1.
                    If Convert.ToDouble(GetAggregateValue(SystemCheckKeys.室内外容量比)) > 105 Then
                        target.Limit = target.LimitItem.Limit2
                    Else
                        target.Limit = target.LimitItem.Limit1
                    End If

                Case SystemCheckKeys.Ou間落差_H3
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4

                Case SystemCheckKeys.限界濃度
                    target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)

                Case SystemCheckKeys.追加冷媒量
                Case SystemCheckKeys.冷媒量合計
                    target.Limit = ou.LimitRefregarant

                Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート, SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
                Case SystemCheckKeys.PMV_Iu最大実長
                    If pmvConnected Then
                        ' Limit1 passes through GetValueWithRule before use; with no PMV-connected
                        ' unit the incoming Limit is kept.
                        target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    End If
                Case SystemCheckKeys.PMV_Iu最小実長
                    If pmvConnected Then
                        target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                        ' IsGreater turns the PMV minimum into a floor, so a length below the
                        ' limit is flagged.
                        target.IsGreater = True
                    End If
                Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1, SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e, SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1, SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e
                Case SystemCheckKeys.Iu_PMV間最大落差
                Case SystemCheckKeys.FSユニットグループ最大相当長
                Case SystemCheckKeys.Iu容量総和に対するWithDXCoil機容量合計の割合

                Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上, SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下
                Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上, SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下
                Case SystemCheckKeys.HWM混在_HWM間落差

                Case SystemCheckKeys.ALL外調室内機間落差
                    ' Applies only to systems reporting mixed fresh-air indoor units; either a
                    ' plain or a U-type count above zero selects Limit1.
                    If (_tubingSystem.IsMixedFreshAirIndoorUnit) Then
                        Dim IuMixFrCnt = _tubingSystem.MixedFreshAirIndoorUnitCount()
                        Dim IuMixFrCnt_Utype = _tubingSystem.MixedFreshAirIndoorUnitCount_Utype()
                        If (IuMixFrCnt > 0) Then
                            target.Limit = target.LimitItem.Limit1
                        ElseIf (IuMixFrCnt_Utype > 0) Then
                            target.Limit = target.LimitItem.Limit1
                        End If
                    End If
            End Select
        End If

        '限界チェック
        If target.Limit <> 0 Then
            ' The check runs here even when no outdoor master was found, judging target by the
            ' Limit it came in with.
            Dim compareLimit As Decimal = target.Limit
            If target.IsLimitMinus Then
                compareLimit *= -1
                target.IsError = (target.Value < compareLimit)
            Else
                If target.IsGreater Then
                    target.IsError = (target.Value < compareLimit)
                Else
                    target.IsError = (target.Value > compareLimit)
                End If
            End If
        End If

        'targetに値を反映、最終結果に常にtargetを反映する
        If _results.ContainsKey(target.LimitItem.Order) Then
            ' As in the 802 rule, the item is written back only when _results already has an entry
            ' at LimitItem.Order.
            _results(target.LimitItem.Order) = target
        End If
    End Sub
#End Region


#End Region


End Class
