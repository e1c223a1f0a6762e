' Partial class code for the outdoor unit property dialog: it fills the model combo box and option
' controls from the fixed unit data, loads the active system's saved settings into them, shows
' rated, corrected and required capacities, and writes the user's choices back to the tubing
' system. LoadData is the entry point that sets the type radio buttons or preset first and then
' calls InitializeFormLayoutDivision, because the list built there depends on that selection.
' _fixedOutdoorUnits and _typeCombobox.Items are always filled as a pair, so an item index in the
' combo box is also an index into _fixedOutdoorUnits. ReflectionInputData relies on that pairing
' when it maps the selected item back to a unit. The _isHasNot flags set by
' InitializeAutoSizeOptionAndHighHeating decide which voltage radio buttons LoadData may enable.
Imports VALVIRIO.Logic.CoordinationAndTubingSizing
Imports VALVIRIO.Logic.FixedData
Imports VALVIRIO.UI
Imports VALVIRIO.UI.ControlTools
Imports VALVIRIO.SystemDrawing.Model.ProcessModule
Imports VALVIRIO.SystemDrawing.Model.Tools
Imports VALVIRIO.SystemDrawing.Model.ViewsModule

Partial Public Class OutdoorUnitProperty
    Inherits DialogBaseBase

    ''' <summary>
    ''' Rebuilds the candidate model list for the current system. IMS and large PAC systems get
    ''' exactly one entry, the system's own master unit. LC and RAC systems are handed to
    ''' InitializeDivisionLC. All other systems get a filtered list of standard units.
    ''' </summary>
    Private Sub InitializeFormLayoutDivision()
        ' A null parameter list leaves the dialog untouched, while an empty list disables the
        ' sales data and OK buttons, since there is no unit to show or confirm.
        If _paramOuList Is Nothing Then
            Return
        End If
        If _paramOuList.Count = 0 Then
            _viewsalesdataButton.Enabled = False
            _okButton.Enabled = False
            Return
        End If

        ' The header shows only the division name of the first parameter unit, so the list is
        ' treated as one division.
        _headType.Text = getString("D0020F0007") & _paramOuList.Item(0).MasterDivision.DivisionName

        ' Both collections are cleared together before any branch adds to them, which keeps their
        ' indices aligned. InitializeDivisionLC relies on this because it does not clear them
        ' itself.
        _fixedOutdoorUnits.Clear()
        Dim selectInOU As Integer = -1
        Me._typeCombobox.Items.Clear()

        SetViewSalesDataControl()

        If _activeSystem.IsIMS = True Then
            _optionsGroupBox.Visible = False
            _ouSelectGroupBox.Visible = False
            _typeCombobox.Width = 220
            Dim fixOu As FixedOutdoorUnit = _activeSystem.GetSystemOuMaster()
            _typeCombobox.Items.Add(fixOu.ModelName)
            _fixedOutdoorUnits.Add(fixOu)
        ElseIf _activeSystem.IsLC OrElse _activeSystem.IsRAC Then
            InitializeDivisionLC()
            Return
        ElseIf Me._isLargePAC Then
            _optionsGroupBox.Visible = False
            _ouSelectGroupBox.Visible = False
            _typeCombobox.Width = 220
            Dim fixOu As FixedOutdoorUnit = _activeSystem.GetSystemOuMaster()
            _typeCombobox.Items.Add(fixOu.ModelName)
            _fixedOutdoorUnits.Add(fixOu)
        Else
            ' checkType is the one unit type accepted into the list. It comes from the preset
            ' combo when free combination presets are in use, or otherwise from the standard or
            ' high efficiency radio button. For cool-only systems it becomes the matching
            ' cool-only variant.
            Dim UnitTypes As UnitTypeKeys = Me._calcTubingSystem.UnitType
            Dim checkType As UnitTypeKeys = Nothing
            Dim checkCold As Boolean = (Me._calcTubingSystem.UnitType = UnitTypeKeys.ColdRegionSpec)
            Dim heavyanti As Boolean = Me._calcTubingSystem.HeavyAntiCorrosion
            Dim anti As Boolean = Me._calcTubingSystem.AntiCorrosion

            ' With both flags cleared, the loop below admits a unit only when its TypeEnum equals
            ' checkType, or when it is HighHeatingMode while checkType is zero.
            checkCold = False
            heavyanti = False
            'ADD 2013/11/14 No2 Usable the cold region spec if only in use type? S
            'MOD 2021/7/30
            If _useFreeCombiPreset Then
                ' In preset mode the preset combo alone picks the type, so the radio button group
                ' is hidden. If nothing is selected in the preset combo, checkType keeps its
                ' Nothing value.
                _ouSelectGroupBox.Visible = False
                If _presetCombo.SelectedItem IsNot Nothing Then
                    checkType = CType(_presetCombo.SelectedItem, UnitTypeKeys)
                End If
            ElseIf True = _stdRadioButton.Checked Then
                If UnitTypes = UnitTypeKeys.CoolOnly OrElse UnitTypes = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
                    checkType = UnitTypeKeys.CoolOnly
                Else
                    checkType = UnitTypeKeys.None
                End If
            ElseIf True = _highEffRadioButton.Checked Then
                If UnitTypes = UnitTypeKeys.CoolOnly OrElse UnitTypes = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
                    checkType = UnitTypeKeys.CoolOnly_with_HighEfficiency
                Else
                    checkType = UnitTypeKeys.HighEfficiency
                End If
                'Checking the raido button is not valid, for free combination preset.
            End If
            If _useFreeCombiPreset = False Then
                ' ADD 2015/04/30 -S
                If _stdRadioButton.Checked = True Then
                    If UnitTypes = UnitTypeKeys.CoolOnly OrElse UnitTypes = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
                        checkType = UnitTypeKeys.CoolOnly
                    Else
                        checkType = UnitTypeKeys.None
                    End If
                ElseIf _highEffRadioButton.Checked = True Then
                    If UnitTypes = UnitTypeKeys.CoolOnly OrElse UnitTypes = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
                        checkType = UnitTypeKeys.CoolOnly_with_HighEfficiency
                    Else
                        checkType = UnitTypeKeys.HighEfficiency
                    End If
                End If
            End If

            Dim enableRadialbutton As Boolean = False
            Dim enableFreeCombiCheck As Boolean = False

            ' This is a deferred LINQ query over the non-hidden units of this division that list
            ' the document's second region and cycle. Its ordering by type, then Order, then Key
            ' fixes the order of the combo entries. The Where clauses appended below narrow the
            ' same query before it is enumerated.
            Dim orderedFlag As IEnumerable(Of FixedOutdoorUnit) = (From ou In FixedDatas.OutdoorUnits
                                                                   Where ou.HideFlag = False AndAlso ou.DivisionKey = Me._calcTubingSystem.SystemDivision.Key AndAlso
                                                                       ou.RegionKeys.Contains(CurrentDocument.Properties.SecondRegion) AndAlso ou.Cycle.Contains(CurrentDocument.Properties.Cycle)).OrderBy(Function(ord1) ord1.TypeEnum).ThenBy(Function(ord4) ord4.Order).ThenBy(Function(ord5) ord5.Key)

            If checkCold Then
                orderedFlag = orderedFlag.Where(Function(ou) ou.TypeEnum <> UnitTypeKeys.ColdRegionSpec _
                                                    Or (ou.TypeEnum = UnitTypeKeys.ColdRegionSpec AndAlso checkCold = False))
            End If
            'ADD 2013/11/14 No2 Usable the cold region spec if only in use type? E

            'ADD 2012/09/19 S
            If heavyanti Then
                ' Anti-corrosion filtering takes the place of the type-only list. When the system
                ' uses anti-corrosion, only units flagged for it remain.
                orderedFlag = From ou In orderedFlag
                              Where (ou.IsHeavyAntiCorrosion = True)

            ElseIf anti Then
                orderedFlag = From ou In orderedFlag
                              Where (ou.IsAntiCorrosion = True)
            End If
            'ADD 2012-07-02 S
            For Each ou In orderedFlag

                '分岐増設可能な組合せのボタンを使用できるかどうかで使い分けている機種のため

                If checkCold = True OrElse _
                    ou.TypeEnum = checkType OrElse _
                    (ou.TypeEnum = UnitTypeKeys.HighHeatingMode AndAlso checkType = 0) Then


                    ' Duplicate keys are skipped, so each model appears once. Each added unit is
                    ' paired with its combo text, and the name is taken from the anti-corrosion
                    ' setting of _tubingSystemCopy.
                    If _fixedOutdoorUnits.Contains(ou.Key) = False Then
                        Dim nemStr As String = ou.ModelName(Me._tubingSystemCopy.AntiCorrosion)
                        _typeCombobox.Items.Add(nemStr)
                        _fixedOutdoorUnits.Add(ou)
                        selectInOU += 1         ' Modify 2009/01/09 
                    End If
                End If
                ' The radio group flags are gathered from every unit that passed the filters, not
                ' only from the units added to the combo. For example, a non-cool-only system with
                ' a HighEfficiency unit available enables the group even while Standard is
                ' checked.
                If checkCold = False Then
                    If UnitTypes = UnitTypeKeys.CoolOnly OrElse UnitTypes = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
                        If ou.TypeEnum = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
                            enableRadialbutton = True
                        End If
                    Else
                        If ou.TypeEnum = UnitTypeKeys.HighEfficiency Then
                            enableRadialbutton = True
                        End If
                    End If

                    If ou.TypeEnum = UnitTypeKeys.HighEfficiency_with_FreeCombi Then
                        enableFreeCombiCheck = True
                    End If
                End If
            Next
            'ADD 2012-07-02 E

            'MOD 2021/7/30
            If Not _useFreeCombiPreset Then
                ' The standard/high efficiency group is shown if a high efficiency variant or a
                ' free combination unit exists. In preset mode the group stays hidden, as set
                ' above.
                _ouSelectGroupBox.Visible = If(enableRadialbutton = True, True, enableFreeCombiCheck)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Fills the combo for LC and RAC systems with the usable units in ascending key order. It
    ''' hides the option and type-select groups, and it does not handle free combination presets.
    ''' </summary>
    Private Sub InitializeDivisionLC()
        'MOD 2021/7/30
        Me._optionsGroupBox.Visible = False
        Me._ouSelectGroupBox.Visible = False
        Me._typeCombobox.Width = 220
        'MOD 2021/7/30

        Dim anti As Boolean = False
        Dim heavyanti As Boolean = False
        'Edit Start 20230414 for NORTHA-25
        anti = Me._activeSystem.AntiCorrosion
        heavyanti = False

        ' The SortedList orders the units by key. SortedList.Add throws if two usable units share
        ' the same IndexOf.
        Dim ouList As New SortedList(Of Integer, FixedOutdoorUnit)()
        If Me._activeSystem.IsCustom = True Then
            ' Custom systems use the JP LC detail table and pass their own wireless,
            ' different-combination and unit class settings. Non-custom systems pass False for the
            ' two matching flags.
            Dim usableOutdoorUnits As List(Of FixedOutdoorUnit) = FixedDatas.LCDetails_JP.GetUsableOutdoorUnits(Me._activeSystem.SystemDivision.Key _
                                                                      , Me._activeSystem.Document.Properties.SecondRegion _
                                                                      , Me._activeSystem.Document.Properties.Cycle _
                                                                      , Me._activeSystem.PhazeType _
                                                                      , anti _
                                                                      , heavyanti _
                                                                      , Me._activeSystem.UnitType _
                                                                      , Me._activeSystem.LcType _
                                                                      , Me._activeSystem.LC_UseWireless _
                                                                      , Me._activeSystem.LC_DifferCombi _
                                                                      , Me._activeSystem.UnitClassKey)

            If usableOutdoorUnits.Any() Then
                For Each ou As FixedOutdoorUnit In usableOutdoorUnits
                    ouList.Add(ou.IndexOf, ou)
                Next
            End If
        Else
            ouList = FixedDatas.GetUsableLCOutdoorUnits(Me._activeSystem.SystemDivision _
                                                        , Me._activeSystem.Document.Properties.SecondRegion _
                                                        , Me._activeSystem.Document.Properties.Cycle _
                                                        , Me._activeSystem.PhazeType _
                                                        , anti _
                                                        , heavyanti _
                                                        , Me._activeSystem.UnitType _
                                                        , Me._activeSystem.LcType _
                                                        , False _
                                                        , False _
                                                        )
        End If

        ' Adds to the collections that InitializeFormLayoutDivision cleared before calling here,
        ' keeping combo text and unit list at matching indices.
        For Each ou As FixedOutdoorUnit In ouList.Values
            Dim nemStr As String = String.Empty
            nemStr = ou.ModelName(Me._tubingSystemCopy.AntiCorrosion)
            _typeCombobox.Items.Add(nemStr)
            'Memo: Free Combi Preset 対応ではない
            _fixedOutdoorUnits.Add(ou)
        Next  'ou
    End Sub


    ''' <summary>
    ''' 室外機能力オートおよび高負荷対応設定。
    ''' </summary>
    Private Sub InitializeAutoSizeOptionAndHighHeating()
        ' Decides whether the high heating check box and the three voltage autosize radio buttons
        ' are visible. It scans every unit of this division, region and cycle without the HideFlag
        ' filter used for the model list.
        If Me._paramOuList Is Nothing Then Return
        Dim isExsitVoltage460V As Boolean = False
        Dim isExsitVoltage230V As Boolean = False
        Dim isExsitVoltage230SP As Boolean = False
        Dim isExsitVoltage460SP As Boolean = False
        For Each ou As FixedOutdoorUnit In FixedDatas.OutdoorUnits
            If ou.DivisionKey = Me._calcTubingSystem.SystemDivision.Key AndAlso ou.RegionKeys.Contains(CurrentDocument.Properties.SecondRegion) AndAlso ou.Cycle.Contains(CurrentDocument.Properties.Cycle) Then


                ' isExsitVoltage460V is driven by the presence of a HighHeatingMode unit, not by
                ' voltage, and it controls only the high heating check box.
                If ou.TypeEnum = UnitTypeKeys.HighHeatingMode Then
                    isExsitVoltage460V = True

                End If
                'EDIT 2021/7/30
                If (ou.Voltage = VoltageKeys.V230) Then
                    If (ou.Phase = PhaseKeys.TriplePhase) Then
                        isExsitVoltage230V = True
                    ElseIf (ou.Phase = PhaseKeys.SinglePhase) Then
                        isExsitVoltage230SP = True
                    End If
                ElseIf (ou.Voltage = VoltageKeys.V460) Then
                    isExsitVoltage460SP = True
                End If
                'EDIT 2021/7/30
            End If
        Next

        ' The voltage radio buttons are offered only when at least two of the three supply kinds
        ' (230V three-phase, 230V single-phase, 460V) exist. For example, with 230V three-phase
        ' and 460V available but no single-phase unit, two buttons show and _isHasNotSinglePhase
        ' becomes True.
        _highHeating.Visible = isExsitVoltage460V
        '電源が２件以上の場合のみ表示
        If (isExsitVoltage230V AndAlso isExsitVoltage230SP) _
        OrElse (isExsitVoltage230V AndAlso isExsitVoltage460SP) _
        OrElse (isExsitVoltage230SP AndAlso isExsitVoltage460SP) Then
            _autosize230VRadioButton.Visible = isExsitVoltage230V
            ' The _isHasNot flags record which buttons are absent, so that LoadData does not
            ' enable a hidden button.
            _isHasNot230V = Not isExsitVoltage230V
            _autosizeSinglePhaseRadioButton.Visible = isExsitVoltage230SP
            _isHasNotSinglePhase = Not isExsitVoltage230SP
            _autosize460VRadioButton.Visible = isExsitVoltage460SP
            _isHasNot460V = Not isExsitVoltage460SP
            Me._optionsGroupBox.Size = New Drawing.Size(457, 36)
        Else
            ' With fewer than two supply kinds there is nothing to choose, so all buttons hide and
            ' all three flags mark the options as absent.
            _autosize230VRadioButton.Visible = False
            _autosizeSinglePhaseRadioButton.Visible = False
            _autosize460VRadioButton.Visible = False
            _isHasNot230V = True
            _isHasNotSinglePhase = True
            _isHasNot460V = True
        End If
    End Sub


    ''' <summary>
    ''' Initializes the heat capacity selection.
    ''' </summary>
    Private Sub InitializeHeatCapacitySelect()

        'Reset to default state.

        If (Me._paramOuList Is Nothing) _
            OrElse (Me._paramOuList.Count = 0) Then

            ' Hide both the group-box and the radio-buttons.
            _heatCapacityGroupBox.Visible = False
            _heatCapacityGroupBox.Enabled = False
            Return
        End If

        ' It reads _fixedOutdoorUnits, so it gives a meaningful result only after
        ' InitializeFormLayoutDivision has filled that list. An empty list hides and disables the
        ' heat capacity group.
        If Me._fixedOutdoorUnits.Count <= 0 Then

            ' Hide both the group-box and the radio-buttons.
            _heatCapacityGroupBox.Visible = False
            _heatCapacityGroupBox.Enabled = False
            Return
        End If
        'Edit Start 20240220 for NOR-21
        'ダミーOU追加された場合は判定対象にしないように修正
        Dim isExist As Boolean = False
        ' Null entries are skipped, and the group is offered only if at least one listed unit has
        ' a positive HeatCapacityMax.
        For Each fu As FixedOutdoorUnit In _fixedOutdoorUnits
            If (fu IsNot Nothing AndAlso fu.HeatCapacityMax > 0) Then
                isExist = True
                Exit For
            End If
        Next
        If (isExist = False) Then
            ' Hide both the group-box and the radio-buttons.
            _heatCapacityGroupBox.Visible = False
            _heatCapacityGroupBox.Enabled = False
            Return
        End If
        'Edit End   20240220 for NOR-21

        'Show group-box and radio-buttons.
        _heatCapacityGroupBox.Visible = True
        _heatCapacityGroupBox.Enabled = True

        'Initialize check state.
        If (_activeSystem.UseHeatMax = True) Then

            ' The initial choice mirrors the system's UseHeatMax setting.
            Me._heatMaxRadioButton.[Select]()
        Else
            Me._heatStdRadioButton.[Select]()
        End If


    End Sub

    ' ''' <summary>
    ' ''' 初期化
    ' ''' </summary>
    Private Sub LoadData()
        ' Loads the active system into the controls. If the system has no master unit, nothing at
        ' all is loaded.
        Dim fOu As FixedOutdoorUnit = _activeSystem.GetSystemOuMaster()
        If Not fOu Is Nothing Then

            ' The type selection is set before InitializeFormLayoutDivision runs, because that
            ' method reads the preset combo or radio buttons to decide which models to list.
            If _useFreeCombiPreset = True Then
                _presetCombo.SelectedItem = CType(fOu.TypeEnum, UnitTypeKeys)

            Else
                Select Case fOu.TypeEnum
                    Case UnitTypeKeys.None, UnitTypeKeys.FreeCombination
                        _stdRadioButton.Checked = True
                    Case UnitTypeKeys.HighEfficiency, UnitTypeKeys.HighEfficiency_with_FreeCombi
                        _highEffRadioButton.Checked = True
                    Case UnitTypeKeys.HighHeatingMode
                        _highHeating.Checked = _activeSystem.HighHeating
                End Select
            End If

            ' The combo must be rebuilt before SelectedIndex is set, since the index is looked up
            ' in the freshly filled _fixedOutdoorUnits.
            InitializeFormLayoutDivision()
            ' Minimum and Maximum are set from the master unit before the saved ratio is applied,
            ' so the clamp below uses this unit's range.
            SetAutoSizeMaxRatio(fOu)
            _typeCombobox.SelectedIndex = _fixedOutdoorUnits.IndexOf(fOu)
            _outdoornameTextbox.Text = Me._importOU.DrawingNumber

            Me._autosizeCheckbox.Checked = Me._activeSystem.OutdoorunitAutoSize
            Dim ratioValue As Decimal = Me._activeSystem.AutoSizeCapacityRatio
            ' A saved ratio outside the range is pinned to the nearest bound. For example, with a
            ' range of 50 to 130, a stored 140 shows as 130.
            If ratioValue < Me._autosizeNumericUpDown.Minimum Then
                SetNumValue(Me._autosizeNumericUpDown, Me._autosizeNumericUpDown.Minimum)

            ElseIf Me._autosizeNumericUpDown.Maximum < ratioValue Then
                SetNumValue(Me._autosizeNumericUpDown, Me._autosizeNumericUpDown.Maximum)

            Else
                SetNumValue(Me._autosizeNumericUpDown, Me.getDisplayValue(Me._activeSystem.AutoSizeCapacityRatio))

            End If

            ' A system that only allows autosize locks the check box, the ratio and the model
            ' combo. Voltage buttons that exist still follow the check box state.
            If (Me._activeSystem.OnlyAutoSizeOutdoorUnit = True) Then
                Me._autosizeCheckbox.Enabled = False
                Me._autosizeNumericUpDown.Enabled = False
                If _isHasNot230V = False Then
                    Me._autosize230VRadioButton.Enabled = Me._autosizeCheckbox.Checked
                End If
                If _isHasNotSinglePhase = False Then
                    Me._autosizeSinglePhaseRadioButton.Enabled = Me._autosizeCheckbox.Checked
                End If
                If _isHasNot460V = False Then
                    Me._autosize460VRadioButton.Enabled = Me._autosizeCheckbox.Checked
                End If
                Me._typeCombobox.Enabled = False
            Else
                ' Otherwise the ratio and each existing voltage button are editable only while
                ' autosize is checked.
                Me._autosizeNumericUpDown.Enabled = Me._autosizeCheckbox.Checked
                If _isHasNot230V = False Then
                    Me._autosize230VRadioButton.Enabled = Me._autosizeCheckbox.Checked
                End If
                If _isHasNotSinglePhase = False Then
                    Me._autosizeSinglePhaseRadioButton.Enabled = Me._autosizeCheckbox.Checked
                End If
                If _isHasNot460V = False Then
                    Me._autosize460VRadioButton.Enabled = Me._autosizeCheckbox.Checked
                End If
            End If
            SetAutosizeOptionKey(_activeSystem.AutosizeOptionKey)

            If (Me._activeSystem.FreeCombination = True) Then
                ' _freeCombLoad is raised only while the check box and free combination parts are
                ' being set, and lowered right after.
                _freeCombLoad = True
                Me._freeCombiCheck.Checked = True
                SetFreeCombPartsVisible()
                _freeCombLoad = False
                ' A set outdoor unit replaces the whole list with that single unit at index 0,
                ' which keeps the combo and the list aligned.
                If (Me._activeSystem.SetOutdoorUnit Is Nothing = False) Then
                    Me._fixedOutdoorUnits.Clear()
                    Me._fixedOutdoorUnits.Add(Me._activeSystem.SetOutdoorUnit)
                    Me._typeCombobox.Items.Clear()
                    Me._typeCombobox.Items.Add(Me._activeSystem.SetOutdoorUnit.ModelName)
                    Me._typeCombobox.SelectedIndex = 0
                End If
            End If

            SetEnableViewSalesDataButton()

            'NOR-108 Enable if R32JP
            If _isR32JP Then
                ' The install position controls are filled only for R32JP. The area value is
                ' loaded only for the semi-basement position, the one position where
                ' ReflectionInputData stores an area.
                Select Case _importOU.InstallPosition
                    Case OuInstallPositions.Normal ' 通常
                        _installPos0RadioButton.Checked = True
                    Case OuInstallPositions.SemiBasement ' 半地下
                        _installPos1RadioButton.Checked = True
                        _installAreaNumericUpDown.Value = _importOU.InstallArea
                    Case OuInstallPositions.ConfinedSpace ' 密閉された場所
                        _installPos2RadioButton.Checked = True
                    Case OuInstallPositions.MachineRoom ' 機械室
                        _installPos3RadioButton.Checked = True
                    ' An unrecognised position falls back to the normal position button.
                    Case Else ' 設定がない場合
                        _installPos0RadioButton.Checked = True
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Both bounds depend on the selected unit, so they must be set again whenever the master unit
    ''' changes.
    ''' </summary>
    Private Sub SetAutoSizeMaxRatio(ByVal fOu As FixedOutdoorUnit)
        Me._autosizeNumericUpDown.Minimum = Me._activeSystem.GetCapacityRatioMin(fOu, False)
        Me._autosizeNumericUpDown.Maximum = Me._activeSystem.GetCapacityRatioMax(fOu, -99999D, False)
    End Sub

    ''' <summary>
    ''' Shows rated, corrected and required capacities and the unit image for the system's master
    ''' unit. Nothing changes if there is no master unit, and calc must be non-null otherwise.
    ''' </summary>
    Private Sub DisplayInformationDivision(ByVal calc As CalculationActualCapacity)
        Dim fOu As FixedOutdoorUnit = _calcTubingSystem.GetSystemOuMaster()
        If Not fOu Is Nothing Then


            ' Where the rated values come from depends on the system kind: LC detail data for LC
            ' and RAC, the IMS combination, the large PAC detail, or the unit's own capacities.
            If True = _calcTubingSystem.IsLC OrElse True = _calcTubingSystem.IsRAC Then
                'LC キャビネット系の場合
                Dim lc As FixedDatas.LCDetailData = Nothing
                ' If the LC detail lookup fails, both rated values show zero with the unit text.
                If True = _calcTubingSystem.GetLCDetailData(lc, fOu.Key, -1) Then
                    Me._ratedCooling.Text = Me._calcTubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, lc.CoolRated, False, False)
                    Me._ratedHeating.Text = Me._calcTubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, lc.HeatRated, False, False)
                Else
                    Me._ratedCooling.Text = Me._calcTubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, 0, False, False)
                    Me._ratedHeating.Text = Me._calcTubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, 0, False, False)
                End If

            ElseIf True = _calcTubingSystem.IsIMS Then
                'IMS の場合
                If Not Me._activeSystem.IMSCombination Is Nothing Then
                    Me._ratedCooling.Text = Me._calcTubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, Me._activeSystem.IMSCombination.CoolCapacity, False, False)
                    Me._ratedHeating.Text = Me._calcTubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, Me._activeSystem.IMSCombination.HeatCapacity, False, False)
                Else
                    ' Without an IMS combination, a plain "0" is shown with no unit text, unlike
                    ' the LC case.
                    Me._ratedCooling.Text = "0"          ' Modify 2010/02/17 
                    Me._ratedHeating.Text = "0"         ' Modify 2010/02/17 
                End If

            ElseIf True = _calcTubingSystem.isLargePAC Then
                ' With no large PAC detail, the rated labels keep whatever text they already had.
                If Not _calcTubingSystem.LargePACDetail Is Nothing Then
                    Me._ratedCooling.Text = Me._calcTubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, _calcTubingSystem.LargePACDetail.CoolRated, False, False)
                    Me._ratedHeating.Text = Me._calcTubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, _calcTubingSystem.LargePACDetail.HeatRated, False, False)
                End If

            Else
                ' Rated heating uses the maximum heat capacity when the system is set to
                ' UseHeatMax.
                Me._ratedCooling.Text = Me._calcTubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, fOu.CoolCapacity, False, False)
                Me._ratedHeating.Text = Me._calcTubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, fOu.HeatCapacity(_calcTubingSystem.UseHeatMax), False, False)

            End If

            Me._correctedCooling.Text = Me._calcTubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, calc.ResultOU_Cool.Corrected, False, False)
            Me._correctedHeating.Text = Me._calcTubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, calc.ResultOU_Heat.Corrected, False, False)

            ' The required values are scaled by OperationalLoad as a percentage. For example, a
            ' required 28.0 at an operational load of 80 shows as 22.4.
            Dim reqCooling As Decimal
            Dim reqHeating As Decimal

            ''Mod 2011/11/06
            reqCooling = CDec(calc.ResultOU_Cool.Required * (_calcTubingSystem.OperationalLoad / 100))
            reqHeating = CDec(calc.ResultOU_Heat.Required * (_calcTubingSystem.OperationalLoad / 100))
            ''Mod 2011/11/06

            Me._requiredCooling.Text = Me._calcTubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, reqCooling, False, False)
            Me._requiredHeating.Text = Me._calcTubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, reqHeating, False, False)

            '' ADD 2015/04/30 -S
            If _calcTubingSystem.UnitType = UnitTypeKeys.CoolOnly OrElse _calcTubingSystem.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
                ' Cool-only systems replace all three heating values with _coolOnlyHeatStr,
                ' overwriting the figures computed above.
                _ratedHeating.Text = _coolOnlyHeatStr
                _correctedHeating.Text = _coolOnlyHeatStr
                _requiredHeating.Text = _coolOnlyHeatStr
            End If
            '' ADD 2015/04/30 -E

            _outdoorPicturebox2.Image = CurrentDocument.ImageManager.GetImage(fOu.ImageName)
            ' Zoom scales the image to fit the picture box while keeping its aspect ratio.
            _outdoorPicturebox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
            Me._sammary.Text = getDisplayValue(fOu.ErectricalCaptionOU)
        End If
    End Sub


    ''' <summary>
    ''' Returns an empty string for Nothing. Any other value is returned through an implicit
    ''' conversion to String.
    ''' </summary>
    Private Function getDisplayValue(ByVal value As Object) As String
        Return If(value Is Nothing, String.Empty, value)
    End Function

    ''' <summary>
    ''' Writes the dialog's inputs back to the tubing system that owns the first unit in ouList. An
    ''' empty list makes First throw.
    ''' </summary>
    Public Sub ReflectionInputData(ByRef ouList As List(Of OutdoorUnit))

        Dim mainOu As OutdoorUnit = ouList.First
        Dim tubing As TubingSystem = mainOu.OwnerCollection.TubingSystem
        Dim uiMaster As FixedOutdoorUnit = mainOu.Master
        ' The system's set outdoor unit, when present, takes priority over the main unit's own
        ' master as the baseline for comparison.
        If Not tubing.SetOutdoorUnit Is Nothing Then
            uiMaster = tubing.SetOutdoorUnit
        End If

        Dim masterOU As FixedOutdoorUnit = Nothing
        If Not Me._typeCombobox.SelectedItem Is Nothing Then
            ' Selecting the current master model, when it is not a free combination set unit,
            ' leaves the system's type and model unchanged. Any other selection becomes the new
            ' typical unit, and its TypeEnum becomes the system's unit type.
            If Me._fixedOutdoorUnits.ItemAt(Me._typeCombobox.SelectedIndex).Key = uiMaster.Key AndAlso Me._fixedOutdoorUnits.ItemAt(Me._typeCombobox.SelectedIndex).isFreeCombiSetUnit = False Then
            Else
                masterOU = Me._fixedOutdoorUnits.ItemAt(Me._typeCombobox.SelectedIndex)
                tubing.SetTypicalFixedOutdoorUnit(masterOU)
                Dim mdlName As String = String.Empty

                mdlName = masterOU.ModelName(mainOu.AntiCorrosion)
                mainOu.TemporaryModelName = mdlName

                tubing.UnitType = masterOU.TypeEnum
            End If
        End If

        ' Large PAC dialogs edit the unit group at _largePacPos instead of the system's main
        ' outdoor units.
        Dim ou As OutdoorUnits = tubing.OutdoorUnits
        If Me._isLargePAC Then
            ou = tubing.LargePACUnits(_largePacPos).Units
        End If
        ou.First.DrawingNumber = Me._outdoornameTextbox.Text

        ' The text box and numeric dictionaries are keyed by unit index, and ItemAt maps each
        ' control back to its unit.
        For Each key As Integer In Me._outDoorUnitTexts.Keys
            Dim targetTextbox As TextBox = Me._outDoorUnitTexts(key)
            ou.ItemAt(key).DetailName = targetTextbox.Text
        Next
        For Each key As Integer In Me._outDoorUnitNumericUpDowns.Keys
            Dim targetNumerictext As NumericUpDown = Me._outDoorUnitNumericUpDowns(key)
            ' Elevation is converted from the display unit to the base unit and then rounded to 2
            ' decimals away from zero, so a base value of 3.245 is stored as 3.25.
            ou.ItemAt(key).Elevation = Math.Round(Me._calcTubingSystem.Document.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Length, TextTools.GetNumValue(targetNumerictext, False)), 2, MidpointRounding.AwayFromZero)      ' Modify 2010/03/23
        Next
        ' Slot options are saved for every system kind, before the IMS and large PAC exclusion
        ' below.
        SaveSlotOption(tubing)

        If tubing.IsIMS = False AndAlso _isLargePAC = False Then
            ' 連絡配管自動延長
            tubing.Connection.RefreshOutdoorUnitConnectionTubes()
            ' Refreshing regenerates the connection tubes, so lengths, equivalent coefficients,
            ' bend counts and equivalent lengths are then copied across from the tube with the
            ' same IndexOf in _calcTubingSystem.
            tubing.Connection.RefreshConnections()
            If _calcTubingSystem.OuConnectTubes.Count > 0 Then
                For Each outc As Tube In tubing.OuConnectTubes
                    Dim preOutc As Tube = _calcTubingSystem.OuConnectTubes.ItemAt(outc.IndexOf)
                    outc.Length = preOutc.Length                                         ' 20100113 outc.length = .Length で行が変わると同じ
                    outc.EquivalentCoef = preOutc.EquivalentCoef
                    outc.BendCountNormal = preOutc.BendCountNormal

                    outc.BendCountLong = preOutc.BendCountLong
                    outc.EquivalentLength = preOutc.EquivalentLength
                Next
            End If

            'If 処理する前に Autosize が変わってしまうと、２つ以上の室外機を所有する場合容量不足が発生するため。20120724End
            tubing.AutoSizeCapacityRatio = GetNumValue(_autosizeNumericUpDown, False)
            ' Autosize, voltage option, high heating and free combination settings are written
            ' only for systems that are neither IMS nor large PAC.
            tubing.OutdoorunitAutoSize = Me._autosizeCheckbox.Checked


            tubing.AutosizeOptionKey = Me.GetAutosizeOption()
            tubing.HighHeating = _highHeating.Checked

            'MOD 2021/7/30
            tubing.FreeCombination = Me._freeCombiCheck.Checked

            'NOR-108 Enable if R32JP
            If _isR32JP Then
                'チェックされているラジオボタンに応じて設置条件を設定
                If _installPos0RadioButton.Checked Then
                    ' If no install position button is checked, the unit keeps its previous
                    ' position.
                    ou.First.InstallPosition = OuInstallPositions.Normal
                    'ラジオボタン（半地下）
                ElseIf _installPos1RadioButton.Checked Then
                    ou.First.InstallPosition = OuInstallPositions.SemiBasement
                    'ラジオボタン（密閉された場所）
                ElseIf _installPos2RadioButton.Checked Then
                    ou.First.InstallPosition = OuInstallPositions.ConfinedSpace
                    'ラジオボタン（機械室）
                ElseIf _installPos3RadioButton.Checked Then
                    ou.First.InstallPosition = OuInstallPositions.MachineRoom
                End If
                '設置条件が半地下の場合は空欄に入力（整数）されている値を設定。半地下以外の場合は値を削除
                If ou.First.InstallPosition = OuInstallPositions.SemiBasement Then
                    ' Only the semi-basement position stores an area. Every other position resets
                    ' it to 0.
                    ou.First.InstallArea = Convert.ToInt32(_installAreaNumericUpDown.Value)
                Else
                    ou.First.InstallArea = 0
                End If
            Else
                ' Non-R32JP systems always revert to the normal position with no area.
                ou.First.InstallPosition = OuInstallPositions.Normal
                ou.First.InstallArea = 0
            End If

        End If
    End Sub
End Class
