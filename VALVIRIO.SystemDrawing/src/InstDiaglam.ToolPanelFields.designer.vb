Partial Class InstDiaglam
    Inherits System.Windows.Forms.Form

    Friend WithEvents _toolPanel As System.Windows.Forms.Panel
    Friend WithEvents _toolTab As System.Windows.Forms.TabControl
    Friend WithEvents _ctrlTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _toolTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _toolTable As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _optionPanel As System.Windows.Forms.Panel
    Friend WithEvents _objectPanel As System.Windows.Forms.Panel
    Friend WithEvents _shapeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents _textCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _circleCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _squareCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _curveCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _lineCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _wireGroup As System.Windows.Forms.GroupBox
    Friend WithEvents _abCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _uvCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _uhCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _rs485Check As System.Windows.Forms.CheckBox
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _closeBtn As System.Windows.Forms.Button
    Friend WithEvents _sdoPanel As System.Windows.Forms.Panel
    Friend WithEvents _sdoTab As System.Windows.Forms.TabControl
    Friend WithEvents _tabPage As System.Windows.Forms.TabPage
    Friend WithEvents _sdoSizeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents _yCountNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents _xCountNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents _roundCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _ctrlList As System.Windows.Forms.ListView
    Friend WithEvents _zoomGroup As System.Windows.Forms.GroupBox
    Friend WithEvents _zoomLabel As System.Windows.Forms.Label
    Friend WithEvents _zoomTrack As System.Windows.Forms.TrackBar
    Friend WithEvents _toolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents _UvCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _UhCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _tree As System.Windows.Forms.TreeView
    Friend WithEvents _optionBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox_BG As System.Windows.Forms.GroupBox
    Friend WithEvents NumericUpDown_BGPosY As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown_BGPosX As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown_BGScale As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button_LoadBGImage As System.Windows.Forms.Button
    Friend WithEvents _diagTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _optionGroup As System.Windows.Forms.GroupBox
    Friend WithEvents _displayGroup As System.Windows.Forms.GroupBox
    Friend WithEvents _dispABCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _dispRcCheck As System.Windows.Forms.CheckBox
    Friend WithEvents _wireLabel3 As System.Windows.Forms.Label
    Friend WithEvents _wireLabel2 As System.Windows.Forms.Label
    Friend WithEvents _wireLabel4 As System.Windows.Forms.Label
    Friend WithEvents _wireLabel1 As System.Windows.Forms.Label
    Friend WithEvents _orientationLabel As System.Windows.Forms.Label

End Class
