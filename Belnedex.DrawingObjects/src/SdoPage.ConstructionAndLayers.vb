' Builds a drawing page and tears it down again, and exposes its layers, edit permission flags and
' a per-page text font cache. The constructor creates the undo buffers, the selection and the main
' layer collection. It seeds that collection with a "#General" layer at key 0 and makes that layer
' active. It also builds three separate view layer and shape pairs (back, mid, front), each with
' its own "#General" layer. Dispose detaches the page from its root, releases the window, then
' drops every reference. GetSelectedShapeLayerKey walks the page's shapes to report the single
' layer that holds the whole selection.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports Belnedex.DrawingObjects.BaseCollections
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports Belnedex.DrawingObjects.BaseGraphics



Partial Public NotInheritable Class SdoPage
	Implements IDisposable

#Region " 主要なイベントの定義 "
	Public Event PreviewKeyDown As PreviewKeyDownEventHandler
	Public Event ConnectPointHited As ConnectPointHitedEventHandler
	Public Event ConnectPointNon As ConnectPointNonEventHandler
	''' <summary>
	''' リサイズイベント
	''' </summary>
	Public Event Resize As ResizeEventHandler
	''' <summary>
	''' メッセージを表示しユーザの応答待ちイベント
	''' </summary>
	Public Event ShowMessage As ShowMessageEventHandler
	''' <summary>
	''' 図形の特徴を計量するイベント
	''' </summary>
	Public Event Measured As MeasuredEventHandler
	''' <summary>
	''' 図形の特徴の計量を継続するためのメッセージの役目と、計量処理に時間を要する場合にプログレスバーなどのコントロールで処理状況を表示するイベント
	''' </summary>
	Public Event Progress As ProgressEventHandler
	''' <summary>
	''' ページの用紙設定が変更されたときのイベント
	''' </summary>
	Public Event PaperInfoChanged As PaperInfoChangedEventHandler
	''' <summary>
	''' 表示領域の座標変更イベント（スクロールバーの設定変更も通知）
	''' </summary>
	Public Event ScrollBarSettingChanged As ScrollBarSettingChangedEventHandler
	''' <summary>
	''' 図形描画の初期化イベント
	''' </summary>
	Public Event DrawArgsInitialized As DrawArgsInitializedEventHandler

#End Region

	''' <summary>
	''' Joins the executable's file name and the product version with a dot.
	''' </summary>
	Private _applicationID As String = IO.Path.GetFileName(Application.ExecutablePath) & "." & Application.ProductVersion

#Region " Windowのコントロール構成 "


#End Region

#Region " Dibデバイス定義 "

	Private _paperScale As Double = 50


#End Region

#Region " 操作状態 "


#End Region

#Region " SdoLayer級図形データ管理プロパティ定義 "
#End Region

	Private _saved As Boolean = False
	Private _allowShapeCopy As Boolean = True
	Private _allowShapeControlCopy As Boolean = True
	Private _allowShapePaste As Boolean = True
	Private _allowShapeDelete As Boolean = True
	Private _allowShapeMove As Boolean = True
	Private _isDeviceUpdated As Boolean = False
	Public OperationModeCustomShapeUniqueName As String = ""
	Public IsRAPolylineMoveEndpointsAddVertexesMode As Boolean = False
	Public IsPinHandleHidden As Boolean = False
	Public IsResizeHandleHidden As Boolean = False
	Private DrawArc2_isRightRotation As Boolean = False
	Private DrawArc2_lineLength As Double = 0
	Private _isDisposed As Boolean = False

#Region " コンストラクタ・破棄 "

	Public Sub New(root As SdoRoot)
		' An empty size makes the main constructor skip device allocation, so a page built this
		' way has no drawing surface yet.
		Me.New(root, New Size(0, 0))
	End Sub

	Public Sub New(root As SdoRoot, surfaceSize As Size)
		_root = root
		Dim generalLayer As SdoLayer
		_undoBuffers = New SdoUndoBufferCollection(Me)
		_selection = New SdoShapeSelection(Me)
		_layers = New SdoLayerCollection(Me)
		' The new layer's key becomes the active key, so ActiveLayer resolves to this layer right
		' after construction instead of returning Nothing.
		generalLayer = _layers.Add(0, "#General")
		generalLayer.GroupName = "#General"
		_activeLayerKey = generalLayer.Key
		_activeActionShapes = New SdoShapeCollection(Me)
		_shapes = New SdoShapeCollection(Me)
		_viewBackLayers = New SdoLayerCollection(Me)
		' Each view collection gets its own "#General" layer, independent of the main _layers. Its
		' shape collection is bound to that view layer collection rather than to the page's main
		' layers.
		_viewBackLayers.Add(0, "#General").GroupName = "#General"
		_viewBackShapes = New SdoShapeCollection(Me, _viewBackLayers, Nothing, False)
		_viewMidLayers = New SdoLayerCollection(Me)
		_viewMidLayers.Add(0, "#General").GroupName = "#General"
		_viewMidShapes = New SdoShapeCollection(Me, _viewMidLayers, Nothing, False)
		_viewFrontLayers = New SdoLayerCollection(Me)
		_viewFrontLayers.Add(0, "#General").GroupName = "#General"
		_viewFrontShapes = New SdoShapeCollection(Me, _viewFrontLayers, Nothing, False)
		' Size(0, 0) counts as empty, so no device is allocated; any non-empty size, even 1x0,
		' allocates one.
		If Not surfaceSize.IsEmpty Then
			AllocateDevice(surfaceSize)
		End If
		_textFontCacheDic = New Dictionary(Of String, Font)()
	End Sub

	Private Sub Dispose(disposing As Boolean)
		If Not _isDisposed Then
			' The root's active page is cleared only when it points to this page, so another page
			' that is active stays untouched.
			If _root IsNot Nothing AndAlso _root.ActivePage Is Me Then
				_root.ActivePage = Nothing
			End If
			' The window is torn down while the window fields are still set; the references are
			' cleared only afterwards.
			DisposeWindow(disposing)
			_root = Nothing
			_ownerContainer = Nothing
			_windowPanel = Nothing
			_windowPictureBox = Nothing
			_windowVScrollBar = Nothing
			_windowHScrollBar = Nothing
			_windowCornerPanel = Nothing
			_autoScrollTimer = Nothing
			_backDevice = Nothing
			_frontDevice = Nothing
			_screenDrawArgs = Nothing
			_shapeSelectionDrawArgs = Nothing
			_mouseActionDrawArgs = Nothing
			_paper = Nothing
			_activeActionShapes = Nothing
			_activeActionShape = Nothing
			_activeActionArgument = Nothing
			_mouseDownEventArgs = Nothing
			_mouseDownShape = Nothing
			_mouseDownShapeEditHandle = Nothing
			_mouseDownHitTestRect = Nothing
			_mouseDownHitShapeList = Nothing
			_mouseMoveEventArgs = Nothing
			_actionMouseMoveLineTipConnectionInfoDic = Nothing
			_actionMouseMovedFunctionPointFoundInfo = Nothing
			_actionMouseSaveCursor = Nothing
			_actionSelectionMouseDowndCursor = Nothing
			_tag = Nothing
			_backgroundPage = Nothing
			_activeRegionFindLayerKeys = Nothing
			_connectPointLinkPages = Nothing
			_defaultScreenImageZoomQuality = Nothing
			_viewBackShapes = Nothing
			_viewBackLayers = Nothing
			_viewMidShapes = Nothing
			_viewMidLayers = Nothing
			_viewFrontShapes = Nothing
			_viewFrontLayers = Nothing
			_selection = Nothing
			_undoBuffers = Nothing
			_shapes = Nothing
			_layers = Nothing
			_textFontCacheDic = Nothing
			' Set last, so a second Dispose call skips the whole block and does nothing.
			_isDisposed = True
		End If
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		' Full cleanup has already run, so the runtime is told not to finalize this object.
		GC.SuppressFinalize(Me)
	End Sub

#End Region

	Public ReadOnly Property Root As SdoRoot
		Get
			Return _root
		End Get
	End Property

	Public ReadOnly Property TextFontCacheDic As Dictionary(Of String, Font)
		Get
			Return _textFontCacheDic
		End Get
	End Property

	''' <summary>
	''' The dictionary is set to Nothing on Dispose, so this call needs a page that has not been
	''' disposed.
	''' </summary>
	Public Sub ClearFontCache()
		_textFontCacheDic.Clear()
	End Sub

	Public Property Saved As Boolean
		Get
			Return _saved
		End Get
		Set(value As Boolean)
			_saved = value
		End Set
	End Property

	Public ReadOnly Property ActiveActionShapes As SdoShapeCollection
		Get
			Return _activeActionShapes
		End Get
	End Property

	Public Property AllowShapeCopy As Boolean
		Get
			Return _allowShapeCopy
		End Get
		Set(value As Boolean)
			_allowShapeCopy = value
		End Set
	End Property

	Public Property AllowShapeControlCopy As Boolean
		Get
			Return _allowShapeControlCopy
		End Get
		Set(value As Boolean)
			_allowShapeControlCopy = value
		End Set
	End Property

	Public Property AllowShapePaste As Boolean
		Get
			Return _allowShapePaste
		End Get
		Set(value As Boolean)
			_allowShapePaste = value
		End Set
	End Property

	Public Property AllowShapeDelete As Boolean
		Get
			Return _allowShapeDelete
		End Get
		Set(value As Boolean)
			_allowShapeDelete = value
		End Set
	End Property

	Public Property AllowShapeMove As Boolean
		Get
			Return _allowShapeMove
		End Get
		Set(value As Boolean)
			_allowShapeMove = value
		End Set
	End Property

	Public ReadOnly Property IsAutoLineTipConnection As Boolean
		Get
			' Returns False whenever the page has no root, including after Dispose, even if the
			' feature would otherwise be on.
			If _root Is Nothing OrElse Not _root.IsAutoLineTipConnection Then
				Return False
			End If
			Return True
		End Get
	End Property

#Region " SdoLayer級図形データ管理ユーザーイベント定義 "
	''' <summary>
	''' 図形編集時の背景色として利用するSdoShapeのカラー値
	''' </summary>
	Public ReadOnly Property EnvironmentColors As SdoEnvironmentColors
		Get
			' Reads through _root without a null check, unlike IsAutoLineTipConnection, so the
			' page must still have its root.
			Return _root.EnvironmentColors
		End Get
	End Property

	Public ReadOnly Property Layers() As SdoLayerCollection
		Get
			Return _layers
		End Get
	End Property
	Public Property ActiveLayerKey As Integer
		Get
			Return _activeLayerKey
		End Get
		Set(value As Integer)
			' Assigning the current key returns early, so OnActiveLayerChanged fires only on a
			' real change. The new key is not checked against _layers.
			If value = _activeLayerKey Then
				Return
			End If
			_activeLayerKey = value
			OnActiveLayerChanged(New EventArgs())
		End Set
	End Property
	''' <summary>
	''' 図形を書き込むアクティブなSdoLayerを取得する。
	''' </summary>
	Public ReadOnly Property ActiveLayer As SdoLayer
		Get
			' An active key that names no layer yields Nothing instead of an indexer lookup on a
			' missing key.
			If _layers.Contains(_activeLayerKey) = False Then
				Return Nothing
			End If
			Return _layers(_activeLayerKey)
		End Get
	End Property

	''' <summary>
	''' 選択されたSdoShapeが所属するSdoLayerのキー値を取得する。
	''' </summary>
	Public Function GetSelectedShapeLayerKey() As Integer
		' -1 is returned both when nothing is selected and when the selection spans more than one
		' layer.
		Dim layerKey As Integer = -1
		If _selection.Count = 0 Then
			Return layerKey
		End If
		For Each shape As SdoShape In _shapes
			' A shape counts as selected when the selection holds either its TopMostKey or its
			' TopParentKey, so members of a selected group are included.
			If Not _selection.Contains(shape.TopMostKey) AndAlso Not _selection.Contains(shape.TopParentKey) Then
				Continue For
			End If
			' The first selected shape fixes the layer key. For example, selected shapes on layers
			' 0 and 0 give 0. Shapes on layers 0 and 2 reset the result to -1 and stop the scan.
			If layerKey = -1 Then
				layerKey = shape.LayerKey
			ElseIf layerKey <> shape.LayerKey Then
				layerKey = -1
				Exit For
			End If
		Next
		Return layerKey
	End Function

#End Region

End Class
