' Works out the highest allowed ratio of indoor-unit capacity to outdoor-unit capacity for one
' tubing system, in percent, along with a capacity rank, an elevation figure, a mixed fresh-air
' classification and a list of outdoor models for auto sizing. GetCapacityRatioMax takes an
' outdoor master record, either the one passed in or the one from GetSystemOuMaster. It decides
' whether H2 exceeds 15 and then applies a cascade of rules, so a later step can overwrite or cap
' an earlier value unless an early Return ends the call. It also sets the shared _splCondi field,
' which GetCapacityRankMax reads afterwards, so the ratio must be computed before the rank.
' GetNextMinimumCapacityNew uses the ratio to filter outdoor models.
#Region "Imports"
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

#End Region

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "Fields"

#End Region
#Region "Functions"

    ''' <summary>
    ''' The ratio is returned in percent. An h2Value of -99999 means H2 is read from check results
    ''' instead of the argument. flexAirSpl is set True only by the flex-air branch. Every early
    ''' Return skips all the later caps and the LimitOverrides step at the end.
    ''' </summary>
    Public Function GetCapacityRatioMax(Optional ByVal fixedOu As FixedOutdoorUnit = Nothing, Optional ByVal h2Value As Decimal = -99999, Optional ByRef flexAirSpl As Boolean = False) As Decimal
        Dim temp As Decimal = 0
        ' Cleared on every call so that _splCondi reflects only this call's special cases, which
        ' GetCapacityRankMax relies on.
        _splCondi = False

        'H2long > 15m以上か
        Dim h2CondiOver15 As Boolean = False
        Dim h2Condi15 As Decimal = 15
        ' The test is strict, so an h2Value of exactly 15 is not "over" and 15.5 is.
        If h2Value <> -99999 Then
            If h2Value > h2Condi15 Then
                h2CondiOver15 = True
            End If
        Else
            ' Only the first result with ItemKey 1035 counts. If no such result exists, H2 is
            ' treated as 15 or less.
            For Each item As SystemCheckList.CheckItem In ErrorCheckClass.Results.Values
                If item.ItemKey = 1035 Then
                    If item.Value > h2Condi15 Then
                        h2CondiOver15 = True
                    End If
                    Exit For
                End If
            Next
        End If

        Dim emf = fixedOu
        If fixedOu Is Nothing Then
            emf = GetSystemOuMaster()
        End If

        If emf IsNot Nothing Then
            'JPmini2 1Fanセットの場合

            If _systemDivision IsNot Nothing AndAlso _systemDivision.SystemCategoryKey = SystemTypeKeys.SM_MiniR32_1fan Then
                Dim isPmvConnect As Boolean = False
                Dim pmvIuLength As Decimal = 0
                If IndoorUnits IsNot Nothing Then
                    For Each iu As IndoorUnit In Me.IndoorUnits
                        If iu.PMVConnect Then
                            isPmvConnect = True
                            pmvIuLength += iu.PMVtoIULength
                        End If
                    Next
                End If
                If emf.CapacityCode >= 5 AndAlso emf.CapacityCode <= 6 Then
                    If isPmvConnect Then
                        Dim findLimit = From item As FixedLimitValue In FixedDatas.LimitValues
                                        Where item.SystemCheckTableKey = emf.SystemCheckTableKey
                        If findLimit.Any Then
                            Dim limitValue As FixedLimitValue = findLimit.First
                            Select Case emf.CapacityCode
                                Case 5
                                    If pmvIuLength <= 20 Then
                                    ElseIf pmvIuLength <= 35 Then
                                        If limitValue.Limit3 <> 0 Then
                                            Return limitValue.Limit3
                                        End If
                                    ElseIf pmvIuLength <= 60 Then
                                        If limitValue.Limit4 <> 0 Then
                                            Return limitValue.Limit4
                                        End If
                                    End If
                                Case 6
                                    If pmvIuLength <= 20 Then
                                        If limitValue.Limit5 <> 0 Then
                                            Return limitValue.Limit5
                                        End If
                                    ElseIf pmvIuLength <= 60 Then
                                        If limitValue.Limit6 <> 0 Then
                                            Return limitValue.Limit6
                                        End If
                                    End If
                            End Select
                        End If
                    End If
                End If
            End If
        End If

        If emf IsNot Nothing Then
            ' This specific master (table 3000, key 408) with any PMV-connected indoor unit is
            ' fixed at 110 and marked special.
            If emf.SystemCheckTableKey = 3000 AndAlso emf.Key = 408 Then
                If _indoorUnits.Where(Function(iu) iu.PMVConnect).Any Then
                    temp = 110
                    _splCondi = True
                    Return temp
                End If
            End If
            'Allow 1 to 1 Ou=100% Iu=Capa
            If _indoorUnits.Count = 1 AndAlso emf.MaxCapacityRatio1To1 > 0 Then
                If emf.Allow1to1IuDivisionKeys.Any Then
                    'Uタイプ new NP or NU
                    Dim divKey As Integer = _indoorUnits.First.MasterDivision.Key
                    If Not emf.Allow1to1IuDivisionKeys.Contains(divKey) Then
                        GoTo Condition15
                    End If

                    Return emf.MaxCapacityRatio1To1
                End If
                Return emf.MaxCapacityRatio1To1
            End If

Condition15:
            Dim shrmGlobal As Boolean = False
            Dim shrmBrandT As Boolean = False
            Dim shrmCPLEurope As Boolean = False


            Dim over15CountCondition As Integer = 0
            ' The SHRM-u condition sets the list position from which indoor units count toward the
            ' kit test. For example, 12 units with a threshold of 10 give units at indices 10 and
            ' 11, a count of 2, so the over-15 ratio is returned.
            Select Case SHRMu_Condition
                Case TubingSystem.SHRMu_Conditions.Global_CPL_XCT8
                    over15CountCondition = 10
                    shrmGlobal = True
                Case TubingSystem.SHRMu_Conditions.BrandT_Europe
                    over15CountCondition = 8
                    shrmBrandT = True
                Case TubingSystem.SHRMu_Conditions.Carrier_Europe
                    over15CountCondition = 10
                    shrmCPLEurope = True
                Case TubingSystem.SHRMu_Conditions.Global_Australia
                    over15CountCondition = 10
                    shrmCPLEurope = True
            End Select
            ' For these conditions every path returns directly, so the tiered unit-count step, the
            ' special cases and the overrides below never apply.
            If shrmGlobal OrElse shrmBrandT OrElse shrmCPLEurope Then
                If h2CondiOver15 Then '	h2>15 Capacity
                    Return emf.CapacityRatioOver15
                End If
                Dim iuKitCount As Integer = _indoorUnits.Where(Function(iu) _indoorUnits.IndexOf(iu) >= over15CountCondition).Count
                Dim iuFreshKitCount As Integer = _indoorUnits.Where(Function(iu) iu.IsLargeFreshAirInfluence OrElse iu.IsSmallFreshAirInfluence).Count

                If iuKitCount > 0 Then
                    Return emf.CapacityRatioOver15
                Else
                    ' No fresh-air units gives CapacityRatioLess15, and all fresh-air units gives
                    ' 135. A mix gives CapacityRatioLess15 for Global and 135 otherwise when
                    ' SetFlag is set, or 150 for Global or BrandT and 135 otherwise when it is
                    ' not. An empty unit list counts as no fresh-air units.
                    If emf.SetFlag Then
                        If iuFreshKitCount = 0 Then
                            Return emf.CapacityRatioLess15
                        Else
                            If iuFreshKitCount = _indoorUnits.Count Then
                                Return 135
                            Else
                                If shrmGlobal Then
                                    Return emf.CapacityRatioLess15
                                Else
                                    Return 135
                                End If
                            End If
                        End If
                    Else
                        If iuFreshKitCount = 0 Then
                            Return emf.CapacityRatioLess15
                        Else
                            If iuFreshKitCount = _indoorUnits.Count Then
                                Return 135
                            Else
                                If shrmGlobal OrElse shrmBrandT Then
                                    Return 150
                                Else
                                    Return 135
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' Other systems use the helpers that prefer the high-ambient limits when those are
                ' non-zero.
                If h2CondiOver15 Then '	h2>15 Capacity
                    temp = GetCapacityRatioOver15(emf)
                Else
                    temp = GetCapacityRatioLess15(emf)
                End If
            End If
        End If

        ' The tiers apply only at H2 of 15 or less. For example, with MaxIndoorunits 8 and
        ' MaxIndoorunits2 12, 10 units give MaxCapacityRatio2 and 13 units give MaxCapacityRatio3,
        ' provided the tier values are positive.
        If h2CondiOver15 = False Then
            If emf IsNot Nothing Then
                If emf.MaxIndoorunits2 > 0 AndAlso
                    emf.MaxCapacityRatio2 > 0 AndAlso
                    _indoorUnits.Count > emf.MaxIndoorunits Then

                    temp = emf.MaxCapacityRatio2
                    If emf.MaxIndoorunits3 > 0 AndAlso emf.MaxCapacityRatio3 > 0 AndAlso
                        _indoorUnits.Count > emf.MaxIndoorunits2 Then
                        temp = emf.MaxCapacityRatio3
                    End If
                End If
            End If
        End If

        ' Cases are tested in order and only the first true one runs, so moving a case changes
        ' which system kinds win when several predicates hold.
        Select Case True
            ' All-fresh U/AP types return at once. They get 100 when a single-connect check key
            ' applies, or when the new logic sees more than 4 control boards, and 110 otherwise.
            Case isUtypeAllFresh(), isAPtypeAllFresh(), isUtypeAllFresh_SMMSinfinity()
                _splCondi = True
                If GetSingleConnectSystemCheckKey(False) <> SystemCheckLeastKeys.None Then
                    Return 100
                Else
                    If ApplyUTypeAFA_NewLogic Then
                        If ControlBoardCount(False) > 4 Then
                            Return 100
                        End If
                    End If
                    Return 110
                End If
            Case isUtypeDxKit0to10()
                _splCondi = True
                temp = 100
            Case IsMixedUtypeAFA_SMMSuSTD, IsMixedUtypeAFA_SMMSinfinity
                _splCondi = True
                temp = 110
            Case IsMixedFreshAirIndoorUnit()
                _splCondi = True
                'UAiU恒温器100%
                temp = 100
            ' The default is 110, lowered to 100 for MiNi_SMMS_e and Side_blow_VRF; the other
            ' listed categories keep 110. The first indoor unit with SpecialActionKey 16 then
            ' decides the value by its division type and, for type 3, by the zoning control mode.
            ' A zoning mode not listed leaves the value unchanged.
            Case IsMixedDxInterFace()
                temp = 110
                If _systemDivision IsNot Nothing Then
                    Select Case _systemDivision.SystemCategoryKey
                        Case SystemTypeKeys.SHRM_e,
                            SystemTypeKeys.SHRM_Advance_3pipe,
                            SystemTypeKeys.SHRM_Advance_2pipe
                        Case SystemTypeKeys.SMMS_e
                            Select Case _systemDivision.SystemSubCategoryKey
                                Case SystemSubCategoryKeys.Standard
                                Case SystemSubCategoryKeys.RefrigerantSave
                            End Select
                        Case SystemTypeKeys.SMMS_u_SystemCategory,
                            SystemTypeKeys.SMMS_u_Classic_SystemCategory,
                            SystemTypeKeys.SHRM_u
                            Select Case _systemDivision.SystemSubCategoryKey
                                Case SystemSubCategoryKeys.Standard

                            End Select
                        Case SystemTypeKeys.MiNi_SMMS_e
                            temp = 100
                        Case SystemTypeKeys.Side_blow_VRF
                            temp = 100
                    End Select
                End If
                For Each iu As IndoorUnit In _indoorUnits
                    If iu.Master(False).SpecialActionKey = 16 Then
                        If iu.MasterDivision.TypeEnum = 3 Then
                            Select Case ZoningTemperatureControl
                                Case ZoningTempControls.TA
                                    temp = 110
                                Case ZoningTempControls.TF, ZoningTempControls.DDC_TF
                                    temp = 100
                                Case ZoningTempControls.DDC
                                    temp = 100
                            End Select
                        ElseIf iu.MasterDivision.TypeEnum = 4 Then
                            temp = 100
                        End If
                        Exit For
                    End If
                Next
            ' The master and the current value are handed to GetCapacityRatioMax_ForHWM to settle
            ' the result for this case.
            Case IsExistHWM()
                GetCapacityRatioMax_ForHWM(emf, temp)
            Case IsMixedA2AirDx_bySPKey()
                If _systemDivision IsNot Nothing Then
                    Select Case _systemDivision.SystemCategoryKey
                        'システムが別置DXコイル（SHRMe(DX)）の場合、OUが「RCP3(A)-(S)1.5NE（＿08FSN1E）」のみ（フレッシュエア用DXセットはご使用できません）
                        Case SystemTypeKeys.SHRM_e_DX
                            ' 105 when H2 is over 15, otherwise 135.
                            temp = If(h2CondiOver15, 105, 135)
                        Case SystemTypeKeys.MiNi_SMMS_e
                            temp = If(h2CondiOver15, 105, 135)
                    End Select
                End If
            ' _splCondi is set even for categories not listed here, and those keep the value from
            ' the earlier steps.
            Case IsAllA2A_WithDxCoil()
                _splCondi = True
                If _systemDivision IsNot Nothing Then
                    Select Case _systemDivision.SystemCategoryKey
                        Case SystemTypeKeys.SMMS_i_Flex,
                            SystemTypeKeys.SMMS_u_HiCOP_SE
                            temp = 120
                        Case SystemTypeKeys.SMMS_i_Renewal,
                            SystemTypeKeys.SMMS_u_SystemCategory,
                            SystemTypeKeys.SMMS_u_HiCOP_SystemCategory,
                            SystemTypeKeys.SMMS_u_L2_Center,
                            SystemTypeKeys.SMMS_u_L2_Trunk,
                            SystemTypeKeys.SMMS_u_R77_Center,
                            SystemTypeKeys.SMMS_u_R77_Center_Eu,
                            SystemTypeKeys.SMMS_u_Classic_SystemCategory
                            temp = 135
                    End Select
                End If


            ' The flex-air maximum can only lower the value, and a negative maximum is ignored.
            ' For example, 130 with a flex-air maximum of 120 becomes 120 and is marked special.
            Case isFlexAir, IsMixedFlexAirUSeries()
                Dim flexAirMax As Decimal = ErrorCheckClass.GetFlexAirCapacityMax()
                If flexAirMax >= 0 AndAlso flexAirMax < temp Then
                    temp = flexAirMax
                    _splCondi = True
                    If IsMixedFlexAirUSeries() Then
                        flexAirSpl = True
                    End If
                End If

            Case LargeFreshAirState(Nothing) = FreshAirMixState.AllFreshAir
                temp = 100
            ' The query is lazy, so the AndAlso order on the next check keeps the emf lambda from
            ' running when emf is Nothing. Here the length sums every indoor unit, not only
            ' PMV-connected ones. Code 5 takes Limit3 above 35 m, Limit2 above 20 m and keeps the
            ' value otherwise; code 6 takes Limit5 above 20 m and Limit4 otherwise.
            Case IsJPmini_1fan AndAlso _pmvKits.Any()
                Dim findLimit = From item As FixedLimitValue In FixedDatas.LimitValues
                                Where item.SystemCheckTableKey = emf.SystemCheckTableKey
                If emf IsNot Nothing AndAlso findLimit.Any Then
                    Dim limitValue As FixedLimitValue = findLimit.First
                    Dim pmvIuLength As Decimal = 0
                    For Each iu As IndoorUnit In _indoorUnits
                        pmvIuLength += iu.PMVtoIULength
                    Next
                    If emf.CapacityCode = 5 Then
                        Select Case pmvIuLength
                            Case Is > 35
                                '冷媒管総長がPMV to IU Lengthの総和が20mを越える場合
                                _splCondi = True
                                temp = limitValue.Limit3
                            Case Is > 20
                                _splCondi = True
                                temp = limitValue.Limit2
                        End Select
                    ElseIf emf.CapacityCode = 6 Then
                        Select Case pmvIuLength
                            Case Is > 20
                                '冷媒管総長がPMV to IU Lengthの総和が20mを越える場合
                                _splCondi = True
                                temp = limitValue.Limit5
                            Case Is <= 20
                                _splCondi = True
                                temp = limitValue.Limit4
                        End Select
                    Else
                        ' Other capacity codes return the current value here, skipping every later
                        ' step.
                        Return temp
                    End If
                End If

        End Select
        ' Under the new U-type logic, more control boards than MaxIndoorunits forces
        ' MaxCapacityRatio2, unless the system is an all-fresh U type.
        If ApplyUTypeAFA_NewLogic AndAlso emf IsNot Nothing AndAlso Not isUtypeAllFresh() AndAlso ControlBoardCount(False) > emf.MaxIndoorunits Then
            _splCondi = True
            temp = emf.MaxCapacityRatio2
        End If

        Dim count As Integer = 0
        ' The smart-cassette caps only lower the value, to at most 110 and then at most 105.
        If IsAnySmartCassette_MiNi2Fan(count) Then
            temp = Math.Min(temp, 110)
        End If

        If IsMixedSmartCassette() Then
            temp = Math.Min(temp, 105)
        End If

        ' A single-connect system is forced to 100 after the caps above, whatever came before.
        If GetSingleConnectSystemCheckKey(False) <> SystemCheckLeastKeys.None Then
            _splCondi = True
            temp = 100
        End If
        ' The Condi2 of check item 1003 acts as an indoor capacity code. When every indoor unit
        ' has that code, the ratio becomes floor(UpperLimit × Condi2 / master capacity code ×
        ' 100). For example, 4 × 2.8 / 10 × 100 = 112.
        If _systemDivision IsNot Nothing Then
            'R32MiniSMMS true wanted capacity condi
            If _systemDivision.SystemCategoryKey = SystemTypeKeys.MiNi_SMMS_R32_2series Then
                Dim checkItem As SystemCheckList.CheckItem = Nothing
                If ErrorCheckClass.Results.GetItemByItemKey(1003, checkItem) Then
                    Dim value As Decimal = checkItem.LimitItem.Condi2
                    If value <> 0 Then
                        If IsAllSameCapacityIndoorunits(value) AndAlso checkItem.UpperLimit > 0 AndAlso emf IsNot Nothing Then
                            Dim constCapa As Integer = checkItem.UpperLimit
                            Dim LimitCapaTotal As Decimal = constCapa * value
                            Dim modelCapa As Decimal = emf.CapacityCode
                            temp = Math.Floor(((LimitCapaTotal / modelCapa) * 100))
                        End If
                    End If
                End If
            End If
        End If

        ' An override record 1013, or failing that 1078, with an UpperLimit replaces everything
        ' computed above, but only on paths that reach this point.
        Dim cRNewrecord = Me.LimitOverrides.Find(1013)
        If cRNewrecord Is Nothing Then
            cRNewrecord = Me.LimitOverrides.Find(1078)
        End If
        If cRNewrecord IsNot Nothing Then
            If cRNewrecord.UpperLimit IsNot Nothing Then
                temp = cRNewrecord.UpperLimit.Value
            End If
        End If

        Return temp
    End Function
#End Region

    ''' <summary>
    ''' An empty or Nothing indoor-unit list gives False rather than a vacuous True.
    ''' </summary>
    Public Function IsAllSameCapacityIndoorunits(ByVal capacityCode As Decimal) As Boolean
        If IndoorUnits IsNot Nothing AndAlso
            IndoorUnits.Any AndAlso
            IndoorUnits.All(Function(iu) iu.Master(False).CapacityCode = capacityCode) Then

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns 0 when no master is found. Uses the same H2 test and -99999 convention as
    ''' GetCapacityRatioMax.
    ''' </summary>
    Public Function GetCapacityRankMax(Optional ByVal fixedOu As FixedOutdoorUnit = Nothing, Optional ByVal h2Value As Decimal = -99999) As Decimal
        Dim temp As Decimal = 0

        Dim emf = fixedOu
        If emf Is Nothing Then
            emf = GetSystemOuMaster()
            If emf Is Nothing Then
                Return temp
            End If
        End If

        'H2long > 15m以上か
        Dim h2CondiOver15 As Boolean = False
        Dim h2Condi15 As Decimal = 15
        If h2Value = -99999 Then
            For Each item As SystemCheckList.CheckItem In ErrorCheckClass.Results.Values
                If item.ItemKey = 1035 Then
                    If item.Value > h2Condi15 Then
                        h2CondiOver15 = True
                    End If
                    Exit For
                End If
            Next
        ElseIf h2Value > h2Condi15 Then
            h2CondiOver15 = True
        End If
        If h2CondiOver15 Then
            temp = emf.TotalRankOver15
        Else
            Dim iuCapacityRank As Decimal = 0
            For Each iu As IndoorUnit In _indoorUnits.Where(Function(iuFind) iuFind.Master(False).CapacityRank > 0)
                iuCapacityRank += iu.Master(False).CapacityRank
            Next
            ' Only units with a positive rank are summed. For example, with TotalRankLess15_2 at
            ' 110, a sum of 100 gives 110 and a sum of 120 falls back to TotalRankLess15_1.
            If emf.TotalRankLess15_2 >= iuCapacityRank Then
                temp = emf.TotalRankLess15_2
            Else
                temp = emf.TotalRankLess15_1
            End If
        End If

        ' The rank follows the equivalent-capacity result. The ratio is recomputed with the
        ' system's own master and check-result H2, not the fixedOu and h2Value passed in, and this
        ' call resets _splCondi again.
        If _splCondi Then
            'RANKは等価冷房能力の計算結果に従っている。
            'この例では等価冷房能力の結果、容量比120％でSplになっているため
            'RANK110ではなく、RANK120として扱う。
            Dim wrkSplCndi As Boolean = False
            Dim wrkCapacityRatioMax As Decimal = GetCapacityRatioMax(Nothing, -99999, wrkSplCndi)
            temp = emf.GetRankParcent(wrkCapacityRatioMax, wrkSplCndi)
        End If

        Return temp
    End Function

#Region "Properties"

    ''' <summary>
    ''' Returns -1 for an empty list. Each unit's highest point adds a positive PMV elevation and
    ''' its lowest point adds a negative one. The larger of the overall highest point and the
    ''' absolute lowest point is returned, so elevations of 3 and -5 give 5.
    ''' </summary>
    Public Function GetElevDiff_H1() As Decimal
        If IndoorUnits IsNot Nothing AndAlso IndoorUnits.Count = 0 Then
            Return -1
        End If

        ' These start at the smallest and largest Decimal values, so the first unit always
        ' replaces them.
        Dim elevMax As Decimal = New Decimal(-1, -1, -1, True, 0)
        Dim elevMin As Decimal = New Decimal(-1, -1, -1, False, 0)
        For Each iu As IndoorUnit In IndoorUnits
            Dim max As Decimal = iu.Elevation
            If iu.PMVConnect = True Then
                If iu.PMVElevation > 0 Then
                    max += iu.PMVElevation
                End If
            End If

            Dim min As Decimal = iu.Elevation
            If iu.PMVConnect = True Then
                If iu.PMVElevation < 0 Then
                    min += iu.PMVElevation
                End If
            End If

            elevMax = Math.Max(elevMax, max)
            elevMin = Math.Min(elevMin, min)
        Next
        Return Math.Max(elevMax, Math.Abs(elevMin))
    End Function

    'SHRM-uMixed Condition001
    Public Function is_IorU_MixedAFA() As Integer
        ' Gives 0 outside the Japanese region, and also unless some but not all indoor units are
        ' small fresh-air influence types. Otherwise the SMMS-u family gives 1, the SMMS-i family
        ' gives 2 and any other category gives 0.
        Dim rtn As Integer = 0

        If GetBuildRegionKey() <> FirstRegionKeys.Japanese Then
            Return rtn
        End If
        Dim findMixedAfa = From iu In _indoorUnits
                           Where iu.Master(False).IsSmallFreshAirInfluence
        If findMixedAfa.Any AndAlso _indoorUnits.Count > findMixedAfa.Count Then
            If _systemDivision IsNot Nothing Then
                Select Case _systemDivision.SystemCategoryKey
                    Case SystemTypeKeys.SMMS_u_HiCOP, SystemTypeKeys.SMMS_u, SystemTypeKeys.SMMS_u_HiCOP_SE, SystemTypeKeys.SMMS_u_SE_Basic
                        rtn = 1
                    Case SystemTypeKeys.SMMS_i, SystemTypeKeys.SMMS_i_Flex, SystemTypeKeys.SMMS_i_Renewal
                        rtn = 2
                End Select
            End If
        End If
        Return rtn
    End Function

    ''' <summary>
    ''' A non-zero high-ambient maximum replaces the normal value when IsHighAmbient is set. With no
    ''' master found, 0 is returned.
    ''' </summary>
    Public Function GetCapacityRatioLess15(Optional ByVal fixedOu As FixedOutdoorUnit = Nothing) As Decimal
        Dim value As Decimal = 0
        Dim fixedOuTarget = fixedOu
        If fixedOuTarget Is Nothing Then
            fixedOuTarget = GetSystemOuMaster()
        End If
        If fixedOuTarget IsNot Nothing Then
            If IsHighAmbient AndAlso fixedOuTarget.HiAmbientCapaMax <> 0 Then
                Return fixedOuTarget.HiAmbientCapaMax
            Else
                Return fixedOuTarget.CapacityRatioLess15
            End If
        End If
        Return value
    End Function

    ''' <summary>
    ''' Same as the 15-or-less helper but with the over-15 fields; returns 0 with no master.
    ''' </summary>
    Public Function GetCapacityRatioOver15(Optional ByVal fixedOu As FixedOutdoorUnit = Nothing) As Decimal
        Dim value As Decimal = 0
        Dim fixedOuTarget = fixedOu
        If fixedOuTarget Is Nothing Then
            fixedOuTarget = GetSystemOuMaster()
        End If
        If fixedOuTarget IsNot Nothing Then
            If IsHighAmbient AndAlso fixedOuTarget.HiAmbientCapaMaxH2over15 <> 0 Then
                Return fixedOuTarget.HiAmbientCapaMaxH2over15
            Else
                Return fixedOuTarget.CapacityRatioOver15
            End If
        End If
        Return value
    End Function

#End Region

#Region "RoofTop"
    ''' <summary>
    ''' True only when both the outdoor and indoor unit lists exist and are non-empty. The AndAlso
    ''' chain keeps Count from being read on Nothing.
    ''' </summary>
    Private Function ProcessingPremiseCheck_RoofTop() As Boolean
        Dim isPremise As Boolean = True
        If OutdoorUnits Is Nothing Then
            isPremise = False
        End If
        If isPremise AndAlso OutdoorUnits.Count = 0 Then
            isPremise = False
        End If
        If isPremise AndAlso IndoorUnits Is Nothing Then
            isPremise = False
        End If
        If isPremise AndAlso IndoorUnits.Count = 0 Then
            isPremise = False
        End If
        Return isPremise
    End Function

    Private Function GetCapacityRatioMax_RoofTop(ByRef value As Decimal) As Boolean
        Dim rtn As Boolean = False
        'NOCODE
        Return rtn
    End Function

    Private Function GetGasPipingDiameter_RoofTop(ByRef value As Decimal) As Decimal
        Dim rtn As Boolean = False
        'NOCODE
        Return rtn
    End Function

#End Region

#Region "AutoSize"
    ''' <summary>A visible model of the given system division.</summary>
    Private Function IsSuitableClassification(ByVal units As FixedOutdoorUnits, ByVal item As FixedOutdoorUnit, ByVal sysDiv As FixedSystemDivision, ByVal doc As Document) As Boolean
        Return item.HideFlag = False AndAlso sysDiv IsNot Nothing AndAlso item.DivisionKey = sysDiv.Key
    End Function

    ''' <summary>
    ''' Candidates are visible models of this system's category and division with a positive
    ''' capacity code, taken in Order. Calling GetCapacityRatioMax here also resets _splCondi.
    ''' </summary>
    Public Function GetNextMinimumCapacityNew(ByVal iuCoolCodeSum As Decimal, ByVal H2 As Decimal) As List(Of FixedOutdoorUnit)
        Dim rtn As New List(Of FixedOutdoorUnit)
        If _systemDivision Is Nothing Then Return rtn
        If Document Is Nothing Then Return rtn

        Dim findOuModel = From item As FixedOutdoorUnit In FixedDatas.OutdoorUnits
                          Where FixedDatas.IsIncludeSystemTypeKey(item.SystemTypeKeys, _systemDivision.SystemCategoryKey) AndAlso
                                MyClass.IsSuitableClassification(FixedDatas.OutdoorUnits, item, _systemDivision, Document) AndAlso
                                item.CapacityCode > 0
                          Order By item.Order

        If findOuModel.Any = False Then
            Return rtn
        End If

        '「冷房能力合計」<=「能力コード」✕使用率
        Dim capacityRatio As Decimal = Math.Min(_autoSizeCapacityRatio, GetCapacityRatioMax(Nothing, H2))
        Dim resultList As New SortedList(Of Decimal, FixedOutdoorUnit)
        Dim capacityList As New SortedList(Of Decimal, FixedOutdoorUnit)
        Dim iuMaxCapa As Decimal = 0
        For Each iu As IndoorUnit In _indoorUnits
            If iu.Master(False) IsNot Nothing Then
                iuMaxCapa = Math.Max(iuMaxCapa, iu.Master(False).CapacityCode)
            End If
        Next
        For Each ouitem In findOuModel
            ' Only the first model in Order for each capacity code is considered. A later model
            ' with the same code is skipped even when the first was rejected by MaxIndoorCapCode.
            If capacityList.ContainsKey(ouitem.CapacityCode) = False Then
                capacityList.Add(ouitem.CapacityCode, ouitem)
                If iuCoolCodeSum / ouitem.CapacityCode <= capacityRatio / 100 Then
                    'check iu max capa
                    Dim setMod As Boolean = True
                    ' A MaxIndoorCapCode of 0 means the model has no limit on the largest indoor
                    ' unit.
                    If ouitem.MaxIndoorCapCode <> 0 Then
                        If ouitem.MaxIndoorCapCode < iuMaxCapa Then
                            setMod = False
                        End If
                    End If
                    If setMod Then
                        If resultList.ContainsKey(ouitem.CapacityCode) = False Then
                            resultList.Add(ouitem.CapacityCode, ouitem)
                        End If
                    End If
                End If
            End If
        Next

        ' Qualifying models come back sorted by ascending capacity code, because the SortedList is
        ' keyed by code.
        If resultList.Any Then
            Return resultList.Values.ToList
        End If

        If capacityList.Any = False Then
            Return rtn
        End If

        ' When no model qualifies, only the one with the largest capacity code is returned.
        rtn.Add(capacityList.Last.Value)

        Return rtn
    End Function

#End Region

End Class
