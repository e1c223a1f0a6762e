Imports VALVIRIO.SystemDrawing.Model

''' <summary>
''' 季節別消費電力
''' The seasonal power consumption settings of the active system (DataSPC: country and city,
''' thermo-off values, heating and cooling periods, weekly run times) on the Setting tab, and its
''' charts (GraphDialog_2, which runs CalSPC) on the Seasonal Charts tab. Calculate stores the
''' settings in the document's DataSPC and shows the charts of them.
''' </summary>
Public Class MainSPC_2
    Inherits DialogBaseBase

    ''' <summary>The SetTime fields of the hours 0 to 23.</summary>
    Private Shared ReadOnly _hourFields As String() = {"Zero", "One", "Two", "Three", "Four", "Five", "Six", "Seven", "Eight", "Nine", "Ten", "Eleven",
        "Twelve", "Thirteen", "Fourteen", "Fifteen", "Sixteen", "Seventeen", "Eighteen", "Nineteen", "Twenty", "TwentyOne", "TwentyTwo", "TwentyThree"}

    Private _graphDialog As GraphDialog_2 = Nothing
    Private _system As TubingSystem = Nothing

    Public Sub New(ByVal root As IDialogArgs)
        MyBase.New(root)
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        '共通処理で各コントロールのテキスト、Tag名を設定する
        Me.initializeWindow(Me)

        _system = _adoc.ActiveSystem
        Dim data As DataSPC = _adoc.SeasonalPowerConsumption.DataSPC
        Dim key As Integer = _system.Key
        Me.Text = Me.Text & " - " & _system.SystemName
        ' The thermo-off values are stored in the base unit (CalSPC compares them with the weather data) and entered in the
        ' project's temperature unit.
        For Each box As NumericUpDown In {_heatingThermoOffNumericUpDown, _coolingThermoOffNumericUpDown}
            box.Maximum = InProjectUnit(box.Maximum)
            box.Minimum = InProjectUnit(box.Minimum)
        Next

        ' One row per day (DataSPC.Weekly: Monday first), one check box column per hour.
        For Each grid As DataGridView In {_heatingRunTimeDataGridView, _coolingRunTimeDataGridView}
            For hour As Integer = 0 To 23
                grid.Columns.Add(New DataGridViewCheckBoxColumn With {.HeaderText = hour.ToString(), .Width = 30})
            Next
            For day As Integer = 0 To 6
                grid.Rows.Add()
                grid.Rows(day).HeaderCell.Value = Globalization.DateTimeFormatInfo.CurrentInfo.AbbreviatedDayNames((day + 1) Mod 7)
            Next
        Next
        For Each country As String In _adoc.SeasonalPowerConsumption.WeatherData.WeatherDataArea.Keys
            _countryComboBox.Items.Add(country)
        Next

        If data.SystemKeyList.Contains(key) Then
            _countryComboBox.SelectedItem = data.CountryList(key)
            _cityComboBox.SelectedItem = data.CityList(key)
            _heatingThermoOffNumericUpDown.Value = InProjectUnit(data.HeatingThermoOffValues(key))
            _coolingThermoOffNumericUpDown.Value = InProjectUnit(data.CoolingThermoOffValues(key))
            ShowPeriod(data.FirstHeatingPeriod(key), _firstHeatingStartPicker, _firstHeatingEndPicker)
            ShowPeriod(data.SecondHeatingPeriod(key), _secondHeatingStartPicker, _secondHeatingEndPicker)
            ShowPeriod(data.CoolingPeriod(key), _coolingStartPicker, _coolingEndPicker)
            ShowPeriod(data.SecondCoolingPeriod(key), _secondCoolingStartPicker, _secondCoolingEndPicker)
            _useCoolingCheckBox.Checked = data.UseCoolingSetting(key)
            _useSecondCoolingCheckBox.Checked = data.UseSecondCoolingPeriod(key)
            ShowRunTimes(data.HeatingRunTimes(key), _heatingRunTimeDataGridView)
            ShowRunTimes(data.CoolingRunTimes(key), _coolingRunTimeDataGridView)
            ' A city the weather data no longer holds (its import reset, or a project from another computer) has no charts;
            ' its settings show, and Calculate takes the city chosen.
            If Equals(_countryComboBox.SelectedItem, data.CountryList(key)) AndAlso Equals(_cityComboBox.SelectedItem, data.CityList(key)) Then ShowCharts()
        Else
            ' A system without settings: the first city of the weather data; no heating (cooling)
            ' load once the outdoor temperature reaches the system's indoor design temperature;
            ' heating from the start of this year and at its end, cooling in summer (CalSPC takes
            ' each period within one year), the second cooling period in the second heating
            ' period's place; every hour of every day.
            Dim year As Integer = Date.Today.Year
            If _countryComboBox.Items.Count > 0 Then _countryComboBox.SelectedIndex = 0
            _heatingThermoOffNumericUpDown.Value = InProjectUnit(_system.InnerDesignCondition.DB.Heating)
            _coolingThermoOffNumericUpDown.Value = InProjectUnit(_system.InnerDesignCondition.DB.Cooling)
            ShowPeriod(New DataSPC.Period With {.StartDate = New Date(year, 1, 1), .EndDate = New Date(year, 4, 1)}, _firstHeatingStartPicker, _firstHeatingEndPicker)
            ShowPeriod(New DataSPC.Period With {.StartDate = New Date(year, 10, 1), .EndDate = New Date(year, 12, 31)}, _secondHeatingStartPicker, _secondHeatingEndPicker)
            ShowPeriod(New DataSPC.Period With {.StartDate = New Date(year, 6, 1), .EndDate = New Date(year, 9, 1)}, _coolingStartPicker, _coolingEndPicker)
            ShowPeriod(New DataSPC.Period With {.StartDate = New Date(year, 10, 1), .EndDate = New Date(year, 12, 31)}, _secondCoolingStartPicker, _secondCoolingEndPicker)
            _useCoolingCheckBox.Checked = True
            For Each grid As DataGridView In {_heatingRunTimeDataGridView, _coolingRunTimeDataGridView}
                For Each row As DataGridViewRow In grid.Rows
                    For Each cell As DataGridViewCell In row.Cells
                        cell.Value = True
                    Next
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' The dialog opens for every system: the settings of one without any are entered here.
    ''' </summary>
    Public ReadOnly Property CanOpen As Boolean
        Get
            Return _system IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Shows the charts of the active system's settings in DataSPC on the Seasonal Charts tab.
    ''' </summary>
    Private Sub ShowCharts()
        Dim spc As SeasonalPowerConsumption = _adoc.SeasonalPowerConsumption
        If _graphDialog IsNot Nothing Then _graphDialog.Close()
        ' The weather of the system's city, as the calculation reads it.
        Dim temperature As Dictionary(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal))) = spc.WeatherData.GetWeatherData(spc.DataSPC.CountryList(_system.Key), spc.DataSPC.CityList(_system.Key))
        Dim outdoorTempMinAndMax = spc.WeatherData.GetOutdoorTempMinAndMax(temperature)
        _graphDialog = New GraphDialog_2(spc.DataSPC, spc, temperature, _system, outdoorTempMinAndMax.MinTemperature.ToString(), outdoorTempMinAndMax.MaxTemperature.ToString())
        _graphDialog.FormBorderStyle = FormBorderStyle.None
        _graphDialog.Dock = DockStyle.Fill
        _graphPanel.Controls.Add(_graphDialog)
        _graphDialog.Show()
        _tabControl.SelectedTab = _chartTabPage
    End Sub

    Private Function InProjectUnit(ByVal temperature As Decimal) As Decimal
        Return _adoc.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, temperature)
    End Function

    Private Shared Sub ShowPeriod(ByVal period As DataSPC.Period, ByVal startPicker As DateTimePicker, ByVal endPicker As DateTimePicker)
        startPicker.Value = period.StartDate
        endPicker.Value = period.EndDate
    End Sub

    Private Shared Function EnteredPeriod(ByVal startPicker As DateTimePicker, ByVal endPicker As DateTimePicker) As DataSPC.Period
        Return New DataSPC.Period With {.StartDate = startPicker.Value.Date, .EndDate = endPicker.Value.Date}
    End Function

    Private Shared Sub ShowRunTimes(ByVal week As Dictionary(Of DataSPC.Weekly, DataSPC.SetTime), ByVal grid As DataGridView)
        For day As Integer = 0 To 6
            For hour As Integer = 0 To 23
                grid.Rows(day).Cells(hour).Value = GetType(DataSPC.SetTime).GetField(_hourFields(hour)).GetValue(week(CType(day, DataSPC.Weekly)))
            Next
        Next
    End Sub

    Private Shared Function EnteredRunTimes(ByVal grid As DataGridView) As Dictionary(Of DataSPC.Weekly, DataSPC.SetTime)
        grid.EndEdit()
        Dim week As New Dictionary(Of DataSPC.Weekly, DataSPC.SetTime)
        For day As Integer = 0 To 6
            ' Typed ValueType, not Object, so the fields are set on this one box.
            Dim time As ValueType = New DataSPC.SetTime()
            For hour As Integer = 0 To 23
                GetType(DataSPC.SetTime).GetField(_hourFields(hour)).SetValue(time, CBool(grid.Rows(day).Cells(hour).Value))
            Next
            week(CType(day, DataSPC.Weekly)) = CType(time, DataSPC.SetTime)
        Next
        Return week
    End Function

    Private Sub _countryComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _countryComboBox.SelectedIndexChanged
        _cityComboBox.Items.Clear()
        For Each city As String In _adoc.SeasonalPowerConsumption.WeatherData.WeatherDataArea(CStr(_countryComboBox.SelectedItem))
            _cityComboBox.Items.Add(city)
        Next
        If _cityComboBox.Items.Count > 0 Then _cityComboBox.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Stores the entered settings as the active system's in DataSPC, as a project file gives them
    ''' (DataSPC.LoadXml), and shows their charts.
    ''' </summary>
    Private Sub _calculateButton_Click(sender As Object, e As EventArgs) Handles _calculateButton.Click
        Dim data As DataSPC = _adoc.SeasonalPowerConsumption.DataSPC
        Dim key As Integer = _system.Key
        If Not data.SystemKeyList.Contains(key) Then data.SystemKeyList.Add(key)
        data.CountryList(key) = CStr(_countryComboBox.SelectedItem)
        data.CityList(key) = CStr(_cityComboBox.SelectedItem)
        data.HeatingThermoOffValues(key) = _adoc.UnitSetting.UnitToBaseUnit(GlobalModule.PhysicalUnitType.Temperature, _heatingThermoOffNumericUpDown.Value)
        data.CoolingThermoOffValues(key) = _adoc.UnitSetting.UnitToBaseUnit(GlobalModule.PhysicalUnitType.Temperature, _coolingThermoOffNumericUpDown.Value)
        data.FirstHeatingPeriod(key) = EnteredPeriod(_firstHeatingStartPicker, _firstHeatingEndPicker)
        data.SecondHeatingPeriod(key) = EnteredPeriod(_secondHeatingStartPicker, _secondHeatingEndPicker)
        data.CoolingPeriod(key) = EnteredPeriod(_coolingStartPicker, _coolingEndPicker)
        data.SecondCoolingPeriod(key) = EnteredPeriod(_secondCoolingStartPicker, _secondCoolingEndPicker)
        data.HeatingRunTimes(key) = EnteredRunTimes(_heatingRunTimeDataGridView)
        data.CoolingRunTimes(key) = EnteredRunTimes(_coolingRunTimeDataGridView)
        data.UseCoolingSetting(key) = _useCoolingCheckBox.Checked
        data.UseSecondCoolingPeriod(key) = _useSecondCoolingCheckBox.Checked
        ShowCharts()
    End Sub

    ' Mono difference: Mono's ShowDialog disables every other open form, the GraphDialog_2 placed
    ' in the panel among them, so its chart list could not be used; Windows disables only
    ' top-level windows. The graph is enabled again once this dialog shows, as there.
    Private Sub MainSPC_2_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If _graphDialog IsNot Nothing Then _graphDialog.Enabled = True
    End Sub

    Private Sub _closeButton_Click(sender As Object, e As EventArgs) Handles _closeButton.Click
        Me.Close()
    End Sub

End Class
