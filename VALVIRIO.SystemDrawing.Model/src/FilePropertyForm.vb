' Decides which choices on the file property dialog can be used, given the product, refrigerant,
' phase, anti-corrosion, cool-only and region selections already made. Each routine reads the
' current selections through helpers such as GetSelectProdct, GetSystemDivision and
' GetPrjRegionInformation, filters the fixed system divisions, outdoor units, LC detail rows or
' indoor units to match, and then sets Enabled, Visible or the combo items.
' SetAntiCorrosionEnabled stores the check box visibility in _antiCorrosionVisible, which
' LC_ChangedCheck later reads when it compares the form with _activeSystem. RefreshDxCoilIFCombo
' fills the DX interface combo that InitializeSelectDxKitCombo and GetZoningTemperatureControlTCTC
' read afterwards.
Imports C1.Win.FlexGrid
Imports ST.SystemDrawing.Controller
Imports ST.SystemDrawing.BaseObject
Imports C1.C1Excel
Imports VALVIRIO.SystemDrawing.BaseObject
Imports VALVIRIO.CommonModule
Imports ST.Common.Utility

Partial Public Class FileProperty
    Inherits DialogBaseBase

    ''' <summary>
    ''' Enables the wired and wireless remote radios in custom mode only. Each radio is enabled when
    ''' at least one LC detail row of the selected division points at a usable outdoor unit and has
    ''' a non-empty suffix for that remote kind. If custom mode is off or no division is selected,
    ''' the routine returns early and leaves the radios as they were.
    ''' </summary>
    Private Sub SetEnabledRMC()
        If Not IsSelectCustom() Then
            Exit Sub
        End If
        Dim prjRegionInfo As PrjRegInformation = GetPrjRegionInformation()
        Dim targetProduct As ProductEnum = GetSelectProdct()
        Dim selectDivisionData As FixedSystemDivision = GetSystemDivision()
        If selectDivisionData Is Nothing Then
            Exit Sub
        End If

        ' Phase defaults to single and changes only when the three-phase radio is checked, so the
        ' result is single phase when neither radio is checked.
        Dim targetPhase As PhaseKeys = PhaseKeys.SinglePhase
        If _threePhaseRadio.Checked = True Then
            targetPhase = PhaseKeys.TriplePhase
        End If

        ' A flag counts only when its box is visible and checked, so a box that is hidden but
        ' still checked does not narrow the outdoor unit list.
        Dim isAC As Boolean = _antiCorrosionCheckBox.Visible AndAlso _antiCorrosionCheckBox.Checked
        Dim isHeavyAC As Boolean = _heavyAntiCorrosionCheck.Visible AndAlso _heavyAntiCorrosionCheck.Checked

        ' The usable units are reduced to their distinct keys by grouping on Key, so units with
        ' keys 5, 5 and 7 give the keys 5 and 7 for the match below.
        Dim oduList = GetUsableLCOutdoorUnits(selectDivisionData, prjRegionInfo.Region2nd, prjRegionInfo.Frequency, targetPhase, isAC, isHeavyAC)
        ' Existance check of OutdoorUnit
        Dim existOduKeyList As IEnumerable(Of Integer) = (From odu As FixedOutdoorUnit In oduList Group By odu.Key Into Group Select Group.First.Key)
        Dim singleWiredFlg As Boolean = False
        Dim singleWirelssFlg As Boolean = False
        ' With no usable outdoor unit, both flags stay False and both remote radios end up
        ' disabled.
        If existOduKeyList.Any Then
            For Each lcdetailData As LCDetailData In GetLCDetailDatas(selectDivisionData.Key, LCType.none, True)
                ' Exist outdoor in SystemDivision
                If existOduKeyList.Contains(lcdetailData.OutdoorKey) Then
                    If lcdetailData.SuffixWired.Length > 0 Then singleWiredFlg = True
                    If lcdetailData.SuffixWireless.Length > 0 Then singleWirelssFlg = True
                    ' Once both kinds of remote have been found, the remaining rows cannot change
                    ' either flag, so the scan stops.
                    If singleWiredFlg AndAlso singleWirelssFlg Then
                        Exit For
                    End If
                End If
            Next lcdetailData
        End If
        _lcRemoteWiredRadio.Enabled = singleWiredFlg
        _lcRemoteWirelessRadio.Enabled = singleWirelssFlg
    End Sub
    ''' <summary>
    ''' Enables the single-phase and three-phase radios. The candidate divisions are those of the
    ''' selected product that allow the chosen refrigerant: R32 when its radio is checked, otherwise
    ''' R410A. For every LC detail row of each division, the routine looks up a usable outdoor unit
    ''' with the row's outdoor key and sets a flag from that unit's Phase. A radio whose flag is
    ''' never set becomes disabled.
    ''' </summary>
    Private Sub SetEnabledAccPower()
        Dim targetProduct As ProductEnum = GetSelectProdct()
        Dim prjRegionInfo As PrjRegInformation = GetPrjRegionInformation()
        Dim targetRefrigrantType As RefrigerantTypeKeys = RefrigerantTypeKeys.R410A
        If _r32Radio.Checked = True Then
            targetRefrigrantType = RefrigerantTypeKeys.R32
        End If

        Dim selectedDivisions = From fxD As FixedSystemDivision In FixedDatas.SystemDivisions _
                                Where fxD.SystemModelKey = targetProduct _
                                AndAlso fxD.CanSelectRefrigerantType(targetRefrigrantType)
        ' The query is deferred, so adding this filter before enumeration drops hidden divisions
        ' outside custom mode without a second pass.
        If IsSelectCustom() = False Then
            selectedDivisions = From fxD As FixedSystemDivision In selectedDivisions _
                                Where fxD.HideFlag = False
        End If

        ' Existing Division check 
        Dim singleFlg As Boolean = False
        Dim triFlg As Boolean = False
        If selectedDivisions IsNot Nothing Then
            For Each selectedDivision As FixedSystemDivision In selectedDivisions

                Dim existingDetails As IEnumerable(Of LCDetailData) = (From info As LCDetailData In GetLCDetailDatas(selectedDivision.Key, LCType.none, True) Select info)
                ' Check Usable OutdoorUnit and DivisionUsable
                For Each existDetail As LCDetailData In existingDetails
                    ' The usable outdoor unit list is requested again for each detail row and then
                    ' matched on the row's outdoor key. A row with no match contributes to neither
                    ' flag.
                    Dim usableOdu = (From oduData As FixedOutdoorUnit _
                                    In GetLCRACUsableOutdoorUnit(selectedDivision.Key, prjRegionInfo.Region2nd, prjRegionInfo.Frequency, targetProduct, IsSelectCustom()) _
                                    Where existDetail.OutdoorKey = oduData.Key).FirstOrDefault
                    If usableOdu IsNot Nothing Then
                        ' A Phase of 1 marks single phase and a Phase of 0 marks three phase. Any
                        ' other value sets neither flag.
                        Select Case usableOdu.Phase
                            Case 1
                                singleFlg = True
                            Case 0
                                triFlg = True
                        End Select
                    End If
                    ' When both phases are found, this exit leaves the row loop and the check
                    ' below leaves the division loop.
                    If singleFlg AndAlso triFlg Then
                        Exit For
                    End If
                Next
                If singleFlg AndAlso triFlg Then
                    Exit For
                End If
            Next
        End If
        _singlePhaseRadio.Enabled = singleFlg
        _threePhaseRadio.Enabled = triFlg
    End Sub

    ''' <summary>
    ''' Returns True as soon as one candidate division has a usable LC outdoor unit for the chosen
    ''' phase and anti-corrosion state. Candidates are filtered the same way as in
    ''' SetEnabledAccPower. An empty candidate set returns False.
    ''' </summary>
    Private Function IsExistSystemComboData() As Boolean
        Dim prjRegionInfo As PrjRegInformation = GetPrjRegionInformation()
        Dim targetProduct As ProductEnum = GetSelectProdct()
        Dim targetRefrigrantType As RefrigerantTypeKeys = RefrigerantTypeKeys.R410A
        If _r32Radio.Checked = True Then
            targetRefrigrantType = RefrigerantTypeKeys.R32
        End If
        Dim targetPhase As PhaseKeys = PhaseKeys.SinglePhase
        If _threePhaseRadio.Checked = True Then
            targetPhase = PhaseKeys.TriplePhase
        End If
        Dim selectedDivisions = From fxD As FixedSystemDivision In FixedDatas.SystemDivisions _
                                Where fxD.SystemModelKey = targetProduct _
                                AndAlso fxD.CanSelectRefrigerantType(targetRefrigrantType)
        If IsSelectCustom() = False Then
            selectedDivisions = From fxD As FixedSystemDivision In selectedDivisions _
                                Where fxD.HideFlag = False
        End If
        Dim systemExist As Boolean = False
        If selectedDivisions IsNot Nothing Then
            For Each selectedDivision As FixedSystemDivision In selectedDivisions
                Dim targetANFlg As Boolean = False
                Dim targetHAType As Boolean = False

                ' Unlike SetEnabledRMC, this reads Checked without looking at Visible, and it
                ' always passes False for heavy anti-corrosion.
                targetANFlg = _antiCorrosionCheckBox.Checked
                targetHAType = False

                systemExist = GetUsableLCOutdoorUnits(selectedDivision,
                                                    prjRegionInfo.Region2nd,
                                                    prjRegionInfo.Frequency,
                                                    targetPhase,
                                                    targetANFlg,
                                                    targetHAType).Any
                If systemExist Then
                    Exit For
                End If
            Next
        End If
        Return systemExist
    End Function

    ''' <summary>
    ''' Returns True when the form differs from _activeSystem in division, phase, cool-only type,
    ''' anti-corrosion or, by case, refrigerant, LC type or remote options. Select Case True takes
    ''' only the first case that is true. When the active system is not custom, its case is entered
    ''' even if no inner case matches, so the custom checks are never reached. For example, a
    ''' non-custom SplitTwin system with the twin radio checked and the same refrigerant returns
    ''' False.
    ''' </summary>
    Private Function LC_ChangedCheck() As Boolean
        Dim ret As Boolean = False
        Dim targetSystemDivision As FixedSystemDivision = GetSystemDivision()
        Dim targetUnitType As UnitTypeKeys = UnitTypeKeys.None
        ' Cool-only counts only while _coolOnlyVisible is set, so a checked but hidden box is
        ' compared as UnitTypeKeys.None.
        If _coolOnlyVisible = True AndAlso _coolOnlyCheckBox.Checked = True Then
            targetUnitType = UnitTypeKeys.CoolOnly
        End If
        Dim targetANFlg As Boolean = False
        ' Anti-corrosion is taken from the box when either the stored visibility flag or the box's
        ' own Visible is set.
        If _antiCorrosionVisible OrElse _antiCorrosionCheckBox.Visible Then
            If _antiCorrosionCheckBox.Checked Then
                targetANFlg = True
            End If
        End If

        Select Case True
            ' The division key comparison is skipped when either the active or the selected
            ' division is Nothing.
            Case _activeSystem.SystemDivision Is Nothing = False AndAlso targetSystemDivision IsNot Nothing AndAlso _activeSystem.SystemDivisionKey <> targetSystemDivision.Key
                ret = True
            Case _activeSystem.PhazeType = PhaseKeys.SinglePhase AndAlso _threePhaseRadio.Checked
                ret = True
            Case _activeSystem.PhazeType = 0 AndAlso _singlePhaseRadio.Checked
                ret = True
            Case _activeSystem.UnitType <> targetUnitType
                ret = True
            Case _activeSystem.AntiCorrosion <> targetANFlg
                ret = True
            Case _activeSystem.IsCustom = False
                Select Case True
                    Case _activeSystem.RefrigerantTypeROM = RefrigerantTypeKeys.R32 AndAlso _r410Radio.Checked
                        ret = True
                    Case _activeSystem.RefrigerantTypeROM = RefrigerantTypeKeys.R410A AndAlso _r32Radio.Checked
                        ret = True
                    Case _activeSystem.LcType = LCType.SplitSingle AndAlso _lcSingleRadio.Checked = False
                        ret = True
                    Case _activeSystem.LcType = LCType.SplitTwin AndAlso _lcTwinRadio.Checked = False
                        ret = True
                    Case _activeSystem.LcType = LCType.SplitTriple AndAlso _lcTripleRadio.Checked = False
                        ret = True
                    Case _activeSystem.LcType = LCType.SplitDoubleTwin AndAlso _lcWTwinRadio.Checked = False
                        ret = True
                End Select
            Case IsSelectCustom()
                Select Case True
                    Case _activeSystem.LC_UseWireless <> IsUseWireless()
                        ret = True
                    Case _activeSystem.LC_DifferCombi <> IsDifferCombi()
                        ret = True
                End Select
        End Select
        Return ret
    End Function

    ' AntiCorrosion checkbox
    ''' <summary>
    ''' Shows the anti-corrosion box only when an outdoor unit usable for the selected product,
    ''' division, region and frequency is an anti-corrosion model of the matching cool-only kind.
    ''' The check is skipped while a system is loading unless forced.
    ''' </summary>
    Private Sub SetAntiCorrosionEnabled(Optional ByVal isForcedExecution As Boolean = False)
        If _systemLoading = True AndAlso isForcedExecution = False Then
            Exit Sub
        End If

        Dim targetProduct As ProductEnum = GetSelectProdct()
        Dim selectSystemDivision As FixedSystemDivision = GetSystemDivision()
        Dim prjRegionInfo As PrjRegInformation = GetPrjRegionInformation()
        Dim targetPhase As PhaseKeys = GetSelectPhase()
        ' Without a division or a type selection there is nothing to check against, so the box is
        ' hidden and cleared, and the stored flag is synced with it.
        If selectSystemDivision Is Nothing Then
            _antiCorrosionCheckBox.Visible = False
            _antiCorrosionCheckBox.Checked = False
            _antiCorrosionVisible = _antiCorrosionCheckBox.Visible
            Exit Sub
        End If
        If _typeComboBox.SelectedItem Is Nothing Then
            _antiCorrosionCheckBox.Visible = False
            _antiCorrosionCheckBox.Checked = False
            _antiCorrosionVisible = _antiCorrosionCheckBox.Visible
            Exit Sub
        End If
        ' The current check is remembered so it can be restored if the box stays visible after the
        ' lists are rebuilt.
        Dim isCheck As Boolean = _antiCorrosionCheckBox.Checked

        ' Obtain list that can select outdoor unit
        Dim canSelectOduList As IEnumerable(Of FixedOutdoorUnit) = Nothing
        ' Only LC, SingleSplit, VRF and PACKAGE (when IsJPCustomPAC is false) fill the list. Any
        ' other product, or a custom package division, leaves it Nothing, which hides the box.
        Select Case targetProduct
            Case ProductEnum.LC, ProductEnum.SingleSplit
                Dim targetANFlg As Boolean = False
                Dim targetHAType As Boolean = False

                ' The current check state is passed as the anti-corrosion filter, so the units
                ' found depend on whether the box is already checked.
                targetANFlg = _antiCorrosionCheckBox.Checked
                targetHAType = False
                canSelectOduList = GetUsableLCOutdoorUnits(selectSystemDivision,
                                                           prjRegionInfo.Region2nd,
                                                           prjRegionInfo.Frequency,
                                                           targetPhase,
                                                           targetANFlg,
                                                           targetHAType)
            Case ProductEnum.VRF
                canSelectOduList = GetUsableVRFOutdoorUnit(prjRegionInfo.Region2nd,
                                                           prjRegionInfo.Frequency,
                                                           selectSystemDivision.Key,
                                                           GetSelectDxIfType(),
                                                           AgeNumber.Mixed0and1)
            Case ProductEnum.MultiSplit
                canSelectOduList = GetUsableIMSOutdoorUnit(prjRegionInfo.Region2nd,
                                                           prjRegionInfo.Frequency,
                                                           selectSystemDivision.Key,
                                                           GetSelectDxIfType())
            Case ProductEnum.PACKAGE
                If Not CBool(selectSystemDivision.IsJPCustomPAC) Then
                    canSelectOduList = GetUsablePackageOutdoorUnit(prjRegionInfo.Region2nd, prjRegionInfo.Frequency, selectSystemDivision.Key)
                End If
        End Select

        Dim existanyFlg As Boolean = False
        If canSelectOduList IsNot Nothing Then
            ' Step2 Exist "AC" item in the list
            Dim unitsList As IEnumerable(Of FixedOutdoorUnit) = Nothing
            Dim coolOnlyUnitTypeKeyList As New List(Of UnitTypeKeys) From {UnitTypeKeys.CoolOnly, UnitTypeKeys.CoolOnly_with_HighEfficiency}
            ' When the cool-only box is visible and checked, only the two cool-only types are
            ' kept; otherwise both are excluded. For example, if the only anti-corrosion unit is
            ' cool-only and cool-only is unchecked, that unit is filtered out and the box is
            ' hidden.
            If _coolOnlyVisible AndAlso _coolOnlyCheckBox.Checked Then
                If _coolOnlyCheckBox.Checked Then
                    unitsList = From uData As FixedOutdoorUnit In canSelectOduList
                                Where coolOnlyUnitTypeKeyList.Contains(uData.TypeEnum)
                Else
                    unitsList = canSelectOduList
                End If
            Else
                unitsList = From uData As FixedOutdoorUnit In canSelectOduList
                            Where uData.TypeEnum <> UnitTypeKeys.CoolOnly AndAlso uData.TypeEnum <> UnitTypeKeys.CoolOnly_with_HighEfficiency
            End If
            If unitsList IsNot Nothing Then
                existanyFlg = (From uData As FixedOutdoorUnit In unitsList Where uData.IsAntiCorrosion).Any
            End If
        End If
        ' Step3 Affect ui
        If existanyFlg Then
            ' The previous check is restored only when an anti-corrosion unit still applies;
            ' otherwise the box is also unchecked.
            _antiCorrosionCheckBox.Visible = True
            _antiCorrosionCheckBox.Checked = isCheck
        Else
            _antiCorrosionCheckBox.Visible = False
            _antiCorrosionCheckBox.Checked = False
        End If

        ' LC_ChangedCheck reads this stored visibility when it decides whether anti-corrosion is
        ' compared.
        _antiCorrosionVisible = _antiCorrosionCheckBox.Visible
    End Sub

    Private Sub ManageAntiCorrosion(ByVal chkBox As System.Windows.Forms.CheckBox)
    End Sub


#Region " Select Dxkit "
    ''' <summary>
    ''' Selects the active system's DX interface, or TCC when it has none. Nothing is selected while
    ''' the combo is empty, so RefreshDxCoilIFCombo must fill it first.
    ''' </summary>
    Private Sub InitializeSelectDxKitCombo()
        If _dxSelectCombo.Items.Count >= 1 Then
            If _activeSystem.DxIfType = DxIFType.none Then
                _dxSelectCombo.SelectedItem = DxIFType.TCC
            Else
                _dxSelectCombo.SelectedItem = _activeSystem.DxIfType
            End If
        End If
    End Sub
    ''' <summary>
    ''' Design mode and regions without a DX choice always hide the panel; otherwise the panel
    ''' follows vis. When shown, the combo is rebuilt, and that rebuild can hide the panel again.
    ''' </summary>
    Private Sub SetDxKitSelectVisible(ByVal vis As Boolean)
        If _mode = PropertyMode.Design Then
            _pnlDXSelect.Visible = False
        Else
            If SelectableDxRegion() = False Then
                _pnlDXSelect.Visible = False
            Else
                _pnlDXSelect.Visible = vis
                If vis Then
                    RefreshDxCoilIFCombo()
                End If
            End If
        End If
    End Sub
    Private Sub _dxSelectCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _dxSelectCombo.SelectedIndexChanged
        ' Selection changes made while data is loading do not update the high-ambient controls.
        If _dataLoading = False Then
            HighAmbientVisibleControl()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the DX interface combo for VRF only. It keeps each interface that at least one
    ''' visible DX kit indoor unit supports for the region, frequency and selected division, or
    ''' DxKit divisions. Then it chooses the default item and the panel visibility.
    ''' </summary>
    Private Sub RefreshDxCoilIFCombo()
        If SelectableDxRegion() = False Then
            Exit Sub
        End If
        Dim targetProduct As ProductEnum = GetSelectProdct()
        Dim selectSystemDivision As FixedSystemDivision = GetSystemDivision()
        If selectSystemDivision Is Nothing Then
            _pnlDXSelect.Visible = False
            Exit Sub
        End If
        Dim prjRegionInfo As PrjRegInformation = GetPrjRegionInformation()
        ' The array order matches the order in which items are added to the combo below, so index
        ' i names the same interface in both until items are removed.
        Dim dxkitIfList As DxIFType() = {DxIFType.TCEU, DxIFType.TCC, DxIFType.TCTC}
        Dim dxkitIfCount As Integer = dxkitIfList.Length

        If FixedDatas.IndoorUnitDivisions Is Nothing OrElse FixedDatas.IndoorUnits Is Nothing OrElse targetProduct <> ProductEnum.VRF Then
            _pnlDXSelect.Visible = False
            Exit Sub
        End If

        _dxSelectCombo.Items.Clear()
        _dxSelectCombo.Items.Add(DxIFType.TCEU)
        _dxSelectCombo.Items.Add(DxIFType.TCC)
        _dxSelectCombo.Items.Add(DxIFType.TCTC)
        _dxSelectCombo.SelectedIndex = -1

        Dim usableIUDivList As IEnumerable(Of FixedIndoorUnit) = Nothing
        ' With high ambient on, candidates are limited to indoor units able to use any DX
        ' interface and belonging to a division of a high-ambient outdoor unit. iuKeyList removes
        ' duplicates across divisions, and the result is sorted by key. Otherwise all indoor units
        ' are candidates.
        If CanSelectHighAmbient() AndAlso _hAmbient = True Then
            Dim HighAmbientFixedODUList As IEnumerable(Of FixedOutdoorUnit) = GetHighAmbientFixedOUList()
            If HighAmbientFixedODUList IsNot Nothing AndAlso HighAmbientFixedODUList.Count > 0 Then
                Dim DivisionGroupedODU = From ou As FixedOutdoorUnit In HighAmbientFixedODUList
                                                Group By ou.DivisionKey Into Group
                Dim ExistOuDivKeyList = (From divGroup In DivisionGroupedODU Select divGroup.DivisionKey).OrderBy(Function(DivisionKey) DivisionKey)
                Dim iuKeyList As New List(Of FixedIndoorUnit)
                For Each ouDivKey In ExistOuDivKeyList
                    Dim usableUnitDivisionAry = From iu As FixedIndoorUnit In FixedDatas.IndoorUnits
                                                    Where dxkitIfList.Any(Function(dxIf) iu.IsAbleDxCoil(dxIf)) AndAlso _
                                                          iu.SystemDivisions.ContainsKey(ouDivKey) = True _
                                                    Order By iu.Key
                    For Each collect In usableUnitDivisionAry
                        If iuKeyList.Contains(collect) = False Then
                            iuKeyList.Add(collect)
                        End If
                    Next
                Next
                usableIUDivList = (From collect In iuKeyList Order By collect.Key)
            End If
        End If
        If usableIUDivList Is Nothing Then
            usableIUDivList = (From collect In FixedDatas.IndoorUnits Order By collect.Key)
        End If

        Dim usableUnitType As Boolean = False
        Dim targetDxList As New List(Of FixedSystemDivision)
        ' Only the first checked radio is examined. If its Tag is a DxKit division, that division
        ' and every other division with the same category and subcategory become the targets. Any
        ' other first checked radio stops the scan with usableUnitType False.
        If _radioButtonList.Any Then
            For Each uiRdo As RadioButton In _radioButtonList
                If uiRdo.Checked Then
                    Dim targetDiv As FixedSystemDivision = TryCast(uiRdo.Tag, FixedSystemDivision)

                    If targetDiv Is Nothing OrElse targetDiv.SystemSubCategoryKey <> SystemSubCategoryKeys.DxKit Then
                        Exit For
                    End If

                    usableUnitType = True
                    targetDxList.Add(targetDiv)
                    For Each sameDiv As FixedSystemDivision In From FxD As FixedSystemDivision In FixedDatas.SystemDivisions
                                                               Where Not (FxD Is targetDiv) AndAlso
                                                               FxD.SystemCategoryKey = targetDiv.SystemCategoryKey AndAlso
                                                               FxD.SystemSubCategoryKey = targetDiv.SystemSubCategoryKey

                        If Not (sameDiv Is targetDiv) AndAlso
                            sameDiv.SystemCategoryKey = targetDiv.SystemCategoryKey AndAlso
                            sameDiv.SystemSubCategoryKey = targetDiv.SystemSubCategoryKey AndAlso
                            targetDxList.Contains(sameDiv) = False Then
                            targetDxList.Add(sameDiv)
                        End If
                    Next
                    Exit For
                End If
            Next
        End If

        ' Walking from the last index down means RemoveAt(i) never shifts an item that is still to
        ' be checked. For example, removing TCTC at index 2 leaves TCC at index 1 and TCEU at
        ' index 0.
        For i As Integer = dxkitIfCount - 1 To 0 Step -1   ' 3･2･1
            Dim IsExist As Boolean = False
            ' The division is read again on each pass.
            selectSystemDivision = GetSystemDivision()
            For Each iUnit As FixedIndoorUnit In (From fi As FixedIndoorUnit In usableIUDivList Where fi.IsDxKit)
                ' No disp case HideFlag true indoorUnit and DivisionCase 
                If iUnit.Division IsNot Nothing AndAlso iUnit.Division.HideFlag Then
                    Continue For
                End If
                If iUnit.HideFlag = False AndAlso iUnit.RegionKeys.Contains(prjRegionInfo.Region2nd) Then
                    ' When DxKit targets were found, a unit must belong to one of them. Otherwise
                    ' it must belong to the selected division.
                    Select Case True
                        Case usableUnitType AndAlso targetDxList.Any
                            Dim exist As Boolean = False
                            For Each tarDiv As FixedSystemDivision In targetDxList
                                If iUnit.SystemDivisions.ContainsKey(tarDiv.Key) Then
                                    exist = True
                                End If
                            Next
                            If exist = False Then
                                Continue For
                            End If
                        Case iUnit.SystemDivisions.ContainsKey(selectSystemDivision.Key) = False

                            Continue For
                    End Select

                    ' One unit that supports the project frequency and the interface at index i is
                    ' enough to keep that interface.
                    If iUnit.Cycle.Contains(prjRegionInfo.Frequency) AndAlso
                        iUnit.IsAbleDxCoil(dxkitIfList(i), prjRegionInfo.Region2nd, True) Then
                        IsExist = True
                        If _dxSelectCombo.SelectedIndex - 1 >= 0 Then
                            _dxSelectCombo.SelectedIndex -= 1
                        End If
                        Exit For
                    End If
                End If
            Next
            If IsExist = False Then
                ' If nothing supports the interface, it is removed and the selection is moved back
                ' one place, or to 0. For example, starting at -1 with TCTC unsupported leaves two
                ' items with index 0 selected.
                Dim pSelectIndex As Integer = _dxSelectCombo.SelectedIndex
                _dxSelectCombo.Items.RemoveAt(i)
                If pSelectIndex - 1 >= 0 Then
                    _dxSelectCombo.SelectedIndex = pSelectIndex - 1
                Else
                    If _dxSelectCombo.Items.Count > 0 Then
                        _dxSelectCombo.SelectedIndex = 0
                    End If
                End If
            End If
        Next

        ' The final choice overrides the selections made in the loop. With two or more items it
        ' prefers TCC, then TCEU, then TCTC. A single item is selected, and an empty combo hides
        ' the panel.
        If _dxSelectCombo.Items.Count >= 2 Then
            If _dxSelectCombo.Items.Contains(DxIFType.TCC) Then
                _dxSelectCombo.SelectedItem = DxIFType.TCC
            ElseIf _dxSelectCombo.Items.Contains(DxIFType.TCEU) Then
                _dxSelectCombo.SelectedItem = DxIFType.TCEU
            ElseIf _dxSelectCombo.Items.Contains(DxIFType.TCTC) Then
                _dxSelectCombo.SelectedItem = DxIFType.TCTC
            End If
            _pnlDXSelect.Visible = True
        ElseIf _dxSelectCombo.Items.Count = 1 Then
            _dxSelectCombo.SelectedIndex = 0
            _pnlDXSelect.Visible = True
        Else
            If _dxSelectCombo.Items.Count <= 0 Then
                _pnlDXSelect.Visible = False
            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Returns the zoning temperature control only when the region allows a DX choice and the combo
    ''' shows TCTC. Any other state, a selected item that is not a ZoningTempControls value, or a
    ''' negative value gives None.
    ''' </summary>
    Public Function GetZoningTemperatureControlTCTC() As ZoningTempControls
        Dim retTempCtrl As ZoningTempControls = ZoningTempControls.None
        If SelectableDxRegion() = False Then
            Return retTempCtrl
        End If
        If _dxSelectCombo.SelectedItem <> DxIFType.TCTC Then
            Return ZoningTempControls.None
        End If

        If TypeOf _tempCtrlCombo.SelectedItem Is ZoningTempControls Then
            retTempCtrl = CType(_tempCtrlCombo.SelectedItem, ZoningTempControls)
        End If

        If retTempCtrl <= -1 Then
            Return ZoningTempControls.None
        End If

        Return retTempCtrl

    End Function

End Class
