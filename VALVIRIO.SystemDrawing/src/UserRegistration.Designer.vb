<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserRegistration

    'Dialog overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._firstNameLabel = New System.Windows.Forms.Label()
        Me._firstNameTextBox = New System.Windows.Forms.TextBox()
        Me._lastNameLabel = New System.Windows.Forms.Label()
        Me._lastNameTextBox = New System.Windows.Forms.TextBox()
        Me._companyLabel = New System.Windows.Forms.Label()
        Me._companyTextBox = New System.Windows.Forms.TextBox()
        Me._mailLabel = New System.Windows.Forms.Label()
        Me._mailTextBox = New System.Windows.Forms.TextBox()
        Me._previousButton = New System.Windows.Forms.Button()
        Me._registButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_firstNameLabel
        '
        Me._firstNameLabel.Location = New System.Drawing.Point(12, 18)
        Me._firstNameLabel.Name = "_firstNameLabel"
        Me._firstNameLabel.Size = New System.Drawing.Size(110, 15)
        Me._firstNameLabel.TabIndex = 0
        Me._firstNameLabel.Tag = ""
        Me._firstNameLabel.Text = "First name"
        '
        '_firstNameTextBox
        '
        Me._firstNameTextBox.Location = New System.Drawing.Point(128, 15)
        Me._firstNameTextBox.MaxLength = 100
        Me._firstNameTextBox.Name = "_firstNameTextBox"
        Me._firstNameTextBox.Size = New System.Drawing.Size(260, 22)
        Me._firstNameTextBox.TabIndex = 1
        '
        '_lastNameLabel
        '
        Me._lastNameLabel.Location = New System.Drawing.Point(12, 50)
        Me._lastNameLabel.Name = "_lastNameLabel"
        Me._lastNameLabel.Size = New System.Drawing.Size(110, 15)
        Me._lastNameLabel.TabIndex = 2
        Me._lastNameLabel.Tag = ""
        Me._lastNameLabel.Text = "Last name"
        '
        '_lastNameTextBox
        '
        Me._lastNameTextBox.Location = New System.Drawing.Point(128, 47)
        Me._lastNameTextBox.MaxLength = 100
        Me._lastNameTextBox.Name = "_lastNameTextBox"
        Me._lastNameTextBox.Size = New System.Drawing.Size(260, 22)
        Me._lastNameTextBox.TabIndex = 3
        '
        '_companyLabel
        '
        Me._companyLabel.Location = New System.Drawing.Point(12, 82)
        Me._companyLabel.Name = "_companyLabel"
        Me._companyLabel.Size = New System.Drawing.Size(110, 15)
        Me._companyLabel.TabIndex = 4
        Me._companyLabel.Tag = ""
        Me._companyLabel.Text = "Company"
        '
        '_companyTextBox
        '
        Me._companyTextBox.Location = New System.Drawing.Point(128, 79)
        Me._companyTextBox.MaxLength = 100
        Me._companyTextBox.Name = "_companyTextBox"
        Me._companyTextBox.Size = New System.Drawing.Size(260, 22)
        Me._companyTextBox.TabIndex = 5
        '
        '_mailLabel
        '
        Me._mailLabel.Location = New System.Drawing.Point(12, 114)
        Me._mailLabel.Name = "_mailLabel"
        Me._mailLabel.Size = New System.Drawing.Size(110, 15)
        Me._mailLabel.TabIndex = 6
        Me._mailLabel.Tag = ""
        Me._mailLabel.Text = "E-mail"
        '
        '_mailTextBox
        '
        Me._mailTextBox.Location = New System.Drawing.Point(128, 111)
        Me._mailTextBox.MaxLength = 100
        Me._mailTextBox.Name = "_mailTextBox"
        Me._mailTextBox.Size = New System.Drawing.Size(260, 22)
        Me._mailTextBox.TabIndex = 7
        '
        '_previousButton
        '
        Me._previousButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._previousButton.Location = New System.Drawing.Point(60, 148)
        Me._previousButton.Name = "_previousButton"
        Me._previousButton.Size = New System.Drawing.Size(104, 27)
        Me._previousButton.TabIndex = 8
        Me._previousButton.Tag = ""
        Me._previousButton.Text = "< Previous"
        Me._previousButton.UseVisualStyleBackColor = True
        '
        '_registButton
        '
        Me._registButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._registButton.Location = New System.Drawing.Point(170, 148)
        Me._registButton.Name = "_registButton"
        Me._registButton.Size = New System.Drawing.Size(104, 27)
        Me._registButton.TabIndex = 9
        Me._registButton.Tag = ""
        Me._registButton.Text = "Register"
        Me._registButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(280, 148)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(104, 27)
        Me._cancelButton.TabIndex = 10
        Me._cancelButton.Tag = "D0019F0053"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        'UserRegistration
        '
        Me.AcceptButton = Me._registButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(400, 187)
        Me.Controls.Add(Me._firstNameLabel)
        Me.Controls.Add(Me._firstNameTextBox)
        Me.Controls.Add(Me._lastNameLabel)
        Me.Controls.Add(Me._lastNameTextBox)
        Me.Controls.Add(Me._companyLabel)
        Me.Controls.Add(Me._companyTextBox)
        Me.Controls.Add(Me._mailLabel)
        Me.Controls.Add(Me._mailTextBox)
        Me.Controls.Add(Me._previousButton)
        Me.Controls.Add(Me._registButton)
        Me.Controls.Add(Me._cancelButton)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UserRegistration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "User Registration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _firstNameLabel As System.Windows.Forms.Label
    Friend WithEvents _firstNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _lastNameLabel As System.Windows.Forms.Label
    Friend WithEvents _lastNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _companyLabel As System.Windows.Forms.Label
    Friend WithEvents _companyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _mailLabel As System.Windows.Forms.Label
    Friend WithEvents _mailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _previousButton As System.Windows.Forms.Button
    Friend WithEvents _registButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
End Class
