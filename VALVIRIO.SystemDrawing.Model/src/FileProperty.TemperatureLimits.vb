' Works out, applies and checks the temperature limits for the dialog's design-condition controls.
' The cooling value-changed handlers keep indoor and fresh-air DB, WB and RH consistent through
' _calcTemp. They share the _dataLoading flag so that one handler's write does not set off the
' others again. DesignConditionNumericUpDown_ValueChanged and _tempCtrlCombo_SelectedIndexChanged
' map a control to a DesignConditionTypes value, get min and max from SetLimitTemp, and pass them
' to TextTools.CheckDesignConditions. RefreshLimitTemp runs that check again for every nested
' numeric control. GetNewFixedOutdoorUnit picks a catalogue outdoor unit by capacity, which the
' high-ambient range lookups use when the system has no typical unit.
Partial Public Class FileProperty
    Inherits DialogBaseBase

    ''' <summary>
    ''' Returns a room or fresh-air design value in display units. While the condition tab is shown,
    ''' the value comes straight from its numeric control. Otherwise it is read from the active
    ''' system's stored conditions and converted from base units. A column not listed in either
    ''' Select falls through to 0. allFreshAir is not read.
    ''' </summary>
    Private Function GetInitRoomTemperature(ByVal allFreshAir As Boolean, ByVal col As RoomCols) As Decimal

        ' The tab's presence decides the source, so the numeric controls only count as live input
        ' while the tab is attached to _propertyTab.
        If _propertyTab.TabPages.Contains(_conditionTabPage) Then
            Select Case col
                Case RoomCols.DB
                    Return _intCoolDBNumeric.Value
                Case RoomCols.WB
                    Return _intCoolWBNumeric.Value
                Case RoomCols.RH
                    Return _intCoolRHNumeric.Value
                Case RoomCols.DBHeat
                    Return _intHeatDBNumeric.Value
                Case RoomCols.AFADB_C
                    Return _afaCoolDBNumeric.Value
                Case RoomCols.AFAWB
                    Return _afaCoolWBNumeric.Value
                Case RoomCols.AFARH
                    Return _afaRHNumeric.Value
                Case RoomCols.AFADB_H
                    Return _afaHeatDBNumeric.Value
            End Select
        Else
            Select Case col
                Case RoomCols.DB
                    Return CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, _activeSystem.InnerDesignCondition.DB.Cooling)
                Case RoomCols.WB
                    Return CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, _activeSystem.InnerDesignCondition.WB.Cooling)
                Case RoomCols.RH
                    ' RH takes the stored DB and WB in base units, as they are held, with no
                    ' conversion to display units first.
                    Return _calcTemp.CalcRH(_activeSystem.InnerDesignCondition.DB.Cooling, _activeSystem.InnerDesignCondition.WB.Cooling, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False)
                Case RoomCols.DBHeat
                    Return CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, _activeSystem.InnerDesignCondition.DB.Heating)
                Case RoomCols.AFADB_C
                    Return CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, _activeSystem.FreshAirCondition.DB.Cooling)
                Case RoomCols.AFAWB
                    Return CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, _activeSystem.FreshAirCondition.WB.Cooling)
                Case RoomCols.AFARH
                    ' RH has no temperature unit, so the stored fresh-air RH is returned without
                    ' conversion.
                    Return _activeSystem.FreshAirCondition.RH.Cooling
                Case RoomCols.AFADB_H
                    Return CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, _activeSystem.FreshAirCondition.DB.Heating)
            End Select
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Scans FixedDatas.OutdoorUnits in list order and keeps only ODU or OU types enabled for the
    ''' document's second region, cycle and the division key. When preAnticorrosion is set, only
    ''' anti-corrosion units pass. A preCapacity above 0 picks the first passing unit whose
    ''' CapacityCode is at least preCapacity, and falls back to the largest unit seen. A preCapacity
    ''' of 0 or less picks the first passing unit. Returns Nothing if no unit passes.
    ''' </summary>
    Public Function GetNewFixedOutdoorUnit(ByVal ts As TubingSystem, ByVal systemDivision As FixedSystemDivision, ByVal preCapacity As Decimal, ByVal preAnticorrosion As Boolean) As FixedOutdoorUnit
        Dim result As FixedOutdoorUnit = Nothing

        Dim targetCapacityMoreFix As FixedOutdoorUnit = Nothing
        Dim targetCapacityMoreUnRegister As FixedOutdoorUnit = Nothing

        ' The enum values are passed as their integer text, which is the form EnableOu takes for
        ' its keys here.
        Dim regionText As String = CInt(ts.Document.Properties.SecondRegion).ToString
        Dim cycleText As String = CInt(ts.Document.Properties.Cycle).ToString
        Dim systemText As String = systemDivision.Key.ToString

        For Each fixOutdoorUnit As FixedOutdoorUnit In FixedDatas.OutdoorUnits
            If fixOutdoorUnit.EnableOu(regionText, cycleText, systemText, "") Then
                If fixOutdoorUnit.TypeEnum = ProductsType.ODU OrElse
                    fixOutdoorUnit.TypeEnum = ProductsType.OU Then
                    ' Without anticorrosion every unit passes. With it, only units flagged
                    ' IsAntiCorrosion pass.
                    If (preAnticorrosion AndAlso fixOutdoorUnit.IsAntiCorrosion) OrElse Not preAnticorrosion Then
                        If preCapacity > 0 Then
                            ' Picks the first match in list order, not the smallest match. With
                            ' capacities listed as 12, 10, 8 and preCapacity 9, the unit with 12
                            ' is picked.
                            If targetCapacityMoreFix Is Nothing AndAlso fixOutdoorUnit.CapacityCode >= preCapacity Then
                                targetCapacityMoreFix = fixOutdoorUnit
                            End If

                            ' Tracks the largest CapacityCode. The strict > keeps the earlier unit
                            ' when two tie.
                            If targetCapacityMoreUnRegister Is Nothing Then
                                targetCapacityMoreUnRegister = fixOutdoorUnit
                            ElseIf fixOutdoorUnit.CapacityCode > targetCapacityMoreUnRegister.CapacityCode Then
                                targetCapacityMoreUnRegister = fixOutdoorUnit
                            End If
                        ElseIf targetCapacityMoreFix Is Nothing Then
                            targetCapacityMoreFix = fixOutdoorUnit
                        End If
                    End If
                End If
            End If
        Next

        ' Fallback when nothing reaches preCapacity. With capacities 8, 10, 12 and preCapacity 14,
        ' no unit matches, so the unit with 12 is returned.
        If targetCapacityMoreFix Is Nothing AndAlso targetCapacityMoreUnRegister IsNot Nothing Then
            targetCapacityMoreFix = targetCapacityMoreUnRegister
        End If

        If targetCapacityMoreFix IsNot Nothing Then result = targetCapacityMoreFix

        Return result
    End Function

    ''' <summary>
    ''' Builds the high-ambient wet-bulb range in display units for the chosen division. Result is
    ''' set True only when a unit is found and both of its limits are nonzero, and VariantObject
    ''' then carries that unit.
    ''' </summary>
    Private Function GetHAWBTempRange(ByVal ts As TubingSystem, ByVal div As FixedSystemDivision) As NumericRange
        Dim numRange As New NumericRange

        ' With no high-ambient division set, the empty range goes back as it was created.
        If _hAmbientDivision Is Nothing Then Return numRange

        Dim hAWBOutdoorUnit As FixedOutdoorUnit = Nothing
        ' The active system's own typical unit is used only when the tubing system matches the
        ' division, the anti-corrosion checkbox and the high-ambient state, and the _hAmbient flag
        ' is on.
        If _activeSystem IsNot Nothing AndAlso ts.SystemDivisionKey = div.Key AndAlso ts.AntiCorrosion = Me._antiCorrosionCheckBox.Checked AndAlso ts.IsHighAmbient AndAlso _hAmbient Then
            hAWBOutdoorUnit = _activeSystem.GetTypicalFixedOutdoorUnit
        End If

        If hAWBOutdoorUnit Is Nothing Then
            ' Otherwise the first catalogue unit that fits is taken, since capacity 0 turns off
            ' capacity matching in GetNewFixedOutdoorUnit.
            hAWBOutdoorUnit = GetNewFixedOutdoorUnit(ts, div, 0, Me._antiCorrosionCheckBox.Checked)
        End If

        If hAWBOutdoorUnit IsNot Nothing Then
            ' A zero on either bound means the unit has no high-ambient WB range, so the range
            ' stays unset.
            If hAWBOutdoorUnit.HighAmbientWBMin <> 0 AndAlso hAWBOutdoorUnit.HighAmbientWBMax <> 0 Then

                numRange.Min = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, hAWBOutdoorUnit.HighAmbientWBMin)
                numRange.Max = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, hAWBOutdoorUnit.HighAmbientWBMax)
                numRange.VariantObject = hAWBOutdoorUnit
                numRange.Result = True
            End If
        End If

        Return numRange
    End Function

    ''' <summary>
    ''' Same selection as GetHAWBTempRange, but it reads the unit's high-ambient dry-bulb bounds.
    ''' </summary>
    Private Function GetHADBTempRange(ByVal ts As TubingSystem, ByVal div As FixedSystemDivision) As NumericRange
        Dim numRange As New NumericRange

        If _hAmbientDivision Is Nothing Then Return numRange

        Dim hADBOutdoorUnit As FixedOutdoorUnit = Nothing
        ' The same five conditions pick the active system's typical unit over a catalogue lookup.
        If _activeSystem IsNot Nothing AndAlso ts.SystemDivisionKey = div.Key AndAlso ts.AntiCorrosion = Me._antiCorrosionCheckBox.Checked AndAlso ts.IsHighAmbient AndAlso _hAmbient Then
            hADBOutdoorUnit = _activeSystem.GetTypicalFixedOutdoorUnit
        End If

        If hADBOutdoorUnit Is Nothing Then
            hADBOutdoorUnit = GetNewFixedOutdoorUnit(ts, div, 0, Me._antiCorrosionCheckBox.Checked)
        End If

        If hADBOutdoorUnit IsNot Nothing Then
            ' The range is filled only when both DB bounds are nonzero.
            If hADBOutdoorUnit.HiAmbientDBMin <> 0 AndAlso hADBOutdoorUnit.HiAmbientDBMax <> 0 Then

                numRange.Min = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, hADBOutdoorUnit.HiAmbientDBMin)
                numRange.Max = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, hADBOutdoorUnit.HiAmbientDBMax)
                numRange.VariantObject = hADBOutdoorUnit
                numRange.Result = True
            End If
        End If

        Return numRange
    End Function

    ''' <summary>
    ''' Narrows min and max, passed ByRef, for one condition type. The calls run in order: the
    ''' catalogue limits from GetDesignConditionMinMax, then a per-indoor-unit intersection when
    ''' flex-air checking is on, then a full override from the DX-kit table when TCTC is selected.
    ''' Callers pass Double.MaxValue to mean no limit and get it back the same way. freshAir is not
    ''' read.
    ''' </summary>
    Private Sub SetLimitTemp(ByVal fdiv As FixedSystemDivision,
                                               ByVal type As DesignConditionTypes, ByRef min As Double,
                                               ByRef max As Double,
                                               ByVal freshAir As Boolean,
                                               ByVal isHighAmbient As Boolean)

        ' The master outdoor unit, the limit overrides and the unit setting all come from
        ' _activeSystem, so it must be set before this runs.
        Dim ou As FixedOutdoorUnit = _activeSystem.GetSystemOuMaster
        Dim lOverride As LimitOverrides = _activeSystem.LimitOverrides
        Dim un As UnitSetting = _activeSystem.Document.UnitSetting
        Dim cDB As Decimal = 0

        ' This is set True here, so every block it guards runs.
        Dim isTw081S1Enable As Boolean = True

        Dim maxValue As Decimal = 999999
        If min = Double.MaxValue Then min = maxValue
        If max = Double.MaxValue Then max = maxValue

        ' Some limits depend on a second reading. Indoor WB cooling is checked against the outdoor
        ' cooling DB control, and outdoor DB cooling against the _intCoolWBNumeric control. Every
        ' other type passes 0.
        Select Case type
            Case DesignConditionTypes.IndoorWBCooling
                cDB = TextTools.GetNumValue(_outCoolDBNumeric, False)

            Case DesignConditionTypes.OutDoorDBCooling
                cDB = TextTools.GetNumValue(_intCoolWBNumeric, False)

        End Select

        If isTw081S1Enable Then
            ' Only intake-air heating under the new AFA logic passes the control board count.
            ' Indoor DB heating passes the active system itself. Every other type passes neither.
            If type = DesignConditionTypes.IntakeAirDBHeating AndAlso Not _activeSystem Is Nothing AndAlso _activeSystem.ApplyUTypeAFA_NewLogic Then
                FixedDatas.GetDesignConditionMinMax(type, cDB, fdiv, ou, lOverride, un, min, max,
                                 isHighAmbient, _activeSystem.ControlBoardCount(False), Nothing, False)

            ElseIf type = DesignConditionTypes.IndoorDBHeating Then
                FixedDatas.GetDesignConditionMinMax(type, cDB, fdiv, ou, lOverride, un, min, max, isHighAmbient, 0, _activeSystem, False)
            Else
                FixedDatas.GetDesignConditionMinMax(type, cDB, fdiv, ou, lOverride, un, min, max, isHighAmbient, 0, Nothing, False)
            End If
        End If

        ' With flex-air checking on, each indoor unit's table can tighten the range further. A min
        ' is raised to cMin and a max is lowered to cMax, so the result is the intersection across
        ' all units. For example, min 10 and max 43 against cMin 15 and cMax 40 give 15 and 40.
        If Not _activeSystem Is Nothing AndAlso _activeSystem.IsEnableFlexAirTempCheck(fdiv) Then
            Dim cMin As Decimal = 0
            Dim cMax As Decimal = 0

            If type = DesignConditionTypes.OutDoorDBCooling Then
                Dim cDBInternal As Decimal = TextTools.GetNumValue(_intCoolDBNumeric, False)
                Dim cWBInternal As Decimal = TextTools.GetNumValue(_intCoolWBNumeric, False)

                If isTw081S1Enable Then
                    ' Both the indoor-DB and indoor-WB tables constrain outdoor DB. Each unit is
                    ' checked against both, and each returned pair is applied only when the lookup
                    ' returns True.
                    For Each idu As IndoorUnit In _activeSystem.IndoorUnits
                        If FixedDatas.GetGetMaxParamsFlexAirIDB_ODB(fdiv, ou, idu.Master(False).Key,
                                                             cDBInternal, cMin, cMax) Then
                            min = If(min < Convert.ToDouble(cMin), Convert.ToDouble(cMin), min)
                            max = If(max > Convert.ToDouble(cMax), Convert.ToDouble(cMax), max)
                        End If
                    Next

                    For Each idu As IndoorUnit In _activeSystem.IndoorUnits
                        If FixedDatas.GetGetMaxParamsFlexAirIWB_ODB(fdiv, ou, idu.Master(False).Key,
                                                             cWBInternal, cMin, cMax) Then
                            min = If(min < Convert.ToDouble(cMin), Convert.ToDouble(cMin), min)
                            max = If(max > Convert.ToDouble(cMax), Convert.ToDouble(cMax), max)
                        End If
                    Next
                End If

            ElseIf type = DesignConditionTypes.IndoorDBCooling Then
                ' Indoor DB cooling is limited by the current outdoor cooling DB, checked against
                ' each indoor unit's master key.
                Dim cDBExternal As Decimal = TextTools.GetNumValue(_outCoolDBNumeric, False)
                If isTw081S1Enable Then
                    For Each idu As IndoorUnit In _activeSystem.IndoorUnits
                        If FixedDatas.GetGetMaxParamsFlexAirODB_IDB(fdiv, ou, idu.Master(False).Key,
                                                             cDBExternal, cMin, cMax) Then
                            min = If(min < Convert.ToDouble(cMin), Convert.ToDouble(cMin), min)
                            max = If(max > Convert.ToDouble(cMax), Convert.ToDouble(cMax), max)
                        End If
                    Next
                End If
            ElseIf type = DesignConditionTypes.IndoorWBCooling Then
                ' The lookup reads the outdoor cooling DB control.
                Dim cWBExternal As Decimal = TextTools.GetNumValue(_outCoolDBNumeric, False)

                If isTw081S1Enable Then
                    For Each idu As IndoorUnit In _activeSystem.IndoorUnits
                        If FixedDatas.GetGetMaxParamsFlexAirODB_IWB(fdiv, ou, idu.Master(False).Key,
                                                             cWBExternal, cMin, cMax) Then
                            min = If(min < Convert.ToDouble(cMin), Convert.ToDouble(cMin), min)
                            max = If(max > Convert.ToDouble(cMax), Convert.ToDouble(cMax), max)
                        End If
                    Next
                End If
            End If
        End If

        ' The guards make SelectedItem safe to compare: the list must be non-empty, the index must
        ' be in range, and an item must be selected.
        If _dxSelectCombo.Items.Count >= 1 AndAlso _dxSelectCombo.Items.Count > _dxSelectCombo.SelectedIndex AndAlso _dxSelectCombo.SelectedIndex >= 0 AndAlso _dxSelectCombo.SelectedItem IsNot Nothing Then
            If _dxSelectCombo.SelectedItem = DxIFType.TCTC Then
                ' The TCTC DX-kit table replaces the limits rather than intersecting them, and it
                ' runs last, so it wins. Pairs 0/1, 2/3 and 4/5 are min/max for indoor DB cooling,
                ' indoor WB cooling and indoor DB heating. Other types keep the limits computed
                ' above.
                Dim limitArr() As Decimal = FixedDatas.GetTubingSystemUSeriesDxKitTemperature(GetZoningTemperatureControlTCTC(), _hAmbient, Nothing)
                If type = DesignConditionTypes.IndoorDBCooling Then
                    min = limitArr(0)
                    max = limitArr(1)
                ElseIf type = DesignConditionTypes.IndoorWBCooling Then
                    min = limitArr(2)
                    max = limitArr(3)
                ElseIf type = DesignConditionTypes.IndoorDBHeating Then
                    min = limitArr(4)
                    max = limitArr(5)
                End If
            End If
        End If

        ' Any bound still at the sentinel is turned back into Double.MaxValue, so callers see "no
        ' limit" in their own form.
        If min = maxValue Then min = Double.MaxValue
        If max = maxValue Then max = Double.MaxValue

    End Sub

    ''' <summary>
    ''' Checks every design-condition control again by calling the value-changed handler for each
    ''' NumericUpDown one GroupBox level inside the temperature group box. Nothing happens while the
    ''' condition tab is detached.
    ''' </summary>
    Private Sub RefreshLimitTemp()
        If _propertyTab.TabPages.Contains(_conditionTabPage) Then
            For Each ctrl As Control In _temperatureGroupBox.Controls
                If TypeOf ctrl Is GroupBox Then
                    For Each currctrl As Control In ctrl.Controls
                        If TypeOf currctrl Is NumericUpDown Then
                            ' A Nothing EventArgs is enough because the handler reads only sender.
                            DesignConditionNumericUpDown_ValueChanged(currctrl, Nothing)
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the zoning temperature control choices for the selected system division. VB Select
    ''' Case does not fall through, so the empty cases (Europe, Middle East, Global, India, Africa)
    ''' go on to the rebuild. North America, China, Japanese and any other region return first and
    ''' leave the list as it is.
    ''' </summary>
    Private Sub ResetZoningTempCotrolsComboBoxItem()
        Select Case GetBuildRegionKey()

            Case FirstRegionKeys.Europe
            Case FirstRegionKeys.MiddleEast
            Case FirstRegionKeys.NorthAmerica
                Return
            Case FirstRegionKeys.[Global]
            Case FirstRegionKeys.China
                Return
            Case FirstRegionKeys.Japanese
                Return
            Case FirstRegionKeys.India
            Case FirstRegionKeys.Africa
            Case Else
                Return

        End Select

        Dim div As FixedSystemDivision = TryCast(_typeComboBox.SelectedItem, FixedSystemDivision)

        If div IsNot Nothing Then
            ' The selection is saved before Clear, which drops it, so it can be restored if it is
            ' still offered.
            Dim temp As Object = _tempCtrlCombo.SelectedItem
            _tempCtrlCombo.Items.Clear()

            ' The category sets the choices. The listed SMMS, XCT and SHRM_u categories get four
            ' modes. SHRM_e and XCT heat recovery get only TA. Every other category gets TA and
            ' DDC.
            Select Case div.SystemCategoryKey
                Case SystemTypeKeys.SMMS_Infinity_SystemCategory, SystemTypeKeys.XCT_CoolingOnly, SystemTypeKeys.XCT_HeatPump, SystemTypeKeys.SMMS_u_SystemCategory, SystemTypeKeys.SMMS_u_Classic_SystemCategory, SystemTypeKeys.SHRM_u
                    _tempCtrlCombo.Items.Add(ZoningTempControls.TA)
                    _tempCtrlCombo.Items.Add(ZoningTempControls.DDC)
                    _tempCtrlCombo.Items.Add(ZoningTempControls.DDC_TF)
                    _tempCtrlCombo.Items.Add(ZoningTempControls.TF)
                Case SystemTypeKeys.SHRM_e, SystemTypeKeys.XCT_HeatRecovery
                    _tempCtrlCombo.Items.Add(ZoningTempControls.TA)
                Case Else
                    _tempCtrlCombo.Items.Add(ZoningTempControls.TA)
                    _tempCtrlCombo.Items.Add(ZoningTempControls.DDC)
            End Select

            ' A previous choice that is no longer offered, or no choice at all, falls back to TA,
            ' which every branch adds.
            If temp IsNot Nothing AndAlso _tempCtrlCombo.Items.Contains(temp) Then
                _tempCtrlCombo.SelectedItem = temp
            Else
                _tempCtrlCombo.SelectedItem = ZoningTempControls.TA
            End If
        End If
    End Sub

    'set value
    Private Sub InterenalCoolTemp_ValueChanged(sender As Object, e As EventArgs) Handles _intCoolWBNumeric.ValueChanged, _intCoolDBNumeric.ValueChanged
        ' Recomputes indoor RH from indoor DB and WB in base units. _dataLoading stays set while
        ' RH is written, so InterenalCoolRH_ValueChanged skips its WB recompute and the two
        ' handlers cannot loop.
        If _calcTemp IsNot Nothing AndAlso Not _dataLoading Then
            _dataLoading = True
            Dim db As Decimal = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _intCoolDBNumeric.Value)
            Dim wb As Decimal = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _intCoolWBNumeric.Value)
            _intCoolRHNumeric.Value = _calcTemp.CalcRH(db, wb, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False)
            _dataLoading = False
        End If
    End Sub

    Private Sub AFAlCoolTemp_ValueChanged(sender As Object, e As EventArgs) Handles _afaCoolWBNumeric.ValueChanged, _afaCoolDBNumeric.ValueChanged
        ' Same as the indoor handler, but for the fresh-air DB and WB, writing _afaRHNumeric. The
        ' RH kind and type arguments are the same as for indoor.
        If _calcTemp IsNot Nothing AndAlso Not _dataLoading Then
            _dataLoading = True
            Dim db As Decimal = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _afaCoolDBNumeric.Value)
            Dim wb As Decimal = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _afaCoolWBNumeric.Value)
            _afaRHNumeric.Value = _calcTemp.CalcRH(db, wb, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False)
            _dataLoading = False
        End If
    End Sub

    Private Sub InterenalCoolRH_ValueChanged(sender As Object, e As EventArgs) Handles _intCoolRHNumeric.ValueChanged
        ' Works out indoor WB from DB and RH, the reverse of InterenalCoolTemp_ValueChanged, under
        ' the same _dataLoading guard, so writing WB does not recompute RH.
        If _calcTemp IsNot Nothing AndAlso Not _dataLoading Then
            _dataLoading = True
            Dim internalDB As Decimal = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _intCoolDBNumeric.Value)
            Dim Wb As Decimal
            ' WB is rounded to _decimalLength digits, with midpoints away from zero, while still
            ' in base units, and then converted for display. For example, 19.25 at one digit
            ' becomes 19.3.
            Wb = Math.Round(_calcTemp.CalcWetBulb(internalDB, _intCoolRHNumeric.Value, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal), _decimalLength, MidpointRounding.AwayFromZero)
            Wb = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, Wb)
            ' NumericUpDown.Value throws ArgumentOutOfRangeException outside Minimum..Maximum, so
            ' Wb, now in display units, is clamped against the WB control's bounds before it is
            ' assigned.
            If _intCoolWBNumeric.Maximum < Wb Then
                Wb = _intCoolWBNumeric.Maximum
            ElseIf _intCoolWBNumeric.Minimum > Wb Then
                Wb = _intCoolWBNumeric.Minimum
            End If

            _intCoolWBNumeric.Value = Wb
            _dataLoading = False
        End If
    End Sub

    Private Sub DesignConditionNumericUpDown_ValueChanged(sender As Object, e As EventArgs)
        ' Skipped while the dialog is initialising, since limits depend on state that may not be
        ' loaded yet.
        If _inithalizing Then Exit Sub

        Dim convertToF As Boolean = False
        ' The flag is set when the display unit is Celsius and is passed through to
        ' CheckDesignConditions unchanged.
        If CurrentDocument.UnitSetting.UnitSettingDict.Item(PhysicalUnitType.Temperature) = PhysicalUnit.Celsius Then
            convertToF = True
        End If

        Dim numControl As NumericUpDown = CType(sender, NumericUpDown)
        Dim type As DesignConditionTypes = Nothing
        Dim ut As String = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Temperature, False)

        Dim freshAir As Boolean = False
        Dim fdiv As FixedSystemDivision = GetSystemDivision()
        If Not fdiv Is Nothing Then

            ' In Design mode the division is dropped, so limits are worked out with no
            ' division-specific data.
            If _mode = PropertyMode.Design Then
                fdiv = Nothing
                freshAir = False
            End If

            Dim min As Double = Double.MaxValue
            Dim max As Double = Double.MaxValue

            ' The sender is matched by control Name. A control not listed leaves type at its
            ' default enum value.
            Select Case numControl.Name
                Case _intCoolDBNumeric.Name
                    type = DesignConditionTypes.IndoorDBCooling
                Case _intCoolWBNumeric.Name
                    type = DesignConditionTypes.IndoorWBCooling
                Case _intCoolRHNumeric.Name
                    type = DesignConditionTypes.IndoorRHCooling

                Case _intHeatDBNumeric.Name
                    type = DesignConditionTypes.IndoorDBHeating

                Case _outCoolDBNumeric.Name
                    type = DesignConditionTypes.OutDoorDBCooling
                Case _outHeatWBNumeric.Name
                    type = DesignConditionTypes.OutDoorWBHeating

                Case _afaCoolWBNumeric.Name
                    type = DesignConditionTypes.IntakeAirWBCooling
                Case _afaHeatDBNumeric.Name
                    type = DesignConditionTypes.IntakeAirDBHeating
                Case _afaCoolDBNumeric.Name
                    type = DesignConditionTypes.IntakeAirDBCooling
                Case _afaRHNumeric.Name
                    type = DesignConditionTypes.IntakeAirRHCooling

                Case _tevaNumeric.Name
                    type = DesignConditionTypes.TeveCooling
            End Select

            Dim isHighAmbient As Boolean = False
            ' High-ambient limits apply only when the high-ambient division is the active system's
            ' division, the system is high-ambient, and the _hAmbient flag is on.
            If Not _hAmbientDivision Is Nothing Then
                If _hAmbientDivision.Key = _activeSystem.SystemDivision.Key AndAlso _activeSystem.IsHighAmbient AndAlso _hAmbient Then isHighAmbient = True
            End If

            SetLimitTemp(fdiv, type, min, max, freshAir, isHighAmbient)
            TextTools.CheckDesignConditions(numControl, type, ut, convertToF, min, max, False, 0.0)

            ' Some limits depend on another control's value (see cDB in SetLimitTemp), so a change
            ' here also re-checks the controls that depend on it. Indoor WB feeds outdoor DB.
            ' Outdoor DB feeds indoor WB and, under flex air, indoor DB. Each dependent check runs
            ' SetLimitTemp again with the same ByRef min and max.
            Select Case numControl.Name
                Case _intCoolWBNumeric.Name
                    numControl = CType(sender, NumericUpDown)
                    type = DesignConditionTypes.OutDoorDBCooling
                    ut = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Temperature, False)
                    SetLimitTemp(fdiv, type, min, max, freshAir, isHighAmbient)
                    TextTools.CheckDesignConditions(_outCoolDBNumeric, type, ut, convertToF, min, max, False, 0.0)
                ' An RH change rewrites indoor WB through InterenalCoolRH_ValueChanged, so WB is
                ' checked, and then outdoor DB, which depends on WB.
                Case _intCoolRHNumeric.Name
                    numControl = CType(sender, NumericUpDown)
                    type = DesignConditionTypes.IndoorWBCooling
                    ut = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Temperature, False)
                    SetLimitTemp(fdiv, type, min, max, freshAir, isHighAmbient)
                    TextTools.CheckDesignConditions(_intCoolWBNumeric, type, ut, convertToF, min, max, False, 0.0)

                    numControl = CType(sender, NumericUpDown)
                    type = DesignConditionTypes.OutDoorDBCooling
                    ut = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Temperature, False)
                    SetLimitTemp(fdiv, type, min, max, freshAir, isHighAmbient)
                    TextTools.CheckDesignConditions(_outCoolDBNumeric, type, ut, convertToF, min, max, False, 0.0)
                Case _outCoolDBNumeric.Name
                    numControl = CType(sender, NumericUpDown)
                    type = DesignConditionTypes.IndoorWBCooling
                    ut = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Temperature, False)
                    SetLimitTemp(fdiv, type, min, max, freshAir, isHighAmbient)
                    TextTools.CheckDesignConditions(_intCoolWBNumeric, type, ut, convertToF, min, max, False, 0.0)

                    ' Indoor DB limits depend on outdoor DB only when flex-air checking is on, so
                    ' this re-check is made only then.
                    If (Not _activeSystem Is Nothing AndAlso _activeSystem.IsEnableFlexAirTempCheck(fdiv)) Then
                        type = DesignConditionTypes.IndoorDBCooling
                        SetLimitTemp(fdiv, type, min, max, freshAir, isHighAmbient)
                        TextTools.CheckDesignConditions(_intCoolDBNumeric, type, ut, convertToF, min, max, False, 0.0)
                    End If

                Case _tevaNumeric.Name
                    numControl = CType(sender, NumericUpDown)
                    type = DesignConditionTypes.TeveCooling
                    ut = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Temperature, False)
                    ' The evaporating temperature is checked again with both bounds passed as
                    ' Double.MaxValue, meaning no limit.
                    TextTools.CheckDesignConditions(_tevaNumeric, type, ut, convertToF, Double.MaxValue, Double.MaxValue, False, 0.0)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The temperature-control choice can change the indoor limits through the TCTC DX-kit branch
    ''' of SetLimitTemp. After each selection change, the indoor cooling DB, indoor cooling WB and
    ''' indoor heating DB controls are checked again. A SelectedIndex of -1 still passes the guard.
    ''' </summary>
    Private Sub _tempCtrlCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _tempCtrlCombo.SelectedIndexChanged
        If _tempCtrlCombo.Items.Count > 0 AndAlso Me._tempCtrlCombo.SelectedIndex < Me._tempCtrlCombo.Items.Count Then
            Dim convertToF As Boolean = False
            If CurrentDocument.UnitSetting.UnitSettingDict.Item(PhysicalUnitType.Temperature) = PhysicalUnit.Celsius Then
                convertToF = True
            End If

            Dim type As DesignConditionTypes = Nothing
            Dim ut As String = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Temperature, False)

            Dim freshAir As Boolean = False
            Dim fdiv As FixedSystemDivision = GetSystemDivision()
            If Not fdiv Is Nothing Then
                ' As in the value-changed handler, Design mode works out limits with no division.
                If _mode = PropertyMode.Design Then
                    fdiv = Nothing
                    freshAir = False
                End If

                Dim min As Double = Double.MaxValue
                Dim max As Double = Double.MaxValue
                Dim isHighAmbient As Boolean = False
                If Not _hAmbientDivision Is Nothing Then
                    If _hAmbientDivision.Key = _activeSystem.SystemDivision.Key AndAlso _activeSystem.IsHighAmbient AndAlso _hAmbient Then isHighAmbient = True
                End If

                ' The three checks run in this order and share one min and max pair, which each
                ' SetLimitTemp call narrows or overrides for its own type.
                type = DesignConditionTypes.IndoorDBCooling
                ut = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Temperature, False)
                SetLimitTemp(fdiv, type, min, max, freshAir, isHighAmbient)
                TextTools.CheckDesignConditions(_intCoolDBNumeric, type, ut, convertToF, min, max, False, 0.0)

                type = DesignConditionTypes.IndoorWBCooling
                ut = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Temperature, False)
                SetLimitTemp(fdiv, type, min, max, freshAir, isHighAmbient)
                TextTools.CheckDesignConditions(_intCoolWBNumeric, type, ut, convertToF, min, max, False, 0.0)

                type = DesignConditionTypes.IndoorDBHeating
                ut = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Temperature, False)
                SetLimitTemp(fdiv, type, min, max, freshAir, isHighAmbient)
                TextTools.CheckDesignConditions(_intHeatDBNumeric, type, ut, convertToF, min, max, False, 0.0)
            End If
        End If
    End Sub

End Class
