Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

    Friend WithEvents _showRatedCapacitiesRibbonCheckBox As C1.Win.C1Ribbon.RibbonCheckBox
    Friend WithEvents _showCapabilitiesRibbonCheckBox As C1.Win.C1Ribbon.RibbonCheckBox
    Friend WithEvents _showRequiredCapacitiesRibbonCheckBox As C1.Win.C1Ribbon.RibbonCheckBox
    Friend WithEvents _showGridLinesRibbonCheckBox As C1.Win.C1Ribbon.RibbonCheckBox
    Friend WithEvents RibbonGroup16 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents _projectQuotationRibbonButton As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents _essrScopRibbonButton As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents _manualRibbonButton As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents _aboutRibbonButton As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents _mainPanel As System.Windows.Forms.Panel
    Friend WithEvents _errorListC1CommandDock As C1.Win.C1Command.C1CommandDock
    Friend WithEvents _systemInformationC1CommandDock As C1.Win.C1Command.C1CommandDock
    Friend WithEvents _toolBoxC1CommandDock As C1.Win.C1Command.C1CommandDock



#Region "DockingTab Base Control"
    Friend WithEvents _systemC1DockingTab As C1.Win.C1Command.C1DockingTab
    Friend WithEvents _systemC1DockingTabPage As C1.Win.C1Command.C1DockingTabPage


    Friend WithEvents _centralControlsC1DockingTabPage As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents _heatExchangersC1DockingTabPage As C1.Win.C1Command.C1DockingTabPage

    Friend WithEvents _errorListC1DockingTab As C1.Win.C1Command.C1DockingTab
    Friend WithEvents _errorListDockingTab As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents _systemInformationC1DockingTab As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage2 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents _toolBoxC1DockingTab As C1.Win.C1Command.C1DockingTab
#End Region

    Friend WithEvents _unitTabPage As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents _accessoryTabPage As C1.Win.C1Command.C1DockingTabPage

    Friend WithEvents _unitListView As System.Windows.Forms.ListView
    Friend WithEvents _accessoryListView As System.Windows.Forms.ListView

    Friend WithEvents _errorListC1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _systemInformationC1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid

    Friend WithEvents C1StatusBar1 As C1.Win.C1Ribbon.C1StatusBar

    Friend WithEvents _tabContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents _addSystemMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _duplicateSystemMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _deleteSystemMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _editContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents _toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _propertyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _copyMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
