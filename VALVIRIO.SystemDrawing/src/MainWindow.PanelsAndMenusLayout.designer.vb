Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()

        Me._accessoryTabPage.Controls.Add(Me._customPanel)
        Me._accessoryTabPage.Controls.Add(Me._callIMSButton)
        Me._accessoryTabPage.Controls.Add(Me._accessoryListView)
        Me._accessoryTabPage.Controls.Add(Me._powerPanel)
        Me._accessoryTabPage.Controls.Add(Me._pipngPanel)
        Me._accessoryTabPage.Controls.Add(Me._wiringPanel)
        Me._accessoryTabPage.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._accessoryTabPage.Location = New System.Drawing.Point(0, 0)
        Me._accessoryTabPage.Name = "_accessoryTabPage"
        Me._accessoryTabPage.Size = New System.Drawing.Size(242, 487)
        Me._accessoryTabPage.TabBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._accessoryTabPage.TabBackColorSelected = System.Drawing.Color.White
        Me._accessoryTabPage.TabForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me._accessoryTabPage.TabIndex = 1
        Me._accessoryTabPage.Tag = "D0001F0296"
        Me._accessoryTabPage.Text = "Accessories"
        '
        '_customPanel
        '
        Me._customPanel.BackColor = System.Drawing.Color.White
        Me._customPanel.Controls.Add(Me._customLabel)
        Me._customPanel.Controls.Add(Me._callCustomButton)
        Me._customPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._customPanel.Location = New System.Drawing.Point(0, 270)
        Me._customPanel.Name = "_customPanel"
        Me._customPanel.Size = New System.Drawing.Size(242, 45)
        Me._customPanel.TabIndex = 4
        '
        '_customLabel
        '
        Me._customLabel.AutoSize = True
        Me._customLabel.BackColor = System.Drawing.Color.Transparent
        Me._customLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._customLabel.Location = New System.Drawing.Point(65, 15)
        Me._customLabel.Name = "_customLabel"
        Me._customLabel.Size = New System.Drawing.Size(75, 14)
        Me._customLabel.TabIndex = 5
        Me._customLabel.Tag = ""
        Me._customLabel.Text = "Custom Dialog"
        '
        '_callCustomButton
        '
        Me._callCustomButton.BackColor = System.Drawing.Color.White
        Me._callCustomButton.BackgroundImage = Global.Belsara.Properties.Resources.IMS_icon4
        Me._callCustomButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me._callCustomButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me._callCustomButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me._callCustomButton.Location = New System.Drawing.Point(0, 0)
        Me._callCustomButton.Name = "_callCustomButton"
        Me._callCustomButton.Size = New System.Drawing.Size(242, 45)
        Me._callCustomButton.TabIndex = 6
        Me._callCustomButton.UseVisualStyleBackColor = False
        '
        '_callIMSButton
        '
        Me._callIMSButton.BackColor = System.Drawing.Color.White
        Me._callIMSButton.BackgroundImage = Global.Belsara.Properties.Resources.IMS_icon4
        Me._callIMSButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me._callIMSButton.Controls.Add(Me._IMSLabel)
        Me._callIMSButton.Dock = System.Windows.Forms.DockStyle.Top
        Me._callIMSButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me._callIMSButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._callIMSButton.Location = New System.Drawing.Point(0, 225)
        Me._callIMSButton.Name = "_callIMSButton"
        Me._callIMSButton.Size = New System.Drawing.Size(242, 45)
        Me._callIMSButton.TabIndex = 2
        Me._callIMSButton.UseVisualStyleBackColor = False
        '
        '_IMSLabel
        '
        Me._IMSLabel.AutoSize = True
        Me._IMSLabel.BackColor = System.Drawing.Color.Transparent
        Me._IMSLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._IMSLabel.Location = New System.Drawing.Point(65, 15)
        Me._IMSLabel.Name = "_IMSLabel"
        Me._IMSLabel.Size = New System.Drawing.Size(51, 14)
        Me._IMSLabel.TabIndex = 3
        Me._IMSLabel.Tag = "D0001F1040"
        Me._IMSLabel.Text = "imsdialog"
        '
        '_accessoryListView
        '
        Me._accessoryListView.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me._accessoryListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me._accessoryListView.HotTracking = True
        Me._accessoryListView.HoverSelection = True
        Me._accessoryListView.Location = New System.Drawing.Point(0, 225)
        Me._accessoryListView.MultiSelect = False
        Me._accessoryListView.Name = "_accessoryListView"
        Me._accessoryListView.ShowItemToolTips = True
        Me._accessoryListView.Size = New System.Drawing.Size(242, 262)
        Me._accessoryListView.TabIndex = 0
        Me._accessoryListView.TileSize = New System.Drawing.Size(180, 40)
        Me._accessoryListView.UseCompatibleStateImageBehavior = False
        Me._accessoryListView.View = System.Windows.Forms.View.Tile
        '
        '_powerPanel
        '
        Me._powerPanel.BackColor = System.Drawing.Color.White
        Me._powerPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me._powerPanel.Controls.Add(Me._powerLabel)
        Me._powerPanel.Controls.Add(Me._powerEnterCheck)
        Me._powerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._powerPanel.Location = New System.Drawing.Point(0, 185)
        Me._powerPanel.Name = "_powerPanel"
        Me._powerPanel.Size = New System.Drawing.Size(242, 40)
        Me._powerPanel.TabIndex = 7
        '
        '_powerLabel
        '
        Me._powerLabel.AutoSize = True
        Me._powerLabel.BackColor = System.Drawing.Color.Transparent
        Me._powerLabel.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._powerLabel.Location = New System.Drawing.Point(65, 14)
        Me._powerLabel.Name = "_powerLabel"
        Me._powerLabel.Size = New System.Drawing.Size(147, 14)
        Me._powerLabel.TabIndex = 0
        Me._powerLabel.Tag = "D0001F1322"
        Me._powerLabel.Text = "Enter Power Wiring Mode"
        '
        '_powerEnterCheck
        '
        Me._powerEnterCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me._powerEnterCheck.BackgroundImage = Global.Belsara.Properties.Resources.power_edit
        Me._powerEnterCheck.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me._powerEnterCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me._powerEnterCheck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._powerEnterCheck.Location = New System.Drawing.Point(0, 0)
        Me._powerEnterCheck.Name = "_powerEnterCheck"
        Me._powerEnterCheck.Size = New System.Drawing.Size(242, 40)
        Me._powerEnterCheck.TabIndex = 0
        Me._powerEnterCheck.UseVisualStyleBackColor = True
        '
        '_pipngPanel
        '
        Me._pipngPanel.BackColor = System.Drawing.Color.White
        Me._pipngPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me._pipngPanel.Controls.Add(Me._slantingpipngLabel)
        Me._pipngPanel.Controls.Add(Me._pipngLabel)
        Me._pipngPanel.Controls.Add(Me._pipingSlantCheck)
        Me._pipngPanel.Controls.Add(Me._pipingNormalCheck)
        Me._pipngPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._pipngPanel.Location = New System.Drawing.Point(0, 105)
        Me._pipngPanel.Name = "_pipngPanel"
        Me._pipngPanel.Size = New System.Drawing.Size(242, 80)
        Me._pipngPanel.TabIndex = 1
        '
        '_slantingpipngLabel
        '
        Me._slantingpipngLabel.AutoSize = True
        Me._slantingpipngLabel.BackColor = System.Drawing.Color.Transparent
        Me._slantingpipngLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._slantingpipngLabel.Location = New System.Drawing.Point(65, 54)
        Me._slantingpipngLabel.Name = "_slantingpipngLabel"
        Me._slantingpipngLabel.Size = New System.Drawing.Size(133, 14)
        Me._slantingpipngLabel.TabIndex = 0
        Me._slantingpipngLabel.Tag = "D0001F0553"
        Me._slantingpipngLabel.Text = "Enter Slanting Piping Mode"
        '
        '_pipngLabel
        '
        Me._pipngLabel.AutoSize = True
        Me._pipngLabel.BackColor = System.Drawing.Color.Transparent
        Me._pipngLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._pipngLabel.Location = New System.Drawing.Point(65, 14)
        Me._pipngLabel.Name = "_pipngLabel"
        Me._pipngLabel.Size = New System.Drawing.Size(92, 14)
        Me._pipngLabel.TabIndex = 0
        Me._pipngLabel.Tag = "D0001F0515"
        Me._pipngLabel.Text = "Enter Piping Mode"
        '
        '_pipingSlantCheck
        '
        Me._pipingSlantCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me._pipingSlantCheck.BackgroundImage = Global.Belsara.Properties.Resources.pipe_slants
        Me._pipingSlantCheck.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me._pipingSlantCheck.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._pipingSlantCheck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._pipingSlantCheck.Location = New System.Drawing.Point(0, 40)
        Me._pipingSlantCheck.Name = "_pipingSlantCheck"
        Me._pipingSlantCheck.Size = New System.Drawing.Size(242, 40)
        Me._pipingSlantCheck.TabIndex = 1
        Me._pipingSlantCheck.UseVisualStyleBackColor = True
        '
        '_pipingNormalCheck
        '
        Me._pipingNormalCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me._pipingNormalCheck.BackgroundImage = Global.Belsara.Properties.Resources.pipe_normals
        Me._pipingNormalCheck.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me._pipingNormalCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me._pipingNormalCheck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._pipingNormalCheck.Location = New System.Drawing.Point(0, 0)
        Me._pipingNormalCheck.Name = "_pipingNormalCheck"
        Me._pipingNormalCheck.Size = New System.Drawing.Size(242, 40)
        Me._pipingNormalCheck.TabIndex = 0
        Me._pipingNormalCheck.UseVisualStyleBackColor = True
        '
        '_wiringPanel
        '
        Me._wiringPanel.BackColor = System.Drawing.Color.White
        Me._wiringPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me._wiringPanel.Controls.Add(Me._wireAddNameLabel)
        Me._wiringPanel.Controls.Add(Me._wiringLabel)
        Me._wiringPanel.Controls.Add(Me._wireAddNameCheck)
        Me._wiringPanel.Controls.Add(Me._wiringEnterCheck)
        Me._wiringPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me._wiringPanel.Location = New System.Drawing.Point(0, 25)
        Me._wiringPanel.Name = "_wiringPanel"
        Me._wiringPanel.Size = New System.Drawing.Size(242, 80)
        Me._wiringPanel.TabIndex = 5
        '
        '_wireAddNameLabel
        '
        Me._wireAddNameLabel.AutoSize = True
        Me._wireAddNameLabel.BackColor = System.Drawing.Color.Transparent
        Me._wireAddNameLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._wireAddNameLabel.Location = New System.Drawing.Point(65, 54)
        Me._wireAddNameLabel.Name = "_wireAddNameLabel"
        Me._wireAddNameLabel.Size = New System.Drawing.Size(79, 14)
        Me._wireAddNameLabel.TabIndex = 0
        Me._wireAddNameLabel.Tag = "D0001F1228"
        Me._wireAddNameLabel.Text = "Add WireName"
        '
        '_wiringLabel
        '
        Me._wiringLabel.AutoSize = True
        Me._wiringLabel.BackColor = System.Drawing.Color.Transparent
        Me._wiringLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._wiringLabel.Location = New System.Drawing.Point(65, 14)
        Me._wiringLabel.Name = "_wiringLabel"
        Me._wiringLabel.Size = New System.Drawing.Size(94, 14)
        Me._wiringLabel.TabIndex = 0
        Me._wiringLabel.Tag = "D0001F1227"
        Me._wiringLabel.Text = "Enter Wiring Mode"
        '
        '_wireAddNameCheck
        '
        Me._wireAddNameCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me._wireAddNameCheck.BackgroundImage = Global.Belsara.Properties.Resources.wire_name_u1u2
        Me._wireAddNameCheck.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me._wireAddNameCheck.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._wireAddNameCheck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._wireAddNameCheck.Location = New System.Drawing.Point(0, 40)
        Me._wireAddNameCheck.Name = "_wireAddNameCheck"
        Me._wireAddNameCheck.Size = New System.Drawing.Size(242, 40)
        Me._wireAddNameCheck.TabIndex = 1
        Me._wireAddNameCheck.UseVisualStyleBackColor = True
        '
        '_wiringEnterCheck
        '
        Me._wiringEnterCheck.Appearance = System.Windows.Forms.Appearance.Button
        Me._wiringEnterCheck.BackgroundImage = Global.Belsara.Properties.Resources.wire_edit
        Me._wiringEnterCheck.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me._wiringEnterCheck.Dock = System.Windows.Forms.DockStyle.Top
        Me._wiringEnterCheck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._wiringEnterCheck.Location = New System.Drawing.Point(0, 0)
        Me._wiringEnterCheck.Name = "_wiringEnterCheck"
        Me._wiringEnterCheck.Size = New System.Drawing.Size(242, 40)
        Me._wiringEnterCheck.TabIndex = 0
        Me._wiringEnterCheck.UseVisualStyleBackColor = True
        '
        '_controllersTabPage
        '
        Me._controllersTabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._controllersTabPage.CaptionText = "Toolbox"
        Me._controllersTabPage.CaptionVisible = True
        Me._controllersTabPage.Controls.Add(Me._controllersListView)
        Me._controllersTabPage.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._controllersTabPage.Location = New System.Drawing.Point(0, 0)
        Me._controllersTabPage.Name = "_controllersTabPage"
        Me._controllersTabPage.Size = New System.Drawing.Size(242, 487)
        Me._controllersTabPage.TabBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._controllersTabPage.TabBackColorSelected = System.Drawing.Color.White
        Me._controllersTabPage.TabForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me._controllersTabPage.TabIndex = 2
        Me._controllersTabPage.Tag = "D0001F0297"
        Me._controllersTabPage.Text = "Central Controllers"
        '
        '_controllersListView
        '
        Me._controllersListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me._controllersListView.Location = New System.Drawing.Point(0, 25)
        Me._controllersListView.Name = "_controllersListView"
        Me._controllersListView.Size = New System.Drawing.Size(242, 462)
        Me._controllersListView.TabIndex = 0
        Me._controllersListView.TileSize = New System.Drawing.Size(180, 40)
        Me._controllersListView.UseCompatibleStateImageBehavior = False
        Me._controllersListView.View = System.Windows.Forms.View.Tile
        '
        '_heatExchangerTabPage
        '
        Me._heatExchangerTabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._heatExchangerTabPage.CaptionText = "Toolbox"
        Me._heatExchangerTabPage.CaptionVisible = True
        Me._heatExchangerTabPage.Controls.Add(Me._heatExchangerListView)
        Me._heatExchangerTabPage.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._heatExchangerTabPage.Location = New System.Drawing.Point(0, 0)
        Me._heatExchangerTabPage.Name = "_heatExchangerTabPage"
        Me._heatExchangerTabPage.Size = New System.Drawing.Size(242, 487)
        Me._heatExchangerTabPage.TabBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._heatExchangerTabPage.TabBackColorSelected = System.Drawing.Color.White
        Me._heatExchangerTabPage.TabForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me._heatExchangerTabPage.TabIndex = 3
        Me._heatExchangerTabPage.Tag = "D0001F0298"
        Me._heatExchangerTabPage.Text = "Ventilators"
        '
        '_heatExchangerListView
        '
        Me._heatExchangerListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me._heatExchangerListView.Location = New System.Drawing.Point(0, 25)
        Me._heatExchangerListView.Name = "_heatExchangerListView"
        Me._heatExchangerListView.Size = New System.Drawing.Size(242, 462)
        Me._heatExchangerListView.TabIndex = 0
        Me._heatExchangerListView.TileSize = New System.Drawing.Size(180, 40)
        Me._heatExchangerListView.UseCompatibleStateImageBehavior = False
        Me._heatExchangerListView.View = System.Windows.Forms.View.Tile
        '
        '_ervKitTabPage
        '
        Me._ervKitTabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._ervKitTabPage.CaptionText = "Toolbox"
        Me._ervKitTabPage.CaptionVisible = True
        Me._ervKitTabPage.Controls.Add(Me._ervKitListView)
        Me._ervKitTabPage.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._ervKitTabPage.Location = New System.Drawing.Point(0, 0)
        Me._ervKitTabPage.Name = "_ervKitTabPage"
        Me._ervKitTabPage.Size = New System.Drawing.Size(242, 487)
        Me._ervKitTabPage.TabBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._ervKitTabPage.TabBackColorSelected = System.Drawing.Color.White
        Me._ervKitTabPage.TabForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me._ervKitTabPage.TabIndex = 4
        Me._ervKitTabPage.Tag = "D0059F0016"
        Me._ervKitTabPage.Text = "ERV"
        '
        '_ervKitListView
        '
        Me._ervKitListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ervKitListView.Location = New System.Drawing.Point(0, 25)
        Me._ervKitListView.Name = "_ervKitListView"
        Me._ervKitListView.Size = New System.Drawing.Size(242, 462)
        Me._ervKitListView.TabIndex = 1
        Me._ervKitListView.TileSize = New System.Drawing.Size(180, 40)
        Me._ervKitListView.UseCompatibleStateImageBehavior = False
        Me._ervKitListView.View = System.Windows.Forms.View.Tile
        '
        '_isometricViewTabPage
        '
        Me._isometricViewTabPage.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me._isometricViewTabPage.CaptionText = "Toolbox"
        Me._isometricViewTabPage.CaptionVisible = True
        Me._isometricViewTabPage.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._isometricViewTabPage.Location = New System.Drawing.Point(0, 0)
        Me._isometricViewTabPage.Name = "_isometricViewTabPage"
        Me._isometricViewTabPage.Size = New System.Drawing.Size(242, 487)
        Me._isometricViewTabPage.TabBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me._isometricViewTabPage.TabBackColorSelected = System.Drawing.Color.White
        Me._isometricViewTabPage.TabForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me._isometricViewTabPage.TabIndex = 5
        Me._isometricViewTabPage.Tag = "D0001F0489"
        Me._isometricViewTabPage.Text = "3D View Settings"
        '
        '_spacePanel
        '
        Me._spacePanel.Dock = System.Windows.Forms.DockStyle.Left
        Me._spacePanel.Location = New System.Drawing.Point(8, 8)
        Me._spacePanel.Name = "_spacePanel"
        Me._spacePanel.Size = New System.Drawing.Size(5, 24)
        Me._spacePanel.TabIndex = 2
        '
        '_startPanel
        '
        Me._startPanel.AutoScroll = True
        Me._startPanel.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me._startPanel.Controls.Add(Me._removeRecentAllLinkLabel)
        Me._startPanel.Controls.Add(Me.Label7)
        Me._startPanel.Controls.Add(Me.Label6)
        Me._startPanel.Controls.Add(Me.Label5)
        Me._startPanel.Controls.Add(Me.Label4)
        Me._startPanel.Controls.Add(Me.LinkLabel13)
        Me._startPanel.Controls.Add(Me.LinkLabel12)
        Me._startPanel.Controls.Add(Me.LinkLabel11)
        Me._startPanel.Controls.Add(Me.LinkLabel10)
        Me._startPanel.Controls.Add(Me.LinkLabel9)
        Me._startPanel.Controls.Add(Me.LinkLabel8)
        Me._startPanel.Controls.Add(Me.LinkLabel7)
        Me._startPanel.Controls.Add(Me.LinkLabel6)
        Me._startPanel.Controls.Add(Me.LinkLabel5)
        Me._startPanel.Controls.Add(Me.LinkLabel4)
        Me._startPanel.Controls.Add(Me.Label3)
        Me._startPanel.Controls.Add(Me._startDragAndDropModeLinkLabel)
        Me._startPanel.Controls.Add(Me._startDesignModeLinkLabel)
        Me._startPanel.Controls.Add(Me._baseHistryFileNameLinkLabel)
        Me._startPanel.Controls.Add(Me._startQuotationModeLinkLabel)
        Me._startPanel.Controls.Add(Me.Label2)
        Me._startPanel.Controls.Add(Me._productNameLabel)
        Me._startPanel.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._startPanel.Location = New System.Drawing.Point(651, 177)
        Me._startPanel.Name = "_startPanel"
        Me._startPanel.Padding = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me._startPanel.Size = New System.Drawing.Size(364, 316)
        Me._startPanel.TabIndex = 10
        '
        '_removeRecentAllLinkLabel
        '
        Me._removeRecentAllLinkLabel.AutoSize = True
        Me._removeRecentAllLinkLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._removeRecentAllLinkLabel.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._removeRecentAllLinkLabel.LinkColor = System.Drawing.Color.Black
        Me._removeRecentAllLinkLabel.Location = New System.Drawing.Point(113, 260)
        Me._removeRecentAllLinkLabel.Margin = New System.Windows.Forms.Padding(3)
        Me._removeRecentAllLinkLabel.Name = "_removeRecentAllLinkLabel"
        Me._removeRecentAllLinkLabel.Size = New System.Drawing.Size(17, 18)
        Me._removeRecentAllLinkLabel.TabIndex = _histryFileShowCount
        Me._removeRecentAllLinkLabel.TabStop = True
        Me._removeRecentAllLinkLabel.Tag = ""
        Me._removeRecentAllLinkLabel.Text = "×"
        Me._removeRecentAllLinkLabel.UseMnemonic = False
        Me._removeRecentAllLinkLabel.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(390, 150)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(169, 15)
        Me.Label7.TabIndex = 19
        Me.Label7.Text = "ここにリリース情報が表示されます。"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Green
        Me.Label6.Location = New System.Drawing.Point(900, 120)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(85, 15)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "30 September"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Green
        Me.Label5.Location = New System.Drawing.Point(390, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 15)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "New Release"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.Label4.ForeColor = System.Drawing.Color.Red
        Me.Label4.Location = New System.Drawing.Point(390, 90)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(139, 18)
        Me.Label4.TabIndex = 16
        Me.Label4.Tag = "D0001F0314"
        Me.Label4.Text = "Update Information"
        '
        'LinkLabel13
        '
        Me.LinkLabel13.AutoSize = True
        Me.LinkLabel13.Location = New System.Drawing.Point(40, 470)
        Me.LinkLabel13.Name = "LinkLabel13"
        Me.LinkLabel13.Size = New System.Drawing.Size(0, 15)
        Me.LinkLabel13.TabIndex = 15
        Me.LinkLabel13.UseMnemonic = False
        '
        'LinkLabel12
        '
        Me.LinkLabel12.AutoSize = True
        Me.LinkLabel12.Location = New System.Drawing.Point(40, 450)
        Me.LinkLabel12.Name = "LinkLabel12"
        Me.LinkLabel12.Size = New System.Drawing.Size(0, 15)
        Me.LinkLabel12.TabIndex = 14
        Me.LinkLabel12.UseMnemonic = False
        '
        'LinkLabel11
        '
        Me.LinkLabel11.AutoSize = True
        Me.LinkLabel11.Location = New System.Drawing.Point(40, 430)
        Me.LinkLabel11.Name = "LinkLabel11"
        Me.LinkLabel11.Size = New System.Drawing.Size(0, 15)
        Me.LinkLabel11.TabIndex = 13
        Me.LinkLabel11.UseMnemonic = False
        '
        'LinkLabel10
        '
        Me.LinkLabel10.AutoSize = True
        Me.LinkLabel10.Location = New System.Drawing.Point(40, 410)
        Me.LinkLabel10.Name = "LinkLabel10"
        Me.LinkLabel10.Size = New System.Drawing.Size(0, 15)
        Me.LinkLabel10.TabIndex = 12
        Me.LinkLabel10.UseMnemonic = False
        '
        'LinkLabel9
        '
        Me.LinkLabel9.AutoSize = True
        Me.LinkLabel9.Location = New System.Drawing.Point(40, 390)
        Me.LinkLabel9.Name = "LinkLabel9"
        Me.LinkLabel9.Size = New System.Drawing.Size(0, 15)
        Me.LinkLabel9.TabIndex = 11
        Me.LinkLabel9.UseMnemonic = False
        '
        'LinkLabel8
        '
        Me.LinkLabel8.AutoSize = True
        Me.LinkLabel8.Location = New System.Drawing.Point(40, 370)
        Me.LinkLabel8.Name = "LinkLabel8"
        Me.LinkLabel8.Size = New System.Drawing.Size(0, 15)
        Me.LinkLabel8.TabIndex = 10
        Me.LinkLabel8.UseMnemonic = False
        '
        'LinkLabel7
        '
        Me.LinkLabel7.AutoSize = True
        Me.LinkLabel7.Location = New System.Drawing.Point(40, 350)
        Me.LinkLabel7.Name = "LinkLabel7"
        Me.LinkLabel7.Size = New System.Drawing.Size(0, 15)
        Me.LinkLabel7.TabIndex = 9
        Me.LinkLabel7.UseMnemonic = False
        '
        'LinkLabel6
        '
        Me.LinkLabel6.AutoSize = True
        Me.LinkLabel6.Location = New System.Drawing.Point(40, 330)
        Me.LinkLabel6.Name = "LinkLabel6"
        Me.LinkLabel6.Size = New System.Drawing.Size(0, 15)
        Me.LinkLabel6.TabIndex = 8
        Me.LinkLabel6.UseMnemonic = False
        '
        'LinkLabel5
        '
        Me.LinkLabel5.AutoSize = True
        Me.LinkLabel5.Location = New System.Drawing.Point(40, 310)
        Me.LinkLabel5.Name = "LinkLabel5"
        Me.LinkLabel5.Size = New System.Drawing.Size(0, 15)
        Me.LinkLabel5.TabIndex = 7
        Me.LinkLabel5.UseMnemonic = False
        '
        'LinkLabel4
        '
        Me.LinkLabel4.AutoSize = True
        Me.LinkLabel4.Location = New System.Drawing.Point(40, 290)
        Me.LinkLabel4.Name = "LinkLabel4"
        Me.LinkLabel4.Size = New System.Drawing.Size(0, 15)
        Me.LinkLabel4.TabIndex = 6
        Me.LinkLabel4.UseMnemonic = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.Label3.Location = New System.Drawing.Point(40, 260)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 18)
        Me.Label3.TabIndex = 5
        Me.Label3.Tag = "D0001F0008"
        Me.Label3.Text = "Recent"
        '
        '_startDragAndDropModeLinkLabel
        '
        Me._startDragAndDropModeLinkLabel.AutoSize = True
        Me._startDragAndDropModeLinkLabel.Location = New System.Drawing.Point(50, 192)
        Me._startDragAndDropModeLinkLabel.Margin = New System.Windows.Forms.Padding(3)
        Me._startDragAndDropModeLinkLabel.Name = "_startDragAndDropModeLinkLabel"
        Me._startDragAndDropModeLinkLabel.Size = New System.Drawing.Size(108, 15)
        Me._startDragAndDropModeLinkLabel.TabIndex = 4
        Me._startDragAndDropModeLinkLabel.TabStop = True
        Me._startDragAndDropModeLinkLabel.Tag = "D0001F0313"
        Me._startDragAndDropModeLinkLabel.Text = "Drag & Drop Mode"
        Me._startDragAndDropModeLinkLabel.UseMnemonic = False
        '
        '_startDesignModeLinkLabel
        '
        Me._startDesignModeLinkLabel.AutoSize = True
        Me._startDesignModeLinkLabel.Location = New System.Drawing.Point(50, 171)
        Me._startDesignModeLinkLabel.Margin = New System.Windows.Forms.Padding(3)
        Me._startDesignModeLinkLabel.Name = "_startDesignModeLinkLabel"
        Me._startDesignModeLinkLabel.Size = New System.Drawing.Size(80, 15)
        Me._startDesignModeLinkLabel.TabIndex = 3
        Me._startDesignModeLinkLabel.TabStop = True
        Me._startDesignModeLinkLabel.Tag = "D0001F0312"
        Me._startDesignModeLinkLabel.Text = "Design Mode"
        '
        '_baseHistryFileNameLinkLabel
        '
        Me._baseHistryFileNameLinkLabel.AutoEllipsis = True
        Me._baseHistryFileNameLinkLabel.Location = New System.Drawing.Point(50, 290)
        Me._baseHistryFileNameLinkLabel.Margin = New System.Windows.Forms.Padding(3)
        Me._baseHistryFileNameLinkLabel.Name = "_baseHistryFileNameLinkLabel"
        Me._baseHistryFileNameLinkLabel.Size = New System.Drawing.Size(300, 15)
        Me._baseHistryFileNameLinkLabel.TabIndex = 2
        Me._baseHistryFileNameLinkLabel.TabStop = True
        Me._baseHistryFileNameLinkLabel.Text = "BaseItem"
        Me._baseHistryFileNameLinkLabel.Visible = False
        '
        '_startQuotationModeLinkLabel
        '
        Me._startQuotationModeLinkLabel.AutoSize = True
        Me._startQuotationModeLinkLabel.Location = New System.Drawing.Point(50, 150)
        Me._startQuotationModeLinkLabel.Margin = New System.Windows.Forms.Padding(3)
        Me._startQuotationModeLinkLabel.Name = "_startQuotationModeLinkLabel"
        Me._startQuotationModeLinkLabel.Size = New System.Drawing.Size(93, 15)
        Me._startQuotationModeLinkLabel.TabIndex = 2
        Me._startQuotationModeLinkLabel.TabStop = True
        Me._startQuotationModeLinkLabel.Tag = "D0001F0311"
        Me._startQuotationModeLinkLabel.Text = "Quotation Mode"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.Label2.Location = New System.Drawing.Point(40, 120)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 18)
        Me.Label2.TabIndex = 1
        Me.Label2.Tag = "D0001F0007"
        Me.Label2.Text = "Start"
        '
        '_productNameLabel
        '
        Me._productNameLabel.AutoSize = True
        Me._productNameLabel.Font = New System.Drawing.Font("Arial", 20.0!)
        Me._productNameLabel.Location = New System.Drawing.Point(40, 60)
        Me._productNameLabel.Name = "_productNameLabel"
        Me._productNameLabel.Size = New System.Drawing.Size(184, 32)
        Me._productNameLabel.TabIndex = 0
        Me._productNameLabel.Tag = "D0010F0001"
        Me._productNameLabel.Text = "Selection Tool"
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me.C1StatusBar1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C1StatusBar1.LeftPaneItems.Add(Me._filePathLabel)
        Me.C1StatusBar1.Location = New System.Drawing.Point(0, 674)
        Me.C1StatusBar1.Name = "C1StatusBar1"
        Me.C1StatusBar1.RightPaneItems.Add(Me._memoryInfoLabel)
        Me.C1StatusBar1.RightPaneItems.Add(Me._memoryInfoProgressBar)
        Me.C1StatusBar1.RightPaneItems.Add(Me._zoomLabel)
        Me.C1StatusBar1.RightPaneItems.Add(Me._zoomTrackBar)
        Me.C1StatusBar1.Size = New System.Drawing.Size(1348, 23)
        '
        '_filePathLabel
        '
        Me._filePathLabel.Name = "_filePathLabel"
        Me._filePathLabel.Text = "ラベル"
        '
        '_memoryInfoLabel
        '
        Me._memoryInfoLabel.Name = "_memoryInfoLabel"
        Me._memoryInfoLabel.Text = "ラベル"
        '
        '_memoryInfoProgressBar
        '
        Me._memoryInfoProgressBar.Name = "_memoryInfoProgressBar"
        '
        '_zoomLabel
        '
        Me._zoomLabel.Name = "_zoomLabel"
        Me._zoomLabel.Text = "label"
        '
        '_zoomTrackBar
        '
        Me._zoomTrackBar.Minimum = -100
        Me._zoomTrackBar.Name = "_zoomTrackBar"
        Me._zoomTrackBar.StepFrequency = 10
        Me._zoomTrackBar.TickFrequency = 100
        Me._zoomTrackBar.Width = 160
        '
        '_tabContextMenuStrip
        '
        Me._tabContextMenuStrip.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._tabContextMenuStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me._tabContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._addSystemMenuItem, Me._addSystemQuotationMenuItem, Me._duplicateSystemMenuItem, Me._deleteSystemMenuItem})
        Me._tabContextMenuStrip.Name = "ContextMenuStrip1"
        Me._tabContextMenuStrip.Size = New System.Drawing.Size(213, 92)
        '
        '_addSystemMenuItem
        '
        Me._addSystemMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._addSystemMenuItem.Name = "_addSystemMenuItem"
        Me._addSystemMenuItem.ShowShortcutKeys = False
        Me._addSystemMenuItem.Size = New System.Drawing.Size(212, 22)
        Me._addSystemMenuItem.Tag = "D0001F0541"
        Me._addSystemMenuItem.Text = "New System(Drag && Drop)"
        '
        '_addSystemQuotationMenuItem
        '
        Me._addSystemQuotationMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._addSystemQuotationMenuItem.Name = "_addSystemQuotationMenuItem"
        Me._addSystemQuotationMenuItem.Size = New System.Drawing.Size(212, 22)
        Me._addSystemQuotationMenuItem.Tag = "D0001F0542"
        Me._addSystemQuotationMenuItem.Text = "New System(Quotation)"
        '
        '_duplicateSystemMenuItem
        '
        Me._duplicateSystemMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._duplicateSystemMenuItem.Name = "_duplicateSystemMenuItem"
        Me._duplicateSystemMenuItem.Size = New System.Drawing.Size(212, 22)
        Me._duplicateSystemMenuItem.Tag = "D0001F0108"
        Me._duplicateSystemMenuItem.Text = "Duplicate System"
        '
        '_deleteSystemMenuItem
        '
        Me._deleteSystemMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._deleteSystemMenuItem.Name = "_deleteSystemMenuItem"
        Me._deleteSystemMenuItem.Size = New System.Drawing.Size(212, 22)
        Me._deleteSystemMenuItem.Tag = "D0001F0109"
        Me._deleteSystemMenuItem.Text = "Delete System"
        '
        '_editContextMenuStrip
        '
        Me._editContextMenuStrip.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._editContextMenuStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me._editContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._enterPipingModeMenuItem, Me._enterWiringModeMenuItem, Me._enterPowerWiringModeMenuItem, Me._modelMenuItem, Me._toolStripSeparator1, Me._cutMenuItem, Me._copyMenuItem, Me._pasteMenuItem, Me._deleteMenuItem, Me._resetMenuItem, Me._changeOrientationMenuItem, Me._toolStripSeparator2, Me._rotatedHeaderBranchMenuItem, Me._rotatedMultiFlowSelectorMenuItem, Me._deleteDownstreamPipesToolStripMenuItem, Me._autoTubingForHeaderBranchMenuItem, Me._autoTubingForMultiFlowSelectorMenuItem, Me._setGroupControlMenuItem, Me._releaseGroupControlMenuItem, Me._deleteAllPipesOnThisSystemMenuItem, Me._deleteAllUnconnectedPipesOnThisSystemMenuItem, Me._copyThisAndAllDownstreamToolStripMenuItem, Me._deleteThisAndAllDownstreamToolStripMenuItem, Me._deleteRiserToolStripMenuItem, Me._deleteUpRiserToolStripMenuItem, Me._deleteDownRiserToolStripMenuItem, Me._restoreToThroughRiserToolStripMenuItem, Me._switchFsSeriesToolStripMenuItem, Me._editPipeDiameter, Me._toolStripSeparator3, Me._roomToolStripMenuItem, Me._RotationToolStripMenuItem, Me._accessoriesToolStripMenuItem, Me._propertyMenuItem, Me._dxDetailStripMenuItem, Me._addressSettingMenuItem, Me._makeTCCLinkMenuItem, Me._removeThisTCCLinkFromSmartCompliantManagersMenuItem, Me._removeSystemFromTCCLinkMenuItem, Me._removeSoftwareMenuItem, Me._joinWithRS485MenuItem, Me._removeFromTCCLink1LeftMenuItem, Me._removeFromTCCLink2RightMenuItem, Me._settingOfRelayIFAddressToolStripMenuItem, Me._addDecorationMenuItem, Me._tccPositionMenuItem, Me._addPowerDecorationMenuItem, Me._addCircuitBreakerMenuItem, Me._toolStripSeparator4, Me._fsbatterymenu, Me._fssvAccGroupMenu, Me._fssv_GraphMenu, Me._pressureLostMenuItem, Me._addVentilationToolStripMenuItem, Me._removeVentilationToolStripMenuItem, Me._announcementModeOnToolStripMenuItem, Me._announcementModeOffToolStripMenuItem})
        Me._editContextMenuStrip.Name = "ContextMenuStrip1"
        Me._editContextMenuStrip.Size = New System.Drawing.Size(380, 1030)
        '
        '_enterPipingModeMenuItem
        '
        Me._enterPipingModeMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._enterPipingModeMenuItem.Name = "_enterPipingModeMenuItem"
        Me._enterPipingModeMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._enterPipingModeMenuItem.Tag = "D0001F0515"
        Me._enterPipingModeMenuItem.Text = "Enter Piping Mode"
        '
        '_enterWiringModeMenuItem
        '
        Me._enterWiringModeMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._enterWiringModeMenuItem.Name = "_enterWiringModeMenuItem"
        Me._enterWiringModeMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._enterWiringModeMenuItem.Tag = "D0001F1227"
        Me._enterWiringModeMenuItem.Text = "Enter Wiring Mode"
        '
        '_enterPowerWiringModeMenuItem
        '
        Me._enterPowerWiringModeMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._enterPowerWiringModeMenuItem.Name = "_enterPowerWiringModeMenuItem"
        Me._enterPowerWiringModeMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._enterPowerWiringModeMenuItem.Tag = "D0001F1322"
        Me._enterPowerWiringModeMenuItem.Text = "Enter Power Wiring Mode"
        '
        '_modelMenuItem
        '
        Me._modelMenuItem.Name = "_modelMenuItem"
        Me._modelMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._modelMenuItem.Tag = "D0001F0219"
        Me._modelMenuItem.Text = "Model"
        '
        '_toolStripSeparator1
        '
        Me._toolStripSeparator1.Name = "_toolStripSeparator1"
        Me._toolStripSeparator1.Size = New System.Drawing.Size(376, 6)
        '
        '_cutMenuItem
        '
        Me._cutMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._cutMenuItem.Name = "_cutMenuItem"
        Me._cutMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._cutMenuItem.Tag = "D0001F0034"
        Me._cutMenuItem.Text = "Cut"
        '
        '_copyMenuItem
        '
        Me._copyMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._copyMenuItem.Name = "_copyMenuItem"
        Me._copyMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._copyMenuItem.Tag = "D0001F0035"
        Me._copyMenuItem.Text = "Copy"
        '
        '_pasteMenuItem
        '
        Me._pasteMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._pasteMenuItem.Name = "_pasteMenuItem"
        Me._pasteMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._pasteMenuItem.Tag = "D0001F0036"
        Me._pasteMenuItem.Text = "Paste"
        '
        '_deleteMenuItem
        '
        Me._deleteMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._deleteMenuItem.Name = "_deleteMenuItem"
        Me._deleteMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._deleteMenuItem.Tag = "D0001F0037"
        Me._deleteMenuItem.Text = "Delete"
        '
        '_resetMenuItem
        '
        Me._resetMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._resetMenuItem.Name = "_resetMenuItem"
        Me._resetMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._resetMenuItem.Tag = "D0001F0516"
        Me._resetMenuItem.Text = "Reset the position"
        '
        '_changeOrientationMenuItem
        '
        Me._changeOrientationMenuItem.Name = "_changeOrientationMenuItem"
        Me._changeOrientationMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._changeOrientationMenuItem.Tag = "D0001F0481"
        Me._changeOrientationMenuItem.Text = "Bring To Front"
        '
        '_toolStripSeparator2
        '
        Me._toolStripSeparator2.Name = "_toolStripSeparator2"
        Me._toolStripSeparator2.Size = New System.Drawing.Size(376, 6)
        '
        '_rotatedHeaderBranchMenuItem
        '
        Me._rotatedHeaderBranchMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._headerBranchDefault0DegreeToolStripMenuItem, Me._headerBranchLeft90DegreeToolStripMenuItem, Me._headerBranch180DegreeToolStripMenuItem, Me._headerBranchRight90DegreeToolStripMenuItem})
        Me._rotatedHeaderBranchMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._rotatedHeaderBranchMenuItem.Name = "_rotatedHeaderBranchMenuItem"
        Me._rotatedHeaderBranchMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._rotatedHeaderBranchMenuItem.Tag = "D0001F0517"
        Me._rotatedHeaderBranchMenuItem.Text = "Rotated Header Branch"
        '
        '_headerBranchDefault0DegreeToolStripMenuItem
        '
        Me._headerBranchDefault0DegreeToolStripMenuItem.Name = "_headerBranchDefault0DegreeToolStripMenuItem"
        Me._headerBranchDefault0DegreeToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me._headerBranchDefault0DegreeToolStripMenuItem.Tag = "D0001F0518"
        Me._headerBranchDefault0DegreeToolStripMenuItem.Text = "Default 0 Degree"
        '
        '_headerBranchLeft90DegreeToolStripMenuItem
        '
        Me._headerBranchLeft90DegreeToolStripMenuItem.Name = "_headerBranchLeft90DegreeToolStripMenuItem"
        Me._headerBranchLeft90DegreeToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me._headerBranchLeft90DegreeToolStripMenuItem.Tag = "D0001F0519"
        Me._headerBranchLeft90DegreeToolStripMenuItem.Text = "Left 90 Degree"
        '
        '_headerBranch180DegreeToolStripMenuItem
        '
        Me._headerBranch180DegreeToolStripMenuItem.Name = "_headerBranch180DegreeToolStripMenuItem"
        Me._headerBranch180DegreeToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me._headerBranch180DegreeToolStripMenuItem.Tag = "D0001F0520"
        Me._headerBranch180DegreeToolStripMenuItem.Text = "180 Degree"
        '
        '_headerBranchRight90DegreeToolStripMenuItem
        '
        Me._headerBranchRight90DegreeToolStripMenuItem.Name = "_headerBranchRight90DegreeToolStripMenuItem"
        Me._headerBranchRight90DegreeToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me._headerBranchRight90DegreeToolStripMenuItem.Tag = "D0001F0521"
        Me._headerBranchRight90DegreeToolStripMenuItem.Text = "Right 90 Degree"
        '
        '_rotatedMultiFlowSelectorMenuItem
        '
        Me._rotatedMultiFlowSelectorMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._multiFlowSelectorDefault0DegreeToolStripMenuItem, Me._multiFlowSelectorLeft90DegreeToolStripMenuItem, Me._multiFlowSelector180DegreeToolStripMenuItem, Me._multiFlowSelectorRight90DegreeToolStripMenuItem})
        Me._rotatedMultiFlowSelectorMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._rotatedMultiFlowSelectorMenuItem.Name = "_rotatedMultiFlowSelectorMenuItem"
        Me._rotatedMultiFlowSelectorMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._rotatedMultiFlowSelectorMenuItem.Tag = "D0001F0522"
        Me._rotatedMultiFlowSelectorMenuItem.Text = "Rotated Multi Flow Selector"
        '
        '_multiFlowSelectorDefault0DegreeToolStripMenuItem
        '
        Me._multiFlowSelectorDefault0DegreeToolStripMenuItem.Name = "_multiFlowSelectorDefault0DegreeToolStripMenuItem"
        Me._multiFlowSelectorDefault0DegreeToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me._multiFlowSelectorDefault0DegreeToolStripMenuItem.Tag = "D0001F0518"
        Me._multiFlowSelectorDefault0DegreeToolStripMenuItem.Text = "Default 0 Degree"
        '
        '_multiFlowSelectorLeft90DegreeToolStripMenuItem
        '
        Me._multiFlowSelectorLeft90DegreeToolStripMenuItem.Name = "_multiFlowSelectorLeft90DegreeToolStripMenuItem"
        Me._multiFlowSelectorLeft90DegreeToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me._multiFlowSelectorLeft90DegreeToolStripMenuItem.Tag = "D0001F0519"
        Me._multiFlowSelectorLeft90DegreeToolStripMenuItem.Text = "Left 90 Degree"
        '
        '_multiFlowSelector180DegreeToolStripMenuItem
        '
        Me._multiFlowSelector180DegreeToolStripMenuItem.Name = "_multiFlowSelector180DegreeToolStripMenuItem"
        Me._multiFlowSelector180DegreeToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me._multiFlowSelector180DegreeToolStripMenuItem.Tag = "D0001F0520"
        Me._multiFlowSelector180DegreeToolStripMenuItem.Text = "180 Degree"
        '
        '_multiFlowSelectorRight90DegreeToolStripMenuItem
        '
        Me._multiFlowSelectorRight90DegreeToolStripMenuItem.Name = "_multiFlowSelectorRight90DegreeToolStripMenuItem"
        Me._multiFlowSelectorRight90DegreeToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me._multiFlowSelectorRight90DegreeToolStripMenuItem.Tag = "D0001F0521"
        Me._multiFlowSelectorRight90DegreeToolStripMenuItem.Text = "Right 90 Degree"
        '
        '_deleteDownstreamPipesToolStripMenuItem
        '
        Me._deleteDownstreamPipesToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._deleteDownstreamPipesToolStripMenuItem.Name = "_deleteDownstreamPipesToolStripMenuItem"
        Me._deleteDownstreamPipesToolStripMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._deleteDownstreamPipesToolStripMenuItem.Tag = "D0001F0523"
        Me._deleteDownstreamPipesToolStripMenuItem.Text = "Delete Downstream Pipes"
        '
        '_autoTubingForHeaderBranchMenuItem
        '
        Me._autoTubingForHeaderBranchMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._autoTubingForHeaderBranchMenuItem.Name = "_autoTubingForHeaderBranchMenuItem"
        Me._autoTubingForHeaderBranchMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._autoTubingForHeaderBranchMenuItem.Tag = "D0001F0524"
        Me._autoTubingForHeaderBranchMenuItem.Text = "Auto Tubing for Header Branch"
        '
        '_autoTubingForMultiFlowSelectorMenuItem
        '
        Me._autoTubingForMultiFlowSelectorMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._autoTubingForMultiFlowSelectorMenuItem.Name = "_autoTubingForMultiFlowSelectorMenuItem"
        Me._autoTubingForMultiFlowSelectorMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._autoTubingForMultiFlowSelectorMenuItem.Tag = "D0001F0525"
        Me._autoTubingForMultiFlowSelectorMenuItem.Text = "Auto Tubing for Multi Flow Selector "
        '
        '_setGroupControlMenuItem
        '
        Me._setGroupControlMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._setGroupControlMenuItem.Name = "_setGroupControlMenuItem"
        Me._setGroupControlMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._setGroupControlMenuItem.Tag = "D0001F0526"
        Me._setGroupControlMenuItem.Text = "Set Group Control"
        '
        '_releaseGroupControlMenuItem
        '
        Me._releaseGroupControlMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._releaseGroupControlMenuItem.Name = "_releaseGroupControlMenuItem"
        Me._releaseGroupControlMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._releaseGroupControlMenuItem.Tag = "D0001F0527"
        Me._releaseGroupControlMenuItem.Text = "Release Group Control"
        '
        '_deleteAllPipesOnThisSystemMenuItem
        '
        Me._deleteAllPipesOnThisSystemMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._deleteAllPipesOnThisSystemMenuItem.Name = "_deleteAllPipesOnThisSystemMenuItem"
        Me._deleteAllPipesOnThisSystemMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._deleteAllPipesOnThisSystemMenuItem.Tag = "D0001F0528"
        Me._deleteAllPipesOnThisSystemMenuItem.Text = "Delete all pipes on this system"
        '
        '_deleteAllUnconnectedPipesOnThisSystemMenuItem
        '
        Me._deleteAllUnconnectedPipesOnThisSystemMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._deleteAllUnconnectedPipesOnThisSystemMenuItem.Name = "_deleteAllUnconnectedPipesOnThisSystemMenuItem"
        Me._deleteAllUnconnectedPipesOnThisSystemMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._deleteAllUnconnectedPipesOnThisSystemMenuItem.Tag = "D0001F0529"
        Me._deleteAllUnconnectedPipesOnThisSystemMenuItem.Text = "Delete all unconnected pipes on this system"
        '
        '_copyThisAndAllDownstreamToolStripMenuItem
        '
        Me._copyThisAndAllDownstreamToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._copyThisAndAllDownstreamToolStripMenuItem.Name = "_copyThisAndAllDownstreamToolStripMenuItem"
        Me._copyThisAndAllDownstreamToolStripMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._copyThisAndAllDownstreamToolStripMenuItem.Tag = "D0001F0530"
        Me._copyThisAndAllDownstreamToolStripMenuItem.Text = "Copy This and All Downstream"
        '
        '_deleteThisAndAllDownstreamToolStripMenuItem
        '
        Me._deleteThisAndAllDownstreamToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._deleteThisAndAllDownstreamToolStripMenuItem.Name = "_deleteThisAndAllDownstreamToolStripMenuItem"
        Me._deleteThisAndAllDownstreamToolStripMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._deleteThisAndAllDownstreamToolStripMenuItem.Tag = "D0001F0531"
        Me._deleteThisAndAllDownstreamToolStripMenuItem.Text = "Delete This and All Downstream"
        '
        '_deleteRiserToolStripMenuItem
        '
        Me._deleteRiserToolStripMenuItem.Name = "_deleteRiserToolStripMenuItem"
        Me._deleteRiserToolStripMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._deleteRiserToolStripMenuItem.Text = "Delete"
        '
        '_deleteUpRiserToolStripMenuItem
        '
        Me._deleteUpRiserToolStripMenuItem.Name = "_deleteUpRiserToolStripMenuItem"
        Me._deleteUpRiserToolStripMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._deleteUpRiserToolStripMenuItem.Tag = "D0001F1177"
        Me._deleteUpRiserToolStripMenuItem.Text = "Delete Up riser"
        '
        '_deleteDownRiserToolStripMenuItem
        '
        Me._deleteDownRiserToolStripMenuItem.Name = "_deleteDownRiserToolStripMenuItem"
        Me._deleteDownRiserToolStripMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._deleteDownRiserToolStripMenuItem.Tag = "D0001F1178"
        Me._deleteDownRiserToolStripMenuItem.Text = "Delete Down riser"
        '
        '_restoreToThroughRiserToolStripMenuItem
        '
        Me._restoreToThroughRiserToolStripMenuItem.Name = "_restoreToThroughRiserToolStripMenuItem"
        Me._restoreToThroughRiserToolStripMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._restoreToThroughRiserToolStripMenuItem.Text = "Restore to Through riser"
        '
        '_switchFsSeriesToolStripMenuItem
        '
        Me._switchFsSeriesToolStripMenuItem.Name = "_switchFsSeriesToolStripMenuItem"
        Me._switchFsSeriesToolStripMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._switchFsSeriesToolStripMenuItem.Text = "FS Switch"
        '
        '_editPipeDiameter
        '
        Me._editPipeDiameter.Name = "_editPipeDiameter"
        Me._editPipeDiameter.Size = New System.Drawing.Size(379, 22)
        Me._editPipeDiameter.Tag = "D0001F1132"
        Me._editPipeDiameter.Text = "Enter the pipe diameter"
        '
        '_toolStripSeparator3
        '
        Me._toolStripSeparator3.Name = "_toolStripSeparator3"
        Me._toolStripSeparator3.Size = New System.Drawing.Size(376, 6)
        '
        '_roomToolStripMenuItem
        '
        Me._roomToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._roomToolStripMenuItem.Name = "_roomToolStripMenuItem"
        Me._roomToolStripMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._roomToolStripMenuItem.Tag = "D0004F0008"
        Me._roomToolStripMenuItem.Text = "Room"
        '
        '_RotationToolStripMenuItem
        '
        Me._RotationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._RotationDefaultToolStripMenuItem, Me._RotationLeftToolStripMenuItem, Me._RotationRightToolStripMenuItem})
        Me._RotationToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._RotationToolStripMenuItem.Name = "_RotationToolStripMenuItem"
        Me._RotationToolStripMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._RotationToolStripMenuItem.Tag = "D0001F0532"
        Me._RotationToolStripMenuItem.Text = "Rotation"
        '
        '_RotationDefaultToolStripMenuItem
        '
        Me._RotationDefaultToolStripMenuItem.Name = "_RotationDefaultToolStripMenuItem"
        Me._RotationDefaultToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me._RotationDefaultToolStripMenuItem.Tag = "D0001F0533"
        Me._RotationDefaultToolStripMenuItem.Text = "Default(0°)"
        '
        '_RotationLeftToolStripMenuItem
        '
        Me._RotationLeftToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._RotationLeft15ToolStripMenuItem, Me._RotationLeft30ToolStripMenuItem, Me._RotationLeft45ToolStripMenuItem, Me._RotationLeft60ToolStripMenuItem, Me._RotationLeft75ToolStripMenuItem, Me._RotationLeft90ToolStripMenuItem, Me._RotationLeft105ToolStripMenuItem, Me._RotationLeft120ToolStripMenuItem, Me._RotationLeft135ToolStripMenuItem, Me._RotationLeft150ToolStripMenuItem, Me._RotationLeft165ToolStripMenuItem, Me._RotationLeft180ToolStripMenuItem})
        Me._RotationLeftToolStripMenuItem.Name = "_RotationLeftToolStripMenuItem"
        Me._RotationLeftToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me._RotationLeftToolStripMenuItem.Tag = "D0008F0002"
        Me._RotationLeftToolStripMenuItem.Text = "Left"
        '
        '_RotationLeft15ToolStripMenuItem
        '
        Me._RotationLeft15ToolStripMenuItem.Name = "_RotationLeft15ToolStripMenuItem"
        Me._RotationLeft15ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft15ToolStripMenuItem.Text = "15°"
        '
        '_RotationLeft30ToolStripMenuItem
        '
        Me._RotationLeft30ToolStripMenuItem.Name = "_RotationLeft30ToolStripMenuItem"
        Me._RotationLeft30ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft30ToolStripMenuItem.Text = "30°"
        '
        '_RotationLeft45ToolStripMenuItem
        '
        Me._RotationLeft45ToolStripMenuItem.Name = "_RotationLeft45ToolStripMenuItem"
        Me._RotationLeft45ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft45ToolStripMenuItem.Text = "45°"
        '
        '_RotationLeft60ToolStripMenuItem
        '
        Me._RotationLeft60ToolStripMenuItem.Name = "_RotationLeft60ToolStripMenuItem"
        Me._RotationLeft60ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft60ToolStripMenuItem.Text = "60°"
        '
        '_RotationLeft75ToolStripMenuItem
        '
        Me._RotationLeft75ToolStripMenuItem.Name = "_RotationLeft75ToolStripMenuItem"
        Me._RotationLeft75ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft75ToolStripMenuItem.Text = "75°"
        '
        '_RotationLeft90ToolStripMenuItem
        '
        Me._RotationLeft90ToolStripMenuItem.Name = "_RotationLeft90ToolStripMenuItem"
        Me._RotationLeft90ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft90ToolStripMenuItem.Text = "90°"
        '
        '_RotationLeft105ToolStripMenuItem
        '
        Me._RotationLeft105ToolStripMenuItem.Name = "_RotationLeft105ToolStripMenuItem"
        Me._RotationLeft105ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft105ToolStripMenuItem.Text = "105°"
        '
        '_RotationLeft120ToolStripMenuItem
        '
        Me._RotationLeft120ToolStripMenuItem.Name = "_RotationLeft120ToolStripMenuItem"
        Me._RotationLeft120ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft120ToolStripMenuItem.Text = "120°"
        '
        '_RotationLeft135ToolStripMenuItem
        '
        Me._RotationLeft135ToolStripMenuItem.Name = "_RotationLeft135ToolStripMenuItem"
        Me._RotationLeft135ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft135ToolStripMenuItem.Text = "135°"
        '
        '_RotationLeft150ToolStripMenuItem
        '
        Me._RotationLeft150ToolStripMenuItem.Name = "_RotationLeft150ToolStripMenuItem"
    End Sub

End Class
