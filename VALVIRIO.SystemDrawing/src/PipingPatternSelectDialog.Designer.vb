<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PipingPatternSelectDialog
    Inherits VALVIRIO.SystemDrawing.DialogBase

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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.brabchPicture = New System.Windows.Forms.PictureBox()
        Me.normalPicture = New System.Windows.Forms.PictureBox()
        Me.BranchButton = New System.Windows.Forms.RadioButton()
        Me.NormalButton = New System.Windows.Forms.RadioButton()
        Me.MessagePanel = New System.Windows.Forms.Panel()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.MessageLabel = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.BottomPanel.SuspendLayout()
        Me.TopPanel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.brabchPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.normalPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MessagePanel.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(207, 8)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(170, 34)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 4)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(78, 26)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Tag = "D0016F0003"
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(88, 4)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(78, 26)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Tag = "D0016F0004"
        Me.Cancel_Button.Text = "キャンセル"
        '
        'BottomPanel
        '
        Me.BottomPanel.BackColor = System.Drawing.SystemColors.Control
        Me.BottomPanel.Controls.Add(Me.TableLayoutPanel1)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 192)
        Me.BottomPanel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(384, 50)
        Me.BottomPanel.TabIndex = 1
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.GroupBox1)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(384, 92)
        Me.TopPanel.TabIndex = 2
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.brabchPicture)
        Me.GroupBox1.Controls.Add(Me.normalPicture)
        Me.GroupBox1.Controls.Add(Me.BranchButton)
        Me.GroupBox1.Controls.Add(Me.NormalButton)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(360, 69)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "D0005F0172"
        Me.GroupBox1.Text = "GroupBox1"
        '
        'brabchPicture
        '
        Me.brabchPicture.Image = My.Resources.Resources.piping_branch
        Me.brabchPicture.Location = New System.Drawing.Point(182, 19)
        Me.brabchPicture.Name = "brabchPicture"
        Me.brabchPicture.Size = New System.Drawing.Size(40, 40)
        Me.brabchPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.brabchPicture.TabIndex = 3
        Me.brabchPicture.TabStop = False
        '
        'normalPicture
        '
        Me.normalPicture.Image = My.Resources.Resources.piping_normal
        Me.normalPicture.Location = New System.Drawing.Point(18, 19)
        Me.normalPicture.Name = "normalPicture"
        Me.normalPicture.Size = New System.Drawing.Size(40, 40)
        Me.normalPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.normalPicture.TabIndex = 2
        Me.normalPicture.TabStop = False
        '
        'BranchButton
        '
        Me.BranchButton.AutoSize = True
        Me.BranchButton.Location = New System.Drawing.Point(225, 22)
        Me.BranchButton.Name = "BranchButton"
        Me.BranchButton.Size = New System.Drawing.Size(96, 34)
        Me.BranchButton.TabIndex = 1
        Me.BranchButton.Tag = "D0005F0174"
        Me.BranchButton.Text = "vertical" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(with branch)"
        Me.BranchButton.UseVisualStyleBackColor = True
        '
        'NormalButton
        '
        Me.NormalButton.AutoSize = True
        Me.NormalButton.Checked = True
        Me.NormalButton.Location = New System.Drawing.Point(61, 22)
        Me.NormalButton.Name = "NormalButton"
        Me.NormalButton.Size = New System.Drawing.Size(84, 34)
        Me.NormalButton.TabIndex = 0
        Me.NormalButton.TabStop = True
        Me.NormalButton.Tag = "D0005F0173"
        Me.NormalButton.Text = "Normal" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(unicursal)"
        Me.NormalButton.UseVisualStyleBackColor = True
        '
        'MessagePanel
        '
        Me.MessagePanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MessagePanel.Controls.Add(Me.PictureBox3)
        Me.MessagePanel.Controls.Add(Me.MessageLabel)
        Me.MessagePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MessagePanel.Location = New System.Drawing.Point(0, 92)
        Me.MessagePanel.Name = "MessagePanel"
        Me.MessagePanel.Size = New System.Drawing.Size(384, 100)
        Me.MessagePanel.TabIndex = 3
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.exclamation
        Me.PictureBox3.Location = New System.Drawing.Point(13, 7)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 4
        Me.PictureBox3.TabStop = False
        '
        'MessageLabel
        '
        Me.MessageLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MessageLabel.Location = New System.Drawing.Point(53, 7)
        Me.MessageLabel.Name = "MessageLabel"
        Me.MessageLabel.Size = New System.Drawing.Size(317, 80)
        Me.MessageLabel.TabIndex = 0
        Me.MessageLabel.Text = "Label1"
        '
        'PipingPatternSelectDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(384, 242)
        Me.Controls.Add(Me.MessagePanel)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.BottomPanel)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PipingPatternSelectDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PipingPatternSelectDialog"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.BottomPanel.ResumeLayout(False)
        Me.TopPanel.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.brabchPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.normalPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MessagePanel.ResumeLayout(False)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BranchButton As System.Windows.Forms.RadioButton
    Friend WithEvents NormalButton As System.Windows.Forms.RadioButton
    Friend WithEvents brabchPicture As System.Windows.Forms.PictureBox
    Friend WithEvents normalPicture As System.Windows.Forms.PictureBox
    Friend WithEvents MessagePanel As System.Windows.Forms.Panel
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox

End Class
