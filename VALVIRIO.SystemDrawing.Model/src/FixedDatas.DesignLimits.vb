' Works out the allowed minimum and maximum for each design-condition temperature or humidity. It
' layers the values in a fixed order: DefaultValues first, then the system division, then the
' outdoor unit, then special cases, then a LimitOverride entry. Where a bound depends on a second
' reading, GetODBTMax and GetIWBTMax choose a unit or division parameter set through the
' GetMaxParams helpers and clip the bound along a diagonal between two corner points. The four
' FlexAir functions do a similar straight-line clip for division keys 6001 and 6002, using rows
' from FlexAirConditionRanges. Most unit and division fields use 999999 to mean unset, and the
' high-ambient fields use 0.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Partial Public Module FixedDatas

    ''' <summary>
    ''' Fills min and max for one design-condition type. Each listed case first seeds both from
    ''' DefaultValues, so the incoming values only matter for Case Else. tempPlam is the paired
    ''' reading: the outdoor dry bulb when deriving the indoor wet-bulb cap, and the indoor wet bulb
    ''' when deriving the outdoor dry-bulb cap. lo is dereferenced in every listed case, so it must
    ''' not be Nothing. us is only read when an override carries both bounds.
    ''' </summary>
    Public Sub GetDesignConditionMinMax(ByVal type As GlobalModule.DesignConditionTypes,
                                        ByVal tempPlam As Decimal,
                                        ByVal div As FixedSystemDivision,
                                        ByVal fOu As FixedOutdoorUnit,
                                        ByVal lo As LimitOverrides,
                                        ByVal us As UnitSetting,
                                        ByRef min As Decimal,
                                        ByRef max As Decimal,
                                        Optional ByVal isHighAmbient As Boolean = False,
                                        Optional ByVal iuCount As Integer = 0,
                                        Optional ByVal ts As TubingSystem = Nothing,
                                        Optional ByVal isDuctSensibleLimit As Boolean = False)

        'EXC-871　Hiệu chỉnh theo FMK-800
        Dim hasFixedDiv As Boolean = (div IsNot Nothing)                       'division_key is not null
        ' Free-combination and free-preset units count as no fixed unit, so their limits come from
        ' the division only. The IMS flag below ignores those two flags, but it is only used where
        ' hasFixedOu is already True.
        Dim hasFixedOu As Boolean = (fOu IsNot Nothing AndAlso Not fOu.isFreeCombiSetUnit AndAlso Not fOu.isFreePresetData)  'outdoor_key is not null
        Dim hasFixedOu_IMS As Boolean = (fOu IsNot Nothing AndAlso fOu.IsIMS)

        Select Case type
            ' Order matters here: set division values replace the defaults, and a set unit value
            ' then replaces the division value, so the unit wins when both exist. For example, a
            ' default max of 32, a division CoolIuDBMax of 999999 and a unit CoolIuDBMax of 30
            ' give a max of 30.
            Case GlobalModule.DesignConditionTypes.IndoorDBCooling
                min = DefaultValues(29).Value
                max = DefaultValues(30).Value
                If hasFixedDiv Then
                    min = If(div.CoolIuDBMin <> 999999, div.CoolIuDBMin, min)
                    max = If(div.CoolIuDBMax <> 999999, div.CoolIuDBMax, max)
                End If
                If hasFixedOu Then
                    ' With high ambient on, a non-zero high-ambient bound takes priority over the
                    ' ordinary unit bound. A zero there falls back to the 999999 check on the
                    ' normal field.
                    If isHighAmbient AndAlso fOu.HiAmbientDBMin <> 0 Then
                        min = fOu.HiAmbientDBMin
                    Else
                        min = If(fOu.CoolIuDBMin <> 999999, fOu.CoolIuDBMin, min)
                    End If
                    If isHighAmbient AndAlso fOu.HiAmbientDBMax <> 0 Then
                        max = fOu.HiAmbientDBMax
                    Else
                        max = If(fOu.CoolIuDBMax <> 999999, fOu.CoolIuDBMax, max)
                    End If
                End If

                ' The duct-sensible entries are applied after all unit values, so when present
                ' they replace them. A missing key leaves the bound as computed so far.
                If isDuctSensibleLimit Then
                    If DefaultValues.ContainsKey(170) Then
                        min = DefaultValues(170).Value
                    End If
                    If DefaultValues.ContainsKey(171) Then
                        max = DefaultValues(171).Value
                    End If
                End If

                ' Runs last so that an override with both bounds beats everything above. An
                ' override with only one bound set changes nothing.
                GetLimitOverValue(lo.Find(10010), us, min, max)
            ' The maximum here is not a stored value. It is derived through GetIWBTMax from the
            ' outdoor dry bulb passed as tempPlam. With neither a unit nor a division, the default
            ' maximum stays.
            Case GlobalModule.DesignConditionTypes.IndoorWBCooling
                min = DefaultValues(31).Value
                max = DefaultValues(32).Value
                ' The minimum comes from the unit when a fixed unit exists, and the division is
                ' consulted only when there is none, so division and unit minima never mix. A
                ' non-zero high-ambient minimum replaces the unit minimum even when the unit
                ' minimum is set.
                If hasFixedOu Then
                    If fOu.CoolIuWBMin <> 999999 Then
                        min = fOu.CoolIuWBMin
                    End If
                    If isHighAmbient AndAlso fOu.HighAmbientWBMin <> 0 Then
                        min = fOu.HighAmbientWBMin
                    End If
                Else
                    If hasFixedDiv AndAlso div.CoolIuWBMin <> 999999 Then
                        min = div.CoolIuWBMin
                    End If
                End If
                If hasFixedOu Then
                    max = GetIWBTMax(tempPlam, -1, fOu.Key, hasFixedOu_IMS, isHighAmbient)
                Else
                    If hasFixedDiv Then
                        max = GetIWBTMax(tempPlam, div.Key, -1, False, False)
                    End If
                End If
                GetLimitOverValue(lo.Find(10011), us, min, max)
            ' Relative humidity uses no unit or division data at all: only the defaults, the
            ' duct-sensible entries and the override.
            Case GlobalModule.DesignConditionTypes.IndoorRHCooling
                min = DefaultValues(33).Value
                max = DefaultValues(34).Value
                If isDuctSensibleLimit Then
                    If DefaultValues.ContainsKey(172) Then
                        min = DefaultValues(172).Value
                    End If
                    If DefaultValues.ContainsKey(173) Then
                        max = DefaultValues(173).Value
                    End If
                End If
                GetLimitOverValueRH(lo.Find(10012), min, max)
            ' Each bound is taken from the unit if its field is set, otherwise from the division
            ' if set, otherwise the default remains. Min and max are resolved independently, so
            ' the unit can supply one bound and the division the other.
            Case GlobalModule.DesignConditionTypes.IndoorDBHeating
                min = DefaultValues(35).Value
                max = DefaultValues(36).Value
                If hasFixedOu AndAlso fOu.HeatIuDBMin <> 999999 Then
                    min = fOu.HeatIuDBMin
                Else
                    If hasFixedDiv AndAlso div.HeatIuDBMin <> 999999 Then
                        min = div.HeatIuDBMin
                    End If
                End If

                If hasFixedOu AndAlso fOu.HeatIuDBMax <> 999999 Then
                    max = fOu.HeatIuDBMax
                Else
                    If hasFixedDiv AndAlso div.HeatIuDBMax <> 999999 Then
                        max = div.HeatIuDBMax
                    End If
                End If
                ' A tubing system flagged isTCEU0_10V forces the minimum to 12, whatever the unit
                ' data says. This step comes before the override, so a full override can still
                ' replace it.
                If ts IsNot Nothing AndAlso ts.isTCEU0_10V Then
                    min = 12
                End If
                GetLimitOverValue(lo.Find(10013), us, min, max)
            ' The minimum follows the unit-then-division fallback. The maximum is derived through
            ' GetODBTMax from the indoor wet bulb in tempPlam, with high ambient always passed as
            ' False, unlike the wet-bulb case.
            Case GlobalModule.DesignConditionTypes.OutDoorDBCooling
                min = DefaultValues(41).Value
                max = DefaultValues(42).Value
                If hasFixedOu AndAlso fOu.CoolOuDBMin <> 999999 Then
                    min = fOu.CoolOuDBMin
                Else
                    If hasFixedDiv AndAlso div.CoolOuDBMin <> 999999 Then
                        min = div.CoolOuDBMin
                    End If
                End If

                If hasFixedOu Then
                    max = GetODBTMax(tempPlam, -1, fOu.Key, hasFixedOu_IMS, False)
                Else
                    If hasFixedDiv Then
                        max = GetODBTMax(tempPlam, div.Key, -1, False, False)
                    End If
                End If
                GetLimitOverValue(lo.Find(10014), us, min, max)
            ' Uses the same independent unit-then-division fallback for each bound as the indoor
            ' heating case, with no derived maximum.
            Case GlobalModule.DesignConditionTypes.OutDoorWBHeating
                min = DefaultValues(49).Value
                max = DefaultValues(50).Value
                If hasFixedOu AndAlso fOu.HeatOuWBMin <> 999999 Then
                    min = fOu.HeatOuWBMin
                Else
                    If hasFixedDiv AndAlso div.HeatOuWBMin <> 999999 Then
                        min = div.HeatOuWBMin
                    End If
                End If
                If hasFixedOu AndAlso fOu.HeatOuWBMax <> 999999 Then
                    max = fOu.HeatOuWBMax
                Else
                    If hasFixedDiv AndAlso div.HeatOuWBMax <> 999999 Then
                        max = div.HeatOuWBMax
                    End If
                End If
                GetLimitOverValue(lo.Find(10015), us, min, max)
            ' The intake-air cases read only division fields; outdoor unit data plays no part in
            ' them.
            Case GlobalModule.DesignConditionTypes.IntakeAirWBCooling
                min = DefaultValues(88).Value
                max = DefaultValues(89).Value

                If hasFixedDiv AndAlso div.IntakeAirCoolWBMin <> 999999 Then
                    min = div.IntakeAirCoolWBMin
                End If
                If hasFixedDiv AndAlso div.IntakeAirCoolWBMax <> 999999 Then
                    max = div.IntakeAirCoolWBMax
                End If

                GetLimitOverValue(lo.Find(10016), us, min, max)
            Case GlobalModule.DesignConditionTypes.IntakeAirDBHeating
                min = DefaultValues(92).Value
                max = DefaultValues(93).Value
                If hasFixedDiv AndAlso div.IntakeAirHeatDBMin <> 999999 Then
                    min = div.IntakeAirHeatDBMin
                    ' The indoor-unit count matters only when the division supplies a minimum.
                    ' With more than four units that minimum becomes -5, so iuCount 5 gives -5
                    ' while iuCount 4 keeps the division value. A default minimum is never
                    ' replaced by -5.
                    If iuCount > 4 Then
                        min = -5
                    End If
                End If
                If hasFixedDiv AndAlso div.IntakeAirHeatDBMax <> 999999 Then
                    max = div.IntakeAirHeatDBMax
                End If
                GetLimitOverValue(lo.Find(10017), us, min, max)
            Case GlobalModule.DesignConditionTypes.IntakeAirDBCooling
                min = DefaultValues(86).Value
                max = DefaultValues(87).Value

                If hasFixedDiv AndAlso div.IntakeAirCoolDBMin <> 999999 Then
                    min = div.IntakeAirCoolDBMin
                End If
                If hasFixedDiv AndAlso div.IntakeAirCoolDBMax <> 999999 Then
                    max = div.IntakeAirCoolDBMax
                End If
                GetLimitOverValue(lo.Find(10018), us, min, max)
            Case GlobalModule.DesignConditionTypes.IntakeAirRHCooling
                min = DefaultValues(90).Value
                max = DefaultValues(91).Value

                If hasFixedDiv AndAlso div.IntakeAirRHMin <> 999999 Then
                    min = div.IntakeAirRHMin
                End If
                If hasFixedDiv AndAlso div.IntakeAirRHMax <> 999999 Then
                    max = div.IntakeAirRHMax
                End If
                GetLimitOverValueRH(lo.Find(10019), min, max)
            ' Any other type assigns nothing, so min and max keep what the caller passed in.
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Replaces both bounds only when the override exists and carries both a lower and an upper
    ''' limit. The stored limits are converted from the base unit through us as temperatures, so us
    ''' must not be Nothing whenever such an override exists.
    ''' </summary>
    Public Sub GetLimitOverValue(limit As LimitOverride, ByVal us As UnitSetting, ByRef min As Decimal, ByRef max As Decimal)
        If limit IsNot Nothing Then
            If limit.LowerLimit IsNot Nothing Then
                If limit.UpperLimit IsNot Nothing Then
                    min = us.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, limit.LowerLimit.Value)
                    max = us.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, limit.UpperLimit.Value)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies a relative-humidity override only when both bounds are set. Percentages are
    ''' used as stored, without unit conversion.
    ''' </summary>
    Private Sub GetLimitOverValueRH(limit As LimitOverride, ByRef min As Decimal, ByRef max As Decimal)
        If limit IsNot Nothing AndAlso limit.LowerLimit IsNot Nothing AndAlso limit.UpperLimit IsNot Nothing Then
            min = limit.LowerLimit.Value
            max = limit.UpperLimit.Value
        End If
    End Sub

    ''' <summary>
    ''' Returns the outdoor dry-bulb maximum for a given indoor wet bulb. It takes its parameter set
    ''' from the outdoor unit when fouId is given, otherwise from division sdvId. At or below the
    ''' first corner it keeps the plain maximum, at or above the second corner it returns that
    ''' corner's value, and between the corners it interpolates. With fouId and sdvId both -1, every
    ''' parameter stays 0 and the result is 0.
    ''' </summary>
    Public Function GetODBTMax(ByVal IWBT As Decimal, ByVal sdvId As Integer, Optional ByVal fouId As Integer = -1, Optional ByVal isIMS As Boolean = False, Optional ByVal isHighAmbient As Boolean = False) As Decimal
        Dim nRet As Decimal
        Dim plainMax As Decimal = 0
        Dim fOu As FixedOutdoorUnit = Nothing
        Dim fDiv As FixedSystemDivision = Nothing
        Dim ODBT_Max1 As Decimal = 0   ' [m])
        Dim ODBT_Max2 As Decimal = 0   ' [p])
        Dim IWBT_Max1 As Decimal = 0   ' [n])
        Dim IWBT_Max2 As Decimal = 0   ' [o])

        ' fouId takes precedence over sdvId. IMS units come from a separate lookup. A non-IMS key
        ' that is not in OutdoorUnits leaves fOu as Nothing, which also yields 0.
        If fouId <> -1 Then     '屋外機選択
            If isIMS Then
                fOu = FixedDatas.OutdoorUnits.GetIMSUnit(fouId)
            ElseIf FixedDatas.OutdoorUnits.Contains(fouId) Then
                fOu = FixedDatas.OutdoorUnits(fouId)
            End If
            If fOu IsNot Nothing Then
                fDiv = fOu.Division
                ' A unit with its own outdoor dry-bulb maximum uses the unit parameter set.
                ' Otherwise the unit's division parameters are used, and with no division
                ' everything stays 0.
                If fOu.CoolOuDBMax <> 999999 Then
                    GetMaxParamsFOU_OD(fOu, isHighAmbient, plainMax, ODBT_Max1, ODBT_Max2, IWBT_Max1, IWBT_Max2)
                ElseIf fDiv IsNot Nothing Then
                    GetMaxParamsSdv_OD(fDiv, fOu, isHighAmbient, plainMax, ODBT_Max1, ODBT_Max2, IWBT_Max1, IWBT_Max2)
                End If
            End If
        ElseIf sdvId <> -1 Then     '系統選択
            ' No unit exists on this path, so fOu is Nothing. The division helper reads its fou
            ' argument only when isHighAmbient is True.
            fDiv = FixedDatas.SystemDivisions(sdvId)
            GetMaxParamsSdv_OD(fDiv, fOu, isHighAmbient, plainMax, ODBT_Max1, ODBT_Max2, IWBT_Max1, IWBT_Max2)
        End If

        ' 規制対象外
        If IWBT_Max1 = 0 OrElse ODBT_Max2 = 0 Then
            Return plainMax
        End If

        ' For example, with IWBT_Max1 22 and IWBT_Max2 24: IWBT 21 returns plainMax, IWBT 25
        ' returns ODBT_Max2, and IWBT 23 reaches the interpolation.
        If IWBT <= IWBT_Max1 Then
            Return plainMax
        ElseIf IWBT_Max2 <= IWBT Then
            Return ODBT_Max2
        Else
            ' Straight line from (IWBT_Max1, ODBT_Max1) to (IWBT_Max2, ODBT_Max2). With ODBT_Max1
            ' 43 and ODBT_Max2 35, the slope is (35 - 43) / (24 - 22) = -4, so IWBT 23 gives -4 *
            ' 1 + 43 = 39.
            Dim denominator = (IWBT_Max2 - IWBT_Max1)
            Dim numerator = (ODBT_Max2 - ODBT_Max1)

            If denominator <> 0 Then
                nRet = ((numerator / denominator) * (IWBT - IWBT_Max1)) + ODBT_Max1
            Else
                nRet = plainMax
            End If

            Return nRet
        End If
    End Function

    ''' <summary>
    ''' Mirror of GetODBTMax: returns the indoor wet-bulb maximum for a given outdoor dry bulb,
    ''' using the IW parameter sets. At or above ODBT_Max1 it returns IWBT_Max1, at or below
    ''' ODBT_Max2 it returns IWBT_Max2, and between the two it interpolates along the same diagonal.
    ''' </summary>
    Public Function GetIWBTMax(ByVal ODBT As Decimal, ByVal sdvId As Integer, Optional ByVal fouId As Integer = -1, Optional ByVal isIMS As Boolean = False, Optional ByVal isHighAmbient As Boolean = False) As Decimal
        Dim nRet As Decimal
        Dim plainMax As Decimal = 0
        Dim fOu As FixedOutdoorUnit = Nothing
        Dim fDiv As FixedSystemDivision = Nothing
        Dim ODBT_Max1 As Decimal = 0    ' [m] 
        Dim ODBT_Max2 As Decimal = 0    ' [p] 
        Dim IWBT_Max1 As Decimal = 0    ' [n] 
        Dim IWBT_Max2 As Decimal = 0    ' [o] 

        If fouId <> -1 Then     '屋外機選択
            If isIMS Then
                fOu = FixedDatas.OutdoorUnits.GetIMSUnit(fouId)
            Else
                ' fouId must name an existing unit here, because the result is dereferenced on the
                ' next line.
                fOu = FixedDatas.OutdoorUnits(fouId)
            End If
            fDiv = fOu.Division

            GetMaxParamsFOU_IW(fOu, isHighAmbient, plainMax, ODBT_Max1, ODBT_Max2, IWBT_Max1, IWBT_Max2)
        ElseIf sdvId <> -1 Then     '系統選択
            fDiv = FixedDatas.SystemDivisions.Item(sdvId)
            GetMaxParamsSdv_IW(fDiv, fOu, isHighAmbient, plainMax, ODBT_Max1, ODBT_Max2, IWBT_Max1, IWBT_Max2)
        End If

        ' 規制対象外
        If IWBT_Max1 = 0 OrElse ODBT_Max2 = 0 Then
            Return plainMax
        End If

        If ODBT_Max1 <= ODBT Then                   '処理①：係数[p]以下なら、処理を抜けます。
            Return IWBT_Max1
        ElseIf ODBT <= ODBT_Max2 Then               '処理②：係数[o]以上なら、処理を抜けます。
            Return IWBT_Max2
        Else
            ' Only reached when ODBT_Max2 < ODBT < ODBT_Max1, so the denominator is positive. With
            ' ODBT_Max1 43, ODBT_Max2 35, IWBT_Max1 22, IWBT_Max2 24 and ODBT 39: (22 - 24) / (43
            ' - 35) = -0.25, times (39 - 35) gives -1, plus 24 gives 23, the inverse of the
            ' GetODBTMax example.
            Dim denominator = (ODBT_Max1 - ODBT_Max2)
            Dim numerator = (IWBT_Max1 - IWBT_Max2)

            ' When both corner wet bulbs are equal the numerator is 0, and plainMax is returned.
            If numerator <> 0 Then
                nRet = ((numerator / denominator) * (ODBT - ODBT_Max2)) + IWBT_Max2
            Else
                nRet = plainMax
            End If

            Return nRet
        End If
    End Function

    ''' <summary>
    ''' The _OD and _IW wrappers differ only in the IsForOU flag. That flag decides whether plainMax
    ''' is the outdoor dry-bulb or the indoor wet-bulb maximum; the four corner values are filled
    ''' the same way for both.
    ''' </summary>
    Private Sub GetMaxParamsFOU_OD(ByVal fou As FixedOutdoorUnit, ByVal isHighAmbient As Boolean, ByRef plainMax As Decimal, ByRef ODBT_Max1 As Decimal, ByRef ODBT_Max2 As Decimal, ByRef IWBT_Max1 As Decimal, ByRef IWBT_Max2 As Decimal)
        GetMaxParamsFOU(True, isHighAmbient, fou, plainMax, ODBT_Max1, ODBT_Max2, IWBT_Max1, IWBT_Max2)
    End Sub

    Private Sub GetMaxParamsFOU_IW(ByVal fou As FixedOutdoorUnit, ByVal isHighAmbient As Boolean, ByRef plainMax As Decimal, ByRef ODBT_Max1 As Decimal, ByRef ODBT_Max2 As Decimal, ByRef IWBT_Max1 As Decimal, ByRef IWBT_Max2 As Decimal)
        GetMaxParamsFOU(False, isHighAmbient, fou, plainMax, ODBT_Max1, ODBT_Max2, IWBT_Max1, IWBT_Max2)
    End Sub

    ' EXC-871  Hiệu chỉnh theo FMK-800
    Private Sub GetMaxParamsFOU(ByVal IsForOU As Boolean,
                                ByVal isHighAmbient As Boolean,
                                ByVal fou As FixedOutdoorUnit,
                                ByRef plainMax As Decimal,
                                ByRef ODBT_Max1 As Decimal,
                                ByRef ODBT_Max2 As Decimal,
                                ByRef IWBT_Max1 As Decimal,
                                ByRef IWBT_Max2 As Decimal)

        ' Unit values win, then the unit's division, then, for the maxima only, a DefaultValues
        ' entry. fDiv is only read when a unit field holds 999999, but in that case it must not be
        ' Nothing.
        Dim fDiv As FixedSystemDivision = fou.Division

        'パラメータ「(m)（IWBTMax[m],ODBTMax[m]）」
        If (IsForOU) Then
            plainMax = fou.CoolOuDBMax
            If plainMax = 999999 Then plainMax = fDiv.CoolOuDBMax
            ' EXC-871 from FMK-655 using summer model
            If plainMax = 999999 Then plainMax = FixedDatas.DefaultValues(42).Value
        Else    ' Is called for IW calculation
            ' In wet-bulb mode, a non-zero high-ambient maximum beats the normal unit value. With
            ' high ambient on and the result still 999999, the division step is skipped and the
            ' default entry is used directly.
            If isHighAmbient AndAlso fou.HighAmbientWBMax <> 0 Then
                plainMax = fou.HighAmbientWBMax
            Else
                plainMax = fou.CoolIuWBMax
            End If

            If plainMax = 999999 AndAlso Not isHighAmbient Then plainMax = fDiv.CoolIuWBMax
            ' EXC-871 from FMK-655 using summer model
            If plainMax = 999999 Then plainMax = FixedDatas.DefaultValues(32).Value
        End If

        'パラメータ「(m)（IWBTMax[m],ODBTMax[m]）」
        ODBT_Max1 = fou.CoolOuDBMax
        ' ODBT_Max1 goes through the same chain as the outdoor plainMax, so in outdoor mode the
        ' two are equal and the line starts at the plain maximum. The two diagonal values below
        ' have no default. If neither unit nor division sets them, they keep the caller's value,
        ' which is 0 from both callers, and a 0 makes GetODBTMax and GetIWBTMax return plainMax.
        If ODBT_Max1 = 999999 Then ODBT_Max1 = fDiv.CoolOuDBMax
        ' EXC-871 from FMK-655 using summer model
        If ODBT_Max1 = 999999 Then ODBT_Max1 = FixedDatas.DefaultValues(42).Value

        'パラメータ「(p)（IWBTMax2[p],ODBTMax2[p]）」
        If fou.DiagonalUpperRightODB2 <> 999999 Then      '対角線
            ODBT_Max2 = fou.DiagonalUpperRightODB2
        ElseIf fDiv.DiagonalUpperRightODB2 <> 999999 Then
            ODBT_Max2 = fDiv.DiagonalUpperRightODB2
        End If

        'パラメータ「(n)（IWBTMax1[n],ODBTMax1[n]）」
        If fou.DiagonalUpperRightIWB1 <> 999999 Then      '対角線
            IWBT_Max1 = fou.DiagonalUpperRightIWB1
        ElseIf fDiv.DiagonalUpperRightIWB1 <> 999999 Then
            IWBT_Max1 = fDiv.DiagonalUpperRightIWB1
        End If

        'パラメータ「(o)（IWBTMax2[o],ODBTMax2[o]）」
        If isHighAmbient AndAlso (fou.HighAmbientWBMax <> 0) Then
            ' IWBT_Max2 has no default fallback here. When no high-ambient value applies and both
            ' wet-bulb maxima are 999999, it keeps the caller's 0.
            IWBT_Max2 = fou.HighAmbientWBMax
        Else
            If fou.CoolIuWBMax <> 999999 Then   '運転範囲の上限
                IWBT_Max2 = fou.CoolIuWBMax
            ElseIf fDiv.CoolIuWBMax <> 999999 Then
                IWBT_Max2 = fDiv.CoolIuWBMax
            End If
        End If
    End Sub

    ''' <summary>
    ''' Division-only counterparts of the unit helpers. fou is read only when isHighAmbient is True,
    ''' for its high-ambient wet-bulb maximum.
    ''' </summary>
    Private Sub GetMaxParamsSdv_OD(ByVal sdv As FixedSystemDivision, ByVal fou As FixedOutdoorUnit, ByVal isHighAmbient As Boolean, ByRef plainMax As Decimal, ByRef ODBT_Max1 As Decimal, ByRef ODBT_Max2 As Decimal, ByRef IWBT_Max1 As Decimal, ByRef IWBT_Max2 As Decimal)
        GetMaxParamsSDV(True, fou, sdv, isHighAmbient, plainMax, ODBT_Max1, ODBT_Max2, IWBT_Max1, IWBT_Max2)
    End Sub

    Private Sub GetMaxParamsSdv_IW(ByVal sdv As FixedSystemDivision, ByVal fou As FixedOutdoorUnit, ByVal isHighAmbient As Boolean, ByRef plainMax As Decimal, ByRef ODBT_Max1 As Decimal, ByRef ODBT_Max2 As Decimal, ByRef IWBT_Max1 As Decimal, ByRef IWBT_Max2 As Decimal)
        GetMaxParamsSDV(False, fou, sdv, isHighAmbient, plainMax, ODBT_Max1, ODBT_Max2, IWBT_Max1, IWBT_Max2)
    End Sub

    ' EXC-871  Hiệu chỉnh theo FMK-800
    Private Sub GetMaxParamsSDV(ByVal IsForOU As Boolean,
                                ByVal fou As FixedOutdoorUnit,
                                ByVal sdv As FixedSystemDivision,
                                ByVal isHighAmbient As Boolean,
                                ByRef plainMax As Decimal,
                                ByRef ODBT_Max1 As Decimal,
                                ByRef ODBT_Max2 As Decimal,
                                ByRef IWBT_Max1 As Decimal,
                                ByRef IWBT_Max2 As Decimal)

        'パラメータ「(m)（IWBTMax[m],ODBTMax[m]）」
        If IsForOU Then
            ' The outdoor plainMax and ODBT_Max1 both come from the division's outdoor dry-bulb
            ' maximum or the default entry, so they match, as in the unit helper. Unlike that
            ' helper, unset diagonal values become 0 here, and a 999999 IWBT_Max2 is replaced by
            ' the default wet-bulb maximum.
            plainMax = sdv.CoolOuDBMax
            If plainMax = 999999 Then
                ' EXC-871 from FMK-743 using summer model
                plainMax = FixedDatas.DefaultValues(42).Value
            End If
        Else
            ' A non-zero high-ambient value on the unit replaces the division's wet-bulb maximum.
            ' A 999999 from either source then falls back to the default entry.
            If isHighAmbient AndAlso (fou.HighAmbientWBMax <> 0) Then
                plainMax = fou.HighAmbientWBMax
            Else
                plainMax = sdv.CoolIuWBMax
            End If

            If plainMax = 999999 Then
                ' EXC-871 from FMK-743 using summer model
                plainMax = FixedDatas.DefaultValues(32).Value
            End If
        End If
        'パラメータ「(m)（IWBTMax[m],ODBTMax[m]）」
        ODBT_Max1 = sdv.CoolOuDBMax
        If ODBT_Max1 = 999999 Then
            ' EXC-871 from FMK-743 using summer model
            ODBT_Max1 = FixedDatas.DefaultValues(42).Value
        End If
        'パラメータ「(p)（IWBTMax2[p],ODBTMax2[p]）」
        ODBT_Max2 = If((sdv.DiagonalUpperRightODB2 <> 999999), sdv.DiagonalUpperRightODB2, 0)     '対角線
        'パラメータ「(n)（IWBTMax1[n],ODBTMax1[n]）」
        IWBT_Max1 = If((sdv.DiagonalUpperRightIWB1 <> 999999), sdv.DiagonalUpperRightIWB1, 0)     '対角線

        'パラメータ「(o)（IWBTMax2[o],ODBTMax2[o]）」
        If isHighAmbient AndAlso (fou.HighAmbientWBMax <> 0) Then
            IWBT_Max2 = fou.HighAmbientWBMax
        Else
            IWBT_Max2 = sdv.CoolIuWBMax
        End If
        If IWBT_Max2 = 999999 Then
            ' EXC-871 from FMK-743 using summer model
            IWBT_Max2 = FixedDatas.DefaultValues(32).Value
        End If
    End Sub

    ''' <summary>
    ''' For divisions 6001 and 6002 only, derives the outdoor dry-bulb range for a given indoor dry
    ''' bulb. Any other division returns False and leaves rMin and rMax untouched. Otherwise rMin is
    ''' the resolved outdoor minimum. rMax is either the plain outdoor maximum or a point on the
    ''' line from (Range1Table1IDB, outdoor maximum) to (indoor maximum, Range1Table1ODB).
    ''' </summary>
    Public Function GetGetMaxParamsFlexAirIDB_ODB(ByVal div As FixedSystemDivision,
                                                  ByVal fOu As FixedOutdoorUnit,
                                                  ByVal iuKey As Integer,
                                                  ByVal idb As Decimal,
                                                  ByRef rMin As Decimal,
                                                  ByRef rMax As Decimal) As Boolean
        Dim hasFixedDiv As Boolean = (div IsNot Nothing)                       'division_key is not null
        Dim hasFixedOu As Boolean = (fOu IsNot Nothing)  'outdoor_key is not null

        Dim divKey As Integer = 0
        If hasFixedDiv Then divKey = div.Key
        ' An outdoor unit's DivisionKey replaces the division's key. When both are passed, the
        ' unit decides which division is checked and which FlexAir row is looked up; with no unit,
        ' ouKey stays 0.
        If hasFixedOu Then divKey = fOu.DivisionKey
        Dim ouKey As Integer = 0
        If fOu IsNot Nothing Then ouKey = fOu.Key

        '条件 「系統員番号が対象外の系統連番なら、処理を終えます。」
        If (divKey <> 6001) AndAlso (divKey <> 6002) Then
            ' số thứ tự của hệ thống không nằm trong phạm vi tìm kiếm
            Return False
        End If

        ' Set division values replace these defaults, and set unit values then replace those, so
        ' the unit wins. valIdbMax is the indoor bound that closes the sloped segment.
        Dim valOdbMin = FixedDatas.DefaultValues(41).Value
        Dim valOdbMax = FixedDatas.DefaultValues(42).Value
        Dim valIdbMax = FixedDatas.DefaultValues(30).Value

        If hasFixedDiv Then
            valOdbMin = If(div.CoolOuDBMin <> 999999, div.CoolOuDBMin, valOdbMin)   '制限すべき室外側設計条件
            valOdbMax = If(div.CoolOuDBMax <> 999999, div.CoolOuDBMax, valOdbMax)
            valIdbMax = If(div.CoolIuDBMax <> 999999, div.CoolIuDBMax, valIdbMax)   '運転範囲の上限

        End If

        If hasFixedOu Then
            valOdbMin = If(fOu.CoolOuDBMin <> 999999, fOu.CoolOuDBMin, valOdbMin)   '制限すべき室外側設計条件
            valOdbMax = If(fOu.CoolOuDBMax <> 999999, fOu.CoolOuDBMax, valOdbMax)
            valIdbMax = If(fOu.CoolIuDBMax <> 999999, fOu.CoolIuDBMax, valIdbMax)   '運転範囲の上限

        End If

        rMin = valOdbMin

        ' 条件分岐2(直線導出) 「以下の直線導出によりODBTmaxを求めます。」
        ' 変数2 (室内機種ｉの変数)
        ' 変数3 (室外機タイプ[FLX要求一覧].[加算判断]で直接参照する場合、室外機番号0)    '室外機番号がないときはデフォルト
        ' 変数0 (室内機種ｉの係数 [m])	
        ' 変数1 (室内機種ｉの係数 [n])
        Dim maxParamList = FixedDatas.FlexAirConditionRanges.GetItem(iuKey, FixedFlexAirConditionRanges.GetOutdoorBlowingType(divKey), ouKey)
        ' Without a matching FlexAirConditionRanges row there is no slope, so the plain outdoor
        ' maximum is returned as a success.
        If maxParamList Is Nothing Then
            rMax = valOdbMax
            Return True
        End If

        ' 条件分岐2(直線導出) 「1. 変数1(IDBTmax)>以上なら、処理を終えます」
        ' 変数1 (室内機種ｉの変数 IDBmax)
        ' 変数0 (室内機種ｉの係数 IDBmax)
        If idb <= maxParamList.Range1Table1IDB OrElse valIdbMax < idb Then
            ' At or below the row's indoor dry bulb, or above the resolved indoor maximum, the
            ' full outdoor maximum is returned rather than a sloped value.
            rMax = valOdbMax
            Return True
        End If
        ' 条件分岐2(直線導出) 「2. 変数1(IDBTmax)=変数0(IDBTmax)なら、処理を終えます。」
        ' 変数0 (室内機種ｉの係数 IDBmax)
        ' 変数2 (室内機種ｉの係数 ODBmax)	
        If valIdbMax = maxParamList.Range1Table1IDB Then
            rMax = maxParamList.Range1Table1ODB
            Return True
        End If
        ' 条件分岐2(直線導出) 「3. 上記以外なら、次の式を評価し、ODBTmaxを求め処理を終えます。」
        '計算式: ((m_5列目 - n_5列目) / (m_1列目 - n_1列目)) * (DBT - n_1列目) + n_5列目
        '変数0		係数m_1列目	室内機種ｉの係数 IDBmax
        '変数1		係数n_1列目	室内機種ｉの係数 IDBmax
        '変数2		係数m_5列目	室内機種ｉの係数 ODBmax
        '変数3		係数n_5列目	室外機タイプ[FLX要求一覧].[加算判断]で直接参照する場合、室外機番号0
        '	変数4	測定値DBT	外気SA温度[現状]
        rMax = (((maxParamList.Range1Table1ODB - valOdbMax) /
                 (valIdbMax - maxParamList.Range1Table1IDB)) *
                (idb - maxParamList.Range1Table1IDB)) + valOdbMax
        ' Example: Range1Table1IDB 27, Range1Table1ODB 35, valIdbMax 32, valOdbMax 43 and idb 30
        ' give (35 - 43) / (32 - 27) = -1.6, times 3 gives -4.8, plus 43 gives 38.2. Decimal
        ' rounding to three places uses the default round-half-to-even rule.
        rMax = Math.Round(rMax, 3)

        Return True

    End Function
    ''' <summary>
    ''' Inverse of the indoor-to-outdoor dry-bulb function: for an outdoor dry bulb it returns the
    ''' indoor dry-bulb range. rMin is the resolved indoor minimum. rMax slopes from the indoor
    ''' maximum at Range1Table1ODB to Range1Table1IDB at the outdoor maximum. Division keys other
    ''' than 6001 and 6002 return False with both outputs unchanged.
    ''' </summary>
    Public Function GetGetMaxParamsFlexAirODB_IDB(ByVal div As FixedSystemDivision,
                                                  ByVal fOu As FixedOutdoorUnit,
                                                  ByVal iuKey As Integer,
                                                  ByVal odb As Decimal,
                                                  ByRef rMin As Decimal,
                                                  ByRef rMax As Decimal) As Boolean
        Dim hasFixedDiv As Boolean = (div IsNot Nothing)                       'division_key is not null
        Dim hasFixedOu As Boolean = (fOu IsNot Nothing)  'outdoor_key is not null

        Dim divKey As Integer = 0
        If hasFixedDiv Then divKey = div.Key
        If hasFixedOu Then divKey = fOu.DivisionKey
        Dim ouKey As Integer = 0
        If fOu IsNot Nothing Then ouKey = fOu.Key

        '条件 「系統員番号が対象外の系統連番なら、処理を終えます。」
        If (divKey <> 6001) AndAlso (divKey <> 6002) Then
            ' số thứ tự của hệ thống không nằm trong phạm vi tìm kiếm
            Return False
        End If

        ' 条件分岐2(直線導出) 「以下の直線導出によりODBTmaxを求めます。」
        ' 変数2 (室内機種ｉの変数)
        ' 変数3 (室外機タイプ[FLX要求一覧].[加算判断]で直接参照する場合、室外機番号0)    '室外機番号がないときはデフォルト
        ' 変数0 (室内機種ｉの係数 [m])	
        ' 変数1 (室内機種ｉの係数 [n])

        Dim valOdbMax = FixedDatas.DefaultValues(42).Value      '設定なし ?
        Dim valIdbMin = FixedDatas.DefaultValues(29).Value
        Dim valIdbMax = FixedDatas.DefaultValues(30).Value


        ' valOdbMax closes the sloped segment on the outdoor axis. As elsewhere, set unit values
        ' replace the division's values.
        If hasFixedDiv Then
            valOdbMax = If(div.CoolOuDBMax <> 999999, div.CoolOuDBMax, valOdbMax)
            valIdbMin = If(div.CoolIuDBMin <> 999999, div.CoolIuDBMin, valIdbMin)   '運転範囲の上限
            valIdbMax = If(div.CoolIuDBMax <> 999999, div.CoolIuDBMax, valIdbMax)   '運転範囲の上限

        End If

        If fOu IsNot Nothing Then
            valOdbMax = If(fOu.CoolOuDBMax <> 999999, fOu.CoolOuDBMax, valOdbMax)
            valIdbMin = If(fOu.CoolIuDBMin <> 999999, fOu.CoolIuDBMin, valIdbMin)   '運転範囲の上限
            valIdbMax = If(fOu.CoolIuDBMax <> 999999, fOu.CoolIuDBMax, valIdbMax)   '運転範囲の上限

        End If

        ' rMin is assigned before the FlexAir lookup, so it is set on every True return.
        rMin = valIdbMin

        Dim maxParamList = FixedDatas.FlexAirConditionRanges.GetItem(iuKey, FixedFlexAirConditionRanges.GetOutdoorBlowingType(divKey), ouKey)
        If maxParamList Is Nothing Then
            rMax = valIdbMax
            Return True
        End If
        ' 条件分岐2(直線導出) 「1. 変数1(ODBTmax)>以上なら、処理を終えます」
        ' 変数1 (室内機種ｉの変数 IDBmax)
        ' 変数0 (室内機種ｉの係数 IDBmax)
        If odb <= maxParamList.Range1Table1ODB OrElse valOdbMax < odb Then
            rMax = valIdbMax
            Return True
        End If
        ' 条件分岐2(直線導出) 「2. 変数1(ODBTmax)=変数0(ODBTmax)なら、処理を終えます。」
        ' 変数0 (室内機種ｉの係数 IDBmax)
        ' 変数2 (室内機種ｉの係数 ODBmax)	
        If valOdbMax = maxParamList.Range1Table1ODB Then
            rMax = maxParamList.Range1Table1IDB
            Return True
        End If
        ' 条件分岐2(直線導出) 「3. 上記以外なら、次の式を評価し、ODBTmaxを求め処理を終えます。」
        '計算式: ((m_5列目 - n_5列目) / (m_1列目 - n_1列目)) * (DBT - n_1列目) + n_5列目
        '変数0		係数m_1列目	室内機種ｉの係数 IDBmax
        '変数1		係数n_1列目	室内機種ｉの係数 IDBmax
        '変数2		係数m_5列目	室内機種ｉの係数 ODBmax
        '変数3		係数n_5列目	室外機タイプ[FLX要求一覧].[加算判断]で直接参照する場合、室外機番号0
        '	変数4	測定値DBT	外気SA温度[現状]
        rMax = (((maxParamList.Range1Table1IDB - valIdbMax) /
                 (valOdbMax - maxParamList.Range1Table1ODB)) *
                (odb - maxParamList.Range1Table1ODB)) + valIdbMax
        ' Example: Range1Table1ODB 35, Range1Table1IDB 27, valOdbMax 43, valIdbMax 32 and odb 39
        ' give (27 - 32) / (43 - 35) = -0.625, times 4 gives -2.5, plus 32 gives 29.5.
        rMax = Math.Round(rMax, 3)
        Return True

    End Function
    ''' <summary>
    ''' Same shape as the dry-bulb version, but keyed on the indoor wet bulb. It reads the
    ''' Range1Table2 columns of the FlexAir row and the wet-bulb maximum from the defaults, division
    ''' and unit, and returns the outdoor dry-bulb range. rMax runs from the outdoor maximum at
    ''' Range1Table2IWB to Range1Table2ODB at the wet-bulb maximum.
    ''' </summary>
    Public Function GetGetMaxParamsFlexAirIWB_ODB(ByVal div As FixedSystemDivision,
                                                  ByVal fOu As FixedOutdoorUnit,
                                                  ByVal iuKey As Integer,
                                                  ByVal iwb As Decimal,
                                                  ByRef rMin As Decimal,
                                                  ByRef rMax As Decimal) As Boolean
        Dim hasFixedDiv As Boolean = (div IsNot Nothing)                       'division_key is not null
        Dim hasFixedOu As Boolean = (fOu IsNot Nothing)  'outdoor_key is not null

        Dim divKey As Integer = 0
        If hasFixedDiv Then divKey = div.Key
        If hasFixedOu Then divKey = fOu.DivisionKey
        Dim ouKey As Integer = 0
        If fOu IsNot Nothing Then ouKey = fOu.Key

        '条件 「系統員番号が対象外の系統連番なら、処理を終えます。」
        If (divKey <> 6001) AndAlso (divKey <> 6002) Then
            ' số thứ tự của hệ thống không nằm trong phạm vi tìm kiếm
            Return False
        End If

        ' 条件分岐2(直線導出) 「以下の直線導出によりODBTmaxを求めます。」
        ' 変数2 (室内機種ｉの変数)
        ' 変数3 (室外機タイプ[FLX要求一覧].[加算判断]で直接参照する場合、室外機番号0)    '室外機番号がないときはデフォルト
        ' 変数0 (室内機種ｉの係数 m)
        ' 変数1 (室内機種ｉの係数 n)
        Dim valOdbMin = FixedDatas.DefaultValues(41).Value
        Dim valOdbMax = FixedDatas.DefaultValues(42).Value
        Dim valIwbMax = FixedDatas.DefaultValues(32).Value
        If hasFixedDiv Then
            valOdbMin = If(div.CoolOuDBMin <> 999999, div.CoolOuDBMin, valOdbMin)   '制限すべき室外側設計条件
            valOdbMax = If(div.CoolOuDBMax <> 999999, div.CoolOuDBMax, valOdbMax)
            valIwbMax = If(div.CoolIuWBMax <> 999999, div.CoolIuWBMax, valIwbMax)   '運転範囲の上限

        End If


        If fOu IsNot Nothing Then
            valOdbMin = If(fOu.CoolOuDBMin <> 999999, fOu.CoolOuDBMin, valOdbMin)   '制限すべき室外側設計条件
            valOdbMax = If(fOu.CoolOuDBMax <> 999999, fOu.CoolOuDBMax, valOdbMax)
            valIwbMax = If(fOu.CoolIuWBMax <> 999999, fOu.CoolIuWBMax, valIwbMax)   '運転範囲の上限

        End If

        ' rMin is the resolved outdoor dry-bulb minimum and is set before any exit that returns
        ' success.
        rMin = valOdbMin

        Dim maxParamList = FixedDatas.FlexAirConditionRanges.GetItem(iuKey, FixedFlexAirConditionRanges.GetOutdoorBlowingType(divKey), ouKey)
        If maxParamList Is Nothing Then
            rMax = valOdbMax
            ' Under Option Strict Off the literal 1 converts to True for the Boolean result, so
            ' these early exits report success like the final return.
            Return 1
        End If

        ' 条件分岐2(直線導出) 「1. 変数1(IWBTmax)>以上なら、処理を終えます」
        ' 変数1 (室内機種ｉの変数 IDBmax)
        ' 変数0 (室内機種ｉの係数 IDBmax)
        If iwb <= maxParamList.Range1Table2IWB OrElse valIwbMax < iwb Then
            rMax = valOdbMax
            Return 1
        End If
        ' 条件分岐2(直線導出) 「2. 変数1(IWBTmax)=変数0(IWBTmax)なら、処理を終えます。」
        ' 変数0 (室内機種ｉの係数 IDBmax)
        ' 変数2 (室内機種ｉの係数 ODBmax)	
        If valIwbMax = maxParamList.Range1Table2IWB Then
            rMax = maxParamList.Range1Table2ODB
            Return 1
        End If
        ' 条件分岐2(直線導出) 「3. 上記以外なら、次の式を評価し、ODBTmaxを求め処理を終えます。」
        '計算式: ((m_5列目 - n_5列目) / (m_1列目 - n_1列目)) * (DBT - n_1列目) + n_5列目
        '変数0		係数m_1列目	室内機種ｉの係数 IDBmax
        '変数1		係数n_1列目	室内機種ｉの係数 IDBmax
        '変数2		係数m_5列目	室内機種ｉの係数 ODBmax
        '変数3		係数n_5列目	室外機タイプ[FLX要求一覧].[加算判断]で直接参照する場合、室外機番号0
        '	变数4	測定値DBT	外気SA温度[現状]
        rMax = (((maxParamList.Range1Table2ODB - valOdbMax) /
                 (valIwbMax - maxParamList.Range1Table2IWB)) *
                (iwb - maxParamList.Range1Table2IWB)) + valOdbMax
        ' Example: Range1Table2IWB 19, Range1Table2ODB 35, valIwbMax 24, valOdbMax 43 and iwb 22
        ' give (35 - 43) / (24 - 19) = -1.6, times 3 gives -4.8, plus 43 gives 38.2.
        rMax = Math.Round(rMax, 3)

        Return True
    End Function
    ''' <summary>
    ''' Inverse of the wet-bulb-to-outdoor function: for an outdoor dry bulb it returns the indoor
    ''' wet-bulb range. rMin is the resolved wet-bulb minimum. rMax slopes from the wet-bulb maximum
    ''' at Range1Table2ODB to Range1Table2IWB at the outdoor maximum. Other division keys return
    ''' False.
    ''' </summary>
    Public Function GetGetMaxParamsFlexAirODB_IWB(ByVal div As FixedSystemDivision,
                                                  ByVal fOu As FixedOutdoorUnit,
                                                  ByVal iuKey As Integer,
                                                  ByVal odb As Decimal,
                                                  ByRef rMin As Decimal,
                                                  ByRef rMax As Decimal) As Boolean
        Dim hasFixedDiv As Boolean = (div IsNot Nothing)                       'division_key is not null
        Dim hasFixedOu As Boolean = (fOu IsNot Nothing)  'outdoor_key is not null

        Dim divKey As Integer = 0
        If hasFixedDiv Then divKey = div.Key
        If hasFixedOu Then divKey = fOu.DivisionKey
        Dim ouKey As Integer = 0
        If fOu IsNot Nothing Then ouKey = fOu.Key

        '条件 「系統員番号が対象外の系統連番なら、処理を終えます。」
        If (divKey <> 6001) AndAlso (divKey <> 6002) Then
            ' số thứ tự của hệ thống không nằm trong phạm vi tìm kiếm
            Return False
        End If

        ' 条件分岐2(直線導出) 「以下の直線導出によりODBTmaxを求めます。」
        ' 変数2 (室内機種ｉの変数)
        ' 変数3 (室外機タイプ[FLX要求一覧].[加算判断]で直接参照する場合、室外機番号0)    '室外機番号がないときはデフォルト
        ' 変数0 (室内機種ｉの係数 m)
        ' 変数1 (室内機種ｉの係数 n)

        Dim valOdbMax = FixedDatas.DefaultValues(42).Value
        Dim valIwbMin = FixedDatas.DefaultValues(31).Value
        Dim valIwbMax = FixedDatas.DefaultValues(32).Value
        If hasFixedDiv Then
            valOdbMax = If(div.CoolOuDBMax <> 999999, div.CoolOuDBMax, valOdbMax)
            valIwbMin = If(div.CoolIuWBMin <> 999999, div.CoolIuWBMin, valIwbMin)   '運転範囲の上限
            valIwbMax = If(div.CoolIuWBMax <> 999999, div.CoolIuWBMax, valIwbMax)   '運転範囲の上限

        End If

        If fOu IsNot Nothing Then
            valOdbMax = If(fOu.CoolOuDBMax <> 999999, fOu.CoolOuDBMax, valOdbMax)
            valIwbMin = If(fOu.CoolIuWBMin <> 999999, fOu.CoolIuWBMin, valIwbMin)   '運転範囲の上限
            valIwbMax = If(fOu.CoolIuWBMax <> 999999, fOu.CoolIuWBMax, valIwbMax)   '運転範囲の上限

        End If

        ' Set before the FlexAir lookup, so the wet-bulb minimum is reported even when no row
        ' matches.
        rMin = valIwbMin

        Dim maxParamList = FixedDatas.FlexAirConditionRanges.GetItem(iuKey, FixedFlexAirConditionRanges.GetOutdoorBlowingType(divKey), ouKey)
        If maxParamList Is Nothing Then
            rMax = valIwbMax
            Return 1
        End If

        ' 条件分岐2(直線導出) 「1. 変数1(IDBTmax)>以上なら、処理を終えます」
        ' 変数1 (室内機種ｉの変数 IDBmax)
        ' 変数0 (室内機種ｉの係数 IDBmax)
        If odb <= maxParamList.Range1Table2ODB OrElse valOdbMax < odb Then
            ' Outside the sloped segment, either at or below the row's outdoor value or above the
            ' outdoor maximum, the full wet-bulb maximum is returned.
            rMax = valIwbMax
            Return 1
        End If
        ' 条件分岐2(直線導出) 「2. 変数1(IDBTmax)=変数0(IDBTmax)なら、処理を終えます。」
        ' 変数0 (室内機種ｉの係数 IDBmax)
        ' 変数2 (室内機種ｉの係数 ODBmax)	
        If valOdbMax = maxParamList.Range1Table2ODB Then
            rMax = maxParamList.Range1Table2IWB
            Return 1
        End If
        ' 条件分岐2(直線導出) 「3. 上記以外なら、次の式を評価し、ODBTmaxを求め処理を終えます。」
        '計算式: ((m_5列目 - n_5列目) / (m_1列目 - n_1列目)) * (DBT - n_1列目) + n_5列目
        '変数0		係数m_1列目	室内機種ｉの係数 IDBmax
        '変数1		係数n_1列目	室内機種ｉの係数 IDBmax
        '変数2		係数m_5列目	室内機種ｉの係数 ODBmax
        '変数3		係数n_5列目	室外機タイプ[FLX要求一覧].[加算判断]で直接参照する場合、室外機番号0
        '	変数4	測定値DBT	外気SA温度[現状]
        rMax = (((maxParamList.Range1Table2IWB - valIwbMax) /
                 (valOdbMax - maxParamList.Range1Table2ODB)) *
                (odb - maxParamList.Range1Table2ODB)) + valIwbMax
        ' Example: Range1Table2ODB 35, Range1Table2IWB 19, valOdbMax 43, valIwbMax 24 and odb 39
        ' give (19 - 24) / (43 - 35) = -0.625, times 4 gives -2.5, plus 24 gives 21.5.
        rMax = Math.Round(rMax, 3)

        Return True
    End Function

End Module
