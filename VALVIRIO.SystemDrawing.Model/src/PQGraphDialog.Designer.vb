<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PQGraphDialog
    Inherits System.Windows.Forms.Form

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
        Dim ChartArea7 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend7 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series13 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me._bottomPanel = New System.Windows.Forms.Panel()
        Me._closeButton = New System.Windows.Forms.Button()
        Me._mainChart = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me._bottomPanel.SuspendLayout()
        ' Mono difference: Mono's Chart throws on these calls (GlobalModule.ChartCannotDraw).
        If Not ChartCannotDraw Then CType(Me._mainChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._closeButton)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(0, 595)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(464, 26)
        Me._bottomPanel.TabIndex = 0
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.Location = New System.Drawing.Point(372, 2)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(90, 23)
        Me._closeButton.TabIndex = 0
        Me._closeButton.Tag = "D0001F0020"
        Me._closeButton.Text = "Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        '_mainChart
        '
        ChartArea7.Name = "ChartArea1"
        If Not ChartCannotDraw Then Me._mainChart.ChartAreas.Add(ChartArea7)
        Me._mainChart.Dock = System.Windows.Forms.DockStyle.Fill
        Legend7.Name = "Legend1"
        If Not ChartCannotDraw Then Me._mainChart.Legends.Add(Legend7)
        Me._mainChart.Location = New System.Drawing.Point(0, 0)
        Me._mainChart.Name = "_mainChart"
        Series13.ChartArea = "ChartArea1"
        Series13.Legend = "Legend1"
        Series13.Name = "Series1"
        If Not ChartCannotDraw Then Me._mainChart.Series.Add(Series13)
        Me._mainChart.Size = New System.Drawing.Size(464, 595)
        Me._mainChart.TabIndex = 1
        Me._mainChart.Text = "Chart1"
        '
        'PQGraphDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(464, 621)
        Me.ControlBox = False
        Me.Controls.Add(Me._mainChart)
        Me.Controls.Add(Me._bottomPanel)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "PQGraphDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "PQGraph"
        Me._bottomPanel.ResumeLayout(False)
        If Not ChartCannotDraw Then CType(Me._mainChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents _mainChart As System.Windows.Forms.DataVisualization.Charting.Chart
End Class
