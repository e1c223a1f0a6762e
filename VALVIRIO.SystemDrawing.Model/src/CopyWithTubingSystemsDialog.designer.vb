<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CopyWithTubingSystemsDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CopyWithTubingSystemsDialog))
        Me._okButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._itemsListView = New System.Windows.Forms.ListView()
        Me._sheetNameColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me._systemNameGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me._systemNameGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(12, 228)
        Me._okButton.Margin = New System.Windows.Forms.Padding(0, 8, 0, 0)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(98, 30)
        Me._okButton.TabIndex = 2
        Me._okButton.Tag = "D0045F0036"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(114, 228)
        Me._cancelButton.Margin = New System.Windows.Forms.Padding(8, 8, 0, 0)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(98, 30)
        Me._cancelButton.TabIndex = 3
        Me._cancelButton.Tag = "D0045F0037"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(188, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Tag = "D0062F0001"
        Me.Label1.Text = "Please select import system."
        '
        '_itemsListView
        '
        Me._itemsListView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._itemsListView.CheckBoxes = True
        Me._itemsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._sheetNameColumnHeader})
        Me._itemsListView.FullRowSelect = True
        Me._itemsListView.HideSelection = False
        Me._itemsListView.Location = New System.Drawing.Point(189, 261)
        Me._itemsListView.Name = "_itemsListView"
        Me._itemsListView.Size = New System.Drawing.Size(200, 182)
        Me._itemsListView.TabIndex = 1
        Me._itemsListView.UseCompatibleStateImageBehavior = False
        Me._itemsListView.View = System.Windows.Forms.View.Details
        '
        '_sheetNameColumnHeader
        '
        Me._sheetNameColumnHeader.Text = "系統名"
        Me._sheetNameColumnHeader.Width = 200
        '
        '_systemNameGrid
        '
        Me._systemNameGrid.ColumnInfo = resources.GetString("_systemNameGrid.ColumnInfo")
        Me._systemNameGrid.Location = New System.Drawing.Point(12, 35)
        Me._systemNameGrid.Name = "_systemNameGrid"
        Me._systemNameGrid.Rows.DefaultSize = 23
        Me._systemNameGrid.Size = New System.Drawing.Size(200, 182)
        Me._systemNameGrid.TabIndex = 4
        Me._systemNameGrid.UseCompatibleTextRendering = True
        '
        'CopyWithTubingSystemsDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(224, 267)
        Me.Controls.Add(Me._systemNameGrid)
        Me.Controls.Add(Me._itemsListView)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._okButton)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CopyWithTubingSystemsDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "System import"
        CType(Me._systemNameGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents _cancelButton As System.Windows.Forms.Button
    Private WithEvents _okButton As System.Windows.Forms.Button
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents _itemsListView As System.Windows.Forms.ListView
    Private WithEvents _sheetNameColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents _systemNameGrid As C1.Win.C1FlexGrid.C1FlexGrid
End Class
