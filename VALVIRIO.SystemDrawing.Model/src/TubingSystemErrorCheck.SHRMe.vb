' Works out the limit for one whole-system check item of a tubing system and sets whether the
' item's value breaks it. Values of other items are read from the shared _results collection by
' item key, so the outcome depends on what those items hold when this runs. The main routine first
' lets SystemCheckByKey_SHRMe_ForHWM handle the key, then derives flags from the tubing system,
' picks a limit for the key, compares, and stores the item back into _results.
' SHRMe_LowestIUCheckCondi is a gate of ordered conditions that only one key uses.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic

Partial Public Class TubingSystemErrorCheck

#Region "System 全体チェック項目の制限値チェック"

    ''' <summary>
    ''' target is passed ByRef and updated in place (Limit, Unit, IsGreater, IsError); the same
    ''' object is then written back into _results under its LimitItem.Order.
    ''' </summary>
    Private Sub SystemCheckByKey_SHRMe_201(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

      '■共通項目
      Dim bret As Boolean = SystemCheckByKey_SHRMe_ForHWM(target, itemKey)
      ' When SystemCheckByKey_SHRMe_ForHWM returns True, nothing below runs, including the error
      ' comparison and the write-back into _results.
      If bret = True Then
         Return
      End If

      '■一般項目
      Dim Iu_Branch_Limitation_L2 As Decimal = 0
      ' Both values stay 0 when _results has no item for key 1034 or 1035, which then puts them
      ' below any positive Condi threshold compared later.
      Dim Ou_Connected_Capacity As Decimal = 0
      Dim tmpItem As SystemCheckList.CheckItem = Nothing
      If _results.GetItemByItemKey(1034, tmpItem) Then Iu_Branch_Limitation_L2 = tmpItem.Value
      ' tmpItem is cleared before each lookup so a failed lookup cannot leave the previous item's
      ' data in it.
      tmpItem = Nothing
      If _results.GetItemByItemKey(1035, tmpItem) Then Ou_Connected_Capacity = tmpItem.Value

      Dim capacityCode As Decimal = 0
      If _tubingSystem.OutdoorUnits.Count > 0 Then capacityCode = _tubingSystem.OutdoorUnits.First.Master.CapacityCode
      ' A set outdoor unit takes precedence over the first outdoor unit's master; with neither
      ' present, capacityCode stays 0.
      If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
         capacityCode = _tubingSystem.SetOutdoorUnit.CapacityCode
      End If

      'モバイル
      Dim isPMVConnect As Boolean = False
      ' isPMVConnect becomes True as soon as any one indoor unit has PMVConnect set; an empty list
      ' leaves it False.
      For Each itm In _tubingSystem.IndoorUnits
         If itm.PMVConnect = True Then
            isPMVConnect = True
            Exit For
         End If
      Next
        Dim isPMVConnect_MiNi7 As Boolean = False
        isPMVConnect_MiNi7 = _tubingSystem.IsMixedDxInterFace

      Dim isSequentialAreaMode As Boolean = False
      Dim isSequentialSameTemp As Boolean = False

      ' isSequentialAreaMode needs both SelectableDxRegion and IsMixedTCTCDxInterFace. With those,
      ' it is True for every U-type DX kit system and only for ZoningTemperatureControl TA
      ' otherwise.
      If GlobalModule.SelectableDxRegion = True AndAlso _tubingSystem.IsMixedTCTCDxInterFace Then
         'SHRMU用
         If _tubingSystem.isUtypeDxKit0to10 = True Then
            '逐次切替：Full(「ゾーニング温度制御」毎に異なる制限値を適用)
            isSequentialAreaMode = True
         Else
            Dim zonningTemp As ZoningTempControls = _tubingSystem.ZoningTemperatureControl
            '逐次切替：Lite(ゾーニング温度制御「同一温度指定」の場合と同様の制限値を適用)
            If zonningTemp = ZoningTempControls.TA Then
               isSequentialAreaMode = True
            End If
         End If
      Else

      End If

      '■システム結果に反映
      Select Case itemKey
         Case SystemCheckKeys.Ou_台数
            target.Unit = "Unit"

         Case SystemCheckKeys.Iu_接続台数
            target.Limit = getMaxIndoorCount(False, 0)
            Dim controllers As List(Of CentralControllerImage) = Nothing
            ' A central controller for this system only ever lowers the limit: it is capped to
            ' Limit1, never raised to it.
            If CentralControl.ExistsController(CStr(_tubingSystem.Key), False, False, controllers) AndAlso target.Limit > target.LimitItem.Limit1 Then
               target.Limit = target.LimitItem.Limit1
            End If
            target.Unit = "Unit"

         Case SystemCheckKeys.室内外容量比
            ' Two-sided check. If the value is below the minimum ratio, IsGreater makes the final
            ' test "Value < Limit" and flags it. Otherwise the limit becomes the maximum and the
            ' default "Value > Limit" test applies. Example: minimum 50, value 45, so it is an
            ' error against 50.
            target.Limit = _tubingSystem.GetCapacityRatioMin(Nothing, False)
            If target.Value < target.Limit Then
               target.IsGreater = True
            Else
               target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, Ou_Connected_Capacity, False)
            End If
         Case SystemCheckKeys.液管総延長_実長
            If _tubingSystem.OutdoorUnits.Count > 0 Then '^^^ 0050107
               ' The order of the branches sets priority: PMV connection, then sequential mode,
               ' then capacity bands. With thresholds Condi1 = 10 and Condi2 = 20, code 14 selects
               ' Limit2, while code 20 or more leaves Limit untouched.
               If isPMVConnect = True Then
                  target.Limit = target.LimitItem.Limit3
               ElseIf isSequentialAreaMode = True Then
                  If _tubingSystem.isUtypeDxKit0to10 = True Then
                     target.Limit = 100
                  Else
                     target.Limit = target.LimitItem.Limit3
                  End If
               ElseIf capacityCode < target.LimitItem.Condi1 Then
                  target.Limit = target.LimitItem.Limit1
               ElseIf capacityCode < target.LimitItem.Condi2 Then
                  target.Limit = target.LimitItem.Limit2
               End If
            End If

         Case SystemCheckKeys.最遠配管長_実長
            ' In sequential mode with a U-type DX kit, this case assigns no limit. The
            ' equivalent-length case below uses 100 instead.
            If isPMVConnect = True Then
               target.Limit = target.LimitItem.Limit2
            ElseIf isSequentialAreaMode = True Then
                'isSequentialAreaModeフラグを利用して対応
                If _tubingSystem.isUtypeDxKit0to10 = False Then
                    target.Limit = target.LimitItem.Limit2
                End If
            Else
                ' This path reads OutdoorUnits.First without a count check, so it assumes at least
                ' one outdoor unit exists.
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxRealLength
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
                End If
            End If
         Case SystemCheckKeys.最遠配管長_相当長
            If isPMVConnect = True Then
                target.Limit = target.LimitItem.Limit2
            ElseIf isSequentialAreaMode = True Then
                'isSequentialAreaModeフラグを利用して対応
                If _tubingSystem.isUtypeDxKit0to10 = True Then
                    target.Limit = 100
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Else
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxEquivalentLength
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength
                End If
            End If
         Case SystemCheckKeys.第一分岐後の最遠相当長Li
            If isPMVConnect = True Then
                target.Limit = target.LimitItem.Limit3
            ElseIf isSequentialAreaMode = True Then
                'isSequentialAreaModeフラグを利用して対応
                If _tubingSystem.isUtypeDxKit0to10 = False Then
                    ' In sequential mode without a U-type kit, both bands give Limit3. At or above
                    ' Condi2, the limit is not changed.
                    If Iu_Branch_Limitation_L2 < target.LimitItem.Condi1 Then
                        target.Limit = target.LimitItem.Limit3
                    ElseIf Iu_Branch_Limitation_L2 < target.LimitItem.Condi2 Then '0040002
                        target.Limit = target.LimitItem.Limit3
                    End If

                End If
            Else
                ' Example: with Condi1 = 30 and Condi2 = 60, an Iu_Branch_Limitation_L2 of 45
                ' selects Limit2, and 60 selects nothing.
                If Iu_Branch_Limitation_L2 < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf Iu_Branch_Limitation_L2 < target.LimitItem.Condi2 Then '0040002
                    target.Limit = target.LimitItem.Limit2
                End If
            End If
         Case SystemCheckKeys.室外機間の最遠相当長LO
            target.Limit = target.LimitItem.Limit1

         Case SystemCheckKeys.メイン配管最大実長

            ' Only the outdoor unit count is checked. The set outdoor unit again overrides the
            ' first unit's master.
            If _tubingSystem.OutdoorUnits.Count > 0 Then '^^^ 0050107

               Dim OU As FixedOutdoorUnit
               OU = _tubingSystem.OutdoorUnits.First.Master
               If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                  OU = _tubingSystem.SetOutdoorUnit
               End If

               ' Codes outside those listed, such as 43, 45 or anything above 54, match no Case
               ' and leave Limit unchanged.
               Select Case OU.CapacityCode
                  Case 54
                     target.Limit = target.LimitItem.Limit8
                  Case 52
                     target.Limit = target.LimitItem.Limit7
                  Case 50
                     target.Limit = target.LimitItem.Limit6
                  Case 48
                     target.Limit = target.LimitItem.Limit5
                  Case 46
                     target.Limit = target.LimitItem.Limit4
                  Case 44
                     ' Code 44 is the only single code whose limit also depends on
                     ' Ou_Connected_Capacity. Below Condi1 it gets Limit3, otherwise the same
                     ' Limit2 as the 0–42 band.
                     If Ou_Connected_Capacity < target.LimitItem.Condi1 Then
                        target.Limit = target.LimitItem.Limit3
                     Else
                        target.Limit = target.LimitItem.Limit2
                     End If
                  Case 0 To 42
                     If Ou_Connected_Capacity < target.LimitItem.Condi1 Then
                        target.Limit = target.LimitItem.Limit1
                     Else
                        target.Limit = target.LimitItem.Limit2
                     End If
               End Select
            End If
         Case SystemCheckKeys.メイン配管最大相当長
            If _tubingSystem.OutdoorUnits.Count > 0 Then '^^^ 0050107

               Dim OU As FixedOutdoorUnit
               OU = _tubingSystem.OutdoorUnits.First.Master
               If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                  OU = _tubingSystem.SetOutdoorUnit
               End If

               ' Same table as the real-length case, except that code 44 always gets Limit3 here,
               ' whatever the connected capacity.
               Select Case OU.CapacityCode
                  Case 54
                     target.Limit = target.LimitItem.Limit8
                  Case 52
                     target.Limit = target.LimitItem.Limit7
                  Case 50
                     target.Limit = target.LimitItem.Limit6
                  Case 48
                     target.Limit = target.LimitItem.Limit5
                  Case 46
                     target.Limit = target.LimitItem.Limit4
                  Case 44
                     target.Limit = target.LimitItem.Limit3
                  Case 0 To 42
                     If Ou_Connected_Capacity < target.LimitItem.Condi1 Then
                        target.Limit = target.LimitItem.Limit1
                     Else
                        target.Limit = target.LimitItem.Limit2
                     End If
               End Select
            End If

         Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
            ' A U-type DX kit in sequential mode gets no assignment. All other systems use Limit2
            ' when PMV or sequential applies, and Limit1 otherwise.
            If isPMVConnect = True Then
               target.Limit = target.LimitItem.Limit2
            ElseIf isSequentialAreaMode = True Then
                'isSequentialAreaModeフラグを利用して対応
                If _tubingSystem.isUtypeDxKit0to10 = False Then
                    target.Limit = target.LimitItem.Limit2
                End If
            Else
                target.Limit = target.LimitItem.Limit1
            End If

         Case SystemCheckKeys.シングルFSユニットから分岐後のFS_室内ユニット最大相当長
            target.Limit = target.LimitItem.Limit1

         Case SystemCheckKeys.FSユニット3シリーズ_Iu間の最大実長
            target.Limit = target.LimitItem.Limit1

         Case SystemCheckKeys.FSユニット4シリーズ_Iu間の最大実長
            target.Limit = target.LimitItem.Limit1

         Case SystemCheckKeys.分岐管_FSユニット4シリーズ間の最遠相当長
            target.Limit = target.LimitItem.Limit1

         Case SystemCheckKeys.マルチポートFS_Iu最大実長
            target.Limit = target.LimitItem.Limit1

         Case SystemCheckKeys.Ou_接続配管_最大相当長
            target.Limit = target.LimitItem.Limit1

         Case SystemCheckKeys.分岐部間の最大相当長
            If isPMVConnect = True Then
               target.Limit = target.LimitItem.Limit2
            ElseIf isSequentialAreaMode = True Then
                'isSequentialAreaModeフラグを利用して対応
                If _tubingSystem.isUtypeDxKit0to10 = False Then
                    target.Limit = target.LimitItem.Limit2
                End If
            Else
                target.Limit = target.LimitItem.Limit1
            End If

         Case SystemCheckKeys.Iu_落差最大値_Ouより上
            target.Limit = target.LimitItem.Limit1

         Case SystemCheckKeys.Iu_落差最小値_Ouより下
            ' Ou_Connected_Capacity is passed as the function's h2Value. The function fails at 3
            ' or more, so a capacity of exactly 3 falls through to the per-code table at 300, not
            ' the item 1060 lookup.
            If SHRMe_LowestIUCheckCondi(Ou_Connected_Capacity) Then
               target.Limit = target.LimitItem.Limit1
            ElseIf isSequentialAreaMode = True Then
               If _tubingSystem.isUtypeDxKit0to10 = True Then
                  target.Limit = 40
               Else
                  ' Both bands pick Limit4. An L2 at or above Condi2 leaves Limit unchanged.
                  If Iu_Branch_Limitation_L2 < target.LimitItem.Condi1 Then
                     target.Limit = target.LimitItem.Limit4
                  ElseIf Iu_Branch_Limitation_L2 < target.LimitItem.Condi2 Then
                     target.Limit = target.LimitItem.Limit4
                  End If
               End If
            Else
               If _tubingSystem.OutdoorUnits.Count > 0 Then '^^^ 0050107
                  Dim OU As FixedOutdoorUnit
                  OU = _tubingSystem.OutdoorUnits.First.Master
                  If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                     OU = _tubingSystem.SetOutdoorUnit
                  End If

                  If Ou_Connected_Capacity > 3 Then
                     ' Above 3, the limits come from the LimitItem of item 1060, not from target's
                     ' own LimitItem. If 1060 is absent, Limit is not changed. tmpItem is then
                     ' cleared because it was still holding item 1035 from the lookup at 25.
                     If _results.GetItemByItemKey(1060, tmpItem) Then
                        Select Case OU.CapacityCode
                           Case 0 To 42
                              target.Limit = tmpItem.LimitItem.Limit1
                           Case 44, 46
                              target.Limit = tmpItem.LimitItem.Limit2
                           Case 48, 50, 52
                              target.Limit = tmpItem.LimitItem.Limit3
                           Case 54
                              target.Limit = tmpItem.LimitItem.Limit4
                        End Select
                     End If
                     tmpItem = Nothing
                  Else
                     ' Example: code 48 selects Limit5. Codes between the listed ones match
                     ' nothing.
                     Select Case OU.CapacityCode
                        Case 0 To 42
                           target.Limit = target.LimitItem.Limit2
                        Case 44 '0040002
                           target.Limit = target.LimitItem.Limit3
                        Case 46
                           target.Limit = target.LimitItem.Limit4
                        Case 48
                           target.Limit = target.LimitItem.Limit5
                        Case 50
                           target.Limit = target.LimitItem.Limit6
                        Case 52 '0040002
                           target.Limit = target.LimitItem.Limit7
                        Case 54
                           target.Limit = target.LimitItem.Limit8
                     End Select
                  End If
               End If
            End If

         Case SystemCheckKeys.Iu間落差_H2
              ' Limit1 is the default. Only outdoor positions 2 and 3 can move it to Limit2 or
              ' Limit3 by capacity code; a code at or above Condi3 keeps Limit1.
              target.Limit = target.LimitItem.Limit1
              Select Case _tubingSystem.OutdoorunitPosition(False)
                  Case 2, 3
                      If capacityCode < target.LimitItem.Condi2 Then '^^^ 0050107
                          target.Limit = target.LimitItem.Limit2
                      ElseIf capacityCode < target.LimitItem.Condi3 Then
                          target.Limit = target.LimitItem.Limit3
                      End If
                  Case Else
                      target.Limit = target.LimitItem.Limit1
              End Select

          Case SystemCheckKeys.Ou間落差_H3
              target.Limit = target.LimitItem.Limit1

          Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
              target.Limit = target.LimitItem.Limit1

          Case SystemCheckKeys.限界濃度
              ' The limit comes from the document properties for the refrigerant type held by this
              ' class, not from the outdoor unit.
              target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)

          Case SystemCheckKeys.冷媒量合計
              ' Like the real-length case, this reads OutdoorUnits.First unguarded, and the set
              ' outdoor unit's figure replaces it when present.
              target.Limit = _tubingSystem.OutdoorUnits.First.Master.LimitRefregarant
              If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                  target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
              End If

          Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート, SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
              target.Limit = target.LimitItem.Limit1

          Case SystemCheckKeys.PMV_Iu最大実長
              If isPMVConnect = True Then
                  target.Limit = target.LimitItem.Limit1
              End If
          Case SystemCheckKeys.PMV_Iu最小実長
              If isPMVConnect = True Then
                  ' IsGreater turns this into a minimum. The limit from GetValueWithRule(Limit1)
                  ' must not be exceeded downward. Without a PMV connection, neither Limit nor
                  ' IsGreater is touched.
                  target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                  target.IsGreater = True
              End If

          Case SystemCheckKeys.マルチFS後の室内間落差H5
              'マルチFSが繋がって居たら
              Dim isExistMulti As Boolean = False
              ' Flow selectors with no Master are skipped. One multi-port master is enough to
              ' apply the limit.
              For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                  If fs.Master IsNot Nothing AndAlso fs.Master.IsMulti = True Then
                      isExistMulti = True
                      Exit For
                  End If
              Next
              If isExistMulti = True Then
                  target.Limit = target.LimitItem.Limit1
              End If
          Case SystemCheckKeys.シングルFS4シリーズ後の室内間落差H6
              'シングルFS4シリーズ後に複数台Iuが繋がっていたら
              Dim isExistSingle As Boolean = False
              For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                  ' Counts only single, long-pipe flow selectors. The limit applies when one of
                  ' them has two or more indoor units connected below it.
                  If fs.Master IsNot Nothing AndAlso fs.Master.IsMulti = False Then
                      If fs.IsLongPipe = True Then
                          If _tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing).Count > 1 Then
                              isExistSingle = True
                              Exit For
                          End If
                      End If
                  End If
              Next
              If isExistSingle = True Then
                  target.Limit = target.LimitItem.Limit1
              End If

          Case SystemCheckKeys.Iu_PMV間最大落差
              If isPMVConnect = True Then
                  target.Limit = target.LimitItem.Limit1
              End If

          Case SystemCheckKeys.FSユニットグループ最大相当長
              target.Limit = target.LimitItem.Limit1

          ' These keys assign nothing here, so each ends with whatever Limit target carried in,
          ' and the check below still runs on it.
          Case SystemCheckKeys.Iu容量総和に対するWithDXCoil機容量合計の割合
          Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上
          Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下
          Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上
          Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下
          Case SystemCheckKeys.HWM混在_HWM間落差
          Case SystemCheckKeys.ALL外調室内機間落差
              'EX-TK SHRM-MEのみ限定（エラーチェックのみなので関数使わずここに記載
          Case SystemCheckKeys.SHRM用IU間落差_Ex制限値_OUより下1
              'EX-TK SHRM-MEのみ限定（エラーチェックのみなので関数使わずここに記載
          Case SystemCheckKeys.SHRM用IU間落差_Ex制限値_OUより下2
              'EX-TK SHRM-MEのみ限定（エラーチェックのみなので関数使わずここに記載
          Case SystemCheckKeys.MiNi7用_液管総延実長_最大
              'MiNi7用
          Case SystemCheckKeys.MiNi7用_液管総延実長_最小
              'MiNi7用
          Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5

      End Select

      ' A zero Limit means no check: IsError keeps its earlier value. With IsLimitMinus the limit
      ' is negated and becomes a floor. Example: Limit 40 and Value −45 gives −45 < −40, which is
      ' an error; Value −30 is not.
      If target.Limit <> 0 Then
         Dim limit As Decimal = target.Limit
         If target.IsLimitMinus Then
            limit = limit * -1
            target.IsError = (target.Value < limit)
         ElseIf target.IsGreater Then
            target.IsError = (target.Value < limit)
         Else
            target.IsError = (target.Value > limit)
         End If
      End If

      ' The item is stored only when an entry with this Order already exists. _results is never
      ' extended here.
      If _results.ContainsKey(target.LimitItem.Order) = True Then
         '全体結果へ反映
         _results.Item(target.LimitItem.Order) = target
      End If
   End Sub

#End Region

#Region "SH_RMによる計算式：TCTCはなし"

    ''' <summary>
    ''' Returns True only if every condition below passes in turn; the first failing one exits with
    ''' the default False. Only the lower-height case above calls it.
    ''' </summary>
    Private Function SHRMe_LowestIUCheckCondi(ByVal h2Value As Decimal) As Boolean
        SHRMe_LowestIUCheckCondi = False

        '0040002 (方向性主配管)
        If h2Value >= 3 Then Exit Function

        '0050225 (外調機冷房最大運転範囲  <= 46℃) 表示条件を連系にあわせる 2011/11/06
        Dim tempValue As Double = _tubingSystem.OuterDesignCondition.DB.Cooling
        ' Cooling outdoor dry-bulb must lie in 10 to 46 inclusive.
        If tempValue < 10 OrElse 46 < tempValue Then Exit Function

        '0050225 (外調機暖房最大運転範囲  <= 15.5℃) 表示条件を連系にあわせる 2011/11/06
        If _tubingSystem.UnitType <> UnitTypeKeys.CoolOnly AndAlso _tubingSystem.UnitType <> UnitTypeKeys.CoolOnly_with_HighEfficiency Then
            tempValue = _tubingSystem.OuterDesignCondition.WB.Heating
            If tempValue < -5 OrElse 15.5 < tempValue Then Exit Function
        End If

        '0040002 (冷房標準能力(冷媒配管分岐上限長さ限界－１)が 50m 未満) 表示条件を連系にあわせる 2011/11/06
        Dim tmpItem As SystemCheckList.CheckItem = Nothing
        ' A missing item 1018 fails the test as surely as a value of 50 or more; item 1020 is
        ' treated the same way with 100.
        If _results.GetItemByItemKey(1018, tmpItem) Then '冷房標準能力(冷媒配管分岐上限長さ限界－１)
            If tmpItem.Value >= 50 Then Exit Function
        Else
            Exit Function
        End If

        '0040002 冷房標準能力（冷媒配管分岐上限長さ限界－２）が 100m 未満) 表示条件を連系にあわせる 2011/11/06
        tmpItem = Nothing
        If _results.GetItemByItemKey(1020, tmpItem) Then '冷房標準能力(冷媒配管分岐上限長さ限界－２)
            If tmpItem.Value >= 100 Then Exit Function
        Else
            Exit Function
        End If

        ' The cooling capacity ratio is scaled to percent. Example: 0.95 gives 95 and passes,
        ' while 1.02 gives 102 and fails.
        Dim rate As Double = _tubingSystem.CapacityRatio(CoolHeatKeys.冷房) * 100
        '0040002 冷房負荷率 (<=100%) 表示条件を連系にあわせる 2011/11/06
        If rate < 90 OrElse rate > 100 Then Exit Function

        '0040002 (主配管の最下流位置に単機が無い)
        If _tubingSystem.SetOutdoorUnit Is Nothing Then
            ' Any set outdoor unit fails the test. Without one, the typical outdoor unit's master
            ' capacity code must be 18 or less.
            If _tubingSystem.OutdoorUnits.Typical.Master.CapacityCode > 18 Then
                Exit Function
            End If
        Else
            Exit Function
        End If

        '0040002 (室内機容量コード >= 4) 表示条件を連系にあわせる 2011/11/06
        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
            ' Every indoor unit needs a capacity code of at least 4. With no indoor units, the
            ' loop passes trivially.
            If iu.Master(False).CapacityCode < 4 Then Exit Function
        Next

        '----------------------------------
        Return True
    End Function

#End Region


End Class
