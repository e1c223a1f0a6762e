Imports VALVIRIO.SystemDrawing.Model
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutCarrierDialog
    Inherits DialogBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer = Nothing

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AboutCarrierDialog))
        Me.okButton = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me._ContainerPanel = New System.Windows.Forms.Panel()
        Me._bodyAreaPanel = New System.Windows.Forms.Panel()
        Me.proModeLabel = New System.Windows.Forms.Label()
        Me.titleLabel = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.improvePictureBox = New System.Windows.Forms.PictureBox()
        Me.copyrightLabel = New System.Windows.Forms.Label()
        Me.versionLabel = New System.Windows.Forms.Label()
        Me.licenseLabel = New System.Windows.Forms.Label()
        Me._logoAreaPanel = New System.Windows.Forms.Panel()
        Me.xpowerPictureBox = New System.Windows.Forms.PictureBox()
        Me._LogoPictureBox = New System.Windows.Forms.PictureBox()
        Me._lcCheckLabel = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me._ContainerPanel.SuspendLayout()
        Me._bodyAreaPanel.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.improvePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._logoAreaPanel.SuspendLayout()
        CType(Me.xpowerPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'okButton
        '
        Me.okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.okButton.Location = New System.Drawing.Point(317, 1)
        Me.okButton.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(75, 25)
        Me.okButton.TabIndex = 1
        Me.okButton.Tag = "D0010F0007"
        Me.okButton.Text = "OK"
        Me.okButton.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.okButton)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(16, 359)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(392, 26)
        Me.Panel1.TabIndex = 2
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me._ContainerPanel)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(16, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(392, 359)
        Me.Panel2.TabIndex = 3
        '
        '_ContainerPanel
        '
        Me._ContainerPanel.Controls.Add(Me._bodyAreaPanel)
        Me._ContainerPanel.Controls.Add(Me._logoAreaPanel)
        Me._ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ContainerPanel.Location = New System.Drawing.Point(0, 0)
        Me._ContainerPanel.Name = "_ContainerPanel"
        Me._ContainerPanel.Size = New System.Drawing.Size(392, 359)
        Me._ContainerPanel.TabIndex = 7
        '
        '_bodyAreaPanel
        '
        Me._bodyAreaPanel.Controls.Add(Me.proModeLabel)
        Me._bodyAreaPanel.Controls.Add(Me.titleLabel)
        Me._bodyAreaPanel.Controls.Add(Me.PictureBox1)
        Me._bodyAreaPanel.Controls.Add(Me.Panel4)
        Me._bodyAreaPanel.Controls.Add(Me.Panel3)
        Me._bodyAreaPanel.Controls.Add(Me.copyrightLabel)
        Me._bodyAreaPanel.Controls.Add(Me.versionLabel)
        Me._bodyAreaPanel.Controls.Add(Me.licenseLabel)
        Me._bodyAreaPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._bodyAreaPanel.Location = New System.Drawing.Point(0, 69)
        Me._bodyAreaPanel.Name = "_bodyAreaPanel"
        Me._bodyAreaPanel.Size = New System.Drawing.Size(392, 290)
        Me._bodyAreaPanel.TabIndex = 1
        '
        'proModeLabel
        '
        Me.proModeLabel.Location = New System.Drawing.Point(220, 225)
        Me.proModeLabel.Name = "proModeLabel"
        Me.proModeLabel.Size = New System.Drawing.Size(29, 15)
        Me.proModeLabel.TabIndex = 26
        Me.proModeLabel.Text = "  "
        '
        'titleLabel
        '
        Me.titleLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.titleLabel.Font = New System.Drawing.Font("Arial", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.titleLabel.Location = New System.Drawing.Point(0, 26)
        Me.titleLabel.Name = "titleLabel"
        Me.titleLabel.Size = New System.Drawing.Size(392, 40)
        Me.titleLabel.TabIndex = 24
        Me.titleLabel.Text = "Selection Tool"
        Me.titleLabel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 66)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(392, 18)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 23
        Me.PictureBox1.TabStop = False
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(0, 84)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(392, 24)
        Me.Panel4.TabIndex = 22
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.improvePictureBox)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 108)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(392, 102)
        Me.Panel3.TabIndex = 21
        '
        'improvePictureBox
        '
        Me.improvePictureBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.improvePictureBox.Image = CType(resources.GetObject("improvePictureBox.Image"), System.Drawing.Image)
        Me.improvePictureBox.Location = New System.Drawing.Point(283, 0)
        Me.improvePictureBox.Name = "improvePictureBox"
        Me.improvePictureBox.Size = New System.Drawing.Size(109, 97)
        Me.improvePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.improvePictureBox.TabIndex = 6
        Me.improvePictureBox.TabStop = False
        Me.improvePictureBox.Visible = False
        '
        'copyrightLabel
        '
        Me.copyrightLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.copyrightLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.copyrightLabel.Location = New System.Drawing.Point(0, 210)
        Me.copyrightLabel.Name = "copyrightLabel"
        Me.copyrightLabel.Size = New System.Drawing.Size(392, 30)
        Me.copyrightLabel.TabIndex = 20
        Me.copyrightLabel.Text = "© 2024 Example Industries Ltd." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "All Rights Reserved."
        Me.copyrightLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'versionLabel
        '
        Me.versionLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.versionLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.versionLabel.Location = New System.Drawing.Point(0, 240)
        Me.versionLabel.Name = "versionLabel"
        Me.versionLabel.Size = New System.Drawing.Size(392, 30)
        Me.versionLabel.TabIndex = 19
        Me.versionLabel.Text = "Program Version 0.0.0" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Data Version 0.0.0.0"
        Me.versionLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'licenseLabel
        '
        Me.licenseLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.licenseLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.licenseLabel.Location = New System.Drawing.Point(0, 270)
        Me.licenseLabel.Name = "licenseLabel"
        Me.licenseLabel.Size = New System.Drawing.Size(392, 20)
        Me.licenseLabel.TabIndex = 18
        Me.licenseLabel.Text = "Expiration Data(JST) 2017/12/31"
        Me.licenseLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_logoAreaPanel
        '
        Me._logoAreaPanel.Controls.Add(Me.xpowerPictureBox)
        Me._logoAreaPanel.Controls.Add(Me._LogoPictureBox)
        Me._logoAreaPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._logoAreaPanel.Location = New System.Drawing.Point(0, 0)
        Me._logoAreaPanel.Name = "_logoAreaPanel"
        Me._logoAreaPanel.Size = New System.Drawing.Size(392, 69)
        Me._logoAreaPanel.TabIndex = 0
        '
        'xpowerPictureBox
        '
        Me.xpowerPictureBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.xpowerPictureBox.Image = CType(resources.GetObject("xpowerPictureBox.Image"), System.Drawing.Image)
        Me.xpowerPictureBox.Location = New System.Drawing.Point(283, 1)
        Me.xpowerPictureBox.Name = "xpowerPictureBox"
        Me.xpowerPictureBox.Size = New System.Drawing.Size(109, 69)
        Me.xpowerPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.xpowerPictureBox.TabIndex = 6
        Me.xpowerPictureBox.TabStop = False
        Me.xpowerPictureBox.Visible = False
        '
        '_LogoPictureBox
        '
        Me._LogoPictureBox.Image = Global.VALVIRIO.SystemDrawing.My.Resources.Resources.Solvimex_Logo_Red_RGB
        Me._LogoPictureBox.Location = New System.Drawing.Point(0, 1)
        Me._LogoPictureBox.Name = "_LogoPictureBox"
        Me._LogoPictureBox.Size = New System.Drawing.Size(151, 69)
        Me._LogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me._LogoPictureBox.TabIndex = 5
        Me._LogoPictureBox.TabStop = False
        '
        '_lcCheckLabel
        '
        Me._lcCheckLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._lcCheckLabel.BackColor = System.Drawing.Color.Transparent
        Me._lcCheckLabel.Location = New System.Drawing.Point(2, 388)
        Me._lcCheckLabel.Name = "_lcCheckLabel"
        Me._lcCheckLabel.Size = New System.Drawing.Size(39, 13)
        Me._lcCheckLabel.TabIndex = 27
        '
        'AboutCarrierDialog
        '
        Me.AcceptButton = Me.okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CancelButton = Me.okButton
        Me.ClientSize = New System.Drawing.Size(424, 401)
        Me.Controls.Add(Me._lcCheckLabel)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutCarrierDialog"
        Me.Padding = New System.Windows.Forms.Padding(16, 0, 16, 16)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = ""
        Me.Text = "バージョン情報"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me._ContainerPanel.ResumeLayout(False)
        Me._bodyAreaPanel.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        CType(Me.improvePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me._logoAreaPanel.ResumeLayout(False)
        CType(Me.xpowerPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private okButton As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents _ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents _bodyAreaPanel As System.Windows.Forms.Panel
    Friend WithEvents _logoAreaPanel As System.Windows.Forms.Panel
    Friend WithEvents xpowerPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents _LogoPictureBox As System.Windows.Forms.PictureBox
    Private WithEvents titleLabel As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents improvePictureBox As System.Windows.Forms.PictureBox
    Private WithEvents copyrightLabel As System.Windows.Forms.Label
    Private WithEvents versionLabel As System.Windows.Forms.Label
    Private WithEvents licenseLabel As System.Windows.Forms.Label
    Friend WithEvents proModeLabel As System.Windows.Forms.Label
    Friend WithEvents _lcCheckLabel As System.Windows.Forms.Label
End Class
