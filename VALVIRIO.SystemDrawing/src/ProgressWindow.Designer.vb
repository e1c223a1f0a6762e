<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressWindow
    Inherits System.Windows.Forms.Form

    'Form は閉じます。コンポーネントの一覧をクリーンアップするために、
    'Dispose をオーバーライドします。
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
        Me._progressBar = New System.Windows.Forms.ProgressBar()
        Me._progressLabel = New System.Windows.Forms.Label()
        Me._backgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._containerPanel = New System.Windows.Forms.Panel()
        Me._functionPanel = New System.Windows.Forms.Panel()
        Me._progressPanel = New System.Windows.Forms.Panel()
        Me._informationPanel = New System.Windows.Forms.Panel()
        Me._containerPanel.SuspendLayout()
        Me._functionPanel.SuspendLayout()
        Me._progressPanel.SuspendLayout()
        Me._informationPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_progressBar
        '
        Me._progressBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me._progressBar.Location = New System.Drawing.Point(0, 0)
        Me._progressBar.Margin = New System.Windows.Forms.Padding(12, 12, 12, 12)
        Me._progressBar.MarqueeAnimationSpeed = 30
        Me._progressBar.Name = "_progressBar"
        Me._progressBar.Size = New System.Drawing.Size(540, 24)
        Me._progressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me._progressBar.TabIndex = 1
        '
        '_progressLabel
        '
        Me._progressLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._progressLabel.Location = New System.Drawing.Point(12, 12)
        Me._progressLabel.Margin = New System.Windows.Forms.Padding(12, 12, 12, 12)
        Me._progressLabel.Name = "_progressLabel"
        Me._progressLabel.Size = New System.Drawing.Size(567, 58)
        Me._progressLabel.TabIndex = 0
        Me._progressLabel.Text = "*" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "*"
        Me._progressLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_backgroundWorker
        '
        Me._backgroundWorker.WorkerReportsProgress = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.Location = New System.Drawing.Point(222, 9)
        Me._cancelButton.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(147, 45)
        Me._cancelButton.TabIndex = 2
        Me._cancelButton.Text = "キャンセル"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_containerPanel
        '
        Me._containerPanel.Controls.Add(Me._progressBar)
        Me._containerPanel.Location = New System.Drawing.Point(26, 4)
        Me._containerPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._containerPanel.Name = "_containerPanel"
        Me._containerPanel.Size = New System.Drawing.Size(540, 24)
        Me._containerPanel.TabIndex = 3
        '
        '_functionPanel
        '
        Me._functionPanel.Controls.Add(Me._cancelButton)
        Me._functionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._functionPanel.Location = New System.Drawing.Point(0, 115)
        Me._functionPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._functionPanel.Name = "_functionPanel"
        Me._functionPanel.Size = New System.Drawing.Size(591, 68)
        Me._functionPanel.TabIndex = 5
        '
        '_progressPanel
        '
        Me._progressPanel.Controls.Add(Me._containerPanel)
        Me._progressPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._progressPanel.Location = New System.Drawing.Point(0, 82)
        Me._progressPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._progressPanel.Name = "_progressPanel"
        Me._progressPanel.Size = New System.Drawing.Size(591, 33)
        Me._progressPanel.TabIndex = 6
        '
        '_informationPanel
        '
        Me._informationPanel.Controls.Add(Me._progressLabel)
        Me._informationPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._informationPanel.Location = New System.Drawing.Point(0, 0)
        Me._informationPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._informationPanel.Name = "_informationPanel"
        Me._informationPanel.Padding = New System.Windows.Forms.Padding(12, 12, 12, 12)
        Me._informationPanel.Size = New System.Drawing.Size(591, 82)
        Me._informationPanel.TabIndex = 7
        '
        'ProgressWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(144.0!, 144.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(591, 183)
        Me.ControlBox = False
        Me.Controls.Add(Me._informationPanel)
        Me.Controls.Add(Me._progressPanel)
        Me.Controls.Add(Me._functionPanel)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProgressWindow"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "*"
        Me._containerPanel.ResumeLayout(False)
        Me._functionPanel.ResumeLayout(False)
        Me._progressPanel.ResumeLayout(False)
        Me._informationPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _progressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents _progressLabel As System.Windows.Forms.Label
    Private WithEvents _backgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _containerPanel As System.Windows.Forms.Panel
    Friend WithEvents _functionPanel As System.Windows.Forms.Panel
    Friend WithEvents _progressPanel As System.Windows.Forms.Panel
    Friend WithEvents _informationPanel As System.Windows.Forms.Panel

End Class
