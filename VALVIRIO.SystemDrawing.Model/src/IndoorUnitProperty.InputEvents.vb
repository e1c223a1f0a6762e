' Handles the input events of the indoor-unit property dialog. It keeps dependent fields
' consistent and reruns the calculation through CallCalc after user edits. A shared _dataLoading
' flag mutes the handlers while values are loaded or set by code. _txtChangeCancel does the same
' within the pipe-length, ratio, bend-count and equivalent-length group, so one handler's writes
' do not cascade into another's. The cooling DB, WB and RH fields are kept in step, and each
' temperature edit is checked against limits that SetLimitTemp builds from fixed data and several
' system-specific overrides.
Partial Public Class IndoorUnitProperty
    Inherits DialogBaseBase

    ''' <summary>
    ''' Checking the exclude box turns auto sizing off, so the model combo becomes selectable.
    ''' Unchecking it returns to auto sizing and locks the model choice. CallCalc then reruns in the
    ''' new mode.
    ''' </summary>
    Private Sub _requiredExcludeCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _excludeAutoSizeCheckBox.CheckedChanged
        If _dataLoading Then Return

        _isAutoSizing = Not _excludeAutoSizeCheckBox.Checked
        SetComboBoxEnabled(_modelComboBox, Not _isAutoSizing)
        CallCalc()
    End Sub

    ''' <summary>
    ''' Any change of the three required-capacity values reruns the calculation, except while the
    ''' dialog is loading data.
    ''' </summary>
    Private Sub _requiredCapacityNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        _requiredCoolingNumericUpDown.ValueChanged, _
        _requiredSebsibleNumericUpDown.ValueChanged, _
        _requiredHeatingNumericUpDown.ValueChanged

        If _dataLoading Then Return
        CallCalc()

    End Sub

    ''' <summary>
    ''' Clearing one of these boxes forces its Value to 0. That assignment raises ValueChanged when
    ''' the value was not already zero, so the handler above recalculates with zero.
    ''' </summary>
    Private Sub _requiredCapacityNumericUpDown_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
            _requiredCoolingNumericUpDown.TextChanged, _
            _requiredSebsibleNumericUpDown.TextChanged, _
            _requiredHeatingNumericUpDown.TextChanged

        Dim txt As System.Windows.Forms.NumericUpDown = CType(sender, System.Windows.Forms.NumericUpDown)
        If txt.Text = String.Empty Then txt.Value = 0 : Return
    End Sub

    ''' <summary>
    ''' Keeps the cooling DB/WB/RH triplet consistent, recalculates, then checks the edited field
    ''' against its design-condition limits. An active system that is neither VRF nor FlexAir skips
    ''' all of this; with no active system the handler still runs.
    ''' </summary>
    Private Sub _designConditionsNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        _dbCoolingUpDown.TextChanged, _
        _wbCoolingUpDown.TextChanged, _
        _rhCoolingUpDown.TextChanged, _
        _dbHeatingUpDown.TextChanged

        ' ----------------変更点 2014.10 ----------------
        If Not _activeSystem Is Nothing AndAlso _activeSystem.IsVRF = False AndAlso _activeSystem.isFlexAir = False Then Return
        ' -------------------------------------------------------

        Dim beforeCheck As Boolean = False
        Dim tempKey As PhysicalUnitType

        If Not _dataLoading Then
            ' A DB or WB edit derives RH from the two temperatures after converting them from
            ' display units to base units. _dataLoading is raised around SetNumValue so that the
            ' RH box's own TextChanged does not come back here and recompute WB from the new RH.
            If sender Is _dbCoolingUpDown OrElse sender Is _wbCoolingUpDown Then
                _dataLoading = True
                Dim ct As New CalcTemperature(CurrentDocument.AppConfig)
                Dim db As Decimal = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, TextTools.GetNumValue(_dbCoolingUpDown, True))
                Dim wb As Decimal = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, TextTools.GetNumValue(_wbCoolingUpDown, True))
                TextTools.SetNumValue(_rhCoolingUpDown, ct.CalcRH(db, wb, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False))
                _dataLoading = False
            ElseIf sender Is _rhCoolingUpDown Then
                ' An RH edit derives WB from DB and the new RH, then converts WB back to display
                ' units. Fresh-air units skip this step and keep the WB already shown.
                If Not _isfreshAir Then

                    _dataLoading = True

                    Dim ct As New CalcTemperature(CurrentDocument.AppConfig)
                    Dim db As Decimal = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, TextTools.GetNumValue(_dbCoolingUpDown, True))
                    Dim wb As Decimal = ct.CalcWetBulb(db, TextTools.GetNumValue(_rhCoolingUpDown, False), CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal)
                    TextTools.SetNumValue(_wbCoolingUpDown, CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, wb))
                    _dataLoading = False
                End If
            End If

            ' Recalculation runs for every non-loading edit, including the fresh-air RH case where
            ' nothing was derived.
            CallCalc()
        End If

        ' Limit checking needs the tubing system; without one the edit goes unchecked.
        If _calcTubingSystem Is Nothing Then Return

        beforeCheck = False
        tempKey = CType(CurrentDocument.UnitSetting.UnitSettingDict(PhysicalUnitType.Temperature), PhysicalUnitType)

        ' Limits are checked here only when the unit has no room. beforeCheck is True in Celsius, where
        ' the limits (in Celsius) are not converted, as the other callers of CheckDesignConditions pass it.
        If _indoorUnit Is Nothing OrElse _indoorUnit.Room Is Nothing Then
            If tempKey = PhysicalUnitType.Celsius Then
                beforeCheck = True
            End If

            Dim targetUpDown As System.Windows.Forms.NumericUpDown = CType(sender, System.Windows.Forms.NumericUpDown)

            ' Quotation mode skips the limit check entirely.
            If Not _activeSystem Is Nothing AndAlso _activeSystem.OperationMode = OperationModeKeys.Quotation Then Return
            ' conditionType stays 0 when the heating DB field of a cooling-only unit is edited.
            ' That case also clears isChangeHighLimit, so CheckDesignConditions receives False for
            ' that flag even in Celsius.
            Dim conditionType As DesignConditionTypes = 0

            Dim tempUnit As String = CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Temperature, False)
            ' Double.MaxValue in minimum and maximum means no limit. SetLimitTemp replaces a value
            ' only where it finds a limit and hands back Double.MaxValue where it does not.
            Dim minimum As Double = Double.MaxValue
            Dim maximum As Double = Double.MaxValue

            Dim isChangeHighLimit As Boolean = True

            ' The edited control's name selects the design-condition type. Fresh-air units use the
            ' intake-air variants instead of the indoor ones.
            Select Case targetUpDown.Name
                Case _dbCoolingUpDown.Name
                    If _isfreshAir Then
                        conditionType = DesignConditionTypes.IntakeAirDBCooling
                    Else
                        conditionType = DesignConditionTypes.IndoorDBCooling
                    End If
                Case _wbCoolingUpDown.Name
                    If _isfreshAir Then
                        conditionType = DesignConditionTypes.IntakeAirWBCooling
                    Else
                        conditionType = DesignConditionTypes.IndoorWBCooling
                    End If
                Case _rhCoolingUpDown.Name
                    If _isfreshAir Then
                        conditionType = DesignConditionTypes.IntakeAirRHCooling
                    Else
                        conditionType = DesignConditionTypes.IndoorRHCooling
                    End If
                Case _dbHeatingUpDown.Name
                    If _isCoolingOnly Then
                        isChangeHighLimit = False
                    ElseIf _isfreshAir Then
                        conditionType = DesignConditionTypes.IntakeAirDBHeating
                    Else
                        conditionType = DesignConditionTypes.IndoorDBHeating
                    End If
            End Select

            SetLimitTemp(conditionType, minimum, maximum, _activeSystem.IsHighAmbient)

            ' In the Middle East region, a selected fixed model with SpecialActionKey 17 gets a
            ' new upper limit for indoor cooling DB and WB. These are 40 and 30 in base units,
            ' converted to the display unit; the minimum is kept.
            If GetBuildRegionKey() = FirstRegionKeys.MiddleEast Then
                Dim selectFixedModel As FixedIndoorUnit = GetSelectModel()
                If selectFixedModel IsNot Nothing Then
                    If selectFixedModel.SpecialActionKey = 17 Then

                        Select Case conditionType
                            Case DesignConditionTypes.IndoorDBCooling
                                maximum = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, 40)
                            Case DesignConditionTypes.IndoorWBCooling
                                maximum = _unitSet.BaseUnitToUnit(PhysicalUnitType.Temperature, 30)
                            Case Else

                        End Select

                    End If

                End If
            End If

            TextTools.CheckDesignConditions(targetUpDown, _
                                            conditionType, _
                                            tempUnit, _
                                            If(beforeCheck, isChangeHighLimit, False), _
                                            minimum, _
                                            maximum, _
                                            True, _
                                            0D)
        End If

    End Sub

    ''' <summary>
    ''' Typing an elevation ends automatic elevation before recalculating. The button image and text
    ''' colour refresh on every change, loading included, so a loaded unit shows its stored
    ''' automatic state.
    ''' </summary>
    Private Sub _elevationNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _elevationNumericUpDown.ValueChanged
        If Not _dataLoading Then
            _indoorUnit.IsAutomaticElevation = False
            CallCalc()
        End If
        changeButtonBackgroundImage(_aboveOUAutoButton, _elevationNumericUpDown, _indoorUnit.IsAutomaticElevation)
    End Sub

    ''' <summary>
    ''' Fills the elevation from the floor. A building structure uses the active floor and a single
    ''' structure uses the room's floor, with 0 when that floor is missing. Other structures leave
    ''' the value as it is.
    ''' </summary>
    Private Sub _aboveOUAutoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _aboveOUAutoButton.Click
        If _activeSystem IsNot Nothing Then
            If _activeSystem.FloorStructure = FloorStructureKey.Building Then
                If _activeSystem.ActiveFloor Is Nothing Then
                    _elevationNumericUpDown.Value = 0
                Else
                    _elevationNumericUpDown.Value = BtoDLength(_activeSystem.ActiveFloor.Elevation)
                End If
            ElseIf _activeSystem.FloorStructure = FloorStructureKey.Single Then
                If _indoorUnit.Room Is Nothing OrElse _indoorUnit.Room.Floor Is Nothing Then
                    _elevationNumericUpDown.Value = 0
                Else
                    _elevationNumericUpDown.Value = BtoDLength(_indoorUnit.Room.Floor.Elevation)
                End If
            End If
        End If

        ' Setting Value above raises ValueChanged, which clears IsAutomaticElevation when not
        ' loading, so this line must come after it. Example: a floor at a new elevation fires the
        ' handler, which sets False and recalculates, then this sets True.
        _indoorUnit.IsAutomaticElevation = True
        changeButtonBackgroundImage(_aboveOUAutoButton, _elevationNumericUpDown, True)
    End Sub

    ''' <summary>
    ''' Automatic state shows as the check image on the button with grey digits; manual state shows
    ''' no image and black digits. getAutoStatus reads the state back from the image alone.
    ''' </summary>
    Private Sub changeButtonBackgroundImage(ByVal buttonControl As System.Windows.Forms.Button, ByVal numericUpDownControl As System.Windows.Forms.NumericUpDown, ByVal status As Boolean)
        If status Then
            buttonControl.BackgroundImage = My.Resources.autocheck_btn
            numericUpDownControl.ForeColor = Color.Gray
        Else
            buttonControl.BackgroundImage = Nothing
            numericUpDownControl.ForeColor = Color.Black
        End If
    End Sub

    Private Function getAutoStatus(ByVal buttonControl As System.Windows.Forms.Button) As Boolean
        Return If(buttonControl.BackgroundImage Is Nothing, False, True)
    End Function

    ''' <summary>
    ''' Labels the elevation by its sign: positive is above the outdoor unit, negative is below, and
    ''' zero shows no text.
    ''' </summary>
    Private Sub SetElevationLabel()
        If TextTools.GetNumValue(_elevationNumericUpDown, False) > 0 Then
            _elevationLabel.Text = "Above Outdoor Unit"
        ElseIf TextTools.GetNumValue(_elevationNumericUpDown, False) < 0 Then
            _elevationLabel.Text = "Below Outdoor Unit"
        Else
            _elevationLabel.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' The PMV label follows every value change, loading included.
    ''' </summary>
    Private Sub _pmvKitElevationNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pmvKitElevationNumericUpDown.ValueChanged
        SetPMVElevationLabel()

    End Sub

    ''' <summary>
    ''' Same sign rule as SetElevationLabel, measured against the indoor unit.
    ''' </summary>
    Private Sub SetPMVElevationLabel()
        If TextTools.GetNumValue(_pmvKitElevationNumericUpDown, False) > 0 Then
            _pmvElvLabel.Text = "above Indoor Unit"
        ElseIf TextTools.GetNumValue(_pmvKitElevationNumericUpDown, False) < 0 Then
            _pmvElvLabel.Text = "below Indoor Unit"
        Else
            _pmvElvLabel.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' 上下限温度取得
    ''' </summary>
    ''' <param name="type">設計条件種類</param>
    ''' <param name="min">下限ノートを上書きする値</param>
    ''' <param name="max">上限値を上書きする値</param>
    ''' <param name="isHighAmbient">ハイアンビエント</param>
    Private Sub SetLimitTemp(ByVal type As DesignConditionTypes, ByRef min As Double, ByRef max As Double, ByVal isHighAmbient As Boolean)

        ' Fills min and max for one design-condition type from FixedDatas. FlexAir,
        ' IsSMMS_Infinity_Standard and TCTC DX-kit rules then narrow or replace them in that
        ' order, so the last matching rule wins. Both stay untouched when the tubing system or its
        ' system division is missing.
        Dim sysDiv As FixedSystemDivision = Nothing
        Dim outUnit As FixedOutdoorUnit = Nothing

        ' condType only records whether the unit is fresh-air; it gates the intake-air heating
        ' lookup below.
        Dim condType As Boolean = _isfreshAir

        If _calcTubingSystem Is Nothing OrElse _calcTubingSystem.SystemDivision Is Nothing Then Return
        sysDiv = _calcTubingSystem.SystemDivision

        ' The outdoor unit for the lookup is the first outdoor unit's Master, replaced by
        ' SetOutdoorUnit when that is set. With no outdoor units it stays Nothing.
        If _calcTubingSystem.OutdoorUnits.Count > 0 Then
            outUnit = _calcTubingSystem.OutdoorUnits.First().Master
            If _calcTubingSystem.SetOutdoorUnit IsNot Nothing Then
                outUnit = _calcTubingSystem.SetOutdoorUnit
            End If
        End If

        Dim lo As LimitOverrides = _activeSystem.LimitOverrides
        Dim us As UnitSetting = _activeSystem.Document.UnitSetting

        ' A Double.MaxValue from the caller is swapped for a large finite sentinel before the
        ' lookup. At the end, that sentinel or 999999 is turned back into Double.MaxValue, so
        ' whatever stays unlimited reads as no limit to the caller.
        If min = Double.MaxValue Then min = -7.922816251426434E+27
        If max = Double.MaxValue Then max = 7.922816251426434E+27

        Select Case type
            ' Intake-air heating limits are looked up only for fresh-air units; otherwise min and
            ' max keep their sentinels. Only the DB case under ApplyUTypeAFA_NewLogic passes the
            ' control-board count.
            Case DesignConditionTypes.IntakeAirDBHeating, DesignConditionTypes.IntakeAirWBHeating
                If condType Then
                    If type = DesignConditionTypes.IntakeAirDBHeating AndAlso _activeSystem IsNot Nothing AndAlso _activeSystem.ApplyUTypeAFA_NewLogic Then
                        FixedDatas.GetDesignConditionMinMax(type, 0, sysDiv, outUnit, lo, us, min, max, isHighAmbient, _activeSystem.ControlBoardCount(False), Nothing, False)
                    Else
                        FixedDatas.GetDesignConditionMinMax(type, 0, sysDiv, outUnit, lo, us, min, max, isHighAmbient, 0, Nothing, False)
                    End If
                End If

            ' Indoor cooling WB limits depend on the outdoor cooling DB of the tubing system's
            ' outer design condition, passed as the second argument.
            Case DesignConditionTypes.IndoorWBCooling
                FixedDatas.GetDesignConditionMinMax(type, _
                   _calcTubingSystem.OuterDesignCondition.DB.Cooling, _
                   sysDiv, outUnit, lo, us, min, max, isHighAmbient, 0, Nothing, False)

            ' Indoor heating DB is the only lookup that receives the active system itself.
            Case DesignConditionTypes.IndoorDBHeating
                FixedDatas.GetDesignConditionMinMax(type, _
                                                    0, _
                                                    sysDiv, outUnit, lo, us, _
                                                    min, max, isHighAmbient, 0, _activeSystem, False)

            Case DesignConditionTypes.IndoorDBCooling, DesignConditionTypes.IndoorRHCooling
                ' The formula flag passed to the lookup is True only when the indoor unit's master
                ' has a non-empty DuctSensibleFormula.
                Dim FummulaFlag As Boolean = True

                If FummulaFlag = True Then
                    If _indoorUnit.Master(False).DuctSensibleFormula = "" Then
                        FummulaFlag = False
                    Else
                        FummulaFlag = True
                    End If
                End If

                FixedDatas.GetDesignConditionMinMax(type, _
                                                    0, _
                                                    sysDiv, outUnit, lo, us, _
                                                    min, max, isHighAmbient, 0, Nothing, FummulaFlag)
            Case Else
                FixedDatas.GetDesignConditionMinMax(type, _
                                                0, _
                                                sysDiv, outUnit, lo, us, _
                                                min, max, isHighAmbient, 0, Nothing, False)
        End Select

        ' Ranges for the selected model key clamp the result: min rises to IduMinTemp and max
        ' falls to IduMaxTemp when they are tighter. Example: 15–32 with a returned 18–30 gives
        ' 18–30, while a returned 10–35 leaves 15–32.
        If Not (_activeSystem Is Nothing) AndAlso _activeSystem.IsEnableFlexAirTempCheck(sysDiv) Then
            'FlexAIRでアップグレードカード時は上下限を変更する
            Dim IduMinTemp As Decimal = 0D
            Dim IduMaxTemp As Decimal = 0D
            Dim selectFixedModel As FixedIndoorUnit = GetSelectModel()
            Dim selectModelKey As Integer = 0
            If Not selectFixedModel Is Nothing Then selectModelKey = selectFixedModel.Key

            ' For the outdoor DB type, the dialog's current cooling DB and WB each give a range.
            ' Both are applied in turn, each only narrowing.
            If type = DesignConditionTypes.OutDoorDBCooling Then

                Dim valDB As Decimal
                Dim valWB As Decimal
                valDB = TextTools.GetNumValue(Me._dbCoolingUpDown, False)
                valWB = TextTools.GetNumValue(Me._wbCoolingUpDown, False)
                For sts As Integer = 1 To 1
                    If FixedDatas.GetGetMaxParamsFlexAirIDB_ODB(sysDiv, outUnit, selectModelKey, valDB, IduMinTemp, IduMaxTemp) Then
                        min = If(min < IduMinTemp, IduMinTemp, min)
                        max = If(max > IduMaxTemp, IduMaxTemp, max)
                    End If
                Next
                For sts As Integer = 1 To 1
                    If FixedDatas.GetGetMaxParamsFlexAirIWB_ODB(sysDiv, outUnit, selectModelKey, valWB, IduMinTemp, IduMaxTemp) Then
                        min = If(min < IduMinTemp, IduMinTemp, min)
                        max = If(max > IduMaxTemp, IduMaxTemp, max)
                    End If
                Next

            End If

            ' The indoor DB and WB cases pick their range from the active system's outdoor cooling
            ' DB.
            If type = DesignConditionTypes.IndoorDBCooling Then

                Dim valDBo As Decimal
                valDBo = _activeSystem.OuterDesignCondition.DB.Cooling

                For sts As Integer = 1 To 1
                    If FixedDatas.GetGetMaxParamsFlexAirODB_IDB(sysDiv, outUnit, selectModelKey, valDBo, IduMinTemp, IduMaxTemp) Then
                        min = If(min < IduMinTemp, IduMinTemp, min)
                        max = If(max > IduMaxTemp, IduMaxTemp, max)
                    End If
                Next

            End If

            If type = DesignConditionTypes.IndoorWBCooling Then

                Dim valDBo As Decimal
                valDBo = _activeSystem.OuterDesignCondition.DB.Cooling

                For sts As Integer = 1 To 1
                    If FixedDatas.GetGetMaxParamsFlexAirODB_IWB(sysDiv, outUnit, selectModelKey, valDBo, IduMinTemp, IduMaxTemp) Then
                        min = If(min < IduMinTemp, IduMinTemp, min)
                        max = If(max > IduMaxTemp, IduMaxTemp, max)
                    End If
                Next

            End If

        End If

        ' These values replace, rather than clamp, whatever earlier steps produced, and are
        ' assigned as literal values.
        If Not _activeSystem Is Nothing AndAlso _activeSystem.IsSMMS_Infinity_Standard Then
            'FlexAIR SMMS Mulitで0805Uの場合は上下限変更
            Dim selectFixedModel As FixedIndoorUnit = GetSelectModel()
            If Not selectFixedModel Is Nothing AndAlso Not _indoorUnit Is Nothing AndAlso _indoorUnit.IsFlexAirUType(selectFixedModel.SpecialActionKey) Then
                If type = DesignConditionTypes.IndoorDBCooling Then
                    min = 18 : max = 39
                End If
                If type = DesignConditionTypes.IndoorWBCooling Then
                    min = 15 : max = 29
                End If
            End If
        End If

        ' For DxIfType TCTC with a selected model whose SpecialActionKey is 16, the DX-kit
        ' temperature array supplies pairs by index. Indices 0–1 are indoor cooling DB, 2–3
        ' cooling WB and 4–5 heating DB, replacing any earlier result.
        If Not _activeSystem Is Nothing AndAlso _activeSystem.DxIfType = DxIFType.TCTC Then
            Dim selectFixedModel As FixedIndoorUnit = GetSelectModel()
            If selectFixedModel IsNot Nothing AndAlso selectFixedModel.SpecialActionKey = 16 Then
                Dim DxKitDesignTemp() As Decimal = FixedDatas.GetTubingSystemUSeriesDxKitTemperature(_activeSystem.ZoningTemperatureControl, _activeSystem.IsHighAmbient, Nothing)
                If type = DesignConditionTypes.IndoorDBCooling Then
                    min = DxKitDesignTemp(0)
                    max = DxKitDesignTemp(1)
                End If
                If type = DesignConditionTypes.IndoorWBCooling Then
                    min = DxKitDesignTemp(2)
                    max = DxKitDesignTemp(3)
                End If
                If type = DesignConditionTypes.IndoorDBHeating Then
                    min = DxKitDesignTemp(4)
                    max = DxKitDesignTemp(5)
                End If
            End If
        End If

        If min = -7.922816251426434E+27 OrElse min = 999999 Then min = Double.MaxValue
        If max = 7.922816251426434E+27 OrElse max = 999999 Then max = Double.MaxValue

    End Sub

    ''' <summary>
    ''' Ticking the PMV kit box enables every non-checkbox control in its group. Unticking disables
    ''' them and resets the PMV pipe length and elevation to 0. The handler is ignored during
    ''' loading.
    ''' </summary>
    Private Sub _pmvKitConnectCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pmvKitConnectCheckBox.CheckedChanged
        If _dataLoading Then Return

        For Each ctrl As System.Windows.Forms.Control In Me._pmvKitGroupBox.Controls
            If Not TypeOf (ctrl) Is System.Windows.Forms.CheckBox Then
                ctrl.Enabled = Me._pmvKitConnectCheckBox.Checked
            End If
        Next

        If _pmvKitConnectCheckBox.Checked = True Then
            ' When a pipe length is set, the PMV pipe length starts at that length, capped by
            ' Limit1 of limit item 1044 (0 if absent). Example: pipe 12 with limit 10 gives 10;
            ' pipe 5 gives 5.
            If TextTools.GetNumValue(_pipeLengthNumUpDown, True) > 0 Then

                Dim minlimitValue As Decimal = 0
                For Each item As FixedLimitValue In FixedDatas.LimitValues
                    If item.ItemNo = 1044 Then
                        minlimitValue = item.Limit1()
                        Exit For
                    End If
                Next

                If TextTools.GetNumValue(_pipeLengthNumUpDown, True) <= minlimitValue Then
                    _pmvKitPipeNumericUpDown.Value = TextTools.GetNumValue(_pipeLengthNumUpDown, True)
                Else
                    _pmvKitPipeNumericUpDown.Value = minlimitValue
                End If
            End If
        Else
            'チェックボックスをオフにしたら配管長も元に戻す
            _pmvKitPipeNumericUpDown.Value = 0
            ' The label is refreshed before the elevation is zeroed. The elevation's own
            ' ValueChanged refreshes it again if the value actually changes.
            SetPMVElevationLabel()
            _pmvKitElevationNumericUpDown.Value = 0
        End If
    End Sub

    ''' <summary>
    ''' The PMV kit elevation may not exceed the PMV pipe length in either direction. Example: a
    ''' pipe of 8 allows -8 to 8.
    ''' </summary>
    Private Sub _pmvKitPipeNumericUpDown_edit(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pmvKitPipeNumericUpDown.ValueChanged
        _pmvKitElevationNumericUpDown.Maximum = TextTools.GetNumValue(_pmvKitPipeNumericUpDown, False)
        _pmvKitElevationNumericUpDown.Minimum = TextTools.GetNumValue(_pmvKitPipeNumericUpDown, False) * -1
    End Sub


#Region "Ratio and length"

    ''' <summary>
    ''' Ignores blank, non-numeric and suppressed edits. Text that passes IsNumeric but fails
    ''' Decimal.TryParse is replaced by the control's Maximum.
    ''' </summary>
    Private Sub _pipeLengthNumUpDown_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pipeLengthNumUpDown.TextChanged
        If _dataLoading Then Return
        If _txtChangeCancel Then Return
        If _pipeLengthNumUpDown.Text = String.Empty Then Return
        If Not IsNumeric(_pipeLengthNumUpDown.Text) Then Return

        Dim checkDec As Decimal
        Dim isParse As Boolean = Decimal.TryParse(_pipeLengthNumUpDown.Text, checkDec)

        Dim num As Decimal = TextTools.GetNumValue(_pipeLengthNumUpDown, True)
        If Not isParse Then _pipeLengthNumUpDown.Text = CStr(_pipeLengthNumUpDown.Maximum) : Exit Sub

        ' The equivalent length may never be shorter than the pipe. Raising its Minimum can change
        ' its value and text, so _txtChangeCancel hides that from the equivalent-length handlers.
        _txtChangeCancel = True
        _equivalentLengthUpDown.Minimum = num
        _txtChangeCancel = False

        calcEquivalentLength()
        CallCalc()

        ' The PMV pipe length is also capped by the pipe length. When the cap lowers it, its own
        ' handler narrows the PMV elevation range in turn.
        _pmvKitPipeNumericUpDown.Maximum = num

    End Sub

    ''' <summary>
    ''' 配管長を空欄で閉じた場合は0にする
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _pipeLengthNumUpDown_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pipeLengthNumUpDown.Leave
        If _pipeLengthNumUpDown.Text = String.Empty Then
            _pipeLengthNumUpDown.Text = "0"
        End If
    End Sub

    ''' <summary>
    ''' Returns the ratio to its automatic value _autoChk and resets the display state of the ratio,
    ''' bend counts and equivalent length. _txtChangeCancel stays raised through
    ''' calcEquivalentLength, so the resulting text changes rerun no handler and no CallCalc happens
    ''' here.
    ''' </summary>
    Private Sub _ratioAutoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ratioAutoButton.Click

        _txtChangeCancel = True
        _equivalentRatioUpDown.Value = _autoChk

        setNumericDisplay(_equivalentRatioUpDown, True, False, True)
        setNumericDisplay(_bendCountNormalUpDown, False, True, False)
        setNumericDisplay(_bendCountLongUpDown, False, True, False)
        setNumericDisplay(_equivalentLengthUpDown, True, False, False)

        calcEquivalentLength()
        _txtChangeCancel = False
    End Sub

    Private Sub _equivalentRatioUpDown_TextChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles _equivalentRatioUpDown.TextChanged
        If _dataLoading Then Return
        If _txtChangeCancel Then Return

        ' A blank ratio is refilled with _autoChk. That assignment raises this event again, which
        ' then takes the automatic branch and recalculates.
        If _equivalentRatioUpDown.Text = String.Empty Then
            _equivalentRatioUpDown.Text = CStr(_autoChk)
            Return
        End If

        If Not IsNumeric(_equivalentRatioUpDown.Text) Then Exit Sub

        ' Text equal to _autoChk marks the ratio automatic; any other number marks it manual.
        If _equivalentRatioUpDown.Text = _autoChk.ToString Then
            setNumericDisplay(_equivalentRatioUpDown, True, False, True)
        Else
            setNumericDisplay(_equivalentRatioUpDown, False, False, False)
        End If

        setNumericDisplay(_bendCountNormalUpDown, False, True, False)
        setNumericDisplay(_bendCountLongUpDown, False, True, False)
        setNumericDisplay(_equivalentLengthUpDown, True, False, False)

        calcEquivalentLength()
        CallCalc()

    End Sub

    ''' <summary>
    ''' Editing either bend count changes the ratio's display flags and recomputes. Clearing both
    ''' falls back to the automatic ratio through the ratio handler.
    ''' </summary>
    Private Sub EditBendCount(ByVal sender As Object, ByVal e As System.EventArgs) Handles _bendCountNormalUpDown.TextChanged, _bendCountLongUpDown.TextChanged

        If _dataLoading Then Return
        If _txtChangeCancel Then Return
        If _bendCountNormalUpDown.Text = String.Empty AndAlso _bendCountLongUpDown.Text = String.Empty Then
            _equivalentRatioUpDown.Text = CStr(_autoChk)
            Return
        End If

        setNumericDisplay(_equivalentRatioUpDown, False, True, False)
        setNumericDisplay(_equivalentLengthUpDown, True, False, False)

        calcEquivalentLength()
        CallCalc()

    End Sub

    ''' <summary>
    ''' A typed equivalent length only updates display flags here; the range check and recalculation
    ''' wait for Validated.
    ''' </summary>
    Private Sub _equivalentLengthUpDown_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _equivalentLengthUpDown.TextChanged

        If _dataLoading Then Return
        If _txtChangeCancel Then Return
        If _equivalentLengthUpDown.Text = String.Empty Then Return

        If Not IsNumeric(_equivalentLengthUpDown.Text) Then Exit Sub
        If Not IsNumeric(_pipeLengthNumUpDown.Text) Then Exit Sub

        setNumericDisplay(_equivalentLengthUpDown, False, False, False)
        setNumericDisplay(_equivalentRatioUpDown, False, True, False)
        setNumericDisplay(_bendCountNormalUpDown, False, True, False)
        setNumericDisplay(_bendCountLongUpDown, False, True, False)

    End Sub

    ''' <summary>
    ''' Leaving the box blank copies the pipe length, which is also the smallest value the Validated
    ''' handler accepts.
    ''' </summary>
    Private Sub _equivalentLengthUpDown_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _equivalentLengthUpDown.Leave

        If _equivalentLengthUpDown.Text = String.Empty Then
            _equivalentLengthUpDown.Text = _pipeLengthNumUpDown.Text
        End If

    End Sub

    ''' <summary>
    ''' Below the pipe length, the text is reset to the pipe length instead of recalculating.
    ''' Example: pipe 20 with equivalent 15 becomes 20.
    ''' </summary>
    Private Sub _equivalentLengthUpDown_Varidate(ByVal sender As Object, ByVal e As System.EventArgs) Handles _equivalentLengthUpDown.Validated

        If _txtChangeCancel Then Exit Sub

        Dim tmp As Decimal = TextTools.GetNumValue(_pipeLengthNumUpDown, True)

        If TextTools.GetNumValue(_equivalentLengthUpDown, True) < tmp Then
            _equivalentLengthUpDown.Text = _pipeLengthNumUpDown.Text
        Else
            CallCalc()
        End If

    End Sub

#End Region
    ''' <summary>
    ''' Either DX correction toggle recalculates, with no loading guard.
    ''' </summary>
    Private Sub _dxCorrectCoolCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles _dxCorrectCoolCheck.CheckedChanged, _dxCorrectHeatCheck.CheckedChanged

        CallCalc()
    End Sub

    ''' <summary>
    ''' An Enter key press in the name box is marked handled, so the text box does not process it.
    ''' </summary>
    Private Sub _iuNameTextBox_keyEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles _iuNameTextBox.KeyPress

        If Not e.KeyChar = ChrW(Keys.Enter) Then Return
        e.Handled = True

    End Sub

    'Enterキーで選択ダイアログが動いたり最大最小を越える問題の処理
    'Nimericコントロールのキーダウンイベントをキャンセル
    Private Sub SetKeyEvent(ByVal ctrl As Control)
        ' Walks the control tree recursively and attaches Numeric_KeyDown to each NumericUpDown
        ' found. It does not descend into a NumericUpDown's own children.
        If TypeOf ctrl Is System.Windows.Forms.NumericUpDown Then
            AddHandler ctrl.KeyDown, AddressOf Numeric_KeyDown
            Return
        End If
        For Each c As System.Object In ctrl.Controls
            SetKeyEvent(CType(c, Control))
        Next c

    End Sub
    ''' <summary>
    ''' Only Enter is suppressed; other keys reach the control unchanged.
    ''' </summary>
    Private Sub Numeric_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the DX kit detail dialog modally, for DX kit units only, passing the current elevation
    ''' value and _tempTube.
    ''' </summary>
    Private Sub _dxDetailButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _dxDetailButton.Click
        If _indoorUnit.IsDxKit = False Then Exit Sub
        Dim win As New DxKitProperty3(_indoorUnit, CurrentDocument, TextTools.GetNumValue(_elevationNumericUpDown, False), _tempTube)
        win.ShowDialog()
    End Sub
    ''' <summary>
    ''' When IsLCStdCombi is true, the model combo is forced disabled whatever is requested; other
    ''' combos follow the request.
    ''' </summary>
    Private Sub SetComboBoxEnabled(cb As ComboBox, enable As Boolean)
        '2017/12/26 LC-Standard CombiはTypeを変更しても特殊能力は更新しない
        If IsLCStdCombi() Then
            If {_modelComboBox}.Contains(cb) Then enable = False
        End If

        If enable Then
            cb.DropDownStyle = ComboBoxStyle.DropDownList
        Else
            cb.DropDownStyle = ComboBoxStyle.DropDownList
        End If

        cb.Enabled = enable
    End Sub

    ''' <summary>
    ''' Enabled C1 combos use the system visual style and a drop-down list. Disabled ones switch to
    ''' the Office2010Silver style and an editable drop-down combo.
    ''' </summary>
    Private Sub SetC1ComboEnabled(cb As C1.Win.C1List.C1Combo, enable As Boolean)
        If enable Then
            cb.VisualStyle = C1.Win.C1List.VisualStyle.System
            cb.ComboStyle = C1.Win.C1List.ComboStyleEnum.DropdownList
        Else
            cb.VisualStyle = C1.Win.C1List.VisualStyle.Office2010Silver
            cb.ComboStyle = C1.Win.C1List.ComboStyleEnum.DropdownCombo
        End If

        cb.Enabled = enable
    End Sub
    ''' <summary>
    ''' A click opens the combo's list at once; the group combo opens only when it has items.
    ''' </summary>
    Private Sub comboBox_Click(sender As System.Object, e As System.EventArgs) Handles _roomComboBox.Click,
        _typeComboBox.Click, _modelComboBox.Click, _scheduleComboBox.Click, _panelComboBox.Click, _fanSpeedComboBox.Click,
        _groupComboBox.Click
        If sender Is _groupComboBox Then
            If _groupComboBox.Items.Count > 0 Then
                CType(sender, ComboBox).DroppedDown = True
            End If
        Else
            CType(sender, ComboBox).DroppedDown = True
        End If

    End Sub

End Class
