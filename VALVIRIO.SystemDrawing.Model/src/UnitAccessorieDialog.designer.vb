<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UnitAccessorieDialog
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UnitAccessorieDialog))
        Me._toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me._gridPanel = New System.Windows.Forms.Panel()
        Me._accGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._topPanel = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me._cn80ComboBox = New System.Windows.Forms.ComboBox()
        Me._cn73ComboBox = New System.Windows.Forms.ComboBox()
        Me._cn70ComboBox = New System.Windows.Forms.ComboBox()
        Me._cn60ComboBox = New System.Windows.Forms.ComboBox()
        Me._cn32ComboBox = New System.Windows.Forms.ComboBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me._cn61ComboBox = New System.Windows.Forms.ComboBox()
        Me._optionsPanel = New System.Windows.Forms.Panel()
        Me._optionsGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._bottomPanel = New System.Windows.Forms.Panel()
        Me._cancelButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        Me._gridPanel.SuspendLayout()
        CType(Me._accGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._topPanel.SuspendLayout()
        Me._optionsPanel.SuspendLayout()
        Me._bottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        '_gridPanel
        '
        Me._gridPanel.Controls.Add(Me._accGrid)
        Me._gridPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._gridPanel.Location = New System.Drawing.Point(0, 146)
        Me._gridPanel.Name = "_gridPanel"
        Me._gridPanel.Padding = New System.Windows.Forms.Padding(1)
        Me._gridPanel.Size = New System.Drawing.Size(784, 226)
        Me._gridPanel.TabIndex = 2
        '
        '_accGrid
        '
        Me._accGrid.ColumnInfo = resources.GetString("_accGrid.ColumnInfo")
        Me._accGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._accGrid.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._accGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._accGrid.Location = New System.Drawing.Point(1, 1)
        Me._accGrid.Name = "_accGrid"
        Me._accGrid.Rows.Count = 2
        Me._accGrid.Rows.DefaultSize = 19
        Me._accGrid.Size = New System.Drawing.Size(782, 224)
        Me._accGrid.TabIndex = 1
        '
        '_topPanel
        '
        Me._topPanel.AutoScroll = True
        Me._topPanel.Controls.Add(Me.Label7)
        Me._topPanel.Controls.Add(Me.Label53)
        Me._topPanel.Controls.Add(Me.Label54)
        Me._topPanel.Controls.Add(Me.Label55)
        Me._topPanel.Controls.Add(Me.Label56)
        Me._topPanel.Controls.Add(Me._cn80ComboBox)
        Me._topPanel.Controls.Add(Me._cn73ComboBox)
        Me._topPanel.Controls.Add(Me._cn70ComboBox)
        Me._topPanel.Controls.Add(Me._cn60ComboBox)
        Me._topPanel.Controls.Add(Me._cn32ComboBox)
        Me._topPanel.Controls.Add(Me.Label57)
        Me._topPanel.Controls.Add(Me._cn61ComboBox)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._topPanel.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._topPanel.Location = New System.Drawing.Point(0, 0)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Size = New System.Drawing.Size(784, 146)
        Me._topPanel.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(390, 93)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(86, 14)
        Me.Label7.TabIndex = 25
        Me.Label7.Tag = "D0020F0108"
        Me.Label7.Text = "CN80 Connector"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.Location = New System.Drawing.Point(14, 93)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(86, 14)
        Me.Label53.TabIndex = 24
        Me.Label53.Tag = "D0020F0107"
        Me.Label53.Text = "CN73 Connector"
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.Location = New System.Drawing.Point(390, 51)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(86, 14)
        Me.Label54.TabIndex = 23
        Me.Label54.Tag = "D0020F0106"
        Me.Label54.Text = "CN70 Connector"
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label55.Location = New System.Drawing.Point(14, 51)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(86, 14)
        Me.Label55.TabIndex = 22
        Me.Label55.Tag = "D0020F0105"
        Me.Label55.Text = "CN60 Connector"
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.Location = New System.Drawing.Point(390, 9)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(86, 14)
        Me.Label56.TabIndex = 21
        Me.Label56.Tag = "D0020F0104"
        Me.Label56.Text = "CN32 Connector"
        '
        '_cn80ComboBox
        '
        Me._cn80ComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cn80ComboBox.FormattingEnabled = True
        Me._cn80ComboBox.Location = New System.Drawing.Point(393, 109)
        Me._cn80ComboBox.Name = "_cn80ComboBox"
        Me._cn80ComboBox.Size = New System.Drawing.Size(350, 22)
        Me._cn80ComboBox.TabIndex = 20
        '
        '_cn73ComboBox
        '
        Me._cn73ComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cn73ComboBox.FormattingEnabled = True
        Me._cn73ComboBox.Location = New System.Drawing.Point(17, 109)
        Me._cn73ComboBox.Name = "_cn73ComboBox"
        Me._cn73ComboBox.Size = New System.Drawing.Size(350, 22)
        Me._cn73ComboBox.TabIndex = 19
        '
        '_cn70ComboBox
        '
        Me._cn70ComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cn70ComboBox.FormattingEnabled = True
        Me._cn70ComboBox.Location = New System.Drawing.Point(393, 66)
        Me._cn70ComboBox.Name = "_cn70ComboBox"
        Me._cn70ComboBox.Size = New System.Drawing.Size(350, 22)
        Me._cn70ComboBox.TabIndex = 18
        '
        '_cn60ComboBox
        '
        Me._cn60ComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cn60ComboBox.FormattingEnabled = True
        Me._cn60ComboBox.Location = New System.Drawing.Point(17, 66)
        Me._cn60ComboBox.Name = "_cn60ComboBox"
        Me._cn60ComboBox.Size = New System.Drawing.Size(350, 22)
        Me._cn60ComboBox.TabIndex = 17
        '
        '_cn32ComboBox
        '
        Me._cn32ComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cn32ComboBox.FormattingEnabled = True
        Me._cn32ComboBox.Location = New System.Drawing.Point(393, 24)
        Me._cn32ComboBox.Name = "_cn32ComboBox"
        Me._cn32ComboBox.Size = New System.Drawing.Size(350, 22)
        Me._cn32ComboBox.TabIndex = 16
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label57.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label57.Location = New System.Drawing.Point(14, 9)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(86, 14)
        Me.Label57.TabIndex = 15
        Me.Label57.Tag = "D0020F0103"
        Me.Label57.Text = "CN61 Connector"
        '
        '_cn61ComboBox
        '
        Me._cn61ComboBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cn61ComboBox.FormattingEnabled = True
        Me._cn61ComboBox.Location = New System.Drawing.Point(17, 24)
        Me._cn61ComboBox.Name = "_cn61ComboBox"
        Me._cn61ComboBox.Size = New System.Drawing.Size(350, 22)
        Me._cn61ComboBox.TabIndex = 14
        '
        '_optionsPanel
        '
        Me._optionsPanel.Controls.Add(Me._optionsGrid)
        Me._optionsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._optionsPanel.Location = New System.Drawing.Point(0, 308)
        Me._optionsPanel.Name = "_optionsPanel"
        Me._optionsPanel.Padding = New System.Windows.Forms.Padding(1)
        Me._optionsPanel.Size = New System.Drawing.Size(784, 64)
        Me._optionsPanel.TabIndex = 3
        '
        '_optionsGrid
        '
        Me._optionsGrid.ColumnInfo = resources.GetString("_optionsGrid.ColumnInfo")
        Me._optionsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._optionsGrid.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optionsGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._optionsGrid.Location = New System.Drawing.Point(1, 1)
        Me._optionsGrid.Name = "_optionsGrid"
        Me._optionsGrid.Rows.Count = 2
        Me._optionsGrid.Rows.DefaultSize = 19
        Me._optionsGrid.Size = New System.Drawing.Size(782, 224)
        Me._optionsGrid.TabIndex = 1
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._cancelButton)
        Me._bottomPanel.Controls.Add(Me._okButton)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(0, 372)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(784, 30)
        Me._bottomPanel.TabIndex = 0
        '
        '_cancelButton
        '
        Me._cancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cancelButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cancelButton.Location = New System.Drawing.Point(692, 4)
        Me._cancelButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._cancelButton.Name = "_cancelButton"
        Me._cancelButton.Size = New System.Drawing.Size(80, 22)
        Me._cancelButton.TabIndex = 3
        Me._cancelButton.Tag = "D0011F0000"
        Me._cancelButton.Text = "Cancel"
        Me._cancelButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._okButton.Location = New System.Drawing.Point(606, 4)
        Me._okButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(80, 22)
        Me._okButton.TabIndex = 2
        Me._okButton.Tag = "D0010F0007"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        'UnitAccessorieDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._cancelButton
        Me.ClientSize = New System.Drawing.Size(784, 402)
        Me.Controls.Add(Me._gridPanel)
        Me.Controls.Add(Me._topPanel)
        Me.Controls.Add(Me._optionsPanel)
        Me.Controls.Add(Me._bottomPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(800, 440)
        Me.Name = "UnitAccessorieDialog"
        Me.Tag = "D0084F0000"
        Me.Text = "Indoor Unit Accessories"
        Me._gridPanel.ResumeLayout(False)
        CType(Me._accGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._topPanel.ResumeLayout(False)
        Me._topPanel.PerformLayout()
        Me._optionsPanel.ResumeLayout(False)
        Me._optionsPanel.PerformLayout()
        Me._bottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _topPanel As System.Windows.Forms.Panel
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _gridPanel As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents _cn80ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _cn73ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _cn70ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _cn60ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _cn32ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents _cn61ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _accGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _toolTip As System.Windows.Forms.ToolTip
    Friend WithEvents _optionsPanel As System.Windows.Forms.Panel
    Friend WithEvents _optionsGrid As C1.Win.C1FlexGrid.C1FlexGrid
End Class
