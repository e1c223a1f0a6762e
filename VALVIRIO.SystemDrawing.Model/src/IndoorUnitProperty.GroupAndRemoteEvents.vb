' Handles the group-control and remote-controller part of an indoor unit property dialog. When the
' individual/header/follower choice, the group, either remote combo or the schedule check changes,
' it rebuilds the group list, picks remote model numbers and enables or disables the dependent
' controls. RadioButton_CheckedChanged and _groupComboBox_SelectedIndexChanged both read the
' document's indoor unit groups and write model numbers into _rmHeaderC1Combo and
' _rmFollwerC1Combo. The remote combo handlers then refresh the second-remote list, the schedule
' controls, the wireless display and the double-wireless warning. Form fields such as
' _dataLoading, _useGroupRm2nd, _changeHeadRm2nd and the _changeGroup* flags carry state between
' handlers, and checkGroupRcCondition recomputes the _changeGroup* flags from the selected group.
' When _jpCustom is set, the radio and group handlers pass control to separate routines and return
' at once.
Imports Belnedex.DrawingObjects.Core.Camera
Imports Belnedex.DrawingObjects.Core.Model
Imports Belnedex.DrawingObjects.Image
Imports Belnedex.ExBook
Imports Belnedex.Form.Tree
Imports Belnedex.Win.Drawing
Imports MultiLanguageUtility
Imports ST.Common.Util

Partial Public Class IndoorUnitProperty
    Inherits DialogBaseBase

#Region "イベント"

    ''' <summary>
    ''' Reacts to a change of control mode. It resets the group combo, refills it in follower mode,
    ''' and then sets the remote, schedule and fan speed controls to match the mode.
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If _jpCustom Then
            RadioButton_CheckedChangedJPCustom(sender, e)
            Return
        End If

        ' Captured before the combo is cleared so the end of the handler can compare the previous
        ' group name with _changeHeadRm2ndGroupName.
        Dim oldText = _groupComboBox.Text

        ' The group controls are hidden only in individual mode. Header and follower mode both
        ' show them.
        _groupLabel.Visible = (Not _ctlIndividualRadioButton.Checked)
        _groupComboBox.Visible = (Not _ctlIndividualRadioButton.Checked)
        _groupInfoButton.Visible = (Not _ctlIndividualRadioButton.Checked)

        ' The combo starts empty on every call. The follower branch refills it, and header mode
        ' restores at most the text held in _groupNameBack.
        _groupComboBox.Items.Clear()
        _groupComboBox.Text = ""

        Dim activate As Boolean = False
        Dim remoteSelectable As Boolean = False

        Dim model As FixedIndoorUnit = GetSelectModel()
        Dim autoSelectGroup As Boolean = False

        ' Select Case True runs the first Case whose expression is True. Individual and header
        ' share one branch. If no radio button is checked, activate stays False and the Else block
        ' at the end clears both remote combos.
        Select Case True

            Case _ctlIndividualRadioButton.Checked, _ctlHeaderRadioButton.Checked '個別, 冷媒制御グループ親機

                activate = True

                ' While _dataLoading is set, the remote combos keep whatever was loaded into them.
                If Not _dataLoading Then

                    Dim firstRm As FixedRemoteController = Nothing

                    ' For a DX kit model, the kit's included remote takes precedence over the
                    ' model number currently shown in the header combo.
                    If model IsNot Nothing AndAlso model.IsDxKit Then

                        firstRm = model.IncludeRemoteController
                    End If

                    Dim selRm As String = _rmHeaderC1Combo.Text

                    If firstRm IsNot Nothing Then
                        selRm = firstRm.ModelNumber
                    End If

                    Refresh1stRemoteCombo()

                    ' The lookup runs against _1stRmList as it stands after Refresh1stRemoteCombo.
                    ' If the wanted model is not listed, the header combo falls back to its first
                    ' entry.
                    If _1stRmList.ContainsKey(selRm) Then
                        _rmHeaderC1Combo.Text = selRm
                    Else
                        _rmHeaderC1Combo.SelectedIndex = 0
                    End If

                    '2012/07/26 Header選択時、Follower選択は復元しないように変更
                    Dim followerSelect = _rmFollwerC1Combo.Text
                    ' The follower text is read before the refresh so it can be restored. It is
                    ' kept only when _followerUnchek is False, the model is still in _2ndRmList
                    ' and _useGroupRm2nd is False; in every other case index 0 is selected.
                    Refresh2ndRemoteCombo()
                    If _followerUnchek = False Then
                        If _2ndRmList.ContainsKey(followerSelect) AndAlso _useGroupRm2nd = False Then
                            _rmFollwerC1Combo.Text = followerSelect
                        Else
                            _rmFollwerC1Combo.SelectedIndex = 0
                        End If
                    Else
                        _rmFollwerC1Combo.SelectedIndex = 0
                    End If

                End If

                ' In this branch the combo has no items, so the dropdown is limited and
                ' autocomplete is off; the user types a new group name.
                _groupComboBox.MaxDropDownItems = 1
                _groupComboBox.AutoCompleteMode = AutoCompleteMode.None

                ' Header mode brings back the group name held in _groupNameBack, but only when it
                ' is not empty.
                If _ctlHeaderRadioButton.Checked AndAlso _groupNameBack <> String.Empty Then
                    _groupComboBox.Text = _groupNameBack
                End If

                _groupInfoButton.Enabled = True
                _groupComboBox.Enabled = True

                'Headerの場合、自動選択の処理がHEAFER選択時
                If _followerUnchek Then

                    ' While _followerUnchek is set, the header combo is forced to the DX kit's
                    ' included remote if _1stRmList holds it, and to index 0 otherwise. The flag
                    ' is then cleared, so this happens only on the first pass.
                    If model IsNot Nothing AndAlso model.IncludeRemoteController IsNot Nothing AndAlso model.IsDxKit Then

                        If _1stRmList.ContainsValue(model.IncludeRemoteController) Then
                            _rmHeaderC1Combo.Text = model.IncludeRemoteController.ModelNumber
                            remoteSelectable = True
                        End If
                    Else
                        _rmHeaderC1Combo.SelectedIndex = 0
                    End If
                    _followerUnchek = False
                ElseIf model IsNot Nothing AndAlso model.IncludeRemoteController IsNot Nothing AndAlso model.IsDxKit AndAlso model.IncludeRemoteController.Equals(GetSelect1stRm()) Then
                    remoteSelectable = True
                End If

            Case _ctlFollowerRadioButton.Checked 'フォロワー

                ' Each group name in the document is a follower candidate, except
                ' ventilator-header groups, the group named in _groupNameBack, and (unless
                ' _isDesign is set) groups whose header belongs to a different product than the
                ' active system.
                For Each gName As String In CurrentDocument.IndoorUnitGroups.Dict.Keys

                    'ベンチレーターは除外
                    If True = CurrentDocument.IndoorUnitGroups.CheckVentilatorHeader(gName) Then
                        Continue For
                    End If

                    If gName = _groupNameBack Then
                        Continue For
                    End If

                    ' GetHeaderUnit returns Object. The code below tries it both as IndoorUnit and
                    ' as IndoorUnit.FlexAirUnit.
                    Dim headerUnit As Object = CurrentDocument.IndoorUnitGroups.GetHeaderUnit(gName, -1)

                    If headerUnit IsNot Nothing Then
                        Dim iu As IndoorUnit = TryCast(headerUnit, IndoorUnit)
                        If iu IsNot Nothing Then
                            'アクティブグループにいないグループは除外する
                            If (Not _isDesign) AndAlso _activeSystem IsNot Nothing AndAlso iu.TubingSystem IsNot Nothing AndAlso
                                _activeSystem.Product <> iu.TubingSystem.Product Then
                                Continue For
                            End If

                            ' The header's division must match the selected type. 空調 accepts only
                            ' 空調 headers and 送風 accepts only 送風 headers; any other type accepts
                            ' only headers that are neither. For example, a selected 送風 type with
                            ' a 空調 header skips that group. With no type selected, no IndoorUnit
                            ' group is added here.
                            Dim curDiv As FixedIndoorUnitDivision = GetSelectType()
                            If Not curDiv Is Nothing Then
                                Select Case curDiv.TypeEnum
                                    Case GlobalModule.IndoorUnitCoolingControl.空調
                                        If iu.MasterDivision.TypeEnum = GlobalModule.IndoorUnitCoolingControl.空調 Then
                                            _groupComboBox.Items.Add(gName)
                                        End If

                                    Case GlobalModule.IndoorUnitCoolingControl.送風
                                        Dim selBlock As Integer, iuBlock As Integer
                                        '選択されたグループが属するシステム依存で発見エラー
                                        '22201対策(ハイドロモジュールユニット対応)
                                        If _activeSystem?.ErrorCheckClass.IsHWMTargetRegion Then
                                            selBlock = _indoorUnit.Master(False).DivisionKey
                                            iuBlock = iu.Master(False).DivisionKey
                                            If iu.MasterDivision.TypeEnum = GlobalModule.IndoorUnitCoolingControl.送風 AndAlso selBlock = iuBlock Then
                                                _groupComboBox.Items.Add(gName)
                                            End If
                                        Else
                                            If iu.MasterDivision.TypeEnum = GlobalModule.IndoorUnitCoolingControl.送風 Then
                                                _groupComboBox.Items.Add(gName)
                                            End If
                                        End If

                                    Case Else
                                        ' A header without a MasterDivision is skipped entirely,
                                        ' so the FlexAir check below is also never reached for it.
                                        If iu.MasterDivision Is Nothing Then
                                            Continue For
                                        End If
                                        Select Case iu.MasterDivision.TypeEnum
                                            Case GlobalModule.IndoorUnitCoolingControl.空調, GlobalModule.IndoorUnitCoolingControl.送風

                                            Case Else
                                                _groupComboBox.Items.Add(gName)
                                        End Select
                                End Select
                            End If
                        End If

                        ' For the three FlexAir system keys, a group whose header is a FlexAirUnit
                        ' is added whatever its type.
                        Select Case _activeSystem?.SystemDivisionKey
                            Case GlobalModule.SystemDivisionKeys.FLEXAIR_GHP, GlobalModule.SystemDivisionKeys.FLEXAIR_XHP, GlobalModule.SystemDivisionKeys.FLEXAIR_XHP_R410Hq
                                Dim fiu As IndoorUnit.FlexAirUnit = TryCast(headerUnit, IndoorUnit.FlexAirUnit)

                                If Not fiu Is Nothing Then
                                    _groupComboBox.Items.Add(gName)
                                End If

                        End Select
                    End If

                Next gName

                'グループがひとつもヒットしない場合は
                If _groupComboBox.Items.Count = 0 Then
                    ' With no candidates, the combo and the info button are disabled and the combo
                    ' text shows a localized message instead of a group name.
                    _groupInfoButton.Enabled = False
                    _groupComboBox.Enabled = False
                    _groupComboBox.Text = MyBase.getString("D0020F0117")      '"(フォロワーグループが存在しません。)"
                Else

                    '(なし)は存在してはいけないので
                    '追加を禁止
                    _groupComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    ' Suggestions come only from the listed group names, so the user is steered
                    ' away from typing a group that does not exist.
                    _groupComboBox.AutoCompleteSource = AutoCompleteSource.ListItems


                    '202105 上記条件で存在するグループは常にひとつなので
                    'けされているパターンはない
                    'どのラジオボタンが押されても選択リストは生きている状態なので
                    '手動選択ではなくオートマチックに選択してよい
                    _groupInfoButton.Enabled = True
                    _groupComboBox.Enabled = True

                    If _groupComboBox.Items.Count = 1 Then
                        ' With exactly one candidate, the selection is made at the end of the
                        ' handler. This way SelectedIndexChanged runs after the remote and
                        ' schedule controls have been set for follower mode.
                        autoSelectGroup = True
                    End If

                End If

        End Select

        ' activate is True only in individual and header mode. The Else branch therefore runs in
        ' follower mode, or when no radio button is checked, and clears both remote combos to
        ' Item_None.
        If activate Then

            ' Despite its name, the value is passed as the enabled flag. The header combo stays
            ' editable unless the model is a DX kit whose included remote was matched above, in
            ' which case it is locked to that remote.
            Dim disabled As Boolean = (remoteSelectable = False OrElse model.IsDxKit = False)

            SetC1ComboEnabled(_rmHeaderC1Combo, disabled)

            ' Without a first remote, the code allows neither a second remote nor a schedule
            ' timer. Both are cleared and disabled.
            If GetSelect1stRm() Is Nothing Then
                SetC1ComboEnabled(_rmFollwerC1Combo, False)
                _rmFollwerC1Combo.Text = Item_None

                _scheduleCheckBox.Enabled = False
                _scheduleCheckBox.Checked = False
                SetComboBoxEnabled(_scheduleComboBox, False)
                _scheduleComboBox.SelectedIndex = -1
            Else
                ' Schedule availability follows the first remote's ScheduleTimerSupport. When it
                ' is supported, the schedule combo's enabled state mirrors the check box.
                If GetSelect1stRm.ScheduleTimerSupport Then
                    _scheduleCheckBox.Enabled = True

                    SetComboBoxEnabled(_scheduleComboBox, _scheduleCheckBox.Checked)
                Else
                    _scheduleCheckBox.Enabled = False
                    _scheduleCheckBox.Checked = False
                    SetComboBoxEnabled(_scheduleComboBox, False)
                    _scheduleComboBox.SelectedIndex = -1
                End If

                ' The follower combo is editable whenever _2ndRmList has entries. In header mode
                ' the block below may lock it again.
                SetC1ComboEnabled(_rmFollwerC1Combo, _2ndRmList.Any())

                If _ctlHeaderRadioButton.Checked Then
                    Dim iuObj As Object = Nothing

                    ' For an existing group, the code looks for a member that already has a second
                    ' remote, trying indoor units first and then 全熱交換ユニット.
                    If CurrentDocument.IndoorUnitGroups.ContaintsName(_groupComboBox.Text) Then
                        iuObj = CurrentDocument.IndoorUnitGroups.GetHas2ndRemoteUnit(
                            _groupComboBox.Text, ObjectTypeKeys.室内機, -1)
                        If iuObj Is Nothing Then
                            iuObj = CurrentDocument.IndoorUnitGroups.GetHas2ndRemoteUnit(
                                _groupComboBox.Text, ObjectTypeKeys.全熱交換ユニット, -1)
                        End If
                    End If
                    ' If that member is a follower (IndoorUnit, FlexAirUnit or Ventilator), its
                    ' remote becomes the follower combo's value and the combo is locked. This
                    ' keeps the header unit from choosing a different second remote for the group.
                    If Not iuObj Is Nothing Then
                        Dim iu As IndoorUnit = TryCast(iuObj, IndoorUnit)
                        Dim fiu As IndoorUnit.FlexAirUnit = TryCast(iuObj, IndoorUnit.FlexAirUnit)

                        If Not iu Is Nothing AndAlso iu.GroupControl = GroupControlStats.Follwer Then
                            _rmFollwerC1Combo.Text = iu.RemoteControllers(0).ModelNumber

                            SetC1ComboEnabled(_rmFollwerC1Combo, False)
                        ElseIf Not fiu Is Nothing AndAlso fiu.GroupState = GroupControlStats.Follwer Then
                            _rmFollwerC1Combo.Text = fiu.Remocon2nd.ModelNumber

                            SetC1ComboEnabled(_rmFollwerC1Combo, False)
                        Else
                            Dim vunit As Ventilator = TryCast(iuObj, Ventilator)
                            If Not vunit Is Nothing AndAlso vunit.GroupControl = GroupControlStats.Follwer Then
                                _rmFollwerC1Combo.Text = vunit.RemoteControllers(0).ModelNumber

                                SetC1ComboEnabled(_rmFollwerC1Combo, False)
                            End If
                        End If
                    End If
                End If
            End If

            'リモコンの座標情報などの表示
            RefreshWirelessRC(GetSelect1stRm(), False)

            ' The first remote's wireless display is always refreshed, even when nothing is
            ' selected. The second remote's display is refreshed only when one is selected.
            Dim secondRm As FixedRemoteController = GetSelect2ndRm()

            If Not secondRm Is Nothing Then
                RefreshWirelessRC(secondRm, False)
            End If
        Else
            '個別選択であれば
            SetC1ComboEnabled(_rmHeaderC1Combo, False)
            _rmHeaderC1Combo.Text = Item_None

            _scheduleCheckBox.Enabled = False
            _scheduleCheckBox.Checked = False
            SetComboBoxEnabled(_scheduleComboBox, False)
            _scheduleComboBox.SelectedIndex = -1

            SetC1ComboEnabled(_rmFollwerC1Combo, False)
            _rmFollwerC1Combo.Text = Item_None
        End If
        '設備スケジュールのコンボボックス表示の変更は不要

        If Not _dataLoading Then
            ' This applies only to user changes, not data loading. If the combo previously showed
            ' the group recorded in _changeHeadRm2ndGroupName while the group's second remote was
            ' in use, leaving it sets _changeHeadRm2nd.
            If _useGroupRm2nd = True AndAlso oldText <> "" AndAlso _changeHeadRm2ndGroupName = oldText Then
                _changeHeadRm2nd = True
            End If
        End If

        'LC仕様対応 ファンスピードのコントロール・ボタン有効状態が不正
        If _utype.LC AndAlso _fanSpeedComboBox.Items.Count > 0 Then
            ' For LC unit types that have fan speeds, the fan speed controls follow activate, so
            ' they are disabled in follower mode.
            _fanSpeedComboBox.Enabled = activate
            _fanSpeedButton.Enabled = activate
        End If

        '20221020 #952230 シングルグループは
        '選択項目がひとつの場合自動で選択されるよう修正
        If autoSelectGroup Then
            ' Setting SelectedIndex raises SelectedIndexChanged, which fills the remote combos
            ' from the single candidate group.
            _groupComboBox.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Reads the selected group's members to find the header remote (rc1st), the second remote
    ''' (rc2nd), the schedule timer and the fan speed. It then writes them into the combos, applies
    ''' the enable rules for the current mode, and finishes with checkGroupRcCondition.
    ''' </summary>
    Private Sub _groupComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _groupComboBox.SelectedIndexChanged

        If _jpCustom Then
            GroupSelected_JpCustom(sender, e)
            Return
        End If

        ' With nothing selected (for example, typed text or a cleared list), only the
        ' _changeGroup* flags are recomputed.
        If _groupComboBox.SelectedItem Is Nothing Then
            checkGroupRcCondition()
            Return
        End If

        Dim groupName As String = CType(_groupComboBox.SelectedItem, String)

        Dim rc1st As String = ""
        Dim rc2nd As String = ""

        Dim use2nd As Boolean = False 'フォロワー側で２台目がない場合は親機２台目は使用不可とする
        Dim exRm2nd As Boolean = False

        Dim iuSchedule As String = ""

        ' Stays High unless an indoor-unit header in the group supplies its own FanSpeed.
        Dim FanSpeeds As GlobalModule.FanSpeeds = GlobalModule.FanSpeeds.High

        Dim list = CurrentDocument.IndoorUnitGroups.GetIndoorUnitList(groupName, _tubingSystemCopyKey)

        ' A header's first remote becomes rc1st and its second becomes rc2nd with use2nd set. A
        ' follower's first remote becomes rc2nd. exRm2nd is False only when that unit is this
        ' dialog's own unit in the active system. Later units overwrite earlier ones, so the last
        ' match wins.
        For Each iu As IndoorUnit In list

            If _activeSystem Is Nothing OrElse iu.TubingSystem Is Nothing Then Continue For

            If iu.GroupControl = GlobalModule.GroupControlStats.Header Then

                FanSpeeds = iu.FanSpeed

                If iu.Master(False) IsNot Nothing Then
                    ' 非フォロワーの場合、FanSpeeds にデフォルトの「弱H」が追加されるため不要
                    Dim modelFanSpeeds = iu.Master(False).FanSpeeds
                End If

                If iu.RemoteControllers.Count > 0 Then
                    rc1st = iu.RemoteControllers(0).ModelNumber

                    If iu.RemoteControllers.Count = 2 Then
                        rc2nd = iu.RemoteControllers(1).ModelNumber
                        use2nd = True
                        ' Example: a header with two remotes whose Key differs from _thisUnitKey
                        ' gives exRm2nd True, meaning the group's second remote belongs to another
                        ' unit.
                        exRm2nd = If(Me._thisUnitKey = iu.Key AndAlso _activeSystem.Key = iu.TubingSystem.Key, False, True)
                    End If

                    If Not iu.ScheduleTimer Is Nothing Then
                        iuSchedule = iu.ScheduleTimer.ModelNumber
                    End If

                    If Not iu.WirelessSender Is Nothing Then
                        Dim wireless As String = iu.WirelessSender.ModelNumber
                    End If
                End If
            ElseIf iu.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                'フォロワーはスケジュールがない
                If iu.RemoteControllers.Count > 0 Then
                    rc2nd = iu.RemoteControllers(0).ModelNumber
                    exRm2nd = If(Me._thisUnitKey = iu.Key AndAlso _activeSystem.Key = iu.TubingSystem.Key, False, True)
                End If

                If Not iu.WirelessSender Is Nothing Then
                    Dim wireless As String = iu.WirelessSender.ModelNumber
                End If
            End If
        Next

        ' FlexAir units are consulted only when no indoor-unit header supplied a first remote. A
        ' header's Remocon1st fills rc1st. A header's or follower's Remocon2nd fills rc2nd, with
        ' use2nd True only when a header owns it.
        If rc1st = "" AndAlso Not _activeSystem Is Nothing Then
            Select Case _activeSystem.SystemDivisionKey
                Case GlobalModule.SystemDivisionKeys.FLEXAIR_GHP,
                    GlobalModule.SystemDivisionKeys.FLEXAIR_XHP,
                    GlobalModule.SystemDivisionKeys.FLEXAIR_XHP_R410Hq
                    Dim list2 As List(Of IndoorUnit.FlexAirUnit) = CurrentDocument.IndoorUnitGroups.GetFlexAirInnerUnits(
                    groupName, _tubingSystemCopyKey)
                    For Each fiu As IndoorUnit.FlexAirUnit In list2
                        Dim insert As Boolean = False

                        Select Case fiu.GroupState
                            Case GlobalModule.GroupControlStats.Header
                                If Not fiu.Remocon1st Is Nothing Then
                                    rc1st = fiu.Remocon1st.ModelNumber
                                End If
                                insert = True

                            Case GlobalModule.GroupControlStats.Follwer
                                insert = True
                        End Select

                        If insert Then

                            If Not fiu.Remocon2nd Is Nothing Then
                                rc2nd = fiu.Remocon2nd.ModelNumber
                                use2nd = If(fiu.GroupState = GlobalModule.GroupControlStats.Header, True, False)
                                exRm2nd = If(Me._thisUnitKey = fiu.OwnerKey AndAlso _
                                            _activeSystem.Key = fiu.SystemKey, False, True)
                            End If

                        End If
                    Next
            End Select
        End If

        ' Ventilators are the last source. Without a first remote yet, a ventilator header can
        ' supply both remotes. Otherwise only follower ventilators can override rc2nd. A second
        ' remote taken from a ventilator always sets exRm2nd True.
        If rc1st = "" Then
            Dim listV As List(Of Ventilator) = CurrentDocument.IndoorUnitGroups.GetVentilatorList(groupName, 0)
            For Each vu As Ventilator In listV
                If vu.GroupControl = GlobalModule.GroupControlStats.Header Then
                    If vu.RemoteControllers.Count > 0 Then
                        rc1st = vu.RemoteControllers(0).ModelNumber

                        If vu.RemoteControllers.Count = 2 Then
                            rc2nd = vu.RemoteControllers(1).ModelNumber
                            exRm2nd = True
                        End If

                        If Not vu.ScheduleTimer Is Nothing Then
                            iuSchedule = vu.ScheduleTimer.ModelNumber
                        End If
                        'フォロワーはスケジュールがない
                    End If
                ElseIf vu.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                    If vu.RemoteControllers.Count > 0 Then
                        rc2nd = vu.RemoteControllers(0).ModelNumber
                        exRm2nd = True
                    End If
                End If
            Next
        Else
            Dim listV As List(Of Ventilator) = CurrentDocument.IndoorUnitGroups.GetVentilatorList(groupName, 0)
            For Each vu As Ventilator In listV
                If vu.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                    If vu.RemoteControllers.Count > 0 Then
                        rc2nd = vu.RemoteControllers(0).ModelNumber
                        exRm2nd = True
                    End If
                End If
            Next
        End If

        'グループIDを優先して選択する
        If rc1st <> "" Then

            ' The header combo shows the group's remote. The follower combo and the
            ' _useHeaderRm2nd/_useGroupRm2nd flags change only when a second remote was found as
            ' well.
            _rmHeaderC1Combo.Text = rc1st

            If rc2nd <> "" Then
                _rmFollwerC1Combo.Text = rc2nd

                _useHeaderRm2nd = use2nd
                _useGroupRm2nd = exRm2nd
            Else
                _rmFollwerC1Combo.Text = Item_None
            End If
        Else
            ' When the group has no header remote, the header combo is cleared only if the
            ' selected model has no included remote, so a DX kit's bundled remote stays shown.
            If GetSelectModel()?.IncludeRemoteController Is Nothing Then
                _rmHeaderC1Combo.Text = Item_None
            End If

            If rc2nd <> "" Then

                _rmFollwerC1Combo.Text = rc2nd

            Else
                _rmFollwerC1Combo.Text = Item_None
            End If
        End If

        ' The schedule is only ever switched on here. When the group has no timer, the check box
        ' keeps its current state.
        If iuSchedule <> "" Then
            _scheduleCheckBox.Checked = True
            _scheduleComboBox.Text = iuSchedule
        End If

        ' When _disableEventGroupChangeControl is set, the enable rules and list refreshes are
        ' skipped. The fan speed mapping and checkGroupRcCondition still run.
        If Not _disableEventGroupChangeControl Then

            If _ctlIndividualRadioButton.Checked OrElse _ctlHeaderRadioButton.Checked Then
                SetC1ComboEnabled(_rmHeaderC1Combo, True)
                If Not rc1st = "" Then
                    SetC1ComboEnabled(_rmFollwerC1Combo, False)
                Else
                    SetC1ComboEnabled(_rmFollwerC1Combo, False)
                End If
            Else
                ' In follower mode the header combo is locked to the group's remote. The follower
                ' combo is editable only when the group has a header remote and either no second
                ' remote or one that belongs to this unit (exRm2nd False). For example, a header
                ' with one remote and no follower remote leaves it editable.
                SetC1ComboEnabled(_rmHeaderC1Combo, False)
                If Not rc1st = "" Then
                    If Not rc2nd = "" Then
                        If exRm2nd Then
                            SetC1ComboEnabled(_rmFollwerC1Combo, False)
                        Else
                            SetC1ComboEnabled(_rmFollwerC1Combo, True)
                        End If
                    Else
                        SetC1ComboEnabled(_rmFollwerC1Combo, True)
                    End If
                Else
                    SetC1ComboEnabled(_rmFollwerC1Combo, False)
                End If

            End If

            ' Re-validates the text set above against the refreshed _1stRmList. Empty or unlisted
            ' text falls back to index 0.
            If _rmHeaderC1Combo.Enabled Then
                Dim seleced As String = _rmHeaderC1Combo.Text
                Refresh1stRemoteCombo()
                If seleced = String.Empty Then
                    _rmHeaderC1Combo.SelectedIndex = 0
                Else
                    If _1stRmList.ContainsKey(seleced) Then
                        _rmHeaderC1Combo.Text = seleced
                    Else
                        _rmHeaderC1Combo.SelectedIndex = 0
                    End If
                End If

            End If

            ' The same re-validation for the follower combo, using _2ndRmList.
            If _rmFollwerC1Combo.Enabled Then
                Dim seleced As String = _rmFollwerC1Combo.Text
                Refresh2ndRemoteCombo()
                If _2ndRmList.ContainsKey(seleced) Then
                    _rmFollwerC1Combo.Text = seleced
                Else
                    _rmFollwerC1Combo.SelectedIndex = 0
                End If
            End If

        End If


        'ファンスピード　グループコントロールの場合現在値をセットしたい
        If _utype.LC AndAlso _fanSpeedComboBox.Items.Count > 0 Then
            ' Maps the group's fan speed onto the number of items in the combo. With 5 items the
            ' value is used as is. With 3 items, MediumPlus becomes High and LowPlus becomes
            ' Medium. With 2 items, anything other than Low becomes High, while Low leaves the
            ' current selection unchanged. Any other count also leaves the selection unchanged.
            Select Case _fanSpeedComboBox.Items.Count
                Case 5
                    _fanSpeedComboBox.SelectedItem = FanSpeeds
                Case 3
                    Select Case FanSpeeds
                        Case GlobalModule.FanSpeeds.MediumPlus
                            _fanSpeedComboBox.SelectedItem = GlobalModule.FanSpeeds.High
                        Case GlobalModule.FanSpeeds.LowPlus
                            _fanSpeedComboBox.SelectedItem = GlobalModule.FanSpeeds.Medium
                        Case Else
                            _fanSpeedComboBox.SelectedItem = FanSpeeds
                    End Select
                Case 2
                    If Not FanSpeeds = GlobalModule.FanSpeeds.Low Then
                        _fanSpeedComboBox.SelectedItem = GlobalModule.FanSpeeds.High
                    End If
                Case Else

            End Select
        End If

        '優先リモコン設定条件の確認
        checkGroupRcCondition()

    End Sub

    ''' <summary>
    ''' Builds a temporary IndoorUnit from the dialog's pending values and shows it in
    ''' GroupInformationDialog, so the group can be inspected before the dialog is committed.
    ''' </summary>
    Private Sub _groupInfoButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _groupInfoButton.Click

        If isGroupCheck(False) Then
            Dim iu As New IndoorUnit
            ' A follower entry is given a group only when a real group is selected. Otherwise
            ' GroupControl and GroupName keep the new object's defaults.
            If _ctlHeaderRadioButton.Checked Then
                iu.GroupControl = GlobalModule.GroupControlStats.Header
                iu.GroupName = _groupComboBox.Text
            ElseIf _ctlFollowerRadioButton.Checked AndAlso _groupComboBox.SelectedItem IsNot Nothing AndAlso _groupComboBox.SelectedItem IsNot Item_None Then
                iu.GroupControl = GlobalModule.GroupControlStats.Follwer
                iu.GroupName = CType(_groupComboBox.SelectedItem, String)
            End If

            iu.MasterDivision = GetSelectType()
            iu.Master(False) = GetSelectModel()
            iu.Room = GetSelectRoom()
            iu.UnitName = _iuNameTextBox.Text

            ' The default is -1. When both systems are set, _tubingSystemCopy's key is used,
            ' because it is assigned second.
            Dim key As Integer = -1

            If Not _calcTubingSystem Is Nothing Then
                key = _calcTubingSystem.Key
            End If
            If Not _tubingSystemCopy Is Nothing Then
                key = _tubingSystemCopy.Key
            End If

            Dim sform As New GroupInformationDialog(_root, _thisUnitKey, key, iu, Nothing, CurrentDocument, Nothing, Nothing)
            sform.ShowDialog(Me)
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' explicitly.
            sform.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Wired to SelectionChangeCommitted, so it runs only for user choices. The Text and
    ''' SelectedIndex assignments made in the other handlers do not trigger it.
    ''' </summary>
    Private Sub _ctlHeaderRemoteComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _rmHeaderC1Combo.SelectionChangeCommitted

        If _jpCustomLoading Then
            Exit Sub
        End If

        ' Read before Refresh2ndRemoteCombo so the previous follower choice can be kept if the new
        ' list still contains it.
        Dim selected As String = _rmFollwerC1Combo.Text

        Refresh2ndRemoteCombo()

        ' In follower mode the second-remote list is still refreshed, but the follower combo and
        ' the schedule are left as they are.
        If _ctlFollowerRadioButton.Checked = False Then

            Dim rmc As FixedRemoteController = GetSelect1stRm()
            Dim scheduable As Boolean = False

            If Not rmc Is Nothing Then
                scheduable = rmc.ScheduleTimerSupport

                If _2ndRmList.Any Then

                    ' The follower combo is locked when the group's second remote is in use and
                    ' the previous choice is still available. Otherwise it is editable.
                    SetC1ComboEnabled(_rmFollwerC1Combo, If(_useGroupRm2nd AndAlso _2ndRmList.ContainsKey(selected), False, True))
                Else
                    SetC1ComboEnabled(_rmFollwerC1Combo, False)
                End If

                If _2ndRmList.ContainsKey(selected) Then
                    _rmFollwerC1Combo.Text = selected
                Else
                    _rmFollwerC1Combo.Text = Item_None
                End If
            Else
                SetC1ComboEnabled(_rmFollwerC1Combo, False)
            End If

            ' RefreshScheduleTmrCombo is called with the same flag that enables the check box.
            ' When scheduling is not supported, any existing selection is then dropped.
            _scheduleCheckBox.Enabled = scheduable

            RefreshScheduleTmrCombo(scheduable)

            '時刻設定不可の場合はチェックをはずす
            If Not scheduable Then
                _scheduleCheckBox.Checked = False
                _scheduleComboBox.SelectedIndex = -1
            End If
        End If

        ' In header mode, if the refresh replaced the group's second remote shown in the follower
        ' combo, _changeHeadRm2nd records the change.
        If _ctlHeaderRadioButton.Checked AndAlso _useGroupRm2nd Then
            If _rmFollwerC1Combo.Text <> selected Then
                _changeHeadRm2nd = True
            End If
        End If

        doubleIRCheck()

        '2015/01/27 リモコンの水平垂直座標、発信機の座標情報の再表示
        '現在選択しているリモコン情報を取得する
        RefreshWirelessRC(GetSelect1stRm(), False)

    End Sub

    ''' <summary>
    ''' フォロワーコンボボックスが変更されたとき
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _rmFollwerC1Combo_SelectChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _rmFollwerC1Combo.SelectionChangeCommitted
        If _jpCustomLoading Then
            Exit Sub
        End If

        ' Only the none and My2nd states of _changingState.Rmc2ndState are updated; other states
        ' are left as they are. Clearing the second remote also releases a wireless sender owned
        ' by it. Choosing a remote whose ExceptKey is not 3 releases it too.
        If _jpCustom Then
            Select Case _changingState.Rmc2ndState
                Case RemoconState.none, RemoconState.My2nd
                    Dim rmc As FixedRemoteController = GetSelect2ndRm()
                    If rmc Is Nothing Then
                        _changingState.Rmc2nd = Nothing
                        _changingState.Rmc2ndState = RemoconState.none
                        If _changingState.WirelessOwner = TimerWirelessOwner.My2ndRmc Then
                            _changingState.WirelessOwner = TimerWirelessOwner.none
                            _changingState.Wireless = Nothing
                        End If
                    Else
                        _changingState.Rmc2nd = rmc
                        _changingState.Rmc2ndState = RemoconState.My2nd
                        If _changingState.WirelessOwner = TimerWirelessOwner.My2ndRmc AndAlso Not rmc.ExceptKey = 3 Then
                            _changingState.WirelessOwner = TimerWirelessOwner.none
                            _changingState.Wireless = Nothing
                        End If
                    End If
            End Select
        End If

        doubleIRCheck()

        '2015/01/27 リモコンの水平垂直座標、発信機の座標情報の再表示
        '現在選択しているリモコン情報を取得する
        RefreshWirelessRC(GetSelect2ndRm(), True)

    End Sub

    ''' <summary>
    ''' Flags the case where both the first and second remote are wireless. The check runs in design
    ''' mode, or when the unit type is neither RAC nor IMS.
    ''' </summary>
    Private Sub doubleIRCheck()
        'OPPR_D1505:RAC用は二重発光判定なし Izmの設定名と発光間隔の判定なしがstringtableにもない
        If _isDesign OrElse
                (Not _utype.RAC AndAlso Not _utype.IMS) Then

            Dim rm1st As FixedRemoteController = GetSelect1stRm()
            Dim rm2nd As FixedRemoteController = GetSelect2ndRm()

            Dim doubleIRError As Boolean = False
            If rm1st IsNot Nothing AndAlso rm2nd IsNot Nothing Then
                If rm1st.IsWireless AndAlso rm2nd.IsWireless Then
                    doubleIRError = True
                End If
            End If

            If doubleIRError Then
                ' While the error icons are shown, both combos are narrowed to a fixed 245.
                ' Otherwise they are restored to _remoteComboWidth.
                _rmHeaderC1Combo.Width = 245
                _rmFollwerC1Combo.Width = 245
                _headerErrorPicture.Show()
                _follwerErrorPicture.Show()

                Dim toolTipMessage As String = MyBase.getString("D0063M0213")

                _toolTip.SetToolTip(_headerErrorPicture, toolTipMessage)
                _toolTip.SetToolTip(_follwerErrorPicture, toolTipMessage)
            Else
                _rmHeaderC1Combo.Width = _remoteComboWidth
                _rmFollwerC1Combo.Width = _remoteComboWidth
                _headerErrorPicture.Hide()
                _follwerErrorPicture.Hide()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ignored in follower mode. Checking the box selects the first timer if there is one, and
    ''' unchecking it clears the selection.
    ''' </summary>
    Private Sub _ctlScheduleCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _scheduleCheckBox.CheckedChanged
        If Not _ctlFollowerRadioButton.Checked Then
            SetComboBoxEnabled(_scheduleComboBox, _scheduleCheckBox.Checked)
            If _scheduleCheckBox.Checked = False Then
                _scheduleComboBox.SelectedIndex = -1
            Else
                If _scheduleComboBox.Items.Count >= 1 Then
                    _scheduleComboBox.SelectedIndex = 0
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' 優先リモコン設定時の条件を確認
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub checkGroupRcCondition()

        ' With no group selected, _changeFirstGroup is True only if a group name was recorded in
        ' _changeHeadRm2ndGroupName. The other three flags are cleared and nothing more is done.
        If _groupComboBox.SelectedItem Is Nothing OrElse _groupComboBox.SelectedItem = "" Then

            '優先リモコン設定時の条件を確認
            If _changeHeadRm2ndGroupName = "" Then
                _changeFirstGroup = False
            Else
                _changeFirstGroup = True
            End If

            _changeGroupUseRm2nd = False
            _changeGroupRm2ndHeader = False
            _changeGroupRm2ndFollowrer = False
            Return

        ElseIf _groupComboBox.SelectedItem = _changeHeadRm2ndGroupName Then
            ' These resets are followed by the same scan below. That scan sets _changeFirstGroup
            ' to True and recomputes the other three flags for this group.
            _changeFirstGroup = False

            _changeGroupUseRm2nd = False
            _changeGroupRm2ndHeader = False
            _changeGroupRm2ndFollowrer = False
        End If

        Dim groupName As String = CType(_groupComboBox.SelectedItem, String)

        Dim rc1st As String = ""
        Dim rc2nd As String = ""

        'フォロワー側が１台でも親機に2台めリモコンを設定
        Dim use2nd As Boolean = False

        'ユニットの２台目を優先しないか
        Dim exRm2nd As Boolean = False

        ' Uses the same priority as the group selection handler (indoor units first, then
        ' ventilators), but without FlexAir units, schedule or fan speed.
        Dim list = CurrentDocument.IndoorUnitGroups.GetIndoorUnitList(groupName, _tubingSystemCopyKey)
        For Each iu As IndoorUnit In list
            If _activeSystem Is Nothing OrElse iu.TubingSystem Is Nothing Then Continue For

            If iu.GroupControl = GlobalModule.GroupControlStats.Header Then

                If iu.RemoteControllers.Count > 0 Then
                    rc1st = iu.RemoteControllers(0).ModelNumber

                    If iu.RemoteControllers.Count = 2 Then
                        rc2nd = iu.RemoteControllers(1).ModelNumber
                        use2nd = True
                        exRm2nd = If(Me._thisUnitKey = iu.Key AndAlso _activeSystem.Key = iu.TubingSystem.Key, False, True)
                    End If
                End If

            ElseIf iu.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                'フォロワーはスケジュールがない
                If iu.RemoteControllers.Count > 0 Then
                    rc2nd = iu.RemoteControllers(0).ModelNumber
                    exRm2nd = If(Me._thisUnitKey = iu.Key AndAlso _activeSystem.Key = iu.TubingSystem.Key, False, True)
                End If
            End If
        Next

        If rc1st = "" Then
            Dim listV As List(Of Ventilator) = CurrentDocument.IndoorUnitGroups.GetVentilatorList(groupName, 0)
            For Each vu As Ventilator In listV
                If vu.GroupControl = GlobalModule.GroupControlStats.Header Then
                    If vu.RemoteControllers.Count > 0 Then
                        rc1st = vu.RemoteControllers(0).ModelNumber

                        If vu.RemoteControllers.Count = 2 Then
                            rc2nd = vu.RemoteControllers(1).ModelNumber
                            exRm2nd = True
                        End If

                    End If

                ElseIf vu.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                    If vu.RemoteControllers.Count > 0 Then
                        rc2nd = vu.RemoteControllers(0).ModelNumber
                        exRm2nd = True
                    End If
                End If

            Next
        Else

            Dim listV As List(Of Ventilator) = CurrentDocument.IndoorUnitGroups.GetVentilatorList(groupName, 0)

            For Each vu As Ventilator In listV

                If vu.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                    If vu.RemoteControllers.Count > 0 Then
                        rc2nd = vu.RemoteControllers(0).ModelNumber
                        exRm2nd = True
                    End If
                End If

            Next

        End If

        '優先リモコン設定時の条件を確認
        _changeFirstGroup = True
        ' The flags are set only when the group yields both a header remote and a second remote.
        ' Example: a header with two remotes on another unit gives _changeGroupUseRm2nd,
        ' _changeGroupRm2ndHeader and _changeGroupRm2ndFollowrer all True.
        If (rc1st <> "" AndAlso rc2nd <> "") Then
            _changeGroupUseRm2nd = True
            _changeGroupRm2ndHeader = use2nd
            _changeGroupRm2ndFollowrer = exRm2nd
        Else
            _changeGroupUseRm2nd = False
            _changeGroupRm2ndHeader = False
            _changeGroupRm2ndFollowrer = False

        End If

    End Sub

#End Region

End Class
