Option Strict Off
Option Explicit On
Imports MultiLanguageUtility

Partial Public Class MainWindow

    Inherits BaseMainWindow

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainWindow))
        Me._RotationLeft150ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft150ToolStripMenuItem.Text = "150°"
        '_RotationLeft165ToolStripMenuItem
        Me._RotationLeft165ToolStripMenuItem.Name = "_RotationLeft165ToolStripMenuItem"
        Me._RotationLeft165ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft165ToolStripMenuItem.Text = "165°"
        '_RotationLeft180ToolStripMenuItem
        Me._RotationLeft180ToolStripMenuItem.Name = "_RotationLeft180ToolStripMenuItem"
        Me._RotationLeft180ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationLeft180ToolStripMenuItem.Text = "180°"
        '_RotationRightToolStripMenuItem
        Me._RotationRightToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._RotationRight15ToolStripMenuItem, Me._RotationRight30ToolStripMenuItem, Me._RotationRight45ToolStripMenuItem, Me._RotationRight60ToolStripMenuItem, Me._RotationRight75ToolStripMenuItem, Me._RotationRight90ToolStripMenuItem, Me._RotationRight105ToolStripMenuItem, Me._RotationRight120ToolStripMenuItem, Me._RotationRight135ToolStripMenuItem, Me._RotationRight150ToolStripMenuItem, Me._RotationRight165ToolStripMenuItem, Me._RotationRight180ToolStripMenuItem})
        Me._RotationRightToolStripMenuItem.Name = "_RotationRightToolStripMenuItem"
        Me._RotationRightToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me._RotationRightToolStripMenuItem.Tag = "D0008F0003"
        Me._RotationRightToolStripMenuItem.Text = "Right"
        '_RotationRight15ToolStripMenuItem
        Me._RotationRight15ToolStripMenuItem.Name = "_RotationRight15ToolStripMenuItem"
        Me._RotationRight15ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight15ToolStripMenuItem.Text = "15°"
        '_RotationRight30ToolStripMenuItem
        Me._RotationRight30ToolStripMenuItem.Name = "_RotationRight30ToolStripMenuItem"
        Me._RotationRight30ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight30ToolStripMenuItem.Text = "30°"
        '_RotationRight45ToolStripMenuItem
        Me._RotationRight45ToolStripMenuItem.Name = "_RotationRight45ToolStripMenuItem"
        Me._RotationRight45ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight45ToolStripMenuItem.Text = "45°"
        '_RotationRight60ToolStripMenuItem
        Me._RotationRight60ToolStripMenuItem.Name = "_RotationRight60ToolStripMenuItem"
        Me._RotationRight60ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight60ToolStripMenuItem.Text = "60°"
        '_RotationRight75ToolStripMenuItem
        Me._RotationRight75ToolStripMenuItem.Name = "_RotationRight75ToolStripMenuItem"
        Me._RotationRight75ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight75ToolStripMenuItem.Text = "75°"
        '_RotationRight90ToolStripMenuItem
        Me._RotationRight90ToolStripMenuItem.Name = "_RotationRight90ToolStripMenuItem"
        Me._RotationRight90ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight90ToolStripMenuItem.Text = "90°"
        '_RotationRight105ToolStripMenuItem
        Me._RotationRight105ToolStripMenuItem.Name = "_RotationRight105ToolStripMenuItem"
        Me._RotationRight105ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight105ToolStripMenuItem.Text = "105°"
        '_RotationRight120ToolStripMenuItem
        Me._RotationRight120ToolStripMenuItem.Name = "_RotationRight120ToolStripMenuItem"
        Me._RotationRight120ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight120ToolStripMenuItem.Text = "120°"
        '_RotationRight135ToolStripMenuItem
        Me._RotationRight135ToolStripMenuItem.Name = "_RotationRight135ToolStripMenuItem"
        Me._RotationRight135ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight135ToolStripMenuItem.Text = "135°"
        '_RotationRight150ToolStripMenuItem
        Me._RotationRight150ToolStripMenuItem.Name = "_RotationRight150ToolStripMenuItem"
        Me._RotationRight150ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight150ToolStripMenuItem.Text = "150°"
        '_RotationRight165ToolStripMenuItem
        Me._RotationRight165ToolStripMenuItem.Name = "_RotationRight165ToolStripMenuItem"
        Me._RotationRight165ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight165ToolStripMenuItem.Text = "165°"
        '_RotationRight180ToolStripMenuItem
        Me._RotationRight180ToolStripMenuItem.Name = "_RotationRight180ToolStripMenuItem"
        Me._RotationRight180ToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me._RotationRight180ToolStripMenuItem.Text = "180°"
        '_accessoriesToolStripMenuItem
        Me._accessoriesToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._accessoriesToolStripMenuItem.Name = "_accessoriesToolStripMenuItem"
        Me._accessoriesToolStripMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._accessoriesToolStripMenuItem.Tag = "D0001F0296"
        Me._accessoriesToolStripMenuItem.Text = "Accessories"
        '
        '_propertyMenuItem
        '
        Me._propertyMenuItem.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))   ' 多言語対応 20140214
        Me._propertyMenuItem.Name = "_propertyMenuItem"
        Me._propertyMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._propertyMenuItem.Tag = "D0001F0046"   ' 多言語対応 20140214
        Me._propertyMenuItem.Text = "Property"
        '_dxDetailStripMenuItem
        '
        Me._dxDetailStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._dxDetailStripMenuItem.Name = "_dxDetailStripMenuItem"
        Me._dxDetailStripMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._dxDetailStripMenuItem.Tag = "D0053F0050"   ' 多言語対応 20140214
        Me._dxDetailStripMenuItem.Text = "Dx kit details"
        Me._dxDetailStripMenuItem.Visible = False
        '
        '_addressSettingMenuItem
        '
        Me._addressSettingMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._addressSettingMenuItem.Name = "_addressSettingMenuItem"
        Me._addressSettingMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._addressSettingMenuItem.Tag = "D0001F0148"  ' 多言語対応 20140216
        Me._addressSettingMenuItem.Text = "Address Setting"
        Me._addressSettingMenuItem.Visible = False
        '
        '_makeTCCLinkMenuItem
        '
        Me._makeTCCLinkMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._makeTCCLinkMenuItem.Name = "_makeTCCLinkMenuItem"
        Me._makeTCCLinkMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._makeTCCLinkMenuItem.Tag = "D0001F0534"   ' 多言語対応 20140221
        Me._makeTCCLinkMenuItem.Text = "Make TCC Link"
        '
        '_removeThisTCCLinkFromSmartCompliantManagersMenuItem
        '
        Me._removeThisTCCLinkFromSmartCompliantManagersMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._removeThisTCCLinkFromSmartCompliantManagersMenuItem.Name = "_removeThisTCCLinkFromSmartCompliantManagersMenuItem"
        Me._removeThisTCCLinkFromSmartCompliantManagersMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._removeThisTCCLinkFromSmartCompliantManagersMenuItem.Tag = "D0001F0535"   ' 多言語対応 20140221
        Me._removeThisTCCLinkFromSmartCompliantManagersMenuItem.Text = "Remove this TCC Link from Smart/Compliant Managers"
        '
        '_removeSystemFromTCCLinkMenuItem
        '
        Me._removeSystemFromTCCLinkMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._removeSystemFromTCCLinkMenuItem.Name = "_removeSystemFromTCCLinkMenuItem"
        Me._removeSystemFromTCCLinkMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._removeSystemFromTCCLinkMenuItem.Tag = "D0001F0536"   ' 多言語対応 20140221
        Me._removeSystemFromTCCLinkMenuItem.Text = "Remove system from TCC Link"
        '
        '_removeSoftwareMenuItem
        '
        Me._removeSoftwareMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._removeSoftwareMenuItem.Name = "_removeSoftwareMenuItem"
        Me._removeSoftwareMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._removeSoftwareMenuItem.Text = "Remove Software"
        '
        '_joinWithRS485MenuItem
        '
        Me._joinWithRS485MenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._joinWithRS485MenuItem.Name = "_joinWithRS485MenuItem"
        Me._joinWithRS485MenuItem.Size = New System.Drawing.Size(379, 22)
        Me._joinWithRS485MenuItem.Tag = "D0001F0537"   ' 多言語対応 20140221
        Me._joinWithRS485MenuItem.Text = "Join with RS485"
        '
        '_removeFromTCCLink1LeftMenuItem
        '
        Me._removeFromTCCLink1LeftMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._removeFromTCCLink1LeftMenuItem.Name = "_removeFromTCCLink1LeftMenuItem"
        Me._removeFromTCCLink1LeftMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._removeFromTCCLink1LeftMenuItem.Tag = "D0001F0538"   ' 多言語対応 20140221
        Me._removeFromTCCLink1LeftMenuItem.Text = "Remove from TCC Link 1(left)"
        '
        '_removeFromTCCLink2RightMenuItem
        '
        Me._removeFromTCCLink2RightMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._removeFromTCCLink2RightMenuItem.Name = "_removeFromTCCLink2RightMenuItem"
        Me._removeFromTCCLink2RightMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._removeFromTCCLink2RightMenuItem.Tag = "D0001F0539"  ' 多言語対応 20140221
        Me._removeFromTCCLink2RightMenuItem.Text = "Remove from TCC Link 2(right)"
        '
        '_settingOfRelayIFAddressToolStripMenuItem
        '
        Me._settingOfRelayIFAddressToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._settingOfRelayIFAddressToolStripMenuItem.Name = "_settingOfRelayIFAddressToolStripMenuItem"
        Me._settingOfRelayIFAddressToolStripMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._settingOfRelayIFAddressToolStripMenuItem.Tag = "D0001F0540"   ' 多言語対応 20140221
        Me._settingOfRelayIFAddressToolStripMenuItem.Text = "Setting of Relay I/F Address "
        '
        '_addDecorationMenuItem
        '
        Me._addDecorationMenuItem.Name = "_addDecorationMenuItem"
        Me._addDecorationMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._addDecorationMenuItem.Tag = "D0001F1229"   ' 多言語対応 20140221
        Me._addDecorationMenuItem.Text = "Add Decoration"
        '
        '_tccPositionMenuItem
        '
        Me._tccPositionMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._tccPosRigntItem, Me._tccPosLeftItem, Me._tccPosTopItem, Me._tccPosBottomItem})
        Me._tccPositionMenuItem.Name = "_tccPositionMenuItem"
        Me._tccPositionMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._tccPositionMenuItem.Text = "TCC-adapter Position"
        '
        '_tccPosRigntItem
        '
        Me._tccPosRigntItem.Name = "_tccPosRigntItem"
        Me._tccPosRigntItem.Size = New System.Drawing.Size(150, 22)
        Me._tccPosRigntItem.Text = "Right(Default)"
        '
        '_tccPosLeftItem
        '
        Me._tccPosLeftItem.Name = "_tccPosLeftItem"
        Me._tccPosLeftItem.Size = New System.Drawing.Size(150, 22)
        Me._tccPosLeftItem.Text = "Left"
        '
        '_tccPosTopItem
        '
        Me._tccPosTopItem.Name = "_tccPosTopItem"
        Me._tccPosTopItem.Size = New System.Drawing.Size(150, 22)
        Me._tccPosTopItem.Text = "Top"
        '
        '_tccPosBottomItem
        '
        Me._tccPosBottomItem.Name = "_tccPosBottomItem"
        Me._tccPosBottomItem.Size = New System.Drawing.Size(150, 22)
        Me._tccPosBottomItem.Text = "Bottom"
        '
        '_addPowerDecorationMenuItem
        '
        Me._addPowerDecorationMenuItem.Name = "_addPowerDecorationMenuItem"
        Me._addPowerDecorationMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._addPowerDecorationMenuItem.Tag = "D0001F1229"   ' 多言語対応 20140221
        Me._addPowerDecorationMenuItem.Text = "Add Decoration"
        '
        '_addCircuitBreakerMenuItem
        '
        Me._addCircuitBreakerMenuItem.Name = "_addCircuitBreakerMenuItem"
        Me._addCircuitBreakerMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._addCircuitBreakerMenuItem.Tag = "D0001F1323" 'ST2-106–2-1
        Me._addCircuitBreakerMenuItem.Text = "Add Circuit Breaker" 'ST2-106–2-1
        '
        '_toolStripSeparator4 '---↓ST_v.2.0_20190703_ST2-139---
        '
        Me._toolStripSeparator4.Name = "_toolStripSeparator4"
        Me._toolStripSeparator4.Size = New System.Drawing.Size(376, 6)
        Me._toolStripSeparator4.Visible = False
        '
        '_fsbatterymenu
        '
        Me._fsbatterymenu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me._fsbatterymenu.Name = "_fsbatterymenu"
        Me._fsbatterymenu.Size = New System.Drawing.Size(379, 22)
        Me._fsbatterymenu.Tag = "D0001F1417" 'ST2-106–2-1
        Me._fsbatterymenu.Text = "Battery kit..." 'ST2-106–2-1
        Me._fsbatterymenu.Visible = False
        '
        '_fssvAccGroupMenu
        '
        Me._fssvAccGroupMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._fssvBTMenu, Me._fssvACCMenu})
        Me._fssvAccGroupMenu.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._fssvAccGroupMenu.Name = "_fssvAccGroupMenu"
        Me._fssvAccGroupMenu.Size = New System.Drawing.Size(379, 22)
        Me._fssvAccGroupMenu.Tag = "D0001F1511" 'ST2-105、ST2-106
        Me._fssvAccGroupMenu.Text = "Safety Accessories & Options" 'ST2-105、ST2-106
        Me._fssvAccGroupMenu.Visible = False
        '
        '_fssvBTMenu
        '
        Me._fssvBTMenu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me._fssvBTMenu.Name = "_fssvBTMenu"
        Me._fssvBTMenu.Size = New System.Drawing.Size(151, 22)
        Me._fssvBTMenu.Tag = "D0001F1417" 'ST2-106–2-1
        Me._fssvBTMenu.Text = "Battery kit..." 'ST2-106–2-1
        Me._fssvBTMenu.Visible = False
        '
        '_fssvACCMenu
        '
        Me._fssvACCMenu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me._fssvACCMenu.Name = "_fssvACCMenu"
        Me._fssvACCMenu.Size = New System.Drawing.Size(151, 22)
        Me._fssvACCMenu.Tag = "D0001F1512" 'ST2-105
        Me._fssvACCMenu.Text = "Safety Accessories..." 'ST2-105
        Me._fssvACCMenu.Visible = False
        '---↑ST_v.2.0_20190703_ST2-139----
        '
        '_fssv_GraphMenu
        '
        Me._fssv_GraphMenu.Name = "_fssv_GraphMenu"
        Me._fssv_GraphMenu.Size = New System.Drawing.Size(379, 22)
        Me._fssv_GraphMenu.Text = "Safety Device Location"
        Me._fssv_GraphMenu.Visible = False
        '
        '_pressureLostMenuItem
        '
        Me._pressureLostMenuItem.Name = "_pressureLostMenuItem"
        Me._pressureLostMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._pressureLostMenuItem.Text = "ToolStripMenuItem1"
        Me._pressureLostMenuItem.Visible = False
        '
        '_addVentilationToolStripMenuItem
        '
        Me._addVentilationToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._addVentilationToolStripMenuItem.Name = "_addVentilationToolStripMenuItem"
        Me._addVentilationToolStripMenuItem.ShowShortcutKeys = False
        Me._addVentilationToolStripMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._addVentilationToolStripMenuItem.Tag = "D0001F1490"
        Me._addVentilationToolStripMenuItem.Text = "Add Ventilation"
        '
        '_removeVentilationToolStripMenuItem
        '
        Me._removeVentilationToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._removeVentilationToolStripMenuItem.Name = "_removeVentilationToolStripMenuItem"
        Me._removeVentilationToolStripMenuItem.ShowShortcutKeys = False
        Me._removeVentilationToolStripMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._removeVentilationToolStripMenuItem.Tag = "D0001F1491"
        Me._removeVentilationToolStripMenuItem.Text = "Remove Ventilation"
        '
        '_announcementModeOnToolStripMenuItem
        '
        Me._announcementModeOnToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._announcementModeOnToolStripMenuItem.Name = "_announcementModeOnToolStripMenuItem"
        Me._announcementModeOnToolStripMenuItem.ShowShortcutKeys = False
        Me._announcementModeOnToolStripMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._announcementModeOnToolStripMenuItem.Tag = "D0001F1494"
        Me._announcementModeOnToolStripMenuItem.Text = "Announcement Mode On"
        '
        '_announcementModeOffToolStripMenuItem
        '
        Me._announcementModeOffToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._announcementModeOffToolStripMenuItem.Name = "_announcementModeOffToolStripMenuItem"
        Me._announcementModeOffToolStripMenuItem.ShowShortcutKeys = False
        Me._announcementModeOffToolStripMenuItem.Size = New System.Drawing.Size(379, 22)
        Me._announcementModeOffToolStripMenuItem.Tag = "D0001F1495"
        Me._announcementModeOffToolStripMenuItem.Text = "Announcement Mode Off"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Owner = Me
        '
        '_toolTip
        '
        Me._toolTip.AutomaticDelay = 0
        Me._toolTip.AutoPopDelay = 3000
        Me._toolTip.InitialDelay = 100
        Me._toolTip.ReshowDelay = _histryFileShowCount
        '
        'AutoSave Timer
        '
        Me._autoSaveTimer.Interval = (1 * 60 * 5 * 1000)
        '
        '_c1DockingManager
        '
        Me._c1DockingManager.ParentContainer = Me
        '
        '_recentRemoveContextMenuStrip
        '
        Me._recentRemoveContextMenuStrip.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._recentRemoveContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._recentRemoveToolStripMenuItem})
        Me._recentRemoveContextMenuStrip.Name = "_recentRemoveContextMenuStrip"
        Me._recentRemoveContextMenuStrip.Size = New System.Drawing.Size(172, 26)
        '
        '_recentRemoveToolStripMenuItem
        '
        Me._recentRemoveToolStripMenuItem.Font = New System.Drawing.Font("Arial", 9.0!)
        Me._recentRemoveToolStripMenuItem.Name = "_recentRemoveToolStripMenuItem"
        Me._recentRemoveToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me._recentRemoveToolStripMenuItem.Tag = "D0001F0543"  ' 多言語対応 20140223
        Me._recentRemoveToolStripMenuItem.Text = "Remove a History"
        '
        'MemoryInfoTimer
        '
        Me._memoryInfoTimer.Interval = 1000
        '
        '_pipeDiamEdit_3wayPanel
        '
        Me._pipeDiamEdit_3wayPanel.Controls.Add(Me._diamEdit_3wayLayoutPanel)
        Me._pipeDiamEdit_3wayPanel.Location = New System.Drawing.Point(17, 146)
        Me._pipeDiamEdit_3wayPanel.Name = "_pipeDiamEdit_3wayPanel"
        Me._pipeDiamEdit_3wayPanel.Size = New System.Drawing.Size(280, 135)
        Me._pipeDiamEdit_3wayPanel.TabIndex = 16
        Me._pipeDiamEdit_3wayPanel.Visible = False
        '
        '_diamEdit_3wayLayoutPanel
        '
        Me._diamEdit_3wayLayoutPanel.ColumnCount = 6
        Me._diamEdit_3wayLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 84.0!))
        Me._diamEdit_3wayLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 14.0!))
        Me._diamEdit_3wayLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 14.0!))
        Me._diamEdit_3wayLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me._diamEdit_3wayLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 14.0!))
        Me._diamEdit_3wayLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 84.0!))
        Me._diamEdit_3wayLayoutPanel.Controls.Add(Me._3wayGasPictBox, 5, 2)
        Me._diamEdit_3wayLayoutPanel.Controls.Add(Me._3wayGasCombo, 5, 1)
        Me._diamEdit_3wayLayoutPanel.Controls.Add(Me._3waySlashLabel2, 4, 1)
        Me._diamEdit_3wayLayoutPanel.Controls.Add(Me._3wayGasLabel, 5, 0)
        Me._diamEdit_3wayLayoutPanel.Controls.Add(Me._3waySizeLabel, 3, 3)
        Me._diamEdit_3wayLayoutPanel.Controls.Add(Me._3waySlashLabel1, 1, 1)
        Me._diamEdit_3wayLayoutPanel.Controls.Add(Me._3wayLiqPictBox, 0, 2)
        Me._diamEdit_3wayLayoutPanel.Controls.Add(Me._3wayLiqCombo, 0, 1)
        Me._diamEdit_3wayLayoutPanel.Controls.Add(Me._3waySizeStrLabel, 0, 3)
        Me._diamEdit_3wayLayoutPanel.Controls.Add(Me._3wayLiqLabel, 0, 0)
        Me._diamEdit_3wayLayoutPanel.Controls.Add(Me._3wayDisPictBox, 2, 2)
        Me._diamEdit_3wayLayoutPanel.Controls.Add(Me._3wayDisCombo, 2, 1)
        Me._diamEdit_3wayLayoutPanel.Controls.Add(Me._3wayDisLabel, 2, 0)
        Me._diamEdit_3wayLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._diamEdit_3wayLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me._diamEdit_3wayLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me._diamEdit_3wayLayoutPanel.Name = "_diamEdit_3wayLayoutPanel"
        Me._diamEdit_3wayLayoutPanel.RowCount = 4
        Me._diamEdit_3wayLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me._diamEdit_3wayLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me._diamEdit_3wayLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 73.0!))
        Me._diamEdit_3wayLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me._diamEdit_3wayLayoutPanel.Size = New System.Drawing.Size(280, 135)
        Me._diamEdit_3wayLayoutPanel.TabIndex = 0
        '
        '_3wayGasPictBox
        '
        Me._3wayGasPictBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._3wayGasPictBox.Location = New System.Drawing.Point(199, 45)
        Me._3wayGasPictBox.Name = "_3wayGasPictBox"
        Me._3wayGasPictBox.Size = New System.Drawing.Size(78, 67)
        Me._3wayGasPictBox.TabIndex = 19
        Me._3wayGasPictBox.TabStop = False
        '
        '_3wayGasCombo
        '
        Me._3wayGasCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me._3wayGasCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._3wayGasCombo.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me._3wayGasCombo.FormattingEnabled = True
        Me._3wayGasCombo.Location = New System.Drawing.Point(199, 18)
        Me._3wayGasCombo.Name = "_3wayGasCombo"
        Me._3wayGasCombo.Size = New System.Drawing.Size(78, 23)
        Me._3wayGasCombo.TabIndex = 17
        '
        '_3waySlashLabel2
        '
        Me._3waySlashLabel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me._3waySlashLabel2.Location = New System.Drawing.Point(185, 15)
        Me._3waySlashLabel2.Name = "_3waySlashLabel2"
        Me._3waySlashLabel2.Size = New System.Drawing.Size(8, 27)
        Me._3waySlashLabel2.TabIndex = 15
        Me._3waySlashLabel2.Text = "/"
        Me._3waySlashLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_3wayGasLabel
        '
        Me._3wayGasLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._3wayGasLabel.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._3wayGasLabel.Location = New System.Drawing.Point(199, 0)
        Me._3wayGasLabel.Name = "_3wayGasLabel"
        Me._3wayGasLabel.Size = New System.Drawing.Size(78, 15)
        Me._3wayGasLabel.TabIndex = 14
        Me._3wayGasLabel.Text = "ガス管(mmφ)"
        Me._3wayGasLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_3waySizeLabel
        '
        Me._diamEdit_3wayLayoutPanel.SetColumnSpan(Me._3waySizeLabel, 3)
        Me._3waySizeLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._3waySizeLabel.Location = New System.Drawing.Point(115, 115)
        Me._3waySizeLabel.Name = "_3waySizeLabel"
        Me._3waySizeLabel.Size = New System.Drawing.Size(162, _histryFileShowCount)
        Me._3waySizeLabel.TabIndex = 12
        Me._3waySizeLabel.Text = "x  /  x"
        Me._3waySizeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_3waySlashLabel1
        '
        Me._3waySlashLabel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me._3waySlashLabel1.Location = New System.Drawing.Point(87, 15)
        Me._3waySlashLabel1.Name = "_3waySlashLabel1"
        Me._3waySlashLabel1.Size = New System.Drawing.Size(8, 27)
        Me._3waySlashLabel1.TabIndex = 11
        Me._3waySlashLabel1.Text = "/"
        Me._3waySlashLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_3wayLiqPictBox
        '
        Me._3wayLiqPictBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._3wayLiqPictBox.Location = New System.Drawing.Point(3, 45)
        Me._3wayLiqPictBox.Name = "_3wayLiqPictBox"
        Me._3wayLiqPictBox.Size = New System.Drawing.Size(78, 67)
        Me._3wayLiqPictBox.TabIndex = 10
        Me._3wayLiqPictBox.TabStop = False
        '
        '_3wayLiqCombo
        '
        Me._3wayLiqCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me._3wayLiqCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._3wayLiqCombo.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me._3wayLiqCombo.FormattingEnabled = True
        Me._3wayLiqCombo.Location = New System.Drawing.Point(3, 18)
        Me._3wayLiqCombo.Name = "_3wayLiqCombo"
        Me._3wayLiqCombo.Size = New System.Drawing.Size(78, 23)
        Me._3wayLiqCombo.TabIndex = 9
        '
        '_3waySizeStrLabel
        '
        Me._diamEdit_3wayLayoutPanel.SetColumnSpan(Me._3waySizeStrLabel, 3)
        Me._3waySizeStrLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._3waySizeStrLabel.Location = New System.Drawing.Point(3, 115)
        Me._3waySizeStrLabel.Name = "_3waySizeStrLabel"
        Me._3waySizeStrLabel.Size = New System.Drawing.Size(106, _histryFileShowCount)
        Me._3waySizeStrLabel.TabIndex = 8
        Me._3waySizeStrLabel.Text = "正規サイズ  :"
        Me._3waySizeStrLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_3wayLiqLabel
        '
        Me._3wayLiqLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._3wayLiqLabel.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._3wayLiqLabel.Location = New System.Drawing.Point(3, 0)
        Me._3wayLiqLabel.Name = "_3wayLiqLabel"
        Me._3wayLiqLabel.Size = New System.Drawing.Size(78, 15)
        Me._3wayLiqLabel.TabIndex = 2
        Me._3wayLiqLabel.Text = "液管(mmφ)"
        Me._3wayLiqLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_3wayDisPictBox
        '
        Me._diamEdit_3wayLayoutPanel.SetColumnSpan(Me._3wayDisPictBox, 2)
        Me._3wayDisPictBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._3wayDisPictBox.Location = New System.Drawing.Point(101, 45)
        Me._3wayDisPictBox.Name = "_3wayDisPictBox"
        Me._3wayDisPictBox.Size = New System.Drawing.Size(78, 67)
        Me._3wayDisPictBox.TabIndex = 18
        Me._3wayDisPictBox.TabStop = False
        '
        '_3wayDisCombo
        '
        Me._diamEdit_3wayLayoutPanel.SetColumnSpan(Me._3wayDisCombo, 2)
        Me._3wayDisCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me._3wayDisCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._3wayDisCombo.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me._3wayDisCombo.FormattingEnabled = True
        Me._3wayDisCombo.Location = New System.Drawing.Point(101, 18)
        Me._3wayDisCombo.Name = "_3wayDisCombo"
        Me._3wayDisCombo.Size = New System.Drawing.Size(78, 23)
        Me._3wayDisCombo.TabIndex = 16
        '
        '_3wayDisLabel
        '
        Me._diamEdit_3wayLayoutPanel.SetColumnSpan(Me._3wayDisLabel, 2)
        Me._3wayDisLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._3wayDisLabel.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._3wayDisLabel.Location = New System.Drawing.Point(101, 0)
        Me._3wayDisLabel.Name = "_3wayDisLabel"
        Me._3wayDisLabel.Size = New System.Drawing.Size(78, 15)
        Me._3wayDisLabel.TabIndex = 13
        Me._3wayDisLabel.Text = "吐出管(mmφ)"
        Me._3wayDisLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MainWindow
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1348, 697)
        Me.Controls.Add(Me._startPanel)
        Me.Controls.Add(Me._mainPanel)
        Me.Controls.Add(Me._c1Ribbon)
        Me.Controls.Add(Me.C1StatusBar1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MainWindow"
        Me.Text = "SOLVIMEX Selection Tool"
        Me.VisualStyleHolder = CType(5, C1.Win.C1Ribbon.VisualStyle)
        CType(Me._c1Ribbon, System.ComponentModel.ISupportInitialize).EndInit()
        Me._mainPanel.ResumeLayout(False)
        Me._mainPanel.PerformLayout()
        Me._tabLayoutPanel.ResumeLayout(False)
        Me._tabLayoutPanel.PerformLayout()
        CType(Me._systemC1DockingTab, System.ComponentModel.ISupportInitialize).EndInit()
        Me._systemC1DockingTab.ResumeLayout(False)
        Me._systemC1DockingTabPage.ResumeLayout(False)
        CType(Me._floorC1CommandDock, System.ComponentModel.ISupportInitialize).EndInit()
        Me._floorC1CommandDock.ResumeLayout(False)
        CType(Me._floorC1DockingTab, System.ComponentModel.ISupportInitialize).EndInit()
        Me._floorC1DockingTab.ResumeLayout(False)
        Me._floorC1DockingTabPage.ResumeLayout(False)
        Me._floorPanel.ResumeLayout(False)
        CType(Me._floorTempFlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._ERVKitC1DockingTabPage.ResumeLayout(False)
        Me._pipeDiameterEditPanel.ResumeLayout(False)
        Me._diameterEditTableLayoutPanel.ResumeLayout(False)
        CType(Me._gazDiaEditPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._liqDiaEditPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._errorListC1CommandDock, System.ComponentModel.ISupportInitialize).EndInit()
        Me._errorListC1CommandDock.ResumeLayout(False)
        CType(Me._errorListC1DockingTab, System.ComponentModel.ISupportInitialize).EndInit()
        Me._errorListC1DockingTab.ResumeLayout(False)
        Me._errorListDockingTab.ResumeLayout(False)
        CType(Me._errorListC1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._systemInformationC1CommandDock, System.ComponentModel.ISupportInitialize).EndInit()
        Me._systemInformationC1CommandDock.ResumeLayout(False)
        CType(Me._systemInformationC1DockingTab, System.ComponentModel.ISupportInitialize).EndInit()
        Me._systemInformationC1DockingTab.ResumeLayout(False)
        Me.C1DockingTabPage2.ResumeLayout(False)
        Me._C1DockingTabPage2Panel.ResumeLayout(False)
        CType(Me._systemInformationC1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._limitOverPanel.ResumeLayout(False)
        Me.C1DockingTabPage6.ResumeLayout(False)
        CType(Me._unitPropertiesFlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTabPage7.ResumeLayout(False)
        CType(Me._kitListFlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._sortButtonPanel.ResumeLayout(False)
        Me._accessoriesTabPage.ResumeLayout(False)
        CType(Me._accessoriesFlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me._roomLoadTabPage.ResumeLayout(False)
        Me._loadPanel.ResumeLayout(False)
        CType(Me._loadTempFlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._toolBoxC1CommandDock, System.ComponentModel.ISupportInitialize).EndInit()
        Me._toolBoxC1CommandDock.ResumeLayout(False)
        CType(Me._toolBoxC1DockingTab, System.ComponentModel.ISupportInitialize).EndInit()
        Me._toolBoxC1DockingTab.ResumeLayout(False)
        Me._unitTabPage.ResumeLayout(False)
        Me._accessoryTabPage.ResumeLayout(False)
        Me._customPanel.ResumeLayout(False)
        Me._customPanel.PerformLayout()
        Me._callIMSButton.ResumeLayout(False)
        Me._callIMSButton.PerformLayout()
        Me._powerPanel.ResumeLayout(False)
        Me._powerPanel.PerformLayout()
        Me._pipngPanel.ResumeLayout(False)
        Me._pipngPanel.PerformLayout()
        Me._wiringPanel.ResumeLayout(False)
        Me._wiringPanel.PerformLayout()
        Me._controllersTabPage.ResumeLayout(False)
        Me._heatExchangerTabPage.ResumeLayout(False)
        Me._ervKitTabPage.ResumeLayout(False)
        Me._startPanel.ResumeLayout(False)
        Me._startPanel.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me._tabContextMenuStrip.ResumeLayout(False)
        Me._editContextMenuStrip.ResumeLayout(False)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._c1DockingManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me._recentRemoveContextMenuStrip.ResumeLayout(False)
        Me._pipeDiamEdit_3wayPanel.ResumeLayout(False)
        Me._diamEdit_3wayLayoutPanel.ResumeLayout(False)
        CType(Me._3wayGasPictBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._3wayLiqPictBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._3wayDisPictBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
