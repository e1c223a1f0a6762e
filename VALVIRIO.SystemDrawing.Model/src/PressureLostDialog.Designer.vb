<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PressureLostDialog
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

    'Windows フォーム デザイナから必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナから必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._closeButton = New System.Windows.Forms.Button()
        Me._pressureLostLabel = New System.Windows.Forms.Label()
        Me._mainTubeTitleLabel = New System.Windows.Forms.Label()
        Me._betweenBranchesTubeTitleLabel = New System.Windows.Forms.Label()
        Me._indoorUnitConnectionTubeTitleLabel = New System.Windows.Forms.Label()
        Me._totalTitleLabel = New System.Windows.Forms.Label()
        Me._mainTubeLabel = New System.Windows.Forms.Label()
        Me._betweenBranchesTubeLabel = New System.Windows.Forms.Label()
        Me._indoorUnitConnectionTubeLabel = New System.Windows.Forms.Label()
        Me._totalLabel = New System.Windows.Forms.Label()
        Me._commentLabel = New System.Windows.Forms.Label()
        Me._layoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me._bkPanel = New System.Windows.Forms.Panel()
        Me._layoutPanel.SuspendLayout()
        Me._bkPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.Location = New System.Drawing.Point(197, 166)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(75, 23)
        Me._closeButton.TabIndex = 0
        Me._closeButton.Tag = "D0001F0020"
        Me._closeButton.Text = "閉じる"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        '_pressureLostLabel
        '
        Me._pressureLostLabel.BackColor = System.Drawing.Color.LightCyan
        Me._pressureLostLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pressureLostLabel.Location = New System.Drawing.Point(127, 1)
        Me._pressureLostLabel.Margin = New System.Windows.Forms.Padding(0)
        Me._pressureLostLabel.Name = "_pressureLostLabel"
        Me._pressureLostLabel.Size = New System.Drawing.Size(126, 24)
        Me._pressureLostLabel.TabIndex = 1
        Me._pressureLostLabel.Tag = "D0001F1457"
        Me._pressureLostLabel.Text = "圧損値"
        Me._pressureLostLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_mainTubeTitleLabel
        '
        Me._mainTubeTitleLabel.BackColor = System.Drawing.Color.LightCyan
        Me._mainTubeTitleLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._mainTubeTitleLabel.Location = New System.Drawing.Point(1, 26)
        Me._mainTubeTitleLabel.Margin = New System.Windows.Forms.Padding(0)
        Me._mainTubeTitleLabel.Name = "_mainTubeTitleLabel"
        Me._mainTubeTitleLabel.Size = New System.Drawing.Size(125, 24)
        Me._mainTubeTitleLabel.TabIndex = 2
        Me._mainTubeTitleLabel.Tag = "D0001F1458"
        Me._mainTubeTitleLabel.Text = "主配管"
        Me._mainTubeTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_betweenBranchesTubeTitleLabel
        '
        Me._betweenBranchesTubeTitleLabel.BackColor = System.Drawing.Color.LightCyan
        Me._betweenBranchesTubeTitleLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._betweenBranchesTubeTitleLabel.Location = New System.Drawing.Point(1, 51)
        Me._betweenBranchesTubeTitleLabel.Margin = New System.Windows.Forms.Padding(0)
        Me._betweenBranchesTubeTitleLabel.Name = "_betweenBranchesTubeTitleLabel"
        Me._betweenBranchesTubeTitleLabel.Size = New System.Drawing.Size(125, 24)
        Me._betweenBranchesTubeTitleLabel.TabIndex = 3
        Me._betweenBranchesTubeTitleLabel.Tag = "D0001F1459"
        Me._betweenBranchesTubeTitleLabel.Text = "分岐部間接続配管"
        Me._betweenBranchesTubeTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_indoorUnitConnectionTubeTitleLabel
        '
        Me._indoorUnitConnectionTubeTitleLabel.BackColor = System.Drawing.Color.LightCyan
        Me._indoorUnitConnectionTubeTitleLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._indoorUnitConnectionTubeTitleLabel.Location = New System.Drawing.Point(1, 76)
        Me._indoorUnitConnectionTubeTitleLabel.Margin = New System.Windows.Forms.Padding(0)
        Me._indoorUnitConnectionTubeTitleLabel.Name = "_indoorUnitConnectionTubeTitleLabel"
        Me._indoorUnitConnectionTubeTitleLabel.Size = New System.Drawing.Size(125, 24)
        Me._indoorUnitConnectionTubeTitleLabel.TabIndex = 4
        Me._indoorUnitConnectionTubeTitleLabel.Tag = "D0001F1460"
        Me._indoorUnitConnectionTubeTitleLabel.Text = "最遠室内機接続配管"
        Me._indoorUnitConnectionTubeTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_totalTitleLabel
        '
        Me._totalTitleLabel.BackColor = System.Drawing.Color.LightCyan
        Me._totalTitleLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._totalTitleLabel.Location = New System.Drawing.Point(1, 101)
        Me._totalTitleLabel.Margin = New System.Windows.Forms.Padding(0)
        Me._totalTitleLabel.Name = "_totalTitleLabel"
        Me._totalTitleLabel.Size = New System.Drawing.Size(125, 24)
        Me._totalTitleLabel.TabIndex = 5
        Me._totalTitleLabel.Tag = "D0001F1461"
        Me._totalTitleLabel.Text = "合計"
        Me._totalTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_mainTubeLabel
        '
        Me._mainTubeLabel.BackColor = System.Drawing.Color.White
        Me._mainTubeLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._mainTubeLabel.Location = New System.Drawing.Point(127, 26)
        Me._mainTubeLabel.Margin = New System.Windows.Forms.Padding(0)
        Me._mainTubeLabel.Name = "_mainTubeLabel"
        Me._mainTubeLabel.Size = New System.Drawing.Size(126, 24)
        Me._mainTubeLabel.TabIndex = 6
        Me._mainTubeLabel.Text = "0.0000"
        Me._mainTubeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_betweenBranchesTubeLabel
        '
        Me._betweenBranchesTubeLabel.BackColor = System.Drawing.Color.White
        Me._betweenBranchesTubeLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._betweenBranchesTubeLabel.Location = New System.Drawing.Point(127, 51)
        Me._betweenBranchesTubeLabel.Margin = New System.Windows.Forms.Padding(0)
        Me._betweenBranchesTubeLabel.Name = "_betweenBranchesTubeLabel"
        Me._betweenBranchesTubeLabel.Size = New System.Drawing.Size(126, 24)
        Me._betweenBranchesTubeLabel.TabIndex = 7
        Me._betweenBranchesTubeLabel.Text = "0.0000"
        Me._betweenBranchesTubeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_indoorUnitConnectionTubeLabel
        '
        Me._indoorUnitConnectionTubeLabel.BackColor = System.Drawing.Color.White
        Me._indoorUnitConnectionTubeLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._indoorUnitConnectionTubeLabel.Location = New System.Drawing.Point(127, 76)
        Me._indoorUnitConnectionTubeLabel.Margin = New System.Windows.Forms.Padding(0)
        Me._indoorUnitConnectionTubeLabel.Name = "_indoorUnitConnectionTubeLabel"
        Me._indoorUnitConnectionTubeLabel.Size = New System.Drawing.Size(126, 24)
        Me._indoorUnitConnectionTubeLabel.TabIndex = 8
        Me._indoorUnitConnectionTubeLabel.Text = "0.0000"
        Me._indoorUnitConnectionTubeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_totalLabel
        '
        Me._totalLabel.BackColor = System.Drawing.Color.White
        Me._totalLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._totalLabel.Location = New System.Drawing.Point(127, 101)
        Me._totalLabel.Margin = New System.Windows.Forms.Padding(0)
        Me._totalLabel.Name = "_totalLabel"
        Me._totalLabel.Size = New System.Drawing.Size(126, 24)
        Me._totalLabel.TabIndex = 9
        Me._totalLabel.Text = "0.000"
        Me._totalLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_commentLabel
        '
        Me._commentLabel.AutoSize = True
        Me._commentLabel.ForeColor = System.Drawing.Color.Red
        Me._commentLabel.Location = New System.Drawing.Point(12, 145)
        Me._commentLabel.Name = "_commentLabel"
        Me._commentLabel.Size = New System.Drawing.Size(142, 15)
        Me._commentLabel.TabIndex = 10
        Me._commentLabel.Tag = "D0001F1464"
        Me._commentLabel.Text = "※非対称室内機を含みます"
        Me._commentLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_layoutPanel
        '
        Me._layoutPanel.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me._layoutPanel.ColumnCount = 2
        Me._layoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me._layoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me._layoutPanel.Controls.Add(Me._pressureLostLabel, 1, 0)
        Me._layoutPanel.Controls.Add(Me._mainTubeLabel, 1, 1)
        Me._layoutPanel.Controls.Add(Me._totalTitleLabel, 0, 4)
        Me._layoutPanel.Controls.Add(Me._totalLabel, 1, 4)
        Me._layoutPanel.Controls.Add(Me._indoorUnitConnectionTubeTitleLabel, 0, 3)
        Me._layoutPanel.Controls.Add(Me._betweenBranchesTubeLabel, 1, 2)
        Me._layoutPanel.Controls.Add(Me._betweenBranchesTubeTitleLabel, 0, 2)
        Me._layoutPanel.Controls.Add(Me._indoorUnitConnectionTubeLabel, 1, 3)
        Me._layoutPanel.Controls.Add(Me._mainTubeTitleLabel, 0, 1)
        Me._layoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._layoutPanel.Location = New System.Drawing.Point(15, 10)
        Me._layoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me._layoutPanel.Name = "_layoutPanel"
        Me._layoutPanel.RowCount = 5
        Me._layoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._layoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._layoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._layoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._layoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me._layoutPanel.Size = New System.Drawing.Size(254, 126)
        Me._layoutPanel.TabIndex = 11
        '
        '_bkPanel
        '
        Me._bkPanel.Controls.Add(Me._layoutPanel)
        Me._bkPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._bkPanel.Location = New System.Drawing.Point(0, 0)
        Me._bkPanel.Margin = New System.Windows.Forms.Padding(0)
        Me._bkPanel.Name = "_bkPanel"
        Me._bkPanel.Padding = New System.Windows.Forms.Padding(15, 10, 15, 2)
        Me._bkPanel.Size = New System.Drawing.Size(284, 138)
        Me._bkPanel.TabIndex = 12
        '
        'PressureLostDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(284, 201)
        Me.Controls.Add(Me._bkPanel)
        Me.Controls.Add(Me._commentLabel)
        Me.Controls.Add(Me._closeButton)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PressureLostDialog"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Tag = "D0001F1456"
        Me.Text = "圧損計算結果"
        Me._layoutPanel.ResumeLayout(False)
        Me._bkPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents _pressureLostLabel As Label
    Friend WithEvents _mainTubeTitleLabel As Label
    Friend WithEvents _betweenBranchesTubeTitleLabel As Label
    Friend WithEvents _indoorUnitConnectionTubeTitleLabel As Label
    Friend WithEvents _totalTitleLabel As Label
    Friend WithEvents _mainTubeLabel As Label
    Friend WithEvents _betweenBranchesTubeLabel As Label
    Friend WithEvents _indoorUnitConnectionTubeLabel As Label
    Friend WithEvents _totalLabel As Label
    Friend WithEvents _commentLabel As Label
    Friend WithEvents _layoutPanel As TableLayoutPanel
    Friend WithEvents _bkPanel As Panel
End Class
