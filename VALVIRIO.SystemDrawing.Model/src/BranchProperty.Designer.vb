<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BranchProperty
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
		Me._nameLabel = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me._cancelButton = New System.Windows.Forms.Button
		Me._okButton = New System.Windows.Forms.Button
		Me._nameTextBox = New System.Windows.Forms.TextBox
		Me.UnitBox = New System.Windows.Forms.GroupBox
		Me._autoButton = New System.Windows.Forms.Button
		Me._equivalentLengthUpDown = New System.Windows.Forms.NumericUpDown
		Me._equivalentRatioUpDown = New System.Windows.Forms.NumericUpDown
		Me.Label52 = New System.Windows.Forms.Label
		Me.Label51 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label33 = New System.Windows.Forms.Label
		Me._bendCountLongUpDown = New System.Windows.Forms.NumericUpDown
		Me._bendCountNormalUpDown = New System.Windows.Forms.NumericUpDown
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me._pipeLengthNumUpDown = New System.Windows.Forms.NumericUpDown
		Me.UnitBox.SuspendLayout()
		CType(Me._equivalentLengthUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._equivalentRatioUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._bendCountLongUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._bendCountNormalUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._pipeLengthNumUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'_nameLabel
		'
		Me._nameLabel.AutoSize = True
		Me._nameLabel.Font = New System.Drawing.Font("Arial", 9.0!)
		Me._nameLabel.Location = New System.Drawing.Point(12, 14)
		Me._nameLabel.Name = "_nameLabel"
		Me._nameLabel.Size = New System.Drawing.Size(41, 15)
		Me._nameLabel.TabIndex = 0
		Me._nameLabel.Tag = "D0019F0021"
		Me._nameLabel.Text = "Name"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!)
		Me.Label2.Location = New System.Drawing.Point(12, 40)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(73, 15)
		Me.Label2.TabIndex = 1
		Me.Label2.Tag = "D0001F0184"
		Me.Label2.Text = "Pipe Length"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Font = New System.Drawing.Font("Arial", 9.0!)
		Me.Label3.Location = New System.Drawing.Point(199, 40)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(18, 15)
		Me.Label3.TabIndex = 2
		Me.Label3.Tag = "D0015F0018"
		Me.Label3.Text = "m"
		'
		'_cancelButton
		'
		Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me._cancelButton.Font = New System.Drawing.Font("Arial", 9.0!)
		Me._cancelButton.Location = New System.Drawing.Point(178, 294)
		Me._cancelButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me._cancelButton.Name = "_cancelButton"
		Me._cancelButton.Size = New System.Drawing.Size(75, 23)
		Me._cancelButton.TabIndex = 10
		Me._cancelButton.Tag = "D0011F0000"
		Me._cancelButton.Text = "Cancel"
		Me._cancelButton.UseVisualStyleBackColor = True
		'
		'_okButton
		'
		Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._okButton.Font = New System.Drawing.Font("Arial", 9.0!)
		Me._okButton.Location = New System.Drawing.Point(97, 294)
		Me._okButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me._okButton.Name = "_okButton"
		Me._okButton.Size = New System.Drawing.Size(75, 23)
		Me._okButton.TabIndex = 9
		Me._okButton.Tag = "D0010F0007"
		Me._okButton.Text = "OK"
		Me._okButton.UseVisualStyleBackColor = True
		'
		'_nameTextBox
		'
		Me._nameTextBox.Font = New System.Drawing.Font("Arial", 9.0!)
		Me._nameTextBox.Location = New System.Drawing.Point(104, 10)
		Me._nameTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me._nameTextBox.Name = "_nameTextBox"
		Me._nameTextBox.Size = New System.Drawing.Size(101, 21)
		Me._nameTextBox.TabIndex = 1
		'
		'UnitBox
		'
		Me.UnitBox.Controls.Add(Me._autoButton)
		Me.UnitBox.Controls.Add(Me._equivalentLengthUpDown)
		Me.UnitBox.Controls.Add(Me._equivalentRatioUpDown)
		Me.UnitBox.Controls.Add(Me.Label52)
		Me.UnitBox.Controls.Add(Me.Label51)
		Me.UnitBox.Controls.Add(Me.Label5)
		Me.UnitBox.Controls.Add(Me.Label4)
		Me.UnitBox.Controls.Add(Me.Label33)
		Me.UnitBox.Controls.Add(Me._bendCountLongUpDown)
		Me.UnitBox.Controls.Add(Me._bendCountNormalUpDown)
		Me.UnitBox.Controls.Add(Me.Label9)
		Me.UnitBox.Controls.Add(Me.Label7)
		Me.UnitBox.Font = New System.Drawing.Font("Arial", 9.0!)
		Me.UnitBox.Location = New System.Drawing.Point(10, 69)
		Me.UnitBox.Name = "UnitBox"
		Me.UnitBox.Size = New System.Drawing.Size(243, 212)
		Me.UnitBox.TabIndex = 3
		Me.UnitBox.TabStop = False
		Me.UnitBox.Tag = ""
		'
		'_autoButton
		'
		Me._autoButton.BackgroundImage = My.Resources.Resources.autocheck_btn
		Me._autoButton.Font = New System.Drawing.Font("Arial", 9.0!)
		Me._autoButton.Location = New System.Drawing.Point(140, 39)
		Me._autoButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me._autoButton.Name = "_autoButton"
		Me._autoButton.Size = New System.Drawing.Size(51, 23)
		Me._autoButton.TabIndex = 5
		Me._autoButton.Tag = "D0020F0071"
		Me._autoButton.Text = "Auto"
		Me._autoButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me._autoButton.UseVisualStyleBackColor = True
		'
		'_equivalentLengthUpDown
		'
		Me._equivalentLengthUpDown.DecimalPlaces = 2
		Me._equivalentLengthUpDown.Location = New System.Drawing.Point(69, 176)
		Me._equivalentLengthUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me._equivalentLengthUpDown.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
		Me._equivalentLengthUpDown.Name = "_equivalentLengthUpDown"
		Me._equivalentLengthUpDown.Size = New System.Drawing.Size(99, 21)
		Me._equivalentLengthUpDown.TabIndex = 8
		Me._equivalentLengthUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'_equivalentRatioUpDown
		'
		Me._equivalentRatioUpDown.DecimalPlaces = 1
		Me._equivalentRatioUpDown.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me._equivalentRatioUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
		Me._equivalentRatioUpDown.Location = New System.Drawing.Point(69, 41)
		Me._equivalentRatioUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me._equivalentRatioUpDown.Name = "_equivalentRatioUpDown"
		Me._equivalentRatioUpDown.Size = New System.Drawing.Size(65, 21)
		Me._equivalentRatioUpDown.TabIndex = 4
		Me._equivalentRatioUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me._equivalentRatioUpDown.Value = New Decimal(New Integer() {12, 0, 0, 65536})
		'
		'Label52
		'
		Me.Label52.AutoSize = True
		Me.Label52.Location = New System.Drawing.Point(141, 130)
		Me.Label52.Name = "Label52"
		Me.Label52.Size = New System.Drawing.Size(27, 15)
		Me.Label52.TabIndex = 41
		Me.Label52.Tag = "D0020F0073"
		Me.Label52.Text = "90゜"
		'
		'Label51
		'
		Me.Label51.AutoSize = True
		Me.Label51.Location = New System.Drawing.Point(141, 100)
		Me.Label51.Name = "Label51"
		Me.Label51.Size = New System.Drawing.Size(27, 15)
		Me.Label51.TabIndex = 40
		Me.Label51.Tag = "D0020F0073"
		Me.Label51.Text = "90゜"
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Font = New System.Drawing.Font("Arial", 9.0!)
		Me.Label5.Location = New System.Drawing.Point(11, 74)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(104, 15)
		Me.Label5.TabIndex = 1
		Me.Label5.Tag = "D0086F0000"
		Me.Label5.Text = "Number of Bends"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Font = New System.Drawing.Font("Arial", 9.0!)
		Me.Label4.Location = New System.Drawing.Point(11, 17)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(137, 15)
		Me.Label4.TabIndex = 1
		Me.Label4.Tag = "D0014F0017"
		Me.Label4.Text = "Equivalent Length Ratio"
		'
		'Label33
		'
		Me.Label33.AutoSize = True
		Me.Label33.Location = New System.Drawing.Point(167, 130)
		Me.Label33.Name = "Label33"
		Me.Label33.Size = New System.Drawing.Size(69, 15)
		Me.Label33.TabIndex = 39
		Me.Label33.Tag = "D0019F0081"
		Me.Label33.Text = "long radius"
		'
		'_bendCountLongUpDown
		'
		Me._bendCountLongUpDown.Location = New System.Drawing.Point(69, 122)
		Me._bendCountLongUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me._bendCountLongUpDown.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
		Me._bendCountLongUpDown.Name = "_bendCountLongUpDown"
		Me._bendCountLongUpDown.Size = New System.Drawing.Size(65, 21)
		Me._bendCountLongUpDown.TabIndex = 7
		Me._bendCountLongUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'_bendCountNormalUpDown
		'
		Me._bendCountNormalUpDown.Location = New System.Drawing.Point(69, 98)
		Me._bendCountNormalUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me._bendCountNormalUpDown.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
		Me._bendCountNormalUpDown.Name = "_bendCountNormalUpDown"
		Me._bendCountNormalUpDown.Size = New System.Drawing.Size(65, 21)
		Me._bendCountNormalUpDown.TabIndex = 6
		Me._bendCountNormalUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.Location = New System.Drawing.Point(174, 178)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(18, 15)
		Me.Label9.TabIndex = 28
		Me.Label9.Tag = "D0015F0018"
		Me.Label9.Text = "m"
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.Location = New System.Drawing.Point(11, 157)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(105, 15)
		Me.Label7.TabIndex = 26
		Me.Label7.Tag = "D0086F0001"
		Me.Label7.Text = "Equivalent Length"
		'
		'_pipeLengthNumUpDown
		'
		Me._pipeLengthNumUpDown.DecimalPlaces = 2
		Me._pipeLengthNumUpDown.Font = New System.Drawing.Font("Arial", 9.0!)
		Me._pipeLengthNumUpDown.Location = New System.Drawing.Point(104, 37)
		Me._pipeLengthNumUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me._pipeLengthNumUpDown.Maximum = New Decimal(New Integer() {99999, 0, 0, 131072})
		Me._pipeLengthNumUpDown.Name = "_pipeLengthNumUpDown"
		Me._pipeLengthNumUpDown.Size = New System.Drawing.Size(89, 21)
		Me._pipeLengthNumUpDown.TabIndex = 2
		Me._pipeLengthNumUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'BranchProperty
		'
		Me.AcceptButton = Me._okButton
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.CancelButton = Me._cancelButton
		Me.ClientSize = New System.Drawing.Size(265, 328)
		Me.Controls.Add(Me._pipeLengthNumUpDown)
		Me.Controls.Add(Me.UnitBox)
		Me.Controls.Add(Me._nameTextBox)
		Me.Controls.Add(Me._cancelButton)
		Me.Controls.Add(Me._okButton)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me._nameLabel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "BranchProperty"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Tag = "D0001F0046"
		Me.Text = "Property"
		Me.UnitBox.ResumeLayout(False)
		Me.UnitBox.PerformLayout()
		CType(Me._equivalentLengthUpDown, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._equivalentRatioUpDown, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._bendCountLongUpDown, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._bendCountNormalUpDown, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._pipeLengthNumUpDown, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents _nameLabel As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents _cancelButton As System.Windows.Forms.Button
	Friend WithEvents _okButton As System.Windows.Forms.Button
	Friend WithEvents _nameTextBox As System.Windows.Forms.TextBox
	Friend WithEvents UnitBox As System.Windows.Forms.GroupBox
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Label52 As System.Windows.Forms.Label
	Friend WithEvents Label51 As System.Windows.Forms.Label
	Friend WithEvents Label33 As System.Windows.Forms.Label
	Friend WithEvents _bendCountLongUpDown As System.Windows.Forms.NumericUpDown
	Friend WithEvents _bendCountNormalUpDown As System.Windows.Forms.NumericUpDown
	Friend WithEvents _equivalentRatioUpDown As System.Windows.Forms.NumericUpDown
	Friend WithEvents _pipeLengthNumUpDown As System.Windows.Forms.NumericUpDown
	Friend WithEvents _equivalentLengthUpDown As System.Windows.Forms.NumericUpDown
	Friend WithEvents _autoButton As System.Windows.Forms.Button
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label

End Class
