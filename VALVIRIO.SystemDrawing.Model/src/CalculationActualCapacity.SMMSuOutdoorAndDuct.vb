' Works out the corrected outdoor-unit cooling and heating capacity for a tubing system, and the
' duct sensible-heat values for a single indoor unit. CalcOutdoorUnitSMMSu reads the
' per-indoor-unit results already stored in _resultCool_SOLVIMEX and _resultHeat_SOLVIMEX. From
' them it takes the weakest indoor temperature factor and piping factor. It then adds outdoor
' temperature, defrost, altitude and diversity factors from formula lookups, multiplies them into
' _resultOuCool and _resultOuHeat, and divides by the summed indoor demand to get the SLC ratios.
' CalcIndoorUnitsDuctSensibleHeat builds a sensible factor from per-parameter formulas and passes
' it through the shared helpers CalcTD, CalcDeltaT and CalcTdew.
Imports System.Math

Partial Public Class CalculationActualCapacity

    ''' <summary>
    ''' Overwrites both outdoor result objects from scratch on every call and always returns True.
    ''' It needs the per-unit SOLVIMEX dictionaries to be filled first, keyed by each indoor unit's
    ''' Key as a string; the first loop looks units up by that key, so a missing entry makes the
    ''' lookup fail.
    ''' </summary>
    Private Function CalcOutdoorUnitSMMSu(ts As TubingSystem, fou As FixedOutdoorUnit) As Boolean

        Dim isStandard As Boolean = ts.IsSMMS_u_Standard

        _resultOuCool.Initialize()
        _resultOuHeat.Initialize()

        _resultOuCool.IT_Factor = 10
        _resultOuHeat.IT_Factor = 10
        Dim minpf As Decimal = 1000

        Dim SumRequiredCooling As Decimal = 0
        Dim SumRequiredHeating As Decimal = 0
        Dim sumCorrectedCooling As Decimal = 0
        Dim sumCorrectedHeating As Decimal = 0
        ' Units without a master model are skipped, so they add nothing to the sums. The corrected
        ' sums weight each unit's rated capacity by its own indoor temperature, piping and fan
        ' factors, and are used only in the maximum-building-diversity branch of the SLC
        ' calculation.
        For Each iu In ts.IndoorUnits
            If iu.Master(False) Is Nothing Then Continue For
            Dim resultInCool = _resultCool_SOLVIMEX(iu.Key.ToString())
            Dim resultInHeat = _resultHeat_SOLVIMEX(iu.Key.ToString())

            SumRequiredCooling += iu.Master(False).CoolCapacity
            sumCorrectedCooling += iu.Master(False).CoolCapacity * resultInCool.室内温度Factor * resultInCool.配管Factor * resultInCool.FanFactor
            ' Heating demand is summed only when neither the outdoor unit nor this indoor unit is
            ' cooling-only, so an all-cooling system leaves both heating sums at 0.
            If Not fou.IsCoolingOnly AndAlso Not iu.IsCoolingOnly Then
                SumRequiredHeating += iu.Master(False).HeatCapacity(TubingSystem.UseHeatMax)
                sumCorrectedHeating += iu.Master(False).HeatCapacity(TubingSystem.UseHeatMax) * resultInHeat.室内温度Factor * resultInHeat.配管Factor * resultInHeat.FanFactor
            End If
        Next

        ' Among the eligible units, the smallest 室内温度Factor decides the outdoor IT_Factor.
        ' Softening can then adjust it, and when Softing2Level is 2 or 3 the adjusted value is
        ' capped at TEMP_FACTOR_CAP.
        For Each result_ In _resultCool_SOLVIMEX.Values
            If result_.iu.Master(False) IsNot Nothing AndAlso result_.iu.Master(False).CoolCapacity <> 0 Then

                '冷房最低室内温度ファクタ
                If Not result_.iu.IsAllFreshAir_Utype(True) AndAlso result_.iu.DxCorrect_Cool AndAlso result_.室内温度Factor < _resultOuCool.IT_Factor Then
                    _resultOuCool.IT_FactorOrg = result_.室内温度FactorOrg
                    _resultOuCool.IT_FactorNoSoft = result_.室内温度FactorOrg
                    _resultOuCool.IT_Factor = result_.室内温度FactorOrg
                    If _calcSoftening Then
                        _resultOuCool.IT_Factor = CarrierMESoftning_IU(result_.iu, result_.室内温度FactorOrg)
                        If RootConstants.IsLcChecker Then
                            _resultOuCool.IT_Factor = (100 + TubingSystem.TempIUCoolSpecialFactor) * _resultOuCool.IT_Factor / 100
                        End If
                        If TEMP_FACTOR_CAP < _resultOuCool.IT_Factor Then
                            Select Case TubingSystem.OwnerCollection.Document.Softing2Level
                                Case 2, 3
                                    _resultOuCool.IT_Factor = TEMP_FACTOR_CAP
                            End Select
                        End If
                    End If
                End If

                ' In a mixed system with U-type all-fresh-air units, those units are left out of
                ' the piping-factor selection below. They still count in the temperature-factor
                ' selection above.
                Dim iuValid = True
                If Not TubingSystem.isUtypeAllFresh() AndAlso TubingSystem.IsMixedUtypeAFA Then
                    If TubingSystem.IsSMMS_u_Standard OrElse TubingSystem.IsSMMS_u_FA_SameProcOtherSystem Then
                        If result_.iu.IsAllFreshAir_Utype(True) Then
                            'We don't want to consider Fresh air units 
                            iuValid = False
                        End If
                    End If
                End If

                ' Takes every pipe detail from the single unit with the strictly smallest
                ' 配管Factor, so on a tie the earlier unit is kept. For example, factors 0.95, 0.92,
                ' 0.92 select the second unit.
                If iuValid AndAlso result_.配管Factor < minpf Then
                    minpf = result_.配管Factor
                    _resultOuCool.IT_MIN_IWBT = result_.E_室内温度
                    _resultOuCool.PipeH2 = result_.I_室外上_室内下_落差
                    _resultOuCool.PipeH_Factor = result_.I_室外上_室内下_落差補正
                    _resultOuCool.PipeLengthMax = result_.H_室外_室内_配管相当長
                    _resultOuCool.PipeLengthCorrected = result_.J_室外_室内_落差考慮配管長
                    _resultOuCool.Pipe_FactorOrg = result_.配管FactorOrg
                    _resultOuCool.Pipe_Factor = result_.配管Factor
                End If

                ' Under the 2023 logic, Pipe_FactorOrg becomes a running minimum of 配管FactorOrg
                ' over all valid units, and Pipe_Factor is made equal to it, replacing the
                ' softened value set just above. The zero check keeps a not-yet-set zero from
                ' winning the Min.
                If iuValid AndAlso _calcLogic2023 AndAlso _resultOuCool.Pipe_FactorOrg <> 0 Then
                    _resultOuCool.Pipe_FactorOrg = Min(result_.配管FactorOrg, _resultOuCool.Pipe_FactorOrg)
                    _resultOuCool.Pipe_Factor = _resultOuCool.Pipe_FactorOrg
                End If
            End If
        Next
        ' With no per-unit results at all, the piping factor comes from FormulaD evaluated at 0,
        ' or is 1 when the lookup fails.
        If _resultCool_SOLVIMEX.Values.Count = 0 Then
            ' GetFactor hands the looked-up factor back through its third argument and returns
            ' False when no factor could be found. Every caller in this file then falls back to 1
            ' or 0.
            If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaD, 0, _resultOuCool.Pipe_FactorOrg, 0, Nothing, Nothing, Nothing) Then _resultOuCool.Pipe_FactorOrg = 1
            _resultOuCool.Pipe_Factor = _resultOuCool.Pipe_FactorOrg
        End If
        If _resultOuCool.IT_Factor = 10 Then _resultOuCool.IT_Factor = 1 : _resultOuCool.IT_FactorOrg = 1

        ' minpf is reset so the heating loop picks its own worst-piping unit, independently of the
        ' cooling choice.
        minpf = 1000
        If Not fou.IsCoolingOnly Then
            For Each result In _resultHeat_SOLVIMEX.Values

                ' Cooling-only indoor units are skipped only when they also have no heating
                ' capacity, so a cooling-only unit with a positive rating still takes part.
                If result.iu.IsCoolingOnly AndAlso result.iu.Master(False).HeatCapacity(TubingSystem.UseHeatMax) <= 0 Then
                    Continue For
                End If

                If Not result.iu.IsAllFreshAir_Utype(True) AndAlso result.iu.DxCorrect_Heat AndAlso result.室内温度Factor < _resultOuHeat.IT_Factor Then
                    _resultOuHeat.IT_FactorOrg = result.室内温度FactorOrg
                    _resultOuHeat.IT_FactorNoSoft = result.室内温度FactorOrg
                    _resultOuHeat.IT_Factor = result.室内温度Factor
                    If _calcSoftening Then
                        If RootConstants.IsLcChecker Then
                            _resultOuHeat.IT_Factor = (100 + TubingSystem.TempIUHeatSpecialFactor) * _resultOuHeat.IT_Factor / 100
                        End If
                        If TEMP_FACTOR_CAP < _resultOuHeat.IT_Factor Then
                            Select Case TubingSystem.OwnerCollection.Document.Softing2Level
                                Case 2, 3
                                    _resultOuHeat.IT_Factor = TEMP_FACTOR_CAP
                            End Select
                        End If
                    End If
                End If

                Dim iuValid = True
                If Not TubingSystem.isUtypeAllFresh() AndAlso TubingSystem.IsMixedUtypeAFA Then
                    If TubingSystem.IsSMMS_u_Standard OrElse TubingSystem.IsSMMS_u_FA_SameProcOtherSystem Then
                        If result.iu.IsAllFreshAir_Utype(True) Then
                            'We don't want to consider Fresh air units 
                            iuValid = False
                        End If
                    End If
                End If

                ' Unlike cooling, heating starts Pipe_Factor from the unsoftened 配管FactorOrg,
                ' applies only the LC-checker percentage, and then caps the result at 1.
                ' Pipe_FactorOrg is left uncapped.
                If iuValid AndAlso result.配管Factor < minpf Then
                    minpf = result.配管Factor
                    _resultOuHeat.IT_MIN_IWBT = result.E_室内温度
                    _resultOuHeat.PipeH2 = result.I_室外上_室内下_落差
                    _resultOuHeat.PipeH_Factor = result.I_室外上_室内下_落差補正
                    _resultOuHeat.PipeLengthMax = result.H_室外_室内_配管相当長
                    _resultOuHeat.PipeLengthCorrected = result.J_室外_室内_落差考慮配管長
                    _resultOuHeat.Pipe_Factor = result.配管FactorOrg
                    _resultOuHeat.Pipe_FactorOrg = result.配管FactorOrg
                    If _calcSoftening AndAlso RootConstants.IsLcChecker Then
                        _resultOuHeat.Pipe_Factor = (100 + TubingSystem.LiftIUHeatSpecialFactor) * _resultOuHeat.Pipe_Factor / 100
                    End If
                    If 1.0 < _resultOuHeat.Pipe_Factor Then
                        _resultOuHeat.Pipe_Factor = 1
                    End If
                End If

                If iuValid AndAlso _calcLogic2023 AndAlso _resultOuHeat.Pipe_FactorOrg <> 0 Then
                    _resultOuHeat.Pipe_FactorOrg = Min(result.配管FactorOrg, _resultOuHeat.Pipe_FactorOrg)
                    _resultOuHeat.Pipe_Factor = _resultOuHeat.Pipe_FactorOrg
                End If
            Next
        End If
        If _resultOuHeat.IT_Factor = 10 Then _resultOuHeat.IT_Factor = 1 : _resultOuHeat.IT_FactorOrg = 1

        ' Cooling evaluates its outdoor factor at the design dry-bulb value and heating at the
        ' design wet-bulb value. OT_MIN is passed both as the formula input and as the fourth
        ' argument.
        _resultOuCool.OT_MIN = ts.OuterDesignCondition.DB.Cooling
        _resultOuHeat.OT_MIN = ts.OuterDesignCondition.WB.Heating

        ' The NoSoft and Org copies keep the unsoftened formula result, so reports can show it
        ' next to the softened ODB_Factor.
        If Not (FixedActualCapacityCalculations.GetFactor(fou.FormulaB, _resultOuCool.OT_MIN, _resultOuCool.ODB_Factor, _resultOuCool.OT_MIN, Nothing, Nothing, Nothing)) Then _resultOuCool.ODB_Factor = 1
        _resultOuCool.ODB_FactorOrg = _resultOuCool.ODB_Factor
        _resultOuCool.ODB_FactorNoSoft = _resultOuCool.ODB_Factor
        If _calcSoftening Then
            _resultOuCool.ODB_Factor = CarrierMESoftning_OU(_resultOuCool.ODB_Factor)
            If RootConstants.IsLcChecker Then
                _resultOuCool.ODB_Factor = (100 + TubingSystem.TempOUCoolSpecialFactor) * _resultOuCool.ODB_Factor / 100
            End If

            If TEMP_FACTOR_CAP < _resultOuCool.ODB_Factor Then
                Select Case TubingSystem.OwnerCollection.Document.Softing2Level
                    Case 2, 3
                        _resultOuCool.ODB_Factor = TEMP_FACTOR_CAP
                End Select
            End If
        End If

        ' The high-heating formula is used only when the system has HighHeating set and
        ' FormulaG_High is neither empty nor "-". Otherwise FormulaG is used.
        If _ts.HighHeating AndAlso fou.FormulaG_High IsNot Nothing AndAlso fou.FormulaG_High <> "" AndAlso fou.FormulaG_High <> "-" Then
            ''高温仕様
            If Not (FixedActualCapacityCalculations.GetFactor(fou.FormulaG_High, _resultOuHeat.OT_MIN, _resultOuHeat.ODB_Factor, _resultOuHeat.OT_MIN, Nothing, Nothing, Nothing)) Then _resultOuHeat.ODB_Factor = 1
        Else
            If Not (FixedActualCapacityCalculations.GetFactor(fou.FormulaG, _resultOuHeat.OT_MIN, _resultOuHeat.ODB_Factor, _resultOuHeat.OT_MIN, Nothing, Nothing, Nothing)) Then _resultOuHeat.ODB_Factor = 1
        End If
        _resultOuHeat.ODB_FactorOrg = _resultOuHeat.ODB_Factor
        _resultOuHeat.ODB_FactorNoSoft = _resultOuHeat.ODB_Factor

        ' Heating softening applies only the LC-checker percentage and the cap.
        ' CarrierMESoftning_OU is called for cooling only.
        If _calcSoftening Then
            If RootConstants.IsLcChecker Then
                _resultOuHeat.ODB_Factor = (100 + TubingSystem.TempOUHeatSpecialFactor) * _resultOuHeat.ODB_Factor / 100
            End If

            If TEMP_FACTOR_CAP < _resultOuHeat.ODB_Factor Then
                Select Case TubingSystem.OwnerCollection.Document.Softing2Level
                    Case 2, 3
                        _resultOuHeat.ODB_Factor = TEMP_FACTOR_CAP
                End Select
            End If
        End If


        ' Outside the 2023 logic, a FormulaD2O recomputes the cooling pipe factor from the
        ' original pipe, indoor-temperature and outdoor-temperature factors. A zero Pipe_FactorOrg
        ' is first replaced by 1 so the formula gets a usable input. After the Softing2Level
        ' safety percentage and the LC-checker percentage are applied, the result is capped at 1.
        If Not String.IsNullOrEmpty(fou.FormulaD2O) AndAlso Not _calcLogic2023 Then
            If _resultOuCool.Pipe_FactorOrg = 0 Then
                _resultOuCool.Pipe_FactorOrg = 1
            End If
            If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaD2O, _resultOuCool.Pipe_FactorOrg, _resultOuCool.Pipe_Factor, _resultOuCool.Pipe_FactorOrg, _resultOuCool.IT_FactorOrg, _resultOuCool.IT_FactorOrg, _resultOuCool.ODB_FactorOrg) Then
                _resultOuCool.Pipe_Factor = 1
            End If

            If _calcSoftening Then
                Select Case TubingSystem.OwnerCollection.Document.Softing2Level
                    Case 2
                        _resultOuCool.Pipe_Factor = _resultOuCool.Pipe_Factor * (100 + TubingSystem.GetTypicalFixedOutdoorUnit().SafetyPipe2) / 100
                    Case 3
                        _resultOuCool.Pipe_Factor = _resultOuCool.Pipe_Factor * (100 + TubingSystem.GetTypicalFixedOutdoorUnit().SafetyPipe3) / 100
                End Select
                If RootConstants.IsLcChecker Then
                    _resultOuCool.Pipe_Factor = (100 + TubingSystem.LiftIUCoolSpecialFactor) * _resultOuCool.Pipe_Factor / 100
                End If
            End If

            If 1.0 < _resultOuCool.Pipe_Factor Then
                _resultOuCool.Pipe_Factor = 1
            End If
        End If

        ' Runs after every piping calculation, so when piping rules are not checked or simple mode
        ' is on, all four pipe factors end up as 1 whatever was computed above.
        If Not _ts.Document.IsPipingRuleChecked OrElse RootConstants.IsSimpleMode Then
            _resultOuCool.Pipe_FactorOrg = 1
            _resultOuCool.Pipe_Factor = 1
            _resultOuHeat.Pipe_FactorOrg = 1
            _resultOuHeat.Pipe_Factor = 1
        End If


        ' Cooling gets no defrost reduction. The heating defrost factor comes from FormulaK at the
        ' heating outdoor value.
        _resultOuCool.Defrost_Factor = 1
        If Not (FixedActualCapacityCalculations.GetFactor(fou.FormulaK, _resultOuHeat.OT_MIN, _resultOuHeat.Defrost_Factor, _resultOuHeat.OT_MIN, Nothing, Nothing, Nothing)) Then _resultOuHeat.Defrost_Factor = 1

        _resultOuCool.Altitude_Factor = ts.Document.Properties.AltitudeCoefOutdoorCool
        _resultOuHeat.Altitude_Factor = ts.Document.Properties.AltitudeCoefOutdoorHeat

        ' Acts as a lower bound: a diversity factor below 1 is raised to 1, so diversity can only
        ' increase capacity. The heating side uses the same floor.
        Dim minDV_Cool As Decimal = 1

        If fou.CoolCapacity <> 0 Then
            ' Demand as a percentage of outdoor capacity. For example, 28 required against 22.4
            ' rated gives 125. A zero rated capacity is treated as 100 percent.
            _resultOuCool.StdDiversityValue = SumRequiredCooling / fou.CoolCapacity * 100
        Else
            _resultOuCool.StdDiversityValue = 100
        End If
        If Not (FixedActualCapacityCalculations.GetFactor(fou.FormulaE, _resultOuCool.StdDiversityValue, _resultOuCool.StdDiversityFactor,
                          _resultOuCool.StdDiversityValue, _resultOuCool.IT_MIN_IWBT, _resultOuCool.IT_MIN_IWBT, Nothing)) Then _resultOuCool.StdDiversityFactor = 1

        If fou.CoolCapacity <> 0 Then
            If ts.IsUseMaximumBuildingDiversity Then
                ' Subtracts MaximumBuildingDiversity in percentage points, so 125 with a diversity
                ' of 10 becomes 115.
                _resultOuCool.DiversityDashValue = SumRequiredCooling / fou.CoolCapacity * 100 - ts.MaximumBuildingDiversity
            Else
                _resultOuCool.DiversityDashValue = SumRequiredCooling / fou.CoolCapacity * 100
            End If
        Else
            If ts.IsUseMaximumBuildingDiversity Then
                _resultOuCool.DiversityDashValue = 100 - ts.MaximumBuildingDiversity
            Else
                _resultOuCool.DiversityDashValue = 100
            End If
        End If
        If Not (FixedActualCapacityCalculations.GetFactor(fou.FormulaE, _resultOuCool.DiversityDashValue, _resultOuCool.DiversityDashFactor,
                          _resultOuCool.DiversityDashValue, _resultOuCool.IT_MIN_IWBT, _resultOuCool.IT_MIN_IWBT, Nothing)) Then _resultOuCool.DiversityDashFactor = 1

        If _resultOuCool.DiversityDashFactor < minDV_Cool Then
            _resultOuCool.FinalDiversityFactor = minDV_Cool
        Else
            _resultOuCool.FinalDiversityFactor = _resultOuCool.DiversityDashFactor
        End If

        ' Outside the 2023 logic, the SLC ratio is always computed. Under it, _correctIuCapa can
        ' switch the division off, leaving only the base value 1 or 1 times the diversity
        ' multiplier.
        Dim correctIuCapa = True
        If _calcLogic2023 Then
            correctIuCapa = _correctIuCapa
        End If

        ' Multiplies the rated capacity by every factor. For example, 22.4 × 0.95 × 1.0 × 0.9 × 1
        ' × 1 × 1 = 19.152.
        _resultOuCool.Corrected = fou.CoolCapacity * _resultOuCool.IT_Factor * _resultOuCool.ODB_Factor * _resultOuCool.Pipe_Factor * _resultOuCool.Defrost_Factor * _resultOuCool.Altitude_Factor * _resultOuCool.FinalDiversityFactor

        ' Without building diversity, SLC is corrected capacity over raw demand, so 19.152 / 28 ≈
        ' 0.684. With it, the denominator is the factor-corrected demand and the ratio is scaled
        ' by 1 + diversity / 100, for example × 1.1 for 10.
        If Not TubingSystem.IsUseMaximumBuildingDiversity Then
            If correctIuCapa AndAlso SumRequiredCooling <> 0 Then
                _resultOuCool.CalcSLC = _resultOuCool.Corrected / SumRequiredCooling
            Else
                _resultOuCool.CalcSLC = 1
            End If
        Else
            If correctIuCapa AndAlso sumCorrectedCooling <> 0 Then
                _resultOuCool.CalcSLC = _resultOuCool.Corrected / sumCorrectedCooling * (ts.MaximumBuildingDiversity / 100 + 1)
            Else
                _resultOuCool.CalcSLC = 1 * (ts.MaximumBuildingDiversity / 100 + 1)
            End If
        End If
        ' FinalSLC is capped at 1, so spare outdoor capacity never scales indoor capacity up.
        If 1 < _resultOuCool.CalcSLC Then
            _resultOuCool.FinalSLC = 1
        Else
            _resultOuCool.FinalSLC = _resultOuCool.CalcSLC
        End If

        ' Heating reuses the diversity percentages computed from cooling demand and capacity, not
        ' heating figures. They are then evaluated with FormulaJ, which receives no indoor
        ' temperature input.
        _resultOuHeat.StdDiversityValue = _resultOuCool.StdDiversityValue

        If Not (FixedActualCapacityCalculations.GetFactor(fou.FormulaJ, _resultOuHeat.StdDiversityValue, _resultOuHeat.StdDiversityFactor, _resultOuHeat.StdDiversityValue, Nothing, Nothing, Nothing)) Then _resultOuHeat.StdDiversityFactor = 1

        _resultOuHeat.DiversityDashValue = _resultOuCool.DiversityDashValue

        If Not (FixedActualCapacityCalculations.GetFactor(fou.FormulaJ, _resultOuHeat.DiversityDashValue, _resultOuHeat.DiversityDashFactor, _resultOuHeat.DiversityDashValue, Nothing, Nothing, Nothing)) Then _resultOuHeat.DiversityDashFactor = 1

        If _resultOuHeat.DiversityDashFactor < minDV_Cool Then
            _resultOuHeat.FinalDiversityFactor = minDV_Cool
        Else
            _resultOuHeat.FinalDiversityFactor = _resultOuHeat.DiversityDashFactor
        End If
        _resultOuHeat.Corrected = fou.HeatCapacity(TubingSystem.UseHeatMax) * _resultOuHeat.IT_Factor * _resultOuHeat.ODB_Factor * _resultOuHeat.Pipe_Factor * _resultOuHeat.Defrost_Factor * _resultOuHeat.Altitude_Factor * _resultOuHeat.FinalDiversityFactor

        If Not TubingSystem.IsUseMaximumBuildingDiversity Then
            If correctIuCapa AndAlso SumRequiredHeating <> 0 Then
                _resultOuHeat.CalcSLC = _resultOuHeat.Corrected / SumRequiredHeating
            Else
                _resultOuHeat.CalcSLC = 1
            End If
        Else
            If correctIuCapa AndAlso sumCorrectedHeating <> 0 Then
                _resultOuHeat.CalcSLC = _resultOuHeat.Corrected / sumCorrectedHeating * (ts.MaximumBuildingDiversity / 100 + 1)
            Else
                _resultOuHeat.CalcSLC = 1 * (ts.MaximumBuildingDiversity / 100 + 1)
            End If
        End If
        If 1 < _resultOuHeat.CalcSLC Then
            _resultOuHeat.FinalSLC = 1
        Else
            _resultOuHeat.FinalSLC = _resultOuHeat.CalcSLC
        End If

        Return True

    End Function

    ''' <summary>
    ''' In simple mode, or when the master model has no DuctSensibleFormula, every output ends up 0.
    ''' In any other case, it multiplies one formula factor per DuctSensParams value into a sensible
    ''' rate and stores the rate, the sensible capacity and the CalcTD result on the unit.
    ''' </summary>
    Public Shared Sub CalcIndoorUnitsDuctSensibleHeat(ByRef iu As IndoorUnit)


        Dim sensibleFactor As Decimal = 0
        Dim tdew As Decimal = 0
        If Not RootConstants.IsSimpleMode Then
            Dim formula As String = iu.Master(False).DuctSensibleFormula
            If formula <> "" Then
                Dim paramsList As New Dictionary(Of Integer, Decimal)
                ' Parameter 1 is the required cooling scaled by 1000. Parameters 3 and 4 come from
                ' the room when there is one, otherwise from the unit's own cooling conditions,
                ' and relative humidity is stored as a fraction (for example 50 becomes 0.5).
                paramsList.Add(1, iu.RequiredCooling * 1000)
                paramsList.Add(2, iu.RequireAirVolume)
                If iu.Room IsNot Nothing Then
                    paramsList.Add(3, iu.Room.CoolDB)
                    paramsList.Add(4, iu.Room.CoolRH / 100)
                Else
                    paramsList.Add(3, iu.Temperature.DB.Cooling)
                    paramsList.Add(4, iu.Temperature.RH.Cooling / 100)
                End If

                sensibleFactor = 1
                ' The per-parameter formula key is the formula name followed by the enum's integer
                ' value. The lookup in paramsList needs every DuctSensParams value to be one of
                ' the keys 1 to 4 added above.
                For Each param As DuctSensParams In System.Enum.GetValues(GetType(DuctSensParams))
                    Dim keyparam = formula & CInt(param).ToString

                    Dim keyvalue = paramsList(param)
                    Dim factor As Decimal = 0
                    If FixedActualCapacityCalculations.GetFactor(keyparam, keyvalue, factor, keyvalue, Nothing, Nothing, Nothing) Then
                        sensibleFactor *= factor
                    Else
                        sensibleFactor = 0
                    End If

                    ' One failed or zero factor makes the whole product 0 and stops the loop,
                    ' because further multiplication could not change it.
                    If sensibleFactor = 0 Then
                        Exit For
                    End If
                Next

                ' DuctSensibleTD is computed with the product factor, before any DTSR replacement
                ' below.
                tdew = CalcTD(paramsList(1), paramsList(2), paramsList(3), sensibleFactor)
                ' A product of 0.99 or more is replaced by the DTSR formula evaluated at
                ' CalcDeltaT. A failed DTSR lookup makes the rate 0.
                If sensibleFactor >= 0.99 Then
                    Dim deltaT = CalcDeltaT(paramsList(1), paramsList(2), paramsList(3), paramsList(4), sensibleFactor)

                    Dim sensibleFactor_ As Decimal = 0
                    If FixedActualCapacityCalculations.GetFactor("DTSR", deltaT, sensibleFactor_, deltaT, Nothing, Nothing, Nothing) Then
                        sensibleFactor = sensibleFactor_
                    Else
                        sensibleFactor = 0
                    End If


                End If
            End If
        End If

        ' The rate is stored as a percentage, so 0.85 becomes 85. The sensible capacity is based
        ' on CorrectedCooling rather than on the RequiredCooling used in the parameters.
        iu.DuctSensibleRate = sensibleFactor * 100

        If sensibleFactor = 0 Then
            iu.DuctSensible = 0
        Else
            iu.DuctSensible = iu.CorrectedCooling * sensibleFactor
        End If
        iu.DuctSensibleTD = tdew

    End Sub

    ''' <summary>
    ''' Returns the CalcTD value minus the CalcTdew value for the same dry-bulb and humidity inputs.
    ''' </summary>
    Private Shared Function CalcDeltaT(cooling As Decimal, airVolume As Decimal, db As Decimal, rh As Decimal, sensibleRate As Decimal) As Decimal
        Dim td = CalcTD(cooling, airVolume, db, sensibleRate)
        Dim tdew = CalcTdew(db, rh)
        Return td - tdew
    End Function

    ''' <summary>
    ''' A zero air volume returns 0 instead of dividing. For example, cooling 5000, air volume 1000,
    ''' db 27 and rate 1 give 27 − 5000 / 330 ≈ 11.85.
    ''' </summary>
    Private Shared Function CalcTD(cooling As Decimal, airVolume As Decimal, db As Decimal, sensibleRate As Decimal) As Decimal
        Dim denom As Decimal = CoefA * airVolume
        If denom = 0 Then
            Return 0
        End If
        Return db - cooling * sensibleRate / denom
    End Function

    ''' <summary>
    ''' Inverts CalcEs: solving e = CoefB × 10^(CoefC × T / (T + CoefD)) for T gives CoefD ×
    ''' log10(CoefB / e) / (log10(e / CoefB) − CoefC). A zero e (for example rh 0) or a zero
    ''' denominator returns 0. For db 20 and rh 0.5, e ≈ 11.69 and the result is about 9.27.
    ''' </summary>
    Private Shared Function CalcTdew(db As Decimal, rh As Decimal) As Decimal
        Dim e As Decimal = CalcE(db, rh)
        If e = 0 Then
            Return 0
        End If
        Dim deno = Log10(e / CoefB) - 7.5
        If deno = 0 Then
            Return 0
        End If
        Return 237.3 * Log10(CoefB / e) / deno
    End Function

    Private Shared Function CalcE(db As Decimal, rh As Decimal) As Decimal
        Return CalcEs(db) * rh
    End Function

    ''' <summary>
    ''' Returns 0 when db equals −CoefD, to avoid dividing by zero. CalcTdew then also returns 0.
    ''' </summary>
    Private Shared Function CalcEs(db As Decimal) As Decimal
        Dim denom = db + CoefD
        If denom = 0 Then
            Return 0
        End If
        Return CoefB * 10 ^ (CoefC * db / denom)
    End Function

    ''' <summary>
    ''' 適用最大温度ファクタ
    ''' </summary>
    Private Const TEMP_FACTOR_CAP As Decimal = 1.2

    ''' <summary>
    ''' CoefA scales air volume in CalcTD. CoefB, CoefC and CoefD form the exponential in CalcEs,
    ''' and CalcTdew's inverse relies on them matching.
    ''' </summary>
    Private Const CoefA As Decimal = 0.33
    Private Const CoefB As Decimal = 6.1078
    Private Const CoefC As Decimal = 7.5
    Private Const CoefD As Decimal = 237.3


    ''' <summary>
    ''' Holds a room with its summed required cooling, sensible and heating loads, plus an
    ''' integer-keyed set of per-indoor-unit records carrying the same three loads and fixed and
    ''' error flags.
    ''' </summary>
    Public Class RoomGroup

        Public Class iuData

            Public IsFixed As Boolean = False
            Public IsError As Boolean = False
            Public RequiredCooling As Decimal = 0
            Public RequiredSensible As Decimal = 0
            Public RequiredHeating As Decimal = 0
            Public iu As IndoorUnit = Nothing

        End Class

        Public Room As Room
        Public RequiredCooling As Decimal = 0
        Public RequiredSensible As Decimal = 0
        Public RequiredHeating As Decimal = 0
        Public iuList As New Dictionary(Of Integer, iuData)

    End Class

End Class
