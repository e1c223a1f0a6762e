<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UnitSettingConfigDummy
    Inherits System.Windows.Forms.Form

    'Form は dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._closeButton = New System.Windows.Forms.Button()
        Me.UnitSettiong = New VALVIRIO.SystemDrawing.Model.UnitSettiongControl()
        Me.SuspendLayout()
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.Location = New System.Drawing.Point(384, 412)
        Me._closeButton.Margin = New System.Windows.Forms.Padding(0)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(75, 23)
        Me._closeButton.TabIndex = 1
        Me._closeButton.Text = "Close"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        'UnitSettiong
        '
        Me.UnitSettiong.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UnitSettiong.Location = New System.Drawing.Point(12, 12)
        Me.UnitSettiong.Name = "UnitSettiong"
        Me.UnitSettiong.Size = New System.Drawing.Size(444, 390)
        Me.UnitSettiong.TabIndex = 0
        '
        'UnitSettingConfigDummy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(468, 444)
        Me.Controls.Add(Me._closeButton)
        Me.Controls.Add(Me.UnitSettiong)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UnitSettingConfigDummy"
        Me.Text = "UnitSettingConfigDummy"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents UnitSettiong As UnitSettiongControl
    Friend WithEvents _closeButton As System.Windows.Forms.Button
End Class
