' Handles the options dialog's temperature design-condition tab, density tab, second-region and
' frequency choices, and Excel import and export of design-condition profiles. Temperature
' up-downs show values in the active display unit. When the unit grid's selection changes, each
' value is converted to the base unit and back into the new unit. The shared `_dataLoading` flag
' stops the DB/WB-to-RH and RH-to-WB handlers from reacting while code is setting values itself.
' Import reads a metric sheet and an imperial sheet from row 7 down, checks every cell, and hands
' the result to `_activeDesignConditions.Import` only if no cell failed. Export splits profiles by
' `isImperial` and writes them into a template in the same column layout, then offers to open the
' file.
Imports System.IO
Imports System.Drawing
Imports C1.Win.C1FlexGrid
Imports Belnedex.ExBook.EC
Imports Belnedex.DrawingObjects.DrawingObject

Partial Public Class Application_Option
	Inherits DialogBaseBase

#Region "#Tempreture Setting Tab"
	''' <summary>
	''' Selecting on _mainTabControl
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub _mainTabControl_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles _mainTabControl.Selecting
		' get the selected physical unit from the DialogSheet.Tempreture
		_valueUnitTypeKey = UnitSetting.TextToPhysicalUnit(CStr(DirectCast(_unitSettiongControl1.grid, C1FlexGridBase).Item(1, 1)))

		' The unit from grid cell (1,1) is read first so it can be applied on entry to the
		' temperature tab. The import and export buttons are enabled only while that tab is being
		' selected.
		If e.TabPageIndex = _tempretureTabPage.TabIndex Then

			' To reset values acoording to unit selects
			Me.SetUnitSettingDesignConditions()

			' Conversion runs only when the stored temperature unit differs from the grid
			' selection. Every value is read into the base unit under the old unit, then the unit
			' is switched, then each value is written back under the new unit. Switching the unit
			' before reading would interpret the shown numbers in the wrong unit.
			If _activeUnitSetting.UnitSettingDict(PhysicalUnitType.Temperature) <> _valueUnitTypeKey Then

				' Without this flag, writing the converted DB while WB still holds its old-unit
				' value would fire `InterenalCoolTemp_ValueChanged` or
				' `FreshAirCool_ValueChanged`. Those handlers would then recompute RH from a mixed
				' pair.
				_dataLoading = True

				' Convert the value of UpDown Data into the BaseUnit
				Dim _intCoolDBNumeric_BaseUnit As Decimal = _activeUnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _intCoolDBNumeric.Value)
				Dim _intCoolWBNumeric_BaseUnit As Decimal = _activeUnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _intCoolWBNumeric.Value)
				Dim _intHeatDBNumeric_Baseunit As Decimal = _activeUnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _intHeatDBNumeric.Value)
				Dim _outCoolDBNumeric_BaseUnit As Decimal = _activeUnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _outCoolDBNumeric.Value)
				Dim _outHeatWBNumeric_BaseUnit As Decimal = _activeUnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _outHeatWBNumeric.Value)
				Dim _afaCoolDBNumeric_BaseUnit As Decimal = _activeUnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _afaCoolDBNumeric.Value)
				Dim _afaCoolWBNumeric_BaseUnit As Decimal = _activeUnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _afaCoolWBNumeric.Value)
				Dim _afaHeatDBNumeric_BaseUnit As Decimal = _activeUnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, _afaHeatDBNumeric.Value)

				' Change the unit types acoording to the selection
				_activeUnitSetting.UnitSettingDict(PhysicalUnitType.Temperature) = _valueUnitTypeKey

				' set to util the value of the UpDOwn Value after change the unit types according to unit setting.
				_intCoolDBNumeric.Value = _activeUnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, _intCoolDBNumeric_BaseUnit)
				_intCoolWBNumeric.Value = _activeUnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, _intCoolWBNumeric_BaseUnit)
				_intHeatDBNumeric.Value = _activeUnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, _intHeatDBNumeric_Baseunit)
				_outCoolDBNumeric.Value = _activeUnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, _outCoolDBNumeric_BaseUnit)
				_outHeatWBNumeric.Value = _activeUnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, _outHeatWBNumeric_BaseUnit)
				_afaCoolDBNumeric.Value = _activeUnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, _afaCoolDBNumeric_BaseUnit)
				_afaCoolWBNumeric.Value = _activeUnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, _afaCoolWBNumeric_BaseUnit)
				_afaHeatDBNumeric.Value = _activeUnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, _afaHeatDBNumeric_BaseUnit)
				' The RH up-downs are not converted here, because relative humidity has no
				' temperature unit.
				_dataLoading = False
			End If
			_importButton.Enabled = True
			_exportButton.Enabled = True
		Else
			_importButton.Enabled = False
			_exportButton.Enabled = False
		End If

		' Density values are refreshed every time the density page is about to show, independent
		' of the temperature-unit branch above.
		If e.TabPage Is _densityTabPage Then
			Me.ChangeDensityValue()
		End If
	End Sub

	''' <summary>
	'''  Change Density Unit Label and UpDownValue
	''' </summary>
	''' <remarks></remarks>
	Private Sub ChangeDensityValue()

		' This variable holds the density unit text, taken from the unit grid's density row in
		' column 1.
		Dim selectedTempUnit As String = CStr(DirectCast(_unitSettiongControl1.grid, C1FlexGridBase).Item(_unitSettiongControl1.DensityRow, 1))
		' The label text acts as the record of the unit the up-downs currently show. Repeated
		' visits with no unit change therefore leave the values untouched, and no value is
		' converted twice.
		If _densityUnitLabel.Text <> selectedTempUnit Then
			_densityUnitLabel.Text = selectedTempUnit
			_densityUnitLabel2.Text = selectedTempUnit
			Dim r410 As Decimal = TextTools.GetNumValue(_densityR410UpDown, False)
			Dim r32 As Decimal = TextTools.GetNumValue(_densityR32UpDown, False)
			' Only the two exact unit strings trigger a conversion. kg/m³ gets 3 decimal places
			' and lbs/feet³ gets 4. Any other text updates the labels but leaves the numbers and
			' decimal places as they are.
			If selectedTempUnit = "kg/m³" Then
				r410 = ConvertValue.DensityLbFeet_to_Kgmeter(r410)
				r32 = ConvertValue.DensityLbFeet_to_Kgmeter(r32)
				' Add 100636 Start
				_densityR410UpDown.DecimalPlaces = 3
				_densityR32UpDown.DecimalPlaces = 3
				' Add 100636 End
			ElseIf selectedTempUnit = "lbs/feet³" Then
				r410 = ConvertValue.DensityKgmeter_to_LbFeet(r410)
				r32 = ConvertValue.DensityKgmeter_to_LbFeet(r32)
				' Add 100636 Start
				_densityR410UpDown.DecimalPlaces = 4
				_densityR32UpDown.DecimalPlaces = 4
				' Add 100636 End
			End If

			' Values are written after `DecimalPlaces` has been set, so they are shown at the new
			' precision.
			TextTools.SetNumValue(_densityR410UpDown, r410)
			TextTools.SetNumValue(_densityR32UpDown, r32)
		End If
	End Sub

	''' <summary>
	''' DesignConditionNumericUpDown_ValueChanged
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub DesignConditionNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		' The Celsius flag and unit text are taken from the active setting at call time, so the
		' check follows the unit currently shown.
		Dim isCelsius As Boolean = False
		If _activeUnitSetting.UnitSettingDict(PhysicalUnitType.Temperature) = PhysicalUnit.Celsius Then
			isCelsius = True
		End If

		Dim targetObject As NumericUpDown = CType(sender, NumericUpDown)
		Dim checkType As DesignConditionTypes = DesignConditionTypes.None
		Dim designConditionUnitText As String = _activeUnitSetting.GetUnitText(PhysicalUnitType.Temperature, False)
		' The sender is matched to a condition type by control name. A control not listed here
		' keeps `None`, and the check is still called with it.
		Select Case targetObject.Name
			' #4306 Add Start. 2016/08/06
			Case _intCoolDBNumeric.Name
				checkType = DesignConditionTypes.IndoorDBCooling
			Case _intCoolWBNumeric.Name
				checkType = DesignConditionTypes.IndoorWBCooling
			Case _intCoolRHNumeric.Name
				checkType = DesignConditionTypes.IndoorRHCooling
				' #4306 Add End.
			Case _intHeatDBNumeric.Name
				checkType = DesignConditionTypes.IndoorDBHeating
			Case _outCoolDBNumeric.Name
				checkType = DesignConditionTypes.OutDoorDBCooling
			Case _outHeatWBNumeric.Name
				checkType = DesignConditionTypes.OutDoorWBHeating
			Case _afaCoolWBNumeric.Name
				checkType = DesignConditionTypes.IntakeAirWBCooling
			Case _afaHeatDBNumeric.Name
				checkType = DesignConditionTypes.IntakeAirDBHeating
				' Add 100639 Start
			Case _afaCoolDBNumeric.Name
				checkType = DesignConditionTypes.IntakeAirDBCooling
				' Add 100639 End
				' #4306 Add Start. 2016/08/06
			Case _afaRHNumeric.Name
				checkType = DesignConditionTypes.IntakeAirRHCooling
				' #4306 Add End.
		End Select

		' Every control is checked with the same fixed trailing arguments. Only the control, its
		' type, the unit text and the Celsius flag vary.
		TextTools.CheckDesignConditions(targetObject, checkType, designConditionUnitText, isCelsius, Double.MaxValue, Double.MaxValue, False, Decimal.Zero)
	End Sub

	''' <summary>
	''' Click Reset Button
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub _tempResetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _tempResetButton.Click

		' Defaults are restored only after the user confirms with OK. Cancel leaves every control
		' unchanged.
		If _
			MessageBox.Show(MyBase.getString("D0045M0002"), Application.ProductName, _
							Windows.Forms.MessageBoxButtons.OKCancel, Windows.Forms.MessageBoxIcon.Asterisk) = Windows.Forms.DialogResult.OK Then

			' The flag stays set across all writes so the DB/WB handlers never recompute RH
			' midway. RH is instead set directly from the default DB/WB pair.
			_dataLoading = True

			' Defaults are held in the base unit, as the `BaseUnitToUnit` calls show. They are
			' looked up by the integer keys below, and a missing key would throw before
			' `_dataLoading` is cleared.
			Dim defaultValues As SortedDictionary(Of Integer, FixedDefaultValue) = FixedDatas.DefaultValues

			Const InternalCoolDB As Integer = 53 ' Cooling - Internal unit DB
			Const InternalCoolWB As Integer = 54 ' Cooling - Internal unit WB
			Const InternalHeatDB As Integer = 56 ' Heating - Internal unit DB
			Const OutCoolDB As Integer = 59 ' Cooling - Outside unit DB
			Const OutHeatWB As Integer = 63 ' Heating - Outside unit WB
			Const FreshCoolDB As Integer = 65 ' Fresh Cooling DB 
			Const FreshCoolWB As Integer = 66 ' Fresh Cooling WB 
			Const FreshHeatDB As Integer = 67 ' Fresh Heating DB 
			' The base-unit defaults are kept here so that RH is computed from base values, not
			' from the converted display values.
			Dim tempCooldb As Decimal = 0
			Dim tempCoolWb As Decimal = 0

			' #3914 Upd Start. 2016/05/26
			Dim targetValue As Decimal = defaultValues(InternalCoolDB).Value
			tempCooldb = targetValue
			Dim tempValue As Decimal = _activeUnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, targetValue)
			TextTools.SetNumValue(_intCoolDBNumeric, tempValue)

			targetValue = defaultValues(InternalCoolWB).Value
			tempCoolWb = targetValue
			tempValue = _activeUnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, targetValue)
			TextTools.SetNumValue(_intCoolWBNumeric, tempValue)

			' This passes base-unit DB/WB to `CalcRH`, the same way
			' `InterenalCoolTemp_ValueChanged` converts the displayed values to base before
			' calling it.
			TextTools.SetNumValue(_intCoolRHNumeric, _calcTemp.CalcRH(tempCooldb, tempCoolWb, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False))

			targetValue = defaultValues(InternalHeatDB).Value
			tempValue = _activeUnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, targetValue)
			TextTools.SetNumValue(_intHeatDBNumeric, tempValue)

			targetValue = defaultValues(OutCoolDB).Value
			tempCooldb = targetValue
			tempValue = _activeUnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, targetValue)
			TextTools.SetNumValue(_outCoolDBNumeric, tempValue)

			targetValue = defaultValues(OutHeatWB).Value
			tempCoolWb = targetValue
			tempValue = _activeUnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, targetValue)
			TextTools.SetNumValue(_outHeatWBNumeric, tempValue)

			' Fresh-air cooling DB/WB are kept separately so the fresh-air RH uses its own pair.
			Dim tempFreshCoolDB As Decimal = 0
			Dim tempFreshCoolWB As Decimal = 0

			targetValue = defaultValues(FreshCoolDB).Value
			tempFreshCoolDB = targetValue
			tempValue = _activeUnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, targetValue)
			TextTools.SetNumValue(_afaCoolDBNumeric, tempValue)

			targetValue = defaultValues(FreshCoolWB).Value
			tempFreshCoolWB = targetValue
			tempValue = _activeUnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, targetValue)
			TextTools.SetNumValue(_afaCoolWBNumeric, tempValue)

			targetValue = defaultValues(FreshHeatDB).Value
			tempValue = _activeUnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, targetValue)
			TextTools.SetNumValue(_afaHeatDBNumeric, tempValue)
			' Add #4306 Start. 2016/08/06
			TextTools.SetNumValue(_afaRHNumeric, _calcTemp.CalcRH(tempFreshCoolDB, tempFreshCoolWB, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False))
			' Add #4306 End.
			' #3914 Upd End.
			' Task #14355 Start
			_dataLoading = False
			' Task #14355 End
		End If

	End Sub

	''' <summary>
	''' Indoor cooling RH is recomputed whenever DB or WB changes. Both displayed values are
	''' converted to base, passed to `CalcRH`, and the result is written to the RH control. The
	''' handler does nothing until `_calcTemp` exists or while `_dataLoading` is set. The flag is
	''' raised during the write so the RH handler does not in turn rewrite WB.
	''' </summary>
	Private Sub InterenalCoolTemp_ValueChanged(sender As Object, e As EventArgs) Handles _intCoolDBNumeric.ValueChanged, _
		_intCoolWBNumeric.ValueChanged
		If _calcTemp IsNot Nothing AndAlso Not _dataLoading Then
			_dataLoading = True
			Dim db As Decimal = _activeUnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, TextTools.GetNumValue(_intCoolDBNumeric, False))
			Dim wb As Decimal = _activeUnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, TextTools.GetNumValue(_intCoolWBNumeric, False))
			TextTools.SetNumValue(_intCoolRHNumeric, _calcTemp.CalcRH(db, wb, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False))
			_dataLoading = False
		End If
	End Sub

	''' <summary>
	''' This is the reverse of the handler above: an RH edit derives WB from DB and RH in the base
	''' unit. The result is rounded to `_decimalLength` places away from zero before conversion to
	''' the display unit. For example, with one decimal place 23.45 becomes 23.5. RH is passed as
	''' the raw control value because it has no unit.
	''' </summary>
	Private Sub InterenalCoolRH_ValueChanged(sender As Object, e As EventArgs) Handles _intCoolRHNumeric.ValueChanged
		If _calcTemp IsNot Nothing AndAlso Not _dataLoading Then
			_dataLoading = True
			Dim db As Decimal = _activeUnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, TextTools.GetNumValue(_intCoolDBNumeric, False))
			Dim wb As Decimal = Math.Round(_calcTemp.CalcWetBulb(db, _intCoolRHNumeric.Value, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal), _decimalLength, MidpointRounding.AwayFromZero)
			TextTools.SetNumValue(_intCoolWBNumeric, _activeUnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, wb))
			_dataLoading = False
		End If
	End Sub

	''' <summary>
	''' Same flow as the indoor DB/WB handler, for the fresh-air cooling pair. It also uses
	''' `RHType.Internal`.
	''' </summary>
	Private Sub FreshAirCool_ValueChanged(sender As Object, e As EventArgs) Handles _afaCoolDBNumeric.ValueChanged, _
	   _afaCoolWBNumeric.ValueChanged
		If _calcTemp IsNot Nothing AndAlso Not _dataLoading Then
			_dataLoading = True
			Dim db As Decimal = _activeUnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, TextTools.GetNumValue(_afaCoolDBNumeric, False))
			Dim wb As Decimal = _activeUnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, TextTools.GetNumValue(_afaCoolWBNumeric, False))
			TextTools.SetNumValue(_afaRHNumeric, _calcTemp.CalcRH(db, wb, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False))
			_dataLoading = False
		End If
	End Sub

	''' <summary>
	''' Rebuilds the second-region list for the chosen frequency. With 50 Hz checked it keeps
	''' regions whose `Cycle` contains 1; otherwise it keeps those containing 2. The handler is
	''' ignored while `_dataLoading` is set. The previous selection is restored if still listed,
	''' otherwise the first item is chosen, and the remote-controller settings are refreshed in
	''' either case.
	''' </summary>
	Private Sub _50HzRadioBtn_CheckedChanged(sender As Object, e As EventArgs) Handles _50HzRadioBtn.CheckedChanged
		' Add #13769 Start
		If _dataLoading Then Return

		' Remember combobox selected item
		Dim selectedItem As String = ""
		' #19553 Upd Start. 2018/09/20
		If Me._region2ndComboBox.SelectedItem IsNot Nothing Then
			selectedItem = CType(Me._region2ndComboBox.SelectedItem, String)
		End If
		' #19553 Upd End.
		'' set region2nd name in combobox
		Me._region2ndComboBox.Items.Clear()

		' `_secondRegions` maps a display name to a key, and the key's integer value indexes
		' `FixedDatas.Region_ModelEnums`.
		For Each m As KeyValuePair(Of String, SecondRegionKeys) In Me._secondRegions
			Dim region2ndModel As FixedRegion_ModelEnum = FixedDatas.Region_ModelEnums(CInt(m.Value))

			If _50HzRadioBtn.Checked Then
				' FREQUENCY = 50の場合は"Cycle = 1"の2ndリージョンを追加
				If region2ndModel.Cycle.Contains(1) Then
					Me._region2ndComboBox.Items.Add(m.Key)
				End If
			Else
				' FREQUENCY = 60の場合は"Cycle = 2"の2ndリージョンを追加
				If region2ndModel.Cycle.Contains(2) Then
					Me._region2ndComboBox.Items.Add(m.Key)
				End If
			End If
		Next

		' Setting the selection raises `SelectedIndexChanged` whenever the index changes. That
		' runs the product and system refresh in `_region2ndComboBox_SelectedIndexChanged`.
		If Me._region2ndComboBox.Items.Contains(selectedItem) Then
			Me._region2ndComboBox.SelectedItem = selectedItem
		Else
			Me._region2ndComboBox.SelectedIndex = 0
		End If

		'#16627 2014.08.04 Mod Start
		SetRemotecontroller()
		'#16627 2014.08.04 Mod End
		' Add #13769 End 
	End Sub

	''' <summary>
	''' _region2ndComboBox SelectedIndexChanged Event
	''' </summary>
	''' <param name="sender">Object Information</param>
	''' <param name="e">Event Information</param>
	''' <remarks>#19493 Add. 2018/08/22</remarks>
	Private Sub _region2ndComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _region2ndComboBox.SelectedIndexChanged
		' Any change of second region refreshes product, LC choices, system and remote controller
		' in this order.
		SetProduct()
		LCchoicesControl()
		Me.SetSystem()

		'#16627 2014.08.04 edit Start
		Me.SetRemotecontroller()
		'#16627 2014.08.04 edit End 
	End Sub
#End Region

	' Add 100630 Start
	''' <summary>
	''' Form_Load event
	''' </summary>
	Private Sub Application_Option_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' #61347 Add Start
		_appSettingTabPage.BackColor = Color.White
		' Gives the three setting pages a white background when the form loads.
		_tempretureTabPage.BackColor = Color.White
		_unitMeasurementTabPage.BackColor = Color.White
		' #61347 Add End
	End Sub
	' Add 100630 End

	' #55520 Add Start. 2019/10/24
	Private Sub _autoNameAtPreparedByCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles _autoNameAtPreparedByCheckBox.CheckedChanged
		' The prepared-by box is locked while auto-name is on and is filled with the licensed
		' user's first and last names separated by a space. Unchecking re-enables the box but
		' keeps the filled text.
		_preparedTextBox.Enabled = Not _autoNameAtPreparedByCheckBox.Checked

		If _autoNameAtPreparedByCheckBox.Checked Then
			_preparedTextBox.Text = _licenseManager.UserConfig.FName + " " + _licenseManager.UserConfig.LName
		End If
	End Sub
	' #55520 Add End

#Region "Tempreture Setting Tab - Import Export Template"
	''' <summary>
	''' Click Import Button
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub ImportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _importButton.Click
		Dim importDesignConditions As DesignConditions = Nothing
		Dim finished As Boolean = False
		' Clearing the flag lets `GetCellData` show its message again for this import, and gives
		' `finished` a fresh error state.
		If _isExistNotNumeric Then
			_isExistNotNumeric = False
		End If

		Using openFileDialog As New OpenFileDialog
			With openFileDialog
				.Title = Me.getString("D0001F0027")
				.DefaultExt = Me._extension
				' Select xlsx file only
				' /// modified 2013/02/07 for v2.1.8 bug:17192 >>
				.Filter = "Excel Files (*.xlsx)|*.xlsx"
				' /// modified 2013/02/07 for v2.1.8 bug:17192 <<
			End With

			' Cancelling the file dialog returns before anything is read or changed.
			If openFileDialog.ShowDialog = DialogResult.Cancel Then
				Return
			Else
				importDesignConditions = New DesignConditions()
				' `Close` in `Finally` runs even when opening or reading throws. The exception
				' itself is not caught here and still leaves the handler.
				Dim reportBook As New ReportBook(openFileDialog.FileName, "")
				Try
					reportBook.Open()

					' Get metric Excel Data
					' Check index of sheet
					If reportBook.ExBook.Sheets.Count > 1 Then
						Dim sheet As ExSheet = reportBook.ExBook.Sheets(0)
						GetExcelData(importDesignConditions, sheet, True)

						' Get imperial Excel Data
						sheet = reportBook.ExBook.Sheets(1)
						GetExcelData(importDesignConditions, sheet, False)

						' `finished` is set only if no cell failed in either sheet.
						If Not _isExistNotNumeric Then
							finished = True
						End If
					End If
				Finally
					reportBook.Close()
				End Try
			End If

		End Using

		' Shown only if GetCellData has not already reported a bad cell, so the user sees at most
		' one message. The import below runs only when the whole workbook was read cleanly.
		If Not finished AndAlso Not _isExistNotNumeric Then
			' Document have some incorrectly
			MessageBox.Show(Me.getString("D0061M0002"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
		End If
		' On any failure the active conditions and list box are left as they were.
		If Not finished Then
			Return
		End If

		' Import Data
		_activeDesignConditions.Import(importDesignConditions)

		' Set data to _designConditionListBox
		' to update data in main form
		' Add 100604 Start
		' Clear Item avoids duplicate
		_designConditionListBox.Items.Clear()
		' Add 100604 End
		For Each design As DesignCondition In GetList()
			' The list box is rebuilt from `GetList` after being cleared, so the names reflect the
			' conditions after import.
			_designConditionListBox.Items.Add(design.Name)
		Next
	End Sub

	''' <summary>
	''' Scans column 1 from row 7 to `PageRows - 1`, so `PageRows` = 10 reads rows 7, 8 and 9. Each
	''' row with a non-empty name becomes a new condition tagged with the sheet's unit system. Empty
	''' rows are skipped rather than ending the scan, so gaps are allowed.
	''' </summary>
	Private Sub GetExcelData(ByRef importDesignConditions As DesignConditions, ByVal sheet As ExSheet, ByVal isImperial As Boolean)
		Dim targetData As DesignCondition

		For i As Integer = 7 To sheet.PageRows - 1
			Dim data As Object = sheet.GetValueByAddress(i, 1)
			If data IsNot Nothing AndAlso data.ToString.Length <> 0 Then
				'Set basic data
				targetData = importDesignConditions.Add()
				targetData.Name = data.ToString
				targetData.isImperial = isImperial

				'Set temperture data
				SetTemperetureData(targetData, i, sheet)
			End If
		Next
	End Sub

	''' <summary>
	''' Set temperture settings for each record from excel file
	''' </summary>
	''' <param name="rowIndex"></param>
	''' <param name="sheet"></param>
	''' <remarks></remarks>
	Private Sub SetTemperetureData(ByRef targetData As DesignCondition, ByVal rowIndex As Integer, ByVal sheet As ExSheet)
		' The columns read are: 2 indoor cooling DB, 3 indoor cooling WB, 5 indoor heating DB, 6
		' outdoor cooling DB, 7 outdoor heating WB, 8 fresh-air cooling WB, 9 fresh-air heating DB
		' and 10 fresh-air cooling DB. Column 4, which export fills with RH, is never read. This
		' layout must stay in step with `SetExportData`.
		targetData.Internal.DB.Cooling = GetCellData(sheet.GetValueByAddress(rowIndex, 2))
		targetData.Internal.WB.Cooling = GetCellData(sheet.GetValueByAddress(rowIndex, 3))
		' RH is computed only after DB and WB are set. It uses `_calcSub` with the row's
		' `isImperial` flag, unlike the dialog handlers, which use `_calcTemp` on base-unit
		' values.
		targetData.Internal.RH.Cooling = Me._calcSub.CalcRH(targetData.isImperial, targetData.Internal.DB.Cooling, targetData.Internal.WB.Cooling, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal)
		targetData.Internal.DB.Heating = GetCellData(sheet.GetValueByAddress(rowIndex, 5))

		targetData.Outdoor.DB.Cooling = GetCellData(sheet.GetValueByAddress(rowIndex, 6))
		targetData.Outdoor.WB.Heating = GetCellData(sheet.GetValueByAddress(rowIndex, 7))

		' Fresh-air RH is recalculated from the fresh-air DB and WB, as the internal RH is.
		targetData.FreshAir.WB.Cooling = GetCellData(sheet.GetValueByAddress(rowIndex, 8))
		targetData.FreshAir.DB.Heating = GetCellData(sheet.GetValueByAddress(rowIndex, 9))
		targetData.FreshAir.DB.Cooling = GetCellData(sheet.GetValueByAddress(rowIndex, 10))
		' This must come after column 10 is read, because fresh-air cooling DB is the last input
		' it needs.
		targetData.FreshAir.RH.Cooling = Me._calcSub.CalcRH(targetData.isImperial, targetData.FreshAir.DB.Cooling, targetData.FreshAir.WB.Cooling, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal)
	End Sub

	''' <summary>
	''' Check and export cell data
	''' </summary>
	''' <param name="targetData">Cell Data</param>
	''' <returns>Convert cell data to decimal</returns>
	''' <remarks>Add 100603</remarks>
	Private Function GetCellData(ByVal targetData As Object) As Decimal
		' Returns zero for a cell that is missing, not numeric, or outside `_conditionMin` to
		' `_conditionMax`. Both bounds are inclusive, so a value equal to either limit is
		' accepted. The zero is stored, but the import is abandoned because the flag blocks
		' `finished`.
		Dim value As Decimal = Decimal.Zero
		Dim isInvalid As Boolean = False
		If targetData IsNot Nothing AndAlso IsNumeric(targetData) Then
			' `targetData` is an `Object` here, so these comparisons and the assignment below are
			' resolved at run time.
			If (_conditionMin > targetData) OrElse (_conditionMax < targetData) Then
				isInvalid = True
			Else
				value = targetData
			End If
		Else
			isInvalid = True
		End If
		' The message appears once per import: the first bad cell shows it and sets the flag, and
		' later bad cells only return zero.
		If isInvalid AndAlso (Not _isExistNotNumeric) Then
			MessageBox.Show(Me.getString("D0061M0002"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
			_isExistNotNumeric = True
		End If
		Return value
	End Function

	''' <summary>
	''' Click Export Button
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub ExportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _exportButton.Click
		' Show SaveFileDialog
		Using saveFileDialog As New SaveFileDialog
			' The dialog starts in the user's documents folder with the configured export name and
			' an `.xlsx` filter.
			saveFileDialog.Title = Me.getString("D0033F0007")
			saveFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
			saveFileDialog.FileName = Me._exportFileName
			saveFileDialog.DefaultExt = Me._extension
			' Add 100613 Start
			saveFileDialog.Filter = "Excel Files (*.xlsx)|*.xlsx"
			' Add 100613 End
			If saveFileDialog.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
				Return
			End If

			'Define outputFolderPath and outputFileName
			Dim outputFolderPath As String = Path.GetDirectoryName(saveFileDialog.FileName)
			' Whatever extension the user typed is replaced by `_extension`. For example,
			' "conds.txt" is saved as "conds" followed by `_extension`.
			Dim outputFileName As String = Path.GetFileNameWithoutExtension(saveFileDialog.FileName) & Me._extension
			' Add 100613 Start
			Dim saveReportBookList As List(Of ReportBook) = New List(Of ReportBook)
			Dim saveDocumentList As List(Of String) = New List(Of String)
			' The book is built from the template beside the executable. `outputFileName` names
			' the file later written by `SaveAs` into the chosen folder.
			Dim reportBook As New ReportBook(Path.Combine(Windows.Forms.Application.StartupPath, Me._templateFileName), outputFileName)
			Dim allowOverwriteDocument As Boolean = True
			saveReportBookList.Add(reportBook)

			saveDocumentList.Add(outputFileName)

			'Check if Document is existed
			Dim updateDocumentList As List(Of String) = GetUpdateOutputDocumentList(outputFolderPath, saveDocumentList)

			' The lists hold exactly one name here. Writability is checked only when that file
			' already exists, and a failure blocks the export after a warning.
			If (saveReportBookList.Count <> 0) AndAlso (updateDocumentList.Count <> 0) Then

				' Check not writable file
				Dim dontWriteDocumentList As List(Of String) = Me.GetDontWriteOutputDocumentList(outputFolderPath, saveDocumentList)

				If dontWriteDocumentList.Count <> 0 Then
					Dim message As String = Me.getString("D0053M0001") & vbCrLf
					For Each documentName As String In dontWriteDocumentList
						message = message & vbCrLf & "'" & documentName & "'"
					Next
					MessageBox.Show(message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
					allowOverwriteDocument = False
				End If
			End If

			' The in-use check also runs only for an existing file. It can show a second warning
			' after the first one.
			If (saveReportBookList.Count <> 0) AndAlso (updateDocumentList.Count <> 0) Then
				' Check using file
				Dim usingDocumentList As List(Of String) = Me.GetUsingOutputDocumentList(outputFolderPath, saveDocumentList)

				If usingDocumentList.Count <> 0 Then
					Dim message As String = Me.getString("D0053M0002") & vbCrLf
					For Each documentName As String In usingDocumentList
						message = message & vbCrLf & "'" & documentName & "'"
					Next
					MessageBox.Show(message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
					allowOverwriteDocument = False
				End If
			End If
			' Add 100613 End

			If Not allowOverwriteDocument Then
				' Either failed check stops the export before the template is opened.
				Return
			End If

			' Split the profiles into metric and imperial
			CheckIsImperial()

			' `CheckIsImperial` has just filled the two lists that `SetExportData` reads.
			Try
				reportBook.Open()

				' Set metric data data from temp file
				Dim sheet As ExSheet = reportBook.ExBook.Sheets(0)
				SetExportData(sheet, True)

				' Set imperial data from temp file
				sheet = reportBook.ExBook.Sheets(1)
				SetExportData(sheet, False)
				' The first (metric) sheet is made active before saving, so the file opens on it.
				reportBook.SetActiveSheetNo(0)
				reportBook.SaveAs(outputFolderPath)

				' Create output file list(use for starting of process)
				If MessageBox.Show(Me.getString("D0053M0003"), Me.Text,
					  MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then

					' Start excel work sheet
					' Start processing
					' #36898 modified 2015.09.09
					Dim filePathList As New List(Of String)()
					' The saved file is offered for opening only if it exists at the expected
					' path. An empty list makes `RunApplication` return at once.
					Dim printfilePath As String = Path.Combine(outputFolderPath, reportBook.GetOutputFileName)
					If File.Exists(printfilePath) Then
						filePathList.Add(printfilePath)
					End If
					Me.RunApplication(Me, filePathList, Me._excelProcessName)
					' #36898 modified 2015.09.09
				End If

			Finally
				reportBook.Close()
			End Try 'End reportBook
		End Using 'End using saveFileDialog
	End Sub

	''' <summary>
	''' Set Metric and Imperial
	''' </summary>
	''' <remarks>Add 100604</remarks>
	Private Sub CheckIsImperial()
		' Fresh lists are created on each call, so repeated exports do not accumulate profiles.
		Me._imperialProfilesList = New List(Of DesignCondition)
		Me._metricProfilesList = New List(Of DesignCondition)

		For Each profileData As DesignCondition In _activeDesignConditions
			If profileData.isImperial Then
				Me._imperialProfilesList.Add(profileData)
			Else
				Me._metricProfilesList.Add(profileData)
			End If
		Next
	End Sub

	''' <summary>
	''' Set data to Template file
	''' </summary>
	''' <param name="sheet">ReportBook Sheet</param>
	''' <param name="isImperial">Imperial</param>
	''' <remarks></remarks>
	Private Sub SetExportData(ByRef sheet As ExSheet, ByVal isImperial As Boolean)
		' Writes one profile per row, starting at row 7, in the column layout that import reads,
		' plus RH in column 4. For example, the third profile lands in row 9.
		Dim row As Integer = 0

		Dim profiles As List(Of DesignCondition)
		If isImperial Then
			profiles = _imperialProfilesList
		Else
			profiles = _metricProfilesList
		End If

		For Each data As DesignCondition In profiles
			Dim rowNo As Integer = 7 + row
			sheet.SetValueByAddress(rowNo, 1, data.Name)
			sheet.SetValueByAddress(rowNo, 2, data.Internal.DB.Cooling)
			sheet.SetValueByAddress(rowNo, 3, data.Internal.WB.Cooling)
			sheet.SetValueByAddress(rowNo, 4, data.Internal.RH.Cooling)
			sheet.SetValueByAddress(rowNo, 5, data.Internal.DB.Heating)
			sheet.SetValueByAddress(rowNo, 6, data.Outdoor.DB.Cooling)
			sheet.SetValueByAddress(rowNo, 7, data.Outdoor.WB.Heating)
			sheet.SetValueByAddress(rowNo, 8, data.FreshAir.WB.Cooling)
			sheet.SetValueByAddress(rowNo, 9, data.FreshAir.DB.Heating)
			sheet.SetValueByAddress(rowNo, 10, data.FreshAir.DB.Cooling)
			row += 1
		Next

	End Sub


#End Region

#Region "Export Function"

	''' <summary>
	''' Run the application
	''' </summary>
	''' <param name="ownerForm">The Form instance who called this method.</param>
	''' <param name="filePathList"></param>
	''' <remarks>#36898 Add. 2015.09.10</remarks>
	Public Sub RunApplication(ByVal ownerForm As Form, ByVal filePathList As List(Of String), ByVal processName As String)
		' An empty list returns before the cursor is touched.
		If filePathList.Count = 0 Then Return
		' Cursor the Wait
		Dim acForm As Form = Form.ActiveForm
		' The active form's cursor is saved here and restored on both the success and the error
		' path.
		Dim savedCursor As Cursor = Nothing
		If acForm IsNot Nothing Then
			savedCursor = acForm.Cursor
			acForm.Cursor = Cursors.WaitCursor
		End If
		'Check process started
		Dim error1 As Exception = Nothing

		' Check OutputFolder
		Dim proc As Process = Nothing
		' Every path is tried even after a failure. Only the first exception is kept for the
		' message.
		For Each filePath As String In filePathList
			Try
				' Execute file
				proc = Process.Start(filePath)
			Catch ex As Exception
				If error1 Is Nothing Then
					error1 = ex
				End If
			End Try
		Next

		' With no error the cursor is restored and the method returns without a message.
		If error1 Is Nothing Then
			If proc Is Nothing AndAlso Not String.IsNullOrEmpty(processName) Then
				Dim ps() As Process = Process.GetProcessesByName(processName)
				If ps.Length <> 0 Then
					proc = ps(0)
				End If
			End If

			If acForm IsNot Nothing Then
				acForm.Cursor = savedCursor
			End If
			Return
		End If

		'Start process error
		If acForm IsNot Nothing Then
			acForm.Cursor = savedCursor
		End If
		Dim resource As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
		Dim message As String = String.Empty
		' A single file gets a message that includes its name. Several files get a general
		' message. In both cases the first exception's text is appended.
		If filePathList.Count = 1 Then
			message = String.Format(resource.GetString("D0013M0014"), Path.GetFileName(filePathList(0)))
		Else
			message = resource.GetString("D0013M0015")
		End If
		If error1 IsNot Nothing Then
			message += error1.Message
		End If
		MessageBox.Show(ownerForm, message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
		Return
	End Sub
	' #36898 Add End. 2015.09.10

	''' <summary>
	''' Get the documents that already exist in the output folder
	''' </summary>
	''' <param name="outputFolderPath">Output folder</param>
	''' <param name="fileNameList">Document names</param>
	''' <returns>Existing document names</returns>
	Private Function GetUpdateOutputDocumentList(ByVal outputFolderPath As String, ByVal fileNameList As List(Of String)) As List(Of String)
		' Each name is joined to the folder and kept only if that file exists.
		Dim resultList As New List(Of String)
		For Each fileName As String In fileNameList
			If File.Exists(Path.Combine(outputFolderPath, fileName)) Then
				resultList.Add(fileName)
			End If
		Next
		Return resultList
	End Function

	''' <summary>
	''' Get the documents that can't be written in the output folder
	''' </summary>
	''' <param name="outputFolderPath">Output folder</param>
	''' <param name="fileNameList">Document names</param>
	''' <returns>Not writable document names</returns>
	Private Function GetDontWriteOutputDocumentList(ByVal outputFolderPath As String, ByVal fileNameList As List(Of String)) As List(Of String)
		' Keeps the names whose full path fails `IsFileWrite`, preserving input order.
		Dim resultList As New List(Of String)
		For Each fileName As String In fileNameList
			If Not IsFileWrite(Path.Combine(outputFolderPath, fileName)) Then
				resultList.Add(fileName)
			End If
		Next
		Return resultList
	End Function

#End Region

End Class
