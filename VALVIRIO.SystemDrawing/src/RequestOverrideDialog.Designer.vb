<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RequestOverrideDialog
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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RequestOverrideDialog))
        Me._sendRequestButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._commentGroupBox = New System.Windows.Forms.GroupBox()
        Me._commentTextBox = New System.Windows.Forms.TextBox()
        Me._overrideRequestGroupBox = New System.Windows.Forms.GroupBox()
        Me._overrideRequestGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._commentGroupBox.SuspendLayout()
        Me._overrideRequestGroupBox.SuspendLayout()
        CType(Me._overrideRequestGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_sendRequestButton
        '
        Me._sendRequestButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._sendRequestButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._sendRequestButton.Location = New System.Drawing.Point(319, 256)
        Me._sendRequestButton.Name = "_sendRequestButton"
        Me._sendRequestButton.Size = New System.Drawing.Size(105, 23)
        Me._sendRequestButton.TabIndex = 1
        Me._sendRequestButton.Tag = "D0073F0007"
        Me._sendRequestButton.Text = "Send request"
        Me._sendRequestButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._cancelButton.Location = New System.Drawing.Point(434, 256)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 2
        Me._cancelButton.Tag = "D0073F0008"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_commentGroupBox
        '
        Me._commentGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._commentGroupBox.Controls.Add(Me._commentTextBox)
        Me._commentGroupBox.Location = New System.Drawing.Point(13, 143)
        Me._commentGroupBox.Name = "_commentGroupBox"
        Me._commentGroupBox.Size = New System.Drawing.Size(495, 103)
        Me._commentGroupBox.TabIndex = 0
        Me._commentGroupBox.TabStop = False
        Me._commentGroupBox.Tag = "D0073F0006"
        Me._commentGroupBox.Text = "Request Comment"
        '
        '_commentTextBox
        '
        Me._commentTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._commentTextBox.Location = New System.Drawing.Point(12, 21)
        Me._commentTextBox.MaxLength = 2000
        Me._commentTextBox.Multiline = True
        Me._commentTextBox.Name = "_commentTextBox"
        Me._commentTextBox.Size = New System.Drawing.Size(470, 70)
        Me._commentTextBox.TabIndex = 0
        '
        '_overrideRequestGroupBox
        '
        Me._overrideRequestGroupBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._overrideRequestGroupBox.Controls.Add(Me._overrideRequestGrid)
        Me._overrideRequestGroupBox.Location = New System.Drawing.Point(13, 11)
        Me._overrideRequestGroupBox.Name = "_overrideRequestGroupBox"
        Me._overrideRequestGroupBox.Size = New System.Drawing.Size(495, 125)
        Me._overrideRequestGroupBox.TabIndex = 3
        Me._overrideRequestGroupBox.TabStop = False
        Me._overrideRequestGroupBox.Tag = "D0073F0001"
        Me._overrideRequestGroupBox.Text = "Override Request"
        '
        '_overrideRequestGrid
        '
        Me._overrideRequestGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me._overrideRequestGrid.AllowEditing = False
        Me._overrideRequestGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._overrideRequestGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me._overrideRequestGrid.ColumnInfo = resources.GetString("_overrideRequestGrid.ColumnInfo")
        Me._overrideRequestGrid.EditOptions = CType(40, C1.Win.C1FlexGrid.EditFlags)
        Me._overrideRequestGrid.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._overrideRequestGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._overrideRequestGrid.Location = New System.Drawing.Point(12, 20)
        Me._overrideRequestGrid.Name = "_overrideRequestGrid"
        Me._overrideRequestGrid.Rows.Count = 2
        Me._overrideRequestGrid.Rows.DefaultSize = 18
        Me._overrideRequestGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me._overrideRequestGrid.Size = New System.Drawing.Size(470, 92)
        Me._overrideRequestGrid.StyleInfo = resources.GetString("_overrideRequestGrid.StyleInfo")
        Me._overrideRequestGrid.TabIndex = 0
        Me._overrideRequestGrid.UseCompatibleTextRendering = True
        '
        'RequestOverrideDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(521, 290)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._commentGroupBox)
        Me.Controls.Add(Me._overrideRequestGroupBox)
        Me.Controls.Add(Me._sendRequestButton)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RequestOverrideDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "D0073F0000"
        Me.Text = "Request override"
        Me._commentGroupBox.ResumeLayout(False)
        Me._commentGroupBox.PerformLayout()
        Me._overrideRequestGroupBox.ResumeLayout(False)
        CType(Me._overrideRequestGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _commentGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _overrideRequestGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _overrideRequestGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _sendRequestButton As System.Windows.Forms.Button
    Friend WithEvents _commentTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _cancelButton As System.Windows.Forms.Button

End Class
