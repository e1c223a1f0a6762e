' Holds the state of one drawing page: its layer and shape collections, which are the only
' collections kept when the page is serialized, plus a large body of run-time state marked
' NonSerialized. The run-time state covers the hosting Windows Forms controls and scroll bars,
' back and front drawing devices, paper and grid settings, zoom, operation and action modes,
' mouse-down and mouse-move tracking, and multi-copy paste settings. The page raises events for
' status, zoom, layer, mode, focus and shape-adding changes.
Imports Belnedex.DrawingObjects.SdoEnumerations
Imports Belnedex.DrawingObjects.DrawingObjectsUtils

<Serializable()>
Partial Public NotInheritable Class SdoPage
    Implements IDisposable

#Region "定数、フィールド、プロパティ"

    ''' <summary>
    ''' Sentinel key meaning no layer; _activeLayerKey starts at the same value -1.
    ''' </summary>
    Public Const NoneKey As Integer = -1

    ''' <summary>
    ''' Every field marked NonSerialized is left out of a serialized page, so only the unmarked
    ''' instance fields travel with it.
    ''' </summary>
    <NonSerialized()>
    Private _root As SdoRoot
    <NonSerialized()>
    Private WithEvents _ownerContainer As System.Windows.Forms.Control
    <NonSerialized()>
    Private _windowPanel As WindowPanel
    <NonSerialized()>
    Private WithEvents _windowPictureBox As WindowPictureBox
    ''' <summary>
    ''' Public and mutable, so callers outside the class can read and set this focus flag directly.
    ''' </summary>
    <NonSerialized()>
    Public WindowPictureBoxFocus As Boolean = False
    <NonSerialized()>
    Private WithEvents _windowVScrollBar As System.Windows.Forms.VScrollBar
    <NonSerialized()>
    Private WithEvents _windowHScrollBar As System.Windows.Forms.HScrollBar
    <NonSerialized()>
    Private _windowCornerPanel As WindowCornerPanel
    <NonSerialized()>
    Private WithEvents _autoScrollTimer As System.Windows.Forms.Timer
    <NonSerialized()>
    Private _windowScrollbarVisible As Boolean = True
    ''' <summary>
    ''' Two drawing devices are kept side by side, and _isFrontDeviceActive, which starts False,
    ''' records which of them is current.
    ''' </summary>
    <NonSerialized()>
    Private _backDevice As SdoDevice
    <NonSerialized()>
    Private _frontDevice As SdoDevice
    <NonSerialized()>
    Private _isFrontDeviceActive As Boolean = False

    <NonSerialized()>
    Private _screenDrawArgs As SdoShapeDrawArgs
    <NonSerialized()>
    Private _shapeSelectionDrawArgs As SdoShapeSelectionDrawArgs
    <NonSerialized()>
    Private _mouseActionDrawArgs As SdoMouseActionDrawArgs

    <NonSerialized()>
    Private _lineWidthDraw As Boolean = True
    <NonSerialized()>
    Private _lineWidthEdgeDraw As Boolean = False

    ''' <summary>
    ''' New pages start on A4 in landscape orientation, using the shared margin from SdoConstants.
    ''' </summary>
    <NonSerialized()>
    Private _paper As SdoPaper = SdoConstants.Papers(SdoPaperKeys.A4)
    <NonSerialized()>
    Private _paperOrientation As SdoPaperOrientations = SdoPaperOrientations.Landscape
    <NonSerialized()>
    Private _paperMarginPixel As Point = SdoConstants.PaperMarginPixel
    ''' <summary>
    ''' Computed once per instance from the Original paper entry, always in landscape, whatever
    ''' _paperOrientation later becomes.
    ''' </summary>
    <NonSerialized()>
    Private _paperOriginalSize As Size = SdoConstants.Papers(SdoPaperKeys.Original).GetSize(SdoPaperOrientations.Landscape)
    <NonSerialized()>
    Private _paperVisible As Boolean = True
    <NonSerialized()>
    Private _paperHeaderText As String = ""
    ''' <summary>
    ''' AnchorStyles.None is the starting value, so the paper is tied to no edge until this is set.
    ''' </summary>
    <NonSerialized()>
    Private _paperAnchor As System.Windows.Forms.AnchorStyles = AnchorStyles.None

    ''' <summary>
    ''' The grid starts hidden, with equal horizontal and vertical intervals of 1000, light grey
    ''' dotted lines, a line width of 0 and the Zero starting-point type.
    ''' </summary>
    <NonSerialized()>
    Private _gridVisible As Boolean = False
    <NonSerialized()>
    Private _gridHorizonInterval As Double = 1000
    <NonSerialized()>
    Private _gridVerticalInterval As Double = 1000
    <NonSerialized()>
    Private _gridLineColor As Color = Color.FromArgb(204, 204, 204)
    <NonSerialized()>
    Private _gridLineStyle As System.Drawing.Drawing2D.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
    <NonSerialized()>
    Private _gridLineWidth As Double = 0
    <NonSerialized()>
    Private _gridStartingPointType As GridStartingPointTypes = GridStartingPointTypes.Zero

    ''' <summary>
    ''' The drawing magnification starts at 100.0.
    ''' </summary>
    <NonSerialized()>
    Private _zoom As Double = 100.0 ' 描画倍率
    <NonSerialized()>
    Private _operationMode As SdoOperationModes = SdoOperationModes.Shape
    ''' <summary>
    ''' Spelled as it stands; it starts in Shape mode like _operationMode, so the previous and
    ''' current modes agree before any change.
    ''' </summary>
    <NonSerialized()>
    Private _prePperationMode As SdoOperationModes = SdoOperationModes.Shape
    ''' <summary>
    ''' Kept apart from _operationMode so the mode in force when the button went down is preserved
    ''' while the current mode may change.
    ''' </summary>
    <NonSerialized()>
    Private _operationModeOfMouseDownTime As SdoOperationModes = SdoOperationModes.Shape
    <NonSerialized()>
    Private _handScrolling As Boolean = False
    <NonSerialized()>
    Private _areaZooming As Boolean = False
    ''' <summary>
    ''' Paired with _areaZooming to remember the first corner of an area-zoom drag.
    ''' </summary>
    <NonSerialized()>
    Private _areaZoomFirstLocation As SdoPoint

    ''' <summary>
    ''' Targets of the action under way: a collection, a single shape and an untyped argument whose
    ''' meaning depends on the action.
    ''' </summary>
    <NonSerialized()>
    Private _activeActionShapes As SdoShapeCollection
    <NonSerialized()>
    Private _activeActionShape As SdoShape
    <NonSerialized()>
    Private _activeActionArgument As Object

    ''' <summary>
    ''' Mouse-down state: the raw event, the client location, the shape hit, its edit handle, the
    ''' hit-test rectangle, the list of shapes hit and a function-point index.
    ''' </summary>
    <NonSerialized()>
    Private _mouseDownEventArgs As System.Windows.Forms.MouseEventArgs
    ''' <summary>マウスダウン時のクライアント座標</summary>
    <NonSerialized()>
    Private _mouseDownLocation As SdoPoint = New SdoPoint(0, 0)
    <NonSerialized()>
    Private _mouseDownShape As SdoShape
    <NonSerialized()>
    Private _mouseDownShapeReleaseSelection As Boolean = False
    <NonSerialized()>
    Private _mouseDownShapeEditHandle As SdoShapeEditHandle
    <NonSerialized()>
    Private _mouseDownHitTestRect As SdoRectRegion
    <NonSerialized()>
    Private _mouseDownHitShapeList As SdoShapeList
    <NonSerialized()>
    Private _mouseDownShapeFunctionPointIndex As Integer

    <NonSerialized()>
    Private _mouseMoveEventArgs As System.Windows.Forms.MouseEventArgs
    <NonSerialized()>
    Private _mouseMoveLocation As SdoPoint = New SdoPoint(0, 0)
    <NonSerialized()>
    Private _mouseDoubleClicked As Boolean = False

    ''' <summary>制御操作の操作種別</summary>
    <NonSerialized()>
    Private _actionMode As SdoActionModes = SdoActionModes.選択
    ''' <summary>
    ''' Action mode state starts as 選択, with the mode at mouse-down stored separately, the same way
    ''' as the operation mode.
    ''' </summary>
    <NonSerialized()>
    Private _actionModeEnabled As Boolean = True
    <NonSerialized()>
    Private _actionModeOfMouseDownTime As SdoActionModes = SdoActionModes.選択
    ''' <summary>
    ''' Two distinct continuation flags with different starting values (True here, False for
    ''' _actionModeContinue); they are not interchangeable.
    ''' </summary>
    <NonSerialized()>
    Private _isActionModeContinue As Boolean = True
    ''' <summary>制御操作を継続するかのフラグ</summary>
    <NonSerialized()>
    Private _actionModeContinue As Boolean = False
    ''' <summary>
    ''' MouseButtons.None means no action button has been recorded yet.
    ''' </summary>
    <NonSerialized()>
    Private _actionMouseDownButton As System.Windows.Forms.MouseButtons = MouseButtons.None
    ''' <summary>マウスダウン時の座標。</summary>
    <NonSerialized()>
    Private _actionMouseDownLocation As SdoPoint = New SdoPoint(0, 0)
    ''' <summary>
    ''' [Transient]アクション中の現在の基準座標を設定します。
    ''' </summary>
    <NonSerialized()>
    Private _actionMouseMoveLocation As SdoPoint = New SdoPoint(0, 0)
    ''' <summary>
    ''' [Transient]線分類先端点の接続状態記録情報を設定します。
    ''' </summary>
    <NonSerialized()>
    Private _actionMouseMoveLineTipConnectionInfoDic As New Dictionary(Of SdoShape, SdoLineTipConnectionInfo())
    ''' <summary>
    ''' The function point found during the last move, together with the per-shape tip connection
    ''' dictionary above, which is created with the page and so starts empty rather than Nothing.
    ''' </summary>
    <NonSerialized()>
    Private _actionMouseMovedFunctionPointFoundInfo As SdoLineTipConnectionInfo
    <NonSerialized()>
    Private _actionMouseSaveCursor As Cursor
    <NonSerialized()>
    Private _actionSearchPointEnabled As Boolean = True

    ''' <summary>
    ''' Selection-drag tracking: separate flags for button down, moving and moved, and the cursor
    ''' shown on mouse-down, which defaults to SizeAll.
    ''' </summary>
    <NonSerialized()>
    Private _actionSelectionMouseDownd As Boolean = False
    <NonSerialized()>
    Private _actionSelectionMouseDowndCursor As System.Windows.Forms.Cursor = Cursors.SizeAll
    <NonSerialized()>
    Private _actionSelectionMouseMoving As Boolean = False
    <NonSerialized()>
    Private _actionSelectionMouseMoved As Boolean = False

    ''' <summary>
    ''' [Transient]貼り付け開始時の基準座標を設定します。
    ''' </summary>
    <NonSerialized()>
    Private _pasteShapesPin As SdoPoint = New SdoPoint(0, 0)
    ''' <summary>貼り付け時のX軸上の複数コピー配置アクティブフラグ。</summary>
    <NonSerialized()>
    Private _pasteShapesExtensionOperationX As Boolean = False
    ''' <summary>貼り付け時のY軸上の複数コピー配置アクティブフラグ。</summary>
    <NonSerialized()>
    Private _pasteShapesExtensionOperationY As Boolean = False
    ''' <summary>貼り付け時のX方向複数コピー配置間隔。</summary>
    <NonSerialized()>
    Private _pasteShapesIntervalX As Double = 0
    ''' <summary>貼り付け時のY方向複数コピー配置間隔。</summary>
    <NonSerialized()>
    Private _pasteShapesIntervalY As Double = 0
    ''' <summary>貼り付け操作における軸線に沿った貼り付け数</summary>
    <NonSerialized()>
    Private _pasteShapesCountX As Integer = 0
    ''' <summary>貼り付け操作における座軸線に沿った貼り付け数</summary>
    <NonSerialized()>
    Private _pasteShapesCountY As Integer = 0
    ''' <summary>貼り付け時のx軸上の１ステップあたりの移動距離。</summary>
    <NonSerialized()>
    Private _pasteShapesStepX As Double = 0
    ''' <summary>貼り付け時のy軸上の1ステップあたりの移動距離。</summary>
    <NonSerialized()>
    Private _pasteShapesStepY As Double = 0

    ''' <summary>
    ''' Layers and shapes are the only unmarked collections, so they are the page content that
    ''' survives serialization; both are WithEvents so their events can be handled here.
    ''' </summary>
    Private WithEvents _layers As SdoLayerCollection
    Private WithEvents _shapes As SdoShapeCollection

    ''' <summary>
    ''' Created elsewhere; it starts as Nothing and is not serialized.
    ''' </summary>
    <NonSerialized()>
    Private _undoBuffers As SdoUndoBufferCollection

    <NonSerialized()>
    Private _windowEnterFocus As Boolean = True
    <NonSerialized()>
    Private _tag As Object
    <NonSerialized()>
    Private _backgroundPage As SdoPage

    <NonSerialized()>
    Private _activeLayerKey As Integer = -1
    ''' <summary>
    ''' Starts as an empty list rather than Nothing, so it can be enumerated before any keys are
    ''' added.
    ''' </summary>
    <NonSerialized()>
    Private _activeRegionFindLayerKeys As New List(Of Integer)    ' 範囲指定で図形を選択するときのアクティブレイヤキー一覧

    <NonSerialized()>
    Private _selection As SdoShapeSelection

    ''' <summary>
    ''' Back, middle and front view groups each pair a layer collection with a shape collection,
    ''' matching the separate back and front devices.
    ''' </summary>
    <NonSerialized()>
    Private _viewBackLayers As SdoLayerCollection
    <NonSerialized()>
    Private _viewBackShapes As SdoShapeCollection
    <NonSerialized()>
    Private _viewMidLayers As SdoLayerCollection
    <NonSerialized()>
    Private _viewMidShapes As SdoShapeCollection
    <NonSerialized()>
    Private _viewFrontLayers As SdoLayerCollection
    <NonSerialized()>
    Private _viewFrontShapes As SdoShapeCollection
    ''' <summary>
    ''' Typed as ICollection, so any collection type can be assigned here.
    ''' </summary>
    <NonSerialized()>
    Private _connectPointLinkPages As ICollection(Of SdoPage)

    <NonSerialized()>
    Private _defaultScreenImageZoomQuality As ImageZoomQuality
    <NonSerialized()>
    Private _textFontCacheDic As Dictionary(Of String, Font)
    ''' <summary>
    ''' Mouse down, move and up for selection are routed through delegate fields that start on this
    ''' class's own selection methods; assigning another method with the same signature changes the
    ''' handling without changing the callers.
    ''' </summary>
    <NonSerialized()>
    Private _activeActionMouseDownSelection As ActionMouseSelectionDelegate = AddressOf ActionMouseDownSelection
    <NonSerialized()>
    Private _activeActionMouseMoveSelection As ActionMouseSelectionDelegate = AddressOf ActionMouseMoveSelection
    <NonSerialized()>
    Private _activeActionMouseUpSelection As ActionMouseSelectionDelegate = AddressOf ActionMouseUpSelection

    ''' <summary>
    ''' Shared and read-only, so every page reports the same XML data version, 1.1.0.0.
    ''' </summary>
    <NonSerialized()>
    Private Shared ReadOnly _xmlDataVersion As System.Version = New Version(1, 1, 0, 0)
    ''' <summary>
    ''' Shared and writable, so one assignment changes the right-angle polyline draw mode for all
    ''' pages at once.
    ''' </summary>
    <NonSerialized()>
    Private Shared _rightAnglePolylineDrawModes As SdoRightAnglePolylineShape.DrawModes = SdoRightAnglePolylineShape.DrawModes.None
    ''' <summary>
    ''' The shared reference cannot be replaced, but the collection it points to is the same object
    ''' for every page.
    ''' </summary>
    <NonSerialized()>
    Public Shared ReadOnly ActionModeItems As SdoActionModeItemCollection = New SdoActionModeItemCollection

    ''' <summary>
    ''' Carries no NonSerialized attribute, so unlike the other flags it is stored with the page,
    ''' and hand scrolling is on by default.
    ''' </summary>
    Private _IsHandScrollEnabled As Boolean = True
#End Region

#Region "Event"
    ''' <summary>
    ''' NonSerialized on the events keeps their subscriber lists out of a serialized page.
    ''' </summary>
    <NonSerialized()>
    Public Event ActivePageStatusChanged As ActivePageStatusChangedEventHandler
    <NonSerialized()>
    Public Event ZoomChanged As ZoomChangedEventHandler
    <NonSerialized()>
    Public Event ActiveLayerChanged As ActiveLayerChangedEventHandler
    <NonSerialized()>
    Public Event ActiveRegionFindLayersChanged As ActiveRegionFindLayersChangedEventHandler
    <NonSerialized()>
    Public Event OperationModeChange As OperationModeChangeEventHandler
    <NonSerialized()>
    Public Event ActionModeChanged As ActionModeChangedEventHandler
    <NonSerialized()>
    Public Event WindowClientGotFocus As WindowClientGotFocusEventHandler
    <NonSerialized()>
    Public Event WindowClientLostFocus As WindowClientLostFocusEventHandler
    <NonSerialized()>
    Public Event ShapeAdding As ShapeAddingEventHandler
    <NonSerialized()>
    Public Event ShapeAdded As ShapeAddedEventHandler

#End Region

End Class 'SdoPage
