<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IsometricSelectItemDialog
    Inherits C1.Win.C1Input.DropDownForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer = Nothing

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IsometricSelectItemDialog))
        Me._selectAllCheckBox = New System.Windows.Forms.CheckBox()
        Me._isometricDatasGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me._isometricDatasGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_selectAllCheckBox
        '
        Me._selectAllCheckBox.AutoSize = True
        Me._selectAllCheckBox.Location = New System.Drawing.Point(17, 12)
        Me._selectAllCheckBox.Name = "_selectAllCheckBox"
        Me._selectAllCheckBox.Size = New System.Drawing.Size(80, 19)
        Me._selectAllCheckBox.TabIndex = 0
        Me._selectAllCheckBox.Text = "Select All"
        Me._selectAllCheckBox.UseVisualStyleBackColor = True
        '
        '_isometricDatasGrid
        '
        Me._isometricDatasGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me._isometricDatasGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._isometricDatasGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me._isometricDatasGrid.AutoClipboard = True
        Me._isometricDatasGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me._isometricDatasGrid.ColumnInfo = resources.GetString("_isometricDatasGrid.ColumnInfo")
        Me._isometricDatasGrid.ExtendLastCol = True
        Me._isometricDatasGrid.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._isometricDatasGrid.Location = New System.Drawing.Point(17, 37)
        Me._isometricDatasGrid.Name = "_isometricDatasGrid"
        Me._isometricDatasGrid.Rows.Count = 5
        Me._isometricDatasGrid.Rows.DefaultSize = 22
        Me._isometricDatasGrid.Size = New System.Drawing.Size(458, 177)
        Me._isometricDatasGrid.StyleInfo = resources.GetString("_isometricDatasGrid.StyleInfo")
        Me._isometricDatasGrid.TabIndex = 1
        '
        'IsometricSelectItemDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(494, 233)
        Me.Controls.Add(Me._isometricDatasGrid)
        Me.Controls.Add(Me._selectAllCheckBox)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.Name = "IsometricSelectItemDialog"
        Me.Options = C1.Win.C1Input.DropDownFormOptionsFlags.Focusable
        Me.Padding = New System.Windows.Forms.Padding(16, 0, 16, 16)
        Me.Tag = ""
        Me.Text = "Output Items Select"
        CType(Me._isometricDatasGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents _selectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _isometricDatasGrid As C1.Win.C1FlexGrid.C1FlexGrid
End Class
