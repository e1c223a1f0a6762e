<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LC_QuotationGeneral
    Inherits DialogBase

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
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

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._manualIndoorunitNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._manualBranchingNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._manualMainNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._manualIndoorunitLabel = New System.Windows.Forms.Label()
        Me._manualBranchingLabel = New System.Windows.Forms.Label()
        Me._manualMainLabel = New System.Windows.Forms.Label()
        Me._autoFarthestNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._autoFarthestLabel = New System.Windows.Forms.Label()
        Me._pipeLengthManualRadioButton = New System.Windows.Forms.RadioButton()
        Me._pipeLengthAutoRadioButton = New System.Windows.Forms.RadioButton()
        Me._backButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._closeButton = New System.Windows.Forms.Button()
        Me._layoutBase = New System.Windows.Forms.TableLayoutPanel()
        Me._bottomTable = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me._lengthGroup = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me._topTable = New System.Windows.Forms.TableLayoutPanel()
        Me._iduLabel = New System.Windows.Forms.Label()
        Me._oduLabel = New System.Windows.Forms.Label()
        Me._iuModelLabel = New System.Windows.Forms.Label()
        Me._regionLabel = New System.Windows.Forms.Label()
        Me._ouModelLabel = New System.Windows.Forms.Label()
        Me._selectedLabel = New System.Windows.Forms.Label()
        Me._seriesCombo = New System.Windows.Forms.ComboBox()
        Me._regionCombo = New System.Windows.Forms.ComboBox()
        Me._seriesLabel = New System.Windows.Forms.Label()
        Me._grid = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me._manualIndoorunitNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._manualBranchingNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._manualMainNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._autoFarthestNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._layoutBase.SuspendLayout()
        Me._bottomTable.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me._lengthGroup.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me._topTable.SuspendLayout()
        CType(Me._grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_manualIndoorunitNumericUpDown
        '
        Me._manualIndoorunitNumericUpDown.Dock = System.Windows.Forms.DockStyle.Left
        Me._manualIndoorunitNumericUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._manualIndoorunitNumericUpDown.Location = New System.Drawing.Point(402, 31)
        Me._manualIndoorunitNumericUpDown.Margin = New System.Windows.Forms.Padding(0, 0, 15, 0)
        Me._manualIndoorunitNumericUpDown.Name = "_manualIndoorunitNumericUpDown"
        Me._manualIndoorunitNumericUpDown.Size = New System.Drawing.Size(98, 21)
        Me._manualIndoorunitNumericUpDown.TabIndex = 13
        Me._manualIndoorunitNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_manualBranchingNumericUpDown
        '
        Me._manualBranchingNumericUpDown.Dock = System.Windows.Forms.DockStyle.Left
        Me._manualBranchingNumericUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._manualBranchingNumericUpDown.Location = New System.Drawing.Point(275, 31)
        Me._manualBranchingNumericUpDown.Margin = New System.Windows.Forms.Padding(0, 0, 15, 0)
        Me._manualBranchingNumericUpDown.Name = "_manualBranchingNumericUpDown"
        Me._manualBranchingNumericUpDown.Size = New System.Drawing.Size(97, 21)
        Me._manualBranchingNumericUpDown.TabIndex = 12
        Me._manualBranchingNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_manualMainNumericUpDown
        '
        Me._manualMainNumericUpDown.Dock = System.Windows.Forms.DockStyle.Left
        Me._manualMainNumericUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._manualMainNumericUpDown.Location = New System.Drawing.Point(148, 31)
        Me._manualMainNumericUpDown.Margin = New System.Windows.Forms.Padding(0, 0, 15, 0)
        Me._manualMainNumericUpDown.Name = "_manualMainNumericUpDown"
        Me._manualMainNumericUpDown.Size = New System.Drawing.Size(97, 21)
        Me._manualMainNumericUpDown.TabIndex = 11
        Me._manualMainNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_manualIndoorunitLabel
        '
        Me._manualIndoorunitLabel.AutoSize = True
        Me._manualIndoorunitLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._manualIndoorunitLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._manualIndoorunitLabel.Location = New System.Drawing.Point(402, 0)
        Me._manualIndoorunitLabel.Margin = New System.Windows.Forms.Padding(0)
        Me._manualIndoorunitLabel.Name = "_manualIndoorunitLabel"
        Me._manualIndoorunitLabel.Size = New System.Drawing.Size(130, 31)
        Me._manualIndoorunitLabel.TabIndex = 9
        Me._manualIndoorunitLabel.Tag = "D0029F0010"
        Me._manualIndoorunitLabel.Text = "Indoorunit Connecting pipng"
        Me._manualIndoorunitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_manualBranchingLabel
        '
        Me._manualBranchingLabel.AutoSize = True
        Me._manualBranchingLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._manualBranchingLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._manualBranchingLabel.Location = New System.Drawing.Point(275, 0)
        Me._manualBranchingLabel.Margin = New System.Windows.Forms.Padding(0)
        Me._manualBranchingLabel.Name = "_manualBranchingLabel"
        Me._manualBranchingLabel.Size = New System.Drawing.Size(127, 31)
        Me._manualBranchingLabel.TabIndex = 7
        Me._manualBranchingLabel.Tag = "D0029F0009"
        Me._manualBranchingLabel.Text = "Branching piping"
        Me._manualBranchingLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_manualMainLabel
        '
        Me._manualMainLabel.AutoSize = True
        Me._manualMainLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._manualMainLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._manualMainLabel.Location = New System.Drawing.Point(148, 0)
        Me._manualMainLabel.Margin = New System.Windows.Forms.Padding(0)
        Me._manualMainLabel.Name = "_manualMainLabel"
        Me._manualMainLabel.Size = New System.Drawing.Size(127, 31)
        Me._manualMainLabel.TabIndex = 5
        Me._manualMainLabel.Tag = "D0029F0008"
        Me._manualMainLabel.Text = "Main pipe"
        Me._manualMainLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_autoFarthestNumericUpDown
        '
        Me._autoFarthestNumericUpDown.Dock = System.Windows.Forms.DockStyle.Left
        Me._autoFarthestNumericUpDown.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._autoFarthestNumericUpDown.Location = New System.Drawing.Point(0, 31)
        Me._autoFarthestNumericUpDown.Margin = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me._autoFarthestNumericUpDown.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._autoFarthestNumericUpDown.Name = "_autoFarthestNumericUpDown"
        Me._autoFarthestNumericUpDown.Size = New System.Drawing.Size(102, 21)
        Me._autoFarthestNumericUpDown.TabIndex = 9
        Me._autoFarthestNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_autoFarthestLabel
        '
        Me._autoFarthestLabel.AutoSize = True
        Me._autoFarthestLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._autoFarthestLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._autoFarthestLabel.Location = New System.Drawing.Point(0, 0)
        Me._autoFarthestLabel.Margin = New System.Windows.Forms.Padding(0)
        Me._autoFarthestLabel.Name = "_autoFarthestLabel"
        Me._autoFarthestLabel.Size = New System.Drawing.Size(127, 31)
        Me._autoFarthestLabel.TabIndex = 2
        Me._autoFarthestLabel.Tag = "D0029F0006"
        Me._autoFarthestLabel.Text = "Farthest pipe"
        Me._autoFarthestLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_pipeLengthManualRadioButton
        '
        Me._pipeLengthManualRadioButton.AutoSize = True
        Me._pipeLengthManualRadioButton.Location = New System.Drawing.Point(165, 18)
        Me._pipeLengthManualRadioButton.Name = "_pipeLengthManualRadioButton"
        Me._pipeLengthManualRadioButton.Size = New System.Drawing.Size(65, 19)
        Me._pipeLengthManualRadioButton.TabIndex = 10
        Me._pipeLengthManualRadioButton.Tag = "D0029F0007"
        Me._pipeLengthManualRadioButton.Text = "Manual"
        Me._pipeLengthManualRadioButton.UseVisualStyleBackColor = True
        '
        '_pipeLengthAutoRadioButton
        '
        Me._pipeLengthAutoRadioButton.AutoSize = True
        Me._pipeLengthAutoRadioButton.Checked = True
        Me._pipeLengthAutoRadioButton.Location = New System.Drawing.Point(10, 18)
        Me._pipeLengthAutoRadioButton.Name = "_pipeLengthAutoRadioButton"
        Me._pipeLengthAutoRadioButton.Size = New System.Drawing.Size(79, 19)
        Me._pipeLengthAutoRadioButton.TabIndex = 8
        Me._pipeLengthAutoRadioButton.TabStop = True
        Me._pipeLengthAutoRadioButton.Tag = "D0029F0005"
        Me._pipeLengthAutoRadioButton.Text = "Automatic"
        Me._pipeLengthAutoRadioButton.UseVisualStyleBackColor = True
        '
        '_backButton
        '
        Me._backButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._backButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me._backButton.Location = New System.Drawing.Point(45, 0)
        Me._backButton.Margin = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me._backButton.Name = "_backButton"
        Me._backButton.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me._backButton.Size = New System.Drawing.Size(75, 23)
        Me._backButton.TabIndex = 19
        Me._backButton.Tag = "D0029F0012"
        Me._backButton.Text = "Back"
        Me._backButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me._okButton.Location = New System.Drawing.Point(130, 0)
        Me._okButton.Margin = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me._okButton.Name = "_okButton"
        Me._okButton.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 20
        Me._okButton.Tag = "D0005F0143"
        Me._okButton.Text = "okay"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Location = New System.Drawing.Point(227, 0)
        Me._closeButton.Margin = New System.Windows.Forms.Padding(0)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me._closeButton.Size = New System.Drawing.Size(75, 23)
        Me._closeButton.TabIndex = 18
        Me._closeButton.Tag = "D0001F0020"
        Me._closeButton.Text = "Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        '_layoutBase
        '
        Me._layoutBase.ColumnCount = 1
        Me._layoutBase.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me._layoutBase.Controls.Add(Me._bottomTable, 0, 2)
        Me._layoutBase.Controls.Add(Me._topTable, 0, 0)
        Me._layoutBase.Controls.Add(Me._grid, 0, 1)
        Me._layoutBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me._layoutBase.Location = New System.Drawing.Point(0, 0)
        Me._layoutBase.Margin = New System.Windows.Forms.Padding(0)
        Me._layoutBase.Name = "_layoutBase"
        Me._layoutBase.RowCount = 3
        Me._layoutBase.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me._layoutBase.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me._layoutBase.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me._layoutBase.Size = New System.Drawing.Size(884, 561)
        Me._layoutBase.TabIndex = 2
        '
        '_bottomTable
        '
        Me._bottomTable.ColumnCount = 2
        Me._bottomTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 65.0!))
        Me._bottomTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me._bottomTable.Controls.Add(Me.TableLayoutPanel2, 1, 0)
        Me._bottomTable.Controls.Add(Me._lengthGroup, 0, 0)
        Me._bottomTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me._bottomTable.Location = New System.Drawing.Point(0, 461)
        Me._bottomTable.Margin = New System.Windows.Forms.Padding(0)
        Me._bottomTable.Name = "_bottomTable"
        Me._bottomTable.RowCount = 1
        Me._bottomTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me._bottomTable.Size = New System.Drawing.Size(884, 100)
        Me._bottomTable.TabIndex = 22
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 5
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 77.0!))
        Me.TableLayoutPanel2.Controls.Add(Me._backButton, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me._closeButton, 4, 0)
        Me.TableLayoutPanel2.Controls.Add(Me._okButton, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(574, 69)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0, 0, 8, 8)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(302, 23)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        '_lengthGroup
        '
        Me._lengthGroup.Controls.Add(Me._pipeLengthManualRadioButton)
        Me._lengthGroup.Controls.Add(Me.TableLayoutPanel1)
        Me._lengthGroup.Controls.Add(Me._pipeLengthAutoRadioButton)
        Me._lengthGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me._lengthGroup.Location = New System.Drawing.Point(6, 3)
        Me._lengthGroup.Margin = New System.Windows.Forms.Padding(6, 3, 6, 6)
        Me._lengthGroup.Name = "_lengthGroup"
        Me._lengthGroup.Padding = New System.Windows.Forms.Padding(15, 3, 15, 3)
        Me._lengthGroup.Size = New System.Drawing.Size(562, 91)
        Me._lengthGroup.TabIndex = 1
        Me._lengthGroup.TabStop = False
        Me._lengthGroup.Tag = "D0029F0004"
        Me._lengthGroup.Text = "Pipe Length"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 5
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 24.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 4.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 24.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 24.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 24.0!))
        Me.TableLayoutPanel1.Controls.Add(Me._autoFarthestLabel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me._manualMainLabel, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me._manualBranchingLabel, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me._manualIndoorunitLabel, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me._manualIndoorunitNumericUpDown, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me._autoFarthestNumericUpDown, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me._manualMainNumericUpDown, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me._manualBranchingNumericUpDown, 3, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(15, 36)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(15, 3, 3, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(532, 52)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        '_topTable
        '
        Me._topTable.ColumnCount = 7
        Me._topTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me._topTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me._topTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 9.0!))
        Me._topTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.0!))
        Me._topTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me._topTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 13.0!))
        Me._topTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me._topTable.Controls.Add(Me._iduLabel, 3, 1)
        Me._topTable.Controls.Add(Me._oduLabel, 3, 0)
        Me._topTable.Controls.Add(Me._iuModelLabel, 4, 1)
        Me._topTable.Controls.Add(Me._regionLabel, 5, 0)
        Me._topTable.Controls.Add(Me._ouModelLabel, 4, 0)
        Me._topTable.Controls.Add(Me._selectedLabel, 2, 0)
        Me._topTable.Controls.Add(Me._seriesCombo, 1, 0)
        Me._topTable.Controls.Add(Me._regionCombo, 6, 0)
        Me._topTable.Controls.Add(Me._seriesLabel, 0, 0)
        Me._topTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me._topTable.Location = New System.Drawing.Point(10, 9)
        Me._topTable.Margin = New System.Windows.Forms.Padding(10, 9, 10, 5)
        Me._topTable.Name = "_topTable"
        Me._topTable.RowCount = 2
        Me._topTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me._topTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me._topTable.Size = New System.Drawing.Size(864, 46)
        Me._topTable.TabIndex = 23
        '
        '_iduLabel
        '
        Me._iduLabel.AutoSize = True
        Me._iduLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._iduLabel.Location = New System.Drawing.Point(267, 24)
        Me._iduLabel.Margin = New System.Windows.Forms.Padding(1)
        Me._iduLabel.Name = "_iduLabel"
        Me._iduLabel.Size = New System.Drawing.Size(93, 21)
        Me._iduLabel.TabIndex = 14
        Me._iduLabel.Tag = "D0001F0222"
        Me._iduLabel.Text = "Indoor unit"
        Me._iduLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_oduLabel
        '
        Me._oduLabel.AutoSize = True
        Me._oduLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._oduLabel.Location = New System.Drawing.Point(267, 1)
        Me._oduLabel.Margin = New System.Windows.Forms.Padding(1)
        Me._oduLabel.Name = "_oduLabel"
        Me._oduLabel.Size = New System.Drawing.Size(93, 21)
        Me._oduLabel.TabIndex = 10
        Me._oduLabel.Tag = "D0001F0221"
        Me._oduLabel.Text = "Outdoor unit"
        Me._oduLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_iuModelLabel
        '
        Me._iuModelLabel.AutoSize = True
        Me._iuModelLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._iuModelLabel.Location = New System.Drawing.Point(362, 24)
        Me._iuModelLabel.Margin = New System.Windows.Forms.Padding(1)
        Me._iuModelLabel.Name = "_iuModelLabel"
        Me._iuModelLabel.Size = New System.Drawing.Size(300, 21)
        Me._iuModelLabel.TabIndex = 9
        Me._iuModelLabel.Text = "ModelName"
        Me._iuModelLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_regionLabel
        '
        Me._regionLabel.AutoSize = True
        Me._regionLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._regionLabel.Location = New System.Drawing.Point(664, 1)
        Me._regionLabel.Margin = New System.Windows.Forms.Padding(1)
        Me._regionLabel.Name = "_regionLabel"
        Me._regionLabel.Size = New System.Drawing.Size(110, 21)
        Me._regionLabel.TabIndex = 5
        Me._regionLabel.Tag = ""
        Me._regionLabel.Text = "Select Region"
        Me._regionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_ouModelLabel
        '
        Me._ouModelLabel.AutoSize = True
        Me._ouModelLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ouModelLabel.Location = New System.Drawing.Point(362, 1)
        Me._ouModelLabel.Margin = New System.Windows.Forms.Padding(1)
        Me._ouModelLabel.Name = "_ouModelLabel"
        Me._ouModelLabel.Size = New System.Drawing.Size(300, 21)
        Me._ouModelLabel.TabIndex = 4
        Me._ouModelLabel.Text = "ModelName"
        Me._ouModelLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_selectedLabel
        '
        Me._selectedLabel.AutoSize = True
        Me._selectedLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._selectedLabel.Location = New System.Drawing.Point(190, 1)
        Me._selectedLabel.Margin = New System.Windows.Forms.Padding(1)
        Me._selectedLabel.Name = "_selectedLabel"
        Me._selectedLabel.Size = New System.Drawing.Size(75, 21)
        Me._selectedLabel.TabIndex = 3
        Me._selectedLabel.Tag = ""
        Me._selectedLabel.Text = "Selected"
        Me._selectedLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_seriesCombo
        '
        Me._seriesCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me._seriesCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._seriesCombo.FormattingEnabled = True
        Me._seriesCombo.Location = New System.Drawing.Point(103, 0)
        Me._seriesCombo.Margin = New System.Windows.Forms.Padding(0)
        Me._seriesCombo.Name = "_seriesCombo"
        Me._seriesCombo.Size = New System.Drawing.Size(86, 23)
        Me._seriesCombo.TabIndex = 0
        '
        '_regionCombo
        '
        Me._regionCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me._regionCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._regionCombo.FormattingEnabled = True
        Me._regionCombo.Location = New System.Drawing.Point(775, 0)
        Me._regionCombo.Margin = New System.Windows.Forms.Padding(0)
        Me._regionCombo.Name = "_regionCombo"
        Me._regionCombo.Size = New System.Drawing.Size(89, 23)
        Me._regionCombo.TabIndex = 1
        '
        '_seriesLabel
        '
        Me._seriesLabel.AutoSize = True
        Me._seriesLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._seriesLabel.Location = New System.Drawing.Point(1, 1)
        Me._seriesLabel.Margin = New System.Windows.Forms.Padding(1)
        Me._seriesLabel.Name = "_seriesLabel"
        Me._seriesLabel.Size = New System.Drawing.Size(101, 21)
        Me._seriesLabel.TabIndex = 2
        Me._seriesLabel.Tag = ""
        Me._seriesLabel.Text = "Select Series"
        Me._seriesLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_grid
        '
        Me._grid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me._grid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        Me._grid.AllowMergingFixed = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        Me._grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._grid.ColumnInfo = "10,1,0,0,0,90,Columns:0{Width:10;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me._grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._grid.Location = New System.Drawing.Point(3, 63)
        Me._grid.Name = "_grid"
        Me._grid.Rows.Count = 10
        Me._grid.Rows.DefaultSize = 18
        Me._grid.Rows.Fixed = 2
        Me._grid.Size = New System.Drawing.Size(878, 395)
        Me._grid.TabIndex = 24
        '
        'LC_QuotationGeneral
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(884, 561)
        Me.Controls.Add(Me._layoutBase)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LC_QuotationGeneral"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "D0029F0000"
        Me.Text = "LC_QuotationGeneral"
        CType(Me._manualIndoorunitNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._manualBranchingNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._manualMainNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._autoFarthestNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._layoutBase.ResumeLayout(False)
        Me._bottomTable.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me._lengthGroup.ResumeLayout(False)
        Me._lengthGroup.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me._topTable.ResumeLayout(False)
        Me._topTable.PerformLayout()
        CType(Me._grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _manualIndoorunitNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _manualBranchingNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _manualMainNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _manualIndoorunitLabel As System.Windows.Forms.Label
    Friend WithEvents _manualBranchingLabel As System.Windows.Forms.Label
    Friend WithEvents _manualMainLabel As System.Windows.Forms.Label
    Friend WithEvents _autoFarthestNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _autoFarthestLabel As System.Windows.Forms.Label
    Friend WithEvents _pipeLengthManualRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _pipeLengthAutoRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents _backButton As System.Windows.Forms.Button
    Private WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents _layoutBase As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _bottomTable As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _lengthGroup As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _topTable As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _iduLabel As System.Windows.Forms.Label
    Friend WithEvents _oduLabel As System.Windows.Forms.Label
    Friend WithEvents _iuModelLabel As System.Windows.Forms.Label
    Friend WithEvents _regionLabel As System.Windows.Forms.Label
    Friend WithEvents _ouModelLabel As System.Windows.Forms.Label
    Friend WithEvents _selectedLabel As System.Windows.Forms.Label
    Friend WithEvents _seriesCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _regionCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _seriesLabel As System.Windows.Forms.Label
    Friend WithEvents _grid As C1.Win.C1FlexGrid.C1FlexGrid
End Class
