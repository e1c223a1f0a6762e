Partial Class MainWindow

    Inherits MultiLanguageUtility.BaseMainWindow

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainWindow))
        '
        '_ribbonSizeChanger
        '
        Me._ribbonSizeChanger.Name = "_ribbonSizeChanger"
        Me._ribbonSizeChanger.SmallImage = CType(resources.GetObject("_ribbonSizeChanger.SmallImage"), System.Drawing.Image)
        Me._ribbonSizeChanger.ToolTip = "Hiding out Ribbon"
        Me._ribbonSizeChanger.Visible = false
        '
        '_ribbonSizeChanger_Down
        '
        Me._ribbonSizeChanger_Down.Name = "_ribbonSizeChanger_Down"
        Me._ribbonSizeChanger_Down.SmallImage = CType(resources.GetObject("_ribbonSizeChanger_Down.SmallImage"), System.Drawing.Image)
        Me._ribbonSizeChanger_Down.ToolTip = "View Ribbon"
        Me._ribbonSizeChanger_Down.Visible = false
        '
        'RibbonQat1
        '
        Me.RibbonQat1.ItemLinks.Add(Me._newProjectMenu)
        Me.RibbonQat1.ItemLinks.Add(Me._appMenu_Save)
        Me.RibbonQat1.ItemLinks.Add(Me._appMenu_Open)
        Me.RibbonQat1.ItemLinks.Add(Me._appMenu_Close)
        Me.RibbonQat1.Name = "RibbonQat1"
        '
        '_ribbonTab_Home
        '
        Me._ribbonTab_Home.Groups.Add(Me._ribbonGroup_Property)
        Me._ribbonTab_Home.Groups.Add(Me._systemRibbonGroup)
        Me._ribbonTab_Home.Groups.Add(Me._editorsRibbonGroup)
        Me._ribbonTab_Home.Groups.Add(Me._editRibbonGroup)
        Me._ribbonTab_Home.Groups.Add(Me._pipingRibbonGroup)
        Me._ribbonTab_Home.Groups.Add(Me._wiringRibbonGroup)
        Me._ribbonTab_Home.Groups.Add(Me._powerWiringRibbonGroup)
        Me._ribbonTab_Home.Groups.Add(Me.RibbonGroup11)
        Me._ribbonTab_Home.Groups.Add(Me._backgroundImageRibbonGroup)
        Me._ribbonTab_Home.Name = "_ribbonTab_Home"
        Me._ribbonTab_Home.Tag = "D0001F0264"
        Me._ribbonTab_Home.Text = "Home"
        '
        '_ribbonGroup_Property
        '
        Me._ribbonGroup_Property.ForeColorOuter = My.MySettings.Default.DimGray
        Me._ribbonGroup_Property.Items.Add(Me._ribbonButton_Project)
        Me._ribbonGroup_Property.Items.Add(Me._systemRibbonButton)
        Me._ribbonGroup_Property.Name = "_ribbonGroup_Property"
        Me._ribbonGroup_Property.Tag = "D0001F0053"
        Me._ribbonGroup_Property.Text = "Properties"
        '
        '_ribbonButton_Project
        '
        Me._ribbonButton_Project.AllowImageScaling = false
        Me._ribbonButton_Project.LargeImage = CType(resources.GetObject("_ribbonButton_Project.LargeImage"), System.Drawing.Image)
        Me._ribbonButton_Project.Name = "_ribbonButton_Project"
        Me._ribbonButton_Project.SmallImage = CType(resources.GetObject("_ribbonButton_Project.SmallImage"), System.Drawing.Image)
        Me._ribbonButton_Project.Tag = "D0001F0269"
        Me._ribbonButton_Project.Text = "Project"
        Me._ribbonButton_Project.ToolTip = "Project Properties"
        '
        '_systemRibbonButton
        '
        Me._systemRibbonButton.LargeImage = CType(resources.GetObject("_systemRibbonButton.LargeImage"), System.Drawing.Image)
        Me._systemRibbonButton.Name = "_systemRibbonButton"
        Me._systemRibbonButton.SmallImage = CType(resources.GetObject("_systemRibbonButton.SmallImage"), System.Drawing.Image)
        Me._systemRibbonButton.Tag = "D0001F0268"
        Me._systemRibbonButton.Text = "System "
        Me._systemRibbonButton.ToolTip = "SystemProperties"
        '
        '_systemRibbonGroup
        '
        Me._systemRibbonGroup.ForeColorOuter = My.MySettings.Default.DimGray
        Me._systemRibbonGroup.Items.Add(Me._systemAddRibbonButton)
        Me._systemRibbonGroup.Items.Add(Me._systemCopyRibbonButton)
        Me._systemRibbonGroup.Name = "_systemRibbonGroup"
        Me._systemRibbonGroup.Tag = "D0001F0484"
        Me._systemRibbonGroup.Text = "System Operation"
        '
        '_systemAddRibbonButton
        '
        Me._systemAddRibbonButton.LargeImage = CType(resources.GetObject("_systemAddRibbonButton.LargeImage"), System.Drawing.Image)
        Me._systemAddRibbonButton.Name = "_systemAddRibbonButton"
        Me._systemAddRibbonButton.SmallImage = CType(resources.GetObject("_systemAddRibbonButton.SmallImage"), System.Drawing.Image)
        Me._systemAddRibbonButton.Tag = "D0001F0318"
        Me._systemAddRibbonButton.Text = "New System"
        Me._systemAddRibbonButton.ToolTip = "New System"
        '
        '_systemCopyRibbonButton
        '
        Me._systemCopyRibbonButton.LargeImage = CType(resources.GetObject("_systemCopyRibbonButton.LargeImage"), System.Drawing.Image)
        Me._systemCopyRibbonButton.Name = "_systemCopyRibbonButton"
        Me._systemCopyRibbonButton.SmallImage = CType(resources.GetObject("_systemCopyRibbonButton.SmallImage"), System.Drawing.Image)
        Me._systemCopyRibbonButton.Tag = "D0001F0483"
        Me._systemCopyRibbonButton.Text = "Duplicate "
        Me._systemCopyRibbonButton.ToolTip = "Duplicate System"
        '
        '_editorsRibbonGroup
        '
        Me._editorsRibbonGroup.ForeColorOuter = My.MySettings.Default.DimGray
        Me._editorsRibbonGroup.Items.Add(Me._editListRibbonButton)
        Me._editorsRibbonGroup.Items.Add(Me._designRibbonButton)
        Me._editorsRibbonGroup.Name = "_editorsRibbonGroup"
        Me._editorsRibbonGroup.Tag = "D0001F0485"
        Me._editorsRibbonGroup.Text = "System Editors"
        '
        '_editListRibbonButton
        '
        Me._editListRibbonButton.LargeImage = CType(resources.GetObject("_editListRibbonButton.LargeImage"), System.Drawing.Image)
        Me._editListRibbonButton.Name = "_editListRibbonButton"
        Me._editListRibbonButton.SmallImage = CType(resources.GetObject("_editListRibbonButton.SmallImage"), System.Drawing.Image)
        Me._editListRibbonButton.Tag = "D0001F0273"
        Me._editListRibbonButton.Text = "Edit List "
        Me._editListRibbonButton.ToolTip = "Edit List Dialog"
        '
        '_designRibbonButton
        '
        Me._designRibbonButton.LargeImage = CType(resources.GetObject("_designRibbonButton.LargeImage"), System.Drawing.Image)
        Me._designRibbonButton.Name = "_designRibbonButton"
        Me._designRibbonButton.SmallImage = CType(resources.GetObject("_designRibbonButton.SmallImage"), System.Drawing.Image)
        Me._designRibbonButton.Tag = "D0001F0274"
        Me._designRibbonButton.Text = "Design Dialog"
        Me._designRibbonButton.ToolTip = "Design Dialog"
        '
        '_editRibbonGroup
        '
        Me._editRibbonGroup.ForeColorOuter = My.MySettings.Default.DimGray
        Me._editRibbonGroup.Items.Add(Me._cutRibbonButton)
        Me._editRibbonGroup.Items.Add(Me._copyRibbonButton)
        Me._editRibbonGroup.Items.Add(Me._pasteRibbonButton)
        Me._editRibbonGroup.Items.Add(Me._undoRibbonButton)
        Me._editRibbonGroup.Items.Add(Me._redoRibbonButton)
        Me._editRibbonGroup.Items.Add(Me._deleteRibbonButton)
        Me._editRibbonGroup.Name = "_editRibbonGroup"
        Me._editRibbonGroup.Tag = "D0001F0032"
        Me._editRibbonGroup.Text = "Edit "
        '
        '_cutRibbonButton
        '
        Me._cutRibbonButton.LargeImage = CType(resources.GetObject("_cutRibbonButton.LargeImage"), System.Drawing.Image)
        Me._cutRibbonButton.Name = "_cutRibbonButton"
        Me._cutRibbonButton.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me._cutRibbonButton.SmallImage = CType(resources.GetObject("_cutRibbonButton.SmallImage"), System.Drawing.Image)
        Me._cutRibbonButton.Tag = "D0001F0034"
        Me._cutRibbonButton.Text = "Cut  "
        Me._cutRibbonButton.ToolTip = "Cut"
        '
        '_copyRibbonButton
        '
        Me._copyRibbonButton.LargeImage = CType(resources.GetObject("_copyRibbonButton.LargeImage"), System.Drawing.Image)
        Me._copyRibbonButton.Name = "_copyRibbonButton"
        Me._copyRibbonButton.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me._copyRibbonButton.SmallImage = CType(resources.GetObject("_copyRibbonButton.SmallImage"), System.Drawing.Image)
        Me._copyRibbonButton.Tag = "D0001F0035"
        Me._copyRibbonButton.Text = "Copy "
        Me._copyRibbonButton.ToolTip = "Copy"
        '
        '_pasteRibbonButton
        '
        Me._pasteRibbonButton.LargeImage = CType(resources.GetObject("_pasteRibbonButton.LargeImage"), System.Drawing.Image)
        Me._pasteRibbonButton.Name = "_pasteRibbonButton"
        Me._pasteRibbonButton.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me._pasteRibbonButton.SmallImage = CType(resources.GetObject("_pasteRibbonButton.SmallImage"), System.Drawing.Image)
        Me._pasteRibbonButton.Tag = "D0001F0036"
        Me._pasteRibbonButton.Text = "Paste "
        Me._pasteRibbonButton.ToolTip = "Paste"
        '
        '_undoRibbonButton
        '
        Me._undoRibbonButton.LargeImage = CType(resources.GetObject("_undoRibbonButton.LargeImage"), System.Drawing.Image)
        Me._undoRibbonButton.Name = "_undoRibbonButton"
        Me._undoRibbonButton.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me._undoRibbonButton.SmallImage = CType(resources.GetObject("_undoRibbonButton.SmallImage"), System.Drawing.Image)
        Me._undoRibbonButton.Tag = "D0001F0039"
        Me._undoRibbonButton.Text = "Undo "
        Me._undoRibbonButton.ToolTip = "Undo"
        '
        '_redoRibbonButton
        '
        Me._redoRibbonButton.LargeImage = CType(resources.GetObject("_redoRibbonButton.LargeImage"), System.Drawing.Image)
        Me._redoRibbonButton.Name = "_redoRibbonButton"
        Me._redoRibbonButton.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me._redoRibbonButton.SmallImage = CType(resources.GetObject("_redoRibbonButton.SmallImage"), System.Drawing.Image)
        Me._redoRibbonButton.Tag = "D0001F0040"
        Me._redoRibbonButton.Text = "Redo "
        Me._redoRibbonButton.ToolTip = "Redo"
        '
        '_deleteRibbonButton
        '
        Me._deleteRibbonButton.Name = "_deleteRibbonButton"
        Me._deleteRibbonButton.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me._deleteRibbonButton.SmallImage = CType(resources.GetObject("_deleteRibbonButton.SmallImage"), System.Drawing.Image)
        Me._deleteRibbonButton.Text = "ボタン"
        Me._deleteRibbonButton.Visible = false
        '
        '_pipingRibbonGroup
        '
        Me._pipingRibbonGroup.ForeColorOuter = My.MySettings.Default.DimGray
        Me._pipingRibbonGroup.Items.Add(Me._pipeViewRibbonToggleButton)
        Me._pipingRibbonGroup.Items.Add(Me._autoTubeRibbonButton)
        Me._pipingRibbonGroup.Items.Add(Me._clearPipeRibbonButton)
        Me._pipingRibbonGroup.Name = "_pipingRibbonGroup"
        Me._pipingRibbonGroup.Tag = "D0017F0014"
        Me._pipingRibbonGroup.Text = "Piping"
        '
        '_pipeViewRibbonToggleButton
        '
        Me._pipeViewRibbonToggleButton.CanDepress = false
        Me._pipeViewRibbonToggleButton.LargeImage = CType(resources.GetObject("_pipeViewRibbonToggleButton.LargeImage"), System.Drawing.Image)
        Me._pipeViewRibbonToggleButton.Name = "_pipeViewRibbonToggleButton"
        Me._pipeViewRibbonToggleButton.Pressed = true
        Me._pipeViewRibbonToggleButton.SmallImage = CType(resources.GetObject("_pipeViewRibbonToggleButton.SmallImage"), System.Drawing.Image)
        Me._pipeViewRibbonToggleButton.Tag = "D0001F0275"
        Me._pipeViewRibbonToggleButton.Text = "Piping View"
        Me._pipeViewRibbonToggleButton.ToggleGroupName = "Select View"
        Me._pipeViewRibbonToggleButton.ToolTip = "Piping View"
        '
        '_autoTubeRibbonButton
        '
        Me._autoTubeRibbonButton.LargeImage = CType(resources.GetObject("_autoTubeRibbonButton.LargeImage"), System.Drawing.Image)
        Me._autoTubeRibbonButton.Name = "_autoTubeRibbonButton"
        Me._autoTubeRibbonButton.SmallImage = CType(resources.GetObject("_autoTubeRibbonButton.SmallImage"), System.Drawing.Image)
        Me._autoTubeRibbonButton.Tag = "D0001F0320"
        Me._autoTubeRibbonButton.Text = "Automatic Piping"
        Me._autoTubeRibbonButton.ToolTip = "Automatic Piping"
        '
        '_clearPipeRibbonButton
        '
        Me._clearPipeRibbonButton.LargeImage = CType(resources.GetObject("_clearPipeRibbonButton.LargeImage"), System.Drawing.Image)
        Me._clearPipeRibbonButton.Name = "_clearPipeRibbonButton"
        Me._clearPipeRibbonButton.SmallImage = CType(resources.GetObject("_clearPipeRibbonButton.SmallImage"), System.Drawing.Image)
        Me._clearPipeRibbonButton.Tag = "D0001F0321"
        Me._clearPipeRibbonButton.Text = "Clear  "
        Me._clearPipeRibbonButton.ToolTip = "Clear"
        '
        '_wiringRibbonGroup
        '
        Me._wiringRibbonGroup.ForeColorOuter = My.MySettings.Default.DimGray
        Me._wiringRibbonGroup.Items.Add(Me._wireViewRibbonToggleButton)
        Me._wiringRibbonGroup.Items.Add(Me._autoWiringRibbonToggleButton)
        Me._wiringRibbonGroup.Items.Add(Me._clearWireRibbonButton)
        Me._wiringRibbonGroup.Name = "_wiringRibbonGroup"
        Me._wiringRibbonGroup.Tag = "D0044F0030"
        Me._wiringRibbonGroup.Text = "Wiring"
        '
        '_wireViewRibbonToggleButton
        '
        Me._wireViewRibbonToggleButton.CanDepress = false
        Me._wireViewRibbonToggleButton.LargeImage = CType(resources.GetObject("_wireViewRibbonToggleButton.LargeImage"), System.Drawing.Image)
        Me._wireViewRibbonToggleButton.Name = "_wireViewRibbonToggleButton"
        Me._wireViewRibbonToggleButton.SmallImage = CType(resources.GetObject("_wireViewRibbonToggleButton.SmallImage"), System.Drawing.Image)
        Me._wireViewRibbonToggleButton.Tag = "D0001F0276"
        Me._wireViewRibbonToggleButton.Text = "Wiring View   "
        Me._wireViewRibbonToggleButton.ToggleGroupName = "Select View"
        Me._wireViewRibbonToggleButton.ToolTip = "Wiring View"
        '
        '_autoWiringRibbonToggleButton
        '
        Me._autoWiringRibbonToggleButton.LargeImage = CType(resources.GetObject("_autoWiringRibbonToggleButton.LargeImage"), System.Drawing.Image)
        Me._autoWiringRibbonToggleButton.Name = "_autoWiringRibbonToggleButton"
        Me._autoWiringRibbonToggleButton.SmallImage = CType(resources.GetObject("_autoWiringRibbonToggleButton.SmallImage"), System.Drawing.Image)
        Me._autoWiringRibbonToggleButton.Tag = "D0001F1230"
        Me._autoWiringRibbonToggleButton.Text = "Automatic Wiring"
        Me._autoWiringRibbonToggleButton.ToolTip = "Automatic Wiring"
        '
        '_clearWireRibbonButton
        '
        Me._clearWireRibbonButton.LargeImage = CType(resources.GetObject("_clearWireRibbonButton.LargeImage"), System.Drawing.Image)
        Me._clearWireRibbonButton.Name = "_clearWireRibbonButton"
        Me._clearWireRibbonButton.SmallImage = CType(resources.GetObject("_clearWireRibbonButton.SmallImage"), System.Drawing.Image)
        Me._clearWireRibbonButton.Tag = "D0001F0321"
        Me._clearWireRibbonButton.Text = "Clear"
        '
        '_powerWiringRibbonGroup
        '
        Me._powerWiringRibbonGroup.Items.Add(Me._powerWiringViewRibbonToggleButton)
        Me._powerWiringRibbonGroup.Items.Add(Me._autoPowerWiringRibbonToggleButton)
        Me._powerWiringRibbonGroup.Items.Add(Me._clearPowerWireRibbonButton)
        Me._powerWiringRibbonGroup.Name = "_powerWiringRibbonGroup"
        Me._powerWiringRibbonGroup.Tag = "D0001F1320"
        Me._powerWiringRibbonGroup.Text = "Power Wiring"
        '
        '_powerWiringViewRibbonToggleButton
        '
        Me._powerWiringViewRibbonToggleButton.CanDepress = false
        Me._powerWiringViewRibbonToggleButton.LargeImage = CType(resources.GetObject("_powerWiringViewRibbonToggleButton.LargeImage"), System.Drawing.Image)
        Me._powerWiringViewRibbonToggleButton.Name = "_powerWiringViewRibbonToggleButton"
        Me._powerWiringViewRibbonToggleButton.SmallImage = CType(resources.GetObject("_powerWiringViewRibbonToggleButton.SmallImage"), System.Drawing.Image)
        Me._powerWiringViewRibbonToggleButton.Tag = "D0001F1321"
        Me._powerWiringViewRibbonToggleButton.Text = "Power Wiring View"
        Me._powerWiringViewRibbonToggleButton.ToggleGroupName = "Select View"
        Me._powerWiringViewRibbonToggleButton.ToolTip = "Power Wiring View"
        '
        '_autoPowerWiringRibbonToggleButton
        '
        Me._autoPowerWiringRibbonToggleButton.LargeImage = CType(resources.GetObject("_autoPowerWiringRibbonToggleButton.LargeImage"), System.Drawing.Image)
        Me._autoPowerWiringRibbonToggleButton.Name = "_autoPowerWiringRibbonToggleButton"
        Me._autoPowerWiringRibbonToggleButton.SmallImage = CType(resources.GetObject("_autoPowerWiringRibbonToggleButton.SmallImage"), System.Drawing.Image)
        Me._autoPowerWiringRibbonToggleButton.Tag = "D0001F1230"
        Me._autoPowerWiringRibbonToggleButton.Text = "Automatic Wiring"
        Me._autoPowerWiringRibbonToggleButton.ToolTip = "Automatic Wiring"
        '
        '_clearPowerWireRibbonButton
        '
        Me._clearPowerWireRibbonButton.LargeImage = CType(resources.GetObject("_clearPowerWireRibbonButton.LargeImage"), System.Drawing.Image)
        Me._clearPowerWireRibbonButton.Name = "_clearPowerWireRibbonButton"
        Me._clearPowerWireRibbonButton.SmallImage = CType(resources.GetObject("_clearPowerWireRibbonButton.SmallImage"), System.Drawing.Image)
        Me._clearPowerWireRibbonButton.Tag = "D0001F0321"
        Me._clearPowerWireRibbonButton.Text = "Clear"
        Me._clearPowerWireRibbonButton.ToolTip = "Clear"
        '
        'RibbonGroup11
        '
        Me.RibbonGroup11.ForeColorOuter = My.MySettings.Default.DimGray
        Me.RibbonGroup11.Items.Add(Me._zoomInRibbonButton)
        Me.RibbonGroup11.Items.Add(Me._zoomOutRibbonButton)
        Me.RibbonGroup11.Items.Add(Me._fitPageRibbonButton)
        Me.RibbonGroup11.Name = "RibbonGroup11"
        Me.RibbonGroup11.Tag = "D0001F0092"
        Me.RibbonGroup11.Text = "Zoom"
        '
        '_zoomInRibbonButton
        '
        Me._zoomInRibbonButton.LargeImage = CType(resources.GetObject("_zoomInRibbonButton.LargeImage"), System.Drawing.Image)
        Me._zoomInRibbonButton.Name = "_zoomInRibbonButton"
        Me._zoomInRibbonButton.SmallImage = CType(resources.GetObject("_zoomInRibbonButton.SmallImage"), System.Drawing.Image)
        Me._zoomInRibbonButton.Tag = "D0001F0486"
        Me._zoomInRibbonButton.Text = "IN "
        Me._zoomInRibbonButton.ToolTip = "Zoom In"
        '
        '_zoomOutRibbonButton
        '
        Me._zoomOutRibbonButton.LargeImage = CType(resources.GetObject("_zoomOutRibbonButton.LargeImage"), System.Drawing.Image)
        Me._zoomOutRibbonButton.Name = "_zoomOutRibbonButton"
        Me._zoomOutRibbonButton.SmallImage = CType(resources.GetObject("_zoomOutRibbonButton.SmallImage"), System.Drawing.Image)
        Me._zoomOutRibbonButton.Tag = "D0001F0487"
        Me._zoomOutRibbonButton.Text = "Out "
        Me._zoomOutRibbonButton.ToolTip = "Zoom Out"
        '
        '_fitPageRibbonButton
        '
        Me._fitPageRibbonButton.LargeImage = CType(resources.GetObject("_fitPageRibbonButton.LargeImage"), System.Drawing.Image)
        Me._fitPageRibbonButton.Name = "_fitPageRibbonButton"
        Me._fitPageRibbonButton.SmallImage = CType(resources.GetObject("_fitPageRibbonButton.SmallImage"), System.Drawing.Image)
        Me._fitPageRibbonButton.Tag = "D0001F0488"
        Me._fitPageRibbonButton.Text = "Fit Page "
        Me._fitPageRibbonButton.ToolTip = "Fit Page"
        '
        '_backgroundImageRibbonGroup
        '
        Me._backgroundImageRibbonGroup.ForeColorOuter = My.MySettings.Default.DimGray
        Me._backgroundImageRibbonGroup.Items.Add(Me._backgroundImageRibbonButton)
        Me._backgroundImageRibbonGroup.Items.Add(Me._adjustBgRibbonCheckBox)
        Me._backgroundImageRibbonGroup.Items.Add(Me._bgDummyLabel1)
        Me._backgroundImageRibbonGroup.Items.Add(Me._bgScaleUpButton)
        Me._backgroundImageRibbonGroup.Items.Add(Me._bgScaleDownButton)
        Me._backgroundImageRibbonGroup.Items.Add(Me._bgDummyLabel2)
        Me._backgroundImageRibbonGroup.Items.Add(Me._bgLeftButton)
        Me._backgroundImageRibbonGroup.Items.Add(Me._bgDummyLabel3)
        Me._backgroundImageRibbonGroup.Items.Add(Me._bgUpButton)
        Me._backgroundImageRibbonGroup.Items.Add(Me._bgDummyLabel4)
        Me._backgroundImageRibbonGroup.Items.Add(Me._bgDownButton)
        Me._backgroundImageRibbonGroup.Items.Add(Me._bgDummyLabel5)
        Me._backgroundImageRibbonGroup.Items.Add(Me._bgRightButton)
        Me._backgroundImageRibbonGroup.Items.Add(Me._bgDummyLabel6)
        Me._backgroundImageRibbonGroup.Name = "_backgroundImageRibbonGroup"
        Me._backgroundImageRibbonGroup.Tag = "D0001F1024"
        Me._backgroundImageRibbonGroup.Text = "Background"
        '
        '_backgroundImageRibbonButton
        '
        Me._backgroundImageRibbonButton.LargeImage = CType(resources.GetObject("_backgroundImageRibbonButton.LargeImage"), System.Drawing.Image)
        Me._backgroundImageRibbonButton.Name = "_backgroundImageRibbonButton"
        Me._backgroundImageRibbonButton.SmallImage = CType(resources.GetObject("_backgroundImageRibbonButton.SmallImage"), System.Drawing.Image)
        Me._backgroundImageRibbonButton.Tag = "D0001F0477"
        Me._backgroundImageRibbonButton.Text = "Background Image"
        Me._backgroundImageRibbonButton.ToolTip = "BackgroundImage"
        '
        '_adjustBgRibbonCheckBox
        '
        Me._adjustBgRibbonCheckBox.CanBeAddedToQat = false
        Me._adjustBgRibbonCheckBox.Name = "_adjustBgRibbonCheckBox"
        Me._adjustBgRibbonCheckBox.Tag = "D0001F1023"
        Me._adjustBgRibbonCheckBox.Text = "Adjust BG"
        Me._adjustBgRibbonCheckBox.Visible = false
        '
        '_bgDummyLabel1
        '
        Me._bgDummyLabel1.Name = "_bgDummyLabel1"
        Me._bgDummyLabel1.Visible = false
        '
        '_bgScaleUpButton
        '
        Me._bgScaleUpButton.CanBeAddedToQat = false
        Me._bgScaleUpButton.LargeImage = CType(resources.GetObject("_bgScaleUpButton.LargeImage"), System.Drawing.Image)
        Me._bgScaleUpButton.Name = "_bgScaleUpButton"
        Me._bgScaleUpButton.SmallImage = CType(resources.GetObject("_bgScaleUpButton.SmallImage"), System.Drawing.Image)
        Me._bgScaleUpButton.SupportedGroupSizing = CType(2, C1.Win.C1Ribbon.SupportedGroupSizing)
        Me._bgScaleUpButton.Visible = false
        '
        '_bgScaleDownButton
        '
        Me._bgScaleDownButton.CanBeAddedToQat = false
        Me._bgScaleDownButton.LargeImage = CType(resources.GetObject("_bgScaleDownButton.LargeImage"), System.Drawing.Image)
        Me._bgScaleDownButton.Name = "_bgScaleDownButton"
        Me._bgScaleDownButton.SmallImage = CType(resources.GetObject("_bgScaleDownButton.SmallImage"), System.Drawing.Image)
        Me._bgScaleDownButton.SupportedGroupSizing = CType(2, C1.Win.C1Ribbon.SupportedGroupSizing)
        Me._bgScaleDownButton.Visible = false
        '
        '_bgDummyLabel2
        '
        Me._bgDummyLabel2.Name = "_bgDummyLabel2"
        Me._bgDummyLabel2.Visible = false
        '
        '_bgLeftButton
        '
        Me._bgLeftButton.CanBeAddedToQat = false
        Me._bgLeftButton.Name = "_bgLeftButton"
        Me._bgLeftButton.SmallImage = CType(resources.GetObject("_bgLeftButton.SmallImage"), System.Drawing.Image)
        Me._bgLeftButton.SupportedGroupSizing = CType(2, C1.Win.C1Ribbon.SupportedGroupSizing)
        Me._bgLeftButton.Visible = false
        '
        '_bgDummyLabel3
        '
        Me._bgDummyLabel3.Name = "_bgDummyLabel3"
        Me._bgDummyLabel3.Visible = false
        '
        '_bgUpButton
        '
        Me._bgUpButton.CanBeAddedToQat = false
        Me._bgUpButton.Name = "_bgUpButton"
        Me._bgUpButton.SmallImage = CType(resources.GetObject("_bgUpButton.SmallImage"), System.Drawing.Image)
        Me._bgUpButton.Visible = false
        '
        '_bgDummyLabel4
        '
        Me._bgDummyLabel4.Name = "_bgDummyLabel4"
        Me._bgDummyLabel4.Visible = false
        '
        '_bgDownButton
        '
        Me._bgDownButton.CanBeAddedToQat = false
        Me._bgDownButton.Name = "_bgDownButton"
        Me._bgDownButton.SmallImage = CType(resources.GetObject("_bgDownButton.SmallImage"), System.Drawing.Image)
        Me._bgDownButton.Visible = false
        '
        '_bgDummyLabel5
        '
        Me._bgDummyLabel5.Name = "_bgDummyLabel5"
        Me._bgDummyLabel5.Visible = false
        '
        '_bgRightButton
        '
        Me._bgRightButton.CanBeAddedToQat = false
        Me._bgRightButton.Name = "_bgRightButton"
        Me._bgRightButton.SmallImage = CType(resources.GetObject("_bgRightButton.SmallImage"), System.Drawing.Image)
        Me._bgRightButton.Visible = false
        '
        '_bgDummyLabel6
        '
        Me._bgDummyLabel6.Name = "_bgDummyLabel6"
        Me._bgDummyLabel6.Visible = false
        '
        '_ribbonTab_Output
        '
        Me._ribbonTab_Output.Groups.Add(Me.RibbonGroup2)
        Me._ribbonTab_Output.Name = "_ribbonTab_Output"
        Me._ribbonTab_Output.Tag = "D0001F0265"
        Me._ribbonTab_Output.Text = "Output"
        '
        'RibbonGroup2
        '
        Me.RibbonGroup2.Items.Add(Me._printRibbonButton)
        Me.RibbonGroup2.Items.Add(Me._excelOutputRibbonButton)
        Me.RibbonGroup2.Items.Add(Me._pdfOutputRibbonButton)
        Me.RibbonGroup2.Items.Add(Me._autoCADExportRibbonButton)
        Me.RibbonGroup2.Name = "RibbonGroup2"
        Me.RibbonGroup2.Tag = "D0001F0265"
        Me.RibbonGroup2.Text = "Output"
        '
        '_printRibbonButton
        '
        Me._printRibbonButton.LargeImage = CType(resources.GetObject("_printRibbonButton.LargeImage"), System.Drawing.Image)
        Me._printRibbonButton.Name = "_printRibbonButton"
        Me._printRibbonButton.SmallImage = CType(resources.GetObject("_printRibbonButton.SmallImage"), System.Drawing.Image)
        Me._printRibbonButton.Tag = "D0001F0029"
        Me._printRibbonButton.Text = "Print    "
        Me._printRibbonButton.ToolTip = "Print"
        '
        '_excelOutputRibbonButton
        '
        Me._excelOutputRibbonButton.LargeImage = CType(resources.GetObject("_excelOutputRibbonButton.LargeImage"), System.Drawing.Image)
        Me._excelOutputRibbonButton.Name = "_excelOutputRibbonButton"
        Me._excelOutputRibbonButton.SmallImage = CType(resources.GetObject("_excelOutputRibbonButton.SmallImage"), System.Drawing.Image)
        Me._excelOutputRibbonButton.Tag = "D0001F0281"
        Me._excelOutputRibbonButton.Text = "Excel Output"
        Me._excelOutputRibbonButton.ToolTip = "Excel Output"
        '
        '_pdfOutputRibbonButton
        '
        Me._pdfOutputRibbonButton.LargeImage = CType(resources.GetObject("_pdfOutputRibbonButton.LargeImage"), System.Drawing.Image)
        Me._pdfOutputRibbonButton.Name = "_pdfOutputRibbonButton"
        Me._pdfOutputRibbonButton.SmallImage = CType(resources.GetObject("_pdfOutputRibbonButton.SmallImage"), System.Drawing.Image)
        Me._pdfOutputRibbonButton.Tag = "D0001F0282"
        Me._pdfOutputRibbonButton.Text = "PDF Output"
        Me._pdfOutputRibbonButton.ToolTip = "PDF Output"
        '
        '_autoCADExportRibbonButton
        '
        Me._autoCADExportRibbonButton.LargeImage = CType(resources.GetObject("_autoCADExportRibbonButton.LargeImage"), System.Drawing.Image)
        Me._autoCADExportRibbonButton.Name = "_autoCADExportRibbonButton"
        Me._autoCADExportRibbonButton.SmallImage = CType(resources.GetObject("_autoCADExportRibbonButton.SmallImage"), System.Drawing.Image)
        Me._autoCADExportRibbonButton.Tag = "D0001F0026"
        Me._autoCADExportRibbonButton.Text = "AutoCAD Export"
        Me._autoCADExportRibbonButton.ToolTip = "AutoCAD Export"
        '
        '_ribbonTab_Display
        '
        Me._ribbonTab_Display.Groups.Add(Me._dispCapacityGroup)
        Me._ribbonTab_Display.Groups.Add(Me._dispPipingGroup)
        Me._ribbonTab_Display.Groups.Add(Me._dispOtherGroup)
        Me._ribbonTab_Display.Name = "_ribbonTab_Display"
        Me._ribbonTab_Display.Tag = "D0001F0266"
        Me._ribbonTab_Display.Text = "Display"
        '
        '_dispCapacityGroup
        '
        Me._dispCapacityGroup.Items.Add(Me._showRatedCapacitiesRibbonCheckBox)
        Me._dispCapacityGroup.Items.Add(Me._showCorrectedCapacitiesRibbonCheckBox)
        Me._dispCapacityGroup.Items.Add(Me.RibbonSeparator7)
        Me._dispCapacityGroup.Items.Add(Me._showCapabilitiesRibbonCheckBox)
        Me._dispCapacityGroup.Items.Add(Me._showRequiredCapacitiesRibbonCheckBox)
        Me._dispCapacityGroup.Items.Add(Me._showBackgroundImagesRibbonCheckBox)
        Me._dispCapacityGroup.Items.Add(Me._japanOnlySeparator)
        Me._dispCapacityGroup.Items.Add(Me._showSensibleCheck)
        Me._dispCapacityGroup.Name = "_dispCapacityGroup"
        Me._dispCapacityGroup.Tag = "D0005F0125"
        Me._dispCapacityGroup.Text = "Display"
        '
        '_showRatedCapacitiesRibbonCheckBox
        '
        Me._showRatedCapacitiesRibbonCheckBox.Name = "_showRatedCapacitiesRibbonCheckBox"
        Me._showRatedCapacitiesRibbonCheckBox.Tag = "D0001F0285"
        Me._showRatedCapacitiesRibbonCheckBox.Text = "Show Rated Capacities          "
        '
        '_showCorrectedCapacitiesRibbonCheckBox
        '
        Me._showCorrectedCapacitiesRibbonCheckBox.Checked = true
        Me._showCorrectedCapacitiesRibbonCheckBox.Name = "_showCorrectedCapacitiesRibbonCheckBox"
        Me._showCorrectedCapacitiesRibbonCheckBox.Tag = "D0001F0284"
        Me._showCorrectedCapacitiesRibbonCheckBox.Text = "Show Corrected Capacities      "
        '
        'RibbonSeparator7
        '
        Me.RibbonSeparator7.Name = "RibbonSeparator7"
        '
        '_showCapabilitiesRibbonCheckBox
        '
        Me._showCapabilitiesRibbonCheckBox.Name = "_showCapabilitiesRibbonCheckBox"
        Me._showCapabilitiesRibbonCheckBox.Tag = "D0001F0286"
        Me._showCapabilitiesRibbonCheckBox.Text = "Show Capabilities"
        '
        '_showRequiredCapacitiesRibbonCheckBox
        '
        Me._showRequiredCapacitiesRibbonCheckBox.Name = "_showRequiredCapacitiesRibbonCheckBox"
        Me._showRequiredCapacitiesRibbonCheckBox.Tag = "D0001F0287"
        Me._showRequiredCapacitiesRibbonCheckBox.Text = "Show Required Capacities        "
        '
        '_showBackgroundImagesRibbonCheckBox
        '
        Me._showBackgroundImagesRibbonCheckBox.Name = "_showBackgroundImagesRibbonCheckBox"
        Me._showBackgroundImagesRibbonCheckBox.Text = "Show Background Images"
        Me._showBackgroundImagesRibbonCheckBox.Visible = false
        '
        '_japanOnlySeparator
        '
        Me._japanOnlySeparator.Name = "_japanOnlySeparator"
        Me._japanOnlySeparator.Visible = false
        '
        '_showSensibleCheck
        '
        Me._showSensibleCheck.Name = "_showSensibleCheck"
        Me._showSensibleCheck.Text = "顕熱を表示"
        Me._showSensibleCheck.Visible = false
        '
        '_dispPipingGroup
        '
        Me._dispPipingGroup.Items.Add(Me._showPipeLengthCheck)
        Me._dispPipingGroup.Items.Add(Me._showEquivalentLengthRibbonCheckBox)
        Me._dispPipingGroup.Name = "_dispPipingGroup"
        Me._dispPipingGroup.Tag = "D0001F0184"
        Me._dispPipingGroup.Text = "Piping"
        '
        '_showPipeLengthCheck
        '
        Me._showPipeLengthCheck.Name = "_showPipeLengthCheck"
        Me._showPipeLengthCheck.Tag = "D0001F1042"
        Me._showPipeLengthCheck.Text = "Show Piping Length"
        '
        '_showEquivalentLengthRibbonCheckBox
        '
        Me._showEquivalentLengthRibbonCheckBox.Name = "_showEquivalentLengthRibbonCheckBox"
        Me._showEquivalentLengthRibbonCheckBox.Tag = "D0001F0283"
        Me._showEquivalentLengthRibbonCheckBox.Text = "Show Equivalent Length"
        '
        '_dispOtherGroup
        '
        Me._dispOtherGroup.Items.Add(Me._showBranchNameCheck)
        Me._dispOtherGroup.Items.Add(Me._topViewCheck)
        Me._dispOtherGroup.Items.Add(Me.RibbonSeparator8)
        Me._dispOtherGroup.Items.Add(Me._showWiringBetweenOUs)
        Me._dispOtherGroup.Items.Add(Me._wireVisCheck)
        Me._dispOtherGroup.Items.Add(Me.RibbonSeparator17)
        Me._dispOtherGroup.Items.Add(Me._showGridLinesRibbonCheckBox)
        Me._dispOtherGroup.Items.Add(Me.RibbonLabel1)
        Me._dispOtherGroup.Name = "_dispOtherGroup"
        Me._dispOtherGroup.Tag = "D0006F0009"
        Me._dispOtherGroup.Text = "Other"
        '
        '_showBranchNameCheck
        '
        Me._showBranchNameCheck.Name = "_showBranchNameCheck"
        Me._showBranchNameCheck.Tag = "D0001F1041"
        Me._showBranchNameCheck.Text = "Show Branch Name"
        '
        '_topViewCheck
        '
        Me._topViewCheck.Name = "_topViewCheck"
        Me._topViewCheck.Tag = "D0001F1214"
        Me._topViewCheck.Text = "Top View"
        '
        'RibbonSeparator8
        '
        Me.RibbonSeparator8.Name = "RibbonSeparator8"
        '
        '_showWiringBetweenOUs
        '
        Me._showWiringBetweenOUs.Name = "_showWiringBetweenOUs"
        Me._showWiringBetweenOUs.Tag = "D0001F1287"
        Me._showWiringBetweenOUs.Text = "Show Wiring between OUs "
        '
        '_wireVisCheck
        '
        Me._wireVisCheck.Name = "_wireVisCheck"
        Me._wireVisCheck.Tag = "D0001F1223"
        Me._wireVisCheck.Text = "Power Wiring"
        '
        'RibbonSeparator17
        '
        Me.RibbonSeparator17.Name = "RibbonSeparator17"
        '
        '_showGridLinesRibbonCheckBox
        '
        Me._showGridLinesRibbonCheckBox.Name = "_showGridLinesRibbonCheckBox"
        Me._showGridLinesRibbonCheckBox.Tag = "D0001F0288"
        Me._showGridLinesRibbonCheckBox.Text = "Show GridLines"
        '
        'RibbonLabel1
        '
        Me.RibbonLabel1.Name = "RibbonLabel1"
        '
        '_ribbonTab_Option
        '
        Me._ribbonTab_Option.Groups.Add(Me.RibbonGroup16)
        Me._ribbonTab_Option.Groups.Add(Me._instDiagRbnGroup)
        Me._ribbonTab_Option.Name = "_ribbonTab_Option"
        Me._ribbonTab_Option.Tag = "D0001F0267"
        Me._ribbonTab_Option.Text = "Options"
        '
        'RibbonGroup16
        '
        Me.RibbonGroup16.Items.Add(Me._projectQuotationRibbonButton)
        Me.RibbonGroup16.Items.Add(Me._currentRibbonButton)
        Me.RibbonGroup16.Items.Add(Me._actualCalcRibbonButton)
        Me.RibbonGroup16.Items.Add(Me._essrScopRibbonButton)
        Me.RibbonGroup16.Items.Add(Me._spcRibbonButton)
        Me.RibbonGroup16.Items.Add(Me._softingFactorRibbonButton)
        Me.RibbonGroup16.Items.Add(Me._debugRibbonButton)
        Me.RibbonGroup16.Items.Add(Me._mailRibbonButton)
        Me.RibbonGroup16.Name = "RibbonGroup16"
        Me.RibbonGroup16.Tag = "D0001F0267"
        Me.RibbonGroup16.Text = "Option"
        '
        '_projectQuotationRibbonButton
        '
        Me._projectQuotationRibbonButton.LargeImage = CType(resources.GetObject("_projectQuotationRibbonButton.LargeImage"), System.Drawing.Image)
        Me._projectQuotationRibbonButton.Name = "_projectQuotationRibbonButton"
        Me._projectQuotationRibbonButton.SmallImage = CType(resources.GetObject("_projectQuotationRibbonButton.SmallImage"), System.Drawing.Image)
        Me._projectQuotationRibbonButton.Tag = "D0001F0292"
        Me._projectQuotationRibbonButton.Text = "Project Quotation"
        Me._projectQuotationRibbonButton.ToolTip = "Project Quotation"
        '
        '_currentRibbonButton
        '
        Me._currentRibbonButton.LargeImage = CType(resources.GetObject("_currentRibbonButton.LargeImage"), System.Drawing.Image)
        Me._currentRibbonButton.Name = "_currentRibbonButton"
        Me._currentRibbonButton.SmallImage = CType(resources.GetObject("_currentRibbonButton.SmallImage"), System.Drawing.Image)
        Me._currentRibbonButton.Tag = "D0001F0279"
        Me._currentRibbonButton.Text = "Electric Current"
        Me._currentRibbonButton.ToolTip = "Electric Current"
        '
        '_actualCalcRibbonButton
        '
        Me._actualCalcRibbonButton.LargeImage = CType(resources.GetObject("_actualCalcRibbonButton.LargeImage"), System.Drawing.Image)
        Me._actualCalcRibbonButton.Name = "_actualCalcRibbonButton"
        Me._actualCalcRibbonButton.SmallImage = CType(resources.GetObject("_actualCalcRibbonButton.SmallImage"), System.Drawing.Image)
        Me._actualCalcRibbonButton.Tag = "D0001F0328"
        Me._actualCalcRibbonButton.Text = "Actual Calc"
        Me._actualCalcRibbonButton.Visible = false
        '
        '_essrScopRibbonButton
        '
        Me._essrScopRibbonButton.LargeImage = CType(resources.GetObject("_essrScopRibbonButton.LargeImage"), System.Drawing.Image)
        Me._essrScopRibbonButton.Name = "_essrScopRibbonButton"
        Me._essrScopRibbonButton.SmallImage = CType(resources.GetObject("_essrScopRibbonButton.SmallImage"), System.Drawing.Image)
        Me._essrScopRibbonButton.Tag = "D0001F0293"
        Me._essrScopRibbonButton.Text = "ESEER / SCOP"
        Me._essrScopRibbonButton.ToolTip = "Eseer / SCOP"
        '
        '_spcRibbonButton
        '
        Me._spcRibbonButton.LargeImage = CType(resources.GetObject("_spcRibbonButton.LargeImage"), System.Drawing.Image)
        Me._spcRibbonButton.Name = "_spcRibbonButton"
        Me._spcRibbonButton.SmallImage = CType(resources.GetObject("_spcRibbonButton.SmallImage"), System.Drawing.Image)
        Me._spcRibbonButton.Tag = "D0066F0000"
        Me._spcRibbonButton.Text = "Seasonal Power Consumption"
        Me._spcRibbonButton.ToolTip = "Seasonal Power Consumption"
        '
        '_softingFactorRibbonButton
        '
        Me._softingFactorRibbonButton.Name = "_softingFactorRibbonButton"
        Me._softingFactorRibbonButton.Tag = "D0001F0478"
        Me._softingFactorRibbonButton.Text = "Reverse Correction"
        Me._softingFactorRibbonButton.ToolTip = "Reverse Correction"
        '
        '_debugRibbonButton
        '
        Me._debugRibbonButton.LargeImage = CType(resources.GetObject("_debugRibbonButton.LargeImage"), System.Drawing.Image)
        Me._debugRibbonButton.Name = "_debugRibbonButton"
        Me._debugRibbonButton.SmallImage = CType(resources.GetObject("_debugRibbonButton.SmallImage"), System.Drawing.Image)
        Me._debugRibbonButton.Text = "Debug"
        '
        '_mailRibbonButton
        '
        Me._mailRibbonButton.LargeImage = CType(resources.GetObject("_mailRibbonButton.LargeImage"), System.Drawing.Image)
        Me._mailRibbonButton.Name = "_mailRibbonButton"
        Me._mailRibbonButton.SmallImage = CType(resources.GetObject("_mailRibbonButton.SmallImage"), System.Drawing.Image)
        Me._mailRibbonButton.Tag = "D0117F0000"
        Me._mailRibbonButton.Text = "Mail"
        '
        '_instDiagRbnGroup
        '
        Me._instDiagRbnGroup.Items.Add(Me._instDiagRbnBtn)
        Me._instDiagRbnGroup.Name = "_instDiagRbnGroup"
        '
        '_instDiagRbnBtn
        '
        Me._instDiagRbnBtn.LargeImage = CType(resources.GetObject("_instDiagRbnBtn.LargeImage"), System.Drawing.Image)
        Me._instDiagRbnBtn.Name = "_instDiagRbnBtn"
        Me._instDiagRbnBtn.SmallImage = CType(resources.GetObject("_instDiagRbnBtn.SmallImage"), System.Drawing.Image)
        Me._instDiagRbnBtn.Tag = "D0013F0065"
        Me._instDiagRbnBtn.Text = "Keisouz"
        '
        '_ribbonTab_Help
        '
        Me._ribbonTab_Help.Groups.Add(Me.RibbonGroup5)
        Me._ribbonTab_Help.Name = "_ribbonTab_Help"
        Me._ribbonTab_Help.Tag = "D0001F0068"
        Me._ribbonTab_Help.Text = "Help"
        '
        'RibbonGroup5
        '
        Me.RibbonGroup5.Items.Add(Me._manualRibbonButton)
        Me.RibbonGroup5.Items.Add(Me._informationRibbonButton)
        Me.RibbonGroup5.Items.Add(Me._aboutRibbonButton)
        Me.RibbonGroup5.Items.Add(Me._userRegist1RibbonButton)
        Me.RibbonGroup5.Name = "RibbonGroup5"
        Me.RibbonGroup5.Tag = "D0001F0068"
        Me.RibbonGroup5.Text = "Help"
        '
        '_manualRibbonButton
        '
        Me._manualRibbonButton.LargeImage = CType(resources.GetObject("_manualRibbonButton.LargeImage"), System.Drawing.Image)
        Me._manualRibbonButton.Name = "_manualRibbonButton"
        Me._manualRibbonButton.SmallImage = CType(resources.GetObject("_manualRibbonButton.SmallImage"), System.Drawing.Image)
        Me._manualRibbonButton.Tag = "D0001F0307"
        Me._manualRibbonButton.Text = "Manual   "
        Me._manualRibbonButton.ToolTip = "Manual"
        '
        '_informationRibbonButton
        '
        Me._informationRibbonButton.LargeImage = CType(resources.GetObject("_informationRibbonButton.LargeImage"), System.Drawing.Image)
        Me._informationRibbonButton.Name = "_informationRibbonButton"
        Me._informationRibbonButton.SmallImage = CType(resources.GetObject("_informationRibbonButton.SmallImage"), System.Drawing.Image)
        Me._informationRibbonButton.Tag = "D0001F0314"
        Me._informationRibbonButton.Text = "Update Information"
        Me._informationRibbonButton.ToolTip = "Update Information"
        '
        '_aboutRibbonButton
        '
        Me._aboutRibbonButton.LargeImage = CType(resources.GetObject("_aboutRibbonButton.LargeImage"), System.Drawing.Image)
        Me._aboutRibbonButton.Name = "_aboutRibbonButton"
        Me._aboutRibbonButton.SmallImage = CType(resources.GetObject("_aboutRibbonButton.SmallImage"), System.Drawing.Image)
        Me._aboutRibbonButton.Tag = "D0001F0308"
        Me._aboutRibbonButton.Text = "About   "
        Me._aboutRibbonButton.ToolTip = "About"
        '
        '_userRegist1RibbonButton
        '
        Me._userRegist1RibbonButton.LargeImage = CType(resources.GetObject("_userRegist1RibbonButton.LargeImage"), System.Drawing.Image)
        Me._userRegist1RibbonButton.Name = "_userRegist1RibbonButton"
        Me._userRegist1RibbonButton.SmallImage = CType(resources.GetObject("_userRegist1RibbonButton.SmallImage"), System.Drawing.Image)
        Me._userRegist1RibbonButton.Tag = "D0001F0493"
        Me._userRegist1RibbonButton.Text = "User    "
        '
        'RibbonTopToolBar1
        '
        Me.RibbonTopToolBar1.Name = "RibbonTopToolBar1"
        '
        '_mainPanel
        '
        Me._mainPanel.Controls.Add(Me._tabLayoutPanel)
        Me._mainPanel.Controls.Add(Me._systemC1DockingTab)
        Me._mainPanel.Controls.Add(Me._errorListC1CommandDock)
        Me._mainPanel.Controls.Add(Me._systemInformationC1CommandDock)
        Me._mainPanel.Controls.Add(Me._toolBoxC1CommandDock)
        Me._mainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me._mainPanel.Location = New System.Drawing.Point(0, 154)
        Me._mainPanel.Name = "_mainPanel"
        Me._mainPanel.Padding = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me._mainPanel.Size = New System.Drawing.Size(1348, 520)
        Me._mainPanel.TabIndex = 4
        '
        '_tabLayoutPanel
        '
        Me._tabLayoutPanel.AutoSize = true
        Me._tabLayoutPanel.ColumnCount = 4
        Me._tabLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 51!))
        Me._tabLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 49!))
        Me._tabLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 23!))
        Me._tabLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 23!))
        Me._tabLayoutPanel.Controls.Add(Me._ouAutoBtn, 0, 0)
        Me._tabLayoutPanel.Controls.Add(Me._iuAutoBtn, 1, 0)
        Me._tabLayoutPanel.Controls.Add(Me._smodeBtn, 3, 0)
        Me._tabLayoutPanel.Controls.Add(Me._pmodeBtn, 2, 0)
        Me._tabLayoutPanel.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._tabLayoutPanel.Location = New System.Drawing.Point(248, 6)
        Me._tabLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me._tabLayoutPanel.Name = "_tabLayoutPanel"
        Me._tabLayoutPanel.RowCount = 1
        Me._tabLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me._tabLayoutPanel.Size = New System.Drawing.Size(193, 25)
        Me._tabLayoutPanel.TabIndex = 16
        '
        '_ouAutoBtn
        '
        Me._ouAutoBtn.AutoSize = true
        Me._ouAutoBtn.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ouAutoBtn.Enabled = false
        Me._ouAutoBtn.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._ouAutoBtn.ForeColor = System.Drawing.SystemColors.ControlDark
        Me._ouAutoBtn.Location = New System.Drawing.Point(0, 0)
        Me._ouAutoBtn.Margin = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me._ouAutoBtn.Name = "_ouAutoBtn"
        Me._ouAutoBtn.Size = New System.Drawing.Size(73, 25)
        Me._ouAutoBtn.TabIndex = 2
        Me._toolTip.SetToolTip(Me._ouAutoBtn, "CDU Auto")
        Me._ouAutoBtn.UseVisualStyleBackColor = true
        '
        '_iuAutoBtn
        '
        Me._iuAutoBtn.AutoSize = true
        Me._iuAutoBtn.Dock = System.Windows.Forms.DockStyle.Fill
        Me._iuAutoBtn.Enabled = false
        Me._iuAutoBtn.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._iuAutoBtn.ForeColor = System.Drawing.SystemColors.ControlDark
        Me._iuAutoBtn.Location = New System.Drawing.Point(74, 0)
        Me._iuAutoBtn.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me._iuAutoBtn.Name = "_iuAutoBtn"
        Me._iuAutoBtn.Size = New System.Drawing.Size(70, 25)
        Me._iuAutoBtn.TabIndex = 12
        Me._toolTip.SetToolTip(Me._iuAutoBtn, "IDU Auto")
        Me._iuAutoBtn.UseVisualStyleBackColor = true
        '
        '_smodeBtn
        '
        Me._smodeBtn.AutoSize = true
        Me._smodeBtn.BackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(192,Byte),Integer), CType(CType(128,Byte),Integer))
        Me._smodeBtn.Dock = System.Windows.Forms.DockStyle.Fill
        Me._smodeBtn.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    End Sub

End Class
