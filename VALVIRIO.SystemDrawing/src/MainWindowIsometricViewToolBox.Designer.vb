<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainWindowIsometricViewToolBox
    Inherits System.Windows.Forms.Form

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
        Me._systemComboBox = New System.Windows.Forms.ComboBox
        Me._floorComboBox = New System.Windows.Forms.ComboBox
        Me._floorSpacingTrackBar = New System.Windows.Forms.TrackBar
        Me._systemLabel = New System.Windows.Forms.Label
        Me._floorLabel = New System.Windows.Forms.Label
        Me._floorSpacingLabel = New System.Windows.Forms.Label
        Me._resetViewButton = New System.Windows.Forms.Button
        Me._isometricViewsLabel = New System.Windows.Forms.Label
        Me._viewTop = New System.Windows.Forms.Button
        Me._viewRightButton = New System.Windows.Forms.Button
        Me._viewLeftButton = New System.Windows.Forms.Button
        Me._viewDownButton = New System.Windows.Forms.Button
        Me._viewOptionsGroupBox = New System.Windows.Forms.GroupBox
        Me._viewOptionsTextLocationHeightTrackBar = New System.Windows.Forms.TrackBar
        Me._viewOptionsBelowRadioButton = New System.Windows.Forms.RadioButton
        Me._viewOptionsAboveRadioButton = New System.Windows.Forms.RadioButton
        Me._viewOptionsTransparentCheckBox = New System.Windows.Forms.CheckBox
        Me._viewOptionsIndoorOutdoorModelsCheckBox = New System.Windows.Forms.CheckBox
        Me._viewOptionDiametersCheckBox = New System.Windows.Forms.CheckBox
        Me._viewOptionsPipingComponentModelsCheckBox = New System.Windows.Forms.CheckBox
        Me._themeLabel = New System.Windows.Forms.Label
        Me._themeComboBox = New System.Windows.Forms.ComboBox
        Me._legendLabel = New System.Windows.Forms.Label
        Me._legendComboBox = New System.Windows.Forms.ComboBox
        Me._projectSystemDetailsLabel = New System.Windows.Forms.Label
        Me._projectSystemDetailsComboBox = New System.Windows.Forms.ComboBox
        Me._includeInOutputCheckBox = New System.Windows.Forms.CheckBox
        Me._outputPreviewCheckBox = New System.Windows.Forms.CheckBox
        Me._paperOrientationComboBox = New System.Windows.Forms.ComboBox
        Me._DiagramGroupBox = New System.Windows.Forms.GroupBox
        Me._diagramLabelsVerySmallRadioButton = New System.Windows.Forms.RadioButton
        Me._diagramLabelsSmallRadioButton = New System.Windows.Forms.RadioButton
        Me._diagramLabelsNormalRadioButton = New System.Windows.Forms.RadioButton
        Me._legendDetailGroupBox = New System.Windows.Forms.GroupBox
        Me._legendDetailsVerySmallRadioButton = New System.Windows.Forms.RadioButton
        Me._legendDetailsSmallRadioButton = New System.Windows.Forms.RadioButton
        Me._legendDetailsNormalRadioButton = New System.Windows.Forms.RadioButton
        Me._AutoCadDXFExportButton = New System.Windows.Forms.Button
        Me.Button12 = New System.Windows.Forms.Button
        Me._selectedItemDropDownList = New C1.Win.C1Input.C1DropDownControl
        CType(Me._floorSpacingTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._viewOptionsGroupBox.SuspendLayout()
        CType(Me._viewOptionsTextLocationHeightTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._DiagramGroupBox.SuspendLayout()
        Me._legendDetailGroupBox.SuspendLayout()
        CType(Me._selectedItemDropDownList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_systemComboBox
        '
        Me._systemComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._systemComboBox.FormattingEnabled = True
        Me._systemComboBox.Location = New System.Drawing.Point(10, 24)
        Me._systemComboBox.Margin = New System.Windows.Forms.Padding(1)
        Me._systemComboBox.Name = "_systemComboBox"
        Me._systemComboBox.Size = New System.Drawing.Size(215, 22)
        Me._systemComboBox.TabIndex = 0
        '
        '_floorComboBox
        '
        Me._floorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._floorComboBox.FormattingEnabled = True
        Me._floorComboBox.Location = New System.Drawing.Point(10, 64)
        Me._floorComboBox.Margin = New System.Windows.Forms.Padding(1)
        Me._floorComboBox.Name = "_floorComboBox"
        Me._floorComboBox.Size = New System.Drawing.Size(214, 22)
        Me._floorComboBox.TabIndex = 0
        '
        '_floorSpacingTrackBar
        '
        Me._floorSpacingTrackBar.AutoSize = False
        Me._floorSpacingTrackBar.Location = New System.Drawing.Point(10, 103)
        Me._floorSpacingTrackBar.Margin = New System.Windows.Forms.Padding(1)
        Me._floorSpacingTrackBar.Maximum = 200
        Me._floorSpacingTrackBar.Name = "_floorSpacingTrackBar"
        Me._floorSpacingTrackBar.Size = New System.Drawing.Size(215, 26)
        Me._floorSpacingTrackBar.TabIndex = 21
        Me._floorSpacingTrackBar.TickStyle = System.Windows.Forms.TickStyle.None
        Me._floorSpacingTrackBar.Value = 100
        '
        '_systemLabel
        '
        Me._systemLabel.AutoSize = True
        Me._systemLabel.Location = New System.Drawing.Point(9, 8)
        Me._systemLabel.Margin = New System.Windows.Forms.Padding(1)
        Me._systemLabel.Name = "_systemLabel"
        Me._systemLabel.Size = New System.Drawing.Size(43, 14)
        Me._systemLabel.TabIndex = 22
        Me._systemLabel.Tag = "D0001F0235"
        Me._systemLabel.Text = "System"
        '
        '_floorLabel
        '
        Me._floorLabel.AutoSize = True
        Me._floorLabel.Location = New System.Drawing.Point(9, 48)
        Me._floorLabel.Margin = New System.Windows.Forms.Padding(1)
        Me._floorLabel.Name = "_floorLabel"
        Me._floorLabel.Size = New System.Drawing.Size(31, 14)
        Me._floorLabel.TabIndex = 23
        Me._floorLabel.Tag = "D0004F0007"
        Me._floorLabel.Text = "Floor"
        '
        '_floorSpacingLabel
        '
        Me._floorSpacingLabel.AutoSize = True
        Me._floorSpacingLabel.Location = New System.Drawing.Point(9, 88)
        Me._floorSpacingLabel.Margin = New System.Windows.Forms.Padding(1)
        Me._floorSpacingLabel.Name = "_floorSpacingLabel"
        Me._floorSpacingLabel.Size = New System.Drawing.Size(73, 14)
        Me._floorSpacingLabel.TabIndex = 24
        Me._floorSpacingLabel.Tag = "D0076F0000"
        Me._floorSpacingLabel.Text = "Floor Spacing"
        '
        '_resetViewButton
        '
        Me._resetViewButton.Location = New System.Drawing.Point(10, 131)
        Me._resetViewButton.Margin = New System.Windows.Forms.Padding(1)
        Me._resetViewButton.Name = "_resetViewButton"
        Me._resetViewButton.Size = New System.Drawing.Size(214, 26)
        Me._resetViewButton.TabIndex = 20
        Me._resetViewButton.Tag = "D0076F0001"
        Me._resetViewButton.Text = "Reset View"
        Me._resetViewButton.UseVisualStyleBackColor = True
        '
        '_isometricViewsLabel
        '
        Me._isometricViewsLabel.AutoSize = True
        Me._isometricViewsLabel.Location = New System.Drawing.Point(12, 181)
        Me._isometricViewsLabel.Name = "_isometricViewsLabel"
        Me._isometricViewsLabel.Size = New System.Drawing.Size(85, 14)
        Me._isometricViewsLabel.TabIndex = 25
        Me._isometricViewsLabel.Tag = "D0076F0002"
        Me._isometricViewsLabel.Text = "Isometric Views"
        '
        '_viewTop
        '
        Me._viewTop.Location = New System.Drawing.Point(149, 161)
        Me._viewTop.Margin = New System.Windows.Forms.Padding(0)
        Me._viewTop.Name = "_viewTop"
        Me._viewTop.Size = New System.Drawing.Size(28, 20)
        Me._viewTop.TabIndex = 26
        Me._viewTop.UseVisualStyleBackColor = True
        '
        '_viewRightButton
        '
        Me._viewRightButton.Location = New System.Drawing.Point(177, 181)
        Me._viewRightButton.Margin = New System.Windows.Forms.Padding(0)
        Me._viewRightButton.Name = "_viewRightButton"
        Me._viewRightButton.Size = New System.Drawing.Size(28, 20)
        Me._viewRightButton.TabIndex = 27
        Me._viewRightButton.UseVisualStyleBackColor = True
        '
        '_viewLeftButton
        '
        Me._viewLeftButton.Location = New System.Drawing.Point(121, 181)
        Me._viewLeftButton.Margin = New System.Windows.Forms.Padding(0)
        Me._viewLeftButton.Name = "_viewLeftButton"
        Me._viewLeftButton.Size = New System.Drawing.Size(28, 20)
        Me._viewLeftButton.TabIndex = 28
        Me._viewLeftButton.UseVisualStyleBackColor = True
        '
        '_viewDownButton
        '
        Me._viewDownButton.Location = New System.Drawing.Point(149, 199)
        Me._viewDownButton.Margin = New System.Windows.Forms.Padding(0)
        Me._viewDownButton.Name = "_viewDownButton"
        Me._viewDownButton.Size = New System.Drawing.Size(28, 20)
        Me._viewDownButton.TabIndex = 29
        Me._viewDownButton.UseVisualStyleBackColor = True
        '
        '_viewOptionsGroupBox
        '
        Me._viewOptionsGroupBox.Controls.Add(Me._viewOptionsTextLocationHeightTrackBar)
        Me._viewOptionsGroupBox.Controls.Add(Me._viewOptionsBelowRadioButton)
        Me._viewOptionsGroupBox.Controls.Add(Me._viewOptionsAboveRadioButton)
        Me._viewOptionsGroupBox.Controls.Add(Me._viewOptionsTransparentCheckBox)
        Me._viewOptionsGroupBox.Controls.Add(Me._viewOptionsIndoorOutdoorModelsCheckBox)
        Me._viewOptionsGroupBox.Controls.Add(Me._viewOptionDiametersCheckBox)
        Me._viewOptionsGroupBox.Controls.Add(Me._viewOptionsPipingComponentModelsCheckBox)
        Me._viewOptionsGroupBox.Location = New System.Drawing.Point(10, 220)
        Me._viewOptionsGroupBox.Margin = New System.Windows.Forms.Padding(1)
        Me._viewOptionsGroupBox.Name = "_viewOptionsGroupBox"
        Me._viewOptionsGroupBox.Padding = New System.Windows.Forms.Padding(1)
        Me._viewOptionsGroupBox.Size = New System.Drawing.Size(215, 140)
        Me._viewOptionsGroupBox.TabIndex = 30
        Me._viewOptionsGroupBox.TabStop = False
        Me._viewOptionsGroupBox.Tag = "D0076F0003"
        Me._viewOptionsGroupBox.Text = "View Options"
        '
        '_viewOptionsTextLocationHeightTrackBar
        '
        Me._viewOptionsTextLocationHeightTrackBar.AutoSize = False
        Me._viewOptionsTextLocationHeightTrackBar.Location = New System.Drawing.Point(51, 112)
        Me._viewOptionsTextLocationHeightTrackBar.Margin = New System.Windows.Forms.Padding(1)
        Me._viewOptionsTextLocationHeightTrackBar.Maximum = 500
        Me._viewOptionsTextLocationHeightTrackBar.Name = "_viewOptionsTextLocationHeightTrackBar"
        Me._viewOptionsTextLocationHeightTrackBar.Size = New System.Drawing.Size(156, 26)
        Me._viewOptionsTextLocationHeightTrackBar.TabIndex = 31
        Me._viewOptionsTextLocationHeightTrackBar.TickStyle = System.Windows.Forms.TickStyle.None
        Me._viewOptionsTextLocationHeightTrackBar.Value = 250
        '
        '_viewOptionsBelowRadioButton
        '
        Me._viewOptionsBelowRadioButton.AutoSize = True
        Me._viewOptionsBelowRadioButton.Location = New System.Drawing.Point(127, 95)
        Me._viewOptionsBelowRadioButton.Margin = New System.Windows.Forms.Padding(1)
        Me._viewOptionsBelowRadioButton.Name = "_viewOptionsBelowRadioButton"
        Me._viewOptionsBelowRadioButton.Size = New System.Drawing.Size(56, 18)
        Me._viewOptionsBelowRadioButton.TabIndex = 5
        Me._viewOptionsBelowRadioButton.Tag = "D0076F0009"
        Me._viewOptionsBelowRadioButton.Text = "Below"
        Me._viewOptionsBelowRadioButton.UseVisualStyleBackColor = True
        '
        '_viewOptionsAboveRadioButton
        '
        Me._viewOptionsAboveRadioButton.AutoSize = True
        Me._viewOptionsAboveRadioButton.Checked = True
        Me._viewOptionsAboveRadioButton.Location = New System.Drawing.Point(51, 95)
        Me._viewOptionsAboveRadioButton.Margin = New System.Windows.Forms.Padding(1)
        Me._viewOptionsAboveRadioButton.Name = "_viewOptionsAboveRadioButton"
        Me._viewOptionsAboveRadioButton.Size = New System.Drawing.Size(57, 18)
        Me._viewOptionsAboveRadioButton.TabIndex = 4
        Me._viewOptionsAboveRadioButton.TabStop = True
        Me._viewOptionsAboveRadioButton.Tag = "D0076F0008"
        Me._viewOptionsAboveRadioButton.Text = "Above"
        Me._viewOptionsAboveRadioButton.UseVisualStyleBackColor = True
        '
        '_viewOptionsTransparentCheckBox
        '
        Me._viewOptionsTransparentCheckBox.AutoSize = True
        Me._viewOptionsTransparentCheckBox.Checked = True
        Me._viewOptionsTransparentCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me._viewOptionsTransparentCheckBox.Location = New System.Drawing.Point(51, 75)
        Me._viewOptionsTransparentCheckBox.Margin = New System.Windows.Forms.Padding(1)
        Me._viewOptionsTransparentCheckBox.Name = "_viewOptionsTransparentCheckBox"
        Me._viewOptionsTransparentCheckBox.Size = New System.Drawing.Size(85, 18)
        Me._viewOptionsTransparentCheckBox.TabIndex = 3
        Me._viewOptionsTransparentCheckBox.Tag = "D0076F0007"
        Me._viewOptionsTransparentCheckBox.Text = "Transparent"
        Me._viewOptionsTransparentCheckBox.UseVisualStyleBackColor = True
        '
        '_viewOptionsIndoorOutdoorModelsCheckBox
        '
        Me._viewOptionsIndoorOutdoorModelsCheckBox.AutoSize = True
        Me._viewOptionsIndoorOutdoorModelsCheckBox.Checked = True
        Me._viewOptionsIndoorOutdoorModelsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me._viewOptionsIndoorOutdoorModelsCheckBox.Location = New System.Drawing.Point(7, 55)
        Me._viewOptionsIndoorOutdoorModelsCheckBox.Margin = New System.Windows.Forms.Padding(1)
        Me._viewOptionsIndoorOutdoorModelsCheckBox.Name = "_viewOptionsIndoorOutdoorModelsCheckBox"
        Me._viewOptionsIndoorOutdoorModelsCheckBox.Size = New System.Drawing.Size(141, 18)
        Me._viewOptionsIndoorOutdoorModelsCheckBox.TabIndex = 2
        Me._viewOptionsIndoorOutdoorModelsCheckBox.Tag = "D0076F0006"
        Me._viewOptionsIndoorOutdoorModelsCheckBox.Text = "Indoor / Outdoor Models"
        Me._viewOptionsIndoorOutdoorModelsCheckBox.UseVisualStyleBackColor = True
        '
        '_viewOptionDiametersCheckBox
        '
        Me._viewOptionDiametersCheckBox.AutoSize = True
        Me._viewOptionDiametersCheckBox.Checked = True
        Me._viewOptionDiametersCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me._viewOptionDiametersCheckBox.Location = New System.Drawing.Point(7, 35)
        Me._viewOptionDiametersCheckBox.Margin = New System.Windows.Forms.Padding(1)
        Me._viewOptionDiametersCheckBox.Name = "_viewOptionDiametersCheckBox"
        Me._viewOptionDiametersCheckBox.Size = New System.Drawing.Size(74, 18)
        Me._viewOptionDiametersCheckBox.TabIndex = 1
        Me._viewOptionDiametersCheckBox.Tag = "D0076F0005"
        Me._viewOptionDiametersCheckBox.Text = "Diameters"
        Me._viewOptionDiametersCheckBox.UseVisualStyleBackColor = True
        '
        '_viewOptionsPipingComponentModelsCheckBox
        '
        Me._viewOptionsPipingComponentModelsCheckBox.AutoSize = True
        Me._viewOptionsPipingComponentModelsCheckBox.Checked = True
        Me._viewOptionsPipingComponentModelsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me._viewOptionsPipingComponentModelsCheckBox.Location = New System.Drawing.Point(7, 15)
        Me._viewOptionsPipingComponentModelsCheckBox.Margin = New System.Windows.Forms.Padding(1)
        Me._viewOptionsPipingComponentModelsCheckBox.Name = "_viewOptionsPipingComponentModelsCheckBox"
        Me._viewOptionsPipingComponentModelsCheckBox.Size = New System.Drawing.Size(148, 18)
        Me._viewOptionsPipingComponentModelsCheckBox.TabIndex = 0
        Me._viewOptionsPipingComponentModelsCheckBox.Tag = "D0076F0004"
        Me._viewOptionsPipingComponentModelsCheckBox.Text = "Piping Component Models"
        Me._viewOptionsPipingComponentModelsCheckBox.UseVisualStyleBackColor = True
        '
        '_themeLabel
        '
        Me._themeLabel.AutoSize = True
        Me._themeLabel.Location = New System.Drawing.Point(7, 362)
        Me._themeLabel.Margin = New System.Windows.Forms.Padding(1)
        Me._themeLabel.Name = "_themeLabel"
        Me._themeLabel.Size = New System.Drawing.Size(39, 14)
        Me._themeLabel.TabIndex = 33
        Me._themeLabel.Tag = "D0076F0010"
        Me._themeLabel.Text = "Theme"
        '
        '_themeComboBox
        '
        Me._themeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._themeComboBox.FormattingEnabled = True
        Me._themeComboBox.Location = New System.Drawing.Point(10, 378)
        Me._themeComboBox.Margin = New System.Windows.Forms.Padding(1)
        Me._themeComboBox.Name = "_themeComboBox"
        Me._themeComboBox.Size = New System.Drawing.Size(214, 22)
        Me._themeComboBox.TabIndex = 32
        '
        '_legendLabel
        '
        Me._legendLabel.AutoSize = True
        Me._legendLabel.Location = New System.Drawing.Point(9, 402)
        Me._legendLabel.Margin = New System.Windows.Forms.Padding(1)
        Me._legendLabel.Name = "_legendLabel"
        Me._legendLabel.Size = New System.Drawing.Size(43, 14)
        Me._legendLabel.TabIndex = 35
        Me._legendLabel.Tag = "D0066F0028"
        Me._legendLabel.Text = "Legend"
        '
        '_legendComboBox
        '
        Me._legendComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._legendComboBox.FormattingEnabled = True
        Me._legendComboBox.Location = New System.Drawing.Point(10, 418)
        Me._legendComboBox.Margin = New System.Windows.Forms.Padding(1)
        Me._legendComboBox.Name = "_legendComboBox"
        Me._legendComboBox.Size = New System.Drawing.Size(214, 22)
        Me._legendComboBox.TabIndex = 34
        '
        '_projectSystemDetailsLabel
        '
        Me._projectSystemDetailsLabel.AutoSize = True
        Me._projectSystemDetailsLabel.Location = New System.Drawing.Point(9, 442)
        Me._projectSystemDetailsLabel.Margin = New System.Windows.Forms.Padding(1)
        Me._projectSystemDetailsLabel.Name = "_projectSystemDetailsLabel"
        Me._projectSystemDetailsLabel.Size = New System.Drawing.Size(114, 14)
        Me._projectSystemDetailsLabel.TabIndex = 37
        Me._projectSystemDetailsLabel.Tag = "D0076F0011"
        Me._projectSystemDetailsLabel.Text = "Project/System Details"
        '
        '_projectSystemDetailsComboBox
        '
        Me._projectSystemDetailsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._projectSystemDetailsComboBox.FormattingEnabled = True
        Me._projectSystemDetailsComboBox.Location = New System.Drawing.Point(10, 458)
        Me._projectSystemDetailsComboBox.Margin = New System.Windows.Forms.Padding(1)
        Me._projectSystemDetailsComboBox.Name = "_projectSystemDetailsComboBox"
        Me._projectSystemDetailsComboBox.Size = New System.Drawing.Size(214, 22)
        Me._projectSystemDetailsComboBox.TabIndex = 36
        '
        '_includeInOutputCheckBox
        '
        Me._includeInOutputCheckBox.AutoSize = True
        Me._includeInOutputCheckBox.Checked = True
        Me._includeInOutputCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me._includeInOutputCheckBox.Location = New System.Drawing.Point(12, 482)
        Me._includeInOutputCheckBox.Margin = New System.Windows.Forms.Padding(1)
        Me._includeInOutputCheckBox.Name = "_includeInOutputCheckBox"
        Me._includeInOutputCheckBox.Size = New System.Drawing.Size(106, 18)
        Me._includeInOutputCheckBox.TabIndex = 38
        Me._includeInOutputCheckBox.Tag = "D0076F0012"
        Me._includeInOutputCheckBox.Text = "Include In Output"
        Me._includeInOutputCheckBox.UseVisualStyleBackColor = True
        '
        '_outputPreviewCheckBox
        '
        Me._outputPreviewCheckBox.AutoSize = True
        Me._outputPreviewCheckBox.Checked = True
        Me._outputPreviewCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me._outputPreviewCheckBox.Location = New System.Drawing.Point(12, 502)
        Me._outputPreviewCheckBox.Margin = New System.Windows.Forms.Padding(1)
        Me._outputPreviewCheckBox.Name = "_outputPreviewCheckBox"
        Me._outputPreviewCheckBox.Size = New System.Drawing.Size(101, 18)
        Me._outputPreviewCheckBox.TabIndex = 39
        Me._outputPreviewCheckBox.Tag = "D0076F0013"
        Me._outputPreviewCheckBox.Text = "Output Preview"
        Me._outputPreviewCheckBox.UseVisualStyleBackColor = True
        '
        '_paperOrientationComboBox
        '
        Me._paperOrientationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._paperOrientationComboBox.FormattingEnabled = True
        Me._paperOrientationComboBox.Location = New System.Drawing.Point(10, 522)
        Me._paperOrientationComboBox.Margin = New System.Windows.Forms.Padding(1)
        Me._paperOrientationComboBox.Name = "_paperOrientationComboBox"
        Me._paperOrientationComboBox.Size = New System.Drawing.Size(214, 22)
        Me._paperOrientationComboBox.TabIndex = 40
        '
        '_DiagramGroupBox
        '
        Me._DiagramGroupBox.Controls.Add(Me._diagramLabelsVerySmallRadioButton)
        Me._DiagramGroupBox.Controls.Add(Me._diagramLabelsSmallRadioButton)
        Me._DiagramGroupBox.Controls.Add(Me._diagramLabelsNormalRadioButton)
        Me._DiagramGroupBox.Location = New System.Drawing.Point(10, 570)
        Me._DiagramGroupBox.Margin = New System.Windows.Forms.Padding(1)
        Me._DiagramGroupBox.Name = "_DiagramGroupBox"
        Me._DiagramGroupBox.Padding = New System.Windows.Forms.Padding(1)
        Me._DiagramGroupBox.Size = New System.Drawing.Size(108, 75)
        Me._DiagramGroupBox.TabIndex = 42
        Me._DiagramGroupBox.TabStop = False
        Me._DiagramGroupBox.Tag = "D0076F0015"
        Me._DiagramGroupBox.Text = "Diagram Labels"
        '
        '_diagramLabelsVerySmallRadioButton
        '
        Me._diagramLabelsVerySmallRadioButton.AutoSize = True
        Me._diagramLabelsVerySmallRadioButton.Location = New System.Drawing.Point(11, 55)
        Me._diagramLabelsVerySmallRadioButton.Margin = New System.Windows.Forms.Padding(1)
        Me._diagramLabelsVerySmallRadioButton.Name = "_diagramLabelsVerySmallRadioButton"
        Me._diagramLabelsVerySmallRadioButton.Size = New System.Drawing.Size(76, 18)
        Me._diagramLabelsVerySmallRadioButton.TabIndex = 7
        Me._diagramLabelsVerySmallRadioButton.Tag = "D0076F0018"
        Me._diagramLabelsVerySmallRadioButton.Text = "Very Small"
        Me._diagramLabelsVerySmallRadioButton.UseVisualStyleBackColor = True
        '
        '_diagramLabelsSmallRadioButton
        '
        Me._diagramLabelsSmallRadioButton.AutoSize = True
        Me._diagramLabelsSmallRadioButton.Location = New System.Drawing.Point(11, 35)
        Me._diagramLabelsSmallRadioButton.Margin = New System.Windows.Forms.Padding(1)
        Me._diagramLabelsSmallRadioButton.Name = "_diagramLabelsSmallRadioButton"
        Me._diagramLabelsSmallRadioButton.Size = New System.Drawing.Size(50, 18)
        Me._diagramLabelsSmallRadioButton.TabIndex = 6
        Me._diagramLabelsSmallRadioButton.Tag = "D0076F0017"
        Me._diagramLabelsSmallRadioButton.Text = "Small"
        Me._diagramLabelsSmallRadioButton.UseVisualStyleBackColor = True
        '
        '_diagramLabelsNormalRadioButton
        '
        Me._diagramLabelsNormalRadioButton.AutoSize = True
        Me._diagramLabelsNormalRadioButton.Checked = True
        Me._diagramLabelsNormalRadioButton.Location = New System.Drawing.Point(11, 15)
        Me._diagramLabelsNormalRadioButton.Margin = New System.Windows.Forms.Padding(1)
        Me._diagramLabelsNormalRadioButton.Name = "_diagramLabelsNormalRadioButton"
        Me._diagramLabelsNormalRadioButton.Size = New System.Drawing.Size(58, 18)
        Me._diagramLabelsNormalRadioButton.TabIndex = 5
        Me._diagramLabelsNormalRadioButton.TabStop = True
        Me._diagramLabelsNormalRadioButton.Tag = "D0019F0025"
        Me._diagramLabelsNormalRadioButton.Text = "Normal"
        Me._diagramLabelsNormalRadioButton.UseVisualStyleBackColor = True
        '
        '_legendDetailGroupBox
        '
        Me._legendDetailGroupBox.Controls.Add(Me._legendDetailsVerySmallRadioButton)
        Me._legendDetailGroupBox.Controls.Add(Me._legendDetailsSmallRadioButton)
        Me._legendDetailGroupBox.Controls.Add(Me._legendDetailsNormalRadioButton)
        Me._legendDetailGroupBox.Location = New System.Drawing.Point(120, 570)
        Me._legendDetailGroupBox.Margin = New System.Windows.Forms.Padding(1)
        Me._legendDetailGroupBox.Name = "_legendDetailGroupBox"
        Me._legendDetailGroupBox.Padding = New System.Windows.Forms.Padding(1)
        Me._legendDetailGroupBox.Size = New System.Drawing.Size(104, 75)
        Me._legendDetailGroupBox.TabIndex = 43
        Me._legendDetailGroupBox.TabStop = False
        Me._legendDetailGroupBox.Tag = "D0076F0016"
        Me._legendDetailGroupBox.Text = "Legend/Details"
        '
        '_legendDetailsVerySmallRadioButton
        '
        Me._legendDetailsVerySmallRadioButton.AutoSize = True
        Me._legendDetailsVerySmallRadioButton.Location = New System.Drawing.Point(9, 55)
        Me._legendDetailsVerySmallRadioButton.Margin = New System.Windows.Forms.Padding(1)
        Me._legendDetailsVerySmallRadioButton.Name = "_legendDetailsVerySmallRadioButton"
        Me._legendDetailsVerySmallRadioButton.Size = New System.Drawing.Size(76, 18)
        Me._legendDetailsVerySmallRadioButton.TabIndex = 10
        Me._legendDetailsVerySmallRadioButton.Tag = "D0076F0018"
        Me._legendDetailsVerySmallRadioButton.Text = "Very Small"
        Me._legendDetailsVerySmallRadioButton.UseVisualStyleBackColor = True
        '
        '_legendDetailsSmallRadioButton
        '
        Me._legendDetailsSmallRadioButton.AutoSize = True
        Me._legendDetailsSmallRadioButton.Location = New System.Drawing.Point(9, 35)
        Me._legendDetailsSmallRadioButton.Margin = New System.Windows.Forms.Padding(1)
        Me._legendDetailsSmallRadioButton.Name = "_legendDetailsSmallRadioButton"
        Me._legendDetailsSmallRadioButton.Size = New System.Drawing.Size(50, 18)
        Me._legendDetailsSmallRadioButton.TabIndex = 9
        Me._legendDetailsSmallRadioButton.Tag = "D0076F0017"
        Me._legendDetailsSmallRadioButton.Text = "Small"
        Me._legendDetailsSmallRadioButton.UseVisualStyleBackColor = True
        '
        '_legendDetailsNormalRadioButton
        '
        Me._legendDetailsNormalRadioButton.AutoSize = True
        Me._legendDetailsNormalRadioButton.Checked = True
        Me._legendDetailsNormalRadioButton.Location = New System.Drawing.Point(9, 15)
        Me._legendDetailsNormalRadioButton.Margin = New System.Windows.Forms.Padding(1)
        Me._legendDetailsNormalRadioButton.Name = "_legendDetailsNormalRadioButton"
        Me._legendDetailsNormalRadioButton.Size = New System.Drawing.Size(58, 18)
        Me._legendDetailsNormalRadioButton.TabIndex = 8
        Me._legendDetailsNormalRadioButton.TabStop = True
        Me._legendDetailsNormalRadioButton.Tag = "D0019F0025"
        Me._legendDetailsNormalRadioButton.Text = "Normal"
        Me._legendDetailsNormalRadioButton.UseVisualStyleBackColor = True
        '
        '_AutoCadDXFExportButton
        '
        Me._AutoCadDXFExportButton.Location = New System.Drawing.Point(10, 647)
        Me._AutoCadDXFExportButton.Margin = New System.Windows.Forms.Padding(1)
        Me._AutoCadDXFExportButton.Name = "_AutoCadDXFExportButton"
        Me._AutoCadDXFExportButton.Size = New System.Drawing.Size(214, 26)
        Me._AutoCadDXFExportButton.TabIndex = 44
        Me._AutoCadDXFExportButton.Tag = "D0076F0019"
        Me._AutoCadDXFExportButton.Text = "AutoCad Export"
        Me._AutoCadDXFExportButton.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(94, 677)
        Me.Button12.Margin = New System.Windows.Forms.Padding(1)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(131, 28)
        Me.Button12.TabIndex = 45
        Me.Button12.Tag = "D0044F0000"
        Me.Button12.Text = "AutoCad DXF Export"
        Me.Button12.UseVisualStyleBackColor = True
        '
        '_selectedItemDropDownList
        '
        Me._selectedItemDropDownList.Cursor = System.Windows.Forms.Cursors.Arrow
        Me._selectedItemDropDownList.DateTimeInput = False
        Me._selectedItemDropDownList.DropDownFormClassName = "IsometricSelectItemDialog"
        Me._selectedItemDropDownList.DropDownStyle = C1.Win.C1Input.DropDownStyle.Modal
        Me._selectedItemDropDownList.ImagePadding = New System.Windows.Forms.Padding(0)
        Me._selectedItemDropDownList.Location = New System.Drawing.Point(10, 548)
        Me._selectedItemDropDownList.Name = "_selectedItemDropDownList"
        Me._selectedItemDropDownList.Size = New System.Drawing.Size(214, 18)
        Me._selectedItemDropDownList.TabIndex = 47
        Me._selectedItemDropDownList.Tag = Nothing
        Me._selectedItemDropDownList.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.DropDown
        '
        'MainWindowIsometricViewToolBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(278, 677)
        Me.Controls.Add(Me._selectedItemDropDownList)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me._AutoCadDXFExportButton)
        Me.Controls.Add(Me._legendDetailGroupBox)
        Me.Controls.Add(Me._DiagramGroupBox)
        Me.Controls.Add(Me._paperOrientationComboBox)
        Me.Controls.Add(Me._outputPreviewCheckBox)
        Me.Controls.Add(Me._includeInOutputCheckBox)
        Me.Controls.Add(Me._projectSystemDetailsLabel)
        Me.Controls.Add(Me._projectSystemDetailsComboBox)
        Me.Controls.Add(Me._legendLabel)
        Me.Controls.Add(Me._legendComboBox)
        Me.Controls.Add(Me._themeLabel)
        Me.Controls.Add(Me._themeComboBox)
        Me.Controls.Add(Me._viewOptionsGroupBox)
        Me.Controls.Add(Me._viewDownButton)
        Me.Controls.Add(Me._viewLeftButton)
        Me.Controls.Add(Me._viewRightButton)
        Me.Controls.Add(Me._viewTop)
        Me.Controls.Add(Me._isometricViewsLabel)
        Me.Controls.Add(Me._resetViewButton)
        Me.Controls.Add(Me._floorSpacingLabel)
        Me.Controls.Add(Me._floorLabel)
        Me.Controls.Add(Me._systemLabel)
        Me.Controls.Add(Me._systemComboBox)
        Me.Controls.Add(Me._floorSpacingTrackBar)
        Me.Controls.Add(Me._floorComboBox)
        Me.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "MainWindowIsometricViewToolBox"
        Me.Text = "IsometricToolBox"
        CType(Me._floorSpacingTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me._viewOptionsGroupBox.ResumeLayout(False)
        Me._viewOptionsGroupBox.PerformLayout()
        CType(Me._viewOptionsTextLocationHeightTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me._DiagramGroupBox.ResumeLayout(False)
        Me._DiagramGroupBox.PerformLayout()
        Me._legendDetailGroupBox.ResumeLayout(False)
        Me._legendDetailGroupBox.PerformLayout()
        CType(Me._selectedItemDropDownList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _systemComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _floorComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _floorSpacingTrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents _systemLabel As System.Windows.Forms.Label
    Friend WithEvents _floorLabel As System.Windows.Forms.Label
    Friend WithEvents _floorSpacingLabel As System.Windows.Forms.Label
    Friend WithEvents _resetViewButton As System.Windows.Forms.Button
    Friend WithEvents _isometricViewsLabel As System.Windows.Forms.Label
    Friend WithEvents _viewTop As System.Windows.Forms.Button
    Friend WithEvents _viewRightButton As System.Windows.Forms.Button
    Friend WithEvents _viewLeftButton As System.Windows.Forms.Button
    Friend WithEvents _viewDownButton As System.Windows.Forms.Button
    Friend WithEvents _viewOptionsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _viewOptionsTextLocationHeightTrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents _viewOptionsBelowRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _viewOptionsAboveRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _viewOptionsTransparentCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _viewOptionsIndoorOutdoorModelsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _viewOptionDiametersCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _viewOptionsPipingComponentModelsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _themeLabel As System.Windows.Forms.Label
    Friend WithEvents _themeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _legendLabel As System.Windows.Forms.Label
    Friend WithEvents _legendComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _projectSystemDetailsLabel As System.Windows.Forms.Label
    Friend WithEvents _projectSystemDetailsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _includeInOutputCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _outputPreviewCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _paperOrientationComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _DiagramGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _diagramLabelsVerySmallRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _diagramLabelsSmallRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _diagramLabelsNormalRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _legendDetailGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _legendDetailsVerySmallRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _legendDetailsSmallRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _legendDetailsNormalRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _AutoCadDXFExportButton As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents _selectedItemDropDownList As C1.Win.C1Input.C1DropDownControl
End Class
