<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SofteningFactorList
    Inherits DialogBaseBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SofteningFactorList))
        Me._closeButton = New System.Windows.Forms.Button()
        Me.C1DockingTab = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage = New C1.Win.C1Command.C1DockingTabPage()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._resetAllButton = New System.Windows.Forms.Button()
        Me._ouC1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._liftIUHeatSpecialFactorNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._liftIUHeatSpecialFactorLabel = New System.Windows.Forms.Label()
        Me._liftIUCoolSpecialFactorNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._liftIUCoolSpecialFactorLabel = New System.Windows.Forms.Label()
        Me._tempOUHeatSpecialFactorNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._tempOUHeatSpecialFactorLabel = New System.Windows.Forms.Label()
        Me._tempOUCoolSpecialFactorNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._tempOUCoolSpecialFactorLabel = New System.Windows.Forms.Label()
        Me._tempIUHeatSpecialFactorNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._tempIUHeatSpecialFactorLabel = New System.Windows.Forms.Label()
        Me._tempIUCoolSpecialFactorNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me._tempIUCoolSpecialFactorLabel = New System.Windows.Forms.Label()
        Me._editListC1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._debugButton = New System.Windows.Forms.Button()
        Me._okButton = New System.Windows.Forms.Button()
        CType(Me.C1DockingTab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTab.SuspendLayout()
        Me.C1DockingTabPage.SuspendLayout()
        CType(Me._ouC1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._liftIUHeatSpecialFactorNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._liftIUCoolSpecialFactorNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._tempOUHeatSpecialFactorNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._tempOUCoolSpecialFactorNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._tempIUHeatSpecialFactorNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._tempIUCoolSpecialFactorNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._editListC1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_closeButton
        '
        Me._closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._closeButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._closeButton.Location = New System.Drawing.Point(1282, 604)
        Me._closeButton.Margin = New System.Windows.Forms.Padding(3, 4, 0, 0)
        Me._closeButton.Name = "_closeButton"
        Me._closeButton.Size = New System.Drawing.Size(87, 29)
        Me._closeButton.TabIndex = 103
        Me._closeButton.Tag = "D0019F0053"
        Me._closeButton.Text = "Cancel"
        Me._closeButton.UseVisualStyleBackColor = True
        '
        'C1DockingTab
        '
        Me.C1DockingTab.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.C1DockingTab.Controls.Add(Me.C1DockingTabPage)
        Me.C1DockingTab.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.C1DockingTab.Location = New System.Drawing.Point(10, 5)
        Me.C1DockingTab.Margin = New System.Windows.Forms.Padding(0)
        Me.C1DockingTab.Name = "C1DockingTab"
        Me.C1DockingTab.ShowTabList = True
        Me.C1DockingTab.Size = New System.Drawing.Size(1359, 584)
        Me.C1DockingTab.TabIndex = 0
        Me.C1DockingTab.TabsSpacing = 0
        '
        'C1DockingTabPage
        '
        Me.C1DockingTabPage.Controls.Add(Me.Label4)
        Me.C1DockingTabPage.Controls.Add(Me.Label5)
        Me.C1DockingTabPage.Controls.Add(Me.Label6)
        Me.C1DockingTabPage.Controls.Add(Me.Label3)
        Me.C1DockingTabPage.Controls.Add(Me.Label2)
        Me.C1DockingTabPage.Controls.Add(Me.Label1)
        Me.C1DockingTabPage.Controls.Add(Me._resetAllButton)
        Me.C1DockingTabPage.Controls.Add(Me._ouC1FlexGrid)
        Me.C1DockingTabPage.Controls.Add(Me._liftIUHeatSpecialFactorNumericUpDown)
        Me.C1DockingTabPage.Controls.Add(Me._liftIUHeatSpecialFactorLabel)
        Me.C1DockingTabPage.Controls.Add(Me._liftIUCoolSpecialFactorNumericUpDown)
        Me.C1DockingTabPage.Controls.Add(Me._liftIUCoolSpecialFactorLabel)
        Me.C1DockingTabPage.Controls.Add(Me._tempOUHeatSpecialFactorNumericUpDown)
        Me.C1DockingTabPage.Controls.Add(Me._tempOUHeatSpecialFactorLabel)
        Me.C1DockingTabPage.Controls.Add(Me._tempOUCoolSpecialFactorNumericUpDown)
        Me.C1DockingTabPage.Controls.Add(Me._tempOUCoolSpecialFactorLabel)
        Me.C1DockingTabPage.Controls.Add(Me._tempIUHeatSpecialFactorNumericUpDown)
        Me.C1DockingTabPage.Controls.Add(Me._tempIUHeatSpecialFactorLabel)
        Me.C1DockingTabPage.Controls.Add(Me._tempIUCoolSpecialFactorNumericUpDown)
        Me.C1DockingTabPage.Controls.Add(Me._tempIUCoolSpecialFactorLabel)
        Me.C1DockingTabPage.Controls.Add(Me._editListC1FlexGrid)
        Me.C1DockingTabPage.Location = New System.Drawing.Point(1, 25)
        Me.C1DockingTabPage.Name = "C1DockingTabPage"
        Me.C1DockingTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.C1DockingTabPage.Size = New System.Drawing.Size(1357, 558)
        Me.C1DockingTabPage.TabIndex = 0
        Me.C1DockingTabPage.Tag = "D0039F0001"
        Me.C1DockingTabPage.Text = "System1"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(452, 65)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(18, 15)
        Me.Label4.TabIndex = 44
        Me.Label4.Tag = ""
        Me.Label4.Text = "%"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(452, 37)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(18, 15)
        Me.Label5.TabIndex = 43
        Me.Label5.Tag = ""
        Me.Label5.Text = "%"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(452, 12)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(18, 15)
        Me.Label6.TabIndex = 42
        Me.Label6.Tag = ""
        Me.Label6.Text = "%"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(220, 65)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(18, 15)
        Me.Label3.TabIndex = 41
        Me.Label3.Tag = ""
        Me.Label3.Text = "%"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(220, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(18, 15)
        Me.Label2.TabIndex = 40
        Me.Label2.Tag = ""
        Me.Label2.Text = "%"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(220, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(18, 15)
        Me.Label1.TabIndex = 39
        Me.Label1.Tag = ""
        Me.Label1.Text = "%"
        '
        '_resetAllButton
        '
        Me._resetAllButton.Location = New System.Drawing.Point(484, 8)
        Me._resetAllButton.Name = "_resetAllButton"
        Me._resetAllButton.Size = New System.Drawing.Size(87, 22)
        Me._resetAllButton.TabIndex = 7
        Me._resetAllButton.Tag = "D0072F0013"
        Me._resetAllButton.Text = "ResetAll"
        Me._resetAllButton.UseVisualStyleBackColor = True
        '
        '_ouC1FlexGrid
        '
        Me._ouC1FlexGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._ouC1FlexGrid.ColumnInfo = resources.GetString("_ouC1FlexGrid.ColumnInfo")
        Me._ouC1FlexGrid.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._ouC1FlexGrid.Location = New System.Drawing.Point(3, 114)
        Me._ouC1FlexGrid.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._ouC1FlexGrid.Name = "_ouC1FlexGrid"
        Me._ouC1FlexGrid.Rows.Count = 3
        Me._ouC1FlexGrid.Rows.DefaultSize = 18
        Me._ouC1FlexGrid.Rows.Fixed = 3
        Me._ouC1FlexGrid.Size = New System.Drawing.Size(1351, 80)
        Me._ouC1FlexGrid.StyleInfo = resources.GetString("_ouC1FlexGrid.StyleInfo")
        Me._ouC1FlexGrid.TabIndex = 11
        Me._ouC1FlexGrid.UseCompatibleTextRendering = True
        '
        '_liftIUHeatSpecialFactorNumericUpDown
        '
        Me._liftIUHeatSpecialFactorNumericUpDown.Location = New System.Drawing.Point(386, 63)
        Me._liftIUHeatSpecialFactorNumericUpDown.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me._liftIUHeatSpecialFactorNumericUpDown.Name = "_liftIUHeatSpecialFactorNumericUpDown"
        Me._liftIUHeatSpecialFactorNumericUpDown.Size = New System.Drawing.Size(60, 21)
        Me._liftIUHeatSpecialFactorNumericUpDown.TabIndex = 6
        Me._liftIUHeatSpecialFactorNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_liftIUHeatSpecialFactorLabel
        '
        Me._liftIUHeatSpecialFactorLabel.AutoSize = True
        Me._liftIUHeatSpecialFactorLabel.Location = New System.Drawing.Point(247, 65)
        Me._liftIUHeatSpecialFactorLabel.Name = "_liftIUHeatSpecialFactorLabel"
        Me._liftIUHeatSpecialFactorLabel.Size = New System.Drawing.Size(117, 15)
        Me._liftIUHeatSpecialFactorLabel.TabIndex = 38
        Me._liftIUHeatSpecialFactorLabel.Tag = "D0072F0006"
        Me._liftIUHeatSpecialFactorLabel.Text = "Length/Lift - Heating"
        '
        '_liftIUCoolSpecialFactorNumericUpDown
        '
        Me._liftIUCoolSpecialFactorNumericUpDown.Location = New System.Drawing.Point(156, 63)
        Me._liftIUCoolSpecialFactorNumericUpDown.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me._liftIUCoolSpecialFactorNumericUpDown.Name = "_liftIUCoolSpecialFactorNumericUpDown"
        Me._liftIUCoolSpecialFactorNumericUpDown.Size = New System.Drawing.Size(60, 21)
        Me._liftIUCoolSpecialFactorNumericUpDown.TabIndex = 3
        Me._liftIUCoolSpecialFactorNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_liftIUCoolSpecialFactorLabel
        '
        Me._liftIUCoolSpecialFactorLabel.AutoSize = True
        Me._liftIUCoolSpecialFactorLabel.Location = New System.Drawing.Point(9, 65)
        Me._liftIUCoolSpecialFactorLabel.Name = "_liftIUCoolSpecialFactorLabel"
        Me._liftIUCoolSpecialFactorLabel.Size = New System.Drawing.Size(117, 15)
        Me._liftIUCoolSpecialFactorLabel.TabIndex = 32
        Me._liftIUCoolSpecialFactorLabel.Tag = "D0072F0003"
        Me._liftIUCoolSpecialFactorLabel.Text = "Length/Lift - Cooling"
        '
        '_tempOUHeatSpecialFactorNumericUpDown
        '
        Me._tempOUHeatSpecialFactorNumericUpDown.Location = New System.Drawing.Point(386, 35)
        Me._tempOUHeatSpecialFactorNumericUpDown.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me._tempOUHeatSpecialFactorNumericUpDown.Name = "_tempOUHeatSpecialFactorNumericUpDown"
        Me._tempOUHeatSpecialFactorNumericUpDown.Size = New System.Drawing.Size(60, 21)
        Me._tempOUHeatSpecialFactorNumericUpDown.TabIndex = 5
        Me._tempOUHeatSpecialFactorNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_tempOUHeatSpecialFactorLabel
        '
        Me._tempOUHeatSpecialFactorLabel.AutoSize = True
        Me._tempOUHeatSpecialFactorLabel.Location = New System.Drawing.Point(247, 37)
        Me._tempOUHeatSpecialFactorLabel.Name = "_tempOUHeatSpecialFactorLabel"
        Me._tempOUHeatSpecialFactorLabel.Size = New System.Drawing.Size(132, 15)
        Me._tempOUHeatSpecialFactorLabel.TabIndex = 36
        Me._tempOUHeatSpecialFactorLabel.Tag = "D0072F0005"
        Me._tempOUHeatSpecialFactorLabel.Text = "Outdoortemp - Heating"
        '
        '_tempOUCoolSpecialFactorNumericUpDown
        '
        Me._tempOUCoolSpecialFactorNumericUpDown.Location = New System.Drawing.Point(156, 35)
        Me._tempOUCoolSpecialFactorNumericUpDown.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me._tempOUCoolSpecialFactorNumericUpDown.Name = "_tempOUCoolSpecialFactorNumericUpDown"
        Me._tempOUCoolSpecialFactorNumericUpDown.Size = New System.Drawing.Size(60, 21)
        Me._tempOUCoolSpecialFactorNumericUpDown.TabIndex = 2
        Me._tempOUCoolSpecialFactorNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_tempOUCoolSpecialFactorLabel
        '
        Me._tempOUCoolSpecialFactorLabel.AutoSize = True
        Me._tempOUCoolSpecialFactorLabel.Location = New System.Drawing.Point(9, 37)
        Me._tempOUCoolSpecialFactorLabel.Name = "_tempOUCoolSpecialFactorLabel"
        Me._tempOUCoolSpecialFactorLabel.Size = New System.Drawing.Size(132, 15)
        Me._tempOUCoolSpecialFactorLabel.TabIndex = 30
        Me._tempOUCoolSpecialFactorLabel.Tag = "D0072F0002"
        Me._tempOUCoolSpecialFactorLabel.Text = "Outdoortemp - Cooling"
        '
        '_tempIUHeatSpecialFactorNumericUpDown
        '
        Me._tempIUHeatSpecialFactorNumericUpDown.Location = New System.Drawing.Point(386, 8)
        Me._tempIUHeatSpecialFactorNumericUpDown.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me._tempIUHeatSpecialFactorNumericUpDown.Name = "_tempIUHeatSpecialFactorNumericUpDown"
        Me._tempIUHeatSpecialFactorNumericUpDown.Size = New System.Drawing.Size(60, 21)
        Me._tempIUHeatSpecialFactorNumericUpDown.TabIndex = 4
        Me._tempIUHeatSpecialFactorNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_tempIUHeatSpecialFactorLabel
        '
        Me._tempIUHeatSpecialFactorLabel.AutoSize = True
        Me._tempIUHeatSpecialFactorLabel.Location = New System.Drawing.Point(247, 10)
        Me._tempIUHeatSpecialFactorLabel.Name = "_tempIUHeatSpecialFactorLabel"
        Me._tempIUHeatSpecialFactorLabel.Size = New System.Drawing.Size(123, 15)
        Me._tempIUHeatSpecialFactorLabel.TabIndex = 34
        Me._tempIUHeatSpecialFactorLabel.Tag = "D0072F0004"
        Me._tempIUHeatSpecialFactorLabel.Text = "Indoortemp - Heating"
        '
        '_tempIUCoolSpecialFactorNumericUpDown
        '
        Me._tempIUCoolSpecialFactorNumericUpDown.Location = New System.Drawing.Point(156, 8)
        Me._tempIUCoolSpecialFactorNumericUpDown.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me._tempIUCoolSpecialFactorNumericUpDown.Name = "_tempIUCoolSpecialFactorNumericUpDown"
        Me._tempIUCoolSpecialFactorNumericUpDown.Size = New System.Drawing.Size(60, 21)
        Me._tempIUCoolSpecialFactorNumericUpDown.TabIndex = 1
        Me._tempIUCoolSpecialFactorNumericUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_tempIUCoolSpecialFactorLabel
        '
        Me._tempIUCoolSpecialFactorLabel.AutoSize = True
        Me._tempIUCoolSpecialFactorLabel.Location = New System.Drawing.Point(9, 10)
        Me._tempIUCoolSpecialFactorLabel.Name = "_tempIUCoolSpecialFactorLabel"
        Me._tempIUCoolSpecialFactorLabel.Size = New System.Drawing.Size(123, 15)
        Me._tempIUCoolSpecialFactorLabel.TabIndex = 28
        Me._tempIUCoolSpecialFactorLabel.Tag = "D0072F0001"
        Me._tempIUCoolSpecialFactorLabel.Text = "Indoortemp - Cooling"
        '
        '_editListC1FlexGrid
        '
        Me._editListC1FlexGrid.AllowEditing = False
        Me._editListC1FlexGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._editListC1FlexGrid.ColumnInfo = resources.GetString("_editListC1FlexGrid.ColumnInfo")
        Me._editListC1FlexGrid.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._editListC1FlexGrid.Location = New System.Drawing.Point(3, 214)
        Me._editListC1FlexGrid.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._editListC1FlexGrid.Name = "_editListC1FlexGrid"
        Me._editListC1FlexGrid.Rows.Count = 3
        Me._editListC1FlexGrid.Rows.DefaultSize = 18
        Me._editListC1FlexGrid.Rows.Fixed = 3
        Me._editListC1FlexGrid.Size = New System.Drawing.Size(1348, 337)
        Me._editListC1FlexGrid.StyleInfo = resources.GetString("_editListC1FlexGrid.StyleInfo")
        Me._editListC1FlexGrid.TabIndex = 12
        Me._editListC1FlexGrid.UseCompatibleTextRendering = True
        '
        '_debugButton
        '
        Me._debugButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._debugButton.Location = New System.Drawing.Point(1076, 604)
        Me._debugButton.Name = "_debugButton"
        Me._debugButton.Size = New System.Drawing.Size(87, 29)
        Me._debugButton.TabIndex = 101
        Me._debugButton.Text = "DEBUG"
        Me._debugButton.UseVisualStyleBackColor = True
        '
        '_okButton
        '
        Me._okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._okButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me._okButton.Location = New System.Drawing.Point(1180, 604)
        Me._okButton.Margin = New System.Windows.Forms.Padding(3, 4, 0, 0)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(87, 29)
        Me._okButton.TabIndex = 102
        Me._okButton.Tag = "D0019F0052"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        'SofteningFactorList
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._closeButton
        Me.ClientSize = New System.Drawing.Size(1380, 644)
        Me.Controls.Add(Me._debugButton)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me._closeButton)
        Me.Controls.Add(Me.C1DockingTab)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SofteningFactorList"
        Me.Text = "Softening Factor List"
        CType(Me.C1DockingTab, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTab.ResumeLayout(False)
        Me.C1DockingTabPage.ResumeLayout(False)
        Me.C1DockingTabPage.PerformLayout()
        CType(Me._ouC1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._liftIUHeatSpecialFactorNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._liftIUCoolSpecialFactorNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._tempOUHeatSpecialFactorNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._tempOUCoolSpecialFactorNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._tempIUHeatSpecialFactorNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._tempIUCoolSpecialFactorNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._editListC1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents C1DockingTab As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents _editListC1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _closeButton As System.Windows.Forms.Button
    Friend WithEvents _liftIUHeatSpecialFactorNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _liftIUHeatSpecialFactorLabel As System.Windows.Forms.Label
    Friend WithEvents _liftIUCoolSpecialFactorNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _liftIUCoolSpecialFactorLabel As System.Windows.Forms.Label
    Friend WithEvents _tempOUHeatSpecialFactorNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _tempOUHeatSpecialFactorLabel As System.Windows.Forms.Label
    Friend WithEvents _tempOUCoolSpecialFactorNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _tempOUCoolSpecialFactorLabel As System.Windows.Forms.Label
    Friend WithEvents _tempIUHeatSpecialFactorNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _tempIUHeatSpecialFactorLabel As System.Windows.Forms.Label
    Friend WithEvents _tempIUCoolSpecialFactorNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _tempIUCoolSpecialFactorLabel As System.Windows.Forms.Label
    Friend WithEvents _ouC1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _debugButton As System.Windows.Forms.Button
    Friend WithEvents _resetAllButton As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
