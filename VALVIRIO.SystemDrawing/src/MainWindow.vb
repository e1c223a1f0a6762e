' Declares the state of the main window, which inherits its base behaviour from BaseMainWindow.
' The fields cover designer controls for several menus and a three-way pipe diameter editor with
' gas, liquid and discharge combo boxes. They also hold Boolean flags for tab, error list, zoom
' and info panel updates, cached pipe and wire Bitmaps, the file access history with its Label and
' Panel lists, and room and floor data. Fields created without New start as Nothing, Booleans as
' False and Integers as 0, so any code reading them must allow for those defaults until a value is
' assigned.
Imports VALVIRIO.SystemDrawing.Model

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

    ''' <summary>
    ''' Neither service nor page is created with New here, so both are Nothing until assigned and
    ''' must be checked before use.
    ''' </summary>
    Private _teighaService As Belnedex.Win.Drawing.TeighaServices
    Private _isometricPage As IsometricDrawingPage

#Region " Controls "

    ''' <summary>
    ''' Nothing until a container is assigned, so anything added to it needs that assignment first.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets methods bind to these controls through Handles clauses; assigning a
    ''' different control to one of these fields moves those handlers from the old control to the
    ''' new one.
    ''' </summary>
    Friend WithEvents _fssvACCMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _fssvAccGroupMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _iuAutoBtn As System.Windows.Forms.Button
    Friend WithEvents _tabLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _fssv_GraphMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _pressureLostMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _addVentilationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _removeVentilationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _announcementModeOnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _announcementModeOffToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _pipeDiamEdit_3wayPanel As System.Windows.Forms.Panel
    Friend WithEvents _diamEdit_3wayLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents _3wayGasCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _3waySlashLabel2 As System.Windows.Forms.Label
    Friend WithEvents _3wayGasLabel As System.Windows.Forms.Label
    Friend WithEvents _3waySizeLabel As System.Windows.Forms.Label
    Friend WithEvents _3waySlashLabel1 As System.Windows.Forms.Label
    Friend WithEvents _3wayLiqCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _3waySizeStrLabel As System.Windows.Forms.Label
    Friend WithEvents _3wayLiqLabel As System.Windows.Forms.Label
    Friend WithEvents _3wayDisCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _3wayDisLabel As System.Windows.Forms.Label

#End Region

#Region " Member variable "

#Region " ActiveSystem "

#End Region

#Region " SdoWrapper "

#End Region

#Region " Root "

#End Region

#Region " SdoActivePage "

#End Region

#End Region

#Region " Properties "

#Region " Initialize "

    ''' <summary>
    ''' Protected, so derived window classes can read and set these; _commandLineArgs stays Nothing
    ''' until an array is assigned, so its Length cannot be read before then.
    ''' </summary>
    Protected _initializeActivated As Boolean
    Protected _commandLineArgs() As String

#End Region

#Region " Tab "

    ''' <summary>
    ''' Both flags start False because Boolean fields default to False.
    ''' </summary>
    Private _isRefreshTabPages As Boolean
    Private _errorListC1DockingTabAutoHiding As Boolean

#End Region

#Region " Property "

    Private _propertyType As propertyWindow
    ''' <summary>
    ''' An Integer field that starts at 0 until set.
    ''' </summary>
    Private _documentNumber As Integer

#End Region

#Region " Tab ContextMenuStrip "

    ''' <summary>
    ''' Its indexer throws KeyNotFoundException for a missing key, and
    ''' Add throws ArgumentException on a duplicate key.
    ''' </summary>
    Private contextMenuItemsText As New Dictionary(Of String, String)
    Private _isCancelOpenFileDesignMode As Boolean

#End Region

#Region " Edit "

    Private _canPasteInHeatExchangers As Boolean

#End Region

#Region " ContextMenu View State "

    Private _viewKbn As contextMenuKbn

#End Region

#Region "   UnitPricing"

    ''' <summary>
    ''' A single UnitPricing reference that stays Nothing until assigned.
    ''' </summary>
    Private _unitPricingDlgStack As UnitPricing

#End Region

#Region "WireCluster"

#End Region

#Region " Other "

    ''' <summary>
    ''' boolの切り替え
    ''' </summary>
    ''' <remarks></remarks>
    Private localZoomChange As Boolean

    ''' <summary>
    ''' Each of these flags starts False, so any code that depends on a flag being True needs it set
    ''' first.
    ''' </summary>
    Private _disableTabChangeEvent As Boolean
    Private keepErrorListAutoHiding As Boolean
    Private keepFlag As Boolean
    Private changeErrorListTabAutoHidingWithCode As Boolean
    Private keepShowingErrorListTab As Boolean
    ''' <summary>
    ''' Nothing until a tool box instance is assigned.
    ''' </summary>
    Private _isometricToolBox As MainWindowIsometricViewToolBox

#End Region

#End Region

    ''' <summary>
    ''' リンクラベルのクリックによるタブ作成か否かの判別フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private _isLinkClickFlag As Boolean

    ''' <summary>
    ''' Flag whether the document is load status.
    ''' </summary>
    ''' <remarks></remarks>
    Private _bootLoadStatus As Integer

    ''' <summary>
    ''' The value of _bootLoadStatus once a file opened at start-up has loaded.
    ''' </summary>
    Private Enum BootStatus
        ''' <summary>
        ''' Because _bootLoadStatus is an Integer, a check for this state compares it with the
        ''' number 3, which is the only status value named here.
        ''' </summary>
        LoadAfter = 3
    End Enum

#Region "ImageList"
    Private _fixedVRF As Boolean
    ''' <summary>
    ''' Pipeの描画の為の画像２種類。
    ''' </summary>
    ''' <remarks></remarks>
    Private _pipeNImg, _pipeSImg As Bitmap
    ''' <summary>
    ''' Wireの描画の為の画像３種類。
    ''' </summary>
    ''' <remarks></remarks>
    Private _wireNImg, _wireSImg, _wireSImgDisable As Bitmap
#End Region

    ''' <summary>
    ''' Va-TbをModel、Unit_IUをMoedelNamesとして持つアクセサリのDictionary
    ''' </summary>
    ''' <remarks></remarks>
    Private _contextModelDict As Dictionary(Of String, Integer)

    ''' <summary>
    ''' Flag whether load(startPanel, CH60GasDevType) is complete.
    ''' </summary>
    ''' <remarks></remarks>
    Private _loadDispOpt As Boolean

#Region "NumericUpDown"
    ''' <summary>
    ''' 安全率
    ''' </summary>
    ''' <remarks></remarks>
    Const _safetyRate As Double = 0.24
    ''' <summary>
    ''' グローバルのタブインデント。
    ''' </summary>
    ''' <remarks></remarks>
    Const _tabIndentGlobal As Integer = 195
    ''' <summary>
    ''' 日本語のタブインデント。
    ''' </summary>
    ''' <remarks></remarks>
    Const _tabIndentJapanese As Integer = 200
#End Region


#Region " REGION : update info panel "

    ''' <summary>
    ''' Both references start as Nothing, so comparing them is meaningful only after at least one
    ''' control has been stored.
    ''' </summary>
    Private updateInfoPanelControl As Control
    Private prevControl As Control

    ''' <summary>
    ''' オブジェクトの属性を設定と表示
    ''' </summary>
    ''' <remarks></remarks>
    Private _noChange As Boolean
    Private _noChangeSlider As Boolean

#End Region


#Region " REGION : others "

#Region "REGION : VARIABLES "

    ''' <summary>
    ''' These are four separate Integer fields rather than an array, each 0 until set, so code that
    ''' saves or restores them handles each one by name.
    ''' </summary>
    Private _beforeColSize0 As Integer
    Private _beforeColSize1 As Integer
    Private _beforeColSize2 As Integer
    Private _beforeColSize3 As Integer
    Private _listViewMaxScroll As Integer

#End Region

#End Region

#Region "Access History "
#Region "Variables"
    ''' <summary>
    ''' Gets Max count of the file access history.
    ''' </summary>
    ''' <remarks></remarks>
    Protected ReadOnly _fileAccessHistryMaxCount As Integer = _histryFileShowCount

    ''' <summary>
    ''' Gets the file access history.
    ''' </summary>
    ''' <remarks></remarks>
    Protected _fileAccessHistries As New List(Of String)

    ''' <summary>
    ''' Gets History's LinkLabel
    ''' </summary>
    ''' <remarks></remarks>
    Private _histryFileNameLinkLabels As New List(Of Label)


    ''' <summary>
    ''' Gets History's remove LinkLabel
    ''' </summary>
    ''' <remarks></remarks>
    Private _histryFileNameLinkRemoveLabels As New List(Of Label)

    ''' <summary>
    ''' Gets History's Panel
    ''' </summary>
    ''' <remarks></remarks>
    Private _histryFileNamePanels As New List(Of Panel)

    ''' <summary>
    ''' Gets History's show Count
    ''' </summary>
    ''' <remarks></remarks>
    Private Const _histryFileShowCount As Integer = 20
#End Region
#End Region

#Region "Room"

    'Room情報取得用ファイル名のList
    Private _roomList As List(Of Room)

    'Room情報取得用のRoomSystemName
    Private _roomSystemName As String

    'フロアのシステム名。削除チェック時にのみ使用する。
    Private _checkFloorList As List(Of Floor)

    ''' <summary>
    ''' Like the room system name, this String is Nothing until assigned, not an empty string.
    ''' </summary>
    Private _activeFloorSystemName As String

    ''' <summary>
    ''' Each reserved layer key maps to at most one String. The field is Nothing until a Dictionary
    ''' is assigned, and after that Add throws ArgumentException on a duplicate key while the
    ''' indexer throws KeyNotFoundException for an absent one.
    ''' </summary>
    Private _floorLayerCollection As Dictionary(Of GlobalModule.ReservedLayerKeys, String)

    ''' <summary>
    ''' A Const is implicitly Shared and fixed at compile time, so every window uses the same value
    ''' of 64.
    ''' </summary>
    Private Const FLOOR_GRID_0M_HEIGHT As Integer = 64

    ''' <summary>
    ''' Imports the Win32 ShowScrollBar function, which shows or hides a window's horizontal bar
    ''' (wBar 0), vertical bar (1) or both (3) and returns False on failure. Passing the handle as
    ''' IntPtr keeps its width correct in both 32-bit and 64-bit processes.
    ''' </summary>
    Private Declare Function ShowScrollBar Lib "user32" (ByVal hwnd As IntPtr,
                                                    ByVal wBar As Integer, ByVal show As Boolean) As Boolean

#End Region

End Class
