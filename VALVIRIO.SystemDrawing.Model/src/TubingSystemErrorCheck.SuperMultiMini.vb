' Three private routines of the partial TubingSystemErrorCheck class each handle one outdoor-unit
' series. Each one sets the limit for a single check item chosen by itemKey and then marks whether
' the item's value breaks that limit. Each routine first reads two earlier results from _results:
' the 実長条件枝管範囲内 value and the 室内外馬力合計は室内機範囲最大値以内 value. If either entry is missing, its value
' stays zero, so the items they feed must be evaluated first. Limits come from the system's
' outdoor master, from columns of the item's LimitItem picked by thresholds, or from _tubingSystem
' helpers. The routines end with the same comparison and write the item back into _results under
' its LimitItem.Order.
Option Strict Off
Option Explicit On

Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model.GlobalFunction
Imports ST.Common
Imports VALVIRIO.SystemDrawing.Model.ModelGlobal

Partial Public Class TubingSystemErrorCheck


#Region "制約条件"

#Region "SMMSi"
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' 制約条件 SMMSi
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' 過去データ_2000系の検討項目の計算
    ''' </summary>
    ''' <param name="target"></param>
    ''' <param name="itemKey"></param>
    ''' <remarks></remarks>
    Private Sub SystemCheckByKey_SMMSiFlex_2000(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        ' Everything below runs only when the system has an outdoor master; otherwise target is
        ' left exactly as passed in and _results is not touched.
        Dim oumaster = _tubingSystem.GetSystemOuMaster
        If oumaster IsNot Nothing Then
            Dim isIuPorts As Boolean = False
            Dim branchRange As Decimal = 0
            Dim ouIuSum As Decimal = 0
            Dim di As SystemCheckList.CheckItem = Nothing
            ' branchRange stays 0 when the item is absent, which later selects Limit1 for
            ' 第一分岐後の最遠相当長Li whenever Condi1 is positive.
            If _results.GetItemByItemKey(SystemCheckKeys.実長条件枝管範囲内, di) Then
                branchRange = di.Value
            End If
            di = Nothing
            ' ouIuSum is the stored value of an earlier item; it drives the capacity-ratio maximum
            ' and the main-pipe column choice below.
            If _results.GetItemByItemKey(SystemCheckKeys.室内外馬力合計は室内機範囲最大値以内, di) Then
                ouIuSum = di.Value
            End If

            ' The master's capacity code is the threshold input for the liquid-pipe total and
            ' main-pipe limits.
            Dim oucp As Decimal = oumaster.CapacityCode

            ' pmvConnect becomes True as soon as any indoor unit reports PMVConnect; the loop
            ' stops at the first one, and the PMV cases assign a limit only when it is True.
            Dim pmvConnect = False
            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                If iu.PMVConnect Then
                    pmvConnect = True
                    Exit For
                End If
            Next

            Dim dxIo As Boolean = _tubingSystem.IsMixedDxInterFace

            Select Case itemKey
                Case SystemCheckKeys.Ou_台数
                    target.Unit = "Unit"
                ' The indoor-count limit comes from getMaxIndoorCount with its arguments fixed
                ' here, so the count it checks includes PMV units as the existing comment notes.
                Case SystemCheckKeys.Iu_接続台数
                    '室内機台数計算 PMVの基数を含む
                    target.Limit = getMaxIndoorCount(False, 0D)
                    target.Unit = "Unit"

                ' No limit is assigned for these totals; they are compared only if target already
                ' carries a nonzero Limit.
                Case SystemCheckKeys.Ou_馬力合計, SystemCheckKeys.Ou_冷房合計_kW, _
                    SystemCheckKeys.Ou_暖房合計_kW, SystemCheckKeys.Iu_冷房定格合計_kW, _
                    SystemCheckKeys.Iu_冷房補正合計_kW, SystemCheckKeys.Iu_暖房定格合計_kW, _
                    SystemCheckKeys.Iu_暖房補正合計_kW, SystemCheckKeys.Iu_容量コード合計, SystemCheckKeys.Ou_容量コード合計
                    '計算不要

                Case SystemCheckKeys.室内外容量比, SystemCheckKeys.CapacityRatio_HP_日本用
                    '室内外容量比
                    Dim rmin As Double = CDbl(_tubingSystem.GetCapacityRatioMin(Nothing, False))
                    ' The limit switches direction with the value. For example, with a minimum of
                    ' 50 and a value of 45, the limit becomes 50 with IsGreater set, so the final
                    ' test flags 45 < 50. With a value of 60, the limit becomes the maximum from
                    ' GetCapacityRatioMax and the normal "value above limit" test applies.
                    If CDbl(target.Value) < rmin Then
                        target.Limit = CDec(rmin)
                        target.IsGreater = True
                    Else
                        target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, ouIuSum, False)
                    End If
                Case SystemCheckKeys.CapacityRatio_Rank_日本用
                    '容量コードの範囲外
                    If GetCapacityRankRatioLimt(target, oumaster, ouIuSum) Then
                    Else
                        ' IsError is forced when GetCapacityRankRatioLimt returns False; the
                        ' comparison at the end still reassigns IsError whenever target.Limit is
                        ' nonzero.
                        target.IsError = True
                    End If

                Case SystemCheckKeys.液管総延長_実長

                    ' The capacity code picks the column: below Condi1 gives Limit1, and below
                    ' Condi2 gives Limit2. A code at or above Condi2 leaves Limit unchanged. With
                    ' no outdoor units nothing is assigned.
                    If _tubingSystem.OutdoorUnits.Count > 0 Then
                        '案件006482
                        If oucp < target.LimitItem.Condi1 Then
                            target.Limit = target.LimitItem.Limit1
                        ElseIf oucp < target.LimitItem.Condi2 Then
                            target.Limit = target.LimitItem.Limit2
                            '仕様変更　特殊口径の値が存在する場合、特殊口径の値を優先とする
                            If target.LimitItem.Limit3 <> 0 Then

                                ' A nonzero Limit3 replaces Limit2 as the hard limit, and Limit2
                                ' is kept as the warning limit. For example, with Condi1 10,
                                ' Condi2 20 and a capacity code of 14, Limit becomes Limit3 and
                                ' WarnigLimit becomes Limit2.
                                target.Limit = target.LimitItem.Limit3
                                target.WarnigLimit = target.LimitItem.Limit2
                            End If
                        End If
                    End If


                ' The farthest real and equivalent lengths are taken straight from the outdoor
                ' master, not from LimitItem.
                Case SystemCheckKeys.最遠配管長_実長
                    target.Limit = oumaster.MaxRealLength
                Case SystemCheckKeys.最遠配管長_相当長
                    target.Limit = oumaster.MaxEquivalentLength
                ' No limit is set for this key, so it is only compared if a nonzero Limit was
                ' already on the item.
                Case SystemCheckKeys.第一分岐後の最遠実長
                    'を満たすこととする。

                Case SystemCheckKeys.第一分岐後の最遠相当長Li
                    'limit1（～80）
                    'limit（400以下例外有）
                    If branchRange < target.LimitItem.Condi1 Then
                        ' branchRange below Condi1 gives Limit1, below Condi2 gives Limit2; at or
                        ' above Condi2 the Limit is left as it was.
                        target.Limit = target.LimitItem.Limit1
                    ElseIf branchRange < target.LimitItem.Condi2 Then
                        target.Limit = target.LimitItem.Limit2
                    End If

                ' The remaining pipe-length keys in this block each take the fixed Limit1 column
                ' of their own LimitItem.
                Case SystemCheckKeys.室外機間の最遠相当長LO
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.メイン配管最大実長
                    '案件008090
                    '仕様変更　メイン配管長が54以上の場合　
                    'メイン配管のサイズにより対応（以下決め打ち）

                    If isIuPorts Then
                        '300形の条件

                        Select Case oucp
                            Case Is = 54
                                target.Limit = target.LimitItem.Limit8
                            Case Is = 52
                                target.Limit = target.LimitItem.Limit7
                            Case Is = 50
                                target.Limit = target.LimitItem.Limit6
                            Case Is = 48
                                target.Limit = target.LimitItem.Limit5
                            Case Is = 46
                                target.Limit = target.LimitItem.Limit4
                            Case Else
                                If ouIuSum < target.LimitItem.Condi1 Then
                                    target.Limit = target.LimitItem.Limit1
                                Else
                                    target.Limit = target.LimitItem.Limit2
                                End If
                        End Select
                    Else
                        ' A capacity code under 42 chooses by ouIuSum: below Condi1 gives Limit1,
                        ' below Condi2 gives Limit2, and otherwise Limit is unchanged. A code of
                        ' 42 or more always gets Limit3. For example, code 40 with ouIuSum under
                        ' Condi1 gives Limit1.
                        If oucp < 42 Then
                            If ouIuSum < target.LimitItem.Condi1 Then
                                target.Limit = target.LimitItem.Limit1
                            ElseIf ouIuSum < target.LimitItem.Condi2 Then
                                target.Limit = target.LimitItem.Limit2
                            End If
                        Else
                            target.Limit = target.LimitItem.Limit3
                        End If
                    End If
                Case SystemCheckKeys.メイン配管最大相当長
                    'メイン配管のサイズにより対応（以下決め打ち）

                    If isIuPorts Then
                        '300形の条件

                        Select Case oucp
                            Case Is = 54
                                target.Limit = target.LimitItem.Limit8
                            Case Is = 52
                                target.Limit = target.LimitItem.Limit7
                            Case Is = 50
                                target.Limit = target.LimitItem.Limit6
                            Case Is = 48
                                target.Limit = target.LimitItem.Limit5
                            Case Is = 46
                                target.Limit = target.LimitItem.Limit4
                            Case Else
                                If ouIuSum < target.LimitItem.Condi1 Then
                                    target.Limit = target.LimitItem.Limit1
                                Else
                                    target.Limit = target.LimitItem.Limit2
                                End If
                        End Select
                    Else
                        ' Same selection as the real-length case, but read from this item's own
                        ' LimitItem, so the two items can hold different numbers in the same
                        ' columns.
                        If oucp < 42 Then
                            If ouIuSum < target.LimitItem.Condi1 Then
                                target.Limit = target.LimitItem.Limit1
                            ElseIf ouIuSum < target.LimitItem.Condi2 Then
                                target.Limit = target.LimitItem.Limit2
                            End If
                        Else
                            target.Limit = target.LimitItem.Limit3
                        End If
                    End If
                Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                    target.Limit = target.LimitItem.Limit1
                Case SystemCheckKeys.シングルFSユニットから分岐後のFS_室内ユニット最大相当長
                    target.Limit = target.LimitItem.Limit1
                Case _
                    SystemCheckKeys.FSユニット3シリーズ_Iu間の最大実長
                    target.Limit = target.LimitItem.Limit1
                Case SystemCheckKeys.Ou_接続配管_最大相当長
                    target.Limit = target.LimitItem.Limit1
                Case SystemCheckKeys.分岐部間の最大相当長
                    target.Limit = target.LimitItem.Limit1

                ' Outdoor height differences get no limit here.
                Case SystemCheckKeys.Ou_落差最大値, SystemCheckKeys.Ou_落差最小値
                    '計算不要
                Case SystemCheckKeys.Iu_落差最大値_Ouより上
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.Iu_落差最小値_Ouより下
                    target.Limit = target.LimitItem.Limit1

                ' A VB Case does not fall through, so the empty H1 case assigns nothing; it does
                ' not take the H2 rule below.
                Case SystemCheckKeys.Ou_Iu間落差_H1
                Case SystemCheckKeys.Iu間落差_H2
                    'H2
                    '案件007604
                    'AM I/O連結に対応　連結のパターンの条件アリ

                    If isIuPorts Then
                        Select Case _tubingSystem.OutdoorunitPosition(False)
                            Case OuPositions.DOWN, OuPositions.UP
                                If oucp < target.LimitItem.Condi2 Then
                                    target.Limit = target.LimitItem.Limit2
                                ElseIf oucp < target.LimitItem.Condi3 Then
                                    target.Limit = target.LimitItem.Limit3
                                End If
                            Case Else
                                target.Limit = target.LimitItem.Limit1
                        End Select

                    Else
                        ' An outdoor unit positioned DOWN or UP uses Limit2; any other position
                        ' returned by OutdoorunitPosition uses Limit1.
                        Select Case _tubingSystem.OutdoorunitPosition(False)
                            Case OuPositions.DOWN, OuPositions.UP
                                target.Limit = target.LimitItem.Limit2
                            Case Else
                                target.Limit = target.LimitItem.Limit1
                        End Select

                    End If

                Case SystemCheckKeys.Ou間落差_H3
                    target.Limit = target.LimitItem.Limit1
                Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.限界濃度
                    ' The limit density is looked up from the owning document's properties for the
                    ' current _refrigerantType and converted to Decimal.
                    target.Limit = CDec(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType))
                Case SystemCheckKeys.追加冷媒量
                    '計算不要

                Case SystemCheckKeys.冷媒量合計
                    ' The refrigerant total limit comes from the outdoor master's
                    ' LimitRefregarant.
                    target.Limit = oumaster.LimitRefregarant
                ' The multi-FS branch totals get no limit in this series.
                Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート, SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート


                Case SystemCheckKeys.PMV_Iu最大実長
                    'PMVKit
                    If pmvConnect Then
                        ' The PMV limits apply only when a PMV is connected; Limit1 is passed
                        ' through GetValueWithRule before use, so the raw column value may not be
                        ' the effective limit.
                        target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    End If

                Case SystemCheckKeys.PMV_Iu最小実長
                    'PMVKit
                    If pmvConnect Then
                        target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                        ' This is a minimum, so IsGreater makes the final test flag values below
                        ' the limit.
                        target.IsGreater = True
                    End If

                Case SystemCheckKeys.ALL外調室内機間落差
                    target.Limit = target.LimitItem.Limit1



            End Select

            ' A zero Limit means no check and leaves IsError as it was. IsLimitMinus negates the
            ' limit and flags values under it; for example, a limit of 40 and a value of -45 give
            ' -45 < -40, which is an error. IsGreater flags values under the limit; otherwise
            ' values over it are errors. IsLimitMinus takes priority over IsGreater.
            If target.Limit <> 0 Then
                Dim tlimit As Decimal = target.Limit
                If target.IsLimitMinus Then
                    tlimit = tlimit * -1
                    target.IsError = target.Value < tlimit
                ElseIf target.IsGreater Then
                    target.IsError = target.Value < tlimit
                Else
                    target.IsError = target.Value > tlimit
                End If
            End If

            ' The item is stored only when _results already has its Order key; otherwise the
            ' changes reach the caller only through the ByRef target.
            If _results.ContainsKey(target.LimitItem.Order) Then
                _results(target.LimitItem.Order) = target
            End If
        End If

    End Sub
#End Region

#Region "SuperMultMini"
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' 制約条件 SuperMulti mini
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' 過去データ_3000系の検討項目の計算
    ''' </summary>
    ''' <param name="target"></param>
    ''' <param name="itemKey"></param>
    ''' <remarks></remarks>
    Private Sub SystemCheckByKey_SuperMultiMini_3000(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        ' Here the earlier results are read before the outdoor-master check. ouIuSum stays 0 if
        ' its item is absent.
        Dim ouIuSum As Decimal = 0
        Dim di As SystemCheckList.CheckItem = Nothing
        _results.GetItemByItemKey(SystemCheckKeys.実長条件枝管範囲内, di)

        di = Nothing
        If _results.GetItemByItemKey(SystemCheckKeys.室内外馬力合計は室内機範囲最大値以内, di) Then
            ouIuSum = di.Value
        End If

        Dim oumaster As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster
        If oumaster IsNot Nothing Then
            Dim oucp As Decimal = oumaster.CapacityCode
            ' The master's Key is compared with specific key values below to choose limit columns.
            Dim outKey As Integer = oumaster.Key

            Dim pmvConnect = False
            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                If iu.PMVConnect Then
                    pmvConnect = True
                    Exit For
                End If
            Next

            Dim dxIo As Boolean = _tubingSystem.IsMixedDxInterFace

            Select Case itemKey
                Case SystemCheckKeys.Ou_台数
                    target.Unit = "Unit"
                Case SystemCheckKeys.Iu_接続台数

                    '室内機台数計算 PMVの基数を含む
                    target.Limit = getMaxIndoorCount(False, 0D)

                    ' For master key 408 with a PMV connected, the indoor-count limit is
                    ' overridden to 10, whatever getMaxIndoorCount returned.
                    If outKey = 408 Then
                        If pmvConnect Then
                            target.Limit = 10
                        End If
                    End If

                    target.Unit = "Unit"

                Case SystemCheckKeys.Ou_馬力合計, SystemCheckKeys.Ou_冷房合計_kW, _
                    SystemCheckKeys.Ou_暖房合計_kW, SystemCheckKeys.Iu_冷房定格合計_kW, _
                    SystemCheckKeys.Iu_冷房補正合計_kW, SystemCheckKeys.Iu_暖房定格合計_kW, _
                    SystemCheckKeys.Iu_暖房補正合計_kW, SystemCheckKeys.Iu_容量コード合計, SystemCheckKeys.Ou_容量コード合計
                    '計算不要

                Case SystemCheckKeys.室内外容量比, SystemCheckKeys.CapacityRatio_HP_日本用
                    '室内外容量比
                    Dim rmin As Double = CDbl(_tubingSystem.GetCapacityRatioMin(Nothing, False))
                    If CDbl(target.Value) < rmin Then
                        target.Limit = CDec(rmin)
                        target.IsGreater = True
                    Else
                        target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, ouIuSum, False)
                    End If
                Case SystemCheckKeys.CapacityRatio_Rank_日本用
                    '容量コードの範囲外
                    If GetCapacityRankRatioLimt(target, oumaster, ouIuSum) Then
                    Else
                        target.IsError = True
                    End If

                ' In this series the liquid-pipe total always uses Limit1, with no capacity-code
                ' thresholds.
                Case SystemCheckKeys.液管総延長_実長
                    'limit 200
                    target.Limit = target.LimitItem.Limit1


                ' No limit is assigned for this key, so it passes unless a limit was already
                ' present.
                Case SystemCheckKeys.Iu_間曲げからベンド支持台まで
                    '設計ルールで難しい というよりノーチェックでまちがいないか

                Case SystemCheckKeys.最遠配管長_実長
                    target.Limit = oumaster.MaxRealLength
                Case SystemCheckKeys.最遠配管長_相当長

                    'limit
                    target.Limit = oumaster.MaxEquivalentLength

                Case SystemCheckKeys.第一分岐後の最遠実長
                    'を満たすこととする。

                Case SystemCheckKeys.第一分岐後の最遠相当長Li
                    'limit1（79以下）
                    'limit 200
                    If outKey = 79 OrElse outKey = 356 OrElse outKey = 357 Then
                        ' Master keys 79, 356 and 357 take Limit1 and every other key takes
                        ' Limit2. The same key set decides the main-pipe equivalent-length and
                        ' terminal-branch limits below.
                        target.Limit = target.LimitItem.Limit1
                    Else
                        target.Limit = target.LimitItem.Limit2
                    End If

                ' These keys have empty cases and get no limit from this routine.
                Case SystemCheckKeys.室外機間の最遠相当長LO

                Case SystemCheckKeys.メイン配管最大実長

                Case SystemCheckKeys.メイン配管最大相当長
                    'ベルマウスから40m以内のものがある場合 
                    If outKey = 79 OrElse outKey = 356 OrElse outKey = 357 Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        target.Limit = target.LimitItem.Limit2
                    End If

                Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                    If outKey = 79 OrElse outKey = 356 OrElse outKey = 357 Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        target.Limit = target.LimitItem.Limit2
                    End If
                ' The FS, connection-pipe and branch-spacing lengths are left without a limit in
                ' this series.
                Case SystemCheckKeys.シングルFSユニットから分岐後のFS_室内ユニット最大相当長, _
                       SystemCheckKeys.Ou_接続配管_最大相当長

                Case SystemCheckKeys.FSユニット3シリーズ_Iu間の最大実長

                Case SystemCheckKeys.分岐部間の最大相当長, _
                    SystemCheckKeys.接続管の最大相当長

                Case SystemCheckKeys.Ou_落差最大値, SystemCheckKeys.Ou_落差最小値
                    '計算不要
                Case SystemCheckKeys.Iu_落差最大値_Ouより上
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.Iu_落差最小値_Ouより下
                    target.Limit = target.LimitItem.Limit1

                ' H1 has an empty case, so it gets no limit. H2 always uses Limit1, whatever the
                ' outdoor unit's position.
                Case SystemCheckKeys.Ou_Iu間落差_H1
                Case SystemCheckKeys.Iu間落差_H2
                    target.Limit = target.LimitItem.Limit1


                ' H3 and H4 get no limit in this series.
                Case SystemCheckKeys.Ou間落差_H3, SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4

                Case SystemCheckKeys.限界濃度
                    target.Limit = CDec(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType))
                Case SystemCheckKeys.追加冷媒量
                    '計算不要
                Case SystemCheckKeys.冷媒量合計
                    ' As in the other series, the refrigerant total limit comes from the outdoor
                    ' master.
                    target.Limit = oumaster.LimitRefregarant
                Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート, SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート

                Case SystemCheckKeys.PMV_Iu最大実長
                    'PMVKit
                    If pmvConnect Then
                        target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    End If

                Case SystemCheckKeys.PMV_Iu最小実長
                    'PMVKit
                    If pmvConnect Then
                        ' The minimum PMV length uses IsGreater so that values below the
                        ' rule-adjusted Limit1 are errors.
                        target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                        target.IsGreater = True
                    End If
            End Select

            ' This is the same final comparison as in the other series: a zero Limit skips it,
            ' IsLimitMinus compares against the negated limit, IsGreater flags values under it,
            ' and otherwise values over it are errors.
            If target.Limit <> 0 Then
                Dim tlimit As Decimal = target.Limit
                If target.IsLimitMinus Then
                    tlimit = tlimit * -1
                    target.IsError = target.Value < tlimit
                ElseIf target.IsGreater Then
                    target.IsError = target.Value < tlimit
                Else
                    target.IsError = target.Value > tlimit
                End If
            End If

            ' The item is written back only when its Order already exists in _results.
            If _results.ContainsKey(target.LimitItem.Order) Then
                _results(target.LimitItem.Order) = target
            End If

        End If

    End Sub
#End Region

#Region "SuperMultMini 1Fan"
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' 制約条件 SuperMulti mini 1Fan
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' 過去データ_3001系の検討項目の計算
    ''' </summary>
    ''' <param name="target">検証項目</param>
    ''' <param name="itemKey">検証項目ごとのキー</param>
    ''' <remarks></remarks>
    Private Sub SystemCheckByKey_SuperMultiMini1fan_3001(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        Dim ouIuSum As Decimal = 0
        Dim di As SystemCheckList.CheckItem = Nothing
        _results.GetItemByItemKey(SystemCheckKeys.実長条件枝管範囲内, di)

        di = Nothing
        If _results.GetItemByItemKey(SystemCheckKeys.室内外馬力合計は室内機範囲最大値以内, di) Then
            ouIuSum = di.Value
        End If

        Dim oumaster As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster
        If oumaster IsNot Nothing Then
            Dim oucp As Decimal = oumaster.CapacityCode
            Dim outKey As Integer = oumaster.Key

            ' Here PMV presence is taken from whether the system has any PMVKits, not from each
            ' indoor unit's PMVConnect flag.
            Dim pmvConnect = _tubingSystem.PMVKits.Any

            Dim dxIo As Boolean = _tubingSystem.IsMixedDxInterFace
            ' ouLiquidDia stays 0 when there is no main tube. A diameter of 0 satisfies the "<=
            ' 9.5" tests below and selects Limit1.
            Dim ouLiquidDia As Decimal = 0
            If _tubingSystem.MainTube IsNot Nothing Then
                ouLiquidDia = _tubingSystem.MainTube.GetPipeSize.Liquid

            End If
            Select Case itemKey
                Case SystemCheckKeys.Ou_台数
                    target.Unit = "Unit"
                Case SystemCheckKeys.Iu_接続台数

                    '室内機台数計算 PMVの基数を含む
                    target.Limit = getMaxIndoorCount(False, 0D)

                    target.Unit = "Unit"

                Case SystemCheckKeys.Ou_馬力合計, SystemCheckKeys.Ou_冷房合計_kW, _
                    SystemCheckKeys.Ou_暖房合計_kW, SystemCheckKeys.Iu_冷房定格合計_kW, _
                    SystemCheckKeys.Iu_冷房補正合計_kW, SystemCheckKeys.Iu_暖房定格合計_kW, _
                    SystemCheckKeys.Iu_暖房補正合計_kW, SystemCheckKeys.Iu_容量コード合計, SystemCheckKeys.Ou_容量コード合計
                    '計算不要

                Case SystemCheckKeys.室内外容量比, SystemCheckKeys.CapacityRatio_HP_日本用
                    '室内外容量比
                    Dim rmin As Double = CDbl(_tubingSystem.GetCapacityRatioMin(Nothing, False))
                    If CDbl(target.Value) < rmin Then
                        target.Limit = CDec(rmin)
                        target.IsGreater = True
                    Else
                        target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, ouIuSum, False)
                    End If
                Case SystemCheckKeys.CapacityRatio_Rank_日本用
                    '容量コードの範囲外
                    If GetCapacityRankRatioLimt(target, oumaster, ouIuSum) Then
                    Else
                        target.IsError = True
                    End If

                Case SystemCheckKeys.液管総延長_実長
                    'limit1　　リデューシングジョイントNo14（φ9.5）～
                    'limit2  No16（φ12.7）～


                    If CDbl(ouLiquidDia) <= 9.5 Then
                        ' Liquid diameters of 9.5 or less take Limit1 and 12.7 or more take
                        ' Limit2. A diameter between them, for example 11, leaves Limit as it was.
                        target.Limit = target.LimitItem.Limit1
                    ElseIf CDbl(ouLiquidDia) >= 12.7 Then
                        target.Limit = target.LimitItem.Limit2
                    End If

                Case SystemCheckKeys.最遠配管長_実長
                    ' The master's farthest real length is the default, and a main liquid diameter
                    ' of 12.7 or more replaces it with Limit2.
                    target.Limit = oumaster.MaxRealLength
                    'limit2  No16（φ12.7）～
                    If CDbl(ouLiquidDia) >= 12.7 Then

                        target.Limit = target.LimitItem.Limit2
                    End If
                Case SystemCheckKeys.最遠配管長_相当長
                    ' Likewise, the master's equivalent length is replaced by Limit2 only for a
                    ' liquid diameter of 12.7 or more.
                    target.Limit = oumaster.MaxEquivalentLength
                    'limit2  No16（φ12.7）～
                    If CDbl(ouLiquidDia) >= 12.7 Then

                        target.Limit = target.LimitItem.Limit2
                    End If
                Case SystemCheckKeys.第一分岐後の最遠実長
                    'を満たすこととする。

                Case SystemCheckKeys.第一分岐後の最遠相当長Li
                    'limit1　　リデューシングジョイントNo14（φ9.5）～
                    'limit2  No16（φ12.7（本管管径より細い配管）） 参照P.14 - C 
                    If CDbl(ouLiquidDia) <= 9.5 Then
                        ' The first-branch equivalent length uses the same diameter bands as the
                        ' liquid-pipe total.
                        target.Limit = target.LimitItem.Limit1
                    ElseIf CDbl(ouLiquidDia) >= 12.7 Then
                        target.Limit = target.LimitItem.Limit2
                    End If

                ' The outdoor-to-outdoor and main-pipe real lengths get no limit in this series.
                Case SystemCheckKeys.室外機間の最遠相当長LO

                Case SystemCheckKeys.メイン配管最大実長

                Case SystemCheckKeys.メイン配管最大相当長
                    'ベルマウスから40m以内のものがある場合 
                    'limit1　　リデューシングジョイントNo14（φ9.5）～
                    'limit2  No16（φ12.7（本管管径より細い配管）） 参照P.14 - C 
                    If CDbl(ouLiquidDia) <= 9.5 Then
                        ' The main-pipe equivalent length uses the diameter bands as well: 9.5 or
                        ' less gives Limit1 and 12.7 or more gives Limit2.
                        target.Limit = target.LimitItem.Limit1
                    ElseIf CDbl(ouLiquidDia) >= 12.7 Then
                        target.Limit = target.LimitItem.Limit2
                    End If

                Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                    target.Limit = target.LimitItem.Limit1


                ' Keys that have no Case in this Select, such as the outdoor height differences
                ' and the FS-unit lengths, get no limit and keep any Limit already on the item.
                Case SystemCheckKeys.Iu_落差最大値_Ouより上
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.Iu_落差最小値_Ouより下
                    target.Limit = target.LimitItem.Limit1

                ' The empty H1 case does not fall through, so only H2 takes Limit1.
                Case SystemCheckKeys.Ou_Iu間落差_H1
                Case SystemCheckKeys.Iu間落差_H2
                    target.Limit = target.LimitItem.Limit1

                Case SystemCheckKeys.Ou間落差_H3, SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4

                Case SystemCheckKeys.限界濃度
                    ' The limit density for _refrigerantType is read from the document properties,
                    ' as in the other series.
                    target.Limit = CDec(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType))
                Case SystemCheckKeys.追加冷媒量
                    '計算不要

                Case SystemCheckKeys.冷媒量合計
                    target.Limit = oumaster.LimitRefregarant
                Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート, SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート

                Case SystemCheckKeys.PMV_Iu最大実長
                    'PMVKit
                    If pmvConnect Then
                        ' The PMV maximum is set only when PMV kits exist, using the rule-adjusted
                        ' Limit1.
                        target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    End If

                Case SystemCheckKeys.PMV_Iu最小実長
                    'PMVKit
                    If pmvConnect Then
                        target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                        target.IsGreater = True
                    End If
            End Select

            ' A zero Limit skips the check. IsLimitMinus compares against the negated limit,
            ' IsGreater flags values under the limit, and otherwise values over it are errors.
            If target.Limit <> 0 Then
                Dim tlimit As Decimal = target.Limit
                If target.IsLimitMinus Then
                    tlimit = tlimit * -1
                    target.IsError = target.Value < tlimit
                ElseIf target.IsGreater Then
                    target.IsError = target.Value < tlimit
                Else
                    target.IsError = target.Value > tlimit
                End If
            End If

            ' Only an existing Order entry in _results is replaced; a missing one is not added.
            If _results.ContainsKey(target.LimitItem.Order) Then
                _results(target.LimitItem.Order) = target
            End If

        End If

    End Sub

#End Region

#End Region

End Class
