<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InstDiagEditTextDialog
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

	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer

	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.okButton = New System.Windows.Forms.Button()
		Me.cancel_Button = New System.Windows.Forms.Button()
		Me.GroupBox4 = New System.Windows.Forms.GroupBox()
		Me.fontNameLabel = New System.Windows.Forms.Label()
		Me.chooseFontButton = New System.Windows.Forms.Button()
		Me._colorGroupBox = New System.Windows.Forms.GroupBox()
		Me.chooseColorButton = New System.Windows.Forms.Button()
		Me.colorSamplePictureBox = New System.Windows.Forms.PictureBox()
		Me.textHeightGroupBox = New System.Windows.Forms.GroupBox()
		Me.textHeightNumericUpDown = New System.Windows.Forms.NumericUpDown()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.commentTextBox = New System.Windows.Forms.TextBox()
		Me.GroupBox4.SuspendLayout()
		Me._colorGroupBox.SuspendLayout()
		CType(Me.colorSamplePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.textHeightGroupBox.SuspendLayout()
		CType(Me.textHeightNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupBox1.SuspendLayout()
		Me.SuspendLayout()
		'
		'okButton
		'
		Me.okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.okButton.Location = New System.Drawing.Point(305, 19)
		Me.okButton.Margin = New System.Windows.Forms.Padding(0, 0, 4, 0)
		Me.okButton.Name = "okButton"
		Me.okButton.Size = New System.Drawing.Size(98, 30)
		Me.okButton.TabIndex = 6
		Me.okButton.Tag = "D0007F0008"
		Me.okButton.Text = "OK"
		Me.okButton.UseVisualStyleBackColor = True
		'
		'cancel_Button
		'
		Me.cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cancel_Button.Location = New System.Drawing.Point(305, 55)
		Me.cancel_Button.Margin = New System.Windows.Forms.Padding(0)
		Me.cancel_Button.Name = "cancel_Button"
		Me.cancel_Button.Size = New System.Drawing.Size(98, 30)
		Me.cancel_Button.TabIndex = 7
		Me.cancel_Button.Tag = "D0007F0009"
		Me.cancel_Button.Text = "キャンセル"
		Me.cancel_Button.UseVisualStyleBackColor = True
		'
		'GroupBox4
		'
		Me.GroupBox4.Controls.Add(Me.fontNameLabel)
		Me.GroupBox4.Controls.Add(Me.chooseFontButton)
		Me.GroupBox4.Location = New System.Drawing.Point(12, 124)
		Me.GroupBox4.Name = "GroupBox4"
		Me.GroupBox4.Size = New System.Drawing.Size(284, 52)
		Me.GroupBox4.TabIndex = 2
		Me.GroupBox4.TabStop = False
		Me.GroupBox4.Tag = "D0007F0003"
		Me.GroupBox4.Text = "フォント"
		'
		'fontNameLabel
		'
		Me.fontNameLabel.AutoSize = True
		Me.fontNameLabel.Location = New System.Drawing.Point(12, 23)
		Me.fontNameLabel.Name = "fontNameLabel"
		Me.fontNameLabel.Size = New System.Drawing.Size(72, 15)
		Me.fontNameLabel.TabIndex = 0
		Me.fontNameLabel.Text = "Font Name"
		'
		'chooseFontButton
		'
		Me.chooseFontButton.Location = New System.Drawing.Point(181, 16)
		Me.chooseFontButton.Name = "chooseFontButton"
		Me.chooseFontButton.Size = New System.Drawing.Size(98, 30)
		Me.chooseFontButton.TabIndex = 3
		Me.chooseFontButton.Tag = "D0007F0004"
		Me.chooseFontButton.Text = "フォント選択..."
		Me.chooseFontButton.UseVisualStyleBackColor = True
		'
		'_colorGroupBox
		'
		Me._colorGroupBox.Controls.Add(Me.chooseColorButton)
		Me._colorGroupBox.Controls.Add(Me.colorSamplePictureBox)
		Me._colorGroupBox.Location = New System.Drawing.Point(142, 182)
		Me._colorGroupBox.Name = "_colorGroupBox"
		Me._colorGroupBox.Size = New System.Drawing.Size(154, 50)
		Me._colorGroupBox.TabIndex = 4
		Me._colorGroupBox.TabStop = False
		Me._colorGroupBox.Tag = "D0007F0006"
		Me._colorGroupBox.Text = "色"
		'
		'chooseColorButton
		'
		Me.chooseColorButton.Location = New System.Drawing.Point(51, 14)
		Me.chooseColorButton.Name = "chooseColorButton"
		Me.chooseColorButton.Size = New System.Drawing.Size(98, 30)
		Me.chooseColorButton.TabIndex = 5
		Me.chooseColorButton.Tag = "D0007F0007"
		Me.chooseColorButton.Text = "色選択..."
		Me.chooseColorButton.UseVisualStyleBackColor = True
		'
		'colorSamplePictureBox
		'
		Me.colorSamplePictureBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.colorSamplePictureBox.Location = New System.Drawing.Point(11, 20)
		Me.colorSamplePictureBox.Name = "colorSamplePictureBox"
		Me.colorSamplePictureBox.Size = New System.Drawing.Size(20, 19)
		Me.colorSamplePictureBox.TabIndex = 0
		Me.colorSamplePictureBox.TabStop = False
		'
		'textHeightGroupBox
		'
		Me.textHeightGroupBox.Controls.Add(Me.textHeightNumericUpDown)
		Me.textHeightGroupBox.Location = New System.Drawing.Point(12, 182)
		Me.textHeightGroupBox.Name = "textHeightGroupBox"
		Me.textHeightGroupBox.Size = New System.Drawing.Size(124, 50)
		Me.textHeightGroupBox.TabIndex = 3
		Me.textHeightGroupBox.TabStop = False
		Me.textHeightGroupBox.Tag = "D0007F0005"
		Me.textHeightGroupBox.Text = "文字の高さ"
		'
		'textHeightNumericUpDown
		'
		Me.textHeightNumericUpDown.Location = New System.Drawing.Point(6, 18)
		Me.textHeightNumericUpDown.Name = "textHeightNumericUpDown"
		Me.textHeightNumericUpDown.Size = New System.Drawing.Size(53, 23)
		Me.textHeightNumericUpDown.TabIndex = 4
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.commentTextBox)
		Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(284, 106)
		Me.GroupBox1.TabIndex = 0
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Tag = "D0007F0001"
		Me.GroupBox1.Text = "テキスト"
		'
		'commentTextBox
		'
		Me.commentTextBox.AcceptsReturn = True
		Me.commentTextBox.Location = New System.Drawing.Point(6, 18)
		Me.commentTextBox.MaxLength = 64
		Me.commentTextBox.Multiline = True
		Me.commentTextBox.Name = "commentTextBox"
		Me.commentTextBox.Size = New System.Drawing.Size(272, 82)
		Me.commentTextBox.TabIndex = 1
		'
		'InstDiagEditTextDialog
		'
		Me.AcceptButton = Me.okButton
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.CancelButton = Me.cancel_Button
		Me.ClientSize = New System.Drawing.Size(416, 256)
		Me.Controls.Add(Me.GroupBox4)
		Me.Controls.Add(Me._colorGroupBox)
		Me.Controls.Add(Me.textHeightGroupBox)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.cancel_Button)
		Me.Controls.Add(Me.okButton)
		Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "InstDiagEditTextDialog"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Tag = ""
		Me.Text = "コメントの設定"
		Me.GroupBox4.ResumeLayout(False)
		Me.GroupBox4.PerformLayout()
		Me._colorGroupBox.ResumeLayout(False)
		CType(Me.colorSamplePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
		Me.textHeightGroupBox.ResumeLayout(False)
		CType(Me.textHeightNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents cancel_Button As System.Windows.Forms.Button
	Friend WithEvents okButton As System.Windows.Forms.Button
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents commentTextBox As System.Windows.Forms.TextBox
	Friend WithEvents textHeightGroupBox As System.Windows.Forms.GroupBox
	Friend WithEvents textHeightNumericUpDown As System.Windows.Forms.NumericUpDown
	Friend WithEvents _colorGroupBox As System.Windows.Forms.GroupBox
	Friend WithEvents chooseColorButton As System.Windows.Forms.Button
	Friend WithEvents colorSamplePictureBox As System.Windows.Forms.PictureBox
	Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
	Friend WithEvents chooseFontButton As System.Windows.Forms.Button
	Friend WithEvents fontNameLabel As System.Windows.Forms.Label
End Class
