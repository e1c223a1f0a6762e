<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectionToolUpdater

    'Dialog overrides dispose to clean up the component list.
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
        Me._filesLabel = New System.Windows.Forms.Label()
        Me._filesListBox = New System.Windows.Forms.ListBox()
        Me._updateButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_filesLabel
        '
        Me._filesLabel.Location = New System.Drawing.Point(12, 9)
        Me._filesLabel.Name = "_filesLabel"
        Me._filesLabel.Size = New System.Drawing.Size(436, 18)
        Me._filesLabel.TabIndex = 0
        Me._filesLabel.Tag = ""
        Me._filesLabel.Text = "An update is available:"
        '
        '_filesListBox
        '
        Me._filesListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._filesListBox.HorizontalScrollbar = True
        Me._filesListBox.Location = New System.Drawing.Point(12, 30)
        Me._filesListBox.Name = "_filesListBox"
        Me._filesListBox.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me._filesListBox.Size = New System.Drawing.Size(436, 109)
        Me._filesListBox.TabIndex = 1
        '
        '_updateButton
        '
        Me._updateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._updateButton.Location = New System.Drawing.Point(272, 150)
        Me._updateButton.Name = "_updateButton"
        Me._updateButton.Size = New System.Drawing.Size(95, 23)
        Me._updateButton.TabIndex = 2
        Me._updateButton.Tag = ""
        Me._updateButton.Text = "Update now"
        Me._updateButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(373, 150)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 3
        Me._cancelButton.Tag = "D0019F0053"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        'SelectionToolUpdater
        '
        Me.AcceptButton = Me._updateButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(460, 185)
        Me.Controls.Add(Me._filesLabel)
        Me.Controls.Add(Me._filesListBox)
        Me.Controls.Add(Me._updateButton)
        Me.Controls.Add(Me._cancelButton)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectionToolUpdater"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Selection Tool Update"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _filesLabel As System.Windows.Forms.Label
    Friend WithEvents _filesListBox As System.Windows.Forms.ListBox
    Friend WithEvents _updateButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
End Class
