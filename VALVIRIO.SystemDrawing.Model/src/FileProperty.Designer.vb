Partial Class FileProperty
    Inherits VALVIRIO.SystemDrawing.Model.DialogBaseBase

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileProperty))
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me._toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me._exportLabel = New System.Windows.Forms.Label()
        Me._exportButton = New System.Windows.Forms.Button()
        Me._importButton = New System.Windows.Forms.Button()
        Me._importLabel = New System.Windows.Forms.Label()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._propertyTab = New System.Windows.Forms.TabControl()
        Me._generalTabPage = New System.Windows.Forms.TabPage()
        Me._systemDetailGroupBox = New System.Windows.Forms.GroupBox()
        Me._sys_TablePanel = New System.Windows.Forms.TableLayoutPanel()
        Me._sys_Row1Panel = New System.Windows.Forms.Panel()
        Me._sys_RefCombBasePanel = New System.Windows.Forms.Panel()
        Me._sys_ProductBasePanel = New System.Windows.Forms.Panel()
        Me._productComboBox = New System.Windows.Forms.ComboBox()
        Me._sys_Row4BasePanel = New System.Windows.Forms.Panel()
        Me._checkBoxPanel = New System.Windows.Forms.Panel()
        Me._renewalModeCheckBox_4 = New System.Windows.Forms.CheckBox()
        Me._renewalModeCheckBox_3 = New System.Windows.Forms.CheckBox()
        Me._renewalModeCheckBox_2 = New System.Windows.Forms.CheckBox()
        Me._renewalModeCheckBox = New System.Windows.Forms.CheckBox()
        Me._heavyAntiCorrosionCheck = New System.Windows.Forms.CheckBox()
        Me._antiCorrosionCheckBox = New System.Windows.Forms.CheckBox()
        Me._coldRegionSpecCheckBox = New System.Windows.Forms.CheckBox()
        Me._coolOnlyCheckBox = New System.Windows.Forms.CheckBox()
        Me._pipeSizeDownCheckBox = New System.Windows.Forms.CheckBox()
        Me._RefrigerantSavingCheckBox = New System.Windows.Forms.CheckBox()
        Me._sys_Row4RightPanel = New System.Windows.Forms.Panel()
        Me._sys_Row2RightBasePanel = New System.Windows.Forms.Panel()
        Me.Label30 = New System.Windows.Forms.Label()
        Me._sys_Row2LeftBasePanel = New System.Windows.Forms.Panel()
        Me._sys_Row3LeftBasePanel = New System.Windows.Forms.Panel()
        Me._sys_Row3RightBasePanel = New System.Windows.Forms.Panel()
        Me._systemNameTextBox = New System.Windows.Forms.TextBox()
        Me._systemNameLabel = New System.Windows.Forms.Label()
        Me._systemOptionGroupBox = New System.Windows.Forms.GroupBox()
        Me._corrIUCapaCheck_forCME = New System.Windows.Forms.CheckBox()
        Me._pmvKitComboBox = New System.Windows.Forms.ComboBox()
        Me._iuAutoSizeCheckBox = New System.Windows.Forms.CheckBox()
        Me._loadSharingCheckBox = New System.Windows.Forms.CheckBox()
        Me._dummyBuilDiversityUpDown = New System.Windows.Forms.NumericUpDown()
        Me._isUseMaxBuildingDivercityCheckBox = New System.Windows.Forms.CheckBox()
        Me._percentLabel1 = New System.Windows.Forms.Label()
        Me._equivalentRatioUpDown = New System.Windows.Forms.NumericUpDown()
        Me._builDiversityUpDown = New System.Windows.Forms.NumericUpDown()
        Me._pmvLabel = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me._buillDiverstyLabel = New System.Windows.Forms.Label()
        Me._layoutGroupBox = New System.Windows.Forms.GroupBox()
        Me._separateDrawing = New System.Windows.Forms.RadioButton()
        Me._singleDrawing = New System.Windows.Forms.RadioButton()
        Me._r32AccGroup = New System.Windows.Forms.GroupBox()
        Me._legEN378Check = New System.Windows.Forms.CheckBox()
        Me._legEN378ToxCheck = New System.Windows.Forms.CheckBox()
        Me._legICECheck = New System.Windows.Forms.CheckBox()
        Me._legCompLabel = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me._batteryKitCheck = New System.Windows.Forms.CheckBox()
        Me._leakDetectorCheck = New System.Windows.Forms.CheckBox()
        Me._projectDetalGroupBox = New System.Windows.Forms.GroupBox()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me._saveLocLabel = New System.Windows.Forms.Label()
        Me._freqGroupBox = New System.Windows.Forms.GroupBox()
        Me._60HzRadioBtn = New System.Windows.Forms.RadioButton()
        Me._50HzRadioBtn = New System.Windows.Forms.RadioButton()
        Me._projectOptionGroupBox = New System.Windows.Forms.GroupBox()
        Me._refierenceTextBox = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me._revisonTextBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me._preparedTextBox = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me._refierenceNoTextBox = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me._browseButton = New System.Windows.Forms.Button()
        Me._regionComboBox = New System.Windows.Forms.ComboBox()
        Me._saveLocationTextBox = New System.Windows.Forms.TextBox()
        Me._firstRegionTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me._projectTitleTextBox = New System.Windows.Forms.TextBox()
        Me.projectData_Label = New System.Windows.Forms.Label()
        Me._clientTabPage = New System.Windows.Forms.TabPage()
        Me.siteGroupBox = New System.Windows.Forms.GroupBox()
        Me._siteNameTextBox = New System.Windows.Forms.TextBox()
        Me._siteAddress1TextBox = New System.Windows.Forms.TextBox()
        Me._siteAddress2TextBox = New System.Windows.Forms.TextBox()
        Me._siteAddress3TextBox = New System.Windows.Forms.TextBox()
        Me._siteTownCityTextBox = New System.Windows.Forms.TextBox()
        Me._siteCountyTextBox = New System.Windows.Forms.TextBox()
        Me._sitePostcodeTextBox = New System.Windows.Forms.TextBox()
        Me._siteSelectButton = New System.Windows.Forms.Button()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me._siteEmailTextBox = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me._siteTelNoTextBox = New System.Windows.Forms.TextBox()
        Me._siteContactTextBox = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me._clientGroupBox = New System.Windows.Forms.GroupBox()
        Me._clientPostcodeTextBox = New System.Windows.Forms.TextBox()
        Me._clientCountyTextBox = New System.Windows.Forms.TextBox()
        Me._clientTownCityTextBox = New System.Windows.Forms.TextBox()
        Me._clientAddress3TextBox = New System.Windows.Forms.TextBox()
        Me._clientAddress2TextBox = New System.Windows.Forms.TextBox()
        Me._clientAddress1TextBox = New System.Windows.Forms.TextBox()
        Me._clientNameTextBox = New System.Windows.Forms.TextBox()
        Me._clientSelectButton = New System.Windows.Forms.Button()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me._clientEmailTextBox = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me._clientTelNoTextBox = New System.Windows.Forms.TextBox()
        Me._clientContactTextBox = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me._advancedTabPage = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._lowButton = New System.Windows.Forms.Button()
        Me._lowPlusButton = New System.Windows.Forms.Button()
        Me._middleButton = New System.Windows.Forms.Button()
        Me._highButton = New System.Windows.Forms.Button()
        Me._middlePlusButton = New System.Windows.Forms.Button()
        Me._projectDefaultLabel = New System.Windows.Forms.Label()
        Me._altitubeGroupBox = New System.Windows.Forms.GroupBox()
        Me._altitubeSensibleIuUpDown = New System.Windows.Forms.NumericUpDown()
        Me._altitubeSensibleOuUpDown = New System.Windows.Forms.NumericUpDown()
        Me._altitubeCoolingIuUpDown = New System.Windows.Forms.NumericUpDown()
        Me._altitubeCoolingOuUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me._fanSpeedGroupBox = New System.Windows.Forms.GroupBox()
        Me._fanUpdateProjectButton = New System.Windows.Forms.Button()
        Me._fanResetDefaultButton = New System.Windows.Forms.Button()
        Me._heatLowUpDown = New System.Windows.Forms.NumericUpDown()
        Me._sensibleLowUpDown = New System.Windows.Forms.NumericUpDown()
        Me._coolingLowUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label24 = New System.Windows.Forms.Label()
        Me._heatLowPlusUpDown = New System.Windows.Forms.NumericUpDown()
        Me._sensibleLowPlusUpDown = New System.Windows.Forms.NumericUpDown()
        Me._coolingLowPlusUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label22 = New System.Windows.Forms.Label()
        Me._heatMidUpDown = New System.Windows.Forms.NumericUpDown()
        Me._sensibleMidUpDown = New System.Windows.Forms.NumericUpDown()
        Me._coolingMidUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label23 = New System.Windows.Forms.Label()
        Me._heatMidPlusUpDown = New System.Windows.Forms.NumericUpDown()
        Me._sensibleMidPlusUpDown = New System.Windows.Forms.NumericUpDown()
        Me._coolingMidPlusUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me._heatHighUpDown = New System.Windows.Forms.NumericUpDown()
        Me._sensibleHighUpDown = New System.Windows.Forms.NumericUpDown()
        Me._coolingHighUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label17 = New System.Windows.Forms.Label()
        Me._floorTabPage = New System.Windows.Forms.TabPage()
        Me._copyFloorButton = New System.Windows.Forms.Button()
        Me._floorsGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._orderingGroupBox = New System.Windows.Forms.GroupBox()
        Me._foorOrderDownButton = New System.Windows.Forms.Button()
        Me._foorOrderUPButton = New System.Windows.Forms.Button()
        Me._floorManualOderCheckBox = New System.Windows.Forms.CheckBox()
        Me._removeFloorButton = New System.Windows.Forms.Button()
        Me._newFloorButton = New System.Windows.Forms.Button()
        Me._roomTabPage = New System.Windows.Forms.TabPage()
        Me._foldTempCheckBox = New System.Windows.Forms.CheckBox()
        Me._roomImpExpGroupBox = New System.Windows.Forms.GroupBox()
        Me._showGraphButton = New System.Windows.Forms.Button()
        Me._roomOrderGroupBox = New System.Windows.Forms.GroupBox()
        Me._roomManualOrderCheckBox = New System.Windows.Forms.CheckBox()
        Me._roomOrderDownButton = New System.Windows.Forms.Button()
        Me._roomOrderUpButton = New System.Windows.Forms.Button()
        Me._detailPanel = New System.Windows.Forms.Panel()
        Me._roomDetailCloseButton = New System.Windows.Forms.Button()
        Me._ROTGroupBox = New System.Windows.Forms.GroupBox()
        Me._rotHeatingUpDown = New System.Windows.Forms.NumericUpDown()
        Me._rotSensibleUpDown = New System.Windows.Forms.NumericUpDown()
        Me._rotCoolUpDown = New System.Windows.Forms.NumericUpDown()
        Me._disableLevelingCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me._roomNameLabel = New System.Windows.Forms.Label()
        Me._limitDensityGroupBox = New System.Windows.Forms.GroupBox()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me._excludeReasonTextBox = New System.Windows.Forms.TextBox()
        Me._excludeDensityCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me._intakeDBLabel = New System.Windows.Forms.Label()
        Me._intakeWBLabel = New System.Windows.Forms.Label()
        Me._indoorRHCoolTitleLabel = New System.Windows.Forms.Label()
        Me._indoorWBCoolTitleLabel = New System.Windows.Forms.Label()
        Me._indoorDBCoolTitleLabel = New System.Windows.Forms.Label()
        Me._indoorRHCoolMinLabel = New System.Windows.Forms.Label()
        Me._indoorWBCoolMinLabel = New System.Windows.Forms.Label()
        Me._indoorDBCoolMinLabel = New System.Windows.Forms.Label()
        Me._indoorRHCoolMaxLabel = New System.Windows.Forms.Label()
        Me._indoorWBCoolMaxLabel = New System.Windows.Forms.Label()
        Me._duplicateSelectedRoomsButton = New System.Windows.Forms.Button()
        Me._allROTCheckBox = New System.Windows.Forms.CheckBox()
        Me._indoorDBHeatingLabel = New System.Windows.Forms.Label()
        Me._roomsGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._removeRoomButton = New System.Windows.Forms.Button()
        Me._newRoomButton = New System.Windows.Forms.Button()
        Me._indoorDBCoolMaxLabel = New System.Windows.Forms.Label()
        Me._conditionTabPage = New System.Windows.Forms.TabPage()
        Me._tempCtrlGroupBox = New System.Windows.Forms.GroupBox()
        Me._tempCtrlCombo = New System.Windows.Forms.ComboBox()
        Me._dxCorrectGroup = New System.Windows.Forms.GroupBox()
        Me._dxCorrectHeatCheck = New System.Windows.Forms.CheckBox()
        Me._dxCorrectCoolCheck = New System.Windows.Forms.CheckBox()
        Me._temperatureGroupBox = New System.Windows.Forms.GroupBox()
        Me._ahuGroupBox = New System.Windows.Forms.GroupBox()
        Me._ahuRequireHeatingUnitLabel = New System.Windows.Forms.Label()
        Me._ahuRequireHeatingLabel = New System.Windows.Forms.Label()
        Me._ahuRequireHeatingNumeric = New System.Windows.Forms.NumericUpDown()
        Me._ahuTevaLabel = New System.Windows.Forms.Label()
        Me._ahuRequireCoolingUnitLabel = New System.Windows.Forms.Label()
        Me._ahuRequireCoolingLabel = New System.Windows.Forms.Label()
        Me._ahuRequireCoolingNumeric = New System.Windows.Forms.NumericUpDown()
        Me._tevaNumeric = New System.Windows.Forms.NumericUpDown()
        Me._ahuTevaUnitLabel = New System.Windows.Forms.Label()
        Me._freshAirBox = New System.Windows.Forms.GroupBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me._afaRHNumeric = New System.Windows.Forms.NumericUpDown()
        Me._afaRHLabel = New System.Windows.Forms.Label()
        Me._afaUnitLabel1 = New System.Windows.Forms.Label()
        Me._afaCoolDBNumeric = New System.Windows.Forms.NumericUpDown()
        Me._afaCoolDBLabel = New System.Windows.Forms.Label()
        Me._afaUnitLabel3 = New System.Windows.Forms.Label()
        Me._afaUnitLabel2 = New System.Windows.Forms.Label()
        Me._afaHeatDBNumeric = New System.Windows.Forms.NumericUpDown()
        Me._afaCoolWBNumeric = New System.Windows.Forms.NumericUpDown()
        Me._afaHeatDBLabel = New System.Windows.Forms.Label()
        Me._afaCoolWBLabel = New System.Windows.Forms.Label()
        Me._outdoorBox = New System.Windows.Forms.GroupBox()
        Me._outDoorsWBLabel2 = New System.Windows.Forms.Label()
        Me._outDoorsDBLabel1 = New System.Windows.Forms.Label()
        Me._outHeatWBNumeric = New System.Windows.Forms.NumericUpDown()
        Me._outCoolDBNumeric = New System.Windows.Forms.NumericUpDown()
        Me._outCoolDBLabel = New System.Windows.Forms.Label()
        Me._outHeatWBLabel = New System.Windows.Forms.Label()
        Me.InternalTempBox = New System.Windows.Forms.GroupBox()
        Me._internalDBLabel2 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me._internalWBLabel = New System.Windows.Forms.Label()
        Me._internalDBLabel1 = New System.Windows.Forms.Label()
        Me._intHeatDBNumeric = New System.Windows.Forms.NumericUpDown()
        Me._intCoolRHNumeric = New System.Windows.Forms.NumericUpDown()
        Me._intCoolWBNumeric = New System.Windows.Forms.NumericUpDown()
        Me._intCoolDBNumeric = New System.Windows.Forms.NumericUpDown()
        Me._intCoolDBLabel = New System.Windows.Forms.Label()
        Me._intCoolWBLabel = New System.Windows.Forms.Label()
        Me._intCoolRHLabel = New System.Windows.Forms.Label()
        Me._intHeatCBLabel = New System.Windows.Forms.Label()
        Me._resetTempButton = New System.Windows.Forms.Button()
        Me._editTempProfButton = New System.Windows.Forms.Button()
        Me._selectTempButton = New System.Windows.Forms.Button()
        Me._unitMeasurementTabPage = New System.Windows.Forms.TabPage()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.RadioButton13 = New System.Windows.Forms.RadioButton()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.RadioButton14 = New System.Windows.Forms.RadioButton()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.RadioButton11 = New System.Windows.Forms.RadioButton()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.RadioButton12 = New System.Windows.Forms.RadioButton()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.RadioButton9 = New System.Windows.Forms.RadioButton()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.RadioButton10 = New System.Windows.Forms.RadioButton()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.RadioButton7 = New System.Windows.Forms.RadioButton()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.RadioButton8 = New System.Windows.Forms.RadioButton()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.Label59 = New System.Windows.Forms.Label()
        Me._unitMeasureGroupBox = New System.Windows.Forms.GroupBox()
        Me._unitSettiongControl1 = New VALVIRIO.SystemDrawing.Model.UnitSettiongControl()
        Me._commentTabPage = New System.Windows.Forms.TabPage()
        Me._topviewGroupBox = New System.Windows.Forms.GroupBox()
        Me._topviewColorGroupBox = New System.Windows.Forms.GroupBox()
        Me._topviewLineColorLabel = New System.Windows.Forms.Label()
        Me._selectTopviewLineColorButton = New System.Windows.Forms.Button()
        Me._topviewLineColorPictureBox = New System.Windows.Forms.PictureBox()
        Me._topviewBackColoeLabel = New System.Windows.Forms.Label()
        Me._selectTopviewBackColorButton = New System.Windows.Forms.Button()
        Me._topviewBackColorPictureBox = New System.Windows.Forms.PictureBox()
        Me._resetTopviewButton = New System.Windows.Forms.Button()
        Me._drawingNameTextBox = New System.Windows.Forms.TextBox()
        Me._drawingNameLabel = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me._commentTextBox = New System.Windows.Forms.TextBox()
        Me._systemNoteTabPage = New System.Windows.Forms.TabPage()
        Me._systemNoteTextBox = New System.Windows.Forms.TextBox()
        Me._systemCheckTabPage = New System.Windows.Forms.TabPage()
        Me._ageGroup = New System.Windows.Forms.GroupBox()
        Me._ageCombo = New System.Windows.Forms.ComboBox()
        Me.IsOutputCorrectionValueCheckBox = New System.Windows.Forms.CheckBox()
        Me._safetyGroupBox = New System.Windows.Forms.GroupBox()
        Me._safetyLevelAcceptLabel = New System.Windows.Forms.Label()
        Me._safetyLevel3RadioButton = New System.Windows.Forms.RadioButton()
        Me._safetyLevel2RadioButton = New System.Windows.Forms.RadioButton()
        Me._safetyLevel1RadioButton = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me._resetPipingLengthButton = New System.Windows.Forms.Button()
        Me.IsPipingRuleCheckedCheckBox = New System.Windows.Forms.CheckBox()
        Me._partsTab = New System.Windows.Forms.TabPage()
        Me._sys_CombPanel = New System.Windows.Forms.Panel()
        Me._sys_LcCombiGroup = New System.Windows.Forms.GroupBox()
        Me._sys_LcCombiRadioDiffer = New System.Windows.Forms.RadioButton()
        Me._sys_LcCombiRadioNormal = New System.Windows.Forms.RadioButton()
        Me._sys_LcCombiLabel = New System.Windows.Forms.Label()
        Me._sys_LcRemtoePanel = New System.Windows.Forms.Panel()
        Me._lcRemoteLabel = New System.Windows.Forms.Label()
        Me._lcRemoteGroup = New System.Windows.Forms.GroupBox()
        Me._lcRemoteWirelessRadio = New System.Windows.Forms.RadioButton()
        Me._lcRemoteWiredRadio = New System.Windows.Forms.RadioButton()
        Me._sys_DxFSPanel = New System.Windows.Forms.Panel()
        Me._fsPanel = New System.Windows.Forms.Panel()
        Me._fsSelectLabel = New System.Windows.Forms.Label()
        Me._fsUnitComboBox = New System.Windows.Forms.ComboBox()
        Me._pnlDXSelect = New System.Windows.Forms.Panel()
        Me._dxSelectLabel = New System.Windows.Forms.Label()
        Me._dxSelectCombo = New System.Windows.Forms.ComboBox()
        Me._pnlDxKitDDC = New System.Windows.Forms.Panel()
        Me._lblDxKitDDC = New System.Windows.Forms.Label()
        Me._cmbDxKitDDC = New System.Windows.Forms.ComboBox()
        Me._partsInfo11 = New System.Windows.Forms.Label()
        Me._partsInfo10 = New System.Windows.Forms.Label()
        Me._partsInfo8 = New System.Windows.Forms.Label()
        Me._partsInfo6 = New System.Windows.Forms.Label()
        Me._lcTypeGroupBox = New System.Windows.Forms.GroupBox()
        Me._lcTwinRadio = New System.Windows.Forms.RadioButton()
        Me._lcWTwinRadio = New System.Windows.Forms.RadioButton()
        Me._lcTripleRadio = New System.Windows.Forms.RadioButton()
        Me._lcSingleRadio = New System.Windows.Forms.RadioButton()
        Me._partsInfo5 = New System.Windows.Forms.Label()
        Me._sys_SysTypeChkPanel = New System.Windows.Forms.Panel()
        Me._systemTypeGroupBox = New System.Windows.Forms.GroupBox()
        Me._systemType3rdRadio = New System.Windows.Forms.RadioButton()
        Me._systemType2ndRadio = New System.Windows.Forms.RadioButton()
        Me._systemTypeStandard = New System.Windows.Forms.RadioButton()
        Me._partsInfo4 = New System.Windows.Forms.Label()
        Me._sys_TypePanel = New System.Windows.Forms.Panel()
        Me._typeComboBox = New System.Windows.Forms.ComboBox()
        Me._sys_TypeTitlePanel = New System.Windows.Forms.Panel()
        Me._typeLabel = New System.Windows.Forms.Label()
        Me._sys_ACPanel = New System.Windows.Forms.Panel()
        Me._phaseGroup = New System.Windows.Forms.GroupBox()
        Me._threePhaseRadio = New System.Windows.Forms.RadioButton()
        Me._singlePhaseRadio = New System.Windows.Forms.RadioButton()
        Me._acPowerLabel = New System.Windows.Forms.Label()
        Me._partsInfo2 = New System.Windows.Forms.Label()
        Me._sys_GasPanel = New System.Windows.Forms.Panel()
        Me._refrigerantGroupBox = New System.Windows.Forms.GroupBox()
        Me._r32Radio = New System.Windows.Forms.RadioButton()
        Me._r410Radio = New System.Windows.Forms.RadioButton()
        Me._refrigerantLabel = New System.Windows.Forms.Label()
        Me._partsInfo1 = New System.Windows.Forms.Label()
        Me._partsInfo0 = New System.Windows.Forms.Label()
        Me._pipeFactTabPage = New System.Windows.Forms.TabPage()
        Me._pipeFactorGroup = New System.Windows.Forms.GroupBox()
        Me._pipeFactorCombo = New System.Windows.Forms.ComboBox()
        Me._propertyTab.SuspendLayout()
        Me._generalTabPage.SuspendLayout()
        Me._systemDetailGroupBox.SuspendLayout()
        Me._sys_TablePanel.SuspendLayout()
        Me._sys_Row1Panel.SuspendLayout()
        Me._sys_ProductBasePanel.SuspendLayout()
        Me._sys_Row4BasePanel.SuspendLayout()
        Me._checkBoxPanel.SuspendLayout()
        Me._systemOptionGroupBox.SuspendLayout()
        CType(Me._dummyBuilDiversityUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._equivalentRatioUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._builDiversityUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._layoutGroupBox.SuspendLayout()
        Me._r32AccGroup.SuspendLayout()
        Me._projectDetalGroupBox.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me._freqGroupBox.SuspendLayout()
        Me._projectOptionGroupBox.SuspendLayout()
        Me._clientTabPage.SuspendLayout()
        Me.siteGroupBox.SuspendLayout()
        Me._clientGroupBox.SuspendLayout()
        Me._advancedTabPage.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me._altitubeGroupBox.SuspendLayout()
        CType(Me._altitubeSensibleIuUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._altitubeSensibleOuUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._altitubeCoolingIuUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._altitubeCoolingOuUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._fanSpeedGroupBox.SuspendLayout()
        CType(Me._heatLowUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._sensibleLowUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._coolingLowUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._heatLowPlusUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._sensibleLowPlusUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._coolingLowPlusUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._heatMidUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._sensibleMidUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._coolingMidUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._heatMidPlusUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._sensibleMidPlusUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._coolingMidPlusUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._heatHighUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._sensibleHighUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._coolingHighUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._floorTabPage.SuspendLayout()
        CType(Me._floorsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._orderingGroupBox.SuspendLayout()
        Me._roomTabPage.SuspendLayout()
        Me._roomImpExpGroupBox.SuspendLayout()
        Me._roomOrderGroupBox.SuspendLayout()
        Me._detailPanel.SuspendLayout()
        Me._ROTGroupBox.SuspendLayout()
        CType(Me._rotHeatingUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._rotSensibleUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._rotCoolUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._limitDensityGroupBox.SuspendLayout()
        Me.Panel8.SuspendLayout()
        CType(Me._roomsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._conditionTabPage.SuspendLayout()
        Me._tempCtrlGroupBox.SuspendLayout()
        Me._dxCorrectGroup.SuspendLayout()
        Me._temperatureGroupBox.SuspendLayout()
        Me._ahuGroupBox.SuspendLayout()
        CType(Me._ahuRequireHeatingNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._ahuRequireCoolingNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._tevaNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._freshAirBox.SuspendLayout()
        CType(Me._afaRHNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._afaCoolDBNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._afaHeatDBNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._afaCoolWBNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._outdoorBox.SuspendLayout()
        CType(Me._outHeatWBNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._outCoolDBNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InternalTempBox.SuspendLayout()
        CType(Me._intHeatDBNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._intCoolRHNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._intCoolWBNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._intCoolDBNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._unitMeasurementTabPage.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me._unitMeasureGroupBox.SuspendLayout()
        Me._commentTabPage.SuspendLayout()
        Me._topviewGroupBox.SuspendLayout()
        Me._topviewColorGroupBox.SuspendLayout()
        CType(Me._topviewLineColorPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._topviewBackColorPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel9.SuspendLayout()
        Me._systemNoteTabPage.SuspendLayout()
        Me._systemCheckTabPage.SuspendLayout()
        Me._ageGroup.SuspendLayout()
        Me._safetyGroupBox.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me._partsTab.SuspendLayout()
        Me._sys_CombPanel.SuspendLayout()
        Me._sys_LcCombiGroup.SuspendLayout()
        Me._sys_LcRemtoePanel.SuspendLayout()
        Me._lcRemoteGroup.SuspendLayout()
        Me._sys_DxFSPanel.SuspendLayout()
        Me._fsPanel.SuspendLayout()
        Me._pnlDXSelect.SuspendLayout()
        Me._pnlDxKitDDC.SuspendLayout()
        Me._lcTypeGroupBox.SuspendLayout()
        Me._sys_SysTypeChkPanel.SuspendLayout()
        Me._systemTypeGroupBox.SuspendLayout()
        Me._sys_TypePanel.SuspendLayout()
        Me._sys_TypeTitlePanel.SuspendLayout()
        Me._sys_ACPanel.SuspendLayout()
        Me._phaseGroup.SuspendLayout()
        Me._sys_GasPanel.SuspendLayout()
        Me._refrigerantGroupBox.SuspendLayout()
        Me._pipeFactTabPage.SuspendLayout()
        Me._pipeFactorGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        '_toolTip
        '
        Me._toolTip.AutomaticDelay = 0
        Me._toolTip.AutoPopDelay = 3000
        Me._toolTip.InitialDelay = 100
        Me._toolTip.ReshowDelay = 20
        '
        '_exportLabel
        '
        Me._exportLabel.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._exportLabel.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me._exportLabel.Location = New System.Drawing.Point(85, 57)
        Me._exportLabel.Name = "_exportLabel"
        Me._exportLabel.Size = New System.Drawing.Size(75, 15)
        Me._exportLabel.TabIndex = 14
        Me._exportLabel.Tag = "D0033F0007"
        Me._exportLabel.Text = "Export"
        Me._exportLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_exportButton
        '
        Me._exportButton.FlatAppearance.BorderSize = 0
        Me._exportButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._exportButton.Image = CType(resources.GetObject("_exportButton.Image"), System.Drawing.Image)
        Me._exportButton.Location = New System.Drawing.Point(102, 17)
        Me._exportButton.Name = "_exportButton"
        Me._exportButton.Size = New System.Drawing.Size(40, 40)
        Me._exportButton.TabIndex = 1
        Me._exportButton.Tag = ""
        Me._exportButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._exportButton.UseVisualStyleBackColor = True
        '
        '_importButton
        '
        Me._importButton.FlatAppearance.BorderSize = 0
        Me._importButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._importButton.Image = CType(resources.GetObject("_importButton.Image"), System.Drawing.Image)
        Me._importButton.Location = New System.Drawing.Point(22, 17)
        Me._importButton.Name = "_importButton"
        Me._importButton.Size = New System.Drawing.Size(40, 40)
        Me._importButton.TabIndex = 0
        Me._importButton.Tag = ""
        Me._importButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._importButton.UseVisualStyleBackColor = True
        '
        '_importLabel
        '
        Me._importLabel.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._importLabel.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me._importLabel.Location = New System.Drawing.Point(5, 57)
        Me._importLabel.Name = "_importLabel"
        Me._importLabel.Size = New System.Drawing.Size(75, 15)
        Me._importLabel.TabIndex = 15
        Me._importLabel.Tag = "D0033F0006"
        Me._importLabel.Text = "Import"
        Me._importLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(866, 512)
        Me._cancelButton.Margin = New System.Windows.Forms.Padding(8, 8, 0, 0)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 26
        Me._cancelButton.Tag = "D0005F0144"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._okButton.Location = New System.Drawing.Point(783, 512)
        Me._okButton.Margin = New System.Windows.Forms.Padding(0, 8, 0, 0)
        Me._okButton.Name = "_okButton"
        Me._okButton.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 25
        Me._okButton.Tag = "D0005F0143"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_propertyTab
        '
        Me._propertyTab.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me._propertyTab.Controls.Add(Me._generalTabPage)
        Me._propertyTab.Controls.Add(Me._clientTabPage)
        Me._propertyTab.Controls.Add(Me._advancedTabPage)
        Me._propertyTab.Controls.Add(Me._floorTabPage)
        Me._propertyTab.Controls.Add(Me._roomTabPage)
        Me._propertyTab.Controls.Add(Me._conditionTabPage)
        Me._propertyTab.Controls.Add(Me._unitMeasurementTabPage)
        Me._propertyTab.Controls.Add(Me._commentTabPage)
        Me._propertyTab.Controls.Add(Me._systemNoteTabPage)
        Me._propertyTab.Controls.Add(Me._systemCheckTabPage)
        Me._propertyTab.Controls.Add(Me._partsTab)
        Me._propertyTab.Controls.Add(Me._pipeFactTabPage)
        Me._propertyTab.Location = New System.Drawing.Point(9, 9)
        Me._propertyTab.Margin = New System.Windows.Forms.Padding(0)
        Me._propertyTab.Name = "_propertyTab"
        Me._propertyTab.SelectedIndex = 0
        Me._propertyTab.Size = New System.Drawing.Size(932, 496)
        Me._propertyTab.TabIndex = 0
        Me._propertyTab.Tag = ""
        '
        '_generalTabPage
        '
        Me._generalTabPage.Controls.Add(Me._systemDetailGroupBox)
        Me._generalTabPage.Controls.Add(Me._projectDetalGroupBox)
        Me._generalTabPage.Location = New System.Drawing.Point(4, 24)
        Me._generalTabPage.Name = "_generalTabPage"
        Me._generalTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._generalTabPage.Size = New System.Drawing.Size(924, 468)
        Me._generalTabPage.TabIndex = 0
        Me._generalTabPage.Tag = "D0005F0035"
        Me._generalTabPage.Text = "General"
        Me._generalTabPage.UseVisualStyleBackColor = True
        '
        '_systemDetailGroupBox
        '
        Me._systemDetailGroupBox.BackColor = System.Drawing.Color.Transparent
        Me._systemDetailGroupBox.Controls.Add(Me._sys_TablePanel)
        Me._systemDetailGroupBox.Controls.Add(Me._systemNameTextBox)
        Me._systemDetailGroupBox.Controls.Add(Me._systemNameLabel)
        Me._systemDetailGroupBox.Controls.Add(Me._systemOptionGroupBox)
        Me._systemDetailGroupBox.Controls.Add(Me._layoutGroupBox)
        Me._systemDetailGroupBox.Controls.Add(Me._r32AccGroup)
        Me._systemDetailGroupBox.Location = New System.Drawing.Point(464, 6)
        Me._systemDetailGroupBox.Name = "_systemDetailGroupBox"
        Me._systemDetailGroupBox.Size = New System.Drawing.Size(452, 459)
        Me._systemDetailGroupBox.TabIndex = 1
        Me._systemDetailGroupBox.TabStop = False
        Me._systemDetailGroupBox.Tag = "D0005F0050"
        Me._systemDetailGroupBox.Text = "System Details"
        Me._systemDetailGroupBox.Visible = False
        '
        '_sys_TablePanel
        '
        Me._sys_TablePanel.ColumnCount = 2
        Me._sys_TablePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.0!))
        Me._sys_TablePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 86.0!))
        Me._sys_TablePanel.Controls.Add(Me._sys_Row1Panel, 1, 0)
        Me._sys_TablePanel.Controls.Add(Me._sys_Row4BasePanel, 1, 3)
        Me._sys_TablePanel.Controls.Add(Me._sys_Row2RightBasePanel, 1, 1)
        Me._sys_TablePanel.Controls.Add(Me.Label30, 0, 0)
        Me._sys_TablePanel.Controls.Add(Me._sys_Row2LeftBasePanel, 0, 1)
        Me._sys_TablePanel.Controls.Add(Me._sys_Row3LeftBasePanel, 0, 2)
        Me._sys_TablePanel.Controls.Add(Me._sys_Row3RightBasePanel, 1, 2)
        Me._sys_TablePanel.Location = New System.Drawing.Point(12, 61)
        Me._sys_TablePanel.Name = "_sys_TablePanel"
        Me._sys_TablePanel.RowCount = 4
        Me._sys_TablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.0!))
        Me._sys_TablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 17.0!))
        Me._sys_TablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 17.0!))
        Me._sys_TablePanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me._sys_TablePanel.Size = New System.Drawing.Size(432, 187)
        Me._sys_TablePanel.TabIndex = 2
        '
        '_sys_Row1Panel
        '
        Me._sys_Row1Panel.Controls.Add(Me._sys_RefCombBasePanel)
        Me._sys_Row1Panel.Controls.Add(Me._sys_ProductBasePanel)
        Me._sys_Row1Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sys_Row1Panel.Location = New System.Drawing.Point(60, 0)
        Me._sys_Row1Panel.Margin = New System.Windows.Forms.Padding(0)
        Me._sys_Row1Panel.Name = "_sys_Row1Panel"
        Me._sys_Row1Panel.Size = New System.Drawing.Size(372, 29)
        Me._sys_Row1Panel.TabIndex = 1
        '
        '_sys_RefCombBasePanel
        '
        Me._sys_RefCombBasePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sys_RefCombBasePanel.Location = New System.Drawing.Point(133, 0)
        Me._sys_RefCombBasePanel.Name = "_sys_RefCombBasePanel"
        Me._sys_RefCombBasePanel.Size = New System.Drawing.Size(239, 29)
        Me._sys_RefCombBasePanel.TabIndex = 3
        '
        '_sys_ProductBasePanel
        '
        Me._sys_ProductBasePanel.Controls.Add(Me._productComboBox)
        Me._sys_ProductBasePanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._sys_ProductBasePanel.Location = New System.Drawing.Point(0, 0)
        Me._sys_ProductBasePanel.Margin = New System.Windows.Forms.Padding(0)
        Me._sys_ProductBasePanel.Name = "_sys_ProductBasePanel"
        Me._sys_ProductBasePanel.Padding = New System.Windows.Forms.Padding(3)
        Me._sys_ProductBasePanel.Size = New System.Drawing.Size(133, 29)
        Me._sys_ProductBasePanel.TabIndex = 2
        '
        '_productComboBox
        '
        Me._productComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._productComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._productComboBox.FormattingEnabled = True
        Me._productComboBox.Location = New System.Drawing.Point(3, 3)
        Me._productComboBox.Name = "_productComboBox"
        Me._productComboBox.Size = New System.Drawing.Size(127, 23)
        Me._productComboBox.TabIndex = 1
        '
        '_sys_Row4BasePanel
        '
        Me._sys_Row4BasePanel.Controls.Add(Me._checkBoxPanel)
        Me._sys_Row4BasePanel.Controls.Add(Me._sys_Row4RightPanel)
        Me._sys_Row4BasePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sys_Row4BasePanel.Location = New System.Drawing.Point(60, 91)
        Me._sys_Row4BasePanel.Margin = New System.Windows.Forms.Padding(0)
        Me._sys_Row4BasePanel.Name = "_sys_Row4BasePanel"
        Me._sys_Row4BasePanel.Padding = New System.Windows.Forms.Padding(2, 2, 1, 1)
        Me._sys_Row4BasePanel.Size = New System.Drawing.Size(372, 96)
        Me._sys_Row4BasePanel.TabIndex = 8
        '
        '_checkBoxPanel
        '
        Me._checkBoxPanel.Controls.Add(Me._renewalModeCheckBox_4)
        Me._checkBoxPanel.Controls.Add(Me._renewalModeCheckBox_3)
        Me._checkBoxPanel.Controls.Add(Me._renewalModeCheckBox_2)
        Me._checkBoxPanel.Controls.Add(Me._renewalModeCheckBox)
        Me._checkBoxPanel.Controls.Add(Me._heavyAntiCorrosionCheck)
        Me._checkBoxPanel.Controls.Add(Me._antiCorrosionCheckBox)
        Me._checkBoxPanel.Controls.Add(Me._coldRegionSpecCheckBox)
        Me._checkBoxPanel.Controls.Add(Me._coolOnlyCheckBox)
        Me._checkBoxPanel.Controls.Add(Me._pipeSizeDownCheckBox)
        Me._checkBoxPanel.Controls.Add(Me._RefrigerantSavingCheckBox)
        Me._checkBoxPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._checkBoxPanel.Location = New System.Drawing.Point(2, 2)
        Me._checkBoxPanel.Name = "_checkBoxPanel"
        Me._checkBoxPanel.Padding = New System.Windows.Forms.Padding(1)
        Me._checkBoxPanel.Size = New System.Drawing.Size(161, 93)
        Me._checkBoxPanel.TabIndex = 11
        Me._checkBoxPanel.TabStop = True
        '
        '_renewalModeCheckBox_4
        '
        Me._renewalModeCheckBox_4.AutoSize = True
        Me._renewalModeCheckBox_4.Dock = System.Windows.Forms.DockStyle.Top
        Me._renewalModeCheckBox_4.Location = New System.Drawing.Point(1, 172)
        Me._renewalModeCheckBox_4.Name = "_renewalModeCheckBox_4"
        Me._renewalModeCheckBox_4.Size = New System.Drawing.Size(159, 19)
        Me._renewalModeCheckBox_4.TabIndex = 11
        Me._renewalModeCheckBox_4.Tag = "D0081F0074"
        Me._renewalModeCheckBox_4.Text = "Renewal(custom)"
        Me._renewalModeCheckBox_4.UseVisualStyleBackColor = True
        Me._renewalModeCheckBox_4.Visible = False
        '
        '_renewalModeCheckBox_3
        '
        Me._renewalModeCheckBox_3.AutoSize = True
        Me._renewalModeCheckBox_3.Dock = System.Windows.Forms.DockStyle.Top
        Me._renewalModeCheckBox_3.Location = New System.Drawing.Point(1, 153)
        Me._renewalModeCheckBox_3.Name = "_renewalModeCheckBox_3"
        Me._renewalModeCheckBox_3.Size = New System.Drawing.Size(159, 19)
        Me._renewalModeCheckBox_3.TabIndex = 10
        Me._renewalModeCheckBox_3.Tag = "D0081F0073"
        Me._renewalModeCheckBox_3.Text = "Renewal(noR410A)"
        Me._renewalModeCheckBox_3.UseVisualStyleBackColor = True
        Me._renewalModeCheckBox_3.Visible = False
        '
        '_renewalModeCheckBox_2
        '
        Me._renewalModeCheckBox_2.AutoSize = True
        Me._renewalModeCheckBox_2.Dock = System.Windows.Forms.DockStyle.Top
        Me._renewalModeCheckBox_2.Location = New System.Drawing.Point(1, 134)
        Me._renewalModeCheckBox_2.Name = "_renewalModeCheckBox_2"
        Me._renewalModeCheckBox_2.Size = New System.Drawing.Size(159, 19)
        Me._renewalModeCheckBox_2.TabIndex = 9
        Me._renewalModeCheckBox_2.Tag = "D0081F0072"
        Me._renewalModeCheckBox_2.Text = "Renewal(R410A)"
        Me._renewalModeCheckBox_2.UseVisualStyleBackColor = True
        Me._renewalModeCheckBox_2.Visible = False
        '
        '_renewalModeCheckBox
        '
        Me._renewalModeCheckBox.AutoSize = True
        Me._renewalModeCheckBox.Dock = System.Windows.Forms.DockStyle.Top
        Me._renewalModeCheckBox.Location = New System.Drawing.Point(1, 115)
        Me._renewalModeCheckBox.Name = "_renewalModeCheckBox"
        Me._renewalModeCheckBox.Size = New System.Drawing.Size(159, 19)
        Me._renewalModeCheckBox.TabIndex = 8
        Me._renewalModeCheckBox.Tag = "D0081F0062"
        Me._renewalModeCheckBox.Text = "Renewal Mode"
        Me._renewalModeCheckBox.UseVisualStyleBackColor = True
        Me._renewalModeCheckBox.Visible = False
        '
        '_heavyAntiCorrosionCheck
        '
        Me._heavyAntiCorrosionCheck.AutoSize = True
        Me._heavyAntiCorrosionCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me._heavyAntiCorrosionCheck.Location = New System.Drawing.Point(1, 96)
        Me._heavyAntiCorrosionCheck.Name = "_heavyAntiCorrosionCheck"
        Me._heavyAntiCorrosionCheck.Size = New System.Drawing.Size(159, 19)
        Me._heavyAntiCorrosionCheck.TabIndex = 5
        Me._heavyAntiCorrosionCheck.Tag = "D0019F0027"
        Me._heavyAntiCorrosionCheck.Text = "Heavy Anti-Corrosion"
        Me._heavyAntiCorrosionCheck.UseVisualStyleBackColor = True
        Me._heavyAntiCorrosionCheck.Visible = False
        '
        '_antiCorrosionCheckBox
        '
        Me._antiCorrosionCheckBox.AutoSize = True
        Me._antiCorrosionCheckBox.Dock = System.Windows.Forms.DockStyle.Top
        Me._antiCorrosionCheckBox.Location = New System.Drawing.Point(1, 77)
        Me._antiCorrosionCheckBox.Name = "_antiCorrosionCheckBox"
        Me._antiCorrosionCheckBox.Size = New System.Drawing.Size(159, 19)
        Me._antiCorrosionCheckBox.TabIndex = 4
        Me._antiCorrosionCheckBox.Tag = "D0001F0549"
        Me._antiCorrosionCheckBox.Text = "Anti Corrosion"
        Me._antiCorrosionCheckBox.UseVisualStyleBackColor = True
        '
        '_coldRegionSpecCheckBox
        '
        Me._coldRegionSpecCheckBox.AutoSize = True
        Me._coldRegionSpecCheckBox.Dock = System.Windows.Forms.DockStyle.Top
        Me._coldRegionSpecCheckBox.Location = New System.Drawing.Point(1, 58)
        Me._coldRegionSpecCheckBox.Name = "_coldRegionSpecCheckBox"
        Me._coldRegionSpecCheckBox.Size = New System.Drawing.Size(159, 19)
        Me._coldRegionSpecCheckBox.TabIndex = 3
        Me._coldRegionSpecCheckBox.Tag = "D0081F0026"
        Me._coldRegionSpecCheckBox.Text = "Cold Region Spec"
        Me._coldRegionSpecCheckBox.UseVisualStyleBackColor = True
        Me._coldRegionSpecCheckBox.Visible = False
        '
        '_coolOnlyCheckBox
        '
        Me._coolOnlyCheckBox.AutoSize = True
        Me._coolOnlyCheckBox.Dock = System.Windows.Forms.DockStyle.Top
        Me._coolOnlyCheckBox.Location = New System.Drawing.Point(1, 39)
        Me._coolOnlyCheckBox.Name = "_coolOnlyCheckBox"
        Me._coolOnlyCheckBox.Size = New System.Drawing.Size(159, 19)
        Me._coolOnlyCheckBox.TabIndex = 2
        Me._coolOnlyCheckBox.Tag = "D0081F0002"
        Me._coolOnlyCheckBox.Text = "Cooling Only"
        Me._coolOnlyCheckBox.UseVisualStyleBackColor = True
        '
        '_pipeSizeDownCheckBox
        '
        Me._pipeSizeDownCheckBox.AutoSize = True
        Me._pipeSizeDownCheckBox.Dock = System.Windows.Forms.DockStyle.Top
        Me._pipeSizeDownCheckBox.Location = New System.Drawing.Point(1, 20)
        Me._pipeSizeDownCheckBox.Name = "_pipeSizeDownCheckBox"
        Me._pipeSizeDownCheckBox.Size = New System.Drawing.Size(159, 19)
        Me._pipeSizeDownCheckBox.TabIndex = 1
        Me._pipeSizeDownCheckBox.Tag = "D0081F0029"
        Me._pipeSizeDownCheckBox.Text = "Piping sizedown "
        Me._pipeSizeDownCheckBox.UseVisualStyleBackColor = True
        Me._pipeSizeDownCheckBox.Visible = False
        '
        '_RefrigerantSavingCheckBox
        '
        Me._RefrigerantSavingCheckBox.AutoSize = True
        Me._RefrigerantSavingCheckBox.Dock = System.Windows.Forms.DockStyle.Top
        Me._RefrigerantSavingCheckBox.Location = New System.Drawing.Point(1, 1)
        Me._RefrigerantSavingCheckBox.Name = "_RefrigerantSavingCheckBox"
        Me._RefrigerantSavingCheckBox.Size = New System.Drawing.Size(159, 19)
        Me._RefrigerantSavingCheckBox.TabIndex = 0
        Me._RefrigerantSavingCheckBox.Tag = ""
        Me._RefrigerantSavingCheckBox.Text = "Refrigerant Saving"
        Me._RefrigerantSavingCheckBox.UseVisualStyleBackColor = True
        Me._RefrigerantSavingCheckBox.Visible = False
        '
        '_sys_Row4RightPanel
        '
        Me._sys_Row4RightPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._sys_Row4RightPanel.Location = New System.Drawing.Point(163, 2)
        Me._sys_Row4RightPanel.Name = "_sys_Row4RightPanel"
        Me._sys_Row4RightPanel.Size = New System.Drawing.Size(208, 93)
        Me._sys_Row4RightPanel.TabIndex = 9
        '
        '_sys_Row2RightBasePanel
        '
        Me._sys_Row2RightBasePanel.AutoSize = True
        Me._sys_Row2RightBasePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sys_Row2RightBasePanel.Location = New System.Drawing.Point(60, 29)
        Me._sys_Row2RightBasePanel.Margin = New System.Windows.Forms.Padding(0)
        Me._sys_Row2RightBasePanel.Name = "_sys_Row2RightBasePanel"
        Me._sys_Row2RightBasePanel.Size = New System.Drawing.Size(372, 31)
        Me._sys_Row2RightBasePanel.TabIndex = 5
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label30.Location = New System.Drawing.Point(1, 1)
        Me.Label30.Margin = New System.Windows.Forms.Padding(1)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(58, 27)
        Me.Label30.TabIndex = 1
        Me.Label30.Tag = "D0005F0052"
        Me.Label30.Text = "Product"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_sys_Row2LeftBasePanel
        '
        Me._sys_Row2LeftBasePanel.AutoSize = True
        Me._sys_Row2LeftBasePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sys_Row2LeftBasePanel.Location = New System.Drawing.Point(0, 29)
        Me._sys_Row2LeftBasePanel.Margin = New System.Windows.Forms.Padding(0)
        Me._sys_Row2LeftBasePanel.Name = "_sys_Row2LeftBasePanel"
        Me._sys_Row2LeftBasePanel.Size = New System.Drawing.Size(60, 31)
        Me._sys_Row2LeftBasePanel.TabIndex = 4
        '
        '_sys_Row3LeftBasePanel
        '
        Me._sys_Row3LeftBasePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sys_Row3LeftBasePanel.Location = New System.Drawing.Point(0, 60)
        Me._sys_Row3LeftBasePanel.Margin = New System.Windows.Forms.Padding(0)
        Me._sys_Row3LeftBasePanel.Name = "_sys_Row3LeftBasePanel"
        Me._sys_Row3LeftBasePanel.Size = New System.Drawing.Size(60, 31)
        Me._sys_Row3LeftBasePanel.TabIndex = 6
        '
        '_sys_Row3RightBasePanel
        '
        Me._sys_Row3RightBasePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sys_Row3RightBasePanel.Location = New System.Drawing.Point(60, 60)
        Me._sys_Row3RightBasePanel.Margin = New System.Windows.Forms.Padding(0)
        Me._sys_Row3RightBasePanel.Name = "_sys_Row3RightBasePanel"
        Me._sys_Row3RightBasePanel.Size = New System.Drawing.Size(372, 31)
        Me._sys_Row3RightBasePanel.TabIndex = 7
        '
        '_systemNameTextBox
        '
        Me._systemNameTextBox.Location = New System.Drawing.Point(12, 36)
        Me._systemNameTextBox.MaxLength = 128
        Me._systemNameTextBox.Name = "_systemNameTextBox"
        Me._systemNameTextBox.Size = New System.Drawing.Size(432, 21)
        Me._systemNameTextBox.TabIndex = 1
        '
        '_systemNameLabel
        '
        Me._systemNameLabel.AutoSize = True
        Me._systemNameLabel.Location = New System.Drawing.Point(10, 18)
        Me._systemNameLabel.Name = "_systemNameLabel"
        Me._systemNameLabel.Size = New System.Drawing.Size(41, 15)
        Me._systemNameLabel.TabIndex = 0
        Me._systemNameLabel.Tag = "D0005F0051"
        Me._systemNameLabel.Text = "Name"
        '
        '_systemOptionGroupBox
        '
        Me._systemOptionGroupBox.Controls.Add(Me._corrIUCapaCheck_forCME)
        Me._systemOptionGroupBox.Controls.Add(Me._pmvKitComboBox)
        Me._systemOptionGroupBox.Controls.Add(Me._iuAutoSizeCheckBox)
        Me._systemOptionGroupBox.Controls.Add(Me._loadSharingCheckBox)
        Me._systemOptionGroupBox.Controls.Add(Me._dummyBuilDiversityUpDown)
        Me._systemOptionGroupBox.Controls.Add(Me._isUseMaxBuildingDivercityCheckBox)
        Me._systemOptionGroupBox.Controls.Add(Me._percentLabel1)
        Me._systemOptionGroupBox.Controls.Add(Me._equivalentRatioUpDown)
        Me._systemOptionGroupBox.Controls.Add(Me._builDiversityUpDown)
        Me._systemOptionGroupBox.Controls.Add(Me._pmvLabel)
        Me._systemOptionGroupBox.Controls.Add(Me.Label32)
        Me._systemOptionGroupBox.Controls.Add(Me._buillDiverstyLabel)
        Me._systemOptionGroupBox.Location = New System.Drawing.Point(12, 244)
        Me._systemOptionGroupBox.Name = "_systemOptionGroupBox"
        Me._systemOptionGroupBox.Size = New System.Drawing.Size(432, 103)
        Me._systemOptionGroupBox.TabIndex = 3
        Me._systemOptionGroupBox.TabStop = False
        '
        '_corrIUCapaCheck_forCME
        '
        Me._corrIUCapaCheck_forCME.AutoSize = True
        Me._corrIUCapaCheck_forCME.Location = New System.Drawing.Point(275, 76)
        Me._corrIUCapaCheck_forCME.Name = "_corrIUCapaCheck_forCME"
        Me._corrIUCapaCheck_forCME.Size = New System.Drawing.Size(140, 19)
        Me._corrIUCapaCheck_forCME.TabIndex = 10
        Me._corrIUCapaCheck_forCME.Tag = "D0081F0076"
        Me._corrIUCapaCheck_forCME.Text = "Corr. Indoor Capacity"
        Me._corrIUCapaCheck_forCME.UseVisualStyleBackColor = True
        Me._corrIUCapaCheck_forCME.Visible = False
        '
        '_pmvKitComboBox
        '
        Me._pmvKitComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._pmvKitComboBox.FormattingEnabled = True
        Me._pmvKitComboBox.Location = New System.Drawing.Point(188, 74)
        Me._pmvKitComboBox.Name = "_pmvKitComboBox"
        Me._pmvKitComboBox.Size = New System.Drawing.Size(60, 23)
        Me._pmvKitComboBox.TabIndex = 7
        '
        '_iuAutoSizeCheckBox
        '
        Me._iuAutoSizeCheckBox.AutoSize = True
        Me._iuAutoSizeCheckBox.Location = New System.Drawing.Point(275, 17)
        Me._iuAutoSizeCheckBox.Name = "_iuAutoSizeCheckBox"
        Me._iuAutoSizeCheckBox.Size = New System.Drawing.Size(149, 19)
        Me._iuAutoSizeCheckBox.TabIndex = 8
        Me._iuAutoSizeCheckBox.Tag = "D0005F0060"
        Me._iuAutoSizeCheckBox.Text = "Indoor Unit auto-sizing"
        Me._iuAutoSizeCheckBox.UseVisualStyleBackColor = True
        '
        '_loadSharingCheckBox
        '
        Me._loadSharingCheckBox.AutoSize = True
        Me._loadSharingCheckBox.Location = New System.Drawing.Point(275, 46)
        Me._loadSharingCheckBox.Name = "_loadSharingCheckBox"
        Me._loadSharingCheckBox.Size = New System.Drawing.Size(100, 19)
        Me._loadSharingCheckBox.TabIndex = 9
        Me._loadSharingCheckBox.Tag = "D0005F0059"
        Me._loadSharingCheckBox.Text = "Load Sharing"
        Me._loadSharingCheckBox.UseVisualStyleBackColor = True
        '
        '_dummyBuilDiversityUpDown
        '
        Me._dummyBuilDiversityUpDown.Enabled = False
        Me._dummyBuilDiversityUpDown.ForeColor = System.Drawing.SystemColors.ControlLight
        Me._dummyBuilDiversityUpDown.Location = New System.Drawing.Point(188, 16)
        Me._dummyBuilDiversityUpDown.Maximum = New Decimal(New Integer() {35, 0, 0, 0})
        Me._dummyBuilDiversityUpDown.Name = "_dummyBuilDiversityUpDown"
        Me._dummyBuilDiversityUpDown.Size = New System.Drawing.Size(60, 21)
        Me._dummyBuilDiversityUpDown.TabIndex = 3
        Me._dummyBuilDiversityUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_isUseMaxBuildingDivercityCheckBox
        '
        Me._isUseMaxBuildingDivercityCheckBox.AutoSize = True
        Me._isUseMaxBuildingDivercityCheckBox.Location = New System.Drawing.Point(20, 18)
        Me._isUseMaxBuildingDivercityCheckBox.Name = "_isUseMaxBuildingDivercityCheckBox"
        Me._isUseMaxBuildingDivercityCheckBox.Size = New System.Drawing.Size(15, 14)
        Me._isUseMaxBuildingDivercityCheckBox.TabIndex = 1
        Me._isUseMaxBuildingDivercityCheckBox.Tag = ""
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
        Me.InitializeComponentPart5()

    End Sub

End Class
