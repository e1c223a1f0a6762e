<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OutputProfileProperty
    Inherits DialogBase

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
        Me.okButton = New System.Windows.Forms.Button()
        Me.cancel_Button = New System.Windows.Forms.Button()
        Me.printItemNameGroupBox = New System.Windows.Forms.GroupBox()
        Me.profileNameTextBox = New System.Windows.Forms.TextBox()
        Me.printItemNameGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'okButton
        '
        Me.okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.okButton.Location = New System.Drawing.Point(287, 10)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(98, 24)
        Me.okButton.TabIndex = 2
        Me.okButton.Tag = "D0016F0003"
        Me.okButton.Text = "OK"
        Me.okButton.UseVisualStyleBackColor = True
        '
        'cancel_Button
        '
        Me.cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancel_Button.Location = New System.Drawing.Point(287, 39)
        Me.cancel_Button.Name = "cancel_Button"
        Me.cancel_Button.Size = New System.Drawing.Size(98, 24)
        Me.cancel_Button.TabIndex = 3
        Me.cancel_Button.Tag = "D0016F0004"
        Me.cancel_Button.Text = "キャンセル"
        Me.cancel_Button.UseVisualStyleBackColor = True
        '
        'printItemNameGroupBox
        '
        Me.printItemNameGroupBox.Controls.Add(Me.profileNameTextBox)
        Me.printItemNameGroupBox.Location = New System.Drawing.Point(11, 4)
        Me.printItemNameGroupBox.Margin = New System.Windows.Forms.Padding(0)
        Me.printItemNameGroupBox.Name = "printItemNameGroupBox"
        Me.printItemNameGroupBox.Size = New System.Drawing.Size(267, 49)
        Me.printItemNameGroupBox.TabIndex = 0
        Me.printItemNameGroupBox.TabStop = False
        Me.printItemNameGroupBox.Tag = "D0027F0001"
        Me.printItemNameGroupBox.Text = "Profile Description"
        '
        'profileNameTextBox
        '
        Me.profileNameTextBox.Location = New System.Drawing.Point(11, 18)
        Me.profileNameTextBox.MaxLength = 128
        Me.profileNameTextBox.Name = "profileNameTextBox"
        Me.profileNameTextBox.Size = New System.Drawing.Size(245, 21)
        Me.profileNameTextBox.TabIndex = 0
        '
        'OutputProfileProperty
        '
        Me.AcceptButton = Me.okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cancel_Button
        Me.ClientSize = New System.Drawing.Size(395, 73)
        Me.Controls.Add(Me.printItemNameGroupBox)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.cancel_Button)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OutputProfileProperty"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = ""
        Me.Text = "OutputProfileProperty"
        Me.printItemNameGroupBox.ResumeLayout(False)
        Me.printItemNameGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents cancel_Button As System.Windows.Forms.Button
    Friend WithEvents printItemNameGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents profileNameTextBox As TextBox
End Class
