<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainSPC_2

    'Dialog overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._tabControl = New System.Windows.Forms.TabControl()
        Me._settingTabPage = New System.Windows.Forms.TabPage()
        Me._chartTabPage = New System.Windows.Forms.TabPage()
        Me._graphPanel = New System.Windows.Forms.Panel()
        Me._countryLabel = New System.Windows.Forms.Label()
        Me._cityLabel = New System.Windows.Forms.Label()
        Me._heatingThermoOffLabel = New System.Windows.Forms.Label()
        Me._coolingThermoOffLabel = New System.Windows.Forms.Label()
        Me._firstHeatingLabel = New System.Windows.Forms.Label()
        Me._secondHeatingLabel = New System.Windows.Forms.Label()
        Me._coolingLabel = New System.Windows.Forms.Label()
        Me._secondCoolingLabel = New System.Windows.Forms.Label()
        Me._heatingRunTimeLabel = New System.Windows.Forms.Label()
        Me._coolingRunTimeLabel = New System.Windows.Forms.Label()
        Me._countryComboBox = New System.Windows.Forms.ComboBox()
        Me._cityComboBox = New System.Windows.Forms.ComboBox()
        Me._heatingThermoOffNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._coolingThermoOffNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._firstHeatingStartPicker = New System.Windows.Forms.DateTimePicker()
        Me._firstHeatingEndPicker = New System.Windows.Forms.DateTimePicker()
        Me._secondHeatingStartPicker = New System.Windows.Forms.DateTimePicker()
        Me._secondHeatingEndPicker = New System.Windows.Forms.DateTimePicker()
        Me._coolingStartPicker = New System.Windows.Forms.DateTimePicker()
        Me._coolingEndPicker = New System.Windows.Forms.DateTimePicker()
        Me._secondCoolingStartPicker = New System.Windows.Forms.DateTimePicker()
        Me._secondCoolingEndPicker = New System.Windows.Forms.DateTimePicker()
        Me._useCoolingCheckBox = New System.Windows.Forms.CheckBox()
        Me._useSecondCoolingCheckBox = New System.Windows.Forms.CheckBox()
        Me._heatingRunTimeDataGridView = New System.Windows.Forms.DataGridView()
        Me._coolingRunTimeDataGridView = New System.Windows.Forms.DataGridView()
        Me._calculateButton = New System.Windows.Forms.Button()
        Me._closeButton = New System.Windows.Forms.Button()
        Me._tabControl.SuspendLayout()
        Me._settingTabPage.SuspendLayout()
        Me._chartTabPage.SuspendLayout()
        CType(Me._heatingThermoOffNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._coolingThermoOffNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._heatingRunTimeDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._coolingRunTimeDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_tabControl
        '
        Me._tabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._tabControl.Controls.Add(Me._settingTabPage)
        Me._tabControl.Controls.Add(Me._chartTabPage)
        Me._tabControl.Location = New System.Drawing.Point(12, 12)
        Me._tabControl.Name = "_tabControl"
        Me._tabControl.SelectedIndex = 0
        Me._tabControl.Size = New System.Drawing.Size(860, 610)
        Me._tabControl.TabIndex = 0
        '
        '_settingTabPage
        '
        Me._settingTabPage.Controls.Add(Me._countryLabel)
        Me._settingTabPage.Controls.Add(Me._countryComboBox)
        Me._settingTabPage.Controls.Add(Me._cityLabel)
        Me._settingTabPage.Controls.Add(Me._cityComboBox)
        Me._settingTabPage.Controls.Add(Me._heatingThermoOffLabel)
        Me._settingTabPage.Controls.Add(Me._heatingThermoOffNumericUpDown)
        Me._settingTabPage.Controls.Add(Me._coolingThermoOffLabel)
        Me._settingTabPage.Controls.Add(Me._coolingThermoOffNumericUpDown)
        Me._settingTabPage.Controls.Add(Me._firstHeatingLabel)
        Me._settingTabPage.Controls.Add(Me._firstHeatingStartPicker)
        Me._settingTabPage.Controls.Add(Me._firstHeatingEndPicker)
        Me._settingTabPage.Controls.Add(Me._secondHeatingLabel)
        Me._settingTabPage.Controls.Add(Me._secondHeatingStartPicker)
        Me._settingTabPage.Controls.Add(Me._secondHeatingEndPicker)
        Me._settingTabPage.Controls.Add(Me._coolingLabel)
        Me._settingTabPage.Controls.Add(Me._coolingStartPicker)
        Me._settingTabPage.Controls.Add(Me._coolingEndPicker)
        Me._settingTabPage.Controls.Add(Me._secondCoolingLabel)
        Me._settingTabPage.Controls.Add(Me._secondCoolingStartPicker)
        Me._settingTabPage.Controls.Add(Me._secondCoolingEndPicker)
        Me._settingTabPage.Controls.Add(Me._useCoolingCheckBox)
        Me._settingTabPage.Controls.Add(Me._useSecondCoolingCheckBox)
        Me._settingTabPage.Controls.Add(Me._heatingRunTimeLabel)
        Me._settingTabPage.Controls.Add(Me._heatingRunTimeDataGridView)
        Me._settingTabPage.Controls.Add(Me._coolingRunTimeLabel)
        Me._settingTabPage.Controls.Add(Me._coolingRunTimeDataGridView)
        Me._settingTabPage.Controls.Add(Me._calculateButton)
        Me._settingTabPage.Location = New System.Drawing.Point(4, 24)
        Me._settingTabPage.Name = "_settingTabPage"
        Me._settingTabPage.Size = New System.Drawing.Size(852, 582)
        Me._settingTabPage.TabIndex = 0
        Me._settingTabPage.Tag = "D0066F0002"
        Me._settingTabPage.Text = "Setting"
        Me._settingTabPage.UseVisualStyleBackColor = True
        '
        '_chartTabPage
        '
        Me._chartTabPage.Controls.Add(Me._graphPanel)
        Me._chartTabPage.Location = New System.Drawing.Point(4, 24)
        Me._chartTabPage.Name = "_chartTabPage"
        Me._chartTabPage.Size = New System.Drawing.Size(852, 582)
        Me._chartTabPage.TabIndex = 1
        Me._chartTabPage.Tag = "D0066F0001"
        Me._chartTabPage.Text = "Seasonal Charts"
        Me._chartTabPage.UseVisualStyleBackColor = True
        '
        '_graphPanel
        '
        Me._graphPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._graphPanel.Location = New System.Drawing.Point(0, 0)
        Me._graphPanel.Name = "_graphPanel"
        Me._graphPanel.Size = New System.Drawing.Size(852, 582)
        Me._graphPanel.TabIndex = 0
        '
        '_countryLabel
        '
        Me._countryLabel.AutoSize = True
        Me._countryLabel.Location = New System.Drawing.Point(12, 13)
        Me._countryLabel.Name = "_countryLabel"
        Me._countryLabel.TabIndex = 0
        Me._countryLabel.Tag = "D0025F0013"
        Me._countryLabel.Text = "Country"
        '
        '_countryComboBox
        '
        Me._countryComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._countryComboBox.Location = New System.Drawing.Point(170, 10)
        Me._countryComboBox.Name = "_countryComboBox"
        Me._countryComboBox.Size = New System.Drawing.Size(160, 23)
        Me._countryComboBox.TabIndex = 1
        '
        '_cityLabel
        '
        Me._cityLabel.AutoSize = True
        Me._cityLabel.Location = New System.Drawing.Point(420, 13)
        Me._cityLabel.Name = "_cityLabel"
        Me._cityLabel.TabIndex = 2
        Me._cityLabel.Tag = "D0066F0003"
        Me._cityLabel.Text = "City"
        '
        '_cityComboBox
        '
        Me._cityComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cityComboBox.Location = New System.Drawing.Point(580, 10)
        Me._cityComboBox.Name = "_cityComboBox"
        Me._cityComboBox.Size = New System.Drawing.Size(160, 23)
        Me._cityComboBox.TabIndex = 3
        '
        '_heatingThermoOffLabel
        '
        Me._heatingThermoOffLabel.AutoSize = True
        Me._heatingThermoOffLabel.Location = New System.Drawing.Point(12, 41)
        Me._heatingThermoOffLabel.Name = "_heatingThermoOffLabel"
        Me._heatingThermoOffLabel.TabIndex = 4
        Me._heatingThermoOffLabel.Tag = "D0066F0042"
        Me._heatingThermoOffLabel.Text = "Thermo-off (Heating)"
        '
        '_heatingThermoOffNumericUpDown
        '
        Me._heatingThermoOffNumericUpDown.DecimalPlaces = 1
        Me._heatingThermoOffNumericUpDown.Location = New System.Drawing.Point(170, 38)
        Me._heatingThermoOffNumericUpDown.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me._heatingThermoOffNumericUpDown.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me._heatingThermoOffNumericUpDown.Name = "_heatingThermoOffNumericUpDown"
        Me._heatingThermoOffNumericUpDown.Size = New System.Drawing.Size(70, 23)
        Me._heatingThermoOffNumericUpDown.TabIndex = 5
        '
        '_coolingThermoOffLabel
        '
        Me._coolingThermoOffLabel.AutoSize = True
        Me._coolingThermoOffLabel.Location = New System.Drawing.Point(420, 41)
        Me._coolingThermoOffLabel.Name = "_coolingThermoOffLabel"
        Me._coolingThermoOffLabel.TabIndex = 6
        Me._coolingThermoOffLabel.Tag = "D0066F0043"
        Me._coolingThermoOffLabel.Text = "Thermo-off (Cooling)"
        '
        '_coolingThermoOffNumericUpDown
        '
        Me._coolingThermoOffNumericUpDown.DecimalPlaces = 1
        Me._coolingThermoOffNumericUpDown.Location = New System.Drawing.Point(580, 38)
        Me._coolingThermoOffNumericUpDown.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me._coolingThermoOffNumericUpDown.Minimum = New Decimal(New Integer() {50, 0, 0, -2147483648})
        Me._coolingThermoOffNumericUpDown.Name = "_coolingThermoOffNumericUpDown"
        Me._coolingThermoOffNumericUpDown.Size = New System.Drawing.Size(70, 23)
        Me._coolingThermoOffNumericUpDown.TabIndex = 7
        '
        '_firstHeatingLabel
        '
        Me._firstHeatingLabel.AutoSize = True
        Me._firstHeatingLabel.Location = New System.Drawing.Point(12, 69)
        Me._firstHeatingLabel.Name = "_firstHeatingLabel"
        Me._firstHeatingLabel.TabIndex = 8
        Me._firstHeatingLabel.Tag = "D0066F0004"
        Me._firstHeatingLabel.Text = "Heating period 1"
        '
        '_firstHeatingStartPicker
        '
        Me._firstHeatingStartPicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me._firstHeatingStartPicker.Location = New System.Drawing.Point(170, 66)
        Me._firstHeatingStartPicker.Name = "_firstHeatingStartPicker"
        Me._firstHeatingStartPicker.Size = New System.Drawing.Size(110, 23)
        Me._firstHeatingStartPicker.TabIndex = 9
        '
        '_firstHeatingEndPicker
        '
        Me._firstHeatingEndPicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me._firstHeatingEndPicker.Location = New System.Drawing.Point(290, 66)
        Me._firstHeatingEndPicker.Name = "_firstHeatingEndPicker"
        Me._firstHeatingEndPicker.Size = New System.Drawing.Size(110, 23)
        Me._firstHeatingEndPicker.TabIndex = 10
        '
        '_secondHeatingLabel
        '
        Me._secondHeatingLabel.AutoSize = True
        Me._secondHeatingLabel.Location = New System.Drawing.Point(420, 69)
        Me._secondHeatingLabel.Name = "_secondHeatingLabel"
        Me._secondHeatingLabel.TabIndex = 11
        Me._secondHeatingLabel.Tag = "D0066F0005"
        Me._secondHeatingLabel.Text = "Heating period 2"
        '
        '_secondHeatingStartPicker
        '
        Me._secondHeatingStartPicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me._secondHeatingStartPicker.Location = New System.Drawing.Point(580, 66)
        Me._secondHeatingStartPicker.Name = "_secondHeatingStartPicker"
        Me._secondHeatingStartPicker.Size = New System.Drawing.Size(110, 23)
        Me._secondHeatingStartPicker.TabIndex = 12
        '
        '_secondHeatingEndPicker
        '
        Me._secondHeatingEndPicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me._secondHeatingEndPicker.Location = New System.Drawing.Point(700, 66)
        Me._secondHeatingEndPicker.Name = "_secondHeatingEndPicker"
        Me._secondHeatingEndPicker.Size = New System.Drawing.Size(110, 23)
        Me._secondHeatingEndPicker.TabIndex = 13
        '
        '_coolingLabel
        '
        Me._coolingLabel.AutoSize = True
        Me._coolingLabel.Location = New System.Drawing.Point(12, 97)
        Me._coolingLabel.Name = "_coolingLabel"
        Me._coolingLabel.TabIndex = 14
        Me._coolingLabel.Tag = "D0066F0006"
        Me._coolingLabel.Text = "Cooling period"
        '
        '_coolingStartPicker
        '
        Me._coolingStartPicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me._coolingStartPicker.Location = New System.Drawing.Point(170, 94)
        Me._coolingStartPicker.Name = "_coolingStartPicker"
        Me._coolingStartPicker.Size = New System.Drawing.Size(110, 23)
        Me._coolingStartPicker.TabIndex = 15
        '
        '_coolingEndPicker
        '
        Me._coolingEndPicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me._coolingEndPicker.Location = New System.Drawing.Point(290, 94)
        Me._coolingEndPicker.Name = "_coolingEndPicker"
        Me._coolingEndPicker.Size = New System.Drawing.Size(110, 23)
        Me._coolingEndPicker.TabIndex = 16
        '
        '_secondCoolingLabel
        '
        Me._secondCoolingLabel.AutoSize = True
        Me._secondCoolingLabel.Location = New System.Drawing.Point(420, 97)
        Me._secondCoolingLabel.Name = "_secondCoolingLabel"
        Me._secondCoolingLabel.TabIndex = 17
        Me._secondCoolingLabel.Tag = "D0066F0007"
        Me._secondCoolingLabel.Text = "Cooling period 2"
        '
        '_secondCoolingStartPicker
        '
        Me._secondCoolingStartPicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me._secondCoolingStartPicker.Location = New System.Drawing.Point(580, 94)
        Me._secondCoolingStartPicker.Name = "_secondCoolingStartPicker"
        Me._secondCoolingStartPicker.Size = New System.Drawing.Size(110, 23)
        Me._secondCoolingStartPicker.TabIndex = 18
        '
        '_secondCoolingEndPicker
        '
        Me._secondCoolingEndPicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me._secondCoolingEndPicker.Location = New System.Drawing.Point(700, 94)
        Me._secondCoolingEndPicker.Name = "_secondCoolingEndPicker"
        Me._secondCoolingEndPicker.Size = New System.Drawing.Size(110, 23)
        Me._secondCoolingEndPicker.TabIndex = 19
        '
        '_useCoolingCheckBox
        '
        Me._useCoolingCheckBox.AutoSize = True
        Me._useCoolingCheckBox.Location = New System.Drawing.Point(12, 122)
        Me._useCoolingCheckBox.Name = "_useCoolingCheckBox"
        Me._useCoolingCheckBox.TabIndex = 20
        Me._useCoolingCheckBox.Tag = "D0066F0008"
        Me._useCoolingCheckBox.Text = "Use cooling"
        Me._useCoolingCheckBox.UseVisualStyleBackColor = True
        '
        '_useSecondCoolingCheckBox
        '
        Me._useSecondCoolingCheckBox.AutoSize = True
        Me._useSecondCoolingCheckBox.Location = New System.Drawing.Point(420, 122)
        Me._useSecondCoolingCheckBox.Name = "_useSecondCoolingCheckBox"
        Me._useSecondCoolingCheckBox.TabIndex = 21
        Me._useSecondCoolingCheckBox.Tag = "D0066F0009"
        Me._useSecondCoolingCheckBox.Text = "Use second cooling period"
        Me._useSecondCoolingCheckBox.UseVisualStyleBackColor = True
        '
        '_heatingRunTimeLabel
        '
        Me._heatingRunTimeLabel.AutoSize = True
        Me._heatingRunTimeLabel.Location = New System.Drawing.Point(12, 148)
        Me._heatingRunTimeLabel.Name = "_heatingRunTimeLabel"
        Me._heatingRunTimeLabel.TabIndex = 22
        Me._heatingRunTimeLabel.Tag = "D0066F0010"
        Me._heatingRunTimeLabel.Text = "Heating run times"
        '
        '_heatingRunTimeDataGridView
        '
        Me._heatingRunTimeDataGridView.AllowUserToAddRows = False
        Me._heatingRunTimeDataGridView.AllowUserToDeleteRows = False
        Me._heatingRunTimeDataGridView.AllowUserToResizeColumns = False
        Me._heatingRunTimeDataGridView.AllowUserToResizeRows = False
        Me._heatingRunTimeDataGridView.Location = New System.Drawing.Point(12, 166)
        Me._heatingRunTimeDataGridView.Name = "_heatingRunTimeDataGridView"
        Me._heatingRunTimeDataGridView.RowHeadersWidth = 70
        Me._heatingRunTimeDataGridView.Size = New System.Drawing.Size(828, 180)
        Me._heatingRunTimeDataGridView.TabIndex = 23
        '
        '_coolingRunTimeLabel
        '
        Me._coolingRunTimeLabel.AutoSize = True
        Me._coolingRunTimeLabel.Location = New System.Drawing.Point(12, 352)
        Me._coolingRunTimeLabel.Name = "_coolingRunTimeLabel"
        Me._coolingRunTimeLabel.TabIndex = 24
        Me._coolingRunTimeLabel.Tag = "D0066F0011"
        Me._coolingRunTimeLabel.Text = "Cooling run times"
        '
        '_coolingRunTimeDataGridView
        '
        Me._coolingRunTimeDataGridView.AllowUserToAddRows = False
        Me._coolingRunTimeDataGridView.AllowUserToDeleteRows = False
        Me._coolingRunTimeDataGridView.AllowUserToResizeColumns = False
        Me._coolingRunTimeDataGridView.AllowUserToResizeRows = False
        Me._coolingRunTimeDataGridView.Location = New System.Drawing.Point(12, 370)
        Me._coolingRunTimeDataGridView.Name = "_coolingRunTimeDataGridView"
        Me._coolingRunTimeDataGridView.RowHeadersWidth = 70
        Me._coolingRunTimeDataGridView.Size = New System.Drawing.Size(828, 180)
        Me._coolingRunTimeDataGridView.TabIndex = 25
        '
        '_calculateButton
        '
        Me._calculateButton.Location = New System.Drawing.Point(752, 556)
        Me._calculateButton.Name = "_calculateButton"
        Me._calculateButton.Size = New System.Drawing.Size(88, 23)
        Me._calculateButton.TabIndex = 26
        Me._calculateButton.Tag = "D0066F0012"
        Me._calculateButton.Text = "Calculate"
        Me._calculateButton.UseVisualStyleBackColor = True
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Location = New System.Drawing.Point(797, 630)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(75, 23)
        Me._closeButton.TabIndex = 1
        Me._closeButton.Tag = "D0001F0020"
        Me._closeButton.Text = "Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        'MainSPC_2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._closeButton
        Me.ClientSize = New System.Drawing.Size(884, 665)
        Me.Controls.Add(Me._tabControl)
        Me.Controls.Add(Me._closeButton)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimizeBox = False
        Me.Name = "MainSPC_2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "D0066F0000"
        Me.Text = "Seasonal Power Consumption"
        CType(Me._heatingThermoOffNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._coolingThermoOffNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._heatingRunTimeDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._coolingRunTimeDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me._chartTabPage.ResumeLayout(False)
        Me._settingTabPage.ResumeLayout(False)
        Me._settingTabPage.PerformLayout()
        Me._tabControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _tabControl As System.Windows.Forms.TabControl
    Friend WithEvents _settingTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _chartTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _graphPanel As System.Windows.Forms.Panel
    Friend WithEvents _countryLabel As System.Windows.Forms.Label
    Friend WithEvents _cityLabel As System.Windows.Forms.Label
    Friend WithEvents _heatingThermoOffLabel As System.Windows.Forms.Label
    Friend WithEvents _coolingThermoOffLabel As System.Windows.Forms.Label
    Friend WithEvents _firstHeatingLabel As System.Windows.Forms.Label
    Friend WithEvents _secondHeatingLabel As System.Windows.Forms.Label
    Friend WithEvents _coolingLabel As System.Windows.Forms.Label
    Friend WithEvents _secondCoolingLabel As System.Windows.Forms.Label
    Friend WithEvents _heatingRunTimeLabel As System.Windows.Forms.Label
    Friend WithEvents _coolingRunTimeLabel As System.Windows.Forms.Label
    Friend WithEvents _countryComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _cityComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _heatingThermoOffNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _coolingThermoOffNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _firstHeatingStartPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents _firstHeatingEndPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents _secondHeatingStartPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents _secondHeatingEndPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents _coolingStartPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents _coolingEndPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents _secondCoolingStartPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents _secondCoolingEndPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents _useCoolingCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _useSecondCoolingCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _heatingRunTimeDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents _coolingRunTimeDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents _calculateButton As System.Windows.Forms.Button
    Friend WithEvents _closeButton As System.Windows.Forms.Button
End Class
