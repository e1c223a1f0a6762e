Imports System.Windows.Forms.DataVisualization.Charting

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class R32_GpaphDialog
    Inherits DialogBaseBase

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
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me._bottomPanel = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._roomCombo = New System.Windows.Forms.ComboBox()
        Me._closeButton = New System.Windows.Forms.Button()
        Me._graphPanel = New System.Windows.Forms.Panel()
        Me._dummyChart = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me._bottomPanel.SuspendLayout()
        Me._graphPanel.SuspendLayout()
        ' Mono difference: Mono's Chart throws on these calls (GlobalModule.ChartCannotDraw).
        If Not ChartCannotDraw Then CType(Me._dummyChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me.Label1)
        Me._bottomPanel.Controls.Add(Me._roomCombo)
        Me._bottomPanel.Controls.Add(Me._closeButton)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(0, 330)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(490, 31)
        Me._bottomPanel.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 15)
        Me.Label1.TabIndex = 2
        Me.Label1.Tag = "D0081F0011"
        Me.Label1.Text = "Room : "
        '
        '_roomCombo
        '
        Me._roomCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._roomCombo.FormattingEnabled = True
        Me._roomCombo.Location = New System.Drawing.Point(55, 4)
        Me._roomCombo.Name = "_roomCombo"
        Me._roomCombo.Size = New System.Drawing.Size(150, 23)
        Me._roomCombo.TabIndex = 1
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.Location = New System.Drawing.Point(410, 4)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(75, 23)
        Me._closeButton.TabIndex = 0
        Me._closeButton.Tag = "D0001F0020"
        Me._closeButton.Text = "Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        '_graphPanel
        '
        Me._graphPanel.Controls.Add(Me._dummyChart)
        Me._graphPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._graphPanel.Location = New System.Drawing.Point(0, 0)
        Me._graphPanel.Name = "_graphPanel"
        Me._graphPanel.Padding = New System.Windows.Forms.Padding(5)
        Me._graphPanel.Size = New System.Drawing.Size(490, 330)
        Me._graphPanel.TabIndex = 1
        '
        '_dummyChart
        '
        ChartArea1.Name = "ChartArea1"
        If Not ChartCannotDraw Then Me._dummyChart.ChartAreas.Add(ChartArea1)
        Me._dummyChart.Dock = System.Windows.Forms.DockStyle.Fill
        Legend1.Name = "Legend1"
        If Not ChartCannotDraw Then Me._dummyChart.Legends.Add(Legend1)
        Me._dummyChart.Location = New System.Drawing.Point(5, 5)
        Me._dummyChart.Name = "_dummyChart"
        Series1.ChartArea = "ChartArea1"
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        If Not ChartCannotDraw Then Me._dummyChart.Series.Add(Series1)
        Me._dummyChart.Size = New System.Drawing.Size(480, 320)
        Me._dummyChart.TabIndex = 0
        Me._dummyChart.Text = "Chart1"
        '
        'R32_GpaphDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(490, 361)
        Me.ControlBox = False
        Me.Controls.Add(Me._graphPanel)
        Me.Controls.Add(Me._bottomPanel)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "R32_GpaphDialog"
        Me.Tag = "D0081F0077"
        Me.Text = "R32 Refrigerant Charts"
        Me._bottomPanel.ResumeLayout(False)
        Me._bottomPanel.PerformLayout()
        Me._graphPanel.ResumeLayout(False)
        If Not ChartCannotDraw Then CType(Me._dummyChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _bottomPanel As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents _roomCombo As ComboBox
    Friend WithEvents _closeButton As Button
    Friend WithEvents _graphPanel As Panel
    Friend WithEvents _dummyChart As Chart
End Class
