' Two handlers that fill in the limit for one system check item and then flag whether that item is
' in error, each for a different system type. Both first hand the item to
' SystemCheckByKey_SMMSu_ForHWM and stop if that handler takes it. Otherwise they read elevation
' levels from earlier items in _results and data from the system's outdoor master, and choose
' Limit (and sometimes Unit or IsGreater) by item key. They then compare Value against Limit and
' store the item back in _results under its Order. The level items must already be in _results
' before these run; if not, the levels stay zero.
Option Strict Off

Imports VALVIRIO.SystemDrawing
Imports VALVIRIO.DrawingObjects
Partial Class TubingSystemErrorCheck

#Region "SHRM_Advance 2PIPE user set"

    ''' <summary>
    ''' Sets the limit for one check item of the 2-pipe system and evaluates it. Because target is
    ''' ByRef, the caller sees every change even when the write-back into _results is skipped.
    ''' </summary>
    Private Sub SystemCheckByKey_SHRM_Advance_2pipe_805(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)
        ' When the HWM-specific handler returns True it has already dealt with the item, so
        ' nothing here runs.
        If SystemCheckByKey_SMMSu_ForHWM(target, itemKey) Then
            Return
        End If

        ' Both levels stay 0 when their items are missing from _results. With 0, each level
        ' comparison below takes its first branch whenever the Condi threshold is positive.
        Dim level1 = 0D
        Dim level2 = 0D

        'レベル
        Dim result As New SystemCheckList.CheckItem
        If _results.GetItemByItemKey(SystemCheckKeys.第一分岐後の間の落差Ex制限値_OUより上, result) Then
            level1 = result.Value
        End If
        result = New SystemCheckList.CheckItem
        If _results.GetItemByItemKey(SystemCheckKeys.第一分岐後の間の落差Ex制限値_OUより下, result) Then
            level2 = result.Value
        End If

        Dim fou = _tubingSystem.GetSystemOuMaster()
        ' Without an outdoor master no limit can be chosen; the sub exits before IsError is
        ' evaluated and before target is written back into _results.
        If fou Is Nothing Then Exit Sub
        Dim fmc = fou.CapacityCode
        ' True once any indoor unit has PMVConnect set; the loop stops at the first match. Only
        ' the PMV length checks use this flag.
        Dim pmvIncludedFlag As Boolean = False
        For Each indoor As IndoorUnit In _tubingSystem.IndoorUnits
            If indoor.PMVConnect Then
                pmvIncludedFlag = True
                Exit For
            End If
        Next

        ' VB Select Case does not fall through, and a key with no case or an empty body leaves
        ' Limit as it came in.
        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                target.Unit = "Unit"

            Case SystemCheckKeys.Iu_接続台数
                target.Limit = getMaxIndoorCount(False, 0D)
                target.Unit = "Unit"

            ' A value below the minimum ratio becomes a lower-bound check; otherwise the upper
            ' bound depends on level2. Example: min 0.5 and Value 0.4 give Limit 0.5 with
            ' IsGreater set, so 0.4 < 0.5 flags an error.
            Case SystemCheckKeys.室内外容量比
                Dim min As Double = _tubingSystem.GetCapacityRatioMin(Nothing)
                If target.Value < min Then
                    target.Limit = min
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, level2)
                End If

            Case SystemCheckKeys.液管総延長_実長
                ' When SetFlag is True, Limit is left untouched for this key.
                If Not fou.SetFlag Then
                    target.Limit = target.LimitItem.Limit1
                End If

            Case SystemCheckKeys.最遠配管長_実長
                target.Limit = fou.MaxRealLength
            Case SystemCheckKeys.最遠配管長_相当長
                target.Limit = fou.MaxEquivalentLength

            ' Example with Condi1 = 10 and Condi2 = 30: level1 = 5 uses Limit1, level1 = 20 uses
            ' Limit2, and level1 = 40 leaves Limit unchanged.
            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                If level1 < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf level1 < target.LimitItem.Condi2 Then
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
            Case SystemCheckKeys.Ou_接続配管_最大相当長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.分岐部間の最大相当長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                ' A main pipe size-up takes priority over the level band; only without it does
                ' level2 choose between Limit2 and Limit3.
                If _tubingSystem.isSMMSu_MainPipeSizeUp(True) Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf level2 < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit3
                End If

            Case SystemCheckKeys.Iu間落差_H2
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Ou間落差_H3
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)

            Case SystemCheckKeys.冷媒量合計
                ' The cap is the smaller of the outdoor master's limit and 15.96 per indoor unit.
                ' Example: 3 indoor units give 47.88, and a master limit of 50 then yields 47.88.
                target.Limit = Math.Min(fou.LimitRefregarant, 15.96 * _tubingSystem.IndoorUnits.Count)

                ' Under either EN378 flag the cap is further clamped to 59.86.
                If _tubingSystem.LegislCompEN378 OrElse _tubingSystem.LegislCompEN378_Tox Then
                    target.Limit = Math.Min(target.Limit, 59.86)
                End If

            Case SystemCheckKeys.PMV_Iu最大実長
                ' Both PMV limits apply only when some indoor unit has PMVConnect; otherwise Limit
                ' stays as passed in.
                If pmvIncludedFlag Then
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                End If

            Case SystemCheckKeys.PMV_Iu最小実長
                If pmvIncludedFlag Then
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    ' The PMV length has a minimum, so an error means the value is too short.
                    target.IsGreater = True
                End If

            Case SystemCheckKeys.ALL外調室内機間落差
                target.Limit = target.LimitItem.Limit1

            ' These keys are matched but set nothing, so they keep whatever Limit the item already
            ' carries.
            Case SystemCheckKeys.SHRM用IU間落差_Ex制限値_OUより下1

            Case SystemCheckKeys.SHRM用IU間落差_Ex制限値_OUより下2

            Case SystemCheckKeys.MiNi7用_液管総延実長_最大

            Case SystemCheckKeys.MiNi7用_液管総延実長_最小

            Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5

        End Select

        'チェック上限値がある場合
        If target.Limit <> 0D Then
            ' A zero Limit means there is no limit, so IsError is left as it was. Example with
            ' IsLimitMinus: Limit 40 becomes -40, and Value -45 is an error. IsGreater makes Limit
            ' a lower bound; otherwise it is an upper bound.
            Dim limit As Decimal = target.Limit
            If target.IsLimitMinus Then
                limit = limit * -1D
                target.IsError = (target.Value < limit)
            ElseIf target.IsGreater Then
                target.IsError = target.Value < limit
            Else
                target.IsError = (target.Value > limit)
            End If
        End If

        ' The item is stored only if its Order already exists in _results; no new entry is added.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results(target.LimitItem.Order) = target
        End If

    End Sub
#End Region
#Region "SHRM_Advance All Fresh user set"

    ''' <summary>
    ''' Sets the limit for one check item of the all-fresh-air system. Here level2 is replaced by
    ''' the elevation spread of the indoor units, so the level2 read from _results is overwritten
    ''' before any key uses it.
    ''' </summary>
    Private Sub SystemCheckByKey_SHRM_Advance_AllFreshAir_806(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)
        If SystemCheckByKey_SMMSu_ForHWM(target, itemKey) = True Then Exit Sub
        Dim dic = GetBuildRegionKey()
        Dim level1 = 0D
        Dim level2 = 0D

        'レベル
        Dim result As New SystemCheckList.CheckItem
        If _results.GetItemByItemKey(SystemCheckKeys.第一分岐後の間の落差Ex制限値_OUより上, result) Then
            level1 = result.Value
        End If
        result = New SystemCheckList.CheckItem
        If _results.GetItemByItemKey(SystemCheckKeys.第一分岐後の間の落差Ex制限値_OUより下, result) Then
            level2 = result.Value
        End If

        Dim fou = _tubingSystem.GetSystemOuMaster()
        If fou Is Nothing Then Exit Sub
        Dim fmc = fou.CapacityCode

        ' These start at Decimal.MaxValue and Decimal.MinValue, so the first indoor unit's
        ' elevation replaces both.
        Dim minElevation As Decimal = New Decimal(-1, -1, -1, False, 0)
        Dim maxElevation As Decimal = New Decimal(-1, -1, -1, True, 0)
        For Each indoor As IndoorUnit In _tubingSystem.IndoorUnits
            minElevation = Math.Min(minElevation, indoor.Elevation)
            maxElevation = Math.Max(maxElevation, indoor.Elevation)
        Next
        ' Example: elevations 3, -2 and 5 give level2 = 7. This spread drives the capacity-ratio
        ' maximum and both indoor elevation bands below.
        level2 = Math.Abs(maxElevation - minElevation)

        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                target.Unit = "Unit"

            Case SystemCheckKeys.Iu_接続台数
                target.Limit = getMaxIndoorCount(False, 0D)
                target.Unit = "Unit"

            ' Consecutive Case lines with no body do nothing, because VB does not fall through to
            ' the next case.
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
                Dim min As Double = _tubingSystem.GetCapacityRatioMin(Nothing)
                If target.Value < min Then
                    target.Limit = min
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, level2)
                End If

            Case SystemCheckKeys.液管総延長_実長
                ' For this system, SetFlag switches the check to Limit2 instead of leaving Limit
                ' unchanged.
                If Not fou.SetFlag Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If

            Case SystemCheckKeys.最遠配管長_実長
                target.Limit = fou.MaxRealLength

            Case SystemCheckKeys.最遠配管長_相当長
                target.Limit = fou.MaxEquivalentLength

            Case SystemCheckKeys.第一分岐後の最遠実長

            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                If level1 < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf level1 < target.LimitItem.Condi2 Then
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

            Case SystemCheckKeys.Ou_接続配管_最大相当長Lst1

            Case SystemCheckKeys.Ex過酷条件下での定格冷房能力_Ou1
            Case SystemCheckKeys.Ex過酷条件下での定格冷房能力_Ou2

            Case SystemCheckKeys.Ou_接続配管_最大相当長
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.分岐部間の最大相当長
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Ou_落差最大値
            Case SystemCheckKeys.Ou_落差最小値

            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                ' The band is chosen by the indoor elevation spread. Example: Condi1 = 15 with a
                ' spread of 7 uses Limit1, and a spread of 20 uses Limit2.
                If level2 < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If

            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                If level2 < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If

            ' Only H3 gets Limit1; H1 and H2 have empty bodies and do not reach that assignment.
            Case SystemCheckKeys.Ou_Iu間落差_H1
            Case SystemCheckKeys.Iu間落差_H2
            Case SystemCheckKeys.Ou間落差_H3
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.ALL外調室内機間落差
                ' The fresh-air indoor elevation limit applies only if mixed fresh-air indoor
                ' units exist or the all-fresh flag for this system is set.
                If _tubingSystem.MixedFreshAirIndoorUnitCount_Utype > 0 OrElse _tubingSystem.isAPtypeAllFresh_SHRM_Advance Then
                    target.Limit = target.LimitItem.Limit1
                End If


            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
            Case SystemCheckKeys.限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)

            Case SystemCheckKeys.追加冷媒量
            Case SystemCheckKeys.冷媒量合計
                ' Same per-unit cap of 15.96 as the 2-pipe handler, but there is no EN378 clamp
                ' here.
                target.Limit = Math.Min(fou.LimitRefregarant, 15.96 * _tubingSystem.IndoorUnits.Count)
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート

            Case SystemCheckKeys.PMV_Iu最大実長
            Case SystemCheckKeys.PMV_Iu最小実長

            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1
            Case SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e
            Case SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1
            Case SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e

            Case SystemCheckKeys.Iu_PMV間最大落差
            Case SystemCheckKeys.FSユニットグループ最大相当長
            Case SystemCheckKeys.Iu容量総和に対するWithDXCoil機容量合計の割合
            Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上
            Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下
            Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上
            Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下
        End Select

        'チェック上限値がある場合
        If target.Limit <> 0D Then
            ' The error test here is the same as in the 2-pipe handler: a negated bound with
            ' IsLimitMinus, a lower bound with IsGreater, and otherwise an upper bound.
            Dim limit As Decimal = target.Limit
            If target.IsLimitMinus Then
                limit = limit * -1D
                target.IsError = (target.Value < limit)
            ElseIf target.IsGreater Then
                target.IsError = target.Value < limit
            Else
                target.IsError = (target.Value > limit)
            End If
        End If

        ' Storing the item under its existing Order lets later lookups by item key read this
        ' result.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results(target.LimitItem.Order) = target
        End If

    End Sub
#End Region

End Class
