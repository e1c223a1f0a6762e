' Holds the fields of an outdoor unit property dialog: the install tab's controls, declared
' WithEvents so handlers can attach to them with Handles, and private state such as the active
' tubing system, the passed-in outdoor unit list, tubing system fields and tooltips.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports C1.Win.C1List
Imports C1.Win.C1FlexGrid
Imports MultiLanguageUtility
Imports Belnedex.DataModel.ExBook
Imports Belnedex.ExBook.EC

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class OutdoorUnitProperty
    Inherits DialogBaseBase

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents _installTab As System.Windows.Forms.TabPage
    Friend WithEvents _installTabGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _installLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _installPos0RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _installPos1RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _installPos2RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _installPos3RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents _installAreaLabel As System.Windows.Forms.Label
    Friend WithEvents _installAreaUnitLabel As System.Windows.Forms.Label
    Friend WithEvents _installAreaNumericUpDown As System.Windows.Forms.NumericUpDown

#Region "Event"

    ''' <summary>
    ''' Updates other DialogBoxes in same TubingSystem, 
    ''' e.g. IndoorProperty and ElectricalsInstallationInformationDailogbox.
    ''' </summary>
    Public Event RefreshInfo As RefreshInfoEventHandler
#End Region

#Region "Private members"
    ''' <summary>
    ''' Reference fields start as Nothing, so any code that reads them before they are assigned gets
    ''' a null reference.
    ''' </summary>
    Private _activeSystem As TubingSystem
    Private _imageManager As ImageManager
    Private _paramRoot As IDialogArgs
    Private _paramOuList As List(Of OutdoorUnit)
    ''' <summary>
    ''' A Boolean field defaults to False until it is set.
    ''' </summary>
    Private _paramIsFloorInfoReadOnly As Boolean
    Private _importOU As OutdoorUnit

    Private Const _typeHeader As String = "Type :"
    ''' <summary>
    ''' Keyed by TabPage, so each page maps to one list of combo boxes, and calling Add with a page
    ''' already present throws.
    ''' </summary>
    Private _optTabPageDic As Dictionary(Of TabPage, List(Of ComboBox))

    Const _coolOnlyHeatStr As String = "n/a"

    '"Free combination check" member.
    Private _calcTubingSystem As TubingSystem
    Private _tubingSystemCopy As TubingSystem
    Private _preFixedOu As FixedOutdoorUnit

    Private Const DefaultAutiSizeCapacityRatio As Integer = 100


    ''' <summary>
    ''' One statement declares three separate ToolTip fields, each Nothing until it is created.
    ''' </summary>
    Private _tipLa, _tipLb, _tipLc As ToolTip
    Private _tip_LA As ToolTip
    Private _elvToolTip As ToolTip

    ''' <summary>
    ''' Of the same interface type as _paramRoot, but a separate field.
    ''' </summary>
    Private _root As IDialogArgs

    'HPまたはR103-104オプションフラグ

    '管接続をOUボタンとラベルに関連付ける。

    '管接続をOUテキストボックスに関連付ける。(GH-316_enlarge_DryField)

    'GH-316 DryField Debug用mp

#End Region

End Class
