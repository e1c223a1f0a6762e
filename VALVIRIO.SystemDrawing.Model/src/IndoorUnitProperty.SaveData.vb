' Writes the settings shown in the indoor-unit property dialog back into each selected indoor
' unit. SaveData returns early while the dialog is disabled or still loading, and hands the whole
' job to SaveData_JpCustom when _jpCustom is set. Otherwise it first removes comments on the
' active system that are not enabled for the typical outdoor unit. It then copies room, model, fan
' speed, group control, remote controllers, capacities, temperatures, pipe, PMV, duct, accessory
' and FlexAir data into every unit, reading the dialog controls and the working copy in
' _indoorUnit. Group changes are found by comparing the dialog against _groupNameBack and
' _groupControlBack.
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing

Partial Public Class IndoorUnitProperty
    Inherits DialogBaseBase

    Public Sub SaveData(ByVal selection As List(Of IndoorUnit), ByVal updateGroup As Boolean)
        ' Nothing is written while the dialog is disabled or still filling its controls; otherwise
        ' the handlers that fire during loading would push half-loaded values into the units.
        If Not _isEnabled Then Return
        If _dataLoading Then Return

        ' The custom path replaces everything below, including the closing _calcActual call, so
        ' changes to the common path do not reach it.
        If _jpCustom Then
            SaveData_JpCustom(selection, updateGroup)
            Exit Sub
        End If

        ' The comment purge runs only for a non-empty selection; the per-unit loop then does
        ' nothing for an empty list, but the final _calcActual call still runs.
        If selection.Count > 0 Then
            Dim lcDetailData As FixedDatas.LCDetailData = Nothing
            Dim dOuId As Integer = -1
            Dim dIuId As Integer = -1
            If _activeSystem IsNot Nothing Then
                If _activeSystem.OutdoorUnits.Any Then
                    ' The master key of the typical outdoor unit is one of the two keys used to
                    ' look up the LC detail data.
                    dOuId = _activeSystem.OutdoorUnits.Typical.Master.Key
                End If
                If selection.Any Then
                    ' The first selected unit's model key stands for the whole selection in the
                    ' lookup, so a mixed selection is judged by its first entry.
                    dIuId = selection.FirstOrDefault().Master(False).Key
                End If
                ' Comments are cleared only when there is a selection, an active system with a
                ' page and LC detail data; dOuId and dIuId stay -1 when there is no outdoor unit
                ' or no selected model.
                If _activeSystem.GetLCDetailData(lcDetailData, dOuId, dIuId) AndAlso _activeSystem.SdoPage IsNot Nothing Then
                    '既に適用されているコメントは開放する
                    Dim typicalOutdoor = _activeSystem.OutdoorUnits.Typical
                    ' The matches are copied into their own list before any removal, because
                    ' removing from _activeSystem.Comments while the lazy Where query still
                    ' enumerates it would break that enumeration.
                    Dim comments As New List(Of Comment)
                    comments.AddRange(_activeSystem.Comments.
                                      Where(Function(item)
                                                ' A comment is kept for removal when IsEnableCommnet
                                                ' reports it as not valid for the typical outdoor
                                                ' unit, so comments that still apply stay in place.
                                                Return Not item.IsEnableCommnet(typicalOutdoor)
                                            End Function))
                    Dim sdoPageA As SdoPage = _activeSystem.SdoPage
                    For Each targetComment As Comment In comments
                        ' Shapes are removed from the page only for comments that were drawn, but
                        ' each selected comment leaves the collection whether or not it had a
                        ' shape.
                        If targetComment.Shape IsNot Nothing Then
                            ' LeadLine is cleared only when its shape was really removed from the
                            ' page.
                            If GlobalModule.SafelyRemoveShape(sdoPageA.Shapes, targetComment.LeadLine) Then
                                targetComment.LeadLine = Nothing
                            End If
                            GlobalModule.SafelyRemoveShape(sdoPageA.Shapes, targetComment.Shape)
                            GlobalModule.SafelyRemoveShape(sdoPageA.Shapes, targetComment.ImageShape)
                        End If
                        _activeSystem.Comments.Remove(targetComment)
                    Next
                    ' The information layer is redrawn once, after all removals, rather than once
                    ' per comment.
                    _activeSystem.Drawing.RefreshInformationLayer(False, False)
                End If
            End If
        End If

        For i As Integer = 0 To selection.Count - 1
            Dim i_Selecteditem As IndoorUnit = selection(i)

            ' RefreshR32Info is given the active system so that the room's data is recalculated
            ' for the system it now belongs to.
            i_Selecteditem.Room = GetSelectRoom()    'SetRoomInfo()より前に設定するようにする
            If i_Selecteditem.Room IsNot Nothing Then
                i_Selecteditem.Room.RefreshR32Info(_activeSystem, False, Nothing)
            End If
            i_Selecteditem.MasterDivision = GetSelectType() 'SetRoomInfo()より前に設定するようにする
            ' The model is set after the type so that GetSelectModel's choice is stored on a unit
            ' that already carries the matching division.
            i_Selecteditem.Master(False) = GetSelectModel()

            i_Selecteditem.UnitName = _iuNameTextBox.Text
            ' With an empty fan-speed list both fan fields keep their old values; the selected
            ' item is cast straight to FanSpeeds.
            If _fanSpeedComboBox.Items.Count > 0 Then
                i_Selecteditem.FanSpeed = CType(_fanSpeedComboBox.SelectedItem, FanSpeeds)
                i_Selecteditem.FanSpeedDetail = _fanSpeed
            End If

            '-----------ここにグループの操作部分がある事になった
            If updateGroup Then
                ' New group names are registered only in design mode; because this runs once per
                ' selected unit, the ContaintsName check stops the same name from being added
                ' twice.
                If _isDesign Then
                    If _ctlHeaderRadioButton.Checked Then
                        '新しいグループに変わる
                        If Not CurrentDocument.IndoorUnitGroups.ContaintsName(_groupComboBox.Text) Then
                            '新しいグループ名の場合、登録する
                            CurrentDocument.IndoorUnitGroups.AddNewName(_groupComboBox.Text)
                        End If
                    End If
                End If
                ' groupchaned marks that the group named in _groupNameBack must be dissolved once
                ' the mode handling below has finished.
                Dim groupchaned As Boolean = False
                ' Select Case True takes the first checked radio button, in the order individual,
                ' header, follower; if none is checked, group membership stays as it was.
                Select Case True
                    Case _ctlIndividualRadioButton.Checked
                        '単体制御選択時

                        '単体制御
                        If i_Selecteditem.GroupControl <> GroupControlStats.Individual Then
                            '変わってたら、単体制御に変える
                            i_Selecteditem.GroupControl = GroupControlStats.Individual
                            i_Selecteditem.GroupName = String.Empty
                            ' A unit that belonged to a group triggers the dissolve step below;
                            ' one that had no group only has its centralization address cleared
                            ' and the controller address refreshed.
                            If _groupNameBack <> String.Empty Then
                                groupchaned = True
                            Else
                                i_Selecteditem.Address.CentralizationAddress = ""
                                CentralControl.UpdateControllerAddress(i_Selecteditem)
                            End If
                        End If
                    Case _ctlHeaderRadioButton.Checked
                        '群管理選択時
                        If _groupComboBox.Text <> String.Empty Then
                            '群管理変える
                            i_Selecteditem.GroupControl = GroupControlStats.Header
                            ' Keeping the same group name only rewrites the name; no member or
                            ' registry changes are needed.
                            If _groupNameBack = _groupComboBox.Text Then
                                i_Selecteditem.GroupName = _groupComboBox.Text
                            Else
                                '群名が変わってたら
                                If i_Selecteditem.TubingSystem IsNot Nothing Then
                                    ''別の配管系統に入っている時
                                    If _groupControlBack = GroupControlStats.Header Then
                                        '持ってる群に影響がある場合
                                        Dim iul = CurrentDocument.IndoorUnitGroups.GetIndoorUnitList(i_Selecteditem.GroupName, i_Selecteditem.TubingSystem.Key)
                                        ' Both lists are keyed by the unit's old group name,
                                        ' because GroupName is not overwritten until after the
                                        ' followers have been gathered.
                                        Dim vul = CurrentDocument.IndoorUnitGroups.GetVentilatorList(i_Selecteditem.GroupName, i_Selecteditem.TubingSystem.Key)
                                        ' Followers in the unit's own tubing system that carry the
                                        ' old name are added to the members the registry already
                                        ' returned for that system key.
                                        For Each iu As IndoorUnit In i_Selecteditem.TubingSystem.IndoorUnits
                                            If iu.GroupControl = GroupControlStats.Follwer Then
                                                If iu.GroupName = i_Selecteditem.GroupName Then
                                                    iul.Add(iu)
                                                End If
                                            End If
                                        Next
                                        For Each vu As Ventilator In i_Selecteditem.TubingSystem.Ventilators
                                            If vu.GroupControl = GroupControlStats.Follwer Then
                                                If vu.GroupName = i_Selecteditem.GroupName Then
                                                    vul.Add(vu)
                                                End If
                                            End If
                                        Next
                                        ' The rename happens only after the member lists are
                                        ' built, since the lists were looked up with the old name.
                                        i_Selecteditem.GroupName = _groupComboBox.Text
                                        ' tsl collects each distinct tubing system touched by the
                                        ' rename so that its control wiring can be redrawn once.
                                        Dim tsl As New List(Of TubingSystem)
                                        For Each l_iu As IndoorUnit In iul
                                            l_iu.GroupName = _groupComboBox.Text
                                            If Not tsl.Contains(l_iu.TubingSystem) Then
                                                tsl.Add(l_iu.TubingSystem)
                                            End If
                                        Next
                                        For Each l_vu As Ventilator In vul
                                            l_vu.GroupName = _groupComboBox.Text
                                            If Not tsl.Contains(l_vu.OwnerCollection.TubingSystem) Then
                                                tsl.Add(l_vu.OwnerCollection.TubingSystem)
                                            End If
                                        Next

                                        ' Outside design mode, control wires are redrawn for every
                                        ' other affected tubing system; the unit's own system is
                                        ' skipped here.
                                        If Not _isDesign Then
                                            For Each l_ts As TubingSystem In tsl
                                                If l_ts IsNot i_Selecteditem.TubingSystem Then
                                                    l_ts.Drawing.RefreshControlWire()
                                                End If
                                            Next
                                        End If
                                        ' After the header and all of its members have moved to
                                        ' the new name, the old name is taken out of the group
                                        ' registry.
                                        CurrentDocument.IndoorUnitGroups.Remove(_groupNameBack)
                                    Else
                                        ' A unit that was not a header joins the new name alone,
                                        ' and its centralization address is cleared so the
                                        ' controller address is worked out again.
                                        i_Selecteditem.GroupName = _groupComboBox.Text
                                        i_Selecteditem.Address.CentralizationAddress = ""
                                        CentralControl.UpdateControllerAddress(i_Selecteditem)
                                    End If
                                Else
                                    '適用前でグループ管理の画面を開いてから適用する場合はこちら
                                    If _groupControlBack = GroupControlStats.Header Then
                                        ' With no tubing system, members are looked up with key -1
                                        ' and only the registry lists are renamed; no control
                                        ' wires are redrawn on this path.
                                        Dim iul = CurrentDocument.IndoorUnitGroups.GetIndoorUnitList(i_Selecteditem.GroupName, -1)
                                        Dim vul = CurrentDocument.IndoorUnitGroups.GetVentilatorList(i_Selecteditem.GroupName, -1)
                                        i_Selecteditem.GroupName = _groupComboBox.Text
                                        For Each l_iu As IndoorUnit In iul
                                            l_iu.GroupName = _groupComboBox.Text
                                        Next
                                        For Each l_vu As Ventilator In vul
                                            l_vu.GroupName = _groupComboBox.Text
                                        Next
                                        CurrentDocument.IndoorUnitGroups.Remove(_groupNameBack)
                                    Else
                                        ' A non-header unit without a tubing system simply takes
                                        ' the new name, and no address is reset.
                                        i_Selecteditem.GroupName = _groupComboBox.Text
                                    End If

                                End If
                            End If
                        Else
                            '項目を何も選択しない場合は単体制御
                            i_Selecteditem.GroupControl = GroupControlStats.Individual
                            ' An empty group box demotes the unit to individual control and clears
                            ' its address, in the same way as the individual radio button.
                            i_Selecteditem.GroupName = ""
                            i_Selecteditem.Address.CentralizationAddress = ""
                            CentralControl.UpdateControllerAddress(i_Selecteditem)
                        End If
                    Case _ctlFollowerRadioButton.Checked
                        '追従選択時
                        If _groupComboBox.SelectedItem Is Nothing Then
                            '群がない場合　「室内機を選択してください」と表示していると同じことなので単体選択する
                            i_Selecteditem.GroupControl = GroupControlStats.Individual
                            ' The centralization address is reset only when there was no previous
                            ' group; a previous group sets groupchaned at the end of this case
                            ' instead.
                            i_Selecteditem.GroupName = ""
                            If _groupNameBack = String.Empty Then
                                i_Selecteditem.Address.CentralizationAddress = ""
                                CentralControl.UpdateControllerAddress(i_Selecteditem)
                            End If
                        Else
                            '群からを選択するようになった
                            '追従に変える
                            i_Selecteditem.GroupControl = GroupControlStats.Follwer
                            ' The follower's group name comes from SelectedItem, whereas the
                            ' header branch reads the box's Text.
                            i_Selecteditem.GroupName = CType(_groupComboBox.SelectedItem, String)
                            '同期する設定する
                            If _activeSystem IsNot Nothing Then
                                If _activeSystem.Document IsNot Nothing Then
                                    If _activeSystem.Document.IndoorUnitGroups IsNot Nothing Then
                                        ' The header is looked up with key -1, and its
                                        ' centralization address is copied only when that header
                                        ' is an indoor unit, so a follower shares its header's
                                        ' address.
                                        Dim headUnit = _activeSystem.Document.IndoorUnitGroups.GetHeaderUnit(i_Selecteditem.GroupName, -1)
                                        If headUnit IsNot Nothing AndAlso GetObjectType(headUnit) = ObjectTypeKeys.室内機 Then
                                            Dim headAdd = CType(headUnit, IndoorUnit).Address.CentralizationAddress
                                            i_Selecteditem.Address.CentralizationAddress = headAdd
                                            CentralControl.UpdateControllerAddress(i_Selecteditem)
                                        End If
                                    End If
                                End If
                            End If
                            ' For LC units the follower imports the header's fan speed detail,
                            ' overwriting the value set from _fanSpeed above.
                            If _utype.LC Then
                                Dim headUnit = _activeSystem.Document.IndoorUnitGroups.GetHeaderUnit(i_Selecteditem.GroupName, -1)
                                If GetObjectType(headUnit) = ObjectTypeKeys.室内機 Then
                                    i_Selecteditem.FanSpeedDetail.Import(CType(headUnit, IndoorUnit).FanSpeedDetail)
                                End If

                            End If
                        End If
                        ' Any follower choice sets groupchaned whenever a previous group name
                        ' exists, whichever group was picked.
                        If _groupNameBack <> String.Empty Then
                            groupchaned = True
                        End If
                End Select

                If groupchaned Then
                    ' Dissolving the old group: its group control is reset, every member found in
                    ' the registry and among the followers in this unit's tubing system becomes
                    ' individual with no name, and the name is finally removed.
                    CurrentDocument.IndoorUnitGroups.ResetGroupControl(_groupNameBack)
                    '変わってる
                    Dim iul = CurrentDocument.IndoorUnitGroups.GetIndoorUnitList(_groupNameBack, If(i_Selecteditem.TubingSystem Is Nothing, -1, i_Selecteditem.TubingSystem.Key))
                    Dim vul = CurrentDocument.IndoorUnitGroups.GetVentilatorList(_groupNameBack, If(i_Selecteditem.TubingSystem Is Nothing, -1, i_Selecteditem.TubingSystem.Key))
                    If i_Selecteditem.TubingSystem IsNot Nothing Then
                        For Each iu As IndoorUnit In i_Selecteditem.TubingSystem.IndoorUnits
                            If iu.GroupControl = GroupControlStats.Follwer Then
                                If iu.GroupName = _groupNameBack Then
                                    iul.Add(iu)
                                End If
                            End If
                        Next
                        For Each vu As Ventilator In i_Selecteditem.TubingSystem.Ventilators

                            If vu.GroupControl = GroupControlStats.Follwer Then
                                If vu.GroupName = _groupNameBack Then
                                    vul.Add(vu)
                                End If
                            End If

                        Next
                    End If
                    Dim tsl As New List(Of TubingSystem)

                    For Each l_iu As IndoorUnit In iul
                        l_iu.GroupName = String.Empty
                        l_iu.GroupControl = GroupControlStats.Individual
                        ' Members without a tubing system are reset but are not added to the
                        ' redraw list.
                        If l_iu.TubingSystem IsNot Nothing AndAlso
                            Not tsl.Contains(l_iu.TubingSystem) Then
                            tsl.Add(l_iu.TubingSystem)
                        End If
                    Next
                    For Each l_vu As Ventilator In vul
                        l_vu.GroupName = String.Empty
                        l_vu.GroupControl = GroupControlStats.Individual
                        ' Ventilators are added to tsl only when they have an owner collection,
                        ' which supplies their tubing system.
                        If l_vu.OwnerCollection IsNot Nothing AndAlso
                            Not tsl.Contains(l_vu.OwnerCollection.TubingSystem) Then
                            tsl.Add(l_vu.OwnerCollection.TubingSystem)
                        End If
                    Next
                    If Not _isDesign Then
                        For Each l_ts As TubingSystem In tsl
                            If l_ts IsNot i_Selecteditem.TubingSystem Then
                                l_ts.Drawing.RefreshControlWire()
                            End If
                        Next
                    End If
                    CurrentDocument.IndoorUnitGroups.Remove(_groupNameBack)
                End If
                '-----------------------------------------------------------------------------
                Select Case i_Selecteditem.GroupControl
                    ' Remote controllers are rebuilt from scratch: a DX-kit model with a bundled
                    ' controller uses that one, otherwise the first controller chosen in the
                    ' dialog is used, if any.
                    Case GroupControlStats.Individual, GroupControlStats.Header
                        Dim mit = i_Selecteditem.Master(False)
                        Dim selectDxKitVRV As FixedRemoteController = Nothing
                        Dim selectRm As FixedRemoteController = Nothing
                        i_Selecteditem.RemoteControllers.Clear()
                        If mit Is Nothing = False Then
                            If mit.IncludeRemoteController Is Nothing = False Then
                                If mit.IsDxKit Then
                                    selectDxKitVRV = mit.IncludeRemoteController
                                End If
                            End If
                        End If
                        If selectDxKitVRV IsNot Nothing Then
                            i_Selecteditem.RemoteControllers.Add(selectDxKitVRV)
                        Else
                            selectRm = GetSelect1stRm()
                            If selectRm IsNot Nothing Then
                                i_Selecteditem.RemoteControllers.Add(selectRm)
                            End If
                        End If
                        ' A second controller is added only when exactly one primary exists and it
                        ' is not the case that the group uses a second controller whose head
                        ' choice is unchanged; for example _useGroupRm2nd True with
                        ' _changeHeadRm2nd False adds none.
                        If Not (_useGroupRm2nd AndAlso Not _changeHeadRm2nd) AndAlso i_Selecteditem.RemoteControllers.Count = 1 Then
                            selectRm = GetSelect2ndRm()
                            If selectRm IsNot Nothing Then
                                '2次リモコンがある場合は追加
                                i_Selecteditem.RemoteControllers.Add(selectRm)
                            End If
                        End If
                    ' Followers get no primary controller; a second one is added when neither the
                    ' group nor the header uses one, or when the group changed first without a
                    ' group second controller.
                    Case GroupControlStats.Follwer
                        Dim selectRm As FixedRemoteController = Nothing
                        i_Selecteditem.RemoteControllers.Clear()
                        If Not _useGroupRm2nd AndAlso Not _useHeaderRm2nd Then
                            selectRm = GetSelect2ndRm()
                            If selectRm IsNot Nothing Then
                                '2次リモコンがある場合は追加
                                i_Selecteditem.RemoteControllers.Add(selectRm)
                            End If
                        ElseIf _changeFirstGroup And Not _changeGroupUseRm2nd Then
                            selectRm = GetSelect2ndRm()
                            If selectRm IsNot Nothing Then
                                '2次リモコンがある場合は追加
                                i_Selecteditem.RemoteControllers.Add(selectRm)
                            End If

                        End If
                End Select

                ' The schedule timer, like the group and controller data, is written only when
                ' updateGroup is True.
                i_Selecteditem.ScheduleTimer = GetSelectTimer()
            End If
            ' Required cooling is zero only for a heat-only unit with no room; for example
            ' heat-only with a room still takes the control's value through DtoBCapa.
            If _isHeatOnly AndAlso _noRoom Then
                i_Selecteditem.RequiredCooling = 0
            Else
                i_Selecteditem.RequiredCooling = DtoBCapa(TextTools.GetNumValue(_requiredCoolingNumericUpDown, False))
            End If
            ' Sensible load is zero only when there is no room and either the sensible check is
            ' off or the unit is heat-only; every other case reads the control.
            If _noCheckSens OrElse _isHeatOnly Then
                If _noRoom Then
                    i_Selecteditem.RequiredSensible = 0
                Else
                    i_Selecteditem.RequiredSensible = DtoBCapa(TextTools.GetNumValue(_requiredSebsibleNumericUpDown, False))
                End If
            Else
                i_Selecteditem.RequiredSensible = DtoBCapa(TextTools.GetNumValue(_requiredSebsibleNumericUpDown, False))
            End If

            ' Required heating mirrors the cooling rule: zero only for a cooling-only unit with no
            ' room.
            If _isCoolingOnly AndAlso _noRoom Then
                i_Selecteditem.RequiredHeating = 0
            Else
                i_Selecteditem.RequiredHeating = DtoBCapa(TextTools.GetNumValue(_requiredHeatingNumericUpDown, False))
            End If


            i_Selecteditem.ExclideAutoSize = _excludeAutoSizeCheckBox.Checked
            ' Dry-bulb and wet-bulb values go through DtoBTemp, while relative humidity is stored
            ' as read, with no unit conversion.
            i_Selecteditem.Temperature.DB.Cooling = DtoBTemp(TextTools.GetNumValue(_dbCoolingUpDown, True))
            i_Selecteditem.Temperature.WB.Cooling = DtoBTemp(TextTools.GetNumValue(_wbCoolingUpDown, True))
            i_Selecteditem.Temperature.RH.Cooling = TextTools.GetNumValue(_rhCoolingUpDown, True)
            i_Selecteditem.Temperature.DB.Heating = DtoBTemp(TextTools.GetNumValue(_dbHeatingUpDown, True))
            ' Pipe values go onto the connected tube when one exists; otherwise they are kept in
            ' the unit's ForDesign fields.
            Dim connectTube = i_Selecteditem.GetConnectTube()
            If connectTube IsNot Nothing Then
                connectTube.Length = DtoBLength(TextTools.GetNumValue(_pipeLengthNumUpDown, True))
                connectTube.EquivalentCoef = TextTools.GetNumValue(_equivalentRatioUpDown, True)
                ' CInt rounds to the nearest integer and sends halves to the even one, so 2.5
                ' bends become 2 and 3.5 become 4.
                connectTube.BendCountNormal = CInt(TextTools.GetNumValue(_bendCountNormalUpDown, True))
                connectTube.BendCountLong = CInt(TextTools.GetNumValue(_bendCountLongUpDown, True))
                connectTube.EquivalentLength = DtoBLength(TextTools.GetNumValue(_equivalentLengthUpDown, True))
            Else
                i_Selecteditem.ForDesignPipeLength = DtoBLength(TextTools.GetNumValue(_pipeLengthNumUpDown, True))
                i_Selecteditem.ForDesignEquivalentRatio = TextTools.GetNumValue(_equivalentRatioUpDown, True)
                i_Selecteditem.ForDesignBendCount = CInt(TextTools.GetNumValue(_bendCountNormalUpDown, True))
                i_Selecteditem.ForDesignLongBendCount = CInt(TextTools.GetNumValue(_bendCountLongUpDown, True))
                i_Selecteditem.ForDesignEquivalentLength = DtoBLength(TextTools.GetNumValue(_equivalentLengthUpDown, True))
            End If

            ' The automatic-elevation flag comes from the working copy, while the elevation itself
            ' is read from the control and converted with DtoBLength.
            i_Selecteditem.IsAutomaticElevation = _indoorUnit.IsAutomaticElevation
            i_Selecteditem.Elevation = DtoBLength(TextTools.GetNumValue(_elevationNumericUpDown, False))

            If updateGroup Then
                'PMV接続に関しての処理
                Dim bl As Boolean = False
                ' PMV is allowed only when the model, the calculated tubing system and its
                ' division all exist and the model reports itself connectable; otherwise all PMV
                ' fields are zeroed.
                If i_Selecteditem.Master(False) IsNot Nothing AndAlso _calcTubingSystem IsNot Nothing _
                    AndAlso _calcTubingSystem.SystemDivision IsNot Nothing Then
                    bl = i_Selecteditem.Master(False).ConnectablePMV(_calcTubingSystem.SystemDivision)
                End If
                If bl Then
                    i_Selecteditem.PMVConnect = _pmvKitConnectCheckBox.Checked
                    ' When the PMV box is unchecked, elevation and pipe length are set to zero so
                    ' no stale distances remain.
                    If i_Selecteditem.PMVConnect Then
                        i_Selecteditem.PMVElevation = DtoBLength(TextTools.GetNumValue(_pmvKitElevationNumericUpDown, False))
                        i_Selecteditem.PMVtoIULength = DtoBLength(TextTools.GetNumValue(_pmvKitPipeNumericUpDown, False))
                    Else
                        i_Selecteditem.PMVElevation = 0
                        i_Selecteditem.PMVtoIULength = 0
                    End If
                Else
                    i_Selecteditem.PMVConnect = False
                    i_Selecteditem.PMVElevation = 0
                    i_Selecteditem.PMVtoIULength = 0
                End If

            End If
            ' Without duct calculation, the duct fields are reset and DuctResult gets a new empty
            ' result; ShowBlowoff is left unchanged.
            If _isDuctCalc Then
                i_Selecteditem.ShowBlowoff = _blowoffCheck.Checked
                i_Selecteditem.Highsensible = _hiSensibleCheck.Checked
                i_Selecteditem.RequireAirVolume = _unitSet.UnitToBaseUnit(PhysicalUnitType.AirFlow, TextTools.GetNumValue(_airVolumeNum, False))
                i_Selecteditem.RequireStaticPressure = _unitSet.UnitToBaseUnit(PhysicalUnitType.Pressure, TextTools.GetNumValue(_staticPressureNum, False))
                i_Selecteditem.DuctResult = _indoorUnit.DuctResult
            Else
                i_Selecteditem.Highsensible = False
                i_Selecteditem.RequireAirVolume = 0D
                i_Selecteditem.RequireStaticPressure = 0D
                i_Selecteditem.DuctResult = New DuctCalcResult
            End If

            i_Selecteditem.DxCorrect_Cool = _dxCorrectCoolCheck.Checked
            i_Selecteditem.DxCorrect_Heat = _dxCorrectHeatCheck.Checked
            ' The rotation is stored with its sign flipped, so 90 in the control is saved as -90.
            i_Selecteditem.RotateAngle = CInt(TextTools.GetNumValue(_rotationUpDown, False) * -1)

            If _indoorUnit IsNot Nothing Then
                ' Accessories are rebuilt from the working copy on each pass rather than merged.
                i_Selecteditem.Accessories.Clear()
                If Not _isDesign Then
                    '共通更新の
                    'TCCの場合、自動削除される（共通）
                    If _utype.LC Then
                        ' For LC units outside design mode, TCC links are removed from the working
                        ' copy before copying: in SplitSingle systems only from followers, in
                        ' other LC types from every unit that is not a header.
                        If _indoorUnit.Accessories.Where(Function(item) item.IsTCCLink).Any Then
                            If i_Selecteditem.TubingSystem.LcType = LCType.SplitSingle Then
                                If i_Selecteditem.GroupControl = GroupControlStats.Follwer Then
                                    _indoorUnit.RemoveTCCLinks()
                                End If
                            Else
                                If i_Selecteditem.GroupControl <> GroupControlStats.Header Then
                                    _indoorUnit.RemoveTCCLinks()
                                End If
                            End If
                        End If
                    End If

                End If

                ' The copy runs after the possible TCC removal, so removed links never reach the
                ' selected unit.
                For Each tmitto In _indoorUnit.Accessories
                    i_Selecteditem.Accessories.Add(tmitto)
                Next
                i_Selecteditem.RoomWithin710mofLD = _indoorUnit.RoomWithin710mofLD
                If updateGroup Then
                    If _activeSystem IsNot Nothing Then
                        i_Selecteditem.SetDxInnerTubes(False, 0) 'I型二重管の配管地点を削除して、rerenderallの中で配管し直しをする
                    End If

                    ' Only DX detail tube keys that the unit already has are overwritten; keys
                    ' present only in the working copy are not added.
                    For Each item In _indoorUnit.DxDetailTubes
                        If i_Selecteditem.DxDetailTubes.ContainsKey(item.Key) Then
                            i_Selecteditem.DxDetailTubes(item.Key) = item.Value
                        End If
                    Next
                    ' Control names are reset and copied first, and elevations are then derived
                    ' from the unit's Elevation, which was set from the control earlier in this
                    ' pass.
                    i_Selecteditem.ResetDxControlElevationAndNames()
                    i_Selecteditem.DxControlName_1 = _indoorUnit.DxControlName_1
                    i_Selecteditem.DxControlName_2 = _indoorUnit.DxControlName_2
                    i_Selecteditem.DxControlName_3 = _indoorUnit.DxControlName_3
                    i_Selecteditem.DxControlName_4 = _indoorUnit.DxControlName_4
                    i_Selecteditem.DxControlName_5 = _indoorUnit.DxControlName_5
                    i_Selecteditem.DxControlName_6 = _indoorUnit.DxControlName_6
                    i_Selecteditem.RefrectDxElevations(i_Selecteditem.Elevation)
                End If
                If updateGroup Then
                    If i_Selecteditem.TubingSystem IsNot Nothing Then
                        If i_Selecteditem.HasLeakDetector Then
                            ' The room-within flag is recalculated for the unit's tubing system,
                            ' passing True only when the unit has a leak detector.
                            i_Selecteditem.TubingSystem.AutoRoomWithin710mofLD(i_Selecteditem, True)
                        Else

                            i_Selecteditem.TubingSystem.AutoRoomWithin710mofLD(i_Selecteditem, False)
                        End If
                    End If
                End If

            End If

            i_Selecteditem.CeilingPanel = GetSelectPanel()
            ' Corrected capacities follow the operating mode: heat-only zeroes cooling, heat-only
            ' or no sensible check zeroes sensible, and cooling-only zeroes heating.
            If _isHeatOnly Then
                i_Selecteditem.CorrectedCooling = 0
            Else
                i_Selecteditem.CorrectedCooling = _indoorUnit.CorrectedCooling
            End If

            If _isHeatOnly OrElse _noCheckSens Then
                i_Selecteditem.CorrectedSensible = 0
            Else
                i_Selecteditem.CorrectedSensible = _indoorUnit.CorrectedSensible
            End If

            If _isCoolingOnly Then
                i_Selecteditem.CorrectedHeating = 0
            Else
                i_Selecteditem.CorrectedHeating = _indoorUnit.CorrectedHeating
            End If

            i_Selecteditem.AhuImageName = _indoorUnit.AhuImageName
            i_Selecteditem.AhuWidth = _indoorUnit.AhuWidth
            i_Selecteditem.AhuHeight = _indoorUnit.AhuHeight

            ' Inner tubes are cleared and refilled from the working copy, so the unit ends up with
            ' exactly the working copy's keys.
            i_Selecteditem.FlexAirInnerTubes.Clear()
            For Each item In _indoorUnit.FlexAirInnerTubes
                i_Selecteditem.FlexAirInnerTubes.Add(item.Key, item.Value)
            Next
            i_Selecteditem.FlexAirInnerBranch.Clear()
            For Each bra In _indoorUnit.FlexAirInnerBranch
                ' Branches are resolved by key through FixedDatas.Branches, so the unit holds the
                ' catalogue entries rather than the working copy's objects.
                i_Selecteditem.FlexAirInnerBranch.Add(FixedDatas.Branches.Item(bra.Key))
            Next
            ' The header is cleared first so that a working copy without a header leaves the unit
            ' without one.
            i_Selecteditem.FlexAirInnerHeader = Nothing
            If _indoorUnit.FlexAirInnerHeader IsNot Nothing Then
                i_Selecteditem.FlexAirInnerHeader = FixedDatas.HeaderBranches.Item(_indoorUnit.FlexAirInnerHeader.Key)
            End If
            i_Selecteditem.FlexAirUseBranch = _indoorUnit.FlexAirUseBranch
            ' FlexAir units are merged: existing keys are overwritten and new ones added, while
            ' keys present only on the unit are kept.
            For Each au In _indoorUnit.FlexAirUnits
                If i_Selecteditem.FlexAirUnits.ContainsKey(au.Key) Then
                    i_Selecteditem.FlexAirUnits.Item(au.Key) = au.Value
                Else
                    i_Selecteditem.FlexAirUnits.Add(au.Key, au.Value)
                End If
            Next

            ' Both margins are read from their controls and rounded to integers with CInt.
            i_Selecteditem.SensibleMargin = CInt(TextTools.GetNumValue(_sensMarginNum, False))
            i_Selecteditem.CoolingCapasityMargin = CInt(TextTools.GetNumValue(_coolMarginNum, False))
        Next
        ' Runs once after the loop, even for an empty selection, so outdoor tube info is rewritten
        ' for _calcTubingSystem after every unit is updated.
        If _calcActual IsNot Nothing Then _calcActual.SideOverWriteOuTubeInfo(_calcTubingSystem)
    End Sub
End Class
