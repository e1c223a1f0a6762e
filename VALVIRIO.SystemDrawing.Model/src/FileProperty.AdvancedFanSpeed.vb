' Edits a document's fan speed coefficients, altitude coefficients, project default fan speed and
' design temperature conditions inside the FileProperty dialog. LoadAdvanced copies the document's
' Properties into the advanced tab's up-down controls, and SaveAdvanced writes them back; both act
' only when that tab is present. Fancoef_ValueChanged keeps each mode's five levels in order by
' tying every control's range to its neighbours, and the _loadFan flag holds that off while values
' are filled in. The five level buttons go through UpdateFanSpeed, which, after confirmation,
' pushes one fan speed to qualifying devices in every tubing system and moves the project-default
' marker label. TemperatureInithialize wires handlers and aligns labels, and LoadTemperature then
' fills the design condition tab from the active system, converting base-unit values to display
' units.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class FileProperty
    Inherits DialogBaseBase
    '#############################################################################################
    '# Name 　　　　　　   ： LoadAdvanced
    '# Parameters    　　  ： null
    '# Returns 　　　　　  ： void
    '# Description  　　　： Load Advanced
    '#############################################################################################
    Private Sub LoadAdvanced()
        ' Nothing is loaded when the advanced tab has been removed from the tab control, so the
        ' controls keep whatever they held before.
        If _propertyTab.TabPages.Contains(Me._advancedTabPage) Then
            With Me.CurrentDocument.Properties
                ' The project-default marker is placed first, so it reflects the stored default
                ' fan speed before any level button is pressed.
                Call Me.moveProjectDefaultLabel(.DefaultFanSpeed)
                ' Every up-down in the fan speed group is widened to 0..99 before values are set.
                ' Bounds left by an earlier Fancoef_ValueChanged pass, which ties each control to
                ' its neighbours, therefore do not clamp the values about to be loaded.
                For Each ctrl As Control In Me._fanSpeedGroupBox.Controls
                    If TypeOf ctrl Is NumericUpDown Then
                        With DirectCast(ctrl, NumericUpDown)
                            .Maximum = 99
                            .Minimum = 0
                        End With
                    End If
                Next
                ' Only the outer levels have fixed limits from the application defaults: the High
                ' controls get a ceiling and the Low controls a floor. The three middle levels are
                ' bounded only by the 0..99 range and by their neighbours.
                Dim coolH As FixedDefaultValue.AppSetTempLimits = FixedDefaultValue.AppSetTempLimits.FanCoefHighCoolMax  'COOL High default
                Dim sensH As FixedDefaultValue.AppSetTempLimits = FixedDefaultValue.AppSetTempLimits.FanCoefHighSensMax  'SENSIBLE High default
                Dim heatH As FixedDefaultValue.AppSetTempLimits = FixedDefaultValue.AppSetTempLimits.FanCoefHighHeatMax  'HEAT High default
                Dim coolL As FixedDefaultValue.AppSetTempLimits = FixedDefaultValue.AppSetTempLimits.FanCoefLowCoolMin  'COOL Low default
                Dim sensL As FixedDefaultValue.AppSetTempLimits = FixedDefaultValue.AppSetTempLimits.FanCoefLowSensMin  'SENSIBLE Low default
                Dim heatL As FixedDefaultValue.AppSetTempLimits = FixedDefaultValue.AppSetTempLimits.FanCoefLowHeatMin  'HEAT Low default

                Dim coolHValue As Decimal = FixedDatas.DefaultValues(coolH).Value  'COOL High default value
                Dim sensHValue As Decimal = FixedDatas.DefaultValues(sensH).Value  'SENSIBLE High default value
                Dim heatHValue As Decimal = FixedDatas.DefaultValues(heatH).Value  'HEAT High default value
                Dim coolLValue As Decimal = FixedDatas.DefaultValues(coolL).Value  'COOL Low default value
                Dim sensLValue As Decimal = FixedDatas.DefaultValues(sensL).Value  'SENSIBLE Low default value
                Dim heatLValue As Decimal = FixedDatas.DefaultValues(heatL).Value  'HEAT Low default value

                ' The limits are applied before the values, so the controls' ranges and the
                ' Math.Min/Math.Max clamping below use the same numbers.
                Me._coolingHighUpDown.Maximum = coolHValue  'Set COOL High maximum value
                Me._sensibleHighUpDown.Maximum = sensHValue  'Set SENSIBLE High maximunm value
                Me._heatHighUpDown.Maximum = heatHValue  'Set HEAT High maximun value
                Me._coolingLowUpDown.Minimum = coolLValue  'Set COOL Low minimum value
                Me._sensibleLowUpDown.Minimum = sensLValue  'Set SENSIBLE Low minimum value
                Me._heatLowUpDown.Minimum = heatLValue  'Set HEAT Low minimum value

                ' While _loadFan is True, any call to Fancoef_ValueChanged returns at once. Ranges
                ' are therefore never rebuilt from a column that is only half filled with the new
                ' values.
                Me._loadFan = True
                ' A stored High above the default ceiling is shown at the ceiling. For example,
                ' ceiling 90 and stored 95 gives 90, while a stored 85 passes through unchanged.
                ' The Low lines use Math.Max the same way: floor 20 and stored 15 gives 20.
                Call TextTools.SetNumValue(Me._coolingHighUpDown, Math.Min(coolHValue, .FanSpeedCoef.Cool.High))
                ' Middle levels are shown as stored, with no clamping against the default limits.
                Call TextTools.SetNumValue(Me._coolingMidPlusUpDown, .FanSpeedCoef.Cool.MidPlus)
                Call TextTools.SetNumValue(Me._coolingMidUpDown, .FanSpeedCoef.Cool.Middle)
                Call TextTools.SetNumValue(Me._coolingLowPlusUpDown, .FanSpeedCoef.Cool.LowPlus)
                Call TextTools.SetNumValue(Me._coolingLowUpDown, Math.Max(coolLValue, .FanSpeedCoef.Cool.Low))

                Call TextTools.SetNumValue(Me._sensibleHighUpDown, Math.Min(sensHValue, .FanSpeedCoef.Sensible.High))
                Call TextTools.SetNumValue(Me._sensibleMidPlusUpDown, .FanSpeedCoef.Sensible.MidPlus)
                Call TextTools.SetNumValue(Me._sensibleMidUpDown, .FanSpeedCoef.Sensible.Middle)
                Call TextTools.SetNumValue(Me._sensibleLowPlusUpDown, .FanSpeedCoef.Sensible.LowPlus)
                Call TextTools.SetNumValue(Me._sensibleLowUpDown, Math.Max(sensLValue, .FanSpeedCoef.Sensible.Low))

                Call TextTools.SetNumValue(Me._heatHighUpDown, Math.Min(heatHValue, .FanSpeedCoef.Heat.High))
                Call TextTools.SetNumValue(Me._heatMidPlusUpDown, .FanSpeedCoef.Heat.MidPlus)
                Call TextTools.SetNumValue(Me._heatMidUpDown, .FanSpeedCoef.Heat.Middle)
                Call TextTools.SetNumValue(Me._heatLowPlusUpDown, .FanSpeedCoef.Heat.LowPlus)
                Call TextTools.SetNumValue(Me._heatLowUpDown, Math.Max(heatLValue, .FanSpeedCoef.Heat.Low))
                ' The flag is cleared before the explicit call below, because that call would
                ' otherwise return without building any bound.
                Me._loadFan = False
                ' With all fifteen values in place, the neighbour bounds are built once here.
                ' Passing Nothing for both arguments is fine because the handler never reads
                ' sender or e.
                Call Fancoef_ValueChanged(Nothing, Nothing)

                ' Altitude coefficients have no ordering rule and are set after the fan flag is
                ' cleared. The two Sensible controls hold the outdoor and indoor heating
                ' coefficients.
                Call TextTools.SetNumValue(Me._altitubeCoolingOuUpDown, .AltitudeCoefOutdoorCool)
                Call TextTools.SetNumValue(Me._altitubeCoolingIuUpDown, .AltitudeCoefIndoorCool)
                Call TextTools.SetNumValue(Me._altitubeSensibleOuUpDown, .AltitudeCoefOutdoorHeat)
                Call TextTools.SetNumValue(Me._altitubeSensibleIuUpDown, .AltitudeCoefIndoorHeat)
            End With
        End If
    End Sub
    '#############################################################################################
    '# Name 　　　　　　   ： SaveAdvanced
    '# Parameters    　　  ： null
    '# Returns 　　　　　  ： void
    '# Description  　　　： Save Advanced
    '#############################################################################################
    Private Sub SaveAdvanced()
        ' SaveAdvanced mirrors LoadAdvanced: values are written back only when the advanced tab
        ' exists. A dialog without that tab leaves the stored coefficients as they were.
        If _propertyTab.TabPages.Contains(Me._advancedTabPage) Then
            With Me.CurrentDocument.Properties
                ' Each value is read as currently displayed, so a High or Low that LoadAdvanced
                ' clamped to its default limit is saved at the clamped value.
                .FanSpeedCoef.Cool.High = TextTools.GetNumValue(Me._coolingHighUpDown, False)
                .FanSpeedCoef.Cool.MidPlus = TextTools.GetNumValue(Me._coolingMidPlusUpDown, False)
                .FanSpeedCoef.Cool.Middle = TextTools.GetNumValue(Me._coolingMidUpDown, False)
                .FanSpeedCoef.Cool.LowPlus = TextTools.GetNumValue(Me._coolingLowPlusUpDown, False)
                .FanSpeedCoef.Cool.Low = TextTools.GetNumValue(Me._coolingLowUpDown, False)

                .FanSpeedCoef.Sensible.High = TextTools.GetNumValue(Me._sensibleHighUpDown, False)
                .FanSpeedCoef.Sensible.MidPlus = TextTools.GetNumValue(Me._sensibleMidPlusUpDown, False)
                .FanSpeedCoef.Sensible.Middle = TextTools.GetNumValue(Me._sensibleMidUpDown, False)
                .FanSpeedCoef.Sensible.LowPlus = TextTools.GetNumValue(Me._sensibleLowPlusUpDown, False)
                .FanSpeedCoef.Sensible.Low = TextTools.GetNumValue(Me._sensibleLowUpDown, False)

                .FanSpeedCoef.Heat.High = TextTools.GetNumValue(Me._heatHighUpDown, False)
                .FanSpeedCoef.Heat.MidPlus = TextTools.GetNumValue(Me._heatMidPlusUpDown, False)
                .FanSpeedCoef.Heat.Middle = TextTools.GetNumValue(Me._heatMidUpDown, False)
                .FanSpeedCoef.Heat.LowPlus = TextTools.GetNumValue(Me._heatLowPlusUpDown, False)
                .FanSpeedCoef.Heat.Low = TextTools.GetNumValue(Me._heatLowUpDown, False)

                ' The Sensible altitude controls write the heating coefficients, matching how
                ' LoadAdvanced fills them.
                .AltitudeCoefOutdoorCool = TextTools.GetNumValue(Me._altitubeCoolingOuUpDown, False)
                .AltitudeCoefIndoorCool = TextTools.GetNumValue(Me._altitubeCoolingIuUpDown, False)
                .AltitudeCoefOutdoorHeat = TextTools.GetNumValue(Me._altitubeSensibleOuUpDown, False)
                .AltitudeCoefIndoorHeat = TextTools.GetNumValue(Me._altitubeSensibleIuUpDown, False)
            End With
        End If
    End Sub
    '#############################################################################################
    '# Name 　　　　　　   ： UpdateFanSpeed
    '# Parameters    　　  ： fanSpeed,buttonTxt
    '# Returns 　　　　　  ： void
    '# Description  　　　： Update Fan Speed
    '#############################################################################################
    Private Sub UpdateFanSpeed(ByVal fanSpeed As GlobalModule.FanSpeeds, ByVal buttonTxt As String)
        ' Without a document or its tubing systems nothing happens, and the project default is not
        ' changed either.
        If Me.CurrentDocument IsNot Nothing AndAlso Me.CurrentDocument.TubingSystems IsNot Nothing Then
            ' change is the least Master.FanSpeeds count a device needs to accept the chosen
            ' level: 2 for High and Low, 3 for Medium, and 5 for MediumPlus and LowPlus. For
            ' example, a master reporting 3 accepts High, Medium and Low but neither Plus level.
            ' Any other value leaves change at 0.
            Dim change As Integer = 0
            Select Case fanSpeed
                Case GlobalModule.FanSpeeds.High
                    change = 2
                Case GlobalModule.FanSpeeds.MediumPlus
                    change = 5
                Case GlobalModule.FanSpeeds.Medium
                    change = 3
                Case GlobalModule.FanSpeeds.LowPlus
                    change = 5
                Case GlobalModule.FanSpeeds.Low
                    change = 2
            End Select
            Me._advancedTabPage.Focus()
            ' The confirmation text is a resource string with "$1" replaced by the pressed
            ' button's caption. Answering No leaves the devices, the project default and the
            ' marker label unchanged.
            If MessageBox.Show(Me.getString("D0001M0140").Replace("$1", buttonTxt), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                ' Every tubing system is visited.
                For Each ts As TubingSystem In Me.CurrentDocument.TubingSystems
                    For Each iu As IndoorUnit In ts.IndoorUnits
                        If iu.Master IsNot Nothing Then
                            If change <= iu.Master.FanSpeeds Then
                                ' Indoor units, ventilators and ERV kits follow the same rule. A
                                ' device with no Master, or whose Master reports fewer speeds than
                                ' change, keeps its own fan speed.
                                iu.FanSpeed = fanSpeed
                            End If
                        End If
                    Next
                    For Each v As Ventilator In ts.Ventilators
                        If v.Master IsNot Nothing Then
                            If change <= v.Master.FanSpeeds Then
                                v.FanSpeed = fanSpeed
                            End If
                        End If
                    Next
                    For Each erv As ERVKit In ts.ERVKits
                        If erv.Master IsNot Nothing Then
                            If change <= erv.Master.FanSpeeds Then
                                erv.FanSpeed = fanSpeed
                            End If
                        End If
                    Next
                Next
                'Set project default
                Me.CurrentDocument.Properties.DefaultFanSpeed = fanSpeed
                ' The project default is set even when no device qualified. The marker is then
                ' moved from the value just stored, so it matches the saved default.
                Call Me.moveProjectDefaultLabel(Me.CurrentDocument.Properties.DefaultFanSpeed)
            End If
        End If
    End Sub

    '#############################################################################################
    '# Name 　　　　　　   ： _fanResetDefaultButton_Click
    '# Parameters    　　  ： sender, e
    '# Returns 　　　　　  ： void
    '# Description  　　　： Event fired when «_fanResetDefaultButton» is clicked
    '#############################################################################################
    Private Sub _fanResetDefaultButton_Click(ByVal sender As System.Object, _
                  ByVal e As EventArgs) Handles _fanResetDefaultButton.Click
        ' Resetting needs a document. The confirmation uses the same three resource strings as the
        ' update-project button.
        If Me.CurrentDocument IsNot Nothing Then
            If MessageBox.Show(Me.getString("D0061M0012") + vbNewLine + Me.getString("D0081M0004") + vbNewLine + Me.getString("D0081M0005"), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                ' The reset acts on the document's FanSpeedCoef, not on the controls. LoadAdvanced
                ' then redisplays it with the usual limits and clamping. If the advanced tab is
                ' absent, the coefficients are reset but nothing is redisplayed.
                Me.CurrentDocument.Properties.FanSpeedCoef.GetDefaultValues()
                Call Me.LoadAdvanced()
            End If
        End If
    End Sub
    '#############################################################################################
    '# Name 　　　　　　   ： Fancoef_ValueChanged
    '# Parameters    　　  ： sender, e
    '# Returns 　　　　　  ： void
    '# Description  　　　： Event fired when a fan coefficient value changes
    '#############################################################################################
    Private Sub Fancoef_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Each mode's five controls form the chain High >= MidPlus >= Middle >= LowPlus >= Low.
        ' Every control's Minimum is the value below it and its Maximum the value above it, so no
        ' level can pass a neighbour. For example, High 90, MidPlus 80 and Middle 70 give High a
        ' floor of 80, MidPlus the range 70..90 and Middle a Maximum of 80.
        If Not Me._loadFan Then
            ' sender is ignored: all twenty-four bounds are rebuilt from the displayed values on
            ' every call, whichever control changed. High controls get only a floor here; their
            ' ceiling stays the default limit set by LoadAdvanced.
            Me._coolingHighUpDown.Minimum = TextTools.GetNumValue(Me._coolingMidPlusUpDown, False)
            Me._sensibleHighUpDown.Minimum = TextTools.GetNumValue(Me._sensibleMidPlusUpDown, False)
            Me._heatHighUpDown.Minimum = TextTools.GetNumValue(Me._heatMidPlusUpDown, False)
            Me._coolingMidPlusUpDown.Maximum = TextTools.GetNumValue(Me._coolingHighUpDown, False)
            Me._sensibleMidPlusUpDown.Maximum = TextTools.GetNumValue(Me._sensibleHighUpDown, False)
            Me._heatMidPlusUpDown.Maximum = TextTools.GetNumValue(Me._heatHighUpDown, False)
            Me._coolingMidPlusUpDown.Minimum = TextTools.GetNumValue(Me._coolingMidUpDown, False)
            Me._sensibleMidPlusUpDown.Minimum = TextTools.GetNumValue(Me._sensibleMidUpDown, False)
            Me._heatMidPlusUpDown.Minimum = TextTools.GetNumValue(Me._heatMidUpDown, False)
            Me._coolingMidUpDown.Maximum = TextTools.GetNumValue(Me._coolingMidPlusUpDown, False)
            Me._sensibleMidUpDown.Maximum = TextTools.GetNumValue(Me._sensibleMidPlusUpDown, False)
            Me._heatMidUpDown.Maximum = TextTools.GetNumValue(Me._heatMidPlusUpDown, False)
            Me._coolingMidUpDown.Minimum = TextTools.GetNumValue(Me._coolingLowPlusUpDown, False)
            Me._sensibleMidUpDown.Minimum = TextTools.GetNumValue(Me._sensibleLowPlusUpDown, False)
            Me._heatMidUpDown.Minimum = TextTools.GetNumValue(Me._heatLowPlusUpDown, False)
            Me._coolingLowPlusUpDown.Maximum = TextTools.GetNumValue(Me._coolingMidUpDown, False)
            Me._sensibleLowPlusUpDown.Maximum = TextTools.GetNumValue(Me._sensibleMidUpDown, False)
            Me._heatLowPlusUpDown.Maximum = TextTools.GetNumValue(Me._heatMidUpDown, False)
            Me._coolingLowPlusUpDown.Minimum = TextTools.GetNumValue(Me._coolingLowUpDown, False)
            Me._sensibleLowPlusUpDown.Minimum = TextTools.GetNumValue(Me._sensibleLowUpDown, False)
            Me._heatLowPlusUpDown.Minimum = TextTools.GetNumValue(Me._heatLowUpDown, False)
            ' Low controls get only a ceiling here; their floor stays the default limit set by
            ' LoadAdvanced.
            Me._coolingLowUpDown.Maximum = TextTools.GetNumValue(Me._coolingLowPlusUpDown, False)
            Me._sensibleLowUpDown.Maximum = TextTools.GetNumValue(Me._sensibleLowPlusUpDown, False)
            Me._heatLowUpDown.Maximum = TextTools.GetNumValue(Me._heatLowPlusUpDown, False)
        End If
    End Sub
    '#############################################################################################
    '# Name 　　　　　　   ： moveProjectDefaultLabel
    '# Parameters    　　  ： fanSpeed
    '# Returns 　　　　　  ： void
    '# Description  　　　： Move Project Default Label
    '#############################################################################################
    Private Sub moveProjectDefaultLabel(ByVal fanSpeed As GlobalModule.FanSpeeds)
        ' Maps the fan speed to its level button. An unmatched value leaves fanSpeedButton as
        ' Nothing, and the label stays where it was.
        Dim fanSpeedButton As Button = Nothing
        Select Case fanSpeed
            Case GlobalModule.FanSpeeds.High
                fanSpeedButton = Me._highButton
            Case GlobalModule.FanSpeeds.MediumPlus
                fanSpeedButton = Me._middlePlusButton
            Case GlobalModule.FanSpeeds.Medium
                fanSpeedButton = Me._middleButton
            Case GlobalModule.FanSpeeds.LowPlus
                fanSpeedButton = Me._lowPlusButton
            Case GlobalModule.FanSpeeds.Low
                fanSpeedButton = Me._lowButton
        End Select
        If fanSpeedButton IsNot Nothing Then
            ' The label becomes a 3-pixel bar as wide as the button, placed 2 pixels below its
            ' bottom edge. For example, a button at Top 40 with Height 23 puts the bar at Top 65.
            Me._projectDefaultLabel.Width = fanSpeedButton.Width
            Me._projectDefaultLabel.Height = 3
            Me._projectDefaultLabel.Top = fanSpeedButton.Top + fanSpeedButton.Height + 2
            Me._projectDefaultLabel.Left = fanSpeedButton.Left
        End If
    End Sub
    '#############################################################################################
    '# Name 　　　　　　   ： _fanUpdateProjectButton_Click
    '# Parameters    　　  ： sender, e
    '# Returns 　　　　　  ： void
    '# Description  　　　： Event fired when «_fanUpdateProjectButton» is clicked
    '#############################################################################################
    Private Sub _fanUpdateProjectButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _fanUpdateProjectButton.Click
        ' This needs a document with tubing systems. Unlike SaveAdvanced, values are read from the
        ' controls, so edits not yet saved into the document properties are the ones applied.
        If Me.CurrentDocument IsNot Nothing AndAlso Me.CurrentDocument.TubingSystems IsNot Nothing Then
            If MessageBox.Show(Me.getString("D0061M0012") + vbNewLine + Me.getString("D0081M0004") + vbNewLine + Me.getString("D0081M0005"), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                ' Only indoor units are visited; unlike UpdateFanSpeed, this loop does not visit
                ' ventilators or ERV kits.
                For Each ts As TubingSystem In Me.CurrentDocument.TubingSystems
                    For Each iu As IndoorUnit In ts.IndoorUnits
                        ' The FanCoefs taken from each unit's FanSpeedDetail receive all five
                        ' levels for cooling, sensible and heating. Every unit is given the same
                        ' fifteen values, read from the controls again on each pass.
                        Dim coolNowCoefs As FanCoefs = iu.FanSpeedDetail.Cool
                        coolNowCoefs.High = TextTools.GetNumValue(Me._coolingHighUpDown, False)
                        coolNowCoefs.MidPlus = TextTools.GetNumValue(Me._coolingMidPlusUpDown, False)
                        coolNowCoefs.Middle = TextTools.GetNumValue(Me._coolingMidUpDown, False)
                        coolNowCoefs.LowPlus = TextTools.GetNumValue(Me._coolingLowPlusUpDown, False)
                        coolNowCoefs.Low = TextTools.GetNumValue(Me._coolingLowUpDown, False)

                        Dim sensNowCoefs As FanCoefs = iu.FanSpeedDetail.Sensible
                        sensNowCoefs.High = TextTools.GetNumValue(Me._sensibleHighUpDown, False)
                        sensNowCoefs.MidPlus = TextTools.GetNumValue(Me._sensibleMidPlusUpDown, False)
                        sensNowCoefs.Middle = TextTools.GetNumValue(Me._sensibleMidUpDown, False)
                        sensNowCoefs.LowPlus = TextTools.GetNumValue(Me._sensibleLowPlusUpDown, False)
                        sensNowCoefs.Low = TextTools.GetNumValue(Me._sensibleLowUpDown, False)

                        Dim heatNowCoefs As FanCoefs = iu.FanSpeedDetail.Heat
                        heatNowCoefs.High = TextTools.GetNumValue(Me._heatHighUpDown, False)
                        heatNowCoefs.MidPlus = TextTools.GetNumValue(Me._heatMidPlusUpDown, False)
                        heatNowCoefs.Middle = TextTools.GetNumValue(Me._heatMidUpDown, False)
                        heatNowCoefs.LowPlus = TextTools.GetNumValue(Me._heatLowPlusUpDown, False)
                        heatNowCoefs.Low = TextTools.GetNumValue(Me._heatLowUpDown, False)
                    Next
                Next
            End If
        End If
    End Sub
    '#############################################################################################
    '# Name 　　　　　　   ： _highButton_Click
    '# Parameters    　　  ： sender, e
    '# Returns 　　　　　  ： void
    '# Description  　　　： Event fired when «_highButton» is clicked
    '#############################################################################################
    Private Sub _highButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _highButton.Click
        ' Each level button passes its own caption, which UpdateFanSpeed puts into the
        ' confirmation text.
        Me.UpdateFanSpeed(GlobalModule.FanSpeeds.High, Me._highButton.Text)
    End Sub
    '#############################################################################################
    '# Name 　　　　　　   ： _middlePlusButton_Click
    '# Parameters    　　  ： sender, e
    '# Returns 　　　　　  ： void
    '# Description  　　　： Event fired when «_middlePlusButton» is clicked
    '#############################################################################################
    Private Sub _middlePlusButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _middlePlusButton.Click
        ' MediumPlus reaches only devices whose Master reports at least 5 speeds.
        Me.UpdateFanSpeed(GlobalModule.FanSpeeds.MediumPlus, Me._middlePlusButton.Text)
    End Sub
    '#############################################################################################
    '# Name 　　　　　　   ： _middleButton_Click
    '# Parameters    　　  ： sender, e
    '# Returns 　　　　　  ： void
    '# Description  　　　： Event fired when «_middleButton» is clicked
    '#############################################################################################
    Private Sub _middleButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _middleButton.Click
        ' Medium reaches devices whose Master reports at least 3 speeds.
        Me.UpdateFanSpeed(GlobalModule.FanSpeeds.Medium, Me._middleButton.Text)
    End Sub
    '#############################################################################################
    '# Name 　　　　　　   ： _lowPlusButton_Click
    '# Parameters    　　  ： sender, e
    '# Returns 　　　　　  ： void
    '# Description  　　　： Event fired when «_lowPlusButton» is clicked
    '#############################################################################################
    Private Sub _lowPlusButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _lowPlusButton.Click
        ' LowPlus, like MediumPlus, reaches only devices whose Master reports at least 5 speeds.
        Me.UpdateFanSpeed(GlobalModule.FanSpeeds.LowPlus, Me._lowPlusButton.Text)
    End Sub
    '#############################################################################################
    '# Name 　　　　　　   ： _lowButton_Click
    '# Parameters    　　  ： sender, e
    '# Returns 　　　　　  ： void
    '# Description  　　　： Event fired when «_lowButton» is clicked
    '#############################################################################################
    Private Sub _lowButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _lowButton.Click
        ' Low, like High, reaches devices whose Master reports at least 2 speeds.
        Me.UpdateFanSpeed(GlobalModule.FanSpeeds.Low, Me._lowButton.Text)
    End Sub
    '#############################################################################################
    '# Name 　　　　　　   ： TemperatureInithialize
    '# Parameters    　　  ： null
    '# Returns 　　　　　  ： void
    '# Description  　　　： Temperature Inithialize
    '#############################################################################################
    Private Sub TemperatureInithialize()

        ' One handler serves all eleven design condition controls: six indoor and outdoor ones,
        ' four fresh-air ones and _tevaNumeric. AddHandler adds a new subscription on each call,
        ' so running this method twice would make each change raise the handler twice.
        AddHandler _intCoolDBNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _intCoolWBNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _intCoolRHNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _intHeatDBNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _outCoolDBNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _outHeatWBNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged

        AddHandler _afaCoolWBNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _afaHeatDBNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _afaCoolDBNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _afaRHNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged
        AddHandler _tevaNumeric.ValueChanged, AddressOf DesignConditionNumericUpDown_ValueChanged

        ' The four fresh-air controls show whole numbers, while _tevaNumeric shows one decimal
        ' place.
        _afaCoolDBNumeric.DecimalPlaces = 0
        _afaCoolWBNumeric.DecimalPlaces = 0
        _afaHeatDBNumeric.DecimalPlaces = 0
        _afaRHNumeric.DecimalPlaces = 0
        _tevaNumeric.DecimalPlaces = 1

        UnitSetting.PhysicalUnitLongText(CurrentDocument.UnitSetting.GetUnitType(GlobalModule.PhysicalUnitType.Temperature))

        ' <IR-013> 2012/05/15 Start
        If FixedDatas.DefaultValues IsNot Nothing Then
            ' Label alignment runs only when default values are loaded; otherwise the designer
            ' positions stay. The cooling title, min and max columns are lined up so that each
            ' column starts at the right edge of the widest label in the column before it.
            Dim MaxPosition As Integer = 0
            Dim ListPosition As New List(Of Integer)

            ListPosition.Clear()
            ' For example, titles ending at X 80, 95 and 88 put all three Min labels at X 95.
            ListPosition.Add(_indoorDBCoolTitleLabel.Location.X + _indoorDBCoolTitleLabel.Width)
            ListPosition.Add(_indoorWBCoolTitleLabel.Location.X + _indoorWBCoolTitleLabel.Width)
            ListPosition.Add(_indoorRHCoolTitleLabel.Location.X + _indoorRHCoolTitleLabel.Width)
            MaxPosition = ListPosition.Max

            _indoorDBCoolMinLabel.Location = New Point(MaxPosition, _indoorDBCoolMinLabel.Location.Y)
            _indoorWBCoolMinLabel.Location = New Point(MaxPosition, _indoorWBCoolMinLabel.Location.Y)
            _indoorRHCoolMinLabel.Location = New Point(MaxPosition, _indoorRHCoolMinLabel.Location.Y)

            ' The Max labels are placed 6 pixels left of the widest Min label's right edge, so
            ' they overlap that column slightly.
            Dim MiddlePosition As Integer = -6

            ListPosition.Clear()
            ListPosition.Add(_indoorDBCoolMinLabel.Location.X + _indoorDBCoolMinLabel.Width)
            ListPosition.Add(_indoorWBCoolMinLabel.Location.X + _indoorWBCoolMinLabel.Width)
            ListPosition.Add(_indoorRHCoolMinLabel.Location.X + _indoorRHCoolMinLabel.Width)
            MaxPosition = ListPosition.Max

            _indoorDBCoolMaxLabel.Location = New Point(MaxPosition + MiddlePosition, _indoorDBCoolMaxLabel.Location.Y)
            _indoorWBCoolMaxLabel.Location = New Point(MaxPosition + MiddlePosition, _indoorWBCoolMaxLabel.Location.Y)
            _indoorRHCoolMaxLabel.Location = New Point(MaxPosition + MiddlePosition, _indoorRHCoolMaxLabel.Location.Y)

            ListPosition.Clear()
            ListPosition.Add(_indoorDBCoolMaxLabel.Location.X + _indoorDBCoolMaxLabel.Width)
            ListPosition.Add(_indoorWBCoolMaxLabel.Location.X + _indoorWBCoolMaxLabel.Width)
            ListPosition.Add(_indoorRHCoolMaxLabel.Location.X + _indoorRHCoolMaxLabel.Width)
            ' The heating label goes 10 pixels right of the widest Max label. For example, a
            ' widest Max ending at X 200 puts it at X 210.
            MiddlePosition = 10
            MaxPosition = ListPosition.Max + MiddlePosition

            _indoorDBHeatingLabel.Location = New Point(MaxPosition, _indoorDBHeatingLabel.Location.Y)
            ' <IR-013> 2012/05/15 End
        End If

        ' The fresh air group caption is set from the resource string here, replacing the designer
        ' text.
        Me._freshAirBox.Text = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0005F0170")


        ' Both lists are rebuilt on each call. The first holds the ten indoor cooling and heating
        ' labels, and the second holds the two fresh-air intake labels.
        Me._normalTempLabels = New List(Of Label)
        Me._normalTempLabels.Add(Me._indoorDBCoolTitleLabel)
        Me._normalTempLabels.Add(Me._indoorDBCoolMinLabel)
        Me._normalTempLabels.Add(Me._indoorDBCoolMaxLabel)
        Me._normalTempLabels.Add(Me._indoorWBCoolTitleLabel)
        Me._normalTempLabels.Add(Me._indoorWBCoolMinLabel)
        Me._normalTempLabels.Add(Me._indoorWBCoolMaxLabel)
        Me._normalTempLabels.Add(Me._indoorRHCoolTitleLabel)
        Me._normalTempLabels.Add(Me._indoorRHCoolMinLabel)
        Me._normalTempLabels.Add(Me._indoorRHCoolMaxLabel)
        Me._normalTempLabels.Add(Me._indoorDBHeatingLabel)

        Me._afaTempLabels = New List(Of Label)
        Me._afaTempLabels.Add(Me._intakeWBLabel)
        Me._afaTempLabels.Add(Me._intakeDBLabel)
    End Sub
    '#############################################################################################
    '# Name 　　　　　　   ： LoadTemperature
    '# Parameters    　　  ： null
    '# Returns 　　　　　  ： void
    '# Description  　　　： Load Temperature
    '#############################################################################################
    Private Sub LoadTemperature()
        ' Loading needs the condition tab and an active system; otherwise the controls keep their
        ' previous contents.
        If _propertyTab.TabPages.Contains(Me._conditionTabPage) Then
            If _activeSystem IsNot Nothing Then
                ' The unit-setting helpers run before any value is set. _dataLoading is raised
                ' only around the numeric assignments and is cleared before the check boxes, combo
                ' and AHU fields are set.
                Call Me.SetUnitSettingDesignConditionsTab()
                Call Me.SetUnitSettingDesignConditionsTabCapacity()
                Me._dataLoading = True

                'Set INDOOR TEMPERATURES
                Dim indoorTemp As TemperatureBase = Me._activeSystem.InnerDesignCondition
                ' Stored temperatures are in base units and are converted with BaseUnitToUnit for
                ' display. Indoor RH is not read from storage: CalcRH computes it from the cooling
                ' DB and WB in base units, without conversion.
                TextTools.SetNumValue(Me._intCoolDBNumeric, Me.CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, indoorTemp.DB.Cooling))
                TextTools.SetNumValue(Me._intCoolWBNumeric, Me.CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, indoorTemp.WB.Cooling))
                TextTools.SetNumValue(Me._intHeatDBNumeric, Me.CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, indoorTemp.DB.Heating))
                'Calculate INDOOR RH
                TextTools.SetNumValue(Me._intCoolRHNumeric, Me._calcTemp.CalcRH(indoorTemp.DB.Cooling, indoorTemp.WB.Cooling, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False))
                indoorTemp = Nothing
                'Set OUTDOOR TEMPERATURES
                Dim outTemp As TemperatureOuter = Me._activeSystem.OuterDesignCondition
                ' Of the outdoor conditions, only cooling DB and heating WB are shown.
                TextTools.SetNumValue(Me._outCoolDBNumeric, Me.CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, outTemp.DB.Cooling))
                TextTools.SetNumValue(Me._outHeatWBNumeric, Me.CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, outTemp.WB.Heating))
                outTemp = Nothing
                'Set FRESH AIR TEMPERATURES
                Dim freshAirTemp As TemperatureBase = Me._activeSystem.FreshAirCondition
                ' Fresh-air temperatures are converted like the indoor ones. RH is not a
                ' temperature, so it is copied without unit conversion.
                TextTools.SetNumValue(Me._afaCoolWBNumeric, Me.CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, freshAirTemp.WB.Cooling))
                TextTools.SetNumValue(Me._afaHeatDBNumeric, Me.CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, freshAirTemp.DB.Heating))
                TextTools.SetNumValue(Me._afaCoolDBNumeric, Me.CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, freshAirTemp.DB.Cooling))
                TextTools.SetNumValue(Me._afaRHNumeric, freshAirTemp.RH.Cooling)
                freshAirTemp = Nothing

                Me._dataLoading = False

                Dim idealPositionY As Integer = 0

                'FIXED DX CORRECTION
                Me._dxCorrectCoolCheck.Checked = Me._activeSystem.DxCorrect_Cool
                Me._dxCorrectHeatCheck.Checked = Me._activeSystem.DxCorrect_Heat
                ' idealPositionY is still 0 here, so the temperature-control group box is always
                ' moved to the top of the DX correction group.
                If idealPositionY = 0 Then
                    Me._tempCtrlGroupBox.Top = Me._dxCorrectGroup.Top
                End If

                'ZONING
                Me._tempCtrlCombo.SelectedItem = Me._activeSystem.ZoningTemperatureControl

                ' AHU fields appear only when any performance data is loaded. In that case
                ' _tevaNumeric is shown as a temperature and the required cooling as a capacity,
                ' both in display units, while the required-heating label, unit label and control
                ' are hidden. With no performance data the whole AHU group is hidden.
                If FixedDatas.PerformanceData.Any() Then
                    TextTools.SetNumValue(Me._tevaNumeric, CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, Me._activeSystem.AhuTevaTemperature))
                    TextTools.SetNumValue(Me._ahuRequireCoolingNumeric, CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, Me._activeSystem.AhuRequireCooling))
                    TextTools.SetNumValue(Me._ahuRequireHeatingNumeric, CurrentDocument.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, Me._activeSystem.AhuRequireHeating))
                    Me._ahuRequireHeatingUnitLabel.Visible = False
                    Me._ahuRequireHeatingLabel.Visible = False
                    Me._ahuRequireHeatingNumeric.Visible = False
                Else
                    Me._ahuGroupBox.Visible = False
                End If
            End If
        End If
    End Sub
    '#############################################################################################
    '# Name 　　　　　　   ： _tempCtrlCombo_Format
    '# Parameters    　　  ： sender, e
    '# Returns 　　　　　  ： void
    '# Description  　　　： Event fires when format items on «_tempCtrlCombo»
    '#############################################################################################
    Private Sub _tempCtrlCombo_Format(ByVal sender As Object, ByVal e As System.Windows.Forms.ListControlConvertEventArgs) Handles _tempCtrlCombo.Format
        ' Each ListItem is cast to ZoningTempControls, so the combo's items must be values of that
        ' enum. The four known values get fixed display texts; any other value leaves e.Value as
        ' the combo's default text.
        Dim value As GlobalModule.ZoningTempControls = CType(e.ListItem, GlobalModule.ZoningTempControls)
        Select Case value
            Case GlobalModule.ZoningTempControls.TA
                e.Value = "TA"
            Case GlobalModule.ZoningTempControls.TF
                e.Value = "TF"
            Case GlobalModule.ZoningTempControls.DDC
                e.Value = "DDC(TA)"
            Case GlobalModule.ZoningTempControls.DDC_TF
                e.Value = "DDC(TF)"
        End Select
    End Sub
End Class
