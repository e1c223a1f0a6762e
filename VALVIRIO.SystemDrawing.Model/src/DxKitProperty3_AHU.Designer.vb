<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DxKitProperty3_AHU
    Inherits DialogBaseBase

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        _bottomPanel = New System.Windows.Forms.Panel()
        _okButton = New System.Windows.Forms.Button()
        _cancelButton = New System.Windows.Forms.Button()
        _mainPanel = New System.Windows.Forms.Panel()
        _adjustGroup = New System.Windows.Forms.GroupBox()
        _widthLabel = New System.Windows.Forms.Label()
        _sizeXNumeric = New System.Windows.Forms.NumericUpDown()
        _previewLabel = New System.Windows.Forms.Label()
        _selectFileButton = New System.Windows.Forms.Button()
        _previewPicture = New System.Windows.Forms.PictureBox()
        _bottomPanel.SuspendLayout()
        _mainPanel.SuspendLayout()
        _adjustGroup.SuspendLayout()
        CType(_sizeXNumeric, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(_previewPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_bottomPanel
        '
        _bottomPanel.Controls.Add(_okButton)
        _bottomPanel.Controls.Add(_cancelButton)
        _bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        _bottomPanel.Location = New System.Drawing.Point(0, 206)
        _bottomPanel.Name = "_bottomPanel"
        _bottomPanel.Size = New System.Drawing.Size(394, 35)
        _bottomPanel.TabIndex = 0
        '
        '_okButton
        '
        _okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        _okButton.Location = New System.Drawing.Point(233, 6)
        _okButton.Name = "_okButton"
        _okButton.Size = New System.Drawing.Size(75, 23)
        _okButton.TabIndex = 4
        _okButton.Tag = "D0010F0007"
        _okButton.Text = "OK"
        _okButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        _cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        _cancelButton.Location = New System.Drawing.Point(314, 6)
        _cancelButton.Name = "_cancelButton"
        _cancelButton.Size = New System.Drawing.Size(75, 23)
        _cancelButton.TabIndex = 5
        _cancelButton.Tag = "D0011F0000"
        _cancelButton.Text = "Cancel"
        _cancelButton.UseVisualStyleBackColor = True
        '
        '_mainPanel
        '
        _mainPanel.Controls.Add(_adjustGroup)
        _mainPanel.Controls.Add(_previewLabel)
        _mainPanel.Controls.Add(_selectFileButton)
        _mainPanel.Controls.Add(_previewPicture)
        _mainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        _mainPanel.Location = New System.Drawing.Point(0, 0)
        _mainPanel.Name = "_mainPanel"
        _mainPanel.Size = New System.Drawing.Size(394, 206)
        _mainPanel.TabIndex = 1
        '
        '_adjustGroup
        '
        _adjustGroup.Controls.Add(_widthLabel)
        _adjustGroup.Controls.Add(_sizeXNumeric)
        _adjustGroup.Location = New System.Drawing.Point(12, 52)
        _adjustGroup.Name = "_adjustGroup"
        _adjustGroup.Size = New System.Drawing.Size(124, 55)
        _adjustGroup.TabIndex = 7
        _adjustGroup.TabStop = False
        _adjustGroup.Tag = "D0087F0007"
        _adjustGroup.Text = "Adjust size"
        '
        '_widthLabel
        '
        _widthLabel.AutoSize = True
        _widthLabel.Location = New System.Drawing.Point(6, 25)
        _widthLabel.Name = "_widthLabel"
        _widthLabel.Size = New System.Drawing.Size(41, 15)
        _widthLabel.TabIndex = 5
        _widthLabel.Tag = "D0087F0008"
        _widthLabel.Text = "Width"
        '
        '_sizeXNumeric
        '
        _sizeXNumeric.Increment = New Decimal(New Integer() {4, 0, 0, 0})
        _sizeXNumeric.Location = New System.Drawing.Point(53, 22)
        _sizeXNumeric.Maximum = New Decimal(New Integer() {240, 0, 0, 0})
        _sizeXNumeric.Minimum = New Decimal(New Integer() {24, 0, 0, 0})
        _sizeXNumeric.Name = "_sizeXNumeric"
        _sizeXNumeric.Size = New System.Drawing.Size(60, 23)
        _sizeXNumeric.TabIndex = 2
        _sizeXNumeric.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        _sizeXNumeric.Value = New Decimal(New Integer() {24, 0, 0, 0})
        '
        '_previewLabel
        '
        _previewLabel.AutoSize = True
        _previewLabel.Location = New System.Drawing.Point(139, 20)
        _previewLabel.Name = "_previewLabel"
        _previewLabel.Size = New System.Drawing.Size(53, 15)
        _previewLabel.TabIndex = 4
        _previewLabel.Tag = "D0087F0009"
        _previewLabel.Text = "Preview"
        '
        '_selectFileButton
        '
        _selectFileButton.Location = New System.Drawing.Point(12, 12)
        _selectFileButton.Name = "_selectFileButton"
        _selectFileButton.Size = New System.Drawing.Size(120, 23)
        _selectFileButton.TabIndex = 1
        _selectFileButton.Tag = "D0087F0006"
        _selectFileButton.Text = "Select image..."
        _selectFileButton.UseVisualStyleBackColor = True
        '
        '_previewPicture
        '
        _previewPicture.Location = New System.Drawing.Point(142, 38)
        _previewPicture.Name = "_previewPicture"
        _previewPicture.Size = New System.Drawing.Size(240, 160)
        _previewPicture.TabIndex = 0
        _previewPicture.TabStop = False
        '
        'DxKitProperty3_AHU
        '
        AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        ClientSize = New System.Drawing.Size(394, 241)
        Controls.Add(_mainPanel)
        Controls.Add(_bottomPanel)
        Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        MaximizeBox = False
        MinimizeBox = False
        Name = "DxKitProperty3_AHU"
        Tag = "D0087F0005"
        Text = "Select AHU image"
        _bottomPanel.ResumeLayout(False)
        _mainPanel.ResumeLayout(False)
        _mainPanel.PerformLayout()
        _adjustGroup.ResumeLayout(False)
        _adjustGroup.PerformLayout()
        CType(_sizeXNumeric, System.ComponentModel.ISupportInitialize).EndInit()
        CType(_previewPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _mainPanel As System.Windows.Forms.Panel
    Friend WithEvents _sizeXNumeric As System.Windows.Forms.NumericUpDown
    Friend WithEvents _selectFileButton As System.Windows.Forms.Button
    Friend WithEvents _previewPicture As System.Windows.Forms.PictureBox
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _widthLabel As System.Windows.Forms.Label
    Friend WithEvents _previewLabel As System.Windows.Forms.Label
    Friend WithEvents _adjustGroup As System.Windows.Forms.GroupBox
End Class
