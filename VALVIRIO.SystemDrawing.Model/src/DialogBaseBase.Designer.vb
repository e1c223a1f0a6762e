Option Strict On

Partial Class DialogBaseBase

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        _idlgArgs = Nothing
        _adoc = Nothing
        Call MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'DialogBaseBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(284, 261)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "DialogBaseBase"
        Me.ResumeLayout(False)

    End Sub

End Class
