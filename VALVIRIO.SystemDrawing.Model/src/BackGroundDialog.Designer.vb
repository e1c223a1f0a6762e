<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BackGroundDialog
	Inherits DialogBaseBase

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

	'Windows フォーム デザイナーで必要です。
	Private components As System.ComponentModel.IContainer

	'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
	'Windows フォーム デザイナーを使用して変更できます。  
	'コード エディターを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BackGroundDialog))
        Me._drawingPanel = New System.Windows.Forms.Panel()
        Me._insertImageButton = New System.Windows.Forms.Button()
        Me._mainToolStrip = New System.Windows.Forms.ToolStrip()
        Me._undoToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me._redoToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me._deleteToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me._fitPageToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me._zoomInToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me._zoomOutToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me._spacifyAreaToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me._gripControlToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me._viewGridLineToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me._adjustmentC1CommandDock = New C1.Win.C1Command.C1CommandDock()
        Me._adjustmentC1DockingTab = New C1.Win.C1Command.C1DockingTab()
        Me._adjustmentC1DockingTabPage = New C1.Win.C1Command.C1DockingTabPage()
        Me._imageSizeAdjustPanel = New System.Windows.Forms.Panel()
        Me._reportAreaSettingCheck = New System.Windows.Forms.CheckBox()
        Me._reportAreaComboBox = New System.Windows.Forms.ComboBox()
        Me._reportAreaSettingLabel = New System.Windows.Forms.Label()
        Me._transparencyLabel = New System.Windows.Forms.Label()
        Me._percentLabel = New System.Windows.Forms.Label()
        Me._transparencyTrackBar = New System.Windows.Forms.TrackBar()
        Me._transparencyNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._imageSizeAdjustmentGroupBox = New System.Windows.Forms.GroupBox()
        Me._xPositionLabel = New System.Windows.Forms.Label()
        Me._aspectRatioCheckBox = New System.Windows.Forms.CheckBox()
        Me._xPositionNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._setButton = New System.Windows.Forms.Button()
        Me._vertivalMagnificationRatioNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._yPositionLabel = New System.Windows.Forms.Label()
        Me._vertivalMagnificationRatioLabel = New System.Windows.Forms.Label()
        Me._yPositionNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._horizontalMagnificationRatioLabel = New System.Windows.Forms.Label()
        Me._horizontalMagnificationRatioNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._toolBarPanel = New System.Windows.Forms.Panel()
        Me._applyToMultiFloorButton = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me._footerPanel = New System.Windows.Forms.Panel()
        Me._mainToolStrip.SuspendLayout()
        CType(Me._adjustmentC1CommandDock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._adjustmentC1CommandDock.SuspendLayout()
        CType(Me._adjustmentC1DockingTab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._adjustmentC1DockingTab.SuspendLayout()
        Me._adjustmentC1DockingTabPage.SuspendLayout()
        Me._imageSizeAdjustPanel.SuspendLayout()
        CType(Me._transparencyTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._transparencyNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._imageSizeAdjustmentGroupBox.SuspendLayout()
        CType(Me._xPositionNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._vertivalMagnificationRatioNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._yPositionNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._horizontalMagnificationRatioNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._toolBarPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me._footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_drawingPanel
        '
        Me._drawingPanel.BackColor = System.Drawing.SystemColors.Window
        Me._drawingPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._drawingPanel.Location = New System.Drawing.Point(0, 0)
        Me._drawingPanel.Name = "_drawingPanel"
        Me._drawingPanel.Size = New System.Drawing.Size(676, 377)
        Me._drawingPanel.TabIndex = 0
        '
        '_insertImageButton
        '
        Me._insertImageButton.Image = CType(resources.GetObject("_insertImageButton.Image"), System.Drawing.Image)
        Me._insertImageButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._insertImageButton.Location = New System.Drawing.Point(12, 9)
        Me._insertImageButton.Name = "_insertImageButton"
        Me._insertImageButton.Size = New System.Drawing.Size(219, 33)
        Me._insertImageButton.TabIndex = 1
        Me._insertImageButton.Tag = "D0070F0001"
        Me._insertImageButton.Text = "Load background image"
        Me._insertImageButton.UseVisualStyleBackColor = True
        '
        '_mainToolStrip
        '
        Me._mainToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me._mainToolStrip.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._mainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me._mainToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me._mainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._undoToolStripButton, Me._redoToolStripButton, Me.ToolStripSeparator1, Me._deleteToolStripButton, Me.ToolStripSeparator2, Me._fitPageToolStripButton, Me._zoomInToolStripButton, Me._zoomOutToolStripButton, Me.ToolStripSeparator3, Me._spacifyAreaToolStripButton, Me._gripControlToolStripButton, Me.ToolStripSeparator4, Me._viewGridLineToolStripButton})
        Me._mainToolStrip.Location = New System.Drawing.Point(233, 8)
        Me._mainToolStrip.Name = "_mainToolStrip"
        Me._mainToolStrip.Size = New System.Drawing.Size(248, 33)
        Me._mainToolStrip.TabIndex = 0
        Me._mainToolStrip.Text = "ToolStrip1"
        '
        '_undoToolStripButton
        '
        Me._undoToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._undoToolStripButton.Image = CType(resources.GetObject("_undoToolStripButton.Image"), System.Drawing.Image)
        Me._undoToolStripButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._undoToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._undoToolStripButton.Name = "_undoToolStripButton"
        Me._undoToolStripButton.Padding = New System.Windows.Forms.Padding(5)
        Me._undoToolStripButton.Size = New System.Drawing.Size(30, 30)
        Me._undoToolStripButton.Tag = "D0001F0039"
        Me._undoToolStripButton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me._undoToolStripButton.ToolTipText = "Undo"
        '
        '_redoToolStripButton
        '
        Me._redoToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._redoToolStripButton.Image = CType(resources.GetObject("_redoToolStripButton.Image"), System.Drawing.Image)
        Me._redoToolStripButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._redoToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._redoToolStripButton.Name = "_redoToolStripButton"
        Me._redoToolStripButton.Padding = New System.Windows.Forms.Padding(5)
        Me._redoToolStripButton.Size = New System.Drawing.Size(30, 30)
        Me._redoToolStripButton.Tag = "D0001F0040"
        Me._redoToolStripButton.Text = "ToolStripButton2"
        Me._redoToolStripButton.ToolTipText = "Redo"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 33)
        '
        '_deleteToolStripButton
        '
        Me._deleteToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._deleteToolStripButton.Image = CType(resources.GetObject("_deleteToolStripButton.Image"), System.Drawing.Image)
        Me._deleteToolStripButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._deleteToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._deleteToolStripButton.Name = "_deleteToolStripButton"
        Me._deleteToolStripButton.Size = New System.Drawing.Size(23, 30)
        Me._deleteToolStripButton.Tag = "D0001F0037"
        Me._deleteToolStripButton.Text = "ToolStripButton1"
        Me._deleteToolStripButton.ToolTipText = "Delete"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 33)
        '
        '_fitPageToolStripButton
        '
        Me._fitPageToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._fitPageToolStripButton.Image = CType(resources.GetObject("_fitPageToolStripButton.Image"), System.Drawing.Image)
        Me._fitPageToolStripButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._fitPageToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._fitPageToolStripButton.Name = "_fitPageToolStripButton"
        Me._fitPageToolStripButton.Size = New System.Drawing.Size(23, 30)
        Me._fitPageToolStripButton.Tag = "D0001F0280"
        Me._fitPageToolStripButton.Text = "ToolStripButton2"
        Me._fitPageToolStripButton.ToolTipText = "Fit Page"
        '
        '_zoomInToolStripButton
        '
        Me._zoomInToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._zoomInToolStripButton.Image = CType(resources.GetObject("_zoomInToolStripButton.Image"), System.Drawing.Image)
        Me._zoomInToolStripButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._zoomInToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._zoomInToolStripButton.Name = "_zoomInToolStripButton"
        Me._zoomInToolStripButton.Size = New System.Drawing.Size(23, 30)
        Me._zoomInToolStripButton.Tag = "D0001F0322"
        Me._zoomInToolStripButton.Text = "ToolStripButton3"
        Me._zoomInToolStripButton.ToolTipText = "Zoom In"
        '
        '_zoomOutToolStripButton
        '
        Me._zoomOutToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._zoomOutToolStripButton.Image = CType(resources.GetObject("_zoomOutToolStripButton.Image"), System.Drawing.Image)
        Me._zoomOutToolStripButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._zoomOutToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._zoomOutToolStripButton.Name = "_zoomOutToolStripButton"
        Me._zoomOutToolStripButton.Size = New System.Drawing.Size(23, 30)
        Me._zoomOutToolStripButton.Tag = "D0001F0323"
        Me._zoomOutToolStripButton.Text = "ToolStripButton4"
        Me._zoomOutToolStripButton.ToolTipText = "Zoom Out"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 33)
        '
        '_spacifyAreaToolStripButton
        '
        Me._spacifyAreaToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._spacifyAreaToolStripButton.Image = CType(resources.GetObject("_spacifyAreaToolStripButton.Image"), System.Drawing.Image)
        Me._spacifyAreaToolStripButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._spacifyAreaToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._spacifyAreaToolStripButton.Name = "_spacifyAreaToolStripButton"
        Me._spacifyAreaToolStripButton.Size = New System.Drawing.Size(23, 30)
        Me._spacifyAreaToolStripButton.Tag = "D0070F0004"
        Me._spacifyAreaToolStripButton.Text = "ToolStripButton5"
        Me._spacifyAreaToolStripButton.ToolTipText = "Spacify Area"
        '
        '_gripControlToolStripButton
        '
        Me._gripControlToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._gripControlToolStripButton.Image = CType(resources.GetObject("_gripControlToolStripButton.Image"), System.Drawing.Image)
        Me._gripControlToolStripButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._gripControlToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._gripControlToolStripButton.Name = "_gripControlToolStripButton"
        Me._gripControlToolStripButton.Size = New System.Drawing.Size(23, 30)
        Me._gripControlToolStripButton.Tag = "D0070F0005"
        Me._gripControlToolStripButton.Text = "ToolStripButton6"
        Me._gripControlToolStripButton.ToolTipText = "Grip Control"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 33)
        '
        '_viewGridLineToolStripButton
        '
        Me._viewGridLineToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._viewGridLineToolStripButton.Image = CType(resources.GetObject("_viewGridLineToolStripButton.Image"), System.Drawing.Image)
        Me._viewGridLineToolStripButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me._viewGridLineToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._viewGridLineToolStripButton.Name = "_viewGridLineToolStripButton"
        Me._viewGridLineToolStripButton.Size = New System.Drawing.Size(23, 30)
        Me._viewGridLineToolStripButton.Tag = "D0070F0006"
        Me._viewGridLineToolStripButton.Text = "ToolStripButton7"
        Me._viewGridLineToolStripButton.ToolTipText = "View GridLine"
        '
        '_adjustmentC1CommandDock
        '
        Me._adjustmentC1CommandDock.AllowFloat = False
        Me._adjustmentC1CommandDock.AutoSize = False
        Me._adjustmentC1CommandDock.Controls.Add(Me._adjustmentC1DockingTab)
        Me._adjustmentC1CommandDock.Dock = System.Windows.Forms.DockStyle.Right
        Me._adjustmentC1CommandDock.Id = 1
        Me._adjustmentC1CommandDock.Location = New System.Drawing.Point(676, 0)
        Me._adjustmentC1CommandDock.Name = "_adjustmentC1CommandDock"
        Me._adjustmentC1CommandDock.Size = New System.Drawing.Size(225, 377)
        '
        '_adjustmentC1DockingTab
        '
        Me._adjustmentC1DockingTab.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me._adjustmentC1DockingTab.Animate = False
        Me._adjustmentC1DockingTab.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._adjustmentC1DockingTab.CanAutoHide = True
        Me._adjustmentC1DockingTab.Controls.Add(Me._adjustmentC1DockingTabPage)
        Me._adjustmentC1DockingTab.Location = New System.Drawing.Point(0, 0)
        Me._adjustmentC1DockingTab.Name = "_adjustmentC1DockingTab"
        Me._adjustmentC1DockingTab.ShowCaption = True
        Me._adjustmentC1DockingTab.ShowSingleTab = False
        Me._adjustmentC1DockingTab.Size = New System.Drawing.Size(225, 377)
        Me._adjustmentC1DockingTab.TabIndex = 0
        Me._adjustmentC1DockingTab.TabsCanFocus = False
        Me._adjustmentC1DockingTab.TabsSpacing = 0
        '
        '_adjustmentC1DockingTabPage
        '
        Me._adjustmentC1DockingTabPage.CaptionVisible = True
        Me._adjustmentC1DockingTabPage.Controls.Add(Me._imageSizeAdjustPanel)
        Me._adjustmentC1DockingTabPage.Location = New System.Drawing.Point(3, 0)
        Me._adjustmentC1DockingTabPage.Name = "_adjustmentC1DockingTabPage"
        Me._adjustmentC1DockingTabPage.Size = New System.Drawing.Size(222, 376)
        Me._adjustmentC1DockingTabPage.TabIndex = 0
        Me._adjustmentC1DockingTabPage.TabStop = False
        Me._adjustmentC1DockingTabPage.Tag = "D0070F0007"
        Me._adjustmentC1DockingTabPage.Text = "Image size Adjustment"
        '
        '_imageSizeAdjustPanel
        '
        Me._imageSizeAdjustPanel.Controls.Add(Me._reportAreaSettingCheck)
        Me._imageSizeAdjustPanel.Controls.Add(Me._reportAreaComboBox)
        Me._imageSizeAdjustPanel.Controls.Add(Me._reportAreaSettingLabel)
        Me._imageSizeAdjustPanel.Controls.Add(Me._transparencyLabel)
        Me._imageSizeAdjustPanel.Controls.Add(Me._percentLabel)
        Me._imageSizeAdjustPanel.Controls.Add(Me._transparencyTrackBar)
        Me._imageSizeAdjustPanel.Controls.Add(Me._transparencyNumericUpDown)
        Me._imageSizeAdjustPanel.Controls.Add(Me._imageSizeAdjustmentGroupBox)
        Me._imageSizeAdjustPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._imageSizeAdjustPanel.Location = New System.Drawing.Point(0, 25)
        Me._imageSizeAdjustPanel.Name = "_imageSizeAdjustPanel"
        Me._imageSizeAdjustPanel.Size = New System.Drawing.Size(222, 351)
        Me._imageSizeAdjustPanel.TabIndex = 10
        '
        '_reportAreaSettingCheck
        '
        Me._reportAreaSettingCheck.AutoSize = True
        Me._reportAreaSettingCheck.Location = New System.Drawing.Point(15, 327)
        Me._reportAreaSettingCheck.Name = "_reportAreaSettingCheck"
        Me._reportAreaSettingCheck.Size = New System.Drawing.Size(15, 14)
        Me._reportAreaSettingCheck.TabIndex = 21
        Me._reportAreaSettingCheck.Tag = ""
        Me._reportAreaSettingCheck.UseVisualStyleBackColor = True
        '
        '_reportAreaComboBox
        '
        Me._reportAreaComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._reportAreaComboBox.FormattingEnabled = True
        Me._reportAreaComboBox.Location = New System.Drawing.Point(36, 323)
        Me._reportAreaComboBox.Name = "_reportAreaComboBox"
        Me._reportAreaComboBox.Size = New System.Drawing.Size(174, 23)
        Me._reportAreaComboBox.TabIndex = 20
        '
        '_reportAreaSettingLabel
        '
        Me._reportAreaSettingLabel.AutoSize = True
        Me._reportAreaSettingLabel.Location = New System.Drawing.Point(15, 305)
        Me._reportAreaSettingLabel.Name = "_reportAreaSettingLabel"
        Me._reportAreaSettingLabel.Size = New System.Drawing.Size(120, 15)
        Me._reportAreaSettingLabel.TabIndex = 19
        Me._reportAreaSettingLabel.Tag = "D0070F0014"
        Me._reportAreaSettingLabel.Text = "Report Drawing Area"
        '
        '_transparencyLabel
        '
        Me._transparencyLabel.AutoSize = True
        Me._transparencyLabel.Location = New System.Drawing.Point(15, 241)
        Me._transparencyLabel.Name = "_transparencyLabel"
        Me._transparencyLabel.Size = New System.Drawing.Size(47, 15)
        Me._transparencyLabel.TabIndex = 15
        Me._transparencyLabel.Tag = "D0001F0550"
        Me._transparencyLabel.Text = "Opacity"
        '
        '_percentLabel
        '
        Me._percentLabel.AutoSize = True
        Me._percentLabel.Location = New System.Drawing.Point(200, 259)
        Me._percentLabel.Name = "_percentLabel"
        Me._percentLabel.Size = New System.Drawing.Size(18, 15)
        Me._percentLabel.TabIndex = 14
        Me._percentLabel.Tag = "D0020F0033"
        Me._percentLabel.Text = "%"
        '
        '_transparencyTrackBar
        '
        Me._transparencyTrackBar.Location = New System.Drawing.Point(6, 259)
        Me._transparencyTrackBar.Maximum = 100
        Me._transparencyTrackBar.Name = "_transparencyTrackBar"
        Me._transparencyTrackBar.Size = New System.Drawing.Size(139, 45)
        Me._transparencyTrackBar.TabIndex = 13
        Me._transparencyTrackBar.TickFrequency = 10
        '
        '_transparencyNumericUpDown
        '
        Me._transparencyNumericUpDown.Location = New System.Drawing.Point(148, 257)
        Me._transparencyNumericUpDown.Name = "_transparencyNumericUpDown"
        Me._transparencyNumericUpDown.Size = New System.Drawing.Size(46, 21)
        Me._transparencyNumericUpDown.TabIndex = 12
        '
        '_imageSizeAdjustmentGroupBox
        '
        Me._imageSizeAdjustmentGroupBox.Controls.Add(Me._xPositionLabel)
        Me._imageSizeAdjustmentGroupBox.Controls.Add(Me._aspectRatioCheckBox)
        Me._imageSizeAdjustmentGroupBox.Controls.Add(Me._xPositionNumericUpDown)
        Me._imageSizeAdjustmentGroupBox.Controls.Add(Me._setButton)
        Me._imageSizeAdjustmentGroupBox.Controls.Add(Me._vertivalMagnificationRatioNumericUpDown)
        Me._imageSizeAdjustmentGroupBox.Controls.Add(Me._yPositionLabel)
        Me._imageSizeAdjustmentGroupBox.Controls.Add(Me._vertivalMagnificationRatioLabel)
        Me._imageSizeAdjustmentGroupBox.Controls.Add(Me._yPositionNumericUpDown)
        Me._imageSizeAdjustmentGroupBox.Controls.Add(Me._horizontalMagnificationRatioLabel)
        Me._imageSizeAdjustmentGroupBox.Controls.Add(Me._horizontalMagnificationRatioNumericUpDown)
        Me._imageSizeAdjustmentGroupBox.Location = New System.Drawing.Point(6, 0)
        Me._imageSizeAdjustmentGroupBox.Margin = New System.Windows.Forms.Padding(0)
        Me._imageSizeAdjustmentGroupBox.Name = "_imageSizeAdjustmentGroupBox"
        Me._imageSizeAdjustmentGroupBox.Size = New System.Drawing.Size(212, 233)
        Me._imageSizeAdjustmentGroupBox.TabIndex = 11
        Me._imageSizeAdjustmentGroupBox.TabStop = False
        '
        '_xPositionLabel
        '
        Me._xPositionLabel.AutoSize = True
        Me._xPositionLabel.Location = New System.Drawing.Point(6, 17)
        Me._xPositionLabel.Name = "_xPositionLabel"
        Me._xPositionLabel.Size = New System.Drawing.Size(68, 15)
        Me._xPositionLabel.TabIndex = 0
        Me._xPositionLabel.Tag = "D0070F0008"
        Me._xPositionLabel.Text = "X Position :"
        '
        '_aspectRatioCheckBox
        '
        Me._aspectRatioCheckBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._aspectRatioCheckBox.AutoSize = True
        Me._aspectRatioCheckBox.Location = New System.Drawing.Point(9, 169)
        Me._aspectRatioCheckBox.Name = "_aspectRatioCheckBox"
        Me._aspectRatioCheckBox.Size = New System.Drawing.Size(139, 19)
        Me._aspectRatioCheckBox.TabIndex = 9
        Me._aspectRatioCheckBox.Tag = "D0070F0012"
        Me._aspectRatioCheckBox.Text = "Maintain aspect ratio"
        Me._aspectRatioCheckBox.UseVisualStyleBackColor = True
        '
        '_xPositionNumericUpDown
        '
        Me._xPositionNumericUpDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._xPositionNumericUpDown.DecimalPlaces = 4
        Me._xPositionNumericUpDown.Location = New System.Drawing.Point(84, 15)
        Me._xPositionNumericUpDown.Maximum = New Decimal(New Integer() {999999999, 0, 0, 262144})
        Me._xPositionNumericUpDown.Minimum = New Decimal(New Integer() {999999999, 0, 0, -2147221504})
        Me._xPositionNumericUpDown.Name = "_xPositionNumericUpDown"
        Me._xPositionNumericUpDown.Size = New System.Drawing.Size(120, 21)
        Me._xPositionNumericUpDown.TabIndex = 2
        Me._xPositionNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_setButton
        '
        Me._setButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._setButton.Location = New System.Drawing.Point(120, 194)
        Me._setButton.Name = "_setButton"
        Me._setButton.Size = New System.Drawing.Size(84, 26)
        Me._setButton.TabIndex = 10
        Me._setButton.Tag = "D0070F0003"
        Me._setButton.Text = "Set"
        Me._setButton.UseVisualStyleBackColor = True
        '
        '_vertivalMagnificationRatioNumericUpDown
        '
        Me._vertivalMagnificationRatioNumericUpDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._vertivalMagnificationRatioNumericUpDown.DecimalPlaces = 4
        Me._vertivalMagnificationRatioNumericUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._vertivalMagnificationRatioNumericUpDown.Location = New System.Drawing.Point(84, 138)
        Me._vertivalMagnificationRatioNumericUpDown.Maximum = New Decimal(New Integer() {999999999, 0, 0, 262144})
        Me._vertivalMagnificationRatioNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._vertivalMagnificationRatioNumericUpDown.Name = "_vertivalMagnificationRatioNumericUpDown"
        Me._vertivalMagnificationRatioNumericUpDown.Size = New System.Drawing.Size(120, 21)
        Me._vertivalMagnificationRatioNumericUpDown.TabIndex = 5
        Me._vertivalMagnificationRatioNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._vertivalMagnificationRatioNumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 65536})
        '
        '_yPositionLabel
        '
        Me._yPositionLabel.AutoSize = True
        Me._yPositionLabel.Location = New System.Drawing.Point(6, 47)
        Me._yPositionLabel.Name = "_yPositionLabel"
        Me._yPositionLabel.Size = New System.Drawing.Size(68, 15)
        Me._yPositionLabel.TabIndex = 2
        Me._yPositionLabel.Tag = "D0070F0009"
        Me._yPositionLabel.Text = "Y Position :"
        '
        '_vertivalMagnificationRatioLabel
        '
        Me._vertivalMagnificationRatioLabel.AutoSize = True
        Me._vertivalMagnificationRatioLabel.Location = New System.Drawing.Point(6, 120)
        Me._vertivalMagnificationRatioLabel.Name = "_vertivalMagnificationRatioLabel"
        Me._vertivalMagnificationRatioLabel.Size = New System.Drawing.Size(161, 15)
        Me._vertivalMagnificationRatioLabel.TabIndex = 6
        Me._vertivalMagnificationRatioLabel.Tag = "D0070F0011"
        Me._vertivalMagnificationRatioLabel.Text = "Magnification ratio (vertical) :"
        '
        '_yPositionNumericUpDown
        '
        Me._yPositionNumericUpDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._yPositionNumericUpDown.DecimalPlaces = 4
        Me._yPositionNumericUpDown.Location = New System.Drawing.Point(84, 45)
        Me._yPositionNumericUpDown.Maximum = New Decimal(New Integer() {999999999, 0, 0, 262144})
        Me._yPositionNumericUpDown.Minimum = New Decimal(New Integer() {999999999, 0, 0, -2147221504})
        Me._yPositionNumericUpDown.Name = "_yPositionNumericUpDown"
        Me._yPositionNumericUpDown.Size = New System.Drawing.Size(120, 21)
        Me._yPositionNumericUpDown.TabIndex = 3
        Me._yPositionNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_horizontalMagnificationRatioLabel
        '
        Me._horizontalMagnificationRatioLabel.AutoSize = True
        Me._horizontalMagnificationRatioLabel.Location = New System.Drawing.Point(6, 78)
        Me._horizontalMagnificationRatioLabel.Name = "_horizontalMagnificationRatioLabel"
        Me._horizontalMagnificationRatioLabel.Size = New System.Drawing.Size(176, 15)
        Me._horizontalMagnificationRatioLabel.TabIndex = 4
        Me._horizontalMagnificationRatioLabel.Tag = "D0070F0010"
        Me._horizontalMagnificationRatioLabel.Text = "Magnification ratio (horizontal) :"
        '
        '_horizontalMagnificationRatioNumericUpDown
        '
        Me._horizontalMagnificationRatioNumericUpDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._horizontalMagnificationRatioNumericUpDown.DecimalPlaces = 4
        Me._horizontalMagnificationRatioNumericUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._horizontalMagnificationRatioNumericUpDown.Location = New System.Drawing.Point(84, 96)
        Me._horizontalMagnificationRatioNumericUpDown.Maximum = New Decimal(New Integer() {999999999, 0, 0, 262144})
        Me._horizontalMagnificationRatioNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me._horizontalMagnificationRatioNumericUpDown.Name = "_horizontalMagnificationRatioNumericUpDown"
        Me._horizontalMagnificationRatioNumericUpDown.Size = New System.Drawing.Size(120, 21)
        Me._horizontalMagnificationRatioNumericUpDown.TabIndex = 4
        Me._horizontalMagnificationRatioNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._horizontalMagnificationRatioNumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 65536})
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(805, 8)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(84, 26)
        Me._cancelButton.TabIndex = 10
        Me._cancelButton.Tag = "D0019F0053"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(715, 8)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(84, 26)
        Me._okButton.TabIndex = 8
        Me._okButton.Tag = "D0010F0007"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_toolBarPanel
        '
        Me._toolBarPanel.Controls.Add(Me._applyToMultiFloorButton)
        Me._toolBarPanel.Controls.Add(Me._insertImageButton)
        Me._toolBarPanel.Controls.Add(Me._mainToolStrip)
        Me._toolBarPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._toolBarPanel.Location = New System.Drawing.Point(0, 0)
        Me._toolBarPanel.Name = "_toolBarPanel"
        Me._toolBarPanel.Size = New System.Drawing.Size(901, 52)
        Me._toolBarPanel.TabIndex = 12
        '
        '_applyToMultiFloorButton
        '
        Me._applyToMultiFloorButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._applyToMultiFloorButton.Location = New System.Drawing.Point(566, 9)
        Me._applyToMultiFloorButton.Name = "_applyToMultiFloorButton"
        Me._applyToMultiFloorButton.Size = New System.Drawing.Size(128, 33)
        Me._applyToMultiFloorButton.TabIndex = 13
        Me._applyToMultiFloorButton.Tag = "D0070F0013"
        Me._applyToMultiFloorButton.Text = "複数階の設定"
        Me._applyToMultiFloorButton.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 52)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(901, 377)
        Me.Panel1.TabIndex = 13
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me._drawingPanel)
        Me.Panel2.Controls.Add(Me._adjustmentC1CommandDock)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(901, 377)
        Me.Panel2.TabIndex = 1
        '
        '_footerPanel
        '
        Me._footerPanel.Controls.Add(Me._cancelButton)
        Me._footerPanel.Controls.Add(Me._okButton)
        Me._footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._footerPanel.Location = New System.Drawing.Point(0, 429)
        Me._footerPanel.Name = "_footerPanel"
        Me._footerPanel.Size = New System.Drawing.Size(901, 46)
        Me._footerPanel.TabIndex = 14
        '
        'BackGroundDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(901, 475)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me._toolBarPanel)
        Me.Controls.Add(Me._footerPanel)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BackGroundDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "BackGroundDialog"
        Me._mainToolStrip.ResumeLayout(False)
        Me._mainToolStrip.PerformLayout()
        CType(Me._adjustmentC1CommandDock, System.ComponentModel.ISupportInitialize).EndInit()
        Me._adjustmentC1CommandDock.ResumeLayout(False)
        CType(Me._adjustmentC1DockingTab, System.ComponentModel.ISupportInitialize).EndInit()
        Me._adjustmentC1DockingTab.ResumeLayout(False)
        Me._adjustmentC1DockingTabPage.ResumeLayout(False)
        Me._imageSizeAdjustPanel.ResumeLayout(False)
        Me._imageSizeAdjustPanel.PerformLayout()
        CType(Me._transparencyTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._transparencyNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._imageSizeAdjustmentGroupBox.ResumeLayout(False)
        Me._imageSizeAdjustmentGroupBox.PerformLayout()
        CType(Me._xPositionNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._vertivalMagnificationRatioNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._yPositionNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._horizontalMagnificationRatioNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._toolBarPanel.ResumeLayout(False)
        Me._toolBarPanel.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me._footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _drawingPanel As System.Windows.Forms.Panel
    Friend WithEvents _insertImageButton As System.Windows.Forms.Button
    Friend WithEvents _mainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents _undoToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _redoToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _adjustmentC1CommandDock As C1.Win.C1Command.C1CommandDock
    Friend WithEvents _adjustmentC1DockingTab As C1.Win.C1Command.C1DockingTab
    Friend WithEvents _adjustmentC1DockingTabPage As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents _vertivalMagnificationRatioNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _vertivalMagnificationRatioLabel As System.Windows.Forms.Label
    Friend WithEvents _horizontalMagnificationRatioNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _horizontalMagnificationRatioLabel As System.Windows.Forms.Label
    Friend WithEvents _yPositionNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _yPositionLabel As System.Windows.Forms.Label
    Friend WithEvents _xPositionNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _xPositionLabel As System.Windows.Forms.Label
    Friend WithEvents _setButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _toolBarPanel As System.Windows.Forms.Panel
    Friend WithEvents _aspectRatioCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _deleteToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _fitPageToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _zoomInToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _zoomOutToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _spacifyAreaToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _gripControlToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _viewGridLineToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents _imageSizeAdjustPanel As System.Windows.Forms.Panel
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _imageSizeAdjustmentGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents _footerPanel As System.Windows.Forms.Panel
    Friend WithEvents _transparencyTrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents _transparencyNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _percentLabel As System.Windows.Forms.Label
    Friend WithEvents _transparencyLabel As System.Windows.Forms.Label
    Friend WithEvents _applyToMultiFloorButton As System.Windows.Forms.Button
    Friend WithEvents _reportAreaSettingCheck As System.Windows.Forms.CheckBox
	Friend WithEvents _reportAreaComboBox As System.Windows.Forms.ComboBox
	Friend WithEvents _reportAreaSettingLabel As System.Windows.Forms.Label
End Class
