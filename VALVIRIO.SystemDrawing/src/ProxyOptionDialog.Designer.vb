<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProxyOptionDialog
    Inherits VALVIRIO.SystemDrawing.Model.DialogBaseBase

    'Form overrides dispose to clean up the component list.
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
        Me._guideLabel = New System.Windows.Forms.Label
        Me._test = New System.Windows.Forms.Button
        Me._proxyPanel = New System.Windows.Forms.Panel
        Me._setupMyself = New System.Windows.Forms.RadioButton
        Me._setupFromIE = New System.Windows.Forms.RadioButton
        Me._proxySetupPanel = New System.Windows.Forms.Panel
        Me._proxyPort = New System.Windows.Forms.TextBox
        Me._proxyAddress = New System.Windows.Forms.TextBox
        Me._proxyUserPass = New System.Windows.Forms.TextBox
        Me._proxyUserID = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me._proxyAddressLabel = New System.Windows.Forms.Label
        Me._needCertificateCheckBox = New System.Windows.Forms.CheckBox
        Me._proxyUserIDLabel = New System.Windows.Forms.Label
        Me._proxyAddressGuide = New System.Windows.Forms.Label
        Me._proxyUserPassLabel = New System.Windows.Forms.Label
        Me._standard = New System.Windows.Forms.RadioButton
        Me._hasProxy = New System.Windows.Forms.RadioButton
        Me._cancel = New System.Windows.Forms.Button
        Me._ok = New System.Windows.Forms.Button
        Me._proxyPanel.SuspendLayout()
        Me._proxySetupPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_guideLabel
        '
        Me._guideLabel.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._guideLabel.ForeColor = System.Drawing.Color.Red
        Me._guideLabel.Location = New System.Drawing.Point(18, 11)
        Me._guideLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me._guideLabel.Name = "_guideLabel"
        Me._guideLabel.Size = New System.Drawing.Size(444, 34)
        Me._guideLabel.TabIndex = 21
        Me._guideLabel.Tag = "D0064F0003"
        Me._guideLabel.Text = "Please set cash off for <URL> on Proxy Server Setting."
        '
        '_test
        '
        Me._test.Location = New System.Drawing.Point(387, 7)
        Me._test.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me._test.Name = "_test"
        Me._test.Size = New System.Drawing.Size(116, 63)
        Me._test.TabIndex = 20
        Me._test.Tag = "D0064F0002"
        Me._test.Text = "Test Connection."
        Me._test.UseVisualStyleBackColor = True
        Me._test.Visible = False
        '
        '_proxyPanel
        '
        Me._proxyPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._proxyPanel.Controls.Add(Me._setupMyself)
        Me._proxyPanel.Controls.Add(Me._setupFromIE)
        Me._proxyPanel.Controls.Add(Me._guideLabel)
        Me._proxyPanel.Controls.Add(Me._proxySetupPanel)
        Me._proxyPanel.Enabled = False
        Me._proxyPanel.Location = New System.Drawing.Point(16, 93)
        Me._proxyPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me._proxyPanel.Name = "_proxyPanel"
        Me._proxyPanel.Size = New System.Drawing.Size(488, 290)
        Me._proxyPanel.TabIndex = 19
        '
        '_setupMyself
        '
        Me._setupMyself.AutoSize = True
        Me._setupMyself.Location = New System.Drawing.Point(20, 81)
        Me._setupMyself.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me._setupMyself.Name = "_setupMyself"
        Me._setupMyself.Size = New System.Drawing.Size(67, 19)
        Me._setupMyself.TabIndex = 14
        Me._setupMyself.Tag = "D0064F0005"
        Me._setupMyself.Text = "manual"
        Me._setupMyself.UseVisualStyleBackColor = True
        '
        '_setupFromIE
        '
        Me._setupFromIE.AutoSize = True
        Me._setupFromIE.Location = New System.Drawing.Point(20, 48)
        Me._setupFromIE.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me._setupFromIE.Name = "_setupFromIE"
        Me._setupFromIE.Size = New System.Drawing.Size(161, 19)
        Me._setupFromIE.TabIndex = 13
        Me._setupFromIE.Tag = "D0064F0004"
        Me._setupFromIE.Text = "use IE Proxy option value"
        Me._setupFromIE.UseVisualStyleBackColor = True
        '
        '_proxySetupPanel
        '
        Me._proxySetupPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._proxySetupPanel.Controls.Add(Me._proxyPort)
        Me._proxySetupPanel.Controls.Add(Me._proxyAddress)
        Me._proxySetupPanel.Controls.Add(Me._proxyUserPass)
        Me._proxySetupPanel.Controls.Add(Me._proxyUserID)
        Me._proxySetupPanel.Controls.Add(Me.Label1)
        Me._proxySetupPanel.Controls.Add(Me._proxyAddressLabel)
        Me._proxySetupPanel.Controls.Add(Me._needCertificateCheckBox)
        Me._proxySetupPanel.Controls.Add(Me._proxyUserIDLabel)
        Me._proxySetupPanel.Controls.Add(Me._proxyAddressGuide)
        Me._proxySetupPanel.Controls.Add(Me._proxyUserPassLabel)
        Me._proxySetupPanel.Enabled = False
        Me._proxySetupPanel.Location = New System.Drawing.Point(38, 102)
        Me._proxySetupPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me._proxySetupPanel.Name = "_proxySetupPanel"
        Me._proxySetupPanel.Size = New System.Drawing.Size(424, 174)
        Me._proxySetupPanel.TabIndex = 12
        '
        '_proxyPort
        '
        Me._proxyPort.Location = New System.Drawing.Point(106, 36)
        Me._proxyPort.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me._proxyPort.Name = "_proxyPort"
        Me._proxyPort.Size = New System.Drawing.Size(61, 21)
        Me._proxyPort.TabIndex = 4
        Me._proxyPort.Text = "8080"
        '
        '_proxyAddress
        '
        Me._proxyAddress.Location = New System.Drawing.Point(106, 11)
        Me._proxyAddress.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me._proxyAddress.Name = "_proxyAddress"
        Me._proxyAddress.Size = New System.Drawing.Size(206, 21)
        Me._proxyAddress.TabIndex = 2
        Me._proxyAddress.Text = "localhost"
        '
        '_proxyUserPass
        '
        Me._proxyUserPass.Enabled = False
        Me._proxyUserPass.Location = New System.Drawing.Point(105, 144)
        Me._proxyUserPass.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me._proxyUserPass.Name = "_proxyUserPass"
        Me._proxyUserPass.Size = New System.Drawing.Size(207, 21)
        Me._proxyUserPass.TabIndex = 9
        '
        '_proxyUserID
        '
        Me._proxyUserID.Enabled = False
        Me._proxyUserID.Location = New System.Drawing.Point(105, 120)
        Me._proxyUserID.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me._proxyUserID.Name = "_proxyUserID"
        Me._proxyUserID.Size = New System.Drawing.Size(207, 21)
        Me._proxyUserID.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 39)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 15)
        Me.Label1.TabIndex = 11
        Me.Label1.Tag = "D0064F0023"
        Me.Label1.Text = "Port:"
        '
        '_proxyAddressLabel
        '
        Me._proxyAddressLabel.AutoSize = True
        Me._proxyAddressLabel.Location = New System.Drawing.Point(12, 14)
        Me._proxyAddressLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me._proxyAddressLabel.Name = "_proxyAddressLabel"
        Me._proxyAddressLabel.Size = New System.Drawing.Size(56, 15)
        Me._proxyAddressLabel.TabIndex = 1
        Me._proxyAddressLabel.Tag = "D0064F0006"
        Me._proxyAddressLabel.Text = "Address:"
        '
        '_needCertificateCheckBox
        '
        Me._needCertificateCheckBox.AutoSize = True
        Me._needCertificateCheckBox.Enabled = False
        Me._needCertificateCheckBox.Location = New System.Drawing.Point(11, 92)
        Me._needCertificateCheckBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me._needCertificateCheckBox.Name = "_needCertificateCheckBox"
        Me._needCertificateCheckBox.Size = New System.Drawing.Size(105, 19)
        Me._needCertificateCheckBox.TabIndex = 5
        Me._needCertificateCheckBox.Tag = "D0064F0008"
        Me._needCertificateCheckBox.Text = "User Authorize"
        Me._needCertificateCheckBox.UseVisualStyleBackColor = True
        '
        '_proxyUserIDLabel
        '
        Me._proxyUserIDLabel.AutoSize = True
        Me._proxyUserIDLabel.Location = New System.Drawing.Point(41, 120)
        Me._proxyUserIDLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me._proxyUserIDLabel.Name = "_proxyUserIDLabel"
        Me._proxyUserIDLabel.Size = New System.Drawing.Size(49, 15)
        Me._proxyUserIDLabel.TabIndex = 6
        Me._proxyUserIDLabel.Tag = "D0064F0009"
        Me._proxyUserIDLabel.Text = "UserID:"
        '
        '_proxyAddressGuide
        '
        Me._proxyAddressGuide.AutoSize = True
        Me._proxyAddressGuide.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._proxyAddressGuide.ForeColor = System.Drawing.Color.Blue
        Me._proxyAddressGuide.Location = New System.Drawing.Point(12, 66)
        Me._proxyAddressGuide.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me._proxyAddressGuide.Name = "_proxyAddressGuide"
        Me._proxyAddressGuide.Size = New System.Drawing.Size(201, 12)
        Me._proxyAddressGuide.TabIndex = 10
        Me._proxyAddressGuide.Tag = "D0064F0007"
        Me._proxyAddressGuide.Text = "Proxy Server IP Address(XX.XX.XX.XX)"
        '
        '_proxyUserPassLabel
        '
        Me._proxyUserPassLabel.AutoSize = True
        Me._proxyUserPassLabel.Location = New System.Drawing.Point(41, 144)
        Me._proxyUserPassLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me._proxyUserPassLabel.Name = "_proxyUserPassLabel"
        Me._proxyUserPassLabel.Size = New System.Drawing.Size(66, 15)
        Me._proxyUserPassLabel.TabIndex = 8
        Me._proxyUserPassLabel.Tag = "D0064F0010"
        Me._proxyUserPassLabel.Text = "Password:"
        '
        '_standard
        '
        Me._standard.AutoSize = True
        Me._standard.Checked = True
        Me._standard.Location = New System.Drawing.Point(16, 14)
        Me._standard.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me._standard.Name = "_standard"
        Me._standard.Size = New System.Drawing.Size(111, 19)
        Me._standard.TabIndex = 22
        Me._standard.TabStop = True
        Me._standard.Tag = "D0064F0000"
        Me._standard.Text = "Don't use Proxy."
        Me._standard.UseVisualStyleBackColor = True
        '
        '_hasProxy
        '
        Me._hasProxy.AutoSize = True
        Me._hasProxy.Location = New System.Drawing.Point(16, 44)
        Me._hasProxy.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me._hasProxy.Name = "_hasProxy"
        Me._hasProxy.Size = New System.Drawing.Size(82, 19)
        Me._hasProxy.TabIndex = 23
        Me._hasProxy.TabStop = True
        Me._hasProxy.Tag = "D0064F0001"
        Me._hasProxy.Text = "Use Proxy."
        Me._hasProxy.UseVisualStyleBackColor = True
        '
        '_cancel
        '
        Me._cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancel.Location = New System.Drawing.Point(403, 392)
        Me._cancel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me._cancel.Name = "_cancel"
        Me._cancel.Size = New System.Drawing.Size(100, 30)
        Me._cancel.TabIndex = 24
        Me._cancel.Tag = "D0004F0003"
        Me._cancel.Text = "Cancel"
        Me._cancel.UseVisualStyleBackColor = True
        '
        '_ok
        '
        Me._ok.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._ok.Location = New System.Drawing.Point(298, 392)
        Me._ok.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me._ok.Name = "_ok"
        Me._ok.Size = New System.Drawing.Size(100, 30)
        Me._ok.TabIndex = 25
        Me._ok.Tag = "D0004F0002"
        Me._ok.Text = "OK"
        Me._ok.UseVisualStyleBackColor = True
        '
        'ProxyOptionDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(521, 433)
        Me.Controls.Add(Me._ok)
        Me.Controls.Add(Me._cancel)
        Me.Controls.Add(Me._hasProxy)
        Me.Controls.Add(Me._standard)
        Me.Controls.Add(Me._test)
        Me.Controls.Add(Me._proxyPanel)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProxyOptionDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Proxy Server Setting"
        Me._proxyPanel.ResumeLayout(False)
        Me._proxyPanel.PerformLayout()
        Me._proxySetupPanel.ResumeLayout(False)
        Me._proxySetupPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _guideLabel As System.Windows.Forms.Label
    Friend WithEvents _test As System.Windows.Forms.Button
    Friend WithEvents _proxyPanel As System.Windows.Forms.Panel
    Friend WithEvents _setupMyself As System.Windows.Forms.RadioButton
    Friend WithEvents _setupFromIE As System.Windows.Forms.RadioButton
    Friend WithEvents _proxySetupPanel As System.Windows.Forms.Panel
    Friend WithEvents _proxyAddressLabel As System.Windows.Forms.Label
    Friend WithEvents _proxyAddress As System.Windows.Forms.TextBox
    Friend WithEvents _needCertificateCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _proxyUserIDLabel As System.Windows.Forms.Label
    Friend WithEvents _proxyAddressGuide As System.Windows.Forms.Label
    Friend WithEvents _proxyUserID As System.Windows.Forms.TextBox
    Friend WithEvents _proxyUserPass As System.Windows.Forms.TextBox
    Friend WithEvents _proxyUserPassLabel As System.Windows.Forms.Label
    Friend WithEvents _standard As System.Windows.Forms.RadioButton
    Friend WithEvents _hasProxy As System.Windows.Forms.RadioButton
    Friend WithEvents _cancel As System.Windows.Forms.Button
    Friend WithEvents _ok As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents _proxyPort As System.Windows.Forms.TextBox

End Class
