' Holds the per-instance state of a dialog built on DialogBaseBase for one indoor unit. This state
' covers the unit and its tubing system with their integer keys, a second tubing system reference,
' calculation objects, and string-keyed lookup tables of catalog entries. It also keeps the
' current and initial remote controllers, central controller and panel, plus many Boolean flags
' for loading, changing and error states. Every member is private, so only this class reads or
' writes it. Until assigned, flags are False, integers are zero and object references are Nothing.
Imports System.Collections.Generic
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class IndoorUnitProperty
    Inherits DialogBaseBase
    ''' <summary>
    ''' JPカスタムロード中
    ''' </summary>
    Private _jpCustomLoading As Boolean
    ''' <summary>
    ''' wired remote controller for setting
    ''' </summary>
    ''' <remarks></remarks>
    Private _setWiredRmc As FixedRemoteController
    ''' <summary>
    ''' wireless receiver for setting
    ''' </summary>
    ''' <remarks></remarks>
    Private _setWirelessReciver As FixedRemoteController

    ''' <summary>
    ''' wireless Sender for setting
    ''' </summary>
    ''' <remarks></remarks>
    Private _setWirelessSender As FixedRemoteController

    ''' <summary>
    ''' CeilingPanel for setting
    ''' </summary>
    ''' <remarks></remarks>
    Private _setCeilingPanel As FixedIndoorUnit_Option

    ''' <summary>
    ''' use Wireless feature for this indoor unit
    ''' </summary>
    ''' <remarks></remarks>
    Private _useWireless As Boolean

    ''' <summary>
    ''' state of this IU
    ''' </summary>
    ''' <remarks></remarks>
    Private _loadingState As unitStates
    ''' <summary>
    ''' state for changing
    ''' </summary>
    ''' <remarks></remarks>
    Private _changingState As unitStates

    ''' <summary>
    ''' shows an Indoor unit for warranties
    ''' </summary>
    ''' <remarks></remarks>
    Private _isWirelessWall As Boolean

    Private components As System.ComponentModel.IContainer

#Region " Windows フォーム デザイナで生成されたコード "

#End Region

    ''' <summary>
    ''' Each object reference and its Integer key are separate fields, so replacing one does not
    ''' update the other.
    ''' </summary>
    Private _activeSystem As TubingSystem
    Private _indoorUnit As IndoorUnit
    Private _indoorUnitKey As Integer
    Private _thisUnitKey As Integer
    Private _fanSpeed As FanSpeedcoefficient

    ''' <summary>
    ''' A second TubingSystem reference with its own key, separate from _activeSystem and
    ''' _calcTubingSystem.
    ''' </summary>
    Private _tubingSystemCopy As TubingSystem
    Private _tubingSystemCopyKey As Integer

    Private _calcTubingSystem As TubingSystem
    Private _calcActual As CalculationActualCapacity

    Private _isEnabled As Boolean
    Private Item_None As String
    Private _isDesign As Boolean ' For Design Tool or Service Tool 

    Private _root As IDialogArgs

    ''' <summary>
    ''' Constants are fixed at compile time, so every use of these label texts yields the same
    ''' string.
    ''' </summary>
    Private Const _lengthLabelText As String = "_lengthLabel"
    Private Const _capaLabelText As String = "_capacityLabel"
    Private Const _tempLabelText As String = "_tempLabel"

    ''' <summary>
    ''' Single shared text for values that cannot be shown.
    ''' </summary>
    Private Const _notAvailableStr As String = "n/a"

    Private _notFreshAirControls As List(Of Control)

    '#Region "comboBoxItemList"
    Private _typeList As Dictionary(Of String, FixedIndoorUnitDivision)
    ''' <summary>
    ''' Each table maps a String to one catalog entry. A Dictionary throws on Add of a duplicate key
    ''' and throws KeyNotFoundException when an absent key is indexed.
    ''' </summary>
    Private _modelList As Dictionary(Of String, FixedIndoorUnit)
    Private _1stRmList As Dictionary(Of String, FixedRemoteController)
    Private _2ndRmList As Dictionary(Of String, FixedRemoteController)
    Private _timerList As Dictionary(Of String, FixedCentralController)
    Private _panelList As Dictionary(Of String, FixedIndoorUnit_Option)
    '#End Region 'comboBoxItemList

    Private _tempTube As Tube
    Private _dataLoading As Boolean

    Private _unitSet As UnitSetting
    Private _strFormat As String
    Private _debugFormat As String
    Private _tempFormat As String
    ''' <summary>
    ''' Three independent error flags for cooling, sensible and heating values, each starting False.
    ''' </summary>
    Private _coolErr As Boolean
    Private _sensErr As Boolean
    Private _heatErr As Boolean

    ''' <summary>
    ''' A C1FlexGrid cell style, Nothing until assigned.
    ''' </summary>
    Private _nodeStyle As C1.Win.C1FlexGrid.CellStyle
    Private _isAutoSizing As Boolean
    Private _groupNameBack As String
    Private _followerNameBack As String
    Private _groupControlBack As GroupControlStats
    Private _isCoolingOnly As Boolean
    Private _noCheckSens As Boolean
    Private _isHeatOnly As Boolean
    Private _isfreshAir As Boolean
    Private _noRoom As Boolean

    Private _fnt As System.Drawing.Font
    Private _txtChangeCancel As Boolean

    Private _autoChk As Decimal
    ''' <summary>
    ''' Integer constant 260, shared by every use of the remote combo width.
    ''' </summary>
    Private Const _remoteComboWidth As Integer = 260

    Private _mandatoryPMVBack As Boolean
    Private isDefaultRemoteFirst As Boolean
    ''' <summary>
    ''' Keyed by DxInnerMark, so each mark holds at most one Decimal length.
    ''' </summary>
    Private _dxDetailTubeLength As Dictionary(Of DxInnerMark, Decimal)
    Private _dxDetailKitNames As List(Of String)
    Private _dxDetailGetModelKey As Integer
    ''' <summary>
    ''' SortedList keeps its Integer keys in ascending order, so units within each division come out
    ''' by key. For example, keys 30, 10 and 20 enumerate as 10, 20, 30.
    ''' </summary>
    Private _imsIuList As IOrderedEnumerable(Of KeyValuePair(Of FixedIndoorUnitDivision, SortedList(Of Integer, FixedIndoorUnit)))

    ''' <summary>
    ''' header unit 2 for wr2.
    ''' </summary>
    ''' <remarks></remarks>
    Private _useHeaderRm2nd As Boolean

    ''' <summary>
    ''' group has at least one unit is wireless 2.
    ''' </summary>
    ''' <remarks></remarks>
    Private _useGroupRm2nd As Boolean

    Private _disableEventGroupChangeControl As Boolean

    Private _changeHeadRm2nd As Boolean
    Private _changeHeadRm2ndGroupName As String

    Private _initialized As Boolean
    Private _changeFirstGroup As Boolean

    Private _changeGroupUseRm2nd As Boolean
    Private _changeGroupRm2ndHeader As Boolean
    ''' <summary>
    ''' Typed As Object, unlike the Boolean flags beside it, so it can hold any value and needs a
    ''' conversion before use as a specific type.
    ''' </summary>
    Private _changeGroupRm2ndFollowrer As Object

    Private _utype As uType

    Private _jpCustom As Boolean

    Private _templessDDC As Boolean

    Private _capabilityLabels As List(Of Label)
    Private _activeSysDiv As FixedSystemDivision
    Private _isDuctCalc As Boolean

    ''' <summary>
    ''' Integer positions and heights, all zero until assigned.
    ''' </summary>
    Private _accGroupTOP As Integer
    Private _accGroupHeight As Integer
    Private _accGridheight As Integer

    ''' <summary>
    ''' Same types as the _set fields and the selection dictionary values, so the starting choices
    ''' are kept apart from the current ones.
    ''' </summary>
    Private _initialRMCHdr As FixedRemoteController
    Private _initialRMCFlr As FixedRemoteController
    Private _initialScTmr As FixedCentralController
    Private _initialPnl As FixedIndoorUnit_Option
    Private _initialWSndr As FixedRemoteController


    ''' <summary>
    ''' Boolean flag, False until assigned.
    ''' </summary>
    Private _followerUnchek As Boolean

End Class
