Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.User

Namespace SelectionDesign

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Public Class SelectIndoorUnitDialog
        Inherits DialogBase

        'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                ' components stays Nothing when the designer added no container-owned components,
                ' so it is checked before use. When disposing is False the call comes from
                ' finalization, managed members must not be touched, and only the base class runs.
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                ' Base disposal sits in Finally so the form's own handles are still released even
                ' if disposing a component throws.
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'Windows フォーム デザイナーで必要です。
        Private components As System.ComponentModel.IContainer

        ''' <summary>
        ''' With WithEvents, any handler declared with Handles on these fields detaches from the old
        ''' control and attaches to the new one whenever the field is reassigned. Controls must
        ''' therefore be swapped through these fields to keep their handlers.
        ''' </summary>
        Friend WithEvents _nextButton As System.Windows.Forms.Button
        Friend WithEvents _closeButton As System.Windows.Forms.Button
        Friend WithEvents _pipeLengthGroupBox As System.Windows.Forms.GroupBox
        Friend WithEvents _backButton As System.Windows.Forms.Button
        Friend WithEvents _seriesTabControl As System.Windows.Forms.TabControl
        Friend WithEvents _manualIndoorunitLabel As System.Windows.Forms.Label
        Friend WithEvents _manualIndoorunitNumericUpDown As System.Windows.Forms.NumericUpDown
        Friend WithEvents _manualBranchingLabel As System.Windows.Forms.Label
        Friend WithEvents _manualBranchingNumericUpDown As System.Windows.Forms.NumericUpDown
        Friend WithEvents _manualMainLabel As System.Windows.Forms.Label
        Friend WithEvents _manualMainNumericUpDown As System.Windows.Forms.NumericUpDown
        Friend WithEvents _autoFarthestNumericUpDown As System.Windows.Forms.NumericUpDown
        Friend WithEvents _autoFarthestLabel As System.Windows.Forms.Label
        Friend WithEvents _pipeLengthManualRadioButton As System.Windows.Forms.RadioButton
        Friend WithEvents _pipeLengthAutoRadioButton As System.Windows.Forms.RadioButton
        Friend WithEvents _unitPerRowLabel As System.Windows.Forms.Label
        Friend WithEvents _unitPerRowNumericUpDown As System.Windows.Forms.NumericUpDown
        Friend WithEvents _ouSelectGroupBox As System.Windows.Forms.GroupBox
        Friend WithEvents _highEffRadioButton As System.Windows.Forms.RadioButton
        Friend WithEvents _stdRadioButton As System.Windows.Forms.RadioButton
        Friend WithEvents _errorMessageLabel As System.Windows.Forms.Label
        Friend WithEvents _totalC1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents _iuTotalLabel As System.Windows.Forms.Label
        Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents _outputButton As System.Windows.Forms.ToolStripDropDownButton
        Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents _printMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents _pdfOutMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents _excelOutMenuItem As System.Windows.Forms.ToolStripMenuItem
        Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents _addSystemButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents _deleteSystemButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents _selectSystenLabel As System.Windows.Forms.ToolStripLabel
        Friend WithEvents _systemComboBox As System.Windows.Forms.ToolStripComboBox
        Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents ToolStrip As System.Windows.Forms.ToolStrip
        Friend WithEvents _rightPanel As System.Windows.Forms.Panel
        Friend WithEvents _outdoorunitC1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents _selectOuLabel As System.Windows.Forms.Label
        Friend WithEvents _leftPanel As System.Windows.Forms.Panel
        Friend WithEvents _saveButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents _saveAsButton As System.Windows.Forms.ToolStripButton
        Friend WithEvents _normalIUTabPage As System.Windows.Forms.TabPage
        Friend WithEvents _indoorunitsC1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents _normalIUTabPage2 As System.Windows.Forms.TabPage
        Friend WithEvents _normalIUTabPage3 As System.Windows.Forms.TabPage
        Friend WithEvents _indoorunits2C1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents _indoorunits3C1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents _ouSelectVoltageGroupBox As System.Windows.Forms.GroupBox
        Friend WithEvents _autosizeSinglePhaseRadioButton As System.Windows.Forms.RadioButton
        Friend WithEvents _autosize230VRadioButton As System.Windows.Forms.RadioButton
        Friend WithEvents _autosize460VRadioButton As System.Windows.Forms.RadioButton
        Friend WithEvents _normalIUTabPage4 As System.Windows.Forms.TabPage
        Friend WithEvents _indoorunits4C1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents _normalIUTabPage5 As System.Windows.Forms.TabPage
        Friend WithEvents _indoorunits5C1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents _normalIUTabPage6 As System.Windows.Forms.TabPage
        Friend WithEvents _indoorunits6C1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents _normalIUTabPage7 As System.Windows.Forms.TabPage
        Friend WithEvents _indoorunits7C1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents _normalIUTabPage8 As System.Windows.Forms.TabPage
        Friend WithEvents _indoorunits8C1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
        ''' <summary>
        ''' These declarations use short type names, so they depend on System.Windows.Forms being
        ''' imported at project level; the file's own Imports do not bring it in.
        ''' </summary>
        Friend WithEvents _toolTip As ToolTip
        Friend WithEvents _typeGroup As GroupBox
        Friend WithEvents _typeCombo As ComboBox
        Friend WithEvents _bottomPanel As Panel

#Region "フィールド"

        ''' <summary>
        ''' Indoor IUグリッドの折返しが開始する列Index
        ''' </summary>
        Private Const GridStartColumnIndex As Integer = 5

        ''' <summary>
        ''' IUグリッドのユニットタイプ列Index
        ''' </summary>
        Private Const UnitTypeCol As Integer = 2

        ''' <summary>
        ''' IUグリッドの行数（Indoorunits～の行数）
        ''' </summary>
        Private ReadOnly _unitRows As Integer

        ''' <summary>
        ''' OutdoorUnitモデル情報
        ''' </summary>
        Private _findOu As FixedOutdoorUnit

        ''' <summary>
        ''' 選択されたIndoorUnitモデル情報
        ''' </summary>
        Private _selectIu As List(Of FixedIndoorUnit)

        ''' <summary>
        ''' IDコード
        ''' </summary>
        Private Const constUiId As String = "ID_0004"

        ''' <summary>
        ''' ユーザー設定の美称・単位・言語セット
        ''' </summary>
        Public _setLang As String

        ''' <summary>
        ''' 前効率
        ''' </summary>
        Private _preEfficiency As UnitTypeKeys

        ''' <summary>
        ''' 現効率
        ''' </summary>
        Private _changeEfficiency As UnitTypeKeys

        ''' <summary>
        ''' オートサイズ設定
        ''' </summary>
        Private _autoSizeOptionKey As VALVIRIO.SystemDrawing.Model.GlobalModule.AutoSizeOptionKey

        ''' <summary>
        ''' 編集可能なセルスタイル
        ''' </summary>
        Private Const _editableNumericStyle As String = "Editable"

        ''' <summary>
        ''' 編集可能なセルスタイル(OU能力変更により値が変わっている時のスタイル)
        ''' </summary>
        Private Const _editableNumericValueChangeStyle As String = "EditableValueChanged"

        ''' <summary>
        ''' 能力列の標準幅
        ''' </summary>
        Private Const _widthCapacity As Integer = 40

        ''' <summary>
        ''' 能力列の列数
        ''' </summary>
        Private Const _CapacityColumns As Integer = 14

        ''' <summary>
        ''' Indoor Units～グリッドの幅
        ''' </summary>
        Private _widthIndoorUnitsWidth As Integer

        Private _unitSet As UnitSetting
        Private _isNew As Boolean
        ''' <summary>
        ''' The brackets only mark the identifier as the type name; this is an ordinary
        ''' System.String.
        ''' </summary>
        Private _strForm As [String]

        ''' <summary>
        ''' Indoorのタブコントロール格納リスト
        ''' </summary>
        Private grids As System.Collections.Generic.List(Of C1.Win.C1FlexGrid.C1FlexGrid)

        ''' <summary>
        ''' Lookups use FixedIndoorUnit's own equality. Unless that type overrides Equals and
        ''' GetHashCode, two separate instances describing the same model count as different keys,
        ''' and Add throws when the same key is added twice.
        ''' </summary>
        Private _iuDic As Dictionary(Of FixedIndoorUnit, Integer)

        ''' <summary>
        ''' 始めのSetParamで設定するもの
        ''' </summary>
        Private _useOuFreePreset As Boolean

#End Region
    End Class
End Namespace
