Partial Public Class FileProperty
    Inherits DialogBaseBase

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Me._sys_ACPanel.Margin = New System.Windows.Forms.Padding(0)
        Me._sys_ACPanel.Name = "_sys_ACPanel"
        Me._sys_ACPanel.Padding = New System.Windows.Forms.Padding(1)
        Me._sys_ACPanel.Size = New System.Drawing.Size(372, 31)
        Me._sys_ACPanel.TabIndex = 43
        '
        '_phaseGroup
        '
        Me._phaseGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._phaseGroup.Controls.Add(Me._threePhaseRadio)
        Me._phaseGroup.Controls.Add(Me._singlePhaseRadio)
        Me._phaseGroup.Location = New System.Drawing.Point(85, -3)
        Me._phaseGroup.Name = "_phaseGroup"
        Me._phaseGroup.Size = New System.Drawing.Size(283, 30)
        Me._phaseGroup.TabIndex = 20
        Me._phaseGroup.TabStop = False
        '
        '_threePhaseRadio
        '
        Me._threePhaseRadio.AutoSize = True
        Me._threePhaseRadio.Location = New System.Drawing.Point(143, 9)
        Me._threePhaseRadio.Name = "_threePhaseRadio"
        Me._threePhaseRadio.Size = New System.Drawing.Size(96, 19)
        Me._threePhaseRadio.TabIndex = 1
        Me._threePhaseRadio.Text = "Three Phase"
        Me._threePhaseRadio.UseVisualStyleBackColor = True
        '
        '_singlePhaseRadio
        '
        Me._singlePhaseRadio.AutoSize = True
        Me._singlePhaseRadio.Location = New System.Drawing.Point(15, 9)
        Me._singlePhaseRadio.Name = "_singlePhaseRadio"
        Me._singlePhaseRadio.Size = New System.Drawing.Size(99, 19)
        Me._singlePhaseRadio.TabIndex = 0
        Me._singlePhaseRadio.Text = "Single Phase"
        Me._singlePhaseRadio.UseVisualStyleBackColor = True
        '
        '_acPowerLabel
        '
        Me._acPowerLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._acPowerLabel.Location = New System.Drawing.Point(1, 1)
        Me._acPowerLabel.Name = "_acPowerLabel"
        Me._acPowerLabel.Size = New System.Drawing.Size(80, 29)
        Me._acPowerLabel.TabIndex = 19
        Me._acPowerLabel.Tag = ""
        Me._acPowerLabel.Text = "AC Power"
        Me._acPowerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_partsInfo2
        '
        Me._partsInfo2.AutoSize = True
        Me._partsInfo2.Location = New System.Drawing.Point(72, 89)
        Me._partsInfo2.Name = "_partsInfo2"
        Me._partsInfo2.Size = New System.Drawing.Size(118, 30)
        Me._partsInfo2.TabIndex = 42
        Me._partsInfo2.Text = "Productコンボ下：電源" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(LC／RAC／IMS)"
        '
        '_sys_GasPanel
        '
        Me._sys_GasPanel.Controls.Add(Me._refrigerantGroupBox)
        Me._sys_GasPanel.Controls.Add(Me._refrigerantLabel)
        Me._sys_GasPanel.Location = New System.Drawing.Point(202, 21)
        Me._sys_GasPanel.Margin = New System.Windows.Forms.Padding(0)
        Me._sys_GasPanel.Name = "_sys_GasPanel"
        Me._sys_GasPanel.Padding = New System.Windows.Forms.Padding(1)
        Me._sys_GasPanel.Size = New System.Drawing.Size(239, 29)
        Me._sys_GasPanel.TabIndex = 40
        '
        '_refrigerantGroupBox
        '
        Me._refrigerantGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._refrigerantGroupBox.Controls.Add(Me._r32Radio)
        Me._refrigerantGroupBox.Controls.Add(Me._r410Radio)
        Me._refrigerantGroupBox.Location = New System.Drawing.Point(85, -4)
        Me._refrigerantGroupBox.Name = "_refrigerantGroupBox"
        Me._refrigerantGroupBox.Size = New System.Drawing.Size(150, 30)
        Me._refrigerantGroupBox.TabIndex = 17
        Me._refrigerantGroupBox.TabStop = False
        '
        '_r32Radio
        '
        Me._r32Radio.AutoSize = True
        Me._r32Radio.Location = New System.Drawing.Point(94, 9)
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
        Me._r410Radio.Location = New System.Drawing.Point(10, 9)
        Me._r410Radio.Name = "_r410Radio"
        Me._r410Radio.Size = New System.Drawing.Size(62, 19)
        Me._r410Radio.TabIndex = 0
        Me._r410Radio.TabStop = True
        Me._r410Radio.Text = "R410A"
        Me._r410Radio.UseVisualStyleBackColor = True
        '
        '_refrigerantLabel
        '
        Me._refrigerantLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._refrigerantLabel.Location = New System.Drawing.Point(1, 1)
        Me._refrigerantLabel.Name = "_refrigerantLabel"
        Me._refrigerantLabel.Size = New System.Drawing.Size(80, 27)
        Me._refrigerantLabel.TabIndex = 18
        Me._refrigerantLabel.Text = "Refrigerant"
        Me._refrigerantLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_partsInfo1
        '
        Me._partsInfo1.AutoSize = True
        Me._partsInfo1.Location = New System.Drawing.Point(100, 20)
        Me._partsInfo1.Name = "_partsInfo1"
        Me._partsInfo1.Size = New System.Drawing.Size(88, 30)
        Me._partsInfo1.TabIndex = 39
        Me._partsInfo1.Text = "Productコンボ右" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "　　LC冷媒種類" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        '_partsInfo0
        '
        Me._partsInfo0.AutoSize = True
        Me._partsInfo0.Location = New System.Drawing.Point(6, 3)
        Me._partsInfo0.Name = "_partsInfo0"
        Me._partsInfo0.Size = New System.Drawing.Size(160, 15)
        Me._partsInfo0.TabIndex = 38
        Me._partsInfo0.Text = "SystemPropertyの部品置き場"
        '
        '_pipeFactTabPage
        '
        Me._pipeFactTabPage.Controls.Add(Me._pipeFactorGroup)
        Me._pipeFactTabPage.Location = New System.Drawing.Point(4, 24)
        Me._pipeFactTabPage.Name = "_pipeFactTabPage"
        Me._pipeFactTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._pipeFactTabPage.Size = New System.Drawing.Size(924, 468)
        Me._pipeFactTabPage.TabIndex = 11
        Me._pipeFactTabPage.Tag = "D0081F0059"
        Me._pipeFactTabPage.Text = "配管容量コード"
        Me._pipeFactTabPage.UseVisualStyleBackColor = True
        '
        '_pipeFactorGroup
        '
        Me._pipeFactorGroup.Controls.Add(Me._pipeFactorCombo)
        Me._pipeFactorGroup.Location = New System.Drawing.Point(20, 20)
        Me._pipeFactorGroup.Name = "_pipeFactorGroup"
        Me._pipeFactorGroup.Size = New System.Drawing.Size(234, 64)
        Me._pipeFactorGroup.TabIndex = 4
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
        'FileProperty
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(950, 540)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._propertyTab)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(966, 508)
        Me.Name = "FileProperty"
        Me.Tag = "D0001F0010"
        Me.Text = "New Project"
        Me._propertyTab.ResumeLayout(False)
        Me._generalTabPage.ResumeLayout(False)
        Me._systemDetailGroupBox.ResumeLayout(False)
        Me._systemDetailGroupBox.PerformLayout()
        Me._sys_TablePanel.ResumeLayout(False)
        Me._sys_TablePanel.PerformLayout()
        Me._sys_Row1Panel.ResumeLayout(False)
        Me._sys_ProductBasePanel.ResumeLayout(False)
        Me._sys_Row4BasePanel.ResumeLayout(False)
        Me._checkBoxPanel.ResumeLayout(False)
        Me._checkBoxPanel.PerformLayout()
        Me._systemOptionGroupBox.ResumeLayout(False)
        Me._systemOptionGroupBox.PerformLayout()
        CType(Me._dummyBuilDiversityUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._equivalentRatioUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._builDiversityUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._layoutGroupBox.ResumeLayout(False)
        Me._layoutGroupBox.PerformLayout()
        Me._r32AccGroup.ResumeLayout(False)
        Me._r32AccGroup.PerformLayout()
        Me._projectDetalGroupBox.ResumeLayout(False)
        Me._projectDetalGroupBox.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me._freqGroupBox.ResumeLayout(False)
        Me._freqGroupBox.PerformLayout()
        Me._projectOptionGroupBox.ResumeLayout(False)
        Me._projectOptionGroupBox.PerformLayout()
        Me._clientTabPage.ResumeLayout(False)
        Me.siteGroupBox.ResumeLayout(False)
        Me.siteGroupBox.PerformLayout()
        Me._clientGroupBox.ResumeLayout(False)
        Me._clientGroupBox.PerformLayout()
        Me._advancedTabPage.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me._altitubeGroupBox.ResumeLayout(False)
        Me._altitubeGroupBox.PerformLayout()
        CType(Me._altitubeSensibleIuUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._altitubeSensibleOuUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._altitubeCoolingIuUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._altitubeCoolingOuUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._fanSpeedGroupBox.ResumeLayout(False)
        Me._fanSpeedGroupBox.PerformLayout()
        CType(Me._heatLowUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._sensibleLowUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._coolingLowUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._heatLowPlusUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._sensibleLowPlusUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._coolingLowPlusUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._heatMidUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._sensibleMidUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._coolingMidUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._heatMidPlusUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._sensibleMidPlusUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._coolingMidPlusUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._heatHighUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._sensibleHighUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._coolingHighUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._floorTabPage.ResumeLayout(False)
        CType(Me._floorsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._orderingGroupBox.ResumeLayout(False)
        Me._orderingGroupBox.PerformLayout()
        Me._roomTabPage.ResumeLayout(False)
        Me._roomTabPage.PerformLayout()
        Me._roomImpExpGroupBox.ResumeLayout(False)
        Me._roomOrderGroupBox.ResumeLayout(False)
        Me._roomOrderGroupBox.PerformLayout()
        Me._detailPanel.ResumeLayout(False)
        Me._detailPanel.PerformLayout()
        Me._ROTGroupBox.ResumeLayout(False)
        Me._ROTGroupBox.PerformLayout()
        CType(Me._rotHeatingUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._rotSensibleUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._rotCoolUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._limitDensityGroupBox.ResumeLayout(False)
        Me._limitDensityGroupBox.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        CType(Me._roomsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._conditionTabPage.ResumeLayout(False)
        Me._tempCtrlGroupBox.ResumeLayout(False)
        Me._dxCorrectGroup.ResumeLayout(False)
        Me._dxCorrectGroup.PerformLayout()
        Me._temperatureGroupBox.ResumeLayout(False)
        Me._ahuGroupBox.ResumeLayout(False)
        Me._ahuGroupBox.PerformLayout()
        CType(Me._ahuRequireHeatingNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._ahuRequireCoolingNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._tevaNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me._freshAirBox.ResumeLayout(False)
        Me._freshAirBox.PerformLayout()
        CType(Me._afaRHNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._afaCoolDBNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._afaHeatDBNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._afaCoolWBNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me._outdoorBox.ResumeLayout(False)
        Me._outdoorBox.PerformLayout()
        CType(Me._outHeatWBNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._outCoolDBNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me.InternalTempBox.ResumeLayout(False)
        Me.InternalTempBox.PerformLayout()
        CType(Me._intHeatDBNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._intCoolRHNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._intCoolWBNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._intCoolDBNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me._unitMeasurementTabPage.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me._unitMeasureGroupBox.ResumeLayout(False)
        Me._commentTabPage.ResumeLayout(False)
        Me._commentTabPage.PerformLayout()
        Me._topviewGroupBox.ResumeLayout(False)
        Me._topviewColorGroupBox.ResumeLayout(False)
        CType(Me._topviewLineColorPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._topviewBackColorPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me._systemNoteTabPage.ResumeLayout(False)
        Me._systemNoteTabPage.PerformLayout()
        Me._systemCheckTabPage.ResumeLayout(False)
        Me._systemCheckTabPage.PerformLayout()
        Me._ageGroup.ResumeLayout(False)
        Me._safetyGroupBox.ResumeLayout(False)
        Me._safetyGroupBox.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me._partsTab.ResumeLayout(False)
        Me._partsTab.PerformLayout()
        Me._sys_CombPanel.ResumeLayout(False)
        Me._sys_LcCombiGroup.ResumeLayout(False)
        Me._sys_LcCombiGroup.PerformLayout()
        Me._sys_LcRemtoePanel.ResumeLayout(False)
        Me._sys_LcRemtoePanel.PerformLayout()
        Me._lcRemoteGroup.ResumeLayout(False)
        Me._lcRemoteGroup.PerformLayout()
        Me._sys_DxFSPanel.ResumeLayout(False)
        Me._fsPanel.ResumeLayout(False)
        Me._fsPanel.PerformLayout()
        Me._pnlDXSelect.ResumeLayout(False)
        Me._pnlDXSelect.PerformLayout()
        Me._pnlDxKitDDC.ResumeLayout(False)
        Me._pnlDxKitDDC.PerformLayout()
        Me._lcTypeGroupBox.ResumeLayout(False)
        Me._lcTypeGroupBox.PerformLayout()
        Me._sys_SysTypeChkPanel.ResumeLayout(False)
        Me._systemTypeGroupBox.ResumeLayout(False)
        Me._systemTypeGroupBox.PerformLayout()
        Me._sys_TypePanel.ResumeLayout(False)
        Me._sys_TypeTitlePanel.ResumeLayout(False)
        Me._sys_ACPanel.ResumeLayout(False)
        Me._phaseGroup.ResumeLayout(False)
        Me._phaseGroup.PerformLayout()
        Me._sys_GasPanel.ResumeLayout(False)
        Me._refrigerantGroupBox.ResumeLayout(False)
        Me._refrigerantGroupBox.PerformLayout()
        Me._pipeFactTabPage.ResumeLayout(False)
        Me._pipeFactorGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
