<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainSPC_2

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
        Me._graphPanel = New System.Windows.Forms.Panel()
        Me._closeButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_graphPanel
        '
        Me._graphPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._graphPanel.Location = New System.Drawing.Point(12, 12)
        Me._graphPanel.Name = "_graphPanel"
        Me._graphPanel.Size = New System.Drawing.Size(860, 560)
        Me._graphPanel.TabIndex = 0
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Location = New System.Drawing.Point(797, 582)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(75, 23)
        Me._closeButton.TabIndex = 1
        Me._closeButton.Tag = "D0019F0053"
        Me._closeButton.Text = "Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        'MainSPC_2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._closeButton
        Me.ClientSize = New System.Drawing.Size(884, 617)
        Me.Controls.Add(Me._graphPanel)
        Me.Controls.Add(Me._closeButton)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimizeBox = False
        Me.Name = "MainSPC_2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "D0066F0000"
        Me.Text = "Seasonal Power Consumption"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _graphPanel As System.Windows.Forms.Panel
    Friend WithEvents _closeButton As System.Windows.Forms.Button
End Class
