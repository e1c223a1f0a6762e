<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InstrumentationDialog
    Inherits DialogBase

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
        Me._settingsPanel = New System.Windows.Forms.Panel()
        Me._settingLineType = New System.Windows.Forms.Panel()
        Me._lineTypeGroupBox = New System.Windows.Forms.GroupBox()
        Me._rs485RadioButton = New System.Windows.Forms.RadioButton()
        Me._uhRadioButton = New System.Windows.Forms.RadioButton()
        Me._settingBlockCountPanel = New System.Windows.Forms.Panel()
        Me._blockCountGroupBox = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me._verticalBlockCountTexBox = New System.Windows.Forms.TextBox()
        Me._printItemLabel = New System.Windows.Forms.Label()
        Me._systemViewPanel = New System.Windows.Forms.Panel()
        Me._systemTreeView = New System.Windows.Forms.TreeView()
        Me._saveButton = New System.Windows.Forms.Button()
        Me._sdoPictureBox = New System.Windows.Forms.PictureBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me._verticalLabel = New System.Windows.Forms.Label()
        Me._horizonLabel = New System.Windows.Forms.Label()
        Me._horizonBlockCountTextBox = New System.Windows.Forms.TextBox()
        Me._settingsPanel.SuspendLayout()
        Me._settingLineType.SuspendLayout()
        Me._lineTypeGroupBox.SuspendLayout()
        Me._settingBlockCountPanel.SuspendLayout()
        Me._blockCountGroupBox.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me._systemViewPanel.SuspendLayout()
        CType(Me._sdoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        '_settingsPanel
        '
        Me._settingsPanel.Controls.Add(Me._settingLineType)
        Me._settingsPanel.Controls.Add(Me._settingBlockCountPanel)
        Me._settingsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._settingsPanel.Location = New System.Drawing.Point(0, 0)
        Me._settingsPanel.Name = "_settingsPanel"
        Me._settingsPanel.Size = New System.Drawing.Size(162, 191)
        Me._settingsPanel.TabIndex = 1
        '
        '_settingLineType
        '
        Me._settingLineType.Controls.Add(Me._lineTypeGroupBox)
        Me._settingLineType.Dock = System.Windows.Forms.DockStyle.Fill
        Me._settingLineType.Location = New System.Drawing.Point(0, 115)
        Me._settingLineType.Name = "_settingLineType"
        Me._settingLineType.Size = New System.Drawing.Size(162, 76)
        Me._settingLineType.TabIndex = 1
        '
        '_lineTypeGroupBox
        '
        Me._lineTypeGroupBox.Controls.Add(Me._rs485RadioButton)
        Me._lineTypeGroupBox.Controls.Add(Me._uhRadioButton)
        Me._lineTypeGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._lineTypeGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._lineTypeGroupBox.Name = "_lineTypeGroupBox"
        Me._lineTypeGroupBox.Size = New System.Drawing.Size(162, 76)
        Me._lineTypeGroupBox.TabIndex = 0
        Me._lineTypeGroupBox.TabStop = False
        Me._lineTypeGroupBox.Text = "Line Type"
        '
        '_rs485RadioButton
        '
        Me._rs485RadioButton.AutoSize = True
        Me._rs485RadioButton.Location = New System.Drawing.Point(12, 48)
        Me._rs485RadioButton.Name = "_rs485RadioButton"
        Me._rs485RadioButton.Size = New System.Drawing.Size(103, 19)
        Me._rs485RadioButton.TabIndex = 1
        Me._rs485RadioButton.TabStop = True
        Me._rs485RadioButton.Text = "RadioButton2"
        Me._rs485RadioButton.UseVisualStyleBackColor = True
        '
        '_uhRadioButton
        '
        Me._uhRadioButton.AutoSize = True
        Me._uhRadioButton.Location = New System.Drawing.Point(13, 23)
        Me._uhRadioButton.Name = "_uhRadioButton"
        Me._uhRadioButton.Size = New System.Drawing.Size(41, 19)
        Me._uhRadioButton.TabIndex = 0
        Me._uhRadioButton.TabStop = True
        Me._uhRadioButton.Text = "Uh"
        Me._uhRadioButton.UseVisualStyleBackColor = True
        '
        '_settingBlockCountPanel
        '
        Me._settingBlockCountPanel.Controls.Add(Me._blockCountGroupBox)
        Me._settingBlockCountPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._settingBlockCountPanel.Location = New System.Drawing.Point(0, 0)
        Me._settingBlockCountPanel.Name = "_settingBlockCountPanel"
        Me._settingBlockCountPanel.Size = New System.Drawing.Size(162, 115)
        Me._settingBlockCountPanel.TabIndex = 0
        '
        '_blockCountGroupBox
        '
        Me._blockCountGroupBox.Controls.Add(Me.TableLayoutPanel1)
        Me._blockCountGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._blockCountGroupBox.Location = New System.Drawing.Point(0, 0)
        Me._blockCountGroupBox.Name = "_blockCountGroupBox"
        Me._blockCountGroupBox.Size = New System.Drawing.Size(162, 115)
        Me._blockCountGroupBox.TabIndex = 0
        Me._blockCountGroupBox.TabStop = False
        Me._blockCountGroupBox.Text = "Block Count"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.66667!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 59.33333!))
        Me.TableLayoutPanel1.Controls.Add(Me._verticalBlockCountTexBox, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me._verticalLabel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me._horizonLabel, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me._horizonBlockCountTextBox, 1, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(6, 22)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(150, 87)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        '_verticalBlockCountTexBox
        '
        Me._verticalBlockCountTexBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._verticalBlockCountTexBox.Location = New System.Drawing.Point(64, 10)
        Me._verticalBlockCountTexBox.Name = "_verticalBlockCountTexBox"
        Me._verticalBlockCountTexBox.Size = New System.Drawing.Size(83, 23)
        Me._verticalBlockCountTexBox.TabIndex = 0
        '
        '_printItemLabel
        '
        Me._printItemLabel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me._printItemLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me._printItemLabel.Location = New System.Drawing.Point(0, 0)
        Me._printItemLabel.Name = "_printItemLabel"
        Me._printItemLabel.Size = New System.Drawing.Size(162, 18)
        Me._printItemLabel.TabIndex = 0
        Me._printItemLabel.Text = "Print Item"
        '
        '_systemViewPanel
        '
        Me._systemViewPanel.Controls.Add(Me._systemTreeView)
        Me._systemViewPanel.Controls.Add(Me._printItemLabel)
        Me._systemViewPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._systemViewPanel.Location = New System.Drawing.Point(0, 191)
        Me._systemViewPanel.Name = "_systemViewPanel"
        Me._systemViewPanel.Size = New System.Drawing.Size(162, 394)
        Me._systemViewPanel.TabIndex = 0
        '
        '_systemTreeView
        '
        Me._systemTreeView.Location = New System.Drawing.Point(0, 18)
        Me._systemTreeView.Name = "_systemTreeView"
        Me._systemTreeView.Size = New System.Drawing.Size(162, 376)
        Me._systemTreeView.TabIndex = 1
        '
        '_saveButton
        '
        Me._saveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._saveButton.Location = New System.Drawing.Point(924, 603)
        Me._saveButton.Name = "_saveButton"
        Me._saveButton.Size = New System.Drawing.Size(95, 25)
        Me._saveButton.TabIndex = 0
        Me._saveButton.Text = "Save"
        Me._saveButton.UseVisualStyleBackColor = True
        '
        '_sdoPictureBox
        '
        Me._sdoPictureBox.BackColor = System.Drawing.SystemColors.Info
        Me._sdoPictureBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._sdoPictureBox.Location = New System.Drawing.Point(0, 0)
        Me._sdoPictureBox.Name = "_sdoPictureBox"
        Me._sdoPictureBox.Size = New System.Drawing.Size(866, 585)
        Me._sdoPictureBox.TabIndex = 0
        Me._sdoPictureBox.TabStop = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me._systemViewPanel)
        Me.SplitContainer1.Panel1.Controls.Add(Me._settingsPanel)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me._sdoPictureBox)
        Me.SplitContainer1.Size = New System.Drawing.Size(1032, 585)
        Me.SplitContainer1.SplitterDistance = 162
        Me.SplitContainer1.TabIndex = 0
        '
        '_verticalLabel
        '
        Me._verticalLabel.AutoSize = True
        Me._verticalLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._verticalLabel.Location = New System.Drawing.Point(3, 0)
        Me._verticalLabel.Name = "_verticalLabel"
        Me._verticalLabel.Size = New System.Drawing.Size(55, 43)
        Me._verticalLabel.TabIndex = 1
        Me._verticalLabel.Text = "Vertical"
        '
        '_horizonLabel
        '
        Me._horizonLabel.AutoSize = True
        Me._horizonLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._horizonLabel.Location = New System.Drawing.Point(3, 43)
        Me._horizonLabel.Name = "_horizonLabel"
        Me._horizonLabel.Size = New System.Drawing.Size(55, 44)
        Me._horizonLabel.TabIndex = 2
        Me._horizonLabel.Text = "Horizon"
        '
        '_horizonBlockCountTextBox
        '
        Me._horizonBlockCountTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._horizonBlockCountTextBox.Location = New System.Drawing.Point(64, 53)
        Me._horizonBlockCountTextBox.Name = "_horizonBlockCountTextBox"
        Me._horizonBlockCountTextBox.Size = New System.Drawing.Size(83, 23)
        Me._horizonBlockCountTextBox.TabIndex = 3
        '
        'InstrumentationDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1031, 640)
        Me.Controls.Add(Me._saveButton)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InstrumentationDialog"
        Me.Text = "Instrumentation Dialog"
        Me._settingsPanel.ResumeLayout(False)
        Me._settingLineType.ResumeLayout(False)
        Me._lineTypeGroupBox.ResumeLayout(False)
        Me._lineTypeGroupBox.PerformLayout()
        Me._settingBlockCountPanel.ResumeLayout(False)
        Me._blockCountGroupBox.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me._systemViewPanel.ResumeLayout(False)
        CType(Me._sdoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _settingsPanel As System.Windows.Forms.Panel
    Friend WithEvents _printItemLabel As System.Windows.Forms.Label
    Friend WithEvents _systemViewPanel As System.Windows.Forms.Panel
    Friend WithEvents _saveButton As System.Windows.Forms.Button
    Friend WithEvents _sdoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents _systemTreeView As System.Windows.Forms.TreeView
    Friend WithEvents _settingLineType As System.Windows.Forms.Panel
    Friend WithEvents _settingBlockCountPanel As System.Windows.Forms.Panel
    Friend WithEvents _lineTypeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _rs485RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _uhRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _blockCountGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _verticalBlockCountTexBox As System.Windows.Forms.TextBox
    Friend WithEvents _verticalLabel As System.Windows.Forms.Label
    Friend WithEvents _horizonLabel As System.Windows.Forms.Label
    Friend WithEvents _horizonBlockCountTextBox As System.Windows.Forms.TextBox
End Class
