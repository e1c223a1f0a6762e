<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LargePAC_QuotationDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LargePAC_QuotationDialog))
        Me._bottomPanel = New System.Windows.Forms.Panel()
        Me._lengthNumeric = New System.Windows.Forms.NumericUpDown()
        Me._LengthLabel = New System.Windows.Forms.Label()
        Me._backButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._modelLabel = New System.Windows.Forms.Label()
        Me._topPanel = New System.Windows.Forms.Panel()
        Me._modelNameLabel = New System.Windows.Forms.Label()
        Me._grid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._bottomPanel.SuspendLayout()
        CType(Me._lengthNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._topPanel.SuspendLayout()
        CType(Me._grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._lengthNumeric)
        Me._bottomPanel.Controls.Add(Me._LengthLabel)
        Me._bottomPanel.Controls.Add(Me._backButton)
        Me._bottomPanel.Controls.Add(Me._cancelButton)
        Me._bottomPanel.Controls.Add(Me._okButton)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(0, 341)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(784, 70)
        Me._bottomPanel.TabIndex = 0
        '
        '_lengthNumeric
        '
        Me._lengthNumeric.DecimalPlaces = 2
        Me._lengthNumeric.Location = New System.Drawing.Point(15, 28)
        Me._lengthNumeric.Name = "_lengthNumeric"
        Me._lengthNumeric.Size = New System.Drawing.Size(120, 23)
        Me._lengthNumeric.TabIndex = 4
        Me._lengthNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_LengthLabel
        '
        Me._LengthLabel.AutoSize = True
        Me._LengthLabel.Location = New System.Drawing.Point(12, 10)
        Me._LengthLabel.Name = "_LengthLabel"
        Me._LengthLabel.Size = New System.Drawing.Size(75, 15)
        Me._LengthLabel.TabIndex = 3
        Me._LengthLabel.Text = "Pipe Length"
        '
        '_backButton
        '
        Me._backButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._backButton.Location = New System.Drawing.Point(525, 40)
        Me._backButton.Name = "_backButton"
        Me._backButton.Size = New System.Drawing.Size(75, 23)
        Me._backButton.TabIndex = 2
        Me._backButton.Text = "Back"
        Me._backButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.Location = New System.Drawing.Point(701, 40)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 1
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(620, 40)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 0
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_modelLabel
        '
        Me._modelLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me._modelLabel.Location = New System.Drawing.Point(2, 2)
        Me._modelLabel.Name = "_modelLabel"
        Me._modelLabel.Size = New System.Drawing.Size(200, 26)
        Me._modelLabel.TabIndex = 1
        Me._modelLabel.Text = "Selected Model : "
        Me._modelLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_topPanel
        '
        Me._topPanel.Controls.Add(Me._modelNameLabel)
        Me._topPanel.Controls.Add(Me._modelLabel)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._topPanel.Location = New System.Drawing.Point(0, 0)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Padding = New System.Windows.Forms.Padding(2)
        Me._topPanel.Size = New System.Drawing.Size(784, 30)
        Me._topPanel.TabIndex = 2
        '
        '_modelNameLabel
        '
        Me._modelNameLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._modelNameLabel.Location = New System.Drawing.Point(202, 2)
        Me._modelNameLabel.Name = "_modelNameLabel"
        Me._modelNameLabel.Size = New System.Drawing.Size(580, 26)
        Me._modelNameLabel.TabIndex = 2
        Me._modelNameLabel.Text = "RDA-MUP16001HF/ROP-MUP4501H(2)/ROP-MUP4001H(2)"
        Me._modelNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_grid
        '
        Me._grid.ColumnInfo = resources.GetString("_grid.ColumnInfo")
        Me._grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._grid.Location = New System.Drawing.Point(0, 30)
        Me._grid.Name = "_grid"
        Me._grid.Rows.Count = 5
        Me._grid.Rows.DefaultSize = 18
        Me._grid.Rows.Fixed = 2
        Me._grid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me._grid.Size = New System.Drawing.Size(784, 311)
        Me._grid.TabIndex = 3
        '
        'LargePAC_QuotationDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(784, 411)
        Me.ControlBox = False
        Me.Controls.Add(Me._grid)
        Me.Controls.Add(Me._topPanel)
        Me.Controls.Add(Me._bottomPanel)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LargePAC_QuotationDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LargePAC_QuotationDislog"
        Me._bottomPanel.ResumeLayout(False)
        Me._bottomPanel.PerformLayout()
        CType(Me._lengthNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        Me._topPanel.ResumeLayout(False)
        CType(Me._grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _backButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _lengthNumeric As NumericUpDown
    Friend WithEvents _LengthLabel As Label
    Friend WithEvents _modelLabel As Label
    Friend WithEvents _topPanel As Panel
    Friend WithEvents _modelNameLabel As Label
    Friend WithEvents _grid As C1.Win.C1FlexGrid.C1FlexGrid
End Class
