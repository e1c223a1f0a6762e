' Works out the corrected cooling and heating capacity of a large PAC tubing system from its rated
' values and a chain of correction factors. It first finds the longest equivalent pipe run over up
' to three systems: each system's main tube plus its longest outdoor-unit branch. That length, the
' first indoor unit's temperatures, elevation and fan speed, and the outdoor design conditions are
' passed through the master outdoor unit's formulas via FixedActualCapacityCalculations.GetFactor.
' The results fill per-unit records in _resultCool_SOLVIMEX and _resultHeat_SOLVIMEX, then
' _resultOuCool and _resultOuHeat. Room grouping drives CalcIU, and CalcIndoorUnitsCorrect runs
' last on the finished outdoor results.
Option Strict Off

Imports System.Math
Imports Belnedex.CadDrawing

Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model.RootConstants

Partial Public Class CalculationActualCapacity


#Region " Calculate Large PAC "

    ''' <summary>
    ''' Any missing precondition returns before _isBusy is set, so nothing is changed. Once past the
    ''' guards, the method runs to the end and resets _isBusy there.
    ''' </summary>
    Public Sub CalculationLargePAC()
        ' Blocks re-entry while a calculation is running. The flag is set just after the guards
        ' and cleared only on the last line.
        If _isBusy Then Return
        If Me.TubingSystem.SystemDivision Is Nothing Then Return
        If Me.TubingSystem.LargePACDetail Is Nothing Then Return
        If Me.TubingSystem.IndoorUnits.Count = 0 Then Return

        ' The master outdoor unit supplies every formula used below, so there is nothing to
        ' compute without it.
        Dim OuMaster As FixedOutdoorUnit = Me.TubingSystem.GetSystemOuMaster
        If OuMaster Is Nothing Then Return
        ' System 1's main tube is required. The tubes for systems 2 and 3 are optional and checked
        ' where they are used.
        If Me.TubingSystem.PacMainTube_1 Is Nothing Then Return

        _isBusy = True

        Dim coolOnly As Boolean = False
        ' In cool-only mode the heating indoor factor and heating totals are skipped, and CalcIU
        ' and CalcIndoorUnitsCorrect are told the same.
        If _ts.UnitType = UnitTypeKeys.CoolOnly Then coolOnly = True

        ' These rated capacities feed the diversity percentage and the final Corrected values of
        ' both outdoor results.
        Dim RatedCoolQ As Decimal = Me.TubingSystem.LargePACDetail.CoolRated
        Dim RatedHeatQ As Decimal = Me.TubingSystem.LargePACDetail.HeatRated

        Dim OtPac_Cool As Decimal
        Dim OtPac_Heat As Decimal
        Dim CoilCorrect As Decimal
        Dim ClgLiqCorrect As Decimal

        '----- 表2 系統配管1 -----'

        '*** SYSTEM 1 ***'

        Dim OtPac01_Clg As Decimal : OtPac_Cool = 0D
        Dim OtPac01_Htg As Decimal : OtPac_Heat = 0D
        ' The system's pipe length starts as its main tube's equivalent length, and the longest
        ' outdoor-unit branch is added to it below.
        Dim OtPac01 As Decimal = Me.TubingSystem.PacMainTube_1.EquivalentLength

        Dim OtPacOU As Decimal : OtPacOU = 0D
        Dim pac As TubingSystem.LargePACunit = Me.TubingSystem.LargePACUnits(LargePACSysPos.System1)

        ' Only layouts with 2 units and 2 tubes, or 3 units and 4 tubes, add a branch length. Any
        ' other count leaves OtPacOU at 0, so only the main tube counts.
        Select Case pac.Units.Count
            Case 2
                If pac.OuTubes.Count = 2 Then
                    ' With two units, the longer branch wins. For example, branches of 5 and 8
                    ' give 8.
                    OtPacOU = Math.Max(pac.OuTubes.ItemAt(0).EquivalentLength , pac.OuTubes.ItemAt(1).EquivalentLength)
                End If
            Case 3
                If pac.OuTubes.Count = 4 Then
                    ' With three units, tube 3 is added to tubes 1 and 2 as a shared run, while
                    ' tube 0 stands alone. The result is the largest of t0, t1+t3 and t2+t3. With
                    ' t0=6, t1=3, t2=4 and t3=2, the first Max gives max(6,5)=6 and the second
                    ' gives max(6,6)=6.
                    OtPacOU = Math.Max(pac.OuTubes.ItemAt(0).EquivalentLength, + pac.OuTubes.ItemAt(1).EquivalentLength + pac.OuTubes.ItemAt(3).EquivalentLength)
                    OtPacOU = Math.Max(OtPacOU, + pac.OuTubes.ItemAt(2).EquivalentLength + pac.OuTubes.ItemAt(3).EquivalentLength)
                End If
        End Select
        pac = Nothing

        ' OtPac01 now holds main tube plus longest branch for system 1.
        OtPac01 += OtPacOU

        ' System 1 sets the starting worst-case length. Later systems replace it only if they are
        ' longer.
        OtPac_Cool = OtPac01
        OtPac_Heat = OtPac01

        '*** SYSTEM 2 ***'

        Dim OtPac02_Clg As Decimal = 0D
        Dim OtPac02_Htg As Decimal = 0D
        Dim OtPac02 As Decimal = 0D
        ' Without a main tube for system 2, OtPac02 stays 0, so it can never win the comparisons
        ' below.
        If Me.TubingSystem.PacMainTube_2 IsNot Nothing Then

            OtPac02 = Me.TubingSystem.PacMainTube_2.EquivalentLength
            OtPacOU = 0D
            Dim pac2 As TubingSystem.LargePACunit = Me.TubingSystem.LargePACUnits(LargePACSysPos.System2)
            Select Case pac2.Units.Count
                Case 2
                    If pac2.OuTubes.Count = 2 Then
                        OtPacOU = Math.Max(pac2.OuTubes.ItemAt(0).EquivalentLength, pac2.OuTubes.ItemAt(1).EquivalentLength)
                    End If
                Case 3
                    If pac2.OuTubes.Count = 4 Then
                        OtPacOU = Math.Max(pac2.OuTubes.ItemAt(0).EquivalentLength, + pac2.OuTubes.ItemAt(1).EquivalentLength + pac2.OuTubes.ItemAt(3).EquivalentLength)
                        OtPacOU = Math.Max(OtPacOU, + pac2.OuTubes.ItemAt(2).EquivalentLength + pac2.OuTubes.ItemAt(3).EquivalentLength)
                    End If
            End Select
            pac2 = Nothing

            OtPac02 += OtPacOU

            ' A strict comparison, so a tie leaves system 1's value in place. The values are equal
            ' then anyway.
            If OtPac02 > OtPac01 Then
                OtPac02_Clg = OtPac02
                OtPac02_Htg = OtPac02

                OtPac_Cool = OtPac02
                OtPac_Heat = OtPac02
            End If

        End If

        '*** SYSTEM 3 ***'

        Dim OtPac03_Clg As Decimal = 0D
        Dim OtPac03_Htg As Decimal = 0D
        Dim OtPac03 As Decimal = 0D
        If Me.TubingSystem.PacMainTube_3 IsNot Nothing Then

            OtPac03 = Me.TubingSystem.PacMainTube_3.EquivalentLength

            OtPacOU = 0D
            Dim pac3 As TubingSystem.LargePACunit = Me.TubingSystem.LargePACUnits(LargePACSysPos.System3)
            Select Case pac3.Units.Count
                Case 2
                    If pac3.OuTubes.Count = 2 Then
                        OtPacOU = Math.Max(pac3.OuTubes.ItemAt(0).EquivalentLength, pac3.OuTubes.ItemAt(1).EquivalentLength)
                    End If
                Case 3
                    If pac3.OuTubes.Count = 4 Then
                        OtPacOU = Math.Max(pac3.OuTubes.ItemAt(0).EquivalentLength, +pac3.OuTubes.ItemAt(1).EquivalentLength + pac3.OuTubes.ItemAt(3).EquivalentLength)
                        OtPacOU = Math.Max(OtPacOU, + pac3.OuTubes.ItemAt(2).EquivalentLength + pac3.OuTubes.ItemAt(3).EquivalentLength)
                    End If
            End Select
            pac3 = Nothing

            OtPac03 += OtPacOU

            ' System 3 must beat both earlier systems. For example, OtPac01=40 and OtPac02=55 give
            ' a max of 55, so an OtPac03 of 50 is ignored and 60 replaces the length.
            If Math.Max(OtPac01, OtPac02) < OtPac03 Then
                OtPac03_Clg = OtPac03
                OtPac03_Htg = OtPac03

                OtPac_Cool = OtPac03
                OtPac_Heat = OtPac03
            End If

        End If

        '*** O/D Heating Bakup Settings ***'

        Dim iu1 As IndoorUnit = Me.TubingSystem.IndoorUnits.First
        Dim dsgn As FixedIndoorUnitDivision = iu1.MasterDivision

        '********************************************************************************************************'
        '****                                  Calculate Indoor Units                                        ****'
        '********************************************************************************************************'

        Dim outFacCool1 As Decimal : outFacCool1 = 1
        Dim outFacHeat1 As Decimal : outFacHeat1 = 1
        Dim pipingFactCool As Decimal : pipingFactCool = 1
        Dim pipingFactHeat As Decimal : pipingFactHeat = 1

        ' Indoor temperature factor for cooling, from FormulaA applied to the cooling wet-bulb
        ' temperature. If GetFactor reports failure, the factor falls back to 1.
        If FixedActualCapacityCalculations.GetFactor(OuMaster.FormulaA, iu1.Temperature.WB.Cooling, outFacCool1, iu1.Temperature.WB.Cooling, Nothing, Nothing, Nothing) = False Then
            outFacCool1 = 1
        End If
        ' The heating factor uses FormulaF on the heating dry-bulb temperature. It is skipped in
        ' cool-only mode and then stays at 1.
        If Not coolOnly Then
            If FixedActualCapacityCalculations.GetFactor(OuMaster.FormulaF, iu1.Temperature.DB.Heating, outFacHeat1, iu1.Temperature.DB.Heating, Nothing, Nothing, Nothing) = False Then
                outFacHeat1 = 1
            End If
        End If

        Dim iu_高低差 As Decimal : iu_高低差 = 0
        ' The sign is inverted: a unit at +5 gives iu_高低差 = -5, and a unit at -3 gives +3. Zero
        ' stays zero.
        If iu1.Elevation = 0 Then
            iu_高低差 = 0
        ElseIf iu1.Elevation > 0 Then
            iu_高低差 = -iu1.Elevation
        Else
            iu_高低差 = Math.Abs(iu1.Elevation)
        End If

        Dim pipingDistFactさしsao As Decimal : pipingDistFactさしsao = 1
        ' FormulaDZ gives a coefficient that scales the height difference. On failure it becomes 0
        ' rather than 1, so the height difference then adds nothing to the pipe length in the next
        ' step.
        If FixedActualCapacityCalculations.GetFactor(OuMaster.FormulaDZ, OtPac_Cool, pipingDistFactさしsao, iu_高低差, Nothing, Nothing, Nothing) = False Then
            pipingDistFactさしsao = 0
        End If

        Dim pipingFact_High As Decimal : pipingFact_High = 1
        ' The length passed in is the pipe length plus the absolute scaled drop, while the signed
        ' form goes in as the fourth argument. With OtPac_Cool=40, coefficient 0.5 and iu_高低差=-10,
        ' the values are 45 and 35.
        If FixedActualCapacityCalculations.GetFactor(OuMaster.FormulaD, OtPac_Cool + Math.Abs(pipingDistFactさしsao * iu_高低差), pipingFact_High, OtPac_Cool + (pipingDistFactさしsao * iu_高低差), Nothing, Nothing, Nothing) = False Then
            pipingFact_High = 1
        End If

        ' With no FormulaD2I, the length-based factor is used directly. Otherwise a second pass
        ' combines it with the indoor temperature factor.
        If OuMaster.FormulaD2I = "" Then
            pipingFactCool = pipingFact_High
        Else
            If FixedActualCapacityCalculations.GetFactor(OuMaster.FormulaD2I, pipingFact_High, pipingFactCool, pipingFact_High, outFacCool1, Nothing, Nothing) = False Then
                pipingFactCool = 1
            End If
        End If
        ' The cooling piping factor is capped at 1, so piping can lower capacity but never raise
        ' it.
        If pipingFactCool > 1.0# Then pipingFactCool = 1

        Dim pipingDistFactさしsao52 As Decimal : pipingDistFactさしsao52 = 1
        ' The heating equivalent of the drop coefficient, from FormulaIZ. It uses the same
        ' failure-to-0 rule so the drop is ignored.
        If FixedActualCapacityCalculations.GetFactor(OuMaster.FormulaIZ, OtPac_Heat, pipingDistFactさしsao52, iu_高低差, Nothing, Nothing, Nothing) = False Then
            pipingDistFactさしsao52 = 0
        End If

        If FixedActualCapacityCalculations.GetFactor(OuMaster.FormulaI, OtPac_Heat + Math.Abs(pipingDistFactさしsao52 * iu_高低差), pipingFactHeat, OtPac_Heat + (pipingDistFactさしsao52 * iu_高低差), Nothing, Nothing, Nothing) = False Then
            pipingFactHeat = 1
        End If

        Dim fanfac As Decimal : iu1.FanSpeedDetail.Cool.Factor(iu1.FanSpeed)
        Dim fanfac_sen As Decimal : iu1.FanSpeedDetail.Sensible.Factor(iu1.FanSpeed)
        Dim fanfac_ht As Decimal : iu1.FanSpeedDetail.Heat.Factor(iu1.FanSpeed)

        ' Altitude coefficients come from document properties rather than a formula and are stored
        ' unchanged.
        Dim altitudeFact_cool As Decimal = _ts.Document.Properties.AltitudeCoefIndoorCool
        Dim altitudeFact_heat As Decimal = _ts.Document.Properties.AltitudeCoefIndoorHeat

        ' ShcFactor depends on the document's first region and the indoor cooling wet-bulb and
        ' dry-bulb temperatures.
        Dim shcFact As Decimal = ConvertValue.ShcFactor(_ts.Document.Properties.FirstRegion, iu1.Temperature.WB.Cooling, iu1.Temperature.DB.Cooling)

        Dim resultCool As calcIUResult = Nothing
        Dim resultHeat As calcIUResult = Nothing

        ' Result records are kept across calls under the indoor unit key as a string. The record
        ' is created once and its fields are overwritten on each run.
        If _resultCool_SOLVIMEX.ContainsKey(iu1.Key.ToString) = False Then
            _resultCool_SOLVIMEX.Add(iu1.Key.ToString, New calcIUResult)
        End If
        resultCool = _resultCool_SOLVIMEX(iu1.Key.ToString) : resultCool.iu = iu1

        If _resultHeat_SOLVIMEX.ContainsKey(iu1.Key.ToString) = False Then
            _resultHeat_SOLVIMEX.Add(iu1.Key.ToString, New calcIUResult)
        End If
        resultHeat = _resultHeat_SOLVIMEX(iu1.Key.ToString) : resultHeat.iu = iu1

        '####################################################################################################'

        resultCool.E_室内温度 = iu1.Temperature.WB.Cooling               '(2)
        resultCool.室内温度Factor = outFacCool1                           '(3)
        ' The NoSoft and Org copies keep the raw indoor factor beside the working 室内温度Factor.
        resultCool.室内温度FactorNoSoft = outFacCool1
        resultCool.室内温度FactorOrg = outFacCool1
        resultCool.H_室外_室内_配管相当長 = OtPac_Cool                    '(4)
        resultCool.I_室外上_室内下_落差 = iu_高低差                       '(5)
        ' The absolute coefficient is stored. The corrected length adds the absolute scaled drop,
        ' matching the first argument passed to FormulaD.
        resultCool.I_室外上_室内下_落差補正 = Math.Abs(pipingDistFactさしsao)   '(6)
        resultCool.J_室外_室内_落差考慮配管長 = OtPac_Cool + Math.Abs(pipingDistFactさしsao * iu_高低差)        '(7)
        resultCool.配管FactorOrg = pipingFact_High
        resultCool.配管Factor = pipingFactCool
        resultCool.配管FactorNoSoft = pipingFactCool
        resultCool.配管Factor0 = pipingFactCool

        ' With the piping rule off or in simple mode, only the Org and working piping factors
        ' become 1. 配管FactorNoSoft and 配管Factor0 keep the computed value.
        If _ts.Document.IsPipingRuleChecked = False OrElse IsSimpleMode Then
            resultCool.配管FactorOrg = 1
            resultCool.配管Factor = 1
        End If

        resultCool.室内外ユニットNo = iu1.Key
        ' Without a master model, the name fields are blank and no rated capacity is added to the
        ' totals below.
        If iu1.Master(False) IsNot Nothing Then
            resultCool.室内外機器名称 = iu1.Master(False).ModelName
            resultCool.室内機形名 = iu1.Master(False).ModelName
        Else
            resultCool.室内外機器名称 = ""
            resultCool.室内機形名 = ""
        End If
        resultCool.室内乾球温度 = iu1.Temperature.DB.Cooling
        resultCool.室内相対湿度 = iu1.Temperature.RH.Cooling
        resultCool.Fan補正設定 = iu1.FanSpeed
        resultCool.FanFactor = iu1.FanSpeedDetail.Cool.Factor(iu1.FanSpeed)
        resultCool.FanSensibleFactor = iu1.FanSpeedDetail.Sensible.Factor(iu1.FanSpeed)

        resultCool.AltitudeFactor = altitudeFact_cool
        resultCool.SHC = shcFact


        '####################################################################################################'

        If Me.TubingSystem.SystemDivision IsNot Nothing AndAlso Me.TubingSystem.SystemDivision.IsFreshAir = True Then
            resultHeat.E_室内温度 = iu1.Temperature.DB.Heating
        Else
            resultHeat.E_室内温度 = iu1.Temperature.DB.Heating        '(33)
        End If

        ' The heating factor is 1 in cool-only mode because its GetFactor call was skipped.
        resultHeat.室内温度Factor = outFacHeat1                           '(34)
        resultHeat.室内温度FactorOrg = outFacHeat1
        resultHeat.H_室外_室内_配管相当長 = OtPac_Heat                    '(35)
        resultHeat.I_室外上_室内下_落差 = iu_高低差                       '(36)
        resultHeat.I_室外上_室内下_落差補正 = Math.Abs(pipingDistFactさしsao52) '(37)
        resultHeat.J_室外_室内_落差考慮配管長 = OtPac_Heat + Math.Abs(pipingDistFactさしsao52 * iu_高低差)     '(38)

        ' Unlike cooling, heating records that the cap was applied, by setting 配管FactorIsCeiling.
        If pipingFactHeat > 1.0# Then
            resultHeat.配管FactorIsCeiling = True
            pipingFactHeat = 1
        End If

        resultHeat.配管Factor = pipingFactHeat
        resultHeat.配管FactorOrg = pipingFactHeat
        resultHeat.配管Factor0 = pipingFactHeat
        resultHeat.配管FactorNoSoft = pipingFactHeat

        ' Same piping-rule override as for cooling: 配管Factor0 and 配管FactorNoSoft keep the computed
        ' heating value.
        If _ts.Document.IsPipingRuleChecked = False OrElse IsSimpleMode Then
            resultHeat.配管FactorOrg = 1
            resultHeat.配管Factor = 1
        End If

        If iu1.Master(False) IsNot Nothing Then
            resultHeat.室内外機器名称 = iu1.Master(False).ModelName
            resultHeat.室内機形名 = iu1.Master(False).ModelName
        Else
            resultHeat.室内外機器名称 = ""
            resultHeat.室内機形名 = ""
        End If
        resultHeat.室内乾球温度 = iu1.Temperature.DB.Heating
        resultHeat.室内相対湿度 = iu1.Temperature.RH.Cooling
        resultHeat.Fan補正設定 = iu1.FanSpeed
        resultHeat.FanFactor = iu1.FanSpeedDetail.Heat.Factor(iu1.FanSpeed)
        resultHeat.AltitudeFactor = altitudeFact_heat

        '####################################################################################################'

        _roomGroups.Clear()
        Dim newGroup As RoomGroup = Nothing
        Dim unitData As RoomGroup.iuData = Nothing
        If iu1.Room Is Nothing Then
            newGroup = New RoomGroup
            newGroup.Room = Nothing
            newGroup.RequiredCooling = iu1.RequiredCooling
            newGroup.RequiredSensible = iu1.RequiredSensible
            newGroup.RequiredHeating = iu1.RequiredHeating
            unitData = New RoomGroup.iuData
            unitData.iu = iu1
            newGroup.iuList.Add(iu1.Key, unitData)
            _roomGroups.Add(newGroup)
        Else
            Dim rg0 As RoomGroup = Nothing
            For Each rg1 As RoomGroup In _roomGroups
                If rg1.Room IsNot Nothing Then
                    If rg1.Room.Key = iu1.Room.Key Then
                        rg0 = rg1
                        Exit For
                    End If
                End If
            Next
            If rg0 Is Nothing Then
                newGroup = New RoomGroup
                newGroup.Room = iu1.Room
                unitData = New RoomGroup.iuData
                newGroup.RequiredCooling = iu1.Room.LoadCooling
                newGroup.RequiredSensible = iu1.Room.LoadSensible
                newGroup.RequiredHeating = iu1.Room.LoadHeating
                unitData.iu = iu1
                newGroup.iuList.Add(iu1.Key, unitData)
                _roomGroups.Add(newGroup)
            Else
                unitData = New RoomGroup.iuData
                unitData.iu = iu1
                rg0.iuList.Add(iu1.Key, unitData)
            End If
        End If

        ' The first unit of each group gets the group's requirement: the room loads when the group
        ' has a room, otherwise the unit's own requirements.
        For Each rg As RoomGroup In _roomGroups
            If rg.Room Is Nothing Then
                rg.iuList.First.Value.RequiredCooling = rg.iuList.First.Value.iu.RequiredCooling
                rg.iuList.First.Value.RequiredSensible = rg.iuList.First.Value.iu.RequiredSensible
                rg.iuList.First.Value.RequiredHeating = rg.iuList.First.Value.iu.RequiredHeating
            Else
                rg.iuList.First.Value.RequiredCooling = rg.iuList.First.Value.iu.Room.LoadCooling
                rg.iuList.First.Value.RequiredSensible = rg.iuList.First.Value.iu.Room.LoadSensible
                rg.iuList.First.Value.RequiredHeating = rg.iuList.First.Value.iu.Room.LoadHeating
            End If
        Next

        ' CalcIU runs for a group only when it has no room or holds exactly one unit. A multi-unit
        ' room group is not passed to CalcIU here.
        For Each rg As RoomGroup In _roomGroups
            Dim pRequiredCooling As Decimal : pRequiredCooling = 0
            Dim pRequiredSensible As Decimal : pRequiredSensible = 0
            Dim pRequiredHeating As Decimal : pRequiredHeating = 0
            Dim d As Dictionary(Of Integer, RoomGroup.iuData)
            If rg.Room Is Nothing Then
                pRequiredCooling = rg.iuList.First.Value.iu.RequiredCooling
                pRequiredSensible = rg.iuList.First.Value.iu.RequiredSensible
                pRequiredHeating = rg.iuList.First.Value.iu.RequiredHeating
                d = Nothing
                rg.iuList.First.Value.RequiredCooling = pRequiredCooling
                rg.iuList.First.Value.RequiredSensible = pRequiredSensible
                rg.iuList.First.Value.RequiredHeating = pRequiredHeating
            Else
                pRequiredCooling = rg.Room.LoadCooling
                pRequiredSensible = rg.Room.LoadSensible
                pRequiredHeating = rg.Room.LoadHeating
                d = rg.iuList
                If d.Count = 1 Then
                    rg.iuList.First.Value.RequiredCooling = pRequiredCooling
                    rg.iuList.First.Value.RequiredSensible = pRequiredSensible
                    rg.iuList.First.Value.RequiredHeating = pRequiredHeating
                End If
            End If
            If d Is Nothing OrElse d.Count = 1 Then
                Dim idx As Integer = rg.iuList.First.Value.iu.Key
                ' CalcIU is given the indoor unit key and the cool-only flag.
                CalcIU(idx, coolOnly)
            End If
        Next

        '####################################################################################################'

        Dim operResultCool As calcIUResult = resultCool

        ' Both outdoor results are reset before filling. IT_Factor is set to 10 as a marker value,
        ' and the checks further down turn a remaining 10 into 1.
        _resultOuCool.Initialize()
        _resultOuHeat.Initialize()

        _resultOuCool.IT_Factor = 10
        _resultOuHeat.IT_Factor = 10

        ' _expHeat, _caprate and _caprateHeat are set here and not read again in this method.
        Dim _expHeat As Decimal = 1000

        Dim _caprate As Decimal = 1

        Dim totalRateClgCapacity As Decimal = 0
        Dim totalRateHtgCapacity As Decimal = 0
        Dim totalRateClgActual As Decimal = 0
        Dim totalRateHtgActual As Decimal = 0

        ' The rated totals sum the master model's capacities. The actual totals multiply them by
        ' indoor temperature, piping and fan factors. For example, 28 × 0.95 × 0.98 × 1 gives
        ' about 26.07. Without a master model, all totals stay 0, and the zero-guarded branches
        ' below apply.
        If iu1.Master(False) IsNot Nothing Then

            Dim _coolResult As calcIUResult = resultCool
            Dim _heatResult As calcIUResult = resultHeat

            totalRateClgCapacity += iu1.Master(False).CoolCapacity
            totalRateClgActual += iu1.Master(False).CoolCapacity * _coolResult.室内温度Factor _
                                        * _coolResult.配管Factor _
                                        * _coolResult.FanFactor

            If coolOnly = False Then
                ' UseHeatMax selects which heating capacity of the model counts toward the heating
                ' totals.
                totalRateHtgCapacity += iu1.Master(False).HeatCapacity(Me.TubingSystem.UseHeatMax)
                totalRateHtgActual += iu1.Master(False).HeatCapacity(Me.TubingSystem.UseHeatMax) * _heatResult.室内温度Factor _
                                               * _heatResult.配管Factor _
                                               * _heatResult.FanFactor
            End If
        End If

        ' The outdoor cooling indoor factor takes the Org value, so it is not affected by any
        ' later change to the working 室内温度Factor.
        _resultOuCool.IT_FactorOrg = operResultCool.室内温度FactorOrg
        _resultOuCool.IT_FactorNoSoft = operResultCool.室内温度FactorOrg
        _resultOuCool.IT_Factor = operResultCool.室内温度FactorOrg
        Dim _pipingFactor As Decimal = operResultCool.配管Factor
        _resultOuCool.IT_MIN_IWBT = operResultCool.E_室内温度
        _resultOuCool.PipeH2 = operResultCool.I_室外上_室内下_落差
        _resultOuCool.PipeH_Factor = operResultCool.I_室外上_室内下_落差補正
        _resultOuCool.PipeLengthMax = operResultCool.H_室外_室内_配管相当長

        _resultOuCool.PipeLengthCorrected = operResultCool.J_室外_室内_落差考慮配管長
        _resultOuCool.Pipe_FactorOrg = operResultCool.配管FactorOrg
        _resultOuCool.Pipe_Factor = operResultCool.配管Factor

        If _resultCool_SOLVIMEX.Values.Count = 0 Then
            If FixedActualCapacityCalculations.GetFactor(OuMaster.FormulaD, 0D, _resultOuCool.Pipe_FactorOrg, 0D, Nothing, Nothing, Nothing) = False Then
                _resultOuCool.Pipe_FactorOrg = 1
            End If
            _resultOuCool.Pipe_Factor = _resultOuCool.Pipe_FactorOrg
        End If

        ' If the marker 10 is still present, it is treated as no correction.
        If _resultOuCool.IT_Factor = 10 Then
            _resultOuCool.IT_Factor = 1
            _resultOuCool.IT_FactorOrg = 1
        End If

        Dim _caprateHeat As Decimal = 1000

        ' Heating outdoor fields are filled only when heating applies. Its working Pipe_Factor
        ' starts from 配管FactorOrg and is then capped at 1.
        If coolOnly = False Then
            _resultOuHeat.IT_Factor = resultHeat.室内温度Factor
            _resultOuHeat.IT_FactorOrg = resultHeat.室内温度FactorOrg
            Dim _pipingFactorHeat As Decimal = resultHeat.配管Factor
            _resultOuHeat.IT_MIN_IWBT = resultHeat.E_室内温度
            _resultOuHeat.PipeH2 = resultHeat.I_室外上_室内下_落差
            _resultOuHeat.PipeH_Factor = resultHeat.I_室外上_室内下_落差補正
            _resultOuHeat.PipeLengthMax = resultHeat.H_室外_室内_配管相当長
            _resultOuHeat.PipeLengthCorrected = resultHeat.J_室外_室内_落差考慮配管長
            _resultOuHeat.Pipe_Factor = resultHeat.配管FactorOrg
            _resultOuHeat.Pipe_FactorOrg = resultHeat.配管FactorOrg
            If _resultOuHeat.Pipe_Factor > 1.0# Then
                _resultOuHeat.Pipe_Factor = 1
            End If
        End If

        If _resultOuHeat.IT_Factor = 10 Then
            _resultOuHeat.IT_Factor = 1
            _resultOuHeat.IT_FactorOrg = 1
        End If

        ' Cooling uses the outdoor dry-bulb temperature and heating uses the outdoor wet-bulb
        ' temperature. Each is fed to its own formula (B or G) to get the outdoor temperature
        ' factor.
        _resultOuCool.OT_MIN = Me.TubingSystem.OuterDesignCondition.DB.Cooling
        _resultOuHeat.OT_MIN = Me.TubingSystem.OuterDesignCondition.WB.Heating

        If FixedActualCapacityCalculations.GetFactor(OuMaster.FormulaB, _resultOuCool.OT_MIN, _resultOuCool.ODB_Factor, _resultOuCool.OT_MIN, Nothing, Nothing, Nothing) = False Then
            _resultOuCool.ODB_Factor = 1
        End If
        _resultOuCool.ODB_FactorOrg = _resultOuCool.ODB_Factor
        _resultOuCool.ODB_FactorNoSoft = _resultOuCool.ODB_Factor

        If FixedActualCapacityCalculations.GetFactor(OuMaster.FormulaG, _resultOuHeat.OT_MIN, _resultOuHeat.ODB_Factor, _resultOuHeat.OT_MIN, Nothing, Nothing, Nothing) = False Then
            _resultOuHeat.ODB_Factor = 1
        End If
        _resultOuHeat.ODB_FactorOrg = _resultOuHeat.ODB_Factor
        _resultOuHeat.ODB_FactorNoSoft = _resultOuHeat.ODB_Factor

        ' FormulaD2O refines the cooling piping factor using the Org piping factor plus the indoor
        ' and outdoor Org factors. A zero Org piping factor is raised to 1 first, so the formula
        ' never starts from zero. The result is again capped at 1.
        If OuMaster.FormulaD2O <> "" Then
            If _resultOuCool.Pipe_FactorOrg = 0 Then _resultOuCool.Pipe_FactorOrg = 1
            If FixedActualCapacityCalculations.GetFactor(OuMaster.FormulaD2O, _resultOuCool.Pipe_FactorOrg, _resultOuCool.Pipe_Factor, _resultOuCool.Pipe_FactorOrg, _resultOuCool.IT_FactorOrg, _resultOuCool.IT_FactorOrg, _resultOuCool.ODB_FactorOrg) = False Then
                _resultOuCool.Pipe_Factor = 1
            End If
            If _resultOuCool.Pipe_Factor > 1.0# Then
                _resultOuCool.Pipe_Factor = 1
            End If
        End If

        ' This override comes after FormulaD2O, so with the rule off or in simple mode every
        ' outdoor piping factor ends at exactly 1.
        If _ts.Document.IsPipingRuleChecked = False OrElse IsSimpleMode Then
            _resultOuCool.Pipe_FactorOrg = 1
            _resultOuCool.Pipe_Factor = 1
            _resultOuHeat.Pipe_FactorOrg = 1
            _resultOuHeat.Pipe_Factor = 1
        End If

        ' Defrost applies only to heating. Cooling keeps a factor of 1, and heating uses FormulaK
        ' on the outdoor wet-bulb temperature.
        _resultOuCool.Defrost_Factor = 1
        If FixedActualCapacityCalculations.GetFactor(OuMaster.FormulaK, _resultOuHeat.OT_MIN, _resultOuHeat.Defrost_Factor, _resultOuHeat.OT_MIN, Nothing, Nothing, Nothing) = False Then
            _resultOuHeat.Defrost_Factor = 1
        End If

        _resultOuCool.Altitude_Factor = Me.TubingSystem.Document.Properties.AltitudeCoefOutdoorCool
        _resultOuHeat.Altitude_Factor = Me.TubingSystem.Document.Properties.AltitudeCoefOutdoorHeat

        '----- Step.8 多様性係数 α -----'

        Dim finDiversityFact_coef As Decimal : finDiversityFact_coef = 0

        ' The diversity value is installed indoor capacity as a percentage of rated capacity. For
        ' example, 28 over 40 gives 70. A zero rating falls back to 100.
        If RatedCoolQ <> 0 Then
            _resultOuCool.StdDiversityValue = totalRateClgCapacity / RatedCoolQ * 100
        Else
            _resultOuCool.StdDiversityValue = 100
        End If
        ' FormulaE also receives the indoor design temperature, IT_MIN_IWBT, as extra inputs.
        If FixedActualCapacityCalculations.GetFactor(OuMaster.FormulaE, _resultOuCool.StdDiversityValue, _resultOuCool.StdDiversityFactor, _resultOuCool.StdDiversityValue, _resultOuCool.IT_MIN_IWBT, _resultOuCool.IT_MIN_IWBT, Nothing) = False Then
            _resultOuCool.StdDiversityFactor = 1
        End If

        ' With maximum building diversity enabled, that figure is subtracted from the percentage.
        ' For example, 70 − 10 gives a dash value of 60.
        If RatedCoolQ <> 0 Then
            If Me.TubingSystem.IsUseMaximumBuildingDiversity Then
                _resultOuCool.DiversityDashValue = (totalRateClgCapacity / RatedCoolQ) * 100 - Me.TubingSystem.MaximumBuildingDiversity
            Else
                _resultOuCool.DiversityDashValue = (totalRateClgCapacity / RatedCoolQ) * 100
            End If
        Else
            If Me.TubingSystem.IsUseMaximumBuildingDiversity Then
                _resultOuCool.DiversityDashValue = 100 - Me.TubingSystem.MaximumBuildingDiversity
            Else
                _resultOuCool.DiversityDashValue = 100
            End If
        End If
        If FixedActualCapacityCalculations.GetFactor(OuMaster.FormulaE, _resultOuCool.DiversityDashValue, _resultOuCool.DiversityDashFactor, _resultOuCool.DiversityDashValue, _resultOuCool.IT_MIN_IWBT, _resultOuCool.IT_MIN_IWBT, Nothing) = False Then
            _resultOuCool.DiversityDashFactor = 1
        End If

        ' finDiversityFact_coef is 0, so the final diversity factor is the dash factor unless that
        ' is negative, in which case it becomes 0.
        If _resultOuCool.DiversityDashFactor < finDiversityFact_coef Then
            _resultOuCool.FinalDiversityFactor = finDiversityFact_coef
        Else
            ' The cooling Corrected result is the rated capacity times the indoor, outdoor,
            ' piping, defrost, altitude and final diversity factors.
            _resultOuCool.FinalDiversityFactor = _resultOuCool.DiversityDashFactor
        End If

        '----- Step.8 最終能力 -----'
        _resultOuCool.Corrected = RatedCoolQ * _resultOuCool.IT_Factor * _resultOuCool.ODB_Factor _
             * _resultOuCool.Pipe_Factor * _resultOuCool.Defrost_Factor * _resultOuCool.Altitude_Factor _
             * _resultOuCool.FinalDiversityFactor

        ' Without building diversity, SLC is Corrected over the rated indoor total: 36 over 40
        ' gives 0.9. With it, Corrected is divided by the actual indoor total and scaled by 1 plus
        ' the diversity percentage over 100. For example, 36 over 38 times 1.1 is about 1.04.
        If Me.TubingSystem.IsUseMaximumBuildingDiversity = False Then

            If totalRateClgCapacity <> 0 Then
                _resultOuCool.CalcSLC = _resultOuCool.Corrected / totalRateClgCapacity
            Else
                _resultOuCool.CalcSLC = 1
            End If

        Else

            If totalRateClgActual <> 0 Then
                _resultOuCool.CalcSLC = (_resultOuCool.Corrected / totalRateClgActual) _
                                        * ((Me.TubingSystem.MaximumBuildingDiversity / 100) + 1)
            Else
                _resultOuCool.CalcSLC = 1 _
                                        * ((Me.TubingSystem.MaximumBuildingDiversity / 100) + 1)
            End If

        End If

        ' FinalSLC is capped at 1, so a result above rated never inflates the indoor capacities.
        If _resultOuCool.CalcSLC > 1 Then
            _resultOuCool.FinalSLC = 1
        Else
            _resultOuCool.FinalSLC = _resultOuCool.CalcSLC
        End If

        ' Heating reuses the cooling diversity percentages, which are based on cooling capacity,
        ' but applies its own FormulaJ without the temperature inputs.
        _resultOuHeat.StdDiversityValue = _resultOuCool.StdDiversityValue
        If FixedActualCapacityCalculations.GetFactor(OuMaster.FormulaJ, _resultOuHeat.StdDiversityValue, _resultOuHeat.StdDiversityFactor, _resultOuHeat.StdDiversityValue, Nothing, Nothing, Nothing) = False Then
            _resultOuHeat.StdDiversityFactor = 1
        End If

        _resultOuHeat.DiversityDashValue = _resultOuCool.DiversityDashValue
        If FixedActualCapacityCalculations.GetFactor(OuMaster.FormulaJ, _resultOuHeat.DiversityDashValue, _resultOuHeat.DiversityDashFactor, _resultOuHeat.DiversityDashValue, Nothing, Nothing, Nothing) = False Then
            _resultOuHeat.DiversityDashFactor = 1
        End If

        If _resultOuHeat.DiversityDashFactor < finDiversityFact_coef Then
            _resultOuHeat.FinalDiversityFactor = finDiversityFact_coef
        Else
            _resultOuHeat.FinalDiversityFactor = _resultOuHeat.DiversityDashFactor
        End If

        ' Heating Corrected uses the same product as cooling, but from the rated heating capacity
        ' and includes the FormulaK defrost factor.
        _resultOuHeat.Corrected = RatedHeatQ * _resultOuHeat.IT_Factor _
            * _resultOuHeat.ODB_Factor * _resultOuHeat.Pipe_Factor _
            * _resultOuHeat.Defrost_Factor * _resultOuHeat.Altitude_Factor _
            * _resultOuHeat.FinalDiversityFactor


        ' Heating SLC follows the same two rules as cooling, using the heating totals and the same
        ' 1 + diversity/100 scale.
        If Me.TubingSystem.IsUseMaximumBuildingDiversity = False Then

            If totalRateHtgCapacity <> 0 Then
                _resultOuHeat.CalcSLC = _resultOuHeat.Corrected / totalRateHtgCapacity
            Else
                _resultOuHeat.CalcSLC = 1
            End If

        Else

            If totalRateHtgActual <> 0 Then
                _resultOuHeat.CalcSLC = (_resultOuHeat.Corrected / totalRateHtgActual) _
                    * ((Me.TubingSystem.MaximumBuildingDiversity / 100) + 1)
            Else
                _resultOuHeat.CalcSLC = 1 _
                    * ((Me.TubingSystem.MaximumBuildingDiversity / 100) + 1)
            End If

        End If

        ' The heating FinalSLC is capped at 1 as well.
        If _resultOuHeat.CalcSLC > 1 Then
            _resultOuHeat.FinalSLC = 1
        Else
            _resultOuHeat.FinalSLC = _resultOuHeat.CalcSLC
        End If

        ' The indoor correction runs after both outdoor results are complete. The busy flag is
        ' cleared only once it returns.
        CalcIndoorUnitsCorrect(coolOnly)

        _isBusy = False

    End Sub

#End Region

End Class
