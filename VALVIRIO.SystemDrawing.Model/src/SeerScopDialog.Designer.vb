<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SeerScopDialog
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._systemDockingTab = New C1.Win.C1Command.C1DockingTab()
        Me._informationTab = New C1.Win.C1Command.C1DockingTabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._okButton = New System.Windows.Forms.Button()
        CType(Me._systemDockingTab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._systemDockingTab.SuspendLayout()
        Me._informationTab.SuspendLayout()
        Me.SuspendLayout()
        '
        '_systemDockingTab
        '
        Me._systemDockingTab.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me._systemDockingTab.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._systemDockingTab.Controls.Add(Me._informationTab)
        Me._systemDockingTab.HotTrack = True
        Me._systemDockingTab.Indent = 10
        Me._systemDockingTab.Location = New System.Drawing.Point(0, 0)
        Me._systemDockingTab.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._systemDockingTab.Name = "_systemDockingTab"
        Me._systemDockingTab.Padding = New System.Drawing.Point(1, 3)
        Me._systemDockingTab.SelectedIndex = 3
        Me._systemDockingTab.ShowTabList = True
        Me._systemDockingTab.Size = New System.Drawing.Size(798, 280)
        Me._systemDockingTab.SplitterWidth = 1
        Me._systemDockingTab.TabIndex = 4
        Me._systemDockingTab.TabsSpacing = 0
        Me._systemDockingTab.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Black
        Me._systemDockingTab.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Black
        '
        '_informationTab
        '
        Me._informationTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer))
        Me._informationTab.Controls.Add(Me.Label1)
        Me._informationTab.Location = New System.Drawing.Point(1, 25)
        Me._informationTab.Name = "_informationTab"
        Me._informationTab.Padding = New System.Windows.Forms.Padding(10)
        Me._informationTab.Size = New System.Drawing.Size(796, 254)
        Me._informationTab.TabBackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer))
        Me._informationTab.TabBackColorSelected = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer))
        Me._informationTab.TabIndex = 0
        Me._informationTab.Tag = "D0001F0173"
        Me._informationTab.Text = "ページ1"
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(10, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(776, 234)
        Me.Label1.TabIndex = 0
        Me.Label1.Tag = "D0037M0000"
        Me.Label1.Text = "対象系統がありません。"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._okButton.Location = New System.Drawing.Point(714, 294)
        Me._okButton.Margin = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me._okButton.Name = "_okButton"
        Me._okButton.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 26
        Me._okButton.Tag = "D0005F0143"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        'SeerScopDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(798, 326)
        Me.ControlBox = False
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._systemDockingTab)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SeerScopDialog"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "D0037F0031"
        Me.Text = "SeerScopDialog"
        CType(Me._systemDockingTab, System.ComponentModel.ISupportInitialize).EndInit()
        Me._systemDockingTab.ResumeLayout(False)
        Me._informationTab.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _systemDockingTab As C1.Win.C1Command.C1DockingTab
    Friend WithEvents _informationTab As C1.Win.C1Command.C1DockingTabPage
    Private WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
