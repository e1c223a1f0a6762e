<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class actualCapacity_Dialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(actualCapacity_Dialog))
        Me._indoorUnitCapacityLabel = New System.Windows.Forms.Label()
        Me._indoorUnitCountLabel = New System.Windows.Forms.Label()
        Me.closeButton = New System.Windows.Forms.Button()
        Me.systemComboBox = New System.Windows.Forms.ComboBox()
        Me.systemTitleLabel = New System.Windows.Forms.Label()
        Me._facilityHPLabel = New System.Windows.Forms.Label()
        Me._facilityNameLabel = New System.Windows.Forms.Label()
        Me._resultGrid2 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._excelOutButton = New System.Windows.Forms.Button()
        Me._resultGridExcelOut = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._facilityHPDataLabel = New System.Windows.Forms.Label()
        Me._indoorUnitCountDataLabel = New System.Windows.Forms.Label()
        Me._facilityNameDataLabel = New System.Windows.Forms.Label()
        Me._indoorUnitCapacityDataLabel = New System.Windows.Forms.Label()
        CType(Me._resultGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._resultGridExcelOut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_indoorUnitCapacityLabel
        '
        Me._indoorUnitCapacityLabel.AutoSize = True
        Me._indoorUnitCapacityLabel.Location = New System.Drawing.Point(597, 42)
        Me._indoorUnitCapacityLabel.Name = "_indoorUnitCapacityLabel"
        Me._indoorUnitCapacityLabel.Size = New System.Drawing.Size(162, 15)
        Me._indoorUnitCapacityLabel.TabIndex = 9
        Me._indoorUnitCapacityLabel.Text = "IndoorUnit CapacitySum："
        '
        '_indoorUnitCountLabel
        '
        Me._indoorUnitCountLabel.AutoSize = True
        Me._indoorUnitCountLabel.Location = New System.Drawing.Point(322, 42)
        Me._indoorUnitCountLabel.Name = "_indoorUnitCountLabel"
        Me._indoorUnitCountLabel.Size = New System.Drawing.Size(112, 15)
        Me._indoorUnitCountLabel.TabIndex = 8
        Me._indoorUnitCountLabel.Text = "IndoorUnit Count:"
        '
        'closeButton
        '
        Me.closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.closeButton.Location = New System.Drawing.Point(970, 429)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(98, 30)
        Me.closeButton.TabIndex = 101
        Me.closeButton.Tag = "D0024F0041"
        Me.closeButton.Text = "Close"
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'systemComboBox
        '
        Me.systemComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.systemComboBox.FormattingEnabled = True
        Me.systemComboBox.Location = New System.Drawing.Point(105, 8)
        Me.systemComboBox.MaxDropDownItems = 20
        Me.systemComboBox.Name = "systemComboBox"
        Me.systemComboBox.Size = New System.Drawing.Size(188, 23)
        Me.systemComboBox.TabIndex = 1
        '
        'systemTitleLabel
        '
        Me.systemTitleLabel.AutoSize = True
        Me.systemTitleLabel.Location = New System.Drawing.Point(3, 12)
        Me.systemTitleLabel.Name = "systemTitleLabel"
        Me.systemTitleLabel.Size = New System.Drawing.Size(96, 15)
        Me.systemTitleLabel.TabIndex = 0
        Me.systemTitleLabel.Tag = "D0024F0005"
        Me.systemTitleLabel.Text = "System Name:"
        '
        '_facilityHPLabel
        '
        Me._facilityHPLabel.AutoSize = True
        Me._facilityHPLabel.Location = New System.Drawing.Point(322, 14)
        Me._facilityHPLabel.Name = "_facilityHPLabel"
        Me._facilityHPLabel.Size = New System.Drawing.Size(117, 15)
        Me._facilityHPLabel.TabIndex = 10
        Me._facilityHPLabel.Text = "OU Capacity(HP)："
        '
        '_facilityNameLabel
        '
        Me._facilityNameLabel.AutoSize = True
        Me._facilityNameLabel.Location = New System.Drawing.Point(597, 14)
        Me._facilityNameLabel.Name = "_facilityNameLabel"
        Me._facilityNameLabel.Size = New System.Drawing.Size(99, 15)
        Me._facilityNameLabel.TabIndex = 11
        Me._facilityNameLabel.Text = "Facility Name："
        '
        '_resultGrid2
        '
        Me._resultGrid2.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._resultGrid2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._resultGrid2.AutoClipboard = True
        Me._resultGrid2.AutoResize = True
        Me._resultGrid2.ColumnInfo = resources.GetString("_resultGrid2.ColumnInfo")
        Me._resultGrid2.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._resultGrid2.Location = New System.Drawing.Point(6, 72)
        Me._resultGrid2.Name = "_resultGrid2"
        Me._resultGrid2.Rows.DefaultSize = 22
        Me._resultGrid2.Size = New System.Drawing.Size(1056, 351)
        Me._resultGrid2.StyleInfo = resources.GetString("_resultGrid2.StyleInfo")
        Me._resultGrid2.TabIndex = 12
        '
        '_excelOutButton
        '
        Me._excelOutButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._excelOutButton.Location = New System.Drawing.Point(866, 429)
        Me._excelOutButton.Name = "_excelOutButton"
        Me._excelOutButton.Size = New System.Drawing.Size(98, 30)
        Me._excelOutButton.TabIndex = 100
        Me._excelOutButton.Tag = ""
        Me._excelOutButton.Text = "Excel Output"
        Me._excelOutButton.UseVisualStyleBackColor = True
        '
        '_resultGridExcelOut
        '
        Me._resultGridExcelOut.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._resultGridExcelOut.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._resultGridExcelOut.AutoResize = True
        Me._resultGridExcelOut.ColumnInfo = resources.GetString("_resultGridExcelOut.ColumnInfo")
        Me._resultGridExcelOut.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._resultGridExcelOut.Location = New System.Drawing.Point(493, 113)
        Me._resultGridExcelOut.Name = "_resultGridExcelOut"
        Me._resultGridExcelOut.Rows.DefaultSize = 22
        Me._resultGridExcelOut.Size = New System.Drawing.Size(502, 268)
        Me._resultGridExcelOut.StyleInfo = resources.GetString("_resultGridExcelOut.StyleInfo")
        Me._resultGridExcelOut.TabIndex = 102
        Me._resultGridExcelOut.Visible = False
        '
        '_facilityHPDataLabel
        '
        Me._facilityHPDataLabel.AutoSize = True
        Me._facilityHPDataLabel.Location = New System.Drawing.Point(445, 14)
        Me._facilityHPDataLabel.Name = "_facilityHPDataLabel"
        Me._facilityHPDataLabel.Size = New System.Drawing.Size(0, 15)
        Me._facilityHPDataLabel.TabIndex = 10
        '
        '_indoorUnitCountDataLabel
        '
        Me._indoorUnitCountDataLabel.AutoSize = True
        Me._indoorUnitCountDataLabel.Location = New System.Drawing.Point(445, 42)
        Me._indoorUnitCountDataLabel.Name = "_indoorUnitCountDataLabel"
        Me._indoorUnitCountDataLabel.Size = New System.Drawing.Size(0, 15)
        Me._indoorUnitCountDataLabel.TabIndex = 103
        '
        '_facilityNameDataLabel
        '
        Me._facilityNameDataLabel.AutoSize = True
        Me._facilityNameDataLabel.Location = New System.Drawing.Point(716, 14)
        Me._facilityNameDataLabel.Name = "_facilityNameDataLabel"
        Me._facilityNameDataLabel.Size = New System.Drawing.Size(0, 15)
        Me._facilityNameDataLabel.TabIndex = 104
        '
        '_indoorUnitCapacityDataLabel
        '
        Me._indoorUnitCapacityDataLabel.AutoSize = True
        Me._indoorUnitCapacityDataLabel.Location = New System.Drawing.Point(765, 42)
        Me._indoorUnitCapacityDataLabel.Name = "_indoorUnitCapacityDataLabel"
        Me._indoorUnitCapacityDataLabel.Size = New System.Drawing.Size(0, 15)
        Me._indoorUnitCapacityDataLabel.TabIndex = 105
        '
        'actualCapacity_Dialog
        '
        Me.AcceptButton = Me.closeButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.CancelButton = Me.closeButton
        Me.ClientSize = New System.Drawing.Size(1075, 463)
        Me.Controls.Add(Me._indoorUnitCapacityDataLabel)
        Me.Controls.Add(Me._facilityNameDataLabel)
        Me.Controls.Add(Me._indoorUnitCountDataLabel)
        Me.Controls.Add(Me._resultGridExcelOut)
        Me.Controls.Add(Me._excelOutButton)
        Me.Controls.Add(Me._facilityNameLabel)
        Me.Controls.Add(Me._facilityHPDataLabel)
        Me.Controls.Add(Me._facilityHPLabel)
        Me.Controls.Add(Me._indoorUnitCapacityLabel)
        Me.Controls.Add(Me._indoorUnitCountLabel)
        Me.Controls.Add(Me.closeButton)
        Me.Controls.Add(Me.systemComboBox)
        Me.Controls.Add(Me.systemTitleLabel)
        Me.Controls.Add(Me._resultGrid2)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "actualCapacity_Dialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = ""
        Me.Text = "Actual Capacity Calculation"
        CType(Me._resultGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._resultGridExcelOut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents systemTitleLabel As System.Windows.Forms.Label
    Friend WithEvents systemComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents _indoorUnitCountLabel As System.Windows.Forms.Label
    Friend WithEvents _indoorUnitCapacityLabel As System.Windows.Forms.Label
    Friend WithEvents _facilityHPLabel As System.Windows.Forms.Label
    Friend WithEvents _facilityNameLabel As System.Windows.Forms.Label
    Friend WithEvents _resultGrid2 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _excelOutButton As System.Windows.Forms.Button
    Friend WithEvents _resultGridExcelOut As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _facilityHPDataLabel As System.Windows.Forms.Label
    Friend WithEvents _indoorUnitCountDataLabel As System.Windows.Forms.Label
    Friend WithEvents _facilityNameDataLabel As System.Windows.Forms.Label
    Friend WithEvents _indoorUnitCapacityDataLabel As System.Windows.Forms.Label
End Class
