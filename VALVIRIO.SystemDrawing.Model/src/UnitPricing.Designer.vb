<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UnitPricing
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UnitPricing))
        Me._importButton = New System.Windows.Forms.Button()
        Me._exportButton = New System.Windows.Forms.Button()
        Me._saveButton = New System.Windows.Forms.Button()
        Me._priceFlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._accessoriesRadioButton = New System.Windows.Forms.RadioButton()
        Me._unitRadioButton = New System.Windows.Forms.RadioButton()
        Me._showAllRadioButton = New System.Windows.Forms.RadioButton()
        Me._zeroAllButton = New System.Windows.Forms.Button()
        Me._resetAllButton = New System.Windows.Forms.Button()
        Me._resetPriceButton = New System.Windows.Forms.Button()
        Me._clientDbButton = New System.Windows.Forms.Button()
        Me._clearButton = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._searchTextBox = New System.Windows.Forms.TextBox()
        Me._clientComboBox = New System.Windows.Forms.ComboBox()
        Me._toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.colorSampleLabel = New System.Windows.Forms.Label()
        Me.colorDescriptionLabel = New System.Windows.Forms.Label()
        Me._importLabel = New System.Windows.Forms.Label()
        Me._exportLabel = New System.Windows.Forms.Label()
        CType(Me._priceFlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_importButton
        '
        Me._importButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._importButton.Image = CType(resources.GetObject("_importButton.Image"), System.Drawing.Image)
        Me._importButton.Location = New System.Drawing.Point(17, 510)
        Me._importButton.Name = "_importButton"
        Me._importButton.Size = New System.Drawing.Size(40, 40)
        Me._importButton.TabIndex = 10
        Me._importButton.Tag = ""
        Me._importButton.UseVisualStyleBackColor = True
        '
        '_exportButton
        '
        Me._exportButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._exportButton.Image = CType(resources.GetObject("_exportButton.Image"), System.Drawing.Image)
        Me._exportButton.Location = New System.Drawing.Point(72, 510)
        Me._exportButton.Name = "_exportButton"
        Me._exportButton.Size = New System.Drawing.Size(40, 40)
        Me._exportButton.TabIndex = 11
        Me._exportButton.Tag = ""
        Me._exportButton.UseVisualStyleBackColor = True
        '
        '_saveButton
        '
        Me._saveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._saveButton.Location = New System.Drawing.Point(761, 543)
        Me._saveButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._saveButton.Name = "_saveButton"
        Me._saveButton.Size = New System.Drawing.Size(75, 23)
        Me._saveButton.TabIndex = 12
        Me._saveButton.Tag = "D0010F0007"
        Me._saveButton.Text = "OK"
        Me._saveButton.UseVisualStyleBackColor = True
        '
        '_priceFlexGrid
        '
        Me._priceFlexGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._priceFlexGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me._priceFlexGrid.ColumnInfo = resources.GetString("_priceFlexGrid.ColumnInfo")
        Me._priceFlexGrid.EditOptions = CType(40, C1.Win.C1FlexGrid.EditFlags)
        Me._priceFlexGrid.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._priceFlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._priceFlexGrid.Location = New System.Drawing.Point(12, 108)
        Me._priceFlexGrid.Name = "_priceFlexGrid"
        Me._priceFlexGrid.Rows.Count = 3
        Me._priceFlexGrid.Rows.DefaultSize = 18
        Me._priceFlexGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me._priceFlexGrid.Size = New System.Drawing.Size(915, 396)
        Me._priceFlexGrid.StyleInfo = resources.GetString("_priceFlexGrid.StyleInfo")
        Me._priceFlexGrid.TabIndex = 9
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(852, 543)
        Me._cancelButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 13
        Me._cancelButton.Tag = "D0026F0016"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_accessoriesRadioButton
        '
        Me._accessoriesRadioButton.AutoSize = True
        Me._accessoriesRadioButton.Location = New System.Drawing.Point(560, 47)
        Me._accessoriesRadioButton.Margin = New System.Windows.Forms.Padding(0)
        Me._accessoriesRadioButton.Name = "_accessoriesRadioButton"
        Me._accessoriesRadioButton.Size = New System.Drawing.Size(93, 19)
        Me._accessoriesRadioButton.TabIndex = 12
        Me._accessoriesRadioButton.TabStop = True
        Me._accessoriesRadioButton.Tag = "D0026F0006"
        Me._accessoriesRadioButton.Text = "Accessories"
        Me._accessoriesRadioButton.UseVisualStyleBackColor = True
        '
        '_unitRadioButton
        '
        Me._unitRadioButton.AutoSize = True
        Me._unitRadioButton.Location = New System.Drawing.Point(560, 28)
        Me._unitRadioButton.Margin = New System.Windows.Forms.Padding(0)
        Me._unitRadioButton.Name = "_unitRadioButton"
        Me._unitRadioButton.Size = New System.Drawing.Size(132, 19)
        Me._unitRadioButton.TabIndex = 11
        Me._unitRadioButton.TabStop = True
        Me._unitRadioButton.Tag = "D0026F0005"
        Me._unitRadioButton.Text = "Indoor/Outdoor Unit"
        Me._unitRadioButton.UseVisualStyleBackColor = True
        '
        '_showAllRadioButton
        '
        Me._showAllRadioButton.AutoSize = True
        Me._showAllRadioButton.Location = New System.Drawing.Point(560, 9)
        Me._showAllRadioButton.Margin = New System.Windows.Forms.Padding(0)
        Me._showAllRadioButton.Name = "_showAllRadioButton"
        Me._showAllRadioButton.Size = New System.Drawing.Size(71, 19)
        Me._showAllRadioButton.TabIndex = 3
        Me._showAllRadioButton.TabStop = True
        Me._showAllRadioButton.Tag = "D0026F0004"
        Me._showAllRadioButton.Text = "Show All"
        Me._showAllRadioButton.UseVisualStyleBackColor = True
        '
        '_zeroAllButton
        '
        Me._zeroAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._zeroAllButton.Location = New System.Drawing.Point(737, 78)
        Me._zeroAllButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._zeroAllButton.Name = "_zeroAllButton"
        Me._zeroAllButton.Size = New System.Drawing.Size(190, 23)
        Me._zeroAllButton.TabIndex = 8
        Me._zeroAllButton.Tag = "D0026F0011"
        Me._zeroAllButton.Text = "Zero ALL prices"
        Me._zeroAllButton.UseVisualStyleBackColor = True
        '
        '_resetAllButton
        '
        Me._resetAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._resetAllButton.Location = New System.Drawing.Point(540, 78)
        Me._resetAllButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._resetAllButton.Name = "_resetAllButton"
        Me._resetAllButton.Size = New System.Drawing.Size(190, 23)
        Me._resetAllButton.TabIndex = 7
        Me._resetAllButton.Tag = "D0026F0010"
        Me._resetAllButton.Text = "Reset ALL pices to default"
        Me._resetAllButton.UseVisualStyleBackColor = True
        '
        '_resetPriceButton
        '
        Me._resetPriceButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._resetPriceButton.Location = New System.Drawing.Point(351, 78)
        Me._resetPriceButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._resetPriceButton.Name = "_resetPriceButton"
        Me._resetPriceButton.Size = New System.Drawing.Size(182, 23)
        Me._resetPriceButton.TabIndex = 6
        Me._resetPriceButton.Tag = "D0026F0009"
        Me._resetPriceButton.Text = "Reset price to default"
        Me._resetPriceButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me._resetPriceButton.UseVisualStyleBackColor = True
        '
        '_clientDbButton
        '
        Me._clientDbButton.Image = CType(resources.GetObject("_clientDbButton.Image"), System.Drawing.Image)
        Me._clientDbButton.Location = New System.Drawing.Point(390, 27)
        Me._clientDbButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._clientDbButton.Name = "_clientDbButton"
        Me._clientDbButton.Size = New System.Drawing.Size(142, 23)
        Me._clientDbButton.TabIndex = 2
        Me._clientDbButton.Tag = "D0026F0003"
        Me._clientDbButton.Text = "Client Database"
        Me._clientDbButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me._clientDbButton.UseVisualStyleBackColor = True
        '
        '_clearButton
        '
        Me._clearButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._clearButton.Location = New System.Drawing.Point(257, 78)
        Me._clearButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._clearButton.Name = "_clearButton"
        Me._clearButton.Size = New System.Drawing.Size(87, 23)
        Me._clearButton.TabIndex = 5
        Me._clearButton.Tag = "D0026F0008"
        Me._clearButton.Text = "Clear"
        Me._clearButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 15)
        Me.Label2.TabIndex = 4
        Me.Label2.Tag = "D0026F0007"
        Me.Label2.Text = "Search"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 15)
        Me.Label1.TabIndex = 3
        Me.Label1.Tag = "D0026F0001"
        Me.Label1.Text = "Client"
        '
        '_searchTextBox
        '
        Me._searchTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._searchTextBox.Location = New System.Drawing.Point(17, 79)
        Me._searchTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._searchTextBox.Name = "_searchTextBox"
        Me._searchTextBox.Size = New System.Drawing.Size(234, 21)
        Me._searchTextBox.TabIndex = 4
        '
        '_clientComboBox
        '
        Me._clientComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._clientComboBox.FormattingEnabled = True
        Me._clientComboBox.Location = New System.Drawing.Point(17, 27)
        Me._clientComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._clientComboBox.Name = "_clientComboBox"
        Me._clientComboBox.Size = New System.Drawing.Size(366, 23)
        Me._clientComboBox.TabIndex = 1
        Me._clientComboBox.Tag = ""
        '
        '_toolTip
        '
        Me._toolTip.AutomaticDelay = 0
        Me._toolTip.AutoPopDelay = 3000
        Me._toolTip.InitialDelay = 100
        Me._toolTip.ReshowDelay = 20
        '
        'colorSampleLabel
        '
        Me.colorSampleLabel.AutoSize = True
        Me.colorSampleLabel.Location = New System.Drawing.Point(145, 509)
        Me.colorSampleLabel.Name = "colorSampleLabel"
        Me.colorSampleLabel.Size = New System.Drawing.Size(40, 15)
        Me.colorSampleLabel.TabIndex = 14
        Me.colorSampleLabel.Text = "           "
        '
        'colorDescriptionLabel
        '
        Me.colorDescriptionLabel.AutoSize = True
        Me.colorDescriptionLabel.Location = New System.Drawing.Point(190, 509)
        Me.colorDescriptionLabel.Name = "colorDescriptionLabel"
        Me.colorDescriptionLabel.Size = New System.Drawing.Size(223, 15)
        Me.colorDescriptionLabel.TabIndex = 15
        Me.colorDescriptionLabel.Tag = "D0026F0018"
        Me.colorDescriptionLabel.Text = "Client price differs from default price list"
        '
        '_importLabel
        '
        Me._importLabel.AutoSize = True
        Me._importLabel.Location = New System.Drawing.Point(16, 553)
        Me._importLabel.Name = "_importLabel"
        Me._importLabel.Size = New System.Drawing.Size(42, 15)
        Me._importLabel.TabIndex = 16
        Me._importLabel.Tag = "D0001F0027"
        Me._importLabel.Text = "Import"
        '
        '_exportLabel
        '
        Me._exportLabel.AutoSize = True
        Me._exportLabel.Location = New System.Drawing.Point(71, 553)
        Me._exportLabel.Name = "_exportLabel"
        Me._exportLabel.Size = New System.Drawing.Size(41, 15)
        Me._exportLabel.TabIndex = 17
        Me._exportLabel.Tag = "D0001F0023"
        Me._exportLabel.Text = "Export"
        '
        'UnitPricing
        '
        Me.AcceptButton = Me._saveButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(939, 576)
        Me.Controls.Add(Me._exportLabel)
        Me.Controls.Add(Me._importLabel)
        Me.Controls.Add(Me.colorDescriptionLabel)
        Me.Controls.Add(Me.colorSampleLabel)
        Me.Controls.Add(Me._importButton)
        Me.Controls.Add(Me._exportButton)
        Me.Controls.Add(Me._saveButton)
        Me.Controls.Add(Me._priceFlexGrid)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._accessoriesRadioButton)
        Me.Controls.Add(Me._unitRadioButton)
        Me.Controls.Add(Me._showAllRadioButton)
        Me.Controls.Add(Me._zeroAllButton)
        Me.Controls.Add(Me._resetAllButton)
        Me.Controls.Add(Me._resetPriceButton)
        Me.Controls.Add(Me._clientDbButton)
        Me.Controls.Add(Me._clearButton)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me._searchTextBox)
        Me.Controls.Add(Me._clientComboBox)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UnitPricing"
        Me.ShowIcon = True
        Me.Text = "UnitPricing"
        CType(Me._priceFlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _clientComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _searchTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents _clearButton As System.Windows.Forms.Button
    Friend WithEvents _clientDbButton As System.Windows.Forms.Button
    Friend WithEvents _resetPriceButton As System.Windows.Forms.Button
    Friend WithEvents _resetAllButton As System.Windows.Forms.Button
    Friend WithEvents _zeroAllButton As System.Windows.Forms.Button
    Friend WithEvents _showAllRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _unitRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _accessoriesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _priceFlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _saveButton As System.Windows.Forms.Button
    Friend WithEvents _exportButton As System.Windows.Forms.Button
    Friend WithEvents _importButton As System.Windows.Forms.Button
    Friend WithEvents _toolTip As System.Windows.Forms.ToolTip
    Friend WithEvents colorSampleLabel As System.Windows.Forms.Label
    Friend WithEvents colorDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents _importLabel As System.Windows.Forms.Label
    Friend WithEvents _exportLabel As System.Windows.Forms.Label
End Class
