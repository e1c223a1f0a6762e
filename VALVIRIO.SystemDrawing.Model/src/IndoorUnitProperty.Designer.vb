Partial Class IndoorUnitProperty
    Inherits DialogBaseBase

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IndoorUnitProperty))
        Me._toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._angleUnitLabel = New System.Windows.Forms.Label()
        Me._rotateDefaultButton = New System.Windows.Forms.Button()
        Me._rotationUpDown = New System.Windows.Forms.NumericUpDown()
        Me._rotationLabel = New System.Windows.Forms.Label()
        Me._debugBox = New System.Windows.Forms.GroupBox()
        Me._dxDetailButton = New System.Windows.Forms.Button()
        Me._distHeatValueLabel = New System.Windows.Forms.Label()
        Me._distCoolValueLabel = New System.Windows.Forms.Label()
        Me._lengthHeatValueLabel = New System.Windows.Forms.Label()
        Me._lengthCoolValueLabel = New System.Windows.Forms.Label()
        Me._tempHeatValueLabel = New System.Windows.Forms.Label()
        Me._tempCoolValueLabel = New System.Windows.Forms.Label()
        Me._lengthCorrectValueLabel = New System.Windows.Forms.Label()
        Me._fanCorrectValueLabel = New System.Windows.Forms.Label()
        Me._refSensValueLabel = New System.Windows.Forms.Label()
        Me._lengthCorrectTextLabel = New System.Windows.Forms.Label()
        Me._sensDebugLabel = New System.Windows.Forms.Label()
        Me._factorLabel = New System.Windows.Forms.Label()
        Me._distHeatTextLabel = New System.Windows.Forms.Label()
        Me._distCoolTextLabel = New System.Windows.Forms.Label()
        Me._lengthHeatTextLabel = New System.Windows.Forms.Label()
        Me._lengthCoolTextLabel = New System.Windows.Forms.Label()
        Me._tempHeatTextLabel = New System.Windows.Forms.Label()
        Me._tempCoolTextLabel = New System.Windows.Forms.Label()
        Me._fanCorrectTextLabel = New System.Windows.Forms.Label()
        Me._refSensTextLabel = New System.Windows.Forms.Label()
        Me._pictPanel = New System.Windows.Forms.Panel()
        Me._coolingErrLabel = New System.Windows.Forms.Label()
        Me._sensibleErrLabel = New System.Windows.Forms.Label()
        Me._heatingErrLabel = New System.Windows.Forms.Label()
        Me._indoorUnitImagePictureBox = New System.Windows.Forms.PictureBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me._accButton = New System.Windows.Forms.Button()
        Me._accGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._panelGroupBox = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me._panelComboBox = New System.Windows.Forms.ComboBox()
        Me._bottomPanel = New System.Windows.Forms.Panel()
        Me._debugActualCapacityButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._dxCorrectGroup = New System.Windows.Forms.GroupBox()
        Me._dxCorrectHeatCheck = New System.Windows.Forms.CheckBox()
        Me._dxCorrectCoolCheck = New System.Windows.Forms.CheckBox()
        Me._pmvKitGroupBox = New System.Windows.Forms.GroupBox()
        Me._pmvElvLabel = New System.Windows.Forms.Label()
        Me._pmvElevationLabel2 = New System.Windows.Forms.Label()
        Me._pmvLengthLabel2 = New System.Windows.Forms.Label()
        Me._lengthLabel4 = New System.Windows.Forms.Label()
        Me._lengthLabel3 = New System.Windows.Forms.Label()
        Me._pmvLengthLabel1 = New System.Windows.Forms.Label()
        Me._pmvElevationLabel1 = New System.Windows.Forms.Label()
        Me._pmvKitConnectCheckBox = New System.Windows.Forms.CheckBox()
        Me._pmvKitPipeNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._pmvKitElevationNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._designCondiGroupBox = New System.Windows.Forms.GroupBox()
        Me._allFreshAirLabel = New System.Windows.Forms.Label()
        Me._tempLabel2 = New System.Windows.Forms.Label()
        Me._tempLabel3 = New System.Windows.Forms.Label()
        Me._tempLabel1 = New System.Windows.Forms.Label()
        Me._percentLabel = New System.Windows.Forms.Label()
        Me._rhLabel = New System.Windows.Forms.Label()
        Me._coolWBLabel = New System.Windows.Forms.Label()
        Me._coolDBLabel = New System.Windows.Forms.Label()
        Me._rhCoolingUpDown = New System.Windows.Forms.NumericUpDown()
        Me._wbCoolingUpDown = New System.Windows.Forms.NumericUpDown()
        Me._heatDBLabel = New System.Windows.Forms.Label()
        Me._dbCoolingUpDown = New System.Windows.Forms.NumericUpDown()
        Me._dbHeatingUpDown = New System.Windows.Forms.NumericUpDown()
        Me._pipeLengthGroupBox = New System.Windows.Forms.GroupBox()
        Me._bendCountLongUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label51 = New System.Windows.Forms.Label()
        Me._lengthLabel2 = New System.Windows.Forms.Label()
        Me._lengthLabel1 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me._equivalentLengthUpDown = New System.Windows.Forms.NumericUpDown()
        Me._bendCountNormalUpDown = New System.Windows.Forms.NumericUpDown()
        Me._equivalentRatioUpDown = New System.Windows.Forms.NumericUpDown()
        Me._pipeLengthNumUpDown = New System.Windows.Forms.NumericUpDown()
        Me._ratioAutoButton = New System.Windows.Forms.Button()
        Me._elevationGroupBox = New System.Windows.Forms.GroupBox()
        Me._aboveOUAutoButton = New System.Windows.Forms.Button()
        Me._elevationLabel = New System.Windows.Forms.Label()
        Me._lengthLabel5 = New System.Windows.Forms.Label()
        Me._elevationNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me._fanSpeedButton = New System.Windows.Forms.Button()
        Me._iuNameTextBox = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me._fanSpeedComboBox = New System.Windows.Forms.ComboBox()
        Me._typeComboBox = New System.Windows.Forms.ComboBox()
        Me._modelComboBox = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me._infoGroupBox = New System.Windows.Forms.GroupBox()
        Me._correctedHeatingLabel = New System.Windows.Forms.Label()
        Me._correctedSensibleLabel = New System.Windows.Forms.Label()
        Me._correctedCoolingLabel = New System.Windows.Forms.Label()
        Me._heatingCapabillityLabel = New System.Windows.Forms.Label()
        Me._sensibleCapabillityLabel = New System.Windows.Forms.Label()
        Me._coolingCapabillityLabel = New System.Windows.Forms.Label()
        Me._ratedHeatingLabel = New System.Windows.Forms.Label()
        Me._ratedSensibleLabel = New System.Windows.Forms.Label()
        Me._ratedCoolingLabel = New System.Windows.Forms.Label()
        Me._capacityCodeLabel = New System.Windows.Forms.Label()
        Me._capacityLabel12 = New System.Windows.Forms.Label()
        Me._capacityLabel11 = New System.Windows.Forms.Label()
        Me._capacityLabel10 = New System.Windows.Forms.Label()
        Me._capacityLabel9 = New System.Windows.Forms.Label()
        Me._capacityLabel8 = New System.Windows.Forms.Label()
        Me._capacityLabel7 = New System.Windows.Forms.Label()
        Me._capacityLabel6 = New System.Windows.Forms.Label()
        Me._capacityLabel5 = New System.Windows.Forms.Label()
        Me._capacityLabel4 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me._capabillitySensLabel = New System.Windows.Forms.Label()
        Me._capabilityCoolLabel = New System.Windows.Forms.Label()
        Me._capabilityHeatLabel = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me._capaCodeTitleLabel = New System.Windows.Forms.Label()
        Me._sensMarginLabel = New System.Windows.Forms.Label()
        Me._senspercentLabel = New System.Windows.Forms.Label()
        Me._sensMarginNum = New System.Windows.Forms.NumericUpDown()
        Me._requireGroupBox = New System.Windows.Forms.GroupBox()
        Me._requiredHeatingNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._requiredCoolingNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._capacityLabel3 = New System.Windows.Forms.Label()
        Me._capacityLabel2 = New System.Windows.Forms.Label()
        Me._capacityLabel1 = New System.Windows.Forms.Label()
        Me._excludeAutoSizeCheckBox = New System.Windows.Forms.CheckBox()
        Me._reqHeatLabel = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me._requiredSebsibleNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._reqSensabel = New System.Windows.Forms.Label()
        Me._controlsGroupBox = New System.Windows.Forms.GroupBox()
        Me._follwerErrorPicture = New System.Windows.Forms.PictureBox()
        Me._headerErrorPicture = New System.Windows.Forms.PictureBox()
        Me._rmFollwerC1Combo = New C1.Win.C1List.C1Combo()
        Me._rmHeaderC1Combo = New C1.Win.C1List.C1Combo()
        Me._groupComboBox = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me._ctlFollowerRadioButton = New System.Windows.Forms.RadioButton()
        Me._ctlHeaderRadioButton = New System.Windows.Forms.RadioButton()
        Me._ctlIndividualRadioButton = New System.Windows.Forms.RadioButton()
        Me._scheduleComboBox = New System.Windows.Forms.ComboBox()
        Me._groupInfoButton = New System.Windows.Forms.Button()
        Me._scheduleCheckBox = New System.Windows.Forms.CheckBox()
        Me._groupLabel = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._roomComboBox = New System.Windows.Forms.ComboBox()
        Me._locatRoomsButton = New System.Windows.Forms.Button()
        Me._staticGroupBox = New System.Windows.Forms.GroupBox()
        Me._blowoffCheck = New System.Windows.Forms.CheckBox()
        Me._showGraphButton = New System.Windows.Forms.Button()
        Me._airVolumeUnitLabel = New System.Windows.Forms.Label()
        Me._pressureUnitLabel = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me._airVolumeNum = New System.Windows.Forms.NumericUpDown()
        Me._staticPressureNum = New System.Windows.Forms.NumericUpDown()
        Me._hiSensibleCheck = New System.Windows.Forms.CheckBox()
        Me._blowoffLabel = New System.Windows.Forms.Label()
        Me._tempLabelBlowoff = New System.Windows.Forms.Label()
        Me._sensMarginGroup = New System.Windows.Forms.GroupBox()
        Me._coolMarginLabel = New System.Windows.Forms.Label()
        Me._coolpercentLabel = New System.Windows.Forms.Label()
        Me._coolMarginNum = New System.Windows.Forms.NumericUpDown()
        CType(Me._rotationUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._debugBox.SuspendLayout()
        Me._pictPanel.SuspendLayout()
        CType(Me._indoorUnitImagePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me._accGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._panelGroupBox.SuspendLayout()
        Me._bottomPanel.SuspendLayout()
        Me._dxCorrectGroup.SuspendLayout()
        Me._pmvKitGroupBox.SuspendLayout()
        CType(Me._pmvKitPipeNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._pmvKitElevationNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._designCondiGroupBox.SuspendLayout()
        CType(Me._rhCoolingUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._wbCoolingUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._dbCoolingUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._dbHeatingUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._pipeLengthGroupBox.SuspendLayout()
        CType(Me._bendCountLongUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._equivalentLengthUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._bendCountNormalUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._equivalentRatioUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._pipeLengthNumUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._elevationGroupBox.SuspendLayout()
        CType(Me._elevationNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me._infoGroupBox.SuspendLayout()
        CType(Me._sensMarginNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._requireGroupBox.SuspendLayout()
        CType(Me._requiredHeatingNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._requiredCoolingNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._requiredSebsibleNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._controlsGroupBox.SuspendLayout()
        CType(Me._follwerErrorPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._headerErrorPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._rmFollwerC1Combo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._rmHeaderC1Combo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me._staticGroupBox.SuspendLayout()
        CType(Me._airVolumeNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._staticPressureNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._sensMarginGroup.SuspendLayout()
        CType(Me._coolMarginNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_toolTip
        '
        Me._toolTip.AutomaticDelay = 0
        Me._toolTip.AutoPopDelay = 3000
        Me._toolTip.InitialDelay = 100
        Me._toolTip.ReshowDelay = 20
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(759, 10)
        Me._cancelButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 22)
        Me._cancelButton.TabIndex = 38
        Me._cancelButton.Tag = "D0020F0100"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_angleUnitLabel
        '
        Me._angleUnitLabel.AutoSize = True
        Me._angleUnitLabel.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._angleUnitLabel.Location = New System.Drawing.Point(762, 576)
        Me._angleUnitLabel.Name = "_angleUnitLabel"
        Me._angleUnitLabel.Size = New System.Drawing.Size(18, 22)
        Me._angleUnitLabel.TabIndex = 16
        Me._angleUnitLabel.Text = "°"
        '
        '_rotateDefaultButton
        '
        Me._rotateDefaultButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._rotateDefaultButton.Location = New System.Drawing.Point(783, 576)
        Me._rotateDefaultButton.Name = "_rotateDefaultButton"
        Me._rotateDefaultButton.Size = New System.Drawing.Size(55, 22)
        Me._rotateDefaultButton.TabIndex = 15
        Me._rotateDefaultButton.Tag = "D0020F0109"
        Me._rotateDefaultButton.Text = "Default"
        Me._rotateDefaultButton.UseVisualStyleBackColor = True
        '
        '_rotationUpDown
        '
        Me._rotationUpDown.Location = New System.Drawing.Point(709, 577)
        Me._rotationUpDown.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me._rotationUpDown.Minimum = New Decimal(New Integer() {360, 0, 0, -2147483648})
        Me._rotationUpDown.Name = "_rotationUpDown"
        Me._rotationUpDown.Size = New System.Drawing.Size(55, 21)
        Me._rotationUpDown.TabIndex = 14
        Me._rotationUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_rotationLabel
        '
        Me._rotationLabel.AutoSize = True
        Me._rotationLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._rotationLabel.Location = New System.Drawing.Point(556, 580)
        Me._rotationLabel.Name = "_rotationLabel"
        Me._rotationLabel.Size = New System.Drawing.Size(151, 14)
        Me._rotationLabel.TabIndex = 13
        Me._rotationLabel.Tag = "D0019F0086"
        Me._rotationLabel.Text = "Rotation angle (+:Right, -:Left)"
        '
        '_debugBox
        '
        Me._debugBox.Controls.Add(Me._dxDetailButton)
        Me._debugBox.Controls.Add(Me._distHeatValueLabel)
        Me._debugBox.Controls.Add(Me._distCoolValueLabel)
        Me._debugBox.Controls.Add(Me._lengthHeatValueLabel)
        Me._debugBox.Controls.Add(Me._lengthCoolValueLabel)
        Me._debugBox.Controls.Add(Me._tempHeatValueLabel)
        Me._debugBox.Controls.Add(Me._tempCoolValueLabel)
        Me._debugBox.Controls.Add(Me._lengthCorrectValueLabel)
        Me._debugBox.Controls.Add(Me._fanCorrectValueLabel)
        Me._debugBox.Controls.Add(Me._refSensValueLabel)
        Me._debugBox.Controls.Add(Me._lengthCorrectTextLabel)
        Me._debugBox.Controls.Add(Me._sensDebugLabel)
        Me._debugBox.Controls.Add(Me._factorLabel)
        Me._debugBox.Controls.Add(Me._distHeatTextLabel)
        Me._debugBox.Controls.Add(Me._distCoolTextLabel)
        Me._debugBox.Controls.Add(Me._lengthHeatTextLabel)
        Me._debugBox.Controls.Add(Me._lengthCoolTextLabel)
        Me._debugBox.Controls.Add(Me._tempHeatTextLabel)
        Me._debugBox.Controls.Add(Me._tempCoolTextLabel)
        Me._debugBox.Controls.Add(Me._fanCorrectTextLabel)
        Me._debugBox.Controls.Add(Me._refSensTextLabel)
        Me._debugBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._debugBox.Location = New System.Drawing.Point(559, 396)
        Me._debugBox.Name = "_debugBox"
        Me._debugBox.Size = New System.Drawing.Size(279, 178)
        Me._debugBox.TabIndex = 10
        Me._debugBox.TabStop = False
        Me._debugBox.Visible = False
        '
        '_dxDetailButton
        '
        Me._dxDetailButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._dxDetailButton.Location = New System.Drawing.Point(216, 135)
        Me._dxDetailButton.Name = "_dxDetailButton"
        Me._dxDetailButton.Size = New System.Drawing.Size(60, 38)
        Me._dxDetailButton.TabIndex = 39
        Me._dxDetailButton.Tag = "D0053F0050"
        Me._dxDetailButton.Text = "Dx kit details"
        Me._dxDetailButton.UseVisualStyleBackColor = True
        Me._dxDetailButton.Visible = False
        '
        '_distHeatValueLabel
        '
        Me._distHeatValueLabel.Location = New System.Drawing.Point(167, 159)
        Me._distHeatValueLabel.Name = "_distHeatValueLabel"
        Me._distHeatValueLabel.Size = New System.Drawing.Size(87, 15)
        Me._distHeatValueLabel.TabIndex = 19
        Me._distHeatValueLabel.Text = "0.000000"
        Me._distHeatValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_distCoolValueLabel
        '
        Me._distCoolValueLabel.Location = New System.Drawing.Point(167, 145)
        Me._distCoolValueLabel.Name = "_distCoolValueLabel"
        Me._distCoolValueLabel.Size = New System.Drawing.Size(87, 15)
        Me._distCoolValueLabel.TabIndex = 18
        Me._distCoolValueLabel.Text = "0.000000"
        Me._distCoolValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_lengthHeatValueLabel
        '
        Me._lengthHeatValueLabel.Location = New System.Drawing.Point(167, 125)
        Me._lengthHeatValueLabel.Name = "_lengthHeatValueLabel"
        Me._lengthHeatValueLabel.Size = New System.Drawing.Size(87, 15)
        Me._lengthHeatValueLabel.TabIndex = 17
        Me._lengthHeatValueLabel.Text = "0.000000"
        Me._lengthHeatValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_lengthCoolValueLabel
        '
        Me._lengthCoolValueLabel.Location = New System.Drawing.Point(167, 111)
        Me._lengthCoolValueLabel.Name = "_lengthCoolValueLabel"
        Me._lengthCoolValueLabel.Size = New System.Drawing.Size(87, 15)
        Me._lengthCoolValueLabel.TabIndex = 16
        Me._lengthCoolValueLabel.Text = "0.000000"
        Me._lengthCoolValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_tempHeatValueLabel
        '
        Me._tempHeatValueLabel.Location = New System.Drawing.Point(167, 97)
        Me._tempHeatValueLabel.Name = "_tempHeatValueLabel"
        Me._tempHeatValueLabel.Size = New System.Drawing.Size(87, 15)
        Me._tempHeatValueLabel.TabIndex = 15
        Me._tempHeatValueLabel.Text = "0.000000"
        Me._tempHeatValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_tempCoolValueLabel
        '
        Me._tempCoolValueLabel.Location = New System.Drawing.Point(167, 83)
        Me._tempCoolValueLabel.Name = "_tempCoolValueLabel"
        Me._tempCoolValueLabel.Size = New System.Drawing.Size(87, 15)
        Me._tempCoolValueLabel.TabIndex = 14
        Me._tempCoolValueLabel.Text = "0.000000"
        Me._tempCoolValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_lengthCorrectValueLabel
        '
        Me._lengthCorrectValueLabel.Location = New System.Drawing.Point(167, 51)
        Me._lengthCorrectValueLabel.Name = "_lengthCorrectValueLabel"
        Me._lengthCorrectValueLabel.Size = New System.Drawing.Size(87, 15)
        Me._lengthCorrectValueLabel.TabIndex = 13
        Me._lengthCorrectValueLabel.Text = "0.000000"
        Me._lengthCorrectValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_fanCorrectValueLabel
        '
        Me._fanCorrectValueLabel.Location = New System.Drawing.Point(167, 37)
        Me._fanCorrectValueLabel.Name = "_fanCorrectValueLabel"
        Me._fanCorrectValueLabel.Size = New System.Drawing.Size(87, 15)
        Me._fanCorrectValueLabel.TabIndex = 12
        Me._fanCorrectValueLabel.Text = "0.000000"
        Me._fanCorrectValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_refSensValueLabel
        '
        Me._refSensValueLabel.Location = New System.Drawing.Point(167, 23)
        Me._refSensValueLabel.Name = "_refSensValueLabel"
        Me._refSensValueLabel.Size = New System.Drawing.Size(87, 15)
        Me._refSensValueLabel.TabIndex = 11
        Me._refSensValueLabel.Text = "0.000000"
        Me._refSensValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_lengthCorrectTextLabel
        '
        Me._lengthCorrectTextLabel.AutoSize = True
        Me._lengthCorrectTextLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lengthCorrectTextLabel.Location = New System.Drawing.Point(23, 51)
        Me._lengthCorrectTextLabel.Name = "_lengthCorrectTextLabel"
        Me._lengthCorrectTextLabel.Size = New System.Drawing.Size(111, 14)
        Me._lengthCorrectTextLabel.TabIndex = 10
        Me._lengthCorrectTextLabel.Text = "Length/Lift Correction"
        '
        '_sensDebugLabel
        '
        Me._sensDebugLabel.AutoSize = True
        Me._sensDebugLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sensDebugLabel.Location = New System.Drawing.Point(6, 9)
        Me._sensDebugLabel.Name = "_sensDebugLabel"
        Me._sensDebugLabel.Size = New System.Drawing.Size(93, 14)
        Me._sensDebugLabel.TabIndex = 9
        Me._sensDebugLabel.Text = "Sensible Debug"
        '
        '_factorLabel
        '
        Me._factorLabel.AutoSize = True
        Me._factorLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._factorLabel.Location = New System.Drawing.Point(6, 69)
        Me._factorLabel.Name = "_factorLabel"
        Me._factorLabel.Size = New System.Drawing.Size(110, 14)
        Me._factorLabel.TabIndex = 8
        Me._factorLabel.Text = "Correction Factors"
        '
        '_distHeatTextLabel
        '
        Me._distHeatTextLabel.AutoSize = True
        Me._distHeatTextLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._distHeatTextLabel.Location = New System.Drawing.Point(23, 159)
        Me._distHeatTextLabel.Name = "_distHeatTextLabel"
        Me._distHeatTextLabel.Size = New System.Drawing.Size(106, 14)
        Me._distHeatTextLabel.TabIndex = 7
        Me._distHeatTextLabel.Text = "Distribution - Heating"
        '
        '_distCoolTextLabel
        '
        Me._distCoolTextLabel.AutoSize = True
        Me._distCoolTextLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._distCoolTextLabel.Location = New System.Drawing.Point(23, 145)
        Me._distCoolTextLabel.Name = "_distCoolTextLabel"
        Me._distCoolTextLabel.Size = New System.Drawing.Size(105, 14)
        Me._distCoolTextLabel.TabIndex = 6
        Me._distCoolTextLabel.Text = "Distribution - Cooling"
        '
        '_lengthHeatTextLabel
        '
        Me._lengthHeatTextLabel.AutoSize = True
        Me._lengthHeatTextLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lengthHeatTextLabel.Location = New System.Drawing.Point(23, 125)
        Me._lengthHeatTextLabel.Name = "_lengthHeatTextLabel"
        Me._lengthHeatTextLabel.Size = New System.Drawing.Size(104, 14)
        Me._lengthHeatTextLabel.TabIndex = 5
        Me._lengthHeatTextLabel.Text = "Length/Lift - Heating"
        '
        '_lengthCoolTextLabel
        '
        Me._lengthCoolTextLabel.AutoSize = True
        Me._lengthCoolTextLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lengthCoolTextLabel.Location = New System.Drawing.Point(23, 111)
        Me._lengthCoolTextLabel.Name = "_lengthCoolTextLabel"
        Me._lengthCoolTextLabel.Size = New System.Drawing.Size(103, 14)
        Me._lengthCoolTextLabel.TabIndex = 4
        Me._lengthCoolTextLabel.Text = "Length/Lift - Cooling"
        '
        '_tempHeatTextLabel
        '
        Me._tempHeatTextLabel.AutoSize = True
        Me._tempHeatTextLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._tempHeatTextLabel.Location = New System.Drawing.Point(23, 97)
        Me._tempHeatTextLabel.Name = "_tempHeatTextLabel"
        Me._tempHeatTextLabel.Size = New System.Drawing.Size(113, 14)
        Me._tempHeatTextLabel.TabIndex = 3
        Me._tempHeatTextLabel.Text = "Temperature - Heating"
        '
        '_tempCoolTextLabel
        '
        Me._tempCoolTextLabel.AutoSize = True
        Me._tempCoolTextLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._tempCoolTextLabel.Location = New System.Drawing.Point(23, 83)
        Me._tempCoolTextLabel.Name = "_tempCoolTextLabel"
        Me._tempCoolTextLabel.Size = New System.Drawing.Size(112, 14)
        Me._tempCoolTextLabel.TabIndex = 2
        Me._tempCoolTextLabel.Text = "Temperature - Cooling"
        '
        '_fanCorrectTextLabel
        '
        Me._fanCorrectTextLabel.AutoSize = True
        Me._fanCorrectTextLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fanCorrectTextLabel.Location = New System.Drawing.Point(23, 37)
        Me._fanCorrectTextLabel.Name = "_fanCorrectTextLabel"
        Me._fanCorrectTextLabel.Size = New System.Drawing.Size(78, 14)
        Me._fanCorrectTextLabel.TabIndex = 1
        Me._fanCorrectTextLabel.Text = "Fan Correction"
        '
        '_refSensTextLabel
        '
        Me._refSensTextLabel.AutoSize = True
        Me._refSensTextLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._refSensTextLabel.Location = New System.Drawing.Point(23, 23)
        Me._refSensTextLabel.Name = "_refSensTextLabel"
        Me._refSensTextLabel.Size = New System.Drawing.Size(102, 14)
        Me._refSensTextLabel.TabIndex = 0
        Me._refSensTextLabel.Text = "Reference Sensible"
        '
        '_pictPanel
        '
        Me._pictPanel.BackColor = System.Drawing.Color.White
        Me._pictPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._pictPanel.Controls.Add(Me._coolingErrLabel)
        Me._pictPanel.Controls.Add(Me._sensibleErrLabel)
        Me._pictPanel.Controls.Add(Me._heatingErrLabel)
        Me._pictPanel.Controls.Add(Me._indoorUnitImagePictureBox)
        Me._pictPanel.Location = New System.Drawing.Point(559, 396)
        Me._pictPanel.Name = "_pictPanel"
        Me._pictPanel.Padding = New System.Windows.Forms.Padding(22, 0, 22, 0)
        Me._pictPanel.Size = New System.Drawing.Size(280, 178)
        Me._pictPanel.TabIndex = 11
        '
        '_coolingErrLabel
        '
        Me._coolingErrLabel.BackColor = System.Drawing.Color.MediumOrchid
        Me._coolingErrLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._coolingErrLabel.ForeColor = System.Drawing.Color.White
        Me._coolingErrLabel.Location = New System.Drawing.Point(189, 1)
        Me._coolingErrLabel.Name = "_coolingErrLabel"
        Me._coolingErrLabel.Size = New System.Drawing.Size(22, 24)
        Me._coolingErrLabel.TabIndex = 7
        Me._coolingErrLabel.Tag = ""
        Me._coolingErrLabel.Text = " C"
        Me._coolingErrLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._coolingErrLabel.Visible = False
        '
        '_sensibleErrLabel
        '
        Me._sensibleErrLabel.BackColor = System.Drawing.Color.BurlyWood
        Me._sensibleErrLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sensibleErrLabel.ForeColor = System.Drawing.Color.White
        Me._sensibleErrLabel.Location = New System.Drawing.Point(211, 1)
        Me._sensibleErrLabel.Name = "_sensibleErrLabel"
        Me._sensibleErrLabel.Size = New System.Drawing.Size(22, 24)
        Me._sensibleErrLabel.TabIndex = 7
        Me._sensibleErrLabel.Tag = ""
        Me._sensibleErrLabel.Text = " S"
        Me._sensibleErrLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._sensibleErrLabel.Visible = False
        '
        '_heatingErrLabel
        '
        Me._heatingErrLabel.BackColor = System.Drawing.Color.LightCoral
        Me._heatingErrLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._heatingErrLabel.ForeColor = System.Drawing.Color.White
        Me._heatingErrLabel.Location = New System.Drawing.Point(233, 1)
        Me._heatingErrLabel.Name = "_heatingErrLabel"
        Me._heatingErrLabel.Size = New System.Drawing.Size(22, 24)
        Me._heatingErrLabel.TabIndex = 9
        Me._heatingErrLabel.Tag = ""
        Me._heatingErrLabel.Text = " H"
        Me._heatingErrLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._heatingErrLabel.Visible = False
        '
        '_indoorUnitImagePictureBox
        '
        Me._indoorUnitImagePictureBox.BackColor = System.Drawing.Color.White
        Me._indoorUnitImagePictureBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me._indoorUnitImagePictureBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._indoorUnitImagePictureBox.Location = New System.Drawing.Point(22, 0)
        Me._indoorUnitImagePictureBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._indoorUnitImagePictureBox.Name = "_indoorUnitImagePictureBox"
        Me._indoorUnitImagePictureBox.Size = New System.Drawing.Size(234, 176)
        Me._indoorUnitImagePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me._indoorUnitImagePictureBox.TabIndex = 6
        Me._indoorUnitImagePictureBox.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me._accButton)
        Me.GroupBox3.Controls.Add(Me._accGrid)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(559, 242)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(280, 154)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Tag = "D0020F0059"
        Me.GroupBox3.Text = "Options"
        '
        '_accButton
        '
        Me._accButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._accButton.Location = New System.Drawing.Point(56, 8)
        Me._accButton.Name = "_accButton"
        Me._accButton.Size = New System.Drawing.Size(218, 20)
        Me._accButton.TabIndex = 34
        Me._accButton.Tag = "D0019F0085"
        Me._accButton.Text = "Accessories..."
        Me._accButton.UseVisualStyleBackColor = True
        '
        '_accGrid
        '
        Me._accGrid.AllowEditing = False
        Me._accGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me._accGrid.ColumnInfo = resources.GetString("_accGrid.ColumnInfo")
        Me._accGrid.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._accGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._accGrid.Location = New System.Drawing.Point(6, 30)
        Me._accGrid.Name = "_accGrid"
        Me._accGrid.Rows.Count = 10
        Me._accGrid.Rows.DefaultSize = 19
        Me._accGrid.Size = New System.Drawing.Size(268, 118)
        Me._accGrid.TabIndex = 35
        '
        '_panelGroupBox
        '
        Me._panelGroupBox.Controls.Add(Me.Label6)
        Me._panelGroupBox.Controls.Add(Me._panelComboBox)
        Me._panelGroupBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._panelGroupBox.Location = New System.Drawing.Point(308, 465)
        Me._panelGroupBox.Name = "_panelGroupBox"
        Me._panelGroupBox.Size = New System.Drawing.Size(240, 62)
        Me._panelGroupBox.TabIndex = 7
        Me._panelGroupBox.TabStop = False
        Me._panelGroupBox.Tag = "D0001F0437"
        Me._panelGroupBox.Text = "Ceiling Panel"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(9, 14)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 14)
        Me.Label6.TabIndex = 33
        Me.Label6.Tag = "D0019F0082"
        Me.Label6.Text = "Panel Model"
        '
        '_panelComboBox
        '
        Me._panelComboBox.BackColor = System.Drawing.SystemColors.ControlLight
        Me._panelComboBox.DisplayMember = "ModelNumber"
        Me._panelComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._panelComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._panelComboBox.FormattingEnabled = True
        Me._panelComboBox.Items.AddRange(New Object() {"RBC-U31PG(W)-E"})
        Me._panelComboBox.Location = New System.Drawing.Point(12, 28)
        Me._panelComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._panelComboBox.Name = "_panelComboBox"
        Me._panelComboBox.Size = New System.Drawing.Size(218, 22)
        Me._panelComboBox.TabIndex = 32
        Me._panelComboBox.ValueMember = "Key"
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._cancelButton)
        Me._bottomPanel.Controls.Add(Me._debugActualCapacityButton)
        Me._bottomPanel.Controls.Add(Me._okButton)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(0, 601)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(849, 41)
        Me._bottomPanel.TabIndex = 12
        '
        '_debugActualCapacityButton
        '
        Me._debugActualCapacityButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._debugActualCapacityButton.Location = New System.Drawing.Point(602, 10)
        Me._debugActualCapacityButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._debugActualCapacityButton.Name = "_debugActualCapacityButton"
        Me._debugActualCapacityButton.Size = New System.Drawing.Size(62, 23)
        Me._debugActualCapacityButton.TabIndex = 36
        Me._debugActualCapacityButton.Tag = ""
        Me._debugActualCapacityButton.Text = "DEBUG"
        Me._debugActualCapacityButton.UseVisualStyleBackColor = True
        Me._debugActualCapacityButton.Visible = False
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(673, 10)
        Me._okButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(80, 22)
        Me._okButton.TabIndex = 37
        Me._okButton.Tag = "D0020F0099"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_dxCorrectGroup
        '
        Me._dxCorrectGroup.Controls.Add(Me._dxCorrectHeatCheck)
        Me._dxCorrectGroup.Controls.Add(Me._dxCorrectCoolCheck)
        Me._dxCorrectGroup.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._dxCorrectGroup.Location = New System.Drawing.Point(12, 584)
        Me._dxCorrectGroup.Name = "_dxCorrectGroup"
        Me._dxCorrectGroup.Size = New System.Drawing.Size(285, 50)
        Me._dxCorrectGroup.TabIndex = 39
        Me._dxCorrectGroup.TabStop = False
        Me._dxCorrectGroup.Tag = "D0081F0055"
        Me._dxCorrectGroup.Text = "Capacity Correction"
        Me._dxCorrectGroup.Visible = False
        '
        '_dxCorrectHeatCheck
        '
        Me._dxCorrectHeatCheck.AutoSize = True
        Me._dxCorrectHeatCheck.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._dxCorrectHeatCheck.Location = New System.Drawing.Point(145, 20)
        Me._dxCorrectHeatCheck.Name = "_dxCorrectHeatCheck"
        Me._dxCorrectHeatCheck.Size = New System.Drawing.Size(69, 19)
        Me._dxCorrectHeatCheck.TabIndex = 1
        Me._dxCorrectHeatCheck.Tag = "D0024F0008"
        Me._dxCorrectHeatCheck.Text = "Heating"
        Me._dxCorrectHeatCheck.UseVisualStyleBackColor = True
        '
        '_dxCorrectCoolCheck
        '
        Me._dxCorrectCoolCheck.AutoSize = True
        Me._dxCorrectCoolCheck.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._dxCorrectCoolCheck.Location = New System.Drawing.Point(40, 20)
        Me._dxCorrectCoolCheck.Name = "_dxCorrectCoolCheck"
        Me._dxCorrectCoolCheck.Size = New System.Drawing.Size(69, 19)
        Me._dxCorrectCoolCheck.TabIndex = 0
        Me._dxCorrectCoolCheck.Tag = "D0024F0007"
        Me._dxCorrectCoolCheck.Text = "Cooling"
        Me._dxCorrectCoolCheck.UseVisualStyleBackColor = True
        '
        '_pmvKitGroupBox
        '
        Me._pmvKitGroupBox.Controls.Add(Me._pmvElvLabel)
        Me._pmvKitGroupBox.Controls.Add(Me._pmvElevationLabel2)
        Me._pmvKitGroupBox.Controls.Add(Me._pmvLengthLabel2)
        Me._pmvKitGroupBox.Controls.Add(Me._lengthLabel4)
        Me._pmvKitGroupBox.Controls.Add(Me._lengthLabel3)
        Me._pmvKitGroupBox.Controls.Add(Me._pmvLengthLabel1)
        Me._pmvKitGroupBox.Controls.Add(Me._pmvElevationLabel1)
        Me._pmvKitGroupBox.Controls.Add(Me._pmvKitConnectCheckBox)
        Me._pmvKitGroupBox.Controls.Add(Me._pmvKitPipeNumericUpDown)
        Me._pmvKitGroupBox.Controls.Add(Me._pmvKitElevationNumericUpDown)
        Me._pmvKitGroupBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._pmvKitGroupBox.Location = New System.Drawing.Point(12, 465)
        Me._pmvKitGroupBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._pmvKitGroupBox.Name = "_pmvKitGroupBox"
        Me._pmvKitGroupBox.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._pmvKitGroupBox.Size = New System.Drawing.Size(285, 126)
        Me._pmvKitGroupBox.TabIndex = 3
        Me._pmvKitGroupBox.TabStop = False
        Me._pmvKitGroupBox.Tag = "D0020F0089"
        Me._pmvKitGroupBox.Text = "PMV kit"
        '
        '_pmvElvLabel
        '
        Me._pmvElvLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._pmvElvLabel.Location = New System.Drawing.Point(49, 58)
        Me._pmvElvLabel.Name = "_pmvElvLabel"
        Me._pmvElvLabel.Size = New System.Drawing.Size(120, 14)
        Me._pmvElvLabel.TabIndex = 39
        Me._pmvElvLabel.Tag = "D0019F0072"
        Me._pmvElvLabel.Text = "above Indoor Unit"
        Me._pmvElvLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_pmvElevationLabel2
        '
        Me._pmvElevationLabel2.AutoSize = True
        Me._pmvElevationLabel2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._pmvElevationLabel2.Location = New System.Drawing.Point(85, 40)
        Me._pmvElevationLabel2.Name = "_pmvElevationLabel2"
        Me._pmvElevationLabel2.Size = New System.Drawing.Size(116, 14)
        Me._pmvElevationLabel2.TabIndex = 38
        Me._pmvElevationLabel2.Tag = "D0019F0071"
        Me._pmvElevationLabel2.Text = "(relative to Indoor Unit)"
        '
        '_pmvLengthLabel2
        '
        Me._pmvLengthLabel2.AutoSize = True
        Me._pmvLengthLabel2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._pmvLengthLabel2.Location = New System.Drawing.Point(95, 81)
        Me._pmvLengthLabel2.Name = "_pmvLengthLabel2"
        Me._pmvLengthLabel2.Size = New System.Drawing.Size(91, 14)
        Me._pmvLengthLabel2.TabIndex = 37
        Me._pmvLengthLabel2.Tag = "D0019F0073"
        Me._pmvLengthLabel2.Text = "(from Indoor Unit)"
        '
        '_lengthLabel4
        '
        Me._lengthLabel4.AutoSize = True
        Me._lengthLabel4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lengthLabel4.Location = New System.Drawing.Point(251, 99)
        Me._lengthLabel4.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me._lengthLabel4.Name = "_lengthLabel4"
        Me._lengthLabel4.Size = New System.Drawing.Size(27, 15)
        Me._lengthLabel4.TabIndex = 36
        Me._lengthLabel4.Text = "feet"
        '
        '_lengthLabel3
        '
        Me._lengthLabel3.AutoSize = True
        Me._lengthLabel3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lengthLabel3.Location = New System.Drawing.Point(252, 57)
        Me._lengthLabel3.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me._lengthLabel3.Name = "_lengthLabel3"
        Me._lengthLabel3.Size = New System.Drawing.Size(18, 15)
        Me._lengthLabel3.TabIndex = 35
        Me._lengthLabel3.Text = "m"
        '
        '_pmvLengthLabel1
        '
        Me._pmvLengthLabel1.AutoSize = True
        Me._pmvLengthLabel1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._pmvLengthLabel1.Location = New System.Drawing.Point(36, 81)
        Me._pmvLengthLabel1.Name = "_pmvLengthLabel1"
        Me._pmvLengthLabel1.Size = New System.Drawing.Size(59, 14)
        Me._pmvLengthLabel1.TabIndex = 31
        Me._pmvLengthLabel1.Tag = "D0001F0184"
        Me._pmvLengthLabel1.Text = "Pipe length"
        '
        '_pmvElevationLabel1
        '
        Me._pmvElevationLabel1.AutoSize = True
        Me._pmvElevationLabel1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._pmvElevationLabel1.Location = New System.Drawing.Point(36, 40)
        Me._pmvElevationLabel1.Name = "_pmvElevationLabel1"
        Me._pmvElevationLabel1.Size = New System.Drawing.Size(50, 14)
        Me._pmvElevationLabel1.TabIndex = 30
        Me._pmvElevationLabel1.Tag = "D0081F0022"
        Me._pmvElevationLabel1.Text = "Elevation"
        '
        '_pmvKitConnectCheckBox
        '
        Me._pmvKitConnectCheckBox.AutoSize = True
        Me._pmvKitConnectCheckBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._pmvKitConnectCheckBox.Location = New System.Drawing.Point(12, 18)
        Me._pmvKitConnectCheckBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._pmvKitConnectCheckBox.Name = "_pmvKitConnectCheckBox"
        Me._pmvKitConnectCheckBox.Size = New System.Drawing.Size(66, 18)
        Me._pmvKitConnectCheckBox.TabIndex = 17
        Me._pmvKitConnectCheckBox.Tag = "D0020F0090"
        Me._pmvKitConnectCheckBox.Text = "Connect"
        Me._pmvKitConnectCheckBox.UseVisualStyleBackColor = True
        '
        '_pmvKitPipeNumericUpDown
        '
        Me._pmvKitPipeNumericUpDown.DecimalPlaces = 2
        Me._pmvKitPipeNumericUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._pmvKitPipeNumericUpDown.Location = New System.Drawing.Point(169, 96)
        Me._pmvKitPipeNumericUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._pmvKitPipeNumericUpDown.Name = "_pmvKitPipeNumericUpDown"
        Me._pmvKitPipeNumericUpDown.Size = New System.Drawing.Size(80, 21)
        Me._pmvKitPipeNumericUpDown.TabIndex = 19
        Me._pmvKitPipeNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_pmvKitElevationNumericUpDown
        '
        Me._pmvKitElevationNumericUpDown.DecimalPlaces = 2
        Me._pmvKitElevationNumericUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._pmvKitElevationNumericUpDown.Location = New System.Drawing.Point(169, 55)
        Me._pmvKitElevationNumericUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._pmvKitElevationNumericUpDown.Name = "_pmvKitElevationNumericUpDown"
        Me._pmvKitElevationNumericUpDown.Size = New System.Drawing.Size(80, 21)
        Me._pmvKitElevationNumericUpDown.TabIndex = 18
        Me._pmvKitElevationNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_designCondiGroupBox
        '
        Me._designCondiGroupBox.Controls.Add(Me._allFreshAirLabel)
        Me._designCondiGroupBox.Controls.Add(Me._tempLabel2)
        Me._designCondiGroupBox.Controls.Add(Me._tempLabel3)
        Me._designCondiGroupBox.Controls.Add(Me._tempLabel1)
        Me._designCondiGroupBox.Controls.Add(Me._percentLabel)
        Me._designCondiGroupBox.Controls.Add(Me._rhLabel)
        Me._designCondiGroupBox.Controls.Add(Me._coolWBLabel)
        Me._designCondiGroupBox.Controls.Add(Me._coolDBLabel)
        Me._designCondiGroupBox.Controls.Add(Me._rhCoolingUpDown)
        Me._designCondiGroupBox.Controls.Add(Me._wbCoolingUpDown)
        Me._designCondiGroupBox.Controls.Add(Me._heatDBLabel)
        Me._designCondiGroupBox.Controls.Add(Me._dbCoolingUpDown)
        Me._designCondiGroupBox.Controls.Add(Me._dbHeatingUpDown)
        Me._designCondiGroupBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._designCondiGroupBox.Location = New System.Drawing.Point(308, 120)
        Me._designCondiGroupBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._designCondiGroupBox.Name = "_designCondiGroupBox"
        Me._designCondiGroupBox.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._designCondiGroupBox.Size = New System.Drawing.Size(240, 115)
        Me._designCondiGroupBox.TabIndex = 5
        Me._designCondiGroupBox.TabStop = False
        Me._designCondiGroupBox.Tag = "D0045F0024"
        Me._designCondiGroupBox.Text = "Design Conditions"
        '
        '_allFreshAirLabel
        '
        Me._allFreshAirLabel.AutoSize = True
        Me._allFreshAirLabel.ForeColor = System.Drawing.Color.Blue
        Me._allFreshAirLabel.Location = New System.Drawing.Point(122, 0)
        Me._allFreshAirLabel.Name = "_allFreshAirLabel"
        Me._allFreshAirLabel.Size = New System.Drawing.Size(113, 14)
        Me._allFreshAirLabel.TabIndex = 21
        Me._allFreshAirLabel.Tag = "D0020F0122"
        Me._allFreshAirLabel.Text = "Outdoor/Suction air"
        Me._allFreshAirLabel.Visible = False
        '
        '_tempLabel2
        '
        Me._tempLabel2.AutoSize = True
        Me._tempLabel2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._tempLabel2.Location = New System.Drawing.Point(197, 43)
        Me._tempLabel2.Name = "_tempLabel2"
        Me._tempLabel2.Size = New System.Drawing.Size(17, 14)
        Me._tempLabel2.TabIndex = 18
        Me._tempLabel2.Tag = "D0005F0124"
        Me._tempLabel2.Text = "°F"
        '
        '_tempLabel3
        '
        Me._tempLabel3.AutoSize = True
        Me._tempLabel3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._tempLabel3.Location = New System.Drawing.Point(197, 86)
        Me._tempLabel3.Name = "_tempLabel3"
        Me._tempLabel3.Size = New System.Drawing.Size(17, 14)
        Me._tempLabel3.TabIndex = 19
        Me._tempLabel3.Tag = "D0005F0124"
        Me._tempLabel3.Text = "°F"
        '
        '_tempLabel1
        '
        Me._tempLabel1.AutoSize = True
        Me._tempLabel1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._tempLabel1.Location = New System.Drawing.Point(196, 21)
        Me._tempLabel1.Name = "_tempLabel1"
        Me._tempLabel1.Size = New System.Drawing.Size(18, 14)
        Me._tempLabel1.TabIndex = 17
        Me._tempLabel1.Tag = "D0020F0032"
        Me._tempLabel1.Text = "°C"
        '
        '_percentLabel
        '
        Me._percentLabel.AutoSize = True
        Me._percentLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._percentLabel.Location = New System.Drawing.Point(197, 65)
        Me._percentLabel.Name = "_percentLabel"
        Me._percentLabel.Size = New System.Drawing.Size(17, 14)
        Me._percentLabel.TabIndex = 20
        Me._percentLabel.Tag = "D0020F0033"
        Me._percentLabel.Text = "%"
        '
        '_rhLabel
        '
        Me._rhLabel.AutoSize = True
        Me._rhLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._rhLabel.Location = New System.Drawing.Point(11, 67)
        Me._rhLabel.Name = "_rhLabel"
        Me._rhLabel.Size = New System.Drawing.Size(91, 14)
        Me._rhLabel.TabIndex = 16
        Me._rhLabel.Tag = "D0019F0079"
        Me._rhLabel.Text = "Relative Humidity:"
        '
        '_coolWBLabel
        '
        Me._coolWBLabel.AutoSize = True
        Me._coolWBLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._coolWBLabel.Location = New System.Drawing.Point(11, 44)
        Me._coolWBLabel.Name = "_coolWBLabel"
        Me._coolWBLabel.Size = New System.Drawing.Size(65, 14)
        Me._coolWBLabel.TabIndex = 15
        Me._coolWBLabel.Tag = "D0019F0078"
        Me._coolWBLabel.Text = "Cooling WB:"
        '
        '_coolDBLabel
        '
        Me._coolDBLabel.AutoSize = True
        Me._coolDBLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._coolDBLabel.Location = New System.Drawing.Point(11, 21)
        Me._coolDBLabel.Name = "_coolDBLabel"
        Me._coolDBLabel.Size = New System.Drawing.Size(62, 14)
        Me._coolDBLabel.TabIndex = 14
        Me._coolDBLabel.Tag = "D0019F0077"
        Me._coolDBLabel.Text = "Cooling DB:"
        '
        '_rhCoolingUpDown
        '
        Me._rhCoolingUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._rhCoolingUpDown.Location = New System.Drawing.Point(128, 62)
        Me._rhCoolingUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._rhCoolingUpDown.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me._rhCoolingUpDown.Name = "_rhCoolingUpDown"
        Me._rhCoolingUpDown.Size = New System.Drawing.Size(65, 21)
        Me._rhCoolingUpDown.TabIndex = 24
        Me._rhCoolingUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_wbCoolingUpDown
        '
        Me._wbCoolingUpDown.DecimalPlaces = 1
        Me._wbCoolingUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._wbCoolingUpDown.Location = New System.Drawing.Point(128, 40)
        Me._wbCoolingUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._wbCoolingUpDown.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._wbCoolingUpDown.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._wbCoolingUpDown.Name = "_wbCoolingUpDown"
        Me._wbCoolingUpDown.Size = New System.Drawing.Size(65, 21)
        Me._wbCoolingUpDown.TabIndex = 23
        Me._wbCoolingUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_heatDBLabel
        '
        Me._heatDBLabel.AutoSize = True
        Me._heatDBLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._heatDBLabel.Location = New System.Drawing.Point(11, 88)
        Me._heatDBLabel.Name = "_heatDBLabel"
        Me._heatDBLabel.Size = New System.Drawing.Size(63, 14)
        Me._heatDBLabel.TabIndex = 13
        Me._heatDBLabel.Tag = "D0019F0080"
        Me._heatDBLabel.Text = "Heating DB:"
        '
        '_dbCoolingUpDown
        '
        Me._dbCoolingUpDown.DecimalPlaces = 1
        Me._dbCoolingUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._dbCoolingUpDown.Location = New System.Drawing.Point(128, 18)
        Me._dbCoolingUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._dbCoolingUpDown.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._dbCoolingUpDown.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._dbCoolingUpDown.Name = "_dbCoolingUpDown"
        Me._dbCoolingUpDown.Size = New System.Drawing.Size(65, 21)
        Me._dbCoolingUpDown.TabIndex = 22
        Me._dbCoolingUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_dbHeatingUpDown
        '
        Me._dbHeatingUpDown.DecimalPlaces = 1
        Me._dbHeatingUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._dbHeatingUpDown.Location = New System.Drawing.Point(128, 84)
        Me._dbHeatingUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._dbHeatingUpDown.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._dbHeatingUpDown.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._dbHeatingUpDown.Name = "_dbHeatingUpDown"
        Me._dbHeatingUpDown.Size = New System.Drawing.Size(65, 21)
        Me._dbHeatingUpDown.TabIndex = 25
        Me._dbHeatingUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_pipeLengthGroupBox
        '
        Me._pipeLengthGroupBox.Controls.Add(Me._bendCountLongUpDown)
        Me._pipeLengthGroupBox.Controls.Add(Me.Label51)
        Me._pipeLengthGroupBox.Controls.Add(Me._lengthLabel2)
        Me._pipeLengthGroupBox.Controls.Add(Me._lengthLabel1)
        Me._pipeLengthGroupBox.Controls.Add(Me.Label33)
        Me._pipeLengthGroupBox.Controls.Add(Me.Label21)
        Me._pipeLengthGroupBox.Controls.Add(Me.Label20)
        Me._pipeLengthGroupBox.Controls.Add(Me.Label19)
        Me._pipeLengthGroupBox.Controls.Add(Me.Label18)
        Me._pipeLengthGroupBox.Controls.Add(Me._equivalentLengthUpDown)
        Me._pipeLengthGroupBox.Controls.Add(Me._bendCountNormalUpDown)
        Me._pipeLengthGroupBox.Controls.Add(Me._equivalentRatioUpDown)
        Me._pipeLengthGroupBox.Controls.Add(Me._pipeLengthNumUpDown)
        Me._pipeLengthGroupBox.Controls.Add(Me._ratioAutoButton)
        Me._pipeLengthGroupBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._pipeLengthGroupBox.Location = New System.Drawing.Point(308, 242)
        Me._pipeLengthGroupBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._pipeLengthGroupBox.Name = "_pipeLengthGroupBox"
        Me._pipeLengthGroupBox.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._pipeLengthGroupBox.Size = New System.Drawing.Size(240, 216)
        Me._pipeLengthGroupBox.TabIndex = 6
        Me._pipeLengthGroupBox.TabStop = False
        Me._pipeLengthGroupBox.Tag = "D0020F0067"
        Me._pipeLengthGroupBox.Text = "Pipe Length"
        '
        '_bendCountLongUpDown
        '
        Me._bendCountLongUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._bendCountLongUpDown.Location = New System.Drawing.Point(138, 143)
        Me._bendCountLongUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._bendCountLongUpDown.Name = "_bendCountLongUpDown"
        Me._bendCountLongUpDown.Size = New System.Drawing.Size(55, 21)
        Me._bendCountLongUpDown.TabIndex = 30
        Me._bendCountLongUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.Location = New System.Drawing.Point(105, 122)
        Me.Label51.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(27, 15)
        Me.Label51.TabIndex = 35
        Me.Label51.Tag = "D0020F0073"
        Me.Label51.Text = "90゜"
        '
        '_lengthLabel2
        '
        Me._lengthLabel2.AutoSize = True
        Me._lengthLabel2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lengthLabel2.Location = New System.Drawing.Point(196, 188)
        Me._lengthLabel2.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me._lengthLabel2.Name = "_lengthLabel2"
        Me._lengthLabel2.Size = New System.Drawing.Size(18, 15)
        Me._lengthLabel2.TabIndex = 34
        Me._lengthLabel2.Text = "m"
        '
        '_lengthLabel1
        '
        Me._lengthLabel1.AutoSize = True
        Me._lengthLabel1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lengthLabel1.Location = New System.Drawing.Point(196, 19)
        Me._lengthLabel1.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me._lengthLabel1.Name = "_lengthLabel1"
        Me._lengthLabel1.Size = New System.Drawing.Size(27, 15)
        Me._lengthLabel1.TabIndex = 33
        Me._lengthLabel1.Text = "feet"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(68, 146)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(64, 14)
        Me.Label33.TabIndex = 32
        Me.Label33.Tag = "D0019F0081"
        Me.Label33.Text = "Long radius"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(25, 168)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(76, 14)
        Me.Label21.TabIndex = 20
        Me.Label21.Tag = "D0020F0075"
        Me.Label21.Text = "or Direct Imput"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.Location = New System.Drawing.Point(25, 102)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(104, 14)
        Me.Label20.TabIndex = 19
        Me.Label20.Tag = "D0020F0072"
        Me.Label20.Text = "or Number of Bends"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label19.Location = New System.Drawing.Point(25, 58)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(119, 14)
        Me.Label19.TabIndex = 18
        Me.Label19.Tag = "D0014F0017"
        Me.Label19.Text = "Equivalent Length Ratio"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(7, 43)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(105, 14)
        Me.Label18.TabIndex = 17
        Me.Label18.Tag = "D0020F0069"
        Me.Label18.Text = "Equivalent Length"
        '
        '_equivalentLengthUpDown
        '
        Me._equivalentLengthUpDown.DecimalPlaces = 2
        Me._equivalentLengthUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._equivalentLengthUpDown.Location = New System.Drawing.Point(103, 186)
        Me._equivalentLengthUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._equivalentLengthUpDown.Name = "_equivalentLengthUpDown"
        Me._equivalentLengthUpDown.Size = New System.Drawing.Size(90, 21)
        Me._equivalentLengthUpDown.TabIndex = 31
        Me._equivalentLengthUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_bendCountNormalUpDown
        '
        Me._bendCountNormalUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._bendCountNormalUpDown.Location = New System.Drawing.Point(138, 120)
        Me._bendCountNormalUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._bendCountNormalUpDown.Name = "_bendCountNormalUpDown"
        Me._bendCountNormalUpDown.Size = New System.Drawing.Size(55, 21)
        Me._bendCountNormalUpDown.TabIndex = 29
        Me._bendCountNormalUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_equivalentRatioUpDown
        '
        Me._equivalentRatioUpDown.DecimalPlaces = 1
        Me._equivalentRatioUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._equivalentRatioUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._equivalentRatioUpDown.Location = New System.Drawing.Point(118, 73)
        Me._equivalentRatioUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._equivalentRatioUpDown.Name = "_equivalentRatioUpDown"
        Me._equivalentRatioUpDown.Size = New System.Drawing.Size(75, 21)
        Me._equivalentRatioUpDown.TabIndex = 28
        Me._equivalentRatioUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_pipeLengthNumUpDown
        '
        Me._pipeLengthNumUpDown.DecimalPlaces = 2
        Me._pipeLengthNumUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._pipeLengthNumUpDown.Location = New System.Drawing.Point(103, 17)
        Me._pipeLengthNumUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._pipeLengthNumUpDown.Name = "_pipeLengthNumUpDown"
        Me._pipeLengthNumUpDown.Size = New System.Drawing.Size(90, 21)
        Me._pipeLengthNumUpDown.TabIndex = 26
        Me._pipeLengthNumUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_ratioAutoButton
        '
        Me._ratioAutoButton.BackgroundImage = My.Resources.Resources.autocheck_btn
        Me._ratioAutoButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ratioAutoButton.Location = New System.Drawing.Point(45, 72)
        Me._ratioAutoButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._ratioAutoButton.Name = "_ratioAutoButton"
        Me._ratioAutoButton.Size = New System.Drawing.Size(51, 23)
        Me._ratioAutoButton.TabIndex = 27
        Me._ratioAutoButton.Tag = "D0020F0071"
        Me._ratioAutoButton.Text = "Auto"
        Me._ratioAutoButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._ratioAutoButton.UseVisualStyleBackColor = True
        '
        '_elevationGroupBox
        '
        Me._elevationGroupBox.Controls.Add(Me._aboveOUAutoButton)
        Me._elevationGroupBox.Controls.Add(Me._elevationLabel)
        Me._elevationGroupBox.Controls.Add(Me._lengthLabel5)
        Me._elevationGroupBox.Controls.Add(Me._elevationNumericUpDown)
        Me._elevationGroupBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._elevationGroupBox.Location = New System.Drawing.Point(308, 504)
        Me._elevationGroupBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._elevationGroupBox.Name = "_elevationGroupBox"
        Me._elevationGroupBox.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._elevationGroupBox.Size = New System.Drawing.Size(240, 57)
        Me._elevationGroupBox.TabIndex = 8
        Me._elevationGroupBox.TabStop = False
        Me._elevationGroupBox.Tag = "D0019F0083"
        Me._elevationGroupBox.Text = "Elevation (relative to Outdoor unit)"
        '
        '_aboveOUAutoButton
        '
        Me._aboveOUAutoButton.BackgroundImage = My.Resources.Resources.autocheck_btn
        Me._aboveOUAutoButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._aboveOUAutoButton.Location = New System.Drawing.Point(45, 26)
        Me._aboveOUAutoButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._aboveOUAutoButton.Name = "_aboveOUAutoButton"
        Me._aboveOUAutoButton.Size = New System.Drawing.Size(51, 23)
        Me._aboveOUAutoButton.TabIndex = 0
        Me._aboveOUAutoButton.Tag = "D0020F0071"
        Me._aboveOUAutoButton.Text = "Auto"
        Me._aboveOUAutoButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._aboveOUAutoButton.UseVisualStyleBackColor = True
        '
        '_elevationLabel
        '
        Me._elevationLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._elevationLabel.Location = New System.Drawing.Point(8, 14)
        Me._elevationLabel.Name = "_elevationLabel"
        Me._elevationLabel.Size = New System.Drawing.Size(105, 14)
        Me._elevationLabel.TabIndex = 38
        Me._elevationLabel.Tag = "D0019F0084"
        Me._elevationLabel.Text = "Above Outdoor Unit"
        Me._elevationLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_lengthLabel5
        '
        Me._lengthLabel5.AutoSize = True
        Me._lengthLabel5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lengthLabel5.Location = New System.Drawing.Point(197, 29)
        Me._lengthLabel5.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me._lengthLabel5.Name = "_lengthLabel5"
        Me._lengthLabel5.Size = New System.Drawing.Size(18, 15)
        Me._lengthLabel5.TabIndex = 37
        Me._lengthLabel5.Text = "m"
        '
        '_elevationNumericUpDown
        '
        Me._elevationNumericUpDown.DecimalPlaces = 2
        Me._elevationNumericUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._elevationNumericUpDown.Location = New System.Drawing.Point(113, 27)
        Me._elevationNumericUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._elevationNumericUpDown.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me._elevationNumericUpDown.Name = "_elevationNumericUpDown"
        Me._elevationNumericUpDown.Size = New System.Drawing.Size(80, 21)
        Me._elevationNumericUpDown.TabIndex = 1
        Me._elevationNumericUpDown.Tag = "33"
        Me._elevationNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me._fanSpeedButton)
        Me.GroupBox2.Controls.Add(Me._iuNameTextBox)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me._fanSpeedComboBox)
        Me.GroupBox2.Controls.Add(Me._typeComboBox)
        Me.GroupBox2.Controls.Add(Me._modelComboBox)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(12, 75)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(285, 160)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = "D0020F0005"
        Me.GroupBox2.Text = "Indoor Unit"
        '
        '_fanSpeedButton
        '
        Me._fanSpeedButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fanSpeedButton.Location = New System.Drawing.Point(248, 125)
        Me._fanSpeedButton.Name = "_fanSpeedButton"
        Me._fanSpeedButton.Size = New System.Drawing.Size(24, 23)
        Me._fanSpeedButton.TabIndex = 7
        Me._fanSpeedButton.Text = "..."
        Me._fanSpeedButton.UseVisualStyleBackColor = True
        '
        '_iuNameTextBox
        '
        Me._iuNameTextBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._iuNameTextBox.Location = New System.Drawing.Point(12, 126)
        Me._iuNameTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._iuNameTextBox.Name = "_iuNameTextBox"
        Me._iuNameTextBox.Size = New System.Drawing.Size(120, 20)
        Me._iuNameTextBox.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(9, 112)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 14)
        Me.Label4.TabIndex = 7
        Me.Label4.Tag = "D0019F0070"
        Me.Label4.Text = "Name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 14)
        Me.Label3.TabIndex = 6
        Me.Label3.Tag = "D0020F0008"
        Me.Label3.Text = "Model:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(33, 14)
        Me.Label2.TabIndex = 5
        Me.Label2.Tag = "D0020F0007"
        Me.Label2.Text = "Type:"
        '
        '_fanSpeedComboBox
        '
        Me._fanSpeedComboBox.BackColor = System.Drawing.Color.White
        Me._fanSpeedComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fanSpeedComboBox.FormattingEnabled = True
        Me._fanSpeedComboBox.Location = New System.Drawing.Point(152, 126)
        Me._fanSpeedComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._fanSpeedComboBox.Name = "_fanSpeedComboBox"
        Me._fanSpeedComboBox.Size = New System.Drawing.Size(90, 22)
        Me._fanSpeedComboBox.TabIndex = 6
        '
        '_typeComboBox
        '
        Me._typeComboBox.BackColor = System.Drawing.SystemColors.ControlLight
        Me._typeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._typeComboBox.DropDownWidth = _remoteComboWidth
        Me._typeComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._typeComboBox.FormattingEnabled = True
        Me._typeComboBox.Items.AddRange(New Object() {"4-Way Cassette", "Compact 4-Way Cassette", "2-Way Cassette", "1-Way Cassette", "Standard Concealed Duct", "High Static Pressure Concealed Duct", "Slim Concealed Duct", "Celling", "High Wall Standard (Series 3)", "High Wall Compact (Series 4)", "Concealed Floor Standing", "Floor Standing Cabinet", "Tall Floor Standing", "Bi-Flow Console", "Fresh Air", "Air-to-Air Standard", "Air-to-Air with DX-Coil", "Air-to-Air with DX-Coil & Humidifier", "DX Kit", "Hot Water Module"})
        Me._typeComboBox.Location = New System.Drawing.Point(12, 35)
        Me._typeComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._typeComboBox.Name = "_typeComboBox"
        Me._typeComboBox.Size = New System.Drawing.Size(_remoteComboWidth, 22)
        Me._typeComboBox.TabIndex = 3
        '
        '_modelComboBox
        '
        Me._modelComboBox.BackColor = System.Drawing.SystemColors.ControlLight
        Me._modelComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._modelComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._modelComboBox.FormattingEnabled = True
        Me._modelComboBox.Items.AddRange(New Object() {"MMU-AP0184HP1-E(5.6kW)"})
        Me._modelComboBox.Location = New System.Drawing.Point(11, 79)
        Me._modelComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._modelComboBox.Name = "_modelComboBox"
        Me._modelComboBox.Size = New System.Drawing.Size(261, 22)
        Me._modelComboBox.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(150, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 14)
        Me.Label5.TabIndex = 8
        Me.Label5.Tag = "D0020F0020"
        Me.Label5.Text = "FanSpeed"
        '
        '_infoGroupBox
        '
        Me._infoGroupBox.Controls.Add(Me._correctedHeatingLabel)
        Me._infoGroupBox.Controls.Add(Me._correctedSensibleLabel)
        Me._infoGroupBox.Controls.Add(Me._correctedCoolingLabel)
        Me._infoGroupBox.Controls.Add(Me._heatingCapabillityLabel)
        Me._infoGroupBox.Controls.Add(Me._sensibleCapabillityLabel)
        Me._infoGroupBox.Controls.Add(Me._coolingCapabillityLabel)
        Me._infoGroupBox.Controls.Add(Me._ratedHeatingLabel)
        Me._infoGroupBox.Controls.Add(Me._ratedSensibleLabel)
        Me._infoGroupBox.Controls.Add(Me._ratedCoolingLabel)
        Me._infoGroupBox.Controls.Add(Me._capacityCodeLabel)
        Me._infoGroupBox.Controls.Add(Me._capacityLabel12)
        Me._infoGroupBox.Controls.Add(Me._capacityLabel11)
        Me._infoGroupBox.Controls.Add(Me._capacityLabel10)
        Me._infoGroupBox.Controls.Add(Me._capacityLabel9)
        Me._infoGroupBox.Controls.Add(Me._capacityLabel8)
        Me._infoGroupBox.Controls.Add(Me._capacityLabel7)
        Me._infoGroupBox.Controls.Add(Me._capacityLabel6)
        Me._infoGroupBox.Controls.Add(Me._capacityLabel5)
        Me._infoGroupBox.Controls.Add(Me._capacityLabel4)
        Me._infoGroupBox.Controls.Add(Me.Label36)
        Me._infoGroupBox.Controls.Add(Me.Label35)
        Me._infoGroupBox.Controls.Add(Me.Label34)
        Me._infoGroupBox.Controls.Add(Me.Label30)
        Me._infoGroupBox.Controls.Add(Me.Label29)
        Me._infoGroupBox.Controls.Add(Me.Label28)
        Me._infoGroupBox.Controls.Add(Me._capabillitySensLabel)
        Me._infoGroupBox.Controls.Add(Me._capabilityCoolLabel)
        Me._infoGroupBox.Controls.Add(Me._capabilityHeatLabel)
        Me._infoGroupBox.Controls.Add(Me.Label24)
        Me._infoGroupBox.Controls.Add(Me.Label23)
        Me._infoGroupBox.Controls.Add(Me._capaCodeTitleLabel)
        Me._infoGroupBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._infoGroupBox.Location = New System.Drawing.Point(559, 8)
        Me._infoGroupBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._infoGroupBox.Name = "_infoGroupBox"
        Me._infoGroupBox.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._infoGroupBox.Size = New System.Drawing.Size(280, 227)
        Me._infoGroupBox.TabIndex = 9
        Me._infoGroupBox.TabStop = False
        Me._infoGroupBox.Tag = "D0020F0077"
        Me._infoGroupBox.Text = "Capacity Information"
        '
        '_correctedHeatingLabel
        '
        Me._correctedHeatingLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._correctedHeatingLabel.Location = New System.Drawing.Point(130, 206)
        Me._correctedHeatingLabel.Name = "_correctedHeatingLabel"
        Me._correctedHeatingLabel.Size = New System.Drawing.Size(75, 15)
        Me._correctedHeatingLabel.TabIndex = 53
        Me._correctedHeatingLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_correctedSensibleLabel
        '
        Me._correctedSensibleLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._correctedSensibleLabel.Location = New System.Drawing.Point(130, 188)
        Me._correctedSensibleLabel.Name = "_correctedSensibleLabel"
        Me._correctedSensibleLabel.Size = New System.Drawing.Size(75, 15)
        Me._correctedSensibleLabel.TabIndex = 52
        Me._correctedSensibleLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_correctedCoolingLabel
        '
        Me._correctedCoolingLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._correctedCoolingLabel.Location = New System.Drawing.Point(130, 170)
        Me._correctedCoolingLabel.Name = "_correctedCoolingLabel"
        Me._correctedCoolingLabel.Size = New System.Drawing.Size(75, 15)
        Me._correctedCoolingLabel.TabIndex = 51
        Me._correctedCoolingLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_heatingCapabillityLabel
        '
        Me._heatingCapabillityLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._heatingCapabillityLabel.Location = New System.Drawing.Point(130, 142)
        Me._heatingCapabillityLabel.Name = "_heatingCapabillityLabel"
        Me._heatingCapabillityLabel.Size = New System.Drawing.Size(75, 15)
        Me._heatingCapabillityLabel.TabIndex = 50
        Me._heatingCapabillityLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_sensibleCapabillityLabel
        '
        Me._sensibleCapabillityLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sensibleCapabillityLabel.Location = New System.Drawing.Point(130, 124)
        Me._sensibleCapabillityLabel.Name = "_sensibleCapabillityLabel"
        Me._sensibleCapabillityLabel.Size = New System.Drawing.Size(75, 15)
        Me._sensibleCapabillityLabel.TabIndex = 49
        Me._sensibleCapabillityLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_coolingCapabillityLabel
        '
        Me._coolingCapabillityLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._coolingCapabillityLabel.Location = New System.Drawing.Point(130, 106)
        Me._coolingCapabillityLabel.Name = "_coolingCapabillityLabel"
        Me._coolingCapabillityLabel.Size = New System.Drawing.Size(75, 15)
        Me._coolingCapabillityLabel.TabIndex = 48
        Me._coolingCapabillityLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_ratedHeatingLabel
        '
        Me._ratedHeatingLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ratedHeatingLabel.Location = New System.Drawing.Point(130, 79)
        Me._ratedHeatingLabel.Name = "_ratedHeatingLabel"
        Me._ratedHeatingLabel.Size = New System.Drawing.Size(75, 15)
        Me._ratedHeatingLabel.TabIndex = 47
        Me._ratedHeatingLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_ratedSensibleLabel
        '
        Me._ratedSensibleLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ratedSensibleLabel.Location = New System.Drawing.Point(130, 61)
        Me._ratedSensibleLabel.Name = "_ratedSensibleLabel"
        Me._ratedSensibleLabel.Size = New System.Drawing.Size(75, 15)
        Me._ratedSensibleLabel.TabIndex = 46
        Me._ratedSensibleLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_ratedCoolingLabel
        '
        Me._ratedCoolingLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ratedCoolingLabel.Location = New System.Drawing.Point(130, 43)
        Me._ratedCoolingLabel.Name = "_ratedCoolingLabel"
        Me._ratedCoolingLabel.Size = New System.Drawing.Size(75, 15)
        Me._ratedCoolingLabel.TabIndex = 45
        Me._ratedCoolingLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_capacityCodeLabel
        '
        Me._capacityCodeLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._capacityCodeLabel.Location = New System.Drawing.Point(130, 22)
        Me._capacityCodeLabel.Name = "_capacityCodeLabel"
        Me._capacityCodeLabel.Size = New System.Drawing.Size(75, 15)
        Me._capacityCodeLabel.TabIndex = 44
        Me._capacityCodeLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_capacityLabel12
        '
        Me._capacityLabel12.AutoSize = True
        Me._capacityLabel12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._capacityLabel12.Location = New System.Drawing.Point(210, 206)
        Me._capacityLabel12.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me._capacityLabel12.Name = "_capacityLabel12"
        Me._capacityLabel12.Size = New System.Drawing.Size(22, 14)
        Me._capacityLabel12.TabIndex = 43
        Me._capacityLabel12.Text = "kW"
        '
        '_capacityLabel11
        '
        Me._capacityLabel11.AutoSize = True
        Me._capacityLabel11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._capacityLabel11.Location = New System.Drawing.Point(210, 188)
        Me._capacityLabel11.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me._capacityLabel11.Name = "_capacityLabel11"
        Me._capacityLabel11.Size = New System.Drawing.Size(22, 14)
        Me._capacityLabel11.TabIndex = 42
        Me._capacityLabel11.Text = "kW"
        '
        '_capacityLabel10
        '
        Me._capacityLabel10.AutoSize = True
        Me._capacityLabel10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._capacityLabel10.Location = New System.Drawing.Point(210, 170)
        Me._capacityLabel10.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me._capacityLabel10.Name = "_capacityLabel10"
        Me._capacityLabel10.Size = New System.Drawing.Size(22, 14)
        Me._capacityLabel10.TabIndex = 41
        Me._capacityLabel10.Text = "kW"
        '
        '_capacityLabel9
        '
        Me._capacityLabel9.AutoSize = True
        Me._capacityLabel9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._capacityLabel9.Location = New System.Drawing.Point(210, 142)
        Me._capacityLabel9.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me._capacityLabel9.Name = "_capacityLabel9"
        Me._capacityLabel9.Size = New System.Drawing.Size(22, 14)
        Me._capacityLabel9.TabIndex = 40
        Me._capacityLabel9.Text = "kW"
        '
        '_capacityLabel8
        '
        Me._capacityLabel8.AutoSize = True
        Me._capacityLabel8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._capacityLabel8.Location = New System.Drawing.Point(210, 124)
        Me._capacityLabel8.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me._capacityLabel8.Name = "_capacityLabel8"
        Me._capacityLabel8.Size = New System.Drawing.Size(22, 14)
        Me._capacityLabel8.TabIndex = 39
        Me._capacityLabel8.Text = "kW"
        '
        '_capacityLabel7
        '
        Me._capacityLabel7.AutoSize = True
        Me._capacityLabel7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._capacityLabel7.Location = New System.Drawing.Point(210, 106)
        Me._capacityLabel7.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me._capacityLabel7.Name = "_capacityLabel7"
        Me._capacityLabel7.Size = New System.Drawing.Size(22, 14)
        Me._capacityLabel7.TabIndex = 38
        Me._capacityLabel7.Text = "kW"
        '
        '_capacityLabel6
        '
        Me._capacityLabel6.AutoSize = True
        Me._capacityLabel6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._capacityLabel6.Location = New System.Drawing.Point(210, 79)
        Me._capacityLabel6.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me._capacityLabel6.Name = "_capacityLabel6"
        Me._capacityLabel6.Size = New System.Drawing.Size(22, 14)
        Me._capacityLabel6.TabIndex = 37
        Me._capacityLabel6.Text = "kW"
        '
        '_capacityLabel5
        '
        Me._capacityLabel5.AutoSize = True
        Me._capacityLabel5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._capacityLabel5.Location = New System.Drawing.Point(210, 61)
        Me._capacityLabel5.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me._capacityLabel5.Name = "_capacityLabel5"
        Me._capacityLabel5.Size = New System.Drawing.Size(41, 14)
        Me._capacityLabel5.TabIndex = 36
        Me._capacityLabel5.Text = "kBTU/h"
        '
        '_capacityLabel4
        '
        Me._capacityLabel4.AutoSize = True
        Me._capacityLabel4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._capacityLabel4.Location = New System.Drawing.Point(210, 43)
        Me._capacityLabel4.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me._capacityLabel4.Name = "_capacityLabel4"
        Me._capacityLabel4.Size = New System.Drawing.Size(41, 14)
        Me._capacityLabel4.TabIndex = 35
        Me._capacityLabel4.Text = "kBTU/h"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(15, 79)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(74, 14)
        Me.Label36.TabIndex = 34
        Me.Label36.Tag = "D0020F0082"
        Me.Label36.Text = "Rated Heating"
        '
        'Label35
        '
        Me.Label35.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label35.Location = New System.Drawing.Point(14, 163)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(250, 1)
        Me.Label35.TabIndex = 33
        '
        'Label34
        '
        Me.Label34.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label34.Location = New System.Drawing.Point(12, 99)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(250, 1)
        Me.Label34.TabIndex = 32
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(15, 206)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(94, 14)
        Me.Label30.TabIndex = 29
        Me.Label30.Tag = "D0020F0088"
        Me.Label30.Text = "Corrected Heating"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(15, 188)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(99, 14)
        Me.Label29.TabIndex = 28
        Me.Label29.Tag = "D0020F0087"
        Me.Label29.Text = "Corrected Sensible"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(15, 170)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(93, 14)
        Me.Label28.TabIndex = 27
        Me.Label28.Tag = "D0020F0086"
        Me.Label28.Text = "Corrected Cooling"
        '
        '_capabillitySensLabel
        '
        Me._capabillitySensLabel.AutoSize = True
        Me._capabillitySensLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._capabillitySensLabel.Location = New System.Drawing.Point(15, 124)
        Me._capabillitySensLabel.Name = "_capabillitySensLabel"
        Me._capabillitySensLabel.Size = New System.Drawing.Size(99, 14)
        Me._capabillitySensLabel.TabIndex = 26
        Me._capabillitySensLabel.Tag = "D0020F0084"
        Me._capabillitySensLabel.Text = "Sensible Capabillity"
        '
        '_capabilityCoolLabel
        '
        Me._capabilityCoolLabel.AutoSize = True
        Me._capabilityCoolLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._capabilityCoolLabel.Location = New System.Drawing.Point(15, 106)
        Me._capabilityCoolLabel.Name = "_capabilityCoolLabel"
        Me._capabilityCoolLabel.Size = New System.Drawing.Size(93, 14)
        Me._capabilityCoolLabel.TabIndex = 25
        Me._capabilityCoolLabel.Tag = "D0020F0083"
        Me._capabilityCoolLabel.Text = "Cooling Capabillity"
        '
        '_capabilityHeatLabel
        '
        Me._capabilityHeatLabel.AutoSize = True
        Me._capabilityHeatLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._capabilityHeatLabel.Location = New System.Drawing.Point(15, 142)
        Me._capabilityHeatLabel.Name = "_capabilityHeatLabel"
        Me._capabilityHeatLabel.Size = New System.Drawing.Size(94, 14)
        Me._capabilityHeatLabel.TabIndex = 24
        Me._capabilityHeatLabel.Tag = "D0020F0085"
        Me._capabilityHeatLabel.Text = "Heating Capabillity"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(15, 61)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(79, 14)
        Me.Label24.TabIndex = 23
        Me.Label24.Tag = "D0020F0081"
        Me.Label24.Text = "Rated Sensible"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(15, 43)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(73, 14)
        Me.Label23.TabIndex = 22
        Me.Label23.Tag = "D0020F0079"
        Me.Label23.Text = "Rated Cooling"
        '
        '_capaCodeTitleLabel
        '
        Me._capaCodeTitleLabel.AutoSize = True
        Me._capaCodeTitleLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._capaCodeTitleLabel.Location = New System.Drawing.Point(15, 23)
        Me._capaCodeTitleLabel.Name = "_capaCodeTitleLabel"
        Me._capaCodeTitleLabel.Size = New System.Drawing.Size(77, 14)
        Me._capaCodeTitleLabel.TabIndex = 21
        Me._capaCodeTitleLabel.Tag = "D0020F0078"
        Me._capaCodeTitleLabel.Text = "Capacity Code"
        '
        '_sensMarginLabel
        '
        Me._sensMarginLabel.AutoSize = True
        Me._sensMarginLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sensMarginLabel.Location = New System.Drawing.Point(15, 13)
        Me._sensMarginLabel.Name = "_sensMarginLabel"
        Me._sensMarginLabel.Size = New System.Drawing.Size(21, 14)
        Me._sensMarginLabel.TabIndex = 54
        Me._sensMarginLabel.Text = "SC"
        '
        '_senspercentLabel
        '
        Me._senspercentLabel.AutoSize = True
        Me._senspercentLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._senspercentLabel.Location = New System.Drawing.Point(108, 13)
        Me._senspercentLabel.Name = "_senspercentLabel"
        Me._senspercentLabel.Size = New System.Drawing.Size(17, 14)
        Me._senspercentLabel.TabIndex = 56
        Me._senspercentLabel.Tag = "D0020F0033"
        Me._senspercentLabel.Text = "%"
        '
        '_sensMarginNum
        '
        Me._sensMarginNum.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._sensMarginNum.Location = New System.Drawing.Point(44, 11)
        Me._sensMarginNum.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._sensMarginNum.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me._sensMarginNum.Name = "_sensMarginNum"
        Me._sensMarginNum.Size = New System.Drawing.Size(55, 20)
        Me._sensMarginNum.TabIndex = 55
        Me._sensMarginNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        '_requireGroupBox
        '
        Me._requireGroupBox.Controls.Add(Me._requiredHeatingNumericUpDown)
        Me._requireGroupBox.Controls.Add(Me._requiredCoolingNumericUpDown)
        Me._requireGroupBox.Controls.Add(Me._capacityLabel3)
        Me._requireGroupBox.Controls.Add(Me._capacityLabel2)
        Me._requireGroupBox.Controls.Add(Me._capacityLabel1)
        Me._requireGroupBox.Controls.Add(Me._excludeAutoSizeCheckBox)
        Me._requireGroupBox.Controls.Add(Me._reqHeatLabel)
        Me._requireGroupBox.Controls.Add(Me.Label10)
        Me._requireGroupBox.Controls.Add(Me._requiredSebsibleNumericUpDown)
        Me._requireGroupBox.Controls.Add(Me._reqSensabel)
        Me._requireGroupBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._requireGroupBox.Location = New System.Drawing.Point(308, 8)
        Me._requireGroupBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._requireGroupBox.Name = "_requireGroupBox"
        Me._requireGroupBox.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._requireGroupBox.Size = New System.Drawing.Size(240, 106)
        Me._requireGroupBox.TabIndex = 4
        Me._requireGroupBox.TabStop = False
        Me._requireGroupBox.Tag = "D0020F0060"
        Me._requireGroupBox.Text = "Required Capacity"
        '
        '_requiredHeatingNumericUpDown
        '
        Me._requiredHeatingNumericUpDown.DecimalPlaces = 1
        Me._requiredHeatingNumericUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._requiredHeatingNumericUpDown.Location = New System.Drawing.Point(128, 62)
        Me._requiredHeatingNumericUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._requiredHeatingNumericUpDown.Name = "_requiredHeatingNumericUpDown"
        Me._requiredHeatingNumericUpDown.Size = New System.Drawing.Size(65, 21)
        Me._requiredHeatingNumericUpDown.TabIndex = 20
        Me._requiredHeatingNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_requiredCoolingNumericUpDown
        '
        Me._requiredCoolingNumericUpDown.DecimalPlaces = 1
        Me._requiredCoolingNumericUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._requiredCoolingNumericUpDown.Location = New System.Drawing.Point(128, 18)
        Me._requiredCoolingNumericUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._requiredCoolingNumericUpDown.Name = "_requiredCoolingNumericUpDown"
        Me._requiredCoolingNumericUpDown.Size = New System.Drawing.Size(65, 21)
        Me._requiredCoolingNumericUpDown.TabIndex = 18
        Me._requiredCoolingNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_capacityLabel3
        '
        Me._capacityLabel3.AutoSize = True
        Me._capacityLabel3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._capacityLabel3.Location = New System.Drawing.Point(196, 65)
        Me._capacityLabel3.Name = "_capacityLabel3"
        Me._capacityLabel3.Size = New System.Drawing.Size(41, 14)
        Me._capacityLabel3.TabIndex = 20
        Me._capacityLabel3.Tag = ""
        Me._capacityLabel3.Text = "kBTU/h"
        '
        '_capacityLabel2
        '
        Me._capacityLabel2.AutoSize = True
        Me._capacityLabel2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._capacityLabel2.Location = New System.Drawing.Point(196, 43)
        Me._capacityLabel2.Name = "_capacityLabel2"
        Me._capacityLabel2.Size = New System.Drawing.Size(22, 14)
        Me._capacityLabel2.TabIndex = 19
        Me._capacityLabel2.Tag = ""
        Me._capacityLabel2.Text = "kW"
        '
        '_capacityLabel1
        '
        Me._capacityLabel1.AutoSize = True
        Me._capacityLabel1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._capacityLabel1.Location = New System.Drawing.Point(196, 21)
        Me._capacityLabel1.Name = "_capacityLabel1"
        Me._capacityLabel1.Size = New System.Drawing.Size(22, 14)
        Me._capacityLabel1.TabIndex = 18
        Me._capacityLabel1.Tag = ""
        Me._capacityLabel1.Text = "kW"
        '
        '_excludeAutoSizeCheckBox
        '
        Me._excludeAutoSizeCheckBox.AutoSize = True
        Me._excludeAutoSizeCheckBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._excludeAutoSizeCheckBox.Location = New System.Drawing.Point(14, 85)
        Me._excludeAutoSizeCheckBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._excludeAutoSizeCheckBox.Name = "_excludeAutoSizeCheckBox"
        Me._excludeAutoSizeCheckBox.Size = New System.Drawing.Size(133, 18)
        Me._excludeAutoSizeCheckBox.TabIndex = 21
        Me._excludeAutoSizeCheckBox.Tag = "D0020F0064"
        Me._excludeAutoSizeCheckBox.Text = "Exclude from autosize"
        Me._excludeAutoSizeCheckBox.UseVisualStyleBackColor = True
        '
        '_reqHeatLabel
        '
        Me._reqHeatLabel.AutoSize = True
        Me._reqHeatLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._reqHeatLabel.Location = New System.Drawing.Point(11, 65)
        Me._reqHeatLabel.Name = "_reqHeatLabel"
        Me._reqHeatLabel.Size = New System.Drawing.Size(86, 14)
        Me._reqHeatLabel.TabIndex = 11
        Me._reqHeatLabel.Tag = "D0019F0076"
        Me._reqHeatLabel.Text = "Require Heating:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(11, 21)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(85, 14)
        Me.Label10.TabIndex = 9
        Me.Label10.Tag = "D0019F0074"
        Me.Label10.Text = "Require Cooling:"
        '
        '_requiredSebsibleNumericUpDown
        '
        Me._requiredSebsibleNumericUpDown.DecimalPlaces = 1
        Me._requiredSebsibleNumericUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._requiredSebsibleNumericUpDown.Location = New System.Drawing.Point(128, 40)
        Me._requiredSebsibleNumericUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._requiredSebsibleNumericUpDown.Name = "_requiredSebsibleNumericUpDown"
        Me._requiredSebsibleNumericUpDown.Size = New System.Drawing.Size(65, 21)
        Me._requiredSebsibleNumericUpDown.TabIndex = 19
        Me._requiredSebsibleNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_reqSensabel
        '
        Me._reqSensabel.AutoSize = True
        Me._reqSensabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._reqSensabel.Location = New System.Drawing.Point(11, 43)
        Me._reqSensabel.Name = "_reqSensabel"
        Me._reqSensabel.Size = New System.Drawing.Size(91, 14)
        Me._reqSensabel.TabIndex = 10
        Me._reqSensabel.Tag = "D0019F0075"
        Me._reqSensabel.Text = "Require Sensible:"
        '
        '_controlsGroupBox
        '
        Me._controlsGroupBox.Controls.Add(Me._follwerErrorPicture)
        Me._controlsGroupBox.Controls.Add(Me._headerErrorPicture)
        Me._controlsGroupBox.Controls.Add(Me._rmFollwerC1Combo)
        Me._controlsGroupBox.Controls.Add(Me._rmHeaderC1Combo)
        Me._controlsGroupBox.Controls.Add(Me._groupComboBox)
        Me._controlsGroupBox.Controls.Add(Me.Label9)
        Me._controlsGroupBox.Controls.Add(Me.Label8)
        Me._controlsGroupBox.Controls.Add(Me._ctlFollowerRadioButton)
        Me._controlsGroupBox.Controls.Add(Me._ctlHeaderRadioButton)
        Me._controlsGroupBox.Controls.Add(Me._ctlIndividualRadioButton)
        Me._controlsGroupBox.Controls.Add(Me._scheduleComboBox)
        Me._controlsGroupBox.Controls.Add(Me._groupInfoButton)
        Me._controlsGroupBox.Controls.Add(Me._scheduleCheckBox)
        Me._controlsGroupBox.Controls.Add(Me._groupLabel)
        Me._controlsGroupBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._controlsGroupBox.Location = New System.Drawing.Point(12, 242)
        Me._controlsGroupBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._controlsGroupBox.Name = "_controlsGroupBox"
        Me._controlsGroupBox.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._controlsGroupBox.Size = New System.Drawing.Size(285, 216)
        Me._controlsGroupBox.TabIndex = 2
        Me._controlsGroupBox.TabStop = False
        Me._controlsGroupBox.Tag = "D0020F0051"
        Me._controlsGroupBox.Text = "Controls"
        '
        '_follwerErrorPicture
        '
        Me._follwerErrorPicture.Image = My.Resources.Resources.exclamation
        Me._follwerErrorPicture.Location = New System.Drawing.Point(258, 181)
        Me._follwerErrorPicture.Name = "_follwerErrorPicture"
        Me._follwerErrorPicture.Size = New System.Drawing.Size(21, 21)
        Me._follwerErrorPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._follwerErrorPicture.TabIndex = 24
        Me._follwerErrorPicture.TabStop = False
        Me._follwerErrorPicture.Visible = False
        '
        '_headerErrorPicture
        '
        Me._headerErrorPicture.Image = My.Resources.Resources.exclamation
        Me._headerErrorPicture.Location = New System.Drawing.Point(258, 100)
        Me._headerErrorPicture.Name = "_headerErrorPicture"
        Me._headerErrorPicture.Size = New System.Drawing.Size(21, 21)
        Me._headerErrorPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._headerErrorPicture.TabIndex = 23
        Me._headerErrorPicture.TabStop = False
        Me._headerErrorPicture.Visible = False
        '
        '_rmFollwerC1Combo
        '
        Me._rmFollwerC1Combo.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me._rmFollwerC1Combo.AllowColMove = False
        Me._rmFollwerC1Combo.AllowColSelect = True
        Me._rmFollwerC1Combo.AllowSort = False
        Me._rmFollwerC1Combo.AutoSize = False
        Me._rmFollwerC1Combo.Caption = ""
        Me._rmFollwerC1Combo.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me._rmFollwerC1Combo.ComboStyle = C1.Win.C1List.ComboStyleEnum.DropdownList
        Me._rmFollwerC1Combo.ContentHeight = 16
        Me._rmFollwerC1Combo.DataMode = C1.Win.C1List.DataModeEnum.AddItem
        Me._rmFollwerC1Combo.DeadAreaBackColor = System.Drawing.Color.Empty
        Me._rmFollwerC1Combo.DropdownPosition = C1.Win.C1List.DropdownPositionEnum.Compact
        Me._rmFollwerC1Combo.DropDownWidth = 461
        Me._rmFollwerC1Combo.EditorBackColor = System.Drawing.SystemColors.Window
        Me._rmFollwerC1Combo.EditorForeColor = System.Drawing.SystemColors.WindowText
        Me._rmFollwerC1Combo.EmptyRows = True
        Me._rmFollwerC1Combo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._rmFollwerC1Combo.Images.Add(CType(resources.GetObject("_rmFollwerC1Combo.Images"), System.Drawing.Image))
        Me._rmFollwerC1Combo.Location = New System.Drawing.Point(12, 180)
        Me._rmFollwerC1Combo.MatchCol = C1.Win.C1List.MatchColEnum.Any
        Me._rmFollwerC1Combo.MatchEntryTimeout = CType(2000, Long)
        Me._rmFollwerC1Combo.MaxDropDownItems = CType(12, Short)
        Me._rmFollwerC1Combo.MaxLength = 32767
        Me._rmFollwerC1Combo.MouseCursor = System.Windows.Forms.Cursors.Default
        Me._rmFollwerC1Combo.Name = "_rmFollwerC1Combo"
        Me._rmFollwerC1Combo.PropBag = resources.GetString("_rmFollwerC1Combo.PropBag")
        Me._rmFollwerC1Combo.RowDivider.Style = C1.Win.C1List.LineStyleEnum.None
        Me._rmFollwerC1Combo.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me._rmFollwerC1Combo.Size = New System.Drawing.Size(_remoteComboWidth, 22)
        Me._rmFollwerC1Combo.TabIndex = 18
        Me._rmFollwerC1Combo.VisualStyle = C1.Win.C1List.VisualStyle.System
        '
        '_rmHeaderC1Combo
        '
        Me._rmHeaderC1Combo.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me._rmHeaderC1Combo.AllowColMove = False
        Me._rmHeaderC1Combo.AllowColSelect = True
        Me._rmHeaderC1Combo.AllowSort = False
        Me._rmHeaderC1Combo.AutoSize = False
        Me._rmHeaderC1Combo.Caption = ""
        Me._rmHeaderC1Combo.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me._rmHeaderC1Combo.ComboStyle = C1.Win.C1List.ComboStyleEnum.DropdownList
        Me._rmHeaderC1Combo.ContentHeight = 16
        Me._rmHeaderC1Combo.DataMode = C1.Win.C1List.DataModeEnum.AddItem
        Me._rmHeaderC1Combo.DeadAreaBackColor = System.Drawing.Color.Empty
        Me._rmHeaderC1Combo.DropdownPosition = C1.Win.C1List.DropdownPositionEnum.Compact
        Me._rmHeaderC1Combo.DropDownWidth = 594
        Me._rmHeaderC1Combo.EditorBackColor = System.Drawing.SystemColors.Window
        Me._rmHeaderC1Combo.EditorForeColor = System.Drawing.SystemColors.WindowText
        Me._rmHeaderC1Combo.EmptyRows = True
        Me._rmHeaderC1Combo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._rmHeaderC1Combo.Images.Add(CType(resources.GetObject("_rmHeaderC1Combo.Images"), System.Drawing.Image))
        Me._rmHeaderC1Combo.Location = New System.Drawing.Point(12, 100)
        Me._rmHeaderC1Combo.MatchEntryTimeout = CType(2000, Long)
        Me._rmHeaderC1Combo.MaxDropDownItems = CType(12, Short)
        Me._rmHeaderC1Combo.MaxLength = 32767
        Me._rmHeaderC1Combo.MouseCursor = System.Windows.Forms.Cursors.Default
        Me._rmHeaderC1Combo.Name = "_rmHeaderC1Combo"
        Me._rmHeaderC1Combo.PropBag = resources.GetString("_rmHeaderC1Combo.PropBag")
        Me._rmHeaderC1Combo.RowDivider.Style = C1.Win.C1List.LineStyleEnum.None
        Me._rmHeaderC1Combo.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me._rmHeaderC1Combo.Size = New System.Drawing.Size(_remoteComboWidth, 22)
        Me._rmHeaderC1Combo.TabIndex = 17
        Me._rmHeaderC1Combo.VisualStyle = C1.Win.C1List.VisualStyle.System
        '
        '_groupComboBox
        '
        Me._groupComboBox.DisplayMember = "Name"
        Me._groupComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._groupComboBox.FormattingEnabled = True
        Me._groupComboBox.Location = New System.Drawing.Point(60, 45)
        Me._groupComboBox.Name = "_groupComboBox"
        Me._groupComboBox.Size = New System.Drawing.Size(130, 22)
        Me._groupComboBox.TabIndex = 11
        Me._groupComboBox.ValueMember = "Name"
        Me._groupComboBox.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(5, 162)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(91, 14)
        Me.Label9.TabIndex = 16
        Me.Label9.Tag = "D0020F0058"
        Me.Label9.Text = "Follower Remote:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(5, 82)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(84, 14)
        Me.Label8.TabIndex = 15
        Me.Label8.Tag = "D0020F0056"
        Me.Label8.Text = "Header Remote:"
        '
        '_ctlFollowerRadioButton
        '
        Me._ctlFollowerRadioButton.AutoSize = True
        Me._ctlFollowerRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ctlFollowerRadioButton.Location = New System.Drawing.Point(164, 16)
        Me._ctlFollowerRadioButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._ctlFollowerRadioButton.Name = "_ctlFollowerRadioButton"
        Me._ctlFollowerRadioButton.Size = New System.Drawing.Size(72, 19)
        Me._ctlFollowerRadioButton.TabIndex = 10
        Me._ctlFollowerRadioButton.Tag = "D0020F0054"
        Me._ctlFollowerRadioButton.Text = "Follower"
        Me._ctlFollowerRadioButton.UseVisualStyleBackColor = True
        '
        '_ctlHeaderRadioButton
        '
        Me._ctlHeaderRadioButton.AutoSize = True
        Me._ctlHeaderRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ctlHeaderRadioButton.Location = New System.Drawing.Point(92, 16)
        Me._ctlHeaderRadioButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._ctlHeaderRadioButton.Name = "_ctlHeaderRadioButton"
        Me._ctlHeaderRadioButton.Size = New System.Drawing.Size(66, 19)
        Me._ctlHeaderRadioButton.TabIndex = 9
        Me._ctlHeaderRadioButton.Tag = "D0020F0053"
        Me._ctlHeaderRadioButton.Text = "Header"
        Me._ctlHeaderRadioButton.UseVisualStyleBackColor = True
        '
        '_ctlIndividualRadioButton
        '
        Me._ctlIndividualRadioButton.AutoSize = True
        Me._ctlIndividualRadioButton.Checked = True
        Me._ctlIndividualRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ctlIndividualRadioButton.Location = New System.Drawing.Point(9, 16)
        Me._ctlIndividualRadioButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._ctlIndividualRadioButton.Name = "_ctlIndividualRadioButton"
        Me._ctlIndividualRadioButton.Size = New System.Drawing.Size(77, 19)
        Me._ctlIndividualRadioButton.TabIndex = 8
        Me._ctlIndividualRadioButton.TabStop = True
        Me._ctlIndividualRadioButton.Tag = "D0020F0052"
        Me._ctlIndividualRadioButton.Text = "Individual"
        Me._ctlIndividualRadioButton.UseVisualStyleBackColor = True
        '
        '_scheduleComboBox
        '
        Me._scheduleComboBox.BackColor = System.Drawing.Color.White
        Me._scheduleComboBox.Enabled = False
        Me._scheduleComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._scheduleComboBox.FormattingEnabled = True
        Me._scheduleComboBox.Items.AddRange(New Object() {"- none -"})
        Me._scheduleComboBox.Location = New System.Drawing.Point(121, 128)
        Me._scheduleComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._scheduleComboBox.Name = "_scheduleComboBox"
        Me._scheduleComboBox.Size = New System.Drawing.Size(151, 22)
        Me._scheduleComboBox.TabIndex = 15
        '
        '_groupInfoButton
        '
        Me._groupInfoButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._groupInfoButton.Location = New System.Drawing.Point(197, 44)
        Me._groupInfoButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._groupInfoButton.Name = "_groupInfoButton"
        Me._groupInfoButton.Size = New System.Drawing.Size(72, 23)
        Me._groupInfoButton.TabIndex = 12
        Me._groupInfoButton.Tag = "D0020F0055"
        Me._groupInfoButton.Text = "Group Info"
        Me._groupInfoButton.UseVisualStyleBackColor = True
        Me._groupInfoButton.Visible = False
        '
        '_scheduleCheckBox
        '
        Me._scheduleCheckBox.AutoSize = True
        Me._scheduleCheckBox.Enabled = False
        Me._scheduleCheckBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._scheduleCheckBox.Location = New System.Drawing.Point(12, 130)
        Me._scheduleCheckBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._scheduleCheckBox.Name = "_scheduleCheckBox"
        Me._scheduleCheckBox.Size = New System.Drawing.Size(103, 18)
        Me._scheduleCheckBox.TabIndex = 14
        Me._scheduleCheckBox.Tag = "D0020F0057"
        Me._scheduleCheckBox.Text = "Schedule Timer:"
        Me._scheduleCheckBox.UseVisualStyleBackColor = True
        '
        '_groupLabel
        '
        Me._groupLabel.AutoSize = True
        Me._groupLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._groupLabel.Location = New System.Drawing.Point(14, 48)
        Me._groupLabel.Name = "_groupLabel"
        Me._groupLabel.Size = New System.Drawing.Size(40, 14)
        Me._groupLabel.TabIndex = 13
        Me._groupLabel.Tag = "D0020F0114"
        Me._groupLabel.Text = "Group:"
        Me._groupLabel.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me._roomComboBox)
        Me.GroupBox1.Controls.Add(Me._locatRoomsButton)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(285, 60)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "D0020F0048"
        Me.GroupBox1.Text = "Location"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 14)
        Me.Label1.TabIndex = 2
        Me.Label1.Tag = "D0020F0003"
        Me.Label1.Text = "Room:"
        '
        '_roomComboBox
        '
        Me._roomComboBox.BackColor = System.Drawing.SystemColors.ControlLight
        Me._roomComboBox.DisplayMember = "RoomName"
        Me._roomComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._roomComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._roomComboBox.FormattingEnabled = True
        Me._roomComboBox.Items.AddRange(New Object() {"- none -"})
        Me._roomComboBox.Location = New System.Drawing.Point(15, 30)
        Me._roomComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._roomComboBox.Name = "_roomComboBox"
        Me._roomComboBox.Size = New System.Drawing.Size(188, 22)
        Me._roomComboBox.TabIndex = 1
        Me._roomComboBox.TabStop = False
        Me._roomComboBox.ValueMember = "Key"
        '
        '_locatRoomsButton
        '
        Me._locatRoomsButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._locatRoomsButton.Location = New System.Drawing.Point(209, 29)
        Me._locatRoomsButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._locatRoomsButton.Name = "_locatRoomsButton"
        Me._locatRoomsButton.Size = New System.Drawing.Size(63, 23)
        Me._locatRoomsButton.TabIndex = 2
        Me._locatRoomsButton.Tag = "D0020F0049"
        Me._locatRoomsButton.Text = "Rooms..."
        Me._locatRoomsButton.UseVisualStyleBackColor = True
        '
        '_staticGroupBox
        '
        Me._staticGroupBox.Controls.Add(Me._blowoffCheck)
        Me._staticGroupBox.Controls.Add(Me._showGraphButton)
        Me._staticGroupBox.Controls.Add(Me._airVolumeUnitLabel)
        Me._staticGroupBox.Controls.Add(Me._pressureUnitLabel)
        Me._staticGroupBox.Controls.Add(Me.Label11)
        Me._staticGroupBox.Controls.Add(Me.Label7)
        Me._staticGroupBox.Controls.Add(Me._airVolumeNum)
        Me._staticGroupBox.Controls.Add(Me._staticPressureNum)
        Me._staticGroupBox.Controls.Add(Me._hiSensibleCheck)
        Me._staticGroupBox.Controls.Add(Me._blowoffLabel)
        Me._staticGroupBox.Controls.Add(Me._tempLabelBlowoff)
        Me._staticGroupBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._staticGroupBox.Location = New System.Drawing.Point(308, 546)
        Me._staticGroupBox.Name = "_staticGroupBox"
        Me._staticGroupBox.Size = New System.Drawing.Size(240, 85)
        Me._staticGroupBox.TabIndex = 40
        Me._staticGroupBox.TabStop = False
        Me._staticGroupBox.Tag = "D0020F0123"
        Me._staticGroupBox.Text = "Static Pressure Setting"
        '
        '_blowoffCheck
        '
        Me._blowoffCheck.AutoSize = True
        Me._blowoffCheck.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._blowoffCheck.Location = New System.Drawing.Point(28, 17)
        Me._blowoffCheck.Name = "_blowoffCheck"
        Me._blowoffCheck.Size = New System.Drawing.Size(68, 18)
        Me._blowoffCheck.TabIndex = 54
        Me._blowoffCheck.Tag = "D0020F0125"
        Me._blowoffCheck.Text = "Blowoff"
        Me._blowoffCheck.UseVisualStyleBackColor = True
        '
        '_showGraphButton
        '
        Me._showGraphButton.Image = CType(resources.GetObject("_showGraphButton.Image"), System.Drawing.Image)
        Me._showGraphButton.Location = New System.Drawing.Point(200, 9)
        Me._showGraphButton.Name = "_showGraphButton"
        Me._showGraphButton.Size = New System.Drawing.Size(37, 23)
        Me._showGraphButton.TabIndex = 36
        Me._showGraphButton.Tag = ""
        Me._showGraphButton.UseVisualStyleBackColor = True
        '
        '_airVolumeUnitLabel
        '
        Me._airVolumeUnitLabel.AutoSize = True
        Me._airVolumeUnitLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._airVolumeUnitLabel.Location = New System.Drawing.Point(197, 60)
        Me._airVolumeUnitLabel.Name = "_airVolumeUnitLabel"
        Me._airVolumeUnitLabel.Size = New System.Drawing.Size(28, 14)
        Me._airVolumeUnitLabel.TabIndex = 30
        Me._airVolumeUnitLabel.Tag = ""
        Me._airVolumeUnitLabel.Text = "m³/h"
        '
        '_pressureUnitLabel
        '
        Me._pressureUnitLabel.AutoSize = True
        Me._pressureUnitLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._pressureUnitLabel.Location = New System.Drawing.Point(197, 37)
        Me._pressureUnitLabel.Name = "_pressureUnitLabel"
        Me._pressureUnitLabel.Size = New System.Drawing.Size(19, 14)
        Me._pressureUnitLabel.TabIndex = 29
        Me._pressureUnitLabel.Tag = ""
        Me._pressureUnitLabel.Text = "Pa"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(25, 60)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(59, 14)
        Me.Label11.TabIndex = 28
        Me.Label11.Tag = "D0001F0468"
        Me.Label11.Text = "Air Volume"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(25, 37)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(81, 14)
        Me.Label7.TabIndex = 27
        Me.Label7.Tag = "D0005F0140"
        Me.Label7.Text = "Static Pressure"
        '
        '_airVolumeNum
        '
        Me._airVolumeNum.DecimalPlaces = 2
        Me._airVolumeNum.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._airVolumeNum.Location = New System.Drawing.Point(113, 57)
        Me._airVolumeNum.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._airVolumeNum.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me._airVolumeNum.Name = "_airVolumeNum"
        Me._airVolumeNum.Size = New System.Drawing.Size(80, 21)
        Me._airVolumeNum.TabIndex = 26
        Me._airVolumeNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_staticPressureNum
        '
        Me._staticPressureNum.DecimalPlaces = 2
        Me._staticPressureNum.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._staticPressureNum.Location = New System.Drawing.Point(113, 34)
        Me._staticPressureNum.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._staticPressureNum.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me._staticPressureNum.Name = "_staticPressureNum"
        Me._staticPressureNum.Size = New System.Drawing.Size(80, 21)
        Me._staticPressureNum.TabIndex = 25
        Me._staticPressureNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_hiSensibleCheck
        '
        Me._hiSensibleCheck.AutoSize = True
        Me._hiSensibleCheck.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._hiSensibleCheck.Location = New System.Drawing.Point(6, 17)
        Me._hiSensibleCheck.Name = "_hiSensibleCheck"
        Me._hiSensibleCheck.Size = New System.Drawing.Size(101, 18)
        Me._hiSensibleCheck.TabIndex = 0
        Me._hiSensibleCheck.Tag = "D0020F0124"
        Me._hiSensibleCheck.Text = "High Sensible"
        Me._hiSensibleCheck.UseVisualStyleBackColor = True
        Me._hiSensibleCheck.Visible = False
        '
        '_blowoffLabel
        '
        Me._blowoffLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._blowoffLabel.Location = New System.Drawing.Point(122, 16)
        Me._blowoffLabel.Name = "_blowoffLabel"
        Me._blowoffLabel.Size = New System.Drawing.Size(50, 15)
        Me._blowoffLabel.TabIndex = 53
        Me._blowoffLabel.Text = "0.0"
        Me._blowoffLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_tempLabelBlowoff
        '
        Me._tempLabelBlowoff.AutoSize = True
        Me._tempLabelBlowoff.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._tempLabelBlowoff.Location = New System.Drawing.Point(177, 16)
        Me._tempLabelBlowoff.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me._tempLabelBlowoff.Name = "_tempLabelBlowoff"
        Me._tempLabelBlowoff.Size = New System.Drawing.Size(18, 14)
        Me._tempLabelBlowoff.TabIndex = 52
        Me._tempLabelBlowoff.Tag = "D0020F0032"
        Me._tempLabelBlowoff.Text = "°C"
        '
        '_sensMarginGroup
        '
        Me._sensMarginGroup.Controls.Add(Me._coolMarginLabel)
        Me._sensMarginGroup.Controls.Add(Me._coolpercentLabel)
        Me._sensMarginGroup.Controls.Add(Me._coolMarginNum)
        Me._sensMarginGroup.Controls.Add(Me._sensMarginLabel)
        Me._sensMarginGroup.Controls.Add(Me._senspercentLabel)
        Me._sensMarginGroup.Controls.Add(Me._sensMarginNum)
        Me._sensMarginGroup.Location = New System.Drawing.Point(560, 224)
        Me._sensMarginGroup.Name = "_sensMarginGroup"
        Me._sensMarginGroup.Size = New System.Drawing.Size(279, 35)
        Me._sensMarginGroup.TabIndex = 58
        Me._sensMarginGroup.TabStop = False
        '
        '_coolMarginLabel
        '
        Me._coolMarginLabel.AutoSize = True
        Me._coolMarginLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._coolMarginLabel.Location = New System.Drawing.Point(149, 13)
        Me._coolMarginLabel.Name = "_coolMarginLabel"
        Me._coolMarginLabel.Size = New System.Drawing.Size(20, 14)
        Me._coolMarginLabel.TabIndex = 57
        Me._coolMarginLabel.Text = "OBDALIA"
        '
        '_coolpercentLabel
        '
        Me._coolpercentLabel.AutoSize = True
        Me._coolpercentLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._coolpercentLabel.Location = New System.Drawing.Point(242, 13)
        Me._coolpercentLabel.Name = "_coolpercentLabel"
        Me._coolpercentLabel.Size = New System.Drawing.Size(17, 14)
        Me._coolpercentLabel.TabIndex = 59
        Me._coolpercentLabel.Tag = "D0020F0033"
        Me._coolpercentLabel.Text = "%"
        '
        '_coolMarginNum
        '
        Me._coolMarginNum.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._coolMarginNum.Location = New System.Drawing.Point(178, 11)
        Me._coolMarginNum.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._coolMarginNum.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me._coolMarginNum.Name = "_coolMarginNum"
        Me._coolMarginNum.Size = New System.Drawing.Size(55, 20)
        Me._coolMarginNum.TabIndex = 58
        Me._coolMarginNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'IndoorUnitProperty
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(849, 642)
        Me.Controls.Add(Me._infoGroupBox)
        Me.Controls.Add(Me._sensMarginGroup)
        Me.Controls.Add(Me._staticGroupBox)
        Me.Controls.Add(Me._elevationGroupBox)
        Me.Controls.Add(Me._dxCorrectGroup)
        Me.Controls.Add(Me._angleUnitLabel)
        Me.Controls.Add(Me._rotateDefaultButton)
        Me.Controls.Add(Me._rotationUpDown)
        Me.Controls.Add(Me._rotationLabel)
        Me.Controls.Add(Me._debugBox)
        Me.Controls.Add(Me._pictPanel)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me._panelGroupBox)
        Me.Controls.Add(Me._bottomPanel)
        Me.Controls.Add(Me._pmvKitGroupBox)
        Me.Controls.Add(Me._designCondiGroupBox)
        Me.Controls.Add(Me._pipeLengthGroupBox)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me._requireGroupBox)
        Me.Controls.Add(Me._controlsGroupBox)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "IndoorUnitProperty"
        Me.Text = "Indoor Unit Property"
        CType(Me._rotationUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._debugBox.ResumeLayout(False)
        Me._debugBox.PerformLayout()
        Me._pictPanel.ResumeLayout(False)
        CType(Me._indoorUnitImagePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me._accGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._panelGroupBox.ResumeLayout(False)
        Me._panelGroupBox.PerformLayout()
        Me._bottomPanel.ResumeLayout(False)
        Me._dxCorrectGroup.ResumeLayout(False)
        Me._dxCorrectGroup.PerformLayout()
        Me._pmvKitGroupBox.ResumeLayout(False)
        Me._pmvKitGroupBox.PerformLayout()
        CType(Me._pmvKitPipeNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._pmvKitElevationNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._designCondiGroupBox.ResumeLayout(False)
        Me._designCondiGroupBox.PerformLayout()
        CType(Me._rhCoolingUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._wbCoolingUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._dbCoolingUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._dbHeatingUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._pipeLengthGroupBox.ResumeLayout(False)
        Me._pipeLengthGroupBox.PerformLayout()
        CType(Me._bendCountLongUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._equivalentLengthUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._bendCountNormalUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._equivalentRatioUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._pipeLengthNumUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._elevationGroupBox.ResumeLayout(False)
        Me._elevationGroupBox.PerformLayout()
        CType(Me._elevationNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me._infoGroupBox.ResumeLayout(False)
        Me._infoGroupBox.PerformLayout()
        CType(Me._sensMarginNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me._requireGroupBox.ResumeLayout(False)
        Me._requireGroupBox.PerformLayout()
        CType(Me._requiredHeatingNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._requiredCoolingNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._requiredSebsibleNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._controlsGroupBox.ResumeLayout(False)
        Me._controlsGroupBox.PerformLayout()
        CType(Me._follwerErrorPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._headerErrorPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._rmFollwerC1Combo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._rmHeaderC1Combo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me._staticGroupBox.ResumeLayout(False)
        Me._staticGroupBox.PerformLayout()
        CType(Me._airVolumeNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._staticPressureNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me._sensMarginGroup.ResumeLayout(False)
        Me._sensMarginGroup.PerformLayout()
        CType(Me._coolMarginNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
