Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SubmittalMessage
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
    Private components As IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._movingLinkLabel = New System.Windows.Forms.LinkLabel
        Me._messageLabel = New System.Windows.Forms.Label
        Me._replaceButton = New System.Windows.Forms.Button
        Me._skipButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        '_movingLinkLabel
        '
        Me._movingLinkLabel.AutoSize = True
        Me._movingLinkLabel.LinkArea = New System.Windows.Forms.LinkArea(0, 0)
        Me._movingLinkLabel.Location = New System.Drawing.Point(12, 9)
        Me._movingLinkLabel.Name = "_movingLinkLabel"
        Me._movingLinkLabel.Size = New System.Drawing.Size(182, 15)
        Me._movingLinkLabel.TabIndex = 0
        Me._movingLinkLabel.Tag = "D0068F0001"
        Me._movingLinkLabel.Text = "Moving {0} Item(s) from {1} to {2}"
        Me._movingLinkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_messageLabel
        '
        Me._messageLabel.AutoSize = True
        Me._messageLabel.Font = New System.Drawing.Font("Arial", 12.0!)
        Me._messageLabel.Location = New System.Drawing.Point(12, 43)
        Me._messageLabel.Name = "_messageLabel"
        Me._messageLabel.Size = New System.Drawing.Size(348, 18)
        Me._messageLabel.TabIndex = 1
        Me._messageLabel.Tag = "D0068F0002"
        Me._messageLabel.Text = "The destination has {0} files with the same names"
        '
        '_replaceButton
        '
        Me._replaceButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._replaceButton.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me._replaceButton.FlatAppearance.BorderSize = 0
        Me._replaceButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._replaceButton.Font = New System.Drawing.Font("Arial", 12.0!)
        Me._replaceButton.Location = New System.Drawing.Point(12, 79)
        Me._replaceButton.Name = "_replaceButton"
        Me._replaceButton.Size = New System.Drawing.Size(479, 34)
        Me._replaceButton.TabIndex = 2
        Me._replaceButton.Tag = "D0068F0003"
        Me._replaceButton.Text = "Replace the files in the destination"
        Me._replaceButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._replaceButton.UseVisualStyleBackColor = True
        '
        '_skipButton
        '
        Me._skipButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._skipButton.DialogResult = System.Windows.Forms.DialogResult.No
        Me._skipButton.FlatAppearance.BorderSize = 0
        Me._skipButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._skipButton.Font = New System.Drawing.Font("Arial", 12.0!)
        Me._skipButton.Location = New System.Drawing.Point(12, 122)
        Me._skipButton.Name = "_skipButton"
        Me._skipButton.Size = New System.Drawing.Size(479, 34)
        Me._skipButton.TabIndex = 3
        Me._skipButton.Tag = "D0068F0004"
        Me._skipButton.Text = "Skip these files"
        Me._skipButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._skipButton.UseVisualStyleBackColor = True
        '
        'SubmittalMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(503, 179)
        Me.ControlBox = False
        Me.Controls.Add(Me._skipButton)
        Me.Controls.Add(Me._replaceButton)
        Me.Controls.Add(Me._messageLabel)
        Me.Controls.Add(Me._movingLinkLabel)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SubmittalMessage"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "D0068F0000"
        Me.Text = "Replace or Skip Files"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _movingLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents _messageLabel As System.Windows.Forms.Label
    Friend WithEvents _replaceButton As System.Windows.Forms.Button
    Friend WithEvents _skipButton As System.Windows.Forms.Button
End Class
