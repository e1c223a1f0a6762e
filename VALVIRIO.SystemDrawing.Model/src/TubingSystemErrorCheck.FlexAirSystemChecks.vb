' Sets the limit and pass/fail flag of one system-level check item for three check variants,
' numbered 6000, 6001 and 6002, each in its own routine. Each routine first reads the current
' Iu間落差_H2 value through GetValueSystemCheck and gets the system's outdoor master from
' _tubingSystem. Routine 6000 also reads the Ou_Iu間落差_H1 value. A Select Case on the key then sets
' target.Limit from one of three sources: the item's LimitItem bounds and conditions, the outdoor
' master data, or the document properties. The shared tail compares target.Value with that limit,
' skipping the check when the limit is zero. It then stores the item back into _results under its
' LimitItem.Order, but only when that slot already exists.
Partial Public Class TubingSystemErrorCheck

#Region " 制限値チェック用プロパティ "

#End Region

#Region " チェックロジック設定 "

#End Region

#Region " キーによるシステム単位のチェック "

    ''' <summary>
    ''' Fills in the limit for the check item named by itemKey and updates target.IsError. Because
    ''' target is ByRef, the caller sees every change made here, and the same item is also written
    ''' into _results at the end.
    ''' </summary>
    Private Sub SystemCheckByKey_FlexAir_6000(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)

        ' Both heights start at 0. They stay 0 only if GetValueSystemCheck leaves Value unset,
        ' which makes every "< Condi1" test below pick Limit1 when Condi1 is positive.
        Dim h2 As Decimal = 0
        Dim h3 As Decimal = 0
        With Me
            Dim h2Item As New SystemCheckList.CheckItem
            ' GetValueSystemCheck fills a fresh CheckItem for the given key, and only its Value is
            ' read back. The target item itself is not touched by this call.
            .GetValueSystemCheck(h2Item, SystemCheckKeys.Iu間落差_H2)
            h2 = h2Item.Value

            Dim h3Item As New SystemCheckList.CheckItem
            ' The value stored under Ou_Iu間落差_H1 is kept in h3. Only the 第一分岐後の最遠相当長Li case reads
            ' h3.
            .GetValueSystemCheck(h3Item, SystemCheckKeys.Ou_Iu間落差_H1)
            h3 = h3Item.Value
        End With
        Dim ouMaster As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster()

        Dim capCode As Decimal = ouMaster.CapacityCode
        Dim outdoor2PipeSize As Decimal = ouMaster.Key

        ' VB Select Case never falls through. A key with an empty Case, or with no Case at all,
        ' keeps whatever Limit the target arrived with.
        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                target.Unit = "Unit"
            Case SystemCheckKeys.Iu_接続台数
                target.Limit = getMaxIndoorCount(False, 0)
                target.Unit = "Unit"
            ' The total and sum keys get no limit in this routine, so only a Limit already set on
            ' the target can produce an error for them.
            Case SystemCheckKeys.Ou_馬力合計, _
            SystemCheckKeys.Ou_冷房合計_kW, _
            SystemCheckKeys.Ou_暖房合計_kW, _
            SystemCheckKeys.Iu_冷房定格合計_kW, _
            SystemCheckKeys.Iu_冷房補正合計_kW, _
            SystemCheckKeys.Iu_暖房定格合計_kW, _
            SystemCheckKeys.Iu_暖房補正合計_kW, _
            SystemCheckKeys.Iu_容量コード合計, _
            SystemCheckKeys.Ou_容量コード合計

            ' When the ratio is below the minimum, the minimum becomes the limit and IsGreater
            ' flips the test to "error if below". Otherwise the maximum from GetCapacityRatioMax,
            ' which takes h2, is the ceiling.
            Case SystemCheckKeys.室内外容量比, _
            SystemCheckKeys.CapacityRatio_HP_日本用

                '室内外容量比(%)
                Dim capacityRatioMin As Double = _tubingSystem.GetCapacityRatioMin(Nothing)
                ' For example, with a minimum of 50 and a Value of 45, Limit becomes 50 with
                ' IsGreater set, and the tail flags 45 < 50 as an error. With a Value of 120 and a
                ' maximum of 130, 120 > 130 is false, so no error is set.
                If target.Value < capacityRatioMin Then
                    target.Limit = CDec(capacityRatioMin)
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, h2)
                End If

            ' IsError is set here only when GetCapacityRankRatioLimt returns False. If
            ' target.Limit is nonzero after that call, the comparison at the end recomputes
            ' IsError and replaces this flag.
            Case SystemCheckKeys.CapacityRatio_Rank_日本用
                '合計CRがRank制限値を超過しないこと
                If GetCapacityRankRatioLimt(target, ouMaster, h2) = False Then target.IsError = True

            Case SystemCheckKeys.液管総延長_実長
                target.Limit = target.LimitItem.Limit1

            ' Both farthest-pipe limits come straight from the outdoor master, not from LimitItem.
            Case SystemCheckKeys.最遠配管長_実長
                target.Limit = ouMaster.MaxRealLength
            Case SystemCheckKeys.最遠配管長_相当長
                target.Limit = ouMaster.MaxEquivalentLength

            Case SystemCheckKeys.第一分岐後の最遠実長

            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                ' The limit is chosen by the Ou_Iu間落差_H1 value. For example, with Condi1 = 40, an
                ' h3 of 30 selects Limit1, while an h3 of 40 or more selects Limit2.
                If h3 < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.室外機間の最遠相当長LO

            Case SystemCheckKeys.メイン配管最大実長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.メイン配管最大相当長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1
            ' This matches the raw key values 1023 through 1031 inclusive and does nothing for
            ' them.
            Case 1023 To 1031

            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                ' Both height-difference keys choose between Limit1 and Limit2 with the same h2
                ' threshold, Condi1.
                If h2 < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If

            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                If h2 < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.Ou_Iu間落差_H1

            Case SystemCheckKeys.Iu間落差_H2
                ' CapacityRatio is scaled by 100 before the test. For example, a ratio of 1.10
                ' gives 110 > 105 and selects Limit2, while exactly 1.05 gives 105, which is not
                ' greater than 105, and selects Limit1.
                If _tubingSystem.CapacityRatio(GlobalModule.CoolHeatKeys.冷房) * 100 > 105 Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit1
                End If

            Case SystemCheckKeys.Ou間落差_H3

            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4

            Case SystemCheckKeys.限界濃度
                ' The limit density is looked up on the owning document's properties for this
                ' system's refrigerant type.
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)

            Case SystemCheckKeys.追加冷媒量

            Case SystemCheckKeys.冷媒量合計
                target.Limit = ouMaster.LimitRefregarant


        End Select

        ' A zero limit means "no check". In that case IsError is left exactly as it was on entry
        ' or as the cases above set it.
        If target.Limit <> 0 Then

            Dim limitValue As Decimal = target.Limit

            ' With IsLimitMinus set, the stored limit is negated and the value must not fall below
            ' it. For example, a Limit of 40 becomes -40, so a Value of -45 is an error and -30 is
            ' not.
            If target.IsLimitMinus Then
                'マイナス制限値の場合
                limitValue = limitValue * (-1)
                target.IsError = target.Value < limitValue
            ElseIf target.IsGreater Then
                '制限値より大きい耐量が適合
                target.IsError = target.Value < limitValue
            Else
                ' This is the default rule: the limit is an upper bound. A Value equal to the
                ' limit passes.
                target.IsError = target.Value > limitValue
            End If

        End If

        ' An existing entry in _results is replaced, keyed by LimitItem.Order. A new entry is
        ' never added, so an Order missing from _results is silently not recorded.
        If _results.ContainsKey(target.LimitItem.Order) Then _results(target.LimitItem.Order) = target

    End Sub

    ''' <summary>
    ''' Uses the same flow as routine 6000 but with fixed limits. It only reads h2 (for the
    ''' capacity-ratio maximum and the rank check), and most length and height keys take
    ''' LimitItem.Limit1 without any condition.
    ''' </summary>
    Private Sub SystemCheckByKey_FlexAir_6001(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)

        Dim h2 As Decimal = 0
        With Me
            Dim h2Item As New SystemCheckList.CheckItem
            .GetValueSystemCheck(h2Item, SystemCheckKeys.Iu間落差_H2)
            h2 = h2Item.Value

        End With
        Dim ouMaster As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster()

        Dim capCode As Decimal = ouMaster.CapacityCode
        Dim outdoor2PipeSize As Decimal = ouMaster.Key

        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                target.Unit = "Unit"
            Case SystemCheckKeys.Iu_接続台数
                target.Limit = getMaxIndoorCount(False, 0)
                target.Unit = "Unit"
            Case SystemCheckKeys.Ou_馬力合計, _
            SystemCheckKeys.Ou_冷房合計_kW, _
            SystemCheckKeys.Ou_暖房合計_kW, _
            SystemCheckKeys.Iu_冷房定格合計_kW, _
            SystemCheckKeys.Iu_冷房補正合計_kW, _
            SystemCheckKeys.Iu_暖房定格合計_kW, _
            SystemCheckKeys.Iu_暖房補正合計_kW, _
            SystemCheckKeys.Iu_容量コード合計, _
            SystemCheckKeys.Ou_容量コード合計

            Case SystemCheckKeys.室内外容量比, _
            SystemCheckKeys.CapacityRatio_HP_日本用
                '室内外容量比(%)
                Dim capacityRatioMin As Double = _tubingSystem.GetCapacityRatioMin(Nothing)
                If target.Value < capacityRatioMin Then
                    target.Limit = CDec(capacityRatioMin)
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, h2)
                End If

            Case SystemCheckKeys.CapacityRatio_Rank_日本用
                '合計CRがRank制限値を超過しないこと
                If GetCapacityRankRatioLimt(target, ouMaster, h2) = False Then target.IsError = True

            Case SystemCheckKeys.液管総延長_実長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.最遠配管長_実長
                target.Limit = ouMaster.MaxRealLength
            Case SystemCheckKeys.最遠配管長_相当長
                target.Limit = ouMaster.MaxEquivalentLength
            ' This empty Case does nothing for 第一分岐後の最遠実長; it does not run the Limit1 assignment
            ' on the next Case.
            Case SystemCheckKeys.第一分岐後の最遠実長
            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.室外機間の最遠相当長LO
            Case SystemCheckKeys.メイン配管最大実長
            Case SystemCheckKeys.メイン配管最大相当長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1
            Case 1023 To 1031

            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                ' Unlike routine 6000, neither height-difference key compares h2 with Condi1 here;
                ' Limit1 always applies.
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou_Iu間落差_H1
            Case SystemCheckKeys.Iu間落差_H2
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou間落差_H3
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
            Case SystemCheckKeys.限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)
            Case SystemCheckKeys.追加冷媒量
            Case SystemCheckKeys.冷媒量合計
                target.Limit = ouMaster.LimitRefregarant
        End Select

        If target.Limit <> 0 Then

            Dim limitValue As Decimal = target.Limit

            If target.IsLimitMinus Then
                'マイナス制限値の場合
                limitValue = limitValue * (-1)
                target.IsError = target.Value < limitValue
            ElseIf target.IsGreater Then
                '制限値より大きい耐量が適合
                target.IsError = target.Value < limitValue
            Else
                target.IsError = target.Value > limitValue
            End If

        End If

        If _results.ContainsKey(target.LimitItem.Order) Then _results(target.LimitItem.Order) = target

    End Sub

    ''' <summary>
    ''' Uses the same flow again, but most length limits depend on the outdoor master's capacity
    ''' code and the main tube's liquid pipe size. Several height and branch limits are chosen by
    ''' comparing the capacity code with LimitItem.Condi1 and Condi2.
    ''' </summary>
    Private Sub SystemCheckByKey_FlexAir_6002(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)

        Dim h2 As Decimal = 0
        With Me
            Dim h2Item As New SystemCheckList.CheckItem
            .GetValueSystemCheck(h2Item, SystemCheckKeys.Iu間落差_H2)
            h2 = h2Item.Value

        End With
        Dim ouMaster As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster()

        ' Both stay 0 when no outdoor master is found. A capCode of 0 always takes the "< 8"
        ' branches below.
        Dim capCode As Decimal = 0
        Dim outdoor2PipeSize As Decimal = 0
        If ouMaster IsNot Nothing Then
            capCode = ouMaster.CapacityCode
            outdoor2PipeSize = ouMaster.Key
        End If

        ' The main tube's liquid pipe size is in millimetres. It stays 0 when there is no main
        ' tube, so the smallest-pipe branch (<= 9.5 or <= 12.7) is taken.
        Dim liquidSize_mm As Decimal = 0
        If _tubingSystem.MainTube IsNot Nothing Then
            liquidSize_mm = _tubingSystem.MainTube.GetPipeSize().Liquid
        End If

        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                target.Unit = "Unit"
            Case SystemCheckKeys.Iu_接続台数
                target.Limit = getMaxIndoorCount(False, 0)
                target.Unit = "Unit"
            Case SystemCheckKeys.Ou_馬力合計, _
            SystemCheckKeys.Ou_冷房合計_kW, _
            SystemCheckKeys.Ou_暖房合計_kW, _
            SystemCheckKeys.Iu_冷房定格合計_kW, _
            SystemCheckKeys.Iu_冷房補正合計_kW, _
            SystemCheckKeys.Iu_暖房定格合計_kW, _
            SystemCheckKeys.Iu_暖房補正合計_kW, _
            SystemCheckKeys.Iu_容量コード合計, _
            SystemCheckKeys.Ou_容量コード合計

            Case SystemCheckKeys.室内外容量比, _
            SystemCheckKeys.CapacityRatio_HP_日本用
                '室内外容量比(%)
                Dim capacityRatioMin As Double = _tubingSystem.GetCapacityRatioMin(Nothing)
                If target.Value < capacityRatioMin Then
                    target.Limit = CDec(capacityRatioMin)
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, h2)
                End If

            Case SystemCheckKeys.CapacityRatio_Rank_日本用
                '合計CRがRank制限値を超過しないこと
                If GetCapacityRankRatioLimt(target, ouMaster, h2) = False Then target.IsError = True

            ' There are four possible limits. Codes below 8 use Limit1 or Limit2, split at 9.5 mm;
            ' other codes use Limit3 or Limit4, split at 12.7 mm. For example, capCode 6 with a
            ' 12.7 mm liquid pipe gives Limit2, and capCode 10 with 12.7 mm gives Limit3.
            Case SystemCheckKeys.液管総延長_実長

                ' RAS-3HVNP・4HVNP,5HVNP

                ' ◆メイン配管9.5mm以下の場合
                If capCode < 8 Then
                    ' 1対1 接続、同時冷房時 RAS-3HVNP
                    If liquidSize_mm <= 9.5 Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        target.Limit = target.LimitItem.Limit2

                    End If
                Else
                    ' 1対1 接続、同時冷房時 RAS-4HVNP,5HVNP
                    If liquidSize_mm <= 12.7 Then
                        target.Limit = target.LimitItem.Limit3
                    Else
                        target.Limit = target.LimitItem.Limit4

                    End If
                End If

            ' When the pipe is within the size threshold, the outdoor master's MaxRealLength
            ' applies. A larger pipe uses Limit2 for codes below 8 or Limit4 otherwise.
            Case SystemCheckKeys.最遠配管長_実長

                ' RAS-3HVNP・4HVNP,5HVNP

                If capCode < 8 Then
                    ' 1対1 接続、同時冷房時 RAS-3HVNP,4HVNP
                    If liquidSize_mm <= 9.5 Then
                        target.Limit = ouMaster.MaxRealLength
                    Else
                        target.Limit = target.LimitItem.Limit2

                    End If
                Else
                    ' 1対1 接続、同時冷房時 RAS-5HVNP
                    If liquidSize_mm <= 12.7 Then
                        target.Limit = ouMaster.MaxRealLength
                    Else
                        target.Limit = target.LimitItem.Limit4

                    End If
                End If

            ' This uses the same split as the real length, with MaxEquivalentLength as the
            ' in-range limit.
            Case SystemCheckKeys.最遠配管長_相当長
                ' RAS-3HVNP・4HVNP,5HVNP

                If capCode < 8 Then
                    ' 1対1 接続、同時冷房時 RAS-3HVNP,4HVNP
                    If liquidSize_mm <= 9.5 Then

                        target.Limit = ouMaster.MaxEquivalentLength

                    Else
                        target.Limit = target.LimitItem.Limit2

                    End If
                Else
                    ' 1対1 接続、同時冷房時 RAS-5HVNP
                    If liquidSize_mm <= 12.7 Then

                        target.Limit = ouMaster.MaxEquivalentLength

                    Else
                        target.Limit = target.LimitItem.Limit4

                    End If
                End If

            Case SystemCheckKeys.第一分岐後の最遠実長

            ' This uses the same four-way choice of Limit1 to Limit4 as 液管総延長_実長.
            Case SystemCheckKeys.第一分岐後の最遠相当長Li

                ' RAS-3HVNP・4HVNP,5HVNP

                If capCode < 8 Then
                    ' 1対1 接続、同時冷房時 RAS-3HVNP,4HVNP
                    If liquidSize_mm <= 9.5 Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        target.Limit = target.LimitItem.Limit2

                    End If
                Else
                    ' 1対1 接続、同時冷房時 RAS-5HVNP
                    If liquidSize_mm <= 12.7 Then
                        target.Limit = target.LimitItem.Limit3
                    Else
                        target.Limit = target.LimitItem.Limit4

                    End If
                End If

            Case SystemCheckKeys.室外機間の最遠相当長LO

            Case SystemCheckKeys.メイン配管最大実長


            ' This uses the same four-way choice by capacity code and liquid pipe size as above.
            Case SystemCheckKeys.メイン配管最大相当長
                ' RAS-3HVNP・4HVNP,5HVNP

                If capCode < 8 Then
                    ' 1対1 接続、同時冷房時 RAS-3HVNP,4HVNP
                    If liquidSize_mm <= 9.5 Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        target.Limit = target.LimitItem.Limit2

                    End If
                Else
                    ' 1対1 接続、同時冷房時 RAS-5HVNP
                    If liquidSize_mm <= 12.7 Then
                        target.Limit = target.LimitItem.Limit3
                    Else
                        target.Limit = target.LimitItem.Limit4

                    End If
                End If

            ' The first matching Case wins. For example, with Condi1 = 8 and Condi2 = 12, capCode
            ' 6 gets Limit1 and capCode 10 gets Limit2. capCode 14 matches neither, so the
            ' incoming Limit is kept.
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                ' RAS-3HVNP・4HVNP,5HVNP

                Select Case capCode
                    ' 1対1 接続、同時冷房時 RAS-3HVNP,4HVNP,5HVNP
                    Case Is < target.LimitItem.Condi1
                        target.Limit = target.LimitItem.Limit1
                    Case Is < target.LimitItem.Condi2
                        target.Limit = target.LimitItem.Limit2

                End Select

            ' This matches the raw key values 1023 through 1031 and, as in the other routines,
            ' does nothing for them.
            Case 1023 To 1031

            ' Both height keys and Iu間落差_H2 use the same capacity-code bands, Condi1 and Condi2,
            ' for their limits. h2 is read in this routine but does not choose these limits.
            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                ' RAS-3HVNP・4HVNP,5HVNP

                Select Case capCode
                    ' 1対1 接続、同時冷房時  RAS-3HVNP,4HVNP,5HVNP
                    Case Is < target.LimitItem.Condi1
                        target.Limit = target.LimitItem.Limit1
                    Case Is < target.LimitItem.Condi2
                        target.Limit = target.LimitItem.Limit2

                End Select

            Case SystemCheckKeys.Iu_落差最小値_Ouより下

                ' RAS-3HVNP・4HVNP,5HVNP
                Select Case capCode
                    ' 1対1 接続、同時冷房時  RAS-3HVNP,4HVNP,5HVNP
                    Case Is < target.LimitItem.Condi1
                        target.Limit = target.LimitItem.Limit1
                    Case Is < target.LimitItem.Condi2
                        target.Limit = target.LimitItem.Limit2

                End Select

            Case SystemCheckKeys.Ou_Iu間落差_H1

            ' A capacity code at or above Condi2 leaves the limit unchanged here as well.
            Case SystemCheckKeys.Iu間落差_H2
                ' RAS-3HVNP・4HVNP,5HVNP
                Select Case capCode
                    ' 1対1 接続、同時冷房時  RAS-3HVNP,4HVNP,5HVNP
                    Case Is < target.LimitItem.Condi1
                        target.Limit = target.LimitItem.Limit1
                    Case Is < target.LimitItem.Condi2
                        target.Limit = target.LimitItem.Limit2

                End Select

            Case SystemCheckKeys.Ou間落差_H3

            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4

            Case SystemCheckKeys.限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)

            Case SystemCheckKeys.追加冷媒量

            Case SystemCheckKeys.冷媒量合計
                ' The refrigerant total is bounded by the outdoor master's LimitRefregarant value.
                target.Limit = ouMaster.LimitRefregarant

        End Select


        ' This is the same comparison tail as in the other routines: zero skips the check,
        ' IsLimitMinus negates the limit, IsGreater makes it a lower bound, and otherwise it is an
        ' upper bound.
        If target.Limit <> 0 Then

            Dim limitValue As Decimal = target.Limit

            If target.IsLimitMinus Then
                'マイナス制限値の場合
                limitValue = limitValue * (-1)
                target.IsError = target.Value < limitValue
            ElseIf target.IsGreater Then
                '制限値より大きい耐量が適合
                target.IsError = target.Value < limitValue
            Else
                target.IsError = target.Value > limitValue
            End If

        End If

        ' As in the other routines, the result is stored only over an existing _results entry for
        ' this Order.
        If _results.ContainsKey(target.LimitItem.Order) Then _results(target.LimitItem.Order) = target

    End Sub


#End Region


End Class
