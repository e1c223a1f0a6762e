Partial Class InstDiaglam
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InstDiaglam))
        Me._toolPanel = New System.Windows.Forms.Panel()
        Me._toolTab = New System.Windows.Forms.TabControl()
        Me._ctrlTabPage = New System.Windows.Forms.TabPage()
        Me._ctrlList = New System.Windows.Forms.ListView()
        Me._diagTabPage = New System.Windows.Forms.TabPage()
        Me._tree = New System.Windows.Forms.TreeView()
        Me._toolTabPage = New System.Windows.Forms.TabPage()
        Me._toolTable = New System.Windows.Forms.TableLayoutPanel()
        Me._optionPanel = New System.Windows.Forms.Panel()
        Me._optionGroup = New System.Windows.Forms.GroupBox()
        Me._outLegendCheck = New System.Windows.Forms.CheckBox()
        Me._outFrameCheck = New System.Windows.Forms.CheckBox()
        Me._orientationLabel = New System.Windows.Forms.Label()
        Me._orientationCombo = New System.Windows.Forms.ComboBox()
        Me._displayGroup = New System.Windows.Forms.GroupBox()
        Me._dispGridCheck = New System.Windows.Forms.CheckBox()
        Me._dispABCheck = New System.Windows.Forms.CheckBox()
        Me._dispRcCheck = New System.Windows.Forms.CheckBox()
        Me._objectPanel = New System.Windows.Forms.Panel()
        Me._shapeGroup = New System.Windows.Forms.GroupBox()
        Me._fontUpBtn = New System.Windows.Forms.Button()
        Me._fontDownBtn = New System.Windows.Forms.Button()
        Me._roundCheck = New System.Windows.Forms.CheckBox()
        Me._textCheck = New System.Windows.Forms.CheckBox()
        Me._circleCheck = New System.Windows.Forms.CheckBox()
        Me._squareCheck = New System.Windows.Forms.CheckBox()
        Me._curveCheck = New System.Windows.Forms.CheckBox()
        Me._lineCheck = New System.Windows.Forms.CheckBox()
        Me._optionBtn = New System.Windows.Forms.Button()
        Me._legendGroup = New System.Windows.Forms.GroupBox()
        Me._textCombo = New System.Windows.Forms.ComboBox()
        Me._textBtn = New System.Windows.Forms.Button()
        Me._legendCombo = New System.Windows.Forms.ComboBox()
        Me._legendBtn = New System.Windows.Forms.Button()
        Me._wireGroup = New System.Windows.Forms.GroupBox()
        Me._brunchBtn = New System.Windows.Forms.Button()
        Me._pipeLabel = New System.Windows.Forms.Label()
        Me._pipeCheck = New System.Windows.Forms.CheckBox()
        Me._wireLabel3 = New System.Windows.Forms.Label()
        Me._wireLabel2 = New System.Windows.Forms.Label()
        Me._wireLabel4 = New System.Windows.Forms.Label()
        Me._wireLabel1 = New System.Windows.Forms.Label()
        Me._UvCombo = New System.Windows.Forms.ComboBox()
        Me._abCheck = New System.Windows.Forms.CheckBox()
        Me._UhCombo = New System.Windows.Forms.ComboBox()
        Me._uvCheck = New System.Windows.Forms.CheckBox()
        Me._uhCheck = New System.Windows.Forms.CheckBox()
        Me._rs485Check = New System.Windows.Forms.CheckBox()
        Me._templateTabPage = New System.Windows.Forms.TabPage()
        Me._imgTempGroup = New System.Windows.Forms.GroupBox()
        Me._imageTempViewer = New ImageTempViewer()
        Me._deleteImageTmpBtn = New System.Windows.Forms.Button()
        Me._addImageTempBtn = New System.Windows.Forms.Button()
        Me._toolStrip = New System.Windows.Forms.ToolStrip()
        Me._saveButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me._addButton = New System.Windows.Forms.ToolStripButton()
        Me._deleteButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me._clipBCopyBtn = New System.Windows.Forms.ToolStripButton()
        Me._clipBPasteBtn = New System.Windows.Forms.ToolStripButton()
        Me._undoButton = New System.Windows.Forms.ToolStripButton()
        Me._redoButton = New System.Windows.Forms.ToolStripButton()
        Me._clipBSep = New System.Windows.Forms.ToolStripSeparator()
        Me._bottomPanel = New System.Windows.Forms.Panel()
        Me.NumericUpDown_BGScale = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_BGPosX = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_BGPosY = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox_BG = New System.Windows.Forms.GroupBox()
        Me._adjustCheck = New System.Windows.Forms.CheckBox()
        Me._bgPosRight = New System.Windows.Forms.Button()
        Me._bgPosLeft = New System.Windows.Forms.Button()
        Me._bgPosDown = New System.Windows.Forms.Button()
        Me._bgPosUpBtn = New System.Windows.Forms.Button()
        Me._bgSizedownBtn = New System.Windows.Forms.Button()
        Me._bgSizeupBtn = New System.Windows.Forms.Button()
        Me.Button_LoadBGImage = New System.Windows.Forms.Button()
        Me._zoomGroup = New System.Windows.Forms.GroupBox()
        Me._zoomLabel = New System.Windows.Forms.Label()
        Me._zoomTrack = New System.Windows.Forms.TrackBar()
        Me._sdoSizeGroup = New System.Windows.Forms.GroupBox()
        Me._yCountNum = New System.Windows.Forms.NumericUpDown()
        Me._xCountNum = New System.Windows.Forms.NumericUpDown()
        Me._closeBtn = New System.Windows.Forms.Button()
        Me._sdoPanel = New System.Windows.Forms.Panel()
        Me._sdoTab = New System.Windows.Forms.TabControl()
        Me._tabPage = New System.Windows.Forms.TabPage()
        Me._tabContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me._addDiagramMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._deleteDiagramMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me._changeTabNameMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._TabNameTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me._editContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me._cutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._copyMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._pasteMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._deleteMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._editContextMenuSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me._addDecorationMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._rotationMenuSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me._rotationMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationDefaultMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeftMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft15MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft30MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft45MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft60MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft75MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft90MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft105MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft120MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft135MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft150MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft165MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft180MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRightMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight15MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight30MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight45MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight60MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight75MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight90MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight105MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight120MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight135MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight150MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight165MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight180MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._moveMenuSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me._moveFrontMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._moveBackMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me._showAllPanel = New System.Windows.Forms.Panel()
        Me._showAllCheckBox = New System.Windows.Forms.CheckBox()
        Me._toolPanel.SuspendLayout()
        Me._toolTab.SuspendLayout()
        Me._ctrlTabPage.SuspendLayout()
        Me._diagTabPage.SuspendLayout()
        Me._toolTabPage.SuspendLayout()
        Me._toolTable.SuspendLayout()
        Me._optionPanel.SuspendLayout()
        Me._optionGroup.SuspendLayout()
        Me._displayGroup.SuspendLayout()
        Me._objectPanel.SuspendLayout()
        Me._shapeGroup.SuspendLayout()
        Me._legendGroup.SuspendLayout()
        Me._wireGroup.SuspendLayout()
        Me._templateTabPage.SuspendLayout()
        Me._imgTempGroup.SuspendLayout()
        Me._toolStrip.SuspendLayout()
        Me._bottomPanel.SuspendLayout()
        CType(Me.NumericUpDown_BGScale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_BGPosX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_BGPosY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_BG.SuspendLayout()
        Me._zoomGroup.SuspendLayout()
        CType(Me._zoomTrack, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._sdoSizeGroup.SuspendLayout()
        CType(Me._yCountNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._xCountNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._sdoPanel.SuspendLayout()
        Me._sdoTab.SuspendLayout()
        Me._tabContextMenuStrip.SuspendLayout()
        Me._editContextMenuStrip.SuspendLayout()
        Me._showAllPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_toolPanel
        '
        Me._toolPanel.Controls.Add(Me._toolTab)
        Me._toolPanel.Controls.Add(Me._toolStrip)
        Me._toolPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._toolPanel.Location = New System.Drawing.Point(0, 0)
        Me._toolPanel.Name = "_toolPanel"
        Me._toolPanel.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me._toolPanel.Size = New System.Drawing.Size(220, 641)
        Me._toolPanel.TabIndex = 0
        '
        '_toolTab
        '
        Me._toolTab.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me._toolTab.Controls.Add(Me._ctrlTabPage)
        Me._toolTab.Controls.Add(Me._diagTabPage)
        Me._toolTab.Controls.Add(Me._toolTabPage)
        Me._toolTab.Controls.Add(Me._templateTabPage)
        Me._toolTab.Dock = System.Windows.Forms.DockStyle.Fill
        Me._toolTab.Location = New System.Drawing.Point(0, 25)
        Me._toolTab.Multiline = True
        Me._toolTab.Name = "_toolTab"
        Me._toolTab.SelectedIndex = 0
        Me._toolTab.Size = New System.Drawing.Size(220, 611)
        Me._toolTab.TabIndex = 0
        Me._toolTab.Tag = ""
        '
        '_ctrlTabPage
        '
        Me._ctrlTabPage.Controls.Add(Me._ctrlList)
        Me._ctrlTabPage.Location = New System.Drawing.Point(4, 4)
        Me._ctrlTabPage.Margin = New System.Windows.Forms.Padding(1)
        Me._ctrlTabPage.Name = "_ctrlTabPage"
        Me._ctrlTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._ctrlTabPage.Size = New System.Drawing.Size(212, 563)
        Me._ctrlTabPage.TabIndex = 0
        Me._ctrlTabPage.Tag = "D0001F0450"
        Me._ctrlTabPage.Text = "Controller"
        Me._ctrlTabPage.UseVisualStyleBackColor = True
        '
        '_ctrlList
        '
        Me._ctrlList.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ctrlList.Location = New System.Drawing.Point(3, 3)
        Me._ctrlList.Name = "_ctrlList"
        Me._ctrlList.Size = New System.Drawing.Size(206, 557)
        Me._ctrlList.TabIndex = 0
        Me._ctrlList.UseCompatibleStateImageBehavior = False
        '
        '_diagTabPage
        '
        Me._diagTabPage.Controls.Add(Me._tree)
        Me._diagTabPage.Controls.Add(Me._showAllPanel)
        Me._diagTabPage.Location = New System.Drawing.Point(4, 4)
        Me._diagTabPage.Name = "_diagTabPage"
        Me._diagTabPage.Size = New System.Drawing.Size(212, 563)
        Me._diagTabPage.TabIndex = 2
        Me._diagTabPage.Tag = "D0121F0007"
        Me._diagTabPage.Text = "Diagrams"
        Me._diagTabPage.ToolTipText = "System Diagram"
        '
        '_tree
        '
        Me._tree.Dock = System.Windows.Forms.DockStyle.Fill
        Me._tree.Location = New System.Drawing.Point(0, 0)
        Me._tree.Name = "_tree"
        Me._tree.ShowPlusMinus = False
        Me._tree.ShowRootLines = False
        Me._tree.Size = New System.Drawing.Size(212, 540)
        Me._tree.TabIndex = 4
        '
        '_toolTabPage
        '
        Me._toolTabPage.Controls.Add(Me._toolTable)
        Me._toolTabPage.Location = New System.Drawing.Point(4, 4)
        Me._toolTabPage.Margin = New System.Windows.Forms.Padding(1)
        Me._toolTabPage.Name = "_toolTabPage"
        Me._toolTabPage.Size = New System.Drawing.Size(212, 563)
        Me._toolTabPage.TabIndex = 1
        Me._toolTabPage.Tag = "D0001F0052"
        Me._toolTabPage.Text = "Tools"
        Me._toolTabPage.UseVisualStyleBackColor = True
        '
        '_toolTable
        '
        Me._toolTable.ColumnCount = 1
        Me._toolTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me._toolTable.Controls.Add(Me._optionPanel, 0, 1)
        Me._toolTable.Controls.Add(Me._objectPanel, 0, 0)
        Me._toolTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me._toolTable.Location = New System.Drawing.Point(0, 0)
        Me._toolTable.Margin = New System.Windows.Forms.Padding(0)
        Me._toolTable.Name = "_toolTable"
        Me._toolTable.RowCount = 2
        Me._toolTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 70.0!))
        Me._toolTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me._toolTable.Size = New System.Drawing.Size(212, 563)
        Me._toolTable.TabIndex = 0
        '
        '_optionPanel
        '
        Me._optionPanel.Controls.Add(Me._optionGroup)
        Me._optionPanel.Controls.Add(Me._displayGroup)
        Me._optionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._optionPanel.Location = New System.Drawing.Point(1, 395)
        Me._optionPanel.Margin = New System.Windows.Forms.Padding(1)
        Me._optionPanel.Name = "_optionPanel"
        Me._optionPanel.Padding = New System.Windows.Forms.Padding(5, 2, 5, 2)
        Me._optionPanel.Size = New System.Drawing.Size(210, 167)
        Me._optionPanel.TabIndex = 3
        '
        '_optionGroup
        '
        Me._optionGroup.Controls.Add(Me._outLegendCheck)
        Me._optionGroup.Controls.Add(Me._outFrameCheck)
        Me._optionGroup.Controls.Add(Me._orientationLabel)
        Me._optionGroup.Controls.Add(Me._orientationCombo)
        Me._optionGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._optionGroup.Location = New System.Drawing.Point(5, 95)
        Me._optionGroup.Name = "_optionGroup"
        Me._optionGroup.Size = New System.Drawing.Size(200, 70)
        Me._optionGroup.TabIndex = 1
        Me._optionGroup.TabStop = False
        Me._optionGroup.Tag = "D0120F0001"
        Me._optionGroup.Text = "Output Option"
        '
        '_outLegendCheck
        '
        Me._outLegendCheck.AutoSize = True
        Me._outLegendCheck.Location = New System.Drawing.Point(98, 48)
        Me._outLegendCheck.Name = "_outLegendCheck"
        Me._outLegendCheck.Size = New System.Drawing.Size(68, 19)
        Me._outLegendCheck.TabIndex = 1
        Me._outLegendCheck.Tag = "D0001F1266"
        Me._outLegendCheck.Text = "Legend"
        Me._outLegendCheck.UseVisualStyleBackColor = True
        Me._outLegendCheck.Visible = False
        '
        '_outFrameCheck
        '
        Me._outFrameCheck.AutoSize = True
        Me._outFrameCheck.Location = New System.Drawing.Point(17, 47)
        Me._outFrameCheck.Name = "_outFrameCheck"
        Me._outFrameCheck.Size = New System.Drawing.Size(64, 19)
        Me._outFrameCheck.TabIndex = 3
        Me._outFrameCheck.Tag = "D0001F1267"
        Me._outFrameCheck.Text = "Frame"
        Me._outFrameCheck.UseVisualStyleBackColor = True
        Me._outFrameCheck.Visible = False
        '
        '_orientationLabel
        '
        Me._orientationLabel.AutoSize = True
        Me._orientationLabel.Location = New System.Drawing.Point(14, 18)
        Me._orientationLabel.Name = "_orientationLabel"
        Me._orientationLabel.Size = New System.Drawing.Size(109, 15)
        Me._orientationLabel.TabIndex = 5
        Me._orientationLabel.Tag = "D0016F0006"
        Me._orientationLabel.Text = "Paper Orientation"
        '
        '_orientationCombo
        '
        Me._orientationCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._orientationCombo.FormattingEnabled = True
        Me._orientationCombo.Location = New System.Drawing.Point(17, 36)
        Me._orientationCombo.Name = "_orientationCombo"
        Me._orientationCombo.Size = New System.Drawing.Size(139, 23)
        Me._orientationCombo.TabIndex = 4
        '
        '_displayGroup
        '
        Me._displayGroup.Controls.Add(Me._dispGridCheck)
        Me._displayGroup.Controls.Add(Me._dispABCheck)
        Me._displayGroup.Controls.Add(Me._dispRcCheck)
        Me._displayGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me._displayGroup.Location = New System.Drawing.Point(5, 2)
        Me._displayGroup.Name = "_displayGroup"
        Me._displayGroup.Size = New System.Drawing.Size(200, 90)
        Me._displayGroup.TabIndex = 0
        Me._displayGroup.TabStop = False
        Me._displayGroup.Tag = "D0121F0006"
        Me._displayGroup.Text = "Display Option"
        '
        '_dispGridCheck
        '
        Me._dispGridCheck.AutoSize = True
        Me._dispGridCheck.Checked = True
        Me._dispGridCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me._dispGridCheck.Location = New System.Drawing.Point(17, 61)
        Me._dispGridCheck.Name = "_dispGridCheck"
        Me._dispGridCheck.Size = New System.Drawing.Size(78, 19)
        Me._dispGridCheck.TabIndex = 2
        Me._dispGridCheck.Tag = "D0001F0288"
        Me._dispGridCheck.Text = "Grid Line"
        Me._dispGridCheck.UseVisualStyleBackColor = True
        '
        '_dispABCheck
        '
        Me._dispABCheck.AutoSize = True
        Me._dispABCheck.Location = New System.Drawing.Point(17, 41)
        Me._dispABCheck.Name = "_dispABCheck"
        Me._dispABCheck.Size = New System.Drawing.Size(75, 19)
        Me._dispABCheck.TabIndex = 1
        Me._dispABCheck.Tag = "D0001F1268"
        Me._dispABCheck.Text = "A,B wire"
        Me._dispABCheck.UseVisualStyleBackColor = True
        '
        '_dispRcCheck
        '
        Me._dispRcCheck.AutoSize = True
        Me._dispRcCheck.Location = New System.Drawing.Point(17, 21)
        Me._dispRcCheck.Name = "_dispRcCheck"
        Me._dispRcCheck.Size = New System.Drawing.Size(133, 19)
        Me._dispRcCheck.TabIndex = 0
        Me._dispRcCheck.Tag = "D0001F1264"
        Me._dispRcCheck.Text = "Remote Controller"
        Me._dispRcCheck.UseVisualStyleBackColor = True
        '
        '_objectPanel
        '
        Me._objectPanel.Controls.Add(Me._shapeGroup)
        Me._objectPanel.Controls.Add(Me._legendGroup)
        Me._objectPanel.Controls.Add(Me._wireGroup)
        Me._objectPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._objectPanel.Location = New System.Drawing.Point(1, 1)
        Me._objectPanel.Margin = New System.Windows.Forms.Padding(1)
        Me._objectPanel.Name = "_objectPanel"
        Me._objectPanel.Padding = New System.Windows.Forms.Padding(5, 1, 5, 1)
        Me._objectPanel.Size = New System.Drawing.Size(210, 392)
        Me._objectPanel.TabIndex = 2
        '
        '_shapeGroup
        '
        Me._shapeGroup.Controls.Add(Me._fontUpBtn)
        Me._shapeGroup.Controls.Add(Me._fontDownBtn)
        Me._shapeGroup.Controls.Add(Me._roundCheck)
        Me._shapeGroup.Controls.Add(Me._textCheck)
        Me._shapeGroup.Controls.Add(Me._circleCheck)
        Me._shapeGroup.Controls.Add(Me._squareCheck)
        Me._shapeGroup.Controls.Add(Me._curveCheck)
        Me._shapeGroup.Controls.Add(Me._lineCheck)
        Me._shapeGroup.Controls.Add(Me._optionBtn)
        Me._shapeGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me._shapeGroup.Location = New System.Drawing.Point(5, 206)
        Me._shapeGroup.Name = "_shapeGroup"
        Me._shapeGroup.Size = New System.Drawing.Size(200, 90)
        Me._shapeGroup.TabIndex = 1
        Me._shapeGroup.TabStop = False
        Me._shapeGroup.Tag = "D0121F0009"
        Me._shapeGroup.Text = "Shapes"
        '
        '_fontUpBtn
        '
        Me._fontUpBtn.Image = Global.Belsara.Properties.Resources.FontUp
        Me._fontUpBtn.Location = New System.Drawing.Point(156, 52)
        Me._fontUpBtn.Name = "_fontUpBtn"
        Me._fontUpBtn.Size = New System.Drawing.Size(24, 24)
        Me._fontUpBtn.TabIndex = 7
        Me._fontUpBtn.UseVisualStyleBackColor = True
        Me._fontUpBtn.Visible = False
        '
        '_fontDownBtn
        '
        Me._fontDownBtn.Image = Global.Belsara.Properties.Resources.FontDown
        Me._fontDownBtn.Location = New System.Drawing.Point(132, 52)
        Me._fontDownBtn.Name = "_fontDownBtn"
        Me._fontDownBtn.Size = New System.Drawing.Size(24, 24)
        Me._fontDownBtn.TabIndex = 6
        Me._fontDownBtn.UseVisualStyleBackColor = True
        Me._fontDownBtn.Visible = False
        '
        '_roundCheck
        '
        Me._roundCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me._roundCheck.Image = CType(resources.GetObject("_roundCheck.Image"), System.Drawing.Image)
        Me._roundCheck.Location = New System.Drawing.Point(125, 20)
        Me._roundCheck.Name = "_roundCheck"
        Me._roundCheck.Size = New System.Drawing.Size(28, 28)
        Me._roundCheck.TabIndex = 5
        Me._roundCheck.UseVisualStyleBackColor = True
        '
        '_textCheck
        '
        Me._textCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me._textCheck.Image = CType(resources.GetObject("_textCheck.Image"), System.Drawing.Image)
        Me._textCheck.Location = New System.Drawing.Point(152, 20)
        Me._textCheck.Name = "_textCheck"
        Me._textCheck.Size = New System.Drawing.Size(28, 28)
        Me._textCheck.TabIndex = 4
        Me._textCheck.UseVisualStyleBackColor = True
        '
        '_circleCheck
        '
        Me._circleCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me._circleCheck.Image = CType(resources.GetObject("_circleCheck.Image"), System.Drawing.Image)
        Me._circleCheck.Location = New System.Drawing.Point(98, 20)
        Me._circleCheck.Name = "_circleCheck"
        Me._circleCheck.Size = New System.Drawing.Size(28, 28)
        Me._circleCheck.TabIndex = 3
        Me._circleCheck.UseVisualStyleBackColor = True
        '
        '_squareCheck
        '
        Me._squareCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me._squareCheck.Image = CType(resources.GetObject("_squareCheck.Image"), System.Drawing.Image)
        Me._squareCheck.Location = New System.Drawing.Point(71, 20)
        Me._squareCheck.Name = "_squareCheck"
        Me._squareCheck.Size = New System.Drawing.Size(28, 28)
        Me._squareCheck.TabIndex = 2
        Me._squareCheck.UseVisualStyleBackColor = True
        '
        '_curveCheck
        '
        Me._curveCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me._curveCheck.Image = CType(resources.GetObject("_curveCheck.Image"), System.Drawing.Image)
        Me._curveCheck.Location = New System.Drawing.Point(44, 20)
        Me._curveCheck.Name = "_curveCheck"
        Me._curveCheck.Size = New System.Drawing.Size(28, 28)
        Me._curveCheck.TabIndex = 1
        Me._curveCheck.UseVisualStyleBackColor = True
        '
        '_lineCheck
        '
        Me._lineCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me._lineCheck.Image = CType(resources.GetObject("_lineCheck.Image"), System.Drawing.Image)
        Me._lineCheck.Location = New System.Drawing.Point(17, 20)
        Me._lineCheck.Name = "_lineCheck"
        Me._lineCheck.Size = New System.Drawing.Size(28, 28)
        Me._lineCheck.TabIndex = 0
        Me._lineCheck.UseVisualStyleBackColor = True
        '
        '_optionBtn
        '
        Me._optionBtn.Location = New System.Drawing.Point(17, 52)
        Me._optionBtn.Name = "_optionBtn"
        Me._optionBtn.Size = New System.Drawing.Size(64, 23)
        Me._optionBtn.TabIndex = 0
        Me._optionBtn.Text = "Display / Output options..."
        Me._optionBtn.UseVisualStyleBackColor = True
        Me._optionBtn.Visible = False
        '
        '_legendGroup
        '
        Me._legendGroup.Controls.Add(Me._textCombo)
        Me._legendGroup.Controls.Add(Me._textBtn)
        Me._legendGroup.Controls.Add(Me._legendCombo)
        Me._legendGroup.Controls.Add(Me._legendBtn)
        Me._legendGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._legendGroup.Location = New System.Drawing.Point(5, 296)
        Me._legendGroup.Name = "_legendGroup"
        Me._legendGroup.Size = New System.Drawing.Size(200, 95)
        Me._legendGroup.TabIndex = 2
        Me._legendGroup.TabStop = False
        Me._legendGroup.Tag = "D0030F0003"
        Me._legendGroup.Text = "テンプレート"
        '
        '_textCombo
        '
        Me._textCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._textCombo.FormattingEnabled = True
        Me._textCombo.Location = New System.Drawing.Point(81, 54)
        Me._textCombo.Name = "_textCombo"
        Me._textCombo.Size = New System.Drawing.Size(105, 23)
        Me._textCombo.TabIndex = 11
        '
        '_textBtn
        '
        Me._textBtn.Location = New System.Drawing.Point(13, 53)
        Me._textBtn.Name = "_textBtn"
        Me._textBtn.Size = New System.Drawing.Size(70, 25)
        Me._textBtn.TabIndex = _bgMinScaleImageSize
        Me._textBtn.Tag = "D0007F0001"
        Me._textBtn.Text = "Tekisuto"
        Me._textBtn.UseVisualStyleBackColor = True
        '
        '_legendCombo
        '
        Me._legendCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._legendCombo.FormattingEnabled = True
        Me._legendCombo.Items.AddRange(New Object() {"新通信", "新旧混在", "旧通信", "TU2C-LINK", "Mixed", "TCC-LINK"})
        Me._legendCombo.Location = New System.Drawing.Point(81, 21)
        Me._legendCombo.Name = "_legendCombo"
        Me._legendCombo.Size = New System.Drawing.Size(105, 23)
        Me._legendCombo.TabIndex = 9
        '
        '_legendBtn
        '
        Me._legendBtn.Location = New System.Drawing.Point(13, 20)
        Me._legendBtn.Name = "_legendBtn"
        Me._legendBtn.Size = New System.Drawing.Size(70, 25)
        Me._legendBtn.TabIndex = 8
        Me._legendBtn.Tag = "D0066F0068"
        Me._legendBtn.Text = "Legend"
        Me._legendBtn.UseVisualStyleBackColor = True
        '
        '_wireGroup
        '
        Me._wireGroup.Controls.Add(Me._brunchBtn)
        Me._wireGroup.Controls.Add(Me._pipeLabel)
        Me._wireGroup.Controls.Add(Me._pipeCheck)
        Me._wireGroup.Controls.Add(Me._wireLabel3)
        Me._wireGroup.Controls.Add(Me._wireLabel2)
        Me._wireGroup.Controls.Add(Me._wireLabel4)
        Me._wireGroup.Controls.Add(Me._wireLabel1)
        Me._wireGroup.Controls.Add(Me._UvCombo)
        Me._wireGroup.Controls.Add(Me._abCheck)
        Me._wireGroup.Controls.Add(Me._UhCombo)
        Me._wireGroup.Controls.Add(Me._uvCheck)
        Me._wireGroup.Controls.Add(Me._uhCheck)
        Me._wireGroup.Controls.Add(Me._rs485Check)
        Me._wireGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me._wireGroup.Location = New System.Drawing.Point(5, 1)
        Me._wireGroup.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
        Me._wireGroup.Name = "_wireGroup"
        Me._wireGroup.Size = New System.Drawing.Size(200, 205)
        Me._wireGroup.TabIndex = 0
        Me._wireGroup.TabStop = False
        Me._wireGroup.Tag = "D0121F0008"
        Me._wireGroup.Text = "Wires / Piping"
        '
        '_brunchBtn
        '
        Me._brunchBtn.BackgroundImage = CType(resources.GetObject("_brunchBtn.BackgroundImage"), System.Drawing.Image)
        Me._brunchBtn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me._brunchBtn.Location = New System.Drawing.Point(156, 167)
        Me._brunchBtn.Name = "_brunchBtn"
        Me._brunchBtn.Size = New System.Drawing.Size(28, 28)
        Me._brunchBtn.TabIndex = 7
        Me._brunchBtn.UseVisualStyleBackColor = True
        '
        '_pipeLabel
        '
        Me._pipeLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._pipeLabel.Image = Global.Belsara.Properties.Resources.InstDiagram_PP
        Me._pipeLabel.Location = New System.Drawing.Point(13, 168)
        Me._pipeLabel.Name = "_pipeLabel"
        Me._pipeLabel.Size = New System.Drawing.Size(28, 26)
        Me._pipeLabel.TabIndex = 11
        '
        '_pipeCheck
        '
        Me._pipeCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me._pipeCheck.Location = New System.Drawing.Point(39, 167)
        Me._pipeCheck.Name = "_pipeCheck"
        Me._pipeCheck.Size = New System.Drawing.Size(117, 28)
        Me._pipeCheck.TabIndex = 4
        Me._pipeCheck.Text = "Piping"
        Me._pipeCheck.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._pipeCheck.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me._pipeCheck.UseVisualStyleBackColor = True
        '
        '_wireLabel3
        '
        Me._wireLabel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._wireLabel3.Image = Global.Belsara.Properties.Resources.InstDiagram_CW
        Me._wireLabel3.Location = New System.Drawing.Point(13, 92)
        Me._wireLabel3.Name = "_wireLabel3"
        Me._wireLabel3.Size = New System.Drawing.Size(28, 26)
        Me._wireLabel3.TabIndex = 9
        '
        '_wireLabel2
        '
        Me._wireLabel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._wireLabel2.Image = Global.Belsara.Properties.Resources.InstDiagram_PP
        Me._wireLabel2.Location = New System.Drawing.Point(13, 58)
        Me._wireLabel2.Name = "_wireLabel2"
        Me._wireLabel2.Size = New System.Drawing.Size(28, 26)
        Me._wireLabel2.TabIndex = 8
        '
        '_wireLabel4
        '
        Me._wireLabel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._wireLabel4.Image = Global.Belsara.Properties.Resources.InstDiagram_AB
        Me._wireLabel4.Location = New System.Drawing.Point(13, 126)
        Me._wireLabel4.Name = "_wireLabel4"
        Me._wireLabel4.Size = New System.Drawing.Size(28, 26)
        Me._wireLabel4.TabIndex = 7
        '
        '_wireLabel1
        '
        Me._wireLabel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._wireLabel1.Image = Global.Belsara.Properties.Resources.InstDiagram_RS
        Me._wireLabel1.Location = New System.Drawing.Point(13, 24)
        Me._wireLabel1.Name = "_wireLabel1"
        Me._wireLabel1.Size = New System.Drawing.Size(28, 26)
        Me._wireLabel1.TabIndex = 6
        '
        '_UvCombo
        '
        Me._UvCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._UvCombo.DropDownWidth = 80
        Me._UvCombo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._UvCombo.FormattingEnabled = True
        Me._UvCombo.Location = New System.Drawing.Point(162, 93)
        Me._UvCombo.Name = "_UvCombo"
        Me._UvCombo.Size = New System.Drawing.Size(19, 23)
        Me._UvCombo.TabIndex = 6
        '
        '_abCheck
        '
        Me._abCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me._abCheck.Location = New System.Drawing.Point(39, 125)
        Me._abCheck.Name = "_abCheck"
        Me._abCheck.Size = New System.Drawing.Size(145, 28)
        Me._abCheck.TabIndex = 3
        Me._abCheck.Text = "A,B"
        Me._abCheck.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._abCheck.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me._abCheck.UseVisualStyleBackColor = True
        '
        '_UhCombo
        '
        Me._UhCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._UhCombo.DropDownWidth = 80
        Me._UhCombo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._UhCombo.FormattingEnabled = True
        Me._UhCombo.Location = New System.Drawing.Point(162, 59)
        Me._UhCombo.Name = "_UhCombo"
        Me._UhCombo.Size = New System.Drawing.Size(19, 23)
        Me._UhCombo.TabIndex = 5
        '
        '_uvCheck
        '
        Me._uvCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me._uvCheck.Location = New System.Drawing.Point(39, 91)
        Me._uvCheck.Name = "_uvCheck"
        Me._uvCheck.Size = New System.Drawing.Size(145, 28)
        Me._uvCheck.TabIndex = 2
        Me._uvCheck.Text = "Control "
        Me._uvCheck.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._uvCheck.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me._uvCheck.UseVisualStyleBackColor = True
        '
        '_uhCheck
        '
        Me._uhCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me._uhCheck.Location = New System.Drawing.Point(39, 57)
        Me._uhCheck.Name = "_uhCheck"
        Me._uhCheck.Size = New System.Drawing.Size(145, 28)
        Me._uhCheck.TabIndex = 1
        Me._uhCheck.Text = "Link "
        Me._uhCheck.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._uhCheck.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me._uhCheck.UseVisualStyleBackColor = True
        '
        '_rs485Check
        '
        Me._rs485Check.Appearance = System.Windows.Forms.Appearance.Button
        Me._rs485Check.Location = New System.Drawing.Point(39, 23)
        Me._rs485Check.Name = "_rs485Check"
        Me._rs485Check.Size = New System.Drawing.Size(145, 28)
        Me._rs485Check.TabIndex = 0
        Me._rs485Check.Text = "RS485"
        Me._rs485Check.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._rs485Check.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me._rs485Check.UseVisualStyleBackColor = True
        '
        '_templateTabPage
        '
        Me._templateTabPage.Controls.Add(Me._imgTempGroup)
        Me._templateTabPage.Location = New System.Drawing.Point(4, 4)
        Me._templateTabPage.Name = "_templateTabPage"
        Me._templateTabPage.Padding = New System.Windows.Forms.Padding(6)
        Me._templateTabPage.Size = New System.Drawing.Size(212, 563)
        Me._templateTabPage.TabIndex = 3
        Me._templateTabPage.Tag = "D0030F0003"
        Me._templateTabPage.Text = "Templates"
        Me._templateTabPage.UseVisualStyleBackColor = True
        '
        '_imgTempGroup
        '
        Me._imgTempGroup.Controls.Add(Me._imageTempViewer)
        Me._imgTempGroup.Controls.Add(Me._deleteImageTmpBtn)
        Me._imgTempGroup.Controls.Add(Me._addImageTempBtn)
        Me._imgTempGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me._imgTempGroup.Location = New System.Drawing.Point(6, 6)
        Me._imgTempGroup.Name = "_imgTempGroup"
        Me._imgTempGroup.Padding = New System.Windows.Forms.Padding(6, 6, 6, 40)
        Me._imgTempGroup.Size = New System.Drawing.Size(200, 551)
        Me._imgTempGroup.TabIndex = 1
        Me._imgTempGroup.TabStop = False
        Me._imgTempGroup.Tag = "D0039F0040"
        Me._imgTempGroup.Text = "image"
        '
        '_imageTempViewer
        '
        Me._imageTempViewer.BackColor = System.Drawing.SystemColors.Window
        Me._imageTempViewer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._imageTempViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me._imageTempViewer.Location = New System.Drawing.Point(6, 22)
        Me._imageTempViewer.Margin = New System.Windows.Forms.Padding(6, 6, 6, 50)
        Me._imageTempViewer.Name = "_imageTempViewer"
        Me._imageTempViewer.RemoveButton = Nothing
        Me._imageTempViewer.Size = New System.Drawing.Size(188, 489)
        Me._imageTempViewer.TabIndex = 2
        '
        '_deleteImageTmpBtn
        '
        Me._deleteImageTmpBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._deleteImageTmpBtn.Location = New System.Drawing.Point(77, 519)
        Me._deleteImageTmpBtn.Name = "_deleteImageTmpBtn"
        Me._deleteImageTmpBtn.Size = New System.Drawing.Size(65, 23)
        Me._deleteImageTmpBtn.TabIndex = 1
        Me._deleteImageTmpBtn.Tag = "D0001F0043"
        Me._deleteImageTmpBtn.Text = "Remove"
        Me._deleteImageTmpBtn.UseVisualStyleBackColor = True
        '
        '_addImageTempBtn
        '
        Me._addImageTempBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._addImageTempBtn.Location = New System.Drawing.Point(6, 519)
        Me._addImageTempBtn.Name = "_addImageTempBtn"
        Me._addImageTempBtn.Size = New System.Drawing.Size(65, 23)
        Me._addImageTempBtn.TabIndex = 0
        Me._addImageTempBtn.Tag = "D0001F0042"
        Me._addImageTempBtn.Text = "add..."
        Me._addImageTempBtn.UseVisualStyleBackColor = True
        '
        '_toolStrip
        '
        Me._toolStrip.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._toolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._saveButton, Me.ToolStripSeparator1, Me._addButton, Me._deleteButton, Me.ToolStripSeparator2, Me._clipBCopyBtn, Me._clipBPasteBtn, Me._undoButton, Me._redoButton, Me._clipBSep})
        Me._toolStrip.Location = New System.Drawing.Point(0, 0)
        Me._toolStrip.Name = "_toolStrip"
        Me._toolStrip.Size = New System.Drawing.Size(220, 25)
        Me._toolStrip.TabIndex = 1
        Me._toolStrip.Text = "ToolStrip1"
        '
        '_saveButton
        '
        Me._saveButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._saveButton.Image = Global.Belsara.Properties.Resources.icon16_Save
        Me._saveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._saveButton.Name = "_saveButton"
        Me._saveButton.Size = New System.Drawing.Size(23, 22)
        Me._saveButton.Tag = "D0121F0003"
        Me._saveButton.ToolTipText = "save"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        '_addButton
        '
        Me._addButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._addButton.Image = Global.Belsara.Properties.Resources.icon16_NewProject
        Me._addButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._addButton.Name = "_addButton"
        Me._addButton.Size = New System.Drawing.Size(23, 22)
        Me._addButton.Tag = "D0121F0000"
        Me._addButton.Text = "add"
        Me._addButton.ToolTipText = "Add"
        '
        '_deleteButton
        '
        Me._deleteButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._deleteButton.Image = Global.Belsara.Properties.Resources.icon16_Clear
        Me._deleteButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._deleteButton.Name = "_deleteButton"
        Me._deleteButton.Size = New System.Drawing.Size(23, 22)
        Me._deleteButton.Tag = "D0121F0001"
        Me._deleteButton.Text = "Delete"
        Me._deleteButton.ToolTipText = "Delete"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        '_clipBCopyBtn
        '
        Me._clipBCopyBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._clipBCopyBtn.Image = Global.Belsara.Properties.Resources._16_Copy
        Me._clipBCopyBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._clipBCopyBtn.Name = "_clipBCopyBtn"
        Me._clipBCopyBtn.Size = New System.Drawing.Size(23, 22)
        Me._clipBCopyBtn.Tag = "D0001F0035"
        Me._clipBCopyBtn.Text = "Copy"
        '
        '_clipBPasteBtn
        '
        Me._clipBPasteBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._clipBPasteBtn.Enabled = False
        Me._clipBPasteBtn.Image = Global.Belsara.Properties.Resources._16_Paste
        Me._clipBPasteBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._clipBPasteBtn.Name = "_clipBPasteBtn"
        Me._clipBPasteBtn.Size = New System.Drawing.Size(23, 22)
        Me._clipBPasteBtn.Tag = "D0001F0036"
        Me._clipBPasteBtn.Text = "Paste"
        '
        '_undoButton
        '
        Me._undoButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._undoButton.Image = Global.Belsara.Properties.Resources._16_Undo
        Me._undoButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._undoButton.Name = "_undoButton"
        Me._undoButton.Size = New System.Drawing.Size(23, 22)
        Me._undoButton.Text = "ToolStripButton1"
        Me._undoButton.Visible = False
        '
        '_redoButton
        '
        Me._redoButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me._redoButton.Image = Global.Belsara.Properties.Resources._16_Redo
        Me._redoButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._redoButton.Name = "_redoButton"
        Me._redoButton.Size = New System.Drawing.Size(23, 22)
        Me._redoButton.Text = "ToolStripButton2"
        Me._redoButton.Visible = False
        '
        '_clipBSep
        '
        Me._clipBSep.Name = "_clipBSep"
        Me._clipBSep.Size = New System.Drawing.Size(6, 25)
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me.NumericUpDown_BGScale)
        Me._bottomPanel.Controls.Add(Me.NumericUpDown_BGPosX)
        Me._bottomPanel.Controls.Add(Me.NumericUpDown_BGPosY)
        Me._bottomPanel.Controls.Add(Me.GroupBox_BG)
        Me._bottomPanel.Controls.Add(Me._zoomGroup)
        Me._bottomPanel.Controls.Add(Me._sdoSizeGroup)
        Me._bottomPanel.Controls.Add(Me._closeBtn)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(220, 584)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(864, 57)
        Me._bottomPanel.TabIndex = 1
        '
        'NumericUpDown_BGScale
        '
        Me.NumericUpDown_BGScale.Enabled = False
        Me.NumericUpDown_BGScale.Location = New System.Drawing.Point(452, 5)
        Me.NumericUpDown_BGScale.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.NumericUpDown_BGScale.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumericUpDown_BGScale.Name = "NumericUpDown_BGScale"
        Me.NumericUpDown_BGScale.Size = New System.Drawing.Size(43, 23)
        Me.NumericUpDown_BGScale.TabIndex = 1
        Me.NumericUpDown_BGScale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown_BGScale.Value = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericUpDown_BGScale.Visible = False
        '
        'NumericUpDown_BGPosX
        '
        Me.NumericUpDown_BGPosX.Enabled = False
        Me.NumericUpDown_BGPosX.Location = New System.Drawing.Point(452, 26)
        Me.NumericUpDown_BGPosX.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.NumericUpDown_BGPosX.Minimum = New Decimal(New Integer() {9999, 0, 0, -2147483648})
        Me.NumericUpDown_BGPosX.Name = "NumericUpDown_BGPosX"
        Me.NumericUpDown_BGPosX.Size = New System.Drawing.Size(51, 23)
        Me.NumericUpDown_BGPosX.TabIndex = 2
        Me.NumericUpDown_BGPosX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown_BGPosX.Value = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericUpDown_BGPosX.Visible = False
        '
        'NumericUpDown_BGPosY
        '
        Me.NumericUpDown_BGPosY.Enabled = False
        Me.NumericUpDown_BGPosY.Location = New System.Drawing.Point(502, 26)
        Me.NumericUpDown_BGPosY.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.NumericUpDown_BGPosY.Minimum = New Decimal(New Integer() {9999, 0, 0, -2147483648})
        Me.NumericUpDown_BGPosY.Name = "NumericUpDown_BGPosY"
        Me.NumericUpDown_BGPosY.Size = New System.Drawing.Size(52, 23)
        Me.NumericUpDown_BGPosY.TabIndex = 3
        Me.NumericUpDown_BGPosY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown_BGPosY.Value = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericUpDown_BGPosY.Visible = False
        '
        'GroupBox_BG
        '
        Me.GroupBox_BG.Controls.Add(Me._adjustCheck)
        Me.GroupBox_BG.Controls.Add(Me._bgPosRight)
        Me.GroupBox_BG.Controls.Add(Me._bgPosLeft)
        Me.GroupBox_BG.Controls.Add(Me._bgPosDown)
        Me.GroupBox_BG.Controls.Add(Me._bgPosUpBtn)
        Me.GroupBox_BG.Controls.Add(Me._bgSizedownBtn)
        Me.GroupBox_BG.Controls.Add(Me._bgSizeupBtn)
        Me.GroupBox_BG.Controls.Add(Me.Button_LoadBGImage)
        Me.GroupBox_BG.Location = New System.Drawing.Point(150, 1)
        Me.GroupBox_BG.Name = "GroupBox_BG"
        Me.GroupBox_BG.Size = New System.Drawing.Size(270, 54)
        Me.GroupBox_BG.TabIndex = 5
        Me.GroupBox_BG.TabStop = False
        Me.GroupBox_BG.Tag = "D0001F0477"
        Me.GroupBox_BG.Text = "Back Ground Image"
        '
        '_adjustCheck
        '
        Me._adjustCheck.AutoSize = True
        Me._adjustCheck.BackColor = System.Drawing.SystemColors.Control
        Me._adjustCheck.Location = New System.Drawing.Point(62, 23)
        Me._adjustCheck.Name = "_adjustCheck"
        Me._adjustCheck.Size = New System.Drawing.Size(84, 19)
        Me._adjustCheck.TabIndex = 7
        Me._adjustCheck.Tag = "D0001F1023"
        Me._adjustCheck.Text = "Adjust BG"
        Me._adjustCheck.UseVisualStyleBackColor = False
        '
        '_bgPosRight
        '
        Me._bgPosRight.BackgroundImage = Global.Belsara.Properties.Resources.ArrowRight
        Me._bgPosRight.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me._bgPosRight.Location = New System.Drawing.Point(240, 21)
        Me._bgPosRight.Name = "_bgPosRight"
        Me._bgPosRight.Size = New System.Drawing.Size(25, 20)
        Me._bgPosRight.TabIndex = 6
        Me._bgPosRight.UseVisualStyleBackColor = True
        '
        '_bgPosLeft
        '
        Me._bgPosLeft.BackgroundImage = Global.Belsara.Properties.Resources.ArrowLeft
        Me._bgPosLeft.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me._bgPosLeft.Location = New System.Drawing.Point(190, 21)
        Me._bgPosLeft.Name = "_bgPosLeft"
        Me._bgPosLeft.Size = New System.Drawing.Size(25, 20)
        Me._bgPosLeft.TabIndex = 5
        Me._bgPosLeft.UseVisualStyleBackColor = True
        '
        '_bgPosDown
        '
        Me._bgPosDown.BackgroundImage = Global.Belsara.Properties.Resources.ArrowDown
        Me._bgPosDown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me._bgPosDown.Location = New System.Drawing.Point(215, 32)
        Me._bgPosDown.Name = "_bgPosDown"
        Me._bgPosDown.Size = New System.Drawing.Size(25, 20)
        Me._bgPosDown.TabIndex = 4
        Me._bgPosDown.UseVisualStyleBackColor = True
        '
        '_bgPosUpBtn
        '
        Me._bgPosUpBtn.BackgroundImage = Global.Belsara.Properties.Resources.ArrowUP
        Me._bgPosUpBtn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me._bgPosUpBtn.Location = New System.Drawing.Point(215, 11)
        Me._bgPosUpBtn.Name = "_bgPosUpBtn"
        Me._bgPosUpBtn.Size = New System.Drawing.Size(25, 20)
        Me._bgPosUpBtn.TabIndex = 3
        Me._bgPosUpBtn.UseVisualStyleBackColor = True
        '
        '_bgSizedownBtn
        '
        Me._bgSizedownBtn.BackgroundImage = Global.Belsara.Properties.Resources.InstDiag_Minus
        Me._bgSizedownBtn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me._bgSizedownBtn.Location = New System.Drawing.Point(150, 33)
        Me._bgSizedownBtn.Name = "_bgSizedownBtn"
        Me._bgSizedownBtn.Size = New System.Drawing.Size(30, 20)
        Me._bgSizedownBtn.TabIndex = 2
        Me._bgSizedownBtn.UseVisualStyleBackColor = True
        '
        '_bgSizeupBtn
        '
        Me._bgSizeupBtn.BackgroundImage = Global.Belsara.Properties.Resources.InstDiag_Plus
        Me._bgSizeupBtn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me._bgSizeupBtn.Location = New System.Drawing.Point(150, 9)
        Me._bgSizeupBtn.Name = "_bgSizeupBtn"
        Me._bgSizeupBtn.Size = New System.Drawing.Size(30, 20)
        Me._bgSizeupBtn.TabIndex = 1
        Me._bgSizeupBtn.UseVisualStyleBackColor = True
        '
        'Button_LoadBGImage
        '
        Me.Button_LoadBGImage.Location = New System.Drawing.Point(4, 17)
        Me.Button_LoadBGImage.Name = "Button_LoadBGImage"
        Me.Button_LoadBGImage.Size = New System.Drawing.Size(52, 35)
        Me.Button_LoadBGImage.TabIndex = 0
        Me.Button_LoadBGImage.Tag = "D0121F0005"
        Me.Button_LoadBGImage.Text = "Load"
        Me.Button_LoadBGImage.UseVisualStyleBackColor = True
        '
        '_zoomGroup
        '
        Me._zoomGroup.Controls.Add(Me._zoomLabel)
        Me._zoomGroup.Controls.Add(Me._zoomTrack)
        Me._zoomGroup.Location = New System.Drawing.Point(560, 4)
        Me._zoomGroup.Name = "_zoomGroup"
        Me._zoomGroup.Size = New System.Drawing.Size(200, 50)
        Me._zoomGroup.TabIndex = 3
        Me._zoomGroup.TabStop = False
        Me._zoomGroup.Tag = "D0001F0092"
        Me._zoomGroup.Text = "Zoom"
        '
        '_zoomLabel
        '
        Me._zoomLabel.AutoSize = True
        Me._zoomLabel.Location = New System.Drawing.Point(_bgMinScaleImageSize, 20)
        Me._zoomLabel.Name = "_zoomLabel"
        Me._zoomLabel.Size = New System.Drawing.Size(40, 15)
        Me._zoomLabel.TabIndex = 0
        Me._zoomLabel.Text = "100%"
        Me._zoomLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_zoomTrack
        '
        Me._zoomTrack.AutoSize = False
        Me._zoomTrack.Location = New System.Drawing.Point(49, 13)
        Me._zoomTrack.Maximum = 30
        Me._zoomTrack.Minimum = 2
        Me._zoomTrack.Name = "_zoomTrack"
        Me._zoomTrack.Size = New System.Drawing.Size(150, 30)
        Me._zoomTrack.TabIndex = 1
        Me._zoomTrack.Value = _bgMinScaleImageSize
        '
        '_sdoSizeGroup
        '
        Me._sdoSizeGroup.Controls.Add(Me._yCountNum)
        Me._sdoSizeGroup.Controls.Add(Me._xCountNum)
        Me._sdoSizeGroup.Location = New System.Drawing.Point(3, 3)
        Me._sdoSizeGroup.Name = "_sdoSizeGroup"
        Me._sdoSizeGroup.Size = New System.Drawing.Size(130, 50)
        Me._sdoSizeGroup.TabIndex = 2
        Me._sdoSizeGroup.TabStop = False
        Me._sdoSizeGroup.Tag = "D0121F0004"
        Me._sdoSizeGroup.Text = "Block count (X ,Y)"
        '
        '_yCountNum
        '
        Me._yCountNum.BackColor = System.Drawing.Color.White
        Me._yCountNum.Location = New System.Drawing.Point(68, 23)
        Me._yCountNum.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me._yCountNum.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me._yCountNum.Name = "_yCountNum"
        Me._yCountNum.ReadOnly = True
        Me._yCountNum.Size = New System.Drawing.Size(40, 23)
        Me._yCountNum.TabIndex = 1
        Me._yCountNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me._yCountNum.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        '_xCountNum
        '
        Me._xCountNum.BackColor = System.Drawing.Color.White
        Me._xCountNum.Location = New System.Drawing.Point(17, 23)
        Me._xCountNum.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me._xCountNum.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me._xCountNum.Name = "_xCountNum"
        Me._xCountNum.ReadOnly = True
        Me._xCountNum.Size = New System.Drawing.Size(40, 23)
        Me._xCountNum.TabIndex = 0
        Me._xCountNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me._xCountNum.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        '_closeBtn
        '
        Me._closeBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeBtn.Location = New System.Drawing.Point(777, 22)
        Me._closeBtn.Name = "_closeBtn"
        Me._closeBtn.Size = New System.Drawing.Size(75, 23)
        Me._closeBtn.TabIndex = 1
        Me._closeBtn.Tag = "D0001F0020"
        Me._closeBtn.Text = "Close"
        Me._closeBtn.UseVisualStyleBackColor = True
        '
        '_sdoPanel
        '
        Me._sdoPanel.Controls.Add(Me._sdoTab)
        Me._sdoPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sdoPanel.Location = New System.Drawing.Point(220, 0)
        Me._sdoPanel.Name = "_sdoPanel"
        Me._sdoPanel.Size = New System.Drawing.Size(864, 584)
        Me._sdoPanel.TabIndex = 2
        '
        '_sdoTab
        '
        Me._sdoTab.Controls.Add(Me._tabPage)
        Me._sdoTab.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sdoTab.Location = New System.Drawing.Point(0, 0)
        Me._sdoTab.Margin = New System.Windows.Forms.Padding(1)
        Me._sdoTab.Name = "_sdoTab"
        Me._sdoTab.SelectedIndex = 0
        Me._sdoTab.Size = New System.Drawing.Size(864, 584)
        Me._sdoTab.TabIndex = 0
        '
        '_tabPage
        '
        Me._tabPage.Location = New System.Drawing.Point(4, 24)
        Me._tabPage.Name = "_tabPage"
        Me._tabPage.Size = New System.Drawing.Size(856, 556)
        Me._tabPage.TabIndex = 0
        Me._tabPage.Text = "Diagram 1"
        Me._tabPage.UseVisualStyleBackColor = True
        '
        '_tabContextMenuStrip
        '
        Me._tabContextMenuStrip.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._tabContextMenuStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me._tabContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._addDiagramMenuItem, Me._deleteDiagramMenuItem, Me.ToolStripSeparator4, Me._changeTabNameMenuItem})
        Me._tabContextMenuStrip.Name = "ContextMenuStrip1"
        Me._tabContextMenuStrip.Size = New System.Drawing.Size(180, 76)
        '
        '_addDiagramMenuItem
        '
        Me._addDiagramMenuItem.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._addDiagramMenuItem.Name = "_addDiagramMenuItem"
        Me._addDiagramMenuItem.ShowShortcutKeys = False
        Me._addDiagramMenuItem.Size = New System.Drawing.Size(179, 22)
        Me._addDiagramMenuItem.Tag = "D0121F0000"
        Me._addDiagramMenuItem.Text = "New Diagram"
        '
        '_deleteDiagramMenuItem
        '
        Me._deleteDiagramMenuItem.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._deleteDiagramMenuItem.Name = "_deleteDiagramMenuItem"
        Me._deleteDiagramMenuItem.Size = New System.Drawing.Size(179, 22)
        Me._deleteDiagramMenuItem.Tag = "D0121F0001"
        Me._deleteDiagramMenuItem.Text = "Delete Diagram"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(176, 6)
        '
        '_changeTabNameMenuItem
        '
        Me._changeTabNameMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._TabNameTextBox})
        Me._changeTabNameMenuItem.Name = "_changeTabNameMenuItem"
        Me._changeTabNameMenuItem.Size = New System.Drawing.Size(179, 22)
        Me._changeTabNameMenuItem.Tag = "D0121F0002"
        Me._changeTabNameMenuItem.Text = "Change Tab name"
        '
        '_TabNameTextBox
        '
        Me._TabNameTextBox.Name = "_TabNameTextBox"
        Me._TabNameTextBox.Size = New System.Drawing.Size(100, 23)
        '
        '_editContextMenuStrip
        '
        Me._editContextMenuStrip.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._editContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._cutMenuItem, Me._copyMenuItem, Me._pasteMenuItem, Me._deleteMenuItem, Me._editContextMenuSeparator1, Me._addDecorationMenuItem, Me._rotationMenuSeparator, Me._rotationMenuItem, Me._moveMenuSeparator, Me._moveFrontMenuItem, Me._moveBackMenuItem})
        Me._editContextMenuStrip.Name = "_editContextMenuStrip"
        Me._editContextMenuStrip.Size = New System.Drawing.Size(165, 198)
        '
        '_cutMenuItem
        '
        Me._cutMenuItem.Name = "_cutMenuItem"
        Me._cutMenuItem.Size = New System.Drawing.Size(164, 22)
        Me._cutMenuItem.Tag = "D0001F0034"
        Me._cutMenuItem.Text = "Cut"
        '
        '_copyMenuItem
        '
        Me._copyMenuItem.Name = "_copyMenuItem"
        Me._copyMenuItem.Size = New System.Drawing.Size(164, 22)
        Me._copyMenuItem.Tag = "D0001F0035"
        Me._copyMenuItem.Text = "Copy"
        '
        '_pasteMenuItem
        '
        Me._pasteMenuItem.Name = "_pasteMenuItem"
        Me._pasteMenuItem.Size = New System.Drawing.Size(164, 22)
        Me._pasteMenuItem.Tag = "D0001F0036"
        Me._pasteMenuItem.Text = "Paste"
        '
        '_deleteMenuItem
        '
        Me._deleteMenuItem.Name = "_deleteMenuItem"
        Me._deleteMenuItem.Size = New System.Drawing.Size(164, 22)
        Me._deleteMenuItem.Tag = "D0001F0037"
        Me._deleteMenuItem.Text = "Delete"
        '
        '_editContextMenuSeparator1
        '
        Me._editContextMenuSeparator1.Name = "_editContextMenuSeparator1"
        Me._editContextMenuSeparator1.Size = New System.Drawing.Size(161, 6)
        '
        '_addDecorationMenuItem
        '
        Me._addDecorationMenuItem.Name = "_addDecorationMenuItem"
        Me._addDecorationMenuItem.Size = New System.Drawing.Size(164, 22)
        Me._addDecorationMenuItem.Tag = "D0001F1229"
        Me._addDecorationMenuItem.Text = "Add Decoration"
        '
        '_rotationMenuSeparator
        '
        Me._rotationMenuSeparator.Name = "_rotationMenuSeparator"
        Me._rotationMenuSeparator.Size = New System.Drawing.Size(161, 6)
        '
        '_rotationMenuItem
        '
        Me._rotationMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._RotationDefaultMenuItem, Me._RotationLeftMenuItem, Me._RotationRightMenuItem})
        Me._rotationMenuItem.Name = "_rotationMenuItem"
        Me._rotationMenuItem.Size = New System.Drawing.Size(164, 22)
        Me._rotationMenuItem.Tag = "D0001F0532"
        Me._rotationMenuItem.Text = "Rotation"
        '
        '_RotationDefaultMenuItem
        '
        Me._RotationDefaultMenuItem.Name = "_RotationDefaultMenuItem"
        Me._RotationDefaultMenuItem.Size = New System.Drawing.Size(133, 22)
        Me._RotationDefaultMenuItem.Tag = "D0001F0533"
        Me._RotationDefaultMenuItem.Text = "Default(0°)"
        '
        '_RotationLeftMenuItem
        '
        Me._RotationLeftMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._RotationLeft15MenuItem, Me._RotationLeft30MenuItem, Me._RotationLeft45MenuItem, Me._RotationLeft60MenuItem, Me._RotationLeft75MenuItem, Me._RotationLeft90MenuItem, Me._RotationLeft105MenuItem, Me._RotationLeft120MenuItem, Me._RotationLeft135MenuItem, Me._RotationLeft150MenuItem, Me._RotationLeft165MenuItem, Me._RotationLeft180MenuItem})
        Me._RotationLeftMenuItem.Name = "_RotationLeftMenuItem"
        Me._RotationLeftMenuItem.Size = New System.Drawing.Size(133, 22)
        Me._RotationLeftMenuItem.Tag = "D0008F0002"
        Me._RotationLeftMenuItem.Text = "Left"
        '
        '_RotationLeft15MenuItem
        '
        Me._RotationLeft15MenuItem.Name = "_RotationLeft15MenuItem"
        Me._RotationLeft15MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft15MenuItem.Text = "15°"
        '
        '_RotationLeft30MenuItem
        '
        Me._RotationLeft30MenuItem.Name = "_RotationLeft30MenuItem"
        Me._RotationLeft30MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft30MenuItem.Text = "30°"
        '
        '_RotationLeft45MenuItem
        '
        Me._RotationLeft45MenuItem.Name = "_RotationLeft45MenuItem"
        Me._RotationLeft45MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft45MenuItem.Text = "45°"
        '
        '_RotationLeft60MenuItem
        '
        Me._RotationLeft60MenuItem.Name = "_RotationLeft60MenuItem"
        Me._RotationLeft60MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft60MenuItem.Text = "60°"
        '
        '_RotationLeft75MenuItem
        '
        Me._RotationLeft75MenuItem.Name = "_RotationLeft75MenuItem"
        Me._RotationLeft75MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft75MenuItem.Text = "75°"
        '
        '_RotationLeft90MenuItem
        '
        Me._RotationLeft90MenuItem.Name = "_RotationLeft90MenuItem"
        Me._RotationLeft90MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft90MenuItem.Text = "90°"
        '
        '_RotationLeft105MenuItem
        '
        Me._RotationLeft105MenuItem.Name = "_RotationLeft105MenuItem"
        Me._RotationLeft105MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft105MenuItem.Text = "105°"
        '
        '_RotationLeft120MenuItem
        '
        Me._RotationLeft120MenuItem.Name = "_RotationLeft120MenuItem"
        Me._RotationLeft120MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft120MenuItem.Text = "120°"
        '
        '_RotationLeft135MenuItem
        '
        Me._RotationLeft135MenuItem.Name = "_RotationLeft135MenuItem"
        Me._RotationLeft135MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft135MenuItem.Text = "135°"
        '
        '_RotationLeft150MenuItem
        '
        Me._RotationLeft150MenuItem.Name = "_RotationLeft150MenuItem"
        Me._RotationLeft150MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft150MenuItem.Text = "150°"
        '
        '_RotationLeft165MenuItem
        '
        Me._RotationLeft165MenuItem.Name = "_RotationLeft165MenuItem"
        Me._RotationLeft165MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft165MenuItem.Text = "165°"
        '
        '_RotationLeft180MenuItem
        '
        Me._RotationLeft180MenuItem.Name = "_RotationLeft180MenuItem"
        Me._RotationLeft180MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft180MenuItem.Text = "180°"
        '
        '_RotationRightMenuItem
        '
        Me._RotationRightMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._RotationRight15MenuItem, Me._RotationRight30MenuItem, Me._RotationRight45MenuItem, Me._RotationRight60MenuItem, Me._RotationRight75MenuItem, Me._RotationRight90MenuItem, Me._RotationRight105MenuItem, Me._RotationRight120MenuItem, Me._RotationRight135MenuItem, Me._RotationRight150MenuItem, Me._RotationRight165MenuItem, Me._RotationRight180MenuItem})
        Me._RotationRightMenuItem.Name = "_RotationRightMenuItem"
        Me._RotationRightMenuItem.Size = New System.Drawing.Size(133, 22)
        Me._RotationRightMenuItem.Tag = "D0008F0003"
        Me._RotationRightMenuItem.Text = "Right"
        '
        '_RotationRight15MenuItem
        '
        Me._RotationRight15MenuItem.Name = "_RotationRight15MenuItem"
        Me._RotationRight15MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight15MenuItem.Text = "15°"
        '
        '_RotationRight30MenuItem
        '
        Me._RotationRight30MenuItem.Name = "_RotationRight30MenuItem"
        Me._RotationRight30MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight30MenuItem.Text = "30°"
        '
        '_RotationRight45MenuItem
        '
        Me._RotationRight45MenuItem.Name = "_RotationRight45MenuItem"
        Me._RotationRight45MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight45MenuItem.Text = "45°"
        '
        '_RotationRight60MenuItem
        '
        Me._RotationRight60MenuItem.Name = "_RotationRight60MenuItem"
        Me._RotationRight60MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight60MenuItem.Text = "60°"
        '
        '_RotationRight75MenuItem
        '
        Me._RotationRight75MenuItem.Name = "_RotationRight75MenuItem"
        Me._RotationRight75MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight75MenuItem.Text = "75°"
        '
        '_RotationRight90MenuItem
        '
        Me._RotationRight90MenuItem.Name = "_RotationRight90MenuItem"
        Me._RotationRight90MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight90MenuItem.Text = "90°"
        '
        '_RotationRight105MenuItem
        '
        Me._RotationRight105MenuItem.Name = "_RotationRight105MenuItem"
        Me._RotationRight105MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight105MenuItem.Text = "105°"
        '
        '_RotationRight120MenuItem
        '
        Me._RotationRight120MenuItem.Name = "_RotationRight120MenuItem"
        Me._RotationRight120MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight120MenuItem.Text = "120°"
        '
        '_RotationRight135MenuItem
        '
        Me._RotationRight135MenuItem.Name = "_RotationRight135MenuItem"
        Me._RotationRight135MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight135MenuItem.Text = "135°"
        '
        '_RotationRight150MenuItem
        '
        Me._RotationRight150MenuItem.Name = "_RotationRight150MenuItem"
        Me._RotationRight150MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight150MenuItem.Text = "150°"
        '
        '_RotationRight165MenuItem
        '
        Me._RotationRight165MenuItem.Name = "_RotationRight165MenuItem"
        Me._RotationRight165MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight165MenuItem.Text = "165°"
        '
        '_RotationRight180MenuItem
        '
        Me._RotationRight180MenuItem.Name = "_RotationRight180MenuItem"
        Me._RotationRight180MenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight180MenuItem.Text = "180°"
        '
        '_moveMenuSeparator
        '
        Me._moveMenuSeparator.Name = "_moveMenuSeparator"
        Me._moveMenuSeparator.Size = New System.Drawing.Size(161, 6)
        '
        '_moveFrontMenuItem
        '
        Me._moveFrontMenuItem.Name = "_moveFrontMenuItem"
        Me._moveFrontMenuItem.Size = New System.Drawing.Size(164, 22)
        Me._moveFrontMenuItem.Tag = "D0121F0024"
        Me._moveFrontMenuItem.Text = "Move to the front"
        '
        '_moveBackMenuItem
        '
        Me._moveBackMenuItem.Name = "_moveBackMenuItem"
        Me._moveBackMenuItem.Size = New System.Drawing.Size(164, 22)
        Me._moveBackMenuItem.Tag = "D0121F0025"
        Me._moveBackMenuItem.Text = "Move to the back"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        '_showAllPanel
        '
        Me._showAllPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._showAllPanel.Controls.Add(Me._showAllCheckBox)
        Me._showAllPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._showAllPanel.Location = New System.Drawing.Point(0, 540)
        Me._showAllPanel.Name = "_showAllPanel"
        Me._showAllPanel.Padding = New System.Windows.Forms.Padding(_bgMinScaleImageSize, 2, 0, 0)
        Me._showAllPanel.Size = New System.Drawing.Size(212, 23)
        Me._showAllPanel.TabIndex = 5
        '
        '_showAllCheckBox
        '
        Me._showAllCheckBox.AutoSize = True
        Me._showAllCheckBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._showAllCheckBox.Location = New System.Drawing.Point(_bgMinScaleImageSize, 2)
        Me._showAllCheckBox.Name = "_showAllCheckBox"
        Me._showAllCheckBox.Size = New System.Drawing.Size(200, 19)
        Me._showAllCheckBox.TabIndex = 0
        Me._showAllCheckBox.Tag = "D0121F0026"
        Me._showAllCheckBox.Text = "Show all systems"
        Me._showAllCheckBox.UseVisualStyleBackColor = True
        '
        'InstDiaglam
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1084, 641)
        Me.Controls.Add(Me._sdoPanel)
        Me.Controls.Add(Me._bottomPanel)
        Me.Controls.Add(Me._toolPanel)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "InstDiaglam"
        Me.Text = "InstDiaglam"
        Me._toolPanel.ResumeLayout(False)
        Me._toolPanel.PerformLayout()
        Me._toolTab.ResumeLayout(False)
        Me._ctrlTabPage.ResumeLayout(False)
        Me._diagTabPage.ResumeLayout(False)
        Me._toolTabPage.ResumeLayout(False)
        Me._toolTable.ResumeLayout(False)
        Me._optionPanel.ResumeLayout(False)
        Me._optionGroup.ResumeLayout(False)
        Me._optionGroup.PerformLayout()
        Me._displayGroup.ResumeLayout(False)
        Me._displayGroup.PerformLayout()
        Me._objectPanel.ResumeLayout(False)
        Me._shapeGroup.ResumeLayout(False)
        Me._legendGroup.ResumeLayout(False)
        Me._wireGroup.ResumeLayout(False)
        Me._templateTabPage.ResumeLayout(False)
        Me._imgTempGroup.ResumeLayout(False)
        Me._toolStrip.ResumeLayout(False)
        Me._toolStrip.PerformLayout()
        Me._bottomPanel.ResumeLayout(False)
        CType(Me.NumericUpDown_BGScale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_BGPosX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_BGPosY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox_BG.ResumeLayout(False)
        Me.GroupBox_BG.PerformLayout()
        Me._zoomGroup.ResumeLayout(False)
        Me._zoomGroup.PerformLayout()
        CType(Me._zoomTrack, System.ComponentModel.ISupportInitialize).EndInit()
        Me._sdoSizeGroup.ResumeLayout(False)
        CType(Me._yCountNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._xCountNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me._sdoPanel.ResumeLayout(False)
        Me._sdoTab.ResumeLayout(False)
        Me._tabContextMenuStrip.ResumeLayout(False)
        Me._editContextMenuStrip.ResumeLayout(False)
        Me._showAllPanel.ResumeLayout(False)
        Me._showAllPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
