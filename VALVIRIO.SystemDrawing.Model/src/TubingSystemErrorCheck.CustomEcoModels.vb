' Each routine fills in the limit of one system check item for an LC tubing system, and each is
' chosen by its numeric model suffix. It picks the limit from one of three sources. The first is
' the outdoor unit's own maximum or minimum real length. The second is one of the check item's
' Limit1 to Limit3 values. The third is the refrigerant limit density. The choice depends on which
' split set types are connected, the document's piping-rule switch and, for the first two
' routines, the outdoor capacity code. Items that do not apply to a single set are dropped from
' the shared _results. Every routine that finds an outdoor unit ends with SetLcErrorJudgment on
' the updated item.
Option Strict Off

Imports VALVIRIO.Utility
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects

Partial Public Class TubingSystemErrorCheck

    ''' <summary>
    ''' LC独自の系統図チェック処理
    ''' </summary>
    Private Sub SystemCheckByKey_Custom_UltraPowerEco_10000(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)
        ' firstIu is never reassigned, so the later test firstIu = doubleTwin is true exactly when
        ' a double twin set is connected.
        Dim firstIu As Boolean = True
        Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        ' With no LC outdoor unit the routine returns before touching target, so no limit is set
        ' and SetLcErrorJudgment is not called.
        If ou Is Nothing Then
            Exit Sub
        End If
        Dim key As SysCheckTableKeys = target.LimitItem.SystemCheckTableKey

        ' Several of these flags may be true at once; each Select Case True below takes the first
        ' matching case in written order, so single wins over twin, twin over triple, and so on.
        Dim [single] As Boolean = IsConnect_LCSetType(ou, LCType.SplitSingle)
        Dim twin As Boolean = IsConnect_LCSetType(ou, LCType.SplitTwin)
        Dim triple As Boolean = IsConnect_LCSetType(ou, LCType.SplitTriple)
        Dim doubleTwin As Boolean = IsConnect_LCSetType(ou, LCType.SplitDoubleTwin)

        ' When this document-level switch is off, the length items get a limit of 0, while the
        ' drop-height and limit-density items are still set.
        Dim IsPipingRuleChecked As Boolean = _tubingSystem.OwnerCollection.Document.IsPipingRuleChecked

        ' The capacity code picks the tier against significant (8). For example, a twin system
        ' with code 10 gets Limit3 for the farthest real length, and code 5 gets Limit2.
        Dim HpCapacity As Decimal = GetLCOduCapacityCode(_tubingSystem)
        Dim significant As Integer = 8
        Select Case itemKey
            Case SystemCheckKeys.最遠配管長_実長
                If IsPipingRuleChecked Then
                    Select Case True
                        Case [single]
                            ' A single set takes its farthest real length from the outdoor unit
                            ' itself rather than from the check item's limits.
                            target.Limit = ou.MaxRealLength
                        Case twin, triple, doubleTwin
                            If (HpCapacity < significant) Then
                                target.Limit = target.LimitItem.Limit2                            '変数マスタから汎用的に取得
                            ElseIf (HpCapacity >= significant) Then
                                target.Limit = target.LimitItem.Limit3
                            Else
                                ' Exit Select only leaves the inner Select Case True, and
                                ' target.Limit keeps whatever value it already held.
                                Exit Select
                            End If
                        Case Else
                            target.Limit = 0
                    End Select
                Else
                    target.Limit = 0
                End If
            Case SystemCheckKeys.最遠配管長_相当長
                If IsPipingRuleChecked Then
                    Select Case True
                        Case [single]
                            target.Limit = target.LimitItem.Limit1
                        Case twin, triple, doubleTwin
                            ' The lower bound here is the literal 8, and the upper tier is capped
                            ' by Condi2. With Condi2 = 12, code 10 gives Limit2, while code 14
                            ' reaches Exit Select and leaves the limit unchanged.
                            If (HpCapacity < 8) Then
                                target.Limit = target.LimitItem.Limit1                            '変数マスタから汎用的に取得
                            ElseIf (HpCapacity <= target.LimitItem.Condi2) Then
                                target.Limit = target.LimitItem.Limit2
                            Else
                                Exit Select
                            End If
                        Case Else
                            target.Limit = 0
                    End Select
                Else
                    target.Limit = 0
                End If
            Case SystemCheckKeys.室外機から室内機_最短配管長_LC用
                If IsPipingRuleChecked Then
                    ' The minimum length comes from the outdoor unit and is the same for every set
                    ' type.
                    target.Limit = ou.MinRealLength
                Else
                    target.Limit = 0
                End If
            Case SystemCheckKeys.第一分岐後の最遠実長
                If IsPipingRuleChecked Then
                    If (firstIu = doubleTwin) Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        ' For any system that is not double twin, this check's entry, keyed by
                        ' Order, is removed from _results so it is not reported, and its limit is
                        ' zeroed.
                        _results.Remove(target.LimitItem.Order)
                        target.Limit = 0
                    End If
                Else
                    target.Limit = 0
                End If
            Case SystemCheckKeys.分岐管間差の最大長_LC用
                ' This item is not gated by the piping-rule switch up front. For twin or double
                ' twin with the switch off, Limit is never assigned and keeps its incoming value.
                ' A triple-only system falls to Else and gets 0.
                If [single] Then
                    _results.Remove(target.LimitItem.Order)
                    target.Limit = 0
                ElseIf twin Then
                    If IsPipingRuleChecked Then
                        target.Limit = target.LimitItem.Limit1
                    End If
                ElseIf doubleTwin Then
                    If IsPipingRuleChecked Then
                        target.Limit = target.LimitItem.Limit2
                    End If
                Else
                    target.Limit = 0
                End If
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                If IsPipingRuleChecked Then
                    Select Case True
                        Case [single]
                            ' Single sets have no terminal branch, so the item is removed from the
                            ' results.
                            _results.Remove(target.LimitItem.Order)
                            target.Limit = 0
                        Case twin, triple
                            If (HpCapacity < significant) Then
                                target.Limit = target.LimitItem.Limit1
                            ElseIf (HpCapacity >= significant) Then
                                target.Limit = target.LimitItem.Limit2
                            Else
                                target.Limit = 0
                            End If
                        ' At capacity 8 or above, double twin uses Limit3 while twin and triple
                        ' use Limit2. Below 8, all three use Limit1.
                        Case doubleTwin
                            If (HpCapacity < significant) Then
                                target.Limit = target.LimitItem.Limit1
                            ElseIf (HpCapacity >= significant) Then
                                target.Limit = target.LimitItem.Limit3
                            Else
                                target.Limit = 0
                            End If
                        Case Else
                            target.Limit = 0
                    End Select
                Else
                    target.Limit = 0
                End If
            Case SystemCheckKeys.Iu_落差最大値_Ouより上, SystemCheckKeys.Iu_落差最小値_Ouより下
                ' Both indoor drop-height items take Limit1 regardless of set type or the
                ' piping-rule switch.
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.限界濃度
                ' The LC refrigerant type is converted to RefrigerantTypeKeys to look up the
                ' document's limit density, and the result is converted to Decimal for Limit.
                target.Limit = CType(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(CType(GetLCRefrigerantType(), RefrigerantTypeKeys)), Decimal)
            Case SystemCheckKeys.Iu間落差_H2
                ' connetSet is always True, so [single] = connetSet is the same as [single].
                Dim connetSet As Boolean = True
                Select Case True
                    Case [single] = connetSet
                        _results.Remove(target.LimitItem.Order)
                        target.Limit = 0
                    ' Because = binds tighter than OrElse, this reads twin OrElse triple OrElse
                    ' (doubleTwin = True). It matches when any of the three is connected.
                    Case twin OrElse triple OrElse doubleTwin = connetSet
                        target.Limit = target.LimitItem.Limit1
                    Case Else
                        target.Limit = 0
                End Select
        End Select
        ''↓メニュー「系統図チェック(その他の機種(詳細))」の判定結果が「エラー」の場合
        SetLcErrorJudgment(target)
    End Sub


    ''' <summary>
    ''' LC独自の系統図チェック処理
    ''' </summary>
    Private Sub SystemCheckByKey_Custom_SuperPowerEco_Gold_10001(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)
        ' Same as firstIu above: always True, so the later comparison reduces to the doubleTwin
        ' flag.
        Dim firstIu As Boolean = True
        Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        ' A missing outdoor unit leaves target and _results untouched.
        If ou Is Nothing Then
            Exit Sub
        End If
        Dim key As SysCheckTableKeys = target.LimitItem.SystemCheckTableKey

        Dim [single] As Boolean = IsConnect_LCSetType(ou, LCType.SplitSingle)
        Dim twin As Boolean = IsConnect_LCSetType(ou, LCType.SplitTwin)
        Dim triple As Boolean = IsConnect_LCSetType(ou, LCType.SplitTriple)
        Dim doubleTwin As Boolean = IsConnect_LCSetType(ou, LCType.SplitDoubleTwin)

        Dim IsPipingRuleChecked As Boolean = _tubingSystem.OwnerCollection.Document.IsPipingRuleChecked

        Dim HpCapacity As Decimal = GetLCOduCapacityCode(_tubingSystem)
        Dim significant As Integer = 8
        Select Case itemKey
            Case SystemCheckKeys.最遠配管長_実長
                If IsPipingRuleChecked Then
                    Select Case True
                        Case [single]
                            target.Limit = ou.MaxRealLength
                        Case twin, triple, doubleTwin
                            If (HpCapacity < significant) Then
                                ' This matches the UltraPowerEco rule: below capacity 8 gives
                                ' Limit2, and 8 or above gives Limit3.
                                target.Limit = target.LimitItem.Limit2                            '変数マスタから汎用的に取得
                            ElseIf (HpCapacity >= significant) Then
                                target.Limit = target.LimitItem.Limit3
                            Else
                                Exit Select
                            End If
                        Case Else
                            target.Limit = 0
                    End Select
                Else
                    target.Limit = 0
                End If
            Case SystemCheckKeys.最遠配管長_相当長
                If IsPipingRuleChecked Then
                    Select Case True
                        Case [single]
                            target.Limit = target.LimitItem.Limit1
                        Case twin, triple, doubleTwin
                            ' Unlike the previous routine, the lower bound comes from the item's
                            ' Condi1. With Condi1 = 8 and Condi2 = 16, code 6 gives Limit1, code
                            ' 12 gives Limit2, and code 20 leaves the limit unchanged.
                            If (HpCapacity < target.LimitItem.Condi1) Then
                                target.Limit = target.LimitItem.Limit1                            '変数マスタから汎用的に取得
                            ElseIf (HpCapacity <= target.LimitItem.Condi2) Then
                                target.Limit = target.LimitItem.Limit2
                            Else
                                ' Leaving the inner Select keeps the incoming Limit for capacities
                                ' above Condi2.
                                Exit Select
                            End If
                        Case Else
                            target.Limit = 0
                    End Select
                Else
                    target.Limit = 0
                End If
            Case SystemCheckKeys.室外機から室内機_最短配管長_LC用
                If IsPipingRuleChecked Then
                    target.Limit = ou.MinRealLength
                Else
                    target.Limit = 0
                End If
            Case SystemCheckKeys.第一分岐後の最遠実長
                If IsPipingRuleChecked Then
                    ' This is true only for a double twin connection; otherwise the check is
                    ' removed from _results below.
                    If (firstIu = doubleTwin) Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        _results.Remove(target.LimitItem.Order)
                        target.Limit = 0
                    End If
                Else
                    target.Limit = 0
                End If
            Case SystemCheckKeys.分岐管間差の最大長_LC用
                ' Here the whole item is gated by the piping-rule switch, so every set type gets a
                ' definite value and none keeps its incoming limit.
                If IsPipingRuleChecked Then
                    Dim connetSet As Boolean = True
                    Select Case True
                        Case [single] = connetSet
                            _results.Remove(target.LimitItem.Order)
                            target.Limit = 0
                        ' This parses as twin OrElse (triple = True), so triple shares Limit1 with
                        ' twin, unlike the UltraPowerEco routine, which gives triple 0.
                        Case twin OrElse triple = connetSet
                            target.Limit = target.LimitItem.Limit1
                        Case doubleTwin = connetSet
                            ' Double twin is reached only when neither single, twin nor triple is
                            ' connected, because earlier cases take priority.
                            target.Limit = target.LimitItem.Limit2
                        Case Else
                            target.Limit = 0
                    End Select
                Else
                    target.Limit = 0
                End If
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                If IsPipingRuleChecked Then
                    Select Case True
                        Case [single]
                            ' Single sets drop this check from the results.
                            _results.Remove(target.LimitItem.Order)
                            target.Limit = 0
                        Case twin, triple
                            If (HpCapacity < significant) Then
                                target.Limit = target.LimitItem.Limit1
                            ElseIf (HpCapacity >= significant) Then
                                target.Limit = target.LimitItem.Limit2
                            Else
                                target.Limit = 0
                            End If
                        Case doubleTwin
                            If (HpCapacity < significant) Then
                                target.Limit = target.LimitItem.Limit1
                            ElseIf (HpCapacity >= significant) Then
                                ' Double twin at capacity 8 or above uses Limit3; twin and triple
                                ' use Limit2.
                                target.Limit = target.LimitItem.Limit3
                            Else
                                target.Limit = 0
                            End If
                        Case Else
                            target.Limit = 0
                    End Select
                Else
                    target.Limit = 0
                End If
            Case SystemCheckKeys.Iu_落差最大値_Ouより上, SystemCheckKeys.Iu_落差最小値_Ouより下
                ' The drop-height limits ignore the piping-rule switch.
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.限界濃度
                ' The limit density depends only on the LC refrigerant type, not on the set type.
                target.Limit = CType(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(CType(GetLCRefrigerantType(), RefrigerantTypeKeys)), Decimal)
            Case SystemCheckKeys.Iu間落差_H2
                Dim connetSet As Boolean = True
                Select Case True
                    Case [single] = connetSet
                        _results.Remove(target.LimitItem.Order)
                        target.Limit = 0
                    ' This reads twin OrElse triple OrElse (doubleTwin = True), which is the same
                    ' as any of the three flags.
                    Case twin OrElse triple OrElse doubleTwin = connetSet
                        target.Limit = target.LimitItem.Limit1
                    Case Else
                        target.Limit = 0
                End Select
        End Select
        ''↓メニュー「系統図チェック(その他の機種(詳細))」の判定結果が「エラー」の場合
        SetLcErrorJudgment(target)
    End Sub


    ''' <summary>
    ''' LC独自の系統図チェック処理
    ''' </summary>
    Private Sub SystemCheckByKey_Custom_SmartEcoNeo_10002(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)
        ' For this model only single and twin connections receive length limits; triple and double
        ' twin fall to Else and get 0.
        Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        If ou Is Nothing Then Exit Sub

        Dim key As SysCheckTableKeys = target.LimitItem.SystemCheckTableKey

        Dim [single] As Boolean = IsConnect_LCSetType(ou, LCType.SplitSingle)
        Dim twin As Boolean = IsConnect_LCSetType(ou, LCType.SplitTwin)
        Dim triple As Boolean = IsConnect_LCSetType(ou, LCType.SplitTriple)
        Dim doubleTwin As Boolean = IsConnect_LCSetType(ou, LCType.SplitDoubleTwin)

        ' This routine has no capacity code, so no limit depends on outdoor capacity.
        Dim IsPipingRuleChecked As Boolean = _tubingSystem.OwnerCollection.Document.IsPipingRuleChecked

        Select Case itemKey
            Case SystemCheckKeys.最遠配管長_実長
                If IsPipingRuleChecked Then
                    Select Case True
                        Case [single]
                            target.Limit = ou.MaxRealLength
                        Case twin
                            ' Twin takes Limit2 without any capacity tier.
                            target.Limit = target.LimitItem.Limit2
                        Case Else
                            target.Limit = 0
                    End Select
                Else
                    target.Limit = 0
                End If
            Case SystemCheckKeys.室外機から室内機_最短配管長_LC用
                If IsPipingRuleChecked Then
                    ' The minimum real length comes from the outdoor unit whenever the piping-rule
                    ' switch is on.
                    target.Limit = ou.MinRealLength
                Else
                    target.Limit = 0
                End If
            Case SystemCheckKeys.Iu_落差最大値_Ouより上, SystemCheckKeys.Iu_落差最小値_Ouより下
                ' The drop-height items take Limit1 unconditionally.
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.限界濃度
                target.Limit = CType(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(CType(GetLCRefrigerantType(), RefrigerantTypeKeys)), Decimal)
            ' These three items share one rule. Single removes the item from _results. Twin gets
            ' Limit1 only when the piping-rule switch is on, and otherwise keeps its incoming
            ' limit. Any other set type gets 0.
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長, SystemCheckKeys.Iu間落差_H2, SystemCheckKeys.分岐管間差の最大長_LC用
                Select Case True
                    Case [single]
                        _results.Remove(target.LimitItem.Order)
                        target.Limit = 0
                    Case twin
                        If IsPipingRuleChecked Then
                            target.Limit = target.LimitItem.Limit1
                        End If
                    Case Else
                        target.Limit = 0
                End Select
        End Select
        ' Judgment runs after the limit is chosen, so it sees 0 for removed or inapplicable items.
        SetLcErrorJudgment(target)
    End Sub

    ''' <summary>
    ''' This applies the same limit rules as the SmartEcoNeo routine. Only the order of the Case
    ''' blocks differs, which has no effect because each item key matches exactly one block.
    ''' </summary>
    Private Sub SystemCheckByKey_Custom_SuperPoweEco_Dantaro_10003(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)
        Dim ou As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        ' With no outdoor unit, the item keeps its incoming limit and no judgment is made.
        If ou Is Nothing Then Exit Sub
        Dim key As SysCheckTableKeys = target.LimitItem.SystemCheckTableKey

        Dim [single] As Boolean = IsConnect_LCSetType(ou, LCType.SplitSingle)
        Dim twin As Boolean = IsConnect_LCSetType(ou, LCType.SplitTwin)
        Dim triple As Boolean = IsConnect_LCSetType(ou, LCType.SplitTriple)
        Dim doubleTwin As Boolean = IsConnect_LCSetType(ou, LCType.SplitDoubleTwin)

        Dim IsPipingRuleChecked As Boolean = _tubingSystem.OwnerCollection.Document.IsPipingRuleChecked

        Select Case itemKey
            Case SystemCheckKeys.最遠配管長_実長
                If IsPipingRuleChecked Then
                    Select Case True
                        Case [single]
                            target.Limit = ou.MaxRealLength
                        Case twin
                            ' Twin takes Limit2, and triple or double twin get 0.
                            target.Limit = target.LimitItem.Limit2
                        Case Else
                            target.Limit = 0
                    End Select
                Else
                    target.Limit = 0
                End If

            Case SystemCheckKeys.Iu_落差最大値_Ouより上, SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.限界濃度
                ' The limit density is looked up by the LC refrigerant type, as in the other
                ' routines.
                target.Limit = CType(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(CType(GetLCRefrigerantType(), RefrigerantTypeKeys)), Decimal)

            Case SystemCheckKeys.室外機から室内機_最短配管長_LC用
                If IsPipingRuleChecked Then
                    ' The minimum length follows the outdoor unit, gated by the piping-rule
                    ' switch.
                    target.Limit = ou.MinRealLength
                Else
                    target.Limit = 0
                End If
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長, SystemCheckKeys.Iu間落差_H2, SystemCheckKeys.分岐管間差の最大長_LC用
                Select Case True
                    Case [single]
                        _results.Remove(target.LimitItem.Order)
                        target.Limit = 0
                    Case twin
                        ' With the piping-rule switch off, a twin system keeps its incoming limit
                        ' for these three items.
                        If IsPipingRuleChecked Then
                            target.Limit = target.LimitItem.Limit1
                        End If
                    Case Else
                        target.Limit = 0
                End Select
        End Select
        ''↓メニュー「系統図チェック(その他の機種(詳細))」の判定結果が「エラー」の場合
        SetLcErrorJudgment(target)
    End Sub



End Class
