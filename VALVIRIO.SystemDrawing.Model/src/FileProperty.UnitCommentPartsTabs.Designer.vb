Partial Public Class FileProperty
    Inherits DialogBaseBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        '
        '_internalDBLabel2
        '
        Me._internalDBLabel2.AutoSize = True
        Me._internalDBLabel2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._internalDBLabel2.Location = New System.Drawing.Point(317, 95)
        Me._internalDBLabel2.Name = "_internalDBLabel2"
        Me._internalDBLabel2.Size = New System.Drawing.Size(21, 15)
        Me._internalDBLabel2.TabIndex = 11
        Me._internalDBLabel2.Text = "°C"
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.Location = New System.Drawing.Point(320, 68)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(18, 15)
        Me.Label54.TabIndex = 8
        Me.Label54.Text = "%"
        '
        '_internalWBLabel
        '
        Me._internalWBLabel.AutoSize = True
        Me._internalWBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._internalWBLabel.Location = New System.Drawing.Point(317, 44)
        Me._internalWBLabel.Name = "_internalWBLabel"
        Me._internalWBLabel.Size = New System.Drawing.Size(21, 15)
        Me._internalWBLabel.TabIndex = 5
        Me._internalWBLabel.Text = "°C"
        '
        '_internalDBLabel1
        '
        Me._internalDBLabel1.AutoSize = True
        Me._internalDBLabel1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._internalDBLabel1.Location = New System.Drawing.Point(317, 20)
        Me._internalDBLabel1.Name = "_internalDBLabel1"
        Me._internalDBLabel1.Size = New System.Drawing.Size(21, 15)
        Me._internalDBLabel1.TabIndex = 2
        Me._internalDBLabel1.Text = "°C"
        '
        '_intHeatDBNumeric
        '
        Me._intHeatDBNumeric.DecimalPlaces = 1
        Me._intHeatDBNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intHeatDBNumeric.Location = New System.Drawing.Point(257, 92)
        Me._intHeatDBNumeric.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._intHeatDBNumeric.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._intHeatDBNumeric.Name = "_intHeatDBNumeric"
        Me._intHeatDBNumeric.Size = New System.Drawing.Size(60, 21)
        Me._intHeatDBNumeric.TabIndex = 10
        Me._intHeatDBNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._intHeatDBNumeric.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_intCoolRHNumeric
        '
        Me._intCoolRHNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intCoolRHNumeric.Location = New System.Drawing.Point(257, 65)
        Me._intCoolRHNumeric.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._intCoolRHNumeric.Name = "_intCoolRHNumeric"
        Me._intCoolRHNumeric.Size = New System.Drawing.Size(60, 21)
        Me._intCoolRHNumeric.TabIndex = 7
        Me._intCoolRHNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_intCoolWBNumeric
        '
        Me._intCoolWBNumeric.DecimalPlaces = 1
        Me._intCoolWBNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intCoolWBNumeric.Location = New System.Drawing.Point(257, 41)
        Me._intCoolWBNumeric.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._intCoolWBNumeric.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._intCoolWBNumeric.Name = "_intCoolWBNumeric"
        Me._intCoolWBNumeric.Size = New System.Drawing.Size(60, 21)
        Me._intCoolWBNumeric.TabIndex = 4
        Me._intCoolWBNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._intCoolWBNumeric.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_intCoolDBNumeric
        '
        Me._intCoolDBNumeric.DecimalPlaces = 1
        Me._intCoolDBNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intCoolDBNumeric.Location = New System.Drawing.Point(257, 17)
        Me._intCoolDBNumeric.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._intCoolDBNumeric.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._intCoolDBNumeric.Name = "_intCoolDBNumeric"
        Me._intCoolDBNumeric.Size = New System.Drawing.Size(60, 21)
        Me._intCoolDBNumeric.TabIndex = 1
        Me._intCoolDBNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._intCoolDBNumeric.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_intCoolDBLabel
        '
        Me._intCoolDBLabel.AutoSize = True
        Me._intCoolDBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intCoolDBLabel.Location = New System.Drawing.Point(63, 20)
        Me._intCoolDBLabel.Name = "_intCoolDBLabel"
        Me._intCoolDBLabel.Size = New System.Drawing.Size(99, 15)
        Me._intCoolDBLabel.TabIndex = 0
        Me._intCoolDBLabel.Tag = "D0034F0007"
        Me._intCoolDBLabel.Text = "Cooling Dry Bulb"
        '
        '_intCoolWBLabel
        '
        Me._intCoolWBLabel.AutoSize = True
        Me._intCoolWBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intCoolWBLabel.Location = New System.Drawing.Point(63, 44)
        Me._intCoolWBLabel.Name = "_intCoolWBLabel"
        Me._intCoolWBLabel.Size = New System.Drawing.Size(102, 15)
        Me._intCoolWBLabel.TabIndex = 3
        Me._intCoolWBLabel.Tag = "D0034F0010"
        Me._intCoolWBLabel.Text = "Cooling Wet Bulb"
        '
        '_intCoolRHLabel
        '
        Me._intCoolRHLabel.AutoSize = True
        Me._intCoolRHLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intCoolRHLabel.Location = New System.Drawing.Point(63, 67)
        Me._intCoolRHLabel.Name = "_intCoolRHLabel"
        Me._intCoolRHLabel.Size = New System.Drawing.Size(148, 15)
        Me._intCoolRHLabel.TabIndex = 6
        Me._intCoolRHLabel.Tag = "D0081F0018"
        Me._intCoolRHLabel.Text = "Cooling Relative Humidity"
        '
        '_intHeatCBLabel
        '
        Me._intHeatCBLabel.AutoSize = True
        Me._intHeatCBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intHeatCBLabel.Location = New System.Drawing.Point(63, 95)
        Me._intHeatCBLabel.Name = "_intHeatCBLabel"
        Me._intHeatCBLabel.Size = New System.Drawing.Size(96, 15)
        Me._intHeatCBLabel.TabIndex = 9
        Me._intHeatCBLabel.Tag = "D0034F0012"
        Me._intHeatCBLabel.Text = "Heating DryBulb"
        '
        '_resetTempButton
        '
        Me._resetTempButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._resetTempButton.Location = New System.Drawing.Point(94, 351)
        Me._resetTempButton.Name = "_resetTempButton"
        Me._resetTempButton.Size = New System.Drawing.Size(238, 23)
        Me._resetTempButton.TabIndex = 4
        Me._resetTempButton.Tag = "D0005F0083"
        Me._resetTempButton.Text = "Reset to Defaults"
        Me._resetTempButton.UseVisualStyleBackColor = True
        '
        '_editTempProfButton
        '
        Me._editTempProfButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._editTempProfButton.Location = New System.Drawing.Point(485, 351)
        Me._editTempProfButton.Name = "_editTempProfButton"
        Me._editTempProfButton.Size = New System.Drawing.Size(89, 23)
        Me._editTempProfButton.TabIndex = 5
        Me._editTempProfButton.Tag = "D0005F0120"
        Me._editTempProfButton.Text = "Edit Profile"
        Me._editTempProfButton.UseVisualStyleBackColor = True
        '
        '_selectTempButton
        '
        Me._selectTempButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._selectTempButton.Location = New System.Drawing.Point(394, 322)
        Me._selectTempButton.Name = "_selectTempButton"
        Me._selectTempButton.Size = New System.Drawing.Size(180, 23)
        Me._selectTempButton.TabIndex = 3
        Me._selectTempButton.Tag = "D0005F0119"
        Me._selectTempButton.Text = "Select from temperature"
        Me._selectTempButton.UseVisualStyleBackColor = True
        '
        '_unitMeasurementTabPage
        '
        Me._unitMeasurementTabPage.Controls.Add(Me.GroupBox8)
        Me._unitMeasurementTabPage.Controls.Add(Me._unitMeasureGroupBox)
        Me._unitMeasurementTabPage.Location = New System.Drawing.Point(4, 24)
        Me._unitMeasurementTabPage.Name = "_unitMeasurementTabPage"
        Me._unitMeasurementTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._unitMeasurementTabPage.Size = New System.Drawing.Size(924, 468)
        Me._unitMeasurementTabPage.TabIndex = 6
        Me._unitMeasurementTabPage.Tag = "D0005F0121"
        Me._unitMeasurementTabPage.Text = "Unit of Measurement"
        Me._unitMeasurementTabPage.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Panel7)
        Me.GroupBox8.Controls.Add(Me.Label68)
        Me.GroupBox8.Controls.Add(Me.Panel1)
        Me.GroupBox8.Controls.Add(Me.Panel6)
        Me.GroupBox8.Controls.Add(Me.Label66)
        Me.GroupBox8.Controls.Add(Me.Panel5)
        Me.GroupBox8.Controls.Add(Me.Label64)
        Me.GroupBox8.Controls.Add(Me.Panel4)
        Me.GroupBox8.Controls.Add(Me.Label62)
        Me.GroupBox8.Controls.Add(Me.Panel3)
        Me.GroupBox8.Controls.Add(Me.Label60)
        Me.GroupBox8.Controls.Add(Me.Panel2)
        Me.GroupBox8.Controls.Add(Me.Label59)
        Me.GroupBox8.Location = New System.Drawing.Point(466, 21)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(435, 356)
        Me.GroupBox8.TabIndex = 1
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Tag = "D0005F0121"
        Me.GroupBox8.Text = "こいつは非表示"
        Me.GroupBox8.Visible = False
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.RadioButton13)
        Me.Panel7.Controls.Add(Me.Label70)
        Me.Panel7.Controls.Add(Me.RadioButton14)
        Me.Panel7.Location = New System.Drawing.Point(12, 306)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(411, 30)
        Me.Panel7.TabIndex = 12
        '
        'RadioButton13
        '
        Me.RadioButton13.AutoSize = True
        Me.RadioButton13.Location = New System.Drawing.Point(233, 7)
        Me.RadioButton13.Name = "RadioButton13"
        Me.RadioButton13.Size = New System.Drawing.Size(42, 19)
        Me.RadioButton13.TabIndex = 2
        Me.RadioButton13.TabStop = True
        Me.RadioButton13.Tag = "D0005F0142"
        Me.RadioButton13.Text = "psi"
        Me.RadioButton13.UseVisualStyleBackColor = True
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.Location = New System.Drawing.Point(6, 9)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(91, 15)
        Me.Label70.TabIndex = 0
        Me.Label70.Tag = "D0005F0140"
        Me.Label70.Text = "Static Pressure"
        '
        'RadioButton14
        '
        Me.RadioButton14.AutoSize = True
        Me.RadioButton14.Checked = True
        Me.RadioButton14.Location = New System.Drawing.Point(133, 7)
        Me.RadioButton14.Name = "RadioButton14"
        Me.RadioButton14.Size = New System.Drawing.Size(39, 19)
        Me.RadioButton14.TabIndex = 1
        Me.RadioButton14.TabStop = True
        Me.RadioButton14.Tag = "D0005F0141"
        Me.RadioButton14.Text = "pa"
        Me.RadioButton14.UseVisualStyleBackColor = True
        '
        'Label68
        '
        Me.Label68.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label68.Location = New System.Drawing.Point(12, 297)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(411, 1)
        Me.Label68.TabIndex = 11
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.RadioButton2)
        Me.Panel1.Controls.Add(Me.Label58)
        Me.Panel1.Controls.Add(Me.RadioButton1)
        Me.Panel1.Location = New System.Drawing.Point(12, 20)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(411, 30)
        Me.Panel1.TabIndex = 0
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(233, 7)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(37, 19)
        Me.RadioButton2.TabIndex = 2
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Tag = "D0005F0124"
        Me.RadioButton2.Text = "°F"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(6, 9)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(109, 15)
        Me.Label58.TabIndex = 0
        Me.Label58.Tag = "D0005F0122"
        Me.Label58.Text = "Temperature Untis"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(133, 7)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(39, 19)
        Me.RadioButton1.TabIndex = 1
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Tag = "D0005F0123"
        Me.RadioButton1.Text = "°C"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.RadioButton11)
        Me.Panel6.Controls.Add(Me.Label69)
        Me.Panel6.Controls.Add(Me.RadioButton12)
        Me.Panel6.Location = New System.Drawing.Point(12, 258)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(411, 30)
        Me.Panel6.TabIndex = 10
        '
        'RadioButton11
        '
        Me.RadioButton11.AutoSize = True
        Me.RadioButton11.Location = New System.Drawing.Point(233, 7)
        Me.RadioButton11.Name = "RadioButton11"
        Me.RadioButton11.Size = New System.Drawing.Size(45, 19)
        Me.RadioButton11.TabIndex = 2
        Me.RadioButton11.TabStop = True
        Me.RadioButton11.Tag = "D0005F0139"
        Me.RadioButton11.Text = "cfm"
        Me.RadioButton11.UseVisualStyleBackColor = True
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Location = New System.Drawing.Point(6, 9)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(50, 15)
        Me.Label69.TabIndex = 0
        Me.Label69.Tag = "D0005F0137"
        Me.Label69.Text = "Air Flow"
        '
        'RadioButton12
        '
        Me.RadioButton12.AutoSize = True
        Me.RadioButton12.Checked = True
        Me.RadioButton12.Location = New System.Drawing.Point(133, 7)
        Me.RadioButton12.Name = "RadioButton12"
        Me.RadioButton12.Size = New System.Drawing.Size(67, 19)
        Me.RadioButton12.TabIndex = 1
        Me.RadioButton12.TabStop = True
        Me.RadioButton12.Tag = "D0005F0138"
        Me.RadioButton12.Text = "m3/min"
        Me.RadioButton12.UseVisualStyleBackColor = True
        '
        'Label66
        '
        Me.Label66.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label66.Location = New System.Drawing.Point(12, 249)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(411, 1)
        Me.Label66.TabIndex = 9
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.RadioButton9)
        Me.Panel5.Controls.Add(Me.Label67)
        Me.Panel5.Controls.Add(Me.RadioButton10)
        Me.Panel5.Location = New System.Drawing.Point(12, 210)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(411, 30)
        Me.Panel5.TabIndex = 8
        '
        'RadioButton9
        '
        Me.RadioButton9.AutoSize = True
        Me.RadioButton9.Location = New System.Drawing.Point(233, 7)
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.Size = New System.Drawing.Size(35, 19)
        Me.RadioButton9.TabIndex = 2
        Me.RadioButton9.TabStop = True
        Me.RadioButton9.Tag = "D0005F0136"
        Me.RadioButton9.Text = "lb"
        Me.RadioButton9.UseVisualStyleBackColor = True
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(6, 9)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(112, 15)
        Me.Label67.TabIndex = 0
        Me.Label67.Tag = "D0005F0134"
        Me.Label67.Text = "Refrigerant Charge"
        '
        'RadioButton10
        '
        Me.RadioButton10.AutoSize = True
        Me.RadioButton10.Checked = True
        Me.RadioButton10.Location = New System.Drawing.Point(133, 7)
        Me.RadioButton10.Name = "RadioButton10"
        Me.RadioButton10.Size = New System.Drawing.Size(38, 19)
        Me.RadioButton10.TabIndex = 1
        Me.RadioButton10.TabStop = True
        Me.RadioButton10.Tag = "D0005F0135"
        Me.RadioButton10.Text = "kg"
        Me.RadioButton10.UseVisualStyleBackColor = True
        '
        'Label64
        '
        Me.Label64.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label64.Location = New System.Drawing.Point(12, 201)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(411, 1)
        Me.Label64.TabIndex = 7
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.RadioButton7)
        Me.Panel4.Controls.Add(Me.Label65)
        Me.Panel4.Controls.Add(Me.RadioButton8)
        Me.Panel4.Location = New System.Drawing.Point(12, 162)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(411, 30)
        Me.Panel4.TabIndex = 6
        '
        'RadioButton7
        '
        Me.RadioButton7.AutoSize = True
        Me.RadioButton7.Location = New System.Drawing.Point(233, 7)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.Size = New System.Drawing.Size(48, 19)
        Me.RadioButton7.TabIndex = 2
        Me.RadioButton7.TabStop = True
        Me.RadioButton7.Tag = "D0005F0133"
        Me.RadioButton7.Text = "inch"
        Me.RadioButton7.UseVisualStyleBackColor = True
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Location = New System.Drawing.Point(6, 9)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(86, 15)
        Me.Label65.TabIndex = 0
        Me.Label65.Tag = "D0005F0131"
        Me.Label65.Text = "Pipe Diameter"
        '
        'RadioButton8
        '
        Me.RadioButton8.AutoSize = True
        Me.RadioButton8.Checked = True
        Me.RadioButton8.Location = New System.Drawing.Point(133, 7)
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.Size = New System.Drawing.Size(47, 19)
        Me.RadioButton8.TabIndex = 1
        Me.RadioButton8.TabStop = True
        Me.RadioButton8.Tag = "D0005F0132"
        Me.RadioButton8.Text = "mm"
        Me.RadioButton8.UseVisualStyleBackColor = True
        '
        'Label62
        '
        Me.Label62.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label62.Location = New System.Drawing.Point(12, 153)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(411, 1)
        Me.Label62.TabIndex = 5
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.RadioButton5)
        Me.Panel3.Controls.Add(Me.Label63)
        Me.Panel3.Controls.Add(Me.RadioButton6)
        Me.Panel3.Location = New System.Drawing.Point(12, 114)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(411, 30)
        Me.Panel3.TabIndex = 4
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(233, 7)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(31, 19)
        Me.RadioButton5.TabIndex = 2
        Me.RadioButton5.TabStop = True
        Me.RadioButton5.Tag = "D0005F0130"
        Me.RadioButton5.Text = "ft"
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(6, 9)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(76, 15)
        Me.Label63.TabIndex = 0
        Me.Label63.Tag = "D0005F0128"
        Me.Label63.Text = "Pipe Liength"
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Checked = True
        Me.RadioButton6.Location = New System.Drawing.Point(133, 7)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(36, 19)
        Me.RadioButton6.TabIndex = 1
        Me.RadioButton6.TabStop = True
        Me.RadioButton6.Tag = "D0005F0129"
        Me.RadioButton6.Text = "m"
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'Label60
        '
        Me.Label60.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label60.Location = New System.Drawing.Point(12, 105)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(411, 1)
        Me.Label60.TabIndex = 3
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.RadioButton3)
        Me.Panel2.Controls.Add(Me.Label61)
        Me.Panel2.Controls.Add(Me.RadioButton4)
        Me.Panel2.Location = New System.Drawing.Point(12, 66)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(411, 30)
        Me.Panel2.TabIndex = 2
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(233, 7)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(59, 19)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "BTU/h"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(6, 9)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(54, 15)
        Me.Label61.TabIndex = 0
        Me.Label61.Tag = "D0005F0125"
        Me.Label61.Text = "Capacity"
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Checked = True
        Me.RadioButton4.Location = New System.Drawing.Point(133, 7)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(42, 19)
        Me.RadioButton4.TabIndex = 1
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.Tag = "D0005F0126"
        Me.RadioButton4.Text = "kW"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'Label59
        '
        Me.Label59.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label59.Location = New System.Drawing.Point(12, 57)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(411, 1)
        Me.Label59.TabIndex = 1
        '
        '_unitMeasureGroupBox
        '
        Me._unitMeasureGroupBox.Controls.Add(Me._unitSettiongControl1)
        Me._unitMeasureGroupBox.Location = New System.Drawing.Point(6, 6)
        Me._unitMeasureGroupBox.Name = "_unitMeasureGroupBox"
        Me._unitMeasureGroupBox.Size = New System.Drawing.Size(435, 380)
        Me._unitMeasureGroupBox.TabIndex = 0
        Me._unitMeasureGroupBox.TabStop = False
        Me._unitMeasureGroupBox.Tag = "D0005F0121"
        Me._unitMeasureGroupBox.Text = "Unit of Measurement"
        '
        '_unitSettiongControl1
        '
        Me._unitSettiongControl1.Location = New System.Drawing.Point(9, 21)
        Me._unitSettiongControl1.Margin = New System.Windows.Forms.Padding(6, 4, 6, 6)
        Me._unitSettiongControl1.Name = "_unitSettiongControl1"
        Me._unitSettiongControl1.Size = New System.Drawing.Size(417, 350)
        Me._unitSettiongControl1.TabIndex = 0
        '
        '_commentTabPage
        '
        Me._commentTabPage.Controls.Add(Me._topviewGroupBox)
        Me._commentTabPage.Controls.Add(Me._drawingNameTextBox)
        Me._commentTabPage.Controls.Add(Me._drawingNameLabel)
        Me._commentTabPage.Controls.Add(Me.Panel9)
        Me._commentTabPage.Location = New System.Drawing.Point(4, 24)
        Me._commentTabPage.Name = "_commentTabPage"
        Me._commentTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._commentTabPage.Size = New System.Drawing.Size(924, 468)
        Me._commentTabPage.TabIndex = 7
        Me._commentTabPage.Tag = "D0081F0020"
        Me._commentTabPage.Text = "Comment"
        Me._commentTabPage.UseVisualStyleBackColor = True
        '
        '_topviewGroupBox
        '
        Me._topviewGroupBox.Controls.Add(Me._topviewColorGroupBox)
        Me._topviewGroupBox.Controls.Add(Me._resetTopviewButton)
        Me._topviewGroupBox.Location = New System.Drawing.Point(21, 168)
        Me._topviewGroupBox.Name = "_topviewGroupBox"
        Me._topviewGroupBox.Size = New System.Drawing.Size(303, 149)
        Me._topviewGroupBox.TabIndex = 7
        Me._topviewGroupBox.TabStop = False
        Me._topviewGroupBox.Tag = "D0005F0188"
        Me._topviewGroupBox.Text = "Topview settings"
        '
        '_topviewColorGroupBox
        '
        Me._topviewColorGroupBox.Controls.Add(Me._topviewLineColorLabel)
        Me._topviewColorGroupBox.Controls.Add(Me._selectTopviewLineColorButton)
        Me._topviewColorGroupBox.Controls.Add(Me._topviewLineColorPictureBox)
        Me._topviewColorGroupBox.Controls.Add(Me._topviewBackColoeLabel)
        Me._topviewColorGroupBox.Controls.Add(Me._selectTopviewBackColorButton)
        Me._topviewColorGroupBox.Controls.Add(Me._topviewBackColorPictureBox)
        Me._topviewColorGroupBox.Location = New System.Drawing.Point(15, 19)
        Me._topviewColorGroupBox.Name = "_topviewColorGroupBox"
        Me._topviewColorGroupBox.Size = New System.Drawing.Size(273, 84)
        Me._topviewColorGroupBox.TabIndex = 8
        Me._topviewColorGroupBox.TabStop = False
        Me._topviewColorGroupBox.Tag = "D0007F0006"
        Me._topviewColorGroupBox.Text = "Color"
        '
        '_topviewLineColorLabel
        '
        Me._topviewLineColorLabel.Location = New System.Drawing.Point(8, 52)
        Me._topviewLineColorLabel.Name = "_topviewLineColorLabel"
        Me._topviewLineColorLabel.Size = New System.Drawing.Size(113, 17)
        Me._topviewLineColorLabel.TabIndex = 11
        Me._topviewLineColorLabel.Tag = "D0005F0190"
        Me._topviewLineColorLabel.Text = "Line color :"
        Me._topviewLineColorLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_selectTopviewLineColorButton
        '
        Me._selectTopviewLineColorButton.Location = New System.Drawing.Point(152, 49)
        Me._selectTopviewLineColorButton.Name = "_selectTopviewLineColorButton"
        Me._selectTopviewLineColorButton.Size = New System.Drawing.Size(111, 23)
        Me._selectTopviewLineColorButton.TabIndex = 12
        Me._selectTopviewLineColorButton.Tag = "D0007F0007"
        Me._selectTopviewLineColorButton.Text = "Color selection..."
        Me._selectTopviewLineColorButton.UseVisualStyleBackColor = True
        '
        '_topviewLineColorPictureBox
        '
        Me._topviewLineColorPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._topviewLineColorPictureBox.Location = New System.Drawing.Point(124, 51)
        Me._topviewLineColorPictureBox.Name = "_topviewLineColorPictureBox"
        Me._topviewLineColorPictureBox.Size = New System.Drawing.Size(20, 19)
        Me._topviewLineColorPictureBox.TabIndex = 7
        Me._topviewLineColorPictureBox.TabStop = False
        '
        '_topviewBackColoeLabel
        '
        Me._topviewBackColoeLabel.Location = New System.Drawing.Point(8, 21)
        Me._topviewBackColoeLabel.Name = "_topviewBackColoeLabel"
        Me._topviewBackColoeLabel.Size = New System.Drawing.Size(113, 17)
        Me._topviewBackColoeLabel.TabIndex = 9
        Me._topviewBackColoeLabel.Tag = "D0005F0189"
        Me._topviewBackColoeLabel.Text = "Background color :"
        Me._topviewBackColoeLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_selectTopviewBackColorButton
        '
        Me._selectTopviewBackColorButton.Location = New System.Drawing.Point(152, 18)
        Me._selectTopviewBackColorButton.Name = "_selectTopviewBackColorButton"
        Me._selectTopviewBackColorButton.Size = New System.Drawing.Size(111, 23)
        Me._selectTopviewBackColorButton.TabIndex = 10
        Me._selectTopviewBackColorButton.Tag = "D0007F0007"
        Me._selectTopviewBackColorButton.Text = "Color selection..."
        Me._selectTopviewBackColorButton.UseVisualStyleBackColor = True
        '
        '_topviewBackColorPictureBox
        '
        Me._topviewBackColorPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._topviewBackColorPictureBox.Location = New System.Drawing.Point(124, 20)
        Me._topviewBackColorPictureBox.Name = "_topviewBackColorPictureBox"
        Me._topviewBackColorPictureBox.Size = New System.Drawing.Size(20, 19)
        Me._topviewBackColorPictureBox.TabIndex = 0
        Me._topviewBackColorPictureBox.TabStop = False
        '
        '_resetTopviewButton
        '
        Me._resetTopviewButton.Location = New System.Drawing.Point(154, 113)
        Me._resetTopviewButton.Name = "_resetTopviewButton"
        Me._resetTopviewButton.Size = New System.Drawing.Size(134, 23)
        Me._resetTopviewButton.TabIndex = 13
        Me._resetTopviewButton.Tag = "D0005F0083"
        Me._resetTopviewButton.Text = "Reset to Defaults"
        Me._resetTopviewButton.UseVisualStyleBackColor = True
        '
        '_drawingNameTextBox
        '
        Me._drawingNameTextBox.Location = New System.Drawing.Point(118, 116)
        Me._drawingNameTextBox.Name = "_drawingNameTextBox"
        Me._drawingNameTextBox.Size = New System.Drawing.Size(543, 21)
        Me._drawingNameTextBox.TabIndex = 6
        '
        '_drawingNameLabel
        '
        Me._drawingNameLabel.AutoSize = True
        Me._drawingNameLabel.Location = New System.Drawing.Point(18, 119)
        Me._drawingNameLabel.Name = "_drawingNameLabel"
        Me._drawingNameLabel.Size = New System.Drawing.Size(90, 15)
        Me._drawingNameLabel.TabIndex = 5
        Me._drawingNameLabel.Tag = "D0005F0027"
        Me._drawingNameLabel.Text = "Drawing Name"
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me._commentTextBox)
        Me.Panel9.Location = New System.Drawing.Point(21, 19)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(640, 70)
        Me.Panel9.TabIndex = 0
        '
        '_commentTextBox
        '
        Me._commentTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._commentTextBox.Location = New System.Drawing.Point(0, 0)
        Me._commentTextBox.Multiline = True
        Me._commentTextBox.Name = "_commentTextBox"
        Me._commentTextBox.Size = New System.Drawing.Size(640, 70)
        Me._commentTextBox.TabIndex = 1
        '
        '_systemNoteTabPage
        '
        Me._systemNoteTabPage.Controls.Add(Me._systemNoteTextBox)
        Me._systemNoteTabPage.Location = New System.Drawing.Point(4, 24)
        Me._systemNoteTabPage.Name = "_systemNoteTabPage"
        Me._systemNoteTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._systemNoteTabPage.Size = New System.Drawing.Size(924, 468)
        Me._systemNoteTabPage.TabIndex = 8
        Me._systemNoteTabPage.Tag = "D0081F0021"
        Me._systemNoteTabPage.Text = "System Note"
        Me._systemNoteTabPage.UseVisualStyleBackColor = True
        '
        '_systemNoteTextBox
        '
        Me._systemNoteTextBox.Location = New System.Drawing.Point(21, 19)
        Me._systemNoteTextBox.Multiline = True
        Me._systemNoteTextBox.Name = "_systemNoteTextBox"
        Me._systemNoteTextBox.Size = New System.Drawing.Size(513, 51)
        Me._systemNoteTextBox.TabIndex = 0
        Me._systemNoteTextBox.WordWrap = False
        '
        '_systemCheckTabPage
        '
        Me._systemCheckTabPage.Controls.Add(Me._ageGroup)
        Me._systemCheckTabPage.Controls.Add(Me.IsOutputCorrectionValueCheckBox)
        Me._systemCheckTabPage.Controls.Add(Me._safetyGroupBox)
        Me._systemCheckTabPage.Controls.Add(Me.GroupBox2)
        Me._systemCheckTabPage.Location = New System.Drawing.Point(4, 24)
        Me._systemCheckTabPage.Name = "_systemCheckTabPage"
        Me._systemCheckTabPage.Size = New System.Drawing.Size(924, 468)
        Me._systemCheckTabPage.TabIndex = 9
        Me._systemCheckTabPage.Tag = "D0005F0175"
        Me._systemCheckTabPage.Text = "System Check"
        Me._systemCheckTabPage.UseVisualStyleBackColor = True
        '
        '_ageGroup
        '
        Me._ageGroup.Controls.Add(Me._ageCombo)
        Me._ageGroup.Location = New System.Drawing.Point(370, 28)
        Me._ageGroup.Name = "_ageGroup"
        Me._ageGroup.Size = New System.Drawing.Size(173, 55)
        Me._ageGroup.TabIndex = 5
        Me._ageGroup.TabStop = False
        Me._ageGroup.Text = "System combination"
        Me._ageGroup.Visible = False
        '
        '_ageCombo
        '
        Me._ageCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._ageCombo.FormattingEnabled = True
        Me._ageCombo.Items.AddRange(New Object() {"only Newtype", "New and Old mixed ", "only Oldtype"})
        Me._ageCombo.Location = New System.Drawing.Point(10, 25)
        Me._ageCombo.Name = "_ageCombo"
        Me._ageCombo.Size = New System.Drawing.Size(150, 23)
        Me._ageCombo.TabIndex = 4
        '
        'IsOutputCorrectionValueCheckBox
        '
        Me.IsOutputCorrectionValueCheckBox.AutoSize = True
        Me.IsOutputCorrectionValueCheckBox.Location = New System.Drawing.Point(14, 198)
        Me.IsOutputCorrectionValueCheckBox.Name = "IsOutputCorrectionValueCheckBox"
        Me.IsOutputCorrectionValueCheckBox.Size = New System.Drawing.Size(155, 19)
        Me.IsOutputCorrectionValueCheckBox.TabIndex = 3
        Me.IsOutputCorrectionValueCheckBox.Tag = "D0005F0186"
        Me.IsOutputCorrectionValueCheckBox.Text = "Output Correction Value"
        Me.IsOutputCorrectionValueCheckBox.UseVisualStyleBackColor = True
        Me.IsOutputCorrectionValueCheckBox.Visible = False
        '
        '_safetyGroupBox
        '
        Me._safetyGroupBox.Controls.Add(Me._safetyLevelAcceptLabel)
        Me._safetyGroupBox.Controls.Add(Me._safetyLevel3RadioButton)
        Me._safetyGroupBox.Controls.Add(Me._safetyLevel2RadioButton)
        Me._safetyGroupBox.Controls.Add(Me._safetyLevel1RadioButton)
        Me._safetyGroupBox.Location = New System.Drawing.Point(6, 89)
        Me._safetyGroupBox.Name = "_safetyGroupBox"
        Me._safetyGroupBox.Size = New System.Drawing.Size(732, 103)
        Me._safetyGroupBox.TabIndex = 2
        Me._safetyGroupBox.TabStop = False
        Me._safetyGroupBox.Tag = "D0005F0178"
        Me._safetyGroupBox.Text = "Safety Factor"
        Me._safetyGroupBox.Visible = False
        '
        '_safetyLevelAcceptLabel
        '
        Me._safetyLevelAcceptLabel.AutoSize = True
        Me._safetyLevelAcceptLabel.Location = New System.Drawing.Point(24, 101)
        Me._safetyLevelAcceptLabel.Name = "_safetyLevelAcceptLabel"
        Me._safetyLevelAcceptLabel.Size = New System.Drawing.Size(122, 15)
        Me._safetyLevelAcceptLabel.TabIndex = 3
        Me._safetyLevelAcceptLabel.Tag = "D0005F0179"
        Me._safetyLevelAcceptLabel.Text = "SafetyMessageLabel"
        Me._safetyLevelAcceptLabel.Visible = False
        '
        '_safetyLevel3RadioButton
        '
        Me._safetyLevel3RadioButton.AutoSize = True
        Me._safetyLevel3RadioButton.Location = New System.Drawing.Point(27, 70)
        Me._safetyLevel3RadioButton.Name = "_safetyLevel3RadioButton"
        Me._safetyLevel3RadioButton.Size = New System.Drawing.Size(100, 19)
        Me._safetyLevel3RadioButton.TabIndex = 2
        Me._safetyLevel3RadioButton.TabStop = True
        Me._safetyLevel3RadioButton.Text = "Safety Level 3"
        Me._safetyLevel3RadioButton.UseVisualStyleBackColor = True
        '
        '_safetyLevel2RadioButton
        '
        Me._safetyLevel2RadioButton.AutoSize = True
        Me._safetyLevel2RadioButton.Location = New System.Drawing.Point(27, 45)
        Me._safetyLevel2RadioButton.Name = "_safetyLevel2RadioButton"
        Me._safetyLevel2RadioButton.Size = New System.Drawing.Size(100, 19)
        Me._safetyLevel2RadioButton.TabIndex = 1
        Me._safetyLevel2RadioButton.TabStop = True
        Me._safetyLevel2RadioButton.Text = "Safety Level 2"
        Me._safetyLevel2RadioButton.UseVisualStyleBackColor = True
        '
        '_safetyLevel1RadioButton
        '
        Me._safetyLevel1RadioButton.AutoSize = True
        Me._safetyLevel1RadioButton.Location = New System.Drawing.Point(27, 20)
        Me._safetyLevel1RadioButton.Name = "_safetyLevel1RadioButton"
        Me._safetyLevel1RadioButton.Size = New System.Drawing.Size(100, 19)
        Me._safetyLevel1RadioButton.TabIndex = 0
        Me._safetyLevel1RadioButton.TabStop = True
        Me._safetyLevel1RadioButton.Text = "Safety Level 1"
        Me._safetyLevel1RadioButton.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me._resetPipingLengthButton)
        Me.GroupBox2.Controls.Add(Me.IsPipingRuleCheckedCheckBox)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 9)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(322, 74)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        '
        '_resetPipingLengthButton
        '
        Me._resetPipingLengthButton.Location = New System.Drawing.Point(6, 44)
        Me._resetPipingLengthButton.Name = "_resetPipingLengthButton"
        Me._resetPipingLengthButton.Size = New System.Drawing.Size(211, 23)
        Me._resetPipingLengthButton.TabIndex = 1
        Me._resetPipingLengthButton.Tag = "D0005F0177"
        Me._resetPipingLengthButton.Text = "All piping length reset to Zero "
        Me._resetPipingLengthButton.UseVisualStyleBackColor = True
        '
        'IsPipingRuleCheckedCheckBox
        '
        Me.IsPipingRuleCheckedCheckBox.AutoSize = True
        Me.IsPipingRuleCheckedCheckBox.Location = New System.Drawing.Point(6, 19)
        Me.IsPipingRuleCheckedCheckBox.Name = "IsPipingRuleCheckedCheckBox"
        Me.IsPipingRuleCheckedCheckBox.Size = New System.Drawing.Size(128, 19)
        Me.IsPipingRuleCheckedCheckBox.TabIndex = 0
        Me.IsPipingRuleCheckedCheckBox.Tag = "D0005F0176"
        Me.IsPipingRuleCheckedCheckBox.Text = "Piping Rule Check"
        Me.IsPipingRuleCheckedCheckBox.UseVisualStyleBackColor = True
        '
        '_partsTab
        '
        Me._partsTab.Controls.Add(Me._sys_CombPanel)
        Me._partsTab.Controls.Add(Me._sys_LcRemtoePanel)
        Me._partsTab.Controls.Add(Me._sys_DxFSPanel)
        Me._partsTab.Controls.Add(Me._partsInfo11)
        Me._partsTab.Controls.Add(Me._partsInfo10)
        Me._partsTab.Controls.Add(Me._partsInfo8)
        Me._partsTab.Controls.Add(Me._partsInfo6)
        Me._partsTab.Controls.Add(Me._lcTypeGroupBox)
        Me._partsTab.Controls.Add(Me._partsInfo5)
        Me._partsTab.Controls.Add(Me._sys_SysTypeChkPanel)
        Me._partsTab.Controls.Add(Me._partsInfo4)
        Me._partsTab.Controls.Add(Me._sys_TypePanel)
        Me._partsTab.Controls.Add(Me._sys_TypeTitlePanel)
        Me._partsTab.Controls.Add(Me._sys_ACPanel)
        Me._partsTab.Controls.Add(Me._partsInfo2)
        Me._partsTab.Controls.Add(Me._sys_GasPanel)
        Me._partsTab.Controls.Add(Me._partsInfo1)
        Me._partsTab.Controls.Add(Me._partsInfo0)
        Me._partsTab.Location = New System.Drawing.Point(4, 24)
        Me._partsTab.Name = "_partsTab"
        Me._partsTab.Padding = New System.Windows.Forms.Padding(3)
        Me._partsTab.Size = New System.Drawing.Size(924, 468)
        Me._partsTab.TabIndex = 10
        Me._partsTab.Text = "Parts"
        Me._partsTab.UseVisualStyleBackColor = True
        '
        '_sys_CombPanel
        '
        Me._sys_CombPanel.Controls.Add(Me._sys_LcCombiGroup)
        Me._sys_CombPanel.Controls.Add(Me._sys_LcCombiLabel)
        Me._sys_CombPanel.Location = New System.Drawing.Point(201, 52)
        Me._sys_CombPanel.Margin = New System.Windows.Forms.Padding(0)
        Me._sys_CombPanel.Name = "_sys_CombPanel"
        Me._sys_CombPanel.Size = New System.Drawing.Size(239, 31)
        Me._sys_CombPanel.TabIndex = 64
        '
        '_sys_LcCombiGroup
        '
        Me._sys_LcCombiGroup.Controls.Add(Me._sys_LcCombiRadioDiffer)
        Me._sys_LcCombiGroup.Controls.Add(Me._sys_LcCombiRadioNormal)
        Me._sys_LcCombiGroup.Location = New System.Drawing.Point(85, -3)
        Me._sys_LcCombiGroup.Margin = New System.Windows.Forms.Padding(0)
        Me._sys_LcCombiGroup.Name = "_sys_LcCombiGroup"
        Me._sys_LcCombiGroup.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me._sys_LcCombiGroup.Size = New System.Drawing.Size(150, 30)
        Me._sys_LcCombiGroup.TabIndex = 3
        Me._sys_LcCombiGroup.TabStop = False
        '
        '_sys_LcCombiRadioDiffer
        '
        Me._sys_LcCombiRadioDiffer.AutoSize = True
        Me._sys_LcCombiRadioDiffer.Location = New System.Drawing.Point(79, 9)
        Me._sys_LcCombiRadioDiffer.Name = "_sys_LcCombiRadioDiffer"
        Me._sys_LcCombiRadioDiffer.Size = New System.Drawing.Size(54, 19)
        Me._sys_LcCombiRadioDiffer.TabIndex = 1
        Me._sys_LcCombiRadioDiffer.TabStop = True
        Me._sys_LcCombiRadioDiffer.Tag = "D0081F0042"
        Me._sys_LcCombiRadioDiffer.Text = "Differ"
        Me._sys_LcCombiRadioDiffer.UseVisualStyleBackColor = True
        '
        '_sys_LcCombiRadioNormal
        '
        Me._sys_LcCombiRadioNormal.AutoSize = True
        Me._sys_LcCombiRadioNormal.Location = New System.Drawing.Point(5, 9)
        Me._sys_LcCombiRadioNormal.Margin = New System.Windows.Forms.Padding(0)
        Me._sys_LcCombiRadioNormal.Name = "_sys_LcCombiRadioNormal"
        Me._sys_LcCombiRadioNormal.Size = New System.Drawing.Size(66, 19)
        Me._sys_LcCombiRadioNormal.TabIndex = 0
        Me._sys_LcCombiRadioNormal.TabStop = True
        Me._sys_LcCombiRadioNormal.Tag = "D0081F0041"
        Me._sys_LcCombiRadioNormal.Text = "Normal"
        Me._sys_LcCombiRadioNormal.UseVisualStyleBackColor = True
        '
        '_sys_LcCombiLabel
        '
        Me._sys_LcCombiLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._sys_LcCombiLabel.Location = New System.Drawing.Point(0, 0)
        Me._sys_LcCombiLabel.Name = "_sys_LcCombiLabel"
        Me._sys_LcCombiLabel.Size = New System.Drawing.Size(80, 31)
        Me._sys_LcCombiLabel.TabIndex = 2
        Me._sys_LcCombiLabel.Tag = "D0033F0010"
        Me._sys_LcCombiLabel.Text = "Combination"
        Me._sys_LcCombiLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_sys_LcRemtoePanel
        '
        Me._sys_LcRemtoePanel.Controls.Add(Me._lcRemoteLabel)
        Me._sys_LcRemtoePanel.Controls.Add(Me._lcRemoteGroup)
        Me._sys_LcRemtoePanel.Location = New System.Drawing.Point(202, 313)
        Me._sys_LcRemtoePanel.Name = "_sys_LcRemtoePanel"
        Me._sys_LcRemtoePanel.Size = New System.Drawing.Size(208, 48)
        Me._sys_LcRemtoePanel.TabIndex = 63
        '
        '_lcRemoteLabel
        '
        Me._lcRemoteLabel.AutoSize = True
        Me._lcRemoteLabel.Location = New System.Drawing.Point(3, 3)
        Me._lcRemoteLabel.Name = "_lcRemoteLabel"
        Me._lcRemoteLabel.Size = New System.Drawing.Size(108, 15)
        Me._lcRemoteLabel.TabIndex = 1
        Me._lcRemoteLabel.Tag = "D0045F0015"
        Me._lcRemoteLabel.Text = "Remote Controller"
        '
        '_lcRemoteGroup
        '
        Me._lcRemoteGroup.Controls.Add(Me._lcRemoteWirelessRadio)
        Me._lcRemoteGroup.Controls.Add(Me._lcRemoteWiredRadio)
        Me._lcRemoteGroup.Location = New System.Drawing.Point(12, 11)
        Me._lcRemoteGroup.Name = "_lcRemoteGroup"
        Me._lcRemoteGroup.Size = New System.Drawing.Size(180, 30)
        Me._lcRemoteGroup.TabIndex = 0
        Me._lcRemoteGroup.TabStop = False
        '
        '_lcRemoteWirelessRadio
        '
        Me._lcRemoteWirelessRadio.AutoSize = True
        Me._lcRemoteWirelessRadio.Location = New System.Drawing.Point(100, 9)
        Me._lcRemoteWirelessRadio.Name = "_lcRemoteWirelessRadio"
        Me._lcRemoteWirelessRadio.Size = New System.Drawing.Size(74, 19)
        Me._lcRemoteWirelessRadio.TabIndex = 1
        Me._lcRemoteWirelessRadio.TabStop = True
        Me._lcRemoteWirelessRadio.Tag = "D0081F0044"
        Me._lcRemoteWirelessRadio.Text = "Wireless"
        Me._lcRemoteWirelessRadio.UseVisualStyleBackColor = True
        '
        '_lcRemoteWiredRadio
        '
        Me._lcRemoteWiredRadio.AutoSize = True
        Me._lcRemoteWiredRadio.Location = New System.Drawing.Point(10, 9)
        Me._lcRemoteWiredRadio.Name = "_lcRemoteWiredRadio"
        Me._lcRemoteWiredRadio.Size = New System.Drawing.Size(57, 19)
        Me._lcRemoteWiredRadio.TabIndex = 0
        Me._lcRemoteWiredRadio.TabStop = True
        Me._lcRemoteWiredRadio.Tag = "D0081F0043"
        Me._lcRemoteWiredRadio.Text = "Wired"
        Me._lcRemoteWiredRadio.UseVisualStyleBackColor = True
        '
        '_sys_DxFSPanel
        '
        Me._sys_DxFSPanel.Controls.Add(Me._fsPanel)
        Me._sys_DxFSPanel.Controls.Add(Me._pnlDXSelect)
        Me._sys_DxFSPanel.Controls.Add(Me._pnlDxKitDDC)
        Me._sys_DxFSPanel.Location = New System.Drawing.Point(685, 214)
        Me._sys_DxFSPanel.Margin = New System.Windows.Forms.Padding(1)
        Me._sys_DxFSPanel.Name = "_sys_DxFSPanel"
        Me._sys_DxFSPanel.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me._sys_DxFSPanel.Size = New System.Drawing.Size(208, 135)
        Me._sys_DxFSPanel.TabIndex = 62
        '
        '_fsPanel
        '
        Me._fsPanel.Controls.Add(Me._fsSelectLabel)
        Me._fsPanel.Controls.Add(Me._fsUnitComboBox)
        Me._fsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._fsPanel.Location = New System.Drawing.Point(20, 90)
        Me._fsPanel.Name = "_fsPanel"
        Me._fsPanel.Padding = New System.Windows.Forms.Padding(3)
        Me._fsPanel.Size = New System.Drawing.Size(188, 45)
        Me._fsPanel.TabIndex = 56
        '
        '_fsSelectLabel
        '
        Me._fsSelectLabel.AutoSize = True
        Me._fsSelectLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._fsSelectLabel.Location = New System.Drawing.Point(3, 4)
        Me._fsSelectLabel.Name = "_fsSelectLabel"
        Me._fsSelectLabel.Size = New System.Drawing.Size(128, 15)
        Me._fsSelectLabel.TabIndex = 22
        Me._fsSelectLabel.Tag = "D0005F0054"
        Me._fsSelectLabel.Text = "Prioritize FlowSelector"
        '
        '_fsUnitComboBox
        '
        Me._fsUnitComboBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._fsUnitComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._fsUnitComboBox.FormattingEnabled = True
        Me._fsUnitComboBox.Location = New System.Drawing.Point(3, 19)
        Me._fsUnitComboBox.Name = "_fsUnitComboBox"
        Me._fsUnitComboBox.Size = New System.Drawing.Size(182, 23)
        Me._fsUnitComboBox.TabIndex = 0
        '
        '_pnlDXSelect
        '
        Me._pnlDXSelect.Controls.Add(Me._dxSelectLabel)
        Me._pnlDXSelect.Controls.Add(Me._dxSelectCombo)
        Me._pnlDXSelect.Dock = System.Windows.Forms.DockStyle.Top
        Me._pnlDXSelect.Location = New System.Drawing.Point(20, 45)
        Me._pnlDXSelect.Name = "_pnlDXSelect"
        Me._pnlDXSelect.Padding = New System.Windows.Forms.Padding(3)
        Me._pnlDXSelect.Size = New System.Drawing.Size(188, 45)
        Me._pnlDXSelect.TabIndex = 59
        '
        '_dxSelectLabel
        '
        Me._dxSelectLabel.AutoSize = True
        Me._dxSelectLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._dxSelectLabel.Location = New System.Drawing.Point(3, 4)
        Me._dxSelectLabel.Name = "_dxSelectLabel"
        Me._dxSelectLabel.Size = New System.Drawing.Size(63, 15)
        Me._dxSelectLabel.TabIndex = 11
        Me._dxSelectLabel.Text = "Dx-Coil I/F"
        '
        '_dxSelectCombo
        '
        Me._dxSelectCombo.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._dxSelectCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._dxSelectCombo.FormattingEnabled = True
        Me._dxSelectCombo.Items.AddRange(New Object() {"TCEU", "TCC"})
        Me._dxSelectCombo.Location = New System.Drawing.Point(3, 19)
        Me._dxSelectCombo.Name = "_dxSelectCombo"
        Me._dxSelectCombo.Size = New System.Drawing.Size(182, 23)
        Me._dxSelectCombo.TabIndex = 0
        '
        '_pnlDxKitDDC
        '
        Me._pnlDxKitDDC.Controls.Add(Me._lblDxKitDDC)
        Me._pnlDxKitDDC.Controls.Add(Me._cmbDxKitDDC)
        Me._pnlDxKitDDC.Dock = System.Windows.Forms.DockStyle.Top
        Me._pnlDxKitDDC.Location = New System.Drawing.Point(20, 0)
        Me._pnlDxKitDDC.Name = "_pnlDxKitDDC"
        Me._pnlDxKitDDC.Padding = New System.Windows.Forms.Padding(3)
        Me._pnlDxKitDDC.Size = New System.Drawing.Size(188, 45)
        Me._pnlDxKitDDC.TabIndex = 60
        Me._pnlDxKitDDC.Visible = False
        '
        '_lblDxKitDDC
        '
        Me._lblDxKitDDC.AutoSize = True
        Me._lblDxKitDDC.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._lblDxKitDDC.Location = New System.Drawing.Point(3, 4)
        Me._lblDxKitDDC.Name = "_lblDxKitDDC"
        Me._lblDxKitDDC.Size = New System.Drawing.Size(106, 15)
        Me._lblDxKitDDC.TabIndex = 25
        Me._lblDxKitDDC.Tag = "D0081F0056"
        Me._lblDxKitDDC.Text = "DDDDDCCCCCC"
        '
        '_cmbDxKitDDC
        '
        Me._cmbDxKitDDC.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._cmbDxKitDDC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbDxKitDDC.FormattingEnabled = True
        Me._cmbDxKitDDC.Location = New System.Drawing.Point(3, 19)
        Me._cmbDxKitDDC.Name = "_cmbDxKitDDC"
        Me._cmbDxKitDDC.Size = New System.Drawing.Size(182, 23)
        Me._cmbDxKitDDC.TabIndex = 0
        '
        '_partsInfo11
        '
        Me._partsInfo11.AutoSize = True
        Me._partsInfo11.Location = New System.Drawing.Point(609, 218)
        Me._partsInfo11.Name = "_partsInfo11"
        Me._partsInfo11.Size = New System.Drawing.Size(72, 30)
        Me._partsInfo11.TabIndex = 61
        Me._partsInfo11.Text = "優先Dx" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(HiAmbient)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        '_partsInfo10
        '
        Me._partsInfo10.AutoSize = True
        Me._partsInfo10.Location = New System.Drawing.Point(636, 278)
        Me._partsInfo10.Name = "_partsInfo10"
        Me._partsInfo10.Size = New System.Drawing.Size(45, 15)
        Me._partsInfo10.TabIndex = 58
        Me._partsInfo10.Text = "優先Dx"
        '
        '_partsInfo8
        '
        Me._partsInfo8.AutoSize = True
        Me._partsInfo8.Location = New System.Drawing.Point(635, 323)
        Me._partsInfo8.Name = "_partsInfo8"
        Me._partsInfo8.Size = New System.Drawing.Size(46, 15)
        Me._partsInfo8.TabIndex = 57
        Me._partsInfo8.Text = "優先FS"
        '
        '_partsInfo6
        '
        Me._partsInfo6.AutoSize = True
        Me._partsInfo6.Location = New System.Drawing.Point(107, 264)
        Me._partsInfo6.Name = "_partsInfo6"
        Me._partsInfo6.Size = New System.Drawing.Size(89, 15)
        Me._partsInfo6.TabIndex = 53
        Me._partsInfo6.Text = "LCスプリットタイプ"
        '
        '_lcTypeGroupBox
        '
        Me._lcTypeGroupBox.Controls.Add(Me._lcTwinRadio)
        Me._lcTypeGroupBox.Controls.Add(Me._lcWTwinRadio)
        Me._lcTypeGroupBox.Controls.Add(Me._lcTripleRadio)
        Me._lcTypeGroupBox.Controls.Add(Me._lcSingleRadio)
        Me._lcTypeGroupBox.Location = New System.Drawing.Point(201, 245)
        Me._lcTypeGroupBox.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me._lcTypeGroupBox.Name = "_lcTypeGroupBox"
        Me._lcTypeGroupBox.Size = New System.Drawing.Size(208, 65)
        Me._lcTypeGroupBox.TabIndex = 52
        Me._lcTypeGroupBox.TabStop = False
        Me._lcTypeGroupBox.Text = "Split type"
        Me._lcTypeGroupBox.Visible = False
        '
        '_lcTwinRadio
        '
        Me._lcTwinRadio.AutoSize = True
        Me._lcTwinRadio.Location = New System.Drawing.Point(102, 17)
        Me._lcTwinRadio.Name = "_lcTwinRadio"
        Me._lcTwinRadio.Size = New System.Drawing.Size(50, 19)
        Me._lcTwinRadio.TabIndex = 1
        Me._lcTwinRadio.Text = "Twin"
        Me._lcTwinRadio.UseVisualStyleBackColor = True
        '
        '_lcWTwinRadio
        '
        Me._lcWTwinRadio.AutoSize = True
        Me._lcWTwinRadio.Location = New System.Drawing.Point(102, 40)
        Me._lcWTwinRadio.Name = "_lcWTwinRadio"
        Me._lcWTwinRadio.Size = New System.Drawing.Size(90, 19)
        Me._lcWTwinRadio.TabIndex = 3
        Me._lcWTwinRadio.Text = "DoubleTwin"
        Me._lcWTwinRadio.UseVisualStyleBackColor = True
        '
        '_lcTripleRadio
        '
        Me._lcTripleRadio.AutoSize = True
        Me._lcTripleRadio.Location = New System.Drawing.Point(13, 40)
        Me._lcTripleRadio.Name = "_lcTripleRadio"
        Me._lcTripleRadio.Size = New System.Drawing.Size(56, 19)
        Me._lcTripleRadio.TabIndex = 2
        Me._lcTripleRadio.Text = "Triple"
        Me._lcTripleRadio.UseVisualStyleBackColor = True
        '
        '_lcSingleRadio
        '
        Me._lcSingleRadio.AutoSize = True
        Me._lcSingleRadio.Checked = True
        Me._lcSingleRadio.Location = New System.Drawing.Point(13, 17)
        Me._lcSingleRadio.Name = "_lcSingleRadio"
        Me._lcSingleRadio.Size = New System.Drawing.Size(60, 19)
        Me._lcSingleRadio.TabIndex = 0
        Me._lcSingleRadio.TabStop = True
        Me._lcSingleRadio.Text = "Single"
        Me._lcSingleRadio.UseVisualStyleBackColor = True
        '
        '_partsInfo5
        '
        Me._partsInfo5.AutoSize = True
        Me._partsInfo5.Location = New System.Drawing.Point(115, 214)
        Me._partsInfo5.Name = "_partsInfo5"
        Me._partsInfo5.Size = New System.Drawing.Size(80, 15)
        Me._partsInfo5.TabIndex = 51
        Me._partsInfo5.Text = "VRFタイプ選択"
        '
        '_sys_SysTypeChkPanel
        '
        Me._sys_SysTypeChkPanel.Controls.Add(Me._systemTypeGroupBox)
        Me._sys_SysTypeChkPanel.Location = New System.Drawing.Point(201, 207)
        Me._sys_SysTypeChkPanel.Name = "_sys_SysTypeChkPanel"
        Me._sys_SysTypeChkPanel.Padding = New System.Windows.Forms.Padding(1)
        Me._sys_SysTypeChkPanel.Size = New System.Drawing.Size(372, 31)
        Me._sys_SysTypeChkPanel.TabIndex = 50
        '
        '_systemTypeGroupBox
        '
        Me._systemTypeGroupBox.Controls.Add(Me._systemType3rdRadio)
        Me._systemTypeGroupBox.Controls.Add(Me._systemType2ndRadio)
        Me._systemTypeGroupBox.Controls.Add(Me._systemTypeStandard)
        Me._systemTypeGroupBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._systemTypeGroupBox.Location = New System.Drawing.Point(1, -4)
        Me._systemTypeGroupBox.Margin = New System.Windows.Forms.Padding(0)
        Me._systemTypeGroupBox.Name = "_systemTypeGroupBox"
        Me._systemTypeGroupBox.Size = New System.Drawing.Size(370, 30)
        Me._systemTypeGroupBox.TabIndex = 6
        Me._systemTypeGroupBox.TabStop = False
        Me._systemTypeGroupBox.Tag = ""
        '
        '_systemType3rdRadio
        '
        Me._systemType3rdRadio.AutoSize = True
        Me._systemType3rdRadio.Checked = True
        Me._systemType3rdRadio.Location = New System.Drawing.Point(252, 9)
        Me._systemType3rdRadio.Name = "_systemType3rdRadio"
        Me._systemType3rdRadio.Size = New System.Drawing.Size(125, 19)
        Me._systemType3rdRadio.TabIndex = 2
        Me._systemType3rdRadio.TabStop = True
        Me._systemType3rdRadio.Tag = ""
        Me._systemType3rdRadio.Text = "All Fresh Air Intake"
        Me._systemType3rdRadio.UseVisualStyleBackColor = True
        '
        '_systemType2ndRadio
        '
        Me._systemType2ndRadio.AutoSize = True
        Me._systemType2ndRadio.Checked = True
        Me._systemType2ndRadio.Location = New System.Drawing.Point(129, 9)
        Me._systemType2ndRadio.Name = "_systemType2ndRadio"
        Me._systemType2ndRadio.Size = New System.Drawing.Size(125, 19)
        Me._systemType2ndRadio.TabIndex = 1
        Me._systemType2ndRadio.TabStop = True
        Me._systemType2ndRadio.Tag = ""
        Me._systemType2ndRadio.Text = "All Fresh Air Intake"
        Me._systemType2ndRadio.UseVisualStyleBackColor = True
        '
        '_systemTypeStandard
        '
        Me._systemTypeStandard.AutoSize = True
        Me._systemTypeStandard.Checked = True
        Me._systemTypeStandard.Location = New System.Drawing.Point(5, 9)
        Me._systemTypeStandard.Name = "_systemTypeStandard"
        Me._systemTypeStandard.Size = New System.Drawing.Size(125, 19)
        Me._systemTypeStandard.TabIndex = 0
        Me._systemTypeStandard.TabStop = True
        Me._systemTypeStandard.Tag = ""
        Me._systemTypeStandard.Text = "All Fresh Air Intake"
        Me._systemTypeStandard.UseVisualStyleBackColor = True
        '
        '_partsInfo4
        '
        Me._partsInfo4.AutoSize = True
        Me._partsInfo4.Location = New System.Drawing.Point(100, 173)
        Me._partsInfo4.Name = "_partsInfo4"
        Me._partsInfo4.Size = New System.Drawing.Size(93, 15)
        Me._partsInfo4.TabIndex = 49
        Me._partsInfo4.Text = "Typeコンボボックス"
        '
        '_sys_TypePanel
        '
        Me._sys_TypePanel.Controls.Add(Me._typeComboBox)
        Me._sys_TypePanel.Location = New System.Drawing.Point(266, 169)
        Me._sys_TypePanel.Margin = New System.Windows.Forms.Padding(0)
        Me._sys_TypePanel.Name = "_sys_TypePanel"
        Me._sys_TypePanel.Padding = New System.Windows.Forms.Padding(3, 4, 3, 3)
        Me._sys_TypePanel.Size = New System.Drawing.Size(372, 31)
        Me._sys_TypePanel.TabIndex = 48
        '
        '_typeComboBox
        '
        Me._typeComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._typeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._typeComboBox.FormattingEnabled = True
        Me._typeComboBox.Location = New System.Drawing.Point(3, 4)
        Me._typeComboBox.Name = "_typeComboBox"
        Me._typeComboBox.Size = New System.Drawing.Size(366, 23)
        Me._typeComboBox.TabIndex = 4
        '
        '_sys_TypeTitlePanel
        '
        Me._sys_TypeTitlePanel.Controls.Add(Me._typeLabel)
        Me._sys_TypeTitlePanel.Location = New System.Drawing.Point(201, 169)
        Me._sys_TypeTitlePanel.Margin = New System.Windows.Forms.Padding(0)
        Me._sys_TypeTitlePanel.Name = "_sys_TypeTitlePanel"
        Me._sys_TypeTitlePanel.Padding = New System.Windows.Forms.Padding(1)
        Me._sys_TypeTitlePanel.Size = New System.Drawing.Size(58, 31)
        Me._sys_TypeTitlePanel.TabIndex = 46
        '
        '_typeLabel
        '
        Me._typeLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._typeLabel.Location = New System.Drawing.Point(1, 1)
        Me._typeLabel.Name = "_typeLabel"
        Me._typeLabel.Size = New System.Drawing.Size(56, 29)
        Me._typeLabel.TabIndex = 5
        Me._typeLabel.Tag = "D0005F0053"
        Me._typeLabel.Text = "Type"
        Me._typeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_sys_ACPanel
        '
        Me._sys_ACPanel.Controls.Add(Me._phaseGroup)
        Me._sys_ACPanel.Controls.Add(Me._acPowerLabel)
        Me._sys_ACPanel.Location = New System.Drawing.Point(201, 89)
    End Sub

End Class
