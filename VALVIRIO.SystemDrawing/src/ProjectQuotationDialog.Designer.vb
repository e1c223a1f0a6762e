Partial Class ProjectQuotationDialog
    Inherits DialogBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProjectQuotationDialog))
        Me._totalTextBox = New System.Windows.Forms.TextBox()
        Me._closeButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me._markupNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._addButton = New System.Windows.Forms.Button()
        Me._removeSelectedItemButton = New System.Windows.Forms.Button()
        Me._notesTextBox = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me._revisionTextBox = New System.Windows.Forms.TextBox()
        Me._quoteRegerenceTextBox = New System.Windows.Forms.TextBox()
        Me._quoteNumberTextBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me._quotationTabControl = New System.Windows.Forms.TabControl()
        Me._componetsTabPage = New System.Windows.Forms.TabPage()
        Me._componentsGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._pipeTabPage = New System.Windows.Forms.TabPage()
        Me._pipeGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._refrigerantTabPage = New System.Windows.Forms.TabPage()
        Me._refrigerantGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._customItemTabPage = New System.Windows.Forms.TabPage()
        Me._customGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me._toolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me._getToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me._editToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me._currencyUnitLabel = New System.Windows.Forms.Label()
        Me._notesPanel = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        CType(Me._markupNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._quotationTabControl.SuspendLayout()
        Me._componetsTabPage.SuspendLayout()
        CType(Me._componentsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._pipeTabPage.SuspendLayout()
        CType(Me._pipeGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._refrigerantTabPage.SuspendLayout()
        CType(Me._refrigerantGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._customItemTabPage.SuspendLayout()
        CType(Me._customGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me._notesPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_totalTextBox
        '
        Me._totalTextBox.Location = New System.Drawing.Point(813, 482)
        Me._totalTextBox.Name = "_totalTextBox"
        Me._totalTextBox.ReadOnly = True
        Me._totalTextBox.Size = New System.Drawing.Size(117, 21)
        Me._totalTextBox.TabIndex = 4
        Me._totalTextBox.TabStop = False
        Me._totalTextBox.Text = "0"
        Me._totalTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_closeButton
        '
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Location = New System.Drawing.Point(886, 509)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(75, 25)
        Me._closeButton.TabIndex = 5
        Me._closeButton.Tag = "D0050F0018"
        Me._closeButton.Text = "Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(774, 485)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 15)
        Me.Label1.TabIndex = 3
        Me.Label1.Tag = "D0050F0017"
        Me.Label1.Text = "Total"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me._notesPanel)
        Me.Panel1.Controls.Add(Me._markupNumericUpDown)
        Me.Panel1.Controls.Add(Me._addButton)
        Me.Panel1.Controls.Add(Me._removeSelectedItemButton)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me._revisionTextBox)
        Me.Panel1.Controls.Add(Me._quoteRegerenceTextBox)
        Me.Panel1.Controls.Add(Me._quoteNumberTextBox)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Location = New System.Drawing.Point(0, 25)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(968, 120)
        Me.Panel1.TabIndex = 1
        '
        '_markupNumericUpDown
        '
        Me._markupNumericUpDown.Location = New System.Drawing.Point(321, 34)
        Me._markupNumericUpDown.Minimum = New Decimal(New Integer() {_maxMarkupValue, 0, 0, -2147483648})
        Me._markupNumericUpDown.Name = "_markupNumericUpDown"
        Me._markupNumericUpDown.Size = New System.Drawing.Size(_maxMarkupValue, 21)
        Me._markupNumericUpDown.TabIndex = 7
        Me._markupNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_addButton
        '
        Me._addButton.Location = New System.Drawing.Point(15, 91)
        Me._addButton.Name = "_addButton"
        Me._addButton.Size = New System.Drawing.Size(74, 23)
        Me._addButton.TabIndex = 11
        Me._addButton.Tag = "D0001F0042"
        Me._addButton.Text = "Add"
        Me._addButton.UseVisualStyleBackColor = True
        '
        '_removeSelectedItemButton
        '
        Me._removeSelectedItemButton.Location = New System.Drawing.Point(95, 91)
        Me._removeSelectedItemButton.Name = "_removeSelectedItemButton"
        Me._removeSelectedItemButton.Size = New System.Drawing.Size(156, 23)
        Me._removeSelectedItemButton.TabIndex = 12
        Me._removeSelectedItemButton.Tag = "D0050F0030"
        Me._removeSelectedItemButton.Text = "Remove Selected Item"
        Me._removeSelectedItemButton.UseVisualStyleBackColor = True
        '
        '_notesTextBox
        '
        Me._notesTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._notesTextBox.Location = New System.Drawing.Point(0, 0)
        Me._notesTextBox.Multiline = True
        Me._notesTextBox.Name = "_notesTextBox"
        Me._notesTextBox.Size = New System.Drawing.Size(478, 87)
        Me._notesTextBox.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(474, 7)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 15)
        Me.Label7.TabIndex = 9
        Me.Label7.Tag = "D0050F0019"
        Me.Label7.Text = "Notes"
        '
        '_revisionTextBox
        '
        Me._revisionTextBox.Location = New System.Drawing.Point(321, 7)
        Me._revisionTextBox.MaxLength = 10
        Me._revisionTextBox.Name = "_revisionTextBox"
        Me._revisionTextBox.Size = New System.Drawing.Size(_maxMarkupValue, 21)
        Me._revisionTextBox.TabIndex = 3
        '
        '_quoteRegerenceTextBox
        '
        Me._quoteRegerenceTextBox.Location = New System.Drawing.Point(130, 31)
        Me._quoteRegerenceTextBox.MaxLength = 255
        Me._quoteRegerenceTextBox.Name = "_quoteRegerenceTextBox"
        Me._quoteRegerenceTextBox.Size = New System.Drawing.Size(_maxMarkupValue, 21)
        Me._quoteRegerenceTextBox.TabIndex = 5
        '
        '_quoteNumberTextBox
        '
        Me._quoteNumberTextBox.Location = New System.Drawing.Point(130, 7)
        Me._quoteNumberTextBox.MaxLength = 10
        Me._quoteNumberTextBox.Name = "_quoteNumberTextBox"
        Me._quoteNumberTextBox.Size = New System.Drawing.Size(_maxMarkupValue, 21)
        Me._quoteNumberTextBox.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(427, 34)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(18, 15)
        Me.Label6.TabIndex = 8
        Me.Label6.Tag = "D0050F0022"
        Me.Label6.Text = "%"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(248, 34)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(47, 15)
        Me.Label5.TabIndex = 6
        Me.Label5.Tag = "D0050F0006"
        Me.Label5.Text = "Markup"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(248, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(55, 15)
        Me.Label4.TabIndex = 2
        Me.Label4.Tag = "D0050F0004"
        Me.Label4.Text = "Revision"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 34)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(_maxMarkupValue, 15)
        Me.Label3.TabIndex = 4
        Me.Label3.Tag = "D0050F0005"
        Me.Label3.Text = "Quote Reference"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 15)
        Me.Label2.TabIndex = 0
        Me.Label2.Tag = "D0050F0003"
        Me.Label2.Text = "Quote Number"
        '
        '_quotationTabControl
        '
        Me._quotationTabControl.Controls.Add(Me._componetsTabPage)
        Me._quotationTabControl.Controls.Add(Me._pipeTabPage)
        Me._quotationTabControl.Controls.Add(Me._refrigerantTabPage)
        Me._quotationTabControl.Controls.Add(Me._customItemTabPage)
        Me._quotationTabControl.Location = New System.Drawing.Point(0, 146)
        Me._quotationTabControl.Name = "_quotationTabControl"
        Me._quotationTabControl.SelectedIndex = 0
        Me._quotationTabControl.Size = New System.Drawing.Size(968, 330)
        Me._quotationTabControl.TabIndex = 2
        '
        '_componetsTabPage
        '
        Me._componetsTabPage.AutoScroll = True
        Me._componetsTabPage.Controls.Add(Me._componentsGrid)
        Me._componetsTabPage.Location = New System.Drawing.Point(4, 24)
        Me._componetsTabPage.Name = "_componetsTabPage"
        Me._componetsTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._componetsTabPage.Size = New System.Drawing.Size(960, 302)
        Me._componetsTabPage.TabIndex = 0
        Me._componetsTabPage.Tag = "D0050F0007"
        Me._componetsTabPage.Text = "Components"
        Me._componetsTabPage.UseVisualStyleBackColor = True
        '
        '_componentsGrid
        '
        Me._componentsGrid.ColumnInfo = resources.GetString("_componentsGrid.ColumnInfo")
        Me._componentsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._componentsGrid.EditOptions = CType(63, C1.Win.C1FlexGrid.EditFlags)
        Me._componentsGrid.Location = New System.Drawing.Point(3, 3)
        Me._componentsGrid.Name = "_componentsGrid"
        Me._componentsGrid.Rows.DefaultSize = 18
        Me._componentsGrid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me._componentsGrid.ScrollOptions = CType(1, C1.Win.C1FlexGrid.ScrollFlags)
        Me._componentsGrid.ShowSortPosition = CType(2, C1.Win.C1FlexGrid.ShowSortPositionEnum)
        Me._componentsGrid.Size = New System.Drawing.Size(954, 296)
        Me._componentsGrid.TabIndex = 0
        '
        '_pipeTabPage
        '
        Me._pipeTabPage.Controls.Add(Me._pipeGrid)
        Me._pipeTabPage.Location = New System.Drawing.Point(4, 24)
        Me._pipeTabPage.Name = "_pipeTabPage"
        Me._pipeTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._pipeTabPage.Size = New System.Drawing.Size(960, 302)
        Me._pipeTabPage.TabIndex = 1
        Me._pipeTabPage.Tag = "D0050F0014"
        Me._pipeTabPage.Text = "Pipe"
        Me._pipeTabPage.UseVisualStyleBackColor = True
        '
        '_pipeGrid
        '
        Me._pipeGrid.ColumnInfo = resources.GetString("_pipeGrid.ColumnInfo")
        Me._pipeGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pipeGrid.EditOptions = CType(63, C1.Win.C1FlexGrid.EditFlags)
        Me._pipeGrid.Location = New System.Drawing.Point(3, 3)
        Me._pipeGrid.Name = "_pipeGrid"
        Me._pipeGrid.Rows.DefaultSize = 18
        Me._pipeGrid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me._pipeGrid.ScrollOptions = CType(1, C1.Win.C1FlexGrid.ScrollFlags)
        Me._pipeGrid.ShowSortPosition = CType(2, C1.Win.C1FlexGrid.ShowSortPositionEnum)
        Me._pipeGrid.Size = New System.Drawing.Size(954, 296)
        Me._pipeGrid.TabIndex = 9
        '
        '_refrigerantTabPage
        '
        Me._refrigerantTabPage.Controls.Add(Me._refrigerantGrid)
        Me._refrigerantTabPage.Location = New System.Drawing.Point(4, 24)
        Me._refrigerantTabPage.Name = "_refrigerantTabPage"
        Me._refrigerantTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._refrigerantTabPage.Size = New System.Drawing.Size(960, 302)
        Me._refrigerantTabPage.TabIndex = 2
        Me._refrigerantTabPage.Tag = "D0050F0015"
        Me._refrigerantTabPage.Text = "Refrigerant"
        Me._refrigerantTabPage.UseVisualStyleBackColor = True
        '
        '_refrigerantGrid
        '
        Me._refrigerantGrid.ColumnInfo = resources.GetString("_refrigerantGrid.ColumnInfo")
        Me._refrigerantGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._refrigerantGrid.EditOptions = CType(63, C1.Win.C1FlexGrid.EditFlags)
        Me._refrigerantGrid.Location = New System.Drawing.Point(3, 3)
        Me._refrigerantGrid.Name = "_refrigerantGrid"
        Me._refrigerantGrid.Rows.DefaultSize = 18
        Me._refrigerantGrid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me._refrigerantGrid.ScrollOptions = CType(1, C1.Win.C1FlexGrid.ScrollFlags)
        Me._refrigerantGrid.ShowSortPosition = CType(2, C1.Win.C1FlexGrid.ShowSortPositionEnum)
        Me._refrigerantGrid.Size = New System.Drawing.Size(954, 296)
        Me._refrigerantGrid.TabIndex = 10
        '
        '_customItemTabPage
        '
        Me._customItemTabPage.Controls.Add(Me._customGrid)
        Me._customItemTabPage.Location = New System.Drawing.Point(4, 24)
        Me._customItemTabPage.Name = "_customItemTabPage"
        Me._customItemTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me._customItemTabPage.Size = New System.Drawing.Size(960, 302)
        Me._customItemTabPage.TabIndex = 3
        Me._customItemTabPage.Tag = "D0050F0016"
        Me._customItemTabPage.Text = "Custom Items"
        Me._customItemTabPage.UseVisualStyleBackColor = True
        '
        '_customGrid
        '
        Me._customGrid.ColumnInfo = resources.GetString("_customGrid.ColumnInfo")
        Me._customGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._customGrid.EditOptions = CType(63, C1.Win.C1FlexGrid.EditFlags)
        Me._customGrid.Location = New System.Drawing.Point(3, 3)
        Me._customGrid.Name = "_customGrid"
        Me._customGrid.Rows.DefaultSize = 18
        Me._customGrid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me._customGrid.ScrollOptions = CType(1, C1.Win.C1FlexGrid.ScrollFlags)
        Me._customGrid.ShowSortPosition = CType(2, C1.Win.C1FlexGrid.ShowSortPositionEnum)
        Me._customGrid.Size = New System.Drawing.Size(954, 296)
        Me._customGrid.TabIndex = 9
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._toolStripComboBox, Me._getToolStripButton, Me._editToolStripButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(968, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        '_toolStripComboBox
        '
        Me._toolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._toolStripComboBox.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._toolStripComboBox.Name = "_toolStripComboBox"
        Me._toolStripComboBox.Size = New System.Drawing.Size(240, 25)
        Me._toolStripComboBox.Tag = "D0050F0021"
        '
        '_getToolStripButton
        '
        Me._getToolStripButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._getToolStripButton.Image = CType(resources.GetObject("_getToolStripButton.Image"), System.Drawing.Image)
        Me._getToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._getToolStripButton.Name = "_getToolStripButton"
        Me._getToolStripButton.Size = New System.Drawing.Size(191, 22)
        Me._getToolStripButton.Tag = "D0050F0001"
        Me._getToolStripButton.Text = "Get Prices from Unit Price List"
        '
        '_editToolStripButton
        '
        Me._editToolStripButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._editToolStripButton.Image = CType(resources.GetObject("_editToolStripButton.Image"), System.Drawing.Image)
        Me._editToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._editToolStripButton.Name = "_editToolStripButton"
        Me._editToolStripButton.Size = New System.Drawing.Size(102, 22)
        Me._editToolStripButton.Tag = "D0050F0002"
        Me._editToolStripButton.Text = "Edit Price List"
        '
        '_currencyUnitLabel
        '
        Me._currencyUnitLabel.AutoSize = True
        Me._currencyUnitLabel.Location = New System.Drawing.Point(934, 484)
        Me._currencyUnitLabel.Name = "_currencyUnitLabel"
        Me._currencyUnitLabel.Size = New System.Drawing.Size(0, 15)
        Me._currencyUnitLabel.TabIndex = 6
        '
        '_notesPanel
        '
        Me._notesPanel.Controls.Add(Me._notesTextBox)
        Me._notesPanel.Location = New System.Drawing.Point(477, 25)
        Me._notesPanel.Name = "_notesPanel"
        Me._notesPanel.Size = New System.Drawing.Size(478, 87)
        Me._notesPanel.TabIndex = 10
        '
        'ProjectQuotationDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._closeButton
        Me.ClientSize = New System.Drawing.Size(968, 540)
        Me.Controls.Add(Me._currencyUnitLabel)
        Me.Controls.Add(Me._totalTextBox)
        Me.Controls.Add(Me._closeButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me._quotationTabControl)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProjectQuotationDialog"
        Me.Text = "Quotation"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me._markupNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._quotationTabControl.ResumeLayout(False)
        Me._componetsTabPage.ResumeLayout(False)
        CType(Me._componentsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._pipeTabPage.ResumeLayout(False)
        CType(Me._pipeGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._refrigerantTabPage.ResumeLayout(False)
        CType(Me._refrigerantGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._customItemTabPage.ResumeLayout(False)
        CType(Me._customGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me._notesPanel.ResumeLayout(False)
        Me._notesPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents _quotationTabControl As System.Windows.Forms.TabControl
    Friend WithEvents _componetsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _pipeTabPage As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents _totalTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents _toolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents _refrigerantTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _customItemTabPage As System.Windows.Forms.TabPage
End Class
