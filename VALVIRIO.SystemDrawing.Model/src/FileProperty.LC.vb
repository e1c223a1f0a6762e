' Fills the property dialog's product, system-type, split-type and remote-controller controls from
' the fixed master data. The lists are filtered by the project's region, frequency cycle, phase
' and age settings. GetPrjRegionInformation is the shared source of region and cycle for every
' method here. SetSystemTypeComboLC rebuilds the type combo and then refreshes the split radios,
' accessory power, RMC enabling and the controller radios in that order, so those controls always
' follow the newly selected division. The two Refresh methods do nothing while _dataLoading is set
' unless forced. RefreshSystemTypeRadio separately shows sibling divisions of the selected
' category as radio buttons and sets up the refrigerant-saving checkbox.
Imports VALVIRIO.DRATAVIO.CadDrawing
Imports VALVIRIO.GlobalModule.CombinationData
Imports VALVIRIO.DRATAVIO.DrawingObjects
Imports VALVIRIO.GlobalModule
Imports VALVIRIO.GlobalModule.Converter
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class FileProperty
    Inherits VALVIRIO.SystemDrawing.Model.DialogBaseBase



#Region "空調機種セット"
    ''' <summary>
    ''' Appends LC and/or SingleSplit to the product combo when matching outdoor units exist for the
    ''' region and cycle; the combo is not cleared here. With age Mixed0and1 every unit passes the
    ''' age test; otherwise only units whose age is NotMixed or equal to the requested age pass. For
    ''' example, with TypeNew requested, NotMixed and TypeNew units count, while other ages are
    ''' excluded.
    ''' </summary>
    Private Sub SetProductCBXList_LCRAC(ByVal reg As SecondRegionKeys, ByVal cyc As CycleKeys, _
                                        Optional ByVal age As AgeNumber = AgeNumber.Mixed0and1)
        Dim cont As PrjRegInformation = Me.GetPrjRegionInformation()

        Dim usableSysDiv = (From unit In FixedDatas.OutdoorUnits _
                            Where unit.RegionKeys.Contains(CInt(reg)) AndAlso _
                                   unit.Cycle.Contains(CInt(cyc)) AndAlso _
                                   (age = AgeNumber.Mixed0and1 OrElse unit.AgeNumber = AgeNumber.NotMixed OrElse unit.AgeNumber = age))
        ' When no outdoor unit matches, neither product is added and the combo keeps whatever it
        ' already held.
        If usableSysDiv Is Nothing OrElse Not usableSysDiv.Any Then
            Exit Sub
        End If
        If usableSysDiv.Where(Function(unit) unit.IsLC).Any Then
            'LC
            Me._productComboBox.Items.Add(ProductEnum.LC)
        End If

        ' For the Japanese first region no SingleSplit entry is added even if RAC units match;
        ' other regions add it when any matching unit is RAC.
        If cont.Region1st = FirstRegionKeys.Japanese Then
            'SingleSplit
        Else
            If usableSysDiv.Where(Function(unit) unit.IsRAC).Any Then
                Me._productComboBox.Items.Add(ProductEnum.SingleSplit)
            End If
        End If
    End Sub

#End Region

#Region "系統機種(方式)"
    ''' <summary>
    ''' Rebuilds the type combo from the standard division list, keeping divisions of the selected
    ''' product that have at least one visible outdoor unit and one usable indoor unit for the
    ''' current cycle and second region. The previous selection is restored if it is still listed,
    ''' otherwise the first item is chosen; an empty list leaves nothing selected.
    ''' </summary>
    Private Sub SetSystemTypeCombo()
        Dim needHideExcept As Boolean = False
        Dim isProMode As Boolean = False
        isProMode = True

        Dim product = Me.GetSelectProdct()
        Dim region = Me.GetPrjRegionInformation()

        ' Captured before Clear, because clearing drops the selection; it is restored only if the
        ' rebuilt list contains the same item (checked with Contains).
        Dim preItem = Me._typeComboBox.SelectedItem
        Me._typeComboBox.Items.Clear()

        If FixedDatas.SystemDivisions IsNot Nothing Then
            For Each usableDiv In FixedDatas.SystemDivisions.GetSystemTypeStandardList()
                If usableDiv.HideFlag Then Continue For
                ' A selected TypeNew age admits only NotMixed divisions. Without a selection the
                ' age from CurrentDocument applies the same restriction.
                If Me._ageCombo.SelectedItem IsNot Nothing Then
                    If Me._ageCombo.SelectedItem = AgeNumber.TypeNew AndAlso Not usableDiv.AgeNumber = AgeNumber.NotMixed Then Continue For
                Else
                    If Me.CurrentDocument IsNot Nothing Then
                        If Me.CurrentDocument.AgeNumber = AgeNumber.NotMixed AndAlso Not usableDiv.AgeNumber = AgeNumber.NotMixed Then Continue For
                    End If
                End If

                If needHideExcept AndAlso Not RootConstants.IsProMode Then
                    If usableDiv.PromodeOnly Then
                        Continue For
                    End If
                End If

                ' With isProMode set and S mode off, PromodeOnly divisions are skipped; in S mode
                ' they stay in the list.
                If isProMode AndAlso Not RootConstants.IsSMode Then
                    If Not usableDiv.PromodeOnly Then
                    Else
                        Continue For
                    End If
                End If

                If usableDiv.SystemModelKey <> product Then Continue For

                ' The scan stops at the first visible outdoor unit of this division whose cycle
                ' list holds the frequency and whose region list holds the second region.
                Dim usableUnitExists = False
                For Each outdoor In FixedDatas.OutdoorUnits
                    If outdoor.HideFlag Then Continue For
                    If outdoor.DivisionKey <> usableDiv.Key Then Continue For
                    If Not outdoor.Cycle.Contains(region.Frequency) Then Continue For
                    If Not outdoor.RegionKeys.Contains(CInt(region.Region2nd)) Then Continue For
                    usableUnitExists = True
                    Exit For
                Next
                Dim usableUnitIndoorExists = False
                For Each indoor As FixedIndoorUnit In FixedDatas.IndoorUnits
                    ' Indoor units without a Division are skipped before its HideFlag is read.
                    If indoor.Division Is Nothing Then Continue For
                    If indoor.Division.HideFlag Then Continue For
                    If indoor.HideFlag Then Continue For
                    If Not indoor.SystemDivisions.ContainsKey(usableDiv.Key) Then Continue For
                    If Not indoor.Cycle.Contains(region.Frequency) Then Continue For
                    If Not indoor.RegionKeys.Contains(region.Region2nd) Then Continue For
                    usableUnitIndoorExists = True
                    Exit For
                Next
                ' Both scans must succeed, so a division with outdoor units but no matching indoor
                ' unit is not offered.
                If usableUnitExists AndAlso usableUnitIndoorExists Then
                    Me._typeComboBox.Items.Add(usableDiv)
                End If
            Next
        End If

        If Me._typeComboBox.Items.Count > 0 Then
            If preItem IsNot Nothing AndAlso Me._typeComboBox.Items.Contains(preItem) Then
                Me._typeComboBox.SelectedItem = preItem
            Else
                Me._typeComboBox.SelectedItem = Me._typeComboBox.Items.Item(0)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds a new PrjRegInformation on each call, so callers always see the dialog's current
    ''' state. The first region always comes from CurrentDocument's app config, so CurrentDocument
    ''' must be set. Second region and frequency come from the dialog's own selectors while the
    ''' project detail group is visible, so unsaved edits take effect; otherwise they come from the
    ''' document properties.
    ''' </summary>
    Private Function GetPrjRegionInformation() As PrjRegInformation
        Dim cont As New PrjRegInformation()
        cont.Region1st = Me.CurrentDocument.AppConfig.FirstRegiron
        If _projectDetalGroupBox.Visible Then
            cont.Region2nd = Me.GetSelectRegion
            cont.Frequency = Me.GetSelectCycle
        Else
            cont.Region2nd = Me.CurrentDocument.Properties.SecondRegion
            cont.Frequency = CInt(CurrentDocument.Properties.Cycle)
        End If
        Return cont
    End Function
#Region "LC"

    ''' <summary>
    ''' LC/single-split variant of the type combo rebuild. A division is offered when
    ''' GetUsableLCOutdoorUnits finds at least one outdoor unit for it under the current phase and
    ''' anticorrosion settings.
    ''' </summary>
    Private Sub SetSystemTypeComboLC()
        Dim selDiv As FixedSystemDivision
        Dim product = Me.GetSelectProdct()
        Dim cont As PrjRegInformation = Me.GetPrjRegionInformation()

        ' For a European quotation of SingleSplit the combo is emptied and the method returns
        ' without refreshing the split or controller groups.
        If cont.Region1st = FirstRegionKeys.Europe AndAlso
            _mode = PropertyMode.Quotation AndAlso
            product = ProductEnum.SingleSplit Then
            Me._typeComboBox.Items.Clear()
            Exit Sub
        End If

        Dim reftype As RefrigerantTypeKeys
        reftype = RefrigerantTypeKeys.R410A
        If Me._r32Radio.Checked Then reftype = RefrigerantTypeKeys.R32

        ' Single phase is the result both when the single-phase radio is checked and when neither
        ' phase radio is checked.
        Dim phase As PhaseKeys
        phase = PhaseKeys.SinglePhase
        If Me._singlePhaseRadio.Checked Then
            phase = PhaseKeys.SinglePhase
        ElseIf Me._threePhaseRadio.Checked Then
            phase = PhaseKeys.TriplePhase
        End If
        selDiv = Nothing
        ' The previous selection is kept so its category can be matched after the rebuild.
        If Me._typeComboBox.SelectedItem IsNot Nothing Then selDiv = TryCast(Me._typeComboBox.SelectedItem, FixedSystemDivision)


        Me._typeComboBox.Items.Clear()
        ' The dependent refreshes sit inside this block, so with no divisions the combo stays
        ' empty and the split and controller groups are not refreshed.
        If FixedDatas.SystemDivisions.Any Then
            ' Keyed by Order, so the combo lists divisions in ascending Order. When two divisions
            ' share an Order, only the first one reached is kept; for example, orders 3, 1, 3
            ' yield two entries: Order 1, then the first Order 3.
            Dim div As New SortedList(Of Integer, FixedSystemDivision)
            Dim listDiv = From usableDiv In FixedDatas.SystemDivisions
                          Where usableDiv.SystemModelKey = product
            ' Promode-only divisions are offered only when the custom selection is active.
            If Not Me.IsSelectCustom() Then
                listDiv = listDiv.Where(Function(usableDiv) Not usableDiv.PromodeOnly)
            End If
            For Each item As FixedSystemDivision In listDiv
                Dim isUsableAnticorrosion As Boolean = False
                Dim isUsableAnticorrosionCoat As Boolean = False
                ' Anticorrosion is required only when its checkbox is both visible and checked.
                isUsableAnticorrosion = _antiCorrosionVisible AndAlso Me._antiCorrosionCheckBox.Checked
                isUsableAnticorrosionCoat = False
                Dim olu = FixedDatas.GetUsableLCOutdoorUnits(item, cont.Region2nd, cont.Frequency, phase, isUsableAnticorrosion, _
                                        isUsableAnticorrosionCoat)
                If olu.Count > 0 Then
                    If Not div.ContainsKey(item.Order) Then
                        div.Add(item.Order, item)
                    End If
                End If
            Next
            Me._typeComboBox.Items.AddRange(div.Values.ToArray)

            'デフォルト値選択
            Dim setdDiv As FixedSystemDivision = Nothing
            Dim filteredDiv As IEnumerable(Of FixedSystemDivision) = Nothing
            ' Default choice: the first listed division with the previous selection's category,
            ' otherwise the first item, otherwise none. For example, if the previous category was
            ' X and the rebuilt list is A(Y), B(X), C(X), B is selected.
            If selDiv IsNot Nothing Then
                Dim listItems = Me._typeComboBox.Items.Cast(Of Object)().Where(Function(item) TypeOf (item) Is FixedSystemDivision).[Select](Function(item) CType(item, FixedSystemDivision))
                filteredDiv = listItems.Where(Function(item) item.SystemCategoryKey = selDiv.SystemCategoryKey)
            End If
            If filteredDiv IsNot Nothing AndAlso filteredDiv.Any Then
                setdDiv = filteredDiv.FirstOrDefault
            ElseIf Me._typeComboBox.Items.Count > 0 Then
                setdDiv = Me._typeComboBox.Items.Item(0)
            End If
            If setdDiv IsNot Nothing AndAlso Me._typeComboBox.Items.Contains(setdDiv) Then
                Me._typeComboBox.SelectedItem = setdDiv
            Else
                Me._typeComboBox.SelectedIndex = -1
            End If


            ' The split radios and controller radios depend on the selected division, so they are
            ' refreshed only after the selection is set.
            RefreshLCSplitGroup()

            'rmc
            Me.SetEnabledAccPower()
            Me.SetEnabledRMC()

            Me.RefreshRMCGroup()

        End If
    End Sub

    ''' <summary>
    ''' The IMS variant lists only the MultiSplit product value. Code that TryCasts SelectedItem to
    ''' FixedSystemDivision then gets Nothing, which the Refresh methods treat as no selection.
    ''' </summary>
    Private Sub SetSystemTypeComboIMS()
        Me._typeComboBox.Items.Clear()
        Me._typeComboBox.Items.Add(ProductEnum.MultiSplit)
        Me._typeComboBox.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Enables the wired and wireless controller radios. A radio is enabled when any usable LC
    ''' detail for the selected division has that controller in its indoor unit's controller list
    ''' and the controller is not hidden globally.
    ''' </summary>
    Private Sub RefreshRMCGroup(Optional ByVal isForcedExecution As Boolean = False)
        If isForcedExecution OrElse Not _dataLoading Then
            'LC、MultiのRMC対応用のエクセルは提供されないので、LCの場合は無効にしておく
            Dim selDiv As FixedSystemDivision = TryCast(Me._typeComboBox.SelectedItem, FixedSystemDivision)
            ' With no division selected, both radios are disabled.
            If selDiv Is Nothing Then
                _lcRemoteWirelessRadio.Enabled = False
                _lcRemoteWiredRadio.Enabled = False
            Else
                Dim conf = Me.GetPrjRegionInformation()
                Dim phase As PhaseKeys
                ' Phase defaults to triple here, unlike SetSystemTypeComboLC; only the
                ' single-phase radio switches it.
                phase = PhaseKeys.TriplePhase
                If Me._singlePhaseRadio.Checked Then
                    phase = PhaseKeys.SinglePhase
                End If
                Dim anticorr As Boolean
                anticorr = _antiCorrosionVisible AndAlso Me._antiCorrosionCheckBox.Checked
                Dim isctBarrier As Boolean
                isctBarrier = False
                Dim utuList = FixedDatas.LCDetails_JP.GetUsableLCDetails(selDiv.Key, conf.Region2nd, conf.Frequency, phase, anticorr,
                                                                              isctBarrier, GetCoolColdUnitType(), IsDifferCombi)
                If utuList.Any Then
                    Dim wune As Boolean = False
                    Dim wsne As Boolean = False
                    For Each LC As FixedLCDetail_JP In utuList
                        Dim indoor As FixedIndoorUnit = LC.IndoorUnit
                        Dim utul As Dictionary(Of Integer, FixedRemoteController) = Nothing
                        ' The indoor unit's controller list for this division is preferred; when
                        ' it is empty, the list falls back to its Division's RemoteControllersNew.
                        If indoor.RemoteControllers(selDiv).Any Then
                            utul = indoor.RemoteControllers(selDiv)
                        Else
                            utul = indoor.Division.RemoteControllersNew

                        End If
                        If utul IsNot Nothing Then
                            Dim rc As FixedRemoteController = Nothing
                            ' Membership is checked in the unit's dictionary, but the HideFlag is
                            ' read from the global FixedDatas.RemoteControllers entry.
                            If utul.ContainsKey(LC.WiredRC) Then
                                rc = FixedDatas.RemoteControllers.Item(LC.WiredRC)
                                If rc IsNot Nothing AndAlso Not rc.HideFlag Then
                                    wune = True
                                End If
                            End If
                            If utul.ContainsKey(LC.WirelessReceiver) Then
                                rc = FixedDatas.RemoteControllers.Item(LC.WirelessReceiver)
                                If rc IsNot Nothing AndAlso Not rc.HideFlag Then
                                    wsne = True
                                End If
                            End If
                        End If
                    Next
                    Me._lcRemoteWiredRadio.Enabled = wune
                    Me._lcRemoteWirelessRadio.Enabled = wsne
                Else
                    Me._lcRemoteWiredRadio.Enabled = False
                    Me._lcRemoteWirelessRadio.Enabled = False
                End If
            End If

            ' If the checked radio has just been disabled, the check moves to the other radio even
            ' when that one is disabled too; when neither is checked, nothing changes.
            If Me._lcRemoteWiredRadio.Checked Then
                If Not Me._lcRemoteWiredRadio.Enabled Then
                    Me._lcRemoteWirelessRadio.Checked = True
                End If
            ElseIf Me._lcRemoteWirelessRadio.Checked Then
                If Not Me._lcRemoteWirelessRadio.Enabled Then
                    Me._lcRemoteWiredRadio.Checked = True
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Shows a split radio for each LC type that has at least one usable outdoor unit paired with
    ''' at least one usable indoor unit. It exits at once when the LC type group is hidden, leaving
    ''' the radios untouched.
    ''' </summary>
    Private Sub RefreshLCSplitGroup(Optional ByVal isForcedExecution As Boolean = False)
        If isForcedExecution OrElse Not _dataLoading Then
            If Not _lcTypeGroupBox.Visible Then Exit Sub

            Dim selDiv As FixedSystemDivision = TryCast(Me._typeComboBox.SelectedItem, FixedSystemDivision)
            ' With no division selected, all four radios are hidden and their checked state is
            ' left as is.
            If selDiv Is Nothing Then
                _lcSingleRadio.Hide()
                _lcTwinRadio.Hide()
                _lcTripleRadio.Hide()
                _lcWTwinRadio.Hide()
                Exit Sub
            End If

            ' Read before visibility changes so the current split type can be kept if its radio
            ' stays visible.
            Dim selLCType As LCType = Me.GetSelectLCType()
            Dim conf As PrjRegInformation = Me.GetPrjRegionInformation()
            Dim phase As PhaseKeys
            phase = PhaseKeys.TriplePhase
            If Me._singlePhaseRadio.Checked Then
                phase = PhaseKeys.SinglePhase
            End If
            Dim unitType As UnitTypeKeys = GetCoolColdUnitType()
            Dim exSingleRadio As Boolean = False
            Dim exTwinRadio As Boolean = False
            Dim exTripleRadio As Boolean = False
            Dim exWTwinRadio As Boolean = False


            Dim anticorr As Boolean
            anticorr = _antiCorrosionVisible AndAlso Me._antiCorrosionCheckBox.Checked
            Dim isctBarrier As Boolean
            isctBarrier = False
            Dim useLcTypes As IEnumerable(Of LCType) = Nothing
            ' LC tries every LCType except NoneLC, and SingleSplit tries only SplitSingle. Any
            ' other product tries none, so all four radios end up hidden.
            Select Case Me.GetSelectProdct()
                Case ProductEnum.LC
                    useLcTypes = [Enum].GetValues(GetType(LCType)).Cast(Of Object).[Select](Function(lctyp) CType(lctyp, LCType)).Where(Function(lctyp) lctyp <> LCType.NoneLC)
                Case ProductEnum.SingleSplit
                    useLcTypes = [Enum].GetValues(GetType(LCType)).Cast(Of Object).[Select](Function(lctyp) CType(lctyp, LCType)).Where(Function(lctyp) lctyp = LCType.SplitSingle)
                Case Else
                    useLcTypes = Nothing
            End Select

            If useLcTypes IsNot Nothing Then
                For Each lctyp In useLcTypes.Select(Function(lct) lct)
                    Dim outds = FixedDatas.GetUsableLCOutdoorUnits(selDiv, conf.Region2nd, conf.Frequency,
                                                                  phase, anticorr, isctBarrier, unitType, lctyp, False, False)
                    If outds IsNot Nothing AndAlso outds.Any Then
                        Dim findLCIdSet As Boolean = False
                        '室内確認
                        For Each outPair As KeyValuePair(Of Integer, FixedOutdoorUnit) In outds
                            Dim outdoor As FixedOutdoorUnit = outPair.Value
                            ' When anticorrosion is required, outdoor units without an
                            ' AntiCorrosionName cannot qualify the type.
                            If anticorr AndAlso String.IsNullOrEmpty(outdoor.AntiCorrosionName) Then Continue For
                            Dim indoors As SortedList(Of Integer, FixedIndoorUnit)
                            ' Mixed0and1 is passed, so age does not narrow the indoor search here.
                            indoors = FixedDatas.LC_Details.GetUsableIndoorUnits(selDiv, conf.Region2nd,
                                                                                 conf.Frequency, outdoor.Key, lctyp, False, AgeNumber.Mixed0and1)
                            If indoors IsNot Nothing AndAlso indoors.Any Then
                                findLCIdSet = True
                                Exit For
                            End If
                        Next
                        If findLCIdSet Then
                            Select Case lctyp
                                Case LCType.SplitSingle
                                    exSingleRadio = True
                                Case LCType.SplitTwin
                                    exTwinRadio = True
                                Case LCType.SplitTriple
                                    exTripleRadio = True
                                Case LCType.SplitDoubleTwin
                                    exWTwinRadio = True
                            End Select
                            ' The loop stops once all four types are found, since further checks
                            ' cannot change the result.
                            If exSingleRadio AndAlso exTwinRadio AndAlso exTripleRadio AndAlso exWTwinRadio Then
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
            _lcSingleRadio.Visible = exSingleRadio
            _lcTwinRadio.Visible = exTwinRadio
            _lcTripleRadio.Visible = exTripleRadio
            _lcWTwinRadio.Visible = exWTwinRadio

            'チェックされていない場合に最初の設定を入れる。
            Dim chkrb As List(Of RadioButton) = New List(Of RadioButton)()
            chkrb.Add(_lcSingleRadio)
            chkrb.Add(_lcTwinRadio)
            chkrb.Add(_lcTripleRadio)
            chkrb.Add(_lcWTwinRadio)
            ' The visible radios are taken in the fixed order Single, Twin, Triple, WTwin.
            Dim exSplmax = chkrb.Where(Function(radioBtn) radioBtn.Visible)
            If exSplmax.Any Then
                Dim setRadio As RadioButton = Nothing
                Select Case selLCType
                    Case LCType.SplitSingle
                        setRadio = _lcSingleRadio
                    Case LCType.SplitTwin
                        setRadio = _lcTwinRadio
                    Case LCType.SplitTriple
                        setRadio = _lcTripleRadio
                    Case LCType.SplitDoubleTwin
                        setRadio = _lcWTwinRadio
                    Case Else
                        setRadio = Nothing
                End Select
                ' The previous split type is kept when its radio is still visible; otherwise the
                ' first visible radio is checked. For example, if Twin was chosen but only Single
                ' and Triple remain, Single is checked.
                If setRadio Is Nothing OrElse Not setRadio.Visible Then
                    setRadio = exSplmax.FirstOrDefault
                End If
                If setRadio IsNot Nothing Then
                    setRadio.Checked = True
                End If
            End If
        End If
    End Sub


#End Region


    ''' <summary>
    ''' Does nothing in Design mode. Otherwise it lists visible divisions of the same product and
    ''' category as the selected one that have matching outdoor and indoor units, and shows them as
    ''' radio buttons when there is more than one.
    ''' </summary>
    Private Sub RefreshSystemTypeRadio()
        If _mode = PropertyMode.Design Then
            Exit Sub
        End If

        Dim selSysDiv As FixedSystemDivision = Nothing

        Dim selProduct As Integer = 0
        Dim conf As PrjRegInformation = Me.GetPrjRegionInformation

        ' Falls back to _activeSystem's division when the type combo is hidden or empty;
        ' DirectCast requires the combo item to be a FixedSystemDivision here.
        If _typeComboBox.Visible AndAlso _typeComboBox.SelectedItem IsNot Nothing Then
            selSysDiv = DirectCast(_typeComboBox.SelectedItem, FixedSystemDivision)
        Else
            selSysDiv = _activeSystem.SystemDivision
        End If
        If _productComboBox.Visible _
            AndAlso _productComboBox.SelectedItem IsNot Nothing Then
            selProduct = Me.GetSelectProdct
        Else
            selProduct = _activeSystem.SystemDivision.SystemModelKey
        End If

        ' Keyed by Order, so Order must be unique among qualifying divisions, because
        ' SortedList.Add rejects a duplicate key.
        Dim sortList = New SortedList(Of Integer, FixedSystemDivision)
        For Each div As FixedSystemDivision In FixedDatas.SystemDivisions
            If div.HideFlag Then Continue For
            If div.SystemModelKey <> selProduct Then Continue For
            If div.SystemCategoryKey <> selSysDiv.SystemCategoryKey Then Continue For

            Dim usableUnitExists = False
            For Each outdoor In FixedDatas.OutdoorUnits
                If outdoor.HideFlag Then Continue For
                If outdoor.DivisionKey <> div.Key Then Continue For
                If Not outdoor.Cycle.Contains(conf.Frequency) Then Continue For
                If Not outdoor.RegionKeys.Contains(CInt(conf.Region2nd)) Then Continue For
                usableUnitExists = True
                Exit For
            Next
            Dim usableUnitIndoorExists = False
            For Each indoor As FixedIndoorUnit In FixedDatas.IndoorUnits
                ' Indoor key 0 never counts as a usable indoor unit here.
                If indoor.Key = 0 Then Continue For
                If indoor.Division.HideFlag Then Continue For
                If indoor.HideFlag Then Continue For
                If Not indoor.SystemDivisions.ContainsKey(div.Key) Then Continue For
                If Not indoor.Cycle.Contains(conf.Frequency) Then Continue For
                If Not indoor.RegionKeys.Contains(conf.Region2nd) Then Continue For
                usableUnitIndoorExists = True
                Exit For
            Next
            If usableUnitExists AndAlso usableUnitIndoorExists Then
                sortList.Add(div.Order, div)
            End If
        Next

        ' In DX-selectable regions, _radioOverDivision collects the divisions that do not fit into
        ' the available radio buttons, so it is emptied before each rebuild.
        If GlobalModule.SelectableDxRegion() Then
            Me._radioOverDivision.Clear()
        End If

        ' The group appears only for two or more divisions; with one or none it is hidden and all
        ' radio tags are cleared.
        If sortList.Count > 1 Then
            _systemTypeGroupBox.Visible = True
            _systemTypeGroupBox.Enabled = True

            Dim index As Integer = 0
            For Each div In sortList.Values
                If Me._radioButtonList.Count > index Then
                    _radioButtonList(index).Text = GetSysSubCateName(div.SystemSubCategoryKey, CInt(div.SystemCategoryKey))
                    _radioButtonList(index).Visible = True
                    _radioButtonList(index).Tag = div

                    If index > 0 Then
                        ' Each later radio is placed 25 pixels right of the previous one's right
                        ' edge; for example, a previous right edge of 120 gives a Left of 145.
                        Me._radioButtonList(index).Left = _radioButtonList(index - 1).Right + 25
                    End If
                End If

                If GlobalModule.SelectableDxRegion() Then
                    If Me._radioButtonList.Count <= index Then
                        Me._radioOverDivision.Add(div)
                    End If
                End If

                index += 1
            Next


            ' Unused radios are hidden and their tags cleared so no stale division can be read
            ' from them.
            For cc1 As Integer = index To Me._radioButtonList.Count - 1
                _radioButtonList(cc1).Tag = Nothing
                _radioButtonList(cc1).Visible = False
            Next

            ' The first radio, which has the lowest Order, is checked on every rebuild, replacing
            ' any earlier radio choice.
            _radioButtonList(0).Checked = True
        Else
            _systemTypeGroupBox.Visible = False
            _systemTypeGroupBox.Enabled = False

            For Each radio As RadioButton In Me._radioButtonList
                radio.Tag = Nothing
            Next
        End If
        ' SHRM_u always hides refrigerant saving. Otherwise, in saving regions, the checkbox text
        ' is the category's RefrigerantSave sub-category name and its visibility follows
        ' IsUsablePipeSizeDown.
        If selSysDiv.IsSHRM_u Then
            SetRefrigerantSavingVisible(False)
        Else
            If GlobalModule.IsRefrigerantSavingRegion() Then
                _RefrigerantSavingCheckBox.Text = GetSysSubCateName(SystemSubCategoryKeys.RefrigerantSave, CInt(selSysDiv.SystemCategoryKey))
                Dim fRefSave As Boolean = IsUsablePipeSizeDown(PipeSizeDownTypes.RefrigerantSaving)
                Me.SetRefrigerantSavingVisible(fRefSave)
                ' SMMS_e checks the box whenever saving is usable, while SHRM_e unchecks it and
                ' clears the flag; other categories keep the existing checked state.
                Select Case selSysDiv.SystemCategoryKey
                    Case SystemTypeKeys.SMMS_e
                        _RefrigerantSavingCheckBox.Checked = fRefSave
                        _refrigerantSaveForSHRMe = False
                    Case SystemTypeKeys.SHRM_e
                        _RefrigerantSavingCheckBox.Checked = False
                        _refrigerantSaveForSHRMe = _RefrigerantSavingCheckBox.Checked
                End Select
            Else
                SetRefrigerantSavingVisible(False)
            End If
        End If
        ' The cached visibility is set after every branch, so it always matches the checkbox's
        ' final state.
        _refrigerantSavingCheckBoxVisible = _RefrigerantSavingCheckBox.Visible
    End Sub

#End Region
End Class
