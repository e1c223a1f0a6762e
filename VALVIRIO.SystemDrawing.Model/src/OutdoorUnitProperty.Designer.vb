Partial Public Class OutdoorUnitProperty
    Inherits DialogBaseBase

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OutdoorUnitProperty))
        Me._typeCombobox = New System.Windows.Forms.ComboBox()
        Me._headType = New System.Windows.Forms.Label()
        Me._headOutdoorName = New System.Windows.Forms.Label()
        Me._outdoornameTextbox = New System.Windows.Forms.TextBox()
        Me._autosizeCheckbox = New System.Windows.Forms.CheckBox()
        Me._cpacityInformationGroupbox = New System.Windows.Forms.GroupBox()
        Me._debugBox = New System.Windows.Forms.GroupBox()
        Me._frostLabel = New System.Windows.Forms.Label()
        Me._lengthHeatLabel = New System.Windows.Forms.Label()
        Me._lengthCoolLabel = New System.Windows.Forms.Label()
        Me._outdoorHeatLabel = New System.Windows.Forms.Label()
        Me._outdoorCoolLabel = New System.Windows.Forms.Label()
        Me._indoorHeatLabel = New System.Windows.Forms.Label()
        Me._indoorCoolLabel = New System.Windows.Forms.Label()
        Me._diverHeatLabel = New System.Windows.Forms.Label()
        Me._diverCoolLabel = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._outdoorPicturebox2 = New System.Windows.Forms.PictureBox()
        Me._BackPictureBox = New System.Windows.Forms.PictureBox()
        Me._requiredHeating = New System.Windows.Forms.Label()
        Me._requiredCooling = New System.Windows.Forms.Label()
        Me._headRequiredHeating = New System.Windows.Forms.Label()
        Me._headRequiredCooling = New System.Windows.Forms.Label()
        Me._correctedHeating = New System.Windows.Forms.Label()
        Me._correctedCooling = New System.Windows.Forms.Label()
        Me._ratedHeating = New System.Windows.Forms.Label()
        Me._ratedCooling = New System.Windows.Forms.Label()
        Me._headCorrectedHeating = New System.Windows.Forms.Label()
        Me._headCorrectedCooling = New System.Windows.Forms.Label()
        Me._headRatedHeating = New System.Windows.Forms.Label()
        Me._headRatedCooling = New System.Windows.Forms.Label()
        Me._viewsalesdataButton = New System.Windows.Forms.Button()
        Me._electricalInformationGroupbox = New System.Windows.Forms.GroupBox()
        Me._sammary = New System.Windows.Forms.Label()
        Me._headSammary = New System.Windows.Forms.Label()
        Me._okButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._tubeLabel1 = New System.Windows.Forms.Label()
        Me._etitTubeButton1 = New System.Windows.Forms.Button()
        Me._outdoorPicturebox = New System.Windows.Forms.PictureBox()
        Me._ouSelectGroupBox = New System.Windows.Forms.GroupBox()
        Me._saveSpaceRadio = New System.Windows.Forms.RadioButton()
        Me._highEffRadioButton = New System.Windows.Forms.RadioButton()
        Me._stdRadioButton = New System.Windows.Forms.RadioButton()
        Me._autosizeNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._autoSizeCapacityRatioLabel = New System.Windows.Forms.Label()
        Me._debugActualCapacityButton = New System.Windows.Forms.Button()
        Me._highHeating = New System.Windows.Forms.CheckBox()
        Me._optionsGroupBox = New System.Windows.Forms.GroupBox()
        Me._autosize460VRadioButton = New System.Windows.Forms.RadioButton()
        Me._autosizeSinglePhaseRadioButton = New System.Windows.Forms.RadioButton()
        Me._autosize230VRadioButton = New System.Windows.Forms.RadioButton()
        Me._accessoriesGroupbox = New System.Windows.Forms.GroupBox()
        Me._optionTabCtrl = New System.Windows.Forms.TabControl()
        Me._headAccTab = New System.Windows.Forms.TabPage()
        Me._headLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me._hdslot5Combo = New System.Windows.Forms.ComboBox()
        Me._hdSlot1Label = New System.Windows.Forms.Label()
        Me._hdSlot2Label = New System.Windows.Forms.Label()
        Me._hdslot4Combo = New System.Windows.Forms.ComboBox()
        Me._hdSlot5Label = New System.Windows.Forms.Label()
        Me._hdSlot3Label = New System.Windows.Forms.Label()
        Me._hdslot3Combo = New System.Windows.Forms.ComboBox()
        Me._hdSlot4Label = New System.Windows.Forms.Label()
        Me._hdslot1Combo = New System.Windows.Forms.ComboBox()
        Me._hdslot2Combo = New System.Windows.Forms.ComboBox()
        Me._unit1AccTab = New System.Windows.Forms.TabPage()
        Me._child1LayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me._unit1Slot5Cmb = New System.Windows.Forms.ComboBox()
        Me._c1Slot1Label = New System.Windows.Forms.Label()
        Me._c1Slot2Label = New System.Windows.Forms.Label()
        Me._unit1Slot4Cmb = New System.Windows.Forms.ComboBox()
        Me._c1Slot5Label = New System.Windows.Forms.Label()
        Me._c1Slot3Label = New System.Windows.Forms.Label()
        Me._unit1Slot3Cmb = New System.Windows.Forms.ComboBox()
        Me._c1Slot4Label = New System.Windows.Forms.Label()
        Me._unit1Slot1Cmb = New System.Windows.Forms.ComboBox()
        Me._unit1Slot2Cmb = New System.Windows.Forms.ComboBox()
        Me._unit2AccTab = New System.Windows.Forms.TabPage()
        Me._child2LayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me._unit2Slot5Cmb = New System.Windows.Forms.ComboBox()
        Me._c2Slot1Label = New System.Windows.Forms.Label()
        Me._c2Slot2Label = New System.Windows.Forms.Label()
        Me._unit2Slot4Cmb = New System.Windows.Forms.ComboBox()
        Me._c2Slot5Label = New System.Windows.Forms.Label()
        Me._c2Slot3Label = New System.Windows.Forms.Label()
        Me._unit2Slot3Cmb = New System.Windows.Forms.ComboBox()
        Me._c2Slot4Label = New System.Windows.Forms.Label()
        Me._unit2Slot1Cmb = New System.Windows.Forms.ComboBox()
        Me._unit2Slot2Cmb = New System.Windows.Forms.ComboBox()
        Me._unit3AccTab = New System.Windows.Forms.TabPage()
        Me._child3LayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me._unit3Slot5Cmb = New System.Windows.Forms.ComboBox()
        Me._c3Slot1Label = New System.Windows.Forms.Label()
        Me._c3Slot2Label = New System.Windows.Forms.Label()
        Me._unit3Slot4Cmb = New System.Windows.Forms.ComboBox()
        Me._c3Slot5Label = New System.Windows.Forms.Label()
        Me._c3Slot3Label = New System.Windows.Forms.Label()
        Me._unit3Slot3Cmb = New System.Windows.Forms.ComboBox()
        Me._c3Slot4Label = New System.Windows.Forms.Label()
        Me._unit3Slot1Cmb = New System.Windows.Forms.ComboBox()
        Me._unit3Slot2Cmb = New System.Windows.Forms.ComboBox()
        Me._unit4AccTab = New System.Windows.Forms.TabPage()
        Me._child4LayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me._unit4Slot5Cmb = New System.Windows.Forms.ComboBox()
        Me._c4Slot1Label = New System.Windows.Forms.Label()
        Me._c4Slot2Label = New System.Windows.Forms.Label()
        Me._unit4Slot4Cmb = New System.Windows.Forms.ComboBox()
        Me._c4Slot5Label = New System.Windows.Forms.Label()
        Me._c4Slot3Label = New System.Windows.Forms.Label()
        Me._unit4Slot3Cmb = New System.Windows.Forms.ComboBox()
        Me._c4Slot4Label = New System.Windows.Forms.Label()
        Me._unit4Slot1Cmb = New System.Windows.Forms.ComboBox()
        Me._unit4Slot2Cmb = New System.Windows.Forms.ComboBox()
        Me._optionAccTab = New System.Windows.Forms.TabPage()
        Me._optionLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me._accGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._buttonBuyOption = New System.Windows.Forms.Button()
        Me._installTab = New System.Windows.Forms.TabPage()
        Me._installTabGroupBox = New System.Windows.Forms.GroupBox()
        Me._installLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me._installAreaNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._installPos0RadioButton = New System.Windows.Forms.RadioButton()
        Me._installPos1RadioButton = New System.Windows.Forms.RadioButton()
        Me._installPos2RadioButton = New System.Windows.Forms.RadioButton()
        Me._installPos3RadioButton = New System.Windows.Forms.RadioButton()
        Me._installAreaLabel = New System.Windows.Forms.Label()
        Me._installAreaUnitLabel = New System.Windows.Forms.Label()
        Me._basicInfoPanel = New System.Windows.Forms.Panel()
        Me._presetCombo = New System.Windows.Forms.ComboBox()
        Me._heatCapacityGroupBox = New System.Windows.Forms.GroupBox()
        Me._heatMaxRadioButton = New System.Windows.Forms.RadioButton()
        Me._heatStdRadioButton = New System.Windows.Forms.RadioButton()
        Me._optionCbxPanel = New System.Windows.Forms.Panel()
        Me._freeCombiGroup = New System.Windows.Forms.GroupBox()
        Me._freeCombiCheck = New System.Windows.Forms.CheckBox()
        Me._freeCombiButton = New System.Windows.Forms.Button()
        Me._viewsalesdataComboBox = New System.Windows.Forms.ComboBox()
        Me._viewsalesdataLabel = New System.Windows.Forms.Label()
        Me._cpacityInformationGroupbox.SuspendLayout()
        Me._debugBox.SuspendLayout()
        CType(Me._outdoorPicturebox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._BackPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._electricalInformationGroupbox.SuspendLayout()
        CType(Me._outdoorPicturebox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._ouSelectGroupBox.SuspendLayout()
        CType(Me._autosizeNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._optionsGroupBox.SuspendLayout()
        Me._accessoriesGroupbox.SuspendLayout()
        Me._optionTabCtrl.SuspendLayout()
        Me._headAccTab.SuspendLayout()
        Me._headLayoutPanel.SuspendLayout()
        Me._unit1AccTab.SuspendLayout()
        Me._child1LayoutPanel.SuspendLayout()
        Me._unit2AccTab.SuspendLayout()
        Me._child2LayoutPanel.SuspendLayout()
        Me._unit3AccTab.SuspendLayout()
        Me._child3LayoutPanel.SuspendLayout()
        Me._unit4AccTab.SuspendLayout()
        Me._child4LayoutPanel.SuspendLayout()
        Me._optionAccTab.SuspendLayout()
        Me._optionLayoutPanel.SuspendLayout()
        CType(Me._accGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._installTab.SuspendLayout()
        Me._installTabGroupBox.SuspendLayout()
        Me._installLayoutPanel.SuspendLayout()
        CType(Me._installAreaNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._basicInfoPanel.SuspendLayout()
        Me._heatCapacityGroupBox.SuspendLayout()
        Me._optionCbxPanel.SuspendLayout()
        Me._freeCombiGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        '_typeCombobox
        '
        Me._typeCombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._typeCombobox.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._typeCombobox.FormattingEnabled = True
        Me._typeCombobox.Items.AddRange(New Object() {"MMY-MAP1604HT8-E"})
        Me._typeCombobox.Location = New System.Drawing.Point(12, 27)
        Me._typeCombobox.Name = "_typeCombobox"
        Me._typeCombobox.Size = New System.Drawing.Size(165, 23)
        Me._typeCombobox.TabIndex = 1
        Me._typeCombobox.TabStop = False
        '
        '_headType
        '
        Me._headType.AutoSize = True
        Me._headType.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._headType.Location = New System.Drawing.Point(8, 7)
        Me._headType.Name = "_headType"
        Me._headType.Size = New System.Drawing.Size(96, 15)
        Me._headType.TabIndex = 0
        Me._headType.Tag = "D0019F0034"
        Me._headType.Text = "Type : SMMS-e"
        '
        '_headOutdoorName
        '
        Me._headOutdoorName.AutoSize = True
        Me._headOutdoorName.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._headOutdoorName.Location = New System.Drawing.Point(6, 99)
        Me._headOutdoorName.Name = "_headOutdoorName"
        Me._headOutdoorName.Size = New System.Drawing.Size(55, 15)
        Me._headOutdoorName.TabIndex = 3
        Me._headOutdoorName.Tag = "D0019F0035"
        Me._headOutdoorName.Text = "Name : "
        '
        '_outdoornameTextbox
        '
        Me._outdoornameTextbox.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._outdoornameTextbox.Location = New System.Drawing.Point(120, 96)
        Me._outdoornameTextbox.Name = "_outdoornameTextbox"
        Me._outdoornameTextbox.Size = New System.Drawing.Size(349, 23)
        Me._outdoornameTextbox.TabIndex = 1
        '
        '_autosizeCheckbox
        '
        Me._autosizeCheckbox.AutoSize = True
        Me._autosizeCheckbox.Checked = True
        Me._autosizeCheckbox.CheckState = System.Windows.Forms.CheckState.Checked
        Me._autosizeCheckbox.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._autosizeCheckbox.Location = New System.Drawing.Point(6, 12)
        Me._autosizeCheckbox.Name = "_autosizeCheckbox"
        Me._autosizeCheckbox.Size = New System.Drawing.Size(75, 19)
        Me._autosizeCheckbox.TabIndex = 5
        Me._autosizeCheckbox.Tag = "D0019F0037"
        Me._autosizeCheckbox.Text = "Autosize"
        Me._autosizeCheckbox.UseVisualStyleBackColor = True
        '
        '_cpacityInformationGroupbox
        '
        Me._cpacityInformationGroupbox.Controls.Add(Me._debugBox)
        Me._cpacityInformationGroupbox.Controls.Add(Me._outdoorPicturebox2)
        Me._cpacityInformationGroupbox.Controls.Add(Me._BackPictureBox)
        Me._cpacityInformationGroupbox.Controls.Add(Me._requiredHeating)
        Me._cpacityInformationGroupbox.Controls.Add(Me._requiredCooling)
        Me._cpacityInformationGroupbox.Controls.Add(Me._headRequiredHeating)
        Me._cpacityInformationGroupbox.Controls.Add(Me._headRequiredCooling)
        Me._cpacityInformationGroupbox.Controls.Add(Me._correctedHeating)
        Me._cpacityInformationGroupbox.Controls.Add(Me._correctedCooling)
        Me._cpacityInformationGroupbox.Controls.Add(Me._ratedHeating)
        Me._cpacityInformationGroupbox.Controls.Add(Me._ratedCooling)
        Me._cpacityInformationGroupbox.Controls.Add(Me._headCorrectedHeating)
        Me._cpacityInformationGroupbox.Controls.Add(Me._headCorrectedCooling)
        Me._cpacityInformationGroupbox.Controls.Add(Me._headRatedHeating)
        Me._cpacityInformationGroupbox.Controls.Add(Me._headRatedCooling)
        Me._cpacityInformationGroupbox.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cpacityInformationGroupbox.Location = New System.Drawing.Point(477, 9)
        Me._cpacityInformationGroupbox.Name = "_cpacityInformationGroupbox"
        Me._cpacityInformationGroupbox.Size = New System.Drawing.Size(304, 399)
        Me._cpacityInformationGroupbox.TabIndex = 3
        Me._cpacityInformationGroupbox.TabStop = False
        Me._cpacityInformationGroupbox.Tag = "D0019F0038"
        Me._cpacityInformationGroupbox.Text = "Capacity Information"
        '
        '_debugBox
        '
        Me._debugBox.Controls.Add(Me._frostLabel)
        Me._debugBox.Controls.Add(Me._lengthHeatLabel)
        Me._debugBox.Controls.Add(Me._lengthCoolLabel)
        Me._debugBox.Controls.Add(Me._outdoorHeatLabel)
        Me._debugBox.Controls.Add(Me._outdoorCoolLabel)
        Me._debugBox.Controls.Add(Me._indoorHeatLabel)
        Me._debugBox.Controls.Add(Me._indoorCoolLabel)
        Me._debugBox.Controls.Add(Me._diverHeatLabel)
        Me._debugBox.Controls.Add(Me._diverCoolLabel)
        Me._debugBox.Controls.Add(Me.Label9)
        Me._debugBox.Controls.Add(Me.Label8)
        Me._debugBox.Controls.Add(Me.Label7)
        Me._debugBox.Controls.Add(Me.Label6)
        Me._debugBox.Controls.Add(Me.Label5)
        Me._debugBox.Controls.Add(Me.Label4)
        Me._debugBox.Controls.Add(Me.Label3)
        Me._debugBox.Controls.Add(Me.Label2)
        Me._debugBox.Controls.Add(Me.Label1)
        Me._debugBox.Location = New System.Drawing.Point(11, 135)
        Me._debugBox.Name = "_debugBox"
        Me._debugBox.Size = New System.Drawing.Size(283, 258)
        Me._debugBox.TabIndex = 20
        Me._debugBox.TabStop = False
        Me._debugBox.Text = "Correction Factors"
        Me._debugBox.Visible = False
        '
        '_frostLabel
        '
        Me._frostLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._frostLabel.Location = New System.Drawing.Point(198, 225)
        Me._frostLabel.Name = "_frostLabel"
        Me._frostLabel.Size = New System.Drawing.Size(80, 15)
        Me._frostLabel.TabIndex = 17
        Me._frostLabel.Text = "0.000000"
        Me._frostLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_lengthHeatLabel
        '
        Me._lengthHeatLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lengthHeatLabel.Location = New System.Drawing.Point(158, 200)
        Me._lengthHeatLabel.Name = "_lengthHeatLabel"
        Me._lengthHeatLabel.Size = New System.Drawing.Size(120, 15)
        Me._lengthHeatLabel.TabIndex = 16
        Me._lengthHeatLabel.Text = "0.000000"
        Me._lengthHeatLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_lengthCoolLabel
        '
        Me._lengthCoolLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lengthCoolLabel.Location = New System.Drawing.Point(158, 175)
        Me._lengthCoolLabel.Name = "_lengthCoolLabel"
        Me._lengthCoolLabel.Size = New System.Drawing.Size(120, 15)
        Me._lengthCoolLabel.TabIndex = 15
        Me._lengthCoolLabel.Text = "0.000000"
        Me._lengthCoolLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_outdoorHeatLabel
        '
        Me._outdoorHeatLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outdoorHeatLabel.Location = New System.Drawing.Point(168, 150)
        Me._outdoorHeatLabel.Name = "_outdoorHeatLabel"
        Me._outdoorHeatLabel.Size = New System.Drawing.Size(110, 15)
        Me._outdoorHeatLabel.TabIndex = 14
        Me._outdoorHeatLabel.Text = "0.000000"
        Me._outdoorHeatLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_outdoorCoolLabel
        '
        Me._outdoorCoolLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outdoorCoolLabel.Location = New System.Drawing.Point(158, 125)
        Me._outdoorCoolLabel.Name = "_outdoorCoolLabel"
        Me._outdoorCoolLabel.Size = New System.Drawing.Size(120, 15)
        Me._outdoorCoolLabel.TabIndex = 13
        Me._outdoorCoolLabel.Text = "0.000000"
        Me._outdoorCoolLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_indoorHeatLabel
        '
        Me._indoorHeatLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._indoorHeatLabel.Location = New System.Drawing.Point(158, DefaultAutiSizeCapacityRatio)
        Me._indoorHeatLabel.Name = "_indoorHeatLabel"
        Me._indoorHeatLabel.Size = New System.Drawing.Size(120, 15)
        Me._indoorHeatLabel.TabIndex = 12
        Me._indoorHeatLabel.Text = "0.000000"
        Me._indoorHeatLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_indoorCoolLabel
        '
        Me._indoorCoolLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._indoorCoolLabel.Location = New System.Drawing.Point(158, 75)
        Me._indoorCoolLabel.Name = "_indoorCoolLabel"
        Me._indoorCoolLabel.Size = New System.Drawing.Size(120, 15)
        Me._indoorCoolLabel.TabIndex = 11
        Me._indoorCoolLabel.Text = "0.000000"
        Me._indoorCoolLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_diverHeatLabel
        '
        Me._diverHeatLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._diverHeatLabel.Location = New System.Drawing.Point(198, 50)
        Me._diverHeatLabel.Name = "_diverHeatLabel"
        Me._diverHeatLabel.Size = New System.Drawing.Size(80, 15)
        Me._diverHeatLabel.TabIndex = 10
        Me._diverHeatLabel.Text = "0.000000"
        Me._diverHeatLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_diverCoolLabel
        '
        Me._diverCoolLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._diverCoolLabel.Location = New System.Drawing.Point(198, 25)
        Me._diverCoolLabel.Name = "_diverCoolLabel"
        Me._diverCoolLabel.Size = New System.Drawing.Size(80, 15)
        Me._diverCoolLabel.TabIndex = 9
        Me._diverCoolLabel.Text = "0.000000"
        Me._diverCoolLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(16, 225)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(54, 15)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Frosting"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(16, 200)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(130, 15)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Length/Lift - Heating"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(16, 175)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(127, 15)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Length/Lift - Cooling"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(16, 150)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(149, 15)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Outdoor Temp - Heating"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 125)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(146, 15)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Outdoor Temp - Cooling"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(16, DefaultAutiSizeCapacityRatio)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(140, 15)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Indoor Temp - Heating"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(137, 15)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Indoor Temp - Cooling"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(181, 15)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Diversity Correction - Heating"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(178, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Diversity Correction - Cooling"
        '
        '_outdoorPicturebox2
        '
        Me._outdoorPicturebox2.InitialImage = Nothing
        Me._outdoorPicturebox2.Location = New System.Drawing.Point(11, 189)
        Me._outdoorPicturebox2.Name = "_outdoorPicturebox2"
        Me._outdoorPicturebox2.Size = New System.Drawing.Size(283, 144)
        Me._outdoorPicturebox2.TabIndex = 8
        Me._outdoorPicturebox2.TabStop = False
        '
        '_BackPictureBox
        '
        Me._BackPictureBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._BackPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._BackPictureBox.Location = New System.Drawing.Point(10, 135)
        Me._BackPictureBox.Name = "_BackPictureBox"
        Me._BackPictureBox.Size = New System.Drawing.Size(285, 258)
        Me._BackPictureBox.TabIndex = 12
        Me._BackPictureBox.TabStop = False
        '
        '_requiredHeating
        '
        Me._requiredHeating.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._requiredHeating.Location = New System.Drawing.Point(150, 114)
        Me._requiredHeating.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me._requiredHeating.Name = "_requiredHeating"
        Me._requiredHeating.Size = New System.Drawing.Size(125, 15)
        Me._requiredHeating.TabIndex = 11
        Me._requiredHeating.Text = "0kW"
        Me._requiredHeating.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_requiredCooling
        '
        Me._requiredCooling.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._requiredCooling.Location = New System.Drawing.Point(150, 95)
        Me._requiredCooling.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me._requiredCooling.Name = "_requiredCooling"
        Me._requiredCooling.Size = New System.Drawing.Size(125, 15)
        Me._requiredCooling.TabIndex = 9
        Me._requiredCooling.Text = "0kW"
        Me._requiredCooling.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_headRequiredHeating
        '
        Me._headRequiredHeating.AutoSize = True
        Me._headRequiredHeating.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._headRequiredHeating.Location = New System.Drawing.Point(12, 114)
        Me._headRequiredHeating.Margin = New System.Windows.Forms.Padding(9, 2, 3, 2)
        Me._headRequiredHeating.Name = "_headRequiredHeating"
        Me._headRequiredHeating.Size = New System.Drawing.Size(107, 15)
        Me._headRequiredHeating.TabIndex = 10
        Me._headRequiredHeating.Tag = "D0019F0045"
        Me._headRequiredHeating.Text = "Required Heating"
        '
        '_headRequiredCooling
        '
        Me._headRequiredCooling.AutoSize = True
        Me._headRequiredCooling.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._headRequiredCooling.Location = New System.Drawing.Point(12, 95)
        Me._headRequiredCooling.Margin = New System.Windows.Forms.Padding(9, 2, 3, 2)
        Me._headRequiredCooling.Name = "_headRequiredCooling"
        Me._headRequiredCooling.Size = New System.Drawing.Size(104, 15)
        Me._headRequiredCooling.TabIndex = 8
        Me._headRequiredCooling.Tag = "D0019F0044"
        Me._headRequiredCooling.Text = "Required Cooling"
        '
        '_correctedHeating
        '
        Me._correctedHeating.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._correctedHeating.Location = New System.Drawing.Point(150, 76)
        Me._correctedHeating.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me._correctedHeating.Name = "_correctedHeating"
        Me._correctedHeating.Size = New System.Drawing.Size(125, 15)
        Me._correctedHeating.TabIndex = 7
        Me._correctedHeating.Text = "37.18kW"
        Me._correctedHeating.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_correctedCooling
        '
        Me._correctedCooling.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._correctedCooling.Location = New System.Drawing.Point(150, 57)
        Me._correctedCooling.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me._correctedCooling.Name = "_correctedCooling"
        Me._correctedCooling.Size = New System.Drawing.Size(125, 15)
        Me._correctedCooling.TabIndex = 5
        Me._correctedCooling.Text = "39.46kW"
        Me._correctedCooling.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_ratedHeating
        '
        Me._ratedHeating.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._ratedHeating.Location = New System.Drawing.Point(150, 38)
        Me._ratedHeating.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me._ratedHeating.Name = "_ratedHeating"
        Me._ratedHeating.Size = New System.Drawing.Size(125, 15)
        Me._ratedHeating.TabIndex = 3
        Me._ratedHeating.Text = "50kW"
        Me._ratedHeating.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_ratedCooling
        '
        Me._ratedCooling.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._ratedCooling.Location = New System.Drawing.Point(150, 19)
        Me._ratedCooling.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me._ratedCooling.Name = "_ratedCooling"
        Me._ratedCooling.Size = New System.Drawing.Size(125, 15)
        Me._ratedCooling.TabIndex = 1
        Me._ratedCooling.Text = "45kW"
        Me._ratedCooling.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_headCorrectedHeating
        '
        Me._headCorrectedHeating.AutoSize = True
        Me._headCorrectedHeating.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._headCorrectedHeating.Location = New System.Drawing.Point(12, 76)
        Me._headCorrectedHeating.Margin = New System.Windows.Forms.Padding(9, 2, 3, 2)
        Me._headCorrectedHeating.Name = "_headCorrectedHeating"
        Me._headCorrectedHeating.Size = New System.Drawing.Size(113, 15)
        Me._headCorrectedHeating.TabIndex = 6
        Me._headCorrectedHeating.Tag = "D0019F0043"
        Me._headCorrectedHeating.Text = "Corrected Heating"
        '
        '_headCorrectedCooling
        '
        Me._headCorrectedCooling.AutoSize = True
        Me._headCorrectedCooling.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._headCorrectedCooling.Location = New System.Drawing.Point(12, 57)
        Me._headCorrectedCooling.Margin = New System.Windows.Forms.Padding(9, 2, 3, 2)
        Me._headCorrectedCooling.Name = "_headCorrectedCooling"
        Me._headCorrectedCooling.Size = New System.Drawing.Size(110, 15)
        Me._headCorrectedCooling.TabIndex = 4
        Me._headCorrectedCooling.Tag = "D0019F0042"
        Me._headCorrectedCooling.Text = "Corrected Cooling"
        '
        '_headRatedHeating
        '
        Me._headRatedHeating.AutoSize = True
        Me._headRatedHeating.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._headRatedHeating.Location = New System.Drawing.Point(12, 38)
        Me._headRatedHeating.Margin = New System.Windows.Forms.Padding(9, 2, 3, 2)
        Me._headRatedHeating.Name = "_headRatedHeating"
        Me._headRatedHeating.Size = New System.Drawing.Size(90, 15)
        Me._headRatedHeating.TabIndex = 2
        Me._headRatedHeating.Tag = "D0019F0041"
        Me._headRatedHeating.Text = "Rated Heating"
        '
        '_headRatedCooling
        '
        Me._headRatedCooling.AutoSize = True
        Me._headRatedCooling.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._headRatedCooling.Location = New System.Drawing.Point(12, 19)
        Me._headRatedCooling.Margin = New System.Windows.Forms.Padding(9, 2, 3, 2)
        Me._headRatedCooling.Name = "_headRatedCooling"
        Me._headRatedCooling.Size = New System.Drawing.Size(87, 15)
        Me._headRatedCooling.TabIndex = 0
        Me._headRatedCooling.Tag = "D0019F0039"
        Me._headRatedCooling.Text = "Rated Cooling"
        '
        '_viewsalesdataButton
        '
        Me._viewsalesdataButton.Enabled = False
        Me._viewsalesdataButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._viewsalesdataButton.Location = New System.Drawing.Point(731, 420)
        Me._viewsalesdataButton.Name = "_viewsalesdataButton"
        Me._viewsalesdataButton.Size = New System.Drawing.Size(50, 25)
        Me._viewsalesdataButton.TabIndex = 13
        Me._viewsalesdataButton.Tag = "D0019F0095"
        Me._viewsalesdataButton.Text = "Open"
        Me._viewsalesdataButton.UseVisualStyleBackColor = True
        '
        '_electricalInformationGroupbox
        '
        Me._electricalInformationGroupbox.Controls.Add(Me._sammary)
        Me._electricalInformationGroupbox.Controls.Add(Me._headSammary)
        Me._electricalInformationGroupbox.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._electricalInformationGroupbox.Location = New System.Drawing.Point(477, 445)
        Me._electricalInformationGroupbox.Name = "_electricalInformationGroupbox"
        Me._electricalInformationGroupbox.Size = New System.Drawing.Size(304, 45)
        Me._electricalInformationGroupbox.TabIndex = 5
        Me._electricalInformationGroupbox.TabStop = False
        Me._electricalInformationGroupbox.Tag = "D0019F0047"
        Me._electricalInformationGroupbox.Text = "Electrical Information"
        '
        '_sammary
        '
        Me._sammary.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._sammary.Location = New System.Drawing.Point(78, 17)
        Me._sammary.Name = "_sammary"
        Me._sammary.Size = New System.Drawing.Size(216, 15)
        Me._sammary.TabIndex = 1
        Me._sammary.Text = "3N AC 380-400-415V 50Hz"
        Me._sammary.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_headSammary
        '
        Me._headSammary.AutoSize = True
        Me._headSammary.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._headSammary.Location = New System.Drawing.Point(12, 17)
        Me._headSammary.Name = "_headSammary"
        Me._headSammary.Size = New System.Drawing.Size(65, 15)
        Me._headSammary.TabIndex = 0
        Me._headSammary.Tag = "D0019F0048"
        Me._headSammary.Text = "Summary"
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._okButton.Location = New System.Drawing.Point(623, 569)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 8
        Me._okButton.Tag = "D0019F0052"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._cancelButton.Location = New System.Drawing.Point(705, 569)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 9
        Me._cancelButton.Tag = "D0019F0053"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_tubeLabel1
        '
        Me._tubeLabel1.AutoSize = True
        Me._tubeLabel1.BackColor = System.Drawing.Color.White
        Me._tubeLabel1.Font = New System.Drawing.Font("Meiryo UI", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._tubeLabel1.Location = New System.Drawing.Point(73, 223)
        Me._tubeLabel1.Name = "_tubeLabel1"
        Me._tubeLabel1.Size = New System.Drawing.Size(51, 12)
        Me._tubeLabel1.TabIndex = 9
        Me._tubeLabel1.Text = "99.9/99.9"
        Me._tubeLabel1.Visible = False
        '
        '_etitTubeButton1
        '
        Me._etitTubeButton1.Image = My.Resources.Resources.toolbox_drawline
        Me._etitTubeButton1.Location = New System.Drawing.Point(45, 219)
        Me._etitTubeButton1.Name = "_etitTubeButton1"
        Me._etitTubeButton1.Size = New System.Drawing.Size(22, 22)
        Me._etitTubeButton1.TabIndex = 8
        Me._etitTubeButton1.UseVisualStyleBackColor = True
        Me._etitTubeButton1.Visible = False
        '
        '_outdoorPicturebox
        '
        Me._outdoorPicturebox.BackColor = System.Drawing.Color.White
        Me._outdoorPicturebox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._outdoorPicturebox.InitialImage = Nothing
        Me._outdoorPicturebox.Location = New System.Drawing.Point(10, 123)
        Me._outdoorPicturebox.Name = "_outdoorPicturebox"
        Me._outdoorPicturebox.Size = New System.Drawing.Size(459, 267)
        Me._outdoorPicturebox.TabIndex = 0
        Me._outdoorPicturebox.TabStop = False
        '
        '_ouSelectGroupBox
        '
        Me._ouSelectGroupBox.Controls.Add(Me._saveSpaceRadio)
        Me._ouSelectGroupBox.Controls.Add(Me._highEffRadioButton)
        Me._ouSelectGroupBox.Controls.Add(Me._stdRadioButton)
        Me._ouSelectGroupBox.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ouSelectGroupBox.Location = New System.Drawing.Point(181, 19)
        Me._ouSelectGroupBox.Name = "_ouSelectGroupBox"
        Me._ouSelectGroupBox.Size = New System.Drawing.Size(288, 32)
        Me._ouSelectGroupBox.TabIndex = 2
        Me._ouSelectGroupBox.TabStop = False
        '
        '_saveSpaceRadio
        '
        Me._saveSpaceRadio.AutoSize = True
        Me._saveSpaceRadio.Location = New System.Drawing.Point(193, 10)
        Me._saveSpaceRadio.Name = "_saveSpaceRadio"
        Me._saveSpaceRadio.Size = New System.Drawing.Size(61, 19)
        Me._saveSpaceRadio.TabIndex = 2
        Me._saveSpaceRadio.TabStop = True
        Me._saveSpaceRadio.Tag = "D0019F0087"
        Me._saveSpaceRadio.Text = "省設置"
        Me._saveSpaceRadio.UseVisualStyleBackColor = True
        Me._saveSpaceRadio.Visible = False
        '
        '_highEffRadioButton
        '
        Me._highEffRadioButton.AutoSize = True
        Me._highEffRadioButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._highEffRadioButton.Location = New System.Drawing.Point(99, 10)
        Me._highEffRadioButton.Name = "_highEffRadioButton"
        Me._highEffRadioButton.Size = New System.Drawing.Size(109, 19)
        Me._highEffRadioButton.TabIndex = 1
        Me._highEffRadioButton.Tag = "D0019F0063"
        Me._highEffRadioButton.Text = "High Efficiency"
        Me._highEffRadioButton.UseVisualStyleBackColor = True
        '
        '_stdRadioButton
        '
        Me._stdRadioButton.AutoSize = True
        Me._stdRadioButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._stdRadioButton.Location = New System.Drawing.Point(5, 10)
        Me._stdRadioButton.Name = "_stdRadioButton"
        Me._stdRadioButton.Size = New System.Drawing.Size(78, 19)
        Me._stdRadioButton.TabIndex = 0
        Me._stdRadioButton.Tag = "D0005F0158"
        Me._stdRadioButton.Text = "Standard"
        Me._stdRadioButton.UseVisualStyleBackColor = True
        '
        '_autosizeNumericUpDown
        '
        Me._autosizeNumericUpDown.Location = New System.Drawing.Point(84, 11)
        Me._autosizeNumericUpDown.Maximum = New Decimal(New Integer() {135, 0, 0, 0})
        Me._autosizeNumericUpDown.Minimum = New Decimal(New Integer() {70, 0, 0, 0})
        Me._autosizeNumericUpDown.Name = "_autosizeNumericUpDown"
        Me._autosizeNumericUpDown.Size = New System.Drawing.Size(48, 23)
        Me._autosizeNumericUpDown.TabIndex = 6
        Me._autosizeNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._autosizeNumericUpDown.Value = New Decimal(New Integer() {70, 0, 0, 0})
        '
        '_autoSizeCapacityRatioLabel
        '
        Me._autoSizeCapacityRatioLabel.AutoSize = True
        Me._autoSizeCapacityRatioLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._autoSizeCapacityRatioLabel.Location = New System.Drawing.Point(134, 13)
        Me._autoSizeCapacityRatioLabel.Name = "_autoSizeCapacityRatioLabel"
        Me._autoSizeCapacityRatioLabel.Size = New System.Drawing.Size(19, 15)
        Me._autoSizeCapacityRatioLabel.TabIndex = 7
        Me._autoSizeCapacityRatioLabel.Tag = ""
        Me._autoSizeCapacityRatioLabel.Text = "%"
        '
        '_debugActualCapacityButton
        '
        Me._debugActualCapacityButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._debugActualCapacityButton.Location = New System.Drawing.Point(547, 569)
        Me._debugActualCapacityButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._debugActualCapacityButton.Name = "_debugActualCapacityButton"
        Me._debugActualCapacityButton.Size = New System.Drawing.Size(70, 22)
        Me._debugActualCapacityButton.TabIndex = 7
        Me._debugActualCapacityButton.Tag = ""
        Me._debugActualCapacityButton.Text = "DEBUG"
        Me._debugActualCapacityButton.UseVisualStyleBackColor = True
        Me._debugActualCapacityButton.Visible = False
        '
        '_highHeating
        '
        Me._highHeating.AutoSize = True
        Me._highHeating.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._highHeating.Location = New System.Drawing.Point(10, 10)
        Me._highHeating.Name = "_highHeating"
        Me._highHeating.Size = New System.Drawing.Size(101, 19)
        Me._highHeating.TabIndex = 2
        Me._highHeating.Tag = "D0019F0054"
        Me._highHeating.Text = "High Heating"
        Me._highHeating.UseVisualStyleBackColor = True
        '
        '_optionsGroupBox
        '
        Me._optionsGroupBox.Controls.Add(Me._autosize460VRadioButton)
        Me._optionsGroupBox.Controls.Add(Me._autosizeSinglePhaseRadioButton)
        Me._optionsGroupBox.Controls.Add(Me._autosize230VRadioButton)
        Me._optionsGroupBox.Controls.Add(Me._autoSizeCapacityRatioLabel)
        Me._optionsGroupBox.Controls.Add(Me._autosizeNumericUpDown)
        Me._optionsGroupBox.Controls.Add(Me._autosizeCheckbox)
        Me._optionsGroupBox.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optionsGroupBox.Location = New System.Drawing.Point(12, 52)
        Me._optionsGroupBox.Name = "_optionsGroupBox"
        Me._optionsGroupBox.Size = New System.Drawing.Size(190, 36)
        Me._optionsGroupBox.TabIndex = 3
        Me._optionsGroupBox.TabStop = False
        '
        '_autosize460VRadioButton
        '
        Me._autosize460VRadioButton.AutoSize = True
        Me._autosize460VRadioButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._autosize460VRadioButton.Location = New System.Drawing.Point(397, 12)
        Me._autosize460VRadioButton.Name = "_autosize460VRadioButton"
        Me._autosize460VRadioButton.Size = New System.Drawing.Size(54, 19)
        Me._autosize460VRadioButton.TabIndex = 19
        Me._autosize460VRadioButton.Tag = "D0019F0058"
        Me._autosize460VRadioButton.Text = "460V"
        Me._autosize460VRadioButton.UseVisualStyleBackColor = True
        '
        '_autosizeSinglePhaseRadioButton
        '
        Me._autosizeSinglePhaseRadioButton.AutoSize = True
        Me._autosizeSinglePhaseRadioButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._autosizeSinglePhaseRadioButton.Location = New System.Drawing.Point(237, 12)
        Me._autosizeSinglePhaseRadioButton.Name = "_autosizeSinglePhaseRadioButton"
        Me._autosizeSinglePhaseRadioButton.Size = New System.Drawing.Size(163, 19)
        Me._autosizeSinglePhaseRadioButton.TabIndex = 21
        Me._autosizeSinglePhaseRadioButton.Tag = "D0019F0057"
        Me._autosizeSinglePhaseRadioButton.Text = "208-230V(Single Phase)"
        Me._autosizeSinglePhaseRadioButton.UseVisualStyleBackColor = True
        '
        '_autosize230VRadioButton
        '
        Me._autosize230VRadioButton.AutoSize = True
        Me._autosize230VRadioButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._autosize230VRadioButton.Location = New System.Drawing.Point(158, 12)
        Me._autosize230VRadioButton.Name = "_autosize230VRadioButton"
        Me._autosize230VRadioButton.Size = New System.Drawing.Size(80, 19)
        Me._autosize230VRadioButton.TabIndex = 20
        Me._autosize230VRadioButton.Tag = "D0019F0056"
        Me._autosize230VRadioButton.Text = "208-230V"
        Me._autosize230VRadioButton.UseVisualStyleBackColor = True
        '
        '_accessoriesGroupbox
        '
        Me._accessoriesGroupbox.BackColor = System.Drawing.Color.Transparent
        Me._accessoriesGroupbox.Controls.Add(Me._optionTabCtrl)
        Me._accessoriesGroupbox.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._accessoriesGroupbox.Location = New System.Drawing.Point(10, 391)
        Me._accessoriesGroupbox.Name = "_accessoriesGroupbox"
        Me._accessoriesGroupbox.Size = New System.Drawing.Size(461, 201)
        Me._accessoriesGroupbox.TabIndex = 2
        Me._accessoriesGroupbox.TabStop = False
        Me._accessoriesGroupbox.Tag = "D0019F0036"
        Me._accessoriesGroupbox.Text = "Accessories"
        '
        '_optionTabCtrl
        '
        Me._optionTabCtrl.Controls.Add(Me._headAccTab)
        Me._optionTabCtrl.Controls.Add(Me._unit1AccTab)
        Me._optionTabCtrl.Controls.Add(Me._unit2AccTab)
        Me._optionTabCtrl.Controls.Add(Me._unit3AccTab)
        Me._optionTabCtrl.Controls.Add(Me._unit4AccTab)
        Me._optionTabCtrl.Controls.Add(Me._optionAccTab)
        Me._optionTabCtrl.Controls.Add(Me._installTab)
        Me._optionTabCtrl.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optionTabCtrl.Location = New System.Drawing.Point(8, 20)
        Me._optionTabCtrl.Name = "_optionTabCtrl"
        Me._optionTabCtrl.SelectedIndex = 0
        Me._optionTabCtrl.Size = New System.Drawing.Size(436, 174)
        Me._optionTabCtrl.TabIndex = 1
        '
        '_headAccTab
        '
        Me._headAccTab.BackColor = System.Drawing.Color.Transparent
        Me._headAccTab.Controls.Add(Me._headLayoutPanel)
        Me._headAccTab.ForeColor = System.Drawing.SystemColors.ControlText
        Me._headAccTab.Location = New System.Drawing.Point(4, 24)
        Me._headAccTab.Name = "_headAccTab"
        Me._headAccTab.Size = New System.Drawing.Size(428, 146)
        Me._headAccTab.TabIndex = 1
        Me._headAccTab.Tag = "D0021F0005"
        Me._headAccTab.Text = "Terminal"
        '
        '_headLayoutPanel
        '
        Me._headLayoutPanel.ColumnCount = 2
        Me._headLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.0!))
        Me._headLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 84.0!))
        Me._headLayoutPanel.Controls.Add(Me._hdslot5Combo, 1, 4)
        Me._headLayoutPanel.Controls.Add(Me._hdSlot1Label, 0, 0)
        Me._headLayoutPanel.Controls.Add(Me._hdSlot2Label, 0, 1)
        Me._headLayoutPanel.Controls.Add(Me._hdslot4Combo, 1, 3)
        Me._headLayoutPanel.Controls.Add(Me._hdSlot5Label, 0, 4)
        Me._headLayoutPanel.Controls.Add(Me._hdSlot3Label, 0, 2)
        Me._headLayoutPanel.Controls.Add(Me._hdslot3Combo, 1, 2)
        Me._headLayoutPanel.Controls.Add(Me._hdSlot4Label, 0, 3)
        Me._headLayoutPanel.Controls.Add(Me._hdslot1Combo, 1, 0)
        Me._headLayoutPanel.Controls.Add(Me._hdslot2Combo, 1, 1)
        Me._headLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._headLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me._headLayoutPanel.Name = "_headLayoutPanel"
        Me._headLayoutPanel.RowCount = 5
        Me._headLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._headLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._headLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._headLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._headLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._headLayoutPanel.Size = New System.Drawing.Size(428, 146)
        Me._headLayoutPanel.TabIndex = 0
        '
        '_hdslot5Combo
        '
        Me._hdslot5Combo.Dock = System.Windows.Forms.DockStyle.Fill
        Me._hdslot5Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._hdslot5Combo.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._hdslot5Combo.FormattingEnabled = True
        Me._hdslot5Combo.Items.AddRange(New Object() {"<none>"})
        Me._hdslot5Combo.Location = New System.Drawing.Point(71, 119)
        Me._hdslot5Combo.Name = "_hdslot5Combo"
        Me._hdslot5Combo.Size = New System.Drawing.Size(354, 23)
        Me._hdslot5Combo.TabIndex = 10
        Me._hdslot5Combo.TabStop = False
        '
        '_hdSlot1Label
        '
        Me._hdSlot1Label.AutoSize = True
        Me._hdSlot1Label.BackColor = System.Drawing.Color.Transparent
        Me._hdSlot1Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._hdSlot1Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._hdSlot1Label.Location = New System.Drawing.Point(3, 3)
        Me._hdSlot1Label.Margin = New System.Windows.Forms.Padding(3)
        Me._hdSlot1Label.Name = "_hdSlot1Label"
        Me._hdSlot1Label.Size = New System.Drawing.Size(62, 23)
        Me._hdSlot1Label.TabIndex = 1
        Me._hdSlot1Label.Tag = "D0019F0065"
        Me._hdSlot1Label.Text = "Slot 1"
        Me._hdSlot1Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_hdSlot2Label
        '
        Me._hdSlot2Label.AutoSize = True
        Me._hdSlot2Label.BackColor = System.Drawing.Color.Transparent
        Me._hdSlot2Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._hdSlot2Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._hdSlot2Label.Location = New System.Drawing.Point(3, 32)
        Me._hdSlot2Label.Margin = New System.Windows.Forms.Padding(3)
        Me._hdSlot2Label.Name = "_hdSlot2Label"
        Me._hdSlot2Label.Size = New System.Drawing.Size(62, 23)
        Me._hdSlot2Label.TabIndex = 3
        Me._hdSlot2Label.Tag = "D0019F0066"
        Me._hdSlot2Label.Text = "Slot 2"
        Me._hdSlot2Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_hdslot4Combo
        '
        Me._hdslot4Combo.Dock = System.Windows.Forms.DockStyle.Fill
        Me._hdslot4Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._hdslot4Combo.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._hdslot4Combo.FormattingEnabled = True
        Me._hdslot4Combo.Items.AddRange(New Object() {"<none>"})
        Me._hdslot4Combo.Location = New System.Drawing.Point(71, 90)
        Me._hdslot4Combo.Name = "_hdslot4Combo"
        Me._hdslot4Combo.Size = New System.Drawing.Size(354, 23)
        Me._hdslot4Combo.TabIndex = 8
        Me._hdslot4Combo.TabStop = False
        '
        '_hdSlot5Label
        '
        Me._hdSlot5Label.AutoSize = True
        Me._hdSlot5Label.BackColor = System.Drawing.Color.Transparent
        Me._hdSlot5Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._hdSlot5Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._hdSlot5Label.Location = New System.Drawing.Point(3, 119)
        Me._hdSlot5Label.Margin = New System.Windows.Forms.Padding(3)
        Me._hdSlot5Label.Name = "_hdSlot5Label"
        Me._hdSlot5Label.Size = New System.Drawing.Size(62, 24)
        Me._hdSlot5Label.TabIndex = 9
        Me._hdSlot5Label.Tag = "D0019F0069"
        Me._hdSlot5Label.Text = "Slot 5"
        Me._hdSlot5Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_hdSlot3Label
        '
        Me._hdSlot3Label.AutoSize = True
        Me._hdSlot3Label.BackColor = System.Drawing.Color.Transparent
        Me._hdSlot3Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._hdSlot3Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._hdSlot3Label.Location = New System.Drawing.Point(3, 61)
        Me._hdSlot3Label.Margin = New System.Windows.Forms.Padding(3)
        Me._hdSlot3Label.Name = "_hdSlot3Label"
        Me._hdSlot3Label.Size = New System.Drawing.Size(62, 23)
        Me._hdSlot3Label.TabIndex = 5
        Me._hdSlot3Label.Tag = "D0019F0067"
        Me._hdSlot3Label.Text = "Slot 3"
        Me._hdSlot3Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_hdslot3Combo
        '
        Me._hdslot3Combo.Dock = System.Windows.Forms.DockStyle.Fill
        Me._hdslot3Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._hdslot3Combo.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._hdslot3Combo.FormattingEnabled = True
        Me._hdslot3Combo.Items.AddRange(New Object() {"<none>"})
        Me._hdslot3Combo.Location = New System.Drawing.Point(71, 61)
        Me._hdslot3Combo.Name = "_hdslot3Combo"
        Me._hdslot3Combo.Size = New System.Drawing.Size(354, 23)
        Me._hdslot3Combo.TabIndex = 6
        Me._hdslot3Combo.TabStop = False
        '
        '_hdSlot4Label
        '
        Me._hdSlot4Label.AutoSize = True
        Me._hdSlot4Label.BackColor = System.Drawing.Color.Transparent
        Me._hdSlot4Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._hdSlot4Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._hdSlot4Label.Location = New System.Drawing.Point(3, 90)
        Me._hdSlot4Label.Margin = New System.Windows.Forms.Padding(3)
        Me._hdSlot4Label.Name = "_hdSlot4Label"
        Me._hdSlot4Label.Size = New System.Drawing.Size(62, 23)
        Me._hdSlot4Label.TabIndex = 7
        Me._hdSlot4Label.Tag = "D0019F0068"
        Me._hdSlot4Label.Text = "Slot 4"
        Me._hdSlot4Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_hdslot1Combo
        '
        Me._hdslot1Combo.Dock = System.Windows.Forms.DockStyle.Fill
        Me._hdslot1Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._hdslot1Combo.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._hdslot1Combo.FormattingEnabled = True
        Me._hdslot1Combo.Items.AddRange(New Object() {"<none>"})
        Me._hdslot1Combo.Location = New System.Drawing.Point(71, 3)
        Me._hdslot1Combo.Name = "_hdslot1Combo"
        Me._hdslot1Combo.Size = New System.Drawing.Size(354, 23)
        Me._hdslot1Combo.TabIndex = 2
        Me._hdslot1Combo.TabStop = False
        '
        '_hdslot2Combo
        '
        Me._hdslot2Combo.Dock = System.Windows.Forms.DockStyle.Fill
        Me._hdslot2Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._hdslot2Combo.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._hdslot2Combo.FormattingEnabled = True
        Me._hdslot2Combo.Items.AddRange(New Object() {"<none>"})
        Me._hdslot2Combo.Location = New System.Drawing.Point(71, 32)
        Me._hdslot2Combo.Name = "_hdslot2Combo"
        Me._hdslot2Combo.Size = New System.Drawing.Size(354, 23)
        Me._hdslot2Combo.TabIndex = 4
        Me._hdslot2Combo.TabStop = False
        '
        '_unit1AccTab
        '
        Me._unit1AccTab.BackColor = System.Drawing.Color.Transparent
        Me._unit1AccTab.Controls.Add(Me._child1LayoutPanel)
        Me._unit1AccTab.Location = New System.Drawing.Point(4, 24)
        Me._unit1AccTab.Name = "_unit1AccTab"
        Me._unit1AccTab.Size = New System.Drawing.Size(428, 146)
        Me._unit1AccTab.TabIndex = 2
        Me._unit1AccTab.Text = "child1"
        '
        '_child1LayoutPanel
        '
        Me._child1LayoutPanel.ColumnCount = 2
        Me._child1LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.0!))
        Me._child1LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 84.0!))
        Me._child1LayoutPanel.Controls.Add(Me._unit1Slot5Cmb, 1, 4)
        Me._child1LayoutPanel.Controls.Add(Me._c1Slot1Label, 0, 0)
        Me._child1LayoutPanel.Controls.Add(Me._c1Slot2Label, 0, 1)
        Me._child1LayoutPanel.Controls.Add(Me._unit1Slot4Cmb, 1, 3)
        Me._child1LayoutPanel.Controls.Add(Me._c1Slot5Label, 0, 4)
        Me._child1LayoutPanel.Controls.Add(Me._c1Slot3Label, 0, 2)
        Me._child1LayoutPanel.Controls.Add(Me._unit1Slot3Cmb, 1, 2)
        Me._child1LayoutPanel.Controls.Add(Me._c1Slot4Label, 0, 3)
        Me._child1LayoutPanel.Controls.Add(Me._unit1Slot1Cmb, 1, 0)
        Me._child1LayoutPanel.Controls.Add(Me._unit1Slot2Cmb, 1, 1)
        Me._child1LayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._child1LayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me._child1LayoutPanel.Name = "_child1LayoutPanel"
        Me._child1LayoutPanel.RowCount = 5
        Me._child1LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child1LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child1LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child1LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child1LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child1LayoutPanel.Size = New System.Drawing.Size(428, 146)
        Me._child1LayoutPanel.TabIndex = 1
        '
        '_unit1Slot5Cmb
        '
        Me._unit1Slot5Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit1Slot5Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit1Slot5Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit1Slot5Cmb.FormattingEnabled = True
        Me._unit1Slot5Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit1Slot5Cmb.Location = New System.Drawing.Point(71, 119)
        Me._unit1Slot5Cmb.Name = "_unit1Slot5Cmb"
        Me._unit1Slot5Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit1Slot5Cmb.TabIndex = 10
        Me._unit1Slot5Cmb.TabStop = False
        '
        '_c1Slot1Label
        '
        Me._c1Slot1Label.AutoSize = True
        Me._c1Slot1Label.BackColor = System.Drawing.Color.Transparent
        Me._c1Slot1Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c1Slot1Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c1Slot1Label.Location = New System.Drawing.Point(3, 3)
        Me._c1Slot1Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c1Slot1Label.Name = "_c1Slot1Label"
        Me._c1Slot1Label.Size = New System.Drawing.Size(62, 23)
        Me._c1Slot1Label.TabIndex = 1
        Me._c1Slot1Label.Tag = "D0019F0065"
        Me._c1Slot1Label.Text = "Slot 1"
        Me._c1Slot1Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_c1Slot2Label
        '
        Me._c1Slot2Label.AutoSize = True
        Me._c1Slot2Label.BackColor = System.Drawing.Color.Transparent
        Me._c1Slot2Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c1Slot2Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c1Slot2Label.Location = New System.Drawing.Point(3, 32)
        Me._c1Slot2Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c1Slot2Label.Name = "_c1Slot2Label"
        Me._c1Slot2Label.Size = New System.Drawing.Size(62, 23)
        Me._c1Slot2Label.TabIndex = 3
        Me._c1Slot2Label.Tag = "D0019F0066"
        Me._c1Slot2Label.Text = "Slot 2"
        Me._c1Slot2Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_unit1Slot4Cmb
        '
        Me._unit1Slot4Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit1Slot4Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit1Slot4Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit1Slot4Cmb.FormattingEnabled = True
        Me._unit1Slot4Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit1Slot4Cmb.Location = New System.Drawing.Point(71, 90)
        Me._unit1Slot4Cmb.Name = "_unit1Slot4Cmb"
        Me._unit1Slot4Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit1Slot4Cmb.TabIndex = 8
        Me._unit1Slot4Cmb.TabStop = False
        '
        '_c1Slot5Label
        '
        Me._c1Slot5Label.AutoSize = True
        Me._c1Slot5Label.BackColor = System.Drawing.Color.Transparent
        Me._c1Slot5Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c1Slot5Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c1Slot5Label.Location = New System.Drawing.Point(3, 119)
        Me._c1Slot5Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c1Slot5Label.Name = "_c1Slot5Label"
        Me._c1Slot5Label.Size = New System.Drawing.Size(62, 24)
        Me._c1Slot5Label.TabIndex = 9
        Me._c1Slot5Label.Tag = "D0019F0069"
        Me._c1Slot5Label.Text = "Slot 5"
        Me._c1Slot5Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_c1Slot3Label
        '
        Me._c1Slot3Label.AutoSize = True
        Me._c1Slot3Label.BackColor = System.Drawing.Color.Transparent
        Me._c1Slot3Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c1Slot3Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c1Slot3Label.Location = New System.Drawing.Point(3, 61)
        Me._c1Slot3Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c1Slot3Label.Name = "_c1Slot3Label"
        Me._c1Slot3Label.Size = New System.Drawing.Size(62, 23)
        Me._c1Slot3Label.TabIndex = 5
        Me._c1Slot3Label.Tag = "D0019F0067"
        Me._c1Slot3Label.Text = "Slot 3"
        Me._c1Slot3Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_unit1Slot3Cmb
        '
        Me._unit1Slot3Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit1Slot3Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit1Slot3Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit1Slot3Cmb.FormattingEnabled = True
        Me._unit1Slot3Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit1Slot3Cmb.Location = New System.Drawing.Point(71, 61)
        Me._unit1Slot3Cmb.Name = "_unit1Slot3Cmb"
        Me._unit1Slot3Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit1Slot3Cmb.TabIndex = 6
        Me._unit1Slot3Cmb.TabStop = False
        '
        '_c1Slot4Label
        '
        Me._c1Slot4Label.AutoSize = True
        Me._c1Slot4Label.BackColor = System.Drawing.Color.Transparent
        Me._c1Slot4Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c1Slot4Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c1Slot4Label.Location = New System.Drawing.Point(3, 90)
        Me._c1Slot4Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c1Slot4Label.Name = "_c1Slot4Label"
        Me._c1Slot4Label.Size = New System.Drawing.Size(62, 23)
        Me._c1Slot4Label.TabIndex = 7
        Me._c1Slot4Label.Tag = "D0019F0068"
        Me._c1Slot4Label.Text = "Slot 4"
        Me._c1Slot4Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_unit1Slot1Cmb
        '
        Me._unit1Slot1Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit1Slot1Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit1Slot1Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit1Slot1Cmb.FormattingEnabled = True
        Me._unit1Slot1Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit1Slot1Cmb.Location = New System.Drawing.Point(71, 3)
        Me._unit1Slot1Cmb.Name = "_unit1Slot1Cmb"
        Me._unit1Slot1Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit1Slot1Cmb.TabIndex = 2
        Me._unit1Slot1Cmb.TabStop = False
        '
        '_unit1Slot2Cmb
        '
        Me._unit1Slot2Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit1Slot2Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit1Slot2Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit1Slot2Cmb.FormattingEnabled = True
        Me._unit1Slot2Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit1Slot2Cmb.Location = New System.Drawing.Point(71, 32)
        Me._unit1Slot2Cmb.Name = "_unit1Slot2Cmb"
        Me._unit1Slot2Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit1Slot2Cmb.TabIndex = 4
        Me._unit1Slot2Cmb.TabStop = False
        '
        '_unit2AccTab
        '
        Me._unit2AccTab.BackColor = System.Drawing.Color.Transparent
        Me._unit2AccTab.Controls.Add(Me._child2LayoutPanel)
        Me._unit2AccTab.Location = New System.Drawing.Point(4, 24)
        Me._unit2AccTab.Name = "_unit2AccTab"
        Me._unit2AccTab.Size = New System.Drawing.Size(428, 146)
        Me._unit2AccTab.TabIndex = 3
        Me._unit2AccTab.Text = "child2"
        '
        '_child2LayoutPanel
        '
        Me._child2LayoutPanel.ColumnCount = 2
        Me._child2LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.0!))
        Me._child2LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 84.0!))
        Me._child2LayoutPanel.Controls.Add(Me._unit2Slot5Cmb, 1, 4)
        Me._child2LayoutPanel.Controls.Add(Me._c2Slot1Label, 0, 0)
        Me._child2LayoutPanel.Controls.Add(Me._c2Slot2Label, 0, 1)
        Me._child2LayoutPanel.Controls.Add(Me._unit2Slot4Cmb, 1, 3)
        Me._child2LayoutPanel.Controls.Add(Me._c2Slot5Label, 0, 4)
        Me._child2LayoutPanel.Controls.Add(Me._c2Slot3Label, 0, 2)
        Me._child2LayoutPanel.Controls.Add(Me._unit2Slot3Cmb, 1, 2)
        Me._child2LayoutPanel.Controls.Add(Me._c2Slot4Label, 0, 3)
        Me._child2LayoutPanel.Controls.Add(Me._unit2Slot1Cmb, 1, 0)
        Me._child2LayoutPanel.Controls.Add(Me._unit2Slot2Cmb, 1, 1)
        Me._child2LayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._child2LayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me._child2LayoutPanel.Name = "_child2LayoutPanel"
        Me._child2LayoutPanel.RowCount = 5
        Me._child2LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child2LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child2LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child2LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child2LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child2LayoutPanel.Size = New System.Drawing.Size(428, 146)
        Me._child2LayoutPanel.TabIndex = 1
        '
        '_unit2Slot5Cmb
        '
        Me._unit2Slot5Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit2Slot5Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit2Slot5Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit2Slot5Cmb.FormattingEnabled = True
        Me._unit2Slot5Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit2Slot5Cmb.Location = New System.Drawing.Point(71, 119)
        Me._unit2Slot5Cmb.Name = "_unit2Slot5Cmb"
        Me._unit2Slot5Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit2Slot5Cmb.TabIndex = 10
        Me._unit2Slot5Cmb.TabStop = False
        '
        '_c2Slot1Label
        '
        Me._c2Slot1Label.AutoSize = True
        Me._c2Slot1Label.BackColor = System.Drawing.Color.Transparent
        Me._c2Slot1Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c2Slot1Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c2Slot1Label.Location = New System.Drawing.Point(3, 3)
        Me._c2Slot1Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c2Slot1Label.Name = "_c2Slot1Label"
        Me._c2Slot1Label.Size = New System.Drawing.Size(62, 23)
        Me._c2Slot1Label.TabIndex = 1
        Me._c2Slot1Label.Tag = "D0019F0065"
        Me._c2Slot1Label.Text = "Slot 1"
        Me._c2Slot1Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_c2Slot2Label
        '
        Me._c2Slot2Label.AutoSize = True
        Me._c2Slot2Label.BackColor = System.Drawing.Color.Transparent
        Me._c2Slot2Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c2Slot2Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c2Slot2Label.Location = New System.Drawing.Point(3, 32)
        Me._c2Slot2Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c2Slot2Label.Name = "_c2Slot2Label"
        Me._c2Slot2Label.Size = New System.Drawing.Size(62, 23)
        Me._c2Slot2Label.TabIndex = 3
        Me._c2Slot2Label.Tag = "D0019F0066"
        Me._c2Slot2Label.Text = "Slot 2"
        Me._c2Slot2Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_unit2Slot4Cmb
        '
        Me._unit2Slot4Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit2Slot4Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit2Slot4Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit2Slot4Cmb.FormattingEnabled = True
        Me._unit2Slot4Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit2Slot4Cmb.Location = New System.Drawing.Point(71, 90)
        Me._unit2Slot4Cmb.Name = "_unit2Slot4Cmb"
        Me._unit2Slot4Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit2Slot4Cmb.TabIndex = 8
        Me._unit2Slot4Cmb.TabStop = False
        '
        '_c2Slot5Label
        '
        Me._c2Slot5Label.AutoSize = True
        Me._c2Slot5Label.BackColor = System.Drawing.Color.Transparent
        Me._c2Slot5Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c2Slot5Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c2Slot5Label.Location = New System.Drawing.Point(3, 119)
        Me._c2Slot5Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c2Slot5Label.Name = "_c2Slot5Label"
        Me._c2Slot5Label.Size = New System.Drawing.Size(62, 24)
        Me._c2Slot5Label.TabIndex = 9
        Me._c2Slot5Label.Tag = "D0019F0069"
        Me._c2Slot5Label.Text = "Slot 5"
        Me._c2Slot5Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_c2Slot3Label
        '
        Me._c2Slot3Label.AutoSize = True
        Me._c2Slot3Label.BackColor = System.Drawing.Color.Transparent
        Me._c2Slot3Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c2Slot3Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c2Slot3Label.Location = New System.Drawing.Point(3, 61)
        Me._c2Slot3Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c2Slot3Label.Name = "_c2Slot3Label"
        Me._c2Slot3Label.Size = New System.Drawing.Size(62, 23)
        Me._c2Slot3Label.TabIndex = 5
        Me._c2Slot3Label.Tag = "D0019F0067"
        Me._c2Slot3Label.Text = "Slot 3"
        Me._c2Slot3Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_unit2Slot3Cmb
        '
        Me._unit2Slot3Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit2Slot3Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit2Slot3Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit2Slot3Cmb.FormattingEnabled = True
        Me._unit2Slot3Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit2Slot3Cmb.Location = New System.Drawing.Point(71, 61)
        Me._unit2Slot3Cmb.Name = "_unit2Slot3Cmb"
        Me._unit2Slot3Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit2Slot3Cmb.TabIndex = 6
        Me._unit2Slot3Cmb.TabStop = False
        '
        '_c2Slot4Label
        '
        Me._c2Slot4Label.AutoSize = True
        Me._c2Slot4Label.BackColor = System.Drawing.Color.Transparent
        Me._c2Slot4Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c2Slot4Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c2Slot4Label.Location = New System.Drawing.Point(3, 90)
        Me._c2Slot4Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c2Slot4Label.Name = "_c2Slot4Label"
        Me._c2Slot4Label.Size = New System.Drawing.Size(62, 23)
        Me._c2Slot4Label.TabIndex = 7
        Me._c2Slot4Label.Tag = "D0019F0068"
        Me._c2Slot4Label.Text = "Slot 4"
        Me._c2Slot4Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_unit2Slot1Cmb
        '
        Me._unit2Slot1Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit2Slot1Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit2Slot1Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit2Slot1Cmb.FormattingEnabled = True
        Me._unit2Slot1Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit2Slot1Cmb.Location = New System.Drawing.Point(71, 3)
        Me._unit2Slot1Cmb.Name = "_unit2Slot1Cmb"
        Me._unit2Slot1Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit2Slot1Cmb.TabIndex = 2
        Me._unit2Slot1Cmb.TabStop = False
        '
        '_unit2Slot2Cmb
        '
        Me._unit2Slot2Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit2Slot2Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit2Slot2Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit2Slot2Cmb.FormattingEnabled = True
        Me._unit2Slot2Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit2Slot2Cmb.Location = New System.Drawing.Point(71, 32)
        Me._unit2Slot2Cmb.Name = "_unit2Slot2Cmb"
        Me._unit2Slot2Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit2Slot2Cmb.TabIndex = 4
        Me._unit2Slot2Cmb.TabStop = False
        '
        '_unit3AccTab
        '
        Me._unit3AccTab.BackColor = System.Drawing.Color.Transparent
        Me._unit3AccTab.Controls.Add(Me._child3LayoutPanel)
        Me._unit3AccTab.Location = New System.Drawing.Point(4, 24)
        Me._unit3AccTab.Name = "_unit3AccTab"
        Me._unit3AccTab.Size = New System.Drawing.Size(428, 146)
        Me._unit3AccTab.TabIndex = 4
        Me._unit3AccTab.Text = "child3"
        '
        '_child3LayoutPanel
        '
        Me._child3LayoutPanel.ColumnCount = 2
        Me._child3LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.0!))
        Me._child3LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 84.0!))
        Me._child3LayoutPanel.Controls.Add(Me._unit3Slot5Cmb, 1, 4)
        Me._child3LayoutPanel.Controls.Add(Me._c3Slot1Label, 0, 0)
        Me._child3LayoutPanel.Controls.Add(Me._c3Slot2Label, 0, 1)
        Me._child3LayoutPanel.Controls.Add(Me._unit3Slot4Cmb, 1, 3)
        Me._child3LayoutPanel.Controls.Add(Me._c3Slot5Label, 0, 4)
        Me._child3LayoutPanel.Controls.Add(Me._c3Slot3Label, 0, 2)
        Me._child3LayoutPanel.Controls.Add(Me._unit3Slot3Cmb, 1, 2)
        Me._child3LayoutPanel.Controls.Add(Me._c3Slot4Label, 0, 3)
        Me._child3LayoutPanel.Controls.Add(Me._unit3Slot1Cmb, 1, 0)
        Me._child3LayoutPanel.Controls.Add(Me._unit3Slot2Cmb, 1, 1)
        Me._child3LayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._child3LayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me._child3LayoutPanel.Name = "_child3LayoutPanel"
        Me._child3LayoutPanel.RowCount = 5
        Me._child3LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child3LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child3LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child3LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child3LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child3LayoutPanel.Size = New System.Drawing.Size(428, 146)
        Me._child3LayoutPanel.TabIndex = 1
        '
        '_unit3Slot5Cmb
        '
        Me._unit3Slot5Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit3Slot5Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit3Slot5Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit3Slot5Cmb.FormattingEnabled = True
        Me._unit3Slot5Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit3Slot5Cmb.Location = New System.Drawing.Point(71, 119)
        Me._unit3Slot5Cmb.Name = "_unit3Slot5Cmb"
        Me._unit3Slot5Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit3Slot5Cmb.TabIndex = 10
        Me._unit3Slot5Cmb.TabStop = False
        '
        '_c3Slot1Label
        '
        Me._c3Slot1Label.AutoSize = True
        Me._c3Slot1Label.BackColor = System.Drawing.Color.Transparent
        Me._c3Slot1Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c3Slot1Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c3Slot1Label.Location = New System.Drawing.Point(3, 3)
        Me._c3Slot1Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c3Slot1Label.Name = "_c3Slot1Label"
        Me._c3Slot1Label.Size = New System.Drawing.Size(62, 23)
        Me._c3Slot1Label.TabIndex = 1
        Me._c3Slot1Label.Tag = "D0019F0065"
        Me._c3Slot1Label.Text = "Slot 1"
        Me._c3Slot1Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_c3Slot2Label
        '
        Me._c3Slot2Label.AutoSize = True
        Me._c3Slot2Label.BackColor = System.Drawing.Color.Transparent
        Me._c3Slot2Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c3Slot2Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c3Slot2Label.Location = New System.Drawing.Point(3, 32)
        Me._c3Slot2Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c3Slot2Label.Name = "_c3Slot2Label"
        Me._c3Slot2Label.Size = New System.Drawing.Size(62, 23)
        Me._c3Slot2Label.TabIndex = 3
        Me._c3Slot2Label.Tag = "D0019F0066"
        Me._c3Slot2Label.Text = "Slot 2"
        Me._c3Slot2Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_unit3Slot4Cmb
        '
        Me._unit3Slot4Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit3Slot4Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit3Slot4Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit3Slot4Cmb.FormattingEnabled = True
        Me._unit3Slot4Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit3Slot4Cmb.Location = New System.Drawing.Point(71, 90)
        Me._unit3Slot4Cmb.Name = "_unit3Slot4Cmb"
        Me._unit3Slot4Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit3Slot4Cmb.TabIndex = 8
        Me._unit3Slot4Cmb.TabStop = False
        '
        '_c3Slot5Label
        '
        Me._c3Slot5Label.AutoSize = True
        Me._c3Slot5Label.BackColor = System.Drawing.Color.Transparent
        Me._c3Slot5Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c3Slot5Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c3Slot5Label.Location = New System.Drawing.Point(3, 119)
        Me._c3Slot5Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c3Slot5Label.Name = "_c3Slot5Label"
        Me._c3Slot5Label.Size = New System.Drawing.Size(62, 24)
        Me._c3Slot5Label.TabIndex = 9
        Me._c3Slot5Label.Tag = "D0019F0069"
        Me._c3Slot5Label.Text = "Slot 5"
        Me._c3Slot5Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_c3Slot3Label
        '
        Me._c3Slot3Label.AutoSize = True
        Me._c3Slot3Label.BackColor = System.Drawing.Color.Transparent
        Me._c3Slot3Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c3Slot3Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c3Slot3Label.Location = New System.Drawing.Point(3, 61)
        Me._c3Slot3Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c3Slot3Label.Name = "_c3Slot3Label"
        Me._c3Slot3Label.Size = New System.Drawing.Size(62, 23)
        Me._c3Slot3Label.TabIndex = 5
        Me._c3Slot3Label.Tag = "D0019F0067"
        Me._c3Slot3Label.Text = "Slot 3"
        Me._c3Slot3Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_unit3Slot3Cmb
        '
        Me._unit3Slot3Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit3Slot3Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit3Slot3Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit3Slot3Cmb.FormattingEnabled = True
        Me._unit3Slot3Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit3Slot3Cmb.Location = New System.Drawing.Point(71, 61)
        Me._unit3Slot3Cmb.Name = "_unit3Slot3Cmb"
        Me._unit3Slot3Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit3Slot3Cmb.TabIndex = 6
        Me._unit3Slot3Cmb.TabStop = False
        '
        '_c3Slot4Label
        '
        Me._c3Slot4Label.AutoSize = True
        Me._c3Slot4Label.BackColor = System.Drawing.Color.Transparent
        Me._c3Slot4Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c3Slot4Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c3Slot4Label.Location = New System.Drawing.Point(3, 90)
        Me._c3Slot4Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c3Slot4Label.Name = "_c3Slot4Label"
        Me._c3Slot4Label.Size = New System.Drawing.Size(62, 23)
        Me._c3Slot4Label.TabIndex = 7
        Me._c3Slot4Label.Tag = "D0019F0068"
        Me._c3Slot4Label.Text = "Slot 4"
        Me._c3Slot4Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_unit3Slot1Cmb
        '
        Me._unit3Slot1Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit3Slot1Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit3Slot1Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit3Slot1Cmb.FormattingEnabled = True
        Me._unit3Slot1Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit3Slot1Cmb.Location = New System.Drawing.Point(71, 3)
        Me._unit3Slot1Cmb.Name = "_unit3Slot1Cmb"
        Me._unit3Slot1Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit3Slot1Cmb.TabIndex = 2
        Me._unit3Slot1Cmb.TabStop = False
        '
        '_unit3Slot2Cmb
        '
        Me._unit3Slot2Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit3Slot2Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit3Slot2Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit3Slot2Cmb.FormattingEnabled = True
        Me._unit3Slot2Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit3Slot2Cmb.Location = New System.Drawing.Point(71, 32)
        Me._unit3Slot2Cmb.Name = "_unit3Slot2Cmb"
        Me._unit3Slot2Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit3Slot2Cmb.TabIndex = 4
        Me._unit3Slot2Cmb.TabStop = False
        '
        '_unit4AccTab
        '
        Me._unit4AccTab.BackColor = System.Drawing.Color.Transparent
        Me._unit4AccTab.Controls.Add(Me._child4LayoutPanel)
        Me._unit4AccTab.Location = New System.Drawing.Point(4, 24)
        Me._unit4AccTab.Name = "_unit4AccTab"
        Me._unit4AccTab.Size = New System.Drawing.Size(428, 146)
        Me._unit4AccTab.TabIndex = 5
        Me._unit4AccTab.Text = "child4"
        '
        '_child4LayoutPanel
        '
        Me._child4LayoutPanel.ColumnCount = 2
        Me._child4LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.0!))
        Me._child4LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 84.0!))
        Me._child4LayoutPanel.Controls.Add(Me._unit4Slot5Cmb, 1, 4)
        Me._child4LayoutPanel.Controls.Add(Me._c4Slot1Label, 0, 0)
        Me._child4LayoutPanel.Controls.Add(Me._c4Slot2Label, 0, 1)
        Me._child4LayoutPanel.Controls.Add(Me._unit4Slot4Cmb, 1, 3)
        Me._child4LayoutPanel.Controls.Add(Me._c4Slot5Label, 0, 4)
        Me._child4LayoutPanel.Controls.Add(Me._c4Slot3Label, 0, 2)
        Me._child4LayoutPanel.Controls.Add(Me._unit4Slot3Cmb, 1, 2)
        Me._child4LayoutPanel.Controls.Add(Me._c4Slot4Label, 0, 3)
        Me._child4LayoutPanel.Controls.Add(Me._unit4Slot1Cmb, 1, 0)
        Me._child4LayoutPanel.Controls.Add(Me._unit4Slot2Cmb, 1, 1)
        Me._child4LayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._child4LayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me._child4LayoutPanel.Name = "_child4LayoutPanel"
        Me._child4LayoutPanel.RowCount = 5
        Me._child4LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child4LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child4LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child4LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child4LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._child4LayoutPanel.Size = New System.Drawing.Size(428, 146)
        Me._child4LayoutPanel.TabIndex = 1
        '
        '_unit4Slot5Cmb
        '
        Me._unit4Slot5Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit4Slot5Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit4Slot5Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit4Slot5Cmb.FormattingEnabled = True
        Me._unit4Slot5Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit4Slot5Cmb.Location = New System.Drawing.Point(71, 119)
        Me._unit4Slot5Cmb.Name = "_unit4Slot5Cmb"
        Me._unit4Slot5Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit4Slot5Cmb.TabIndex = 10
        Me._unit4Slot5Cmb.TabStop = False
        '
        '_c4Slot1Label
        '
        Me._c4Slot1Label.AutoSize = True
        Me._c4Slot1Label.BackColor = System.Drawing.Color.Transparent
        Me._c4Slot1Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c4Slot1Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c4Slot1Label.Location = New System.Drawing.Point(3, 3)
        Me._c4Slot1Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c4Slot1Label.Name = "_c4Slot1Label"
        Me._c4Slot1Label.Size = New System.Drawing.Size(62, 23)
        Me._c4Slot1Label.TabIndex = 1
        Me._c4Slot1Label.Tag = "D0019F0065"
        Me._c4Slot1Label.Text = "Slot 1"
        Me._c4Slot1Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_c4Slot2Label
        '
        Me._c4Slot2Label.AutoSize = True
        Me._c4Slot2Label.BackColor = System.Drawing.Color.Transparent
        Me._c4Slot2Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c4Slot2Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c4Slot2Label.Location = New System.Drawing.Point(3, 32)
        Me._c4Slot2Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c4Slot2Label.Name = "_c4Slot2Label"
        Me._c4Slot2Label.Size = New System.Drawing.Size(62, 23)
        Me._c4Slot2Label.TabIndex = 3
        Me._c4Slot2Label.Tag = "D0019F0066"
        Me._c4Slot2Label.Text = "Slot 2"
        Me._c4Slot2Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_unit4Slot4Cmb
        '
        Me._unit4Slot4Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit4Slot4Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit4Slot4Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit4Slot4Cmb.FormattingEnabled = True
        Me._unit4Slot4Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit4Slot4Cmb.Location = New System.Drawing.Point(71, 90)
        Me._unit4Slot4Cmb.Name = "_unit4Slot4Cmb"
        Me._unit4Slot4Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit4Slot4Cmb.TabIndex = 8
        Me._unit4Slot4Cmb.TabStop = False
        '
        '_c4Slot5Label
        '
        Me._c4Slot5Label.AutoSize = True
        Me._c4Slot5Label.BackColor = System.Drawing.Color.Transparent
        Me._c4Slot5Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c4Slot5Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c4Slot5Label.Location = New System.Drawing.Point(3, 119)
        Me._c4Slot5Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c4Slot5Label.Name = "_c4Slot5Label"
        Me._c4Slot5Label.Size = New System.Drawing.Size(62, 24)
        Me._c4Slot5Label.TabIndex = 9
        Me._c4Slot5Label.Tag = "D0019F0069"
        Me._c4Slot5Label.Text = "Slot 5"
        Me._c4Slot5Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_c4Slot3Label
        '
        Me._c4Slot3Label.AutoSize = True
        Me._c4Slot3Label.BackColor = System.Drawing.Color.Transparent
        Me._c4Slot3Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c4Slot3Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c4Slot3Label.Location = New System.Drawing.Point(3, 61)
        Me._c4Slot3Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c4Slot3Label.Name = "_c4Slot3Label"
        Me._c4Slot3Label.Size = New System.Drawing.Size(62, 23)
        Me._c4Slot3Label.TabIndex = 5
        Me._c4Slot3Label.Tag = "D0019F0067"
        Me._c4Slot3Label.Text = "Slot 3"
        Me._c4Slot3Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_unit4Slot3Cmb
        '
        Me._unit4Slot3Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit4Slot3Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit4Slot3Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit4Slot3Cmb.FormattingEnabled = True
        Me._unit4Slot3Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit4Slot3Cmb.Location = New System.Drawing.Point(71, 61)
        Me._unit4Slot3Cmb.Name = "_unit4Slot3Cmb"
        Me._unit4Slot3Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit4Slot3Cmb.TabIndex = 6
        Me._unit4Slot3Cmb.TabStop = False
        '
        '_c4Slot4Label
        '
        Me._c4Slot4Label.AutoSize = True
        Me._c4Slot4Label.BackColor = System.Drawing.Color.Transparent
        Me._c4Slot4Label.Dock = System.Windows.Forms.DockStyle.Fill
        Me._c4Slot4Label.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._c4Slot4Label.Location = New System.Drawing.Point(3, 90)
        Me._c4Slot4Label.Margin = New System.Windows.Forms.Padding(3)
        Me._c4Slot4Label.Name = "_c4Slot4Label"
        Me._c4Slot4Label.Size = New System.Drawing.Size(62, 23)
        Me._c4Slot4Label.TabIndex = 7
        Me._c4Slot4Label.Tag = "D0019F0068"
        Me._c4Slot4Label.Text = "Slot 4"
        Me._c4Slot4Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_unit4Slot1Cmb
        '
        Me._unit4Slot1Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit4Slot1Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit4Slot1Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit4Slot1Cmb.FormattingEnabled = True
        Me._unit4Slot1Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit4Slot1Cmb.Location = New System.Drawing.Point(71, 3)
        Me._unit4Slot1Cmb.Name = "_unit4Slot1Cmb"
        Me._unit4Slot1Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit4Slot1Cmb.TabIndex = 2
        Me._unit4Slot1Cmb.TabStop = False
        '
        '_unit4Slot2Cmb
        '
        Me._unit4Slot2Cmb.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unit4Slot2Cmb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._unit4Slot2Cmb.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._unit4Slot2Cmb.FormattingEnabled = True
        Me._unit4Slot2Cmb.Items.AddRange(New Object() {"<none>"})
        Me._unit4Slot2Cmb.Location = New System.Drawing.Point(71, 32)
        Me._unit4Slot2Cmb.Name = "_unit4Slot2Cmb"
        Me._unit4Slot2Cmb.Size = New System.Drawing.Size(354, 23)
        Me._unit4Slot2Cmb.TabIndex = 4
        Me._unit4Slot2Cmb.TabStop = False
        '
        '_optionAccTab
        '
        Me._optionAccTab.BackColor = System.Drawing.Color.Transparent
        Me._optionAccTab.Controls.Add(Me._optionLayoutPanel)
        Me._optionAccTab.Location = New System.Drawing.Point(4, 24)
        Me._optionAccTab.Name = "_optionAccTab"
        Me._optionAccTab.Size = New System.Drawing.Size(428, 146)
        Me._optionAccTab.TabIndex = 6
        Me._optionAccTab.Text = "Opt"
        '
        '_optionLayoutPanel
        '
        Me._optionLayoutPanel.ColumnCount = 1
        Me._optionLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me._optionLayoutPanel.Controls.Add(Me._accGrid, 0, 1)
        Me._optionLayoutPanel.Controls.Add(Me._buttonBuyOption, 0, 0)
        Me._optionLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._optionLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me._optionLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me._optionLayoutPanel.Name = "_optionLayoutPanel"
        Me._optionLayoutPanel.RowCount = 2
        Me._optionLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me._optionLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me._optionLayoutPanel.Size = New System.Drawing.Size(428, 146)
        Me._optionLayoutPanel.TabIndex = 0
        '
        '_accGrid
        '
        Me._accGrid.ColumnInfo = resources.GetString("_accGrid.ColumnInfo")
        Me._accGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._accGrid.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._accGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._accGrid.Location = New System.Drawing.Point(1, 30)
        Me._accGrid.Margin = New System.Windows.Forms.Padding(1)
        Me._accGrid.Name = "_accGrid"
        Me._accGrid.Rows.Count = 2
        Me._accGrid.Rows.DefaultSize = 19
        Me._accGrid.Size = New System.Drawing.Size(426, 115)
        Me._accGrid.TabIndex = 17
        '
        '_buttonBuyOption
        '
        Me._buttonBuyOption.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._buttonBuyOption.Location = New System.Drawing.Point(1, 1)
        Me._buttonBuyOption.Margin = New System.Windows.Forms.Padding(1)
        Me._buttonBuyOption.Name = "_buttonBuyOption"
        Me._buttonBuyOption.Size = New System.Drawing.Size(150, 27)
        Me._buttonBuyOption.TabIndex = 11
        Me._buttonBuyOption.Tag = "D0001F1134"
        Me._buttonBuyOption.Text = "別売りオプション"
        Me._buttonBuyOption.UseVisualStyleBackColor = True
        '
        '_installTab
        '
        Me._installTab.BackColor = System.Drawing.Color.Transparent
        Me._installTab.Controls.Add(Me._installTabGroupBox)
        Me._installTab.Location = New System.Drawing.Point(4, 24)
        Me._installTab.Name = "_installTab"
        Me._installTab.Size = New System.Drawing.Size(428, 146)
        Me._installTab.TabIndex = 7
        Me._installTab.Text = "Install"
        '
        '_installTabGroupBox
        '
        Me._installTabGroupBox.Controls.Add(Me._installLayoutPanel)
        Me._installTabGroupBox.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._installTabGroupBox.Location = New System.Drawing.Point(12, 3)
        Me._installTabGroupBox.Name = "_installTabGroupBox"
        Me._installTabGroupBox.Size = New System.Drawing.Size(403, 118)
        Me._installTabGroupBox.TabIndex = 3
        Me._installTabGroupBox.TabStop = False
        '
        '_installLayoutPanel
        '
        Me._installLayoutPanel.AutoSize = True
        Me._installLayoutPanel.ColumnCount = 5
        Me._installLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me._installLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me._installLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me._installLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me._installLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me._installLayoutPanel.Controls.Add(Me._installAreaNumericUpDown, 3, 1)
        Me._installLayoutPanel.Controls.Add(Me._installPos0RadioButton, 0, 0)
        Me._installLayoutPanel.Controls.Add(Me._installPos1RadioButton, 0, 1)
        Me._installLayoutPanel.Controls.Add(Me._installPos2RadioButton, 0, 2)
        Me._installLayoutPanel.Controls.Add(Me._installPos3RadioButton, 0, 3)
        Me._installLayoutPanel.Controls.Add(Me._installAreaLabel, 2, 1)
        Me._installLayoutPanel.Controls.Add(Me._installAreaUnitLabel, 4, 1)
        Me._installLayoutPanel.Location = New System.Drawing.Point(26, 12)
        Me._installLayoutPanel.Name = "_installLayoutPanel"
        Me._installLayoutPanel.RowCount = 4
        Me._installLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me._installLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me._installLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me._installLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me._installLayoutPanel.Size = New System.Drawing.Size(329, DefaultAutiSizeCapacityRatio)
        Me._installLayoutPanel.TabIndex = 2
        '
        '_installAreaNumericUpDown
        '
        Me._installAreaNumericUpDown.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me._installAreaNumericUpDown.Location = New System.Drawing.Point(180, 26)
        Me._installAreaNumericUpDown.Margin = New System.Windows.Forms.Padding(0)
        Me._installAreaNumericUpDown.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me._installAreaNumericUpDown.Name = "_installAreaNumericUpDown"
        Me._installAreaNumericUpDown.Size = New System.Drawing.Size(60, 23)
        Me._installAreaNumericUpDown.TabIndex = 3
        Me._installAreaNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_installPos0RadioButton
        '
        Me._installPos0RadioButton.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me._installPos0RadioButton.AutoSize = True
        Me._installPos0RadioButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._installPos0RadioButton.Location = New System.Drawing.Point(3, 3)
        Me._installPos0RadioButton.Name = "_installPos0RadioButton"
        Me._installPos0RadioButton.Size = New System.Drawing.Size(68, 19)
        Me._installPos0RadioButton.TabIndex = 1
        Me._installPos0RadioButton.Tag = "D0019F0025"
        Me._installPos0RadioButton.Text = "Normal"
        Me._installPos0RadioButton.UseVisualStyleBackColor = True
        '
        '_installPos1RadioButton
        '
        Me._installPos1RadioButton.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me._installPos1RadioButton.AutoSize = True
        Me._installPos1RadioButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._installPos1RadioButton.Location = New System.Drawing.Point(3, 28)
        Me._installPos1RadioButton.Name = "_installPos1RadioButton"
        Me._installPos1RadioButton.Size = New System.Drawing.Size(114, 19)
        Me._installPos1RadioButton.TabIndex = 2
        Me._installPos1RadioButton.Tag = "D0019F0101"
        Me._installPos1RadioButton.Text = "SemiBasement"
        Me._installPos1RadioButton.UseVisualStyleBackColor = True
        '
        '_installPos2RadioButton
        '
        Me._installPos2RadioButton.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me._installPos2RadioButton.AutoSize = True
        Me._installPos2RadioButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._installPos2RadioButton.Location = New System.Drawing.Point(3, 53)
        Me._installPos2RadioButton.Name = "_installPos2RadioButton"
        Me._installPos2RadioButton.Size = New System.Drawing.Size(110, 19)
        Me._installPos2RadioButton.TabIndex = 4
        Me._installPos2RadioButton.Tag = "D0019F0102"
        Me._installPos2RadioButton.Text = "ConfinedSpace"
        Me._installPos2RadioButton.UseVisualStyleBackColor = True
        '
        '_installPos3RadioButton
        '
        Me._installPos3RadioButton.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me._installPos3RadioButton.AutoSize = True
        Me._installPos3RadioButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._installPos3RadioButton.Location = New System.Drawing.Point(3, 78)
        Me._installPos3RadioButton.Name = "_installPos3RadioButton"
        Me._installPos3RadioButton.Size = New System.Drawing.Size(106, 19)
        Me._installPos3RadioButton.TabIndex = 5
        Me._installPos3RadioButton.Tag = "D0019F0103"
        Me._installPos3RadioButton.Text = "MachineRoom"
        Me._installPos3RadioButton.UseVisualStyleBackColor = True
        '
        '_installAreaLabel
        '
        Me._installAreaLabel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me._installAreaLabel.AutoSize = True
        Me._installAreaLabel.BackColor = System.Drawing.Color.Transparent
        Me._installAreaLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._installAreaLabel.Location = New System.Drawing.Point(143, 30)
        Me._installAreaLabel.Margin = New System.Windows.Forms.Padding(3)
        Me._installAreaLabel.Name = "_installAreaLabel"
        Me._installAreaLabel.Size = New System.Drawing.Size(34, 15)
        Me._installAreaLabel.TabIndex = 1
        Me._installAreaLabel.Tag = "D0005F0153"
        Me._installAreaLabel.Text = "Area"
        Me._installAreaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_installAreaUnitLabel
        '
        Me._installAreaUnitLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me._installAreaUnitLabel.AutoSize = True
        Me._installAreaUnitLabel.BackColor = System.Drawing.Color.Transparent
        Me._installAreaUnitLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._installAreaUnitLabel.Location = New System.Drawing.Point(243, 30)
        Me._installAreaUnitLabel.Margin = New System.Windows.Forms.Padding(3)
        Me._installAreaUnitLabel.Name = "_installAreaUnitLabel"
        Me._installAreaUnitLabel.Size = New System.Drawing.Size(25, 15)
        Me._installAreaUnitLabel.TabIndex = 3
        Me._installAreaUnitLabel.Text = "m²"
        Me._installAreaUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_basicInfoPanel
        '
        Me._basicInfoPanel.Controls.Add(Me._presetCombo)
        Me._basicInfoPanel.Controls.Add(Me._heatCapacityGroupBox)
        Me._basicInfoPanel.Controls.Add(Me._headType)
        Me._basicInfoPanel.Controls.Add(Me._optionsGroupBox)
        Me._basicInfoPanel.Controls.Add(Me._typeCombobox)
        Me._basicInfoPanel.Controls.Add(Me._ouSelectGroupBox)
        Me._basicInfoPanel.Location = New System.Drawing.Point(0, 0)
        Me._basicInfoPanel.Name = "_basicInfoPanel"
        Me._basicInfoPanel.Size = New System.Drawing.Size(474, 93)
        Me._basicInfoPanel.TabIndex = 0
        '
        '_presetCombo
        '
        Me._presetCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._presetCombo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._presetCombo.FormattingEnabled = True
        Me._presetCombo.Location = New System.Drawing.Point(306, 27)
        Me._presetCombo.Name = "_presetCombo"
        Me._presetCombo.Size = New System.Drawing.Size(160, 23)
        Me._presetCombo.TabIndex = 22
        Me._presetCombo.Visible = False
        '
        '_heatCapacityGroupBox
        '
        Me._heatCapacityGroupBox.Controls.Add(Me._heatMaxRadioButton)
        Me._heatCapacityGroupBox.Controls.Add(Me._heatStdRadioButton)
        Me._heatCapacityGroupBox.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._heatCapacityGroupBox.Location = New System.Drawing.Point(206, 52)
        Me._heatCapacityGroupBox.Name = "_heatCapacityGroupBox"
        Me._heatCapacityGroupBox.Size = New System.Drawing.Size(265, 36)
        Me._heatCapacityGroupBox.TabIndex = 19
        Me._heatCapacityGroupBox.TabStop = False
        Me._heatCapacityGroupBox.Tag = "D0019F0010"
        Me._heatCapacityGroupBox.Text = "Heat Capacity"
        Me._heatCapacityGroupBox.Visible = False
        '
        '_heatMaxRadioButton
        '
        Me._heatMaxRadioButton.AutoSize = True
        Me._heatMaxRadioButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._heatMaxRadioButton.Location = New System.Drawing.Point(168, 15)
        Me._heatMaxRadioButton.Name = "_heatMaxRadioButton"
        Me._heatMaxRadioButton.Size = New System.Drawing.Size(49, 19)
        Me._heatMaxRadioButton.TabIndex = 2
        Me._heatMaxRadioButton.Tag = "D0019F0013"
        Me._heatMaxRadioButton.Text = "Max"
        Me._heatMaxRadioButton.UseVisualStyleBackColor = True
        '
        '_heatStdRadioButton
        '
        Me._heatStdRadioButton.AutoSize = True
        Me._heatStdRadioButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._heatStdRadioButton.Location = New System.Drawing.Point(74, 15)
        Me._heatStdRadioButton.Name = "_heatStdRadioButton"
        Me._heatStdRadioButton.Size = New System.Drawing.Size(59, 19)
        Me._heatStdRadioButton.TabIndex = 1
        Me._heatStdRadioButton.Tag = "D0019F0098"
        Me._heatStdRadioButton.Text = "Rated"
        Me._heatStdRadioButton.UseVisualStyleBackColor = True
        '
        '_optionCbxPanel
        '
        Me._optionCbxPanel.Controls.Add(Me._highHeating)
        Me._optionCbxPanel.Location = New System.Drawing.Point(631, 498)
        Me._optionCbxPanel.Name = "_optionCbxPanel"
        Me._optionCbxPanel.Size = New System.Drawing.Size(150, 38)
        Me._optionCbxPanel.TabIndex = 6
        '
        '_freeCombiGroup
        '
        Me._freeCombiGroup.Controls.Add(Me._freeCombiCheck)
        Me._freeCombiGroup.Controls.Add(Me._freeCombiButton)
        Me._freeCombiGroup.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._freeCombiGroup.Location = New System.Drawing.Point(477, 490)
        Me._freeCombiGroup.Name = "_freeCombiGroup"
        Me._freeCombiGroup.Size = New System.Drawing.Size(150, 48)
        Me._freeCombiGroup.TabIndex = 11
        Me._freeCombiGroup.TabStop = False
        Me._freeCombiGroup.Tag = "D0019F0088"
        Me._freeCombiGroup.Text = "Free Combination"
        Me._freeCombiGroup.Visible = False
        '
        '_freeCombiCheck
        '
        Me._freeCombiCheck.AutoSize = True
        Me._freeCombiCheck.Location = New System.Drawing.Point(15, 23)
        Me._freeCombiCheck.Name = "_freeCombiCheck"
        Me._freeCombiCheck.Size = New System.Drawing.Size(15, 14)
        Me._freeCombiCheck.TabIndex = 1
        Me._freeCombiCheck.UseVisualStyleBackColor = True
        '
        '_freeCombiButton
        '
        Me._freeCombiButton.Location = New System.Drawing.Point(40, 18)
        Me._freeCombiButton.Name = "_freeCombiButton"
        Me._freeCombiButton.Size = New System.Drawing.Size(95, 23)
        Me._freeCombiButton.TabIndex = 0
        Me._freeCombiButton.Tag = "D0019F0093"
        Me._freeCombiButton.Text = "Setting..."
        Me._freeCombiButton.UseVisualStyleBackColor = True
        '
        '_viewsalesdataComboBox
        '
        Me._viewsalesdataComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._viewsalesdataComboBox.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._viewsalesdataComboBox.FormattingEnabled = True
        Me._viewsalesdataComboBox.Items.AddRange(New Object() {"MMY-MAP1604HT8-E"})
        Me._viewsalesdataComboBox.Location = New System.Drawing.Point(616, 421)
        Me._viewsalesdataComboBox.Name = "_viewsalesdataComboBox"
        Me._viewsalesdataComboBox.Size = New System.Drawing.Size(116, 23)
        Me._viewsalesdataComboBox.TabIndex = 12
        '
        '_viewsalesdataLabel
        '
        Me._viewsalesdataLabel.AutoSize = True
        Me._viewsalesdataLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._viewsalesdataLabel.Location = New System.Drawing.Point(578, 425)
        Me._viewsalesdataLabel.Name = "_viewsalesdataLabel"
        Me._viewsalesdataLabel.Size = New System.Drawing.Size(35, 15)
        Me._viewsalesdataLabel.TabIndex = 13
        Me._viewsalesdataLabel.Tag = "D0019F0094"
        Me._viewsalesdataLabel.Text = "View"
        Me._viewsalesdataLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'OutdoorUnitProperty
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(792, 601)
        Me.Controls.Add(Me._viewsalesdataLabel)
        Me.Controls.Add(Me._viewsalesdataComboBox)
        Me.Controls.Add(Me._freeCombiGroup)
        Me.Controls.Add(Me._optionCbxPanel)
        Me.Controls.Add(Me._basicInfoPanel)
        Me.Controls.Add(Me._debugActualCapacityButton)
        Me.Controls.Add(Me._outdoornameTextbox)
        Me.Controls.Add(Me._etitTubeButton1)
        Me.Controls.Add(Me._tubeLabel1)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._headOutdoorName)
        Me.Controls.Add(Me._outdoorPicturebox)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._accessoriesGroupbox)
        Me.Controls.Add(Me._electricalInformationGroupbox)
        Me.Controls.Add(Me._viewsalesdataButton)
        Me.Controls.Add(Me._cpacityInformationGroupbox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OutdoorUnitProperty"
        Me.Tag = "D0019F0064"
        Me.Text = "Outdoor Unit Property"
        Me._cpacityInformationGroupbox.ResumeLayout(False)
        Me._cpacityInformationGroupbox.PerformLayout()
        Me._debugBox.ResumeLayout(False)
        Me._debugBox.PerformLayout()
        CType(Me._outdoorPicturebox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._BackPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me._electricalInformationGroupbox.ResumeLayout(False)
        Me._electricalInformationGroupbox.PerformLayout()
        CType(Me._outdoorPicturebox, System.ComponentModel.ISupportInitialize).EndInit()
        Me._ouSelectGroupBox.ResumeLayout(False)
        Me._ouSelectGroupBox.PerformLayout()
        CType(Me._autosizeNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._optionsGroupBox.ResumeLayout(False)
        Me._optionsGroupBox.PerformLayout()
        Me._accessoriesGroupbox.ResumeLayout(False)
        Me._optionTabCtrl.ResumeLayout(False)
        Me._headAccTab.ResumeLayout(False)
        Me._headLayoutPanel.ResumeLayout(False)
        Me._headLayoutPanel.PerformLayout()
        Me._unit1AccTab.ResumeLayout(False)
        Me._child1LayoutPanel.ResumeLayout(False)
        Me._child1LayoutPanel.PerformLayout()
        Me._unit2AccTab.ResumeLayout(False)
        Me._child2LayoutPanel.ResumeLayout(False)
        Me._child2LayoutPanel.PerformLayout()
        Me._unit3AccTab.ResumeLayout(False)
        Me._child3LayoutPanel.ResumeLayout(False)
        Me._child3LayoutPanel.PerformLayout()
        Me._unit4AccTab.ResumeLayout(False)
        Me._child4LayoutPanel.ResumeLayout(False)
        Me._child4LayoutPanel.PerformLayout()
        Me._optionAccTab.ResumeLayout(False)
        Me._optionLayoutPanel.ResumeLayout(False)
        CType(Me._accGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._installTab.ResumeLayout(False)
        Me._installTabGroupBox.ResumeLayout(False)
        Me._installTabGroupBox.PerformLayout()
        Me._installLayoutPanel.ResumeLayout(False)
        Me._installLayoutPanel.PerformLayout()
        CType(Me._installAreaNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._basicInfoPanel.ResumeLayout(False)
        Me._basicInfoPanel.PerformLayout()
        Me._heatCapacityGroupBox.ResumeLayout(False)
        Me._heatCapacityGroupBox.PerformLayout()
        Me._optionCbxPanel.ResumeLayout(False)
        Me._optionCbxPanel.PerformLayout()
        Me._freeCombiGroup.ResumeLayout(False)
        Me._freeCombiGroup.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
