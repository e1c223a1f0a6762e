Imports C1.Win.C1FlexGrid

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BackGroundMultiFloorDialog
    Inherits DialogBaseBase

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BackGroundMultiFloorDialog))
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me._toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._floorsGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._selectAllCheckBox = New System.Windows.Forms.CheckBox()
        CType(Me._floorsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_toolTip
        '
        Me._toolTip.AutomaticDelay = 0
        Me._toolTip.AutoPopDelay = 3000
        Me._toolTip.InitialDelay = 100
        Me._toolTip.ReshowDelay = 20
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(305, 235)
        Me._cancelButton.Margin = New System.Windows.Forms.Padding(8, 8, 0, 0)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 3
        Me._cancelButton.Tag = "D0005F0144"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._okButton.Location = New System.Drawing.Point(222, 235)
        Me._okButton.Margin = New System.Windows.Forms.Padding(0, 8, 0, 0)
        Me._okButton.Name = "_okButton"
        Me._okButton.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 2
        Me._okButton.Tag = "D0005F0143"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_floorsGrid
        '
        Me._floorsGrid.ColumnInfo = resources.GetString("_floorsGrid.ColumnInfo")
        Me._floorsGrid.EditOptions = CType(63, C1.Win.C1FlexGrid.EditFlags)
        Me._floorsGrid.Location = New System.Drawing.Point(8, 25)
        Me._floorsGrid.Name = "_floorsGrid"
        Me._floorsGrid.Rows.Count = 20
        Me._floorsGrid.Rows.DefaultSize = 18
        Me._floorsGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me._floorsGrid.Size = New System.Drawing.Size(371, 200)
        Me._floorsGrid.StyleInfo = resources.GetString("_floorsGrid.StyleInfo")
        Me._floorsGrid.TabIndex = 1
        Me._floorsGrid.UseCompatibleTextRendering = True
        '
        '_selectAllCheckBox
        '
        Me._selectAllCheckBox.AutoSize = True
        Me._selectAllCheckBox.Location = New System.Drawing.Point(13, 5)
        Me._selectAllCheckBox.Name = "_selectAllCheckBox"
        Me._selectAllCheckBox.Size = New System.Drawing.Size(73, 19)
        Me._selectAllCheckBox.TabIndex = 0
        Me._selectAllCheckBox.Tag = "D0030F0004"
        Me._selectAllCheckBox.Text = "SelectAll"
        Me._selectAllCheckBox.UseVisualStyleBackColor = True
        '
        'BackGroundMultiFloorDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(389, 268)
        Me.Controls.Add(Me._selectAllCheckBox)
        Me.Controls.Add(Me._floorsGrid)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._okButton)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BackGroundMultiFloorDialog"
        Me.Tag = ""
        Me.Text = "複数階の設定画面"
        CType(Me._floorsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents _toolTip As System.Windows.Forms.ToolTip
    Friend WithEvents _safetyLevelGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _floorsGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _selectAllCheckBox As System.Windows.Forms.CheckBox
End Class
