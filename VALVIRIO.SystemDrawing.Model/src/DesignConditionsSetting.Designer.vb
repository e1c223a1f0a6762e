<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DesignConditionsSetting
    Inherits DialogBaseBase

#Region " フォームの定義の生成 "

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

    Private components As System.ComponentModel.IContainer

    ' リソース
    Friend WithEvents _designConditionsGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _designConditionsBox As System.Windows.Forms.GroupBox
    Friend WithEvents _afaCWBLabel As System.Windows.Forms.Label
    Friend WithEvents _afaHDBLabel As System.Windows.Forms.Label
    Friend WithEvents _percentLabel As System.Windows.Forms.Label
    Friend WithEvents _tempLabel2 As System.Windows.Forms.Label
    Friend WithEvents _tempLabel1 As System.Windows.Forms.Label
    Friend WithEvents _outHeatWBLabel As System.Windows.Forms.Label
    Friend WithEvents _outCoolDBLabel As System.Windows.Forms.Label
    Friend WithEvents _coolRHLabel As System.Windows.Forms.Label
    Friend WithEvents _coolWBLabel As System.Windows.Forms.Label
    Friend WithEvents _coolDBLabel As System.Windows.Forms.Label
    Friend WithEvents _outHeatWBNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents _afaCoolWBNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents _afaHeatDBNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents _outCoolDBNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents _intCoolWBNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents _intHeatDBNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents _intCoolDBNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents UnitBox As System.Windows.Forms.GroupBox
    Friend WithEvents _unitImperialRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _unitMetricRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _profNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents _freshAirBox As System.Windows.Forms.GroupBox
    Friend WithEvents _outerBox As System.Windows.Forms.GroupBox
    Friend WithEvents _intBox As System.Windows.Forms.GroupBox
    Friend WithEvents _intHeatDBLabel As System.Windows.Forms.Label
    Friend WithEvents _tempLabel3 As System.Windows.Forms.Label
    Friend WithEvents _afaCoolWBLabel As System.Windows.Forms.Label
    Friend WithEvents _afaHeatDBLabel As System.Windows.Forms.Label
    Friend WithEvents _tempLabel4 As System.Windows.Forms.Label
    Friend WithEvents _tempLabel5 As System.Windows.Forms.Label
    Friend WithEvents _menuToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents _saveStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _newStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _cancelStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _removeStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Private WithEvents _intCoolRHNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents _afaCDBLabel As Label
    Friend WithEvents _afaRHNum As NumericUpDown
    Friend WithEvents _afaCoolDBNum As NumericUpDown
    Friend WithEvents _afaCoolRHLabel As Label
    Friend WithEvents _afaCoolDBLabel As Label

    ' メモ : 以下のプロシージャは Windows フォーム デザイナで必要です。
    ' 変更するには Windows フォーム デザイナを使用してください。  
    ' コード エディタを使って変更しないでください。

    'フォームから書式を削除したい場合ここでResourcesを削除する必要あり
    ' DesignConditionsSetting.Designer.resx
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DesignConditionsSetting))
        Me._menuToolStrip = New System.Windows.Forms.ToolStrip()
        Me._saveStripButton = New System.Windows.Forms.ToolStripButton()
        Me._newStripButton = New System.Windows.Forms.ToolStripButton()
        Me._cancelStripButton = New System.Windows.Forms.ToolStripButton()
        Me._removeStripButton = New System.Windows.Forms.ToolStripButton()
        Me._designConditionsGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._profNameTextBox = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.UnitBox = New System.Windows.Forms.GroupBox()
        Me._unitImperialRadioButton = New System.Windows.Forms.RadioButton()
        Me._unitMetricRadioButton = New System.Windows.Forms.RadioButton()
        Me._designConditionsBox = New System.Windows.Forms.GroupBox()
        Me._freshAirBox = New System.Windows.Forms.GroupBox()
        Me._afaCDBLabel = New System.Windows.Forms.Label()
        Me._afaRHNum = New System.Windows.Forms.NumericUpDown()
        Me._afaCoolDBNum = New System.Windows.Forms.NumericUpDown()
        Me._afaCoolRHLabel = New System.Windows.Forms.Label()
        Me._afaCoolDBLabel = New System.Windows.Forms.Label()
        Me._afaCoolWBLabel = New System.Windows.Forms.Label()
        Me._afaHeatDBLabel = New System.Windows.Forms.Label()
        Me._afaCoolWBNum = New System.Windows.Forms.NumericUpDown()
        Me._afaCWBLabel = New System.Windows.Forms.Label()
        Me._afaHDBLabel = New System.Windows.Forms.Label()
        Me._afaHeatDBNum = New System.Windows.Forms.NumericUpDown()
        Me._outerBox = New System.Windows.Forms.GroupBox()
        Me._tempLabel4 = New System.Windows.Forms.Label()
        Me._tempLabel5 = New System.Windows.Forms.Label()
        Me._outCoolDBLabel = New System.Windows.Forms.Label()
        Me._outHeatWBLabel = New System.Windows.Forms.Label()
        Me._outCoolDBNum = New System.Windows.Forms.NumericUpDown()
        Me._outHeatWBNum = New System.Windows.Forms.NumericUpDown()
        Me._intBox = New System.Windows.Forms.GroupBox()
        Me._intHeatDBLabel = New System.Windows.Forms.Label()
        Me._tempLabel3 = New System.Windows.Forms.Label()
        Me._coolDBLabel = New System.Windows.Forms.Label()
        Me._coolWBLabel = New System.Windows.Forms.Label()
        Me._percentLabel = New System.Windows.Forms.Label()
        Me._coolRHLabel = New System.Windows.Forms.Label()
        Me._tempLabel2 = New System.Windows.Forms.Label()
        Me._intCoolDBNum = New System.Windows.Forms.NumericUpDown()
        Me._tempLabel1 = New System.Windows.Forms.Label()
        Me._intCoolWBNum = New System.Windows.Forms.NumericUpDown()
        Me._intCoolRHNum = New System.Windows.Forms.NumericUpDown()
        Me._intHeatDBNum = New System.Windows.Forms.NumericUpDown()
        Me._closeButton = New System.Windows.Forms.Button()
        Dim _afaCRHLabel As System.Windows.Forms.Label
        _afaCRHLabel = New System.Windows.Forms.Label()
        Me._menuToolStrip.SuspendLayout()
        CType(Me._designConditionsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UnitBox.SuspendLayout()
        Me._designConditionsBox.SuspendLayout()
        Me._freshAirBox.SuspendLayout()
        CType(Me._afaRHNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._afaCoolDBNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._afaCoolWBNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._afaHeatDBNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._outerBox.SuspendLayout()
        CType(Me._outCoolDBNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._outHeatWBNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._intBox.SuspendLayout()
        CType(Me._intCoolDBNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._intCoolWBNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._intCoolRHNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._intHeatDBNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_menuToolStrip
        '
        Me._menuToolStrip.AutoSize = False
        Me._menuToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me._menuToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._saveStripButton, Me._newStripButton, Me._cancelStripButton, Me._removeStripButton})
        Me._menuToolStrip.Location = New System.Drawing.Point(229, 0)
        Me._menuToolStrip.Name = "_menuToolStrip"
        Me._menuToolStrip.Size = New System.Drawing.Size(349, 25)
        Me._menuToolStrip.TabIndex = 40
        Me._menuToolStrip.Text = "ToolStrip1"
        '
        '_saveStripButton
        '
        Me._saveStripButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._saveStripButton.Image = CType(resources.GetObject("_saveStripButton.Image"), System.Drawing.Image)
        Me._saveStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._saveStripButton.Name = "_saveStripButton"
        Me._saveStripButton.Size = New System.Drawing.Size(54, 22)
        Me._saveStripButton.Tag = "D0001F0021"
        Me._saveStripButton.Text = "Save"
        '
        '_newStripButton
        '
        Me._newStripButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._newStripButton.Image = CType(resources.GetObject("_newStripButton.Image"), System.Drawing.Image)
        Me._newStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._newStripButton.Name = "_newStripButton"
        Me._newStripButton.Size = New System.Drawing.Size(52, 22)
        Me._newStripButton.Tag = "D0001F0018"
        Me._newStripButton.Text = "New"
        '
        '_cancelStripButton
        '
        Me._cancelStripButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cancelStripButton.Image = CType(resources.GetObject("_cancelStripButton.Image"), System.Drawing.Image)
        Me._cancelStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._cancelStripButton.Name = "_cancelStripButton"
        Me._cancelStripButton.Size = New System.Drawing.Size(66, 22)
        Me._cancelStripButton.Tag = "D0011F0000"
        Me._cancelStripButton.Text = "Cancel"
        '
        '_removeStripButton
        '
        Me._removeStripButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._removeStripButton.Image = CType(resources.GetObject("_removeStripButton.Image"), System.Drawing.Image)
        Me._removeStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._removeStripButton.Name = "_removeStripButton"
        Me._removeStripButton.Size = New System.Drawing.Size(73, 22)
        Me._removeStripButton.Tag = "D0005F0093"
        Me._removeStripButton.Text = "Remove"
        '
        '_designConditionsGrid
        '
        Me._designConditionsGrid.AllowEditing = False
        Me._designConditionsGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me._designConditionsGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me._designConditionsGrid.ColumnInfo = resources.GetString("_designConditionsGrid.ColumnInfo")
        Me._designConditionsGrid.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._designConditionsGrid.Location = New System.Drawing.Point(12, 28)
        Me._designConditionsGrid.Name = "_designConditionsGrid"
        Me._designConditionsGrid.Rows.Count = 2
        Me._designConditionsGrid.Rows.DefaultSize = 18
        Me._designConditionsGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me._designConditionsGrid.Size = New System.Drawing.Size(210, 443)
        Me._designConditionsGrid.StyleInfo = resources.GetString("_designConditionsGrid.StyleInfo")
        Me._designConditionsGrid.TabIndex = 1
        '
        '_profNameTextBox
        '
        Me._profNameTextBox.Location = New System.Drawing.Point(232, 45)
        Me._profNameTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._profNameTextBox.Name = "_profNameTextBox"
        Me._profNameTextBox.Size = New System.Drawing.Size(346, 21)
        Me._profNameTextBox.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(229, 30)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(108, 15)
        Me.Label5.TabIndex = 39
        Me.Label5.Tag = "D0027F0001"
        Me.Label5.Text = "Profile Description"
        '
        'UnitBox
        '
        Me.UnitBox.Controls.Add(Me._unitImperialRadioButton)
        Me.UnitBox.Controls.Add(Me._unitMetricRadioButton)
        Me.UnitBox.Location = New System.Drawing.Point(232, 75)
        Me.UnitBox.Name = "UnitBox"
        Me.UnitBox.Size = New System.Drawing.Size(346, 42)
        Me.UnitBox.TabIndex = 5
        Me.UnitBox.TabStop = False
        Me.UnitBox.Tag = "D0045F0021"
        Me.UnitBox.Text = "Units"
        '
        '_unitImperialRadioButton
        '
        Me._unitImperialRadioButton.AutoSize = True
        Me._unitImperialRadioButton.Location = New System.Drawing.Point(169, 15)
        Me._unitImperialRadioButton.Name = "_unitImperialRadioButton"
        Me._unitImperialRadioButton.Size = New System.Drawing.Size(91, 19)
        Me._unitImperialRadioButton.TabIndex = 7
        Me._unitImperialRadioButton.TabStop = True
        Me._unitImperialRadioButton.Tag = "D0045F0023"
        Me._unitImperialRadioButton.Text = "Imperial(゜F)"
        Me._unitImperialRadioButton.UseVisualStyleBackColor = True
        '
        '_unitMetricRadioButton
        '
        Me._unitMetricRadioButton.AutoSize = True
        Me._unitMetricRadioButton.Location = New System.Drawing.Point(47, 15)
        Me._unitMetricRadioButton.Name = "_unitMetricRadioButton"
        Me._unitMetricRadioButton.Size = New System.Drawing.Size(80, 19)
        Me._unitMetricRadioButton.TabIndex = 6
        Me._unitMetricRadioButton.TabStop = True
        Me._unitMetricRadioButton.Tag = "D0045F0022"
        Me._unitMetricRadioButton.Text = "Metric(゜C)"
        Me._unitMetricRadioButton.UseVisualStyleBackColor = True
        '
        '_designConditionsBox
        '
        Me._designConditionsBox.Controls.Add(Me._freshAirBox)
        Me._designConditionsBox.Controls.Add(Me._outerBox)
        Me._designConditionsBox.Controls.Add(Me._intBox)
        Me._designConditionsBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._designConditionsBox.Location = New System.Drawing.Point(232, 120)
        Me._designConditionsBox.Name = "_designConditionsBox"
        Me._designConditionsBox.Size = New System.Drawing.Size(346, 351)
        Me._designConditionsBox.TabIndex = 8
        Me._designConditionsBox.TabStop = False
        Me._designConditionsBox.Tag = "D0045F0024"
        Me._designConditionsBox.Text = "Design Conditions"
        '
        '_freshAirBox
        '
        Me._freshAirBox.Controls.Add(_afaCRHLabel)
        Me._freshAirBox.Controls.Add(Me._afaCDBLabel)
        Me._freshAirBox.Controls.Add(Me._afaRHNum)
        Me._freshAirBox.Controls.Add(Me._afaCoolDBNum)
        Me._freshAirBox.Controls.Add(Me._afaCoolRHLabel)
        Me._freshAirBox.Controls.Add(Me._afaCoolDBLabel)
        Me._freshAirBox.Controls.Add(Me._afaCoolWBLabel)
        Me._freshAirBox.Controls.Add(Me._afaHeatDBLabel)
        Me._freshAirBox.Controls.Add(Me._afaCoolWBNum)
        Me._freshAirBox.Controls.Add(Me._afaCWBLabel)
        Me._freshAirBox.Controls.Add(Me._afaHDBLabel)
        Me._freshAirBox.Controls.Add(Me._afaHeatDBNum)
        Me._freshAirBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._freshAirBox.Location = New System.Drawing.Point(14, 226)
        Me._freshAirBox.Name = "_freshAirBox"
        Me._freshAirBox.Size = New System.Drawing.Size(316, 120)
        Me._freshAirBox.TabIndex = 42
        Me._freshAirBox.TabStop = False
        Me._freshAirBox.Tag = "D0005F0170"
        Me._freshAirBox.Text = "All Fresh Air Intake :  Outside Air Supply"
        '
        '_afaCRHLabel
        '
        _afaCRHLabel.AutoSize = True
        _afaCRHLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        _afaCRHLabel.Location = New System.Drawing.Point(271, 68)
        _afaCRHLabel.Name = "_afaCRHLabel"
        _afaCRHLabel.Size = New System.Drawing.Size(18, 15)
        _afaCRHLabel.TabIndex = 35
        _afaCRHLabel.Tag = "D0045F0032"
        _afaCRHLabel.Text = "%"
        '
        '_afaCDBLabel
        '
        Me._afaCDBLabel.AutoSize = True
        Me._afaCDBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaCDBLabel.Location = New System.Drawing.Point(270, 20)
        Me._afaCDBLabel.Name = "_afaCDBLabel"
        Me._afaCDBLabel.Size = New System.Drawing.Size(19, 15)
        Me._afaCDBLabel.TabIndex = 34
        Me._afaCDBLabel.Tag = "D0045F0029"
        Me._afaCDBLabel.Text = "℃"
        '
        '_afaRHNum
        '
        Me._afaRHNum.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaRHNum.Location = New System.Drawing.Point(210, 66)
        Me._afaRHNum.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._afaRHNum.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._afaRHNum.Name = "_afaRHNum"
        Me._afaRHNum.Size = New System.Drawing.Size(55, 21)
        Me._afaRHNum.TabIndex = 33
        Me._afaRHNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_afaCoolDBNum
        '
        Me._afaCoolDBNum.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaCoolDBNum.Location = New System.Drawing.Point(210, 18)
        Me._afaCoolDBNum.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._afaCoolDBNum.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._afaCoolDBNum.Name = "_afaCoolDBNum"
        Me._afaCoolDBNum.Size = New System.Drawing.Size(55, 21)
        Me._afaCoolDBNum.TabIndex = 32
        Me._afaCoolDBNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._afaCoolDBNum.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_afaCoolRHLabel
        '
        Me._afaCoolRHLabel.AutoSize = True
        Me._afaCoolRHLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaCoolRHLabel.Location = New System.Drawing.Point(30, 68)
        Me._afaCoolRHLabel.Name = "_afaCoolRHLabel"
        Me._afaCoolRHLabel.Size = New System.Drawing.Size(148, 15)
        Me._afaCoolRHLabel.TabIndex = 31
        Me._afaCoolRHLabel.Tag = "D0081F0018"
        Me._afaCoolRHLabel.Text = "Cooling Relative Humidity"
        '
        '_afaCoolDBLabel
        '
        Me._afaCoolDBLabel.AutoSize = True
        Me._afaCoolDBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaCoolDBLabel.Location = New System.Drawing.Point(30, 20)
        Me._afaCoolDBLabel.Name = "_afaCoolDBLabel"
        Me._afaCoolDBLabel.Size = New System.Drawing.Size(99, 15)
        Me._afaCoolDBLabel.TabIndex = 30
        Me._afaCoolDBLabel.Tag = "D0034F0007"
        Me._afaCoolDBLabel.Text = "Cooling Dry Bulb"
        '
        '_afaCoolWBLabel
        '
        Me._afaCoolWBLabel.AutoSize = True
        Me._afaCoolWBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaCoolWBLabel.Location = New System.Drawing.Point(30, 44)
        Me._afaCoolWBLabel.Name = "_afaCoolWBLabel"
        Me._afaCoolWBLabel.Size = New System.Drawing.Size(102, 15)
        Me._afaCoolWBLabel.TabIndex = 28
        Me._afaCoolWBLabel.Tag = "D0034F0010"
        Me._afaCoolWBLabel.Text = "Cooling Wet Bulb"
        '
        '_afaHeatDBLabel
        '
        Me._afaHeatDBLabel.AutoSize = True
        Me._afaHeatDBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaHeatDBLabel.Location = New System.Drawing.Point(30, 96)
        Me._afaHeatDBLabel.Name = "_afaHeatDBLabel"
        Me._afaHeatDBLabel.Size = New System.Drawing.Size(99, 15)
        Me._afaHeatDBLabel.TabIndex = 29
        Me._afaHeatDBLabel.Tag = "D0034F0012"
        Me._afaHeatDBLabel.Text = "Heating Dry Bulb"
        '
        '_afaCoolWBNum
        '
        Me._afaCoolWBNum.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaCoolWBNum.Location = New System.Drawing.Point(210, 42)
        Me._afaCoolWBNum.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._afaCoolWBNum.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._afaCoolWBNum.Name = "_afaCoolWBNum"
        Me._afaCoolWBNum.Size = New System.Drawing.Size(55, 21)
        Me._afaCoolWBNum.TabIndex = 16
        Me._afaCoolWBNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._afaCoolWBNum.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_afaCWBLabel
        '
        Me._afaCWBLabel.AutoSize = True
        Me._afaCWBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaCWBLabel.Location = New System.Drawing.Point(271, 44)
        Me._afaCWBLabel.Name = "_afaCWBLabel"
        Me._afaCWBLabel.Size = New System.Drawing.Size(19, 15)
        Me._afaCWBLabel.TabIndex = 27
        Me._afaCWBLabel.Tag = "D0045F0029"
        Me._afaCWBLabel.Text = "℃"
        '
        '_afaHDBLabel
        '
        Me._afaHDBLabel.AutoSize = True
        Me._afaHDBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaHDBLabel.Location = New System.Drawing.Point(271, 95)
        Me._afaHDBLabel.Name = "_afaHDBLabel"
        Me._afaHDBLabel.Size = New System.Drawing.Size(19, 15)
        Me._afaHDBLabel.TabIndex = 26
        Me._afaHDBLabel.Tag = "D0045F0029"
        Me._afaHDBLabel.Text = "℃"
        '
        '_afaHeatDBNum
        '
        Me._afaHeatDBNum.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._afaHeatDBNum.Location = New System.Drawing.Point(210, 94)
        Me._afaHeatDBNum.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._afaHeatDBNum.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._afaHeatDBNum.Name = "_afaHeatDBNum"
        Me._afaHeatDBNum.Size = New System.Drawing.Size(55, 21)
        Me._afaHeatDBNum.TabIndex = 18
        Me._afaHeatDBNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._afaHeatDBNum.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_outerBox
        '
        Me._outerBox.Controls.Add(Me._tempLabel4)
        Me._outerBox.Controls.Add(Me._tempLabel5)
        Me._outerBox.Controls.Add(Me._outCoolDBLabel)
        Me._outerBox.Controls.Add(Me._outHeatWBLabel)
        Me._outerBox.Controls.Add(Me._outCoolDBNum)
        Me._outerBox.Controls.Add(Me._outHeatWBNum)
        Me._outerBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outerBox.Location = New System.Drawing.Point(14, 145)
        Me._outerBox.Name = "_outerBox"
        Me._outerBox.Size = New System.Drawing.Size(320, 75)
        Me._outerBox.TabIndex = 41
        Me._outerBox.TabStop = False
        Me._outerBox.Tag = "D0045F0033"
        Me._outerBox.Text = "Outdoors"
        '
        '_tempLabel4
        '
        Me._tempLabel4.AutoSize = True
        Me._tempLabel4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._tempLabel4.Location = New System.Drawing.Point(271, 20)
        Me._tempLabel4.Name = "_tempLabel4"
        Me._tempLabel4.Size = New System.Drawing.Size(19, 15)
        Me._tempLabel4.TabIndex = 29
        Me._tempLabel4.Tag = "D0045F0029"
        Me._tempLabel4.Text = "℃"
        '
        '_tempLabel5
        '
        Me._tempLabel5.AutoSize = True
        Me._tempLabel5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._tempLabel5.Location = New System.Drawing.Point(271, 47)
        Me._tempLabel5.Name = "_tempLabel5"
        Me._tempLabel5.Size = New System.Drawing.Size(19, 15)
        Me._tempLabel5.TabIndex = 28
        Me._tempLabel5.Tag = "D0045F0029"
        Me._tempLabel5.Text = "℃"
        '
        '_outCoolDBLabel
        '
        Me._outCoolDBLabel.AutoSize = True
        Me._outCoolDBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outCoolDBLabel.Location = New System.Drawing.Point(30, 20)
        Me._outCoolDBLabel.Name = "_outCoolDBLabel"
        Me._outCoolDBLabel.Size = New System.Drawing.Size(99, 15)
        Me._outCoolDBLabel.TabIndex = 16
        Me._outCoolDBLabel.Tag = "D0034F0007"
        Me._outCoolDBLabel.Text = "Cooling Dry Bulb"
        '
        '_outHeatWBLabel
        '
        Me._outHeatWBLabel.AutoSize = True
        Me._outHeatWBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outHeatWBLabel.Location = New System.Drawing.Point(30, 47)
        Me._outHeatWBLabel.Name = "_outHeatWBLabel"
        Me._outHeatWBLabel.Size = New System.Drawing.Size(102, 15)
        Me._outHeatWBLabel.TabIndex = 17
        Me._outHeatWBLabel.Tag = "D0081F0019"
        Me._outHeatWBLabel.Text = "Heating Wet Bulb"
        '
        '_outCoolDBNum
        '
        Me._outCoolDBNum.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outCoolDBNum.Location = New System.Drawing.Point(210, 18)
        Me._outCoolDBNum.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._outCoolDBNum.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._outCoolDBNum.Name = "_outCoolDBNum"
        Me._outCoolDBNum.Size = New System.Drawing.Size(55, 21)
        Me._outCoolDBNum.TabIndex = 15
        Me._outCoolDBNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._outCoolDBNum.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_outHeatWBNum
        '
        Me._outHeatWBNum.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outHeatWBNum.Location = New System.Drawing.Point(210, 45)
        Me._outHeatWBNum.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._outHeatWBNum.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._outHeatWBNum.Name = "_outHeatWBNum"
        Me._outHeatWBNum.Size = New System.Drawing.Size(55, 21)
        Me._outHeatWBNum.TabIndex = 19
        Me._outHeatWBNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._outHeatWBNum.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_intBox
        '
        Me._intBox.Controls.Add(Me._intHeatDBLabel)
        Me._intBox.Controls.Add(Me._tempLabel3)
        Me._intBox.Controls.Add(Me._coolDBLabel)
        Me._intBox.Controls.Add(Me._coolWBLabel)
        Me._intBox.Controls.Add(Me._percentLabel)
        Me._intBox.Controls.Add(Me._coolRHLabel)
        Me._intBox.Controls.Add(Me._tempLabel2)
        Me._intBox.Controls.Add(Me._intCoolDBNum)
        Me._intBox.Controls.Add(Me._tempLabel1)
        Me._intBox.Controls.Add(Me._intCoolWBNum)
        Me._intBox.Controls.Add(Me._intCoolRHNum)
        Me._intBox.Controls.Add(Me._intHeatDBNum)
        Me._intBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intBox.Location = New System.Drawing.Point(14, 19)
        Me._intBox.Name = "_intBox"
        Me._intBox.Size = New System.Drawing.Size(320, 120)
        Me._intBox.TabIndex = 40
        Me._intBox.TabStop = False
        Me._intBox.Tag = "D0045F0025"
        Me._intBox.Text = "Internals"
        '
        '_intHeatDBLabel
        '
        Me._intHeatDBLabel.AutoSize = True
        Me._intHeatDBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intHeatDBLabel.Location = New System.Drawing.Point(30, 96)
        Me._intHeatDBLabel.Name = "_intHeatDBLabel"
        Me._intHeatDBLabel.Size = New System.Drawing.Size(99, 15)
        Me._intHeatDBLabel.TabIndex = 27
        Me._intHeatDBLabel.Tag = "D0034F0012"
        Me._intHeatDBLabel.Text = "Heating Dry Bulb"
        '
        '_tempLabel3
        '
        Me._tempLabel3.AutoSize = True
        Me._tempLabel3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._tempLabel3.Location = New System.Drawing.Point(271, 96)
        Me._tempLabel3.Name = "_tempLabel3"
        Me._tempLabel3.Size = New System.Drawing.Size(19, 15)
        Me._tempLabel3.TabIndex = 26
        Me._tempLabel3.Tag = "D0045F0029"
        Me._tempLabel3.Text = "℃"
        '
        '_coolDBLabel
        '
        Me._coolDBLabel.AutoSize = True
        Me._coolDBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._coolDBLabel.Location = New System.Drawing.Point(30, 20)
        Me._coolDBLabel.Name = "_coolDBLabel"
        Me._coolDBLabel.Size = New System.Drawing.Size(99, 15)
        Me._coolDBLabel.TabIndex = 12
        Me._coolDBLabel.Tag = "D0034F0007"
        Me._coolDBLabel.Text = "Cooling Dry Bulb"
        '
        '_coolWBLabel
        '
        Me._coolWBLabel.AutoSize = True
        Me._coolWBLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._coolWBLabel.Location = New System.Drawing.Point(30, 44)
        Me._coolWBLabel.Name = "_coolWBLabel"
        Me._coolWBLabel.Size = New System.Drawing.Size(102, 15)
        Me._coolWBLabel.TabIndex = 13
        Me._coolWBLabel.Tag = "D0034F0010"
        Me._coolWBLabel.Text = "Cooling Wet Bulb"
        '
        '_percentLabel
        '
        Me._percentLabel.AutoSize = True
        Me._percentLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._percentLabel.Location = New System.Drawing.Point(271, 68)
        Me._percentLabel.Name = "_percentLabel"
        Me._percentLabel.Size = New System.Drawing.Size(18, 15)
        Me._percentLabel.TabIndex = 25
        Me._percentLabel.Tag = "D0045F0032"
        Me._percentLabel.Text = "%"
        '
        '_coolRHLabel
        '
        Me._coolRHLabel.AutoSize = True
        Me._coolRHLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._coolRHLabel.Location = New System.Drawing.Point(30, 68)
        Me._coolRHLabel.Name = "_coolRHLabel"
        Me._coolRHLabel.Size = New System.Drawing.Size(148, 15)
        Me._coolRHLabel.TabIndex = 14
        Me._coolRHLabel.Tag = "D0081F0018"
        Me._coolRHLabel.Text = "Cooling Relative Humidity"
        '
        '_tempLabel2
        '
        Me._tempLabel2.AutoSize = True
        Me._tempLabel2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._tempLabel2.Location = New System.Drawing.Point(271, 44)
        Me._tempLabel2.Name = "_tempLabel2"
        Me._tempLabel2.Size = New System.Drawing.Size(19, 15)
        Me._tempLabel2.TabIndex = 24
        Me._tempLabel2.Tag = "D0045F0029"
        Me._tempLabel2.Text = "℃"
        '
        '_intCoolDBNum
        '
        Me._intCoolDBNum.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intCoolDBNum.Location = New System.Drawing.Point(210, 18)
        Me._intCoolDBNum.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._intCoolDBNum.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._intCoolDBNum.Name = "_intCoolDBNum"
        Me._intCoolDBNum.Size = New System.Drawing.Size(55, 21)
        Me._intCoolDBNum.TabIndex = 9
        Me._intCoolDBNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._intCoolDBNum.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_tempLabel1
        '
        Me._tempLabel1.AutoSize = True
        Me._tempLabel1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._tempLabel1.Location = New System.Drawing.Point(271, 20)
        Me._tempLabel1.Name = "_tempLabel1"
        Me._tempLabel1.Size = New System.Drawing.Size(19, 15)
        Me._tempLabel1.TabIndex = 23
        Me._tempLabel1.Tag = "D0045F0029"
        Me._tempLabel1.Text = "℃"
        '
        '_intCoolWBNum
        '
        Me._intCoolWBNum.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intCoolWBNum.Location = New System.Drawing.Point(210, 42)
        Me._intCoolWBNum.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._intCoolWBNum.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._intCoolWBNum.Name = "_intCoolWBNum"
        Me._intCoolWBNum.Size = New System.Drawing.Size(55, 21)
        Me._intCoolWBNum.TabIndex = 10
        Me._intCoolWBNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._intCoolWBNum.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_intCoolRHNum
        '
        Me._intCoolRHNum.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intCoolRHNum.Location = New System.Drawing.Point(210, 66)
        Me._intCoolRHNum.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._intCoolRHNum.Name = "_intCoolRHNum"
        Me._intCoolRHNum.Size = New System.Drawing.Size(55, 21)
        Me._intCoolRHNum.TabIndex = 11
        Me._intCoolRHNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_intHeatDBNum
        '
        Me._intHeatDBNum.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._intHeatDBNum.Location = New System.Drawing.Point(210, 94)
        Me._intHeatDBNum.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._intHeatDBNum.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me._intHeatDBNum.Name = "_intHeatDBNum"
        Me._intHeatDBNum.Size = New System.Drawing.Size(55, 21)
        Me._intHeatDBNum.TabIndex = 12
        Me._intHeatDBNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._intHeatDBNum.Value = New Decimal(New Integer() {99, 0, 0, -2147483648})
        '
        '_closeButton
        '
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Location = New System.Drawing.Point(505, 484)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(75, 23)
        Me._closeButton.TabIndex = 41
        Me._closeButton.Tag = "D0001F0020"
        Me._closeButton.Text = "Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        'DesignConditionsSetting
        '
        Me.AcceptButton = Me._closeButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._closeButton
        Me.ClientSize = New System.Drawing.Size(584, 511)
        Me.Controls.Add(Me._closeButton)
        Me.Controls.Add(Me._menuToolStrip)
        Me.Controls.Add(Me._designConditionsGrid)
        Me.Controls.Add(Me._profNameTextBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.UnitBox)
        Me.Controls.Add(Me._designConditionsBox)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DesignConditionsSetting"
        Me.Tag = "D0061F0004"
        Me.Text = "Temperature Profiles"
        Me._menuToolStrip.ResumeLayout(False)
        Me._menuToolStrip.PerformLayout()
        CType(Me._designConditionsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UnitBox.ResumeLayout(False)
        Me.UnitBox.PerformLayout()
        Me._designConditionsBox.ResumeLayout(False)
        Me._freshAirBox.ResumeLayout(False)
        Me._freshAirBox.PerformLayout()
        CType(Me._afaRHNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._afaCoolDBNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._afaCoolWBNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._afaHeatDBNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me._outerBox.ResumeLayout(False)
        Me._outerBox.PerformLayout()
        CType(Me._outCoolDBNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._outHeatWBNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me._intBox.ResumeLayout(False)
        Me._intBox.PerformLayout()
        CType(Me._intCoolDBNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._intCoolWBNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._intCoolRHNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._intHeatDBNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
