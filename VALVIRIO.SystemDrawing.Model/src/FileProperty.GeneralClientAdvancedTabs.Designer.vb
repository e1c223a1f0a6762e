Partial Public Class FileProperty
    Inherits DialogBaseBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        '
        '_isUseMaxBuildingDivercityCheckBox
        '
        Me._isUseMaxBuildingDivercityCheckBox.UseVisualStyleBackColor = True
        '
        '_percentLabel1
        '
        Me._percentLabel1.AutoSize = True
        Me._percentLabel1.Location = New System.Drawing.Point(250, 18)
        Me._percentLabel1.Name = "_percentLabel1"
        Me._percentLabel1.Size = New System.Drawing.Size(18, 15)
        Me._percentLabel1.TabIndex = 4
        Me._percentLabel1.Tag = "D0005F0056"
        Me._percentLabel1.Text = "%"
        '
        '_equivalentRatioUpDown
        '
        Me._equivalentRatioUpDown.DecimalPlaces = 1
        Me._equivalentRatioUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._equivalentRatioUpDown.Location = New System.Drawing.Point(188, 45)
        Me._equivalentRatioUpDown.Name = "_equivalentRatioUpDown"
        Me._equivalentRatioUpDown.Size = New System.Drawing.Size(60, 21)
        Me._equivalentRatioUpDown.TabIndex = 5
        Me._equivalentRatioUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._equivalentRatioUpDown.Value = New Decimal(New Integer() {12, 0, 0, 65536})
        '
        '_builDiversityUpDown
        '
        Me._builDiversityUpDown.Location = New System.Drawing.Point(188, 16)
        Me._builDiversityUpDown.Maximum = New Decimal(New Integer() {35, 0, 0, 0})
        Me._builDiversityUpDown.Name = "_builDiversityUpDown"
        Me._builDiversityUpDown.Size = New System.Drawing.Size(60, 21)
        Me._builDiversityUpDown.TabIndex = 2
        Me._builDiversityUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._builDiversityUpDown.Value = New Decimal(New Integer() {35, 0, 0, 0})
        Me._builDiversityUpDown.Visible = False
        '
        '_pmvLabel
        '
        Me._pmvLabel.AutoSize = True
        Me._pmvLabel.Location = New System.Drawing.Point(41, 77)
        Me._pmvLabel.Name = "_pmvLabel"
        Me._pmvLabel.Size = New System.Drawing.Size(70, 15)
        Me._pmvLabel.TabIndex = 6
        Me._pmvLabel.Tag = "D0005F0058"
        Me._pmvLabel.Text = "PMV Series"
        '
        'Label32
        '
        Label32.AutoSize = True
        Label32.Location = New System.Drawing.Point(41, 47)
        Label32.Name = "Label32"
        Label32.Size = New System.Drawing.Size(137, 15)
        Label32.TabIndex = 4
        Label32.Tag = "D0005F0057"
        Label32.Text = "Equivalent Length Ratio"
        '
        '_buillDiverstyLabel
        '
        Me._buillDiverstyLabel.AutoSize = True
        Me._buillDiverstyLabel.Location = New System.Drawing.Point(41, 12)
        Me._buillDiverstyLabel.Name = "_buillDiverstyLabel"
        Me._buillDiverstyLabel.Size = New System.Drawing.Size(107, 30)
        Me._buillDiverstyLabel.TabIndex = 0
        Me._buillDiverstyLabel.Tag = "D0005F0055"
        Me._buillDiverstyLabel.Text = "Maximum" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "  Bu" &
            "ilding Diversity"
        '
        '_layoutGroupBox
        '
        Me._layoutGroupBox.Controls.Add(Me._separateDrawing)
        Me._layoutGroupBox.Controls.Add(Me._singleDrawing)
        Me._layoutGroupBox.Location = New System.Drawing.Point(12, 341)
        Me._layoutGroupBox.Name = "_layoutGroupBox"
        Me._layoutGroupBox.Size = New System.Drawing.Size(432, 35)
        Me._layoutGroupBox.TabIndex = 4
        Me._layoutGroupBox.TabStop = False
        Me._layoutGroupBox.Tag = ""
        '
        '_separateDrawing
        '
        Me._separateDrawing.AutoSize = True
        Me._separateDrawing.Location = New System.Drawing.Point(190, 11)
        Me._separateDrawing.Name = "_separateDrawing"
        Me._separateDrawing.Size = New System.Drawing.Size(230, 19)
        Me._separateDrawing.TabIndex = 1
        Me._separateDrawing.Tag = "D0005F0163"
        Me._separateDrawing.Text = "Separate Drawing for individual floors"
        Me._separateDrawing.UseVisualStyleBackColor = True
        '
        '_singleDrawing
        '
        Me._singleDrawing.AutoSize = True
        Me._singleDrawing.Checked = True
        Me._singleDrawing.Location = New System.Drawing.Point(8, 11)
        Me._singleDrawing.Name = "_singleDrawing"
        Me._singleDrawing.Size = New System.Drawing.Size(176, 19)
        Me._singleDrawing.TabIndex = 0
        Me._singleDrawing.TabStop = True
        Me._singleDrawing.Tag = "D0005F0162"
        Me._singleDrawing.Text = "Single Drawing for all floors"
        Me._singleDrawing.UseVisualStyleBackColor = True
        '
        '_r32AccGroup
        '
        Me._r32AccGroup.Controls.Add(Me._legEN378Check)
        Me._r32AccGroup.Controls.Add(Me._legEN378ToxCheck)
        Me._r32AccGroup.Controls.Add(Me._legICECheck)
        Me._r32AccGroup.Controls.Add(Me._legCompLabel)
        Me._r32AccGroup.Controls.Add(Me.Label31)
        Me._r32AccGroup.Controls.Add(Me._batteryKitCheck)
        Me._r32AccGroup.Controls.Add(Me._leakDetectorCheck)
        Me._r32AccGroup.Location = New System.Drawing.Point(12, 370)
        Me._r32AccGroup.Name = "_r32AccGroup"
        Me._r32AccGroup.Size = New System.Drawing.Size(432, 84)
        Me._r32AccGroup.TabIndex = 6
        Me._r32AccGroup.TabStop = False
        Me._r32AccGroup.Visible = False
        '
        '_legEN378Check
        '
        Me._legEN378Check.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me._legEN378Check.Location = New System.Drawing.Point(3, 36)
        Me._legEN378Check.Name = "_legEN378Check"
        Me._legEN378Check.Size = New System.Drawing.Size(200, 19)
        Me._legEN378Check.TabIndex = 7
        Me._legEN378Check.Tag = "D0005F0227"
        Me._legEN378Check.Text = "EN378 flammability"
        Me._legEN378Check.UseVisualStyleBackColor = True
        '
        '_legEN378ToxCheck
        '
        Me._legEN378ToxCheck.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me._legEN378ToxCheck.Location = New System.Drawing.Point(3, 60)
        Me._legEN378ToxCheck.Name = "_legEN378ToxCheck"
        Me._legEN378ToxCheck.Size = New System.Drawing.Size(200, 19)
        Me._legEN378ToxCheck.TabIndex = 8
        Me._legEN378ToxCheck.Tag = "D0005F0222"
        Me._legEN378ToxCheck.Text = "EN378 Access Category A"
        Me._legEN378ToxCheck.UseVisualStyleBackColor = True
        '
        '_legICECheck
        '
        Me._legICECheck.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me._legICECheck.Checked = True
        Me._legICECheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me._legICECheck.Enabled = False
        Me._legICECheck.Location = New System.Drawing.Point(264, 36)
        Me._legICECheck.Name = "_legICECheck"
        Me._legICECheck.Size = New System.Drawing.Size(110, 19)
        Me._legICECheck.TabIndex = 6
        Me._legICECheck.Tag = "D0005F0221"
        Me._legICECheck.Text = "ICE60335-2-40"
        Me._legICECheck.UseVisualStyleBackColor = True
        '
        '_legCompLabel
        '
        Me._legCompLabel.Location = New System.Drawing.Point(3, 38)
        Me._legCompLabel.Name = "_legCompLabel"
        Me._legCompLabel.Size = New System.Drawing.Size(160, 15)
        Me._legCompLabel.TabIndex = 3
        Me._legCompLabel.Tag = "D0005F0220"
        Me._legCompLabel.Text = "Legistration Compliance :"
        Me._legCompLabel.Visible = False
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(3, 13)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(88, 15)
        Me.Label31.TabIndex = 2
        Me.Label31.Tag = "D0005F0218"
        Me.Label31.Text = "Auto Safe. Dev."
        '
        '_batteryKitCheck
        '
        Me._batteryKitCheck.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me._batteryKitCheck.Location = New System.Drawing.Point(264, 12)
        Me._batteryKitCheck.Name = "_batteryKitCheck"
        Me._batteryKitCheck.Size = New System.Drawing.Size(110, 19)
        Me._batteryKitCheck.TabIndex = 1
        Me._batteryKitCheck.Tag = "D0001F1413"
        Me._batteryKitCheck.Text = "Batt. Kit"
        Me._batteryKitCheck.UseVisualStyleBackColor = True
        '
        '_leakDetectorCheck
        '
        Me._leakDetectorCheck.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me._leakDetectorCheck.Location = New System.Drawing.Point(91, 12)
        Me._leakDetectorCheck.Name = "_leakDetectorCheck"
        Me._leakDetectorCheck.Size = New System.Drawing.Size(112, 19)
        Me._leakDetectorCheck.TabIndex = 0
        Me._leakDetectorCheck.Tag = "D0001F1385"
        Me._leakDetectorCheck.Text = "Leak Detector"
        Me._leakDetectorCheck.UseVisualStyleBackColor = True
        '
        '_projectDetalGroupBox
        '
        Me._projectDetalGroupBox.Controls.Add(Me.Panel10)
        Me._projectDetalGroupBox.Controls.Add(Me._freqGroupBox)
        Me._projectDetalGroupBox.Controls.Add(Me._projectOptionGroupBox)
        Me._projectDetalGroupBox.Controls.Add(Me._browseButton)
        Me._projectDetalGroupBox.Controls.Add(Me._regionComboBox)
        Me._projectDetalGroupBox.Controls.Add(Me._saveLocationTextBox)
        Me._projectDetalGroupBox.Controls.Add(Me._firstRegionTextBox)
        Me._projectDetalGroupBox.Controls.Add(Me.Label2)
        Me._projectDetalGroupBox.Controls.Add(Me.Label7)
        Me._projectDetalGroupBox.Controls.Add(Me._projectTitleTextBox)
        Me._projectDetalGroupBox.Controls.Add(Me.projectData_Label)
        Me._projectDetalGroupBox.Location = New System.Drawing.Point(6, 6)
        Me._projectDetalGroupBox.Name = "_projectDetalGroupBox"
        Me._projectDetalGroupBox.Size = New System.Drawing.Size(452, 380)
        Me._projectDetalGroupBox.TabIndex = 0
        Me._projectDetalGroupBox.TabStop = False
        Me._projectDetalGroupBox.Tag = "D0005F0041"
        Me._projectDetalGroupBox.Text = "Project Details"
        Me._projectDetalGroupBox.Visible = False
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me._saveLocLabel)
        Me.Panel10.Location = New System.Drawing.Point(21, 345)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(412, 18)
        Me.Panel10.TabIndex = 10
        '
        '_saveLocLabel
        '
        Me._saveLocLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._saveLocLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._saveLocLabel.Location = New System.Drawing.Point(0, 0)
        Me._saveLocLabel.Name = "_saveLocLabel"
        Me._saveLocLabel.Size = New System.Drawing.Size(412, 18)
        Me._saveLocLabel.TabIndex = 11
        Me._saveLocLabel.Text = "Label50"
        '
        '_freqGroupBox
        '
        Me._freqGroupBox.Controls.Add(Me._60HzRadioBtn)
        Me._freqGroupBox.Controls.Add(Me._50HzRadioBtn)
        Me._freqGroupBox.Location = New System.Drawing.Point(314, 69)
        Me._freqGroupBox.Name = "_freqGroupBox"
        Me._freqGroupBox.Size = New System.Drawing.Size(130, 42)
        Me._freqGroupBox.TabIndex = 3
        Me._freqGroupBox.TabStop = False
        Me._freqGroupBox.Tag = "D0045F0013"
        Me._freqGroupBox.Text = "Frequency"
        '
        '_60HzRadioBtn
        '
        Me._60HzRadioBtn.AutoSize = True
        Me._60HzRadioBtn.Location = New System.Drawing.Point(70, 15)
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
        Me._50HzRadioBtn.Checked = True
        Me._50HzRadioBtn.Location = New System.Drawing.Point(8, 15)
        Me._50HzRadioBtn.Name = "_50HzRadioBtn"
        Me._50HzRadioBtn.Size = New System.Drawing.Size(53, 19)
        Me._50HzRadioBtn.TabIndex = 0
        Me._50HzRadioBtn.TabStop = True
        Me._50HzRadioBtn.Text = "50Hz"
        Me._50HzRadioBtn.UseVisualStyleBackColor = True
        '
        '_projectOptionGroupBox
        '
        Me._projectOptionGroupBox.Controls.Add(Me._refierenceTextBox)
        Me._projectOptionGroupBox.Controls.Add(Me.Label33)
        Me._projectOptionGroupBox.Controls.Add(Me._revisonTextBox)
        Me._projectOptionGroupBox.Controls.Add(Me.Label6)
        Me._projectOptionGroupBox.Controls.Add(Me._preparedTextBox)
        Me._projectOptionGroupBox.Controls.Add(Me.Label5)
        Me._projectOptionGroupBox.Controls.Add(Me._refierenceNoTextBox)
        Me._projectOptionGroupBox.Controls.Add(Me.Label4)
        Me._projectOptionGroupBox.Location = New System.Drawing.Point(12, 120)
        Me._projectOptionGroupBox.Name = "_projectOptionGroupBox"
        Me._projectOptionGroupBox.Size = New System.Drawing.Size(432, 194)
        Me._projectOptionGroupBox.TabIndex = 4
        Me._projectOptionGroupBox.TabStop = False
        '
        '_refierenceTextBox
        '
        Me._refierenceTextBox.Location = New System.Drawing.Point(9, 75)
        Me._refierenceTextBox.MaxLength = 255
        Me._refierenceTextBox.Name = "_refierenceTextBox"
        Me._refierenceTextBox.Size = New System.Drawing.Size(412, 21)
        Me._refierenceTextBox.TabIndex = 3
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(7, 57)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(88, 15)
        Me.Label33.TabIndex = 2
        Me.Label33.Tag = "D0081F0001"
        Me.Label33.Text = "Reference Text"
        '
        '_revisonTextBox
        '
        Me._revisonTextBox.Location = New System.Drawing.Point(9, 156)
        Me._revisonTextBox.MaxLength = 255
        Me._revisonTextBox.Name = "_revisonTextBox"
        Me._revisonTextBox.Size = New System.Drawing.Size(412, 21)
        Me._revisonTextBox.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 138)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(55, 15)
        Me.Label6.TabIndex = 6
        Me.Label6.Tag = "D0005F0047"
        Me.Label6.Text = "Revision"
        '
        '_preparedTextBox
        '
        Me._preparedTextBox.Location = New System.Drawing.Point(9, 114)
        Me._preparedTextBox.MaxLength = 255
        Me._preparedTextBox.Name = "_preparedTextBox"
        Me._preparedTextBox.Size = New System.Drawing.Size(412, 21)
        Me._preparedTextBox.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 15)
        Me.Label5.TabIndex = 4
        Me.Label5.Tag = "D0005F0046"
        Me.Label5.Text = "Prepared By"
        '
        '_refierenceNoTextBox
        '
        Me._refierenceNoTextBox.Location = New System.Drawing.Point(9, 33)
        Me._refierenceNoTextBox.MaxLength = 255
        Me._refierenceNoTextBox.Name = "_refierenceNoTextBox"
        Me._refierenceNoTextBox.Size = New System.Drawing.Size(415, 21)
        Me._refierenceNoTextBox.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 15)
        Me.Label4.TabIndex = 0
        Me.Label4.Tag = "D0081F0000"
        Me.Label4.Text = "Reference No"
        '
        '_browseButton
        '
        Me._browseButton.Location = New System.Drawing.Point(358, 345)
        Me._browseButton.Name = "_browseButton"
        Me._browseButton.Size = New System.Drawing.Size(75, 23)
        Me._browseButton.TabIndex = 6
        Me._browseButton.Tag = "D0005F0049"
        Me._browseButton.Text = "Browse..."
        Me._browseButton.UseVisualStyleBackColor = True
        Me._browseButton.Visible = False
        '
        '_regionComboBox
        '
        Me._regionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._regionComboBox.FormattingEnabled = True
        Me._regionComboBox.Location = New System.Drawing.Point(118, 83)
        Me._regionComboBox.Name = "_regionComboBox"
        Me._regionComboBox.Size = New System.Drawing.Size(190, 23)
        Me._regionComboBox.TabIndex = 2
        '
        '_saveLocationTextBox
        '
        Me._saveLocationTextBox.Enabled = False
        Me._saveLocationTextBox.Location = New System.Drawing.Point(22, 347)
        Me._saveLocationTextBox.MaxLength = 128
        Me._saveLocationTextBox.Name = "_saveLocationTextBox"
        Me._saveLocationTextBox.Size = New System.Drawing.Size(331, 21)
        Me._saveLocationTextBox.TabIndex = 5
        Me._saveLocationTextBox.Visible = False
        '
        '_firstRegionTextBox
        '
        Me._firstRegionTextBox.Location = New System.Drawing.Point(12, 84)
        Me._firstRegionTextBox.Name = "_firstRegionTextBox"
        Me._firstRegionTextBox.ReadOnly = True
        Me._firstRegionTextBox.Size = New System.Drawing.Size(100, 21)
        Me._firstRegionTextBox.TabIndex = 3
        Me._firstRegionTextBox.TabStop = False
        Me._firstRegionTextBox.Text = "Europe"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Tag = "D0005F0043"
        Me.Label2.Text = "Region"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(18, 327)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(125, 15)
        Me.Label7.TabIndex = 7
        Me.Label7.Tag = "D0005F0048"
        Me.Label7.Text = "Project Save Location"
        '
        '_projectTitleTextBox
        '
        Me._projectTitleTextBox.Location = New System.Drawing.Point(12, 36)
        Me._projectTitleTextBox.MaxLength = 96
        Me._projectTitleTextBox.Name = "_projectTitleTextBox"
        Me._projectTitleTextBox.Size = New System.Drawing.Size(432, 21)
        Me._projectTitleTextBox.TabIndex = 1
        '
        'projectData_Label
        '
        Me.projectData_Label.AutoSize = True
        Me.projectData_Label.Location = New System.Drawing.Point(10, 18)
        Me.projectData_Label.Name = "projectData_Label"
        Me.projectData_Label.Size = New System.Drawing.Size(30, 15)
        Me.projectData_Label.TabIndex = 0
        Me.projectData_Label.Tag = "D0005F0042"
        Me.projectData_Label.Text = "Title"
        '
        '_clientTabPage
        '
        Me._clientTabPage.Controls.Add(Me.siteGroupBox)
        Me._clientTabPage.Controls.Add(Me._clientGroupBox)
        Me._clientTabPage.Location = New System.Drawing.Point(4, 24)
        Me._clientTabPage.Name = "_clientTabPage"
        Me._clientTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._clientTabPage.Size = New System.Drawing.Size(924, 468)
        Me._clientTabPage.TabIndex = 1
        Me._clientTabPage.Tag = "D0005F0036"
        Me._clientTabPage.Text = "Client"
        Me._clientTabPage.UseVisualStyleBackColor = True
        '
        'siteGroupBox
        '
        Me.siteGroupBox.Controls.Add(Me._siteNameTextBox)
        Me.siteGroupBox.Controls.Add(Me._siteAddress1TextBox)
        Me.siteGroupBox.Controls.Add(Me._siteAddress2TextBox)
        Me.siteGroupBox.Controls.Add(Me._siteAddress3TextBox)
        Me.siteGroupBox.Controls.Add(Me._siteTownCityTextBox)
        Me.siteGroupBox.Controls.Add(Me._siteCountyTextBox)
        Me.siteGroupBox.Controls.Add(Me._sitePostcodeTextBox)
        Me.siteGroupBox.Controls.Add(Me._siteSelectButton)
        Me.siteGroupBox.Controls.Add(Me.Label44)
        Me.siteGroupBox.Controls.Add(Me.Label45)
        Me.siteGroupBox.Controls.Add(Me.Label46)
        Me.siteGroupBox.Controls.Add(Me.Label47)
        Me.siteGroupBox.Controls.Add(Me.Label48)
        Me.siteGroupBox.Controls.Add(Me.Label49)
        Me.siteGroupBox.Controls.Add(Me._siteEmailTextBox)
        Me.siteGroupBox.Controls.Add(Me.Label34)
        Me.siteGroupBox.Controls.Add(Me.Label15)
        Me.siteGroupBox.Controls.Add(Me._siteTelNoTextBox)
        Me.siteGroupBox.Controls.Add(Me._siteContactTextBox)
        Me.siteGroupBox.Controls.Add(Me.Label16)
        Me.siteGroupBox.Controls.Add(Me.Label14)
        Me.siteGroupBox.Controls.Add(Me.Label13)
        Me.siteGroupBox.Location = New System.Drawing.Point(464, 9)
        Me.siteGroupBox.Name = "siteGroupBox"
        Me.siteGroupBox.Size = New System.Drawing.Size(452, 377)
        Me.siteGroupBox.TabIndex = 1
        Me.siteGroupBox.TabStop = False
        Me.siteGroupBox.Tag = "D0081F0006"
        Me.siteGroupBox.Text = "Site"
        '
        '_siteNameTextBox
        '
        Me._siteNameTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._siteNameTextBox.Location = New System.Drawing.Point(64, 25)
        Me._siteNameTextBox.MaxLength = 255
        Me._siteNameTextBox.Name = "_siteNameTextBox"
        Me._siteNameTextBox.Size = New System.Drawing.Size(300, 21)
        Me._siteNameTextBox.TabIndex = 1
        '
        '_siteAddress1TextBox
        '
        Me._siteAddress1TextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._siteAddress1TextBox.Location = New System.Drawing.Point(64, 78)
        Me._siteAddress1TextBox.MaxLength = 255
        Me._siteAddress1TextBox.Name = "_siteAddress1TextBox"
        Me._siteAddress1TextBox.Size = New System.Drawing.Size(378, 21)
        Me._siteAddress1TextBox.TabIndex = 3
        '
        '_siteAddress2TextBox
        '
        Me._siteAddress2TextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._siteAddress2TextBox.Location = New System.Drawing.Point(64, 107)
        Me._siteAddress2TextBox.MaxLength = 255
        Me._siteAddress2TextBox.Name = "_siteAddress2TextBox"
        Me._siteAddress2TextBox.Size = New System.Drawing.Size(378, 21)
        Me._siteAddress2TextBox.TabIndex = 4
        '
        '_siteAddress3TextBox
        '
        Me._siteAddress3TextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._siteAddress3TextBox.Location = New System.Drawing.Point(64, 136)
        Me._siteAddress3TextBox.MaxLength = 255
        Me._siteAddress3TextBox.Name = "_siteAddress3TextBox"
        Me._siteAddress3TextBox.Size = New System.Drawing.Size(378, 21)
        Me._siteAddress3TextBox.TabIndex = 5
        '
        '_siteTownCityTextBox
        '
        Me._siteTownCityTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._siteTownCityTextBox.Location = New System.Drawing.Point(64, 168)
        Me._siteTownCityTextBox.MaxLength = 255
        Me._siteTownCityTextBox.Name = "_siteTownCityTextBox"
        Me._siteTownCityTextBox.Size = New System.Drawing.Size(378, 21)
        Me._siteTownCityTextBox.TabIndex = 6
        '
        '_siteCountyTextBox
        '
        Me._siteCountyTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._siteCountyTextBox.Location = New System.Drawing.Point(64, 197)
        Me._siteCountyTextBox.MaxLength = 255
        Me._siteCountyTextBox.Name = "_siteCountyTextBox"
        Me._siteCountyTextBox.Size = New System.Drawing.Size(378, 21)
        Me._siteCountyTextBox.TabIndex = 7
        '
        '_sitePostcodeTextBox
        '
        Me._sitePostcodeTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._sitePostcodeTextBox.Location = New System.Drawing.Point(64, 226)
        Me._sitePostcodeTextBox.MaxLength = 255
        Me._sitePostcodeTextBox.Name = "_sitePostcodeTextBox"
        Me._sitePostcodeTextBox.Size = New System.Drawing.Size(180, 21)
        Me._sitePostcodeTextBox.TabIndex = 8
        '
        '_siteSelectButton
        '
        Me._siteSelectButton.Location = New System.Drawing.Point(372, 24)
        Me._siteSelectButton.Name = "_siteSelectButton"
        Me._siteSelectButton.Size = New System.Drawing.Size(70, 23)
        Me._siteSelectButton.TabIndex = 2
        Me._siteSelectButton.Tag = "D0005F0063"
        Me._siteSelectButton.Text = "Select..."
        Me._siteSelectButton.UseVisualStyleBackColor = True
        Me._siteSelectButton.Visible = False
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.Location = New System.Drawing.Point(6, 201)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(41, 14)
        Me.Label44.TabIndex = 24
        Me.Label44.Tag = "D0025F0011"
        Me.Label44.Text = "County"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.Location = New System.Drawing.Point(6, 172)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(55, 14)
        Me.Label45.TabIndex = 23
        Me.Label45.Tag = "D0025F0010"
        Me.Label45.Text = "Town/City"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label46.Location = New System.Drawing.Point(15, 140)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(36, 14)
        Me.Label46.TabIndex = 22
        Me.Label46.Tag = "D0081F0005"
        Me.Label46.Text = "Add 3"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label47.Location = New System.Drawing.Point(15, 111)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(36, 14)
        Me.Label47.TabIndex = 21
        Me.Label47.Tag = "D0081F0004"
        Me.Label47.Text = "Add 2"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.Location = New System.Drawing.Point(15, 82)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(36, 14)
        Me.Label48.TabIndex = 20
        Me.Label48.Tag = "D0081F0003"
        Me.Label48.Text = "Add 1"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.Location = New System.Drawing.Point(6, 229)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(56, 14)
        Me.Label49.TabIndex = 19
        Me.Label49.Tag = "D0025F0012"
        Me.Label49.Text = "Post Code"
        '
        '_siteEmailTextBox
        '
        Me._siteEmailTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._siteEmailTextBox.Location = New System.Drawing.Point(6, 337)
        Me._siteEmailTextBox.MaxLength = 255
        Me._siteEmailTextBox.Name = "_siteEmailTextBox"
        Me._siteEmailTextBox.Size = New System.Drawing.Size(432, 21)
        Me._siteEmailTextBox.TabIndex = 11
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(4, 321)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(43, 15)
        Me.Label34.TabIndex = 11
        Me.Label34.Tag = "D0005F0068"
        Me.Label34.Text = "E-mail"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(219, 278)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(111, 15)
        Me.Label15.TabIndex = 9
        Me.Label15.Tag = "D0005F0073"
        Me.Label15.Text = "Site Contact Tel No"
        '
        '_siteTelNoTextBox
        '
        Me._siteTelNoTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._siteTelNoTextBox.Location = New System.Drawing.Point(222, 294)
        Me._siteTelNoTextBox.MaxLength = 255
        Me._siteTelNoTextBox.Name = "_siteTelNoTextBox"
        Me._siteTelNoTextBox.Size = New System.Drawing.Size(217, 21)
        Me._siteTelNoTextBox.TabIndex = 10
        '
        '_siteContactTextBox
        '
        Me._siteContactTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._siteContactTextBox.Location = New System.Drawing.Point(7, 294)
        Me._siteContactTextBox.MaxLength = 255
        Me._siteContactTextBox.Name = "_siteContactTextBox"
        Me._siteContactTextBox.Size = New System.Drawing.Size(209, 21)
        Me._siteContactTextBox.TabIndex = 9
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(4, 278)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(73, 15)
        Me.Label16.TabIndex = 7
        Me.Label16.Tag = "D0005F0072"
        Me.Label16.Text = "Site Contact"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 62)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(60, 15)
        Me.Label14.TabIndex = 2
        Me.Label14.Tag = "D0005F0065"
        Me.Label14.Text = "Addresss"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 28)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(41, 15)
        Me.Label13.TabIndex = 0
        Me.Label13.Tag = "D0005F0014"
        Me.Label13.Text = "Name"
        '
        '_clientGroupBox
        '
        Me._clientGroupBox.Controls.Add(Me._clientPostcodeTextBox)
        Me._clientGroupBox.Controls.Add(Me._clientCountyTextBox)
        Me._clientGroupBox.Controls.Add(Me._clientTownCityTextBox)
        Me._clientGroupBox.Controls.Add(Me._clientAddress3TextBox)
        Me._clientGroupBox.Controls.Add(Me._clientAddress2TextBox)
        Me._clientGroupBox.Controls.Add(Me._clientAddress1TextBox)
        Me._clientGroupBox.Controls.Add(Me._clientNameTextBox)
        Me._clientGroupBox.Controls.Add(Me._clientSelectButton)
        Me._clientGroupBox.Controls.Add(Me.Label43)
        Me._clientGroupBox.Controls.Add(Me.Label8)
        Me._clientGroupBox.Controls.Add(Me.Label42)
        Me._clientGroupBox.Controls.Add(Me.Label41)
        Me._clientGroupBox.Controls.Add(Me.Label40)
        Me._clientGroupBox.Controls.Add(Me.Label39)
        Me._clientGroupBox.Controls.Add(Me.Label38)
        Me._clientGroupBox.Controls.Add(Me._clientEmailTextBox)
        Me._clientGroupBox.Controls.Add(Me.Label12)
        Me._clientGroupBox.Controls.Add(Me.Label11)
        Me._clientGroupBox.Controls.Add(Me._clientTelNoTextBox)
        Me._clientGroupBox.Controls.Add(Me._clientContactTextBox)
        Me._clientGroupBox.Controls.Add(Me.Label10)
        Me._clientGroupBox.Controls.Add(Me.Label9)
        Me._clientGroupBox.Location = New System.Drawing.Point(6, 9)
        Me._clientGroupBox.Name = "_clientGroupBox"
        Me._clientGroupBox.Size = New System.Drawing.Size(452, 377)
        Me._clientGroupBox.TabIndex = 0
        Me._clientGroupBox.TabStop = False
        Me._clientGroupBox.Tag = "D0026F0001"
        Me._clientGroupBox.Text = "Client"
        '
        '_clientPostcodeTextBox
        '
        Me._clientPostcodeTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._clientPostcodeTextBox.Location = New System.Drawing.Point(64, 226)
        Me._clientPostcodeTextBox.MaxLength = 255
        Me._clientPostcodeTextBox.Name = "_clientPostcodeTextBox"
        Me._clientPostcodeTextBox.Size = New System.Drawing.Size(180, 21)
        Me._clientPostcodeTextBox.TabIndex = 8
        '
        '_clientCountyTextBox
        '
        Me._clientCountyTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._clientCountyTextBox.Location = New System.Drawing.Point(64, 197)
        Me._clientCountyTextBox.MaxLength = 255
        Me._clientCountyTextBox.Name = "_clientCountyTextBox"
        Me._clientCountyTextBox.Size = New System.Drawing.Size(378, 21)
        Me._clientCountyTextBox.TabIndex = 7
        '
        '_clientTownCityTextBox
        '
        Me._clientTownCityTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._clientTownCityTextBox.Location = New System.Drawing.Point(64, 168)
        Me._clientTownCityTextBox.MaxLength = 255
        Me._clientTownCityTextBox.Name = "_clientTownCityTextBox"
        Me._clientTownCityTextBox.Size = New System.Drawing.Size(378, 21)
        Me._clientTownCityTextBox.TabIndex = 6
        '
        '_clientAddress3TextBox
        '
        Me._clientAddress3TextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._clientAddress3TextBox.Location = New System.Drawing.Point(64, 136)
        Me._clientAddress3TextBox.MaxLength = 255
        Me._clientAddress3TextBox.Name = "_clientAddress3TextBox"
        Me._clientAddress3TextBox.Size = New System.Drawing.Size(378, 21)
        Me._clientAddress3TextBox.TabIndex = 5
        '
        '_clientAddress2TextBox
        '
        Me._clientAddress2TextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._clientAddress2TextBox.Location = New System.Drawing.Point(64, 107)
        Me._clientAddress2TextBox.MaxLength = 255
        Me._clientAddress2TextBox.Name = "_clientAddress2TextBox"
        Me._clientAddress2TextBox.Size = New System.Drawing.Size(378, 21)
        Me._clientAddress2TextBox.TabIndex = 4
        '
        '_clientAddress1TextBox
        '
        Me._clientAddress1TextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._clientAddress1TextBox.Location = New System.Drawing.Point(64, 78)
        Me._clientAddress1TextBox.MaxLength = 255
        Me._clientAddress1TextBox.Name = "_clientAddress1TextBox"
        Me._clientAddress1TextBox.Size = New System.Drawing.Size(378, 21)
        Me._clientAddress1TextBox.TabIndex = 3
        '
        '_clientNameTextBox
        '
        Me._clientNameTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._clientNameTextBox.Location = New System.Drawing.Point(64, 25)
        Me._clientNameTextBox.MaxLength = 255
        Me._clientNameTextBox.Name = "_clientNameTextBox"
        Me._clientNameTextBox.Size = New System.Drawing.Size(300, 21)
        Me._clientNameTextBox.TabIndex = 1
        '
        '_clientSelectButton
        '
        Me._clientSelectButton.Location = New System.Drawing.Point(372, 24)
        Me._clientSelectButton.Name = "_clientSelectButton"
        Me._clientSelectButton.Size = New System.Drawing.Size(70, 23)
        Me._clientSelectButton.TabIndex = 2
        Me._clientSelectButton.Tag = "D0005F0063"
        Me._clientSelectButton.Text = "Select..."
        Me._clientSelectButton.UseVisualStyleBackColor = True
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.Location = New System.Drawing.Point(6, 201)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(41, 14)
        Me.Label43.TabIndex = 18
        Me.Label43.Tag = "D0025F0011"
        Me.Label43.Text = "County"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 28)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 15)
        Me.Label8.TabIndex = 0
        Me.Label8.Tag = "D0005F0014"
        Me.Label8.Text = "Name"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.Location = New System.Drawing.Point(6, 172)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(55, 14)
        Me.Label42.TabIndex = 17
        Me.Label42.Tag = "D0025F0010"
        Me.Label42.Text = "Town/City"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.Location = New System.Drawing.Point(15, 140)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(36, 14)
        Me.Label41.TabIndex = 16
        Me.Label41.Tag = "D0081F0005"
        Me.Label41.Text = "Add 3"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(15, 111)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(36, 14)
        Me.Label40.TabIndex = 15
        Me.Label40.Tag = "D0081F0004"
        Me.Label40.Text = "Add 2"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(15, 82)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(36, 14)
        Me.Label39.TabIndex = 14
        Me.Label39.Tag = "D0081F0003"
        Me.Label39.Text = "Add 1"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(6, 229)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(56, 14)
        Me.Label38.TabIndex = 13
        Me.Label38.Tag = "D0025F0012"
        Me.Label38.Text = "Post Code"
        '
        '_clientEmailTextBox
        '
        Me._clientEmailTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._clientEmailTextBox.Location = New System.Drawing.Point(10, 337)
        Me._clientEmailTextBox.MaxLength = 255
        Me._clientEmailTextBox.Name = "_clientEmailTextBox"
        Me._clientEmailTextBox.Size = New System.Drawing.Size(432, 21)
        Me._clientEmailTextBox.TabIndex = 11
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 321)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(43, 15)
        Me.Label12.TabIndex = 10
        Me.Label12.Tag = "D0005F0068"
        Me.Label12.Text = "E-mail"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(225, 279)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(71, 15)
        Me.Label11.TabIndex = 8
        Me.Label11.Tag = "D0005F0067"
        Me.Label11.Text = "Main Tel No"
        '
        '_clientTelNoTextBox
        '
        Me._clientTelNoTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._clientTelNoTextBox.Location = New System.Drawing.Point(227, 295)
        Me._clientTelNoTextBox.MaxLength = 255
        Me._clientTelNoTextBox.Name = "_clientTelNoTextBox"
        Me._clientTelNoTextBox.Size = New System.Drawing.Size(215, 21)
        Me._clientTelNoTextBox.TabIndex = 10
        '
        '_clientContactTextBox
        '
        Me._clientContactTextBox.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me._clientContactTextBox.Location = New System.Drawing.Point(10, 295)
        Me._clientContactTextBox.MaxLength = 255
        Me._clientContactTextBox.Name = "_clientContactTextBox"
        Me._clientContactTextBox.Size = New System.Drawing.Size(211, 21)
        Me._clientContactTextBox.TabIndex = 9
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 280)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(49, 15)
        Me.Label10.TabIndex = 6
        Me.Label10.Tag = "D0005F0066"
        Me.Label10.Text = "Contact"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 62)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 15)
        Me.Label9.TabIndex = 0
        Me.Label9.Tag = "D0005F0065"
        Me.Label9.Text = "Address"
        '
        '_advancedTabPage
        '
        Me._advancedTabPage.Controls.Add(Me.GroupBox1)
        Me._advancedTabPage.Controls.Add(Me._altitubeGroupBox)
        Me._advancedTabPage.Controls.Add(Me._fanSpeedGroupBox)
        Me._advancedTabPage.Location = New System.Drawing.Point(4, 24)
        Me._advancedTabPage.Name = "_advancedTabPage"
        Me._advancedTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._advancedTabPage.Size = New System.Drawing.Size(924, 468)
        Me._advancedTabPage.TabIndex = 2
        Me._advancedTabPage.Tag = "D0005F0037"
        Me._advancedTabPage.Text = "Advanced"
        Me._advancedTabPage.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me._lowButton)
        Me.GroupBox1.Controls.Add(Me._lowPlusButton)
        Me.GroupBox1.Controls.Add(Me._middleButton)
        Me.GroupBox1.Controls.Add(Me._highButton)
        Me.GroupBox1.Controls.Add(Me._middlePlusButton)
        Me.GroupBox1.Controls.Add(Me._projectDefaultLabel)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(452, 85)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "D0081F0007"
        Me.GroupBox1.Text = "Fan Speeds"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(203, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Tag = "D0081F0008"
        Me.Label1.Text = "Set Fan Speed of all Indoor Units to:"
        '
        '_lowButton
        '
        Me._lowButton.Location = New System.Drawing.Point(353, 36)
        Me._lowButton.Name = "_lowButton"
        Me._lowButton.Size = New System.Drawing.Size(80, 25)
        Me._lowButton.TabIndex = 5
        Me._lowButton.Tag = "D0005F0082"
        Me._lowButton.Text = "Low"
        Me._lowButton.UseVisualStyleBackColor = True
        '
        '_lowPlusButton
        '
        Me._lowPlusButton.Location = New System.Drawing.Point(268, 36)
        Me._lowPlusButton.Name = "_lowPlusButton"
        Me._lowPlusButton.Size = New System.Drawing.Size(80, 25)
        Me._lowPlusButton.TabIndex = 4
        Me._lowPlusButton.Tag = "D0005F0081"
        Me._lowPlusButton.Text = "Low+"
        Me._lowPlusButton.UseVisualStyleBackColor = True
        '
        '_middleButton
        '
        Me._middleButton.Location = New System.Drawing.Point(182, 36)
        Me._middleButton.Name = "_middleButton"
        Me._middleButton.Size = New System.Drawing.Size(80, 25)
        Me._middleButton.TabIndex = 3
        Me._middleButton.Tag = "D0005F0080"
        Me._middleButton.Text = "Middle"
        Me._middleButton.UseVisualStyleBackColor = True
        '
        '_highButton
        '
        Me._highButton.Location = New System.Drawing.Point(11, 36)
        Me._highButton.Name = "_highButton"
        Me._highButton.Size = New System.Drawing.Size(80, 25)
        Me._highButton.TabIndex = 1
        Me._highButton.Tag = "D0005F0078"
        Me._highButton.Text = "High"
        Me._highButton.UseVisualStyleBackColor = True
        '
        '_middlePlusButton
        '
        Me._middlePlusButton.Location = New System.Drawing.Point(96, 36)
        Me._middlePlusButton.Name = "_middlePlusButton"
        Me._middlePlusButton.Size = New System.Drawing.Size(80, 25)
        Me._middlePlusButton.TabIndex = 2
        Me._middlePlusButton.Tag = "D0005F0079"
        Me._middlePlusButton.Text = "Middle+"
        Me._middlePlusButton.UseVisualStyleBackColor = True
        '
        '_projectDefaultLabel
        '
        Me._projectDefaultLabel.BackColor = System.Drawing.Color.Black
        Me._projectDefaultLabel.Location = New System.Drawing.Point(11, 63)
        Me._projectDefaultLabel.Name = "_projectDefaultLabel"
        Me._projectDefaultLabel.Size = New System.Drawing.Size(80, 3)
        Me._projectDefaultLabel.TabIndex = 6
        Me._projectDefaultLabel.Tag = ""
        '
        '_altitubeGroupBox
        '
        Me._altitubeGroupBox.Controls.Add(Me._altitubeSensibleIuUpDown)
        Me._altitubeGroupBox.Controls.Add(Me._altitubeSensibleOuUpDown)
        Me._altitubeGroupBox.Controls.Add(Me._altitubeCoolingIuUpDown)
        Me._altitubeGroupBox.Controls.Add(Me._altitubeCoolingOuUpDown)
        Me._altitubeGroupBox.Controls.Add(Me.Label50)
        Me._altitubeGroupBox.Controls.Add(Me.Label51)
        Me._altitubeGroupBox.Controls.Add(Me.Label25)
        Me._altitubeGroupBox.Controls.Add(Me.Label26)
        Me._altitubeGroupBox.Controls.Add(Me.Label27)
        Me._altitubeGroupBox.Controls.Add(Me.Label28)
        Me._altitubeGroupBox.Location = New System.Drawing.Point(464, 6)
        Me._altitubeGroupBox.Name = "_altitubeGroupBox"
        Me._altitubeGroupBox.Size = New System.Drawing.Size(452, 85)
        Me._altitubeGroupBox.TabIndex = 3
        Me._altitubeGroupBox.TabStop = False
        Me._altitubeGroupBox.Tag = "D0081F0009"
        Me._altitubeGroupBox.Text = "Altitube Condition"
        '
        '_altitubeSensibleIuUpDown
        '
        Me._altitubeSensibleIuUpDown.DecimalPlaces = 3
        Me._altitubeSensibleIuUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me._altitubeSensibleIuUpDown.Location = New System.Drawing.Point(344, 38)
        Me._altitubeSensibleIuUpDown.Name = "_altitubeSensibleIuUpDown"
        Me._altitubeSensibleIuUpDown.Size = New System.Drawing.Size(60, 21)
        Me._altitubeSensibleIuUpDown.TabIndex = 7
        Me._altitubeSensibleIuUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._altitubeSensibleIuUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        '_altitubeSensibleOuUpDown
        '
        Me._altitubeSensibleOuUpDown.DecimalPlaces = 3
        Me._altitubeSensibleOuUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me._altitubeSensibleOuUpDown.Location = New System.Drawing.Point(139, 38)
        Me._altitubeSensibleOuUpDown.Name = "_altitubeSensibleOuUpDown"
        Me._altitubeSensibleOuUpDown.Size = New System.Drawing.Size(60, 21)
        Me._altitubeSensibleOuUpDown.TabIndex = 4
        Me._altitubeSensibleOuUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._altitubeSensibleOuUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        '_altitubeCoolingIuUpDown
        '
        Me._altitubeCoolingIuUpDown.DecimalPlaces = 3
        Me._altitubeCoolingIuUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me._altitubeCoolingIuUpDown.Location = New System.Drawing.Point(274, 38)
        Me._altitubeCoolingIuUpDown.Name = "_altitubeCoolingIuUpDown"
        Me._altitubeCoolingIuUpDown.Size = New System.Drawing.Size(60, 21)
        Me._altitubeCoolingIuUpDown.TabIndex = 6
        Me._altitubeCoolingIuUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._altitubeCoolingIuUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        '_altitubeCoolingOuUpDown
        '
        Me._altitubeCoolingOuUpDown.DecimalPlaces = 3
        Me._altitubeCoolingOuUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me._altitubeCoolingOuUpDown.Location = New System.Drawing.Point(69, 38)
        Me._altitubeCoolingOuUpDown.Name = "_altitubeCoolingOuUpDown"
        Me._altitubeCoolingOuUpDown.Size = New System.Drawing.Size(60, 21)
        Me._altitubeCoolingOuUpDown.TabIndex = 3
        Me._altitubeCoolingOuUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._altitubeCoolingOuUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(341, 20)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(50, 15)
        Me.Label50.TabIndex = 9
        Me.Label50.Tag = "D0005F0077"
        Me.Label50.Text = "Heating"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(271, 20)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(50, 15)
        Me.Label51.TabIndex = 8
        Me.Label51.Tag = "D0005F0075"
        Me.Label51.Text = "Cooling"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(136, 20)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(50, 15)
        Me.Label25.TabIndex = 1
        Me.Label25.Tag = "D0005F0077"
        Me.Label25.Text = "Heating"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(66, 20)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(50, 15)
        Me.Label26.TabIndex = 0
        Me.Label26.Tag = "D0005F0075"
        Me.Label26.Text = "Cooling"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.BackColor = System.Drawing.Color.Transparent
        Me.Label27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label27.Location = New System.Drawing.Point(226, 40)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(42, 15)
        Me.Label27.TabIndex = 5
        Me.Label27.Tag = "D0005F0089"
        Me.Label27.Text = "Indoor"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(12, 40)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(51, 15)
        Me.Label28.TabIndex = 2
        Me.Label28.Tag = "D0005F0088"
        Me.Label28.Text = "Outdoor"
        '
        '_fanSpeedGroupBox
        '
        Me._fanSpeedGroupBox.Controls.Add(Me._fanUpdateProjectButton)
        Me._fanSpeedGroupBox.Controls.Add(Me._fanResetDefaultButton)
        Me._fanSpeedGroupBox.Controls.Add(Me._heatLowUpDown)
        Me._fanSpeedGroupBox.Controls.Add(Me._sensibleLowUpDown)
        Me._fanSpeedGroupBox.Controls.Add(Me._coolingLowUpDown)
        Me._fanSpeedGroupBox.Controls.Add(Me.Label24)
        Me._fanSpeedGroupBox.Controls.Add(Me._heatLowPlusUpDown)
        Me._fanSpeedGroupBox.Controls.Add(Me._sensibleLowPlusUpDown)
        Me._fanSpeedGroupBox.Controls.Add(Me._coolingLowPlusUpDown)
        Me._fanSpeedGroupBox.Controls.Add(Me.Label22)
        Me._fanSpeedGroupBox.Controls.Add(Me._heatMidUpDown)
        Me._fanSpeedGroupBox.Controls.Add(Me._sensibleMidUpDown)
        Me._fanSpeedGroupBox.Controls.Add(Me._coolingMidUpDown)
        Me._fanSpeedGroupBox.Controls.Add(Me.Label23)
        Me._fanSpeedGroupBox.Controls.Add(Me._heatMidPlusUpDown)
        Me._fanSpeedGroupBox.Controls.Add(Me._sensibleMidPlusUpDown)
        Me._fanSpeedGroupBox.Controls.Add(Me._coolingMidPlusUpDown)
        Me._fanSpeedGroupBox.Controls.Add(Me.Label21)
        Me._fanSpeedGroupBox.Controls.Add(Me.Label20)
        Me._fanSpeedGroupBox.Controls.Add(Me.Label19)
        Me._fanSpeedGroupBox.Controls.Add(Me.Label18)
        Me._fanSpeedGroupBox.Controls.Add(Me._heatHighUpDown)
        Me._fanSpeedGroupBox.Controls.Add(Me._sensibleHighUpDown)
        Me._fanSpeedGroupBox.Controls.Add(Me._coolingHighUpDown)
        Me._fanSpeedGroupBox.Controls.Add(Me.Label17)
        Me._fanSpeedGroupBox.Location = New System.Drawing.Point(6, 96)
        Me._fanSpeedGroupBox.Name = "_fanSpeedGroupBox"
        Me._fanSpeedGroupBox.Size = New System.Drawing.Size(452, 271)
        Me._fanSpeedGroupBox.TabIndex = 2
        Me._fanSpeedGroupBox.TabStop = False
        Me._fanSpeedGroupBox.Tag = "D0005F0074"
        Me._fanSpeedGroupBox.Text = "Fan speed correction coefficients"
        '
        '_fanUpdateProjectButton
        '
        Me._fanUpdateProjectButton.Location = New System.Drawing.Point(96, 225)
        Me._fanUpdateProjectButton.Name = "_fanUpdateProjectButton"
        Me._fanUpdateProjectButton.Size = New System.Drawing.Size(216, 23)
        Me._fanUpdateProjectButton.TabIndex = 24
        Me._fanUpdateProjectButton.Tag = "D0005F0084"
        Me._fanUpdateProjectButton.Text = "Update Project"
        Me._fanUpdateProjectButton.UseVisualStyleBackColor = True
        '
        '_fanResetDefaultButton
        '
        Me._fanResetDefaultButton.Location = New System.Drawing.Point(96, 194)
        Me._fanResetDefaultButton.Name = "_fanResetDefaultButton"
        Me._fanResetDefaultButton.Size = New System.Drawing.Size(216, 23)
        Me._fanResetDefaultButton.TabIndex = 23
        Me._fanResetDefaultButton.Tag = "D0005F0083"
        Me._fanResetDefaultButton.Text = "Reset to defaults"
        Me._fanResetDefaultButton.UseVisualStyleBackColor = True
        '
        '_heatLowUpDown
        '
        Me._heatLowUpDown.DecimalPlaces = 1
        Me._heatLowUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._heatLowUpDown.Location = New System.Drawing.Point(252, 163)
        Me._heatLowUpDown.Name = "_heatLowUpDown"
        Me._heatLowUpDown.Size = New System.Drawing.Size(60, 21)
        Me._heatLowUpDown.TabIndex = 22
        Me._heatLowUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._heatLowUpDown.Value = New Decimal(New Integer() {6, 0, 0, 65536})
        '
        '_sensibleLowUpDown
        '
        Me._sensibleLowUpDown.DecimalPlaces = 1
        Me._sensibleLowUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._sensibleLowUpDown.Location = New System.Drawing.Point(174, 163)
        Me._sensibleLowUpDown.Name = "_sensibleLowUpDown"
        Me._sensibleLowUpDown.Size = New System.Drawing.Size(60, 21)
        Me._sensibleLowUpDown.TabIndex = 21
        Me._sensibleLowUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._sensibleLowUpDown.Value = New Decimal(New Integer() {6, 0, 0, 65536})
        '
        '_coolingLowUpDown
        '
        Me._coolingLowUpDown.DecimalPlaces = 1
        Me._coolingLowUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._coolingLowUpDown.Location = New System.Drawing.Point(96, 163)
        Me._coolingLowUpDown.Name = "_coolingLowUpDown"
        Me._coolingLowUpDown.Size = New System.Drawing.Size(60, 21)
        Me._coolingLowUpDown.TabIndex = 20
        Me._coolingLowUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._coolingLowUpDown.Value = New Decimal(New Integer() {6, 0, 0, 65536})
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(11, 165)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(30, 15)
        Me.Label24.TabIndex = 19
        Me.Label24.Tag = "D0005F0082"
        Me.Label24.Text = "Low"
        '
        '_heatLowPlusUpDown
        '
        Me._heatLowPlusUpDown.DecimalPlaces = 1
        Me._heatLowPlusUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._heatLowPlusUpDown.Location = New System.Drawing.Point(252, 132)
        Me._heatLowPlusUpDown.Name = "_heatLowPlusUpDown"
        Me._heatLowPlusUpDown.Size = New System.Drawing.Size(60, 21)
        Me._heatLowPlusUpDown.TabIndex = 18
        Me._heatLowPlusUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._heatLowPlusUpDown.Value = New Decimal(New Integer() {7, 0, 0, 65536})
        '
        '_sensibleLowPlusUpDown
        '
        Me._sensibleLowPlusUpDown.DecimalPlaces = 1
        Me._sensibleLowPlusUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._sensibleLowPlusUpDown.Location = New System.Drawing.Point(174, 132)
        Me._sensibleLowPlusUpDown.Name = "_sensibleLowPlusUpDown"
        Me._sensibleLowPlusUpDown.Size = New System.Drawing.Size(60, 21)
        Me._sensibleLowPlusUpDown.TabIndex = 17
        Me._sensibleLowPlusUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._sensibleLowPlusUpDown.Value = New Decimal(New Integer() {7, 0, 0, 65536})
        '
        '_coolingLowPlusUpDown
        '
        Me._coolingLowPlusUpDown.DecimalPlaces = 1
        Me._coolingLowPlusUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._coolingLowPlusUpDown.Location = New System.Drawing.Point(96, 132)
        Me._coolingLowPlusUpDown.Name = "_coolingLowPlusUpDown"
        Me._coolingLowPlusUpDown.Size = New System.Drawing.Size(60, 21)
        Me._coolingLowPlusUpDown.TabIndex = 16
        Me._coolingLowPlusUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._coolingLowPlusUpDown.Value = New Decimal(New Integer() {7, 0, 0, 65536})
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.BackColor = System.Drawing.Color.Transparent
        Me.Label22.ForeColor = System.Drawing.Color.Black
        Me.Label22.Location = New System.Drawing.Point(11, 134)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(37, 15)
        Me.Label22.TabIndex = 15
        Me.Label22.Tag = "D0005F0081"
        Me.Label22.Text = "Low+"
        '
        '_heatMidUpDown
        '
        Me._heatMidUpDown.DecimalPlaces = 1
        Me._heatMidUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._heatMidUpDown.Location = New System.Drawing.Point(252, 101)
        Me._heatMidUpDown.Name = "_heatMidUpDown"
        Me._heatMidUpDown.Size = New System.Drawing.Size(60, 21)
        Me._heatMidUpDown.TabIndex = 14
        Me._heatMidUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._heatMidUpDown.Value = New Decimal(New Integer() {8, 0, 0, 65536})
        '
        '_sensibleMidUpDown
        '
        Me._sensibleMidUpDown.DecimalPlaces = 1
        Me._sensibleMidUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._sensibleMidUpDown.Location = New System.Drawing.Point(174, 101)
        Me._sensibleMidUpDown.Name = "_sensibleMidUpDown"
        Me._sensibleMidUpDown.Size = New System.Drawing.Size(60, 21)
        Me._sensibleMidUpDown.TabIndex = 13
        Me._sensibleMidUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._sensibleMidUpDown.Value = New Decimal(New Integer() {8, 0, 0, 65536})
        '
        '_coolingMidUpDown
        '
        Me._coolingMidUpDown.DecimalPlaces = 1
        Me._coolingMidUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._coolingMidUpDown.Location = New System.Drawing.Point(96, 101)
        Me._coolingMidUpDown.Name = "_coolingMidUpDown"
        Me._coolingMidUpDown.Size = New System.Drawing.Size(60, 21)
        Me._coolingMidUpDown.TabIndex = 12
        Me._coolingMidUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._coolingMidUpDown.Value = New Decimal(New Integer() {8, 0, 0, 65536})
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(11, 103)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(43, 15)
        Me.Label23.TabIndex = 11
        Me.Label23.Tag = "D0005F0080"
        Me.Label23.Text = "Middle"
        '
        '_heatMidPlusUpDown
        '
        Me._heatMidPlusUpDown.DecimalPlaces = 1
        Me._heatMidPlusUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._heatMidPlusUpDown.Location = New System.Drawing.Point(252, 70)
        Me._heatMidPlusUpDown.Name = "_heatMidPlusUpDown"
        Me._heatMidPlusUpDown.Size = New System.Drawing.Size(60, 21)
        Me._heatMidPlusUpDown.TabIndex = 10
    End Sub

End Class
