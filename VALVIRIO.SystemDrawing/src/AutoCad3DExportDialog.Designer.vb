<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoCad3DExportDialog
    Inherits DialogBase

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._okButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._modelNumberLegendOptionsGroupBox = New System.Windows.Forms.GroupBox()
        Me._fullModelNumbersRadioButton = New System.Windows.Forms.RadioButton()
        Me._legendTableRadioButton = New System.Windows.Forms.RadioButton()
        Me._fileNameLabel = New System.Windows.Forms.Label()
        Me._textOrientationOptionsGroupBox = New System.Windows.Forms.GroupBox()
        Me._labelsOnFloorPlaneRadioButton = New System.Windows.Forms.RadioButton()
        Me._labelsFaceCameraRadioButton = New System.Windows.Forms.RadioButton()
        Me._miscGroupBox = New System.Windows.Forms.GroupBox()
        Me._includeBorderCheckBox = New System.Windows.Forms.CheckBox()
        Me._modelNumberLegendOptionsGroupBox.SuspendLayout()
        Me._textOrientationOptionsGroupBox.SuspendLayout()
        Me._miscGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(256, 263)
        Me._okButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 0)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 4
        Me._okButton.Tag = "D0047F0005"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(337, 263)
        Me._cancelButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 0)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 5
        Me._cancelButton.Tag = "D0047F0006"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_modelNumberLegendOptionsGroupBox
        '
        Me._modelNumberLegendOptionsGroupBox.Controls.Add(Me._fullModelNumbersRadioButton)
        Me._modelNumberLegendOptionsGroupBox.Controls.Add(Me._legendTableRadioButton)
        Me._modelNumberLegendOptionsGroupBox.Location = New System.Drawing.Point(15, 37)
        Me._modelNumberLegendOptionsGroupBox.Name = "_modelNumberLegendOptionsGroupBox"
        Me._modelNumberLegendOptionsGroupBox.Size = New System.Drawing.Size(397, 76)
        Me._modelNumberLegendOptionsGroupBox.TabIndex = 1
        Me._modelNumberLegendOptionsGroupBox.TabStop = False
        Me._modelNumberLegendOptionsGroupBox.Tag = "D0074F0001"
        Me._modelNumberLegendOptionsGroupBox.Text = "Model Number/Legend Options"
        '
        '_fullModelNumbersRadioButton
        '
        Me._fullModelNumbersRadioButton.AutoSize = True
        Me._fullModelNumbersRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fullModelNumbersRadioButton.Location = New System.Drawing.Point(20, 45)
        Me._fullModelNumbersRadioButton.Name = "_fullModelNumbersRadioButton"
        Me._fullModelNumbersRadioButton.Size = New System.Drawing.Size(136, 19)
        Me._fullModelNumbersRadioButton.TabIndex = 1
        Me._fullModelNumbersRadioButton.Tag = "D0074F0003"
        Me._fullModelNumbersRadioButton.Text = "Full Model Numbers"
        Me._fullModelNumbersRadioButton.UseVisualStyleBackColor = True
        '
        '_legendTableRadioButton
        '
        Me._legendTableRadioButton.AutoSize = True
        Me._legendTableRadioButton.Checked = True
        Me._legendTableRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._legendTableRadioButton.Location = New System.Drawing.Point(20, 20)
        Me._legendTableRadioButton.Name = "_legendTableRadioButton"
        Me._legendTableRadioButton.Size = New System.Drawing.Size(100, 19)
        Me._legendTableRadioButton.TabIndex = 0
        Me._legendTableRadioButton.TabStop = True
        Me._legendTableRadioButton.Tag = "D0074F0002"
        Me._legendTableRadioButton.Text = "Legend Table"
        Me._legendTableRadioButton.UseVisualStyleBackColor = True
        '
        '_fileNameLabel
        '
        Me._fileNameLabel.AutoSize = True
        Me._fileNameLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._fileNameLabel.Location = New System.Drawing.Point(12, 9)
        Me._fileNameLabel.Name = "_fileNameLabel"
        Me._fileNameLabel.Size = New System.Drawing.Size(61, 15)
        Me._fileNameLabel.TabIndex = 0
        Me._fileNameLabel.Tag = ""
        Me._fileNameLabel.Text = "FileName"
        '
        '_textOrientationOptionsGroupBox
        '
        Me._textOrientationOptionsGroupBox.Controls.Add(Me._labelsOnFloorPlaneRadioButton)
        Me._textOrientationOptionsGroupBox.Controls.Add(Me._labelsFaceCameraRadioButton)
        Me._textOrientationOptionsGroupBox.Location = New System.Drawing.Point(15, 119)
        Me._textOrientationOptionsGroupBox.Name = "_textOrientationOptionsGroupBox"
        Me._textOrientationOptionsGroupBox.Size = New System.Drawing.Size(397, 76)
        Me._textOrientationOptionsGroupBox.TabIndex = 2
        Me._textOrientationOptionsGroupBox.TabStop = False
        Me._textOrientationOptionsGroupBox.Tag = "D0074F0004"
        Me._textOrientationOptionsGroupBox.Text = "Text Orientation Options"
        '
        '_labelsOnFloorPlaneRadioButton
        '
        Me._labelsOnFloorPlaneRadioButton.AutoSize = True
        Me._labelsOnFloorPlaneRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._labelsOnFloorPlaneRadioButton.Location = New System.Drawing.Point(20, 45)
        Me._labelsOnFloorPlaneRadioButton.Name = "_labelsOnFloorPlaneRadioButton"
        Me._labelsOnFloorPlaneRadioButton.Size = New System.Drawing.Size(148, 19)
        Me._labelsOnFloorPlaneRadioButton.TabIndex = 1
        Me._labelsOnFloorPlaneRadioButton.Tag = "D0074F0006"
        Me._labelsOnFloorPlaneRadioButton.Text = "Labels On Floor Plane"
        Me._labelsOnFloorPlaneRadioButton.UseVisualStyleBackColor = True
        '
        '_labelsFaceCameraRadioButton
        '
        Me._labelsFaceCameraRadioButton.AutoSize = True
        Me._labelsFaceCameraRadioButton.Checked = True
        Me._labelsFaceCameraRadioButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._labelsFaceCameraRadioButton.Location = New System.Drawing.Point(20, 20)
        Me._labelsFaceCameraRadioButton.Name = "_labelsFaceCameraRadioButton"
        Me._labelsFaceCameraRadioButton.Size = New System.Drawing.Size(141, 19)
        Me._labelsFaceCameraRadioButton.TabIndex = 0
        Me._labelsFaceCameraRadioButton.TabStop = True
        Me._labelsFaceCameraRadioButton.Tag = "D0074F0005"
        Me._labelsFaceCameraRadioButton.Text = "Labels Face Camera"
        Me._labelsFaceCameraRadioButton.UseVisualStyleBackColor = True
        '
        '_miscGroupBox
        '
        Me._miscGroupBox.Controls.Add(Me._includeBorderCheckBox)
        Me._miscGroupBox.Location = New System.Drawing.Point(15, 201)
        Me._miscGroupBox.Name = "_miscGroupBox"
        Me._miscGroupBox.Size = New System.Drawing.Size(397, 52)
        Me._miscGroupBox.TabIndex = 3
        Me._miscGroupBox.TabStop = False
        Me._miscGroupBox.Tag = "D0074F0007"
        Me._miscGroupBox.Text = "Misc"
        '
        '_includeBorderCheckBox
        '
        Me._includeBorderCheckBox.AutoSize = True
        Me._includeBorderCheckBox.Checked = True
        Me._includeBorderCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me._includeBorderCheckBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._includeBorderCheckBox.Location = New System.Drawing.Point(20, 20)
        Me._includeBorderCheckBox.Name = "_includeBorderCheckBox"
        Me._includeBorderCheckBox.Size = New System.Drawing.Size(257, 19)
        Me._includeBorderCheckBox.TabIndex = 4
        Me._includeBorderCheckBox.Tag = "D0074F0008"
        Me._includeBorderCheckBox.Text = "Include Border and Project/System Details"
        Me._includeBorderCheckBox.UseVisualStyleBackColor = True
        '
        'AutoCad3DExportDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(424, 297)
        Me.Controls.Add(Me._miscGroupBox)
        Me.Controls.Add(Me._textOrientationOptionsGroupBox)
        Me.Controls.Add(Me._fileNameLabel)
        Me.Controls.Add(Me._modelNumberLegendOptionsGroupBox)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._cancelButton)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AutoCad3DExportDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "AutoCad 3D Export Options"
        Me._modelNumberLegendOptionsGroupBox.ResumeLayout(False)
        Me._modelNumberLegendOptionsGroupBox.PerformLayout()
        Me._textOrientationOptionsGroupBox.ResumeLayout(False)
        Me._textOrientationOptionsGroupBox.PerformLayout()
        Me._miscGroupBox.ResumeLayout(False)
        Me._miscGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _modelNumberLegendOptionsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _fullModelNumbersRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _legendTableRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _fileNameLabel As System.Windows.Forms.Label
    Friend WithEvents _textOrientationOptionsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _labelsOnFloorPlaneRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _labelsFaceCameraRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _miscGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _includeBorderCheckBox As System.Windows.Forms.CheckBox
End Class
