Partial Class PrintDialog
	Inherits DialogBase

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintDialog))
		Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("TestNode")
		Me.useThePrinterGroupBox = New System.Windows.Forms.GroupBox()
		Me.monochromeRadioButton = New System.Windows.Forms.RadioButton()
		Me.colorRadioButton = New System.Windows.Forms.RadioButton()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.paperSizeLabel = New System.Windows.Forms.Label()
		Me.paperSizeComboBox = New System.Windows.Forms.ComboBox()
		Me.printerLabel = New System.Windows.Forms.Label()
		Me.printerComboBox = New System.Windows.Forms.ComboBox()
		Me.HeaderSettingButton = New System.Windows.Forms.Button()
		Me.generateButton = New System.Windows.Forms.Button()
		Me.closeButton = New System.Windows.Forms.Button()
		Me.printSettingTabControl = New System.Windows.Forms.TabControl()
		Me.PrintingTabPage = New System.Windows.Forms.TabPage()
		Me.approxPagesLabel = New System.Windows.Forms.Label()
		Me.approxPagesTitleLabel = New System.Windows.Forms.Label()
		Me.optionsGroup = New System.Windows.Forms.GroupBox()
		Me.sdOptions = New System.Windows.Forms.Panel()
		Me.sdOption5 = New System.Windows.Forms.CheckBox()
		Me.sdOption4 = New System.Windows.Forms.CheckBox()
		Me.sdOption2 = New System.Windows.Forms.CheckBox()
		Me.sdOption1 = New System.Windows.Forms.CheckBox()
		Me.sdOption3 = New System.Windows.Forms.CheckBox()
		Me.cadSystemOptions = New System.Windows.Forms.Panel()
		Me.cadSystemOption2 = New System.Windows.Forms.CheckBox()
		Me.cadSystemOption1 = New System.Windows.Forms.CheckBox()
		Me.cadWiringOptions = New System.Windows.Forms.Panel()
		Me.cadWiringOption4 = New System.Windows.Forms.CheckBox()
		Me.cadWiringOption2 = New System.Windows.Forms.CheckBox()
		Me.cadWiringOption1 = New System.Windows.Forms.CheckBox()
		Me.cadPipingOptions = New System.Windows.Forms.Panel()
		Me.cadPipingOption2 = New System.Windows.Forms.CheckBox()
		Me.isometricOptions = New System.Windows.Forms.Panel()
		Me.isometricOptions1 = New System.Windows.Forms.Label()
		Me.isometricOptions2 = New System.Windows.Forms.ComboBox()
		Me.spcOptions = New System.Windows.Forms.Panel()
		Me.spcOption10 = New System.Windows.Forms.CheckBox()
		Me.spcOption9 = New System.Windows.Forms.CheckBox()
		Me.spcOption3 = New System.Windows.Forms.CheckBox()
		Me.spcOption7 = New System.Windows.Forms.CheckBox()
		Me.spcOption5 = New System.Windows.Forms.CheckBox()
		Me.spcOption2 = New System.Windows.Forms.CheckBox()
		Me.spcOption8 = New System.Windows.Forms.CheckBox()
		Me.spcOption6 = New System.Windows.Forms.CheckBox()
		Me.spcOption4 = New System.Windows.Forms.CheckBox()
		Me.spcOption1 = New System.Windows.Forms.CheckBox()
		Me.selOptions = New System.Windows.Forms.Panel()
		Me.selOption1 = New System.Windows.Forms.CheckBox()
		Me.csOptions = New System.Windows.Forms.Panel()
		Me.csOption1 = New System.Windows.Forms.CheckBox()
		Me.pwdOptions = New System.Windows.Forms.Panel()
		Me.pwdOption2 = New System.Windows.Forms.CheckBox()
		Me.pwdOption1 = New System.Windows.Forms.CheckBox()
		Me.pwdOption3 = New System.Windows.Forms.CheckBox()
		Me.swdOptions = New System.Windows.Forms.Panel()
		Me.swdOption1 = New System.Windows.Forms.CheckBox()
		Me.swdOption2 = New System.Windows.Forms.CheckBox()
		Me.pwrwdOptions = New System.Windows.Forms.Panel()
		Me.pwrwdOption1 = New System.Windows.Forms.CheckBox()
		Me.pwrwdOption2 = New System.Windows.Forms.CheckBox()
		Me.pelOptions = New System.Windows.Forms.Panel()
		Me.pelOption2 = New System.Windows.Forms.CheckBox()
		Me.pelOption1 = New System.Windows.Forms.CheckBox()
		Me.soOptions = New System.Windows.Forms.Panel()
		Me.soOption2 = New System.Windows.Forms.CheckBox()
		Me.soOption1 = New System.Windows.Forms.CheckBox()
		Me.idOptions = New System.Windows.Forms.Panel()
		Me.msOptions = New System.Windows.Forms.Panel()
		Me.pawdOptions = New System.Windows.Forms.Panel()
		Me.pawdOption2 = New System.Windows.Forms.CheckBox()
		Me.pawdOption1 = New System.Windows.Forms.CheckBox()
		Me.printImage = New System.Windows.Forms.PictureBox()
		Me.printItemList = New System.Windows.Forms.ListBox()
		Me.submittalDataTabPage = New System.Windows.Forms.TabPage()
		Me.submittalDataList = New System.Windows.Forms.ListBox()
		Me.salesDataTabPage = New System.Windows.Forms.TabPage()
		Me.salesDataList = New System.Windows.Forms.CheckedListBox()
		Me.pdfMergeSettingsTabPage = New System.Windows.Forms.TabPage()
		Me.downPdfButton = New System.Windows.Forms.Button()
		Me.upPdfButton = New System.Windows.Forms.Button()
		Me.removePdfButton = New System.Windows.Forms.Button()
		Me.addPdfButton = New System.Windows.Forms.Button()
		Me.addPdfPositionPanel = New System.Windows.Forms.Panel()
		Me.endOfExportRadioButton = New System.Windows.Forms.RadioButton()
		Me.startOfExportRadioButton = New System.Windows.Forms.RadioButton()
		Me.addTherePdfGuideLabel = New System.Windows.Forms.Label()
		Me.addPdfList = New System.Windows.Forms.ListBox()
		Me.addPdfGuideLabel = New System.Windows.Forms.Label()
		Me.outputProfileTabPage = New System.Windows.Forms.TabPage()
		Me.profilesGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me._menuToolStrip = New System.Windows.Forms.ToolStrip()
		Me._saveStripButton = New System.Windows.Forms.ToolStripButton()
		Me._newStripButton = New System.Windows.Forms.ToolStripButton()
		Me._cancelStripButton = New System.Windows.Forms.ToolStripButton()
		Me._removeStripButton = New System.Windows.Forms.ToolStripButton()
		Me.profileTreeView = New VALVIRIO.SystemDrawing.Model.TreeViewEx()
		Me.selectAllProfileCheck = New System.Windows.Forms.CheckBox()
		Me.qualityComboBox = New System.Windows.Forms.ComboBox()
		Me.qualityLabel = New System.Windows.Forms.Label()
		Me.templatesLabel = New System.Windows.Forms.Label()
		Me.projectNameLabel = New System.Windows.Forms.Label()
		Me.projectLabel = New System.Windows.Forms.Label()
		Me.selectAllCheck = New System.Windows.Forms.CheckBox()
		Me.previewButton = New System.Windows.Forms.Button()
		Me.systemsLabel = New System.Windows.Forms.Label()
		Me.selectAllSystemCheck = New System.Windows.Forms.CheckBox()
		Me._editSystemsButton = New System.Windows.Forms.Button()
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.systemSelectList = New System.Windows.Forms.CheckedListBox()
		Me.Panel2 = New System.Windows.Forms.Panel()
		Me.printItemSelectList = New System.Windows.Forms.CheckedListBox()
		Me.useThePrinterGroupBox.SuspendLayout()
		Me.printSettingTabControl.SuspendLayout()
		Me.PrintingTabPage.SuspendLayout()
		Me.optionsGroup.SuspendLayout()
		Me.sdOptions.SuspendLayout()
		Me.cadSystemOptions.SuspendLayout()
		Me.cadWiringOptions.SuspendLayout()
		Me.cadPipingOptions.SuspendLayout()
		Me.isometricOptions.SuspendLayout()
		Me.spcOptions.SuspendLayout()
		Me.selOptions.SuspendLayout()
		Me.csOptions.SuspendLayout()
		Me.pwdOptions.SuspendLayout()
		Me.swdOptions.SuspendLayout()
		Me.pwrwdOptions.SuspendLayout()
		Me.pelOptions.SuspendLayout()
		Me.soOptions.SuspendLayout()
		Me.pawdOptions.SuspendLayout()
		CType(Me.printImage, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.submittalDataTabPage.SuspendLayout()
		Me.salesDataTabPage.SuspendLayout()
		Me.pdfMergeSettingsTabPage.SuspendLayout()
		Me.addPdfPositionPanel.SuspendLayout()
		Me.outputProfileTabPage.SuspendLayout()
		CType(Me.profilesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._menuToolStrip.SuspendLayout()
		Me.Panel1.SuspendLayout()
		Me.Panel2.SuspendLayout()
		Me.SuspendLayout()
		'
		'useThePrinterGroupBox
		'
		Me.useThePrinterGroupBox.Controls.Add(Me.monochromeRadioButton)
		Me.useThePrinterGroupBox.Controls.Add(Me.colorRadioButton)
		Me.useThePrinterGroupBox.Controls.Add(Me.Label2)
		Me.useThePrinterGroupBox.Controls.Add(Me.paperSizeLabel)
		Me.useThePrinterGroupBox.Controls.Add(Me.paperSizeComboBox)
		Me.useThePrinterGroupBox.Controls.Add(Me.printerLabel)
		Me.useThePrinterGroupBox.Controls.Add(Me.printerComboBox)
		Me.useThePrinterGroupBox.Location = New System.Drawing.Point(12, 55)
		Me.useThePrinterGroupBox.Name = "useThePrinterGroupBox"
		Me.useThePrinterGroupBox.Size = New System.Drawing.Size(386, 70)
		Me.useThePrinterGroupBox.TabIndex = 4
		Me.useThePrinterGroupBox.TabStop = False
		Me.useThePrinterGroupBox.Tag = "D0013F0001"
		Me.useThePrinterGroupBox.Text = "プリンタの設定"
		'
		'monochromeRadioButton
		'
		Me.monochromeRadioButton.AutoSize = True
		Me.monochromeRadioButton.Location = New System.Drawing.Point(11, 92)
		Me.monochromeRadioButton.Name = "monochromeRadioButton"
		Me.monochromeRadioButton.Size = New System.Drawing.Size(59, 19)
		Me.monochromeRadioButton.TabIndex = 5
		Me.monochromeRadioButton.TabStop = True
		Me.monochromeRadioButton.Tag = "D0013F0005"
		Me.monochromeRadioButton.Text = "モノクロ"
		Me.monochromeRadioButton.UseVisualStyleBackColor = True
		Me.monochromeRadioButton.Visible = False
		'
		'colorRadioButton
		'
		Me.colorRadioButton.AutoSize = True
		Me.colorRadioButton.Location = New System.Drawing.Point(131, 92)
		Me.colorRadioButton.Name = "colorRadioButton"
		Me.colorRadioButton.Size = New System.Drawing.Size(52, 19)
		Me.colorRadioButton.TabIndex = 6
		Me.colorRadioButton.TabStop = True
		Me.colorRadioButton.Tag = "D0013F0006"
		Me.colorRadioButton.Text = "カラー"
		Me.colorRadioButton.UseVisualStyleBackColor = True
		Me.colorRadioButton.Visible = False
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point(9, 74)
		Me.Label2.Margin = New System.Windows.Forms.Padding(3)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(56, 15)
		Me.Label2.TabIndex = 4
		Me.Label2.Tag = "D0013F0004"
		Me.Label2.Text = "色の設定:"
		Me.Label2.Visible = False
		'
		'paperSizeLabel
		'
		Me.paperSizeLabel.AutoSize = True
		Me.paperSizeLabel.Location = New System.Drawing.Point(240, 18)
		Me.paperSizeLabel.Margin = New System.Windows.Forms.Padding(3)
		Me.paperSizeLabel.Name = "paperSizeLabel"
		Me.paperSizeLabel.Size = New System.Drawing.Size(63, 15)
		Me.paperSizeLabel.TabIndex = 2
		Me.paperSizeLabel.Tag = "D0013F0003"
		Me.paperSizeLabel.Text = "用紙サイズ:"
		'
		'paperSizeComboBox
		'
		Me.paperSizeComboBox.DisplayMember = "PaperName"
		Me.paperSizeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.paperSizeComboBox.FormattingEnabled = True
		Me.paperSizeComboBox.Location = New System.Drawing.Point(243, 36)
		Me.paperSizeComboBox.MaxDropDownItems = 20
		Me.paperSizeComboBox.Name = "paperSizeComboBox"
		Me.paperSizeComboBox.Size = New System.Drawing.Size(134, 23)
		Me.paperSizeComboBox.TabIndex = 3
		'
		'printerLabel
		'
		Me.printerLabel.AutoSize = True
		Me.printerLabel.Location = New System.Drawing.Point(7, 18)
		Me.printerLabel.Margin = New System.Windows.Forms.Padding(3)
		Me.printerLabel.Name = "printerLabel"
		Me.printerLabel.Size = New System.Drawing.Size(86, 15)
		Me.printerLabel.TabIndex = 0
		Me.printerLabel.Tag = "D0013F0002"
		Me.printerLabel.Text = "使用するプリンタ:"
		'
		'printerComboBox
		'
		Me.printerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.printerComboBox.FormattingEnabled = True
		Me.printerComboBox.Location = New System.Drawing.Point(9, 36)
		Me.printerComboBox.MaxDropDownItems = 20
		Me.printerComboBox.Name = "printerComboBox"
		Me.printerComboBox.Size = New System.Drawing.Size(228, 23)
		Me.printerComboBox.TabIndex = 1
		'
		'HeaderSettingButton
		'
		Me.HeaderSettingButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.HeaderSettingButton.Location = New System.Drawing.Point(590, 545)
		Me.HeaderSettingButton.Name = "HeaderSettingButton"
		Me.HeaderSettingButton.Size = New System.Drawing.Size(117, 24)
		Me.HeaderSettingButton.TabIndex = 14
		Me.HeaderSettingButton.Tag = "D0053F0031"
		Me.HeaderSettingButton.Text = "ヘッダー設定..."
		Me.HeaderSettingButton.UseVisualStyleBackColor = True
		Me.HeaderSettingButton.Visible = False
		'
		'generateButton
		'
		Me.generateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.generateButton.Location = New System.Drawing.Point(817, 545)
		Me.generateButton.Name = "generateButton"
		Me.generateButton.Size = New System.Drawing.Size(98, 24)
		Me.generateButton.TabIndex = 16
		Me.generateButton.Tag = "D0030F0027"
		Me.generateButton.Text = "生成"
		Me.generateButton.UseVisualStyleBackColor = True
		'
		'closeButton
		'
		Me.closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.closeButton.Location = New System.Drawing.Point(921, 545)
		Me.closeButton.Margin = New System.Windows.Forms.Padding(3, 8, 3, 3)
		Me.closeButton.Name = "closeButton"
		Me.closeButton.Size = New System.Drawing.Size(98, 24)
		Me.closeButton.TabIndex = 17
		Me.closeButton.Tag = "D0030F0028"
		Me.closeButton.Text = "キャンセル"
		Me.closeButton.UseVisualStyleBackColor = True
		'
		'printSettingTabControl
		'
		Me.printSettingTabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.printSettingTabControl.Controls.Add(Me.PrintingTabPage)
		Me.printSettingTabControl.Controls.Add(Me.submittalDataTabPage)
		Me.printSettingTabControl.Controls.Add(Me.salesDataTabPage)
		Me.printSettingTabControl.Controls.Add(Me.pdfMergeSettingsTabPage)
		Me.printSettingTabControl.Controls.Add(Me.outputProfileTabPage)
		Me.printSettingTabControl.Location = New System.Drawing.Point(404, 55)
		Me.printSettingTabControl.Name = "printSettingTabControl"
		Me.printSettingTabControl.SelectedIndex = 0
		Me.printSettingTabControl.Size = New System.Drawing.Size(618, 483)
		Me.printSettingTabControl.TabIndex = 11
		'
		'PrintingTabPage
		'
		Me.PrintingTabPage.Controls.Add(Me.approxPagesLabel)
		Me.PrintingTabPage.Controls.Add(Me.approxPagesTitleLabel)
		Me.PrintingTabPage.Controls.Add(Me.optionsGroup)
		Me.PrintingTabPage.Controls.Add(Me.printImage)
		Me.PrintingTabPage.Controls.Add(Me.printItemList)
		Me.PrintingTabPage.Location = New System.Drawing.Point(4, 24)
		Me.PrintingTabPage.Name = "PrintingTabPage"
		Me.PrintingTabPage.Padding = New System.Windows.Forms.Padding(3)
		Me.PrintingTabPage.Size = New System.Drawing.Size(610, 455)
		Me.PrintingTabPage.TabIndex = 0
		Me.PrintingTabPage.Tag = "D0030F0020"
		Me.PrintingTabPage.Text = "Printing"
		Me.PrintingTabPage.UseVisualStyleBackColor = True
		'
		'approxPagesLabel
		'
		Me.approxPagesLabel.AutoSize = True
		Me.approxPagesLabel.Location = New System.Drawing.Point(166, 10)
		Me.approxPagesLabel.Name = "approxPagesLabel"
		Me.approxPagesLabel.Size = New System.Drawing.Size(21, 15)
		Me.approxPagesLabel.TabIndex = 2
		Me.approxPagesLabel.Text = "23"
		'
		'approxPagesTitleLabel
		'
		Me.approxPagesTitleLabel.AutoSize = True
		Me.approxPagesTitleLabel.Location = New System.Drawing.Point(11, 10)
		Me.approxPagesTitleLabel.Name = "approxPagesTitleLabel"
		Me.approxPagesTitleLabel.Size = New System.Drawing.Size(157, 15)
		Me.approxPagesTitleLabel.TabIndex = 1
		Me.approxPagesTitleLabel.Tag = "D0030F0022"
		Me.approxPagesTitleLabel.Text = "Document   Approx Pages : "
		Me.approxPagesTitleLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'optionsGroup
		'
		Me.optionsGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.optionsGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.optionsGroup.Controls.Add(Me.sdOptions)
		Me.optionsGroup.Controls.Add(Me.cadSystemOptions)
		Me.optionsGroup.Controls.Add(Me.cadWiringOptions)
		Me.optionsGroup.Controls.Add(Me.cadPipingOptions)
		Me.optionsGroup.Controls.Add(Me.isometricOptions)
		Me.optionsGroup.Controls.Add(Me.spcOptions)
		Me.optionsGroup.Controls.Add(Me.selOptions)
		Me.optionsGroup.Controls.Add(Me.csOptions)
		Me.optionsGroup.Controls.Add(Me.pwdOptions)
		Me.optionsGroup.Controls.Add(Me.swdOptions)
		Me.optionsGroup.Controls.Add(Me.pwrwdOptions)
		Me.optionsGroup.Controls.Add(Me.pelOptions)
		Me.optionsGroup.Controls.Add(Me.soOptions)
		Me.optionsGroup.Controls.Add(Me.idOptions)
		Me.optionsGroup.Controls.Add(Me.msOptions)
		Me.optionsGroup.Controls.Add(Me.pawdOptions)
		Me.optionsGroup.Location = New System.Drawing.Point(13, 37)
		Me.optionsGroup.Name = "optionsGroup"
		Me.optionsGroup.Size = New System.Drawing.Size(584, 361)
		Me.optionsGroup.TabIndex = 4
		Me.optionsGroup.TabStop = False
		Me.optionsGroup.Tag = "D0053F0027"
		Me.optionsGroup.Text = "オプション"
		'
		'sdOptions
		'
		Me.sdOptions.AutoSize = True
		Me.sdOptions.BackColor = System.Drawing.Color.Transparent
		Me.sdOptions.Controls.Add(Me.sdOption5)
		Me.sdOptions.Controls.Add(Me.sdOption4)
		Me.sdOptions.Controls.Add(Me.sdOption2)
		Me.sdOptions.Controls.Add(Me.sdOption1)
		Me.sdOptions.Controls.Add(Me.sdOption3)
		Me.sdOptions.Location = New System.Drawing.Point(6, 93)
		Me.sdOptions.Name = "sdOptions"
		Me.sdOptions.Size = New System.Drawing.Size(550, 71)
		Me.sdOptions.TabIndex = 2
		'
		'sdOption5
		'
		Me.sdOption5.AutoSize = True
		Me.sdOption5.BackColor = System.Drawing.Color.Transparent
		Me.sdOption5.Enabled = False
		Me.sdOption5.Location = New System.Drawing.Point(336, 21)
		Me.sdOption5.Name = "sdOption5"
		Me.sdOption5.Size = New System.Drawing.Size(175, 19)
		Me.sdOption5.TabIndex = 4
		Me.sdOption5.Tag = ""
		Me.sdOption5.Text = "Exclude R32 Safety Graphs"
		Me.sdOption5.UseVisualStyleBackColor = False
		'
		'sdOption4
		'
		Me.sdOption4.AutoSize = True
		Me.sdOption4.BackColor = System.Drawing.Color.Transparent
		Me.sdOption4.Location = New System.Drawing.Point(174, 21)
		Me.sdOption4.Name = "sdOption4"
		Me.sdOption4.Size = New System.Drawing.Size(155, 19)
		Me.sdOption4.TabIndex = 3
		Me.sdOption4.Tag = "D0053F0062"
		Me.sdOption4.Text = "Safety Equipmentを表示"
		Me.sdOption4.UseVisualStyleBackColor = False
		'
		'sdOption2
		'
		Me.sdOption2.AutoSize = True
		Me.sdOption2.BackColor = System.Drawing.Color.Transparent
		Me.sdOption2.Location = New System.Drawing.Point(174, 0)
		Me.sdOption2.Name = "sdOption2"
		Me.sdOption2.Size = New System.Drawing.Size(93, 19)
		Me.sdOption2.TabIndex = 1
		Me.sdOption2.Tag = "D0053F0030"
		Me.sdOption2.Text = "SCOPを表示"
		Me.sdOption2.UseVisualStyleBackColor = False
		'
		'sdOption1
		'
		Me.sdOption1.AutoSize = True
		Me.sdOption1.BackColor = System.Drawing.Color.Transparent
		Me.sdOption1.Location = New System.Drawing.Point(0, 0)
		Me.sdOption1.Name = "sdOption1"
		Me.sdOption1.Size = New System.Drawing.Size(100, 19)
		Me.sdOption1.TabIndex = 0
		Me.sdOption1.Tag = "D0053F0029"
		Me.sdOption1.Text = "ESEERを表示"
		Me.sdOption1.UseVisualStyleBackColor = False
		'
		'sdOption3
		'
		Me.sdOption3.AutoSize = True
		Me.sdOption3.BackColor = System.Drawing.Color.Transparent
		Me.sdOption3.Location = New System.Drawing.Point(0, 21)
		Me.sdOption3.Name = "sdOption3"
		Me.sdOption3.Size = New System.Drawing.Size(158, 19)
		Me.sdOption3.TabIndex = 2
		Me.sdOption3.Tag = "D0053F0051"
		Me.sdOption3.Text = "Room informationを表示"
		Me.sdOption3.UseVisualStyleBackColor = False
		'
		'cadSystemOptions
		'
		Me.cadSystemOptions.AutoSize = True
		Me.cadSystemOptions.BackColor = System.Drawing.Color.Transparent
		Me.cadSystemOptions.Controls.Add(Me.cadSystemOption2)
		Me.cadSystemOptions.Controls.Add(Me.cadSystemOption1)
		Me.cadSystemOptions.Location = New System.Drawing.Point(1, 102)
		Me.cadSystemOptions.Name = "cadSystemOptions"
		Me.cadSystemOptions.Size = New System.Drawing.Size(221, 43)
		Me.cadSystemOptions.TabIndex = 13
		'
		'cadSystemOption2
		'
		Me.cadSystemOption2.AutoSize = True
		Me.cadSystemOption2.BackColor = System.Drawing.Color.Transparent
		Me.cadSystemOption2.Location = New System.Drawing.Point(0, 21)
		Me.cadSystemOption2.Name = "cadSystemOption2"
		Me.cadSystemOption2.Size = New System.Drawing.Size(111, 19)
		Me.cadSystemOption2.TabIndex = 1
		Me.cadSystemOption2.Tag = "D0002F0078"
		Me.cadSystemOption2.Text = "Model listを表示"
		Me.cadSystemOption2.UseVisualStyleBackColor = False
		'
		'cadSystemOption1
		'
		Me.cadSystemOption1.AutoSize = True
		Me.cadSystemOption1.BackColor = System.Drawing.Color.Transparent
		Me.cadSystemOption1.Location = New System.Drawing.Point(0, 0)
		Me.cadSystemOption1.Name = "cadSystemOption1"
		Me.cadSystemOption1.Size = New System.Drawing.Size(113, 19)
		Me.cadSystemOption1.TabIndex = 0
		Me.cadSystemOption1.Tag = "D0002F0077"
		Me.cadSystemOption1.Text = "Legendを非表示"
		Me.cadSystemOption1.UseVisualStyleBackColor = False
		'
		'cadWiringOptions
		'
		Me.cadWiringOptions.AutoSize = True
		Me.cadWiringOptions.BackColor = System.Drawing.Color.Transparent
		Me.cadWiringOptions.Controls.Add(Me.cadWiringOption4)
		Me.cadWiringOptions.Controls.Add(Me.cadWiringOption2)
		Me.cadWiringOptions.Controls.Add(Me.cadWiringOption1)
		Me.cadWiringOptions.Location = New System.Drawing.Point(1, 167)
		Me.cadWiringOptions.Name = "cadWiringOptions"
		Me.cadWiringOptions.Size = New System.Drawing.Size(194, 64)
		Me.cadWiringOptions.TabIndex = 15
		'
		'cadWiringOption4
		'
		Me.cadWiringOption4.AutoSize = True
		Me.cadWiringOption4.BackColor = System.Drawing.Color.Transparent
		Me.cadWiringOption4.Location = New System.Drawing.Point(0, 42)
		Me.cadWiringOption4.Name = "cadWiringOption4"
		Me.cadWiringOption4.Size = New System.Drawing.Size(134, 19)
		Me.cadWiringOption4.TabIndex = 0
		Me.cadWiringOption4.Tag = "D0053F0060"
		Me.cadWiringOption4.Text = "MCA/MOCPを非表示"
		Me.cadWiringOption4.UseVisualStyleBackColor = False
		'
		'cadWiringOption2
		'
		Me.cadWiringOption2.AutoSize = True
		Me.cadWiringOption2.BackColor = System.Drawing.Color.Transparent
		Me.cadWiringOption2.Location = New System.Drawing.Point(0, 21)
		Me.cadWiringOption2.Name = "cadWiringOption2"
		Me.cadWiringOption2.Size = New System.Drawing.Size(111, 19)
		Me.cadWiringOption2.TabIndex = 1
		Me.cadWiringOption2.Tag = "D0002F0078"
		Me.cadWiringOption2.Text = "Model listを表示"
		Me.cadWiringOption2.UseVisualStyleBackColor = False
		'
		'cadWiringOption1
		'
		Me.cadWiringOption1.AutoSize = True
		Me.cadWiringOption1.BackColor = System.Drawing.Color.Transparent
		Me.cadWiringOption1.Location = New System.Drawing.Point(0, 0)
		Me.cadWiringOption1.Name = "cadWiringOption1"
		Me.cadWiringOption1.Size = New System.Drawing.Size(113, 19)
		Me.cadWiringOption1.TabIndex = 0
		Me.cadWiringOption1.Tag = "D0002F0077"
		Me.cadWiringOption1.Text = "Legendを非表示"
		Me.cadWiringOption1.UseVisualStyleBackColor = False
		'
		'cadPipingOptions
		'
		Me.cadPipingOptions.AutoSize = True
		Me.cadPipingOptions.BackColor = System.Drawing.Color.Transparent
		Me.cadPipingOptions.Controls.Add(Me.cadPipingOption2)
		Me.cadPipingOptions.Location = New System.Drawing.Point(6, 151)
		Me.cadPipingOptions.Name = "cadPipingOptions"
		Me.cadPipingOptions.Size = New System.Drawing.Size(308, 43)
		Me.cadPipingOptions.TabIndex = 14
		'
		'cadPipingOption2
		'
		Me.cadPipingOption2.AutoSize = True
		Me.cadPipingOption2.BackColor = System.Drawing.Color.Transparent
		Me.cadPipingOption2.Location = New System.Drawing.Point(0, 0)
		Me.cadPipingOption2.Name = "cadPipingOption2"
		Me.cadPipingOption2.Size = New System.Drawing.Size(111, 19)
		Me.cadPipingOption2.TabIndex = 1
		Me.cadPipingOption2.Tag = "D0002F0078"
		Me.cadPipingOption2.Text = "Model listを表示"
		Me.cadPipingOption2.UseVisualStyleBackColor = False
		'
		'isometricOptions
		'
		Me.isometricOptions.AutoSize = True
		Me.isometricOptions.BackColor = System.Drawing.Color.Transparent
		Me.isometricOptions.Controls.Add(Me.isometricOptions1)
		Me.isometricOptions.Controls.Add(Me.isometricOptions2)
		Me.isometricOptions.Location = New System.Drawing.Point(6, 302)
		Me.isometricOptions.Name = "isometricOptions"
		Me.isometricOptions.Size = New System.Drawing.Size(330, 26)
		Me.isometricOptions.TabIndex = 10
		'
		'isometricOptions1
		'
		Me.isometricOptions1.AutoSize = True
		Me.isometricOptions1.Location = New System.Drawing.Point(3, 3)
		Me.isometricOptions1.Name = "isometricOptions1"
		Me.isometricOptions1.Size = New System.Drawing.Size(46, 15)
		Me.isometricOptions1.TabIndex = 5
		Me.isometricOptions1.Tag = "D0030F0022"
		Me.isometricOptions1.Text = "Theme"
		Me.isometricOptions1.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.isometricOptions1.Visible = False
		'
		'isometricOptions2
		'
		Me.isometricOptions2.DisplayMember = "PaperName"
		Me.isometricOptions2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.isometricOptions2.FormattingEnabled = True
		Me.isometricOptions2.Location = New System.Drawing.Point(55, 0)
		Me.isometricOptions2.MaxDropDownItems = 20
		Me.isometricOptions2.Name = "isometricOptions2"
		Me.isometricOptions2.Size = New System.Drawing.Size(134, 23)
		Me.isometricOptions2.TabIndex = 4
		Me.isometricOptions2.Visible = False
		'
		'spcOptions
		'
		Me.spcOptions.AutoSize = True
		Me.spcOptions.BackColor = System.Drawing.Color.Transparent
		Me.spcOptions.Controls.Add(Me.spcOption10)
		Me.spcOptions.Controls.Add(Me.spcOption9)
		Me.spcOptions.Controls.Add(Me.spcOption3)
		Me.spcOptions.Controls.Add(Me.spcOption7)
		Me.spcOptions.Controls.Add(Me.spcOption5)
		Me.spcOptions.Controls.Add(Me.spcOption2)
		Me.spcOptions.Controls.Add(Me.spcOption8)
		Me.spcOptions.Controls.Add(Me.spcOption6)
		Me.spcOptions.Controls.Add(Me.spcOption4)
		Me.spcOptions.Controls.Add(Me.spcOption1)
		Me.spcOptions.Location = New System.Drawing.Point(6, 256)
		Me.spcOptions.Name = "spcOptions"
		Me.spcOptions.Size = New System.Drawing.Size(607, 89)
		Me.spcOptions.TabIndex = 7
		'
		'spcOption10
		'
		Me.spcOption10.AutoSize = True
		Me.spcOption10.Location = New System.Drawing.Point(390, 64)
		Me.spcOption10.Name = "spcOption10"
		Me.spcOption10.Size = New System.Drawing.Size(214, 19)
		Me.spcOption10.TabIndex = 10
		Me.spcOption10.Tag = "D0066F0062"
		Me.spcOption10.Text = "Annual Outdoor Active Hoursを表示"
		Me.spcOption10.UseVisualStyleBackColor = True
		'
		'spcOption9
		'
		Me.spcOption9.AutoSize = True
		Me.spcOption9.Location = New System.Drawing.Point(390, 42)
		Me.spcOption9.Name = "spcOption9"
		Me.spcOption9.Size = New System.Drawing.Size(167, 19)
		Me.spcOption9.TabIndex = 9
		Me.spcOption9.Tag = "D0066F0063"
		Me.spcOption9.Text = "Annual Energy Costを表示"
		Me.spcOption9.UseVisualStyleBackColor = True
		'
		'spcOption3
		'
		Me.spcOption3.AutoSize = True
		Me.spcOption3.Location = New System.Drawing.Point(390, 0)
		Me.spcOption3.Name = "spcOption3"
		Me.spcOption3.Size = New System.Drawing.Size(141, 19)
		Me.spcOption3.TabIndex = 2
		Me.spcOption3.Tag = "D0066F0022"
		Me.spcOption3.Text = "Capacity Trendを表示"
		Me.spcOption3.UseVisualStyleBackColor = True
		'
		'spcOption7
		'
		Me.spcOption7.AutoSize = True
		Me.spcOption7.Location = New System.Drawing.Point(212, 42)
		Me.spcOption7.Name = "spcOption7"
		Me.spcOption7.Size = New System.Drawing.Size(203, 19)
		Me.spcOption7.TabIndex = 6
		Me.spcOption7.Tag = "D0066F0026"
		Me.spcOption7.Text = "Weekly Energy Cost Trendを表示"
		Me.spcOption7.UseVisualStyleBackColor = True
		'
		'spcOption5
		'
		Me.spcOption5.AutoSize = True
		Me.spcOption5.Location = New System.Drawing.Point(212, 21)
		Me.spcOption5.Name = "spcOption5"
		Me.spcOption5.Size = New System.Drawing.Size(214, 19)
		Me.spcOption5.TabIndex = 4
		Me.spcOption5.Tag = "D0066F0024"
		Me.spcOption5.Text = "Weekly Power Consumptionを表示"
		Me.spcOption5.UseVisualStyleBackColor = True
		'
		'spcOption2
		'
		Me.spcOption2.AutoSize = True
		Me.spcOption2.Location = New System.Drawing.Point(212, 0)
		Me.spcOption2.Name = "spcOption2"
		Me.spcOption2.Size = New System.Drawing.Size(144, 19)
		Me.spcOption2.TabIndex = 1
		Me.spcOption2.Tag = "D0066F0021"
		Me.spcOption2.Text = "Operation Daysを表示"
		Me.spcOption2.UseVisualStyleBackColor = True
		'
		'spcOption8
		'
		Me.spcOption8.AutoSize = True
		Me.spcOption8.Location = New System.Drawing.Point(0, 64)
		Me.spcOption8.Name = "spcOption8"
		Me.spcOption8.Size = New System.Drawing.Size(267, 19)
		Me.spcOption8.TabIndex = 8
		Me.spcOption8.Tag = "D0066F0027"
		Me.spcOption8.Text = "Yearly Outdoor Temperature Conditionを表示"
		Me.spcOption8.UseVisualStyleBackColor = True
		'
		'spcOption6
		'
		Me.spcOption6.AutoSize = True
		Me.spcOption6.Location = New System.Drawing.Point(0, 42)
		Me.spcOption6.Name = "spcOption6"
		Me.spcOption6.Size = New System.Drawing.Size(205, 19)
		Me.spcOption6.TabIndex = 5
		Me.spcOption6.Tag = "D0066F0025"
		Me.spcOption6.Text = "Monthly Energy Cost Trendを表示"
		Me.spcOption6.UseVisualStyleBackColor = True
		'
		'spcOption4
		'
		Me.spcOption4.AutoSize = True
		Me.spcOption4.Location = New System.Drawing.Point(0, 21)
		Me.spcOption4.Name = "spcOption4"
		Me.spcOption4.Size = New System.Drawing.Size(216, 19)
		Me.spcOption4.TabIndex = 3
		Me.spcOption4.Tag = "D0066F0023"
		Me.spcOption4.Text = "Monthly Power Consumptionを表示"
		Me.spcOption4.UseVisualStyleBackColor = True
		'
		'spcOption1
		'
		Me.spcOption1.AutoSize = True
		Me.spcOption1.Location = New System.Drawing.Point(0, 0)
		Me.spcOption1.Name = "spcOption1"
		Me.spcOption1.Size = New System.Drawing.Size(206, 19)
		Me.spcOption1.TabIndex = 0
		Me.spcOption1.Tag = "D0066F0020"
		Me.spcOption1.Text = "Average Daily Temperatureを表示"
		Me.spcOption1.UseVisualStyleBackColor = True
		'
		'selOptions
		'
		Me.selOptions.AutoSize = True
		Me.selOptions.BackColor = System.Drawing.Color.Transparent
		Me.selOptions.Controls.Add(Me.selOption1)
		Me.selOptions.Location = New System.Drawing.Point(6, 65)
		Me.selOptions.Name = "selOptions"
		Me.selOptions.Size = New System.Drawing.Size(308, 68)
		Me.selOptions.TabIndex = 1
		'
		'selOption1
		'
		Me.selOption1.AutoSize = True
		Me.selOption1.BackColor = System.Drawing.Color.Transparent
		Me.selOption1.Location = New System.Drawing.Point(0, 0)
		Me.selOption1.Name = "selOption1"
		Me.selOption1.Size = New System.Drawing.Size(152, 19)
		Me.selOption1.TabIndex = 0
		Me.selOption1.Tag = "D0053F0028"
		Me.selOption1.Text = "Price informationを表示"
		Me.selOption1.UseVisualStyleBackColor = False
		'
		'csOptions
		'
		Me.csOptions.AutoSize = True
		Me.csOptions.BackColor = System.Drawing.Color.Transparent
		Me.csOptions.Controls.Add(Me.csOption1)
		Me.csOptions.Location = New System.Drawing.Point(6, 228)
		Me.csOptions.Name = "csOptions"
		Me.csOptions.Size = New System.Drawing.Size(390, 55)
		Me.csOptions.TabIndex = 6
		'
		'csOption1
		'
		Me.csOption1.AutoSize = True
		Me.csOption1.BackColor = System.Drawing.Color.Transparent
		Me.csOption1.Location = New System.Drawing.Point(0, 0)
		Me.csOption1.Name = "csOption1"
		Me.csOption1.Size = New System.Drawing.Size(156, 19)
		Me.csOption1.TabIndex = 0
		Me.csOption1.Tag = "D0053F0040"
		Me.csOption1.Text = "Details in Legendを表示"
		Me.csOption1.UseVisualStyleBackColor = False
		'
		'pwdOptions
		'
		Me.pwdOptions.AutoSize = True
		Me.pwdOptions.BackColor = System.Drawing.Color.Transparent
		Me.pwdOptions.Controls.Add(Me.pwdOption2)
		Me.pwdOptions.Controls.Add(Me.pwdOption1)
		Me.pwdOptions.Controls.Add(Me.pwdOption3)
		Me.pwdOptions.Location = New System.Drawing.Point(6, 200)
		Me.pwdOptions.Name = "pwdOptions"
		Me.pwdOptions.Size = New System.Drawing.Size(330, 43)
		Me.pwdOptions.TabIndex = 5
		'
		'pwdOption2
		'
		Me.pwdOption2.AutoSize = True
		Me.pwdOption2.BackColor = System.Drawing.Color.Transparent
		Me.pwdOption2.Location = New System.Drawing.Point(173, 0)
		Me.pwdOption2.Name = "pwdOption2"
		Me.pwdOption2.Size = New System.Drawing.Size(113, 19)
		Me.pwdOption2.TabIndex = 1
		Me.pwdOption2.Tag = "D0053F0037"
		Me.pwdOption2.Text = "Legendを非表示"
		Me.pwdOption2.UseVisualStyleBackColor = False
		'
		'pwdOption1
		'
		Me.pwdOption1.AutoSize = True
		Me.pwdOption1.BackColor = System.Drawing.Color.Transparent
		Me.pwdOption1.Location = New System.Drawing.Point(0, 0)
		Me.pwdOption1.Name = "pwdOption1"
		Me.pwdOption1.Size = New System.Drawing.Size(159, 19)
		Me.pwdOption1.TabIndex = 0
		Me.pwdOption1.Tag = "D0053F0039"
		Me.pwdOption1.Text = "electrical isolatorsを表示"
		Me.pwdOption1.UseVisualStyleBackColor = False
		'
		'pwdOption3
		'
		Me.pwdOption3.AutoSize = True
		Me.pwdOption3.BackColor = System.Drawing.Color.Transparent
		Me.pwdOption3.Location = New System.Drawing.Point(0, 21)
		Me.pwdOption3.Name = "pwdOption3"
		Me.pwdOption3.Size = New System.Drawing.Size(134, 19)
		Me.pwdOption3.TabIndex = 2
		Me.pwdOption3.Tag = "D0053F0060"
		Me.pwdOption3.Text = "MCA/MOCPを非表示"
		Me.pwdOption3.UseVisualStyleBackColor = False
		'
		'swdOptions
		'
		Me.swdOptions.AutoSize = True
		Me.swdOptions.BackColor = System.Drawing.Color.Transparent
		Me.swdOptions.Controls.Add(Me.swdOption1)
		Me.swdOptions.Controls.Add(Me.swdOption2)
		Me.swdOptions.Location = New System.Drawing.Point(6, 172)
		Me.swdOptions.Name = "swdOptions"
		Me.swdOptions.Size = New System.Drawing.Size(330, 43)
		Me.swdOptions.TabIndex = 4
		'
		'swdOption1
		'
		Me.swdOption1.AutoSize = True
		Me.swdOption1.BackColor = System.Drawing.Color.Transparent
		Me.swdOption1.Location = New System.Drawing.Point(0, 0)
		Me.swdOption1.Name = "swdOption1"
		Me.swdOption1.Size = New System.Drawing.Size(159, 19)
		Me.swdOption1.TabIndex = 0
		Me.swdOption1.Tag = "D0053F0039"
		Me.swdOption1.Text = "electrical isolatorsを表示"
		Me.swdOption1.UseVisualStyleBackColor = False
		'
		'swdOption2
		'
		Me.swdOption2.AutoSize = True
		Me.swdOption2.BackColor = System.Drawing.Color.Transparent
		Me.swdOption2.Location = New System.Drawing.Point(0, 21)
		Me.swdOption2.Name = "swdOption2"
		Me.swdOption2.Size = New System.Drawing.Size(122, 19)
		Me.swdOption2.TabIndex = 1
		Me.swdOption2.Tag = "D0053F0060"
		Me.swdOption2.Text = "MCA/MOCPを表示"
		Me.swdOption2.UseVisualStyleBackColor = False
		'
		'pwrwdOptions
		'
		Me.pwrwdOptions.AutoSize = True
		Me.pwrwdOptions.BackColor = System.Drawing.Color.Transparent
		Me.pwrwdOptions.Controls.Add(Me.pwrwdOption1)
		Me.pwrwdOptions.Controls.Add(Me.pwrwdOption2)
		Me.pwrwdOptions.Location = New System.Drawing.Point(6, 172)
		Me.pwrwdOptions.Name = "pwrwdOptions"
		Me.pwrwdOptions.Size = New System.Drawing.Size(330, 43)
		Me.pwrwdOptions.TabIndex = 4
		'
		'pwrwdOption1
		'
		Me.pwrwdOption1.AutoSize = True
		Me.pwrwdOption1.BackColor = System.Drawing.Color.Transparent
		Me.pwrwdOption1.Location = New System.Drawing.Point(0, 0)
		Me.pwrwdOption1.Name = "pwrwdOption1"
		Me.pwrwdOption1.Size = New System.Drawing.Size(159, 19)
		Me.pwrwdOption1.TabIndex = 0
		Me.pwrwdOption1.Tag = "D0053F0039"
		Me.pwrwdOption1.Text = "electrical isolatorsを表示"
		Me.pwrwdOption1.UseVisualStyleBackColor = False
		'
		'pwrwdOption2
		'
		Me.pwrwdOption2.AutoSize = True
		Me.pwrwdOption2.BackColor = System.Drawing.Color.Transparent
		Me.pwrwdOption2.Location = New System.Drawing.Point(0, 21)
		Me.pwrwdOption2.Name = "pwrwdOption2"
		Me.pwrwdOption2.Size = New System.Drawing.Size(122, 19)
		Me.pwrwdOption2.TabIndex = 1
		Me.pwrwdOption2.Tag = "D0053F0060"
		Me.pwrwdOption2.Text = "MCA/MOCPを表示"
		Me.pwrwdOption2.UseVisualStyleBackColor = False
		'
		'pelOptions
		'
		Me.pelOptions.AutoSize = True
		Me.pelOptions.BackColor = System.Drawing.Color.Transparent
		Me.pelOptions.Controls.Add(Me.pelOption2)
		Me.pelOptions.Controls.Add(Me.pelOption1)
		Me.pelOptions.Location = New System.Drawing.Point(6, 16)
		Me.pelOptions.Name = "pelOptions"
		Me.pelOptions.Size = New System.Drawing.Size(588, 95)
		Me.pelOptions.TabIndex = 0
		'
		'pelOption2
		'
		Me.pelOption2.AutoSize = True
		Me.pelOption2.BackColor = System.Drawing.Color.Transparent
		Me.pelOption2.Location = New System.Drawing.Point(0, 21)
		Me.pelOption2.Name = "pelOption2"
		Me.pelOption2.Size = New System.Drawing.Size(191, 19)
		Me.pelOption2.TabIndex = 1
		Me.pelOption2.Tag = "D0053F0036"
		Me.pelOption2.Text = "Outdoor units combinedを表示"
		Me.pelOption2.UseVisualStyleBackColor = False
		'
		'pelOption1
		'
		Me.pelOption1.AutoSize = True
		Me.pelOption1.BackColor = System.Drawing.Color.Transparent
		Me.pelOption1.Location = New System.Drawing.Point(0, 0)
		Me.pelOption1.Name = "pelOption1"
		Me.pelOption1.Size = New System.Drawing.Size(152, 19)
		Me.pelOption1.TabIndex = 0
		Me.pelOption1.Tag = "D0053F0028"
		Me.pelOption1.Text = "Price informationを表示"
		Me.pelOption1.UseVisualStyleBackColor = False
		'
		'soOptions
		'
		Me.soOptions.AutoSize = True
		Me.soOptions.BackColor = System.Drawing.Color.Transparent
		Me.soOptions.Controls.Add(Me.soOption2)
		Me.soOptions.Controls.Add(Me.soOption1)
		Me.soOptions.Location = New System.Drawing.Point(6, 121)
		Me.soOptions.Name = "soOptions"
		Me.soOptions.Size = New System.Drawing.Size(330, 43)
		Me.soOptions.TabIndex = 3
		'
		'soOption2
		'
		Me.soOption2.AutoSize = True
		Me.soOption2.BackColor = System.Drawing.Color.Transparent
		Me.soOption2.Location = New System.Drawing.Point(0, 21)
		Me.soOption2.Name = "soOption2"
		Me.soOption2.Size = New System.Drawing.Size(177, 19)
		Me.soOption2.TabIndex = 1
		Me.soOption2.Tag = "D0053F0038"
		Me.soOption2.Text = "Legend on New pageを表示"
		Me.soOption2.UseVisualStyleBackColor = False
		'
		'soOption1
		'
		Me.soOption1.AutoSize = True
		Me.soOption1.BackColor = System.Drawing.Color.Transparent
		Me.soOption1.Location = New System.Drawing.Point(0, 0)
		Me.soOption1.Name = "soOption1"
		Me.soOption1.Size = New System.Drawing.Size(113, 19)
		Me.soOption1.TabIndex = 0
		Me.soOption1.Tag = "D0053F0037"
		Me.soOption1.Text = "Legendを非表示"
		Me.soOption1.UseVisualStyleBackColor = False
		'
		'idOptions
		'
		Me.idOptions.AutoScroll = True
		Me.idOptions.BackColor = System.Drawing.Color.Transparent
		Me.idOptions.Location = New System.Drawing.Point(6, 93)
		Me.idOptions.Name = "idOptions"
		Me.idOptions.Size = New System.Drawing.Size(572, 87)
		Me.idOptions.TabIndex = 7
		'
		'msOptions
		'
		Me.msOptions.AutoScroll = True
		Me.msOptions.BackColor = System.Drawing.Color.Transparent
		Me.msOptions.Location = New System.Drawing.Point(6, 93)
		Me.msOptions.Name = "msOptions"
		Me.msOptions.Size = New System.Drawing.Size(572, 87)
		Me.msOptions.TabIndex = 8
		'
		'pawdOptions
		'
		Me.pawdOptions.AutoSize = True
		Me.pawdOptions.BackColor = System.Drawing.Color.Transparent
		Me.pawdOptions.Controls.Add(Me.pawdOption2)
		Me.pawdOptions.Controls.Add(Me.pawdOption1)
		Me.pawdOptions.Location = New System.Drawing.Point(6, 200)
		Me.pawdOptions.Name = "pawdOptions"
		Me.pawdOptions.Size = New System.Drawing.Size(572, 43)
		Me.pawdOptions.TabIndex = 9
		'
		'pawdOption2
		'
		Me.pawdOption2.AutoSize = True
		Me.pawdOption2.BackColor = System.Drawing.Color.Transparent
		Me.pawdOption2.Location = New System.Drawing.Point(0, 21)
		Me.pawdOption2.Name = "pawdOption2"
		Me.pawdOption2.Size = New System.Drawing.Size(177, 19)
		Me.pawdOption2.TabIndex = 1
		Me.pawdOption2.Tag = "D0053F0038"
		Me.pawdOption2.Text = "Legend on New pageを表示"
		Me.pawdOption2.UseVisualStyleBackColor = False
		'
		'pawdOption1
		'
		Me.pawdOption1.AutoSize = True
		Me.pawdOption1.BackColor = System.Drawing.Color.Transparent
		Me.pawdOption1.Location = New System.Drawing.Point(0, 0)
		Me.pawdOption1.Name = "pawdOption1"
		Me.pawdOption1.Size = New System.Drawing.Size(113, 19)
		Me.pawdOption1.TabIndex = 0
		Me.pawdOption1.Tag = "D0053F0037"
		Me.pawdOption1.Text = "Legendを非表示"
		Me.pawdOption1.UseVisualStyleBackColor = False
		'
		'printImage
		'
		Me.printImage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.printImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.printImage.Location = New System.Drawing.Point(361, 3)
		Me.printImage.Name = "printImage"
		Me.printImage.Size = New System.Drawing.Size(227, 0)
		Me.printImage.TabIndex = 2
		Me.printImage.TabStop = False
		Me.printImage.Visible = False
		'
		'printItemList
		'
		Me.printItemList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.printItemList.FormattingEnabled = True
		Me.printItemList.IntegralHeight = False
		Me.printItemList.ItemHeight = 15
		Me.printItemList.Location = New System.Drawing.Point(13, 27)
		Me.printItemList.Name = "printItemList"
		Me.printItemList.Size = New System.Drawing.Size(584, 355)
		Me.printItemList.TabIndex = 3
		'
		'submittalDataTabPage
		'
		Me.submittalDataTabPage.BackColor = System.Drawing.Color.Transparent
		Me.submittalDataTabPage.Controls.Add(Me.submittalDataList)
		Me.submittalDataTabPage.Font = New System.Drawing.Font("Arial", 9.0!)
		Me.submittalDataTabPage.ForeColor = System.Drawing.SystemColors.ControlText
		Me.submittalDataTabPage.Location = New System.Drawing.Point(4, 24)
		Me.submittalDataTabPage.Name = "submittalDataTabPage"
		Me.submittalDataTabPage.Padding = New System.Windows.Forms.Padding(3)
		Me.submittalDataTabPage.Size = New System.Drawing.Size(610, 455)
		Me.submittalDataTabPage.TabIndex = 2
		Me.submittalDataTabPage.Tag = "D0053F0018"
		Me.submittalDataTabPage.Text = "Submittal Data"
		Me.submittalDataTabPage.UseVisualStyleBackColor = True
		'
		'submittalDataList
		'
		Me.submittalDataList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.submittalDataList.FormattingEnabled = True
		Me.submittalDataList.IntegralHeight = False
		Me.submittalDataList.ItemHeight = 15
		Me.submittalDataList.Location = New System.Drawing.Point(13, 27)
		Me.submittalDataList.Name = "submittalDataList"
		Me.submittalDataList.Size = New System.Drawing.Size(584, 417)
		Me.submittalDataList.TabIndex = 0
		'
		'salesDataTabPage
		'
		Me.salesDataTabPage.Controls.Add(Me.salesDataList)
		Me.salesDataTabPage.Location = New System.Drawing.Point(4, 24)
		Me.salesDataTabPage.Name = "salesDataTabPage"
		Me.salesDataTabPage.Size = New System.Drawing.Size(610, 455)
		Me.salesDataTabPage.TabIndex = 3
		Me.salesDataTabPage.Tag = "D0053F0019"
		Me.salesDataTabPage.Text = "Sales Data"
		Me.salesDataTabPage.UseVisualStyleBackColor = True
		'
		'salesDataList
		'
		Me.salesDataList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.salesDataList.CheckOnClick = True
		Me.salesDataList.FormattingEnabled = True
		Me.salesDataList.IntegralHeight = False
		Me.salesDataList.Location = New System.Drawing.Point(13, 27)
		Me.salesDataList.Name = "salesDataList"
		Me.salesDataList.Size = New System.Drawing.Size(584, 409)
		Me.salesDataList.TabIndex = 0
		'
		'pdfMergeSettingsTabPage
		'
		Me.pdfMergeSettingsTabPage.Controls.Add(Me.downPdfButton)
		Me.pdfMergeSettingsTabPage.Controls.Add(Me.upPdfButton)
		Me.pdfMergeSettingsTabPage.Controls.Add(Me.removePdfButton)
		Me.pdfMergeSettingsTabPage.Controls.Add(Me.addPdfButton)
		Me.pdfMergeSettingsTabPage.Controls.Add(Me.addPdfPositionPanel)
		Me.pdfMergeSettingsTabPage.Controls.Add(Me.addTherePdfGuideLabel)
		Me.pdfMergeSettingsTabPage.Controls.Add(Me.addPdfList)
		Me.pdfMergeSettingsTabPage.Controls.Add(Me.addPdfGuideLabel)
		Me.pdfMergeSettingsTabPage.Location = New System.Drawing.Point(4, 24)
		Me.pdfMergeSettingsTabPage.Name = "pdfMergeSettingsTabPage"
		Me.pdfMergeSettingsTabPage.Padding = New System.Windows.Forms.Padding(3)
		Me.pdfMergeSettingsTabPage.Size = New System.Drawing.Size(610, 455)
		Me.pdfMergeSettingsTabPage.TabIndex = 1
		Me.pdfMergeSettingsTabPage.Tag = "D0030F0021"
		Me.pdfMergeSettingsTabPage.Text = "PDF Merge Settings"
		Me.pdfMergeSettingsTabPage.UseVisualStyleBackColor = True
		'
		'downPdfButton
		'
		Me.downPdfButton.Image = Global.Belsara.Properties.Resources._112_DownArrowShort_Blue_16x16_72
		Me.downPdfButton.Location = New System.Drawing.Point(6, 85)
		Me.downPdfButton.Name = "downPdfButton"
		Me.downPdfButton.Size = New System.Drawing.Size(24, 24)
		Me.downPdfButton.TabIndex = 6
		Me.downPdfButton.UseVisualStyleBackColor = True
		'
		'upPdfButton
		'
		Me.upPdfButton.Image = Global.Belsara.Properties.Resources._112_UpArrowLong_Blue_16x16_72
		Me.upPdfButton.Location = New System.Drawing.Point(6, 61)
		Me.upPdfButton.Name = "upPdfButton"
		Me.upPdfButton.Size = New System.Drawing.Size(24, 24)
		Me.upPdfButton.TabIndex = 5
		Me.upPdfButton.UseVisualStyleBackColor = True
		'
		'removePdfButton
		'
		Me.removePdfButton.Image = Global.Belsara.Properties.Resources._112_Minus_Blue_16x16_72
		Me.removePdfButton.Location = New System.Drawing.Point(56, 36)
		Me.removePdfButton.Name = "removePdfButton"
		Me.removePdfButton.Size = New System.Drawing.Size(24, 24)
		Me.removePdfButton.TabIndex = 4
		Me.removePdfButton.UseVisualStyleBackColor = True
		'
		'addPdfButton
		'
		Me.addPdfButton.Image = Global.Belsara.Properties.Resources._112_Plus_Blue_16x16_72
		Me.addPdfButton.Location = New System.Drawing.Point(31, 36)
		Me.addPdfButton.Name = "addPdfButton"
		Me.addPdfButton.Size = New System.Drawing.Size(24, 24)
		Me.addPdfButton.TabIndex = 3
		Me.addPdfButton.UseVisualStyleBackColor = True
		'
		'addPdfPositionPanel
		'
		Me.addPdfPositionPanel.AutoSize = True
		Me.addPdfPositionPanel.Controls.Add(Me.endOfExportRadioButton)
		Me.addPdfPositionPanel.Controls.Add(Me.startOfExportRadioButton)
		Me.addPdfPositionPanel.Location = New System.Drawing.Point(480, 5)
		Me.addPdfPositionPanel.Name = "addPdfPositionPanel"
		Me.addPdfPositionPanel.Size = New System.Drawing.Size(117, 44)
		Me.addPdfPositionPanel.TabIndex = 2
		'
		'endOfExportRadioButton
		'
		Me.endOfExportRadioButton.AutoSize = True
		Me.endOfExportRadioButton.Checked = True
		Me.endOfExportRadioButton.Location = New System.Drawing.Point(3, 22)
		Me.endOfExportRadioButton.Name = "endOfExportRadioButton"
		Me.endOfExportRadioButton.Size = New System.Drawing.Size(96, 19)
		Me.endOfExportRadioButton.TabIndex = 1
		Me.endOfExportRadioButton.TabStop = True
		Me.endOfExportRadioButton.Tag = "D0030F0026"
		Me.endOfExportRadioButton.Text = "End of export"
		Me.endOfExportRadioButton.UseVisualStyleBackColor = True
		'
		'startOfExportRadioButton
		'
		Me.startOfExportRadioButton.AutoSize = True
		Me.startOfExportRadioButton.Location = New System.Drawing.Point(3, 3)
		Me.startOfExportRadioButton.Name = "startOfExportRadioButton"
		Me.startOfExportRadioButton.Size = New System.Drawing.Size(99, 19)
		Me.startOfExportRadioButton.TabIndex = 0
		Me.startOfExportRadioButton.Tag = "D0030F0025"
		Me.startOfExportRadioButton.Text = "Start of export"
		Me.startOfExportRadioButton.UseVisualStyleBackColor = True
		'
		'addTherePdfGuideLabel
		'
		Me.addTherePdfGuideLabel.AutoSize = True
		Me.addTherePdfGuideLabel.Location = New System.Drawing.Point(338, 10)
		Me.addTherePdfGuideLabel.Name = "addTherePdfGuideLabel"
		Me.addTherePdfGuideLabel.Size = New System.Drawing.Size(138, 15)
		Me.addTherePdfGuideLabel.TabIndex = 1
		Me.addTherePdfGuideLabel.Tag = "D0030F0024"
		Me.addTherePdfGuideLabel.Text = "Add these PDF files to :-"
		'
		'addPdfList
		'
		Me.addPdfList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.addPdfList.FormattingEnabled = True
		Me.addPdfList.IntegralHeight = False
		Me.addPdfList.ItemHeight = 15
		Me.addPdfList.Location = New System.Drawing.Point(31, 61)
		Me.addPdfList.Name = "addPdfList"
		Me.addPdfList.Size = New System.Drawing.Size(566, 377)
		Me.addPdfList.TabIndex = 7
		'
		'addPdfGuideLabel
		'
		Me.addPdfGuideLabel.AutoSize = True
		Me.addPdfGuideLabel.Location = New System.Drawing.Point(11, 10)
		Me.addPdfGuideLabel.Name = "addPdfGuideLabel"
		Me.addPdfGuideLabel.Size = New System.Drawing.Size(313, 15)
		Me.addPdfGuideLabel.TabIndex = 0
		Me.addPdfGuideLabel.Tag = "D0030F0023"
		Me.addPdfGuideLabel.Text = "Add PDF documents to merge with your final PDF output"
		'
		'outputProfileTabPage
		'
		Me.outputProfileTabPage.Controls.Add(Me.profilesGrid)
		Me.outputProfileTabPage.Controls.Add(Me._menuToolStrip)
		Me.outputProfileTabPage.Controls.Add(Me.profileTreeView)
		Me.outputProfileTabPage.Controls.Add(Me.selectAllProfileCheck)
		Me.outputProfileTabPage.Location = New System.Drawing.Point(4, 24)
		Me.outputProfileTabPage.Name = "outputProfileTabPage"
		Me.outputProfileTabPage.Padding = New System.Windows.Forms.Padding(3)
		Me.outputProfileTabPage.Size = New System.Drawing.Size(610, 455)
		Me.outputProfileTabPage.TabIndex = 4
		Me.outputProfileTabPage.Tag = "D0069F0000"
		Me.outputProfileTabPage.Text = "Output Profilesss"
		Me.outputProfileTabPage.UseVisualStyleBackColor = True
		'
		'profilesGrid
		'
		Me.profilesGrid.AllowEditing = False
		Me.profilesGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.profilesGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
		Me.profilesGrid.ColumnInfo = resources.GetString("profilesGrid.ColumnInfo")
		Me.profilesGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
		Me.profilesGrid.Font = New System.Drawing.Font("Arial", 9.0!)
		Me.profilesGrid.Location = New System.Drawing.Point(13, 37)
		Me.profilesGrid.Name = "profilesGrid"
		Me.profilesGrid.Rows.Count = 2
		Me.profilesGrid.Rows.DefaultSize = 18
		Me.profilesGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
		Me.profilesGrid.Size = New System.Drawing.Size(211, 397)
		Me.profilesGrid.StyleInfo = resources.GetString("profilesGrid.StyleInfo")
		Me.profilesGrid.TabIndex = 51
		'
		'_menuToolStrip
		'
		Me._menuToolStrip.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._menuToolStrip.AutoSize = False
		Me._menuToolStrip.Dock = System.Windows.Forms.DockStyle.None
		Me._menuToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._saveStripButton, Me._newStripButton, Me._cancelStripButton, Me._removeStripButton})
		Me._menuToolStrip.Location = New System.Drawing.Point(13, 8)
		Me._menuToolStrip.Name = "_menuToolStrip"
		Me._menuToolStrip.Size = New System.Drawing.Size(585, 25)
		Me._menuToolStrip.TabIndex = 50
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
		'profileTreeView
		'
		Me.profileTreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.profileTreeView.CheckBoxes = True
		Me.profileTreeView.DoubleClickAction = VALVIRIO.SystemDrawing.Model.TreeViewEx.dblClickActions.openTextEditSelectedNode
		Me.profileTreeView.Indent = 15
		Me.profileTreeView.ItemHeight = 17
		Me.profileTreeView.LineColor = System.Drawing.Color.White
		Me.profileTreeView.Location = New System.Drawing.Point(236, 52)
		Me.profileTreeView.Name = "profileTreeView"
		TreeNode1.Name = "TestNode"
		TreeNode1.Text = "TestNode"
		Me.profileTreeView.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1})
		Me.profileTreeView.Size = New System.Drawing.Size(361, 382)
		Me.profileTreeView.TabIndex = 53
		'
		'selectAllProfileCheck
		'
		Me.selectAllProfileCheck.AutoSize = True
		Me.selectAllProfileCheck.Location = New System.Drawing.Point(256, 35)
		Me.selectAllProfileCheck.Name = "selectAllProfileCheck"
		Me.selectAllProfileCheck.Size = New System.Drawing.Size(75, 19)
		Me.selectAllProfileCheck.TabIndex = 52
		Me.selectAllProfileCheck.Tag = "D0030F0004"
		Me.selectAllProfileCheck.Text = "Select All"
		Me.selectAllProfileCheck.UseVisualStyleBackColor = True
		'
		'qualityComboBox
		'
		Me.qualityComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.qualityComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.qualityComboBox.FormattingEnabled = True
		Me.qualityComboBox.Items.AddRange(New Object() {"Low", "Medium", "High"})
		Me.qualityComboBox.Location = New System.Drawing.Point(898, 6)
		Me.qualityComboBox.Name = "qualityComboBox"
		Me.qualityComboBox.Size = New System.Drawing.Size(122, 23)
		Me.qualityComboBox.TabIndex = 3
		'
		'qualityLabel
		'
		Me.qualityLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.qualityLabel.AutoSize = True
		Me.qualityLabel.Location = New System.Drawing.Point(813, 9)
		Me.qualityLabel.Name = "qualityLabel"
		Me.qualityLabel.Size = New System.Drawing.Size(83, 15)
		Me.qualityLabel.TabIndex = 2
		Me.qualityLabel.Tag = "D0030F0002"
		Me.qualityLabel.Text = "Output Quality"
		Me.qualityLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'templatesLabel
		'
		Me.templatesLabel.AutoSize = True
		Me.templatesLabel.Location = New System.Drawing.Point(174, 128)
		Me.templatesLabel.Name = "templatesLabel"
		Me.templatesLabel.Size = New System.Drawing.Size(65, 15)
		Me.templatesLabel.TabIndex = 8
		Me.templatesLabel.Tag = "D0030F0003"
		Me.templatesLabel.Text = "Templates"
		'
		'projectNameLabel
		'
		Me.projectNameLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.projectNameLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.projectNameLabel.Location = New System.Drawing.Point(14, 31)
		Me.projectNameLabel.Name = "projectNameLabel"
		Me.projectNameLabel.Size = New System.Drawing.Size(1006, 18)
		Me.projectNameLabel.TabIndex = 1
		Me.projectNameLabel.Text = "20170310"
		Me.projectNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'projectLabel
		'
		Me.projectLabel.AutoSize = True
		Me.projectLabel.Location = New System.Drawing.Point(12, 12)
		Me.projectLabel.Name = "projectLabel"
		Me.projectLabel.Size = New System.Drawing.Size(45, 15)
		Me.projectLabel.TabIndex = 0
		Me.projectLabel.Tag = "D0030F0001"
		Me.projectLabel.Text = "Project"
		'
		'selectAllCheck
		'
		Me.selectAllCheck.AutoSize = True
		Me.selectAllCheck.Location = New System.Drawing.Point(177, 144)
		Me.selectAllCheck.Name = "selectAllCheck"
		Me.selectAllCheck.Size = New System.Drawing.Size(75, 19)
		Me.selectAllCheck.TabIndex = 9
		Me.selectAllCheck.Tag = "D0030F0004"
		Me.selectAllCheck.Text = "Select All"
		Me.selectAllCheck.UseVisualStyleBackColor = True
		'
		'previewButton
		'
		Me.previewButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.previewButton.Location = New System.Drawing.Point(713, 545)
		Me.previewButton.Name = "previewButton"
		Me.previewButton.Size = New System.Drawing.Size(98, 24)
		Me.previewButton.TabIndex = 15
		Me.previewButton.Tag = "D0013F0021"
		Me.previewButton.Text = "プレビュー"
		Me.previewButton.UseVisualStyleBackColor = True
		Me.previewButton.Visible = False
		'
		'systemsLabel
		'
		Me.systemsLabel.AutoSize = True
		Me.systemsLabel.Location = New System.Drawing.Point(11, 128)
		Me.systemsLabel.Name = "systemsLabel"
		Me.systemsLabel.Size = New System.Drawing.Size(55, 15)
		Me.systemsLabel.TabIndex = 5
		Me.systemsLabel.Tag = "D0030F0029"
		Me.systemsLabel.Text = "Systems"
		'
		'selectAllSystemCheck
		'
		Me.selectAllSystemCheck.AutoSize = True
		Me.selectAllSystemCheck.Location = New System.Drawing.Point(14, 144)
		Me.selectAllSystemCheck.Name = "selectAllSystemCheck"
		Me.selectAllSystemCheck.Size = New System.Drawing.Size(75, 19)
		Me.selectAllSystemCheck.TabIndex = 6
		Me.selectAllSystemCheck.Tag = "D0030F0004"
		Me.selectAllSystemCheck.Text = "Select All"
		Me.selectAllSystemCheck.UseVisualStyleBackColor = True
		'
		'_editSystemsButton
		'
		Me._editSystemsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me._editSystemsButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._editSystemsButton.Location = New System.Drawing.Point(11, 545)
		Me._editSystemsButton.Name = "_editSystemsButton"
		Me._editSystemsButton.Size = New System.Drawing.Size(156, 24)
		Me._editSystemsButton.TabIndex = 18
		Me._editSystemsButton.Tag = "D0053F0043"
		Me._editSystemsButton.Text = "Create multiple diagram"
		Me._editSystemsButton.UseVisualStyleBackColor = True
		Me._editSystemsButton.Visible = False
		'
		'Panel1
		'
		Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Panel1.Controls.Add(Me.systemSelectList)
		Me.Panel1.Location = New System.Drawing.Point(11, 161)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(156, 376)
		Me.Panel1.TabIndex = 7
		'
		'systemSelectList
		'
		Me.systemSelectList.CheckOnClick = True
		Me.systemSelectList.Dock = System.Windows.Forms.DockStyle.Fill
		Me.systemSelectList.FormattingEnabled = True
		Me.systemSelectList.IntegralHeight = False
		Me.systemSelectList.Location = New System.Drawing.Point(0, 0)
		Me.systemSelectList.Name = "systemSelectList"
		Me.systemSelectList.Size = New System.Drawing.Size(156, 376)
		Me.systemSelectList.TabIndex = 8
		'
		'Panel2
		'
		Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.Panel2.Controls.Add(Me.printItemSelectList)
		Me.Panel2.Location = New System.Drawing.Point(174, 161)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(224, 376)
		Me.Panel2.TabIndex = 10
		'
		'printItemSelectList
		'
		Me.printItemSelectList.CheckOnClick = True
		Me.printItemSelectList.Dock = System.Windows.Forms.DockStyle.Fill
		Me.printItemSelectList.FormattingEnabled = True
		Me.printItemSelectList.IntegralHeight = False
		Me.printItemSelectList.Items.AddRange(New Object() {"Cover page", "Project Quotation", "Index", "Project Note", "Project Equipment list", "Project Compliance", "System Equipment list", "System Details", "Seasonal Power Consumption", "Schematic overview", "Floor Perspective 3D", "Outdoor Unit Details", "System Wiring Diagram", "Piping & Wiring Diagram", "Control Wiring Diagram", "Power Wiring Diagram", "Project Wiring Diagram", "Central Control", "Submittal Data", "Sales Data", "Control System", "Control Setting File", "Total Equipment List", "Outdoor Unit List", "Indoor Unit List", "Piping Diagram", "Wiring Diagram", "System Diagram"})
		Me.printItemSelectList.Location = New System.Drawing.Point(0, 0)
		Me.printItemSelectList.Name = "printItemSelectList"
		Me.printItemSelectList.Size = New System.Drawing.Size(224, 376)
		Me.printItemSelectList.TabIndex = 11
		'
		'PrintDialog
		'
		Me.AcceptButton = Me.generateButton
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.CancelButton = Me.closeButton
		Me.ClientSize = New System.Drawing.Size(1032, 579)
		Me.Controls.Add(Me.Panel2)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me._editSystemsButton)
		Me.Controls.Add(Me.useThePrinterGroupBox)
		Me.Controls.Add(Me.systemsLabel)
		Me.Controls.Add(Me.selectAllSystemCheck)
		Me.Controls.Add(Me.previewButton)
		Me.Controls.Add(Me.HeaderSettingButton)
		Me.Controls.Add(Me.generateButton)
		Me.Controls.Add(Me.closeButton)
		Me.Controls.Add(Me.printSettingTabControl)
		Me.Controls.Add(Me.qualityComboBox)
		Me.Controls.Add(Me.qualityLabel)
		Me.Controls.Add(Me.templatesLabel)
		Me.Controls.Add(Me.projectNameLabel)
		Me.Controls.Add(Me.projectLabel)
		Me.Controls.Add(Me.selectAllCheck)
		Me.Font = New System.Drawing.Font("Arial", 9.0!)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "PrintDialog"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.useThePrinterGroupBox.ResumeLayout(False)
		Me.useThePrinterGroupBox.PerformLayout()
		Me.printSettingTabControl.ResumeLayout(False)
		Me.PrintingTabPage.ResumeLayout(False)
		Me.PrintingTabPage.PerformLayout()
		Me.optionsGroup.ResumeLayout(False)
		Me.optionsGroup.PerformLayout()
		Me.sdOptions.ResumeLayout(False)
		Me.sdOptions.PerformLayout()
		Me.cadSystemOptions.ResumeLayout(False)
		Me.cadSystemOptions.PerformLayout()
		Me.cadWiringOptions.ResumeLayout(False)
		Me.cadWiringOptions.PerformLayout()
		Me.cadPipingOptions.ResumeLayout(False)
		Me.cadPipingOptions.PerformLayout()
		Me.isometricOptions.ResumeLayout(False)
		Me.isometricOptions.PerformLayout()
		Me.spcOptions.ResumeLayout(False)
		Me.spcOptions.PerformLayout()
		Me.selOptions.ResumeLayout(False)
		Me.selOptions.PerformLayout()
		Me.csOptions.ResumeLayout(False)
		Me.csOptions.PerformLayout()
		Me.pwdOptions.ResumeLayout(False)
		Me.pwdOptions.PerformLayout()
		Me.swdOptions.ResumeLayout(False)
		Me.swdOptions.PerformLayout()
		Me.pwrwdOptions.ResumeLayout(False)
		Me.pwrwdOptions.PerformLayout()
		Me.pelOptions.ResumeLayout(False)
		Me.pelOptions.PerformLayout()
		Me.soOptions.ResumeLayout(False)
		Me.soOptions.PerformLayout()
		Me.pawdOptions.ResumeLayout(False)
		Me.pawdOptions.PerformLayout()
		CType(Me.printImage, System.ComponentModel.ISupportInitialize).EndInit()
		Me.submittalDataTabPage.ResumeLayout(False)
		Me.salesDataTabPage.ResumeLayout(False)
		Me.pdfMergeSettingsTabPage.ResumeLayout(False)
		Me.pdfMergeSettingsTabPage.PerformLayout()
		Me.addPdfPositionPanel.ResumeLayout(False)
		Me.addPdfPositionPanel.PerformLayout()
		Me.outputProfileTabPage.ResumeLayout(False)
		Me.outputProfileTabPage.PerformLayout()
		CType(Me.profilesGrid, System.ComponentModel.ISupportInitialize).EndInit()
		Me._menuToolStrip.ResumeLayout(False)
		Me._menuToolStrip.PerformLayout()
		Me.Panel1.ResumeLayout(False)
		Me.Panel2.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
