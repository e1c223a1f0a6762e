' Computes corrected cooling, sensible and heating capacities for a tubing system's indoor units
' and for its outdoor unit, using per-indoor-unit factor results kept in _resultCool_SOLVIMEX and
' _resultHeat_SOLVIMEX and keyed by the unit key as a string. CalcIU multiplies one indoor unit's
' master capacities by its factors and stores them on the unit. CalcOutdoorUnit scans every result
' to choose the limiting indoor-temperature and piping factors. It then evaluates the outdoor
' unit's temperature, defrost, altitude and diversity formulas and writes the corrected capacity
' and capacity ratio into _resultOuCool and _resultOuHeat. When _calcSoftening is set, the two
' softening helpers reshape or scale factors according to the document's softening level.
' getIUtoOUConnectList and GetListEquivalentLength build and measure the piping route between an
' indoor unit and the outdoor side.
Partial Public Class CalculationActualCapacity

#Region " Declare"

    ''' <summary>
    ''' When True, CalcOutdoorUnit tracks the smallest original pipe factor across all indoor units,
    ''' skips the FormulaD2O pipe correction, and lets _correctIuCapa decide whether the capacity
    ''' ratio is divided by indoor capacity.
    ''' </summary>
    Private _calcLogic2023 As Boolean
    ''' <summary>
    ''' Read only when _calcLogic2023 is True; False makes CalcSLC fall back to 1 (or the
    ''' building-diversity multiplier) instead of Corrected divided by the indoor capacity sum.
    ''' </summary>
    Private _correctIuCapa As Boolean

#End Region

#Region "能力計算関連"

    ''' <summary>
    ''' 室内ユニットの各能力を求めます。
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="isCoolingOnly"></param>
    ''' <remarks></remarks>
    Private Sub CalcIU(key As Integer, isCoolingOnly As Boolean)
        Dim result As calcIUResult = Nothing

        Dim resultHeat As calcIUResult = Nothing

        ' Both dictionaries must already hold an entry for this key, because the cooling and
        ' heating results are fetched without checking.
        result = _resultCool_SOLVIMEX(CStr(key))
        resultHeat = _resultHeat_SOLVIMEX(CStr(key))

        Dim iu As IndoorUnit = result.iu
        Dim shc As Decimal = result.SHC
        Dim sh As Decimal = 0

        ' Without a master record, every capability and SHF are set to zero, and the sensible load
        ' sh stays 0.
        If Not iu.Master(False) Is Nothing Then

            ' Cooling capability is the master cooling capacity times the indoor temperature,
            ' piping, fan and altitude factors, e.g. 5.6 × 1.0 × 0.95 × 1.0 × 1.0 = 5.32.
            iu.CapabilityCooling = CDec(iu.Master(False).CoolCapacity * result.室内温度Factor * result.配管Factor * result.FanFactor * result.AltitudeFactor)

            ' SHF scales the master sensible capacity by shc against the temperature-corrected
            ' cooling capacity, e.g. sensible 4.0, shc 1, cooling 5.6, factor 1.0 gives 0.714. A
            ' zero denominator falls back to shc itself.
            If iu.Master(False).CoolCapacity * result.室内温度Factor <> 0 Then
                result.SHF = iu.Master(False).SenesibleCapacity * shc / (iu.Master(False).CoolCapacity * result.室内温度Factor)
            Else
                result.SHF = shc
            End If

            'CalcSensibleFactor = True 対応
            sh = iu.Master(False).CoolCapacity * result.室内温度Factor * result.SHF
            ' Sensible capability reuses the SHF just derived, but with the fan's sensible factor
            ' in place of the fan factor.
            iu.CapabilitySensible = CDec(iu.Master(False).CoolCapacity * result.室内温度Factor * result.配管Factor * result.SHF * result.FanSensibleFactor * result.AltitudeFactor)

            ' For units that calculate their own sensible factor, the rate comes from the
            ' division's sensible table at the cooling dry-bulb and wet-bulb, falling back to 1
            ' when the lookup fails. This replaces both sh and the sensible capability computed
            ' above.
            If iu.CalcSensibleFactor Then
                Dim rateSH As Decimal = 0

                If Not FixedActualCapacityCalculations.GetFactor(iu.MasterDivision.SensibleFactor, iu.Temperature.DB.Cooling, rateSH, iu.Temperature.WB.Cooling, Nothing, iu.Master(False).CapacityCode, Nothing) Then rateSH = 1

                sh = iu.Master(False).SenesibleCapacity * rateSH

                iu.CapabilitySensible = CDec(sh * result.配管Factor * result.FanSensibleFactor * result.AltitudeFactor)
                iu.CorrectedSensible = iu.CapabilitySensible

            End If

            ' Heating is computed only when neither the caller's flag nor the unit itself marks
            ' cooling only; otherwise CapabilityHeating keeps whatever value it already had.
            If Not (isCoolingOnly) AndAlso Not iu.IsCoolingOnly Then
                iu.CapabilityHeating = CDec(iu.Master(False).HeatCapacity(_ts.UseHeatMax) * resultHeat.室内温度Factor * resultHeat.配管Factor * resultHeat.FanFactor * resultHeat.AltitudeFactor)
            End If
        Else
            result.SHF = 0
            iu.CapabilityCooling = 0
            iu.CapabilitySensible = 0
            iu.CapabilityHeating = 0
        End If

        ' The unit and the sensible load are written back into the results so CalcOutdoorUnit can
        ' later reach the unit through rs.iu.
        result.iu = iu
        result.SH算出_冷房顕熱負荷 = sh
        resultHeat.iu = iu

    End Sub

    ''' <summary>
    ''' ソフトニングによる室内温度による補正（ローダンパー使用部屋）
    ''' </summary>
    ''' <param name="iu"></param>
    ''' <param name="factorORG"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CarrierMESoftning_IU(iu As IndoorUnit, factorORG As Decimal) As Decimal

        Dim result As Decimal = factorORG

        ' Without a system, collection or document there is no softening level, so the incoming
        ' factor is returned unchanged.
        If Me.TubingSystem Is Nothing OrElse
           Me.TubingSystem.OwnerCollection Is Nothing OrElse
           Me.TubingSystem.OwnerCollection.Document Is Nothing Then

            Return result

        End If

        ' The wet-bulb curve replaces the factor only at softening levels 2 and 3, and only below
        ' 19°C.
        Select Case Me.TubingSystem.OwnerCollection.Document.Softing2Level
            Case 2, 3

                Dim t As Decimal = iu.Temperature.WB.Cooling
                ' Quadratic in the cooling wet-bulb, e.g. t = 18 gives -1.296 + 2.8332 - 0.5462 =
                ' 0.991, and t = 15 gives 0.9148; at 19 or above the original factor stands.
                If t < 19 Then

                    result = CDec(-0.004 * t ^ 2 + 0.1574 * t - 0.5462)
                End If

        End Select

        CarrierMESoftning_IU = result

    End Function

    ''' <summary>
    ''' ソフトニングによる冷房室外温度による補正
    ''' </summary>
    ''' <param name="factorORG"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CarrierMESoftning_OU(factorORG As Decimal) As Decimal

        Dim result As Decimal = factorORG
        ' If the system has no outdoor master, the factor is returned unchanged.
        Dim fou As FixedOutdoorUnit = Me.TubingSystem.GetSystemOuMaster()
        Dim softing As Decimal = 0

        If fou IsNot Nothing Then

            ' The safety value is a percentage chosen by softening level; any other level leaves
            ' it 0, so the factor is multiplied by 1.
            Select Case Me.TubingSystem.OwnerCollection.Document.Softing2Level

                Case 2
                    softing = fou.SafetyODB2

                Case 3
                    softing = fou.SafetyODB3
            End Select

            Dim dock As Decimal = Me.TubingSystem.OuterDesignCondition.DB.Cooling
            ' Between 42 and 45.9°C outdoor dry-bulb, inclusive, only half of the safety
            ' percentage is applied.
            If 42D <= dock AndAlso dock <= 45.9D Then
                softing = softing / 2
            End If

            ' e.g. a safety value of 4 turns 0.95 into 0.95 × 1.04 = 0.988, or 0.95 × 1.02 = 0.969
            ' at 43°C.
            result = factorORG * (softing / 100 + 1)

        End If

        Return result

    End Function

    ''' <summary>
    ''' Fills resultList with the path from the indoor unit to the main tube, then the main tube,
    ''' then the longest outdoor-side route reversed so the list runs toward the outdoor unit. A
    ''' passed list is cleared and reused.
    ''' </summary>
    Public Function getIUtoOUConnectList(ts As TubingSystem, iu As IndoorUnit, ByRef resultList As ArrayList) As Boolean

        If resultList Is Nothing Then
            resultList = New ArrayList
        Else
            resultList.Clear()
        End If

        Dim tube As Tube = Nothing
        Dim overFlag As Boolean = False

        tube = ts.MainTube

        ' Without a main tube, resultList is left empty, yet the function still returns True.
        If Not tube Is Nothing Then
            Dim rL As ArrayList

            '室内～配管経路を取得 
            rL = ts.Connection.GetConnectRoute(False, iu, overFlag, tube, Nothing)
            ' The indoor route is appended as returned by GetConnectRoute, followed by the main
            ' tube itself.
            resultList.AddRange(rL)
            resultList.Add(tube)

            '=====================================================
            Dim resultL As ArrayList = Nothing
            Dim dblL As Decimal = 0

            '配管～室外経路を取得
            For Each outdoor In ts.OutdoorUnits

                Dim rL2 As ArrayList
                rL2 = ts.Connection.GetConnectRoute(True, outdoor, overFlag, tube, Nothing)

                ' Keeps the route with the largest equivalent length; because the comparison is
                ' strict, the first outdoor unit wins a tie.
                If resultL Is Nothing Then
                    resultL = rL2
                    dblL = GetListEquivalentLength(ts, rL2)
                Else
                    Dim dblL2 As Decimal = GetListEquivalentLength(ts, rL2)

                    If dblL < dblL2 Then
                        dblL = dblL2
                        resultL = rL2
                    End If
                End If
            Next

            If Not resultL Is Nothing Then
                ' Each route is fetched from the outdoor unit toward the tube, so reversing it
                ' continues the path onward from the main tube.
                resultL.Reverse()
                resultList.AddRange(resultL)
            End If
            '=====================================================
        End If

        ' The result is always True; callers learn about the route only through resultList.
        Return True

    End Function

    ''' <summary>
    ''' リストの相当長を取得して返します。
    ''' </summary>
    ''' <param name="list"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListEquivalentLength(ts As TubingSystem, list As ArrayList) As Decimal

        Dim result As Decimal = 0
        ' Null or empty lists measure 0, which also ends the recursion.
        If list Is Nothing OrElse list.Count = 0 Then Return result

        ' Tubes contribute their own EquivalentLength; any other object is measured by the
        ' connection.
        Select Case GetObjectType(list.Item(0))

            Case ObjectTypeKeys.配管
                Dim tube As Tube = TryCast(list(0), Tube)
                If Not tube Is Nothing Then result += tube.EquivalentLength
            Case Else

                result += ts.Connection.GetObjectEquivalentLength(list(0))

        End Select

        ' Recursion continues with the rest of the list only while the head is an ISystemObject,
        ' e.g. [tube 5 m, joint 0.5 m, tube 3 m] sums to 8.5 when each head qualifies. The first
        ' head that is not an ISystemObject is counted, and everything after it is ignored.
        If TypeOf list(0) Is ISystemObject Then
            result += GetListEquivalentLength(ts, list.GetRange(1, list.Count - 1))
        End If

        GetListEquivalentLength = result

    End Function


    ''' <summary>
    ''' 室外ユニットの各能力を求めます。（変更前の固定ロジック）
    ''' </summary>
    ''' <param name="ts"></param>
    ''' <param name="fou"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalcOutdoorUnit(ts As TubingSystem, fou As FixedOutdoorUnit) As Boolean

        ' coolCap and heatCap sum nominal indoor capacities, while coolCapH and heatCapH sum them
        ' after temperature, piping and fan factors; the latter are used only with maximum
        ' building diversity.
        Dim coolCap As Decimal = 0
        Dim heatCap As Decimal = 0
        Dim coolCapH As Decimal = 0
        Dim heatCapH As Decimal = 0

        'settei.xmlからの取得
        Dim sysDivision = ts.SystemDivision

        ' Both outdoor results are reset before every calculation, so no values from a previous
        ' run survive.
        _resultOuCool.Initialize()
        _resultOuHeat.Initialize()

        'ITFactor
        _resultOuCool.IT_Factor = 10
        ' 10 acts as a sentinel above any real indoor temperature factor, so the first
        ' DX-corrected unit always replaces it. It is reset to 1 later if no unit did.
        _resultOuHeat.IT_Factor = 10

        ' Sentinel for tracking the smallest piping factor among indoor units.
        Dim strageIT As Decimal = 1000

        '配管相当長
        For Each iu In ts.IndoorUnits

            If Not iu.Master(False) Is Nothing Then
                Dim result = _resultCool_SOLVIMEX(iu.Key.ToString)
                Dim resultHeat = _resultHeat_SOLVIMEX(iu.Key.ToString)

                coolCap += iu.Master(False).CoolCapacity
                coolCapH += iu.Master(False).CoolCapacity * result.室内温度Factor * result.配管Factor * result.FanFactor

                ' Heating sums skip a unit when either the typical outdoor unit or the indoor unit
                ' is cooling only.
                If Not (Me.TubingSystem.GetTypicalFixedOutdoorUnit.IsCoolingOnly OrElse iu.IsCoolingOnly) Then
                    heatCap += iu.Master(False).HeatCapacity(Me.TubingSystem.UseHeatMax)
                    heatCapH += iu.Master(False).HeatCapacity(Me.TubingSystem.UseHeatMax) * resultHeat.室内温度Factor * resultHeat.配管Factor * resultHeat.FanFactor
                End If
            End If

        Next

        For Each rs In _resultCool_SOLVIMEX.Values

            If rs.iu.Master(False) IsNot Nothing AndAlso rs.iu.Master(False).CoolCapacity <> 0 Then
                ' Only units with DX cooling correction take part, and the lowest indoor
                ' temperature factor seen so far is the one kept.
                If rs.iu.DxCorrect_Cool AndAlso
                _resultOuCool.IT_Factor > rs.室内温度Factor Then

                    _resultOuCool.IT_FactorOrg = rs.室内温度FactorOrg
                    _resultOuCool.IT_FactorNoSoft = rs.室内温度FactorOrg
                    _resultOuCool.IT_Factor = rs.室内温度FactorOrg

                    ' Softening reshapes the factor through the wet-bulb curve, then applies the
                    ' checker's special percentage. At softening levels 2 and 3 the result is
                    ' capped at 1.2.
                    If _calcSoftening Then
                        _resultOuCool.IT_Factor = CarrierMESoftning_IU(rs.iu, rs.室内温度FactorOrg)
                        If RootConstants.IsLcChecker Then
                            _resultOuCool.IT_Factor = _resultOuCool.IT_Factor * (100D + Me.TubingSystem.TempIUCoolSpecialFactor) / 100D
                        End If

                        If 1.2D < _resultOuCool.IT_Factor Then
                            Select Case Me.TubingSystem.OwnerCollection.Document.Softing2Level
                                Case 2, 3
                                    _resultOuCool.IT_Factor = 1.2D
                            End Select
                        End If
                    End If

                End If

                ' The unit with the smallest piping factor supplies all pipe data, such as height
                ' difference, lengths and factors, to the cooling result.
                If (rs.配管Factor < strageIT) Then

                    strageIT = rs.配管Factor

                    _resultOuCool.IT_MIN_IWBT = rs.E_室内温度
                    _resultOuCool.PipeH2 = rs.I_室外上_室内下_落差
                    _resultOuCool.PipeH_Factor = rs.I_室外上_室内下_落差補正
                    _resultOuCool.PipeLengthMax = rs.H_室外_室内_配管相当長
                    _resultOuCool.PipeLengthCorrected = rs.J_室外_室内_落差考慮配管長
                    _resultOuCool.Pipe_FactorOrg = rs.配管FactorOrg
                    _resultOuCool.Pipe_Factor = rs.配管Factor
                End If

                ' Under the 2023 logic, the smallest original pipe factor is tracked independently
                ' of the unit chosen above, and it overwrites Pipe_Factor and the minimum
                ' wet-bulb.
                If _calcLogic2023 AndAlso
                   _resultOuCool.Pipe_FactorOrg <> 0 AndAlso
                    rs.配管FactorOrg < _resultOuCool.Pipe_FactorOrg Then
                    _resultOuCool.Pipe_FactorOrg = rs.配管FactorOrg
                    _resultOuCool.Pipe_Factor = _resultOuCool.Pipe_FactorOrg
                    _resultOuCool.IT_MIN_IWBT = rs.E_室内温度

                End If
            End If

        Next

        ' With no indoor results, the pipe factor comes from FormulaD evaluated at 0, or 1 if that
        ' lookup fails.
        If _resultCool_SOLVIMEX.Values.Count = 0 Then
            If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaD, 0, _resultOuCool.Pipe_FactorOrg, 0, Nothing, Nothing, Nothing) Then _resultOuCool.Pipe_FactorOrg = 1
            _resultOuCool.Pipe_Factor = _resultOuCool.Pipe_FactorOrg
        End If

        ' A value still at the sentinel means no unit qualified, so the neutral factor 1 is used.
        If _resultOuCool.IT_Factor = 10 Then
            _resultOuCool.IT_Factor = 1
            _resultOuCool.IT_FactorOrg = 1
        End If

        ' The sentinel is reset so the heating scan finds its own minimum piping factor.
        strageIT = 1000

        If Not Me.TubingSystem.GetTypicalFixedOutdoorUnit Is Nothing AndAlso Not Me.TubingSystem.GetTypicalFixedOutdoorUnit.IsCoolingOnly Then

            For Each rs In _resultHeat_SOLVIMEX.Values
                ' Heating considers units that are not cooling only, or that still report a
                ' heating capacity above zero.
                If Not rs.iu.IsCoolingOnly OrElse 0 < rs.iu.Master(False).HeatCapacity(Me.TubingSystem.UseHeatMax) Then

                    If rs.iu.DxCorrect_Heat AndAlso
                        _resultOuHeat.IT_Factor > rs.室内温度Factor Then


                        _resultOuHeat.IT_FactorOrg = rs.室内温度FactorOrg
                        _resultOuHeat.IT_FactorNoSoft = rs.室内温度FactorOrg
                        _resultOuHeat.IT_Factor = rs.室内温度Factor

                        If _calcSoftening Then
                            If RootConstants.IsLcChecker Then
                                _resultOuHeat.IT_Factor = _resultOuHeat.IT_Factor * (100D + Me.TubingSystem.TempIUHeatSpecialFactor) / 100D
                            End If

                            If 1.2D < _resultOuHeat.IT_Factor Then
                                Select Case Me.TubingSystem.OwnerCollection.Document.Softing2Level
                                    Case 2, 3
                                        _resultOuHeat.IT_Factor = 1.2D
                                End Select
                            End If
                        End If
                    End If

                    ' Same minimum-pipe selection as for cooling; the softened checker percentage
                    ' is then applied to the heating pipe factor.
                    If (rs.配管Factor < strageIT) Then

                        strageIT = rs.配管Factor

                        _resultOuHeat.IT_MIN_IWBT = rs.E_室内温度
                        _resultOuHeat.PipeH2 = rs.I_室外上_室内下_落差
                        _resultOuHeat.PipeH_Factor = rs.I_室外上_室内下_落差補正
                        _resultOuHeat.PipeLengthMax = rs.H_室外_室内_配管相当長
                        _resultOuHeat.PipeLengthCorrected = rs.J_室外_室内_落差考慮配管長
                        _resultOuHeat.Pipe_Factor = rs.配管FactorOrg
                        _resultOuHeat.Pipe_FactorOrg = rs.配管FactorOrg
                        If _calcSoftening AndAlso RootConstants.IsLcChecker Then
                            _resultOuHeat.Pipe_Factor = _resultOuHeat.Pipe_Factor * (100D + Me.TubingSystem.LiftIUHeatSpecialFactor) / 100D
                        End If

                    End If

                    ' Under the 2023 logic, the minimum original pipe factor overrides, and is
                    ' applied on every qualifying unit, not only on a new minimum.
                    If _calcLogic2023 AndAlso _resultOuHeat.Pipe_FactorOrg <> 0 Then
                        _resultOuHeat.Pipe_FactorOrg = Math.Min(rs.配管FactorOrg, _resultOuHeat.Pipe_FactorOrg)
                        _resultOuHeat.Pipe_Factor = _resultOuHeat.Pipe_FactorOrg
                    End If

                    ' The heating pipe factor may never exceed 1.
                    If 1.0 < _resultOuHeat.Pipe_Factor Then
                        _resultOuHeat.Pipe_Factor = 1
                    End If
                End If

            Next

        End If


        ' Same sentinel reset as for cooling.
        If _resultOuHeat.IT_Factor = 10 Then
            _resultOuHeat.IT_Factor = 1
            _resultOuHeat.IT_FactorOrg = 1
        End If

        ' The cooling outdoor factor is keyed on outdoor dry-bulb, and the heating factor on
        ' outdoor wet-bulb.
        _resultOuCool.OT_MIN = ts.OuterDesignCondition.DB.Cooling
        _resultOuHeat.OT_MIN = ts.OuterDesignCondition.WB.Heating
        '消したら動作しなくなった 2009/04/10
        If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaB, _resultOuCool.OT_MIN, _resultOuCool.ODB_Factor, _resultOuCool.OT_MIN, Nothing, Nothing, Nothing) Then _resultOuCool.ODB_Factor = 1

        _resultOuCool.ODB_FactorOrg = _resultOuCool.ODB_Factor
        _resultOuCool.ODB_FactorNoSoft = _resultOuCool.ODB_Factor
        ' Cooling softening adds the outdoor safety percentage and the checker percentage, capped
        ' at 1.2 for levels 2 and 3; the Org and NoSoft copies keep the unsoftened value.
        If _calcSoftening Then
            _resultOuCool.ODB_Factor = CarrierMESoftning_OU(_resultOuCool.ODB_Factor)

            If RootConstants.IsLcChecker Then
                _resultOuCool.ODB_Factor = _resultOuCool.ODB_Factor * (100D + Me.TubingSystem.TempOUCoolSpecialFactor) / 100D
            End If

            If 1.2D < _resultOuCool.ODB_Factor Then
                Select Case Me.TubingSystem.OwnerCollection.Document.Softing2Level
                    Case 2, 3
                        _resultOuCool.ODB_Factor = 1.2D
                End Select

            End If
        End If


        '高頻暖房
        If _ts.HighHeating AndAlso Not fou.FormulaG_High Is Nothing AndAlso fou.FormulaG_High <> "" AndAlso fou.FormulaG_High <> "-" Then
            ' FormulaG_High is used only for high heating and only when it is neither empty nor
            ' "-"; otherwise FormulaG is used.
            If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaG_High, _resultOuHeat.OT_MIN, _resultOuHeat.ODB_Factor, _resultOuHeat.OT_MIN, Nothing, Nothing, Nothing) Then _resultOuHeat.ODB_Factor = 1
        Else
            If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaG, _resultOuHeat.OT_MIN, _resultOuHeat.ODB_Factor, _resultOuHeat.OT_MIN, Nothing, Nothing, Nothing) Then _resultOuHeat.ODB_Factor = 1
        End If

        _resultOuHeat.ODB_FactorOrg = _resultOuHeat.ODB_Factor
        _resultOuHeat.ODB_FactorNoSoft = _resultOuHeat.ODB_Factor
        If _calcSoftening Then

            If RootConstants.IsLcChecker Then
                _resultOuHeat.ODB_Factor = _resultOuHeat.ODB_Factor * (100D + Me.TubingSystem.TempOUHeatSpecialFactor) / 100D
            End If

            If 1.2D < _resultOuHeat.ODB_Factor Then
                Select Case Me.TubingSystem.OwnerCollection.Document.Softing2Level
                    Case 2, 3
                        _resultOuHeat.ODB_Factor = 1.2D
                End Select
            End If
        End If

        ' FormulaD2O recomputes the cooling pipe factor from the original pipe, temperature and
        ' outdoor factors. A zero original pipe factor is treated as 1 first, so the formula never
        ' receives 0.
        If Not String.IsNullOrEmpty(fou.FormulaD2O) AndAlso Not _calcLogic2023 Then
            If _resultOuCool.Pipe_FactorOrg = 0 Then _resultOuCool.Pipe_FactorOrg = 1
            If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaD2O, _resultOuCool.Pipe_FactorOrg, _resultOuCool.Pipe_Factor, _resultOuCool.Pipe_FactorOrg, _resultOuCool.IT_FactorOrg, _resultOuCool.IT_FactorOrg, _resultOuCool.ODB_FactorOrg) Then _resultOuCool.Pipe_Factor = 1

            ' Softening levels 2 and 3 add the typical outdoor unit's pipe safety percentage, e.g.
            ' 3 gives × 1.03.
            If _calcSoftening Then
                Select Case Me.TubingSystem.OwnerCollection.Document.Softing2Level
                    Case 2 : _resultOuCool.Pipe_Factor = _resultOuCool.Pipe_Factor * (100D + Me.TubingSystem.GetTypicalFixedOutdoorUnit.SafetyPipe2) / 100D
                    Case 3 : _resultOuCool.Pipe_Factor = _resultOuCool.Pipe_Factor * (100D + Me.TubingSystem.GetTypicalFixedOutdoorUnit.SafetyPipe3) / 100D
                End Select

                If RootConstants.IsLcChecker Then
                    _resultOuCool.Pipe_Factor = _resultOuCool.Pipe_Factor * (100D + Me.TubingSystem.LiftIUCoolSpecialFactor) / 100D
                End If

            End If

            ' As with heating, the cooling pipe factor is capped at 1 after any percentage
            ' increase.
            If 1.0 < _resultOuCool.Pipe_Factor Then
                _resultOuCool.Pipe_Factor = 1
            End If
        End If

        'safety_master（Factor_Capacities_M等）の値が1の場合（または空欄の場合）も、
        '計算しない場合には1を設定する。
        If (Not _ts.Document.IsPipingRuleChecked OrElse RootConstants.IsSimpleMode) Then
            ' Without a piping rule check, or in simple mode, all pipe factors become neutral and
            ' earlier pipe results are discarded.
            _resultOuCool.Pipe_FactorOrg = 1
            _resultOuCool.Pipe_Factor = 1
            _resultOuHeat.Pipe_FactorOrg = 1
            _resultOuHeat.Pipe_Factor = 1
        End If

        ' Defrost affects heating only, so the cooling defrost factor is fixed at 1.
        _resultOuCool.Defrost_Factor = 1
        If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaK, _resultOuHeat.OT_MIN, _resultOuHeat.Defrost_Factor, _resultOuHeat.OT_MIN, Nothing, Nothing, Nothing) Then _resultOuHeat.Defrost_Factor = 1

        ' Altitude coefficients come directly from the document properties, with no lookup.
        _resultOuCool.Altitude_Factor = ts.Document.Properties.AltitudeCoefOutdoorCool
        _resultOuHeat.Altitude_Factor = ts.Document.Properties.AltitudeCoefOutdoorHeat

        'キャリアの場合、「多数室は係数を１以下にしない」 Start
        Dim mini As Decimal = 1

        ' mini is the lower bound on the final diversity factor: 1 by default, and 0 (no bound)
        ' for VRF systems in the North American and Japanese regions.
        Dim br As FirstRegionKeys = GetBuildRegionKey()

        If br = FirstRegionKeys.NorthAmerica OrElse br = FirstRegionKeys.Japanese Then
            If ts.IsVRF Then

                mini = 0

            End If
        End If


        Dim dv As Integer = 0

        If dv <> 0 Then

            _resultOuCool.StdDiversityValue = 100
            _resultOuCool.StdDiversityFactor = 1
            _resultOuCool.DiversityDashValue = 100
            _resultOuCool.DiversityDashFactor = 1
            _resultOuCool.FinalDiversityFactor = 1

        Else

            ' Diversity value is the indoor-to-outdoor capacity percentage, e.g. 28 / 22.4 × 100 =
            ' 125; a zero outdoor capacity is treated as 100.
            If fou.CoolCapacity <> 0 Then
                _resultOuCool.StdDiversityValue = coolCap / fou.CoolCapacity * 100
            Else
                _resultOuCool.StdDiversityValue = 100
            End If
            ' The diversity formula is evaluated at that percentage and the minimum indoor
            ' wet-bulb, defaulting to 1 on failure.
            If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaE, _resultOuCool.StdDiversityValue, _resultOuCool.StdDiversityFactor, _resultOuCool.StdDiversityValue, _resultOuCool.IT_MIN_IWBT, _resultOuCool.IT_MIN_IWBT, Nothing) Then _resultOuCool.StdDiversityFactor = 1

            ' With maximum building diversity, its percentage is subtracted, e.g. 125 - 20 = 105,
            ' before the same formula is evaluated.
            If fou.CoolCapacity <> 0 Then
                If ts.IsUseMaximumBuildingDiversity Then
                    _resultOuCool.DiversityDashValue = (coolCap / fou.CoolCapacity * 100) - ts.MaximumBuildingDiversity
                Else
                    _resultOuCool.DiversityDashValue = coolCap / fou.CoolCapacity * 100
                End If
            Else
                If ts.IsUseMaximumBuildingDiversity Then
                    _resultOuCool.DiversityDashValue = 100 - ts.MaximumBuildingDiversity
                Else
                    _resultOuCool.DiversityDashValue = 100
                End If
            End If
            If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaE, _resultOuCool.DiversityDashValue, _resultOuCool.DiversityDashFactor, _resultOuCool.DiversityDashValue,
                  _resultOuCool.IT_MIN_IWBT, _resultOuCool.IT_MIN_IWBT, Nothing) Then _resultOuCool.DiversityDashFactor = 1

            ' The final factor is the dash factor raised to at least mini.
            If _resultOuCool.DiversityDashFactor < mini Then
                _resultOuCool.FinalDiversityFactor = mini
            Else
                _resultOuCool.FinalDiversityFactor = _resultOuCool.DiversityDashFactor
            End If

        End If
        'キャリアの場合、「多数室は係数を１以下にしない」 End

        _resultOuCool.Corrected = fou.CoolCapacity * _resultOuCool.IT_Factor * _resultOuCool.ODB_Factor *
            _resultOuCool.Pipe_Factor * _resultOuCool.Defrost_Factor * _resultOuCool.Altitude_Factor *
                _resultOuCool.FinalDiversityFactor


        ' Corrected multiplies the outdoor capacity by every factor. Under the 2023 logic, the
        ' capacity ratio uses it only if _correctIuCapa allows.
        Dim isUseIu As Boolean = True
        If _calcLogic2023 Then isUseIu = _correctIuCapa

        ' CalcSLC is the corrected outdoor capacity per nominal indoor capacity; with building
        ' diversity it uses factored indoor capacity times (1 + diversity/100), e.g. 20 gives ×
        ' 1.2.
        If Not Me.TubingSystem.IsUseMaximumBuildingDiversity Then

            If isUseIu AndAlso coolCap <> 0 Then
                _resultOuCool.CalcSLC = _resultOuCool.Corrected / coolCap
            Else
                _resultOuCool.CalcSLC = 1
            End If

        Else

            If isUseIu AndAlso coolCapH <> 0 Then
                _resultOuCool.CalcSLC = _resultOuCool.Corrected / coolCapH * (ts.MaximumBuildingDiversity / 100 + 1)
            Else
                _resultOuCool.CalcSLC = 1 * (ts.MaximumBuildingDiversity / 100 + 1)
            End If

        End If
        ' The ratio is capped at 1, so FinalSLC never raises capacity.
        If 1 < _resultOuCool.CalcSLC Then
            _resultOuCool.FinalSLC = 1
        Else
            _resultOuCool.FinalSLC = _resultOuCool.CalcSLC
        End If

        If dv <> 0 Then

            _resultOuHeat.StdDiversityValue = 100
            _resultOuHeat.StdDiversityFactor = 1
            _resultOuHeat.DiversityDashValue = _resultOuCool.DiversityDashValue
            _resultOuHeat.DiversityDashFactor = 1
            _resultOuHeat.FinalDiversityFactor = 1

        Else

            ' Heating reuses the cooling diversity percentages but evaluates them with FormulaJ
            ' and without wet-bulb inputs.
            _resultOuHeat.StdDiversityValue = _resultOuCool.StdDiversityValue
            If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaJ, _resultOuHeat.StdDiversityValue, _resultOuHeat.StdDiversityFactor, _resultOuHeat.StdDiversityValue, Nothing, Nothing, Nothing) Then _resultOuHeat.StdDiversityFactor = 1

            _resultOuHeat.DiversityDashValue = _resultOuCool.DiversityDashValue

            If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaJ, _resultOuHeat.DiversityDashValue, _resultOuHeat.DiversityDashFactor, _resultOuHeat.DiversityDashValue, Nothing, Nothing, Nothing) Then _resultOuHeat.DiversityDashFactor = 1

            ' The same mini lower bound applies to the heating diversity factor.
            If _resultOuHeat.DiversityDashFactor < mini Then
                _resultOuHeat.FinalDiversityFactor = mini
            Else
                _resultOuHeat.FinalDiversityFactor = _resultOuHeat.DiversityDashFactor
            End If

        End If

        'キャリアの場合、「多数室は係数を１以下にしない」　End

        _resultOuHeat.Corrected = fou.HeatCapacity(Me.TubingSystem.UseHeatMax) * _resultOuHeat.IT_Factor * _resultOuHeat.ODB_Factor *
            _resultOuHeat.Pipe_Factor * _resultOuHeat.Defrost_Factor * _resultOuHeat.Altitude_Factor *
                _resultOuHeat.FinalDiversityFactor

        ' Heating ratio mirrors cooling, using heatCap or heatCapH.
        If Not Me.TubingSystem.IsUseMaximumBuildingDiversity Then

            If isUseIu AndAlso heatCap <> 0 Then
                _resultOuHeat.CalcSLC = _resultOuHeat.Corrected / heatCap
            Else
                _resultOuHeat.CalcSLC = 1
            End If

        Else

            If isUseIu AndAlso heatCapH <> 0 Then
                _resultOuHeat.CalcSLC = _resultOuHeat.Corrected / heatCapH * (ts.MaximumBuildingDiversity / 100 + 1)
            Else
                _resultOuHeat.CalcSLC = 1 * (ts.MaximumBuildingDiversity / 100 + 1)
            End If
        End If
        ' Capped at 1 like the cooling ratio.
        If 1 < _resultOuHeat.CalcSLC Then
            _resultOuHeat.FinalSLC = 1
        Else
            _resultOuHeat.FinalSLC = _resultOuHeat.CalcSLC
        End If

        ' Always returns True; results are delivered only through _resultOuCool and _resultOuHeat.
        Return True

    End Function


#End Region

End Class
