' Builds the ordered list of UnitProperties rows that describes the outdoor unit of the active
' tubing system. GetDataSource2 first stores display-unit texts from the document's unit setting,
' plus fixed unit texts from resources, in DataSourceCreator fields, and every later row is built
' from those fields. It then finds the system's master outdoor unit and its
' FixedOutdoorUnitProperty2 record. After that it appends rows in a fixed order from three
' sources: ou.Master, that record, and the results of the system's error check. Most groups follow
' one pattern: a summary row whose first argument is 0 and last argument is 1, then detail rows at
' level 1, the last of which passes 2.
Imports System.Text.RegularExpressions

Partial Public Class UnitPropertiesCreator

    Partial Private Class DataSourceCreator

        ''' <summary>
        ''' Returns a new list on each call; it is empty only when the system has no master outdoor
        ''' unit, and otherwise the row order is fixed by the sequence of Add calls below, with some
        ''' rows skipped when their source value is missing or out of the listed cases.
        ''' </summary>
        Public Function GetDataSource2(ou As OutdoorUnit, activeSystem As TubingSystem) As List(Of UnitProperties)
            Dim propertyList As List(Of UnitProperties) = New List(Of UnitProperties)

            ' The unit setting and the unit texts are kept in fields, not locals, because the
            ' helper calls below and the rows they build all read the same shared values. These
            ' fields stay on the instance after the method returns.
            _unitSetting = activeSystem.Document.UnitSetting

            'temperature unit
            _temperatureUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Temperature, False)
            _lengthUnit = _unitSetting.GetUnitText(PhysicalUnitType.Length, False)


            _diameterUnit = _unitSetting.GetUnitText(PhysicalUnitType.Diameter, False)
            _capacityUnit = _unitSetting.GetUnitText(PhysicalUnitType.Capacity, False)
            _weightUnit = _unitSetting.GetUnitText(PhysicalUnitType.Weight, False)
            _AirFlowUnit = _unitSetting.GetUnitText(PhysicalUnitType.AirFlow, False)

            ' These four texts come from resources rather than from the unit setting, so they do
            ' not change when the document's unit choice changes.
            _horsepowerUnit = _resourceUtilInstance.GetString("D0014F0033")
            _fixedUnitPa = _resourceUtilInstance.GetString("D0005F0141")
            _ampereUnit = _resourceUtilInstance.GetString("D0037F0009")
            _fixedUnitkW = _resourceUtilInstance.GetString("D0019F0040")

            Dim str As String = String.Empty
            ' Without a master there is no key for the fixed-data lookup, so the method stops here
            ' and returns the list empty.
            Dim ouMaster As FixedOutdoorUnit = activeSystem.GetSystemOuMaster()
            If ouMaster Is Nothing Then Return propertyList

            ' The first row whose OutdoorUnitKey is the system master's key wins.
            Dim FixedOutdoorUnitProperty As FixedOutdoorUnitProperty2 =
                    FixedDatas.OutdoorUnitProperties2.Where(Function(outdoorUnitProperty As FixedOutdoorUnitProperty2) outdoorUnitProperty.OutdoorUnitKey = ouMaster.Key).FirstOrDefault
            ' When no fixed record matches, a record built from an empty DataSet list is used
            ' instead, so the many later reads of FixedOutdoorUnitProperty run against that
            ' instance rather than a null reference.
            If (FixedOutdoorUnitProperty Is Nothing) Then
                FixedOutdoorUnitProperty = New FixedOutdoorUnitProperty2(New FixedOutdoorUnitProperties2(New List(Of System.Data.DataSet)), ProductEnum.SingleSplit)
            End If

            Dim DeodorFilterSet As String = String.Empty
            ' The master's AntiCorrosion member is called with this unit's own AntiCorrosion flag,
            ' and its result is the value of the first row.
            DeodorFilterSet = ouMaster.AntiCorrosion(ou.AntiCorrosion)

            ' When the weight setting shows no decimal digits, the text is passed through
            ' Convert.ToInt32 and assigned back to the String variable as whole-number text.
            If ou.Document.UnitSetting.GetUnitDigit(PhysicalUnitType.Weight) = GlobalModule.UnitDigit.NoDigit Then DeodorFilterSet = Convert.ToInt32(DeodorFilterSet)
            str = _resourceUtilInstance.GetString("D0001F0332")
            propertyList.Add(New UnitProperties(0, str, DeodorFilterSet, 0))

            str = _resourceUtilInstance.GetString("D0050F0009")
            propertyList.Add(New UnitProperties(0, str, _resourceUtilInstance.GetString("D0001F0221"), 0))

            ' The row value defaults to "0" and is replaced only when the error-check results hold
            ' an item for this key; the check item passed in carries the value afterwards.
            Dim min As String = "0"
            Dim sysCheckItm As SystemCheckList.CheckItem = New SystemCheckList.CheckItem
            If activeSystem.ErrorCheckClass.Results.GetItemByItemKey(TubingSystemErrorCheck.SystemCheckKeys.落差_エリア内最低機器_他エリア内最低機器, sysCheckItm) Then
                min = _unitSetting.BaseUnitToUnitText(PhysicalUnitType.Length, sysCheckItm.Value, False, False)
            End If
            str = _resourceUtilInstance.GetString("D0029F0004")
            propertyList.Add(New UnitProperties(0, str, min & " " & _lengthUnit, 0))

            min = "0"
            ' A fresh check item is created so the next lookup does not start from the item filled
            ' by the previous one.
            sysCheckItm = New SystemCheckList.CheckItem

            ' OrElse tries the real-length key first; the equivalent-length key is looked up only
            ' when the real-length item is absent. Whichever succeeds fills sysCheckItm.
            If activeSystem.ErrorCheckClass.Results.GetItemByItemKey(TubingSystemErrorCheck.SystemCheckKeys.室内機と室外機の高低差_実長, sysCheckItm) OrElse activeSystem.ErrorCheckClass.Results.GetItemByItemKey(TubingSystemErrorCheck.SystemCheckKeys.室内機と室外機の高低差_相当長, sysCheckItm) Then
                min = _unitSetting.BaseUnitToUnitText(PhysicalUnitType.Length, sysCheckItm.Value, False, False)
            End If
            str = _resourceUtilInstance.GetString("D0020F0076")
            propertyList.Add(New UnitProperties(0, str, min & " " & _lengthUnit, 0))

            str = _resourceUtilInstance.GetString("D0033F0017")
            propertyList.Add(New UnitProperties(0, str, ou.Master.CapacityCode, 0))

            str = _resourceUtilInstance.GetString("D0001F0333")
            propertyList.Add(New UnitProperties(0, str, FixedOutdoorUnitProperty.RegionCode, 0))

            ' The capacity code and both capacities are computed once here and reused in a summary
            ' row and three detail rows, so the summary always matches its details.
            Dim ocCodeStr As String = ou.Master.CapacityCode
            ' The cooling capacity is converted from the base unit to the selected capacity unit
            ' and rounded to two decimals before being formatted as text.
            Dim coolText As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Capacity, ou.Master.CoolCapacity), 2))
            ' The heating capacity depends on the system's UseHeatMax flag, so the same master can
            ' show different heating values in different systems.
            Dim heatText As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Capacity, ou.Master.HeatCapacity(activeSystem.UseHeatMax)), 2))
            str = _resourceUtilInstance.GetString("D0001F0334")
            ' The summary row joins code, cooling and heating with " / ", giving text such as
            ' "<code> / 22.4 / 25" once the helper has formatted the numbers.
            propertyList.Add(New UnitProperties(0, str, String.Format("{0} / {1} / {2}", ocCodeStr, coolText, heatText), 1))

            str = _resourceUtilInstance.GetString("D0001F0335")
            ' The detail rows below show each part with its unit, and the capacity group closes
            ' with the row whose last argument is 2.
            propertyList.Add(New UnitProperties(1, str, ocCodeStr, 0))

            str = _resourceUtilInstance.GetString("D0019F0039")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(coolText, _capacityUnit), 0))

            str = _resourceUtilInstance.GetString("D0019F0041")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(heatText, _capacityUnit), 0))

            str = _resourceUtilInstance.GetString("D0029F0023")
            propertyList.Add(New UnitProperties(1, str, ocCodeStr, 2))
            str = _resourceUtilInstance.GetString("D0033F0023")
            propertyList.Add(New UnitProperties(0, str, FixedOutdoorUnitProperty.UnitType, 0))

            ' The number of set outdoor units is never shown as zero: a count of 0 becomes 1, so
            ' the row reads "1 Units".
            Dim count As Integer = ou.Master.SetOutdoorUnits.Count
            count = If(count > 0, count, 1)
            str = _resourceUtilInstance.GetString("D0045F0021")
            propertyList.Add(New UnitProperties(0, str, String.Format("{0} Units", count), 1))

            ' Model numbers are read by reflection from properties named CoolingModelNo1 to
            ' CoolingModelNo5 and so on. A property name that does not exist on the record's
            ' runtime type leaves that model string empty, and no exception is raised.
            Dim outdoorUnitType = FixedOutdoorUnitProperty.GetType()
            For index As Integer = 1 To 5
                Dim coolingModel As String = String.Empty
                Dim coolingModelAnti As String = String.Empty
                Dim heatPumpModel As String = String.Empty
                Dim heatPumpModelAnti As String = String.Empty
                ' The unit's anti-corrosion flag decides which pair of model strings is shown for
                ' each index, but not whether that index appears at all.
                Dim is_anti As Boolean = ou.AntiCorrosion

                Dim iProp As System.Reflection.PropertyInfo = outdoorUnitType.GetProperty(String.Format("CoolingModelNo{0}", index))
                If iProp IsNot Nothing Then coolingModel = iProp.GetValue(FixedOutdoorUnitProperty).ToString()

                iProp = outdoorUnitType.GetProperty(String.Format("HeatPumpModelNo{0}", index))
                If iProp IsNot Nothing Then heatPumpModel = iProp.GetValue(FixedOutdoorUnitProperty).ToString()

                iProp = outdoorUnitType.GetProperty(String.Format("AntiCorrosionCoolingModelNo{0}", index))
                If iProp IsNot Nothing Then coolingModelAnti = iProp.GetValue(FixedOutdoorUnitProperty).ToString()

                iProp = outdoorUnitType.GetProperty(String.Format("AntiCorrosionHeatPumpModelNo{0}", index))
                If iProp IsNot Nothing Then heatPumpModelAnti = iProp.GetValue(FixedOutdoorUnitProperty).ToString()

                ' An index gets a heading only when one of the standard models is non-empty. For
                ' example, if only AntiCorrosionCoolingModelNo4 is set, index 4 shows nothing,
                ' even on an anti-corrosion unit.
                If Not String.IsNullOrEmpty(coolingModel) OrElse Not String.IsNullOrEmpty(heatPumpModel) Then
                    ' The heading text is a resource format string filled with the index, 1 to 5.
                    str = String.Format(_resourceUtilInstance.GetString("D0001F0336"), index)
                    propertyList.Add(New UnitProperties(1, str, "", 1))

                    ' On an anti-corrosion unit a heading can stand alone, with no model rows,
                    ' when standard models exist for that index but both anti-corrosion models are
                    ' empty.
                    If is_anti Then
                        If Not String.IsNullOrEmpty(coolingModelAnti) Then
                            str = _resourceUtilInstance.GetString("D0001F0548")
                            propertyList.Add(New UnitProperties(2, str, coolingModelAnti, 2))
                        End If

                        If Not String.IsNullOrEmpty(heatPumpModelAnti) Then
                            str = _resourceUtilInstance.GetString("D0001F0547")
                            propertyList.Add(New UnitProperties(2, str, heatPumpModelAnti, 2))
                        End If
                    Else
                        If Not String.IsNullOrEmpty(coolingModel) Then
                            str = _resourceUtilInstance.GetString("D0001F0338")
                            propertyList.Add(New UnitProperties(2, str, coolingModel, 2))
                        End If
                        If Not String.IsNullOrEmpty(heatPumpModel) Then
                            str = _resourceUtilInstance.GetString("D0001F0337")
                            propertyList.Add(New UnitProperties(2, str, heatPumpModel, 2))
                        End If
                    End If

                End If
            Next

            ' The raw power strings are kept unchanged in these two variables, because the detail
            ' rows further down use them again and add the kW unit text themselves.
            str = _resourceUtilInstance.GetString("D0001F0339")
            Dim powerConsumptionCooling As String = FixedOutdoorUnitProperty.PowerConsumptionCooling
            Dim powerConsumptionHeatPump As String = FixedOutdoorUnitProperty.PowerConsumptionHeatPump

            ' "kW" is removed only from the combined summary text. For example, "5.2kW" and
            ' "6.1kW" become "5.2 / 6.1"; an empty side leaves text such as " / 6.1".
            Dim powerStr As String = powerConsumptionCooling & " / " & powerConsumptionHeatPump
            powerStr = powerStr.Replace("kW", "")
            propertyList.Add(New UnitProperties(0, str, powerStr, 1))

            str = _resourceUtilInstance.GetString("D0001F0340")
            propertyList.Add(New UnitProperties(1, str, ou.Master.ErectricalCaptionOU, 0))

            str = _resourceUtilInstance.GetString("D0019F0049")
            ' Only V200 and V400 produce a voltage row; any other voltage adds no row and leaves
            ' the group one row shorter.
            Select Case ou.Master.Voltage
                Case VoltageKeys.V200
                    propertyList.Add(New UnitProperties(1, str, _resourceUtilInstance.GetString("D0019F0058"), 0))
                Case VoltageKeys.V400
                    propertyList.Add(New UnitProperties(1, str, _resourceUtilInstance.GetString("D0019F0056"), 0))
            End Select

            str = _resourceUtilInstance.GetString("D0019F0050")
            ' The frequency row comes from the document's cycle setting, not from the unit. Only
            ' Hz50 and Hz60 add a row.
            Select Case activeSystem.Document.Properties.Cycle
                Case CycleKeys.Hz50
                    propertyList.Add(New UnitProperties(1, str, _resourceUtilInstance.GetString("D0005F0016"), 0))
                Case CycleKeys.Hz60
                    propertyList.Add(New UnitProperties(1, str, _resourceUtilInstance.GetString("D0005F0017"), 0))
            End Select
            str = _resourceUtilInstance.GetString("D0019F0051")
            ' Every phase other than SinglePhase is shown as TriplePhase.
            If ou.Master.Phase = PhaseKeys.SinglePhase Then
                propertyList.Add(New UnitProperties(1, str, PhaseKeys.SinglePhase, 0))
            Else
                propertyList.Add(New UnitProperties(1, str, PhaseKeys.TriplePhase, 0))
            End If
            str = _resourceUtilInstance.GetString("D0001F0341")
            propertyList.Add(New UnitProperties(1, str, FixedOutdoorUnitProperty.Neutral, 0))

            str = _resourceUtilInstance.GetString("D0001F0342")
            propertyList.Add(New UnitProperties(1, str, FixedOutdoorUnitProperty.RunningCurrentCooling, 0))
            str = _resourceUtilInstance.GetString("D0001F0343")
            propertyList.Add(New UnitProperties(1, str, FixedOutdoorUnitProperty.RunningCurrentHeatPump, 0))


            str = _resourceUtilInstance.GetString("D0001F0344")
            ' The kW unit text is appended only to a non-empty value, so a missing power
            ' consumption shows as an empty cell rather than as a bare unit.
            If powerConsumptionCooling.Length > 0 Then powerConsumptionCooling = powerConsumptionCooling & _fixedUnitkW
            propertyList.Add(New UnitProperties(1, str, powerConsumptionCooling, 0))

            If powerConsumptionHeatPump.Length > 0 Then powerConsumptionHeatPump = powerConsumptionHeatPump & _fixedUnitkW
            str = _resourceUtilInstance.GetString("D0001F0345")
            propertyList.Add(New UnitProperties(1, str, powerConsumptionHeatPump, 0))

            ' The power factor rows are added only when the record has a value, so the number of
            ' rows in this group can vary.
            If (Not String.IsNullOrEmpty(FixedOutdoorUnitProperty.PowerFactorCooling)) Then
                str = _resourceUtilInstance.GetString("D0001F0346")
                propertyList.Add(New UnitProperties(1, str, FixedOutdoorUnitProperty.PowerFactorCooling, 0))
            End If

            If (Not String.IsNullOrEmpty(FixedOutdoorUnitProperty.PowerFactorHeatPump)) Then
                str = _resourceUtilInstance.GetString("D0001F0347")
                propertyList.Add(New UnitProperties(1, str, FixedOutdoorUnitProperty.PowerFactorHeatPump, 0))
            End If

            str = _resourceUtilInstance.GetString("D0001F0348")
            propertyList.Add(New UnitProperties(1, str, FixedOutdoorUnitProperty.EER, 0))

            str = _resourceUtilInstance.GetString("D0001F0349")
            propertyList.Add(New UnitProperties(1, str, FixedOutdoorUnitProperty.COP, 0))

            str = _resourceUtilInstance.GetString("D0001F0350")
            propertyList.Add(New UnitProperties(1, str, FixedOutdoorUnitProperty.StartingCurrent, 2))

            str = _resourceUtilInstance.GetString("D0001F0351")
            ' The dimensions use the Diameter unit type rather than Length, and each is rounded to
            ' one decimal after conversion. The order is depth, width, height for both the packing
            ' and the unit groups.
            Dim packingDepth = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, FixedOutdoorUnitProperty.PackingDepth), 1))
            Dim packingWidth = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, FixedOutdoorUnitProperty.PackingWidth), 1))
            Dim packingHeight = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, FixedOutdoorUnitProperty.PackingHeight), 1))

            ' The summary row shows the three rounded numbers without units, for example "820 /
            ' 1010 / 1900", while the detail rows add _diameterUnit to each.
            propertyList.Add(New UnitProperties(0, str, String.Format("{0} / {1} / {2}", packingDepth, packingWidth, packingHeight), 1))

            str = _resourceUtilInstance.GetString("D0001F0352")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(packingDepth, _diameterUnit), 0))

            str = _resourceUtilInstance.GetString("D0001F0353")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(packingWidth, _diameterUnit), 0))

            str = _resourceUtilInstance.GetString("D0001F0354")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(packingHeight, _diameterUnit), 2))

            str = _resourceUtilInstance.GetString("D0001F0355")
            Dim unitDepth = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, FixedOutdoorUnitProperty.UnitDepth), 1))
            Dim unitWidth = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, FixedOutdoorUnitProperty.UnitWidth), 1))
            Dim unitHeight = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, FixedOutdoorUnitProperty.UnitHeight), 1))

            propertyList.Add(New UnitProperties(0, str, String.Format("{0} / {1} / {2}", unitDepth, unitWidth, unitHeight), 1))

            ' The same three label keys as the packing group are used here; the groups differ only
            ' in their heading rows and their source values.
            str = _resourceUtilInstance.GetString("D0001F0352")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(unitDepth, _diameterUnit), 0))

            str = _resourceUtilInstance.GetString("D0001F0353")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(unitWidth, _diameterUnit), 0))

            str = _resourceUtilInstance.GetString("D0001F0354")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(unitHeight, _diameterUnit), 2))

            str = _resourceUtilInstance.GetString("D0001F0359")
            ' Weights are converted with the Weight unit and rounded to one decimal. Heat pump
            ' comes first and cooling second, in the summary and in the detail rows alike.
            Dim heatPumpPacking = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Weight, FixedOutdoorUnitProperty.WeightPackingHeatPump), 1))
            Dim coolingPacking = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Weight, FixedOutdoorUnitProperty.WeightPackingCooling), 1))

            propertyList.Add(New UnitProperties(0, str, String.Format("{0} / {1}", heatPumpPacking, coolingPacking), 1))

            str = _resourceUtilInstance.GetString("D0001F0360")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(heatPumpPacking, _weightUnit), 0))

            str = _resourceUtilInstance.GetString("D0045F0026")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(coolingPacking, _weightUnit), 2))

            str = _resourceUtilInstance.GetString("D0001F0361")
            Dim heatPumpWeight = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Weight, FixedOutdoorUnitProperty.WeightUnitHeatPump), 1))
            Dim coolingWeight = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Weight, FixedOutdoorUnitProperty.WeightUnitCooling), 1))

            propertyList.Add(New UnitProperties(0, str, String.Format("{0} / {1}", heatPumpWeight, coolingWeight), 1))

            ' The weight-detail labels repeat the ones used for packing weights.
            str = _resourceUtilInstance.GetString("D0001F0360")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(heatPumpWeight, _weightUnit), 0))

            str = _resourceUtilInstance.GetString("D0045F0026")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(coolingWeight, _weightUnit), 2))


            str = _resourceUtilInstance.GetString("D0007F0006")
            propertyList.Add(New UnitProperties(0, str, FixedOutdoorUnitProperty.Color, 0))



            str = _resourceUtilInstance.GetString("D0001F0363")
            ' The compressor output is shown raw in the summary and with the kW text in its detail
            ' row; the compressor type detail uses label key D0033F0011, which the fan and
            ' refrigerant groups reuse.
            propertyList.Add(New UnitProperties(0, str, FixedOutdoorUnitProperty.CompressorMotorOutput, 1))
            str = _resourceUtilInstance.GetString("D0033F0011")
            propertyList.Add(New UnitProperties(1, str, FixedOutdoorUnitProperty.CompressorType, 0))
            str = _resourceUtilInstance.GetString("D0001F0364")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(FixedOutdoorUnitProperty.CompressorMotorOutput, _fixedUnitkW), 2))

            Dim fanMotorOutput As String = FixedOutdoorUnitProperty.FanMotorOutput
            ' The air volume is rounded to a whole number after conversion to the selected
            ' air-flow unit, while the fan motor output is used as stored.
            Dim airVolume_str = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.AirFlow, FixedOutdoorUnitProperty.AirVolume), 0))
            str = _resourceUtilInstance.GetString("D0001F0365")
            propertyList.Add(New UnitProperties(0, str, String.Format("{0} / {1}", fanMotorOutput, airVolume_str), 1))


            str = _resourceUtilInstance.GetString("D0033F0011")
            ' This row and a few later ones use the constructor overload that has no last
            ' argument.
            propertyList.Add(New UnitProperties(1, str, FixedOutdoorUnitProperty.FanType))

            str = _resourceUtilInstance.GetString("D0001F0364")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(fanMotorOutput, _fixedUnitkW), 0))

            str = _resourceUtilInstance.GetString("D0001F0367")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(airVolume_str, _AirFlowUnit), 2))

            '－－－－－ 熱交換器 －－－－－
            str = _resourceUtilInstance.GetString("D0001F0368")
            propertyList.Add(New UnitProperties(0, str, FixedOutdoorUnitProperty.HeatExchanger))

            '－－－－－ 冷媒量 －－－－－
            Dim refrigerant As String = FixedDatas.Region_ModelEnums(CInt(ou.MasterDivision.RefrigerantType)).SystemModelShort

            ' The refrigerant name is the SystemModelShort entry of Region_ModelEnums at the
            ' integer value of the division's refrigerant type. The initial charge is converted
            ' with the Weight unit and rounded to three decimals.
            Dim refri_str = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Weight, ou.Master.InitialRefrigerant), 3))
            str = _resourceUtilInstance.GetString("D0050F0015")
            propertyList.Add(New UnitProperties(0, str, String.Format("{0} / {1}", refrigerant, refri_str), 1))


            str = _resourceUtilInstance.GetString("D0033F0011")
            propertyList.Add(New UnitProperties(1, str, refrigerant, 0))

            str = _resourceUtilInstance.GetString("D0001F0369")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(refri_str, _weightUnit), 2))


            '－－－－－ 高圧スイッチ －－－－－
            str = _resourceUtilInstance.GetString("D0001F0370")
            ' The high-pressure switch is a single row with no detail rows.
            propertyList.Add(New UnitProperties(0, str, FixedOutdoorUnitProperty.HighPressureSwitch))

            '-----------------
            'MCA　/　MOCAP
            '-----------------
            Dim mca As String = ou.Master.MCA.ToString()
            ' MCA and MOCAP come from the master as text, with the ampere text added only in the
            ' detail rows. The MOCAP format has a trailing space.
            Dim mocap As String = ou.Master.MOCAP.ToString()

            str = _resourceUtilInstance.GetString("D0001F0371")
            propertyList.Add(New UnitProperties(0, str, String.Format("{0} / {1}", mca, mocap), 1))

            str = _resourceUtilInstance.GetString("D0001F0372")
            propertyList.Add(New UnitProperties(1, str, String.Format("{0} {1}", mca, _ampereUnit), 0))

            str = _resourceUtilInstance.GetString("D0001F0373")
            propertyList.Add(New UnitProperties(1, str, String.Format("{0} {1} ", mocap, _ampereUnit), 2))

            '－－－－－ 注意事項 １． 上記（）内およびその他の仕様については、以下を参照ください -------------
            str = _resourceUtilInstance.GetString("D0017F0012")
            propertyList.Add(New UnitProperties(0, str, String.Empty, 1))

            ' The same resource format string serves both altitude rows and is filled with the
            ' literal texts "1000m" and "2000m".
            str = String.Format(_resourceUtilInstance.GetString("D0001F0374"), "1000m")
            propertyList.Add(New UnitProperties(1, str, FixedOutdoorUnitProperty.Upto1000m, 0))

            str = String.Format(_resourceUtilInstance.GetString("D0001F0374"), "2000m")
            propertyList.Add(New UnitProperties(1, str, FixedOutdoorUnitProperty.Upto2000m, 2))

            Dim GasConnection As String = ""
            Dim DischargeConnection As String = ""
            Dim LiquidConnection As String = ""

            ' The pipe connection sizes come from the system's main tube. Without a main tube all
            ' three stay empty, and the summary row then reads "/ /" around empty parts.
            If Not activeSystem.MainTube Is Nothing Then
                GasConnection = FixedDatas.GetPipeDiameterText(ou.Document, activeSystem.MainTube.GetPipeSize.Gaz, True)
                ' A discharge size is read only for a _3Way main tube, so two-way systems show an
                ' empty discharge value.
                If activeSystem.MainTube.Type = GlobalModule.TubeTypes._3Way Then DischargeConnection = FixedDatas.GetPipeDiameterText(ou.Document, activeSystem.MainTube.GetPipeSize.Discharge, True)
                LiquidConnection = FixedDatas.GetPipeDiameterText(ou.Document, activeSystem.MainTube.GetPipeSize.Liquid, True)
            End If

            str = _resourceUtilInstance.GetString("D0044F0029")
            ' The summary row always has three slots in the order gas, discharge, liquid, even
            ' when some are empty.
            propertyList.Add(New UnitProperties(0, str, String.Format("{0} / {1} / {2}", GasConnection, DischargeConnection, LiquidConnection), 1))

            '－－－－－－ ガス側 －－－－－
            str = _resourceUtilInstance.GetString("D0001F0375")
            propertyList.Add(New UnitProperties(1, str, FixedOutdoorUnitProperty.GasConnection))

            str = _resourceUtilInstance.GetString("D0001F0376")
            ' The diameter unit is added only when a size text exists; an empty size gives the
            ' value " ", the single space from the format.
            propertyList.Add(New UnitProperties(1, str, String.Format("{0} {1}", GasConnection, If(GasConnection = "", "", _diameterUnit))))

            '－－－－－－ 高圧側 －－－－－
            str = _resourceUtilInstance.GetString("D0001F0377")
            propertyList.Add(New UnitProperties(1, str, FixedOutdoorUnitProperty.DischargeConnection))

            str = _resourceUtilInstance.GetString("D0001F0378")
            propertyList.Add(New UnitProperties(1, str, String.Format("{0} {1}", DischargeConnection, If(DischargeConnection = "", "", _diameterUnit))))


            '－－－－－－ 液側 －－－－－
            str = _resourceUtilInstance.GetString("D0001F0379")
            propertyList.Add(New UnitProperties(1, str, FixedOutdoorUnitProperty.LiquidConnection))

            str = _resourceUtilInstance.GetString("D0001F0380")
            propertyList.Add(New UnitProperties(1, str, String.Format("{0} {1}", LiquidConnection, If(LiquidConnection = "", "", _diameterUnit))))

            '－－－－－－ バランス管 －－－－－
            str = _resourceUtilInstance.GetString("D0001F0381")
            propertyList.Add(New UnitProperties(1, str, FixedOutdoorUnitProperty.BalanceConnection))

            str = _resourceUtilInstance.GetString("D0001F0382")

            Dim balancepipesize As String = ""

            ' A balance pipe size of 0 is treated as no balance pipe, and the row then shows only
            ' the space from the format string.
            If activeSystem.BalancePipeSize <> 0 Then
                balancepipesize = FixedDatas.GetPipeDiameterText(ou.Document, activeSystem.BalancePipeSize, True)
            End If
            propertyList.Add(New UnitProperties(1, str, String.Format("{0} {1}", balancepipesize, If(balancepipesize = "", "", _diameterUnit))))

            '－－－－－ 配管長 －－－－－ 
            '* 最遠配管長　相当長 *
            Dim maxEquivalentLength As Nullable(Of Decimal) = getUnitPropetiesLimitValue(activeSystem, TubingSystemErrorCheck.SystemCheckKeys.最遠配管長_相当長)

            ' A limit from the error-check results takes priority; the master's
            ' MaxEquivalentLength is used only when that result has no value. So this row is
            ' always added.
            If Not maxEquivalentLength.HasValue Then maxEquivalentLength = ou.Master.MaxEquivalentLength
            ' The limit is a base-unit Decimal converted to display text with the selected length
            ' unit, and the length unit text follows it in the row.
            Dim maxEquivalentLength_str = _unitSetting.BaseUnitToUnitText(PhysicalUnitType.Length, maxEquivalentLength.Value, False, False)
            str = _resourceUtilInstance.GetString("D0001F0383")
            propertyList.Add(New UnitProperties(1, str, String.Format("{0} {1}", maxEquivalentLength_str, _lengthUnit)))

            '* 最遠配管長　実長 *
            Dim maxRealLength As Nullable(Of Decimal) = getUnitPropetiesLimitValue(activeSystem, TubingSystemErrorCheck.SystemCheckKeys.最遠配管長_実長)

            ' The real-length row falls back to the master in the same way, so it too is always
            ' present.
            If Not maxRealLength.HasValue Then maxRealLength = ou.Master.MaxRealLength
            Dim maxRealLength_str = _unitSetting.BaseUnitToUnitText(PhysicalUnitType.Length, maxRealLength.Value, False, False)
            str = _resourceUtilInstance.GetString("D0001F0384")
            propertyList.Add(New UnitProperties(1, str, String.Format("{0} {1}", maxRealLength_str, _lengthUnit)))

            '* 液管総延長 実長* 
            Dim maxTotalLiquidPipeLength As Nullable(Of Decimal) = getUnitPropetiesLimitValue(activeSystem, TubingSystemErrorCheck.SystemCheckKeys.液管総延長_実長)

            ' Unlike the two rows above, the total liquid pipe row has no fallback and is omitted
            ' when the error check gives no limit.
            If maxTotalLiquidPipeLength.HasValue Then
                Dim maxTotalLiquidPipeLength_str = _unitSetting.BaseUnitToUnitText(PhysicalUnitType.Length, maxTotalLiquidPipeLength.Value, False, False).ToString()
                str = _resourceUtilInstance.GetString("D0001F0385")
                Dim subtubeCount As Integer = 0
                Dim isVertical As Boolean = False
                ' The main-pipe limits are looked up again here, before their own rows, only to
                ' choose the last argument of the liquid row.
                Dim mainTubeMaxEquivalentLength As Nullable(Of Decimal) = getUnitPropetiesLimitValue(activeSystem, TubingSystemErrorCheck.SystemCheckKeys.メイン配管最大相当長)

                ' subtubeCount becomes the last argument of the total liquid pipe row. It stays 0
                ' when a main-pipe equivalent-length limit exists. Otherwise it is 0 when a
                ' main-pipe real-length limit exists, even one of zero, and 2 when that limit is
                ' missing, so a limit of 90 gives 0 and no limit gives 2.
                If Not mainTubeMaxEquivalentLength.HasValue Then
                    Dim mainTubeMaxRealLength As Nullable(Of Decimal) = getUnitPropetiesLimitValue(activeSystem, TubingSystemErrorCheck.SystemCheckKeys.メイン配管最大実長)

                    If Not mainTubeMaxRealLength.HasValue Then
                        isVertical = False
                    Else
                        isVertical = True
                    End If
                    subtubeCount = If(isVertical, 0, 2)
                End If
                propertyList.Add(New UnitProperties(1, str, String.Format("{0} {1}", maxTotalLiquidPipeLength_str, _lengthUnit), subtubeCount))
            End If

            '* メイン配管　相当長 *
            Dim maxMainpipeEquivalentLength As Nullable(Of Decimal) = getUnitPropetiesLimitValue(activeSystem, TubingSystemErrorCheck.SystemCheckKeys.メイン配管最大相当長)

            ' The main-pipe equivalent-length row appears only when that limit exists, and the
            ' real-length row below it only when its own limit exists.
            If maxMainpipeEquivalentLength.HasValue Then
                Dim maxMainpipeEquivalentLength_str = _unitSetting.BaseUnitToUnitText(PhysicalUnitType.Length, maxMainpipeEquivalentLength.Value, False, False).ToString()
                str = _resourceUtilInstance.GetString("D0001F0386")
                ' Only the presence of a main-pipe real-length limit matters here, so the
                ' equivalent-length row passes 2 only when no real-length row follows it. As in
                ' the liquid row above, a limit of zero still counts as present.
                Dim isVertical As Boolean = getUnitPropetiesLimitValue(activeSystem, TubingSystemErrorCheck.SystemCheckKeys.メイン配管最大実長).HasValue
                propertyList.Add(New UnitProperties(1, str, String.Format("{0} {1}", maxMainpipeEquivalentLength_str, _lengthUnit), If(isVertical, 0, 2)))
            End If

            '* メイン配管　実長 *
            Dim maxMainpipeRealLength As Nullable(Of Decimal) = getUnitPropetiesLimitValue(activeSystem, TubingSystemErrorCheck.SystemCheckKeys.メイン配管最大実長)
            Dim maxMainpipeRealLength_str As String
            ' When present, the real-length row always passes 2, because it is the last row of the
            ' pipe-length group.
            If maxMainpipeRealLength.HasValue Then
                maxMainpipeRealLength_str = _unitSetting.BaseUnitToUnitText(PhysicalUnitType.Length, maxMainpipeRealLength.Value, False, False).ToString()
                str = _resourceUtilInstance.GetString("D0001F0387")
                propertyList.Add(New UnitProperties(1, str, String.Format("{0} {1}", maxMainpipeRealLength_str, _lengthUnit), 2))
            End If

            '－－－－－ 騒音値(dB) －－－－－ 
            Dim cool_str As String = getNumericValueText(ou.Master.SoundPressureC)

            ' The sound pressure values are formatted as stored, with no unit conversion and no
            ' rounding, and _decibelUnit is added only in the detail rows.
            Dim heat_str As String = getNumericValueText(ou.Master.SoundPressureH)

            str = _resourceUtilInstance.GetString("D0001F0398")
            propertyList.Add(New UnitProperties(0, str, String.Format("{0} / {1}", cool_str, heat_str), 1))

            str = _resourceUtilInstance.GetString("D0045F0026")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(cool_str, _decibelUnit), 0))

            str = _resourceUtilInstance.GetString("D0005F0151")
            ' Label keys D0045F0026 and D0005F0151 head the cooling and heating detail rows here
            ' and in the sound power group below.
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(heat_str, _decibelUnit), 2))

            '－－－－－ 音響パワー値(dB) －－－－－
            Dim cool_str1 As String = getNumericValueText(ou.Master.SoundPowerC)

            Dim heat_str1 As String = getNumericValueText(ou.Master.SoundPowerH)

            str = _resourceUtilInstance.GetString("D0001F0400")
            propertyList.Add(New UnitProperties(0, str, String.Format("{0} / {1}", cool_str1, heat_str1), 1))

            str = _resourceUtilInstance.GetString("D0045F0026")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(cool_str1, _decibelUnit), 0))

            str = _resourceUtilInstance.GetString("D0005F0151")
            propertyList.Add(New UnitProperties(1, str, getCombineValueAndUnitText(heat_str1, _decibelUnit), 2))

            '－－－－－ 最大静圧(Pa) －－－－－
            str = _resourceUtilInstance.GetString("D0001F0402")
            ' The maximum static pressure is a single row whose last argument is 0.
            propertyList.Add(New UnitProperties(0, str, FixedOutdoorUnitProperty.MaxExternalStaticPressure, 0))

            Dim isCoolOnly As Boolean = False

            ' The cool-only decision depends only on the system's unit type; any other type shows
            ' heating ranges as well.
            Select Case activeSystem.UnitType
                Case UnitTypeKeys.CoolOnly, UnitTypeKeys.CoolOnly_with_HighEfficiency
                    isCoolOnly = True
            End Select


            ' Decimal = Nothing gives 0, so a bound stays 0 when neither source has a value.
            Dim coDbMin As Decimal = Nothing

            ' 999999 marks an absent value. The division value is applied first and the master
            ' value second, so the master overrides it: division 15 with master 10 gives 10;
            ' division 15 with master 999999 gives 15.
            If ou.MasterDivision.CoolOuDBMin <> 999999 Then coDbMin = ou.MasterDivision.CoolOuDBMin
            If ou.Master.CoolOuDBMin <> 999999 Then coDbMin = ou.Master.CoolOuDBMin

            Dim coDbMax As Decimal = Nothing
            If ou.MasterDivision.CoolOuDBMax <> 999999 Then coDbMax = ou.MasterDivision.CoolOuDBMax
            If ou.Master.CoolOuDBMax <> 999999 Then coDbMax = ou.Master.CoolOuDBMax

            ' The heating bounds are taken from the WB fields; in all other respects they follow
            ' the same division-then-master rule.
            Dim hoDbMin As Decimal = Nothing
            If ou.MasterDivision.HeatOuWBMin <> 999999 Then hoDbMin = ou.MasterDivision.HeatOuWBMin
            If ou.Master.HeatOuWBMin <> 999999 Then hoDbMin = ou.Master.HeatOuWBMin

            Dim hoDbMax As Decimal = Nothing
            If ou.MasterDivision.HeatOuWBMax <> 999999 Then hoDbMax = ou.MasterDivision.HeatOuWBMax
            If ou.Master.HeatOuWBMax <> 999999 Then hoDbMax = ou.Master.HeatOuWBMax


            ' All four bounds are converted to text even on cool-only systems; there the heating
            ' texts are simply not used.
            Dim cool_str_min As String = activeSystem.Document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.Temperature, coDbMin, False, False)
            Dim cool_str_max As String = activeSystem.Document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.Temperature, coDbMax, False, False)

            Dim heat_str_min As String = activeSystem.Document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.Temperature, hoDbMin, False, False)
            Dim heat_str_max As String = activeSystem.Document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.Temperature, hoDbMax, False, False)

            str = _resourceUtilInstance.GetString("D0001F0403")
            ' On cool-only systems the summary ends with " / " and nothing after it, for example
            ' "-5 - 43 / ", which keeps the cooling-first slot position.
            If isCoolOnly Then
                propertyList.Add(New UnitProperties(0, str, String.Format("{0} - {1} / ", cool_str_min, cool_str_max), 1))
            Else
                propertyList.Add(New UnitProperties(0, str, String.Format("{0} - {1} / {2} - {3}", cool_str_min, cool_str_max, heat_str_min, heat_str_max), 1))
            End If

            str = _resourceUtilInstance.GetString("D0045F0026")
            ' The range rows join the bounds with "to", while the four rows that follow show each
            ' bound alone with the temperature unit.
            propertyList.Add(New UnitProperties(1, str, String.Format("{0} to {1}", cool_str_min, cool_str_max)))

            str = _resourceUtilInstance.GetString("D0045F0027")
            ' On cool-only systems the heating rows are still added, with empty values, so the row
            ' count does not depend on the unit type.
            propertyList.Add(New UnitProperties(1, str, If(isCoolOnly, "", String.Format("{0} to {1}", heat_str_min, heat_str_max))))

            str = _resourceUtilInstance.GetString("D0001F0404")
            propertyList.Add(New UnitProperties(1, str, String.Format("{0} {1}", cool_str_min, _temperatureUnit)))

            str = _resourceUtilInstance.GetString("D0001F0405")
            propertyList.Add(New UnitProperties(1, str, String.Format("{0} {1}", cool_str_max, _temperatureUnit)))

            str = _resourceUtilInstance.GetString("D0001F0406")
            propertyList.Add(New UnitProperties(1, str, If(isCoolOnly, "", String.Format("{0} {1}", heat_str_min, _temperatureUnit))))

            str = _resourceUtilInstance.GetString("D0001F0407")
            propertyList.Add(New UnitProperties(1, str, If(isCoolOnly, "", String.Format("{0} {1}", heat_str_max, _temperatureUnit)), 2))

            Dim maxindoorunits As Integer = ou.Master.MaxIndoorunits

            ' The pattern deletes every character that is not a digit, a period or a vertical bar,
            ' so "12.5kW" becomes "12.5". The stripped texts are used only in the summary row.
            Dim minTotalIndoorCapacity As String = Regex.Replace(FixedOutdoorUnitProperty.MinTotalIndoorCapacity, "[^\d|.]", String.Empty)
            Dim maxTotalIndoorCapacity As String = Regex.Replace(FixedOutdoorUnitProperty.MaxTotalIndoorCapacity, "[^\d|.]", String.Empty)

            str = _resourceUtilInstance.GetString("D0001F0408")
            ' The summary joins the maximum indoor unit count with the stripped minimum and
            ' maximum capacities, while the detail rows below show the record's texts unchanged.
            propertyList.Add(New UnitProperties(0, str, String.Format("{0} / {1} / {2}", maxindoorunits, minTotalIndoorCapacity, maxTotalIndoorCapacity), 1))


            str = _resourceUtilInstance.GetString("D0001F0409")
            propertyList.Add(New UnitProperties(1, str, maxindoorunits.ToString, 0))

            str = _resourceUtilInstance.GetString("D0001F0410")
            ' The capacity ratio rows add " %" to the master's ratio values after ToString, so a
            ' ratio of 50 shows as "50 %".
            propertyList.Add(New UnitProperties(1, str, String.Format("{0} %", ou.Master.CapacityRatioMin.ToString), 0))


            str = _resourceUtilInstance.GetString("D0001F0411")
            propertyList.Add(New UnitProperties(1, str, FixedOutdoorUnitProperty.MinTotalIndoorCapacity, 0))


            str = _resourceUtilInstance.GetString("D0001F0412")
            propertyList.Add(New UnitProperties(1, str, String.Format("{0} %", ou.Master.CapacityRatioLess15.ToString), 0))

            str = _resourceUtilInstance.GetString("D0001F0413")
            propertyList.Add(New UnitProperties(1, str, FixedOutdoorUnitProperty.MaxTotalIndoorCapacity, 2))

            str = _resourceUtilInstance.GetString("D0001F0414")
            ' The last two rows have no detail rows and no grouping value other than 0.
            propertyList.Add(New UnitProperties(0, str, FixedOutdoorUnitProperty.NoUnits, 0))

            str = _resourceUtilInstance.GetString("D0001F0415")
            propertyList.Add(New UnitProperties(0, str, FixedOutdoorUnitProperty.Series, 0))

            ' The list goes back to the caller in the order the rows were added; nothing here
            ' sorts or removes rows.
            Return propertyList
        End Function
    End Class

End Class
