Partial Class Application_Option
    Inherits DialogBaseBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Application_Option))
        Me._okButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._mainPanel = New System.Windows.Forms.Panel()
        Me._mainTabControl = New System.Windows.Forms.TabControl()
        Me._appSettingTabPage = New System.Windows.Forms.TabPage()
        Me._loadMarginLabel2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me._autoSavingNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._loadMarginNumeric = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me._drawingModeLabel = New System.Windows.Forms.Label()
        Me._drawingGroup = New System.Windows.Forms.GroupBox()
        Me._separateDrawMode = New System.Windows.Forms.RadioButton()
        Me._singleDrawMode = New System.Windows.Forms.RadioButton()
        Me._pnlSystenTypeBase = New System.Windows.Forms.Panel()
        Me._pnlSystenType = New System.Windows.Forms.Panel()
        Me._systemTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me._phaseGroup = New System.Windows.Forms.GroupBox()
        Me._threePhaseRadio = New System.Windows.Forms.RadioButton()
        Me._singlePhaseRadio = New System.Windows.Forms.RadioButton()
        Me._pnlProductBase = New System.Windows.Forms.Panel()
        Me._PnlProduct = New System.Windows.Forms.Panel()
        Me._productComboBox = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me._refrigerantGroupBox = New System.Windows.Forms.GroupBox()
        Me._r32Radio = New System.Windows.Forms.RadioButton()
        Me._r410Radio = New System.Windows.Forms.RadioButton()
        Me._remoconUpdateButton = New System.Windows.Forms.Button()
        Me._logoErrPicture = New System.Windows.Forms.PictureBox()
        Me._pathErrPicture = New System.Windows.Forms.PictureBox()
        Me._pathBrowseButton = New System.Windows.Forms.Button()
        Me._defaultPathTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._freqGroupBox = New System.Windows.Forms.GroupBox()
        Me._60HzRadioBtn = New System.Windows.Forms.RadioButton()
        Me._50HzRadioBtn = New System.Windows.Forms.RadioButton()
        Me._logoClearButton = New System.Windows.Forms.Button()
        Me._browseButton = New System.Windows.Forms.Button()
        Me._UserLogoPicture = New System.Windows.Forms.PictureBox()
        Me._projectRefernceTextBox = New System.Windows.Forms.TextBox()
        Me._remoteComboBox = New System.Windows.Forms.ComboBox()
        Me._region2ndComboBox = New System.Windows.Forms.ComboBox()
        Me._preparedTextBox = New System.Windows.Forms.TextBox()
        Me._userLogoTextBox = New System.Windows.Forms.TextBox()
        Me._region1stTextBox = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me._loadMarginLabel = New System.Windows.Forms.Label()
        Me._calculationEseerCheckBox = New System.Windows.Forms.CheckBox()
        Me._pasteIUsCheckBox = New System.Windows.Forms.CheckBox()
        Me._limitOverrideCheckBox = New System.Windows.Forms.CheckBox()
        Me._autoSaveingCheckBox = New System.Windows.Forms.CheckBox()
        Me._tempretureTabPage = New System.Windows.Forms.TabPage()
        Me.TemperatureSetingBox = New System.Windows.Forms.GroupBox()
        Me.PredefinedTemperatureProfilesBox = New System.Windows.Forms.GroupBox()
        Me._designConditionListBox = New System.Windows.Forms.ListBox()
        Me._editProfileButton = New System.Windows.Forms.Button()
        Me.UnitBox = New System.Windows.Forms.GroupBox()
        Me._unitImperialRadioButton = New System.Windows.Forms.RadioButton()
        Me._unitMetricRadioButton = New System.Windows.Forms.RadioButton()
        Me.DesignConditionsBox = New System.Windows.Forms.GroupBox()
        Me._freshAirBox = New System.Windows.Forms.GroupBox()
        Me._afaCoolDBLabel = New System.Windows.Forms.Label()
        Me._afaCDBLabel = New System.Windows.Forms.Label()
        Me._afaCoolDBNumeric = New System.Windows.Forms.NumericUpDown()
        Me._afaCRHLabel = New System.Windows.Forms.Label()
        Me._afaRHLabel = New System.Windows.Forms.Label()
        Me._afaRHNumeric = New System.Windows.Forms.NumericUpDown()
        Me._afaHeatDBLabel = New System.Windows.Forms.Label()
        Me._afaCoolWBLabel = New System.Windows.Forms.Label()
        Me._afaCoolWBNumeric = New System.Windows.Forms.NumericUpDown()
        Me._afaCWBLabel = New System.Windows.Forms.Label()
        Me._afaHeatDBNumeric = New System.Windows.Forms.NumericUpDown()
        Me._afaHDBLabel = New System.Windows.Forms.Label()
        Me._outerBox = New System.Windows.Forms.GroupBox()
        Me._outCoolDBLabel = New System.Windows.Forms.Label()
        Me._outdoorDBLabel = New System.Windows.Forms.Label()
        Me._outHeatWBLabel = New System.Windows.Forms.Label()
        Me._outCoolDBNumeric = New System.Windows.Forms.NumericUpDown()
        Me._outHeatWBNumeric = New System.Windows.Forms.NumericUpDown()
        Me._outdoorWBLabel = New System.Windows.Forms.Label()
        Me._internalBox = New System.Windows.Forms.GroupBox()
        Me._intCoolDBLabel = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me._intCoolWBLabel = New System.Windows.Forms.Label()
        Me._internalWBLabel1 = New System.Windows.Forms.Label()
        Me._intCoolRHLabel = New System.Windows.Forms.Label()
        Me._internalDBLabel1 = New System.Windows.Forms.Label()
        Me._intHeatCBLabel = New System.Windows.Forms.Label()
        Me._internalDBLabel2 = New System.Windows.Forms.Label()
        Me._intCoolDBNumeric = New System.Windows.Forms.NumericUpDown()
        Me._intCoolWBNumeric = New System.Windows.Forms.NumericUpDown()
        Me._intCoolRHNumeric = New System.Windows.Forms.NumericUpDown()
        Me._intHeatDBNumeric = New System.Windows.Forms.NumericUpDown()
        Me._tempResetButton = New System.Windows.Forms.Button()
        Me._unitMeasurementTabPage = New System.Windows.Forms.TabPage()
        Me._unitMeasureGroupBox = New System.Windows.Forms.GroupBox()
        Me._unitSettiongControl1 = New VALVIRIO.SystemDrawing.Model.UnitSettiongControl()
        Me._densityTabPage = New System.Windows.Forms.TabPage()
        Me._densityResetButton = New System.Windows.Forms.Button()
        Me._densityR32UpDown = New System.Windows.Forms.NumericUpDown()
        Me._densityUnitLabel2 = New System.Windows.Forms.Label()
        Me._r32Label = New System.Windows.Forms.Label()
        Me._r410ALabel = New System.Windows.Forms.Label()
        Me._densityR410UpDown = New System.Windows.Forms.NumericUpDown()
        Me._densityLabel = New System.Windows.Forms.Label()
        Me._densityUnitLabel = New System.Windows.Forms.Label()
        Me._langSelectTabPage = New System.Windows.Forms.TabPage()
        Me.Label25 = New System.Windows.Forms.Label()
        Me._languageSelect = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me._dataTypeSelectTabPage = New System.Windows.Forms.TabPage()
        Me.Label13 = New System.Windows.Forms.Label()
        Me._dataTypeGroupBox = New System.Windows.Forms.GroupBox()
        Me._testDataRadioButton = New System.Windows.Forms.RadioButton()
        Me._productionDataRadioButton = New System.Windows.Forms.RadioButton()
        Me._autoNamingTabPage = New System.Windows.Forms.TabPage()
        Me._autoNameAtPreparedByCheckBox = New System.Windows.Forms.CheckBox()
        Me._autoNumberIUPasteCheckBox = New System.Windows.Forms.CheckBox()
        Me._defaultIUNameTextBox = New System.Windows.Forms.TextBox()
        Me._defaultNameLabel = New System.Windows.Forms.Label()
        Me._autoNameIUCreatCheckBox = New System.Windows.Forms.CheckBox()
        Me._pipeFactTabPage = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me._pipeFactorGroup = New System.Windows.Forms.GroupBox()
        Me._pipeFactorCombo = New System.Windows.Forms.ComboBox()
        Me._bottomPanel = New System.Windows.Forms.Panel()
        Me._exportLabel = New System.Windows.Forms.Label()
        Me._exportButton = New System.Windows.Forms.Button()
        Me._importLabel = New System.Windows.Forms.Label()
        Me._importButton = New System.Windows.Forms.Button()
        Me._ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me._mainPanel.SuspendLayout()
        Me._mainTabControl.SuspendLayout()
        Me._appSettingTabPage.SuspendLayout()
        CType(Me._autoSavingNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._loadMarginNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me._drawingGroup.SuspendLayout()
        Me._pnlSystenTypeBase.SuspendLayout()
        Me._pnlSystenType.SuspendLayout()
        Me._phaseGroup.SuspendLayout()
        Me._pnlProductBase.SuspendLayout()
        Me._PnlProduct.SuspendLayout()
        Me._refrigerantGroupBox.SuspendLayout()
        CType(Me._logoErrPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._pathErrPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._freqGroupBox.SuspendLayout()
        CType(Me._UserLogoPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._tempretureTabPage.SuspendLayout()
        Me.TemperatureSetingBox.SuspendLayout()
        Me.PredefinedTemperatureProfilesBox.SuspendLayout()
        Me.UnitBox.SuspendLayout()
        Me.DesignConditionsBox.SuspendLayout()
        Me._freshAirBox.SuspendLayout()
        CType(Me._afaCoolDBNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._afaRHNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._afaCoolWBNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._afaHeatDBNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._outerBox.SuspendLayout()
        CType(Me._outCoolDBNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._outHeatWBNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._internalBox.SuspendLayout()
        CType(Me._intCoolDBNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._intCoolWBNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._intCoolRHNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._intHeatDBNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._unitMeasurementTabPage.SuspendLayout()
        Me._unitMeasureGroupBox.SuspendLayout()
        Me._densityTabPage.SuspendLayout()
        CType(Me._densityR32UpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._densityR410UpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._langSelectTabPage.SuspendLayout()
        Me._dataTypeSelectTabPage.SuspendLayout()
        Me._dataTypeGroupBox.SuspendLayout()
        Me._autoNamingTabPage.SuspendLayout()
        Me._pipeFactTabPage.SuspendLayout()
        Me._pipeFactorGroup.SuspendLayout()
        Me._bottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._okButton.Location = New System.Drawing.Point(616, 36)
        Me._okButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 200
        Me._okButton.Tag = "D0045F0036"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(697, 36)
        Me._cancelButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 201
        Me._cancelButton.Tag = "D0045F0037"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_mainPanel
        '
        Me._mainPanel.Controls.Add(Me._mainTabControl)
        Me._mainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._mainPanel.Location = New System.Drawing.Point(0, 0)
        Me._mainPanel.Name = "_mainPanel"
        Me._mainPanel.Padding = New System.Windows.Forms.Padding(6)
        Me._mainPanel.Size = New System.Drawing.Size(784, 471)
        Me._mainPanel.TabIndex = 4
        '
        '_mainTabControl
        '
        Me._mainTabControl.Controls.Add(Me._appSettingTabPage)
        Me._mainTabControl.Controls.Add(Me._tempretureTabPage)
        Me._mainTabControl.Controls.Add(Me._unitMeasurementTabPage)
        Me._mainTabControl.Controls.Add(Me._densityTabPage)
        Me._mainTabControl.Controls.Add(Me._langSelectTabPage)
        Me._mainTabControl.Controls.Add(Me._dataTypeSelectTabPage)
        Me._mainTabControl.Controls.Add(Me._autoNamingTabPage)
        Me._mainTabControl.Controls.Add(Me._pipeFactTabPage)
        Me._mainTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._mainTabControl.Location = New System.Drawing.Point(6, 6)
        Me._mainTabControl.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._mainTabControl.Name = "_mainTabControl"
        Me._mainTabControl.SelectedIndex = 0
        Me._mainTabControl.Size = New System.Drawing.Size(772, 459)
        Me._mainTabControl.TabIndex = 1
        '
        '_appSettingTabPage
        '
        Me._appSettingTabPage.Controls.Add(Me._loadMarginLabel2)
        Me._appSettingTabPage.Controls.Add(Me.Label7)
        Me._appSettingTabPage.Controls.Add(Me._autoSavingNumericUpDown)
        Me._appSettingTabPage.Controls.Add(Me._loadMarginNumeric)
        Me._appSettingTabPage.Controls.Add(Me.GroupBox1)
        Me._appSettingTabPage.Controls.Add(Me._loadMarginLabel)
        Me._appSettingTabPage.Controls.Add(Me._calculationEseerCheckBox)
        Me._appSettingTabPage.Controls.Add(Me._pasteIUsCheckBox)
        Me._appSettingTabPage.Controls.Add(Me._limitOverrideCheckBox)
        Me._appSettingTabPage.Controls.Add(Me._autoSaveingCheckBox)
        Me._appSettingTabPage.Location = New System.Drawing.Point(4, 24)
        Me._appSettingTabPage.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._appSettingTabPage.Name = "_appSettingTabPage"
        Me._appSettingTabPage.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._appSettingTabPage.Size = New System.Drawing.Size(764, 431)
        Me._appSettingTabPage.TabIndex = 0
        Me._appSettingTabPage.Tag = "D0045F0053"
        Me._appSettingTabPage.Text = "General Settings"
        Me._appSettingTabPage.UseVisualStyleBackColor = True
        '
        '_loadMarginLabel2
        '
        Me._loadMarginLabel2.AutoSize = True
        Me._loadMarginLabel2.Location = New System.Drawing.Point(712, 10)
        Me._loadMarginLabel2.Name = "_loadMarginLabel2"
        Me._loadMarginLabel2.Size = New System.Drawing.Size(18, 15)
        Me._loadMarginLabel2.TabIndex = 19
        Me._loadMarginLabel2.Tag = ""
        Me._loadMarginLabel2.Text = "%"
        Me._loadMarginLabel2.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(204, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(28, 15)
        Me.Label7.TabIndex = 18
        Me.Label7.Tag = "D0045F0040"
        Me.Label7.Text = "min"
        '
        '_autoSavingNumericUpDown
        '
        Me._autoSavingNumericUpDown.Location = New System.Drawing.Point(156, 8)
        Me._autoSavingNumericUpDown.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me._autoSavingNumericUpDown.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me._autoSavingNumericUpDown.Name = "_autoSavingNumericUpDown"
        Me._autoSavingNumericUpDown.Size = New System.Drawing.Size(42, 21)
        Me._autoSavingNumericUpDown.TabIndex = 3
        Me._autoSavingNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._autoSavingNumericUpDown.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        '_loadMarginNumeric
        '
        Me._loadMarginNumeric.Location = New System.Drawing.Point(668, 7)
        Me._loadMarginNumeric.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me._loadMarginNumeric.Name = "_loadMarginNumeric"
        Me._loadMarginNumeric.Size = New System.Drawing.Size(42, 21)
        Me._loadMarginNumeric.TabIndex = 7
        Me._loadMarginNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._loadMarginNumeric.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me._drawingModeLabel)
        Me.GroupBox1.Controls.Add(Me._drawingGroup)
        Me.GroupBox1.Controls.Add(Me._pnlSystenTypeBase)
        Me.GroupBox1.Controls.Add(Me._pnlProductBase)
        Me.GroupBox1.Controls.Add(Me._remoconUpdateButton)
        Me.GroupBox1.Controls.Add(Me._logoErrPicture)
        Me.GroupBox1.Controls.Add(Me._pathErrPicture)
        Me.GroupBox1.Controls.Add(Me._pathBrowseButton)
        Me.GroupBox1.Controls.Add(Me._defaultPathTextBox)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me._freqGroupBox)
        Me.GroupBox1.Controls.Add(Me._logoClearButton)
        Me.GroupBox1.Controls.Add(Me._browseButton)
        Me.GroupBox1.Controls.Add(Me._UserLogoPicture)
        Me.GroupBox1.Controls.Add(Me._projectRefernceTextBox)
        Me.GroupBox1.Controls.Add(Me._remoteComboBox)
        Me.GroupBox1.Controls.Add(Me._region2ndComboBox)
        Me.GroupBox1.Controls.Add(Me._preparedTextBox)
        Me.GroupBox1.Controls.Add(Me._userLogoTextBox)
        Me.GroupBox1.Controls.Add(Me._region1stTextBox)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 52)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(745, 370)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "D0045F0009"
        Me.GroupBox1.Text = "Default Setting"
        '
        '_drawingModeLabel
        '
        Me._drawingModeLabel.AutoSize = True
        Me._drawingModeLabel.Location = New System.Drawing.Point(7, 321)
        Me._drawingModeLabel.Name = "_drawingModeLabel"
        Me._drawingModeLabel.Size = New System.Drawing.Size(88, 15)
        Me._drawingModeLabel.TabIndex = 39
        Me._drawingModeLabel.Tag = "D0045F0061"
        Me._drawingModeLabel.Text = "Drawing mode"
        '
        '_drawingGroup
        '
        Me._drawingGroup.Controls.Add(Me._separateDrawMode)
        Me._drawingGroup.Controls.Add(Me._singleDrawMode)
        Me._drawingGroup.Location = New System.Drawing.Point(10, 329)
        Me._drawingGroup.Name = "_drawingGroup"
        Me._drawingGroup.Size = New System.Drawing.Size(439, 36)
        Me._drawingGroup.TabIndex = 38
        Me._drawingGroup.TabStop = False
        '
        '_separateDrawMode
        '
        Me._separateDrawMode.AutoSize = True
        Me._separateDrawMode.Location = New System.Drawing.Point(200, 12)
        Me._separateDrawMode.Name = "_separateDrawMode"
        Me._separateDrawMode.Size = New System.Drawing.Size(230, 19)
        Me._separateDrawMode.TabIndex = 2
        Me._separateDrawMode.Tag = "D0005F0163"
        Me._separateDrawMode.Text = "Separate Drawing for individual floors"
        Me._separateDrawMode.UseVisualStyleBackColor = True
        '
        '_singleDrawMode
        '
        Me._singleDrawMode.AutoSize = True
        Me._singleDrawMode.Checked = True
        Me._singleDrawMode.Location = New System.Drawing.Point(14, 12)
        Me._singleDrawMode.Name = "_singleDrawMode"
        Me._singleDrawMode.Size = New System.Drawing.Size(176, 19)
        Me._singleDrawMode.TabIndex = 1
        Me._singleDrawMode.TabStop = True
        Me._singleDrawMode.Tag = "D0005F0162"
        Me._singleDrawMode.Text = "Single Drawing for all floors"
        Me._singleDrawMode.UseVisualStyleBackColor = True
        '
        '_pnlSystenTypeBase
        '
        Me._pnlSystenTypeBase.Controls.Add(Me._pnlSystenType)
        Me._pnlSystenTypeBase.Controls.Add(Me._phaseGroup)
        Me._pnlSystenTypeBase.Location = New System.Drawing.Point(6, 106)
        Me._pnlSystenTypeBase.Name = "_pnlSystenTypeBase"
        Me._pnlSystenTypeBase.Size = New System.Drawing.Size(472, 42)
        Me._pnlSystenTypeBase.TabIndex = 7
        '
        '_pnlSystenType
        '
        Me._pnlSystenType.Controls.Add(Me._systemTypeComboBox)
        Me._pnlSystenType.Controls.Add(Me.Label4)
        Me._pnlSystenType.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pnlSystenType.Location = New System.Drawing.Point(0, 0)
        Me._pnlSystenType.Name = "_pnlSystenType"
        Me._pnlSystenType.Size = New System.Drawing.Size(323, 42)
        Me._pnlSystenType.TabIndex = 8
        '
        '_systemTypeComboBox
        '
        Me._systemTypeComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._systemTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._systemTypeComboBox.FormattingEnabled = True
        Me._systemTypeComboBox.Location = New System.Drawing.Point(4, 14)
        Me._systemTypeComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._systemTypeComboBox.Name = "_systemTypeComboBox"
        Me._systemTypeComboBox.Size = New System.Drawing.Size(314, 23)
        Me._systemTypeComboBox.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(1, -1)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(76, 15)
        Me.Label4.TabIndex = 10
        Me.Label4.Tag = "D0045F0014"
        Me.Label4.Text = "System Type"
        '
        '_phaseGroup
        '
        Me._phaseGroup.Controls.Add(Me._threePhaseRadio)
        Me._phaseGroup.Controls.Add(Me._singlePhaseRadio)
        Me._phaseGroup.Dock = System.Windows.Forms.DockStyle.Right
        Me._phaseGroup.Location = New System.Drawing.Point(323, 0)
        Me._phaseGroup.Name = "_phaseGroup"
        Me._phaseGroup.Size = New System.Drawing.Size(149, 42)
        Me._phaseGroup.TabIndex = 9
        Me._phaseGroup.TabStop = False
        Me._phaseGroup.Text = "AC Power Phase"
        Me._phaseGroup.Visible = False
        '
        '_threePhaseRadio
        '
        Me._threePhaseRadio.AutoSize = True
        Me._threePhaseRadio.Location = New System.Drawing.Point(81, 15)
        Me._threePhaseRadio.Name = "_threePhaseRadio"
        Me._threePhaseRadio.Size = New System.Drawing.Size(57, 19)
        Me._threePhaseRadio.TabIndex = 1
        Me._threePhaseRadio.Text = "Three"
        Me._threePhaseRadio.UseVisualStyleBackColor = True
        '
        '_singlePhaseRadio
        '
        Me._singlePhaseRadio.AutoSize = True
        Me._singlePhaseRadio.Checked = True
        Me._singlePhaseRadio.Location = New System.Drawing.Point(13, 15)
        Me._singlePhaseRadio.Name = "_singlePhaseRadio"
        Me._singlePhaseRadio.Size = New System.Drawing.Size(60, 19)
        Me._singlePhaseRadio.TabIndex = 0
        Me._singlePhaseRadio.TabStop = True
        Me._singlePhaseRadio.Text = "Single"
        Me._singlePhaseRadio.UseVisualStyleBackColor = True
        '
        '_pnlProductBase
        '
        Me._pnlProductBase.Controls.Add(Me._PnlProduct)
        Me._pnlProductBase.Controls.Add(Me._refrigerantGroupBox)
        Me._pnlProductBase.Location = New System.Drawing.Point(6, 63)
        Me._pnlProductBase.Name = "_pnlProductBase"
        Me._pnlProductBase.Size = New System.Drawing.Size(472, 42)
        Me._pnlProductBase.TabIndex = 4
        '
        '_PnlProduct
        '
        Me._PnlProduct.Controls.Add(Me._productComboBox)
        Me._PnlProduct.Controls.Add(Me.Label3)
        Me._PnlProduct.Dock = System.Windows.Forms.DockStyle.Fill
        Me._PnlProduct.Location = New System.Drawing.Point(0, 0)
        Me._PnlProduct.Name = "_PnlProduct"
        Me._PnlProduct.Size = New System.Drawing.Size(323, 42)
        Me._PnlProduct.TabIndex = 5
        '
        '_productComboBox
        '
        Me._productComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._productComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._productComboBox.FormattingEnabled = True
        Me._productComboBox.Location = New System.Drawing.Point(4, 14)
        Me._productComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._productComboBox.Name = "_productComboBox"
        Me._productComboBox.Size = New System.Drawing.Size(314, 23)
        Me._productComboBox.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(1, -1)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 15)
        Me.Label3.TabIndex = 6
        Me.Label3.Tag = "D0045F0012"
        Me.Label3.Text = "Product"
        '
        '_refrigerantGroupBox
        '
        Me._refrigerantGroupBox.Controls.Add(Me._r32Radio)
        Me._refrigerantGroupBox.Controls.Add(Me._r410Radio)
        Me._refrigerantGroupBox.Dock = System.Windows.Forms.DockStyle.Right
        Me._refrigerantGroupBox.Location = New System.Drawing.Point(323, 0)
        Me._refrigerantGroupBox.Name = "_refrigerantGroupBox"
        Me._refrigerantGroupBox.Size = New System.Drawing.Size(149, 42)
        Me._refrigerantGroupBox.TabIndex = 6
        Me._refrigerantGroupBox.TabStop = False
        Me._refrigerantGroupBox.Text = "Refrigerant"
        Me._refrigerantGroupBox.Visible = False
        '
        '_r32Radio
        '
        Me._r32Radio.AutoSize = True
        Me._r32Radio.Location = New System.Drawing.Point(81, 15)
        Me._r32Radio.Name = "_r32Radio"
        Me._r32Radio.Size = New System.Drawing.Size(48, 19)
        Me._r32Radio.TabIndex = 1
        Me._r32Radio.Text = "R32"
        Me._r32Radio.UseVisualStyleBackColor = True
        '
        '_r410Radio
        '
        Me._r410Radio.AutoSize = True
        Me._r410Radio.Checked = True
        Me._r410Radio.Location = New System.Drawing.Point(13, 15)
        Me._r410Radio.Name = "_r410Radio"
        Me._r410Radio.Size = New System.Drawing.Size(62, 19)
        Me._r410Radio.TabIndex = 0
        Me._r410Radio.TabStop = True
        Me._r410Radio.Text = "R410A"
        Me._r410Radio.UseVisualStyleBackColor = True
        '
        '_remoconUpdateButton
        '
        Me._remoconUpdateButton.Location = New System.Drawing.Point(378, 161)
        Me._remoconUpdateButton.Name = "_remoconUpdateButton"
        Me._remoconUpdateButton.Size = New System.Drawing.Size(100, 25)
        Me._remoconUpdateButton.TabIndex = 10
        Me._remoconUpdateButton.TabStop = False
        Me._remoconUpdateButton.Tag = "D0006M0003"
        Me._remoconUpdateButton.Text = "uuuppp"
        Me._remoconUpdateButton.UseVisualStyleBackColor = True
        '
        '_logoErrPicture
        '
        Me._logoErrPicture.Image = My.Resources.Resources.exclamation
        Me._logoErrPicture.Location = New System.Drawing.Point(428, 248)
        Me._logoErrPicture.Name = "_logoErrPicture"
        Me._logoErrPicture.Size = New System.Drawing.Size(21, 21)
        Me._logoErrPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._logoErrPicture.TabIndex = 37
        Me._logoErrPicture.TabStop = False
        Me._logoErrPicture.Visible = False
        '
        '_pathErrPicture
        '
        Me._pathErrPicture.Image = My.Resources.Resources.exclamation
        Me._pathErrPicture.Location = New System.Drawing.Point(428, 291)
        Me._pathErrPicture.Name = "_pathErrPicture"
        Me._pathErrPicture.Size = New System.Drawing.Size(21, 21)
        Me._pathErrPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._pathErrPicture.TabIndex = 36
        Me._pathErrPicture.TabStop = False
        Me._pathErrPicture.Visible = False
        '
        '_pathBrowseButton
        '
        Me._pathBrowseButton.Location = New System.Drawing.Point(455, 288)
        Me._pathBrowseButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._pathBrowseButton.Name = "_pathBrowseButton"
        Me._pathBrowseButton.Size = New System.Drawing.Size(24, 25)
        Me._pathBrowseButton.TabIndex = 20
        Me._pathBrowseButton.Tag = ""
        Me._pathBrowseButton.Text = "..."
        Me._pathBrowseButton.UseVisualStyleBackColor = True
        '
        '_defaultPathTextBox
        '
        Me._defaultPathTextBox.Location = New System.Drawing.Point(10, 291)
        Me._defaultPathTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._defaultPathTextBox.MaxLength = 128
        Me._defaultPathTextBox.Name = "_defaultPathTextBox"
        Me._defaultPathTextBox.Size = New System.Drawing.Size(439, 21)
        Me._defaultPathTextBox.TabIndex = 19
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 274)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 15)
        Me.Label1.TabIndex = 18
        Me.Label1.Tag = "D0045F0054"
        Me.Label1.Text = "Default projects path"
        '
        '_freqGroupBox
        '
        Me._freqGroupBox.Controls.Add(Me._60HzRadioBtn)
        Me._freqGroupBox.Controls.Add(Me._50HzRadioBtn)
        Me._freqGroupBox.Location = New System.Drawing.Point(329, 21)
        Me._freqGroupBox.Name = "_freqGroupBox"
        Me._freqGroupBox.Size = New System.Drawing.Size(150, 42)
        Me._freqGroupBox.TabIndex = 3
        Me._freqGroupBox.TabStop = False
        Me._freqGroupBox.Tag = "D0045F0013"
        Me._freqGroupBox.Text = "Frequency"
        '
        '_60HzRadioBtn
        '
        Me._60HzRadioBtn.AutoSize = True
        Me._60HzRadioBtn.Location = New System.Drawing.Point(81, 15)
        Me._60HzRadioBtn.Name = "_60HzRadioBtn"
        Me._60HzRadioBtn.Size = New System.Drawing.Size(53, 19)
        Me._60HzRadioBtn.TabIndex = 1
        Me._60HzRadioBtn.TabStop = True
        Me._60HzRadioBtn.Text = "60Hz"
        Me._60HzRadioBtn.UseVisualStyleBackColor = True
        '
        '_50HzRadioBtn
        '
        Me._50HzRadioBtn.AutoSize = True
        Me._50HzRadioBtn.Location = New System.Drawing.Point(13, 15)
        Me._50HzRadioBtn.Name = "_50HzRadioBtn"
        Me._50HzRadioBtn.Size = New System.Drawing.Size(53, 19)
        Me._50HzRadioBtn.TabIndex = 0
        Me._50HzRadioBtn.TabStop = True
        Me._50HzRadioBtn.Text = "50Hz"
        Me._50HzRadioBtn.UseVisualStyleBackColor = True
        '
        '_logoClearButton
        '
        Me._logoClearButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._logoClearButton.Location = New System.Drawing.Point(629, 272)
        Me._logoClearButton.Name = "_logoClearButton"
        Me._logoClearButton.Size = New System.Drawing.Size(107, 23)
        Me._logoClearButton.TabIndex = 22
        Me._logoClearButton.Tag = "D0045F0055"
        Me._logoClearButton.Text = "Clear User Logo"
        Me._logoClearButton.UseVisualStyleBackColor = True
        '
        '_browseButton
        '
        Me._browseButton.Location = New System.Drawing.Point(455, 245)
        Me._browseButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._browseButton.Name = "_browseButton"
        Me._browseButton.Size = New System.Drawing.Size(24, 25)
        Me._browseButton.TabIndex = 17
        Me._browseButton.Tag = ""
        Me._browseButton.Text = "..."
        Me._browseButton.UseVisualStyleBackColor = True
        '
        '_UserLogoPicture
        '
        Me._UserLogoPicture.BackColor = System.Drawing.Color.Transparent
        Me._UserLogoPicture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._UserLogoPicture.Location = New System.Drawing.Point(486, 49)
        Me._UserLogoPicture.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._UserLogoPicture.Name = "_UserLogoPicture"
        Me._UserLogoPicture.Size = New System.Drawing.Size(250, 220)
        Me._UserLogoPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me._UserLogoPicture.TabIndex = 30
        Me._UserLogoPicture.TabStop = False
        '
        '_projectRefernceTextBox
        '
        Me._projectRefernceTextBox.Location = New System.Drawing.Point(309, 206)
        Me._projectRefernceTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._projectRefernceTextBox.Name = "_projectRefernceTextBox"
        Me._projectRefernceTextBox.Size = New System.Drawing.Size(169, 21)
        Me._projectRefernceTextBox.TabIndex = 14
        '
        '_remoteComboBox
        '
        Me._remoteComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._remoteComboBox.FormattingEnabled = True
        Me._remoteComboBox.Location = New System.Drawing.Point(10, 162)
        Me._remoteComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._remoteComboBox.Name = "_remoteComboBox"
        Me._remoteComboBox.Size = New System.Drawing.Size(362, 23)
        Me._remoteComboBox.TabIndex = 9
        '
        '_region2ndComboBox
        '
        Me._region2ndComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._region2ndComboBox.FormattingEnabled = True
        Me._region2ndComboBox.Location = New System.Drawing.Point(107, 35)
        Me._region2ndComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._region2ndComboBox.Name = "_region2ndComboBox"
        Me._region2ndComboBox.Size = New System.Drawing.Size(216, 23)
        Me._region2ndComboBox.TabIndex = 2
        '
        '_preparedTextBox
        '
        Me._preparedTextBox.Location = New System.Drawing.Point(10, 206)
        Me._preparedTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._preparedTextBox.Name = "_preparedTextBox"
        Me._preparedTextBox.Size = New System.Drawing.Size(293, 21)
        Me._preparedTextBox.TabIndex = 12
        '
        '_userLogoTextBox
        '
        Me._userLogoTextBox.Location = New System.Drawing.Point(10, 248)
        Me._userLogoTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._userLogoTextBox.MaxLength = 255
        Me._userLogoTextBox.Name = "_userLogoTextBox"
        Me._userLogoTextBox.Size = New System.Drawing.Size(439, 21)
        Me._userLogoTextBox.TabIndex = 16
        '
        '_region1stTextBox
        '
        Me._region1stTextBox.BackColor = System.Drawing.SystemColors.Control
        Me._region1stTextBox.Location = New System.Drawing.Point(10, 35)
        Me._region1stTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._region1stTextBox.Name = "_region1stTextBox"
        Me._region1stTextBox.ReadOnly = True
        Me._region1stTextBox.Size = New System.Drawing.Size(92, 21)
        Me._region1stTextBox.TabIndex = 1
        Me._region1stTextBox.Text = "Europe"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(483, 33)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(107, 15)
        Me.Label11.TabIndex = 21
        Me.Label11.Tag = "D0045F0019"
        Me.Label11.Text = "User logo Preview"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(306, 189)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(98, 15)
        Me.Label10.TabIndex = 13
        Me.Label10.Tag = "D0045F0017"
        Me.Label10.Text = "Project Refernce"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(7, 147)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(108, 15)
        Me.Label9.TabIndex = 8
        Me.Label9.Tag = "D0045F0015"
        Me.Label9.Text = "Remote Controller"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 231)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 15)
        Me.Label6.TabIndex = 15
        Me.Label6.Tag = "D0045F0018"
        Me.Label6.Text = "User logo"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 189)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 15)
        Me.Label5.TabIndex = 11
        Me.Label5.Tag = "D0045F0016"
        Me.Label5.Text = "Prepared By"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 15)
        Me.Label2.TabIndex = 0
        Me.Label2.Tag = "D0045F0010"
        Me.Label2.Text = "Region"
        '
        '_loadMarginLabel
        '
        Me._loadMarginLabel.AutoSize = True
        Me._loadMarginLabel.Location = New System.Drawing.Point(480, 9)
        Me._loadMarginLabel.Name = "_loadMarginLabel"
        Me._loadMarginLabel.Size = New System.Drawing.Size(150, 15)
        Me._loadMarginLabel.TabIndex = 6
        Me._loadMarginLabel.Tag = "D0045F0007"
        Me._loadMarginLabel.Text = "Room Loads error margin"
        Me._loadMarginLabel.Visible = False
        '
        '_calculationEseerCheckBox
        '
        Me._calculationEseerCheckBox.AutoSize = True
        Me._calculationEseerCheckBox.Location = New System.Drawing.Point(257, 31)
        Me._calculationEseerCheckBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._calculationEseerCheckBox.Name = "_calculationEseerCheckBox"
        Me._calculationEseerCheckBox.Size = New System.Drawing.Size(169, 19)
        Me._calculationEseerCheckBox.TabIndex = 6
        Me._calculationEseerCheckBox.Tag = "D0045F0008"
        Me._calculationEseerCheckBox.Text = "Calculation ESEER/SCOP"
        Me._calculationEseerCheckBox.UseVisualStyleBackColor = True
        Me._calculationEseerCheckBox.Visible = False
        '
        '_pasteIUsCheckBox
        '
        Me._pasteIUsCheckBox.AutoSize = True
        Me._pasteIUsCheckBox.Location = New System.Drawing.Point(257, 8)
        Me._pasteIUsCheckBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._pasteIUsCheckBox.Name = "_pasteIUsCheckBox"
        Me._pasteIUsCheckBox.Size = New System.Drawing.Size(152, 19)
        Me._pasteIUsCheckBox.TabIndex = 5
        Me._pasteIUsCheckBox.Tag = "D0045F0006"
        Me._pasteIUsCheckBox.Text = "Paste IUs as Individual"
        Me._pasteIUsCheckBox.UseVisualStyleBackColor = True
        Me._pasteIUsCheckBox.Visible = False
        '
        '_limitOverrideCheckBox
        '
        Me._limitOverrideCheckBox.AutoSize = True
        Me._limitOverrideCheckBox.Location = New System.Drawing.Point(19, 31)
        Me._limitOverrideCheckBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._limitOverrideCheckBox.Name = "_limitOverrideCheckBox"
        Me._limitOverrideCheckBox.Size = New System.Drawing.Size(199, 19)
        Me._limitOverrideCheckBox.TabIndex = 4
        Me._limitOverrideCheckBox.Tag = "D0045F0005"
        Me._limitOverrideCheckBox.Text = "Enable Limit override Requests"
        Me._limitOverrideCheckBox.UseVisualStyleBackColor = True
        Me._limitOverrideCheckBox.Visible = False
        '
        '_autoSaveingCheckBox
        '
        Me._autoSaveingCheckBox.AutoSize = True
        Me._autoSaveingCheckBox.Location = New System.Drawing.Point(19, 8)
        Me._autoSaveingCheckBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._autoSaveingCheckBox.Name = "_autoSaveingCheckBox"
        Me._autoSaveingCheckBox.Size = New System.Drawing.Size(131, 19)
        Me._autoSaveingCheckBox.TabIndex = 2
        Me._autoSaveingCheckBox.Tag = "D0045F0003"
        Me._autoSaveingCheckBox.Text = "Enable auto saving"
        Me._autoSaveingCheckBox.UseVisualStyleBackColor = True
        '
        '_tempretureTabPage
        '
        Me._tempretureTabPage.Controls.Add(Me.TemperatureSetingBox)
        Me._tempretureTabPage.Location = New System.Drawing.Point(4, 24)
        Me._tempretureTabPage.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._tempretureTabPage.Name = "_tempretureTabPage"
        Me._tempretureTabPage.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._tempretureTabPage.Size = New System.Drawing.Size(764, 431)
        Me._tempretureTabPage.TabIndex = 1
        Me._tempretureTabPage.Tag = "D0045F0056"
        Me._tempretureTabPage.Text = "Temperature Profile"
        Me._tempretureTabPage.UseVisualStyleBackColor = True
        '
        'TemperatureSetingBox
        '
        Me.TemperatureSetingBox.Controls.Add(Me.PredefinedTemperatureProfilesBox)
        Me.TemperatureSetingBox.Controls.Add(Me.DesignConditionsBox)
        Me.TemperatureSetingBox.Location = New System.Drawing.Point(6, 7)
        Me.TemperatureSetingBox.Name = "TemperatureSetingBox"
        Me.TemperatureSetingBox.Size = New System.Drawing.Size(756, 417)
        Me.TemperatureSetingBox.TabIndex = 1
        Me.TemperatureSetingBox.TabStop = False
        Me.TemperatureSetingBox.Tag = "D0045F0020"
        Me.TemperatureSetingBox.Text = "Temperature Setings"
        '
        'PredefinedTemperatureProfilesBox
        '
        Me.PredefinedTemperatureProfilesBox.Controls.Add(Me._designConditionListBox)
        Me.PredefinedTemperatureProfilesBox.Controls.Add(Me._editProfileButton)
        Me.PredefinedTemperatureProfilesBox.Controls.Add(Me.UnitBox)
        Me.PredefinedTemperatureProfilesBox.Location = New System.Drawing.Point(391, 20)
        Me.PredefinedTemperatureProfilesBox.Name = "PredefinedTemperatureProfilesBox"
        Me.PredefinedTemperatureProfilesBox.Size = New System.Drawing.Size(359, 391)
        Me.PredefinedTemperatureProfilesBox.TabIndex = 17
        Me.PredefinedTemperatureProfilesBox.TabStop = False
        Me.PredefinedTemperatureProfilesBox.Tag = "D0045F0034"
        Me.PredefinedTemperatureProfilesBox.Text = "Predefined Temperature Profiles"
        '
        '_designConditionListBox
        '
        Me._designConditionListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._designConditionListBox.FormattingEnabled = True
        Me._designConditionListBox.IntegralHeight = False
        Me._designConditionListBox.ItemHeight = 15
        Me._designConditionListBox.Items.AddRange(New Object() {"Standard Conditions", "Cold climates Condition"})
        Me._designConditionListBox.Location = New System.Drawing.Point(11, 81)
        Me._designConditionListBox.Name = "_designConditionListBox"
        Me._designConditionListBox.Size = New System.Drawing.Size(336, 299)
        Me._designConditionListBox.TabIndex = 2
        '
        '_editProfileButton
        '
        Me._editProfileButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._editProfileButton.Location = New System.Drawing.Point(11, 48)
        Me._editProfileButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._editProfileButton.Name = "_editProfileButton"
        Me._editProfileButton.Size = New System.Drawing.Size(108, 23)
        Me._editProfileButton.TabIndex = 0
        Me._editProfileButton.Tag = "D0045F0035"
        Me._editProfileButton.Text = "Edit profiles..."
        Me._editProfileButton.UseVisualStyleBackColor = True
        '
        'UnitBox
        '
        Me.UnitBox.Controls.Add(Me._unitImperialRadioButton)
        Me.UnitBox.Controls.Add(Me._unitMetricRadioButton)
        Me.UnitBox.Location = New System.Drawing.Point(134, 20)
        Me.UnitBox.Name = "UnitBox"
        Me.UnitBox.Size = New System.Drawing.Size(213, 51)
        Me.UnitBox.TabIndex = 1
        Me.UnitBox.TabStop = False
        Me.UnitBox.Tag = "D0045F0021"
        Me.UnitBox.Text = "Units"
        '
        '_unitImperialRadioButton
        '
        Me._unitImperialRadioButton.AutoSize = True
        Me._unitImperialRadioButton.Location = New System.Drawing.Point(104, 22)
        Me._unitImperialRadioButton.Name = "_unitImperialRadioButton"
        Me._unitImperialRadioButton.Size = New System.Drawing.Size(91, 19)
        Me._unitImperialRadioButton.TabIndex = 3
        Me._unitImperialRadioButton.TabStop = True
        Me._unitImperialRadioButton.Tag = "D0045F0023"
        Me._unitImperialRadioButton.Text = "Imperial(゜F)"
        Me._unitImperialRadioButton.UseVisualStyleBackColor = True
        '
        '_unitMetricRadioButton
        '
        Me._unitMetricRadioButton.AutoSize = True
        Me._unitMetricRadioButton.Location = New System.Drawing.Point(18, 22)
        Me._unitMetricRadioButton.Name = "_unitMetricRadioButton"
        Me._unitMetricRadioButton.Size = New System.Drawing.Size(80, 19)
        Me._unitMetricRadioButton.TabIndex = 2
        Me._unitMetricRadioButton.TabStop = True
        Me._unitMetricRadioButton.Tag = "D0045F0022"
        Me._unitMetricRadioButton.Text = "Metric(゜C)"
        Me._unitMetricRadioButton.UseVisualStyleBackColor = True
        '
        'DesignConditionsBox
        '
        Me.DesignConditionsBox.Controls.Add(Me._freshAirBox)
        Me.DesignConditionsBox.Controls.Add(Me._outerBox)
        Me.DesignConditionsBox.Controls.Add(Me._internalBox)
        Me.DesignConditionsBox.Controls.Add(Me._tempResetButton)
        Me.DesignConditionsBox.Location = New System.Drawing.Point(6, 15)
        Me.DesignConditionsBox.Name = "DesignConditionsBox"
        Me.DesignConditionsBox.Size = New System.Drawing.Size(379, 396)
        Me.DesignConditionsBox.TabIndex = 4
        Me.DesignConditionsBox.TabStop = False
        Me.DesignConditionsBox.Tag = "D0045F0024"
        Me.DesignConditionsBox.Text = "Design Conditions"
        '
        '_freshAirBox
        '
        Me._freshAirBox.Controls.Add(Me._afaCoolDBLabel)
        Me._freshAirBox.Controls.Add(Me._afaCDBLabel)
        Me._freshAirBox.Controls.Add(Me._afaCoolDBNumeric)
        Me._freshAirBox.Controls.Add(Me._afaCRHLabel)
        Me._freshAirBox.Controls.Add(Me._afaRHLabel)
        Me._freshAirBox.Controls.Add(Me._afaRHNumeric)
        Me._freshAirBox.Controls.Add(Me._afaHeatDBLabel)
        Me._freshAirBox.Controls.Add(Me._afaCoolWBLabel)
        Me._freshAirBox.Controls.Add(Me._afaCoolWBNumeric)
        Me._freshAirBox.Controls.Add(Me._afaCWBLabel)
        Me._freshAirBox.Controls.Add(Me._afaHeatDBNumeric)
        Me._freshAirBox.Controls.Add(Me._afaHDBLabel)
        Me._freshAirBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._freshAirBox.Location = New System.Drawing.Point(19, 230)
        Me._freshAirBox.Name = "_freshAirBox"
        Me._freshAirBox.Size = New System.Drawing.Size(343, 123)
        Me._freshAirBox.TabIndex = 2
        Me._freshAirBox.TabStop = False
        Me._freshAirBox.Text = "All Fresh Air Intake :  Outside Air Supply"
        '
        '_afaCoolDBLabel
        '
        Me._afaCoolDBLabel.AutoSize = True
        Me._afaCoolDBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaCoolDBLabel.Location = New System.Drawing.Point(50, 20)
        Me._afaCoolDBLabel.Name = "_afaCoolDBLabel"
        Me._afaCoolDBLabel.Size = New System.Drawing.Size(99, 15)
        Me._afaCoolDBLabel.TabIndex = 46
        Me._afaCoolDBLabel.Tag = "D0034F0007"
        Me._afaCoolDBLabel.Text = "Cooling Dry Bulb"
        '
        '_afaCDBLabel
        '
        Me._afaCDBLabel.AutoSize = True
        Me._afaCDBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaCDBLabel.Location = New System.Drawing.Point(285, 20)
        Me._afaCDBLabel.Name = "_afaCDBLabel"
        Me._afaCDBLabel.Size = New System.Drawing.Size(21, 15)
        Me._afaCDBLabel.TabIndex = 47
        Me._afaCDBLabel.Tag = "D0020F0032"
        Me._afaCDBLabel.Text = "°C"
        '
        '_afaCoolDBNumeric
        '
        Me._afaCoolDBNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaCoolDBNumeric.Location = New System.Drawing.Point(230, 17)
        Me._afaCoolDBNumeric.Maximum = New Decimal(New Integer() {_conditionMax, 0, 0, 0})
        Me._afaCoolDBNumeric.Minimum = New Decimal(New Integer() {_conditionMax, 0, 0, -2147483648})
        Me._afaCoolDBNumeric.Name = "_afaCoolDBNumeric"
        Me._afaCoolDBNumeric.Size = New System.Drawing.Size(55, 21)
        Me._afaCoolDBNumeric.TabIndex = 45
        Me._afaCoolDBNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_afaCRHLabel
        '
        Me._afaCRHLabel.AutoSize = True
        Me._afaCRHLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaCRHLabel.Location = New System.Drawing.Point(288, 68)
        Me._afaCRHLabel.Name = "_afaCRHLabel"
        Me._afaCRHLabel.Size = New System.Drawing.Size(18, 15)
        Me._afaCRHLabel.TabIndex = 44
        Me._afaCRHLabel.Tag = "D0020F0033"
        Me._afaCRHLabel.Text = "%"
        '
        '_afaRHLabel
        '
        Me._afaRHLabel.AutoSize = True
        Me._afaRHLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaRHLabel.Location = New System.Drawing.Point(50, 67)
        Me._afaRHLabel.Name = "_afaRHLabel"
        Me._afaRHLabel.Size = New System.Drawing.Size(148, 15)
        Me._afaRHLabel.TabIndex = 43
        Me._afaRHLabel.Tag = "D0081F0018"
        Me._afaRHLabel.Text = "Cooling Relative Humidity"
        '
        '_afaRHNumeric
        '
        Me._afaRHNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaRHNumeric.Location = New System.Drawing.Point(230, 65)
        Me._afaRHNumeric.Maximum = New Decimal(New Integer() {_conditionMax, 0, 0, 0})
        Me._afaRHNumeric.Name = "_afaRHNumeric"
        Me._afaRHNumeric.Size = New System.Drawing.Size(55, 21)
        Me._afaRHNumeric.TabIndex = 42
        Me._afaRHNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_afaHeatDBLabel
        '
        Me._afaHeatDBLabel.AutoSize = True
        Me._afaHeatDBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaHeatDBLabel.Location = New System.Drawing.Point(50, 94)
        Me._afaHeatDBLabel.Name = "_afaHeatDBLabel"
        Me._afaHeatDBLabel.Size = New System.Drawing.Size(99, 15)
        Me._afaHeatDBLabel.TabIndex = 9
        Me._afaHeatDBLabel.Tag = "D0034F0012"
        Me._afaHeatDBLabel.Text = "Heating Dry Bulb"
        '
        '_afaCoolWBLabel
        '
        Me._afaCoolWBLabel.AutoSize = True
        Me._afaCoolWBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaCoolWBLabel.Location = New System.Drawing.Point(50, 43)
        Me._afaCoolWBLabel.Name = "_afaCoolWBLabel"
        Me._afaCoolWBLabel.Size = New System.Drawing.Size(102, 15)
        Me._afaCoolWBLabel.TabIndex = 8
        Me._afaCoolWBLabel.Tag = "D0034F0010"
        Me._afaCoolWBLabel.Text = "Cooling Wet Bulb"
        '
        '_afaCoolWBNumeric
        '
        Me._afaCoolWBNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaCoolWBNumeric.Location = New System.Drawing.Point(230, 41)
        Me._afaCoolWBNumeric.Maximum = New Decimal(New Integer() {_conditionMax, 0, 0, 0})
        Me._afaCoolWBNumeric.Minimum = New Decimal(New Integer() {_conditionMax, 0, 0, -2147483648})
        Me._afaCoolWBNumeric.Name = "_afaCoolWBNumeric"
        Me._afaCoolWBNumeric.Size = New System.Drawing.Size(55, 21)
        Me._afaCoolWBNumeric.TabIndex = 0
        Me._afaCoolWBNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._afaCoolWBNumeric.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_afaCWBLabel
        '
        Me._afaCWBLabel.AutoSize = True
        Me._afaCWBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaCWBLabel.Location = New System.Drawing.Point(285, 44)
        Me._afaCWBLabel.Name = "_afaCWBLabel"
        Me._afaCWBLabel.Size = New System.Drawing.Size(21, 15)
        Me._afaCWBLabel.TabIndex = 27
        Me._afaCWBLabel.Tag = "D0020F0032"
        Me._afaCWBLabel.Text = "°C"
        '
        '_afaHeatDBNumeric
        '
        Me._afaHeatDBNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaHeatDBNumeric.Location = New System.Drawing.Point(230, 92)
        Me._afaHeatDBNumeric.Maximum = New Decimal(New Integer() {_conditionMax, 0, 0, 0})
        Me._afaHeatDBNumeric.Minimum = New Decimal(New Integer() {_conditionMax, 0, 0, -2147483648})
        Me._afaHeatDBNumeric.Name = "_afaHeatDBNumeric"
        Me._afaHeatDBNumeric.Size = New System.Drawing.Size(55, 21)
        Me._afaHeatDBNumeric.TabIndex = 1
        Me._afaHeatDBNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._afaHeatDBNumeric.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_afaHDBLabel
        '
        Me._afaHDBLabel.AutoSize = True
        Me._afaHDBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaHDBLabel.Location = New System.Drawing.Point(285, 95)
        Me._afaHDBLabel.Name = "_afaHDBLabel"
        Me._afaHDBLabel.Size = New System.Drawing.Size(21, 15)
        Me._afaHDBLabel.TabIndex = 26
        Me._afaHDBLabel.Tag = "D0020F0032"
        Me._afaHDBLabel.Text = "°C"
        '
        '_outerBox
        '
        Me._outerBox.Controls.Add(Me._outCoolDBLabel)
        Me._outerBox.Controls.Add(Me._outdoorDBLabel)
        Me._outerBox.Controls.Add(Me._outHeatWBLabel)
        Me._outerBox.Controls.Add(Me._outCoolDBNumeric)
        Me._outerBox.Controls.Add(Me._outHeatWBNumeric)
        Me._outerBox.Controls.Add(Me._outdoorWBLabel)
        Me._outerBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outerBox.Location = New System.Drawing.Point(19, 148)
        Me._outerBox.Name = "_outerBox"
        Me._outerBox.Size = New System.Drawing.Size(343, 77)
        Me._outerBox.TabIndex = 1
        Me._outerBox.TabStop = False
        Me._outerBox.Tag = "D0045F0033"
        Me._outerBox.Text = "Outdoors"
        '
        '_outCoolDBLabel
        '
        Me._outCoolDBLabel.AutoSize = True
        Me._outCoolDBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outCoolDBLabel.Location = New System.Drawing.Point(50, 20)
        Me._outCoolDBLabel.Name = "_outCoolDBLabel"
        Me._outCoolDBLabel.Size = New System.Drawing.Size(99, 15)
        Me._outCoolDBLabel.TabIndex = 7
        Me._outCoolDBLabel.Tag = "D0034F0007"
        Me._outCoolDBLabel.Text = "Cooling Dry Bulb"
        '
        '_outdoorDBLabel
        '
        Me._outdoorDBLabel.AutoSize = True
        Me._outdoorDBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outdoorDBLabel.Location = New System.Drawing.Point(285, 21)
        Me._outdoorDBLabel.Name = "_outdoorDBLabel"
        Me._outdoorDBLabel.Size = New System.Drawing.Size(21, 15)
        Me._outdoorDBLabel.TabIndex = 33
        Me._outdoorDBLabel.Tag = "D0020F0032"
        Me._outdoorDBLabel.Text = "°C"
        '
        '_outHeatWBLabel
        '
        Me._outHeatWBLabel.AutoSize = True
        Me._outHeatWBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outHeatWBLabel.Location = New System.Drawing.Point(50, 48)
        Me._outHeatWBLabel.Name = "_outHeatWBLabel"
        Me._outHeatWBLabel.Size = New System.Drawing.Size(102, 15)
        Me._outHeatWBLabel.TabIndex = 8
        Me._outHeatWBLabel.Tag = "D0081F0019"
        Me._outHeatWBLabel.Text = "Heating Wet Bulb"
        '
        '_outCoolDBNumeric
        '
        Me._outCoolDBNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outCoolDBNumeric.Location = New System.Drawing.Point(230, 18)
        Me._outCoolDBNumeric.Maximum = New Decimal(New Integer() {_conditionMax, 0, 0, 0})
        Me._outCoolDBNumeric.Minimum = New Decimal(New Integer() {_conditionMax, 0, 0, -2147483648})
        Me._outCoolDBNumeric.Name = "_outCoolDBNumeric"
        Me._outCoolDBNumeric.Size = New System.Drawing.Size(55, 21)
        Me._outCoolDBNumeric.TabIndex = 0
        Me._outCoolDBNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._outCoolDBNumeric.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_outHeatWBNumeric
        '
        Me._outHeatWBNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outHeatWBNumeric.Location = New System.Drawing.Point(230, 45)
        Me._outHeatWBNumeric.Maximum = New Decimal(New Integer() {_conditionMax, 0, 0, 0})
        Me._outHeatWBNumeric.Minimum = New Decimal(New Integer() {_conditionMax, 0, 0, -2147483648})
        Me._outHeatWBNumeric.Name = "_outHeatWBNumeric"
        Me._outHeatWBNumeric.Size = New System.Drawing.Size(55, 21)
        Me._outHeatWBNumeric.TabIndex = 1
        Me._outHeatWBNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._outHeatWBNumeric.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_outdoorWBLabel
        '
        Me._outdoorWBLabel.AutoSize = True
        Me._outdoorWBLabel.BackColor = System.Drawing.Color.Transparent
        Me._outdoorWBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outdoorWBLabel.Location = New System.Drawing.Point(285, 48)
        Me._outdoorWBLabel.Name = "_outdoorWBLabel"
        Me._outdoorWBLabel.Size = New System.Drawing.Size(21, 15)
        Me._outdoorWBLabel.TabIndex = 24
        Me._outdoorWBLabel.Tag = "D0020F0032"
        Me._outdoorWBLabel.Text = "°C"
        '
        '_internalBox
        '
        Me._internalBox.Controls.Add(Me._intCoolDBLabel)
        Me._internalBox.Controls.Add(Me.Label8)
        Me._internalBox.Controls.Add(Me._intCoolWBLabel)
        Me._internalBox.Controls.Add(Me._internalWBLabel1)
        Me._internalBox.Controls.Add(Me._intCoolRHLabel)
        Me._internalBox.Controls.Add(Me._internalDBLabel1)
        Me._internalBox.Controls.Add(Me._intHeatCBLabel)
        Me._internalBox.Controls.Add(Me._internalDBLabel2)
        Me._internalBox.Controls.Add(Me._intCoolDBNumeric)
        Me._internalBox.Controls.Add(Me._intCoolWBNumeric)
        Me._internalBox.Controls.Add(Me._intCoolRHNumeric)
        Me._internalBox.Controls.Add(Me._intHeatDBNumeric)
        Me._internalBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._internalBox.Location = New System.Drawing.Point(19, 20)
        Me._internalBox.Name = "_internalBox"
        Me._internalBox.Size = New System.Drawing.Size(343, 123)
        Me._internalBox.TabIndex = 0
        Me._internalBox.TabStop = False
        Me._internalBox.Tag = "D0045F0025"
        Me._internalBox.Text = "Internals"
        '
        '_intCoolDBLabel
        '
        Me._intCoolDBLabel.AutoSize = True
        Me._intCoolDBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intCoolDBLabel.Location = New System.Drawing.Point(50, 20)
        Me._intCoolDBLabel.Name = "_intCoolDBLabel"
        Me._intCoolDBLabel.Size = New System.Drawing.Size(99, 15)
        Me._intCoolDBLabel.TabIndex = 10
        Me._intCoolDBLabel.Tag = "D0034F0007"
        Me._intCoolDBLabel.Text = "Cooling Dry Bulb"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(288, 68)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(18, 15)
        Me.Label8.TabIndex = 32
        Me.Label8.Tag = "D0020F0033"
        Me.Label8.Text = "%"
        '
        '_intCoolWBLabel
        '
        Me._intCoolWBLabel.AutoSize = True
        Me._intCoolWBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intCoolWBLabel.Location = New System.Drawing.Point(50, 43)
        Me._intCoolWBLabel.Name = "_intCoolWBLabel"
        Me._intCoolWBLabel.Size = New System.Drawing.Size(102, 15)
        Me._intCoolWBLabel.TabIndex = 11
        Me._intCoolWBLabel.Tag = "D0034F0010"
        Me._intCoolWBLabel.Text = "Cooling Wet Bulb"
        '
        '_internalWBLabel1
        '
        Me._internalWBLabel1.AutoSize = True
        Me._internalWBLabel1.BackColor = System.Drawing.Color.Transparent
        Me._internalWBLabel1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._internalWBLabel1.Location = New System.Drawing.Point(285, 44)
        Me._internalWBLabel1.Name = "_internalWBLabel1"
        Me._internalWBLabel1.Size = New System.Drawing.Size(21, 15)
        Me._internalWBLabel1.TabIndex = 31
        Me._internalWBLabel1.Tag = "D0020F0032"
        Me._internalWBLabel1.Text = "°C"
        '
        '_intCoolRHLabel
        '
        Me._intCoolRHLabel.AutoSize = True
        Me._intCoolRHLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intCoolRHLabel.Location = New System.Drawing.Point(50, 67)
        Me._intCoolRHLabel.Name = "_intCoolRHLabel"
        Me._intCoolRHLabel.Size = New System.Drawing.Size(148, 15)
        Me._intCoolRHLabel.TabIndex = 12
        Me._intCoolRHLabel.Tag = "D0081F0018"
        Me._intCoolRHLabel.Text = "Cooling Relative Humidity"
        '
        '_internalDBLabel1
        '
        Me._internalDBLabel1.AutoSize = True
        Me._internalDBLabel1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._internalDBLabel1.Location = New System.Drawing.Point(285, 20)
        Me._internalDBLabel1.Name = "_internalDBLabel1"
        Me._internalDBLabel1.Size = New System.Drawing.Size(21, 15)
        Me._internalDBLabel1.TabIndex = 30
        Me._internalDBLabel1.Tag = "D0020F0032"
        Me._internalDBLabel1.Text = "°C"
        '
        '_intHeatCBLabel
        '
        Me._intHeatCBLabel.AutoSize = True
        Me._intHeatCBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intHeatCBLabel.Location = New System.Drawing.Point(50, 94)
        Me._intHeatCBLabel.Name = "_intHeatCBLabel"
        Me._intHeatCBLabel.Size = New System.Drawing.Size(96, 15)
        Me._intHeatCBLabel.TabIndex = 13
        Me._intHeatCBLabel.Tag = "D0034F0012"
        Me._intHeatCBLabel.Text = "Heating DryBulb"
        '
        '_internalDBLabel2
        '
        Me._internalDBLabel2.AutoSize = True
        Me._internalDBLabel2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._internalDBLabel2.Location = New System.Drawing.Point(285, 95)
        Me._internalDBLabel2.Name = "_internalDBLabel2"
        Me._internalDBLabel2.Size = New System.Drawing.Size(21, 15)
        Me._internalDBLabel2.TabIndex = 23
        Me._internalDBLabel2.Tag = "D0020F0032"
        Me._internalDBLabel2.Text = "°C"
        '
        '_intCoolDBNumeric
        '
        Me._intCoolDBNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intCoolDBNumeric.Location = New System.Drawing.Point(230, 17)
        Me._intCoolDBNumeric.Maximum = New Decimal(New Integer() {_conditionMax, 0, 0, 0})
        Me._intCoolDBNumeric.Minimum = New Decimal(New Integer() {_conditionMax, 0, 0, -2147483648})
        Me._intCoolDBNumeric.Name = "_intCoolDBNumeric"
        Me._intCoolDBNumeric.Size = New System.Drawing.Size(55, 21)
        Me._intCoolDBNumeric.TabIndex = 0
        Me._intCoolDBNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_intCoolWBNumeric
        '
        Me._intCoolWBNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intCoolWBNumeric.Location = New System.Drawing.Point(230, 41)
        Me._intCoolWBNumeric.Maximum = New Decimal(New Integer() {_conditionMax, 0, 0, 0})
        Me._intCoolWBNumeric.Minimum = New Decimal(New Integer() {_conditionMax, 0, 0, -2147483648})
        Me._intCoolWBNumeric.Name = "_intCoolWBNumeric"
        Me._intCoolWBNumeric.Size = New System.Drawing.Size(55, 21)
        Me._intCoolWBNumeric.TabIndex = 1
        Me._intCoolWBNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._intCoolWBNumeric.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_intCoolRHNumeric
        '
        Me._intCoolRHNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intCoolRHNumeric.Location = New System.Drawing.Point(230, 65)
        Me._intCoolRHNumeric.Maximum = New Decimal(New Integer() {_conditionMax, 0, 0, 0})
        Me._intCoolRHNumeric.Name = "_intCoolRHNumeric"
        Me._intCoolRHNumeric.Size = New System.Drawing.Size(55, 21)
        Me._intCoolRHNumeric.TabIndex = 2
        Me._intCoolRHNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_intHeatDBNumeric
        '
        Me._intHeatDBNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intHeatDBNumeric.Location = New System.Drawing.Point(230, 92)
        Me._intHeatDBNumeric.Maximum = New Decimal(New Integer() {_conditionMax, 0, 0, 0})
        Me._intHeatDBNumeric.Minimum = New Decimal(New Integer() {_conditionMax, 0, 0, -2147483648})
        Me._intHeatDBNumeric.Name = "_intHeatDBNumeric"
        Me._intHeatDBNumeric.Size = New System.Drawing.Size(55, 21)
        Me._intHeatDBNumeric.TabIndex = 3
        Me._intHeatDBNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._intHeatDBNumeric.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_tempResetButton
        '
        Me._tempResetButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._tempResetButton.Location = New System.Drawing.Point(240, 360)
        Me._tempResetButton.Name = "_tempResetButton"
        Me._tempResetButton.Size = New System.Drawing.Size(123, 23)
        Me._tempResetButton.TabIndex = 3
        Me._tempResetButton.Tag = "D0005F0083"
        Me._tempResetButton.Text = "Reset Default"
        Me._tempResetButton.UseVisualStyleBackColor = True
        '
        '_unitMeasurementTabPage
        '
        Me._unitMeasurementTabPage.Controls.Add(Me._unitMeasureGroupBox)
        Me._unitMeasurementTabPage.Location = New System.Drawing.Point(4, 24)
        Me._unitMeasurementTabPage.Name = "_unitMeasurementTabPage"
        Me._unitMeasurementTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._unitMeasurementTabPage.Size = New System.Drawing.Size(764, 431)
        Me._unitMeasurementTabPage.TabIndex = 2
        Me._unitMeasurementTabPage.Tag = "D0005F0121"
        Me._unitMeasurementTabPage.Text = "Unit of Measurement"
        Me._unitMeasurementTabPage.UseVisualStyleBackColor = True
        '
        '_unitMeasureGroupBox
        '
        Me._unitMeasureGroupBox.Controls.Add(Me._unitSettiongControl1)
        Me._unitMeasureGroupBox.Location = New System.Drawing.Point(6, 6)
        Me._unitMeasureGroupBox.Name = "_unitMeasureGroupBox"
        Me._unitMeasureGroupBox.Size = New System.Drawing.Size(435, 356)
        Me._unitMeasureGroupBox.TabIndex = 5
        Me._unitMeasureGroupBox.TabStop = False
        Me._unitMeasureGroupBox.Tag = "D0005F0121"
        Me._unitMeasureGroupBox.Text = "Unit of Measurement"
        '
        '_unitSettiongControl1
        '
        Me._unitSettiongControl1.Location = New System.Drawing.Point(10, 21)
        Me._unitSettiongControl1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._unitSettiongControl1.Name = "_unitSettiongControl1"
        Me._unitSettiongControl1.Size = New System.Drawing.Size(414, 324)
        Me._unitSettiongControl1.TabIndex = 0
        '
        '_densityTabPage
        '
        Me._densityTabPage.Controls.Add(Me._densityResetButton)
        Me._densityTabPage.Controls.Add(Me._densityR32UpDown)
        Me._densityTabPage.Controls.Add(Me._densityUnitLabel2)
        Me._densityTabPage.Controls.Add(Me._r32Label)
        Me._densityTabPage.Controls.Add(Me._r410ALabel)
        Me._densityTabPage.Controls.Add(Me._densityR410UpDown)
        Me._densityTabPage.Controls.Add(Me._densityLabel)
        Me._densityTabPage.Controls.Add(Me._densityUnitLabel)
        Me._densityTabPage.Location = New System.Drawing.Point(4, 24)
        Me._densityTabPage.Name = "_densityTabPage"
        Me._densityTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._densityTabPage.Size = New System.Drawing.Size(764, 431)
        Me._densityTabPage.TabIndex = 4
        Me._densityTabPage.Tag = "D0045F0045"
        Me._densityTabPage.Text = "Ld"
        Me._densityTabPage.UseVisualStyleBackColor = True
        '
        '_densityResetButton
        '
        Me._densityResetButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._densityResetButton.Location = New System.Drawing.Point(171, 116)
        Me._densityResetButton.Name = "_densityResetButton"
        Me._densityResetButton.Size = New System.Drawing.Size(120, 23)
        Me._densityResetButton.TabIndex = 7
        Me._densityResetButton.Tag = "D0005F0083"
        Me._densityResetButton.Text = "Reset "
        Me._densityResetButton.UseVisualStyleBackColor = True
        '
        '_densityR32UpDown
        '
        Me._densityR32UpDown.DecimalPlaces = 3
        Me._densityR32UpDown.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me._densityR32UpDown.Location = New System.Drawing.Point(171, 74)
        Me._densityR32UpDown.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me._densityR32UpDown.Name = "_densityR32UpDown"
        Me._densityR32UpDown.Size = New System.Drawing.Size(80, 21)
        Me._densityR32UpDown.TabIndex = 5
        Me._densityR32UpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_densityUnitLabel2
        '
        Me._densityUnitLabel2.AutoSize = True
        Me._densityUnitLabel2.Location = New System.Drawing.Point(250, 76)
        Me._densityUnitLabel2.Name = "_densityUnitLabel2"
        Me._densityUnitLabel2.Size = New System.Drawing.Size(41, 15)
        Me._densityUnitLabel2.TabIndex = 6
        Me._densityUnitLabel2.Text = "kg/m3"
        '
        '_r32Label
        '
        Me._r32Label.AutoSize = True
        Me._r32Label.Location = New System.Drawing.Point(29, 76)
        Me._r32Label.Name = "_r32Label"
        Me._r32Label.Size = New System.Drawing.Size(25, 15)
        Me._r32Label.TabIndex = 4
        Me._r32Label.Text = "r32"
        '
        '_r410ALabel
        '
        Me._r410ALabel.AutoSize = True
        Me._r410ALabel.Location = New System.Drawing.Point(29, 44)
        Me._r410ALabel.Name = "_r410ALabel"
        Me._r410ALabel.Size = New System.Drawing.Size(136, 15)
        Me._r410ALabel.TabIndex = 3
        Me._r410ALabel.Text = "Refrigerant Type R410A"
        '
        '_densityR410UpDown
        '
        Me._densityR410UpDown.DecimalPlaces = 3
        Me._densityR410UpDown.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me._densityR410UpDown.Location = New System.Drawing.Point(171, 42)
        Me._densityR410UpDown.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me._densityR410UpDown.Name = "_densityR410UpDown"
        Me._densityR410UpDown.Size = New System.Drawing.Size(80, 21)
        Me._densityR410UpDown.TabIndex = 1
        Me._densityR410UpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_densityLabel
        '
        Me._densityLabel.AutoSize = True
        Me._densityLabel.Location = New System.Drawing.Point(16, 23)
        Me._densityLabel.Name = "_densityLabel"
        Me._densityLabel.Size = New System.Drawing.Size(40, 15)
        Me._densityLabel.TabIndex = 0
        Me._densityLabel.Tag = "D0045F0046"
        Me._densityLabel.Text = "Limit :"
        '
        '_densityUnitLabel
        '
        Me._densityUnitLabel.AutoSize = True
        Me._densityUnitLabel.Location = New System.Drawing.Point(250, 44)
        Me._densityUnitLabel.Name = "_densityUnitLabel"
        Me._densityUnitLabel.Size = New System.Drawing.Size(41, 15)
        Me._densityUnitLabel.TabIndex = 2
        Me._densityUnitLabel.Text = "kg/m3"
        '
        '_langSelectTabPage
        '
        Me._langSelectTabPage.Controls.Add(Me.Label25)
        Me._langSelectTabPage.Controls.Add(Me._languageSelect)
        Me._langSelectTabPage.Controls.Add(Me.Label12)
        Me._langSelectTabPage.Location = New System.Drawing.Point(4, 24)
        Me._langSelectTabPage.Name = "_langSelectTabPage"
        Me._langSelectTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._langSelectTabPage.Size = New System.Drawing.Size(764, 431)
        Me._langSelectTabPage.TabIndex = 3
        Me._langSelectTabPage.Tag = "D0045F0043"
        Me._langSelectTabPage.Text = "Language "
        Me._langSelectTabPage.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(102, 52)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(210, 15)
        Me.Label25.TabIndex = 15
        Me.Label25.Tag = "D0045F0044"
        Me.Label25.Text = "* It takes effct after restart application."
        '
        '_languageSelect
        '
        Me._languageSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._languageSelect.FormattingEnabled = True
        Me._languageSelect.Location = New System.Drawing.Point(105, 14)
        Me._languageSelect.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._languageSelect.Name = "_languageSelect"
        Me._languageSelect.Size = New System.Drawing.Size(146, 23)
        Me._languageSelect.TabIndex = 14
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(17, 17)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(66, 15)
        Me.Label12.TabIndex = 13
        Me.Label12.Tag = "L0001F0011"
        Me.Label12.Text = "Language:"
        '
        '_dataTypeSelectTabPage
        '
        Me._dataTypeSelectTabPage.Controls.Add(Me.Label13)
        Me._dataTypeSelectTabPage.Controls.Add(Me._dataTypeGroupBox)
        Me._dataTypeSelectTabPage.Location = New System.Drawing.Point(4, 24)
        Me._dataTypeSelectTabPage.Name = "_dataTypeSelectTabPage"
        Me._dataTypeSelectTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._dataTypeSelectTabPage.Size = New System.Drawing.Size(764, 431)
        Me._dataTypeSelectTabPage.TabIndex = 5
        Me._dataTypeSelectTabPage.Tag = "D0045F0048"
        Me._dataTypeSelectTabPage.Text = "Data Type"
        Me._dataTypeSelectTabPage.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(22, 59)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(210, 15)
        Me.Label13.TabIndex = 16
        Me.Label13.Tag = "D0045F0044"
        Me.Label13.Text = "* It takes effct after restart application."
        '
        '_dataTypeGroupBox
        '
        Me._dataTypeGroupBox.Controls.Add(Me._testDataRadioButton)
        Me._dataTypeGroupBox.Controls.Add(Me._productionDataRadioButton)
        Me._dataTypeGroupBox.Location = New System.Drawing.Point(6, 6)
        Me._dataTypeGroupBox.Name = "_dataTypeGroupBox"
        Me._dataTypeGroupBox.Size = New System.Drawing.Size(226, 42)
        Me._dataTypeGroupBox.TabIndex = 2
        Me._dataTypeGroupBox.TabStop = False
        Me._dataTypeGroupBox.Tag = "D0045F0048"
        Me._dataTypeGroupBox.Text = "Data Type"
        '
        '_testDataRadioButton
        '
        Me._testDataRadioButton.AutoSize = True
        Me._testDataRadioButton.Location = New System.Drawing.Point(134, 15)
        Me._testDataRadioButton.Name = "_testDataRadioButton"
        Me._testDataRadioButton.Size = New System.Drawing.Size(75, 19)
        Me._testDataRadioButton.TabIndex = 3
        Me._testDataRadioButton.Tag = "D0045F0050"
        Me._testDataRadioButton.Text = "Test data"
        Me._testDataRadioButton.UseVisualStyleBackColor = True
        '
        '_productionDataRadioButton
        '
        Me._productionDataRadioButton.AutoSize = True
        Me._productionDataRadioButton.Checked = True
        Me._productionDataRadioButton.Location = New System.Drawing.Point(18, 15)
        Me._productionDataRadioButton.Name = "_productionDataRadioButton"
        Me._productionDataRadioButton.Size = New System.Drawing.Size(111, 19)
        Me._productionDataRadioButton.TabIndex = 2
        Me._productionDataRadioButton.TabStop = True
        Me._productionDataRadioButton.Tag = "D0045F0049"
        Me._productionDataRadioButton.Text = "Production data"
        Me._productionDataRadioButton.UseVisualStyleBackColor = True
        '
        '_autoNamingTabPage
        '
        Me._autoNamingTabPage.Controls.Add(Me._autoNameAtPreparedByCheckBox)
        Me._autoNamingTabPage.Controls.Add(Me._autoNumberIUPasteCheckBox)
        Me._autoNamingTabPage.Controls.Add(Me._defaultIUNameTextBox)
        Me._autoNamingTabPage.Controls.Add(Me._defaultNameLabel)
        Me._autoNamingTabPage.Controls.Add(Me._autoNameIUCreatCheckBox)
        Me._autoNamingTabPage.Location = New System.Drawing.Point(4, 24)
        Me._autoNamingTabPage.Name = "_autoNamingTabPage"
        Me._autoNamingTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._autoNamingTabPage.Size = New System.Drawing.Size(764, 431)
        Me._autoNamingTabPage.TabIndex = 6
        Me._autoNamingTabPage.Tag = "D0045F0057"
        Me._autoNamingTabPage.Text = "AutoNaming"
        Me._autoNamingTabPage.UseVisualStyleBackColor = True
        '
        '_autoNameAtPreparedByCheckBox
        '
        Me._autoNameAtPreparedByCheckBox.AutoSize = True
        Me._autoNameAtPreparedByCheckBox.Location = New System.Drawing.Point(19, 153)
        Me._autoNameAtPreparedByCheckBox.Name = "_autoNameAtPreparedByCheckBox"
        Me._autoNameAtPreparedByCheckBox.Size = New System.Drawing.Size(167, 19)
        Me._autoNameAtPreparedByCheckBox.TabIndex = 4
        Me._autoNameAtPreparedByCheckBox.Tag = "D0045F0062"
        Me._autoNameAtPreparedByCheckBox.Text = "Auto name at Prepared by"
        Me._autoNameAtPreparedByCheckBox.UseVisualStyleBackColor = True
        '
        '_autoNumberIUPasteCheckBox
        '
        Me._autoNumberIUPasteCheckBox.AutoSize = True
        Me._autoNumberIUPasteCheckBox.Location = New System.Drawing.Point(19, 108)
        Me._autoNumberIUPasteCheckBox.Name = "_autoNumberIUPasteCheckBox"
        Me._autoNumberIUPasteCheckBox.Size = New System.Drawing.Size(196, 19)
        Me._autoNumberIUPasteCheckBox.TabIndex = 3
        Me._autoNumberIUPasteCheckBox.Tag = "D0045F0060"
        Me._autoNumberIUPasteCheckBox.Text = "Auto-number IUs when pasting"
        Me._autoNumberIUPasteCheckBox.UseVisualStyleBackColor = True
        '
        '_defaultIUNameTextBox
        '
        Me._defaultIUNameTextBox.Location = New System.Drawing.Point(52, 64)
        Me._defaultIUNameTextBox.MaxLength = 30
        Me._defaultIUNameTextBox.Name = "_defaultIUNameTextBox"
        Me._defaultIUNameTextBox.Size = New System.Drawing.Size(291, 21)
        Me._defaultIUNameTextBox.TabIndex = 2
        Me._defaultIUNameTextBox.WordWrap = False
        '
        '_defaultNameLabel
        '
        Me._defaultNameLabel.AutoSize = True
        Me._defaultNameLabel.Location = New System.Drawing.Point(49, 46)
        Me._defaultNameLabel.Name = "_defaultNameLabel"
        Me._defaultNameLabel.Size = New System.Drawing.Size(142, 15)
        Me._defaultNameLabel.TabIndex = 1
        Me._defaultNameLabel.Tag = "D0045F0059"
        Me._defaultNameLabel.Text = "Default indoor unit name"
        '
        '_autoNameIUCreatCheckBox
        '
        Me._autoNameIUCreatCheckBox.AutoSize = True
        Me._autoNameIUCreatCheckBox.Location = New System.Drawing.Point(19, 24)
        Me._autoNameIUCreatCheckBox.Name = "_autoNameIUCreatCheckBox"
        Me._autoNameIUCreatCheckBox.Size = New System.Drawing.Size(187, 19)
        Me._autoNameIUCreatCheckBox.TabIndex = 0
        Me._autoNameIUCreatCheckBox.Tag = "D0045F0058"
        Me._autoNameIUCreatCheckBox.Text = "Auto name IUs when creating"
        Me._autoNameIUCreatCheckBox.UseVisualStyleBackColor = True
        '
        '_pipeFactTabPage
        '
        Me._pipeFactTabPage.AutoScroll = True
        Me._pipeFactTabPage.Controls.Add(Me.GroupBox2)
        Me._pipeFactTabPage.Controls.Add(Me._pipeFactorGroup)
        Me._pipeFactTabPage.Location = New System.Drawing.Point(4, 24)
        Me._pipeFactTabPage.Name = "_pipeFactTabPage"
        Me._pipeFactTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._pipeFactTabPage.Size = New System.Drawing.Size(764, 431)
        Me._pipeFactTabPage.TabIndex = 7
        Me._pipeFactTabPage.Tag = "D0081F0059"
        Me._pipeFactTabPage.Text = "配管容量コード"
        Me._pipeFactTabPage.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(20, 100)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(726, 309)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "表示項目設定"
        Me.GroupBox2.Visible = False
        '
        '_pipeFactorGroup
        '
        Me._pipeFactorGroup.Controls.Add(Me._pipeFactorCombo)
        Me._pipeFactorGroup.Location = New System.Drawing.Point(20, 20)
        Me._pipeFactorGroup.Name = "_pipeFactorGroup"
        Me._pipeFactorGroup.Size = New System.Drawing.Size(234, 64)
        Me._pipeFactorGroup.TabIndex = 2
        Me._pipeFactorGroup.TabStop = False
        Me._pipeFactorGroup.Tag = "D0081F0059"
        Me._pipeFactorGroup.Text = "配管容量コード"
        '
        '_pipeFactorCombo
        '
        Me._pipeFactorCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._pipeFactorCombo.FormattingEnabled = True
        Me._pipeFactorCombo.Location = New System.Drawing.Point(15, 24)
        Me._pipeFactorCombo.Name = "_pipeFactorCombo"
        Me._pipeFactorCombo.Size = New System.Drawing.Size(200, 23)
        Me._pipeFactorCombo.TabIndex = 43
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._exportLabel)
        Me._bottomPanel.Controls.Add(Me._exportButton)
        Me._bottomPanel.Controls.Add(Me._importLabel)
        Me._bottomPanel.Controls.Add(Me._importButton)
        Me._bottomPanel.Controls.Add(Me._okButton)
        Me._bottomPanel.Controls.Add(Me._cancelButton)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(0, 471)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(784, 70)
        Me._bottomPanel.TabIndex = 100
        '
        '_exportLabel
        '
        Me._exportLabel.AutoSize = True
        Me._exportLabel.Location = New System.Drawing.Point(62, 49)
        Me._exportLabel.Name = "_exportLabel"
        Me._exportLabel.Size = New System.Drawing.Size(41, 15)
        Me._exportLabel.TabIndex = 25
        Me._exportLabel.Tag = "D0001F0023"
        Me._exportLabel.Text = "Export"
        '
        '_exportButton
        '
        Me._exportButton.Image = CType(resources.GetObject("_exportButton.Image"), System.Drawing.Image)
        Me._exportButton.Location = New System.Drawing.Point(62, 6)
        Me._exportButton.Name = "_exportButton"
        Me._exportButton.Size = New System.Drawing.Size(40, 40)
        Me._exportButton.TabIndex = 102
        Me._exportButton.UseVisualStyleBackColor = True
        '
        '_importLabel
        '
        Me._importLabel.AutoSize = True
        Me._importLabel.Location = New System.Drawing.Point(9, 49)
        Me._importLabel.Name = "_importLabel"
        Me._importLabel.Size = New System.Drawing.Size(42, 15)
        Me._importLabel.TabIndex = 23
        Me._importLabel.Tag = "D0001F0027"
        Me._importLabel.Text = "Import"
        '
        '_importButton
        '
        Me._importButton.Image = CType(resources.GetObject("_importButton.Image"), System.Drawing.Image)
        Me._importButton.Location = New System.Drawing.Point(10, 6)
        Me._importButton.Name = "_importButton"
        Me._importButton.Size = New System.Drawing.Size(40, 40)
        Me._importButton.TabIndex = 101
        Me._importButton.UseVisualStyleBackColor = True
        '
        'Application_Option
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(784, 541)
        Me.Controls.Add(Me._mainPanel)
        Me.Controls.Add(Me._bottomPanel)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Application_Option"
        Me.Tag = "D0045F0001"
        Me.Text = "Application Settings"
        Me._mainPanel.ResumeLayout(False)
        Me._mainTabControl.ResumeLayout(False)
        Me._appSettingTabPage.ResumeLayout(False)
        Me._appSettingTabPage.PerformLayout()
        CType(Me._autoSavingNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._loadMarginNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me._drawingGroup.ResumeLayout(False)
        Me._drawingGroup.PerformLayout()
        Me._pnlSystenTypeBase.ResumeLayout(False)
        Me._pnlSystenType.ResumeLayout(False)
        Me._pnlSystenType.PerformLayout()
        Me._phaseGroup.ResumeLayout(False)
        Me._phaseGroup.PerformLayout()
        Me._pnlProductBase.ResumeLayout(False)
        Me._PnlProduct.ResumeLayout(False)
        Me._PnlProduct.PerformLayout()
        Me._refrigerantGroupBox.ResumeLayout(False)
        Me._refrigerantGroupBox.PerformLayout()
        CType(Me._logoErrPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._pathErrPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me._freqGroupBox.ResumeLayout(False)
        Me._freqGroupBox.PerformLayout()
        CType(Me._UserLogoPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me._tempretureTabPage.ResumeLayout(False)
        Me.TemperatureSetingBox.ResumeLayout(False)
        Me.PredefinedTemperatureProfilesBox.ResumeLayout(False)
        Me.UnitBox.ResumeLayout(False)
        Me.UnitBox.PerformLayout()
        Me.DesignConditionsBox.ResumeLayout(False)
        Me._freshAirBox.ResumeLayout(False)
        Me._freshAirBox.PerformLayout()
        CType(Me._afaCoolDBNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._afaRHNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._afaCoolWBNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._afaHeatDBNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me._outerBox.ResumeLayout(False)
        Me._outerBox.PerformLayout()
        CType(Me._outCoolDBNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._outHeatWBNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me._internalBox.ResumeLayout(False)
        Me._internalBox.PerformLayout()
        CType(Me._intCoolDBNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._intCoolWBNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._intCoolRHNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._intHeatDBNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me._unitMeasurementTabPage.ResumeLayout(False)
        Me._unitMeasureGroupBox.ResumeLayout(False)
        Me._densityTabPage.ResumeLayout(False)
        Me._densityTabPage.PerformLayout()
        CType(Me._densityR32UpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._densityR410UpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._langSelectTabPage.ResumeLayout(False)
        Me._langSelectTabPage.PerformLayout()
        Me._dataTypeSelectTabPage.ResumeLayout(False)
        Me._dataTypeSelectTabPage.PerformLayout()
        Me._dataTypeGroupBox.ResumeLayout(False)
        Me._dataTypeGroupBox.PerformLayout()
        Me._autoNamingTabPage.ResumeLayout(False)
        Me._autoNamingTabPage.PerformLayout()
        Me._pipeFactTabPage.ResumeLayout(False)
        Me._pipeFactorGroup.ResumeLayout(False)
        Me._bottomPanel.ResumeLayout(False)
        Me._bottomPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
