Partial Public Class DesignDialog
    Inherits DialogBase

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DesignDialog))
        Me._mainTabControl = New System.Windows.Forms.TabControl()
        Me._iuTabPage = New System.Windows.Forms.TabPage()
        Me._iuGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._comboTabPage = New System.Windows.Forms.TabPage()
        Me._comboSplitContainer = New System.Windows.Forms.SplitContainer()
        Me._comboTree = New System.Windows.Forms.TreeView()
        Me._comboIuGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._bottomPanel = New System.Windows.Forms.Panel()
        Me._unitPerRowNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._unitPerRowLabel = New System.Windows.Forms.Label()
        Me._pipingButton = New System.Windows.Forms.Button()
        Me.Label28 = New System.Windows.Forms.Label()
        Me._buttonPanel = New System.Windows.Forms.Panel()
        Me._addButton = New System.Windows.Forms.Button()
        Me._removeButton = New System.Windows.Forms.Button()
        Me._leftPanel = New System.Windows.Forms.Panel()
        Me._ouInfoGroupBox = New System.Windows.Forms.GroupBox()
        Me._ratioUnitPanel = New System.Windows.Forms.Panel()
        Me._ratioUnitLabel = New System.Windows.Forms.Label()
        Me._capaRatioPanel = New System.Windows.Forms.Panel()
        Me._capaRatioLabel = New System.Windows.Forms.Label()
        Me._capaUnitPanel4 = New System.Windows.Forms.Panel()
        Me._capaUnitLabel4 = New System.Windows.Forms.Label()
        Me._totalHeatPanel = New System.Windows.Forms.Panel()
        Me._totalHeatLabel = New System.Windows.Forms.Label()
        Me._capaUnitPanel3 = New System.Windows.Forms.Panel()
        Me._capaUnitLabel3 = New System.Windows.Forms.Label()
        Me._totalCoolPanel = New System.Windows.Forms.Panel()
        Me._totalCoolLabel = New System.Windows.Forms.Label()
        Me._iuCountPanel = New System.Windows.Forms.Panel()
        Me._iuCountLabel = New System.Windows.Forms.Label()
        Me._capaUnitPanel2 = New System.Windows.Forms.Panel()
        Me._capaUnitLabel2 = New System.Windows.Forms.Label()
        Me._heatCapaPanel = New System.Windows.Forms.Panel()
        Me._heatCapaLabel = New System.Windows.Forms.Label()
        Me._capaUnitPanel1 = New System.Windows.Forms.Panel()
        Me._capaUnitLabel1 = New System.Windows.Forms.Label()
        Me._coolCapaPanel = New System.Windows.Forms.Panel()
        Me._coolCapaLabel = New System.Windows.Forms.Label()
        Me._ouModelPanel = New System.Windows.Forms.Panel()
        Me._ouModelLabel = New System.Windows.Forms.Label()
        Me._systemTypePanel = New System.Windows.Forms.Panel()
        Me._systemTypeLabel = New System.Windows.Forms.Label()
        Me._ouNamePanel = New System.Windows.Forms.Panel()
        Me._ouNameLabel = New System.Windows.Forms.Label()
        Me._systemNumberPanel = New System.Windows.Forms.Panel()
        Me._systemNumberLabel = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me._topPanel = New System.Windows.Forms.Panel()
        Me._exportLabel = New System.Windows.Forms.Label()
        Me._importLabel = New System.Windows.Forms.Label()
        Me._orderLabel = New System.Windows.Forms.Label()
        Me._deleteLabel = New System.Windows.Forms.Label()
        Me._copyLabel = New System.Windows.Forms.Label()
        Me._newLabel = New System.Windows.Forms.Label()
        Me._saveLabel = New System.Windows.Forms.Label()
        Me._exportButton = New System.Windows.Forms.Button()
        Me._designButton = New System.Windows.Forms.Button()
        Me._importButton = New System.Windows.Forms.Button()
        Me._saveBotton = New System.Windows.Forms.Button()
        Me._deleteButton = New System.Windows.Forms.Button()
        Me._orderingDownButton = New System.Windows.Forms.Button()
        Me._newButton = New System.Windows.Forms.Button()
        Me._orderingUpButton = New System.Windows.Forms.Button()
        Me._copyButton = New System.Windows.Forms.Button()
        Me._mainTabControl.SuspendLayout()
        Me._iuTabPage.SuspendLayout()
        CType(Me._iuGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._comboTabPage.SuspendLayout()
        CType(Me._comboSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._comboSplitContainer.Panel1.SuspendLayout()
        Me._comboSplitContainer.Panel2.SuspendLayout()
        Me._comboSplitContainer.SuspendLayout()
        CType(Me._comboIuGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._bottomPanel.SuspendLayout()
        CType(Me._unitPerRowNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._buttonPanel.SuspendLayout()
        Me._leftPanel.SuspendLayout()
        Me._ouInfoGroupBox.SuspendLayout()
        Me._ratioUnitPanel.SuspendLayout()
        Me._capaRatioPanel.SuspendLayout()
        Me._capaUnitPanel4.SuspendLayout()
        Me._totalHeatPanel.SuspendLayout()
        Me._capaUnitPanel3.SuspendLayout()
        Me._totalCoolPanel.SuspendLayout()
        Me._iuCountPanel.SuspendLayout()
        Me._capaUnitPanel2.SuspendLayout()
        Me._heatCapaPanel.SuspendLayout()
        Me._capaUnitPanel1.SuspendLayout()
        Me._coolCapaPanel.SuspendLayout()
        Me._ouModelPanel.SuspendLayout()
        Me._systemTypePanel.SuspendLayout()
        Me._ouNamePanel.SuspendLayout()
        Me._systemNumberPanel.SuspendLayout()
        Me._topPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_mainTabControl
        '
        Me._mainTabControl.Controls.Add(Me._iuTabPage)
        Me._mainTabControl.Controls.Add(Me._comboTabPage)
        Me._mainTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._mainTabControl.Location = New System.Drawing.Point(0, 72)
        Me._mainTabControl.Name = "_mainTabControl"
        Me._mainTabControl.SelectedIndex = 0
        Me._mainTabControl.Size = New System.Drawing.Size(1059, 467)
        Me._mainTabControl.TabIndex = 10
        '
        '_iuTabPage
        '
        Me._iuTabPage.Controls.Add(Me._iuGrid)
        Me._iuTabPage.Location = New System.Drawing.Point(4, 24)
        Me._iuTabPage.Name = "_iuTabPage"
        Me._iuTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._iuTabPage.Size = New System.Drawing.Size(1051, 439)
        Me._iuTabPage.TabIndex = 0
        Me._iuTabPage.Tag = "D0033F0009"
        Me._iuTabPage.Text = "Indoor Unit List"
        Me._iuTabPage.UseVisualStyleBackColor = True
        '
        '_iuGrid
        '
        Me._iuGrid.AllowEditing = False
        Me._iuGrid.ColumnInfo = resources.GetString("_iuGrid.ColumnInfo")
        Me._iuGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._iuGrid.Location = New System.Drawing.Point(3, 3)
        Me._iuGrid.Name = "_iuGrid"
        Me._iuGrid.Rows.DefaultSize = 18
        Me._iuGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.RowRange
        Me._iuGrid.Size = New System.Drawing.Size(1045, 433)
        Me._iuGrid.TabIndex = 0
        '
        '_comboTabPage
        '
        Me._comboTabPage.Controls.Add(Me._comboSplitContainer)
        Me._comboTabPage.Controls.Add(Me._leftPanel)
        Me._comboTabPage.Location = New System.Drawing.Point(4, 24)
        Me._comboTabPage.Name = "_comboTabPage"
        Me._comboTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._comboTabPage.Size = New System.Drawing.Size(1051, 439)
        Me._comboTabPage.TabIndex = 1
        Me._comboTabPage.Tag = "D0033F0010"
        Me._comboTabPage.Text = "Combination"
        Me._comboTabPage.UseVisualStyleBackColor = True
        '
        '_comboSplitContainer
        '
        Me._comboSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me._comboSplitContainer.Location = New System.Drawing.Point(238, 3)
        Me._comboSplitContainer.Name = "_comboSplitContainer"
        '
        '_comboSplitContainer.Panel1
        '
        Me._comboSplitContainer.Panel1.Controls.Add(Me._comboTree)
        Me._comboSplitContainer.Panel1.Padding = New System.Windows.Forms.Padding(6, 12, 3, 12)
        '
        '_comboSplitContainer.Panel2
        '
        Me._comboSplitContainer.Panel2.Controls.Add(Me._comboIuGrid)
        Me._comboSplitContainer.Panel2.Controls.Add(Me._bottomPanel)
        Me._comboSplitContainer.Panel2.Controls.Add(Me.Label28)
        Me._comboSplitContainer.Panel2.Controls.Add(Me._buttonPanel)
        Me._comboSplitContainer.Panel2.Padding = New System.Windows.Forms.Padding(0, 24, 6, 0)
        Me._comboSplitContainer.Size = New System.Drawing.Size(810, 433)
        Me._comboSplitContainer.SplitterDistance = 516
        Me._comboSplitContainer.TabIndex = 4
        '
        '_comboTree
        '
        Me._comboTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me._comboTree.HideSelection = False
        Me._comboTree.HotTracking = True
        Me._comboTree.Location = New System.Drawing.Point(6, 12)
        Me._comboTree.Name = "_comboTree"
        Me._comboTree.ShowNodeToolTips = True
        Me._comboTree.Size = New System.Drawing.Size(507, 409)
        Me._comboTree.TabIndex = 7
        '
        '_comboIuGrid
        '
        Me._comboIuGrid.AllowEditing = False
        Me._comboIuGrid.AutoResize = True
        Me._comboIuGrid.ColumnInfo = resources.GetString("_comboIuGrid.ColumnInfo")
        Me._comboIuGrid.Cursor = System.Windows.Forms.Cursors.Default
        Me._comboIuGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._comboIuGrid.Location = New System.Drawing.Point(55, 24)
        Me._comboIuGrid.Name = "_comboIuGrid"
        Me._comboIuGrid.Rows.Count = 5
        Me._comboIuGrid.Rows.DefaultSize = 18
        Me._comboIuGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.RowRange
        Me._comboIuGrid.Size = New System.Drawing.Size(229, 332)
        Me._comboIuGrid.StyleInfo = resources.GetString("_comboIuGrid.StyleInfo")
        Me._comboIuGrid.TabIndex = 1
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._unitPerRowNumericUpDown)
        Me._bottomPanel.Controls.Add(Me._unitPerRowLabel)
        Me._bottomPanel.Controls.Add(Me._pipingButton)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(55, 356)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(229, 77)
        Me._bottomPanel.TabIndex = 10
        '
        '_unitPerRowNumericUpDown
        '
        Me._unitPerRowNumericUpDown.Location = New System.Drawing.Point(148, 14)
        Me._unitPerRowNumericUpDown.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me._unitPerRowNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me._unitPerRowNumericUpDown.Name = "_unitPerRowNumericUpDown"
        Me._unitPerRowNumericUpDown.Size = New System.Drawing.Size(73, 21)
        Me._unitPerRowNumericUpDown.TabIndex = 4
        Me._unitPerRowNumericUpDown.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        '_unitPerRowLabel
        '
        Me._unitPerRowLabel.AutoSize = True
        Me._unitPerRowLabel.Location = New System.Drawing.Point(63, 16)
        Me._unitPerRowLabel.Name = "_unitPerRowLabel"
        Me._unitPerRowLabel.Size = New System.Drawing.Size(79, 15)
        Me._unitPerRowLabel.TabIndex = 10
        Me._unitPerRowLabel.Tag = "D0029F0011"
        Me._unitPerRowLabel.Text = "Unit Per Row"
        '
        '_pipingButton
        '
        Me._pipingButton.Location = New System.Drawing.Point(81, 46)
        Me._pipingButton.Margin = New System.Windows.Forms.Padding(8)
        Me._pipingButton.Name = "_pipingButton"
        Me._pipingButton.Size = New System.Drawing.Size(140, 23)
        Me._pipingButton.TabIndex = 5
        Me._pipingButton.Tag = "D0033F0035"
        Me._pipingButton.Text = "Piping Schematic"
        Me._pipingButton.UseVisualStyleBackColor = True
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(52, 5)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(128, 15)
        Me.Label28.TabIndex = 3
        Me.Label28.Tag = "D0061F0003"
        Me.Label28.Text = "Selectable Indoor Unit"
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me._addButton)
        Me._buttonPanel.Controls.Add(Me._removeButton)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._buttonPanel.Location = New System.Drawing.Point(0, 24)
        Me._buttonPanel.MaximumSize = New System.Drawing.Size(55, 0)
        Me._buttonPanel.MinimumSize = New System.Drawing.Size(55, 0)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Size = New System.Drawing.Size(55, 409)
        Me._buttonPanel.TabIndex = 0
        '
        '_addButton
        '
        Me._addButton.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._addButton.Location = New System.Drawing.Point(3, 146)
        Me._addButton.Name = "_addButton"
        Me._addButton.Size = New System.Drawing.Size(43, 28)
        Me._addButton.TabIndex = 2
        Me._addButton.Text = "<<"
        Me._addButton.UseVisualStyleBackColor = True
        '
        '_removeButton
        '
        Me._removeButton.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._removeButton.Location = New System.Drawing.Point(3, 184)
        Me._removeButton.Name = "_removeButton"
        Me._removeButton.Size = New System.Drawing.Size(43, 28)
        Me._removeButton.TabIndex = 3
        Me._removeButton.Text = ">>"
        Me._removeButton.UseVisualStyleBackColor = True
        '
        '_leftPanel
        '
        Me._leftPanel.Controls.Add(Me._ouInfoGroupBox)
        Me._leftPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._leftPanel.Location = New System.Drawing.Point(3, 3)
        Me._leftPanel.MaximumSize = New System.Drawing.Size(235, 0)
        Me._leftPanel.MinimumSize = New System.Drawing.Size(235, 0)
        Me._leftPanel.Name = "_leftPanel"
        Me._leftPanel.Padding = New System.Windows.Forms.Padding(6, 10, 6, 6)
        Me._leftPanel.Size = New System.Drawing.Size(235, 433)
        Me._leftPanel.TabIndex = 3
        '
        '_ouInfoGroupBox
        '
        Me._ouInfoGroupBox.AutoSize = True
        Me._ouInfoGroupBox.Controls.Add(Me._ratioUnitPanel)
        Me._ouInfoGroupBox.Controls.Add(Me._capaRatioPanel)
        Me._ouInfoGroupBox.Controls.Add(Me._capaUnitPanel4)
        Me._ouInfoGroupBox.Controls.Add(Me._totalHeatPanel)
        Me._ouInfoGroupBox.Controls.Add(Me._capaUnitPanel3)
        Me._ouInfoGroupBox.Controls.Add(Me._totalCoolPanel)
        Me._ouInfoGroupBox.Controls.Add(Me._iuCountPanel)
        Me._ouInfoGroupBox.Controls.Add(Me._capaUnitPanel2)
        Me._ouInfoGroupBox.Controls.Add(Me._heatCapaPanel)
        Me._ouInfoGroupBox.Controls.Add(Me._capaUnitPanel1)
        Me._ouInfoGroupBox.Controls.Add(Me._coolCapaPanel)
        Me._ouInfoGroupBox.Controls.Add(Me._ouModelPanel)
        Me._ouInfoGroupBox.Controls.Add(Me._systemTypePanel)
        Me._ouInfoGroupBox.Controls.Add(Me._ouNamePanel)
        Me._ouInfoGroupBox.Controls.Add(Me._systemNumberPanel)
        Me._ouInfoGroupBox.Controls.Add(Me.Label25)
        Me._ouInfoGroupBox.Controls.Add(Me.Label18)
        Me._ouInfoGroupBox.Controls.Add(Me.Label17)
        Me._ouInfoGroupBox.Controls.Add(Me.Label16)
        Me._ouInfoGroupBox.Controls.Add(Me.Label15)
        Me._ouInfoGroupBox.Controls.Add(Me.Label13)
        Me._ouInfoGroupBox.Controls.Add(Me.Label11)
        Me._ouInfoGroupBox.Controls.Add(Me.Label9)
        Me._ouInfoGroupBox.Controls.Add(Me.Label7)
        Me._ouInfoGroupBox.Controls.Add(Me.Label5)
        Me._ouInfoGroupBox.Controls.Add(Me.Label3)
        Me._ouInfoGroupBox.Controls.Add(Me.Label2)
        Me._ouInfoGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ouInfoGroupBox.Location = New System.Drawing.Point(6, 10)
        Me._ouInfoGroupBox.Name = "_ouInfoGroupBox"
        Me._ouInfoGroupBox.Size = New System.Drawing.Size(223, 417)
        Me._ouInfoGroupBox.TabIndex = 0
        Me._ouInfoGroupBox.TabStop = False
        Me._ouInfoGroupBox.Tag = "D0061F0000"
        Me._ouInfoGroupBox.Text = "Outdoor Unit Data"
        '
        '_ratioUnitPanel
        '
        Me._ratioUnitPanel.Controls.Add(Me._ratioUnitLabel)
        Me._ratioUnitPanel.Location = New System.Drawing.Point(188, 346)
        Me._ratioUnitPanel.Name = "_ratioUnitPanel"
        Me._ratioUnitPanel.Size = New System.Drawing.Size(18, 15)
        Me._ratioUnitPanel.TabIndex = 25
        '
        '_ratioUnitLabel
        '
        Me._ratioUnitLabel.AutoSize = True
        Me._ratioUnitLabel.BackColor = System.Drawing.Color.Transparent
        Me._ratioUnitLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ratioUnitLabel.Location = New System.Drawing.Point(0, 0)
        Me._ratioUnitLabel.Name = "_ratioUnitLabel"
        Me._ratioUnitLabel.Size = New System.Drawing.Size(18, 15)
        Me._ratioUnitLabel.TabIndex = 26
        Me._ratioUnitLabel.Text = "%"
        '
        '_capaRatioPanel
        '
        Me._capaRatioPanel.Controls.Add(Me._capaRatioLabel)
        Me._capaRatioPanel.Location = New System.Drawing.Point(99, 346)
        Me._capaRatioPanel.Name = "_capaRatioPanel"
        Me._capaRatioPanel.Size = New System.Drawing.Size(60, 15)
        Me._capaRatioPanel.TabIndex = 24
        '
        '_capaRatioLabel
        '
        Me._capaRatioLabel.BackColor = System.Drawing.Color.Transparent
        Me._capaRatioLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._capaRatioLabel.Location = New System.Drawing.Point(0, 0)
        Me._capaRatioLabel.Name = "_capaRatioLabel"
        Me._capaRatioLabel.Size = New System.Drawing.Size(60, 15)
        Me._capaRatioLabel.TabIndex = 25
        Me._capaRatioLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_capaUnitPanel4
        '
        Me._capaUnitPanel4.Controls.Add(Me._capaUnitLabel4)
        Me._capaUnitPanel4.Location = New System.Drawing.Point(162, 318)
        Me._capaUnitPanel4.Name = "_capaUnitPanel4"
        Me._capaUnitPanel4.Size = New System.Drawing.Size(50, 15)
        Me._capaUnitPanel4.TabIndex = 21
        '
        '_capaUnitLabel4
        '
        Me._capaUnitLabel4.BackColor = System.Drawing.Color.Transparent
        Me._capaUnitLabel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me._capaUnitLabel4.Location = New System.Drawing.Point(0, 0)
        Me._capaUnitLabel4.Name = "_capaUnitLabel4"
        Me._capaUnitLabel4.Size = New System.Drawing.Size(50, 15)
        Me._capaUnitLabel4.TabIndex = 22
        Me._capaUnitLabel4.Text = "kW"
        Me._capaUnitLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_totalHeatPanel
        '
        Me._totalHeatPanel.Controls.Add(Me._totalHeatLabel)
        Me._totalHeatPanel.Location = New System.Drawing.Point(99, 318)
        Me._totalHeatPanel.Name = "_totalHeatPanel"
        Me._totalHeatPanel.Size = New System.Drawing.Size(60, 15)
        Me._totalHeatPanel.TabIndex = 19
        '
        '_totalHeatLabel
        '
        Me._totalHeatLabel.BackColor = System.Drawing.Color.Transparent
        Me._totalHeatLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._totalHeatLabel.Location = New System.Drawing.Point(0, 0)
        Me._totalHeatLabel.Name = "_totalHeatLabel"
        Me._totalHeatLabel.Size = New System.Drawing.Size(60, 15)
        Me._totalHeatLabel.TabIndex = 20
        Me._totalHeatLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_capaUnitPanel3
        '
        Me._capaUnitPanel3.Controls.Add(Me._capaUnitLabel3)
        Me._capaUnitPanel3.Location = New System.Drawing.Point(162, 291)
        Me._capaUnitPanel3.Name = "_capaUnitPanel3"
        Me._capaUnitPanel3.Size = New System.Drawing.Size(50, 15)
        Me._capaUnitPanel3.TabIndex = 22
        '
        '_capaUnitLabel3
        '
        Me._capaUnitLabel3.BackColor = System.Drawing.Color.Transparent
        Me._capaUnitLabel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me._capaUnitLabel3.Location = New System.Drawing.Point(0, 0)
        Me._capaUnitLabel3.Name = "_capaUnitLabel3"
        Me._capaUnitLabel3.Size = New System.Drawing.Size(50, 15)
        Me._capaUnitLabel3.TabIndex = 23
        Me._capaUnitLabel3.Text = "kW"
        Me._capaUnitLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_totalCoolPanel
        '
        Me._totalCoolPanel.Controls.Add(Me._totalCoolLabel)
        Me._totalCoolPanel.Location = New System.Drawing.Point(99, 291)
        Me._totalCoolPanel.Name = "_totalCoolPanel"
        Me._totalCoolPanel.Size = New System.Drawing.Size(60, 15)
        Me._totalCoolPanel.TabIndex = 18
        '
        '_totalCoolLabel
        '
        Me._totalCoolLabel.BackColor = System.Drawing.Color.Transparent
        Me._totalCoolLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._totalCoolLabel.Location = New System.Drawing.Point(0, 0)
        Me._totalCoolLabel.Name = "_totalCoolLabel"
        Me._totalCoolLabel.Size = New System.Drawing.Size(60, 15)
        Me._totalCoolLabel.TabIndex = 19
        Me._totalCoolLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_iuCountPanel
        '
        Me._iuCountPanel.Controls.Add(Me._iuCountLabel)
        Me._iuCountPanel.Location = New System.Drawing.Point(123, 255)
        Me._iuCountPanel.Name = "_iuCountPanel"
        Me._iuCountPanel.Size = New System.Drawing.Size(36, 15)
        Me._iuCountPanel.TabIndex = 17
        '
        '_iuCountLabel
        '
        Me._iuCountLabel.BackColor = System.Drawing.Color.Transparent
        Me._iuCountLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._iuCountLabel.Location = New System.Drawing.Point(0, 0)
        Me._iuCountLabel.Name = "_iuCountLabel"
        Me._iuCountLabel.Size = New System.Drawing.Size(36, 15)
        Me._iuCountLabel.TabIndex = 18
        Me._iuCountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_capaUnitPanel2
        '
        Me._capaUnitPanel2.Controls.Add(Me._capaUnitLabel2)
        Me._capaUnitPanel2.Location = New System.Drawing.Point(162, 214)
        Me._capaUnitPanel2.Name = "_capaUnitPanel2"
        Me._capaUnitPanel2.Size = New System.Drawing.Size(50, 15)
        Me._capaUnitPanel2.TabIndex = 26
        '
        '_capaUnitLabel2
        '
        Me._capaUnitLabel2.BackColor = System.Drawing.Color.Transparent
        Me._capaUnitLabel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me._capaUnitLabel2.Location = New System.Drawing.Point(0, 0)
        Me._capaUnitLabel2.Name = "_capaUnitLabel2"
        Me._capaUnitLabel2.Size = New System.Drawing.Size(50, 15)
        Me._capaUnitLabel2.TabIndex = 27
        Me._capaUnitLabel2.Text = "kW"
        Me._capaUnitLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_heatCapaPanel
        '
        Me._heatCapaPanel.Controls.Add(Me._heatCapaLabel)
        Me._heatCapaPanel.Location = New System.Drawing.Point(119, 214)
        Me._heatCapaPanel.Name = "_heatCapaPanel"
        Me._heatCapaPanel.Size = New System.Drawing.Size(40, 15)
        Me._heatCapaPanel.TabIndex = 12
        '
        '_heatCapaLabel
        '
        Me._heatCapaLabel.BackColor = System.Drawing.Color.Transparent
        Me._heatCapaLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._heatCapaLabel.Location = New System.Drawing.Point(0, 0)
        Me._heatCapaLabel.Name = "_heatCapaLabel"
        Me._heatCapaLabel.Size = New System.Drawing.Size(40, 15)
        Me._heatCapaLabel.TabIndex = 13
        Me._heatCapaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_capaUnitPanel1
        '
        Me._capaUnitPanel1.Controls.Add(Me._capaUnitLabel1)
        Me._capaUnitPanel1.Location = New System.Drawing.Point(162, 187)
        Me._capaUnitPanel1.Name = "_capaUnitPanel1"
        Me._capaUnitPanel1.Size = New System.Drawing.Size(50, 15)
        Me._capaUnitPanel1.TabIndex = 27
        '
        '_capaUnitLabel1
        '
        Me._capaUnitLabel1.BackColor = System.Drawing.Color.Transparent
        Me._capaUnitLabel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me._capaUnitLabel1.Location = New System.Drawing.Point(0, 0)
        Me._capaUnitLabel1.Name = "_capaUnitLabel1"
        Me._capaUnitLabel1.Size = New System.Drawing.Size(50, 15)
        Me._capaUnitLabel1.TabIndex = 28
        Me._capaUnitLabel1.Text = "kBTU/h"
        Me._capaUnitLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_coolCapaPanel
        '
        Me._coolCapaPanel.Controls.Add(Me._coolCapaLabel)
        Me._coolCapaPanel.Location = New System.Drawing.Point(119, 187)
        Me._coolCapaPanel.Name = "_coolCapaPanel"
        Me._coolCapaPanel.Size = New System.Drawing.Size(40, 15)
        Me._coolCapaPanel.TabIndex = 10
        '
        '_coolCapaLabel
        '
        Me._coolCapaLabel.BackColor = System.Drawing.Color.Transparent
        Me._coolCapaLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._coolCapaLabel.Location = New System.Drawing.Point(0, 0)
        Me._coolCapaLabel.Name = "_coolCapaLabel"
        Me._coolCapaLabel.Size = New System.Drawing.Size(40, 15)
        Me._coolCapaLabel.TabIndex = 11
        Me._coolCapaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_ouModelPanel
        '
        Me._ouModelPanel.Controls.Add(Me._ouModelLabel)
        Me._ouModelPanel.Location = New System.Drawing.Point(62, 140)
        Me._ouModelPanel.Name = "_ouModelPanel"
        Me._ouModelPanel.Size = New System.Drawing.Size(150, 30)
        Me._ouModelPanel.TabIndex = 8
        '
        '_ouModelLabel
        '
        Me._ouModelLabel.BackColor = System.Drawing.Color.Transparent
        Me._ouModelLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ouModelLabel.Location = New System.Drawing.Point(0, 0)
        Me._ouModelLabel.Name = "_ouModelLabel"
        Me._ouModelLabel.Size = New System.Drawing.Size(150, 30)
        Me._ouModelLabel.TabIndex = 9
        Me._ouModelLabel.Tag = ""
        '
        '_systemTypePanel
        '
        Me._systemTypePanel.Controls.Add(Me._systemTypeLabel)
        Me._systemTypePanel.Location = New System.Drawing.Point(67, 102)
        Me._systemTypePanel.Name = "_systemTypePanel"
        Me._systemTypePanel.Size = New System.Drawing.Size(145, 30)
        Me._systemTypePanel.TabIndex = 6
        '
        '_systemTypeLabel
        '
        Me._systemTypeLabel.BackColor = System.Drawing.Color.Transparent
        Me._systemTypeLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._systemTypeLabel.Location = New System.Drawing.Point(0, 0)
        Me._systemTypeLabel.Name = "_systemTypeLabel"
        Me._systemTypeLabel.Size = New System.Drawing.Size(145, 30)
        Me._systemTypeLabel.TabIndex = 7
        Me._systemTypeLabel.Tag = ""
        '
        '_ouNamePanel
        '
        Me._ouNamePanel.Controls.Add(Me._ouNameLabel)
        Me._ouNamePanel.Location = New System.Drawing.Point(138, 74)
        Me._ouNamePanel.Name = "_ouNamePanel"
        Me._ouNamePanel.Size = New System.Drawing.Size(78, 15)
        Me._ouNamePanel.TabIndex = 28
        '
        '_ouNameLabel
        '
        Me._ouNameLabel.AutoEllipsis = True
        Me._ouNameLabel.BackColor = System.Drawing.Color.Transparent
        Me._ouNameLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ouNameLabel.Location = New System.Drawing.Point(0, 0)
        Me._ouNameLabel.Name = "_ouNameLabel"
        Me._ouNameLabel.Size = New System.Drawing.Size(78, 15)
        Me._ouNameLabel.TabIndex = 29
        Me._ouNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_systemNumberPanel
        '
        Me._systemNumberPanel.Controls.Add(Me._systemNumberLabel)
        Me._systemNumberPanel.Location = New System.Drawing.Point(138, 52)
        Me._systemNumberPanel.Name = "_systemNumberPanel"
        Me._systemNumberPanel.Size = New System.Drawing.Size(78, 15)
        Me._systemNumberPanel.TabIndex = 29
        '
        '_systemNumberLabel
        '
        Me._systemNumberLabel.AutoSize = True
        Me._systemNumberLabel.BackColor = System.Drawing.Color.Transparent
        Me._systemNumberLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._systemNumberLabel.Location = New System.Drawing.Point(0, 0)
        Me._systemNumberLabel.Name = "_systemNumberLabel"
        Me._systemNumberLabel.Size = New System.Drawing.Size(0, 15)
        Me._systemNumberLabel.TabIndex = 3
        Me._systemNumberLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Location = New System.Drawing.Point(7, 346)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(86, 15)
        Me.Label25.TabIndex = 23
        Me.Label25.Tag = "D0033F0033"
        Me.Label25.Text = "Capacity Ratio"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Location = New System.Drawing.Point(7, 318)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(79, 15)
        Me.Label18.TabIndex = 16
        Me.Label18.Tag = "D0033F0032"
        Me.Label18.Text = "Total Heating"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Location = New System.Drawing.Point(8, 291)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(79, 15)
        Me.Label17.TabIndex = 15
        Me.Label17.Tag = "D0033F0031"
        Me.Label17.Text = "Total Cooling"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(8, 262)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(104, 15)
        Me.Label16.TabIndex = 14
        Me.Label16.Tag = "D0061F0002"
        Me.Label16.Text = "Indoor  unit Count"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Location = New System.Drawing.Point(8, 247)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(67, 15)
        Me.Label15.TabIndex = 13
        Me.Label15.Tag = "D0061F0001"
        Me.Label15.Text = "Connected"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(8, 214)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(100, 15)
        Me.Label13.TabIndex = 11
        Me.Label13.Tag = "D0033F0028"
        Me.Label13.Text = "Heating Capacity"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(8, 187)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(100, 15)
        Me.Label11.TabIndex = 9
        Me.Label11.Tag = "D0033F0027"
        Me.Label11.Text = "Cooling Capacity"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 140)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(40, 15)
        Me.Label9.TabIndex = 7
        Me.Label9.Tag = "D0033F0025"
        Me.Label9.Text = "Model"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 102)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(57, 15)
        Me.Label7.TabIndex = 5
        Me.Label7.Tag = "D0033F0023"
        Me.Label7.Text = "Unit Type"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(62, 74)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 15)
        Me.Label5.TabIndex = 3
        Me.Label5.Tag = "D0033F0022"
        Me.Label5.Text = "Name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(62, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 15)
        Me.Label3.TabIndex = 1
        Me.Label3.Tag = "D0033F0021"
        Me.Label3.Text = "Number"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(7, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 15)
        Me.Label2.TabIndex = 0
        Me.Label2.Tag = "D0033F0020"
        Me.Label2.Text = "Refrigerant Cycle"
        '
        '_topPanel
        '
        Me._topPanel.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me._topPanel.Controls.Add(Me._exportLabel)
        Me._topPanel.Controls.Add(Me._importLabel)
        Me._topPanel.Controls.Add(Me._orderLabel)
        Me._topPanel.Controls.Add(Me._deleteLabel)
        Me._topPanel.Controls.Add(Me._copyLabel)
        Me._topPanel.Controls.Add(Me._newLabel)
        Me._topPanel.Controls.Add(Me._saveLabel)
        Me._topPanel.Controls.Add(Me._exportButton)
        Me._topPanel.Controls.Add(Me._designButton)
        Me._topPanel.Controls.Add(Me._importButton)
        Me._topPanel.Controls.Add(Me._saveBotton)
        Me._topPanel.Controls.Add(Me._deleteButton)
        Me._topPanel.Controls.Add(Me._orderingDownButton)
        Me._topPanel.Controls.Add(Me._newButton)
        Me._topPanel.Controls.Add(Me._orderingUpButton)
        Me._topPanel.Controls.Add(Me._copyButton)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._topPanel.Location = New System.Drawing.Point(0, 0)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Size = New System.Drawing.Size(1059, 72)
        Me._topPanel.TabIndex = 9
        '
        '_exportLabel
        '
        Me._exportLabel.AutoSize = True
        Me._exportLabel.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._exportLabel.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me._exportLabel.Location = New System.Drawing.Point(445, 49)
        Me._exportLabel.Name = "_exportLabel"
        Me._exportLabel.Size = New System.Drawing.Size(41, 15)
        Me._exportLabel.TabIndex = 10
        Me._exportLabel.Tag = "D0033F0007"
        Me._exportLabel.Text = "Export"
        '
        '_importLabel
        '
        Me._importLabel.AutoSize = True
        Me._importLabel.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._importLabel.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me._importLabel.Location = New System.Drawing.Point(395, 49)
        Me._importLabel.Name = "_importLabel"
        Me._importLabel.Size = New System.Drawing.Size(42, 15)
        Me._importLabel.TabIndex = 11
        Me._importLabel.Tag = "D0033F0006"
        Me._importLabel.Text = "Import"
        '
        '_orderLabel
        '
        Me._orderLabel.AutoSize = True
        Me._orderLabel.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._orderLabel.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me._orderLabel.Location = New System.Drawing.Point(307, 49)
        Me._orderLabel.Name = "_orderLabel"
        Me._orderLabel.Size = New System.Drawing.Size(55, 15)
        Me._orderLabel.TabIndex = 7
        Me._orderLabel.Tag = "D0033F0005"
        Me._orderLabel.Text = "Ordering"
        '
        '_deleteLabel
        '
        Me._deleteLabel.AutoSize = True
        Me._deleteLabel.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._deleteLabel.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me._deleteLabel.Location = New System.Drawing.Point(166, 49)
        Me._deleteLabel.Name = "_deleteLabel"
        Me._deleteLabel.Size = New System.Drawing.Size(43, 15)
        Me._deleteLabel.TabIndex = 12
        Me._deleteLabel.Tag = "D0033F0004"
        Me._deleteLabel.Text = "Delete"
        '
        '_copyLabel
        '
        Me._copyLabel.AutoSize = True
        Me._copyLabel.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._copyLabel.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me._copyLabel.Location = New System.Drawing.Point(119, 49)
        Me._copyLabel.Name = "_copyLabel"
        Me._copyLabel.Size = New System.Drawing.Size(35, 15)
        Me._copyLabel.TabIndex = 13
        Me._copyLabel.Tag = "D0033F0003"
        Me._copyLabel.Text = "Copy"
        '
        '_newLabel
        '
        Me._newLabel.AutoSize = True
        Me._newLabel.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._newLabel.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me._newLabel.Location = New System.Drawing.Point(71, 49)
        Me._newLabel.Name = "_newLabel"
        Me._newLabel.Size = New System.Drawing.Size(32, 15)
        Me._newLabel.TabIndex = 14
        Me._newLabel.Tag = "D0033F0002"
        Me._newLabel.Text = "New"
        '
        '_saveLabel
        '
        Me._saveLabel.AutoSize = True
        Me._saveLabel.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._saveLabel.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me._saveLabel.Location = New System.Drawing.Point(12, 49)
        Me._saveLabel.Name = "_saveLabel"
        Me._saveLabel.Size = New System.Drawing.Size(34, 15)
        Me._saveLabel.TabIndex = 15
        Me._saveLabel.Tag = "D0033F0001"
        Me._saveLabel.Text = "Save"
        '
        '_exportButton
        '
        Me._exportButton.FlatAppearance.BorderSize = 0
        Me._exportButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._exportButton.Image = CType(resources.GetObject("_exportButton.Image"), System.Drawing.Image)
        Me._exportButton.Location = New System.Drawing.Point(446, 6)
        Me._exportButton.Name = "_exportButton"
        Me._exportButton.Size = New System.Drawing.Size(40, 40)
        Me._exportButton.TabIndex = 8
        Me._exportButton.Tag = ""
        Me._exportButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._exportButton.UseVisualStyleBackColor = True
        '
        '_designButton
        '
        Me._designButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._designButton.Location = New System.Drawing.Point(927, 12)
        Me._designButton.Name = "_designButton"
        Me._designButton.Size = New System.Drawing.Size(120, 26)
        Me._designButton.TabIndex = 9
        Me._designButton.Tag = "D0033F0008"
        Me._designButton.Text = "Design condition"
        Me._designButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._designButton.UseVisualStyleBackColor = True
        '
        '_importButton
        '
        Me._importButton.FlatAppearance.BorderSize = 0
        Me._importButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._importButton.Image = CType(resources.GetObject("_importButton.Image"), System.Drawing.Image)
        Me._importButton.Location = New System.Drawing.Point(396, 6)
        Me._importButton.Name = "_importButton"
        Me._importButton.Size = New System.Drawing.Size(40, 40)
        Me._importButton.TabIndex = 7
        Me._importButton.Tag = ""
        Me._importButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._importButton.UseVisualStyleBackColor = True
        '
        '_saveBotton
        '
        Me._saveBotton.FlatAppearance.BorderSize = 0
        Me._saveBotton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._saveBotton.Image = CType(resources.GetObject("_saveBotton.Image"), System.Drawing.Image)
        Me._saveBotton.Location = New System.Drawing.Point(7, 6)
        Me._saveBotton.Name = "_saveBotton"
        Me._saveBotton.Size = New System.Drawing.Size(40, 40)
        Me._saveBotton.TabIndex = 1
        Me._saveBotton.Tag = ""
        Me._saveBotton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._saveBotton.UseVisualStyleBackColor = True
        '
        '_deleteButton
        '
        Me._deleteButton.FlatAppearance.BorderSize = 0
        Me._deleteButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._deleteButton.Image = CType(resources.GetObject("_deleteButton.Image"), System.Drawing.Image)
        Me._deleteButton.Location = New System.Drawing.Point(167, 6)
        Me._deleteButton.Name = "_deleteButton"
        Me._deleteButton.Size = New System.Drawing.Size(40, 40)
        Me._deleteButton.TabIndex = 4
        Me._deleteButton.Tag = ""
        Me._deleteButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._deleteButton.UseVisualStyleBackColor = True
        '
        '_orderingDownButton
        '
        Me._orderingDownButton.FlatAppearance.BorderSize = 0
        Me._orderingDownButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._orderingDownButton.Image = CType(resources.GetObject("_orderingDownButton.Image"), System.Drawing.Image)
        Me._orderingDownButton.Location = New System.Drawing.Point(334, 6)
        Me._orderingDownButton.Name = "_orderingDownButton"
        Me._orderingDownButton.Size = New System.Drawing.Size(44, 40)
        Me._orderingDownButton.TabIndex = 6
        Me._orderingDownButton.Tag = ""
        Me._orderingDownButton.Text = "Down"
        Me._orderingDownButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._orderingDownButton.UseVisualStyleBackColor = True
        '
        '_newButton
        '
        Me._newButton.FlatAppearance.BorderSize = 0
        Me._newButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._newButton.Image = CType(resources.GetObject("_newButton.Image"), System.Drawing.Image)
        Me._newButton.Location = New System.Drawing.Point(67, 6)
        Me._newButton.Name = "_newButton"
        Me._newButton.Size = New System.Drawing.Size(40, 40)
        Me._newButton.TabIndex = 2
        Me._newButton.Tag = ""
        Me._newButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._newButton.UseVisualStyleBackColor = True
        '
        '_orderingUpButton
        '
        Me._orderingUpButton.FlatAppearance.BorderSize = 0
        Me._orderingUpButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._orderingUpButton.Image = CType(resources.GetObject("_orderingUpButton.Image"), System.Drawing.Image)
        Me._orderingUpButton.Location = New System.Drawing.Point(288, 6)
        Me._orderingUpButton.Name = "_orderingUpButton"
        Me._orderingUpButton.Size = New System.Drawing.Size(44, 40)
        Me._orderingUpButton.TabIndex = 5
        Me._orderingUpButton.Tag = ""
        Me._orderingUpButton.Text = "Up"
        Me._orderingUpButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._orderingUpButton.UseVisualStyleBackColor = True
        '
        '_copyButton
        '
        Me._copyButton.FlatAppearance.BorderSize = 0
        Me._copyButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._copyButton.Image = CType(resources.GetObject("_copyButton.Image"), System.Drawing.Image)
        Me._copyButton.Location = New System.Drawing.Point(117, 6)
        Me._copyButton.Name = "_copyButton"
        Me._copyButton.Size = New System.Drawing.Size(40, 40)
        Me._copyButton.TabIndex = 3
        Me._copyButton.Tag = ""
        Me._copyButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._copyButton.UseVisualStyleBackColor = True
        '
        'DesignDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Maroon
        Me.ClientSize = New System.Drawing.Size(1059, 539)
        Me.Controls.Add(Me._mainTabControl)
        Me.Controls.Add(Me._topPanel)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DesignDialog"
        Me.Text = "DesignDialog"
        Me._mainTabControl.ResumeLayout(False)
        Me._iuTabPage.ResumeLayout(False)
        CType(Me._iuGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._comboTabPage.ResumeLayout(False)
        Me._comboSplitContainer.Panel1.ResumeLayout(False)
        Me._comboSplitContainer.Panel2.ResumeLayout(False)
        Me._comboSplitContainer.Panel2.PerformLayout()
        CType(Me._comboSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me._comboSplitContainer.ResumeLayout(False)
        CType(Me._comboIuGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._bottomPanel.ResumeLayout(False)
        Me._bottomPanel.PerformLayout()
        CType(Me._unitPerRowNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._buttonPanel.ResumeLayout(False)
        Me._leftPanel.ResumeLayout(False)
        Me._leftPanel.PerformLayout()
        Me._ouInfoGroupBox.ResumeLayout(False)
        Me._ouInfoGroupBox.PerformLayout()
        Me._ratioUnitPanel.ResumeLayout(False)
        Me._ratioUnitPanel.PerformLayout()
        Me._capaRatioPanel.ResumeLayout(False)
        Me._capaUnitPanel4.ResumeLayout(False)
        Me._totalHeatPanel.ResumeLayout(False)
        Me._capaUnitPanel3.ResumeLayout(False)
        Me._totalCoolPanel.ResumeLayout(False)
        Me._iuCountPanel.ResumeLayout(False)
        Me._capaUnitPanel2.ResumeLayout(False)
        Me._heatCapaPanel.ResumeLayout(False)
        Me._capaUnitPanel1.ResumeLayout(False)
        Me._coolCapaPanel.ResumeLayout(False)
        Me._ouModelPanel.ResumeLayout(False)
        Me._systemTypePanel.ResumeLayout(False)
        Me._ouNamePanel.ResumeLayout(False)
        Me._systemNumberPanel.ResumeLayout(False)
        Me._systemNumberPanel.PerformLayout()
        Me._topPanel.ResumeLayout(False)
        Me._topPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
