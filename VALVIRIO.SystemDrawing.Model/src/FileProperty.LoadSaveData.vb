' Moves project and tubing-system settings between the current document and this dialog's
' controls, in both directions. LoadData picks one general-tab loader by _mode and then runs the
' shared per-tab loaders. SaveData writes the general tab back under per-mode flags, then calls
' the matching Save methods in the same order as the loaders. The flags _systemLoading and
' _dataLoading are raised while controls are filled from stored data. SaveData takes an XML
' snapshot before writing and compares it afterwards, and clears limit overrides only if the
' snapshot changed.
Imports VALVIRIO.SystemDrawing.Model.FixedDatas
Imports VALVIRIO.SystemDrawing.Model.GlobalModule


Partial Public Class FileProperty
    Inherits DialogBaseBase

#Region " LoadData_System "

    ''' <summary>
    ''' Appends product entries to _productComboBox without clearing it first. The age combo and the
    ''' document age choose between the TypeNew list and the Mixed0and1 list. The mixed path may
    ''' also add MultiSplit after the LC/RAC entries.
    ''' </summary>
    Private Sub AddProductComboBox()
        ' Starts True, so every mode except System, and System mode with no active system or with
        ' a VRF one, offers VRF.
        Dim beAddVRF As Boolean = True
        If _mode = PropertyMode.System AndAlso _activeSystem IsNot Nothing AndAlso Not _activeSystem.IsVRF Then
            beAddVRF = False
        End If

        Dim _area As SecondRegionKeys
        Dim _cycle As CycleKeys
        'Add New Product Only
        If ((_ageCombo.SelectedIndex = -1) AndAlso (CurrentDocument.AgeNumber = AgeNumber.None)) _
        OrElse ((_ageCombo.SelectedIndex >= 0) AndAlso (_ageCombo.SelectedItem = GlobalModule.AgeNumber.TypeNew)) Then

            ' This branch runs when the age combo has no selection and the document age is None,
            ' or when the selected age is TypeNew. For example, SelectedIndex -1 with a document
            ' age other than None falls to the Else branch.
            If beAddVRF Then
                _productComboBox.Items.Add(ProductEnum.VRF)
            End If

            ' Region and cycle come from the stored document properties, not from the dialog's
            ' region and cycle controls, so the list follows the last saved values.
            _area = CurrentDocument.Properties.SecondRegion
            _cycle = CurrentDocument.Properties.Cycle

            Me.SetProductCBXList_LCRAC(_area, _cycle, AgeNumber.[TypeNew])
        Else
            If beAddVRF Then
                _productComboBox.Items.Add(ProductEnum.VRF)
            End If

            _area = CurrentDocument.Properties.SecondRegion
            _cycle = CurrentDocument.Properties.Cycle

            Me.SetProductCBXList_LCRAC(_area, _cycle, AgeNumber.Mixed0and1)

            ' MultiSplit is added at most once. It is added for the first IMS outdoor unit that is
            ' not hidden, lists the stored region and cycle, and is usable per IMS_Combinations.
            ' If no unit matches, nothing is added.
            If FixedDatas.OutdoorUnits.IMSUnits.Any() Then
                For Each ou_info In FixedDatas.OutdoorUnits.IMSUnits
                    '内外絞り危険設定によってはアイテムが追加されない
                    If Not ou_info.HideFlag AndAlso ou_info.RegionKeys.Contains(_area) _
                        AndAlso ou_info.Cycle.Contains(_cycle) _
                        AndAlso IMS_Combinations.UseableOutdoorUnit(ou_info.Key) Then
                        _productComboBox.Items.Add(ProductEnum.MultiSplit)
                        ' Return leaves the whole Sub. Nothing follows the loop, so it acts as the
                        ' loop exit.
                        Return
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides only the system option group box and leaves its child values unchanged.
    ''' </summary>
    Private Sub SimpleModeHide()
        _systemOptionGroupBox.Visible = False
    End Sub

    ''' <summary>
    ''' Builds a new list on every read, pairing each control's Name with its state in the fixed
    ''' order below. Check boxes and radio buttons give a Boolean Checked value, and the type combo
    ''' gives its Text. Because the keys are control names, renaming a designer control changes the
    ''' key a caller receives.
    ''' </summary>
    Public ReadOnly Property GetCheckedProperties() As List(Of KeyValuePair(Of String, Object))
        Get
            Dim ackV As New List(Of KeyValuePair(Of String, Object)) '(Key, Value)ペアのリスト

            With _coolOnlyCheckBox
                ackV.Add(New KeyValuePair(Of String, Object)(.Name, .Checked))
            End With
            With _RefrigerantSavingCheckBox
                ackV.Add(New KeyValuePair(Of String, Object)(.Name, .Checked))
            End With

            With _singleDrawing
                ackV.Add(New KeyValuePair(Of String, Object)(.Name, .Checked))
            End With

            With _separateDrawing
                ackV.Add(New KeyValuePair(Of String, Object)(.Name, .Checked))
            End With

            With _antiCorrosionCheckBox
                ackV.Add(New KeyValuePair(Of String, Object)(.Name, .Checked))
            End With

            With _iuAutoSizeCheckBox
                ackV.Add(New KeyValuePair(Of String, Object)(.Name, .Checked))
            End With

            With _loadSharingCheckBox
                ackV.Add(New KeyValuePair(Of String, Object)(.Name, .Checked))
            End With

            With _pipeSizeDownCheckBox
                ackV.Add(New KeyValuePair(Of String, Object)(.Name, .Checked))
            End With

            With _isUseMaxBuildingDivercityCheckBox
                ackV.Add(New KeyValuePair(Of String, Object)(.Name, .Checked))
            End With

            With _isUseMaxBuildingDivercityCheckBox
                ackV.Add(New KeyValuePair(Of String, Object)(.Name, .Checked))
            End With

            With _lcRemoteWiredRadio
                ackV.Add(New KeyValuePair(Of String, Object)(.Name, .Checked))
            End With
            With _lcRemoteWirelessRadio
                ackV.Add(New KeyValuePair(Of String, Object)(.Name, .Checked))
            End With

            With _singlePhaseRadio
                ackV.Add(New KeyValuePair(Of String, Object)(.Name, .Checked))
            End With
            With _threePhaseRadio
                ackV.Add(New KeyValuePair(Of String, Object)(.Name, .Checked))
            End With

            With _sys_LcCombiRadioNormal
                ackV.Add(New KeyValuePair(Of String, Object)(.Name, .Checked))
            End With

            With _sys_LcCombiRadioDiffer
                ackV.Add(New KeyValuePair(Of String, Object)(.Name, .Checked))
            End With

            ' This is the only entry whose value is a String rather than a Boolean, so callers
            ' that cast values must treat it separately.
            With _typeComboBox
                ackV.Add(New KeyValuePair(Of String, Object)(.Name, .Text))
            End With

            Return ackV
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Does nothing without a document. Exactly one mode-specific loader runs for the listed modes.
    ''' Piping factor and the tab loaders below then run in every mode, and each shown one checks
    ''' for its own tab page.
    ''' </summary>
    Private Sub LoadData()
        If CurrentDocument Is Nothing Then Exit Sub

        Select Case _mode
            Case PropertyMode.Quotation
                Me.LoadData_Quotation()

            Case PropertyMode.Design
                Me.LoadData_Design()

            Case PropertyMode.DragDrop
                Me.LoadData_DragDrop()

            Case PropertyMode.Project
                Me.LoadData_Project()

            Case PropertyMode.System
                Me.LoadData_System()
        End Select

        ' Placed after the mode loader but has its own guard, so it is skipped silently when kW
        ' support, its tab or the active system is missing.
        Me.Load_PipingFactor()

        Me.LoadClient()
        Me.LoadAdvanced()
        Me.LoadFloors()
        Me.LoadRooms()
        Me.LoadTemperature()
        Me.LoadUnits()

        Me.LoadComments()
        Me.LoadSystemNotes()
        Me.LoadSystemCheck()
        Me.LoadDetectFunction()
    End Sub

    ''' <summary>
    ''' Loads the general tab for quotations: title, cycle, region and save location, then the
    ''' system name, diversity, product, refrigerant, phase and system type, then the R32
    ''' legislation and DX kit options.
    ''' </summary>
    Private Sub LoadData_Quotation()
        If Not _propertyTab.TabPages.Contains(_generalTabPage) Then Exit Sub

        '----FileProperty
        If CurrentDocument.Properties IsNot Nothing Then
            With CurrentDocument.Properties
                _projectTitleTextBox.Text = .SubjectName

                Me.LoadCycle()
                ' Calls the 50Hz radio handler directly with Nothing for sender and arguments,
                ' between LoadCycle and LoadRegion. The handler must therefore accept null
                ' arguments.
                _50HzRadioBtn_CheckedChanged(Nothing, Nothing)
                Me.LoadRegion()

                ' An empty FilePath makes the label show the configured default save path instead.
                If CurrentDocument.FilePath = "" Then
                    _saveLocLabel.Text = CurrentDocument.AppConfig.DefaultSavePath
                Else
                    _saveLocLabel.Text = CurrentDocument.FilePath
                End If
            End With
        End If
        '----TubingSystem
        If _activeSystem IsNot Nothing Then
            With _activeSystem
                ' Stays True while the product and system type controls are assigned. Both
                ' branches below reset it to False before the enable helpers run.
                _systemLoading = True

                ' An empty stored name leaves whatever the text box already holds.
                If .SystemName.Length > 0 Then
                    _systemNameTextBox.Text = .SystemName
                End If

                ' One spinner serves two values. With _opLoad_forMe it shows OperationalLoad
                ' unclamped; otherwise it shows MaximumBuildingDiversity clamped to the spinner
                ' Maximum (with Maximum 150, a stored 180 shows 150) and restores the check box.
                If _opLoad_forMe Then
                    TextTools.SetNumValue(_builDiversityUpDown, .OperationalLoad)
                Else
                    If .MaximumBuildingDiversity > _builDiversityUpDown.Maximum Then
                        TextTools.SetNumValue(_builDiversityUpDown, _builDiversityUpDown.Maximum)
                    Else
                        TextTools.SetNumValue(_builDiversityUpDown, .MaximumBuildingDiversity)
                    End If

                    _isUseMaxBuildingDivercityCheckBox.Checked = .IsUseMaximumBuildingDiversity
                End If

                TextTools.SetNumValue(_equivalentRatioUpDown, .EquivalentLengthRatio)

                ' Only LC and SingleSplit restore the radios here. Any refrigerant other than
                ' R410A checks R32, and any phase other than SinglePhase checks three-phase.
                _productComboBox.SelectedItem = .Product
                Select Case .Product
                    Case ProductEnum.LC, ProductEnum.SingleSplit
                        If .RefrigerantTypeROM = RefrigerantTypeKeys.R410A Then
                            _r410Radio.Checked = True

                        Else
                            _r32Radio.Checked = True

                        End If

                        If .PhazeType = PhaseKeys.SinglePhase Then
                            _singlePhaseRadio.Checked = True
                        Else
                            _threePhaseRadio.Checked = True
                        End If
                End Select

                ' With a division, LoadSystemType receives the document's active system division
                ' and both cooling-only and anti-corrosion are disabled. The FS unit is restored
                ' only for 3-way divisions. Without a division, only cooling-only is disabled.
                If _activeSystem.SystemDivision IsNot Nothing Then

                    Me.LoadSystemType(CurrentDocument.ActiveSystem.SystemDivision)
                    _systemLoading = False
                    Me.SetCoolingOnlyEnabled(False)
                    Me.SetAntiCorrosionEnabled(False)
                    If _activeSystem.SystemDivision.Is3way Then
                        _fsUnitComboBox.SelectedItem = .UseFsUnit
                    End If

                Else
                    _systemLoading = False
                    Me.SetCoolingOnlyEnabled(False)
                End If

                ' These four options are loaded whatever the product; SaveData writes the EN378
                ' pair only for R32 VRF systems.
                _leakDetectorCheck.Checked = _activeSystem.DefaultSet_LeakDetector
                _batteryKitCheck.Checked = _activeSystem.DefaultSet_BattryKit
                _legEN378Check.Checked = _activeSystem.LegislCompEN378
                _legEN378ToxCheck.Checked = _activeSystem.LegislCompEN378_Tox

                ' When EN378 is ticked the toxicity box is locked, because SaveData then stores
                ' LegislCompEN378_Tox as True whatever the box shows.
                If _legEN378Check.Checked Then
                    _legEN378ToxCheck.Enabled = False
                Else
                    _legEN378ToxCheck.Enabled = True
                End If

                ' The DX kit combo is filled only in selectable-DX regions. SaveData reads
                ' _dxSelectCombo under the same condition.
                If GlobalModule.SelectableDxRegion Then
                    '選択可能地域
                    Me.InitializeSelectDxKitCombo()

                End If

            End With
        End If
    End Sub

    ''' <summary>
    ''' Fills the general tab for design mode: title, cycle, region, the four reference fields and
    ''' save location, then diversity, equivalent length, DX kit, indoor autosize and load sharing.
    ''' It leaves the product, refrigerant, phase, system type and _systemLoading untouched.
    ''' </summary>
    Private Sub LoadData_Design()
        If Not _propertyTab.TabPages.Contains(_generalTabPage) Then Exit Sub
        '---- FileProperty
        If CurrentDocument.Properties IsNot Nothing Then
            With CurrentDocument.Properties
                _projectTitleTextBox.Text = .SubjectName

                Me.LoadCycle()
                _50HzRadioBtn_CheckedChanged(Nothing, Nothing)
                Me.LoadRegion()

                _refierenceNoTextBox.Text = .ReferenceNo
                _refierenceTextBox.Text = .ReferenceText
                _preparedTextBox.Text = .PreparedByText
                _revisonTextBox.Text = .RevisionText

                If CurrentDocument.FilePath = "" Then
                    _saveLocLabel.Text = CurrentDocument.AppConfig.DefaultSavePath
                Else
                    _saveLocLabel.Text = CurrentDocument.FilePath
                End If

            End With
        End If

        ' Runs after cycle and region are loaded, even when there is no active system.
        Me.HighAmbientVisibleControl()

        '---- TubingSystem
        If _activeSystem IsNot Nothing Then
            With _activeSystem

                If .SystemName.Length > 0 Then
                    _systemNameTextBox.Text = .SystemName
                End If

                If _opLoad_forMe Then
                    TextTools.SetNumValue(_builDiversityUpDown, .OperationalLoad)
                Else
                    If .MaximumBuildingDiversity > _builDiversityUpDown.Maximum Then
                        TextTools.SetNumValue(_builDiversityUpDown, _builDiversityUpDown.Maximum)
                    Else
                        TextTools.SetNumValue(_builDiversityUpDown, .MaximumBuildingDiversity)
                    End If
                    _isUseMaxBuildingDivercityCheckBox.Checked = .IsUseMaximumBuildingDiversity
                End If
                TextTools.SetNumValue(_equivalentRatioUpDown, .EquivalentLengthRatio)

                '高温吸込地域
                If GlobalModule.SelectableDxRegion Then
                    '選択可能地域
                    Me.InitializeSelectDxKitCombo()

                End If

                _iuAutoSizeCheckBox.Checked = .IndoorunitAutoSize
                ' _dataLoading is True only while LoadSharing is assigned and is reset straight
                ' after, so only that check box's change is marked as a load.
                _dataLoading = True
                _loadSharingCheckBox.Checked = .LoadSharing
                _dataLoading = False

            End With
        End If
    End Sub

    ''' <summary>
    ''' Loads the general tab like design mode, and also restores the product and system type and
    ''' detects PMV support. The fresh air box is hidden by product even when the general tab is
    ''' absent.
    ''' </summary>
    Private Sub LoadData_DragDrop()
        ' Becomes True only if at least one indoor unit fits the selected division and region and
        ' can connect PMV.
        Dim _ispmv As Boolean = False
        If _propertyTab.TabPages.Contains(_generalTabPage) Then
            '---- FileProperty
            If CurrentDocument.Properties IsNot Nothing Then
                With CurrentDocument.Properties
                    _projectTitleTextBox.Text = .SubjectName

                    Me.LoadCycle()
                    _50HzRadioBtn_CheckedChanged(Nothing, Nothing)
                    Me.LoadRegion()

                    _refierenceNoTextBox.Text = .ReferenceNo
                    _refierenceTextBox.Text = .ReferenceText
                    _preparedTextBox.Text = .PreparedByText
                    _revisonTextBox.Text = .RevisionText

                    If CurrentDocument.FilePath = "" Then
                        _saveLocLabel.Text = CurrentDocument.AppConfig.DefaultSavePath
                    Else
                        _saveLocLabel.Text = CurrentDocument.FilePath
                    End If
                End With
            End If

            '---- TubingSystem
            If _activeSystem IsNot Nothing Then
                With _activeSystem
                    _systemLoading = True

                    If .SystemName.Length > 0 Then
                        _systemNameTextBox.Text = .SystemName
                    End If

                    _productComboBox.SelectedItem = .Product

                    If _activeSystem.SystemDivision IsNot Nothing Then
                        ' Unlike the quotation loader, this passes Nothing instead of the stored
                        ' division to LoadSystemType.
                        Me.LoadSystemType(Nothing)
                        _systemLoading = False

                        Me.SetCoolingOnlyEnabled(False)
                        Me.SetAntiCorrosionEnabled(False)


                        If _activeSystem.SystemDivision.Is3way Then
                            _fsUnitComboBox.SelectedItem = .UseFsUnit
                        End If
                    Else
                        _systemLoading = False
                    End If

                    _leakDetectorCheck.Checked = _activeSystem.DefaultSet_LeakDetector
                    _batteryKitCheck.Checked = _activeSystem.DefaultSet_BattryKit

                    '高温吸込地域
                    If GlobalModule.SelectableDxRegion Then
                        '選択可能地域
                        Me.InitializeSelectDxKitCombo()

                    End If


                    ' Detection needs both a selected type and a division from GetSystemDivision.
                    ' The loop stops at the first indoor unit whose divisions contain it, whose
                    ' regions contain the region combo's SelectedValue, and which reports
                    ' ConnectablePMV for it.
                    If _typeComboBox.SelectedItem IsNot Nothing Then
                        Dim sysdiv As FixedSystemDivision = Me.GetSystemDivision
                        If sysdiv IsNot Nothing Then
                            For Each inu In FixedDatas.IndoorUnits
                                If inu.SystemDivisions.ContainsValue(sysdiv) _
                                    AndAlso inu.RegionKeys.Contains(_regionComboBox.SelectedValue) _
                                    AndAlso inu.ConnectablePMV(sysdiv) Then
                                    _ispmv = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    If _opLoad_forMe Then
                        TextTools.SetNumValue(_builDiversityUpDown, .OperationalLoad)
                    Else
                        If .MaximumBuildingDiversity > _builDiversityUpDown.Maximum Then
                            TextTools.SetNumValue(_builDiversityUpDown, _builDiversityUpDown.Maximum)
                        Else
                            TextTools.SetNumValue(_builDiversityUpDown, .MaximumBuildingDiversity)
                        End If

                        _isUseMaxBuildingDivercityCheckBox.Checked = .IsUseMaximumBuildingDiversity
                    End If

                    ' In simple mode the check box is hidden after its value has already been set,
                    ' so SaveData still reads a loaded value.
                    If RootConstants.IsSimpleMode Then
                        _isUseMaxBuildingDivercityCheckBox.Visible = False
                    End If

                    ' The PMV combo is set only when support was found. Series2 selects item 2;
                    ' any other stored series, including none, selects Series3 as an Integer item.
                    If _ispmv Then
                        If .PMVKitSeries = PmvSeriesKey.Series2 Then
                            _pmvKitComboBox.SelectedItem = CInt(PmvSeriesKey.Series2)
                        Else
                            _pmvKitComboBox.SelectedItem = CInt(PmvSeriesKey.Series3)
                        End If
                    End If
                    TextTools.SetNumValue(_equivalentRatioUpDown, .EquivalentLengthRatio)

                    _iuAutoSizeCheckBox.Checked = .IndoorunitAutoSize
                    _dataLoading = True
                    _loadSharingCheckBox.Checked = .LoadSharing
                    _dataLoading = False
                End With
            End If
        End If
        ' Reads the product back from the dialog combo, not from the system. SingleSplit, LC and
        ' R2Series hide the fresh air box.
        Dim pd As ProductEnum = Me.GetSelectProdct()
        If pd = ProductEnum.SingleSplit OrElse pd = ProductEnum.LC OrElse pd = ProductEnum.R2Series Then
            _freshAirBox.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Runs only with kW support, the piping-factor tab present and an active system.
    ''' Save_PipingFactor uses the identical guard, so load and save stay paired.
    ''' </summary>
    Private Sub Load_PipingFactor()
        If Not _kWSupport OrElse Not _propertyTab.TabPages.Contains(_pipeFactTabPage) OrElse _activeSystem Is Nothing Then Exit Sub
        'Ver3.0----------------------------------------------------------------------------------

        With _activeSystem
            _pipeFactorCombo.SelectedItem = .PipingFactor
        End With
    End Sub

    Private Sub Save_PipingFactor()
        If Not _kWSupport OrElse Not _propertyTab.TabPages.Contains(_pipeFactTabPage) OrElse _activeSystem Is Nothing Then Exit Sub

        ' SelectedItem is assigned as is, so with no selection the property receives Nothing.
        _activeSystem.PipingFactor = _pipeFactorCombo.SelectedItem
    End Sub

    ''' <summary>
    ''' Writes the dialog back to the document: the general tab per mode flags, then the other tabs
    ''' in load order, then limit overrides are cleared only if the saved data changed.
    ''' </summary>
    Private Sub SaveData()
        If CurrentDocument Is Nothing Then Exit Sub

        ' Captured before any write, so the final comparison sees only changes made by this save.
        ' If nothing it covers changed, existing limit overrides are kept.
        Dim bfClearingXml As String = GetXmlForClearingLimitOverride(CurrentDocument)

        If _propertyTab.TabPages.Contains(_generalTabPage) Then
            If CurrentDocument.Properties IsNot Nothing Then
                ' Quotation skips only the reference fields.
                Dim beSaveQuotation As Boolean = False
                ' Modes outside the Select leave both flags False, so Properties is not written
                ' for them.
                Dim beSaveDesign As Boolean = False
                Select Case _mode
                    Case PropertyMode.Quotation
                        beSaveQuotation = True
                    Case PropertyMode.Project, PropertyMode.System, PropertyMode.DragDrop, PropertyMode.Design
                        beSaveDesign = True
                End Select

                With CurrentDocument.Properties
                    If beSaveQuotation OrElse beSaveDesign Then
                        .SubjectName = _projectTitleTextBox.Text
                        ' Anything other than a checked 50Hz radio is saved as 60Hz.
                        If _50HzRadioBtn.Checked Then
                            .Cycle = CycleKeys.Hz50
                        Else
                            .Cycle = CycleKeys.Hz60
                        End If

                        .SecondRegion = Me.GetSelectRegion()
                    End If

                    If beSaveDesign Then
                        .ReferenceNo = _refierenceNoTextBox.Text
                        .ReferenceText = _refierenceTextBox.Text
                        .PreparedByText = _preparedTextBox.Text
                        .RevisionText = _revisonTextBox.Text
                    End If
                End With

            End If

            '---- TubingSystem
            If _activeSystem IsNot Nothing Then
                With _activeSystem
                    ' Quotation, System and DragDrop set all three flags and Design sets division
                    ' and name only. Project sets none, so for Project only the floor structure,
                    ' piping factor and R32 blocks below run on the system.
                    Dim beSaveProduct As Boolean = False
                    Dim beSaveDivision As Boolean = False
                    Dim beSaveName As Boolean = False

                    '-----quotation
                    Select Case _mode
                        Case PropertyMode.Quotation
                            beSaveProduct = True
                            beSaveName = True
                            beSaveDivision = True

                            .SystemName = _systemNameTextBox.Text

                        Case PropertyMode.Design
                            beSaveDivision = True
                            beSaveName = True
                            .SystemName = _systemNameTextBox.Text

                        Case PropertyMode.System, PropertyMode.DragDrop
                            beSaveProduct = True
                            beSaveDivision = True
                            beSaveName = True
                            .SystemName = _systemNameTextBox.Text

                    End Select

                    ' Product, custom flag, division-dependent options and renewal settings are
                    ' written only when the product flag is set.
                    If beSaveProduct Then
                        .Product = Me.GetSelectProdct()
                        .IsCustom = Me.IsSelectCustom
                        'Ver3.0----------------------------------------------------------------------------------

                        Dim _div As FixedSystemDivision = Me.GetSystemDivision

                        ' Without a division, only MultiSplit and SingleSplit write refrigerant,
                        ' phase and a ratio of 1. They also clear beSaveDivision, so the diversity
                        ' and equivalent-length block is skipped.
                        If _div Is Nothing Then
                            If .Product = ProductEnum.MultiSplit Then
                                .SelectRefrigerantType = CInt(If(_r410Radio.Checked, RefrigerantTypeKeys.R410A, RefrigerantTypeKeys.R32))
                                .PhazeType = CInt(If(_singlePhaseRadio.Checked, PhaseKeys.SinglePhase, PhaseKeys.TriplePhase))
                                .UnitType = Me.GetCoolColdUnitType
                                .EquivalentLengthRatio = 1

                                beSaveDivision = False 'SystemDiv不要
                            ElseIf .Product = ProductEnum.SingleSplit Then
                                .SelectRefrigerantType = CInt(If(_r410Radio.Checked, RefrigerantTypeKeys.R410A, RefrigerantTypeKeys.R32))
                                .PhazeType = CInt(If(_singlePhaseRadio.Checked, PhaseKeys.SinglePhase, PhaseKeys.TriplePhase))

                                .LcType = LCType.SplitSingle

                                '---- System Option
                                .AntiCorrosion = False 'AntiCorrosion - LC(SingleSplit) 対応不可
                                '----
                                .UnitType = UnitTypeKeys.None
                                .EquivalentLengthRatio = 1

                                beSaveDivision = False 'SystemDiv不要
                            End If

                            If _antiCorrosionCheckBox.Checked Then
                                .AntiCorrosion = True
                            Else
                                .AntiCorrosion = False
                            End If

                        Else
                            .SystemDivision = _div

                            Dim beSavePhase As Boolean = True
                            ' Select Case True takes the first true case, so a custom selection
                            ' wins over IsJPCustomPAC, which wins over isLargePAC. Both PAC cases
                            ' keep the phase radio from being saved; JP custom forces three-phase
                            ' and IsCustom True.
                            Select Case True
                                Case Me.IsSelectCustom
                                    .LC_UseWireless = Me.IsUseWireless
                                    .LC_DifferCombi = Me.IsDifferCombi

                                Case _div.IsJPCustomPAC
                                    .LC_DifferCombi = False
                                    .LC_UseWireless = False
                                    .PhazeType = GlobalModule.PhaseKeys.TriplePhase '3φ
                                    beSavePhase = False
                                    .IsCustom = True
                                Case _div.isLargePAC
                                    .LC_DifferCombi = False
                                    .LC_UseWireless = False
                                    .LcType = LCType.none
                                    .IsCustom = False
                                    beSavePhase = False

                                Case Else
                                    ' In the default case the refrigerant radio is saved only for
                                    ' IMS or RAC systems, checked on _activeSystem after its
                                    ' division was just assigned.
                                    If _activeSystem.IsIMS OrElse _activeSystem.IsRAC Then
                                        .SelectRefrigerantType = CInt(If(_r410Radio.Checked, RefrigerantTypeKeys.R410A, RefrigerantTypeKeys.R32))
                                    End If
                                    .LC_UseWireless = False
                                    .LC_DifferCombi = False
                                    .LcType = GetSelectLCType()
                            End Select
                            If beSavePhase Then
                                .PhazeType = CInt(If(_singlePhaseRadio.Checked, PhaseKeys.SinglePhase, PhaseKeys.TriplePhase))
                            End If

                            ' Records the chosen division in SelectedSystemDivision as well as on
                            ' the system.
                            SelectedSystemDivision = _div

                            If _div.Is3way Then
                                .UseFsUnit = _fsUnitComboBox.SelectedItem
                            End If

                            '---- System Option
                            If IsNew Then '--- 新規作成のときより新しいOSを優先
                                ' For new documents only, SMMS_us and SMMS_Nu force outdoor
                                ' autosize on; in every other case the stored value is left as it
                                ' was.
                                Select Case _div.SystemSubCategoryKey

                                    Case SystemSubCategoryKeys.SMMS_us, SystemSubCategoryKeys.SMMS_Nu
                                        .OutdoorunitAutoSize = True 'AutoSize
                                End Select
                            End If

                            .UnitType = Me.GetCoolColdUnitType
                            If _antiCorrosionCheckBox.Checked Then
                                .AntiCorrosion = True
                            Else
                                .AntiCorrosion = False
                            End If
                            '----

                            .AutosizeOptionKey = AutoSizeOptionKey.None

                            .SelectHiAmbient = Me.IsHighAmbient

                            '<<<<<<<<W018>>>>>>>>>
                            If GlobalModule.IsRefrigerantSavingRegion _
                          AndAlso _refrigerantSavingDiv.Contains(_div.SystemCategoryKey) Then
                                ' Applies only in refrigerant-saving regions whose category is in
                                ' _refrigerantSavingDiv. SHRM_e copies _refrigerantSaveForSHRMe
                                ' and other categories store False; outside that condition the
                                ' property is left unchanged.
                                Select Case _div.SystemCategoryKey
                                    Case SystemTypeKeys.SHRM_e
                                        If _refrigerantSaveForSHRMe Then
                                            .RefrigerantSaveForSHRMe = True
                                        Else
                                            .RefrigerantSaveForSHRMe = False
                                        End If
                                    Case Else
                                        .RefrigerantSaveForSHRMe = False
                                End Select
                            End If
                            '<<<<<<<<W018>>>>>>>>>
                            If Me.PipeSizeDownVisible_Utype() Then
                                If _pipeSizeDownVisible Then
                                    .PipeSizedownSMMSu = _pipeSizeDownCheckBox.Checked
                                Else
                                    .PipeSizedownSMMSu = False
                                End If

                            Else
                                If _pipeSizeDownVisible AndAlso _pipeSizeDownCheckBox.Checked Then
                                    .PipeSizeDownSMMSeSTD = True
                                Else
                                    .PipeSizeDownSMMSeSTD = False
                                End If

                                .PipeSizedownSMMSu = False
                            End If

                            'pipeSize down SHRMu
                            If _div.IsSHRM_u Then
                                .PipeSizeDown_SHRM_u = _pipeSizeDownCheckBox.Checked
                                .PipeSizeDownSMMSeSTD = False
                                .PipeSizedownSMMSu = False
                            Else
                                .PipeSizeDown_SHRM_u = False
                            End If

                            ' The R32JP flag is decided separately from the flags above and needs
                            ' the check box to be visible.
                            If GlobalModule.AllowPipeSizeDown_R32JP(_div) Then '2020/08/04 R32JPロジック追加
                                If _pipeSizeDownVisible Then
                                    .PipeSizeDownR32JP = _pipeSizeDownCheckBox.Checked
                                Else
                                    .PipeSizeDownR32JP = False
                                End If
                            Else
                                .PipeSizeDownR32JP = False
                            End If
                        End If

                        ' For SMSu renewal systems, renewal mode is the inverse of the size-down
                        ' flag just saved. For example, PipeSizedownSMMSu True gives RenewalMode
                        ' False. Other systems take the check box. This runs even when no division
                        ' was chosen.
                        If .IsSMSu_Renewal Then
                            .RenewalMode = Not .PipeSizedownSMMSu
                        Else
                            .RenewalMode = _renewalModeCheckBox.Checked
                        End If

                        ' Reset first, so systems without JP mini renewal always save none.
                        .JPMini_RenewalType = JPMini_RenewalType.none 'ini
                        ' JP mini renewal overrides RenewalMode. Only the R410A option sets it
                        ' back to True, the first ticked box of 2, 3 and 4 wins, and none ticked
                        ' means NewPipe.
                        If Me.MiniRenewal_JP Then
                            .RenewalMode = False
                            Select Case True
                                Case _renewalModeCheckBox_2.Checked
                                    .JPMini_RenewalType = JPMini_RenewalType.R410A
                                    .RenewalMode = True
                                Case _renewalModeCheckBox_3.Checked
                                    .JPMini_RenewalType = JPMini_RenewalType.OtherRef
                                Case _renewalModeCheckBox_4.Checked
                                    .JPMini_RenewalType = JPMini_RenewalType.Custom
                                Case Else
                                    .JPMini_RenewalType = JPMini_RenewalType.NewPipe
                            End Select
                        End If
                    End If

                    '-----designer
                    If beSaveDivision Then
                        ' _opLoad_forMe stores the spinner as OperationalLoad and zeroes the
                        ' maximum diversity and its flag. Otherwise the spinner becomes
                        ' MaximumBuildingDiversity and OperationalLoad resets to 100.
                        If _opLoad_forMe Then
                            .OperationalLoad = TextTools.GetNumValue(_builDiversityUpDown, False)
                            .MaximumBuildingDiversity = 0.0
                            .IsUseMaximumBuildingDiversity = False
                        Else
                            .MaximumBuildingDiversity = TextTools.GetNumValue(_builDiversityUpDown, False)
                            .IsUseMaximumBuildingDiversity = _isUseMaxBuildingDivercityCheckBox.Checked
                            .OperationalLoad = 100
                        End If

                        ' No selection stores none; otherwise the Integer item is converted back
                        ' to the series key.
                        .PMVKitSeries = If(_pmvKitComboBox.SelectedItem Is Nothing, PmvSeriesKey.none, CInt(_pmvKitComboBox.SelectedItem))

                        ' Must run before the ratio is overwritten below. Only tubes still at the
                        ' old system ratio follow the change. With an old ratio of 1.0 and a new
                        ' one of 1.2, a tube at 1.0 becomes 1.2 and a tube at 1.5 keeps 1.5.
                        If .EquivalentLengthRatio <> TextTools.GetNumValue(_equivalentRatioUpDown, False) Then
                            For Each tube In _activeSystem.OuConnectTubes
                                If tube.EquivalentCoef = .EquivalentLengthRatio Then
                                    tube.EquivalentCoef = TextTools.GetNumValue(_equivalentRatioUpDown, False)
                                End If
                            Next
                            For Each tube In _activeSystem.Tubes
                                If tube.EquivalentCoef = .EquivalentLengthRatio Then
                                    tube.EquivalentCoef = TextTools.GetNumValue(_equivalentRatioUpDown, False)
                                End If
                            Next
                        End If
                        .EquivalentLengthRatio = TextTools.GetNumValue(_equivalentRatioUpDown, False)
                        .IndoorunitAutoSize = _iuAutoSizeCheckBox.Checked
                        .LoadSharing = _loadSharingCheckBox.Checked
                    End If

                    '高温吸込地域
                    If GlobalModule.SelectableDxRegion Then
                        '選択可能地域
                        If beSaveName Then
                            ' An empty DX combo stores TCEU. This is written only when beSaveName
                            ' is set.
                            If _dxSelectCombo.Items.Count >= 1 Then
                                .DxIfType = _dxSelectCombo.SelectedItem
                            Else
                                .DxIfType = DxIFType.TCEU
                            End If
                        End If

                    End If
                    ' VRF systems take Single or Building from the radios, and neither checked
                    ' leaves the value unchanged. Every non-VRF system is stored as Single.
                    If .IsVRF Then
                        If _singleDrawing.Checked Then
                            .FloorStructure = FloorStructureKey.Single
                        ElseIf _separateDrawing.Checked Then
                            .FloorStructure = FloorStructureKey.Building
                        End If
                    Else
                        .FloorStructure = FloorStructureKey.[Single]
                    End If

                    ' Called only inside the general-tab and active-system blocks, whereas
                    ' LoadData calls Load_PipingFactor unconditionally.
                    Me.Save_PipingFactor()

                    ' Leak detector, battery kit and EN378 are saved for R32 VRF only, and EN378
                    ' forces the toxicity flag True. Other systems clear both EN378 flags and keep
                    ' their stored leak detector and battery kit values.
                    If .isR32VRF Then
                        .DefaultSet_LeakDetector = _leakDetectorCheck.Checked
                        .DefaultSet_BattryKit = _batteryKitCheck.Checked
                        .LegislCompEN378 = _legEN378Check.Checked
                        If .LegislCompEN378 Then
                            .LegislCompEN378_Tox = True
                        Else
                            .LegislCompEN378_Tox = _legEN378ToxCheck.Checked
                        End If
                    Else
                        .LegislCompEN378 = False
                        .LegislCompEN378_Tox = False
                    End If
                End With
            End If
        End If

        ' Other tabs are saved in every mode, in the same order as they are loaded; floors and
        ' rooms are called with False.
        Me.SaveClient()
        Me.SaveAdvanced()
        Me.saveFloors(False)
        Me.SaveRooms(False)
        Me.SaveTemperature()
        Me.SaveUnits()

        Me.SaveComments()
        Me.SaveSystemNotes()
        Me.SaveSystemCheck()
        Me.SaveDetectFunction()

        ' Overrides are cleared only when the serialised data differs from the snapshot taken at
        ' the start of SaveData.
        If bfClearingXml <> GetXmlForClearingLimitOverride(CurrentDocument) Then
            CurrentDocument.ClearLimitOverride(Nothing, True)
        End If
    End Sub

    ''' <summary>
    ''' Copies stored client and site fields into the client tab only when that tab exists.
    ''' CurrentDocument.Properties must be non-Nothing here, because it is read without a check.
    ''' </summary>
    Private Sub LoadClient()
        If _propertyTab.TabPages.Contains(_clientTabPage) Then
            With CurrentDocument.Properties
                _clientNameTextBox.Text = .CustomerName
                _clientAddress1TextBox.Text = .ClientAddress1
                _clientAddress2TextBox.Text = .ClientAddress2
                _clientAddress3TextBox.Text = .ClientAddress3
                _clientTownCityTextBox.Text = .ClientTownCity
                _clientCountyTextBox.Text = .ClientCounty
                _clientPostcodeTextBox.Text = .ClientPostCode
                _clientContactTextBox.Text = .ClientContact
                _clientTelNoTextBox.Text = .ClientTelNumber
                _clientEmailTextBox.Text = .ClientEmail

                ' The site fields mirror the client fields one to one, in the same order.
                _siteNameTextBox.Text = .SiteName
                _siteAddress1TextBox.Text = .SiteAddress1
                _siteAddress2TextBox.Text = .SiteAddress2
                _siteAddress3TextBox.Text = .SiteAddress3
                _siteTownCityTextBox.Text = .SiteTownCity
                _siteCountyTextBox.Text = .SiteCounty
                _sitePostcodeTextBox.Text = .SitePostCode
                _siteContactTextBox.Text = .SiteContact
                _siteTelNoTextBox.Text = .SiteTelNumber
                _siteEmailTextBox.Text = .SiteEmail
            End With
        End If
    End Sub

End Class
