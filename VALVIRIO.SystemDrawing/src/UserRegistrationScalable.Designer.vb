<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserRegistrationScalable
	Inherits VALVIRIO.SystemDrawing.Model.DialogBaseBase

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
		Me.cancel_Button = New System.Windows.Forms.Button
		Me.ok_Button = New System.Windows.Forms.Button
		Me._webBrowser = New System.Windows.Forms.WebBrowser
		Me.SuspendLayout()
		'
		'cancel_Button
		'
		Me.cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cancel_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.cancel_Button.Location = New System.Drawing.Point(200, 334)
		Me.cancel_Button.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.cancel_Button.Name = "cancel_Button"
		Me.cancel_Button.Size = New System.Drawing.Size(114, 38)
		Me.cancel_Button.TabIndex = 12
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
		Me.ok_Button.Location = New System.Drawing.Point(68, 334)
		Me.ok_Button.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.ok_Button.Name = "ok_Button"
		Me.ok_Button.Size = New System.Drawing.Size(114, 38)
		Me.ok_Button.TabIndex = 11
		Me.ok_Button.Tag = ""
		Me.ok_Button.Text = "Yes"
		Me.ok_Button.UseVisualStyleBackColor = False
		'
		'_webBrowser
		'
		Me._webBrowser.AllowWebBrowserDrop = False
		Me._webBrowser.Dock = System.Windows.Forms.DockStyle.Fill
		Me._webBrowser.Location = New System.Drawing.Point(0, 0)
		Me._webBrowser.MinimumSize = New System.Drawing.Size(20, 20)
		Me._webBrowser.Name = "_webBrowser"
		Me._webBrowser.ScrollBarsEnabled = False
		Me._webBrowser.Size = New System.Drawing.Size(702, 397)
		Me._webBrowser.TabIndex = 10
		'
		'UserRegistrationScalable
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.BackColor = System.Drawing.Color.White
		Me.ClientSize = New System.Drawing.Size(702, 397)
		Me.Controls.Add(Me.cancel_Button)
		Me.Controls.Add(Me.ok_Button)
		Me.Controls.Add(Me._webBrowser)
		Me.Font = New System.Drawing.Font("Arial", 9.0!)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "UserRegistrationScalable"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "User Registration"
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents cancel_Button As System.Windows.Forms.Button
	Friend WithEvents ok_Button As System.Windows.Forms.Button
	Friend WithEvents _webBrowser As System.Windows.Forms.WebBrowser
End Class
