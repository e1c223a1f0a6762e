Partial Class Application_Option
    Inherits DialogBaseBase

    Friend WithEvents _languageSelect As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents _importButton As System.Windows.Forms.Button
    Friend WithEvents _importLabel As System.Windows.Forms.Label
    Friend WithEvents _exportLabel As System.Windows.Forms.Label
    Friend WithEvents _exportButton As System.Windows.Forms.Button
    Friend WithEvents _internalBox As System.Windows.Forms.GroupBox
    Friend WithEvents _intCoolDBLabel As System.Windows.Forms.Label
    Friend WithEvents _intCoolWBLabel As System.Windows.Forms.Label
    Friend WithEvents _intCoolRHLabel As System.Windows.Forms.Label
    Friend WithEvents _intHeatCBLabel As System.Windows.Forms.Label
    Friend WithEvents _outerBox As System.Windows.Forms.GroupBox
    Friend WithEvents _outCoolDBLabel As System.Windows.Forms.Label
    Friend WithEvents _outHeatWBLabel As System.Windows.Forms.Label
    Friend WithEvents _freshAirBox As System.Windows.Forms.GroupBox
    Friend WithEvents _afaHeatDBLabel As System.Windows.Forms.Label
    Friend WithEvents _afaCoolWBLabel As System.Windows.Forms.Label
    Friend WithEvents _loadMarginLabel2 As System.Windows.Forms.Label
    Friend WithEvents _pathBrowseButton As System.Windows.Forms.Button
    Friend WithEvents _defaultPathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents _logoErrPicture As System.Windows.Forms.PictureBox
    Friend WithEvents _pathErrPicture As System.Windows.Forms.PictureBox
    Friend WithEvents _ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents _remoconUpdateButton As System.Windows.Forms.Button
    Friend WithEvents _densityTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _densityR410UpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _densityLabel As System.Windows.Forms.Label
    Friend WithEvents _densityUnitLabel As System.Windows.Forms.Label
    Friend WithEvents _dataTypeSelectTabPage As System.Windows.Forms.TabPage
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents _dataTypeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _testDataRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _productionDataRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _densityResetButton As System.Windows.Forms.Button
    Friend WithEvents _densityR32UpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _densityUnitLabel2 As System.Windows.Forms.Label
    Friend WithEvents _r32Label As System.Windows.Forms.Label
    Friend WithEvents _r410ALabel As System.Windows.Forms.Label

    '==================================================================================
    '   2024.11.18　オプション画面_空調機システム種別追加
    '==================================================================================
    Friend WithEvents _pnlProductBase As System.Windows.Forms.Panel
    Friend WithEvents _PnlProduct As System.Windows.Forms.Panel
    Friend WithEvents _productComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents _refrigerantGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _r32Radio As System.Windows.Forms.RadioButton
    Friend WithEvents _r410Radio As System.Windows.Forms.RadioButton
    Friend WithEvents _pnlSystenTypeBase As System.Windows.Forms.Panel
    Friend WithEvents _phaseGroup As System.Windows.Forms.GroupBox
    Friend WithEvents _threePhaseRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _singlePhaseRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _pnlSystenType As System.Windows.Forms.Panel
    Friend WithEvents _systemTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label

    Friend WithEvents _mainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents _autoNamingTabPage As TabPage
    Friend WithEvents _autoNameIUCreatCheckBox As CheckBox
    Friend WithEvents _defaultIUNameTextBox As TextBox
    Friend WithEvents _defaultNameLabel As Label
    Friend WithEvents _autoNumberIUPasteCheckBox As CheckBox
    Friend WithEvents _drawingGroup As GroupBox
    Friend WithEvents _singleDrawMode As RadioButton
    Friend WithEvents _separateDrawMode As RadioButton
    Friend WithEvents _drawingModeLabel As Label
End Class
