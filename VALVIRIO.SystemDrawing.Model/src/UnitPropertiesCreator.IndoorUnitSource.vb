' Builds the ordered label/value rows of the detail list for an indoor unit, a ventilator or an
' ERV kit in a tubing system. Each overload first reloads the shared unit-text fields from the
' active system's document UnitSetting, then adds rows whose labels are resource strings.
' Indoor-unit rows merge the unit's master with a fixed property record found by the master key.
' In simple mode only one airflow row is produced. The indoor-unit entry point returns an empty
' list unless the fixed property table has entries.
Imports VALVIRIO.SystemDrawing

Partial Public Class UnitPropertiesCreator

	Partial Private Class DataSourceCreator

		''' <summary>
		''' Entry point for indoor units: when FixedDatas.IndoorUnitProperties2 is Nothing or empty,
		''' the caller gets an empty list and GetDataSource2 is never run, so no unit-text fields
		''' are touched.
		''' </summary>
		Public Function GetDataSource(iu As IndoorUnit, activeSystem As TubingSystem) As List(Of UnitProperties)
			Dim result As New List(Of UnitProperties)
			If FixedDatas.IndoorUnitProperties2 IsNot Nothing AndAlso FixedDatas.IndoorUnitProperties2.Count > 0 Then
				result = GetDataSource2(iu, activeSystem)
			End If

			Return result
		End Function

		''' <summary>
		''' Rows are appended in display order. In this method's pattern, a row with first argument
		''' 0 and fourth argument 1 opens a group, the following rows have first argument 1, and the
		''' last of them carries 2; a 0 row with fourth argument 0 stands alone.
		''' </summary>
		Public Function GetDataSource2(iu As IndoorUnit, activeSystem As TubingSystem) As List(Of UnitProperties)
			Dim result As New List(Of UnitProperties)
			' The unit-text fields are shared with the other overloads, so each call resets them
			' from the current document before any value is formatted; a later call for another
			' document would otherwise show stale units.
			_unitSetting = activeSystem.Document.UnitSetting

			'テキスト配列単位.
			_temperatureUnit = _unitSetting.GetUnitText(PhysicalUnitType.Temperature, False)
			_lengthUnit = _unitSetting.GetUnitText(PhysicalUnitType.Length, False)
			_diameterUnit = _unitSetting.GetUnitText(PhysicalUnitType.Diameter, False)
			_capacityUnit = _unitSetting.GetUnitText(PhysicalUnitType.Capacity, False)
			_weightUnit = _unitSetting.GetUnitText(PhysicalUnitType.Weight, False)
			_AirFlowUnit = _unitSetting.GetUnitText(PhysicalUnitType.AirFlow, False)
			_horsepowerUnit = _resourceUtilInstance.GetString("D0014F0033")
			_fixedUnitPa = _resourceUtilInstance.GetString("D0005F0141")
			_ampereUnit = _resourceUtilInstance.GetString("D0037F0009")
			_fixedUnitkW = _resourceUtilInstance.GetString("D0019F0040")

			Dim id As String = String.Empty

			'室内機名用データ
			Dim master = iu.Master(False)
			' Matches on the indoor unit key and takes the first hit, so a duplicated key shows the
			' first record's data.
			Dim fid As FixedIndoorUnitProperty2 = (From item In FixedDatas.IndoorUnitProperties2 Where item.IndoorUnitKey = master.Key).FirstOrDefault
			' With no matching record, a record over an empty DataSet list is used, so every fid
			' read below runs without null checks.
			If fid Is Nothing Then fid = New FixedIndoorUnitProperty2(New FixedIndoorUnitProperties2(New List(Of DataSet)), 1)

			' Outside simple mode the full property sheet is built; the Else branch at the end
			' yields a single airflow row.
			If Not RootConstants.IsSimpleMode Then
				'高さ方向偏位
				Dim textTubeLength As String = ""
				Dim textTubeLengthBlank As Boolean = False
				'連結チューブがある場合
				If iu.GetConnectTube() Is Nothing Then
					' Without a connect tube the text stays empty and the unit is dropped as well,
					' so the displacement row shows " " (a single space) rather than a bare unit.
					textTubeLengthBlank = True
				Else
					textTubeLength = _unitSetting.BaseUnitToUnitText(PhysicalUnitType.Length, iu.GetConnectTube().Length, False, False)
				End If

				'地盤面高さ
				Dim textElevation = _unitSetting.BaseUnitToUnitText(PhysicalUnitType.Length, iu.Elevation, False, False)

				'型番
				id = _resourceUtilInstance.GetString("D0001F0332")
				' Model name and equipment type come from the master, not from the fixed record.
				result.Add(New UnitProperties(0, id, master.ModelName, 0, True))
				'機器の種類
				id = _resourceUtilInstance.GetString("D0050F0009")
				result.Add(New UnitProperties(0, id, master.Division.TypeName, 0, True))
				'高さ方向偏位
				id = _resourceUtilInstance.GetString("D0029F0004")
				result.Add(New UnitProperties(0, id, String.Format("{0} {1}", textTubeLength, If(textTubeLengthBlank, "", _lengthUnit)), 0, True))
				'地盤面高さ
				id = _resourceUtilInstance.GetString("D0020F0076")
				result.Add(New UnitProperties(0, id, String.Format("{0} {1}", textElevation, _lengthUnit), 0, True))
				'冷/暖房最大能力
				Dim textCoolCapacity = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Capacity, master.CoolCapacity), 2))
				' The heating capacity depends on the active system's UseHeatMax, so the same unit
				' can show different heating values in different systems.
				Dim textHeatCapacity = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Capacity, master.HeatCapacity(activeSystem.UseHeatMax)), 2))
				id = _resourceUtilInstance.GetString("D0001F0334")
				' Combined heading row: converted values 5.6 and 6.3 give "5.6 / 6.3", with no
				' unit; the child rows add the capacity unit.
				result.Add(New UnitProperties(0, id, String.Format("{0} / {1}", textCoolCapacity, textHeatCapacity), 1, True))
				id = _resourceUtilInstance.GetString("D0001F0335")
				result.Add(New UnitProperties(1, id, String.Format("{0} {1}", master.CapacityCode, _horsepowerUnit), 0, True))
				'冷房最大能力
				id = _resourceUtilInstance.GetString("D0019F0039")
				result.Add(New UnitProperties(1, id, String.Format("{0} {1}", textCoolCapacity, _capacityUnit), 0, True))
				'暖房最大能力
				id = _resourceUtilInstance.GetString("D0019F0041")
				result.Add(New UnitProperties(1, id, String.Format("{0} {1}", textHeatCapacity, _capacityUnit), 0, True))
				'能力コード
				id = _resourceUtilInstance.GetString("D0029F0023")
				result.Add(New UnitProperties(1, id, master.CapacityCode.ToString(), 2, True))
				'消費電力/運転電流
				id = _resourceUtilInstance.GetString("D0001F0339")
				' Power consumption and running current are shown here as the raw record strings;
				' the child rows below add units.
				result.Add(New UnitProperties(0, id, String.Format("{0} / {1}", fid.PowerConsumption, fid.RunningCurrent), 1, True))
				'電源
				id = _resourceUtilInstance.GetString("D0001F0340")
				Dim powerValue As String = ""
				' A non-empty power supply in the fixed record wins; otherwise the caption of the
				' first outdoor unit that has a Shape is used, and with no such unit the value
				' stays empty.
				If fid.PowerSupply IsNot Nothing AndAlso fid.PowerSupply <> "" Then
					powerValue = fid.PowerSupply
				Else
					Dim oc = activeSystem.OutdoorUnits.Where(Function(item) item.Shape IsNot Nothing)
					If oc.Any Then
						powerValue = oc.First.Master.ErectricalCaptionIU
					End If
				End If
				result.Add(New UnitProperties(1, id, powerValue, 0, True))
				'運転電流
				Dim strRunningCurrent = fid.RunningCurrent
				' The ampere unit is appended directly, with no space, and only to a non-empty
				' value, so a missing current shows as an empty cell instead of a lone unit.
				If strRunningCurrent.Length > 0 Then
					strRunningCurrent = strRunningCurrent & _ampereUnit
				End If
				id = _resourceUtilInstance.GetString("D0001F0421")
				result.Add(New UnitProperties(1, id, strRunningCurrent, 0, True))
				'消費電力
				Dim strPowerConsumption = fid.PowerConsumption
				' Same rule as the current above: the kW text is added only when a consumption
				' value exists.
				If strPowerConsumption.Length > 0 Then
					strPowerConsumption = strPowerConsumption & _fixedUnitkW
				End If
				id = _resourceUtilInstance.GetString("D0001F0422")
				result.Add(New UnitProperties(1, id, strPowerConsumption, 0, True))
				'起動電流
				id = _resourceUtilInstance.GetString("D0001F0350")
				result.Add(New UnitProperties(1, id, fid.StartingCurrent, 2, True))
				'棚板
				Dim shelfBoard As String = String.Empty
				' Every option of the unit's master is listed, joined with " / ". The text is
				' empty when there is none.
				Dim f2 = FixedDatas.IndoorUnit_Options.Where(
									Function(item) master.Options.ContainsKey(item.Key) _
									)
				If f2.Any Then
					shelfBoard = String.Join(" / ", f2.Select(Function(item) item.ModelNumber))
				End If
				id = _resourceUtilInstance.GetString("D0001F0424")
				' The appearance heading row is added here, after the shelf text was computed
				' above, so its children (main unit, shelf, panel color) follow it.
				result.Add(New UnitProperties(0, id, fid.Appearance, 1, True))
				'●室内機	'外観
				id = _resourceUtilInstance.GetString("D0001F0425")
				result.Add(New UnitProperties(1, id, fid.AppearanceMainUnit, 0, True))
				'●室内機	'棚板
				id = _resourceUtilInstance.GetString("D0001F0426")
				result.Add(New UnitProperties(1, id, shelfBoard, 0, True))
				'天井パネル色
				id = _resourceUtilInstance.GetString("D0001F0427")
				result.Add(New UnitProperties(1, id, fid.CeilingPanelColor, 2, True))
				'●室内機	'外観
				'取扱説明書P95
				Dim hmValue = Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, fid.Height), 1)
				' Dimensions are converted as Diameter quantities and rounded to one decimal
				' before being turned into text.
				Dim heightValue As String = getNumericValueText(hmValue)

				Dim widthValue As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, fid.Width), 1))

				Dim depthValue As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, fid.Depth), 1))

				' Body size reads height / width / depth, e.g. "300 / 840 / 840".
				Dim sizeText As String = String.Format("{0} / {1} / {2}", heightValue, widthValue, depthValue)

				Dim cpValue = _unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, fid.CeilingPanelHeight)
				Dim cpte As String = getNumericValueText(Math.Round(cpValue, 1))
				Dim cpValue2 = _unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, fid.CeilingPanelWitdh)
				Dim cpti As String = getNumericValueText(Math.Round(cpValue2, 1))
				Dim cpValue3 = _unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, fid.CeilingPanelDepth)
				Dim cpts As String = getNumericValueText(Math.Round(cpValue3, 1))
				Dim cpte2 As String = String.Format("{0} / {1} / {2}", cpte, cpti, cpts)
				' Panel sizes are appended after ", " only if at least one of the three panel
				' texts is non-empty, e.g. "300 / 840 / 840, 35 / 950 / 950".
				If cpte.Length > 0 OrElse cpti.Length > 0 OrElse cpts.Length > 0 Then
					sizeText = sizeText & ", " & cpte2
				End If
				'高さ/幅/奥行
				id = _resourceUtilInstance.GetString("D0001F0428")
				result.Add(New UnitProperties(0, id, sizeText, 1, True))
				'高さ
				id = _resourceUtilInstance.GetString("D0001F0354")
				' Child rows repeat each dimension with the diameter unit through
				' getCombineValueAndUnitText, using the same rounded texts as the heading row.
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(heightValue, _diameterUnit), 0, True))
				'幅
				id = _resourceUtilInstance.GetString("D0001F0353")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(widthValue, _diameterUnit), 0, True))
				'奥行
				id = _resourceUtilInstance.GetString("D0001F0352")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(depthValue, _diameterUnit), 0, True))
				'天井パネル高さ
				id = _resourceUtilInstance.GetString("D0001F0432")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(cpte, _diameterUnit), 0, True))
				'天井パネル幅
				id = _resourceUtilInstance.GetString("D0001F0433")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(cpti, _diameterUnit), 0, True))
				'天井パネル奥行
				id = _resourceUtilInstance.GetString("D0001F0434")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(cpts, _diameterUnit), 2, True))
				'●室内機	'外観
				'取扱説明書P95
				Dim twhm = Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Weight, fid.TotalWeightMainUnit), 1)
				Dim tw As String = getNumericValueText(twhm)
				Dim tpwhm = Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Weight, fid.CeilingPanelWeight), 1)
				Dim tpw As String = getNumericValueText(tpwhm)
				'重量/パネル重量
				id = _resourceUtilInstance.GetString("D0001F0435")
				result.Add(New UnitProperties(0, id, String.Format("{0} / {1}", tw, tpw), 1, True))
				'本体
				id = _resourceUtilInstance.GetString("D0001F0425")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(tw, _weightUnit), 0, True))
				'パネル
				id = _resourceUtilInstance.GetString("D0001F0437")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(tpw, _weightUnit), 2, True))
				'熱交換器
				id = _resourceUtilInstance.GetString("D0001F0368")
				result.Add(New UnitProperties(0, id, fid.HeatExchanger, 0, True))
				'遮音・保温材
				id = _resourceUtilInstance.GetString("D0001F0439")
				result.Add(New UnitProperties(0, id, fid.SoundproofHeatInsulatingMaterial, 0, True))
				'風量
				Dim tahs = _unitSetting.BaseUnitToUnit(PhysicalUnitType.AirFlow, fid.AirflowHigh)
				Dim textAirflowHigh As String = getNumericValueText(Math.Round(tahs, 0))

				Dim tams = _unitSetting.BaseUnitToUnit(PhysicalUnitType.AirFlow, fid.AirflowMediumPlus)
				Dim textAirflowMediumPlus As String = getNumericValueText(Math.Round(tams, 0))

				Dim tam = _unitSetting.BaseUnitToUnit(PhysicalUnitType.AirFlow, fid.AirflowMedium)
				Dim textAirflowMedium As String = getNumericValueText(Math.Round(tam, 0))

				Dim talps = _unitSetting.BaseUnitToUnit(PhysicalUnitType.AirFlow, fid.AirflowLowPlus)
				Dim textAirflowLowPlus As String = getNumericValueText(Math.Round(talps, 0))
				Dim tal = _unitSetting.BaseUnitToUnit(PhysicalUnitType.AirFlow, fid.AirflowLow)
				Dim textAirflowLow As String = getNumericValueText(Math.Round(tal, 0))
				' Heading value lists the five speeds from high to low and then the motor output
				' after a comma, e.g. "16 / 15 / 14 / 12 / 10, 45".
				Dim ats As String = String.Format("{0} / {1} / {2} / {3} / {4}, {5}", textAirflowHigh, textAirflowMediumPlus, textAirflowMedium, textAirflowLowPlus, textAirflowLow, fid.MotorOutputW)

				'風量 / (強速 / 中速 / 弱速)(W), (ファンの型番)
				id = _resourceUtilInstance.GetString("D0001F0440")
				result.Add(New UnitProperties(0, id, ats, 1, True))
				'ファンの型番
				If Not String.IsNullOrEmpty(fid.FanType) Then
					id = _resourceUtilInstance.GetString("D0001F0441")
					result.Add(New UnitProperties(1, id, fid.FanType, 0, True))
				End If
				'強
				id = _resourceUtilInstance.GetString("D0001F0442")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(textAirflowHigh, _AirFlowUnit), 0, True))
				'中強
				id = _resourceUtilInstance.GetString("D0001F0551")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(textAirflowMediumPlus, _AirFlowUnit), 0, True))
				'中
				id = _resourceUtilInstance.GetString("D0001F0443")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(textAirflowMedium, _AirFlowUnit), 0, True))
				'弱強
				id = _resourceUtilInstance.GetString("D0001F0552")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(textAirflowLowPlus, _AirFlowUnit), 0, True))
				'弱
				id = _resourceUtilInstance.GetString("D0001F0444")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(textAirflowLow, _AirFlowUnit), 0, True))
				'モータ出力(W)
				id = _resourceUtilInstance.GetString("D0001F0445")
				result.Add(New UnitProperties(1, id, fid.MotorOutputW, 0, True))
				'外部静圧(出荷設定)
				id = _resourceUtilInstance.GetString("D0001F0446")
				result.Add(New UnitProperties(1, id, fid.ExternalStaticPressureFactoryPa, 0, True))
				'外部静圧
				id = _resourceUtilInstance.GetString("D0001F0447")
				result.Add(New UnitProperties(1, id, fid.ExternalStaticPressurePa, 0, True))
				'風量空気清浄機
				id = _resourceUtilInstance.GetString("D0001F0448")
				result.Add(New UnitProperties(1, id, fid.AirFlowLimit, 2, True))
				'エアフィルター
				id = _resourceUtilInstance.GetString("D0001F0449")
				result.Add(New UnitProperties(0, id, fid.AirFilter, 0, True))
				'リモコン
				id = _resourceUtilInstance.GetString("D0001F0450")
				result.Add(New UnitProperties(0, id, fid.Controller, 0, True))
				'DXキットコントローラー 漏電ブレーカー容量
				Dim controllerType As String = Nothing
				Dim valveType As String = Nothing

				' DX kit rows appear only when a DX kit detail exists for the master key.
				Dim dCon = FixedDatas.DXKit_Details.GetItem(iu.Master(False).Key)
				If dCon IsNot Nothing Then
					' Identical controllers are counted with a dictionary keyed by
					' FixedDXKit_Detail, using that type's equality, so each distinct item appears
					' once with its count.
					Dim dict As New Dictionary(Of FixedDXKit_Detail, Integer)
					Dim ctl As New ArrayList
					For Each its In dCon.Controllers
						If dict.ContainsKey(its) Then
							dict.Item(its) += 1
						Else
							dict.Add(its, 1)
						End If
					Next
					For Each kc In dict
						controllerType = kc.Key.TypeName
						' Each distinct item becomes "model / count"; controllers A, A, B give "A
						' / 2, B / 1" once joined below.
						ctl.Add(String.Format("{0} / {1}", kc.Key.ModelName, kc.Value.ToString()))
					Next
					' The label is the TypeName of the last item in the dictionary loop; with no
					' controllers the label is Nothing and the value is empty.
					result.Add(New UnitProperties(0, controllerType, String.Join(", ", ctl.ToArray), 1, True))
					'電磁膨張弁	DXキット	64E-E2
					dict.Clear()
					ctl.Clear()
					For Each its In dCon.Valves
						If dict.ContainsKey(its) Then
							dict.Item(its) += 1
						Else
							dict.Add(its, 1)
						End If
					Next
					For Each kc In dict
						valveType = kc.Key.TypeName
						ctl.Add(String.Format("{0} / {1}", kc.Key.ModelName, kc.Value.ToString()))
					Next
					' Valve row is built the same way as the controller row, labelled with the
					' last valve's TypeName.
					result.Add(New UnitProperties(0, valveType, String.Join(", ", ctl.ToArray), 1, True))
				End If

				'ヘッダーに表示する空調機名接続チューブ径（液管）
				Dim headerGaz As Decimal = 0
				Dim headerLiquid As Decimal = 0
				'連結チューブがある場合
				Dim ct As Tube = iu.GetConnectTube()
				If ct IsNot Nothing Then
					headerGaz = ct.BasePipes.Gaz
					headerLiquid = ct.BasePipes.Liquid
				End If
				Dim gs As String = FixedDatas.GetPipeDiameterText(iu.Document, headerGaz, True)
				Dim ls As String = FixedDatas.GetPipeDiameterText(iu.Document, headerLiquid, True)

				Dim td_Frome As String = fid.DrainDiameter

				'ヘッダー用配管接続口径（液/ドレン）
				id = _resourceUtilInstance.GetString("D0044F0029")
				' Heading row lists gas / liquid / drain; the drain value is the raw record text,
				' and its child row below also has no unit.
				result.Add(New UnitProperties(0, id, String.Format("{0} / {1} / {2}", gs, ls, td_Frome), 1, True))
				'ヘッダー用配管接続口径
				id = _resourceUtilInstance.GetString("D0001F0376")
				result.Add(New UnitProperties(1, id, String.Format("{0} {1}", gs, _diameterUnit), 0, True))

				id = _resourceUtilInstance.GetString("D0001F0380")
				result.Add(New UnitProperties(1, id, String.Format("{0} {1}", ls, _diameterUnit), 0, True))

				id = _resourceUtilInstance.GetString("D0001F0453")
				result.Add(New UnitProperties(1, id, fid.DrainDiameter, 0, True))

				'ドレンリフト
				Dim drainLiftHm = _unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, fid.DrainLift)
				' Drain lift is converted as a Diameter quantity and rounded to one decimal.
				Dim drainLift = getNumericValueText(Math.Round(drainLiftHm, 1))
				id = _resourceUtilInstance.GetString("D0001F0454")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(drainLift, _diameterUnit), 2, True))
				'騒音
				id = _resourceUtilInstance.GetString("D0050F0015")
				' Noise heading row with an empty value; fourth argument 0, so the rows below it
				' start their own groups.
				result.Add(New UnitProperties(0, id, String.Empty, 0, True))
				'騒音 (強速 / 中速 / 弱速)(W)
				Dim soundPressyre1 As String = master.SoundPressyre

				Dim soundPressyre2 As String = fid.PressureMediumPlus
				Dim soundPressyre3 As String = fid.PressureMedium

				Dim soundPressyre4 As String = fid.PressureLowPlus
				Dim soundPressyre5 As String = fid.PressureLow
				Dim sPs As String = String.Format("{0} / {1} / {2} / {3} / {4}", soundPressyre1, soundPressyre2, soundPressyre3, soundPressyre4, soundPressyre5)
				id = _resourceUtilInstance.GetString("D0001F0455")
				result.Add(New UnitProperties(0, id, sPs, 1, True))
				'強
				id = _resourceUtilInstance.GetString("D0036F0005")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(soundPressyre1, _decibelUnit), 0, True))
				'中強
				id = _resourceUtilInstance.GetString("D0005F0079")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(soundPressyre2, _decibelUnit), 0, True))
				'中
				id = _resourceUtilInstance.GetString("D0036F0006")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(soundPressyre3, _decibelUnit), 0, True))
				'弱強
				id = _resourceUtilInstance.GetString("D0005F0081")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(soundPressyre4, _decibelUnit), 0, True))
				'弱
				id = _resourceUtilInstance.GetString("D0036F0007")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(soundPressyre5, _decibelUnit), 2, True))
				'音響パワーレベル
				soundPressyre1 = master.SoundPower
				soundPressyre2 = fid.PowerMediumPlus
				soundPressyre3 = fid.PowerMedium
				soundPressyre4 = fid.PowerLowPlus
				soundPressyre5 = fid.PowerLow
				id = _resourceUtilInstance.GetString("D0001F0456")
				sPs = String.Format("{0} / {1} / {2} / {3} / {4}", soundPressyre1, soundPressyre2, soundPressyre3, soundPressyre4, soundPressyre5)
				result.Add(New UnitProperties(0, id, sPs, 1, True))
				'強
				id = _resourceUtilInstance.GetString("D0036F0005")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(soundPressyre1, _decibelUnit), 0, True))
				'中強
				id = _resourceUtilInstance.GetString("D0005F0079")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(soundPressyre2, _decibelUnit), 0, True))
				'中
				id = _resourceUtilInstance.GetString("D0036F0006")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(soundPressyre3, _decibelUnit), 0, True))
				'弱強
				id = _resourceUtilInstance.GetString("D0005F0081")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(soundPressyre4, _decibelUnit), 0, True))
				'弱
				id = _resourceUtilInstance.GetString("D0036F0007")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(soundPressyre5, _decibelUnit), 2, True))

				'室内機	'系列
				id = _resourceUtilInstance.GetString("D0001F0415")
				result.Add(New UnitProperties(0, id, fid.Series, 0, True))
				'使用範囲	'使用制限 CR対応 13.1.25
				id = _resourceUtilInstance.GetString("D0001F0408")
				' With no limits text, a single "/" row is added and no child rows follow.
				If String.IsNullOrEmpty(fid.Limits) Then
					result.Add(New UnitProperties(0, id, "/", 0, True))
				Else
					result.Add(New UnitProperties(0, id, fid.Limits, 1, True))
					' Each limit child row is added only when its text is non-empty, so the group
					' may hold from zero to six children.
					If Not String.IsNullOrEmpty(fid.MinCapacityRatio) Then 'Ⅰ.機種系列に共通した最小能力比率  13.1.26
						id = _resourceUtilInstance.GetString("D0001F0410")
						result.Add(New UnitProperties(1, id, fid.MinCapacityRatio, 0, True))
					End If
					If Not String.IsNullOrEmpty(fid.MaxCapacityRatio) Then 'Ⅰ.機種系列に共通した最大能力比率  13.1.26
						id = _resourceUtilInstance.GetString("D0001F0412")
						result.Add(New UnitProperties(1, id, fid.MaxCapacityRatio, 0, True))
					End If
					If Not String.IsNullOrEmpty(fid.MaxThisTypeCount) Then 'Ⅱ－１．1室当りの最大台数  13.2.1
						id = _resourceUtilInstance.GetString("D0001F0459")
						result.Add(New UnitProperties(1, id, fid.MaxThisTypeCount, 0, True))
					End If
					If Not String.IsNullOrEmpty(fid.MaxPercentOutdoor) Then 'Ⅲ．1室当りの最大台数の時の室外機の最大能力比率  13.2.1
						id = _resourceUtilInstance.GetString("D0001F0471")
						result.Add(New UnitProperties(1, id, fid.MaxPercentOutdoor, 0, True))
					End If
					If Not String.IsNullOrEmpty(fid.MinPercentOtherIndoor) Then 'Ⅴ－２．同一系統に3台以上接続する場合の室内機の最小能力比率  13.2.1
						id = _resourceUtilInstance.GetString("D0001F0472")
						result.Add(New UnitProperties(1, id, fid.MinPercentOtherIndoor, 0, True))
					End If
					If Not String.IsNullOrEmpty(fid.MaxHeightDifThisType) Then 'Ⅳ－３－２．同一系統の場合の室内機間の最大高低差  13.2.1
						id = _resourceUtilInstance.GetString("D0001F0462")
						result.Add(New UnitProperties(1, id, fid.MaxHeightDifThisType, 0, True))
					End If

					'Ⅵ．使用制限の最後
					result.Last.SetNodeEnd(True)
				End If

				'ホットウォーター温水モジュールかどうか
				If iu.IsHotWaterModule Then
					'使用温水
					id = _resourceUtilInstance.GetString("D0001F0463")
					result.Add(New UnitProperties(0, id, fid.HotWater, 1, True))
					'温水流量
					id = _resourceUtilInstance.GetString("D0001F0464")
					result.Add(New UnitProperties(1, id, fid.HotWaterFlowRate, 0, True))
					'温水フィルタ
					id = _resourceUtilInstance.GetString("D0001F0465")
					result.Add(New UnitProperties(1, id, fid.HotWaterFilter, 0, True))
					'温水配管入口
					id = _resourceUtilInstance.GetString("D0001F0466")
					result.Add(New UnitProperties(1, id, fid.HotWaterPIpeInlet, 0, True))
					'温水配管出口
					id = _resourceUtilInstance.GetString("D0001F0467")
					result.Add(New UnitProperties(1, id, fid.HotWaterPIpeOutlet, 2, True))
				End If
			Else
				' Simple mode shows only the high airflow, rounded to a whole number, as a row
				' with first argument 1 and no heading row.
				Dim taws = _unitSetting.BaseUnitToUnit(PhysicalUnitType.AirFlow, fid.AirflowHigh)
				Dim textAirflowHigh As String = getNumericValueText(Math.Round(taws, 0))
				id = _resourceUtilInstance.GetString("D0001F0442")
				result.Add(New UnitProperties(1, id, getCombineValueAndUnitText(textAirflowHigh, _AirFlowUnit), 0, True))
			End If

			Return result
		End Function

		''' <summary>
		''' 第一種全熱交換機/空調換気共用機器(集中集合タイプ)集中の場合を取得
		''' </summary>
		Public Function GetDataSource(ByVal vn As Ventilator, activeSystem As TubingSystem) As List(Of UnitProperties)
			Dim result As New List(Of UnitProperties)()

			' Ventilators show only model name and equipment type, yet the unit-text fields are
			' still reset from this document, which affects any later formatting that reads them.
			_unitSetting = activeSystem.Document.UnitSetting

			'テキスト配列単位.
			_temperatureUnit = _unitSetting.GetUnitText(PhysicalUnitType.Temperature, False)
			_lengthUnit = _unitSetting.GetUnitText(PhysicalUnitType.Length, False)
			_diameterUnit = _unitSetting.GetUnitText(PhysicalUnitType.Diameter, False)
			_capacityUnit = _unitSetting.GetUnitText(PhysicalUnitType.Capacity, False)
			_weightUnit = _unitSetting.GetUnitText(PhysicalUnitType.Weight, False)
			_AirFlowUnit = _unitSetting.GetUnitText(PhysicalUnitType.AirFlow, False)
			Dim id As String = String.Empty
			Dim datavn As FixedVentilator = vn.Master
			'型番
			id = _resourceUtilInstance.GetString("D0001F0332")
			' Both values come from the ventilator master; the type label uses a different
			' resource key than the indoor-unit type row.
			result.Add(New UnitProperties(0, id, datavn.ModelName, 0, True))
			'機器の種類
			id = _resourceUtilInstance.GetString("D0044F0005")
			result.Add(New UnitProperties(0, id, datavn.Division.TypeName, 0, True))

			Return result
		End Function

		''' <summary>
		''' ERVキットの表示を取得（詳細リスト）
		''' </summary>
		Public Function GetDataSource(ByVal ek As ERVKit, activeSystem As TubingSystem) As List(Of UnitProperties)
			Dim result As New List(Of UnitProperties)()

			' Only the airflow and kW texts are reset here; other unit-text fields keep whatever
			' the previous call left in them.
			_unitSetting = activeSystem.Document.UnitSetting

			'テキスト配列単位.
			_AirFlowUnit = _unitSetting.GetUnitText(PhysicalUnitType.AirFlow, False)
			_fixedUnitkW = _resourceUtilInstance.GetString("D0019F0040")


			Dim id As String = String.Empty
			Dim dataek As FixedERVKit = ek.Master
			'型番
			id = _resourceUtilInstance.GetString("D0001F0332")
			result.Add(New UnitProperties(0, id, dataek.ModelName, 0, True))
			'機器の種類
			id = _resourceUtilInstance.GetString("D0044F0005")
			result.Add(New UnitProperties(0, id, dataek.Division.TypeName, 0, True))
			'標準換気量
			id = _resourceUtilInstance.GetString("D0001F0367")
			' Air volume is converted from the base airflow unit into text by UnitSetting, then
			' the airflow unit is appended after a space.
			Dim textAirVolume As String = _unitSetting.BaseUnitToUnitText(PhysicalUnitType.AirFlow, ek.AirVolume, False, False)
			result.Add(New UnitProperties(0, id, String.Format("{0} {1}", textAirVolume, _AirFlowUnit), 0, True))
			'暖房能力
			If ek.HeaterConnectable Then
				id = _resourceUtilInstance.GetString("D0001F0475")
				Dim heatingCapacity = getNumericValueText(ek.HeaterCapacity)
				result.Add(New UnitProperties(0, id, getCombineValueAndUnitText(heatingCapacity, _fixedUnitkW), 0, True))
			End If
			Return result
		End Function

	End Class

End Class
