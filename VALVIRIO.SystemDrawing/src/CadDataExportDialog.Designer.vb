<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CadDataExportDialog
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
        Me._exportButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._exportFolderTextBox = New System.Windows.Forms.TextBox()
        Me._exportLocationRefButton = New System.Windows.Forms.Button()
        Me._exportForlderLabel = New System.Windows.Forms.Label()
        Me._exportItemLabel = New System.Windows.Forms.Label()
        Me._cadDataExportListView = New System.Windows.Forms.ListView()
        Me._keitouNameColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me._fileNameColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me._cadExportFileTypeComboBox = New System.Windows.Forms.ComboBox()
        Me._cadExportFileTypeLabel = New System.Windows.Forms.Label()
        Me._debugButton = New System.Windows.Forms.Button()
        Me._messageLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        '_exportButton
        '
        Me._exportButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._exportButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._exportButton.Location = New System.Drawing.Point(310, 311)
        Me._exportButton.Name = "_exportButton"
        Me._exportButton.Size = New System.Drawing.Size(98, 30)
        Me._exportButton.TabIndex = 9
        Me._exportButton.Tag = "D0002F0008"
        Me._exportButton.Text = "エクスポート..."
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(416, 311)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(98, 30)
        Me._cancelButton.TabIndex = 10
        Me._cancelButton.Tag = "D0002F0009"
        Me._cancelButton.Text = "キャンセル"
        '
        '_exportFolderTextBox
        '
        Me._exportFolderTextBox.Location = New System.Drawing.Point(11, 275)
        Me._exportFolderTextBox.Name = "_exportFolderTextBox"
        Me._exportFolderTextBox.Size = New System.Drawing.Size(399, 23)
        Me._exportFolderTextBox.TabIndex = 5
        '
        '_exportLocationRefButton
        '
        Me._exportLocationRefButton.Location = New System.Drawing.Point(416, 270)
        Me._exportLocationRefButton.Name = "_exportLocationRefButton"
        Me._exportLocationRefButton.Size = New System.Drawing.Size(98, 30)
        Me._exportLocationRefButton.TabIndex = 6
        Me._exportLocationRefButton.Tag = "D0002F0006"
        Me._exportLocationRefButton.Text = "参照..."
        Me._exportLocationRefButton.UseVisualStyleBackColor = True
        '
        '_exportForlderLabel
        '
        Me._exportForlderLabel.AutoSize = True
        Me._exportForlderLabel.Location = New System.Drawing.Point(8, 257)
        Me._exportForlderLabel.Name = "_exportForlderLabel"
        Me._exportForlderLabel.Size = New System.Drawing.Size(113, 15)
        Me._exportForlderLabel.TabIndex = 4
        Me._exportForlderLabel.Tag = "D0002F0005"
        Me._exportForlderLabel.Text = "エクスポート先フォルダ:"
        '
        '_exportItemLabel
        '
        Me._exportItemLabel.AutoSize = True
        Me._exportItemLabel.Location = New System.Drawing.Point(8, 11)
        Me._exportItemLabel.Margin = New System.Windows.Forms.Padding(3, 9, 3, 0)
        Me._exportItemLabel.Name = "_exportItemLabel"
        Me._exportItemLabel.Size = New System.Drawing.Size(109, 15)
        Me._exportItemLabel.TabIndex = 0
        Me._exportItemLabel.Tag = "D0002F0001"
        Me._exportItemLabel.Text = "エクスポートする系統:"
        '
        '_cadDataExportListView
        '
        Me._cadDataExportListView.CheckBoxes = True
        Me._cadDataExportListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._keitouNameColumnHeader, Me._fileNameColumnHeader})
        Me._cadDataExportListView.Location = New System.Drawing.Point(12, 28)
        Me._cadDataExportListView.Name = "_cadDataExportListView"
        Me._cadDataExportListView.Size = New System.Drawing.Size(503, 163)
        Me._cadDataExportListView.TabIndex = 1
        Me._cadDataExportListView.UseCompatibleStateImageBehavior = False
        Me._cadDataExportListView.View = System.Windows.Forms.View.Details
        '
        '_keitouNameColumnHeader
        '
        Me._keitouNameColumnHeader.Text = "系統名"
        Me._keitouNameColumnHeader.Width = 150
        '
        '_fileNameColumnHeader
        '
        Me._fileNameColumnHeader.Text = "ファイル名"
        Me._fileNameColumnHeader.Width = 300
        '
        '_cadExportFileTypeComboBox
        '
        Me._cadExportFileTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cadExportFileTypeComboBox.DropDownWidth = 118
        Me._cadExportFileTypeComboBox.FormattingEnabled = True
        Me._cadExportFileTypeComboBox.Location = New System.Drawing.Point(11, 222)
        Me._cadExportFileTypeComboBox.MaxDropDownItems = 16
        Me._cadExportFileTypeComboBox.Name = "_cadExportFileTypeComboBox"
        Me._cadExportFileTypeComboBox.Size = New System.Drawing.Size(160, 23)
        Me._cadExportFileTypeComboBox.TabIndex = 3
        '
        '_cadExportFileTypeLabel
        '
        Me._cadExportFileTypeLabel.AutoSize = True
        Me._cadExportFileTypeLabel.Location = New System.Drawing.Point(8, 204)
        Me._cadExportFileTypeLabel.Margin = New System.Windows.Forms.Padding(3, 9, 3, 0)
        Me._cadExportFileTypeLabel.Name = "_cadExportFileTypeLabel"
        Me._cadExportFileTypeLabel.Size = New System.Drawing.Size(118, 15)
        Me._cadExportFileTypeLabel.TabIndex = 2
        Me._cadExportFileTypeLabel.Tag = "D0002F0004"
        Me._cadExportFileTypeLabel.Text = "エクスポートデータ種類:"
        '
        '_debugButton
        '
        Me._debugButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._debugButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._debugButton.Location = New System.Drawing.Point(206, 311)
        Me._debugButton.Name = "_debugButton"
        Me._debugButton.Size = New System.Drawing.Size(98, 30)
        Me._debugButton.TabIndex = 8
        Me._debugButton.Tag = "D0002F0038"
        Me._debugButton.Text = "Debug表示"
        '
        '_messageLabel
        '
        Me._messageLabel.AutoSize = True
        Me._messageLabel.Location = New System.Drawing.Point(12, 319)
        Me._messageLabel.Name = "_messageLabel"
        Me._messageLabel.Size = New System.Drawing.Size(108, 15)
        Me._messageLabel.TabIndex = 7
        Me._messageLabel.Tag = "D0002F0007"
        Me._messageLabel.Text = """系統1"" を出力中..."
        Me._messageLabel.Visible = False
        '
        'CadDataExportDialog
        '
        Me.AcceptButton = Me._exportButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(525, 352)
        Me.Controls.Add(Me._messageLabel)
        Me.Controls.Add(Me._debugButton)
        Me.Controls.Add(Me._cadExportFileTypeLabel)
        Me.Controls.Add(Me._cadExportFileTypeComboBox)
        Me.Controls.Add(Me._cadDataExportListView)
        Me.Controls.Add(Me._exportItemLabel)
        Me.Controls.Add(Me._exportForlderLabel)
        Me.Controls.Add(Me._exportLocationRefButton)
        Me.Controls.Add(Me._exportFolderTextBox)
        Me.Controls.Add(Me._exportButton)
        Me.Controls.Add(Me._cancelButton)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CadDataExportDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = ""
        Me.Text = "CADデータのエクスポート"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _exportButton As Button
    Friend WithEvents _cancelButton As Button
    Friend WithEvents _exportFolderTextBox As TextBox
    Private WithEvents _exportLocationRefButton As Button
    Friend WithEvents _exportForlderLabel As Label
    Friend WithEvents _exportItemLabel As Label
    Friend WithEvents _cadDataExportListView As ListView
    Friend WithEvents _keitouNameColumnHeader As ColumnHeader
    Friend WithEvents _fileNameColumnHeader As ColumnHeader
    Private WithEvents _cadExportFileTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _cadExportFileTypeLabel As Label
    Friend WithEvents _debugButton As Button
    Private WithEvents _messageLabel As System.Windows.Forms.Label
End Class
