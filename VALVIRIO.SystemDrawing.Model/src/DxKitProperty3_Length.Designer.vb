<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DxKitProperty3_Length
    Inherits DialogBaseBase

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._lengthNumericUpDown = New System.Windows.Forms.NumericUpDown
        Me._unitLabel = New System.Windows.Forms.Label
        Me._okButton = New System.Windows.Forms.Button
        Me._cancelButton = New System.Windows.Forms.Button
        CType(Me._lengthNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_lengthNumericUpDown
        '
        Me._lengthNumericUpDown.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._lengthNumericUpDown.Location = New System.Drawing.Point(12, 12)
        Me._lengthNumericUpDown.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me._lengthNumericUpDown.Name = "_lengthNumericUpDown"
        Me._lengthNumericUpDown.Size = New System.Drawing.Size(100, 21)
        Me._lengthNumericUpDown.TabIndex = 0
        Me._lengthNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_unitLabel
        '
        Me._unitLabel.AutoSize = True
        Me._unitLabel.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._unitLabel.Location = New System.Drawing.Point(118, 15)
        Me._unitLabel.Name = "_unitLabel"
        Me._unitLabel.TabIndex = 1
        '
        '_okButton
        '
        Me._okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._okButton.Font = New System.Drawing.Font("Arial", 8.25!)
        Me._okButton.Location = New System.Drawing.Point(12, 45)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 25)
        Me._okButton.TabIndex = 2
        Me._okButton.Text = "OK"
        '
        '_cancelButton
        '
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Font = New System.Drawing.Font("Arial", 8.25!)
        Me._cancelButton.Location = New System.Drawing.Point(93, 45)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 25)
        Me._cancelButton.TabIndex = 3
        Me._cancelButton.Text = "Cancel"
        '
        'DxKitProperty3_Length
        '
        Me.AcceptButton = Me._okButton
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(180, 82)
        Me.ControlBox = False
        Me.Controls.Add(Me._lengthNumericUpDown)
        Me.Controls.Add(Me._unitLabel)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._cancelButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "DxKitProperty3_Length"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me._lengthNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _lengthNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _unitLabel As System.Windows.Forms.Label
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
End Class
