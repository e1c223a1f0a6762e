<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FanRotationSettingDialog
    Inherits VALVIRIO.SystemDrawing.Model.DialogBaseBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._okButton = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me._lowLabel = New System.Windows.Forms.Label
        Me._lowPlusLabel = New System.Windows.Forms.Label
        Me._mediumLabel = New System.Windows.Forms.Label
        Me._lowPlusHeatingNumUD = New System.Windows.Forms.NumericUpDown
        Me._lowPlusSensibleNumUD = New System.Windows.Forms.NumericUpDown
        Me._lowPlusCoolingNumUD = New System.Windows.Forms.NumericUpDown
        Me._mediumPlusLabel = New System.Windows.Forms.Label
        Me._mediumPlusHeatingNumUD = New System.Windows.Forms.NumericUpDown
        Me._mediumPlusSensibleNumUD = New System.Windows.Forms.NumericUpDown
        Me._mediumPlusCoolingNumUD = New System.Windows.Forms.NumericUpDown
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me._resetButton = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me._lowHeatingNumUD = New System.Windows.Forms.NumericUpDown
        Me._lowSensibleNumUD = New System.Windows.Forms.NumericUpDown
        Me._lowCoolingNumUD = New System.Windows.Forms.NumericUpDown
        Me._mediumHeatingNumUD = New System.Windows.Forms.NumericUpDown
        Me._mediumSensibleNumUD = New System.Windows.Forms.NumericUpDown
        Me._highHeatingNumUD = New System.Windows.Forms.NumericUpDown
        Me._mediumCoolingNumUD = New System.Windows.Forms.NumericUpDown
        Me._highSensibleNumUD = New System.Windows.Forms.NumericUpDown
        Me._highCoolingNumUD = New System.Windows.Forms.NumericUpDown
        Me.GroupBox1.SuspendLayout()
        CType(Me._lowPlusHeatingNumUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._lowPlusSensibleNumUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._lowPlusCoolingNumUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mediumPlusHeatingNumUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mediumPlusSensibleNumUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mediumPlusCoolingNumUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._lowHeatingNumUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._lowSensibleNumUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._lowCoolingNumUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mediumHeatingNumUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mediumSensibleNumUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._highHeatingNumUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mediumCoolingNumUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._highSensibleNumUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._highCoolingNumUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._okButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._okButton.Location = New System.Drawing.Point(237, 250)
        Me._okButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 1
        Me._okButton.Tag = "D0036F0011"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me._lowLabel)
        Me.GroupBox1.Controls.Add(Me._lowPlusLabel)
        Me.GroupBox1.Controls.Add(Me._mediumLabel)
        Me.GroupBox1.Controls.Add(Me._lowPlusHeatingNumUD)
        Me.GroupBox1.Controls.Add(Me._lowPlusSensibleNumUD)
        Me.GroupBox1.Controls.Add(Me._lowPlusCoolingNumUD)
        Me.GroupBox1.Controls.Add(Me._mediumPlusLabel)
        Me.GroupBox1.Controls.Add(Me._mediumPlusHeatingNumUD)
        Me.GroupBox1.Controls.Add(Me._mediumPlusSensibleNumUD)
        Me.GroupBox1.Controls.Add(Me._mediumPlusCoolingNumUD)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me._resetButton)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me._lowHeatingNumUD)
        Me.GroupBox1.Controls.Add(Me._lowSensibleNumUD)
        Me.GroupBox1.Controls.Add(Me._lowCoolingNumUD)
        Me.GroupBox1.Controls.Add(Me._mediumHeatingNumUD)
        Me.GroupBox1.Controls.Add(Me._mediumSensibleNumUD)
        Me.GroupBox1.Controls.Add(Me._highHeatingNumUD)
        Me.GroupBox1.Controls.Add(Me._mediumCoolingNumUD)
        Me.GroupBox1.Controls.Add(Me._highSensibleNumUD)
        Me.GroupBox1.Controls.Add(Me._highCoolingNumUD)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 9)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 0, 3, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(300, 232)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "D0036F0001"
        Me.GroupBox1.Text = "Fan Speed Coeffcients"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 36)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(33, 15)
        Me.Label5.TabIndex = 3
        Me.Label5.Tag = "D0036F0005"
        Me.Label5.Text = "High"
        '
        '_lowLabel
        '
        Me._lowLabel.AutoSize = True
        Me._lowLabel.Location = New System.Drawing.Point(6, 133)
        Me._lowLabel.Name = "_lowLabel"
        Me._lowLabel.Size = New System.Drawing.Size(30, 15)
        Me._lowLabel.TabIndex = 19
        Me._lowLabel.Tag = "D0036F0007"
        Me._lowLabel.Text = "Low"
        '
        '_lowPlusLabel
        '
        Me._lowPlusLabel.AutoSize = True
        Me._lowPlusLabel.Location = New System.Drawing.Point(6, 109)
        Me._lowPlusLabel.Name = "_lowPlusLabel"
        Me._lowPlusLabel.Size = New System.Drawing.Size(58, 15)
        Me._lowPlusLabel.TabIndex = 15
        Me._lowPlusLabel.Tag = "D0036F0013"
        Me._lowPlusLabel.Text = "Low Plus"
        '
        '_mediumLabel
        '
        Me._mediumLabel.AutoSize = True
        Me._mediumLabel.Location = New System.Drawing.Point(6, 85)
        Me._mediumLabel.Name = "_mediumLabel"
        Me._mediumLabel.Size = New System.Drawing.Size(51, 15)
        Me._mediumLabel.TabIndex = 11
        Me._mediumLabel.Tag = "D0036F0006"
        Me._mediumLabel.Text = "Medium"
        '
        '_lowPlusHeatingNumUD
        '
        Me._lowPlusHeatingNumUD.DecimalPlaces = 3
        Me._lowPlusHeatingNumUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._lowPlusHeatingNumUD.Location = New System.Drawing.Point(230, 108)
        Me._lowPlusHeatingNumUD.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._lowPlusHeatingNumUD.Name = "_lowPlusHeatingNumUD"
        Me._lowPlusHeatingNumUD.Size = New System.Drawing.Size(60, 21)
        Me._lowPlusHeatingNumUD.TabIndex = 18
        Me._lowPlusHeatingNumUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._lowPlusHeatingNumUD.Value = New Decimal(New Integer() {9, 0, 0, 65536})
        '
        '_lowPlusSensibleNumUD
        '
        Me._lowPlusSensibleNumUD.DecimalPlaces = 3
        Me._lowPlusSensibleNumUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._lowPlusSensibleNumUD.Location = New System.Drawing.Point(160, 108)
        Me._lowPlusSensibleNumUD.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._lowPlusSensibleNumUD.Name = "_lowPlusSensibleNumUD"
        Me._lowPlusSensibleNumUD.Size = New System.Drawing.Size(60, 21)
        Me._lowPlusSensibleNumUD.TabIndex = 17
        Me._lowPlusSensibleNumUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._lowPlusSensibleNumUD.Value = New Decimal(New Integer() {85, 0, 0, 131072})
        '
        '_lowPlusCoolingNumUD
        '
        Me._lowPlusCoolingNumUD.DecimalPlaces = 3
        Me._lowPlusCoolingNumUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._lowPlusCoolingNumUD.Location = New System.Drawing.Point(90, 108)
        Me._lowPlusCoolingNumUD.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._lowPlusCoolingNumUD.Name = "_lowPlusCoolingNumUD"
        Me._lowPlusCoolingNumUD.Size = New System.Drawing.Size(60, 21)
        Me._lowPlusCoolingNumUD.TabIndex = 16
        Me._lowPlusCoolingNumUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._lowPlusCoolingNumUD.Value = New Decimal(New Integer() {9, 0, 0, 65536})
        '
        '_mediumPlusLabel
        '
        Me._mediumPlusLabel.AutoSize = True
        Me._mediumPlusLabel.Location = New System.Drawing.Point(6, 60)
        Me._mediumPlusLabel.Name = "_mediumPlusLabel"
        Me._mediumPlusLabel.Size = New System.Drawing.Size(79, 15)
        Me._mediumPlusLabel.TabIndex = 7
        Me._mediumPlusLabel.Tag = "D0036F0012"
        Me._mediumPlusLabel.Text = "Medium Plus"
        '
        '_mediumPlusHeatingNumUD
        '
        Me._mediumPlusHeatingNumUD.DecimalPlaces = 3
        Me._mediumPlusHeatingNumUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._mediumPlusHeatingNumUD.Location = New System.Drawing.Point(230, 59)
        Me._mediumPlusHeatingNumUD.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._mediumPlusHeatingNumUD.Name = "_mediumPlusHeatingNumUD"
        Me._mediumPlusHeatingNumUD.Size = New System.Drawing.Size(60, 21)
        Me._mediumPlusHeatingNumUD.TabIndex = 10
        Me._mediumPlusHeatingNumUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._mediumPlusHeatingNumUD.Value = New Decimal(New Integer() {9, 0, 0, 65536})
        '
        '_mediumPlusSensibleNumUD
        '
        Me._mediumPlusSensibleNumUD.DecimalPlaces = 3
        Me._mediumPlusSensibleNumUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._mediumPlusSensibleNumUD.Location = New System.Drawing.Point(160, 59)
        Me._mediumPlusSensibleNumUD.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._mediumPlusSensibleNumUD.Name = "_mediumPlusSensibleNumUD"
        Me._mediumPlusSensibleNumUD.Size = New System.Drawing.Size(60, 21)
        Me._mediumPlusSensibleNumUD.TabIndex = 9
        Me._mediumPlusSensibleNumUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._mediumPlusSensibleNumUD.Value = New Decimal(New Integer() {85, 0, 0, 131072})
        '
        '_mediumPlusCoolingNumUD
        '
        Me._mediumPlusCoolingNumUD.DecimalPlaces = 3
        Me._mediumPlusCoolingNumUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._mediumPlusCoolingNumUD.Location = New System.Drawing.Point(90, 59)
        Me._mediumPlusCoolingNumUD.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._mediumPlusCoolingNumUD.Name = "_mediumPlusCoolingNumUD"
        Me._mediumPlusCoolingNumUD.Size = New System.Drawing.Size(60, 21)
        Me._mediumPlusCoolingNumUD.TabIndex = 8
        Me._mediumPlusCoolingNumUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._mediumPlusCoolingNumUD.Value = New Decimal(New Integer() {9, 0, 0, 65536})
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(32, 207)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(228, 15)
        Me.Label8.TabIndex = 25
        Me.Label8.Tag = "D0036F0010"
        Me.Label8.Text = "(Type CTRL+0 to reset a value to default)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(32, 190)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(238, 15)
        Me.Label1.TabIndex = 24
        Me.Label1.Tag = "D0036F0009"
        Me.Label1.Text = "(Numbers in brackets are project defaults)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(227, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 15)
        Me.Label4.TabIndex = 2
        Me.Label4.Tag = "D0036F0004"
        Me.Label4.Text = "Heating"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(157, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 15)
        Me.Label3.TabIndex = 1
        Me.Label3.Tag = "D0036F0003"
        Me.Label3.Text = "Sensible"
        '
        '_resetButton
        '
        Me._resetButton.Location = New System.Drawing.Point(89, 159)
        Me._resetButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._resetButton.Name = "_resetButton"
        Me._resetButton.Size = New System.Drawing.Size(201, 23)
        Me._resetButton.TabIndex = 23
        Me._resetButton.Tag = "D0036F0008"
        Me._resetButton.Text = "Reset to defaults"
        Me._resetButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(87, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 15)
        Me.Label2.TabIndex = 0
        Me.Label2.Tag = "D0036F0002"
        Me.Label2.Text = "Cooling"
        '
        '_lowHeatingNumUD
        '
        Me._lowHeatingNumUD.DecimalPlaces = 3
        Me._lowHeatingNumUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._lowHeatingNumUD.Location = New System.Drawing.Point(230, 132)
        Me._lowHeatingNumUD.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._lowHeatingNumUD.Name = "_lowHeatingNumUD"
        Me._lowHeatingNumUD.Size = New System.Drawing.Size(60, 21)
        Me._lowHeatingNumUD.TabIndex = 22
        Me._lowHeatingNumUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._lowHeatingNumUD.Value = New Decimal(New Integer() {8, 0, 0, 65536})
        '
        '_lowSensibleNumUD
        '
        Me._lowSensibleNumUD.DecimalPlaces = 3
        Me._lowSensibleNumUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._lowSensibleNumUD.Location = New System.Drawing.Point(160, 132)
        Me._lowSensibleNumUD.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._lowSensibleNumUD.Name = "_lowSensibleNumUD"
        Me._lowSensibleNumUD.Size = New System.Drawing.Size(60, 21)
        Me._lowSensibleNumUD.TabIndex = 21
        Me._lowSensibleNumUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._lowSensibleNumUD.Value = New Decimal(New Integer() {74, 0, 0, 131072})
        '
        '_lowCoolingNumUD
        '
        Me._lowCoolingNumUD.DecimalPlaces = 3
        Me._lowCoolingNumUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._lowCoolingNumUD.Location = New System.Drawing.Point(90, 132)
        Me._lowCoolingNumUD.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._lowCoolingNumUD.Name = "_lowCoolingNumUD"
        Me._lowCoolingNumUD.Size = New System.Drawing.Size(60, 21)
        Me._lowCoolingNumUD.TabIndex = 20
        Me._lowCoolingNumUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._lowCoolingNumUD.Value = New Decimal(New Integer() {8, 0, 0, 65536})
        '
        '_mediumHeatingNumUD
        '
        Me._mediumHeatingNumUD.DecimalPlaces = 3
        Me._mediumHeatingNumUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._mediumHeatingNumUD.Location = New System.Drawing.Point(230, 84)
        Me._mediumHeatingNumUD.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._mediumHeatingNumUD.Name = "_mediumHeatingNumUD"
        Me._mediumHeatingNumUD.Size = New System.Drawing.Size(60, 21)
        Me._mediumHeatingNumUD.TabIndex = 14
        Me._mediumHeatingNumUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._mediumHeatingNumUD.Value = New Decimal(New Integer() {9, 0, 0, 65536})
        '
        '_mediumSensibleNumUD
        '
        Me._mediumSensibleNumUD.DecimalPlaces = 3
        Me._mediumSensibleNumUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._mediumSensibleNumUD.Location = New System.Drawing.Point(160, 84)
        Me._mediumSensibleNumUD.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._mediumSensibleNumUD.Name = "_mediumSensibleNumUD"
        Me._mediumSensibleNumUD.Size = New System.Drawing.Size(60, 21)
        Me._mediumSensibleNumUD.TabIndex = 13
        Me._mediumSensibleNumUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._mediumSensibleNumUD.Value = New Decimal(New Integer() {85, 0, 0, 131072})
        '
        '_highHeatingNumUD
        '
        Me._highHeatingNumUD.DecimalPlaces = 3
        Me._highHeatingNumUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._highHeatingNumUD.Location = New System.Drawing.Point(230, 34)
        Me._highHeatingNumUD.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._highHeatingNumUD.Name = "_highHeatingNumUD"
        Me._highHeatingNumUD.Size = New System.Drawing.Size(60, 21)
        Me._highHeatingNumUD.TabIndex = 6
        Me._highHeatingNumUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._highHeatingNumUD.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        '_mediumCoolingNumUD
        '
        Me._mediumCoolingNumUD.DecimalPlaces = 3
        Me._mediumCoolingNumUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._mediumCoolingNumUD.Location = New System.Drawing.Point(90, 84)
        Me._mediumCoolingNumUD.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._mediumCoolingNumUD.Name = "_mediumCoolingNumUD"
        Me._mediumCoolingNumUD.Size = New System.Drawing.Size(60, 21)
        Me._mediumCoolingNumUD.TabIndex = 12
        Me._mediumCoolingNumUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._mediumCoolingNumUD.Value = New Decimal(New Integer() {9, 0, 0, 65536})
        '
        '_highSensibleNumUD
        '
        Me._highSensibleNumUD.DecimalPlaces = 3
        Me._highSensibleNumUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._highSensibleNumUD.Location = New System.Drawing.Point(160, 34)
        Me._highSensibleNumUD.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._highSensibleNumUD.Name = "_highSensibleNumUD"
        Me._highSensibleNumUD.Size = New System.Drawing.Size(60, 21)
        Me._highSensibleNumUD.TabIndex = 5
        Me._highSensibleNumUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._highSensibleNumUD.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        '_highCoolingNumUD
        '
        Me._highCoolingNumUD.DecimalPlaces = 3
        Me._highCoolingNumUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._highCoolingNumUD.Location = New System.Drawing.Point(90, 34)
        Me._highCoolingNumUD.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._highCoolingNumUD.Name = "_highCoolingNumUD"
        Me._highCoolingNumUD.Size = New System.Drawing.Size(60, 21)
        Me._highCoolingNumUD.TabIndex = 4
        Me._highCoolingNumUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._highCoolingNumUD.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'FanRotationSettingDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._okButton
        Me.ClientSize = New System.Drawing.Size(324, 281)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FanRotationSettingDialog"
        Me.Text = "Fan Speed Coeffcients"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me._lowPlusHeatingNumUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._lowPlusSensibleNumUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._lowPlusCoolingNumUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mediumPlusHeatingNumUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mediumPlusSensibleNumUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mediumPlusCoolingNumUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._lowHeatingNumUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._lowSensibleNumUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._lowCoolingNumUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mediumHeatingNumUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mediumSensibleNumUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._highHeatingNumUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mediumCoolingNumUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._highSensibleNumUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._highCoolingNumUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _highCoolingNumUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents _highSensibleNumUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents _mediumCoolingNumUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents _highHeatingNumUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents _mediumSensibleNumUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents _mediumHeatingNumUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents _lowCoolingNumUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents _lowSensibleNumUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents _lowHeatingNumUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents _resetButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents _mediumLabel As System.Windows.Forms.Label
    Friend WithEvents _lowLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents _lowPlusLabel As System.Windows.Forms.Label
    Friend WithEvents _lowPlusHeatingNumUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents _lowPlusSensibleNumUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents _lowPlusCoolingNumUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents _mediumPlusLabel As System.Windows.Forms.Label
    Friend WithEvents _mediumPlusHeatingNumUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents _mediumPlusSensibleNumUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents _mediumPlusCoolingNumUD As System.Windows.Forms.NumericUpDown
End Class
