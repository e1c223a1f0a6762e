Imports VALVIRIO.SystemDrawing.Model

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectDesignSystemDialog
    Inherits DialogBase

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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._bottomPanel = New System.Windows.Forms.Panel()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._topPanel = New System.Windows.Forms.Panel()
        Me._pnlBase = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me._pnlChkBx = New System.Windows.Forms.Panel()
        Me._heavyAntiCorrosionCheck = New System.Windows.Forms.CheckBox()
        Me._antiCorrosionCheckBox = New System.Windows.Forms.CheckBox()
        Me._coldRegionSpecCheckBox = New System.Windows.Forms.CheckBox()
        Me._coolOnlyCheckBox = New System.Windows.Forms.CheckBox()
        Me._pipeSizeDownCheckBox = New System.Windows.Forms.CheckBox()
        Me._RefrigerantSavingCheckBox = New System.Windows.Forms.CheckBox()
        Me._pnlRight = New System.Windows.Forms.Panel()
        Me._miniPowerLinePanel = New System.Windows.Forms.Panel()
        Me._miniPowerLineCombo = New System.Windows.Forms.ComboBox()
        Me._miniPowerLineLabel = New System.Windows.Forms.Label()
        Me._fsPnl = New System.Windows.Forms.Panel()
        Me._fsUnitComboBox = New System.Windows.Forms.ComboBox()
        Me._fsSelectLabel = New System.Windows.Forms.Label()
        Me._pnlDXSelect = New System.Windows.Forms.Panel()
        Me._dxSelectCombo = New System.Windows.Forms.ComboBox()
        Me._dxSelectLabel = New System.Windows.Forms.Label()
        Me._pnlDxKitDDC = New System.Windows.Forms.Panel()
        Me._cmbDxKitDDC = New System.Windows.Forms.ComboBox()
        Me._lblDxKitDDC = New System.Windows.Forms.Label()
        Me._pnlFloorGroupBox = New System.Windows.Forms.Panel()
        Me._safetyDeviceGroup = New System.Windows.Forms.GroupBox()
        Me._batteryKitCheck = New System.Windows.Forms.CheckBox()
        Me._leakDetectorCheck = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._layoutGroupBox = New System.Windows.Forms.GroupBox()
        Me._separateDrawing = New System.Windows.Forms.RadioButton()
        Me._singleDrawing = New System.Windows.Forms.RadioButton()
        Me._pnlSystemType = New System.Windows.Forms.Panel()
        Me._systemTypeGroupBox = New System.Windows.Forms.GroupBox()
        Me._systemType3rdRadio = New System.Windows.Forms.RadioButton()
        Me._systemType2ndRadio = New System.Windows.Forms.RadioButton()
        Me._systemTypeStandard = New System.Windows.Forms.RadioButton()
        Me._typeLabel = New System.Windows.Forms.Label()
        Me._typeComboBox = New System.Windows.Forms.ComboBox()
        Me._systemNameTextBox = New System.Windows.Forms.TextBox()
        Me.frequencyLabel = New System.Windows.Forms.Label()
        Me._bottomPanel.SuspendLayout()
        Me._topPanel.SuspendLayout()
        Me._pnlBase.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me._pnlChkBx.SuspendLayout()
        Me._pnlRight.SuspendLayout()
        Me._miniPowerLinePanel.SuspendLayout()
        Me._fsPnl.SuspendLayout()
        Me._pnlDXSelect.SuspendLayout()
        Me._pnlDxKitDDC.SuspendLayout()
        Me._pnlFloorGroupBox.SuspendLayout()
        Me._safetyDeviceGroup.SuspendLayout()
        Me._layoutGroupBox.SuspendLayout()
        Me._pnlSystemType.SuspendLayout()
        Me._systemTypeGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._cancelButton)
        Me._bottomPanel.Controls.Add(Me._okButton)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(0, 363)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(469, 38)
        Me._bottomPanel.TabIndex = 2
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._cancelButton.Location = New System.Drawing.Point(384, 9)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 7
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._okButton.Location = New System.Drawing.Point(301, 9)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 6
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_topPanel
        '
        Me._topPanel.Controls.Add(Me._pnlBase)
        Me._topPanel.Controls.Add(Me._typeLabel)
        Me._topPanel.Controls.Add(Me._typeComboBox)
        Me._topPanel.Controls.Add(Me._systemNameTextBox)
        Me._topPanel.Controls.Add(Me.frequencyLabel)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._topPanel.Location = New System.Drawing.Point(0, 0)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Size = New System.Drawing.Size(469, 363)
        Me._topPanel.TabIndex = 1
        '
        '_pnlBase
        '
        Me._pnlBase.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._pnlBase.Controls.Add(Me.TableLayoutPanel2)
        Me._pnlBase.Controls.Add(Me._pnlFloorGroupBox)
        Me._pnlBase.Controls.Add(Me._pnlSystemType)
        Me._pnlBase.Location = New System.Drawing.Point(16, 97)
        Me._pnlBase.Name = "_pnlBase"
        Me._pnlBase.Size = New System.Drawing.Size(445, 260)
        Me._pnlBase.TabIndex = 2
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel1, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 50)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.Padding = New System.Windows.Forms.Padding(1)
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 123.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(445, 125)
        Me.TableLayoutPanel2.TabIndex = 3
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 90.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 182.0!))
        Me.TableLayoutPanel1.Controls.Add(Me._pnlChkBx, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me._pnlRight, 2, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(4, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(437, 117)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        '_pnlChkBx
        '
        Me._pnlChkBx.Controls.Add(Me._heavyAntiCorrosionCheck)
        Me._pnlChkBx.Controls.Add(Me._antiCorrosionCheckBox)
        Me._pnlChkBx.Controls.Add(Me._coldRegionSpecCheckBox)
        Me._pnlChkBx.Controls.Add(Me._coolOnlyCheckBox)
        Me._pnlChkBx.Controls.Add(Me._pipeSizeDownCheckBox)
        Me._pnlChkBx.Controls.Add(Me._RefrigerantSavingCheckBox)
        Me._pnlChkBx.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pnlChkBx.Location = New System.Drawing.Point(3, 3)
        Me._pnlChkBx.Name = "_pnlChkBx"
        Me._pnlChkBx.Padding = New System.Windows.Forms.Padding(10, 3, 1, 1)
        Me._pnlChkBx.Size = New System.Drawing.Size(223, 111)
        Me._pnlChkBx.TabIndex = 0
        '
        '_heavyAntiCorrosionCheck
        '
        Me._heavyAntiCorrosionCheck.AutoSize = True
        Me._heavyAntiCorrosionCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me._heavyAntiCorrosionCheck.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._heavyAntiCorrosionCheck.Location = New System.Drawing.Point(10, 98)
        Me._heavyAntiCorrosionCheck.Name = "_heavyAntiCorrosionCheck"
        Me._heavyAntiCorrosionCheck.Size = New System.Drawing.Size(212, 19)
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
        Me._antiCorrosionCheckBox.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._antiCorrosionCheckBox.Location = New System.Drawing.Point(10, 79)
        Me._antiCorrosionCheckBox.Name = "_antiCorrosionCheckBox"
        Me._antiCorrosionCheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._antiCorrosionCheckBox.Size = New System.Drawing.Size(212, 19)
        Me._antiCorrosionCheckBox.TabIndex = 4
        Me._antiCorrosionCheckBox.Tag = "D0001F0549"
        Me._antiCorrosionCheckBox.Text = "Anti Corrosion"
        Me._antiCorrosionCheckBox.UseVisualStyleBackColor = True
        '
        '_coldRegionSpecCheckBox
        '
        Me._coldRegionSpecCheckBox.AutoSize = True
        Me._coldRegionSpecCheckBox.Dock = System.Windows.Forms.DockStyle.Top
        Me._coldRegionSpecCheckBox.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._coldRegionSpecCheckBox.Location = New System.Drawing.Point(10, 60)
        Me._coldRegionSpecCheckBox.Name = "_coldRegionSpecCheckBox"
        Me._coldRegionSpecCheckBox.Size = New System.Drawing.Size(212, 19)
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
        Me._coolOnlyCheckBox.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._coolOnlyCheckBox.Location = New System.Drawing.Point(10, 41)
        Me._coolOnlyCheckBox.Name = "_coolOnlyCheckBox"
        Me._coolOnlyCheckBox.Size = New System.Drawing.Size(212, 19)
        Me._coolOnlyCheckBox.TabIndex = 2
        Me._coolOnlyCheckBox.Tag = "D0081F0002"
        Me._coolOnlyCheckBox.Text = "Cooling Only"
        Me._coolOnlyCheckBox.UseVisualStyleBackColor = True
        '
        '_pipeSizeDownCheckBox
        '
        Me._pipeSizeDownCheckBox.AutoSize = True
        Me._pipeSizeDownCheckBox.Dock = System.Windows.Forms.DockStyle.Top
        Me._pipeSizeDownCheckBox.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._pipeSizeDownCheckBox.Location = New System.Drawing.Point(10, 22)
        Me._pipeSizeDownCheckBox.Name = "_pipeSizeDownCheckBox"
        Me._pipeSizeDownCheckBox.Size = New System.Drawing.Size(212, 19)
        Me._pipeSizeDownCheckBox.TabIndex = 1
        Me._pipeSizeDownCheckBox.Tag = "D0081F0029"
        Me._pipeSizeDownCheckBox.Text = "Piping sizedown "
        Me._pipeSizeDownCheckBox.UseVisualStyleBackColor = True
        '
        '_RefrigerantSavingCheckBox
        '
        Me._RefrigerantSavingCheckBox.AutoSize = True
        Me._RefrigerantSavingCheckBox.Dock = System.Windows.Forms.DockStyle.Top
        Me._RefrigerantSavingCheckBox.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._RefrigerantSavingCheckBox.Location = New System.Drawing.Point(10, 3)
        Me._RefrigerantSavingCheckBox.Name = "_RefrigerantSavingCheckBox"
        Me._RefrigerantSavingCheckBox.Size = New System.Drawing.Size(212, 19)
        Me._RefrigerantSavingCheckBox.TabIndex = 0
        Me._RefrigerantSavingCheckBox.Tag = ""
        Me._RefrigerantSavingCheckBox.Text = "Refrigerant Saving"
        Me._RefrigerantSavingCheckBox.UseVisualStyleBackColor = True
        '
        '_pnlRight
        '
        Me._pnlRight.Controls.Add(Me._miniPowerLinePanel)
        Me._pnlRight.Controls.Add(Me._fsPnl)
        Me._pnlRight.Controls.Add(Me._pnlDXSelect)
        Me._pnlRight.Controls.Add(Me._pnlDxKitDDC)
        Me._pnlRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pnlRight.Location = New System.Drawing.Point(257, 3)
        Me._pnlRight.Name = "_pnlRight"
        Me._pnlRight.Padding = New System.Windows.Forms.Padding(2)
        Me._pnlRight.Size = New System.Drawing.Size(177, 111)
        Me._pnlRight.TabIndex = 0
        '
        '_miniPowerLinePanel
        '
        Me._miniPowerLinePanel.Controls.Add(Me._miniPowerLineCombo)
        Me._miniPowerLinePanel.Controls.Add(Me._miniPowerLineLabel)
        Me._miniPowerLinePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._miniPowerLinePanel.Location = New System.Drawing.Point(2, 127)
        Me._miniPowerLinePanel.Name = "_miniPowerLinePanel"
        Me._miniPowerLinePanel.Padding = New System.Windows.Forms.Padding(1)
        Me._miniPowerLinePanel.Size = New System.Drawing.Size(173, 42)
        Me._miniPowerLinePanel.TabIndex = 2
        Me._miniPowerLinePanel.Visible = False
        '
        '_miniPowerLineCombo
        '
        Me._miniPowerLineCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me._miniPowerLineCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._miniPowerLineCombo.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._miniPowerLineCombo.FormattingEnabled = True
        Me._miniPowerLineCombo.Items.AddRange(New Object() {"標準", "室外機電源"})
        Me._miniPowerLineCombo.Location = New System.Drawing.Point(1, 16)
        Me._miniPowerLineCombo.Name = "_miniPowerLineCombo"
        Me._miniPowerLineCombo.Size = New System.Drawing.Size(171, 23)
        Me._miniPowerLineCombo.TabIndex = 1
        '
        '_miniPowerLineLabel
        '
        Me._miniPowerLineLabel.AutoSize = True
        Me._miniPowerLineLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me._miniPowerLineLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._miniPowerLineLabel.Location = New System.Drawing.Point(1, 1)
        Me._miniPowerLineLabel.Name = "_miniPowerLineLabel"
        Me._miniPowerLineLabel.Size = New System.Drawing.Size(55, 15)
        Me._miniPowerLineLabel.TabIndex = 0
        Me._miniPowerLineLabel.Tag = "D0001F0371"
        Me._miniPowerLineLabel.Text = "電源配線"
        '
        '_fsPnl
        '
        Me._fsPnl.Controls.Add(Me._fsUnitComboBox)
        Me._fsPnl.Controls.Add(Me._fsSelectLabel)
        Me._fsPnl.Dock = System.Windows.Forms.DockStyle.Top
        Me._fsPnl.Location = New System.Drawing.Point(2, 85)
        Me._fsPnl.Name = "_fsPnl"
        Me._fsPnl.Padding = New System.Windows.Forms.Padding(1)
        Me._fsPnl.Size = New System.Drawing.Size(173, 42)
        Me._fsPnl.TabIndex = 3
        '
        '_fsUnitComboBox
        '
        Me._fsUnitComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._fsUnitComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._fsUnitComboBox.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fsUnitComboBox.FormattingEnabled = True
        Me._fsUnitComboBox.Location = New System.Drawing.Point(1, 16)
        Me._fsUnitComboBox.Name = "_fsUnitComboBox"
        Me._fsUnitComboBox.Size = New System.Drawing.Size(171, 23)
        Me._fsUnitComboBox.TabIndex = 4
        '
        '_fsSelectLabel
        '
        Me._fsSelectLabel.AutoSize = True
        Me._fsSelectLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me._fsSelectLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fsSelectLabel.Location = New System.Drawing.Point(1, 1)
        Me._fsSelectLabel.Margin = New System.Windows.Forms.Padding(3)
        Me._fsSelectLabel.Name = "_fsSelectLabel"
        Me._fsSelectLabel.Size = New System.Drawing.Size(137, 15)
        Me._fsSelectLabel.TabIndex = 58
        Me._fsSelectLabel.Tag = "D0005F0054"
        Me._fsSelectLabel.Text = "Prioritize FlowSelector"
        '
        '_pnlDXSelect
        '
        Me._pnlDXSelect.Controls.Add(Me._dxSelectCombo)
        Me._pnlDXSelect.Controls.Add(Me._dxSelectLabel)
        Me._pnlDXSelect.Dock = System.Windows.Forms.DockStyle.Top
        Me._pnlDXSelect.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._pnlDXSelect.Location = New System.Drawing.Point(2, 44)
        Me._pnlDXSelect.Name = "_pnlDXSelect"
        Me._pnlDXSelect.Padding = New System.Windows.Forms.Padding(1)
        Me._pnlDXSelect.Size = New System.Drawing.Size(173, 41)
        Me._pnlDXSelect.TabIndex = 1
        Me._pnlDXSelect.Visible = False
        '
        '_dxSelectCombo
        '
        Me._dxSelectCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me._dxSelectCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._dxSelectCombo.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._dxSelectCombo.FormattingEnabled = True
        Me._dxSelectCombo.Items.AddRange(New Object() {"TCEU", "TCC"})
        Me._dxSelectCombo.Location = New System.Drawing.Point(1, 16)
        Me._dxSelectCombo.Name = "_dxSelectCombo"
        Me._dxSelectCombo.Size = New System.Drawing.Size(171, 23)
        Me._dxSelectCombo.TabIndex = 12
        '
        '_dxSelectLabel
        '
        Me._dxSelectLabel.AutoSize = True
        Me._dxSelectLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me._dxSelectLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._dxSelectLabel.Location = New System.Drawing.Point(1, 1)
        Me._dxSelectLabel.Name = "_dxSelectLabel"
        Me._dxSelectLabel.Size = New System.Drawing.Size(70, 15)
        Me._dxSelectLabel.TabIndex = 11
        Me._dxSelectLabel.Text = "Dx-Coil I/F"
        '
        '_pnlDxKitDDC
        '
        Me._pnlDxKitDDC.Controls.Add(Me._cmbDxKitDDC)
        Me._pnlDxKitDDC.Controls.Add(Me._lblDxKitDDC)
        Me._pnlDxKitDDC.Dock = System.Windows.Forms.DockStyle.Top
        Me._pnlDxKitDDC.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._pnlDxKitDDC.Location = New System.Drawing.Point(2, 2)
        Me._pnlDxKitDDC.Name = "_pnlDxKitDDC"
        Me._pnlDxKitDDC.Padding = New System.Windows.Forms.Padding(1)
        Me._pnlDxKitDDC.Size = New System.Drawing.Size(173, 42)
        Me._pnlDxKitDDC.TabIndex = 0
        Me._pnlDxKitDDC.Visible = False
        '
        '_cmbDxKitDDC
        '
        Me._cmbDxKitDDC.Dock = System.Windows.Forms.DockStyle.Fill
        Me._cmbDxKitDDC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbDxKitDDC.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._cmbDxKitDDC.FormattingEnabled = True
        Me._cmbDxKitDDC.Location = New System.Drawing.Point(1, 16)
        Me._cmbDxKitDDC.Name = "_cmbDxKitDDC"
        Me._cmbDxKitDDC.Size = New System.Drawing.Size(171, 23)
        Me._cmbDxKitDDC.TabIndex = 26
        '
        '_lblDxKitDDC
        '
        Me._lblDxKitDDC.AutoSize = True
        Me._lblDxKitDDC.Dock = System.Windows.Forms.DockStyle.Top
        Me._lblDxKitDDC.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._lblDxKitDDC.Location = New System.Drawing.Point(1, 1)
        Me._lblDxKitDDC.Name = "_lblDxKitDDC"
        Me._lblDxKitDDC.Size = New System.Drawing.Size(129, 15)
        Me._lblDxKitDDC.TabIndex = 25
        Me._lblDxKitDDC.Tag = "D0081F0056"
        Me._lblDxKitDDC.Text = "Dx kit ( DDC )  Mode"
        '
        '_pnlFloorGroupBox
        '
        Me._pnlFloorGroupBox.Controls.Add(Me._safetyDeviceGroup)
        Me._pnlFloorGroupBox.Controls.Add(Me._layoutGroupBox)
        Me._pnlFloorGroupBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._pnlFloorGroupBox.Location = New System.Drawing.Point(0, 175)
        Me._pnlFloorGroupBox.Name = "_pnlFloorGroupBox"
        Me._pnlFloorGroupBox.Padding = New System.Windows.Forms.Padding(4)
        Me._pnlFloorGroupBox.Size = New System.Drawing.Size(445, 85)
        Me._pnlFloorGroupBox.TabIndex = 4
        '
        '_safetyDeviceGroup
        '
        Me._safetyDeviceGroup.Controls.Add(Me._batteryKitCheck)
        Me._safetyDeviceGroup.Controls.Add(Me._leakDetectorCheck)
        Me._safetyDeviceGroup.Controls.Add(Me.Label1)
        Me._safetyDeviceGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._safetyDeviceGroup.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._safetyDeviceGroup.Location = New System.Drawing.Point(4, 44)
        Me._safetyDeviceGroup.Name = "_safetyDeviceGroup"
        Me._safetyDeviceGroup.Size = New System.Drawing.Size(437, 37)
        Me._safetyDeviceGroup.TabIndex = 7
        Me._safetyDeviceGroup.TabStop = False
        Me._safetyDeviceGroup.Tag = ""
        '
        '_batteryKitCheck
        '
        Me._batteryKitCheck.AutoSize = True
        Me._batteryKitCheck.Location = New System.Drawing.Point(296, 13)
        Me._batteryKitCheck.Name = "_batteryKitCheck"
        Me._batteryKitCheck.Size = New System.Drawing.Size(61, 19)
        Me._batteryKitCheck.TabIndex = 2
        Me._batteryKitCheck.Tag = "D0005F0206"
        Me._batteryKitCheck.Text = "Bat Kit"
        Me._batteryKitCheck.UseVisualStyleBackColor = True
        Me._batteryKitCheck.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_leakDetectorCheck
        '
        Me._leakDetectorCheck.AutoSize = True
        Me._leakDetectorCheck.Location = New System.Drawing.Point(158, 13)
        Me._leakDetectorCheck.Name = "_leakDetectorCheck"
        Me._leakDetectorCheck.Size = New System.Drawing.Size(51, 19)
        Me._leakDetectorCheck.TabIndex = 1
        Me._leakDetectorCheck.Tag = "D0001F1385"
        Me._leakDetectorCheck.Text = "L. D."
        Me._leakDetectorCheck.UseVisualStyleBackColor = True
        Me._leakDetectorCheck.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Tag = "D0005F0218"
        Me.Label1.Text = "Auto Safe Dev."
        '
        '_layoutGroupBox
        '
        Me._layoutGroupBox.Controls.Add(Me._separateDrawing)
        Me._layoutGroupBox.Controls.Add(Me._singleDrawing)
        Me._layoutGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me._layoutGroupBox.Location = New System.Drawing.Point(4, 4)
        Me._layoutGroupBox.Name = "_layoutGroupBox"
        Me._layoutGroupBox.Size = New System.Drawing.Size(437, 37)
        Me._layoutGroupBox.TabIndex = 5
        Me._layoutGroupBox.TabStop = False
        Me._layoutGroupBox.Tag = ""
        '
        '_separateDrawing
        '
        Me._separateDrawing.AutoSize = True
        Me._separateDrawing.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._separateDrawing.Location = New System.Drawing.Point(190, 12)
        Me._separateDrawing.Name = "_separateDrawing"
        Me._separateDrawing.Size = New System.Drawing.Size(244, 19)
        Me._separateDrawing.TabIndex = 1
        Me._separateDrawing.Tag = "D0005F0163"
        Me._separateDrawing.Text = "Separate Drawing for individual floors"
        Me._separateDrawing.UseVisualStyleBackColor = True
        '
        '_singleDrawing
        '
        Me._singleDrawing.AutoSize = True
        Me._singleDrawing.Checked = True
        Me._singleDrawing.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._singleDrawing.Location = New System.Drawing.Point(8, 12)
        Me._singleDrawing.Name = "_singleDrawing"
        Me._singleDrawing.Size = New System.Drawing.Size(185, 19)
        Me._singleDrawing.TabIndex = 0
        Me._singleDrawing.TabStop = True
        Me._singleDrawing.Tag = "D0005F0162"
        Me._singleDrawing.Text = "Single Drawing for all floors"
        Me._singleDrawing.UseVisualStyleBackColor = True
        '
        '_pnlSystemType
        '
        Me._pnlSystemType.Controls.Add(Me._systemTypeGroupBox)
        Me._pnlSystemType.Dock = System.Windows.Forms.DockStyle.Top
        Me._pnlSystemType.Location = New System.Drawing.Point(0, 0)
        Me._pnlSystemType.Name = "_pnlSystemType"
        Me._pnlSystemType.Padding = New System.Windows.Forms.Padding(4)
        Me._pnlSystemType.Size = New System.Drawing.Size(445, 50)
        Me._pnlSystemType.TabIndex = 0
        '
        '_systemTypeGroupBox
        '
        Me._systemTypeGroupBox.Controls.Add(Me._systemType3rdRadio)
        Me._systemTypeGroupBox.Controls.Add(Me._systemType2ndRadio)
        Me._systemTypeGroupBox.Controls.Add(Me._systemTypeStandard)
        Me._systemTypeGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me._systemTypeGroupBox.Location = New System.Drawing.Point(4, 4)
        Me._systemTypeGroupBox.Name = "_systemTypeGroupBox"
        Me._systemTypeGroupBox.Size = New System.Drawing.Size(437, 40)
        Me._systemTypeGroupBox.TabIndex = 0
        Me._systemTypeGroupBox.TabStop = False
        Me._systemTypeGroupBox.Tag = ""
        '
        '_systemType3rdRadio
        '
        Me._systemType3rdRadio.AutoSize = True
        Me._systemType3rdRadio.Checked = True
        Me._systemType3rdRadio.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._systemType3rdRadio.Location = New System.Drawing.Point(212, 14)
        Me._systemType3rdRadio.Name = "_systemType3rdRadio"
        Me._systemType3rdRadio.Size = New System.Drawing.Size(137, 19)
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
        Me._systemType2ndRadio.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._systemType2ndRadio.Location = New System.Drawing.Point(101, 14)
        Me._systemType2ndRadio.Name = "_systemType2ndRadio"
        Me._systemType2ndRadio.Size = New System.Drawing.Size(96, 19)
        Me._systemType2ndRadio.TabIndex = 1
        Me._systemType2ndRadio.TabStop = True
        Me._systemType2ndRadio.Tag = ""
        Me._systemType2ndRadio.Text = "Dxkit (DDC)"
        Me._systemType2ndRadio.UseVisualStyleBackColor = True
        '
        '_systemTypeStandard
        '
        Me._systemTypeStandard.AutoSize = True
        Me._systemTypeStandard.Checked = True
        Me._systemTypeStandard.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._systemTypeStandard.Location = New System.Drawing.Point(8, 14)
        Me._systemTypeStandard.Name = "_systemTypeStandard"
        Me._systemTypeStandard.Size = New System.Drawing.Size(78, 19)
        Me._systemTypeStandard.TabIndex = 0
        Me._systemTypeStandard.TabStop = True
        Me._systemTypeStandard.Tag = ""
        Me._systemTypeStandard.Text = "Standard"
        Me._systemTypeStandard.UseVisualStyleBackColor = True
        '
        '_typeLabel
        '
        Me._typeLabel.AutoSize = True
        Me._typeLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._typeLabel.Location = New System.Drawing.Point(17, 55)
        Me._typeLabel.Name = "_typeLabel"
        Me._typeLabel.Size = New System.Drawing.Size(35, 15)
        Me._typeLabel.TabIndex = 56
        Me._typeLabel.Tag = "D0005F0053"
        Me._typeLabel.Text = "Type"
        '
        '_typeComboBox
        '
        Me._typeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._typeComboBox.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._typeComboBox.FormattingEnabled = True
        Me._typeComboBox.Location = New System.Drawing.Point(20, 73)
        Me._typeComboBox.Name = "_typeComboBox"
        Me._typeComboBox.Size = New System.Drawing.Size(430, 23)
        Me._typeComboBox.TabIndex = 1
        '
        '_systemNameTextBox
        '
        Me._systemNameTextBox.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._systemNameTextBox.Location = New System.Drawing.Point(20, 27)
        Me._systemNameTextBox.Name = "_systemNameTextBox"
        Me._systemNameTextBox.Size = New System.Drawing.Size(430, 23)
        Me._systemNameTextBox.TabIndex = 0
        '
        'frequencyLabel
        '
        Me.frequencyLabel.AutoSize = True
        Me.frequencyLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frequencyLabel.Location = New System.Drawing.Point(17, 9)
        Me.frequencyLabel.Name = "frequencyLabel"
        Me.frequencyLabel.Size = New System.Drawing.Size(42, 15)
        Me.frequencyLabel.TabIndex = 52
        Me.frequencyLabel.Tag = "D0005F0051"
        Me.frequencyLabel.Text = "Name"
        '
        'SelectDesignSystemDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(469, 401)
        Me.Controls.Add(Me._topPanel)
        Me.Controls.Add(Me._bottomPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectDesignSystemDialog"
        Me.Tag = "D0005F0050"
        Me.Text = "System Detail"
        Me._bottomPanel.ResumeLayout(False)
        Me._topPanel.ResumeLayout(False)
        Me._topPanel.PerformLayout()
        Me._pnlBase.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me._pnlChkBx.ResumeLayout(False)
        Me._pnlChkBx.PerformLayout()
        Me._pnlRight.ResumeLayout(False)
        Me._miniPowerLinePanel.ResumeLayout(False)
        Me._miniPowerLinePanel.PerformLayout()
        Me._fsPnl.ResumeLayout(False)
        Me._fsPnl.PerformLayout()
        Me._pnlDXSelect.ResumeLayout(False)
        Me._pnlDXSelect.PerformLayout()
        Me._pnlDxKitDDC.ResumeLayout(False)
        Me._pnlDxKitDDC.PerformLayout()
        Me._pnlFloorGroupBox.ResumeLayout(False)
        Me._safetyDeviceGroup.ResumeLayout(False)
        Me._safetyDeviceGroup.PerformLayout()
        Me._layoutGroupBox.ResumeLayout(False)
        Me._layoutGroupBox.PerformLayout()
        Me._pnlSystemType.ResumeLayout(False)
        Me._systemTypeGroupBox.ResumeLayout(False)
        Me._systemTypeGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _topPanel As System.Windows.Forms.Panel
    Friend WithEvents _fsSelectLabel As System.Windows.Forms.Label
    Friend WithEvents _fsUnitComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _typeLabel As System.Windows.Forms.Label
    Friend WithEvents _typeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _systemNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents frequencyLabel As System.Windows.Forms.Label
    Friend WithEvents _systemTypeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _systemType3rdRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _systemType2ndRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _systemTypeStandard As System.Windows.Forms.RadioButton
    Friend WithEvents _layoutGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _singleDrawing As System.Windows.Forms.RadioButton
    Friend WithEvents _separateDrawing As System.Windows.Forms.RadioButton
    Friend WithEvents _coolOnlyCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _RefrigerantSavingCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _antiCorrosionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _pnlDXSelect As System.Windows.Forms.Panel
    Friend WithEvents _dxSelectCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _dxSelectLabel As System.Windows.Forms.Label
    Friend WithEvents _pnlDxKitDDC As System.Windows.Forms.Panel
    Friend WithEvents _cmbDxKitDDC As System.Windows.Forms.ComboBox
    Friend WithEvents _lblDxKitDDC As System.Windows.Forms.Label
    Friend WithEvents _miniPowerLinePanel As System.Windows.Forms.Panel
    Friend WithEvents _miniPowerLineLabel As System.Windows.Forms.Label
    Friend WithEvents _miniPowerLineCombo As System.Windows.Forms.ComboBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _pnlChkBx As System.Windows.Forms.Panel
    Friend WithEvents _pnlRight As System.Windows.Forms.Panel
    Friend WithEvents _fsPnl As System.Windows.Forms.Panel
    Friend WithEvents _pnlBase As System.Windows.Forms.Panel
    Friend WithEvents _pnlSystemType As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _pnlFloorGroupBox As System.Windows.Forms.Panel
    Friend WithEvents _pipeSizeDownCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _heavyAntiCorrosionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _coldRegionSpecCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _safetyDeviceGroup As System.Windows.Forms.GroupBox
    Friend WithEvents _batteryKitCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _leakDetectorCheck As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
