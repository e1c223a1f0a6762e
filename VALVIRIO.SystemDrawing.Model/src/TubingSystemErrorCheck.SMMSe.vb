' Sets the allowed limit for one system check item of a tubing system and marks whether the item's
' value breaks it, in two variants (_101 and _104) that follow the same shape. Each variant first
' hands the item to SystemCheckByKey_SMMSe_ForHWM and stops if that call returns True. Otherwise
' it reads two earlier results from _results, works out the outdoor capacity code, whether any
' indoor unit has a PMV connection and (in _101 only) whether the system is DX-mixed, then picks a
' limit for the key from the item's LimitItem tiers or from outdoor unit properties. A shared tail
' compares Value with any nonzero Limit and writes the item back into _results under its
' LimitItem.Order. Several limits depend on the stored results for 第一分岐後の最遠相当長Li and Ou_落差最大値, so
' those items should already be in _results; when they are missing, the values count as 0.
Imports VALVIRIO.SystemDrawing.Model.IndoorUnit
Imports VALVIRIO.SystemDrawing.Model.OutdoorUnit

Partial Public Class TubingSystemErrorCheck


    '''' <summary>set maximum values over row separation condition</summary>
    '''' <remarks></remarks>
    Private Sub SystemCheckByKey_SMMSe_101(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        ' When SystemCheckByKey_SMMSe_ForHWM returns True, the item stays as that call leaves it:
        ' no limit is chosen here, no comparison is made, and nothing is written back to _results
        ' by this method.
        If Me.SystemCheckByKey_SMMSe_ForHWM(target, itemKey) Then Exit Sub ''HWM is different value

        ''First implementation guard statement
        Dim Res100 As Decimal = 0D
        Dim Res101 As Decimal = 0D
        Dim checkItem As SystemCheckList.CheckItem
        checkItem = New SystemCheckList.CheckItem
        ' Res100 and Res101 stay 0 when the stored result is missing, so every tier test below of
        ' the form Res < Condi1 then takes the first tier whenever Condi1 is positive; for
        ' example, with Condi1 = 5 and no Ou_落差最大値 result, Iu_落差最大値_Ouより上 gets Limit1.
        If Me._results.GetItemByItemKey(SystemCheckKeys.第一分岐後の最遠相当長Li, checkItem) Then Res100 = checkItem.Value
        checkItem = New SystemCheckList.CheckItem
        If Me._results.GetItemByItemKey(SystemCheckKeys.Ou_落差最大値, checkItem) Then Res101 = checkItem.Value


        '' Value of outdoorunit capacitycode.
        Dim ouCapacityCode As Decimal
        ' The capacity code starts from the master of the first outdoor unit and is replaced by
        ' SetOutdoorUnit's code when one is set; the same precedence is used below for
        ' MaxRealLength, MaxEquivalentLength and LimitRefregarant.
        ouCapacityCode = _tubingSystem.OutdoorUnits.First.Master.CapacityCode
        If IsNothing(_tubingSystem.SetOutdoorUnit) = False Then
            ouCapacityCode = _tubingSystem.SetOutdoorUnit.CapacityCode
        End If

        ''Get if PMV Is connect
        Dim bIsPMVConnect As Boolean = False
        ' The loop stops at the first indoor unit with PMVConnect; with no indoor units the flag
        ' stays False, and the PMV cases below then leave the limit as it came.
        For Each iu In _tubingSystem.IndoorUnits
            If iu.PMVConnect = True Then
                bIsPMVConnect = True
                Exit For
            End If
        Next

        _tubingSystem.IsMixedDxInterFace()
        Dim bIsWithDxCoil As Boolean = False


        '' if [DX interface is connected] or [Tc control strategy indoor unit is contained in DX mixed ]. Return true.
        Dim bDxMixedAnd100C1_3 As Boolean = False

        '' When connect the DX or DX KIT.
        If GlobalModule.SelectableDxRegion = True AndAlso _tubingSystem.IsMixedTCTCDxInterFace Then
            '' Check if the KIT is U-type  Exception Rule.
            If _tubingSystem.isUtypeDxKit0to10 = True Then
                bDxMixedAnd100C1_3 = True
            Else
                ' Outside the U-type kit case, DX mixing switches to the mixed tables only when
                ' zoning temperature control is TA; any other zoning leaves the flag False, and
                ' the ordinary per-unit limits apply.
                If _tubingSystem.ZoningTemperatureControl = ZoningTempControls.TA Then
                    bDxMixedAnd100C1_3 = True
                End If
            End If

        End If

        Dim isHWM As Boolean = _tubingSystem.IsMixedDxInterFaceNA()





        ' Each key chooses where its limit comes from; a key with an empty case, or a tier test
        ' that matches no tier, keeps whatever Limit the item arrived with, and IsGreater stays as
        ' it came unless a case sets it.
        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                ' Among the count keys only the indoor count gets a limit; the outdoor count only
                ' gets its unit label, so with a zero incoming limit it is not checked.
                target.Unit = "Unit"
            Case SystemCheckKeys.Iu_接続台数
                target.Limit = Me.getMaxIndoorCount(False, 0D)
                target.Unit = "Unit"
            Case SystemCheckKeys.Ou_馬力合計, SystemCheckKeys.Ou_冷房合計_kW, SystemCheckKeys.Ou_暖房合計_kW,
            SystemCheckKeys.Iu_冷房定格合計_kW, SystemCheckKeys.Iu_冷房補正合計_kW, SystemCheckKeys.Iu_暖房定格合計_kW, SystemCheckKeys.Iu_暖房補正合計_kW,
            SystemCheckKeys.Iu_容量コード合計, SystemCheckKeys.Ou_容量コード合計
                ''nop
            Case SystemCheckKeys.室内外容量比
                ' The ratio is checked against one bound at a time. Below the minimum, the limit
                ' becomes that minimum and IsGreater turns the final test into Value < Limit.
                ' Otherwise the maximum, which depends on Res101, is used with the default Value >
                ' Limit test. For example, with a minimum of 0.5 a value of 0.4 is an error, and
                ' with a maximum of 1.3 a value of 1.2 is not.
                Dim minValue As Double = Convert.ToDouble(_tubingSystem.GetCapacityRatioMin(Nothing, False))
                If Convert.ToDouble(target.Value) < minValue Then
                    target.Limit = CDec(minValue)
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, Res101, False)
                End If
            Case SystemCheckKeys.液管総延長_実長
                ' With no outdoor unit the liquid pipe total keeps its incoming limit.
                If _tubingSystem.OutdoorUnits.Count > 0 Then
                    If bIsWithDxCoil = True Then
                        target.Limit = target.LimitItem.Limit3
                    ElseIf bDxMixedAnd100C1_3 = True Then ''
                        ' A U-type kit gets a fixed limit of 100 instead of a table value.
                        If _tubingSystem.isUtypeDxKit0to10 = True Then
                            target.Limit = 100
                        Else
                            target.Limit = target.LimitItem.Limit3
                        End If

                    Else
                        ' Tiered by capacity code: a code below Condi1 takes Limit1, a code below
                        ' Condi2 takes Limit2, and a code at or above Condi2 leaves Limit
                        ' unchanged; for example, with Condi1 = 10 and Condi2 = 20, a code of 15
                        ' gives Limit2 and a code of 25 sets nothing.
                        If ouCapacityCode < target.LimitItem.Condi1 Then
                            target.Limit = target.LimitItem.Limit1
                        ElseIf ouCapacityCode < target.LimitItem.Condi2 Then
                            target.Limit = target.LimitItem.Limit2
                        End If
                    End If
                End If
            Case SystemCheckKeys.最遠配管長_実長
                If bIsWithDxCoil = True Then 'with dxcoil
                    target.Limit = target.LimitItem.Limit2
                ElseIf bDxMixedAnd100C1_3 = True Then 'Dx mixed tc
                    ' For a U-type kit this case sets nothing, so the furthest real length keeps
                    ' its incoming limit, unlike the equivalent-length case below, which fixes it
                    ' at 100.
                    If _tubingSystem.isUtypeDxKit0to10 = False Then target.Limit = target.LimitItem.Limit2
                Else
                    ' In the ordinary path the furthest real length comes from the outdoor unit
                    ' itself, not from the LimitItem table.
                    target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxRealLength
                    If IsNothing(_tubingSystem.SetOutdoorUnit) = False Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
                    End If
                End If
            Case SystemCheckKeys.最遠配管長_相当長
                If bIsWithDxCoil = True Then 'with dxcoil
                    target.Limit = target.LimitItem.Limit2
                ElseIf bDxMixedAnd100C1_3 = True Then
                    If _tubingSystem.isUtypeDxKit0to10 = True Then
                        target.Limit = 100
                    Else
                        target.Limit = target.LimitItem.Limit2
                    End If
                Else
                    target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxEquivalentLength
                    If IsNothing(_tubingSystem.SetOutdoorUnit) = False Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength
                    End If
                End If
            Case SystemCheckKeys.第一分岐後の最遠実長

            ' Res100 is the stored result of this same key, so the tier is chosen by the value
            ' already recorded for the item in _results.
            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                If bIsWithDxCoil = True Then
                    target.Limit = target.LimitItem.Limit3
                ElseIf bDxMixedAnd100C1_3 = True Then   'mixed 100c-1.3
                    If _tubingSystem.isUtypeDxKit0to10 = False Then
                        ' In the mixed table both tiers give Limit3, so Res100 matters only in
                        ' that a value at or above Condi2 leaves Limit unset.
                        If Res100 < target.LimitItem.Condi1 Then
                            target.Limit = target.LimitItem.Limit3 'first
                        ElseIf Res100 < target.LimitItem.Condi2 Then
                            target.Limit = target.LimitItem.Limit3 'second
                        End If

                    End If
                Else
                    ' Ordinary tiers: for example, with Condi1 = 40 and Condi2 = 90, a Res100 of
                    ' 50 gives Limit2 and a Res100 of 95 sets nothing.
                    If Res100 < target.LimitItem.Condi1 Then
                        target.Limit = target.LimitItem.Limit1
                    ElseIf Res100 < target.LimitItem.Condi2 Then
                        target.Limit = target.LimitItem.Limit2
                    End If
                End If
            Case SystemCheckKeys.室外機間の最遠相当長LO
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.メイン配管最大実長
                ' The main pipe real and equivalent lengths use the same capacity code tiers as
                ' the liquid pipe total.
                If ouCapacityCode < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf ouCapacityCode < target.LimitItem.Condi2 Then
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.メイン配管最大相当長
                If ouCapacityCode < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf ouCapacityCode < target.LimitItem.Condi2 Then
                    target.Limit = target.LimitItem.Limit2
                End If

            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                ' Limit1 is the default; a positive Limit2 means the table has an alternative,
                ' which only the DX cases select, while the ordinary path sets Limit1 again.
                target.Limit = target.LimitItem.Limit1
                If target.LimitItem.Limit2 > 0 Then
                    If bIsWithDxCoil = True Then 'with dxcoil
                        target.Limit = target.LimitItem.Limit2
                    ElseIf bDxMixedAnd100C1_3 = True Then 'Dx mixed tc
                        If _tubingSystem.isUtypeDxKit0to10 = False Then target.Limit = target.LimitItem.Limit2
                    Else
                        target.Limit = target.LimitItem.Limit1
                    End If
                End If
            ' Every key whose enum value falls within this range, ends included, is handled here
            ' and gets no limit.
            Case SystemCheckKeys.FS配管重量負荷バランス To SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下
                ''nop
            Case SystemCheckKeys.Ou_接続配管_最大相当長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.分岐部間の最大相当長
                ' Between branch parts the DX cases use Limit2 and the ordinary path uses Limit1;
                ' a U-type kit sets nothing.
                If bIsWithDxCoil = True Then 'with dxcoil
                    target.Limit = target.LimitItem.Limit2
                ElseIf bDxMixedAnd100C1_3 = True Then 'Dx mixed tc
                    If _tubingSystem.isUtypeDxKit0to10 = False Then target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.Ou_落差最大値, SystemCheckKeys.Ou_落差最小値
                ''nop
            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                ' Height above the outdoor unit is tiered on Res101 with no upper cut: for
                ' example, with Condi1 = 50, a Res101 of 30 gives Limit1 and a Res101 of 60 gives
                ' Limit2.
                If Res101 < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                If bIsWithDxCoil = True Then 'with dxcoil
                    target.Limit = target.LimitItem.Limit4
                ElseIf bDxMixedAnd100C1_3 = True Then 'Dx mixed tc
                    If _tubingSystem.isUtypeDxKit0to10 = True Then
                        ' A U-type kit gets a fixed limit of 40 for the lowest indoor unit.
                        target.Limit = 40
                    Else
                        ' As in the Li case, both tiers give the same column here, so a Res100 at
                        ' or above Condi2 leaves Limit unset.
                        If Res100 < target.LimitItem.Condi1 Then
                            target.Limit = target.LimitItem.Limit4
                        ElseIf Res100 < target.LimitItem.Condi2 Then
                            target.Limit = target.LimitItem.Limit4
                        End If
                    End If
                Else ''check low indoor unit
                    ' The build region is passed to SMMSe_LowestIUCheckCondi as the Middle East
                    ' flag. When that call returns True, Limit1 applies; otherwise Res101 below
                    ' Condi2 gives Limit2 and at or above it gives Limit3. For example, with
                    ' Condi2 = 30, a Res101 of 35 gives Limit3.
                    Dim bIsMiddleEast As Boolean = GlobalModule.GetBuildRegionKey = GlobalModule.FirstRegionKeys.MiddleEast
                    If Me.SMMSe_LowestIUCheckCondi(Res101, bIsMiddleEast, False) Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        If Res101 < target.LimitItem.Condi2 Then
                            target.Limit = target.LimitItem.Limit2
                        Else
                            target.Limit = target.LimitItem.Limit3
                        End If

                    End If
                End If
            Case SystemCheckKeys.Ou_Iu間落差_H1

            Case SystemCheckKeys.Iu間落差_H2

                ' The indoor height difference H2 uses Limit2 only when the outdoor position is
                ' Mixed and Limit1 for any other position.
                Dim ouPosition As GlobalModule.OuPositions = _tubingSystem.OutdoorunitPosition(False)
                If ouPosition = GlobalModule.OuPositions.Mixed Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit1
                End If


            Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上, SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下

            Case SystemCheckKeys.Ou間落差_H3
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4


            Case SystemCheckKeys.限界濃度
                ' The density limit comes from the owning document's properties for this checker's
                ' refrigerant type, converted to Decimal.
                target.Limit = CDec(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(Me._refrigerantType))
            Case SystemCheckKeys.追加冷媒量

            Case SystemCheckKeys.冷媒量合計
                ' The refrigerant total limit follows the same precedence as the capacity code:
                ' first outdoor unit's master, overridden by SetOutdoorUnit.
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.LimitRefregarant
                If IsNothing(_tubingSystem.SetOutdoorUnit) = False Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
                End If
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート, SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート

            Case SystemCheckKeys.PMV_Iu最大実長
                If bIsPMVConnect = True Then
                    ' The PMV maximum passes Limit1 through GetValueWithRule before use.
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                End If
            Case SystemCheckKeys.PMV_Iu最小実長
                If bIsPMVConnect = True Then
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    ' IsGreater makes this a minimum: the final test flags Value < Limit instead
                    ' of Value > Limit.
                    target.IsGreater = True
                End If
            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1, SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e,
                SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1, SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e

            Case SystemCheckKeys.Iu_PMV間最大落差

                ' The PMV height difference limit applies only when some indoor unit has a PMV
                ' connection; otherwise the incoming limit stays.
                If bIsPMVConnect = True Then
                    target.Limit = target.LimitItem.Limit1
                End If

            Case SystemCheckKeys.FSユニットグループ最大相当長

            Case SystemCheckKeys.Iu容量総和に対するWithDXCoil機容量合計の割合

            Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上, SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下

            Case SystemCheckKeys.HWM混在_HWM間落差

            Case SystemCheckKeys.ALL外調室内機間落差
                ''ALL外調 接続シーケンス図の採用（OA-Iu間有効機能）が Valid の場合、∞ で返す
                If _tubingSystem.IsMixedFreshAirIndoorUnit Then
                    target.Limit = target.LimitItem.Limit1
                End If

        End Select

        ' A zero limit means no check, and IsError keeps its incoming value. With IsLimitMinus the
        ' limit is treated as a depth below zero: a Limit of 40 gives rl = -40, so a Value of -45
        ' is an error and -35 is not. Otherwise IsGreater makes the limit a minimum, and the
        ' default makes it a maximum.
        If target.Limit <> 0 Then
            Dim rl As Decimal = target.Limit
            If target.IsLimitMinus = True Then
                rl = rl * (-1)
                target.IsError = target.Value < rl
            ElseIf target.IsGreater = True Then
                target.IsError = target.Value < rl
            Else
                target.IsError = target.Value > rl
            End If


        End If
        ' Write-back only replaces an entry already keyed by LimitItem.Order; when that order is
        ' absent the result reaches the caller only through the ByRef parameter.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results.Item(target.LimitItem.Order) = target
        End If
    End Sub

    Private Sub SystemCheckByKey_SMMSe_104(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        ' Same HWM hand-off and Res100/Res101 lookups as SystemCheckByKey_SMMSe_101; this variant
        ' has no DX-mixed or U-type branches, so each case chooses only between the DX-coil and
        ' ordinary paths.
        If Me.SystemCheckByKey_SMMSe_ForHWM(target, itemKey) Then Exit Sub ''HWM is different value

        ''First implementation guard statement
        Dim Res100 As Decimal = 0D
        Dim Res101 As Decimal = 0D
        Dim checkItem As SystemCheckList.CheckItem
        checkItem = New SystemCheckList.CheckItem
        If Me._results.GetItemByItemKey(SystemCheckKeys.第一分岐後の最遠相当長Li, checkItem) Then Res100 = checkItem.Value
        checkItem = New SystemCheckList.CheckItem
        If Me._results.GetItemByItemKey(SystemCheckKeys.Ou_落差最大値, checkItem) Then Res101 = checkItem.Value

        ' The capacity code here comes from GetOutdoorCapacityCode instead of the
        ' master/SetOutdoorUnit lookup used in the 101 variant.
        Dim ouCapacityCode As Decimal = Me.GetOutdoorCapacityCode


        ''Get if PMV Is connect
        Dim bIsPMVConnect As Boolean = False
        ' The loop stops at the first PMV-connected indoor unit; with none, the PMV cases below
        ' keep their incoming limits.
        For Each iu In _tubingSystem.IndoorUnits
            If iu.PMVConnect = True Then
                bIsPMVConnect = True
                Exit For
            End If
        Next

        _tubingSystem.IsMixedDxInterFace()
        Dim bIsWithDxCoil As Boolean = False

        Dim isHWM As Boolean = _tubingSystem.IsMixedDxInterFaceNA()
        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                target.Unit = "Unit"
            Case SystemCheckKeys.Iu_接続台数
                target.Unit = "Unit"
                target.Limit = Me.getMaxIndoorCount(False, 0D)
            Case SystemCheckKeys.Ou_馬力合計, SystemCheckKeys.Ou_冷房合計_kW, SystemCheckKeys.Ou_暖房合計_kW,
            SystemCheckKeys.Iu_冷房定格合計_kW, SystemCheckKeys.Iu_冷房補正合計_kW, SystemCheckKeys.Iu_暖房定格合計_kW, SystemCheckKeys.Iu_暖房補正合計_kW,
            SystemCheckKeys.Iu_容量コード合計, SystemCheckKeys.Ou_容量コード合計
                ''nop
            Case SystemCheckKeys.室内外容量比
                ' Same one-bound ratio check as the 101 variant: below the minimum it becomes a
                ' minimum test, otherwise the Res101-dependent maximum applies.
                Dim minValue As Double = Convert.ToDouble(_tubingSystem.GetCapacityRatioMin(Nothing, False))
                If Convert.ToDouble(target.Value) < minValue Then
                    target.Limit = CDec(minValue)
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, Res101, False)
                End If
            Case SystemCheckKeys.液管総延長_実長
                If _tubingSystem.OutdoorUnits.Count > 0 Then
                    If bIsWithDxCoil = True Then
                        target.Limit = target.LimitItem.Limit3
                    Else
                        ' Capacity code below Condi1 gives Limit1, below Condi2 gives Limit2, and
                        ' at or above Condi2 leaves Limit unchanged.
                        If ouCapacityCode < target.LimitItem.Condi1 Then
                            target.Limit = target.LimitItem.Limit1
                        ElseIf ouCapacityCode < target.LimitItem.Condi2 Then
                            target.Limit = target.LimitItem.Limit2
                        End If
                    End If
                End If
            Case SystemCheckKeys.最遠配管長_実長
                If bIsWithDxCoil = True Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    ' The outdoor unit's own maximum lengths are used, with SetOutdoorUnit taking
                    ' precedence over the first unit's master.
                    target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxRealLength
                    If IsNothing(_tubingSystem.SetOutdoorUnit) = False Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
                    End If
                End If
            Case SystemCheckKeys.最遠配管長_相当長
                If bIsWithDxCoil = True Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxEquivalentLength
                    If IsNothing(_tubingSystem.SetOutdoorUnit) = False Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength
                    End If
                End If
            Case SystemCheckKeys.第一分岐後の最遠実長

            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                ' Tiers on this key's own stored result; at or above Condi2 the limit is not set.
                If Res100 < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf Res100 < target.LimitItem.Condi2 Then
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.室外機間の最遠相当長LO
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.メイン配管最大実長
                If ouCapacityCode < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf ouCapacityCode < target.LimitItem.Condi2 Then
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.メイン配管最大相当長
                If ouCapacityCode < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf ouCapacityCode < target.LimitItem.Condi2 Then
                    target.Limit = target.LimitItem.Limit2
                End If

            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1
                ' Limit1 is the default, and a positive Limit2 only matters on the DX-coil path.
                If target.LimitItem.Limit2 > 0 Then
                    If bIsWithDxCoil = True Then
                        target.Limit = target.LimitItem.Limit2
                    Else
                        target.Limit = target.LimitItem.Limit1
                    End If
                End If
            Case SystemCheckKeys.FS配管重量負荷バランス To SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下
                ''nop
            Case SystemCheckKeys.Ou_接続配管_最大相当長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.分岐部間の最大相当長
                If bIsWithDxCoil = True Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit1
                End If

            Case SystemCheckKeys.Ou_落差最大値, SystemCheckKeys.Ou_落差最小値
                ''nop
            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                ' For example, with Condi1 = 50, a Res101 of 30 gives Limit1 and a Res101 of 60
                ' gives Limit2.
                If Res101 < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                If bIsWithDxCoil = True Then
                    target.Limit = target.LimitItem.Limit4
                Else
                    ' The region is not consulted here: False is passed as the Middle East flag,
                    ' so only Res101 decides between Limit1 and the Condi2 tiers.
                    If Me.SMMSe_LowestIUCheckCondi(Res101, False, False) Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        If Res101 < target.LimitItem.Condi2 Then
                            target.Limit = target.LimitItem.Limit2
                        Else
                            target.Limit = target.LimitItem.Limit3
                        End If

                    End If
                End If
            Case SystemCheckKeys.Ou_Iu間落差_H1

            Case SystemCheckKeys.Iu間落差_H2

                ' Mixed outdoor position selects Limit2; any other position selects Limit1.
                Dim ouPosition As GlobalModule.OuPositions = _tubingSystem.OutdoorunitPosition(False)
                If ouPosition = GlobalModule.OuPositions.Mixed Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上, SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下

            Case SystemCheckKeys.Ou間落差_H3
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4

            Case SystemCheckKeys.限界濃度
                ' The density limit comes from the document properties for this checker's
                ' refrigerant type.
                target.Limit = CDec(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(Me._refrigerantType))
            Case SystemCheckKeys.追加冷媒量

            Case SystemCheckKeys.冷媒量合計
                ' The refrigerant total limit comes from the first outdoor unit's master unless
                ' SetOutdoorUnit is set.
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.LimitRefregarant
                If IsNothing(_tubingSystem.SetOutdoorUnit) = False Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
                End If
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート, SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート

            Case SystemCheckKeys.PMV_Iu最大実長
                If bIsPMVConnect = True Then
                    ' Unlike the 101 variant, the PMV maximum uses Limit1 as stored, while the PMV
                    ' minimum below still goes through GetValueWithRule.
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.PMV_Iu最小実長
                If bIsPMVConnect = True Then
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If
            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1, SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e,
                SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1, SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e

            Case SystemCheckKeys.Iu_PMV間最大落差
                If bIsPMVConnect = True Then
                    target.Limit = target.LimitItem.Limit1
                End If

            Case SystemCheckKeys.FSユニットグループ最大相当長

            Case SystemCheckKeys.Iu容量総和に対するWithDXCoil機容量合計の割合

            Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上, SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下,
                 SystemCheckKeys.HWM混在_HWM_室内機間落差H5

            Case SystemCheckKeys.HWM混在_HWM間落差

            Case SystemCheckKeys.ALL外調室内機間落差
                ''ALL外調 接続シーケンス図の採用（OA-Iu間有効機能）が Valid の場合、∞ で返す
                If _tubingSystem.IsMixedFreshAirIndoorUnit Then
                    target.Limit = target.LimitItem.Limit1
                End If

        End Select

        ' Same comparison as the 101 variant: a zero limit skips the check, IsLimitMinus negates
        ' the limit for a below-zero test, and IsGreater turns it into a minimum.
        If target.Limit <> 0 Then
            Dim rl As Decimal = target.Limit
            If target.IsLimitMinus = True Then
                rl = rl * (-1)
                target.IsError = target.Value < rl
            ElseIf target.IsGreater = True Then
                target.IsError = target.Value < rl
            Else
                target.IsError = target.Value > rl
            End If
        End If
        ' Only an existing entry under LimitItem.Order is replaced; otherwise only the ByRef item
        ' carries the result.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results.Item(target.LimitItem.Order) = target
        End If
    End Sub

End Class
