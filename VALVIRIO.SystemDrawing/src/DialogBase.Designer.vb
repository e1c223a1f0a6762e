Partial Class DialogBase

  Private Sub InitializeComponent()
    Me.SuspendLayout()
    '
    'DialogBase
    '
    Me.ClientSize = New System.Drawing.Size(284, 261)
    Me.Font = New System.Drawing.Font("Arial", 9.0!)
    Me.Name = "DialogBase"
    Me.ResumeLayout(False)

  End Sub
End Class
