' Computes capacity-ratio limits for a tubing system: the lower bound on indoor capacity relative
' to the outdoor unit, several upper bounds for systems with hot water modules, and related ratios
' and checks. Most methods read the shared _indoorUnits, _outdoorUnits, _setOutdoorUnit and
' _systemDivision state. Where both are consulted, a set outdoor unit takes precedence over the
' masters of the listed outdoor units. GetCapacityRatioMin works as a priority chain: fixed-table
' early returns, then a base value from the outdoor master, then one indoor-mix case that may
' replace it, then unconditional adjustments, and finally a stored limit override. Its ByRef
' condiMin flag is only ever set to True and never reset, so callers must pass False in to read it
' meaningfully.
Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

    ''' <summary>
    ''' Upper ratio limit for hot water module combinations when height flags are considered. SMMS_e
    ''' returns 105 for MiddleOnly with hmOver_H2 and 115 otherwise. Categories other than SHRM_e
    ''' and the two FlexAir side-blow ones pass value through unchanged. For those three, MiddleOnly
    ''' gives 135, or 125 when any height flag is set, and NormalOnly or NormalMid give 200, or 125
    ''' when any flag is set. Any other combination state returns 0, because d starts at 0 and no
    ''' case assigns it.
    ''' </summary>
    Private Function GetHWMCapacityRatioMax_HeightDiff(fOu As FixedOutdoorUnit, hmCombinations As HWMCombinationState,
                                                      value As Decimal, hmOver_H2 As Boolean, hmOver_H4 As Boolean, hmOver_H5 As Boolean) As Decimal
        Dim d As Decimal = 0
        Dim ratio As Double = GetHWMStdIduCapacityRatio()
        Dim hmRatio As Double = GetHWMCapacityRatio()
        ' Any one of the three flags counts as over: for example, H4 alone with NormalOnly yields
        ' 125 instead of 200.
        Dim hmOver As Boolean = hmOver_H2 OrElse hmOver_H4 OrElse hmOver_H5

        Select Case fOu.Division.SystemCategoryKey
            Case SystemTypeKeys.SMMS_e
                Select Case hmCombinations
                    Case HWMCombinationState.MiddleOnly
                        ' For SMMS_e only the H2 flag matters; H4 and H5 have no effect on this
                        ' branch.
                        d = CDec(If(hmOver_H2, 105, 115))
                    Case Else
                        d = 115
                End Select
                Return d
            ' These three categories fall through this empty case to the combination-based limits
            ' below.
            Case SystemTypeKeys.SHRM_e, SystemTypeKeys.FlexAir_2Series_SideBlow, SystemTypeKeys.FlexAir_SideBlow
            Case Else
                d = value
                Return d
        End Select

        Select Case hmCombinations
            Case HWMCombinationState.MiddleOnly
                Select Case True
                    Case Not hmOver : d = 135
                    Case hmOver : d = 125
                    Case Else : d = value
                End Select
            Case HWMCombinationState.NormalOnly, HWMCombinationState.NormalMid
                Select Case True
                    Case Not hmOver : d = 200
                    Case hmOver : d = 125
                    Case Else : d = value
                End Select
        End Select
        Return d
    End Function

    ''' <summary>
    ''' Ratio of the summed capacity codes of indoor units that are not hot water modules to the
    ''' outdoor capacity code, rounded to four decimals. Outdoor capacity is the set outdoor unit's
    ''' code when it and the system division exist; otherwise it is the sum of the masters of all
    ''' outdoor units. Example: indoor codes 10 and 8 against an outdoor code of 24 give 0.75.
    ''' Returns 0 when no document is attached or the outdoor total is 0, which also avoids dividing
    ''' by zero.
    ''' </summary>
    Private Function GetHWMStdIduCapacityRatio() As Double

        Dim totalOu As Double = 0
        Dim totalStdRatio As Double = 0
        If Document IsNot Nothing Then
            If SystemDivision IsNot Nothing AndAlso _setOutdoorUnit IsNot Nothing Then
                totalOu += _setOutdoorUnit.CapacityCode
            End If
            ' The fallback over all outdoor units also runs when the set unit exists but its
            ' capacity code is 0.
            If totalOu = 0 Then
                For Each ou As OutdoorUnit In _outdoorUnits
                    If ou.Master IsNot Nothing Then
                        totalOu += ou.Master.CapacityCode
                    End If
                Next
            End If
            ' An indoor unit whose master cannot be resolved adds nothing to the total.
            For Each idu As IndoorUnit In _indoorUnits.GetIndoorUnits().Where(Function(x) Not x.IsHotWaterModule)
                If idu.Master(False) IsNot Nothing Then
                    totalStdRatio += idu.Master(False).CapacityCode
                End If
            Next
        End If
        If totalOu > 0 Then
            Return Math.Round(totalStdRatio / totalOu, 4)
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Same computation as GetHWMStdIduCapacityRatio, but summing only hot water modules. With the
    ''' same outdoor total, the two ratios add up to the whole indoor-to-outdoor code ratio before
    ''' rounding.
    ''' </summary>
    Private Function GetHWMCapacityRatio() As Double

        Dim totalOu As Double = 0
        Dim totalHmWRatio As Double = 0
        If Document IsNot Nothing Then
            If SystemDivision IsNot Nothing AndAlso _setOutdoorUnit IsNot Nothing Then
                totalOu += _setOutdoorUnit.CapacityCode
            End If
            If totalOu = 0 Then
                For Each ou As OutdoorUnit In _outdoorUnits
                    If ou.Master IsNot Nothing Then
                        totalOu += ou.Master.CapacityCode
                    End If
                Next
            End If
            For Each idu As IndoorUnit In _indoorUnits.GetIndoorUnits().Where(Function(x) x.IsHotWaterModule)
                If idu.Master(False) IsNot Nothing Then
                    totalHmWRatio += idu.Master(False).CapacityCode
                End If
            Next
        End If
        If totalOu > 0 Then
            Return Math.Round(totalHmWRatio / totalOu, 4)
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Upper limit for hot water module systems keyed on the outdoor capacity code. SMMS_e passes
    ''' value through. For SHRM_e and the FlexAir side-blow categories with no height flag set,
    ''' codes 20 and 40 give 185 for NormalOnly or NormalMid and 125 for MiddleOnly, and code 38
    ''' gives 190 or 130. Any set flag, any other code or any other combination state returns value.
    ''' Every other category returns 0.
    ''' </summary>
    Private Function GetHWMCapacityRatioMax_CapacityCode(fOu As FixedOutdoorUnit, hmCombinations As HWMCombinationState,
                                                       value As Decimal, hmOver_H2 As Boolean, hmOver_H4 As Boolean, hmOver_H5 As Boolean) As Decimal
        Dim d As Decimal = 0
        Dim hmOver As Boolean = hmOver_H2 OrElse hmOver_H4 OrElse hmOver_H5
        Dim a2aIDUcount As Integer = 0
        Dim hmCount As Integer = 0
        If _indoorUnits IsNot Nothing Then
            a2aIDUcount = _indoorUnits.Where(Function(x) x.IsHotWaterModule = False).Count
            hmCount = _indoorUnits.Where(Function(x) x.IsHotWaterModule = True).Count
        End If


        Select Case fOu.Division.SystemCategoryKey
            Case SystemTypeKeys.SMMS_e
                Return value
            Case SystemTypeKeys.SHRM_e, SystemTypeKeys.FlexAir_2Series_SideBlow, SystemTypeKeys.FlexAir_SideBlow
                Select Case hmCombinations
                    Case HWMCombinationState.NormalOnly, HWMCombinationState.NormalMid
                        ' Capacity codes other than 20, 38 and 40 always return value unchanged.
                        Select Case fOu.CapacityCode
                            Case 20, 40
                                d = If(hmOver = False, 185, value)
                                Return d
                            Case 38
                                d = If(hmOver = False, 190, value)
                                Return d
                            Case Else
                                d = value
                                Return d
                        End Select

                    Case HWMCombinationState.MiddleOnly
                        Select Case fOu.CapacityCode
                            Case 20, 40
                                Return If(hmOver = False, 125, value)
                            Case 38
                                Return If(hmOver = False, 130, value)
                            Case Else
                                Return value
                        End Select
                    Case Else
                        d = value
                        Return d
                End Select
            Case Else
                Return d
        End Select

    End Function

    ''' <summary>
    ''' Percentage of total hot water module heating capacity to outdoor heating capacity, rounded
    ''' to two decimals away from zero. Both sides read HeatCapacity with the same UseHeatMax
    ''' setting, so the numerator and denominator share one rating basis. Example: modules totalling
    ''' 14 against an outdoor capacity of 56 give 25.00. Returns 0 when there are no outdoor units
    ''' or the outdoor capacity is zero.
    ''' </summary>
    Public Function MixedHotWaterModuleRatio() As Decimal

        Dim ratio As Decimal = 0

        Dim totalHotWaterModulesRatio As Decimal = 0
        'G61からの合計
        '   U2の工場インストールHMの容量 × 数量
        '   U2の個別室内ユニットタイプのHMの容量 × 数量
        '   U2の個別室内ユニットタイプではないHMの容量 × 数量
        '   HMのC10の容量 × 数量
        'のHWモジュールの合計
        For Each iiu As IndoorUnit In _indoorUnits
            If iiu.IsHotWaterModule Then
                ' Master(False) is dereferenced directly here, so each hot water module must have
                ' a master.
                totalHotWaterModulesRatio += iiu.Master(False).HeatCapacity(UseHeatMax)
            End If
        Next

        ' Ticket #976 
        'outdoor容量求めを修正  
        'G62からの合計
        '　1行目を使用　MasterOU - HeatCapacity
        '      ただし，手動選定があれば，そちら
        If _outdoorUnits.Count > 0 Then
            ' Only the first outdoor unit's master is used, not a sum over all outdoor units, and
            ' zero is used when that master is missing.
            Dim totalOutdoorRatio = If(_outdoorUnits.First.Master IsNot Nothing, _outdoorUnits.First.Master.HeatCapacity(UseHeatMax), Decimal.Zero) 'SMMS u2, PH
            If _setOutdoorUnit IsNot Nothing Then
                totalOutdoorRatio = _setOutdoorUnit.HeatCapacity(UseHeatMax)
            End If
            ' A zero outdoor capacity leaves the ratio at 0 instead of dividing.
            If totalOutdoorRatio <> Decimal.Zero Then
                ratio = Math.Round(totalHotWaterModulesRatio / totalOutdoorRatio * 100, 2, MidpointRounding.AwayFromZero)
            End If
        End If

        Return ratio
    End Function

    ''' <summary>
    ''' True when the system has a hot water module, is SMMS u standard, and at least one hot water
    ''' module's master carries the price code chosen for the build region: 5 for Global, 1 for
    ''' China, and 2 for Europe and Africa. Any other region returns False at once.
    ''' </summary>
    Public ReadOnly Property SMMSu_ExistMidAP_HWM As Boolean
        Get
            Dim IsExist As Boolean = False
            If IsExistHWM() AndAlso IsSMMS_u_Standard Then
                Dim apcode As Integer = 2
                Select Case GetBuildRegionKey()
                    Case FirstRegionKeys.Global : apcode = 5
                    Case FirstRegionKeys.China : apcode = 1
                    ' Europe and Africa keep the default code of 2 set above.
                    Case FirstRegionKeys.Europe, FirstRegionKeys.Africa
                    Case Else : Return False
                End Select
                IsExist = _indoorUnits.Any(Function(x) x.IsHotWaterModule AndAlso x.Master(False).ApPriceCode = apcode)
            End If
            Return IsExist
        End Get
    End Property

    ''' <summary>
    ''' Decides whether the FlexAir temperature check applies to the given division.
    ''' FlexAir_SideBlow always enables it. FlexAir_2Series_SideBlow enables it only when some
    ''' indoor unit has a Series2 condition-range entry of type TempCheck for the chosen outdoor
    ''' key. Every other division returns False.
    ''' </summary>
    Public Function IsEnableFlexAirTempCheck(fdiv As FixedSystemDivision) As Boolean
        '設定できるデータなし　
        If fdiv Is Nothing Then Return False

        '開放チェックする　
        If fdiv.SystemCategoryKey = SystemTypeKeys.FlexAir_SideBlow Then Return True

        'Seriesチェックする　
        If fdiv.SystemCategoryKey = SystemTypeKeys.FlexAir_2Series_SideBlow Then
            ' The outdoor key stays 0 when there is neither a set outdoor unit nor a first outdoor
            ' master, and the lookups are then made with 0.
            Dim id As Integer = 0
            If SetOutdoorUnit IsNot Nothing Then 'Series2のMasterOU選択していたら
                id = SetOutdoorUnit.Key
            ElseIf OutdoorUnits.Count >= 1 AndAlso OutdoorUnits.First.Master IsNot Nothing Then
                id = OutdoorUnits.First.Master.Key
            End If

            For Each u As IndoorUnit In IndoorUnits
                ' The lookup is keyed by the indoor master key, the Series2 blowing type and the
                ' outdoor key, and the first TempCheck match ends the search.
                Dim fdata As FixedFlexAirConditionRange = FixedDatas.FlexAirConditionRanges.GetItem(u.Master(False).Key, FixedFlexAirConditionRange.OutdoorBlowingType.Series2, id)
                If fdata IsNot Nothing Then
                    If fdata.DataType = FixedFlexAirConditionRange.ConditionDataType.TempCheck Then
                        Return True
                    End If
                End If
            Next
        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns True as soon as one indoor unit reports IsFlexAirUType(-1); an empty indoor list
    ''' gives False.
    ''' </summary>
    Public Function IsMixedFlexAirUSeries() As Boolean
        Dim result As Boolean = False

        For Each idu As IndoorUnit In _indoorUnits
            If idu.IsFlexAirUType(-1) Then
                result = True
                Exit For
            End If
        Next

        Return result

    End Function

    '20231013 #59 現在のタブを踏まえて要求容量を返す
    Public Function GetLcRequired(cool As Boolean, sens As Boolean, heat As Boolean) As Decimal
        ' Only LC or RAC systems produce a value; all others return 0. Units without a room add
        ' their own required load of one kind, with cool taking precedence over sens and sens over
        ' heat. The first unit that has a room replaces the running total with that room's load
        ' and ends the loop, so later units are ignored. Example: two roomless units requiring 2.0
        ' and 3.0 cooling, followed by a unit whose room load is 8.0, return 8.0, not 13.0.
        Dim result As Decimal = Decimal.Zero

        If Me.IsLC OrElse Me.IsRAC Then
            For Each idu As IndoorUnit In _indoorUnits
                Select Case True
                    Case IsNothing(idu.Room) 'Roomタブの部屋名入力していない
                        Select Case True
                            Case cool : result += idu.RequiredCooling
                            Case sens : result += idu.RequiredSensible
                            Case heat : result += idu.RequiredHeating
                        End Select

                    Case Else            'Roomタブの部屋名入力している
                        Select Case True
                            Case cool : result = idu.Room.LoadCooling
                            Case sens : result = idu.Room.LoadSensible
                            Case heat : result = idu.Room.LoadHeating
                        End Select
                        Exit For

                End Select
            Next
        End If

        Return result
    End Function

    ''' <summary>
    ''' Minimum capacity ratio, in percent, checked against fixedOu or, when fixedOu is omitted, the
    ''' outdoor master returned by GetSystemOuMaster. Values from early returns are final: they skip
    ''' the later adjustments and the limit override at the end.
    ''' </summary>
    Public Function GetCapacityRatioMin(Optional fixedOu As FixedOutdoorUnit = Nothing, Optional ByRef condiMin As Boolean = False) _
                                             As Decimal

        Dim result As Decimal = 0
        Dim capacityRatioMin As Decimal = 0

        Dim ou As FixedOutdoorUnit = fixedOu
        If ou Is Nothing Then
            ou = GetSystemOuMaster()
        End If

        '機種によって容量比決まっているパターン（最優先）
        If ou IsNot Nothing AndAlso _systemDivision IsNot Nothing AndAlso _systemDivision.SystemCategoryKey = SystemTypeKeys.SM_MiniR32_1fan AndAlso
            ou.CapacityCode = 3 AndAlso PMVKits IsNot Nothing AndAlso PMVKits.Any Then
            ' SM_MiniR32_1fan with capacity code 3 and at least one PMV kit takes Limit2 from the
            ' first limit row for the outdoor unit's check table. A zero Limit2 falls through to
            ' the normal rules.
            Dim ovltable As Integer = ou.SystemCheckTableKey
            Dim limitValues As IEnumerable(Of FixedLimitValue) = FixedDatas.LimitValues.Where(Function(x) x.SystemCheckTableKey = ovltable) 'onlyMini1fan
            If limitValues.Any Then
                Dim limit As FixedLimitValue = limitValues.First
                If limit.Limit2 <> Decimal.Zero Then
                    result = limit.Limit2
                    Return result
                End If
            End If
        End If

        ' For all-fresh-air U-type systems, a single-connect check forces 100. Otherwise the
        ' division's all-fresh-air limit row applies when Condi1, Limit1 and Limit2 are all
        ' nonzero, choosing Limit2 once the control board count reaches Condi1. Example: Condi1 4,
        ' Limit1 80, Limit2 100 and five boards give 100.
        If isUtypeAllFresh() Then
            '条件AND後段チェックのみ
            If GetSingleConnectSystemCheckKey(False) Then
                Return 100
            End If
            If _systemDivision IsNot Nothing Then
                Dim limitvaleuys As IEnumerable(Of FixedLimitValue) = FixedDatas.LimitValues.Where(Function(x) x.SystemCheckTableKey = _systemDivision.SystemCheck_AllFreshAir)
                If limitvaleuys.Any Then
                    Dim limit As FixedLimitValue = limitvaleuys.First
                    If limit.Condi1 <> Decimal.Zero AndAlso limit.Limit1 <> Decimal.Zero AndAlso limit.Limit2 <> Decimal.Zero Then
                        condiMin = True
                        If ControlBoardCount(False) >= limit.Condi1 Then
                            Return limit.Limit2
                        Else
                            Return limit.Limit1
                        End If
                    End If
                End If
            End If
        End If

        '容量比には、機種優先順位がある
        If isUtypeAllFresh() OrElse isAPtypeAllFresh() OrElse isUtypeAllFresh_SMMSinfinity() Then
            ' Reached by all-fresh-air U-type systems whose limit row was missing or incomplete,
            ' and by the other two all-fresh-air variants; all of them get a flat 80.
            condiMin = True
            Return 80
        End If

        If ou IsNot Nothing Then
            ' With a single indoor unit and a positive MinCapacityRatio1To1, that ratio is
            ' returned. The exception is when the outdoor unit lists allowed indoor divisions and
            ' the unit's division is not among them; the rules then continue at OtherCase. An
            ' empty allow list permits any division.
            If _indoorUnits.Count = 1 AndAlso ou.MinCapacityRatio1To1 > 0 Then
                '1to1可能条件　
                If ou.Allow1to1IuDivisionKeys.Any Then
                    Dim e As Integer = _indoorUnits.First.MasterDivision.Key
                    If Not ou.Allow1to1IuDivisionKeys.Contains(e) Then
                        GoTo OtherCase
                    Else
                        condiMin = True
                        Return ou.MinCapacityRatio1To1
                    End If
                Else
                    'Mini２台目いないもなし
                    condiMin = True
                    Return ou.MinCapacityRatio1To1
                End If
            End If

' Also reached directly whenever the one-to-one rule does not apply.
OtherCase:
            'SHRMue
            Dim allsync As Boolean = False
            Dim allasync As Boolean = False
            Dim syncIDUmax As Integer = 0
            ' Only the four listed conditions enter the sync rule; Global_CPL_XCT8 is the only
            ' all-sync case, and the other three are all-async.
            Select Case SHRMu_Condition
                Case TubingSystem.SHRMu_Conditions.Global_CPL_XCT8
                    syncIDUmax = 10
                    allsync = True
                Case TubingSystem.SHRMu_Conditions.BrandT_Europe
                    syncIDUmax = 8
                    allasync = True
                Case TubingSystem.SHRMu_Conditions.Carrier_Europe
                    syncIDUmax = 10
                    allasync = True
                Case TubingSystem.SHRMu_Conditions.Global_Australia
                    syncIDUmax = 10
                    allasync = True
            End Select
            If allsync OrElse allasync Then
                ' When every indoor unit is synchronous, the outdoor unit's CapacityRatioMin is
                ' returned. With any non-synchronous unit, the all-sync condition still returns
                ' CapacityRatioMin if SetFlag is on, no Z-bypass unit has Fan3Volume key 1, and at
                ' least one unit is synchronous. Every other mix returns 50. Example: an all-async
                ' condition with six units, one of them non-synchronous, gives 50.
                Dim nosync As Integer = _indoorUnits.Where(Function(x) Not x.Master(False).IsSync).Count
                Dim zBypass1Fan As Integer = _indoorUnits.Where(Function(x) x.IsZbypass AndAlso x.Master(False).Fan3Volume.KeyValue = 1).Count

                If nosync = 0 Then
                    Return ou.CapacityRatioMin
                Else
                    If allsync AndAlso ou.SetFlag Then
                        If zBypass1Fan = 0 AndAlso nosync < _indoorUnits.Count Then
                            Return ou.CapacityRatioMin
                        Else
                            Return 50
                        End If
                    Else
                        Return 50
                    End If
                End If
            End If

            '100%チェック対象外
            If IsHighAmbient AndAlso ou.HiAmbientCapaMin <> 0 Then
                ' A high-ambient system uses the unit's high-ambient minimum when it is nonzero
                ' and otherwise falls back to CapacityRatioMin. With no outdoor unit the base
                ' stays 0.
                capacityRatioMin = ou.HiAmbientCapaMin
            Else
                capacityRatioMin = ou.CapacityRatioMin
            End If
        End If

        '条件ORパターン
        Select Case True
            ' Select Case True runs only the first case whose predicate holds, so the case order
            ' is a priority: a mixed fresh-air unit outranks a DX interface, which outranks hot
            ' water modules, and so on. A matching case may overwrite the base value from the
            ' outdoor unit.
            Case IsMixedFreshAirIndoorUnit()
                ' Every assignment in this fresh-air case is 80. For the listed categories the
                ' result is therefore 80, and only the first list sets condiMin; any other
                ' category keeps the base value.
                If _systemDivision IsNot Nothing Then
                    Select Case _systemDivision.SystemCategoryKey
                        Case SystemTypeKeys.SMMS_e, SystemTypeKeys.SMMS_e_SaveRefrigerant, SystemTypeKeys.SHRM_e,
                                SystemTypeKeys.SMMS_u_SystemCategory,
                                SystemTypeKeys.SMMS_u_HiCOP_SystemCategory, SystemTypeKeys.SMMS_i, SystemTypeKeys.SMMS_i_Renewal,
                                SystemTypeKeys.SMMS_i_Flex,
                                SystemTypeKeys.SMMS_u2series, SystemTypeKeys.SMMS_u2series_HiCOP,
                                SystemTypeKeys.SMMS_u2series_Renewal, SystemTypeKeys.SMMS_u2series_Renewal_HiCOP,
                                SystemTypeKeys.SMMS_u_FlexAir_u10of20,
                                SystemTypeKeys.SMMS_u_FlexAir_u10series,
                                SystemTypeKeys.SMMS_u_FlexAir_u10series_HiCOP,
                                SystemTypeKeys.SMMS_u_Classic_SystemCategory
                            condiMin = True
                            capacityRatioMin = 80
                    End Select
                    If _systemDivision.SystemCategoryKey = SystemTypeKeys.XCT_HeatRecovery Then
                        capacityRatioMin = 80
                    End If
                End If

                If _systemDivision IsNot Nothing Then
                    Select Case _systemDivision.SystemCategoryKey
                        Case SystemTypeKeys.FlexAir_SideBlow, SystemTypeKeys.FlexAir_2Series_SideBlow
                            capacityRatioMin = 80
                    End Select

                End If

                If IsMixedUtypeAFA_SMMSinfinity() Then
                    capacityRatioMin = 80
                End If
            Case IsMixedDxInterFace()
                ' DX interface mixes start at 60. SHRM_e and SHRM Advance raise it to 70, and
                ' MiNi_SMMS_e and Side_blow_VRF raise it to 100. The OK and NG branches for the
                ' other categories leave 60 in place.
                capacityRatioMin = 60
                If _systemDivision IsNot Nothing Then
                    Select Case _systemDivision.SystemCategoryKey
                        Case SystemTypeKeys.SMMS_e
                            Select Case _systemDivision.SystemSubCategoryKey
                                Case SystemSubCategoryKeys.Standard, SystemSubCategoryKeys.RefrigerantSave
                                    'OK
                                Case Else
                                    'NG
                            End Select
                        Case SystemTypeKeys.SMMS_u_SystemCategory, SystemTypeKeys.SMMS_u_Classic_SystemCategory
                            Select Case _systemDivision.SystemSubCategoryKey
                                Case SystemSubCategoryKeys.Standard
                                    'OK
                                Case Else
                                    'NG
                            End Select
                        Case SystemTypeKeys.SHRM_e, SystemTypeKeys.SHRM_Advance_3pipe, SystemTypeKeys.SHRM_Advance_2pipe
                            capacityRatioMin = 70
                        Case SystemTypeKeys.MiNi_SMMS_e, SystemTypeKeys.Side_blow_VRF
                            capacityRatioMin = 100
                        Case Else
                            'NG
                    End Select
                End If

                ' The first indoor unit whose master has SpecialActionKey 16 overrides the value
                ' above according to its division's TypeEnum, then ends the loop: TypeEnum 3
                ' follows the zoning temperature control and TypeEnum 4 gives 75. A TypeEnum 3
                ' unit with an unlisted zoning control keeps the earlier value.
                For Each idu In _indoorUnits
                    If idu.Master(False).SpecialActionKey = 16 Then
                        If idu.MasterDivision.TypeEnum = 3 Then
                            Select Case ZoningTemperatureControl
                                Case ZoningTempControls.TA
                                    capacityRatioMin = 60
                                Case ZoningTempControls.TF, ZoningTempControls.DDC_TF
                                    capacityRatioMin = 80
                                Case ZoningTempControls.DDC
                                    capacityRatioMin = 75
                            End Select
                        ElseIf idu.MasterDivision.TypeEnum = 4 Then
                            capacityRatioMin = 75
                        End If
                        Exit For
                    End If
                Next

            Case IsExistHWM()
                ' The hot water module rule is delegated with the outdoor unit and the current
                ' minimum; no return value is used here.
                GetCapacityRatioMin_ForHWM(ou, capacityRatioMin)

            ' Air-to-air DX mixes identified by special-action keys get 80 for the listed
            ' categories; any other category keeps the base value.
            Case IsMixedA2AirDx_bySPKey()
                If _systemDivision IsNot Nothing Then
                    Select Case _systemDivision.SystemCategoryKey
                        Case SystemTypeKeys.SMMS_e, SystemTypeKeys.SHRM_e, SystemTypeKeys.XCT_HeatRecovery, SystemTypeKeys.XCT_HeatPump,
                             SystemTypeKeys.SMMS_u_SystemCategory, SystemTypeKeys.SMMS_u_Classic_SystemCategory,
                             SystemTypeKeys.SHRM_u, SystemTypeKeys.SMMS_i_Flex, SystemTypeKeys.SMMS_i
                            capacityRatioMin = 80
                        Case SystemTypeKeys.SHRM_Advance_3pipe, SystemTypeKeys.SHRM_Advance_2pipe
                            capacityRatioMin = 80
                        Case Else
                            'NG
                    End Select
                End If
            Case IsAllA2A_WithDxCoil()
                If _systemDivision IsNot Nothing Then
                    Select Case _systemDivision.SystemCategoryKey
                        ' The To range compares enum values, so every category key from
                        ' SMMS_i_FlexAir_u10of20 through SMMS_i_FlexAir_u10series_HiCOP gets 90;
                        ' the SMMS i and u families below get 80. Both branches set condiMin.
                        Case SystemTypeKeys.SMMS_i_Flex, SystemTypeKeys.SMMS_i_FlexAir_u10of20 To SystemTypeKeys.SMMS_i_FlexAir_u10series_HiCOP
                            condiMin = True
                            capacityRatioMin = 90
                        Case SystemTypeKeys.SMMS_i_Renewal, SystemTypeKeys.SMMS_i, SystemTypeKeys.SMMS_u_SystemCategory,
                             SystemTypeKeys.SMMS_u_HiCOP_SystemCategory,
                             SystemTypeKeys.SMMS_u2series, SystemTypeKeys.SMMS_u2series_HiCOP, SystemTypeKeys.SMMS_u2series_Renewal,
                             SystemTypeKeys.SMMS_u2series_Renewal_HiCOP,
                             SystemTypeKeys.SMMS_u_FlexAir_u10of20,
                             SystemTypeKeys.SMMS_u_FlexAir_u10series,
                             SystemTypeKeys.SMMS_u_FlexAir_u10series_HiCOP,
                             SystemTypeKeys.SMMS_u_Classic_SystemCategory
                            condiMin = True
                            capacityRatioMin = 80
                    End Select
                End If

            Case isFlexAir(), IsMixedFlexAirUSeries()
                Dim flexairMinRatio As Decimal = ErrorCheckClass.GetFlexAirCapacityMin()
                ' A negative result from GetFlexAirCapacityMin means no value and leaves the base
                ' unchanged.
                If flexairMinRatio >= 0 Then
                    capacityRatioMin = flexairMinRatio
                End If
            Case LargeFreshAirState(Nothing) = FreshAirMixState.AllFreshAir
                capacityRatioMin = 100

        End Select

        '条件なしパターン
        If ApplyUTypeAFA_NewLogic Then
            ' Under the new U-type logic, having more control boards than the outdoor unit's
            ' MaxIndoorunits sets the minimum to 90 and sets condiMin.
            If ou IsNot Nothing AndAlso ControlBoardCount(False) > ou.MaxIndoorunits Then
                condiMin = True
                capacityRatioMin = 90 'ok
            End If
        End If
        ' These adjustments run in order after the case selection, so a later one overwrites an
        ' earlier one. The smart cassette checks use Math.Max and can only raise the value: with
        ' mixed smart cassettes on a non-Advance system, 60 stays 60 while 40 becomes 50.
        If isUtypeDxKit0to10() Then
            capacityRatioMin = 75 'ok
        End If
        If IsMixedSmartCassette Then
            If IsSHRM_Advance_Standard Then
                capacityRatioMin = Math.Max(capacityRatioMin, 70)
            Else
                capacityRatioMin = Math.Max(capacityRatioMin, 50)
            End If

        End If
        If IsAnySmartCassette_MiNi2Fan(0) Then
            'ユーロパ仕様
            capacityRatioMin = Math.Max(capacityRatioMin, 70)
        End If

        ' Single-connect systems are forced to 100 here; only the recalculation and the limit
        ' override that follow can still change it.
        If GetSingleConnectSystemCheckKey(False) Then
            condiMin = True
            capacityRatioMin = 100
        End If

        If _systemDivision IsNot Nothing AndAlso _systemDivision.SystemCategoryKey = SystemTypeKeys.MiNi_SMMS_R32_2series Then
            Dim citem = New SystemCheckList.CheckItem
            ' For MiNi_SMMS_R32_2series, the value is recalculated when check result 1003 exists,
            ' its Condi2 is nonzero and all indoor units share that capacity. The minimum becomes
            ' LowerLimit times Condi2 as a percentage of the outdoor capacity code, rounded up.
            ' Example: LowerLimit 3, Condi2 2.8 and code 11 give ceiling(8.4 / 11 * 100) = 77.
            If ErrorCheckClass.Results.GetItemByItemKey(1003, citem) Then
                Dim iu = citem.LimitItem.Condi2
                If iu <> Decimal.Zero Then
                    '全室内機は、容量が同じ
                    If IsAllSameCapacityIndoorunits(iu) Then
                        If citem.LowerLimit > 0 AndAlso ou IsNot Nothing Then
                            capacityRatioMin = Math.Ceiling((citem.LowerLimit * iu) / ou.CapacityCode * 100)
                        End If
                    End If
                End If
            End If
        End If

        ' A stored limit override keyed 1013, or 1078 when 1013 is absent, has the last word. Its
        ' LowerLimit replaces everything computed above, but it cannot affect the early returns.
        ' An override without a LowerLimit is ignored.
        Dim bunseki = Me.LimitOverrides.Find(1013)
        If bunseki Is Nothing Then
            bunseki = Me.LimitOverrides.Find(1078)
        End If
        If bunseki IsNot Nothing Then
            If bunseki.LowerLimit.HasValue Then
                capacityRatioMin = bunseki.LowerLimit.Value
            End If
        End If

        ' The override leaves condiMin as it is, so condiMin can be True while the returned value
        ' comes from the override.
        Return capacityRatioMin

    End Function
End Class
