' Sets the limit for one system check item and decides whether that item is an error, with one
' routine for each outdoor-unit series: side-blow, all-outside-air, and two 501 variants. Each
' routine reads state shared across the partial class (_results, _tubingSystem and
' _refrigerantType). It derives a few facts about the system, such as whether any indoor unit has
' PMVConnect set, then picks a limit for the given SystemCheckKeys value. That limit comes from
' the item's LimitItem, an outdoor master or the document properties. After the Select Case, each
' routine applies the same comparison to fill IsError and writes the item back into _results under
' its LimitItem.Order. The side-blow and China routines first offer the item to a ForHWM handler
' and stop at once if it returns True.
Option Strict On
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Imports VALVIRIO.SystemDrawing.Model.LimitItem
Imports VALVIRIO.SystemDrawing.Model.TubingSystemErrorCheck
Imports VALVIRIO.SystemDrawing.Model.DisplayStringData

Partial Public Class TubingSystemErrorCheck

    ''' <summary>
    ''' Checks one item for a side-blow system. Because target is ByRef, the Limit, Unit, IsGreater
    ''' and IsError values written here reach the caller as well as _results. The length keys use
    ''' LimitItem.Limit2 when any indoor unit has PMVConnect set, and otherwise use Limit1 or the
    ''' outdoor master's maximum.
    ''' </summary>
    Private Sub SystemCheckByKey_Side_blow_VRF406(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)


        ' When the ForHWM handler returns True, this routine returns straight away, so none of the
        ' limit selection, IsError evaluation or write-back to _results below runs for that key.
        If SystemCheckByKey_SideBlow_ForHWM(target, itemKey) = True Then
            Return
        End If

        ' Stays zero unless _results already holds an Ou_容量コード合計 item. That sum is what
        ' GetCapacityRatioMax receives, so the ratio maximum reflects only a capacity-sum result
        ' stored before this call.
        Dim Iu_HP_Sum As Decimal = Decimal.Zero
        Dim ouTypeitem As SystemCheckList.CheckItem
        ouTypeitem = New SystemCheckList.CheckItem()
        Dim ouTypeCapacityitem As SystemCheckList.CheckItem
        ouTypeCapacityitem = New SystemCheckList.CheckItem()

        If _results.GetItemByItemKey(SystemCheckKeys.Ou_種類, ouTypeitem) = True Then
        End If
        If _results.GetItemByItemKey(SystemCheckKeys.Ou_容量コード合計, ouTypeCapacityitem) = True Then
            Iu_HP_Sum = ouTypeCapacityitem.Value
        End If

        Dim firstOuMaster = _tubingSystem.OutdoorUnits.First.Master
        Dim ouCapacityCode As Integer = CInt(firstOuMaster.CapacityCode)
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
            ouCapacityCode = CInt(_tubingSystem.SetOutdoorUnit.CapacityCode)
        End If
        ' Becomes True at the first indoor unit with PMVConnect set. With no indoor units, or none
        ' connected, it stays False, and the branches below then take the stricter Limit1 or
        ' master values.
        Dim IsPMV As Boolean = False
        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
            If iu.PMVConnect = True Then
                IsPMV = True
                Exit For
            End If
        Next

        ' Only the first matching Case runs. A key with no Case, or with an empty Case such as
        ' Ou_台数, keeps the Limit it arrived with, and a zero limit skips the error evaluation
        ' entirely.
        Select Case itemKey
            Case SystemCheckKeys.Iu_接続台数 'IUの台数
                ' A count above the maximum from getMaxIndoorCount is an error under the default
                ' comparison. For example, 9 connected units against a limit of 8 sets IsError,
                ' while exactly 8 does not.
                target.Limit = CDec(getMaxIndoorCount(False, Decimal.Zero))
                target.Unit = "Unit"

            Case SystemCheckKeys.室内外容量比
                ' One Limit field serves both sides of the ratio check. Below the minimum, the
                ' minimum becomes the limit and IsGreater makes the comparison error on values
                ' below it, so IsError is certain to be True. Otherwise the maximum is used as an
                ' upper bound. Example: a minimum of 0.5 and a value of 0.45 give Limit 0.5 and an
                ' error, while a value of 1.2 against a maximum of 1.3 passes.
                Dim capacityRatioMin As Double = CDbl(_tubingSystem.GetCapacityRatioMin(Nothing, False))
                If CDbl(target.Value) < capacityRatioMin Then
                    target.Limit = CDec(capacityRatioMin)
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, CDec(Iu_HP_Sum), False)
                End If

            Case SystemCheckKeys.液管総延長_実長
                ' This IsPMV switch repeats for the following length keys. The total liquid length
                ' reads both choices from LimitItem, not from the outdoor master.
                If IsPMV = False Then
                    target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き
                Else
                    target.Limit = target.LimitItem.Limit2 '緩和条件リミットを上書き
                End If

            Case SystemCheckKeys.最遠配管長_実長
                If IsPMV = False Then
                    ' Without PMV, the first master's MaxRealLength is overwritten by
                    ' SetOutdoorUnit's value whenever a set unit exists, so a selected set unit
                    ' takes precedence.
                    target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxRealLength '厳しい条件リミットを上書き
                    If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2 '緩和条件リミットを上書き
                End If

            Case SystemCheckKeys.最遠配管長_相当長
                If IsPMV = False Then
                    ' Uses the same precedence as the real-length check, applied to
                    ' MaxEquivalentLength.
                    target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxEquivalentLength '厳しい条件リミットを上書き
                    If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2 '緩和条件リミットを上書き
                End If

            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                If IsPMV = False Then
                    target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き
                Else
                    target.Limit = target.LimitItem.Limit2 '緩和条件リミットを上書き
                End If

            Case SystemCheckKeys.メイン配管最大相当長
                If IsPMV = False Then
                    target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き
                Else
                    target.Limit = target.LimitItem.Limit2 '緩和条件リミットを上書き
                End If

            ' This key and the next three drop and height keys ignore IsPMV and take Limit1 in
            ' every case.
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き

            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き

            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き

            Case SystemCheckKeys.Iu間落差_H2
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き

            Case SystemCheckKeys.限界濃度
                ' The concentration limit is read from the document properties for the current
                ' _refrigerantType, not from any unit master.
                target.Limit = CDec(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType))

            Case SystemCheckKeys.冷媒量合計
                ' Uses the first master's LimitRefregarant, replaced by SetOutdoorUnit's value
                ' when one is set.
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.LimitRefregarant
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
                End If

            Case SystemCheckKeys.PMV_Iu最大実長
                ' When no indoor unit has PMVConnect set, the PMV length keys get no limit here,
                ' so they are only evaluated if the item already carried a nonzero Limit.
                If IsPMV = True Then
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.PMV_Iu最小実長
                If IsPMV = True Then
                    ' The minimum length passes through GetValueWithRule, and IsGreater turns it
                    ' into a lower bound, so shorter values are errors.
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If

            Case SystemCheckKeys.Ou_台数


        End Select

        ' A zero Limit leaves IsError untouched. IsLimitMinus is tested before IsGreater: it
        ' negates the limit and flags values below it, so Limit 40 becomes -40 and a value of -45
        ' is an error. IsGreater flags values below the limit, and otherwise values above it are
        ' errors. A value equal to the limit is never an error.
        If target.Limit <> 0 Then
            Dim lim As Decimal = target.Limit
            If target.IsLimitMinus = True Then
                lim *= -1
                target.IsError = (target.Value < lim)
            ElseIf target.IsGreater = True Then
                target.IsError = (target.Value < lim)
            Else
                target.IsError = (target.Value > lim)
            End If
        End If

        ' The item is written back only when _results already has an entry under LimitItem.Order;
        ' no new entry is added.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results.Item(target.LimitItem.Order) = target
        End If

    End Sub

    ''' <summary>
    ''' All-outside-air variant, with no ForHWM pre-check and no PMV switch. Several keys pick
    ''' Limit2 for the CoolOnly and CoolOnly_with_HighEfficiency unit types and Limit1 for every
    ''' other unit type.
    ''' </summary>
    Private Sub SystemCheckByKey_SMMS_e_All_Outside_Air_103(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)

        ' Zero unless an Ou_容量コード合計 item is already stored in _results; it feeds
        ' GetCapacityRatioMax for the ratio check.
        Dim Iu_HP_Sum As Decimal = Decimal.Zero
        Dim ouTypeitem As SystemCheckList.CheckItem
        ouTypeitem = New SystemCheckList.CheckItem()
        Dim ouTypeCapacityitem As SystemCheckList.CheckItem
        ouTypeCapacityitem = New SystemCheckList.CheckItem()

        If _results.GetItemByItemKey(SystemCheckKeys.Ou_種類, ouTypeitem) = True Then
        End If
        If _results.GetItemByItemKey(SystemCheckKeys.Ou_容量コード合計, ouTypeCapacityitem) = True Then
            Iu_HP_Sum = ouTypeCapacityitem.Value
        End If

        Dim firstOuMaster = _tubingSystem.OutdoorUnits.First.Master
        Dim ouCapacityCode As Integer = CInt(firstOuMaster.CapacityCode)
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
            ouCapacityCode = CInt(_tubingSystem.SetOutdoorUnit.CapacityCode)
        End If


        Select Case itemKey
            ' The outdoor-unit count only gets its unit label here; no limit is set for it.
            Case SystemCheckKeys.Ou_台数
                target.Unit = "Unit"
            Case SystemCheckKeys.Iu_接続台数 'IUの台数
                target.Limit = CDec(getMaxIndoorCount(False, Decimal.Zero))
                target.Unit = "Unit"

            ' These capacity and horsepower totals share one empty Case, so this routine gives
            ' them no limit.
            Case SystemCheckKeys.Ou_馬力合計, SystemCheckKeys.Ou_冷房合計_kW, SystemCheckKeys.Ou_暖房合計_kW,
                 SystemCheckKeys.Iu_冷房定格合計_kW, SystemCheckKeys.Iu_冷房補正合計_kW, SystemCheckKeys.Iu_暖房定格合計_kW, SystemCheckKeys.Iu_暖房補正合計_kW,
                 SystemCheckKeys.Iu_容量コード合計, SystemCheckKeys.Ou_容量コード合計

            Case SystemCheckKeys.室内外容量比
                ' Same two-sided ratio check as the side-blow routine: below the minimum it
                ' becomes a certain lower-bound error, and otherwise the maximum is the upper
                ' bound.
                Dim capacityRatioMin As Double = CDbl(_tubingSystem.GetCapacityRatioMin(Nothing, False))
                If CDbl(target.Value) < capacityRatioMin Then
                    target.Limit = CDec(capacityRatioMin)
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, CDec(Iu_HP_Sum), False)
                End If

            Case SystemCheckKeys.液管総延長_実長
                ' Unlike the PMV-aware routines, the total liquid length here takes Limit1 with no
                ' alternative.
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き

            Case SystemCheckKeys.最遠配管長_実長
                ' The first master's MaxRealLength applies unless SetOutdoorUnit is set, in which
                ' case its value wins.
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxRealLength '厳しい条件リミットを上書き
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
                End If

            Case SystemCheckKeys.最遠配管長_相当長
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxEquivalentLength '厳しい条件リミットを上書き
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength
                End If

            ' This key and the other empty Cases below keep whatever limit the item already had.
            ' Those include 室外機間の最遠相当長LO, the Ou drop keys, Ou_Iu間落差_H1, 追加冷媒量 and several ALL外調機用
            ' keys.
            Case SystemCheckKeys.第一分岐後の最遠実長


            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                ' The CoolOnly and CoolOnly_with_HighEfficiency unit types take Limit2; every
                ' other unit type takes Limit1.
                If _tubingSystem.UnitType = UnitTypeKeys.CoolOnly OrElse _tubingSystem.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き
                End If

            Case SystemCheckKeys.室外機間の最遠相当長LO

            Case SystemCheckKeys.メイン配管最大実長
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き

            Case SystemCheckKeys.メイン配管最大相当長
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き

            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き

            Case SystemCheckKeys.分岐部間の最大相当長
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き

            Case SystemCheckKeys.Ou_落差最大値, SystemCheckKeys.Ou_落差最小値

            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                ' The indoor drops above and below the outdoor unit use the same unit-type switch.
                If _tubingSystem.UnitType = UnitTypeKeys.CoolOnly OrElse _tubingSystem.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                If _tubingSystem.UnitType = UnitTypeKeys.CoolOnly OrElse _tubingSystem.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
                    target.Limit = target.LimitItem.Limit2
                Else
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.Ou_Iu間落差_H1

            Case SystemCheckKeys.Iu間落差_H2
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き

            Case SystemCheckKeys.限界濃度
                target.Limit = CDec(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType))
            ' 追加冷媒量 is an empty Case of its own, so only 冷媒量合計 on the next line receives the
            ' refrigerant limit.
            Case SystemCheckKeys.追加冷媒量
            Case SystemCheckKeys.冷媒量合計
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.LimitRefregarant
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
                End If
            Case SystemCheckKeys.全外調用_Iu落差最大値, SystemCheckKeys.全外調用_Iu落差最小値, SystemCheckKeys.全外調用_Iu最小実長, SystemCheckKeys.全外調用_Iu最大実長
            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き
            Case SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e
            Case SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1
                ' The minimum main-pipe length is checked only when the document's
                ' IsPipingRuleChecked is True, and then as a lower bound through IsGreater. With
                ' the rule off, the limit is forced to zero, so the evaluation below is skipped
                ' and IsError keeps its incoming value.
                If _tubingSystem.OwnerCollection.Document.IsPipingRuleChecked = True Then
                    If _tubingSystem.UnitType = UnitTypeKeys.CoolOnly OrElse _tubingSystem.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
                        target.Limit = target.LimitItem.Limit2
                    Else
                        target.Limit = target.LimitItem.Limit1
                    End If
                    target.IsGreater = True
                Else
                    target.Limit = Decimal.Zero
                End If
            Case SystemCheckKeys.Iu間落差_H4_ALL外調機用
            Case SystemCheckKeys.全外調用_隣接するIU間の距離
            Case SystemCheckKeys.全外調用_ULB台数
            Case SystemCheckKeys.ALL外調室内機間落差
                target.Limit = target.LimitItem.Limit1
        End Select

        ' Same comparison as the side-blow routine: a negated lower bound, a lower bound, or an
        ' upper bound, chosen in that order of precedence.
        If target.Limit <> 0 Then
            Dim lim As Decimal = target.Limit
            If target.IsLimitMinus = True Then
                lim *= -1
                target.IsError = (target.Value < lim)
            ElseIf target.IsGreater = True Then
                target.IsError = (target.Value < lim)
            Else
                target.IsError = (target.Value > lim)
            End If
        End If

        ' Replaces only an existing _results entry under LimitItem.Order.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results.Item(target.LimitItem.Order) = target
        End If
    End Sub

    ''' <summary>
    ''' Variant for the 501 series. It makes the same PMV-based choices as the side-blow routine but
    ''' has no ForHWM pre-check. Here the PMV switch covers メイン配管最大実長 rather than メイン配管最大相当長, and
    ''' Ou_台数 gets the Unit label.
    ''' </summary>
    Private Sub SystemCheckByKey_MiNi_SMMS_501(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)

        Dim Iu_HP_Sum As Decimal = Decimal.Zero
        Dim ouTypeitem As SystemCheckList.CheckItem
        ouTypeitem = New SystemCheckList.CheckItem()
        Dim ouTypeCapacityitem As SystemCheckList.CheckItem
        ouTypeCapacityitem = New SystemCheckList.CheckItem()

        If _results.GetItemByItemKey(SystemCheckKeys.Ou_種類, ouTypeitem) = True Then
        End If
        If _results.GetItemByItemKey(SystemCheckKeys.Ou_容量コード合計, ouTypeCapacityitem) = True Then
            Iu_HP_Sum = ouTypeCapacityitem.Value
        End If

        Dim firstOuMaster = _tubingSystem.OutdoorUnits.First.Master
        Dim ouCapacityCode As Integer = CInt(firstOuMaster.CapacityCode)
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
            ouCapacityCode = CInt(_tubingSystem.SetOutdoorUnit.CapacityCode)
        End If
        ' True once any indoor unit has PMVConnect set; False for no indoor units. It selects
        ' Limit2 in the length branches below.
        Dim IsPMV As Boolean = False
        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
            If iu.PMVConnect = True Then
                IsPMV = True
                Exit For
            End If
        Next

        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                target.Unit = "Unit"
            Case SystemCheckKeys.Iu_接続台数 'IUの台数
                target.Limit = CDec(getMaxIndoorCount(False, Decimal.Zero))
                target.Unit = "Unit"

            Case SystemCheckKeys.室内外容量比
                Dim capacityRatioMin As Double = CDbl(_tubingSystem.GetCapacityRatioMin(Nothing, False))
                ' A value under the minimum makes the minimum a lower bound that the value has
                ' already failed. Otherwise GetCapacityRatioMax, fed the stored capacity sum, is
                ' the upper bound.
                If CDbl(target.Value) < capacityRatioMin Then
                    target.Limit = CDec(capacityRatioMin)
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, CDec(Iu_HP_Sum), False)
                End If

            Case SystemCheckKeys.液管総延長_実長
                If IsPMV = False Then
                    target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き
                Else
                    target.Limit = target.LimitItem.Limit2 '緩和条件リミットを上書き
                End If

            Case SystemCheckKeys.最遠配管長_実長
                If IsPMV = False Then
                    ' SetOutdoorUnit's MaxRealLength, when a set unit exists, overrides the first
                    ' master's value.
                    target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxRealLength '厳しい条件リミットを上書き
                    If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2 '緩和条件リミットを上書き
                End If

            Case SystemCheckKeys.最遠配管長_相当長
                If IsPMV = False Then
                    target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxEquivalentLength '厳しい条件リミットを上書き
                    If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2 '緩和条件リミットを上書き
                End If

            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                If IsPMV = False Then
                    target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き
                Else
                    target.Limit = target.LimitItem.Limit2 '緩和条件リミットを上書き
                End If

            Case SystemCheckKeys.メイン配管最大実長
                ' Here it is the main-pipe real length, not the equivalent length, that follows
                ' the IsPMV switch.
                If IsPMV = False Then
                    target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き
                Else
                    target.Limit = target.LimitItem.Limit2 '緩和条件リミットを上書き
                End If

            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き

            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き

            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き

            Case SystemCheckKeys.Iu間落差_H2
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き

            Case SystemCheckKeys.限界濃度
                target.Limit = CDec(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType))

            Case SystemCheckKeys.冷媒量合計
                ' The refrigerant limit comes from the first master, replaced by SetOutdoorUnit's
                ' value when one is set.
                target.Limit = _tubingSystem.OutdoorUnits.First.Master.LimitRefregarant
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Limit = _tubingSystem.SetOutdoorUnit.LimitRefregarant
                End If
            Case SystemCheckKeys.PMV_Iu最大実長
                If IsPMV = True Then
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.PMV_Iu最小実長
                ' Lower bound applied only with PMV; without PMV the item keeps its incoming
                ' limit.
                If IsPMV = True Then
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If

        End Select

        ' Shared comparison: a zero limit skips it, IsLimitMinus takes precedence over IsGreater,
        ' and equality never counts as an error.
        If target.Limit <> 0 Then
            Dim lim As Decimal = target.Limit
            If target.IsLimitMinus = True Then
                lim *= -1
                target.IsError = (target.Value < lim)
            ElseIf target.IsGreater = True Then
                target.IsError = (target.Value < lim)
            Else
                target.IsError = (target.Value > lim)
            End If
        End If

        ' Writes back only into an existing _results entry.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results.Item(target.LimitItem.Order) = target
        End If
    End Sub

    ''' <summary>
    ''' MiNi SMMS 501
    ''' </summary>
    Private Sub SystemCheckByKey_MiNi_SMMS_501_China(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)

        ' China variant of the 501 routine, where the ForHWM handler gets the key first. It
        ' differs from SystemCheckByKey_MiNi_SMMS_501 in applying the PMV switch to 第一分岐後の最遠実長 and
        ' メイン配管最大相当長, and in taking the refrigerant limit from GetSystemOuMaster.
        If SystemCheckByKey_MiniSMMS_ForHWM(target, itemKey) = True Then


            Return
        End If

        ' Stays zero without a stored Ou_容量コード合計 item, which lowers what GetCapacityRatioMax
        ' receives for the ratio check.
        Dim Iu_HP_Sum As Decimal = Decimal.Zero
        Dim ouTypeitem As SystemCheckList.CheckItem
        ouTypeitem = New SystemCheckList.CheckItem()
        Dim ouTypeCapacityitem As SystemCheckList.CheckItem
        ouTypeCapacityitem = New SystemCheckList.CheckItem()

        If _results.GetItemByItemKey(SystemCheckKeys.Ou_種類, ouTypeitem) = True Then
        End If
        If _results.GetItemByItemKey(SystemCheckKeys.Ou_容量コード合計, ouTypeCapacityitem) = True Then
            Iu_HP_Sum = ouTypeCapacityitem.Value
        End If

        Dim firstOuMaster = _tubingSystem.OutdoorUnits.First.Master
        Dim ouCapacityCode As Integer = CInt(firstOuMaster.CapacityCode)
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
            ouCapacityCode = CInt(_tubingSystem.SetOutdoorUnit.CapacityCode)
        End If
        ' Any single indoor unit with PMVConnect set switches the length checks below to Limit2.
        Dim IsPMV As Boolean = False
        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
            If iu.PMVConnect = True Then
                IsPMV = True
                Exit For
            End If
        Next

        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                target.Unit = "Unit"
            Case SystemCheckKeys.Iu_接続台数 'IUの台数
                target.Limit = CDec(getMaxIndoorCount(False, Decimal.Zero))
                target.Unit = "Unit"

            Case SystemCheckKeys.室内外容量比
                Dim capacityRatioMin As Double = CDbl(_tubingSystem.GetCapacityRatioMin(Nothing, False))
                ' Below the minimum, the ratio becomes a lower-bound check that is already
                ' failing. For example, a value of 0.45 against a minimum of 0.5 gives Limit 0.5
                ' and IsError True.
                If CDbl(target.Value) < capacityRatioMin Then
                    target.Limit = CDec(capacityRatioMin)
                    target.IsGreater = True
                Else
                    target.Limit = _tubingSystem.GetCapacityRatioMax(Nothing, CDec(Iu_HP_Sum), False)
                End If

            Case SystemCheckKeys.液管総延長_実長
                If IsPMV = False Then
                    target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き
                Else
                    target.Limit = target.LimitItem.Limit2 '緩和条件リミットを上書き
                End If

            Case SystemCheckKeys.最遠配管長_実長
                ' Without PMV, the first master's MaxRealLength applies, overridden by
                ' SetOutdoorUnit when present; with PMV, the relaxed LimitItem value applies
                ' instead.
                If IsPMV = False Then
                    target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxRealLength '厳しい条件リミットを上書き
                    If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxRealLength
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2 '緩和条件リミットを上書き
                End If

            Case SystemCheckKeys.最遠配管長_相当長
                If IsPMV = False Then
                    target.Limit = _tubingSystem.OutdoorUnits.First.Master.MaxEquivalentLength '厳しい条件リミットを上書き
                    If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                        target.Limit = _tubingSystem.SetOutdoorUnit.MaxEquivalentLength
                    End If
                Else
                    target.Limit = target.LimitItem.Limit2 '緩和条件リミットを上書き
                End If

            ' The real length after the first branch follows the PMV switch in this routine,
            ' unlike the equivalent length used in the side-blow routine.
            Case SystemCheckKeys.第一分岐後の最遠実長
                If IsPMV = False Then
                    target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き
                Else
                    target.Limit = target.LimitItem.Limit2 '緩和条件リミットを上書き
                End If

            Case SystemCheckKeys.メイン配管最大相当長
                If IsPMV = False Then
                    target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き
                Else
                    target.Limit = target.LimitItem.Limit2 '緩和条件リミットを上書き
                End If

            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き

            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き

            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き

            Case SystemCheckKeys.Iu間落差_H2
                target.Limit = target.LimitItem.Limit1 '厳しい条件リミットを上書き

            Case SystemCheckKeys.限界濃度
                target.Limit = CDec(_tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(_refrigerantType))

            Case SystemCheckKeys.冷媒量合計
                ' The refrigerant limit comes from GetSystemOuMaster rather than the first unit or
                ' SetOutdoorUnit. If that call returns Nothing, the limit stays as it arrived, and
                ' a zero limit skips the evaluation.
                Dim firstOu As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster()
                If firstOu IsNot Nothing Then
                    target.Limit = firstOu.LimitRefregarant
                End If
            Case SystemCheckKeys.PMV_Iu最大実長
                If IsPMV = True Then
                    target.Limit = target.LimitItem.Limit1
                End If
            Case SystemCheckKeys.PMV_Iu最小実長
                If IsPMV = True Then
                    ' Same rule-adjusted lower bound as the other PMV routines, set only when PMV
                    ' is present.
                    target.Limit = GetValueWithRule(target.LimitItem.Limit1)
                    target.IsGreater = True
                End If

        End Select

        ' A zero limit leaves IsError as it was. Otherwise IsLimitMinus, then IsGreater, then the
        ' default upper bound decides the comparison; for example, a value of 120 against Limit
        ' 100 with neither flag set is an error.
        If target.Limit <> 0 Then
            Dim lim As Decimal = target.Limit
            If target.IsLimitMinus = True Then
                lim *= -1
                target.IsError = (target.Value < lim)
            ElseIf target.IsGreater = True Then
                target.IsError = (target.Value < lim)
            Else
                target.IsError = (target.Value > lim)
            End If
        End If

        ' The updated item replaces only an entry that already exists under LimitItem.Order in
        ' _results.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results.Item(target.LimitItem.Order) = target
        End If
    End Sub


End Class
