' Sets model-specific limits on LC tubing-system check items, judges each item against its limit,
' and checks pipe bend counts. Each of the three per-model routines resolves the outdoor unit with
' GetLC_FixedOutdoorUnit, works out the connected set type with IsConnect_LCSetType, and reads the
' document's IsPipingRuleChecked flag. It then picks target.Limit for the item key and hands the
' item to SetLcErrorJudgment. SetLcErrorJudgment compares Value with Limit and writes the item
' back into the shared _results only if its Order key is still present, so removing a key drops
' the item from the results. ErrorCheck_LC separately adds a critical system error when the total
' tube bends exceed the LC detail maximum.
Imports Mainforms.frm_RefrigerantType
Imports ST.Common
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class TubingSystemErrorCheck

#Region "フィールド"
#End Region

#Region "システムチェック 機種別の個別ロジック"
    ''' <summary>
    ''' システムチェックの機種別個別ロジック
    ''' </summary>
    ''' <param name="target">個別ロジック評価元の<see cref="SystemCheckList.CheckItem"/></param>
    ''' <param name="itemKey">個別ロジック評価項目Key</param>
    Private Sub SystemCheckByKey_Custom_CoolingOnly_10004(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        '室外機情報を取得
        Dim setOdu As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        ' With no outdoor unit the routine returns before judging, so the item keeps its incoming
        ' Limit and IsError and is neither removed from nor rewritten in _results.
        If setOdu Is Nothing Then
            Exit Sub
        End If

        'システムチェック項目全体
        Dim chkCollecon As SysCheckTableKeys = Nothing   'チェックテーブル
        chkCollecon = target.LimitItem.SystemCheckTableKey

        'セットタイプ判定
        Dim isSetType_Single As Boolean = IsConnect_LCSetType(setOdu, LCType.SplitSingle)
        ' Each set-type flag needs both the unit's support for that type and an equal system
        ' LcType, so at most one flag is true for a given system.
        Dim isSetType_Twin As Boolean = IsConnect_LCSetType(setOdu, LCType.SplitTwin)
        Dim isSetType_Triple As Boolean = IsConnect_LCSetType(setOdu, LCType.SplitTriple)
        Dim isSetType_DT As Boolean = IsConnect_LCSetType(setOdu, LCType.SplitDoubleTwin)

        ' When this flag is False, most length limits below become 0, which SetLcErrorJudgment
        ' treats as "no judgment".
        Dim isMiddleTemp As Boolean = _tubingSystem.OwnerCollection.Document.IsPipingRuleChecked

        'チェック項目
        Dim oduCapaCodeTotal As Decimal = GetLCOduCapacityCode(_tubingSystem)

        ' Threshold for the horsepower total from GetLCOduCapacityCode: for example, a total of 6
        ' takes the "below" arm and a total of 8 or 10 takes the "at or above" arm.
        Const MAX_SERIES_AMOUNT As Integer = 8


        'チェック項目に応じた個別ロジック
        Select Case itemKey

            ' These keys leave Limit untouched, but the item still goes through
            ' SetLcErrorJudgment, so any limit it already carries is judged.
            Case SystemCheckKeys.Ou_台数, SystemCheckKeys.Iu_接続台数, SystemCheckKeys.Ou_馬力合計, SystemCheckKeys.Ou_冷房合計_kW, SystemCheckKeys.Ou_暖房合計_kW,
                    SystemCheckKeys.Iu_冷房定格合計_kW, SystemCheckKeys.Iu_冷房補正合計_kW, SystemCheckKeys.Iu_暖房定格合計_kW, SystemCheckKeys.Iu_暖房補正合計_kW,
                    SystemCheckKeys.Iu_容量コード合計, SystemCheckKeys.Ou_容量コード合計, SystemCheckKeys.室内外容量比, SystemCheckKeys.液管総延長_実長
                '!> チェックは「0-未計測-常に()内の値」
                ' 処理 == なし ==

            Case SystemCheckKeys.最遠配管長_実長
                ' Single uses the unit's own MaxRealLength. Twin picks a table limit by
                ' horsepower. Triple, double twin, or a cleared flag give 0, so no judgment is
                ' made.
                If isMiddleTemp Then
                    Select Case True
                        Case isSetType_Single
                            target.Limit = setOdu.MaxRealLength
                        Case isSetType_Twin
                            Dim capaCode As Decimal = oduCapaCodeTotal
                            Select Case capaCode
                                ' The two arms together cover every value, so a Twin system always
                                ' gets Limit2 or Limit3; for example, a total of 10 gives Limit3.
                                Case Is < MAX_SERIES_AMOUNT
                                    'MAX_SERIES_AMOUNT未満の場合
                                    target.Limit = target.LimitItem.Limit2
                                Case Is >= MAX_SERIES_AMOUNT
                                    target.Limit = target.LimitItem.Limit3
                            End Select
                        Case Else
                            target.Limit = 0
                    End Select
                Else
                    target.Limit = 0
                End If

            Case SystemCheckKeys.最遠配管長_相当長
                If isMiddleTemp Then
                    Select Case True
                        Case isSetType_Single
                            target.Limit = target.LimitItem.Limit1
                        Case isSetType_Twin
                            Dim capaCode As Decimal = oduCapaCodeTotal
                            Select Case capaCode
                                ' With, say, Condi1 5 and Condi2 10, a total of 3 gives Limit1 and
                                ' 10 gives Limit2, but 12 matches no arm and Limit keeps its
                                ' incoming value.
                                Case Is < target.LimitItem.Condi1
                                    target.Limit = target.LimitItem.Limit1
                                Case Is <= target.LimitItem.Condi2
                                    target.Limit = target.LimitItem.Limit2
                            End Select
                        Case Else
                            target.Limit = 0
                    End Select
                Else
                    target.Limit = 0
                End If

            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                If isMiddleTemp Then
                    Select Case True
                        Case isSetType_Single
                            ' Removing the Order key drops this item from the results;
                            ' SetLcErrorJudgment will then find no key and will not write it back.
                            _results.Remove(target.LimitItem.Order)
                            target.Limit = 0
                        Case isSetType_Twin
                            Dim capaCode As Decimal = oduCapaCodeTotal
                            Select Case capaCode
                                Case Is < MAX_SERIES_AMOUNT
                                    target.Limit = target.LimitItem.Limit1
                                Case Is >= MAX_SERIES_AMOUNT
                                    target.Limit = target.LimitItem.Limit2
                                Case Else
                                    target.Limit = 0
                            End Select
                        Case Else
                            target.Limit = 0
                    End Select
                Else
                    target.Limit = 0
                End If

            ' Unlike the length items above, a Twin system with the flag cleared leaves Limit
            ' unchanged here rather than setting 0.
            Case SystemCheckKeys.分岐管間差の最大長_LC用
                Select Case True
                    Case isSetType_Single
                        _results.Remove(target.LimitItem.Order)
                        target.Limit = 0
                    Case isSetType_Twin
                        If isMiddleTemp Then
                            target.Limit = target.LimitItem.Limit1
                        End If
                    Case Else
                        target.Limit = 0
                End Select

            Case SystemCheckKeys.Iu間落差_H2
                Select Case True
                    Case isSetType_Single
                        _results.Remove(target.LimitItem.Order)
                        target.Limit = 0
                    ' Twin, triple and double twin share one table limit for this drop; only
                    ' Single removes the item.
                    Case isSetType_Twin, isSetType_Triple, isSetType_DT
                        If isMiddleTemp Then
                            target.Limit = target.LimitItem.Limit1
                        End If
                    Case Else
                        target.Limit = 0
                End Select

            Case SystemCheckKeys.Iu_落差最大値_Ouより上,
                    SystemCheckKeys.Iu_落差最小値_Ouより下
                ' Applied whatever the set type or flag.
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.室外機から室内機_最短配管長_LC用
                If isMiddleTemp Then
                    ' The shortest-length check uses the outdoor unit's MinRealLength directly
                    ' instead of a table value.
                    target.Limit = setOdu.MinRealLength
                Else
                    target.Limit = 0
                End If

            Case SystemCheckKeys.限界濃度
                ' The limit density is looked up by the refrigerant key from GetLCRefrigerantType,
                ' which is 0 when no LC detail data is found.
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(GetLCRefrigerantType())

            ' Listed with no body, so these items keep their incoming Limit exactly like keys
            ' matched by no Case.
            Case SystemCheckKeys.Ou_Iu間落差_H1,
                    SystemCheckKeys.Ou間落差_H3,
                    SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4,
                    SystemCheckKeys.追加冷媒量,
                    SystemCheckKeys.冷媒量合計

        End Select

        'チェック結果をセット
        SetLcErrorJudgment(target)

    End Sub


    ''' <summary>
    ''' システムチェックの機種別個別ロジック 中・高外気温帯用
    ''' </summary>
    ''' <param name="target">個別ロジック評価元の<see cref="SystemCheckList.CheckItem"/></param>
    ''' <param name="itemKey">個別ロジック評価項目Key</param>
    Private Sub SystemCheckByKey_Custom_MidTemp_10502(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        '室外機情報を取得
        Dim setOdu As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        If setOdu Is Nothing Then
            Exit Sub
        End If

        'システムチェック項目全体
        Dim chkCollecon As SysCheckTableKeys = Nothing   'チェックテーブル
        chkCollecon = target.LimitItem.SystemCheckTableKey

        'セットタイプ判定
        Dim isSetType_Single As Boolean = IsConnect_LCSetType(setOdu, LCType.SplitSingle)
        Dim isSetType_Twin As Boolean = IsConnect_LCSetType(setOdu, LCType.SplitTwin)
        Dim isSetType_Triple As Boolean = IsConnect_LCSetType(setOdu, LCType.SplitTriple)
        Dim isSetType_DT As Boolean = IsConnect_LCSetType(setOdu, LCType.SplitDoubleTwin)

        Dim isMiddleTemp As Boolean = _tubingSystem.OwnerCollection.Document.IsPipingRuleChecked

        ' Differs from the cooling-only routine in that the equivalent farthest length is in the
        ' no-change group here.
        Select Case itemKey
            Case SystemCheckKeys.Ou_台数, SystemCheckKeys.Iu_接続台数, SystemCheckKeys.Ou_馬力合計, SystemCheckKeys.Ou_冷房合計_kW, SystemCheckKeys.Ou_暖房合計_kW,
                    SystemCheckKeys.Iu_冷房定格合計_kW, SystemCheckKeys.Iu_冷房補正合計_kW, SystemCheckKeys.Iu_暖房定格合計_kW, SystemCheckKeys.Iu_暖房補正合計_kW,
                    SystemCheckKeys.Iu_容量コード合計, SystemCheckKeys.Ou_容量コード合計, SystemCheckKeys.室内外容量比, SystemCheckKeys.液管総延長_実長,
                    SystemCheckKeys.最遠配管長_相当長
                '!> チェックは「0-未計測-常に()内の値」
                ' 処理 == なし ==

            Case SystemCheckKeys.最遠配管長_実長
                ' Twin always takes Limit2 regardless of horsepower; triple and double twin match
                ' no arm, so Limit is left as it was.
                If isMiddleTemp Then
                    Select Case True
                        Case isSetType_Single
                            target.Limit = setOdu.MaxRealLength
                        Case isSetType_Twin
                            target.Limit = target.LimitItem.Limit2
                    End Select
                Else
                    target.Limit = 0
                End If

            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長,
                    SystemCheckKeys.分岐管間差の最大長_LC用,
                    SystemCheckKeys.Iu間落差_H2
                ' These three keys share one rule: Single removes the item, Twin gets Limit1 only
                ' with the flag set, and other set types get 0.
                Select Case True
                    Case isSetType_Single
                        _results.Remove(target.LimitItem.Order)
                        target.Limit = 0
                    Case isSetType_Twin
                        If isMiddleTemp Then
                            target.Limit = target.LimitItem.Limit1
                        End If
                    Case Else
                        target.Limit = 0
                End Select

            Case SystemCheckKeys.Iu_落差最大値_Ouより上,
                    SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.室外機から室内機_最短配管長_LC用
                If isMiddleTemp Then
                    target.Limit = setOdu.MinRealLength
                Else
                    target.Limit = 0
                End If

            Case SystemCheckKeys.限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(GetLCRefrigerantType())

            Case SystemCheckKeys.Ou_Iu間落差_H1,
                    SystemCheckKeys.Ou間落差_H3,
                    SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4,
                    SystemCheckKeys.追加冷媒量,
                    SystemCheckKeys.冷媒量合計

        End Select

        'チェック結果をセット
        SetLcErrorJudgment(target)

    End Sub

    ''' <summary>
    ''' システムチェックの機種別個別ロジック 農業 省エネ地球くん用
    ''' </summary>
    ''' <param name="target">個別ロジック評価元の<see cref="SystemCheckList.CheckItem"/></param>
    ''' <param name="itemKey">個別ロジック評価項目Key</param>
    Private Sub SystemCheckByKey_Custom_FarmSPEG_10503(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)

        '室外機情報を取得
        Dim setOdu As FixedOutdoorUnit = GetLC_FixedOutdoorUnit()
        If setOdu Is Nothing Then
            Exit Sub
        End If

        'システムチェック項目全体
        Dim chkCollecon As SysCheckTableKeys = Nothing   'チェックテーブル
        chkCollecon = target.LimitItem.SystemCheckTableKey

        'セットタイプ判定
        Dim isSetType_Single As Boolean = IsConnect_LCSetType(setOdu, LCType.SplitSingle)
        Dim isSetType_Twin As Boolean = IsConnect_LCSetType(setOdu, LCType.SplitTwin)
        Dim isSetType_Triple As Boolean = IsConnect_LCSetType(setOdu, LCType.SplitTriple)
        Dim isSetType_DT As Boolean = IsConnect_LCSetType(setOdu, LCType.SplitDoubleTwin)

        Dim isMiddleTemp As Boolean = _tubingSystem.OwnerCollection.Document.IsPipingRuleChecked

        Select Case itemKey
            Case SystemCheckKeys.Ou_台数, SystemCheckKeys.Iu_接続台数, SystemCheckKeys.Ou_馬力合計, SystemCheckKeys.Ou_冷房合計_kW, SystemCheckKeys.Ou_暖房合計_kW,
                    SystemCheckKeys.Iu_冷房定格合計_kW, SystemCheckKeys.Iu_冷房補正合計_kW, SystemCheckKeys.Iu_暖房定格合計_kW, SystemCheckKeys.Iu_暖房補正合計_kW,
                    SystemCheckKeys.Iu_容量コード合計, SystemCheckKeys.Ou_容量コード合計, SystemCheckKeys.室内外容量比, SystemCheckKeys.液管総延長_実長,
                    SystemCheckKeys.最遠配管長_相当長
                '!> チェックは「0-未計測-常に()内の値」
                ' 処理 == なし ==

            Case SystemCheckKeys.最遠配管長_実長
                ' The real-length maximum comes from the unit for every set type, gated only by
                ' the flag.
                If isMiddleTemp Then
                    target.Limit = setOdu.MaxRealLength
                Else
                    target.Limit = 0
                End If

            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長,
                    SystemCheckKeys.分岐管間差の最大長_LC用,
                    SystemCheckKeys.Iu間落差_H2
                ' The item is always removed while its Limit is left alone, so SetLcErrorJudgment
                ' may compute IsError but cannot store the item.
                _results.Remove(target.LimitItem.Order)

            Case SystemCheckKeys.Iu_落差最大値_Ouより上,
                    SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.室外機から室内機_最短配管長_LC用
                If isMiddleTemp Then
                    target.Limit = setOdu.MinRealLength
                Else
                    target.Limit = 0
                End If

            Case SystemCheckKeys.限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(GetLCRefrigerantType())

            Case SystemCheckKeys.Ou_Iu間落差_H1,
                    SystemCheckKeys.Ou間落差_H3,
                    SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4,
                    SystemCheckKeys.追加冷媒量,
                    SystemCheckKeys.冷媒量合計

        End Select

        'チェック結果をセット
        SetLcErrorJudgment(target)

    End Sub

    ''' <summary>
    ''' 室外機搭載馬力合計を取得
    ''' </summary>
    ''' <param name="ts">配管系統</param>
    ''' <returns>室外機搭載馬力合計</returns>
    Private Function GetLCOduCapacityCode(ts As TubingSystem) As Decimal
        ' Returns 0 when there is no system or no outdoor unit, which puts a Twin system in the
        ' "below threshold" arms.
        Dim total As Decimal = 0
        If ts Is Nothing Then
            Return total
        End If
        If ts.OutdoorUnits.Any = False Then
            Return total
        End If
        total = ts.OutdoorUnits.Typical.Master.CapacityinHP
        ' The final value prefers the set outdoor unit and otherwise uses the first unit's master,
        ' in the same order as GetLC_FixedOutdoorUnit, so the horsepower matches the unit used for
        ' the limits.
        If ts.SetOutdoorUnit IsNot Nothing Then
            total = ts.SetOutdoorUnit.CapacityinHP
        ElseIf ts.OutdoorUnits.Count > 0 Then
            total = ts.OutdoorUnits.First.Master.CapacityinHP
        End If
        Return total
    End Function
#End Region

#Region "系統モデル内でLCに特化したチェック"
    ''' <summary>
    ''' LCの冷媒種別を取得
    ''' </summary>
    ''' <returns>冷媒種別Key</returns>
    Private Function GetLCRefrigerantType() As Integer
        'LC配管系統の冷媒種別をもとに
        Dim detail As FixedDatas.LCDetailData = Nothing
        ' A False result from GetLCDetailData leaves the detail unusable, so 0 is returned as the
        ' refrigerant key.
        If _tubingSystem.GetLCDetailData(detail, -1, -1) = True Then
            Return detail.Refrigerant
        End If
        Return 0
    End Function


    ''' <summary>
    ''' エラーチェック 室外機設定値や冷媒回路内の設定値を評価する項目。
    '''                系統全体に関わる事前定義のため、現在の系統が指定設定とは異なるものの
    '''                エラーにはせず、比較対象情報無しというかんじ(要求仕様書より)
    ''' </summary>
    Private Sub ErrorCheck_LC()
        ' The bend check runs only for LC or RAC systems; its Boolean result is not used here, and
        ' the outcome is visible only through the error list.
        If _tubingSystem.IsLC OrElse _tubingSystem.IsRAC Then
            ErrorCheck_LC_MaxBendCount()
        End If
    End Sub

#Region "事前定義チェック"
    ''' <summary>
    ''' LC 配管の屈曲数
    ''' パイプ詳細情報より、最大定義の接続本数を超えていたらエラーとする。
    ''' </summary>
    Private Function ErrorCheck_LC_MaxBendCount()
        Dim isError As Boolean = False

        '事前定義値を取得
        Dim maxDef As Integer = GetMaxBendCount()

        '接続本数を取得
        If _tubingSystem.Tubes Is Nothing Then
            Return isError
        End If
        ' Long and normal bends are counted alike across all tubes; for example, tubes with (2
        ' long, 3 normal) and (1 long, 0 normal) give 6.
        Dim bendCount As Integer = _tubingSystem.Tubes.Sum(Function(tube) tube.BendCountLong) + _tubingSystem.Tubes.Sum(Function(tube) tube.BendCountNormal)

        '接続本数を超えていればエラー
        If bendCount > maxDef Then
            isError = True
            _descStr = _langUty.GetString("D0063M0266")
            _advStr = _langUty.GetString("D0063M0267")
            ' The advice text has its placeholder filled with the maximum count.
            _advStr = ReplaceErrorText(_advStr, maxDef.ToString, "", "")
            ' The description is added to the system's error list as a critical system error, and
            ' the advice becomes its sub-message.
            Dim eli As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, Nothing)
            eli.SubMessage = _advStr
        End If

        Return isError
    End Function

    ''' <summary>
    ''' LC 配管の最大屈曲数を取得
    ''' </summary>
    ''' <returns>最大屈曲数</returns>
    Private Function GetMaxBendCount() As Integer
        Dim detail As FixedDatas.LCDetailData = Nothing
        ' Same lookup as GetLCRefrigerantType; the 0 fallback makes ErrorCheck_LC_MaxBendCount
        ' fail on any bend.
        If _tubingSystem.GetLCDetailData(detail, -1, -1) Then
            Return detail.MaxBendCount
        End If
        Return 0
    End Function
#End Region

    ''' <summary>
    ''' LCの室外機情報を取得
    ''' </summary>
    ''' <returns>室外機情報</returns>
    Private Function GetLC_FixedOutdoorUnit() As FixedOutdoorUnit
        Dim odu As FixedOutdoorUnit = Nothing
        ' Returns Nothing when there is neither a set unit nor any outdoor unit, which makes every
        ' per-model routine exit early.
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
            odu = _tubingSystem.SetOutdoorUnit
        ElseIf _tubingSystem.OutdoorUnits.Count > 0 Then
            odu = _tubingSystem.OutdoorUnits.First.Master
        End If
        Return odu
    End Function

    ''' <summary>
    ''' LCのチェック結果を判定してセット
    ''' </summary>
    ''' <param name="target">判定対象の<see cref="SystemCheckList.CheckItem"/></param>
    Private Sub SetLcErrorJudgment(ByRef target As SystemCheckList.CheckItem)
        ' A zero Limit means "not judged", and IsError then keeps whatever value it already had.
        If target.Limit <> 0 Then
            Dim limit As Decimal = target.Limit
            ' With IsLimitMinus the limit is negated and treated as a floor, so Limit 40 becomes
            ' -40 and Value -45 is an error. IsGreater is a plain floor. Otherwise the limit is a
            ' ceiling, so Limit 50 and Value 55 give an error.
            If target.IsLimitMinus Then
                limit = limit * -1
                target.IsError = target.Value < limit
            ElseIf target.IsGreater Then
                target.IsError = target.Value < limit
            Else
                target.IsError = target.Value > limit
            End If
        End If
        ' Only keys still present are overwritten, so items removed earlier stay out of the
        ' results.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results(target.LimitItem.Order) = target
        End If
    End Sub

    ''' <summary>
    ''' 指定セットタイプで接続されているかどうか
    ''' </summary>
    ''' <param name="odu">室外機情報</param>
    ''' <param name="targetType">セットタイプ</param>
    ''' <returns>接続されていればTrue</returns>
    Private Function IsConnect_LCSetType(odu As FixedOutdoorUnit, targetType As LCType) As Boolean
        ' Each type requires the unit's matching Use flag and an equal system LcType; unknown
        ' types return False. The unit must not be Nothing, which every caller ensures before
        ' calling.
        Dim result As Boolean = False
        Select Case targetType
            Case LCType.SplitSingle
                result = odu.UseSingle AndAlso _tubingSystem.LcType = targetType
            Case LCType.SplitTwin
                result = odu.UseTwin AndAlso _tubingSystem.LcType = targetType
            Case LCType.SplitTriple
                result = odu.UseTriple AndAlso _tubingSystem.LcType = targetType
            Case LCType.SplitDoubleTwin
                result = odu.UseWTwin AndAlso _tubingSystem.LcType = targetType
            Case Else
                result = False
        End Select
        Return result
    End Function

#End Region

End Class
