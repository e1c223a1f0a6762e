Partial Public Class FileProperty
    Inherits DialogBaseBase

    '注意: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileProperty))
        Me._heatMidPlusUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._heatMidPlusUpDown.Value = New Decimal(New Integer() {9, 0, 0, 65536})
        Me._sensibleMidPlusUpDown.DecimalPlaces = 1
        Me._sensibleMidPlusUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._sensibleMidPlusUpDown.Location = New System.Drawing.Point(174, 70)
        Me._sensibleMidPlusUpDown.Name = "_sensibleMidPlusUpDown"
        Me._sensibleMidPlusUpDown.Size = New System.Drawing.Size(60, 21)
        Me._sensibleMidPlusUpDown.TabIndex = 9
        Me._sensibleMidPlusUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._sensibleMidPlusUpDown.Value = New Decimal(New Integer() {9, 0, 0, 65536})
        Me._coolingMidPlusUpDown.DecimalPlaces = 1
        Me._coolingMidPlusUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._coolingMidPlusUpDown.Location = New System.Drawing.Point(96, 70)
        Me._coolingMidPlusUpDown.Name = "_coolingMidPlusUpDown"
        Me._coolingMidPlusUpDown.Size = New System.Drawing.Size(60, 21)
        Me._coolingMidPlusUpDown.TabIndex = 8
        Me._coolingMidPlusUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._coolingMidPlusUpDown.Value = New Decimal(New Integer() {9, 0, 0, 65536})
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(250, 21)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(50, 15)
        Me.Label21.TabIndex = 2
        Me.Label21.Tag = "D0005F0077"
        Me.Label21.Text = "Heating"
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(172, 21)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(56, 15)
        Me.Label20.TabIndex = 1
        Me.Label20.Tag = "D0005F0076"
        Me.Label20.Text = "Sensible"
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(94, 21)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(50, 15)
        Me.Label19.TabIndex = 0
        Me.Label19.Tag = "D0005F0075"
        Me.Label19.Text = "Cooling"
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.ForeColor = System.Drawing.Color.Black
        Me.Label18.Location = New System.Drawing.Point(11, 72)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(50, 15)
        Me.Label18.TabIndex = 7
        Me.Label18.Tag = "D0005F0079"
        Me.Label18.Text = "Middle+"
        Me._heatHighUpDown.DecimalPlaces = 1
        Me._heatHighUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._heatHighUpDown.Location = New System.Drawing.Point(252, 39)
        Me._heatHighUpDown.Name = "_heatHighUpDown"
        Me._heatHighUpDown.Size = New System.Drawing.Size(60, 21)
        Me._heatHighUpDown.TabIndex = 6
        Me._heatHighUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._heatHighUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me._sensibleHighUpDown.DecimalPlaces = 1
        Me._sensibleHighUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._sensibleHighUpDown.Location = New System.Drawing.Point(174, 39)
        Me._sensibleHighUpDown.Name = "_sensibleHighUpDown"
        Me._sensibleHighUpDown.Size = New System.Drawing.Size(60, 21)
        Me._sensibleHighUpDown.TabIndex = 5
        Me._sensibleHighUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._sensibleHighUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me._coolingHighUpDown.DecimalPlaces = 1
        Me._coolingHighUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._coolingHighUpDown.Location = New System.Drawing.Point(96, 39)
        Me._coolingHighUpDown.Name = "_coolingHighUpDown"
        Me._coolingHighUpDown.Size = New System.Drawing.Size(60, 21)
        Me._coolingHighUpDown.TabIndex = 4
        Me._coolingHighUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._coolingHighUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(11, 41)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(33, 15)
        Me.Label17.TabIndex = 3
        Me.Label17.Tag = "D0005F0078"
        Me.Label17.Text = "High"
        '
        '_floorTabPage
        '
        Me._floorTabPage.Controls.Add(Me._copyFloorButton)
        Me._floorTabPage.Controls.Add(Me._floorsGrid)
        Me._floorTabPage.Controls.Add(Me._orderingGroupBox)
        Me._floorTabPage.Controls.Add(Me._removeFloorButton)
        Me._floorTabPage.Controls.Add(Me._newFloorButton)
        Me._floorTabPage.Location = New System.Drawing.Point(4, 24)
        Me._floorTabPage.Name = "_floorTabPage"
        Me._floorTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._floorTabPage.Size = New System.Drawing.Size(924, 468)
        Me._floorTabPage.TabIndex = 3
        Me._floorTabPage.Tag = "D0005F0038"
        Me._floorTabPage.Text = "Floors"
        Me._floorTabPage.UseVisualStyleBackColor = True
        '
        '_copyFloorButton
        '
        Me._copyFloorButton.Location = New System.Drawing.Point(640, 85)
        Me._copyFloorButton.Name = "_copyFloorButton"
        Me._copyFloorButton.Size = New System.Drawing.Size(93, 23)
        Me._copyFloorButton.TabIndex = 4
        Me._copyFloorButton.Tag = "D0005F0161"
        Me._copyFloorButton.Text = "Copy Floor"
        Me._copyFloorButton.UseVisualStyleBackColor = True
        '
        '_floorsGrid
        '
        Me._floorsGrid.ColumnInfo = resources.GetString("_floorsGrid.ColumnInfo")
        Me._floorsGrid.EditOptions = CType(63, C1.Win.C1FlexGrid.EditFlags)
        Me._floorsGrid.Location = New System.Drawing.Point(6, 6)
        Me._floorsGrid.Name = "_floorsGrid"
        Me._floorsGrid.Rows.Count = 4
        Me._floorsGrid.Rows.DefaultSize = 18
        Me._floorsGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me._floorsGrid.ShowButtons = CType(0, C1.Win.C1FlexGrid.ShowButtonsEnum)
        Me._floorsGrid.Size = New System.Drawing.Size(618, 382)
        Me._floorsGrid.StyleInfo = resources.GetString("_floorsGrid.StyleInfo")
        Me._floorsGrid.TabIndex = 1
        Me._floorsGrid.UseCompatibleTextRendering = True
        '
        '_orderingGroupBox
        '
        Me._orderingGroupBox.Controls.Add(Me._foorOrderDownButton)
        Me._orderingGroupBox.Controls.Add(Me._foorOrderUPButton)
        Me._orderingGroupBox.Controls.Add(Me._floorManualOderCheckBox)
        Me._orderingGroupBox.Location = New System.Drawing.Point(640, 114)
        Me._orderingGroupBox.Name = "_orderingGroupBox"
        Me._orderingGroupBox.Size = New System.Drawing.Size(111, 101)
        Me._orderingGroupBox.TabIndex = 5
        Me._orderingGroupBox.TabStop = False
        Me._orderingGroupBox.Tag = "D0005F0094"
        Me._orderingGroupBox.Text = "Odering"
        '
        '_foorOrderDownButton
        '
        Me._foorOrderDownButton.Location = New System.Drawing.Point(18, 69)
        Me._foorOrderDownButton.Name = "_foorOrderDownButton"
        Me._foorOrderDownButton.Size = New System.Drawing.Size(75, 23)
        Me._foorOrderDownButton.TabIndex = 8
        Me._foorOrderDownButton.Tag = "D0005F0097"
        Me._foorOrderDownButton.Text = "↓"
        Me._foorOrderDownButton.UseVisualStyleBackColor = True
        '
        '_foorOrderUPButton
        '
        Me._foorOrderUPButton.Location = New System.Drawing.Point(18, 40)
        Me._foorOrderUPButton.Name = "_foorOrderUPButton"
        Me._foorOrderUPButton.Size = New System.Drawing.Size(75, 23)
        Me._foorOrderUPButton.TabIndex = 7
        Me._foorOrderUPButton.Tag = "D0005F0096"
        Me._foorOrderUPButton.Text = "↑"
        Me._foorOrderUPButton.UseVisualStyleBackColor = True
        '
        '_floorManualOderCheckBox
        '
        Me._floorManualOderCheckBox.AutoSize = True
        Me._floorManualOderCheckBox.Location = New System.Drawing.Point(18, 18)
        Me._floorManualOderCheckBox.Name = "_floorManualOderCheckBox"
        Me._floorManualOderCheckBox.Size = New System.Drawing.Size(66, 19)
        Me._floorManualOderCheckBox.TabIndex = 6
        Me._floorManualOderCheckBox.Tag = "D0005F0095"
        Me._floorManualOderCheckBox.Text = "Manual"
        Me._floorManualOderCheckBox.UseVisualStyleBackColor = True
        '
        '_removeFloorButton
        '
        Me._removeFloorButton.Location = New System.Drawing.Point(640, 56)
        Me._removeFloorButton.Name = "_removeFloorButton"
        Me._removeFloorButton.Size = New System.Drawing.Size(93, 23)
        Me._removeFloorButton.TabIndex = 3
        Me._removeFloorButton.Tag = "D0005F0093"
        Me._removeFloorButton.Text = "Remove"
        Me._removeFloorButton.UseVisualStyleBackColor = True
        '
        '_newFloorButton
        '
        Me._newFloorButton.Location = New System.Drawing.Point(640, 27)
        Me._newFloorButton.Name = "_newFloorButton"
        Me._newFloorButton.Size = New System.Drawing.Size(93, 23)
        Me._newFloorButton.TabIndex = 2
        Me._newFloorButton.Tag = "D0005F0092"
        Me._newFloorButton.Text = "New Floor"
        Me._newFloorButton.UseVisualStyleBackColor = True
        '
        '_roomTabPage
        '
        Me._roomTabPage.Controls.Add(Me._foldTempCheckBox)
        Me._roomTabPage.Controls.Add(Me._roomImpExpGroupBox)
        Me._roomTabPage.Controls.Add(Me._showGraphButton)
        Me._roomTabPage.Controls.Add(Me._roomOrderGroupBox)
        Me._roomTabPage.Controls.Add(Me._detailPanel)
        Me._roomTabPage.Controls.Add(Me._intakeDBLabel)
        Me._roomTabPage.Controls.Add(Me._intakeWBLabel)
        Me._roomTabPage.Controls.Add(Me._indoorRHCoolTitleLabel)
        Me._roomTabPage.Controls.Add(Me._indoorWBCoolTitleLabel)
        Me._roomTabPage.Controls.Add(Me._indoorDBCoolTitleLabel)
        Me._roomTabPage.Controls.Add(Me._indoorRHCoolMinLabel)
        Me._roomTabPage.Controls.Add(Me._indoorWBCoolMinLabel)
        Me._roomTabPage.Controls.Add(Me._indoorDBCoolMinLabel)
        Me._roomTabPage.Controls.Add(Me._indoorRHCoolMaxLabel)
        Me._roomTabPage.Controls.Add(Me._indoorWBCoolMaxLabel)
        Me._roomTabPage.Controls.Add(Me._duplicateSelectedRoomsButton)
        Me._roomTabPage.Controls.Add(Me._allROTCheckBox)
        Me._roomTabPage.Controls.Add(Me._indoorDBHeatingLabel)
        Me._roomTabPage.Controls.Add(Me._roomsGrid)
        Me._roomTabPage.Controls.Add(Me._removeRoomButton)
        Me._roomTabPage.Controls.Add(Me._newRoomButton)
        Me._roomTabPage.Controls.Add(Me._indoorDBCoolMaxLabel)
        Me._roomTabPage.Location = New System.Drawing.Point(4, 24)
        Me._roomTabPage.Name = "_roomTabPage"
        Me._roomTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._roomTabPage.Size = New System.Drawing.Size(924, 468)
        Me._roomTabPage.TabIndex = 4
        Me._roomTabPage.Tag = "D0005F0039"
        Me._roomTabPage.Text = "Rooms"
        Me._roomTabPage.UseVisualStyleBackColor = True
        '
        '_foldTempCheckBox
        '
        Me._foldTempCheckBox.AutoSize = True
        Me._foldTempCheckBox.Location = New System.Drawing.Point(189, 309)
        Me._foldTempCheckBox.Name = "_foldTempCheckBox"
        Me._foldTempCheckBox.Size = New System.Drawing.Size(167, 19)
        Me._foldTempCheckBox.TabIndex = 39
        Me._foldTempCheckBox.Tag = "D0005F0219"
        Me._foldTempCheckBox.Text = "Fold Temperature column"
        Me._foldTempCheckBox.UseVisualStyleBackColor = True
        '
        '_roomImpExpGroupBox
        '
        Me._roomImpExpGroupBox.Controls.Add(Me._exportButton)
        Me._roomImpExpGroupBox.Controls.Add(Me._exportLabel)
        Me._roomImpExpGroupBox.Controls.Add(Me._importLabel)
        Me._roomImpExpGroupBox.Controls.Add(Me._importButton)
        Me._roomImpExpGroupBox.Location = New System.Drawing.Point(6, 344)
        Me._roomImpExpGroupBox.Name = "_roomImpExpGroupBox"
        Me._roomImpExpGroupBox.Size = New System.Drawing.Size(165, 75)
        Me._roomImpExpGroupBox.TabIndex = 36
        Me._roomImpExpGroupBox.TabStop = False
        Me._roomImpExpGroupBox.Tag = "D0005F0185"
        Me._roomImpExpGroupBox.Text = "GroupBox3"
        '
        '_showGraphButton
        '
        Me._showGraphButton.Image = CType(resources.GetObject("_showGraphButton.Image"), System.Drawing.Image)
        Me._showGraphButton.Location = New System.Drawing.Point(853, 376)
        Me._showGraphButton.Name = "_showGraphButton"
        Me._showGraphButton.Size = New System.Drawing.Size(64, 23)
        Me._showGraphButton.TabIndex = 35
        Me._showGraphButton.Tag = ""
        Me._showGraphButton.UseVisualStyleBackColor = True
        Me._showGraphButton.Visible = False
        '
        '_roomOrderGroupBox
        '
        Me._roomOrderGroupBox.Controls.Add(Me._roomManualOrderCheckBox)
        Me._roomOrderGroupBox.Controls.Add(Me._roomOrderDownButton)
        Me._roomOrderGroupBox.Controls.Add(Me._roomOrderUpButton)
        Me._roomOrderGroupBox.Location = New System.Drawing.Point(724, 309)
        Me._roomOrderGroupBox.Name = "_roomOrderGroupBox"
        Me._roomOrderGroupBox.Size = New System.Drawing.Size(111, 101)
        Me._roomOrderGroupBox.TabIndex = 5
        Me._roomOrderGroupBox.TabStop = False
        Me._roomOrderGroupBox.Tag = "D0005F0105"
        Me._roomOrderGroupBox.Text = "Odering"
        '
        '_roomManualOrderCheckBox
        '
        Me._roomManualOrderCheckBox.AutoSize = True
        Me._roomManualOrderCheckBox.Location = New System.Drawing.Point(18, 18)
        Me._roomManualOrderCheckBox.Name = "_roomManualOrderCheckBox"
        Me._roomManualOrderCheckBox.Size = New System.Drawing.Size(66, 19)
        Me._roomManualOrderCheckBox.TabIndex = 6
        Me._roomManualOrderCheckBox.Tag = "D0005F0106"
        Me._roomManualOrderCheckBox.Text = "Manual"
        Me._roomManualOrderCheckBox.UseVisualStyleBackColor = True
        '
        '_roomOrderDownButton
        '
        Me._roomOrderDownButton.Location = New System.Drawing.Point(18, 69)
        Me._roomOrderDownButton.Name = "_roomOrderDownButton"
        Me._roomOrderDownButton.Size = New System.Drawing.Size(75, 23)
        Me._roomOrderDownButton.TabIndex = 8
        Me._roomOrderDownButton.Tag = "D0005F0108"
        Me._roomOrderDownButton.Text = "↓"
        Me._roomOrderDownButton.UseVisualStyleBackColor = True
        '
        '_roomOrderUpButton
        '
        Me._roomOrderUpButton.Location = New System.Drawing.Point(18, 40)
        Me._roomOrderUpButton.Name = "_roomOrderUpButton"
        Me._roomOrderUpButton.Size = New System.Drawing.Size(75, 23)
        Me._roomOrderUpButton.TabIndex = 7
        Me._roomOrderUpButton.Tag = "D0005F0107"
        Me._roomOrderUpButton.Text = "↑"
        Me._roomOrderUpButton.UseVisualStyleBackColor = True
        '
        '_detailPanel
        '
        Me._detailPanel.BackColor = System.Drawing.SystemColors.Control
        Me._detailPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._detailPanel.Controls.Add(Me._roomDetailCloseButton)
        Me._detailPanel.Controls.Add(Me._ROTGroupBox)
        Me._detailPanel.Controls.Add(Me._roomNameLabel)
        Me._detailPanel.Controls.Add(Me._limitDensityGroupBox)
        Me._detailPanel.Controls.Add(Me.Label3)
        Me._detailPanel.Location = New System.Drawing.Point(140, 27)
        Me._detailPanel.Name = "_detailPanel"
        Me._detailPanel.Size = New System.Drawing.Size(516, 237)
        Me._detailPanel.TabIndex = 13
        Me._detailPanel.Visible = False
        '
        '_roomDetailCloseButton
        '
        Me._roomDetailCloseButton.Location = New System.Drawing.Point(436, 209)
        Me._roomDetailCloseButton.Name = "_roomDetailCloseButton"
        Me._roomDetailCloseButton.Size = New System.Drawing.Size(75, 23)
        Me._roomDetailCloseButton.TabIndex = 6
        Me._roomDetailCloseButton.Tag = "D0001F0020"
        Me._roomDetailCloseButton.Text = "Close"
        Me._roomDetailCloseButton.UseVisualStyleBackColor = True
        '
        '_ROTGroupBox
        '
        Me._ROTGroupBox.Controls.Add(Me._rotHeatingUpDown)
        Me._ROTGroupBox.Controls.Add(Me._rotSensibleUpDown)
        Me._ROTGroupBox.Controls.Add(Me._rotCoolUpDown)
        Me._ROTGroupBox.Controls.Add(Me._disableLevelingCheckBox)
        Me._ROTGroupBox.Controls.Add(Me.Label37)
        Me._ROTGroupBox.Controls.Add(Me.Label36)
        Me._ROTGroupBox.Controls.Add(Me.Label35)
        Me._ROTGroupBox.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ROTGroupBox.Location = New System.Drawing.Point(252, 25)
        Me._ROTGroupBox.Name = "_ROTGroupBox"
        Me._ROTGroupBox.Size = New System.Drawing.Size(248, 177)
        Me._ROTGroupBox.TabIndex = 5
        Me._ROTGroupBox.TabStop = False
        Me._ROTGroupBox.Tag = "D0081F0014"
        Me._ROTGroupBox.Text = "R.O.T. values must be entered in kW/m2"
        '
        '_rotHeatingUpDown
        '
        Me._rotHeatingUpDown.DecimalPlaces = 2
        Me._rotHeatingUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._rotHeatingUpDown.ForeColor = System.Drawing.Color.Red
        Me._rotHeatingUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me._rotHeatingUpDown.Location = New System.Drawing.Point(155, 82)
        Me._rotHeatingUpDown.Maximum = New Decimal(New Integer() {9999999, 0, 0, 196608})
        Me._rotHeatingUpDown.Name = "_rotHeatingUpDown"
        Me._rotHeatingUpDown.Size = New System.Drawing.Size(77, 21)
        Me._rotHeatingUpDown.TabIndex = 5
        Me._rotHeatingUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_rotSensibleUpDown
        '
        Me._rotSensibleUpDown.DecimalPlaces = 2
        Me._rotSensibleUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._rotSensibleUpDown.ForeColor = System.Drawing.Color.Blue
        Me._rotSensibleUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me._rotSensibleUpDown.Location = New System.Drawing.Point(155, 57)
        Me._rotSensibleUpDown.Maximum = New Decimal(New Integer() {9999999, 0, 0, 196608})
        Me._rotSensibleUpDown.Name = "_rotSensibleUpDown"
        Me._rotSensibleUpDown.Size = New System.Drawing.Size(77, 21)
        Me._rotSensibleUpDown.TabIndex = 4
        Me._rotSensibleUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_rotCoolUpDown
        '
        Me._rotCoolUpDown.DecimalPlaces = 2
        Me._rotCoolUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._rotCoolUpDown.ForeColor = System.Drawing.Color.Blue
        Me._rotCoolUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me._rotCoolUpDown.Location = New System.Drawing.Point(155, 32)
        Me._rotCoolUpDown.Maximum = New Decimal(New Integer() {9999999, 0, 0, 196608})
        Me._rotCoolUpDown.Name = "_rotCoolUpDown"
        Me._rotCoolUpDown.Size = New System.Drawing.Size(77, 21)
        Me._rotCoolUpDown.TabIndex = 3
        Me._rotCoolUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_disableLevelingCheckBox
        '
        Me._disableLevelingCheckBox.AutoSize = True
        Me._disableLevelingCheckBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._disableLevelingCheckBox.Location = New System.Drawing.Point(9, 115)
        Me._disableLevelingCheckBox.Name = "_disableLevelingCheckBox"
        Me._disableLevelingCheckBox.Size = New System.Drawing.Size(187, 34)
        Me._disableLevelingCheckBox.TabIndex = 6
        Me._disableLevelingCheckBox.Text = "Disable performance leveling" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " in Autosize"
        Me._disableLevelingCheckBox.UseVisualStyleBackColor = True
        Me._disableLevelingCheckBox.Visible = False
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(6, 84)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(123, 15)
        Me.Label37.TabIndex = 2
        Me.Label37.Tag = "D0081F0017"
        Me.Label37.Text = "Room R.O.T. Heating"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(6, 59)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(129, 15)
        Me.Label36.TabIndex = 1
        Me.Label36.Tag = "D0081F0016"
        Me.Label36.Text = "Room R.O.T. Sensible"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(6, 34)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(123, 15)
        Me.Label35.TabIndex = 0
        Me.Label35.Tag = "D0081F0015"
        Me.Label35.Text = "Room R.O.T. Cooling"
        '
        '_roomNameLabel
        '
        Me._roomNameLabel.AutoSize = True
        Me._roomNameLabel.Location = New System.Drawing.Point(69, 7)
        Me._roomNameLabel.Name = "_roomNameLabel"
        Me._roomNameLabel.Size = New System.Drawing.Size(68, 15)
        Me._roomNameLabel.TabIndex = 4
        Me._roomNameLabel.Text = "roomname"
        '
        '_limitDensityGroupBox
        '
        Me._limitDensityGroupBox.Controls.Add(Me.Panel8)
        Me._limitDensityGroupBox.Controls.Add(Me._excludeDensityCheckBox)
        Me._limitDensityGroupBox.Controls.Add(Me.Label29)
        Me._limitDensityGroupBox.Location = New System.Drawing.Point(16, 25)
        Me._limitDensityGroupBox.Name = "_limitDensityGroupBox"
        Me._limitDensityGroupBox.Size = New System.Drawing.Size(230, 199)
        Me._limitDensityGroupBox.TabIndex = 3
        Me._limitDensityGroupBox.TabStop = False
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me._excludeReasonTextBox)
        Me.Panel8.Location = New System.Drawing.Point(10, 51)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(208, 135)
        Me.Panel8.TabIndex = 3
        '
        '_excludeReasonTextBox
        '
        Me._excludeReasonTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._excludeReasonTextBox.Location = New System.Drawing.Point(0, 0)
        Me._excludeReasonTextBox.Multiline = True
        Me._excludeReasonTextBox.Name = "_excludeReasonTextBox"
        Me._excludeReasonTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me._excludeReasonTextBox.Size = New System.Drawing.Size(208, 135)
        Me._excludeReasonTextBox.TabIndex = 4
        '
        '_excludeDensityCheckBox
        '
        Me._excludeDensityCheckBox.AutoSize = True
        Me._excludeDensityCheckBox.Location = New System.Drawing.Point(6, 12)
        Me._excludeDensityCheckBox.Name = "_excludeDensityCheckBox"
        Me._excludeDensityCheckBox.Size = New System.Drawing.Size(171, 19)
        Me._excludeDensityCheckBox.TabIndex = 1
        Me._excludeDensityCheckBox.Tag = "D0081F0012"
        Me._excludeDensityCheckBox.Text = "Exclude from Limit Density"
        Me._excludeDensityCheckBox.UseVisualStyleBackColor = True
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(6, 34)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(206, 15)
        Me.Label29.TabIndex = 2
        Me.Label29.Tag = "D0081F0013"
        Me.Label29.Text = "Reason for Limit Density exclusion : "
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 15)
        Me.Label3.TabIndex = 0
        Me.Label3.Tag = "D0081F0011"
        Me.Label3.Text = "Room : "
        '
        '_intakeDBLabel
        '
        Me._intakeDBLabel.AutoSize = True
        Me._intakeDBLabel.ForeColor = System.Drawing.Color.Crimson
        Me._intakeDBLabel.Location = New System.Drawing.Point(415, 337)
        Me._intakeDBLabel.Name = "_intakeDBLabel"
        Me._intakeDBLabel.Size = New System.Drawing.Size(174, 15)
        Me._intakeDBLabel.TabIndex = 34
        Me._intakeDBLabel.Tag = ""
        Me._intakeDBLabel.Text = "Intake Air DB(Heating) : $1 - $2"
        Me._intakeDBLabel.Visible = False
        '
        '_intakeWBLabel
        '
        Me._intakeWBLabel.AutoSize = True
        Me._intakeWBLabel.ForeColor = System.Drawing.Color.DarkCyan
        Me._intakeWBLabel.Location = New System.Drawing.Point(186, 337)
        Me._intakeWBLabel.Name = "_intakeWBLabel"
        Me._intakeWBLabel.Size = New System.Drawing.Size(176, 15)
        Me._intakeWBLabel.TabIndex = 33
        Me._intakeWBLabel.Tag = ""
        Me._intakeWBLabel.Text = "Intake Air WB(Cooling) : $1 - $2"
        Me._intakeWBLabel.Visible = False
        '
        '_indoorRHCoolTitleLabel
        '
        Me._indoorRHCoolTitleLabel.AutoSize = True
        Me._indoorRHCoolTitleLabel.ForeColor = System.Drawing.Color.DarkCyan
        Me._indoorRHCoolTitleLabel.Location = New System.Drawing.Point(186, 379)
        Me._indoorRHCoolTitleLabel.Name = "_indoorRHCoolTitleLabel"
        Me._indoorRHCoolTitleLabel.Size = New System.Drawing.Size(123, 15)
        Me._indoorRHCoolTitleLabel.TabIndex = 29
        Me._indoorRHCoolTitleLabel.Tag = "D0005F0101"
        Me._indoorRHCoolTitleLabel.Text = "Indoor RH(Cooling) : "
        '
        '_indoorWBCoolTitleLabel
        '
        Me._indoorWBCoolTitleLabel.AutoSize = True
        Me._indoorWBCoolTitleLabel.ForeColor = System.Drawing.Color.DarkCyan
        Me._indoorWBCoolTitleLabel.Location = New System.Drawing.Point(186, 358)
        Me._indoorWBCoolTitleLabel.Name = "_indoorWBCoolTitleLabel"
        Me._indoorWBCoolTitleLabel.Size = New System.Drawing.Size(124, 15)
        Me._indoorWBCoolTitleLabel.TabIndex = 28
        Me._indoorWBCoolTitleLabel.Tag = "D0005F0100"
        Me._indoorWBCoolTitleLabel.Text = "Indoor WB(Cooling) : "
        '
        '_indoorDBCoolTitleLabel
        '
        Me._indoorDBCoolTitleLabel.AutoSize = True
        Me._indoorDBCoolTitleLabel.ForeColor = System.Drawing.Color.DarkCyan
        Me._indoorDBCoolTitleLabel.Location = New System.Drawing.Point(186, 337)
        Me._indoorDBCoolTitleLabel.Name = "_indoorDBCoolTitleLabel"
        Me._indoorDBCoolTitleLabel.Size = New System.Drawing.Size(122, 15)
        Me._indoorDBCoolTitleLabel.TabIndex = 27
        Me._indoorDBCoolTitleLabel.Tag = "D0005F0098"
        Me._indoorDBCoolTitleLabel.Text = "Indoor DB(Cooling) : "
        '
        '_indoorRHCoolMinLabel
        '
        Me._indoorRHCoolMinLabel.AutoSize = True
        Me._indoorRHCoolMinLabel.ForeColor = System.Drawing.Color.DarkCyan
        Me._indoorRHCoolMinLabel.Location = New System.Drawing.Point(307, 379)
        Me._indoorRHCoolMinLabel.Name = "_indoorRHCoolMinLabel"
        Me._indoorRHCoolMinLabel.Size = New System.Drawing.Size(32, 15)
        Me._indoorRHCoolMinLabel.TabIndex = 26
        Me._indoorRHCoolMinLabel.Tag = ""
        Me._indoorRHCoolMinLabel.Text = "20%"
        '
        '_indoorWBCoolMinLabel
        '
        Me._indoorWBCoolMinLabel.AutoSize = True
        Me._indoorWBCoolMinLabel.ForeColor = System.Drawing.Color.DarkCyan
        Me._indoorWBCoolMinLabel.Location = New System.Drawing.Point(307, 358)
        Me._indoorWBCoolMinLabel.Name = "_indoorWBCoolMinLabel"
        Me._indoorWBCoolMinLabel.Size = New System.Drawing.Size(33, 15)
        Me._indoorWBCoolMinLabel.TabIndex = 25
        Me._indoorWBCoolMinLabel.Tag = ""
        Me._indoorWBCoolMinLabel.Text = "15℃"
        '
        '_indoorDBCoolMinLabel
        '
        Me._indoorDBCoolMinLabel.AutoSize = True
        Me._indoorDBCoolMinLabel.ForeColor = System.Drawing.Color.DarkCyan
        Me._indoorDBCoolMinLabel.Location = New System.Drawing.Point(307, 337)
        Me._indoorDBCoolMinLabel.Name = "_indoorDBCoolMinLabel"
        Me._indoorDBCoolMinLabel.Size = New System.Drawing.Size(33, 15)
        Me._indoorDBCoolMinLabel.TabIndex = 24
        Me._indoorDBCoolMinLabel.Tag = ""
        Me._indoorDBCoolMinLabel.Text = "18℃"
        '
        '_indoorRHCoolMaxLabel
        '
        Me._indoorRHCoolMaxLabel.AutoSize = True
        Me._indoorRHCoolMaxLabel.ForeColor = System.Drawing.Color.DarkCyan
        Me._indoorRHCoolMaxLabel.Location = New System.Drawing.Point(357, 379)
        Me._indoorRHCoolMaxLabel.Name = "_indoorRHCoolMaxLabel"
        Me._indoorRHCoolMaxLabel.Size = New System.Drawing.Size(39, 15)
        Me._indoorRHCoolMaxLabel.TabIndex = 32
        Me._indoorRHCoolMaxLabel.Tag = ""
        Me._indoorRHCoolMaxLabel.Text = "- 80%"
        '
        '_indoorWBCoolMaxLabel
        '
        Me._indoorWBCoolMaxLabel.AutoSize = True
        Me._indoorWBCoolMaxLabel.ForeColor = System.Drawing.Color.DarkCyan
        Me._indoorWBCoolMaxLabel.Location = New System.Drawing.Point(357, 358)
        Me._indoorWBCoolMaxLabel.Name = "_indoorWBCoolMaxLabel"
        Me._indoorWBCoolMaxLabel.Size = New System.Drawing.Size(40, 15)
        Me._indoorWBCoolMaxLabel.TabIndex = 31
        Me._indoorWBCoolMaxLabel.Tag = ""
        Me._indoorWBCoolMaxLabel.Text = "- 24℃"
        '
        '_duplicateSelectedRoomsButton
        '
        Me._duplicateSelectedRoomsButton.Location = New System.Drawing.Point(6, 305)
        Me._duplicateSelectedRoomsButton.Name = "_duplicateSelectedRoomsButton"
        Me._duplicateSelectedRoomsButton.Size = New System.Drawing.Size(163, 25)
        Me._duplicateSelectedRoomsButton.TabIndex = 14
        Me._duplicateSelectedRoomsButton.Tag = "D0081F0030"
        Me._duplicateSelectedRoomsButton.Text = "Duplicate selected Rooms"
        Me._duplicateSelectedRoomsButton.UseVisualStyleBackColor = True
        '
        '_allROTCheckBox
        '
        Me._allROTCheckBox.AutoSize = True
        Me._allROTCheckBox.Location = New System.Drawing.Point(628, 309)
        Me._allROTCheckBox.Name = "_allROTCheckBox"
        Me._allROTCheckBox.Size = New System.Drawing.Size(90, 19)
        Me._allROTCheckBox.TabIndex = 4
        Me._allROTCheckBox.Tag = "D0005F0102"
        Me._allROTCheckBox.Text = "R.O.T for all"
        Me._allROTCheckBox.UseVisualStyleBackColor = True
        '
        '_indoorDBHeatingLabel
        '
        Me._indoorDBHeatingLabel.AutoSize = True
        Me._indoorDBHeatingLabel.ForeColor = System.Drawing.Color.Crimson
        Me._indoorDBHeatingLabel.Location = New System.Drawing.Point(415, 337)
        Me._indoorDBHeatingLabel.Name = "_indoorDBHeatingLabel"
        Me._indoorDBHeatingLabel.Size = New System.Drawing.Size(188, 15)
        Me._indoorDBHeatingLabel.TabIndex = 11
        Me._indoorDBHeatingLabel.Tag = "D0005F0099"
        Me._indoorDBHeatingLabel.Text = "Indoor DB(Heating) : 15°C - 28°C"
        '
        '_roomsGrid
        '
        Me._roomsGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me._roomsGrid.ColumnInfo = resources.GetString("_roomsGrid.ColumnInfo")
        Me._roomsGrid.Dock = System.Windows.Forms.DockStyle.Top
        Me._roomsGrid.EditOptions = CType(63, C1.Win.C1FlexGrid.EditFlags)
        Me._roomsGrid.Location = New System.Drawing.Point(3, 3)
        Me._roomsGrid.Name = "_roomsGrid"
        Me._roomsGrid.Rows.Count = 4
        Me._roomsGrid.Rows.DefaultSize = 18
        Me._roomsGrid.Rows.Fixed = 2
        Me._roomsGrid.ScrollOptions = CType(1, C1.Win.C1FlexGrid.ScrollFlags)
        Me._roomsGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me._roomsGrid.ShowSortPosition = CType(1, C1.Win.C1FlexGrid.ShowSortPositionEnum)
        Me._roomsGrid.Size = New System.Drawing.Size(918, 300)
        Me._roomsGrid.StyleInfo = resources.GetString("_roomsGrid.StyleInfo")
        Me._roomsGrid.TabIndex = 1
        Me._roomsGrid.UseCompatibleTextRendering = True
        '
        '_removeRoomButton
        '
        Me._removeRoomButton.Location = New System.Drawing.Point(853, 337)
        Me._removeRoomButton.Name = "_removeRoomButton"
        Me._removeRoomButton.Size = New System.Drawing.Size(64, 23)
        Me._removeRoomButton.TabIndex = 3
        Me._removeRoomButton.Tag = "D0005F0104"
        Me._removeRoomButton.Text = "Remove"
        Me._removeRoomButton.UseVisualStyleBackColor = True
        '
        '_newRoomButton
        '
        Me._newRoomButton.Location = New System.Drawing.Point(853, 308)
        Me._newRoomButton.Name = "_newRoomButton"
        Me._newRoomButton.Size = New System.Drawing.Size(64, 23)
        Me._newRoomButton.TabIndex = 2
        Me._newRoomButton.Tag = "D0081F0010"
        Me._newRoomButton.Text = "New Room"
        Me._newRoomButton.UseVisualStyleBackColor = True
        '
        '_indoorDBCoolMaxLabel
        '
        Me._indoorDBCoolMaxLabel.AutoSize = True
        Me._indoorDBCoolMaxLabel.ForeColor = System.Drawing.Color.DarkCyan
        Me._indoorDBCoolMaxLabel.Location = New System.Drawing.Point(357, 337)
        Me._indoorDBCoolMaxLabel.Name = "_indoorDBCoolMaxLabel"
        Me._indoorDBCoolMaxLabel.Size = New System.Drawing.Size(40, 15)
        Me._indoorDBCoolMaxLabel.TabIndex = 30
        Me._indoorDBCoolMaxLabel.Tag = ""
        Me._indoorDBCoolMaxLabel.Text = "- 32℃"
        '
        '_conditionTabPage
        '
        Me._conditionTabPage.Controls.Add(Me._tempCtrlGroupBox)
        Me._conditionTabPage.Controls.Add(Me._dxCorrectGroup)
        Me._conditionTabPage.Controls.Add(Me._temperatureGroupBox)
        Me._conditionTabPage.Location = New System.Drawing.Point(4, 24)
        Me._conditionTabPage.Name = "_conditionTabPage"
        Me._conditionTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._conditionTabPage.Size = New System.Drawing.Size(924, 468)
        Me._conditionTabPage.TabIndex = 5
        Me._conditionTabPage.Tag = "D0005F0040"
        Me._conditionTabPage.Text = "Design Condition"
        Me._conditionTabPage.UseVisualStyleBackColor = True
        '
        '_tempCtrlGroupBox
        '
        Me._tempCtrlGroupBox.Controls.Add(Me._tempCtrlCombo)
        Me._tempCtrlGroupBox.Location = New System.Drawing.Point(620, 72)
        Me._tempCtrlGroupBox.Name = "_tempCtrlGroupBox"
        Me._tempCtrlGroupBox.Size = New System.Drawing.Size(250, 50)
        Me._tempCtrlGroupBox.TabIndex = 3
        Me._tempCtrlGroupBox.TabStop = False
        Me._tempCtrlGroupBox.Text = "Temperature Control"
        '
        '_tempCtrlCombo
        '
        Me._tempCtrlCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._tempCtrlCombo.FormattingEnabled = True
        Me._tempCtrlCombo.Location = New System.Drawing.Point(35, 19)
        Me._tempCtrlCombo.Name = "_tempCtrlCombo"
        Me._tempCtrlCombo.Size = New System.Drawing.Size(100, 23)
        Me._tempCtrlCombo.TabIndex = 0
        '
        '_dxCorrectGroup
        '
        Me._dxCorrectGroup.Controls.Add(Me._dxCorrectHeatCheck)
        Me._dxCorrectGroup.Controls.Add(Me._dxCorrectCoolCheck)
        Me._dxCorrectGroup.Location = New System.Drawing.Point(620, 6)
        Me._dxCorrectGroup.Name = "_dxCorrectGroup"
        Me._dxCorrectGroup.Size = New System.Drawing.Size(250, 50)
        Me._dxCorrectGroup.TabIndex = 2
        Me._dxCorrectGroup.TabStop = False
        Me._dxCorrectGroup.Tag = "D0081F0055"
        Me._dxCorrectGroup.Text = "Capacity Correction"
        Me._dxCorrectGroup.Visible = False
        '
        '_dxCorrectHeatCheck
        '
        Me._dxCorrectHeatCheck.AutoSize = True
        Me._dxCorrectHeatCheck.Location = New System.Drawing.Point(140, 22)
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
        Me._dxCorrectCoolCheck.Location = New System.Drawing.Point(35, 22)
        Me._dxCorrectCoolCheck.Name = "_dxCorrectCoolCheck"
        Me._dxCorrectCoolCheck.Size = New System.Drawing.Size(69, 19)
        Me._dxCorrectCoolCheck.TabIndex = 0
        Me._dxCorrectCoolCheck.Tag = "D0024F0007"
        Me._dxCorrectCoolCheck.Text = "Cooling"
        Me._dxCorrectCoolCheck.UseVisualStyleBackColor = True
        '
        '_temperatureGroupBox
        '
        Me._temperatureGroupBox.Controls.Add(Me._ahuGroupBox)
        Me._temperatureGroupBox.Controls.Add(Me._freshAirBox)
        Me._temperatureGroupBox.Controls.Add(Me._outdoorBox)
        Me._temperatureGroupBox.Controls.Add(Me.InternalTempBox)
        Me._temperatureGroupBox.Controls.Add(Me._resetTempButton)
        Me._temperatureGroupBox.Controls.Add(Me._editTempProfButton)
        Me._temperatureGroupBox.Controls.Add(Me._selectTempButton)
        Me._temperatureGroupBox.Location = New System.Drawing.Point(6, 6)
        Me._temperatureGroupBox.Name = "_temperatureGroupBox"
        Me._temperatureGroupBox.Size = New System.Drawing.Size(605, 380)
        Me._temperatureGroupBox.TabIndex = 1
        Me._temperatureGroupBox.TabStop = False
        Me._temperatureGroupBox.Tag = "D0005F0109"
        Me._temperatureGroupBox.Text = "Temperature Settings"
        '
        '_ahuGroupBox
        '
        Me._ahuGroupBox.Controls.Add(Me._ahuRequireHeatingUnitLabel)
        Me._ahuGroupBox.Controls.Add(Me._ahuRequireHeatingLabel)
        Me._ahuGroupBox.Controls.Add(Me._ahuRequireHeatingNumeric)
        Me._ahuGroupBox.Controls.Add(Me._ahuTevaLabel)
        Me._ahuGroupBox.Controls.Add(Me._ahuRequireCoolingUnitLabel)
        Me._ahuGroupBox.Controls.Add(Me._ahuRequireCoolingLabel)
        Me._ahuGroupBox.Controls.Add(Me._ahuRequireCoolingNumeric)
        Me._ahuGroupBox.Controls.Add(Me._tevaNumeric)
        Me._ahuGroupBox.Controls.Add(Me._ahuTevaUnitLabel)
        Me._ahuGroupBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me._ahuGroupBox.Location = New System.Drawing.Point(394, 204)
        Me._ahuGroupBox.Name = "_ahuGroupBox"
        Me._ahuGroupBox.Size = New System.Drawing.Size(205, 105)
        Me._ahuGroupBox.TabIndex = 6
        Me._ahuGroupBox.TabStop = False
        Me._ahuGroupBox.Text = "AHU (Dx-kit) Connection"
        '
        '_ahuRequireHeatingUnitLabel
        '
        Me._ahuRequireHeatingUnitLabel.AutoSize = True
        Me._ahuRequireHeatingUnitLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ahuRequireHeatingUnitLabel.Location = New System.Drawing.Point(155, 78)
        Me._ahuRequireHeatingUnitLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me._ahuRequireHeatingUnitLabel.Name = "_ahuRequireHeatingUnitLabel"
        Me._ahuRequireHeatingUnitLabel.Size = New System.Drawing.Size(24, 15)
        Me._ahuRequireHeatingUnitLabel.TabIndex = 49
        Me._ahuRequireHeatingUnitLabel.Text = "kW"
        '
        '_ahuRequireHeatingLabel
        '
        Me._ahuRequireHeatingLabel.AutoSize = True
        Me._ahuRequireHeatingLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ahuRequireHeatingLabel.Location = New System.Drawing.Point(7, 80)
        Me._ahuRequireHeatingLabel.Name = "_ahuRequireHeatingLabel"
        Me._ahuRequireHeatingLabel.Size = New System.Drawing.Size(83, 14)
        Me._ahuRequireHeatingLabel.TabIndex = 48
        Me._ahuRequireHeatingLabel.Tag = ""
        Me._ahuRequireHeatingLabel.Text = "Require Heating"
        '
        '_ahuRequireHeatingNumeric
        '
        Me._ahuRequireHeatingNumeric.DecimalPlaces = 2
        Me._ahuRequireHeatingNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ahuRequireHeatingNumeric.Location = New System.Drawing.Point(94, 75)
        Me._ahuRequireHeatingNumeric.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._ahuRequireHeatingNumeric.Maximum = New Decimal(New Integer() {99999, 0, 0, 131072})
        Me._ahuRequireHeatingNumeric.Name = "_ahuRequireHeatingNumeric"
        Me._ahuRequireHeatingNumeric.Size = New System.Drawing.Size(60, 21)
        Me._ahuRequireHeatingNumeric.TabIndex = 47
        Me._ahuRequireHeatingNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_ahuTevaLabel
        '
        Me._ahuTevaLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ahuTevaLabel.Location = New System.Drawing.Point(8, 26)
        Me._ahuTevaLabel.Name = "_ahuTevaLabel"
        Me._ahuTevaLabel.Size = New System.Drawing.Size(42, 18)
        Me._ahuTevaLabel.TabIndex = 46
        Me._ahuTevaLabel.Tag = ""
        Me._ahuTevaLabel.Text = "Teva"
        Me._ahuTevaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_ahuRequireCoolingUnitLabel
        '
        Me._ahuRequireCoolingUnitLabel.AutoSize = True
        Me._ahuRequireCoolingUnitLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ahuRequireCoolingUnitLabel.Location = New System.Drawing.Point(155, 51)
        Me._ahuRequireCoolingUnitLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me._ahuRequireCoolingUnitLabel.Name = "_ahuRequireCoolingUnitLabel"
        Me._ahuRequireCoolingUnitLabel.Size = New System.Drawing.Size(24, 15)
        Me._ahuRequireCoolingUnitLabel.TabIndex = 45
        Me._ahuRequireCoolingUnitLabel.Text = "kW"
        '
        '_ahuRequireCoolingLabel
        '
        Me._ahuRequireCoolingLabel.AutoSize = True
        Me._ahuRequireCoolingLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ahuRequireCoolingLabel.Location = New System.Drawing.Point(7, 53)
        Me._ahuRequireCoolingLabel.Name = "_ahuRequireCoolingLabel"
        Me._ahuRequireCoolingLabel.Size = New System.Drawing.Size(82, 14)
        Me._ahuRequireCoolingLabel.TabIndex = 44
        Me._ahuRequireCoolingLabel.Tag = ""
        Me._ahuRequireCoolingLabel.Text = "Require Cooling"
        '
        '_ahuRequireCoolingNumeric
        '
        Me._ahuRequireCoolingNumeric.DecimalPlaces = 2
        Me._ahuRequireCoolingNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ahuRequireCoolingNumeric.Location = New System.Drawing.Point(94, 48)
        Me._ahuRequireCoolingNumeric.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._ahuRequireCoolingNumeric.Maximum = New Decimal(New Integer() {99999, 0, 0, 131072})
        Me._ahuRequireCoolingNumeric.Name = "_ahuRequireCoolingNumeric"
        Me._ahuRequireCoolingNumeric.Size = New System.Drawing.Size(60, 21)
        Me._ahuRequireCoolingNumeric.TabIndex = 43
        Me._ahuRequireCoolingNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_tevaNumeric
        '
        Me._tevaNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._tevaNumeric.Location = New System.Drawing.Point(94, 23)
        Me._tevaNumeric.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._tevaNumeric.Name = "_tevaNumeric"
        Me._tevaNumeric.Size = New System.Drawing.Size(60, 21)
        Me._tevaNumeric.TabIndex = 15
        Me._tevaNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_ahuTevaUnitLabel
        '
        Me._ahuTevaUnitLabel.AutoSize = True
        Me._ahuTevaUnitLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ahuTevaUnitLabel.Location = New System.Drawing.Point(155, 26)
        Me._ahuTevaUnitLabel.Name = "_ahuTevaUnitLabel"
        Me._ahuTevaUnitLabel.Size = New System.Drawing.Size(21, 15)
        Me._ahuTevaUnitLabel.TabIndex = 14
        Me._ahuTevaUnitLabel.Text = "°C"
        '
        '_freshAirBox
        '
        Me._freshAirBox.Controls.Add(Me.Label53)
        Me._freshAirBox.Controls.Add(Me._afaRHNumeric)
        Me._freshAirBox.Controls.Add(Me._afaRHLabel)
        Me._freshAirBox.Controls.Add(Me._afaUnitLabel1)
        Me._freshAirBox.Controls.Add(Me._afaCoolDBNumeric)
        Me._freshAirBox.Controls.Add(Me._afaCoolDBLabel)
        Me._freshAirBox.Controls.Add(Me._afaUnitLabel3)
        Me._freshAirBox.Controls.Add(Me._afaUnitLabel2)
        Me._freshAirBox.Controls.Add(Me._afaHeatDBNumeric)
        Me._freshAirBox.Controls.Add(Me._afaCoolWBNumeric)
        Me._freshAirBox.Controls.Add(Me._afaHeatDBLabel)
        Me._freshAirBox.Controls.Add(Me._afaCoolWBLabel)
        Me._freshAirBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._freshAirBox.Location = New System.Drawing.Point(15, 227)
        Me._freshAirBox.Name = "_freshAirBox"
        Me._freshAirBox.Size = New System.Drawing.Size(360, 120)
        Me._freshAirBox.TabIndex = 2
        Me._freshAirBox.TabStop = False
        Me._freshAirBox.Text = "All Fresh Air Intake :  Outside Air Supply"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.Location = New System.Drawing.Point(320, 68)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(18, 15)
        Me.Label53.TabIndex = 14
        Me.Label53.Text = "%"
        '
        '_afaRHNumeric
        '
        Me._afaRHNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaRHNumeric.Location = New System.Drawing.Point(257, 65)
        Me._afaRHNumeric.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._afaRHNumeric.Name = "_afaRHNumeric"
        Me._afaRHNumeric.Size = New System.Drawing.Size(60, 21)
        Me._afaRHNumeric.TabIndex = 13
        Me._afaRHNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_afaRHLabel
        '
        Me._afaRHLabel.AutoSize = True
        Me._afaRHLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaRHLabel.Location = New System.Drawing.Point(63, 67)
        Me._afaRHLabel.Name = "_afaRHLabel"
        Me._afaRHLabel.Size = New System.Drawing.Size(148, 15)
        Me._afaRHLabel.TabIndex = 12
        Me._afaRHLabel.Tag = "D0081F0018"
        Me._afaRHLabel.Text = "Cooling Relative Humidity"
        '
        '_afaUnitLabel1
        '
        Me._afaUnitLabel1.AutoSize = True
        Me._afaUnitLabel1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaUnitLabel1.Location = New System.Drawing.Point(317, 20)
        Me._afaUnitLabel1.Name = "_afaUnitLabel1"
        Me._afaUnitLabel1.Size = New System.Drawing.Size(21, 15)
        Me._afaUnitLabel1.TabIndex = 11
        Me._afaUnitLabel1.Text = "°C"
        '
        '_afaCoolDBNumeric
        '
        Me._afaCoolDBNumeric.DecimalPlaces = 1
        Me._afaCoolDBNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaCoolDBNumeric.Location = New System.Drawing.Point(257, 17)
        Me._afaCoolDBNumeric.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._afaCoolDBNumeric.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._afaCoolDBNumeric.Name = "_afaCoolDBNumeric"
        Me._afaCoolDBNumeric.Size = New System.Drawing.Size(60, 21)
        Me._afaCoolDBNumeric.TabIndex = 10
        Me._afaCoolDBNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._afaCoolDBNumeric.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_afaCoolDBLabel
        '
        Me._afaCoolDBLabel.AutoSize = True
        Me._afaCoolDBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaCoolDBLabel.Location = New System.Drawing.Point(63, 20)
        Me._afaCoolDBLabel.Name = "_afaCoolDBLabel"
        Me._afaCoolDBLabel.Size = New System.Drawing.Size(99, 15)
        Me._afaCoolDBLabel.TabIndex = 9
        Me._afaCoolDBLabel.Tag = "D0034F0007"
        Me._afaCoolDBLabel.Text = "Cooling Dry Bulb"
        '
        '_afaUnitLabel3
        '
        Me._afaUnitLabel3.AutoSize = True
        Me._afaUnitLabel3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaUnitLabel3.Location = New System.Drawing.Point(317, 95)
        Me._afaUnitLabel3.Name = "_afaUnitLabel3"
        Me._afaUnitLabel3.Size = New System.Drawing.Size(21, 15)
        Me._afaUnitLabel3.TabIndex = 5
        Me._afaUnitLabel3.Text = "°C"
        '
        '_afaUnitLabel2
        '
        Me._afaUnitLabel2.AutoSize = True
        Me._afaUnitLabel2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaUnitLabel2.Location = New System.Drawing.Point(317, 44)
        Me._afaUnitLabel2.Name = "_afaUnitLabel2"
        Me._afaUnitLabel2.Size = New System.Drawing.Size(21, 15)
        Me._afaUnitLabel2.TabIndex = 2
        Me._afaUnitLabel2.Text = "°C"
        '
        '_afaHeatDBNumeric
        '
        Me._afaHeatDBNumeric.DecimalPlaces = 1
        Me._afaHeatDBNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaHeatDBNumeric.Location = New System.Drawing.Point(257, 92)
        Me._afaHeatDBNumeric.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._afaHeatDBNumeric.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._afaHeatDBNumeric.Name = "_afaHeatDBNumeric"
        Me._afaHeatDBNumeric.Size = New System.Drawing.Size(60, 21)
        Me._afaHeatDBNumeric.TabIndex = 4
        Me._afaHeatDBNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._afaHeatDBNumeric.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_afaCoolWBNumeric
        '
        Me._afaCoolWBNumeric.DecimalPlaces = 1
        Me._afaCoolWBNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaCoolWBNumeric.Location = New System.Drawing.Point(257, 41)
        Me._afaCoolWBNumeric.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._afaCoolWBNumeric.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._afaCoolWBNumeric.Name = "_afaCoolWBNumeric"
        Me._afaCoolWBNumeric.Size = New System.Drawing.Size(60, 21)
        Me._afaCoolWBNumeric.TabIndex = 1
        Me._afaCoolWBNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._afaCoolWBNumeric.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_afaHeatDBLabel
        '
        Me._afaHeatDBLabel.AutoSize = True
        Me._afaHeatDBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaHeatDBLabel.Location = New System.Drawing.Point(63, 95)
        Me._afaHeatDBLabel.Name = "_afaHeatDBLabel"
        Me._afaHeatDBLabel.Size = New System.Drawing.Size(99, 15)
        Me._afaHeatDBLabel.TabIndex = 3
        Me._afaHeatDBLabel.Tag = "D0034F0012"
        Me._afaHeatDBLabel.Text = "Heating Dry Bulb"
        '
        '_afaCoolWBLabel
        '
        Me._afaCoolWBLabel.AutoSize = True
        Me._afaCoolWBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaCoolWBLabel.Location = New System.Drawing.Point(63, 44)
        Me._afaCoolWBLabel.Name = "_afaCoolWBLabel"
        Me._afaCoolWBLabel.Size = New System.Drawing.Size(102, 15)
        Me._afaCoolWBLabel.TabIndex = 0
        Me._afaCoolWBLabel.Tag = "D0034F0010"
        Me._afaCoolWBLabel.Text = "Cooling Wet Bulb"
        '
        '_outdoorBox
        '
        Me._outdoorBox.Controls.Add(Me._outDoorsWBLabel2)
        Me._outdoorBox.Controls.Add(Me._outDoorsDBLabel1)
        Me._outdoorBox.Controls.Add(Me._outHeatWBNumeric)
        Me._outdoorBox.Controls.Add(Me._outCoolDBNumeric)
        Me._outdoorBox.Controls.Add(Me._outCoolDBLabel)
        Me._outdoorBox.Controls.Add(Me._outHeatWBLabel)
        Me._outdoorBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outdoorBox.Location = New System.Drawing.Point(15, 148)
        Me._outdoorBox.Name = "_outdoorBox"
        Me._outdoorBox.Size = New System.Drawing.Size(360, 73)
        Me._outdoorBox.TabIndex = 1
        Me._outdoorBox.TabStop = False
        Me._outdoorBox.Tag = "D0045F0033"
        Me._outdoorBox.Text = "Outdoors"
        '
        '_outDoorsWBLabel2
        '
        Me._outDoorsWBLabel2.AutoSize = True
        Me._outDoorsWBLabel2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outDoorsWBLabel2.Location = New System.Drawing.Point(317, 47)
        Me._outDoorsWBLabel2.Name = "_outDoorsWBLabel2"
        Me._outDoorsWBLabel2.Size = New System.Drawing.Size(21, 15)
        Me._outDoorsWBLabel2.TabIndex = 5
        Me._outDoorsWBLabel2.Text = "°C"
        '
        '_outDoorsDBLabel1
        '
        Me._outDoorsDBLabel1.AutoSize = True
        Me._outDoorsDBLabel1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outDoorsDBLabel1.Location = New System.Drawing.Point(317, 20)
        Me._outDoorsDBLabel1.Name = "_outDoorsDBLabel1"
        Me._outDoorsDBLabel1.Size = New System.Drawing.Size(21, 15)
        Me._outDoorsDBLabel1.TabIndex = 2
        Me._outDoorsDBLabel1.Text = "°C"
        '
        '_outHeatWBNumeric
        '
        Me._outHeatWBNumeric.DecimalPlaces = 1
        Me._outHeatWBNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outHeatWBNumeric.Location = New System.Drawing.Point(257, 44)
        Me._outHeatWBNumeric.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._outHeatWBNumeric.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._outHeatWBNumeric.Name = "_outHeatWBNumeric"
        Me._outHeatWBNumeric.Size = New System.Drawing.Size(60, 21)
        Me._outHeatWBNumeric.TabIndex = 4
        Me._outHeatWBNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._outHeatWBNumeric.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_outCoolDBNumeric
        '
        Me._outCoolDBNumeric.DecimalPlaces = 1
        Me._outCoolDBNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outCoolDBNumeric.Location = New System.Drawing.Point(257, 17)
        Me._outCoolDBNumeric.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._outCoolDBNumeric.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._outCoolDBNumeric.Name = "_outCoolDBNumeric"
        Me._outCoolDBNumeric.Size = New System.Drawing.Size(60, 21)
        Me._outCoolDBNumeric.TabIndex = 1
        Me._outCoolDBNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._outCoolDBNumeric.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_outCoolDBLabel
        '
        Me._outCoolDBLabel.AutoSize = True
        Me._outCoolDBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outCoolDBLabel.Location = New System.Drawing.Point(63, 20)
        Me._outCoolDBLabel.Name = "_outCoolDBLabel"
        Me._outCoolDBLabel.Size = New System.Drawing.Size(99, 15)
        Me._outCoolDBLabel.TabIndex = 0
        Me._outCoolDBLabel.Tag = "D0034F0007"
        Me._outCoolDBLabel.Text = "Cooling Dry Bulb"
        '
        '_outHeatWBLabel
        '
        Me._outHeatWBLabel.AutoSize = True
        Me._outHeatWBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outHeatWBLabel.Location = New System.Drawing.Point(63, 47)
        Me._outHeatWBLabel.Name = "_outHeatWBLabel"
        Me._outHeatWBLabel.Size = New System.Drawing.Size(102, 15)
        Me._outHeatWBLabel.TabIndex = 3
        Me._outHeatWBLabel.Tag = "D0081F0019"
        Me._outHeatWBLabel.Text = "Heating Wet Bulb"
        '
        'InternalTempBox
        '
        Me.InternalTempBox.Controls.Add(Me._internalDBLabel2)
        Me.InternalTempBox.Controls.Add(Me.Label54)
        Me.InternalTempBox.Controls.Add(Me._internalWBLabel)
        Me.InternalTempBox.Controls.Add(Me._internalDBLabel1)
        Me.InternalTempBox.Controls.Add(Me._intHeatDBNumeric)
        Me.InternalTempBox.Controls.Add(Me._intCoolRHNumeric)
        Me.InternalTempBox.Controls.Add(Me._intCoolWBNumeric)
        Me.InternalTempBox.Controls.Add(Me._intCoolDBNumeric)
        Me.InternalTempBox.Controls.Add(Me._intCoolDBLabel)
        Me.InternalTempBox.Controls.Add(Me._intCoolWBLabel)
        Me.InternalTempBox.Controls.Add(Me._intCoolRHLabel)
        Me.InternalTempBox.Controls.Add(Me._intHeatCBLabel)
        Me.InternalTempBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InternalTempBox.Location = New System.Drawing.Point(15, 22)
        Me.InternalTempBox.Name = "InternalTempBox"
        Me.InternalTempBox.Size = New System.Drawing.Size(360, 120)
        Me.InternalTempBox.TabIndex = 0
        Me.InternalTempBox.TabStop = False
        Me.InternalTempBox.Tag = "D0005F0110"
        Me.InternalTempBox.Text = "Internals"
        '
    End Sub
End Class
