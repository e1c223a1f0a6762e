' Drives the system-type part of the property dialog. From the selected product, system division,
' region and supply frequency, it filters the FixedDatas catalogues of system divisions, outdoor
' units and indoor units. What survives sets the visibility, enabled state and check state of the
' cool-only box, the refrigerant-saving box, the PMV kit combo, the refrigerant and phase radios
' and the layout group. _dataLoading is raised while check states are set in code and then
' restored. _systemLoading makes both cool-only routines return early unless forced. getIMSControl
' builds a per-refrigerant phase table that IMSphazeControl applies to the phase radios.
Partial Public Class FileProperty
    Inherits DialogBaseBase

    ''' <summary>
    ''' Coolingのみ選択の有効無効制御
    ''' </summary>
    ''' <param name="isForcedExecution"></param>
    ''' <remarks></remarks>
    Private Sub SetCoolingOnlyEnabled(Optional isForcedExecution As Boolean = False)
        ' Unless forced, nothing is recomputed while _systemLoading is True, so a caller that
        ' needs a refresh during loading must pass isForcedExecution = True.
        If isForcedExecution = False Then
            If Me._systemLoading = True Then
                Return
            End If
        End If

        ' Multi-split products take a separate path and skip the rest of this method, including
        ' the PMV handling. The force flag is not passed on, so during loading a forced call
        ' changes nothing for this product.
        If GetSelectProdct() = GlobalModule.ProductEnum.MultiSplit Then
            SetCoolOnlyIMS()
            Return
        End If

        ' In quotation mode a single-split product never shows the cool-only box. _coolOnlyVisible
        ' is cleared with it, so a later call reads the box as unchecked.
        If _mode = PropertyMode.Quotation AndAlso GetSelectProdct() = GlobalModule.ProductEnum.SingleSplit Then
            _coolOnlyCheckBox.Visible = False
            _coolOnlyVisible = False
            Exit Sub
        End If

        ' Stays False unless the region has refrigerant-saving control. When True, it later both
        ' shows the refrigerant-saving box and counts the system as single-type.
        Dim usableRefrigerantSaving As Boolean = False
        ' 冷媒回収制御があるか
        If IsRefrigerantSavingRegion() Then
            ' Check前Check後双方の場合もあり、存在フラグの違いの確認のみ行うため
            ' チェックは入れない（データ保存が必要かもしれないため）
            _dataLoading = True
            ' The box is cleared under _dataLoading before IsUsablePipeSizeDown runs, so the probe
            ' starts from an unchecked state. Its visible state may be set again below, once the
            ' division is known.
            _RefrigerantSavingCheckBox.Checked = False
            usableRefrigerantSaving = IsUsablePipeSizeDown(PipeSizeDownTypes.RefrigerantSaving)
            _dataLoading = False
        End If

        ' The user's current cool-only choice is captured before the box is rewritten, and it only
        ' counts if the previous run left the box visible. It is put back below when both single
        ' and double types exist.
        Dim isCoolOnly As Boolean = (_coolOnlyVisible AndAlso _coolOnlyCheckBox.Checked)
        Dim isSingleSystem As Boolean = False
        Dim isDoubleSystem As Boolean = False

        Dim isPmvSystem As Boolean = False

        ' The candidate sets are deferred LINQ queries, so each Any or For Each below evaluates
        ' its filter against FixedDatas again.
        Dim fxOutdoorTarget As IEnumerable(Of FixedOutdoorUnit)
        Dim OutdoorTarget As IEnumerable(Of FixedOutdoorUnit)
        Dim fxIndoorTarget As IEnumerable(Of FixedIndoorUnit)

        ' With no system type selected, every flag stays False. The cool-only box ends hidden and
        ' unchecked, and outside PMV-less regions the PMV combo ends disabled with no selection.
        If _typeComboBox.SelectedItem IsNot Nothing Then
            '選択中のシステムタイプ確認
            Dim fxSystemDivision As FixedSystemDivision = GetSystemDivision()
            Dim pProduct As GlobalModule.ProductEnum = GetSelectProdct()
            'リージョン（地域）確認
            Dim regionInfo As FileProperty.PrjRegInformation = GetPrjRegionInformation()

            ' An outdoor candidate must belong to the division and list the project's second-level
            ' region. It must also either declare no cycles or include the project frequency, so
            ' an empty Cycle list matches every frequency.
            If fxSystemDivision IsNot Nothing Then
                '選択リージョンで候補の屋外機を取得
                fxOutdoorTarget = FixedDatas.OutdoorUnits.Where(Function(row) _
                                                       row.DivisionKey = fxSystemDivision.Key AndAlso
                                                       row.RegionKeys.Contains(regionInfo.Region2nd) AndAlso
                                                       ((row.Cycle.Count = 0) OrElse row.Cycle.Contains(regionInfo.Frequency)))

                If fxOutdoorTarget IsNot Nothing AndAlso fxOutdoorTarget.Any Then
                    '候補の屋外機の単独冷房専用可能型を取得
                    OutdoorTarget = Nothing

                    ' The selected phase narrows only the LC and single-split filters below.
                    Dim pPhase As GlobalModule.PhaseKeys = GetSelectPhase()

                    ' Narrows candidates by product. LC and single-split each keep only their own
                    ' units at the selected phase, while any other product keeps units that are
                    ' neither LC, RAC nor IMS, at any phase.
                    Select Case pProduct
                        Case GlobalModule.ProductEnum.LC
                            OutdoorTarget = fxOutdoorTarget.Where(Function(row) row.IsLC AndAlso row.Phase = pPhase)
                        Case GlobalModule.ProductEnum.SingleSplit
                            OutdoorTarget = fxOutdoorTarget.Where(Function(row) row.IsRAC AndAlso row.Phase = pPhase)
                        Case Else
                            OutdoorTarget = fxOutdoorTarget.Where(Function(row) Not row.IsLC AndAlso Not row.IsRAC AndAlso Not row.IsIMS)
                    End Select

                    If OutdoorTarget IsNot Nothing AndAlso OutdoorTarget.Any Then
                        For Each fxOutdoor In OutdoorTarget
                            ' Each TypeEnum value sets one flag: 1 and 3 mark a double-type unit,
                            ' while 0, 2, 4 and any other value mark a single-type unit. Example:
                            ' candidates with TypeEnum 0 and then 3 set both flags, and the loop
                            ' ends at the second unit.
                            Select Case fxOutdoor.TypeEnum
                                Case 0, 2, 4
                                    isSingleSystem = True
                                Case 1, 3
                                    isDoubleSystem = True
                                Case Else
                                    isSingleSystem = True
                            End Select

                            ' Once both flags are set no further unit can change the outcome, so
                            ' the scan stops.
                            If isSingleSystem = True AndAlso isDoubleSystem = True Then
                                Exit For
                            End If
                        Next
                    End If

                    ' PMV capability is only computed when the region model has PMV. Otherwise
                    ' isPmvSystem stays False and the PMV controls at the end are left untouched.
                    If _regionModel_PMVLess = False Then
                        '海外リージョンモデル用
                        fxIndoorTarget = FixedDatas.IndoorUnits.Where(Function(row) _
                                                                      row.SystemDivisions.ContainsKey(fxSystemDivision.Key) AndAlso
                                                                      row.RegionKeys.Contains(regionInfo.Region2nd) AndAlso
                                                                      ((row.Cycle.Count = 0) OrElse row.Cycle.Contains(regionInfo.Frequency)))
                        ' The first indoor unit of this division, region and frequency that
                        ' ConnectablePMV accepts makes the system PMV-capable. The indoor filter
                        ' uses the same empty-cycle rule as the outdoor one.
                        For Each fxIndoor In fxIndoorTarget
                            If fxIndoor.ConnectablePMV(fxSystemDivision) = True Then
                                isPmvSystem = True
                                Exit For
                            End If
                        Next

                    End If

                End If

                ' 冷媒回収制御が存在するリージョンか
                If IsRefrigerantSavingRegion() Then
                    ' 候補機がないシステム機種の場合、未チェック・非表示
                    If usableRefrigerantSaving = False Then
                        ' Without a usable candidate, both the box and the SHRMe flag are cleared
                        ' before the box is hidden.
                        _RefrigerantSavingCheckBox.Checked = False
                        _refrigerantSaveForSHRMe = False
                        SetRefrigerantSavingVisible(False)
                    Else
                        SetRefrigerantSavingVisible(True)
                        ' SMMSeとSHRMeでの選択された状態の基点が異なっても、見た目の状態は共通にする
                        Select Case fxSystemDivision.SystemCategoryKey
                            Case GlobalModule.SystemTypeKeys.SMMS_e
                                ' On this branch usability is True, so for SMMS_e the box ends
                                ' checked.
                                _RefrigerantSavingCheckBox.Checked = usableRefrigerantSaving
                                _refrigerantSaveForSHRMe = False
                            Case GlobalModule.SystemTypeKeys.SHRM_e
                                _RefrigerantSavingCheckBox.Checked = False
                                ' The SHRMe flag copies the box right after the box is set to
                                ' False, so it ends False on this path.
                                _refrigerantSaveForSHRMe = _RefrigerantSavingCheckBox.Checked
                        End Select

                        ' On this branch usableRefrigerantSaving is True, so the system is always
                        ' counted as single-type. If a double-type unit is also present, the
                        ' cool-only box then stays user-editable instead of being locked on.
                        If usableRefrigerantSaving = True Then
                            ' 冷房専用が出来ないシステムの時に、片方の系統に冷媒回収が存在するので判定上処理している
                            ' 基本的には候補機判定によってチェック設定されている状態が優先する
                            isSingleSystem = True
                        End If
                    End If
                End If
            End If

        End If

        ' Cool-only outcomes: a double type without a single type shows the box locked and
        ' checked. Double plus single shows it enabled with the earlier choice. No double type
        ' hides and unchecks it. Example: only TypeEnum 1 units give a visible, disabled, checked
        ' box.
        If isDoubleSystem = True Then
            '単独＆複数可能な機種を含む場合
            _coolOnlyCheckBox.Visible = True

            If isSingleSystem = False Then
                '特殊な機種（冷房専用を含まない）を含む場合
                _coolOnlyCheckBox.Enabled = False
                _coolOnlyCheckBox.Checked = True
            Else
                _coolOnlyCheckBox.Enabled = True
                _coolOnlyCheckBox.Checked = isCoolOnly
            End If
        Else
            '単独＆複数可能な機種を含まない場合
            _coolOnlyCheckBox.Visible = False
            _coolOnlyCheckBox.Checked = False
        End If

        ' Records the outcome, so the next call's isCoolOnly only trusts the box when it was
        ' shown.
        _coolOnlyVisible = _coolOnlyCheckBox.Visible

        If _regionModel_PMVLess = False Then
            'PMV契約可能なシステムか確認
            If isPmvSystem = True Then
                _pmvLabel.Enabled = True
                _pmvKitComboBox.Enabled = True
                ' With no series stored on the active system, the combo is set to item 3.
                ' Otherwise the stored series is matched by its integer value, so the selection
                ' only takes when the combo items are those integers.
                If _activeSystem.PMVKitSeries = GlobalModule.PmvSeriesKey.none Then
                    _pmvKitComboBox.SelectedItem = 3
                Else
                    _pmvKitComboBox.SelectedItem = CInt(_activeSystem.PMVKitSeries)
                End If
            Else
                _pmvLabel.Enabled = False
                _pmvKitComboBox.Enabled = False
                ' Clears the selection, so no kit remains chosen for a system that cannot take
                ' PMV.
                _pmvKitComboBox.SelectedIndex = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' 選択されたシステムタイプを表示
    ''' </summary>
    ''' <param name="fxSysDiv"></param>
    ''' <remarks></remarks>
    Private Sub LoadSystemType(Optional ByVal fxSysDiv As FixedSystemDivision = Nothing)
        ' Without an argument the active system's division is used. The combo shows the standard
        ' division returned by GetSystemTypeStandard, while the radios and the refrigerant-saving
        ' state below use diviToSet itself.
        Dim diviToSet As FixedSystemDivision = Nothing
        If fxSysDiv Is Nothing Then
            diviToSet = _activeSystem.SystemDivision
        Else
            diviToSet = fxSysDiv
        End If

        Dim standarddivision As FixedSystemDivision =
            FixedDatas.SystemDivisions.GetSystemTypeStandard(diviToSet)
        ' If no standard division exists, nothing in the dialog changes, including the radios and
        ' the refrigerant-saving box.
        If standarddivision Is Nothing Then
            Return
        End If

        ' The selection is cleared first, so a division that is absent from the combo and not
        ' hidden leaves the combo empty.
        _typeComboBox.SelectedIndex = -1
        If _typeComboBox.Items.Contains(standarddivision) = True Then
            _typeComboBox.SelectedItem = standarddivision
        Else
            ' A hidden division missing from the list is inserted only when editing an existing
            ' entry (IsNew False), so a saved discontinued type can still be shown. New entries
            ' fall back to the first item instead.
            If standarddivision.HideFlag = True Then
                If IsNew = False Then
                    Dim bInsert As Boolean = False
                    ' Insertion keeps the list ordered by Order: the division goes before the
                    ' first item whose Order is equal or greater, or at the end if none is.
                    ' Example: orders 10, 20, 30 plus a hidden 25 give 10, 20, 25, 30. Exit For
                    ' leaves the enumeration right after the list is modified.
                    For Each item In _typeComboBox.Items
                        If TypeOf (item) Is FixedSystemDivision AndAlso
                            DirectCast(item, FixedSystemDivision).Order >= standarddivision.Order Then
                            Dim idx As Integer = _typeComboBox.Items.IndexOf(item)
                            _typeComboBox.Items.Insert(idx, standarddivision)
                            bInsert = True
                            Exit For
                        End If
                    Next

                    If bInsert = False Then
                        _typeComboBox.Items.Add(standarddivision)
                    End If
                Else
                    ' 廃止機種を選択した場合、"押下時に"先頭の機種がセットされる。
                    ' 起動時に選択機種が廃止機種の場合は、先頭の機種はセットされない(廃止機種のみで表示)
                    If _typeComboBox.Items.Count > 0 Then
                        ' With an empty list the combo is set to Nothing, leaving no selection.
                        standarddivision = _typeComboBox.Items(0)
                    Else
                        standarddivision = Nothing
                    End If
                End If

                _typeComboBox.SelectedItem = standarddivision
            End If
        End If

        ' Radios are only synchronised while the group box is enabled. The previous _dataLoading
        ' value is saved and restored rather than reset to False, so a caller that is already
        ' loading keeps its state.
        If _systemTypeGroupBox.Enabled = True Then
            Dim dataLoadingKeep As Boolean = _dataLoading
            _dataLoading = True

            For Each button In _radioButtonList
                ' A radio matches when its Tag is the same object as diviToSet. In selectable DX
                ' regions a radio is also checked when diviToSet is in _radioOverDivision and
                ' shares the radio's sub-category key.
                If button.Tag Is diviToSet Then
                    button.Checked = True
                End If
                If GlobalModule.SelectableDxRegion Then
                    For Each row As FixedSystemDivision In _radioOverDivision
                        If row Is diviToSet AndAlso row.SystemSubCategoryKey = button.Tag.SystemSubCategoryKey Then
                            button.Checked = True
                        End If
                    Next
                End If

            Next

            _dataLoading = dataLoadingKeep
        End If

        ' For the SMMS_e families the box is checked only when the division's sub-category is
        ' RefrigerantSave. For SHRMe the flag copies the box after the box is set False, so it
        ' ends False. Other categories leave both unchanged.
        If GlobalModule.IsRefrigerantSavingRegion Then
            Select Case diviToSet.SystemCategoryKey
                Case GlobalModule.SystemTypeKeys.SMMS_e, GlobalModule.SystemTypeKeys.SMMS_e_SaveRefrigerant
                    _RefrigerantSavingCheckBox.Checked =
                        (diviToSet.SystemSubCategoryKey = GlobalModule.SystemSubCategoryKeys.RefrigerantSave)
                    _refrigerantSaveForSHRMe = False
                Case GlobalModule.SystemTypeKeys.SHRM_e
                    _RefrigerantSavingCheckBox.Checked = False
                    _refrigerantSaveForSHRMe = _RefrigerantSavingCheckBox.Checked
            End Select
        End If


    End Sub

    Private Sub setLayoutGroupBoxEnabled()

        ' The dialog title, compared with two localised resource strings, decides whether the
        ' layout group stays editable.
        If Me.Text = GetString("D0001F0010") OrElse Me.Text = GetString("D0001F0318") Then
            '図面一括登録、メインメニューからの編集時は選択可能

            _layoutGroupBox.Enabled = True
        Else

            ' Otherwise the layout follows the active system: a Building floor structure selects
            ' separate drawings and anything else a single drawing, and the group is then locked.
            ' With no active system the radios keep their state.
            If Not _activeSystem Is Nothing Then
                If _activeSystem.FloorStructure = GlobalModule.FloorStructureKey.Building Then
                    _separateDrawing.Checked = True
                Else
                    _singleDrawing.Checked = True
                End If
            End If

            _layoutGroupBox.Enabled = False
        End If

        ' Design mode and simple mode override both branches above, forcing a single drawing and
        ' hiding the group.
        If Me._mode = PropertyMode.Design OrElse RootConstants.IsSimpleMode Then
            _singleDrawing.Checked = True
            _layoutGroupBox.Visible = False
        End If
    End Sub

    Private Sub ExecuteSelectionControl_ForLC()

        ' Only VRF products are handled here; every other product returns without changes.
        If GetSelectProdct() <> GlobalModule.ProductEnum.VRF Then
            Return
        End If

        ' The product combo is editable only for new entries. In quotation and drag-and-drop modes
        ' the single-drawing option is hidden and separate drawing is checked. Every other mode
        ' shows the option again without changing which radio is checked.
        _productComboBox.Enabled = IsNew

        'システムタイプ選択体制追加伴う変更
        'LCの場合、見た目はSeparateのみ選択
        Select Case Me._mode
            Case PropertyMode.Quotation, PropertyMode.DragDrop
                _singleDrawing.Hide()
                _separateDrawing.Checked = True
            Case Else
                _singleDrawing.Show()
        End Select
    End Sub

#Region "冷媒種別による配管長制限"

    ''' <summary>
    ''' 新規層登録した場合のみTrue、選択した層情報を修正する場合は全てFalse
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property IsNew() As Boolean
        Get
            ' Only DragDrop, FromLayerSelection and FromSystemSelection count as new. Design,
            ' Quotation, Revision, Copy and any other mode are treated as edits.
            Dim bRtn As Boolean = False
            Select Case Me._mode
                Case PropertyMode.Design, PropertyMode.Quotation,
                    PropertyMode.Revision, PropertyMode.Copy
                    bRtn = False
                Case PropertyMode.DragDrop, PropertyMode.FromLayerSelection,
                    PropertyMode.FromSystemSelection
                    bRtn = True
                Case Else
                    bRtn = False
            End Select

            Return bRtn
        End Get
    End Property

    ''' <summary>
    ''' Enables each refrigerant and phase radio when some visible division with SystemModelKey 102
    ''' offers it. Refrigerant availability comes straight from the divisions. Phase availability
    ''' needs an LC detail whose outdoor and indoor keys both exist in the catalogues, plus usable
    ''' outdoor units for the region, frequency and custom setting; Phase 1 counts as single and
    ''' Phase 0 as three.
    ''' </summary>
    Private Sub SetRadioBxRefPhase()
        Dim prjRI As PrjRegInformation = GetPrjRegionInformation()
        Dim bR410 As Boolean = False
        Dim bR32 As Boolean = False
        Dim bSingle As Boolean = False
        Dim bThree As Boolean = False
        ' The query is deferred and filtered again at each use below.
        Dim visibleRefsys = FixedDatas.SystemDivisions.Where(Function(div) Not div.HideFlag AndAlso div.SystemModelKey = 102)

        bR410 = visibleRefsys.Where(Function(row) row.RefrigerantType = RefrigerantTypeKeys.R410A).Any
        bR32 = visibleRefsys.Where(Function(row) row.RefrigerantType = RefrigerantTypeKeys.R32).Any

        For Each fxDiv In visibleRefsys
            For Each detail In FixedDatas.GetLCDetailDatas(fxDiv.Key, GlobalModule.LCType.none, True)
                If FixedDatas.OutdoorUnits.Contains(detail.OutdoorKey) = True AndAlso
                   FixedDatas.IndoorUnits.Contains(detail.IndoorKey) = True Then
                    ' The usable-unit lookup depends only on the division, not on the detail, so
                    ' it is skipped once both phases have been found.
                    If bSingle = False OrElse bThree = False Then
                        '可能な単相或いは3相が存在するか
                        Dim fxOuts = FixedDatas.GetLCUsableOutdoorUnit(fxDiv.Key, prjRI.Region2nd, prjRI.Frequency, IsSelectCustom())
                        ' When the lookup returns Nothing, Continue For moves on to the next
                        ' detail of the same division.
                        If fxOuts Is Nothing Then
                            '選択された機種で使用可能な屋外機が存在しない場合、次の室内機を確認
                            Continue For
                        End If

                        If fxOuts.Where(Function(row) row.Phase = 1).Any Then
                            bSingle = True
                        End If
                        If fxOuts.Where(Function(row) row.Phase = 0).Any Then
                            bThree = True
                        End If
                    End If

                    '組み合わせ可能な室内機が存在するか
                    Dim fxIndoor = FixedDatas.IndoorUnits.Where(Function(row) row.Key = detail.IndoorKey).ToList
                    If fxIndoor IsNot Nothing AndAlso fxIndoor.Any Then
                        ' Flags only ever turn on, so once all four are True both loops stop
                        ' early.
                        If bR410 = True AndAlso
                        bR32 = True AndAlso
                        bSingle = True AndAlso
                        bThree = True Then
                            Exit For
                        End If
                    End If

                End If
            Next

            If bR410 = True AndAlso
            bR32 = True AndAlso
            bSingle = True AndAlso
            bThree = True Then
                Exit For
            End If
        Next


        _r410Radio.Enabled = bR410
        _r32Radio.Enabled = bR32
        _singlePhaseRadio.Enabled = bSingle
        _threePhaseRadio.Enabled = bThree
    End Sub

    ''' <summary>
    ''' Sets the same four radios for divisions with SystemModelKey 104. A detail's outdoor and
    ''' indoor units must both be visible and list the region and frequency, and the indoor unit
    ''' must also belong to the division. Here an empty Cycle list matches no frequency.
    ''' </summary>
    Private Sub RACchoicesControl()
        Dim bR410 As Boolean = False
        Dim bR32 As Boolean = False
        Dim bSingle As Boolean = False
        Dim bThree As Boolean = False
        Dim prjRI As PrjRegInformation = GetPrjRegionInformation()

        For Each row In FixedDatas.SystemDivisions
            If row.HideFlag = True OrElse Not row.SystemModelKey = 104 Then
                Continue For
            End If

            For Each detail In FixedDatas.GetLCDetailDatas(row.Key, GlobalModule.LCType.none, True)
                ' The phase and region flags are per detail, so a phase only counts when the same
                ' detail's indoor unit also qualifies. Example: a Phase 0 outdoor unit whose
                ' indoor unit is hidden sets neither bThree nor a refrigerant flag.
                Dim b1 As Boolean = False
                Dim b2 As Boolean = False
                Dim bRegion As Boolean = False

                If FixedDatas.OutdoorUnits.Contains(detail.OutdoorKey) = True Then
                    Dim fxOut = FixedDatas.OutdoorUnits(detail.OutdoorKey)

                    If fxOut.HideFlag = False AndAlso
                       fxOut.RegionKeys.Contains(prjRI.Region2nd) AndAlso
                       fxOut.Cycle.Contains(prjRI.Frequency) Then
                        bRegion = True
                        Select Case fxOut.Phase
                            Case 0
                                b2 = True
                            Case 1
                                b1 = True
                        End Select
                    End If
                End If

                Dim bIndoorRegion As Boolean = False
                If FixedDatas.IndoorUnits.Contains(detail.IndoorKey) = True Then
                    Dim fxIndoor = FixedDatas.IndoorUnits(detail.IndoorKey)
                    If fxIndoor.HideFlag = False AndAlso
                       fxIndoor.SystemDivisions.ContainsKey(row.Key) AndAlso
                       fxIndoor.RegionKeys.Contains(prjRI.Region2nd) AndAlso
                       fxIndoor.Cycle.Contains(prjRI.Frequency) Then
                        bIndoorRegion = True
                    End If
                End If

                ' Flags go only from False to True, so the order of divisions and details affects
                ' how soon the loops stop, not the result.
                If bRegion = True AndAlso bIndoorRegion = True Then
                    Select Case row.RefrigerantType
                        Case RefrigerantTypeKeys.R410A
                            If bR410 = False Then
                                bR410 = True
                            End If
                        Case RefrigerantTypeKeys.R32
                            If bR32 = False Then
                                bR32 = True
                            End If
                    End Select

                    If bSingle = False Then
                        bSingle = b1
                    End If
                    If bThree = False Then
                        bThree = b2
                    End If
                End If

                If bR410 = True AndAlso
                    bR32 = True AndAlso
                    bSingle = True AndAlso
                    bThree = True Then
                    Exit For
                End If
            Next

            If bR410 = True AndAlso
                    bR32 = True AndAlso
                    bSingle = True AndAlso
                    bThree = True Then
                Exit For
            End If
        Next

        _r410Radio.Enabled = bR410
        _r32Radio.Enabled = bR32
        _singlePhaseRadio.Enabled = bSingle
        _threePhaseRadio.Enabled = bThree
    End Sub


    ''' <summary>
    ''' Returns, for R410A and R32, a pair whose index 0 marks a qualifying IMS outdoor unit of
    ''' Phase 1 and index 1 one of Phase 0. Both keys are always present and start as False, False.
    ''' The inithial argument decides whether the refrigerant radios are also updated.
    ''' </summary>
    Private Function getIMSControl(ByVal inithial As Boolean) As Dictionary(Of RefrigerantTypeKeys, Boolean())
        Dim rtnDic As New Dictionary(Of RefrigerantTypeKeys, Boolean())
        rtnDic.Add(RefrigerantTypeKeys.R410A, {False, False})
        rtnDic.Add(RefrigerantTypeKeys.R32, {False, False})

        Dim b410 As Boolean = False
        Dim b32 As Boolean = False
        Dim prjRI As PrjRegInformation = GetPrjRegionInformation()

        For Each row In FixedDatas.SystemDivisions
            If row.HideFlag = False AndAlso row.SystemModelKey = 103 Then
                Dim bOutDoor As Boolean = False
                ' The IMS outdoor filter uses only visibility, region and frequency, so every
                ' visible division with SystemModelKey 103 sees the same units. The division
                ' decides only which refrigerant entry receives the phases.
                Dim IMSOutdoor = FixedDatas.OutdoorUnits.IMSUnits.Where(Function(outd)
                                                                            Return outd.HideFlag = False AndAlso
            outd.RegionKeys.Contains(prjRI.Region2nd) AndAlso
            outd.Cycle.Contains(prjRI.Frequency)
                                                                        End Function)
                If IMSOutdoor.Any Then
                    bOutDoor = True
                    For Each row2 In IMSOutdoor
                        If rtnDic.ContainsKey(row.RefrigerantType) = True Then
                            Select Case row2.Phase
                                Case 1
                                    rtnDic(row.RefrigerantType)(0) = True
                                Case 0
                                    rtnDic(row.RefrigerantType)(1) = True
                            End Select
                            ' Scanning stops for this division once both phases of its refrigerant
                            ' are set.
                            If rtnDic(row.RefrigerantType)(0) = True AndAlso rtnDic(row.RefrigerantType)(1) = True Then
                                Exit For
                            End If
                        End If
                    Next
                End If

                Dim bIndoor As Boolean = False
                bIndoor = (FixedDatas.IndoorUnits.IMSUnits.Where(Function(id) id.HideFlag = False AndAlso
                                                                            id.RegionKeys.Contains(prjRI.Region2nd) AndAlso
                                                                            id.Cycle.Contains(prjRI.Frequency)).Any)

                ' A refrigerant radio is enabled only when some division of that refrigerant has
                ' both a qualifying IMS outdoor unit and a qualifying indoor unit.
                If bOutDoor = True AndAlso bIndoor = True Then
                    If row.RefrigerantType = RefrigerantTypeKeys.R410A Then
                        If b410 = False Then
                            b410 = True
                        End If
                    ElseIf row.RefrigerantType = RefrigerantTypeKeys.R32 Then
                        If b32 = False Then
                            b32 = True
                        End If
                    End If
                End If

                If b410 = True AndAlso
                    b32 = True Then
                    Exit For
                End If
            End If
        Next

        ' With inithial False only the table is produced. It has the shape of IMSphazeControl's
        ' dic parameter.
        If inithial = True Then
            _r410Radio.Enabled = b410
            _r32Radio.Enabled = b32
        End If

        Return rtnDic
    End Function

    ''' <summary>
    ''' First clears and hides the refrigerant-saving, anti-corrosion and cool-only boxes under
    ''' _dataLoading; Finally restores the previous flag even if a control throws. The cool-only box
    ''' reappears only if a matching IMS outdoor unit offers it.
    ''' </summary>
    Private Sub SetCoolOnlyIMS(Optional isForcedExecution As Boolean = False)
        If isForcedExecution = False Then
            If Me._systemLoading = True Then
                Return
            End If
        End If

        Dim dataLoadingKeep As Boolean = _dataLoading
        Try
            _dataLoading = True
            _RefrigerantSavingCheckBox.Checked = False
            _RefrigerantSavingCheckBox.Hide()

            _antiCorrosionCheckBox.Checked = False
            _antiCorrosionCheckBox.Hide()

            _coolOnlyCheckBox.Checked = False
            _coolOnlyCheckBox.Enabled = True
            _coolOnlyCheckBox.Hide()

        Finally
            _dataLoading = dataLoadingKeep
        End Try

        Dim prjRI As PrjRegInformation = GetPrjRegionInformation()
        Dim pPhase As GlobalModule.PhaseKeys = GetSelectPhase()
        Dim rType As RefrigerantTypeKeys = RefrigerantTypeKeys.R410A
        If _r32Radio.Checked = True Then
            rType = RefrigerantTypeKeys.R32
        End If

        Dim bCoolOnlyPermit As Boolean = False
        Dim bThree As Boolean = False
        ' Candidate divisions must be visible and match the selected phase and the refrigerant
        ' radio (R32 if checked, otherwise R410A). SystemModelKey is not filtered here; the
        ' outdoor filter below ties each unit to its division instead.
        Dim IMSSystem = FixedDatas.SystemDivisions.Where(Function(sys) sys.Phase = pPhase AndAlso
                                                                        sys.RefrigerantType = rType AndAlso
                                                                        sys.HideFlag = False)

        If IMSSystem.Any Then
            'IMS && 対象
            For Each sys In IMSSystem
                ' Unlike getIMSControl, this filter ignores frequency but requires the unit's
                ' phase, division key and model key to match the division.
                Dim IMSOutdoor = FixedDatas.OutdoorUnits.IMSUnits.Where(Function(outd) outd.HideFlag = False AndAlso
                                                     outd.Phase = sys.Phase AndAlso
                                                     outd.RegionKeys.Contains(prjRI.Region2nd) AndAlso
                                                     outd.Division.SystemModelKey = sys.SystemModelKey AndAlso
                                                     outd.DivisionKey = sys.Key)

                ' TypeEnum 1 on any candidate makes the box visible, and TypeEnum 0 on any
                ' candidate leaves it editable. If no TypeEnum 0 unit is found, the box is forced
                ' checked and disabled, even while it stays hidden.
                If IMSOutdoor.Where(Function(ind) ind.TypeEnum = 1).Any Then
                    '冷房専用あり
                    bCoolOnlyPermit = True
                End If

                If IMSOutdoor.Where(Function(ind) ind.TypeEnum = 0).Any Then
                    '単独冷房あり
                    bThree = True
                End If

                If bCoolOnlyPermit = True AndAlso bThree = True Then
                    Exit For
                End If
            Next

        End If


        ' Keeps _coolOnlyVisible in step, because SetCoolingOnlyEnabled reads it when it derives
        ' isCoolOnly.
        _coolOnlyCheckBox.Visible = bCoolOnlyPermit
        _coolOnlyVisible = _coolOnlyCheckBox.Visible
        If bThree = False Then
            _coolOnlyCheckBox.Checked = True
            _coolOnlyCheckBox.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Applies one refrigerant's pair from getIMSControl to the phase radios; a refrigerant missing
    ''' from the table leaves them unchanged.
    ''' </summary>
    Private Sub IMSphazeControl(ByVal dic As Dictionary(Of RefrigerantTypeKeys, Boolean()), ByVal rType As RefrigerantTypeKeys, Optional ByVal isInithial As Boolean = False)
        If dic.ContainsKey(rType) = False Then
            Return
        End If

        _singlePhaseRadio.Enabled = dic(rType)(0)
        _threePhaseRadio.Enabled = dic(rType)(1)

        ' On initial setup single phase is preferred, then three phase; if neither is enabled, no
        ' check changes.
        If isInithial = True Then
            If _singlePhaseRadio.Enabled = True Then
                _singlePhaseRadio.Checked = True
            ElseIf _threePhaseRadio.Enabled = True Then
                _threePhaseRadio.Checked = True
            End If
        Else
            Dim changed As Boolean = True
            ' Comparing with changed = True is the same as testing each condition directly. A
            ' checked single radio that became unavailable moves the check to three phase, and a
            ' checked three-phase radio that became unavailable moves it to single.
            If changed = (_singlePhaseRadio.Checked = True AndAlso dic(rType)(0) = False) Then
                _threePhaseRadio.Checked = True
            ElseIf changed = (_threePhaseRadio.Checked = True AndAlso dic(rType)(1) = False) Then
                _singlePhaseRadio.Checked = True
            End If
        End If
    End Sub

#End Region

End Class
