' Builds the ordered list of UnitProperties rows that fills the input dialog for a
' free-combination outdoor unit specification, using one tubing system, its outdoor units and the
' fixed master data. GetDataSourceFreeCombi first caches unit captions in class fields from the
' document's unit setting and from resource strings. It then collects one
' FixedOutdoorUnitProperty2 row per outdoor unit that has a master, and reads limit values from
' the system's error-check results. Rows are appended section by section in a fixed order, with
' multi-unit values summed, averaged, joined or taken from the first unit. A missing system,
' system master, unit list, property row or check result gives back an empty list.
Imports VALVIRIO.Base.Utility.Convert
Imports VALVIRIO.Base.Utility.FileControl
Imports VALVIRIO.Base.Utility.File
Imports VALVIRIO.Base.Utility.String
Imports VALVIRIO.Base.Utility.Xml
Imports Belnedex.DataTypes.DrawingObjects
Imports TCModel.MultiLanguage

''' <summary>
''' OutdoorUnitAttributeDrawingの入力ダイアログ用のデータを作成します
''' </summary>
Partial Public Class UnitPropertiesCreator

    ''' <summary>
    ''' DataSource作成クラス
    ''' </summary>
    Partial Private Class DataSourceCreator
        ''' <summary>
        ''' フリーコンビ室外仕様書用データソース作成
        ''' </summary>
        ''' <param name="odu">対象室外機</param>
        ''' <param name="actTS">対象系統</param>
        Public Function GetDataSourceFreeCombi(odu As OutdoorUnit, actTS As TubingSystem) As List(Of UnitProperties)
            ' Unit captions are cached in fields before the later early returns, so they are set
            ' even when an empty list comes back.
            Dim list As New List(Of UnitProperties)
            ' Sp is never reassigned, so every row given Sp is written with an empty value.
            Dim Sp As String = String.Empty
            If actTS Is Nothing Then Return list
            ' The five captions below come from the document's unit setting, so they follow the
            ' user's chosen units; they are cached in fields so shared helpers can append them to
            ' values.
            _unitSetting = actTS.Document.UnitSetting
            _temperatureUnit = _unitSetting.GetUnitText(PhysicalUnitType.Temperature, False)
            _lengthUnit = _unitSetting.GetUnitText(PhysicalUnitType.Length, False)
            _diameterUnit = _unitSetting.GetUnitText(PhysicalUnitType.Diameter, False)
            _capacityUnit = _unitSetting.GetUnitText(PhysicalUnitType.Capacity, False)
            _weightUnit = _unitSetting.GetUnitText(PhysicalUnitType.Weight, False)
            _AirFlowUnit = _unitSetting.GetUnitText(PhysicalUnitType.AirFlow, False)
            ' These four captions are read from resources, not the unit setting, so they stay the
            ' same whatever units the document uses.
            _horsepowerUnit = _resourceUtilInstance.GetString("D0014F0033")
            _fixedUnitPa = _resourceUtilInstance.GetString("D0005F0141")
            _ampereUnit = _resourceUtilInstance.GetString("D0037F0009")
            _fixedUnitkW = _resourceUtilInstance.GetString("D0019F0040")
            If actTS Is Nothing Then Return list
            ' The system-level master supplies the capacity, electrical, limit and refrigerant
            ' figures used later. The per-unit masters found in the loop below only feed the
            ' first-unit values and the summed or joined values.
            Dim _SystemOuMaster As FixedOutdoorUnit = actTS.GetSystemOuMaster()
            If _SystemOuMaster Is Nothing Then Return list
            Dim _FirstOuMasterRowUp As FixedOutdoorUnit = Nothing
            Dim _FirstOutdoorUnitProperties As FixedOutdoorUnitProperty2 = Nothing
            Dim _OutdoorUnitPropertiesList As New List(Of FixedOutdoorUnitProperty2)

            Dim OUS = actTS.OutdoorUnits
            If OUS Is Nothing Then Return list

            ' A unit without a Master is skipped completely: it adds no property row and is left
            ' out of the unit count, the sums and the model-number rows.
            For i As Integer = 0 To OUS.Count - 1
                Dim _ActOdu As OutdoorUnit = Nothing
                _ActOdu = OUS.ItemAt(i)
                If _ActOdu.Master Is Nothing Then Continue For
                Dim _MasterRowUp = _ActOdu.Master
                Dim _ActOutdoorUnitProperties As FixedOutdoorUnitProperty2 = FixedDatas.OutdoorUnitProperties2.Where(
                    Function(p) p.OutdoorUnitKey = _MasterRowUp.Key).FirstOrDefault
                ' A unit whose key has no fixed property row still gets an empty
                ' placeholder row. That way it is still counted, and its model and electrical
                ' fields read as blank or zero instead of throwing.
                If _ActOutdoorUnitProperties Is Nothing Then _ActOutdoorUnitProperties = New FixedOutdoorUnitProperty2(New FixedOutdoorUnitProperties2(New List(Of DataSet)), 1)
                ' Rows stay in the order of OUS, so unit numbering, sums and the '+'-joined texts
                ' all follow the system's unit order.
                _OutdoorUnitPropertiesList.Add(_ActOutdoorUnitProperties)
                ' Only the first unit with a master is kept here; every single-value field read
                ' later through _FirstOutdoorUnitProperties (region, type, colour, neutral,
                ' starting current and so on) comes from this unit alone.
                If _FirstOuMasterRowUp Is Nothing Then
                    _FirstOuMasterRowUp = _MasterRowUp
                    _FirstOutdoorUnitProperties = _ActOutdoorUnitProperties
                End If
            Next
            ' Past this check the list has at least one row, so _FirstOutdoorUnitProperties is set
            ' and the Average calls below are not run on an empty sequence, which would throw.
            If _OutdoorUnitPropertiesList.Count = 0 Then Return list

            ' This row belongs to the system master, not to any single unit. Only the four
            ' connection captions near the end read it, and a placeholder stands in when the key
            ' is missing.
            Dim SystemOUM = FixedDatas.OutdoorUnitProperties2.Where(
                   Function(p) p.OutdoorUnitKey = _SystemOuMaster.Key).FirstOrDefault
            If SystemOUM Is Nothing Then SystemOUM = New FixedOutdoorUnitProperty2(New FixedOutdoorUnitProperties2(New List(Of DataSet)), 1)

            'システムチェックを行っているdocumentでないと情報が取れないため
            If actTS.ErrorCheckClass Is Nothing Then Return list
            If actTS.ErrorCheckClass.Results Is Nothing Then Return list
            ' outputTable is the source for the two limit lengths read right below; later limits
            ' go through getUnitPropetiesLimitValue instead.
            Dim outputTable As SystemCheckList = actTS.ErrorCheckClass.Results()
            Dim AntiCorrosion As String = String.Empty
            ' The corrosion text uses the odu argument's setting, while the per-unit model loop
            ' below switches on actTS.AntiCorrosion, so the two can differ if odu and the system
            ' disagree.
            AntiCorrosion = _SystemOuMaster.AntiCorrosion(odu.AntiCorrosion)
            AddUnitProperty(True, list, 0, "D0001F0332", AntiCorrosion, 0, True)
            AddUnitProperty(True, list, 0, "D0050F0009", _resourceUtilInstance.GetString("D0001F0221"), 0, True)

            Dim StrLargerThanOrEqualToForOu As String = "0"
            Dim CheckItem As New SystemCheckList.CheckItem
            ' GetItemByItemKey reports success and fills CheckItem; when item 1019 is absent the
            ' row shows "0" followed by the length unit.
            If outputTable.GetItemByItemKey(1019, CheckItem) Then
                StrLargerThanOrEqualToForOu = _unitSetting.BaseUnitToUnitText(PhysicalUnitType.Length, CheckItem.Value, False, False)
            End If
            AddUnitProperty(True, list, 0, "D0029F0004", $"{StrLargerThanOrEqualToForOu} {_lengthUnit}", 0, True)

            Dim StrForIb As String = "0"
            Dim CheckItemForIb As New SystemCheckList.CheckItem
            ' OrElse stops at the first hit: item 1036 wins when present, and 1085 is only looked
            ' up when 1036 is absent. If neither is present the text stays "0".
            If outputTable.GetItemByItemKey(1036, CheckItemForIb) OrElse outputTable.GetItemByItemKey(1085, CheckItemForIb) Then
                StrForIb = _unitSetting.BaseUnitToUnitText(PhysicalUnitType.Length, CheckItemForIb.Value, False, False)
            End If
            AddUnitProperty(True, list, 0, "D0020F0076", $"{StrForIb} {_lengthUnit}", 0, True)

            AddUnitProperty(True, list, 0, "D0033F0017", _SystemOuMaster.CapacityCode.ToString, 0, True)

            AddUnitProperty(True, list, 0, "D0001F0333", _FirstOutdoorUnitProperties.RegionCode, 0, True)


            Dim _OISc As String = _SystemOuMaster.CapacityCode.ToString
            ' Capacities are converted from base units to the display unit and rounded to 2
            ' decimals before formatting, so the combined row and its child rows show the same
            ' figures.
            Dim _OICC As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Capacity, _SystemOuMaster.CoolCapacity), 2))
            Dim _OIHC As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Capacity, _SystemOuMaster.HeatCapacity(actTS.UseHeatMax)), 2))

            ' This heading row passes 1 and its last child row passes 2; most later groups repeat
            ' this pattern with level-0 headings and level-1 children.
            AddUnitProperty(True, list, 0, "D0001F0334", $"{_OISc} / {_OICC} / {_OIHC}", 1, True)
            AddUnitProperty(True, list, 1, "D0001F0335", _OISc, 0, True)
            AddUnitProperty(True, list, 1, "D0019F0039", getCombineValueAndUnitText(_OICC, _capacityUnit), 0, True)

            AddUnitProperty(True, list, 1, "D0019F0041", getCombineValueAndUnitText(_OIHC, _capacityUnit), 0, True)

            AddUnitProperty(True, list, 1, "D0029F0023", _OISc, 2, True)
            AddUnitProperty(True, list, 0, "D0033F0023", _FirstOutdoorUnitProperties.UnitType, 0, True)

            ' The count includes units whose property row is a placeholder, as long as they had a
            ' master.
            AddUnitProperty(True, list, 0, "D0045F0021", $"{_OutdoorUnitPropertiesList.Count.ToString} Units", 1, True)


            ' Mc numbers the units from 1 and fills the resource format string for each unit's
            ' heading row.
            Dim Mc As Integer = 1
            For Each Op In _OutdoorUnitPropertiesList
                Dim modelNoCooling As String = String.Empty
                Dim modelNoHeatPump As String = String.Empty
                Dim AntiModelNoCooling As String = String.Empty
                Dim AntiModelNoHeatPump As String = String.Empty
                ' Every unit uses the system-wide anticorrosion flag, so all units show either
                ' anticorrosion model numbers or plain ones, never a mix.
                Dim _AntiCorrosion As Boolean = actTS.AntiCorrosion
                modelNoCooling = Op.CoolingModelNo1
                modelNoHeatPump = Op.HeatPumpModelNo1
                AntiModelNoCooling = Op.AntiCorrosionCoolingModelNo1
                AntiModelNoHeatPump = Op.AntiCorrosionHeatPumpModelNo1
                ' This overload takes the already formatted caption instead of a resource key,
                ' because the caption carries the unit number.
                AddUnitProperty(list, 1, String.Format(_resourceUtilInstance.GetString("D0001F0336"), Mc), 1, True)
                If _AntiCorrosion Then
                    AddUnitProperty(False, list, 2, "D0001F0548", AntiModelNoCooling, 2, True)
                    AddUnitProperty(False, list, 2, "D0001F0547", AntiModelNoHeatPump, 2, True)
                Else
                    AddUnitProperty(False, list, 2, "D0001F0338", modelNoCooling, 2, True)
                    AddUnitProperty(False, list, 2, "D0001F0337", modelNoHeatPump, 2, True)
                End If

                Mc += 1
            Next

            Dim _Amp1 As String = String.Empty
            Dim _Amp2 As String = String.Empty
            Dim _Amp3 As String = String.Empty
            Dim _Pa1 As String = String.Empty
            Dim _Pa2 As String = String.Empty
            Dim _Pa3 As String = String.Empty
            Dim _HAmp2 As String = String.Empty
            Dim _HAmp3 As String = String.Empty
            ' Currents and power consumptions are summed over all units, while EER and COP are
            ' averaged; placeholder rows take part with whatever their empty data gives.
            Dim pct = New With {.sum_RCurCool = _OutdoorUnitPropertiesList.Sum(Function(row) row.RunningCurrentCoolingDecimal),
                                .sum_RCurHeat = _OutdoorUnitPropertiesList.Sum(Function(row) row.RunningCurrentHeatPumpDecimal),
                                .sum_PConCool = _OutdoorUnitPropertiesList.Sum(Function(row) row.PowerConsumptionCoolingDecimal),
                                .sum_PConHeat = _OutdoorUnitPropertiesList.Sum(Function(row) row.PowerConsumptionHeatPumpDecimal),
                                .avg_EER = _OutdoorUnitPropertiesList.Average(Function(row) row.EERDecimal),
                                .avg_Cop = _OutdoorUnitPropertiesList.Average(Function(row) row.COPDecimal)}
            Dim _OiCap As Decimal = 0
            Dim _OiHeat As Decimal = 0
            For Each Op In _OutdoorUnitPropertiesList
                Dim _OiUnit As FixedOutdoorUnit = FixedDatas.OutdoorUnits.Where(
               Function(p) p.Key = Op.OutdoorUnitKey).FirstOrDefault
                If _OiUnit IsNot Nothing Then
                    _OiCap = _OiCap + _OiUnit.CoolCapacity
                    _OiHeat = _OiHeat + _OiUnit.HeatCapacity(False)
                End If
            Next

            If pct IsNot Nothing Then
                _Amp1 = AdjDigitForCapacity(pct.sum_RCurCool, _ampereUnit)
                _Amp2 = AdjDigitForCapacity(pct.sum_RCurHeat, _ampereUnit)
                _Pa1 = AdjDigitForCapacity(pct.sum_PConCool, _fixedUnitkW)
                _Pa2 = AdjDigitForCapacity(pct.sum_PConHeat, _fixedUnitkW)
                ' The zero test avoids dividing by zero. With sum_PConCool = 10 and sum_RCurCool =
                ' 20 the value is 10 × 1000 / (380 × 20 × √3) = 10000 / 13163.6 ≈ 0.76; with zero
                ' current _HAmp2 stays empty.
                If pct.sum_RCurCool <> 0 Then
                    _HAmp2 = AdjDigitForCapacity(ConvertValue.Round((pct.sum_PConCool * 1000) / (380 * pct.sum_RCurCool * Math.Sqrt(3.0)), 2), String.Empty)
                End If
                If pct.sum_RCurHeat <> 0 Then
                    _HAmp3 = AdjDigitForCapacity(ConvertValue.Round((pct.sum_PConHeat * 1000) / (380 * pct.sum_RCurHeat * Math.Sqrt(3.0)), 2), String.Empty)
                End If

                Dim _c1 As Decimal = _SystemOuMaster.CoolCapacity
                Dim _h1 As String = _SystemOuMaster.HeatCapacity(actTS.UseHeatMax)
                ' The cooling ratio divides the system master's cooling capacity by the summed
                ' cooling power: for example, 28 / 8 gives "3.5". When the power sum is 0 the text
                ' stays empty.
                If pct.sum_PConCool <> 0 Then _Amp3 = ConvertValue.Round((_c1 / pct.sum_PConCool), 2)
                ' The heating counterpart uses the system master's heating capacity under
                ' actTS.UseHeatMax over the summed heating power, again left empty when that sum
                ' is 0.
                If pct.sum_PConHeat <> 0 Then _Pa3 = ConvertValue.Round((_h1 / pct.sum_PConHeat), 2)
            End If
            '定格
            Dim pco As String = _Pa1
            Dim phe As String = _Pa2
            ' Any "kW" substring is removed from both power texts, so the combined row reads like
            ' "8 / 9" while the child rows below keep the unit.
            Dim KW_C_H As String = $"{Trim(pco.Replace("kW", ""))} / {Trim(phe.Replace("kW", ""))}"

            AddUnitProperty(True, list, 0, "D0001F0339", KW_C_H, 1, True)

            AddUnitProperty(True, list, 1, "D0001F0340", _SystemOuMaster.ErectricalCaptionOU, 0, True)

            ' Only the 50 Hz and 60 Hz cycles add a frequency row; any other cycle value adds no
            ' row at all.
            Select Case actTS.Document.Properties.Cycle
                Case CycleKeys.Hz50
                    AddUnitProperty(True, list, 1, "D0019F0050", _resourceUtilInstance.GetString("D0005F0016"), 0, True)
                Case CycleKeys.Hz60
                    AddUnitProperty(True, list, 1, "D0019F0050", _resourceUtilInstance.GetString("D0005F0017"), 0, True)
            End Select

            ' Phase 1 shows 1; any other phase value is shown as 3.
            If _SystemOuMaster.Phase = 1 Then
                AddUnitProperty(True, list, 1, "D0019F0051", 1, 0, True)
            Else
                AddUnitProperty(True, list, 1, "D0019F0051", 3, 0, True)
            End If

            AddUnitProperty(True, list, 1, "D0001F0341", _FirstOutdoorUnitProperties.Neutral, 0, True)
            AddUnitProperty(True, list, 1, "D0001F0342", _Amp1, 0, True)
            AddUnitProperty(True, list, 1, "D0001F0343", _Amp2, 0, True)
            AddUnitProperty(True, list, 1, "D0001F0344", _Pa1, 0, True)
            AddUnitProperty(True, list, 1, "D0001F0345", _Pa2, 0, True)
            ' These two rows pass False as the first argument, unlike the rows around them.
            AddUnitProperty(False, list, 1, "D0001F0346", _HAmp2, 0, True)
            AddUnitProperty(False, list, 1, "D0001F0347", _HAmp3, 0, True)
            AddUnitProperty(True, list, 1, "D0001F0348", _Amp3, 0, True)
            AddUnitProperty(True, list, 1, "D0001F0349", _Pa3, 0, True)

            AddUnitProperty(True, list, 1, "D0001F0350", _FirstOutdoorUnitProperties.StartingCurrent, 2, True)

            ' This heading group is written with empty values; the same child keys are written
            ' again with real dimensions right after the dimension calculation.
            AddUnitProperty(True, list, 0, "D0001F0351", Sp, 1, True)
            AddUnitProperty(True, list, 1, "D0001F0352", Sp, 0, True)
            AddUnitProperty(True, list, 1, "D0001F0353", Sp, 0, True)
            AddUnitProperty(True, list, 1, "D0001F0354", Sp, 2, True)

            ' tag(9) 外形寸法（H）

            Dim _Wi1 As String = String.Empty
            Dim _Wi2 As String = String.Empty
            Dim _Wi3 As String = String.Empty
            Dim WW1 As Decimal = _OutdoorUnitPropertiesList.Sum(Function(row) row.UnitWidth)
            ' Widths are summed and 20 is added once per adjacent pair of units: widths 900, 900
            ' and 1200 give 3000 + 20 × 2 = 3040 in base units before conversion.
            WW1 = WW1 + (20 * (_OutdoorUnitPropertiesList.Count - 1))
            ' Depth and height come from the first unit only, while the width is the combined
            ' figure. The combined row reads depth / width / height, each rounded to 1 decimal in
            ' the diameter unit.
            _Wi1 = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, _FirstOutdoorUnitProperties.UnitDepth), 1))
            _Wi2 = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, WW1), 1))
            _Wi3 = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, _FirstOutdoorUnitProperties.UnitHeight), 1))
            AddUnitProperty(True, list, 0, "D0001F0355", $"{_Wi1} / {_Wi2} / {_Wi3}", 1, True)

            AddUnitProperty(True, list, 1, "D0001F0352", getCombineValueAndUnitText(_Wi1, _diameterUnit), 0, True)
            AddUnitProperty(True, list, 1, "D0001F0353", getCombineValueAndUnitText(_Wi2, _diameterUnit), 0, True)
            AddUnitProperty(True, list, 1, "D0001F0354", getCombineValueAndUnitText(_Wi3, _diameterUnit), 2, True)

            ' tag(8) 質量

            AddUnitProperty(True, list, 0, "D0001F0359", Sp, 1, True)
            AddUnitProperty(True, list, 1, "D0001F0360", Sp, 0, True)
            AddUnitProperty(True, list, 1, "D0045F0026", Sp, 2, True)


            Dim WeightUnit1 As String
            Dim WeightUnit2 As String

            ' The weight text is joined from each unit's WeightUnitHeatPump value with "+", and
            ' the second half of the combined row is always empty.
            WeightUnit1 = getConcatWords(_OutdoorUnitPropertiesList, "WeightUnitHeatPump", "+")
            WeightUnit2 = Sp
            AddUnitProperty(True, list, 0, "D0001F0361", $"{WeightUnit1} / {WeightUnit2}", 1, True)
            AddUnitProperty(True, list, 1, "D0001F0360", getCombineValueAndUnitText(WeightUnit1, _weightUnit), 0, True)
            AddUnitProperty(True, list, 1, "D0045F0026", Sp, 2, True)

            ' tag(5) 色
            AddUnitProperty(True, list, 0, "D0007F0006", _FirstOutdoorUnitProperties.Color, 0, True)

            ' tag(7) 圧縮機出力
            Dim _Compressor As String = getConcatWords(_OutdoorUnitPropertiesList, "CompressorMotorOutput", "+")
            ' The compressor output text is the per-unit values joined with "+", not a sum, and
            ' the same joined text gets the kW caption in the child row.
            AddUnitProperty(True, list, 0, "D0001F0363", _Compressor, 1, True)
            AddUnitProperty(True, list, 1, "D0033F0011", _FirstOutdoorUnitProperties.CompressorType, 0, True)
            AddUnitProperty(True, list, 1, "D0001F0364", getCombineValueAndUnitText(_Compressor, _fixedUnitkW), 2, True)

            ' tag(6) 送風機
            Dim Sanpu1 As String
            Dim Sanpu2 As String
            ' Fan output and air volume are joined per unit with "+" in the same way, so both
            ' follow the unit order of the list.
            Sanpu1 = getConcatWords(_OutdoorUnitPropertiesList, "FanMotorOutput", "+")
            Sanpu2 = getConcatWords(_OutdoorUnitPropertiesList, "AirVolume", "+")
            AddUnitProperty(True, list, 0, "D0001F0365", $"{Sanpu1} / {Sanpu2}", 1, True)
            AddUnitProperty(True, list, 1, "D0033F0011", _FirstOutdoorUnitProperties.FanType, 0, True)
            AddUnitProperty(True, list, 1, "D0001F0364", getCombineValueAndUnitText(Sanpu1, _fixedUnitkW), 0, True)
            AddUnitProperty(True, list, 1, "D0001F0367", getCombineValueAndUnitText(Sanpu2, _AirFlowUnit), 2, True)

            ' tag(12) 熱交換器
            AddUnitProperty(True, list, 0, "D0001F0368", _FirstOutdoorUnitProperties.HeatExchanger, 0, True)

            Dim _ReType1 As String
            Dim _ReType2 As String
            ' The refrigerant name is looked up by the system division's refrigerant type, and the
            ' initial charge is converted to the weight unit and rounded to 3 decimals.
            _ReType1 = FixedDatas.Region_ModelEnums(_SystemOuMaster.Division.RefrigerantType).SystemModelShort
            _ReType2 = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Weight, _SystemOuMaster.InitialRefrigerant), 3))
            AddUnitProperty(True, list, 0, "D0050F0015", $"{_ReType1} / {_ReType2}", 1, True)
            AddUnitProperty(True, list, 1, "D0033F0011", _ReType1, 0, True)
            AddUnitProperty(True, list, 1, "D0001F0369", getCombineValueAndUnitText(_ReType2, _weightUnit), 2, True)

            ' tag(2) 溶融スイッチ
            AddUnitProperty(True, list, 0, "D0001F0370", _FirstOutdoorUnitProperties.HighPressureSwitch, 0, True)

            Dim _MCA As String
            Dim _Mop As String
            ' MCA and MOCAP come from the system master, so they describe the whole system rather
            ' than any one unit.
            _MCA = _SystemOuMaster.MCA.ToString
            _Mop = _SystemOuMaster.MOCAP.ToString

            AddUnitProperty(True, list, 0, "D0001F0371", $"{_MCA} / {_Mop}", 1, True)
            AddUnitProperty(True, list, 1, "D0001F0372", $"{_MCA} {_ampereUnit}", 0, True)
            AddUnitProperty(True, list, 1, "D0001F0373", $"{_Mop} {_ampereUnit} ", 2, True)

            '3. 据付上の注意　tag(14), (15), (16), (17) は棚卸資産管理項目デフォルト設定ダイアログの「据付条件」の付加情報から設定する。

            'ダンパー室 , ダミーデータ 
            AddUnitProperty(True, list, 0, "D0017F0012", "", 1, True)


            ' The same resource format string builds both foundation captions, filled with a fixed
            ' altitude text each time.
            Dim _KName As String

            _KName = _resourceUtilInstance.GetString("D0001F0374")
            _KName = String.Format(_KName, "1000 m")

            ' These rows are added directly with an already formatted caption instead of going
            ' through AddUnitProperty with a key.
            list.Add(New UnitProperties(1, _KName, _FirstOutdoorUnitProperties.Upto1000m, 0, True))

            ' tag(2) 基礎 (海抜2000m未満)
            _KName = _resourceUtilInstance.GetString("D0001F0374")
            _KName = String.Format(_KName, "2000 m")
            list.Add(New UnitProperties(1, _KName, _FirstOutdoorUnitProperties.Upto2000m, 2, True))

            '5. 配管接続 tag(1) 室外機側 
            Dim _Pgas As String = String.Empty
            Dim _Pdis As String = String.Empty
            Dim _Pliq As String = String.Empty
            ' Without a main tube all three pipe texts stay empty. The discharge size is only read
            ' for a 3-way tube, so for other tube types the middle slot of the combined row is
            ' blank.
            If actTS.MainTube IsNot Nothing Then
                _Pgas = FixedDatas.GetPipeDiameterText(odu.Document, actTS.MainTube.GetPipeSize().Gaz, True)
                If actTS.MainTube.Type = TubeTypes._3Way Then
                    _Pdis = FixedDatas.GetPipeDiameterText(odu.Document, actTS.MainTube.GetPipeSize().Discharge, True)
                End If
                _Pliq = FixedDatas.GetPipeDiameterText(odu.Document, actTS.MainTube.GetPipeSize().Liquid, True)
            End If
            AddUnitProperty(True, list, 0, "D0044F0029", $"{_Pgas} / {_Pdis} / {_Pliq}", 1, True)

            AddUnitProperty(True, list, 1, "D0001F0375", SystemOUM.GasConnection, 0, True)
            ' The row text is the pipe text, a space, then whatever IsNotEmptyValue returns for
            ' it, so an empty pipe text still leaves the separating space.
            AddUnitProperty(True, list, 1, "D0001F0376", $"{_Pgas} {IsNotEmptyValue(_Pgas, _diameterUnit, "")}", 0, True)

            AddUnitProperty(True, list, 1, "D0001F0377", SystemOUM.DischargeConnection, 0, True)
            AddUnitProperty(True, list, 1, "D0001F0378", $"{_Pdis} {IsNotEmptyValue(_Pdis, _diameterUnit, "")}", 0, True)

            AddUnitProperty(True, list, 1, "D0001F0379", SystemOUM.LiquidConnection, 0, True)
            AddUnitProperty(True, list, 1, "D0001F0380", $"{_Pliq} {IsNotEmptyValue(_Pliq, _diameterUnit, "")}", 0, True)

            AddUnitProperty(True, list, 1, "D0001F0381", SystemOUM.BalanceConnection, 0, True)

            Dim _balancePipe As String = ""
            ' A balance pipe size of 0 leaves the text empty rather than looking up a diameter.
            If actTS.BalancePipeSize <> 0 Then _balancePipe = FixedDatas.GetPipeDiameterText(odu.Document, actTS.BalancePipeSize, True)
            AddUnitProperty(True, list, 1, "D0001F0382", $"{_balancePipe} {IsNotEmptyValue(_balancePipe, _diameterUnit, "")}", 0, True)

            ' tag(4) 配管長さ
            Dim _MaxRX As Decimal? = getUnitPropetiesLimitValue(actTS, TubingSystemErrorCheck.SystemCheckKeys.最遠配管長_相当長)
            Dim _MaxR_Equivalent As String
            If _MaxRX Is Nothing Then _MaxRX = _SystemOuMaster.MaxEquivalentLength
            _MaxR_Equivalent = _unitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Length, _MaxRX, False, False)
            AddUnitProperty(True, list, 1, "D0001F0383", $"{_MaxR_Equivalent} {_lengthUnit}", 0, True)

            ' Same fallback for the real length: the check value first, then the master's
            ' MaxRealLength.
            Dim _MaxRX_Real As Decimal? = getUnitPropetiesLimitValue(actTS, TubingSystemErrorCheck.SystemCheckKeys.最遠配管長_実長)
            Dim _MaxR_Real As String
            If _MaxRX_Real Is Nothing Then _MaxRX_Real = _SystemOuMaster.MaxRealLength
            _MaxR_Real = _unitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Length, _MaxRX_Real, False, False)
            AddUnitProperty(True, list, 1, "D0001F0384", $"{_MaxR_Real} {_lengthUnit}", 0, True)

            ' The total liquid pipe row appears only when the check provides that limit; the two
            ' main-pipe rows below are likewise each optional.
            Dim _allLength_RealX As Decimal? = getUnitPropetiesLimitValue(actTS, TubingSystemErrorCheck.SystemCheckKeys.液管総延長_実長)
            If _allLength_RealX IsNot Nothing Then
                Dim _allLength_Real As String = _unitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Length, _allLength_RealX, False, False)
                ' This lookup only decides the round-point argument; the main-pipe equivalent
                ' value is read again at its own row below.
                Dim _maxLengthRealX As Decimal? = getUnitPropetiesLimitValue(actTS, TubingSystemErrorCheck.SystemCheckKeys.メイン配管最大相当長)
                Dim _RoundPoint As Integer
                ' The last argument of this row is 2 only when neither following row will
                ' carry it. That happens when there is no main-pipe equivalent limit and the
                ' real limit is absent.
                If _maxLengthRealX Is Nothing Then
                    _maxLengthRealX = getUnitPropetiesLimitValue(actTS, TubingSystemErrorCheck.SystemCheckKeys.メイン配管最大実長)
                    ' Any real limit, including 0, adds the later real-limit row, so only a
                    ' missing one leaves the 2 here.
                    If _maxLengthRealX Is Nothing Then _RoundPoint = 2 Else _RoundPoint = 0
                Else
                    _RoundPoint = 0
                End If
                AddUnitProperty(True, list, 1, "D0001F0385", $"{_allLength_Real} {_lengthUnit}", _RoundPoint, True)
            End If

            ' The equivalent-length row passes 2 when no real-length row will follow it; otherwise
            ' the real-length row below takes the 2.
            Dim _maxLengthEquivalentX As Decimal? = getUnitPropetiesLimitValue(actTS, TubingSystemErrorCheck.SystemCheckKeys.メイン配管最大相当長)
            If _maxLengthEquivalentX IsNot Nothing Then
                Dim _maxLengthEquivalent As String = _unitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Length, _maxLengthEquivalentX, False, False)
                Dim _RoundPoint As Integer
                Dim _maxLengthRealX As Decimal? = getUnitPropetiesLimitValue(actTS, TubingSystemErrorCheck.SystemCheckKeys.メイン配管最大実長)
                If _maxLengthRealX Is Nothing Then _RoundPoint = 2 Else _RoundPoint = 0
                AddUnitProperty(True, list, 1, "D0001F0386", $"{_maxLengthEquivalent} {_lengthUnit}", _RoundPoint, True)
            End If

            ' When present, this row is always the last of the length group, so it passes 2
            ' unconditionally.
            Dim _maxLengthRealX3 As Decimal? = getUnitPropetiesLimitValue(actTS, TubingSystemErrorCheck.SystemCheckKeys.メイン配管最大実長)
            If _maxLengthRealX3 IsNot Nothing Then
                Dim _maxLengthReal As String = _unitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Length, _maxLengthRealX3, False, False)
                AddUnitProperty(True, list, 1, "D0001F0387", $"{_maxLengthReal} {_lengthUnit}", 2, True)
            End If

            '7.制限項目公害防止積算情報（オフィスパーソナル工事用）※表示されない場合があります。
            AddUnitProperty(True, list, 0, "D0001F0398", Sp, 1, True)
            AddUnitProperty(True, list, 1, "D0045F0026", Sp, 0, True)
            AddUnitProperty(True, list, 1, "D0005F0151", Sp, 2, True)
            AddUnitProperty(True, list, 0, "D0001F0400", Sp, 1, True)
            AddUnitProperty(True, list, 1, "D0045F0026", Sp, 0, True)
            AddUnitProperty(True, list, 1, "D0005F0151", Sp, 2, True)

            AddUnitProperty(True, list, 0, "D0001F0402", _FirstOutdoorUnitProperties.MaxExternalStaticPressure, 0, True)

            '外気 クライテリア
            Dim _CoolOnlyDiv As Boolean = False
            Select Case actTS.UnitType
                Case UnitTypeKeys.CoolOnly
                    _CoolOnlyDiv = True
                Case UnitTypeKeys.CoolOnly_with_HighEfficiency
                    _CoolOnlyDiv = True
            End Select

            Dim _Division As FixedSystemDivision = _SystemOuMaster.Division
            ' The division's outdoor temperature bounds are read as Decimal through
            ' GetNotNullValue with 0D as the first argument, then converted to the display
            ' temperature unit as text.
            Dim _MinCoolD As Decimal = GetNotNullValue(0D, _Division.CoolOuDBMin)
            Dim _MaxCoolD As Decimal = GetNotNullValue(0D, _Division.CoolOuDBMax)
            Dim _MinHeatW As Decimal = GetNotNullValue(0D, _Division.HeatOuWBMin)
            Dim _MaxHeatW As Decimal = GetNotNullValue(0D, _Division.HeatOuWBMax)

            Dim tp As PhysicalUnitType = PhysicalUnitType.Temperature

            Dim StrMinCoolD As String = _unitSetting.BaseUnitToUnitText(tp, _MinCoolD, False, False)
            Dim strMaxCoolD As String = _unitSetting.BaseUnitToUnitText(tp, _MaxCoolD, False, False)
            Dim StrMinHeatW As String = _unitSetting.BaseUnitToUnitText(tp, _MinHeatW, False, False)
            Dim strMaxHeatW As String = _unitSetting.BaseUnitToUnitText(tp, _MaxHeatW, False, False)

            If _CoolOnlyDiv = True Then
                ' For cool-only systems the combined row keeps the trailing " / " with nothing
                ' after it, and all three heating child rows below are written empty.
                AddUnitProperty(True, list, 0, "D0001F0403", $"{StrMinCoolD} - {strMaxCoolD} / ", 1, True)
            Else
                AddUnitProperty(True, list, 0, "D0001F0403", $"{StrMinCoolD} - {strMaxCoolD} / {StrMinHeatW} - {strMaxHeatW}", 1, True)
            End If

            Dim _TmpStr As String = String.Empty
            AddUnitProperty(True, list, 1, "D0045F0026", $"{StrMinCoolD} to {strMaxCoolD}", 0, True)

            If _CoolOnlyDiv = True Then
                _TmpStr = String.Empty
            Else
                _TmpStr = $"{StrMinHeatW} to {strMaxHeatW}"
            End If
            AddUnitProperty(True, list, 1, "D0045F0027", _TmpStr, 0, True)

            AddUnitProperty(True, list, 1, "D0001F0404", $"{StrMinCoolD} {_temperatureUnit}", 0, True)
            AddUnitProperty(True, list, 1, "D0001F0405", $"{strMaxCoolD} {_temperatureUnit}", 0, True)

            If _CoolOnlyDiv = True Then
                _TmpStr = String.Empty
            Else
                _TmpStr = $"{StrMinHeatW} {_temperatureUnit}"
            End If
            AddUnitProperty(True, list, 1, "D0001F0406", _TmpStr, 0, True)

            If _CoolOnlyDiv = True Then
                _TmpStr = String.Empty
            Else
                _TmpStr = $"{strMaxHeatW} {_temperatureUnit}"
            End If
            AddUnitProperty(True, list, 1, "D0001F0407", _TmpStr, 2, True)

            ' The allowance per indoor unit uses Sp, so it is always empty in both the combined
            ' row and its child row.
            Dim _MaxIU2 As Integer = _SystemOuMaster.MaxIndoorunits
            Dim _MixCapRatio2 As Decimal = _SystemOuMaster.CapacityRatioMin
            Dim _AllowEachIu2 As String = Sp
            Dim _AllowCapRatio2 As String = _SystemOuMaster.CapacityRatioLess15.ToString
            ' System capacity is the capacity code scaled by the ratio percentage: a code of 20
            ' with a ratio of 130 gives 20 × 130 / 100 = 26, shown with the horsepower caption.
            Dim _SystemCapacity2 As String = AdjDigitForCapacity(_SystemOuMaster.CapacityCode * _SystemOuMaster.CapacityRatioLess15 / 100, "")
            AddUnitProperty(True, list, 0, "D0001F0408", $"{_MaxIU2} / {_AllowEachIu2} / {_SystemCapacity2}", 1, True)
            AddUnitProperty(True, list, 1, "D0001F0409", _MaxIU2, 0, True)
            AddUnitProperty(True, list, 1, "D0001F0410", $"{_MixCapRatio2} %", 0, True)
            AddUnitProperty(True, list, 1, "D0001F0411", _AllowEachIu2, 0, True)
            AddUnitProperty(True, list, 1, "D0001F0412", $"{_AllowCapRatio2} %", 0, True)
            AddUnitProperty(True, list, 1, "D0001F0413", $"{_SystemCapacity2} {_horsepowerUnit}", 2, True)

            ' This repeats the count of property rows collected in the first loop, placeholders
            ' included.
            AddUnitProperty(True, list, 0, "D0001F0414", _OutdoorUnitPropertiesList.Count, 0, True)

            ' The series text, like the other single values, comes from the first unit with a
            ' master.
            AddUnitProperty(True, list, 0, "D0001F0415", _FirstOutdoorUnitProperties.Series, 0, True)

            Return list
        End Function

    End Class

End Class
