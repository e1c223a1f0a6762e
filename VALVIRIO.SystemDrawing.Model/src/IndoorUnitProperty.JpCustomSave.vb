' Writes the edits made in an indoor-unit dialog back onto each selected indoor unit and resolves
' remote-controller and panel choices from fixed data. Saving first looks up the LC detail row for
' the system's typical outdoor model and the first selected indoor model. On a match, it records
' that row's key on custom systems and clears comments tied to the typical outdoor units. Each
' selected unit then takes values from the dialog controls and from the working copy held in
' _indoorUnit, including group control, remote controllers, capacities, tubing and FlexAir data.
' Group changes lean on _loadingState, _changingState and _groupNameBack, which hold the load-time
' state, the pending state and the previous group name.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class IndoorUnitProperty
    Inherits VALVIRIO.SystemDrawing.Model.DialogBaseBase


#Region "フィールド"

#End Region

#Region "インナーコントロール"

#End Region

    ''' <summary>
    ''' Does nothing while _jpCustomLoading is set, so control events raised during loading never
    ''' write half-filled values back. With updategroup False, group control, remote controllers,
    ''' timer, PMV and Dx tube data are left untouched on each unit.
    ''' </summary>
    Private Sub SaveData_JpCustom(ByVal selection As List(Of IndoorUnit), ByVal updategroup As Boolean)
        If Not _jpCustomLoading Then
            If selection.Count > 0 Then
                Dim lcDetail As FixedDatas.LCDetailData = Nothing
                ' Stays -1 when there are no outdoor units or no selection, so the lookup below is
                ' still made with a placeholder key.
                Dim outdoorKey As Integer = -1
                Dim indoorKey As Integer = -1
                If _activeSystem IsNot Nothing Then
                    If _activeSystem.OutdoorUnits.Any() Then
                        outdoorKey = _activeSystem.OutdoorUnits.Typical.Master.Key
                    End If
                    If selection.Any() Then
                        ' Only the first selected unit's model is used for the lookup, even when
                        ' several units are selected.
                        indoorKey = selection.FirstOrDefault().Master(False).Key
                    End If
                    ' The comment cleanup and the key update happen only when a matching LC detail
                    ' row is found; otherwise the loop below still runs.
                    If _activeSystem.GetLCDetailData(lcDetail, outdoorKey, indoorKey) Then
                        ' The LC detail key is stored only for custom systems that are not flagged
                        ' LC_DifferCombi.
                        If _activeSystem IsNot Nothing AndAlso _activeSystem.IsCustom AndAlso Not _activeSystem.LC_DifferCombi Then
                            _activeSystem.LCDetailsJPKey = lcDetail.Key
                        End If
                        Dim typicalUnits = _activeSystem.OutdoorUnits.Typical
                        Dim removeComments As New List(Of Comment)
                        ' AddRange copies the matching comments into a separate list, so removing
                        ' them from _activeSystem.Comments below does not change the collection
                        ' being enumerated.
                        removeComments.AddRange(_activeSystem.Comments.Where(Function(cmt) cmt.OwnerObject Is typicalUnits))
                        Dim page As Belnedex.DrawingObjects.SdoPage = _activeSystem.SdoPage
                        ' When the system has no page, the comments are left in place and only
                        ' the selected units below are updated.
                        If page IsNot Nothing Then
                        ' A comment's shapes come off the page only when it has a Shape, but the
                        ' comment itself leaves the system's collection in every case.
                        For Each cmt As Comment In removeComments
                            If cmt.Shape IsNot Nothing Then
                                ' LeadLine is cleared only when its removal from the page
                                ' succeeds.
                                If GlobalModule.SafelyRemoveShape(page.Shapes, cmt.LeadLine) Then
                                    cmt.LeadLine = Nothing
                                End If
                                GlobalModule.SafelyRemoveShape(page.Shapes, cmt.Shape)
                                GlobalModule.SafelyRemoveShape(page.Shapes, cmt.ImageShape)
                            End If
                            _activeSystem.Comments.Remove(cmt)
                        Next
                        ' Redraws the information layer once, after all the typical-unit comments
                        ' are gone.
                        _activeSystem.Drawing.RefreshInformationLayer(False, False)
                        End If
                    End If
                End If
            End If

            ' Each selected unit receives the same dialog values. A multi-selection therefore ends
            ' up with identical settings for every field written here.
            For index As Integer = 0 To selection.Count - 1
                Dim unit As IndoorUnit = selection(index)
                unit.Room = GetSelectRoom()
                unit.MasterDivision = GetSelectType()
                unit.Master(False) = GetSelectModel()
                unit.UnitName = _iuNameTextBox.Text
                ' Fan speed is written only when the combo box has items, so a model with no
                ' fan-speed list keeps its previous FanSpeed and FanSpeedDetail.
                If _fanSpeedComboBox.Items.Count > 0 Then
                    unit.FanSpeed = CType(CInt(_fanSpeedComboBox.SelectedItem), GlobalModule.FanSpeeds)
                    unit.FanSpeedDetail = _fanSpeed
                End If
                Dim tube As Tube
                If updategroup Then
                    Dim resetGroup As Boolean = False
                    Dim groupUnits As List(Of IndoorUnit)
                    Dim groupVentilators As List(Of Ventilator)
                    Dim refreshSystems As List(Of TubingSystem)
                    ' Select Case True takes the first checked radio button, in the order
                    ' individual, header, follower.
                    Select Case True
                        Case _ctlIndividualRadioButton.Checked
                            unit.GroupControl = GlobalModule.GroupControlStats.Individual
                            unit.GroupName = String.Empty
                            ' A unit that was loaded as a group header and is now individual sets
                            ' resetGroup, and its former group is dissolved below. Otherwise only
                            ' its central address is cleared.
                            If _loadingState.GroupCtrl = GlobalModule.GroupControlStats.Header Then
                                resetGroup = True
                            Else
                                unit.Address.CentralizationAddress = ""
                                CentralControl.UpdateControllerAddress(unit)
                            End If
                        Case _ctlHeaderRadioButton.Checked
                            If _groupComboBox.Text <> String.Empty Then
                                unit.GroupControl = GlobalModule.GroupControlStats.Header
                                ' When the group name matches the pending state, only the name is
                                ' set and no members are renamed.
                                If _changingState.GroupName = _groupComboBox.Text Then
                                    unit.GroupName = _groupComboBox.Text
                                ElseIf unit.TubingSystem IsNot Nothing Then
                                    ' A unit that was already the header is renaming its group.
                                    ' Every member found through IndoorUnitGroups, plus the
                                    ' followers of the old name in the unit's own tubing system,
                                    ' moves to the new name.
                                    If _loadingState.GroupCtrl = GlobalModule.GroupControlStats.Header Then
                                        groupUnits = CurrentDocument.IndoorUnitGroups.GetIndoorUnitList(unit.GroupName, unit.TubingSystem.Key)
                                        groupVentilators = CurrentDocument.IndoorUnitGroups.GetVentilatorList(unit.GroupName, unit.TubingSystem.Key)
                                        For Each follower As IndoorUnit In unit.TubingSystem.IndoorUnits
                                            If follower.GroupControl = GlobalModule.GroupControlStats.Follwer AndAlso follower.GroupName = unit.GroupName Then
                                                groupUnits.Add(follower)
                                            End If
                                        Next
                                        For Each vent As Ventilator In unit.TubingSystem.Ventilators
                                            If vent.GroupControl = GlobalModule.GroupControlStats.Follwer AndAlso vent.GroupName = unit.GroupName Then
                                                groupVentilators.Add(vent)
                                            End If
                                        Next
                                        ' The header's own name changes before the loops, which
                                        ' still compare against nothing from it; the members were
                                        ' gathered from the old name above.
                                        unit.GroupName = _groupComboBox.Text
                                        refreshSystems = New List(Of TubingSystem)
                                        For Each groupUnit As IndoorUnit In groupUnits
                                            groupUnit.GroupName = _groupComboBox.Text
                                            If Not refreshSystems.Contains(groupUnit.TubingSystem) Then
                                                refreshSystems.Add(groupUnit.TubingSystem)
                                            End If
                                        Next
                                        For Each groupVent As Ventilator In groupVentilators
                                            groupVent.GroupName = _groupComboBox.Text
                                            If Not refreshSystems.Contains(groupVent.OwnerCollection.TubingSystem) Then
                                                refreshSystems.Add(groupVent.OwnerCollection.TubingSystem)
                                            End If
                                        Next
                                        ' Only other tubing systems have their control wires
                                        ' redrawn, and never in design mode. The unit's own system
                                        ' is skipped here.
                                        If Not _isDesign Then
                                            For Each system As TubingSystem In refreshSystems
                                                If system IsNot unit.TubingSystem Then
                                                    system.Drawing.RefreshControlWire()
                                                End If
                                            Next
                                        End If
                                        ' Drops the old group name entry now that every member
                                        ' carries the new name.
                                        CurrentDocument.IndoorUnitGroups.Remove(_groupNameBack)
                                    Else
                                        ' A unit becoming header for the first time gets the name
                                        ' and loses its central address, so
                                        ' UpdateControllerAddress can recompute it.
                                        unit.GroupName = _groupComboBox.Text
                                        unit.Address.CentralizationAddress = ""
                                        CentralControl.UpdateControllerAddress(unit)
                                    End If
                                End If
                            Else
                                ' Header was chosen with an empty group name, so the unit falls
                                ' back to individual control.
                                unit.GroupControl = GlobalModule.GroupControlStats.Individual
                                unit.GroupName = ""
                                unit.Address.CentralizationAddress = ""
                                CentralControl.UpdateControllerAddress(unit)
                            End If
                        Case _ctlFollowerRadioButton.Checked
                            ' A follower with no group selected in the combo box becomes
                            ' individual. Its central address is cleared only if it was loaded
                            ' without a group name.
                            If _groupComboBox.SelectedItem Is Nothing Then
                                unit.GroupControl = GlobalModule.GroupControlStats.Individual
                                unit.GroupName = ""
                                If _loadingState.GroupName = String.Empty Then
                                    unit.Address.CentralizationAddress = ""
                                    CentralControl.UpdateControllerAddress(unit)
                                End If
                            Else
                                unit.GroupControl = GlobalModule.GroupControlStats.Follwer
                                unit.GroupName = CStr(_groupComboBox.SelectedItem)
                                If _activeSystem IsNot Nothing AndAlso _activeSystem.Document IsNot Nothing AndAlso _activeSystem.Document.IndoorUnitGroups IsNot Nothing Then
                                    ' The header is looked up by group name within the tubing
                                    ' system identified by _tubingSystemCopyKey.
                                    Dim headerUnit As Object = _activeSystem.Document.IndoorUnitGroups.GetHeaderUnit(unit.GroupName, _tubingSystemCopyKey)
                                    ' Only a header that is an indoor unit (ObjectTypeKeys.室内機)
                                    ' passes its central address and fan speed detail to the
                                    ' follower; any other header type passes nothing.
                                    If headerUnit IsNot Nothing AndAlso GlobalModule.GetObjectType(headerUnit) = ObjectTypeKeys.室内機 Then
                                        Dim centralAddress As String = CType(headerUnit, IndoorUnit).Address.CentralizationAddress
                                        unit.Address.CentralizationAddress = centralAddress
                                        CentralControl.UpdateControllerAddress(unit)
                                        If GlobalModule.GetObjectType(headerUnit) = ObjectTypeKeys.室内機 Then
                                            unit.FanSpeedDetail.Import(CType(headerUnit, IndoorUnit).FanSpeedDetail)
                                        End If
                                    End If
                                End If
                            End If
                            ' Any unit saved as follower while a previous group name exists sets
                            ' resetGroup, so that group is dissolved below.
                            If _groupNameBack <> String.Empty Then
                                resetGroup = True
                            End If
                    End Select

                    Dim oldUnits As List(Of IndoorUnit)
                    Dim oldVentilators As List(Of Ventilator)
                    Dim oldSystems As List(Of TubingSystem)
                    ' Dissolving the old group resets its control and returns every unit and
                    ' ventilator still carrying _groupNameBack to individual with an empty name.
                    ' It then redraws the control wires of other affected systems and removes the
                    ' group entry.
                    If resetGroup Then
                        CurrentDocument.IndoorUnitGroups.ResetGroupControl(_groupNameBack)
                        ' Without a tubing system the lookup uses key -1, and the follower scan
                        ' below is skipped.
                        oldUnits = CurrentDocument.IndoorUnitGroups.GetIndoorUnitList(_groupNameBack, If(unit.TubingSystem Is Nothing, -1, unit.TubingSystem.Key))
                        oldVentilators = CurrentDocument.IndoorUnitGroups.GetVentilatorList(_groupNameBack, If(unit.TubingSystem Is Nothing, -1, unit.TubingSystem.Key))
                        If unit.TubingSystem IsNot Nothing Then
                            For Each follower As IndoorUnit In unit.TubingSystem.IndoorUnits
                                If follower.GroupControl = GlobalModule.GroupControlStats.Follwer AndAlso follower.GroupName = _groupNameBack Then
                                    oldUnits.Add(follower)
                                End If
                            Next
                            For Each vent As Ventilator In unit.TubingSystem.Ventilators
                                If vent.GroupControl = GlobalModule.GroupControlStats.Follwer AndAlso vent.GroupName = _groupNameBack Then
                                    oldVentilators.Add(vent)
                                End If
                            Next
                        End If
                        oldSystems = New List(Of TubingSystem)
                        For Each oldUnit As IndoorUnit In oldUnits
                            oldUnit.GroupName = String.Empty
                            oldUnit.GroupControl = GlobalModule.GroupControlStats.Individual
                            If oldUnit.TubingSystem IsNot Nothing AndAlso Not oldSystems.Contains(oldUnit.TubingSystem) Then
                                oldSystems.Add(oldUnit.TubingSystem)
                            End If
                        Next
                        For Each oldVent As Ventilator In oldVentilators
                            oldVent.GroupName = String.Empty
                            oldVent.GroupControl = GlobalModule.GroupControlStats.Individual
                            ' Ventilators with no owner collection are reset but add no system to
                            ' redraw.
                            If oldVent.OwnerCollection IsNot Nothing AndAlso Not oldSystems.Contains(oldVent.OwnerCollection.TubingSystem) Then
                                oldSystems.Add(oldVent.OwnerCollection.TubingSystem)
                            End If
                        Next
                        If Not _isDesign Then
                            For Each system As TubingSystem In oldSystems
                                If system IsNot unit.TubingSystem Then
                                    system.Drawing.RefreshControlWire()
                                End If
                            Next
                        End If
                        CurrentDocument.IndoorUnitGroups.Remove(_groupNameBack)
                    End If

                    ' Individual units and headers keep a first and a second remote controller.
                    ' Followers keep only a second remote controller, because their first
                    ' controller is taken to be the header's. Each controller is added only when
                    ' its pending state marks it as this unit's own.
                    Select Case unit.GroupControl
                        Case GlobalModule.GroupControlStats.Individual, GlobalModule.GroupControlStats.Header
                            unit.RemoteControllers.Clear()
                            If _changingState.Rmc1st IsNot Nothing Then
                                If _changingState.Rmc1stState = RemoconState.My1st Then
                                    unit.RemoteControllers.Add(_changingState.Rmc1st)
                                End If
                            End If
                            If _changingState.Rmc2nd IsNot Nothing Then
                                If _changingState.Rmc2ndState = RemoconState.My2nd Then
                                    unit.RemoteControllers.Add(_changingState.Rmc2nd)
                                End If
                            End If
                        Case GlobalModule.GroupControlStats.Follwer
                            unit.RemoteControllers.Clear()
                            If _changingState.Rmc2nd IsNot Nothing Then
                                If _changingState.Rmc2ndState = RemoconState.My2nd Then
                                    unit.RemoteControllers.Add(_changingState.Rmc2nd)
                                End If
                            End If
                    End Select
                    ' The schedule timer is kept only when the pending state makes this unit's
                    ' first remote controller its owner; in every other case it is cleared.
                    If _changingState.TimerOwner = TimerWirelessOwner.My1stRmc Then
                        unit.ScheduleTimer = _changingState.ScTimer
                    Else
                        unit.ScheduleTimer = Nothing
                    End If
                End If

                ' Required capacities are forced to 0 only when the unit has no room and the
                ' system mode rules that value out. For example, heat-only with no room gives zero
                ' cooling and zero sensible, while heating still comes from its control.
                If _isHeatOnly AndAlso _noRoom Then
                    unit.RequiredCooling = 0
                Else
                    unit.RequiredCooling = DtoBCapa(TextTools.GetNumValue(_requiredCoolingNumericUpDown, False))
                End If
                ' Sensible capacity also drops to 0 when sensible checking is off, but again only
                ' when there is no room.
                If (_noCheckSens OrElse _isHeatOnly) AndAlso _noRoom Then
                    unit.RequiredSensible = 0
                Else
                    unit.RequiredSensible = DtoBCapa(TextTools.GetNumValue(_requiredSebsibleNumericUpDown, False))
                End If
                If _isCoolingOnly AndAlso _noRoom Then
                    unit.RequiredHeating = 0
                Else
                    unit.RequiredHeating = DtoBCapa(TextTools.GetNumValue(_requiredHeatingNumericUpDown, False))
                End If
                unit.ExclideAutoSize = _excludeAutoSizeCheckBox.Checked
                ' Fresh-air units keep their existing cooling dry-bulb and humidity values, since
                ' those two fields are skipped for them.
                If Not _isfreshAir Then
                    unit.Temperature.DB.Cooling = DtoBTemp(TextTools.GetNumValue(_dbCoolingUpDown, True))
                    unit.Temperature.RH.Cooling = TextTools.GetNumValue(_rhCoolingUpDown, True)
                End If
                unit.Temperature.WB.Cooling = DtoBTemp(TextTools.GetNumValue(_wbCoolingUpDown, True))
                unit.Temperature.DB.Heating = DtoBTemp(TextTools.GetNumValue(_dbHeatingUpDown, True))
                ' With a connected tube, the pipe values go onto the tube itself. Without one,
                ' they are held in the unit's ForDesign fields instead.
                tube = unit.GetConnectTube()
                If tube IsNot Nothing Then
                    tube.Length = DtoBLength(TextTools.GetNumValue(_pipeLengthNumUpDown, True))
                    tube.EquivalentCoef = TextTools.GetNumValue(_equivalentRatioUpDown, True)
                    tube.BendCountNormal = Convert.ToInt32(TextTools.GetNumValue(_bendCountNormalUpDown, True))
                    tube.BendCountLong = Convert.ToInt32(TextTools.GetNumValue(_bendCountLongUpDown, True))
                    tube.EquivalentLength = DtoBLength(TextTools.GetNumValue(_equivalentLengthUpDown, True))
                Else
                    unit.ForDesignPipeLength = DtoBLength(TextTools.GetNumValue(_pipeLengthNumUpDown, True))
                    unit.ForDesignEquivalentRatio = TextTools.GetNumValue(_equivalentRatioUpDown, True)
                    unit.ForDesignBendCount = Convert.ToInt32(TextTools.GetNumValue(_bendCountNormalUpDown, True))
                    unit.ForDesignLongBendCount = Convert.ToInt32(TextTools.GetNumValue(_bendCountLongUpDown, True))
                    unit.ForDesignEquivalentLength = DtoBLength(TextTools.GetNumValue(_equivalentLengthUpDown, True))
                End If
                ' Whether elevation is automatic comes from the working copy, while the elevation
                ' value itself comes from its control.
                unit.IsAutomaticElevation = _indoorUnit.IsAutomaticElevation
                unit.Elevation = DtoBLength(TextTools.GetNumValue(_elevationNumericUpDown, False))
                If updategroup Then
                    Dim pmvConnectable As Boolean = False
                    ' PMV settings are kept only when the model reports it can take a PMV kit for
                    ' the calculation system's division. Otherwise the connection and both
                    ' distances are reset to 0.
                    If unit.Master(False) IsNot Nothing AndAlso _calcTubingSystem IsNot Nothing AndAlso _calcTubingSystem.SystemDivision IsNot Nothing Then
                        pmvConnectable = unit.Master(False).ConnectablePMV(_calcTubingSystem.SystemDivision)
                    End If
                    If pmvConnectable Then
                        unit.PMVConnect = _pmvKitConnectCheckBox.Checked
                        If unit.PMVConnect Then
                            unit.PMVElevation = DtoBLength(TextTools.GetNumValue(_pmvKitElevationNumericUpDown, False))
                            unit.PMVtoIULength = DtoBLength(TextTools.GetNumValue(_pmvKitPipeNumericUpDown, False))
                        Else
                            unit.PMVElevation = 0
                            unit.PMVtoIULength = 0
                        End If
                    Else
                        unit.PMVConnect = False
                        unit.PMVElevation = 0
                        unit.PMVtoIULength = 0
                    End If
                End If
                ' Accessories are replaced wholesale by the working copy's list, so anything
                ' removed in the dialog disappears from the unit.
                If _indoorUnit IsNot Nothing Then
                    unit.Accessories.Clear()
                    ' TCC link accessories are stripped from the working copy before it is copied,
                    ' so the selected units never receive them. For SplitSingle LC systems they
                    ' are stripped only from followers; for other LC types they are stripped from
                    ' every role except header.
                    If Not _isDesign AndAlso _utype.LC Then
                        If _indoorUnit.Accessories.Where(Function(item) item.IsTCCLink).Any() Then
                            If unit.TubingSystem.LcType = GlobalModule.LCType.SplitSingle Then
                                If unit.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                                    _indoorUnit.RemoveTCCLinks()
                                End If
                            ElseIf unit.GroupControl <> GlobalModule.GroupControlStats.Header Then
                                _indoorUnit.RemoveTCCLinks()
                            End If
                        End If
                    End If
                    For Each accessory As FixedIndoorUnit_Option In _indoorUnit.Accessories
                        unit.Accessories.Add(accessory)
                    Next
                    If updategroup Then
                        If _activeSystem IsNot Nothing Then
                            ' Rebuilds the Dx inner tube entries first. The loop below then copies
                            ' only the entries whose keys exist after that rebuild; keys missing
                            ' from the rebuilt set are ignored.
                            unit.SetDxInnerTubes(False, 0)
                        End If
                        For Each innerTube As KeyValuePair(Of GlobalModule.DxInnerMark, IndoorUnit.DxInnerTube) In _indoorUnit.DxDetailTubes
                            If unit.DxDetailTubes.ContainsKey(innerTube.Key) Then
                                unit.DxDetailTubes(innerTube.Key) = innerTube.Value
                            End If
                        Next
                        ' Dx control names and elevations are reset, the six names are restored
                        ' from the working copy, and elevations are then derived from the unit
                        ' elevation set above. Because of that order, the earlier elevation
                        ' assignment must come first.
                        unit.ResetDxControlElevationAndNames()
                        unit.DxControlName_1 = _indoorUnit.DxControlName_1
                        unit.DxControlName_2 = _indoorUnit.DxControlName_2
                        unit.DxControlName_3 = _indoorUnit.DxControlName_3
                        unit.DxControlName_4 = _indoorUnit.DxControlName_4
                        unit.DxControlName_5 = _indoorUnit.DxControlName_5
                        unit.DxControlName_6 = _indoorUnit.DxControlName_6
                        unit.RefrectDxElevations(unit.Elevation)
                    End If
                End If
                unit.CeilingPanel = GetSelectPanel()
                ' Corrected capacities follow the same mode rules as the required ones, but they
                ' are zeroed regardless of whether the unit has a room.
                If _isHeatOnly Then
                    unit.CorrectedCooling = 0
                Else
                    unit.CorrectedCooling = _indoorUnit.CorrectedCooling
                End If
                If _isHeatOnly OrElse _noCheckSens Then
                    unit.CorrectedSensible = 0
                Else
                    unit.CorrectedSensible = _indoorUnit.CorrectedSensible
                End If
                If _isCoolingOnly Then
                    unit.CorrectedHeating = 0
                Else
                    unit.CorrectedHeating = _indoorUnit.CorrectedHeating
                End If
                ' The control's angle is stored negated and rounded to an integer. For example, 30
                ' in the control is saved as -30.
                unit.RotateAngle = Convert.ToInt32(TextTools.GetNumValue(_rotationUpDown, False) * -1D)
                unit.FlexAirInnerTubes.Clear()
                ' FlexAir tubes are fully replaced by the working copy's entries.
                For Each airTube As KeyValuePair(Of GlobalModule.FlexAirTubePos, IndoorUnit.FlexAirTube) In _indoorUnit.FlexAirInnerTubes
                    unit.FlexAirInnerTubes.Add(airTube.Key, airTube.Value)
                Next
                unit.FlexAirInnerBranch.Clear()
                ' Branches are re-resolved by key from FixedDatas.Branches, so the unit holds the
                ' fixed-data entries rather than the working copy's objects. The header is
                ' resolved the same way, or left as Nothing.
                For Each branch As FixedBranch In _indoorUnit.FlexAirInnerBranch
                    unit.FlexAirInnerBranch.Add(FixedDatas.Branches(branch.Key))
                Next
                unit.FlexAirInnerHeader = Nothing
                If _indoorUnit.FlexAirInnerHeader IsNot Nothing Then
                    unit.FlexAirInnerHeader = FixedDatas.HeaderBranches(_indoorUnit.FlexAirInnerHeader.Key)
                End If
                unit.FlexAirUseBranch = _indoorUnit.FlexAirUseBranch
                ' FlexAir units are merged rather than replaced. Matching keys are overwritten,
                ' new keys are added, and keys absent from the working copy stay on the unit.
                For Each airUnit As KeyValuePair(Of GlobalModule.FlexAirUnitPos, IndoorUnit.FlexAirUnit) In _indoorUnit.FlexAirUnits
                    If unit.FlexAirUnits.ContainsKey(airUnit.Key) Then
                        unit.FlexAirUnits(airUnit.Key) = airUnit.Value
                    Else
                        unit.FlexAirUnits.Add(airUnit.Key, airUnit.Value)
                    End If
                Next
            Next
            ' Tube information is overwritten once for the calculation system, after every
            ' selected unit has been updated.
            If _calcActual IsNot Nothing Then
                _calcActual.SideOverWriteOuTubeInfo(_calcTubingSystem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the remote-controller and panel choices, then fills each one from fixed data using
    ''' the keys in an LC detail row. A key missing from its collection leaves that choice as
    ''' Nothing. The wireless-wall flag is recomputed from scratch on every call.
    ''' </summary>
    Private Sub RefreshSetRmc_panel(ByVal detail As FixedDatas.LCDetailData)
        _setWiredRmc = Nothing
        _setWirelessReciver = Nothing
        _setWirelessSender = Nothing
        _setCeilingPanel = Nothing
        _isWirelessWall = False
        ' Each Contains check comes before the indexer, so an unknown key never reaches the
        ' lookup.
        If FixedDatas.RemoteControllers.Contains(detail.WiredRC) Then
            _setWiredRmc = FixedDatas.RemoteControllers(detail.WiredRC)
        End If
        If FixedDatas.RemoteControllers.Contains(detail.WirelessReceiver) Then
            _setWirelessReciver = FixedDatas.RemoteControllers(detail.WirelessReceiver)
        End If
        If FixedDatas.RemoteControllers.Contains(detail.WirelessSender) Then
            _setWirelessSender = FixedDatas.RemoteControllers(detail.WirelessSender)
        End If
        If FixedDatas.IndoorUnit_Options.Contains(detail.PanelKey) Then
            _setCeilingPanel = FixedDatas.IndoorUnit_Options(detail.PanelKey)
        End If
        ' The wall-wireless case requires wireless use, a sender found with ExceptKey 0, and no
        ' receiver found for this detail row.
        If _useWireless AndAlso _setWirelessSender IsNot Nothing AndAlso _setWirelessSender.ExceptKey = 0 AndAlso _setWirelessReciver Is Nothing Then
            _isWirelessWall = True
        End If
    End Sub

    ''' <summary>
    ''' The body is empty, so a call has no effect.
    ''' </summary>
    Private Sub Refresh1stRmc_JpCustom()
    End Sub

End Class
