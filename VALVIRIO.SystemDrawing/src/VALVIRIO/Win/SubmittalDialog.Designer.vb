Imports VALVIRIO.SystemDrawing
Namespace Global.VALVIRIO.Win
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SubmittalDialog
    Inherits VALVIRIO.SystemDrawing.DialogBase

    'Form は Dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SubmittalDialog))
        Me._failedGroupBox = New System.Windows.Forms.GroupBox()
        Me._failedFlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._completedGroupBox = New System.Windows.Forms.GroupBox()
        Me._completedFlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._okButton = New System.Windows.Forms.Button()
        Me._failedGroupBox.SuspendLayout()
        CType(Me._failedFlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._completedGroupBox.SuspendLayout()
        CType(Me._completedFlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_failedGroupBox
        '
        Me._failedGroupBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._failedGroupBox.Controls.Add(Me._failedFlexGrid)
        Me._failedGroupBox.Location = New System.Drawing.Point(13, 173)
        Me._failedGroupBox.Name = "_failedGroupBox"
        Me._failedGroupBox.Size = New System.Drawing.Size(640, 142)
        Me._failedGroupBox.TabIndex = 21
        Me._failedGroupBox.TabStop = False
        Me._failedGroupBox.Tag = ""
        Me._failedGroupBox.Text = "Export Failed"
        '
        '_failedFlexGrid
        '
        Me._failedFlexGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me._failedFlexGrid.AllowEditing = False
        Me._failedFlexGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._failedFlexGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me._failedFlexGrid.ColumnInfo = resources.GetString("_failedFlexGrid.ColumnInfo")
        Me._failedFlexGrid.EditOptions = CType(40, C1.Win.C1FlexGrid.EditFlags)
        Me._failedFlexGrid.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._failedFlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._failedFlexGrid.Location = New System.Drawing.Point(12, 20)
        Me._failedFlexGrid.Name = "_failedFlexGrid"
        Me._failedFlexGrid.Rows.Count = 2
        Me._failedFlexGrid.Rows.DefaultSize = 18
        Me._failedFlexGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me._failedFlexGrid.Size = New System.Drawing.Size(615, 109)
        Me._failedFlexGrid.StyleInfo = resources.GetString("_failedFlexGrid.StyleInfo")
        Me._failedFlexGrid.TabIndex = 0
        '
        '_completedGroupBox
        '
        Me._completedGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._completedGroupBox.Controls.Add(Me._completedFlexGrid)
        Me._completedGroupBox.Location = New System.Drawing.Point(13, 11)
        Me._completedGroupBox.Name = "_completedGroupBox"
        Me._completedGroupBox.Size = New System.Drawing.Size(640, 153)
        Me._completedGroupBox.TabIndex = 20
        Me._completedGroupBox.TabStop = False
        Me._completedGroupBox.Tag = ""
        Me._completedGroupBox.Text = "Export Completed"
        '
        '_completedFlexGrid
        '
        Me._completedFlexGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me._completedFlexGrid.AllowEditing = False
        Me._completedFlexGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._completedFlexGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me._completedFlexGrid.ColumnInfo = resources.GetString("_completedFlexGrid.ColumnInfo")
        Me._completedFlexGrid.EditOptions = CType(40, C1.Win.C1FlexGrid.EditFlags)
        Me._completedFlexGrid.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._completedFlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._completedFlexGrid.Location = New System.Drawing.Point(12, 20)
        Me._completedFlexGrid.Name = "_completedFlexGrid"
        Me._completedFlexGrid.Rows.Count = 2
        Me._completedFlexGrid.Rows.DefaultSize = 18
        Me._completedFlexGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me._completedFlexGrid.Size = New System.Drawing.Size(615, 120)
        Me._completedFlexGrid.StyleInfo = resources.GetString("_completedFlexGrid.StyleInfo")
        Me._completedFlexGrid.TabIndex = 0
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._okButton.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._okButton.Location = New System.Drawing.Point(579, 324)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 22
        Me._okButton.Tag = "D0036F0011"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        'SubmittalDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._okButton
        Me.ClientSize = New System.Drawing.Size(665, 360)
        Me.Controls.Add(Me._failedGroupBox)
        Me.Controls.Add(Me._completedGroupBox)
        Me.Controls.Add(Me._okButton)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SubmittalDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = ""
        Me.Text = "Submittal Export Result"
        Me._failedGroupBox.ResumeLayout(False)
        CType(Me._failedFlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._completedGroupBox.ResumeLayout(False)
        CType(Me._completedFlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _failedGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _failedFlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _completedGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _completedFlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _okButton As System.Windows.Forms.Button
End Class
End Namespace
