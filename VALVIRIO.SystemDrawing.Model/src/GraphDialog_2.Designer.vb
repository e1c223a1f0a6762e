<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GraphDialog_2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GraphDialog_2))
        Me._chart = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me._chartTypeComboBox = New System.Windows.Forms.ComboBox()
        Me._legendButton = New System.Windows.Forms.Button()
        Me._debugSpcGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        ' Mono difference: Mono's Chart throws on these calls (GlobalModule.ChartCannotDraw).
        If Not ChartCannotDraw Then CType(Me._chart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._debugSpcGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_chart
        '
        Me._chart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ChartArea1.Name = "ChartArea1"
        If Not ChartCannotDraw Then Me._chart.ChartAreas.Add(ChartArea1)
        Legend1.Name = "Legend1"
        If Not ChartCannotDraw Then Me._chart.Legends.Add(Legend1)
        Me._chart.Location = New System.Drawing.Point(8, 73)
        Me._chart.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._chart.Name = "_chart"
        Series1.ChartArea = "ChartArea1"
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        If Not ChartCannotDraw Then Me._chart.Series.Add(Series1)
        Me._chart.Size = New System.Drawing.Size(490, 499)
        Me._chart.TabIndex = 0
        Me._chart.Text = "Chart1"
        '
        '_chartTypeComboBox
        '
        Me._chartTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._chartTypeComboBox.FormattingEnabled = True
        Me._chartTypeComboBox.Location = New System.Drawing.Point(14, 24)
        Me._chartTypeComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._chartTypeComboBox.Name = "_chartTypeComboBox"
        Me._chartTypeComboBox.Size = New System.Drawing.Size(388, 23)
        Me._chartTypeComboBox.TabIndex = 1
        '
        '_legendButton
        '
        Me._legendButton.Location = New System.Drawing.Point(410, 21)
        Me._legendButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._legendButton.Name = "_legendButton"
        Me._legendButton.Size = New System.Drawing.Size(87, 29)
        Me._legendButton.TabIndex = 2
        Me._legendButton.Tag = "D0066F0068"
        Me._legendButton.Text = "Legend"
        Me._legendButton.UseVisualStyleBackColor = True
        '
        '_debugSpcGrid
        '
        Me._debugSpcGrid.AutoClipboard = True
        Me._debugSpcGrid.ClipboardCopyMode = CType(3, C1.Win.C1FlexGrid.ClipboardCopyModeEnum)
        Me._debugSpcGrid.ColumnInfo = resources.GetString("_debugSpcGrid.ColumnInfo")
        Me._debugSpcGrid.Location = New System.Drawing.Point(8, 21)
        Me._debugSpcGrid.Name = "_debugSpcGrid"
        Me._debugSpcGrid.Rows.Count = 1
        Me._debugSpcGrid.Rows.DefaultSize = 18
        Me._debugSpcGrid.Size = New System.Drawing.Size(490, 552)
        Me._debugSpcGrid.StyleInfo = resources.GetString("_debugSpcGrid.StyleInfo")
        Me._debugSpcGrid.TabIndex = 13
        Me._debugSpcGrid.UseCompatibleTextRendering = True
        Me._debugSpcGrid.Visible = False
        '
        'GraphDialog_2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(508, 585)
        Me.ControlBox = False
        Me.Controls.Add(Me._debugSpcGrid)
        Me.Controls.Add(Me._legendButton)
        Me.Controls.Add(Me._chartTypeComboBox)
        Me.Controls.Add(Me._chart)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GraphDialog_2"
        Me.Tag = ""
        If Not ChartCannotDraw Then CType(Me._chart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._debugSpcGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _chart As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents _chartTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _legendButton As System.Windows.Forms.Button
    Friend WithEvents _debugSpcGrid As C1.Win.C1FlexGrid.C1FlexGrid
End Class
