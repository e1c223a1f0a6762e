<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GroupInformationDialog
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
        Me._memberListBox = New System.Windows.Forms.ListBox
        Me._okButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        '_memberListBox
        '
        Me._memberListBox.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._memberListBox.Location = New System.Drawing.Point(12, 12)
        Me._memberListBox.Name = "_memberListBox"
        Me._memberListBox.Size = New System.Drawing.Size(296, 184)
        Me._memberListBox.TabIndex = 0
        '
        '_okButton
        '
        Me._okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._okButton.Font = New System.Drawing.Font("Arial", 8.25!)
        Me._okButton.Location = New System.Drawing.Point(233, 206)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 25)
        Me._okButton.TabIndex = 1
        Me._okButton.Text = "OK"
        '
        'GroupInformationDialog
        '
        Me.AcceptButton = Me._okButton
        Me.CancelButton = Me._okButton
        Me.ClientSize = New System.Drawing.Size(320, 243)
        Me.Controls.Add(Me._memberListBox)
        Me.Controls.Add(Me._okButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GroupInformationDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _memberListBox As System.Windows.Forms.ListBox
    Friend WithEvents _okButton As System.Windows.Forms.Button
End Class
