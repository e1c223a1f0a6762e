' Builds and fills the property dialog. The constructor creates the controls, drops one tab, docks
' the panels, caps the altitude correction inputs at 1 and hands the mode, document, tubing system
' and optional preset pairs to DoModal. InitializeDialog trims the tab set and shows or hides
' groups according to _mode and simple mode. It also fills the DX, FS-unit, product, PMV and
' piping-factor combo boxes, wires numeric handlers, calls LoadData and, for a new document,
' applies AppConfig defaults or the preset pairs. The Format handlers turn enum items into
' captions, and fsCombo_Format relies on the _addMltSeries list that FSUnitCombo_Refresh leaves
' behind.
Imports System.Math
Imports Belnedex.Logging
Imports Belnedex.Windows.Forms
Imports MultiLanguageUtility
Imports Belnedex.Win.DrawingDoc
Imports VALVIRIO.Win.AHU.Windows.Forms

Partial Public Class FileProperty
    Inherits DialogBaseBase

    Dim _loadFan As Boolean = False

#Region "CTOR"
    ''' <summary>
    ''' The preset list is stored exactly as passed, so a missing argument leaves _properties as
    ''' Nothing rather than the empty list from its field initializer. InitializeDialog uses that
    ''' Nothing to choose AppConfig defaults over presets.
    ''' </summary>
    Public Sub New(ByVal root As IDialogArgs, ByVal mode As PropertyMode, ByVal document As Document, Optional ByVal ts As TubingSystem = Nothing,
                   Optional ByVal properties As List(Of KeyValuePair(Of String, Object)) = Nothing)
        MyBase.New(root)

        _properties = properties

        ' Both loading flags are raised before InitializeComponent, so any handler that reads them
        ' while the designer code sets control values sees a load in progress; nothing in this
        ' file lowers them again.
        _dataLoading = True
        _systemLoading = True


        InitializeComponent()

        initializeWindow(_partsTab)

        '室外機内蔵タブページの削除
        _propertyTab.TabPages.RemoveAt(10)

        ' The parts tab is emptied and the panels are set to fill their hosts. Every tab index
        ' used later in InitializeDialog counts the pages left after the removal above.
        _partsTab.Controls.Clear()
        _sys_GasPanel.Dock = DockStyle.Fill
        _sys_ACPanel.Dock = DockStyle.Fill
        _sys_TypeTitlePanel.Dock = DockStyle.Fill
        _sys_TypePanel.Dock = DockStyle.Fill
        _sys_SysTypeChkPanel.Dock = DockStyle.Fill
        _lcTypeGroupBox.Dock = DockStyle.Top

        _sys_DxFSPanel.Dock = DockStyle.Fill

        '用途 '大空間ビル用'
        _kWSupport = kWSelectSupport()

        '高度補正係数 最大 = 100%　20140114
        _altitubeCoolingIuUpDown.Maximum = 1
        _altitubeCoolingOuUpDown.Maximum = 1
        _altitubeSensibleIuUpDown.Maximum = 1
        _altitubeSensibleOuUpDown.Maximum = 1

        ' Key events are hooked on the form itself before DoModal runs the mode-specific setup.
        SetKeyEvent(Me)

        '起動時のモード（単なるコピペ）
        DoModal(mode, document, ts, properties)

    End Sub
#End Region

#Region "初期化処理"
    ''' <summary>
    ''' Shapes the dialog for _mode. It fills the combo boxes, removes tabs, hides groups, records
    ''' which name fields stay editable, wires numeric handlers and loads the data, then for a new
    ''' document applies defaults or presets. _projectNameInput and _systemNameInput are reset to
    ''' True on each call before being narrowed.
    ''' </summary>
    Private Sub InitializeDialog()
        With CurrentDocument.AppConfig
            _firstRegionTextBox.Text = .FirstRegiron.ToString
        End With

        'DXユニット種類のItem追加
        If SelectableDxRegion() Then

            ' Filled only when SelectableDxRegion allows. The three DX interface types go in this
            ' fixed order, so index 1 selects TCC; captions come from _dxcomboFormat in the North
            ' America build and from default formatting elsewhere.
            _dxSelectCombo.Items.Clear()
            _dxSelectCombo.Items.Add(DxIFType.TCEU) 'TCB-IFLM16UP-UL
            _dxSelectCombo.Items.Add(DxIFType.TCC)  'TCB-IFDA1GU / TCB-IFDD1GU　'表示用テキストは string table
            _dxSelectCombo.Items.Add(DxIFType.TCTC) 'TCB-IFDMR01UP-UL

            _dxSelectCombo.SelectedIndex = 1
        End If

        'fsコンボボックスの初期化
        FSUnitCombo_Refresh()


        ''弊社R22対応 All-In-One対応
        _productComboBox.Items.Clear()

        ' System, DragDrop and Quotation offer either the custom product list or the standard one.
        ' Design and every other mode offer VRF alone, and the Design and Quotation setups below
        ' also disable the box.
        Select Case _mode
            Case PropertyMode.System, PropertyMode.DragDrop
                If IsSelectCustom() Then
                    AddProductCustomCBX() 'beta-6次回地域追加
                Else
                    AddProductComboBox()
                End If

            Case PropertyMode.Design
                _productComboBox.Items.Add(ProductEnum.VRF)

            Case PropertyMode.Quotation 'バックログ52 Beta 2.1 見積書作成 ※見積書にも商品を追加（例）pipeSILKYはVRFしか選択できない
                If IsSelectCustom() Then

                    AddProductCustomCBX() 'beta-6次回地域追加
                Else
                    AddProductComboBox()
                End If

            Case Else
                _productComboBox.Items.Add(ProductEnum.VRF)
        End Select

        ' Index 0 needs at least one entry; in the custom list that entry is VRF, which
        ' AddProductCustomCBX adds first.
        _productComboBox.SelectedIndex = 0

        ' When the second region has no entry in the table, _regionModel_PMVLess keeps its earlier
        ' value, which starts as False.
        If FixedDatas.Region_ModelEnums.ContainsKey(CurrentDocument.Properties.SecondRegion) Then
            _regionModel_PMVLess = FixedDatas.Region_ModelEnums(CurrentDocument.Properties.SecondRegion).PMVLess
        End If

        ' The PMV label and combo are shown only when the region is not PMV-less and
        ' PMVCombo_Refresh reports a usable selection. A PMV-less region hides both without
        ' rebuilding the list.
        Dim pmvCombo_Enabled As Boolean = False

        If _regionModel_PMVLess = False Then
            pmvCombo_Enabled = PMVCombo_Refresh()
        End If

        _pmvLabel.Visible = pmvCombo_Enabled
        _pmvKitComboBox.Visible = pmvCombo_Enabled


        ' isAdjustDefSize marks the cases that later focus the project title and select its text.
        Dim isAdjustDefSize As Boolean = False

        _projectNameInput = True
        _systemNameInput = True
        Dim tabpages As TabControl.TabPageCollection = _propertyTab.TabPages

        ' Within each case, tabs are removed by index from highest to lowest, so one removal by
        ' position cannot shift a lower index that is still to be removed.
        Select Case _mode
            Case PropertyMode.Quotation

                SafelyRemoveTab(tabpages, 9) 'パイピングファクタ
                SafelyRemoveTab(tabpages, 8) 'ダクト
                SafelyRemoveTab(tabpages, 6) '空間タブ
                SafelyRemoveTab(tabpages, 5) '設計条件タブ消し
                SafelyRemoveTab(tabpages, 4) 'システム概要
                SafelyRemoveTab(tabpages, 3) '冷凍サイクル構成
                SafelyRemoveTab(tabpages, 2) '部品割り振り
                SafelyRemoveTab(tabpages, 1) '概要


                _systemDetailGroupBox.Text = getString("DO001O0031")
                ' With more than one non-fixed tubing system, the project-wide details are locked;
                ' with zero or one, the title gets focus later. DragDrop below tests for exactly
                ' one, so a count of 0 locks the group there but not here.
                If CurrentDocument.TubingSystems.WithoutFixedCount > 1 Then
                    _projectDetalGroupBox.Enabled = False

                Else
                    isAdjustDefSize = True

                End If

                _projectDetalGroupBox.Show()
                _projectOptionGroupBox.Hide()
                _systemDetailGroupBox.Show()
                _systemOptionGroupBox.Hide()

                roomTabInitialize()

                _productComboBox.Enabled = False

                ' The visibility is read back after Hide, so _pipeSizeDownVisible records False.
                _pipeSizeDownCheckBox.Hide() '20160217
                _pipeSizeDownVisible = _pipeSizeDownCheckBox.Visible


            ' Design keeps the design-condition tab. It hides the system type, cooling-only, FS,
            ' anti-corrosion and pipe-size-down controls and copies each hidden state into its
            ' field.
            Case PropertyMode.Design
                SafelyRemoveTab(tabpages, 9) 'パイピングファクタ

                SafelyRemoveTab(tabpages, 8) 'ダクト
                SafelyRemoveTab(tabpages, 6) '空間タブ
                SafelyRemoveTab(tabpages, 4) 'システム概要
                SafelyRemoveTab(tabpages, 3) '冷凍サイクル構成

                _productComboBox.Enabled = False
                _typeLabel.Visible = False
                _typeComboBox.Visible = False

                _coolOnlyCheckBox.Visible = False
                _coolOnlyVisible = False '20150319

                _fsPanel.Hide()
                _antiCorrosionCheckBox.Visible = False
                _antiCorrosionVisible = _antiCorrosionCheckBox.Visible

                _pipeSizeDownCheckBox.Hide() '20160217
                _pipeSizeDownVisible = _pipeSizeDownCheckBox.Visible

                _projectDetalGroupBox.Show()
                _projectOptionGroupBox.Show()
                _systemDetailGroupBox.Show()
                _systemOptionGroupBox.Show()

                isAdjustDefSize = True


            Case PropertyMode.DragDrop
                ' The tab set depends on the caption already on the form. A match with that
                ' string-table caption removes indices 9, 7, 6, 2 and 1; any other caption removes
                ' only the duct and space tabs.
                If Text = getString("D0001F0318") Then
                    SafelyRemoveTab(tabpages, 9) 'パイピングファクタ
                    SafelyRemoveTab(tabpages, 7) '条件タブ 20140716
                    SafelyRemoveTab(tabpages, 6) '空間タブ
                    SafelyRemoveTab(tabpages, 2) '部品割り振り
                    SafelyRemoveTab(tabpages, 1) '概要
                Else
                    SafelyRemoveTab(tabpages, 8) 'ダクト
                    SafelyRemoveTab(tabpages, 6) '空間タブ
                End If

                _projectDetalGroupBox.Show()
                _projectOptionGroupBox.Show()
                _systemDetailGroupBox.Show()
                _systemOptionGroupBox.Show()

                floorInitialize()
                roomTabInitialize()

                If CurrentDocument.TubingSystems.WithoutFixedCount = 1 Then
                    isAdjustDefSize = True
                Else
                    _projectDetalGroupBox.Enabled = False
                End If


            ' Project mode hides the system detail group and clears _systemNameInput.
            Case PropertyMode.Project
                Text = getString("D0001F0030")

                SafelyRemoveTab(tabpages, 8) 'ダクト
                SafelyRemoveTab(tabpages, 5) '設計条件
                SafelyRemoveTab(tabpages, 4) 'システム概要
                SafelyRemoveTab(tabpages, 3) '冷凍サイクル構成

                _projectDetalGroupBox.Show()
                _projectOptionGroupBox.Show()
                _systemDetailGroupBox.Hide()

                _systemNameInput = False

            ' System mode copies the active system's name into the text box and clears
            ' _projectNameInput.
            Case PropertyMode.System
                Text = getString("D0001F0045")

                SafelyRemoveTab(tabpages, 9) 'パイピングファクタ
                SafelyRemoveTab(tabpages, 7) '条件タブ 20140716
                SafelyRemoveTab(tabpages, 6) '空間タブ
                SafelyRemoveTab(tabpages, 2) '部品割り振り
                SafelyRemoveTab(tabpages, 1) '概要

                _systemNameTextBox.Text = _activeSystem.Text

                _projectDetalGroupBox.Hide()
                _systemDetailGroupBox.Show()
                _systemOptionGroupBox.Show()
                _projectNameInput = False

                floorInitialize()
                roomTabInitialize()



            Case PropertyMode.Room
                Text = getString("DO001O0032")

                ' The grids are set up first: the callers select the room tab, and Mono raises
                ' SelectedIndexChanged (which loads that tab) when a tab before it is removed.
                floorInitialize()
                roomTabInitialize()

                SafelyRemoveTab(tabpages, 9) 'パイピングファクタ
                SafelyRemoveTab(tabpages, 8) 'ダクト
                SafelyRemoveTab(tabpages, 7) '条件タブ 20140717
                SafelyRemoveTab(tabpages, 6) '空間タブ
                SafelyRemoveTab(tabpages, 5) '設計条件
                SafelyRemoveTab(tabpages, 2) '部品割り振り
                SafelyRemoveTab(tabpages, 1) '概要
                SafelyRemoveTab(tabpages, 0) 'システム（室内機、ベースユニット）

            ' Of the first ten pages, DesignCondition keeps only the one at index 5, the
            ' design-condition tab.
            Case PropertyMode.DesignCondition
                Text = getString("DO001O0033")

                SafelyRemoveTab(tabpages, 9) 'パイピングファクタ
                SafelyRemoveTab(tabpages, 8) 'ダクト
                SafelyRemoveTab(tabpages, 7) '条件タブ 20140717
                SafelyRemoveTab(tabpages, 6) '空間タブ
                SafelyRemoveTab(tabpages, 4) 'システム概要
                SafelyRemoveTab(tabpages, 3) '冷凍サイクル構成
                SafelyRemoveTab(tabpages, 2) '部品割り振り
                SafelyRemoveTab(tabpages, 1) '概要
                SafelyRemoveTab(tabpages, 0) 'システム（室内機、ベースユニット）


        End Select


        ' Simple mode removes pages by reference. The Contains checks are needed because the mode
        ' case may already have removed some of these pages.
        If RootConstants.IsSimpleMode Then
            If _propertyTab.TabPages.Contains(_advancedTabPage) Then _propertyTab.TabPages.Remove(_advancedTabPage)
            If _propertyTab.TabPages.Contains(_floorTabPage) Then _propertyTab.TabPages.Remove(_floorTabPage)
            If _propertyTab.TabPages.Contains(_roomTabPage) Then _propertyTab.TabPages.Remove(_roomTabPage)
            If _propertyTab.TabPages.Contains(_systemCheckTabPage) Then _propertyTab.TabPages.Remove(_systemCheckTabPage)
            If _propertyTab.TabPages.Contains(_conditionTabPage) Then _propertyTab.TabPages.Remove(_conditionTabPage)
        End If

        setLayoutGroupBoxEnabled()

        ' Only NumericUpDown controls directly inside the fan speed group are visited. Each shows
        ' three decimals and gets both the fan coefficient handler and the common Leave handler.
        For Each c As Control In _fanSpeedGroupBox.Controls

            If TypeOf c Is NumericUpDown Then
                With CType(c, NumericUpDown)

                    .DecimalPlaces = 3

                    AddHandler .ValueChanged, AddressOf Fancoef_ValueChanged

                    AddHandler .Leave, AddressOf NumericUD_Leave

                End With
            End If
        Next

#Region "入力変化したら前回計算結果を破棄"
        ' Only direct NumericUpDown children of these five groups get the Leave handler, which the
        ' region title ties to discarding the previous calculation result.
        Dim group1 As New List(Of Control)()
        group1.Add(_systemOptionGroupBox)
        group1.Add(_altitubeGroupBox)
        group1.Add(InternalTempBox)
        group1.Add(_outdoorBox)
        group1.Add(_freshAirBox)

        For Each c In group1
            For Each child As Object In c.Controls
                If TypeOf child Is NumericUpDown Then
                    AddHandler CType(child, NumericUpDown).Leave, AddressOf NumericUD_Leave
                End If
            Next
        Next
#End Region

        ' A name input stays enabled only when the general tab survives and its group box is
        ' enabled; removing the tab turns off both.
        If Not _propertyTab.TabPages.Contains(_generalTabPage) Then

            _projectNameInput = False
            _systemNameInput = False
        Else
            If _projectDetalGroupBox.Enabled = False Then
                _projectNameInput = False
            End If
            If _systemDetailGroupBox.Enabled = False Then
                _systemNameInput = False
            End If
        End If

        _fanSpeedGroupBox.Enabled = True

        ' Only a Middle East build recomputes _isSafetyVisible, and it needs both S mode and Pro
        ' mode. Elsewhere the field keeps its current value.
        If GetBuildRegionKey() = FirstRegionKeys.MiddleEast Then
            _isSafetyVisible = RootConstants.IsSMode AndAlso RootConstants.IsProMode
        End If
        _safetyGroupBox.Visible = _isSafetyVisible

        IsOutputCorrectionValueCheckBox.Visible = False

#Region "kW選択"
        ' With kW support, the piping factor combo lists HP, CoolKW and MoreThin in that order,
        ' captioned by _pipeCombFormat. Without it, the whole piping factor tab is removed.
        If _kWSupport Then
            _pipeFactorCombo.Show()
            _pipeFactorCombo.Items.Clear()
            _pipeFactorCombo.Items.Add(PipingFactors.HP)
            _pipeFactorCombo.Items.Add(PipingFactors.CoolKW)
            _pipeFactorCombo.Items.Add(PipingFactors.MoreThin)
        Else
            If _propertyTab.TabPages.Contains(_pipeFactTabPage) Then _propertyTab.TabPages.Remove(_pipeFactTabPage)

        End If

#End Region

        ' Under _opLoad_forMe the dummy up-down is swapped for the real one, limited to 65 through
        ' 100, and the label moves down 5 pixels.
        If _opLoad_forMe Then
            _isUseMaxBuildingDivercityCheckBox.Hide()
            _dummyBuilDiversityUpDown.Hide()

            _buillDiverstyLabel.Text = getString("D0081F0069")
            _buillDiverstyLabel.Top += 5 '30128
            _builDiversityUpDown.Show()
            _builDiversityUpDown.Minimum = 65
            _builDiversityUpDown.Maximum = 100
            _percentLabel1.Enabled = True

        End If

#Region "dataload"

        ' LoadData runs after the controls are configured and the handlers are wired. The
        ' new-document defaults below are applied after it, so they win over anything it set on
        ' the same controls.
        LoadData()

#End Region

        CorrIUCapaCheckVisibled_TME()


        ' Focusing and selecting the whole title lets typing replace it at once.
        If isAdjustDefSize Then
            _projectTitleTextBox.Focus()
            '新規作成用:選択する
            _projectTitleTextBox.SelectAll()

        End If

        ' A new document takes AppConfig defaults when no presets were passed. Otherwise, each
        ' preset value is pushed into the control whose name matches its key.
        If IsNew Then

            If _properties Is Nothing Then

                With CurrentDocument.AppConfig

                    _productComboBox.SelectedItem = .DefaultProDuct

                    Dim prod As ProductEnum = GetSelectProdct()

                    ' Refrigerant and phase radios are preset only for LC and SingleSplit
                    ' products. A config value outside the listed keys leaves the radios
                    ' unchanged.
                    If prod = ProductEnum.LC OrElse prod = ProductEnum.SingleSplit Then

                        Select Case .Refrigerant
                            Case RefrigerantTypeKeys.R410A
                                _r410Radio.Checked = True

                            Case RefrigerantTypeKeys.R32
                                _r32Radio.Checked = True

                        End Select
                        Select Case .AcPowerPhase
                            Case PhaseKeys.TriplePhase
                                _threePhaseRadio.Checked = True

                            Case PhaseKeys.SinglePhase
                                _singlePhaseRadio.Checked = True

                        End Select

                        '以下modeTypeが0の場合で実行
                        If _typeComboBox.Items.Count = 0 Then
                            ' When the type list is still empty, the phase handler is called
                            ' directly with the single-phase radio as sender, whichever radio is
                            ' checked.
                            AcPhase_Select(_singlePhaseRadio, EventArgs.Empty)
                        End If


                        TextTools.SetNumValue(_equivalentRatioUpDown, 1)


                    End If

                    'デフォルト:複数の場合がある

                    If .DrawingMode = FloorStructureKey.Single Then
                        _singleDrawing.Checked = True

                    Else
                        ' A non-single drawing mode still falls back to single drawing in Design
                        ' mode or simple mode.
                        If _mode = PropertyMode.Design OrElse RootConstants.IsSimpleMode Then
                            _singleDrawing.Checked = True

                        Else
                            _separateDrawing.Checked = True
                        End If
                    End If

                    ' A matching default system is selected, and Exit Sub then leaves
                    ' InitializeDialog at once. The fallback below runs only when no item key
                    ' equals DefaultSystem.
                    For Each item As FixedSystemDivision In _typeComboBox.Items
                        If item.Key = CInt(.DefaultSystem) Then
                            _typeComboBox.SelectedItem = item

                            Exit Sub
                        End If
                    Next

                    ' Without a match the first type is chosen; an empty list leaves nothing
                    ' selected.
                    If _typeComboBox.SelectedItem Is Nothing Then
                        If _typeComboBox.Items.Count > 0 Then
                            _typeComboBox.SelectedItem = _typeComboBox.Items(0)
                        End If
                    End If
                End With

            Else

                ' Keys are control names searched through all nested children. The first control
                ' found is used, and names with no match are skipped.
                For Each kv In _properties

                    Dim ctrls() As Control = Controls.Find(kv.Key, True)
                    If ctrls.Count > 0 Then
                        Dim ctrl As Control = ctrls(0)

                        Select Case True
                            Case TypeOf ctrl Is CheckBox
                                With CType(ctrl, CheckBox)
                                    ' For the load-sharing check box with a True value,
                                    ' _dataLoading is forced on while Checked changes, so its
                                    ' handlers see a load. The previous flag is restored
                                    ' afterwards in every case.
                                    Dim flag As Boolean = _dataLoading
                                    If .Equals(_loadSharingCheckBox) Then
                                        If kv.Value = True Then
                                            _dataLoading = True
                                        End If
                                    End If

                                    .Checked = kv.Value
                                    _dataLoading = flag
                                End With
                            Case TypeOf ctrl Is RadioButton
                                CType(ctrl, RadioButton).Checked = kv.Value
                            ' The combo first gets the value as text; when an exact item match
                            ' exists, that index is selected as well. DirectCast requires the
                            ' value to be a String.
                            Case TypeOf ctrl Is ComboBox
                                CType(ctrl, ComboBox).Text = kv.Value
                                With CType(ctrl, ComboBox)
                                    Dim key As String = DirectCast(kv.Value, String)
                                    Dim i As Integer = .FindStringExact(key)
                                    If i > -1 Then
                                        .SelectedIndex = i
                                    End If
                                End With
                        End Select

                    End If

                Next

            End If

        End If

    End Sub

    ''' <summary>
    ''' In the North America build, DX types are shown with fixed model captions; other builds keep
    ''' the default formatting.
    ''' </summary>
    Private Sub _dxcomboFormat(ByVal sender As Object, ByVal e As ListControlConvertEventArgs) Handles _dxSelectCombo.Format

        If GetBuildRegionKey() = FirstRegionKeys.NorthAmerica Then

            Dim str As String = ""
            Dim t As DxIFType = CType(e.ListItem, DxIFType)
            If t = DxIFType.TCTC Then
                str = "TCB-IFDMR01UP-UL(U Series)"
            ElseIf t = DxIFType.TCEU Then
                str = "TCB-IFLM16UP-UL"
            Else
                ' Every other type, TCC among them, gets this caption.
                str = "TCB-IFDA1GU / TCB-IFDD1GU"
            End If
            e.Value = str

        End If
    End Sub

    ''' <summary>
    ''' Maps each of the three piping factors to its string-table caption; any other value keeps
    ''' default formatting.
    ''' </summary>
    Private Sub _pipeCombFormat(ByVal sender As Object, ByVal e As ListControlConvertEventArgs) Handles _pipeFactorCombo.Format

        Dim f As PipingFactors = CType(e.ListItem, PipingFactors)

        Select Case f
            Case PipingFactors.CoolKW
                e.Value = getString("D0081F0060")
            Case PipingFactors.HP
                e.Value = getString("D0005F0019")
            Case PipingFactors.MoreThin
                e.Value = getString("D0081F0061")
        End Select


    End Sub

    ''' <summary>
    ''' Rebuilds the FS unit list for the current system division and tries to keep the previous
    ''' selection. Visible flow selectors whose division list is empty or contains the division mark
    ''' their series as present, and UnusedFSSeries then drops the series the division excludes.
    ''' Multiport entries come first and single-port ones after; the multiport subset is kept in
    ''' _addMltSeries for fsCombo_Format.
    ''' </summary>
    Private Sub FSUnitCombo_Refresh()
        Dim curFs As Object = _fsUnitComboBox.SelectedItem
        _fsUnitComboBox.Items.Clear()

        Dim existMultiUvSeries As Boolean = False
        Dim existMultiUsSeries As Boolean = False
        Dim existMultiSeries As Boolean = False
        Dim exist3Series As Boolean = False
        Dim exist4Series As Boolean = False
        Dim existDItem As Boolean = False
        Dim existUV3Series As Boolean = False
        Dim system As FixedSystemDivision = GetSystemDivision()

        ' With no system division, the list stays empty and _addMltSeries keeps its previous
        ' contents.
        If system IsNot Nothing Then

            For Each selector As FixedFlowSelector In FixedDatas.FlowSelectors
                If selector.HideFlag Then Continue For
                If selector.DivisionKeys.Count = 0 OrElse selector.DivisionKeys.Contains(system.Key) Then
                    ' Multiport selectors map series 5 to UV, 1 to U and any other series to the
                    ' plain multiport entry. Single-port selectors map series 3, 4, 1 and 5 and
                    ' ignore all others.
                    If selector.IsMulti Then

                        If selector.SeriesKey = 5 Then
                            existMultiUvSeries = True
                        ElseIf selector.SeriesKey = 1 Then
                            existMultiUsSeries = True
                        Else
                            existMultiSeries = True
                        End If

                    Else
                        If selector.SeriesKey = 3 Then exist3Series = True
                        If selector.SeriesKey = 4 Then exist4Series = True
                        If selector.SeriesKey = 1 Then existDItem = True
                        If selector.SeriesKey = 5 Then existUV3Series = True
                    End If
                End If
            Next

            ' The multiport UV entry is also dropped when the single-port UV series is unused, and
            ' the multiport U entry when the single-port U series is unused.
            If existMultiUvSeries AndAlso _
            (system.UnusedFSSeries(UseFsUnits.Multiport) _
            OrElse system.UnusedFSSeries(UseFsUnits.Singleport_UVseries)) Then existMultiUvSeries = False

            If existMultiUsSeries AndAlso _
            (system.UnusedFSSeries(UseFsUnits.Multiport) _
            OrElse system.UnusedFSSeries(UseFsUnits.Singleport_Useries)) Then existMultiUsSeries = False

            If existMultiSeries AndAlso system.UnusedFSSeries(UseFsUnits.Multiport) Then existMultiSeries = False
            If exist3Series AndAlso system.UnusedFSSeries(UseFsUnits.Singleport_3series) Then exist3Series = False
            If exist4Series AndAlso system.UnusedFSSeries(UseFsUnits.Singleport_4series) Then exist4Series = False

            If existDItem AndAlso system.UnusedFSSeries(UseFsUnits.Singleport_Useries) Then existDItem = False
            If existUV3Series AndAlso system.UnusedFSSeries(UseFsUnits.Singleport_UVseries) Then existUV3Series = False

            ' Example: a division with a multiport series 5 selector and a single-port series 3
            ' selector, where Singleport_UVseries is unused, ends with an empty _addMltSeries and
            ' only Singleport_3series listed.
            _addMltSeries = New List(Of Object)

            If existMultiUvSeries Then _addMltSeries.Add(UseFsUnits.Multiport_UVseries)
            If existMultiUsSeries Then _addMltSeries.Add(UseFsUnits.Multiport_Useries)
            If existMultiSeries Then _addMltSeries.Add(UseFsUnits.Multiport)

            _fsUnitComboBox.Items.AddRange(_addMltSeries.ToArray)

            If exist3Series Then
                _fsUnitComboBox.Items.Add(UseFsUnits.Singleport_3series)
            End If
            If exist4Series Then
                _fsUnitComboBox.Items.Add(UseFsUnits.Singleport_4series)
            End If

            If existDItem Then
                _fsUnitComboBox.Items.Add(UseFsUnits.Singleport_Useries)
            End If

            If existUV3Series Then
                _fsUnitComboBox.Items.Add(UseFsUnits.Singleport_UVseries)
            End If

            ' IndexOf returns -1 when the old item is gone, and Max turns that into 0, so the
            ' first entry is chosen. An empty list gets no selection.
            If _fsUnitComboBox.Items.Count > 0 Then
                Dim selIndex As Integer = 0
                If curFs IsNot Nothing Then
                    selIndex = Math.Max(0, _fsUnitComboBox.Items.IndexOf(curFs))
                End If

                _fsUnitComboBox.SelectedIndex = selIndex
            End If

        End If

    End Sub

    ''' <summary>
    ''' Lists PMV series 1, 2 and 3 that have a visible kit division, as plain integers in ascending
    ''' order. It returns whether a default selection could be made.
    ''' </summary>
    Private Function PMVCombo_Refresh() As Boolean
        _pmvKitComboBox.Items.Clear()
        Dim pmv1Exists As Boolean = False
        Dim pmv2Exists As Boolean = False
        Dim pmv3Exists As Boolean = False


        For Each pmvKit As FixedPMVKit In FixedDatas.PMVKits
            'かつ（ディビジョン）有効（非選択ではない）なら
            If FixedDatas.PMVKitDivisions.Contains(pmvKit.DivisionKey) _
                AndAlso _
                FixedDatas.PMVKitDivisions(pmvKit.DivisionKey).HideFlag = False Then
                Select Case pmvKit.SeriesKey
                    Case 1
                        pmv1Exists = True

                    Case 2
                        pmv2Exists = True

                    Case 3
                        pmv3Exists = True

                End Select
            End If

        Next

        If pmv1Exists Then _pmvKitComboBox.Items.Add(1)
        If pmv2Exists Then _pmvKitComboBox.Items.Add(2)
        If pmv3Exists Then _pmvKitComboBox.Items.Add(3)
        ' Index 1 is series 3 when the list is 2 and 3, but series 2 when it is 1, 2 and 3. A
        ' single entry is selected. Zero entries, or the pairs 1 and 2 or 1 and 3, select nothing
        ' and return False, which hides the combo.
        If pmv2Exists AndAlso pmv3Exists Then
            _pmvKitComboBox.SelectedIndex = 1
        ElseIf _pmvKitComboBox.Items.Count = 1 Then
            _pmvKitComboBox.SelectedIndex = 0
        Else
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Only UseFsUnits items get captions. The U and UV multiport entries use the plain multiport
    ''' caption when they are the only multiport entry in _addMltSeries, and a series-specific
    ''' caption when several are listed.
    ''' </summary>
    Private Sub fsCombo_Format(ByVal sender As Object, ByVal e As ListControlConvertEventArgs) Handles _fsUnitComboBox.Format

        If TypeOf e.ListItem Is UseFsUnits Then
            Dim res As ResourceUtility = ResourceUtility.GetInstance
            Select Case CType(e.ListItem, UseFsUnits)
                Case UseFsUnits.Multiport_UVseries

                    If _addMltSeries IsNot Nothing AndAlso _addMltSeries.Count = 1 Then
                        e.Value = res.GetString("D0081F0023")
                    Else
                        e.Value = res.GetString("D0081F0078")
                    End If

                Case UseFsUnits.Multiport_Useries


                    If _addMltSeries IsNot Nothing AndAlso _addMltSeries.Count = 1 Then
                        e.Value = res.GetString("D0081F0023")
                    Else
                        e.Value = res.GetString("D0081F0079")
                    End If

                Case UseFsUnits.Multiport
                    e.Value = res.GetString("D0081F0023")
                Case UseFsUnits.Singleport_3series
                    e.Value = res.GetString("D0081F0024")
                Case UseFsUnits.Singleport_4series
                    e.Value = res.GetString("D0081F0025")
                Case UseFsUnits.Singleport_Useries
                    e.Value = res.GetString("D0081F0063")
                Case UseFsUnits.Singleport_UVseries
                    e.Value = res.GetString("D0081F0075")

            End Select
        End If

    End Sub

    ''' <summary>
    ''' VRF is always the first entry. Further products are added only when IsUsableCustom allows,
    ''' using the document's second region and cycle with the mixed age setting.
    ''' </summary>
    Private Sub AddProductCustomCBX() 'FileProperty

        _productComboBox.Items.Add(ProductEnum.VRF)

        If IsUsableCustom() Then

            Dim secR = CurrentDocument.Properties.SecondRegion
            Dim cycleKey = CurrentDocument.Properties.Cycle
            Dim aNum As AgeNumber = AgeNumber.Mixed0and1
            SetProductCBXList_LCRAC(secR, cycleKey, aNum)

        End If

    End Sub

#End Region

#Region "変数"

    ''室内機の場合のON/OFF


    'TCB-ZF7200A暖房時の暖房時供給風温度の選択肢

    ''ah①の最大温度差
    Private _intakeWBLabelFormat As String = ""
    Private _intakeDBLabelFormat As String = ""

#Region "木鋼ラベル"
    Private _rotCheckAction As Boolean = False
    Private _lessThan2_2mLabel As String = ""
    Private _moveOfPepleLabel As String = ""
#End Region

    '2011/04/04 KeyDown event cames two times on spread grid because of the spread grid binding
    Private _keyscroll As Boolean = False

#End Region

#Region "メソッド"



    Private _ageComboChengedFlag As Boolean = False
    Private _ageComboCreate As Boolean = False

    Private _inithalizing As Boolean = False

    ''' <summary>
    ''' InitializeDialog reads _mode but does not set it. Its starting value, PropertyMode.none,
    ''' falls to the VRF-only product list and matches no tab-removal case.
    ''' </summary>
    Private _mode As PropertyMode = PropertyMode.none

    Private _showRoomDetail As Boolean = False
    Private _roomDetailRow As Integer = 0


    ''' <summary>
    ''' Raised by the constructor, and forced on while presets load the load-sharing check box.
    ''' </summary>
    Private _dataLoading As Boolean = False
    Private _decimalLength As Integer = 0 'NumericUPDOWNの小数点落とす

    ''' <summary>
    ''' Both name-input flags are reset to True at the start of InitializeDialog, then cleared
    ''' according to the mode and any disabled group.
    ''' </summary>
    Private _projectNameInput As Boolean = True
    Private _systemNameInput As Boolean = True
    Private _refrigerantSavingCheckBoxVisible As Boolean = False

    ''' <summary>
    ''' Design mode sets _coolOnlyVisible and _antiCorrosionVisible to False along with hiding their
    ''' controls.
    ''' </summary>
    Private _coolOnlyVisible As Boolean = False
    Private _antiCorrosionVisible As Boolean = False
    Private _isHighAmbientVisible As Boolean = False
    Private _isResetAllTubeLength As Boolean = False


    ''' <summary>
    ''' Starts False and changes only in the Middle East build; the safety group's visibility
    ''' follows it.
    ''' </summary>
    Private _isSafetyVisible As Boolean = False
    Private _safetyLevel As Integer = 1

    Private _radioOverDivision As New List(Of Object)

#Region "DXKitDDCMode"
    Private _dxKitDDCMode As DxkitDDCMode = DxkitDDCMode.None
#End Region


    ''' <summary>
    ''' The constructor overwrites this empty list with its argument, including Nothing.
    ''' </summary>
    Private _properties As New List(Of KeyValuePair(Of String, Object))

    ''' <summary>
    ''' Set by the constructor before the controls are created.
    ''' </summary>
    Private _systemLoading As Boolean = False

#End Region

#Region "設定 R410A(SMMS-e) の場合R22(kX) 10/11以降　auto select 機能ON"


    Private _refrigerantSaveForSHRMe As Boolean = False

    ' 10/11以降 R410A SMMS-e R410A SMMS-eRS(冷媒節約) R410A　SHRMe
    Private _refrigerantSavingDiv As SystemTypeKeys() = New SystemTypeKeys() _
        {SystemTypeKeys.SMMS_e, _
        SystemTypeKeys.SMMS_e_SaveRefrigerant, _
        SystemTypeKeys.SHRM_e}


#End Region

#Region "欧州　管径Down button off"
    ''' <summary>
    ''' Stores the check box visibility after Quotation and Design hide it.
    ''' </summary>
    Private _pipeSizeDownVisible As Boolean = False

    Private _systemNoteMaxLineCount As Integer = 3

    ''' <summary>
    ''' Set from the region table in InitializeDialog; when True, the PMV list is not rebuilt and
    ''' its controls stay hidden.
    ''' </summary>
    Private _regionModel_PMVLess As Boolean = False

#End Region

    ''' <summary>
    ''' Taken from kWSelectSupport in the constructor; it decides whether the piping factor combo is
    ''' filled or its tab removed.
    ''' </summary>
    Private _kWSupport As Boolean = False

    ''' <summary>ライティングバックログ31 遅延対策 R32VRF判定用</summary>
    Private _isR32VRF As Boolean = False


    ''' <summary>近畿・中国規格対応</summary>
    Friend _opLoad_forMe As Boolean = False

    ''BK60 TPR-974 2020.4.8 R454B
    Private _isR454B As Boolean = False

#Region "ダイアログ"
    Private _isDoModal As Boolean = False

#End Region
    Public ChangedTopViewSettings As Boolean = False

End Class
