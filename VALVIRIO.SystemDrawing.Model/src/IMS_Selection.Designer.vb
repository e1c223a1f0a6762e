<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IMS_Selection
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
        Me._outdoorUnitLabel = New System.Windows.Forms.Label()
        Me._outdoorUnitComboBox = New System.Windows.Forms.ComboBox()
        Me._combinationLabel = New System.Windows.Forms.Label()
        Me._combinationComboBox = New System.Windows.Forms.ComboBox()
        Me._indoorUnitLabel = New System.Windows.Forms.Label()
        Me._indoorUnitComboBox1 = New System.Windows.Forms.ComboBox()
        Me._indoorUnitComboBox2 = New System.Windows.Forms.ComboBox()
        Me._indoorUnitComboBox3 = New System.Windows.Forms.ComboBox()
        Me._indoorUnitComboBox4 = New System.Windows.Forms.ComboBox()
        Me._indoorUnitComboBox5 = New System.Windows.Forms.ComboBox()
        Me._okButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_outdoorUnitLabel
        '
        Me._outdoorUnitLabel.Location = New System.Drawing.Point(12, 15)
        Me._outdoorUnitLabel.Name = "_outdoorUnitLabel"
        Me._outdoorUnitLabel.Size = New System.Drawing.Size(120, 18)
        Me._outdoorUnitLabel.TabIndex = 0
        Me._outdoorUnitLabel.Tag = ""
        Me._outdoorUnitLabel.Text = "Outdoor unit"
        '
        '_outdoorUnitComboBox
        '
        Me._outdoorUnitComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._outdoorUnitComboBox.Location = New System.Drawing.Point(138, 12)
        Me._outdoorUnitComboBox.Name = "_outdoorUnitComboBox"
        Me._outdoorUnitComboBox.Size = New System.Drawing.Size(240, 23)
        Me._outdoorUnitComboBox.TabIndex = 1
        '
        '_combinationLabel
        '
        Me._combinationLabel.Location = New System.Drawing.Point(12, 47)
        Me._combinationLabel.Name = "_combinationLabel"
        Me._combinationLabel.Size = New System.Drawing.Size(120, 18)
        Me._combinationLabel.TabIndex = 2
        Me._combinationLabel.Tag = ""
        Me._combinationLabel.Text = "Combination"
        '
        '_combinationComboBox
        '
        Me._combinationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._combinationComboBox.Location = New System.Drawing.Point(138, 44)
        Me._combinationComboBox.Name = "_combinationComboBox"
        Me._combinationComboBox.Size = New System.Drawing.Size(240, 23)
        Me._combinationComboBox.TabIndex = 3
        '
        '_indoorUnitLabel
        '
        Me._indoorUnitLabel.Location = New System.Drawing.Point(12, 79)
        Me._indoorUnitLabel.Name = "_indoorUnitLabel"
        Me._indoorUnitLabel.Size = New System.Drawing.Size(120, 18)
        Me._indoorUnitLabel.TabIndex = 4
        Me._indoorUnitLabel.Tag = "D0020F0005"
        Me._indoorUnitLabel.Text = "Indoor Unit"
        '
        '_indoorUnitComboBox1
        '
        Me._indoorUnitComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._indoorUnitComboBox1.Location = New System.Drawing.Point(138, 76)
        Me._indoorUnitComboBox1.Name = "_indoorUnitComboBox1"
        Me._indoorUnitComboBox1.Size = New System.Drawing.Size(240, 23)
        Me._indoorUnitComboBox1.TabIndex = 5
        '
        '_indoorUnitComboBox2
        '
        Me._indoorUnitComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._indoorUnitComboBox2.Location = New System.Drawing.Point(138, 105)
        Me._indoorUnitComboBox2.Name = "_indoorUnitComboBox2"
        Me._indoorUnitComboBox2.Size = New System.Drawing.Size(240, 23)
        Me._indoorUnitComboBox2.TabIndex = 6
        '
        '_indoorUnitComboBox3
        '
        Me._indoorUnitComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._indoorUnitComboBox3.Location = New System.Drawing.Point(138, 134)
        Me._indoorUnitComboBox3.Name = "_indoorUnitComboBox3"
        Me._indoorUnitComboBox3.Size = New System.Drawing.Size(240, 23)
        Me._indoorUnitComboBox3.TabIndex = 7
        '
        '_indoorUnitComboBox4
        '
        Me._indoorUnitComboBox4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._indoorUnitComboBox4.Location = New System.Drawing.Point(138, 163)
        Me._indoorUnitComboBox4.Name = "_indoorUnitComboBox4"
        Me._indoorUnitComboBox4.Size = New System.Drawing.Size(240, 23)
        Me._indoorUnitComboBox4.TabIndex = 8
        '
        '_indoorUnitComboBox5
        '
        Me._indoorUnitComboBox5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._indoorUnitComboBox5.Location = New System.Drawing.Point(138, 192)
        Me._indoorUnitComboBox5.Name = "_indoorUnitComboBox5"
        Me._indoorUnitComboBox5.Size = New System.Drawing.Size(240, 23)
        Me._indoorUnitComboBox5.TabIndex = 9
        '
        '_okButton
        '
        Me._okButton.Location = New System.Drawing.Point(222, 230)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 10
        Me._okButton.Tag = "D0019F0052"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(303, 230)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 11
        Me._cancelButton.Tag = "D0019F0053"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        'IMS_Selection
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(390, 265)
        Me.Controls.Add(Me._outdoorUnitLabel)
        Me.Controls.Add(Me._outdoorUnitComboBox)
        Me.Controls.Add(Me._combinationLabel)
        Me.Controls.Add(Me._combinationComboBox)
        Me.Controls.Add(Me._indoorUnitLabel)
        Me.Controls.Add(Me._indoorUnitComboBox1)
        Me.Controls.Add(Me._indoorUnitComboBox2)
        Me.Controls.Add(Me._indoorUnitComboBox3)
        Me.Controls.Add(Me._indoorUnitComboBox4)
        Me.Controls.Add(Me._indoorUnitComboBox5)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._cancelButton)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "IMS_Selection"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "IMS"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _outdoorUnitLabel As System.Windows.Forms.Label
    Friend WithEvents _outdoorUnitComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _combinationLabel As System.Windows.Forms.Label
    Friend WithEvents _combinationComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _indoorUnitLabel As System.Windows.Forms.Label
    Friend WithEvents _indoorUnitComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents _indoorUnitComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents _indoorUnitComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents _indoorUnitComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents _indoorUnitComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
End Class
