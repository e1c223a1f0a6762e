Partial Class PrintHeaderSettingDialog
    Inherits DialogBase

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.headerPrintImagePictureBox = New System.Windows.Forms.PictureBox()
        Me.headerImagePathTextBox = New System.Windows.Forms.TextBox()
        Me.headerPrintImageLabel = New System.Windows.Forms.Label()
        Me.headerImageSearchButton = New System.Windows.Forms.Button()
        Me.okButton = New System.Windows.Forms.Button()
        Me.closeButton = New System.Windows.Forms.Button()
        Me.headerImagePathLabel = New System.Windows.Forms.Label()
        CType(Me.headerPrintImagePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'headerPrintImagePictureBox
        '
        Me.headerPrintImagePictureBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.headerPrintImagePictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.headerPrintImagePictureBox.Location = New System.Drawing.Point(115, 36)
        Me.headerPrintImagePictureBox.Name = "headerPrintImagePictureBox"
        Me.headerPrintImagePictureBox.Size = New System.Drawing.Size(395, 116)
        Me.headerPrintImagePictureBox.TabIndex = 25
        Me.headerPrintImagePictureBox.TabStop = False
        '
        'headerImagePathTextBox
        '
        Me.headerImagePathTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.headerImagePathTextBox.Location = New System.Drawing.Point(115, 9)
        Me.headerImagePathTextBox.Name = "headerImagePathTextBox"
        Me.headerImagePathTextBox.Size = New System.Drawing.Size(292, 21)
        Me.headerImagePathTextBox.TabIndex = 1
        '
        'headerPrintImageLabel
        '
        Me.headerPrintImageLabel.Location = New System.Drawing.Point(1, 37)
        Me.headerPrintImageLabel.Name = "headerPrintImageLabel"
        Me.headerPrintImageLabel.Size = New System.Drawing.Size(111, 15)
        Me.headerPrintImageLabel.TabIndex = 3
        Me.headerPrintImageLabel.Tag = "D0058F0002"
        Me.headerPrintImageLabel.Text = "ヘッダー画像 :"
        Me.headerPrintImageLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'headerImageSearchButton
        '
        Me.headerImageSearchButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.headerImageSearchButton.Location = New System.Drawing.Point(413, 7)
        Me.headerImageSearchButton.Name = "headerImageSearchButton"
        Me.headerImageSearchButton.Size = New System.Drawing.Size(98, 24)
        Me.headerImageSearchButton.TabIndex = 2
        Me.headerImageSearchButton.Tag = "D0002F0006"
        Me.headerImageSearchButton.Text = "参照..."
        Me.headerImageSearchButton.UseVisualStyleBackColor = True
        '
        'okButton
        '
        Me.okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.okButton.Location = New System.Drawing.Point(309, 163)
        Me.okButton.Margin = New System.Windows.Forms.Padding(3, 8, 3, 3)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(98, 24)
        Me.okButton.TabIndex = 4
        Me.okButton.Tag = "D0004F0002"
        Me.okButton.Text = "OK"
        Me.okButton.UseVisualStyleBackColor = True
        '
        'closeButton
        '
        Me.closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.closeButton.Location = New System.Drawing.Point(413, 163)
        Me.closeButton.Margin = New System.Windows.Forms.Padding(3, 8, 3, 3)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(98, 24)
        Me.closeButton.TabIndex = 5
        Me.closeButton.Tag = "D0004F0003"
        Me.closeButton.Text = "キャンセル"
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'headerImagePathLabel
        '
        Me.headerImagePathLabel.Location = New System.Drawing.Point(1, 12)
        Me.headerImagePathLabel.Name = "headerImagePathLabel"
        Me.headerImagePathLabel.Size = New System.Drawing.Size(111, 15)
        Me.headerImagePathLabel.TabIndex = 0
        Me.headerImagePathLabel.Tag = "D0058F0001"
        Me.headerImagePathLabel.Text = "ヘッダー画像ファイル:"
        Me.headerImagePathLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PrintHeaderSettingDialog
        '
        Me.ClientSize = New System.Drawing.Size(522, 197)
        Me.Controls.Add(Me.headerPrintImagePictureBox)
        Me.Controls.Add(Me.headerImagePathTextBox)
        Me.Controls.Add(Me.headerPrintImageLabel)
        Me.Controls.Add(Me.headerImageSearchButton)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.closeButton)
        Me.Controls.Add(Me.headerImagePathLabel)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrintHeaderSettingDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.headerPrintImagePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents headerImagePathLabel As System.Windows.Forms.Label
    Friend WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents headerPrintImageLabel As System.Windows.Forms.Label
    Friend WithEvents headerImagePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents headerPrintImagePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents headerImageSearchButton As System.Windows.Forms.Button
End Class
