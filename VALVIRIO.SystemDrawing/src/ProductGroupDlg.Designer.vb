<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProductGroupDlg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProductGroupDlg))
        Me._okBtn = New System.Windows.Forms.Button()
        Me._cancelBtn = New System.Windows.Forms.Button()
        Me._exportLabel = New System.Windows.Forms.Label()
        Me._importLabel = New System.Windows.Forms.Label()
        Me._importButton = New System.Windows.Forms.Button()
        Me._exportButton = New System.Windows.Forms.Button()
        Me._dataGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._deleteBtn = New System.Windows.Forms.Button()
        Me._appendBtn = New System.Windows.Forms.Button()
        Me._orderingGroupBox = New System.Windows.Forms.GroupBox()
        Me._moveDownBtn = New System.Windows.Forms.Button()
        Me._moveUpBtn = New System.Windows.Forms.Button()
        Me.dft_Btn = New System.Windows.Forms.Button()
        CType(Me._dataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._orderingGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        '_okBtn
        '
        resources.ApplyResources(Me._okBtn, "_okBtn")
        Me._okBtn.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._okBtn.Name = "_okBtn"
        Me._okBtn.Tag = "D0010F0007"
        Me._okBtn.UseVisualStyleBackColor = True
        '
        '_cancelBtn
        '
        resources.ApplyResources(Me._cancelBtn, "_cancelBtn")
        Me._cancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelBtn.Name = "_cancelBtn"
        Me._cancelBtn.Tag = "D0004F0003"
        Me._cancelBtn.UseVisualStyleBackColor = True
        '
        '_exportLabel
        '
        resources.ApplyResources(Me._exportLabel, "_exportLabel")
        Me._exportLabel.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me._exportLabel.Name = "_exportLabel"
        Me._exportLabel.Tag = "D0033F0007"
        '
        '_importLabel
        '
        resources.ApplyResources(Me._importLabel, "_importLabel")
        Me._importLabel.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me._importLabel.Name = "_importLabel"
        Me._importLabel.Tag = "D0033F0006"
        '
        '_importButton
        '
        resources.ApplyResources(Me._importButton, "_importButton")
        Me._importButton.FlatAppearance.BorderSize = 0
        Me._importButton.Name = "_importButton"
        Me._importButton.TabStop = False
        Me._importButton.Tag = ""
        Me._importButton.UseVisualStyleBackColor = True
        '
        '_exportButton
        '
        resources.ApplyResources(Me._exportButton, "_exportButton")
        Me._exportButton.FlatAppearance.BorderSize = 0
        Me._exportButton.Name = "_exportButton"
        Me._exportButton.TabStop = False
        Me._exportButton.Tag = ""
        Me._exportButton.UseVisualStyleBackColor = True
        '
        '_dataGrid
        '
        Me._dataGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me._dataGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me._dataGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me._dataGrid, "_dataGrid")
        Me._dataGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Always
        Me._dataGrid.Name = "_dataGrid"
        Me._dataGrid.Rows.DefaultSize = 18
        Me._dataGrid.StyleInfo = resources.GetString("_dataGrid.StyleInfo")
        '
        '_deleteBtn
        '
        resources.ApplyResources(Me._deleteBtn, "_deleteBtn")
        Me._deleteBtn.Name = "_deleteBtn"
        Me._deleteBtn.Tag = "D0001F0037"
        Me._deleteBtn.UseVisualStyleBackColor = True
        '
        '_appendBtn
        '
        resources.ApplyResources(Me._appendBtn, "_appendBtn")
        Me._appendBtn.Name = "_appendBtn"
        Me._appendBtn.Tag = "D0001F1328"
        Me._appendBtn.UseVisualStyleBackColor = True
        '
        '_orderingGroupBox
        '
        resources.ApplyResources(Me._orderingGroupBox, "_orderingGroupBox")
        Me._orderingGroupBox.Controls.Add(Me._moveDownBtn)
        Me._orderingGroupBox.Controls.Add(Me._moveUpBtn)
        Me._orderingGroupBox.Name = "_orderingGroupBox"
        Me._orderingGroupBox.TabStop = False
        Me._orderingGroupBox.Tag = "D0005F0094"
        '
        '_moveDownBtn
        '
        resources.ApplyResources(Me._moveDownBtn, "_moveDownBtn")
        Me._moveDownBtn.Name = "_moveDownBtn"
        Me._moveDownBtn.Tag = "D0005F0097"
        Me._moveDownBtn.UseVisualStyleBackColor = True
        '
        '_moveUpBtn
        '
        resources.ApplyResources(Me._moveUpBtn, "_moveUpBtn")
        Me._moveUpBtn.Name = "_moveUpBtn"
        Me._moveUpBtn.Tag = "D0005F0096"
        Me._moveUpBtn.UseVisualStyleBackColor = True
        '
        'dft_Btn
        '
        resources.ApplyResources(Me.dft_Btn, "dft_Btn")
        Me.dft_Btn.Name = "dft_Btn"
        Me.dft_Btn.Tag = "D0001F1335"
        Me.dft_Btn.UseVisualStyleBackColor = True
        '
        'ProductGroupDlg
        '
        Me.AcceptButton = Me._okBtn
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.CancelButton = Me._cancelBtn
        Me.Controls.Add(Me._dataGrid)
        Me.Controls.Add(Me.dft_Btn)
        Me.Controls.Add(Me._exportButton)
        Me.Controls.Add(Me._orderingGroupBox)
        Me.Controls.Add(Me._exportLabel)
        Me.Controls.Add(Me._deleteBtn)
        Me.Controls.Add(Me._appendBtn)
        Me.Controls.Add(Me._importLabel)
        Me.Controls.Add(Me._importButton)
        Me.Controls.Add(Me._cancelBtn)
        Me.Controls.Add(Me._okBtn)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProductGroupDlg"
        Me.Tag = "D0001F1324"
        CType(Me._dataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._orderingGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents _exportLabel As System.Windows.Forms.Label
    Friend WithEvents _importLabel As System.Windows.Forms.Label
    Friend WithEvents _importButton As System.Windows.Forms.Button
    Friend WithEvents _cancelBtn As System.Windows.Forms.Button
    Friend WithEvents _okBtn As System.Windows.Forms.Button
    Friend WithEvents _exportButton As System.Windows.Forms.Button
    Friend WithEvents dft_Btn As System.Windows.Forms.Button
    Friend WithEvents _orderingGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _moveDownBtn As System.Windows.Forms.Button
    Friend WithEvents _moveUpBtn As System.Windows.Forms.Button
    Friend WithEvents _appendBtn As System.Windows.Forms.Button
    Friend WithEvents _deleteBtn As System.Windows.Forms.Button
    Private WithEvents _dataGrid As C1.Win.C1FlexGrid.C1FlexGrid
End Class
