' Works out capacity correction factors for every indoor unit of a tubing system, then shares room
' loads across indoor units and picks their models. The first loop fills one cooling and one
' heating calcIUResult per unit, keyed by the unit key, in _resultCool_SOLVIMEX and
' _resultHeat_SOLVIMEX. The second loop rebuilds _roomGroups so that units sharing a room key form
' one group. Later passes read those stored factors to choose models through FixedIndoorUnits and
' to recompute each unit with CalcIU. Rooms with several auto-sized units go through a retry loop
' that moves unmet demand between units.
Imports ACAPI.ApplicationView

Partial Public Class CalculationActualCapacity
    ''' <summary>
    ''' fouID is reset to -1 on entry and is only overwritten in the all-fresh, outdoor-auto-size
    ''' case. The only exit shown returns True.
    ''' </summary>
    Private Function CalcIndoorUnitsSMMSu(tubingSystem As TubingSystem, fou As FixedOutdoorUnit, ByRef fouID As Integer) As Boolean
		fouID = -1
		Dim sysDivision = tubingSystem.SystemDivision
		' isCooling is True only for the two cool-only unit types. It drops heating from the room
		' capacity check and is passed to model selection and to every CalcIU call.
		Dim isCooling As Boolean = False
		If tubingSystem.UnitType = UnitTypeKeys.CoolOnly OrElse tubingSystem.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
			isCooling = True
		End If
		Dim refLength As Decimal
		refLength = 0
		Dim uiAxis As Tube
		uiAxis = tubingSystem.MainTube
		' refLength is the largest, over all outdoor units, of connect length plus main-tube
		' equivalent length. For example, connect lengths 5 and 8 with a main tube of 20 give 28.
		' With no main tube it stays 0, and uiAxis is Nothing for the per-unit tube lookup.
		If Not uiAxis Is Nothing Then
			For Each ou In tubingSystem.OutdoorUnits
				Dim mash As Decimal
				mash = 0
				mash = tubingSystem.GetOutdoorUnitConnectLength(ou, True)
				If refLength < mash + uiAxis.EquivalentLength Then
					refLength = mash + uiAxis.EquivalentLength
				End If
			Next
		End If
		'室内能力算定
		For Each iu In tubingSystem.IndoorUnits
			' Each factor starts at 1, a neutral multiplier, so any step that is skipped or fails
			' leaves the capacity unchanged.
			Dim iuFactorCool As Decimal = 1
			Dim iuFactorHeat As Decimal = 1
			Dim pipingFactorCool As Decimal = 1
			Dim pipingFactorCoolSIF As Decimal = 1
			Dim pipingFactorCoolOrg As Decimal = 1
			Dim pipingFactorHeat As Decimal = 1
			Dim pipingFactorHeatSIF As Decimal = 1
			Dim FF0 As Decimal = 1
			Dim factorAltitudeCoolIof As Decimal = 1
			Dim factorAltitudeHeatIof As Decimal = 1

			' Sources are tried in order: the intake-air calculation, then the DX-kit calculation,
			' then formulas A (cooling wet bulb) and F (heating dry bulb). A formula is used only
			' when the unit's DxCorrect flag for that mode is set, and a failed GetFactor falls
			' back to 1.
			If calcSMMS_u_IntakeAirIU(fou, iu, iuFactorCool, iuFactorHeat) Then
			Else
				If Not calcTF_DxKitUSeriesIU(fou, iu, iuFactorCool, iuFactorHeat) Then
					If iu.DxCorrect_Cool Then
						If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaA, iu.Temperature.WB.Cooling, iuFactorCool, iu.Temperature.WB.Cooling) Then
							iuFactorCool = 1
						End If
					Else
						iuFactorCool = 1
					End If
					If iu.DxCorrect_Heat Then
						If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaF, iu.Temperature.DB.Heating, iuFactorHeat, iu.Temperature.DB.Heating) Then
							iuFactorHeat = 1
						End If
					Else
						iuFactorHeat = 1
					End If
				End If
			End If
			Dim iupipingLength As Decimal
			' Piping length to this unit is refLength plus the tube run from the main tube to it.
			' A flex-air stand also adds its farthest flex-air tube length, scaled by the system
			' equivalent-length ratio.
			iupipingLength = refLength + tubingSystem.Connection.GetTopConnectedTubeLength(iu, uiAxis, True)
			iupipingLength += If(iu.IsFlexAirStand, iu.GetFlexAirTubeFarthestLength(tubingSystem.Document, True, tubingSystem.EquivalentLengthRatio), 0)
			Dim lift As Decimal
			lift = 0
			' The sign of lift is the reverse of elevation: elevation 3 gives lift -3, elevation
			' -4 gives lift 4, and 0 stays 0.
			If iu.Elevation = 0 Then
				lift = 0
			ElseIf 0 < iu.Elevation Then
				lift = -1 * iu.Elevation
			Else
				lift = Math.Abs(iu.Elevation)
			End If
			' The lift correction (SIF) from formula DZ scales the lift. On failure it becomes 0,
			' so lift then adds nothing to the length used by formula D. For example, length 40,
			' SIF 0.5 and lift -10 give 40 + |0.5 × -10| = 45 and a signed value of 35.
			If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaDZ, iupipingLength, pipingFactorCoolSIF, lift) Then
				pipingFactorCoolSIF = 0
			End If
			If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaD, iupipingLength + Math.Abs(pipingFactorCoolSIF * lift), pipingFactorCoolOrg, iupipingLength + pipingFactorCoolSIF * lift) Then
				pipingFactorCoolOrg = 1
			End If
			' FormulaD2I is optional. When empty, the raw D factor is used as is; otherwise D2I
			' rescales the raw factor together with the indoor temperature factor. The result is
			' then capped at 1.
			If String.IsNullOrEmpty(fou.FormulaD2I) Then
				pipingFactorCool = pipingFactorCoolOrg
			Else
				If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaD2I, pipingFactorCoolOrg, pipingFactorCool, pipingFactorCoolOrg, iuFactorCool) Then
					pipingFactorCool = 1
				End If
			End If
			If CDbl(pipingFactorCool) > 1 Then
				pipingFactorCool = 1
			End If
			' Heating follows the same steps as cooling with formulas IZ and I, but has no D2I
			' step and no cap here. The heating cap is applied when the result is stored.
			If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaIZ, iupipingLength, pipingFactorHeatSIF, lift) Then
				pipingFactorHeatSIF = 0
			End If
			If Not FixedActualCapacityCalculations.GetFactor(fou.FormulaI, iupipingLength + Math.Abs(pipingFactorHeatSIF * lift), pipingFactorHeat, iupipingLength + pipingFactorHeatSIF * lift) Then
				pipingFactorHeat = 1
			End If

			' Under the 2023 logic, the heating piping factor is kept in FF0, only for reporting
			' as 配管FactorOrg, and both piping multipliers become 1. pipingFactorCoolOrg still
			' holds the formula D value.
			If _calcLogic2023 Then
				FF0 = pipingFactorHeat
				pipingFactorCool = 1
				pipingFactorHeat = 1
			End If

			'第15弾
			'風量補正係数
			iu.FanSpeedDetail.Cool.Factor(iu.FanSpeed)
			iu.FanSpeedDetail.Sensible.Factor(iu.FanSpeed)
			iu.FanSpeedDetail.Heat.Factor(iu.FanSpeed)
			'高度補正係数
			factorAltitudeCoolIof = _ts.Document.Properties.AltitudeCoefIndoorCool
			factorAltitudeHeatIof = _ts.Document.Properties.AltitudeCoefIndoorHeat
			'SHC算定

			Dim tempSHC As Decimal = ConvertValue.ShcFactor(_ts.Document.Properties.FirstRegion, iu.Temperature.WB.Cooling, iu.Temperature.DB.Cooling)

			Dim resultCool As calcIUResult = Nothing
			Dim resultHeat As calcIUResult = Nothing

			' A result record is created only when its key is missing. Otherwise the existing
			' record is overwritten field by field, so fields not assigned below (for example
			' 配管FactorIsCeiling once set to True) keep their earlier values.
			If Not _resultCool_SOLVIMEX.ContainsKey(iu.Key.ToString) Then
				_resultCool_SOLVIMEX.Add(iu.Key.ToString, New calcIUResult)
			End If
			resultCool = _resultCool_SOLVIMEX(iu.Key.ToString)
			resultCool.iu = iu

			If Not _resultHeat_SOLVIMEX.ContainsKey(iu.Key.ToString) Then
				_resultHeat_SOLVIMEX.Add(iu.Key.ToString, New calcIUResult)
			End If
			resultHeat = _resultHeat_SOLVIMEX(iu.Key.ToString)
			resultHeat.iu = iu

			'冷房
			resultCool.E_室内温度 = iu.Temperature.WB.Cooling
			resultCool.室内温度Factor = iuFactorCool
			resultCool.室内温度FactorNoSoft = iuFactorCool
			resultCool.室内温度FactorOrg = iuFactorCool
			' Softening replaces the factor with CarrierMESoftning_IU's value. The LC checker then
			' scales it by a percentage: 1.0 with a special factor of 5 becomes 1.05. The 1.2
			' ceiling applies only at Softing2Level 2 or 3.
			If _calcSoftening Then
				resultCool.室内温度Factor = CarrierMESoftning_IU(iu, iuFactorCool)
				If RootConstants.IsLcChecker Then
					resultCool.室内温度Factor = resultCool.室内温度Factor * (100 + tubingSystem.TempIUCoolSpecialFactor) / 100
				End If
				If 1.2D < resultCool.室内温度Factor Then
					Select Case tubingSystem.OwnerCollection.Document.Softing2Level
						Case 2, 3
							resultCool.室内温度Factor = 1.2D
					End Select
				End If
			End If
			resultCool.H_室外_室内_配管相当長 = iupipingLength
			resultCool.I_室外上_室内下_落差 = lift
			resultCool.I_室外上_室内下_落差補正 = Math.Abs(pipingFactorCoolSIF)
			' J is the same lift-adjusted length that was fed to formula D.
			resultCool.J_室外_室内_落差考慮配管長 = iupipingLength + Math.Abs(pipingFactorCoolSIF * lift)
			resultCool.配管FactorOrg = pipingFactorCoolOrg
			resultCool.配管Factor = pipingFactorCool
			resultCool.配管FactorNoSoft = pipingFactorCool
			resultCool.配管Factor0 = pipingFactorCool
			' Level 2 scales by SafetyPipe2 percent and level 3 by SafetyPipe3: 0.9 with
			' SafetyPipe2 = 10 gives 0.99. Unlike the heating path, the cooling piping factor is
			' not capped at 1 again after this step.
			If _calcSoftening Then
				Select Case tubingSystem.OwnerCollection.Document.Softing2Level
					Case 2
						resultCool.配管Factor = pipingFactorCool * (100 + tubingSystem.GetTypicalFixedOutdoorUnit.SafetyPipe2) / 100
					Case 3
						resultCool.配管Factor = pipingFactorCool * (100 + tubingSystem.GetTypicalFixedOutdoorUnit.SafetyPipe3) / 100
				End Select
				If RootConstants.IsLcChecker Then
					resultCool.配管Factor = resultCool.配管Factor * (100 + tubingSystem.LiftIUCoolSpecialFactor) / 100
				End If
			End If
			' When piping rules are not checked, or in simple mode, only 配管Factor and 配管FactorOrg
			' are forced to 1. 配管FactorNoSoft and 配管Factor0 keep the computed value.
			If Not _ts.Document.IsPipingRuleChecked OrElse RootConstants.IsSimpleMode Then
				resultCool.配管FactorOrg = 1
				resultCool.配管Factor = 1
			End If
			resultCool.室内外ユニットNo = iu.Key
			If Not iu.Master(False) Is Nothing Then
				resultCool.室内外機器名称 = iu.Master(False).ModelName
				resultCool.室内機形名 = iu.Master(False).ModelName
			Else
				resultCool.室内外機器名称 = ""
				resultCool.室内機形名 = ""
			End If
			resultCool.室内乾球温度 = iu.Temperature.DB.Cooling
			resultCool.室内相対湿度 = iu.Temperature.RH.Cooling

			resultCool.Fan補正設定 = iu.FanSpeed
			resultCool.FanFactor = iu.FanSpeedDetail.Cool.Factor(iu.FanSpeed)
			resultCool.FanSensibleFactor = iu.FanSpeedDetail.Sensible.Factor(iu.FanSpeed)
			resultCool.AltitudeFactor = factorAltitudeCoolIof
			resultCool.SHC = tempSHC

			'暖房
			resultHeat.E_室内温度 = iu.Temperature.DB.Heating
			resultHeat.室内温度Factor = iuFactorHeat
			resultHeat.室内温度FactorOrg = iuFactorHeat

			If _calcSoftening Then
				If RootConstants.IsLcChecker Then
					resultHeat.室内温度Factor = resultHeat.室内温度Factor * (100 + tubingSystem.TempIUHeatSpecialFactor) / 100
				End If
				If 1.2D < resultHeat.室内温度Factor Then
					Select Case tubingSystem.OwnerCollection.Document.Softing2Level
						Case 2, 3
							resultHeat.室内温度Factor = 1.2D
					End Select
				End If
			End If
			resultHeat.H_室外_室内_配管相当長 = iupipingLength
			resultHeat.I_室外上_室内下_落差 = lift
			resultHeat.I_室外上_室内下_落差補正 = Math.Abs(pipingFactorHeatSIF)
			resultHeat.J_室外_室内_落差考慮配管長 = iupipingLength + Math.Abs(pipingFactorHeatSIF * lift)
			' A heating piping factor above 1 is capped and flagged with 配管FactorIsCeiling. Under
			' the 2023 logic this variable is already 1, so 配管FactorOrg receives the uncapped FF0.
			If 1 < CDbl(pipingFactorHeat) Then
				resultHeat.配管FactorIsCeiling = True
				pipingFactorHeat = 1
			End If
			resultHeat.配管Factor = pipingFactorHeat
			resultHeat.配管FactorOrg = If(_calcLogic2023, FF0, pipingFactorHeat)
			resultHeat.配管Factor0 = pipingFactorHeat
			resultHeat.配管FactorNoSoft = pipingFactorHeat
			' The LC checker scaling can push the heating factor past 1 again, so it is capped
			' once more.
			If _calcSoftening Then
				If RootConstants.IsLcChecker Then
					resultHeat.配管Factor = resultHeat.配管Factor * (100 + tubingSystem.LiftIUHeatSpecialFactor) / 100
				End If
				If 1 < CDbl(resultHeat.配管Factor) Then
					resultHeat.配管Factor = 1
				End If
			End If

			If Not _ts.Document.IsPipingRuleChecked OrElse RootConstants.IsSimpleMode Then
				resultHeat.配管FactorOrg = 1
				resultHeat.配管Factor = 1
			End If

			If Not iu.Master(False) Is Nothing Then
				resultHeat.室内外機器名称 = iu.Master(False).ModelName
				resultHeat.室内機形名 = iu.Master(False).ModelName
			Else
				resultHeat.室内外機器名称 = ""
				resultHeat.室内機形名 = ""
			End If
			resultHeat.室内乾球温度 = iu.Temperature.DB.Heating
			resultHeat.室内相対湿度 = iu.Temperature.RH.Cooling
			resultHeat.Fan補正設定 = iu.FanSpeed
			resultHeat.FanFactor = iu.FanSpeedDetail.Heat.Factor(iu.FanSpeed)
			resultHeat.AltitudeFactor = factorAltitudeHeatIof
		Next
		'室内自動選定
		'能力上限、下限チェック
		_roomGroups.Clear()
		Dim group As RoomGroup = Nothing
		Dim iudata As RoomGroup.iuData = Nothing
		For Each iu In tubingSystem.IndoorUnits
			If iu.Room Is Nothing Then
				group = New RoomGroup
				group.Room = Nothing
				group.RequiredCooling = iu.RequiredCooling
				group.RequiredSensible = iu.RequiredSensible
				group.RequiredHeating = iu.RequiredHeating
				iudata = New RoomGroup.iuData
				iudata.iu = iu
				group.iuList.Add(iu.Key, iudata)
				_roomGroups.Add(group)
			Else
				Dim groupmatch As RoomGroup = Nothing
				For Each g In _roomGroups
					If g.Room Is Nothing Then Continue For
					If g.Room.Key = iu.Room.Key Then
						groupmatch = g
						Exit For
					End If
				Next
				If groupmatch Is Nothing Then
					group = New RoomGroup
					group.Room = iu.Room
					iudata = New RoomGroup.iuData
					group.RequiredCooling = iu.Room.LoadCooling
					group.RequiredSensible = iu.Room.LoadSensible
					group.RequiredHeating = iu.Room.LoadHeating
					iudata.iu = iu
					group.iuList.Add(iu.Key, iudata)
					_roomGroups.Add(group)
				Else
					iudata = New RoomGroup.iuData
					iudata.iu = iu
					groupmatch.iuList.Add(iu.Key, iudata)
				End If
			End If
		Next
		' This is the first share of requirements. A multi-unit room's load is divided equally
		' among units whose master has a nonzero capacity of that kind, and heating also skips
		' cooling-only units. For example, cooling 9 over three units, one with CoolCapacity 0,
		' gives 4.5, 4.5 and 0. Every unit in such a room must have a master.
		For Each rg In _roomGroups
			If rg.Room Is Nothing Then
				rg.iuList.First.Value.RequiredCooling = rg.iuList.First.Value.iu.RequiredCooling
				rg.iuList.First.Value.RequiredSensible = rg.iuList.First.Value.iu.RequiredSensible
				rg.iuList.First.Value.RequiredHeating = rg.iuList.First.Value.iu.RequiredHeating
			Else
				If rg.iuList.Count = 1 Then
					rg.iuList.First.Value.RequiredCooling = rg.iuList.First.Value.iu.Room.LoadCooling
					rg.iuList.First.Value.RequiredSensible = rg.iuList.First.Value.iu.Room.LoadSensible
					rg.iuList.First.Value.RequiredHeating = rg.iuList.First.Value.iu.Room.LoadHeating
				Else
					Dim c As Integer = 0
					Dim s As Integer = 0
					Dim h As Integer = 0
					For Each iu In rg.iuList.Values
						If iu.iu.Master(False).CoolCapacity <> 0 Then
							c += 1
						End If
						If iu.iu.Master(False).SenesibleCapacity <> 0 Then
							s += 1
						End If
						If iu.iu.Master(False).HeatCapacity(tubingSystem.UseHeatMax) <> 0 AndAlso iu.iu.IsCoolingOnly = False Then
							h += 1
						End If
					Next
					For Each iu In rg.iuList.Values
						If iu.iu.Master(False).CoolCapacity <> 0 Then
							If c <> 0 Then
								iu.RequiredCooling = rg.Room.LoadCooling / c
							Else
								iu.RequiredCooling = rg.Room.LoadCooling / rg.iuList.Count
							End If
						Else
							iu.RequiredCooling = 0
						End If
						If iu.iu.Master(False).SenesibleCapacity <> 0 Then
							If s <> 0 Then
								iu.RequiredSensible = rg.Room.LoadSensible / s
							Else
								iu.RequiredSensible = rg.Room.LoadSensible / rg.iuList.Count
							End If
						End If
						If iu.iu.Master(False).HeatCapacity(tubingSystem.UseHeatMax) <> 0 AndAlso iu.iu.IsCoolingOnly = False Then
							If h <> 0 Then
								iu.RequiredHeating = rg.Room.LoadHeating / h
							Else
								iu.RequiredHeating = rg.Room.LoadHeating / rg.iuList.Count
							End If
						End If
					Next
				End If
			End If
		Next
		' Only all-fresh systems with outdoor auto-sizing produce a combined outdoor key.
		' Otherwise fouID stays -1.
		If _ts.isUtypeAllFresh OrElse _ts.isUtypeAllFresh_SMMSinfinity Then
			If _ts.OutdoorunitAutoSize Then
				fouID = GetCombinedOuKey_AFA(_ts.isUtypeAllFresh, _ts.isUtypeAllFresh_SMMSinfinity)
			End If
		End If
		' In a multi-unit room, units that are not auto-sized are calculated first and their
		' capabilities are subtracted from the room load. The rest is split among auto-sized units
		' with a nonzero capacity of that kind. For example, cooling 10, one fixed unit giving 4
		' and two auto units gives 3 each.
		For Each rg In _roomGroups
			Dim caDemand As Decimal = 0
			Dim saDemand As Decimal = 0
			Dim haDemand As Decimal = 0
			Dim iuList As Dictionary(Of Integer, RoomGroup.iuData)
			If rg.Room Is Nothing Then
				caDemand = rg.iuList.First.Value.iu.RequiredCooling
				saDemand = rg.iuList.First.Value.iu.RequiredSensible
				haDemand = rg.iuList.First.Value.iu.RequiredHeating
				iuList = Nothing
				rg.iuList.First.Value.RequiredCooling = caDemand
				rg.iuList.First.Value.RequiredSensible = saDemand
				rg.iuList.First.Value.RequiredHeating = haDemand
			Else
				caDemand = rg.Room.LoadCooling
				saDemand = rg.Room.LoadSensible
				haDemand = rg.Room.LoadHeating
				iuList = rg.iuList
				If iuList.Count = 1 Then
					rg.iuList.First.Value.RequiredCooling = caDemand
					rg.iuList.First.Value.RequiredSensible = saDemand
					rg.iuList.First.Value.RequiredHeating = haDemand
				Else
					Dim c As Integer = 0
					Dim s As Integer = 0
					Dim h As Integer = 0

					For Each iu In iuList.Values
						If Not _ts.IndoorunitAutoSize OrElse iu.iu.ExclideAutoSize Then
							CalcIU(iu.iu.Key, isCooling)
							caDemand -= iu.iu.CapabilityCooling
							saDemand -= iu.iu.CapabilitySensible
							haDemand -= iu.iu.CapabilityHeating
							iu.RequiredCooling = iu.iu.CapabilityCooling
							iu.RequiredSensible = iu.iu.CapabilitySensible
							iu.RequiredHeating = iu.iu.CapabilityHeating
						Else
							If iu.iu.Master(False).CoolCapacity <> 0 Then
								c += 1
							End If
							If iu.iu.Master(False).SenesibleCapacity <> 0 Then
								s += 1
							End If
							If iu.iu.Master(False).HeatCapacity(tubingSystem.UseHeatMax) <> 0 AndAlso iu.iu.IsCoolingOnly = False Then
								h += 1
							End If
						End If
					Next

					For Each iu In iuList.Values
						If _ts.IndoorunitAutoSize AndAlso Not iu.iu.ExclideAutoSize Then
							If iu.iu.Master(False).CoolCapacity <> 0 Then
								If c <> 0 Then
									iu.RequiredCooling = caDemand / c
								Else
									iu.RequiredCooling = caDemand
								End If
							Else
								iu.RequiredCooling = 0
							End If
							If iu.iu.Master(False).SenesibleCapacity <> 0 Then
								If s <> 0 Then
									iu.RequiredSensible = saDemand / s
								Else
									iu.RequiredSensible = saDemand
								End If
							Else
								iu.RequiredSensible = 0
							End If
							If iu.iu.Master(False).HeatCapacity(tubingSystem.UseHeatMax) <> 0 AndAlso iu.iu.IsCoolingOnly = False Then
								If h <> 0 Then
									iu.RequiredHeating = haDemand / h
								Else
									iu.RequiredHeating = haDemand = 0
								End If
							Else
								iu.RequiredHeating = 0
							End If
						End If
					Next
					caDemand = 0
					saDemand = 0
					haDemand = 0
				End If
			End If

			' Room-less and single-unit groups pick a model in one step. The combined multipliers
			' are: cooling = fan × temperature × piping × altitude; sensible = sensible fan ×
			' piping × altitude; heating = the same as cooling with heating values. The demands
			' passed are the IndoorUnit's own Required values, not the group's iuData values.
			If iuList Is Nothing OrElse iuList.Count = 1 Then
				Dim iSerial As Integer = rg.iuList.First.Value.iu.Key
				Dim resultCool As calcIUResult = Nothing
				Dim resultHeat As calcIUResult = Nothing
				resultCool = _resultCool_SOLVIMEX(iSerial)
				resultHeat = _resultHeat_SOLVIMEX(iSerial)
				Dim _iu As IndoorUnit = resultCool.iu
				Dim sHC As Decimal = resultCool.SHC
				resultCool.IsRequiredOverMaxIuCapacity = False
				resultHeat.IsRequiredOverMaxIuCapacity = False
				Dim lstIu As List(Of FixedIndoorUnit) = Nothing
				If tubingSystem.IndoorunitAutoSize AndAlso _
				_iu.ExclideAutoSize = False Then
					'下限（冷房最大、暖房最大）
					lstIu = FixedIndoorUnits.GetNextMinimumCapacity(_ts.Document.Properties.SecondRegion, _iu.Master(False).Division.Key, _ts.Document.Properties.Cycle, sysDivision, isCooling Or _iu.IsCoolingOnly, _iu.RequiredCooling, _iu.RequiredSensible, _iu.RequiredHeating, resultCool.FanFactor * resultCool.室内温度Factor * resultCool.配管Factor * resultCool.AltitudeFactor, resultCool.FanSensibleFactor * resultCool.配管Factor * resultCool.AltitudeFactor, resultHeat.FanFactor * resultHeat.室内温度Factor * resultHeat.配管Factor * resultHeat.AltitudeFactor, resultCool.SHC, _ts.UseHeatMax, _iu.SensibleMargin, _iu.CoolingCapasityMargin)
					' The first model returned is used. If none is returned, the largest model is
					' taken and both records are marked over capacity.
					If Not lstIu Is Nothing AndAlso 0 < lstIu.Count Then
						_iu.Master(False) = lstIu.Item(0)
						resultCool.IsOverCapacity = False
						resultHeat.IsOverCapacity = False
					Else
						_iu.Master(False) = FixedIndoorUnits.GetMaxCapacity(_ts.Document.Properties.SecondRegion, _iu.Master(False).Division.Key, _ts.Document.Properties.Cycle, sysDivision, _ts.UseHeatMax)
						resultCool.IsOverCapacity = True
						resultHeat.IsOverCapacity = True

						resultCool.IsRequiredOverMaxIuCapacity = True
						resultHeat.IsRequiredOverMaxIuCapacity = True

					End If
				Else
					' A unit that is not auto-sized keeps its current master and is only
					' recalculated.
					lstIu = New List(Of FixedIndoorUnit) From {_iu.Master(False)}
					_iu.Master(False) = lstIu.Item(0)
					resultCool.IsOverCapacity = False
					resultHeat.IsOverCapacity = False
				End If
				CalcIU(iSerial, isCooling)
			Else
				' The first pass gives every eligible unit the smallest model and tests whether
				' the summed capability covers the room. If it does not, RETRY redistributes the
				' remaining demand and later passes size each unit for its share. A unit that
				' cannot be fitted is marked IsError and triggers another redistribution. Errors
				' are never cleared, so each retry fixes one more unit and the loop is bounded by
				' the unit count.
				Dim bLoop As Boolean = True
				Dim bRetry As Boolean = False
				Do
					bRetry = False
					If bLoop Then
						For Each rd In iuList.Values
							Dim resultCool As calcIUResult = Nothing
							Dim resultHeat As calcIUResult = Nothing
							resultCool = _resultCool_SOLVIMEX(rd.iu.Key)
							resultHeat = _resultHeat_SOLVIMEX(rd.iu.Key)
							Dim _iu As IndoorUnit = resultCool.iu
							Dim sHC As Decimal = resultCool.SHC
							resultCool.IsRequiredOverMaxIuCapacity = False
							resultHeat.IsRequiredOverMaxIuCapacity = False
							Dim _fiu As FixedIndoorUnit = Nothing
							If tubingSystem.IndoorunitAutoSize AndAlso
							_iu.ExclideAutoSize = False AndAlso
							rd.IsError = False Then
								'下限（冷房最大、暖房最大）
								_fiu = FixedIndoorUnits.GetSmallestCapacity(_ts.Document.Properties.SecondRegion, _iu.Master(False).Division.Key, _ts.Document.Properties.Cycle, sysDivision, isCooling Or _iu.IsCoolingOnly, _ts.UseHeatMax)
								If Not _fiu Is Nothing Then
									_iu.Master(False) = _fiu
									resultCool.IsOverCapacity = False
									resultHeat.IsOverCapacity = False
								Else
									_iu.Master(False) = FixedIndoorUnits.GetMaxCapacity(_ts.Document.Properties.SecondRegion, _iu.Master(False).Division.Key, _ts.Document.Properties.Cycle, sysDivision, _ts.UseHeatMax)
									resultCool.IsOverCapacity = True
									resultHeat.IsOverCapacity = True

									resultCool.IsRequiredOverMaxIuCapacity = True
									resultHeat.IsRequiredOverMaxIuCapacity = True

									If rd.IsError = False Then
										rd.IsError = True
										bRetry = True
									End If
								End If
							Else
								resultCool.IsOverCapacity = False
								resultHeat.IsOverCapacity = False
							End If
							CalcIU(rd.iu.Key, isCooling)
						Next
					Else
						For Each rd In iuList.Values
							Dim resultCool As calcIUResult = Nothing
							Dim resultHeat As calcIUResult = Nothing
							resultCool = _resultCool_SOLVIMEX(rd.iu.Key)
							resultHeat = _resultHeat_SOLVIMEX(rd.iu.Key)
							Dim _iu As IndoorUnit = resultCool.iu
							Dim sHC As Decimal = resultCool.SHC
							resultCool.IsRequiredOverMaxIuCapacity = False
							resultHeat.IsRequiredOverMaxIuCapacity = False
							Dim lstIu As List(Of FixedIndoorUnit) = Nothing
							If tubingSystem.IndoorunitAutoSize AndAlso
							_iu.ExclideAutoSize = False AndAlso
							rd.IsError = False Then
								'下限（冷房最大、暖房最大）
								lstIu = FixedIndoorUnits.GetNextMinimumCapacity(_ts.Document.Properties.SecondRegion, _iu.Master(False).Division.Key, _ts.Document.Properties.Cycle, sysDivision, isCooling Or _iu.IsCoolingOnly, rd.RequiredCooling, rd.RequiredSensible, rd.RequiredHeating, resultCool.FanFactor * resultCool.室内温度Factor * resultCool.配管Factor * resultCool.AltitudeFactor, resultCool.FanSensibleFactor * resultCool.配管Factor * resultCool.AltitudeFactor, resultHeat.FanFactor * resultHeat.室内温度Factor * resultHeat.配管Factor * resultHeat.AltitudeFactor, resultCool.SHC, _ts.UseHeatMax, _iu.SensibleMargin, _iu.CoolingCapasityMargin)
								If Not lstIu Is Nothing AndAlso 0 < lstIu.Count Then
									_iu.Master(False) = lstIu.Item(0)
									resultCool.IsOverCapacity = False
									resultHeat.IsOverCapacity = False
								Else
									_iu.Master(False) = FixedIndoorUnits.GetMaxCapacity(_ts.Document.Properties.SecondRegion, _iu.Master(False).Division.Key, _ts.Document.Properties.Cycle, sysDivision, _ts.UseHeatMax)
									resultCool.IsOverCapacity = True
									resultHeat.IsOverCapacity = True

									resultCool.IsRequiredOverMaxIuCapacity = True
									resultHeat.IsRequiredOverMaxIuCapacity = True

									If rd.IsError = False Then
										rd.IsError = True
										bRetry = True
									End If
								End If
							Else
								lstIu = New List(Of FixedIndoorUnit) From {_iu.Master(False)}
								_iu.Master(False) = lstIu.Item(0)
								resultCool.IsOverCapacity = False
								resultHeat.IsOverCapacity = False
							End If
							CalcIU(rd.iu.Key, isCooling)
						Next
					End If
					' A sizing pass that marks no new error ends the loop.
					If Not bLoop AndAlso Not bRetry Then
						Exit Do
					End If
					If bLoop Then
						Dim Ccap As Decimal = 0
						Dim Scap As Decimal = 0
						Dim Hcap As Decimal = 0
						For Each iudata In iuList.Values
							CalcIU(iudata.iu.Key, isCooling)
							' Each unit's contribution is capped at its catalogue capacity. For
							' example, capability 5.2 on a 5.0 model counts as 5.0.
							Ccap += Math.Min(iudata.iu.CapabilityCooling, iudata.iu.Master(False).CoolCapacity)
							Scap += Math.Min(iudata.iu.CapabilitySensible, iudata.iu.Master(False).SenesibleCapacity)
							' Heating is only summed and checked for heat-pump systems, and
							' cooling-only units add nothing to it.
							If Not isCooling AndAlso Not iudata.iu.IsCoolingOnly Then
								Hcap += Math.Min(iudata.iu.CapabilityHeating, iudata.iu.Master(False).HeatCapacity(_ts.UseHeatMax))
							End If
						Next
						If isCooling Then
							If rg.Room.LoadCooling <= Ccap AndAlso rg.Room.LoadSensible <= Scap Then
							Else
								GoTo RETRY
							End If
						Else
							'ヒートポンプ
							If rg.Room.LoadCooling <= Ccap AndAlso
							rg.Room.LoadSensible <= Scap AndAlso
							rg.Room.LoadHeating <= Hcap Then
							Else
								GoTo RETRY
							End If
						End If
						Exit Do
					End If
RETRY:
					bLoop = False
					caDemand = rg.Room.LoadCooling
					saDemand = rg.Room.LoadSensible
					haDemand = rg.Room.LoadHeating
					Dim iuCount As Integer = iuList.Count
					Dim iuCSCount As Integer = iuList.Count
					Dim iuHCount As Integer = iuList.Count
					' Fixed, excluded and error units are recalculated, and their capability is
					' taken off the room load. Error units also get their actual capability as
					' their requirement. An auto unit with no capacity of a kind drops out of that
					' kind's count.
					For Each iu In iuList.Values
						If Not _ts.IndoorunitAutoSize OrElse _
						iu.iu.ExclideAutoSize OrElse iu.IsError Then
							CalcIU(iu.iu.Key, isCooling)
							caDemand -= iu.iu.CapabilityCooling
							saDemand -= iu.iu.CapabilitySensible
							haDemand -= iu.iu.CapabilityHeating
							If iu.IsError Then
								iu.RequiredCooling = iu.iu.CapabilityCooling
								iu.RequiredSensible = iu.iu.CapabilitySensible                                     '補正後の能力にする
								iu.RequiredHeating = iu.iu.CapabilityHeating
							End If
							iuCount -= 1
							iuCSCount -= 1
							iuHCount -= 1
						Else
							If iu.iu.Master(False).CoolCapacity = 0 Then
								iu.RequiredCooling = 0
								iuCount -= 1
							End If
							If iu.iu.Master(False).SenesibleCapacity = 0 Then
								iu.RequiredSensible = 0
								iuCSCount -= 1
							End If
							If iu.iu.Master(False).HeatCapacity(_ts.UseHeatMax) = 0 OrElse iu.iu.IsCoolingOnly Then
								iu.RequiredHeating = 0
								iuHCount -= 1
							End If
						End If
					Next
					' When no unit is left to share any kind of load, there is nothing to
					' redistribute.
					If iuCount = 0 AndAlso iuCSCount = 0 AndAlso iuHCount = 0 Then
						Exit Do
					End If
					' Only requirements that are still nonzero are reassigned, so a unit set to 0
					' for a kind stays at 0. For example, heating 12, an error unit giving 5 and
					' two auto units gives 3.5 each.
					For Each iu In iuList.Values
						If _ts.IndoorunitAutoSize AndAlso _
						iu.iu.ExclideAutoSize = False AndAlso _
						iu.IsError = False Then
							If iu.RequiredCooling <> 0 Then
								If iuCount <> 0 Then
									iu.RequiredCooling = caDemand / iuCount
								Else
									iu.RequiredCooling = caDemand
								End If
							End If
							If iu.RequiredSensible <> 0 Then
								If iuCSCount <> 0 Then
									iu.RequiredSensible = saDemand / iuCSCount
								Else
									iu.RequiredSensible = saDemand
								End If
							End If
							If iu.RequiredHeating <> 0 Then
								If iuHCount <> 0 Then
									iu.RequiredHeating = haDemand / iuHCount
								Else
									iu.RequiredHeating = haDemand
								End If
							End If
						End If
					Next
				Loop
			End If
		Next
		' Results are left in the result dictionaries, the indoor unit masters and _roomGroups.
		Return True
	End Function
End Class
