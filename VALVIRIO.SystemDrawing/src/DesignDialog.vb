' Declares the controls and private state of the DesignDialog form and releases its component
' container when the form is disposed. Controls are WithEvents fields, so Handles clauses can bind
' their events and reassigning a field moves those bindings to the new control. The private fields
' start at their type defaults (Nothing, False or 0) until the class assigns them. Option Explicit
' requires every variable to be declared, and Option Infer lets locals take their type from their
' initializer.
Option Explicit On
Option Infer On

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Report
Imports C1.Win.C1Input
Imports VALVIRIO.SystemDrawing.Model
Imports GML = VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class DesignDialog
    Inherits DialogBase

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose call, so managed components are released
        ' only then; components stays Nothing when no component was ever added to it, hence the
        ' check.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both the explicit and finalizer paths, after the container is released, so base
        ' cleanup always happens last.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Assigning a new control to any of these WithEvents fields detaches the old control's Handles
    ''' bindings and attaches them to the new one.
    ''' </summary>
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
    ''' <summary>
    ''' The tab control hosts the two tab pages declared next, so each page's contents are laid out
    ''' inside its own page.
    ''' </summary>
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
    ''' <summary>
    ''' A C1FlexGrid from the imported C1.Win.C1FlexGrid namespace, paired with the tree view below
    ''' in the same tab page layout.
    ''' </summary>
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
    ''' <summary>
    ''' The split container divides its area into two resizable panels.
    ''' </summary>
    Friend WithEvents _comboSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents _pipingButton As System.Windows.Forms.Button
    ''' <summary>
    ''' A NumericUpDown constrains entry to a decimal within its configured minimum and maximum
    ''' range.
    ''' </summary>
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
    Friend WithEvents _capaUnitLabel2 As System.Windows.Forms.Label
    Friend WithEvents _heatCapaPanel As System.Windows.Forms.Panel
    Friend WithEvents _heatCapaLabel As System.Windows.Forms.Label
    Friend WithEvents _capaUnitPanel1 As System.Windows.Forms.Panel
    Friend WithEvents _capaUnitLabel1 As System.Windows.Forms.Label
    Friend WithEvents _coolCapaPanel As System.Windows.Forms.Panel
    Friend WithEvents _coolCapaLabel As System.Windows.Forms.Label
    Friend WithEvents _ouModelPanel As System.Windows.Forms.Panel
    Friend WithEvents _ouModelLabel As System.Windows.Forms.Label
    Friend WithEvents _systemTypePanel As System.Windows.Forms.Panel
    Friend WithEvents _systemTypeLabel As System.Windows.Forms.Label
    Friend WithEvents _ouNamePanel As System.Windows.Forms.Panel
    Friend WithEvents _ouNameLabel As System.Windows.Forms.Label

#Region " プライベートフィールド宣言 "
    ''' <summary>
    ''' Starts as Nothing, so any method reading it must run after it is assigned or it raises a
    ''' NullReferenceException.
    ''' </summary>
    Private _iuList As List(Of Model.IndoorUnit)
    Private _setDefaultTempIuList As List(Of Integer)
    Private _gridRedraw As Boolean
    Const NullStr As String = ""  'ブランク用
    ''' <summary>
    ''' Defaults to False, so the dialog counts as not being in create mode until a method sets it.
    ''' </summary>
    Private _isCreate As Boolean    'New/Copy/外気処理機データ読み込み時 = True, Save = False
    Private _isEditPiping As Boolean
    ''' <summary>
    ''' Defaults to False at construction, like the other Boolean flags here.
    ''' </summary>
    Private _isSaved As Boolean

    '運転モードリスト
    Private _operationModeList As System.Collections.Generic.Dictionary(Of Integer, GML.OperationModeKeys)

    'オプション設定で持っていた値

    Private _cancelGroupList As List(Of String)                  '斡旋されたグループリスト（ヒートエクスチェンジ）
    '設計対象のアクティブシステムキー
    Private _activeSystemKey As Integer

    Private _processMode As ProcessMode



    ''' <summary>
    ''' A check mark character kept as a constant, so every use shares one literal.
    ''' </summary>
    Private Const _trueString As String = "✓"

    ''' <summary>
    ''' Shared ReadOnly, so all instances read one value that is fixed when the type is initialized
    ''' and cannot be reassigned later.
    ''' </summary>
    Private Shared ReadOnly _excelProcessName As String = "EXCEL"

#End Region

End Class
