Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class printItemEditDialog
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(printItemEditDialog))
        Me.workImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.popupContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.popupDeleteMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.newItemToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.removeItemToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.sizeToolStripComboBox = New System.Windows.Forms.ToolStripComboBox
        Me.propertyToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.movePrevToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.moveNextToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.zoomToolStripLabel = New System.Windows.Forms.ToolStripLabel
        Me.zoomToolStripComboBox = New System.Windows.Forms.ToolStripComboBox
        Me.containerPanel = New System.Windows.Forms.Panel
        Me.itemGraphSplitContainer = New System.Windows.Forms.SplitContainer
        Me.printItemTreeView = New System.Windows.Forms.TreeView
        Me.toolBoxLabel = New System.Windows.Forms.Label
        Me.graphSystemSplitContainer = New System.Windows.Forms.SplitContainer
        Me.sdoPictureBox = New System.Windows.Forms.PictureBox
        Me.systemTreeView = New System.Windows.Forms.TreeView
        Me.Label2 = New System.Windows.Forms.Label
        Me.closeButton = New System.Windows.Forms.Button
        Me.popupContextMenuStrip.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.containerPanel.SuspendLayout()
        CType(Me.itemGraphSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.itemGraphSplitContainer.Panel1.SuspendLayout()
        Me.itemGraphSplitContainer.Panel2.SuspendLayout()
        Me.itemGraphSplitContainer.SuspendLayout()
        CType(Me.graphSystemSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.graphSystemSplitContainer.Panel1.SuspendLayout()
        Me.graphSystemSplitContainer.Panel2.SuspendLayout()
        Me.graphSystemSplitContainer.SuspendLayout()
        CType(Me.sdoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'workImageList
        '
        Me.workImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.workImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.workImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'popupContextMenuStrip
        '
        Me.popupContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.popupDeleteMenuItem})
        Me.popupContextMenuStrip.Name = "popupContextMenuStrip"
        Me.popupContextMenuStrip.Size = New System.Drawing.Size(115, 26)
        '
        'popupDeleteMenuItem
        '
        Me.popupDeleteMenuItem.Image = CType(resources.GetObject("popupDeleteMenuItem.Image"), System.Drawing.Image)
        Me.popupDeleteMenuItem.Name = "popupDeleteMenuItem"
        Me.popupDeleteMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.popupDeleteMenuItem.Tag = "D0001F0037"
        Me.popupDeleteMenuItem.Text = "削除(&D)"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(2, 483)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(336, 15)
        Me.Label1.TabIndex = 1
        Me.Label1.Tag = "D0051F0003"
        Me.Label1.Text = "※印刷項目を追加し、印刷項目に追加するシステム図を選択します。"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.newItemToolStripButton, Me.removeItemToolStripButton, Me.ToolStripSeparator1, Me.ToolStripLabel1, Me.sizeToolStripComboBox, Me.propertyToolStripButton, Me.ToolStripSeparator3, Me.movePrevToolStripButton, Me.moveNextToolStripButton, Me.ToolStripSeparator2, Me.zoomToolStripLabel, Me.zoomToolStripComboBox})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(747, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'newItemToolStripButton
        '
        Me.newItemToolStripButton.Image = CType(resources.GetObject("newItemToolStripButton.Image"), System.Drawing.Image)
        Me.newItemToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.newItemToolStripButton.Name = "newItemToolStripButton"
        Me.newItemToolStripButton.Size = New System.Drawing.Size(51, 22)
        Me.newItemToolStripButton.Tag = "D0001F0018"
        Me.newItemToolStripButton.Text = "New"
        Me.newItemToolStripButton.ToolTipText = "New"
        '
        'removeItemToolStripButton
        '
        Me.removeItemToolStripButton.Image = CType(resources.GetObject("removeItemToolStripButton.Image"), System.Drawing.Image)
        Me.removeItemToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.removeItemToolStripButton.Name = "removeItemToolStripButton"
        Me.removeItemToolStripButton.Size = New System.Drawing.Size(69, 22)
        Me.removeItemToolStripButton.Tag = "D0005F0093"
        Me.removeItemToolStripButton.Text = "Remove"
        Me.removeItemToolStripButton.ToolTipText = "Remove"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(85, 22)
        Me.ToolStripLabel1.Tag = "D0051F0001"
        Me.ToolStripLabel1.Text = "系統図の大きさ:"
        Me.ToolStripLabel1.Visible = False
        '
        'sizeToolStripComboBox
        '
        Me.sizeToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.sizeToolStripComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.sizeToolStripComboBox.Name = "sizeToolStripComboBox"
        Me.sizeToolStripComboBox.Size = New System.Drawing.Size(75, 25)
        Me.sizeToolStripComboBox.Visible = False
        '
        'propertyToolStripButton
        '
        Me.propertyToolStripButton.Image = My.Resources.Properties
        Me.propertyToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.propertyToolStripButton.Name = "propertyToolStripButton"
        Me.propertyToolStripButton.Size = New System.Drawing.Size(80, 22)
        Me.propertyToolStripButton.Tag = "D0001F0053"
        Me.propertyToolStripButton.Text = "Properties"
        Me.propertyToolStripButton.ToolTipText = "Properties"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator3.Visible = False
        '
        'movePrevToolStripButton
        '
        Me.movePrevToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.movePrevToolStripButton.Image = My.Resources.MoveUp
        Me.movePrevToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.movePrevToolStripButton.Name = "movePrevToolStripButton"
        Me.movePrevToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.movePrevToolStripButton.Text = "ToolStripButton3"
        Me.movePrevToolStripButton.ToolTipText = "上へ移動"
        Me.movePrevToolStripButton.Visible = False
        '
        'moveNextToolStripButton
        '
        Me.moveNextToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.moveNextToolStripButton.Image = My.Resources.MoveDown
        Me.moveNextToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.moveNextToolStripButton.Name = "moveNextToolStripButton"
        Me.moveNextToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.moveNextToolStripButton.Text = "ToolStripButton4"
        Me.moveNextToolStripButton.ToolTipText = "下へ移動"
        Me.moveNextToolStripButton.Visible = False
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'zoomToolStripLabel
        '
        Me.zoomToolStripLabel.Name = "zoomToolStripLabel"
        Me.zoomToolStripLabel.Size = New System.Drawing.Size(36, 22)
        Me.zoomToolStripLabel.Tag = "D0051F0002"
        Me.zoomToolStripLabel.Text = "ズーム:"
        '
        'zoomToolStripComboBox
        '
        Me.zoomToolStripComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.zoomToolStripComboBox.Name = "zoomToolStripComboBox"
        Me.zoomToolStripComboBox.Size = New System.Drawing.Size(75, 25)
        '
        'containerPanel
        '
        Me.containerPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.containerPanel.Controls.Add(Me.itemGraphSplitContainer)
        Me.containerPanel.Location = New System.Drawing.Point(0, 25)
        Me.containerPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.containerPanel.Name = "containerPanel"
        Me.containerPanel.Size = New System.Drawing.Size(747, 444)
        Me.containerPanel.TabIndex = 0
        '
        'itemGraphSplitContainer
        '
        Me.itemGraphSplitContainer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.itemGraphSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.itemGraphSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.itemGraphSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.itemGraphSplitContainer.Name = "itemGraphSplitContainer"
        '
        'itemGraphSplitContainer.Panel1
        '
        Me.itemGraphSplitContainer.Panel1.Controls.Add(Me.printItemTreeView)
        Me.itemGraphSplitContainer.Panel1.Controls.Add(Me.toolBoxLabel)
        '
        'itemGraphSplitContainer.Panel2
        '
        Me.itemGraphSplitContainer.Panel2.Controls.Add(Me.graphSystemSplitContainer)
        Me.itemGraphSplitContainer.Size = New System.Drawing.Size(747, 444)
        Me.itemGraphSplitContainer.SplitterDistance = 139
        Me.itemGraphSplitContainer.TabIndex = 1
        '
        'printItemTreeView
        '
        Me.printItemTreeView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.printItemTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.printItemTreeView.HideSelection = False
        Me.printItemTreeView.Indent = 14
        Me.printItemTreeView.Location = New System.Drawing.Point(0, 15)
        Me.printItemTreeView.Name = "printItemTreeView"
        Me.printItemTreeView.ShowPlusMinus = False
        Me.printItemTreeView.ShowRootLines = False
        Me.printItemTreeView.Size = New System.Drawing.Size(135, 425)
        Me.printItemTreeView.TabIndex = 1
        '
        'toolBoxLabel
        '
        Me.toolBoxLabel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.toolBoxLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.toolBoxLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.toolBoxLabel.Location = New System.Drawing.Point(0, 0)
        Me.toolBoxLabel.Name = "toolBoxLabel"
        Me.toolBoxLabel.Size = New System.Drawing.Size(135, 15)
        Me.toolBoxLabel.TabIndex = 0
        Me.toolBoxLabel.Tag = "D0051F0005"
        Me.toolBoxLabel.Text = "印刷項目"
        Me.toolBoxLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'graphSystemSplitContainer
        '
        Me.graphSystemSplitContainer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.graphSystemSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.graphSystemSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.graphSystemSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.graphSystemSplitContainer.Name = "graphSystemSplitContainer"
        '
        'graphSystemSplitContainer.Panel1
        '
        Me.graphSystemSplitContainer.Panel1.Controls.Add(Me.sdoPictureBox)
        '
        'graphSystemSplitContainer.Panel2
        '
        Me.graphSystemSplitContainer.Panel2.Controls.Add(Me.systemTreeView)
        Me.graphSystemSplitContainer.Panel2.Controls.Add(Me.Label2)
        Me.graphSystemSplitContainer.Size = New System.Drawing.Size(604, 444)
        Me.graphSystemSplitContainer.SplitterDistance = 399
        Me.graphSystemSplitContainer.TabIndex = 0
        '
        'sdoPictureBox
        '
        Me.sdoPictureBox.BackColor = System.Drawing.SystemColors.Info
        Me.sdoPictureBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sdoPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.sdoPictureBox.Name = "sdoPictureBox"
        Me.sdoPictureBox.Size = New System.Drawing.Size(395, 440)
        Me.sdoPictureBox.TabIndex = 0
        Me.sdoPictureBox.TabStop = False
        '
        'systemTreeView
        '
        Me.systemTreeView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.systemTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.systemTreeView.HideSelection = False
        Me.systemTreeView.Indent = 14
        Me.systemTreeView.Location = New System.Drawing.Point(0, 15)
        Me.systemTreeView.Name = "systemTreeView"
        Me.systemTreeView.ShowPlusMinus = False
        Me.systemTreeView.ShowRootLines = False
        Me.systemTreeView.Size = New System.Drawing.Size(197, 425)
        Me.systemTreeView.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(197, 15)
        Me.Label2.TabIndex = 0
        Me.Label2.Tag = "D0051F0006"
        Me.Label2.Text = "系統図"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'closeButton
        '
        Me.closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.closeButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.closeButton.Location = New System.Drawing.Point(637, 475)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(98, 30)
        Me.closeButton.TabIndex = 2
        Me.closeButton.Tag = "D0051F0004"
        Me.closeButton.Text = "閉じる"
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'printItemEditDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(747, 513)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.containerPanel)
        Me.Controls.Add(Me.closeButton)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "printItemEditDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create multiple system diagram"
        Me.popupContextMenuStrip.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.containerPanel.ResumeLayout(False)
        Me.itemGraphSplitContainer.Panel1.ResumeLayout(False)
        Me.itemGraphSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.itemGraphSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.itemGraphSplitContainer.ResumeLayout(False)
        Me.graphSystemSplitContainer.Panel1.ResumeLayout(False)
        Me.graphSystemSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.graphSystemSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.graphSystemSplitContainer.ResumeLayout(False)
        CType(Me.sdoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents containerPanel As System.Windows.Forms.Panel
    Friend WithEvents itemGraphSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents graphSystemSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents sdoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents workImageList As System.Windows.Forms.ImageList
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents newItemToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents removeItemToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents movePrevToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents moveNextToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents zoomToolStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents zoomToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents popupContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents popupDeleteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents propertyToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents printItemTreeView As System.Windows.Forms.TreeView
    Friend WithEvents toolBoxLabel As System.Windows.Forms.Label
    Friend WithEvents systemTreeView As System.Windows.Forms.TreeView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents sizeToolStripComboBox As System.Windows.Forms.ToolStripComboBox
End Class
