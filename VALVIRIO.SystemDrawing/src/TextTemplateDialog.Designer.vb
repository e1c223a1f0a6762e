<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextTemplateDialog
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
        Me._mainTable = New System.Windows.Forms.TableLayoutPanel()
        Me._topPanel = New System.Windows.Forms.Panel()
        Me._editTextBox = New System.Windows.Forms.TextBox()
        Me._bottomPanel = New System.Windows.Forms.Panel()
        Me._resetToDefaultButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._middlePanel = New System.Windows.Forms.Panel()
        Me._saveBtn = New System.Windows.Forms.Button()
        Me._borderGroup = New System.Windows.Forms.GroupBox()
        Me._viewFrameCheck = New System.Windows.Forms.CheckBox()
        Me._colorGroup = New System.Windows.Forms.GroupBox()
        Me._foreColorBtn = New System.Windows.Forms.Button()
        Me._backColorBtn = New System.Windows.Forms.Button()
        Me._colorLabel = New System.Windows.Forms.Label()
        Me._alignGroup = New System.Windows.Forms.GroupBox()
        Me._alignRightRadio = New System.Windows.Forms.RadioButton()
        Me._alignCenterRadio = New System.Windows.Forms.RadioButton()
        Me._alignLeftRadio = New System.Windows.Forms.RadioButton()
        Me.FontGroup = New System.Windows.Forms.GroupBox()
        Me._fontNameLabel = New System.Windows.Forms.Label()
        Me._fontSelectButton = New System.Windows.Forms.Button()
        Me._fontHeightLabel = New System.Windows.Forms.Label()
        Me._fontHeightNum = New System.Windows.Forms.NumericUpDown()
        Me._tempTab = New System.Windows.Forms.TabControl()
        Me._note1Tab = New System.Windows.Forms.TabPage()
        Me._note2Tab = New System.Windows.Forms.TabPage()
        Me._note3Tab = New System.Windows.Forms.TabPage()
        Me._free1Tab = New System.Windows.Forms.TabPage()
        Me._free2Tab = New System.Windows.Forms.TabPage()
        Me._free3Tab = New System.Windows.Forms.TabPage()
        Me._free4Tab = New System.Windows.Forms.TabPage()
        Me._free5Tab = New System.Windows.Forms.TabPage()
        Me._mainTable.SuspendLayout()
        Me._topPanel.SuspendLayout()
        Me._bottomPanel.SuspendLayout()
        Me._middlePanel.SuspendLayout()
        Me._borderGroup.SuspendLayout()
        Me._colorGroup.SuspendLayout()
        Me._alignGroup.SuspendLayout()
        Me.FontGroup.SuspendLayout()
        CType(Me._fontHeightNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._tempTab.SuspendLayout()
        Me.SuspendLayout()
        '
        '_mainTable
        '
        Me._mainTable.ColumnCount = 1
        Me._mainTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me._mainTable.Controls.Add(Me._topPanel, 0, 1)
        Me._mainTable.Controls.Add(Me._bottomPanel, 0, 3)
        Me._mainTable.Controls.Add(Me._middlePanel, 0, 2)
        Me._mainTable.Controls.Add(Me._tempTab, 0, 0)
        Me._mainTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me._mainTable.Location = New System.Drawing.Point(0, 0)
        Me._mainTable.Name = "_mainTable"
        Me._mainTable.RowCount = 4
        Me._mainTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me._mainTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me._mainTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me._mainTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me._mainTable.Size = New System.Drawing.Size(524, 411)
        Me._mainTable.TabIndex = 1
        '
        '_topPanel
        '
        Me._topPanel.Controls.Add(Me._editTextBox)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._topPanel.Location = New System.Drawing.Point(1, 29)
        Me._topPanel.Margin = New System.Windows.Forms.Padding(1)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Padding = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me._topPanel.Size = New System.Drawing.Size(522, 229)
        Me._topPanel.TabIndex = 2
        '
        '_editTextBox
        '
        Me._editTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._editTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._editTextBox.Location = New System.Drawing.Point(3, 5)
        Me._editTextBox.Margin = New System.Windows.Forms.Padding(0)
        Me._editTextBox.MaxLength = 2500
        Me._editTextBox.Multiline = True
        Me._editTextBox.Name = "_editTextBox"
        Me._editTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me._editTextBox.Size = New System.Drawing.Size(516, 219)
        Me._editTextBox.TabIndex = 0
        Me._editTextBox.Text = "あああああいいいいいうううううえええええおおおおおあああああいいいいいうううううえええええおおおおお"
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._resetToDefaultButton)
        Me._bottomPanel.Controls.Add(Me._cancelButton)
        Me._bottomPanel.Controls.Add(Me._okButton)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._bottomPanel.Location = New System.Drawing.Point(1, 380)
        Me._bottomPanel.Margin = New System.Windows.Forms.Padding(1)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(522, 30)
        Me._bottomPanel.TabIndex = 0
        '
        '_resetToDefaultButton
        '
        Me._resetToDefaultButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._resetToDefaultButton.Location = New System.Drawing.Point(246, 4)
        Me._resetToDefaultButton.Name = "_resetToDefaultButton"
        Me._resetToDefaultButton.Size = New System.Drawing.Size(111, 23)
        Me._resetToDefaultButton.TabIndex = 14
        Me._resetToDefaultButton.Tag = "D0005F0083"
        Me._resetToDefaultButton.Text = "reset to default"
        Me._resetToDefaultButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.Location = New System.Drawing.Point(444, 4)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 1
        Me._cancelButton.Tag = "D0004F0003"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(363, 4)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 0
        Me._okButton.Tag = "D0004F0002"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_middlePanel
        '
        Me._middlePanel.Controls.Add(Me._saveBtn)
        Me._middlePanel.Controls.Add(Me._borderGroup)
        Me._middlePanel.Controls.Add(Me._colorGroup)
        Me._middlePanel.Controls.Add(Me._alignGroup)
        Me._middlePanel.Controls.Add(Me.FontGroup)
        Me._middlePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._middlePanel.Location = New System.Drawing.Point(1, 260)
        Me._middlePanel.Margin = New System.Windows.Forms.Padding(1)
        Me._middlePanel.Name = "_middlePanel"
        Me._middlePanel.Padding = New System.Windows.Forms.Padding(3)
        Me._middlePanel.Size = New System.Drawing.Size(522, 118)
        Me._middlePanel.TabIndex = 1
        '
        '_saveBtn
        '
        Me._saveBtn.Location = New System.Drawing.Point(415, 66)
        Me._saveBtn.Name = "_saveBtn"
        Me._saveBtn.Size = New System.Drawing.Size(60, 45)
        Me._saveBtn.TabIndex = 13
        Me._saveBtn.Tag = "D0121F0003"
        Me._saveBtn.Text = "Save"
        Me._saveBtn.UseVisualStyleBackColor = True
        '
        '_borderGroup
        '
        Me._borderGroup.Controls.Add(Me._viewFrameCheck)
        Me._borderGroup.Location = New System.Drawing.Point(265, 61)
        Me._borderGroup.Name = "_borderGroup"
        Me._borderGroup.Size = New System.Drawing.Size(115, 50)
        Me._borderGroup.TabIndex = 12
        Me._borderGroup.TabStop = False
        Me._borderGroup.Tag = "D0121F0021"
        Me._borderGroup.Text = "Outer frame"
        '
        '_viewFrameCheck
        '
        Me._viewFrameCheck.AutoSize = True
        Me._viewFrameCheck.Location = New System.Drawing.Point(10, 21)
        Me._viewFrameCheck.Name = "_viewFrameCheck"
        Me._viewFrameCheck.Size = New System.Drawing.Size(58, 19)
        Me._viewFrameCheck.TabIndex = 0
        Me._viewFrameCheck.Tag = "D0121F0022"
        Me._viewFrameCheck.Text = "Show"
        Me._viewFrameCheck.UseVisualStyleBackColor = True
        '
        '_colorGroup
        '
        Me._colorGroup.Controls.Add(Me._foreColorBtn)
        Me._colorGroup.Controls.Add(Me._backColorBtn)
        Me._colorGroup.Controls.Add(Me._colorLabel)
        Me._colorGroup.Location = New System.Drawing.Point(135, 5)
        Me._colorGroup.Name = "_colorGroup"
        Me._colorGroup.Size = New System.Drawing.Size(115, 106)
        Me._colorGroup.TabIndex = 11
        Me._colorGroup.TabStop = False
        Me._colorGroup.Tag = "D0007F0006"
        Me._colorGroup.Text = "Color"
        '
        '_foreColorBtn
        '
        Me._foreColorBtn.Location = New System.Drawing.Point(7, 20)
        Me._foreColorBtn.Name = "_foreColorBtn"
        Me._foreColorBtn.Size = New System.Drawing.Size(100, 23)
        Me._foreColorBtn.TabIndex = 2
        Me._foreColorBtn.Tag = "D0121F0017"
        Me._foreColorBtn.Text = "Fore Clolor..."
        Me._foreColorBtn.UseVisualStyleBackColor = True
        '
        '_backColorBtn
        '
        Me._backColorBtn.Location = New System.Drawing.Point(7, 49)
        Me._backColorBtn.Name = "_backColorBtn"
        Me._backColorBtn.Size = New System.Drawing.Size(100, 23)
        Me._backColorBtn.TabIndex = 3
        Me._backColorBtn.Tag = "D0121F0018"
        Me._backColorBtn.Text = "Back Color..."
        Me._backColorBtn.UseVisualStyleBackColor = True
        '
        '_colorLabel
        '
        Me._colorLabel.BackColor = System.Drawing.Color.Red
        Me._colorLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._colorLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._colorLabel.ForeColor = System.Drawing.Color.White
        Me._colorLabel.Location = New System.Drawing.Point(67, 77)
        Me._colorLabel.Name = "_colorLabel"
        Me._colorLabel.Size = New System.Drawing.Size(40, 20)
        Me._colorLabel.TabIndex = 6
        Me._colorLabel.Text = "ABC"
        Me._colorLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_alignGroup
        '
        Me._alignGroup.Controls.Add(Me._alignRightRadio)
        Me._alignGroup.Controls.Add(Me._alignCenterRadio)
        Me._alignGroup.Controls.Add(Me._alignLeftRadio)
        Me._alignGroup.Location = New System.Drawing.Point(265, 5)
        Me._alignGroup.Name = "_alignGroup"
        Me._alignGroup.Size = New System.Drawing.Size(210, 50)
        Me._alignGroup.TabIndex = 10
        Me._alignGroup.TabStop = False
        Me._alignGroup.Tag = "D0121F0019"
        Me._alignGroup.Text = "Text Alighn"
        '
        '_alignRightRadio
        '
        Me._alignRightRadio.AutoSize = True
        Me._alignRightRadio.Location = New System.Drawing.Point(150, 22)
        Me._alignRightRadio.Name = "_alignRightRadio"
        Me._alignRightRadio.Size = New System.Drawing.Size(55, 19)
        Me._alignRightRadio.TabIndex = 13
        Me._alignRightRadio.TabStop = True
        Me._alignRightRadio.Tag = "D0008F0003"
        Me._alignRightRadio.Text = "Right"
        Me._alignRightRadio.UseVisualStyleBackColor = True
        '
        '_alignCenterRadio
        '
        Me._alignCenterRadio.AutoSize = True
        Me._alignCenterRadio.Location = New System.Drawing.Point(80, 22)
        Me._alignCenterRadio.Name = "_alignCenterRadio"
        Me._alignCenterRadio.Size = New System.Drawing.Size(64, 19)
        Me._alignCenterRadio.TabIndex = 12
        Me._alignCenterRadio.TabStop = True
        Me._alignCenterRadio.Tag = "D0121F0020"
        Me._alignCenterRadio.Text = "Center"
        Me._alignCenterRadio.UseVisualStyleBackColor = True
        '
        '_alignLeftRadio
        '
        Me._alignLeftRadio.AutoSize = True
        Me._alignLeftRadio.Location = New System.Drawing.Point(10, 22)
        Me._alignLeftRadio.Name = "_alignLeftRadio"
        Me._alignLeftRadio.Size = New System.Drawing.Size(48, 19)
        Me._alignLeftRadio.TabIndex = 11
        Me._alignLeftRadio.TabStop = True
        Me._alignLeftRadio.Tag = "D0008F0002"
        Me._alignLeftRadio.Text = "Left"
        Me._alignLeftRadio.UseVisualStyleBackColor = True
        '
        'FontGroup
        '
        Me.FontGroup.Controls.Add(Me._fontNameLabel)
        Me.FontGroup.Controls.Add(Me._fontSelectButton)
        Me.FontGroup.Controls.Add(Me._fontHeightLabel)
        Me.FontGroup.Controls.Add(Me._fontHeightNum)
        Me.FontGroup.Location = New System.Drawing.Point(5, 5)
        Me.FontGroup.Name = "FontGroup"
        Me.FontGroup.Size = New System.Drawing.Size(115, 106)
        Me.FontGroup.TabIndex = 8
        Me.FontGroup.TabStop = False
        Me.FontGroup.Tag = "D0007F0003"
        Me.FontGroup.Text = "Font"
        '
        '_fontNameLabel
        '
        Me._fontNameLabel.AutoEllipsis = True
        Me._fontNameLabel.Location = New System.Drawing.Point(7, 79)
        Me._fontNameLabel.Name = "_fontNameLabel"
        Me._fontNameLabel.Size = New System.Drawing.Size(100, 18)
        Me._fontNameLabel.TabIndex = 6
        Me._fontNameLabel.Text = "Meiryo UI"
        '
        '_fontSelectButton
        '
        Me._fontSelectButton.Location = New System.Drawing.Point(7, 20)
        Me._fontSelectButton.Name = "_fontSelectButton"
        Me._fontSelectButton.Size = New System.Drawing.Size(100, 23)
        Me._fontSelectButton.TabIndex = 1
        Me._fontSelectButton.Tag = "D0005F0063"
        Me._fontSelectButton.Text = "Select..."
        Me._fontSelectButton.UseVisualStyleBackColor = True
        '
        '_fontHeightLabel
        '
        Me._fontHeightLabel.AutoSize = True
        Me._fontHeightLabel.Location = New System.Drawing.Point(7, 52)
        Me._fontHeightLabel.Name = "_fontHeightLabel"
        Me._fontHeightLabel.Size = New System.Drawing.Size(50, 15)
        Me._fontHeightLabel.TabIndex = 4
        Me._fontHeightLabel.Tag = "D0015F0025"
        Me._fontHeightLabel.Text = "Height:"
        '
        '_fontHeightNum
        '
        Me._fontHeightNum.Location = New System.Drawing.Point(57, 49)
        Me._fontHeightNum.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._fontHeightNum.Minimum = New Decimal(New Integer() {6, 0, 0, 0})
        Me._fontHeightNum.Name = "_fontHeightNum"
        Me._fontHeightNum.Size = New System.Drawing.Size(50, 23)
        Me._fontHeightNum.TabIndex = 5
        Me._fontHeightNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me._fontHeightNum.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        '_tempTab
        '
        Me._tempTab.Controls.Add(Me._note1Tab)
        Me._tempTab.Controls.Add(Me._note2Tab)
        Me._tempTab.Controls.Add(Me._note3Tab)
        Me._tempTab.Controls.Add(Me._free1Tab)
        Me._tempTab.Controls.Add(Me._free2Tab)
        Me._tempTab.Controls.Add(Me._free3Tab)
        Me._tempTab.Controls.Add(Me._free4Tab)
        Me._tempTab.Controls.Add(Me._free5Tab)
        Me._tempTab.Dock = System.Windows.Forms.DockStyle.Fill
        Me._tempTab.Location = New System.Drawing.Point(3, 3)
        Me._tempTab.Name = "_tempTab"
        Me._tempTab.SelectedIndex = 0
        Me._tempTab.Size = New System.Drawing.Size(518, 22)
        Me._tempTab.TabIndex = 3
        '
        '_note1Tab
        '
        Me._note1Tab.Location = New System.Drawing.Point(4, 24)
        Me._note1Tab.Name = "_note1Tab"
        Me._note1Tab.Padding = New System.Windows.Forms.Padding(3)
        Me._note1Tab.Size = New System.Drawing.Size(510, 0)
        Me._note1Tab.TabIndex = 0
        Me._note1Tab.Text = "線種、許容長等"
        Me._note1Tab.UseVisualStyleBackColor = True
        '
        '_note2Tab
        '
        Me._note2Tab.Location = New System.Drawing.Point(4, 24)
        Me._note2Tab.Name = "_note2Tab"
        Me._note2Tab.Padding = New System.Windows.Forms.Padding(3)
        Me._note2Tab.Size = New System.Drawing.Size(510, 0)
        Me._note2Tab.TabIndex = 1
        Me._note2Tab.Text = "注記"
        Me._note2Tab.UseVisualStyleBackColor = True
        '
        '_note3Tab
        '
        Me._note3Tab.Location = New System.Drawing.Point(4, 24)
        Me._note3Tab.Name = "_note3Tab"
        Me._note3Tab.Size = New System.Drawing.Size(510, 0)
        Me._note3Tab.TabIndex = 2
        Me._note3Tab.Text = "その他"
        Me._note3Tab.UseVisualStyleBackColor = True
        '
        '_free1Tab
        '
        Me._free1Tab.Location = New System.Drawing.Point(4, 24)
        Me._free1Tab.Name = "_free1Tab"
        Me._free1Tab.Size = New System.Drawing.Size(510, 0)
        Me._free1Tab.TabIndex = 3
        Me._free1Tab.Text = "フリー1"
        Me._free1Tab.UseVisualStyleBackColor = True
        '
        '_free2Tab
        '
        Me._free2Tab.Location = New System.Drawing.Point(4, 24)
        Me._free2Tab.Name = "_free2Tab"
        Me._free2Tab.Size = New System.Drawing.Size(510, 0)
        Me._free2Tab.TabIndex = 4
        Me._free2Tab.Text = "フリー2"
        Me._free2Tab.UseVisualStyleBackColor = True
        '
        '_free3Tab
        '
        Me._free3Tab.Location = New System.Drawing.Point(4, 24)
        Me._free3Tab.Name = "_free3Tab"
        Me._free3Tab.Size = New System.Drawing.Size(510, 0)
        Me._free3Tab.TabIndex = 5
        Me._free3Tab.Text = "フリー3"
        Me._free3Tab.UseVisualStyleBackColor = True
        '
        '_free4Tab
        '
        Me._free4Tab.Location = New System.Drawing.Point(4, 24)
        Me._free4Tab.Name = "_free4Tab"
        Me._free4Tab.Size = New System.Drawing.Size(510, 0)
        Me._free4Tab.TabIndex = 6
        Me._free4Tab.Text = "フリー4"
        Me._free4Tab.UseVisualStyleBackColor = True
        '
        '_free5Tab
        '
        Me._free5Tab.Location = New System.Drawing.Point(4, 24)
        Me._free5Tab.Name = "_free5Tab"
        Me._free5Tab.Size = New System.Drawing.Size(510, 0)
        Me._free5Tab.TabIndex = 7
        Me._free5Tab.Text = "フリー5"
        Me._free5Tab.UseVisualStyleBackColor = True
        '
        'TextTemplateDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(524, 411)
        Me.Controls.Add(Me._mainTable)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TextTemplateDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Text Settings"
        Me._mainTable.ResumeLayout(False)
        Me._topPanel.ResumeLayout(False)
        Me._topPanel.PerformLayout()
        Me._bottomPanel.ResumeLayout(False)
        Me._middlePanel.ResumeLayout(False)
        Me._borderGroup.ResumeLayout(False)
        Me._borderGroup.PerformLayout()
        Me._colorGroup.ResumeLayout(False)
        Me._alignGroup.ResumeLayout(False)
        Me._alignGroup.PerformLayout()
        Me.FontGroup.ResumeLayout(False)
        Me.FontGroup.PerformLayout()
        CType(Me._fontHeightNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me._tempTab.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _mainTable As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _topPanel As System.Windows.Forms.Panel
    Friend WithEvents _editTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _middlePanel As System.Windows.Forms.Panel
    Friend WithEvents _colorGroup As System.Windows.Forms.GroupBox
    Friend WithEvents _foreColorBtn As System.Windows.Forms.Button
    Friend WithEvents _backColorBtn As System.Windows.Forms.Button
    Friend WithEvents _colorLabel As System.Windows.Forms.Label
    Friend WithEvents _alignGroup As System.Windows.Forms.GroupBox
    Friend WithEvents _alignRightRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _alignCenterRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _alignLeftRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FontGroup As System.Windows.Forms.GroupBox
    Friend WithEvents _fontNameLabel As System.Windows.Forms.Label
    Friend WithEvents _fontSelectButton As System.Windows.Forms.Button
    Friend WithEvents _fontHeightLabel As System.Windows.Forms.Label
    Friend WithEvents _fontHeightNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents _borderGroup As System.Windows.Forms.GroupBox
    Friend WithEvents _viewFrameCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _saveBtn As System.Windows.Forms.Button
    Friend WithEvents _tempTab As System.Windows.Forms.TabControl
    Friend WithEvents _note1Tab As System.Windows.Forms.TabPage
    Friend WithEvents _note2Tab As System.Windows.Forms.TabPage
    Friend WithEvents _note3Tab As System.Windows.Forms.TabPage
    Friend WithEvents _free1Tab As System.Windows.Forms.TabPage
    Friend WithEvents _free2Tab As System.Windows.Forms.TabPage
    Friend WithEvents _free3Tab As System.Windows.Forms.TabPage
    Friend WithEvents _free4Tab As System.Windows.Forms.TabPage
    Friend WithEvents _free5Tab As System.Windows.Forms.TabPage
    Friend WithEvents _resetToDefaultButton As System.Windows.Forms.Button
End Class
