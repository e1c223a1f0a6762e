<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UserClientData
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserClientData))
        Me._exportLabel = New System.Windows.Forms.Label()
        Me._importLabel = New System.Windows.Forms.Label()
        Me._importButton = New System.Windows.Forms.Button()
        Me._exportButton = New System.Windows.Forms.Button()
        Me._locationDataGrid = New System.Windows.Forms.DataGridView()
        Me.KeyLocations = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._descriptionColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._add1Column = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._towncityColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._telNoColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._companyDataGrid = New System.Windows.Forms.DataGridView()
        Me.KeyCompany = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._companyNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me._userClientToolStrip = New System.Windows.Forms.ToolStrip()
        Me._saveToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me._newToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me._cancelStripButton = New System.Windows.Forms.ToolStripButton()
        Me._deleteToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._closeButton = New System.Windows.Forms.Button()
        Me._locateComboBox = New System.Windows.Forms.ComboBox()
        Me._countryComboBox = New System.Windows.Forms.ComboBox()
        Me._mailTextBox = New System.Windows.Forms.TextBox()
        Me._telNoTextBox = New System.Windows.Forms.TextBox()
        Me._contactTextBox = New System.Windows.Forms.TextBox()
        Me._postCodeTextBox = New System.Windows.Forms.TextBox()
        Me._countyTextBox = New System.Windows.Forms.TextBox()
        Me._townCityTextBox = New System.Windows.Forms.TextBox()
        Me._add3TextBox = New System.Windows.Forms.TextBox()
        Me._add2TextBox = New System.Windows.Forms.TextBox()
        Me._add1TextBox = New System.Windows.Forms.TextBox()
        Me._companyNameTextBox = New System.Windows.Forms.TextBox()
        CType(Me._locationDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._companyDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._userClientToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        '_exportLabel
        '
        Me._exportLabel.AutoSize = True
        Me._exportLabel.Location = New System.Drawing.Point(72, 614)
        Me._exportLabel.Name = "_exportLabel"
        Me._exportLabel.Size = New System.Drawing.Size(41, 15)
        Me._exportLabel.TabIndex = 41
        Me._exportLabel.Tag = "D0001F0023"
        Me._exportLabel.Text = "Export"
        '
        '_importLabel
        '
        Me._importLabel.AutoSize = True
        Me._importLabel.Location = New System.Drawing.Point(10, 615)
        Me._importLabel.Name = "_importLabel"
        Me._importLabel.Size = New System.Drawing.Size(42, 15)
        Me._importLabel.TabIndex = 40
        Me._importLabel.Tag = "D0001F0027"
        Me._importLabel.Text = "Import"
        '
        '_importButton
        '
        Me._importButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._importButton.Image = CType(resources.GetObject("_importButton.Image"), System.Drawing.Image)
        Me._importButton.Location = New System.Drawing.Point(12, 574)
        Me._importButton.Name = "_importButton"
        Me._importButton.Size = New System.Drawing.Size(40, 40)
        Me._importButton.TabIndex = 38
        Me._importButton.UseVisualStyleBackColor = True
        '
        '_exportButton
        '
        Me._exportButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._exportButton.Image = CType(resources.GetObject("_exportButton.Image"), System.Drawing.Image)
        Me._exportButton.Location = New System.Drawing.Point(75, 574)
        Me._exportButton.Name = "_exportButton"
        Me._exportButton.Size = New System.Drawing.Size(40, 40)
        Me._exportButton.TabIndex = 39
        Me._exportButton.UseVisualStyleBackColor = True
        '
        '_locationDataGrid
        '
        Me._locationDataGrid.AllowUserToAddRows = False
        Me._locationDataGrid.AllowUserToDeleteRows = False
        Me._locationDataGrid.AllowUserToOrderColumns = True
        Me._locationDataGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me._locationDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me._locationDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.KeyLocations, Me._descriptionColumn, Me._add1Column, Me._towncityColumn, Me._telNoColumn})
        Me._locationDataGrid.Location = New System.Drawing.Point(297, 401)
        Me._locationDataGrid.Margin = New System.Windows.Forms.Padding(9, 3, 3, 3)
        Me._locationDataGrid.Name = "_locationDataGrid"
        Me._locationDataGrid.RowTemplate.Height = 21
        Me._locationDataGrid.Size = New System.Drawing.Size(662, 167)
        Me._locationDataGrid.TabIndex = 14
        '
        'KeyLocations
        '
        Me.KeyLocations.HeaderText = "Key"
        Me.KeyLocations.Name = "KeyLocations"
        Me.KeyLocations.ReadOnly = True
        Me.KeyLocations.Visible = False
        '
        '_descriptionColumn
        '
        Me._descriptionColumn.HeaderText = "Description"
        Me._descriptionColumn.Name = "_descriptionColumn"
        Me._descriptionColumn.Width = 200
        '
        '_add1Column
        '
        Me._add1Column.HeaderText = "Add1"
        Me._add1Column.Name = "_add1Column"
        Me._add1Column.Width = 160
        '
        '_towncityColumn
        '
        Me._towncityColumn.HeaderText = "Town/City"
        Me._towncityColumn.Name = "_towncityColumn"
        Me._towncityColumn.Width = 120
        '
        '_telNoColumn
        '
        Me._telNoColumn.HeaderText = "Tel No"
        Me._telNoColumn.Name = "_telNoColumn"
        Me._telNoColumn.Width = 120
        '
        '_companyDataGrid
        '
        Me._companyDataGrid.AllowUserToAddRows = False
        Me._companyDataGrid.AllowUserToDeleteRows = False
        Me._companyDataGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._companyDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me._companyDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.KeyCompany, Me._companyNameColumn})
        Me._companyDataGrid.Location = New System.Drawing.Point(12, 28)
        Me._companyDataGrid.Name = "_companyDataGrid"
        Me._companyDataGrid.ReadOnly = True
        Me._companyDataGrid.RowTemplate.Height = 21
        Me._companyDataGrid.Size = New System.Drawing.Size(274, 540)
        Me._companyDataGrid.TabIndex = 1
        '
        'KeyCompany
        '
        Me.KeyCompany.HeaderText = "Key"
        Me.KeyCompany.Name = "KeyCompany"
        Me.KeyCompany.ReadOnly = True
        Me.KeyCompany.Visible = False
        '
        '_companyNameColumn
        '
        Me._companyNameColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me._companyNameColumn.HeaderText = "CompanyName"
        Me._companyNameColumn.Name = "_companyNameColumn"
        Me._companyNameColumn.ReadOnly = True
        Me._companyNameColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        '_userClientToolStrip
        '
        Me._userClientToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._saveToolStripButton, Me._newToolStripButton, Me._cancelStripButton, Me._deleteToolStripButton})
        Me._userClientToolStrip.Location = New System.Drawing.Point(0, 0)
        Me._userClientToolStrip.Name = "_userClientToolStrip"
        Me._userClientToolStrip.Size = New System.Drawing.Size(971, 25)
        Me._userClientToolStrip.TabIndex = 37
        Me._userClientToolStrip.Text = "ToolStrip2"
        '
        '_saveToolStripButton
        '
        Me._saveToolStripButton.Image = CType(resources.GetObject("_saveToolStripButton.Image"), System.Drawing.Image)
        Me._saveToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._saveToolStripButton.Name = "_saveToolStripButton"
        Me._saveToolStripButton.Size = New System.Drawing.Size(51, 22)
        Me._saveToolStripButton.Tag = "D0025F0001"
        Me._saveToolStripButton.Text = "Save"
        '
        '_newToolStripButton
        '
        Me._newToolStripButton.Image = CType(resources.GetObject("_newToolStripButton.Image"), System.Drawing.Image)
        Me._newToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._newToolStripButton.Name = "_newToolStripButton"
        Me._newToolStripButton.Size = New System.Drawing.Size(51, 22)
        Me._newToolStripButton.Tag = "D0025F0002"
        Me._newToolStripButton.Text = "New"
        '
        '_cancelStripButton
        '
        Me._cancelStripButton.Image = CType(resources.GetObject("_cancelStripButton.Image"), System.Drawing.Image)
        Me._cancelStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._cancelStripButton.Name = "_cancelStripButton"
        Me._cancelStripButton.Size = New System.Drawing.Size(62, 22)
        Me._cancelStripButton.Tag = "D0025F0003"
        Me._cancelStripButton.Text = "Cancel"
        '
        '_deleteToolStripButton
        '
        Me._deleteToolStripButton.Image = CType(resources.GetObject("_deleteToolStripButton.Image"), System.Drawing.Image)
        Me._deleteToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me._deleteToolStripButton.Name = "_deleteToolStripButton"
        Me._deleteToolStripButton.Size = New System.Drawing.Size(60, 22)
        Me._deleteToolStripButton.Tag = "D0025F0004"
        Me._deleteToolStripButton.Text = "Delete"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(300, 374)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(92, 15)
        Me.Label12.TabIndex = 34
        Me.Label12.Tag = "D0025F0017"
        Me.Label12.Text = "Locations/Sites"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(300, 332)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(39, 15)
        Me.Label11.TabIndex = 33
        Me.Label11.Tag = "D0025F0016"
        Me.Label11.Text = "Email"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(300, 302)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(42, 15)
        Me.Label10.TabIndex = 32
        Me.Label10.Tag = "D0025F0015"
        Me.Label10.Text = "Tel No"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(300, 272)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(49, 15)
        Me.Label9.TabIndex = 31
        Me.Label9.Tag = "D0025F0014"
        Me.Label9.Text = "Contact"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(300, 242)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(49, 15)
        Me.Label8.TabIndex = 30
        Me.Label8.Tag = "D0025F0013"
        Me.Label8.Text = "Country"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(300, 212)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(65, 15)
        Me.Label7.TabIndex = 29
        Me.Label7.Tag = "D0025F0012"
        Me.Label7.Text = "Post Code"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(300, 182)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(45, 15)
        Me.Label6.TabIndex = 28
        Me.Label6.Tag = "D0025F0011"
        Me.Label6.Text = "County"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(300, 152)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 15)
        Me.Label5.TabIndex = 27
        Me.Label5.Tag = "D0025F0010"
        Me.Label5.Text = "Town/City"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(300, 122)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 15)
        Me.Label4.TabIndex = 26
        Me.Label4.Tag = "D0025F0009"
        Me.Label4.Text = "Add3"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(300, 92)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 15)
        Me.Label3.TabIndex = 25
        Me.Label3.Tag = "D0025F0008"
        Me.Label3.Text = "Add2"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(300, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 15)
        Me.Label2.TabIndex = 24
        Me.Label2.Tag = "D0025F0007"
        Me.Label2.Text = "Add1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(300, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 15)
        Me.Label1.TabIndex = 23
        Me.Label1.Tag = "D0025F0006"
        Me.Label1.Text = "Company Name"
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Location = New System.Drawing.Point(884, 608)
        Me._closeButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(75, 23)
        Me._closeButton.TabIndex = 15
        Me._closeButton.Tag = "D0025F0022"
        Me._closeButton.Text = "Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        '_locateComboBox
        '
        Me._locateComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._locateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._locateComboBox.FormattingEnabled = True
        Me._locateComboBox.Location = New System.Drawing.Point(819, 371)
        Me._locateComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._locateComboBox.Name = "_locateComboBox"
        Me._locateComboBox.Size = New System.Drawing.Size(140, 23)
        Me._locateComboBox.TabIndex = 13
        '
        '_countryComboBox
        '
        Me._countryComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._countryComboBox.FormattingEnabled = True
        Me._countryComboBox.Location = New System.Drawing.Point(426, 239)
        Me._countryComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._countryComboBox.Name = "_countryComboBox"
        Me._countryComboBox.Size = New System.Drawing.Size(278, 23)
        Me._countryComboBox.TabIndex = 9
        '
        '_mailTextBox
        '
        Me._mailTextBox.Location = New System.Drawing.Point(426, 329)
        Me._mailTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._mailTextBox.Name = "_mailTextBox"
        Me._mailTextBox.Size = New System.Drawing.Size(278, 21)
        Me._mailTextBox.TabIndex = 12
        '
        '_telNoTextBox
        '
        Me._telNoTextBox.Location = New System.Drawing.Point(426, 299)
        Me._telNoTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._telNoTextBox.Name = "_telNoTextBox"
        Me._telNoTextBox.Size = New System.Drawing.Size(278, 21)
        Me._telNoTextBox.TabIndex = 11
        '
        '_contactTextBox
        '
        Me._contactTextBox.Location = New System.Drawing.Point(426, 269)
        Me._contactTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._contactTextBox.Name = "_contactTextBox"
        Me._contactTextBox.Size = New System.Drawing.Size(278, 21)
        Me._contactTextBox.TabIndex = 10
        '
        '_postCodeTextBox
        '
        Me._postCodeTextBox.Location = New System.Drawing.Point(426, 209)
        Me._postCodeTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._postCodeTextBox.Name = "_postCodeTextBox"
        Me._postCodeTextBox.Size = New System.Drawing.Size(116, 21)
        Me._postCodeTextBox.TabIndex = 8
        '
        '_countyTextBox
        '
        Me._countyTextBox.Location = New System.Drawing.Point(426, 179)
        Me._countyTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._countyTextBox.Name = "_countyTextBox"
        Me._countyTextBox.Size = New System.Drawing.Size(238, 21)
        Me._countyTextBox.TabIndex = 7
        '
        '_townCityTextBox
        '
        Me._townCityTextBox.Location = New System.Drawing.Point(426, 149)
        Me._townCityTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._townCityTextBox.Name = "_townCityTextBox"
        Me._townCityTextBox.Size = New System.Drawing.Size(238, 21)
        Me._townCityTextBox.TabIndex = 6
        '
        '_add3TextBox
        '
        Me._add3TextBox.Location = New System.Drawing.Point(426, 119)
        Me._add3TextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._add3TextBox.Name = "_add3TextBox"
        Me._add3TextBox.Size = New System.Drawing.Size(238, 21)
        Me._add3TextBox.TabIndex = 5
        '
        '_add2TextBox
        '
        Me._add2TextBox.Location = New System.Drawing.Point(426, 89)
        Me._add2TextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._add2TextBox.Name = "_add2TextBox"
        Me._add2TextBox.Size = New System.Drawing.Size(238, 21)
        Me._add2TextBox.TabIndex = 4
        '
        '_add1TextBox
        '
        Me._add1TextBox.Location = New System.Drawing.Point(426, 59)
        Me._add1TextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._add1TextBox.Name = "_add1TextBox"
        Me._add1TextBox.Size = New System.Drawing.Size(238, 21)
        Me._add1TextBox.TabIndex = 3
        '
        '_companyNameTextBox
        '
        Me._companyNameTextBox.Location = New System.Drawing.Point(426, 29)
        Me._companyNameTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._companyNameTextBox.Name = "_companyNameTextBox"
        Me._companyNameTextBox.Size = New System.Drawing.Size(278, 21)
        Me._companyNameTextBox.TabIndex = 2
        '
        'UserClientData
        '
        Me.AcceptButton = Me._closeButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._closeButton
        Me.ClientSize = New System.Drawing.Size(971, 639)
        Me.Controls.Add(Me._locateComboBox)
        Me.Controls.Add(Me._mailTextBox)
        Me.Controls.Add(Me._telNoTextBox)
        Me.Controls.Add(Me._contactTextBox)
        Me.Controls.Add(Me._countryComboBox)
        Me.Controls.Add(Me._postCodeTextBox)
        Me.Controls.Add(Me._countyTextBox)
        Me.Controls.Add(Me._townCityTextBox)
        Me.Controls.Add(Me._add3TextBox)
        Me.Controls.Add(Me._add2TextBox)
        Me.Controls.Add(Me._add1TextBox)
        Me.Controls.Add(Me._companyNameTextBox)
        Me.Controls.Add(Me._exportLabel)
        Me.Controls.Add(Me._importLabel)
        Me.Controls.Add(Me._importButton)
        Me.Controls.Add(Me._exportButton)
        Me.Controls.Add(Me._locationDataGrid)
        Me.Controls.Add(Me._companyDataGrid)
        Me.Controls.Add(Me._userClientToolStrip)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me._closeButton)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UserClientData"
        Me.Text = "UserClientData"
        CType(Me._locationDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._companyDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._userClientToolStrip.ResumeLayout(False)
        Me._userClientToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _companyNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _add1TextBox As System.Windows.Forms.TextBox
    Friend WithEvents _add2TextBox As System.Windows.Forms.TextBox
    Friend WithEvents _countyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _townCityTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _add3TextBox As System.Windows.Forms.TextBox
    Friend WithEvents _postCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _mailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _telNoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _contactTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _countryComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _locateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents _userClientToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents _saveToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _newToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _cancelStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _deleteToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _companyDataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents _locationDataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents KeyCompany As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _companyNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents KeyLocations As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _descriptionColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _add1Column As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _towncityColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _telNoColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _importButton As System.Windows.Forms.Button
    Friend WithEvents _exportButton As System.Windows.Forms.Button
    Friend WithEvents _importLabel As System.Windows.Forms.Label
    Friend WithEvents _exportLabel As System.Windows.Forms.Label

End Class
