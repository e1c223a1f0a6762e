<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BatteryKitDialog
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
        Me._bottomPanel = New System.Windows.Forms.Panel
        Me._cancelButton = New System.Windows.Forms.Button
        Me._okButton = New System.Windows.Forms.Button
        Me._no1Group = New System.Windows.Forms.GroupBox
        Me._qtyLabel = New System.Windows.Forms.Label
        Me._no1Combo = New System.Windows.Forms.ComboBox
        Me._bottomPanel.SuspendLayout()
        Me._no1Group.SuspendLayout()
        Me.SuspendLayout()
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._cancelButton)
        Me._bottomPanel.Controls.Add(Me._okButton)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(5, 79)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(274, 32)
        Me._bottomPanel.TabIndex = 3
        '
        '_cancelButton
        '
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(201, 5)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(70, 23)
        Me._cancelButton.TabIndex = 1
        Me._cancelButton.Tag = "D0019F0053"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Location = New System.Drawing.Point(125, 5)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(70, 23)
        Me._okButton.TabIndex = 0
        Me._okButton.Tag = "D0019F0052"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_no1Group
        '
        Me._no1Group.Controls.Add(Me._qtyLabel)
        Me._no1Group.Controls.Add(Me._no1Combo)
        Me._no1Group.Dock = System.Windows.Forms.DockStyle.Top
        Me._no1Group.Location = New System.Drawing.Point(5, 0)
        Me._no1Group.Name = "_no1Group"
        Me._no1Group.Padding = New System.Windows.Forms.Padding(5, 3, 5, 5)
        Me._no1Group.Size = New System.Drawing.Size(274, 50)
        Me._no1Group.TabIndex = 4
        Me._no1Group.TabStop = False
        Me._no1Group.Tag = "D0020F0008"
        Me._no1Group.Text = "Model"
        '
        '_qtyLabel
        '
        Me._qtyLabel.Location = New System.Drawing.Point(191, 20)
        Me._qtyLabel.Name = "_qtyLabel"
        Me._qtyLabel.Size = New System.Drawing.Size(80, 15)
        Me._qtyLabel.TabIndex = 5
        Me._qtyLabel.Tag = "D0001F1140"
        Me._qtyLabel.Text = "Qty : "
        Me._qtyLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_no1Combo
        '
        Me._no1Combo.Dock = System.Windows.Forms.DockStyle.Left
        Me._no1Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._no1Combo.FormattingEnabled = True
        Me._no1Combo.Location = New System.Drawing.Point(5, 17)
        Me._no1Combo.Name = "_no1Combo"
        Me._no1Combo.Size = New System.Drawing.Size(180, 23)
        Me._no1Combo.TabIndex = 0
        '
        'BatteryKitDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(284, 111)
        Me.ControlBox = False
        Me.Controls.Add(Me._no1Group)
        Me.Controls.Add(Me._bottomPanel)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BatteryKitDialog"
        Me.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "D0001F1413"
        Me.Text = "Battery kits"
        Me._bottomPanel.ResumeLayout(False)
        Me._no1Group.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _no1Group As System.Windows.Forms.GroupBox
    Friend WithEvents _no1Combo As System.Windows.Forms.ComboBox
    Friend WithEvents _qtyLabel As System.Windows.Forms.Label
End Class
