<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RelayInterfaceDialog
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
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me._netRelayNameTextBox = New System.Windows.Forms.TextBox
		Me._netRelayAddress = New System.Windows.Forms.NumericUpDown
		Me._cancelButton = New System.Windows.Forms.Button
		Me._okButton = New System.Windows.Forms.Button
		Me._errorLabel = New System.Windows.Forms.Label
		CType(Me._netRelayAddress, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!)
		Me.Label1.Location = New System.Drawing.Point(19, 23)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(58, 14)
		Me.Label1.TabIndex = 0
		Me.Label1.Tag = "D0023F0005"
		Me.Label1.Text = "機器名称:"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!)
		Me.Label2.Location = New System.Drawing.Point(19, 66)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(81, 14)
		Me.Label2.TabIndex = 1
		Me.Label2.Tag = "D0023F0006"
		Me.Label2.Text = "中継I/Fアドレス:"
		'
		'_netRelayNameTextBox
		'
		Me._netRelayNameTextBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._netRelayNameTextBox.Location = New System.Drawing.Point(106, 20)
		Me._netRelayNameTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me._netRelayNameTextBox.Name = "_netRelayNameTextBox"
		Me._netRelayNameTextBox.Size = New System.Drawing.Size(159, 20)
		Me._netRelayNameTextBox.TabIndex = 6
		'
		'_netRelayAddress
		'
		Me._netRelayAddress.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._netRelayAddress.Location = New System.Drawing.Point(185, 63)
		Me._netRelayAddress.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me._netRelayAddress.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
		Me._netRelayAddress.Name = "_netRelayAddress"
		Me._netRelayAddress.Size = New System.Drawing.Size(80, 21)
		Me._netRelayAddress.TabIndex = 19
		Me._netRelayAddress.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'_cancelButton
		'
		Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me._cancelButton.Location = New System.Drawing.Point(192, 125)
		Me._cancelButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me._cancelButton.Name = "_cancelButton"
		Me._cancelButton.Size = New System.Drawing.Size(80, 22)
		Me._cancelButton.TabIndex = 40
		Me._cancelButton.Tag = "D0020F0100"
		Me._cancelButton.Text = "Cancel"
		Me._cancelButton.UseVisualStyleBackColor = True
		'
		'_okButton
		'
		Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me._okButton.Location = New System.Drawing.Point(106, 125)
		Me._okButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me._okButton.Name = "_okButton"
		Me._okButton.Size = New System.Drawing.Size(80, 22)
		Me._okButton.TabIndex = 39
		Me._okButton.Tag = "D0020F0099"
		Me._okButton.Text = "OK"
		Me._okButton.UseVisualStyleBackColor = True
		'
		'_errorLabel
		'
		Me._errorLabel.AutoSize = True
		Me._errorLabel.Font = New System.Drawing.Font("Arial", 9.0!)
		Me._errorLabel.ForeColor = System.Drawing.Color.Red
		Me._errorLabel.Location = New System.Drawing.Point(19, 106)
		Me._errorLabel.Name = "_errorLabel"
		Me._errorLabel.Size = New System.Drawing.Size(182, 15)
		Me._errorLabel.TabIndex = 41
		Me._errorLabel.Tag = "D0023F0011"
		Me._errorLabel.Text = "Relay I/F Address already in use"
		Me._errorLabel.Visible = False
		'
		'RelayInterfaceDialog
		'
		Me.AcceptButton = Me._okButton
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me._cancelButton
		Me.ClientSize = New System.Drawing.Size(284, 160)
		Me.Controls.Add(Me._errorLabel)
		Me.Controls.Add(Me._cancelButton)
		Me.Controls.Add(Me._okButton)
		Me.Controls.Add(Me._netRelayAddress)
		Me.Controls.Add(Me._netRelayNameTextBox)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "RelayInterfaceDialog"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "RelayInterfaceDialog"
		CType(Me._netRelayAddress, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents _netRelayNameTextBox As System.Windows.Forms.TextBox
	Friend WithEvents _netRelayAddress As System.Windows.Forms.NumericUpDown
	Friend WithEvents _cancelButton As System.Windows.Forms.Button
	Friend WithEvents _okButton As System.Windows.Forms.Button
	Friend WithEvents _errorLabel As System.Windows.Forms.Label
End Class
