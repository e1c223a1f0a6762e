<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportWeatherDataDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportWeatherDataDialog))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me._ImportFileNameLabel = New System.Windows.Forms.Label
        Me._CountryLabel = New System.Windows.Forms.Label
        Me._CityLabel = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel
        Me._cityComboBox = New System.Windows.Forms.ComboBox
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel
        Me._countryComboBox = New System.Windows.Forms.ComboBox
        Me._resetToDefaultsButton = New System.Windows.Forms.Button
        Me.Panel4 = New System.Windows.Forms.Panel
        Me._fileNameTextBox = New System.Windows.Forms.TextBox
        Me._specifyFileButton = New System.Windows.Forms.Button
        Me._importButton = New System.Windows.Forms.Button
        Me._closeButton = New System.Windows.Forms.Button
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me._specifyFileToolStripButton = New System.Windows.Forms.ToolStripButton
        Me._importToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 75.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(549, 110)
        Me.TableLayoutPanel1.TabIndex = 6
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TableLayoutPanel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(131, 104)
        Me.Panel1.TabIndex = 0
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me._ImportFileNameLabel, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me._CountryLabel, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me._CityLabel, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(131, 104)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        '_ImportFileNameLabel
        '
        Me._ImportFileNameLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._ImportFileNameLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ImportFileNameLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ImportFileNameLabel.Location = New System.Drawing.Point(3, 68)
        Me._ImportFileNameLabel.Name = "_ImportFileNameLabel"
        Me._ImportFileNameLabel.Size = New System.Drawing.Size(125, 36)
        Me._ImportFileNameLabel.TabIndex = 4
        Me._ImportFileNameLabel.Tag = "D0119F0001"
        Me._ImportFileNameLabel.Text = "Import File Name"
        Me._ImportFileNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_CountryLabel
        '
        Me._CountryLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._CountryLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._CountryLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._CountryLabel.Location = New System.Drawing.Point(3, 0)
        Me._CountryLabel.Name = "_CountryLabel"
        Me._CountryLabel.Size = New System.Drawing.Size(125, 34)
        Me._CountryLabel.TabIndex = 0
        Me._CountryLabel.Tag = "D0025F0013"
        Me._CountryLabel.Text = "Country"
        Me._CountryLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_CityLabel
        '
        Me._CityLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._CityLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._CityLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._CityLabel.Location = New System.Drawing.Point(3, 34)
        Me._CityLabel.Name = "_CityLabel"
        Me._CityLabel.Size = New System.Drawing.Size(125, 34)
        Me._CityLabel.TabIndex = 2
        Me._CityLabel.Tag = "D0066F0003"
        Me._CityLabel.Text = "City"
        Me._CityLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.TableLayoutPanel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(140, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(406, 104)
        Me.Panel2.TabIndex = 1
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.Panel3, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel4, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel4, 0, 2)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 3
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 34.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(406, 104)
        Me.TableLayoutPanel3.TabIndex = 7
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.TableLayoutPanel5)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 37)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(400, 28)
        Me.Panel3.TabIndex = 7
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 2
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TableLayoutPanel5.Controls.Add(Me._cityComboBox, 0, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(400, 28)
        Me.TableLayoutPanel5.TabIndex = 7
        '
        '_cityComboBox
        '
        Me._cityComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._cityComboBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cityComboBox.FormattingEnabled = True
        Me._cityComboBox.Location = New System.Drawing.Point(4, 4)
        Me._cityComboBox.Margin = New System.Windows.Forms.Padding(4)
        Me._cityComboBox.Name = "_cityComboBox"
        Me._cityComboBox.Size = New System.Drawing.Size(232, 23)
        Me._cityComboBox.TabIndex = 3
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 2
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TableLayoutPanel4.Controls.Add(Me._countryComboBox, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me._resetToDefaultsButton, 1, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(400, 28)
        Me.TableLayoutPanel4.TabIndex = 4
        '
        '_countryComboBox
        '
        Me._countryComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._countryComboBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._countryComboBox.FormattingEnabled = True
        Me._countryComboBox.Location = New System.Drawing.Point(4, 4)
        Me._countryComboBox.Margin = New System.Windows.Forms.Padding(4)
        Me._countryComboBox.Name = "_countryComboBox"
        Me._countryComboBox.Size = New System.Drawing.Size(232, 23)
        Me._countryComboBox.TabIndex = 1
        '
        '_resetToDefaultsButton
        '
        Me._resetToDefaultsButton.Dock = System.Windows.Forms.DockStyle.Right
        Me._resetToDefaultsButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._resetToDefaultsButton.Location = New System.Drawing.Point(284, 3)
        Me._resetToDefaultsButton.Name = "_resetToDefaultsButton"
        Me._resetToDefaultsButton.Size = New System.Drawing.Size(113, 22)
        Me._resetToDefaultsButton.TabIndex = 9
        Me._resetToDefaultsButton.TabStop = False
        Me._resetToDefaultsButton.Tag = "D0119F0002"
        Me._resetToDefaultsButton.Text = "Reset to defaults"
        Me._resetToDefaultsButton.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me._fileNameTextBox)
        Me.Panel4.Controls.Add(Me._specifyFileButton)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(3, 71)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(400, 30)
        Me.Panel4.TabIndex = 8
        '
        '_fileNameTextBox
        '
        Me._fileNameTextBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fileNameTextBox.Location = New System.Drawing.Point(4, 5)
        Me._fileNameTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me._fileNameTextBox.MaxLength = 128
        Me._fileNameTextBox.Name = "_fileNameTextBox"
        Me._fileNameTextBox.Size = New System.Drawing.Size(360, 20)
        Me._fileNameTextBox.TabIndex = 5
        '
        '_specifyFileButton
        '
        Me._specifyFileButton.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me._specifyFileButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._specifyFileButton.Location = New System.Drawing.Point(368, 5)
        Me._specifyFileButton.Name = "_specifyFileButton"
        Me._specifyFileButton.Size = New System.Drawing.Size(26, 21)
        Me._specifyFileButton.TabIndex = 6
        Me._specifyFileButton.Text = "..."
        Me._specifyFileButton.UseVisualStyleBackColor = True
        '
        '_importButton
        '
        Me._importButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._importButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._importButton.Location = New System.Drawing.Point(380, 127)
        Me._importButton.Name = "_importButton"
        Me._importButton.Size = New System.Drawing.Size(75, 23)
        Me._importButton.TabIndex = 7
        Me._importButton.Tag = "D0001F0027"
        Me._importButton.Text = "Import"
        Me._importButton.UseVisualStyleBackColor = True
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._closeButton.Location = New System.Drawing.Point(462, 127)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(75, 23)
        Me._closeButton.TabIndex = 8
        Me._closeButton.Tag = "D0001F0020"
        Me._closeButton.Text = "Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._specifyFileToolStripButton, Me._importToolStripButton, Me.ToolStripButton1})
        Me.ToolStrip1.Location = New System.Drawing.Point(9, 128)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(186, 25)
        Me.ToolStrip1.Stretch = True
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        '_specifyFileToolStripButton
        '
        Me._specifyFileToolStripButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._specifyFileToolStripButton.Image = CType(resources.GetObject("_specifyFileToolStripButton.Image"), System.Drawing.Image)
        Me._specifyFileToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._specifyFileToolStripButton.Name = "_specifyFileToolStripButton"
        Me._specifyFileToolStripButton.Size = New System.Drawing.Size(89, 22)
        Me._specifyFileToolStripButton.Text = "Specify File"
        '
        '_importToolStripButton
        '
        Me._importToolStripButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._importToolStripButton.Image = CType(resources.GetObject("_importToolStripButton.Image"), System.Drawing.Image)
        Me._importToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._importToolStripButton.Name = "_importToolStripButton"
        Me._importToolStripButton.Size = New System.Drawing.Size(62, 22)
        Me._importToolStripButton.Text = "Import"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "ToolStripButton1"
        '
        'ImportWeatherDataDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(549, 162)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me._importButton)
        Me.Controls.Add(Me._closeButton)
        Me.Controls.Add(Me.ToolStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportWeatherDataDialog"
        Me.Tag = "D0119F0000"
        Me.Text = "Import Weather Data"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents _specifyFileToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _importToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents _importButton As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _ImportFileNameLabel As System.Windows.Forms.Label
    Friend WithEvents _CountryLabel As System.Windows.Forms.Label
    Friend WithEvents _CityLabel As System.Windows.Forms.Label
    Friend WithEvents _specifyFileButton As System.Windows.Forms.Button
    Friend WithEvents _fileNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _cityComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _countryComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents _resetToDefaultsButton As System.Windows.Forms.Button
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
End Class
