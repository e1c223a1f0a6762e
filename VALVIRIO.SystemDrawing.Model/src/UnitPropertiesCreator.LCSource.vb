' Builds an ordered list of caption and value rows that describe a system's outdoor and indoor
' unit. The values come from the system's LC detail data, from a fixed LC table row matched by
' that data's key, from the chosen outdoor unit property, and from the master property of the
' first indoor unit. The nested creator returns an empty list as soon as any precondition fails.
' It then stores unit texts in instance fields, and the rows that pair a value with a unit read
' those fields later, so they must be set before any row is built. Outside simple mode it emits an
' outdoor section, an outdoor-type section and an indoor section, each made of grouped rows;
' simple mode yields a single air-flow row.
Partial Public Class UnitPropertiesCreator

    Partial Private Class DataSourceCreator

        ''' <summary>
        ''' Returns the rows for the given system, or an empty list when the system has a dummy
        ''' indoor unit, has no LC detail data, or has no matching fixed LC row. Rows are appended
        ''' in display order, so changing the order of the Add calls changes the output order.
        ''' </summary>
        Public Function GetDataSourceLC(activeSystem As TubingSystem) As List(Of UnitProperties)

            ' Every early exit returns this same list while it is still empty, so callers get an
            ' empty list rather than Nothing.
            Dim result As New List(Of UnitProperties)
            ' A single dummy indoor unit anywhere in the system stops the whole build. An empty
            ' indoor collection passes this loop untouched.
            For Each iu As IndoorUnit In activeSystem.IndoorUnits
                If (iu.isDummy = True) Then
                    Return result
                End If
            Next
            ' Filled by GetLCDetailData below. Only its Boolean result decides whether the data is
            ' usable.
            Dim detailData As LCDetailData = Nothing
            ' When the detail data cannot be obtained, no rows are produced.
            If (Not activeSystem.GetLCDetailData(detailData, -1, -1)) Then
                Return result
            End If

            ' Matches on the key of the detail data. The first matching fixed row
            ' wins if the table holds duplicates.
            Dim LCProp = FixedDatas.LCunit_Properties.Where(Function(fixedP) fixedP.LcDetailKey = detailData.Key).FirstOrDefault()
            ' make sure the model name can be found.
            If LCProp Is Nothing Then
                ' Without a fixed LC row, none of the LCProp reads below could succeed, so the
                ' method stops here.
                Return result
            End If

            ' These instance fields are overwritten on every call. The row builders below read
            ' them through getCombineValueAndUnitText and the String.Format calls, so these
            ' assignments must come before any row that shows a unit.
            _unitSetting = activeSystem.Document.UnitSetting
            _temperatureUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Temperature, False)
            _lengthUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Length, False)
            _diameterUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Diameter, False)
            _capacityUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Capacity, False)
            _weightUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Weight, False)
            _AirFlowUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.AirFlow, False)
            _pressureUnit = _unitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Pressure, False)

            ' These unit texts come from the resource table, not from the unit settings. Their
            ' values therefore do not follow the document's unit choice.
            _horsepowerUnit = _resourceUtilInstance.GetString("D0014F0033")
            _fixedUnitPa = _resourceUtilInstance.GetString("D0005F0141")
            _ampereUnit = _resourceUtilInstance.GetString("D0037F0009")
            _fixedUnitkW = _resourceUtilInstance.GetString("D0019F0040")

            ' Reused for every caption below. Each Add call uses the text most recently assigned
            ' here.
            Dim strItemCaption As String = String.Empty

            ' Only the first outdoor unit is described. Its AntiCorrosion flag and Document are
            ' read further down.
            Dim outdoorUnit As OutdoorUnit = activeSystem.OutdoorUnits.First
            Dim outdoorProperty As FixedOutdoorUnit
            ' default outdoor property.
            If activeSystem.SetOutdoorUnit Is Nothing Then
                ' When the system has no explicitly set outdoor unit, the master property of the
                ' first outdoor unit supplies model, capacity, refrigerant, length and temperature
                ' data.
                outdoorProperty = outdoorUnit.Master
            Else
                ' An explicitly set outdoor unit takes precedence over the first unit's master.
                outdoorProperty = activeSystem.SetOutdoorUnit
            End If

            ' Looks up the extra outdoor data by the outdoor unit key. A missing unit falls back to
            ' a property built over an empty table, so the variable is never Nothing.
            Dim FixedOutdoorProperty2 = FixedDatas.OutdoorUnitProperties2.Where(Function(props) props.OutdoorUnitKey = outdoorProperty.Key).FirstOrDefault
            If FixedOutdoorProperty2 Is Nothing Then
                '' if the prop is not in table.
                Dim _fixedOutDoorProperties2 = New FixedOutdoorUnitProperties2(New List(Of DataSet))
                FixedOutdoorProperty2 = New FixedOutdoorUnitProperty2(_fixedOutDoorProperties2, 1)
            End If

            ' Only the first indoor unit is described. Its master property and connected tube feed
            ' the indoor section.
            Dim indoorUnit As IndoorUnit = activeSystem.IndoorUnits.First
            ' Supplies model name, division type name and HP text for the indoor section. The
            ' remaining indoor values come from LCProp.
            Dim indoorProperty = indoorUnit.Master(False)

            ' Matches on the indoor unit key. A missing match falls back to a property over an
            ' empty table, as for the outdoor unit.
            Dim FixedIndoorProperty2 = FixedDatas.IndoorUnitProperties2.Where(Function(props) props.IndoorUnitKey = indoorProperty.Key).FirstOrDefault
            If FixedIndoorProperty2 Is Nothing Then
                '' if the prop is not in table.
                Dim _fixedIndoorProerties2 = New FixedIndoorUnitProperties2(New List(Of DataSet))
                FixedIndoorProperty2 = New FixedIndoorUnitProperty2(_fixedIndoorProerties2, 1)
            End If

            ' In simple mode this whole block is skipped, and only the single high air-flow row in
            ' the Else branch is returned.
            If Not RootConstants.IsSimpleMode Then
                '' Add outdoor unit infor.
                strItemCaption = _resourceUtilInstance.GetString("D0001F0235")
                ' In the rows built here, the first constructor argument is 0 for section rows
                ' with an empty value, 1 for a main row and 2 for its child rows. The fourth
                ' argument is 1 on a row that opens a group, 2 on a group's last row and 0
                ' otherwise.
                result.Add(New UnitProperties(0, strItemCaption, "", 1, True))


                'get base unit
                Dim outdoorUnit_HP As String = outdoorProperty.CapacityinHP
                ' Capacity is converted from the base unit to the document's capacity unit and
                ' then rounded to two decimals before it becomes text. For example, a converted
                ' value of 7.1234 becomes 7.12. The same rounded text is reused in the child rows,
                ' so the summary and child rows always agree.
                Dim outdoorUnit_Capacity_Cooling As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Capacity, detailData.CoolRated), 2))
                Dim outdoorUnit_Capacity_Heating As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Capacity, detailData.HeatRated), 2))

                'Add value text
                strItemCaption = _resourceUtilInstance.GetString("D0001F0334")
                ' LC systems prefix the HP text, so the row reads "HP / cooling / heating". Other
                ' systems show only "cooling / heating".
                If activeSystem.IsLC Then
                    Dim strValue As String = String.Format("{0} / {1} / {2}",
                                                           outdoorUnit_HP,
                                                           outdoorUnit_Capacity_Cooling,
                                                           outdoorUnit_Capacity_Heating)
                    result.Add(New UnitProperties(1, strItemCaption, strValue, 1, True))
                Else
                    ' This format has no HP slot, so non-LC systems show just the two capacities.
                    Dim strValue As String = String.Format("{0} / {1}",
                                                        outdoorUnit_Capacity_Cooling,
                                                        outdoorUnit_Capacity_Heating)
                    result.Add(New UnitProperties(1, strItemCaption, strValue, 1, True))
                End If

                ' The child rows repeat the rounded capacities with the capacity unit text
                ' appended. The second child ends the group, marked by the fourth argument 2.
                strItemCaption = _resourceUtilInstance.GetString("D0019F0039")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(outdoorUnit_Capacity_Cooling, _capacityUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0019F0041")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(outdoorUnit_Capacity_Heating, _capacityUnit), 2, True))

                'Add from LC unit table
                strItemCaption = _resourceUtilInstance.GetString("D0033F0023")
                ' Comes straight from the fixed LC row, with no unit conversion.
                Dim systemModel As String = LCProp.SystemUnitType
                result.Add(New UnitProperties(1, strItemCaption, systemModel, 0, True))

                ' This row appears only when the system reports a standard combination is
                ' available. Its value is the text returned by GetSetNumber.
                If activeSystem.IsAvailableStdCombi Then
                    strItemCaption = _resourceUtilInstance.GetString("D0050F0034")
                    Dim stdCombiText = activeSystem.GetSetNumber
                    result.Add(New UnitProperties(1, strItemCaption, stdCombiText, 0, True))
                End If

                strItemCaption = _resourceUtilInstance.GetString("D0001F0339")

                ' The summary row shows the raw consumption strings without a unit. The child rows
                ' at 131 to 135 add the kW text from resources to the same values.
                Dim inputValue As String = String.Format("{0} / {1}", detailData.ConsumptionCool, detailData.ConsumptionHeat)
                'value text.
                result.Add(New UnitProperties(1, strItemCaption, inputValue, 1, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0340")
                ' The electrical caption text comes from the outdoor property, not from the detail
                ' data.
                result.Add(New UnitProperties(2, strItemCaption, outdoorProperty.ErectricalCaptionOU, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0342")

                ' The running currents are taken as stored, with no conversion or rounding. They
                ' are shown without a unit.
                Dim _ou_AmpereCool As String = detailData.RunningCurrentCool
                Dim _ou_AmpereHeat As String = detailData.RunningCurrentHeat
                result.Add(New UnitProperties(2, strItemCaption, _ou_AmpereCool, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0343")
                result.Add(New UnitProperties(2, strItemCaption, _ou_AmpereHeat, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0344")

                Dim _ou_PowerInputCool As String = getCombineValueAndUnitText(detailData.ConsumptionCool, _fixedUnitkW)
                Dim _ou_PowerInputHeat As String = getCombineValueAndUnitText(detailData.ConsumptionHeat, _fixedUnitkW)
                result.Add(New UnitProperties(2, strItemCaption, _ou_PowerInputCool, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0345")
                result.Add(New UnitProperties(2, strItemCaption, _ou_PowerInputHeat, 0, True))

                Dim _re_EnergyEfficiency As Boolean = False

                Dim _ou_EnergyEfficiencyCap As String = _resourceUtilInstance.GetString("D0045F0026")
                Dim _ou_EnergyEfficiencyHeat As String = _resourceUtilInstance.GetString("D0045F0027")

                ' The rows from here to the ERP class row append the first efficiency suffix
                ' fetched above. The matching rows from 171 on append the second suffix, so a base
                ' caption shared by both blocks, such as the one at 148 and 176, is told apart
                ' only by its suffix.
                strItemCaption = _resourceUtilInstance.GetString("D0001F0348") & " " & _ou_EnergyEfficiencyCap
                result.Add(New UnitProperties(2, strItemCaption, detailData.EER, 0, True))


                ''PDesignOU
                If Not String.IsNullOrEmpty(detailData.PdesignOU) Then
                    ' Optional efficiency rows are added only when their detail text is non-empty,
                    ' so the number of rows in this group can vary from system to system.
                    strItemCaption = _resourceUtilInstance.GetString("D0001F1001") & " " & _ou_EnergyEfficiencyCap
                    result.Add(New UnitProperties(2, strItemCaption, detailData.PdesignOU, 0, True))
                End If

                If Not String.IsNullOrEmpty(detailData.SEER) AndAlso Not _re_EnergyEfficiency Then
                    strItemCaption = _resourceUtilInstance.GetString("D0001F1002") & " " & _ou_EnergyEfficiencyCap
                    result.Add(New UnitProperties(2, strItemCaption, detailData.SEER, 0, True))
                End If

                ''AEER
                If Not String.IsNullOrEmpty(detailData.AEER) Then
                    If _re_EnergyEfficiency Then
                        strItemCaption = _resourceUtilInstance.GetString("D0001F1003") & " " & _ou_EnergyEfficiencyCap
                        result.Add(New UnitProperties(2, strItemCaption, detailData.AEER, 0, True))
                    End If
                End If

                'ERPClassOU
                If Not String.IsNullOrEmpty(detailData.ClassOU) Then
                    strItemCaption = _resourceUtilInstance.GetString("D0001F1004") & " " & _ou_EnergyEfficiencyCap
                    result.Add(New UnitProperties(2, strItemCaption, detailData.ClassOU, 0, True))
                End If

                ' This block opens the second-suffix efficiency rows. COP is always added, and the
                ' later rows follow the same non-empty checks as the first block.
                strItemCaption = _resourceUtilInstance.GetString("D0001F0349") & " " & _ou_EnergyEfficiencyHeat
                result.Add(New UnitProperties(2, strItemCaption, detailData.COP, 0, True))

                ''PDesignIDU
                If Not String.IsNullOrEmpty(detailData.PdesignIDU) Then
                    strItemCaption = _resourceUtilInstance.GetString("D0001F1001") & " " & _ou_EnergyEfficiencyHeat
                    result.Add(New UnitProperties(2, strItemCaption, detailData.PdesignIDU, 0, True))
                End If

                If Not String.IsNullOrEmpty(detailData.SCOP) AndAlso Not _re_EnergyEfficiency Then
                    strItemCaption = _resourceUtilInstance.GetString("D0001F1005") & " " & _ou_EnergyEfficiencyHeat
                    result.Add(New UnitProperties(2, strItemCaption, detailData.SCOP, 0, True))
                End If

                ''ACOP
                If Not String.IsNullOrEmpty(detailData.ACOP) Then
                    If _re_EnergyEfficiency Then
                        strItemCaption = _resourceUtilInstance.GetString("D0001F1006") & " " & _ou_EnergyEfficiencyHeat
                        result.Add(New UnitProperties(2, strItemCaption, detailData.ACOP, 0, True))
                    End If
                End If

                'ERPClassIDU
                If Not String.IsNullOrEmpty(detailData.ClassIDU) Then
                    strItemCaption = _resourceUtilInstance.GetString("D0001F1004") & " " & _ou_EnergyEfficiencyHeat
                    result.Add(New UnitProperties(2, strItemCaption, detailData.ClassIDU, 0, True))
                End If


                strItemCaption = _resourceUtilInstance.GetString("D0001F0350")

                ' The starting current comes from the fixed LC row. Its fourth argument 2 closes
                ' the electrical group opened at the consumption row.
                result.Add(New UnitProperties(2, strItemCaption, LCProp.StartingCurrent, 2, True))

                ' Add outdoor type unit
                strItemCaption = _resourceUtilInstance.GetString("D0001F0221")
                ' Opens the outdoor-type section with a level 0 row that has an empty value.
                result.Add(New UnitProperties(0, strItemCaption, "", 1, True))


                ' Add outdoor type source
                Dim strPropertyValue As String = String.Empty
                ' The model name text depends on the anti-corrosion flag of the placed outdoor
                ' unit, so two units sharing one property can show different names.
                strPropertyValue = outdoorProperty.ModelName(outdoorUnit.AntiCorrosion)
                strItemCaption = _resourceUtilInstance.GetString("D0001F0332")
                result.Add(New UnitProperties(1, strItemCaption, strPropertyValue, 0, True))

                strItemCaption = _resourceUtilInstance.GetString("D0050F0009")
                ' The description comes from the LC table row, not from the outdoor property.
                result.Add(New UnitProperties(1, strItemCaption, LCProp.Ou_Description, 0, True))

                ' The HP row appears only for LC systems, which matches the HP prefix rule used in
                ' the capacity summary.
                If activeSystem.IsLC Then
                    strItemCaption = _resourceUtilInstance.GetString("D0001F0623")
                    result.Add(New UnitProperties(1, strItemCaption, outdoorProperty.CapacityinHP, 0, True))
                End If

                ' The region code is read from the LC table as stored.
                strItemCaption = _resourceUtilInstance.GetString("D0001F0333")
                result.Add(New UnitProperties(1, strItemCaption, LCProp.Ou_RegionCode, 0, True))


                ' Packing dimensions are converted with the Diameter unit type, rounded to one
                ' decimal, and paired with _diameterUnit. The value and its unit text must keep
                ' using the same unit type.
                Dim _ou_EmbalageProfondeur As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, LCProp.Ou_PackingDepth), 1))
                Dim _ou_EmbalageLargeur As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, LCProp.Ou_PackingWidth), 1))
                Dim _ou_EmbalageHauteur As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, LCProp.Ou_PackingHeight), 1))

                strItemCaption = _resourceUtilInstance.GetString("D0001F0351")
                ' The summary reads depth / width / height. The child captions are fetched from
                ' the resource keys in that same order, and the same keys are reused for the unit
                ' dimensions below.
                result.Add(New UnitProperties(1, strItemCaption, String.Format("{0} / {1} / {2}", _ou_EmbalageProfondeur, _ou_EmbalageLargeur, _ou_EmbalageHauteur), 1, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0352")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(_ou_EmbalageProfondeur, _diameterUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0353")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(_ou_EmbalageLargeur, _diameterUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0354")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(_ou_EmbalageHauteur, _diameterUnit), 2, True))


                ' Unit dimensions follow the same conversion, one-decimal rounding and order as
                ' the packing dimensions above.
                Dim strProfondeur As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, LCProp.Ou_UnitDepth), 1))
                Dim strLargeur As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, LCProp.Ou_UnitWidth), 1))
                Dim strHauteur As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, LCProp.Ou_UnitHeight), 1))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0355")
                result.Add(New UnitProperties(1, strItemCaption, String.Format("{0} / {1} / {2}", strProfondeur, strLargeur, strHauteur), 1, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0352")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(strProfondeur, _diameterUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0353")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(strLargeur, _diameterUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0354")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(strHauteur, _diameterUnit), 2, True))

                ' The packed weight and the unit weight are each converted to the document's
                ' weight unit and rounded to one decimal.
                Dim _ou_Weight As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Weight, LCProp.Ou_WeightPacking), 1))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0359")
                result.Add(New UnitProperties(1, strItemCaption, getCombineValueAndUnitText(_ou_Weight, _weightUnit), 0, True))

                Dim _ou_WeightUnit As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Weight, LCProp.Ou_WeightUnit), 1))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0361")
                result.Add(New UnitProperties(1, strItemCaption, getCombineValueAndUnitText(_ou_WeightUnit, _weightUnit), 0, True))
                'Color
                strItemCaption = _resourceUtilInstance.GetString("D0007F0006")
                ' Color is shown as stored in the LC table.
                result.Add(New UnitProperties(1, strItemCaption, LCProp.Ou_Color, 0, True))

                strItemCaption = _resourceUtilInstance.GetString("D0001F0363")
                ' The compressor summary row shows the raw motor value. The child row at 269
                ' repeats it with the kW text from resources.
                result.Add(New UnitProperties(1, strItemCaption, LCProp.Ou_CompressorMotor, 1, True))
                strItemCaption = _resourceUtilInstance.GetString("D0033F0011")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Ou_CompressorType, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0364")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(LCProp.Ou_CompressorMotor, _fixedUnitkW), 2, True))

                ' Outdoor fan air flow is rounded to a whole number after conversion to the
                ' document's air-flow unit.
                Dim _ou_AirFan As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.AirFlow, LCProp.Ou_FanAir), 0))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0365")
                ' The summary joins the raw fan motor value with the rounded air flow. The child
                ' rows add kW and air-flow unit texts respectively.
                result.Add(New UnitProperties(1, strItemCaption, String.Format("{0} / {1}", LCProp.Ou_FanMotor, _ou_AirFan), 1, True))
                strItemCaption = _resourceUtilInstance.GetString("D0033F0011")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Ou_FanType, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0364")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(LCProp.Ou_FanMotor, _fixedUnitkW), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0367")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(_ou_AirFan, _AirFlowUnit), 2, True))

                ' Heat Exchanger.
                strItemCaption = _resourceUtilInstance.GetString("D0001F0368")
                ' The heat exchanger text is shown as stored.
                result.Add(New UnitProperties(1, strItemCaption, LCProp.Ou_HeatExchanger, 0, True))

                Dim refkey = GetBuildRegionKey()
                Dim _Rf As String
                ' In the Japanese build region, the refrigerant key comes from the detail data. In
                ' every other region it comes from the outdoor property's division. Either key
                ' selects an entry whose short system model text is displayed.
                If refkey = FirstRegionKeys.Japanese Then
                    '' When developing Japanese version, we should treat the refrigerant of Japanese as Refriegrantkeys type.
                    _Rf = FixedDatas.Region_ModelEnums.Item(detailData.Refrigerant).SystemModelShort
                Else
                    ' The refrigerant type of the chosen outdoor property's division is used as
                    ' the lookup key.
                    _Rf = FixedDatas.Region_ModelEnums.Item(outdoorProperty.Division.RefrigerantType).SystemModelShort
                End If

                ' The initial refrigerant weight is converted and kept to three decimals, finer
                ' than the one-decimal unit weights.
                Dim _Rf_Weight As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Weight, outdoorProperty.InitialRefrigerant), 3))

                strItemCaption = _resourceUtilInstance.GetString("D0050F0015")
                ' The summary pairs the refrigerant name with its weight, and the two child rows
                ' split them again with the weight unit added.
                result.Add(New UnitProperties(1, strItemCaption, String.Format("{0} / {1}", _Rf, _Rf_Weight), 1, True))
                strItemCaption = _resourceUtilInstance.GetString("D0033F0011")
                result.Add(New UnitProperties(2, strItemCaption, _Rf, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0369")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(_Rf_Weight, _weightUnit), 2, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0370")
                ' The high-pressure switch value is read from the LC table as stored.
                result.Add(New UnitProperties(1, strItemCaption, LCProp.HighPressureSwitch, 0, True))


                '' wiring.
                strItemCaption = _resourceUtilInstance.GetString("D0017F0012")
                ' This is a group heading with an empty value. Its two child rows follow.
                result.Add(New UnitProperties(1, strItemCaption, String.Empty, 1, True))

                ' The same caption template is formatted twice, with "1000m" and "2000m".
                ' String.Format fills any {0} placeholder, and text without one passes through
                ' unchanged.
                strItemCaption = _resourceUtilInstance.GetString("D0001F0374")
                strItemCaption = String.Format(strItemCaption, "1000m")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Ou_WiringUpto1000, 0, True))

                strItemCaption = _resourceUtilInstance.GetString("D0001F0374")
                strItemCaption = String.Format(strItemCaption, "2000m")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Ou_WiringUpto2000, 2, True))

                'Line settings
                Dim strDimComp As String = ""
                ' These stay empty when the system has no main tube, and later rows check for
                ' that.
                Dim strDimLiquide As String = ""
                ' Gas and liquid diameter texts come from the main tube's pipe size, formatted
                ' through the outdoor unit's document.
                If activeSystem.MainTube IsNot Nothing Then
                    strDimComp = FixedDatas.GetPipeDiameterText(outdoorUnit.Document, activeSystem.MainTube.GetPipeSize.Gaz, True)
                    strDimLiquide = FixedDatas.GetPipeDiameterText(outdoorUnit.Document, activeSystem.MainTube.GetPipeSize.Liquid, True)
                End If

                ' A stored length of zero is shown as empty text rather than a converted "0".
                Dim _MaxReelLength As String = _unitSetting.BaseUnitToUnitText(PhysicalUnitType.Length, outdoorProperty.MaxRealLength, False, False)
                ' A zero maximum real length clears the text computed just above.
                If outdoorProperty.MaxRealLength = 0 Then
                    _MaxReelLength = String.Empty
                End If

                ' The minimum real length follows the same zero-means-empty rule as the maximum.
                Dim _MinReelLength As String = _unitSetting.BaseUnitToUnitText(PhysicalUnitType.Length, outdoorProperty.MinRealLength, False, False)
                If outdoorProperty.MinRealLength = 0 Then
                    _MinReelLength = String.Empty
                End If

                strItemCaption = _resourceUtilInstance.GetString("D0044F0029")
                ' Without a main tube, this summary reads " / " because both diameter texts are
                ' empty.
                result.Add(New UnitProperties(1, strItemCaption, String.Format("{0} / {1}", strDimComp, strDimLiquide), 1, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0375")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Ou_GasConnection, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0376")
                ' An empty diameter gets an empty value, so a unit text is never shown alone.
                ' Otherwise the value is the diameter text, a space and _diameterUnit.
                If String.IsNullOrEmpty(strDimComp) Then
                    result.Add(New UnitProperties(2, strItemCaption, String.Empty, 0, True))
                Else
                    result.Add(New UnitProperties(2, strItemCaption, String.Format("{0} {1}", strDimComp, _diameterUnit), 0, True))
                End If


                strItemCaption = _resourceUtilInstance.GetString("D0001F0379")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Ou_LiquidConnection, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0380")
                ' The liquid diameter follows the same empty check as the gas diameter.
                If String.IsNullOrEmpty(strDimLiquide) Then
                    result.Add(New UnitProperties(2, strItemCaption, String.Empty, 0, True))
                Else
                    result.Add(New UnitProperties(2, strItemCaption, String.Format("{0} {1}", strDimLiquide, _diameterUnit), 0, True))
                End If


                ' The length rows pass possibly empty texts to getCombineValueAndUnitText along
                ' with the length unit.
                strItemCaption = _resourceUtilInstance.GetString("D0001F0384")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(_MaxReelLength, _lengthUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0624")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(_MinReelLength, _lengthUnit), 2, True))

                ' Scale: dBA
                strItemCaption = _resourceUtilInstance.GetString("D0001F0398")
                ' Sound values from the LC table are shown as stored, with no unit conversion.
                result.Add(New UnitProperties(1, strItemCaption, LCProp.Ou_SoundPuressure, 1, True))
                strItemCaption = _resourceUtilInstance.GetString("D0045F0026")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Ou_SoundPuressureCool, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0005F0151")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Ou_SoundPuressureHeat, 2, True))

                ' Scale: dBg

                strItemCaption = _resourceUtilInstance.GetString("D0001F0400")
                ' Sound power rows use the same captions for their child rows as the sound
                ' pressure rows above.
                result.Add(New UnitProperties(1, strItemCaption, LCProp.Ou_SoundPower, 1, True))
                strItemCaption = _resourceUtilInstance.GetString("D0045F0026")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Ou_SoundPowerCool, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0005F0151")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Ou_SoundPowerHeat, 2, True))


                '' Get temperature.
                Dim Toper_cool_min As String = String.Empty
                ' Each temperature text stays empty unless its GetTempMinMax call succeeds.
                Dim Toper_cool_max As String = String.Empty
                Dim Toper_heat_min As String = String.Empty
                Dim Toper_heat_max As String = String.Empty
                ' These two variables are shared by the cooling and heating lookups, and each
                ' successful call overwrites them.
                Dim TMIN_TMAX As Decimal = 0D
                Dim TMAX As Decimal = 0D

                ' When the cooling lookup succeeds, its minimum and maximum are converted to
                ' temperature text through the document's unit settings.
                If Me.GetTempMinMax(UnitPropertiesCreator.OperatingTemperatures.Cooling, outdoorProperty, TMIN_TMAX, TMAX) Then
                    Toper_cool_min = activeSystem.Document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.Temperature, TMIN_TMAX, False, False)
                    Toper_cool_max = activeSystem.Document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.Temperature, TMAX, False, False)
                End If

                ' The heating texts are set only from this second call. If it fails, they stay
                ' empty even though TMIN_TMAX and TMAX may still hold values.
                If Me.GetTempMinMax(UnitPropertiesCreator.OperatingTemperatures.Heating, outdoorProperty, TMIN_TMAX, TMAX) Then
                    Toper_heat_min = activeSystem.Document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.Temperature, TMIN_TMAX, False, False)
                    Toper_heat_max = activeSystem.Document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.Temperature, TMAX, False, False)
                End If

                strItemCaption = _resourceUtilInstance.GetString("D0001F0403")

                ' The result has the form "coolMin - coolMax / heatMin - heatMax". When only
                ' heating succeeds, it reads " -  / a - b".
                result.Add(New UnitProperties(1, strItemCaption, String.Format("{0} - {1} / {2} - {3}", Toper_cool_min, Toper_cool_max, Toper_heat_min, Toper_heat_max), 1, True))
                strItemCaption = _resourceUtilInstance.GetString("D0045F0026")
                ' The cooling and heating child rows repeat the ranges joined by "to".
                result.Add(New UnitProperties(2, strItemCaption, String.Format("{0} to {1}", Toper_cool_min, Toper_cool_max), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0045F0027")
                result.Add(New UnitProperties(2, strItemCaption, String.Format("{0} to {1}", Toper_heat_min, Toper_heat_max), 0, True))

                strItemCaption = _resourceUtilInstance.GetString("D0001F0404")

                ' The four single-limit rows append the temperature unit text after a space, even
                ' when the value text is empty.
                result.Add(New UnitProperties(2, strItemCaption, String.Format("{0} {1}", Toper_cool_min, _temperatureUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0405")
                result.Add(New UnitProperties(2, strItemCaption, String.Format("{0} {1}", Toper_cool_max, _temperatureUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0406")
                result.Add(New UnitProperties(2, strItemCaption, String.Format("{0} {1}", Toper_heat_min, _temperatureUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0407")
                result.Add(New UnitProperties(2, strItemCaption, String.Format("{0} {1}", Toper_heat_max, _temperatureUnit), 2, True))

                ' The number of units and the series come from the LC table. The series row closes
                ' the outdoor-type section.
                strItemCaption = _resourceUtilInstance.GetString("D0001F0414")
                result.Add(New UnitProperties(1, strItemCaption, LCProp.Ou_NoUnits, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0415")
                result.Add(New UnitProperties(1, strItemCaption, LCProp.Ou_Series, 2, True))

                ' Add indoor type unit
                strItemCaption = _resourceUtilInstance.GetString("D0001F0222")
                ' Opens the indoor section. From here on, values mix the indoor property, the
                ' indoor unit and indoor-prefixed LCProp members.
                result.Add(New UnitProperties(0, strItemCaption, "", 1, True))

                strItemCaption = _resourceUtilInstance.GetString("D0001F0332")
                ' The model name and type name come from the first indoor unit's master property.
                result.Add(New UnitProperties(1, strItemCaption, indoorProperty.ModelName, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0050F0009")
                ' The type name is read through the indoor property's Division.
                result.Add(New UnitProperties(1, strItemCaption, indoorProperty.Division.TypeName, 0, True))

                ' As with the outdoor unit, the HP row appears only for LC systems.
                If activeSystem.IsLC Then
                    strItemCaption = _resourceUtilInstance.GetString("D0001F0623")
                    result.Add(New UnitProperties(1, strItemCaption, indoorProperty.CapacityinHP, 0, True))
                End If

                strItemCaption = _resourceUtilInstance.GetString("D0001F0424")
                ' This group's summary and its three child rows are read from the LC table without
                ' conversion.
                result.Add(New UnitProperties(1, strItemCaption, LCProp.Iu_AppearanceMainUnit, 1, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0425")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Iu_AppearanceMainUnit, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0426")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Iu_PanelModel, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0427")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Iu_PanelColor, 2, True))

                ' Main unit and panel dimensions are converted with the Diameter unit type and
                ' rounded to one decimal.
                Dim strHauteurEmpl As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, LCProp.Iu_Height), 1))
                Dim strLargeurEmpl As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, LCProp.Iu_Width), 1))
                Dim strProfondeurEmpl As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, LCProp.Iu_Depth), 1))

                ' The panel dimensions use the same conversion and rounding as the main unit.
                Dim strHauteurPan As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, LCProp.PanelHeight), 1))
                Dim strLargeurPan As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, LCProp.PanelWidth), 1))
                Dim strProfondeurPan As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, LCProp.PanelDepth), 1))

                strItemCaption = _resourceUtilInstance.GetString("D0001F0428")

                ' The summary reads height / width / depth for the main unit, then the same for
                ' the panel. The child captions that follow use the dimension keys in the same
                ' height, width, depth order.
                Dim strDimensions As String = String.Format("{0} / {1} / {2}, {3} / {4} / {5}", strHauteurEmpl, strLargeurEmpl, strProfondeurEmpl, strHauteurPan, strLargeurPan, strProfondeurPan)

                result.Add(New UnitProperties(1, strItemCaption, strDimensions, 1, True))
                ' The caption keys here run in the reverse order of the outdoor dimension rows,
                ' because the indoor values are listed height first.
                strItemCaption = _resourceUtilInstance.GetString("D0001F0354")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(strHauteurEmpl, _diameterUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0353")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(strLargeurEmpl, _diameterUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0352")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(strProfondeurEmpl, _diameterUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0432")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(strHauteurPan, _diameterUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0433")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(strLargeurPan, _diameterUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0434")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(strProfondeurPan, _diameterUnit), 2, True))

                ' Poids
                Dim strPoidsEmpl As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Weight, LCProp.Iu_Weight), 1))
                ' The panel weight is converted and rounded on its own for its child row.
                Dim strPoidsPan As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Weight, LCProp.PanelWeight), 1))
                ' The total is summed in base units before conversion and rounding, so it can
                ' differ from the sum of the displayed parts. For example, with a factor of 1,
                ' weights 12.34 and 3.33 show as 12.3 and 3.3, while the total shows 15.7.
                Dim strPoidsTotal As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Weight, LCProp.Iu_Weight + LCProp.PanelWeight), 1))

                strItemCaption = _resourceUtilInstance.GetString("D0001F0435")
                ' The total weight row opens the group, and the main unit and panel weights follow
                ' as its child rows.
                result.Add(New UnitProperties(1, strItemCaption, getCombineValueAndUnitText(strPoidsTotal, _weightUnit), 1, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0425")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(strPoidsEmpl, _weightUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0437")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(strPoidsPan, _weightUnit), 2, True))

                ' Heat exchanger
                strItemCaption = _resourceUtilInstance.GetString("D0001F0368")
                ' The indoor heat exchanger and soundproofing texts are shown as stored.
                result.Add(New UnitProperties(1, strItemCaption, LCProp.Iu_HeatExchanger, 0, True))

                strItemCaption = _resourceUtilInstance.GetString("D0001F0439")
                result.Add(New UnitProperties(1, strItemCaption, LCProp.Iu_SoundProof, 0, True))

                'Fan group
                Dim _A_high As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.AirFlow, LCProp.Iu_AirHigh), 0))
                ' All five fan speeds are converted to the air-flow unit and rounded to whole
                ' numbers.
                Dim _A_midplus As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.AirFlow, LCProp.Iu_AirMidPlus), 0))
                Dim _A_mid As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.AirFlow, LCProp.Iu_AirMid), 0))
                Dim _A_lowplus As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.AirFlow, LCProp.Iu_AirLowPlus), 0))
                Dim _A_low As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.AirFlow, LCProp.Iu_AirLow), 0))

                ' The external static pressures are converted to the document's pressure unit and
                ' rounded to whole numbers.
                Dim _ExternalStaticPressureFactory As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Pressure, LCProp.Iu_ExternalStaticPressureFactory), 0))
                Dim _ExternalStaticPressure As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Pressure, LCProp.Iu_ExternalStaticPressure), 0))

                ' The fan motor output is formatted without unit conversion, and its child row at
                ' 520 shows it without a unit.
                Dim _FanMotorOutput As String = getNumericValueText(LCProp.Iu_FanMotorOutput)

                ' The summary lists the five air flows from high to low, followed by the fan motor
                ' output after a comma.
                Dim strGroup As String = String.Format("{0} / {1} / {2} / {3} / {4}, {5}", _A_high, _A_midplus, _A_mid, _A_lowplus, _A_low,
                                                       _FanMotorOutput)

                ' The child rows of this group go from fan type through each air-flow speed to the
                ' two pressure rows. The last pressure row closes the group.
                strItemCaption = _resourceUtilInstance.GetString("D0001F0440")
                result.Add(New UnitProperties(1, strItemCaption, strGroup, 1, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0441")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Iu_FanType, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0442")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(_A_high, _AirFlowUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0551")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(_A_midplus, _AirFlowUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0443")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(_A_mid, _AirFlowUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0552")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(_A_lowplus, _AirFlowUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0444")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(_A_low, _AirFlowUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0445")
                result.Add(New UnitProperties(2, strItemCaption, _FanMotorOutput, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0446")
                ' Each pressure row appends _pressureUnit, matching the Pressure conversion used
                ' above.
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(_ExternalStaticPressureFactory, _pressureUnit), 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0447")
                result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(_ExternalStaticPressure, _pressureUnit), 2, True))

                strItemCaption = _resourceUtilInstance.GetString("D0001F0449")
                result.Add(New UnitProperties(1, strItemCaption, LCProp.Iu_AirFilter, 0, True))

                strItemCaption = _resourceUtilInstance.GetString("D0001F0450")
                result.Add(New UnitProperties(1, strItemCaption, LCProp.Iu_Controller, 0, True))

                ' When the indoor unit has no connected tube, the whole connection group is left
                ' out.
                Dim tubeSize = indoorUnit.GetConnectTube
                If (tubeSize IsNot Nothing) Then
                    Dim pipeSize = tubeSize.GetPipeSize()
                    ' The gas and liquid diameter texts are formatted through the indoor unit's
                    ' document, and the unit text is added later with a space.
                    Dim _strConnectionGaz As String = FixedDatas.GetPipeDiameterText(indoorUnit.Document, pipeSize.Gaz, True)
                    Dim _strConnectionLiquid As String = FixedDatas.GetPipeDiameterText(indoorUnit.Document, pipeSize.Liquid, True)
                    ' The drain lift is converted with the Diameter unit type and rounded to one
                    ' decimal. The drain diameter is shown as stored.
                    Dim _Iu_DrainLift As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.Diameter, LCProp.DrainLift), 1))

                    strItemCaption = _resourceUtilInstance.GetString("D0044F0029")
                    ' The summary reads gas / liquid / drain diameter. Unlike the outdoor pipe
                    ' rows, the gas and liquid child rows always append the unit, since these
                    ' texts come from an existing tube.
                    result.Add(New UnitProperties(1, strItemCaption, String.Format("{0} / {1} / {2}", _strConnectionGaz, _strConnectionLiquid, LCProp.DrainDiameter), 1, True))
                    strItemCaption = _resourceUtilInstance.GetString("D0001F0376")
                    result.Add(New UnitProperties(2, strItemCaption, String.Format("{0} {1}", _strConnectionGaz, _diameterUnit), 0, True))
                    strItemCaption = _resourceUtilInstance.GetString("D0001F0380")
                    result.Add(New UnitProperties(2, strItemCaption, String.Format("{0} {1}", _strConnectionLiquid, _diameterUnit), 0, True))
                    strItemCaption = _resourceUtilInstance.GetString("D0001F0453")
                    result.Add(New UnitProperties(2, strItemCaption, LCProp.DrainDiameter, 0, True))
                    strItemCaption = _resourceUtilInstance.GetString("D0001F0454")
                    result.Add(New UnitProperties(2, strItemCaption, getCombineValueAndUnitText(_Iu_DrainLift, _diameterUnit), 2, True))
                End If

                ' Scale: dBA
                strItemCaption = _resourceUtilInstance.GetString("D0001F0455")
                ' Indoor sound pressure levels from the LC table are shown as stored, one child
                ' row per fan speed.
                result.Add(New UnitProperties(1, strItemCaption, LCProp.Iu_SoundPressureLevel, 1, True))
                strItemCaption = _resourceUtilInstance.GetString("D0036F0005")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Iu_SoundPressureHi, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0005F0079")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Iu_SoundPressureMidPlus, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0036F0006")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Iu_SoundPressureMid, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0005F0081")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Iu_SoundPressureLowPlus, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0036F0007")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Iu_SoundPressureLow, 2, True))


                ' Scale: dBg
                strItemCaption = _resourceUtilInstance.GetString("D0001F0456")
                ' Sound power levels reuse the speed captions of the sound pressure group.
                result.Add(New UnitProperties(1, strItemCaption, LCProp.Iu_SoundPowerLevel, 1, True))
                strItemCaption = _resourceUtilInstance.GetString("D0036F0005")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Iu_SoundPowerHi, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0005F0079")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Iu_SoundPowerMidPlus, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0036F0006")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Iu_SoundPowerMid, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0005F0081")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Iu_SoundPowerLowPlus, 0, True))
                strItemCaption = _resourceUtilInstance.GetString("D0036F0007")
                result.Add(New UnitProperties(2, strItemCaption, LCProp.Iu_SoundPowerLow, 2, True))

                ' The indoor series row closes the indoor section and the detailed branch.
                strItemCaption = _resourceUtilInstance.GetString("D0001F0415")
                result.Add(New UnitProperties(1, strItemCaption, LCProp.Iu_Series, 2, True))
            Else
                ' In simple mode the only row is the high indoor air flow, placed at level 0 with
                ' the air-flow unit.
                Dim _A_high As String = getNumericValueText(Math.Round(_unitSetting.BaseUnitToUnit(PhysicalUnitType.AirFlow, LCProp.Iu_AirHigh), 0))
                strItemCaption = _resourceUtilInstance.GetString("D0001F0442")
                result.Add(New UnitProperties(0, strItemCaption, getCombineValueAndUnitText(_A_high, _AirFlowUnit), 0, True))
            End If
            ' Returns the filled list in either mode. Each earlier exit returned it empty.
            Return result
        End Function

    End Class

End Class
