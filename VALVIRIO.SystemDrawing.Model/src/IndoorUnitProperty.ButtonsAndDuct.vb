' Handles the indoor-unit property dialog's command buttons, accessory and ceiling-panel choice,
' duct calculation, capacity margins, group-control checks and capacity recalculation, all of
' which read or write the shared _indoorUnit being edited. Duct inputs flow from the air-volume,
' static-pressure and high-sensible controls through DuctCalculation into a DuctCalcResult stored
' on _indoorUnit, and on into RefreshCalcResult when the duct sensible result depends on air
' volume. RefreshCalcResult either recalculates inside _calcTubingSystem or works on _indoorUnit
' directly, can auto-size the model, and writes the resulting capabilities into the labels. The
' _dataLoading flag blocks recalculation while controls are being filled. Dispose takes the
' temporary tubing-system copy out of the document before disposing it.
Option Strict Off
Option Explicit On

Imports C1.Win.C1List
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command

Partial Public Class IndoorUnitProperty
    Inherits DialogBaseBase

    'ボタンイベント
    'OKボタン
    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        ' OK needs both a type and a model; if either is missing a message is shown and the dialog
        ' stays open with nothing changed.
        If _typeComboBox.SelectedItem Is Nothing Then
            MsgBox(getString("D0020M0008"))
            Exit Sub
        Else
            If _modelComboBox.SelectedItem Is Nothing Then
                MsgBox(getString("D0020M0009"))
                Exit Sub
            End If
        End If
        ' When isGroupCheck(True) returns False the dialog neither closes nor clears any remote
        ' data.
        If isGroupCheck(True) Then
            '[2]のキャンセル以外の場合（Cancel以外）　[2]のグループコントロール情報がヘッダーであることが前提
            If _changeHeadRm2nd AndAlso _groupControlBack = GroupControlStats.Header Then
                ' Clearing is skipped only when this unit is still a header of that same group,
                ' with a real header remote chosen and no follower remote; any other case, such as
                ' switching to Individual, strips the remotes from that group's follower units.
                If Not (_ctlHeaderRadioButton.Checked AndAlso _changeHeadRm2ndGroupName = _indoorUnit.GroupName AndAlso _rmHeaderC1Combo.Text <> "" AndAlso _rmHeaderC1Combo.Text <> Item_None AndAlso
                    (_rmFollwerC1Combo.Text = "" OrElse _rmFollwerC1Combo.Text = Item_None)) Then
                    '[2]のDBの室内機のコントロール情報をすべてクリア(個別に変更して保存)
                    For Each unit As IndoorUnit In CurrentDocument.IndoorUnitGroups.GetIndoorUnitList(_changeHeadRm2ndGroupName, 0)
                        ' Follower indoor units also lose their schedule timer and wireless
                        ' sender, while ventilators and ERV kits below only lose their remote
                        ' controllers.
                        If unit.GroupControl = GroupControlStats.Follwer Then
                            unit.RemoteControllers.Clear()
                            unit.ScheduleTimer = Nothing
                            unit.WirelessSender = Nothing
                        End If
                    Next

                    For Each unit As Ventilator In CurrentDocument.IndoorUnitGroups.GetVentilatorList(_changeHeadRm2ndGroupName, 0)
                        If unit.GroupControl = GroupControlStats.Follwer Then
                            unit.RemoteControllers.Clear()
                        End If
                    Next

                    For Each unit As ERVKit In CurrentDocument.IndoorUnitGroups.GetERVKitList(_changeHeadRm2ndGroupName, 0)
                        If unit.GroupControl = GroupControlStats.Follwer Then
                            unit.RemoteControllers.Clear()
                        End If
                    Next
                End If
            End If
            ' DialogResult is set before Close so the caller's ShowDialog returns OK.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    'Cancelボタン
    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _cancelButton.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub _debugActualCapacityButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _debugActualCapacityButton.Click

    End Sub

    '２_9アクセサリボタン
    Private Sub _accButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _accButton.Click
        Dim fixedUnit As FixedIndoorUnit = GetSelectModel()
        If fixedUnit IsNot Nothing Then
            ' Group control defaults to Individual, and Follower is used only when Header is not
            ' checked.
            Dim groupControl As Integer = GroupControlStats.Individual
            If _ctlHeaderRadioButton.Checked Then
                groupControl = GroupControlStats.Header
            ElseIf _ctlFollowerRadioButton.Checked Then
                groupControl = GroupControlStats.Follwer
            End If
            ' The EN378 safety check is requested only when there is an active system; otherwise
            ' it stays False.
            Dim needCheckEN378Safety As Boolean = False
            If _activeSystem IsNot Nothing Then
                needCheckEN378Safety = _activeSystem.NeedCheckEN378Safety(Me._indoorUnit.Room)
            End If
            Dim frmAcc As New UnitAccessorieDialog(_root, _indoorUnit, fixedUnit, needCheckEN378Safety, groupControl)

            ' The remotes currently picked in this dialog are passed in as the accessory dialog's
            ' starting selection and read back from it after OK.
            frmAcc.Remote1st = GetSelect1stRm()
            frmAcc.Remote2nd = GetSelect2ndRm()
            If frmAcc.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                '再描画
                RefreshAccGrid()
                ' The follower combo's Enabled state is captured before the combos are rebuilt and
                ' reapplied afterwards, so the follower combo keeps that state across the refresh.
                Dim isRm2 As Boolean = _rmFollwerC1Combo.Enabled
                Refresh1stRemoteCombo()
                ' The remote chosen in the accessory dialog is reselected by model number only if
                ' the rebuilt list still holds it; otherwise index 0, the Item_None entry, is
                ' selected.
                If frmAcc.Remote1st IsNot Nothing AndAlso _1stRmList.ContainsValue(frmAcc.Remote1st) Then
                    _rmHeaderC1Combo.Text = frmAcc.Remote1st.ModelNumber
                Else
                    _rmHeaderC1Combo.SelectedIndex = 0 'Item_None
                End If
                Refresh2ndRemoteCombo()
                ' The follower combo's selection is restored only if that combo was enabled before
                ' the refresh.
                If isRm2 Then
                    _rmFollwerC1Combo.Enabled = isRm2
                    If frmAcc.Remote2nd IsNot Nothing And _2ndRmList.ContainsValue(frmAcc.Remote2nd) Then
                        _rmFollwerC1Combo.Text = frmAcc.Remote2nd.ModelNumber
                    Else
                        _rmFollwerC1Combo.SelectedIndex = 0
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects the allowed remote keys from the selected panel and from every accessory; if none
    ''' of them restricts remotes, any remote is accepted. Otherwise the key must be in the union,
    ''' e.g. panel limits {3,5} and accessory limits {7}: key 5 gives True, key 4 gives False.
    ''' </summary>
    Private Function CheckLimitedRemoteControllers(rm As FixedRemoteController) As Boolean
        Dim limitedList As New List(Of Integer)
        Dim thisPanel As FixedIndoorUnit_Option = GetSelectPanel()
        If thisPanel IsNot Nothing Then
            limitedList.AddRange(thisPanel.LimitedRemocons)
        End If

        For Each IUO As FixedIndoorUnit_Option In _indoorUnit.Accessories
            limitedList.AddRange(IUO.LimitedRemocons)
        Next

        If limitedList.Any Then
            Return limitedList.Contains(rm.Key)
        End If

        Return True
    End Function

    'アクセサリーコンボクリック時イベント(パネルのみ）
    Private Sub PanelSelect(ByVal sender As Object, ByVal e As System.EventArgs) Handles _panelComboBox.DropDownClosed
        ' The remote selections are read before the panel is applied and the combos rebuilt, so
        ' each can be restored if the rebuilt list still contains it, or else set to Item_None.
        If _panelComboBox.SelectedItem IsNot Nothing Then
            Dim firstRemote As FixedRemoteController = GetSelect1stRm()
            Dim secondRemote As FixedRemoteController = GetSelect2ndRm()
            ' A selected entry that is not a key of _panelList leaves the unit with no ceiling
            ' panel.
            If _panelList.ContainsKey(_panelComboBox.SelectedItem) Then
                _indoorUnit.CeilingPanel = _panelList.Item(_panelComboBox.SelectedItem)
            Else
                _indoorUnit.CeilingPanel = Nothing
            End If
            Refresh1stRemoteCombo()
            If firstRemote IsNot Nothing AndAlso _1stRmList.ContainsValue(firstRemote) Then
                _rmHeaderC1Combo.Text = firstRemote.ModelNumber
            Else
                _rmHeaderC1Combo.Text = Item_None
            End If
            Refresh2ndRemoteCombo()
            If secondRemote IsNot Nothing AndAlso _2ndRmList.ContainsValue(secondRemote) Then
                _rmFollwerC1Combo.Text = secondRemote.ModelNumber
            Else
                _rmFollwerC1Combo.Text = Item_None
            End If
        End If
    End Sub


    'ダクト計算関連
    Private Sub InitialDuctControll()
        ' The pressure and airflow unit labels are filled only when a unit set exists; otherwise
        ' they keep their current text.
        If _unitSet IsNot Nothing Then
            _pressureUnitLabel.Text = _unitSet.GetUnitText(PhysicalUnitType.Pressure, False)
            _airVolumeUnitLabel.Text = _unitSet.GetUnitText(PhysicalUnitType.AirFlow, False)
        End If
    End Sub
    Private Sub DuctControll()  '流量.風量コントロールの表示。ダクト計算選択状態によって変化
        ' BeginControlUpdate and EndControlUpdate are both guarded by the same flag, so they
        ' always stay paired, and neither runs while data is loading.
        Dim isAbleToDraw As Boolean = Not _dataLoading
        If isAbleToDraw Then
            GlobalModule.BeginControlUpdate(Me)
        End If
        If _isDuctCalc Then
            ' In duct mode the static-pressure group replaces the panel group and the elevation
            ' group moves below it. The accessory group moves down 20 and shrinks 20 to make room
            ' for the margin group, and the else branch restores the saved sizes.
            _elevationGroupBox.Top = _staticGroupBox.Bottom + 7
            _staticGroupBox.Show()
            _panelGroupBox.Hide()

            ' _dataLoading is forced True while stored values are written into the controls, so
            ' their change events skip DuctCalculation, which would otherwise reset the duct data
            ' first; the previous flag value is restored afterwards.
            Dim dataLoading_Back As Boolean = _dataLoading
            _dataLoading = True
            _hiSensibleCheck.Hide()
            '表示の変数に代入
            _hiSensibleCheck.Checked = _indoorUnit.Highsensible
            ' Stored requirements are in base units and are converted to the display unit before
            ' being shown.
            Dim sp As Decimal = _unitSet.BaseUnitToUnit(PhysicalUnitType.Pressure, _indoorUnit.RequireStaticPressure)
            TextTools.SetNumValue(_staticPressureNum, sp)
            Dim av As Decimal = _unitSet.BaseUnitToUnit(PhysicalUnitType.AirFlow, _indoorUnit.RequireAirVolume)       'm3/minからl/s
            TextTools.SetNumValue(_airVolumeNum, av)
            _dataLoading = dataLoading_Back
            _sensMarginGroup.Show()
            GroupBox3.Height = _accGroupHeight - 20
            GroupBox3.Top = _accGroupTOP + 20
            _accGrid.Height = _accGridheight - 20
            ' Runs after the flag is restored, so it does nothing if the dialog as a whole is
            ' still loading.
            DuctCalculation()
            _blowoffCheck.Visible = False
            _blowoffCheck.Checked = _indoorUnit.ShowBlowoff
            _blowoffLabel.Text = BtoDTemp(_indoorUnit.DuctSensibleTD).ToString(_tempFormat)
            ' Label visibility needs the checkbox to be both visible and checked; since it was
            ' hidden just above, both labels end up hidden here.
            _blowoffLabel.Visible = _blowoffCheck.Visible AndAlso _blowoffCheck.Checked
            _tempLabelBlowoff.Visible = _blowoffCheck.Visible AndAlso _blowoffCheck.Checked
        Else
            _panelGroupBox.Show()
            _staticGroupBox.Hide()
            _elevationGroupBox.Top = _panelGroupBox.Bottom + 7
            GroupBox3.Height = _accGroupHeight
            GroupBox3.Top = _accGroupTOP
            _accGrid.Height = _accGridheight
            _sensMarginGroup.Hide()
            ' Leaving duct mode clears the stored duct result and requirements, so the unit keeps
            ' no stale duct data.
            ResetDuctDatas()
        End If
        If isAbleToDraw Then
            GlobalModule.EndControlUpdate(Me)
        End If

    End Sub
    Private Sub BlowoffCheck_CheckedChanged(sender As Object, e As EventArgs) Handles _blowoffCheck.CheckedChanged
        ' The labels follow the checked state directly, whether or not the checkbox itself is
        ' visible.
        _blowoffLabel.Visible = _blowoffCheck.Checked
        _tempLabelBlowoff.Visible = _blowoffCheck.Checked
    End Sub

    'ダクト計算関連↓（風量、機内静圧、高顕熱選択イベント）
    Private Sub DcutFact_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _airVolumeNum.ValueChanged, _staticPressureNum.ValueChanged, _hiSensibleCheck.CheckedChanged
        '風量が変わったかのチェック
        Dim isAirVolumeChanged As Boolean = (sender Is _airVolumeNum OrElse sender Is _staticPressureNum)
        ' A high-sensible toggle counts as no air-volume change, so it never triggers the
        ' sensible-capacity recalculation below.
        DuctCalculation(isAirVolumeChanged)
    End Sub
    ''' <summary>
    ''' Always resets the duct data first, so a model without duct calculation, or with no fan speed
    ''' chosen, leaves the unit with no result and zero requirements. The entered values are
    ''' converted from display to base units before the calculation and before being stored.
    ''' </summary>
    Private Sub DuctCalculation(Optional ByVal isAirVolumeChanged As Boolean = False)
        If Not _dataLoading Then
            ResetDuctDatas()
            Dim fixedUnit As FixedIndoorUnit = GetSelectModel()
            If fixedUnit IsNot Nothing Then
                If fixedUnit.DuctCalc AndAlso _fanSpeedComboBox.SelectedItem IsNot Nothing Then
                    Dim strType As String = fixedUnit.DuctCalcFactor
                    Dim intspeed As FanSpeeds = _fanSpeedComboBox.SelectedItem
                    Dim reqAirFlow As Decimal = _unitSet.UnitToBaseUnit(PhysicalUnitType.AirFlow, _airVolumeNum.Value)
                    Dim reqStaticPressure As Decimal = _unitSet.UnitToBaseUnit(PhysicalUnitType.Pressure, _staticPressureNum.Value)
                    Dim ductResult As New DuctCalcResult
                    ductResult.DoCalc(strType, intspeed, _hiSensibleCheck.Checked, reqAirFlow, reqStaticPressure)
                    _indoorUnit.DuctResult = ductResult
                    _indoorUnit.RequireAirVolume = reqAirFlow
                    _indoorUnit.RequireStaticPressure = reqStaticPressure
                    _indoorUnit.Highsensible = _hiSensibleCheck.Checked
                    _indoorUnit.ShowBlowoff = _blowoffCheck.Checked
                    '再計算
                    If isAirVolumeChanged AndAlso fixedUnit.DuctSensibleFormula <> "" Then
                        RefreshCalcResult(fixedUnit)    'ダクト用顕熱が変わったので計算しなおし
                    End If
                    DuctErrorCheck()
                    ' The graph button is enabled only when the calculation produced at least one
                    ' factor.
                    _showGraphButton.Enabled = ductResult.FactorList.Any
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clears all duct-related fields on the unit to their empty or zero values.
    ''' </summary>
    Private Sub ResetDuctDatas()
        _indoorUnit.DuctResult = Nothing
        _indoorUnit.RequireAirVolume = Decimal.Zero
        _indoorUnit.RequireStaticPressure = Decimal.Zero
        _indoorUnit.Highsensible = False
        _indoorUnit.ShowBlowoff = False
    End Sub

    Private Sub DuctErrorCheck()

        '風量最大最小 機内静圧
        If _indoorUnit.DuctResult IsNot Nothing Then
            ' Air volume is checked against the result's minimum and maximum, and static pressure
            ' against minimumPS and CalcPressure. The entered value is converted to base units so
            ' it compares with base-unit limits.
            TextTools.CheckDesignConditions(_airVolumeNum, DesignConditionTypes.AirVolume, _airVolumeUnitLabel.Text, True, _indoorUnit.DuctResult.minimumAV, _indoorUnit.DuctResult.maximumAV, True, _unitSet.UnitToBaseUnit(PhysicalUnitType.AirFlow, TextTools.GetNumValue(_airVolumeNum, False)))
            TextTools.CheckDesignConditions(_staticPressureNum, DesignConditionTypes.StaticPressure, _pressureUnitLabel.Text, True, _indoorUnit.DuctResult.minimumPS, _indoorUnit.DuctResult.CalcPressure, True, _unitSet.UnitToBaseUnit(PhysicalUnitType.Pressure, TextTools.GetNumValue(_staticPressureNum, False)))
        End If

    End Sub

    Private Sub _showGraphButton_Click(sender As Object, e As EventArgs) Handles _showGraphButton.Click
        ' The Using block disposes the graph dialog once its modal session ends.
        Using frm As New PQGraphDialog(_indoorUnit, _hiSensibleCheck.Checked)
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub SetSensibleMargin(sender As Object, e As EventArgs) Handles _sensMarginNum.ValueChanged
        ' The margin is stored as an Integer, then capacities are recalculated for the selected
        ' model; RefreshCalcResult does nothing when no model is selected.
        Dim intMargin As Integer = _sensMarginNum.Value
        _indoorUnit.SensibleMargin = intMargin
        RefreshCalcResult(GetSelectModel)
    End Sub
    Private Sub SetCoolingCapacityMargin(sender As Object, e As EventArgs) Handles _coolMarginNum.ValueChanged
        Dim intMargin As Integer = _coolMarginNum.Value
        _indoorUnit.CoolingCapasityMargin = intMargin
        RefreshCalcResult(GetSelectModel)
    End Sub

    'Disposeメソッドオーバーライド
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Containment is tested on the copy object, but removal is by _tubingSystemCopyKey. The
        ' copy leaves the document before it is disposed, so the document holds no disposed tubing
        ' system.
        If _tubingSystemCopy IsNot Nothing Then
            If CurrentDocument IsNot Nothing AndAlso CurrentDocument.TubingSystems.Contains(_tubingSystemCopy) Then
                CurrentDocument.TubingSystems.Remove(_tubingSystemCopyKey)
            End If
            _tubingSystemCopy.Dispose()
            _tubingSystemCopy = Nothing
        End If
        ' RemoveGroup is skipped when _isDesign is set.
        If _isDesign = False Then
            '画面再描画中ではない時だけ
            RemoveGroup()
        End If

        ' The base Dispose sits in Finally, so it runs even if disposing the components throws.
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Public Sub RemoveTscopyfromDesignModeDocument(copyDocument As Document)
        ' Same removal as in Dispose, but against a given document, and without disposing the
        ' copy.
        If _tubingSystemCopy IsNot Nothing AndAlso copyDocument IsNot Nothing AndAlso copyDocument.TubingSystems.Contains(_tubingSystemCopy) Then
            copyDocument.TubingSystems.Remove(_tubingSystemCopyKey)
        End If
    End Sub

    ''' <summary>
    ''' Adds the copy's units in the group first, then those of every document tubing system whose
    ''' Text differs from the copy's, skipping units already added. A document system sharing the
    ''' copy's text is therefore left out. Without a copy, only systems with empty Text are
    ''' excluded, and with no document the list is empty.
    ''' </summary>
    Public Function GetIndoorUnitList(groupName As String) As List(Of IndoorUnit)
        Dim resultList As New List(Of IndoorUnit)
        'groupNameの室内機リストを取得
        If CurrentDocument IsNot Nothing AndAlso CurrentDocument.TubingSystems IsNot Nothing Then
            Dim tss As IEnumerable(Of TubingSystem) = Nothing
            Dim tssUnit As IEnumerable(Of IndoorUnit) = Nothing
            Dim CopyText As String = String.Empty
            If _tubingSystemCopy IsNot Nothing Then
                CopyText = _tubingSystemCopy.Text
                tssUnit = _tubingSystemCopy.IndoorUnits.Where(Function(unit) unit.GroupName = groupName)
                For Each iu In tssUnit
                    If Not resultList.Contains(iu) Then
                        resultList.Add(iu)
                    End If
                Next
            End If

            tss = CurrentDocument.TubingSystems.Where(Function(tubing) (tubing.Text <> CopyText))
            For Each ts In tss
                tssUnit = ts.IndoorUnits.Where(Function(unit) unit.GroupName = groupName)
                For Each iu In tssUnit
                    If Not resultList.Contains(iu) Then
                        resultList.Add(iu)
                    End If
                Next
            Next

        End If
        Return resultList
    End Function

    'グループ個別チェック
    Private Sub GroupIndividualCheck()
        ' Individual gives an empty group name and an early exit; Header and Follower both use the
        ' trimmed group combo text.
        Dim currentGroupName As String = String.Empty
        Select Case True
            Case _ctlIndividualRadioButton.Checked
                currentGroupName = String.Empty
            Case _ctlHeaderRadioButton.Checked
                currentGroupName = Trim(_groupComboBox.Text)
            Case _ctlFollowerRadioButton.Checked
                currentGroupName = Trim(_groupComboBox.Text)
        End Select
        If String.IsNullOrEmpty(currentGroupName) Then
            Exit Sub
        End If
        Dim dataCapacity As FixedIndoorUnit = GetSelectModel()
        If dataCapacity Is Nothing Then
            Exit Sub
        End If
        If _activeSystem Is Nothing Then
            Exit Sub
        End If

        ' For an HWM model, a match comes from any non-HWM group member, or, if all members are
        ' HWM, from one of the opposite kind: a floor model with a high-wall member, or a
        ' high-wall model with a floor member. For a non-HWM model, any HWM member matches. A
        ' match forces Individual control.
        Dim isCheckDivision As Boolean = False
        If dataCapacity.Division.TypeEnum = HWMTypes.HWM Then
            isCheckDivision = True
        End If

        Dim divisionType As HWMTypes = GlobalModule.HWMTypes.None
        If isCheckDivision Then
            Select Case dataCapacity.DivisionKey
                Case FixedIndoorUnitDivision.[Type].HWM_FLOOR
                    divisionType = GlobalModule.HWMTypes.Middle
                Case FixedIndoorUnitDivision.[Type].HWM_HIGH_WALL
                    divisionType = GlobalModule.HWMTypes.High
            End Select
        End If

        Dim liststack As New List(Of IndoorUnit)
        'groupNameの室内機リストを取得
        Dim iuList As IEnumerable(Of IndoorUnit) = GetIndoorUnitList(currentGroupName)
        ' This unit is excluded by key, so only the other group members are compared.
        iuList = iuList.Where(Function(unit) unit.Key <> _thisUnitKey)
        '自分自身を省く。
        '解析モードの場合、TubingSystemCopyに登録されているもの優先でList生成。
        For Each iu As IndoorUnit In iuList
            If Not liststack.Contains(iu) Then
                liststack.Add(iu)
            End If
        Next
        Dim normalCount As Integer = liststack.Where(Function(unit) (unit.MasterDivision.TypeEnum <> HWMTypes.HWM)).Count()
        Dim hwmCount As Integer = liststack.Where(Function(unit) (unit.MasterDivision.TypeEnum = HWMTypes.HWM)).Count()
        Dim isMatch As Boolean = False
        If isCheckDivision Then
            If normalCount > 0 Then
                isMatch = True
            Else
                If hwmCount > 0 Then
                    Dim hwm As IEnumerable(Of IndoorUnit) = liststack.Where(Function(unit) unit.MasterDivision.TypeEnum = HWMTypes.HWM)
                    Dim hwmLower As Integer = hwm.Where(Function(unit) unit.MasterDivision.Key = FixedIndoorUnitDivision.[Type].HWM_FLOOR).Count()
                    Dim hwmHigh As Integer = hwm.Where(Function(unit) unit.MasterDivision.Key = FixedIndoorUnitDivision.[Type].HWM_HIGH_WALL).Count()
                    Select Case divisionType
                        Case HWMTypes.Middle
                            If hwmHigh > 0 Then
                                isMatch = True
                            End If
                        Case HWMTypes.High
                            If hwmLower > 0 Then
                                isMatch = True
                            End If
                    End Select
                End If
            End If
        Else
            If hwmCount > 0 Then
                isMatch = True
            End If
        End If
        If isMatch Then
            _ctlIndividualRadioButton.Checked = True
        End If
    End Sub

    Private Sub CallCalc()
        ' Recalculates only outside data loading and only when a model is selected.
        If _dataLoading = False Then
            Dim fixedUnit As FixedIndoorUnit = GetSelectModel()
            If fixedUnit IsNot Nothing Then
                RefreshCalcResult(fixedUnit)
            End If
        End If
    End Sub

    Private Sub setEnableControl()
        ' Only top-level GroupBoxes are toggled, and the controls inside them follow their
        ' container's Enabled state.
        For ctlCount As Integer = 0 To MyBase.Controls.Count - 1
            Dim tempControl As Control = Me.Controls.Item(ctlCount)
            If TypeOf tempControl Is System.Windows.Forms.GroupBox Then
                tempControl.Enabled = _isEnabled
            End If
        Next
    End Sub

    Public Sub RefreshCalcResult(fiu As FixedIndoorUnit)
        'タイプとモデルによる計算結果表示
        If fiu IsNot Nothing Then

            Dim actualCapacity As CalculationActualCapacity = Nothing
            Dim calcedUnit As IndoorUnit = Nothing
            Dim calcTargetList As New List(Of IndoorUnit)
            Dim isTempCreate As Boolean = False
            ' With a calculation tubing system, the unit with this dialog's key inside it gets the
            ' model. Otherwise _indoorUnit itself is changed.
            If _calcTubingSystem IsNot Nothing Then
                For Each iu As IndoorUnit In _calcTubingSystem.IndoorUnits
                    If iu.Key = _thisUnitKey Then
                        iu.Master = fiu
                        calcedUnit = iu
                        calcTargetList.Add(iu)
                        Exit For
                    End If
                Next

            Else
                _indoorUnit.Master = fiu
                calcedUnit = _indoorUnit
                calcTargetList.Add(_indoorUnit)
            End If

            ' Remembers the model key just assigned, which is fiu.Key, so a later change from
            ' auto-sizing can be detected; it stays -1 for a temporary unit.
            Dim dataBackDivModelKey As Integer = -1
            If calcedUnit IsNot Nothing Then
                dataBackDivModelKey = calcedUnit.Master.Key
            Else
                ' This branch is reached only with a calculation tubing system that lacks this
                ' unit: a temporary unit is added for the calculation and removed at the end.
                calcedUnit = _calcTubingSystem.IndoorUnits.Add()
                calcTargetList.Add(calcedUnit)
                isTempCreate = True
            End If

            ' SaveData copies the dialog's values into the target units before any calculation
            ' reads them.
            SaveData(calcTargetList, False)
            If _calcTubingSystem IsNot Nothing Then
                ' In LC mode every other unit in the calculation system takes this unit's room,
                ' and those with automatic elevation take that room's floor elevation.
                If _calcTubingSystem.IsLC Then
                    'リンク時の複数ユニット選択時の処理
                    For Each iu As IndoorUnit In _calcTubingSystem.IndoorUnits
                        If iu IsNot calcedUnit Then
                            'シェア情報を同期。
                            iu.Room = calcedUnit.Room
                            If iu.Room IsNot Nothing AndAlso iu.Room.Floor IsNot Nothing Then
                                If iu.IsAutomaticElevation Then
                                    iu.Elevation = iu.Room.Floor.Elevation
                                End If
                            End If
                        End If
                    Next
                End If
            End If
            Dim resultCapacity As IEnumerable(Of FixedIndoorUnit) = Nothing
            If _calcTubingSystem IsNot Nothing Then
                actualCapacity = _calcTubingSystem.Calculation()
            Else
                ' Auto-sizing runs only without a calculation tubing system and for a unit not
                ' excluded from it. It takes the first result from GetNextMinimumCapacity within
                ' the same division, or no model if there is none.
                If _isAutoSizing Then
                    If Not calcedUnit.ExclideAutoSize Then

                        Dim factor As Decimal = ConvertValue.ShcFactor(_root.ActiveDocument.Properties.FirstRegion, calcedUnit.Temperature.WB.Cooling, calcedUnit.Temperature.DB.Cooling)
                        Dim systemDiv As FixedSystemDivision = Nothing
                        If _calcTubingSystem IsNot Nothing AndAlso _calcTubingSystem.SystemDivision IsNot Nothing Then
                            systemDiv = _calcTubingSystem.SystemDivision
                        ElseIf _root.ActiveDocument IsNot Nothing AndAlso _root.ActiveDocument.ActiveSystem IsNot Nothing Then
                            systemDiv = _root.ActiveDocument.ActiveSystem.SystemDivision
                        End If
                        resultCapacity = FixedIndoorUnits.GetNextMinimumCapacity(_root.ActiveDocument.Properties.SecondRegion, fiu.Division.Key, _root.ActiveDocument.Properties.Cycle,
                                                                               calcedUnit.RequiredCooling, calcedUnit.RequiredSensible, calcedUnit.RequiredHeating, factor, systemDiv, False, calcedUnit.SensibleMargin, calcedUnit.CoolingCapasityMargin)
                        If resultCapacity.Count > 0 Then
                            calcedUnit.Master = resultCapacity(0)
                        Else
                            calcedUnit.Master = Nothing
                        End If
                    End If
                End If
            End If
            ' When the model differs from the one remembered above, the type and model combos are
            ' synced to it. The model entry is keyed as "ModelName (capacity)", and the selection
            ' is cleared if that key is not in _modelList.
            If calcedUnit IsNot Nothing AndAlso calcedUnit.Master IsNot Nothing AndAlso Not dataBackDivModelKey = calcedUnit.Master.Key Then
                _indoorUnit.MasterDivision = calcedUnit.Master.Division
                _indoorUnit.Master = calcedUnit.Master
                _typeComboBox.SelectedItem = calcedUnit.Master.Division
                Dim cap As String = String.Format("{0} ({1})",
                                                  calcedUnit.Master.ModelName,
                                                  BtoDCapaText(calcedUnit.Master.CoolCapacity))

                If _modelList.ContainsKey(cap) Then
                    _modelComboBox.SelectedItem = cap
                Else
                    _modelComboBox.SelectedIndex = -1
                End If
            End If
            ' The debug box is cleared first and refilled only on the tubing-system path below.
            refreshDebugBox(Nothing, Nothing)
            If calcTargetList.Count > 0 Then


                ' Both paths fill the same capability labels, but only the tubing-system path
                ' passes the calculation result to the debug box and raises RefreshInfo.
                If _calcTubingSystem IsNot Nothing AndAlso calcedUnit IsNot Nothing Then
                    _coolingCapabillityLabel.Text = BtoDCapa(calcedUnit.CapabilityCooling).ToString(_strFormat)
                    _sensibleCapabillityLabel.Text = BtoDCapa(calcedUnit.CapabilitySensible).ToString(_strFormat)
                    _heatingCapabillityLabel.Text = BtoDCapa(calcedUnit.CapabilityHeating).ToString(_strFormat)

                    _correctedCoolingLabel.Text = BtoDCapa(calcedUnit.CorrectedCooling).ToString(_strFormat)
                    _correctedSensibleLabel.Text = BtoDCapa(calcedUnit.CorrectedSensible).ToString(_strFormat)
                    _correctedHeatingLabel.Text = BtoDCapa(calcedUnit.CorrectedHeating).ToString(_strFormat)
                    refreshDebugBox(actualCapacity, calcedUnit)
                    RaiseEvent RefreshInfo()
                ElseIf CurrentDocument IsNot Nothing AndAlso calcedUnit IsNot Nothing Then
                    _coolingCapabillityLabel.Text = BtoDCapa(calcedUnit.CapabilityCooling).ToString(_strFormat)
                    _sensibleCapabillityLabel.Text = BtoDCapa(calcedUnit.CapabilitySensible).ToString(_strFormat)
                    _heatingCapabillityLabel.Text = BtoDCapa(calcedUnit.CapabilityHeating).ToString(_strFormat)

                    _correctedCoolingLabel.Text = BtoDCapa(calcedUnit.CorrectedCooling).ToString(_strFormat)
                    _correctedSensibleLabel.Text = BtoDCapa(calcedUnit.CorrectedSensible).ToString(_strFormat)
                    _correctedHeatingLabel.Text = BtoDCapa(calcedUnit.CorrectedHeating).ToString(_strFormat)

                Else
                    _coolingCapabillityLabel.Text = ""
                    _sensibleCapabillityLabel.Text = ""
                    _heatingCapabillityLabel.Text = ""
                    _correctedCoolingLabel.Text = ""
                    _correctedSensibleLabel.Text = ""
                    _correctedHeatingLabel.Text = ""
                End If
                _blowoffLabel.Text = BtoDTemp(calcedUnit.DuctSensibleTD).ToString(_tempFormat)

                showErrorLabel(calcedUnit)
                ' The temporary unit is taken out of the calculation system only after its results
                ' have been shown.
                If isTempCreate Then
                    _calcTubingSystem.IndoorUnits.Remove(calcedUnit)
                End If
            End If
        End If

    End Sub
End Class
