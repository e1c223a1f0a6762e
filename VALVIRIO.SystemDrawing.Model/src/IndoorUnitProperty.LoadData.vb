' Fills the indoor-unit property dialog from the `_indoorUnit` object and its tubing system, then
' runs the dialog's calculation once all values are in place. `LoadData` is the entry point. It
' refreshes each list before choosing a value from it, restores group and remote-controller state,
' and delegates to `RefreshTubeInfo` for pipe lengths, `SetDxCorrectVisible` for the PMV and DX
' panels, `SetTemperature` for design temperatures, and `BtoDLength` for converting base lengths
' to display units. Two shared flags guard event handlers while controls are written:
' `_dataLoading` and `_txtChangeCancel`. `_txtChangeCancel` is saved on entry and restored on
' exit, so a caller that had already set it keeps it set. `_initialized` is set only when the
' general path of `LoadData` finishes.
Imports C1.Win.C1FlexGrid

Partial Public Class IndoorUnitProperty
    Inherits DialogBaseBase

#Region "初期データ読み込み"

    '''<summary>初期データを読み込みます</summary>
    Private Sub LoadData()
        ' The Japan-custom variant is loaded by a separate routine and returns at once, so none of
        ' the flag handling, `CallCalc` or `_initialized` below runs on that path.
        If _jpCustom Then
            LordData_JPCustom()
            Return
        End If

        ' Keeps the caller's suppression state so it can be restored at the end of the method;
        ' nested calls that already suppress text-change handling stay suppressed afterwards.
        Dim txtCancel As Boolean = _txtChangeCancel
        If Not _txtChangeCancel Then
            _txtChangeCancel = True
        End If
        ' Marks that controls are being written by code. It stays True through the body and is
        ' cleared only just before `CallCalc`.
        _dataLoading = True

        'DX値初期化
        _dxDetailTubeLength = New Dictionary(Of DxInnerMark, Decimal)
        ' The DX detail caches are recreated on every load so tube lengths and kit names from a
        ' previously shown unit cannot carry over.
        _dxDetailKitNames = New List(Of String)

        '設計者情報用初期化
        ResetDesignerValue(Me)

        '部屋リスト
        RefreshRoomCombo()
        ' The unit's room is selected only if it is one of the items just refreshed into the
        ' combo; otherwise the combo falls back to `Item_None`.
        If _indoorUnit.Room IsNot Nothing AndAlso _roomComboBox.Items.Contains(_indoorUnit.Room) Then
            _roomComboBox.SelectedItem = _indoorUnit.Room
        Else
            _roomComboBox.SelectedItem = Item_None
            _roomComboBox.SelectedItem = Item_None
        End If


        ' An early pass over group state that runs before the type and model combos are filled. It
        ' skips RAC, IMS and division `TypeEnum` 4; group state is applied again after the
        ' remote-controller combos exist.
        If Not _utype.RAC AndAlso Not _utype.IMS Then

            'グループ制御
            If _indoorUnit.MasterDivision Is Nothing OrElse _indoorUnit.MasterDivision.TypeEnum <> 4 Then

                'グループ選択
                Select Case _indoorUnit.GroupControl
                    Case GroupControlStats.Individual
                        _ctlIndividualRadioButton.Checked = True
                    Case GroupControlStats.Header
                        _ctlHeaderRadioButton.Checked = True
                    Case GroupControlStats.Follwer
                        _ctlFollowerRadioButton.Checked = True
                End Select
                _groupComboBox.Text = _indoorUnit.GroupName

            End If
        End If
        '名称
        _iuNameTextBox.Text = _indoorUnit.UnitName
        ''機種タイプ
        RefreshTypeCombo()
        ' Detaching the model combo's `SelectedIndexChanged` handler keeps the type selection from
        ' running model-change logic through that combo; it is reattached before the model itself
        ' is selected.
        RemoveHandler _modelComboBox.SelectedIndexChanged, AddressOf _iuModelComboBox_SelectedIndexChanged
        ' The outer test needs an exact key equal to `TypeName`. The loop then picks the first key
        ' that contains the name and whose division `Key` matches the unit's division. If nothing
        ' matches in the loop, the type combo is left as it was.
        If _indoorUnit.MasterDivision IsNot Nothing AndAlso _typeList.ContainsKey(_indoorUnit.MasterDivision.TypeName) Then
            For Each item As KeyValuePair(Of String, FixedIndoorUnitDivision) In _typeList
                If item.Key.Contains((_indoorUnit.MasterDivision.TypeName)) AndAlso item.Value.Key = _indoorUnit.MasterDivision.Key Then
                    _typeComboBox.SelectedItem = item.Key
                    Exit For
                End If
            Next
        Else
            _typeComboBox.SelectedIndex = -1
        End If
        AddHandler _modelComboBox.SelectedIndexChanged, AddressOf _iuModelComboBox_SelectedIndexChanged

        ''型番
        If _indoorUnit.Master(False) IsNot Nothing Then
            ' For VRF and FlexAIR the combo items are the model name followed by the display
            ' cooling capacity in parentheses, so the lookup text is built the same way.
            Dim modelText As String = _indoorUnit.Master(False).ModelName
            If _utype.VRF OrElse _utype.FlexAIR Then
                modelText &= " (" & BtoDCapaText(_indoorUnit.Master(False).CoolCapacity) & ")"
            End If

            If _modelList.ContainsKey(modelText) Then
                ' If the combo already shows this text, assigning `SelectedItem` does not change
                ' the index and no event fires. In that case the model handler is called directly,
                ' so model-dependent setup runs in both cases.
                Dim [cType] As Boolean = (_modelComboBox.SelectedItem = modelText)
                _modelComboBox.SelectedItem = modelText
                If [cType] = True Then
                    _iuModelComboBox_SelectedIndexChanged(_modelComboBox, Nothing)
                End If
            Else
                _modelComboBox.SelectedIndex = -1
            End If
        Else
            _modelComboBox.SelectedIndex = -1
        End If


        '1st集中コン選択
        Refresh1stRemoteCombo()

        ' An empty first-remote combo after refresh falls back to index 0, which assumes the
        ' refreshed list is not empty.
        If String.IsNullOrEmpty(_rmHeaderC1Combo.Text) Then
            _rmHeaderC1Combo.SelectedIndex = 0
        End If

        '2nd集中コン選択
        Refresh2ndRemoteCombo()

        If String.IsNullOrEmpty(_rmFollwerC1Combo.Text) Then
            _rmFollwerC1Combo.SelectedIndex = 0
        End If

        ''グループ制御

        If _utype.RAC OrElse _utype.IMS Then
            '個別グループのみ
            _ctlIndividualRadioButton.Checked = True
            ' RAC and IMS units are fixed to individual control: the radio is ticked and locked,
            ' and the header and follower options are hidden.
            _ctlIndividualRadioButton.Enabled = False
            _ctlHeaderRadioButton.Visible = False
            _ctlFollowerRadioButton.Visible = False
        Else
            'グループ選択
            If _indoorUnit.MasterDivision IsNot Nothing AndAlso _indoorUnit.MasterDivision.TypeEnum = 4 Then
                ' Division `TypeEnum` 4 always shows individual control, whatever `GroupControl`
                ' is stored on the unit.
                _ctlIndividualRadioButton.Checked = True
            Else

                Select Case _indoorUnit.GroupControl
                    Case GroupControlStats.Individual
                        _ctlIndividualRadioButton.Checked = True
                    Case GroupControlStats.Header
                        _ctlHeaderRadioButton.Checked = True
                    Case GroupControlStats.Follwer
                        _ctlFollowerRadioButton.Checked = True
                End Select
            End If
            ' Calls the radio handler directly with no sender, so controls that depend on the
            ' radios are updated once after the radios have been set.
            RadioButton_CheckedChanged(Nothing, Nothing)


            ''グループ
            _disableEventGroupChangeControl = True
            ' `_disableEventGroupChangeControl` brackets these writes so group-change handling is
            ' skipped. A header writes its group name as free text; a follower selects it only if
            ' the name already exists in the list.
            If _indoorUnit.GroupControl = GroupControlStats.Header Then
                _groupComboBox.Text = _indoorUnit.GroupName
            ElseIf _indoorUnit.GroupControl = GroupControlStats.Follwer AndAlso _groupComboBox.Items.Contains(_indoorUnit.GroupName) Then
                _groupComboBox.SelectedItem = _indoorUnit.GroupName
            End If
            _disableEventGroupChangeControl = False

            ' LC systems other than `SplitSingle` cannot be switched to individual control.
            If _utype.LC AndAlso _activeSystem.LcType <> LCType.SplitSingle Then
                _ctlIndividualRadioButton.Enabled = False
            End If
        End If

        ''ファン速度
        RefreshFanCombo()
        ' The stored fan speed is used when the list offers it; otherwise the first entry is used.
        ' An empty list leaves the combo untouched.
        If _fanSpeedComboBox.Items.Count > 0 Then
            If _fanSpeedComboBox.Items.Contains(_indoorUnit.FanSpeed) Then
                _fanSpeedComboBox.SelectedItem = _indoorUnit.FanSpeed
            Else
                _fanSpeedComboBox.SelectedIndex = 0
            End If

            ' For LC units, fan speed can be edited only when the unit is not a follower.
            If _utype.LC Then
                If _indoorUnit.GroupControl = GroupControlStats.Follwer Then
                    SetComboBoxEnabled(_fanSpeedComboBox, False)
                    _fanSpeedButton.Enabled = False
                Else
                    SetComboBoxEnabled(_fanSpeedComboBox, True)
                    _fanSpeedButton.Enabled = True
                End If
            End If

        End If

        ' Controllers are read by position. For `GroupControl` 0 or 1, entry 0 goes to the first
        ' combo and entry 1 to the second; for a follower, entry 0 goes to the second combo.
        ' Controllers missing from the matching list are ignored.
        If _indoorUnit.RemoteControllers.Count > 0 Then
            Select Case _indoorUnit.GroupControl
                Case 0, 1   '親、個別
                    If _1stRmList.ContainsValue(_indoorUnit.RemoteControllers(0)) Then
                        _rmHeaderC1Combo.Text = _indoorUnit.RemoteControllers(0).ModelNumber
                        'DX連動ING
                        If _indoorUnit.Master(False) IsNot Nothing Then
                            ' Reference comparison: when the first controller is the one bundled
                            ' with the model, the combo is locked for DX-kit units and left
                            ' editable otherwise.
                            If _indoorUnit.RemoteControllers(0) Is _indoorUnit.Master(False).IncludeRemoteController Then
                                SetC1ComboEnabled(_rmHeaderC1Combo, Not _indoorUnit.IsDxKit)
                            Else
                                SetC1ComboEnabled(_rmHeaderC1Combo, True)
                            End If
                        End If
                        _ctlHeaderRemoteComboBox_SelectedIndexChanged(Nothing, Nothing)
                    End If
                    If _indoorUnit.RemoteControllers.Count > 1 Then
                        If _2ndRmList.ContainsValue(_indoorUnit.RemoteControllers(1)) Then
                            _rmFollwerC1Combo.Text = _indoorUnit.RemoteControllers(1).ModelNumber
                            RefreshWirelessRC(GetSelect2ndRm(), True)
                        End If
                    End If
                    ' `isDefaultRemoteFirst` is cleared only for `GroupControl` 0 and 1 when
                    ' controllers exist.
                    isDefaultRemoteFirst = False
                Case GroupControlStats.Follwer  '子機
                    If _2ndRmList.ContainsValue(_indoorUnit.RemoteControllers(0)) Then
                        _rmFollwerC1Combo.Text = _indoorUnit.RemoteControllers(0).ModelNumber
                        RefreshWirelessRC(GetSelect2ndRm(), True)
                    End If
            End Select
        End If

        ' If no second controller is chosen, the unit is not individual, and its group exists in
        ' the document, a group member with a second remote is sought: first among indoor units,
        ' then among `ObjectTypeKeys.全熱交換ユニット`. Its controller is copied, the combo is locked, and
        ' `_useGroupRm2nd` is set.
        If _rmFollwerC1Combo.Text = Item_None AndAlso _indoorUnit.GroupControl <> 0 AndAlso CurrentDocument.IndoorUnitGroups.ContaintsName(_indoorUnit.GroupName) Then
            Dim m As Object = CurrentDocument.IndoorUnitGroups.GetHas2ndRemoteUnit(_indoorUnit.GroupName, ObjectTypeKeys.室内機, -1)
            If m Is Nothing Then
                m = CurrentDocument.IndoorUnitGroups.GetHas2ndRemoteUnit(_indoorUnit.GroupName, ObjectTypeKeys.全熱交換ユニット, -1)
            End If
            If m IsNot Nothing Then
                ' The found member is tried as `IndoorUnit`, then `FlexAirUnit`, then
                ' `Ventilator`, and it contributes only if it is a follower. `FlexAirUnit` is read
                ' through `GroupState` and `Remocon2nd`; the others through
                ' `RemoteControllers(0)`.
                Dim o As IndoorUnit = TryCast(m, IndoorUnit)
                Dim p As IndoorUnit.FlexAirUnit = TryCast(m, IndoorUnit.FlexAirUnit)
                If o IsNot Nothing AndAlso o.GroupControl = GroupControlStats.Follwer Then
                    _rmFollwerC1Combo.Text = o.RemoteControllers(0).ModelNumber
                    SetC1ComboEnabled(_rmFollwerC1Combo, False)
                    _useGroupRm2nd = True
                ElseIf p IsNot Nothing Then
                    If p.GroupState = GroupControlStats.Follwer AndAlso p.Remocon2nd IsNot Nothing Then
                        _rmFollwerC1Combo.Text = p.Remocon2nd.ModelNumber
                        SetC1ComboEnabled(_rmFollwerC1Combo, False)
                        _useGroupRm2nd = True
                    End If
                Else
                    Dim s As Ventilator = TryCast(m, Ventilator)
                    If s IsNot Nothing AndAlso s.GroupControl = GroupControlStats.Follwer Then
                        _rmFollwerC1Combo.Text = s.RemoteControllers(0).ModelNumber
                        SetC1ComboEnabled(_rmFollwerC1Combo, False)
                        _useGroupRm2nd = True
                    End If
                End If
            End If
        End If

        '24時間スケジュール選択
        If _indoorUnit.ScheduleTimer IsNot Nothing Then
            ' The checkbox is ticked whenever a timer is set, even when the timer is not in
            ' `_timerList` and the combo stays unselected.
            _scheduleCheckBox.Checked = True '2010'09'17追加　IndoorUnit.htmlの０２４－８を参照
            If _timerList.ContainsValue(_indoorUnit.ScheduleTimer) Then
                _scheduleComboBox.SelectedItem = _indoorUnit.ScheduleTimer.ModelNumber
            End If
        End If
        ''配管長
        RefreshTubeInfo(_tempTube)

        ''配管長の拘束－DEP-2020-0060
        _pipeLengthGroupBox.Enabled = CurrentDocument.IsPipingRuleChecked

        'メイン表示以外は全てVRFと思われる
        _dataLoading = True
        ' The PMV kit panel is relevant only to VRF; other types hide it and skip the DX panel
        ' setup.
        If Not _utype.VRF Then
            _pmvKitGroupBox.Visible = False
        Else
            Dim sModel As FixedIndoorUnit = GetSelectModel()
            If sModel IsNot Nothing Then

                '接続可否チェック
                If _tubingSystemCopy IsNot Nothing Then
                    ' The model overrides the stored PMV state: a mandatory PMV forces it on, a
                    ' model that cannot connect PMV forces it off, and otherwise the unit's value
                    ' stands. No tubing-system copy means no override.
                    If sModel.ConnectablePMV(_tubingSystemCopy.SystemDivision) Then
                        If sModel.MandatoryPMV Then
                            _indoorUnit.PMVConnect = True
                        End If
                    Else
                        _indoorUnit.PMVConnect = False
                    End If
                End If


                If _indoorUnit.PMVConnect Then
                    _pmvKitConnectCheckBox.Checked = True
                    ' PMV elevation and PMV-to-unit length are stored in base units and shown
                    ' after `BtoDLength` conversion.
                    TextTools.SetNumValue(_pmvKitElevationNumericUpDown, BtoDLength(_indoorUnit.PMVElevation))
                    SetPMVElevationLabel()
                    TextTools.SetNumValue(_pmvKitPipeNumericUpDown, BtoDLength(_indoorUnit.PMVtoIULength))

                Else
                    ' Without a PMV connection, every PMV input and its labels are disabled, and
                    ' their values are not loaded.
                    _pmvElevationLabel1.Enabled = False
                    _pmvElevationLabel2.Enabled = False
                    _lengthLabel3.Enabled = False
                    _pmvKitElevationNumericUpDown.Enabled = False
                    _pmvLengthLabel1.Enabled = False
                    _pmvLengthLabel2.Enabled = False
                    _lengthLabel4.Enabled = False
                    _pmvKitPipeNumericUpDown.Enabled = False
                End If
            End If

            'DX設定
            SetDxCorrectVisible()

        End If

        ' The DX correction checkboxes are loaded for every unit type, even when their group is
        ' hidden.
        _dxCorrectCoolCheck.Checked = _indoorUnit.DxCorrect_Cool
        _dxCorrectHeatCheck.Checked = _indoorUnit.DxCorrect_Heat

        ''必要能力
        _requiredCoolingNumericUpDown.Value = BtoDCapa(_indoorUnit.RequiredCooling)
        ' Required capacities are converted from base units with `BtoDCapa` before they are
        ' written to the inputs.
        _requiredSebsibleNumericUpDown.Value = BtoDCapa(_indoorUnit.RequiredSensible)
        _requiredHeatingNumericUpDown.Value = BtoDCapa(_indoorUnit.RequiredHeating)

        ''自動容量選定除外
        If _isAutoSizing Then
            ' In auto-sizing mode, the model combo is enabled only for a unit excluded from auto
            ' sizing. Such a unit also turns auto sizing off for the rest of this dialog session.
            _excludeAutoSizeCheckBox.Checked = _indoorUnit.ExclideAutoSize
            SetComboBoxEnabled(_modelComboBox, _indoorUnit.ExclideAutoSize)
            If _indoorUnit.ExclideAutoSize Then
                _isAutoSizing = False
            End If
        End If

        ''2014'10'23 DX室内機の場合は選択された室内機の種類で初期化されるので参照を向ける。
        SetTemperature(False)

        ''設置高さ（P.I.）
        If _indoorUnit.IsAutomaticElevation Then
            ' Automatic elevation takes the floor's elevation when the system uses a building
            ' floor structure that contains the unit's floor. Otherwise a nonzero stored elevation
            ' turns automatic mode off, while 0 keeps it on; either way the stored value is shown.
            If _activeSystem IsNot Nothing AndAlso _activeSystem.FloorStructure = FloorStructureKey.Building AndAlso _
                _activeSystem.Floors.Any AndAlso _activeSystem.Floors.Contains(_indoorUnit.FloorKey) Then
                TextTools.SetNumValue(_elevationNumericUpDown, BtoDLength(_activeSystem.Floors(_indoorUnit.FloorKey).Elevation))
            Else
                If _indoorUnit.Elevation <> 0 Then
                    _indoorUnit.IsAutomaticElevation = False
                End If
                TextTools.SetNumValue(_elevationNumericUpDown, BtoDLength(_indoorUnit.Elevation))
            End If
        Else
            TextTools.SetNumValue(_elevationNumericUpDown, BtoDLength(_indoorUnit.Elevation))
        End If

        '加湿器パネルの再描画
        RefreshAccGrid()

        '天井据付パネル型式
        If _indoorUnit.CeilingPanel IsNot Nothing Then
            ' The panel is selected only if it is in `_panelList`. `PanelSelect` is run in every
            ' case so panel-dependent state matches the combo.
            If _panelList.ContainsValue(_indoorUnit.CeilingPanel) Then
                _panelComboBox.SelectedItem = _indoorUnit.CeilingPanel.ModelNumber
            End If
        End If
        PanelSelect(_panelComboBox, Nothing)
        '' Flex air スタンド以外の場合
        If Not SelectedFlexairStand() Then
            '集中コンのCombob設定を保持する
            If _rmHeaderC1Combo.SelectedIndex < 0 Then
                ' Both remote combos are forced to a valid index before their text is compared
                ' below.
                _rmHeaderC1Combo.SelectedIndex = 0
            End If
            If _rmFollwerC1Combo.SelectedIndex < 0 Then
                _rmFollwerC1Combo.SelectedIndex = 0
            End If
            ' `flg` decides whether the second-remote combo is editable. It is True only when a
            ' real first controller is chosen and either no second one is set, or the unit has
            ' enough controllers for its role: header ≥2, follower ≥1, `GroupControl` 0 ≥2. For
            ' example, a header with one controller and a second model shown stays locked. This
            ' overrides the group lock set earlier.
            Dim flg As Boolean = False
            If _rmHeaderC1Combo.Text <> "" AndAlso _rmHeaderC1Combo.Text <> Item_None Then
                If _rmFollwerC1Combo.Text = Item_None Then
                    flg = True
                Else
                    If _indoorUnit.GroupControl = GroupControlStats.Header Then
                        If _indoorUnit.RemoteControllers.Count >= 2 Then
                            flg = True
                        End If
                    ElseIf _indoorUnit.GroupControl = GroupControlStats.Follwer Then
                        If _indoorUnit.RemoteControllers.Count >= 1 Then
                            flg = True
                        End If
                    ElseIf _indoorUnit.GroupControl = 0 Then
                        If _indoorUnit.RemoteControllers.Count >= 2 Then
                            flg = True
                        End If
                    End If
                End If
            End If
            'DEP-2020-0674
            SetC1ComboEnabled(_rmFollwerC1Combo, flg)
        End If

        ''傾き
        _rotationUpDown.Value = _indoorUnit.RotateAngle * -1

        '補正係数－利用者向け補正係数
        _sensMarginNum.Value = _indoorUnit.SensibleMargin
        ' User-facing margins are copied as stored, with no unit conversion.
        _coolMarginNum.Value = _indoorUnit.CoolingCapasityMargin

        ' Loading ends before `CallCalc` and `doubleIRCheck`, so the final values are written
        ' before they run.
        _dataLoading = False

        CallCalc()

        doubleIRCheck()

        ' Restores the suppression flag saved at the start instead of blindly clearing it.
        _txtChangeCancel = txtCancel

        ' Set only here, at the end of the general path; the Japan-custom branch returns before
        ' this point.
        _initialized = True
    End Sub

    ''' <summary>DX社仕様室内機の寒冷地仕様の設定ができるかどうか</summary>
    Private Sub SetDxCorrectVisible()

        ' During load the DX group is placed so its bottom lines up with the PMV group's bottom.
        ' For example, a PMV bottom of 300 and a DX height of 80 give a top of 220, so the two
        ' share one spot.
        If _dataLoading Then
            _dxCorrectGroup.Top = _pmvKitGroupBox.Bottom - _dxCorrectGroup.Height
        End If

        ' Visibility changes only for VRF in a DX-selectable, non-Europe region; otherwise both
        ' groups keep their current state. A DX-kit model swaps the PMV group for the DX group,
        ' which simple mode hides as well.
        If SelectableDxRegion() AndAlso GetBuildRegionKey() <> FirstRegionKeys.Europe AndAlso _utype.VRF Then

            Dim sModel As FixedIndoorUnit = GetSelectModel()

            If sModel IsNot Nothing AndAlso sModel.IsDxKit Then
                _pmvKitGroupBox.Visible = False
                If RootConstants.IsSimpleMode Then
                    _dxCorrectGroup.Visible = False
                Else
                    _dxCorrectGroup.Visible = True
                End If

            Else

                _pmvKitGroupBox.Visible = True
                _dxCorrectGroup.Visible = False

            End If
        End If

    End Sub

    ''' <summary>温度を設定する（Temperature）</summary>
    Private Sub SetTemperature(Optional typeChange As Boolean = False)
        ' `_dataLoading` is forced on. Only the type-change path clears it again; the load path
        ' leaves it for `LoadData` to clear.
        If Not _dataLoading Then
            _dataLoading = True
        End If
        ' On a type change, for the listed system categories, the temperature inputs switch
        ' between fresh-air conditions and indoor design conditions.
        If typeChange Then
            If _tubingSystemCopy IsNot Nothing AndAlso _tubingSystemCopy.SystemDivision IsNot Nothing Then
                Select Case _tubingSystemCopy.SystemDivision.SystemCategoryKey
                    Case SystemTypeKeys.SHRM_Advance_3pipe, SystemTypeKeys.SHRM_Advance_2pipe, _
                         SystemTypeKeys.SMMS_Infinity_SystemCategory, SystemTypeKeys.XCT_CoolingOnly, SystemTypeKeys.XCT_HeatPump, _
                         SystemTypeKeys.SMMS_u_SystemCategory, SystemTypeKeys.SMMS_u_Classic_SystemCategory, SystemTypeKeys.SHRM_u
                        Dim ftyp As FixedIndoorUnitDivision = GetSelectType()
                        Dim fac As FixedIndoorUnit = GetSelectModel()
                        Dim troom As Room = GetSelectRoom()
                        Dim typeDX As Boolean = False
                        ' The DX special action is checked only for the Japanese region, where
                        ' `SpecialActionKey` 2 counts as fresh air.
                        If fac IsNot Nothing AndAlso GetBuildRegionKey() = FirstRegionKeys.Japanese Then
                            typeDX = (fac.SpecialActionKey = 2)
                        End If

                        ' Division `TypeEnum` 11 or a DX model means fresh air. Values are
                        ' rewritten only when `_isfreshAir` flips, so repeated calls with the same
                        ' kind keep the user's edits. Room values take precedence over the tubing
                        ' system's.
                        If ftyp.TypeEnum = 11 OrElse typeDX Then
                            If Not _isfreshAir Then
                                _isfreshAir = True
                                If troom Is Nothing Then
                                    _dbCoolingUpDown.Value = BtoDTemp(_tubingSystemCopy.FreshAirCondition.DB.Cooling)
                                    _wbCoolingUpDown.Value = BtoDTemp(_tubingSystemCopy.FreshAirCondition.WB.Cooling)
                                    _rhCoolingUpDown.Value = _tubingSystemCopy.FreshAirCondition.RH.Cooling
                                    _dbHeatingUpDown.Value = BtoDTemp(_tubingSystemCopy.FreshAirCondition.DB.Heating)
                                Else
                                    _dbCoolingUpDown.Value = BtoDTemp(troom.AFACDB)
                                    _wbCoolingUpDown.Value = BtoDTemp(troom.AFACWB)
                                    _rhCoolingUpDown.Value = troom.AFARH
                                    _dbHeatingUpDown.Value = BtoDTemp(troom.AFAHDB)
                                End If
                            End If
                        Else
                            If _isfreshAir Then
                                _isfreshAir = False
                                If troom Is Nothing Then
                                    _dbCoolingUpDown.Value = BtoDTemp(_tubingSystemCopy.InnerDesignCondition.DB.Cooling)
                                    _wbCoolingUpDown.Value = BtoDTemp(_tubingSystemCopy.InnerDesignCondition.WB.Cooling)
                                    _rhCoolingUpDown.Value = _tubingSystemCopy.InnerDesignCondition.RH.Cooling
                                    _dbHeatingUpDown.Value = BtoDTemp(_tubingSystemCopy.InnerDesignCondition.DB.Heating)
                                Else
                                    _dbCoolingUpDown.Value = BtoDTemp(troom.CoolDB)
                                    _wbCoolingUpDown.Value = BtoDTemp(troom.CoolWB)
                                    _rhCoolingUpDown.Value = troom.CoolRH
                                    _dbHeatingUpDown.Value = BtoDTemp(troom.HeatDB)
                                End If
                            End If
                        End If
                End Select
                '_isfreshAirがTrueか否かがどうも上手く初期化出来ていない為、ここで仕切り直す(10/06/16現在)
            End If

            _dataLoading = False
        Else
            ' On load, the unit's own stored temperatures are shown only when it has no room; with
            ' a room, the inputs are not written here.
            If _indoorUnit.Room Is Nothing Then
                _wbCoolingUpDown.Value = BtoDTemp(_indoorUnit.Temperature.WB.Cooling)
                _dbHeatingUpDown.Value = BtoDTemp(_indoorUnit.Temperature.DB.Heating)
                _dbCoolingUpDown.Value = BtoDTemp(_indoorUnit.Temperature.DB.Cooling)
                _rhCoolingUpDown.Value = _indoorUnit.Temperature.RH.Cooling
            End If
        End If

        ' Fresh-air mode shows its label and uses whole numbers; otherwise all four inputs use one
        ' decimal place.
        If _isfreshAir Then
            _allFreshAirLabel.Visible = True
            _dbCoolingUpDown.DecimalPlaces = 0
            _wbCoolingUpDown.DecimalPlaces = 0
            _rhCoolingUpDown.DecimalPlaces = 0
            _dbHeatingUpDown.DecimalPlaces = 0
        Else
            _allFreshAirLabel.Visible = False
            _dbCoolingUpDown.DecimalPlaces = 1
            _wbCoolingUpDown.DecimalPlaces = 1
            _rhCoolingUpDown.DecimalPlaces = 1
            _dbHeatingUpDown.DecimalPlaces = 1
        End If

        'LC温度無効
        If _utype.LC OrElse _utype.RAC OrElse _utype.IMS OrElse _templessDDC Then
            ' These four inputs are disabled for LC, RAC, IMS or temperature-less DDC, and nothing
            ' here enables them again.
            _dbCoolingUpDown.Enabled = False
            _wbCoolingUpDown.Enabled = False
            _rhCoolingUpDown.Enabled = False
            _dbHeatingUpDown.Enabled = False
        End If
    End Sub

    ''' <summary>配管長／等価長／等価長計算方法を更新します。</summary>
    ''' <param name="tb">対象の配管</param>
    Private Sub RefreshTubeInfo(ByVal tb As Tube)

        ' Same save-and-restore of `_txtChangeCancel` as in `LoadData`, so it can be called during
        ' load or on its own.
        Dim txtCancel As Boolean = _txtChangeCancel
        If Not _txtChangeCancel Then
            _txtChangeCancel = True
        End If

        ' In designer mode, a given tube supplies the values and locks the group, while no tube
        ' means values come from the `ForDesign` fields stored on the unit.
        If _isDesign Then
            '設計者情報の場合

            If Not tb Is Nothing Then
                ' 新規データ作成の際はTubeの値を使用する。

                Call TextTools.SetNumValue(_pipeLengthNumUpDown, BtoDLength(tb.Length))
                Call TextTools.SetNumValue(_equivalentLengthUpDown, BtoDLength(tb.EquivalentLength))
                ' The PMV pipe maximum is capped at the main pipe length, so the PMV-to-unit
                ' length cannot exceed it.
                _pmvKitPipeNumericUpDown.Maximum = TextTools.GetNumValue(_pipeLengthNumUpDown, True)

                Call TextTools.SetNumValue(_equivalentRatioUpDown, tb.EquivalentCoef)
                Call TextTools.SetNumValue(_bendCountNormalUpDown, tb.BendCountNormal)
                Call TextTools.SetNumValue(_bendCountLongUpDown, tb.BendCountLong)

                _pipeLengthGroupBox.Enabled = False
            Else
                '既存データを取得した時は、IndoorUnit本体のForDesign〇〇に設定してある値を使用する。
                Call TextTools.SetNumValue(_pipeLengthNumUpDown, BtoDLength(_indoorUnit.ForDesignPipeLength))
                Call TextTools.SetNumValue(_equivalentLengthUpDown, BtoDLength(_indoorUnit.ForDesignEquivalentLength))
                ' The maximum is assigned from the box's text and depends on implicit conversion
                ' of that text to `Decimal`.
                _pmvKitPipeNumericUpDown.Maximum = _pipeLengthNumUpDown.Text

                Call TextTools.SetNumValue(_equivalentRatioUpDown, _indoorUnit.ForDesignEquivalentRatio)
                Call TextTools.SetNumValue(_bendCountNormalUpDown, _indoorUnit.ForDesignBendCount)
                Call TextTools.SetNumValue(_bendCountLongUpDown, _indoorUnit.ForDesignLongBendCount)

                ' Display states: a zero ratio gets `(False, True, False)`. If both bend counts
                ' are zero, they get the same state and the equivalent length gets `(False, False,
                ' False)`. Otherwise each nonzero bend count gets `(False, False, False)` and the
                ' equivalent length gets `(True, False, False)`.
                If TextTools.GetNumValue(_equivalentRatioUpDown, True) = 0.0 Then
                    Call setNumericDisplay(_equivalentRatioUpDown, False, True, False)
                    If TextTools.GetNumValue(_bendCountNormalUpDown, True) = 0.0 AndAlso TextTools.GetNumValue(_bendCountLongUpDown, True) = 0.0 Then
                        Call setNumericDisplay(_bendCountNormalUpDown, False, True, False)
                        Call setNumericDisplay(_bendCountLongUpDown, False, True, False)
                        Call setNumericDisplay(_equivalentLengthUpDown, False, False, False)
                    Else
                        If TextTools.GetNumValue(_bendCountNormalUpDown, True) = 0.0 Then
                            Call setNumericDisplay(_bendCountNormalUpDown, False, True, False)
                        Else
                            Call setNumericDisplay(_bendCountNormalUpDown, False, False, False)
                        End If

                        If TextTools.GetNumValue(_bendCountLongUpDown, True) = 0.0 Then
                            Call setNumericDisplay(_bendCountLongUpDown, False, True, False)
                        Else
                            Call setNumericDisplay(_bendCountLongUpDown, False, False, False)
                        End If

                        Call setNumericDisplay(_equivalentLengthUpDown, True, False, False)
                    End If
                Else
                    ' A nonzero ratio equal to `_autoChk` gets `(True, False, True)`; any other
                    ' nonzero ratio gets `(False, False, False)`. In both cases the bend counts
                    ' get `(False, True, False)`.
                    If _indoorUnit.ForDesignEquivalentRatio = _autoChk Then
                        Call setNumericDisplay(_equivalentRatioUpDown, True, False, True)
                    Else
                        Call setNumericDisplay(_equivalentRatioUpDown, False, False, False)
                    End If

                    Call setNumericDisplay(_bendCountNormalUpDown, False, True, False)
                    Call setNumericDisplay(_bendCountLongUpDown, False, True, False)
                    Call setNumericDisplay(_equivalentLengthUpDown, True, False, False)

                End If
            End If
        Else
            '一般ユーザー向け

            If tb Is Nothing OrElse Not _isEnabled Then
                '接続線なし（スペース）の場合

                For Each c As Control In _pipeLengthGroupBox.Controls
                    ' No tube, or a disabled state: every numeric input in the pipe group is
                    ' blanked and set to 0, the group is disabled, and the PMV pipe maximum drops
                    ' to 0.
                    If TypeOf c Is NumericUpDown Then
                        c.Text = ""
                        CType(c, NumericUpDown).Value = 0
                    End If
                Next

                setNumericDisplay(_equivalentRatioUpDown, True, True, False)
                _pipeLengthGroupBox.Enabled = False
                _pmvKitPipeNumericUpDown.Maximum = 0

            Else

                ' The general-user path applies the same display rules as the designer path, but
                ' always reads from the tube.
                Call TextTools.SetNumValue(_pipeLengthNumUpDown, BtoDLength(tb.Length))
                Call TextTools.SetNumValue(_equivalentLengthUpDown, BtoDLength(tb.EquivalentLength))
                _pmvKitPipeNumericUpDown.Maximum = TextTools.GetNumValue(_pipeLengthNumUpDown, True)

                Call TextTools.SetNumValue(_equivalentRatioUpDown, tb.EquivalentCoef)
                Call TextTools.SetNumValue(_bendCountNormalUpDown, tb.BendCountNormal)
                Call TextTools.SetNumValue(_bendCountLongUpDown, tb.BendCountLong)

                If TextTools.GetNumValue(_equivalentRatioUpDown, True) = 0.0 Then
                    Call setNumericDisplay(_equivalentRatioUpDown, False, True, False)
                    If TextTools.GetNumValue(_bendCountNormalUpDown, True) = 0.0 AndAlso TextTools.GetNumValue(_bendCountLongUpDown, True) = 0.0 Then
                        Call setNumericDisplay(_bendCountNormalUpDown, False, True, False)
                        Call setNumericDisplay(_bendCountLongUpDown, False, True, False)
                        Call setNumericDisplay(_equivalentLengthUpDown, False, False, False)
                    Else
                        If TextTools.GetNumValue(_bendCountNormalUpDown, True) = 0.0 Then
                            Call setNumericDisplay(_bendCountNormalUpDown, False, True, False)
                        Else
                            Call setNumericDisplay(_bendCountNormalUpDown, False, False, False)
                        End If

                        If TextTools.GetNumValue(_bendCountLongUpDown, True) = 0.0 Then
                            Call setNumericDisplay(_bendCountLongUpDown, False, True, False)
                        Else
                            Call setNumericDisplay(_bendCountLongUpDown, False, False, False)
                        End If

                        Call setNumericDisplay(_equivalentLengthUpDown, True, False, False)
                    End If
                Else
                    If tb.EquivalentCoef = _autoChk Then
                        Call setNumericDisplay(_equivalentRatioUpDown, True, False, True)
                    Else
                        Call setNumericDisplay(_equivalentRatioUpDown, False, False, False)
                    End If

                    Call setNumericDisplay(_bendCountNormalUpDown, False, True, False)
                    Call setNumericDisplay(_bendCountLongUpDown, False, True, False)
                    Call setNumericDisplay(_equivalentLengthUpDown, True, False, False)

                End If
            End If
        End If

        ' Puts back the suppression state captured at entry.
        _txtChangeCancel = txtCancel

    End Sub

    ''' <summary>
    ''' 基本単位系(MKSK)から表示単位系への単位変換を行います。
    ''' </summary>
    ''' <param name="value">対象の長さの値(Decimal)</param>
    ''' <returns>表示単位系で表された値(Decimal)を返却します。</returns>
    Private Function BtoDLength(ByVal value As Decimal) As Decimal

        ' The dialog's own unit set is preferred, with the calculation tubing system's document
        ' settings as fallback. The result is rounded to two places away from zero, so 12.345
        ' becomes 12.35. With neither source, `Nothing` converts to a `Decimal` of 0.
        If _unitSet IsNot Nothing Then
            Return CType(Math.Round(_unitSet.BaseUnitToUnit(PhysicalUnitType.Length, value), 2, MidpointRounding.AwayFromZero), Decimal)
        Else
            If _calcTubingSystem IsNot Nothing AndAlso _calcTubingSystem.Document IsNot Nothing Then
                Return CType(Math.Round(_calcTubingSystem.Document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Length, value), 2, MidpointRounding.AwayFromZero), Decimal)
            End If
        End If
        Return Nothing

    End Function

#End Region

End Class
