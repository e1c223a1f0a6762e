' Two routines that finish one check item each for a tubing system. Each sets a limit on the item,
' and sometimes a unit, a warning limit or a lower-bound flag, then marks the item as an error by
' comparing its value against that limit. Limits are picked from the item's LimitItem tiers
' (Condi1/Condi2 thresholds, Limit1–Limit3). The tier depends on the master outdoor unit's
' capacity code, the first-branch indoor capacity extremes read back from _results, PMV connection
' and the cooling capacity ratio. The 4000 routine first hands the item to
' SystemCheckByKey_SMMSi_ForHWM and returns if that call reports it handled the item. The
' first-branch entries must already be in _results before either routine runs; otherwise those
' inputs stay 0.
Imports C1.Win.C1FlexGrid
Imports ST.Common
Imports Belnedex.CADDrawing.Drawing
Imports System.Data.SqlClient

Imports Belnedex.ExBook.EC
''' <summary>
''' 配管集合に対してのエラーチェッククラスです。
''' </summary>
''' <remarks></remarks>
Partial Public Class TubingSystemErrorCheck


    ''' <summary>
    ''' 個別チェック
    ''' VRFi_4000/5000<br/>
    ''' チェックリスト番号304～314をチェックする
    ''' </summary>
    ''' <param name="target"></param>
    ''' <param name="itemKey"></param>
    ''' <remarks></remarks>
    Private Sub SystemCheckByKey_SMMSi_4000(ByRef target As SystemCheckList.CheckItem,
                                       ByVal itemKey As SystemCheckKeys)

        'Renewal 5000と一部一致する処理はforRenewalに設定する。

        If SystemCheckByKey_SMMSi_ForHWM(target, itemKey) Then
            '個別チェックが終了していればそこで終了する。
            Exit Sub
        End If

        '第一分岐前の室内機容量の最大値
        Dim _firstBranchIuMax As Decimal = 0
        '第一分岐前の室内機容量の最小値
        Dim _firstBranchIuMin As Decimal = 0
        ' The 4000 routine reaches this point only when the HWM routine returned False. One
        ' scratch item is reused for both lookups and re-created before each lookup. If a key is
        ' not found, the matching local stays 0, and any later "less than Condi" test against a
        ' positive Condi then always picks the first tier.
        Dim item As SystemCheckList.CheckItem

        item = New SystemCheckList.CheckItem()
        If _results.GetItemByItemKey(SystemCheckKeys.第一分岐前の室内機容量の最大値, item) Then
            _firstBranchIuMax = item.Value
        End If

        item = New SystemCheckList.CheckItem()
        If _results.GetItemByItemKey(SystemCheckKeys.第一分岐前の室内機容量の最小値, item) Then
            _firstBranchIuMin = item.Value
        End If

        'システム中最大CAPコード
        Dim _systemOUCapLC As Decimal = 0
        ' A missing master outdoor unit leaves the capacity code at 0. Cases guarded by IsNot
        ' Nothing then leave Limit as it was, and unguarded capacity-code tiers fall into their
        ' lowest band.
        Dim _systemOUUnit As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster
        If _systemOUUnit IsNot Nothing Then
            _systemOUCapLC = _systemOUUnit.CapacityCode
        End If

        Dim _IsPmvConnect As Boolean = False
        ' One indoor unit with PMVConnect is enough to set the flag, so the loop stops at the
        ' first one found. The flag switches on both PMV length limits below.
        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits

            If iu.PMVConnect Then
                _IsPmvConnect = True
                Exit For
            End If
        Next

        '室外機混在タイプで室外機一つのシステムがあるかを確認
        Dim _isMixedDXInterface As Boolean
        _isMixedDXInterface = _tubingSystem.IsMixedDxInterFace

        Select Case itemKey
            Case SystemCheckKeys.Ou_台数

                target.Unit = "Unit"

            ' The unit count limit comes from getMaxIndoorCount. The closing comparison then flags
            ' more units than that as an error.
            Case SystemCheckKeys.Iu_接続台数

                '単位を設定
                target.Limit = getMaxIndoorCount()
                target.Unit = "Unit"

            ' These totals get no limit here, so Limit keeps whatever value the item already
            ' carried. If that is 0, the closing comparison is skipped and IsError is left
            ' untouched.
            Case SystemCheckKeys.Ou_馬力合計,
                 SystemCheckKeys.Ou_冷房合計_kW,
                 SystemCheckKeys.Ou_暖房合計_kW,
                 SystemCheckKeys.Iu_冷房定格合計_kW,
                 SystemCheckKeys.Iu_冷房補正合計_kW,
                 SystemCheckKeys.Iu_暖房定格合計_kW,
                 SystemCheckKeys.Iu_暖房補正合計_kW,
                 SystemCheckKeys.Iu_容量コード合計,
                 SystemCheckKeys.Ou_容量コード合計

                'この項目は単位のみのチェック

            Case SystemCheckKeys.室内外容量比,
                 SystemCheckKeys.CapacityRatio_HP_日本用
                '最大最小を取得
                target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, _firstBranchIuMax)
                ' Limit starts as the maximum ratio and switches to the minimum only when the
                ' value is below the minimum, with IsGreater turning the closing test into a
                ' lower-bound check. For example, with min 50 and max 130: a value of 40 gives
                ' Limit 50 and an error because 40 < 50, and a value of 140 keeps Limit 130 and
                ' errors because 140 > 130.
                If Convert.ToDouble(target.Value) < _tubingSystem.GetCapacityRatioMin(Nothing) Then
                    target.Limit = _tubingSystem.GetCapacityRatioMin(Nothing)
                    target.IsGreater = True
                End If

            Case SystemCheckKeys.CapacityRatio_Rank_日本用
                'Limit取得
                If Not GetCapacityRankRatioLimt(target, _systemOUUnit, _firstBranchIuMax) Then
                    target.IsError = True
                End If



            Case SystemCheckKeys.液管総延長_実長
                If _systemOUUnit IsNot Nothing Then
                    ' Tiered by capacity code: below Condi1 uses Limit1, and below Condi2 uses
                    ' Limit2. In the second band, a non-zero Limit3 becomes the hard limit and
                    ' Limit2 drops to a warning limit. For example, with Condi1=10, Condi2=20,
                    ' code 14, Limit2=300 and Limit3=500, this gives Limit 500 and WarnigLimit
                    ' 300. A code at or above Condi2 sets nothing.
                    If _systemOUCapLC < target.LimitItem.Condi1 Then
                        target.Limit = target.LimitItem.Limit1
                    ElseIf _systemOUCapLC < target.LimitItem.Condi2 Then
                        target.Limit = target.LimitItem.Limit2
                        If target.LimitItem.Limit3 <> 0 Then
                            target.Limit = target.LimitItem.Limit3
                            target.WarnigLimit = target.LimitItem.Limit2
                        End If
                    End If
                End If

            Case SystemCheckKeys.最遠配管長_実長
                If _systemOUUnit IsNot Nothing Then
                    target.Limit = _systemOUUnit.MaxRealLength
                End If

            Case SystemCheckKeys.最遠配管長_相当長
                If _systemOUUnit IsNot Nothing Then
                    target.Limit = _systemOUUnit.MaxEquivalentLength
                End If

            Case SystemCheckKeys.第一分岐後の最遠実長
                'この項目はマルチFS以外の時のリミット条件を判定の後で設定する
                'マルチFS処理の最後に調整する。

            Case SystemCheckKeys.第一分岐後の最遠相当長Li

                ' Tiered by the first-branch maximum indoor capacity. A value at or above Condi2
                ' leaves Limit unchanged.
                If _firstBranchIuMax < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf _firstBranchIuMax < target.LimitItem.Condi2 Then
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.室外機間の最遠相当長LO
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.メイン配管最大実長, SystemCheckKeys.メイン配管最大相当長
                ' Three bands on the capacity code. Unlike the liquid-tube case, a code at or
                ' above Condi2 still gets a limit, Limit3.
                Dim v As Decimal = _systemOUCapLC
                If v < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf v < target.LimitItem.Condi2 Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit3
                End If

            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Ou_接続配管_実長
                'OU接続配管の設定時のチェック未実装
            Case SystemCheckKeys.Ou_接続配管_最大相当長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou_落差最大値,
                 SystemCheckKeys.Ou_落差最小値
                'OU接続配管の設定時のチェック未実装
            Case SystemCheckKeys.Iu_落差最大値_Ouより上

                ' The first-branch minimum indoor capacity picks the tier. Below Condi1 uses
                ' Limit1, and anything else, including 0 when the entry was missing and Condi1 is
                ' not positive, uses Limit2.
                If _firstBranchIuMin < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                ' Limit1 needs both a small first-branch minimum and a capacity code of at least
                ' 8. For example, a small minimum with code 6 still falls to Limit2.
                If _firstBranchIuMin < target.LimitItem.Condi1 _
                    AndAlso _systemOUCapLC >= 8 Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.Ou_Iu間落差_H1
                'OU接続配管の設定時のチェック未実装
            Case SystemCheckKeys.Iu間落差_H2
                'Iu間落差の判定基準が変わる
                If _tubingSystem.CapacityRatio(GlobalModule.CoolHeatKeys.冷房) * 100 > 105 Then
                    target.Limit = target.LimitItem.Limit3
                Else
                    If _systemOUCapLC < target.LimitItem.Condi1 Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        target.Limit = target.LimitItem.Limit2
                    End If
                End If

            Case SystemCheckKeys.Ou間落差_H3
                target.Limit = target.LimitItem.Limit1

                '2020/09/16 Renewal5000用に使用する処理
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4

            Case SystemCheckKeys.限界濃度
                ' The limit density comes from the owning document's properties for the
                ' class-level refrigerant type, so it is shared by every system in that document.
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)
            Case SystemCheckKeys.追加冷媒量
                'OU接続配管設定時のチェック未実装
            Case SystemCheckKeys.冷媒量合計
                If _systemOUUnit IsNot Nothing Then
                    target.Limit = _systemOUUnit.LimitRefregarant
                End If
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート,
                SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
                'マルチFS処理の最後に調整する。

            Case SystemCheckKeys.PMV_Iu最大実長
                ' Without any PMV-connected indoor unit, no limit is set and this item cannot be
                ' flagged here. Limit1 passes through GetValueWithRule before use.
                If _IsPmvConnect Then
                    '1000m以下の設定のため
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                End If
            Case SystemCheckKeys.PMV_Iu最小実長
                If _IsPmvConnect Then
                    '3m以上の設定のため
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    ' IsGreater turns this into a minimum-length check in the closing comparison.
                    target.IsGreater = True
                End If
            ' None of these keys gets a limit in this routine, so their outcome rests on whatever
            ' Limit they already carried.
            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1,
                SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e,
                SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1,
                SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e,
                SystemCheckKeys.Iu_PMV間最大落差,
                SystemCheckKeys.FSユニットグループ最大相当長,
                SystemCheckKeys.Iu容量総和に対するWithDXCoil機容量合計の割合,
                SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上,
                SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下,
                SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上,
                SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下,
                SystemCheckKeys.HWM混在_HWM間落差

            Case SystemCheckKeys.ALL外調室内機間落差
                ' The fresh-air height-difference limit applies only when the system mixes in
                ' fresh-air indoor units; otherwise Limit is left as it was.
                If _tubingSystem.IsMixedFreshAirIndoorUnit() Then
                    target.Limit = target.LimitItem.Limit1
                End If

            Case SystemCheckKeys.ユニットごとの最短配管長
                target.Limit = target.LimitItem.Limit1

        End Select

        ' A Limit of 0 means no check, and IsError keeps its previous value. With IsLimitMinus,
        ' the limit is negated and treated as a floor; for example, Limit 40 becomes -40, and a
        ' value of -50 is an error. IsGreater is a plain floor, and otherwise Limit is a ceiling.
        ' A value equal to the limit is never an error.
        If target.Limit <> 0 Then
            Dim Limit As Decimal = target.Limit
            If target.IsLimitMinus Then
                Limit = Limit * -1
                target.IsError = target.Value < Limit
            ElseIf target.IsGreater Then
                target.IsError = target.Value < Limit
            Else
                target.IsError = target.Value > Limit
            End If
        End If
        ' The item is written back only when its Order key already exists in _results. Otherwise
        ' only the caller's ByRef copy carries the new limit and flag.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results(target.LimitItem.Order) = target
        End If
    End Sub


    ''' <summary>
    ''' 個別チェック
    ''' SMMSi5000.Renewal用<br/>
    ''' チェックリスト番号304～314をチェックする
    ''' </summary>
    ''' <param name="target"></param>
    ''' <param name="itemKey"></param>
    ''' <remarks></remarks>
    Private Sub SystemCheckByKey_SMMSiRenewal_5000(ByRef target As SystemCheckList.CheckItem,
                                                   ByVal itemKey As SystemCheckKeys)

        'Renewal 5000と一部一致する処理はforRenewalに設定する。

        '第一分岐前の室内機容量の最大値
        Dim _firstBranchIuMax As Decimal = 0
        '第一分岐前の室内機容量の最小値
        Dim _firstBranchIuMin As Decimal = 0
        ' The 5000 Renewal routine has no HWM pre-dispatch. It shares the setup and closing logic
        ' with the 4000 routine, but several cases below choose limits differently.
        Dim item As SystemCheckList.CheckItem

        item = New SystemCheckList.CheckItem()
        ' A missing first-branch entry leaves these values at 0, exactly as in the 4000 routine.
        If _results.GetItemByItemKey(SystemCheckKeys.第一分岐前の室内機容量の最大値, item) Then
            _firstBranchIuMax = item.Value
        End If

        item = New SystemCheckList.CheckItem()
        If _results.GetItemByItemKey(SystemCheckKeys.第一分岐前の室内機容量の最小値, item) Then
            _firstBranchIuMin = item.Value
        End If

        'システム中最大CAPコード
        Dim _systemOUCapLC As Decimal = 0
        Dim _systemOUUnit As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster
        If _systemOUUnit IsNot Nothing Then
            _systemOUCapLC = _systemOUUnit.CapacityCode
        End If

        Dim _IsPmvConnect As Boolean = False
        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits

            If iu.PMVConnect Then
                _IsPmvConnect = True
                Exit For
            End If
        Next

        '室外機混在タイプで室外機一つのシステムがあるかを確認
        Dim _isMixedDXInterface As Boolean
        _isMixedDXInterface = _tubingSystem.IsMixedDxInterFace


        Select Case itemKey
            Case SystemCheckKeys.Ou_台数

                target.Unit = "Unit"

            Case SystemCheckKeys.Iu_接続台数

                '単位を設定
                target.Limit = getMaxIndoorCount()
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


                'この項目は単位のみのチェック

            Case SystemCheckKeys.室内外容量比,
                 SystemCheckKeys.CapacityRatio_HP_日本用
                '最大最小を取得
                target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, _firstBranchIuMax)
                If Convert.ToDouble(target.Value) < _tubingSystem.GetCapacityRatioMin(Nothing) Then
                    target.Limit = _tubingSystem.GetCapacityRatioMin(Nothing)
                    target.IsGreater = True
                End If

            Case SystemCheckKeys.CapacityRatio_Rank_日本用
                'Limit取得
                If Not GetCapacityRankRatioLimt(target, _systemOUUnit, _firstBranchIuMax) Then
                    target.IsError = True
                End If


            Case SystemCheckKeys.液管総延長_実長

                If _systemOUUnit IsNot Nothing Then
                    ' Only two bands apply here. There is no Limit3 or warning limit, and a
                    ' capacity code at or above Condi2 sets nothing.
                    If _systemOUCapLC < target.LimitItem.Condi1 Then
                        target.Limit = target.LimitItem.Limit1
                    ElseIf _systemOUCapLC < target.LimitItem.Condi2 Then
                        target.Limit = target.LimitItem.Limit2
                    End If
                End If

            ' No limit is assigned for the real farthest length in this routine.
            Case SystemCheckKeys.最遠配管長_実長
                '今はこのルートにはいらない
            Case SystemCheckKeys.最遠配管長_相当長
                If _systemOUUnit IsNot Nothing Then
                    target.Limit = _systemOUUnit.MaxEquivalentLength
                End If

            Case SystemCheckKeys.第一分岐後の最遠実長
                'この項目はマルチFS以外の時のリミット条件を判定の後で設定する
                'マルチFS処理の最後に調整する。

            Case SystemCheckKeys.第一分岐後の最遠相当長Li

                ' The first band also needs a capacity code of at least 36. For example, a small
                ' first-branch maximum with code 20 skips to the Condi2 test and, if still below
                ' Condi2, gets Limit2.
                If _firstBranchIuMax < target.LimitItem.Condi1 AndAlso
                    _systemOUCapLC >= 36 Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf _firstBranchIuMax < target.LimitItem.Condi2 Then
                    target.Limit = target.LimitItem.Limit2
                End If


            Case SystemCheckKeys.室外機間の最遠相当長LO
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.メイン配管最大実長, SystemCheckKeys.メイン配管最大相当長
                Dim v As Decimal = _systemOUCapLC
                If v < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf v < target.LimitItem.Condi2 Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit3
                End If

            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Ou_接続配管_実長
                'OU接続配管の設定時のチェック未実装
            Case SystemCheckKeys.Ou_接続配管_最大相当長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou_落差最大値,
                SystemCheckKeys.Ou_落差最小値
                'OU接続配管の設定時のチェック未実装

            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                If _firstBranchIuMin < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If

            Case SystemCheckKeys.Iu_落差最小値_Ouより下

                ' Unlike the 4000 routine, the lower height limit here is always Limit1, with no
                ' capacity test.
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Ou_Iu間落差_H1
                'OU接続配管の設定時のチェック未実装
            Case SystemCheckKeys.Iu間落差_H2
                'Iu間落差の判定基準が変わる
                If _tubingSystem.CapacityRatio(GlobalModule.CoolHeatKeys.冷房) * 100 > 105 Then
                    ' Above 105% cooling ratio the stricter choice here is Limit2, and otherwise
                    ' Limit1. The capacity-code tier used by the 4000 routine is not applied.
                    target.Limit = target.LimitItem.Limit2

                Else
                    target.Limit = target.LimitItem.Limit1
                End If

            Case SystemCheckKeys.Ou間落差_H3
                target.Limit = target.LimitItem.Limit1


            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4

            Case SystemCheckKeys.限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)

            Case SystemCheckKeys.追加冷媒量
                'OU接続配管設定時のチェック未実装
            Case SystemCheckKeys.冷媒量合計
                If _systemOUUnit IsNot Nothing Then
                    ' The refrigerant total limit is taken from the master outdoor unit only when
                    ' one exists.
                    target.Limit = _systemOUUnit.LimitRefregarant
                End If
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート,
                SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート


                'マルチFS処理の最後に調整する。


            Case SystemCheckKeys.PMV_Iu最大実長
                ' The PMV limits follow the same rules as the 4000 routine and depend on at least
                ' one PMV-connected indoor unit.
                If _IsPmvConnect Then
                    '1000m以下の設定のため
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                End If
            Case SystemCheckKeys.PMV_Iu最小実長
                If _IsPmvConnect Then
                    '3m以上の設定のため
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If
            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1,
                SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e,
                SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1,
                SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e,
                SystemCheckKeys.Iu_PMV間最大落差,
                SystemCheckKeys.FSユニットグループ最大相当長,
                SystemCheckKeys.Iu容量総和に対するWithDXCoil機容量合計の割合,
                SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上,
                SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下,
                SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上,
                SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下,
                SystemCheckKeys.HWM混在_HWM間落差

            Case SystemCheckKeys.ALL外調室内機間落差
                If _tubingSystem.IsMixedFreshAirIndoorUnit() Then
                    target.Limit = target.LimitItem.Limit1
                End If

            ' The per-unit shortest length gets no limit in this routine, whereas the 4000 routine
            ' uses Limit1.
            Case SystemCheckKeys.ユニットごとの最短配管長

        End Select

        ' The closing comparison is the same as in the 4000 routine: a Limit of 0 skips it,
        ' IsLimitMinus negates the limit into a floor, IsGreater is a floor, and otherwise the
        ' limit is a ceiling.
        If target.Limit <> 0 Then
            Dim Limit As Decimal = target.Limit
            If target.IsLimitMinus Then
                Limit = Limit * -1
                target.IsError = target.Value < Limit
            ElseIf target.IsGreater Then
                target.IsError = target.Value < Limit
            Else
                target.IsError = target.Value > Limit
            End If
        End If
        ' Only an existing Order key receives the updated item. For anything else, only the ByRef
        ' target carries the result back.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results(target.LimitItem.Order) = target
        End If
    End Sub


End Class
