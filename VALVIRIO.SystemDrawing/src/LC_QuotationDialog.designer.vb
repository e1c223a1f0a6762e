Partial Class LC_QuotationDialog
    Inherits DialogBase

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LC_QuotationDialog))
        Me._toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me._groundPanel = New System.Windows.Forms.Panel()
        Me._mainPanel = New System.Windows.Forms.Panel()
        Me._mainGridLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me._mainGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._HederPanel = New System.Windows.Forms.Panel()
        Me._SeriesPanel = New System.Windows.Forms.Panel()
        Me._ouSeriesCombo = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me._ouSeriesLabel = New System.Windows.Forms.Label()
        Me._outdoorSettingGroupBox = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me._otherSpec = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me._otherSpecLabel = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me._systemName = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._systemNameLabel = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me._remoteName = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me._remoteLabel = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me._typeName = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me._typeLabel = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me._acPowerName = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me._acPowerLabel = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me._conbinationName = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me._combinationLabel = New System.Windows.Forms.Label()
        Me._buttonPanel = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me._selectInfoPanel = New System.Windows.Forms.Panel()
        Me._selectInfoGroupBox = New System.Windows.Forms.GroupBox()
        Me._selectInfoTxt = New System.Windows.Forms.TextBox()
        Me._setNumberPanel = New System.Windows.Forms.Panel()
        Me._setNumberImage = New System.Windows.Forms.PictureBox()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me._OKBackbuttonPanel = New System.Windows.Forms.Panel()
        Me._okButton = New System.Windows.Forms.Button()
        Me._backButton = New System.Windows.Forms.Button()
        Me._CancelButtonPanel = New System.Windows.Forms.Panel()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._pipeLengthPanel = New System.Windows.Forms.Panel()
        Me._pipeLengthGroupBox = New System.Windows.Forms.GroupBox()
        Me._pipeLengthLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me._indoorPipeText = New System.Windows.Forms.NumericUpDown()
        Me._brabchPipeText = New System.Windows.Forms.NumericUpDown()
        Me._mainPipeText = New System.Windows.Forms.NumericUpDown()
        Me._indoorPipeLabel = New System.Windows.Forms.Label()
        Me._brabchPipeLabel = New System.Windows.Forms.Label()
        Me._mainPipeLabel = New System.Windows.Forms.Label()
        Me._groundPanel.SuspendLayout()
        Me._mainPanel.SuspendLayout()
        Me._mainGridLayoutPanel.SuspendLayout()
        CType(Me._mainGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._HederPanel.SuspendLayout()
        Me._SeriesPanel.SuspendLayout()
        Me._outdoorSettingGroupBox.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me._buttonPanel.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me._selectInfoPanel.SuspendLayout()
        Me._selectInfoGroupBox.SuspendLayout()
        Me._setNumberPanel.SuspendLayout()
        CType(Me._setNumberImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel8.SuspendLayout()
        Me._OKBackbuttonPanel.SuspendLayout()
        Me._CancelButtonPanel.SuspendLayout()
        Me._pipeLengthPanel.SuspendLayout()
        Me._pipeLengthGroupBox.SuspendLayout()
        Me._pipeLengthLayoutPanel.SuspendLayout()
        CType(Me._indoorPipeText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._brabchPipeText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._mainPipeText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_toolTip
        '
        Me._toolTip.AutomaticDelay = 0
        Me._toolTip.AutoPopDelay = 3000
        Me._toolTip.InitialDelay = _typeNameWidth
        Me._toolTip.ReshowDelay = 20
        '
        '_groundPanel
        '
        Me._groundPanel.Controls.Add(Me._mainPanel)
        Me._groundPanel.Controls.Add(Me._buttonPanel)
        Me._groundPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._groundPanel.Location = New System.Drawing.Point(0, 0)
        Me._groundPanel.Name = "_groundPanel"
        Me._groundPanel.Size = New System.Drawing.Size(1054, 644)
        Me._groundPanel.TabIndex = 0
        '
        '_mainPanel
        '
        Me._mainPanel.Controls.Add(Me._mainGridLayoutPanel)
        Me._mainPanel.Controls.Add(Me._HederPanel)
        Me._mainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._mainPanel.Location = New System.Drawing.Point(0, 0)
        Me._mainPanel.Name = "_mainPanel"
        Me._mainPanel.Size = New System.Drawing.Size(1054, 488)
        Me._mainPanel.TabIndex = 1
        '
        '_mainGridLayoutPanel
        '
        Me._mainGridLayoutPanel.ColumnCount = 1
        Me._mainGridLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me._mainGridLayoutPanel.Controls.Add(Me._mainGrid, 0, 0)
        Me._mainGridLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._mainGridLayoutPanel.Location = New System.Drawing.Point(0, 119)
        Me._mainGridLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me._mainGridLayoutPanel.Name = "_mainGridLayoutPanel"
        Me._mainGridLayoutPanel.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me._mainGridLayoutPanel.RowCount = 1
        Me._mainGridLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me._mainGridLayoutPanel.Size = New System.Drawing.Size(1054, 369)
        Me._mainGridLayoutPanel.TabIndex = 1
        '
        '_mainGrid
        '
        Me._mainGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        Me._mainGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._mainGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me._mainGrid.ColumnInfo = resources.GetString("_mainGrid.ColumnInfo")
        Me._mainGrid.EditOptions = CType((((((C1.Win.C1FlexGrid.EditFlags.AutoSearch Or C1.Win.C1FlexGrid.EditFlags.CycleOnDoubleClick) _
                    Or C1.Win.C1FlexGrid.EditFlags.MultiCheck) _
                    Or C1.Win.C1FlexGrid.EditFlags.UseNumericEditor) _
                    Or C1.Win.C1FlexGrid.EditFlags.DelayedCommit) _
                    Or C1.Win.C1FlexGrid.EditFlags.ExitOnLeftRightKeys), C1.Win.C1FlexGrid.EditFlags)
        Me._mainGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._mainGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcrossOut
        Me._mainGrid.Location = New System.Drawing.Point(20, 0)
        Me._mainGrid.Margin = New System.Windows.Forms.Padding(0)
        Me._mainGrid.Name = "_mainGrid"
        Me._mainGrid.Rows.Count = 11
        Me._mainGrid.Rows.DefaultSize = 18
        Me._mainGrid.Rows.Fixed = 2
        Me._mainGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me._mainGrid.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Never
        Me._mainGrid.Size = New System.Drawing.Size(890, 266)
        Me._mainGrid.StyleInfo = resources.GetString("_mainGrid.StyleInfo")
        Me._mainGrid.TabIndex = 0
        '
        '_HederPanel
        '
        Me._HederPanel.Controls.Add(Me._SeriesPanel)
        Me._HederPanel.Controls.Add(Me._outdoorSettingGroupBox)
        Me._HederPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._HederPanel.Location = New System.Drawing.Point(0, 0)
        Me._HederPanel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 2)
        Me._HederPanel.Name = "_HederPanel"
        Me._HederPanel.Size = New System.Drawing.Size(1054, 119)
        Me._HederPanel.TabIndex = 0
        '
        '_SeriesPanel
        '
        Me._SeriesPanel.Controls.Add(Me._ouSeriesCombo)
        Me._SeriesPanel.Controls.Add(Me.Label6)
        Me._SeriesPanel.Controls.Add(Me._ouSeriesLabel)
        Me._SeriesPanel.Location = New System.Drawing.Point(17, 87)
        Me._SeriesPanel.Margin = New System.Windows.Forms.Padding(0)
        Me._SeriesPanel.Name = "_SeriesPanel"
        Me._SeriesPanel.Padding = New System.Windows.Forms.Padding(5, 5, 5, 1)
        Me._SeriesPanel.Size = New System.Drawing.Size(1014, 30)
        Me._SeriesPanel.TabIndex = 1
        '
        '_ouSeriesCombo
        '
        Me._ouSeriesCombo.Dock = System.Windows.Forms.DockStyle.Left
        Me._ouSeriesCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._ouSeriesCombo.FormattingEnabled = True
        Me._ouSeriesCombo.Location = New System.Drawing.Point(_typeNameWidth, 5)
        Me._ouSeriesCombo.Name = "_ouSeriesCombo"
        Me._ouSeriesCombo.Size = New System.Drawing.Size(137, 23)
        Me._ouSeriesCombo.TabIndex = 2
        Me._ouSeriesCombo.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label6.Location = New System.Drawing.Point(88, 5)
        Me.Label6.Margin = New System.Windows.Forms.Padding(0)
        Me.Label6.Name = "Label6"
        Me.Label6.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.Label6.Size = New System.Drawing.Size(12, 18)
        Me.Label6.TabIndex = 1
        Me.Label6.Tag = ""
        Me.Label6.Text = ":"
        '
        '_ouSeriesLabel
        '
        Me._ouSeriesLabel.AutoSize = True
        Me._ouSeriesLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._ouSeriesLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ouSeriesLabel.Location = New System.Drawing.Point(5, 5)
        Me._ouSeriesLabel.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me._ouSeriesLabel.Name = "_ouSeriesLabel"
        Me._ouSeriesLabel.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me._ouSeriesLabel.Size = New System.Drawing.Size(83, 18)
        Me._ouSeriesLabel.TabIndex = 0
        Me._ouSeriesLabel.Tag = "D0050F0035"
        Me._ouSeriesLabel.Text = "Select Series"
        Me._ouSeriesLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_outdoorSettingGroupBox
        '
        Me._outdoorSettingGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._outdoorSettingGroupBox.Controls.Add(Me.Panel1)
        Me._outdoorSettingGroupBox.Controls.Add(Me.Panel3)
        Me._outdoorSettingGroupBox.Controls.Add(Me.Panel6)
        Me._outdoorSettingGroupBox.Controls.Add(Me.Panel2)
        Me._outdoorSettingGroupBox.Controls.Add(Me.Panel4)
        Me._outdoorSettingGroupBox.Controls.Add(Me.Panel5)
        Me._outdoorSettingGroupBox.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outdoorSettingGroupBox.Location = New System.Drawing.Point(17, 11)
        Me._outdoorSettingGroupBox.Name = "_outdoorSettingGroupBox"
        Me._outdoorSettingGroupBox.Size = New System.Drawing.Size(1012, 76)
        Me._outdoorSettingGroupBox.TabIndex = 0
        Me._outdoorSettingGroupBox.TabStop = False
        Me._outdoorSettingGroupBox.Tag = "DO001O0031"
        Me._outdoorSettingGroupBox.Text = "室外機設定"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me._otherSpec)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me._otherSpecLabel)
        Me.Panel1.Location = New System.Drawing.Point(337, 45)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel1.Size = New System.Drawing.Size(662, 25)
        Me.Panel1.TabIndex = 5
        '
        '_otherSpec
        '
        Me._otherSpec.AutoSize = True
        Me._otherSpec.Dock = System.Windows.Forms.DockStyle.Left
        Me._otherSpec.Location = New System.Drawing.Point(89, 5)
        Me._otherSpec.Name = "_otherSpec"
        Me._otherSpec.Size = New System.Drawing.Size(86, 15)
        Me._otherSpec.TabIndex = 2
        Me._otherSpec.Tag = "D0005F0053"
        Me._otherSpec.Text = "Anti corrotion"
        Me._otherSpec.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label8.Location = New System.Drawing.Point(77, 5)
        Me.Label8.Margin = New System.Windows.Forms.Padding(0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(12, 15)
        Me.Label8.TabIndex = 1
        Me.Label8.Tag = ""
        Me.Label8.Text = ":"
        '
        '_otherSpecLabel
        '
        Me._otherSpecLabel.AutoSize = True
        Me._otherSpecLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._otherSpecLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._otherSpecLabel.Location = New System.Drawing.Point(5, 5)
        Me._otherSpecLabel.Name = "_otherSpecLabel"
        Me._otherSpecLabel.Size = New System.Drawing.Size(72, 15)
        Me._otherSpecLabel.TabIndex = 0
        Me._otherSpecLabel.Tag = "D0050F0033"
        Me._otherSpecLabel.Text = "その他の指定"
        Me._otherSpecLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me._systemName)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me._systemNameLabel)
        Me.Panel3.Location = New System.Drawing.Point(12, 19)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel3.Size = New System.Drawing.Size(320, 25)
        Me.Panel3.TabIndex = 0
        '
        '_systemName
        '
        Me._systemName.AutoSize = True
        Me._systemName.Dock = System.Windows.Forms.DockStyle.Left
        Me._systemName.Location = New System.Drawing.Point(59, 5)
        Me._systemName.Name = "_systemName"
        Me._systemName.Size = New System.Drawing.Size(252, 15)
        Me._systemName.TabIndex = 2
        Me._systemName.Tag = "D0005F0051"
        Me._systemName.Text = "12345678901234567890123456789012345"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Location = New System.Drawing.Point(47, 5)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(12, 15)
        Me.Label1.TabIndex = 1
        Me.Label1.Tag = ""
        Me.Label1.Text = ":"
        '
        '_systemNameLabel
        '
        Me._systemNameLabel.AutoSize = True
        Me._systemNameLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._systemNameLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._systemNameLabel.Location = New System.Drawing.Point(5, 5)
        Me._systemNameLabel.Name = "_systemNameLabel"
        Me._systemNameLabel.Size = New System.Drawing.Size(42, 15)
        Me._systemNameLabel.TabIndex = 0
        Me._systemNameLabel.Tag = "D0005F0051"
        Me._systemNameLabel.Text = "Name"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me._remoteName)
        Me.Panel6.Controls.Add(Me.Label4)
        Me.Panel6.Controls.Add(Me._remoteLabel)
        Me.Panel6.Location = New System.Drawing.Point(737, 19)
        Me.Panel6.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel6.Size = New System.Drawing.Size(260, 25)
        Me.Panel6.TabIndex = 3
        '
        '_remoteName
        '
        Me._remoteName.AutoSize = True
        Me._remoteName.Dock = System.Windows.Forms.DockStyle.Left
        Me._remoteName.Location = New System.Drawing.Point(131, 5)
        Me._remoteName.Name = "_remoteName"
        Me._remoteName.Size = New System.Drawing.Size(98, 15)
        Me._remoteName.TabIndex = 2
        Me._remoteName.Tag = "D0045F0015"
        Me._remoteName.Text = "1234567890123"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label4.Location = New System.Drawing.Point(119, 5)
        Me.Label4.Margin = New System.Windows.Forms.Padding(0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(12, 15)
        Me.Label4.TabIndex = 1
        Me.Label4.Tag = ""
        Me.Label4.Text = ":"
        '
        '_remoteLabel
        '
        Me._remoteLabel.AutoSize = True
        Me._remoteLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._remoteLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._remoteLabel.Location = New System.Drawing.Point(5, 5)
        Me._remoteLabel.Name = "_remoteLabel"
        Me._remoteLabel.Size = New System.Drawing.Size(114, 15)
        Me._remoteLabel.TabIndex = 0
        Me._remoteLabel.Tag = "D0045F0015"
        Me._remoteLabel.Text = "Remote Controller"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me._typeName)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me._typeLabel)
        Me.Panel2.Location = New System.Drawing.Point(12, 45)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel2.Size = New System.Drawing.Size(320, 25)
        Me.Panel2.TabIndex = 4
        '
        '_typeName
        '
        Me._typeName.AutoSize = True
        Me._typeName.Dock = System.Windows.Forms.DockStyle.Left
        Me._typeName.Location = New System.Drawing.Point(52, 5)
        Me._typeName.Name = "_typeName"
        Me._typeName.Size = New System.Drawing.Size(35, 15)
        Me._typeName.TabIndex = 2
        Me._typeName.Tag = "D0005F0053"
        Me._typeName.Text = "Type"
        Me._typeName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label5.Location = New System.Drawing.Point(_gridRowHeight, 5)
        Me.Label5.Margin = New System.Windows.Forms.Padding(0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(12, 15)
        Me.Label5.TabIndex = 1
        Me.Label5.Tag = ""
        Me.Label5.Text = ":"
        '
        '_typeLabel
        '
        Me._typeLabel.AutoSize = True
        Me._typeLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._typeLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._typeLabel.Location = New System.Drawing.Point(5, 5)
        Me._typeLabel.Name = "_typeLabel"
        Me._typeLabel.Size = New System.Drawing.Size(35, 15)
        Me._typeLabel.TabIndex = 0
        Me._typeLabel.Tag = "D0005F0053"
        Me._typeLabel.Text = "Type"
        Me._typeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me._acPowerName)
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Controls.Add(Me._acPowerLabel)
        Me.Panel4.Location = New System.Drawing.Point(337, 19)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel4.Size = New System.Drawing.Size(202, 25)
        Me.Panel4.TabIndex = 1
        '
        '_acPowerName
        '
        Me._acPowerName.AutoSize = True
        Me._acPowerName.Dock = System.Windows.Forms.DockStyle.Left
        Me._acPowerName.Location = New System.Drawing.Point(_iconImageWidth, 5)
        Me._acPowerName.Name = "_acPowerName"
        Me._acPowerName.Size = New System.Drawing.Size(112, 15)
        Me._acPowerName.TabIndex = 2
        Me._acPowerName.Text = "123456789012345"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Location = New System.Drawing.Point(68, 5)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(12, 15)
        Me.Label2.TabIndex = 1
        Me.Label2.Tag = ""
        Me.Label2.Text = ":"
        '
        '_acPowerLabel
        '
        Me._acPowerLabel.AutoSize = True
        Me._acPowerLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._acPowerLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._acPowerLabel.Location = New System.Drawing.Point(5, 5)
        Me._acPowerLabel.Name = "_acPowerLabel"
        Me._acPowerLabel.Size = New System.Drawing.Size(63, 15)
        Me._acPowerLabel.TabIndex = 0
        Me._acPowerLabel.Tag = "D0081F0033"
        Me._acPowerLabel.Text = "AC Power"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me._conbinationName)
        Me.Panel5.Controls.Add(Me.Label3)
        Me.Panel5.Controls.Add(Me._combinationLabel)
        Me.Panel5.Location = New System.Drawing.Point(544, 19)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel5.Size = New System.Drawing.Size(188, 25)
        Me.Panel5.TabIndex = 2
        '
        '_conbinationName
        '
        Me._conbinationName.AutoSize = True
        Me._conbinationName.Dock = System.Windows.Forms.DockStyle.Left
        Me._conbinationName.Location = New System.Drawing.Point(97, 5)
        Me._conbinationName.Name = "_conbinationName"
        Me._conbinationName.Size = New System.Drawing.Size(77, 15)
        Me._conbinationName.TabIndex = 2
        Me._conbinationName.Text = "1234567890"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.Location = New System.Drawing.Point(85, 5)
        Me.Label3.Margin = New System.Windows.Forms.Padding(0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(12, 15)
        Me.Label3.TabIndex = 1
        Me.Label3.Tag = ""
        Me.Label3.Text = ":"
        '
        '_combinationLabel
        '
        Me._combinationLabel.AutoSize = True
        Me._combinationLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._combinationLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._combinationLabel.Location = New System.Drawing.Point(5, 5)
        Me._combinationLabel.Name = "_combinationLabel"
        Me._combinationLabel.Size = New System.Drawing.Size(_iconImageWidth, 15)
        Me._combinationLabel.TabIndex = 0
        Me._combinationLabel.Tag = "D0033F0010"
        Me._combinationLabel.Text = "Combination"
        Me._combinationLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_buttonPanel
        '
        Me._buttonPanel.Controls.Add(Me.Panel7)
        Me._buttonPanel.Controls.Add(Me._pipeLengthPanel)
        Me._buttonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._buttonPanel.Location = New System.Drawing.Point(0, 488)
        Me._buttonPanel.Margin = New System.Windows.Forms.Padding(0)
        Me._buttonPanel.Name = "_buttonPanel"
        Me._buttonPanel.Padding = New System.Windows.Forms.Padding(3)
        Me._buttonPanel.Size = New System.Drawing.Size(1054, 156)
        Me._buttonPanel.TabIndex = 2
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me._selectInfoPanel)
        Me.Panel7.Controls.Add(Me.Panel8)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(353, 3)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(698, 150)
        Me.Panel7.TabIndex = 4
        '
        '_selectInfoPanel
        '
        Me._selectInfoPanel.Controls.Add(Me._selectInfoGroupBox)
        Me._selectInfoPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._selectInfoPanel.Location = New System.Drawing.Point(0, 0)
        Me._selectInfoPanel.Name = "_selectInfoPanel"
        Me._selectInfoPanel.Padding = New System.Windows.Forms.Padding(10, 5, 20, 5)
        Me._selectInfoPanel.Size = New System.Drawing.Size(698, 117)
        Me._selectInfoPanel.TabIndex = 1
        '
        '_selectInfoGroupBox
        '
        Me._selectInfoGroupBox.Controls.Add(Me._selectInfoTxt)
        Me._selectInfoGroupBox.Controls.Add(Me._setNumberPanel)
        Me._selectInfoGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._selectInfoGroupBox.Location = New System.Drawing.Point(10, 5)
        Me._selectInfoGroupBox.Name = "_selectInfoGroupBox"
        Me._selectInfoGroupBox.Padding = New System.Windows.Forms.Padding(10, 3, 10, 3)
        Me._selectInfoGroupBox.Size = New System.Drawing.Size(668, 107)
        Me._selectInfoGroupBox.TabIndex = 0
        Me._selectInfoGroupBox.TabStop = False
        Me._selectInfoGroupBox.Tag = "D0050F0032"
        Me._selectInfoGroupBox.Text = "選択中の機種"
        '
        '_selectInfoTxt
        '
        Me._selectInfoTxt.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer))
        Me._selectInfoTxt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._selectInfoTxt.Dock = System.Windows.Forms.DockStyle.Fill
        Me._selectInfoTxt.Location = New System.Drawing.Point(90, 19)
        Me._selectInfoTxt.Margin = New System.Windows.Forms.Padding(20, 5, 10, 5)
        Me._selectInfoTxt.Multiline = True
        Me._selectInfoTxt.Name = "_selectInfoTxt"
        Me._selectInfoTxt.ReadOnly = True
        Me._selectInfoTxt.Size = New System.Drawing.Size(568, 85)
        Me._selectInfoTxt.TabIndex = 1
        Me._selectInfoTxt.TabStop = False
        '
        '_setNumberPanel
        '
        Me._setNumberPanel.Controls.Add(Me._setNumberImage)
        Me._setNumberPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._setNumberPanel.Location = New System.Drawing.Point(10, 19)
        Me._setNumberPanel.Name = "_setNumberPanel"
        Me._setNumberPanel.Padding = New System.Windows.Forms.Padding(5)
        Me._setNumberPanel.Size = New System.Drawing.Size(_iconImageWidth, 85)
        Me._setNumberPanel.TabIndex = 0
        '
        '_setNumberImage
        '
        Me._setNumberImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me._setNumberImage.Location = New System.Drawing.Point(5, 5)
        Me._setNumberImage.Name = "_setNumberImage"
        Me._setNumberImage.Size = New System.Drawing.Size(70, 75)
        Me._setNumberImage.TabIndex = 23
        Me._setNumberImage.TabStop = False
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me._OKBackbuttonPanel)
        Me.Panel8.Controls.Add(Me._CancelButtonPanel)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel8.Location = New System.Drawing.Point(0, 117)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(698, 33)
        Me.Panel8.TabIndex = 4
        '
        '_OKBackbuttonPanel
        '
        Me._OKBackbuttonPanel.Controls.Add(Me._okButton)
        Me._OKBackbuttonPanel.Controls.Add(Me._backButton)
        Me._OKBackbuttonPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._OKBackbuttonPanel.Location = New System.Drawing.Point(419, 0)
        Me._OKBackbuttonPanel.Name = "_OKBackbuttonPanel"
        Me._OKBackbuttonPanel.Size = New System.Drawing.Size(184, 33)
        Me._OKBackbuttonPanel.TabIndex = 2
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._okButton.Location = New System.Drawing.Point(106, 5)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 1
        Me._okButton.Tag = "D0005F0143"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_backButton
        '
        Me._backButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._backButton.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me._backButton.Location = New System.Drawing.Point(3, 5)
        Me._backButton.Margin = New System.Windows.Forms.Padding(0, 8, 3, 0)
        Me._backButton.Name = "_backButton"
        Me._backButton.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me._backButton.Size = New System.Drawing.Size(75, 23)
        Me._backButton.TabIndex = 0
        Me._backButton.TabStop = False
        Me._backButton.Tag = "D0029F0012"
        Me._backButton.Text = "戻る"
        Me._backButton.UseVisualStyleBackColor = True
        '
        '_CancelButtonPanel
        '
        Me._CancelButtonPanel.Controls.Add(Me._cancelButton)
        Me._CancelButtonPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me._CancelButtonPanel.Location = New System.Drawing.Point(603, 0)
        Me._CancelButtonPanel.Name = "_CancelButtonPanel"
        Me._CancelButtonPanel.Size = New System.Drawing.Size(95, 33)
        Me._CancelButtonPanel.TabIndex = 3
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(3, 5)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 0
        Me._cancelButton.Tag = "D0001F0020"
        Me._cancelButton.Text = "閉じる"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_pipeLengthPanel
        '
        Me._pipeLengthPanel.Controls.Add(Me._pipeLengthGroupBox)
        Me._pipeLengthPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._pipeLengthPanel.Location = New System.Drawing.Point(3, 3)
        Me._pipeLengthPanel.Name = "_pipeLengthPanel"
        Me._pipeLengthPanel.Padding = New System.Windows.Forms.Padding(20, 5, 10, 5)
        Me._pipeLengthPanel.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me._pipeLengthPanel.Size = New System.Drawing.Size(350, 150)
        Me._pipeLengthPanel.TabIndex = 0
        '
        '_pipeLengthGroupBox
        '
        Me._pipeLengthGroupBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer))
        Me._pipeLengthGroupBox.Controls.Add(Me._pipeLengthLayoutPanel)
        Me._pipeLengthGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me._pipeLengthGroupBox.Location = New System.Drawing.Point(20, 5)
        Me._pipeLengthGroupBox.Name = "_pipeLengthGroupBox"
        Me._pipeLengthGroupBox.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me._pipeLengthGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._pipeLengthGroupBox.Size = New System.Drawing.Size(320, 83)
        Me._pipeLengthGroupBox.TabIndex = 0
        Me._pipeLengthGroupBox.TabStop = False
        Me._pipeLengthGroupBox.Tag = "D0029F0004"
        Me._pipeLengthGroupBox.Text = "配管長情報（ｍ）"
        '
        '_pipeLengthLayoutPanel
        '
        Me._pipeLengthLayoutPanel.ColumnCount = 4
        Me._pipeLengthLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me._pipeLengthLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me._pipeLengthLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me._pipeLengthLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me._pipeLengthLayoutPanel.Controls.Add(Me._indoorPipeText, 3, 1)
        Me._pipeLengthLayoutPanel.Controls.Add(Me._brabchPipeText, 2, 1)
        Me._pipeLengthLayoutPanel.Controls.Add(Me._mainPipeText, 1, 1)
        Me._pipeLengthLayoutPanel.Controls.Add(Me._indoorPipeLabel, 3, 0)
        Me._pipeLengthLayoutPanel.Controls.Add(Me._brabchPipeLabel, 2, 0)
        Me._pipeLengthLayoutPanel.Controls.Add(Me._mainPipeLabel, 1, 0)
        Me._pipeLengthLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pipeLengthLayoutPanel.Location = New System.Drawing.Point(3, 16)
        Me._pipeLengthLayoutPanel.Name = "_pipeLengthLayoutPanel"
        Me._pipeLengthLayoutPanel.Padding = New System.Windows.Forms.Padding(1)
        Me._pipeLengthLayoutPanel.RowCount = 2
        Me._pipeLengthLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me._pipeLengthLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me._pipeLengthLayoutPanel.Size = New System.Drawing.Size(314, 64)
        Me._pipeLengthLayoutPanel.TabIndex = 0
        '
        '_indoorPipeText
        '
        Me._indoorPipeText.Dock = System.Windows.Forms.DockStyle.Fill
        Me._indoorPipeText.Location = New System.Drawing.Point(221, 36)
        Me._indoorPipeText.Name = "_indoorPipeText"
        Me._indoorPipeText.Size = New System.Drawing.Size(89, 23)
        Me._indoorPipeText.TabIndex = 2
        Me._indoorPipeText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_brabchPipeText
        '
        Me._brabchPipeText.Dock = System.Windows.Forms.DockStyle.Fill
        Me._brabchPipeText.Location = New System.Drawing.Point(128, 36)
        Me._brabchPipeText.Name = "_brabchPipeText"
        Me._brabchPipeText.Size = New System.Drawing.Size(87, 23)
        Me._brabchPipeText.TabIndex = 1
        Me._brabchPipeText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_mainPipeText
        '
        Me._mainPipeText.Dock = System.Windows.Forms.DockStyle.Fill
        Me._mainPipeText.Location = New System.Drawing.Point(35, 36)
        Me._mainPipeText.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me._mainPipeText.Name = "_mainPipeText"
        Me._mainPipeText.Size = New System.Drawing.Size(87, 23)
        Me._mainPipeText.TabIndex = 0
        Me._mainPipeText.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_indoorPipeLabel
        '
        Me._indoorPipeLabel.AutoEllipsis = True
        Me._indoorPipeLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._indoorPipeLabel.Location = New System.Drawing.Point(221, 1)
        Me._indoorPipeLabel.Name = "_indoorPipeLabel"
        Me._indoorPipeLabel.Size = New System.Drawing.Size(89, 32)
        Me._indoorPipeLabel.TabIndex = 7
        Me._indoorPipeLabel.Tag = "D0029F0010"
        Me._indoorPipeLabel.Text = "Indoor Unit Connecting pipng"
        Me._indoorPipeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_brabchPipeLabel
        '
        Me._brabchPipeLabel.AutoEllipsis = True
        Me._brabchPipeLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._brabchPipeLabel.Location = New System.Drawing.Point(128, 1)
        Me._brabchPipeLabel.Name = "_brabchPipeLabel"
        Me._brabchPipeLabel.Size = New System.Drawing.Size(87, 32)
        Me._brabchPipeLabel.TabIndex = 5
        Me._brabchPipeLabel.Tag = "D0029F0009"
        Me._brabchPipeLabel.Text = "Branching piping"
        Me._brabchPipeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_mainPipeLabel
        '
        Me._mainPipeLabel.AutoEllipsis = True
        Me._mainPipeLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._mainPipeLabel.Location = New System.Drawing.Point(35, 1)
        Me._mainPipeLabel.Name = "_mainPipeLabel"
        Me._mainPipeLabel.Size = New System.Drawing.Size(87, 32)
        Me._mainPipeLabel.TabIndex = 2
        Me._mainPipeLabel.Tag = "D0029F0008"
        Me._mainPipeLabel.Text = "Main pipe"
        Me._mainPipeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LC_QuotationDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1054, 644)
        Me.ControlBox = False
        Me.Controls.Add(Me._groundPanel)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LC_QuotationDialog"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Tag = "D0050F0031"
        Me.Text = "LC_QuotationDialog"
        Me._groundPanel.ResumeLayout(False)
        Me._mainPanel.ResumeLayout(False)
        Me._mainGridLayoutPanel.ResumeLayout(False)
        CType(Me._mainGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._HederPanel.ResumeLayout(False)
        Me._SeriesPanel.ResumeLayout(False)
        Me._SeriesPanel.PerformLayout()
        Me._outdoorSettingGroupBox.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me._buttonPanel.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me._selectInfoPanel.ResumeLayout(False)
        Me._selectInfoGroupBox.ResumeLayout(False)
        Me._selectInfoGroupBox.PerformLayout()
        Me._setNumberPanel.ResumeLayout(False)
        CType(Me._setNumberImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel8.ResumeLayout(False)
        Me._OKBackbuttonPanel.ResumeLayout(False)
        Me._CancelButtonPanel.ResumeLayout(False)
        Me._pipeLengthPanel.ResumeLayout(False)
        Me._pipeLengthGroupBox.ResumeLayout(False)
        Me._pipeLengthLayoutPanel.ResumeLayout(False)
        CType(Me._indoorPipeText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._brabchPipeText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._mainPipeText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
