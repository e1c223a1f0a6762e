' Two Japanese-region check routines for R32 inverter multi systems, the standard one and the AFA
' variant. Each takes one check item and its key, sets its limit from the item's LimitItem values
' or from outdoor unit data, and sometimes also sets the unit, warning limit or check direction.
' It then sets IsError by comparing Value with Limit and writes the item back into _results under
' its order key. Both routines first read the stored CapacityRatio_HP_日本用 and
' CapacityRatio_Rank_日本用 results, so the limits for Li and the drop items depend on those results
' already being in _results. The two routines differ only in the below-Ou minimum drop item and
' the PMV length items.
Imports VALVIRIO.SystemDrawing.Model.Extensions
Imports Belnedex
Imports MELRERO.Common.Extensions


Partial Public Class TubingSystemErrorCheck

#Region "サブルーチン"

#Region "システムチェック"

#Region "R32Inverter_JP 個別チェック"

  ''' <summary>
  ''' 個別計算:R32 インバータマルチ Japanese 専用
  ''' </summary>
  ''' <param name="target"></param>
  ''' <param name="itemKey"></param>
  Private Sub SystemCheckByKey_R32VRF_JP(ByRef target As SystemCheckList.CheckItem,
                                         itemKey As SystemCheckKeys)
    ' Outside the Japanese region, or when there is no system master outdoor unit, the routine
    ' returns without touching target or _results.
    If GetBuildRegionKey() <> GlobalModule.FirstRegionKeys.Japanese Then Exit Sub
    Dim MainOu As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster
    If MainOu Is Nothing Then Exit Sub

    ' Both ratios stay zero when no stored result is found, and every later threshold test
    ' compares that zero against Condi1 or Condi2.
    Dim LKRatio As Decimal = Decimal.Zero ' Headピースの冷房容量の比
    Dim LH2Ratio As Decimal = Decimal.Zero ' Headピースの暖房容量の比

    Dim Item As SystemCheckList.CheckItem = Nothing
    Item = New SystemCheckList.CheckItem
    ' The cooling ratio feeds only the Li limit. The rank ratio feeds the capacity-ratio maximum,
    ' the rank check and both Iu drop items.
    If Me._results.GetItemByItemKey(SystemCheckKeys.CapacityRatio_HP_日本用, Item) Then
      LKRatio = Item.Value
    End If
    Item = New SystemCheckList.CheckItem
    If Me._results.GetItemByItemKey(SystemCheckKeys.CapacityRatio_Rank_日本用, Item) Then
      LH2Ratio = Item.Value
    End If
    Dim capacityCode As Integer = MainOu.CapacityCode

    ' Stops at the first indoor unit with PMVConnect set. Only the PMV minimum and maximum length
    ' items read the flag.
    Dim isExistPMVIu As Boolean = False
    For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
      If iu.PMVConnect = True Then
        isExistPMVIu = True
        Exit For
      End If
    Next

    ' Cases with an empty body, and keys not listed, leave target.Limit as received. The
    ' comparison after the Select still runs on any nonzero limit the item already carries.
    Select Case itemKey
      Case SystemCheckKeys.Ou_台数
        target.Unit = "Unit"

      Case SystemCheckKeys.Iu_接続台数
        target.Limit = getMaxIndoorCount(False, 0)
        target.Unit = "Unit"

      Case SystemCheckKeys.Ou_馬力合計,
         SystemCheckKeys.Ou_冷房合計_kW,
         SystemCheckKeys.Ou_暖房合計_kW,
         SystemCheckKeys.Iu_冷房定格合計_kW,
         SystemCheckKeys.Iu_冷房補正合計_kW,
         SystemCheckKeys.Iu_暖房定格合計_kW,
         SystemCheckKeys.Iu_暖房補正合計_kW,
         SystemCheckKeys.Iu_容量コード合計,
         SystemCheckKeys.Ou_容量コード合計
      ' 編集不要
      Case SystemCheckKeys.CapacityRatio_HP_日本用 ' R32 Inverter Heatpump
        '「Pd 容量比」（冷房と暖房）における『冷暖房容量比（下限）』はシステム最小相当長が明らか な場合は、それを用いる。
        Dim min As Double = System.Convert.ToDouble(_tubingSystem.GetCapacityRatioMin)
        ' Below the system minimum, the item becomes a lower-bound check. For example, with min 50
        ' and Value 45, Limit becomes 50, IsGreater is set, and IsError becomes true because 45 <
        ' 50. Otherwise the limit is the maximum for the rank ratio, and IsGreater is left as is,
        ' so the check is normally an upper bound.
        If System.Convert.ToDouble(target.Value) < min Then
          target.Limit = min
          target.IsGreater = True

        Else
          target.Limit =
            _tubingSystem.GetCapacityRatioMax(Nothing,
                                              LH2Ratio)
        End If
      Case SystemCheckKeys.CapacityRatio_Rank_日本用
        ' Any IsError set here holds only if target.Limit ends up zero, because the comparison
        ' after the Select reassigns IsError whenever Limit is nonzero.
        If GetCapacityRankRatioLimt(target,
                                    MainOu,
                                    LH2Ratio) = False Then
          target.IsError = True
        End If
      Case SystemCheckKeys.液管総延長_実長
        ' A single outdoor unit uses Limit1. With several units, Limit3 becomes the hard limit and
        ' Limit2 the warning limit, but only when Limit3 is nonzero; otherwise the limit is left
        ' as received. With no outdoor units, nothing changes.
        If _tubingSystem.OutdoorUnits.Count > 0 Then
          If _tubingSystem.OutdoorUnits.Count = 1 Then
            target.Limit = target.LimitItem.Limit1

          ElseIf target.LimitItem.Limit3 <> Decimal.Zero Then
            target.Limit = target.LimitItem.Limit3
            target.WarnigLimit = target.LimitItem.Limit2
          End If
        End If

      Case SystemCheckKeys.最遠配管長_実長
        ' First needs at least one outdoor unit, and an empty collection raises an exception. A
        ' set outdoor unit, when present, replaces the first unit's master value.
        target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxRealLength
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
          target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
        End If

      Case SystemCheckKeys.最遠配管長_相当長
        target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxEquivalentLength
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
          target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength
        End If

      Case SystemCheckKeys.第一分岐後の最遠実長
        ' 自動判定では使用しない
      Case SystemCheckKeys.第一分岐後の最遠相当長Li
        '■R32 Inverter Heatpump
        '配管径の制限の確認方法（「第一分岐後最遠相当長Li」）
        '<第一分岐後の最遠相当長Liの制限値>
        If LKRatio < target.LimitItem.Condi1 Then
          target.Limit = target.LimitItem.Limit1
        ElseIf LKRatio < target.LimitItem.Condi2 Then
          target.Limit = target.LimitItem.Limit2
        End If

      Case SystemCheckKeys.室外機間の最遠相当長LO
        ' 蒸発器運転（=冷房時）
        target.Limit = target.LimitItem.Limit1

      Case SystemCheckKeys.メイン配管最大実長
        target.Limit = target.LimitItem.Limit1

      Case SystemCheckKeys.メイン配管最大相当長
        target.Limit = target.LimitItem.Limit1

      Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
        target.Limit = target.LimitItem.Limit1

      Case SystemCheckKeys.小分岐後端から室内ユニットまでの最大実長_700クラスのKP
      Case SystemCheckKeys.小分岐後端から室内ユニットまでの最大実長_算式結果_700クラスのKP
      Case SystemCheckKeys.小分岐後端から室内ユニットまでの最大実長_1400_2240クラスのKP
      Case SystemCheckKeys.小分岐後端から室内ユニットまでの最大実長_算式結果_1400_2240クラスのKP

      Case SystemCheckKeys.Ou_接続配管_最大相当長

        target.Limit = target.LimitItem.Limit1


      Case SystemCheckKeys.分岐部間の最大相当長
      Case SystemCheckKeys.Ou_落差最大値
        ' 自動判定には使用しない

      Case SystemCheckKeys.Ou_落差最小値
        ' 自動判定には使用しない


      Case SystemCheckKeys.Iu_落差最大値_Ouより上
        ' When the rank ratio is below Condi1, Limit1 applies only if cooling mode is set, the
        ' master unit's SetFlag is true and IsSetCoolingNotSetIndoor is true; otherwise Limit2
        ' applies. At or above Condi1, Limit3 applies whatever the mode.
        If LH2Ratio < target.LimitItem.Condi1 Then
          If _tubingSystem.IsSetCoolingMode = True AndAlso
           _tubingSystem.GetSystemOuMaster.SetFlag = True AndAlso
           _tubingSystem.IsSetCoolingNotSetIndoor = True Then
            target.Limit = target.LimitItem.Limit1
          Else
            ' 水平配管→垂直配管→水平配管の場合
            target.Limit = target.LimitItem.Limit2
          End If
        Else
          target.Limit = target.LimitItem.Limit3
        End If

      Case SystemCheckKeys.Iu_落差最小値_Ouより下
        ' The liquid size-up flag takes precedence over the rank ratio. Only when it is off does
        ' the ratio choose between Limit2 and Limit3.
        If _tubingSystem.R32VRF_JP_LiquidSizeUp Then
          target.Limit = target.LimitItem.Limit1
        Else
          If LH2Ratio < target.LimitItem.Condi1 Then
            target.Limit = target.LimitItem.Limit2
          Else
            target.Limit = target.LimitItem.Limit3
          End If
        End If

      Case SystemCheckKeys.Ou_Iu間落差_H1
        ' 自動判定には使用しない

      Case SystemCheckKeys.Iu間落差_H2

        ' 制限値
        ' 蒸発器運転（＝冷房）	メイン配管の上下にIuが接続している場合も
        If _tubingSystem.IsSetCoolingMode Then
          ' Cooling mode takes Limit1, and any other mode takes Limit2.
          target.Limit = target.LimitItem.Limit1
        Else
          target.Limit = target.LimitItem.Limit2
        End If

      Case SystemCheckKeys.Ou間落差_H3
        target.Limit = target.LimitItem.Limit1

      Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4

      Case SystemCheckKeys.限界濃度
        ' The limit density comes from the owning document's properties for the current
        ' refrigerant type and is converted to Decimal.
        target.Limit = CType(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType), Decimal)

      Case SystemCheckKeys.追加冷媒量
      ' 編集不要

      Case SystemCheckKeys.冷媒量合計


        ' Same order as the length limits: the first outdoor unit's master value is used, then
        ' replaced by the set outdoor unit's value when one exists.
        target.Limit = _tubingSystem.OutdoorUnits.First.Master.LimitRefregarant
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
          target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
        End If
      Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート,
         SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート

      Case SystemCheckKeys.PMV_Iu最大実長
        ' ユーザーからの指定入力値なので
        If isExistPMVIu = True Then
          ' The PMV maximum and minimum take their limit from Limit1 passed through
          ' GetValueWithRule. Without a PMV indoor unit, the limit stays as received.
          target.Limit = GetValueWithRule(target.LimitItem.Limit1)
        End If


      Case SystemCheckKeys.PMV_Iu最小実長
        ' ユーザーからの指定入力値なので
        If isExistPMVIu = True Then
          target.Limit = GetValueWithRule(target.LimitItem.Limit1)
          ' IsGreater turns the final comparison into a minimum check, so a value below the limit
          ' is an error.
          target.IsGreater = True
        End If

      Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1,
         SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e,
         SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1,
         SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e

      Case SystemCheckKeys.Iu_PMV間最大落差
      ' 自動判定には使用しない

      Case SystemCheckKeys.FSユニットグループ最大相当長

      Case SystemCheckKeys.Iu容量総和に対するWithDXCoil機容量合計の割合

      Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上, '// A
         SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下, '// A
         SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上, '// A
         SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下, '// A
         SystemCheckKeys.HWM混在_HWM間落差 '// B


      Case SystemCheckKeys.ALL外調室内機間落差
        ' Only systems with mixed fresh-air indoor units get a limit. A count from
        ' MixedFreshAirIndoorUnitCount takes precedence and selects Limit2; only when it is zero
        ' does the U-type count select Limit1.
        If _tubingSystem.IsMixedFreshAirIndoorUnit = True Then
          Dim cnt1 As Integer = _tubingSystem.MixedFreshAirIndoorUnitCount()
          Dim cnt2 As Integer = _tubingSystem.MixedFreshAirIndoorUnitCount_Utype()
          If cnt1 > 0 Then
            target.Limit = target.LimitItem.Limit2
          ElseIf cnt2 > 0 Then
            target.Limit = target.LimitItem.Limit1
          End If
        End If

      Case SystemCheckKeys.PressureLoss

#Region "【R410A暫定】20体積不足時冷媒補給量"
        ' Pressure loss always takes Limit1.
        target.Limit = target.LimitItem.Limit1

#End Region

    End Select

    ' A zero limit means no check, and IsError keeps its earlier value. With IsLimitMinus the
    ' limit is negated and a lower value is an error: Limit 40 gives -40, so Value -45 is an
    ' error. With IsGreater, a value below the limit is an error. Otherwise, a value above the
    ' limit is an error.
    If target.Limit <> Decimal.Zero Then
      Dim itemLimit As Decimal = target.Limit
      If target.IsLimitMinus = True Then
        itemLimit *= -1.0D
        target.IsError = target.Value < itemLimit
      ElseIf target.IsGreater = True Then
        target.IsError = target.Value < itemLimit
      Else
        target.IsError = target.Value > itemLimit
      End If
    End If

    ' The item is stored only under an order key that already exists in _results; a missing key is
    ' never added.
    If _results.ContainsKey(target.LimitItem.Order) = True Then
      _results.Item(target.LimitItem.Order) = target
    End If

  End Sub


#End Region

#Region "R32Inverter_JP_AFA 個別チェック"

  ''' <summary>
  ''' 個別計算:R32 インバータマルチ Japanese AFA承認図物件用
  ''' </summary>
  ''' <param name="target"></param>
  ''' <param name="itemKey"></param>
  Private Sub SystemCheckByKey_R32VRF_JP_AFA(ByRef target As SystemCheckList.CheckItem,
                                         itemKey As SystemCheckKeys)
    ' Gated the same way as the standard routine: Japanese region and an existing master outdoor
    ' unit.
    If GetBuildRegionKey() <> GlobalModule.FirstRegionKeys.Japanese Then Exit Sub
    Dim MainOu As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster
    If MainOu Is Nothing Then Exit Sub

    ' Read the same way as the standard routine, so this routine depends on the same two ratio
    ' results being in _results.
    Dim LKRatio As Decimal = Decimal.Zero ' Headピースの冷房容量の比
    Dim LH2Ratio As Decimal = Decimal.Zero ' Headピースの暖房容量の比

    Dim Item As SystemCheckList.CheckItem = Nothing
    Item = New SystemCheckList.CheckItem
    If Me._results.GetItemByItemKey(SystemCheckKeys.CapacityRatio_HP_日本用, Item) Then
      LKRatio = Item.Value
    End If
    Item = New SystemCheckList.CheckItem
    If Me._results.GetItemByItemKey(SystemCheckKeys.CapacityRatio_Rank_日本用, Item) Then
      LH2Ratio = Item.Value
    End If
    Dim capacityCode As Integer = MainOu.CapacityCode

    Dim isExistPMVIu As Boolean = False
    For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
      If iu.PMVConnect = True Then
        isExistPMVIu = True
        Exit For
      End If
    Next

    Select Case itemKey
      Case SystemCheckKeys.Ou_台数
        target.Unit = "Unit"

      Case SystemCheckKeys.Iu_接続台数
        target.Limit = getMaxIndoorCount(False, 0)
        target.Unit = "Unit"

      Case SystemCheckKeys.Ou_馬力合計,
         SystemCheckKeys.Ou_冷房合計_kW,
         SystemCheckKeys.Ou_暖房合計_kW,
         SystemCheckKeys.Iu_冷房定格合計_kW,
         SystemCheckKeys.Iu_冷房補正合計_kW,
         SystemCheckKeys.Iu_暖房定格合計_kW,
         SystemCheckKeys.Iu_暖房補正合計_kW,
         SystemCheckKeys.Iu_容量コード合計,
         SystemCheckKeys.Ou_容量コード合計
      ' 編集不要
      Case SystemCheckKeys.CapacityRatio_HP_日本用 ' R32 Inverter Heatpump
        '「Pd 容量比」（冷房と暖房）における『冷暖房容量比（下限）』はシステム最小相当長が明らか な場合は、それを用いる。
        Dim min As Double = System.Convert.ToDouble(_tubingSystem.GetCapacityRatioMin)
        If System.Convert.ToDouble(target.Value) < min Then
          target.Limit = min
          target.IsGreater = True

        Else
          target.Limit =
            _tubingSystem.GetCapacityRatioMax(Nothing,
                                              LH2Ratio)
        End If
      Case SystemCheckKeys.CapacityRatio_Rank_日本用
        If GetCapacityRankRatioLimt(target,
                                    MainOu,
                                    LH2Ratio) = False Then
          target.IsError = True
        End If
      ' Liquid-line total length follows the same one-unit versus multi-unit rule as the standard
      ' routine.
      Case SystemCheckKeys.液管総延長_実長
        If _tubingSystem.OutdoorUnits.Count > 0 Then
          If _tubingSystem.OutdoorUnits.Count = 1 Then
            target.Limit = target.LimitItem.Limit1

          ElseIf target.LimitItem.Limit3 <> Decimal.Zero Then
            target.Limit = target.LimitItem.Limit3
            target.WarnigLimit = target.LimitItem.Limit2
          End If
        End If

      Case SystemCheckKeys.最遠配管長_実長
        target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxRealLength
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
          target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
        End If

      Case SystemCheckKeys.最遠配管長_相当長
        target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxEquivalentLength
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
          target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength
        End If

      Case SystemCheckKeys.第一分岐後の最遠実長
        ' 自動判定では使用しない
      Case SystemCheckKeys.第一分岐後の最遠相当長Li
        '■R32 Inverter Heatpump
        '配管径の制限の確認方法（「第一分岐後最遠相当長Li」）
        '<第一分岐後の最遠相当長Liの制限値>
        If LKRatio < target.LimitItem.Condi1 Then
          target.Limit = target.LimitItem.Limit1
        ElseIf LKRatio < target.LimitItem.Condi2 Then
          target.Limit = target.LimitItem.Limit2
        End If

      Case SystemCheckKeys.室外機間の最遠相当長LO
        ' 蒸発器運転（=冷房時）
        target.Limit = target.LimitItem.Limit1

      Case SystemCheckKeys.メイン配管最大実長
        target.Limit = target.LimitItem.Limit1

      Case SystemCheckKeys.メイン配管最大相当長
        target.Limit = target.LimitItem.Limit1

      Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
        target.Limit = target.LimitItem.Limit1

      Case SystemCheckKeys.小分岐後端から室内ユニットまでの最大実長_700クラスのKP
      Case SystemCheckKeys.小分岐後端から室内ユニットまでの最大実長_算式結果_700クラスのKP
      Case SystemCheckKeys.小分岐後端から室内ユニットまでの最大実長_1400_2240クラスのKP
      Case SystemCheckKeys.小分岐後端から室内ユニットまでの最大実長_算式結果_1400_2240クラスのKP

      Case SystemCheckKeys.Ou_接続配管_最大相当長

        target.Limit = target.LimitItem.Limit1

      Case SystemCheckKeys.分岐部間の最大相当長
      Case SystemCheckKeys.Ou_落差最大値
        ' 自動判定には使用しない

      Case SystemCheckKeys.Ou_落差最小値
        ' 自動判定には使用しない


      Case SystemCheckKeys.Iu_落差最大値_Ouより上
        If LH2Ratio < target.LimitItem.Condi1 Then
          If _tubingSystem.IsSetCoolingMode = True AndAlso
           _tubingSystem.GetSystemOuMaster.SetFlag = True AndAlso
           _tubingSystem.IsSetCoolingNotSetIndoor = True Then
            target.Limit = target.LimitItem.Limit1
          Else
            ' 水平配管→垂直配管→水平配管の場合
            target.Limit = target.LimitItem.Limit2
          End If
        Else
          target.Limit = target.LimitItem.Limit3
        End If

      Case SystemCheckKeys.Iu_落差最小値_Ouより下
        ' At or above Condi1 of the rank ratio, Limit3 applies. Below it, this variant works out
        ' its own size-up state from the main piping table instead of the system's liquid size-up
        ' flag.
        If LH2Ratio < target.LimitItem.Condi1 Then
          Dim isSizeUp As Boolean = False
          ' Without a system division or a main tube, isSizeUp stays false, and the limit falls to
          ' Limit2.
          If _tubingSystem.SystemDivision IsNot Nothing AndAlso
           _tubingSystem.MainTube IsNot Nothing Then
            ' Table entries are matched on the cooling ratio and a system division key. The master
            ' unit's PipingTableKey replaces the division's key when it is nonzero.
            Dim comp As New PipingMainSearchCompare(LKRatio, _tubingSystem.SystemDivision.PipingTableKey)
            If MainOu.PipingTableKey <> 0 Then comp.SystemDivisionKey = MainOu.PipingTableKey
            Dim itemlst = FixedDatas.Piping_Mainpipe.Values.Where(AddressOf comp.Equals)
            If itemlst.Any Then
              ' Only the first matching entry is used. A main tube liquid size equal to its
              ' size-up liquid size counts as size-up.
              If _tubingSystem.MainTube.GetPipeSize.Liquid = itemlst.FirstOrDefault.SizeupLiquid Then
                isSizeUp = True
              End If
            End If
          End If

          ' Limit1 needs cooling mode set, the master unit's SetFlag false and a size-up main
          ' tube. The above-Ou case needs SetFlag true instead.
          If _tubingSystem.IsSetCoolingMode = True AndAlso
           MainOu.SetFlag = False AndAlso
           isSizeUp Then
            target.Limit = target.LimitItem.Limit1
          Else
            ' 水平配管のみの場合 または 垂直配管と水平配管の場合
            target.Limit = target.LimitItem.Limit2
          End If

        Else
          target.Limit = target.LimitItem.Limit3
        End If

      Case SystemCheckKeys.Ou_Iu間落差_H1
        ' 自動判定には使用しない

      Case SystemCheckKeys.Iu間落差_H2

        ' 制限値
        ' 蒸発器運転（＝冷房）	メイン配管の上下にIuが接続している場合も
        If _tubingSystem.IsSetCoolingMode Then
          ' Same mode split as the standard routine: Limit1 in cooling mode, Limit2 otherwise.
          target.Limit = target.LimitItem.Limit1
        Else
          target.Limit = target.LimitItem.Limit2
        End If

      Case SystemCheckKeys.Ou間落差_H3
        target.Limit = target.LimitItem.Limit1

      Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4

      Case SystemCheckKeys.限界濃度
        ' Limit density is read per refrigerant type, as in the standard routine.
        target.Limit = CType(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType), Decimal)

      Case SystemCheckKeys.追加冷媒量
      ' 編集不要

      Case SystemCheckKeys.冷媒量合計


        ' The refrigerant total limit comes from the first master unit, or from the set outdoor
        ' unit when one exists.
        target.Limit = _tubingSystem.OutdoorUnits.First.Master.LimitRefregarant
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
          target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
        End If
      Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート,
         SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート

      ' Unlike the standard routine, the PMV length items get no limit here, so the isExistPMVIu
      ' flag has no effect in this variant.
      Case SystemCheckKeys.PMV_Iu最大実長
      Case SystemCheckKeys.PMV_Iu最小実長
      Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1,
         SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e,
         SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1,
         SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e
      Case SystemCheckKeys.Iu_PMV間最大落差
      Case SystemCheckKeys.FSユニットグループ最大相当長
      Case SystemCheckKeys.Iu容量総和に対するWithDXCoil機容量合計の割合
      Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上, '// A
         SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下, '// A
         SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上, '// A
         SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下, '// A
         SystemCheckKeys.HWM混在_HWM間落差 '// B
      Case SystemCheckKeys.ALL外調室内機間落差
        ' Mixed fresh-air units get Limit2 when the plain count is nonzero, otherwise Limit1 when
        ' the U-type count is.
        If _tubingSystem.IsMixedFreshAirIndoorUnit = True Then
          Dim cnt1 As Integer = _tubingSystem.MixedFreshAirIndoorUnitCount()
          Dim cnt2 As Integer = _tubingSystem.MixedFreshAirIndoorUnitCount_Utype()
          If cnt1 > 0 Then
            target.Limit = target.LimitItem.Limit2
          ElseIf cnt2 > 0 Then
            target.Limit = target.LimitItem.Limit1
          End If
        End If

      Case SystemCheckKeys.PressureLoss

#Region "【R410A暫定】20体積不足時冷媒補給量"
        ' Pressure loss takes Limit1 unconditionally.
        target.Limit = target.LimitItem.Limit1

#End Region

    End Select

    ' Same comparison as the standard routine. It overwrites any IsError set by the rank check
    ' whenever Limit is nonzero.
    If target.Limit <> Decimal.Zero Then
      Dim itemLimit As Decimal = target.Limit
      If target.IsLimitMinus = True Then
        itemLimit *= -1.0D
        target.IsError = target.Value < itemLimit
      ElseIf target.IsGreater = True Then
        target.IsError = target.Value < itemLimit
      Else
        target.IsError = target.Value > itemLimit
      End If
    End If

    ' The result is written back only when its order key already exists in _results.
    If _results.ContainsKey(target.LimitItem.Order) = True Then
      _results.Item(target.LimitItem.Order) = target
    End If

  End Sub


#End Region

#End Region

#End Region


End Class
