' Works out elevation differences, outdoor-unit position choices, limits and indoor-unit counts
' for tubing-system checks on systems that contain hot water modules (HWM), plus small helpers for
' range tests, rounding and result lookup. The position functions pick the upper or lower
' outdoor-unit variant of a check from the system's outdoor-unit position; in a Mixed layout they
' compare the two saved limits, and GetCMN_Limit_H5 feeds that choice into its limit.
' GetValueSystemCheck_ForHWM writes computed drops into the target item and removes the variant
' that does not apply from _results. Limits are read from _results_SaveLimitItems and aggregate
' values from _results, so both collections must be filled before these functions are useful.
' ErrChk_HWM_Execution finds a check item by system type and identifier and flags it when the
' tested value falls outside its bounds.
Option Strict On

Imports System.Math

Imports VALVIRIO.PerformanceTable

Partial Public Class TubingSystemErrorCheck


    ''' <summary>
    ''' 室内機間落差H5(共通)の室内機(凝縮器)配置(上下)を取得する
    ''' </summary>
    ''' <returns>室内機(凝縮器)配置</returns>
    ''' <remarks></remarks>
    Private Function GetCMN_H4_Position(ByRef target As SystemCheckList.CheckItem) As GlobalModule.OuPositions
        ' <室内機間落差H3(凝縮器)>の室内機(凝縮器)配置(上下)

        Dim rtnPos As GlobalModule.OuPositions = GlobalModule.OuPositions.Upper

        '対象の国による対象の室内機ユニットをカウント
        If IsHWMTargetRegion() = False Then Return rtnPos
        ' Upper is the fallback when the region is not an HWM target or the system has no HWM.
        ' Past these guards, target.LimitItem must be set, because both of its limits are read.
        If _tubingSystem.IsExistHWM() = False Then Return rtnPos

        Dim dLimit2 As Integer = 0
        Dim dLimit1 As Integer = 0

        '<室内機間落差H3(凝縮器)>機器接続位置(上下)によって、制限値および計算する値が変わる
        dLimit1 = Convert.ToInt32(target.LimitItem.Limit1)
        ' Both limits are converted with Convert.ToInt32, so the Mixed comparison below is made on
        ' whole numbers.
        dLimit2 = Convert.ToInt32(target.LimitItem.Limit2)

        '室内機ユニット(凝縮器)が”1つのみ”の場合
        If _tubingSystem.IndoorUnits.Where(Function(row As IndoorUnit)
                                               ' Only non-HWM units are counted. Exactly one such
                                               ' unit forces Upper; zero, or two or more, falls
                                               ' through to the position-based choice.
                                               Return row.IsHotWaterModule = False
                                           End Function).Count() = 1 Then

            rtnPos = GlobalModule.OuPositions.Upper

        Else

            ' The argument here is True, while the H5 lookups below pass False to
            ' OutdoorunitPosition.
            Select Case _tubingSystem.OutdoorunitPosition(True)
                Case GlobalModule.OuPositions.Mixed
                    ' In a Mixed layout the side is chosen from the limits. For example, Limit1 40
                    ' and Limit2 30 give Lower, and equal limits give Upper.
                    If dLimit1 > dLimit2 Then
                        rtnPos = GlobalModule.OuPositions.Lower
                    Else
                        rtnPos = GlobalModule.OuPositions.Upper
                    End If
                Case GlobalModule.OuPositions.Upper
                    rtnPos = GlobalModule.OuPositions.Upper
                Case GlobalModule.OuPositions.Lower
                    rtnPos = GlobalModule.OuPositions.Lower
                ' Any position other than the three known ones yields none.
                Case Else
                    rtnPos = GlobalModule.OuPositions.none
            End Select

        End If

        Return rtnPos

    End Function

    ''' <summary>
    ''' 室内機間落差H5(共通)の制限値
    ''' </summary>
    ''' <param name="forcedH5">True:機器接続位置(上下)を無視し制限値は65m以下</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCMN_Limit_H5(Optional ByVal forcedH5 As Boolean = False) As Decimal
        ' The result is 0 when the region is not an HWM target or when the system has no HWM.
        GetCMN_Limit_H5 = 0

        '対象の国による対象の室内機ユニットをカウント
        If IsHWMTargetRegion() = False Then Return GetCMN_Limit_H5
        If _tubingSystem.IsExistHWM() = False Then Return GetCMN_Limit_H5


        Dim OdUpper As Integer = 0
        Dim OdLower As Integer = 0

        ''機器接続位置(上下)に応じた制限値を取得する
        Dim PosUpper As Integer = 0
        Dim PosLower As Integer = 0

        Dim wLimitValue As FixedLimitValue = Nothing
        Dim buildKey As GlobalModule.FirstRegionKeys

        'Get the key to which the building currently belongs
        buildKey = GlobalModule.GetBuildRegionKey()
        ' Every branch but the forced China one reads Limit1 of the same upper and lower H5
        ' keys. A key missing from the saved limits leaves that side at 0.
        If buildKey = GlobalModule.FirstRegionKeys.China Then
            ' The forced China path returns 65 at once and ignores both the saved limits and the
            ' unit positions.
            If forcedH5 Then
                '機器接続位置(上下)を無視し制限値は65m以下
                GetCMN_Limit_H5 = 65
                Return GetCMN_Limit_H5
            Else
                '機器接続位置(上下)に応じた制限値を取得する
                wLimitValue = GetLimitValue(SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上)
                If (wLimitValue IsNot Nothing) Then PosUpper = Convert.ToInt32(wLimitValue.Limit1)
                wLimitValue = GetLimitValue(SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下)
                If (wLimitValue IsNot Nothing) Then PosLower = Convert.ToInt32(wLimitValue.Limit1)
            End If
        Else
            '機器接続位置(上下)に応じた制限値を取得する
            wLimitValue = GetLimitValue(SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上)
            If (wLimitValue IsNot Nothing) Then PosUpper = Convert.ToInt32(wLimitValue.Limit1)
            wLimitValue = GetLimitValue(SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下)
            If (wLimitValue IsNot Nothing) Then PosLower = Convert.ToInt32(wLimitValue.Limit1)
        End If

        ''機器接続位置(上下)
        Select Case GetCMN_H5_Position()
            '上
            Case GlobalModule.OuPositions.Upper
                ' GetCMN_H5_Position is called with its default flag and reads the same two keys.
                ' In a Mixed layout it therefore picks the side with the smaller limit. For
                ' example, upper 50 and lower 40 give Lower, so 40 is returned here. Equal limits
                ' give Upper. When the system lacks either HWM or non-HWM units, the position is
                ' Upper and the upper limit is used.
                GetCMN_Limit_H5 = PosUpper
            '下
            Case GlobalModule.OuPositions.Lower
                GetCMN_Limit_H5 = PosLower


            ' A none position, or any unknown one, makes the limit 0.
            Case Else
                GetCMN_Limit_H5 = 0
        End Select

        Return GetCMN_Limit_H5
    End Function

    ''' <summary>
    ''' 室内機間落差H5(共通)の室内機(凝縮器)配置(上下)を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCMN_H5_Position(Optional ByVal forcedH5 As Boolean = False) As GlobalModule.OuPositions
        ' Upper is the default result. It is returned when the region is not an HWM target or when
        ' no HWM exists.
        GetCMN_H5_Position = GlobalModule.OuPositions.Upper

        '対象の国による対象の室内機ユニットをカウント
        If IsHWMTargetRegion() = False Then Return GetCMN_H5_Position
        If _tubingSystem.IsExistHWM() = False Then Return GetCMN_H5_Position

        Dim OdUpper As Integer = 0
        Dim OdLower As Integer = 0

        ''機器接続位置(上下)に応じた制限値を取得する
        Dim PosUpper As Integer = 0
        Dim PosLower As Integer = 0

        Dim wLimitValue As FixedLimitValue = Nothing
        Dim buildKey As GlobalModule.FirstRegionKeys

        'Get the key to which the building currently belongs
        buildKey = GlobalModule.GetBuildRegionKey()
        ' The two saved H5 limits are used only for the Mixed comparison at the end. A missing key
        ' counts as 0.
        If buildKey = GlobalModule.FirstRegionKeys.China Then
            If forcedH5 Then
                wLimitValue = GetLimitValue(SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上)
                If (wLimitValue IsNot Nothing) Then PosUpper = Convert.ToInt32(wLimitValue.Limit1)
                wLimitValue = GetLimitValue(SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下)
                If (wLimitValue IsNot Nothing) Then PosLower = Convert.ToInt32(wLimitValue.Limit1)
            Else
                '機器接続位置(上下)に応じた制限値を取得する
                wLimitValue = GetLimitValue(SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上)
                If (wLimitValue IsNot Nothing) Then PosUpper = Convert.ToInt32(wLimitValue.Limit1)
                wLimitValue = GetLimitValue(SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下)
                If (wLimitValue IsNot Nothing) Then PosLower = Convert.ToInt32(wLimitValue.Limit1)
            End If
        Else
            '機器接続位置(上下)に応じた制限値を取得する
            wLimitValue = GetLimitValue(SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上)
            If (wLimitValue IsNot Nothing) Then PosUpper = Convert.ToInt32(wLimitValue.Limit1)
            wLimitValue = GetLimitValue(SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下)
            If (wLimitValue IsNot Nothing) Then PosLower = Convert.ToInt32(wLimitValue.Limit1)
        End If

        Dim existHotWaterNotHwm As Boolean
        Dim existHotWaterOnly As Boolean = False
        ' True when at least one indoor unit is not a hot water module.
        existHotWaterNotHwm = _tubingSystem.IndoorUnits.Where(Function(row As IndoorUnit)
                                                                  Return row.IsHotWaterModule = False
                                                              End Function).Count() > 0

        ' True when at least one indoor unit is a hot water module.
        existHotWaterOnly = _tubingSystem.IndoorUnits.Where(Function(row As IndoorUnit)
                                                                Return row.IsHotWaterModule = True
                                                            End Function).Count() > 0

        ' Unless the system holds both kinds of unit, the result is Upper, whatever the
        ' outdoor-unit position is.
        If existHotWaterNotHwm = False OrElse existHotWaterOnly = False Then
            Return GlobalModule.OuPositions.Upper
        End If

        '外調機の時のOU位置の設定方を修正
        Select Case _tubingSystem.OutdoorunitPosition(False)
            Case GlobalModule.OuPositions.Mixed
                ' The side with the smaller limit is chosen. For example, upper 50 and lower 40
                ' give Lower; on a tie, Upper is returned.
                If PosUpper > PosLower Then
                    Return GlobalModule.OuPositions.Lower
                Else
                    Return GlobalModule.OuPositions.Upper
                End If
            Case GlobalModule.OuPositions.Upper
                Return GlobalModule.OuPositions.Upper
            Case GlobalModule.OuPositions.Lower
                Return GlobalModule.OuPositions.Lower
            ' none is passed on, and GetCMN_Limit_H5 turns it into a limit of 0.
            Case Else
                Return GlobalModule.OuPositions.none
        End Select
    End Function


    Public Shared Function ToRoundDown(ByVal dValue As Double, ByVal iDigits As Integer) As Double
        ' Cuts dValue toward zero at iDigits decimal places: Floor for positive values, Ceiling
        ' for zero and negatives. For example, 3.456 with 2 digits becomes 345.6 after the shift,
        ' 345 after Floor, then 3.45. -3.456 becomes -345 after Ceiling, then -3.45. A negative
        ' iDigits works on whole digits: 1234.5 with -1 gives 1230.
        Dim Shift As Double = 10 ^ iDigits

        If dValue > 0 Then

            ToRoundDown = (Math.Floor((dValue * Shift))) / Shift

        Else

            ToRoundDown = (Math.Ceiling((dValue * Shift))) / Shift
        End If

    End Function


    ''' <summary>
    ''' 数値が2値の間か判定
    ''' </summary>
    ''' <param name="inspectionValue">検査値</param>
    ''' <param name="value1"></param>
    ''' <param name="value2"></param>
    ''' <returns>True:数値の間, False:それ以外</returns>
    ''' <remarks></remarks>
    Private Function IsBetween(ByVal inspectionValue As Decimal, ByVal value1 As Decimal, ByVal value2 As Decimal) As Boolean
        ' Tests an inclusive range whose bounds may come in either order. For example, 5 with
        ' bounds 10 and 0 is inside, and 10 itself is inside.
        Dim bln As Boolean = False
        Dim wMinVal As Decimal = 0
        Dim wMaxVal As Decimal = 0

        ' The bounds are sorted so that callers need not order them. When both bounds are equal,
        ' only that exact value passes.
        If value2 > value1 Then
            wMinVal = value1
            wMaxVal = value2
        Else
            wMinVal = value2
            wMaxVal = value1
        End If

        If inspectionValue >= wMinVal AndAlso inspectionValue <= wMaxVal Then
            bln = True
        End If

        If inspectionValue < wMinVal Or inspectionValue > wMaxVal Then
            bln = False
        End If

        Return bln
    End Function

    ''' <summary>
    ''' System Checkによる集計値を取得する
    ''' </summary>
    ''' <param name="sysChkKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetAggregateValue(ByVal sysChkKey As SystemCheckKeys) As Decimal

        ' The result is 0 when the key is not present in _results. Otherwise GetValueSystemCheck
        ' computes the item's Value for this key, and that Value is returned.
        Dim wRulstItem As New SystemCheckList.CheckItem
        GetAggregateValue = 0

        'SystemCheckによるエラー情報を1件取得する
        If _results.GetItemByItemKey(CType(sysChkKey, Integer), wRulstItem) = True Then

            'SystemCheckの算出値を取得(Value)
            GetValueSystemCheck(wRulstItem, sysChkKey)
            'SystemCheckの算出値を返却
            GetAggregateValue = wRulstItem.Value

        End If

    End Function

    ''' <summary>
    ''' SystemCheckにて取得した制限値を取得する
    ''' </summary>
    ''' <param name="sysChkKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLimitValue(ByVal sysChkKey As SystemCheckKeys) As FixedLimitValue

        ' Reads _results_SaveLimitItems, not _results, which is the collection
        ' GetValueSystemCheck_ForHWM removes items from. Nothing is returned for a missing key,
        ' and the callers above treat that as a limit of 0.
        Dim wRulstItem As New SystemCheckList.CheckItem
        GetLimitValue = Nothing

        'SystemCheckによるエラー情報を1件取得する
        If _results_SaveLimitItems.GetItemByItemKey(CType(sysChkKey, Integer), wRulstItem) = True Then

            'SystemCheckの算出値を返却
            GetLimitValue = wRulstItem.LimitItem

        End If

    End Function

    ''' <summary>
    ''' SystemCheckによる集計値を取得する(HWM)
    ''' </summary>
    ''' <param name="target">SystemCheckListCheckItem</param>
    ''' <returns>実施の有無 True:実行 False:制限値0を表示</returns>
    ''' <remarks></remarks>
    Private Function GetValueSystemCheck_ForHWM(ByRef target As SystemCheckList.CheckItem,
                                                itemKey As SystemCheckKeys) As Boolean
        ' True means a value was computed for this key. False is returned when there is no HWM,
        ' when the key is not handled, or when one of the empty cases below matches. Results are
        ' written into target.Value. For some keys, the inapplicable upper or lower variant is
        ' also removed from _results by its LimitItem.Order.
        Dim rtnExec As Boolean = False
        Dim orgSystemCheckkey As SystemCheckKeys

        '集計値に変換対象以外の値がある場合に0を表示
        If _tubingSystem.IsExistHWM() = False Then
            Return rtnExec
        End If

        orgSystemCheckkey = itemKey

        Select Case itemKey

#Region " 室内機間落差H2(凝縮器) "
            ' H2 is computed here only when the system category is the 3-pipe SHRM_Advance type.
            ' Every indoor unit counts, HWM included.
            Case SystemCheckKeys.Iu間落差_H2
                If _tubingSystem.SystemDivision IsNot Nothing Then
                    'カスタム3管加味

                    'HWMの計算が行われる時
                    If _tubingSystem.SystemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.SHRM_Advance_3pipe Then
                        rtnExec = True

                        '以下3管でHWMが存在する場合にも計算処理がおこなわれている
                        Dim maxElev As Decimal = -9999
                        ' The sentinels start beyond any expected elevation. calcFlg stays True
                        ' only when no unit was visited. That leaves target.Value alone instead of
                        ' writing -9999 - 9999 = -19998.
                        Dim minElev As Decimal = 9999
                        Dim calcFlg As Boolean = True
                        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                            calcFlg = False
                            Dim upperIuElev As Decimal = iu.Elevation
                            Dim lowerIuElev As Decimal = iu.Elevation
                            ' A connected PMV above its unit raises that unit's top, and one below
                            ' lowers its bottom. For example, a unit at 5 with a PMV at +2 reaches
                            ' 7, and a unit at -3 with a PMV at -1 reaches -4. The H2 value is
                            ' then 7 - (-4) = 11.
                            If iu.PMVConnect = True AndAlso iu.PMVElevation > 0 Then
                                upperIuElev = upperIuElev + iu.PMVElevation
                            End If
                            If iu.PMVConnect = True AndAlso iu.PMVElevation < 0 Then
                                lowerIuElev = lowerIuElev + iu.PMVElevation
                            End If
                            maxElev = Max(maxElev, upperIuElev)
                            minElev = Min(minElev, lowerIuElev)
                        Next

                        If calcFlg = False Then
                            'HWM計算したけど結果は過去通り
                            target.Value = maxElev - minElev
                        End If

                    End If
                End If


            '20200512 経路表記最適化（長さ）対応 Start --------------------------------------------------------------------
            Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上, SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下
                '20200512 経路表記最適化（長さ）対応 End ----------------------------------------------------------------------

                rtnExec = True

                '20200512 経路表記最適化（長さ）対応 Start --------------------------------------------------------------------
                'HWMを除く室内機の凝縮器の最大落差（上部）_結果 = (凝縮器の最上位値) - (凝縮器の最下位値)
                Dim maxElev As Decimal = -9999
                ' This is the same top-to-bottom spread as above, but hot water modules are
                ' skipped. If no non-HWM unit exists, calcFlg stays True and Value is not written.
                Dim minElev As Decimal = 9999
                Dim calcFlg As Boolean = True
                '20200512 経路表記最適化（長さ）対応 End ----------------------------------------------------------------------
                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    '20200512 経路表記最適化（長さ）対応 Start --------------------------------------------------------------------
                    'HWMを除く室内機の凝縮器の最大落差（上部）_結果 = (凝縮器の最上位値) - (凝縮器の最下位値)
                    If iu.IsHotWaterModule = False Then
                        calcFlg = False
                        Dim upperIuElev As Decimal = iu.Elevation
                        Dim lowerIuElev As Decimal = iu.Elevation
                        If iu.PMVConnect = True AndAlso iu.PMVElevation > 0 Then
                            upperIuElev = upperIuElev + iu.PMVElevation
                        End If
                        If iu.PMVConnect = True AndAlso iu.PMVElevation < 0 Then
                            lowerIuElev = lowerIuElev + iu.PMVElevation
                        End If
                        maxElev = Max(maxElev, upperIuElev)
                        minElev = Min(minElev, lowerIuElev)
                        '20200512 経路表記最適化（長さ）対応 End ----------------------------------------------------------------------
                    End If
                Next

                '20200512 経路表記最適化（長さ）対応 Start --------------------------------------------------------------------
                If calcFlg = False Then
                    'HWM計算したけど結果は過去通り
                    target.Value = maxElev - minElev
                End If

                Dim sys1 As SystemCheckKeys = SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上
                Dim sys2 As SystemCheckKeys = SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下

                ' Keeps only the variant that matches the outdoor-unit position. Upper removes the
                ' lower-key item, and Lower removes the upper-key item.
                If itemKey = orgSystemCheckkey Then
                    Select Case _tubingSystem.OutdoorunitPosition(False)
                        Case GlobalModule.OuPositions.Upper
                            If itemKey = sys2 Then
                                _results.Remove(target.LimitItem.Order)
                            End If
                        Case GlobalModule.OuPositions.Lower
                            If itemKey = sys1 Then
                                _results.Remove(target.LimitItem.Order)
                            End If
                        Case GlobalModule.OuPositions.Mixed
                            ' For a Mixed layout the system category decides the kept variant. The
                            ' listed categories keep the lower key and drop the upper one; every
                            ' other category keeps the upper key.
                            Select Case _tubingSystem.SystemDivision.SystemCategoryKey
                                Case GlobalModule.SystemTypeKeys.SHRM_Advance_2pipe _
                                    , GlobalModule.SystemTypeKeys.XCT_HeatPump _
                                    , GlobalModule.SystemTypeKeys.SMMS_u_SystemCategory _
                                    , GlobalModule.SystemTypeKeys.SMMS_u_Classic_SystemCategory _
                                    , GlobalModule.SystemTypeKeys.SHRM_u

                                    If itemKey = sys1 Then
                                        _results.Remove(target.LimitItem.Order)
                                    End If
                                Case Else
                                    If itemKey = sys2 Then
                                        _results.Remove(target.LimitItem.Order)
                                    End If
                            End Select
                    End Select
                End If
                '20200512 経路表記最適化（長さ）対応 End ----------------------------------------------------------------------

#End Region

            ' For each HWM, measures the distance to the PMV-adjusted top and bottom of every
            ' non-HWM unit, and keeps the largest distance. For example, an HWM at 2 and a unit at
            ' 10 with a PMV at +3 (top 13) give max(11, 8) = 11.
            Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上, _
                 SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下

                Dim sys1 As SystemCheckKeys = SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上
                Dim sys2 As SystemCheckKeys = SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下

                rtnExec = True

                '20200512 経路表記最適化（長さ）対応 Start --------------------------------------------------------------------
                '1.凝縮器の各HWMに対して、以下の値を算出し、室内機間落差H5 HWM_上部(max)_結果とする。
                '1.1.HWMを除く室内機の最大落差（上部）_結果とHWMの凝縮器による落差の絶対値
                '1.2.HWMを除く室内機の最大落差（下部）_結果とHWMの凝縮器による落差の絶対値
                '2.室内機間落差H5 HWM_上部_結果は室内機間落差H5 HWM_上部(max)_結果とする。

                Dim hwmIus As New List(Of IndoorUnit)

                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    If iu.IsHotWaterModule = True Then hwmIus.Add(iu)
                Next

                ' Starting at 0 means that a system with no HWM, or no non-HWM unit, yields 0.
                Dim maxH3_H5 As Decimal = 0
                For Each targetHwmIu As IndoorUnit In hwmIus
                    For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                        If iu.IsHotWaterModule = False Then
                            Dim upperIuElev As Decimal = iu.Elevation
                            Dim lowerIuElev As Decimal = iu.Elevation
                            If iu.PMVConnect = True AndAlso iu.PMVElevation > 0 Then
                                upperIuElev = upperIuElev + iu.PMVElevation
                            End If
                            If iu.PMVConnect = True AndAlso iu.PMVElevation < 0 Then
                                lowerIuElev = lowerIuElev + iu.PMVElevation
                            End If
                            Dim hClass As Decimal = Max(Abs(upperIuElev - targetHwmIu.Elevation), _
                                                        Abs(lowerIuElev - targetHwmIu.Elevation))
                            maxH3_H5 = Max(maxH3_H5, hClass)
                        End If
                    Next
                Next
                target.Value = maxH3_H5

                ' Upper drops the lower-key item, and Lower drops the upper-key item. Mixed always
                ' drops the lower-key item here, unlike H2, where the system category decides.
                If itemKey = orgSystemCheckkey Then
                    Select Case _tubingSystem.OutdoorunitPosition(False)
                        Case GlobalModule.OuPositions.Upper
                            If itemKey = sys2 Then
                                _results.Remove(target.LimitItem.Order)
                            End If
                        Case GlobalModule.OuPositions.Lower
                            If itemKey = sys1 Then
                                _results.Remove(target.LimitItem.Order)
                            End If
                        Case GlobalModule.OuPositions.Mixed
                            If itemKey = sys2 Then
                                _results.Remove(target.LimitItem.Order)
                            End If
                    End Select
                End If
                '20200512 経路表記最適化（長さ）対応 End ----------------------------------------------------------------------


            Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5
                ' The combined H5 key uses the same HWM-to-unit maximum as the upper and lower
                ' variants, but removes no item from _results.
                rtnExec = True

                '1.凝縮器の各HWMに対して、以下の値を算出し、室内機間落差H5 HWM_上部(max)_結果とする。
                '1.1.HWMを除く室内機の最大落差（上部）_結果とHWMの凝縮器による落差の絶対値
                '1.2.HWMを除く室内機の最大落差（下部）_結果とHWMの凝縮器による落差の絶対値
                '2.室内機間落差H5 HWM_上部_結果は室内機間落差H5 HWM_上部(max)_結果とする。

                Dim hwmIus As New List(Of IndoorUnit)

                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    If iu.IsHotWaterModule = True Then hwmIus.Add(iu)
                Next

                Dim maxH3_H5 As Decimal = 0
                For Each targetHwmIu As IndoorUnit In hwmIus
                    For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                        If iu.IsHotWaterModule = False Then
                            Dim upperIuElev As Decimal = iu.Elevation
                            Dim lowerIuElev As Decimal = iu.Elevation
                            If iu.PMVConnect = True AndAlso iu.PMVElevation > 0 Then
                                upperIuElev = upperIuElev + iu.PMVElevation
                            End If
                            If iu.PMVConnect = True AndAlso iu.PMVElevation < 0 Then
                                lowerIuElev = lowerIuElev + iu.PMVElevation
                            End If
                            Dim hClass As Decimal = Max(Abs(upperIuElev - targetHwmIu.Elevation), _
                                                        Abs(lowerIuElev - targetHwmIu.Elevation))
                            maxH3_H5 = Max(maxH3_H5, hClass)
                        End If
                    Next
                Next
                target.Value = maxH3_H5

                '20200707 試験項目復活(bugzil #677 The test items needs to be restored ,2.Devices Connection Limits.xlsx#6行目)


            Case SystemCheckKeys.HWM混在_HWM間落差, SystemCheckKeys.HWM間落差_SHRMu

                ' The HWM spread is the highest HWM elevation minus the lowest one. For example,
                ' HWMs at 3 and -2 give 5.
                rtnExec = True

                If _tubingSystem.GetHWMCount() > 1 Then 'bug3048 
                    Dim upperHwmElev As Decimal = -9999
                    Dim lowerHwmElev As Decimal = 9999
                    For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                        If iu.IsHotWaterModule = True Then
                            upperHwmElev = Max(upperHwmElev, iu.Elevation)
                            lowerHwmElev = Min(lowerHwmElev, iu.Elevation)
                        End If
                    Next

                    ' If no indoor unit is marked as HWM, the sentinels remain and Value is left
                    ' unchanged.
                    If upperHwmElev <> -9999 AndAlso lowerHwmElev <> 9999 Then 'TEST V 1## 04'
                        target.Value = upperHwmElev - lowerHwmElev
                    End If
                    'After setting the... there is no HWM , the measuring items should be erased.
                Else
                    ' With at most one HWM there is no spread to report, so the item is removed
                    ' from _results.
                    _results.Remove(target.LimitItem.Order)
                End If

                '試験データに従わない

#Region " 全体計算 室外機と室内機の高低差 "
#Region "  ALL外調"
            ' The keys in these regions have no computation here. rtnExec stays False, and target
            ' is left unchanged.
            Case SystemCheckKeys.ALL外調室内機間落差
#End Region
#End Region


#Region " 12HP使用時の機器間最大落差H2AA "
#Region "  SHRM用IU間落差_Ex制限値"
            Case SystemCheckKeys.SHRM用IU間落差_Ex制限値_OUより下1

            Case SystemCheckKeys.SHRM用IU間落差_Ex制限値_OUより下2

#End Region
#End Region

#Region " 液管総実長計算 "

            Case SystemCheckKeys.MiNi7用_液管総延実長_最大

            Case SystemCheckKeys.MiNi7用_液管総延実長_最小

#End Region
        End Select

        Return rtnExec

    End Function
    ''' <summary>
    ''' 室内機の最大台数を取得する
    ''' </summary>
    ''' <param name="value">出力パラメータ 室内機の最大台数</param>
    ''' <param name="fou"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMaxIndoorCount_ForHWM(ByRef value As Integer, ByVal fou As FixedOutdoorUnit) As Boolean
        ' Returns False and leaves value unchanged only when the region is not an HWM target.
        ' Every other path returns True.
        Dim rtnExec As Boolean = False


        If IsHWMTargetRegion() = False Then Return rtnExec

        ' With an HWM present, the count starts at the outdoor unit's MaxIndoorunits. Some
        ' categories then replace it from a table keyed by CapacityCode, and codes not in the
        ' table keep the MaxIndoorunits value.
        If _tubingSystem.IsExistHWM() = True Then
            rtnExec = True
            Dim systemCategoryKey As GlobalModule.SystemTypeKeys = fou.Division.SystemCategoryKey
            Select Case systemCategoryKey
                Case GlobalModule.SystemTypeKeys.SMMS_e
                    '黒本(日本)
                    value = fou.MaxIndoorunits
                    ' For example, code 12 gives 27, and any code from 30 to 54 gives 64. A code
                    ' such as 9 keeps MaxIndoorunits.
                    Select Case fou.CapacityCode

                        Case 8
                            value = 18
                        Case 10
                            value = 22
                        Case 12
                            value = 27
                        Case 14
                            value = 31
                        Case 16
                            value = 36
                        Case 18
                            value = 40
                        Case 20
                            value = 45
                        Case 22
                            value = 49
                        Case 24
                            value = 54
                        Case 26
                            value = 58
                        Case 28
                            value = 63
                        Case 30 To 54
                            value = 64
                    End Select

                Case GlobalModule.SystemTypeKeys.SHRM_e, _
                    GlobalModule.SystemTypeKeys.SHRM_Advance_3pipe, _
                    GlobalModule.SystemTypeKeys.SHRM_Advance_2pipe, _
                    GlobalModule.SystemTypeKeys.SMMS_u_SystemCategory, _
                    GlobalModule.SystemTypeKeys.SMMS_u_Classic_SystemCategory, _
                    GlobalModule.SystemTypeKeys.SHRM_u

                    value = fou.MaxIndoorunits
                    ' For this group, codes from 16 to 54 are capped at 32. Codes 8 to 14 follow
                    ' the same table as above.
                    Select Case fou.CapacityCode
                        Case 8
                            value = 18
                        Case 10
                            value = 22
                        Case 12
                            value = 27
                        Case 14
                            value = 31
                        Case 16 To 54
                            value = 32
                    End Select
                Case GlobalModule.SystemTypeKeys.MiNi_SMMS_e_08_10HP _
                     , GlobalModule.SystemTypeKeys.XCT_Mini2FAN_3ph
                    '20200512 経路表記最適化（長さ）対応 MiNi-SMMS-u-5HP対応 起案書Step3 2020/05/27 従来ロジックで実施する
                    value = fou.MaxIndoorunits
                    ' Only codes 8 and 10 are overridden, giving 12 and 16.
                    Select Case fou.CapacityCode
                        Case 8
                            value = 12
                        Case 10
                            value = 16
                    End Select

                '20200512 経路表記最適化（長さ）対応 bugzilla#5881 end -------------------------------------------------------------
                Case GlobalModule.SystemTypeKeys.Side_blow_VRF _
                    , GlobalModule.SystemTypeKeys.XCT_Mini1FAN
                    ' These categories always use MaxIndoorunits as it is.
                    value = fou.MaxIndoorunits
                '20200512 経路表記最適化（長さ）対応 bugzilla#5881 end -------------------------------------------------------------

                Case GlobalModule.SystemTypeKeys.SMMS_i
                    value = fou.MaxIndoorunits
                Case Else
                    value = fou.MaxIndoorunits
            End Select

        Else
            '15nov  japanese limit
            value = fou.MaxIndoorunits
            ' Without an HWM the count is the outdoor unit's MaxIndoorunits, and the call still
            ' reports True.
            rtnExec = True

        End If

        Return rtnExec

    End Function

#Region " HWM組込み時 凝縮器落差(Ex)対応 算出値取得 "

    ''' <summary>
    ''' 組込み型(HWM)がなかった場合の算出値
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetHWMCapacityRatioWithoutHWM() As Decimal

        ' Sums the CapacityCode of non-HWM indoor units that have a Master(False) entry, as a
        ' percentage of the outdoor CapacityCode. For example, 18 over 16 gives 112.5.
        Dim hwmLikeIuHpSum As Decimal = 0 '凝縮器(HWM含まない)合計

        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
            'HWMを除く
            If iu.Master(False) IsNot Nothing AndAlso iu.IsHotWaterModule = False Then
                hwmLikeIuHpSum += iu.Master(False).CapacityCode
            End If
        Next

        '室外機能力（合計馬力）
        Dim fou_HpCode As Decimal = _tubingSystem.OutdoorUnits.Typical.Master.CapacityCode

        ' When SetOutdoorUnit is present, its CapacityCode replaces the one from the typical
        ' outdoor master.
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
            fou_HpCode = _tubingSystem.SetOutdoorUnit.CapacityCode
        End If

        '算出値 室内機能力(凝縮器)に対する室外機能力として取得
        Dim rtnValue As Decimal = If(fou_HpCode <> 0, hwmLikeIuHpSum / fou_HpCode, 0) * 100

        ' The percentage is rounded to one decimal, with midpoints going away from zero. A zero
        ' outdoor code gives 0 rather than a division error.
        rtnValue = Math.Round(rtnValue, 1, MidpointRounding.AwayFromZero)

        Return rtnValue

    End Function

    ''' <summary>
    ''' 組込み型(HWM)がなかった場合の算出値(凝縮器対応)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 2020/10/30 採用

    ''' </history>
    Private Function GetHWMCapacityIndoorRatioWithoutHWM() As Decimal

        ' Returns the non-HWM share of all indoor CapacityCodes as a percentage. Units without a
        ' Master(False) entry are skipped in both sums.
        Dim hwmLikeIuHpSum As Decimal = 0 '凝縮器(HWM含まない)合計
        Dim iuHpSum As Decimal = 0

        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
            'HWMを除く
            If iu.Master(False) IsNot Nothing Then
                If iu.IsHotWaterModule = False Then
                    hwmLikeIuHpSum += iu.Master(False).CapacityCode
                End If
                ' Every unit with a master, HWM included, adds to the denominator. For example,
                ' non-HWM 12 and HWM 4 give 12 / 16 = 75.0, and 2 / 3 rounds to 66.7.
                iuHpSum += iu.Master(False).CapacityCode
            End If
        Next

        '算出値 室内機能力(凝縮器)に対する室外機能力として取得
        Dim rtnValue As Decimal = If(iuHpSum <> 0, hwmLikeIuHpSum / iuHpSum, 0) * 100

        ' With no capacity at all, iuHpSum is 0 and the result is 0.
        rtnValue = Math.Round(rtnValue, 1, MidpointRounding.AwayFromZero)

        Return rtnValue

    End Function

    ''' <summary>
    ''' HWM組込み時 凝縮器落差(Ex)対応 算出値取得：室外機配置(上下)を取得する
    ''' </summary>
    ''' <returns>室外機配置(上下)</returns>
    ''' <remarks></remarks>
    Private Function GetHWMOutdoorPosition_() As GlobalModule.OuPositions

        ' Passes Upper, Lower and Mixed through unchanged from OutdoorunitPosition(False). none,
        ' and any other value, give none.
        Dim rtnPos As GlobalModule.OuPositions = GlobalModule.OuPositions.none

        Select Case _tubingSystem.OutdoorunitPosition(False)
            Case GlobalModule.OuPositions.Upper
                'SHRM用IU間落差 Excelの、「上」
                rtnPos = GlobalModule.OuPositions.Upper
            Case GlobalModule.OuPositions.Lower
                'SHRM用IU間落差 Excelの、「下」
                rtnPos = GlobalModule.OuPositions.Lower
            Case GlobalModule.OuPositions.Mixed
                'SHRM用IU間落差 Excelの、「上下」
                '20200512 経路表記最適化（長さ）対応 bugzilla#5443対応 Start -------------------
                rtnPos = GlobalModule.OuPositions.Mixed
                '20200512 経路表記最適化（長さ）対応 bugzilla#5443対応 End ---------------------

            Case GlobalModule.OuPositions.none
            Case Else
                '処理なし
        End Select

        Return rtnPos
    End Function


#End Region
    ''' <summary>
    ''' HWM専用の機器接続限界確認用の試験項目を設定する 
    ''' </summary>
    ''' <returns>設定済みの試験項目</returns>
    ''' <remarks></remarks>
    Private Function GetHWMSystemCheckListCheckItem(ByVal prmName As String,
                                                    ByVal prmIdentifier As Object,
                                                    ByVal prmSystemTypeKey As GlobalModule.SystemTypeKeys,
                                                    ByVal prmLowerLimit As Integer,
                                                    ByVal prmUpperLimit As Integer) As SystemCheckList.CheckItem
        ' Builds a fresh CheckItem from the given name, type key, identifier and integer bounds.
        ' All other properties keep their default values.
        Return New SystemCheckList.CheckItem() With {.Name = prmName,
                                                     .SystemTypeKey = prmSystemTypeKey,
                                                     .Identifier = prmIdentifier,
                                                     .LowerLimit = prmLowerLimit,
                                                     .UpperLimit = prmUpperLimit
                                                    }
    End Function
    ''' <summary>
    ''' 機器接続限界確認の試験版チェック 
    ''' </summary>
    ''' <param name="inspectionItems">チェック済みの試験項目の配列</param>
    ''' <param name="systemCategoryKey">構築計算を行うシステムカテゴリー</param>
    ''' <param name="hmIdentifier">複合チェック</param>
    ''' <param name="inspectionValue">試験値</param>
    ''' <param name="systemCheckListCheckItem">照合した試験項目の参照を書き込む変数</param>
    ''' <returns></returns>
    ''' <remarks>機器接続限界のみ。 パフォーマンス的に大きな試験が必要な領域は各処理部で実装する。</remarks>
    Private Function ErrChk_HWM_Execution(ByVal inspectionItems As List(Of SystemCheckList.CheckItem),
                                          ByVal systemCategoryKey As Integer,
                                          ByVal hmIdentifier As Object,
                                          ByVal inspectionValue As Decimal,
                                          ByRef systemCheckListCheckItem As SystemCheckList.CheckItem) As Boolean
        ' An item matches only when its SystemTypeKey equals systemCategoryKey and its Identifier
        ' is the same object as hmIdentifier. The test uses Is, a reference comparison, so an
        ' equal but separately boxed value does not match.
        Dim rtn As Boolean = False
        Dim checkItemList As IEnumerable(Of SystemCheckList.CheckItem) = inspectionItems.Where(Function(checkItem)
                                                                                                   Return checkItem.SystemTypeKey = systemCategoryKey AndAlso checkItem.Identifier Is hmIdentifier
                                                                                               End Function)

        ' With no match, False is returned and systemCheckListCheckItem is left as the caller
        ' passed it.
        If checkItemList.Count() = 0 Then
            Return rtn
        End If

        ' The first match is used, and it is returned to the caller through the ByRef parameter.
        systemCheckListCheckItem = checkItemList.FirstOrDefault()
        ' Both bounds are inclusive. For example, with bounds 0 and 50, a value of 50 passes and
        ' 50.1 is an error.
        If (Not IsBetween(inspectionValue,
                         systemCheckListCheckItem.LowerLimit,
                         systemCheckListCheckItem.UpperLimit)) Then
            rtn = True
        End If

        ' The error flag is written on the matched item itself, so other holders of the same item
        ' see it too.
        systemCheckListCheckItem.IsError = rtn

        Return rtn

    End Function

End Class
