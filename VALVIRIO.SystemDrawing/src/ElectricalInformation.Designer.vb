<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ElectricalInformation
    Inherits VALVIRIO.SystemDrawing.DialogBase

    'Form 重寫 Dispose，以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._okButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._coolingPowerLabel = New System.Windows.Forms.Label()
        Me._heatingPowerLabel = New System.Windows.Forms.Label()
        Me._powerInputLabel = New System.Windows.Forms.Label()
        Me._coolingPowerInputTextBox = New System.Windows.Forms.TextBox()
        Me._heatingPowerInputTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me._protectionDeviceOutdoorTextBox = New System.Windows.Forms.TextBox()
        Me._protectionDeviceIndoorTextBox = New System.Windows.Forms.TextBox()
        Me._wireCableOutdoorTextBox = New System.Windows.Forms.TextBox()
        Me._wireCableIndoorTextBox = New System.Windows.Forms.TextBox()
        Me._systemNameLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Location = New System.Drawing.Point(347, 157)
        Me._okButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 0)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 7
        Me._okButton.Tag = "D0047F0005"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Location = New System.Drawing.Point(428, 157)
        Me._cancelButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 0)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 8
        Me._cancelButton.Tag = "D0047F0006"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_coolingPowerLabel
        '
        Me._coolingPowerLabel.AutoSize = True
        Me._coolingPowerLabel.Location = New System.Drawing.Point(209, 108)
        Me._coolingPowerLabel.Name = "_coolingPowerLabel"
        Me._coolingPowerLabel.Size = New System.Drawing.Size(88, 15)
        Me._coolingPowerLabel.TabIndex = 9
        Me._coolingPowerLabel.Tag = "D0047F0008"
        Me._coolingPowerLabel.Text = "Cooling Power"
        Me._coolingPowerLabel.Visible = False
        '
        '_heatingPowerLabel
        '
        Me._heatingPowerLabel.AutoSize = True
        Me._heatingPowerLabel.Location = New System.Drawing.Point(357, 107)
        Me._heatingPowerLabel.Name = "_heatingPowerLabel"
        Me._heatingPowerLabel.Size = New System.Drawing.Size(88, 15)
        Me._heatingPowerLabel.TabIndex = 11
        Me._heatingPowerLabel.Tag = "D0047F0009"
        Me._heatingPowerLabel.Text = "Heating Power"
        Me._heatingPowerLabel.Visible = False
        '
        '_powerInputLabel
        '
        Me._powerInputLabel.AutoSize = True
        Me._powerInputLabel.Location = New System.Drawing.Point(12, 130)
        Me._powerInputLabel.Name = "_powerInputLabel"
        Me._powerInputLabel.Size = New System.Drawing.Size(100, 15)
        Me._powerInputLabel.TabIndex = 7
        Me._powerInputLabel.Tag = "D0047F0007"
        Me._powerInputLabel.Text = "Power Input (kW)"
        Me._powerInputLabel.Visible = False
        '
        '_coolingPowerInputTextBox
        '
        Me._coolingPowerInputTextBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._coolingPowerInputTextBox.Location = New System.Drawing.Point(212, 127)
        Me._coolingPowerInputTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._coolingPowerInputTextBox.Name = "_coolingPowerInputTextBox"
        Me._coolingPowerInputTextBox.Size = New System.Drawing.Size(142, 21)
        Me._coolingPowerInputTextBox.TabIndex = 5
        Me._coolingPowerInputTextBox.Visible = False
        '
        '_heatingPowerInputTextBox
        '
        Me._heatingPowerInputTextBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._heatingPowerInputTextBox.Location = New System.Drawing.Point(360, 127)
        Me._heatingPowerInputTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._heatingPowerInputTextBox.Name = "_heatingPowerInputTextBox"
        Me._heatingPowerInputTextBox.Size = New System.Drawing.Size(142, 21)
        Me._heatingPowerInputTextBox.TabIndex = 6
        Me._heatingPowerInputTextBox.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(209, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 15)
        Me.Label1.TabIndex = 2
        Me.Label1.Tag = "D0047F0001"
        Me.Label1.Text = "Outdoor Units"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(357, 31)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 15)
        Me.Label2.TabIndex = 5
        Me.Label2.Tag = "D0047F0002"
        Me.Label2.Text = "Indoor Units"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 54)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(153, 15)
        Me.Label3.TabIndex = 0
        Me.Label3.Tag = "D0047F0003"
        Me.Label3.Text = "Protection Devices Size (A)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 83)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(178, 15)
        Me.Label4.TabIndex = 1
        Me.Label4.Tag = "D0047F0004"
        Me.Label4.Text = "Wire cable size(mm) or AWG(#)"
        '
        '_protectionDeviceOutdoorTextBox
        '
        Me._protectionDeviceOutdoorTextBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._protectionDeviceOutdoorTextBox.Location = New System.Drawing.Point(212, 51)
        Me._protectionDeviceOutdoorTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._protectionDeviceOutdoorTextBox.Name = "_protectionDeviceOutdoorTextBox"
        Me._protectionDeviceOutdoorTextBox.Size = New System.Drawing.Size(142, 21)
        Me._protectionDeviceOutdoorTextBox.TabIndex = 1
        '
        '_protectionDeviceIndoorTextBox
        '
        Me._protectionDeviceIndoorTextBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._protectionDeviceIndoorTextBox.Location = New System.Drawing.Point(360, 51)
        Me._protectionDeviceIndoorTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._protectionDeviceIndoorTextBox.Name = "_protectionDeviceIndoorTextBox"
        Me._protectionDeviceIndoorTextBox.Size = New System.Drawing.Size(142, 21)
        Me._protectionDeviceIndoorTextBox.TabIndex = 2
        '
        '_wireCableOutdoorTextBox
        '
        Me._wireCableOutdoorTextBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._wireCableOutdoorTextBox.Location = New System.Drawing.Point(212, 80)
        Me._wireCableOutdoorTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._wireCableOutdoorTextBox.Name = "_wireCableOutdoorTextBox"
        Me._wireCableOutdoorTextBox.Size = New System.Drawing.Size(142, 21)
        Me._wireCableOutdoorTextBox.TabIndex = 3
        '
        '_wireCableIndoorTextBox
        '
        Me._wireCableIndoorTextBox.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._wireCableIndoorTextBox.Location = New System.Drawing.Point(360, 80)
        Me._wireCableIndoorTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._wireCableIndoorTextBox.Name = "_wireCableIndoorTextBox"
        Me._wireCableIndoorTextBox.Size = New System.Drawing.Size(142, 21)
        Me._wireCableIndoorTextBox.TabIndex = 4
        '
        '_systemNameLabel
        '
        Me._systemNameLabel.AutoSize = True
        Me._systemNameLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._systemNameLabel.Location = New System.Drawing.Point(8, 8)
        Me._systemNameLabel.MinimumSize = New System.Drawing.Size(200, 2)
        Me._systemNameLabel.Name = "_systemNameLabel"
        Me._systemNameLabel.Padding = New System.Windows.Forms.Padding(2)
        Me._systemNameLabel.Size = New System.Drawing.Size(200, 21)
        Me._systemNameLabel.TabIndex = 12
        Me._systemNameLabel.Tag = ""
        Me._systemNameLabel.Text = "System Name"
        '
        'ElectricalInformation
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(515, 191)
        Me.Controls.Add(Me._heatingPowerLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me._coolingPowerLabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me._heatingPowerInputTextBox)
        Me.Controls.Add(Me._wireCableIndoorTextBox)
        Me.Controls.Add(Me._protectionDeviceIndoorTextBox)
        Me.Controls.Add(Me._coolingPowerInputTextBox)
        Me.Controls.Add(Me._wireCableOutdoorTextBox)
        Me.Controls.Add(Me._protectionDeviceOutdoorTextBox)
        Me.Controls.Add(Me._systemNameLabel)
        Me.Controls.Add(Me._powerInputLabel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._cancelButton)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ElectricalInformation"
        Me.Text = "Electrical Information"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents _protectionDeviceOutdoorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _protectionDeviceIndoorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _wireCableOutdoorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _wireCableIndoorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _coolingPowerLabel As System.Windows.Forms.Label
    Friend WithEvents _heatingPowerLabel As System.Windows.Forms.Label
    Friend WithEvents _powerInputLabel As System.Windows.Forms.Label
    Friend WithEvents _coolingPowerInputTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _heatingPowerInputTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _systemNameLabel As System.Windows.Forms.Label
End Class
