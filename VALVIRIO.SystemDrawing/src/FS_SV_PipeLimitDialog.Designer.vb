<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FS_SV_PipeLimitDialog
    Inherits VALVIRIO.SystemDrawing.DialogBase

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
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea
        Me._bottomPanel = New System.Windows.Forms.Panel
        Me._quitButton = New System.Windows.Forms.Button
        Me._mainTabControl = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me._chart = New System.Windows.Forms.DataVisualization.Charting.Chart
        Me._bottomPanel.SuspendLayout()
        Me._mainTabControl.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        ' Mono difference: Mono's Chart throws on these calls (Model.GlobalModule.ChartCannotDraw).
        If Not Model.GlobalModule.ChartCannotDraw Then CType(Me._chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._quitButton)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(0, 366)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(684, 25)
        Me._bottomPanel.TabIndex = 0
        '
        '_quitButton
        '
        Me._quitButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._quitButton.Location = New System.Drawing.Point(591, 1)
        Me._quitButton.Name = "_quitButton"
        Me._quitButton.Size = New System.Drawing.Size(90, 23)
        Me._quitButton.TabIndex = 0
        Me._quitButton.Tag = "D0001F0020"
        Me._quitButton.Text = "Button1"
        Me._quitButton.UseVisualStyleBackColor = True
        '
        '_mainTabControl
        '
        Me._mainTabControl.Controls.Add(Me.TabPage1)
        Me._mainTabControl.Location = New System.Drawing.Point(0, 0)
        Me._mainTabControl.Name = "_mainTabControl"
        Me._mainTabControl.SelectedIndex = 0
        Me._mainTabControl.Size = New System.Drawing.Size(684, 366)
        Me._mainTabControl.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me._chart)
        Me.TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(676, 338)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        '_chart
        '
        ChartArea1.Name = "ChtArea"
        If Not Model.GlobalModule.ChartCannotDraw Then Me._chart.ChartAreas.Add(ChartArea1)
        Me._chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me._chart.Location = New System.Drawing.Point(3, 3)
        Me._chart.Name = "_chart"
        Me._chart.Size = New System.Drawing.Size(670, 332)
        Me._chart.TabIndex = 2
        '
        'FS_SV_PipeLimitDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(684, 391)
        Me.Controls.Add(Me._mainTabControl)
        Me.Controls.Add(Me._bottomPanel)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FS_SV_PipeLimitDialog"
        Me.Text = "FS_SV_PipeLimitDialog"
        Me._bottomPanel.ResumeLayout(False)
        Me._mainTabControl.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        If Not Model.GlobalModule.ChartCannotDraw Then CType(Me._chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _quitButton As System.Windows.Forms.Button
    Friend WithEvents _mainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents _chart As System.Windows.Forms.DataVisualization.Charting.Chart
End Class
