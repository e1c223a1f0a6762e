<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OutdoorUnitAccessorieDialog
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
        Me._accGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me._okButton = New System.Windows.Forms.Button
        Me._cancelButton = New System.Windows.Forms.Button
        CType(Me._accGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_accGrid
        '
        Me._accGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._accGrid.Cols.Count = 3
        Me._accGrid.Cols.Fixed = 0
        Me._accGrid.Rows.Count = 1
        Me._accGrid.Location = New System.Drawing.Point(12, 12)
        Me._accGrid.Name = "_accGrid"
        Me._accGrid.Size = New System.Drawing.Size(456, 220)
        Me._accGrid.TabIndex = 0
        '
        '_okButton
        '
        Me._okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._okButton.Font = New System.Drawing.Font("Arial", 8.25!)
        Me._okButton.Location = New System.Drawing.Point(312, 244)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 25)
        Me._okButton.TabIndex = 1
        Me._okButton.Text = "OK"
        '
        '_cancelButton
        '
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Font = New System.Drawing.Font("Arial", 8.25!)
        Me._cancelButton.Location = New System.Drawing.Point(393, 244)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 25)
        Me._cancelButton.TabIndex = 2
        Me._cancelButton.Text = "Cancel"
        '
        'OutdoorUnitAccessorieDialog
        '
        Me.AcceptButton = Me._okButton
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(480, 281)
        Me.Controls.Add(Me._accGrid)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._cancelButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OutdoorUnitAccessorieDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me._accGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _accGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
End Class
