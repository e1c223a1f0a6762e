' Sets the check limit, error flag and, for LargePAC, the measured value of system check items for
' two kinds of tubing system: SMMS for Japan and LargePAC. For each SystemCheckKeys value, the
' SMMS routine takes its limit from the master outdoor unit, from tubing system calculations or
' from the item's LimitItem thresholds, while the LargePAC routine uses fixed numbers or
' LargePACDetail. The limit routines compare target.Value against the limit, so
' GetValueSystemCheck_ForLargePAC has to fill Value before SystemCheckByKey_LargePAC_10504 runs.
' Every routine writes the item back into the shared _results under LimitItem.Order, and only when
' that key is already present.
Imports VALVIRIO.Common.Utility.AutoInjection
Imports VALVIRIO.SystemDrawing.Model.Helper

Partial Public Class TubingSystemErrorCheck

    ''' <summary>
    '''  チェック：SMMS(日本用)のチェック
    ''' </summary>
    Private Sub SystemCheckByKey_SMMS_JPN_7000(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)
        Dim h2_値 As Decimal = 0
        Dim h2 As SystemCheckList.CheckItem = New SystemCheckList.CheckItem()
        _results.GetItemByItemKey(1034, h2)
        h2 = New SystemCheckList.CheckItem()
        ' h2_値 is the value of the stored result under key 1035 and stays 0 when that key is not
        ' found; it later selects the upper capacity ratio limit and the limit for Iu_落差最大値_Ouより上.
        If _results.GetItemByItemKey(1035, h2) Then
            h2_値 = h2.Value
        End If

        ' Capacity code of the master outdoor unit, or 0 when there is none; it picks the band for
        ' メイン配管最大相当長.
        Dim total_ch_Capacity As Decimal = 0
        Dim fou As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster()
        If fou IsNot Nothing Then total_ch_Capacity = fou.CapacityCode

        'PMV接続
        Dim pmvConnect As Boolean = False
        ' True as soon as any indoor unit has PMVConnect set; only the two PMV length checks read
        ' it.
        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
            If iu.PMVConnect Then
                pmvConnect = True
                Exit For
            End If
        Next
        _tubingSystem.IsMixedDxInterFace()


        ' Keys marked nop, and keys with no branch, leave target.Limit as it was passed in, so the
        ' error test below still runs if the caller already set a nonzero Limit.
        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                target.Unit = "Unit"

            Case SystemCheckKeys.Iu_接続台数
                target.Limit = getMaxIndoorCount(False, 0) 'アクセサリ関連を除いたもの	
                target.Unit = "Unit"

            Case SystemCheckKeys.Ou_馬力合計
                ' nop
            Case SystemCheckKeys.Ou_冷房合計_kW
                ' nop
            Case SystemCheckKeys.Ou_暖房合計_kW
                ' nop
            Case SystemCheckKeys.Iu_冷房定格合計_kW
                ' nop
            Case SystemCheckKeys.Iu_冷房補正合計_kW
                ' nop
            Case SystemCheckKeys.Iu_暖房定格合計_kW
                ' nop
            Case SystemCheckKeys.Iu_暖房補正合計_kW
                ' nop
            Case SystemCheckKeys.Iu_容量コード合計
                ' nop
            Case SystemCheckKeys.Ou_容量コード合計
                ' nop
            Case SystemCheckKeys.室内外容量比, SystemCheckKeys.CapacityRatio_HP_日本用
                ' Below the minimum ratio, the minimum becomes the limit and IsGreater turns the
                ' test into a floor: with min 50, a Value of 40 gives Limit 50 and an error.
                ' Otherwise the maximum from GetCapacityRatioMax, which depends on h2_値, is used
                ' as a ceiling: with max 130, a Value of 120 passes.
                Dim crmin As Double = _tubingSystem.GetCapacityRatioMin(Nothing, False)
                If System.Convert.ToDouble(target.Value) < crmin Then
                    target.Limit = crmin
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, h2_値, False)
                End If

            Case SystemCheckKeys.CapacityRatio_Rank_日本用
                ' A False result marks the item as an error, but the generic test below overwrites
                ' IsError whenever Limit ends up nonzero.
                If Not GetCapacityRankRatioLimt(target, fou, h2_値) Then
                    target.IsError = True
                End If
            Case SystemCheckKeys.液管総延長_実長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.最遠配管長_実長
                If fou IsNot Nothing Then
                    target.Limit = fou.MaxRealLength()
                End If
            Case SystemCheckKeys.最遠配管長_相当長
                If fou IsNot Nothing Then
                    target.Limit = fou.MaxEquivalentLength()
                End If
            Case SystemCheckKeys.第一分岐後の最遠実長
                '他装置依存(HBC,F/S)
            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.室外機間の最遠相当長LO
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.メイン配管最大実長
                'nop
            Case SystemCheckKeys.メイン配管最大相当長
                '設定された値のまま(支管部の相当長も含める)
                Select Case total_ch_Capacity
                    ' Bands by capacity code: with Condi1 10 and Condi2 20, a code of 15 takes
                    ' Limit2. A code at or above Condi2 leaves Limit untouched.
                    Case Is < target.LimitItem.Condi1
                        target.Limit = target.LimitItem.Limit1
                    Case Is < target.LimitItem.Condi2
                        target.Limit = target.LimitItem.Limit2
                End Select
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Iu_落差最大値_標準システム_Ratio30OVER, _
                 SystemCheckKeys.Iu_落差最大値_標準システム, _
                 SystemCheckKeys.Iu_落差最大値_CityMulti_Ratio30OVER, _
                 SystemCheckKeys.Iu_落差最大値_CityMulti, _
                 SystemCheckKeys.Iu_落差最小値_標準システム, _
                 SystemCheckKeys.Iu_落差最小値_CityMulti
                'nop
            Case SystemCheckKeys.Ou_接続配管_最大相当長
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou_落差最大値, SystemCheckKeys.Ou_落差最小値
                'nop
            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                ' The limit depends on h2_値: below Condi1 it is Limit1, at or above Condi1 it is
                ' Limit2.
                If h2_値 < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    target.Limit = target.LimitItem.Limit2
                End If
            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou_Iu間落差_H1
                'nop
            Case SystemCheckKeys.Iu間落差_H2
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.Ou間落差_H3
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
                'nop

            Case SystemCheckKeys.限界濃度
                ' The limit density is looked up for the system's refrigerant type in the owning
                ' document's properties.
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)
            Case SystemCheckKeys.追加冷媒量
                'nop
            Case SystemCheckKeys.冷媒量合計
                If fou IsNot Nothing Then target.Limit = fou.LimitRefregarant
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート, SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
                'nop
            Case SystemCheckKeys.PMV_Iu最大実長
                'PMV接続していない場合は空欄
                If pmvConnect Then
                    ' Without any PMV connection Limit is not set here, so the row stays blank
                    ' unless a limit arrived with the item.
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                End If
            Case SystemCheckKeys.PMV_Iu最小実長
                'PMV接続していない場合は空欄
                If pmvConnect Then
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    ' IsGreater makes this limit a minimum length instead of a maximum.
                    target.IsGreater = True
                End If
            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1, _
                 SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e, _
                 SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1, _
                 SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e, _
                 SystemCheckKeys.Iu_PMV間最大落差, _
                 SystemCheckKeys.FSユニットグループ最大相当長, _
                 SystemCheckKeys.Iu容量総和に対するWithDXCoil機容量合計の割合, _
                 SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上, _
                 SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下, _
                 SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上, _
                 SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下, _
                 SystemCheckKeys.HWM混在_HWM間落差
                 '非表示用なにもしない
            Case SystemCheckKeys.ALL外調室内機間落差
                target.Limit = target.LimitItem.Limit1
        End Select

        '制限値がセットされていればエラー判定を実行
        If target.Limit <> 0 Then
            ' A Limit of 0 means no test, and IsError keeps its previous value, including one set
            ' by the rank ratio branch. With IsLimitMinus the limit is negated and used as a
            ' floor: Limit 5 gives -5, so a Value of -6 is an error. With IsGreater the limit is a
            ' floor; otherwise it is a ceiling. A value equal to the limit never errors.
            Dim chk As Decimal = target.Limit
            If target.IsLimitMinus Then
                chk = chk * -1
                target.IsError = (target.Value < chk)
            Else
                If target.IsGreater Then
                    target.IsError = (target.Value < chk)
                Else
                    target.IsError = (target.Value > chk)
                End If
            End If
        End If

        ' Only existing entries are replaced; an item whose Order is not in _results is not added.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results(target.LimitItem.Order) = target
        End If
    End Sub

    ''' <summary>
    '''  チェック：LargePACのチェック
    ''' </summary>
    Private Sub SystemCheckByKey_LargePAC_10504(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)
        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                target.Unit = "Unit"
            Case SystemCheckKeys.Iu_接続台数
                ' LargePAC allows exactly one indoor unit; with the default ceiling test, 2 units
                ' is an error.
                target.Limit = 1
                target.Unit = "Unit"
            Case SystemCheckKeys.室内外容量比
                ' The ratio is in percent, so this acts as a 100 percent ceiling unless the item
                ' arrives with IsGreater or IsLimitMinus set.
                target.Limit = 100
            Case SystemCheckKeys.メイン配管最大実長
                ' The maximum main tube real length comes from LargePACDetail and not from
                ' LimitItem.
                target.Limit = _tubingSystem.LargePACDetail.MaxRealLength
            Case SystemCheckKeys.Ou_Iu間落差_H1
                target.Limit = target.LimitItem.Limit1
            Case SystemCheckKeys.限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)
            Case SystemCheckKeys.追加冷媒量
                'nop
            Case SystemCheckKeys.冷媒量合計
                'nop
        End Select

        '制限値がセットされていればエラー判定を実行
        If target.Limit <> 0 Then
            ' Same test as in the SMMS check: 0 skips it, IsLimitMinus gives a negated floor,
            ' IsGreater a floor, otherwise a ceiling.
            Dim chk As Decimal = target.Limit
            If target.IsLimitMinus Then
                chk = chk * -1
                target.IsError = (target.Value < chk)
            Else
                If target.IsGreater Then
                    target.IsError = (target.Value < chk)
                Else
                    target.IsError = (target.Value > chk)
                End If
            End If
        End If

        ' The item is written back only under an Order that already exists in _results.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results(target.LimitItem.Order) = target
        End If
    End Sub

    ''' <summary>
    ''' チェック値の取得：LargePAC
    ''' </summary>
    Private Sub GetValueSystemCheck_ForLargePAC(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)
        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                ' Outdoor totals and indoor rated totals both come from LargePACDetail, so the
                ' indoor and outdoor rows show the same figures.
                target.Value = _tubingSystem.LargePACDetail.OutdoorCount
            Case SystemCheckKeys.Iu_接続台数
                target.Value = _tubingSystem.IndoorUnits.Count()
            Case SystemCheckKeys.Ou_馬力合計
                target.Value = _tubingSystem.LargePACDetail.CapacityHP
            Case SystemCheckKeys.Ou_冷房合計_kW
                target.Value = _tubingSystem.LargePACDetail.CoolRated
            Case SystemCheckKeys.Ou_暖房合計_kW
                target.Value = _tubingSystem.LargePACDetail.HeatRated
            Case SystemCheckKeys.Iu_冷房定格合計_kW
                target.Value = _tubingSystem.LargePACDetail.CoolRated
            Case SystemCheckKeys.Iu_暖房定格合計_kW
                target.Value = _tubingSystem.LargePACDetail.HeatRated
            Case SystemCheckKeys.Iu_容量コード合計
                target.Value = _tubingSystem.LargePACDetail.CapacityHP
            Case SystemCheckKeys.Ou_容量コード合計
                target.Value = _tubingSystem.LargePACDetail.CapacityHP
            Case SystemCheckKeys.室内外容量比
                ' The cooling capacity ratio is multiplied by 100, so 0.95 becomes 95, which
                ' passes the limit of 100 set in SystemCheckByKey_LargePAC_10504.
                target.Value = _tubingSystem.CapacityRatio(GlobalModule.CoolHeatKeys.冷房) * 100 'HP合計室外機100%に対する室内機
            Case SystemCheckKeys.メイン配管最大実長
                Dim max As Decimal = 0
                ' Takes the longest of up to three main tubes and skips the ones that are absent;
                ' with none present the Value is 0.
                If _tubingSystem.PacMainTube_1 IsNot Nothing Then max = _tubingSystem.PacMainTube_1.Length
                If _tubingSystem.PacMainTube_2 IsNot Nothing Then max = System.Math.Max(max, _tubingSystem.PacMainTube_2.Length)
                If _tubingSystem.PacMainTube_3 IsNot Nothing Then max = System.Math.Max(max, _tubingSystem.PacMainTube_3.Length)
                target.Value = max
            Case SystemCheckKeys.Ou_落差最大値
                Dim max As Decimal = 0
                ' Largest absolute elevation over the outdoor units of every LargePAC unit, so
                ' heights above and below count alike; elevations -3 and 5 give 5. With no units
                ' the Value is 0.
                For Each MultiPAC As TubingSystem.LargePACunit In _tubingSystem.LargePACUnits.Values
                    For Each Ou As OutdoorUnit In MultiPAC.Units
                        max = System.Math.Max(max, System.Math.Abs(Ou.Elevation))
                    Next
                Next
                target.Value = max
            Case SystemCheckKeys.Ou_落差最小値
                ' Starts at 999, so with no outdoor units the Value stays 999; elevations -3 and 5
                ' give 3.
                Dim min As Decimal = 999
                For Each MultiPAC As TubingSystem.LargePACunit In _tubingSystem.LargePACUnits.Values
                    For Each Ou As OutdoorUnit In MultiPAC.Units
                        min = System.Math.Min(min, System.Math.Abs(Ou.Elevation))
                    Next
                Next
                target.Value = min
            Case SystemCheckKeys.Ou_Iu間落差_H1
                ' Only the first indoor unit's elevation is used, as an absolute value; with no
                ' indoor units Value is left unchanged.
                If _tubingSystem.IndoorUnits.Any() Then
                    target.Value = System.Math.Abs(_tubingSystem.IndoorUnits.First().Elevation)
                End If
            Case SystemCheckKeys.追加冷媒量
                ' Both refrigerant rows come from AdditionalChargeAmount; the flag selects between
                ' the additional and the total figure. The LargePAC limit check sets no limit for
                ' either.
                target.Value = _tubingSystem.AdditionalChargeAmount(False)
            Case SystemCheckKeys.冷媒量合計
                target.Value = _tubingSystem.AdditionalChargeAmount(True)
        End Select

        ' Values are written back under an existing Order only, as in the limit routines.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results(target.LimitItem.Order) = target
        End If

    End Sub

    ''' <summary>
    ''' 容量ランク割合によるチェック制限値の設定
    ''' </summary>
    ''' <remarks>false エラー判定の場合、errItem.IsError=true　と するこの事は現在の所、未設定の為Max未設定としてエラー(true)とするケースは無いことで対応</remarks>
    Private Function GetCapacityRankRatioLimt(ByRef errItem As SystemCheckList.CheckItem, fou As FixedOutdoorUnit, h2Value As Decimal) As Boolean
        'RankTotalMinがゼロの時は未定義
        If fou.TotalRankMin = 0 Then
            ' With no rank minimum defined, the item's Limit is left as it is and the caller marks
            ' an error.
            Return False
        End If
        '条件をクリアしない場合があり、それに該当した場合、 -1 が返る　その場合　crkMIn.part2 を利用する
        Dim crkMin As Decimal = fou.TotalRankMin
        Dim isRatioRankMin = False
        Dim s1 As Decimal = _tubingSystem.GetCapacityRatioMin(Nothing, isRatioRankMin)
        If isRatioRankMin Then
            crkMin = fou.GetRankParcent(s1, False)
        End If
        ' Below the rank minimum, that minimum becomes a floor (IsGreater); otherwise
        ' GetCapacityRankMax for this unit and h2Value becomes the ceiling. With crkMin 60, a
        ' Value of 55 gives Limit 60.
        If errItem.Value < crkMin Then
            errItem.Limit = crkMin
            errItem.IsGreater = True
        Else
            Dim crkMax As Decimal = _tubingSystem.GetCapacityRankMax(fou, h2Value)
            errItem.Limit = crkMax
        End If

        ' A resulting limit of 0, for example when GetCapacityRankMax yields 0, is reported as
        ' False, so the caller flags the item.
        If errItem.Limit = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

End Class
