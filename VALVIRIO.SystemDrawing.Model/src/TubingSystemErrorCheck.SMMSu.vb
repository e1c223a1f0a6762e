' Picks the limit for one system check item on two outdoor-unit system families and flags the item
' when its measured value breaks that limit. Each routine reads two earlier results, with item
' keys 1034 and 1035, as inputs. It chooses a limit for the given check key from the outdoor unit
' master, the tubing system state or the item's own LimitItem tiers. It then runs the same
' comparison and writes the item back into _results under its order key. The SMMSu routine first
' offers the item to SystemCheckByKey_SMMSu_ForHWM and, for two system categories, to
' SystemCheckByKey_SMMSinf_602, and only checks the item itself when neither takes it.
Imports System.Linq
Imports TD.SandDBS
Imports TD.SandDBS.MstKey
Imports System.Data
Imports VALVIRIO.SystemDrawing.Model.ErrorCheck
Imports VALVIRIO.SystemDrawing.Model.ErrorChk


Partial Public Class TubingSystemErrorCheck

    ''' <summary>
    ''' SMMS:「空調(標準)」系統･「空調(気調)」系統
    ''' </summary>
    Private Sub SystemCheckByKey_SMMS7_All_Outside_Air_603(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        ' Both inputs stay zero when _results holds no item for key 1034 or 1035, so any later
        ' comparison against them treats a missing result as zero.
        Dim val_VelocityFlowChanger = Decimal.Zero
        Dim val_LineDiameter = Decimal.Zero
        ' A new CheckItem is created before each lookup, so the second lookup does not start from
        ' the item the first one filled.
        Dim item = New SystemCheckList.CheckItem
        If _results.GetItemByItemKey(1034, item) Then
            val_VelocityFlowChanger = item.Value
        End If
        item = New SystemCheckList.CheckItem
        If _results.GetItemByItemKey(1035, item) Then
            val_LineDiameter = item.Value
        End If

        Dim module_OuKeyMain_Capa = _tubingSystem.OutdoorUnits.First.Master.CapacityCode
        Dim module_OuKeySet_Capa = If(_tubingSystem.SetOutdoorUnit IsNot Nothing, _tubingSystem.SetOutdoorUnit.CapacityCode, Nothing)

        Select Case itemKey
            Case SystemCheckKeys.Ou_台数 'N_Ou_Unit
                target.Unit = "Unit"
            Case SystemCheckKeys.Iu_接続台数 'N_Iu_Unit_Total_1_32_2stage
                ' The connected-indoor-unit limit comes from getMaxIndoorCount with no extra
                ' capacity; Unit only sets the label shown with the value.
                target.Limit = getMaxIndoorCount(False, Decimal.Zero)
                target.Unit = "Unit"

            Case SystemCheckKeys.室内外容量比 'R_Capacitysum_Capacitysum
                ' The limit depends on which side the ratio falls. Below the minimum, the minimum
                ' becomes the limit and IsGreater makes the check fail on values under it. For
                ' example, with a minimum of 50 and a value of 45, the limit is 50 and 45 < 50
                ' sets IsError. Otherwise the maximum, which also depends on the line diameter
                ' result, is the upper limit.
                Dim minRatio As Double = Convert.ToDouble(_tubingSystem.GetCapacityRatioMin(Nothing, False))
                If Convert.ToDouble(target.Value) < minRatio Then
                    target.Limit = CDec(minRatio)
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, val_LineDiameter, False)
                End If

            Case SystemCheckKeys.液管総延長_実長 'L_Ell_Real
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.最遠配管長_実長 'L_F1_Real
                ' The first outdoor unit's master gives the default. When a set outdoor unit
                ' exists, its value replaces that default.
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxRealLength
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength

            Case SystemCheckKeys.最遠配管長_相当長 'L_F1_Equiv
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxEquivalentLength
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength

            Case SystemCheckKeys.第一分岐後の最遠相当長Li 'L_F2_Equiv
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.メイン配管最大実長
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.メイン配管最大相当長
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長 'L_Fs_Iu_Max_Real
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.分岐部間の最大相当長
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Iu_落差最大値_Ouより上 'H_IU_OU_Above
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Iu_落差最小値_Ouより下 'H_IU_OU_Below
                target.Limit = target.LimitItem.Limit1


            Case SystemCheckKeys.Iu間落差_H2
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.限界濃度 'C_limit
                ' The limit density comes from the owning document's properties for the
                ' refrigerant type held by this checker.
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)

            Case SystemCheckKeys.冷媒量合計 'M_Slim
                ' The refrigerant total limit follows the same pattern: the first outdoor unit's
                ' master, overridden by the set outdoor unit when one exists.
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.LimitRefregarant
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant

            Case SystemCheckKeys.ALL外調室内機間落差
                target.Limit = target.LimitItem.Limit1

            ' These keys set no limit here. The comparison below uses whatever Limit the item
            ' arrived with, and skips the check when that limit is zero.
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
            Case SystemCheckKeys.シングルFSユニットから分岐後のFS_室内ユニット最大相当長
            Case SystemCheckKeys.FSユニット3シリーズ_Iu間の最大実長
            Case SystemCheckKeys.FSユニット4シリーズ_Iu間の最大実長
            Case SystemCheckKeys.分岐管_FSユニット4シリーズ間の最遠相当長
            Case SystemCheckKeys.マルチポートFS_Iu最大実長
            Case SystemCheckKeys.Ou_接続配管_最大相当長
            Case SystemCheckKeys.Ou_落差最大値
            Case SystemCheckKeys.Ou_落差最小値
            Case SystemCheckKeys.Ou_Iu間落差_H1
            Case SystemCheckKeys.Ou間落差_H3
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
            Case SystemCheckKeys.追加冷媒量
        End Select

        ' A zero limit means "no check", and IsError keeps its incoming value. With IsLimitMinus
        ' the limit is negated and values under it fail: for a limit of 5, a value of -6 < -5 is
        ' an error. With IsGreater the limit is a minimum. Otherwise it is a maximum: for a limit
        ' of 50, a value of 51 is an error.
        If target.Limit <> Decimal.Zero Then
            Dim limitVal = target.Limit
            If target.IsLimitMinus Then
                limitVal = limitVal * (-1)
                target.IsError = target.Value < limitVal
            ElseIf target.IsGreater Then
                target.IsError = target.Value < limitVal
            Else
                target.IsError = target.Value > limitVal
            End If
        End If

        ' The item is stored back only when its order key already exists in _results, so this
        ' routine never adds new entries.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results.Item(target.LimitItem.Order) = target
        End If

    End Sub

    ''' <summary>
    ''' SMMSu
    ''' </summary>
    Private Sub SystemCheckByKey_SMMSu_801(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        ' When the SystemCheckByKey_SMMSu_ForHWM routine reports that it handled the key, nothing
        ' below runs, including the write-back.
        If SystemCheckByKey_SMMSu_ForHWM(target, itemKey) Then
            Return
        End If

        ' Systems in the SMMS_Infinity_SystemCategory or XCT_CoolingOnly category are checked
        ' entirely by SystemCheckByKey_SMMSinf_602. This also covers systems with no
        ' SystemDivision, which are excluded from this hand-off by the Nothing test.
        If _tubingSystem.SystemDivision IsNot Nothing AndAlso
           (_tubingSystem.SystemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.SMMS_Infinity_SystemCategory _
            OrElse _tubingSystem.SystemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.XCT_CoolingOnly
           ) Then
            SystemCheckByKey_SMMSinf_602(target, itemKey)
            Return
        End If


        ' Both values default to zero when the result for key 1034 or 1035 is missing. A zero
        ' input therefore always falls into the lowest Condi tier below, if Condi1 is positive.
        Dim val_VelocityFlowChanger = Decimal.Zero
        Dim val_LineDiameter = Decimal.Zero
        Dim item = New SystemCheckList.CheckItem
        If _results.GetItemByItemKey(1034, item) Then
            val_VelocityFlowChanger = item.Value
        End If
        item = New SystemCheckList.CheckItem
        If _results.GetItemByItemKey(1035, item) Then
            val_LineDiameter = item.Value
        End If


        ' Without an outdoor master, the item is left unchecked and is not written back to
        ' _results.
        Dim module_OuSpec = _tubingSystem.GetSystemOuMaster()
        If module_OuSpec Is Nothing Then
            Return
        End If

        ' The capacity code of the system outdoor master selects the main pipe length tier further
        ' down.
        Dim module_OuKey_Capa_Total = module_OuSpec.CapacityCode


        ' True as soon as any indoor unit has PMVConnect set. Only the PMV length checks use it.
        Dim module_PMV_IuExists As Boolean = False
        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
            If iu.PMVConnect Then
                module_PMV_IuExists = True
                Exit For
            End If
        Next
        Dim module_Pmv_Df_tc_Only = _tubingSystem.IsMixedDxInterFace()


        ' module_UTypeMix_Use_TG switches several length and height checks to the TG rule set
        ' described in the comment below.
        Dim module_MxedTCTC_Dx = False
        Dim module_UTypeMix_Use_TG = False
        ' U-type mixing uses the TG rules only when a DX region is selectable,
        ' OBDALIA/OBDALIA-DX interfaces are mixed, and either the U-type DX kit is 0 to 10 or
        ' zoning is controlled at zone level.
        If GlobalModule.SelectableDxRegion() Then
            If _tubingSystem.IsMixedTCTCDxInterFace() Then
                If _tubingSystem.isUtypeDxKit0to10() Then
                    module_UTypeMix_Use_TG = True
                Else
                    If _tubingSystem.ZoningTemperatureControl = GlobalModule.ZoningTemperatureControlKind.ControlZoneLevel Then
                        module_UTypeMix_Use_TG = True
                    End If
                End If
            End If
        End If

        '----------------------------------------------------------
        Select Case itemKey
            ' Unit is only a display label. The outdoor unit count gets no limit here.
            Case SystemCheckKeys.Ou_台数
                target.Unit = "Unit"
            Case SystemCheckKeys.Iu_接続台数
                ' The indoor unit count limit comes from getMaxIndoorCount with no extra capacity.
                target.Limit = getMaxIndoorCount(False, Decimal.Zero) 'NoSB
                target.Unit = "Unit"
            ' The totals listed here get no limit here; any limit they arrived with is still
            ' applied by the comparison at the end.
            Case SystemCheckKeys.Ou_馬力合計,
                      SystemCheckKeys.Ou_冷房合計_kW,
                      SystemCheckKeys.Ou_暖房合計_kW,
                      SystemCheckKeys.Iu_冷房定格合計_kW,
                      SystemCheckKeys.Iu_冷房補正合計_kW,
                      SystemCheckKeys.Iu_暖房定格合計_kW,
                      SystemCheckKeys.Iu_暖房補正合計_kW,
                      SystemCheckKeys.Iu_容量コード合計,
                      SystemCheckKeys.Ou_容量コード合計

            Case SystemCheckKeys.室内外容量比 'R_Capacitysum_Capacitysum
                ' This uses the same two-sided rule as the SMMS7 routine. Below the minimum, the
                ' minimum becomes a lower bound through IsGreater. Otherwise the maximum, which
                ' depends on the line diameter result, is the upper bound.
                Dim minRatio As Double = Convert.ToDouble(_tubingSystem.GetCapacityRatioMin(Nothing, False))
                If Convert.ToDouble(target.Value) < minRatio Then
                    target.Limit = CDec(minRatio)
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, val_LineDiameter, False)
                End If


            ' Under the TG rules, a U-type DX kit 0 to 10 system uses a fixed 100 and other TG
            ' systems use Limit3. Outside the TG rules, a set outdoor master uses Limit2 and a
            ' single one uses Limit1.
            Case SystemCheckKeys.液管総延長_実長 'L_Ell_Real
                If module_MxedTCTC_Dx Then
                    target.Limit = target.LimitItem.Limit3
                Else
                    If module_UTypeMix_Use_TG Then
                        If _tubingSystem.isUtypeDxKit0to10() Then
                            target.Limit = 100
                        Else
                            target.Limit = target.LimitItem.Limit3
                        End If
                    Else
                        If module_OuSpec.SetFlag Then
                            target.Limit = target.LimitItem.Limit2
                        Else
                            target.Limit = target.LimitItem.Limit1
                        End If
                    End If
                End If


            ' Under the TG rules with a U-type DX kit 0 to 10, no limit is set, so the item keeps
            ' its incoming limit. Otherwise the TG rules use Limit2, and the normal rule takes the
            ' master's MaxRealLength.
            Case SystemCheckKeys.最遠配管長_実長 'L_F1_Real
                If module_MxedTCTC_Dx Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    If module_UTypeMix_Use_TG Then
                        If Not _tubingSystem.isUtypeDxKit0to10() Then
                            target.Limit = target.LimitItem.Limit2
                        End If
                    Else
                        target.Limit = module_OuSpec.MaxRealLength
                    End If
                End If

            ' This matches the real-length rule, except that the U-type DX kit 0 to 10 case gets a
            ' fixed 100 and the normal rule uses MaxEquivalentLength.
            Case SystemCheckKeys.最遠配管長_相当長 'L_F1_Equiv
                If module_MxedTCTC_Dx Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    If module_UTypeMix_Use_TG Then
                        If _tubingSystem.isUtypeDxKit0to10() Then
                            target.Limit = 100
                        Else
                            target.Limit = target.LimitItem.Limit2
                        End If
                    Else
                        target.Limit = module_OuSpec.MaxEquivalentLength
                    End If
                End If

            ' No limit is set for this key.
            Case SystemCheckKeys.第一分岐後の最遠実長 '<入力しない>
            ' The velocity flow changer result picks the tier. For example, with Condi1 = 10,
            ' Condi2 = 20 and a value of 15, the normal rule gives Limit2. A value of 20 or more
            ' matches neither tier and leaves Limit unchanged. Under the TG rules both tiers give
            ' Limit3.
            Case SystemCheckKeys.第一分岐後の最遠相当長Li 'L_F2_Equiv
                If module_MxedTCTC_Dx Then
                    target.Limit = target.LimitItem.Limit3
                Else
                    If module_UTypeMix_Use_TG Then
                        If Not _tubingSystem.isUtypeDxKit0to10() Then
                            If val_VelocityFlowChanger < target.LimitItem.Condi1 Then
                                target.Limit = target.LimitItem.Limit3
                            ElseIf val_VelocityFlowChanger < target.LimitItem.Condi2 Then
                                target.Limit = target.LimitItem.Limit3
                            End If
                        End If
                    Else
                        If val_VelocityFlowChanger < target.LimitItem.Condi1 Then
                            target.Limit = target.LimitItem.Limit1
                        ElseIf val_VelocityFlowChanger < target.LimitItem.Condi2 Then
                            target.Limit = target.LimitItem.Limit2
                        End If
                    End If
                End If

            ' Keys with no code of their own in the Select block do nothing. Only the named keys
            ' set a limit.
            Case SystemCheckKeys.室外機間の最遠相当長LO
                target.Limit = target.LimitItem.Limit1

            ' The outdoor capacity code picks one of up to three tiers. A Condi3 of zero disables
            ' the third tier. For example, with Condi1 = 10, Condi2 = 20, Condi3 = 0 and a code of
            ' 25, no tier matches and Limit keeps its incoming value.
            Case SystemCheckKeys.メイン配管最大実長
                If module_OuKey_Capa_Total < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf module_OuKey_Capa_Total < target.LimitItem.Condi2 Then
                    target.Limit = target.LimitItem.Limit2
                ElseIf target.LimitItem.Condi3 <> Decimal.Zero AndAlso module_OuKey_Capa_Total < target.LimitItem.Condi3 Then
                    target.Limit = target.LimitItem.Limit3
                End If

            Case SystemCheckKeys.メイン配管最大相当長
                If module_OuKey_Capa_Total < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf module_OuKey_Capa_Total < target.LimitItem.Condi2 Then
                    target.Limit = target.LimitItem.Limit2
                ElseIf target.LimitItem.Condi3 <> Decimal.Zero AndAlso module_OuKey_Capa_Total < target.LimitItem.Condi3 Then
                    target.Limit = target.LimitItem.Limit3
                End If

            ' This follows the TG pattern of the far real length: Limit2 for TG systems without a
            ' U-type DX kit 0 to 10, nothing for those with one, and Limit1 outside the TG rules.
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                If module_MxedTCTC_Dx Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    If module_UTypeMix_Use_TG Then
                        If Not _tubingSystem.isUtypeDxKit0to10() Then
                            target.Limit = target.LimitItem.Limit2
                        End If
                    Else
                        target.Limit = target.LimitItem.Limit1
                    End If
                End If
            ' The five FS keys before the Ou_接続配管_最大相当長 case get no limit of their own. VB cases
            ' do not fall through, so only the L_O key takes Limit1.
            Case SystemCheckKeys.ＦＳコモンから下位分岐までの管台数制限
            Case SystemCheckKeys.ＦＳコモンから下位分岐までの総実長制限
            Case SystemCheckKeys.ＦＳユニットの接続条件
            Case SystemCheckKeys.ＦＳ接続Ou間総実長
            Case SystemCheckKeys.ＦＳ接続Ou間総高低差
            Case SystemCheckKeys.Ou_接続配管_最大相当長 'L_O
                target.Limit = target.LimitItem.Limit1

            ' This uses the same TG pattern as the terminal-branch length: Limit2, nothing, or
            ' Limit1.
            Case SystemCheckKeys.分岐部間の最大相当長
                If module_MxedTCTC_Dx Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    If module_UTypeMix_Use_TG Then
                        If Not _tubingSystem.isUtypeDxKit0to10() Then
                            target.Limit = target.LimitItem.Limit2
                        End If
                    Else
                        target.Limit = target.LimitItem.Limit1
                    End If
                End If

            Case SystemCheckKeys.Ou_落差最大値 'H_OU_OU_Upper
            Case SystemCheckKeys.Ou_落差最小値 'H_OU_OU_Lower

            Case SystemCheckKeys.Iu_落差最大値_Ouより上 'H_IU_OU_Above
                ' bl_IsTCOnly holds when the cooling capacity ratio is at most 1.05. A line
                ' diameter at or above Condi1 skips all the tests below and takes Limit3.
                Dim bl_IsTCOnly = _tubingSystem.CapacityRatio(GlobalModule.CoolHeatKeys.冷房) <= 1.05
                If val_LineDiameter < target.LimitItem.Condi1 Then
                    Dim bl_MainSetAndSameLevelFills As Boolean = False
                    Dim bl_In_Or_Ex_Exists As Boolean = False

                    bl_MainSetAndSameLevelFills = module_OuSpec.SetFlag

                    ' Only units with FSStartEnd count. bl_In_Or_Ex_Exists needs at least one such
                    ' unit, and every one of them must also be FSCommon and FSStartEndSameLevel.
                    ' For example, with 3 FS units of which 2 are common and same-level, the flag
                    ' stays False.
                    Dim ious = _tubingSystem.IndoorUnits.Where(Function(iu As IndoorUnit)
                                                                   Return iu.FSStartEnd
                                                               End Function)
                    Dim FsIus = 0
                    Dim FsSameLevelIus = 0
                    If ious IsNot Nothing Then
                        FsIus = ious.Count()
                        FsSameLevelIus = ious.Where(Function(iu As IndoorUnit)
                                                        Return iu.FSCommon AndAlso iu.FSStartEndSameLevel
                                                    End Function).Count()
                    End If
                    If FsIus > 0 AndAlso FsIus = FsSameLevelIus Then
                        bl_In_Or_Ex_Exists = True
                    End If
                    ' Despite its name, this flag is True only when no indoor unit has HeatPump
                    ' set.
                    Dim bl_HP_IduExists As Boolean = Not _tubingSystem.IndoorUnits.Where(Function(iu As IndoorUnit) iu.HeatPump).Any()

                    ' The list holds the single type number 3, so the flag turns False when any
                    ' indoor unit's master division TypeEnum equals 3.
                    Dim Utype_Usg = New List(Of Integer)
                    Utype_Usg.Add(3)
                    Dim bl_isNoUsgDxKit = True
                    If Utype_Usg.Any Then
                        If _tubingSystem.IndoorUnits.Where(Function(iu As IndoorUnit) Utype_Usg.Contains(iu.MasterDivision.TypeEnum())).Any Then
                            bl_isNoUsgDxKit = False
                        End If
                    End If

                    ' Limit1 needs all five conditions together. Failing any one of them falls
                    ' back to Limit2.
                    If bl_IsTCOnly AndAlso bl_MainSetAndSameLevelFills AndAlso bl_In_Or_Ex_Exists AndAlso bl_HP_IduExists AndAlso bl_isNoUsgDxKit Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        target.Limit = target.LimitItem.Limit2
                    End If
                Else
                    target.Limit = target.LimitItem.Limit3
                End If

            ' Under the TG rules, a U-type DX kit 0 to 10 system gets a fixed 40. Other TG systems
            ' get Limit4 in either velocity tier, or nothing when the value is at or above Condi2.
            ' Outside the TG rules, a main pipe size-up takes Limit1, and the line diameter result
            ' otherwise picks Limit2 or Limit3.
            Case SystemCheckKeys.Iu_落差最小値_Ouより下 'H_IU_OU_Below
                If module_MxedTCTC_Dx Then
                    target.Limit = target.LimitItem.Limit4
                Else
                    If module_UTypeMix_Use_TG Then
                        If _tubingSystem.isUtypeDxKit0to10() Then
                            target.Limit = 40
                        ElseIf val_VelocityFlowChanger < target.LimitItem.Condi1 Then
                            target.Limit = target.LimitItem.Limit4
                        ElseIf val_VelocityFlowChanger < target.LimitItem.Condi2 Then
                            target.Limit = target.LimitItem.Limit4
                        End If
                    Else
                        If _tubingSystem.isSMMSu_MainPipeSizeUp(True) Then
                            target.Limit = target.LimitItem.Limit1
                        Else
                            If val_LineDiameter < target.LimitItem.Condi1 Then
                                target.Limit = target.LimitItem.Limit2
                            Else
                                target.Limit = target.LimitItem.Limit3
                            End If
                        End If
                    End If
                End If

            Case SystemCheckKeys.Ou_Iu間落差_H1

            Case SystemCheckKeys.Iu間落差_H2
                Dim bl_NoHotWaterModule As Boolean = False
                ' The aggregated indoor/outdoor capacity ratio is compared with 105.0 here. A
                ' value above it selects Limit2.
                Dim bl_CapacityRatioOver As Boolean = Convert.ToDouble(GetAggregateValue(SystemCheckKeys.室内外容量比)) > 105.0
                bl_NoHotWaterModule = Not IsExistIduType(GlobalModule.IndoorunitTypes.HotWaterModule)
                Dim ouPosition As GlobalModule.OuPositions = _tubingSystem.OutdoorunitPosition(False)
                ' When any HotWaterModule indoor unit exists, no limit is set and the item keeps
                ' its incoming limit.
                If bl_NoHotWaterModule Then
                    If bl_CapacityRatioOver Then
                        target.Limit = target.LimitItem.Limit2
                    Else
                        target.Limit = target.LimitItem.Limit1
                    End If
                End If

            Case SystemCheckKeys.Ou間落差_H3
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4

            Case SystemCheckKeys.限界濃度 'C_limit
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)

            Case SystemCheckKeys.追加冷媒量

            Case SystemCheckKeys.冷媒量合計 'M_Slim
                ' The refrigerant total limit comes straight from the system outdoor master,
                ' covering single and set systems alike.
                target.Limit = module_OuSpec.LimitRefregarant

            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
            Case SystemCheckKeys.PMV_Iu最大実長
                ' Both PMV checks apply only when some indoor unit has PMVConnect. Limit1 passes
                ' through GetValueWithRule before use.
                If module_PMV_IuExists Then target.Limit = GetValueWithRule(target.LimitItem.Limit1)
            Case SystemCheckKeys.PMV_Iu最小実長
                ' IsGreater turns this limit into a minimum, so a PMV length shorter than it is
                ' flagged.
                If module_PMV_IuExists Then
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If
            ' The ALL外調機用 main pipe keys and the listed HWM and FS keys get no limit in this
            ' routine.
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
            Case SystemCheckKeys.HWM混在_HWM間落差


            Case SystemCheckKeys.ALL外調室内機間落差
                ' Only systems with mixed fresh-air indoor units get a limit here. Fresh-air units
                ' counted by MixedFreshAirIndoorUnitCount take priority with Limit2. U-type ones
                ' only get Limit1 when the first count is zero.
                If _tubingSystem.IsMixedFreshAirIndoorUnit Then
                    Dim module_FreshAirExists As Integer = _tubingSystem.MixedFreshAirIndoorUnitCount()    'SMMS_FreshAir
                    Dim module_FreshAirExists_Utype = _tubingSystem.MixedFreshAirIndoorUnitCount_Utype()
                    If module_FreshAirExists > 0 Then
                        target.Limit = target.LimitItem.Limit2
                    ElseIf module_FreshAirExists_Utype > 0 Then
                        target.Limit = target.LimitItem.Limit1
                    End If
                End If

        End Select

        ' This is the same comparison as the SMMS7 routine. A nonzero limit is negated for
        ' IsLimitMinus, acts as a minimum for IsGreater, and otherwise acts as a maximum.
        If target.Limit <> Decimal.Zero Then
            Dim limitVal = target.Limit
            If target.IsLimitMinus Then
                limitVal = limitVal * (-1)
                target.IsError = target.Value < limitVal
            ElseIf target.IsGreater Then
                target.IsError = target.Value < limitVal
            Else
                target.IsError = target.Value > limitVal
            End If
        End If

        ' Only an existing order key in _results is updated. An item whose order is absent gets
        ' its IsError set but is not stored.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results.Item(target.LimitItem.Order) = target
        End If

    End Sub

End Class
