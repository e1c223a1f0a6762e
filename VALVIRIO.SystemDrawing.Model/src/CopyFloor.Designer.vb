<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CopyFloor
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
        Me._nameLabel = New System.Windows.Forms.Label()
        Me._elevationLabel = New System.Windows.Forms.Label()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._nameTextBox = New System.Windows.Forms.TextBox()
        Me._elevationNumUpDown = New System.Windows.Forms.NumericUpDown()
        Me._floorComboBox = New System.Windows.Forms.ComboBox()
        Me._floorLabel = New System.Windows.Forms.Label()
        Me._errorLabel = New System.Windows.Forms.Label()
        CType(Me._elevationNumUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_nameLabel
        '
        Me._nameLabel.AutoSize = True
        Me._nameLabel.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._nameLabel.Location = New System.Drawing.Point(12, 61)
        Me._nameLabel.Name = "_nameLabel"
        Me._nameLabel.Size = New System.Drawing.Size(100, 15)
        Me._nameLabel.TabIndex = 0
        Me._nameLabel.Tag = "D0065F0002"
        Me._nameLabel.Text = "New floor name :"
        '
        '_elevationLabel
        '
        Me._elevationLabel.AutoSize = True
        Me._elevationLabel.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._elevationLabel.Location = New System.Drawing.Point(12, 114)
        Me._elevationLabel.Name = "_elevationLabel"
        Me._elevationLabel.Size = New System.Drawing.Size(117, 15)
        Me._elevationLabel.TabIndex = 1
        Me._elevationLabel.Tag = "D0065F0003"
        Me._elevationLabel.Text = "New floor elevation :"
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._cancelButton.Location = New System.Drawing.Point(178, 177)
        Me._cancelButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 4
        Me._cancelButton.Tag = "D0019F0053"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._okButton.Location = New System.Drawing.Point(97, 177)
        Me._okButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 3
        Me._okButton.Tag = "D0019F0052"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_nameTextBox
        '
        Me._nameTextBox.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._nameTextBox.Location = New System.Drawing.Point(15, 80)
        Me._nameTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._nameTextBox.Name = "_nameTextBox"
        Me._nameTextBox.Size = New System.Drawing.Size(238, 21)
        Me._nameTextBox.TabIndex = 1
        '
        '_elevationNumUpDown
        '
        Me._elevationNumUpDown.DecimalPlaces = 2
        Me._elevationNumUpDown.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._elevationNumUpDown.Location = New System.Drawing.Point(15, 133)
        Me._elevationNumUpDown.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._elevationNumUpDown.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me._elevationNumUpDown.Name = "_elevationNumUpDown"
        Me._elevationNumUpDown.Size = New System.Drawing.Size(89, 21)
        Me._elevationNumUpDown.TabIndex = 2
        Me._elevationNumUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_floorComboBox
        '
        Me._floorComboBox.BackColor = System.Drawing.Color.White
        Me._floorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._floorComboBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._floorComboBox.FormattingEnabled = True
        Me._floorComboBox.Items.AddRange(New Object() {"High", "Medium", "Low"})
        Me._floorComboBox.Location = New System.Drawing.Point(15, 28)
        Me._floorComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._floorComboBox.Name = "_floorComboBox"
        Me._floorComboBox.Size = New System.Drawing.Size(238, 23)
        Me._floorComboBox.TabIndex = 0
        '
        '_floorLabel
        '
        Me._floorLabel.AutoSize = True
        Me._floorLabel.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._floorLabel.Location = New System.Drawing.Point(12, 9)
        Me._floorLabel.Name = "_floorLabel"
        Me._floorLabel.Size = New System.Drawing.Size(82, 15)
        Me._floorLabel.TabIndex = 12
        Me._floorLabel.Tag = "D0065F0001"
        Me._floorLabel.Text = "Floor to copy :"
        '
        '_errorLabel
        '
        Me._errorLabel.AutoSize = True
        Me._errorLabel.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._errorLabel.ForeColor = System.Drawing.Color.Red
        Me._errorLabel.Location = New System.Drawing.Point(12, 158)
        Me._errorLabel.Name = "_errorLabel"
        Me._errorLabel.Size = New System.Drawing.Size(137, 15)
        Me._errorLabel.TabIndex = 13
        Me._errorLabel.Tag = "D0065F0004"
        Me._errorLabel.Text = "Elevation already in use"
        Me._errorLabel.Visible = False
        '
        'CopyFloor
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(265, 211)
        Me.Controls.Add(Me._errorLabel)
        Me.Controls.Add(Me._floorLabel)
        Me.Controls.Add(Me._floorComboBox)
        Me.Controls.Add(Me._elevationNumUpDown)
        Me.Controls.Add(Me._nameTextBox)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._elevationLabel)
        Me.Controls.Add(Me._nameLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CopyFloor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "D0065F0000"
        Me.Text = "Copy Floor"
        CType(Me._elevationNumUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _nameLabel As System.Windows.Forms.Label
    Friend WithEvents _elevationLabel As System.Windows.Forms.Label
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _nameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _elevationNumUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _floorComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _floorLabel As System.Windows.Forms.Label
    Friend WithEvents _errorLabel As System.Windows.Forms.Label
End Class
