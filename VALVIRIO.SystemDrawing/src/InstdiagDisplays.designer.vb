<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InstdiagDisplays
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
        Me._bottomPanel = New System.Windows.Forms.Panel()
        Me._cancelBtn = New System.Windows.Forms.Button()
        Me._okBtn = New System.Windows.Forms.Button()
        Me._topPanel = New System.Windows.Forms.Panel()
        Me._instOptionGroup = New System.Windows.Forms.GroupBox()
        Me._orentationLabel = New System.Windows.Forms.Label()
        Me._orientationCombo = New System.Windows.Forms.ComboBox()
        Me._frameCheck = New System.Windows.Forms.CheckBox()
        Me._unitlistCheck = New System.Windows.Forms.CheckBox()
        Me._legendCheck = New System.Windows.Forms.CheckBox()
        Me._abCheck = New System.Windows.Forms.CheckBox()
        Me._remoteCheck = New System.Windows.Forms.CheckBox()
        Me._displayGroup = New System.Windows.Forms.GroupBox()
        Me._pipeCheck = New System.Windows.Forms.CheckBox()
        Me._branchCheck = New System.Windows.Forms.CheckBox()
        Me._requuiredCheck = New System.Windows.Forms.CheckBox()
        Me._capabilityCheck = New System.Windows.Forms.CheckBox()
        Me._ratedCheck = New System.Windows.Forms.CheckBox()
        Me._correctCheck = New System.Windows.Forms.CheckBox()
        Me._equivCheck = New System.Windows.Forms.CheckBox()
        Me._bottomPanel.SuspendLayout()
        Me._topPanel.SuspendLayout()
        Me._instOptionGroup.SuspendLayout()
        Me._displayGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        '_bottomPanel
        '
        Me._bottomPanel.Controls.Add(Me._cancelBtn)
        Me._bottomPanel.Controls.Add(Me._okBtn)
        Me._bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._bottomPanel.Location = New System.Drawing.Point(0, 183)
        Me._bottomPanel.Name = "_bottomPanel"
        Me._bottomPanel.Size = New System.Drawing.Size(724, 38)
        Me._bottomPanel.TabIndex = 0
        '
        '_cancelBtn
        '
        Me._cancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._cancelBtn.Location = New System.Drawing.Point(631, 7)
        Me._cancelBtn.Name = "_cancelBtn"
        Me._cancelBtn.Size = New System.Drawing.Size(87, 24)
        Me._cancelBtn.TabIndex = 1
        Me._cancelBtn.Tag = "D0001F1271"
        Me._cancelBtn.Text = "cancel"
        Me._cancelBtn.UseVisualStyleBackColor = True
        '
        '_okBtn
        '
        Me._okBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._okBtn.Location = New System.Drawing.Point(538, 8)
        Me._okBtn.Name = "_okBtn"
        Me._okBtn.Size = New System.Drawing.Size(87, 24)
        Me._okBtn.TabIndex = 0
        Me._okBtn.Tag = "D0001F1270"
        Me._okBtn.Text = "ok"
        Me._okBtn.UseVisualStyleBackColor = True
        '
        '_topPanel
        '
        Me._topPanel.Controls.Add(Me._instOptionGroup)
        Me._topPanel.Controls.Add(Me._displayGroup)
        Me._topPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._topPanel.Location = New System.Drawing.Point(0, 0)
        Me._topPanel.Name = "_topPanel"
        Me._topPanel.Padding = New System.Windows.Forms.Padding(8)
        Me._topPanel.Size = New System.Drawing.Size(724, 183)
        Me._topPanel.TabIndex = 1
        '
        '_instOptionGroup
        '
        Me._instOptionGroup.Controls.Add(Me._orentationLabel)
        Me._instOptionGroup.Controls.Add(Me._orientationCombo)
        Me._instOptionGroup.Controls.Add(Me._frameCheck)
        Me._instOptionGroup.Controls.Add(Me._unitlistCheck)
        Me._instOptionGroup.Controls.Add(Me._legendCheck)
        Me._instOptionGroup.Controls.Add(Me._abCheck)
        Me._instOptionGroup.Controls.Add(Me._remoteCheck)
        Me._instOptionGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._instOptionGroup.Location = New System.Drawing.Point(8, 95)
        Me._instOptionGroup.Name = "_instOptionGroup"
        Me._instOptionGroup.Size = New System.Drawing.Size(708, 80)
        Me._instOptionGroup.TabIndex = 1
        Me._instOptionGroup.TabStop = False
        Me._instOptionGroup.Tag = "D0001F1263"
        Me._instOptionGroup.Text = "Instrument Diaglam Options"
        '
        '_orentationLabel
        '
        Me._orentationLabel.AutoSize = True
        Me._orentationLabel.Location = New System.Drawing.Point(200, 19)
        Me._orentationLabel.Name = "_orentationLabel"
        Me._orentationLabel.Size = New System.Drawing.Size(109, 15)
        Me._orentationLabel.TabIndex = 7
        Me._orentationLabel.Tag = "D0001F1265"
        Me._orentationLabel.Text = "Paper Orientation"
        '
        '_orientationCombo
        '
        Me._orientationCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._orientationCombo.FormattingEnabled = True
        Me._orientationCombo.Location = New System.Drawing.Point(203, 37)
        Me._orientationCombo.Name = "_orientationCombo"
        Me._orientationCombo.Size = New System.Drawing.Size(140, 23)
        Me._orientationCombo.TabIndex = 6
        '
        '_frameCheck
        '
        Me._frameCheck.Location = New System.Drawing.Point(548, 22)
        Me._frameCheck.Name = "_frameCheck"
        Me._frameCheck.Size = New System.Drawing.Size(155, 20)
        Me._frameCheck.TabIndex = 5
        Me._frameCheck.Tag = "D0001F1267"
        Me._frameCheck.Text = "Output Framewire"
        Me._frameCheck.UseVisualStyleBackColor = True
        '
        '_unitlistCheck
        '
        Me._unitlistCheck.Location = New System.Drawing.Point(368, 49)
        Me._unitlistCheck.Name = "_unitlistCheck"
        Me._unitlistCheck.Size = New System.Drawing.Size(180, 20)
        Me._unitlistCheck.TabIndex = 4
        Me._unitlistCheck.Tag = "D0002F0078"
        Me._unitlistCheck.Text = "Output Unit List"
        Me._unitlistCheck.UseVisualStyleBackColor = True
        '
        '_legendCheck
        '
        Me._legendCheck.Location = New System.Drawing.Point(368, 22)
        Me._legendCheck.Name = "_legendCheck"
        Me._legendCheck.Size = New System.Drawing.Size(180, 20)
        Me._legendCheck.TabIndex = 3
        Me._legendCheck.Tag = "D0002F0077"
        Me._legendCheck.Text = "Output Legend"
        Me._legendCheck.UseVisualStyleBackColor = True
        '
        '_abCheck
        '
        Me._abCheck.Location = New System.Drawing.Point(8, 49)
        Me._abCheck.Name = "_abCheck"
        Me._abCheck.Size = New System.Drawing.Size(180, 20)
        Me._abCheck.TabIndex = 2
        Me._abCheck.Tag = "D0001F1268"
        Me._abCheck.Text = "Show A,B wiring"
        Me._abCheck.UseVisualStyleBackColor = True
        '
        '_remoteCheck
        '
        Me._remoteCheck.Location = New System.Drawing.Point(8, 22)
        Me._remoteCheck.Name = "_remoteCheck"
        Me._remoteCheck.Size = New System.Drawing.Size(180, 20)
        Me._remoteCheck.TabIndex = 1
        Me._remoteCheck.Tag = "D0001F1264"
        Me._remoteCheck.Text = "Show Remote Controllers"
        Me._remoteCheck.UseVisualStyleBackColor = True
        '
        '_displayGroup
        '
        Me._displayGroup.Controls.Add(Me._pipeCheck)
        Me._displayGroup.Controls.Add(Me._branchCheck)
        Me._displayGroup.Controls.Add(Me._requuiredCheck)
        Me._displayGroup.Controls.Add(Me._capabilityCheck)
        Me._displayGroup.Controls.Add(Me._ratedCheck)
        Me._displayGroup.Controls.Add(Me._correctCheck)
        Me._displayGroup.Controls.Add(Me._equivCheck)
        Me._displayGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me._displayGroup.Location = New System.Drawing.Point(8, 8)
        Me._displayGroup.Name = "_displayGroup"
        Me._displayGroup.Size = New System.Drawing.Size(708, 80)
        Me._displayGroup.TabIndex = 0
        Me._displayGroup.TabStop = False
        Me._displayGroup.Text = "System Display Options"
        '
        '_pipeCheck
        '
        Me._pipeCheck.Location = New System.Drawing.Point(548, 49)
        Me._pipeCheck.Name = "_pipeCheck"
        Me._pipeCheck.Size = New System.Drawing.Size(155, 20)
        Me._pipeCheck.TabIndex = 7
        Me._pipeCheck.Tag = "D0001F1042"
        Me._pipeCheck.Text = "Show Pipe Length"
        Me._pipeCheck.UseVisualStyleBackColor = True
        '
        '_branchCheck
        '
        Me._branchCheck.Location = New System.Drawing.Point(548, 24)
        Me._branchCheck.Name = "_branchCheck"
        Me._branchCheck.Size = New System.Drawing.Size(155, 20)
        Me._branchCheck.TabIndex = 6
        Me._branchCheck.Tag = "D0001F1041"
        Me._branchCheck.Text = "Show Branch Name"
        Me._branchCheck.UseVisualStyleBackColor = True
        '
        '_requuiredCheck
        '
        Me._requuiredCheck.Location = New System.Drawing.Point(368, 24)
        Me._requuiredCheck.Name = "_requuiredCheck"
        Me._requuiredCheck.Size = New System.Drawing.Size(180, 20)
        Me._requuiredCheck.TabIndex = 4
        Me._requuiredCheck.Tag = "D0001F0287"
        Me._requuiredCheck.Text = "Show Required Capacities"
        Me._requuiredCheck.UseVisualStyleBackColor = True
        '
        '_capabilityCheck
        '
        Me._capabilityCheck.Location = New System.Drawing.Point(188, 49)
        Me._capabilityCheck.Name = "_capabilityCheck"
        Me._capabilityCheck.Size = New System.Drawing.Size(180, 20)
        Me._capabilityCheck.TabIndex = 3
        Me._capabilityCheck.Tag = "D0001F0286"
        Me._capabilityCheck.Text = "Show Capabilities"
        Me._capabilityCheck.UseVisualStyleBackColor = True
        '
        '_ratedCheck
        '
        Me._ratedCheck.Location = New System.Drawing.Point(188, 24)
        Me._ratedCheck.Name = "_ratedCheck"
        Me._ratedCheck.Size = New System.Drawing.Size(180, 20)
        Me._ratedCheck.TabIndex = 2
        Me._ratedCheck.Tag = "D0001F0285"
        Me._ratedCheck.Text = "Show Rated capacities"
        Me._ratedCheck.UseVisualStyleBackColor = True
        '
        '_correctCheck
        '
        Me._correctCheck.Location = New System.Drawing.Point(8, 49)
        Me._correctCheck.Name = "_correctCheck"
        Me._correctCheck.Size = New System.Drawing.Size(180, 20)
        Me._correctCheck.TabIndex = 1
        Me._correctCheck.Tag = "D0001F0284"
        Me._correctCheck.Text = "Show Corrected capacities"
        Me._correctCheck.UseVisualStyleBackColor = True
        '
        '_equivCheck
        '
        Me._equivCheck.Location = New System.Drawing.Point(8, 24)
        Me._equivCheck.Name = "_equivCheck"
        Me._equivCheck.Size = New System.Drawing.Size(180, 20)
        Me._equivCheck.TabIndex = 0
        Me._equivCheck.Tag = "D0001F0283"
        Me._equivCheck.Text = "Show Equivalent Length"
        Me._equivCheck.UseVisualStyleBackColor = True
        '
        'InstdiagDisplays
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(724, 221)
        Me.ControlBox = False
        Me.Controls.Add(Me._topPanel)
        Me.Controls.Add(Me._bottomPanel)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InstdiagDisplays"
        Me.Text = "InstdiagDisplays"
        Me._bottomPanel.ResumeLayout(False)
        Me._topPanel.ResumeLayout(False)
        Me._instOptionGroup.ResumeLayout(False)
        Me._instOptionGroup.PerformLayout()
        Me._displayGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _cancelBtn As System.Windows.Forms.Button
    Friend WithEvents _okBtn As System.Windows.Forms.Button
    Friend WithEvents _topPanel As System.Windows.Forms.Panel
    Friend WithEvents _instOptionGroup As System.Windows.Forms.GroupBox
    Friend WithEvents _orentationLabel As System.Windows.Forms.Label
    Friend WithEvents _orientationCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _frameCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _unitlistCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _legendCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _abCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _remoteCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _displayGroup As System.Windows.Forms.GroupBox
    Friend WithEvents _pipeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _branchCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _requuiredCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _capabilityCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _ratedCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _correctCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _equivCheck As System.Windows.Forms.CheckBox
End Class
