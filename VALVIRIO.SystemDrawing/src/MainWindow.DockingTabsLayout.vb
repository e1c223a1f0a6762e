Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()

        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainWindow))
        Me._smodeBtn.Location = New System.Drawing.Point(169, 0)
        Me._smodeBtn.Margin = New System.Windows.Forms.Padding(0)
        Me._smodeBtn.Name = "_smodeBtn"
        Me._smodeBtn.Size = New System.Drawing.Size(24, 25)
        Me._smodeBtn.TabIndex = 8
        Me._smodeBtn.Text = "S"
        Me._toolTip.SetToolTip(Me._smodeBtn, "selection mode")
        Me._smodeBtn.UseVisualStyleBackColor = False
        '
        '_pmodeBtn
        '
        Me._pmodeBtn.AutoSize = True
        Me._pmodeBtn.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._pmodeBtn.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pmodeBtn.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._pmodeBtn.Location = New System.Drawing.Point(146, 0)
        Me._pmodeBtn.Margin = New System.Windows.Forms.Padding(0)
        Me._pmodeBtn.Name = "_pmodeBtn"
        Me._pmodeBtn.Size = New System.Drawing.Size(23, 25)
        Me._pmodeBtn.TabIndex = 7
        Me._pmodeBtn.Text = "P"
        Me._toolTip.SetToolTip(Me._pmodeBtn, "piping mode")
        Me._pmodeBtn.UseVisualStyleBackColor = False
        '
        '_systemC1DockingTab
        '
        Me._systemC1DockingTab.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._systemC1DockingTab.CanMoveTabs = True
        Me._systemC1DockingTab.Controls.Add(Me._systemC1DockingTabPage)
        Me._systemC1DockingTab.Controls.Add(Me._centralControlsC1DockingTabPage)
        Me._systemC1DockingTab.Controls.Add(Me._heatExchangersC1DockingTabPage)
        Me._systemC1DockingTab.Controls.Add(Me._ERVKitC1DockingTabPage)
        Me._systemC1DockingTab.Controls.Add(Me._isometricViewC1DockingTabPage)
        Me._systemC1DockingTab.Dock = System.Windows.Forms.DockStyle.Fill
        Me._systemC1DockingTab.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me._systemC1DockingTab.HotTrack = True
        Me._systemC1DockingTab.Indent = 60
        Me._systemC1DockingTab.Location = New System.Drawing.Point(248, 6)
        Me._systemC1DockingTab.Name = "_systemC1DockingTab"
        Me._systemC1DockingTab.Padding = New System.Drawing.Point(1, 3)
        Me._systemC1DockingTab.SelectedIndex = 3
        Me._systemC1DockingTab.ShowTabList = True
        Me._systemC1DockingTab.Size = New System.Drawing.Size(747, 341)
        Me._systemC1DockingTab.SplitterWidth = 1
        Me._systemC1DockingTab.TabIndex = 3
        Me._systemC1DockingTab.TabsSpacing = 0
        Me._systemC1DockingTab.VisualStyle = CType(4, C1.Win.C1Command.VisualStyle)
        Me._systemC1DockingTab.VisualStyleBase = CType(4, C1.Win.C1Command.VisualStyle)
        '
        '_systemC1DockingTabPage
        '
        Me._systemC1DockingTabPage.BackColor = System.Drawing.Color.White
        Me._systemC1DockingTabPage.Controls.Add(Me._systemPanel)
        Me._systemC1DockingTabPage.Controls.Add(Me._floorC1CommandDock)
        Me._systemC1DockingTabPage.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._systemC1DockingTabPage.Location = New System.Drawing.Point(1, 25)
        Me._systemC1DockingTabPage.Name = "_systemC1DockingTabPage"
        Me._systemC1DockingTabPage.Size = New System.Drawing.Size(745, 315)
        Me._systemC1DockingTabPage.TabBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._systemC1DockingTabPage.TabForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me._systemC1DockingTabPage.TabIndex = 0
        Me._systemC1DockingTabPage.Text = "System1"

        '
        '_systemPanel
        '
        Me._systemPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._systemPanel.Location = New System.Drawing.Point(205, 0)
        Me._systemPanel.Name = "_systemPanel"
        Me._systemPanel.Size = New System.Drawing.Size(540, 315)
        Me._systemPanel.TabIndex = 2
        '
        '_floorC1CommandDock
        '
        Me._floorC1CommandDock.AllowFloat = False
        Me._floorC1CommandDock.Controls.Add(Me._floorC1DockingTab)
        Me._floorC1CommandDock.Dock = System.Windows.Forms.DockStyle.Left
        Me._floorC1CommandDock.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me._floorC1CommandDock.Id = 24
        Me._floorC1CommandDock.Location = New System.Drawing.Point(0, 0)
        Me._floorC1CommandDock.MaximumSize = New System.Drawing.Size(220, 0)
        Me._floorC1CommandDock.Name = "_floorC1CommandDock"
        Me._floorC1CommandDock.Size = New System.Drawing.Size(205, 315)
        '
        '_floorC1DockingTab
        '
        Me._floorC1DockingTab.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me._floorC1DockingTab.Animate = False
        Me._floorC1DockingTab.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._floorC1DockingTab.CanAutoHide = True
        Me._floorC1DockingTab.Controls.Add(Me._floorC1DockingTabPage)
        Me._floorC1DockingTab.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._floorC1DockingTab.Location = New System.Drawing.Point(0, 0)
        Me._floorC1DockingTab.MaximumSize = New System.Drawing.Size(220, 0)
        Me._floorC1DockingTab.Name = "_floorC1DockingTab"
        Me._floorC1DockingTab.ShowCaption = True
        Me._floorC1DockingTab.ShowSingleTab = False
        Me._floorC1DockingTab.Size = New System.Drawing.Size(205, 315)
        Me._floorC1DockingTab.TabIndex = 4
        Me._floorC1DockingTab.TabLook = CType(1, C1.Win.C1Command.ButtonLookFlags)
        Me._floorC1DockingTab.TabSizeMode = CType(2, C1.Win.C1Command.TabSizeModeEnum)
        Me._floorC1DockingTab.TabsSpacing = 0
        Me._floorC1DockingTab.VisualStyle = CType(4, C1.Win.C1Command.VisualStyle)
        Me._floorC1DockingTab.VisualStyleBase = CType(4, C1.Win.C1Command.VisualStyle)
        '
        '_floorC1DockingTabPage
        '
        Me._floorC1DockingTabPage.BackColor = System.Drawing.Color.Azure
        Me._floorC1DockingTabPage.CaptionVisible = True
        Me._floorC1DockingTabPage.Controls.Add(Me._floorPanel)
        Me._floorC1DockingTabPage.Font = New System.Drawing.Font("Arial", 8.25!)
        Me._floorC1DockingTabPage.ForeColor = System.Drawing.SystemColors.ControlText
        Me._floorC1DockingTabPage.Location = New System.Drawing.Point(0, 0)
        Me._floorC1DockingTabPage.Name = "_floorC1DockingTabPage"
        Me._floorC1DockingTabPage.Size = New System.Drawing.Size(202, 314)
        Me._floorC1DockingTabPage.TabBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._floorC1DockingTabPage.TabBackColorSelected = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._floorC1DockingTabPage.TabForeColor = System.Drawing.SystemColors.ControlText
        Me._floorC1DockingTabPage.TabIndex = 0
        Me._floorC1DockingTabPage.Text = "Floors"
        '
        '_floorPanel
        '
        Me._floorPanel.AutoScroll = True
        Me._floorPanel.BackColor = System.Drawing.SystemColors.Window
        Me._floorPanel.Controls.Add(Me._floorTempFlexGrid)
        Me._floorPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._floorPanel.Location = New System.Drawing.Point(0, 24)
        Me._floorPanel.Name = "_floorPanel"
        Me._floorPanel.Size = New System.Drawing.Size(202, 290)
        Me._floorPanel.TabIndex = 3
        '
        '_floorTempFlexGrid
        '
        Me._floorTempFlexGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me._floorTempFlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me._floorTempFlexGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me._floorTempFlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._floorTempFlexGrid.ColumnInfo = resources.GetString("_floorTempFlexGrid.ColumnInfo")
        Me._floorTempFlexGrid.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me._floorTempFlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._floorTempFlexGrid.Location = New System.Drawing.Point(2, 58)
        Me._floorTempFlexGrid.Name = "_floorTempFlexGrid"
        Me._floorTempFlexGrid.Rows.Count = 2
        Me._floorTempFlexGrid.Rows.DefaultSize = _histryFileShowCount
        Me._floorTempFlexGrid.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me._floorTempFlexGrid.Size = New System.Drawing.Size(217, 50)
        Me._floorTempFlexGrid.StyleInfo = resources.GetString("_floorTempFlexGrid.StyleInfo")
        Me._floorTempFlexGrid.TabIndex = 1
        Me._floorTempFlexGrid.UseCompatibleTextRendering = True
        Me._floorTempFlexGrid.Visible = False
        Me._floorTempFlexGrid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
        '
        '_centralControlsC1DockingTabPage
        '
        Me._centralControlsC1DockingTabPage.BackColor = System.Drawing.Color.White
        Me._centralControlsC1DockingTabPage.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._centralControlsC1DockingTabPage.Location = New System.Drawing.Point(1, 25)
        Me._centralControlsC1DockingTabPage.Name = "_centralControlsC1DockingTabPage"
        Me._centralControlsC1DockingTabPage.Size = New System.Drawing.Size(745, 315)
        Me._centralControlsC1DockingTabPage.TabBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._centralControlsC1DockingTabPage.TabForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me._centralControlsC1DockingTabPage.TabIndex = 1
        Me._centralControlsC1DockingTabPage.Tag = "D0001F0296"
        Me._centralControlsC1DockingTabPage.Text = "Central Controls"
        '
        '_heatExchangersC1DockingTabPage
        '
        Me._heatExchangersC1DockingTabPage.BackColor = System.Drawing.Color.White
        Me._heatExchangersC1DockingTabPage.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._heatExchangersC1DockingTabPage.Location = New System.Drawing.Point(1, 25)
        Me._heatExchangersC1DockingTabPage.Margin = New System.Windows.Forms.Padding(0)
        Me._heatExchangersC1DockingTabPage.Name = "_heatExchangersC1DockingTabPage"
        Me._heatExchangersC1DockingTabPage.Size = New System.Drawing.Size(745, 315)
        Me._heatExchangersC1DockingTabPage.TabBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._heatExchangersC1DockingTabPage.TabForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me._heatExchangersC1DockingTabPage.TabIndex = 2
        Me._heatExchangersC1DockingTabPage.Tag = "D0001F0297"
        Me._heatExchangersC1DockingTabPage.Text = "Heat Exchangers"
        '
        '_ERVKitC1DockingTabPage
        '
        Me._ERVKitC1DockingTabPage.BackColor = System.Drawing.Color.White
        Me._ERVKitC1DockingTabPage.Controls.Add(Me._pipeDiamEdit_3wayPanel)
        Me._ERVKitC1DockingTabPage.Controls.Add(Me._pipeDiameterEditPanel)
        Me._ERVKitC1DockingTabPage.Location = New System.Drawing.Point(1, 25)
        Me._ERVKitC1DockingTabPage.Name = "_ERVKitC1DockingTabPage"
        Me._ERVKitC1DockingTabPage.Size = New System.Drawing.Size(745, 315)
        Me._ERVKitC1DockingTabPage.TabBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._ERVKitC1DockingTabPage.TabBackColorSelected = System.Drawing.Color.White
        Me._ERVKitC1DockingTabPage.TabForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me._ERVKitC1DockingTabPage.TabIndex = 3
        Me._ERVKitC1DockingTabPage.Text = "ERV"
        Me._ERVKitC1DockingTabPage.Visible = False
        '
        'pipeDiameterEditPanel
        '
        Me._pipeDiameterEditPanel.BackColor = System.Drawing.Color.White
        Me._pipeDiameterEditPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me._pipeDiameterEditPanel.Controls.Add(Me._diameterEditTableLayoutPanel)
        Me._pipeDiameterEditPanel.Location = New System.Drawing.Point(17, 5)
        Me._pipeDiameterEditPanel.Name = "_pipeDiameterEditPanel"
        Me._pipeDiameterEditPanel.Size = New System.Drawing.Size(205, 135)
        Me._pipeDiameterEditPanel.TabIndex = 15
        Me._pipeDiameterEditPanel.Visible = False
        '
        '_diameterEditTableLayoutPanel
        '
        Me._diameterEditTableLayoutPanel.BackColor = System.Drawing.Color.Transparent
        Me._diameterEditTableLayoutPanel.ColumnCount = 3
        Me._diameterEditTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 95.0!))
        Me._diameterEditTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me._diameterEditTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 95.0!))
        Me._diameterEditTableLayoutPanel.Controls.Add(Me._preSizeDiaEditLabel, 2, 3)
        Me._diameterEditTableLayoutPanel.Controls.Add(Me._machDiaEditLabel, 0, 3)
        Me._diameterEditTableLayoutPanel.Controls.Add(Me._gazDiaEditPictureBox, 2, 2)
        Me._diameterEditTableLayoutPanel.Controls.Add(Me._liqDiaEditPictureBox, 0, 2)
        Me._diameterEditTableLayoutPanel.Controls.Add(Me._gazDiaEditCombo, 2, 1)
        Me._diameterEditTableLayoutPanel.Controls.Add(Me._liqDiaEditCombo, 0, 1)
        Me._diameterEditTableLayoutPanel.Controls.Add(Me._gpDiaEditLabel, 2, 0)
        Me._diameterEditTableLayoutPanel.Controls.Add(Me._lpDiaEditLabel, 0, 0)
        Me._diameterEditTableLayoutPanel.Controls.Add(Me._xDialogLabel, 1, 1)
        Me._diameterEditTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._diameterEditTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me._diameterEditTableLayoutPanel.Name = "_diameterEditTableLayoutPanel"
        Me._diameterEditTableLayoutPanel.RowCount = 4
        Me._diameterEditTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me._diameterEditTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me._diameterEditTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 73.0!))
        Me._diameterEditTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me._diameterEditTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me._diameterEditTableLayoutPanel.Size = New System.Drawing.Size(205, 135)
        Me._diameterEditTableLayoutPanel.TabIndex = 2
        '
        '_preSizeDiaEditLabel
        '
        Me._preSizeDiaEditLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._preSizeDiaEditLabel.Location = New System.Drawing.Point(113, 115)
        Me._preSizeDiaEditLabel.Name = "_preSizeDiaEditLabel"
        Me._preSizeDiaEditLabel.Size = New System.Drawing.Size(89, _histryFileShowCount)
        Me._preSizeDiaEditLabel.TabIndex = 0
        Me._preSizeDiaEditLabel.Text = "x  /  x"
        Me._preSizeDiaEditLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_machDiaEditLabel
        '
        Me._machDiaEditLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._machDiaEditLabel.Location = New System.Drawing.Point(3, 115)
        Me._machDiaEditLabel.Name = "_machDiaEditLabel"
        Me._machDiaEditLabel.Size = New System.Drawing.Size(89, _histryFileShowCount)
        Me._machDiaEditLabel.TabIndex = 7
        Me._machDiaEditLabel.Text = "正規サイズ" & "  :"
        Me._machDiaEditLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_gazDiaEditPictureBox
        '
        Me._gazDiaEditPictureBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._gazDiaEditPictureBox.Location = New System.Drawing.Point(113, 45)
        Me._gazDiaEditPictureBox.Name = "_gazDiaEditPictureBox"
        Me._gazDiaEditPictureBox.Size = New System.Drawing.Size(89, 67)
        Me._gazDiaEditPictureBox.TabIndex = 5
        Me._gazDiaEditPictureBox.TabStop = False
        '
        '_liqDiaEditPictureBox
        '
        Me._liqDiaEditPictureBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._liqDiaEditPictureBox.Location = New System.Drawing.Point(3, 45)
        Me._liqDiaEditPictureBox.Name = "_liqDiaEditPictureBox"
        Me._liqDiaEditPictureBox.Size = New System.Drawing.Size(89, 67)
        Me._liqDiaEditPictureBox.TabIndex = 4
        Me._liqDiaEditPictureBox.TabStop = False
        '
        '_gazDiaEditCombo
        '
        Me._gazDiaEditCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me._gazDiaEditCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._gazDiaEditCombo.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me._gazDiaEditCombo.FormattingEnabled = True
        Me._gazDiaEditCombo.Location = New System.Drawing.Point(113, 18)
        Me._gazDiaEditCombo.Name = "_gazDiaEditCombo"
        Me._gazDiaEditCombo.Size = New System.Drawing.Size(89, 23)
        Me._gazDiaEditCombo.TabIndex = 3
        '
        '_liqDiaEditCombo
        '
        Me._liqDiaEditCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me._liqDiaEditCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._liqDiaEditCombo.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me._liqDiaEditCombo.FormattingEnabled = True
        Me._liqDiaEditCombo.Location = New System.Drawing.Point(3, 18)
        Me._liqDiaEditCombo.Name = "_liqDiaEditCombo"
        Me._liqDiaEditCombo.Size = New System.Drawing.Size(89, 23)
        Me._liqDiaEditCombo.TabIndex = 2
        '
        '_gpDiaEditLabel
        '
        Me._gpDiaEditLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._gpDiaEditLabel.Location = New System.Drawing.Point(113, 0)
        Me._gpDiaEditLabel.Name = "_gpDiaEditLabel"
        Me._gpDiaEditLabel.Size = New System.Drawing.Size(89, 15)
        Me._gpDiaEditLabel.TabIndex = 1
        Me._gpDiaEditLabel.Text = "ガス管(mmφ)"
        Me._gpDiaEditLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_lpDiaEditLabel
        '
        Me._lpDiaEditLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._lpDiaEditLabel.Location = New System.Drawing.Point(3, 0)
        Me._lpDiaEditLabel.Name = "_lpDiaEditLabel"
        Me._lpDiaEditLabel.Size = New System.Drawing.Size(89, 15)
        Me._lpDiaEditLabel.TabIndex = 0
        Me._lpDiaEditLabel.Text = "液管(mmφ)"
        Me._lpDiaEditLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_xDialogLabel
        '
        Me._xDialogLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._xDialogLabel.Location = New System.Drawing.Point(98, 15)
        Me._xDialogLabel.Name = "_xDialogLabel"
        Me._xDialogLabel.Size = New System.Drawing.Size(9, 27)
        Me._xDialogLabel.TabIndex = 6
        Me._xDialogLabel.Text = "/"
        Me._xDialogLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_isometricViewC1DockingTabPage
        '
        Me._isometricViewC1DockingTabPage.Location = New System.Drawing.Point(1, 25)
        Me._isometricViewC1DockingTabPage.Name = "_isometricViewC1DockingTabPage"
        Me._isometricViewC1DockingTabPage.Size = New System.Drawing.Size(745, 315)
        Me._isometricViewC1DockingTabPage.TabBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._isometricViewC1DockingTabPage.TabForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me._isometricViewC1DockingTabPage.TabIndex = 4
        Me._isometricViewC1DockingTabPage.Tag = "D0001F0479"
        Me._isometricViewC1DockingTabPage.Text = "3D View"
        '
        '_errorListC1CommandDock
        '
        Me._errorListC1CommandDock.Controls.Add(Me._errorListC1DockingTab)
        Me._errorListC1CommandDock.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._errorListC1CommandDock.Id = 21
        Me._errorListC1CommandDock.Location = New System.Drawing.Point(248, 347)
        Me._errorListC1CommandDock.Name = "_errorListC1CommandDock"
        Me._errorListC1CommandDock.Size = New System.Drawing.Size(747, 170)
        '
        '_errorListC1DockingTab
        '
        Me._errorListC1DockingTab.AcceptsCtrlTab = False
        Me._errorListC1DockingTab.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me._errorListC1DockingTab.Animate = False
        Me._errorListC1DockingTab.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._errorListC1DockingTab.CanAutoHide = True
        Me._errorListC1DockingTab.Controls.Add(Me._errorListDockingTab)
        Me._errorListC1DockingTab.Location = New System.Drawing.Point(0, 0)
        Me._errorListC1DockingTab.Name = "_errorListC1DockingTab"
        Me._errorListC1DockingTab.ShowCaption = True
        Me._errorListC1DockingTab.ShowSingleTab = False
        Me._errorListC1DockingTab.Size = New System.Drawing.Size(747, 170)
        Me._errorListC1DockingTab.TabIndex = 0
        Me._errorListC1DockingTab.TabSizeMode = CType(2, C1.Win.C1Command.TabSizeModeEnum)
        Me._errorListC1DockingTab.TabsSpacing = 0
        Me._errorListC1DockingTab.TabStyle = CType(2, C1.Win.C1Command.TabStyleEnum)
        Me._errorListC1DockingTab.Tag = "D0001F0234"
        Me._errorListC1DockingTab.VisualStyle = CType(12, C1.Win.C1Command.VisualStyle)
        Me._errorListC1DockingTab.VisualStyleBase = CType(12, C1.Win.C1Command.VisualStyle)
        '
        '_errorListDockingTab
        '
        Me._errorListDockingTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._errorListDockingTab.CaptionText = "Error List"
        Me._errorListDockingTab.CaptionVisible = True
        Me._errorListDockingTab.CausesValidation = False
        Me._errorListDockingTab.CloseTabBehavior = CType(1, C1.Win.C1Command.CloseTabBehavior)
        Me._errorListDockingTab.Controls.Add(Me._errorListC1FlexGrid)
        Me._errorListDockingTab.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._errorListDockingTab.Location = New System.Drawing.Point(0, 3)
        Me._errorListDockingTab.Name = "_errorListDockingTab"
        Me._errorListDockingTab.Size = New System.Drawing.Size(747, 166)
        Me._errorListDockingTab.TabIndex = 0
        Me._errorListDockingTab.Tag = "D0001F0234"
        Me._errorListDockingTab.Text = "Error List"
        '
        '_errorListC1FlexGrid
        '
        Me._errorListC1FlexGrid.AllowEditing = False
        Me._errorListC1FlexGrid.BorderStyle = CType(1, C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum)
        Me._errorListC1FlexGrid.ColumnInfo = resources.GetString("_errorListC1FlexGrid.ColumnInfo")
        Me._errorListC1FlexGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._errorListC1FlexGrid.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._errorListC1FlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._errorListC1FlexGrid.Location = New System.Drawing.Point(0, 25)
        Me._errorListC1FlexGrid.Name = "_errorListC1FlexGrid"
        Me._errorListC1FlexGrid.Rows.Count = 5
        Me._errorListC1FlexGrid.Rows.DefaultSize = 18
        Me._errorListC1FlexGrid.ShowThemedHeaders = CType(1, C1.Win.C1FlexGrid.ShowThemedHeadersEnum)
        Me._errorListC1FlexGrid.Size = New System.Drawing.Size(747, 141)
        Me._errorListC1FlexGrid.StyleInfo = resources.GetString("_errorListC1FlexGrid.StyleInfo")
        Me._errorListC1FlexGrid.TabIndex = 0
        Me._errorListC1FlexGrid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
        '
        '_systemInformationC1CommandDock
        '
        Me._systemInformationC1CommandDock.BackColor = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(238, Byte), Integer))
        Me._systemInformationC1CommandDock.Controls.Add(Me._systemInformationC1DockingTab)
        Me._systemInformationC1CommandDock.Dock = System.Windows.Forms.DockStyle.Right
        Me._systemInformationC1CommandDock.Id = 13
        Me._systemInformationC1CommandDock.Location = New System.Drawing.Point(995, 6)
        Me._systemInformationC1CommandDock.MinimumSize = New System.Drawing.Size(60, 0)
        Me._systemInformationC1CommandDock.Name = "_systemInformationC1CommandDock"
        Me._systemInformationC1CommandDock.Size = New System.Drawing.Size(350, 511)
        '
        '_systemInformationC1DockingTab
        '
        Me._systemInformationC1DockingTab.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me._systemInformationC1DockingTab.Animate = False
        Me._systemInformationC1DockingTab.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._systemInformationC1DockingTab.CanAutoHide = True
        Me._systemInformationC1DockingTab.Controls.Add(Me.C1DockingTabPage2)
        Me._systemInformationC1DockingTab.Controls.Add(Me.C1DockingTabPage6)
        Me._systemInformationC1DockingTab.Controls.Add(Me.C1DockingTabPage7)
        Me._systemInformationC1DockingTab.Controls.Add(Me._accessoriesTabPage)
        Me._systemInformationC1DockingTab.Controls.Add(Me._roomLoadTabPage)
        Me._systemInformationC1DockingTab.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me._systemInformationC1DockingTab.HotTrack = True
        Me._systemInformationC1DockingTab.Location = New System.Drawing.Point(0, 0)
        Me._systemInformationC1DockingTab.Name = "_systemInformationC1DockingTab"
        Me._systemInformationC1DockingTab.Padding = New System.Drawing.Point(1, 3)
        Me._systemInformationC1DockingTab.SelectedIndex = 4
        Me._systemInformationC1DockingTab.ShowCaption = True
        Me._systemInformationC1DockingTab.Size = New System.Drawing.Size(350, 511)
        Me._systemInformationC1DockingTab.TabAreaSpacing = 1
        Me._systemInformationC1DockingTab.TabIndex = 0
        Me._systemInformationC1DockingTab.TabLook = CType(1, C1.Win.C1Command.ButtonLookFlags)
        Me._systemInformationC1DockingTab.TabsSpacing = 0
        Me._systemInformationC1DockingTab.Tag = "D0001F0302"
        Me._systemInformationC1DockingTab.VisualStyle = CType(4, C1.Win.C1Command.VisualStyle)
        Me._systemInformationC1DockingTab.VisualStyleBase = CType(4, C1.Win.C1Command.VisualStyle)
        '
        'C1DockingTabPage2
        '
        Me.C1DockingTabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.C1DockingTabPage2.CaptionText = "System Information"
        Me.C1DockingTabPage2.CaptionVisible = True
        Me.C1DockingTabPage2.Controls.Add(Me._C1DockingTabPage2Panel)
        Me.C1DockingTabPage2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C1DockingTabPage2.Location = New System.Drawing.Point(0, 0)
        Me.C1DockingTabPage2.Name = "C1DockingTabPage2"
        Me.C1DockingTabPage2.Size = New System.Drawing.Size(347, 484)
        Me.C1DockingTabPage2.TabBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.C1DockingTabPage2.TabBackColorSelected = System.Drawing.Color.White
        Me.C1DockingTabPage2.TabForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.C1DockingTabPage2.TabIndex = 0
        Me.C1DockingTabPage2.Tag = "D0001F0306"
        Me.C1DockingTabPage2.Text = "Main"

        '
        '_C1DockingTabPage2Panel
        '
        Me._C1DockingTabPage2Panel.ColumnCount = 1
        Me._C1DockingTabPage2Panel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me._C1DockingTabPage2Panel.Controls.Add(Me._systemInformationC1FlexGrid, 0, 0)
        Me._C1DockingTabPage2Panel.Controls.Add(Me._limitOverPanel, 0, 1)
        Me._C1DockingTabPage2Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._C1DockingTabPage2Panel.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me._C1DockingTabPage2Panel.Location = New System.Drawing.Point(0, 25)
        Me._C1DockingTabPage2Panel.Name = "_C1DockingTabPage2Panel"
        Me._C1DockingTabPage2Panel.RowCount = 2
        Me._C1DockingTabPage2Panel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me._C1DockingTabPage2Panel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me._C1DockingTabPage2Panel.Size = New System.Drawing.Size(347, 459)
        Me._C1DockingTabPage2Panel.TabIndex = 0
        '
        '_systemInformationC1FlexGrid
        '
        Me._systemInformationC1FlexGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me._systemInformationC1FlexGrid.BorderStyle = CType(1, C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum)
        Me._systemInformationC1FlexGrid.ColumnInfo = resources.GetString("_systemInformationC1FlexGrid.ColumnInfo")
        Me._systemInformationC1FlexGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._systemInformationC1FlexGrid.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._systemInformationC1FlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._systemInformationC1FlexGrid.Location = New System.Drawing.Point(3, 3)
        Me._systemInformationC1FlexGrid.Name = "_systemInformationC1FlexGrid"
        Me._systemInformationC1FlexGrid.Rows.DefaultSize = 18
        Me._systemInformationC1FlexGrid.Size = New System.Drawing.Size(341, 407)
        Me._systemInformationC1FlexGrid.StyleInfo = resources.GetString("_systemInformationC1FlexGrid.StyleInfo")
        Me._systemInformationC1FlexGrid.TabIndex = 0
        Me._systemInformationC1FlexGrid.UseCompatibleTextRendering = True
        Me._systemInformationC1FlexGrid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
        '
        '_limitOverPanel
        '
        Me._limitOverPanel.ColumnCount = 3
        Me._limitOverPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 119.0!))
        Me._limitOverPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 5.0!))
        Me._limitOverPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me._limitOverPanel.Controls.Add(Me._limitOverReqButton, 0, 0)
        Me._limitOverPanel.Controls.Add(Me._limitOverReceiveButton, 2, 0)
        Me._limitOverPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._limitOverPanel.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me._limitOverPanel.Location = New System.Drawing.Point(3, 416)
        Me._limitOverPanel.Name = "_limitOverPanel"
        Me._limitOverPanel.Padding = New System.Windows.Forms.Padding(13, 8, 8, 8)
        Me._limitOverPanel.RowCount = 1
        Me._limitOverPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me._limitOverPanel.Size = New System.Drawing.Size(341, 40)
        Me._limitOverPanel.TabIndex = 1
        Me._limitOverPanel.Visible = False
        '
        '_limitOverReqButton
        '
        Me._limitOverReqButton.BackColor = System.Drawing.SystemColors.Control
        Me._limitOverReqButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me._limitOverReqButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._limitOverReqButton.Location = New System.Drawing.Point(13, 8)
        Me._limitOverReqButton.Margin = New System.Windows.Forms.Padding(0)
        Me._limitOverReqButton.Name = "_limitOverReqButton"
        Me._limitOverReqButton.Size = New System.Drawing.Size(119, 24)
        Me._limitOverReqButton.TabIndex = 0
        Me._limitOverReqButton.Tag = "D0073F0000"
        Me._limitOverReqButton.Text = "Request override"
        Me._limitOverReqButton.UseVisualStyleBackColor = False
        '
        '_limitOverReceiveButton
        '
        Me._limitOverReceiveButton.AutoEllipsis = True
        Me._limitOverReceiveButton.BackColor = System.Drawing.SystemColors.Control
        Me._limitOverReceiveButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me._limitOverReceiveButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._limitOverReceiveButton.Location = New System.Drawing.Point(137, 8)
        Me._limitOverReceiveButton.Margin = New System.Windows.Forms.Padding(0)
        Me._limitOverReceiveButton.Name = "_limitOverReceiveButton"
        Me._limitOverReceiveButton.Size = New System.Drawing.Size(196, 24)
        Me._limitOverReceiveButton.TabIndex = 1
        Me._limitOverReceiveButton.Tag = "D0073F0009"
        Me._limitOverReceiveButton.Text = "Receive override codes"
        Me._limitOverReceiveButton.UseVisualStyleBackColor = False
        '
        'C1DockingTabPage6
        '
        Me.C1DockingTabPage6.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.C1DockingTabPage6.CaptionText = "System Information"
        Me.C1DockingTabPage6.CaptionVisible = True
        Me.C1DockingTabPage6.Controls.Add(Me._unitPropertiesFlexGrid)
        Me.C1DockingTabPage6.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.C1DockingTabPage6.Location = New System.Drawing.Point(0, 0)
        Me.C1DockingTabPage6.Name = "C1DockingTabPage6"
        Me.C1DockingTabPage6.Size = New System.Drawing.Size(347, 484)
        Me.C1DockingTabPage6.TabBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.C1DockingTabPage6.TabBackColorSelected = System.Drawing.Color.White
        Me.C1DockingTabPage6.TabForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.C1DockingTabPage6.TabIndex = 1
        Me.C1DockingTabPage6.Tag = "D0001F0490"
        Me.C1DockingTabPage6.Text = "Unit Properties"
        '
        '_unitPropertiesFlexGrid
        '
        Me._unitPropertiesFlexGrid.AllowEditing = False
        Me._unitPropertiesFlexGrid.ColumnInfo = "3,1,0,0,0,100,Columns:0{AllowDragging:False;}" & ChrW(9) & "1{Width:180;Caption:""" & "Property Name" & """;AllowDragging:False;AllowEditing:False;}" & ChrW(9) & "2{Width:91;Caption:""" & "Values" & """;AllowDragging:False;AllowEditing:False;}" & ChrW(9) & ""
        Me._unitPropertiesFlexGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unitPropertiesFlexGrid.ExtendLastCol = True
        Me._unitPropertiesFlexGrid.Location = New System.Drawing.Point(0, 25)
        Me._unitPropertiesFlexGrid.Name = "_unitPropertiesFlexGrid"
        Me._unitPropertiesFlexGrid.Rows.Count = 1
        Me._unitPropertiesFlexGrid.Rows.DefaultSize = _histryFileShowCount
        Me._unitPropertiesFlexGrid.Size = New System.Drawing.Size(347, 459)
        Me._unitPropertiesFlexGrid.StyleInfo = resources.GetString("_unitPropertiesFlexGrid.StyleInfo")
        Me._unitPropertiesFlexGrid.TabIndex = 0
        Me._unitPropertiesFlexGrid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
        '
        'C1DockingTabPage7
        '
        Me.C1DockingTabPage7.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.C1DockingTabPage7.CaptionText = "System Information"
        Me.C1DockingTabPage7.CaptionVisible = True
        Me.C1DockingTabPage7.Controls.Add(Me._kitListFlexGrid)
        Me.C1DockingTabPage7.Controls.Add(Me._sortButtonPanel)
        Me.C1DockingTabPage7.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.C1DockingTabPage7.Location = New System.Drawing.Point(0, 0)
        Me.C1DockingTabPage7.Name = "C1DockingTabPage7"
        Me.C1DockingTabPage7.Size = New System.Drawing.Size(347, 484)
        Me.C1DockingTabPage7.TabBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.C1DockingTabPage7.TabBackColorSelected = System.Drawing.Color.White
        Me.C1DockingTabPage7.TabForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.C1DockingTabPage7.TabIndex = 2
        Me.C1DockingTabPage7.Tag = "D0001F0491"
        Me.C1DockingTabPage7.Text = "Kit List"
        '
        '_kitListFlexGrid
        '
        Me._kitListFlexGrid.AllowEditing = False
        Me._kitListFlexGrid.ColumnInfo = "4,1,0,0,0,100,Columns:"
        Me._kitListFlexGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._kitListFlexGrid.Location = New System.Drawing.Point(0, 56)
        Me._kitListFlexGrid.Name = "_kitListFlexGrid"
        Me._kitListFlexGrid.Rows.Count = 2
        Me._kitListFlexGrid.Rows.DefaultSize = _histryFileShowCount
        Me._kitListFlexGrid.Size = New System.Drawing.Size(347, 428)
        Me._kitListFlexGrid.StyleInfo = resources.GetString("_kitListFlexGrid.StyleInfo")
        Me._kitListFlexGrid.TabIndex = 1
        Me._kitListFlexGrid.UseCompatibleTextRendering = True
        Me._kitListFlexGrid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
        '
        '_sortButtonPanel
        '
        Me._sortButtonPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._sortButtonPanel.Controls.Add(Me._ListKitTypeOrder)
        Me._sortButtonPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._sortButtonPanel.Location = New System.Drawing.Point(0, 25)
        Me._sortButtonPanel.Name = "_sortButtonPanel"
        Me._sortButtonPanel.Size = New System.Drawing.Size(347, 31)
        Me._sortButtonPanel.TabIndex = 2
        '
        '_ListKitTypeOrder
        '
        Me._ListKitTypeOrder.Location = New System.Drawing.Point(3, 3)
        Me._ListKitTypeOrder.Name = "_ListKitTypeOrder"
        Me._ListKitTypeOrder.Size = New System.Drawing.Size(75, 23)
        Me._ListKitTypeOrder.TabIndex = 0
        Me._ListKitTypeOrder.Text = "Button1"
        Me._ListKitTypeOrder.UseVisualStyleBackColor = True
        '
        '_accessoriesTabPage
        '
        Me._accessoriesTabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._accessoriesTabPage.CaptionText = "System Information"
        Me._accessoriesTabPage.CaptionVisible = True
        Me._accessoriesTabPage.Controls.Add(Me._accessoriesFlexGrid)
        Me._accessoriesTabPage.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me._accessoriesTabPage.Location = New System.Drawing.Point(0, 0)
        Me._accessoriesTabPage.Name = "_accessoriesTabPage"
        Me._accessoriesTabPage.Size = New System.Drawing.Size(347, 484)
        Me._accessoriesTabPage.TabBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._accessoriesTabPage.TabBackColorSelected = System.Drawing.Color.White
        Me._accessoriesTabPage.TabForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me._accessoriesTabPage.TabIndex = 4
        Me._accessoriesTabPage.Tag = "D0001F0296"
        Me._accessoriesTabPage.Text = "Accessories"
        '
        '_accessoriesFlexGrid
        '
        Me._accessoriesFlexGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me._accessoriesFlexGrid.AllowEditing = False
        Me._accessoriesFlexGrid.ColumnInfo = resources.GetString("_accessoriesFlexGrid.ColumnInfo")
        Me._accessoriesFlexGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me._accessoriesFlexGrid.Location = New System.Drawing.Point(0, 25)
        Me._accessoriesFlexGrid.Name = "_accessoriesFlexGrid"
        Me._accessoriesFlexGrid.Rows.Count = 1
        Me._accessoriesFlexGrid.Rows.DefaultSize = _histryFileShowCount
        Me._accessoriesFlexGrid.Size = New System.Drawing.Size(347, 459)
        Me._accessoriesFlexGrid.StyleInfo = resources.GetString("_accessoriesFlexGrid.StyleInfo")
        Me._accessoriesFlexGrid.TabIndex = 2
        Me._accessoriesFlexGrid.UseCompatibleTextRendering = True
        Me._accessoriesFlexGrid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
        '
        '_roomLoadTabPage
        '
        Me._roomLoadTabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._roomLoadTabPage.CaptionText = "System Information"
        Me._roomLoadTabPage.CaptionVisible = True
        Me._roomLoadTabPage.Controls.Add(Me._loadPanel)
        Me._roomLoadTabPage.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me._roomLoadTabPage.Location = New System.Drawing.Point(0, 0)
        Me._roomLoadTabPage.Name = "_roomLoadTabPage"
        Me._roomLoadTabPage.Padding = New System.Windows.Forms.Padding(5)
        Me._roomLoadTabPage.Size = New System.Drawing.Size(347, 484)
        Me._roomLoadTabPage.TabBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._roomLoadTabPage.TabBackColorSelected = System.Drawing.Color.White
        Me._roomLoadTabPage.TabForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me._roomLoadTabPage.TabIndex = 3
        Me._roomLoadTabPage.Tag = "D0001F0492"
        Me._roomLoadTabPage.Text = "Room Loads"
        '
        '_loadPanel
        '
        Me._loadPanel.AutoScroll = True
        Me._loadPanel.BackColor = System.Drawing.Color.White
        Me._loadPanel.Controls.Add(Me._loadTempFlexGrid)
        Me._loadPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._loadPanel.Location = New System.Drawing.Point(5, 30)
        Me._loadPanel.Name = "_loadPanel"
        Me._loadPanel.Size = New System.Drawing.Size(337, 449)
        Me._loadPanel.TabIndex = 0
        '
        '_loadTempFlexGrid
        '
        Me._loadTempFlexGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me._loadTempFlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me._loadTempFlexGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me._loadTempFlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._loadTempFlexGrid.BorderStyle = CType(3, C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum)
        Me._loadTempFlexGrid.ColumnInfo = resources.GetString("_loadTempFlexGrid.ColumnInfo")
        Me._loadTempFlexGrid.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me._loadTempFlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me._loadTempFlexGrid.Location = New System.Drawing.Point(10, FLOOR_GRID_0M_HEIGHT)
        Me._loadTempFlexGrid.Name = "_loadTempFlexGrid"
        Me._loadTempFlexGrid.Rows.Count = 4
        Me._loadTempFlexGrid.Rows.DefaultSize = 19
        Me._loadTempFlexGrid.Rows.Fixed = 0
        Me._loadTempFlexGrid.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me._loadTempFlexGrid.Size = New System.Drawing.Size(283, 94)
        Me._loadTempFlexGrid.StyleInfo = resources.GetString("_loadTempFlexGrid.StyleInfo")
        Me._loadTempFlexGrid.TabIndex = 0
        Me._loadTempFlexGrid.UseCompatibleTextRendering = True
        Me._loadTempFlexGrid.Visible = False
        Me._loadTempFlexGrid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Custom
        '
        '_toolBoxC1CommandDock
        '
        Me._toolBoxC1CommandDock.Controls.Add(Me._toolBoxC1DockingTab)
        Me._toolBoxC1CommandDock.Dock = System.Windows.Forms.DockStyle.Left
        Me._toolBoxC1CommandDock.Id = 6
        Me._toolBoxC1CommandDock.Location = New System.Drawing.Point(3, 6)
        Me._toolBoxC1CommandDock.MinimumSize = New System.Drawing.Size(60, 0)
        Me._toolBoxC1CommandDock.Name = "_toolBoxC1CommandDock"
        Me._toolBoxC1CommandDock.Size = New System.Drawing.Size(245, 511)
        '
        '_toolBoxC1DockingTab
        '
        Me._toolBoxC1DockingTab.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me._toolBoxC1DockingTab.Animate = False
        Me._toolBoxC1DockingTab.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._toolBoxC1DockingTab.CanAutoHide = True
        Me._toolBoxC1DockingTab.Controls.Add(Me._unitTabPage)
        Me._toolBoxC1DockingTab.Controls.Add(Me._accessoryTabPage)
        Me._toolBoxC1DockingTab.Controls.Add(Me._controllersTabPage)
        Me._toolBoxC1DockingTab.Controls.Add(Me._heatExchangerTabPage)
        Me._toolBoxC1DockingTab.Controls.Add(Me._ervKitTabPage)
        Me._toolBoxC1DockingTab.Controls.Add(Me._isometricViewTabPage)
        Me._toolBoxC1DockingTab.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._toolBoxC1DockingTab.HotTrack = True
        Me._toolBoxC1DockingTab.Location = New System.Drawing.Point(0, 0)
        Me._toolBoxC1DockingTab.Name = "_toolBoxC1DockingTab"
        Me._toolBoxC1DockingTab.Padding = New System.Drawing.Point(1, 3)
        Me._toolBoxC1DockingTab.SelectedIndex = 4
        Me._toolBoxC1DockingTab.ShowCaption = True
        Me._toolBoxC1DockingTab.Size = New System.Drawing.Size(245, 511)
        Me._toolBoxC1DockingTab.TabAreaSpacing = 1
        Me._toolBoxC1DockingTab.TabIndex = 0
        Me._toolBoxC1DockingTab.TabLook = CType(1, C1.Win.C1Command.ButtonLookFlags)
        Me._toolBoxC1DockingTab.TabsSpacing = 0
        Me._toolBoxC1DockingTab.Tag = "D0001F0052"
        Me._toolBoxC1DockingTab.VisualStyle = CType(4, C1.Win.C1Command.VisualStyle)
        Me._toolBoxC1DockingTab.VisualStyleBase = CType(4, C1.Win.C1Command.VisualStyle)
        '
        '_unitTabPage
        '
        Me._unitTabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._unitTabPage.CaptionText = "Toolbox"
        Me._unitTabPage.CaptionVisible = True
        Me._unitTabPage.Controls.Add(Me._unitListView)
        Me._unitTabPage.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._unitTabPage.Location = New System.Drawing.Point(0, 0)
        Me._unitTabPage.Name = "_unitTabPage"
        Me._unitTabPage.Size = New System.Drawing.Size(242, 487)
        Me._unitTabPage.TabBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._unitTabPage.TabBackColorSelected = System.Drawing.Color.White
        Me._unitTabPage.TabForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me._unitTabPage.TabIndex = 0
        Me._unitTabPage.Tag = "D0001F0295"
        Me._unitTabPage.Text = "Outdoor / Indoor"
        '
        '_unitListView
        '
        Me._unitListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me._unitListView.HoverSelection = True
        Me._unitListView.Location = New System.Drawing.Point(0, 25)
        Me._unitListView.MultiSelect = False
        Me._unitListView.Name = "_unitListView"
        Me._unitListView.ShowItemToolTips = True
        Me._unitListView.Size = New System.Drawing.Size(242, 462)
        Me._unitListView.TabIndex = 0
        Me._unitListView.TileSize = New System.Drawing.Size(180, 40)
        Me._unitListView.UseCompatibleStateImageBehavior = False
        Me._unitListView.View = System.Windows.Forms.View.Tile
        '
        '_accessoryTabPage
        '
        Me._accessoryTabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._accessoryTabPage.CaptionText = "Toolbox"
        Me._accessoryTabPage.CaptionVisible = True

    End Sub

End Class
