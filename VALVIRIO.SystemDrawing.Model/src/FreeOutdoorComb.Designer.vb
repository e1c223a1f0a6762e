<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FreeOutdoorComb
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
        Me._topPanel = New System.Windows.Forms.Panel()
        Me._remaining_Label = New System.Windows.Forms.Label()
        Me._optionTable = New System.Windows.Forms.TableLayoutPanel()
        Me._numberLabel = New System.Windows.Forms.Label()
        Me._hpLabel = New System.Windows.Forms.Label()
        Me._hpCombo = New System.Windows.Forms.ComboBox()
        Me._unitsTable = New System.Windows.Forms.TableLayoutPanel()
        Me._ouRadio1 = New System.Windows.Forms.RadioButton()
        Me._ouRadio3 = New System.Windows.Forms.RadioButton()
        Me._ouRadio4 = New System.Windows.Forms.RadioButton()
        Me._ouRadio2 = New System.Windows.Forms.RadioButton()
        Me._ouRadio5 = New System.Windows.Forms.RadioButton()
        Me._modelLabel = New System.Windows.Forms.Label()
        Me._modelText = New System.Windows.Forms.Label()
        Me._okBtn = New System.Windows.Forms.Button()
        Me._cancelBtn = New System.Windows.Forms.Button()
        Me._bottomPanel = New System.Windows.Forms.Panel()
        Me._pictPanel = New System.Windows.Forms.Panel()
        Me._pictTable = New System.Windows.Forms.TableLayoutPanel()
        Me._combo5 = New System.Windows.Forms.ComboBox()
        Me._combo4 = New System.Windows.Forms.ComboBox()
        Me._combo3 = New System.Windows.Forms.ComboBox()
        Me._combo2 = New System.Windows.Forms.ComboBox()
        Me._pict5 = New System.Windows.Forms.PictureBox()
        Me._pict4 = New System.Windows.Forms.PictureBox()
        Me._pict3 = New System.Windows.Forms.PictureBox()
        Me._pict2 = New System.Windows.Forms.PictureBox()
        Me._pict1 = New System.Windows.Forms.PictureBox()
        Me._combo1 = New System.Windows.Forms.ComboBox()
        Me._topPanel.SuspendLayout()
        Me._optionTable.SuspendLayout()
        Me._unitsTable.SuspendLayout()
        Me._bottomPanel.SuspendLayout()
        Me._pictPanel.SuspendLayout()
        Me._pictTable.SuspendLayout()
        CType(Me._pict5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._pict4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._pict3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._pict2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._pict1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_topPanel
        '
        Me._topPanel.Controls.Add(Me._remaining_Label)
        Me._topPanel.Controls.Add(Me._optionTable)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._topPanel.Location = New System.Drawing.Point(0, 0)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Padding = New System.Windows.Forms.Padding(20, 10, 20, 10)
        Me._topPanel.Size = New System.Drawing.Size(764, 126)
        Me._topPanel.TabIndex = 0
        '
        '_remaining_Label
        '
        Me._remaining_Label.BackColor = System.Drawing.Color.White
        Me._remaining_Label.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._remaining_Label.Location = New System.Drawing.Point(629, 92)
        Me._remaining_Label.Name = "_remaining_Label"
        Me._remaining_Label.Size = New System.Drawing.Size(125, 23)
        Me._remaining_Label.TabIndex = 1
        Me._remaining_Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._remaining_Label.Visible = False
        '
        '_optionTable
        '
        Me._optionTable.ColumnCount = 2
        Me._optionTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 180.0!))
        Me._optionTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me._optionTable.Controls.Add(Me._numberLabel, 0, 2)
        Me._optionTable.Controls.Add(Me._hpLabel, 0, 0)
        Me._optionTable.Controls.Add(Me._hpCombo, 1, 0)
        Me._optionTable.Controls.Add(Me._unitsTable, 1, 2)
        Me._optionTable.Controls.Add(Me._modelLabel, 0, 4)
        Me._optionTable.Controls.Add(Me._modelText, 1, 4)
        Me._optionTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me._optionTable.Location = New System.Drawing.Point(20, 10)
        Me._optionTable.Name = "_optionTable"
        Me._optionTable.RowCount = 5
        Me._optionTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me._optionTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 7.0!))
        Me._optionTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me._optionTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 7.0!))
        Me._optionTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me._optionTable.Size = New System.Drawing.Size(724, 106)
        Me._optionTable.TabIndex = 0
        '
        '_numberLabel
        '
        Me._numberLabel.AutoSize = True
        Me._numberLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._numberLabel.Location = New System.Drawing.Point(3, 34)
        Me._numberLabel.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me._numberLabel.Name = "_numberLabel"
        Me._numberLabel.Size = New System.Drawing.Size(146, 39)
        Me._numberLabel.TabIndex = 10
        Me._numberLabel.Tag = "D0019F0090"
        Me._numberLabel.Text = "Select Number of ODUs"
        Me._numberLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_hpLabel
        '
        Me._hpLabel.AutoSize = True
        Me._hpLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._hpLabel.Location = New System.Drawing.Point(3, 1)
        Me._hpLabel.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me._hpLabel.Name = "_hpLabel"
        Me._hpLabel.Size = New System.Drawing.Size(123, 24)
        Me._hpLabel.TabIndex = 7
        Me._hpLabel.Tag = "D0019F0089"
        Me._hpLabel.Text = "Selecrt Required HP"
        Me._hpLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_hpCombo
        '
        Me._hpCombo.Dock = System.Windows.Forms.DockStyle.Left
        Me._hpCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._hpCombo.FormattingEnabled = True
        Me._hpCombo.IntegralHeight = False
        Me._hpCombo.Location = New System.Drawing.Point(182, 2)
        Me._hpCombo.Margin = New System.Windows.Forms.Padding(2)
        Me._hpCombo.MaxDropDownItems = 15
        Me._hpCombo.Name = "_hpCombo"
        Me._hpCombo.Size = New System.Drawing.Size(85, 23)
        Me._hpCombo.TabIndex = 0
        '
        '_unitsTable
        '
        Me._unitsTable.ColumnCount = 5
        Me._unitsTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._unitsTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._unitsTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._unitsTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._unitsTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._unitsTable.Controls.Add(Me._ouRadio1, 0, 0)
        Me._unitsTable.Controls.Add(Me._ouRadio3, 2, 0)
        Me._unitsTable.Controls.Add(Me._ouRadio4, 3, 0)
        Me._unitsTable.Controls.Add(Me._ouRadio2, 1, 0)
        Me._unitsTable.Controls.Add(Me._ouRadio5, 4, 0)
        Me._unitsTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unitsTable.Location = New System.Drawing.Point(181, 34)
        Me._unitsTable.Margin = New System.Windows.Forms.Padding(1)
        Me._unitsTable.Name = "_unitsTable"
        Me._unitsTable.RowCount = 1
        Me._unitsTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me._unitsTable.Size = New System.Drawing.Size(542, 39)
        Me._unitsTable.TabIndex = 4
        '
        '_ouRadio1
        '
        Me._ouRadio1.Appearance = System.Windows.Forms.Appearance.Button
        Me._ouRadio1.AutoSize = True
        Me._ouRadio1.BackColor = System.Drawing.SystemColors.Control
        Me._ouRadio1.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ouRadio1.Font = New System.Drawing.Font("Meiryo UI", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._ouRadio1.ForeColor = System.Drawing.Color.DarkGray
        Me._ouRadio1.Location = New System.Drawing.Point(0, 0)
        Me._ouRadio1.Margin = New System.Windows.Forms.Padding(0)
        Me._ouRadio1.Name = "_ouRadio1"
        Me._ouRadio1.Size = New System.Drawing.Size(108, 39)
        Me._ouRadio1.TabIndex = 0
        Me._ouRadio1.TabStop = True
        Me._ouRadio1.Text = "1"
        Me._ouRadio1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._ouRadio1.UseVisualStyleBackColor = False
        '
        '_ouRadio3
        '
        Me._ouRadio3.Appearance = System.Windows.Forms.Appearance.Button
        Me._ouRadio3.AutoSize = True
        Me._ouRadio3.BackColor = System.Drawing.SystemColors.Control
        Me._ouRadio3.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ouRadio3.Font = New System.Drawing.Font("Meiryo UI", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._ouRadio3.ForeColor = System.Drawing.Color.DarkGray
        Me._ouRadio3.Location = New System.Drawing.Point(216, 0)
        Me._ouRadio3.Margin = New System.Windows.Forms.Padding(0)
        Me._ouRadio3.Name = "_ouRadio3"
        Me._ouRadio3.Size = New System.Drawing.Size(108, 39)
        Me._ouRadio3.TabIndex = 2
        Me._ouRadio3.TabStop = True
        Me._ouRadio3.Text = "3"
        Me._ouRadio3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._ouRadio3.UseVisualStyleBackColor = False
        '
        '_ouRadio4
        '
        Me._ouRadio4.Appearance = System.Windows.Forms.Appearance.Button
        Me._ouRadio4.AutoSize = True
        Me._ouRadio4.BackColor = System.Drawing.SystemColors.Control
        Me._ouRadio4.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ouRadio4.Font = New System.Drawing.Font("Meiryo UI", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._ouRadio4.ForeColor = System.Drawing.Color.DarkGray
        Me._ouRadio4.Location = New System.Drawing.Point(324, 0)
        Me._ouRadio4.Margin = New System.Windows.Forms.Padding(0)
        Me._ouRadio4.Name = "_ouRadio4"
        Me._ouRadio4.Size = New System.Drawing.Size(108, 39)
        Me._ouRadio4.TabIndex = 3
        Me._ouRadio4.TabStop = True
        Me._ouRadio4.Text = "4"
        Me._ouRadio4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._ouRadio4.UseVisualStyleBackColor = False
        '
        '_ouRadio2
        '
        Me._ouRadio2.Appearance = System.Windows.Forms.Appearance.Button
        Me._ouRadio2.AutoSize = True
        Me._ouRadio2.BackColor = System.Drawing.SystemColors.Control
        Me._ouRadio2.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ouRadio2.Font = New System.Drawing.Font("Meiryo UI", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._ouRadio2.ForeColor = System.Drawing.Color.DarkGray
        Me._ouRadio2.Location = New System.Drawing.Point(108, 0)
        Me._ouRadio2.Margin = New System.Windows.Forms.Padding(0)
        Me._ouRadio2.Name = "_ouRadio2"
        Me._ouRadio2.Size = New System.Drawing.Size(108, 39)
        Me._ouRadio2.TabIndex = 1
        Me._ouRadio2.TabStop = True
        Me._ouRadio2.Text = "2"
        Me._ouRadio2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._ouRadio2.UseVisualStyleBackColor = False
        '
        '_ouRadio5
        '
        Me._ouRadio5.Appearance = System.Windows.Forms.Appearance.Button
        Me._ouRadio5.AutoSize = True
        Me._ouRadio5.BackColor = System.Drawing.SystemColors.Control
        Me._ouRadio5.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ouRadio5.Font = New System.Drawing.Font("Meiryo UI", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._ouRadio5.ForeColor = System.Drawing.Color.DarkGray
        Me._ouRadio5.Location = New System.Drawing.Point(432, 0)
        Me._ouRadio5.Margin = New System.Windows.Forms.Padding(0)
        Me._ouRadio5.Name = "_ouRadio5"
        Me._ouRadio5.Size = New System.Drawing.Size(110, 39)
        Me._ouRadio5.TabIndex = 4
        Me._ouRadio5.TabStop = True
        Me._ouRadio5.Text = "5"
        Me._ouRadio5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me._ouRadio5.UseVisualStyleBackColor = False
        '
        '_modelLabel
        '
        Me._modelLabel.AutoSize = True
        Me._modelLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._modelLabel.Location = New System.Drawing.Point(3, 82)
        Me._modelLabel.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me._modelLabel.Name = "_modelLabel"
        Me._modelLabel.Size = New System.Drawing.Size(155, 23)
        Me._modelLabel.TabIndex = 6
        Me._modelLabel.Tag = "D0019F0091"
        Me._modelLabel.Text = "Combination Model name"
        Me._modelLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_modelText
        '
        Me._modelText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._modelText.Dock = System.Windows.Forms.DockStyle.Fill
        Me._modelText.Location = New System.Drawing.Point(181, 82)
        Me._modelText.Margin = New System.Windows.Forms.Padding(1)
        Me._modelText.Name = "_modelText"
        Me._modelText.Size = New System.Drawing.Size(542, 23)
        Me._modelText.TabIndex = 11
        Me._modelText.Text = "Label1"
        Me._modelText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_okBtn
        '
        Me._okBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okBtn.Location = New System.Drawing.Point(602, 2)
        Me._okBtn.Name = "_okBtn"
        Me._okBtn.Size = New System.Drawing.Size(75, 23)
        Me._okBtn.TabIndex = 1
        Me._okBtn.Tag = "D0010F0007"
        Me._okBtn.Text = "o--k---"
        Me._okBtn.UseVisualStyleBackColor = True
        '
        '_cancelBtn
        '
        Me._cancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelBtn.Location = New System.Drawing.Point(683, 2)
        Me._cancelBtn.Name = "_cancelBtn"
        Me._cancelBtn.Size = New System.Drawing.Size(75, 23)
        Me._cancelBtn.TabIndex = 2
        Me._cancelBtn.Tag = "D0011F0000"
        Me._cancelBtn.Text = "c.a.n.ce.l"
        Me._cancelBtn.UseVisualStyleBackColor = True
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._cancelBtn)
        Me._bottomPanel.Controls.Add(Me._okBtn)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(0, 326)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(764, 35)
        Me._bottomPanel.TabIndex = 3
        Me._bottomPanel.Tag = "D0019F0091"
        '
        '_pictPanel
        '
        Me._pictPanel.AutoScroll = True
        Me._pictPanel.Controls.Add(Me._pictTable)
        Me._pictPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pictPanel.Location = New System.Drawing.Point(0, 126)
        Me._pictPanel.Margin = New System.Windows.Forms.Padding(1)
        Me._pictPanel.Name = "_pictPanel"
        Me._pictPanel.Padding = New System.Windows.Forms.Padding(10, 5, 10, 10)
        Me._pictPanel.Size = New System.Drawing.Size(764, 200)
        Me._pictPanel.TabIndex = 4
        '
        '_pictTable
        '
        Me._pictTable.ColumnCount = 5
        Me._pictTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._pictTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._pictTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._pictTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._pictTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._pictTable.Controls.Add(Me._combo5, 4, 1)
        Me._pictTable.Controls.Add(Me._combo4, 3, 1)
        Me._pictTable.Controls.Add(Me._combo3, 2, 1)
        Me._pictTable.Controls.Add(Me._combo2, 1, 1)
        Me._pictTable.Controls.Add(Me._pict5, 4, 0)
        Me._pictTable.Controls.Add(Me._pict4, 3, 0)
        Me._pictTable.Controls.Add(Me._pict3, 2, 0)
        Me._pictTable.Controls.Add(Me._pict2, 1, 0)
        Me._pictTable.Controls.Add(Me._pict1, 0, 0)
        Me._pictTable.Controls.Add(Me._combo1, 0, 1)
        Me._pictTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pictTable.Location = New System.Drawing.Point(10, 5)
        Me._pictTable.Name = "_pictTable"
        Me._pictTable.RowCount = 2
        Me._pictTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me._pictTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me._pictTable.Size = New System.Drawing.Size(744, 185)
        Me._pictTable.TabIndex = 0
        '
        '_combo5
        '
        Me._combo5.Dock = System.Windows.Forms.DockStyle.Fill
        Me._combo5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._combo5.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._combo5.FormattingEnabled = True
        Me._combo5.Location = New System.Drawing.Point(592, 161)
        Me._combo5.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me._combo5.Name = "_combo5"
        Me._combo5.Size = New System.Drawing.Size(152, 22)
        Me._combo5.TabIndex = 9
        '
        '_combo4
        '
        Me._combo4.Dock = System.Windows.Forms.DockStyle.Fill
        Me._combo4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._combo4.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._combo4.FormattingEnabled = True
        Me._combo4.Location = New System.Drawing.Point(444, 161)
        Me._combo4.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me._combo4.Name = "_combo4"
        Me._combo4.Size = New System.Drawing.Size(148, 22)
        Me._combo4.TabIndex = 8
        '
        '_combo3
        '
        Me._combo3.Dock = System.Windows.Forms.DockStyle.Fill
        Me._combo3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._combo3.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._combo3.FormattingEnabled = True
        Me._combo3.Location = New System.Drawing.Point(296, 161)
        Me._combo3.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me._combo3.Name = "_combo3"
        Me._combo3.Size = New System.Drawing.Size(148, 22)
        Me._combo3.TabIndex = 7
        '
        '_combo2
        '
        Me._combo2.Dock = System.Windows.Forms.DockStyle.Fill
        Me._combo2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._combo2.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._combo2.FormattingEnabled = True
        Me._combo2.Location = New System.Drawing.Point(148, 161)
        Me._combo2.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me._combo2.Name = "_combo2"
        Me._combo2.Size = New System.Drawing.Size(148, 22)
        Me._combo2.TabIndex = 6
        '
        '_pict5
        '
        Me._pict5.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer))
        Me._pict5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._pict5.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pict5.Location = New System.Drawing.Point(593, 1)
        Me._pict5.Margin = New System.Windows.Forms.Padding(1)
        Me._pict5.Name = "_pict5"
        Me._pict5.Size = New System.Drawing.Size(150, 158)
        Me._pict5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me._pict5.TabIndex = 4
        Me._pict5.TabStop = False
        '
        '_pict4
        '
        Me._pict4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._pict4.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pict4.Location = New System.Drawing.Point(445, 1)
        Me._pict4.Margin = New System.Windows.Forms.Padding(1)
        Me._pict4.Name = "_pict4"
        Me._pict4.Size = New System.Drawing.Size(146, 158)
        Me._pict4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me._pict4.TabIndex = 3
        Me._pict4.TabStop = False
        '
        '_pict3
        '
        Me._pict3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._pict3.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pict3.Location = New System.Drawing.Point(297, 1)
        Me._pict3.Margin = New System.Windows.Forms.Padding(1)
        Me._pict3.Name = "_pict3"
        Me._pict3.Size = New System.Drawing.Size(146, 158)
        Me._pict3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me._pict3.TabIndex = 2
        Me._pict3.TabStop = False
        '
        '_pict2
        '
        Me._pict2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._pict2.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pict2.Location = New System.Drawing.Point(149, 1)
        Me._pict2.Margin = New System.Windows.Forms.Padding(1)
        Me._pict2.Name = "_pict2"
        Me._pict2.Size = New System.Drawing.Size(146, 158)
        Me._pict2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me._pict2.TabIndex = 1
        Me._pict2.TabStop = False
        '
        '_pict1
        '
        Me._pict1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._pict1.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pict1.Location = New System.Drawing.Point(1, 1)
        Me._pict1.Margin = New System.Windows.Forms.Padding(1)
        Me._pict1.Name = "_pict1"
        Me._pict1.Size = New System.Drawing.Size(146, 158)
        Me._pict1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me._pict1.TabIndex = 0
        Me._pict1.TabStop = False
        '
        '_combo1
        '
        Me._combo1.Dock = System.Windows.Forms.DockStyle.Fill
        Me._combo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._combo1.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._combo1.FormattingEnabled = True
        Me._combo1.Location = New System.Drawing.Point(0, 161)
        Me._combo1.Margin = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me._combo1.Name = "_combo1"
        Me._combo1.Size = New System.Drawing.Size(148, 22)
        Me._combo1.TabIndex = 5
        '
        'FreeOutdoorComb
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(764, 361)
        Me.Controls.Add(Me._pictPanel)
        Me.Controls.Add(Me._bottomPanel)
        Me.Controls.Add(Me._topPanel)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FreeOutdoorComb"
        Me.Text = "Free Combination"
        Me._topPanel.ResumeLayout(False)
        Me._optionTable.ResumeLayout(False)
        Me._optionTable.PerformLayout()
        Me._unitsTable.ResumeLayout(False)
        Me._unitsTable.PerformLayout()
        Me._bottomPanel.ResumeLayout(False)
        Me._pictPanel.ResumeLayout(False)
        Me._pictTable.ResumeLayout(False)
        CType(Me._pict5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._pict4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._pict3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._pict2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._pict1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _topPanel As Panel
    Friend WithEvents _okBtn As Button
    Friend WithEvents _cancelBtn As Button
    Friend WithEvents _bottomPanel As Panel
    Friend WithEvents _optionTable As TableLayoutPanel
    Friend WithEvents _hpCombo As ComboBox
    Friend WithEvents _unitsTable As TableLayoutPanel
    Friend WithEvents _ouRadio1 As RadioButton
    Friend WithEvents _ouRadio3 As RadioButton
    Friend WithEvents _ouRadio4 As RadioButton
    Friend WithEvents _ouRadio2 As RadioButton
    Friend WithEvents _ouRadio5 As RadioButton
    Friend WithEvents _numberLabel As Label
    Friend WithEvents _hpLabel As Label
    Friend WithEvents _modelLabel As Label
    Friend WithEvents _pictPanel As Panel
    Friend WithEvents _pictTable As TableLayoutPanel
    Friend WithEvents _combo5 As ComboBox
    Friend WithEvents _combo4 As ComboBox
    Friend WithEvents _combo3 As ComboBox
    Friend WithEvents _combo2 As ComboBox
    Friend WithEvents _pict5 As PictureBox
    Friend WithEvents _pict4 As PictureBox
    Friend WithEvents _pict3 As PictureBox
    Friend WithEvents _pict2 As PictureBox
    Friend WithEvents _pict1 As PictureBox
    Friend WithEvents _combo1 As ComboBox
    Friend WithEvents _modelText As Label
    Friend WithEvents _remaining_Label As Label
End Class
