' Drives the Japanese-custom part of the indoor unit dialog. It fills the second (follower) remote
' controller combo for the selected type and model, and it handles type, model, group-control
' radio and group selections. It keeps _changingState in step with the controls: first and second
' remotes, the wireless sender, the schedule timer and who owns each. Each of the four event
' handlers returns at once while _jpCustomLoading is set. Combo rows are semicolon-separated
' strings from SetRemoconComboItem, and _2ndRmList, keyed by model number, is filled and cleared
' together with the follower combo.
#Region "All Import Statement"

Imports Belnedex
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports Belnedex.TranslateUtility
Imports C1.Win.C1List

#End Region

Partial Public Class IndoorUnitProperty
    Inherits DialogBaseBase

#Region "Controls"

#End Region

#Region "Private variables"

#End Region


#Region "Refresh2ndRmc for JPcustom"

    ''' <summary>
    ''' Rebuilds the follower list from nothing on every call. It needs a first remote: the selected
    ''' one, or, in follower mode when none is selected, one borrowed from the group's header unit.
    ''' Each candidate then goes through a chain of checks, and once flg is False every later check
    ''' is skipped. Rejected candidates are gathered in except2ndRemocons, which decides whether the
    ''' initial follower is put back afterwards.
    ''' </summary>
    Private Sub Refresh2ndRmc_JpCustom()

        Me._2ndRmList.Clear()
        Me._rmFollwerC1Combo.ClearItems()
        ' The None row gets two empty fields after it, so it has the same three-field shape as the
        ' model;name;count rows added below.
        Me._rmFollwerC1Combo.AddItem(Item_None & ";;")

        Dim productType As GlobalModule.ProductEnum = GlobalModule.ProductEnum.None

        Dim secondType As SecondRegionKeys = SecondRegionKeys.None

        ' Nothing in this method changes cycleType, so CheckCombined always receives
        ' CycleKeys.none here.
        Dim cycleType As CycleKeys = CycleKeys.none

        ' With no tubing system copy or no document, the product and second region passed to
        ' CheckCombined stay at None.
        If Me._tubingSystemCopy IsNot Nothing Then

            productType = Me._tubingSystemCopy.Product

        End If

        If CurrentDocument IsNot Nothing Then

            secondType = CurrentDocument.Properties.SecondRegion

        End If

        'Call check:2ndRemoteはAll:全般チェックをする必要がある。

        '除外対象2ndリモコン

        Dim except2ndRemocons As New List(Of FixedRemoteController)

        Dim iudiv As FixedIndoorUnitDivision = Me.GetSelectType()

        Dim iumodel As FixedIndoorUnit = Me.GetSelectModel()

        ' The list can be built only when both a type and a model are selected; otherwise the
        ' combo is disabled and shows None.
        If iudiv IsNot Nothing AndAlso iumodel IsNot Nothing Then

            '室内ユニットの1stの値を取得する

            Dim rm1st As FixedRemoteController = Me.GetSelect1stRm()

            If rm1st Is Nothing Then

                ' Borrowing happens only in follower mode. The group name defaults to the unit's
                ' stored GroupName and is replaced by the combo's selection when there is one.
                ' GetHeaderUnit gets -1 here, while the other methods in this file pass
                ' _tubingSystemCopyKey.
                If Me._ctlFollowerRadioButton.Checked Then

                    Dim grpName As String = Me._indoorUnit.GroupName

                    If Me._groupComboBox.SelectedItem IsNot Nothing Then

                        grpName = Me._groupComboBox.SelectedItem

                    End If

                    Dim unit2Group As Object = CurrentDocument.IndoorUnitGroups.GetHeaderUnit(grpName, -1)

                    If unit2Group IsNot Nothing Then

                        Dim iu As IndoorUnit = TryCast(unit2Group, IndoorUnit)

                        ' An IndoorUnit header with at least one remote supplies its first remote.
                        ' Otherwise the same header object is tried as a FlexAirUnit, and its
                        ' Remocon1st is used when set.
                        If iu IsNot Nothing AndAlso iu.RemoteControllers.Any() Then

                            rm1st = iu.RemoteControllers(0)

                        Else

                            Dim fu As IndoorUnit.FlexAirUnit = TryCast(unit2Group, IndoorUnit.FlexAirUnit)

                            If fu IsNot Nothing AndAlso fu.Remocon1st IsNot Nothing Then

                                rm1st = fu.Remocon1st

                            End If

                        End If

                    End If

                End If

            End If

            If rm1st IsNot Nothing Then

                ' The model's included remote is added before the filter loop and skips every
                ' check below, unless it is the same object as the first remote. Because it is
                ' then keyed in _2ndRmList, the loop will not add it a second time.
                If iumodel.IncludeRemoteController IsNot Nothing Then

                    If rm1st IsNot iumodel.IncludeRemoteController Then

                        Dim rm As FixedRemoteController = iumodel.IncludeRemoteController

                        Dim sname As String = Me.SetRemoconComboItem(rm, False)

                        Me._rmFollwerC1Combo.AddItem(sname)

                        Me._2ndRmList.Add(rm.ModelNumber, rm)

                    End If

                End If

                ' All candidates come from GetRemoteControllers(True); whether each one is listed
                ' depends only on flg after every check.
                For Each rm2nd As FixedRemoteController In Me.GetRemoteControllers(True)

                    Dim flg As Boolean = rm2nd.CheckCombined(productType, secondType, cycleType, True)

                    'Firstと排他であればセットしない

                    If flg AndAlso rm1st.NotCombiRemocons.ContainsKey(rm2nd.Key) Then

                        flg = False

                    End If

                    If flg AndAlso rm2nd IsNot Nothing Then

                        ' ExceptKey is an integer, cast here to IuRemoteExceptKeys and compared
                        ' directly with 3 and 2 below. Values that match no case leave flg
                        ' unchanged in this Select.
                        Dim rm2excpt As IuRemoteExceptKeys = CType(rm2nd.ExceptKey, IuRemoteExceptKeys)

                        Select Case rm2excpt

                            Case IuRemoteExceptKeys.WirelessSender_JP

                                '無線送信機
                                flg = False

                            Case IuRemoteExceptKeys.WirelessReceiver_JP

                                '無線受信機でFirstObjが都市部集中ならChk Out
                                If rm1st.ExceptKey = 3 Then

                                    flg = False

                                End If

                        End Select

                        '先付RCは第2リモコン居ない
                        If rm2nd.ExceptKey = 2 Then

                            flg = False

                        End If

                    End If

                    If flg Then

                        ' A candidate is rejected if its NotCombiOptions holds the key of any
                        ' accessory on the unit. Because flg is then False, it is also added again
                        ' at the Else below. The list may therefore hold it twice, which only
                        ' affects the Contains test further down.
                        For Each acc In Me._indoorUnit.Accessories

                            If rm2nd.NotCombiOptions.ContainsKey(acc.Key) Then

                                except2ndRemocons.Add(rm2nd)

                                flg = False

                                Exit For

                            End If

                        Next

                    End If

                    '適用品番を参照
                    If flg Then

                        ' An empty entry for _activeSysDiv means "no applicable list", not
                        ' "nothing applies". In that case the division's RemoteControllersNew
                        ' decides instead. For example, a model with no entries for the active
                        ' division still lists any remote whose Key is in RemoteControllersNew.
                        If iumodel.RemoteControllers(Me._activeSysDiv).Count > 0 Then

                            '適用ありの場合

                            flg = iumodel.RemoteControllers(Me._activeSysDiv).ContainsKey(rm2nd.Key)

                        Else

                            '適用品番設定がない場合は新機種参照

                            flg = iudiv.RemoteControllersNew.ContainsKey(rm2nd.Key)

                        End If

                    End If

                    ' The same remote may be chosen as both first and second only when its
                    ' Maxcount is not 1. With Maxcount 2, for example, the first remote's own
                    ' model stays in the follower list.
                    If flg AndAlso rm2nd.Key = rm1st.Key Then

                        If rm1st.Maxcount = 1 Then

                            flg = False

                        End If

                    End If

                    ' Age is checked only in TypeNew documents. There, only TypeNew remotes
                    ' survive, and documents of any other age accept remotes of any age.
                    If flg AndAlso CurrentDocument.AgeNumber = AgeNumber.TypeNew Then

                        flg = (rm2nd.AgeNumber = AgeNumber.TypeNew)

                    End If

                    If flg Then

                        ' Model number is the dictionary key, so the first entry added for a model
                        ' number wins. A hidden remote (HideFlag True) that passes every check is
                        ' neither listed nor recorded as excluded.
                        If Not Me._2ndRmList.ContainsKey(rm2nd.ModelNumber) Then

                            If rm2nd.HideFlag = False Then

                                Dim sname As String = Me.SetRemoconComboItem(rm2nd, False)

                                Me._rmFollwerC1Combo.AddItem(sname)

                                Me._2ndRmList.Add(rm2nd.ModelNumber, rm2nd)

                            End If

                        End If

                    Else

                        except2ndRemocons.Add(rm2nd)

                    End If

                Next

                '設定済み機種の第2リモコンが一覧にない場合一覧に追加する

                If Me._initialRMCFlr IsNot Nothing Then

                    If Not except2ndRemocons.Contains(Me._initialRMCFlr) Then

                        Dim sdisp As String

                        sdisp = "{0};{1};{2}"

                        sdisp = String.Format(sdisp, Me._initialRMCFlr.ModelNumber, Me._initialRMCFlr.Name, Me._initialRMCFlr.Maxcount.ToString())

                        Me.SetDisconItem(Me._initialRMCFlr, Me._initialRMCFlr.ModelNumber, sdisp, Me._2ndRmList, Me._rmFollwerC1Combo, ComboItemTypes.RemoteController)

                    End If

                End If

                ' _2ndRmList holds only real remotes, never the None row, so a list with only None
                ' disables the combo and sets its text to None.
                Me.SetC1ComboEnabled(Me._rmFollwerC1Combo, Me._2ndRmList.Any)

                If Me._2ndRmList.Any() = False Then

                    Me._rmFollwerC1Combo.Text = Item_None

                End If

            Else

                ' With no first remote, whether selected or borrowed, no follower can be offered.
                Me.SetC1ComboEnabled(Me._rmFollwerC1Combo, False)

                Me._rmFollwerC1Combo.Text = Item_None

            End If

        Else

            Me.SetC1ComboEnabled(Me._rmFollwerC1Combo, False)

            Me._rmFollwerC1Combo.Text = Item_None

        End If

    End Sub

    ''' <summary>
    ''' Builds the row text as model number, name and Maxcount joined by semicolons. ";Yes" is
    ''' appended only when is1st is True and the remote supports the schedule timer. For example,
    ''' model A, name B, Maxcount 2 with timer support gives "A;B;2;Yes" as a first row and "A;B;2"
    ''' otherwise. GroupSelected_JpCustom passes True for second remotes too.
    ''' </summary>
    Private Function SetRemoconComboItem(rm As FixedRemoteController, is1st As Boolean) As String
        Dim dispName As String = String.Empty

        dispName = String.Concat(rm.ModelNumber, ";", rm.Name, ";", rm.Maxcount.ToString())

        If is1st AndAlso rm.ScheduleTimerSupport Then

            dispName = String.Concat(dispName, ";", "Yes")

        End If

        Return dispName
    End Function

#End Region

#Region "JP Custom Add"

    ''' <summary>
    ''' Shows the division's image, then rebuilds the model combo. Recalculation is skipped while
    ''' _dataLoading is set.
    ''' </summary>
    Private Sub TypeSelect_JpCustom(sender As Object, e As EventArgs)

        If Me._jpCustomLoading Then Exit Sub

        If Me._typeComboBox.SelectedItem IsNot Nothing Then

            Dim _uType As FixedIndoorUnitDivision

            _uType = GetSelectType()

            Me._indoorUnitImagePictureBox.BackgroundImage = CurrentDocument.ImageManager.GetImage(_uType.ImageName)

        End If

        Me.RefreshModelCombo()

        If Me._dataLoading = False Then

            Me.CallCalc()

        End If

    End Sub

    ''' <summary>
    ''' Runs in a fixed order. It keeps or resets the fan speed, refreshes remotes according to the
    ''' control mode, sets the PMV kit controls and rated capacity labels, then writes the model,
    ''' division and panel into _indoorUnit before the tube, accessory and panel refreshes and the
    ''' final calculation.
    ''' </summary>
    Private Sub ModelSelect_JpCustom(sender As Object, e As EventArgs)

        If Me._jpCustomLoading Then Exit Sub

        ' The previous selection and item count are captured before RefreshFanCombo replaces the
        ' items. If the count changes, defaults are reapplied through _fanSpeed. If it stays the
        ' same, the previous speed is kept when still listed; otherwise the document default is
        ' used if listed, else High. For example, moving between two three-speed models keeps
        ' Medium.
        Dim prevFanSpeedSelect As FanSpeeds = Me.GetSelectFanSpeed()

        Dim prevFanSps As Integer = Me._fanSpeedComboBox.Items.Count

        Me.RefreshFanCombo()

        If prevFanSps <> Me._fanSpeedComboBox.Items.Count Then

            If Me._fanSpeed IsNot Nothing Then

                '旧機種は標準、他はLowを選択

                Me._fanSpeed.GetDefaultValues()

            End If

        Else

            If Me._fanSpeedComboBox.Items.Contains(prevFanSpeedSelect) Then

                Me._fanSpeedComboBox.SelectedItem = prevFanSpeedSelect

            Else

                If Me._fanSpeedComboBox.Items.Count > 0 Then

                    If Me._fanSpeedComboBox.Items.Contains(CurrentDocument.Properties.DefaultFanSpeed) Then

                        Me._fanSpeedComboBox.SelectedItem = CurrentDocument.Properties.DefaultFanSpeed

                    Else

                        Me._fanSpeedComboBox.SelectedItem = FanSpeeds.High

                    End If

                End If

            End If

        End If

        Dim chkInnerTblUpdate As Boolean = False

        Dim redrawAccBtn As Boolean = False

        ' Select Case True takes the first true case. Individual or header mode asks for a full
        ' remote refresh. Follower mode asks only for a follower redraw, and only when the second
        ' remote's state is neither ReferGrpFollow2nd nor My2nd.
        Select Case True

            Case (Me._ctlIndividualRadioButton.Checked OrElse Me._ctlHeaderRadioButton.Checked)

                chkInnerTblUpdate = True

            Case Me._ctlFollowerRadioButton.Checked

                Dim rmcst As RemoconState = Me._changingState.Rmc2ndState

                Select Case rmcst

                    Case RemoconState.ReferGrpFollow2nd, RemoconState.My2nd

                    Case Else

                        redrawAccBtn = True

                End Select


        End Select

        If chkInnerTblUpdate Then

            ' Rebuilding the first remote combo and the custom options comes before reading the
            ' selections back, so _changingState gets the remotes that remain valid for the new
            ' model.
            Me.Refresh1stRemoteCombo()

            Me.ForceSetCustomOptions()

            If redrawAccBtn Then

                Dim selFolRCName As String = Me._rmFollwerC1Combo.Text

                Me.Refresh2ndRemoteCombo()

                If Me._2ndRmList.ContainsKey(selFolRCName) Then

                    Me._rmFollwerC1Combo.Text = selFolRCName

                Else

                    Me._rmFollwerC1Combo.SelectedIndex = 0

                End If

            End If

            Dim rm1st As FixedRemoteController = Me.GetSelect1stRm()

            Dim rm2nd As FixedRemoteController = Me.GetSelect2ndRm()

            Me._changingState.Rmc1st = rm1st

            Me._changingState.Rmc2nd = rm2nd

            If rm1st IsNot Nothing Then

                Me.RefreshScheduleTmrCombo(rm1st.ScheduleTimerSupport)

            End If

            ' A stored timer is restored only if it still appears in _timerList after the timer
            ' combo has been refreshed for the first remote's support.
            If Me._changingState.ScTimer IsNot Nothing AndAlso Me._timerList.ContainsValue(Me._changingState.ScTimer) Then

                Me._scheduleComboBox.SelectedItem = Me._changingState.ScTimer.ModelNumber

                Me._scheduleCheckBox.Checked = True

                ' A timer owned by the unit's own first or second remote, or by the group head's
                ' first remote, locks the timer controls. Any other owner leaves them editable.
                Select Case Me._changingState.TimerOwner

                    Case TimerWirelessOwner.My1stRmc, TimerWirelessOwner.My2ndRmc, TimerWirelessOwner.GrpHead1stRmc

                        Me._scheduleCheckBox.Enabled = False

                        Me.SetComboBoxEnabled(Me._scheduleComboBox, False)

                    Case Else

                        Me._scheduleCheckBox.Enabled = True

                        Me.SetComboBoxEnabled(Me._scheduleComboBox, True)

                End Select

            End If

            Me.RefreshWirelessRC(rm1st, False)

            If rm2nd IsNot Nothing Then

                Me.RefreshWirelessRC(rm2nd, True)

            End If

        End If

        ' In follower mode, the previous follower text is kept when it is still a key of
        ' _2ndRmList; otherwise the combo falls back to index 0. The resulting second remote then
        ' updates the wireless controls and _changingState.
        If chkInnerTblUpdate = False Then

            If redrawAccBtn Then

                Dim selFolRCName As String = Me._rmFollwerC1Combo.Text

                Me.Refresh2ndRemoteCombo()

                If Me._2ndRmList.ContainsKey(selFolRCName) Then

                    Me._rmFollwerC1Combo.Text = selFolRCName

                Else

                    Me._rmFollwerC1Combo.SelectedIndex = 0

                End If

                Dim rm2nd As FixedRemoteController = Me.GetSelect2ndRm()

                Me.RefreshWirelessRC(rm2nd, True)

                Me._changingState.Rmc2nd = rm2nd

            End If

        End If

        Dim iumodel As FixedIndoorUnit = Me.GetSelectModel()

        If iumodel IsNot Nothing Then

            Me._indoorUnitImagePictureBox.BackgroundImage = CurrentDocument.ImageManager.GetImage(iumodel.ImageName)

            Dim flg As Boolean = False

            ' A PMV kit is offered only when a calculation tubing system with a division exists
            ' and the model reports it connectable there. Without one, the group is disabled and
            ' the checkbox and both values are cleared.
            If Me._calcTubingSystem IsNot Nothing AndAlso Me._calcTubingSystem.SystemDivision IsNot Nothing Then

                flg = iumodel.ConnectablePMV(Me._calcTubingSystem.SystemDivision)

            End If

            If flg Then

                Me._pmvKitGroupBox.Enabled = True

                If iumodel.MandatoryPMV = True Then

                    Me._pmvKitConnectCheckBox.Enabled = False

                    Me._pmvKitConnectCheckBox.Checked = True

                Else

                    ' _mandatoryPMVBack holds the previous model's MandatoryPMV and is updated at
                    ' the end of this method. Moving from a mandatory model to an optional one
                    ' unchecks the kit and zeroes pipe and elevation. Moving between optional
                    ' models keeps the user's settings.
                    If Me._mandatoryPMVBack Then

                        Me._pmvKitConnectCheckBox.Enabled = True

                        Me._pmvKitConnectCheckBox.Checked = False

                        Me._pmvKitPipeNumericUpDown.Value = 0

                        Me._pmvKitElevationNumericUpDown.Value = 0

                    Else

                        Me._pmvKitConnectCheckBox.Enabled = True

                    End If

                End If

            Else

                Me._pmvKitGroupBox.Enabled = False

                Me._pmvKitConnectCheckBox.Checked = False

                Me._pmvKitPipeNumericUpDown.Value = 0

                Me._pmvKitElevationNumericUpDown.Value = 0

            End If

            Me.SetPMVElevationLabel()

            Dim lcDD As FixedDatas.LCDetailData = Nothing

            ' The rated labels change only when LC detail data is found for the model key;
            ' otherwise they keep their earlier text.
            If Me._activeSystem IsNot Nothing AndAlso Me._activeSystem.GetLCDetailData(lcDD, -1, iumodel.Key) Then

                Me._ratedCoolingLabel.Text = BtoDCapa(lcDD.CoolRated).ToString(Me._strFormat)

                Me._ratedSensibleLabel.Text = BtoDCapa(lcDD.SensibleRated).ToString(Me._strFormat)

                Me._ratedHeatingLabel.Text = BtoDCapa(lcDD.HeatRated).ToString(Me._strFormat)

            End If

            ' The new model, ceiling panel and division are written to _indoorUnit before the
            ' inner tubes and the accessory grid are refreshed.
            Me._indoorUnit.Master(False) = iumodel

            chkNewAgeRemocons(iumodel)

            Me._indoorUnit.CeilingPanel = Me._setCeilingPanel

            Me._indoorUnit.MasterDivision = Me.GetSelectType()

            If Me._activeSystem IsNot Nothing Then

                Me._indoorUnit.SetDxInnerTubes(isDx3pipeForDummy(), CurrentDocument.ActiveSystem.SystemDivision.PipingTableKey)

                Me._indoorUnit.SetFlexAirInnerTubes(CurrentDocument)

            End If

            Me.RefreshAccGrid()

            ' The panel combo keeps the stored ceiling panel if its model number is still listed.
            ' Otherwise it selects the first item, or nothing when the list is empty.
            If Me._setCeilingPanel IsNot Nothing AndAlso Me._panelComboBox.Items.Contains(Me._setCeilingPanel.ModelNumber) Then

                Me._panelComboBox.Text = Me._setCeilingPanel.ModelNumber

            Else

                If Me._panelComboBox.Items.Count > 0 Then

                    Me._panelComboBox.SelectedIndex = 0

                Else

                    Me._panelComboBox.SelectedIndex = -1

                End If

            End If

            Me.CallCalc()

            Me._mandatoryPMVBack = iumodel.MandatoryPMV

        End If

    End Sub

    ''' <summary>
    ''' Lists the groups this unit may follow. It skips ventilator-header groups, the group named in
    ''' _loadingState when that state was Header, and groups with no header unit for this tubing
    ''' copy key. Outside design mode it also skips groups whose IndoorUnit header belongs to a
    ''' tubing system of another product. Headers that are not IndoorUnit skip the product check.
    ''' </summary>
    Private Sub RefreshGroupCombo()

        Me._groupComboBox.Items.Clear()

        Me._groupComboBox.Text = ""

        For Each item As String In CurrentDocument.IndoorUnitGroups.Dict.Keys

            If CurrentDocument.IndoorUnitGroups.CheckVentilatorHeader(item) Then

                Continue For

            End If

            If Me._loadingState.GroupCtrl = GroupControlStats.Header AndAlso Me._loadingState.GroupName = item Then

                Continue For

            End If

            Dim unitGrp As Object = CurrentDocument.IndoorUnitGroups.GetHeaderUnit(item, Me._tubingSystemCopyKey)

            If unitGrp IsNot Nothing Then

                Dim iu As IndoorUnit = TryCast(unitGrp, IndoorUnit)

                If iu IsNot Nothing AndAlso Not Me._isDesign AndAlso Me._activeSystem IsNot Nothing AndAlso iu.TubingSystem IsNot Nothing AndAlso Me._activeSystem.Product <> iu.TubingSystem.Product Then

                    Continue For

                End If

                Me._groupComboBox.Items.Add(item)

            End If

        Next

    End Sub

    ''' <summary>
    ''' Group controls appear for every mode except Individual. The group combo is emptied on every
    ''' change before each mode refills or configures it.
    ''' </summary>
    Private Sub RadioButton_CheckedChangedJPCustom(ByVal sender As Object, ByVal e As System.EventArgs)

        If Me._jpCustomLoading Then Exit Sub

        Dim grpSlct As Boolean = (Me._ctlIndividualRadioButton.Checked = False)

        Me._groupLabel.Visible = grpSlct

        Me._groupComboBox.Visible = grpSlct

        Me._groupInfoButton.Visible = grpSlct

        Me._groupComboBox.Items.Clear()

        Me._groupComboBox.Text = ""

        Select Case True

            Case Me._ctlIndividualRadioButton.Checked

                Me._changingState.GroupCtrl = GroupControlStats.Individual

                Me._changingState.GroupName = ""

                ' The unit's own remotes are restored when _followerUnchek is set or when no first
                ' remote is available.
                If Me._followerUnchek OrElse Not Me._1stRmList.Any() Then

                    Me.FrollowerUnCheck()

                End If

            Case Me._ctlHeaderRadioButton.Checked

                ' onlyfUnchk is true when returning to Header mode for a unit that was loaded as a
                ' header. The combo has no items in this branch, so the text restored from
                ' _loadingState becomes the group name.
                Dim onlyfUnchk As Boolean = (Me._followerUnchek AndAlso Me._loadingState.GroupCtrl = GroupControlStats.Header)

                Me._groupComboBox.MaxDropDownItems = 1

                Me._groupComboBox.AutoCompleteMode = AutoCompleteMode.None

                If onlyfUnchk AndAlso Me._loadingState.GroupName <> String.Empty Then

                    Me._groupComboBox.Text = Me._loadingState.GroupName

                End If

                Me._groupInfoButton.Enabled = True

                Me._groupComboBox.Enabled = True

                Me._changingState.GroupCtrl = GroupControlStats.Header

                Me._changingState.GroupName = Me._groupComboBox.Text

                If Me._followerUnchek OrElse Not Me._1stRmList.Any() Then

                    Me.FrollowerUnCheck()

                End If

                ' If the restored name matches the loaded one, the loaded second remote text is
                ' applied, and the combo is locked unless that remote was the unit's own (My2nd).
                ' _changingState then takes everything from _loadingState.
                If onlyfUnchk AndAlso Me._groupComboBox.Text = Me._loadingState.GroupName Then

                    With Me._loadingState

                        If .Rmc2nd IsNot Nothing Then

                            If .Rmc2ndState = RemoconState.My2nd Then

                                Me._rmFollwerC1Combo.Text = .Rmc2nd.ModelNumber

                            Else

                                Me._rmFollwerC1Combo.Text = .Rmc2nd.ModelNumber
                                Me.SetC1ComboEnabled(Me._rmFollwerC1Combo, False)

                            End If

                        End If

                        Me._changingState.import(Me._loadingState)

                    End With

                End If

            ' Follower mode fills the group combo. With no groups, it disables the combo and shows
            ' a localized message. With exactly one group, that group is selected and the reset
            ' below is skipped. With several groups, the remote and timer controls and the whole
            ' _changingState are cleared until a group is chosen.
            Case Me._ctlFollowerRadioButton.Checked

                Me.RefreshGroupCombo()

                Me._changingState.GroupCtrl = GroupControlStats.Follwer

                Dim chk As Boolean = True

                If Me._groupComboBox.Items.Count = 0 Then

                    Me._groupInfoButton.Enabled = False

                    Me._groupComboBox.Enabled = False

                    Me._groupComboBox.Text = MyBase.getString("D0020F0117")

                Else

                    Me._groupComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend

                    Me._groupComboBox.AutoCompleteSource = AutoCompleteSource.ListItems

                    Me._groupInfoButton.Enabled = True

                    Me._groupComboBox.Enabled = True

                    If Me._groupComboBox.Items.Count = 1 Then

                        chk = False

                        Me._groupComboBox.SelectedIndex = 0

                    End If

                End If

                If chk Then

                    Me._rmHeaderC1Combo.Text = Me.Item_None

                    Me.SetC1ComboEnabled(Me._rmHeaderC1Combo, False)

                    Me._scheduleCheckBox.Checked = False

                    Me._scheduleCheckBox.Enabled = False

                    Me._scheduleComboBox.SelectedItem = Nothing

                    Me.SetComboBoxEnabled(Me._scheduleComboBox, False)

                    Me._rmFollwerC1Combo.Text = ""

                    Me.SetC1ComboEnabled(Me._rmFollwerC1Combo, False)

                    With Me._changingState

                        .GroupName = ""

                        .Rmc1st = Nothing

                        .Rmc1stState = RemoconState.none

                        .Rmc2nd = Nothing

                        .Rmc2ndState = RemoconState.none

                        .ScTimer = Nothing

                        .TimerOwner = TimerWirelessOwner.none

                        .Wireless = Nothing

                        .WirelessOwner = TimerWirelessOwner.none

                    End With

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Returns the unit to its own remotes. The first remote is the wireless sender for a wireless
    ''' wall unit, the wireless receiver for other wireless units, and the wired remote otherwise.
    ''' If that remote is Nothing, nothing else changes. In the receiver case the sender is recorded
    ''' as Wireless, owned by the first remote. The second remote and timer state are always
    ''' cleared.
    ''' </summary>
    Private Sub FrollowerUnCheck()

        Me.Refresh1stRmc_JpCustom()

        Dim rm1st As FixedRemoteController = Nothing

        If Me._useWireless Then

            If Me._isWirelessWall Then

                rm1st = Me._setWirelessSender

            Else

                rm1st = Me._setWirelessReciver

            End If

        Else

            rm1st = Me._setWiredRmc

        End If

        If rm1st IsNot Nothing Then

            Me._rmHeaderC1Combo.Text = rm1st.ModelNumber

            Me.RefreshScheduleTmrCombo(rm1st.ScheduleTimerSupport)

            Me.SetC1ComboEnabled(Me._rmHeaderC1Combo, False)

            Me.SetComboBoxEnabled(Me._scheduleComboBox, False)

            ' The follower list is rebuilt after the header combo shows the new first remote,
            ' since Refresh2ndRmc_JpCustom reads the selected first remote.
            Me.Refresh2ndRmc_JpCustom()

            Me._rmFollwerC1Combo.Text = Item_None

            Me.SetC1ComboEnabled(Me._rmFollwerC1Combo, True)

            With Me._changingState

                '復帰時にフラグOn/Offだけ行えば復帰する

                .GroupCtrl = GroupControlStats.Individual

                .GroupName = ""

                If Me._useWireless Then

                    If Me._isWirelessWall Then

                        .Rmc1st = Me._setWirelessSender

                        .Rmc1stState = RemoconState.My1st

                        .Wireless = Nothing

                        .WirelessOwner = TimerWirelessOwner.none

                    Else

                        .Rmc1st = Me._setWirelessReciver

                        .Rmc1stState = RemoconState.My1st

                        .Wireless = Me._setWirelessSender

                        .WirelessOwner = TimerWirelessOwner.My1stRmc

                    End If

                Else

                    .Rmc1st = Me._setWiredRmc

                    .Rmc1stState = RemoconState.My1st

                    .Wireless = Nothing

                    .WirelessOwner = TimerWirelessOwner.none

                End If

                .Rmc2nd = Nothing

                .Rmc2ndState = RemoconState.none

                .ScTimer = Nothing

                .TimerOwner = TimerWirelessOwner.none

            End With

        End If

    End Sub

    ''' <summary>
    ''' Copies the chosen group's header remotes into _changingState. One header remote fills only
    ''' the first slot, two fill both, and any other count fills neither. The sender is recorded
    ''' only for a remote with ExceptKey 3, and the timer only when the head's first remote supports
    ''' timers.
    ''' </summary>
    Private Sub GroupSelected_JpCustom(sender As Object, e As EventArgs)

        If Me._jpCustomLoading Then Exit Sub

        If Me._groupComboBox.SelectedItem IsNot Nothing Then

            Me._changingState.GroupName = Me._groupComboBox.SelectedItem

            Dim grpNm As String = CStr(Me._groupComboBox.SelectedItem)

            Dim selectFanSp As FanSpeeds = FanSpeeds.High

            Dim rmHead1st As FixedRemoteController = Nothing

            Dim rmHead2nd As FixedRemoteController = Nothing

            Dim rmHeadWls As FixedRemoteController = Nothing

            Dim stmHeadTm As FixedCentralController = Nothing

            Dim iuGrp As IndoorUnit = TryCast(CurrentDocument.IndoorUnitGroups.GetHeaderUnit(grpNm, Me._tubingSystemCopyKey), IndoorUnit)

            Dim get2nd As Boolean = False

            If iuGrp IsNot Nothing Then

                If iuGrp.Master(False) IsNot Nothing Then

                    selectFanSp = iuGrp.FanSpeed

                    Dim fSps As FanSpeeds = iuGrp.Master(False).FanSpeeds

                End If

                Select Case iuGrp.RemoteControllers.Count

                    Case 1

                        rmHead1st = iuGrp.RemoteControllers(0)

                    Case 2

                        rmHead1st = iuGrp.RemoteControllers(0)

                        rmHead2nd = iuGrp.RemoteControllers(1)

                End Select

                rmHeadWls = iuGrp.WirelessSender

                stmHeadTm = iuGrp.ScheduleTimer

                If rmHead1st IsNot Nothing Then

                    Me._changingState.Rmc1st = rmHead1st

                    Me._changingState.Rmc1stState = RemoconState.ReferGrpHead1st

                    If rmHeadWls IsNot Nothing AndAlso rmHead1st.ExceptKey = 3 Then

                        Me._changingState.Wireless = rmHeadWls

                        Me._changingState.WirelessOwner = TimerWirelessOwner.GrpHead1stRmc

                    End If

                    If stmHeadTm IsNot Nothing AndAlso rmHead1st.ScheduleTimerSupport Then

                        Me._changingState.ScTimer = stmHeadTm

                        Me._changingState.TimerOwner = TimerWirelessOwner.GrpHead1stRmc

                    End If

                End If

                If rmHead2nd IsNot Nothing Then

                    get2nd = True

                    Me._changingState.Rmc2nd = rmHead2nd

                    Me._changingState.Rmc2ndState = RemoconState.ReferGrpHead2nd

                    If rmHeadWls IsNot Nothing AndAlso rmHead2nd.ExceptKey = 3 Then

                        Me._changingState.Wireless = rmHeadWls

                        Me._changingState.WirelessOwner = TimerWirelessOwner.GrpHead2ndRmc

                    End If

                End If

            End If

            ' If the header has no second remote, GetHas2ndRemoteUnit looks in the group for
            ' another unit that has one and reports its kind through ogType. For 室内機 that unit's
            ' first remote is used, and its sender is used if the header had none. For 全熱交換ユニット
            ' the Ventilator's first remote is used.
            If get2nd = False Then

                Dim ogType As ObjectTypeKeys = ObjectTypeKeys.None

                Dim offHead2Unit As Object = CurrentDocument.IndoorUnitGroups.GetHas2ndRemoteUnit(grpNm, ogType, Me._tubingSystemCopyKey)

                Select Case ogType

                    Case ObjectTypeKeys.室内機

                        Dim iu As IndoorUnit = DirectCast(offHead2Unit, IndoorUnit)

                        rmHead2nd = iu.RemoteControllers(0)

                        If rmHeadWls Is Nothing Then

                            If iu.WirelessSender IsNot Nothing Then

                                rmHeadWls = iu.WirelessSender

                            End If

                        End If

                    Case ObjectTypeKeys.全熱交換ユニット

                        Dim vu As Ventilator = DirectCast(offHead2Unit, Ventilator)

                        rmHead2nd = vu.RemoteControllers(0)

                End Select

                If rmHead2nd IsNot Nothing Then

                    Me._changingState.Rmc2nd = rmHead2nd

                    Me._changingState.Rmc2ndState = RemoconState.ReferGrpFollow2nd

                    If rmHeadWls IsNot Nothing AndAlso rmHead2nd.ExceptKey = 3 Then

                        Me._changingState.Wireless = rmHeadWls

                        Me._changingState.WirelessOwner = TimerWirelessOwner.GrpHead2ndRmc

                    End If

                End If

            End If

            ' The header combo holds only the head's first remote and is locked. The timer
            ' controls are locked as well.
            Me._rmHeaderC1Combo.Text = Me.Item_None

            If rmHead1st IsNot Nothing Then

                Me._rmHeaderC1Combo.ClearItems()

                Me._rmHeaderC1Combo.AddItem(SetRemoconComboItem(rmHead1st, True))

                Me._rmHeaderC1Combo.SelectedIndex = 0

            End If

            Me.SetC1ComboEnabled(Me._rmHeaderC1Combo, False)

            Me._scheduleCheckBox.Checked = False

            Me._scheduleComboBox.SelectedItem = Nothing

            If stmHeadTm IsNot Nothing Then

                Me.RefreshScheduleTmrCombo(rmHead1st.ScheduleTimerSupport)

                Me._scheduleCheckBox.Checked = True

                Me._scheduleComboBox.SelectedItem = stmHeadTm.ModelNumber

            End If

            Me._scheduleCheckBox.Enabled = False

            Me.SetComboBoxEnabled(Me._scheduleComboBox, False)

            Me._rmFollwerC1Combo.Text = ""

            ' With no second remote anywhere in the group, the follower combo is enabled at None
            ' and is rebuilt only if _2ndRmList is empty. When a second remote exists, the combo
            ' shows only that remote and is locked, and _2ndRmList is left empty.
            If rmHead2nd Is Nothing Then

                If rmHead1st IsNot Nothing Then

                    If Me._2ndRmList.Any() = False Then

                        Me.Refresh2ndRemoteCombo()

                    End If

                    Me._rmFollwerC1Combo.Text = Me.Item_None

                    Me.SetC1ComboEnabled(Me._rmFollwerC1Combo, True)

                End If

            Else

                Me._rmFollwerC1Combo.ClearItems()

                Me._2ndRmList.Clear()

                Me._rmFollwerC1Combo.AddItem(Me.SetRemoconComboItem(rmHead2nd, True))

                Me._rmFollwerC1Combo.SelectedIndex = 0

                Me.SetC1ComboEnabled(Me._rmFollwerC1Combo, False)

            End If

            ' The head's fan speed is mapped onto however many speeds the combo lists. Five keeps
            ' it as is. Three turns MediumPlus into High and LowPlus into Medium. Two turns
            ' anything but Low into High and leaves the current selection for Low. For example,
            ' LowPlus with three items selects Medium.
            If Me._fanSpeedComboBox.Items.Count > 0 Then

                Select Case Me._fanSpeedComboBox.Items.Count

                    Case 5

                        Me._fanSpeedComboBox.SelectedItem = selectFanSp

                    Case 3

                        Select Case selectFanSp

                            Case FanSpeeds.MediumPlus

                                Me._fanSpeedComboBox.SelectedItem = FanSpeeds.High

                            Case FanSpeeds.LowPlus

                                Me._fanSpeedComboBox.SelectedItem = FanSpeeds.Medium

                            Case Else

                                Me._fanSpeedComboBox.SelectedItem = selectFanSp

                        End Select

                    Case 2

                        If selectFanSp <> FanSpeeds.Low Then

                            Me._fanSpeedComboBox.SelectedItem = FanSpeeds.High

                        End If

                End Select

            End If

        End If

        ' The group remote check runs even when no group is selected, but not while
        ' _jpCustomLoading is set.
        checkGroupRcCondition()

    End Sub

#End Region

End Class
