Partial Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

    Friend WithEvents _newDragDrop As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator11 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents RibbonSeparator12 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents RibbonSeparator13 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents _printExportMenu As C1.Win.C1Ribbon.RibbonMenu
    Friend WithEvents RibbonSeparator14 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents _excelOutButton As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents _pdfOutButton As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents _cadOutButton As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator15 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents _ribbonSizeChanger As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents _autoTubeRibbonButton As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents _clearPipeRibbonButton As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents _wireViewRibbonToggleButton As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents C1DockingTabPage6 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents _unitPropertiesFlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _baseHistryFileNameLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents _toolTip As System.Windows.Forms.ToolTip
    Friend WithEvents C1DockingTabPage7 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents _rotatedHeaderBranchMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _kitListFlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _ListKitTypeOrder As System.Windows.Forms.Button
    Friend WithEvents _headerBranchDefault0DegreeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _headerBranchLeft90DegreeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _headerBranch180DegreeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _headerBranchRight90DegreeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _multiFlowSelectorDefault0DegreeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _multiFlowSelectorLeft90DegreeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _multiFlowSelector180DegreeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _multiFlowSelectorRight90DegreeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _actualCalcRibbonButton As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents _resetMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _deleteDownstreamPipesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _addressSettingMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _makeTCCLinkMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _removeThisTCCLinkFromSmartCompliantManagersMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _removeSystemFromTCCLinkMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _removeSoftwareMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _joinWithRS485MenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
