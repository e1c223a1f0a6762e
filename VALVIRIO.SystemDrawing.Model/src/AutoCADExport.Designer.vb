<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoCADExport
    Inherits DialogBaseBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoCADExport))
        Me._floorRadioButton = New System.Windows.Forms.RadioButton()
        Me._systemRadioButton = New System.Windows.Forms.RadioButton()
        Me._entireProjectRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me._step3Label = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me._step1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me._filenamesFlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._saveFolderTextBox = New System.Windows.Forms.TextBox()
        Me._filenameTextBox = New System.Windows.Forms.TextBox()
        Me._overallTextBox = New System.Windows.Forms.TextBox()
        Me._floorSystemTextBox = New System.Windows.Forms.TextBox()
        Me._exportButton = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me._browseButton = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me._closeButton = New System.Windows.Forms.Button()
        Me.debugButton = New System.Windows.Forms.Button()
        Me._messageLabel = New System.Windows.Forms.Label()
        Me._cadExportFileTypeLabel = New System.Windows.Forms.Label()
        Me._cadExportFileTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me._pipingCheckBox = New System.Windows.Forms.CheckBox()
        Me._wiringCheckBox = New System.Windows.Forms.CheckBox()
        Me._pipingAndWiringCheckBox = New System.Windows.Forms.CheckBox()
        Me._schematicCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.debugButton2 = New System.Windows.Forms.Button()
        Me._taSelectLabel = New System.Windows.Forms.Label()
        Me._taSelectCombo = New System.Windows.Forms.ComboBox()
        Me._optionLabel = New System.Windows.Forms.Label()
        Me._hideLegendCheckBox = New System.Windows.Forms.CheckBox()
        Me._hideModelListCheckBox = New System.Windows.Forms.CheckBox()
        Me._showDxDretailCheck = New System.Windows.Forms.CheckBox()
        Me._showMcaMocpCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me._schematicPowerWireCheckBox = New System.Windows.Forms.CheckBox()
        Me._schematicControlWireCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me._step1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me._filenamesFlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_floorRadioButton
        '
        Me._floorRadioButton.AutoSize = True
        Me._floorRadioButton.Location = New System.Drawing.Point(25, 27)
        Me._floorRadioButton.Name = "_floorRadioButton"
        Me._floorRadioButton.Size = New System.Drawing.Size(80, 19)
        Me._floorRadioButton.TabIndex = 0
        Me._floorRadioButton.TabStop = True
        Me._floorRadioButton.Tag = "D0044F0002"
        Me._floorRadioButton.Text = "This Floor"
        Me._floorRadioButton.UseVisualStyleBackColor = True
        Me._floorRadioButton.Visible = False
        '
        '_systemRadioButton
        '
        Me._systemRadioButton.AutoSize = True
        Me._systemRadioButton.Location = New System.Drawing.Point(25, 27)
        Me._systemRadioButton.Name = "_systemRadioButton"
        Me._systemRadioButton.Size = New System.Drawing.Size(148, 19)
        Me._systemRadioButton.TabIndex = 1
        Me._systemRadioButton.TabStop = True
        Me._systemRadioButton.Tag = "D0044F0003"
        Me._systemRadioButton.Text = "This System(All floors)"
        Me._systemRadioButton.UseVisualStyleBackColor = True
        '
        '_entireProjectRadioButton
        '
        Me._entireProjectRadioButton.AutoSize = True
        Me._entireProjectRadioButton.Location = New System.Drawing.Point(25, 49)
        Me._entireProjectRadioButton.Name = "_entireProjectRadioButton"
        Me._entireProjectRadioButton.Size = New System.Drawing.Size(98, 19)
        Me._entireProjectRadioButton.TabIndex = 2
        Me._entireProjectRadioButton.TabStop = True
        Me._entireProjectRadioButton.Tag = "D0044F0004"
        Me._entireProjectRadioButton.Text = "Entire Project"
        Me._entireProjectRadioButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(213, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Tag = "D0044F0001"
        Me.Label1.Text = "Step 1 - Select which system to export"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 288)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(229, 15)
        Me.Label2.TabIndex = 14
        Me.Label2.Tag = "D0044F0007"
        Me.Label2.Text = "Step 3 - Select export location/file names"
        '
        '_step3Label
        '
        Me._step3Label.AutoSize = True
        Me._step3Label.Location = New System.Drawing.Point(12, 517)
        Me._step3Label.Name = "_step3Label"
        Me._step3Label.Size = New System.Drawing.Size(172, 15)
        Me._step3Label.TabIndex = 23
        Me._step3Label.Tag = "D0044F0017"
        Me._step3Label.Text = "Step 4 - Generate DXF exports"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me._step1FlexGrid)
        Me.GroupBox1.Location = New System.Drawing.Point(228, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(482, 165)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        '_step1FlexGrid
        '
        Me._step1FlexGrid.AllowEditing = False
        Me._step1FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._step1FlexGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._step1FlexGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me._step1FlexGrid.ColumnInfo = resources.GetString("_step1FlexGrid.ColumnInfo")
        Me._step1FlexGrid.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._step1FlexGrid.Location = New System.Drawing.Point(9, 15)
        Me._step1FlexGrid.Margin = New System.Windows.Forms.Padding(6, 0, 6, 6)
        Me._step1FlexGrid.Name = "_step1FlexGrid"
        Me._step1FlexGrid.Rows.Count = 1
        Me._step1FlexGrid.Rows.DefaultSize = 18
        Me._step1FlexGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me._step1FlexGrid.Size = New System.Drawing.Size(464, 141)
        Me._step1FlexGrid.StyleInfo = resources.GetString("_step1FlexGrid.StyleInfo")
        Me._step1FlexGrid.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me._filenamesFlexGrid)
        Me.GroupBox2.Location = New System.Drawing.Point(25, 383)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(685, 128)
        Me.GroupBox2.TabIndex = 22
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = "D0044F0011"
        Me.GroupBox2.Text = "Filenames"
        '
        '_filenamesFlexGrid
        '
        Me._filenamesFlexGrid.AllowEditing = False
        Me._filenamesFlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._filenamesFlexGrid.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._filenamesFlexGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me._filenamesFlexGrid.ColumnInfo = resources.GetString("_filenamesFlexGrid.ColumnInfo")
        Me._filenamesFlexGrid.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._filenamesFlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._filenamesFlexGrid.Location = New System.Drawing.Point(9, 15)
        Me._filenamesFlexGrid.Margin = New System.Windows.Forms.Padding(6, 0, 6, 6)
        Me._filenamesFlexGrid.Name = "_filenamesFlexGrid"
        Me._filenamesFlexGrid.Rows.Count = 1
        Me._filenamesFlexGrid.Rows.DefaultSize = 18
        Me._filenamesFlexGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me._filenamesFlexGrid.Size = New System.Drawing.Size(667, 104)
        Me._filenamesFlexGrid.StyleInfo = resources.GetString("_filenamesFlexGrid.StyleInfo")
        Me._filenamesFlexGrid.TabIndex = 0
        '
        '_saveFolderTextBox
        '
        Me._saveFolderTextBox.Location = New System.Drawing.Point(169, 306)
        Me._saveFolderTextBox.Name = "_saveFolderTextBox"
        Me._saveFolderTextBox.Size = New System.Drawing.Size(490, 21)
        Me._saveFolderTextBox.TabIndex = 16
        '
        '_filenameTextBox
        '
        Me._filenameTextBox.Location = New System.Drawing.Point(169, 331)
        Me._filenameTextBox.Name = "_filenameTextBox"
        Me._filenameTextBox.Size = New System.Drawing.Size(100, 21)
        Me._filenameTextBox.TabIndex = 19
        '
        '_overallTextBox
        '
        Me._overallTextBox.Location = New System.Drawing.Point(574, 511)
        Me._overallTextBox.Name = "_overallTextBox"
        Me._overallTextBox.Size = New System.Drawing.Size(334, 21)
        Me._overallTextBox.TabIndex = 14
        Me._overallTextBox.Visible = False
        '
        '_floorSystemTextBox
        '
        Me._floorSystemTextBox.Location = New System.Drawing.Point(574, 533)
        Me._floorSystemTextBox.Name = "_floorSystemTextBox"
        Me._floorSystemTextBox.Size = New System.Drawing.Size(334, 21)
        Me._floorSystemTextBox.TabIndex = 15
        Me._floorSystemTextBox.Visible = False
        '
        '_exportButton
        '
        Me._exportButton.Location = New System.Drawing.Point(25, 536)
        Me._exportButton.Name = "_exportButton"
        Me._exportButton.Size = New System.Drawing.Size(226, 25)
        Me._exportButton.TabIndex = 24
        Me._exportButton.Tag = "D0044F0020"
        Me._exportButton.Text = "Ganerate AutoCAD DXF Export"
        Me._exportButton.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(32, 309)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(81, 15)
        Me.Label4.TabIndex = 15
        Me.Label4.Tag = "D0044F0008"
        Me.Label4.Text = "Save to folder"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(32, 334)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(92, 15)
        Me.Label5.TabIndex = 18
        Me.Label5.Tag = "D0044F0010"
        Me.Label5.Text = "Filename Prefix"
        '
        '_browseButton
        '
        Me._browseButton.Location = New System.Drawing.Point(669, 304)
        Me._browseButton.Name = "_browseButton"
        Me._browseButton.Size = New System.Drawing.Size(32, 23)
        Me._browseButton.TabIndex = 17
        Me._browseButton.Tag = "D0044F0009"
        Me._browseButton.Text = "..."
        Me._browseButton.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(467, 514)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(99, 15)
        Me.Label6.TabIndex = 16
        Me.Label6.Tag = "D0044F0018"
        Me.Label6.Text = "Overall Progress"
        Me.Label6.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(467, 536)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(106, 15)
        Me.Label7.TabIndex = 17
        Me.Label7.Tag = "D0044F0019"
        Me.Label7.Text = "This Floor/System"
        Me.Label7.Visible = False
        '
        '_closeButton
        '
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._closeButton.Location = New System.Drawing.Point(626, 558)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(75, 23)
        Me._closeButton.TabIndex = 26
        Me._closeButton.Tag = "D0031F0009"
        Me._closeButton.Text = "Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        'debugButton
        '
        Me.debugButton.Location = New System.Drawing.Point(257, 536)
        Me.debugButton.Name = "debugButton"
        Me.debugButton.Size = New System.Drawing.Size(75, 23)
        Me.debugButton.TabIndex = 25
        Me.debugButton.Text = "schematic"
        Me.debugButton.UseVisualStyleBackColor = True
        Me.debugButton.Visible = False
        '
        '_messageLabel
        '
        Me._messageLabel.AutoSize = True
        Me._messageLabel.Location = New System.Drawing.Point(12, 564)
        Me._messageLabel.Name = "_messageLabel"
        Me._messageLabel.Size = New System.Drawing.Size(103, 15)
        Me._messageLabel.TabIndex = 19
        Me._messageLabel.Tag = "D0002F0007"
        Me._messageLabel.Text = """系統1"" を出力中..."
        Me._messageLabel.Visible = False
        '
        '_cadExportFileTypeLabel
        '
        Me._cadExportFileTypeLabel.AutoSize = True
        Me._cadExportFileTypeLabel.Location = New System.Drawing.Point(32, 359)
        Me._cadExportFileTypeLabel.Margin = New System.Windows.Forms.Padding(3, 9, 3, 0)
        Me._cadExportFileTypeLabel.Name = "_cadExportFileTypeLabel"
        Me._cadExportFileTypeLabel.Size = New System.Drawing.Size(108, 15)
        Me._cadExportFileTypeLabel.TabIndex = 20
        Me._cadExportFileTypeLabel.Tag = "D0002F0004"
        Me._cadExportFileTypeLabel.Text = "Type of export data"
        '
        '_cadExportFileTypeComboBox
        '
        Me._cadExportFileTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cadExportFileTypeComboBox.DropDownWidth = 118
        Me._cadExportFileTypeComboBox.FormattingEnabled = True
        Me._cadExportFileTypeComboBox.Location = New System.Drawing.Point(169, 356)
        Me._cadExportFileTypeComboBox.MaxDropDownItems = 16
        Me._cadExportFileTypeComboBox.Name = "_cadExportFileTypeComboBox"
        Me._cadExportFileTypeComboBox.Size = New System.Drawing.Size(160, 23)
        Me._cadExportFileTypeComboBox.TabIndex = 21
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 183)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(232, 15)
        Me.Label3.TabIndex = 4
        Me.Label3.Tag = "D0044F0028"
        Me.Label3.Text = "Step 2 - Select export schematic overview"
        '
        '_pipingCheckBox
        '
        Me._pipingCheckBox.AutoSize = True
        Me._pipingCheckBox.Location = New System.Drawing.Point(60, 219)
        Me._pipingCheckBox.Name = "_pipingCheckBox"
        Me._pipingCheckBox.Size = New System.Drawing.Size(61, 19)
        Me._pipingCheckBox.TabIndex = 6
        Me._pipingCheckBox.Tag = "D0044F0029"
        Me._pipingCheckBox.Text = "Piping"
        Me._pipingCheckBox.UseVisualStyleBackColor = True
        '
        '_wiringCheckBox
        '
        Me._wiringCheckBox.AutoSize = True
        Me._wiringCheckBox.Location = New System.Drawing.Point(60, 236)
        Me._wiringCheckBox.Name = "_wiringCheckBox"
        Me._wiringCheckBox.Size = New System.Drawing.Size(61, 19)
        Me._wiringCheckBox.TabIndex = 8
        Me._wiringCheckBox.Tag = "D0044F0030"
        Me._wiringCheckBox.Text = "Wiring"
        Me._wiringCheckBox.UseVisualStyleBackColor = True
        '
        '_pipingAndWiringCheckBox
        '
        Me._pipingAndWiringCheckBox.AutoSize = True
        Me._pipingAndWiringCheckBox.Location = New System.Drawing.Point(60, 253)
        Me._pipingAndWiringCheckBox.Name = "_pipingAndWiringCheckBox"
        Me._pipingAndWiringCheckBox.Size = New System.Drawing.Size(109, 19)
        Me._pipingAndWiringCheckBox.TabIndex = 10
        Me._pipingAndWiringCheckBox.Tag = "D0044F0031"
        Me._pipingAndWiringCheckBox.Text = "Piping + Wiring"
        Me._pipingAndWiringCheckBox.UseVisualStyleBackColor = True
        '
        '_schematicCheckBox
        '
        Me._schematicCheckBox.AutoSize = True
        Me._schematicCheckBox.Location = New System.Drawing.Point(235, 219)
        Me._schematicCheckBox.Name = "_schematicCheckBox"
        Me._schematicCheckBox.Size = New System.Drawing.Size(124, 19)
        Me._schematicCheckBox.TabIndex = 12
        Me._schematicCheckBox.Tag = "D0017F0011"
        Me._schematicCheckBox.Text = "Refrigerant piping"
        Me._schematicCheckBox.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(40, 201)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(55, 15)
        Me.Label12.TabIndex = 5
        Me.Label12.Tag = "D0002F0108"
        Me.Label12.Text = "Diagram"
        '
        'debugButton2
        '
        Me.debugButton2.Location = New System.Drawing.Point(257, 560)
        Me.debugButton2.Name = "debugButton2"
        Me.debugButton2.Size = New System.Drawing.Size(132, 23)
        Me.debugButton2.TabIndex = 27
        Me.debugButton2.Text = "pipingwiring"
        Me.debugButton2.UseVisualStyleBackColor = True
        Me.debugButton2.Visible = False
        '
        '_taSelectLabel
        '
        Me._taSelectLabel.AutoSize = True
        Me._taSelectLabel.Location = New System.Drawing.Point(386, 359)
        Me._taSelectLabel.Margin = New System.Windows.Forms.Padding(3, 9, 3, 0)
        Me._taSelectLabel.Name = "_taSelectLabel"
        Me._taSelectLabel.Size = New System.Drawing.Size(104, 15)
        Me._taSelectLabel.TabIndex = 28
        Me._taSelectLabel.Tag = "D0002F0004"
        Me._taSelectLabel.Text = "Target application"
        '
        '_taSelectCombo
        '
        Me._taSelectCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._taSelectCombo.DropDownWidth = 118
        Me._taSelectCombo.FormattingEnabled = True
        Me._taSelectCombo.Location = New System.Drawing.Point(500, 356)
        Me._taSelectCombo.MaxDropDownItems = 16
        Me._taSelectCombo.Name = "_taSelectCombo"
        Me._taSelectCombo.Size = New System.Drawing.Size(160, 23)
        Me._taSelectCombo.TabIndex = 29
        '
        '_optionLabel
        '
        Me._optionLabel.AutoSize = True
        Me._optionLabel.Location = New System.Drawing.Point(390, 201)
        Me._optionLabel.Name = "_optionLabel"
        Me._optionLabel.Size = New System.Drawing.Size(43, 15)
        Me._optionLabel.TabIndex = 30
        Me._optionLabel.Tag = "D0002F0076"
        Me._optionLabel.Text = "Option"
        '
        '_hideLegendCheckBox
        '
        Me._hideLegendCheckBox.AutoSize = True
        Me._hideLegendCheckBox.Location = New System.Drawing.Point(410, 219)
        Me._hideLegendCheckBox.Name = "_hideLegendCheckBox"
        Me._hideLegendCheckBox.Size = New System.Drawing.Size(97, 19)
        Me._hideLegendCheckBox.TabIndex = 31
        Me._hideLegendCheckBox.Tag = "D0002F0077"
        Me._hideLegendCheckBox.Text = "Hide Legend"
        Me._hideLegendCheckBox.UseVisualStyleBackColor = True
        '
        '_hideModelListCheckBox
        '
        Me._hideModelListCheckBox.AutoSize = True
        Me._hideModelListCheckBox.Location = New System.Drawing.Point(410, 236)
        Me._hideModelListCheckBox.Name = "_hideModelListCheckBox"
        Me._hideModelListCheckBox.Size = New System.Drawing.Size(107, 19)
        Me._hideModelListCheckBox.TabIndex = 32
        Me._hideModelListCheckBox.Tag = "D0002F0078"
        Me._hideModelListCheckBox.Text = "Hide Model list"
        Me._hideModelListCheckBox.UseVisualStyleBackColor = True
        '
        '_showDxDretailCheck
        '
        Me._showDxDretailCheck.AutoSize = True
        Me._showDxDretailCheck.Location = New System.Drawing.Point(410, 270)
        Me._showDxDretailCheck.Name = "_showDxDretailCheck"
        Me._showDxDretailCheck.Size = New System.Drawing.Size(130, 19)
        Me._showDxDretailCheck.TabIndex = 34
        Me._showDxDretailCheck.Tag = ""
        Me._showDxDretailCheck.Text = "Show DxKit Details"
        Me._showDxDretailCheck.UseVisualStyleBackColor = True
        '
        '_showMcaMocpCheckBox
        '
        Me._showMcaMocpCheckBox.AutoSize = True
        Me._showMcaMocpCheckBox.Location = New System.Drawing.Point(410, 253)
        Me._showMcaMocpCheckBox.Name = "_showMcaMocpCheckBox"
        Me._showMcaMocpCheckBox.Size = New System.Drawing.Size(123, 19)
        Me._showMcaMocpCheckBox.TabIndex = 33
        Me._showMcaMocpCheckBox.Tag = "D0053F0060"
        Me._showMcaMocpCheckBox.Text = "Show MCA/MOCP"
        Me._showMcaMocpCheckBox.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(215, 201)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 15)
        Me.Label8.TabIndex = 46
        Me.Label8.Tag = "D0002F0107"
        Me.Label8.Text = "Schematic"
        '
        '_schematicPowerWireCheckBox
        '
        Me._schematicPowerWireCheckBox.AutoSize = True
        Me._schematicPowerWireCheckBox.Location = New System.Drawing.Point(235, 253)
        Me._schematicPowerWireCheckBox.Name = "_schematicPowerWireCheckBox"
        Me._schematicPowerWireCheckBox.Size = New System.Drawing.Size(89, 19)
        Me._schematicPowerWireCheckBox.TabIndex = 45
        Me._schematicPowerWireCheckBox.Tag = "D0017F0013"
        Me._schematicPowerWireCheckBox.Text = "Power Wire"
        Me._schematicPowerWireCheckBox.UseVisualStyleBackColor = True
        '
        '_schematicControlWireCheckBox
        '
        Me._schematicControlWireCheckBox.AutoSize = True
        Me._schematicControlWireCheckBox.Location = New System.Drawing.Point(235, 236)
        Me._schematicControlWireCheckBox.Name = "_schematicControlWireCheckBox"
        Me._schematicControlWireCheckBox.Size = New System.Drawing.Size(94, 19)
        Me._schematicControlWireCheckBox.TabIndex = 44
        Me._schematicControlWireCheckBox.Tag = "D0017F0012"
        Me._schematicControlWireCheckBox.Text = "Control Wire"
        Me._schematicControlWireCheckBox.UseVisualStyleBackColor = True
        '
        'AutoCADExport
        '
        Me.AcceptButton = Me._exportButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._closeButton
        Me.ClientSize = New System.Drawing.Size(718, 588)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me._schematicPowerWireCheckBox)
        Me.Controls.Add(Me._schematicControlWireCheckBox)
        Me.Controls.Add(Me._showMcaMocpCheckBox)
        Me.Controls.Add(Me._showDxDretailCheck)
        Me.Controls.Add(Me._hideModelListCheckBox)
        Me.Controls.Add(Me._hideLegendCheckBox)
        Me.Controls.Add(Me._optionLabel)
        Me.Controls.Add(Me._taSelectCombo)
        Me.Controls.Add(Me._taSelectLabel)
        Me.Controls.Add(Me._overallTextBox)
        Me.Controls.Add(Me._floorSystemTextBox)
        Me.Controls.Add(Me._saveFolderTextBox)
        Me.Controls.Add(Me._filenameTextBox)
        Me.Controls.Add(Me._cadExportFileTypeComboBox)
        Me.Controls.Add(Me.debugButton2)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me._schematicCheckBox)
        Me.Controls.Add(Me._pipingAndWiringCheckBox)
        Me.Controls.Add(Me._wiringCheckBox)
        Me.Controls.Add(Me._pipingCheckBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me._cadExportFileTypeLabel)
        Me.Controls.Add(Me._messageLabel)
        Me.Controls.Add(Me.debugButton)
        Me.Controls.Add(Me._closeButton)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me._browseButton)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me._exportButton)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me._step3Label)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me._entireProjectRadioButton)
        Me.Controls.Add(Me._systemRadioButton)
        Me.Controls.Add(Me._floorRadioButton)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(725, 486)
        Me.Name = "AutoCADExport"
        Me.Text = "AutoCAD DXF Export"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me._step1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me._filenamesFlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _floorRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _systemRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _entireProjectRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents _step3Label As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents _step1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents _filenamesFlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _saveFolderTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _filenameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _overallTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _floorSystemTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _exportButton As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents _browseButton As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents debugButton As System.Windows.Forms.Button
    Private WithEvents _messageLabel As System.Windows.Forms.Label
    Friend WithEvents _cadExportFileTypeLabel As System.Windows.Forms.Label
    Private WithEvents _cadExportFileTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents _pipingCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _wiringCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _pipingAndWiringCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _schematicCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents debugButton2 As System.Windows.Forms.Button
    Friend WithEvents _taSelectLabel As System.Windows.Forms.Label
    Private WithEvents _taSelectCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _optionLabel As System.Windows.Forms.Label
    Friend WithEvents _hideLegendCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _hideModelListCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _showDxDretailCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _showMcaMocpCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As Label
    Friend WithEvents _schematicPowerWireCheckBox As CheckBox
    Friend WithEvents _schematicControlWireCheckBox As CheckBox
End Class
