' Three check routines for different system types follow the same steps. Each takes one check item
' and its key and picks a limit for that key. The limit comes from the first outdoor unit's master
' record, from the set outdoor unit when there is one, from the item's own LimitItem values, or
' from the system's capacity-ratio bounds. The routine then marks the item as an error by
' comparing its Value with that limit and writes it back into the shared _results collection under
' its LimitItem.Order. Two routines also check whether any indoor unit has a PMV connection, which
' switches several length limits to LimitItem.Limit2. The side-blow routine first hands the item
' to SystemCheckByKey_SideBlow_ForHWM and stops there when that call returns True.
Partial Public Class TubingSystemErrorCheck

#Region "private member"

#End Region


#Region "private methods(個別取得処理) MiNi_VRF"


    ''' <summary>
    ''' システムチェック595 MiNi_VRF
    ''' </summary>
    ''' <param name="target">チェック結果</param>
    ''' <remarks></remarks>
    Private Sub SystemCheckByKey_MiNi_SMMS_e_301(ByRef target As SystemCheckList.CheckItem _
                                                 , ByVal itemKey As SystemCheckKeys)    'KitL1
        ' capaRate stays zero unless _results already holds a 室内外容量比 item, so this check depends
        ' on that ratio having been stored earlier; its only use is as the second argument to
        ' GetCapacityRatioMax.
        Dim capaRate As Decimal = Decimal.Zero
        Dim ouCapRate As SystemCheckList.CheckItem = New SystemCheckList.CheckItem
        Call _results.GetItemByItemKey(SystemCheckKeys.Ou_容量コード合計, ouCapRate)
        ' A fresh item is passed to the lookup, and its Value is copied into capaRate only when
        ' the lookup reports success.
        ouCapRate = New SystemCheckList.CheckItem
        If _results.GetItemByItemKey(SystemCheckKeys.室内外容量比, ouCapRate) = True Then
            capaRate = ouCapRate.Value
        End If

        ' The master capacity code of the first outdoor unit is read first, and the set unit's
        ' code is taken as well when a set outdoor unit exists.
        Dim capaCodes As Integer = _tubingSystem.OutdoorUnits.First.Master.CapacityCode
        Dim capaCodeAp As Integer = 0
        If Me._tubingSystem.SetOutdoorUnit Is Nothing = False Then
            capaCodeAp = _tubingSystem.SetOutdoorUnit.CapacityCode
        Else

        End If
        'PMV接続する室内機があるかを調べる
        Dim pmvConnect As Boolean = False
        ' The loop stops at the first indoor unit with PMVConnect set. An empty indoor list leaves
        ' pmvConnect False, and that flag decides below between Limit1 and Limit2 and whether the
        ' PMV length checks get a limit at all.
        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
            If iu.PMVConnect = True Then
                pmvConnect = True
                Exit For
            End If
        Next


        ' Keys whose Case has no body leave target.Limit as it came in, so the final comparison
        ' uses whatever limit the item already carried. VB Case blocks do not fall through, so an
        ' empty Case does not share the body of the Case after it.
        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                ' The unit count only gets its display unit and no limit here.
                target.Unit = "Unit"
            Case SystemCheckKeys.Iu_接続台数
                'KitL1
                target.Limit = CDec(Me.getMaxIndoorCount(False, Decimal.Zero))
                target.Unit = "Unit"
                'KitL1
            Case SystemCheckKeys.Ou_馬力合計
                'ここでは、スルー
            Case SystemCheckKeys.Ou_冷房合計_kW
                'ここでは、スルー
            Case SystemCheckKeys.Ou_暖房合計_kW
                'ここでは、スルー
            Case SystemCheckKeys.Iu_冷房定格合計_kW
                'ここでは、スルー
            Case SystemCheckKeys.Iu_冷房補正合計_kW
                'ここでは、スルー
            Case SystemCheckKeys.Iu_暖房定格合計_kW
                'ここでは、スルー
            Case SystemCheckKeys.Iu_暖房補正合計_kW
                'ここでは、スルー
            Case SystemCheckKeys.Iu_容量コード合計
                'ここでは、スルー
            Case SystemCheckKeys.Ou_容量コード合計
                'ここでは、スルー
            Case SystemCheckKeys.室内外容量比
                ' When the ratio is below the minimum, the minimum becomes a lower bound through
                ' IsGreater. Otherwise the maximum becomes an upper bound. For example, with a
                ' minimum of 0.5 a value of 0.4 gives Limit 0.5 and an error. With a value of 1.35
                ' and a maximum of 1.3, the error comes from the else branch.
                Dim capacityRatioMinText As Double = Convert.ToDouble(_tubingSystem.GetCapacityRatioMin(Nothing, False))
                If CType(target.Value, Double) < capacityRatioMinText Then
                    'KitL1
                    target.Limit = CDec(capacityRatioMinText)
                    target.IsGreater = True
                    'KitL1
                Else
                    ' The maximum depends on capaRate, the stored ratio read at the top; a missing
                    ' ratio passes zero.
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, capaRate, False)
                End If
                'KitL1
            Case SystemCheckKeys.液管総延長_実長
                '接続台数上限以下 
                If _tubingSystem.IndoorUnits.Count > 0 Then
                    If pmvConnect = False Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        target.Limit = target.LimitItem.Limit2
                    End If
                End If
            Case SystemCheckKeys.最遠配管長_実長
                If pmvConnect = False Then
                    ' Without PMV the limit comes from the outdoor master record and is replaced
                    ' by the set unit's MaxRealLength when a set outdoor unit exists. With PMV the
                    ' LimitItem's Limit2 is used instead.
                    target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxRealLength
                    'サイズ5～14はセット品 
                    If Me._tubingSystem.SetOutdoorUnit Is Nothing = False Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
                    Else
                        '上記以外
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.最遠配管長_相当長
                If pmvConnect = False Then
                    ' This uses the same order as the real-length case: master value first, then
                    ' the set unit's equivalent length, with PMV choosing Limit2.
                    target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxEquivalentLength
                    'サイズ5～14はセット品 
                    If Me._tubingSystem.SetOutdoorUnit Is Nothing = False Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength
                    Else
                        '上記以外
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.第一分岐後の最遠実長
                'ここでは、スルー
                'KitL11
            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                ' PMV connection selects Limit2; otherwise Limit1 applies.
                If pmvConnect = False Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.室外機間の最遠相当長LO
                'ここでは、スルー
            Case SystemCheckKeys.メイン配管最大実長
                'ここでは、スルー
            Case SystemCheckKeys.メイン配管最大相当長
                If pmvConnect = False Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1
            ' The empty Case lines down to Ou_落差最小値 do not share the assignment below them; only
            ' Iu_落差最大値_Ouより上 receives Limit1.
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
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou_Iu間落差_H1
                'ここでは、スルー
            Case SystemCheckKeys.Iu間落差_H2
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou間落差_H3
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
                'ここでは、スルー
            Case SystemCheckKeys.限界濃度
                ' The limit density comes from the owning document's properties for the current
                ' _refrigerantType and is cast to Decimal.
                target.Limit = CType(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType), Decimal)
            Case SystemCheckKeys.追加冷媒量
                'ここでは、スルー(FINAL_ERROR_CHECK_ON_SaveData 内で判断)
                '上記以外
            Case SystemCheckKeys.冷媒量合計
                ' The refrigerant limit follows the master-then-set-unit order, so a set outdoor
                ' unit's value always wins when present.
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.LimitRefregarant
                If Me._tubingSystem.SetOutdoorUnit Is Nothing = False Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
                Else
                    '上記以外
                End If
                'KitL110
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
                'KitL11
            Case SystemCheckKeys.PMV_Iu最大実長
                ' The PMV length checks get a limit only when a PMV unit exists. Without one the
                ' limit is untouched, and a zero limit means the item is not judged.
                If pmvConnect = True Then
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.PMV_Iu最小実長
                If pmvConnect = True Then
                    ' The minimum PMV length is Limit1 passed through GetValueWithRule. IsGreater
                    ' turns it into a lower bound, so a shorter run is an error.
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If
            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1
                '上記以外
                'パッケージシステムチェック ALL外調機用 2015
            Case SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e
        End Select

        ' A zero limit skips judging and leaves IsError unchanged. IsLimitMinus is checked before
        ' IsGreater: the limit is negated and a value below it is an error, so limit 40 with value
        ' −45 compares −45 < −40 and is an error. IsGreater makes the limit a lower bound.
        ' Otherwise the limit is an upper bound, so 60 against 50 is an error.
        If target.Limit <> Decimal.Zero Then
            Dim limit = target.Limit
            If target.IsLimitMinus = True Then
                limit = limit * Decimal.MinusOne
                target.IsError = target.Value < limit
            ElseIf target.IsGreater = True Then
                target.IsError = target.Value < limit
            Else
                target.IsError = target.Value > limit
            End If
        End If
        ' The item is written back only if _results already has an entry at this Order; nothing is
        ' added. The caller also sees the changes through the ByRef parameter.
        If _results.ContainsKey(target.LimitItem.Order) = True Then
            _results.Item(target.LimitItem.Order) = target
        End If

    End Sub


    ''' <summary>
    ''' システムチェック596 MiNi_VRF_RoofTop
    ''' </summary>
    ''' <param name="target">チェック結果</param>
    ''' <remarks></remarks>
    Private Sub SystemCheckByKey_MiNi_SMMSe_RoofTop_303(ByRef target As SystemCheckList.CheckItem _
                                                        , ByVal itemKey As SystemCheckKeys)     'KitL1
        ' The roof-top routine reads the stored capacity ratio the same way, for use with
        ' GetCapacityRatioMax, but does not look for PMV connections, so its length keys use
        ' Limit1 or outdoor data directly.
        Dim capaRate As Decimal = Decimal.Zero
        Dim tmpCap As SystemCheckList.CheckItem = New SystemCheckList.CheckItem
        tmpCap = New SystemCheckList.CheckItem
        If _results.GetItemByItemKey(SystemCheckKeys.室内外容量比, tmpCap) = True Then
            capaRate = tmpCap.Value
        End If
        ' The capacity codes are read in the same master-then-set-unit order as in the routine
        ' above.
        Dim capaCodes As Integer = _tubingSystem.OutdoorUnits.First.Master.CapacityCode
        Dim capaCodeAp As Integer = 0
        If Me._tubingSystem.SetOutdoorUnit Is Nothing = False Then
            capaCodeAp = _tubingSystem.SetOutdoorUnit.CapacityCode
        End If

        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                target.Unit = "Unit"
            Case SystemCheckKeys.Iu_接続台数
                'KitL1
                target.Limit = CDec(Me.getMaxIndoorCount(False, Decimal.Zero))
                target.Unit = "Unit"
                'KitL1
            Case SystemCheckKeys.室内外容量比
                ' The same min/max ratio logic applies: below the minimum it becomes a lower
                ' bound, otherwise the maximum computed with capaRate is an upper bound.
                Dim capacityRatioMinText As Double = Convert.ToDouble(_tubingSystem.GetCapacityRatioMin(Nothing, False))
                If CType(target.Value, Double) < capacityRatioMinText Then
                    'KitL1
                    target.Limit = CDec(capacityRatioMinText)
                    target.IsGreater = True
                    'KitL1
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, capaRate, False)
                End If
            Case SystemCheckKeys.液管総延長_実長
                ' Here the total liquid pipe length always takes Limit1, with no indoor-count
                ' guard and no PMV switch.
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.最遠配管長_実長
                ' The set outdoor unit's MaxRealLength overrides the first outdoor master's value
                ' when present.
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxRealLength
                'サイズ5～14はセット品 
                If Me._tubingSystem.SetOutdoorUnit Is Nothing = False Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
                Else
                    '上記以外
                End If
            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e
                ' The heating WB of the outdoor design condition picks the band. Below Condi1 the
                ' limit is Limit1 as a lower bound, below Condi2 it is Limit2 as a lower bound,
                ' and otherwise Limit3 with IsGreater untouched. For example, with Condi1 −5,
                ' Condi2 0 and WB −2, Limit2 is the minimum.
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
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.限界濃度
                ' The limit density is taken from the document properties for _refrigerantType, as
                ' in the routine above.
                target.Limit = CType(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType), Decimal)
            Case SystemCheckKeys.冷媒量合計
                ' The refrigerant limit uses the same set-unit override as the other routines.
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.LimitRefregarant
                If Me._tubingSystem.SetOutdoorUnit Is Nothing = False Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
                Else
                    '上記以外
                End If
            ' The keys from here down carry only comments and keep their incoming limits in this
            ' routine.
            Case SystemCheckKeys.Ou_馬力合計
                'ここでは、スルー
            Case SystemCheckKeys.Ou_冷房合計_kW
                'ここでは、スルー
            Case SystemCheckKeys.Ou_暖房合計_kW
                'ここでは、スルー
            Case SystemCheckKeys.Iu_冷房定格合計_kW
                'ここでは、スルー
            Case SystemCheckKeys.Iu_冷房補正合計_kW
                'ここでは、スルー
            Case SystemCheckKeys.Iu_暖房定格合計_kW
                'ここでは、スルー
            Case SystemCheckKeys.Iu_暖房補正合計_kW
                'ここでは、スルー
            Case SystemCheckKeys.Iu_容量コード合計
                'ここでは、スルー
            Case SystemCheckKeys.Ou_容量コード合計
                'ここでは、スルー
            Case SystemCheckKeys.最遠配管長_相当長
                'ここでは、スルー
            Case SystemCheckKeys.第一分岐後の最遠実長
                'ここでは、スルー
            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                'ここでは、スルー
            Case SystemCheckKeys.室外機間の最遠相当長LO
                'ここでは、スルー
            Case SystemCheckKeys.メイン配管最大実長
                'ここでは、スルー
            Case SystemCheckKeys.メイン配管最大相当長
                'ここでは、スルー
            Case SystemCheckKeys.シングルFSユニットから分岐後のFS_室内ユニット最大相当長
                'ここでは、スルー
            Case SystemCheckKeys.FSユニット3シリーズ_Iu間の最大実長
                'ここでは、スルー
            Case SystemCheckKeys.FSユニット4シリーズ_Iu間の最大実長
                'ここでは、スルー
            Case SystemCheckKeys.分岐管_FSユニット4シリーズ間の最遠相当長
                'ここでは、スルー
            Case SystemCheckKeys.マルチポートFS_Iu最大実長
                'ここでは、スルー
            Case SystemCheckKeys.Ou_接続配管_最大相当長
                'ここでは、スルー
            Case SystemCheckKeys.分岐部間の最大相当長
                'ここでは、スルー
            Case SystemCheckKeys.Ou_落差最大値
                'ここでは、スルー
            Case SystemCheckKeys.Ou_落差最小値
                'ここでは、スルー
            Case SystemCheckKeys.Ou_Iu間落差_H1
                'ここでは、スルー
            Case SystemCheckKeys.Iu間落差_H2
                'ここでは、スルー
            Case SystemCheckKeys.Ou間落差_H3
                'ここでは、スルー
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
                'ここでは、スルー
            Case SystemCheckKeys.追加冷媒量
                'ここでは、スルー(FINAL_ERROR_CHECK_ON_SaveData 内で判断)
            Case SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1
                'ここでは、スルー(FINAL_ERROR_CHECK_ON_SaveData 内で判断)
        End Select


        ' This step uses the same evaluation rules as above: a zero limit skips judging,
        ' IsLimitMinus negates and checks a lower bound, IsGreater checks a lower bound, and
        ' otherwise the limit is a maximum.
        If target.Limit <> Decimal.Zero Then
            Dim limit = target.Limit
            If target.IsLimitMinus = True Then
                limit = limit * Decimal.MinusOne
                target.IsError = target.Value < limit
            ElseIf target.IsGreater = True Then
                target.IsError = target.Value < limit
            Else
                target.IsError = target.Value > limit
            End If
        End If

        ' The item is stored back only when its Order key already exists in _results.
        If _results.ContainsKey(target.LimitItem.Order) = True Then
            _results.Item(target.LimitItem.Order) = target
        End If

    End Sub

#End Region

#Region "private methods(個別取得処理)Side_blow_VRF"
    ''' <summary>
    ''' システムチェック597 Side_blow_VRF
    ''' </summary>
    ''' <param name="target">チェック結果</param>
    ''' <remarks></remarks>
    Private Sub SystemCheckByKey_Side_blow_VRF401(ByRef target As SystemCheckList.CheckItem _
                                                  , ByVal itemKey As SystemCheckKeys)   'KitL1
        ' When the HWM side-blow handler reports True, this routine returns at once, with no limit
        ' selection, evaluation or write-back here.
        If SystemCheckByKey_SideBlow_ForHWM(target, itemKey) = True Then
            Return
        End If
        ' The stored ratio supplies capaRate for the maximum capacity ratio; it stays zero when no
        ' ratio item is found.
        Dim capaRate As Decimal = Decimal.Zero
        Dim ouCapRate As SystemCheckList.CheckItem = New SystemCheckList.CheckItem
        Call _results.GetItemByItemKey(SystemCheckKeys.Ou_容量コード合計, ouCapRate)
        ouCapRate = New SystemCheckList.CheckItem
        If _results.GetItemByItemKey(SystemCheckKeys.室内外容量比, ouCapRate) = True Then
            capaRate = ouCapRate.Value
        End If
        Dim capaCodes As Integer = _tubingSystem.OutdoorUnits.First.Master.CapacityCode
        Dim capaCodeAp As Integer = 0
        If Me._tubingSystem.SetOutdoorUnit Is Nothing = False Then
            capaCodeAp = _tubingSystem.SetOutdoorUnit.CapacityCode
        Else

        End If
        'PMV接続する室内機があるかを調べる
        Dim pmvConnect As Boolean = False
        ' The PMV detection is the same as in the first routine: the first indoor unit with
        ' PMVConnect sets the flag, and an empty list leaves it False.
        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
            If iu.PMVConnect = True Then
                pmvConnect = True
                Exit For
            End If
        Next

        Select Case itemKey
            ' The unit count here sets neither a limit nor a display unit.
            Case SystemCheckKeys.Ou_台数
                'KitL1
            Case SystemCheckKeys.Iu_接続台数
                target.Limit = CDec(Me.getMaxIndoorCount(False, Decimal.Zero))
                target.Unit = "Unit"
                'KitL1
            Case SystemCheckKeys.Ou_馬力合計
                'ここでは、スルー
            Case SystemCheckKeys.Ou_冷房合計_kW
                'ここでは、スルー
            Case SystemCheckKeys.Ou_暖房合計_kW
                'ここでは、スルー
            Case SystemCheckKeys.Iu_冷房定格合計_kW
                'ここでは、スルー
            Case SystemCheckKeys.Iu_冷房補正合計_kW
                'ここでは、スルー
            Case SystemCheckKeys.Iu_暖房定格合計_kW
                'ここでは、スルー
            Case SystemCheckKeys.Iu_暖房補正合計_kW
                'ここでは、スルー
            Case SystemCheckKeys.Iu_容量コード合計
                'ここでは、スルー
            Case SystemCheckKeys.Ou_容量コード合計
                'ここでは、スルー
            Case SystemCheckKeys.室内外容量比
                ' The ratio is judged against the minimum as a lower bound when below it, and
                ' otherwise against the maximum derived from capaRate.
                Dim capacityRatioMinText As Double = Convert.ToDouble(_tubingSystem.GetCapacityRatioMin(Nothing, False))
                If CType(target.Value, Double) < capacityRatioMinText Then
                    'KitL1
                    target.Limit = CDec(capacityRatioMinText)
                    target.IsGreater = True
                    'KitL1
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, capaRate, False)
                End If
            Case SystemCheckKeys.液管総延長_実長
                ' Unlike the first routine, the limit is chosen even when there are no indoor
                ' units.
                If pmvConnect = False Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.最遠配管長_実長
                If pmvConnect = False Then
                    ' Without PMV the outdoor data applies, and the set unit's value overrides it
                    ' when present; with PMV, Limit2 applies.
                    target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxRealLength
                    'サイズ5～14はセット品 
                    If Me._tubingSystem.SetOutdoorUnit Is Nothing = False Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
                    Else
                        '上記以外
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.最遠配管長_相当長
                If pmvConnect = False Then
                    target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxEquivalentLength
                    'サイズ5～14はセット品 
                    If Me._tubingSystem.SetOutdoorUnit Is Nothing = False Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength
                    Else
                        '上記以外
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.第一分岐後の最遠実長
                ' Limit1 is the default. Limit2 replaces it only when Limit2 is positive and a PMV
                ' unit is connected, so a zero Limit2 keeps Limit1 even with PMV.
                target.Limit = target.LimitItem.Limit1
                If target.LimitItem.Limit2 > 0 Then
                    'PMV=G
                    If pmvConnect = True Then
                        target.Limit = target.LimitItem.Limit2
                    End If
                End If

            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                If pmvConnect = False Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.室外機間の最遠相当長LO
                'ここでは、スルー
            Case SystemCheckKeys.メイン配管最大実長
                ' The main pipe maximum real length follows the same rule: Limit2 is used only
                ' when it is positive and PMV is connected.
                target.Limit = target.LimitItem.Limit1
                If target.LimitItem.Limit2 > 0 Then
                    'PMV=G
                    If pmvConnect = True Then
                        target.Limit = target.LimitItem.Limit2
                    End If
                End If

            ' Here the main pipe maximum equivalent length gets no limit, unlike in the first
            ' routine.
            Case SystemCheckKeys.メイン配管最大相当長

            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長

                ' The limit from the last branch to an indoor unit is Limit1 regardless of PMV.
                target.Limit = target.LimitItem.Limit1

            ' These empty Cases do not fall through, so only Iu_落差最大値_Ouより上 below assigns Limit1.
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
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1

            ' The outdoor-to-indoor height difference gets no limit in this routine.
            Case SystemCheckKeys.Ou_Iu間落差_H1

                '一列(ST)の第一列目が基準となる

            Case SystemCheckKeys.Iu間落差_H2
                target.Limit = target.LimitItem.Limit1
            ' The empty Cases for H3, H4, additional refrigerant and the multi-port totals leave
            ' their limits unchanged.
            Case SystemCheckKeys.Ou間落差_H3
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
            Case SystemCheckKeys.限界濃度
                ' The limit density comes from the document properties for _refrigerantType.
                target.Limit = CType(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType), Decimal)
            Case SystemCheckKeys.追加冷媒量
            Case SystemCheckKeys.冷媒量合計
                ' The refrigerant limit comes from the master record, and the set outdoor unit's
                ' value overrides it.
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.LimitRefregarant
                If Me._tubingSystem.SetOutdoorUnit Is Nothing = False Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
                Else
                    '上記以外
                End If
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
            Case SystemCheckKeys.PMV_Iu最大実長
                ' The maximum PMV run gets Limit1 only when PMV is connected.
                If pmvConnect = True Then
                    target.Limit = target.LimitItem.Limit1
                End If

            Case SystemCheckKeys.PMV_Iu最小実長
                If pmvConnect = True Then
                    ' The minimum PMV run becomes a lower bound from GetValueWithRule(Limit1), and
                    ' only when PMV is connected.
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If
            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1
                '上記以外
                'パッケージシステムチェック ALL外調機用 2015
            Case SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e
            ' Keys not listed fall here and keep their incoming limit.
            Case Else

        End Select


        ' The limit is judged the same way: zero skips the check, IsLimitMinus takes precedence
        ' over IsGreater, and otherwise the limit is an upper bound.
        If target.Limit <> Decimal.Zero Then
            Dim limit = target.Limit
            If target.IsLimitMinus = True Then
                limit = limit * Decimal.MinusOne
                target.IsError = target.Value < limit
            ElseIf target.IsGreater = True Then
                target.IsError = target.Value < limit
            Else
                target.IsError = target.Value > limit
            End If
        End If
        ' The write-back happens only when _results already contains this Order.
        If _results.ContainsKey(target.LimitItem.Order) = True Then
            _results.Item(target.LimitItem.Order) = target
        End If

    End Sub

#End Region

End Class
