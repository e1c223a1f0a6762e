<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WeatherGraphDialog
    Inherits DialogBaseBase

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
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend2 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me._tempOfDayChart = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me._tempHoursChart = New System.Windows.Forms.DataVisualization.Charting.Chart()
        CType(Me._tempOfDayChart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._tempHoursChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_tempOfDayChart
        '
        ChartArea1.Name = "ChartArea1"
        Me._tempOfDayChart.ChartAreas.Add(ChartArea1)
        Legend1.Name = "Legend1"
        Me._tempOfDayChart.Legends.Add(Legend1)
        Me._tempOfDayChart.Location = New System.Drawing.Point(9, 8)
        Me._tempOfDayChart.Name = "_tempOfDayChart"
        Series1.ChartArea = "ChartArea1"
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        Me._tempOfDayChart.Series.Add(Series1)
        Me._tempOfDayChart.Size = New System.Drawing.Size(471, 260)
        Me._tempOfDayChart.TabIndex = 0
        Me._tempOfDayChart.Text = "Chart1"
        '
        '_tempHoursChart
        '
        ChartArea2.Name = "ChartArea1"
        Me._tempHoursChart.ChartAreas.Add(ChartArea2)
        Legend2.Name = "Legend1"
        Me._tempHoursChart.Legends.Add(Legend2)
        Me._tempHoursChart.Location = New System.Drawing.Point(8, 279)
        Me._tempHoursChart.Name = "_tempHoursChart"
        Series2.ChartArea = "ChartArea1"
        Series2.Legend = "Legend1"
        Series2.Name = "Series1"
        Me._tempHoursChart.Series.Add(Series2)
        Me._tempHoursChart.Size = New System.Drawing.Size(471, 260)
        Me._tempHoursChart.TabIndex = 1
        Me._tempHoursChart.Text = "Chart2"
        '
        'WeatherGraphDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(489, 545)
        Me.Controls.Add(Me._tempHoursChart)
        Me.Controls.Add(Me._tempOfDayChart)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WeatherGraphDialog"
        Me.Tag = "D0066F0029"
        Me.Text = "Weather Data"
        CType(Me._tempOfDayChart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._tempHoursChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _tempOfDayChart As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents _tempHoursChart As System.Windows.Forms.DataVisualization.Charting.Chart
End Class
