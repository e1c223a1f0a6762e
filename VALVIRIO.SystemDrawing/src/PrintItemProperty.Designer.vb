<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintItemProperty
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
        Me.okButton = New System.Windows.Forms.Button()
        Me.cancel_Button = New System.Windows.Forms.Button()
        Me.printItemNameGroupBox = New System.Windows.Forms.GroupBox()
        Me.printItemNameTextBox = New System.Windows.Forms.TextBox()
        Me.systemDiagramSizeGroupBox = New System.Windows.Forms.GroupBox()
        Me.diagramSizeUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._orientationLabel = New System.Windows.Forms.Label()
        Me._orientationComboBox = New System.Windows.Forms.ComboBox()
        Me.printItemNameGroupBox.SuspendLayout()
        Me.systemDiagramSizeGroupBox.SuspendLayout()
        CType(Me.diagramSizeUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'okButton
        '
        Me.okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.okButton.Location = New System.Drawing.Point(285, 12)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(98, 30)
        Me.okButton.TabIndex = 2
        Me.okButton.Tag = "D0016F0003"
        Me.okButton.Text = "OK"
        Me.okButton.UseVisualStyleBackColor = True
        '
        'cancel_Button
        '
        Me.cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancel_Button.Location = New System.Drawing.Point(285, 48)
        Me.cancel_Button.Name = "cancel_Button"
        Me.cancel_Button.Size = New System.Drawing.Size(98, 30)
        Me.cancel_Button.TabIndex = 3
        Me.cancel_Button.Tag = "D0016F0004"
        Me.cancel_Button.Text = "キャンセル"
        Me.cancel_Button.UseVisualStyleBackColor = True
        '
        'printItemNameGroupBox
        '
        Me.printItemNameGroupBox.Controls.Add(Me.printItemNameTextBox)
        Me.printItemNameGroupBox.Location = New System.Drawing.Point(8, 4)
        Me.printItemNameGroupBox.Margin = New System.Windows.Forms.Padding(0)
        Me.printItemNameGroupBox.Name = "printItemNameGroupBox"
        Me.printItemNameGroupBox.Size = New System.Drawing.Size(267, 49)
        Me.printItemNameGroupBox.TabIndex = 0
        Me.printItemNameGroupBox.TabStop = False
        Me.printItemNameGroupBox.Tag = "D0016F0000"
        Me.printItemNameGroupBox.Text = "印刷項目の名前"
        '
        'printItemNameTextBox
        '
        Me.printItemNameTextBox.Location = New System.Drawing.Point(11, 18)
        Me.printItemNameTextBox.MaxLength = 128
        Me.printItemNameTextBox.Name = "printItemNameTextBox"
        Me.printItemNameTextBox.Size = New System.Drawing.Size(241, 21)
        Me.printItemNameTextBox.TabIndex = 0
        '
        'systemDiagramSizeGroupBox
        '
        Me.systemDiagramSizeGroupBox.Controls.Add(Me.diagramSizeUpDown)
        Me.systemDiagramSizeGroupBox.Controls.Add(Me.Label1)
        Me.systemDiagramSizeGroupBox.Location = New System.Drawing.Point(238, 95)
        Me.systemDiagramSizeGroupBox.Margin = New System.Windows.Forms.Padding(3, 5, 3, 3)
        Me.systemDiagramSizeGroupBox.Name = "systemDiagramSizeGroupBox"
        Me.systemDiagramSizeGroupBox.Size = New System.Drawing.Size(267, 49)
        Me.systemDiagramSizeGroupBox.TabIndex = 1
        Me.systemDiagramSizeGroupBox.TabStop = False
        Me.systemDiagramSizeGroupBox.Tag = "D0016F0001"
        Me.systemDiagramSizeGroupBox.Text = "系統図の大きさ"
        Me.systemDiagramSizeGroupBox.Visible = False
        '
        'diagramSizeUpDown
        '
        Me.diagramSizeUpDown.Location = New System.Drawing.Point(11, 18)
        Me.diagramSizeUpDown.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.diagramSizeUpDown.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.diagramSizeUpDown.Name = "diagramSizeUpDown"
        Me.diagramSizeUpDown.Size = New System.Drawing.Size(76, 21)
        Me.diagramSizeUpDown.TabIndex = 0
        Me.diagramSizeUpDown.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(93, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 15)
        Me.Label1.TabIndex = 1
        Me.Label1.Tag = "D0016F0002"
        Me.Label1.Text = "ブロック"
        '
        '_orientationLabel
        '
        Me._orientationLabel.AutoSize = True
        Me._orientationLabel.Location = New System.Drawing.Point(16, 73)
        Me._orientationLabel.Name = "_orientationLabel"
        Me._orientationLabel.Size = New System.Drawing.Size(55, 15)
        Me._orientationLabel.TabIndex = 4
        Me._orientationLabel.Tag = "D0016F0006"
        Me._orientationLabel.Text = "印刷方向"
        '
        '_orientationComboBox
        '
        Me._orientationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._orientationComboBox.FormattingEnabled = True
        Me._orientationComboBox.Items.AddRange(New Object() {"Landscape", "Portrait"})
        Me._orientationComboBox.Location = New System.Drawing.Point(89, 70)
        Me._orientationComboBox.Name = "_orientationComboBox"
        Me._orientationComboBox.Size = New System.Drawing.Size(121, 23)
        Me._orientationComboBox.TabIndex = 2
        '
        'PrintItemProperty
        '
        Me.AcceptButton = Me.okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cancel_Button
        Me.ClientSize = New System.Drawing.Size(390, 116)
        Me.Controls.Add(Me._orientationComboBox)
        Me.Controls.Add(Me._orientationLabel)
        Me.Controls.Add(Me.systemDiagramSizeGroupBox)
        Me.Controls.Add(Me.printItemNameGroupBox)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.cancel_Button)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrintItemProperty"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = ""
        Me.Text = "システム図の印刷項目プロパティ"
        Me.printItemNameGroupBox.ResumeLayout(False)
        Me.printItemNameGroupBox.PerformLayout()
        Me.systemDiagramSizeGroupBox.ResumeLayout(False)
        Me.systemDiagramSizeGroupBox.PerformLayout()
        CType(Me.diagramSizeUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents cancel_Button As System.Windows.Forms.Button
    Friend WithEvents printItemNameGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents printItemNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents systemDiagramSizeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents diagramSizeUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _orientationLabel As System.Windows.Forms.Label
    Friend WithEvents _orientationComboBox As System.Windows.Forms.ComboBox
End Class
