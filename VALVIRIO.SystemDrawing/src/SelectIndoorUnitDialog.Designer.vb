Partial Class SelectIndoorUnitDialog
    Inherits DialogBase

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelectIndoorUnitDialog))
        Me._ouSelectGroupBox = New System.Windows.Forms.GroupBox()
        Me._highEffRadioButton = New System.Windows.Forms.RadioButton()
        Me._stdRadioButton = New System.Windows.Forms.RadioButton()
        Me._backButton = New System.Windows.Forms.Button()
        Me._nextButton = New System.Windows.Forms.Button()
        Me._closeButton = New System.Windows.Forms.Button()
        Me._pipeLengthGroupBox = New System.Windows.Forms.GroupBox()
        Me._manualIndoorunitNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._manualBranchingNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._manualMainNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._manualIndoorunitLabel = New System.Windows.Forms.Label()
        Me._manualBranchingLabel = New System.Windows.Forms.Label()
        Me._manualMainLabel = New System.Windows.Forms.Label()
        Me._autoFarthestNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._autoFarthestLabel = New System.Windows.Forms.Label()
        Me._pipeLengthManualRadioButton = New System.Windows.Forms.RadioButton()
        Me._pipeLengthAutoRadioButton = New System.Windows.Forms.RadioButton()
        Me._unitPerRowLabel = New System.Windows.Forms.Label()
        Me._unitPerRowNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._seriesTabControl = New System.Windows.Forms.TabControl()
        Me._normalIUTabPage = New System.Windows.Forms.TabPage()
        Me._indoorunitsC1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._normalIUTabPage2 = New System.Windows.Forms.TabPage()
        Me._indoorunits2C1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._normalIUTabPage3 = New System.Windows.Forms.TabPage()
        Me._indoorunits3C1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._normalIUTabPage4 = New System.Windows.Forms.TabPage()
        Me._indoorunits4C1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._normalIUTabPage5 = New System.Windows.Forms.TabPage()
        Me._indoorunits5C1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._normalIUTabPage6 = New System.Windows.Forms.TabPage()
        Me._indoorunits6C1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._normalIUTabPage7 = New System.Windows.Forms.TabPage()
        Me._indoorunits7C1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._normalIUTabPage8 = New System.Windows.Forms.TabPage()
        Me._indoorunits8C1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._errorMessageLabel = New System.Windows.Forms.Label()
        Me._totalC1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._iuTotalLabel = New System.Windows.Forms.Label()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me._outputButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me._printMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me._pdfOutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._excelOutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me._addSystemButton = New System.Windows.Forms.ToolStripButton()
        Me._deleteSystemButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me._selectSystenLabel = New System.Windows.Forms.ToolStripLabel()
        Me._systemComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStrip = New System.Windows.Forms.ToolStrip()
        Me._saveButton = New System.Windows.Forms.ToolStripButton()
        Me._saveAsButton = New System.Windows.Forms.ToolStripButton()
        Me._rightPanel = New System.Windows.Forms.Panel()
        Me._typeGroup = New System.Windows.Forms.GroupBox()
        Me._typeCombo = New System.Windows.Forms.ComboBox()
        Me._ouSelectVoltageGroupBox = New System.Windows.Forms.GroupBox()
        Me._autosizeSinglePhaseRadioButton = New System.Windows.Forms.RadioButton()
        Me._autosize230VRadioButton = New System.Windows.Forms.RadioButton()
        Me._autosize460VRadioButton = New System.Windows.Forms.RadioButton()
        Me._outdoorunitC1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._selectOuLabel = New System.Windows.Forms.Label()
        Me._leftPanel = New System.Windows.Forms.Panel()
        Me._toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me._bottomPanel = New System.Windows.Forms.Panel()
        Me._ouSelectGroupBox.SuspendLayout()
        Me._pipeLengthGroupBox.SuspendLayout()
        CType(Me._manualIndoorunitNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._manualBranchingNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._manualMainNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._autoFarthestNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._unitPerRowNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._seriesTabControl.SuspendLayout()
        Me._normalIUTabPage.SuspendLayout()
        CType(Me._indoorunitsC1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._normalIUTabPage2.SuspendLayout()
        CType(Me._indoorunits2C1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._normalIUTabPage3.SuspendLayout()
        CType(Me._indoorunits3C1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._normalIUTabPage4.SuspendLayout()
        CType(Me._indoorunits4C1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._normalIUTabPage5.SuspendLayout()
        CType(Me._indoorunits5C1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._normalIUTabPage6.SuspendLayout()
        CType(Me._indoorunits6C1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._normalIUTabPage7.SuspendLayout()
        CType(Me._indoorunits7C1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._normalIUTabPage8.SuspendLayout()
        CType(Me._indoorunits8C1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._totalC1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip.SuspendLayout()
        Me._rightPanel.SuspendLayout()
        Me._typeGroup.SuspendLayout()
        Me._ouSelectVoltageGroupBox.SuspendLayout()
        CType(Me._outdoorunitC1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._leftPanel.SuspendLayout()
        Me._bottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_ouSelectGroupBox
        '
        Me._ouSelectGroupBox.Controls.Add(Me._highEffRadioButton)
        Me._ouSelectGroupBox.Controls.Add(Me._stdRadioButton)
        Me._ouSelectGroupBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ouSelectGroupBox.Location = New System.Drawing.Point(6, 200)
        Me._ouSelectGroupBox.Name = "_ouSelectGroupBox"
        Me._ouSelectGroupBox.Size = New System.Drawing.Size(228, 48)
        Me._ouSelectGroupBox.TabIndex = 3
        Me._ouSelectGroupBox.TabStop = False
        Me._ouSelectGroupBox.Tag = "D0019F0062"
        Me._ouSelectGroupBox.Text = "Outdoor Unit Select with"
        '
        '_highEffRadioButton
        '
        Me._highEffRadioButton.AutoSize = True
        Me._highEffRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._highEffRadioButton.Location = New System.Drawing.Point(100, 20)
        Me._highEffRadioButton.Name = "_highEffRadioButton"
        Me._highEffRadioButton.Size = New System.Drawing.Size(105, 19)
        Me._highEffRadioButton.TabIndex = 5
        Me._highEffRadioButton.Tag = "D0019F0063"
        Me._highEffRadioButton.Text = "High Efficiency"
        Me._highEffRadioButton.UseVisualStyleBackColor = True
        '
        '_stdRadioButton
        '
        Me._stdRadioButton.AutoSize = True
        Me._stdRadioButton.Checked = True
        Me._stdRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._stdRadioButton.Location = New System.Drawing.Point(9, 20)
        Me._stdRadioButton.Name = "_stdRadioButton"
        Me._stdRadioButton.Size = New System.Drawing.Size(75, 19)
        Me._stdRadioButton.TabIndex = 4
        Me._stdRadioButton.TabStop = True
        Me._stdRadioButton.Tag = "D0005F0158"
        Me._stdRadioButton.Text = "Standard"
        Me._stdRadioButton.UseVisualStyleBackColor = True
        '
        '_backButton
        '
        Me._backButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._backButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._backButton.Location = New System.Drawing.Point(910, 74)
        Me._backButton.Margin = New System.Windows.Forms.Padding(0, 8, 3, 0)
        Me._backButton.Name = "_backButton"
        Me._backButton.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me._backButton.Size = New System.Drawing.Size(75, 23)
        Me._backButton.TabIndex = 15
        Me._backButton.Tag = "D0029F0012"
        Me._backButton.Text = "Back"
        Me._backButton.UseVisualStyleBackColor = True
        '
        '_nextButton
        '
        Me._nextButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._nextButton.Location = New System.Drawing.Point(990, 74)
        Me._nextButton.Margin = New System.Windows.Forms.Padding(3, 8, 0, 0)
        Me._nextButton.Name = "_nextButton"
        Me._nextButton.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me._nextButton.Size = New System.Drawing.Size(75, 23)
        Me._nextButton.TabIndex = 16
        Me._nextButton.Tag = "D0029F0013"
        Me._nextButton.Text = "Next"
        Me._nextButton.UseVisualStyleBackColor = True
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Location = New System.Drawing.Point(1098, 74)
        Me._closeButton.Margin = New System.Windows.Forms.Padding(8, 8, 0, 0)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me._closeButton.Size = New System.Drawing.Size(75, 23)
        Me._closeButton.TabIndex = 17
        Me._closeButton.Tag = "D0001F0020"
        Me._closeButton.Text = "Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        '_pipeLengthGroupBox
        '
        Me._pipeLengthGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._pipeLengthGroupBox.BackColor = System.Drawing.SystemColors.Control
        Me._pipeLengthGroupBox.Controls.Add(Me._manualIndoorunitNumericUpDown)
        Me._pipeLengthGroupBox.Controls.Add(Me._manualBranchingNumericUpDown)
        Me._pipeLengthGroupBox.Controls.Add(Me._manualMainNumericUpDown)
        Me._pipeLengthGroupBox.Controls.Add(Me._manualIndoorunitLabel)
        Me._pipeLengthGroupBox.Controls.Add(Me._manualBranchingLabel)
        Me._pipeLengthGroupBox.Controls.Add(Me._manualMainLabel)
        Me._pipeLengthGroupBox.Controls.Add(Me._autoFarthestNumericUpDown)
        Me._pipeLengthGroupBox.Controls.Add(Me._autoFarthestLabel)
        Me._pipeLengthGroupBox.Controls.Add(Me._pipeLengthManualRadioButton)
        Me._pipeLengthGroupBox.Controls.Add(Me._pipeLengthAutoRadioButton)
        Me._pipeLengthGroupBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._pipeLengthGroupBox.Location = New System.Drawing.Point(12, 7)
        Me._pipeLengthGroupBox.Name = "_pipeLengthGroupBox"
        Me._pipeLengthGroupBox.Size = New System.Drawing.Size(590, 87)
        Me._pipeLengthGroupBox.TabIndex = 7
        Me._pipeLengthGroupBox.TabStop = False
        Me._pipeLengthGroupBox.Tag = "D0029F0004"
        Me._pipeLengthGroupBox.Text = "Pipe Length"
        '
        '_manualIndoorunitNumericUpDown
        '
        Me._manualIndoorunitNumericUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._manualIndoorunitNumericUpDown.Location = New System.Drawing.Point(402, 54)
        Me._manualIndoorunitNumericUpDown.Name = "_manualIndoorunitNumericUpDown"
        Me._manualIndoorunitNumericUpDown.Size = New System.Drawing.Size(90, 21)
        Me._manualIndoorunitNumericUpDown.TabIndex = 13
        Me._manualIndoorunitNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_manualBranchingNumericUpDown
        '
        Me._manualBranchingNumericUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._manualBranchingNumericUpDown.Location = New System.Drawing.Point(293, 54)
        Me._manualBranchingNumericUpDown.Name = "_manualBranchingNumericUpDown"
        Me._manualBranchingNumericUpDown.Size = New System.Drawing.Size(90, 21)
        Me._manualBranchingNumericUpDown.TabIndex = 12
        Me._manualBranchingNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_manualMainNumericUpDown
        '
        Me._manualMainNumericUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._manualMainNumericUpDown.Location = New System.Drawing.Point(184, 54)
        Me._manualMainNumericUpDown.Name = "_manualMainNumericUpDown"
        Me._manualMainNumericUpDown.Size = New System.Drawing.Size(90, 21)
        Me._manualMainNumericUpDown.TabIndex = 11
        Me._manualMainNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_manualIndoorunitLabel
        '
        Me._manualIndoorunitLabel.AutoSize = True
        Me._manualIndoorunitLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._manualIndoorunitLabel.Location = New System.Drawing.Point(399, _widthCapacity)
        Me._manualIndoorunitLabel.Name = "_manualIndoorunitLabel"
        Me._manualIndoorunitLabel.Size = New System.Drawing.Size(140, _CapacityColumns)
        Me._manualIndoorunitLabel.TabIndex = 9
        Me._manualIndoorunitLabel.Tag = "D0029F0010"
        Me._manualIndoorunitLabel.Text = "Indoorunit Connecting pipng"
        '
        '_manualBranchingLabel
        '
        Me._manualBranchingLabel.AutoSize = True
        Me._manualBranchingLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._manualBranchingLabel.Location = New System.Drawing.Point(290, _widthCapacity)
        Me._manualBranchingLabel.Name = "_manualBranchingLabel"
        Me._manualBranchingLabel.Size = New System.Drawing.Size(87, _CapacityColumns)
        Me._manualBranchingLabel.TabIndex = 7
        Me._manualBranchingLabel.Tag = "D0029F0009"
        Me._manualBranchingLabel.Text = "Branching piping"
        '
        '_manualMainLabel
        '
        Me._manualMainLabel.AutoSize = True
        Me._manualMainLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._manualMainLabel.Location = New System.Drawing.Point(181, _widthCapacity)
        Me._manualMainLabel.Name = "_manualMainLabel"
        Me._manualMainLabel.Size = New System.Drawing.Size(52, _CapacityColumns)
        Me._manualMainLabel.TabIndex = 5
        Me._manualMainLabel.Tag = "D0029F0008"
        Me._manualMainLabel.Text = "Main pipe"
        '
        '_autoFarthestNumericUpDown
        '
        Me._autoFarthestNumericUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._autoFarthestNumericUpDown.Location = New System.Drawing.Point(_widthCapacity, 54)
        Me._autoFarthestNumericUpDown.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me._autoFarthestNumericUpDown.Name = "_autoFarthestNumericUpDown"
        Me._autoFarthestNumericUpDown.Size = New System.Drawing.Size(90, 21)
        Me._autoFarthestNumericUpDown.TabIndex = 9
        Me._autoFarthestNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_autoFarthestLabel
        '
        Me._autoFarthestLabel.AutoSize = True
        Me._autoFarthestLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._autoFarthestLabel.Location = New System.Drawing.Point(38, _widthCapacity)
        Me._autoFarthestLabel.Name = "_autoFarthestLabel"
        Me._autoFarthestLabel.Size = New System.Drawing.Size(70, _CapacityColumns)
        Me._autoFarthestLabel.TabIndex = 2
        Me._autoFarthestLabel.Tag = "D0029F0006"
        Me._autoFarthestLabel.Text = "Farthest pipe"
        '
        '_pipeLengthManualRadioButton
        '
        Me._pipeLengthManualRadioButton.AutoSize = True
        Me._pipeLengthManualRadioButton.Location = New System.Drawing.Point(151, 20)
        Me._pipeLengthManualRadioButton.Name = "_pipeLengthManualRadioButton"
        Me._pipeLengthManualRadioButton.Size = New System.Drawing.Size(64, 18)
        Me._pipeLengthManualRadioButton.TabIndex = 10
        Me._pipeLengthManualRadioButton.Tag = "D0029F0007"
        Me._pipeLengthManualRadioButton.Text = "Manual"
        Me._pipeLengthManualRadioButton.UseVisualStyleBackColor = True
        '
        '_pipeLengthAutoRadioButton
        '
        Me._pipeLengthAutoRadioButton.AutoSize = True
        Me._pipeLengthAutoRadioButton.Checked = True
        Me._pipeLengthAutoRadioButton.Location = New System.Drawing.Point(8, 20)
        Me._pipeLengthAutoRadioButton.Name = "_pipeLengthAutoRadioButton"
        Me._pipeLengthAutoRadioButton.Size = New System.Drawing.Size(81, 18)
        Me._pipeLengthAutoRadioButton.TabIndex = 8
        Me._pipeLengthAutoRadioButton.TabStop = True
        Me._pipeLengthAutoRadioButton.Tag = "D0029F0005"
        Me._pipeLengthAutoRadioButton.Text = "Automatic"
        Me._pipeLengthAutoRadioButton.UseVisualStyleBackColor = True
        '
        '_unitPerRowLabel
        '
        Me._unitPerRowLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._unitPerRowLabel.AutoSize = True
        Me._unitPerRowLabel.BackColor = System.Drawing.SystemColors.Control
        Me._unitPerRowLabel.Location = New System.Drawing.Point(620, 9)
        Me._unitPerRowLabel.Name = "_unitPerRowLabel"
        Me._unitPerRowLabel.Size = New System.Drawing.Size(78, 15)
        Me._unitPerRowLabel.TabIndex = 43
        Me._unitPerRowLabel.Tag = "D0029F0011"
        Me._unitPerRowLabel.Text = "Unit per Row"
        '
        '_unitPerRowNumericUpDown
        '
        Me._unitPerRowNumericUpDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._unitPerRowNumericUpDown.Location = New System.Drawing.Point(635, 27)
        Me._unitPerRowNumericUpDown.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me._unitPerRowNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me._unitPerRowNumericUpDown.Name = "_unitPerRowNumericUpDown"
        Me._unitPerRowNumericUpDown.Size = New System.Drawing.Size(60, 21)
        Me._unitPerRowNumericUpDown.TabIndex = _CapacityColumns
        Me._unitPerRowNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._unitPerRowNumericUpDown.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        '_seriesTabControl
        '
        Me._seriesTabControl.Controls.Add(Me._normalIUTabPage)
        Me._seriesTabControl.Controls.Add(Me._normalIUTabPage2)
        Me._seriesTabControl.Controls.Add(Me._normalIUTabPage3)
        Me._seriesTabControl.Controls.Add(Me._normalIUTabPage4)
        Me._seriesTabControl.Controls.Add(Me._normalIUTabPage5)
        Me._seriesTabControl.Controls.Add(Me._normalIUTabPage6)
        Me._seriesTabControl.Controls.Add(Me._normalIUTabPage7)
        Me._seriesTabControl.Controls.Add(Me._normalIUTabPage8)
        Me._seriesTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._seriesTabControl.Location = New System.Drawing.Point(5, 5)
        Me._seriesTabControl.Name = "_seriesTabControl"
        Me._seriesTabControl.SelectedIndex = 0
        Me._seriesTabControl.Size = New System.Drawing.Size(939, 409)
        Me._seriesTabControl.TabIndex = 6
        '
        '_normalIUTabPage
        '
        Me._normalIUTabPage.Controls.Add(Me._indoorunitsC1FlexGrid)
        Me._normalIUTabPage.Location = New System.Drawing.Point(4, 24)
        Me._normalIUTabPage.Name = "_normalIUTabPage"
        Me._normalIUTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._normalIUTabPage.Size = New System.Drawing.Size(931, 381)
        Me._normalIUTabPage.TabIndex = 0
        Me._normalIUTabPage.Tag = ""
        Me._normalIUTabPage.Text = "Indoor Unit"
        Me._normalIUTabPage.UseVisualStyleBackColor = True
        '
        '_indoorunitsC1FlexGrid
        '
        Me._indoorunitsC1FlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        Me._indoorunitsC1FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._indoorunitsC1FlexGrid.ColumnInfo = resources.GetString("_indoorunitsC1FlexGrid.ColumnInfo")
        Me._indoorunitsC1FlexGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._indoorunitsC1FlexGrid.EditOptions = C1.Win.C1FlexGrid.EditFlags.AllEditMask
        Me._indoorunitsC1FlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._indoorunitsC1FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcrossOut
        Me._indoorunitsC1FlexGrid.Location = New System.Drawing.Point(3, 3)
        Me._indoorunitsC1FlexGrid.Name = "_indoorunitsC1FlexGrid"
        Me._indoorunitsC1FlexGrid.Rows.DefaultSize = 18
        Me._indoorunitsC1FlexGrid.Rows.Fixed = 2
        Me._indoorunitsC1FlexGrid.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Never
        Me._indoorunitsC1FlexGrid.Size = New System.Drawing.Size(925, 375)
        Me._indoorunitsC1FlexGrid.StyleInfo = resources.GetString("_indoorunitsC1FlexGrid.StyleInfo")
        Me._indoorunitsC1FlexGrid.TabIndex = 41
        '
        '_normalIUTabPage2
        '
        Me._normalIUTabPage2.Controls.Add(Me._indoorunits2C1FlexGrid)
        Me._normalIUTabPage2.Location = New System.Drawing.Point(4, 24)
        Me._normalIUTabPage2.Name = "_normalIUTabPage2"
        Me._normalIUTabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me._normalIUTabPage2.Size = New System.Drawing.Size(931, 381)
        Me._normalIUTabPage2.TabIndex = 1
        Me._normalIUTabPage2.Text = "Indoor Unit2"
        Me._normalIUTabPage2.UseVisualStyleBackColor = True
        '
        '_indoorunits2C1FlexGrid
        '
        Me._indoorunits2C1FlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        Me._indoorunits2C1FlexGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me._indoorunits2C1FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._indoorunits2C1FlexGrid.ColumnInfo = resources.GetString("_indoorunits2C1FlexGrid.ColumnInfo")
        Me._indoorunits2C1FlexGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._indoorunits2C1FlexGrid.EditOptions = C1.Win.C1FlexGrid.EditFlags.AllEditMask
        Me._indoorunits2C1FlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._indoorunits2C1FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcrossOut
        Me._indoorunits2C1FlexGrid.Location = New System.Drawing.Point(3, 3)
        Me._indoorunits2C1FlexGrid.Name = "_indoorunits2C1FlexGrid"
        Me._indoorunits2C1FlexGrid.Rows.DefaultSize = 18
        Me._indoorunits2C1FlexGrid.Rows.Fixed = 2
        Me._indoorunits2C1FlexGrid.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Never
        Me._indoorunits2C1FlexGrid.Size = New System.Drawing.Size(925, 375)
        Me._indoorunits2C1FlexGrid.StyleInfo = resources.GetString("_indoorunits2C1FlexGrid.StyleInfo")
        Me._indoorunits2C1FlexGrid.TabIndex = 42
        '
        '_normalIUTabPage3
        '
        Me._normalIUTabPage3.Controls.Add(Me._indoorunits3C1FlexGrid)
        Me._normalIUTabPage3.Location = New System.Drawing.Point(4, 24)
        Me._normalIUTabPage3.Name = "_normalIUTabPage3"
        Me._normalIUTabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me._normalIUTabPage3.Size = New System.Drawing.Size(931, 381)
        Me._normalIUTabPage3.TabIndex = 2
        Me._normalIUTabPage3.Text = "Indoor Unit3"
        Me._normalIUTabPage3.UseVisualStyleBackColor = True
        '
        '_indoorunits3C1FlexGrid
        '
        Me._indoorunits3C1FlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        Me._indoorunits3C1FlexGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me._indoorunits3C1FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._indoorunits3C1FlexGrid.ColumnInfo = resources.GetString("_indoorunits3C1FlexGrid.ColumnInfo")
        Me._indoorunits3C1FlexGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._indoorunits3C1FlexGrid.EditOptions = C1.Win.C1FlexGrid.EditFlags.AllEditMask
        Me._indoorunits3C1FlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._indoorunits3C1FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcrossOut
        Me._indoorunits3C1FlexGrid.Location = New System.Drawing.Point(3, 3)
        Me._indoorunits3C1FlexGrid.Name = "_indoorunits3C1FlexGrid"
        Me._indoorunits3C1FlexGrid.Rows.DefaultSize = 18
        Me._indoorunits3C1FlexGrid.Rows.Fixed = 2
        Me._indoorunits3C1FlexGrid.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Never
        Me._indoorunits3C1FlexGrid.Size = New System.Drawing.Size(925, 375)
        Me._indoorunits3C1FlexGrid.StyleInfo = resources.GetString("_indoorunits3C1FlexGrid.StyleInfo")
        Me._indoorunits3C1FlexGrid.TabIndex = 43
        '
        '_normalIUTabPage4
        '
        Me._normalIUTabPage4.Controls.Add(Me._indoorunits4C1FlexGrid)
        Me._normalIUTabPage4.Location = New System.Drawing.Point(4, 24)
        Me._normalIUTabPage4.Name = "_normalIUTabPage4"
        Me._normalIUTabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me._normalIUTabPage4.Size = New System.Drawing.Size(931, 381)
        Me._normalIUTabPage4.TabIndex = 3
        Me._normalIUTabPage4.Text = "Indoorunit4"
        Me._normalIUTabPage4.UseVisualStyleBackColor = True
        '
        '_indoorunits4C1FlexGrid
        '
        Me._indoorunits4C1FlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        Me._indoorunits4C1FlexGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me._indoorunits4C1FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._indoorunits4C1FlexGrid.ColumnInfo = resources.GetString("_indoorunits4C1FlexGrid.ColumnInfo")
        Me._indoorunits4C1FlexGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._indoorunits4C1FlexGrid.EditOptions = C1.Win.C1FlexGrid.EditFlags.AllEditMask
        Me._indoorunits4C1FlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._indoorunits4C1FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcrossOut
        Me._indoorunits4C1FlexGrid.Location = New System.Drawing.Point(3, 3)
        Me._indoorunits4C1FlexGrid.Name = "_indoorunits4C1FlexGrid"
        Me._indoorunits4C1FlexGrid.Rows.DefaultSize = 18
        Me._indoorunits4C1FlexGrid.Rows.Fixed = 2
        Me._indoorunits4C1FlexGrid.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Never
        Me._indoorunits4C1FlexGrid.Size = New System.Drawing.Size(925, 375)
        Me._indoorunits4C1FlexGrid.StyleInfo = resources.GetString("_indoorunits4C1FlexGrid.StyleInfo")
        Me._indoorunits4C1FlexGrid.TabIndex = 44
        '
        '_normalIUTabPage5
        '
        Me._normalIUTabPage5.Controls.Add(Me._indoorunits5C1FlexGrid)
        Me._normalIUTabPage5.Location = New System.Drawing.Point(4, 24)
        Me._normalIUTabPage5.Name = "_normalIUTabPage5"
        Me._normalIUTabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me._normalIUTabPage5.Size = New System.Drawing.Size(931, 381)
        Me._normalIUTabPage5.TabIndex = 4
        Me._normalIUTabPage5.Text = "TabPage1"
        Me._normalIUTabPage5.UseVisualStyleBackColor = True
        '
        '_indoorunits5C1FlexGrid
        '
        Me._indoorunits5C1FlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        Me._indoorunits5C1FlexGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me._indoorunits5C1FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._indoorunits5C1FlexGrid.ColumnInfo = resources.GetString("_indoorunits5C1FlexGrid.ColumnInfo")
        Me._indoorunits5C1FlexGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._indoorunits5C1FlexGrid.EditOptions = C1.Win.C1FlexGrid.EditFlags.AllEditMask
        Me._indoorunits5C1FlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._indoorunits5C1FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcrossOut
        Me._indoorunits5C1FlexGrid.Location = New System.Drawing.Point(3, 3)
        Me._indoorunits5C1FlexGrid.Name = "_indoorunits5C1FlexGrid"
        Me._indoorunits5C1FlexGrid.Rows.DefaultSize = 18
        Me._indoorunits5C1FlexGrid.Rows.Fixed = 2
        Me._indoorunits5C1FlexGrid.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Never
        Me._indoorunits5C1FlexGrid.Size = New System.Drawing.Size(925, 375)
        Me._indoorunits5C1FlexGrid.StyleInfo = resources.GetString("_indoorunits5C1FlexGrid.StyleInfo")
        Me._indoorunits5C1FlexGrid.TabIndex = 45
        '
        '_normalIUTabPage6
        '
        Me._normalIUTabPage6.Controls.Add(Me._indoorunits6C1FlexGrid)
        Me._normalIUTabPage6.Location = New System.Drawing.Point(4, 24)
        Me._normalIUTabPage6.Name = "_normalIUTabPage6"
        Me._normalIUTabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me._normalIUTabPage6.Size = New System.Drawing.Size(931, 381)
        Me._normalIUTabPage6.TabIndex = 5
        Me._normalIUTabPage6.Text = "TabPage1"
        Me._normalIUTabPage6.UseVisualStyleBackColor = True
        '
        '_indoorunits6C1FlexGrid
        '
        Me._indoorunits6C1FlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        Me._indoorunits6C1FlexGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me._indoorunits6C1FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._indoorunits6C1FlexGrid.ColumnInfo = resources.GetString("_indoorunits6C1FlexGrid.ColumnInfo")
        Me._indoorunits6C1FlexGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._indoorunits6C1FlexGrid.EditOptions = C1.Win.C1FlexGrid.EditFlags.AllEditMask
        Me._indoorunits6C1FlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._indoorunits6C1FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcrossOut
        Me._indoorunits6C1FlexGrid.Location = New System.Drawing.Point(3, 3)
        Me._indoorunits6C1FlexGrid.Name = "_indoorunits6C1FlexGrid"
        Me._indoorunits6C1FlexGrid.Rows.DefaultSize = 18
        Me._indoorunits6C1FlexGrid.Rows.Fixed = 2
        Me._indoorunits6C1FlexGrid.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Never
        Me._indoorunits6C1FlexGrid.Size = New System.Drawing.Size(925, 375)
        Me._indoorunits6C1FlexGrid.StyleInfo = resources.GetString("_indoorunits6C1FlexGrid.StyleInfo")
        Me._indoorunits6C1FlexGrid.TabIndex = 45
        '
        '_normalIUTabPage7
        '
        Me._normalIUTabPage7.Controls.Add(Me._indoorunits7C1FlexGrid)
        Me._normalIUTabPage7.Location = New System.Drawing.Point(4, 24)
        Me._normalIUTabPage7.Name = "_normalIUTabPage7"
        Me._normalIUTabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me._normalIUTabPage7.Size = New System.Drawing.Size(931, 381)
        Me._normalIUTabPage7.TabIndex = 6
        Me._normalIUTabPage7.Text = "TabPage2"
        Me._normalIUTabPage7.UseVisualStyleBackColor = True
        '
        '_indoorunits7C1FlexGrid
        '
        Me._indoorunits7C1FlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        Me._indoorunits7C1FlexGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me._indoorunits7C1FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._indoorunits7C1FlexGrid.ColumnInfo = resources.GetString("_indoorunits7C1FlexGrid.ColumnInfo")
        Me._indoorunits7C1FlexGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._indoorunits7C1FlexGrid.EditOptions = C1.Win.C1FlexGrid.EditFlags.AllEditMask
        Me._indoorunits7C1FlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._indoorunits7C1FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcrossOut
        Me._indoorunits7C1FlexGrid.Location = New System.Drawing.Point(3, 3)
        Me._indoorunits7C1FlexGrid.Name = "_indoorunits7C1FlexGrid"
        Me._indoorunits7C1FlexGrid.Rows.DefaultSize = 18
        Me._indoorunits7C1FlexGrid.Rows.Fixed = 2
        Me._indoorunits7C1FlexGrid.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Never
        Me._indoorunits7C1FlexGrid.Size = New System.Drawing.Size(925, 375)
        Me._indoorunits7C1FlexGrid.StyleInfo = resources.GetString("_indoorunits7C1FlexGrid.StyleInfo")
        Me._indoorunits7C1FlexGrid.TabIndex = 45
        '
        '_normalIUTabPage8
        '
        Me._normalIUTabPage8.Controls.Add(Me._indoorunits8C1FlexGrid)
        Me._normalIUTabPage8.Location = New System.Drawing.Point(4, 24)
        Me._normalIUTabPage8.Name = "_normalIUTabPage8"
        Me._normalIUTabPage8.Padding = New System.Windows.Forms.Padding(3)
        Me._normalIUTabPage8.Size = New System.Drawing.Size(931, 381)
        Me._normalIUTabPage8.TabIndex = 7
        Me._normalIUTabPage8.Text = "TabPage3"
        Me._normalIUTabPage8.UseVisualStyleBackColor = True
        '
        '_indoorunits8C1FlexGrid
        '
        Me._indoorunits8C1FlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        Me._indoorunits8C1FlexGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me._indoorunits8C1FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._indoorunits8C1FlexGrid.ColumnInfo = resources.GetString("_indoorunits8C1FlexGrid.ColumnInfo")
        Me._indoorunits8C1FlexGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._indoorunits8C1FlexGrid.EditOptions = C1.Win.C1FlexGrid.EditFlags.AllEditMask
        Me._indoorunits8C1FlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._indoorunits8C1FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcrossOut
        Me._indoorunits8C1FlexGrid.Location = New System.Drawing.Point(3, 3)
        Me._indoorunits8C1FlexGrid.Name = "_indoorunits8C1FlexGrid"
        Me._indoorunits8C1FlexGrid.Rows.DefaultSize = 18
        Me._indoorunits8C1FlexGrid.Rows.Fixed = 2
        Me._indoorunits8C1FlexGrid.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Never
        Me._indoorunits8C1FlexGrid.Size = New System.Drawing.Size(925, 375)
        Me._indoorunits8C1FlexGrid.StyleInfo = resources.GetString("_indoorunits8C1FlexGrid.StyleInfo")
        Me._indoorunits8C1FlexGrid.TabIndex = 45
        '
        '_errorMessageLabel
        '
        Me._errorMessageLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._errorMessageLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._errorMessageLabel.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._errorMessageLabel.ForeColor = System.Drawing.Color.Red
        Me._errorMessageLabel.Location = New System.Drawing.Point(712, 10)
        Me._errorMessageLabel.Name = "_errorMessageLabel"
        Me._errorMessageLabel.Size = New System.Drawing.Size(458, 37)
        Me._errorMessageLabel.TabIndex = 41
        Me._errorMessageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_totalC1FlexGrid
        '
        Me._totalC1FlexGrid.AllowEditing = False
        Me._totalC1FlexGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Fixed3D
        Me._totalC1FlexGrid.ColumnInfo = "3,1,0,0,0,95,Columns:0{Width:87;Style:""TextAlign:LeftCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:90;AllowDragging:False;Style:""TextAlign:RightCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{Width:50;AllowDragging:False;Style:""TextAlign:LeftCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & ""
        Me._totalC1FlexGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me._totalC1FlexGrid.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._totalC1FlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._totalC1FlexGrid.Location = New System.Drawing.Point(6, 41)
        Me._totalC1FlexGrid.Name = "_totalC1FlexGrid"
        Me._totalC1FlexGrid.Rows.Count = 4
        Me._totalC1FlexGrid.Rows.DefaultSize = 18
        Me._totalC1FlexGrid.Rows.Fixed = 0
        Me._totalC1FlexGrid.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me._totalC1FlexGrid.Size = New System.Drawing.Size(228, 72)
        Me._totalC1FlexGrid.TabIndex = 5
        '
        '_iuTotalLabel
        '
        Me._iuTotalLabel.AutoSize = True
        Me._iuTotalLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._iuTotalLabel.Location = New System.Drawing.Point(4, 27)
        Me._iuTotalLabel.Name = "_iuTotalLabel"
        Me._iuTotalLabel.Size = New System.Drawing.Size(152, _CapacityColumns)
        Me._iuTotalLabel.TabIndex = 6
        Me._iuTotalLabel.Tag = "D0019F0060"
        Me._iuTotalLabel.Text = "Indoor Units Total Capacity"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 42)
        '
        '_outputButton
        '
        Me._outputButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator4, Me._printMenuItem, Me.ToolStripSeparator1, Me._pdfOutMenuItem, Me._excelOutMenuItem, Me.ToolStripSeparator5})
        Me._outputButton.Image = CType(resources.GetObject("_outputButton.Image"), System.Drawing.Image)
        Me._outputButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._outputButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._outputButton.Name = "_outputButton"
        Me._outputButton.Size = New System.Drawing.Size(88, 39)
        Me._outputButton.Tag = "D0001F0265"
        Me._outputButton.Text = "Output"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(143, 6)
        '
        '_printMenuItem
        '
        Me._printMenuItem.Image = CType(resources.GetObject("_printMenuItem.Image"), System.Drawing.Image)
        Me._printMenuItem.Name = "_printMenuItem"
        Me._printMenuItem.Size = New System.Drawing.Size(146, 26)
        Me._printMenuItem.Tag = "D0001F0029"
        Me._printMenuItem.Text = "Print"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(143, 6)
        '
        '_pdfOutMenuItem
        '
        Me._pdfOutMenuItem.Image = CType(resources.GetObject("_pdfOutMenuItem.Image"), System.Drawing.Image)
        Me._pdfOutMenuItem.Name = "_pdfOutMenuItem"
        Me._pdfOutMenuItem.Size = New System.Drawing.Size(146, 26)
        Me._pdfOutMenuItem.Tag = "D0001F0282"
        Me._pdfOutMenuItem.Text = "PDF Output"
        '
        '_excelOutMenuItem
        '
        Me._excelOutMenuItem.Image = CType(resources.GetObject("_excelOutMenuItem.Image"), System.Drawing.Image)
        Me._excelOutMenuItem.Name = "_excelOutMenuItem"
        Me._excelOutMenuItem.Size = New System.Drawing.Size(146, 26)
        Me._excelOutMenuItem.Tag = "D0001F0281"
        Me._excelOutMenuItem.Text = "Excel Output"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(143, 6)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 42)
        '
        '_addSystemButton
        '
        Me._addSystemButton.Image = CType(resources.GetObject("_addSystemButton.Image"), System.Drawing.Image)
        Me._addSystemButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._addSystemButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._addSystemButton.Name = "_addSystemButton"
        Me._addSystemButton.Size = New System.Drawing.Size(108, 39)
        Me._addSystemButton.Tag = "D0019F0059"
        Me._addSystemButton.Text = "Add System"
        '
        '_deleteSystemButton
        '
        Me._deleteSystemButton.Image = CType(resources.GetObject("_deleteSystemButton.Image"), System.Drawing.Image)
        Me._deleteSystemButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._deleteSystemButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._deleteSystemButton.Name = "_deleteSystemButton"
        Me._deleteSystemButton.Size = New System.Drawing.Size(123, 39)
        Me._deleteSystemButton.Tag = "D0001F0109"
        Me._deleteSystemButton.Text = "Delete System"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 42)
        '
        '_selectSystenLabel
        '
        Me._selectSystenLabel.Name = "_selectSystenLabel"
        Me._selectSystenLabel.Size = New System.Drawing.Size(55, 39)
        Me._selectSystenLabel.Tag = "D0030F0029"
        Me._selectSystenLabel.Text = "Systems"
        '
        '_systemComboBox
        '
        Me._systemComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me._systemComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me._systemComboBox.AutoSize = False
        Me._systemComboBox.BackColor = System.Drawing.SystemColors.HighlightText
        Me._systemComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._systemComboBox.DropDownWidth = 150
        Me._systemComboBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._systemComboBox.Name = "_systemComboBox"
        Me._systemComboBox.Size = New System.Drawing.Size(150, 23)
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 42)
        '
        'ToolStrip
        '
        Me.ToolStrip.AutoSize = False
        Me.ToolStrip.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._saveButton, Me._saveAsButton, Me.ToolStripSeparator6, Me._outputButton, Me.ToolStripSeparator2, Me._addSystemButton, Me._deleteSystemButton, Me.ToolStripSeparator3, Me._selectSystenLabel, Me._systemComboBox, Me.toolStripSeparator})
        Me.ToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip.Name = "ToolStrip"
        Me.ToolStrip.Size = New System.Drawing.Size(1184, 42)
        Me.ToolStrip.TabIndex = 44
        Me.ToolStrip.Text = "ToolStrip1"
        '
        '_saveButton
        '
        Me._saveButton.Image = CType(resources.GetObject("_saveButton.Image"), System.Drawing.Image)
        Me._saveButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._saveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._saveButton.Name = "_saveButton"
        Me._saveButton.Size = New System.Drawing.Size(70, 39)
        Me._saveButton.Tag = "D0001F0021"
        Me._saveButton.Text = "Save"
        '
        '_saveAsButton
        '
        Me._saveAsButton.Image = CType(resources.GetObject("_saveAsButton.Image"), System.Drawing.Image)
        Me._saveAsButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._saveAsButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._saveAsButton.Name = "_saveAsButton"
        Me._saveAsButton.Size = New System.Drawing.Size(86, 39)
        Me._saveAsButton.Tag = "D0001F0022"
        Me._saveAsButton.Text = "Save As"
        '
        '_rightPanel
        '
        Me._rightPanel.Controls.Add(Me._typeGroup)
        Me._rightPanel.Controls.Add(Me._ouSelectVoltageGroupBox)
        Me._rightPanel.Controls.Add(Me._totalC1FlexGrid)
        Me._rightPanel.Controls.Add(Me._outdoorunitC1FlexGrid)
        Me._rightPanel.Controls.Add(Me._selectOuLabel)
        Me._rightPanel.Controls.Add(Me._iuTotalLabel)
        Me._rightPanel.Controls.Add(Me._ouSelectGroupBox)
        Me._rightPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._rightPanel.Location = New System.Drawing.Point(944, 42)
        Me._rightPanel.MaximumSize = New System.Drawing.Size(240, 0)
        Me._rightPanel.MinimumSize = New System.Drawing.Size(240, 0)
        Me._rightPanel.Name = "_rightPanel"
        Me._rightPanel.Size = New System.Drawing.Size(240, 414)
        Me._rightPanel.TabIndex = 45
        '
        '_typeGroup
        '
        Me._typeGroup.Controls.Add(Me._typeCombo)
        Me._typeGroup.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._typeGroup.Location = New System.Drawing.Point(6, 354)
        Me._typeGroup.Name = "_typeGroup"
        Me._typeGroup.Size = New System.Drawing.Size(228, 48)
        Me._typeGroup.TabIndex = 9
        Me._typeGroup.TabStop = False
        Me._typeGroup.Tag = "D0019F0062"
        Me._typeGroup.Text = "Outdoor Unit Select with"
        Me._typeGroup.Visible = False
        '
        '_typeCombo
        '
        Me._typeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._typeCombo.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._typeCombo.FormattingEnabled = True
        Me._typeCombo.Location = New System.Drawing.Point(9, 17)
        Me._typeCombo.Name = "_typeCombo"
        Me._typeCombo.Size = New System.Drawing.Size(180, 23)
        Me._typeCombo.TabIndex = 0
        '
        '_ouSelectVoltageGroupBox
        '
        Me._ouSelectVoltageGroupBox.Controls.Add(Me._autosizeSinglePhaseRadioButton)
        Me._ouSelectVoltageGroupBox.Controls.Add(Me._autosize230VRadioButton)
        Me._ouSelectVoltageGroupBox.Controls.Add(Me._autosize460VRadioButton)
        Me._ouSelectVoltageGroupBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ouSelectVoltageGroupBox.Location = New System.Drawing.Point(6, 254)
        Me._ouSelectVoltageGroupBox.Name = "_ouSelectVoltageGroupBox"
        Me._ouSelectVoltageGroupBox.Size = New System.Drawing.Size(228, 95)
        Me._ouSelectVoltageGroupBox.TabIndex = 6
        Me._ouSelectVoltageGroupBox.TabStop = False
        Me._ouSelectVoltageGroupBox.Tag = "D0019F0062"
        Me._ouSelectVoltageGroupBox.Text = "Outdoor Unit Select with"
        '
        '_autosizeSinglePhaseRadioButton
        '
        Me._autosizeSinglePhaseRadioButton.AutoSize = True
        Me._autosizeSinglePhaseRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._autosizeSinglePhaseRadioButton.Location = New System.Drawing.Point(9, 44)
        Me._autosizeSinglePhaseRadioButton.Name = "_autosizeSinglePhaseRadioButton"
        Me._autosizeSinglePhaseRadioButton.Size = New System.Drawing.Size(160, 19)
        Me._autosizeSinglePhaseRadioButton.TabIndex = 24
        Me._autosizeSinglePhaseRadioButton.Tag = "D0019F0057"
        Me._autosizeSinglePhaseRadioButton.Text = "208-230V(Single Phase)"
        Me._autosizeSinglePhaseRadioButton.UseVisualStyleBackColor = True
        '
        '_autosize230VRadioButton
        '
        Me._autosize230VRadioButton.AutoSize = True
        Me._autosize230VRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._autosize230VRadioButton.Location = New System.Drawing.Point(9, 19)
        Me._autosize230VRadioButton.Name = "_autosize230VRadioButton"
        Me._autosize230VRadioButton.Size = New System.Drawing.Size(78, 19)
        Me._autosize230VRadioButton.TabIndex = 23
        Me._autosize230VRadioButton.Tag = "D0019F0056"
        Me._autosize230VRadioButton.Text = "208-230V"
        Me._autosize230VRadioButton.UseVisualStyleBackColor = True
        '
        '_autosize460VRadioButton
        '
        Me._autosize460VRadioButton.AutoSize = True
        Me._autosize460VRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._autosize460VRadioButton.Location = New System.Drawing.Point(9, 69)
        Me._autosize460VRadioButton.Name = "_autosize460VRadioButton"
        Me._autosize460VRadioButton.Size = New System.Drawing.Size(53, 19)
        Me._autosize460VRadioButton.TabIndex = 22
        Me._autosize460VRadioButton.Tag = "D0019F0058"
        Me._autosize460VRadioButton.Text = "460V"
        Me._autosize460VRadioButton.UseVisualStyleBackColor = True
        '
        '_outdoorunitC1FlexGrid
        '
        Me._outdoorunitC1FlexGrid.AllowEditing = False
        Me._outdoorunitC1FlexGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Fixed3D
        Me._outdoorunitC1FlexGrid.ColumnInfo = "3,1,0,0,0,95,Columns:0{Width:87;Style:""TextAlign:LeftCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:90;AllowDragging:False;Style:""TextAlign:RightCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{Width:50;AllowDragging:False;Style:""TextAlign:LeftCenter;"";}" & Global.Microsoft.VisualBasic.ChrW(9) & ""
        Me._outdoorunitC1FlexGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me._outdoorunitC1FlexGrid.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outdoorunitC1FlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._outdoorunitC1FlexGrid.Location = New System.Drawing.Point(6, 138)
        Me._outdoorunitC1FlexGrid.Name = "_outdoorunitC1FlexGrid"
        Me._outdoorunitC1FlexGrid.Rows.Count = 3
        Me._outdoorunitC1FlexGrid.Rows.DefaultSize = 18
        Me._outdoorunitC1FlexGrid.Rows.Fixed = 0
        Me._outdoorunitC1FlexGrid.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me._outdoorunitC1FlexGrid.Size = New System.Drawing.Size(228, 55)
        Me._outdoorunitC1FlexGrid.TabIndex = 7
        '
        '_selectOuLabel
        '
        Me._selectOuLabel.AutoSize = True
        Me._selectOuLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._selectOuLabel.Location = New System.Drawing.Point(4, 124)
        Me._selectOuLabel.Name = "_selectOuLabel"
        Me._selectOuLabel.Size = New System.Drawing.Size(168, _CapacityColumns)
        Me._selectOuLabel.TabIndex = 8
        Me._selectOuLabel.Tag = "D0019F0061"
        Me._selectOuLabel.Text = "Outdoor Unit Model / Capacity"
        '
        '_leftPanel
        '
        Me._leftPanel.Controls.Add(Me._seriesTabControl)
        Me._leftPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._leftPanel.Location = New System.Drawing.Point(0, 42)
        Me._leftPanel.Name = "_leftPanel"
        Me._leftPanel.Padding = New System.Windows.Forms.Padding(5, 5, 0, 0)
        Me._leftPanel.Size = New System.Drawing.Size(944, 414)
        Me._leftPanel.TabIndex = 46
        '
        '_toolTip
        '
        Me._toolTip.AutoPopDelay = 3000
        Me._toolTip.InitialDelay = 500
        Me._toolTip.ReshowDelay = 100
        '
        '_bottomPanel
        '
        Me._bottomPanel.BackColor = System.Drawing.SystemColors.Control
        Me._bottomPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._bottomPanel.Controls.Add(Me._pipeLengthGroupBox)
        Me._bottomPanel.Controls.Add(Me._unitPerRowLabel)
        Me._bottomPanel.Controls.Add(Me._unitPerRowNumericUpDown)
        Me._bottomPanel.Controls.Add(Me._errorMessageLabel)
        Me._bottomPanel.Controls.Add(Me._closeButton)
        Me._bottomPanel.Controls.Add(Me._nextButton)
        Me._bottomPanel.Controls.Add(Me._backButton)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(0, 456)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(1184, 108)
        Me._bottomPanel.TabIndex = 47
        '
        'SelectIndoorUnitDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me._closeButton
        Me.ClientSize = New System.Drawing.Size(1184, 564)
        Me.ControlBox = False
        Me.Controls.Add(Me._leftPanel)
        Me.Controls.Add(Me._rightPanel)
        Me.Controls.Add(Me._bottomPanel)
        Me.Controls.Add(Me.ToolStrip)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(1024, 578)
        Me.Name = "SelectIndoorUnitDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "D0029F0000"
        Me.Text = "I List"
        Me._ouSelectGroupBox.ResumeLayout(False)
        Me._ouSelectGroupBox.PerformLayout()
        Me._pipeLengthGroupBox.ResumeLayout(False)
        Me._pipeLengthGroupBox.PerformLayout()
        CType(Me._manualIndoorunitNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._manualBranchingNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._manualMainNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._autoFarthestNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._unitPerRowNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._seriesTabControl.ResumeLayout(False)
        Me._normalIUTabPage.ResumeLayout(False)
        CType(Me._indoorunitsC1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._normalIUTabPage2.ResumeLayout(False)
        CType(Me._indoorunits2C1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._normalIUTabPage3.ResumeLayout(False)
        CType(Me._indoorunits3C1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._normalIUTabPage4.ResumeLayout(False)
        CType(Me._indoorunits4C1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._normalIUTabPage5.ResumeLayout(False)
        CType(Me._indoorunits5C1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._normalIUTabPage6.ResumeLayout(False)
        CType(Me._indoorunits6C1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._normalIUTabPage7.ResumeLayout(False)
        CType(Me._indoorunits7C1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._normalIUTabPage8.ResumeLayout(False)
        CType(Me._indoorunits8C1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._totalC1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip.ResumeLayout(False)
        Me.ToolStrip.PerformLayout()
        Me._rightPanel.ResumeLayout(False)
        Me._rightPanel.PerformLayout()
        Me._typeGroup.ResumeLayout(False)
        Me._ouSelectVoltageGroupBox.ResumeLayout(False)
        Me._ouSelectVoltageGroupBox.PerformLayout()
        CType(Me._outdoorunitC1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._leftPanel.ResumeLayout(False)
        Me._bottomPanel.ResumeLayout(False)
        Me._bottomPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
