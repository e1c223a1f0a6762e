<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewEmail
    Inherits VALVIRIO.SystemDrawing.Model.DialogBaseBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NewEmail))
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.accountComboBox = New System.Windows.Forms.ComboBox()
        Me.lineLabel = New System.Windows.Forms.Label()
        Me.closeButton = New System.Windows.Forms.Button()
        Me.adressBookButton = New System.Windows.Forms.Button()
        Me.attachButton = New System.Windows.Forms.Button()
        Me.sendButton = New System.Windows.Forms.Button()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.bccTextBox = New System.Windows.Forms.TextBox()
        Me.ccTextBox = New System.Windows.Forms.TextBox()
        Me.bccLabel = New System.Windows.Forms.Label()
        Me.attachmentLabel = New System.Windows.Forms.Label()
        Me.attachementTextBox = New System.Windows.Forms.TextBox()
        Me.ccLabel = New System.Windows.Forms.Label()
        Me.subjectLabel = New System.Windows.Forms.Label()
        Me.toTextBox = New System.Windows.Forms.TextBox()
        Me.ToLabel = New System.Windows.Forms.Label()
        Me.subjectTextBox = New System.Windows.Forms.TextBox()
        Me.bodyTextBox = New System.Windows.Forms.TextBox()
        Me.footerPanel.SuspendLayout()
        Me.headerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'footerPanel
        '
        Me.footerPanel.Controls.Add(Me.accountComboBox)
        Me.footerPanel.Controls.Add(Me.lineLabel)
        Me.footerPanel.Controls.Add(Me.closeButton)
        Me.footerPanel.Controls.Add(Me.adressBookButton)
        Me.footerPanel.Controls.Add(Me.attachButton)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.footerPanel.Location = New System.Drawing.Point(0, 0)
        Me.footerPanel.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(624, 51)
        Me.footerPanel.TabIndex = 0
        '
        'accountComboBox
        '
        Me.accountComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.accountComboBox.FormattingEnabled = True
        Me.accountComboBox.Location = New System.Drawing.Point(12, 5)
        Me.accountComboBox.Name = "accountComboBox"
        Me.accountComboBox.Size = New System.Drawing.Size(264, 23)
        Me.accountComboBox.TabIndex = 0
        '
        'lineLabel
        '
        Me.lineLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lineLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lineLabel.Location = New System.Drawing.Point(0, 49)
        Me.lineLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lineLabel.Name = "lineLabel"
        Me.lineLabel.Size = New System.Drawing.Size(624, 2)
        Me.lineLabel.TabIndex = 4
        Me.lineLabel.Tag = ""
        '
        'closeButton
        '
        Me.closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.closeButton.Location = New System.Drawing.Point(533, 5)
        Me.closeButton.Margin = New System.Windows.Forms.Padding(2, 5, 2, 5)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(80, 40)
        Me.closeButton.TabIndex = 3
        Me.closeButton.Tag = "D0117F0002"
        Me.closeButton.Text = "Close"
        Me.closeButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'adressBookButton
        '
        Me.adressBookButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.adressBookButton.Image = CType(resources.GetObject("adressBookButton.Image"), System.Drawing.Image)
        Me.adressBookButton.Location = New System.Drawing.Point(449, 6)
        Me.adressBookButton.Margin = New System.Windows.Forms.Padding(2, 5, 2, 5)
        Me.adressBookButton.Name = "adressBookButton"
        Me.adressBookButton.Size = New System.Drawing.Size(80, 40)
        Me.adressBookButton.TabIndex = 2
        Me.adressBookButton.Tag = "D0117F0001"
        Me.adressBookButton.Text = "Address Book"
        Me.adressBookButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.adressBookButton.UseVisualStyleBackColor = True
        '
        'attachButton
        '
        Me.attachButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.attachButton.Image = CType(resources.GetObject("attachButton.Image"), System.Drawing.Image)
        Me.attachButton.Location = New System.Drawing.Point(365, 5)
        Me.attachButton.Margin = New System.Windows.Forms.Padding(2, 5, 2, 5)
        Me.attachButton.Name = "attachButton"
        Me.attachButton.Size = New System.Drawing.Size(80, 40)
        Me.attachButton.TabIndex = 1
        Me.attachButton.Tag = ""
        Me.attachButton.Text = "Attach"
        Me.attachButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.attachButton.UseVisualStyleBackColor = True
        Me.attachButton.Visible = False
        '
        'sendButton
        '
        Me.sendButton.Image = CType(resources.GetObject("sendButton.Image"), System.Drawing.Image)
        Me.sendButton.Location = New System.Drawing.Point(11, 5)
        Me.sendButton.Margin = New System.Windows.Forms.Padding(2, 5, 2, 5)
        Me.sendButton.Name = "sendButton"
        Me.sendButton.Size = New System.Drawing.Size(76, 60)
        Me.sendButton.TabIndex = 0
        Me.sendButton.Tag = "D0117F0003"
        Me.sendButton.Text = "Send"
        Me.sendButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.sendButton.UseVisualStyleBackColor = True
        '
        'headerPanel
        '
        Me.headerPanel.Controls.Add(Me.bccTextBox)
        Me.headerPanel.Controls.Add(Me.ccTextBox)
        Me.headerPanel.Controls.Add(Me.bccLabel)
        Me.headerPanel.Controls.Add(Me.attachmentLabel)
        Me.headerPanel.Controls.Add(Me.attachementTextBox)
        Me.headerPanel.Controls.Add(Me.ccLabel)
        Me.headerPanel.Controls.Add(Me.subjectLabel)
        Me.headerPanel.Controls.Add(Me.toTextBox)
        Me.headerPanel.Controls.Add(Me.sendButton)
        Me.headerPanel.Controls.Add(Me.ToLabel)
        Me.headerPanel.Controls.Add(Me.subjectTextBox)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 51)
        Me.headerPanel.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(624, 172)
        Me.headerPanel.TabIndex = 1
        '
        'bccTextBox
        '
        Me.bccTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bccTextBox.Location = New System.Drawing.Point(167, 75)
        Me.bccTextBox.Margin = New System.Windows.Forms.Padding(2, 6, 2, 6)
        Me.bccTextBox.MaxLength = 255
        Me.bccTextBox.Name = "bccTextBox"
        Me.bccTextBox.Size = New System.Drawing.Size(445, 21)
        Me.bccTextBox.TabIndex = 6
        '
        'ccTextBox
        '
        Me.ccTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ccTextBox.Location = New System.Drawing.Point(167, 42)
        Me.ccTextBox.Margin = New System.Windows.Forms.Padding(2, 6, 2, 6)
        Me.ccTextBox.MaxLength = 255
        Me.ccTextBox.Name = "ccTextBox"
        Me.ccTextBox.Size = New System.Drawing.Size(445, 21)
        Me.ccTextBox.TabIndex = 4
        '
        'bccLabel
        '
        Me.bccLabel.Location = New System.Drawing.Point(91, 75)
        Me.bccLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.bccLabel.Name = "bccLabel"
        Me.bccLabel.Size = New System.Drawing.Size(72, 21)
        Me.bccLabel.TabIndex = 5
        Me.bccLabel.Tag = "D0117F0006"
        Me.bccLabel.Text = "BCC"
        '
        'attachmentLabel
        '
        Me.attachmentLabel.Location = New System.Drawing.Point(91, 141)
        Me.attachmentLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.attachmentLabel.Name = "attachmentLabel"
        Me.attachmentLabel.Size = New System.Drawing.Size(72, 21)
        Me.attachmentLabel.TabIndex = 9
        Me.attachmentLabel.Tag = "D0117F0008"
        Me.attachmentLabel.Text = "Attachment"
        '
        'attachementTextBox
        '
        Me.attachementTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.attachementTextBox.Enabled = False
        Me.attachementTextBox.Location = New System.Drawing.Point(167, 141)
        Me.attachementTextBox.Margin = New System.Windows.Forms.Padding(2, 6, 2, 6)
        Me.attachementTextBox.MaxLength = 255
        Me.attachementTextBox.Name = "attachementTextBox"
        Me.attachementTextBox.Size = New System.Drawing.Size(445, 21)
        Me.attachementTextBox.TabIndex = 10
        Me.attachementTextBox.TabStop = False
        '
        'ccLabel
        '
        Me.ccLabel.Location = New System.Drawing.Point(91, 45)
        Me.ccLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ccLabel.Name = "ccLabel"
        Me.ccLabel.Size = New System.Drawing.Size(72, 21)
        Me.ccLabel.TabIndex = 3
        Me.ccLabel.Tag = "D0117F0005"
        Me.ccLabel.Text = "CC"
        '
        'subjectLabel
        '
        Me.subjectLabel.Location = New System.Drawing.Point(91, 108)
        Me.subjectLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.subjectLabel.Name = "subjectLabel"
        Me.subjectLabel.Size = New System.Drawing.Size(72, 21)
        Me.subjectLabel.TabIndex = 7
        Me.subjectLabel.Tag = "D0117F0007"
        Me.subjectLabel.Text = "Subject"
        '
        'toTextBox
        '
        Me.toTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.toTextBox.Location = New System.Drawing.Point(167, 9)
        Me.toTextBox.Margin = New System.Windows.Forms.Padding(2, 6, 2, 6)
        Me.toTextBox.MaxLength = 255
        Me.toTextBox.Name = "toTextBox"
        Me.toTextBox.Size = New System.Drawing.Size(445, 21)
        Me.toTextBox.TabIndex = 2
        '
        'ToLabel
        '
        Me.ToLabel.Location = New System.Drawing.Point(91, 9)
        Me.ToLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ToLabel.Name = "ToLabel"
        Me.ToLabel.Size = New System.Drawing.Size(72, 21)
        Me.ToLabel.TabIndex = 1
        Me.ToLabel.Tag = "D0117F0004"
        Me.ToLabel.Text = "To"
        '
        'subjectTextBox
        '
        Me.subjectTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.subjectTextBox.Location = New System.Drawing.Point(167, 108)
        Me.subjectTextBox.Margin = New System.Windows.Forms.Padding(2, 6, 2, 6)
        Me.subjectTextBox.MaxLength = 255
        Me.subjectTextBox.Name = "subjectTextBox"
        Me.subjectTextBox.Size = New System.Drawing.Size(445, 21)
        Me.subjectTextBox.TabIndex = 8
        '
        'bodyTextBox
        '
        Me.bodyTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bodyTextBox.Location = New System.Drawing.Point(0, 223)
        Me.bodyTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.bodyTextBox.Multiline = True
        Me.bodyTextBox.Name = "bodyTextBox"
        Me.bodyTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.bodyTextBox.Size = New System.Drawing.Size(624, 218)
        Me.bodyTextBox.TabIndex = 2
        '
        'NewEmail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.closeButton
        Me.ClientSize = New System.Drawing.Size(624, 441)
        Me.Controls.Add(Me.bodyTextBox)
        Me.Controls.Add(Me.headerPanel)
        Me.Controls.Add(Me.footerPanel)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(640, 286)
        Me.Name = "NewEmail"
        Me.Tag = "D0117F0000"
        Me.Text = "New Email"
        Me.footerPanel.ResumeLayout(False)
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents footerPanel As System.Windows.Forms.Panel
    Private WithEvents adressBookButton As System.Windows.Forms.Button
    Private WithEvents attachButton As System.Windows.Forms.Button
    Private WithEvents sendButton As System.Windows.Forms.Button
    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Private WithEvents bccTextBox As System.Windows.Forms.TextBox
    Private WithEvents ccTextBox As System.Windows.Forms.TextBox
    Private WithEvents bccLabel As System.Windows.Forms.Label
    Private WithEvents attachmentLabel As System.Windows.Forms.Label
    Private WithEvents attachementTextBox As System.Windows.Forms.TextBox
    Private WithEvents ccLabel As System.Windows.Forms.Label
    Private WithEvents subjectLabel As System.Windows.Forms.Label
    Private WithEvents toTextBox As System.Windows.Forms.TextBox
    Private WithEvents ToLabel As System.Windows.Forms.Label
    Private WithEvents subjectTextBox As System.Windows.Forms.TextBox
    Friend WithEvents bodyTextBox As System.Windows.Forms.TextBox
    Private WithEvents closeButton As System.Windows.Forms.Button
    Private WithEvents lineLabel As System.Windows.Forms.Label
    Friend WithEvents accountComboBox As System.Windows.Forms.ComboBox
End Class
