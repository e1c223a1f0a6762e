' Computes IMS-combination actual capacities for a tubing system. The summed length of every tube
' drives a cooling and a heating pipe-length correction factor, and these factors scale each
' indoor unit's rated capacity and the combination's total capacity. For each indoor unit it fills
' cooling and heating result entries, kept in the class's dictionaries keyed by unit key, and it
' groups units by room so that a room's load is counted once in the required totals. The outdoor
' results are then built from the combination capacity times the pipe factor and an
' outdoor-temperature factor. The _isBusy flag is set while the calculation runs, and a re-entrant
' call returns without doing anything.
Partial Public Class CalculationActualCapacity


#Region "Public Method"

#Region "IMS Capacity"
	Public Sub CalculationIMS()

		' A call made while a calculation is running returns at once and leaves all results as
		' they are.
		If Me._isBusy Then Return

		' Without a combination, units of both kinds and a typical outdoor unit there is nothing
		' to correct, so the method returns before it sets the busy flag or touches any result.
		If Me.TubingSystem.IMSCombination Is Nothing OrElse
		   Me.TubingSystem.OutdoorUnits.Count = 0 OrElse
				 Me.TubingSystem.IndoorUnits.Count = 0 OrElse
				 Me.TubingSystem.GetTypicalFixedOutdoorUnit() Is Nothing Then Return

		Dim mm As FixedIMS_Combination = Me.TubingSystem.IMSCombination
		Dim ou As FixedOutdoorUnit = Me.TubingSystem.GetTypicalFixedOutdoorUnit()
		Me._isBusy = True

		Dim ceo As Integer = Me.TubingSystem.IndoorUnits.Count

		'Overall並列幹線の相当長を取得する。
		Dim l_Maxq As Decimal = 0D
		' Every tube in the system is added, not only the main line. This total is the length used
		' in both polynomials and the length reported for both outdoor results.
		For Each tubeItem As Tube In Me.TubingSystem.Tubes
			l_Maxq += tubeItem.Length
		Next

		'幹線相当長の補正係数テーブルにアクセスする。
		Dim ceh_c = From r In FixedDatas.ActualCapacityCalculations
					Where r.FormulaID = ou.FormulaD
		Dim ceh_h = From r In FixedDatas.ActualCapacityCalculations
					Where r.FormulaID = ou.FormulaI

		'2014/02/20 バグ修正 
		'補正係数変数初期化1 ⇒ 0.97は係数*100の設定ではないため、scdを修正
		Dim cep_c As Decimal = 1D
		' Both factors default to 1, so no pipe-length correction is applied when the table has no
		' row, or more than one row, for a formula ID.
		Dim cep_h As Decimal = 1D

		Dim scd As FixedActualCapacityCalculation
		'式(1)による冷房能力の補正
		If ceh_c.Count = 1 Then
			scd = ceh_c.First
			' This is a sixth-degree polynomial in the total length, with Factor1 on the highest
			' power. The table holds percent, hence the division by 100. For example, if Factor7
			' is 97 and the others are 0, cep_c becomes 0.97.
			cep_c = scd.Factor1Dec * l_Maxq ^ 6
			cep_c += scd.Factor2Dec * l_Maxq ^ 5
			cep_c += scd.Factor3Dec * l_Maxq ^ 4
			cep_c += scd.Factor4Dec * l_Maxq ^ 3
			cep_c += scd.Factor5Dec * l_Maxq ^ 2
			cep_c += scd.Factor6Dec * l_Maxq
			cep_c += scd.Factor7Dec
			scd = Nothing
			cep_c = cep_c / 100D
		End If

		If ceh_h.Count = 1 Then
			scd = ceh_h.First
			' Same polynomial, using the heating formula row, which gives the heating pipe factor.
			cep_h = scd.Factor1Dec * l_Maxq ^ 6
			cep_h += scd.Factor2Dec * l_Maxq ^ 5
			cep_h += scd.Factor3Dec * l_Maxq ^ 4
			cep_h += scd.Factor4Dec * l_Maxq ^ 3
			cep_h += scd.Factor5Dec * l_Maxq ^ 2
			cep_h += scd.Factor6Dec * l_Maxq
			cep_h += scd.Factor7Dec
			scd = Nothing
			cep_h = cep_h / 100D
		End If

		'設計能力ΣCrを求める
		Dim required_cooling_capacity As Decimal = 0D
		Dim required_heating_capacity As Decimal = 0D
		Dim required_sensible_capacity As Decimal = 0D

		Me._roomGroups.Clear()

		' Each indoor unit gets a cooling and a heating result entry plus corrected capacities,
		' and is then placed into a room group for the load totals.
		For Each iu As IndoorUnit In Me.TubingSystem.IndoorUnits
			'2014/10/23 #4333 冷房工程と暖房工程で顕熱補正を送信してしまう対応
			Dim scd_division As FixedIndoorUnitDivision = iu.MasterDivision
			Dim h_ic_l As Decimal = 0D
			' A unit with no connecting tube gets length 0 for its own pipe fields. This length is
			' only recorded and does not enter the correction factors.
			Dim t As Tube = iu.GetConnectTube()

			If Not t Is Nothing Then
				h_ic_l = t.Length
			End If

			Dim key As String = iu.Key.ToString
			Dim resultC As calcIUResult = Nothing
			' Entries are created once per key and reused on later calls, so any field not
			' assigned here keeps what earlier calculations left in it.
			If Me._resultCool_SOLVIMEX.ContainsKey(key) = False Then
				Me._resultCool_SOLVIMEX.Add(key, New calcIUResult)
			End If
			resultC = Me._resultCool_SOLVIMEX(key)
			resultC.iu = iu

			'2014/10/23 #4333 冷房工程と暖房工程で顕熱補正を送信してしまう対応 個々計算プロパティに代入
			resultC.室内温度Factor = 1.0D
			resultC.室内温度FactorOrg = 1.0D
			resultC.H_室外_室内_配管相当長 = h_ic_l
			resultC.I_室外上_室内下_落差 = iu.Elevation
			resultC.I_室外上_室内下_落差補正 = 1.0D
			resultC.J_室外_室内_落差考慮配管長 = h_ic_l

			'2014/02/20 バグ修正 
			'その他機種はCrを1しかセットしていない⇒補正式による配管長Lの補正を行わないようにする処理を追加
			resultC.配管FactorOrg = cep_c
			' Rated capacity is looked up by unit key in the combination, and both
			' CorrectedCooling and CapabilityCooling get rated × cep_c. When softening and the LC
			' checker are both on, only this result's pipe factor is raised by the lift factor.
			' For example, cep_c 0.95 with a lift factor of 5 gives 0.95 × 105 / 100 = 0.9975,
			' while the unit's capacities stay at rated × cep_c.
			resultC.配管Factor = cep_c
			'出力値をセット（改良版）
			iu.CorrectedCooling = mm.IuRatedCools(iu.Key) * cep_c
			'出力値をセット（SOLVIMEX専用）
			iu.CapabilityCooling = mm.IuRatedCools(iu.Key) * cep_c

			'20141003 バグ#4234対応 ソフト固定の場合はデータリストを使用しLift補正をする。
			If Me._calcSoftening AndAlso RootConstants.IsLcChecker Then
				'顕熱能力計算 配管長さFactor　Start
				resultC.配管Factor = (cep_c * (100 + Me.TubingSystem.LiftIUCoolSpecialFactor)) / 100
				'顕熱能力計算 配管長さFactor　End

			End If

			resultC.室内外ユニットNo = iu.Key
			If iu.Master IsNot Nothing Then
				resultC.室内外機器名称 = iu.Master.ModelName
				resultC.室内機形名 = iu.Master.ModelName
			Else
				resultC.室内外機器名称 = ""
				resultC.室内機形名 = ""
			End If

			resultC.室内乾球温度 = Me.TubingSystem.InnerDesignCondition.DB.Cooling
			resultC.室内相対湿度 = Me.TubingSystem.InnerDesignCondition.RH.Cooling

			'補正係数を決定する
			resultC.Fan補正設定 = iu.FanSpeed
			resultC.FanFactor = 1.0D
			resultC.FanSensibleFactor = 1.0D

			' The altitude factor is stored on the result only and is not applied to the
			' capacities computed here.
			resultC.AltitudeFactor = Me._ts.Document.Properties.AltitudeCoefIndoorCool

			Dim resultH As calcIUResult = Nothing
			If Me._resultHeat_SOLVIMEX.ContainsKey(key) = False Then
				Me._resultHeat_SOLVIMEX.Add(key, New calcIUResult)
			End If
			resultH = Me._resultHeat_SOLVIMEX(key)
			resultH.iu = iu

			'2014/10/23 #4333 暖房工程で顕熱補正を送信してしまう対応 個々計算プロパティに代入
			resultH.室内温度Factor = 1.0D
			resultH.室内温度FactorOrg = 1.0D
			resultH.H_室外_室内_配管相当長 = h_ic_l
			resultH.I_室外上_室内下_落差 = iu.Elevation
			resultH.I_室外上_室内下_落差補正 = 1.0D
			resultH.J_室外_室内_落差考慮配管長 = h_ic_l

			'2014/02/20 バグ修正 
			'その他機種はCrを1しかセットしていない⇒補正式による配管長Lの補正を行わないようにする処理を追加
			resultH.配管Factor = cep_h
			resultH.配管FactorOrg = cep_h

			'20141003 バグ#4234対応 ソフト固定の場合はデータリストを使用しLift補正をする。
			If Me._calcSoftening AndAlso RootConstants.IsLcChecker Then
				' As in cooling, the lift factor changes only the heating result's pipe factor,
				' not CorrectedHeating or CapabilityHeating.
				resultH.配管Factor = (cep_h * (100D + Me.TubingSystem.LiftIUHeatSpecialFactor)) / 100D
			End If

			'SOLVIMEX専用
			iu.CorrectedHeating = Me.TubingSystem.IMSCombination.IuRatedHeats(iu.Key) * cep_h
			'SOLVIMEX専用
			iu.CapabilityHeating = Me.TubingSystem.IMSCombination.IuRatedHeats(iu.Key) * cep_h

			If iu.Master IsNot Nothing Then
				resultH.室内外機器名称 = iu.Master.ModelName
				resultH.室内機形名 = iu.Master.ModelName
			Else
				resultH.室内外機器名称 = ""
				resultH.室内機形名 = ""
			End If

			resultH.室内乾球温度 = Me.TubingSystem.InnerDesignCondition.DB.Heating
			resultH.室内相対湿度 = Me.TubingSystem.InnerDesignCondition.RH.Cooling

			'補正係数を決定する
			resultH.Fan補正設定 = iu.FanSpeed
			resultH.FanFactor = 1.0D
			resultH.AltitudeFactor = Me._ts.Document.Properties.AltitudeCoefIndoorHeat

			Dim newRoomGroup As RoomGroup = Nothing
			Dim iuObj As RoomGroup.iuData = Nothing

			' A unit without a room forms its own group and adds its own required loads. Units
			' that share a room are matched by room key, so the room's load is added to the totals
			' only by the first unit seen for that room.
			If iu.Room Is Nothing Then
				'室なし
				'室単位の集合計を求める処理追加
				'合算
				required_cooling_capacity += iu.RequiredCooling
				required_sensible_capacity += iu.RequiredSensible
				required_heating_capacity += iu.RequiredHeating
				'2014/04/03 SystemDrawing不具合対応
				'能力集計を室単位で行っている為、「室なし」は室に追加する
				newRoomGroup = New RoomGroup
				newRoomGroup.Room = Nothing
				newRoomGroup.RequiredCooling = iu.RequiredCooling
				newRoomGroup.RequiredSensible = iu.RequiredSensible
				newRoomGroup.RequiredHeating = iu.RequiredHeating

				iuObj = New RoomGroup.iuData
				iuObj.iu = iu
				newRoomGroup.iuList.Add(iu.Key, iuObj)

				Me._roomGroups.Add(newRoomGroup)
			Else
				'室番号の集合計を求める処理追加
				'合算
				Dim sameRoomGroup As RoomGroup = Nothing
				' This is a linear search over the groups built so far. Groups without a room are
				' skipped because they cannot match.
				For Each orgRoomGroup As RoomGroup In Me._roomGroups
					If Not orgRoomGroup.Room Is Nothing Then
						If orgRoomGroup.Room.Key = iu.Room.Key Then
							sameRoomGroup = orgRoomGroup
							Exit For
						End If
					End If
				Next
				If sameRoomGroup Is Nothing Then

					newRoomGroup = New RoomGroup
					newRoomGroup.Room = iu.Room

					iuObj = New RoomGroup.iuData

					required_cooling_capacity += iu.Room.LoadCooling
					required_sensible_capacity += iu.Room.LoadSensible
					required_heating_capacity += iu.Room.LoadHeating

					newRoomGroup.RequiredCooling = iu.Room.LoadCooling
					newRoomGroup.RequiredSensible = iu.Room.LoadSensible
					newRoomGroup.RequiredHeating = iu.Room.LoadHeating

					iuObj.iu = iu
					newRoomGroup.iuList.Add(iu.Key, iuObj)

					Me._roomGroups.Add(newRoomGroup)
				Else
					' A later unit in a known room only joins the group, so the room's load is not
					' counted a second time.
					iuObj = New RoomGroup.iuData
					iuObj.iu = iu
					sameRoomGroup.iuList.Add(iu.Key, iuObj)
				End If
			End If

		Next

		'熱源機の処理
		Me._resultOuCool.Initialize()
		Me._resultOuHeat.Initialize()

		' These are the combination capacities scaled by the pipe factors. The outdoor-temperature
		' factor is multiplied in further on.
		Dim crm As Decimal = mm.CoolCapacity * cep_c
		Dim chm As Decimal = mm.HeatCapacity * cep_h
		'冷房能力
		'補正係数
		Me._resultOuCool.IT_Factor = 1.0D
		Me._resultOuCool.IT_FactorOrg = 1.0D

		'20110418 排油管のサイズアップ
		Me._resultOuCool.PipeH2 = 0D
		Me._resultOuCool.PipeH_Factor = 0D

		'2014/02/10 不具合対応 #305
		'冷房&暖房で同じ幹線相当長を取得していた為、変数を作り直し暖房の幹線相当長を算出するように修正
		'一次冷媒配管相当長
		Me._resultOuCool.PipeLengthMax = l_Maxq
		'見なし長を表示するように変更
		Me._resultOuCool.PipeLengthCorrected = l_Maxq
		'その他の機種は配管長さFactorに1をセット
		Me._resultOuCool.Pipe_Factor = cep_c
		Me._resultOuCool.Pipe_FactorOrg = cep_c
		Me._resultOuCool.OT_MIN = Me.TubingSystem.OuterDesignCondition.DB.Cooling


		' The outdoor-temperature factor is looked up for FormulaB at the cooling dry-bulb
		' condition. When the lookup reports no data, the factor is set to 1 so the capacity is
		' left unscaled.
		If FixedActualCapacityCalculations.GetFactor(ou.FormulaB, Me._resultOuCool.OT_MIN, Me._resultOuCool.ODB_Factor, Me._resultOuCool.OT_MIN, Nothing, Nothing, Nothing) = False Then
			'データがなかった場合1.0D
			Me._resultOuCool.ODB_Factor = 1.0D
		End If

		Me._resultOuCool.ODB_FactorOrg = Me._resultOuCool.ODB_Factor
		Me._resultOuCool.ODB_FactorNoSoft = Me._resultOuCool.ODB_Factor


		crm *= Me._resultOuCool.ODB_Factor

		'Tempo対応
		'対応機種はエラー表示にするため、SLCは常に1.0固定
		Me._resultOuCool.StdDiversityValue = 100D
		Me._resultOuCool.StdDiversityFactor = 1.0D
		Me._resultOuCool.DiversityDashValue = 100D
		Me._resultOuCool.DiversityDashFactor = 1.0D

		'2008/05/22 GBテンポの定格能力を基準にダイバ計算を行うに伴う修正
		If mm.CoolCapacity <> 0 Then
			'実能力に対するダイバ率を求める
			Me._resultOuCool.CalcSLC = crm / mm.CoolCapacity
		End If

		' CalcSLC works out to cep_c × ODB_Factor, and FinalSLC caps it at 1. For example, 0.95 ×
		' 1.02 = 0.969 is kept, while 1.0 × 1.05 = 1.05 becomes 1.0. With a zero rated capacity,
		' CalcSLC keeps whatever Initialize left.
		If 1.0D < Me._resultOuCool.CalcSLC Then
			Me._resultOuCool.FinalSLC = 1.0D
		Else
			'最終ダイバ率
			Me._resultOuCool.FinalSLC = Me._resultOuCool.CalcSLC
		End If

		'暖房能力
		'補正係数
		Me._resultOuHeat.IT_Factor = 1.0D
		Me._resultOuHeat.IT_FactorOrg = 1.0D

		'20110418 排油管のサイズアップ
		Me._resultOuHeat.PipeH2 = 0D
		Me._resultOuHeat.PipeH_Factor = 0D

		'2014/02/10 不具合対応 #305
		'冷房&暖房で同じ幹線相当長を取得していた為、変数を作り直し暖房の幹線相当長を算出するように修正
		'一次冷媒配管相当長
		Me._resultOuHeat.PipeLengthMax = l_Maxq
		'見なし長を表示するように変更
		Me._resultOuHeat.PipeLengthCorrected = l_Maxq
		'その他の機種は配管長さFactorに1をセット
		Me._resultOuHeat.Pipe_Factor = cep_h
		Me._resultOuHeat.Pipe_FactorOrg = cep_h

		' Heating uses the outdoor wet-bulb condition and FormulaG, where cooling used the
		' dry-bulb condition and FormulaB.
		Me._resultOuHeat.OT_MIN = Me.TubingSystem.OuterDesignCondition.WB.Heating
		If FixedActualCapacityCalculations.GetFactor(ou.FormulaG, Me._resultOuHeat.OT_MIN, Me._resultOuHeat.ODB_Factor, Me._resultOuHeat.OT_MIN, Nothing, Nothing, Nothing) = False Then
			Me._resultOuHeat.ODB_Factor = 1.0D
		End If
		Me._resultOuHeat.ODB_FactorOrg = Me._resultOuHeat.ODB_Factor
		Me._resultOuHeat.ODB_FactorNoSoft = Me._resultOuHeat.ODB_Factor

		chm *= Me._resultOuHeat.ODB_Factor


		'デフロスト係数
		Me._resultOuHeat.Defrost_Factor = 1.0D

		'Tempo対応
		'対応機種はエラー表示にするため、SLCは常に1.0固定
		Me._resultOuHeat.StdDiversityValue = 100D
		Me._resultOuHeat.StdDiversityFactor = 1.0D
		Me._resultOuHeat.DiversityDashValue = 100D
		Me._resultOuHeat.FinalDiversityFactor = 1.0D

		'2008/05/22 GBテンポの定格能力を基準にダイバ計算を行うに伴う修正
		If mm.HeatCapacity <> 0 Then
			'実能力に対するダイバ率を求める
			Me._resultOuHeat.CalcSLC = chm / mm.HeatCapacity
		End If

		' Same cap as for cooling: a heating ratio above 1 is reported as 1.0.
		If 1.0D < Me._resultOuHeat.CalcSLC Then
			Me._resultOuHeat.FinalSLC = 1.0D
		Else
			'最終ダイバ率
			Me._resultOuHeat.FinalSLC = Me._resultOuHeat.CalcSLC
		End If

		' The corrected totals include both the pipe factor and the outdoor factor. Required is
		' the sum of the room loads and roomless unit loads gathered in the unit loop.
		Me._resultOuCool.Corrected = crm
		Me._resultOuHeat.Corrected = chm

		'室能力をセット
		Me._resultOuCool.Required = required_cooling_capacity
		Me._resultOuHeat.Required = required_heating_capacity

		'2011/08 Lifter補正の追加対応
		Me._resultOuCool.SystemSensibleFactor = 1.0
		Me._resultOuCool.SystemSensibleCorrect = 0.0

		'IndoorUnit
		For Each targetGroup As RoomGroup In Me._roomGroups

			'参照型をコピーする場合は、値を全てコピーする必要がある
			'同じオブジェクトへの参照を受け渡す場合は普通のコピーになる
			If targetGroup.Room Is Nothing Then
				'需要家室：なし
				'ただし、1つの室に複数台の接続がある場合なし以外で通る
				targetGroup.iuList.First.Value.RequiredCooling = targetGroup.iuList.First.Value.iu.RequiredCooling
				' A roomless group always holds exactly one unit, so First is its only entry and
				' receives that unit's own loads. A room with a single unit gets the room's loads.
				' Groups for a room with several units get no per-unit loads here.
				targetGroup.iuList.First.Value.RequiredSensible = targetGroup.iuList.First.Value.iu.RequiredSensible
				targetGroup.iuList.First.Value.RequiredHeating = targetGroup.iuList.First.Value.iu.RequiredHeating
			ElseIf targetGroup.iuList.Count = 1 Then
				'需要家室：あり
				'1室に1接続
				targetGroup.iuList.First.Value.RequiredCooling = targetGroup.iuList.First.Value.iu.Room.LoadCooling
				targetGroup.iuList.First.Value.RequiredSensible = targetGroup.iuList.First.Value.iu.Room.LoadSensible
				targetGroup.iuList.First.Value.RequiredHeating = targetGroup.iuList.First.Value.iu.Room.LoadHeating
			End If

		Next

		' The busy flag is cleared only here, after every result has been written.
		Me._isBusy = False


	End Sub
#End Region

#End Region


End Class
