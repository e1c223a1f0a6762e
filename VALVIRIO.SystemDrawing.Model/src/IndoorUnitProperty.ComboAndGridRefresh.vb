' Rebuilds the choice lists of the indoor unit property dialog: the follower (second) remote
' controller combo, the schedule timer combo, the ceiling panel combo and the accessory grid. Each
' refresh clears a combo together with the dictionary that mirrors its items by model number
' (_2ndRmList, _timerList, _panelList). It then filters catalog entries by product, second region,
' cycle, age number and the not-combinable tables. The initial item is handed to SetDisconItem
' when no filter rejected it. RefreshAccGrid reads the current first and second remote selections
' and prunes _indoorUnit.Accessories, and Refresh2ndRemoteCombo reads those same accessories, so
' what one refresh shows depends on the state the other leaves behind.
Imports System.Drawing.Drawing2D
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1List
Imports System.Windows.Forms.DataVisualization.Charting
Imports Belnedex.ExBook.EC

Partial Public Class IndoorUnitProperty
    Inherits DialogBaseBase

    ''' <summary>
    ''' Windows message number that turns a window's redrawing on or off.
    ''' </summary>
    Private Const WM_SETREDRAW = &HB

#Region "Form"

#End Region
#Region "Curve"
    Private Sub RefreshWirelessRC(selectRC As FixedRemoteController, Optional is2nd As Boolean = False)
    End Sub
#End Region


#Region "C1Combo"


    ''' <summary>
    ''' Refills the follower remote combo with remotes that may be paired with the current first
    ''' remote, and keeps _2ndRmList in step with the combo rows.
    ''' </summary>
    Private Sub Refresh2ndRemoteCombo()
        ' Custom mode has its own list builder and returns before the Try, so no begin/end update
        ' pair is opened for it.
        If _jpCustom Then
            Refresh2ndRmc_JpCustom()
            Return
        End If
        ' The Finally makes sure EndControlUpdate always balances BeginControlUpdate, even if a
        ' lookup below throws.
        Try
            BeginControlUpdate(_rmFollwerC1Combo)
            ' Combo and dictionary are cleared together; each real row added below has a matching
            ' dictionary entry keyed by model number.
            _2ndRmList.Clear()
            _rmFollwerC1Combo.ClearItems()

            ' The leading row uses the same three-column "model;name;maxcount" layout with empty
            ' name and count, and is not entered in _2ndRmList.
            _rmFollwerC1Combo.AddItem(Item_None & ";" & ";")

            ' These keys stay None when there is no tubing system copy or document, and
            ' CheckCombined then receives None.
            Dim product As ProductEnum = ProductEnum.None
            Dim rgKey As SecondRegionKeys = SecondRegionKeys.None
            Dim cycleKey As CycleKeys = CycleKeys.none

            If _tubingSystemCopy IsNot Nothing Then
                product = _tubingSystemCopy.Product
            End If
            If CurrentDocument IsNot Nothing Then
                rgKey = CurrentDocument.Properties.SecondRegion
                cycleKey = CurrentDocument.Properties.Cycle
            End If

            Dim enableRmcList As New List(Of FixedRemoteController)

            Dim selectType As FixedIndoorUnitDivision = GetSelectType()
            Dim selectUnit As FixedIndoorUnit = GetSelectModel()
            ' A list is built only when both a unit type and a model are selected; otherwise the
            ' combo is disabled below.
            If selectType IsNot Nothing AndAlso selectUnit IsNot Nothing Then
                Dim select1stRm As FixedRemoteController = GetSelect1stRm()
                ' With no first remote of its own, a follower unit borrows the first remote of its
                ' group's header unit so the pairing rules still have a reference.
                If select1stRm Is Nothing AndAlso _ctlFollowerRadioButton.Checked Then
                    Dim groupName = _indoorUnit.GroupName
                    ' A group picked in the combo overrides the group name stored on the unit.
                    If _groupComboBox.SelectedItem IsNot Nothing Then
                        groupName = CStr(_groupComboBox.SelectedItem)
                    End If
                    Dim ctrlObj As Object = CurrentDocument.IndoorUnitGroups.GetHeaderUnit(groupName, -1)
                    If ctrlObj IsNot Nothing Then
                        ' The header may be a plain indoor unit, which gives its first remote, or
                        ' a FlexAirUnit, which gives Remocon1st.
                        Dim indoor As IndoorUnit = TryCast(ctrlObj, IndoorUnit)
                        If indoor IsNot Nothing AndAlso indoor.RemoteControllers.Any Then
                            select1stRm = indoor.RemoteControllers(0)
                        Else
                            Dim fa As IndoorUnit.FlexAirUnit = TryCast(ctrlObj, IndoorUnit.FlexAirUnit)
                            If fa IsNot Nothing AndAlso fa.Remocon1st IsNot Nothing Then
                                select1stRm = fa.Remocon1st
                            End If
                        End If
                    End If
                End If
                If select1stRm IsNot Nothing Then
                    ' The model's bundled remote is offered first unless it is the same object as
                    ' the first remote.
                    If selectUnit.IncludeRemoteController IsNot Nothing AndAlso select1stRm IsNot selectUnit.IncludeRemoteController Then
                        Dim fixRm As FixedRemoteController = selectUnit.IncludeRemoteController
                        Dim str As String = fixRm.ModelNumber & ";"
                        str += fixRm.Name & ";"
                        str += fixRm.Maxcount.ToString
                        _rmFollwerC1Combo.AddItem(str)
                        ' Dictionary.Add would throw on a duplicate key, but the dictionary was
                        ' cleared above, so this is its first entry.
                        _2ndRmList.Add(fixRm.ModelNumber, fixRm)
                    End If

                    ' Each candidate passes a chain of tests, and each test runs only while enable
                    ' is still True; a rejected remote ends in enableRmcList.
                    For Each remoteController As FixedRemoteController In GetRemoteControllers(True)
                        Dim enable As Boolean = remoteController.CheckCombined(product, rgKey, cycleKey, True)
                        If enable Then
                            ' Rejected when the first remote lists this remote as not combinable.
                            If select1stRm.NotCombiRemocons.ContainsKey(remoteController.Key) Then
                                enable = False
                            End If
                        End If
                        If enable Then
                            ' Rejected when any accessory already on the unit is listed as not
                            ' combinable with this remote.
                            For Each accessory As FixedIndoorUnit_Option In _indoorUnit.Accessories
                                If remoteController.NotCombiOptions.ContainsKey(accessory.Key) Then
                                    enableRmcList.Add(remoteController)
                                    enable = False
                                    Exit For
                                End If
                            Next
                        End If
                        If enable Then
                            ' A non-empty per-system-division list on the model takes precedence;
                            ' only when it is empty does the type's RemoteControllersNew decide.
                            If selectUnit.RemoteControllers(_activeSysDiv).Count > 0 Then
                                enable = selectUnit.RemoteControllers(_activeSysDiv).ContainsKey(remoteController.Key)
                            Else
                                enable = selectType.RemoteControllersNew.ContainsKey(remoteController.Key)
                            End If
                        End If

                        ' The same model as the first remote is allowed only when its Maxcount
                        ' exceeds 1; with Maxcount 1 it could not appear twice.
                        If enable AndAlso remoteController.Key = select1stRm.Key AndAlso select1stRm.Maxcount = 1 Then
                            enable = False
                        End If
                        ' For a document whose age number is AGE_NULL, only TypeNew remotes
                        ' qualify.
                        If enable AndAlso CurrentDocument.AgeNumber = AgeNumber.AGE_NULL Then
                            enable = remoteController.AgeNumber = AgeNumber.TypeNew
                        End If
                        If enable Then
                            ' Skips model numbers already listed, such as the bundled remote added
                            ' above, and hidden remotes; hidden ones are neither shown nor added
                            ' to the rejected list.
                            If Not _2ndRmList.ContainsKey(remoteController.ModelNumber) AndAlso Not remoteController.HideFlag Then
                                Dim str As String = remoteController.ModelNumber & ";"
                                str += remoteController.Name & ";"
                                str += remoteController.Maxcount.ToString
                                _rmFollwerC1Combo.AddItem(str)
                                _2ndRmList.Add(remoteController.ModelNumber, remoteController)
                            End If
                        Else
                            ' Despite its name, enableRmcList collects the rejected remotes.
                            enableRmcList.Add(remoteController)
                        End If
                    Next

                    ' The remote the dialog opened with goes to SetDisconItem unless a filter
                    ' explicitly rejected it. A hidden initial remote still qualifies, because it
                    ' never entered enableRmcList.
                    If _initialRMCFlr IsNot Nothing AndAlso Not enableRmcList.Contains(_initialRMCFlr) Then
                        Dim showStr As String = String.Format("{0};{1};{2}", _initialRMCFlr.ModelNumber, _initialRMCFlr.Name, _initialRMCFlr.Maxcount.ToString)
                        SetDisconItem(_initialRMCFlr, _initialRMCFlr.ModelNumber, showStr, _2ndRmList, _rmFollwerC1Combo, IndoorUnitProperty.ComboItemTypes.RemoteController)
                    End If

                    ' Only real entries count toward enabling, because the leading row was not
                    ' added to _2ndRmList.
                    SetC1ComboEnabled(_rmFollwerC1Combo, _2ndRmList.Any)
                    ' When entries exist, the combo text is left as it was.
                    If _2ndRmList.Any() Then
                    Else
                        _rmFollwerC1Combo.Text = Item_None
                    End If
                Else
                    ' No first remote, own or borrowed: there is nothing to pair with.
                    SetC1ComboEnabled(_rmFollwerC1Combo, False)
                    _rmFollwerC1Combo.Text = Item_None
                End If
            Else
                SetC1ComboEnabled(_rmFollwerC1Combo, False)
                _rmFollwerC1Combo.Text = Item_None
            End If
        Finally
            EndControlUpdate(_rmFollwerC1Combo)
        End Try
    End Sub

#End Region
#Region "Combo"
    ''' <summary>
    ''' Rebuilds the schedule timer combo from the central controller catalog when timers are
    ''' supported, keeping the earlier selection if it is still listed.
    ''' </summary>
    Private Sub RefreshScheduleTmrCombo(timerSup As Boolean)
        Dim product As ProductEnum = ProductEnum.None
        Dim rgKey As SecondRegionKeys = SecondRegionKeys.None

        If _tubingSystemCopy IsNot Nothing Then
            product = _tubingSystemCopy.Product
        End If

        If CurrentDocument IsNot Nothing Then
            rgKey = CurrentDocument.Properties.SecondRegion
        End If

        ' The selected text is captured before Items.Clear wipes the selection, so it can be
        ' restored at the end.
        Dim selectedName As String = ""
        If _scheduleComboBox.SelectedItem IsNot Nothing Then
            selectedName = CStr(_scheduleComboBox.SelectedItem)
        End If
        Dim enableSchedule As New List(Of FixedCentralController)
        _scheduleComboBox.Items.Clear()
        _timerList.Clear()
        If timerSup Then
            For Each centralController As FixedCentralController In FixedDatas.CentralControllers
                ' Hidden, non-timer and incompatible controllers are skipped silently. Unlike the
                ' remote check, this one takes no cycle key.
                If Not centralController.HideFlag AndAlso centralController.IsScheduleTimer AndAlso centralController.CheckCombined(product, rgKey, False) Then
                    Dim enable As Boolean = True
                    If CurrentDocument.AgeNumber = AgeNumber.AGE_NULL Then
                        enable = centralController.AgeNumber = AgeNumber.TypeNew
                    End If
                    If enable Then
                        _scheduleComboBox.Items.Add(centralController.ModelNumber)
                        _timerList.Add(centralController.ModelNumber, centralController)
                    Else
                        ' Only age-rejected timers are recorded here, and this list decides
                        ' whether the initial timer may be re-added.
                        enableSchedule.Add(centralController)
                    End If
                End If
            Next

            ' The timer the dialog opened with is handed to SetDisconItem unless the age rule
            ' rejected it.
            If _initialScTmr IsNot Nothing AndAlso Not enableSchedule.Contains(_initialScTmr) Then
                Dim showStr As String = String.Format("{0}", _initialScTmr.ModelNumber)
                SetDisconItem(_initialScTmr, _initialScTmr.ModelNumber, showStr, _timerList, _scheduleComboBox, IndoorUnitProperty.ComboItemTypes.ScheduleTimer)
            End If
            ' The old selection comes back only if that model is listed again; otherwise the combo
            ' stays unselected.
            If _scheduleComboBox.Items.Contains(selectedName) Then
                _scheduleComboBox.SelectedItem = selectedName
            End If
        Else
            ' Without timer support the list stays empty, and the schedule option is switched off.
            If _scheduleCheckBox.Checked Then
                _scheduleCheckBox.Checked = False
            End If
        End If
    End Sub


#End Region

#Region "Accessory Grid"

#End Region

#Region "Control event"


#End Region


#Region "Drawing"

    ''' <summary>
    ''' Rebuilds the ceiling panel combo and the accessory grid for the selected model, removes
    ''' accessories the model does not offer, and fires PanelSelect when the chosen panel object
    ''' changes.
    ''' </summary>
    Private Sub RefreshAccGrid()
        Dim cateText = "Type: "

        ' Setting Rows.Count to 1 keeps row 0 and drops every earlier data row; curRowIndex then
        ' tracks the last row written.
        Dim curRowIndex As Integer = 1
        _accGrid.Rows.Count = curRowIndex

        Dim selectUnit As FixedIndoorUnit = GetSelectModel()
        ' With no model selected, the unit's accessories are cleared (if there is a unit) and the
        ' grid keeps only row 0; the panel combo is left untouched.
        If selectUnit Is Nothing Then
            If _indoorUnit Is Nothing Then
                Return
            Else
                _indoorUnit.Accessories.Clear()
                Return
            End If
        End If

        Dim connectOptions As New List(Of FixedIndoorUnit_Option)
        Dim remoteOptions As New List(Of FixedIndoorUnit_Option)
        Dim otherOptions As New List(Of FixedIndoorUnit_Option)
        Dim removeOptions As New List(Of FixedIndoorUnit_Option)

        ' The panel chosen before the rebuild is kept so a change can be detected after the combo
        ' is refilled.
        Dim selectedPanel As FixedIndoorUnit_Option = GetSelectPanel() '"prev select panel"
        _panelComboBox.Items.Clear()
        _panelList.Clear()

        ' The selected first and second remotes can veto accessories through their NotCombiOptions
        ' tables.
        Dim checkRmcList As New List(Of FixedRemoteController)
        Dim select1stRm As FixedRemoteController = GetSelect1stRm()
        If select1stRm IsNot Nothing Then
            checkRmcList.Add(select1stRm)
        End If
        Dim select2ndRm As FixedRemoteController = GetSelect2ndRm()
        If select2ndRm IsNot Nothing Then
            checkRmcList.Add(select2ndRm)
        End If

        Dim product As ProductEnum = ProductEnum.None
        Dim rgKey As SecondRegionKeys = SecondRegionKeys.None
        Dim sysDivKey As Integer = 0

        If _tubingSystemCopy IsNot Nothing Then
            product = _tubingSystemCopy.Product
            sysDivKey = _tubingSystemCopy.SystemDivisionKey
        End If
        If CurrentDocument IsNot Nothing Then
            rgKey = CurrentDocument.Properties.SecondRegion
        End If
        ' Accessories that fail CheckCombined or are vetoed by a remote are neither shown nor
        ' removed; they stay on the unit.
        For Each acce As FixedIndoorUnit_Option In _indoorUnit.Accessories
            Dim isEnable As Boolean = acce.CheckCombined(product, rgKey, sysDivKey, False)
            If isEnable Then
                For Each checkRm In checkRmcList
                    If checkRm.NotCombiOptions.ContainsKey(acce.Key) Then
                        isEnable = False
                        Exit For
                    End If
                Next
            End If
            If isEnable Then
                ' Categories 6 to 11 are connection options, category 3 splits by the TCC-Link
                ' flag, and 4 and 12 are other options. Each goes to removeOptions when the model
                ' does not offer it in the matching table. Other categories are ignored and kept.
                Select Case acce.CategoryKey
                    Case 6 To 11
                        If selectUnit.Connects.ContainsValue(acce) Then
                            connectOptions.Add(acce)
                        Else
                            removeOptions.Add(acce)
                        End If
                    Case 3
                        If acce.IsTCCLink Then
                            If selectUnit.Options.ContainsValue(acce) Then
                                otherOptions.Add(acce)
                            Else
                                removeOptions.Add(acce)
                            End If
                        Else
                            If selectUnit.LocalOps.ContainsValue(acce) Then
                                remoteOptions.Add(acce)
                            Else
                                removeOptions.Add(acce)
                            End If
                        End If
                    Case 4, 12
                        If selectUnit.Options.ContainsValue(acce) Then
                            otherOptions.Add(acce)
                        Else
                            removeOptions.Add(acce)
                        End If
                    Case Else
                End Select
            End If
        Next

        ' Only category 1 catalog entries are panels, and a panel is listed only when the model
        ' names it and it passes CheckCombined.
        For Each panel As FixedIndoorUnit_Option In FixedDatas.IndoorUnit_Options
            If selectUnit.Panels.Count > 0 AndAlso panel.CategoryKey = 1 AndAlso selectUnit.Panels.ContainsKey(panel.Key) AndAlso panel.CheckCombined(product, rgKey, sysDivKey, False) Then
                _panelComboBox.Items.Add(panel.ModelNumber)
                _panelList.Add(panel.ModelNumber, panel)
            End If
        Next

        ' The initial panel is handed to SetDisconItem only when at least one panel is available
        ' for the model.
        If _panelList.Any() AndAlso _initialPnl IsNot Nothing Then
            Dim showStr As String = String.Format("{0}", _initialPnl.ModelNumber)
            SetDisconItem(_initialPnl, _initialPnl.ModelNumber, showStr, _panelList, _panelComboBox, IndoorUnitProperty.ComboItemTypes.CeilingPanel)
        End If

        If selectUnit IsNot Nothing AndAlso _panelList.Any Then
            _panelGroupBox.Enabled = True
            SetComboBoxEnabled(_panelComboBox, True)

            ' While data is loading, the selection is left to the loader.
            If Not _dataLoading Then
                Dim setPanel = True
                ' Selection priority: the panel picked in the combo, then the unit's stored
                ' CeilingPanel, then the model's DefaultPanel, then the model's first panel, and
                ' otherwise none.
                Dim panel As FixedIndoorUnit_Option = GetSelectPanel()
                If panel IsNot Nothing AndAlso _panelList.ContainsValue(panel) Then
                    _panelComboBox.SelectedItem = panel.ModelNumber
                    _indoorUnit.CeilingPanel = panel
                    setPanel = False
                End If
                If setPanel AndAlso _indoorUnit.CeilingPanel IsNot Nothing AndAlso _panelList.ContainsValue(_indoorUnit.CeilingPanel) Then
                    _panelComboBox.SelectedItem = _indoorUnit.CeilingPanel.ModelNumber
                    setPanel = False
                End If
                If setPanel Then
                    If _panelList.ContainsValue(DirectCast(selectUnit.DefaultPanel, FixedIndoorUnit_Option)) Then
                        _panelComboBox.SelectedItem = DirectCast(selectUnit.DefaultPanel, FixedIndoorUnit_Option).ModelNumber
                    Else
                        ' The model's first panel is also written to the unit as its CeilingPanel.
                        If _panelList.ContainsValue(selectUnit.Panels.First.Value) Then
                            _panelComboBox.SelectedItem = selectUnit.Panels.First.Value.ModelNumber
                            _indoorUnit.CeilingPanel = selectUnit.Panels.First.Value
                        Else
                            _panelComboBox.SelectedIndex = -1
                            _indoorUnit.CeilingPanel = Nothing
                        End If
                    End If
                End If
            End If
        Else
            ' No panels for this model: the unit loses its ceiling panel and the panel controls
            ' are disabled.
            _panelComboBox.SelectedIndex = -1
            _indoorUnit.CeilingPanel = Nothing

            _panelGroupBox.Enabled = False
            SetComboBoxEnabled(_panelComboBox, False)
        End If

        ' Objects are compared by reference, so PanelSelect runs when a panel appears, disappears
        ' or is swapped. Example: previous panel P, now none, fires it; previous none and still
        ' none does not.
        If Not _dataLoading Then
            Dim pnl As FixedIndoorUnit_Option = GetSelectPanel()
            Dim doPanelSelect As Boolean = False
            If selectedPanel Is Nothing Then
                If pnl IsNot Nothing Then
                    doPanelSelect = True
                End If
            Else
                If pnl Is Nothing Then
                    doPanelSelect = True
                Else
                    doPanelSelect = pnl IsNot selectedPanel
                End If
            End If
            If doPanelSelect Then
                PanelSelect(_panelComboBox, Nothing)
            End If
        End If

        ' Removal happens after the panel handling and before the grid is drawn, so the unit keeps
        ' only options the model supports.
        For Each acce As FixedIndoorUnit_Option In removeOptions
            _indoorUnit.Accessories.Remove(acce)
        Next


        ' Each non-empty group writes a level-0 node row in _nodeStyle, then one row per option
        ' with model number, name and a quantity of 1 in columns 1 to 3.
        If connectOptions.Count > 0 Then
            _accGrid.Rows.Count += 1
            _accGrid.Rows(curRowIndex).IsNode = True
            _accGrid.Rows(curRowIndex).Node.Level = 0
            _accGrid.Rows(curRowIndex).Style = _nodeStyle
            ' The connection group always comes first, so its node row is row 1.
            _accGrid(1, 1) = cateText & FixedDatas.CategoriesEnum(2).TypeName
            For Each conn As FixedIndoorUnit_Option In connectOptions
                curRowIndex += 1
                _accGrid.Rows.Count += 1
                _accGrid(curRowIndex, 1) = conn.ModelNumber
                _accGrid(curRowIndex, 2) = conn.Name
                _accGrid(curRowIndex, 3) = 1
            Next
        End If

        If remoteOptions.Count > 0 Then
            ' curRowIndex points at the last written row, so it moves on only if an earlier group
            ' wrote rows. Example: two connection options fill rows 1 to 3, so this node row goes
            ' to row 4.
            If connectOptions.Count > 0 Then
                curRowIndex += 1
            End If
            _accGrid.Rows.Count += 1
            _accGrid.Rows(curRowIndex).IsNode = True
            _accGrid.Rows(curRowIndex).Node.Level = 0
            _accGrid.Rows(curRowIndex).Style = _nodeStyle
            _accGrid(curRowIndex, 1) = cateText & FixedDatas.CategoriesEnum(3).TypeName
            For Each remote As FixedIndoorUnit_Option In remoteOptions
                curRowIndex += 1
                _accGrid.Rows.Count += 1
                _accGrid(curRowIndex, 1) = remote.ModelNumber
                _accGrid(curRowIndex, 2) = remote.Name
                _accGrid(curRowIndex, 3) = 1
            Next
        End If

        If otherOptions.Count > 0 Then
            If connectOptions.Count > 0 OrElse remoteOptions.Count > 0 Then
                curRowIndex += 1
            End If
            _accGrid.Rows.Count += 1
            _accGrid.Rows(curRowIndex).IsNode = True
            _accGrid.Rows(curRowIndex).Node.Level = 0
            _accGrid.Rows(curRowIndex).Style = _nodeStyle
            _accGrid(curRowIndex, 1) = cateText & FixedDatas.CategoriesEnum(4).TypeName
            For Each other As FixedIndoorUnit_Option In otherOptions
                curRowIndex += 1
                _accGrid.Rows.Count += 1
                _accGrid(curRowIndex, 1) = other.ModelNumber
                _accGrid(curRowIndex, 2) = other.Name
                _accGrid(curRowIndex, 3) = 1
            Next
        End If

        ' Units flagged RoomWithin710mofLD get an extra node row with a localized heading,
        ' followed by a note row.
        If _indoorUnit.RoomWithin710mofLD Then
            If connectOptions.Count > 0 OrElse remoteOptions.Count > 0 OrElse otherOptions.Count > 0 Then
                curRowIndex += 1
            End If
            _accGrid.Rows.Count += 1
            _accGrid.Rows(curRowIndex).IsNode = True
            _accGrid.Rows(curRowIndex).Node.Level = 0
            _accGrid.Rows(curRowIndex).Style = _nodeStyle
            _accGrid(curRowIndex, 1) = MyBase.getString("D0020F0059")
            curRowIndex += 1
            _accGrid.Rows.Count += 1
            ' Custom merging makes the grid honor MergedRanges, so the note spans columns 1 and 2.
            _accGrid.AllowMerging = AllowMergingEnum.Custom
            Dim _allRange As CellRange = _accGrid.GetCellRange(curRowIndex, 1, curRowIndex, 2)
            _allRange.Data =
                MyBase.getString("D0084F0005")
            _accGrid.MergedRanges.Add(_allRange)
        End If
    End Sub

    ''' <summary>
    ''' Blanks the detail label and the values of item's direct child controls; nested containers
    ''' are not searched.
    ''' </summary>
    Private Sub ResetDesignerValue(item As Control)
        Me._pmvElvLabel.Text = ""

        For Each ctrl As Control In item.Controls
            If TypeOf ctrl Is NumericUpDown Then
                DirectCast(ctrl, NumericUpDown).Value = 0
            ElseIf TypeOf ctrl Is ComboBox Then
                ' Combo boxes lose their items, not just their selection.
                DirectCast(ctrl, ComboBox).Items.Clear()
            ElseIf TypeOf ctrl Is TextBox Then
                DirectCast(ctrl, TextBox).Text = String.Empty
            End If
        Next

        ' Adding _dxDetailButton to _pictPanel makes _pictPanel its parent, taking it out of any
        ' previous container.
        _pictPanel.Controls.Add(Me._dxDetailButton)
    End Sub

#End Region

End Class
