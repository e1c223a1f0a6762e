<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExpirationDateDialog
    Inherits System.Windows.Forms.Form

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
        Me._confirmButton = New System.Windows.Forms.Button()
        Me._updateButton = New System.Windows.Forms.Button()
        Me._ExpirationDateLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        '_confirmButton
        '
        Me._confirmButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._confirmButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._confirmButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._confirmButton.Location = New System.Drawing.Point(376, 128)
        Me._confirmButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._confirmButton.Name = "_confirmButton"
        Me._confirmButton.Size = New System.Drawing.Size(75, 23)
        Me._confirmButton.TabIndex = 8
        Me._confirmButton.Tag = ""
        Me._confirmButton.Text = "Confirm"
        Me._confirmButton.UseVisualStyleBackColor = True
        '
        '_updateButton
        '
        Me._updateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._updateButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._updateButton.Location = New System.Drawing.Point(275, 128)
        Me._updateButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._updateButton.Name = "_updateButton"
        Me._updateButton.Size = New System.Drawing.Size(95, 23)
        Me._updateButton.TabIndex = 7
        Me._updateButton.Tag = ""
        Me._updateButton.Text = "Update now"
        Me._updateButton.UseVisualStyleBackColor = True
        '
        '_ExpirationDateLabel
        '
        Me._ExpirationDateLabel.BackColor = System.Drawing.SystemColors.Window
        Me._ExpirationDateLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._ExpirationDateLabel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ExpirationDateLabel.Location = New System.Drawing.Point(12, 9)
        Me._ExpirationDateLabel.Name = "_ExpirationDateLabel"
        Me._ExpirationDateLabel.Size = New System.Drawing.Size(439, 90)
        Me._ExpirationDateLabel.TabIndex = 5
        Me._ExpirationDateLabel.Tag = ""
        '
        'ExpirationDateDialog
        '
        Me.AcceptButton = Me._updateButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._confirmButton
        Me.ClientSize = New System.Drawing.Size(463, 164)
        Me.Controls.Add(Me._confirmButton)
        Me.Controls.Add(Me._updateButton)
        Me.Controls.Add(Me._ExpirationDateLabel)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExpirationDateDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _confirmButton As System.Windows.Forms.Button
    Friend WithEvents _updateButton As System.Windows.Forms.Button
    Friend WithEvents _ExpirationDateLabel As System.Windows.Forms.Label
End Class
