<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EseerScopDialog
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
        Me.components = New System.ComponentModel.Container
        Me._okButton = New System.Windows.Forms.Button
        Me.C1DockingTab = New C1.Win.C1Command.C1DockingTab
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me._applyAllSystemsButton = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me._copErrorPicture = New System.Windows.Forms.PictureBox
        Me._cop25Label = New System.Windows.Forms.Label
        Me._cop50Label = New System.Windows.Forms.Label
        Me._cop75Label = New System.Windows.Forms.Label
        Me._cop100Label = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me._scopLabel = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me._cop25TextBox = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me._cop50TextBox = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me._cop75TextBox = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me._cop100TextBox = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me._recalculatButton = New System.Windows.Forms.Button
        Me._defaultValuesButton = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me._eerErrorPicture = New System.Windows.Forms.PictureBox
        Me._eer25Label = New System.Windows.Forms.Label
        Me._eer50Label = New System.Windows.Forms.Label
        Me._eer75Label = New System.Windows.Forms.Label
        Me._eer100Label = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me._eseerLabel = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me._eer25TextBox = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me._eer50TextBox = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me._eer75TextBox = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me._eer100TextBox = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me._sumErorToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label21 = New System.Windows.Forms.Label
        CType(Me.C1DockingTab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTab.SuspendLayout()
        Me.C1DockingTabPage1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me._copErrorPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me._eerErrorPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_okButton
        '
        Me._okButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._okButton.Location = New System.Drawing.Point(597, 444)
        Me._okButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._okButton.Name = "_okButton"
        Me._okButton.Size = New System.Drawing.Size(75, 23)
        Me._okButton.TabIndex = 3
        Me._okButton.Tag = "D0037F0028"
        Me._okButton.Text = "OK"
        Me._okButton.UseVisualStyleBackColor = True
        '
        'C1DockingTab
        '
        Me.C1DockingTab.Controls.Add(Me.C1DockingTabPage1)
        Me.C1DockingTab.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.C1DockingTab.Location = New System.Drawing.Point(9, 12)
        Me.C1DockingTab.Margin = New System.Windows.Forms.Padding(0)
        Me.C1DockingTab.Name = "C1DockingTab"
        Me.C1DockingTab.ShowTabList = True
        Me.C1DockingTab.Size = New System.Drawing.Size(665, 426)
        Me.C1DockingTab.TabIndex = 6
        Me.C1DockingTab.TabsSpacing = 5
        Me.C1DockingTab.VisualStyle = CType(4, C1.Win.C1Command.VisualStyle)
        Me.C1DockingTab.VisualStyleBase = CType(4, C1.Win.C1Command.VisualStyle)
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.AllowDrop = True
        Me.C1DockingTabPage1.Controls.Add(Me.TableLayoutPanel1)
        Me.C1DockingTabPage1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(1, 25)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(663, 400)
        Me.C1DockingTabPage1.TabIndex = 0
        Me.C1DockingTabPage1.Tag = "D0037F0000"
        Me.C1DockingTabPage1.Text = "System1"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me._applyAllSystemsButton, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox3, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me._recalculatButton, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me._defaultValuesButton, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox2, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(663, 400)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        '_applyAllSystemsButton
        '
        Me._applyAllSystemsButton.Location = New System.Drawing.Point(532, 374)
        Me._applyAllSystemsButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._applyAllSystemsButton.Name = "_applyAllSystemsButton"
        Me._applyAllSystemsButton.Size = New System.Drawing.Size(120, 22)
        Me._applyAllSystemsButton.TabIndex = 4
        Me._applyAllSystemsButton.Tag = "D0037F0030"
        Me._applyAllSystemsButton.Text = "Apply all Systems"
        Me._applyAllSystemsButton.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.GroupBox3, 3)
        Me.GroupBox3.Controls.Add(Me._copErrorPicture)
        Me.GroupBox3.Controls.Add(Me._cop25Label)
        Me.GroupBox3.Controls.Add(Me._cop50Label)
        Me.GroupBox3.Controls.Add(Me._cop75Label)
        Me.GroupBox3.Controls.Add(Me._cop100Label)
        Me.GroupBox3.Controls.Add(Me.Label25)
        Me.GroupBox3.Controls.Add(Me._scopLabel)
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me._cop25TextBox)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me._cop50TextBox)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Controls.Add(Me._cop75TextBox)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Controls.Add(Me._cop100TextBox)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(3, 189)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(657, 177)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Tag = "D0037F0015"
        Me.GroupBox3.Text = "SCOP"
        '
        '_copErrorPicture
        '
        Me._copErrorPicture.Image = My.Resources.Resources.exclamation
        Me._copErrorPicture.Location = New System.Drawing.Point(618, 87)
        Me._copErrorPicture.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._copErrorPicture.Name = "_copErrorPicture"
        Me._copErrorPicture.Size = New System.Drawing.Size(21, 21)
        Me._copErrorPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._copErrorPicture.TabIndex = 22
        Me._copErrorPicture.TabStop = False
        Me._sumErorToolTip.SetToolTip(Me._copErrorPicture, "えらーだよ")
        Me._copErrorPicture.Visible = False
        '
        '_cop25Label
        '
        Me._cop25Label.AutoSize = True
        Me._cop25Label.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cop25Label.Location = New System.Drawing.Point(588, 71)
        Me._cop25Label.Name = "_cop25Label"
        Me._cop25Label.Size = New System.Drawing.Size(0, 15)
        Me._cop25Label.TabIndex = 21
        Me._cop25Label.Tag = ""
        '
        '_cop50Label
        '
        Me._cop50Label.AutoSize = True
        Me._cop50Label.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cop50Label.Location = New System.Drawing.Point(432, 71)
        Me._cop50Label.Name = "_cop50Label"
        Me._cop50Label.Size = New System.Drawing.Size(0, 15)
        Me._cop50Label.TabIndex = 21
        Me._cop50Label.Tag = ""
        '
        '_cop75Label
        '
        Me._cop75Label.AutoSize = True
        Me._cop75Label.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cop75Label.Location = New System.Drawing.Point(277, 71)
        Me._cop75Label.Name = "_cop75Label"
        Me._cop75Label.Size = New System.Drawing.Size(0, 15)
        Me._cop75Label.TabIndex = 21
        Me._cop75Label.Tag = ""
        '
        '_cop100Label
        '
        Me._cop100Label.AutoSize = True
        Me._cop100Label.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._cop100Label.Location = New System.Drawing.Point(122, 71)
        Me._cop100Label.Name = "_cop100Label"
        Me._cop100Label.Size = New System.Drawing.Size(0, 15)
        Me._cop100Label.TabIndex = 21
        Me._cop100Label.Tag = ""
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label25.Location = New System.Drawing.Point(22, 153)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(286, 12)
        Me.Label25.TabIndex = 17
        Me.Label25.Tag = "D0037F0026"
        Me.Label25.Text = "The SCOP calculation is not based on an EN Standard."
        '
        '_scopLabel
        '
        Me._scopLabel.AutoSize = True
        Me._scopLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._scopLabel.Location = New System.Drawing.Point(97, 123)
        Me._scopLabel.Name = "_scopLabel"
        Me._scopLabel.Size = New System.Drawing.Size(59, 16)
        Me._scopLabel.TabIndex = 16
        Me._scopLabel.Text = "Label23"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(24, 123)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(59, 16)
        Me.Label20.TabIndex = 14
        Me.Label20.Tag = "D0037F0025"
        Me.Label20.Text = "SCOP ="
        '
        '_cop25TextBox
        '
        Me._cop25TextBox.Location = New System.Drawing.Point(568, 88)
        Me._cop25TextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._cop25TextBox.Name = "_cop25TextBox"
        Me._cop25TextBox.Size = New System.Drawing.Size(43, 19)
        Me._cop25TextBox.TabIndex = 20
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(548, 91)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(13, 12)
        Me.Label15.TabIndex = 19
        Me.Label15.Tag = "D0037F0024"
        Me.Label15.Text = "D"
        '
        '_cop50TextBox
        '
        Me._cop50TextBox.Location = New System.Drawing.Point(412, 88)
        Me._cop50TextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._cop50TextBox.Name = "_cop50TextBox"
        Me._cop50TextBox.Size = New System.Drawing.Size(43, 19)
        Me._cop50TextBox.TabIndex = 18
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(392, 91)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(13, 12)
        Me.Label16.TabIndex = 17
        Me.Label16.Tag = "D0037F0023"
        Me.Label16.Text = "C"
        '
        '_cop75TextBox
        '
        Me._cop75TextBox.Location = New System.Drawing.Point(257, 88)
        Me._cop75TextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._cop75TextBox.Name = "_cop75TextBox"
        Me._cop75TextBox.Size = New System.Drawing.Size(43, 19)
        Me._cop75TextBox.TabIndex = 16
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(237, 91)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(13, 12)
        Me.Label17.TabIndex = 15
        Me.Label17.Tag = "D0037F0022"
        Me.Label17.Text = "B"
        '
        '_cop100TextBox
        '
        Me._cop100TextBox.Location = New System.Drawing.Point(102, 88)
        Me._cop100TextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._cop100TextBox.Name = "_cop100TextBox"
        Me._cop100TextBox.Size = New System.Drawing.Size(43, 19)
        Me._cop100TextBox.TabIndex = 14
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(82, 91)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(13, 12)
        Me.Label18.TabIndex = 13
        Me.Label18.Tag = "D0037F0021"
        Me.Label18.Text = "A"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(476, 53)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(94, 12)
        Me.Label7.TabIndex = 8
        Me.Label7.Tag = "D0037F0020"
        Me.Label7.Text = "COP@25%(12°C)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label2.Location = New System.Drawing.Point(21, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(521, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Tag = "D0037F0016"
        Me.Label2.Text = "SCOP = (COP@100%load × A) + (COP@75% load × B) + (COP@50%load × C) + (COP@25%loa" & _
            "d ×D)"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(321, 53)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 12)
        Me.Label8.TabIndex = 7
        Me.Label8.Tag = "D0037F0019"
        Me.Label8.Text = "COP@50%(7°C)"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(166, 53)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 12)
        Me.Label9.TabIndex = 6
        Me.Label9.Tag = "D0037F0018"
        Me.Label9.Text = "COP@75%(2°C)"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 53)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(100, 12)
        Me.Label10.TabIndex = 5
        Me.Label10.Tag = "D0037F0017"
        Me.Label10.Text = "COP@100%(-7°C)"
        '
        '_recalculatButton
        '
        Me._recalculatButton.Location = New System.Drawing.Point(3, 374)
        Me._recalculatButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._recalculatButton.Name = "_recalculatButton"
        Me._recalculatButton.Size = New System.Drawing.Size(96, 22)
        Me._recalculatButton.TabIndex = 2
        Me._recalculatButton.Tag = "D0037F0027"
        Me._recalculatButton.Text = "Recalculate"
        Me._recalculatButton.UseVisualStyleBackColor = True
        '
        '_defaultValuesButton
        '
        Me._defaultValuesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._defaultValuesButton.Location = New System.Drawing.Point(406, 374)
        Me._defaultValuesButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._defaultValuesButton.Name = "_defaultValuesButton"
        Me._defaultValuesButton.Size = New System.Drawing.Size(120, 22)
        Me._defaultValuesButton.TabIndex = 3
        Me._defaultValuesButton.Tag = "D0006F0005"
        Me._defaultValuesButton.Text = "Default values"
        Me._defaultValuesButton.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.GroupBox2, 3)
        Me.GroupBox2.Controls.Add(Me._eerErrorPicture)
        Me.GroupBox2.Controls.Add(Me._eer25Label)
        Me.GroupBox2.Controls.Add(Me._eer50Label)
        Me.GroupBox2.Controls.Add(Me._eer75Label)
        Me.GroupBox2.Controls.Add(Me._eer100Label)
        Me.GroupBox2.Controls.Add(Me.Label24)
        Me.GroupBox2.Controls.Add(Me._eseerLabel)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me._eer25TextBox)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me._eer50TextBox)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me._eer75TextBox)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me._eer100TextBox)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(3, 4)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(657, 177)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = "D0037F0003"
        Me.GroupBox2.Text = "ESEER"
        '
        '_eerErrorPicture
        '
        Me._eerErrorPicture.Image = My.Resources.Resources.exclamation
        Me._eerErrorPicture.Location = New System.Drawing.Point(618, 86)
        Me._eerErrorPicture.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._eerErrorPicture.Name = "_eerErrorPicture"
        Me._eerErrorPicture.Size = New System.Drawing.Size(21, 21)
        Me._eerErrorPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._eerErrorPicture.TabIndex = 21
        Me._eerErrorPicture.TabStop = False
        Me._sumErorToolTip.SetToolTip(Me._eerErrorPicture, "えらーだよ")
        Me._eerErrorPicture.Visible = False
        '
        '_eer25Label
        '
        Me._eer25Label.AutoSize = True
        Me._eer25Label.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._eer25Label.Location = New System.Drawing.Point(588, 64)
        Me._eer25Label.Name = "_eer25Label"
        Me._eer25Label.Size = New System.Drawing.Size(0, 15)
        Me._eer25Label.TabIndex = 20
        Me._eer25Label.Tag = ""
        '
        '_eer50Label
        '
        Me._eer50Label.AutoSize = True
        Me._eer50Label.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._eer50Label.Location = New System.Drawing.Point(432, 64)
        Me._eer50Label.Name = "_eer50Label"
        Me._eer50Label.Size = New System.Drawing.Size(0, 15)
        Me._eer50Label.TabIndex = 19
        Me._eer50Label.Tag = ""
        '
        '_eer75Label
        '
        Me._eer75Label.AutoSize = True
        Me._eer75Label.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._eer75Label.Location = New System.Drawing.Point(277, 64)
        Me._eer75Label.Name = "_eer75Label"
        Me._eer75Label.Size = New System.Drawing.Size(0, 15)
        Me._eer75Label.TabIndex = 18
        Me._eer75Label.Tag = ""
        '
        '_eer100Label
        '
        Me._eer100Label.AutoSize = True
        Me._eer100Label.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._eer100Label.Location = New System.Drawing.Point(122, 64)
        Me._eer100Label.Name = "_eer100Label"
        Me._eer100Label.Size = New System.Drawing.Size(0, 15)
        Me._eer100Label.TabIndex = 17
        Me._eer100Label.Tag = ""
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label24.Location = New System.Drawing.Point(24, 150)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(512, 12)
        Me.Label24.TabIndex = 16
        Me.Label24.Tag = "D0037F0014"
        Me.Label24.Text = "The ESEER calculation is based on the Part Load Certification and ESEER calculati" & _
            "on of Eurovent."
        '
        '_eseerLabel
        '
        Me._eseerLabel.AllowDrop = True
        Me._eseerLabel.AutoSize = True
        Me._eseerLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._eseerLabel.Location = New System.Drawing.Point(97, 125)
        Me._eseerLabel.Name = "_eseerLabel"
        Me._eseerLabel.Size = New System.Drawing.Size(59, 16)
        Me._eseerLabel.TabIndex = 15
        Me._eseerLabel.Text = "Label22"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(24, 125)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(66, 16)
        Me.Label19.TabIndex = 13
        Me.Label19.Tag = "D0037F0013"
        Me.Label19.Text = "ESEER ="
        '
        '_eer25TextBox
        '
        Me._eer25TextBox.Location = New System.Drawing.Point(568, 87)
        Me._eer25TextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._eer25TextBox.Name = "_eer25TextBox"
        Me._eer25TextBox.Size = New System.Drawing.Size(43, 19)
        Me._eer25TextBox.TabIndex = 12
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(548, 90)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(13, 12)
        Me.Label14.TabIndex = 11
        Me.Label14.Tag = "D0037F0012"
        Me.Label14.Text = "D"
        '
        '_eer50TextBox
        '
        Me._eer50TextBox.Location = New System.Drawing.Point(412, 87)
        Me._eer50TextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._eer50TextBox.Name = "_eer50TextBox"
        Me._eer50TextBox.Size = New System.Drawing.Size(43, 19)
        Me._eer50TextBox.TabIndex = 10
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(392, 90)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(13, 12)
        Me.Label13.TabIndex = 9
        Me.Label13.Tag = "D0037F0011"
        Me.Label13.Text = "C"
        '
        '_eer75TextBox
        '
        Me._eer75TextBox.Location = New System.Drawing.Point(257, 87)
        Me._eer75TextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._eer75TextBox.Name = "_eer75TextBox"
        Me._eer75TextBox.Size = New System.Drawing.Size(43, 19)
        Me._eer75TextBox.TabIndex = 8
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(237, 90)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(13, 12)
        Me.Label12.TabIndex = 7
        Me.Label12.Tag = "D0037F0010"
        Me.Label12.Text = "B"
        '
        '_eer100TextBox
        '
        Me._eer100TextBox.Location = New System.Drawing.Point(102, 87)
        Me._eer100TextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me._eer100TextBox.Name = "_eer100TextBox"
        Me._eer100TextBox.Size = New System.Drawing.Size(43, 19)
        Me._eer100TextBox.TabIndex = 6
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(82, 90)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(13, 12)
        Me.Label11.TabIndex = 5
        Me.Label11.Tag = "D0037F0009"
        Me.Label11.Text = "A"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(476, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(93, 12)
        Me.Label6.TabIndex = 4
        Me.Label6.Tag = "D0037F0008"
        Me.Label6.Text = "EER@25%(20°C)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(321, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(93, 12)
        Me.Label5.TabIndex = 3
        Me.Label5.Tag = "D0037F0007"
        Me.Label5.Text = "EER@50%(25°C)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(166, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(93, 12)
        Me.Label4.TabIndex = 2
        Me.Label4.Tag = "D0037F0006"
        Me.Label4.Text = "EER@75%(30°C)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(99, 12)
        Me.Label3.TabIndex = 1
        Me.Label3.Tag = "D0037F0005"
        Me.Label3.Text = "EER@100%(35°C)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label1.Location = New System.Drawing.Point(21, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(523, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Tag = "D0037F0004"
        Me.Label1.Text = "ESEER = (EER@100%load × A) + (EER@75% load × B) + (EER@50%load × C) + (EER@25%loa" & _
            "d ×D)"
        '
        'Label21
        '
        Me.Label21.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Label21.Location = New System.Drawing.Point(11, 37)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(663, 370)
        Me.Label21.TabIndex = 24
        Me.Label21.Tag = "D0037M0001"
        Me.Label21.Text = "There is no IEER Data"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EseerScopDialog
        '
        Me.AcceptButton = Me._okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me._okButton
        Me.ClientSize = New System.Drawing.Size(684, 479)
        Me.Controls.Add(Me.C1DockingTab)
        Me.Controls.Add(Me._okButton)
        Me.Controls.Add(Me.Label21)
        Me.Font = New System.Drawing.Font("Arial Narrow", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EseerScopDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ESEER/SCOP"
        CType(Me.C1DockingTab, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTab.ResumeLayout(False)
        Me.C1DockingTabPage1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me._copErrorPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me._eerErrorPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents C1DockingTab As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents _recalculatButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents _scopLabel As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents _cop25TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents _cop50TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents _cop75TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents _cop100TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents _eseerLabel As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents _eer25TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents _eer50TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents _eer75TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents _eer100TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents _applyAllSystemsButton As System.Windows.Forms.Button
    Friend WithEvents _defaultValuesButton As System.Windows.Forms.Button
    Friend WithEvents _eer100Label As System.Windows.Forms.Label
    Friend WithEvents _eer25Label As System.Windows.Forms.Label
    Friend WithEvents _eer50Label As System.Windows.Forms.Label
    Friend WithEvents _eer75Label As System.Windows.Forms.Label
    Friend WithEvents _cop25Label As System.Windows.Forms.Label
    Friend WithEvents _cop50Label As System.Windows.Forms.Label
    Friend WithEvents _cop75Label As System.Windows.Forms.Label
    Friend WithEvents _cop100Label As System.Windows.Forms.Label
    Friend WithEvents _copErrorPicture As System.Windows.Forms.PictureBox
    Friend WithEvents _eerErrorPicture As System.Windows.Forms.PictureBox
    Friend WithEvents _sumErorToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label21 As System.Windows.Forms.Label
End Class
