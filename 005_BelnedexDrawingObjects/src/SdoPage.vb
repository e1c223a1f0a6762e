Imports Belnedex.DrawingObjects.SdoEnumerations
Imports Belnedex.DrawingObjects.DrawingObjectsUtils

<Serializable()>
Partial Public NotInheritable Class SdoPage
    Implements IDisposable

#Region "定数、フィールド、プロパティ"

    ''' <summary>
    ''' Being a Const, this value is compiled into calling assemblies, so changing it requires
    ''' rebuilding them.
    ''' </summary>
    Public Const NoneKey As Integer = -1

    ''' <summary>
    ''' NonSerialized fields come back as Nothing, zero or False after binary deserialization,
    ''' so they must be set up again before the page is shown or edited.
    ''' </summary>
    <NonSerialized()>
    Private _root As SdoRoot
    ''' <summary>
    ''' Assigning a new control to this WithEvents field moves its Handles-clause handlers to
    ''' the new control. Assigning Nothing detaches them.
    ''' </summary>
    <NonSerialized()>
    Private WithEvents _ownerContainer As System.Windows.Forms.Control
    <NonSerialized()>
    Private _windowPanel As WindowPanel
    <NonSerialized()>
    Private WithEvents _windowPictureBox As WindowPictureBox
    <NonSerialized()>
    Public WindowPictureBoxFocus As Boolean
    <NonSerialized()>
    Private WithEvents _windowVScrollBar As System.Windows.Forms.VScrollBar
    <NonSerialized()>
    Private WithEvents _windowHScrollBar As System.Windows.Forms.HScrollBar
    <NonSerialized()>
    Private _windowCornerPanel As WindowCornerPanel
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handlers may touch the
    ''' controls directly.
    ''' </summary>
    <NonSerialized()>
    Private WithEvents _autoScrollTimer As System.Windows.Forms.Timer
    <NonSerialized()>
    Private _windowScrollbarVisible As Boolean
    <NonSerialized()>
    Private _backDevice As SdoDevice
    <NonSerialized()>
    Private _frontDevice As SdoDevice
    <NonSerialized()>
    Private _isFrontDeviceActive As Boolean

    <NonSerialized()>
    Private _screenDrawArgs As SdoShapeDrawArgs
    <NonSerialized()>
    Private _shapeSelectionDrawArgs As SdoShapeSelectionDrawArgs
    <NonSerialized()>
    Private _mouseActionDrawArgs As SdoMouseActionDrawArgs

    <NonSerialized()>
    Private _lineWidthDraw As Boolean
    <NonSerialized()>
    Private _lineWidthEdgeDraw As Boolean

    <NonSerialized()>
    Private _paper As SdoPaper
    <NonSerialized()>
    Private _paperOrientation As SdoPaperOrientations
    <NonSerialized()>
    Private _paperMarginPixel As Point
    <NonSerialized()>
    Private _paperOriginalSize As Size
    <NonSerialized()>
    Private _paperVisible As Boolean
    <NonSerialized()>
    Private _paperHeaderText As String
    <NonSerialized()>
    Private _paperAnchor As System.Windows.Forms.AnchorStyles

    <NonSerialized()>
    Private _gridVisible As Boolean
    <NonSerialized()>
    Private _gridHorizonInterval As Double
    <NonSerialized()>
    Private _gridVerticalInterval As Double
    <NonSerialized()>
    Private _gridLineColor As Color
    <NonSerialized()>
    Private _gridLineStyle As System.Drawing.Drawing2D.DashStyle
    <NonSerialized()>
    Private _gridLineWidth As Double
    <NonSerialized()>
    Private _gridStartingPointType As GridStartingPointTypes

    <NonSerialized()>
    Private _zoom As Double
    <NonSerialized()>
    Private _operationMode As SdoOperationModes
    <NonSerialized()>
    Private _prePperationMode As SdoOperationModes
    <NonSerialized()>
    Private _operationModeOfMouseDownTime As SdoOperationModes
    <NonSerialized()>
    Private _handScrolling As Boolean
    <NonSerialized()>
    Private _areaZooming As Boolean
    <NonSerialized()>
    Private _areaZoomFirstLocation As SdoPoint

    <NonSerialized()>
    Private _activeActionShapes As SdoShapeCollection
    <NonSerialized()>
    Private _activeActionShape As SdoShape
    <NonSerialized()>
    Private _activeActionArgument As Object

    <NonSerialized()>
    Private _mouseDownEventArgs As System.Windows.Forms.MouseEventArgs
    <NonSerialized()>
    Private _mouseDownLocation As SdoPoint
    <NonSerialized()>
    Private _mouseDownShape As SdoShape
    <NonSerialized()>
    Private _mouseDownShapeReleaseSelection As Boolean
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
    Private _mouseMoveLocation As SdoPoint
    <NonSerialized()>
    Private _mouseDoubleClicked As Boolean

    <NonSerialized()>
    Private _actionMode As SdoActionModes
    <NonSerialized()>
    Private _actionModeEnabled As Boolean
    <NonSerialized()>
    Private _actionModeOfMouseDownTime As SdoActionModes
    <NonSerialized()>
    Private _isActionModeContinue As Boolean
    <NonSerialized()>
    Private _actionModeContinue As Boolean
    <NonSerialized()>
    Private _actionMouseDownButton As System.Windows.Forms.MouseButtons
    <NonSerialized()>
    Private _actionMouseDownLocation As SdoPoint
    <NonSerialized()>
    Private _actionMouseMoveLocation As SdoPoint
    <NonSerialized()>
    Private _actionMouseMoveLineTipConnectionInfoDic As Dictionary(Of SdoShape, SdoLineTipConnectionInfo())
    <NonSerialized()>
    Private _actionMouseMovedFunctionPointFoundInfo As SdoLineTipConnectionInfo
    <NonSerialized()>
    Private _actionMouseSaveCursor As Cursor
    <NonSerialized()>
    Private _actionSearchPointEnabled As Boolean

    <NonSerialized()>
    Private _actionSelectionMouseDownd As Boolean
    <NonSerialized()>
    Private _actionSelectionMouseDowndCursor As System.Windows.Forms.Cursor
    <NonSerialized()>
    Private _actionSelectionMouseMoving As Boolean
    <NonSerialized()>
    Private _actionSelectionMouseMoved As Boolean

    <NonSerialized()>
    Private _pasteShapesPin As SdoPoint
    <NonSerialized()>
    Private _pasteShapesExtensionOperationX As Boolean
    <NonSerialized()>
    Private _pasteShapesExtensionOperationY As Boolean
    <NonSerialized()>
    Private _pasteShapesIntervalX As Double
    <NonSerialized()>
    Private _pasteShapesIntervalY As Double
    <NonSerialized()>
    Private _pasteShapesCountX As Integer
    <NonSerialized()>
    Private _pasteShapesCountY As Integer
    <NonSerialized()>
    Private _pasteShapesStepX As Double
    <NonSerialized()>
    Private _pasteShapesStepY As Double

    ''' <summary>
    ''' Both collections are serialized with the page, so their types and every shape they hold
    ''' must be serializable.
    ''' </summary>
    Private WithEvents _layers As SdoLayerCollection
    Private WithEvents _shapes As SdoShapeCollection

    ''' <summary>
    ''' Undo history is not persisted, so a deserialized page starts with none.
    ''' </summary>
    <NonSerialized()>
    Private _undoBuffers As SdoUndoBufferCollection

    <NonSerialized()>
    Private _windowEnterFocus As Boolean
    <NonSerialized()>
    Private _tag As Object
    ''' <summary>
    ''' Excluded so that serializing this page does not pull another page into its object graph.
    ''' </summary>
    <NonSerialized()>
    Private _backgroundPage As SdoPage

    <NonSerialized()>
    Private _activeLayerKey As Integer
    <NonSerialized()>
    Private _activeRegionFindLayerKeys As List(Of Integer)

    <NonSerialized()>
    Private _selection As SdoShapeSelection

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
    ''' Linked pages are excluded for the same reason, and the links must be rebuilt after
    ''' deserialization.
    ''' </summary>
    <NonSerialized()>
    Private _connectPointLinkPages As ICollection(Of SdoPage)

    <NonSerialized()>
    Private _defaultScreenImageZoomQuality As ImageZoomQuality
    <NonSerialized()>
    Private _textFontCacheDic As Dictionary(Of String, Font)
    <NonSerialized()>
    Private _activeActionMouseDownSelection As ActionMouseSelectionDelegate
    <NonSerialized()>
    Private _activeActionMouseMoveSelection As ActionMouseSelectionDelegate
    <NonSerialized()>
    Private _activeActionMouseUpSelection As ActionMouseSelectionDelegate

    ''' <summary>
    ''' Shared fields belong to no instance and are never written by serialization. This version
    ''' is common to every page.
    ''' </summary>
    <NonSerialized()>
    Private Shared ReadOnly _xmlDataVersion As System.Version = New Version(1, 1, 0, 0)
    ''' <summary>
    ''' This is Shared, so changing it affects every page in the process at once.
    ''' </summary>
    <NonSerialized()>
    Private Shared _rightAnglePolylineDrawModes As SdoRightAnglePolylineShape.DrawModes = SdoRightAnglePolylineShape.DrawModes.None
    ''' <summary>
    ''' ReadOnly fixes only the reference. The collection's contents are shared by all pages and
    ''' can still change.
    ''' </summary>
    <NonSerialized()>
    Public Shared ReadOnly ActionModeItems As SdoActionModeItemCollection = New SdoActionModeItemCollection

    Private _IsHandScrollEnabled As Boolean
#End Region

#Region "Event"
    ''' <summary>
    ''' On an event this attribute applies to the backing delegate, so subscribers are neither
    ''' serialized nor restored and must subscribe again after deserialization.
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
