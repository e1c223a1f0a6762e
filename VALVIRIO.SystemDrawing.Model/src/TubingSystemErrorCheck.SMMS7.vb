' Fills in and judges one system-check item at a time for particular outdoor-unit series, each
' method being handed a check item and its key by the caller. A method first reads shared inputs:
' the values stored in _results under item keys 1034 and 1035 (0 when absent), the outdoor unit's
' capacity code, and whether any indoor unit is PMV-connected. A Select Case then picks the item's
' Limit, either from the item's own LimitItem table (Limit1 to Limit4, with Condi1 and Condi2 as
' band boundaries) or from the outdoor unit master, which a set outdoor unit overrides. A common
' tail then sets IsError against that Limit and writes the item back into _results under its
' Order. Items 1034 and 1035 should already hold their values in _results before limits that
' depend on them are computed.
Imports VALVIRIO.SystemDrawing.Model.TubingSystemErrorCheck.SystemCheckKeys

Partial Public Class TubingSystemErrorCheck

#Region "物件検証(判定項目と閾値を動的に定める)"

    ''' <summary>
    ''' Judges one item for the MiniSMMSe 8-10HP series; target is ByRef, so the caller sees every
    ''' Limit, IsGreater and IsError change made here.
    ''' </summary>
    Private Sub SystemCheckByKey_MiniSMMSe_8_10HP_302(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)
        ' When the HWM-specific handler returns True this method stops at once: it sets no limit,
        ' makes no judgement and writes nothing to _results.
        If Me.SystemCheckByKey_MiniSMMS_ForHWM(target, itemKey) Then Return ' Mini_SMMS for 欧州向

        ' The value of item key 1035 feeds the maximum capacity ratio; it stays 0 when _results
        ' has no such item.
        Dim valueIu_Ou As Decimal = 0
        Dim targetItem As SystemCheckList.CheckItem = Nothing
        If (_results.GetItemByItemKey(1035, targetItem)) Then
            valueIu_Ou = targetItem.Value
        End If

        '容量コードOU
        Dim capacityCode_OU As Decimal = _tubingSystem.OutdoorUnits.First.Master.CapacityCode
        ' A set outdoor unit takes precedence over the master of the first outdoor unit; the same
        ' override order is used for real length, equivalent length and refrigerant limits below.
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
            capacityCode_OU = _tubingSystem.SetOutdoorUnit.CapacityCode
        End If

        ' Becomes True as soon as one indoor unit has PMVConnect set, and the loop exits early.
        ' Many length items below switch from Limit1 to Limit2 on this flag.
        Dim isMixPmv As Boolean = False
        '混合接続
        For Each item As IndoorUnit In _tubingSystem.IndoorUnits
            If (Not item.PMVConnect) Then Continue For
            isMixPmv = True
            Exit For
        Next

        ' Each case only assigns Limit, Unit or IsGreater; keys without a case keep whatever Limit
        ' the item arrived with, and the judgement below uses that.
        Select Case itemKey
            Case Ou_台数
                target.Unit = "Unit"
            Case Iu_接続台数
                '結果を代入
                target.Limit = getMaxIndoorCount(False, 0)
                target.Unit = "Unit"
            ' The ratio is judged as a minimum only when it is already below the minimum. Example:
            ' minimum 0.5, value 0.4 gives Limit 0.5 with IsGreater, so it errors; value 1.2 is
            ' instead compared as a maximum against GetCapacityRatioMax.
            Case 室内外容量比
                Dim minimumRatio As Double = _tubingSystem.GetCapacityRatioMin(Nothing, False)
                If target.Value < minimumRatio Then
                    target.Limit = minimumRatio
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, valueIu_Ou, False)
                End If

            ' Without PMV-connected indoor units the item's Limit1 applies; with any PMV
            ' connection Limit2 applies.
            Case 液管総延長_実長
                If Not isMixPmv Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If

            ' Without PMV the limit comes from the outdoor unit data rather than the item table;
            ' with PMV the table's Limit2 is used.
            Case 最遠配管長_実長
                If Not isMixPmv Then
                    target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxRealLength
                    If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
                    End If

                Else
                    target.Limit = target.LimitItem.Limit2
                End If

            ' Same choice as the real-length case, but taking MaxEquivalentLength from the outdoor
            ' unit data.
            Case 最遠配管長_相当長
                If Not isMixPmv Then
                    target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxEquivalentLength
                    If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2
                End If

            ' For the China build region no limit is assigned, so the item keeps its incoming
            ' Limit and is only judged if that is nonzero.
            Case 第一分岐後の最遠実長
                Dim regionKey As GlobalModule.FirstRegionKeys = GlobalModule.GetBuildRegionKey()
                Select Case regionKey
                    Case GlobalModule.FirstRegionKeys.China
                        '機能無し
                    Case Else
                        If Not isMixPmv Then
                            target.Limit = target.LimitItem.Limit1
                        Else
                            target.Limit = target.LimitItem.Limit2
                        End If
                End Select

            ' Same Limit1/Limit2 choice on the PMV flag, written with the condition in the
            ' opposite order.
            Case 第一分岐後の最遠相当長Li
                If isMixPmv Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit1
                End If

            Case メイン配管最大相当長
                If Not isMixPmv Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If

            ' The following height and length items use Limit1 regardless of the PMV flag.
            Case 末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1

            Case Iu_落差最大値_Ouより上
                target.Limit = target.LimitItem.Limit1

            Case Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1

            Case Iu間落差_H2
                target.Limit = target.LimitItem.Limit1

            ' The limit density depends on the refrigerant type held by this checker and comes
            ' from the document properties.
            Case 限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(Me._refrigerantType)

            ' The refrigerant total limit comes from outdoor unit data, again letting a set
            ' outdoor unit override the first unit's master.
            Case 冷媒量合計
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.LimitRefregarant
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
                End If

            ' Only judged when some indoor unit is PMV-connected; otherwise the item's Limit is
            ' left as received.
            Case PMV_Iu最大実長
                If isMixPmv Then
                    target.Limit = target.LimitItem.Limit1
                End If

            ' A minimum: Limit1 passes through GetValueWithRule, and IsGreater makes a value below
            ' it an error.
            Case PMV_Iu最小実長
                If isMixPmv Then
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If

            ' Items for all-fresh-air indoor systems take Limit1 with no condition here.
            Case メイン配管最大実長_ALL外調機用_L1
                target.Limit = target.LimitItem.Limit1

            Case メイン配管最大相当長_ALL外調機用_L1e
                target.Limit = target.LimitItem.Limit1

            ' Banded by the heating wet-bulb design temperature. Example with Condi1 = 5 and
            ' Condi2 = 10: wb 3 gives Limit1 as a minimum, wb 7 gives Limit2 as a minimum, and wb
            ' 12 gives Limit3 without setting IsGreater here.
            Case メイン配管最小相当長_ALL外調機用_L1e
                Dim wb As Decimal = _tubingSystem.OuterDesignCondition.WB.Heating
                If wb < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                    target.IsGreater = True
                ElseIf wb < target.LimitItem.Condi2 Then
                    target.Limit = target.LimitItem.Limit2
                    target.IsGreater = True
                Else
                    target.Limit = target.LimitItem.Limit3
                End If
        End Select

        ' A Limit of 0 means the item is not judged, and IsError keeps whatever it held. With
        ' IsLimitMinus the limit is negated and treated as a floor, so Limit 40 makes any value
        ' below -40 an error. IsGreater makes the limit a floor; otherwise it is a ceiling, so
        ' Limit 50 with value 55 is an error.
        If target.Limit <> 0 Then
            Dim limit As Decimal = target.Limit
            If target.IsLimitMinus Then
                limit *= -1
                target.IsError = target.Value < limit
            ElseIf target.IsGreater Then
                target.IsError = (target.Value < limit)
            Else
                target.IsError = (target.Value > limit)
            End If
        End If

        ' The judged item replaces the entry under its Order only when that Order already exists;
        ' no new entry is ever added.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results(target.LimitItem.Order) = target
        End If

    End Sub

    ''' <summary>
    ''' Judges one item for the SMMS7 series. Limits depend on the PMV flag, on two U-type DX kit
    ''' conditions and on bands of the capacity code and of the key 1034 and 1035 values.
    ''' </summary>
    Private Sub SystemCheckByKey_SMMS7_601(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)

        ' valueIu_1 (item key 1034) bands the Li and lowest-indoor-unit limits, and valueIu_Ou
        ' (item key 1035) bands the height limits and the capacity ratio maximum. Both default to
        ' 0 when missing, which puts them in the lowest band.
        Dim valueIu_1 As Decimal = 0
        Dim valueIu_Ou As Decimal = 0

        Dim targetItem As SystemCheckList.CheckItem = Nothing
        If (_results.GetItemByItemKey(1034, targetItem)) Then
            valueIu_1 = targetItem.Value
        End If

        targetItem = Nothing
        If (_results.GetItemByItemKey(1035, targetItem)) Then
            valueIu_Ou = targetItem.Value
        End If

        '容量コードOU
        Dim capacityCode_OU As Decimal = _tubingSystem.OutdoorUnits.First.Master.CapacityCode
        ' The capacity code bands the liquid-pipe total and main-pipe limits below, with a set
        ' outdoor unit taking precedence.
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
            capacityCode_OU = _tubingSystem.SetOutdoorUnit.CapacityCode
        End If

        ' True when at least one indoor unit is PMV-connected; only the PMV length items below
        ' read it.
        Dim isMixPmv As Boolean = False
        '混合接続
        For Each item As IndoorUnit In _tubingSystem.IndoorUnits
            If (Not item.PMVConnect) Then Continue For
            isMixPmv = True
            Exit For
        Next

        Dim isMIXFSAC As Boolean = _tubingSystem.IsMixedDxInterFace()
        Dim isMIXFSACStandardTCC As Boolean = _tubingSystem.IsMixedDxInterFaceStandardTCC()

        '2023/03/30 パッケージ選択可能なリージョンでMIXされている場合の制限を追加
        'TCTC制御設定、室内機のうち、Ute-kitが0～10の数量が1台以上あるいは、
        'Ute-ki>0および(室内機すべてTCTC設定)の場合、以下の表に異なる制限を適用する。
        'それ以外の場合、Standard-Ut-ki=10の制限を適用する。
        Dim isMIXFSACTCTC As Boolean = False
        Dim isUTkit0to10 As Boolean = False
        ' isUTkit0to10 is set only in a region where DX packages are selectable and the system
        ' mixes TCTC DX interfaces. It is then set either because isUtypeDxKit0to10 holds or
        ' because zoning temperature control is TA. Later cases call isUtypeDxKit0to10 again to
        ' tell these two reasons apart.
        If SelectableDxRegion() Then
            If _tubingSystem.IsMixedTCTCDxInterFace() = True Then
                If _tubingSystem.isUtypeDxKit0to10() = True Then
                    isUTkit0to10 = True
                Else
                    If _tubingSystem.ZoningTemperatureControl = ZoningTempControls.TA Then
                        isUTkit0to10 = True
                    End If
                End If
            End If
        End If

        ' As in the other checkers, cases only set Limit, Unit or IsGreater, and a key without a
        ' case keeps its incoming Limit.
        Select Case itemKey
            Case Ou_台数
                target.Unit = "Unit"
            Case Iu_接続台数
                '結果を代入
                target.Limit = getMaxIndoorCount(False, 0)
                target.Unit = "Unit"
            Case 室内外容量比
                Dim minimumRatio As Double = _tubingSystem.GetCapacityRatioMin(Nothing, False)
                If target.Value < minimumRatio Then
                    target.Limit = minimumRatio
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, valueIu_Ou, False)
                End If

            Case 液管総延長_実長
                '【7-22】
                If isMIXFSACTCTC = True Then
                    target.Limit = target.LimitItem.Limit3
                Else
                    ' With a kit of 0 to 10 the limit is fixed at 100; when isUTkit0to10 came from
                    ' TA zoning instead, Limit3 applies.
                    If isUTkit0to10 = True Then
                        If _tubingSystem.isUtypeDxKit0to10() = True Then
                            target.Limit = 100
                        Else
                            target.Limit = target.LimitItem.Limit3
                        End If
                    Else
                        ' Banded by capacity code. Example with Condi1 = 10 and Condi2 = 20: code
                        ' 8 gives Limit1, code 15 gives Limit2, and code 25 leaves Limit
                        ' unchanged.
                        If (capacityCode_OU < target.LimitItem.Condi1) Then
                            '【7-28】
                            target.Limit = target.LimitItem.Limit1
                        ElseIf (capacityCode_OU < target.LimitItem.Condi2) Then
                            '【7-27】
                            target.Limit = target.LimitItem.Limit2
                        End If
                    End If
                End If

            ' In the kit case no real-length limit is set, while TA zoning uses Limit2 and all
            ' other systems use the outdoor unit's MaxRealLength.
            Case 最遠配管長_実長
                If isMIXFSACTCTC = True Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    If isUTkit0to10 = True Then
                        If _tubingSystem.isUtypeDxKit0to10() = True Then
                        Else
                            target.Limit = target.LimitItem.Limit2
                        End If
                    Else
                        target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxRealLength
                        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                            target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
                        End If
                    End If
                End If

            ' Unlike the real-length case, the kit case here fixes the equivalent length limit at
            ' 100.
            Case 最遠配管長_相当長
                If isMIXFSACTCTC = True Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    If isUTkit0to10 = True Then
                        If _tubingSystem.isUtypeDxKit0to10() = True Then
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
                End If


            Case 第一分岐後の最遠相当長Li
                '判定項目ごとに制限値(閾値)を代入
                If isMIXFSACTCTC = True Then
                    target.Limit = target.LimitItem.Limit3
                Else
                    If isUTkit0to10 = True Then
                        '標準冷媒サイクルTypeU-Kit 0-10の場合、第一分岐後の最遠相当長Liの制限を無視する。
                        If _tubingSystem.isUtypeDxKit0to10() = True Then
                        Else
                            ' Under TA zoning both bands give Limit3, so only valueIu_1 at or
                            ' above Condi2 leaves the limit unset.
                            If (valueIu_1 < target.LimitItem.Condi1) Then
                                target.Limit = target.LimitItem.Limit3
                            ElseIf (valueIu_1 < target.LimitItem.Condi2) Then
                                target.Limit = target.LimitItem.Limit3
                            End If
                        End If
                    Else
                        ' Outside the TCTC mix, valueIu_1 below Condi1 gives Limit1, below Condi2
                        ' gives Limit2, and any higher value leaves Limit unchanged.
                        If (valueIu_1 < target.LimitItem.Condi1) Then
                            '【7-32】
                            target.Limit = target.LimitItem.Limit1
                        ElseIf (valueIu_1 < target.LimitItem.Condi2) Then
                            '【7-31】
                            target.Limit = target.LimitItem.Limit2
                        End If
                    End If
                End If
            ' The farthest equivalent length between outdoor units always uses Limit1 here.
            Case 室外機間の最遠相当長LO
                target.Limit = target.LimitItem.Limit1

            ' Same capacity-code banding as the liquid-pipe total: codes at or above Condi2 get no
            ' limit from this case.
            Case メイン配管最大実長
                If (capacityCode_OU < target.LimitItem.Condi1) Then
                    '【7-36】
                    target.Limit = target.LimitItem.Limit1
                ElseIf (capacityCode_OU < target.LimitItem.Condi2) Then
                    '【7-35】
                    target.Limit = target.LimitItem.Limit2
                End If

            Case メイン配管最大相当長
                If (capacityCode_OU < target.LimitItem.Condi1) Then
                    '【7-39】
                    target.Limit = target.LimitItem.Limit1
                ElseIf (capacityCode_OU < target.LimitItem.Condi2) Then
                    '【7-38】
                    target.Limit = target.LimitItem.Limit2
                End If
            ' The kit case sets no limit, TA zoning uses Limit2, and other systems use Limit1.
            Case 末端分岐から室内ユニットまでの最大実長
                '【5-9】
                If isMIXFSACTCTC = True Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    If isUTkit0to10 = True Then
                        If _tubingSystem.isUtypeDxKit0to10() = True Then
                        Else
                            target.Limit = target.LimitItem.Limit2
                        End If
                    Else
                        target.Limit = target.LimitItem.Limit1
                    End If
                End If
            ' This case has no statements and Visual Basic cases do not fall through, so
            ' Ou_接続配管_実長 keeps its incoming Limit; only the next key gets Limit1.
            Case Ou_接続配管_実長
            Case Ou_接続配管_最大相当長
                '【222-4)】
                target.Limit = target.LimitItem.Limit1
            ' Follows the same kit, TA and default split as the terminal-branch length, choosing
            ' between Limit2 and Limit1.
            Case 分岐部間の最大相当長
                '【6-b)】
                If isMIXFSACTCTC = True Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    If isUTkit0to10 = True Then
                        If _tubingSystem.isUtypeDxKit0to10() = True Then
                        Else
                            target.Limit = target.LimitItem.Limit2
                        End If
                    Else
                        target.Limit = target.LimitItem.Limit1
                    End If
                End If


            ' valueIu_Ou below Condi1 selects Limit1; any other value, including one equal to
            ' Condi1, selects Limit2.
            Case Iu_落差最大値_Ouより上
                '【7-43】
                If (valueIu_Ou < target.LimitItem.Condi1) Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
                '【7-49】Iu_落差最大値_Ouより上（step1）及び第二段以後に配置したIu落差最大値（step2）の低い方とする。

            Case Iu_落差最小値_Ouより下
                '6-4-6 Iu_落差最小値_Ouより下
                If isMIXFSACTCTC = True Then
                    '【4-3-(a)】'※この場合、英語文内の表記は『Standard-UT / kit=0～10』
                    target.Limit = target.LimitItem.Limit4
                Else
                    ' The kit case fixes the limit at 40; TA zoning gives Limit4 while valueIu_1
                    ' is below Condi2 and otherwise leaves the limit unset. Outside the mix,
                    ' Limit1 applies when SMMSe_LowestIUCheckCondi returns True for valueIu_Ou;
                    ' otherwise valueIu_Ou below Condi2 gives Limit2 and any higher value gives
                    ' Limit3.
                    If isUTkit0to10 = True Then
                        '【4-3-(b)】
                        If _tubingSystem.isUtypeDxKit0to10() = True Then
                            target.Limit = 40
                        Else
                            If (valueIu_1 < target.LimitItem.Condi1) Then
                                target.Limit = target.LimitItem.Limit4
                            ElseIf (valueIu_1 < target.LimitItem.Condi2) Then
                                target.Limit = target.LimitItem.Limit4
                            End If
                        End If
                    Else
                        '[バグ2257・3949] 400系統の現行踏襲（マニュアル)
                        If SMMSe_LowestIUCheckCondi(valueIu_Ou, True, True) Then   '大の場合　８HP以上
                            '【4-3-1-(d)】
                            target.Limit = target.LimitItem.Limit1
                        ElseIf (valueIu_Ou < target.LimitItem.Condi2) Then
                            '【4-3-1-(b)】
                            target.Limit = target.LimitItem.Limit2
                        Else
                            '【4-3-1-(c)】
                            target.Limit = target.LimitItem.Limit3
                        End If
                    End If
                End If
            Case Iu間落差_H2
                '【13-1】
                '【バグ2723】都多フラグの分岐を削除
                Dim positionKey As GlobalModule.OuPositions = _tubingSystem.OutdoorunitPosition(False)
                ' When OutdoorunitPosition reports Mixed, the indoor height difference uses
                ' Limit2; every other position uses Limit1.
                If positionKey = GlobalModule.OuPositions.Mixed Then
                    '【15-1】
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit1
                End If
            ' The height difference between outdoor units uses Limit1 unconditionally.
            Case Ou間落差_H3
                '【14-1】
                target.Limit = target.LimitItem.Limit1

            ' The limit density comes from the document properties for this checker's refrigerant
            ' type.
            Case 限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(Me._refrigerantType)

            Case 冷媒量合計
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.LimitRefregarant
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
                End If

            ' The PMV length items are limited only when some indoor unit is PMV-connected; the
            ' minimum also sets IsGreater so that a shortfall is an error.
            Case PMV_Iu最大実長
                If isMixPmv Then
                    target.Limit = target.LimitItem.Limit1
                End If

            Case PMV_Iu最小実長
                If isMixPmv Then
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If

            ' Only systems reported as mixing in fresh-air indoor units get Limit1; otherwise the
            ' incoming Limit stands.
            Case ALL外調室内機間落差
                If _tubingSystem.IsMixedFreshAirIndoorUnit() Then
                    target.Limit = target.LimitItem.Limit1
                End If

        End Select

        ' Same judgement as in the other series: nonzero limits only, with IsLimitMinus and then
        ' IsGreater deciding whether the limit acts as a floor.
        If target.Limit <> 0 Then
            Dim limit As Decimal = target.Limit
            If target.IsLimitMinus Then
                limit *= -1
                target.IsError = target.Value < limit
            ElseIf target.IsGreater Then
                target.IsError = (target.Value < limit)
            Else
                target.IsError = (target.Value > limit)
            End If
        End If

        ' Replaces the existing result under the item's Order, and adds nothing if that Order is
        ' absent.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results(target.LimitItem.Order) = target
        End If

    End Sub

    ''' <summary>
    ''' SMMS 7.2 DDC基板用の物件検証
    ''' </summary>
    ''' <param name="target"></param>
    ''' <param name="itemKey"></param>
    Private Sub SystemCheckByKey_SMMS7_DDC_602(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)

        ' The key 1034 and 1035 values are read the same way and default to 0, so a missing item
        ' falls into the lowest band.
        Dim valueIu_1 As Decimal = 0
        Dim valueIu_Ou As Decimal = 0

        Dim targetItem As SystemCheckList.CheckItem = Nothing
        If (_results.GetItemByItemKey(1034, targetItem)) Then
            valueIu_1 = targetItem.Value
        End If

        targetItem = Nothing
        If (_results.GetItemByItemKey(1035, targetItem)) Then
            valueIu_Ou = targetItem.Value
        End If

        '容量コードOU
        Dim capacityCode_OU As Decimal = _tubingSystem.OutdoorUnits.First.Master.CapacityCode
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
            capacityCode_OU = _tubingSystem.SetOutdoorUnit.CapacityCode
        End If

        ' The PMV flag here affects only the two PMV length items.
        Dim isMixPmv As Boolean = False
        '混合接続
        For Each item As IndoorUnit In _tubingSystem.IndoorUnits
            If (Not item.PMVConnect) Then Continue For
            isMixPmv = True
            Exit For
        Next

        ' Compared with the SMMS7 checker, the length items take Limit1 directly, with no kit, TA
        ' or PMV variants.
        Select Case itemKey
            Case Ou_台数
                target.Unit = "Unit"
            Case Iu_接続台数
                '結果を代入
                target.Limit = getMaxIndoorCount(False, 0)
                target.Unit = "Unit"
            Case 室内外容量比
                Dim minimumRatio As Double = _tubingSystem.GetCapacityRatioMin(Nothing, False)
                If target.Value < minimumRatio Then
                    target.Limit = minimumRatio
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, valueIu_Ou, False)
                End If

            Case 液管総延長_実長
                target.Limit = target.LimitItem.Limit1

            Case 最遠配管長_実長
                target.Limit = target.LimitItem.Limit1

            Case 最遠配管長_相当長
                target.Limit = target.LimitItem.Limit1

            ' valueIu_1 below Condi1 gives Limit1, below Condi2 gives Limit2, and values at or
            ' above Condi2 keep the incoming Limit.
            Case 第一分岐後の最遠相当長Li
                '判定項目ごとに制限値(閾値)を代入
                If (valueIu_1 < target.LimitItem.Condi1) Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf (valueIu_1 < target.LimitItem.Condi2) Then
                    target.Limit = target.LimitItem.Limit2
                End If

            Case 室外機間の最遠相当長LO
                target.Limit = target.LimitItem.Limit1

            ' Banded by capacity code as in the SMMS7 checker; codes at or above Condi2 set no
            ' limit.
            Case メイン配管最大実長
                If (capacityCode_OU < target.LimitItem.Condi1) Then
                    '【7-36】
                    target.Limit = target.LimitItem.Limit1
                ElseIf (capacityCode_OU < target.LimitItem.Condi2) Then
                    '【7-35】
                    target.Limit = target.LimitItem.Limit2
                End If

            Case メイン配管最大相当長
                If (capacityCode_OU < target.LimitItem.Condi1) Then
                    '【7-39】
                    target.Limit = target.LimitItem.Limit1
                ElseIf (capacityCode_OU < target.LimitItem.Condi2) Then
                    '【7-38】
                    target.Limit = target.LimitItem.Limit2
                End If

            Case 末端分岐から室内ユニットまでの最大実長
                '【5-9】
                target.Limit = target.LimitItem.Limit1

            ' Ou_接続配管_実長 has no statements and does not fall through, so only Ou_接続配管_最大相当長
            ' receives Limit1.
            Case Ou_接続配管_実長
            Case Ou_接続配管_最大相当長
                target.Limit = target.LimitItem.Limit1

            Case 分岐部間の最大相当長
                target.Limit = target.LimitItem.Limit1

            ' The split is on valueIu_Ou against Condi1, with values equal to Condi1 taking
            ' Limit2.
            Case Iu_落差最大値_Ouより上
                '【7-43】
                If (valueIu_Ou < target.LimitItem.Condi1) Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
                '【7-49】Iu_落差最大値_Ouより上（step1）及び第二段以後に配置したIu落差最大値（step2）の低い方とする。

            Case Iu_落差最小値_Ouより下
                '【7-51】
                target.Limit = target.LimitItem.Limit1

            Case Ou間落差_H3
                '【14-2】
                target.Limit = target.LimitItem.Limit1

            ' Limit density and refrigerant total are taken the same way as in the other series.
            Case 限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(Me._refrigerantType)

            Case 冷媒量合計
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.LimitRefregarant
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
                End If

            Case PMV_Iu最大実長
                If isMixPmv Then
                    target.Limit = target.LimitItem.Limit1
                End If

            ' Only with a PMV-connected indoor unit: Limit1 passes through GetValueWithRule and is
            ' judged as a minimum.
            Case PMV_Iu最小実長
                If isMixPmv Then
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If

        End Select

        ' Judges only nonzero limits: a negated floor under IsLimitMinus, a floor under IsGreater,
        ' and otherwise a ceiling.
        If target.Limit <> 0 Then
            Dim limit As Decimal = target.Limit
            If target.IsLimitMinus Then
                limit *= -1
                target.IsError = target.Value < limit
            ElseIf target.IsGreater Then
                target.IsError = (target.Value < limit)
            Else
                target.IsError = (target.Value > limit)
            End If
        End If

        ' The item is written back only when _results already has an entry for its Order.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results(target.LimitItem.Order) = target
        End If

    End Sub

    ''' <summary>
    ''' The body is empty, so the item keeps its incoming fields: no limit, no judgement and no
    ''' write to _results.
    ''' </summary>
    Private Sub SystemCheckByKey_MiNi_SMMS_7_701(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)
        'バグ1969対応　mini SMMS7はこのエラーチェック対象外とする

    End Sub

#End Region

End Class
