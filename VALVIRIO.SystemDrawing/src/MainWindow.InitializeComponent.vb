Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

#Region " Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainWindow))
        Me._c1Ribbon = New C1.Win.C1Ribbon.C1Ribbon()
        Me._ribbonMenu_File = New C1.Win.C1Ribbon.RibbonApplicationMenu()
        Me._newProjectMenu = New C1.Win.C1Ribbon.RibbonMenu()
        Me._newQuotation = New C1.Win.C1Ribbon.RibbonButton()
        Me._newDesign = New C1.Win.C1Ribbon.RibbonButton()
        Me._newDragDrop = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator1 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me._appMenu_Save = New C1.Win.C1Ribbon.RibbonButton()
        Me._appMenu_SaveAs = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator2 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me._appMenu_Open = New C1.Win.C1Ribbon.RibbonButton()
        Me._appMenu_Close = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator3 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me._printExportMenu = New C1.Win.C1Ribbon.RibbonMenu()
        Me._printButton = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator14 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me._excelOutButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._pdfOutButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._cadOutButton = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator15 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me._backGroundImageExportButton = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator16 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me._importMenu = New C1.Win.C1Ribbon.RibbonMenu()
        Me._importMenu_importButton = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator4 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me._appMenu_WeatherData = New C1.Win.C1Ribbon.RibbonMenu()
        Me._weatherDataImportButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._weatherDataExportButton = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator18 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me._settingMenu = New C1.Win.C1Ribbon.RibbonMenu()
        Me._appSettingButton = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator11 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me._clientButton = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator12 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me._pricingButton = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator13 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me._proxyButton = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator10 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me._submittalMenu = New C1.Win.C1Ribbon.RibbonMenu()
        Me._submittalImportButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._submittalExportButton = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator5 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me._appMenu_Recent = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonSeparator6 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me._appMenu_Quit = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonBottomToolBar1 = New C1.Win.C1Ribbon.RibbonBottomToolBar()
        Me.RibbonConfigToolBar1 = New C1.Win.C1Ribbon.RibbonConfigToolBar()
        Me._ribbonSizeChanger = New C1.Win.C1Ribbon.RibbonButton()
        Me._ribbonSizeChanger_Down = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonQat1 = New C1.Win.C1Ribbon.RibbonQat()
        Me._ribbonTab_Home = New C1.Win.C1Ribbon.RibbonTab()
        Me._ribbonGroup_Property = New C1.Win.C1Ribbon.RibbonGroup()
        Me._ribbonButton_Project = New C1.Win.C1Ribbon.RibbonButton()
        Me._systemRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._systemRibbonGroup = New C1.Win.C1Ribbon.RibbonGroup()
        Me._systemAddRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._systemCopyRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._editorsRibbonGroup = New C1.Win.C1Ribbon.RibbonGroup()
        Me._editListRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._designRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._editRibbonGroup = New C1.Win.C1Ribbon.RibbonGroup()
        Me._cutRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._copyRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._pasteRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._undoRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._redoRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._deleteRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._pipingRibbonGroup = New C1.Win.C1Ribbon.RibbonGroup()
        Me._pipeViewRibbonToggleButton = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me._autoTubeRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._clearPipeRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._wiringRibbonGroup = New C1.Win.C1Ribbon.RibbonGroup()
        Me._wireViewRibbonToggleButton = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me._autoWiringRibbonToggleButton = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me._clearWireRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._powerWiringRibbonGroup = New C1.Win.C1Ribbon.RibbonGroup()
        Me._powerWiringViewRibbonToggleButton = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me._autoPowerWiringRibbonToggleButton = New C1.Win.C1Ribbon.RibbonToggleButton()
        Me._clearPowerWireRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonGroup11 = New C1.Win.C1Ribbon.RibbonGroup()
        Me._zoomInRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._zoomOutRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._fitPageRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._backgroundImageRibbonGroup = New C1.Win.C1Ribbon.RibbonGroup()
        Me._backgroundImageRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._adjustBgRibbonCheckBox = New C1.Win.C1Ribbon.RibbonCheckBox()
        Me._bgDummyLabel1 = New C1.Win.C1Ribbon.RibbonLabel()
        Me._bgScaleUpButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._bgScaleDownButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._bgDummyLabel2 = New C1.Win.C1Ribbon.RibbonLabel()
        Me._bgLeftButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._bgDummyLabel3 = New C1.Win.C1Ribbon.RibbonLabel()
        Me._bgUpButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._bgDummyLabel4 = New C1.Win.C1Ribbon.RibbonLabel()
        Me._bgDownButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._bgDummyLabel5 = New C1.Win.C1Ribbon.RibbonLabel()
        Me._bgRightButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._bgDummyLabel6 = New C1.Win.C1Ribbon.RibbonLabel()
        Me._ribbonTab_Output = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup2 = New C1.Win.C1Ribbon.RibbonGroup()
        Me._printRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._excelOutputRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._pdfOutputRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._autoCADExportRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._ribbonTab_Display = New C1.Win.C1Ribbon.RibbonTab()
        Me._dispCapacityGroup = New C1.Win.C1Ribbon.RibbonGroup()
        Me._showRatedCapacitiesRibbonCheckBox = New C1.Win.C1Ribbon.RibbonCheckBox()
        Me._showCorrectedCapacitiesRibbonCheckBox = New C1.Win.C1Ribbon.RibbonCheckBox()
        Me.RibbonSeparator7 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me._showCapabilitiesRibbonCheckBox = New C1.Win.C1Ribbon.RibbonCheckBox()
        Me._showRequiredCapacitiesRibbonCheckBox = New C1.Win.C1Ribbon.RibbonCheckBox()
        Me._showBackgroundImagesRibbonCheckBox = New C1.Win.C1Ribbon.RibbonCheckBox()
        Me._japanOnlySeparator = New C1.Win.C1Ribbon.RibbonSeparator()
        Me._showSensibleCheck = New C1.Win.C1Ribbon.RibbonCheckBox()
        Me._dispPipingGroup = New C1.Win.C1Ribbon.RibbonGroup()
        Me._showPipeLengthCheck = New C1.Win.C1Ribbon.RibbonCheckBox()
        Me._showEquivalentLengthRibbonCheckBox = New C1.Win.C1Ribbon.RibbonCheckBox()
        Me._dispOtherGroup = New C1.Win.C1Ribbon.RibbonGroup()
        Me._showBranchNameCheck = New C1.Win.C1Ribbon.RibbonCheckBox()
        Me._topViewCheck = New C1.Win.C1Ribbon.RibbonCheckBox()
        Me.RibbonSeparator8 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me._showWiringBetweenOUs = New C1.Win.C1Ribbon.RibbonCheckBox()
        Me._wireVisCheck = New C1.Win.C1Ribbon.RibbonCheckBox()
        Me.RibbonSeparator17 = New C1.Win.C1Ribbon.RibbonSeparator()
        Me._showGridLinesRibbonCheckBox = New C1.Win.C1Ribbon.RibbonCheckBox()
        Me.RibbonLabel1 = New C1.Win.C1Ribbon.RibbonLabel()
        Me._ribbonTab_Option = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup16 = New C1.Win.C1Ribbon.RibbonGroup()
        Me._projectQuotationRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._currentRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._actualCalcRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._essrScopRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._spcRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._softingFactorRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._debugRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._mailRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._instDiagRbnGroup = New C1.Win.C1Ribbon.RibbonGroup()
        Me._instDiagRbnBtn = New C1.Win.C1Ribbon.RibbonButton()
        Me._ribbonTab_Help = New C1.Win.C1Ribbon.RibbonTab()
        Me.RibbonGroup5 = New C1.Win.C1Ribbon.RibbonGroup()
        Me._manualRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._informationRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._aboutRibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me._userRegist1RibbonButton = New C1.Win.C1Ribbon.RibbonButton()
        Me.RibbonTopToolBar1 = New C1.Win.C1Ribbon.RibbonTopToolBar()
        Me._mainPanel = New System.Windows.Forms.Panel()
        Me._tabLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me._ouAutoBtn = New System.Windows.Forms.Button()
        Me._iuAutoBtn = New System.Windows.Forms.Button()
        Me._smodeBtn = New System.Windows.Forms.Button()
        Me._pmodeBtn = New System.Windows.Forms.Button()
        Me._systemC1DockingTab = New C1.Win.C1Command.C1DockingTab()
        Me._systemC1DockingTabPage = New C1.Win.C1Command.C1DockingTabPage()
        Me._systemPanel = New System.Windows.Forms.Panel()
        Me._floorC1CommandDock = New C1.Win.C1Command.C1CommandDock()
        Me._floorC1DockingTab = New C1.Win.C1Command.C1DockingTab()
        Me._floorC1DockingTabPage = New C1.Win.C1Command.C1DockingTabPage()
        Me._floorPanel = New System.Windows.Forms.Panel()
        Me._floorTempFlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._centralControlsC1DockingTabPage = New C1.Win.C1Command.C1DockingTabPage()
        Me._heatExchangersC1DockingTabPage = New C1.Win.C1Command.C1DockingTabPage()
        Me._ERVKitC1DockingTabPage = New C1.Win.C1Command.C1DockingTabPage()
        Me._pipeDiameterEditPanel = New System.Windows.Forms.Panel()
        Me._diameterEditTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me._preSizeDiaEditLabel = New System.Windows.Forms.Label()
        Me._machDiaEditLabel = New System.Windows.Forms.Label()
        Me._gazDiaEditPictureBox = New System.Windows.Forms.PictureBox()
        Me._liqDiaEditPictureBox = New System.Windows.Forms.PictureBox()
        Me._gazDiaEditCombo = New System.Windows.Forms.ComboBox()
        Me._liqDiaEditCombo = New System.Windows.Forms.ComboBox()
        Me._gpDiaEditLabel = New System.Windows.Forms.Label()
        Me._lpDiaEditLabel = New System.Windows.Forms.Label()
        Me._xDialogLabel = New System.Windows.Forms.Label()
        Me._isometricViewC1DockingTabPage = New C1.Win.C1Command.C1DockingTabPage()
        Me._errorListC1CommandDock = New C1.Win.C1Command.C1CommandDock()
        Me._errorListC1DockingTab = New C1.Win.C1Command.C1DockingTab()
        Me._errorListDockingTab = New C1.Win.C1Command.C1DockingTabPage()
        Me._errorListC1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._systemInformationC1CommandDock = New C1.Win.C1Command.C1CommandDock()
        Me._systemInformationC1DockingTab = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage2 = New C1.Win.C1Command.C1DockingTabPage()
        Me._C1DockingTabPage2Panel = New System.Windows.Forms.TableLayoutPanel()
        Me._systemInformationC1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._limitOverPanel = New System.Windows.Forms.TableLayoutPanel()
        Me._limitOverReqButton = New System.Windows.Forms.Button()
        Me._limitOverReceiveButton = New System.Windows.Forms.Button()
        Me.C1DockingTabPage6 = New C1.Win.C1Command.C1DockingTabPage()
        Me._unitPropertiesFlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.C1DockingTabPage7 = New C1.Win.C1Command.C1DockingTabPage()
        Me._kitListFlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._sortButtonPanel = New System.Windows.Forms.Panel()
        Me._ListKitTypeOrder = New System.Windows.Forms.Button()
        Me._accessoriesTabPage = New C1.Win.C1Command.C1DockingTabPage()
        Me._accessoriesFlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._roomLoadTabPage = New C1.Win.C1Command.C1DockingTabPage()
        Me._loadPanel = New System.Windows.Forms.Panel()
        Me._loadTempFlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._toolBoxC1CommandDock = New C1.Win.C1Command.C1CommandDock()
        Me._toolBoxC1DockingTab = New C1.Win.C1Command.C1DockingTab()
        Me._unitTabPage = New C1.Win.C1Command.C1DockingTabPage()
        Me._unitListView = New System.Windows.Forms.ListView()
        Me._accessoryTabPage = New C1.Win.C1Command.C1DockingTabPage()
        Me._customPanel = New System.Windows.Forms.Panel()
        Me._customLabel = New System.Windows.Forms.Label()
        Me._callCustomButton = New System.Windows.Forms.Button()
        Me._callIMSButton = New System.Windows.Forms.Button()
        Me._IMSLabel = New System.Windows.Forms.Label()
        Me._accessoryListView = New System.Windows.Forms.ListView()
        Me._powerPanel = New System.Windows.Forms.Panel()
        Me._powerLabel = New System.Windows.Forms.Label()
        Me._powerEnterCheck = New System.Windows.Forms.CheckBox()
        Me._pipngPanel = New System.Windows.Forms.Panel()
        Me._slantingpipngLabel = New System.Windows.Forms.Label()
        Me._pipngLabel = New System.Windows.Forms.Label()
        Me._pipingSlantCheck = New System.Windows.Forms.CheckBox()
        Me._pipingNormalCheck = New System.Windows.Forms.CheckBox()
        Me._wiringPanel = New System.Windows.Forms.Panel()
        Me._wireAddNameLabel = New System.Windows.Forms.Label()
        Me._wiringLabel = New System.Windows.Forms.Label()
        Me._wireAddNameCheck = New System.Windows.Forms.CheckBox()
        Me._wiringEnterCheck = New System.Windows.Forms.CheckBox()
        Me._controllersTabPage = New C1.Win.C1Command.C1DockingTabPage()
        Me._controllersListView = New System.Windows.Forms.ListView()
        Me._heatExchangerTabPage = New C1.Win.C1Command.C1DockingTabPage()
        Me._heatExchangerListView = New System.Windows.Forms.ListView()
        Me._ervKitTabPage = New C1.Win.C1Command.C1DockingTabPage()
        Me._ervKitListView = New System.Windows.Forms.ListView()
        Me._isometricViewTabPage = New C1.Win.C1Command.C1DockingTabPage()
        Me._spacePanel = New System.Windows.Forms.Panel()
        Me._startPanel = New System.Windows.Forms.Panel()
        Me._removeRecentAllLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LinkLabel13 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel12 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel11 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel10 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel9 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel8 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel7 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel6 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel5 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel4 = New System.Windows.Forms.LinkLabel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me._startDragAndDropModeLinkLabel = New System.Windows.Forms.LinkLabel()
        Me._startDesignModeLinkLabel = New System.Windows.Forms.LinkLabel()
        Me._baseHistryFileNameLinkLabel = New System.Windows.Forms.LinkLabel()
        Me._startQuotationModeLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me._productNameLabel = New System.Windows.Forms.Label()
        Me.C1StatusBar1 = New C1.Win.C1Ribbon.C1StatusBar()
        Me._filePathLabel = New C1.Win.C1Ribbon.RibbonLabel()
        Me._memoryInfoLabel = New C1.Win.C1Ribbon.RibbonLabel()
        Me._memoryInfoProgressBar = New C1.Win.C1Ribbon.RibbonProgressBar()
        Me._zoomLabel = New C1.Win.C1Ribbon.RibbonLabel()
        Me._zoomTrackBar = New C1.Win.C1Ribbon.RibbonTrackBar()
        Me._tabContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me._addSystemMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._addSystemQuotationMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._duplicateSystemMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._deleteSystemMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._editContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me._enterPipingModeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._enterWiringModeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._enterPowerWiringModeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._modelMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me._cutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._copyMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._pasteMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._deleteMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._resetMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._changeOrientationMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me._rotatedHeaderBranchMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._headerBranchDefault0DegreeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._headerBranchLeft90DegreeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._headerBranch180DegreeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._headerBranchRight90DegreeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._rotatedMultiFlowSelectorMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._multiFlowSelectorDefault0DegreeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._multiFlowSelectorLeft90DegreeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._multiFlowSelector180DegreeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._multiFlowSelectorRight90DegreeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._deleteDownstreamPipesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._autoTubingForHeaderBranchMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._autoTubingForMultiFlowSelectorMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._setGroupControlMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._releaseGroupControlMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._deleteAllPipesOnThisSystemMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._deleteAllUnconnectedPipesOnThisSystemMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._copyThisAndAllDownstreamToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._deleteThisAndAllDownstreamToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._deleteRiserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._deleteUpRiserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._deleteDownRiserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._restoreToThroughRiserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._switchFsSeriesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._editPipeDiameter = New System.Windows.Forms.ToolStripMenuItem()
        Me._toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me._roomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationDefaultToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeftToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft15ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft30ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft45ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft60ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft75ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft90ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft105ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft120ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft135ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft150ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft165ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationLeft180ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRightToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight15ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight30ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight45ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight60ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight75ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight90ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight105ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight120ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight135ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight150ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight165ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._RotationRight180ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._accessoriesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._propertyMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._dxDetailStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._addressSettingMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._makeTCCLinkMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._removeThisTCCLinkFromSmartCompliantManagersMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._removeSystemFromTCCLinkMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._removeSoftwareMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._joinWithRS485MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._removeFromTCCLink1LeftMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._removeFromTCCLink2RightMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._settingOfRelayIFAddressToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._addDecorationMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._tccPositionMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._tccPosRigntItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._tccPosLeftItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._tccPosTopItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._tccPosBottomItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._addPowerDecorationMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._addCircuitBreakerMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._toolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me._fsbatterymenu = New System.Windows.Forms.ToolStripMenuItem()
        Me._fssvAccGroupMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me._fssvBTMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me._fssvACCMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me._fssv_GraphMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me._pressureLostMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._addVentilationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._removeVentilationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._announcementModeOnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._announcementModeOffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder()
        Me._toolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me._autoSaveTimer = New System.Windows.Forms.Timer(Me.components)
        Me._c1DockingManager = New C1.Win.C1Command.C1DockingManager(Me.components)
        Me._recentRemoveContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me._recentRemoveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me._memoryInfoTimer = New System.Windows.Forms.Timer(Me.components)
        Me._pipeDiamEdit_3wayPanel = New System.Windows.Forms.Panel()
        Me._diamEdit_3wayLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me._3wayGasPictBox = New System.Windows.Forms.PictureBox()
        Me._3wayGasCombo = New System.Windows.Forms.ComboBox()
        Me._3waySlashLabel2 = New System.Windows.Forms.Label()
        Me._3wayGasLabel = New System.Windows.Forms.Label()
        Me._3waySizeLabel = New System.Windows.Forms.Label()
        Me._3waySlashLabel1 = New System.Windows.Forms.Label()
        Me._3wayLiqPictBox = New System.Windows.Forms.PictureBox()
        Me._3wayLiqCombo = New System.Windows.Forms.ComboBox()
        Me._3waySizeStrLabel = New System.Windows.Forms.Label()
        Me._3wayLiqLabel = New System.Windows.Forms.Label()
        Me._3wayDisPictBox = New System.Windows.Forms.PictureBox()
        Me._3wayDisCombo = New System.Windows.Forms.ComboBox()
        Me._3wayDisLabel = New System.Windows.Forms.Label()
        CType(Me._c1Ribbon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._mainPanel.SuspendLayout()
        Me._tabLayoutPanel.SuspendLayout()
        CType(Me._systemC1DockingTab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._systemC1DockingTab.SuspendLayout()
        Me._systemC1DockingTabPage.SuspendLayout()
        CType(Me._floorC1CommandDock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._floorC1CommandDock.SuspendLayout()
        CType(Me._floorC1DockingTab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._floorC1DockingTab.SuspendLayout()
        Me._floorC1DockingTabPage.SuspendLayout()
        Me._floorPanel.SuspendLayout()
        CType(Me._floorTempFlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._ERVKitC1DockingTabPage.SuspendLayout()
        Me._pipeDiameterEditPanel.SuspendLayout()
        Me._diameterEditTableLayoutPanel.SuspendLayout()
        CType(Me._gazDiaEditPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._liqDiaEditPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._errorListC1CommandDock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._errorListC1CommandDock.SuspendLayout()
        CType(Me._errorListC1DockingTab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._errorListC1DockingTab.SuspendLayout()
        Me._errorListDockingTab.SuspendLayout()
        CType(Me._errorListC1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._systemInformationC1CommandDock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._systemInformationC1CommandDock.SuspendLayout()
        CType(Me._systemInformationC1DockingTab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._systemInformationC1DockingTab.SuspendLayout()
        Me.C1DockingTabPage2.SuspendLayout()
        Me._C1DockingTabPage2Panel.SuspendLayout()
        CType(Me._systemInformationC1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._limitOverPanel.SuspendLayout()
        Me.C1DockingTabPage6.SuspendLayout()
        CType(Me._unitPropertiesFlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTabPage7.SuspendLayout()
        CType(Me._kitListFlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._sortButtonPanel.SuspendLayout()
        Me._accessoriesTabPage.SuspendLayout()
        CType(Me._accessoriesFlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._roomLoadTabPage.SuspendLayout()
        Me._loadPanel.SuspendLayout()
        CType(Me._loadTempFlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._toolBoxC1CommandDock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._toolBoxC1CommandDock.SuspendLayout()
        CType(Me._toolBoxC1DockingTab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._toolBoxC1DockingTab.SuspendLayout()
        Me._unitTabPage.SuspendLayout()
        Me._accessoryTabPage.SuspendLayout()
        Me._customPanel.SuspendLayout()
        Me._callIMSButton.SuspendLayout()
        Me._powerPanel.SuspendLayout()
        Me._pipngPanel.SuspendLayout()
        Me._wiringPanel.SuspendLayout()
        Me._controllersTabPage.SuspendLayout()
        Me._heatExchangerTabPage.SuspendLayout()
        Me._ervKitTabPage.SuspendLayout()
        Me._startPanel.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._tabContextMenuStrip.SuspendLayout()
        Me._editContextMenuStrip.SuspendLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._c1DockingManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._recentRemoveContextMenuStrip.SuspendLayout()
        Me._pipeDiamEdit_3wayPanel.SuspendLayout()
        Me._diamEdit_3wayLayoutPanel.SuspendLayout()
        CType(Me._3wayGasPictBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._3wayLiqPictBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._3wayDisPictBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_c1Ribbon
        '
        Me._c1Ribbon.ApplicationMenuHolder = Me._ribbonMenu_File
        Me._c1Ribbon.AutoSizeElement = C1.Framework.AutoSizeElement.Width
        Me._c1Ribbon.BottomToolBarHolder = Me.RibbonBottomToolBar1
        Me._c1Ribbon.ConfigToolBarHolder = Me.RibbonConfigToolBar1
        Me._c1Ribbon.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._c1Ribbon.Location = New System.Drawing.Point(0, 0)
        Me._c1Ribbon.Name = "_c1Ribbon"
        Me._c1Ribbon.QatHolder = Me.RibbonQat1
        Me._c1Ribbon.Size = New System.Drawing.Size(1348, 154)
        Me._c1Ribbon.Tabs.Add(Me._ribbonTab_Home)
        Me._c1Ribbon.Tabs.Add(Me._ribbonTab_Output)
        Me._c1Ribbon.Tabs.Add(Me._ribbonTab_Display)
        Me._c1Ribbon.Tabs.Add(Me._ribbonTab_Option)
        Me._c1Ribbon.Tabs.Add(Me._ribbonTab_Help)
        Me._c1Ribbon.TopToolBarHolder = Me.RibbonTopToolBar1
        '
        '_ribbonMenu_File
        '
        Me._ribbonMenu_File.DropDownWidth = 420
        Me._ribbonMenu_File.LeftPaneItems.Add(Me._newProjectMenu)
        Me._ribbonMenu_File.LeftPaneItems.Add(Me.RibbonSeparator1)
        Me._ribbonMenu_File.LeftPaneItems.Add(Me._appMenu_Save)
        Me._ribbonMenu_File.LeftPaneItems.Add(Me._appMenu_SaveAs)
        Me._ribbonMenu_File.LeftPaneItems.Add(Me.RibbonSeparator2)
        Me._ribbonMenu_File.LeftPaneItems.Add(Me._appMenu_Open)
        Me._ribbonMenu_File.LeftPaneItems.Add(Me._appMenu_Close)
        Me._ribbonMenu_File.LeftPaneItems.Add(Me.RibbonSeparator3)
        Me._ribbonMenu_File.LeftPaneItems.Add(Me._printExportMenu)
        Me._ribbonMenu_File.LeftPaneItems.Add(Me.RibbonSeparator16)
        Me._ribbonMenu_File.LeftPaneItems.Add(Me._importMenu)
        Me._ribbonMenu_File.LeftPaneItems.Add(Me.RibbonSeparator4)
        Me._ribbonMenu_File.LeftPaneItems.Add(Me._appMenu_WeatherData)
        Me._ribbonMenu_File.LeftPaneItems.Add(Me.RibbonSeparator18)
        Me._ribbonMenu_File.LeftPaneItems.Add(Me._settingMenu)
        Me._ribbonMenu_File.LeftPaneItems.Add(Me.RibbonSeparator5)
        Me._ribbonMenu_File.LeftPaneItems.Add(Me._appMenu_Recent)
        Me._ribbonMenu_File.LeftPaneItems.Add(Me.RibbonSeparator6)
        Me._ribbonMenu_File.LeftPaneItems.Add(Me._appMenu_Quit)
        Me._ribbonMenu_File.Name = "_ribbonMenu_File"
        Me._ribbonMenu_File.Tag = "D0001F0017"
        Me._ribbonMenu_File.Text = "File"
        Me._ribbonMenu_File.Win7Look = True
        '
        '_newProjectMenu
        '
        Me._newProjectMenu.Items.Add(Me._newQuotation)
        Me._newProjectMenu.Items.Add(Me._newDesign)
        Me._newProjectMenu.Items.Add(Me._newDragDrop)
        Me._newProjectMenu.LargeImage = CType(resources.GetObject("_newProjectMenu.LargeImage"), System.Drawing.Image)
        Me._newProjectMenu.MaxDropDownItems = 3
        Me._newProjectMenu.Name = "_newProjectMenu"
        Me._newProjectMenu.Tag = "D0001F0010"
        Me._newProjectMenu.Text = "New Project"
        '
        '_newQuotation
        '
        Me._newQuotation.Description = "Quotation Mode"
        Me._newQuotation.LargeImage = CType(resources.GetObject("_newQuotation.LargeImage"), System.Drawing.Image)
        Me._newQuotation.Name = "_newQuotation"
        Me._newQuotation.Tag = "D0001F0311"
        Me._newQuotation.ToolTip = "Starting Quotation Mode"
        '
        '_newDesign
        '
        Me._newDesign.Description = "Design Mode"
        Me._newDesign.LargeImage = CType(resources.GetObject("_newDesign.LargeImage"), System.Drawing.Image)
        Me._newDesign.Name = "_newDesign"
        Me._newDesign.Tag = "D0001F0312"
        Me._newDesign.ToolTip = "Starting Design Mode"
        '
        '_newDragDrop
        '
        Me._newDragDrop.Description = "Drag && Drop Mode"
        Me._newDragDrop.LargeImage = CType(resources.GetObject("_newDragDrop.LargeImage"), System.Drawing.Image)
        Me._newDragDrop.Name = "_newDragDrop"
        Me._newDragDrop.Tag = "D0001F0313"
        Me._newDragDrop.ToolTip = "Starting Drag & Drop Mode"
        '
        'RibbonSeparator1
        '
        Me.RibbonSeparator1.Name = "RibbonSeparator1"
        '
        '_appMenu_Save
        '
        Me._appMenu_Save.LargeImage = CType(resources.GetObject("_appMenu_Save.LargeImage"), System.Drawing.Image)
        Me._appMenu_Save.Name = "_appMenu_Save"
        Me._appMenu_Save.SmallImage = CType(resources.GetObject("_appMenu_Save.SmallImage"), System.Drawing.Image)
        Me._appMenu_Save.Tag = "D0001F0021"
        Me._appMenu_Save.Text = "Save"
        Me._appMenu_Save.ToolTip = "Save"
        '
        '_appMenu_SaveAs
        '
        Me._appMenu_SaveAs.LargeImage = CType(resources.GetObject("_appMenu_SaveAs.LargeImage"), System.Drawing.Image)
        Me._appMenu_SaveAs.Name = "_appMenu_SaveAs"
        Me._appMenu_SaveAs.Tag = "D0001F0022"
        Me._appMenu_SaveAs.Text = "Save As..."
        Me._appMenu_SaveAs.ToolTip = "SaveAs"
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Name = "RibbonSeparator2"
        '
        '_appMenu_Open
        '
        Me._appMenu_Open.LargeImage = CType(resources.GetObject("_appMenu_Open.LargeImage"), System.Drawing.Image)
        Me._appMenu_Open.Name = "_appMenu_Open"
        Me._appMenu_Open.SmallImage = CType(resources.GetObject("_appMenu_Open.SmallImage"), System.Drawing.Image)
        Me._appMenu_Open.Tag = "D0001F0019"
        Me._appMenu_Open.Text = "Open..."
        Me._appMenu_Open.ToolTip = "File Open"
        '
        '_appMenu_Close
        '
        Me._appMenu_Close.LargeImage = CType(resources.GetObject("_appMenu_Close.LargeImage"), System.Drawing.Image)
        Me._appMenu_Close.Name = "_appMenu_Close"
        Me._appMenu_Close.SmallImage = CType(resources.GetObject("_appMenu_Close.SmallImage"), System.Drawing.Image)
        Me._appMenu_Close.Tag = "D0001F0514"
        Me._appMenu_Close.Text = "Close(Vew TopPage)"
        Me._appMenu_Close.ToolTip = "Project Close"
        '
        'RibbonSeparator3
        '
        Me.RibbonSeparator3.Name = "RibbonSeparator3"
        '
        '_printExportMenu
        '
        Me._printExportMenu.Items.Add(Me._printButton)
        Me._printExportMenu.Items.Add(Me.RibbonSeparator14)
        Me._printExportMenu.Items.Add(Me._excelOutButton)
        Me._printExportMenu.Items.Add(Me._pdfOutButton)
        Me._printExportMenu.Items.Add(Me._cadOutButton)
        Me._printExportMenu.Items.Add(Me.RibbonSeparator15)
        Me._printExportMenu.Items.Add(Me._backGroundImageExportButton)
        Me._printExportMenu.LargeImage = CType(resources.GetObject("_printExportMenu.LargeImage"), System.Drawing.Image)
        Me._printExportMenu.Name = "_printExportMenu"
        Me._printExportMenu.Tag = "D0001F0496"
        Me._printExportMenu.Text = "Print / Export"
        '
        '_printButton
        '
        Me._printButton.Description = "Print"
        Me._printButton.LargeImage = CType(resources.GetObject("_printButton.LargeImage"), System.Drawing.Image)
        Me._printButton.Name = "_printButton"
        Me._printButton.Tag = "D0001F0029"
        '
        'RibbonSeparator14
        '
        Me.RibbonSeparator14.Name = "RibbonSeparator14"
        '
        '_excelOutButton
        '
        Me._excelOutButton.Description = "Excel Output"
        Me._excelOutButton.LargeImage = CType(resources.GetObject("_excelOutButton.LargeImage"), System.Drawing.Image)
        Me._excelOutButton.Name = "_excelOutButton"
        Me._excelOutButton.Tag = "D0001F0281"
        '
        '_pdfOutButton
        '
        Me._pdfOutButton.Description = "PDF Output"
        Me._pdfOutButton.LargeImage = CType(resources.GetObject("_pdfOutButton.LargeImage"), System.Drawing.Image)
        Me._pdfOutButton.Name = "_pdfOutButton"
        Me._pdfOutButton.Tag = "D0001F0282"
        '
        '_cadOutButton
        '
        Me._cadOutButton.Description = "AutoCAD Export"
        Me._cadOutButton.LargeImage = CType(resources.GetObject("_cadOutButton.LargeImage"), System.Drawing.Image)
        Me._cadOutButton.Name = "_cadOutButton"
        Me._cadOutButton.Tag = "D0001F0026"
        '
        'RibbonSeparator15
        '
        Me.RibbonSeparator15.Name = "RibbonSeparator15"
        '
        '_backGroundImageExportButton
        '
        Me._backGroundImageExportButton.Description = "背景画像エクスポート"
        Me._backGroundImageExportButton.LargeImage = CType(resources.GetObject("_backGroundImageExportButton.LargeImage"), System.Drawing.Image)
        Me._backGroundImageExportButton.Name = "_backGroundImageExportButton"
        Me._backGroundImageExportButton.Tag = "D0001F0480"
        '
        'RibbonSeparator16
        '
        Me.RibbonSeparator16.Name = "RibbonSeparator16"
        '
        '_importMenu
        '
        Me._importMenu.Items.Add(Me._importMenu_importButton)
        Me._importMenu.LargeImage = CType(resources.GetObject("_importMenu.LargeImage"), System.Drawing.Image)
        Me._importMenu.Name = "_importMenu"
        Me._importMenu.Tag = "D0001F0027"
        Me._importMenu.Text = "Import"
        '
        '_importMenu_importButton
        '
        Me._importMenu_importButton.Description = "Importing Systems"
        Me._importMenu_importButton.LargeImage = CType(resources.GetObject("_importMenu_importButton.LargeImage"), System.Drawing.Image)
        Me._importMenu_importButton.Name = "_importMenu_importButton"
        Me._importMenu_importButton.Tag = "D0001F0495"
        '
        'RibbonSeparator4
        '
        Me.RibbonSeparator4.Name = "RibbonSeparator4"
        '
        '_appMenu_WeatherData
        '
        Me._appMenu_WeatherData.Items.Add(Me._weatherDataImportButton)
        Me._appMenu_WeatherData.Items.Add(Me._weatherDataExportButton)
        Me._appMenu_WeatherData.LargeImage = CType(resources.GetObject("_appMenu_WeatherData.LargeImage"), System.Drawing.Image)
        Me._appMenu_WeatherData.Name = "_appMenu_WeatherData"
        Me._appMenu_WeatherData.Tag = "D0066F0029"
        Me._appMenu_WeatherData.Text = "Weather "
        '
        '_weatherDataImportButton
        '
        Me._weatherDataImportButton.Description = "In"
        Me._weatherDataImportButton.LargeImage = CType(resources.GetObject("_weatherDataImportButton.LargeImage"), System.Drawing.Image)
        Me._weatherDataImportButton.Name = "_weatherDataImportButton"
        Me._weatherDataImportButton.Tag = "D0001F0027"
        '
        '_weatherDataExportButton
        '
        Me._weatherDataExportButton.Description = "Ex"
        Me._weatherDataExportButton.LargeImage = CType(resources.GetObject("_weatherDataExportButton.LargeImage"), System.Drawing.Image)
        Me._weatherDataExportButton.Name = "_weatherDataExportButton"
        Me._weatherDataExportButton.Tag = "D0001F0023"
        '
        'RibbonSeparator18
        '
        Me.RibbonSeparator18.Name = "RibbonSeparator18"
        '
        '_settingMenu
        '
        Me._settingMenu.GripHandleVisible = True
        Me._settingMenu.Items.Add(Me._appSettingButton)
        Me._settingMenu.Items.Add(Me.RibbonSeparator11)
        Me._settingMenu.Items.Add(Me._clientButton)
        Me._settingMenu.Items.Add(Me.RibbonSeparator12)
        Me._settingMenu.Items.Add(Me._pricingButton)
        Me._settingMenu.Items.Add(Me.RibbonSeparator13)
        Me._settingMenu.Items.Add(Me._proxyButton)
        Me._settingMenu.Items.Add(Me.RibbonSeparator10)
        Me._settingMenu.Items.Add(Me._submittalMenu)
        Me._settingMenu.LargeImage = CType(resources.GetObject("_settingMenu.LargeImage"), System.Drawing.Image)
        Me._settingMenu.Name = "_settingMenu"
        Me._settingMenu.Tag = "D0066F0002"
        Me._settingMenu.Text = "Setting"
        Me._settingMenu.ToolTip = "Setting Menu"
        '
        '_appSettingButton
        '
        Me._appSettingButton.Description = "Application Setting"
        Me._appSettingButton.LargeImage = CType(resources.GetObject("_appSettingButton.LargeImage"), System.Drawing.Image)
        Me._appSettingButton.Name = "_appSettingButton"
        Me._appSettingButton.Tag = "D0001F0289"
        Me._appSettingButton.ToolTip = "Application Setting"
        '
        'RibbonSeparator11
        '
        Me.RibbonSeparator11.Name = "RibbonSeparator11"
        '
        '_clientButton
        '
        Me._clientButton.Description = "Client Data"
        Me._clientButton.LargeImage = CType(resources.GetObject("_clientButton.LargeImage"), System.Drawing.Image)
        Me._clientButton.Name = "_clientButton"
        Me._clientButton.Tag = "D0001F0290"
        Me._clientButton.ToolTip = "UserClientData"
        '
        'RibbonSeparator12
        '
        Me.RibbonSeparator12.Name = "RibbonSeparator12"
        '
        '_pricingButton
        '
        Me._pricingButton.Description = "Unit Pricing"
        Me._pricingButton.LargeImage = CType(resources.GetObject("_pricingButton.LargeImage"), System.Drawing.Image)
        Me._pricingButton.Name = "_pricingButton"
        Me._pricingButton.Tag = "D0001F0291"
        Me._pricingButton.ToolTip = "UnitPricing"
        '
        'RibbonSeparator13
        '
        Me.RibbonSeparator13.Name = "RibbonSeparator13"
        '
        '_proxyButton
        '
        Me._proxyButton.Description = "Proxy Option"
        Me._proxyButton.LargeImage = CType(resources.GetObject("_proxyButton.LargeImage"), System.Drawing.Image)
        Me._proxyButton.Name = "_proxyButton"
        Me._proxyButton.Tag = "D0001F1034"
        Me._proxyButton.ToolTip = "ProxyOption"
        Me._proxyButton.Visible = False
        '
        'RibbonSeparator10
        '
        Me.RibbonSeparator10.Name = "RibbonSeparator10"
        '
        '_submittalMenu
        '
        Me._submittalMenu.Description = "Submittal Document"
        Me._submittalMenu.Items.Add(Me._submittalImportButton)
        Me._submittalMenu.Items.Add(Me._submittalExportButton)
        Me._submittalMenu.LargeImage = CType(resources.GetObject("_submittalMenu.LargeImage"), System.Drawing.Image)
        Me._submittalMenu.Name = "_submittalMenu"
        Me._submittalMenu.Tag = "D0001F0476"
        Me._submittalMenu.ToolTip = "Submittal Document"
        '
        '_submittalImportButton
        '
        Me._submittalImportButton.Name = "_submittalImportButton"
        Me._submittalImportButton.Tag = "D0001F0027"
        Me._submittalImportButton.Text = "Import"
        Me._submittalImportButton.ToolTip = "Import"
        '
        '_submittalExportButton
        '
        Me._submittalExportButton.Name = "_submittalExportButton"
        Me._submittalExportButton.Tag = "D0001F0023"
        Me._submittalExportButton.Text = "Export"
        Me._submittalExportButton.ToolTip = "Export"
        '
        'RibbonSeparator5
        '
        Me.RibbonSeparator5.Name = "RibbonSeparator5"
        Me.RibbonSeparator5.Visible = False
        '
        '_appMenu_Recent
        '
        Me._appMenu_Recent.Name = "_appMenu_Recent"
        Me._appMenu_Recent.Tag = "D0001F0262"
        Me._appMenu_Recent.Text = "Recent Project"
        Me._appMenu_Recent.Visible = False
        '
        'RibbonSeparator6
        '
        Me.RibbonSeparator6.Name = "RibbonSeparator6"
        '
        '_appMenu_Quit
        '
        Me._appMenu_Quit.LargeImage = CType(resources.GetObject("_appMenu_Quit.LargeImage"), System.Drawing.Image)
        Me._appMenu_Quit.Name = "_appMenu_Quit"
        Me._appMenu_Quit.Tag = "D0001F0031"
        Me._appMenu_Quit.Text = "Exit"
        Me._appMenu_Quit.ToolTip = "End of application"
        '
        'RibbonBottomToolBar1
        '
        Me.RibbonBottomToolBar1.Name = "RibbonBottomToolBar1"
        Me.RibbonBottomToolBar1.Visible = False
        '
        'RibbonConfigToolBar1
        '
        Me.RibbonConfigToolBar1.Items.Add(Me._ribbonSizeChanger)
        Me.RibbonConfigToolBar1.Items.Add(Me._ribbonSizeChanger_Down)
        Me.RibbonConfigToolBar1.Name = "RibbonConfigToolBar1"
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
        Me.InitializeComponentPart5()

    End Sub

#End Region

End Class
