' Sets the limit for one system check item and decides whether it is in error, for the SMMSu AFA,
' SMu Flx and SMu FlxAFA system types. Each full handler reads two earlier results from _results,
' the system's outdoor master and the spread of indoor-unit elevations. A Select Case on the item
' key then sets Limit, and sometimes WarnigLimit, IsGreater or IsError, from the item's LimitItem
' thresholds, the outdoor master or the document properties. A shared tail compares Value with
' Limit, taking IsLimitMinus and IsGreater into account, and writes the item back to _results
' under LimitItem.Order. The AFA handler first gives the HWM rules a chance to take the item, the
' FlxAFA handler runs only for the Japanese build region, and the Flx handler reuses the 801
' rules.
Imports Belnedex.DrawingObjects
Imports ST.SystemDrawing.Model
Imports VALVIRIO.Common

Partial Public Class TubingSystemErrorCheck

    ''' <summary>
    ''' Systeチェック　Key：SMMSu_AFA
    ''' </summary>
    ''' <param name="target">チェック項目</param>
    ''' <param name="itemKey">チェック項目Key</param>
    Private Sub SystemCheckByKey_SMMSuAFA_1002(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)
        ' A True result means the shared HWM check has already taken this item, so none of the
        ' limit logic below touches it.
        If SystemCheckByKey_SMMSu_ForHWM(target, itemKey) Then
            Return
        End If

        ' ecc is assigned only when an outdoor master exists, and it keys the Piping_Mainpipe
        ' lookup in the below-OU drop case.
        Dim ecc As Decimal
        ' The region is read once, and the China and Japanese branches in the cases below all test
        ' this value.
        Dim buildRegion = GlobalModule.GetBuildRegionKey()

        Dim mainSegliquid As Decimal = 0
        Dim systemHe As Decimal = 0

        Dim chk As SystemCheckList.CheckItem
        chk = Nothing
        ' The earlier results stored under item keys 1034 and 1035 seed mainSegliquid and
        ' systemHe. A missing result leaves that value at 0.
        If _results.GetItemByItemKey(1034, chk) Then
            mainSegliquid = chk.Value
        End If
        chk = Nothing
        If _results.GetItemByItemKey(1035, chk) Then
            systemHe = chk.Value
        End If
        ' Without an outdoor master, no case runs and the item is not written back to _results.
        Dim ouMst = Me._tubingSystem.GetSystemOuMaster()

        If ouMst IsNot Nothing Then

            ecc = ouMst.CapacityCode

            Dim ousort As Decimal = Decimal.MaxValue
            Dim maxiusort As Decimal = Decimal.MinValue

            ' Tracks the lowest and highest indoor-unit elevation in a single pass.
            For Each target1iu As IndoorUnit In _tubingSystem.IndoorUnits
                ousort = Math.Min(ousort, target1iu.Elevation)
                maxiusort = Math.Max(maxiusort, target1iu.Elevation)
            Next

            ' systemHe is replaced by the elevation spread, so the limits below use it and not the
            ' stored result. For example, elevations 2, -5 and 10 give |10 - (-5)| = 15.
            systemHe = Math.Abs(maxiusort - ousort)

            ' Cases with no body leave Limit as it came in, so the tail below still checks any
            ' limit the item already carries.
            Select Case itemKey

                Case SystemCheckKeys.Ou_台数
                    ' The count limit comes from the system division, and the unit label is set so
                    ' the result displays as a count.
                    target.Limit = _tubingSystem.SystemDivision.MaxOUCount
                    target.Unit = "Unit"
                Case SystemCheckKeys.Iu_接続台数
                    ' The indoor count limit comes from getMaxIndoorCount, called with False and
                    ' 0.
                    target.Limit = getMaxIndoorCount(False, 0)
                    target.Unit = "Unit"
                Case SystemCheckKeys.Ou_馬力合計, SystemCheckKeys.Ou_冷房合計_kW, SystemCheckKeys.Ou_暖房合計_kW,
                        SystemCheckKeys.Iu_冷房定格合計_kW, SystemCheckKeys.Iu_冷房補正合計_kW, SystemCheckKeys.Iu_暖房定格合計_kW,
                        SystemCheckKeys.Iu_暖房補正合計_kW, SystemCheckKeys.Iu_容量コード合計, SystemCheckKeys.Ou_容量コード合計
                    'なにもせず
                Case SystemCheckKeys.室内外容量比, SystemCheckKeys.CapacityRatio_HP_日本用
                    ' A ratio below the minimum becomes a lower-bound check. For example, with a
                    ' minimum of 0.5 and a value of 0.4, Limit becomes 0.5 with IsGreater, so the
                    ' tail flags 0.4 < 0.5. Otherwise the maximum is used, and it depends on the
                    ' elevation spread.
                    Dim mlt As Double = _tubingSystem.GetCapacityRatioMin(Nothing)
                    If Convert.ToDouble(target.Value) < mlt Then
                        target.Limit = mlt
                        target.IsGreater = True
                    Else
                        target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, systemHe)
                    End If

                Case SystemCheckKeys.CapacityRatio_Rank_日本用
                    ' A failed rank-limit lookup marks the item as an error. If Limit is nonzero
                    ' afterwards, the tail's comparison sets IsError again.
                    If Not GetCapacityRankRatioLimt(target, ouMst, systemHe) Then
                        target.IsError = True
                    End If

                ' China always uses Limit1. Elsewhere, one outdoor unit uses Limit1 and several
                ' use Limit2, unless Limit3 is nonzero: then Limit3 becomes the hard limit and
                ' Limit2 the warning level. With no outdoor units, Limit is left unchanged.
                Case SystemCheckKeys.液管総延長_実長
                    'l2は別途
                    If buildRegion = GlobalModule.FirstRegionKeys.China Then
                        target.Limit = target.LimitItem.Limit1
                    ElseIf _tubingSystem.OutdoorUnits.Count > 0 Then
                        If _tubingSystem.OutdoorUnits.Count = 1 Then
                            target.Limit = target.LimitItem.Limit1
                        Else
                            target.Limit = target.LimitItem.Limit2
                            If target.LimitItem.Limit3 <> 0 Then
                                target.Limit = target.LimitItem.Limit3
                                target.WarnigLimit = target.LimitItem.Limit2
                            End If
                        End If
                    End If

                Case SystemCheckKeys.最遠配管長_実長
                    ' Only China takes the real-length limit from the outdoor master; other
                    ' regions keep the incoming limit.
                    If buildRegion = GlobalModule.FirstRegionKeys.China Then
                        target.Limit = ouMst.MaxRealLength
                    End If

                Case SystemCheckKeys.最遠配管長_相当長
                    ' The equivalent-length limit always comes from the outdoor master, whatever
                    ' the region.
                    target.Limit = ouMst.MaxEquivalentLength

                Case SystemCheckKeys.第一分岐後の最遠実長
                    'l2は別途
                Case SystemCheckKeys.第一分岐後の最遠相当長Li
                    ' The thresholds are tested in order against the value from result 1034. For
                    ' example, with Condi1 40 and Condi2 90, a value of 60 selects Limit2; a value
                    ' of 90 or more leaves Limit unchanged.
                    If mainSegliquid < target.LimitItem.Condi1 Then
                        target.Limit = target.LimitItem.Limit1
                    ElseIf mainSegliquid < target.LimitItem.Condi2 Then
                        target.Limit = target.LimitItem.Limit2
                    End If

                Case SystemCheckKeys.室外機間の最遠相当長LO
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.メイン配管最大実長
                    'l1実
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.メイン配管最大相当長
                    'l1相当
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                    target.Limit = target.LimitItem.Limit1


                Case SystemCheckKeys.リニア途中制御弁間最大実長_L1実, SystemCheckKeys.リニア途中制御弁間最大実長_L1相当,
                         SystemCheckKeys.リニア途中制御弁間最大実長_L2R1実, SystemCheckKeys.リニア途中制御弁間最大実長_L2R2実,
                         SystemCheckKeys.リニア途中制御弁間最大実長_L2R1R2実, SystemCheckKeys.リニア途中制御弁間最大実長_L2R1相当,
                         SystemCheckKeys.リニア途中制御弁間最大実長_L2R2相当, SystemCheckKeys.リニア途中制御弁間最大実長_L2R1R2相当

                Case SystemCheckKeys.Ou_接続配管_最大相当長
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.分岐部間の最大相当長
                    '中国はl1eに統合、同じはず
                    If buildRegion = GlobalModule.FirstRegionKeys.China Then
                        target.Limit = target.LimitItem.Limit1
                    End If

                Case SystemCheckKeys.Ou_落差最大値, SystemCheckKeys.Ou_落差最小値
                'このシートでは見ない

                Case SystemCheckKeys.Iu_落差最大値_Ouより上

                    ' China uses a plain two-band choice on the elevation spread. For the Japanese
                    ' region the choice depends on the outdoor units and the capacity ratio. Any
                    ' other region leaves Limit unchanged.
                    If buildRegion <> GlobalModule.FirstRegionKeys.China Then
                        If buildRegion = GlobalModule.FirstRegionKeys.Japanese Then
                            ' A spread at or above Condi1 always takes Limit3. Below it, Limit1
                            ' applies only when all three conditions tested further down hold.
                            If systemHe < target.LimitItem.Condi1 Then
                                Dim dt = True
                                ''20230621
                                '[システムチェック【メイン配管の Ku管/Ru管の選定について】要件定義]
                                '前提）8-3.(1)ⅰ）の室外機が下の場合は、「ECC4」までUP対象とする
                                '（また室外機が上の場合は「ECC4」はUp対象外如何に変更無し）
                                '8-3.(1)ⅰ）その他の場合は現行通り
                                For Each target1ou As FixedOutdoorUnit In ouMst.SetOutdoorUnits.Values
                                    ' dt stays True only when no set outdoor unit has a capacity
                                    ' code below 3. The loop stops at the first unit that fails.
                                    If target1ou.CapacityCode < 3 Then
                                        dt = False
                                        Exit For
                                    End If
                                Next

                                ' Limit1 needs a cooling capacity ratio of at most 1.05, SetFlag
                                ' True and dt True. Failing any one of them selects Limit2.
                                If _tubingSystem.CapacityRatio(GlobalModule.CoolHeatKeys.冷房) <= 1.05 AndAlso ouMst.SetFlag AndAlso dt Then
                                    '20220927 冷暖フラグもとOu室内機間の落差が15m未満 ⇒ Down対象外
                                    '20220927 冷暖フラグもとOu室内機間の落差が15m以上 ⇒ Down対象　（変更なし）
                                    target.Limit = target.LimitItem.Limit1
                                Else
                                    'ここに入るときはUpと判断し更新する
                                    target.Limit = target.LimitItem.Limit2
                                End If
                            Else
                                target.Limit = target.LimitItem.Limit3
                            End If
                        End If
                    Else
                        ' China branch: a spread below Condi1 uses Limit1, otherwise Limit2.
                        If systemHe < target.LimitItem.Condi1 Then
                            target.Limit = target.LimitItem.Limit1
                        Else
                            target.Limit = target.LimitItem.Limit2
                        End If
                    End If


                Case SystemCheckKeys.Iu_落差最小値_Ouより下

                    If buildRegion <> GlobalModule.FirstRegionKeys.China Then
                        If buildRegion = GlobalModule.FirstRegionKeys.Japanese Then
                            If systemHe < target.LimitItem.Condi1 Then
                                Dim dt = False
                                ' dt can become True only outside renewal mode and when both the
                                ' system division and the main tube exist. Otherwise Limit2 is
                                ' chosen below.
                                If Not _tubingSystem.RenewalMode AndAlso _tubingSystem.SystemDivision IsNot Nothing AndAlso _tubingSystem.MainTube IsNot Nothing Then
                                    'SMMSu_AFAの日本3でのP,Q列e34検索条件でする
                                    '20230317 入力で決まるところもあると見つかったので昔値へ戻し出荷 
                                    Dim DT_key As Integer = _tubingSystem.SystemDivision.PipingTableKey
                                    ' The outdoor master's piping table key replaces the
                                    ' division's key whenever it is not the default value.
                                    If ouMst.PipingTableKey <> Nothing Then '20230428 コンストを直読みする
                                        DT_key = ouMst.PipingTableKey
                                    End If

                                    ' The query matches main-pipe rows on the outdoor capacity
                                    ' code and the chosen table key.
                                    Dim search = From n In FixedDatas.Piping_Mainpipe.Values Where n.CapacityHP = ecc AndAlso n.PipingTableKey = DT_key

                                    ' dt is True when the main tube's liquid size equals the
                                    ' liquid size of the first matching row.
                                    If search.Any AndAlso _tubingSystem.MainTube.GetPipeSize.Liquid = search.FirstOrDefault.Liquidsize Then
                                        dt = True
                                    End If

                                End If
                                ' Unlike the above-OU case, this case needs SetFlag to be False to
                                ' select Limit1, together with a ratio of at most 1.05 and a
                                ' matching main-pipe size.
                                If _tubingSystem.CapacityRatio(GlobalModule.CoolHeatKeys.冷房) <= 1.05 AndAlso Not ouMst.SetFlag AndAlso dt Then

                                    target.Limit = target.LimitItem.Limit1
                                Else
                                    'ここに入るときはUpと判断し更新する
                                    target.Limit = target.LimitItem.Limit2
                                End If
                            Else
                                target.Limit = target.LimitItem.Limit3
                            End If
                        End If
                    Else
                        If systemHe < target.LimitItem.Condi1 Then
                            target.Limit = target.LimitItem.Limit1
                        Else
                            target.Limit = target.LimitItem.Limit2
                        End If
                    End If


                Case SystemCheckKeys.Ou_Iu間落差_H1, SystemCheckKeys.Iu間落差_H2

                Case SystemCheckKeys.Ou間落差_H3
                    'ここは中国設定をそのまま
                    target.Limit = target.LimitItem.Limit1

                ' A count of mixed fresh-air indoor units above zero takes precedence and selects
                ' Limit2. Otherwise a U-type count above zero selects Limit1. With neither, Limit
                ' is unchanged.
                Case SystemCheckKeys.ALL外調室内機間落差
                    Dim lm1 = _tubingSystem.MixedFreshAirIndoorUnitCount
                    Dim lm2 = _tubingSystem.MixedFreshAirIndoorUnitCount_Utype
                    If lm1 > 0 Then
                        target.Limit = target.LimitItem.Limit2
                    ElseIf lm2 > 0 Then
                        target.Limit = target.LimitItem.Limit1
                    End If

                Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4


                Case SystemCheckKeys.限界濃度
                    ' The density limit is looked up in the document properties for the
                    ' refrigerant type of this check and converted to Decimal.
                    target.Limit = CDec(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType))


                Case SystemCheckKeys.追加冷媒量

                Case SystemCheckKeys.冷媒量合計
                    ' The refrigerant total is limited by the outdoor master's value.
                    target.Limit = ouMst.LimitRefregarant


                Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート,
                        SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
                '20230130　要求46で許容範囲追加によりいらなくなった


                Case SystemCheckKeys.PMV_Iu最大実長,
                         SystemCheckKeys.PMV_Iu最小実長
                    'シート上では同じなのでどちらでもいい

                Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1,
                         SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e,
                         SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1,
                         SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e
                    '20240409 見た目ALL外調機は別入力エリアがあるがチェックは普通のを見てΛなし(011_23-9-2)
                Case SystemCheckKeys.Iu_PMV間最大落差


                Case SystemCheckKeys.FSユニットグループ最大相当長

                Case SystemCheckKeys.Iu容量総和に対するWithDXCoil機容量合計の割合
                Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上, SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下,
                        SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上, SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下

            End Select

            '符号がついていれば符号つけなおす
            If target.Limit <> 0 Then
                ' Reached only when Limit is nonzero. A zero Limit leaves IsError as the case set
                ' it, for example the rank case's failure flag.
                Dim limit = target.Limit
                ' Example of a negative limit: with Limit 40 the bound becomes -40, and a Value of
                ' -45 is an error because -45 < -40.
                If target.IsLimitMinus Then
                    limit = limit * -1
                    target.IsError = target.Value < limit
                Else
                    '符号がないときはなるべく短いほうがOK(長いとNG)
                    If target.IsGreater Then
                        ' IsGreater turns Limit into a minimum, so values below it fail.
                        target.IsError = target.Value < limit
                    Else
                        ' Default rule: Limit is a maximum, so for example Value 55 against Limit
                        ' 50 is an error.
                        target.IsError = target.Value > limit
                    End If
                End If
            End If

            ' The updated item is stored back only when its order already has an entry; no new
            ' entry is ever added.
            If _results.ContainsKey(target.LimitItem.Order) Then
                _results(target.LimitItem.Order) = target
            End If
        End If
    End Sub

    ''' <summary>
    ''' Systeチェック　Key：SMSu_R
    ''' </summary>
    ''' <param name="target">チェック項目</param>
    ''' <param name="itemKey">チェック項目Key</param>
    Private Sub SystemCheckByKey_SMSuR_1003(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)
    End Sub

    ''' <summary>
    ''' Systeチェック　Key：SMu_Flx
    ''' </summary>
    ''' <param name="target">チェック項目</param>
    ''' <param name="itemKey">チェック項目Key</param>
    Private Sub SystemCheckByKey_SMu_Flx_1004(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)
        ' All SMu Flx checks follow the SMMSu 801 rules without change.
        SystemCheckByKey_SMMSu_801(target, itemKey)
    End Sub

    ''' <summary>
    ''' Systeチェック　Key：SMu_FlxAFA
    ''' </summary>
    ''' <param name="target">チェック項目</param>
    ''' <param name="itemKey">チェック項目Key</param>
    Private Sub SystemCheckByKey_SMu_FlxAFA_1005(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        Dim buildRegion = GlobalModule.GetBuildRegionKey()

        ' Outside the Japanese build region, items reach this handler and leave it untouched, so
        ' all logic below runs with the Japanese region key.
        If buildRegion <> GlobalModule.FirstRegionKeys.Japanese Then
            Return
        End If

        Dim mainSegliquid As Decimal = 0
        Dim systemHe As Decimal = 0

        Dim chk As SystemCheckList.CheckItem
        chk = Nothing
        ' As in the AFA handler, results 1034 and 1035 seed the two values. A missing result
        ' leaves 0, and the elevation spread below replaces systemHe.
        If _results.GetItemByItemKey(1034, chk) Then
            mainSegliquid = chk.Value
        End If
        chk = Nothing
        If _results.GetItemByItemKey(1035, chk) Then
            systemHe = chk.Value
        End If
        ' Without an outdoor master, nothing below runs and _results is not updated.
        Dim ouMst = Me._tubingSystem.GetSystemOuMaster()

        If ouMst IsNot Nothing Then

            Dim ecc As Decimal = ouMst.CapacityCode

            Dim ousort As Decimal = Decimal.MaxValue
            Dim maxiusort As Decimal = Decimal.MinValue

            ' Takes the lowest and highest indoor elevation. The difference below is the spread
            ' the drop and main-pipe cases test.
            For Each target1iu As IndoorUnit In _tubingSystem.IndoorUnits
                ousort = Math.Min(ousort, target1iu.Elevation)
                maxiusort = Math.Max(maxiusort, target1iu.Elevation)
            Next

            systemHe = Math.Abs(maxiusort - ousort)

            Select Case itemKey

                Case SystemCheckKeys.Ou_台数
                    target.Limit = _tubingSystem.SystemDivision.MaxOUCount
                    target.Unit = "Unit"
                Case SystemCheckKeys.Iu_接続台数
                    target.Limit = getMaxIndoorCount(False, 0)
                    target.Unit = "Unit"
                Case SystemCheckKeys.Ou_馬力合計, SystemCheckKeys.Ou_冷房合計_kW, SystemCheckKeys.Ou_暖房合計_kW,
                        SystemCheckKeys.Iu_冷房定格合計_kW, SystemCheckKeys.Iu_冷房補正合計_kW, SystemCheckKeys.Iu_暖房定格合計_kW,
                        SystemCheckKeys.Iu_暖房補正合計_kW, SystemCheckKeys.Iu_容量コード合計, SystemCheckKeys.Ou_容量コード合計
                    'なにもせず
                Case SystemCheckKeys.室内外容量比, SystemCheckKeys.CapacityRatio_HP_日本用
                    ' Same lower/upper choice as the AFA handler: below the minimum the check
                    ' becomes a lower bound, otherwise the spread-dependent maximum applies.
                    Dim mlt As Double = _tubingSystem.GetCapacityRatioMin(Nothing)
                    If Convert.ToDouble(target.Value) < mlt Then
                        target.Limit = mlt
                        target.IsGreater = True
                    Else
                        target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, systemHe)
                    End If

                Case SystemCheckKeys.CapacityRatio_Rank_日本用
                    If Not GetCapacityRankRatioLimt(target, ouMst, systemHe) Then
                        target.IsError = True
                    End If

                ' With a single outdoor unit Limit1 applies. With several, Limit2 applies unless a
                ' nonzero Limit3 takes over, and then Limit2 becomes the warning level.
                Case SystemCheckKeys.液管総延長_実長
                    'l2は別途
                    If buildRegion = GlobalModule.FirstRegionKeys.China Then
                        target.Limit = target.LimitItem.Limit1
                    ElseIf _tubingSystem.OutdoorUnits.Count > 0 Then
                        If _tubingSystem.OutdoorUnits.Count = 1 Then
                            target.Limit = target.LimitItem.Limit1
                        Else
                            target.Limit = target.LimitItem.Limit2
                            If target.LimitItem.Limit3 <> 0 Then
                                target.Limit = target.LimitItem.Limit3
                                target.WarnigLimit = target.LimitItem.Limit2
                            End If
                        End If
                    End If

                Case SystemCheckKeys.最遠配管長_実長
                    If buildRegion = GlobalModule.FirstRegionKeys.China Then
                        target.Limit = ouMst.MaxRealLength
                    End If

                Case SystemCheckKeys.最遠配管長_相当長
                    target.Limit = ouMst.MaxEquivalentLength

                Case SystemCheckKeys.第一分岐後の最遠実長
                    'l2は別途
                Case SystemCheckKeys.第一分岐後の最遠相当長Li
                    ' Limit1 applies below Condi1 and Limit2 below Condi2. At or above Condi2,
                    ' Limit is left unchanged.
                    If mainSegliquid < target.LimitItem.Condi1 Then
                        target.Limit = target.LimitItem.Limit1
                    ElseIf mainSegliquid < target.LimitItem.Condi2 Then
                        target.Limit = target.LimitItem.Limit2
                    End If

                Case SystemCheckKeys.室外機間の最遠相当長LO
                    target.Limit = target.LimitItem.Limit1

                ' Real and equivalent main-pipe lengths share one table. The capacity code picks
                ' the band, then the elevation spread picks the limit inside it. For example, with
                ' Condi1 10, Condi3 20, Condi4 30, ecc 14 and a spread of 35, Limit4 is chosen.
                ' When ecc is at or above Condi3, Limit is unchanged.
                Case SystemCheckKeys.メイン配管最大実長, SystemCheckKeys.メイン配管最大相当長
                    'l1実
                    If ecc < target.LimitItem.Condi1 Then
                        If systemHe < target.LimitItem.Condi2 Then
                            target.Limit = target.LimitItem.Limit1
                        Else
                            target.Limit = target.LimitItem.Limit2
                        End If
                    Else
                        If ecc < target.LimitItem.Condi3 Then
                            If systemHe < target.LimitItem.Condi4 Then
                                target.Limit = target.LimitItem.Limit3
                            Else
                                target.Limit = target.LimitItem.Limit4
                            End If
                        End If
                    End If


                Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                    '日本3のAAD的
                    target.Limit = target.LimitItem.Limit1


                Case SystemCheckKeys.リニア途中制御弁間最大実長_L1実, SystemCheckKeys.リニア途中制御弁間最大実長_L1相当,
                         SystemCheckKeys.リニア途中制御弁間最大実長_L2R1実, SystemCheckKeys.リニア途中制御弁間最大実長_L2R2実,
                         SystemCheckKeys.リニア途中制御弁間最大実長_L2R1R2実, SystemCheckKeys.リニア途中制御弁間最大実長_L2R1相当,
                         SystemCheckKeys.リニア途中制御弁間最大実長_L2R2相当, SystemCheckKeys.リニア途中制御弁間最大実長_L2R1R2相当

                Case SystemCheckKeys.Ou_接続配管_最大相当長
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.分岐部間の最大相当長
                    '中国はl1eに統合、同じはず
                    If buildRegion = GlobalModule.FirstRegionKeys.China Then
                        target.Limit = target.LimitItem.Limit1
                    End If

                Case SystemCheckKeys.Ou_落差最大値, SystemCheckKeys.Ou_落差最小値
                    'このシートでは見ない

                Case SystemCheckKeys.Iu_落差最大値_Ouより上

                    ' In this handler the above-OU drop always uses Limit1, with no capacity or
                    ' ratio conditions.
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.Iu_落差最小値_Ouより下

                    If buildRegion <> GlobalModule.FirstRegionKeys.China Then
                        If buildRegion = GlobalModule.FirstRegionKeys.Japanese Then
                            'exceptionA.4の内容　第一分岐後のL2eがh2eより大きい場合の特例
                            If _tubingSystem.isSMMSu_MainPipeSizeUp(True) Then
                                target.Limit = target.LimitItem.Limit1
                            Else
                                '上記で例外でなとき
                                If systemHe < target.LimitItem.Condi1 Then
                                    target.Limit = target.LimitItem.Limit2
                                Else
                                    target.Limit = target.LimitItem.Limit3
                                End If
                            End If
                        End If
                    Else
                        If systemHe < target.LimitItem.Condi1 Then
                            target.Limit = target.LimitItem.Limit1
                        Else
                            target.Limit = target.LimitItem.Limit2
                        End If
                    End If


                Case SystemCheckKeys.Ou_Iu間落差_H1, SystemCheckKeys.Iu間落差_H2
                'No.G
                'Iu間落差実長 H2
                'Ou_(IU間)落差実長 H1
                Case SystemCheckKeys.Ou間落差_H3
                    'ここはParts設定そのまま日中共通
                    'Iu間落差実長 H3
                    target.Limit = target.LimitItem.Limit1

                ' The mixed fresh-air count takes precedence over the U-type count, which is the
                ' same rule as in the AFA handler.
                Case SystemCheckKeys.ALL外調室内機間落差
                    Dim lm1 = _tubingSystem.MixedFreshAirIndoorUnitCount
                    Dim lm2 = _tubingSystem.MixedFreshAirIndoorUnitCount_Utype
                    If lm1 > 0 Then
                        target.Limit = target.LimitItem.Limit2
                    ElseIf lm2 > 0 Then
                        target.Limit = target.LimitItem.Limit1
                    End If

                Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
                    '日本の前歴の室外機 Ou_(IU間)落差実長 H5の説明

                Case SystemCheckKeys.限界濃度
                    target.Limit = CDec(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType))


                Case SystemCheckKeys.追加冷媒量

                Case SystemCheckKeys.冷媒量合計
                    target.Limit = ouMst.LimitRefregarant


                Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート,
                        SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
                '20230130　要求46で許容範囲追加によりいらなくなった


                Case SystemCheckKeys.PMV_Iu最大実長,
                         SystemCheckKeys.PMV_Iu最小実長
                    'シート上では同じなのでどちらでもいい

                Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1,
                         SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e,
                         SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1,
                         SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e
                    '20240409 見た目ALL外調機は別入力エリアがあるがチェックは普通のを見てΛなし(011_23-9-2)
                Case SystemCheckKeys.Iu_PMV間最大落差


                Case SystemCheckKeys.FSユニットグループ最大相当長
                    ' Unlike the AFA handler, this handler gives the FS unit group length a limit.
                    target.Limit = target.LimitItem.Limit1
                Case SystemCheckKeys.Iu容量総和に対するWithDXCoil機容量合計の割合
                Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上, SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下,
                        SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上, SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下, SystemCheckKeys.HWM混在_HWM間落差

                Case SystemCheckKeys.MFS配下の総配管長_4port, SystemCheckKeys.MFS配下の総配管長_8_12port

                    ' Both MFS total-length port variants share Limit1 as a maximum.
                    target.Limit = target.LimitItem.Limit1
                Case SystemCheckKeys.MFS配下の最短配管長
                    ' The shortest MFS pipe length is a minimum: IsGreater makes the tail flag
                    ' values below Limit1.
                    target.Limit = target.LimitItem.Limit1
                    target.IsGreater = True
            End Select

            '符号がついていれば符号つけなおす
            If target.Limit <> 0 Then
                ' Same sign handling as above. For a negative limit the bound becomes -Limit and
                ' values below it fail. Otherwise IsGreater selects a minimum check instead of a
                ' maximum.
                Dim limit = target.Limit
                If target.IsLimitMinus Then
                    limit = limit * -1
                    target.IsError = target.Value < limit
                Else
                    '符号がないときはなるべく短いほうがOK(長いとNG)
                    If target.IsGreater Then
                        target.IsError = target.Value < limit
                    Else
                        target.IsError = target.Value > limit
                    End If
                End If
            End If

            ' The item is written back only when an entry for its order already exists.
            If _results.ContainsKey(target.LimitItem.Order) Then
                _results(target.LimitItem.Order) = target
            End If
        End If
    End Sub

End Class
