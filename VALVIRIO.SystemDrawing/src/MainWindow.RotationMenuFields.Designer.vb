Partial Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

    Friend WithEvents _backgroundImageRibbonButton As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents _RotationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationDefaultToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Public WithEvents _RotationLeftToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents _RotationLeft15ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft30ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft45ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft60ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft75ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft90ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft105ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft120ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft135ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft150ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft165ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationLeft180ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRightToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents _RotationRight15ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight30ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight45ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight60ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight75ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight90ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight105ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight120ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight135ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight150ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight165ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _RotationRight180ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _printButton As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents _showBackgroundImagesRibbonCheckBox As C1.Win.C1Ribbon.RibbonCheckBox
    Friend WithEvents _copyThisAndAllDownstreamToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _deleteThisAndAllDownstreamToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _softingFactorRibbonButton As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents _C1DockingTabPage2Panel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _limitOverPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _limitOverReceiveButton As System.Windows.Forms.Button
    Friend WithEvents _limitOverReqButton As System.Windows.Forms.Button
    Friend WithEvents _spacePanel As Panel
End Class
