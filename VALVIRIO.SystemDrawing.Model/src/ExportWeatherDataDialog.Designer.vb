<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportWeatherDataDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportWeatherDataDialog))
        Me._outputSettingLabel = New System.Windows.Forms.Label()
        Me._CountryLabel = New System.Windows.Forms.Label()
        Me._CityLabel = New System.Windows.Forms.Label()
        Me._toolStrip1 = New System.Windows.Forms.ToolStrip()
        Me._specifyFolderToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me._exportToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me._outputFolderNameLabel = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me._specifyFolderButton = New System.Windows.Forms.Button()
        Me._folderNameTextBox = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me._resetToDefaultsButton = New System.Windows.Forms.Button()
        Me._outputSettingComboBox = New System.Windows.Forms.ComboBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me._countryComboBox = New System.Windows.Forms.ComboBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me._cityComboBox = New System.Windows.Forms.ComboBox()
        Me._closeButton = New System.Windows.Forms.Button()
        Me._exportButton = New System.Windows.Forms.Button()
        Me._exportingLabel = New System.Windows.Forms.Label()
        Me._progressBar = New System.Windows.Forms.ProgressBar()
        Me._toolStrip1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.SuspendLayout()
        '
        '_outputSettingLabel
        '
        Me._outputSettingLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._outputSettingLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._outputSettingLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outputSettingLabel.Location = New System.Drawing.Point(3, 0)
        Me._outputSettingLabel.Name = "_outputSettingLabel"
        Me._outputSettingLabel.Size = New System.Drawing.Size(141, 34)
        Me._outputSettingLabel.TabIndex = 0
        Me._outputSettingLabel.Tag = "D0120F0001"
        Me._outputSettingLabel.Text = "Output Setting"
        Me._outputSettingLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_CountryLabel
        '
        Me._CountryLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._CountryLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._CountryLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._CountryLabel.Location = New System.Drawing.Point(3, 34)
        Me._CountryLabel.Name = "_CountryLabel"
        Me._CountryLabel.Size = New System.Drawing.Size(141, 34)
        Me._CountryLabel.TabIndex = 2
        Me._CountryLabel.Tag = "D0025F0013"
        Me._CountryLabel.Text = "Country"
        Me._CountryLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_CityLabel
        '
        Me._CityLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._CityLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._CityLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._CityLabel.Location = New System.Drawing.Point(3, 68)
        Me._CityLabel.Name = "_CityLabel"
        Me._CityLabel.Size = New System.Drawing.Size(141, 34)
        Me._CityLabel.TabIndex = 3
        Me._CityLabel.Tag = "D0066F0003"
        Me._CityLabel.Text = "City"
        Me._CityLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_toolStrip1
        '
        Me._toolStrip1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._toolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me._toolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._specifyFolderToolStripButton, Me._exportToolStripButton})
        Me._toolStrip1.Location = New System.Drawing.Point(6, 152)
        Me._toolStrip1.Name = "_toolStrip1"
        Me._toolStrip1.Size = New System.Drawing.Size(177, 25)
        Me._toolStrip1.TabIndex = 3
        Me._toolStrip1.Text = "ToolStrip1"
        '
        '_specifyFolderToolStripButton
        '
        Me._specifyFolderToolStripButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._specifyFolderToolStripButton.Image = CType(resources.GetObject("_specifyFolderToolStripButton.Image"), System.Drawing.Image)
        Me._specifyFolderToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._specifyFolderToolStripButton.Name = "_specifyFolderToolStripButton"
        Me._specifyFolderToolStripButton.Size = New System.Drawing.Size(104, 22)
        Me._specifyFolderToolStripButton.Text = "Specify Folder"
        '
        '_exportToolStripButton
        '
        Me._exportToolStripButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._exportToolStripButton.Image = CType(resources.GetObject("_exportToolStripButton.Image"), System.Drawing.Image)
        Me._exportToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._exportToolStripButton.Name = "_exportToolStripButton"
        Me._exportToolStripButton.Size = New System.Drawing.Size(61, 22)
        Me._exportToolStripButton.Text = "Export"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 75.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel5, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(613, 144)
        Me.TableLayoutPanel1.TabIndex = 4
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me._outputFolderNameLabel, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me._outputSettingLabel, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me._CountryLabel, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me._CityLabel, 0, 2)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 4
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(147, 138)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        '_outputFolderNameLabel
        '
        Me._outputFolderNameLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._outputFolderNameLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._outputFolderNameLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outputFolderNameLabel.Location = New System.Drawing.Point(3, 102)
        Me._outputFolderNameLabel.Name = "_outputFolderNameLabel"
        Me._outputFolderNameLabel.Size = New System.Drawing.Size(141, 36)
        Me._outputFolderNameLabel.TabIndex = 4
        Me._outputFolderNameLabel.Tag = "D0120F0002"
        Me._outputFolderNameLabel.Text = "Export Folder Name"
        Me._outputFolderNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.TableLayoutPanel3)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(156, 3)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(454, 138)
        Me.Panel5.TabIndex = 1
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.Panel1, 0, 3)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel2, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel3, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel4, 0, 2)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 4
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(454, 138)
        Me.TableLayoutPanel3.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me._specifyFolderButton)
        Me.Panel1.Controls.Add(Me._folderNameTextBox)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 105)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(448, 30)
        Me.Panel1.TabIndex = 3
        '
        '_specifyFolderButton
        '
        Me._specifyFolderButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._specifyFolderButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._specifyFolderButton.Location = New System.Drawing.Point(417, 5)
        Me._specifyFolderButton.Name = "_specifyFolderButton"
        Me._specifyFolderButton.Size = New System.Drawing.Size(28, 21)
        Me._specifyFolderButton.TabIndex = 5
        Me._specifyFolderButton.Text = "..."
        Me._specifyFolderButton.UseVisualStyleBackColor = True
        '
        '_folderNameTextBox
        '
        Me._folderNameTextBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._folderNameTextBox.Location = New System.Drawing.Point(3, 5)
        Me._folderNameTextBox.MaxLength = 128
        Me._folderNameTextBox.Name = "_folderNameTextBox"
        Me._folderNameTextBox.Size = New System.Drawing.Size(411, 20)
        Me._folderNameTextBox.TabIndex = 3
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.TableLayoutPanel4)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(448, 28)
        Me.Panel2.TabIndex = 4
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 2
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TableLayoutPanel4.Controls.Add(Me._resetToDefaultsButton, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me._outputSettingComboBox, 0, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(448, 28)
        Me.TableLayoutPanel4.TabIndex = 9
        '
        '_resetToDefaultsButton
        '
        Me._resetToDefaultsButton.Dock = System.Windows.Forms.DockStyle.Right
        Me._resetToDefaultsButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._resetToDefaultsButton.Location = New System.Drawing.Point(332, 3)
        Me._resetToDefaultsButton.Name = "_resetToDefaultsButton"
        Me._resetToDefaultsButton.Size = New System.Drawing.Size(113, 22)
        Me._resetToDefaultsButton.TabIndex = 4
        Me._resetToDefaultsButton.Tag = "D0119F0002"
        Me._resetToDefaultsButton.Text = "Reset to defaults"
        Me._resetToDefaultsButton.UseVisualStyleBackColor = True
        '
        '_outputSettingComboBox
        '
        Me._outputSettingComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._outputSettingComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._outputSettingComboBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._outputSettingComboBox.FormattingEnabled = True
        Me._outputSettingComboBox.Location = New System.Drawing.Point(4, 4)
        Me._outputSettingComboBox.Margin = New System.Windows.Forms.Padding(4)
        Me._outputSettingComboBox.Name = "_outputSettingComboBox"
        Me._outputSettingComboBox.Size = New System.Drawing.Size(260, 23)
        Me._outputSettingComboBox.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.TableLayoutPanel5)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 37)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(448, 28)
        Me.Panel3.TabIndex = 5
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 2
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TableLayoutPanel5.Controls.Add(Me._countryComboBox, 0, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(448, 28)
        Me.TableLayoutPanel5.TabIndex = 10
        '
        '_countryComboBox
        '
        Me._countryComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._countryComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._countryComboBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._countryComboBox.FormattingEnabled = True
        Me._countryComboBox.Location = New System.Drawing.Point(4, 4)
        Me._countryComboBox.Margin = New System.Windows.Forms.Padding(4)
        Me._countryComboBox.Name = "_countryComboBox"
        Me._countryComboBox.Size = New System.Drawing.Size(260, 23)
        Me._countryComboBox.TabIndex = 1
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.TableLayoutPanel6)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(3, 71)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(448, 28)
        Me.Panel4.TabIndex = 6
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 2
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TableLayoutPanel6.Controls.Add(Me._cityComboBox, 0, 0)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 1
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(448, 28)
        Me.TableLayoutPanel6.TabIndex = 10
        '
        '_cityComboBox
        '
        Me._cityComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._cityComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cityComboBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cityComboBox.FormattingEnabled = True
        Me._cityComboBox.Location = New System.Drawing.Point(4, 4)
        Me._cityComboBox.Margin = New System.Windows.Forms.Padding(4)
        Me._cityComboBox.Name = "_cityComboBox"
        Me._cityComboBox.Size = New System.Drawing.Size(260, 23)
        Me._cityComboBox.TabIndex = 2
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._closeButton.Location = New System.Drawing.Point(526, 152)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(75, 23)
        Me._closeButton.TabIndex = 5
        Me._closeButton.Tag = "D0001F0020"
        Me._closeButton.Text = "Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        '_exportButton
        '
        Me._exportButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._exportButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._exportButton.Location = New System.Drawing.Point(448, 152)
        Me._exportButton.Name = "_exportButton"
        Me._exportButton.Size = New System.Drawing.Size(75, 23)
        Me._exportButton.TabIndex = 6
        Me._exportButton.Tag = "D0001F0023"
        Me._exportButton.Text = "Export"
        Me._exportButton.UseVisualStyleBackColor = True
        '
        '_exportingLabel
        '
        Me._exportingLabel.Location = New System.Drawing.Point(166, 158)
        Me._exportingLabel.Name = "_exportingLabel"
        Me._exportingLabel.Size = New System.Drawing.Size(131, 17)
        Me._exportingLabel.TabIndex = 7
        '
        '_progressBar
        '
        Me._progressBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._progressBar.Location = New System.Drawing.Point(303, 152)
        Me._progressBar.Name = "_progressBar"
        Me._progressBar.Size = New System.Drawing.Size(139, 23)
        Me._progressBar.TabIndex = 8
        Me._progressBar.Visible = False
        '
        'ExportWeatherDataDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(613, 184)
        Me.Controls.Add(Me._progressBar)
        Me.Controls.Add(Me._exportingLabel)
        Me.Controls.Add(Me._exportButton)
        Me.Controls.Add(Me._closeButton)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me._toolStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExportWeatherDataDialog"
        Me.Tag = "D0120F0000"
        Me.Text = "Export Weather Data"
        Me._toolStrip1.ResumeLayout(False)
        Me._toolStrip1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _outputSettingLabel As System.Windows.Forms.Label
    Friend WithEvents _CountryLabel As System.Windows.Forms.Label
    Friend WithEvents _CityLabel As System.Windows.Forms.Label
    Friend WithEvents _toolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _specifyFolderToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _exportToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _outputFolderNameLabel As System.Windows.Forms.Label
    Friend WithEvents _specifyFolderButton As System.Windows.Forms.Button
    Friend WithEvents _countryComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _outputSettingComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _folderNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents _exportButton As System.Windows.Forms.Button
    Friend WithEvents _exportingLabel As System.Windows.Forms.Label
    Friend WithEvents _progressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents _cityComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel5 As Panel
    Friend WithEvents _resetToDefaultsButton As System.Windows.Forms.Button
End Class
