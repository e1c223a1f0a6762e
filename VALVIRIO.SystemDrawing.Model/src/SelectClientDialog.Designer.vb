<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectClientDialog
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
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
        Me._bottomPanel = New System.Windows.Forms.Panel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me._mainPanel = New System.Windows.Forms.Panel()
        Me._grid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._bottomPanel.SuspendLayout()
        Me._mainPanel.SuspendLayout()
        CType(Me._grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_bottomPanel
        '
        Me._bottomPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer))
        Me._bottomPanel.Controls.Add(Me.Button2)
        Me._bottomPanel.Controls.Add(Me.Button1)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(0, 399)
        Me._bottomPanel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(284, 35)
        Me._bottomPanel.TabIndex = 0
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(199, 6)
        Me.Button2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 22)
        Me.Button2.TabIndex = 1
        Me.Button2.Tag = "D0043F0006"
        Me.Button2.Text = "Cancel"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(118, 6)
        Me.Button1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 22)
        Me.Button1.TabIndex = 0
        Me.Button1.Tag = "D0043F0005"
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        '_mainPanel
        '
        Me._mainPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer))
        Me._mainPanel.Controls.Add(Me._grid)
        Me._mainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._mainPanel.Location = New System.Drawing.Point(0, 0)
        Me._mainPanel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._mainPanel.Name = "_mainPanel"
        Me._mainPanel.Padding = New System.Windows.Forms.Padding(12, 12, 12, 6)
        Me._mainPanel.Size = New System.Drawing.Size(284, 399)
        Me._mainPanel.TabIndex = 1
        '
        '_grid
        '
        Me._grid.AllowEditing = False
        Me._grid.ColumnInfo = "2,1,0,0,0,90,Columns:0{Width:20;}	1{Width:236;Caption:""Company Name"";AllowDraggin" &
    "g:False;AllowResizing:False;AllowEditing:False;Style:""DataType:System.String;Te" &
    "xtAlign:LeftCenter;"";}	"
        Me._grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._grid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me._grid.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._grid.Location = New System.Drawing.Point(12, 12)
        Me._grid.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._grid.Name = "_grid"
        Me._grid.Rows.Count = 2
        Me._grid.Rows.DefaultSize = 18
        Me._grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me._grid.Size = New System.Drawing.Size(260, 381)
        Me._grid.TabIndex = 0
        '
        'SelectClientDialog
        '
        Me.AcceptButton = Me.Button1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(284, 434)
        Me.ControlBox = False
        Me.Controls.Add(Me._mainPanel)
        Me.Controls.Add(Me._bottomPanel)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximumSize = New System.Drawing.Size(347, 553)
        Me.MinimumSize = New System.Drawing.Size(300, 450)
        Me.Name = "SelectClientDialog"
        Me.Tag = "D0043F0000"
        Me.Text = "Client List"
        Me._bottomPanel.ResumeLayout(False)
        Me._mainPanel.ResumeLayout(False)
        CType(Me._grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _bottomPanel As Panel
    Friend WithEvents Button2 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents _mainPanel As Panel
    Friend WithEvents _grid As C1.Win.C1FlexGrid.C1FlexGrid
End Class
