<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UnitSettiongControl
    Inherits System.Windows.Forms.UserControl

    'UserControl 覆寫 Dispose 以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UnitSettiongControl))
        Me.grid = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grid
        '
        Me.grid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.grid.ColumnInfo = resources.GetString("grid.ColumnInfo")
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.grid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.grid.Location = New System.Drawing.Point(0, 0)
        Me.grid.Name = "grid"
        Me.grid.Rows.Count = 2
        Me.grid.Rows.DefaultSize = 18
        Me.grid.Size = New System.Drawing.Size(383, 350)
        Me.grid.StyleInfo = resources.GetString("grid.StyleInfo")
        Me.grid.TabIndex = 2
        Me.grid.UseCompatibleTextRendering = True
        '
        'UnitSettiongControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grid)
        Me.Name = "UnitSettiongControl"
        Me.Size = New System.Drawing.Size(383, 350)
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grid As C1.Win.C1FlexGrid.C1FlexGrid
End Class
