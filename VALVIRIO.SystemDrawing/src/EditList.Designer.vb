<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditList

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
        Me._editListC1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._okButton = New System.Windows.Forms.Button()
        Me._closeButton = New System.Windows.Forms.Button()
        CType(Me._editListC1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_editListC1FlexGrid
        '
        Me._editListC1FlexGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._editListC1FlexGrid.Cols.Count = 5
        Me._editListC1FlexGrid.Cols.Fixed = 0
        Me._editListC1FlexGrid.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._editListC1FlexGrid.Location = New System.Drawing.Point(12, 12)
        Me._editListC1FlexGrid.Name = "_editListC1FlexGrid"
        Me._editListC1FlexGrid.Rows.Count = 1
        Me._editListC1FlexGrid.Rows.DefaultSize = 23
        Me._editListC1FlexGrid.Rows.Fixed = 1
        Me._editListC1FlexGrid.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.WhenEditing
        Me._editListC1FlexGrid.Size = New System.Drawing.Size(760, 400)
        Me._editListC1FlexGrid.TabIndex = 0
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(616, 424)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 1
        Me._okButton.Tag = "D0019F0052"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Location = New System.Drawing.Point(697, 424)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(75, 23)
        Me._closeButton.TabIndex = 2
        Me._closeButton.Tag = "D0019F0053"
        Me._closeButton.Text = "Cancel"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        'EditList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._closeButton
        Me.ClientSize = New System.Drawing.Size(784, 459)
        Me.Controls.Add(Me._editListC1FlexGrid)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._closeButton)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimizeBox = False
        Me.Name = "EditList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit List"
        CType(Me._editListC1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _editListC1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _closeButton As System.Windows.Forms.Button
End Class
