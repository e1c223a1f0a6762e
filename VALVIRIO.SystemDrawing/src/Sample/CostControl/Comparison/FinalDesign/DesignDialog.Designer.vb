Imports VALVIRIO.SystemDrawing
Namespace Global.Sample.CostControl.Comparison.FinalDesign
Partial Class DesignDialog
    Inherits Sample.DialogBase

    Friend WithEvents _saveBotton As System.Windows.Forms.Button
    Friend WithEvents _newButton As System.Windows.Forms.Button
    Friend WithEvents _copyButton As System.Windows.Forms.Button
    Friend WithEvents _deleteButton As System.Windows.Forms.Button
    Friend WithEvents _orderingUpButton As System.Windows.Forms.Button
    Friend WithEvents _orderingDownButton As System.Windows.Forms.Button
    Friend WithEvents _importButton As System.Windows.Forms.Button
    Friend WithEvents _exportButton As System.Windows.Forms.Button
    Friend WithEvents _orderLabel As System.Windows.Forms.Label
    Friend WithEvents _designButton As System.Windows.Forms.Button
    Friend WithEvents _mainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents _iuTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _comboTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _ouInfoGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents _removeButton As System.Windows.Forms.Button
    Friend WithEvents _addButton As System.Windows.Forms.Button
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents _comboIuGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _comboTree As System.Windows.Forms.TreeView
    Friend WithEvents _topPanel As System.Windows.Forms.Panel
    Friend WithEvents _saveLabel As System.Windows.Forms.Label
    Friend WithEvents _newLabel As System.Windows.Forms.Label
    Friend WithEvents _copyLabel As System.Windows.Forms.Label
    Friend WithEvents _deleteLabel As System.Windows.Forms.Label
    Friend WithEvents _importLabel As System.Windows.Forms.Label
    Friend WithEvents _exportLabel As System.Windows.Forms.Label
    Friend WithEvents _iuGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _leftPanel As System.Windows.Forms.Panel
    Friend WithEvents _comboSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _pipingButton As System.Windows.Forms.Button
    Friend WithEvents _unitPerRowNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _unitPerRowLabel As System.Windows.Forms.Label
    Friend WithEvents _systemNumberPanel As System.Windows.Forms.Panel
    Friend WithEvents _systemNumberLabel As System.Windows.Forms.Label
    Friend WithEvents _ratioUnitPanel As System.Windows.Forms.Panel
    Friend WithEvents _ratioUnitLabel As System.Windows.Forms.Label
    Friend WithEvents _capaRatioPanel As System.Windows.Forms.Panel
    Friend WithEvents _capaRatioLabel As System.Windows.Forms.Label
    Friend WithEvents _capaUnitPanel4 As System.Windows.Forms.Panel
    Friend WithEvents _capaUnitLabel4 As System.Windows.Forms.Label
    Friend WithEvents _totalHeatPanel As System.Windows.Forms.Panel
    Friend WithEvents _totalHeatLabel As System.Windows.Forms.Label
    Friend WithEvents _capaUnitPanel3 As System.Windows.Forms.Panel
    Friend WithEvents _capaUnitLabel3 As System.Windows.Forms.Label
    Friend WithEvents _totalCoolPanel As System.Windows.Forms.Panel
    Friend WithEvents _totalCoolLabel As System.Windows.Forms.Label
    Friend WithEvents _iuCountPanel As System.Windows.Forms.Panel
    Friend WithEvents _iuCountLabel As System.Windows.Forms.Label
    Friend WithEvents _capaUnitPanel2 As System.Windows.Forms.Panel
End Class
End Namespace
