<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserLicenseAgreement
    Inherits VALVIRIO.SystemDrawing.Model.DialogBaseBase

    'Form は Dispose をオーバーライドし、コンポーネントの一覧をクリーンアップします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserLicenseAgreement))
        Me.cancel_Button = New System.Windows.Forms.Button()
        Me.ok_Button = New System.Windows.Forms.Button()
        Me.titleLabel = New System.Windows.Forms.Label()
        Me.bodyLabel1 = New System.Windows.Forms.Label()
        Me.bodyLabel4 = New System.Windows.Forms.Label()
        Me.contactTextBox = New System.Windows.Forms.TextBox()
        Me.bodyLabel5 = New System.Windows.Forms.Label()
        Me.privacy1LinkLabel = New System.Windows.Forms.LinkLabel()
        Me.privacy2LinkLabel = New System.Windows.Forms.LinkLabel()
        Me.bodyLabel2Euro = New System.Windows.Forms.Label()
        Me.bodyLabel3 = New System.Windows.Forms.Label()
        Me.bodyLabel2NotEuro = New System.Windows.Forms.Label()
        Me.labelBodyOther = New System.Windows.Forms.Label()
        Me.privacy3LinkLabel = New System.Windows.Forms.LinkLabel()
        Me.labelBodyOtherBold = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cancel_Button
        '
        Me.cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancel_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cancel_Button.Location = New System.Drawing.Point(200, 361)
        Me.cancel_Button.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cancel_Button.Name = "cancel_Button"
        Me.cancel_Button.Size = New System.Drawing.Size(114, 38)
        Me.cancel_Button.TabIndex = 5
        Me.cancel_Button.Tag = "D0018F0009"
        Me.cancel_Button.Text = "No"
        Me.cancel_Button.UseVisualStyleBackColor = True
        '
        'ok_Button
        '
        Me.ok_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ok_Button.BackColor = System.Drawing.Color.Red
        Me.ok_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ok_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ok_Button.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.ok_Button.Location = New System.Drawing.Point(68, 361)
        Me.ok_Button.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ok_Button.Name = "ok_Button"
        Me.ok_Button.Size = New System.Drawing.Size(114, 38)
        Me.ok_Button.TabIndex = 4
        Me.ok_Button.Tag = ""
        Me.ok_Button.Text = "Yes"
        Me.ok_Button.UseVisualStyleBackColor = False
        '
        'titleLabel
        '
        Me.titleLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.titleLabel.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.titleLabel.Location = New System.Drawing.Point(16, 9)
        Me.titleLabel.Name = "titleLabel"
        Me.titleLabel.Size = New System.Drawing.Size(631, 37)
        Me.titleLabel.TabIndex = 8
        Me.titleLabel.Text = "User Registration of Solvimex Selection Tool"
        '
        'bodyLabel1
        '
        Me.bodyLabel1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bodyLabel1.Location = New System.Drawing.Point(12, 46)
        Me.bodyLabel1.Name = "bodyLabel1"
        Me.bodyLabel1.Size = New System.Drawing.Size(631, 111)
        Me.bodyLabel1.TabIndex = 10
        Me.bodyLabel1.Text = resources.GetString("bodyLabel1.Text")
        '
        'bodyLabel4
        '
        Me.bodyLabel4.Font = New System.Drawing.Font("Arial", 11.25!)
        Me.bodyLabel4.Location = New System.Drawing.Point(12, 386)
        Me.bodyLabel4.Name = "bodyLabel4"
        Me.bodyLabel4.Size = New System.Drawing.Size(631, 77)
        Me.bodyLabel4.TabIndex = 11
        Me.bodyLabel4.Text = resources.GetString("bodyLabel4.Text")
        '
        'contactTextBox
        '
        Me.contactTextBox.BackColor = System.Drawing.Color.White
        Me.contactTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.contactTextBox.Font = New System.Drawing.Font("Arial", 11.25!)
        Me.contactTextBox.Location = New System.Drawing.Point(12, 476)
        Me.contactTextBox.Multiline = True
        Me.contactTextBox.Name = "contactTextBox"
        Me.contactTextBox.ReadOnly = True
        Me.contactTextBox.Size = New System.Drawing.Size(337, 60)
        Me.contactTextBox.TabIndex = 13
        Me.contactTextBox.TabStop = False
        Me.contactTextBox.Text = "Solvimex Carrier Corporation" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Sales Engineering Di" &
    "vision" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Email: sales-support@vendor.example"
        '
        'bodyLabel5
        '
        Me.bodyLabel5.Font = New System.Drawing.Font("Arial", 11.25!)
        Me.bodyLabel5.Location = New System.Drawing.Point(12, 549)
        Me.bodyLabel5.Name = "bodyLabel5"
        Me.bodyLabel5.Size = New System.Drawing.Size(631, 41)
        Me.bodyLabel5.TabIndex = 14
        Me.bodyLabel5.Text = "To know more about your rights and our use of your Information, please consult To" &
    "shiba Carrier Corporation's privacy policy accessible here"
        '
        'privacy1LinkLabel
        '
        Me.privacy1LinkLabel.AutoSize = True
        Me.privacy1LinkLabel.Font = New System.Drawing.Font("Arial", 11.25!)
        Me.privacy1LinkLabel.Location = New System.Drawing.Point(120, 131)
        Me.privacy1LinkLabel.Name = "privacy1LinkLabel"
        Me.privacy1LinkLabel.Size = New System.Drawing.Size(102, 17)
        Me.privacy1LinkLabel.TabIndex = 15
        Me.privacy1LinkLabel.TabStop = True
        Me.privacy1LinkLabel.Text = "Privacy Policy."
        '
        'privacy2LinkLabel
        '
        Me.privacy2LinkLabel.AutoSize = True
        Me.privacy2LinkLabel.Font = New System.Drawing.Font("Arial", 11.25!)
        Me.privacy2LinkLabel.Location = New System.Drawing.Point(303, 566)
        Me.privacy2LinkLabel.Name = "privacy2LinkLabel"
        Me.privacy2LinkLabel.Size = New System.Drawing.Size(102, 17)
        Me.privacy2LinkLabel.TabIndex = 16
        Me.privacy2LinkLabel.TabStop = True
        Me.privacy2LinkLabel.Text = "Privacy Policy."
        '
        'bodyLabel2Euro
        '
        Me.bodyLabel2Euro.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bodyLabel2Euro.Location = New System.Drawing.Point(12, 157)
        Me.bodyLabel2Euro.Name = "bodyLabel2Euro"
        Me.bodyLabel2Euro.Size = New System.Drawing.Size(631, 77)
        Me.bodyLabel2Euro.TabIndex = 17
        Me.bodyLabel2Euro.Text = resources.GetString("bodyLabel2Euro.Text")
        '
        'bodyLabel3
        '
        Me.bodyLabel3.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bodyLabel3.Location = New System.Drawing.Point(12, 234)
        Me.bodyLabel3.Name = "bodyLabel3"
        Me.bodyLabel3.Size = New System.Drawing.Size(631, 43)
        Me.bodyLabel3.TabIndex = 18
        Me.bodyLabel3.Text = "If you agree to the collection of your Information for the purpose of providing th" &
    "e services through the Solvimex Selection Tool, check ""Yes"" below." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'bodyLabel2NotEuro
        '
        Me.bodyLabel2NotEuro.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bodyLabel2NotEuro.Location = New System.Drawing.Point(12, 157)
        Me.bodyLabel2NotEuro.Name = "bodyLabel2NotEuro"
        Me.bodyLabel2NotEuro.Size = New System.Drawing.Size(631, 77)
        Me.bodyLabel2NotEuro.TabIndex = 19
        Me.bodyLabel2NotEuro.Text = "The Information will be transferred to and stored in the server located in Japan."
        Me.bodyLabel2NotEuro.Visible = False
        '
        'labelBodyOther
        '
        Me.labelBodyOther.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelBodyOther.Location = New System.Drawing.Point(14, 46)
        Me.labelBodyOther.Name = "labelBodyOther"
        Me.labelBodyOther.Size = New System.Drawing.Size(631, 295)
        Me.labelBodyOther.TabIndex = 20
        Me.labelBodyOther.Text = resources.GetString("labelBodyOther.Text")
        Me.labelBodyOther.Visible = False
        '
        'privacy3LinkLabel
        '
        Me.privacy3LinkLabel.AutoSize = True
        Me.privacy3LinkLabel.Font = New System.Drawing.Font("Arial", 11.25!)
        Me.privacy3LinkLabel.Location = New System.Drawing.Point(14, 216)
        Me.privacy3LinkLabel.Name = "privacy3LinkLabel"
        Me.privacy3LinkLabel.Size = New System.Drawing.Size(101, 17)
        Me.privacy3LinkLabel.TabIndex = 21
        Me.privacy3LinkLabel.TabStop = True
        Me.privacy3LinkLabel.Text = "Privacy Notice"
        Me.privacy3LinkLabel.Visible = False
        '
        'labelBodyOtherBold
        '
        Me.labelBodyOtherBold.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelBodyOtherBold.Location = New System.Drawing.Point(14, 141)
        Me.labelBodyOtherBold.Name = "labelBodyOtherBold"
        Me.labelBodyOtherBold.Size = New System.Drawing.Size(631, 72)
        Me.labelBodyOtherBold.TabIndex = 22
        Me.labelBodyOtherBold.Text = "Before you use this Software with registration of your personal data, be sure to " &
    "read and understand the Privacy Notice for Selection Tool Users." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Privacy No" &
    "tice for Selection Tool Users"
        Me.labelBodyOtherBold.Visible = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(68, 67)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(525, 266)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "現在こちらは使用せず、UserRegistrationScalableを使用しています。"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label1.Visible = False
        '
        'UserLicenseAgreement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(659, 414)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.labelBodyOtherBold)
        Me.Controls.Add(Me.privacy3LinkLabel)
        Me.Controls.Add(Me.labelBodyOther)
        Me.Controls.Add(Me.bodyLabel2Euro)
        Me.Controls.Add(Me.bodyLabel2NotEuro)
        Me.Controls.Add(Me.bodyLabel3)
        Me.Controls.Add(Me.privacy2LinkLabel)
        Me.Controls.Add(Me.privacy1LinkLabel)
        Me.Controls.Add(Me.bodyLabel5)
        Me.Controls.Add(Me.contactTextBox)
        Me.Controls.Add(Me.bodyLabel4)
        Me.Controls.Add(Me.bodyLabel1)
        Me.Controls.Add(Me.titleLabel)
        Me.Controls.Add(Me.cancel_Button)
        Me.Controls.Add(Me.ok_Button)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UserLicenseAgreement"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "User Registration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ok_Button As System.Windows.Forms.Button
    Friend WithEvents titleLabel As System.Windows.Forms.Label
    Friend WithEvents bodyLabel1 As System.Windows.Forms.Label
    Friend WithEvents bodyLabel4 As System.Windows.Forms.Label
    Friend WithEvents contactTextBox As System.Windows.Forms.TextBox
    Friend WithEvents bodyLabel5 As System.Windows.Forms.Label
    Friend WithEvents privacy1LinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents privacy2LinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents bodyLabel2Euro As System.Windows.Forms.Label
    Friend WithEvents bodyLabel3 As System.Windows.Forms.Label
    Friend WithEvents bodyLabel2NotEuro As System.Windows.Forms.Label
    Friend WithEvents labelBodyOther As System.Windows.Forms.Label
    Friend WithEvents privacy3LinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents labelBodyOtherBold As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
