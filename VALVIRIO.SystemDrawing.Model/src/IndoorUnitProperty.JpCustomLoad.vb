' Fills the indoor-unit property dialog for the Jp custom configuration from the unit being
' edited, its active system and the current document. LordData_JPCustom first shows system-level
' data such as rated capacities. It then loads room, group role, type, model, fan speed,
' controllers, schedule timer, required capacities, elevation, panel and rotation, rebuilding each
' list before selecting the unit's current value in it. Controllers are resolved by group role:
' individual and header units use their own, a header may borrow a second controller from another
' group member, and a follower shows its header's first controller. What is resolved is recorded
' in _loadingState and imported into _changingState at the end, while _txtChangeCancel and
' _jpCustomLoading mark the load as in progress.
Partial Public Class IndoorUnitProperty
    Inherits DialogBaseBase

#Region "Jpカスタム----"


#Region "Remoconの制約"

#Region "コントローラ所有者"

#End Region


    ''' <summary>
    ''' Loads every control from _indoorUnit in a fixed order and ends by running the calculation
    ''' and the follow-up checks on the filled controls; callers get _txtChangeCancel back as it
    ''' was, and _jpCustomLoading and _dataLoading both False.
    ''' </summary>
    Private Sub LordData_JPCustom()
        'Jpカスタムデータの読み込み

        ResetDesignerValue(Me)

        ' Both state snapshots start fresh on every load, so nothing resolved by a previous load
        ' survives into this one.
        _loadingState = New unitStates
        _changingState = New unitStates

        'システム条件の取得
        Dim syscon As FixedLCDetail_JP = _activeSystem.LCDetailsJP

        ' Remote-controller, panel, wireless and rated-capacity settings are only taken when the
        ' system has Jp detail data; otherwise the related fields keep whatever value they already
        ' had.
        If _activeSystem IsNot Nothing AndAlso syscon IsNot Nothing Then
            _useWireless = _activeSystem.LC_UseWireless
            _setWiredRmc = syscon.GetRMCWired
            _setWirelessReciver = syscon.GetRMCWlessRecv
            _setWirelessSender = syscon.GetRMCWlessSend
            If FixedDatas.IndoorUnit_Options.Contains(syscon.PanelKey) Then
                _setCeilingPanel = FixedDatas.IndoorUnit_Options(syscon.PanelKey)
            End If

            ' Marks the wireless-wall case: wireless is in use, a sender exists whose ExceptKey is
            ' anything but 2, and no receiver is set.
            If _useWireless AndAlso _setWirelessSender IsNot Nothing AndAlso _setWirelessSender.ExceptKey <> 2 _
                AndAlso _setWirelessReciver Is Nothing Then
                _isWirelessWall = True
            End If

            '容量コードラベル表示の変更
            Dim outdoor As FixedOutdoorUnit = _activeSystem.GetSystemOuMaster
            If outdoor IsNot Nothing Then
                _capacityCodeLabel.Text = outdoor.CapacityinHP
            End If
            ' Rated capacities pass through BtoDCapa and are formatted with _strFormat.
            _ratedCoolingLabel.Text = BtoDCapa(syscon.CoolRated).ToString(_strFormat)
            _ratedSensibleLabel.Text = BtoDCapa(syscon.SensibleRated).ToString(_strFormat)
            _ratedHeatingLabel.Text = BtoDCapa(syscon.HeatRated).ToString(_strFormat)
        End If

        ' Keeps the caller's _txtChangeCancel, holds it at True for the rest of the load and puts
        ' the saved value back just before the method returns.
        Dim firstLoad As Boolean = _txtChangeCancel
        If Not _txtChangeCancel Then _txtChangeCancel = True

        ' Raised for the whole load and lowered only at the very end, so anything that checks it
        ' can tell loading from user edits.
        _jpCustomLoading = True

        '部屋コンボリストの作成
        RefreshRoomCombo()
        ' A room not present in the rebuilt combo (or no room at all) falls back to Item_None
        ' instead of leaving a stale selection.
        If _indoorUnit.Room IsNot Nothing AndAlso _roomComboBox.Items.Contains(_indoorUnit.Room) Then
            _roomComboBox.SelectedItem = _indoorUnit.Room
        Else
            _roomComboBox.SelectedItem = Item_None
            _roomComboBox.SelectedItem = Item_None
        End If

        ' The loaded group role and name are kept as the baseline that _changingState is later
        ' seeded from.
        _loadingState.GroupCtrl = _indoorUnit.GroupControl
        _loadingState.GroupName = _indoorUnit.GroupName

        ' A header shows its group name as plain text, while a follower needs the group combo
        ' rebuilt first so that its group name can be selected as a list item.
        Select Case _indoorUnit.GroupControl
            Case GlobalModule.GroupControlStats.Individual
                _ctlIndividualRadioButton.Checked = True
            Case GroupControlStats.Header
                _ctlHeaderRadioButton.Checked = True

                _groupComboBox.Text = _indoorUnit.GroupName

            Case GroupControlStats.Follwer
                _ctlFollowerRadioButton.Checked = True
                'グループコンボの作成
                RefreshGroupCombo()
                _groupComboBox.SelectedItem = _indoorUnit.GroupName
        End Select

        ' The group combo and info button are only shown for header and follower units.
        _groupComboBox.Visible = _indoorUnit.GroupControl <> GlobalModule.GroupControlStats.Individual
        _groupInfoButton.Visible = _indoorUnit.GroupControl <> GlobalModule.GroupControlStats.Individual

        '単項ならば個別設定は出来ない
        If _activeSystem.LCDetailsJP.SplitType <> LCType.SplitSingle Then
            ' The individual option is disabled whenever the split type is anything other than
            ' SplitSingle.
            _ctlIndividualRadioButton.Enabled = False
        End If

        '室内ユニット名の反映
        _iuNameTextBox.Text = _indoorUnit.UnitName

        'タイプコンボリストの作成
        RefreshTypeCombo()

        ' The type is selected only when the unit has a master division whose type name is in the
        ' rebuilt list; otherwise the combo is left with no selection.
        If _indoorUnit.MasterDivision IsNot Nothing AndAlso _typeList.ContainsKey(_indoorUnit.MasterDivision.TypeName) Then
            _typeComboBox.SelectedItem = _indoorUnit.MasterDivision.TypeName
        Else
            _typeComboBox.SelectedIndex = -1
        End If

        'モデルコンボリストの作成
        RefreshModelCombo()
        ' Master(False) is read for the model name and the image; with no master, or a model not
        ' in _modelList, the model combo is cleared.
        If _indoorUnit.Master(False) IsNot Nothing Then
            Dim modelname As String = _indoorUnit.Master(False).ModelName
            If _modelList.ContainsKey(modelname) Then
                _modelComboBox.SelectedItem = modelname
            Else
                _modelComboBox.SelectedIndex = -1
            End If
        Else
            _modelComboBox.SelectedIndex = -1
        End If
        If _indoorUnit.Master(False) IsNot Nothing Then
            _indoorUnitImagePictureBox.BackgroundImage = CurrentDocument.ImageManager.GetImage(_indoorUnit.Master(False).ImageName)
        End If

        'ファンコンボリストの作成
        RefreshFanCombo()
        ' Fan speed falls back to the first entry when the stored speed is not offered; with an
        ' empty list neither the selection nor the enabled state is touched.
        If _fanSpeedComboBox.Items.Count > 0 Then
            If _fanSpeedComboBox.Items.Contains(_indoorUnit.FanSpeed) Then
                _fanSpeedComboBox.SelectedItem = _indoorUnit.FanSpeed
            Else
                _fanSpeedComboBox.SelectedIndex = 0
            End If

            'フォロワーの場合isolate選択からのタイプ変更は地震フォロワーの値で行われるので値は表示するだけ。使用不可状態にする
            If _indoorUnit.GroupControl = GroupControlStats.Follwer Then
                ' Followers only display their fan speed, so both the combo and its button are
                ' locked.
                SetComboBoxEnabled(_fanSpeedComboBox, False)
                _fanSpeedButton.Enabled = False
            Else
                SetComboBoxEnabled(_fanSpeedComboBox, True)
                _fanSpeedButton.Enabled = True
            End If
        End If

        'リモコンの有無などの環境を読み込む
        Dim my1strmc As FixedRemoteController = Nothing
        ' These locals collect the controllers, wireless sender and schedule timer that the
        ' display steps below read, whether owned by this unit or borrowed from a group member.
        Dim my2ndrmc As FixedRemoteController = Nothing
        Dim wirelessSender As FixedRemoteController = Nothing
        Dim scTimer As FixedCentralController = Nothing

        ' Individual and header units read index 0 as their 1st and index 1 as their 2nd
        ' controller; a follower's own index 0 is treated as its 2nd, because its 1st comes from
        ' the header.
        Select Case _indoorUnit.GroupControl
            Case GlobalModule.GroupControlStats.Individual
                'アクティブに所有する1st2ndRemocon

                If _indoorUnit.RemoteControllers.Count > 0 Then
                    my1strmc = _indoorUnit.RemoteControllers(0)
                    _loadingState.Rmc1st = my1strmc
                    _loadingState.Rmc1stState = RemoconState.My1st
                End If

                If _indoorUnit.RemoteControllers.Count > 1 Then
                    my2ndrmc = _indoorUnit.RemoteControllers(1)
                    _loadingState.Rmc2nd = my2ndrmc
                    _loadingState.Rmc2ndState = RemoconState.My2nd
                End If


            Case GlobalModule.GroupControlStats.Header
                'アクティブに所有するremocon

                If _indoorUnit.RemoteControllers.Count > 0 Then
                    my1strmc = _indoorUnit.RemoteControllers(0)
                    _loadingState.Rmc1st = my1strmc
                    _loadingState.Rmc1stState = RemoconState.My1st
                End If

                If _indoorUnit.RemoteControllers.Count > 1 Then
                    my2ndrmc = _indoorUnit.RemoteControllers(1)
                    _loadingState.Rmc2nd = my2ndrmc
                    _loadingState.Rmc2ndState = RemoconState.My2nd
                    'singleの場合は1ユニットで1stを占有する、2ndの場合フォロワーの2ndを利用する
                Else
                    ' A header with at most one controller looks for another group member that
                    ' carries a 2nd controller; that member's first controller is shown as this
                    ' unit's 2nd, and its wireless sender is also taken when that controller's
                    ' ExceptKey is 3.
                    Dim objType As ObjectTypeKeys = ObjectTypeKeys.None

                    Dim test As Object = CurrentDocument.IndoorUnitGroups.GetHas2ndRemoteUnit(_indoorUnit.GroupName, objType, _tubingSystemCopyKey)
                    If test IsNot Nothing Then
                        Dim iu As IndoorUnit = TryCast(test, IndoorUnit)
                        If iu IsNot Nothing Then
                            ' Relies on the returned unit holding at least one controller.
                            my2ndrmc = iu.RemoteControllers(0)
                            _loadingState.Rmc2nd = my2ndrmc
                            _loadingState.Rmc2ndState = RemoconState.ReferGrpFollow2nd
                            If iu.RemoteControllers(0).ExceptKey = 3 Then
                                wirelessSender = iu.WirelessSender
                                If wirelessSender IsNot Nothing Then
                                    _loadingState.Wireless = wirelessSender
                                    _loadingState.WirelessOwner = TimerWirelessOwner.GrpFollow2ndRmc
                                End If
                            End If
                        Else
                            Dim sfan As Ventilator = TryCast(test, Ventilator)
                            If sfan IsNot Nothing Then
                                my2ndrmc = sfan.RemoteControllers(0)
                                _loadingState.Rmc2nd = my2ndrmc
                                _loadingState.Rmc2ndState = RemoconState.ReferGrpFollow2nd
                            End If

                        End If
                    End If
                End If

            Case GlobalModule.GroupControlStats.Follwer
                'グループのヘッダーから表示

                'ヘッダーユニットの1st参照
                Dim headIu As Object = CurrentDocument.IndoorUnitGroups.GetHeaderUnit(_indoorUnit.GroupName, _tubingSystemCopyKey)
                ' The header's first controller, schedule timer and, for an ExceptKey of 3,
                ' wireless sender are all shown as referenced from the header, not owned.
                If headIu IsNot Nothing Then
                    Dim iu As IndoorUnit = TryCast(headIu, IndoorUnit)
                    If iu IsNot Nothing _
                        AndAlso iu.RemoteControllers.Any Then

                        my1strmc = iu.RemoteControllers(0)
                        _loadingState.Rmc1st = my1strmc
                        _loadingState.Rmc1stState = RemoconState.ReferGrpHead1st

                        If iu.ScheduleTimer IsNot Nothing Then
                            scTimer = iu.ScheduleTimer
                            _loadingState.ScTimer = scTimer
                            'scTimerのオーナーはRmcから判断
                            _loadingState.TimerOwner = TimerWirelessOwner.GrpHead1stRmc
                        End If

                        If iu.RemoteControllers(0).ExceptKey = 3 Then
                            wirelessSender = iu.WirelessSender
                            If wirelessSender IsNot Nothing Then
                                _loadingState.Wireless = wirelessSender
                                _loadingState.WirelessOwner = TimerWirelessOwner.GrpHead1stRmc
                            End If
                        End If
                    End If
                End If

                'フォロワー自身の2nd参照
                If _indoorUnit.RemoteControllers.Any Then
                    ' A follower with its own controller uses it as its 2nd; otherwise the search
                    ' runs with ObjectTypeKeys.Merge and -1 across the group.
                    my2ndrmc = _indoorUnit.RemoteControllers(0)
                    _loadingState.Rmc2nd = my2ndrmc
                    _loadingState.Rmc2ndState = RemoconState.My2nd
                Else
                    '自分にリモコンがないならヘッダーの2ndを参照
                    Dim test As Object = CurrentDocument.IndoorUnitGroups.GetHas2ndRemoteUnit(_indoorUnit.GroupName, ObjectTypeKeys.Merge, -1)
                    If test IsNot Nothing Then
                        Dim iu As IndoorUnit = TryCast(test, IndoorUnit)
                        Dim vent As Ventilator = Nothing
                        If iu Is Nothing Then
                            vent = TryCast(test, Ventilator)
                        End If

                        If iu IsNot Nothing Then
                            Select Case iu.GroupControl
                                Case GroupControlStats.Header
                                    '取得したのがグループヘッダーだった場合
                                    If iu.RemoteControllers.Count > 1 Then
                                        ' Example: a header with two controllers supplies index 1,
                                        ' while a follower supplies index 0, since a follower's
                                        ' index 0 is already its 2nd.
                                        my2ndrmc = iu.RemoteControllers(1)

                                        _loadingState.Rmc2ndState = RemoconState.ReferGrpHead2nd
                                    End If

                                Case GroupControlStats.Follwer
                                    '取得したのがフォロワーだった場合
                                    If iu.RemoteControllers.Count > 0 Then
                                        my2ndrmc = iu.RemoteControllers(0)

                                        _loadingState.Rmc2ndState = RemoconState.ReferGrpFollow2nd
                                    End If

                            End Select
                            If my2ndrmc Is Nothing Then
                                ' A header that has only one controller yields no 2nd, so the
                                ' state drops back to none instead of claiming a reference.
                                _loadingState.Rmc2ndState = RemoconState.none
                            Else
                                _loadingState.Rmc2nd = my2ndrmc
                            End If

                            '2nd設定のオーナーが無線だった場合
                            If my2ndrmc IsNot Nothing AndAlso my2ndrmc.ExceptKey = 3 Then
                                ' The wireless sender is taken from the indoor unit that owns the
                                ' borrowed 2nd, and only when that controller's ExceptKey is 3.
                                wirelessSender = iu.WirelessSender
                                If wirelessSender IsNot Nothing Then
                                    _loadingState.Wireless = wirelessSender
                                    _loadingState.WirelessOwner = TimerWirelessOwner.GrpFollow2ndRmc
                                End If
                            End If
                        ElseIf vent IsNot Nothing Then
                            '換気扇経由の2nd
                            my2ndrmc = vent.RemoteControllers(0)
                            ' A ventilator's 2nd is recorded as ReferGrpHead2nd, unlike the
                            ' ventilator branch for headers, which records ReferGrpFollow2nd.
                            _loadingState.Rmc2nd = my2ndrmc
                            _loadingState.Rmc2ndState = RemoconState.ReferGrpHead2nd

                        End If
                    End If
                End If

        End Select


        '登録されているリモコンに対するコントロールを作成(この形態のままで很多の処理がややこしいのでとりあえず修正せず)
        If my1strmc Is Nothing Then
            ' Without a 1st controller there is nothing to attach a schedule timer to, so the
            ' timer checkbox and combo are unchecked and disabled.
            _rmHeaderC1Combo.Text = Item_None
            _scheduleCheckBox.Checked = False
            _scheduleCheckBox.Enabled = False

            SetComboBoxEnabled(_scheduleComboBox, False)
        Else
            _1stRmList.Clear()
            _rmHeaderC1Combo.ClearItems()
            ' The 1st combo always holds exactly the one resolved controller, but only an owned
            ' one (My1st) is registered in _1stRmList by model number.
            _rmHeaderC1Combo.AddItem(SetRemoconComboItem(my1strmc, True))
            _rmHeaderC1Combo.SelectedIndex = 0

            If _loadingState.Rmc1stState = RemoconState.My1st Then
                _1stRmList.Add(my1strmc.ModelNumber, my1strmc)
            End If

            'セントラルタイマーのチェックボックスの非表示
            _scheduleCheckBox.Visible = _loadingState.Rmc1st.ScheduleTimerSupport
            ' _loadingState.Rmc1st is always set together with my1strmc, so it is non-null in this
            ' branch.
            _scheduleComboBox.Visible = _loadingState.Rmc1st.ScheduleTimerSupport

            '初期ロード用のセントラルタイマー処理

            If _indoorUnit.ScheduleTimer Is Nothing Then
                ' A unit without its own timer can still show the header's timer, checked but
                ' locked; the timer combo is disabled either way.
                If scTimer IsNot Nothing Then
                    _timerList.Clear()
                    _scheduleComboBox.Items.Clear()
                    _scheduleComboBox.Items.Add(scTimer.ModelNumber)
                    _scheduleComboBox.SelectedItem = scTimer.ModelNumber
                    _scheduleCheckBox.Checked = True
                    _scheduleCheckBox.Enabled = False
                End If
                SetComboBoxEnabled(_scheduleComboBox, False)
            Else
                'scheduleTimerを所有する場合
                'コントロールの再生成
                RefreshScheduleTmrCombo(my1strmc.ScheduleTimerSupport)
                ' An owned timer is shown as editable only when the rebuilt _timerList contains
                ' it; otherwise the selection is cleared and the checkbox is enabled only if the
                ' 1st controller supports schedule timers.
                If _timerList.ContainsValue(_indoorUnit.ScheduleTimer) Then
                    _scheduleComboBox.SelectedItem = _indoorUnit.ScheduleTimer.ModelNumber
                    _scheduleCheckBox.Checked = True
                    _scheduleCheckBox.Enabled = True
                    SetComboBoxEnabled(_scheduleComboBox, True)

                    _loadingState.ScTimer = _indoorUnit.ScheduleTimer
                    _loadingState.TimerOwner = TimerWirelessOwner.My1stRmc
                Else
                    '対応していないタイプのタイマーだった場合false
                    _scheduleComboBox.SelectedIndex = -1
                    _scheduleCheckBox.Checked = False
                    _scheduleCheckBox.Enabled = my1strmc.ScheduleTimerSupport
                    SetComboBoxEnabled(_scheduleComboBox, False)
                End If
            End If
        End If

        '1stRemoconコンボは編集不可
        SetC1ComboEnabled(_rmHeaderC1Combo, False)

        '2ndRemocon
        Refresh2ndRemoteCombo()
        ' With no 2nd controller, the combo is opened at its first entry only when a 1st exists
        ' and _2ndRmList has candidates.
        If my2ndrmc Is Nothing Then     'コントロ―ラーを持っていない場合の処理
            If my1strmc IsNot Nothing _
                AndAlso _2ndRmList.Any Then
                SetC1ComboEnabled(_rmFollwerC1Combo, True)
                _rmFollwerC1Combo.SelectedIndex = 0
            Else
                SetC1ComboEnabled(_rmFollwerC1Combo, False)
                _rmFollwerC1Combo.SelectedIndex = -1
            End If
        Else
            If _2ndRmList.ContainsValue(my2ndrmc) Then
                _rmFollwerC1Combo.Text = my2ndrmc.ModelNumber
            Else
                _rmFollwerC1Combo.SelectedIndex = 0
            End If

            ' A borrowed 2nd replaces the list with that single controller and locks the combo,
            ' while an owned 2nd stays editable.
            Select Case _loadingState.Rmc2ndState
                Case RemoconState.ReferGrpHead2nd, RemoconState.ReferGrpFollow2nd
                    'コンボリストの作成
                    _2ndRmList.Clear()
                    _rmFollwerC1Combo.ClearItems()
                    _rmFollwerC1Combo.AddItem(SetRemoconComboItem(my2ndrmc, False))
                    _rmFollwerC1Combo.SelectedIndex = 0

                    SetC1ComboEnabled(_rmFollwerC1Combo, False)
                Case Else
                    SetC1ComboEnabled(_rmFollwerC1Combo, True)
            End Select
        End If

        ' The pipe-length inputs can only be edited while the document has piping-rule checking
        ' on.
        RefreshTubeInfo(_tempTube)
        _pipeLengthGroupBox.Enabled = CurrentDocument.IsPipingRuleChecked

        'PMVコントロールキット
        _pmvKitGroupBox.Visible = False

        '必要能力（暖房、顕熱、冷房）
        _requiredCoolingNumericUpDown.Value = BtoDCapa(_indoorUnit.RequiredCooling)
        ' Required capacities are stored in base units and shown after BtoDCapa conversion, like
        ' the rated values above.
        _requiredSebsibleNumericUpDown.Value = BtoDCapa(_indoorUnit.RequiredSensible)
        _requiredHeatingNumericUpDown.Value = BtoDCapa(_indoorUnit.RequiredHeating)

        ' While auto sizing is shown, the model combo is editable only for a unit excluded from
        ' auto sizing, and such a unit also switches _isAutoSizing off.
        If _isAutoSizing Then
            ''室内ユニット自動サイジングの表示がオンの時、廃止フラグをEX.モデル選択に反映する
            _excludeAutoSizeCheckBox.Checked = _indoorUnit.ExclideAutoSize
            SetComboBoxEnabled(_modelComboBox, _indoorUnit.ExclideAutoSize)
            If _indoorUnit.ExclideAutoSize Then
                _isAutoSizing = False
            End If
        End If
        SetTemperature(False)


        '高さ
        If _indoorUnit.IsAutomaticElevation AndAlso _activeSystem IsNot Nothing AndAlso _activeSystem.FloorStructure = FloorStructureKey.Building AndAlso _activeSystem.Floors.Any AndAlso _activeSystem.Floors.Contains(_indoorUnit.FloorKey) Then
            ' The floor's elevation replaces the unit's own only for an automatic-elevation unit
            ' in a Building floor structure whose floor key exists; every other case shows the
            ' unit's stored elevation.
            TextTools.SetNumValue(_elevationNumericUpDown, BtoDLength(_activeSystem.Floors(_indoorUnit.FloorKey).Elevation))
        Else
            TextTools.SetNumValue(_elevationNumericUpDown, BtoDLength(_indoorUnit.Elevation))
        End If


        RefreshAccGrid()


        '天井パネルコントロールの設定
        If _indoorUnit.CeilingPanel IsNot Nothing _
            AndAlso _panelList.ContainsValue(_indoorUnit.CeilingPanel) Then
            ' The panel is selected only if it is one of the offered panels; otherwise the combo
            ' is left as it is.
            _panelComboBox.SelectedItem = _indoorUnit.CeilingPanel.ModelNumber
        End If

        'Rotateの反映
        _rotationUpDown.Value = -_indoorUnit.RotateAngle

        '計算
        CallCalc()

        ' The calculation and these checks run after every control is filled, so they see the
        ' complete loaded state.
        doubleIRCheck()

        'MxSmlシステムの場合はDXの詳細を隠す
        _dxDetailButton.Visible = False

        FlexAirControl()

        ' _changingState starts from what was loaded, so later edits begin from the same
        ' controller, timer and group data.
        _changingState.import(_loadingState)

        ' Restores the saved flag and clears both loading markers; _dataLoading is cleared here
        ' even though it is not set in this method.
        _txtChangeCancel = firstLoad

        _jpCustomLoading = False
        _dataLoading = False
    End Sub

#End Region
#End Region
End Class
