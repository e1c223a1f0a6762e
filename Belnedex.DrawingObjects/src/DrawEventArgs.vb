''' <summary>
''' ページに対するイベント引数
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoPageEventArgs
	Inherits EventArgs

	''' <summary>
	''' ページ
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Page As SdoPage = Nothing

	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="page">ページ</param>
	''' <remarks></remarks>
	Public Sub New(ByVal page As SdoPage)
		' The page is stored as given and may be Nothing.
		Me.Page = page
	End Sub
End Class

''' <summary>
''' レイヤーに対するイベント引数
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoLayerEventArgs
	Inherits EventArgs

	''' <summary>
	''' レイヤー
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Layer As SdoLayer = Nothing

	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="layer">レイヤー</param>
	''' <remarks></remarks>
	Public Sub New(ByVal layer As SdoLayer)
		Me.Layer = layer
	End Sub
End Class

''' <summary>
''' マウス関連に対するイベント引数
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoMouseEventArgs
	Inherits System.Windows.Forms.MouseEventArgs

	''' <summary>
	''' ワールド座標
	''' </summary>
	Public ReadOnly WorldLocation As New SdoPoint

	''' <summary>
	''' ハンドスクロール発生のマウスイベントか
	''' </summary>
	''' <remarks>ハンドスクロール中の疑似マウスイベントの場合Trueとなります</remarks>
	Private _isHandScroll As Boolean = False

	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="e">マウスイベント引数</param>
	''' <param name="worldLocation">ワールド座標</param>
	''' <remarks></remarks>
	Public Sub New(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal worldLocation As SdoPoint)
		' Button, Clicks, X, Y and Delta are taken from e, so e must not be Nothing.
		' WorldLocation is ReadOnly but may still be assigned here, which replaces the point
		' created by its initializer.
		MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
		Me.WorldLocation = worldLocation
	End Sub

	''' <summary>
	''' ワールド座標のX値を取得
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Property WorldX() As Double
		Get
			Return Me.WorldLocation.X
		End Get
	End Property

	''' <summary>
	''' ワールド座標のY値を取得
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Property WorldY() As Double
		Get
			Return Me.WorldLocation.Y
		End Get
	End Property

	''' <summary>
	''' ハンドスクロール発生のマウスイベントか
	''' </summary>
	''' <remarks>ハンドスクロール中の疑似マウスイベントの場合Trueとなります。</remarks>
	Public Property IsHandScroll As Boolean
		Get
			Return Me._isHandScroll
		End Get
		Friend Set(ByVal value As Boolean)
			' The setter is Friend, so only code in this assembly can mark an event as a
			' hand-scroll event. Handlers elsewhere can only read it.
			Me._isHandScroll = value
		End Set
	End Property
End Class

''' <summary>
''' マウス関連キャンセル可能なものに対するイベント引数
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoCancelMouseEventArgs
	Inherits SdoMouseEventArgs

	''' <summary>
	''' キャンセルフラグ
	''' </summary>
	''' <remarks></remarks>
	Public Cancel As Boolean = False

	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="e">マウスイベント引数</param>
	''' <param name="worldLocation">ワールド座標</param>
	''' <remarks></remarks>
	Public Sub New(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal worldLocation As SdoPoint)
		MyBase.New(e, worldLocation)
	End Sub
End Class

''' <summary>
''' ポイント検索時のイベント引数
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoPointSearchingEventArgs
	Inherits SdoMouseEventArgs

	''' <summary>
	''' ポイント検索設定
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly SearchPointDatas As SdoSearchPointDatas = Nothing

	''' <summary>
	''' ポイント検索結果
	''' </summary>
	''' <remarks></remarks>
	Public SearchFoundPointDatas As New SdoSearchFoundPointDatas

	''' <summary>
	''' 検索を中止するか
	''' </summary>
	'''<remarks></remarks>
	Public Cancel As Boolean = False

	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="mouseEventArgs">マウスイベント</param>
	''' <param name="worldLocation">ワールド座標値</param>
	''' <param name="searchPointDatas">ポイント検索設定</param>
	''' <param name="cancel">キャンセルするならTrue</param>
	''' <remarks></remarks>
	Public Sub New(ByVal mouseEventArgs As System.Windows.Forms.MouseEventArgs, _
				   ByVal worldLocation As SdoPoint, _
				   ByVal searchPointDatas As SdoSearchPointDatas, _
				   ByVal cancel As Boolean)
		' The base constructor requires mouseEventArgs to be non-Nothing.
		MyBase.New(mouseEventArgs, worldLocation)

		Me.SearchPointDatas = searchPointDatas
		' The result starts at the mouse position in world coordinates. If no handler replaces
		' FoundPoint, it equals worldLocation.
		Me.SearchFoundPointDatas.FoundPoint = worldLocation
		' Unlike the other cancellable arguments, the starting value of Cancel comes from the
		' caller rather than always being False.
		Me.Cancel = cancel
	End Sub

End Class


''' <summary>
''' 接続点に対するヒットテスト結果の成功時のイベント引数
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoConnectPointHitEventArgs
	Inherits EventArgs

	''' <summary>
	''' ヒットした図形
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Shape As SdoShape = Nothing

	''' <summary>
	''' ヒットした図形の接続点インデックス
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly ConnecterIndex As Integer = 0

	''' <summary>
	''' ワールド座標点
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Location As New SdoPoint(0, 0)

	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="shape">ヒットした図形</param>
	''' <param name="connecterIndex">ヒットした図形の接続点インデックス</param>
	''' <param name="location">ワールド座標点</param>
	''' <remarks></remarks>
	Public Sub New(ByVal shape As SdoShape, ByVal connecterIndex As Integer, ByRef location As SdoPoint)
		' location is only read, so passing it ByRef never changes the caller's variable.
		Me.Shape = shape
		Me.ConnecterIndex = connecterIndex
		Me.Location = location
	End Sub

End Class


''' <summary>
''' イベントアクション種別を用いたイベント引数
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoActionEventArgs
	Inherits EventArgs

	''' <summary>
	''' イベントアクション
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly ActionType As ShapeEventActionTypes

	''' <summary>
	''' イベントアクションに対する引数
	''' </summary>
	''' <remarks></remarks>
	Public Argument As Object = Nothing

	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="actionType">図形イベントアクション</param>
	''' <param name="argument">イベントアクションに対する引数</param>
	''' <remarks></remarks>
	Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal argument As Object)
		' ActionType is fixed at construction, while Argument is a plain field that handlers
		' can replace.
		Me.ActionType = actionType
		Me.Argument = argument
	End Sub

End Class


''' <summary>
''' 図形に対するイベント引数
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoShapeEventArgs
	Inherits SdoActionEventArgs

	''' <summary>
	''' 図形
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Shape As SdoShape = Nothing

	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="actionType">図形イベントアクション</param>
	''' <param name="shape">図形</param>
	''' <param name="argument">イベントアクションに対する引数</param>
	''' <remarks></remarks>
	Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal shape As SdoShape, ByVal argument As Object)
		MyBase.New(actionType, argument)
		Me.Shape = shape
	End Sub

End Class

''' <summary>
''' 図形に対するキャンセル可能なイベント引数
''' </summary>
<Serializable()> _
Public Class SdoCancelShapeEventArgs
	Inherits SdoShapeEventArgs

	''' <summary>
	''' 処理をキャンセルするならTrue
	''' </summary>
	Public Cancel As Boolean = False


	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="actionType">図形イベントアクション</param>
	''' <param name="shape">図形</param>
	''' <param name="argument">イベントアクションに対する引数</param>
	''' <remarks></remarks>
	Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal shape As SdoShape, ByVal argument As Object)
		MyBase.New(actionType, shape, argument)
	End Sub

End Class

''' <summary>
''' 図形入力を継続するか調べるイベント引数
''' </summary>
<Serializable()> _
Public Class SdoShapeQueryContinueInputEventArgs
	Inherits EventArgs

	''' <summary>
	''' 図形入力を継続するならTrue
	''' </summary>
	Public [Continue] As Boolean = True


	''' <summary>
	''' 前回座標点
	''' </summary>
	Public LastLocation As SdoPoint


	''' <summary>
	''' コンストラクタ
	''' </summary>
	Public Sub New(ByVal lastLocation As SdoPoint)
		' Continue starts True, so input is reported as continuing unless a handler sets it to
		' False.
		Me.LastLocation = lastLocation
	End Sub

End Class


''' <summary>
''' 領域図形作成中イベント引数
''' </summary>
<Serializable()> _
Public Class SdoRegionCreatingEventArgs
	Inherits SdoActionEventArgs

	''' <summary>
	''' 領域リストとなる図形
	''' </summary>
	Public ReadOnly ShapeList As SdoShapeList = Nothing

	''' <summary>
	''' 処理をキャンセルするならTrue
	''' </summary>
	Public Cancel As Boolean = False

	''' <summary>
	''' ワールド座標位置
	''' </summary>
	Public ReadOnly WorldLocation As New SdoPoint


	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="actionType">図形イベントアクション</param>
	''' <param name="shapeList">領域リストとなる図形</param>
	''' <param name="argument">イベントアクションに対する引数</param>
	''' <param name="worldLocation">ワールド座標</param>
	Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal shapeList As SdoShapeList, ByVal argument As Object, ByVal worldLocation As SdoPoint)
		MyBase.New(actionType, argument)
		Me.ShapeList = shapeList
		Me.WorldLocation = worldLocation
		' A supplied shape list makes Cancel start True. It stays False only when shapeList is
		' Nothing, so a handler has to clear it explicitly.
		If shapeList IsNot Nothing Then
			Me.Cancel = True
		End If
	End Sub

End Class


''' <summary>
''' 複数図形に対するイベント引数
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoShapesEventArgs
	Inherits SdoActionEventArgs

	''' <summary>
	''' Undoバッファ
	''' </summary>
	Public ReadOnly UndoBuffer As SdoUndoBuffer

	''' <summary>
	''' レイヤーリスト
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly ShapeList As New SdoShapeList


	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="actionType">図形イベントアクション</param>
	''' <param name="undoBuffer">Undoバッファ</param>
	''' <param name="shape">図形</param>
	''' <param name="argument">イベントアクションに対する引数</param>
	''' <remarks></remarks>
	Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal undoBuffer As SdoUndoBuffer, ByVal shape As SdoShape, ByVal argument As Object)
		MyBase.New(actionType, argument)

		Me.UndoBuffer = undoBuffer
		' A Nothing shape leaves the list empty rather than adding a Nothing entry.
		If shape IsNot Nothing Then
			Me.ShapeList.Add(shape)
		End If
	End Sub

	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="actionType">図形イベントアクション</param>
	''' <param name="undoBuffer">Undoバッファ</param>
	''' <param name="shapeList">図形リスト</param>
	''' <param name="argument">イベントアクションに対する引数</param>
	''' <remarks></remarks>
	Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal undoBuffer As SdoUndoBuffer, ByVal shapeList As SdoShapeList, ByVal argument As Object)
		MyBase.New(actionType, argument)

		Me.UndoBuffer = undoBuffer
		If shapeList IsNot Nothing Then
			' The items are added to this event's own list instance. ShapeList is ReadOnly, so
			' the list cannot be replaced, but its contents can still change.
			Me.ShapeList.AddRange(shapeList)
		End If
	End Sub

End Class


''' <summary>
''' 複数図形に対するキャンセル可能なイベント引数
''' </summary>
<Serializable()> _
Public Class SdoCancelShapesEventArgs
	Inherits SdoActionEventArgs

	''' <summary>
	''' Undoバッファ
	''' </summary>
	Public ReadOnly UndoBuffer As SdoUndoBuffer

	''' <summary>
	''' レイヤーリスト
	''' </summary>
	''' <remarks></remarks>
	Public LayerList As New List(Of SdoLayer)

	''' <summary>
	''' 図形リスト
	''' </summary>
	Public ShapeList As New SdoShapeList

	''' <summary>
	''' 処理をキャンセルするならTrue
	''' </summary>
	Public Cancel As Boolean = False


	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="actionType">図形イベントアクション</param>
	''' <param name="undoBuffer">Undoバッファ</param>
	''' <param name="shape">図形</param>
	''' <param name="argument">イベントアクションに対する引数</param>
	''' <remarks></remarks>
	Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal undoBuffer As SdoUndoBuffer, ByVal shape As SdoShape, ByVal argument As Object)
		' Here LayerList and ShapeList are writable fields, so handlers may replace the lists
		' as well as their contents. This overload leaves LayerList empty.
		MyBase.New(actionType, argument)

		Me.UndoBuffer = undoBuffer
		If shape IsNot Nothing Then
			Me.ShapeList.Add(shape)
		End If
	End Sub

	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="actionType">図形イベントアクション</param>
	''' <param name="undoBuffer">Undoバッファ</param>
	''' <param name="shapeList">図形の集合</param>
	''' <param name="argument">イベントアクションに対する引数</param>
	''' <remarks></remarks>
	Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal undoBuffer As SdoUndoBuffer, ByVal shapeList As SdoShapeList, ByVal argument As Object)
		MyBase.New(actionType, argument)

		Me.UndoBuffer = undoBuffer
		If shapeList IsNot Nothing Then
			Me.ShapeList.AddRange(shapeList)
		End If
	End Sub

	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="actionType">図形イベントアクション</param>
	''' <param name="undoBuffer">Undoバッファ</param>
	''' <param name="layerList">レイヤーリスト</param>
	''' <param name="shapeList">図形の集合</param>
	''' <param name="argument">イベントアクションに対する引数</param>
	''' <remarks></remarks>
	Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal undoBuffer As SdoUndoBuffer, ByVal layerList As List(Of SdoLayer), ByVal shapeList As SdoShapeList, ByVal argument As Object)
		MyBase.New(actionType, argument)

		Me.UndoBuffer = undoBuffer
		' List.AddRange copies the elements. Adding to or removing from layerList afterwards
		' does not change this list, and Nothing leaves it empty.
		If layerList IsNot Nothing Then
			Me.LayerList.AddRange(layerList)
		End If
		If shapeList IsNot Nothing Then
			Me.ShapeList.AddRange(shapeList)
		End If
	End Sub

End Class

''' <summary>
''' オフセット移動のキャンセル可能なイベント引数
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoOffsetCancelShapesEventArgs
	Inherits SdoCancelShapesEventArgs

	''' <summary>
	''' オフセット移動量
	''' </summary>
	Public Offset As SdoPoint


	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="actionType">図形イベントアクション</param>
	''' <param name="undoBuffer">Undoバッファ</param>
	''' <param name="offset">オフセット移動量</param>
	''' <param name="shape">図形</param>
	''' <param name="argument">イベントアクションに対する引数</param>
	''' <remarks></remarks>
	Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal undoBuffer As SdoUndoBuffer, ByVal offset As SdoPoint, ByVal shape As SdoShape, ByVal argument As Object)
		' The shape overload leaves LayerList empty, and the offset is stored as given.
		MyBase.New(actionType, undoBuffer, shape, argument)

		Me.Offset = offset
	End Sub

	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="actionType">図形イベントアクション</param>
	''' <param name="undoBuffer">Undoバッファ</param>
	''' <param name="offset">オフセット移動量</param>
	''' <param name="shapeList">図形の集合</param>
	''' <param name="argument">イベントアクションに対する引数</param>
	''' <remarks></remarks>
	Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal undoBuffer As SdoUndoBuffer, ByVal offset As SdoPoint, ByVal shapeList As SdoShapeList, ByVal argument As Object)
		MyBase.New(actionType, undoBuffer, shapeList, argument)

		Me.Offset = offset
	End Sub

	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="actionType">図形イベントアクション</param>
	''' <param name="undoBuffer">Undoバッファ</param>
	''' <param name="offset">オフセット移動量</param>
	''' <param name="layerList">レイヤーリスト</param>
	''' <param name="shapeList">図形の集合</param>
	''' <param name="argument">イベントアクションに対する引数</param>
	''' <remarks></remarks>
	Public Sub New(ByVal actionType As ShapeEventActionTypes, ByVal undoBuffer As SdoUndoBuffer, ByVal offset As SdoPoint, ByVal layerList As List(Of SdoLayer), ByVal shapeList As SdoShapeList, ByVal argument As Object)
		MyBase.New(actionType, undoBuffer, layerList, shapeList, argument)

		Me.Offset = offset
	End Sub

End Class


''' <summary>
''' 図形の編集ハンドルに対する引数
''' </summary>
<Serializable()> _
Public Class SdoShapeEditHandleEventArgs
	Inherits SdoShapeEventArgs

	''' <summary>
	''' 編集点
	''' </summary>
	Public ReadOnly EditHandle As SdoShapeEditHandle = Nothing

	''' <summary>
	''' X方向に対するオフセットの量
	''' </summary>
	Public ReadOnly OffsetX As Double = 0

	''' <summary>
	''' Y方向に対するオフセットの量
	''' </summary>
	Public ReadOnly OffsetY As Double = 0


	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="shape">対象図形</param>
	''' <param name="editHandle">対象編集点</param>
	''' <param name="offsetX">X方向に対するオフセットの量</param>
	''' <param name="offsetY">Y方向に対するオフセットの量</param>
	''' <param name="argument">イベントアクションに対する引数</param>
	Public Sub New(ByVal shape As SdoShape, ByVal editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double, ByVal argument As Object)
		' The action type is always EditHandleMove for this class and every class derived from
		' it.
		MyBase.New(ShapeEventActionTypes.EditHandleMove, shape, argument)

		Me.EditHandle = editHandle
		Me.OffsetX = offsetX
		Me.OffsetY = offsetY
	End Sub

End Class

''' <summary>
''' 図形描画処理にわたすためのパラメーターを定義する
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoShapeEditHandleDrawEventArgs
	Inherits SdoShapeEditHandleEventArgs


	''' <summary>
	''' 図形描画処理にわたすためのパラメーター
	''' </summary>
	''' <remarks>図形描画処理にわたすためのパラメーター</remarks>
	Public ReadOnly DrawArgs As SdoMouseActionDrawArgs = Nothing


	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="drawArgs">図形描画処理用パラメーター</param>
	''' <param name="shape">対象図形</param>
	''' <param name="editHandle">対象編集点</param>
	''' <param name="offsetX">X方向に対するオフセットの量</param>
	''' <param name="offsetY">Y方向に対するオフセットの量</param>
	''' <param name="argument">イベントアクションに対する引数</param>
	Public Sub New(ByVal drawArgs As SdoMouseActionDrawArgs, ByVal shape As SdoShape, ByVal editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double, ByVal argument As Object)
		MyBase.New(shape, editHandle, offsetX, offsetY, argument)

		Me.DrawArgs = drawArgs
	End Sub

End Class


''' <summary>
''' 図形の編集ハンドルに対するキャンセル可能な引数
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoCancelShapeEditHandleEventArgs
	Inherits SdoShapeEditHandleEventArgs

	''' <summary>
	''' Undoバッファ
	''' </summary>
	Public ReadOnly UndoBuffer As SdoUndoBuffer

	''' <summary>
	''' 処理をキャンセルするならTrue
	''' </summary>
	Public Cancel As Boolean = False

	''' <summary>
	''' 移動処理前のピンの位置を示す
	''' </summary>
	''' <remarks></remarks>
	Public BeforePin As New SdoPoint


	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="undoBuffer">Undoバッファ</param>
	''' <param name="shape">対象図形</param>
	''' <param name="editHandle">対象編集点</param>
	''' <param name="offsetX">X方向に対するオフセットの量</param>
	''' <param name="offsetY">Y方向に対するオフセットの量</param>
	''' <param name="beforePin">移動処理前のピンの位置</param>
	''' <param name="argument">イベントアクションに対する引数</param>
	Public Sub New(ByVal undoBuffer As SdoUndoBuffer, ByVal shape As SdoShape, ByVal editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double, ByVal beforePin As SdoPoint, ByVal argument As Object)
		' Cancel starts False. The passed beforePin replaces the point created by its
		' initializer.
		MyBase.New(shape, editHandle, offsetX, offsetY, argument)

		Me.UndoBuffer = undoBuffer
		Me.BeforePin = beforePin
	End Sub


End Class

''' <summary>
''' 文字列メッセージイベント引数
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoMessageEventArgs
	Inherits EventArgs

	''' <summary>
	''' テキスト
	''' </summary>
	''' <remarks></remarks>
	Public text As String = ""


	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="text">テキスト</param>
	''' <remarks></remarks>
	Public Sub New(ByVal text As String)
		' Passing Nothing stores Nothing, not the empty-string default.
		Me.text = text
	End Sub

End Class


''' <summary>
''' 計測用イベント引数
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoMeasuredEventArgs
	Inherits EventArgs

	''' <summary>
	''' 開始座標
	''' </summary>
	Public StartLocation As New SdoPoint

	''' <summary>
	''' 終了座標
	''' </summary>
	Public EndLocation As New SdoPoint


	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="startLocation">開始座標</param>
	''' <param name="endLocation">終了座標</param>
	Public Sub New(ByVal startLocation As SdoPoint, ByVal endLocation As SdoPoint)
		Me.StartLocation = startLocation
		Me.EndLocation = endLocation
	End Sub

End Class

''' <summary>
''' 進捗状況のイベント引数
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoProgressEventArgs
	Inherits EventArgs

	''' <summary>
	''' 値
	''' </summary>
	Public ReadOnly Value As Integer = 0


	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="value">値</param>
	''' <remarks></remarks>
	Public Sub New(ByVal value As Integer)
		' No range is enforced. Receivers cannot assume the value lies between 0 and 100.
		Me.Value = value
	End Sub

End Class


''' <summary>
''' 図形アクション処理時例外のイベント引数
''' </summary>
''' <remarks>図形アクション処理時例外を通知する</remarks>
<Serializable()> _
Public Class SdoShapeActionExceptionEventArgs
	Inherits EventArgs

	''' <summary>
	''' None is returned only until the constructor assigns the passed type.
	''' </summary>
	Private _exceptionType As SdoShapeActionExceptionTypes = SdoShapeActionExceptionTypes.None

	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="exceptionType">例外の種類</param>
	''' <remarks></remarks>
	Public Sub New(ByVal exceptionType As SdoShapeActionExceptionTypes)
		_exceptionType = exceptionType
	End Sub

	''' <summary>
	''' 例外の種類
	''' </summary>
	''' <remarks>図形アクション処理時の例外種類を取得する</remarks>
	Public ReadOnly Property exceptionType() As SdoShapeActionExceptionTypes
		Get
			Return _exceptionType
		End Get
	End Property

End Class


''' <summary>
''' スクロールバーの設定を変更されることを示すイベント引数
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoScrollBarSettingChangedEventArgs
	Inherits EventArgs

	''' <summary>
	''' 表示方向
	''' </summary>
	''' <remarks></remarks>
	Public Enum Orientations
		''' <summary>
		''' 垂直方向
		''' </summary>
		''' <remarks></remarks>
		Vertical

		''' <summary>
		''' 水平方向
		''' </summary>
		''' <remarks></remarks>
		Horizontal
	End Enum

	''' <summary>
	''' 表示方向
	''' </summary>
	Public ReadOnly Orientation As Orientations = Orientations.Vertical

	''' <summary>
	''' 使用できる範囲の最小値
	''' </summary>
	Public ReadOnly Minimum As Integer = 0

	''' <summary>
	''' 使用できる範囲の最大値
	''' </summary>
	Public ReadOnly Maximum As Integer = 0

	''' <summary>
	''' 現在の位置を表す値
	''' </summary>
	Public ReadOnly Value As Integer = 0

	''' <summary>
	''' 小さい変更をしたときにValueプロパティが上下に変化する値
	''' </summary>
	Public ReadOnly SmallChange As Integer = 0

	''' <summary>
	''' 大きい変更をしたときにValueプロパティが上下に変化する値
	''' </summary>
	Public ReadOnly LargeChange As Integer = 0


	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <param name="orientation">表示方向</param>
	''' <param name="minimum">使用できる範囲の最小値</param>
	''' <param name="maximum">使用できる範囲の最大値</param>
	''' <param name="value">現在の位置を表す値</param>
	''' <param name="smallChange">小さい変更をしたときにValueプロパティが上下に変化する値</param>
	''' <param name="largeChange">大きい変更をしたときにValueプロパティが上下に変化する値</param>
	''' <remarks></remarks>
	Public Sub New(ByVal orientation As Orientations, ByVal minimum As Integer, ByVal maximum As Integer, ByVal value As Integer, ByVal smallChange As Integer, ByVal largeChange As Integer)
		' The values are stored without checks. Nothing guarantees that Minimum <= Value <=
		' Maximum or that the change amounts are positive.
		Me.Orientation = orientation
		Me.Minimum = minimum
		Me.Maximum = maximum
		Me.Value = value
		Me.SmallChange = smallChange
		Me.LargeChange = largeChange
	End Sub

	''' <summary>
	''' 文字列表現を返す
	''' </summary>
	''' <returns>文字列表現</returns>
	''' <remarks></remarks>
	Public Overrides Function ToString() As String
		' Enum values format by name. For example: Orientation=Vertical Minimum=0 Maximum=100
		' Value=10 SmallChange=1 LargeChange=20.
		Return String.Format("Orientation={0} Minimum={1} Maximum={2} Value={3} SmallChange={4} LargeChange={5}",
							 Me.Orientation, Me.Minimum, Me.Maximum, Me.Value, Me.SmallChange, Me.LargeChange)
	End Function
End Class
