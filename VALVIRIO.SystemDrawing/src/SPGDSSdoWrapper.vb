' Wraps the drawing-object host for the SP piping design drawing, and relays its action-mode,
' context-menu, zoom, selection, result, toolbox and status changes to listeners through its own
' events. It keeps the editing state in fields: the action mode, the input sub-mode, the pending
' refresh flags, the tooltip, the scrollbars, the drag backup and the mouse-move flags. The
' constructor sets colors, font height and the connect-point drawing callback before any page
' exists. AddSdoPage then creates pages bound to tubing systems. The SetRefreshFlg_* methods only
' record which kinds of data need refreshing and do no work themselves.
Option Explicit On
Option Strict On

Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.DrawingObjects

Partial Public Class SPGDSSdoWrapper
	Inherits SdoWrapperBase
    '==============================================================
    '           Class SPGDSSdoWrapper SP管ＤＳ用ラッパー
    '--------------------------------------------------------------
    ' name          : SPGDSSdoWrapper
    ' briefDesc     : SPG Design System Sdo Wrapper
    '==============================================================

    '<summary>Sdoウィンドウを通常モードに戻す</summary>
    Public Event ActionModeChanged As SdoPage.ActionModeChangedEventHandler

    '<summary>コンテキストメニューの表示要求</summary>
    Public Event ShowContextMenu As ShowContextMenuEventHandler


    '<summary>Ｚoom 率が変わったときに発生するイベント</summary>
    Public Event ZoomChanged As SdoPage.ZoomChangedEventHandler

    '<summary>選択変更　（マルチセレクト用処理）</summary>
    Public Event ShapeSelected As SdoPage.ShapeSelectedEventHandler

    '<summary>結果を更新し、ProperySheetを対応して表示する</summary>
    Public Event RefreshResult As RefreshResultEventHandler
    ''' <summary>
    ''' Raised by the SdoWrapperActionMode setter to show a localized hint for the 配管径入力 mode.
    ''' </summary>
    Public Event RefreshToolBox As RefreshToolBoxEventHandler
    ''' <summary>
    ''' Receives an empty string when the mode returns to Normal, which clears any earlier hint.
    ''' </summary>
    Public Event RefreshStatusMessage As RefreshStatusMessageEventHandler

#Region "internal variable"


    '<summary>
    ' Sdoウィンドウのアクションモード
    '</summary> 
    Private _sdoWrapperActionMode As SdoWrapperActionModeKeys = SdoWrapperActionModeKeys.Normal

    ''' <summary>マウスの動き</summary>
    Private _inputSubMode As GlobalModule.InputSubModeTypes = GlobalModule.InputSubModeTypes.None
    ''' <summary>
    ''' The sub-mode is held here and also pushed to the tubing systems, so they work from the same
    ''' value as the wrapper.
    ''' </summary>
    Public Property InputSubMode() As GlobalModule.InputSubModeTypes
        Get
            Return _inputSubMode
        End Get
        Set(ByVal value As GlobalModule.InputSubModeTypes)
#If DEBUG Then
            ' This text is only for the debug trace below, and any sub-mode other than the five
            ' listed prints as "モードなし".
            Dim sm As String = "モードなし"

            If value = GlobalModule.InputSubModeTypes.RiserAddStart Then
                sm = "RiserAddStart"
            End If
            If value = GlobalModule.InputSubModeTypes.RiserAddChain Then
                sm = "RiserAddChain"
            End If
            If value = GlobalModule.InputSubModeTypes.RiserAddMoving Then
                sm = "RiserAddMoving"
            End If
            If value = GlobalModule.InputSubModeTypes.RiserDragMode Then
                sm = "RiserDragMode"
            End If
            If value = GlobalModule.InputSubModeTypes.RoomDirectAdd Then
                sm = "RoomDirectAdd"
            End If

            System.Diagnostics.Debug.Print("=SdoWrapper ChangeInputSubMode to " + sm)
#End If
            Dim oldSubMode As GlobalModule.InputSubModeTypes = _inputSubMode

            _inputSubMode = value

            ' The value is always stored, but it is copied to the tubing systems only when an
            ' active system with a page exists. In that case every tubing system of the active
            ' document gets it, not just the active one.
            If _activeSystem IsNot Nothing AndAlso _activeSystem.SdoPage IsNot Nothing Then
                For Each ts As TubingSystem In _root.ActiveDocument.TubingSystems
                    ts.InputSubMode = _inputSubMode
                Next
            End If

        End Set
    End Property


    '<summary>配管追加後のシフトキー離し後の処理</summary>
    Private _shapeAddChainStopFlg As Boolean = False

#End Region

    Private WithEvents _textBox As NumericUpDown = Nothing
    Private WithEvents _toolTip As System.Windows.Forms.ToolTip = Nothing
    Private _toolTipText As String = ""
    ''' <summary>
    ''' These are single-precision offsets used for tooltip placement, vertical and horizontal.
    ''' </summary>
    Private Const _tooltipMarginV As Single = 7
    Private Const _tooltipMarginH As Single = 25
    Public Const ToolBoxDropMode As String = "ToolBoxInput"

    ''' <summary>
    ''' Assigning to a WithEvents field in VB detaches the Handles-bound handlers from the old
    ''' object and attaches them to the new one.
    ''' </summary>
    Private _directShapeMoved As Boolean = False

    ''' <summary>ブランチ情報更新の有無</summary>
    Private _refreshBranch As Boolean = False
    ''' <summary>接続関連情報更新の有無</summary>
    Private _refreshConnection As Boolean = False
    ''' <summary>型番名情報更新の有無</summary>
    Private _refreshModelName As Boolean = False
    ''' <summary>付属品自動生成更新の有無</summary>
    Private _refreshGenerateAccessories As Boolean = False
    ''' <summary>計算結果情報更新の有無</summary>
    Private _refreshResult As Boolean = False
    ''' <summary>エラーリスト表更新の有無</summary>
    Private _refreshErrorList As Boolean = False
    ''' <summary>配管付属品情報更新の有無</summary>
    Private _refreshPipingAccessories As Boolean = False

    ''' <summary>未配管状態（配管Cnt0）確認用</summary>
    Private _restTubeFlag As Boolean = False

    ''' <summary>LC接続用一回Bufferクリア</summary>
    Private _bufferClearForLC As Boolean = False

    ''' <summary>
    ''' This is the default line color, and _selectLineColor is the one used for a selected line.
    ''' </summary>
    Private _normalLineColor As Color = Color.FromArgb(255, 0, 0, 139)
    Private _selectLineColor As Color = Color.Red
    Private _selectBranchBox As PictureBox = Nothing

    Private WithEvents _selectBranch As Button = Nothing
    Private WithEvents _selectTees As Button = Nothing

    Private _afterScroll As Boolean = False
    Private _guideShape As SdoShape = Nothing


#Region "単位変換用フラグ"
    Private _unitDraging As Boolean = False
#End Region

#Region "IndoorUnit,OutdoorUnit機種コード取得用フラグ"
    ''' <summary>
    ''' OutdoorUnit機種コード取得用フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents _aOutdoorUnitDialog As OutdoorUnitProperty = Nothing


    ''' <summary>
    ''' IndoorUnit機種コード取得用フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents _aIndoorUnitDialog As IndoorUnitProperty = Nothing
#End Region




    Private _mouseMoveStartFlag As Boolean = False
    Private _mouseMoveMovingFlag As Boolean = False
    Private _mouseMovePin As SdoPoint
    Private _mouseMoveGrubStartFlag As Boolean = False

    Private WithEvents _picGuide As New PictureBox

    Protected WithEvents _windowHScrollbar As HScrollBar = Nothing
    Protected WithEvents _windowVScrollbar As VScrollBar = Nothing
    Private _activeDragShapes As Belnedex.DrawingObjects.SdoShapeCollection = Nothing
    Protected WithEvents _windowClientForDrop As PictureBox = Nothing

#Region "リーク計算メニュー変数"
    Private Const CC_MOVEIMAGE_KEY As String = "MOVEIMAGE"
    Private Const CC_Link As String = "cc_link"
    Private Const CC_Move As String = "cc_move"
    Private Const CC_Cancel As String = "cc_cancel"
    Private _ccMoveCancel As Boolean = False
#End Region

    Private Const CONTROLLERLINE_ANGLE As Integer = 50
    Private strechAddYBlock As Integer = 0
    Private _clickShapePin As New Belnedex.DrawingObjects.SdoPoint

    Private _clickPosition As RISER_CLICK_POSITION
    Private _comboChg As Boolean = False
    Private _updateContextMenu As Boolean = False
    Private Const BLOCKMARGIN_DRAWCONTROLLER As Integer = 1
    Private Const ANGLE_LENGTH As Integer = 20


#Region "Drag State"
    ''' <summary>
    ''' Holds a saved drag state so that it can be restored later. It starts as Nothing.
    ''' </summary>
    Protected _dragStateBak As ThumbnailImageGroups.DragState = Nothing
#End Region

    ''' <summary>
    ''' The base constructor runs first and creates _sdo, which the settings below rely on.
    ''' </summary>
    Public Sub New(ByVal root As Root)

        MyBase.New(root)

        ' The color set is read, changed and then assigned back in full, so the new background and
        ' paper colors reach the host. An empty paper border color is set explicitly.
        Dim colors As SdoEnvironmentColors = Me._sdo.EnvironmentColors
        colors.Background = GlobalModule.SpgDrawingConfig.MarginColor
        colors.PaperBorder = Color.Empty
        colors.Paper = GlobalModule.SpgDrawingConfig.PaperColor
        Me._sdo.EnvironmentColors = colors

        Me._sdo.DefaultTextFontHeight = 18

        ' Connect points are drawn by the tubing-system drawing routine rather than by default
        ' drawing. This is set once here, before pages are added.
        SdoFunctionPoint.DrawConnectPoint = AddressOf TubingSystemDrawing.DrawConnectPoint

    End Sub

    '<summary>Sdoウィンドウのアクションモード</summary>
    Public Property SdoWrapperActionMode() As SdoWrapperActionModeKeys
        Get
            Return _sdoWrapperActionMode
        End Get
        Set(ByVal value As SdoWrapperActionModeKeys)
            _sdoWrapperActionMode = value

            ' Only Normal and 配管径入力 have side effects. Any other value is just stored, and the
            ' cursor, layers and status text stay as they were.
            Select Case _sdoWrapperActionMode
                Case SdoWrapperActionModeKeys.Normal
                    ' Normal mode needs _sdoActivePage to be set. It hides layer 103, restores
                    ' focus entry, resets the default cursor and clears the status message.
                    _sdoActivePage.ActionMode = SdoActionModes.選択
                    _sdoActivePage.Layers(103).Visible = False
                    _sdoActivePage.WindowEnterFocus = True
                    SdoConstants.DefaultCursor = Cursors.Default
                    RaiseEvent RefreshStatusMessage("")

                Case SdoWrapperActionModeKeys.配管径入力
                    ' Entering pipe-diameter input first resets InputMode to Normal. It then sets
                    ' the ball-valve cursor and posts resource message D0063M0303.
                    InputMode = GlobalModule.InputModeTypes.Normal
                    SdoConstants.DefaultCursor = GlobalModule.SpgCursors.ModeBallvalveCursor
                    RaiseEvent RefreshStatusMessage(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0063M0303"))
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Each SetRefreshFlg_* method defaults to True, so calling it with no argument marks that kind
    ''' of data as needing a refresh, and passing False clears the mark.
    ''' </summary>
    Public Sub SetRefreshFlg_Branch(Optional ByVal value As Boolean = True)
        _refreshBranch = value
    End Sub

    Public Sub SetRefreshFlg_Connection(Optional ByVal value As Boolean = True)
        _refreshConnection = value
    End Sub

    Public Sub SetRefreshFlg_ModelNumber(Optional ByVal value As Boolean = True)
        _refreshModelName = value
    End Sub

    Public Sub SetRefreshFlg_Accessories(Optional ByVal value As Boolean = True)
        _refreshGenerateAccessories = value
    End Sub

    Public Sub SetRefreshFlg_Result(Optional ByVal value As Boolean = True)
        _refreshResult = value
    End Sub

    Public Sub SetRefreshFlg_ErrorList(Optional ByVal value As Boolean = True)
        _refreshErrorList = value
    End Sub

    ''' <summary>
    ''' Sets every flag to the same value with one exception: accessory generation is always
    ''' cleared, even when value is True. It also sets _refreshPipingAccessories, which has no
    ''' single setter of its own.
    ''' </summary>
    Public Sub SetRefreshFlg_All(Optional ByVal value As Boolean = True)
        _refreshBranch = value
        _refreshConnection = value
        _refreshModelName = value
        _refreshGenerateAccessories = False
        _refreshPipingAccessories = value
        _refreshErrorList = value
        _refreshResult = value
    End Sub

    ''' <summary>
    ''' This is plain storage, but because the backing field is WithEvents, assigning a new
    ''' scrollbar rewires its event handlers onto it.
    ''' </summary>
    Public Property WindowHScroll() As HScrollBar
        Get
            Return _windowHScrollbar
        End Get
        Set(ByVal value As HScrollBar)
            _windowHScrollbar = value
        End Set
    End Property

    Public Property WindowVScroll() As VScrollBar
        Get
            Return _windowVScrollbar
        End Get
        Set(ByVal value As VScrollBar)
            _windowVScrollbar = value
        End Set
    End Property

    ''' <summary>
    ''' Creates a page on the shared _sdo host and tags it with its tubing system, so that page
    ''' handlers can get the system back from Tag. The page is only returned and is not added to any
    ''' collection here.
    ''' </summary>
    Public Overrides Function AddSdoPage(ByVal ts As TubingSystem, ByVal container As Control, Optional ByVal initializeCancel As Boolean = False) As SdoPage
        Dim page As New SdoPage(_sdo)
        page.Tag = ts
        page.OwnerContainer = container

        ' When initializeCancel is True, the page is returned without
        ' TubingSystem.InitializeSdoPage. The caller must then do that setup itself.
        If Not initializeCancel Then
            TubingSystem.InitializeSdoPage(page, True)
        End If

        Return page
    End Function

End Class
