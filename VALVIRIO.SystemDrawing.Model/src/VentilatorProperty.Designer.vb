<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VentilatorProperty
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VentilatorProperty))
        Me._ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me._okButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._topPanel = New System.Windows.Forms.Panel()
        Me._imagePanel = New System.Windows.Forms.Panel()
        Me._imagePictureBox = New System.Windows.Forms.PictureBox()
        Me._accGroupBox = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me._accGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._accButton = New System.Windows.Forms.Button()
        Me._elevationGroupBox = New System.Windows.Forms.GroupBox()
        Me._lengthLabel = New System.Windows.Forms.Label()
        Me._elevationNumeric = New System.Windows.Forms.NumericUpDown()
        Me._modelGroupBox = New System.Windows.Forms.GroupBox()
        Me._nameTextBox = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me._fanSpeedComboBox = New System.Windows.Forms.ComboBox()
        Me._typeComboBox = New System.Windows.Forms.ComboBox()
        Me._modelComboBox = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me._controlsGroupBox = New System.Windows.Forms.GroupBox()
        Me._follwerErrorPicture = New System.Windows.Forms.PictureBox()
        Me._headerErrorPicture = New System.Windows.Forms.PictureBox()
        Me._rmFollwerC1Combo = New C1.Win.C1List.C1Combo()
        Me._rmHeaderC1Combo = New C1.Win.C1List.C1Combo()
        Me._groupComboBox = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me._followerRadio = New System.Windows.Forms.RadioButton()
        Me._headerRadio = New System.Windows.Forms.RadioButton()
        Me._individualRadio = New System.Windows.Forms.RadioButton()
        Me._scheduleComboBox = New System.Windows.Forms.ComboBox()
        Me._groupInfoButton = New System.Windows.Forms.Button()
        Me._scheduleCheckBox = New System.Windows.Forms.CheckBox()
        Me._groupLabel = New System.Windows.Forms.Label()
        Me._roomGroupBox = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._roomComboBox = New System.Windows.Forms.ComboBox()
        Me._roomsButton = New System.Windows.Forms.Button()
        Me._bottomPanel = New System.Windows.Forms.Panel()
        Me._topPanel.SuspendLayout()
        Me._imagePanel.SuspendLayout()
        CType(Me._imagePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._accGroupBox.SuspendLayout()
        CType(Me._accGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._elevationGroupBox.SuspendLayout()
        CType(Me._elevationNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._modelGroupBox.SuspendLayout()
        Me._controlsGroupBox.SuspendLayout()
        CType(Me._follwerErrorPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._headerErrorPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._rmFollwerC1Combo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._rmHeaderC1Combo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._roomGroupBox.SuspendLayout()
        Me._bottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_ToolTip
        '
        Me._ToolTip.AutomaticDelay = 0
        Me._ToolTip.AutoPopDelay = 3000
        Me._ToolTip.InitialDelay = 100
        Me._ToolTip.ReshowDelay = 20
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(536, 10)
        Me._okButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(80, 22)
        Me._okButton.TabIndex = 0
        Me._okButton.Tag = "D0010F0007"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(622, 10)
        Me._cancelButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 22)
        Me._cancelButton.TabIndex = 1
        Me._cancelButton.Tag = "D0011F0000"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_topPanel
        '
        Me._topPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer))
        Me._topPanel.Controls.Add(Me._imagePanel)
        Me._topPanel.Controls.Add(Me._accGroupBox)
        Me._topPanel.Controls.Add(Me._elevationGroupBox)
        Me._topPanel.Controls.Add(Me._modelGroupBox)
        Me._topPanel.Controls.Add(Me._controlsGroupBox)
        Me._topPanel.Controls.Add(Me._roomGroupBox)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._topPanel.Location = New System.Drawing.Point(0, 0)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Size = New System.Drawing.Size(714, 500)
        Me._topPanel.TabIndex = 1
        '
        '_imagePanel
        '
        Me._imagePanel.Controls.Add(Me._imagePictureBox)
        Me._imagePanel.Location = New System.Drawing.Point(392, 247)
        Me._imagePanel.Name = "_imagePanel"
        Me._imagePanel.Size = New System.Drawing.Size(300, 240)
        Me._imagePanel.TabIndex = 8
        '
        '_imagePictureBox
        '
        Me._imagePictureBox.BackColor = System.Drawing.Color.White
        Me._imagePictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._imagePictureBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._imagePictureBox.Location = New System.Drawing.Point(0, 0)
        Me._imagePictureBox.Name = "_imagePictureBox"
        Me._imagePictureBox.Size = New System.Drawing.Size(300, 240)
        Me._imagePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me._imagePictureBox.TabIndex = 7
        Me._imagePictureBox.TabStop = False
        '
        '_accGroupBox
        '
        Me._accGroupBox.Controls.Add(Me.Label7)
        Me._accGroupBox.Controls.Add(Me._accGrid)
        Me._accGroupBox.Controls.Add(Me._accButton)
        Me._accGroupBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._accGroupBox.Location = New System.Drawing.Point(392, 9)
        Me._accGroupBox.Name = "_accGroupBox"
        Me._accGroupBox.Size = New System.Drawing.Size(300, 228)
        Me._accGroupBox.TabIndex = 4
        Me._accGroupBox.TabStop = False
        Me._accGroupBox.Tag = "D0020F0059"
        Me._accGroupBox.Text = "Options"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(14, 41)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(128, 14)
        Me.Label7.TabIndex = 20
        Me.Label7.Tag = "D0082F0001"
        Me.Label7.Text = "Selected Accessories"
        '
        '_accGrid
        '
        Me._accGrid.AllowEditing = False
        Me._accGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me._accGrid.ColumnInfo = resources.GetString("_accGrid.ColumnInfo")
        Me._accGrid.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._accGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._accGrid.Location = New System.Drawing.Point(15, 58)
        Me._accGrid.Name = "_accGrid"
        Me._accGrid.Rows.Count = 10
        Me._accGrid.Rows.DefaultSize = 19
        Me._accGrid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me._accGrid.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.AlwaysVisible
        Me._accGrid.Size = New System.Drawing.Size(285, 166)
        Me._accGrid.TabIndex = 1
        '
        '_accButton
        '
        Me._accButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._accButton.Location = New System.Drawing.Point(8, 15)
        Me._accButton.Name = "_accButton"
        Me._accButton.Size = New System.Drawing.Size(285, 22)
        Me._accButton.TabIndex = 0
        Me._accButton.Tag = "D0019F0085"
        Me._accButton.Text = "Accessories..."
        Me._accButton.UseVisualStyleBackColor = True
        '
        '_elevationGroupBox
        '
        Me._elevationGroupBox.Controls.Add(Me._lengthLabel)
        Me._elevationGroupBox.Controls.Add(Me._elevationNumeric)
        Me._elevationGroupBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._elevationGroupBox.Location = New System.Drawing.Point(20, 433)
        Me._elevationGroupBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._elevationGroupBox.Name = "_elevationGroupBox"
        Me._elevationGroupBox.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._elevationGroupBox.Size = New System.Drawing.Size(350, 54)
        Me._elevationGroupBox.TabIndex = 3
        Me._elevationGroupBox.TabStop = False
        Me._elevationGroupBox.Tag = "D0019F0083"
        Me._elevationGroupBox.Text = "Elevation (relative to Outdoor Unit)"
        '
        '_lengthLabel
        '
        Me._lengthLabel.AutoSize = True
        Me._lengthLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lengthLabel.Location = New System.Drawing.Point(138, 24)
        Me._lengthLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me._lengthLabel.Name = "_lengthLabel"
        Me._lengthLabel.Size = New System.Drawing.Size(18, 15)
        Me._lengthLabel.TabIndex = 37
        Me._lengthLabel.Text = "m"
        '
        '_elevationNumeric
        '
        Me._elevationNumeric.BackColor = System.Drawing.Color.White
        Me._elevationNumeric.DecimalPlaces = 2
        Me._elevationNumeric.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._elevationNumeric.Location = New System.Drawing.Point(15, 22)
        Me._elevationNumeric.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._elevationNumeric.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me._elevationNumeric.Name = "_elevationNumeric"
        Me._elevationNumeric.Size = New System.Drawing.Size(120, 21)
        Me._elevationNumeric.TabIndex = 0
        Me._elevationNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_modelGroupBox
        '
        Me._modelGroupBox.Controls.Add(Me._nameTextBox)
        Me._modelGroupBox.Controls.Add(Me.Label4)
        Me._modelGroupBox.Controls.Add(Me.Label3)
        Me._modelGroupBox.Controls.Add(Me.Label2)
        Me._modelGroupBox.Controls.Add(Me._fanSpeedComboBox)
        Me._modelGroupBox.Controls.Add(Me._typeComboBox)
        Me._modelGroupBox.Controls.Add(Me._modelComboBox)
        Me._modelGroupBox.Controls.Add(Me.Label5)
        Me._modelGroupBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._modelGroupBox.Location = New System.Drawing.Point(20, 75)
        Me._modelGroupBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._modelGroupBox.Name = "_modelGroupBox"
        Me._modelGroupBox.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._modelGroupBox.Size = New System.Drawing.Size(350, 145)
        Me._modelGroupBox.TabIndex = 1
        Me._modelGroupBox.TabStop = False
        Me._modelGroupBox.Tag = "D0082F0000"
        Me._modelGroupBox.Text = "Unit"
        '
        '_nameTextBox
        '
        Me._nameTextBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._nameTextBox.Location = New System.Drawing.Point(9, 117)
        Me._nameTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._nameTextBox.Name = "_nameTextBox"
        Me._nameTextBox.Size = New System.Drawing.Size(199, 20)
        Me._nameTextBox.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(6, 101)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(37, 14)
        Me.Label4.TabIndex = 7
        Me.Label4.Tag = "D0020F0050"
        Me.Label4.Text = "Name:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(5, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 14)
        Me.Label3.TabIndex = 6
        Me.Label3.Tag = "D0020F0008"
        Me.Label3.Text = "Model:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(33, 14)
        Me.Label2.TabIndex = 5
        Me.Label2.Tag = "D0020F0007"
        Me.Label2.Text = "Type:"
        '
        '_fanSpeedComboBox
        '
        Me._fanSpeedComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me._fanSpeedComboBox.BackColor = System.Drawing.Color.White
        Me._fanSpeedComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fanSpeedComboBox.FormattingEnabled = True
        Me._fanSpeedComboBox.Items.AddRange(New Object() {"High", "Medium", "Low"})
        Me._fanSpeedComboBox.Location = New System.Drawing.Point(231, 117)
        Me._fanSpeedComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._fanSpeedComboBox.Name = "_fanSpeedComboBox"
        Me._fanSpeedComboBox.Size = New System.Drawing.Size(103, 22)
        Me._fanSpeedComboBox.TabIndex = 3
        '
        '_typeComboBox
        '
        Me._typeComboBox.BackColor = System.Drawing.SystemColors.ControlLight
        Me._typeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._typeComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._typeComboBox.FormattingEnabled = True
        Me._typeComboBox.Items.AddRange(New Object() {"4-Way Cassette", "Compact 4-Way Cassette", "2-Way Cassette", "1-Way Cassette", "Standard Concealed Duct", "High Static Pressure Concealed Duct", "Slim Concealed Duct", "Celling", "High Wall Standard (Series 3)", "High Wall Compact (Series 4)", "Concealed Floor Standing", "Floor Standing Cabinet", "Tall Floor Standing", "Bi-Flow Console", "Fresh Air", "Air-to-Air Standard", "Air-to-Air with DX-Coil", "Air-to-Air with DX-Coil & Humidifier", "DX Kit", "Hot Water Module"})
        Me._typeComboBox.Location = New System.Drawing.Point(9, 31)
        Me._typeComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._typeComboBox.Name = "_typeComboBox"
        Me._typeComboBox.Size = New System.Drawing.Size(325, 22)
        Me._typeComboBox.TabIndex = 0
        '
        '_modelComboBox
        '
        Me._modelComboBox.BackColor = System.Drawing.SystemColors.ControlLight
        Me._modelComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._modelComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._modelComboBox.FormattingEnabled = True
        Me._modelComboBox.Items.AddRange(New Object() {"MMU-AP0184HP1-E(5.6kW)"})
        Me._modelComboBox.Location = New System.Drawing.Point(8, 73)
        Me._modelComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._modelComboBox.Name = "_modelComboBox"
        Me._modelComboBox.Size = New System.Drawing.Size(326, 22)
        Me._modelComboBox.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(228, 102)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 14)
        Me.Label5.TabIndex = 8
        Me.Label5.Tag = "D0020F0020"
        Me.Label5.Text = "Fan Speed"
        '
        '_controlsGroupBox
        '
        Me._controlsGroupBox.Controls.Add(Me._follwerErrorPicture)
        Me._controlsGroupBox.Controls.Add(Me._headerErrorPicture)
        Me._controlsGroupBox.Controls.Add(Me._rmFollwerC1Combo)
        Me._controlsGroupBox.Controls.Add(Me._rmHeaderC1Combo)
        Me._controlsGroupBox.Controls.Add(Me._groupComboBox)
        Me._controlsGroupBox.Controls.Add(Me.Label9)
        Me._controlsGroupBox.Controls.Add(Me.Label8)
        Me._controlsGroupBox.Controls.Add(Me._followerRadio)
        Me._controlsGroupBox.Controls.Add(Me._headerRadio)
        Me._controlsGroupBox.Controls.Add(Me._individualRadio)
        Me._controlsGroupBox.Controls.Add(Me._scheduleComboBox)
        Me._controlsGroupBox.Controls.Add(Me._groupInfoButton)
        Me._controlsGroupBox.Controls.Add(Me._scheduleCheckBox)
        Me._controlsGroupBox.Controls.Add(Me._groupLabel)
        Me._controlsGroupBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._controlsGroupBox.Location = New System.Drawing.Point(20, 226)
        Me._controlsGroupBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._controlsGroupBox.Name = "_controlsGroupBox"
        Me._controlsGroupBox.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._controlsGroupBox.Size = New System.Drawing.Size(350, 200)
        Me._controlsGroupBox.TabIndex = 2
        Me._controlsGroupBox.TabStop = False
        Me._controlsGroupBox.Tag = "D0020F0051"
        Me._controlsGroupBox.Text = "Controls"
        '
        '_follwerErrorPicture
        '
        Me._follwerErrorPicture.Image = My.Resources.Resources.exclamation
        Me._follwerErrorPicture.Location = New System.Drawing.Point(323, 164)
        Me._follwerErrorPicture.Name = "_follwerErrorPicture"
        Me._follwerErrorPicture.Size = New System.Drawing.Size(21, 21)
        Me._follwerErrorPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._follwerErrorPicture.TabIndex = 25
        Me._follwerErrorPicture.TabStop = False
        Me._follwerErrorPicture.Visible = False
        '
        '_headerErrorPicture
        '
        Me._headerErrorPicture.Image = My.Resources.Resources.exclamation
        Me._headerErrorPicture.Location = New System.Drawing.Point(323, 92)
        Me._headerErrorPicture.Name = "_headerErrorPicture"
        Me._headerErrorPicture.Size = New System.Drawing.Size(21, 21)
        Me._headerErrorPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._headerErrorPicture.TabIndex = 24
        Me._headerErrorPicture.TabStop = False
        Me._headerErrorPicture.Visible = False
        '
        '_rmFollwerC1Combo
        '
        Me._rmFollwerC1Combo.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me._rmFollwerC1Combo.AllowColMove = False
        Me._rmFollwerC1Combo.AllowColSelect = True
        Me._rmFollwerC1Combo.AllowSort = False
        Me._rmFollwerC1Combo.AutoSize = False
        Me._rmFollwerC1Combo.Caption = ""
        Me._rmFollwerC1Combo.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me._rmFollwerC1Combo.ComboStyle = C1.Win.C1List.ComboStyleEnum.DropdownList
        Me._rmFollwerC1Combo.ContentHeight = 16
        Me._rmFollwerC1Combo.DataMode = C1.Win.C1List.DataModeEnum.AddItem
        Me._rmFollwerC1Combo.DeadAreaBackColor = System.Drawing.Color.Empty
        Me._rmFollwerC1Combo.DropdownPosition = CType(3, C1.Win.C1List.DropdownPositionEnum)
        Me._rmFollwerC1Combo.DropDownWidth = 461
        Me._rmFollwerC1Combo.EditorBackColor = System.Drawing.SystemColors.Window
        Me._rmFollwerC1Combo.EditorFont = New System.Drawing.Font("Arial", 8.25!)
        Me._rmFollwerC1Combo.EditorForeColor = System.Drawing.SystemColors.WindowText
        Me._rmFollwerC1Combo.EmptyRows = True
        Me._rmFollwerC1Combo.Font = New System.Drawing.Font("Arial", 8.25!)
        Me._rmFollwerC1Combo.Images.Add(CType(resources.GetObject("_rmFollwerC1Combo.Images"), System.Drawing.Image))
        Me._rmFollwerC1Combo.Location = New System.Drawing.Point(9, 163)
        Me._rmFollwerC1Combo.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._rmFollwerC1Combo.MatchCol = CType(3, C1.Win.C1List.MatchColEnum)
        Me._rmFollwerC1Combo.MatchEntryTimeout = CType(2000, Long)
        Me._rmFollwerC1Combo.MaxDropDownItems = CType(12, Short)
        Me._rmFollwerC1Combo.MaxLength = 32767
        Me._rmFollwerC1Combo.MouseCursor = System.Windows.Forms.Cursors.Default
        Me._rmFollwerC1Combo.Name = "_rmFollwerC1Combo"
        Me._rmFollwerC1Combo.PropBag = resources.GetString("_rmFollwerC1Combo.PropBag")
        Me._rmFollwerC1Combo.RowDivider.Style = C1.Win.C1List.LineStyleEnum.None
        Me._rmFollwerC1Combo.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me._rmFollwerC1Combo.Size = New System.Drawing.Size(_remoteComboWidth, 22)
        Me._rmFollwerC1Combo.TabIndex = 8
        Me._rmFollwerC1Combo.VisualStyle = CType(1, C1.Win.C1List.VisualStyle)
        '
        '_rmHeaderC1Combo
        '
        Me._rmHeaderC1Combo.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me._rmHeaderC1Combo.AllowColMove = False
        Me._rmHeaderC1Combo.AllowColSelect = True
        Me._rmHeaderC1Combo.AllowSort = False
        Me._rmHeaderC1Combo.AutoSize = False
        Me._rmHeaderC1Combo.Caption = ""
        Me._rmHeaderC1Combo.CaptionHeight = 17
        Me._rmHeaderC1Combo.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me._rmHeaderC1Combo.ComboStyle = C1.Win.C1List.ComboStyleEnum.DropdownList
        Me._rmHeaderC1Combo.ContentHeight = 16
        Me._rmHeaderC1Combo.DataMode = C1.Win.C1List.DataModeEnum.AddItem
        Me._rmHeaderC1Combo.DeadAreaBackColor = System.Drawing.Color.Empty
        Me._rmHeaderC1Combo.DropdownPosition = CType(3, C1.Win.C1List.DropdownPositionEnum)
        Me._rmHeaderC1Combo.DropDownWidth = 594
        Me._rmHeaderC1Combo.EditorBackColor = System.Drawing.SystemColors.Window
        Me._rmHeaderC1Combo.EditorFont = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._rmHeaderC1Combo.EditorForeColor = System.Drawing.SystemColors.WindowText
        Me._rmHeaderC1Combo.EmptyRows = True
        Me._rmHeaderC1Combo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._rmHeaderC1Combo.Images.Add(CType(resources.GetObject("_rmHeaderC1Combo.Images"), System.Drawing.Image))
        Me._rmHeaderC1Combo.Location = New System.Drawing.Point(9, 91)
        Me._rmHeaderC1Combo.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._rmHeaderC1Combo.MatchEntryTimeout = CType(2000, Long)
        Me._rmHeaderC1Combo.MaxDropDownItems = CType(12, Short)
        Me._rmHeaderC1Combo.MaxLength = 32767
        Me._rmHeaderC1Combo.MouseCursor = System.Windows.Forms.Cursors.Default
        Me._rmHeaderC1Combo.Name = "_rmHeaderC1Combo"
        Me._rmHeaderC1Combo.PropBag = resources.GetString("_rmHeaderC1Combo.PropBag")
        Me._rmHeaderC1Combo.RowDivider.Style = C1.Win.C1List.LineStyleEnum.None
        Me._rmHeaderC1Combo.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me._rmHeaderC1Combo.Size = New System.Drawing.Size(_remoteComboWidth, 22)
        Me._rmHeaderC1Combo.TabIndex = 5
        Me._rmHeaderC1Combo.VisualStyle = CType(1, C1.Win.C1List.VisualStyle)
        '
        '_groupComboBox
        '
        Me._groupComboBox.BackColor = System.Drawing.Color.White
        Me._groupComboBox.DisplayMember = "Name"
        Me._groupComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._groupComboBox.FormattingEnabled = True
        Me._groupComboBox.Location = New System.Drawing.Point(92, 41)
        Me._groupComboBox.Name = "_groupComboBox"
        Me._groupComboBox.Size = New System.Drawing.Size(168, 22)
        Me._groupComboBox.TabIndex = 3
        Me._groupComboBox.ValueMember = "Name"
        Me._groupComboBox.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(5, 146)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(91, 14)
        Me.Label9.TabIndex = 16
        Me.Label9.Tag = "D0020F0058"
        Me.Label9.Text = "Follower Remote:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(5, 74)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(84, 14)
        Me.Label8.TabIndex = 15
        Me.Label8.Tag = "D0020F0056"
        Me.Label8.Text = "Header Remote:"
        '
        '_followerRadio
        '
        Me._followerRadio.AutoSize = True
        Me._followerRadio.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._followerRadio.Location = New System.Drawing.Point(235, 16)
        Me._followerRadio.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._followerRadio.Name = "_followerRadio"
        Me._followerRadio.Size = New System.Drawing.Size(72, 19)
        Me._followerRadio.TabIndex = 2
        Me._followerRadio.Tag = "D0020F0054"
        Me._followerRadio.Text = "Follower"
        Me._followerRadio.UseVisualStyleBackColor = True
        '
        '_headerRadio
        '
        Me._headerRadio.AutoSize = True
        Me._headerRadio.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._headerRadio.Location = New System.Drawing.Point(131, 16)
        Me._headerRadio.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._headerRadio.Name = "_headerRadio"
        Me._headerRadio.Size = New System.Drawing.Size(66, 19)
        Me._headerRadio.TabIndex = 1
        Me._headerRadio.Tag = "D0020F0053"
        Me._headerRadio.Text = "Header"
        Me._headerRadio.UseVisualStyleBackColor = True
        '
        '_individualRadio
        '
        Me._individualRadio.AutoSize = True
        Me._individualRadio.Checked = True
        Me._individualRadio.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._individualRadio.Location = New System.Drawing.Point(9, 16)
        Me._individualRadio.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._individualRadio.Name = "_individualRadio"
        Me._individualRadio.Size = New System.Drawing.Size(77, 19)
        Me._individualRadio.TabIndex = 0
        Me._individualRadio.TabStop = True
        Me._individualRadio.Tag = "D0020F0052"
        Me._individualRadio.Text = "Individual"
        Me._individualRadio.UseVisualStyleBackColor = True
        '
        '_scheduleComboBox
        '
        Me._scheduleComboBox.BackColor = System.Drawing.Color.White
        Me._scheduleComboBox.Enabled = False
        Me._scheduleComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._scheduleComboBox.FormattingEnabled = True
        Me._scheduleComboBox.Items.AddRange(New Object() {"- none -"})
        Me._scheduleComboBox.Location = New System.Drawing.Point(126, 116)
        Me._scheduleComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._scheduleComboBox.Name = "_scheduleComboBox"
        Me._scheduleComboBox.Size = New System.Drawing.Size(212, 22)
        Me._scheduleComboBox.TabIndex = 7
        '
        '_groupInfoButton
        '
        Me._groupInfoButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._groupInfoButton.Location = New System.Drawing.Point(266, 41)
        Me._groupInfoButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._groupInfoButton.Name = "_groupInfoButton"
        Me._groupInfoButton.Size = New System.Drawing.Size(72, 22)
        Me._groupInfoButton.TabIndex = 4
        Me._groupInfoButton.TabStop = False
        Me._groupInfoButton.Tag = "D0020F0055"
        Me._groupInfoButton.Text = "Group Info"
        Me._groupInfoButton.UseVisualStyleBackColor = True
        Me._groupInfoButton.Visible = False
        '
        '_scheduleCheckBox
        '
        Me._scheduleCheckBox.AutoSize = True
        Me._scheduleCheckBox.Enabled = False
        Me._scheduleCheckBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._scheduleCheckBox.Location = New System.Drawing.Point(17, 118)
        Me._scheduleCheckBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._scheduleCheckBox.Name = "_scheduleCheckBox"
        Me._scheduleCheckBox.Size = New System.Drawing.Size(103, 18)
        Me._scheduleCheckBox.TabIndex = 6
        Me._scheduleCheckBox.Tag = "D0020F0057"
        Me._scheduleCheckBox.Text = "Schedule Timer:"
        Me._scheduleCheckBox.UseVisualStyleBackColor = True
        '
        '_groupLabel
        '
        Me._groupLabel.AutoSize = True
        Me._groupLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._groupLabel.Location = New System.Drawing.Point(14, 44)
        Me._groupLabel.Name = "_groupLabel"
        Me._groupLabel.Size = New System.Drawing.Size(40, 14)
        Me._groupLabel.TabIndex = 13
        Me._groupLabel.Tag = "D0020F0114"
        Me._groupLabel.Text = "Group:"
        Me._groupLabel.Visible = False
        '
        '_roomGroupBox
        '
        Me._roomGroupBox.Controls.Add(Me.Label1)
        Me._roomGroupBox.Controls.Add(Me._roomComboBox)
        Me._roomGroupBox.Controls.Add(Me._roomsButton)
        Me._roomGroupBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._roomGroupBox.Location = New System.Drawing.Point(20, 9)
        Me._roomGroupBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._roomGroupBox.Name = "_roomGroupBox"
        Me._roomGroupBox.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._roomGroupBox.Size = New System.Drawing.Size(350, 60)
        Me._roomGroupBox.TabIndex = 0
        Me._roomGroupBox.TabStop = False
        Me._roomGroupBox.Tag = "D0020F0048"
        Me._roomGroupBox.Text = "Location"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 14)
        Me.Label1.TabIndex = 2
        Me.Label1.Tag = "D0020F0003"
        Me.Label1.Text = "Room:"
        '
        '_roomComboBox
        '
        Me._roomComboBox.BackColor = System.Drawing.SystemColors.ControlLight
        Me._roomComboBox.DisplayMember = "RoomName"
        Me._roomComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._roomComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._roomComboBox.FormattingEnabled = True
        Me._roomComboBox.Items.AddRange(New Object() {"- none -"})
        Me._roomComboBox.Location = New System.Drawing.Point(8, 31)
        Me._roomComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._roomComboBox.Name = "_roomComboBox"
        Me._roomComboBox.Size = New System.Drawing.Size(260, 22)
        Me._roomComboBox.TabIndex = 0
        Me._roomComboBox.TabStop = False
        Me._roomComboBox.ValueMember = "Key"
        '
        '_roomsButton
        '
        Me._roomsButton.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._roomsButton.Location = New System.Drawing.Point(275, 31)
        Me._roomsButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._roomsButton.Name = "_roomsButton"
        Me._roomsButton.Size = New System.Drawing.Size(63, 23)
        Me._roomsButton.TabIndex = 1
        Me._roomsButton.TabStop = False
        Me._roomsButton.Tag = "D0020F0049"
        Me._roomsButton.Text = "Rooms..."
        Me._roomsButton.UseVisualStyleBackColor = True
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._cancelButton)
        Me._bottomPanel.Controls.Add(Me._okButton)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(0, 500)
        Me._bottomPanel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(714, 41)
        Me._bottomPanel.TabIndex = 0
        '
        'VentilatorProperty
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(714, 541)
        Me.Controls.Add(Me._topPanel)
        Me.Controls.Add(Me._bottomPanel)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(730, 580)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(730, 580)
        Me.Name = "VentilatorProperty"
        Me.Tag = "D0082F0002"
        Me.Text = "Setting of Air to Air Heat Exchanger"
        Me._topPanel.ResumeLayout(False)
        Me._imagePanel.ResumeLayout(False)
        CType(Me._imagePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me._accGroupBox.ResumeLayout(False)
        Me._accGroupBox.PerformLayout()
        CType(Me._accGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._elevationGroupBox.ResumeLayout(False)
        Me._elevationGroupBox.PerformLayout()
        CType(Me._elevationNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me._modelGroupBox.ResumeLayout(False)
        Me._modelGroupBox.PerformLayout()
        Me._controlsGroupBox.ResumeLayout(False)
        Me._controlsGroupBox.PerformLayout()
        CType(Me._follwerErrorPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._headerErrorPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._rmFollwerC1Combo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._rmHeaderC1Combo, System.ComponentModel.ISupportInitialize).EndInit()
        Me._roomGroupBox.ResumeLayout(False)
        Me._roomGroupBox.PerformLayout()
        Me._bottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _topPanel As System.Windows.Forms.Panel
    Friend WithEvents _modelGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _nameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents _fanSpeedComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _typeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _modelComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents _controlsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _groupComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents _followerRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _headerRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _individualRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _scheduleComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _groupInfoButton As System.Windows.Forms.Button
    Friend WithEvents _scheduleCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _groupLabel As System.Windows.Forms.Label
    Friend WithEvents _roomGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents _roomComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _roomsButton As System.Windows.Forms.Button
    Friend WithEvents _elevationGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _lengthLabel As System.Windows.Forms.Label
    Friend WithEvents _elevationNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents _accButton As System.Windows.Forms.Button
    Friend WithEvents _accGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents _accGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents _rmHeaderC1Combo As C1.Win.C1List.C1Combo
    Friend WithEvents _rmFollwerC1Combo As C1.Win.C1List.C1Combo
    Friend WithEvents _headerErrorPicture As System.Windows.Forms.PictureBox
    Friend WithEvents _follwerErrorPicture As System.Windows.Forms.PictureBox
    Friend WithEvents _imagePanel As System.Windows.Forms.Panel
    Friend WithEvents _imagePictureBox As System.Windows.Forms.PictureBox

End Class
