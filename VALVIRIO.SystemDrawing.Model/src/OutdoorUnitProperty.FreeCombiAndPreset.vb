' Supports the outdoor-unit property dialog: it shows and edits the connecting tubes and outdoor
' units of the tubing system being calculated, and it switches between standard model selection,
' free combination and presets. GetTube is the shared lookup that turns a tube location key into a
' Tube, whether the system is a large PAC or not. Tooltips, tube buttons and the elevation and
' name controls all go through it or through the unit index kept in each control's Tag. Edits
' write straight into _calcTubingSystem and then call RefreshCaluclation. The free-combination
' handlers use the _freeCombLoad and _chkCancel flags to change the checkbox in code without
' asking the user again.
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class OutdoorUnitProperty
    Inherits DialogBaseBase

#Region "Private Methods"

    ''' <summary>
    ''' Builds a multi-line tooltip for each tube button. It shows pipe diameters, then length, then
    ''' the equivalent length. The label before the equivalent length depends on how that value was
    ''' obtained. Buttons whose tube cannot be resolved get no tooltip.
    ''' </summary>
    Private Sub SetButtonToopTip()
        For Each tubeKey As KeyValuePair(Of TubeLocationKeys, Button) In _tubeButtons
            Dim t As Tube = GetTube(_calcTubingSystem, tubeKey.Key, _largePacPos)
            If t IsNot Nothing Then
                Dim size As Tube.PipeSize = t.GetPipeSize
                '20190801 変管長、相当長入力 Start
                Dim temp As String = "Liquid: " + FixedDatas.GetPipeDiameterText(CurrentDocument, size.Liquid, False)
                temp = temp + vbCrLf + "Suction: " + FixedDatas.GetPipeDiameterText(CurrentDocument, size.Gaz, False)
                ' A zero discharge size means the tube has no discharge line, so the line is left
                ' out of the tooltip.
                If size.Discharge <> 0 Then
                    temp = temp + vbCrLf + "Discharge: " + FixedDatas.GetPipeDiameterText(CurrentDocument, size.Discharge, False)
                End If
                temp = temp + vbCrLf + "Pipe Length: " + CurrentDocument.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, t.Length, False, False)
                ' Label choice: zero equivalent length gets the plain label. A non-zero ratio gets
                ' the calculated label with no bend counts. With no ratio but with bends, each
                ' non-zero bend count is listed before the calculated label. Otherwise the plain
                ' label is used. Example: EquivalentLength 12, ratio 0, 2 normal bends gives "90°:
                ' 2" and then the calculated label.
                If t.EquivalentLength = 0 Then
                    temp = temp + vbCrLf + "Equivalent Length: "
                Else
                    If t.EquivalentCoef <> 0 Then
                        temp = temp + vbCrLf + "Calcurated Equivalent Length: "
                    Else
                        If t.BendCountNormal > 0 OrElse t.BendCountLong > 0 Then
                            If t.BendCountNormal > 0 Then
                                temp = temp + vbCrLf + "90°: " + t.BendCountNormal.ToString
                            End If
                            If t.BendCountLong > 0 Then
                                temp = temp + vbCrLf + "90° long radius: " + t.BendCountLong.ToString
                            End If
                            temp = temp + vbCrLf + "Calcurated Equivalent Length: "
                        Else
                            temp = temp + vbCrLf + "Equivalent Length: "
                        End If
                    End If
                End If
                ' The equivalent length is appended in every branch, so each label above ends with
                ' ": " and waits for this value.
                temp = temp + CurrentDocument.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, t.EquivalentLength, False, False)
                '20190801 変管長、相当長入力 End
                Select Case tubeKey.Key
                    Case TubeLocationKeys.FirstOutdoorunit '1
                        _tipLa.SetToolTip(tubeKey.Value, temp)
                    Case TubeLocationKeys.SecondOutdoorunit '2
                        _tipLb.SetToolTip(tubeKey.Value, temp)
                    Case TubeLocationKeys.ThirdOutdoorunit '3
                        _tipLc.SetToolTip(tubeKey.Value, temp)
                    Case TubeLocationKeys.BranchToBranch 'A
                        _tip_LA.SetToolTip(tubeKey.Value, temp)
                End Select
            End If
        Next
    End Sub


    ''' <summary>
    ''' Sets up one name TextBox and/or one elevation NumericUpDown for the outdoor unit at index.
    ''' It fills them from the model, tags them with the index and registers them in the per-index
    ''' collections. The Tag is what OutDoorUnitControlValidated later uses to find the unit again.
    ''' Handlers are attached on every call, so each control should be initialised only once.
    ''' </summary>
    Private Sub InitOutDoorUnitControl(txt As TextBox, num As NumericUpDown, index As Integer, Optional isOu5 As Boolean = False)
        Dim ou As OutdoorUnit = Nothing
        ' For a large PAC with no position selected, no unit is looked up. The controls are still
        ' set up but keep their current text and value.
        If Me._isLargePAC Then
            If _largePacPos <> LargePACSysPos.none Then
                ou = Me._calcTubingSystem.LargePACUnits(_largePacPos).Units.ItemAt(index)
            End If
        Else
            ou = Me._calcTubingSystem.OutdoorUnits.ItemAt(index)
        End If
        If txt IsNot Nothing Then
            ' Width matches the drawn unit image: image width less the X offset on both sides.
            txt.Size = New Size(DrawSettings.ImageWidth - DrawSettings.ImageOffsetX * 2, 20)
            txt.Visible = True
            txt.MaxLength = 20
            txt.Font = Me._tubeLabel1.Font
            txt.Tag = index
            If ou IsNot Nothing AndAlso txt IsNot Nothing Then
                txt.Text = ou.DetailName
            End If
            AddHandler txt.Validated, AddressOf OutDoorUnitControlValidated
            _outDoorUnitTexts.Add(index, txt)
        End If
        If num IsNot Nothing Then
            If isOu5 Then
                num.Size = New Size(58, 20)
            Else
                num.Size = New Size(DrawSettings.ImageWidth - DrawSettings.ImageOffsetX * 2, 20)
            End If

            num.Visible = True
            ' The limits and step are built with the raw Decimal bits constructor, where the
            ' fourth element holds the scale and sign. Changing a limit means changing that flags
            ' word as well as the first element.
            num.Maximum = New Decimal(New Integer() {99999, 0, 0, 131072})
            num.Minimum = New Decimal(New Integer() {99999, 0, 0, -2147352576})
            num.Increment = New Decimal(New Integer() {1, 0, 0, 0})
            ' Two decimal places match the rounding to 2 places applied when the elevation is read
            ' in and written back.
            num.DecimalPlaces = 2
            num.TextAlign = HorizontalAlignment.Right

            num.Font = Me._tubeLabel1.Font
            num.Tag = index
            _elvToolTip.SetToolTip(num, "Elevation") 'D0296_Fchi
            If ou IsNot Nothing AndAlso num IsNot Nothing Then
                ' The value is assigned before the ValueChanged handler is attached, so filling
                ' the control does not trigger a recalculation. A converted elevation outside
                ' Minimum/Maximum would make this assignment throw.
                num.Value = Math.Round(Me.CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Length, ou.Elevation), 2, MidpointRounding.AwayFromZero)
            End If
            ' ValueChanged, rather than Validated, is used here, so every spin or keystroke that
            ' changes the value updates the unit's elevation and recalculates.
            AddHandler num.ValueChanged, AddressOf OutDoorUnitControlValidated
            AddHandler num.Leave, AddressOf NumericUD_Leave
            AddHandler num.GotFocus, AddressOf ControlEnter
            AddHandler num.MouseWheel, AddressOf NumericUD_Mousewheel
            _outDoorUnitNumericUpDowns.Add(index, num)
        End If
    End Sub

    ''' <summary>
    ''' Handles a click on a tube button. The button's Tag must be a TubeLocationKeys, and the tube
    ''' must resolve through GetTube. The button is highlighted orange while its tube is being
    ''' edited. A dialog opens only when piping-rule checking is on for the document.
    ''' </summary>
    Private Sub TubeLengthButtonClicked(sender As Object, e As EventArgs)
        If Not TypeOf (sender) Is Button Then
            Return
        End If
        Dim btn As Button = CType(sender, Button)
        If Not TypeOf (btn.Tag) Is TubeLocationKeys Then
            Return
        End If
        Dim tubeKey As TubeLocationKeys = CType(btn.Tag, TubeLocationKeys)
        Dim t As Tube = GetTube(_calcTubingSystem, tubeKey, _largePacPos)
        If t Is Nothing Then
            Return
        End If
        btn.BackColor = Color.Orange
        If CurrentDocument.IsPipingRuleChecked Then
            Dim form As New BranchProperty(Me._paramRoot, t)
            form.StartPosition = FormStartPosition.CenterParent
            If form.ShowDialog(Me) = DialogResult.OK Then
                ' Values from the dialog are taken in display units. Both lengths are converted
                ' back to base units before they are stored on the tube.
                t.EquivalentCoef = TextTools.GetNumValue(form._equivalentRatioUpDown, False)
                t.BendCountNormal = Convert.ToInt32(TextTools.GetNumValue(form._bendCountNormalUpDown, False))
                t.BendCountLong = Convert.ToInt32(TextTools.GetNumValue(form._bendCountLongUpDown, False))
                t.Length = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Length, TextTools.GetNumValue(form._pipeLengthNumUpDown, False))
                t.EquivalentLength = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Length, TextTools.GetNumValue(form._equivalentLengthUpDown, False))
                ' The tube label always shows the merged size text. The length is appended only
                ' when the document is set to show pipe lengths.
                If CurrentDocument.Properties.ShowPipeLength Then
                    _tubeLabels(tubeKey).Text = t.GetTubingSizeMergedText("/") + " " + CurrentDocument.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, t.Length, False, False)
                Else
                    _tubeLabels(tubeKey).Text = t.GetTubingSizeMergedText("/") + " "
                End If
                ' The order matters. Recalculation runs first, so the redraw and tooltips reflect
                ' the new lengths and sizes.
                RefreshCaluclation()
                DrawOutdoorUnit(_outdoorPicturebox.CreateGraphics, _calcTubingSystem, _tubeLabel1.Font, _outdoorPicturebox.Width, _imageManager, _largePacPos)
                SetButtonToopTip()

                btn.BackColor = Color.White

                ' After a successful edit, the user is led to the next tube that still has zero
                ' length: its dialog opens by calling this handler again. Exit For stops at the
                ' first match. The chain ends when a dialog is cancelled or no other zero-length
                ' tube remains.
                For Each tubeLength As KeyValuePair(Of TubeLocationKeys, Button) In _tubeButtons
                    If Not tubeLength.Key = tubeKey Then
                        Dim afterT As Tube = GetTube(_calcTubingSystem, tubeLength.Key, _largePacPos)
                        If afterT IsNot Nothing Then
                            If afterT.Length = 0 Then
                                TubeLengthButtonClicked(tubeLength.Value, Nothing)
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
            ' Reached on both OK and Cancel, so the orange highlight is always cleared.
            btn.BackColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' Shared handler for the elevation spin boxes and the name text boxes. The integer Tag set in
    ''' InitOutDoorUnitControl selects the outdoor unit in the current system. Non-integer tags are
    ''' ignored.
    ''' </summary>
    Private Sub OutDoorUnitControlValidated(sender As Object, e As EventArgs)
        If TypeOf sender Is NumericUpDown Then
            Dim txt As NumericUpDown = CType(sender, NumericUpDown)
            If TypeOf txt.Tag Is Integer Then
                Dim indx As Integer = CInt(txt.Tag)
                Dim ou As OutdoorUnit = Nothing
                If Me._isLargePAC Then
                    ou = Me._calcTubingSystem.LargePACUnits(_largePacPos).Units.ItemAt(indx)
                Else
                    ou = Me._calcTubingSystem.OutdoorUnits.ItemAt(indx)
                End If
                If ou IsNot Nothing Then
                    If ou.Elevation <> txt.Value Then
                        ' The displayed value is converted to base units and rounded to 2 places
                        ' before it is stored. A recalculation follows only when the stored
                        ' elevation actually changes.
                        ou.Elevation = System.Math.Round(Me.CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Length, txt.Value), 2, MidpointRounding.AwayFromZero)
                        RefreshCaluclation()
                    End If
                End If
            End If
        ElseIf TypeOf sender Is TextBox Then
            Dim txt As TextBox = CType(sender, TextBox)
            If TypeOf txt.Tag Is Integer Then
                Dim indx As Integer = CInt(txt.Tag)
                Dim ou As OutdoorUnit = Nothing
                If Me._isLargePAC Then
                    ou = Me._calcTubingSystem.LargePACUnits(_largePacPos).Units.ItemAt(indx)
                Else
                    ou = Me._calcTubingSystem.OutdoorUnits.ItemAt(indx)
                End If
                If ou IsNot Nothing Then
                    ' Name edits only update the model. They do not trigger a recalculation.
                    ou.DetailName = txt.Text
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resolves a tube location key to a Tube, or returns Nothing when there is no match. For a
    ''' large PAC, the main tube comes from the per-position fields and the other tubes from that
    ''' position's OuTubes. Otherwise ts.MainTube and OuConnectTubes are used. Each candidate tube
    ''' is read through its first in and first out items, so every tube must have at least one of
    ''' each.
    ''' </summary>
    Private Shared Function GetTube(ts As TubingSystem, locationKey As TubeLocationKeys, lpos As LargePACSysPos) As Tube
        Dim resultTubing As Tube = Nothing
        If locationKey = TubeLocationKeys.MainTube Then
            If ts.isLargePAC Then
                ' A large PAC with a position other than these three yields Nothing for the main
                ' tube.
                Select Case lpos
                    Case LargePACSysPos.System1
                        resultTubing = ts.PacMainTube_1
                    Case LargePACSysPos.System2
                        resultTubing = ts.PacMainTube_2
                    Case LargePACSysPos.System3
                        resultTubing = ts.PacMainTube_3
                End Select
            Else
                resultTubing = ts.MainTube
            End If
        Else
            Dim branchTubing1 As Tube = Nothing
            Dim branchTubing2 As Tube = Nothing
            If ts.isLargePAC Then
                For Each tb As Tube In ts.LargePACUnits(lpos).OuTubes
                    Dim objtype As ObjectTypeKeys = GetObjectType(tb.InItems(0))
                    Dim outobjType As ObjectTypeKeys = GetObjectType(tb.OutItems(0))
                    Select Case locationKey
                        ' The branch keys count tubes whose both ends are branch pipes, in list
                        ' order. BranchToBranch takes the first, BranchToBranch2 the second and
                        ' BranchToBranch3 the third. The branchTubing variables only count the
                        ' earlier matches that are skipped.
                        Case TubeLocationKeys.BranchToBranch                                 '分岐
                            If outobjType = ObjectTypeKeys.分岐菅 AndAlso objtype = ObjectTypeKeys.分岐菅 Then
                                resultTubing = tb
                                Exit For
                            Else
                                Continue For
                            End If
                        Case TubeLocationKeys.BranchToBranch2
                            If outobjType = ObjectTypeKeys.分岐菅 AndAlso objtype = ObjectTypeKeys.分岐菅 Then
                                If branchTubing1 Is Nothing Then
                                    branchTubing1 = tb
                                    Continue For
                                Else
                                    resultTubing = tb
                                    Exit For
                                End If
                            Else
                                Continue For
                            End If
                        Case TubeLocationKeys.BranchToBranch3
                            If outobjType = ObjectTypeKeys.分岐菅 AndAlso objtype = ObjectTypeKeys.分岐菅 Then
                                If branchTubing1 Is Nothing Then
                                    branchTubing1 = tb
                                    Continue For
                                Else
                                    If branchTubing2 Is Nothing Then
                                        branchTubing2 = tb
                                        Continue For
                                    Else
                                        resultTubing = tb
                                        Exit For
                                    End If

                                End If
                            Else
                                Continue For
                            End If
                        ' Outdoor unit keys match a tube whose inlet is an outdoor unit with
                        ' IndexOf equal to the key's value minus one. For example, a key with
                        ' value 3 matches the unit with IndexOf 2. This relies on the five unit
                        ' keys being consecutive.
                        Case TubeLocationKeys.FirstOutdoorunit To TubeLocationKeys.FifthOutdoorunit    '外機
                            If objtype = ObjectTypeKeys.室外機 AndAlso CType(tb.InItems(0), OutdoorUnit).IndexOf = locationKey - 1 Then
                                resultTubing = tb
                                Exit For
                            Else
                                Continue For
                            End If
                    End Select
                Next
            Else
                ' Same matching rules as the large PAC loop above, applied to the connecting tubes
                ' of a normal system.
                For Each tb As Tube In ts.OuConnectTubes
                    Dim objtype As ObjectTypeKeys = GetObjectType(tb.InItems(0))
                    Dim outobjType As ObjectTypeKeys = GetObjectType(tb.OutItems(0))
                    Select Case locationKey
                        Case TubeLocationKeys.BranchToBranch                                 '分岐
                            If outobjType = ObjectTypeKeys.分岐菅 AndAlso objtype = ObjectTypeKeys.分岐菅 Then
                                resultTubing = tb
                                Exit For
                            Else
                                Continue For
                            End If
                        Case TubeLocationKeys.BranchToBranch2
                            If outobjType = ObjectTypeKeys.分岐菅 AndAlso objtype = ObjectTypeKeys.分岐菅 Then
                                If branchTubing1 Is Nothing Then
                                    branchTubing1 = tb
                                    Continue For
                                Else
                                    resultTubing = tb
                                    Exit For
                                End If
                            Else
                                Continue For
                            End If
                        Case TubeLocationKeys.BranchToBranch3
                            If outobjType = ObjectTypeKeys.分岐菅 AndAlso objtype = ObjectTypeKeys.分岐菅 Then
                                If branchTubing1 Is Nothing Then
                                    branchTubing1 = tb
                                    Continue For
                                Else
                                    If branchTubing2 Is Nothing Then
                                        branchTubing2 = tb
                                        Continue For
                                    Else
                                        resultTubing = tb
                                        Exit For
                                    End If

                                End If
                            Else
                                Continue For
                            End If
                        Case TubeLocationKeys.FirstOutdoorunit To TubeLocationKeys.FifthOutdoorunit    '外機
                            If objtype = ObjectTypeKeys.室外機 AndAlso CType(tb.InItems(0), OutdoorUnit).IndexOf = locationKey - 1 Then
                                resultTubing = tb
                                Exit For
                            Else
                                Continue For
                            End If
                    End Select
                Next
            End If
        End If
        Return resultTubing
    End Function

    ''' <summary>
    ''' Fills the hidden capacity-factor debug panel from the cooling and heating results. A Nothing
    ''' calculation resets every label to "-". Defrost has a value only on the heating side.
    ''' </summary>
    Private Sub refreshDebugBox(calc As CalculationActualCapacity)
        If calc Is Nothing Then
            _diverCoolLabel.Text = "-"
            _diverHeatLabel.Text = "-"
            _indoorCoolLabel.Text = "-"
            _indoorHeatLabel.Text = "-"
            _outdoorCoolLabel.Text = "-"
            _outdoorHeatLabel.Text = "-"
            _lengthCoolLabel.Text = "-"
            _lengthHeatLabel.Text = "-"
            _frostLabel.Text = "-"
            Return
        End If
        With calc.ResultOU_Cool
            _diverCoolLabel.Text = .FinalDiversityFactor.ToString(_debugFormat)
            _indoorCoolLabel.Text = .IT_Factor.ToString(_debugFormat)
            _outdoorCoolLabel.Text = .ODB_Factor.ToString(_debugFormat)
            _lengthCoolLabel.Text = .Pipe_Factor.ToString(_debugFormat)
        End With
        With calc.ResultOU_Heat
            _diverHeatLabel.Text = .FinalDiversityFactor.ToString(_debugFormat)
            _indoorHeatLabel.Text = .IT_Factor.ToString(_debugFormat)
            _outdoorHeatLabel.Text = .ODB_Factor.ToString(_debugFormat)
            _lengthHeatLabel.Text = .Pipe_Factor.ToString(_debugFormat)
            _frostLabel.Text = .Defrost_Factor.ToString(_debugFormat)
        End With
    End Sub

    ''' <summary>
    ''' Ctrl+Alt+F10 swaps the unit pictures for the debug panel. It works only outside simple mode.
    ''' Nothing here hides the panel again.
    ''' </summary>
    Private Sub me_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If Not RootConstants.IsSimpleMode Then
            If e.Alt AndAlso e.Control AndAlso e.KeyCode = Keys.F10 Then
                Me._BackPictureBox.Visible = False
                Me._outdoorPicturebox2.Visible = False
                Me._debugBox.Visible = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Decides whether the free-combination group and the preset combo are shown. Both are hidden
    ''' first. Each guard below then exits early, so they stay hidden unless every condition passes:
    ''' the mode allows it, a system and division exist, the system is VRF with free-combination
    ''' properties for its division, the division passes the age/S-mode check, and at least one
    ''' visible outdoor unit fits the division, region and cycle.
    ''' </summary>
    Private Sub SetFreeCombiVisible()

        _freeCombiGroup.Visible = False
        _presetCombo.Hide()

        If Not RootConstants.IsSMode AndAlso RootConstants.IsSimpleMode Then
            Exit Sub
        End If

        If _activeSystem Is Nothing Then
            Exit Sub
        End If

        If _activeSystem.IsSM_u_2seres AndAlso (Not RootConstants.IsSMode) Then
            Exit Sub
        End If

        'VRFのみ

        If _activeSystem.SystemDivision Is Nothing Then
            Exit Sub
        End If

        If _activeSystem.IsVRF Then
            If FixedDatas.FreeCombiProperties.Where(Function(p) p.DivisionKey = _activeSystem.SystemDivisionKey).Any = False Then
                Exit Sub
            End If
        Else
            Exit Sub
        End If


        If Not (_activeSystem.SystemDivision.AgeNumber = 0 OrElse RootConstants.IsSMode) Then
            Exit Sub
        End If

        Dim divisionKey As Integer = _activeSystem.SystemDivisionKey
        Dim domestic = CurrentDocument.Properties.SecondRegion
        Dim cycle = CurrentDocument.Properties.Cycle
        Dim cool_only As Boolean = _calcTubingSystem.UnitType = UnitTypeKeys.CoolOnly OrElse _calcTubingSystem.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency

        ' The outdoor-unit filter uses the document's second region and cycle. A unit qualifies
        ' only when it is not hidden and both lists contain those values.
        If FixedDatas.OutdoorUnits.Where(Function(_u) Not _u.HideFlag AndAlso _u.DivisionKey = divisionKey AndAlso _u.RegionKeys.Contains(domestic) AndAlso _u.Cycle.Contains(cycle)).Any Then
            _freeCombiGroup.Visible = True
            ' The free-combination button starts disabled. SetFreeCombPartsVisible enables it only
            ' while the checkbox is checked.
            _freeCombiButton.Enabled = False

            InitialPresetCombo()
        End If

    End Sub

    ''' <summary>
    ''' Handles the free-combination checkbox. A code-driven change is skipped while _freeCombLoad
    ''' is set. When _chkCancel is set, that change is consumed: the flag is cleared and the handler
    ''' exits, so a revert does not prompt again. Otherwise the user confirms the change first.
    ''' </summary>
    Private Sub _freeCombiCheck_CheckedChanged(sender As Object, e As EventArgs) Handles _freeCombiCheck.CheckedChanged
        If _freeCombLoad OrElse _chkCancel Then
            _chkCancel = False
            Exit Sub
        End If

        If MessageBox.Show(getString("D0019M0004"), Application.ProductName, MessageBoxButtons.YesNo) = DialogResult.Yes Then
            If _freeCombiCheck.Checked Then
                ' Turning free combination on opens the combination dialog at once. Passing
                ' Nothing as the event args tells that handler to set _chkCancel if the dialog is
                ' cancelled.
                _freeCombiButton_Click(_freeCombiButton, Nothing)
            Else
                SetFreeCombPartsVisible()
                _calcTubingSystem.FreeCombination = False
                SetEnableViewSalesDataButton()
            End If
        Else
            ' On "No", the flag is set before the checkbox is flipped back. The change event that
            ' flip raises then lands in the early-exit branch above.
            _chkCancel = True
            _freeCombiCheck.Checked = Not _freeCombiCheck.Checked
            Exit Sub
        End If

        ' Reached when the combination dialog was cancelled after a check. The checkbox is flipped
        ' back, and that event clears _chkCancel on re-entry.
        If _chkCancel Then
            _freeCombiCheck.Checked = Not _freeCombiCheck.Checked
        End If
    End Sub

    ''' <summary>
    ''' Switches the controls between free-combination mode (checkbox checked) and normal mode.
    ''' Normal mode has two forms: preset selection when presets are in use, or the
    ''' standard/high-efficiency/space-saving radio choice.
    ''' </summary>
    Private Sub SetFreeCombPartsVisible()
        If _freeCombiCheck.Checked Then
            _freeCombiButton.Enabled = True

            ' The handlers are removed while the radios and the autosize box are reset. This keeps
            ' the resets from running their selection logic. The handlers are added back below.
            RemoveHandler _stdRadioButton.CheckedChanged, AddressOf _stdRadioButton_CheckedChanged
            RemoveHandler _saveSpaceRadio.CheckedChanged, AddressOf _stdRadioButton_CheckedChanged
            RemoveHandler _autosizeCheckbox.CheckedChanged, AddressOf _autosizeCheckbox_CheckedChanged

            _stdRadioButton.Checked = False
            _highEffRadioButton.Checked = False
            _saveSpaceRadio.Checked = False


            _ouSelectGroupBox.Hide()

            _autosizeCheckbox.Checked = False
            _autosizeCheckbox.Enabled = False
            _optionsGroupBox.Hide()

            ' Clearing the preset selection raises SelectedIndexChanged with no selected item,
            ' which that handler ignores.
            _presetCombo.SelectedIndex = -1
            _presetCombo.Hide()

            AddHandler _stdRadioButton.CheckedChanged, AddressOf _stdRadioButton_CheckedChanged
            AddHandler _saveSpaceRadio.CheckedChanged, AddressOf _stdRadioButton_CheckedChanged
            AddHandler _autosizeCheckbox.CheckedChanged, AddressOf _autosizeCheckbox_CheckedChanged

            _typeCombobox.Width = 290
            _typeCombobox.Enabled = False

        Else
            If _useFreeCombiPreset Then
                _freeCombiButton.Enabled = False

                _optionsGroupBox.Show()
                _autosizeCheckbox.Enabled = True
                _typeCombobox.Width = 290
                _typeCombobox.Enabled = True

                _presetCombo.Show()
                ' Selecting index 0 (the None entry) raises SelectedIndexChanged. That rebuilds
                ' the layout for the division.
                _presetCombo.SelectedIndex = 0

            Else
                _freeCombiButton.Enabled = False
                _ouSelectGroupBox.Show()
                ' Here the radio handler is attached, so checking the standard radio runs its
                ' selection logic.
                _stdRadioButton.Checked = True

                _optionsGroupBox.Show()
                _autosizeCheckbox.Enabled = True
                _typeCombobox.Width = 165
                _typeCombobox.Enabled = True
            End If
        End If


    End Sub

    ''' <summary>
    ''' Opens the free-combination dialog for the current system. A cancel returns without changes,
    ''' and when called from the checkbox handler (e is Nothing) it marks the check to be undone.
    ''' Changed data with no second unit means a single-unit result, so the checkbox is unchecked
    ''' quietly under _freeCombLoad before the controls and the model are updated.
    ''' </summary>
    Private Sub _freeCombiButton_Click(sender As Object, e As EventArgs) Handles _freeCombiButton.Click
        Dim dg As New FreeOutdoorComb(_root, _calcTubingSystem, CurrentDocument)
        If dg.ShowDialog <> DialogResult.OK Then
            If e Is Nothing Then _chkCancel = True
            Exit Sub
        End If
        If dg.DataChanged Then
            If dg.SelectOuList(UnitIndex.IU2) Is Nothing Then
                _freeCombLoad = True
                _freeCombiCheck.Checked = False
                _freeCombLoad = False
            End If
            SetFreeCombPartsVisible()
            RefrectFreeCombo(dg)
        End If


    End Sub

    ''' <summary>
    ''' Applies the dialog's unit selection to the tubing system. When not loading, the system is
    ''' first cut back to its first outdoor unit, and that unit's options and option boards are
    ''' cleared. A selection without a second unit falls back to a normal single-unit setup.
    ''' Otherwise a combined FixedOutdoorUnit is built and each selected slot is assigned to its
    ''' unit position.
    ''' </summary>
    Private Sub RefrectFreeCombo(dg As FreeOutdoorComb)

        If Not _freeCombLoad Then
            _calcTubingSystem.SetOutdoorUnit = Nothing
            For i = _calcTubingSystem.OutdoorUnits.Count - 1 To 1 Step -1
                _calcTubingSystem.OutdoorUnits.RemoveAt(i)
            Next
            _calcTubingSystem.OutdoorUnits.ItemAt(0).OptionBords.Clear()
            _calcTubingSystem.OutdoorUnits.ItemAt(0).Options.Clear()
        End If

        If dg.SelectOuList(UnitIndex.IU2) Is Nothing Then
            _calcTubingSystem.FreeCombination = False
            ' Single-unit fallback: the checkbox is unchecked without prompting. The radio
            ' matching the chosen model's type is set, and the model is selected in the type
            ' combo. Standard types rely on the standard radio already being checked by
            ' SetFreeCombPartsVisible.
            Dim defol As FixedOutdoorUnit = dg.SelectOuList(UnitIndex.IU1)
            _freeCombLoad = True
            _freeCombiCheck.Checked = False
            SetFreeCombPartsVisible()
            _freeCombLoad = False

            Select Case defol.TypeEnum
                Case UnitTypeKeys.HighEfficiency, UnitTypeKeys.CoolOnly_with_HighEfficiency
                    _highEffRadioButton.Checked = True
                Case UnitTypeKeys.SpaceSaving
                    _saveSpaceRadio.Checked = True
            End Select
            _typeCombobox.SelectedItem = defol.ModelName
            Exit Sub
        End If

        _calcTubingSystem.OutdoorunitAutoSize = False
        ' The system's existing combined unit is reused when there is one. Otherwise a new one is
        ' created. SetFactor then fills it from the dialog's model name and selected units, using
        ' the system's division and corrosion settings.
        Dim fixenOU1 As FixedOutdoorUnit = _calcTubingSystem.SetOutdoorUnit
        If fixenOU1 Is Nothing Then
            fixenOU1 = New FixedOutdoorUnit(Nothing, -100)
        End If
        fixenOU1.SetFactor(dg.ModelName, dg.SelectOuList, _calcTubingSystem.SystemDivision, _calcTubingSystem.AntiCorrosion, _calcTubingSystem.HeavyAntiCorrosion, UnitTypeKeys.None, 0)
        _calcTubingSystem.SetOutdoorUnit = fixenOU1
        For Each item As KeyValuePair(Of UnitIndex, FixedOutdoorUnit) In dg.SelectOuList
            Select Case item.Key
                Case UnitIndex.IU1
                    If item.Value Is Nothing Then Continue For
                    _calcTubingSystem.OutdoorUnits.ItemAt(0).Master = item.Value
                Case UnitIndex.IU2
                    If item.Value Is Nothing Then Continue For
                    ' Units are added only when the list is shorter than the slot needs. Slots are
                    ' walked in key order, so each Add extends the list by exactly the next
                    ' position.
                    If (_calcTubingSystem.OutdoorUnits.Count < 2) Then _calcTubingSystem.OutdoorUnits.Add()
                    _calcTubingSystem.OutdoorUnits.ItemAt(1).Master = item.Value
                Case UnitIndex.IU3
                    If item.Value Is Nothing Then Continue For
                    If (_calcTubingSystem.OutdoorUnits.Count < 3) Then _calcTubingSystem.OutdoorUnits.Add()
                    _calcTubingSystem.OutdoorUnits.ItemAt(2).Master = item.Value
                Case UnitIndex.IU4
                    If item.Value Is Nothing Then Continue For
                    If (_calcTubingSystem.OutdoorUnits.Count < 4) Then _calcTubingSystem.OutdoorUnits.Add()
                    _calcTubingSystem.OutdoorUnits.ItemAt(3).Master = item.Value
                Case UnitIndex.IU5
                    If item.Value Is Nothing Then Continue For
                    If (_calcTubingSystem.OutdoorUnits.Count < 5) Then _calcTubingSystem.OutdoorUnits.Add()
                    _calcTubingSystem.OutdoorUnits.ItemAt(4).Master = item.Value
            End Select
        Next

        ' Walks the slots from last to first. A unit is removed when its slot is empty and the
        ' current count equals that slot's value, which drops trailing units left over from a
        ' larger earlier selection.
        For i As UnitIndex = UnitIndex.IU5 To UnitIndex.IU1 Step -1
            If dg.SelectOuList(i) Is Nothing AndAlso _calcTubingSystem.OutdoorUnits.Count = i Then
                _calcTubingSystem.OutdoorUnits.RemoveAt(i - 1)
            End If
        Next

        ' After the unit list changes, the connection tubes are rebuilt, and the type combo is
        ' narrowed to the single combined model so index 0 selects it.
        _calcTubingSystem.Connection.RefreshOutdoorUnitConnectionTubes()
        _typeCombobox.Items.Clear()
        _typeCombobox.Items.Add(fixenOU1.ModelName)
        _fixedOutdoorUnits.Clear()
        _fixedOutdoorUnits.Add(fixenOU1)
        _typeCombobox.SelectedIndex = 0
        _calcTubingSystem.FreeCombination = True

        SetEnableViewSalesDataButton()

    End Sub

    ''' <summary>
    ''' Fills the preset combo with None followed by the unit types that have presets for the active
    ''' division. This happens only when at least one visible preset exists for that division. The
    ''' _useFreeCombiPreset flag is only ever set to True here.
    ''' </summary>
    Private Sub InitialPresetCombo()
        _presetCombo.Items.Clear()

        If FixedDatas.FreeCombiPresets.Any Then
            If FixedDatas.FreeCombiPresets.Where(Function(item) (Not item.HideFlag AndAlso item.DivisionKey = _activeSystem.SystemDivisionKey)).Any Then
                _useFreeCombiPreset = True
            End If
        End If

        If _useFreeCombiPreset Then
            _presetCombo.Items.Add(UnitTypeKeys.None)

            For Each t As UnitTypeKeys In FixedDatas.FreeCombiPresets.GetUnitTypes(_activeSystem.SystemDivisionKey)
                _presetCombo.Items.Add(t)
            Next
            ' Selecting the first entry raises SelectedIndexChanged before the combo is shown.
            _presetCombo.SelectedIndex = 0
            _presetCombo.Show()
            _typeCombobox.Width = 290
        End If
    End Sub

    ''' <summary>
    ''' Shows each UnitTypeKeys entry in the preset combo as a localized string. Enum values without
    ''' a case keep their default text.
    ''' </summary>
    Private Sub _presetComboFormat(sender As Object, e As ListControlConvertEventArgs) Handles _presetCombo.Format
        If Not TypeOf e.ListItem Is UnitTypeKeys Then
            Exit Sub
        End If

        Select Case CType(e.ListItem, UnitTypeKeys)
            Case UnitTypeKeys.None
                e.Value = getString("D0048F0007")
            Case UnitTypeKeys.HighEfficiency
                e.Value = getString("D0048F0008")
            Case UnitTypeKeys.SpaceSaving
                e.Value = getString("D0048F0009")
            Case UnitTypeKeys.HighCapacity
                e.Value = getString("D0048F0010")
        End Select

    End Sub

    ''' <summary>
    ''' Changing the preset rebuilds the division layout and selects the first model. A checked
    ''' autosize box is re-checked afterwards, so the rebuild does not leave it cleared. An
    ''' unchecked box is left as the rebuild sets it.
    ''' </summary>
    Private Sub _presetCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _presetCombo.SelectedIndexChanged
        If _presetCombo.SelectedItem IsNot Nothing Then
            Dim as1 As Boolean = _autosizeCheckbox.Checked
            InitializeFormLayoutDivision()
            _typeCombobox.SelectedIndex = 0
            If as1 Then
                _autosizeCheckbox.Checked = as1
            End If
        End If
    End Sub


    ''' <summary>
    ''' The install-area label, input and unit label are enabled only while the first
    ''' install-position radio is checked. When they are disabled, the input is set to 0 and its
    ''' text is blanked.
    ''' </summary>
    Private Sub _installPosRadioButton_CheckedChanged(sender As Object, e As EventArgs)
        Dim flg As Boolean = _installPos1RadioButton.Checked

        _installAreaLabel.Enabled = flg
        If Not flg Then
            _installAreaNumericUpDown.Value = 0
            _installAreaNumericUpDown.Text = String.Empty
        End If
        _installAreaNumericUpDown.Enabled = flg
        _installAreaUnitLabel.Enabled = flg
    End Sub

#End Region

End Class
