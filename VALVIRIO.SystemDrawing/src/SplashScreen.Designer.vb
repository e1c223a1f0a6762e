<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplashScreen
    Inherits System.Windows.Forms.Form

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SplashScreen))
        Me.splashTimer = New System.Windows.Forms.Timer(Me.components)
        Me._ContainerPanel = New System.Windows.Forms.Panel()
        Me._bodyAreaPanel = New System.Windows.Forms.Panel()
        Me._splashPictureBox = New System.Windows.Forms.PictureBox()
        Me.copyrightLabel = New System.Windows.Forms.Label()
        Me.versionLabel = New System.Windows.Forms.Label()
        Me.productNameLabel = New System.Windows.Forms.Label()
        Me._logoAreaPanel = New System.Windows.Forms.Panel()
        Me._LogoPictureBox = New System.Windows.Forms.PictureBox()
        Me._ContainerPanel.SuspendLayout()
        Me._bodyAreaPanel.SuspendLayout()
        CType(Me._splashPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._logoAreaPanel.SuspendLayout()
        CType(Me._LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'splashTimer
        '
        Me.splashTimer.Interval = 1500
        '
        '_ContainerPanel
        '
        Me._ContainerPanel.Controls.Add(Me._bodyAreaPanel)
        Me._ContainerPanel.Controls.Add(Me._logoAreaPanel)
        Me._ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ContainerPanel.Location = New System.Drawing.Point(4, 0)
        Me._ContainerPanel.Name = "_ContainerPanel"
        Me._ContainerPanel.Size = New System.Drawing.Size(808, 531)
        Me._ContainerPanel.TabIndex = 5
        '
        '_bodyAreaPanel
        '
        Me._bodyAreaPanel.Controls.Add(Me._splashPictureBox)
        Me._bodyAreaPanel.Controls.Add(Me.copyrightLabel)
        Me._bodyAreaPanel.Controls.Add(Me.versionLabel)
        Me._bodyAreaPanel.Controls.Add(Me.productNameLabel)
        Me._bodyAreaPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._bodyAreaPanel.Location = New System.Drawing.Point(0, 53)
        Me._bodyAreaPanel.Name = "_bodyAreaPanel"
        Me._bodyAreaPanel.Size = New System.Drawing.Size(808, 478)
        Me._bodyAreaPanel.TabIndex = 1
        '
        '_splashPictureBox
        '
        Me._splashPictureBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._splashPictureBox.Image = CType(resources.GetObject("_splashPictureBox.Image"), System.Drawing.Image)
        Me._splashPictureBox.Location = New System.Drawing.Point(0, 40)
        Me._splashPictureBox.Name = "_splashPictureBox"
        Me._splashPictureBox.Size = New System.Drawing.Size(808, 368)
        Me._splashPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me._splashPictureBox.TabIndex = 12
        Me._splashPictureBox.TabStop = False
        '
        'copyrightLabel
        '
        Me.copyrightLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.copyrightLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.copyrightLabel.Location = New System.Drawing.Point(0, 408)
        Me.copyrightLabel.Name = "copyrightLabel"
        Me.copyrightLabel.Size = New System.Drawing.Size(808, 35)
        Me.copyrightLabel.TabIndex = 11
        Me.copyrightLabel.Text = "© 2024 Example Industries Ltd." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "All Rights Reserved."
        Me.copyrightLabel.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'versionLabel
        '
        Me.versionLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.versionLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.versionLabel.Location = New System.Drawing.Point(0, 443)
        Me.versionLabel.Name = "versionLabel"
        Me.versionLabel.Size = New System.Drawing.Size(808, 35)
        Me.versionLabel.TabIndex = 10
        Me.versionLabel.Text = "Program Version 0.0.0" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Data Version 0.0.0.0"
        Me.versionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'productNameLabel
        '
        Me.productNameLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.productNameLabel.Font = New System.Drawing.Font("Arial", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.productNameLabel.ForeColor = System.Drawing.Color.Navy
        Me.productNameLabel.Location = New System.Drawing.Point(0, 0)
        Me.productNameLabel.Name = "productNameLabel"
        Me.productNameLabel.Size = New System.Drawing.Size(808, 40)
        Me.productNameLabel.TabIndex = 6
        Me.productNameLabel.Text = "Selection Tool"
        Me.productNameLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_logoAreaPanel
        '
        Me._logoAreaPanel.BackColor = System.Drawing.Color.White
        Me._logoAreaPanel.Controls.Add(Me._LogoPictureBox)
        Me._logoAreaPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._logoAreaPanel.Location = New System.Drawing.Point(0, 0)
        Me._logoAreaPanel.Name = "_logoAreaPanel"
        Me._logoAreaPanel.Size = New System.Drawing.Size(808, 53)
        Me._logoAreaPanel.TabIndex = 0
        '
        '_LogoPictureBox
        '
        Me._LogoPictureBox.Image = Global.Belsara.Properties.Resources.Solvimex_Logo_Red_RGB
        Me._LogoPictureBox.Location = New System.Drawing.Point(0, 0)
        Me._LogoPictureBox.Name = "_LogoPictureBox"
        Me._LogoPictureBox.Size = New System.Drawing.Size(123, 53)
        Me._LogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me._LogoPictureBox.TabIndex = 5
        Me._LogoPictureBox.TabStop = False
        '
        'SplashScreen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(816, 531)
        Me.ControlBox = False
        Me.Controls.Add(Me._ContainerPanel)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "SplashScreen"
        Me.Padding = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me._ContainerPanel.ResumeLayout(False)
        Me._bodyAreaPanel.ResumeLayout(False)
        CType(Me._splashPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me._logoAreaPanel.ResumeLayout(False)
        CType(Me._LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents splashTimer As System.Windows.Forms.Timer
    Friend WithEvents _ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents _bodyAreaPanel As System.Windows.Forms.Panel
    Private WithEvents productNameLabel As System.Windows.Forms.Label
    Friend WithEvents _logoAreaPanel As System.Windows.Forms.Panel
    Friend WithEvents _LogoPictureBox As System.Windows.Forms.PictureBox
    Private WithEvents copyrightLabel As System.Windows.Forms.Label
    Private WithEvents versionLabel As System.Windows.Forms.Label
    Friend WithEvents _splashPictureBox As PictureBox
End Class
