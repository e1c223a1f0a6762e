<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ClientList
    Inherits DialogBaseBase

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ClientList))
        Me._searchComboBox = New System.Windows.Forms.ComboBox()
        Me._findButton = New System.Windows.Forms.Button()
        Me._clearButton = New System.Windows.Forms.Button()
        Me._newClientButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._companyNameFlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me._companyNameFlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_searchComboBox
        '
        Me._searchComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._searchComboBox.FormattingEnabled = True
        Me._searchComboBox.Location = New System.Drawing.Point(12, 13)
        Me._searchComboBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._searchComboBox.Name = "_searchComboBox"
        Me._searchComboBox.Size = New System.Drawing.Size(145, 23)
        Me._searchComboBox.TabIndex = 0
        '
        '_findButton
        '
        Me._findButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._findButton.Location = New System.Drawing.Point(163, 13)
        Me._findButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._findButton.Name = "_findButton"
        Me._findButton.Size = New System.Drawing.Size(75, 23)
        Me._findButton.TabIndex = 1
        Me._findButton.Tag = "D0043F0001"
        Me._findButton.Text = "Find"
        Me._findButton.UseVisualStyleBackColor = True
        '
        '_clearButton
        '
        Me._clearButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._clearButton.Location = New System.Drawing.Point(244, 13)
        Me._clearButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._clearButton.Name = "_clearButton"
        Me._clearButton.Size = New System.Drawing.Size(75, 23)
        Me._clearButton.TabIndex = 2
        Me._clearButton.Tag = "D0043F0002"
        Me._clearButton.Text = "Clear"
        Me._clearButton.UseVisualStyleBackColor = True
        '
        '_newClientButton
        '
        Me._newClientButton.Location = New System.Drawing.Point(12, 425)
        Me._newClientButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._newClientButton.Name = "_newClientButton"
        Me._newClientButton.Size = New System.Drawing.Size(75, 23)
        Me._newClientButton.TabIndex = 4
        Me._newClientButton.Tag = "D0043F0004"
        Me._newClientButton.Text = "New Client"
        Me._newClientButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Location = New System.Drawing.Point(163, 425)
        Me._okButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 5
        Me._okButton.Tag = "D0043F0005"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        '_cancelButton
        '
        Me._cancelButton.Location = New System.Drawing.Point(244, 425)
        Me._cancelButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(75, 23)
        Me._cancelButton.TabIndex = 6
        Me._cancelButton.Tag = "D0043F0006"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_companyNameFlexGrid
        '
        Me._companyNameFlexGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._companyNameFlexGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me._companyNameFlexGrid.ColumnInfo = resources.GetString("_companyNameFlexGrid.ColumnInfo")
        Me._companyNameFlexGrid.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._companyNameFlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._companyNameFlexGrid.Location = New System.Drawing.Point(12, 43)
        Me._companyNameFlexGrid.Name = "_companyNameFlexGrid"
        Me._companyNameFlexGrid.Rows.Count = 2
        Me._companyNameFlexGrid.Rows.DefaultSize = 18
        Me._companyNameFlexGrid.Size = New System.Drawing.Size(307, 365)
        Me._companyNameFlexGrid.StyleInfo = resources.GetString("_companyNameFlexGrid.StyleInfo")
        Me._companyNameFlexGrid.TabIndex = 7
        '
        'ClientList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(331, 458)
        Me.Controls.Add(Me._companyNameFlexGrid)
        Me.Controls.Add(Me._cancelButton)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._newClientButton)
        Me.Controls.Add(Me._clearButton)
        Me.Controls.Add(Me._findButton)
        Me.Controls.Add(Me._searchComboBox)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ClientList"
        Me.Text = "Client List"
        CType(Me._companyNameFlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _searchComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _findButton As System.Windows.Forms.Button
    Friend WithEvents _clearButton As System.Windows.Forms.Button
    Friend WithEvents _newClientButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _companyNameFlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
End Class
