<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QueryForm
    Inherits DialogBase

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
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me._executeBtn = New System.Windows.Forms.Button()
        Me._noBtn = New System.Windows.Forms.Button()
        Me._lvw = New System.Windows.Forms.ListView()
        Me._lbl = New System.Windows.Forms.Label()
        Me.Panel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.Panel2.Controls.Add(Me.Button2)
        Me.Panel2.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 232)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(484, 41)
        Me.Panel2.TabIndex = 8
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(734, 8)
        Me.Button2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(143, 29)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "GetTubingSystem"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me._executeBtn, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me._noBtn, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(255, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(229, 41)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        '_executeBtn
        '
        Me._executeBtn.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._executeBtn.BackColor = System.Drawing.SystemColors.ButtonFace
        Me._executeBtn.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me._executeBtn.Location = New System.Drawing.Point(13, 6)
        Me._executeBtn.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me._executeBtn.MaximumSize = New System.Drawing.Size(87, 29)
        Me._executeBtn.MinimumSize = New System.Drawing.Size(87, 29)
        Me._executeBtn.Name = "_executeBtn"
        Me._executeBtn.Size = New System.Drawing.Size(87, 29)
        Me._executeBtn.TabIndex = 0
        Me._executeBtn.Tag = "D0001F1343"
        Me._executeBtn.Text = "はい(&Y)"
        Me._executeBtn.UseVisualStyleBackColor = False
        '
        '_noBtn
        '
        Me._noBtn.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._noBtn.BackColor = System.Drawing.SystemColors.ButtonFace
        Me._noBtn.DialogResult = System.Windows.Forms.DialogResult.No
        Me._noBtn.Location = New System.Drawing.Point(128, 6)
        Me._noBtn.Margin = New System.Windows.Forms.Padding(3, 5, 3, 5)
        Me._noBtn.MaximumSize = New System.Drawing.Size(87, 29)
        Me._noBtn.MinimumSize = New System.Drawing.Size(87, 29)
        Me._noBtn.Name = "_noBtn"
        Me._noBtn.Size = New System.Drawing.Size(87, 29)
        Me._noBtn.TabIndex = 1
        Me._noBtn.Tag = "D0001F1344"
        Me._noBtn.Text = "いいえ(&N)"
        Me._noBtn.UseVisualStyleBackColor = False
        '
        '_lvw
        '
        Me._lvw.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lvw.BackColor = System.Drawing.Color.White
        Me._lvw.FullRowSelect = True
        Me._lvw.GridLines = True
        Me._lvw.Location = New System.Drawing.Point(12, 56)
        Me._lvw.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._lvw.Name = "_lvw"
        Me._lvw.Size = New System.Drawing.Size(460, 167)
        Me._lvw.TabIndex = 9
        Me._lvw.UseCompatibleStateImageBehavior = False
        Me._lvw.View = System.Windows.Forms.View.Details
        '
        '_lbl
        '
        Me._lbl.AutoSize = True
        Me._lbl.Location = New System.Drawing.Point(12, 9)
        Me._lbl.Name = "_lbl"
        Me._lbl.Size = New System.Drawing.Size(45, 15)
        Me._lbl.TabIndex = 10
        Me._lbl.Text = "Label1"
        '
        'QueryForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(484, 273)
        Me.ControlBox = False
        Me.Controls.Add(Me._lbl)
        Me.Controls.Add(Me._lvw)
        Me.Controls.Add(Me.Panel2)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "QueryForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "D0001F1342"
        Me.Text = "見積連携システム　インポート　商品グループマスターの反映"
        Me.TopMost = True
        Me.Panel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _executeBtn As System.Windows.Forms.Button
    Friend WithEvents _noBtn As System.Windows.Forms.Button
    Friend WithEvents _lvw As System.Windows.Forms.ListView
    Friend WithEvents _lbl As Label
End Class
