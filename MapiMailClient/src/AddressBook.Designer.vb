<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddressBook
    Inherits VALVIRIO.SystemDrawing.Model.DialogBaseBase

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
        Me.addressGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.toButton = New System.Windows.Forms.Button
        Me.toTextBox = New System.Windows.Forms.TextBox
        Me.ccButton = New System.Windows.Forms.Button
        Me.ccTextBox = New System.Windows.Forms.TextBox
        Me.bccTextBox = New System.Windows.Forms.TextBox
        Me.bccButton = New System.Windows.Forms.Button
        Me._okButton = New System.Windows.Forms.Button
        Me._cancelButton = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        CType(Me.addressGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'addressGrid
        '
        Me.addressGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.addressGrid.AllowEditing = False
        Me.addressGrid.ColumnInfo = "4,1,0,0,0,90,Columns:1{Width:200;Caption:""Name"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{Width:200;Caption:""Display Name"";}" & Global.Microsoft.VisualBasic.ChrW(9) & "3{Width:200;Caption:""E-mail Address"";}" & Global.Microsoft.VisualBasic.ChrW(9) & ""
        Me.addressGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.addressGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.addressGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.addressGrid.Location = New System.Drawing.Point(10, 10)
        Me.addressGrid.Name = "addressGrid"
        Me.addressGrid.Rows.DefaultSize = 18
        Me.addressGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.addressGrid.ShowCellLabels = True
        Me.addressGrid.Size = New System.Drawing.Size(654, 256)
        Me.addressGrid.TabIndex = 0
        '
        'toButton
        '
        Me.toButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.toButton.Location = New System.Drawing.Point(10, 17)
        Me.toButton.Margin = New System.Windows.Forms.Padding(2, 5, 2, 5)
        Me.toButton.Name = "toButton"
        Me.toButton.Size = New System.Drawing.Size(80, 23)
        Me.toButton.TabIndex = 1
        Me.toButton.Tag = "D0118F0004"
        Me.toButton.Text = "To ->"
        Me.toButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.toButton.UseVisualStyleBackColor = True
        '
        'toTextBox
        '
        Me.toTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.toTextBox.Location = New System.Drawing.Point(99, 18)
        Me.toTextBox.Margin = New System.Windows.Forms.Padding(2, 6, 2, 6)
        Me.toTextBox.MaxLength = 255
        Me.toTextBox.Name = "toTextBox"
        Me.toTextBox.Size = New System.Drawing.Size(565, 21)
        Me.toTextBox.TabIndex = 2
        '
        'ccButton
        '
        Me.ccButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ccButton.Location = New System.Drawing.Point(10, 51)
        Me.ccButton.Margin = New System.Windows.Forms.Padding(2, 5, 2, 5)
        Me.ccButton.Name = "ccButton"
        Me.ccButton.Size = New System.Drawing.Size(80, 23)
        Me.ccButton.TabIndex = 3
        Me.ccButton.Tag = "D0118F0005"
        Me.ccButton.Text = "CC ->"
        Me.ccButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ccButton.UseVisualStyleBackColor = True
        '
        'ccTextBox
        '
        Me.ccTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ccTextBox.Location = New System.Drawing.Point(99, 51)
        Me.ccTextBox.Margin = New System.Windows.Forms.Padding(2, 6, 2, 6)
        Me.ccTextBox.MaxLength = 255
        Me.ccTextBox.Name = "ccTextBox"
        Me.ccTextBox.Size = New System.Drawing.Size(565, 21)
        Me.ccTextBox.TabIndex = 4
        '
        'bccTextBox
        '
        Me.bccTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bccTextBox.Location = New System.Drawing.Point(99, 84)
        Me.bccTextBox.Margin = New System.Windows.Forms.Padding(2, 6, 2, 6)
        Me.bccTextBox.MaxLength = 255
        Me.bccTextBox.Name = "bccTextBox"
        Me.bccTextBox.Size = New System.Drawing.Size(565, 21)
        Me.bccTextBox.TabIndex = 6
        '
        'bccButton
        '
        Me.bccButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bccButton.Location = New System.Drawing.Point(10, 84)
        Me.bccButton.Margin = New System.Windows.Forms.Padding(2, 5, 2, 5)
        Me.bccButton.Name = "bccButton"
        Me.bccButton.Size = New System.Drawing.Size(80, 23)
        Me.bccButton.TabIndex = 5
        Me.bccButton.Tag = "D0118F0006"
        Me.bccButton.Text = "BCC ->"
        Me.bccButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.bccButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._okButton.Location = New System.Drawing.Point(507, 120)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 7
        Me._okButton.Tag = "D0045F0036"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._cancelButton.Location = New System.Drawing.Point(588, 120)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 8
        Me._cancelButton.Tag = "D0045F0037"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.toTextBox)
        Me.Panel2.Controls.Add(Me.bccTextBox)
        Me.Panel2.Controls.Add(Me._okButton)
        Me.Panel2.Controls.Add(Me.ccTextBox)
        Me.Panel2.Controls.Add(Me.toButton)
        Me.Panel2.Controls.Add(Me.bccButton)
        Me.Panel2.Controls.Add(Me._cancelButton)
        Me.Panel2.Controls.Add(Me.ccButton)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 266)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(674, 155)
        Me.Panel2.TabIndex = 10
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.addressGrid)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(10, 10, 10, 0)
        Me.Panel1.Size = New System.Drawing.Size(674, 266)
        Me.Panel1.TabIndex = 11
        '
        'AddressBook
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(674, 421)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(690, 460)
        Me.Name = "AddressBook"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "D0118F0000"
        Me.Text = "Address Book"
        CType(Me.addressGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents addressGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents toButton As System.Windows.Forms.Button
    Private WithEvents toTextBox As System.Windows.Forms.TextBox
    Private WithEvents ccButton As System.Windows.Forms.Button
    Private WithEvents ccTextBox As System.Windows.Forms.TextBox
    Private WithEvents bccTextBox As System.Windows.Forms.TextBox
    Private WithEvents bccButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
