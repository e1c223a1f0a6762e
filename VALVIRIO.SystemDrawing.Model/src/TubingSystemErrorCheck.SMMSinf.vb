' Sets the allowed limit for each system check item of a tubing system and flags the item as an
' error when its measured value passes that limit, with one rule method per outdoor-unit series.
' Each rule method first hands the item to a shared hot-water-module check. It then reads two
' earlier results from _results, the farthest equivalent length after the first branch and the
' main pipe maximum real length, and looks up the master outdoor unit. A Select Case on the item
' key picks a limit from the item's LimitItem tiers, from the outdoor unit or from the tubing
' system. A shared tail compares Value against Limit and writes the item back into _results under
' its order key, so items whose results feed other rules have to be checked earlier.
Option Explicit On

Imports Common
Imports VALVIRIO.SystemDrawing.Model.GlobalModule.SourceNames

Partial Public Class TubingSystemErrorCheck

#Region "Property"
#End Region

#Region "個別ルール"

    ''' <summary>
    ''' Fills Limit, and sometimes Unit or IsGreater, on the ByRef item for the given key, then sets
    ''' IsError and stores the item back. When the shared hot-water-module check reports the key as
    ''' handled, the method returns at once and nothing below runs.
    ''' </summary>
    Private Sub SystemCheckByKey_SMMSinf_602(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)
        '共通箇所
        If SystemCheckByKey_SMMSu_ForHWM(target, itemKey) Then Return

        ' Both values stay 0 when _results holds no such item, and the tier comparisons below then
        ' fall into their first tier. Those items must be evaluated earlier for their real values
        ' to be used here.
        Dim firstLen As Decimal = 0
        Dim mainsize As Decimal = 0
        Dim item As SystemCheckList.CheckItem = Nothing
        If _results.GetItemByItemKey(SystemCheckKeys.第一分岐後の最遠相当長Li, item) Then
            firstLen = item.Value
        End If
        item = Nothing
        If _results.GetItemByItemKey(SystemCheckKeys.メイン配管最大実長, item) Then
            mainsize = item.Value
        End If

        ' Without a master outdoor unit no limit is set, and IsError and _results are left
        ' untouched.
        Dim ou As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster
        If ou Is Nothing Then Return

        Dim ouCpa As Decimal = ou.CapacityCode
        ' Becomes True as soon as any indoor unit has a PMV connected; it gates the PMV length
        ' checks below.
        Dim hasIuPMV As Boolean = False
        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
            If iu.PMVConnect Then
                hasIuPMV = True
                Exit For
            End If
        Next

        Dim existMixedDx As Boolean = _tubingSystem.IsMixedDxInterFace()

        Dim existMixedHmDx As Boolean = False
        Dim existMixedTCTCDx As Boolean = False
        ' Set only in a DX-selectable region with a mixed TCTC DX interface, and then only for the
        ' U-type DX kit case or TA zoning control. It switches several length and head rules to
        ' other LimitItem tiers or to fixed values.
        If SelectableDxRegion() AndAlso _tubingSystem.IsMixedTCTCDxInterFace() Then
            If _tubingSystem.isUtypeDxKit0to10() Then
                existMixedTCTCDx = True
            ElseIf _tubingSystem.ZoningTemperatureControl = ZoningTempControls.TA Then
                existMixedTCTCDx = True
            End If
        End If

        Select Case itemKey

            ' Only the unit label is set; the final comparison uses whatever limit the item
            ' already carries.
            Case SystemCheckKeys.Ou_台数
                target.Unit = "Unit"

            Case SystemCheckKeys.Iu_接続台数
                target.Limit = getMaxIndoorCount(False, Decimal.Zero)
                target.Unit = "Unit"

            ' These totals get no limit here, so the final comparison uses any limit already on
            ' the item and skips the check when that limit is zero.
            Case SystemCheckKeys.Ou_馬力合計,
                 SystemCheckKeys.Ou_冷房合計_kW,
                 SystemCheckKeys.Ou_暖房合計_kW,
                 SystemCheckKeys.Iu_冷房定格合計_kW,
                 SystemCheckKeys.Iu_冷房補正合計_kW,
                 SystemCheckKeys.Iu_暖房定格合計_kW,
                 SystemCheckKeys.Iu_暖房補正合計_kW,
                 SystemCheckKeys.Iu_容量コード合計,
                 SystemCheckKeys.Ou_容量コード合計

            Case SystemCheckKeys.室内外容量比

                ' The main pipe maximum real length read above is passed to GetCapacityRatioMax,
                ' so the upper ratio bound can depend on it.
                Dim ru As Decimal = mainsize

                '下限の下回り又は上限の超えをチェック
                Dim min As Double = _tubingSystem.GetCapacityRatioMin(Nothing)
                ' Below the minimum, the minimum becomes the limit with IsGreater, which turns the
                ' final test into Value < Limit. For example, a minimum of 0.5 and a Value of 0.4
                ' gives an error. Otherwise only the maximum is checked.
                If Convert.ToDouble(target.Value) < min Then
                    target.Limit = CType(min, Decimal)
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, ru)
                End If

            Case SystemCheckKeys.液管総延長_実長
                If existMixedHmDx Then
                    target.Limit = target.LimitItem.Limit3
                ElseIf existMixedTCTCDx Then
                    ' The U-type kit case uses a fixed 100 instead of a LimitItem tier.
                    If _tubingSystem.isUtypeDxKit0to10 Then
                        target.Limit = 100
                    Else
                        target.Limit = target.LimitItem.Limit3
                    End If
                Else
                    ' SetFlag on the master outdoor unit selects Limit2 rather than Limit1.
                    If ou.SetFlag = True Then
                        target.Limit = target.LimitItem.Limit2
                    Else
                        target.Limit = target.LimitItem.Limit1
                    End If
                End If

            Case SystemCheckKeys.最遠配管長_実長
                If existMixedHmDx Then
                    target.Limit = target.LimitItem.Limit2
                ElseIf existMixedTCTCDx Then
                    ' For the U-type kit case no limit is assigned here, which leaves the item's
                    ' existing Limit in place.
                    If Not _tubingSystem.isUtypeDxKit0to10 Then
                        target.Limit = target.LimitItem.Limit2
                    End If
                Else
                    ' Without a mixed DX interface, the limit comes from the outdoor unit model
                    ' rather than from LimitItem.
                    target.Limit = ou.MaxRealLength
                End If

            Case SystemCheckKeys.最遠配管長_相当長
                If existMixedHmDx Then
                    target.Limit = target.LimitItem.Limit2
                ElseIf existMixedTCTCDx Then
                    If _tubingSystem.isUtypeDxKit0to10 Then
                        target.Limit = 100
                    Else
                        target.Limit = target.LimitItem.Limit2
                    End If
                Else
                    target.Limit = ou.MaxEquivalentLength
                End If

            Case SystemCheckKeys.第一分岐後の最遠実長

            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                If existMixedHmDx Then
                    target.Limit = target.LimitItem.Limit3
                ElseIf existMixedTCTCDx Then
                    ' With a mixed TCTC interface, both tiers below Condi2 take Limit3, and the
                    ' U-type kit case assigns nothing.
                    If _tubingSystem.isUtypeDxKit0to10 Then
                    ElseIf firstLen < target.LimitItem.Condi1 Then
                        target.Limit = target.LimitItem.Limit3
                    ElseIf firstLen < target.LimitItem.Condi2 Then
                        target.Limit = target.LimitItem.Limit3
                    End If
                Else
                    ' Tiered by the value read from _results for this same key. With Condi1 10 and
                    ' Condi2 20, a firstLen of 15 takes Limit2, and 20 or more assigns nothing.
                    If firstLen < target.LimitItem.Condi1 Then
                        target.Limit = target.LimitItem.Limit1
                    ElseIf firstLen < target.LimitItem.Condi2 Then
                        target.Limit = target.LimitItem.Limit2
                    End If
                End If

            Case SystemCheckKeys.室外機間の最遠相当長LO
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.メイン配管最大実長
                ' Tiered by the outdoor unit's capacity code, and a Condi3 of zero switches off
                ' the third tier. With Condi1 10, Condi2 20, Condi3 30 and a code of 25, Limit3 is
                ' chosen; with Condi3 0 the same code assigns nothing.
                If ouCpa < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf ouCpa < target.LimitItem.Condi2 Then
                    target.Limit = target.LimitItem.Limit2
                ElseIf target.LimitItem.Condi3 <> Decimal.Zero AndAlso
                       ouCpa < target.LimitItem.Condi3 Then
                    target.Limit = target.LimitItem.Limit3
                End If

            Case SystemCheckKeys.メイン配管最大相当長
                ' Uses the same capacity-code tiers as the main pipe real-length rule above.
                If ouCpa < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf ouCpa < target.LimitItem.Condi2 Then
                    target.Limit = target.LimitItem.Limit2
                ElseIf target.LimitItem.Condi3 <> Decimal.Zero AndAlso
                       ouCpa < target.LimitItem.Condi3 Then
                    target.Limit = target.LimitItem.Limit3
                End If

            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                ' Mixed TCTC systems use Limit2 except for the U-type kit case, which assigns
                ' nothing; other systems use Limit1. The branch-to-branch rule below follows the
                ' same pattern.
                If existMixedHmDx Then
                    target.Limit = target.LimitItem.Limit2
                ElseIf existMixedTCTCDx Then
                    If _tubingSystem.isUtypeDxKit0to10 Then
                    Else
                        target.Limit = target.LimitItem.Limit2
                    End If
                Else
                    target.Limit = target.LimitItem.Limit1
                End If

            Case SystemCheckKeys.マルチポートFS_Iu最大実長,
                 SystemCheckKeys.FSユニットUシリーズ_Iu間の最大実長,
                 SystemCheckKeys.MFS_1台配下の総配管実長_4port,
                 SystemCheckKeys.MFS_1台配下の総配管実長_8_12port,
                 SystemCheckKeys.MFS_1portあたりの最小配管実長

            Case SystemCheckKeys.Ou_接続配管_最大相当長
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.分岐部間の最大相当長
                If existMixedHmDx Then
                    target.Limit = target.LimitItem.Limit2
                ElseIf existMixedTCTCDx Then
                    If _tubingSystem.isUtypeDxKit0to10 Then
                    Else
                        target.Limit = target.LimitItem.Limit2
                    End If
                Else
                    target.Limit = target.LimitItem.Limit1
                End If

            Case SystemCheckKeys.Ou_落差最大値, SystemCheckKeys.Ou_落差最小値

            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                ' A cooling capacity ratio of 1.05 or less is one of the five conditions required
                ' for the Limit1 tier.
                Dim isCOOL As Boolean = (_tubingSystem.CapacityRatio(CoolHeatKeys.冷房) <= 1.05)
                ' Below Condi1, Limit1 applies only when every condition holds: the cooling ratio
                ' is at most 1.05, the master unit has SetFlag, every PMV-connected unit is under
                ' 5.0 from its PMV, no unit of TypeEnum 0 or 2 has System above 2, and no unit has
                ' TypeEnum 3. Failing any of them gives Limit2. A main size at or above Condi1
                ' gives Limit3.
                If mainsize < target.LimitItem.Condi1 Then '100φ未満
                    Dim isSetOu As Boolean = ou.SetFlag
                    Dim isPmvShort As Boolean = False
                    Dim pmvUnits As IEnumerable(Of IndoorUnit) = _tubingSystem.IndoorUnits.Where(Function(iu) iu.PMVConnect)
                    Dim pmvCount As Integer = 0
                    Dim shortCount As Integer = 0
                    If pmvUnits IsNot Nothing Then
                        pmvCount = pmvUnits.Count
                        shortCount = pmvUnits.Where(Function(iu) iu.PMVtoIULength < 5.0).Count
                    End If
                    ' An empty PMV set leaves isPmvShort False, so a system without any PMV falls
                    ' to Limit2.
                    If pmvCount > 0 AndAlso pmvCount = shortCount Then
                        isPmvShort = True
                    End If
                    Dim noMultiSystem As Boolean = Not _tubingSystem.IndoorUnits.Where(Function(iu) (iu.MasterDivision.TypeEnum = 0 OrElse iu.MasterDivision.TypeEnum = 2) AndAlso iu.System > 2).Any
                    Dim noExcludedType As Boolean = True
                    Dim excludeTypes As New List(Of Integer)
                    excludeTypes.Add(3)
                    If excludeTypes.Any AndAlso _tubingSystem.IndoorUnits.Where(Function(iu) excludeTypes.Contains(iu.MasterDivision.TypeEnum)).Any Then
                        noExcludedType = False
                    End If
                    If isCOOL AndAlso isSetOu AndAlso isPmvShort AndAlso noMultiSystem AndAlso noExcludedType Then
                        target.Limit = target.LimitItem.Limit1
                    Else 'OK
                        target.Limit = target.LimitItem.Limit2
                    End If
                Else
                    target.Limit = target.LimitItem.Limit3
                End If

            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                If existMixedHmDx Then
                    target.Limit = target.LimitItem.Limit4
                ElseIf existMixedTCTCDx Then
                    ' The U-type kit case uses a fixed 40; otherwise only a firstLen below Condi2
                    ' sets Limit4.
                    If _tubingSystem.isUtypeDxKit0to10 Then
                        target.Limit = 40
                    ElseIf firstLen < target.LimitItem.Condi1 Then
                        target.Limit = target.LimitItem.Limit4
                    ElseIf firstLen < target.LimitItem.Condi2 Then
                        target.Limit = target.LimitItem.Limit4
                    End If
                Else
                    '【最小落差が光ユニットに接続する外調機の最も近い親２分岐（第一分岐、第二分岐）から最下流の分岐に至るまでの最も近い第一分岐管までの配管延長 】
                    If _tubingSystem.isSMMSu_MainPipeSizeUp(True) Then
                        target.Limit = target.LimitItem.Limit1
                    Else
                        If mainsize < target.LimitItem.Condi1 Then
                            target.Limit = target.LimitItem.Limit2
                        Else
                            target.Limit = target.LimitItem.Limit3
                        End If
                    End If
                End If

            Case SystemCheckKeys.Ou_Iu間落差_H1

            Case SystemCheckKeys.Iu間落差_H2  '条件:'[ALL室外機の上に室内機がある]も必要

                Dim ouWH As Boolean = False
                Dim hasTypeHW As Boolean = False

                ' ouWH is true when the aggregated capacity ratio is above 105. hasTypeHW is true
                ' only when IsExistIduType reports no HotWaterModule unit, and only then is a
                ' limit set: Limit2 above 105, Limit1 otherwise.
                ouWH = Convert.ToDouble(GetAggregateValue(SystemCheckKeys.室内外容量比)) > 105D
                hasTypeHW = Not IsExistIduType(IndoorunitTypes.HotWaterModule)

                Dim ouPos As OuPositions = _tubingSystem.OutdoorunitPosition
                If hasTypeHW Then
                    If ouWH Then
                        target.Limit = target.LimitItem.Limit2
                    Else
                        target.Limit = target.LimitItem.Limit1
                    End If
                End If

            Case SystemCheckKeys.Ou間落差_H3
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4

            Case SystemCheckKeys.限界濃度
                ' The limit density comes from the document properties, looked up by this system's
                ' refrigerant type.
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)

            Case SystemCheckKeys.追加冷媒量

            Case SystemCheckKeys.冷媒量合計
                ' The total refrigerant limit is the master outdoor unit's own value.
                target.Limit = ou.LimitRefregarant '詳細はRefregerantQuantity

            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート,
                 SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート

            Case SystemCheckKeys.PMV_Iu最大実長
                If hasIuPMV Then
                    ' Applied only when a PMV is connected; the raw Limit1 first passes through
                    ' GetValueWithRule.
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                End If

            Case SystemCheckKeys.PMV_Iu最小実長
                If hasIuPMV Then
                    ' IsGreater makes the limit a minimum, so a length shorter than it is an
                    ' error.
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If

            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1,
                 SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e,
                 SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1,
                 SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e

            Case SystemCheckKeys.Iu_PMV間最大落差

            Case SystemCheckKeys.FSユニットグループ最大相当長
            Case SystemCheckKeys.Iu容量総和に対するWithDXCoil機容量合計の割合

            Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上,
                 SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下,
                 SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上,
                 SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下,
                 SystemCheckKeys.HWM混在_HWM間落差

            Case SystemCheckKeys.ALL外調室内機間落差
                ' In a mixed fresh-air system, any ordinary fresh-air unit selects Limit2 ahead of
                ' the U-type count. When neither count is above zero, nothing is assigned.
                If _tubingSystem.IsMixedFreshAirIndoorUnit Then
                    Dim MixedFreshCnt As Integer = _tubingSystem.MixedFreshAirIndoorUnitCount
                    Dim MixedFreshCnt_Utype As Integer = _tubingSystem.MixedFreshAirIndoorUnitCount_Utype
                    If MixedFreshCnt > 0 Then
                        target.Limit = target.LimitItem.Limit2
                    ElseIf MixedFreshCnt_Utype > 0 Then
                        target.Limit = target.LimitItem.Limit1
                    End If
                End If

        End Select

        ' A zero limit means no check, and IsError keeps its earlier value. IsLimitMinus negates
        ' the limit and flags values below it: a Limit of 40 and a Value of -45 compare against
        ' -40 and give an error. IsGreater treats Limit as a minimum; otherwise it is a maximum,
        ' so a Limit of 50 and a Value of 60 is an error.
        If target.Limit <> Decimal.Zero Then
            Dim v As Decimal = target.Limit
            If target.IsLimitMinus Then
                v = v * Decimal.MinusOne

                target.IsError = (target.Value < v)
            ElseIf target.IsGreater Then
                target.IsError = (target.Value < v)
            Else
                target.IsError = (target.Value > v)
            End If

        End If
        ' The item is written back only under an order key already present in _results; unknown
        ' orders are not added.
        If _results.ContainsKey(target.LimitItem.Order) = True Then
            _results(target.LimitItem.Order) = target
        End If

    End Sub


    ''' <summary>
    ''' Same flow as SystemCheckByKey_SMMSinf_602 with its own limits. When the shared
    ''' hot-water-module check handles the key, only the three head-difference keys go on, and every
    ''' other handled key returns at once.
    ''' </summary>
    Private Sub SystemCheckByKey_SHRM_Advance_3pipe_804(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)
        '共通箇所
        If SystemCheckByKey_SHRMe_ForHWM(target, itemKey) Then
            Select Case itemKey
                Case SystemCheckKeys.Iu間落差_H2,
                     SystemCheckKeys.HWM混在_HWM間落差,
                     SystemCheckKeys.HWM混在_HWM_室内機間落差H5
                Case Else
                    Return
            End Select
            ' Clearing Limit drops whatever the shared check set, so the head-difference rules
            ' below set the limit afresh.
            target.Limit = Decimal.Zero
        End If

        ' Both values default to 0 when the items are absent from _results, as in the method
        ' above.
        Dim firstLen As Decimal = 0
        Dim mainsize As Decimal = 0
        Dim item As SystemCheckList.CheckItem = Nothing
        If _results.GetItemByItemKey(SystemCheckKeys.第一分岐後の最遠相当長Li, item) Then
            firstLen = item.Value
        End If
        item = Nothing
        If _results.GetItemByItemKey(SystemCheckKeys.メイン配管最大実長, item) Then
            mainsize = item.Value
        End If

        Dim ou As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster
        If ou Is Nothing Then Return

        Dim ouCpa As Decimal = ou.CapacityCode
        Dim hasIuPMV As Boolean = False
        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
            If iu.PMVConnect Then
                hasIuPMV = True
                Exit For
            End If
        Next

        Select Case itemKey

            Case SystemCheckKeys.Ou_台数
                target.Unit = "Unit"

            Case SystemCheckKeys.Iu_接続台数
                target.Limit = getMaxIndoorCount(False, Decimal.Zero)
                target.Unit = "Unit"

            Case SystemCheckKeys.室内外容量比

                Dim ru As Decimal = mainsize

                '下限の下回り又は上限の超えをチェック
                Dim min As Double = _tubingSystem.GetCapacityRatioMin(Nothing)
                If Convert.ToDouble(target.Value) < min Then
                    target.Limit = CType(min, Decimal)
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, ru)
                End If

            Case SystemCheckKeys.液管総延長_実長
                ' With SetFlag on the master outdoor unit no limit is assigned, which leaves the
                ' item's existing Limit; otherwise Limit1 is used.
                If ou.SetFlag = True Then
                Else
                    target.Limit = target.LimitItem.Limit1
                End If

            Case SystemCheckKeys.最遠配管長_実長
                target.Limit = ou.MaxRealLength

            Case SystemCheckKeys.最遠配管長_相当長
                target.Limit = ou.MaxEquivalentLength

            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                ' Same firstLen tiers as above: below Condi1 gives Limit1, below Condi2 gives
                ' Limit2, and otherwise nothing is assigned.
                If firstLen < target.LimitItem.Condi1 Then
                    target.Limit = target.LimitItem.Limit1
                ElseIf firstLen < target.LimitItem.Condi2 Then
                    target.Limit = target.LimitItem.Limit2
                End If

            Case SystemCheckKeys.室外機間の最遠相当長LO
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.メイン配管最大実長
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.メイン配管最大相当長
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.マルチポートFS_Iu最大実長
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.FSユニットUシリーズ_Iu間の最大実長
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.MFS_1台配下の総配管実長_4port
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.MFS_1台配下の総配管実長_8_12port
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.MFS_1portあたりの最小配管実長
                target.Limit = target.LimitItem.Limit1
                ' IsGreater turns this limit into a minimum length per port.
                target.IsGreater = True
            Case SystemCheckKeys.Ou_接続配管_最大相当長
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.分岐部間の最大相当長
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                ' A main pipe size-up takes Limit1; otherwise a mainsize below Condi1 gives
                ' Limit2, else Limit3.
                If _tubingSystem.isSMMSu_MainPipeSizeUp(True) Then
                    target.Limit = target.LimitItem.Limit1
                Else
                    If mainsize < target.LimitItem.Condi1 Then
                        target.Limit = target.LimitItem.Limit2
                    Else
                        target.Limit = target.LimitItem.Limit3
                    End If
                End If

            Case SystemCheckKeys.Iu間落差_H2  '条件:'[ALL室外機の上に室内機がある]も必要
                ' Limit1 is the default. With the outdoor unit at Top or CenterTop, a
                ' hot-water-module region that has a module picks Limit4 when either pipe
                ' size-down flag is set and Limit3 otherwise. All other systems at those positions
                ' take Limit2.
                target.Limit = target.LimitItem.Limit1

                Dim ouPos As OuPositions = _tubingSystem.OutdoorunitPosition
                Select Case ouPos
                    Case OuPositions.Top, OuPositions.CenterTop
                        '1010：アップ時ON 0113:ダウン時ON
                        If IsHWMTargetRegion() AndAlso _tubingSystem.IsExistHWM Then
                            If _tubingSystem.PipeSizedownSMMSu OrElse _tubingSystem.PipeSizeDownR32JP Then
                                target.Limit = target.LimitItem.Limit4
                            Else
                                target.Limit = target.LimitItem.Limit3
                            End If
                        Else
                            target.Limit = target.LimitItem.Limit2
                        End If
                    Case Else
                        target.Limit = target.LimitItem.Limit1
                End Select

            Case SystemCheckKeys.Ou間落差_H3
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.マルチFS後の室内間落差H5
                ' A limit is set only when some flow selector's master is a multi type; with none,
                ' no limit is assigned.
                Dim hasMulti As Boolean = False
                For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                    If fs.Master IsNot Nothing AndAlso
                        fs.Master.IsMulti = True Then
                        hasMulti = True
                        Exit For
                    End If
                Next

                If hasMulti Then
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.シングルFS4シリーズ後の室内間落差H6
                ' Needs a single, non-multi flow selector marked as long pipe with more than one
                ' indoor unit connected below it. GetBottomConnectedIndoorUnits runs once per
                ' selector until one matches.
                Dim hasSingleFS As Boolean = False
                For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                    If fs.Master IsNot Nothing AndAlso
                        fs.Master.IsMulti = False AndAlso
                        fs.IsLongPipe AndAlso
                        _tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing).Count > 1 Then
                        hasSingleFS = True
                        Exit For
                    End If
                Next

                If hasSingleFS Then
                    target.Limit = target.LimitItem.Limit1
                End If

            Case SystemCheckKeys.限界濃度
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType)

            Case SystemCheckKeys.冷媒量合計
                ' The limit is the smaller of the outdoor unit's own limit and 15.96 per indoor
                ' unit, and it is further capped at 59.86 under either EN378 flag. An outdoor
                ' limit of 100 with 5 indoor units gives 79.8, which then becomes 59.86.
                target.Limit = Math.Min(CDbl(ou.LimitRefregarant), 15.96 * _tubingSystem.IndoorUnits.Count)
                If _tubingSystem.LegislCompEN378 OrElse _tubingSystem.LegislCompEN378_Tox Then
                    target.Limit = Math.Min(CDbl(target.Limit), 59.86)
                End If

            Case SystemCheckKeys.PMV_Iu最大実長
                If hasIuPMV Then
                    target.Limit = target.LimitItem.Limit1
                End If

            Case SystemCheckKeys.PMV_Iu最小実長
                If hasIuPMV Then
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If

            Case SystemCheckKeys.HWM混在_HWM間落差,
                 SystemCheckKeys.HWM混在_HWM_室内機間落差H5
                ' Same position rule as the H2 check but without the region test: Top or CenterTop
                ' picks Limit3 when a pipe size-down flag is set and Limit2 otherwise, and other
                ' positions use Limit1.
                target.Limit = target.LimitItem.Limit1

                Dim ouPos As OuPositions = _tubingSystem.OutdoorunitPosition
                Select Case ouPos
                    Case OuPositions.Top, OuPositions.CenterTop
                        '1010：アップ時ON 0113:ダウン時ON
                        If _tubingSystem.PipeSizedownSMMSu OrElse _tubingSystem.PipeSizeDownR32JP Then
                            target.Limit = target.LimitItem.Limit3
                        Else
                            target.Limit = target.LimitItem.Limit2
                        End If
                    Case Else
                        target.Limit = target.LimitItem.Limit1
                End Select

            Case SystemCheckKeys.マルチFSユニットUシリーズ_分岐後総配管実長_4ポート
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.マルチFSユニットUシリーズ_分岐後総配管実長_8ポート
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.マルチFSユニットUシリーズ_分岐後総配管実長_12ポート
                target.Limit = target.LimitItem.Limit1

            Case SystemCheckKeys.ALL外調室内機間落差
                target.Limit = target.LimitItem.Limit1

        End Select

        ' Same Value-against-Limit comparison as in the method above, with zero meaning no check.
        If target.Limit <> Decimal.Zero Then
            Dim v As Decimal = target.Limit
            If target.IsLimitMinus Then
                v = v * Decimal.MinusOne

                target.IsError = (target.Value < v)
            ElseIf target.IsGreater Then
                target.IsError = (target.Value < v)
            Else
                target.IsError = (target.Value > v)
            End If

        End If
        ' The item is written back only under an order key that already exists in _results.
        If _results.ContainsKey(target.LimitItem.Order) = True Then
            _results(target.LimitItem.Order) = target
        End If
    End Sub

#End Region

End Class
