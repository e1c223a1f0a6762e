' Declares the designer-managed side of a dialog built on DialogBase: a C1FlexGrid, OK and Cancel
' buttons, three numeric inputs, a selection-info text box, a series combo box and label pairs in
' an outdoor-settings group. It also holds the dialog's private state, grid-sizing constants, row
' cell styles and fixed form dimensions. Dispose releases the designer's component container
' before handing disposal to the base class. Option Strict forces explicit conversions between the
' numeric controls' values and other types.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.FixedDatas
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class LC_QuotationDialog
    Inherits DialogBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if releasing the components container
        ' throws.
        Try
            ' Components are released only on an explicit Dispose call, not from a finalizer. The
            ' Nothing check covers the case where no container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base class receives the same flag, so it can tell an explicit dispose from
            ' finalization too.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses on this class bind to each control's events, and it rebinds
    ''' them whenever a field is reassigned.
    ''' </summary>
    Friend WithEvents _mainGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents _buttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _pipeLengthPanel As System.Windows.Forms.Panel
    Friend WithEvents _pipeLengthGroupBox As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Despite the Text suffix, this control and _brabchPipeText and _mainPipeText are
    ''' NumericUpDown controls, so their Value is Decimal and must be converted explicitly under
    ''' Option Strict.
    ''' </summary>
    Friend WithEvents _indoorPipeText As System.Windows.Forms.NumericUpDown
    Friend WithEvents _brabchPipeText As System.Windows.Forms.NumericUpDown
    Friend WithEvents _indoorPipeLabel As System.Windows.Forms.Label
    Friend WithEvents _brabchPipeLabel As System.Windows.Forms.Label
    Friend WithEvents _mainPipeText As System.Windows.Forms.NumericUpDown
    Friend WithEvents _mainPipeLabel As System.Windows.Forms.Label
    Friend WithEvents _OKBackbuttonPanel As System.Windows.Forms.Panel
    Friend WithEvents _CancelButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents _pipeLengthLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _groundPanel As System.Windows.Forms.Panel
    Friend WithEvents _mainGridLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _mainPanel As System.Windows.Forms.Panel
    Friend WithEvents _selectInfoTxt As System.Windows.Forms.TextBox
    Friend WithEvents _selectInfoPanel As System.Windows.Forms.Panel
    Friend WithEvents _selectInfoGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _setNumberPanel As System.Windows.Forms.Panel
    Friend WithEvents _setNumberImage As System.Windows.Forms.PictureBox
    Friend WithEvents _HederPanel As System.Windows.Forms.Panel
    Friend WithEvents _SeriesPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' The series selection is a ComboBox. Its SelectedItem is typed Object and needs a cast before
    ''' use.
    ''' </summary>
    Friend WithEvents _ouSeriesCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents _ouSeriesLabel As System.Windows.Forms.Label
    Friend WithEvents _outdoorSettingGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents _otherSpec As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents _otherSpecLabel As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents _systemName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents _systemNameLabel As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents _remoteName As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents _remoteLabel As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents _typeName As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents _typeLabel As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents _acPowerName As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents _acPowerLabel As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents _conbinationName As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents _combinationLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' A single ToolTip component can serve hint text for any number of the controls above.
    ''' </summary>
    Friend WithEvents _toolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel

#Region "Datas"

#Region "Variables"
    ''' <summary>SD0.0ò≥∆ÇƒØ›Ã≈µÁ±ŸÃﬁ›∏ﬁ</summary>
    Private _sdoWrapper As SPGDSSdoWrapper
    ''' <summary>ÇWÇwÇcÇqèàóù∏ﬁ›∏ﬁ</summary>
    Private _dataManeger As DataManeger

    ''' <summary>
    ''' These references stay Nothing until assigned, so code that reads them before then must
    ''' expect Nothing.
    ''' </summary>
    Private _activeSystem As TubingSystem
    Private _unitSet As UnitSetting
    Private _sysDiv As FixedSystemDivision
    Private _orgOdu As VALVIRIO.SystemDrawing.Model.FixedOutdoorUnit
    Private _orgIdu As VALVIRIO.SystemDrawing.Model.FixedIndoorUnit
#End Region

#Region "Consts"
    Private Const _bgnColmn_Unitclass As Integer = 2

    'óÒï˚å¸òg
    'óÒÇÃíËã`(LctypeÅ®UnitClass)
    Private _columnNdxDict As Dictionary(Of LCType, Dictionary(Of UnitClassKeys, Integer))
    'èâä˙ëIë®Ç∑ÇÈÉZÉã
    Private _cellLeftTop As DataManeger.UCAttribute
#End Region

#End Region

#Region "Consts about grid size"
    'gf äeÉOÉäÉbÉhÇÃÉTÉCÉYíËêî
    Private Const _gridRowHeight As Integer = 40     '1çsÇÃçÇÇ≥
    ''' <summary>
    ''' The nine rows of 40 each take 360, which leaves 38 of the 398 maximum grid height.
    ''' </summary>
    Private Const _iconImageWidth As Integer = 80  'ÉAÉCÉRÉìÇÃïù
    Private Const _typeNameWidth As Integer = 100    'ÉçÉbÉNÉRÉâÉÄÇÃïù
    Private Const _gridRowMaxCount As Integer = 9   '9çsçsÇ‹Ç≈
    Private Const _gridMaxHeight As Integer = 398  '398
    ''' <summary>
    ''' This maximum width is one less than the form width of 1111 declared below.
    ''' </summary>
    Private Const _gridMaxWidth As Integer = 1110 'äOògÇÃí∑Ç≥+ÉAÉCÉRÉìÇÃïù+ÉçÉbÉNÉRÉâÉÄÇÃïù
#End Region

#Region "oeGrid Attribute"
    ''' <summary>
    ''' Each style category comes in even and odd variants so alternating grid rows can be styled
    ''' differently. All of these stay Nothing until created.
    ''' </summary>
    Private _styleEvenUnUsable As C1.Win.C1FlexGrid.CellStyle
    Private _styleEvenCheckBox As C1.Win.C1FlexGrid.CellStyle

    Private _styleOddUnUsable As C1.Win.C1FlexGrid.CellStyle
    Private _styleOddCheckBox As C1.Win.C1FlexGrid.CellStyle


    ''' <summary>
    ''' This style is kept separate from the even and odd row styles, so it does not alternate with
    ''' row parity.
    ''' </summary>
    Private _styleIndoorUnitImg As C1.Win.C1FlexGrid.CellStyle
#End Region

    ''' <summary>
    ''' The fixed form size is 1111 by 720, and the grid's maximum width and height fit within it.
    ''' </summary>
    Private Const _formWidth As Integer = 1111
    Private Const _formHeight As Integer = 720

End Class
