' Base class for every drawing shape held in an SdoShapeCollection. It keeps source geometry (pin,
' pin type, angle, width/height, vertexes with hole rings, center/radius), layout settings (line,
' fill, hatching, tips) and parent/child links as integer keys, which it resolves through the
' owner collection. Callers edit the source geometry and then call Refresh: the subclass's
' RefreshBefore builds WorkDatas and WorkDataChilds, these are rotated about the pin, and
' RefreshAfter updates the collection's key indexes, the bounding rectangles and the edit handles.
' Drawing, hit testing, snapping searches, length, area and intersection all read the WorkDatas
' from the last Refresh. Move, rotate, scale and reverse recurse into children through
' ChildShapeKeys, and rotation and reversal honour ParentAsync. State round-trips through a
' name-to-bytes SdoSerializeData and through XML, and Import/ImportAttr copy one shape onto
' another.
Imports Belnedex.DrawingObjects.Utilities
Imports System.Text
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Xml

''' <summary>
''' SdoShapeはすべての図形種別の基底
''' </summary>
''' <remarks></remarks>
<Serializable()> Public MustInherit Class SdoShape
  Implements IDisposable

  ''' <summary>
  ''' Stores the owner and key, then resolves the layer. A layerKey of -1 means "use the
  ''' collection's active layer"; if that is also -1, or there is no collection, the shape falls
  ''' back to layer 0. Setting LayerKey through the property also caches the SdoLayer when the
  ''' collection knows the key. Finally one default print-width scaling pair (1.0, 0.1) is added, so
  ''' LinePrintWidth starts with one item. DeepClone calls this constructor by reflection with
  ''' (Nothing, Key, 0), so subclasses need a public constructor of the same shape.
  ''' </summary>
  Public Sub New(ByVal ownerCollection As SdoShapeCollection, ByVal key As Integer, ByVal layerKey As Integer)
    'オーナーコレクションの保持
    _ownerCollection = ownerCollection
    ' Key is a ReadOnly field, so this constructor is the only place it can be set.
    Me.Key = key

    'アクティブレイヤーを設定
    If layerKey = -1 Then
      ' With no owner collection LayerKey keeps its initial -1 here and is then forced to 0 just
      ' below.
      If _ownerCollection IsNot Nothing Then
        Me.LayerKey = _ownerCollection.ActiveLayerKey
      End If
    Else
      Me.LayerKey = layerKey
    End If

    '図面データのアクティブレイヤーが見つかりません。
    If Me.LayerKey = -1 Then
      ' Layer 0 is the fallback; the property setter caches _layer only when the collection
      ' actually contains key 0.
      Me.LayerKey = 0
    End If

    'デフォルト拡大率による線幅の拡大
    Me._linePrintWidth.Items.Add(New Belnedex.DrawingObjects.SdoScalePrintValuePair(1.0, 0.1))

  End Sub

#Region "IDisposable実装"

  ''' <summary>
  ''' Disposeが呼ばれているかどうか
  ''' </summary>
  ''' <remarks>2度呼ぶとエラーになる(データが破壊される？)ので一度だけ
  ''' 呼ばれるようにする</remarks>
  Private _isDisposed As Boolean = False

  ''' <summary>Dispose処理</summary>
  ''' <param name="disposing">マネージオブジェクトのDispose処理を行う場合はTrue</param>
  ''' <remarks></remarks>
  Protected Overridable Sub Dispose(disposing As Boolean)
    ' The flag makes a second call a no-op. Only references are released, and the disposing
    ' argument is not consulted, so the same fields are cleared on every path into this method.
    ' After disposal most members that walk Vertexes, WorkDatas or ChildShapeKeys can no longer be
    ' used.
    If (Not Me._isDisposed) Then

      'マネージドリソース解放
      Me._ownerCollection = Nothing
      Me._layer = Nothing
      Me.ChildShapeKeys = Nothing
      Me.Vertexes = Nothing
      Me.VertexesChilds = Nothing
      Me.FunctionPoints = Nothing
      Me._linePrintWidth = Nothing
      Me.LineStartTipPointStyleInfo = Nothing
      Me.LineEndTipPointStyleInfo = Nothing
      Me.LineStartTipConnectionInfo = Nothing
      Me.LineEndTipConnectionInfo = Nothing
      Me._hatching = Nothing
      Me.NonSnapFlags = SdoShapeNonSnapFlags.None
      Me.Tag = Nothing
      Me.RectRegion = Nothing
      Me.ViewRectRegion = Nothing
      Me.WorkDatas = Nothing
      Me.WorkDataChilds = Nothing
      Me._editHandles = Nothing

      'フィールドを打ち切る
      Me._isDisposed = True
    End If
  End Sub

  ''' <summary>リソース解放処理</summary>
  ''' <remarks></remarks>
  Public Sub [Dispose]() Implements System.IDisposable.Dispose
    ' Runs the shared cleanup with disposing True; SuppressFinalize then follows the standard
    ' dispose pattern.
    Me.Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

#End Region

  '所属する図形コレクション
  <NonSerialized()> Protected _ownerCollection As SdoShapeCollection = Nothing

#Region "オブジェクト情報"

  ''' <summary>
  ''' オブジェクトキー
  ''' </summary>
  ''' <remarks></remarks>
  Public ReadOnly Key As Integer = -1

  ''' <summary>
  ''' The setter is Friend, so only this assembly can reattach a shape. Changing the owner does not
  ''' re-resolve the cached Layer, which is updated only when LayerKey is assigned.
  ''' </summary>
  Public Overridable Property OwnerCollection() As SdoShapeCollection
    Get
      Return _ownerCollection
    End Get
    Friend Set(ByVal value As SdoShapeCollection)
      _ownerCollection = value
    End Set
  End Property

  ''' <summary>
  ''' Root and Page both return Nothing for a detached shape; CircleDivMinCount,
  ''' CircleDivMaxLineLength and Refresh check for that and fall back to defaults.
  ''' </summary>
  Protected Overridable ReadOnly Property Root() As SdoRoot
    Get
      If _ownerCollection Is Nothing Then Return Nothing
      Return _ownerCollection.Root
    End Get
  End Property

  Protected Overridable ReadOnly Property Page() As SdoPage
    Get
      If _ownerCollection Is Nothing Then Return Nothing
      Return _ownerCollection.Page
    End Get
  End Property

  ''' <summary>
  ''' Every subclass reports its type and dimension. Most branching in this class (search, move,
  ''' scale, reverse, handle creation) switches on these two values rather than on the runtime
  ''' class.
  ''' </summary>
  Public MustOverride ReadOnly Property ShapeType() As SdoShapeTypes
  Public MustOverride ReadOnly Property ShapeDimension() As SdoShapeDimensions

  ''' <summary>
  ''' The capability flags all default to True; subclasses override them to opt out of copy, resize,
  ''' scale, reverse or rotate.
  ''' </summary>
  Public Overridable ReadOnly Property IsCopySupported() As Boolean
    Get
      Return True
    End Get
  End Property

  Public Overridable ReadOnly Property IsResizeSupported() As Boolean
    Get
      Return True
    End Get
  End Property

  Public Overridable ReadOnly Property IsChangeScaleSupported() As Boolean
    Get
      Return True
    End Get
  End Property

  Public Overridable ReadOnly Property IsReverseSupported() As Boolean
    Get
      Return True
    End Get
  End Property

  Public Overridable ReadOnly Property IsRotationSupported() As Boolean
    Get
      Return True
    End Get
  End Property

  ''' <summary>
  ''' レイヤーキー
  ''' </summary>
  ''' <remarks></remarks>
  Protected _layerKey As Integer = -1
  ''' <summary>
  ''' Stores the key and re-resolves the cached layer on every set. If the collection or its Layers
  ''' is missing, or the key is unknown, _layer becomes Nothing, so Layer can be Nothing even while
  ''' LayerKey holds a value.
  ''' </summary>
  Public Overridable Property LayerKey() As Integer
    Get
      Return _layerKey
    End Get
    Set(ByVal value As Integer)
      _layerKey = value
      If _ownerCollection IsNot Nothing AndAlso _
         _ownerCollection.Layers IsNot Nothing AndAlso _
         _ownerCollection.Layers.Contains(_layerKey) Then
        _layer = _ownerCollection.Layers.Item(_layerKey)
      Else
        _layer = Nothing
      End If
    End Set
  End Property

  ''' <summary>
  ''' レイヤー
  ''' </summary>
  ''' <remarks></remarks>
  Protected _layer As SdoLayer = Nothing
  ''' <summary>
  ''' Returns the layer cached by the LayerKey setter. SearchOfVisible, the Search* snap methods and
  ''' DrawEditHandleMovingOfRectType dereference it without a Nothing check, so they expect a shape
  ''' whose LayerKey resolved.
  ''' </summary>
  Public Overridable ReadOnly Property Layer() As SdoLayer
    Get
      Return _layer
    End Get
  End Property

#End Region

#Region "選択"

  ''' <summary>
  ''' 選択状態の操作Class
  ''' </summary>
  ''' <remarks></remarks>
  Protected Overridable ReadOnly Property Selection() As SdoShapeSelection
    Get
      ' Selection belongs to the owner collection, so a detached shape has none; SelectSub relies
      ' on it being present.
      If _ownerCollection Is Nothing Then Return Nothing
      Return _ownerCollection.Selection
    End Get
  End Property

#End Region

#Region "編集用ハンドル"

  ''' <summary>
  ''' 編集用ハンドルコレクション
  ''' </summary>
  ''' <remarks></remarks>
  <NonSerialized()> Protected _editHandles As SdoShapeEditHandleCollection = Nothing
  ''' <summary>
  ''' Nothing until CreateEditHandles first runs, normally from RefreshAfter. It is marked
  ''' NonSerialized and is rebuilt rather than stored.
  ''' </summary>
  Public Overridable ReadOnly Property EditHandles() As SdoShapeEditHandleCollection
    Get
      Return _editHandles
    End Get
  End Property

#End Region

#Region "図形種別情報"

  Public Overridable ReadOnly Property ShapeTypeItem() As SdoShapeTypeItem
    Get
      ' Looks up this shape's descriptor in the shared table by its ShapeType.
      Return ShapeTypeItems(Me.ShapeType)
    End Get
  End Property

  ''' <summary>
  ''' One shared descriptor table for all shapes, indexed by SdoShapeTypes.
  ''' </summary>
  <NonSerialized()> Public Shared ReadOnly ShapeTypeItems As New SdoShapeTypeItemCollection

#End Region

#Region "サイズ"

  ''' <summary>
  ''' 円を描くための分割数の最小値
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property CircleDivMinCount() As Integer
    Get
      ' A detached shape falls back to the library constant. The value feeds GetRegionOfLines when
      ' thick lines are drawn as polygon outlines.
      If Me.Root Is Nothing Then Return SdoConstants.CircleDivMinCount
      Return Me.Root.CircleDivMinCount
    End Get
  End Property

  ''' <summary>
  ''' 円弧分割数設定画面で設定する、最大の折れ線A（半径の長さ）。（単位(パー)mm）
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property CircleDivMaxLineLength() As Integer
    Get
      ' Same fallback rule as CircleDivMinCount, used alongside it when arcs are split into
      ' segments.
      If Me.Root Is Nothing Then Return SdoConstants.CircleDivMaxLineLength
      Return Me.Root.CircleDivMaxLineLength
    End Get
  End Property

#Region "世界座標"

#Region "矩形"

  ''' <summary>図形の外接矩形</summary>
  ''' <remarks></remarks>
  <NonSerialized()> Public RectRegion As New SdoRectRegion(0, 0, 0, 0)

  ''' <summary>図形の表示範囲内側枠</summary>
  ''' <remarks></remarks>
  <NonSerialized()> Public ViewRectRegion As New SdoRectRegion(0, 0, 0, 0)

  ''' <summary>指定矩形と外接矩形が接しているかどうか</summary>
  ''' <param name="rectRegion"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function ContainsRectRegion(ByRef rectRegion As SdoRectRegion) As Boolean
    ' Shorthand for the overlap test with zero line width.
    Return Me.ContainsRectRegion(rectRegion, 0)
  End Function

  ''' <summary>指定矩形と外接矩形(線幅を含む)が接しているかどうか</summary>
  ''' <param name="rectRegion"></param>
  ''' <param name="lineWidth"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function ContainsRectRegion(ByRef rectRegion As SdoRectRegion, ByVal lineWidth As Double) As Boolean
    ' This is an overlap test. It returns False only when the bounding box, grown by half the line
    ' width on every side, lies entirely left of, below, right of or above the given rectangle;
    ' touching edges still count. Example: RectRegion.X2 = 10 and lineWidth 2 give 11, so a search
    ' rectangle whose X1 is 11 still overlaps. Zero-dimension shapes always return True, and
    ' SearchOfVisible then applies their own point test. Both rectangles are read as X1 <= X2 and
    ' Y1 <= Y2.
    Dim rtn As Boolean = True
    Dim halfWidth As Double = lineWidth / 2
    If Me.ShapeDimension <> SdoShapeDimensions.次元0 Then
      If Me.RectRegion.X2 + halfWidth < rectRegion.X1 Then
        rtn = False
      ElseIf Me.RectRegion.Y2 + halfWidth < rectRegion.Y1 Then
        rtn = False
      ElseIf Me.RectRegion.X1 - halfWidth > rectRegion.X2 Then
        rtn = False
      ElseIf Me.RectRegion.Y1 - halfWidth > rectRegion.Y2 Then
        rtn = False
      End If
    End If
    Return rtn
  End Function

  ''' <summary>指定座標が外接矩形内かどうか</summary>
  ''' <param name="hitPoint"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function HitTest(ByRef hitPoint As SdoPoint) As Boolean
    ' Tests only the bounding box from the last Refresh, not the outline itself.
    Return SdoTools.PointInRect(Me.RectRegion, hitPoint)
  End Function

#End Region

#Region "複数座標"

  ''' <summary></summary>
  Public SizeLocked As Boolean = False

  ''' <summary>
  ''' 線幅の値
  ''' </summary>
  ''' <remarks></remarks>
  Protected _lineWidth As Single = 0

#End Region

#End Region

#End Region

#Region "形状"

  ''' <summary></summary>
  Public FloorLine As Double = 0

  ''' <summary></summary>
  Public Width As Double = 0

  ''' <summary></summary>
  Public Height As Double = 0

  ''' <summary>中心座標</summary>
  Public Center As New SdoPoint(0, 0)

  ''' <summary>半径</summary>
  Public Radius As Double = 0

  ''' <summary>閉じた図形かどうか</summary>
  Public Closed As Boolean = False

  ''' <summary>Function点</summary>
  Public FunctionPoints As New SdoFunctionPoints

#End Region

#Region "レイアウト"

  ''' <summary></summary>
  Public LineDraw As Boolean = True

  ''' <summary></summary>
  Public LineColor As Color = Color.Black

  ''' <summary></summary>
  Public LineStyle As DashStyle = DashStyle.Solid

  ''' <summary>印刷時の線幅</summary>
  Protected _linePrintWidth As New SdoPrintValueScaling

  ''' <summary></summary>
  Public LineWidthIsPixel As Boolean = False

  ''' <summary>線始点の形状</summary>
  Public LineStartTipPointStyleInfo As New SdoLineTipPointStyleInfo

  ''' <summary>線終点の形状</summary>
  Public LineEndTipPointStyleInfo As New SdoLineTipPointStyleInfo

  ''' <summary>線始点の接続情報</summary>
  Friend LineStartTipConnectionInfo As SdoLineTipConnectionInfo = Nothing

  ''' <summary>線終点の接続情報</summary>
  Friend LineEndTipConnectionInfo As SdoLineTipConnectionInfo = Nothing

  ''' <summary></summary>
  Public FillDraw As Boolean = False

  ''' <summary></summary>
  Public FillColor As Color = Color.FromArgb(0)

  ''' <summary>ハッチング</summary>
  Protected _hatching As New SdoHatching

  ''' <summary>線幅</summary>
  Public Overridable Property LineWidth() As Single
    Get
      ' When the print-width scaling holds a value (computed for the page's paper scale during
      ' Refresh), it overrides the stored width. The setter writes only _lineWidth, so reading
      ' back after a set can return a different number.
      Dim rtn As Single = _lineWidth
      If _linePrintWidth.IsValue Then
        rtn = _linePrintWidth.Value
      End If
      Return rtn
    End Get
    Set(ByVal value As Single)
      ' Only the raw width changes; Serialize, WriteXml and ImportAttr store this raw value, not
      ' the effective one.
      _lineWidth = value
    End Set
  End Property

  ''' <summary>印刷時の線幅</summary>
  Public ReadOnly Property LinePrintWidth() As SdoPrintValueScaling
    Get
      Return _linePrintWidth
    End Get
  End Property

  ''' <summary>ハッチング</summary>
  Public ReadOnly Property Hatching() As SdoHatching
    Get
      Return _hatching
    End Get
  End Property

#End Region

#Region "その他"

  ''' <summary></summary>
  Public MoveLocked As Boolean = False

  ''' <summary></summary>
  Public AspectLocked As Boolean = False

  ''' <summary></summary>
  Public GroupLocked As Boolean = False

  ''' <summary>親に追従しない</summary>
  Public ParentAsync As Boolean = False

  ''' <summary></summary>
  Public NonSnapFlags As SdoShapeNonSnapFlags = SdoShapeNonSnapFlags.None

  ''' <summary></summary>
  Public Tag As Object = Nothing

  ''' <summary>同じサイズが必要な場合(図枠部品など)</summary>
  Public ConstantWidth As Double = 0

#End Region

#Region "親子"

#Region "上下関係"

  '下位図形
  Public ChildShapeKeys As New SdoShapeKeyList

  '上位図形
  Protected _parentShapeKey As Integer = -1
  ''' <summary>
  ''' Reads and writes the raw key only. Unlike ParentShape, setting it does not update either
  ''' parent's ChildShapeKeys, so callers must keep both sides consistent themselves.
  ''' </summary>
  Public Property ParentShapeKey() As Integer
    Get
      Return _parentShapeKey
    End Get
    Set(ByVal value As Integer)
      Me._parentShapeKey = value
    End Set
  End Property

  ''' <summary>
  ''' 上位図形
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks>セットすると、元のParentShape.ChildShapeKeys
  ''' の操作も実施される。</remarks>
  Public Property ParentShape() As SdoShape
    Get
      ' Resolves the key through the owner; a detached shape or a dangling key yields Nothing
      ' rather than an error.
      If _ownerCollection Is Nothing OrElse _
         Not _ownerCollection.Contains(_parentShapeKey) Then
        Return Nothing
      Else
        Return _ownerCollection.Item(_parentShapeKey)
      End If
    End Get
    Set(ByVal value As SdoShape)
      ' Assigning the same parent again is ignored; assigning Nothing always runs so the old link
      ' is cleared.
      If value Is Nothing OrElse value.Key <> _parentShapeKey Then
        ' The old parent must be fetched before the key changes, because the getter looks it up
        ' from _parentShapeKey.
        Dim tmpParentShape As SdoShape = Me.ParentShape
        Me._parentShapeKey = If(value Is Nothing, -1, value.Key)
        ' Moves this shape's key from the old parent's ChildShapeKeys to the new parent's, keeping
        ' the two-way link consistent.
        Me.SetParentShape(tmpParentShape, value)
      End If
    End Set
  End Property

  ''' <summary>
  ''' 上位図形を設定する
  ''' </summary>
  ''' <param name="oldParentShape"></param>
  ''' <param name="newParentShape"></param>
  ''' <remarks></remarks>
  Protected Sub SetParentShape(ByVal oldParentShape As SdoShape, _
                               ByVal newParentShape As SdoShape)
    '旧上位図形のChildShapeKeysから削除
    If oldParentShape IsNot Nothing AndAlso _
       Me._ownerCollection.Contains(oldParentShape.Key) AndAlso _
       oldParentShape.ChildShapeKeys.Contains(Me.Key) Then
      ' Removal and addition both go through _ownerCollection, so this needs an attached shape.
      ' Each side is guarded by Contains, so parents not in the collection are left alone and a
      ' key is never added twice.
      oldParentShape.ChildShapeKeys.Remove(Me.Key)
    End If

    'ChildShapeKeysに追加
    If newParentShape IsNot Nothing AndAlso _
       Me._ownerCollection.Contains(newParentShape.Key) AndAlso _
       Not newParentShape.ChildShapeKeys.Contains(Me.Key) Then
      newParentShape.ChildShapeKeys.Add(Me.Key)
    End If
  End Sub

  ''' <summary>親追従している最上位の図形</summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function TopParent() As SdoShape
    ' Climbs while the current shape follows its parent (ParentAsync False) and has one, and stops
    ' at the first ParentAsync shape, which is itself returned. Example: C (follows) under B
    ' (ParentAsync) under A returns B. Ancestor keys are looked up without a Contains check, so
    ' every ancestor must exist in the collection.
    Dim rtn As SdoShape = Me
    While Not rtn.ParentAsync AndAlso rtn.ParentShapeKey <> -1
      rtn = Me._ownerCollection.Item(rtn._parentShapeKey)
    End While
    Return rtn
  End Function

  ''' <summary>
  ''' Key of the shape TopParent returns.
  ''' </summary>
  Public Overridable Function TopParentKey() As Integer
    Return Me.TopParent.Key
  End Function

  ''' <summary>最上位の図形</summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function TopMost() As SdoShape
    ' Unlike TopParent, ParentAsync is ignored, so this always climbs to the shape that has no
    ' parent.
    Dim rtn As SdoShape = Me
    While rtn._parentShapeKey <> -1
      rtn = Me._ownerCollection.Item(rtn._parentShapeKey)
    End While
    Return rtn
  End Function

  ''' <summary>
  ''' Key of the root found by TopMost.
  ''' </summary>
  Public Overridable Function TopMostKey() As Integer
    Return Me.TopMost.Key
  End Function

  ''' <summary>グループに属しているかどうか</summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function IsGroup() As Boolean
    ' True when the shape has a parent and either is itself a group or has a group among its
    ' ancestors. A group with no parent returns False. Example: a line inside a rectangle inside a
    ' group returns True after checking the rectangle and then the group.
    Dim rtn As Boolean = False
    If Me._parentShapeKey <> -1 Then
      If Me.ShapeType = SdoShapeTypes.グループ Then
        rtn = True
      Else
        Dim pk As Integer = Me._parentShapeKey
        Do
          If Me._ownerCollection.Item(pk).ShapeType = SdoShapeTypes.グループ Then
            rtn = True
            Exit Do
          End If
          If Me._ownerCollection.Item(pk)._parentShapeKey = -1 Then
            Exit Do
          End If
          ' Step up one level; the loop ends at a group or at a root.
          pk = Me._ownerCollection.Item(pk)._parentShapeKey
        Loop
      End If
    End If
    Return rtn
  End Function

#End Region

#End Region

#Region "線分終点への接続情報"

  ''' <summary>線分終点接続情報にこの図形が接続されている前提で
  ''' 線分終点の接続情報を削除する(この図形の削除時に使用)</summary>
  ''' <param name="tipType">始点か終点か</param>
  ''' <remarks></remarks>
  Public Sub ClearLineTipConnectedInfo(ByVal tipType As SdoLineTipConnectionInfo.TipTypes)
    ' Any value other than 始点 clears the end-tip connection.
    If tipType = SdoLineTipConnectionInfo.TipTypes.始点 Then
      Me.LineStartTipConnectionInfo = Nothing
    Else
      Me.LineEndTipConnectionInfo = Nothing
    End If
  End Sub

  ''' <summary>線分終点への接続情報を設定する
  ''' 設定する接続先のportを存在させ、Pointをportに合わせる(Shape.Point[0]又Point[count-1]をコピー及対象)</summary>
  ''' <param name="tipType">始点か終点か</param>
  ''' <remarks></remarks>
  Public Function SetLineTipConnectedInfo(ByVal tipType As SdoLineTipConnectionInfo.TipTypes, _
                                          ByVal connectedShape As SdoShape, _
                                          ByVal connectedFunctionPointIndex As Integer) As Boolean
    ' The target shape and function point index are validated first; on failure nothing changes
    ' and False is returned. On success the connection info is created or updated in place, and
    ' the first or last vertex is moved to the function point's location so the line end snaps
    ' onto the port. Vertexes must already hold at least one point. WorkDatas is not rebuilt here,
    ' so Refresh is needed before the move shows.
    Dim rtnVal As Boolean = False
    If connectedShape IsNot Nothing AndAlso _
       connectedFunctionPointIndex >= 0 AndAlso _
       connectedFunctionPointIndex < connectedShape.FunctionPoints.Count Then
      'FunctionPoint位置
      Dim fp As Belnedex.DrawingObjects.SdoPoint = connectedShape.FunctionPoints.Item(connectedFunctionPointIndex).Location
      If tipType = SdoLineTipConnectionInfo.TipTypes.始点 Then
        If Me.LineStartTipConnectionInfo Is Nothing Then
          '存在しない
          Me.LineStartTipConnectionInfo = New SdoLineTipConnectionInfo(connectedShape.Key, connectedFunctionPointIndex)
        Else
          '存在する
          Me.LineStartTipConnectionInfo.ConnectedShapeKey = connectedShape.Key
          Me.LineStartTipConnectionInfo.ConnectedFunctionPointIndex = connectedFunctionPointIndex
        End If

        '座標変換
        Me.Vertexes.Item(0) = fp
      Else
        If Me.LineEndTipConnectionInfo Is Nothing Then
          '存在しない
          Me.LineEndTipConnectionInfo = New SdoLineTipConnectionInfo(connectedShape.Key, connectedFunctionPointIndex)
        Else
          '存在する
          Me.LineEndTipConnectionInfo.ConnectedShapeKey = connectedShape.Key
          Me.LineEndTipConnectionInfo.ConnectedFunctionPointIndex = connectedFunctionPointIndex
        End If

        '座標変換
        Me.Vertexes.Item(Me.Vertexes.Count - 1) = fp
      End If
      ' True means the connection was recorded and the vertex moved.
      rtnVal = True
    End If
    Return rtnVal
  End Function

#End Region

#Region "描画"

#Region "図形描画"

  '実描画処理
  Public Sub Draw(ByVal d As SdoShapeDrawArgs)
    ' Drawing goes through the DrawShape delegate so it can be swapped per instance. It defaults
    ' to StandardDrawShape, and ImportAttr copies it to clones.
    Me.DrawShape(Me, d)
  End Sub

  Public Delegate Sub DrawShapeDelegate(ByVal shape As SdoShape, ByVal e As SdoShapeDrawArgs)
  ''' <summary>
  ''' NonSerialized, so the delegate is not part of binary-serialized state.
  ''' </summary>
  <NonSerialized()> Public DrawShape As New SdoShape.DrawShapeDelegate(AddressOf StandardDrawShape)

  ''' <summary>
  ''' 図形の描画処理
  ''' </summary>
  ''' <param name="d"></param>
  ''' <remarks></remarks>
  Public Overridable Sub StandardDrawShape(ByVal shape As SdoShape, ByVal d As SdoShapeDrawArgs)
    ' The order matters: fill first, then hatching over it, then the outline, then hole outlines,
    ' so lines end up on top. The shape parameter, not Me, is drawn, so a replaced delegate can
    ' route a shape through this routine.
    Dim s As SdoShape = shape
    With d.Device
      '安全の為

      'ハッチング(先にハッチングを描く)
      If s.Closed Then
        ' Fill and hatching share one GDI+ Region, built from WorkDatas with holes excluded. It is
        ' created lazily and disposed once at the end of this block.
        Dim fillRegion As System.Drawing.Region = Nothing

        '内側塗りつぶし
        If d.FillDraw AndAlso s.FillDraw Then
          ' Fill needs both the draw arguments and the shape to enable it; the brush colour
          ' follows CreateFillBrush's priority order.
          Dim fillBrush As System.Drawing.Brush = s.CreateFillBrush(d)
          If fillBrush IsNot Nothing Then
            fillRegion = s.CreateFillRegion(d.Device)
            If fillRegion IsNot Nothing Then
              ' An exception from FillRegion is swallowed, so hatching and the outline are still
              ' drawn.
              Try
                .Graph.FillRegion(fillBrush, fillRegion)
              Catch ex As Exception
              End Try
            End If
            ' The brush is created per call and released straight away.
            fillBrush.Dispose()
          End If
        End If

        'ハッチング
        If shape.Hatching.CanHatching Then
          ' Hatching reuses the region from the fill step when one was made; otherwise it builds
          ' its own.
          If fillRegion Is Nothing Then
            fillRegion = s.CreateFillRegion(d.Device)
          End If
          If fillRegion IsNot Nothing Then
            shape.Hatching.Draw(shape, fillRegion, d)
          End If
        End If
        ' The single region is disposed here whether fill, hatching or both used it.
        If fillRegion IsNot Nothing Then fillRegion.Dispose()
      End If

      '描画
      If s.LineDraw AndAlso s.WorkDatas.Count >= 2 Then
        ' The outline needs at least two work points; the tip styles below also read the first two
        ' and last two points.
        Dim dpen As SdoDrawPen = Nothing
        ' Closed shapes get a pen without tip styles; open lines pass their start and end tip
        ' styles to the pen.
        If s.Closed Then
          dpen = s.CreateDrawPen(d)
        Else
          'Pen
          dpen = s.CreateDrawPen(d, s.LineStartTipPointStyleInfo, s.LineEndTipPointStyleInfo)
        End If
        Dim isPolygonEdge As Boolean = False
        ' With edge drawing enabled, a pen 3 or more wide is set to width 0, and the stroke is
        ' drawn as the outline of a polygon that GetRegionOfLines builds from the line width.
        ' Example: width 5 with LineWidthEdgeDraw gives a thin outline around a band 5 wide
        ' instead of a solid stroke.
        If dpen.Pen.Width >= 3 AndAlso d.LineWidthEdgeDraw Then
          dpen.Pen.Width = 0
          isPolygonEdge = True
        End If

        If Not s.Closed Then
          '線分
          If isPolygonEdge Then
            ' Open lines are widened without closing (False); closed shapes and holes below pass
            ' True.
            Dim region As SdoRegion = SdoTools.GetRegionOfLines(s.WorkDatas, False, s.LineWidth, s.CircleDivMinCount, s.CircleDivMaxLineLength)
            .DrawLines(dpen.Pen, region.Points)
          Else
            .DrawLines(dpen.Pen, s.WorkDatas)
          End If

          '線端
          If s.LineStartTipPointStyleInfo.LineTipPointStyle IsNot Nothing Then
            ' The start tip gets points 0 and 1 and the end tip the last and second-to-last, so
            ' each tip is oriented along its end segment.
            s.LineStartTipPointStyleInfo.Draw(d, dpen.Pen, s.LineWidth, s.WorkDatas.Item(0), s.WorkDatas.Item(1))
          End If
          If s.LineEndTipPointStyleInfo.LineTipPointStyle IsNot Nothing Then
            s.LineEndTipPointStyleInfo.Draw(d, dpen.Pen, s.LineWidth, s.WorkDatas.Item(s.WorkDatas.Count - 1), s.WorkDatas.Item(s.WorkDatas.Count - 2))
          End If

        Else
          '領域
          If isPolygonEdge Then
            Dim region As SdoRegion = SdoTools.GetRegionOfLines(s.WorkDatas, True, s.LineWidth, s.CircleDivMinCount, s.CircleDivMaxLineLength)
            .DrawPolygon(dpen.Pen, region)
          Else
            ' Closed outlines are drawn with DrawLines, so the ring is closed by appending the
            ' first point when the last point differs from it.
            If s.WorkDatas.Item(0).Identical(s.WorkDatas.Item(s.WorkDatas.Count - 1)) Then
              .DrawLines(dpen.Pen, s.WorkDatas)
            Else
              Dim pc As New SdoPointCollection(s.WorkDatas)
              pc.Add(s.WorkDatas.Item(0))
              .DrawLines(dpen.Pen, pc)
            End If
          End If
        End If

        '領域(子)
        For i As Integer = 0 To s.WorkDataChildCount - 1
          ' Hole rings are always drawn closed; empty rings are skipped.
          If s.WorkDataChilds(i).Count > 0 Then
            If isPolygonEdge Then
              Dim region As SdoRegion = SdoTools.GetRegionOfLines(s.WorkDataChilds(i), True, s.LineWidth, s.CircleDivMinCount, s.CircleDivMaxLineLength)
              .DrawPolygon(dpen.Pen, region)
            Else
              Dim pc As New SdoPointCollection(s.WorkDataChilds(i))
              pc.Add(s.WorkDataChilds(i).Item(0))
              .DrawLines(dpen.Pen, pc)
            End If
          End If
        Next
        'dpen
        dpen.Dispose()
      End If
    End With
    ' Releases the local reference to the drawn shape.
    s = Nothing
  End Sub

#End Region

#Region "選択描画"

  ''' <summary>選択図形の描画</summary>
  ''' <param name="d"></param>
  ''' <remarks></remarks>
  Public Overridable Sub DrawSelection(ByVal d As SdoShapeSelectionDrawArgs)

    ' Each path is drawn twice over the same device points, first with DrawPenOfBase and then with
    ' DrawPen, giving a two-layer outline. Work coordinates are converted to device points once
    ' per path.
    With d.Device

      ' The outer outline needs at least two work points; hole rings are drawn below regardless.
      If Me.WorkDatas.Count >= 2 Then
        '仮の線(外周)
        If Not Me.Closed Then
          '線分
          Dim ps() As System.Drawing.Point = d.Device.GetDevicePoints(Me.WorkDatas)

          '座標変換
          .Graph.DrawLines(d.DrawPenOfBase, ps)
          .Graph.DrawLines(d.DrawPen, ps)
        Else
          '領域
          Dim pc As New Belnedex.DrawingObjects.SdoPointCollection(Me.WorkDatas)
          ' Closed outlines get the first point appended so the polyline closes.
          pc.Add(Me.WorkDatas.Item(0))
          Dim ps() As System.Drawing.Point = d.Device.GetDevicePoints(pc)

          '座標変換
          .Graph.DrawLines(d.DrawPenOfBase, ps)
          .Graph.DrawLines(d.DrawPen, ps)
        End If
      End If

      '図形の内側の穴の部分の選択表示
      For i As Integer = 0 To Me.WorkDataChildCount - 1
        If Me.WorkDataChilds(i).Count > 0 Then
          '領域
          Dim pc As New Belnedex.DrawingObjects.SdoPointCollection(Me.WorkDataChilds(i))
          ' Hole rings are always closed the same way.
          pc.Add(Me.WorkDataChilds(i).Item(0))
          Dim ps() As System.Drawing.Point = d.Device.GetDevicePoints(pc)

          '座標変換
          .Graph.DrawLines(d.DrawPenOfBase, ps)
          .Graph.DrawLines(d.DrawPen, ps)
        End If
      Next
    End With
  End Sub

#End Region

#Region "内側塗りつぶし処理"

  ''' <summary></summary>
  ''' <param name="d"></param>
  ''' <returns>使用後はDispose()を行うこと。</returns>
  ''' <remarks></remarks>
  Public Overridable Function CreateFillBrush(ByVal d As SdoShapeDrawArgs) As System.Drawing.Brush
    ' Colour priority: an override colour in the draw arguments first, then the layer's draw
    ' colour, then the shape's own FillColor. Emptiness is judged by SdoTools.IsColorEmpty.
    Dim brushColor As Color = Me.FillColor
    If Not SdoTools.IsColorEmpty(d.ShapeColor) Then
      brushColor = d.ShapeColor
    Else
      Dim shapeLayer As SdoLayer = Me.Layer
      If shapeLayer IsNot Nothing AndAlso Not SdoTools.IsColorEmpty(shapeLayer.DrawColor) Then
        brushColor = shapeLayer.DrawColor
      End If
    End If
    ' Monochrome conversion is applied last, so override and layer colours are greyed too.
    If d.Monochrome Then
      brushColor = SdoTools.ConvGrayScaleColor(brushColor)
    End If
    ' The caller owns the brush and must dispose it, as StandardDrawShape does.
    Return New SolidBrush(brushColor)
  End Function

#End Region

#Region "筆描画"

  ''' <summary>筆描画設定をセットアップする</summary>
  ''' <param name="d"></param>
  ''' <returns></returns>
  ''' <remarks>使用後はdpen.Dispose()を行う。</remarks>
  Public Overridable Function CreateDrawPen(ByVal d As SdoShapeDrawArgs) As SdoDrawPen
    ' All four overloads forward to SdoDrawPen.FromParam with this shape's layer and pixel-width
    ' flag. The shorter ones supply the shape's own colour, style and effective LineWidth, which
    ' may be the print width; the longer ones take those values from the caller.
    Return SdoDrawPen.FromParam(d, Me.Layer, Me.LineColor, Me.LineStyle, Me.LineWidth, Me.LineWidthIsPixel, Nothing, Nothing)
  End Function

  ''' <summary>筆描画設定をセットアップする</summary>
  ''' <param name="d"></param>
  ''' <returns></returns>
  ''' <remarks>使用後はdpen.Dispose()を行う。</remarks>
  Public Overridable Function CreateDrawPen(ByVal d As SdoShapeDrawArgs, ByVal lineStartTipPointStyleInfo As SdoLineTipPointStyleInfo, ByVal lineEndTipPointStyleInfo As SdoLineTipPointStyleInfo) As SdoDrawPen
    Return SdoDrawPen.FromParam(d, Me.Layer, Me.LineColor, Me.LineStyle, Me.LineWidth, Me.LineWidthIsPixel, lineStartTipPointStyleInfo, lineEndTipPointStyleInfo)
  End Function

  ''' <summary>筆描画設定をセットアップする(印刷時など)</summary>
  ''' <param name="d"></param>
  ''' <returns></returns>
  ''' <remarks>使用後はdpen.Dispose()を行う。</remarks>
  Public Overridable Function CreateDrawPen(ByVal d As SdoShapeDrawArgs, ByVal lineColor As System.Drawing.Color, ByVal lineStyle As System.Drawing.Drawing2D.DashStyle, ByVal lineWidth As Single) As SdoDrawPen
    Return SdoDrawPen.FromParam(d, Me.Layer, lineColor, lineStyle, lineWidth, Me.LineWidthIsPixel, Nothing, Nothing)
  End Function

  ''' <summary>筆描画設定をセットアップする</summary>
  ''' <param name="d"></param>
  ''' <returns></returns>
  ''' <remarks>使用後はdpen.Dispose()を行う。</remarks>
  Public Overridable Function CreateDrawPen(ByVal d As SdoShapeDrawArgs, ByVal lineColor As System.Drawing.Color, ByVal lineStyle As System.Drawing.Drawing2D.DashStyle, ByVal lineWidth As Single, ByVal lineStartTipPointStyleInfo As SdoLineTipPointStyleInfo, ByVal lineEndTipPointStyleInfo As SdoLineTipPointStyleInfo) As SdoDrawPen
    Return SdoDrawPen.FromParam(d, Me.Layer, lineColor, lineStyle, lineWidth, Me.LineWidthIsPixel, lineStartTipPointStyleInfo, lineEndTipPointStyleInfo)
  End Function

#End Region

#Region "Function描画"

  ''' <summary>
  ''' Function点の描画
  ''' </summary>
  ''' <param name="d"></param>
  ''' <remarks>矩形表示で線が無い場合は角をつなぐ
  ''' なにも表示されていないのは、おかしなことなので</remarks>
  Public Overridable Sub DrawFunctionPoints(ByVal d As SdoShapeDrawArgs, _
                                            Optional ByVal offsetX As Double = 0, _
                                            Optional ByVal offsetY As Double = 0)
    ' Everything is skipped when the layer exists in the collection and hides function points.
    ' _ownerCollection is used without a Nothing check, so the shape must be attached.
    If Me._ownerCollection.Layers IsNot Nothing AndAlso Me._ownerCollection.Layers.Contains(Me.LayerKey) AndAlso Not Me.Layer.FunctionPointsVisible Then Exit Sub
    Dim dv As SdoDevice = d.Device
    For i As Integer = 0 To Me.FunctionPoints.Count - 1
      Dim fp As SdoFunctionPoint = Me.FunctionPoints(i)
      If fp.IsVisible Then
        Dim loc As SdoPoint = fp.Location
        ' The offset places markers at their preview positions during a move.
        loc.Offset(offsetX, offsetY)
        If fp.Type = SdoFunctionPointTypes.ConnectPoint Then
          ' When the shared static hook on SdoFunctionPoint is set, it replaces the built-in X
          ' marker for connect points and receives the point, its index and this shape.
          If SdoFunctionPoint.DrawConnectPoint IsNot Nothing Then
            SdoFunctionPoint.DrawConnectPoint(New SdoDrawConnectPointArgs(d, loc, i, fp, Me))
          Else
            DrawConnectPoint(d, loc, i)
          End If
        Else
          ' All other point types are drawn as a filled and outlined circle.
          DrawLocationPoint(dv, d.LocationPointDrawPen, d.LocationPointFillBrash, loc)
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' Draws an X centred on the device point. The background pen goes first, one pixel larger on
  ''' each side, and the foreground pen on top, so the mark shows against any background. With
  ''' half-size h and centre (100,50), the background arms run from (99-h, 49-h) to (101+h, 51+h)
  ''' and the foreground from (100-h, 50-h) to (100+h, 50+h).
  ''' </summary>
  Protected Overridable Sub DrawConnectPoint(ByVal d As SdoShapeDrawArgs, ByVal location As SdoPoint, ByVal index As Integer)
    Dim dv As SdoDevice = d.Device
    Dim pen As System.Drawing.Pen = d.ConnectPointDrawPen
    Dim backPen As System.Drawing.Pen = d.ConnectPointBackPen
    Dim p As System.Drawing.Point = dv.GetDevicePoint(location)
    Dim l As Integer = p.X - SdoConstants.ShapeConnectPointHarfPixel
    Dim t As Integer = p.Y - SdoConstants.ShapeConnectPointHarfPixel
    Dim r As Integer = p.X + SdoConstants.ShapeConnectPointHarfPixel
    Dim b As Integer = p.Y + SdoConstants.ShapeConnectPointHarfPixel
    With dv.Graph
      .DrawLine(backPen, l - 1, t - 1, r + 1, b + 1)
      .DrawLine(backPen, l - 1, b + 1, r + 1, t - 1)
      .DrawLine(pen, l, t, r, b)
      .DrawLine(pen, l, b, r, t)
    End With
  End Sub

  ''' <summary>
  ''' Fills and then strokes a circle of size 10 at the location, so the fill sits behind the
  ''' outline.
  ''' </summary>
  Protected Overridable Sub DrawLocationPoint(ByVal device As SdoDevice, ByVal pointDrawPen As System.Drawing.Pen, ByVal backgroundFillBrash As System.Drawing.Brush, ByVal location As SdoPoint)
    With device
      '背景座標
      .FillCircle(backgroundFillBrash, location, 10)
      '座標
      .DrawCircle(pointDrawPen, location, 10)
    End With
  End Sub

#End Region

#Region "移動中の描画"

  ''' <summary>
  ''' 移動中の複数の図形の描画(コピー含)
  ''' </summary>
  ''' <param name="d"></param>
  ''' <param name="offsetX"></param>
  ''' <param name="offsetY"></param>
  ''' <remarks></remarks>
  Public Overridable Sub DrawMoving(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)
    ' The shape's own preview is drawn only when its layer is visible or unresolved. Children are
    ' always visited and each applies its own check. Function points come last so they sit above
    ' the outlines.
    If Me.Layer Is Nothing OrElse Me.Layer.Visible Then
      Me.DrawMovingMe(d, offsetX, offsetY)
    End If

    '子
    For Each childKey As Integer In Me.ChildShapeKeys
      ' Every child moves with the preview regardless of ParentAsync, matching MoveOffset's child
      ' handling.
      Me._ownerCollection.Item(childKey).DrawMoving(d, offsetX, offsetY)
    Next

    'FunctionPoint
    Me.DrawFunctionPoints(d, offsetX, offsetY)
  End Sub

  ''' <summary>
  ''' 自分の移動中の描画
  ''' </summary>
  ''' <param name="d"></param>
  ''' <param name="offsetX"></param>
  ''' <param name="offsetY"></param>
  ''' <remarks></remarks>
  Protected Overridable Sub DrawMovingMe(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)
    ' Draws straight segments between work points shifted by the offset, without changing any
    ' geometry. Open outlines get Count-1 segments and closed ones add the closing segment; hole
    ' rings are always closed.
    Dim dv As SdoDevice = d.Device
    '作業用座標配列が存在する場合
    If Me.WorkDatas.Count > 0 Then
      '外周配列
      With Me.WorkDatas
        ' With a single work point this loop runs zero times and only the closing segment, if any,
        ' is drawn.
        For i As Integer = 0 To .Count - 2
          dv.DrawLine(d.DrawPen, .Item(i).X + offsetX, .Item(i).Y + offsetY _
                               , .Item(i + 1).X + offsetX, .Item(i + 1).Y + offsetY)
        Next
      End With
      If Me.Closed Then
        With Me.WorkDatas
          dv.DrawLine(d.DrawPen, .Item(.Count - 1).X + offsetX, .Item(.Count - 1).Y + offsetY _
                               , .Item(0).X + offsetX, .Item(0).Y + offsetY)
        End With
      End If
    End If

    '作業用座標配列(子)
    For i As Integer = 0 To Me.WorkDataChildCount - 1
      ' Empty hole rings are skipped; others always get their closing segment.
      If Me.WorkDataChilds(i).Count > 0 Then
        With Me.WorkDataChilds(i)
          For j As Integer = 0 To .Count - 2
            dv.DrawLine(d.DrawPen, .Item(j).X + offsetX, .Item(j).Y + offsetY _
                                 , .Item(j + 1).X + offsetX, .Item(j + 1).Y + offsetY)
          Next
          dv.DrawLine(d.DrawPen, .Item(.Count - 1).X + offsetX, .Item(.Count - 1).Y + offsetY _
                               , .Item(0).X + offsetX, .Item(0).Y + offsetY)
        End With
      End If
    Next
  End Sub

  ''' <summary>
  ''' 矩形タイプの移動中の描画
  ''' </summary>
  ''' <param name="d"></param>
  ''' <param name="offsetX"></param>
  ''' <param name="offsetY"></param>
  ''' <remarks>四角形は回転に対応しているため、作業領域の座標をずらして描画</remarks>
  Protected Overridable Sub DrawMovingRectType(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)
    ' Unrotated boxes are drawn from the left-bottom corner plus Width and Height, without using
    ' work points. Example: left-bottom (0,0), size 10 by 5, offset (2,3) draws from (2,3) to
    ' (12,8). Rotated boxes shift a clone of the work points instead and close the ring.
    With d.Device
      If Me._angleRadians = 0 Then
        '回転していない
        Dim p1 As SdoPoint = Me.GetLeftBottomPoint
        Dim p11 As SdoPoint = New SdoPoint(p1.X + offsetX, p1.Y + offsetY)
        Dim p2 As New SdoPoint(p1.X + Me.Width + offsetX, p1.Y + Me.Height + offsetY)
        .DrawRectangle(d.DrawPen, p11, p2)
      Else
        ' The offset is applied to the clone, not to WorkDatas itself.
        Dim wd As SdoPointCollection = Me.WorkDatas.Clone
        For i As Integer = 0 To wd.Count - 1
          wd.Item(i).Offset(offsetX, offsetY)
        Next
        ' Repeats the first corner so DrawLines closes the rectangle.
        wd.Add(wd.Item(0))
        .DrawLines(d.DrawPen, wd)
      End If
    End With
  End Sub

#End Region

#Region "編集ハンドル移動中の描画"

  ''' <summary>
  ''' 編集ハンドル移動中の図形の描画
  ''' </summary>
  ''' <param name="d"></param>
  ''' <param name="editHandle"></param>
  ''' <param name="offsetX"></param>
  ''' <param name="offsetY"></param>
  ''' <remarks></remarks>
  Public MustOverride Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)

  ''' <summary>
  ''' 編集ハンドル移動中の描画
  ''' </summary>
  ''' <param name="d"></param>
  ''' <param name="editHandle"></param>
  ''' <param name="offsetX"></param>
  ''' <param name="offsetY"></param>
  ''' <remarks></remarks>
  Public Overridable Sub DrawEditHandleMovingOfRectType(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
    ' A move handle only previews translation. Any other handle edits a temporary copy of this
    ' shape and draws the result, so the real shape is untouched until the drag is committed.
    If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
      Me.DrawMoving(d, offsetX, offsetY)
      Exit Sub
    End If

    '編集ハンドル移動モードによる影響範囲を判定する必要がある為、新たなコレクションを作成し対象図形のみをオフセットした後描画する
    Dim targetShapes As New SdoShapeCollection(Me.Page)
    ' The edited copy is reached below through First, so the copy of this shape must be the
    ' collection's first item.
    targetShapes.AddShapeCopy(Me, Nothing, Nothing, True)
    ' Applies the drag to the copy with the same rules the real edit uses, then rebuilds the
    ' copies' work points.
    targetShapes.First.MoveHandleOffset(editHandle, offsetX, offsetY)
    targetShapes.RefreshAll()

    For Each shape As SdoShape In targetShapes
      Dim shapeLayer As SdoLayer = shape.Layer
      ' Background-layer copies are drawn in this first pass and the others in the second, so
      ' background shapes end up underneath. Only copies whose view rectangle touches the device's
      ' visible world rectangle are drawn, and the copy's Layer must resolve.
      If shapeLayer.Background AndAlso shapeLayer.Visible AndAlso shape.ViewRectRegion.IsContact(d.Device.ViewWorldRectRegion) Then
        'Backgroundレイヤーで表示
        Select Case shape.ShapeType
          ' Text, image and group copies get the outline preview; other types are drawn fully.
          Case SdoShapeTypes.テキスト, SdoShapeTypes.イメージ, SdoShapeTypes.グループ
            Call shape.DrawMovingMe(d, 0, 0)
          Case Else
            shape.Draw(d)
        End Select
      End If
    Next

    For Each shape As SdoShape In targetShapes
      Dim shapeLayer As SdoLayer = shape.Layer
      If Not shapeLayer.Background AndAlso shapeLayer.Visible AndAlso shape.ViewRectRegion.IsContact(d.Device.ViewWorldRectRegion) Then
        'Backgroundレイヤー以外で表示
        Select Case shape.ShapeType
          Case SdoShapeTypes.テキスト, SdoShapeTypes.イメージ, SdoShapeTypes.グループ
            Call shape.DrawMovingMe(d, 0, 0)
          Case Else
            shape.Draw(d)
        End Select
      End If
    Next
    ' The copied items and then the temporary collection itself are disposed once drawing is done.
    targetShapes.DisposeItems()
    targetShapes.Dispose()
  End Sub

#End Region

#Region "対象図形(塗寄り)取得"

  ''' <summary>
  ''' 対象図形(塗寄り)の取得
  ''' </summary>
  ''' <param name="editHandle"></param>
  ''' <param name="offsetX"></param>
  ''' <param name="offsetY"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function GetEditHandleMovedValuesOfRectType( _
                                         ByRef editHandle As SdoShapeEditHandle, _
                                         ByVal offsetX As Double, ByVal offsetY As Double _
                                         ) As SdoRectangleShape.EditHandleMovedValues
    ' Works in the shape's unrotated frame. The dragged handle position is rotated back by
    ' -AngleRadians about the pin, the box is rebuilt from the left-bottom point and Width/Height,
    ' the dragged edges are replaced, and fp records the opposite edge midpoint or corner that
    ' stays fixed. The results are rotated forward again. Example: unrotated box (0,0)-(10,6),
    ' dragging 右上 to (12,8) gives (0,0)-(12,8), fixed point (0,0), Width 12, Height 8.
    Dim rtn As New SdoRectangleShape.EditHandleMovedValues
    Dim shape As SdoShape = Me
    '-----------------
    '四隅の座標を算出(未変形)
    '-----------------
    '移動座標
    Dim p As New SdoPoint(editHandle.Point.X + offsetX, editHandle.Point.Y + offsetY)
    '回転
    p.Rotation(shape.Pin, -shape.AngleRadians)

    '-----------------
    '四隅が算出できた(角度の向き無し)
    '-----------------
    '長方形範囲を取得(値が正常)
    Dim bp As SdoPoint = shape.GetLeftBottomPoint
    ' X1/Y1 are the left/bottom edges and X2/Y2 the right/top, following GetLeftBottomPoint's
    ' convention that Y grows upward.
    Dim rr As New SdoRectRegion(bp.X, bp.Y, bp.X + shape.Width, bp.Y + shape.Height)
    '固定座標
    Dim fp As New SdoPoint
    '移動座標をもとに変化をかける
    Dim targetPin As SdoPoint
    ' Each handle replaces only the edges it owns. Middle handles change one coordinate and fix
    ' the midpoint of the opposite edge; corner handles fix the diagonal corner.
    Select Case editHandle.HandleType
      Case SdoShapeEditHandleTypes.左下
        rr.X1 = p.X
        rr.Y1 = p.Y
        fp.X = rr.X2
        fp.Y = rr.Y2
      Case SdoShapeEditHandleTypes.左中
        rr.X1 = p.X
        fp.X = rr.X2
        fp.Y = (rr.Y1 + rr.Y2) / 2
      Case SdoShapeEditHandleTypes.左上
        rr.X1 = p.X
        rr.Y2 = p.Y
        fp.X = rr.X2
        fp.Y = rr.Y1
      Case SdoShapeEditHandleTypes.上中
        rr.Y2 = p.Y
        fp.X = (rr.X1 + rr.X2) / 2
        fp.Y = rr.Y1
      Case SdoShapeEditHandleTypes.右上
        rr.X2 = p.X
        rr.Y2 = p.Y
        fp.X = rr.X1
        fp.Y = rr.Y1
      Case SdoShapeEditHandleTypes.右中
        rr.X2 = p.X
        fp.X = rr.X1
        fp.Y = (rr.Y1 + rr.Y2) / 2
      Case SdoShapeEditHandleTypes.右下
        rr.X2 = p.X
        rr.Y1 = p.Y
        fp.X = rr.X1
        fp.Y = rr.Y2
      Case SdoShapeEditHandleTypes.下中
        rr.Y1 = p.Y
        fp.X = (rr.X1 + rr.X2) / 2
        fp.Y = rr.Y2
    End Select
    '縦横比一定
    If shape.AspectLocked Then
      ' Edge handles recompute the other dimension from the original ratio and keep it centred on
      ' the current middle. Example: original 10 by 5, dragging 右中 so the width becomes 20 gives
      ' height 10 around the old middle Y. A zero width or height leaves the box unadjusted.
      ' Corner handles ask GetAspectLockedCornerPoint for a corner that keeps the ratio, given the
      ' fixed corner and the drag point.
      Select Case editHandle.HandleType
        Case SdoShapeEditHandleTypes.左中, SdoShapeEditHandleTypes.右中
          If shape.Width <> 0 Then
            Dim h As Double = rr.Width * shape.Height / shape.Width
            Dim cy As Double = (rr.Y1 + rr.Y2) / 2
            rr.Y1 = cy - h / 2
            rr.Y2 = cy + h / 2
          End If
        Case SdoShapeEditHandleTypes.上中, SdoShapeEditHandleTypes.下中
          If shape.Height <> 0 Then
            Dim w As Double = rr.Height * shape.Width / shape.Height
            Dim cx As Double = (rr.X1 + rr.X2) / 2
            rr.X1 = cx - w / 2
            rr.X2 = cx + w / 2
          End If
        Case SdoShapeEditHandleTypes.左下
          targetPin = SdoRectangleShape.GetAspectLockedCornerPoint(shape.Width, shape.Height, fp, p)
          rr.X1 = targetPin.X
          rr.Y1 = targetPin.Y
        Case SdoShapeEditHandleTypes.左上
          targetPin = SdoRectangleShape.GetAspectLockedCornerPoint(shape.Width, shape.Height, fp, p)
          rr.X1 = targetPin.X
          rr.Y2 = targetPin.Y
        Case SdoShapeEditHandleTypes.右上
          targetPin = SdoRectangleShape.GetAspectLockedCornerPoint(shape.Width, shape.Height, fp, p)
          rr.X2 = targetPin.X
          rr.Y2 = targetPin.Y
        Case SdoShapeEditHandleTypes.右下
          targetPin = SdoRectangleShape.GetAspectLockedCornerPoint(shape.Width, shape.Height, fp, p)
          rr.X2 = targetPin.X
          rr.Y1 = targetPin.Y
      End Select
    End If
    ' The box is normalised after the edits and before width, height and the pin are read from it,
    ' covering handles dragged past the opposite edge.
    rr.Optimize()
    '-----------
    'pinを設定
    '-----------
    Dim newPin As New SdoPoint(0, 0)
    ' The new pin sits at the same anchor of the resized box as the current PinType:
    ' left/centre/right for X here, then top (Y2), middle or bottom (Y1) for Y.
    Select Case shape.PinType
      Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
        newPin.X = rr.X1
      Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
        newPin.X = (rr.X1 + rr.X2) / 2
      Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
        newPin.X = rr.X2
    End Select
    Select Case shape.PinType
      Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
        newPin.Y = rr.Y2
      Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
        newPin.Y = (rr.Y1 + rr.Y2) / 2
      Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
        newPin.Y = rr.Y1
    End Select
    '-----------------
    '戻り値に設定
    '-----------------
    rtn.Width = rr.Width
    ' Width and Height come from the normalised box, so they match the edges used for the pin.
    rtn.Height = rr.Height
    rtn.Pin = newPin
    ' Pin, fixed point and outline are rotated back into world coordinates about the old pin, so
    ' the preview lines up with the rotated shape.
    rtn.Pin.Rotation(shape.Pin, shape.AngleRadians)
    rtn.FixedPoint = New SdoPoint(fp)
    rtn.FixedPoint.Rotation(shape.Pin, shape.AngleRadians)
    ' The outline is rebuilt from scratch as a closed five-point ring: left-bottom, left-top,
    ' right-top, right-bottom, left-bottom.
    rtn.Points.Clear()
    rtn.Points.Add(rr.X1, rr.Y1)
    rtn.Points.Add(rr.X1, rr.Y2)
    rtn.Points.Add(rr.X2, rr.Y2)
    rtn.Points.Add(rr.X2, rr.Y1)
    rtn.Points.Add(rr.X1, rr.Y1)
    rtn.Points.Rotation(shape.Pin, shape.AngleRadians)
    Return rtn
  End Function

#End Region

#Region "VP描画範囲設定"

  ''' <summary>VP描画範囲の生成</summary>
  ''' <param name="device"></param>
  ''' <returns>複雑な図形などの場合に作成失敗でNothingが返ることがある</returns>
  ''' <remarks></remarks>
  Public Overridable Function CreateFillRegion(ByVal device As Belnedex.DrawingObjects.SdoDevice) As System.Drawing.Region
    'パス全体
    Dim rtnRegion As System.Drawing.Region = Nothing
    ' Only closed shapes produce a region. The outer ring needs at least three device points; it
    ' is turned into a GDI+ Region and each hole ring with three or more points is excluded from
    ' it. Otherwise Nothing is returned. The caller owns the Region, and each GraphicsPath is
    ' disposed as soon as it has been consumed.
    If Me.Closed Then
      'VP描画座標に変換
      Dim ps() As System.Drawing.Point = device.GetDevicePoints(Me.WorkDatas)
      If ps IsNot Nothing AndAlso ps.Length >= 3 Then
        Dim gp As New System.Drawing.Drawing2D.GraphicsPath
        gp.AddPolygon(ps)
        rtnRegion = New System.Drawing.Region(gp)
        gp.Dispose()

        '子(穴の部分)
        For i As Integer = 0 To Me.WorkDataChildCount - 1
          'VP描画座標に変換
          Dim cps() As System.Drawing.Point = device.GetDevicePoints(Me.WorkDataChilds(i))
          ' Hole rings with fewer than three device points are ignored rather than excluded.
          If cps IsNot Nothing AndAlso cps.Length >= 3 Then
            Dim gpChild As New System.Drawing.Drawing2D.GraphicsPath
            gpChild.AddPolygon(cps)

            '除外
            rtnRegion.Exclude(gpChild)

            gpChild.Dispose()
          End If
        Next
      End If
    End If
    Return rtnRegion
  End Function

#End Region

#End Region

#Region "原点"

  ''' <summary></summary>
  Public Overridable Property Pin() As SdoPoint
    Get
      ' The pin is the anchor every 2-D box is positioned and rotated about.
      Return _pin
    End Get
    Set(ByVal value As SdoPoint)
      ' A different point translates the whole shape (children, vertexes, function points) by the
      ' difference through MoveOffset, and then the value is stored; an equal point is ignored.
      ' For 2-D shapes MoveOffset already shifts _pin, and the assignment then replaces it with
      ' the given value.
      If value.X <> _pin.X OrElse _
         value.Y <> _pin.Y Then
        MoveOffset(value.X - _pin.X, value.Y - _pin.Y)
        _pin = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' シフトも含めた状態にする
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Overridable WriteOnly Property PinDirect() As SdoPoint
    Set(ByVal value As SdoPoint)
      ' Replaces the pin without moving anything else, so geometry kept relative to the pin shifts
      ' with it.
      _pin = value
    End Set
  End Property

  ''' <summary>
  ''' 設定したいPinTypeにおける移動量を取得する
  ''' </summary><remarks></remarks>
  Public Overridable Function GetPinOffset(ByVal pinType As SdoShapePinTypes) As SdoPoint
    ' Returns the vector from the current pin anchor to the requested anchor on the same box, in
    ' world coordinates, with Y growing upward. The X part depends on the left/centre/right column
    ' of both types and the Y part on top/middle/bottom. Example: current CenterMiddle, target
    ' RightTop, Width 10, Height 4 gives (5, 2). Points, lines and arcs always return (0,0).
    Dim rtn As New SdoPoint(0, 0)
    ' Zero-dimension shapes have no box to anchor on.
    If Me.ShapeDimension = SdoShapeDimensions.次元0 Then
      '点は対象外
      Return rtn
    End If
    Select Case Me.ShapeType
      ' Lines and arcs are positioned by their vertexes, so anchor changes do not apply to them.
      Case SdoShapeTypes.線分, SdoShapeTypes.円弧
        'それらは、対象外
        Return rtn
      Case Else
        'X方向
        Select Case Me._pinType
          ' Current anchor on the right: moving to the centre or to the left means going back by
          ' half or all of the width.
          Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
            Select Case pinType
              Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
                rtn.X = 0
              Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
                rtn.X = -Me.Width / 2
              Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
                rtn.X = -Me.Width
            End Select
          Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
            Select Case pinType
              Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
                rtn.X = Me.Width / 2
              Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
                rtn.X = 0
              Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
                rtn.X = -Me.Width / 2
            End Select
          Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
            Select Case pinType
              Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
                rtn.X = Me.Width
              Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
                rtn.X = Me.Width / 2
              Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
                rtn.X = 0
            End Select
        End Select
        'Y方向
        Select Case Me._pinType
          ' Current anchor on top: moving to the middle or to the bottom means going down, because
          ' Y grows upward.
          Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
            Select Case pinType
              Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                rtn.Y = 0
              Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
                rtn.Y = -Me.Height / 2
              Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
                rtn.Y = -Me.Height
            End Select
          Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
            Select Case pinType
              Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                rtn.Y = Me.Height / 2
              Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
                rtn.Y = 0
              Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
                rtn.Y = -Me.Height / 2
            End Select
          Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
            Select Case pinType
              Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                rtn.Y = Me.Height
              Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
                rtn.Y = Me.Height / 2
              Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
                rtn.Y = 0
            End Select
        End Select
        ' The vector is rotated about the origin, not the pin, because it is an offset rather than
        ' a position.
        If Me._angleRadians <> 0 Then
          rtn = SdoTools.GetRotationPoint(rtn, New SdoPoint(0, 0), Me._angleRadians)
        End If
    End Select
    Return rtn
  End Function

  ''' <summary>
  ''' 自図形におけるPinType少と距離を返す
  ''' </summary>
  ''' <param name="pinType"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetPinTypeRelativeLocation(ByVal pinType As SdoShapePinTypes) As SdoPoint
    ' Unlike GetPinOffset this does not depend on the current pin type. X is the distance of the
    ' requested anchor from the right edge (Width, Width/2 or 0) and Y its distance from the
    ' bottom edge (Height, Height/2 or 0). Example: LeftTop on a 10 by 4 box gives (10, 4) before
    ' rotation. Points, lines and arcs return (0,0).
    Dim rtn As New SdoPoint(0, 0)
    If Me.ShapeDimension() = SdoShapeDimensions.次元0 Then
      '点は対象外
      Return rtn
    End If
    Select Case Me.ShapeType()
      Case SdoShapeTypes.線分, SdoShapeTypes.円弧
        'それらは、対象外
        Return rtn
      Case Else
        'X方向
        Select Case pinType
          Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
            rtn.X = 0
          Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
            rtn.X = Me.Width / 2
          Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
            rtn.X = Me.Width
        End Select
        'Y方向
        Select Case pinType
          Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
            rtn.Y = Me.Height
          Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
            rtn.Y = Me.Height / 2
          Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
            rtn.Y = 0
        End Select
        ' As in GetPinOffset, the vector is rotated about the origin by the shape angle.
        If Me._angleRadians <> 0 Then
          rtn = SdoTools.GetRotationPoint(rtn, New SdoPoint(0, 0), Me._angleRadians)
        End If
    End Select
    Return rtn
  End Function

#Region "原点種別"

  'Shapeの原点
  Protected _pin As New SdoPoint(0, 0)

  'Shapeの原点種別
  Protected _pinType As SdoShapePinTypes = SdoShapePinTypes.CenterMiddle

  '配置位置
  Protected _pinLocation As New SdoPoint(0, 0)

  ''' <summary>
  ''' Moves _pin by the offset to the requested anchor and switches the type, leaving vertexes and
  ''' children alone, so a 2-D box stays where it was. When the offset is zero (same anchor, a shape
  ''' GetPinOffset ignores, or a box too small for the offset to be non-zero), the type is not
  ''' changed either.
  ''' </summary>
  Public Overridable Sub SetPinAndPinType(ByVal pinType As SdoShapePinTypes)
    Dim offset As SdoPoint = Me.GetPinOffset(pinType)
    If Not offset.Identical(0, 0) Then
      Me._pinType = pinType
      Me._pin.Offset(offset.X, offset.Y)
    End If
  End Sub

  ''' <summary>
  ''' Unlike SetPinAndPinType, this keeps _pin where it is and shifts the geometry instead, so the
  ''' shape moves so that the new anchor lands on the old pin.
  ''' </summary>
  Public Overridable Property PinType() As SdoShapePinTypes
    Get
      Return _pinType
    End Get
    Set(ByVal value As SdoShapePinTypes)
      ' Setting the current type is a no-op.
      If value = _pinType Then Exit Property

      'PinTypeに従った移動量を取得する
      Dim offset As SdoPoint = Me.GetPinOffset(value)
      ' Example: Width 10, CenterMiddle to LeftMiddle gives offset (-5,0), negated to (+5,0); the
      ' vertexes move right and the left edge lands on the unchanged pin. When the offset is zero
      ' only the type is stored.
      If Not offset.Identical(0, 0) Then
        'xy反転
        offset.X = -offset.X
        offset.Y = -offset.Y
        '外周配列
        For i As Integer = 0 To Me.Vertexes.Count - 1
          ' Source vertexes and hole vertexes are shifted; WorkDatas is rebuilt only on the next
          ' Refresh.
          Me.Vertexes.Item(i).Offset(offset)
        Next
        '穴配列
        For i As Integer = 0 To Me.VertexesChildCount - 1
          With Me.VertexesChilds(i)
            For j As Integer = 0 To .Count - 1
              .Item(j).Offset(offset)
            Next
          End With
        Next
        '子へ伝播
        For Each childKey As Integer In Me.ChildShapeKeys
          ' Children are moved rather than re-anchored, keeping their place relative to this
          ' shape, and refreshed straight away.
          With Me._ownerCollection.Item(childKey)
            .MoveOffset(offset.X, offset.Y)
            .Refresh()
          End With
        Next
        'FunctionPoint
        For i As Integer = 0 To Me.FunctionPoints.Count - 1
          'ここで行く場合は明らかにFunctionPointがPinのところにあるとき
          Me.FunctionPoints(i).Location.Offset(offset)
        Next
      End If

      ' The type is stored even when no geometry moved.
      Me._pinType = value
    End Set
  End Property

  ''' <summary>
  ''' シフトも含めた状態にする
  ''' </summary>
  ''' <value></value>
  ''' <remarks></remarks>
  Public Overridable WriteOnly Property PinTypeDirect() As SdoShapePinTypes
    Set(ByVal value As SdoShapePinTypes)
      ' Changes only the anchor label; for 2-D shapes this moves where GetLeftBottomPoint places
      ' the box.
      _pinType = value
    End Set
  End Property

#End Region

#End Region

#Region "外周"

  ''' <summary>外周座標の配列</summary>
  Public Vertexes As New SdoPointCollection(0)

  ''' <summary></summary>
  Public VertexCornerType As SdoVertexCornerTypes = SdoVertexCornerTypes.角

  ''' <summary></summary>
  Public VertexCornerRadius As Single = 0

  ''' <summary>VertexesChilds複数と、VertexesChildCountを削除。
  ''' Vertexesに、VertexesChilds[0]の座標群も入っているが未だ使用している。全て Vertexes のみに統一した時に大きく削除する。</summary>
  ''' <remarks></remarks>
  Public VertexesChilds() As SdoPointCollection = {}
  ''' <summary>
  ''' Number of hole rings in use. The move, rotate, scale, reverse and serialize code loop over
  ''' this count rather than VertexesChilds.Length, so the two must agree.
  ''' </summary>
  Public VertexesChildCount As Integer = 0

#End Region

#Region "作業用座標配列"

  ''' <summary>外周と穴の座標の配列</summary>
  <NonSerialized()> Public WorkDatas As New SdoPointCollection(0)
  ''' <summary>
  ''' Hole rings of the work geometry, built and rotated during Refresh; WorkDataChildCount says how
  ''' many entries are in use.
  ''' </summary>
  <NonSerialized()> Public WorkDataChilds() As SdoPointCollection = {}
  <NonSerialized()> Public WorkDataChildCount As Integer = 0

  ''' <summary>
  ''' Resets the work geometry to empty. ReDim to -1 leaves a zero-length array rather than Nothing,
  ''' so the loops over WorkDataChilds still work.
  ''' </summary>
  Protected Overridable Sub ClearWorkDatas()
    Me.WorkDatas.Clear()
    ReDim WorkDataChilds(-1)
    Me.WorkDataChildCount = 0
  End Sub

  ''' <summary>矩形範囲の左下座標を取得</summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function GetLeftBottomPoint() As SdoPoint
    ' Left-bottom corner of the unrotated box. 2-D shapes derive it from the pin and pin type with
    ' Y growing upward. Example: pin (10,10), CenterMiddle, 4 by 2 gives (8,9). 1-D shapes take
    ' the low corner of the vertexes' bounding box, and 0-D shapes return Center.
    Dim rtn As SdoPoint
    '原点に対しての左下座標

    Select Case Me.ShapeDimension
      Case SdoShapeDimensions.次元2
        Select Case Me._pinType
          Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
            rtn.X = Me._pin.X
          Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
            rtn.X = Me._pin.X - Me.Width / 2
          Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
            rtn.X = Me._pin.X - Me.Width
        End Select
        Select Case Me._pinType
          Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
            rtn.Y = Me._pin.Y - Me.Height
          Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
            rtn.Y = Me._pin.Y - Me.Height / 2
          Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
            rtn.Y = Me._pin.Y
        End Select
      Case SdoShapeDimensions.次元1
        Dim bp As SdoRectRegion = Vertexes.GetRectRegion
        rtn = bp.ToPoint1
      Case SdoShapeDimensions.次元0
        rtn = Me.Center
    End Select
    Return rtn
  End Function

#End Region

#Region "Z順"

  ''' <summary>
  ''' 選択状態にする
  ''' </summary>
  ''' <remarks></remarks>
  Public Overridable Sub [Select]()
    '操作対象の選択
    If Me._parentShapeKey = -1 Then
      ' A child is never selected alone: selection starts from its top-most ancestor, so the whole
      ' tree is selected.
      Me.SelectSub(Me)
    Else
      Me.SelectSub(Me.TopMost)
    End If
  End Sub

  ''' <summary>
  ''' 選択状態にする
  ''' </summary>
  ''' <remarks></remarks>
  Protected Overridable Sub SelectSub(ByVal shape As SdoShape)
    ' Adds the shape when it is a root or detached from its parent (ParentAsync), then recurses
    ' into every child. Children that follow their parent are visited but not added themselves.
    ' Contains prevents duplicates.
    If Not shape.Selection.Contains(shape.Key) Then
      If shape._parentShapeKey = -1 OrElse shape.ParentAsync Then
        shape.Selection.Add(shape)
      End If
    End If
    For i As Integer = 0 To shape.ChildShapeKeys.Count - 1
      shape.SelectSub(Me._ownerCollection.Item(shape.ChildShapeKeys.Item(i)))
    Next
  End Sub

  ''' <summary>
  ''' 表示順を変更する
  ''' </summary>
  ''' <param name="position">0の場合は最背面、それ以外は最前面</param>
  ''' <remarks></remarks>
  Public Overridable Sub ZOrder(Optional ByVal position As Integer = 0)
    ' Position 0 sends this shape back first and then each child in order. Any other value brings
    ' the children forward in reverse order and this shape last. Recursion carries the same rule
    ' down to grandchildren.
    If position = 0 Then
      Me._ownerCollection.SetOrderBack(Me, Nothing)
      For i As Integer = 0 To Me.ChildShapeKeys.Count - 1
        Me._ownerCollection.Item(Me.ChildShapeKeys.Item(i)).ZOrder(position)
      Next
    Else
      For i As Integer = Me.ChildShapeKeys.Count - 1 To 0 Step -1
        Me._ownerCollection.Item(Me.ChildShapeKeys.Item(i)).ZOrder(position)
      Next
      Me._ownerCollection.SetOrderFront(Me, Nothing)
    End If
  End Sub

#End Region

#Region "回転"

  ''' <summary>
  ''' 指定座標を中心に相対角度だけ回転する
  ''' </summary>
  ''' <param name="rotationCenter">回転の中心</param>
  ''' <param name="relativeAngleRadians">相対角度(単位：rad)</param>
  ''' <remarks></remarks>
  Friend Overridable Sub RotationRelative(ByVal rotationCenter As SdoPoint, ByVal relativeAngleRadians As Double)
    '子の回転
    For Each childKey As Integer In Me.ChildShapeKeys
      ' Children that follow their parent are rotated first about the same centre and refreshed.
      ' ParentAsync children keep their own placement.
      With Me._ownerCollection.Item(childKey)
        If Not .ParentAsync Then
          .RotationRelative(rotationCenter, relativeAngleRadians)
          .Refresh()
        End If
      End With
    Next

    ' 0-D shapes rotate pin and Center. 2-D boxes rotate the pin and add the angle. Other shapes
    ' rotate every vertex and hole vertex, plus Center for arcs and circles. Function points
    ' always rotate.
    Select Case Me.ShapeDimension
      Case SdoShapeDimensions.次元0
        Me._pin = SdoTools.GetRotationPoint(Me._pin, rotationCenter, relativeAngleRadians)
        Me.Center = SdoTools.GetRotationPoint(Me.Center, rotationCenter, relativeAngleRadians)
      Case SdoShapeDimensions.次元2
        ' A 2-D box with zero width and height is skipped entirely, leaving its pin and angle
        ' unchanged.
        If Not (Me.Width = 0 AndAlso Me.Height = 0) Then
          Me._pin = SdoTools.GetRotationPoint(Me._pin, rotationCenter, relativeAngleRadians)
          ' A ParentAsync box keeps its own angle while its pin still orbits the centre.
          If Not Me.ParentAsync Then
            ' The sum is normalised and the degree copy is kept in step, since both _angle and
            ' _angleRadians are read elsewhere.
            Me._angleRadians = SdoMath.RepairRadians(Me._angleRadians + relativeAngleRadians)
            Me._angle = SdoMath.Degrees(Me._angleRadians)
          End If
        End If
      Case Else
        Me._pin = SdoTools.GetRotationPoint(Me._pin, rotationCenter, relativeAngleRadians)
        For i As Integer = 0 To Me.Vertexes.Count - 1
          Me.Vertexes.Item(i) = SdoTools.GetRotationPoint(Me.Vertexes.Item(i), rotationCenter, relativeAngleRadians)
        Next
        For i As Integer = 0 To Me.VertexesChildCount - 1
          For j As Integer = 0 To Me.VertexesChilds(i).Count - 1
            Me.VertexesChilds(i).Item(j) = SdoTools.GetRotationPoint(Me.VertexesChilds(i).Item(j), rotationCenter, relativeAngleRadians)
          Next
        Next
        ' Arcs and circles also keep Center in their definition, so it must turn with the
        ' vertexes.
        If Me.ShapeType = SdoShapeTypes.円弧 OrElse Me.ShapeType = SdoShapeTypes.円 Then
          Me.Center = SdoTools.GetRotationPoint(Me.Center, rotationCenter, relativeAngleRadians)
        End If
    End Select

    'FunctionPoint
    For i As Integer = 0 To Me.FunctionPoints.Count - 1
      Me.FunctionPoints(i).Location = SdoTools.GetRotationPoint(Me.FunctionPoints(i).Location, rotationCenter, relativeAngleRadians)
    Next
  End Sub

#End Region

#Region "移動"

  ''' <summary></summary>
  ''' <param name="offset"></param>
  Public Sub MoveOffset(ByVal offset As SdoPoint)
    ' The overloads without isChildMove always move children too.
    Me.MoveOffset(offset.X, offset.Y, True)
  End Sub

  ''' <summary></summary>
  ''' <param name="offsetX"></param>
  ''' <param name="offsetY"></param>
  Public Sub MoveOffset(ByVal offsetX As Double, ByVal offsetY As Double)
    Me.MoveOffset(offsetX, offsetY, True)
  End Sub

  ''' <summary></summary>
  ''' <param name="offset"></param>
  Public Sub MoveOffset(ByVal offset As SdoPoint, ByVal isChildMove As Boolean)
    Me.MoveOffset(offset.X, offset.Y, isChildMove)
  End Sub

  ''' <summary>
  ''' X,Y平行移動
  ''' </summary>
  ''' <param name="offsetX"></param>
  ''' <param name="offsetY"></param>
  Public Overridable Sub MoveOffset(ByVal offsetX As Double, ByVal offsetY As Double, ByVal isChildMove As Boolean)

    '子の移動
    If isChildMove Then
      ' Every child is moved and refreshed here, regardless of ParentAsync, so the whole subtree
      ' shifts. This shape itself is not refreshed; the caller must do that.
      For Each childKey As Integer In Me.ChildShapeKeys
        With Me._ownerCollection.Item(childKey)
          .MoveOffset(offsetX, offsetY)
          .Refresh()
        End With
      Next
    End If

    ' What moves depends on where the dimension keeps its position: 0-D moves Center, and 2-D
    ' moves only the pin, since the box is derived from pin, pin type, size and angle.
    Select Case Me.ShapeDimension
      Case SdoShapeDimensions.次元0
        Me.Center.X += offsetX
        Me.Center.Y += offsetY
      Case SdoShapeDimensions.次元2
        Me._pin.X += offsetX
        Me._pin.Y += offsetY
        '角度は移動しない
      Case Else
        ' 1-D shapes move their vertexes and holes; 領域 also carries a pin, which moves with them.
        If Me.ShapeType = SdoShapeTypes.領域 Then
          Me._pin.X += offsetX
          Me._pin.Y += offsetY
        End If
        For i As Integer = 0 To Me.Vertexes.Count - 1
          Me.Vertexes.Item(i).X += offsetX
          Me.Vertexes.Item(i).Y += offsetY
        Next
        For i As Integer = 0 To Me.VertexesChildCount - 1
          For j As Integer = 0 To Me.VertexesChilds(i).Count - 1
            Me.VertexesChilds(i).Item(j).X += offsetX
            Me.VertexesChilds(i).Item(j).Y += offsetY
          Next
        Next
        Select Case Me.ShapeType
          ' Arcs and circles keep Center in their definition, so it moves with the vertexes.
          Case SdoShapeTypes.円弧, SdoShapeTypes.円
            Me.Center.X += offsetX
            Me.Center.Y += offsetY
        End Select
    End Select

    'FunctionPoint
    For i As Integer = 0 To Me.FunctionPoints.Count - 1
      ' Function points move with the shape for every dimension.
      Me.FunctionPoints(i).Location.X += offsetX
      Me.FunctionPoints(i).Location.Y += offsetY
    Next
  End Sub

#Region "単一座標移動処理"

  ''' <summary>
  ''' 編集ハンドル移動
  ''' </summary>
  ''' <param name="editHandle"></param>
  ''' <param name="offsetX"></param>
  ''' <param name="offsetY"></param>
  ''' <remarks></remarks>
  Public Overridable Sub MoveHandleOffset(ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)

    ' The move handle translates the whole shape. Other handles are interpreted per shape type;
    ' types not listed are left unchanged. No branch calls Refresh, so the caller must.
    If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
      Me.MoveOffset(offsetX, offsetY)
      Exit Sub
    End If

    Select Case Me.ShapeType
      Case SdoShapeTypes.線分
        ' Any handle other than 始点 edits the second vertex.
        If editHandle.HandleType = SdoShapeEditHandleTypes.始点 Then
          Me.Vertexes.Item(0).X += offsetX
          Me.Vertexes.Item(0).Y += offsetY
        Else
          Me.Vertexes.Item(1).X += offsetX
          Me.Vertexes.Item(1).Y += offsetY
        End If
      Case SdoShapeTypes.円弧
        ' Arc edits read edit handles 0, 1 and 2 as start, end and a third defining point, so
        ' _editHandles must hold at least three entries.
        Dim p1 As SdoPoint = Me._editHandles.Item(0).Point
        Dim p2 As SdoPoint = Me._editHandles.Item(1).Point
        Dim pc As SdoPoint = Me._editHandles.Item(2).Point

        'オフセット点
        Select Case editHandle.HandleType
          Case SdoShapeEditHandleTypes.始点
            p1.X += offsetX
            p1.Y += offsetY
          Case SdoShapeEditHandleTypes.終点
            p2.X += offsetX
            p2.Y += offsetY
          Case SdoShapeEditHandleTypes.中心点
            pc.X += offsetX
            pc.Y += offsetY
        End Select

        '始点、終点を入れ替える
        If SdoTools.CCW(p1, p2, pc) = 1 Then
          ' When CCW returns 1 the start and end are swapped, so the arc keeps a consistent
          ' direction through the middle point.
          Dim tmp As SdoPoint = p1 : p1 = p2 : p2 = tmp
        End If

        ' When a circle passes through the three points, Center and Radius are updated and the
        ' endpoints stored. For a rotated arc they are first rotated back by the angle about the
        ' new centre, because vertexes are kept unrotated and Refresh applies the rotation.
        If SdoTools.GetCircleData(p1, pc, p2, Me.Center, Me.Radius) Then
          If Me.AngleRadians <> 0 Then
            '回転前の座標になおす
            Dim rotationRadianValue As Double = 0
            If Me.AngleRadians <> 0 Then
              rotationRadianValue = -Me.AngleRadians
            End If
            p1 = SdoTools.GetRotationPoint(p1, Me.Center, rotationRadianValue)
            p2 = SdoTools.GetRotationPoint(p2, Me.Center, rotationRadianValue)

          End If

          Me.Vertexes.Item(0) = p1
          Me.Vertexes.Item(1) = p2
        Else
          ' No circle fits, so the arc collapses to a straight piece: radius 0, centre at the
          ' midpoint of the endpoints, and coinciding endpoints use the middle point as the end.
          If p1.Identical(p2) Then p2 = pc
          Me.Vertexes.Item(0) = p1
          Me.Vertexes.Item(1) = p2
          Me.Radius = 0
          Me.Center = SdoTools.GetMiddlePoint(p1, p2)
        End If
      Case SdoShapeTypes.円
        '半径変更
        For Each handle As SdoShapeEditHandle In Me._editHandles
          ' A handle matching the dragged type sets the radius to the distance from Center to the
          ' dragged position; Center does not move. Example: center (0,0), handle at (5,0) dragged
          ' by (-2,4) gives sqrt(9+16) = 5.
          If handle.HandleType = editHandle.HandleType Then
            Me.Radius = Math.Sqrt((editHandle.Point.X + offsetX - Me.Center.X) ^ 2 + (editHandle.Point.Y + offsetY - Me.Center.Y) ^ 2)
            Exit Sub
          End If
        Next
      Case SdoShapeTypes.長方形, SdoShapeTypes.楕円, SdoShapeTypes.イメージ
        ' Rectangles, ellipses and images reuse the same computation as the drag preview and take
        ' its width, height and pin.
        Dim e As SdoRectangleShape.EditHandleMovedValues = Me.GetEditHandleMovedValuesOfRectType(editHandle, offsetX, offsetY)
        Me.Width = e.Width
        Me.Height = e.Height
        Me._pin = New SdoPoint(e.Pin)

      Case SdoShapeTypes.スプライン
        ' Start and end map to the first and last vertex; any other handle carries its own vertex
        ' index.
        Dim cp As Integer = 0
        Select Case editHandle.HandleType
          Case SdoShapeEditHandleTypes.始点 : cp = 0
          Case SdoShapeEditHandleTypes.終点 : cp = Me.Vertexes.Count - 1
          Case Else : cp = editHandle.VertexesPointIndex
        End Select
        Me.Vertexes.Item(cp).X += offsetX : Me.Vertexes.Item(cp).Y += offsetY
        ' Function points are cleared because they no longer match the edited curve.
        Me.FunctionPoints.Clear()
    End Select
  End Sub

  ''' <summary>
  ''' 単一の頂点移動処理
  ''' </summary>
  ''' <param name="vertexeIndex"></param>
  ''' <param name="newPoint"></param>
  ''' <remarks></remarks>
  Public Overridable Sub MoveVertexePoint(ByVal vertexeIndex As Integer, ByVal newPoint As SdoPoint)
  End Sub

#End Region

#End Region

#Region "図形検索"

#Region "図面内図形検索"

  ''' <summary>
  ''' 検索条件に適合する図形を検索する
  ''' </summary>
  ''' <param name="searchRectOptimize">検索範囲</param>
  ''' <returns>検索に適合しているかどうか</returns>
  ''' <remarks>図面間表示は、重なる(最上)図形が先頭
  ''' 一般図形は、重なる(最下)図形が先頭でよい(仕様上 2011/11/28)名称変更(UpperContains → Search)</remarks>
  Public Overridable Function Search(ByRef searchRectOptimize As SdoRectRegion) As Boolean
    ' The one-argument form tests only this shape, never its children.
    Return Me.SearchOfVisible(searchRectOptimize)
  End Function

  ''' <summary>
  ''' 検索条件に適合する図形を検索する
  ''' </summary>
  ''' <param name="searchRectOptimize"></param>
  ''' <returns>検索に適合しているかどうか</returns>
  ''' <remarks>子図形を検索した場合、Return Trueと返してほしい。
  ''' 名称変更(UpperContains → Search)</remarks>
  Public Overridable Function Search(ByRef searchRectOptimize As SdoRectRegion, ByVal isChildSearch As Boolean) As Boolean
    ' This shape is tested first. Only when it misses and child search is requested are
    ' descendants tried, returning True on the first match.
    Dim rtn As Boolean = False
    If Me.SearchOfVisible(searchRectOptimize) Then
      rtn = True
    ElseIf isChildSearch Then
      For Each childKey As Integer In Me.ChildShapeKeys
        If Me._ownerCollection.Item(childKey).Search(searchRectOptimize, True) Then
          rtn = True
          Exit For
        End If
      Next
    End If
    Return rtn
  End Function

  ''' <summary>
  ''' 第1次検索、表示されている図形を検索する
  ''' </summary>
  ''' <param name="searchRectOptimize">検索範囲</param>
  ''' <returns>検索に適合しているかどうか</returns>
  ''' <remarks>図面間表示は、重なる(最上位)図形が先頭
  ''' 一般図形は、重なる(最下位)図形が先頭でよい(仕様上 2011/11/28)</remarks>
  Public Overridable Function SearchOfVisible(ByRef searchRectOptimize As SdoRectRegion) As Boolean
    ' Line width joins the tolerance only when it is non-zero and the page draws line widths.
    Dim rtn As Boolean = False
    Dim searchLineWidth As Double = 0
    If Me.LineWidth <> 0 AndAlso Me.Page IsNot Nothing AndAlso Me.Page.LineWidthDraw Then
      searchLineWidth = Me.LineWidth
    End If

    'レイヤーが表示されている場合のみ
    If Me.Layer.Visible AndAlso Me.ContainsRectRegion(searchRectOptimize, searchLineWidth) Then
      ' A quick bounding-box overlap filter runs first, then a test per type. Groups never match
      ' themselves, lines test their one segment, regions and filled or hatched closed shapes test
      ' rectangle-in-region, images and sync points test the work polygon, and points test Center.
      ' The layer must be resolved.
      Select Case Me.ShapeType
        Case SdoShapeTypes.グループ
          'なにもしない
        Case SdoShapeTypes.線分
          If Not SdoTools.LineInRect(searchRectOptimize, Me.WorkDatas.Item(0), Me.WorkDatas.Item(1), searchLineWidth) Then
            'なにもしない
          Else
            rtn = True
          End If
        Case SdoShapeTypes.領域
          If Not Me.RectInRegion(searchRectOptimize) Then
            'なにもしない
          Else
            rtn = True
          End If
        Case SdoShapeTypes.図面間表示位置同期点
          If Not SdoTools.RectInPolygon(Me.WorkDatas, searchRectOptimize) Then
            'なにもしない
          Else
            rtn = True
          End If
        '一点判定
        Case SdoShapeTypes.点
          If Not SdoTools.PointInRect(searchRectOptimize, Me.Center) Then
            'なにもしない
          Else
            rtn = True
          End If
        'イメージ
        Case SdoShapeTypes.イメージ
          If Not SdoTools.RectInPolygon(Me.WorkDatas, searchRectOptimize) Then
            'なにもしない
          Else
            rtn = True
          End If
        Case Else
          If Me.Closed AndAlso (Me.FillDraw OrElse Me.Hatching.CanHatching) Then
            If Not Me.RectInRegion(searchRectOptimize) Then
              'なにもしない
            Else
              rtn = True
            End If
          Else
            ' The upper bound drops the last index for open shapes, so no wrap-around edge is
            ' tested; for closed shapes the last index pairs with index 0. Example: four open
            ' points test 0-1, 1-2, 2-3, and closed ones add 3-0.
            For i As Integer = 0 To Me.WorkDatas.Count - 1 - If(Me.Closed, 0, 1)
              Dim p1 As SdoPoint = Me.WorkDatas.Item(i)
              Dim p2 As New SdoPoint(0, 0)
              If i = Me.WorkDatas.Count - 1 Then
                p2 = Me.WorkDatas.Item(0)
              Else
                p2 = Me.WorkDatas.Item(i + 1)
              End If
              If SdoTools.LineInRect(searchRectOptimize, p1, p2, searchLineWidth) Then
                rtn = True
                Exit For
              End If
            Next
          End If
      End Select
    End If
    Return rtn
  End Function

#Region "座標"

  ''' <summary>
  ''' FunctionPoint検索
  ''' </summary>
  ''' <param name="searchPoint"></param>
  ''' <param name="searchPointType"></param>
  ''' <param name="foundPointIndex"></param>
  ''' <param name="foundPoint"></param>
  ''' <returns></returns>
  ''' <remarks>2008/09/19タブレット移行工事対象外</remarks>
  Public Overridable Function SearchFunctionPoint(ByRef searchPoint As SdoPoint, _
                                                  ByVal searchPointType As SdoFunctionPointTypes, _
                                                  ByVal searchPageLink As Boolean, _
                                                  ByVal searchPageLinkLocationFixed As Boolean, _
                                                  ByRef foundPointIndex As Integer, _
                                                  ByRef foundPoint As SdoPoint _
                                                  ) As Boolean
    ' The tolerance is a fixed pixel margin turned into world units on the screen device, so
    ' snapping feels the same at every zoom. Page must not be Nothing. The rectangle is centred on
    ' searchPoint.
    Dim x As Double = Page.ScreenDevice.GetWorldWidth(SdoConstants.HitTestFunctionPointMarginPixel)
    Dim y As Double = Page.ScreenDevice.GetWorldHeight(SdoConstants.HitTestFunctionPointMarginPixel)
    Dim searchRect As New SdoRectRegion(searchPoint.X - x, searchPoint.Y - y, _
                                        searchPoint.X + x, searchPoint.Y + y)

    Return Me.SearchFunctionPoint(searchPoint, _
                                  searchRect, searchPointType, _
                                  searchPageLink, searchPageLinkLocationFixed, _
                                  foundPointIndex, foundPoint)
  End Function

  ''' <summary>
  ''' FunctionPoint検索
  ''' </summary>
  ''' <param name="searchPoint"></param>
  ''' <param name="searchRect"></param>
  ''' <param name="searchPointType"></param>
  ''' <param name="foundPointIndex"></param>
  ''' <param name="foundPoint"></param>
  ''' <param name="distance"></param>
  ''' <returns></returns>
  ''' <remarks>2008/09/19タブレット移行工事対象外</remarks>
  Public Overridable Function SearchFunctionPoint(ByRef searchPoint As SdoPoint, _
                                                  ByRef searchRect As SdoRectRegion, _
                                                  ByVal searchPointType As SdoFunctionPointTypes, _
                                                  ByVal searchPageLink As Boolean, _
                                                  ByVal searchPageLinkLocationFixed As Boolean, _
                                                  ByRef foundPointIndex As Integer, _
                                                  ByRef foundPoint As SdoPoint, _
                                          Optional ByRef distance As Double = 0 _
                                                  ) As Boolean
    ' Outputs start as "not found", with distance Double.MaxValue, so a miss leaves them in that
    ' state.
    foundPoint = Nothing
    foundPointIndex = -1
    distance = Double.MaxValue
    If Me.Layer.CanPointSearch Then
      For i As Integer = 0 To Me.FunctionPoints.Count - 1
        Dim f As SdoFunctionPoint = Me.FunctionPoints(i)
        ' Candidates must have the requested type and be visible. Of those inside searchRect the
        ' nearest to searchPoint wins, and ties keep the earlier index because the comparison is
        ' strict.
        If f.Type = searchPointType AndAlso f.IsVisible Then
          ' With searchPageLink set, only page-link points whose fixed-location flag equals the
          ' requested one qualify; otherwise page-link properties are ignored.
          If (searchPageLink = False OrElse _
             (searchPageLink AndAlso f.PageLink AndAlso searchPageLinkLocationFixed = f.PageLinkLocationFixed)) Then
            If SdoTools.PointInRect(searchRect, f.Location) Then
              Dim pointDistance As Double = SdoTools.GetPointDistance(f.Location, searchPoint)
              If pointDistance < distance Then
                foundPoint = f.Location
                foundPointIndex = i
                distance = pointDistance
              End If
            End If
          End If
        End If
      Next
    End If
    Return foundPointIndex >= 0
  End Function

#End Region

#End Region

#Region "図形外検索"

  ''' <summary>
  ''' 直角時撃ち辺直線上に垂直に存在している座標を検索する
  ''' </summary>
  ''' <param name="searchPoint"></param>
  ''' <param name="searchRect"></param>
  ''' <param name="searchPageLink"></param>
  ''' <param name="searchPageLinkLocationFixed"></param>
  ''' <param name="foundXPoints"></param>
  ''' <param name="foundXDistance"></param>
  ''' <param name="foundYPoints"></param>
  ''' <param name="foundYDistance"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function SearchRightAngleNearConnectPoint(ByRef searchPoint As SdoPoint, _
                                                  ByRef searchRect As SdoRectRegion, _
                                                  ByVal searchPageLink As Boolean, _
                                                  ByVal searchPageLinkLocationFixed As Boolean, _
                                                  ByRef foundXPoints As List(Of SdoPoint), _
                                                  ByRef foundXDistance As Double, _
                                                  ByRef foundYPoints As List(Of SdoPoint), _
                                                  ByRef foundYDistance As Double _
                                                  ) As Boolean
    ' Collects visible connect points aligned with searchPoint along each axis. A point counts for
    ' X when its X lies within searchRect's X range; the X list keeps every point at the smallest
    ' distance, so ties are all returned. Y is handled the same way and independently. Lists
    ' passed in are cleared and reused, and missing ones are created.
    If foundXPoints Is Nothing Then
      foundXPoints = New List(Of SdoPoint)
    Else
      foundXPoints.Clear()
    End If
    foundXDistance = Double.MaxValue
    If foundYPoints Is Nothing Then
      foundYPoints = New List(Of SdoPoint)
    Else
      foundYPoints.Clear()
    End If
    foundYDistance = Double.MaxValue
    If Me.Layer.CanPointSearch Then
      For i As Integer = 0 To Me.FunctionPoints.Count - 1
        Dim f As SdoFunctionPoint = Me.FunctionPoints(i)
        'NearConnectPointの検査
        If f.Type = SdoFunctionPointTypes.ConnectPoint AndAlso f.IsVisible Then
          If (searchPageLink = False OrElse _
             (searchPageLink AndAlso f.PageLink AndAlso f.PageLinkLocationFixed = searchPageLinkLocationFixed)) Then
            Dim pointDistance As Double
            If searchRect.InPointX(f.Location.X) Then
              ' Distances are rounded before comparing, so values that differ only by
              ' floating-point noise count as ties.
              pointDistance = SdoPoint.GetRoundPointValue(Math.Abs(searchPoint.X - f.Location.X))
              If pointDistance < foundXDistance Then
                foundXPoints.Clear()
                foundXPoints.Add(f.Location)
                foundXDistance = pointDistance
              ElseIf pointDistance = foundXDistance Then
                '同一距離にある物を追加
                foundXPoints.Add(f.Location)
              End If
            End If
            If searchRect.InPointY(f.Location.Y) Then
              pointDistance = SdoPoint.GetRoundPointValue(Math.Abs(searchPoint.Y - f.Location.Y))
              If pointDistance < foundYDistance Then
                foundYPoints.Clear()
                foundYPoints.Add(f.Location)
                foundYDistance = pointDistance
              ElseIf pointDistance = foundYDistance Then
                '同一距離にある物を追加
                foundYPoints.Add(f.Location)
              End If
            End If
          End If
        End If
      Next
    End If
    ' True when either axis found at least one point.
    Dim rtn As Boolean = False
    If foundXPoints.Count <> 0 Then rtn = True
    If foundYPoints.Count <> 0 Then rtn = True
    Return rtn
  End Function

#End Region

#Region "図形の座標及図形から算出される座標は向けて"

#Region "頂点"

  ''' <summary>
  ''' 図形の頂点検索
  ''' </summary>
  ''' <param name="searchPoint"></param>
  ''' <param name="foundPoint"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function SearchPointTip( _
                                 ByRef searchPoint As SdoPoint, _
                                 ByRef foundPoint As SdoPoint _
                                          ) As Boolean

    ' foundPoint is preset to searchPoint, so a miss hands the input back unchanged.
    Dim ret As Boolean = False
    foundPoint = searchPoint
    '描画
    If Not Me.Layer.CanPointSearch Then
      '検索対象外のとき、何もしない
    Else
      ' Tolerance box in world units around the search point, from a pixel margin on the screen
      ' device.
      Dim x As Double = Page.ScreenDevice.GetWorldWidth(SdoConstants.HitTestTipPointMarginPixel)
      Dim y As Double = Page.ScreenDevice.GetWorldHeight(SdoConstants.HitTestTipPointMarginPixel)
      Dim searchRect As New SdoRectRegion(searchPoint.X - x, searchPoint.Y - y, _
                                          searchPoint.X + x, searchPoint.Y + y)

      Select Case Me.ShapeType
        Case SdoShapeTypes.線分, SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン, _
             SdoShapeTypes.長方形, SdoShapeTypes.領域, _
             SdoShapeTypes.イメージ, _
             SdoShapeTypes.グループ
          ' The first vertex inside the box wins, not the nearest; the outline is checked before
          ' any hole.
          With Me.WorkDatas
            For j As Integer = 0 To .Count - 1
              If SdoTools.PointInRect(searchRect, .Item(j).X, .Item(j).Y) Then
                foundPoint = .Item(j)
                ret = True
                Exit For
              End If
            Next
          End With
          If ret Then Exit Select
          '領域の穴
          For i As Integer = 0 To Me.WorkDataChildCount - 1
            With Me.WorkDataChilds(i)
              For j As Integer = 0 To .Count - 1
                If SdoTools.PointInRect(searchRect, .Item(j).X, .Item(j).Y) Then
                  foundPoint = .Item(j)
                  ret = True
                  ' Setting i past the end stops the outer loop once Exit For has left the inner
                  ' one.
                  i = WorkDataChildCount
                  Exit For
                End If
              Next
            End With
          Next
        Case SdoShapeTypes.円, SdoShapeTypes.楕円
          With Me.WorkDatas
            ' Circles and ellipses test only quarter points: stepping by Count\4 visits 0, n/4,
            ' n/2 and 3n/4, for example 0, 8, 16, 24 for 32 points.
            For j As Integer = 0 To .Count - 1 Step .Count \ 4
              If SdoTools.PointInRect(searchRect, .Item(j).X, .Item(j).Y) Then
                foundPoint = .Item(j)
                ret = True
                Exit For
              End If
            Next
          End With
        Case SdoShapeTypes.円弧, SdoShapeTypes.スプライン
          With Me.WorkDatas
            ' Stepping by Count-1 visits only the first and last work point, the two ends of an
            ' arc or spline; with 20 points that is 0 and 19.
            For j As Integer = 0 To .Count - 1 Step .Count - 1
              If SdoTools.PointInRect(searchRect, .Item(j).X, .Item(j).Y) Then
                foundPoint = .Item(j)
                ret = True
                Exit For
              End If
            Next
          End With
      End Select
    End If
    Return ret
  End Function

#End Region

#Region "交点"

  ''' <summary>
  ''' 図形の交点検索
  ''' </summary>
  ''' <param name="searchPoint"></param>
  ''' <param name="foundPoint"></param>
  ''' <returns></returns>
  ''' <remarks>2010/04/07 対象図形(図形群等)との交点を取得するロジック未実装</remarks>
  Public Overridable Function SearchPointIntersect( _
                                 ByRef searchPoint As SdoPoint, _
                                 ByRef foundPoint As SdoPoint _
                                          ) As Boolean
    ' The base class never reports an intersection; foundPoint comes back as (0,0).
    foundPoint = New SdoPoint(0, 0)
    Return False
  End Function

#End Region

#Region "辺中点"

  ''' <summary>
  ''' 図形の辺中点検索
  ''' </summary>
  ''' <param name="searchPoint"></param>
  ''' <param name="foundPoint"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function SearchPointMiddle( _
                                 ByRef searchPoint As SdoPoint, _
                                 ByRef foundPoint As SdoPoint _
                                          ) As Boolean

    ' foundPoint is preset to the input so a miss returns it unchanged.
    Dim ret As Boolean = False
    foundPoint = searchPoint
    '描画
    If Not Me.Layer.CanPointSearch Then
      '検索対象外のとき、何もしない
    Else
      Dim x As Double = Page.ScreenDevice.GetWorldWidth(SdoConstants.HitTestMiddlePointMarginPixel)
      Dim y As Double = Page.ScreenDevice.GetWorldHeight(SdoConstants.HitTestMiddlePointMarginPixel)
      Dim searchRect As New SdoRectRegion(searchPoint.X - x, searchPoint.Y - y, _
                                          searchPoint.X + x, searchPoint.Y + y)

      Select Case Me.ShapeType
        Case SdoShapeTypes.線分, SdoShapeTypes.長方形, _
             SdoShapeTypes.領域, SdoShapeTypes.テキスト, _
             SdoShapeTypes.イメージ, _
             SdoShapeTypes.グループ
          ' Snaps to the first edge midpoint inside the tolerance box; open shapes skip the
          ' closing edge, while hole rings always include theirs.
          With Me.WorkDatas
            For j As Integer = 0 To .Count - 2
              Dim c As SdoPoint = SdoTools.GetMiddlePoint(.Item(j), .Item(j + 1))
              If SdoTools.PointInRect(searchRect, c.X, c.Y) Then
                foundPoint = c
                ret = True
                Exit For
              End If
            Next
            If Not ret AndAlso Me.Closed Then
              Dim c As SdoPoint = SdoTools.GetMiddlePoint(.Item(.Count - 1), .Item(0))
              If SdoTools.PointInRect(searchRect, c.X, c.Y) Then
                foundPoint = c
                ret = True
              End If
            End If
          End With
          If ret Then Exit Select
          '領域の穴
          For i As Integer = 0 To Me.WorkDataChildCount - 1
            With Me.WorkDataChilds(i)
              For j As Integer = 0 To .Count - 2
                Dim c As SdoPoint = SdoTools.GetMiddlePoint(.Item(j), .Item(j + 1))
                If SdoTools.PointInRect(searchRect, c.X, c.Y) Then
                  foundPoint = c
                  ret = True
                  i = WorkDataChildCount
                  Exit For
                End If
              Next
              If Not ret Then
                Dim c As SdoPoint = SdoTools.GetMiddlePoint(.Item(.Count - 1), .Item(0))
                If SdoTools.PointInRect(searchRect, c.X, c.Y) Then
                  foundPoint = c
                  ret = True
                  i = WorkDataChildCount
                End If
              End If
            End With
          Next
        Case SdoShapeTypes.円弧
          ' Arcs snap to their third edit handle, so at least three handles are needed.
          If Me._editHandles.Count >= 3 Then
            Dim hp As SdoPoint = Me._editHandles.Item(2).Point
            If SdoTools.PointInRect(searchRect, hp.X, hp.Y) Then
              foundPoint = hp
              ret = True
            End If
          End If
        Case SdoShapeTypes.円, SdoShapeTypes.楕円 '四点しかないのだが。
          With Me.WorkDatas
            ' Circles and ellipses test the quarter points shifted by an eighth, for example 4,
            ' 12, 20, 28 for 32 points.
            For j As Integer = .Count \ 8 To .Count - 1 Step .Count \ 4
              If SdoTools.PointInRect(searchRect, .Item(j).X, .Item(j).Y) Then
                foundPoint = .Item(j)
                ret = True
                Exit For
              End If
            Next
          End With
        Case SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン
          ' Polylines use their source Vertexes rather than WorkDatas, so midpoints come from the
          ' stored vertexes.
          With Me.Vertexes
            For j As Integer = 0 To .Count - 2
              Dim c As SdoPoint = SdoTools.GetMiddlePoint(.Item(j), .Item(j + 1))
              If SdoTools.PointInRect(searchRect, c.X, c.Y) Then
                foundPoint = c
                ret = True
                Exit For
              End If
            Next
            If Not ret AndAlso Me.Closed Then
              Dim c As SdoPoint = SdoTools.GetMiddlePoint(.Item(.Count - 1), .Item(0))
              If SdoTools.PointInRect(searchRect, c.X, c.Y) Then
                foundPoint = c
                ret = True
              End If
            End If
          End With
        Case SdoShapeTypes.スプライン
          '頂点のみ
      End Select
    End If
    Return ret
  End Function

#End Region

#Region "中点"

  ''' <summary>
  ''' 図形の中点検索
  ''' </summary>
  ''' <param name="searchPoint"></param>
  ''' <param name="foundPoint"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function SearchPointCenter( _
                                 ByRef searchPoint As SdoPoint, _
                                 ByRef foundPoint As SdoPoint _
                                          ) As Boolean

    ' foundPoint is preset to the input so a miss returns it unchanged.
    Dim ret As Boolean = False
    foundPoint = searchPoint
    '描画
    If Not Me.Layer.CanPointSearch Then
      '検索対象外のとき、何もしない
    Else
      Dim x As Double = Page.ScreenDevice.GetWorldWidth(SdoConstants.HitTestMiddlePointMarginPixel)
      Dim y As Double = Page.ScreenDevice.GetWorldHeight(SdoConstants.HitTestMiddlePointMarginPixel)
      Dim searchRect As New SdoRectRegion(searchPoint.X - x, searchPoint.Y - y, _
                                          searchPoint.X + x, searchPoint.Y + y)

      Select Case Me.ShapeType
        Case SdoShapeTypes.円弧, SdoShapeTypes.円, SdoShapeTypes.点, _
             SdoShapeTypes.図面間表示位置同期点
          ' Arcs, circles, points and sync points snap to Center.
          If SdoTools.PointInRect(searchRect, Me.Center.X, Me.Center.Y) Then
            foundPoint = Me.Center
            ret = True
          End If
        Case SdoShapeTypes.長方形, SdoShapeTypes.楕円, SdoShapeTypes.テキスト, _
             SdoShapeTypes.イメージ, _
             SdoShapeTypes.グループ
          ' Box-like types snap to the pin moved by GetPinOffset to the CenterMiddle anchor, which
          ' is the rotated box centre.
          Dim c As SdoPoint = Me._pin
          c.Offset(Me.GetPinOffset(SdoShapePinTypes.CenterMiddle))
          If SdoTools.PointInRect(searchRect, c.X, c.Y) Then
            foundPoint = c
            ret = True
          End If
      End Select
    End If
    Return ret
  End Function

#End Region

#Region "線分上の点"

  ''' <summary>
  ''' 図形を構成する頂点・辺・面状の座標上の判定
  ''' 線分上の点検索　辺の指定した座標を通過する
  ''' ＯＲ線分または辺が座標通る際の最近点を検索
  ''' </summary>
  ''' <param name="searchPoint"></param>
  ''' <param name="foundPoint"></param>
  ''' <returns></returns>
  ''' <remarks>内部図形に対する検索は不要ー＞かならず辺 閉じた図形である必要性</remarks>
  Public Overridable Function SearchPointOnLine(ByRef searchPoint As SdoPoint, _
                                                ByRef foundPoint As SdoPoint _
                                                ) As Boolean
    ' Convenience form that discards the endpoints of the matched edge.
    Return Me.SearchPointOnLine(searchPoint, foundPoint, _
                                New SdoPoint(0, 0), New SdoPoint(0, 0))
  End Function

  ''' <summary>
  ''' 図形を構成する頂点・辺・面状の座標上の判定
  ''' 線分上の点検索　辺の指定した座標を通過する
  ''' ＯＲ線分または辺が座標通る際の最近点を検索
  ''' </summary>
  ''' <param name="searchPoint"></param>
  ''' <param name="foundPoint"></param>
  ''' <param name="foundLinePoint1"></param>
  ''' <param name="foundLinePoint2"></param>
  ''' <returns></returns>
  ''' <remarks>内部図形に対する検索は不要ー＞かならず辺 閉じた図形である必要性</remarks>
  Public Overridable Function SearchPointOnLine(ByRef searchPoint As SdoPoint, _
                                                ByRef foundPoint As SdoPoint, _
                                                ByRef foundLinePoint1 As SdoPoint, _
                                                ByRef foundLinePoint2 As SdoPoint _
                                                ) As Boolean
    Dim ret As Boolean = False
    foundPoint = searchPoint
    ' Sync points cannot be snapped onto, and shapes on layers that refuse point search never
    ' match.
    If Me.ShapeType = SdoShapeTypes.図面間表示位置同期点 Then
      '検索できないので、何もせず終了
      Return False
    ElseIf Not Me.Layer.CanPointSearch Then
      '検索対象外のとき、何もしない
      Return False
    End If

    Dim x As Double = Page.ScreenDevice.GetWorldWidth(SdoConstants.HitTestPointMarginPixel)
    Dim y As Double = Page.ScreenDevice.GetWorldHeight(SdoConstants.HitTestPointMarginPixel)
    Dim searchRect As New SdoRectRegion(searchPoint.X - x, searchPoint.Y - y, _
                                        searchPoint.X + x, searchPoint.Y + y)
    Select Case Me.ShapeType
      Case SdoShapeTypes.線分, SdoShapeTypes.円弧, SdoShapeTypes.スプライン, _
           SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン, _
           SdoShapeTypes.長方形, SdoShapeTypes.円, SdoShapeTypes.楕円, _
           SdoShapeTypes.領域, _
           SdoShapeTypes.イメージ
        ' The first edge touching the tolerance box wins. foundPoint becomes the point on that
        ' edge nearest to searchPoint, and the edge endpoints are returned too.
        With Me.WorkDatas
          Dim firstPoint As Integer = 0
          Dim endPoint As Integer = 0
          ' firstPoint trails i by one, so each pass tests edge (firstPoint, i). Closed shapes
          ' start with the closing edge: four points test 3-0, 0-1, 1-2, 2-3; open ones start at
          ' 0-1.
          If Me.Closed Then
            firstPoint = .Count - 1 : endPoint = 0
          Else
            firstPoint = 0 : endPoint = 1
          End If
          For i As Integer = endPoint To .Count - 1
            If SdoTools.LineInRect(searchRect, .Item(firstPoint), .Item(i)) Then
              foundPoint = SdoTools.GetPointNearDistanceLine(searchPoint.X, searchPoint.Y, .Item(firstPoint), .Item(i))
              foundLinePoint1 = .Item(firstPoint)
              foundLinePoint2 = .Item(i)
              ret = True
              Exit For
            End If
            firstPoint = i
          Next
        End With
        If ret Then Exit Select
        '領域の穴
        For i As Integer = 0 To Me.WorkDataChildCount - 1
          With Me.WorkDataChilds(i)
            Dim firstPoint As Integer = 0
            ' Hole rings are always closed, so they start from the last point as well.
            firstPoint = .Count - 1

            For j As Integer = 0 To .Count - 1
              If SdoTools.LineInRect(searchRect, .Item(firstPoint), .Item(j)) Then
                foundPoint = SdoTools.GetPointNearDistanceLine(searchPoint.X, searchPoint.Y, .Item(firstPoint), .Item(j))
                foundLinePoint1 = .Item(firstPoint)
                foundLinePoint2 = .Item(j)
                ret = True
                i = WorkDataChildCount
                Exit For
              End If
              firstPoint = j
            Next
          End With
        Next
      Case SdoShapeTypes.点
        '内部図形に対する検索は不要

    End Select
    Return ret
  End Function

#End Region

#Region "直交線分上の点検索"

  ''' <summary>
  ''' 辺と頂点が垂直に交わる座標が存在する物を検索
  ''' </summary>
  ''' <param name="searchStartP"></param>
  ''' <param name="searchEndP"></param>
  ''' <param name="foundPoint"></param>
  ''' <param name="foundLinePoint1"></param>
  ''' <param name="foundLinePoint2"></param>
  ''' <returns></returns>
  ''' <remarks>くし点の直角上</remarks>
  Public Overridable Function SearchLineOnRightAngleLine(ByRef searchStartP As SdoPoint, _
                                                         ByRef searchEndP As SdoPoint, _
                                                         ByRef foundPoint As SdoPoint, _
                                                         ByRef foundLinePoint1 As SdoPoint, _
                                                         ByRef foundLinePoint2 As SdoPoint _
                                                         ) As Boolean
    ' foundPoint is preset to searchEndP, so a miss returns the drag end unchanged. Groups and
    ' layers that refuse point search return False.
    Dim ret As Boolean = False
    foundPoint = searchEndP
    If Me.ShapeType = SdoShapeTypes.グループ Then
      '内部図形があっても対象外
      Return False
    ElseIf Not Me.Layer.CanPointSearch Then
      '検索対象外のとき、何もしない
      Return False
    End If

    Select Case Me.ShapeType
      Case SdoShapeTypes.線分, SdoShapeTypes.円弧, SdoShapeTypes.スプライン, _
           SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン, _
           SdoShapeTypes.長方形, SdoShapeTypes.円, SdoShapeTypes.楕円, _
           SdoShapeTypes.領域, _
           SdoShapeTypes.イメージ

        Dim x As Double = Page.ScreenDevice.GetWorldWidth(SdoConstants.HitTestIntersectPointMarginPixel)
        Dim y As Double = Page.ScreenDevice.GetWorldHeight(SdoConstants.HitTestIntersectPointMarginPixel)

        'searchStartPをsearchEndPの方に延長した座標extendP(searchStartPとsearchEndP間の2倍の距離)
        Dim extendP As SdoPoint = SdoTools.GetLineExtend(searchStartP, searchEndP, x)

        'searchEndP(移動終点)を中央にし、
        'x,y軸offset近傍のSdoRectRegionを作成し、この領域内の点に絞る
        Dim searchRect As New SdoRectRegion(searchEndP.X - x, searchEndP.Y - y, _
                                            searchEndP.X + x, searchEndP.Y + y)

        With Me.WorkDatas
          Dim firstPoint As Integer = 0
          Dim endPoint As Integer = 0
          If Me.Closed Then
            firstPoint = .Count - 1 : endPoint = 0
          Else
            firstPoint = 0 : endPoint = 1
          End If
          For i As Integer = endPoint To .Count - 1
            'SeachEndP上に１点でも存在する図形を探す
            Dim retP As New SdoPoint(0, 0)
            ' For each edge, the foot of the perpendicular from searchStartP is computed and
            ' accepted when it lies inside the tolerance box around searchEndP. The result is a
            ' point where a line from the start meets the edge at a right angle.
            If SdoTools.GetLineRightAnglePoint(.Item(firstPoint), .Item(i), searchStartP, retP) Then
              If searchRect.InPoint(retP) Then
                foundPoint = retP
                foundLinePoint1 = .Item(firstPoint)
                foundLinePoint2 = .Item(i)
                ret = True
                Exit For
              End If
            End If
            firstPoint = i
          Next
        End With

        If ret Then Exit Select

        '領域の穴
        For i As Integer = 0 To Me.WorkDataChildCount - 1
          With Me.WorkDataChilds(i)
            Dim firstPoint As Integer = 0
            ' Hole rings follow the same test and are always closed.
            firstPoint = .Count - 1

            For j As Integer = 0 To .Count - 1
              'SeachEndP上に１点でも存在する図形を探す
              Dim retP As New SdoPoint(0, 0)
              If SdoTools.GetLineRightAnglePoint(.Item(firstPoint), .Item(j), searchStartP, retP) Then
                If searchRect.InPoint(retP) Then
                  foundPoint = retP
                  foundLinePoint1 = .Item(firstPoint)
                  foundLinePoint2 = .Item(j)
                  ret = True
                  i = WorkDataChildCount
                  Exit For
                End If
              End If
              firstPoint = j
            Next
          End With
        Next

      Case SdoShapeTypes.点
        '内部図形に対する検索は不要

    End Select

    Return ret
  End Function

#End Region

#Region "線分先端上の点検索"

  ''' <summary>
  ''' 線分先端検索　相手図形に接続は考えず無条件
  ''' 近傍のみ
  ''' </summary>
  ''' <param name="searchStartP"></param>
  ''' <param name="searchEndP"></param>
  ''' <param name="foundPoint"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function SearchLineTip(ByRef searchStartP As SdoPoint, _
                                            ByRef searchEndP As SdoPoint, _
                                            ByRef foundPoint As SdoPoint _
                                            ) As Boolean
    ' Like SearchPointTip, but a candidate vertex must also lie on the line from searchStartP
    ' through extendP, so only tips along the current drawing direction qualify. The tolerance box
    ' is centred on the drag end.
    Dim ret As Boolean = False
    foundPoint = searchEndP
    If Not Me.Layer.CanPointSearch Then
      '検索対象外のとき、何もしない
      Return False
    End If

    '描画
    Dim x As Double = Page.ScreenDevice.GetWorldWidth(SdoConstants.HitTestTipPointMarginPixel)
    Dim y As Double = Page.ScreenDevice.GetWorldHeight(SdoConstants.HitTestTipPointMarginPixel)


    Dim searchP As SdoPoint = searchStartP
    Dim endP As SdoPoint = searchEndP

    ' extendP comes from GetLineExtend on the drag start and end with the tolerance x.
    Dim extendP As SdoPoint = SdoTools.GetLineExtend(searchP, endP, x)

    Dim searchRect As New SdoRectRegion(endP.X - x, endP.Y - y, _
                                        endP.X + x, endP.Y + y)

    Select Case Me.ShapeType
      Case SdoShapeTypes.線分, SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン, _
           SdoShapeTypes.長方形, SdoShapeTypes.領域, _
           SdoShapeTypes.テキスト, _
           SdoShapeTypes.イメージ, _
           SdoShapeTypes.グループ
        With Me.WorkDatas
          For j As Integer = 0 To .Count - 1
            If SdoTools.PointInRect(searchRect, .Item(j).X, .Item(j).Y) Then
              If SdoTools.PointOnLine(.Item(j), searchP, extendP) Then
                foundPoint = .Item(j)
                ret = True
                Exit For
              End If
            End If
          Next
        End With

        If Not ret Then
          '領域の穴
          For i As Integer = 0 To Me.WorkDataChildCount - 1
            With Me.WorkDataChilds(i)
              For j As Integer = 0 To .Count - 1
                If SdoTools.PointInRect(searchRect, .Item(j).X, .Item(j).Y) Then
                  If SdoTools.PointOnLine(.Item(j), searchP, extendP) Then
                    foundPoint = .Item(j)
                    ret = True
                    i = WorkDataChildCount
                    Exit For
                  End If
                End If
              Next
            End With
          Next
        End If

      Case SdoShapeTypes.円, SdoShapeTypes.楕円 '四点しかないのだが。
        With Me.WorkDatas
          ' Quarter points only, as in SearchPointTip.
          For j As Integer = 0 To .Count - 1 Step .Count \ 4
            If SdoTools.PointInRect(searchRect, .Item(j).X, .Item(j).Y) Then
              If SdoTools.PointOnLine(.Item(j), searchP, extendP) Then
                foundPoint = .Item(j)
                ret = True
                Exit For
              End If
            End If
          Next
        End With
      Case SdoShapeTypes.円弧, SdoShapeTypes.スプライン
        With Me.WorkDatas
          ' First and last work points only, as in SearchPointTip.
          For j As Integer = 0 To .Count - 1 Step .Count - 1
            If SdoTools.PointInRect(searchRect, .Item(j).X, .Item(j).Y) Then
              If SdoTools.PointOnLine(.Item(j), searchP, extendP) Then
                foundPoint = .Item(j)
                ret = True
                Exit For
              End If
            End If
          Next
        End With
      Case Else

    End Select

    Return ret
  End Function

  ''' <summary>
  ''' 辺中点
  ''' </summary>
  ''' <param name="searchStartP"></param>
  ''' <param name="searchEndP"></param>
  ''' <param name="foundPoint"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function SearchLineMiddle(ByRef searchStartP As SdoPoint, _
                                               ByRef searchEndP As SdoPoint, _
                                               ByRef foundPoint As SdoPoint _
                                               ) As Boolean

    ' Same candidates as SearchPointMiddle, each also required to lie on the line from
    ' searchStartP through extendP.
    Dim ret As Boolean = False
    foundPoint = searchEndP

    If Not Me.Layer.CanPointSearch Then
      '検索対象外のとき、何もしない
      Return False
    End If

    '描画
    Dim x As Double = Page.ScreenDevice.GetWorldWidth(SdoConstants.HitTestMiddlePointMarginPixel)
    Dim y As Double = Page.ScreenDevice.GetWorldHeight(SdoConstants.HitTestMiddlePointMarginPixel)


    Dim searchP As SdoPoint = searchStartP
    Dim endP As SdoPoint = searchEndP

    Dim extendP As SdoPoint = SdoTools.GetLineExtend(searchP, endP, x)

    Dim searchRect As New SdoRectRegion(endP.X - x, endP.Y - y, _
                                        endP.X + x, endP.Y + y)

    Select Case Me.ShapeType
      Case SdoShapeTypes.線分, SdoShapeTypes.長方形, _
           SdoShapeTypes.領域, SdoShapeTypes.テキスト, _
           SdoShapeTypes.イメージ, _
           SdoShapeTypes.グループ
        With Me.WorkDatas
          For j As Integer = 0 To .Count - 2
            Dim c As SdoPoint = SdoTools.GetMiddlePoint(.Item(j), .Item(j + 1))

            If SdoTools.PointInRect(searchRect, c.X, c.Y) Then
              If SdoTools.PointOnLine(c, searchP, extendP) Then
                foundPoint = c
                ret = True
                Exit For
              End If
            End If
          Next
          ' Open shapes skip the closing edge's midpoint; hole rings below always include it.
          If Not ret AndAlso Me.Closed Then
            Dim c As SdoPoint = SdoTools.GetMiddlePoint(.Item(.Count - 1), .Item(0))
            If SdoTools.PointInRect(searchRect, c.X, c.Y) Then
              If SdoTools.PointOnLine(c, searchP, extendP) Then
                foundPoint = c
                ret = True
              End If
            End If
          End If
        End With
        If ret Then Exit Select
        '領域の穴
        For i As Integer = 0 To Me.WorkDataChildCount - 1
          With Me.WorkDataChilds(i)
            For j As Integer = 0 To .Count - 2
              Dim c As SdoPoint = SdoTools.GetMiddlePoint(.Item(j), .Item(j + 1))
              If SdoTools.PointInRect(searchRect, c.X, c.Y) Then
                If SdoTools.PointOnLine(c, searchP, extendP) Then
                  foundPoint = c
                  ret = True
                  i = WorkDataChildCount
                  Exit For
                End If
              End If
            Next
            If Not ret Then
              Dim c As SdoPoint = SdoTools.GetMiddlePoint(.Item(.Count - 1), .Item(0))
              If SdoTools.PointInRect(searchRect, c.X, c.Y) Then
                If SdoTools.PointOnLine(c, searchP, extendP) Then
                  foundPoint = c
                  ret = True
                  i = WorkDataChildCount
                End If
              End If
            End If
          End With
        Next
      Case SdoShapeTypes.円弧
        If Me._editHandles.Count >= 3 Then
          Dim hp As SdoPoint = Me._editHandles.Item(2).Point
          If SdoTools.PointInRect(searchRect, hp.X, hp.Y) Then
            If SdoTools.PointOnLine(hp, searchP, extendP) Then
              foundPoint = hp
              ret = True
            End If
          End If
        End If
      Case SdoShapeTypes.円, SdoShapeTypes.楕円 '四点しかないのだが。
        With Me.WorkDatas
          For j As Integer = .Count \ 8 To .Count - 1 Step .Count \ 4
            If SdoTools.PointInRect(searchRect, .Item(j).X, .Item(j).Y) Then
              If SdoTools.PointOnLine(.Item(j), searchP, extendP) Then
                foundPoint = .Item(j)
                ret = True
                Exit For
              End If
            End If
          Next
        End With
      Case SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン
        ' Polylines again use source Vertexes rather than WorkDatas.
        With Me.Vertexes
          For j As Integer = 0 To .Count - 2
            Dim c As SdoPoint = SdoTools.GetMiddlePoint(.Item(j), .Item(j + 1))
            If SdoTools.PointInRect(searchRect, c.X, c.Y) Then
              If SdoTools.PointOnLine(c, searchP, extendP) Then
                foundPoint = c
                ret = True
                Exit For
              End If
            End If
          Next
          If Not ret AndAlso Me.Closed Then
            Dim c As SdoPoint = SdoTools.GetMiddlePoint(.Item(.Count - 1), .Item(0))
            If SdoTools.PointInRect(searchRect, c.X, c.Y) Then
              If SdoTools.PointOnLine(c, searchP, extendP) Then
                foundPoint = c
                ret = True
              End If
            End If
          End If
        End With
      Case SdoShapeTypes.スプライン
        '頂点のみ
    End Select
    Return ret
  End Function

  ''' <summary>中点上</summary>
  ''' <param name="searchStartP"></param>
  ''' <param name="searchEndP"></param>
  ''' <param name="foundPoint"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function SearchLineCenter(ByRef searchStartP As SdoPoint, _
                                               ByRef searchEndP As SdoPoint, _
                                               ByRef foundPoint As SdoPoint _
                                               ) As Boolean
    ' Same candidates as SearchPointCenter, each also required to lie on the line from
    ' searchStartP through extendP.
    Dim ret As Boolean = False
    foundPoint = searchEndP

    If Not Me.Layer.CanPointSearch Then
      '検索対象外のとき、何もしない
      Return False
    End If

    '描画
    Dim x As Double = Page.ScreenDevice.GetWorldWidth(SdoConstants.HitTestMiddlePointMarginPixel)
    Dim y As Double = Page.ScreenDevice.GetWorldHeight(SdoConstants.HitTestMiddlePointMarginPixel)


    Dim searchP As SdoPoint = searchStartP
    Dim endP As SdoPoint = searchEndP

    Dim extendP As SdoPoint = SdoTools.GetLineExtend(searchP, endP, x)

    Dim searchRect As New SdoRectRegion(endP.X - x, endP.Y - y, _
                                        endP.X + x, endP.Y + y)

    Select Case Me.ShapeType
      Case SdoShapeTypes.円弧, SdoShapeTypes.円, SdoShapeTypes.点, _
           SdoShapeTypes.図面間表示位置同期点
        If SdoTools.PointInRect(searchRect, Me.Center.X, Me.Center.Y) Then
          If SdoTools.PointOnLine(Me.Center, searchP, extendP) Then
            foundPoint = Me.Center
            ret = True
          End If
        End If
      Case SdoShapeTypes.長方形, SdoShapeTypes.楕円, SdoShapeTypes.テキスト, _
           SdoShapeTypes.イメージ, _
           SdoShapeTypes.グループ
        ' The box centre, derived from the pin as in SearchPointCenter.
        Dim c As SdoPoint = Me._pin
        c.Offset(Me.GetPinOffset(SdoShapePinTypes.CenterMiddle))
        If SdoTools.PointInRect(searchRect, c.X, c.Y) Then
          If SdoTools.PointOnLine(c, searchP, extendP) Then
            foundPoint = c
            ret = True
          End If
        End If
    End Select
    Return ret
  End Function

  ''' <summary>
  ''' 対象座標との交点検索
  ''' </summary>
  ''' <param name="searchStartP"></param>
  ''' <param name="searchEndP"></param>
  ''' <param name="foundPoint"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function SearchLineOnLine(ByRef searchStartP As SdoPoint, _
                                               ByRef searchEndP As SdoPoint, _
                                               ByRef foundPoint As SdoPoint _
                                               ) As Boolean
    ' Convenience form that discards the endpoints of the matched edge.
    Return Me.SearchLineOnLine(searchStartP, searchEndP, foundPoint, _
                               New SdoPoint(0, 0), New SdoPoint(0, 0))
  End Function

  ''' <summary>
  ''' 対象座標との交点検索
  ''' </summary>
  ''' <param name="searchStartP"></param>
  ''' <param name="searchEndP"></param>
  ''' <param name="foundPoint"></param>
  ''' <param name="foundLinePoint1"></param>
  ''' <param name="foundLinePoint2"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function SearchLineOnLine(ByRef searchStartP As SdoPoint, _
                                               ByRef searchEndP As SdoPoint, _
                                               ByRef foundPoint As SdoPoint, _
                                               ByRef foundLinePoint1 As SdoPoint, _
                                               ByRef foundLinePoint2 As SdoPoint _
                                               ) As Boolean
    ' foundPoint is preset to searchEndP. Groups and layers that refuse point search return False.
    Dim ret As Boolean = False
    foundPoint = searchEndP
    If Me.ShapeType = SdoShapeTypes.グループ Then
      '内部図形があっても対象外
      Return False
    ElseIf Not Me.Layer.CanPointSearch Then
      '検索対象外のとき、何もしない
      Return False
    End If

    Select Case Me.ShapeType
      Case SdoShapeTypes.線分, SdoShapeTypes.円弧, SdoShapeTypes.スプライン, _
           SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン, _
           SdoShapeTypes.長方形, SdoShapeTypes.円, SdoShapeTypes.楕円, _
           SdoShapeTypes.領域, _
           SdoShapeTypes.イメージ

        Dim x As Double = Page.ScreenDevice.GetWorldWidth(SdoConstants.HitTestPointMarginPixel)
        Dim y As Double = Page.ScreenDevice.GetWorldHeight(SdoConstants.HitTestPointMarginPixel)

        'searchStartPをsearchEndPの方に延長した座標extendP(searchStartPとsearchEndP間の2倍の距離)
        Dim searchP As SdoPoint = searchStartP
        Dim endP As SdoPoint = searchEndP
        Dim extendP As SdoPoint = SdoTools.GetLineExtend(searchP, endP, x)

        'searchEndP(移動終点)を中央にし、
        'x,y軸offset近傍のSdoRectRegionを作成し、この領域内の点に絞る
        Dim searchRect As New SdoRectRegion(searchEndP.X - x, searchEndP.Y - y, _
                                            searchEndP.X + x, searchEndP.Y + y)

        With Me.WorkDatas
          Dim firstPoint As Integer = 0
          Dim endPoint As Integer = 0
          If Me.Closed Then
            firstPoint = .Count - 1 : endPoint = 0
          Else
            firstPoint = 0 : endPoint = 1
          End If
          For i As Integer = endPoint To .Count - 1
            'まず、Searchの端点上に存在するものか？
            If SdoTools.PointOnLine(searchEndP, .Item(firstPoint), .Item(i)) Then
              foundPoint = searchEndP
              foundLinePoint1 = .Item(firstPoint)
              foundLinePoint2 = .Item(i)
              ret = True
              Exit For
            End If

            '延長GXY線図と本図形との交点を取得
            Dim retP As New SdoPoint(0, 0)

            'SeachEndP上に１点でも存在する図形を探す
            If SdoTools.GetLineIntersectPoint(.Item(firstPoint), .Item(i), searchP, extendP, retP) Then
              If searchRect.InPoint(retP) Then
                foundPoint = retP
                foundLinePoint1 = .Item(firstPoint)
                foundLinePoint2 = .Item(i)
                ret = True
                Exit For
              End If
            End If
            firstPoint = i
          Next
        End With

        If ret Then Exit Select

        '領域の穴
        For i As Integer = 0 To Me.WorkDataChildCount - 1
          With Me.WorkDataChilds(i)
            Dim firstPoint As Integer = 0
            ' Hole rings are always closed, so each starts with its last point.
            firstPoint = .Count - 1

            For j As Integer = 0 To .Count - 1
              'まず、SearchEndが存在するかを判定
              If SdoTools.PointOnLine(searchEndP, .Item(firstPoint), .Item(j)) Then
                foundPoint = searchEndP
                foundLinePoint1 = .Item(firstPoint)
                foundLinePoint2 = .Item(j)
                ret = True
                i = WorkDataChildCount
                Exit For
              End If

              '延長GXY線図と本図形との交点を取得
              Dim retP As New SdoPoint(0, 0)

              'SeachEndP上に１点でも存在する図形を探す
              If SdoTools.GetLineIntersectPoint(.Item(firstPoint), .Item(j), searchP, extendP, retP) Then
                If searchRect.InPoint(retP) Then
                  foundPoint = retP
                  foundLinePoint1 = .Item(firstPoint)
                  foundLinePoint2 = .Item(j)
                  ret = True
                  i = WorkDataChildCount
                  Exit For
                End If
              End If
              firstPoint = j
            Next
          End With
        Next

      Case SdoShapeTypes.点
        '内部図形に対する処理は不要

    End Select

    Return ret
  End Function


#End Region

  ''' <summary>指定座標が領域内どうか判定</summary>
  ''' <param name="point">判定する座標</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function PointInRegion(ByRef point As SdoPoint) As Boolean
    ' Any shape with no work points is never hit.
    Dim rtn As Boolean = False
    If Me.WorkDatas.Count <> 0 Then
      ' For 領域 the hole rings are checked first. A point inside a hole counts as inside only when
      ' it lies on the hole's border; otherwise it is outside whatever the outer ring says. A
      ' point in no hole is tested against the outer ring.
      If Me.ShapeType = SdoShapeTypes.領域 Then
        Dim ret As Boolean = False
        '穴の部分
        For i As Integer = 0 To Me.WorkDataChildCount - 1
          If Me.WorkDataChilds(i).Count <> 0 AndAlso _
             SdoTools.PointInPolygon(Me.WorkDataChilds(i), point.X, point.Y) Then
            'だが、線分上にるか
            For Each l As SdoLine In Me.WorkDataChilds(i).ToLineList(True)
              If l.PointOnLine(point) Then
                rtn = True
                Exit For
              End If
            Next
            ret = True
            Exit For
          End If
        Next
        If Not rtn AndAlso Not ret AndAlso _
           SdoTools.PointInPolygon(Me.WorkDatas, point.X, point.Y) Then
          rtn = True
        End If
      Else
        ' Other shapes must be closed and are tested against the outer ring only; holes are
        ' ignored.
        If Me.Closed AndAlso _
           SdoTools.PointInPolygon(Me.WorkDatas, point.X, point.Y) Then
          rtn = True
        End If
      End If
    End If
    Return rtn
  End Function

  ''' <summary>指定矩形が領域内どうか判定</summary>
  ''' <param name="rect"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function RectInRegion(ByRef rect As SdoRectRegion) As Boolean
    ' Any shape with no work points never contains the rectangle.
    Dim rtn As Boolean = False
    If Me.WorkDatas.Count <> 0 Then
      Dim r As Integer
      ' For 領域, r receives a result code from RectInPolygon for each hole. A code of 1 from any
      ' hole makes the answer False without testing the outer ring. Other shapes test only the
      ' outer ring.
      If Me.ShapeType = SdoShapeTypes.領域 Then
        r = 0
        '穴の部分
        For i As Integer = 0 To Me.WorkDataChildCount - 1
          If Me.WorkDataChilds(i).Count <> 0 AndAlso _
             SdoTools.RectInPolygon(Me.WorkDataChilds(i), rect, r) AndAlso r = 1 Then
            Exit For
          End If
        Next
        If r = 1 Then
        ElseIf SdoTools.RectInPolygon(Me.WorkDatas, rect) Then
          rtn = True
        End If
      Else
        If SdoTools.RectInPolygon(Me.WorkDatas, rect) Then
          rtn = True
        End If
      End If
    End If
    Return rtn
  End Function

#End Region

#End Region

#Region "頂点挿入"

  ''' <summary>
  ''' もっとも近い辺を検索し、その辺内に頂点追加
  ''' </summary>
  ''' <param name="p"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function VertexPointNearInsert(ByVal p As SdoPoint) As Integer
    ' Finds the segment of Vertexes whose nearest point to p is closest, inserts p after that
    ' segment's start vertex and refreshes. Returns that start index, or -1 with nothing inserted
    ' when there are fewer than two vertexes. The closing edge of a closed shape is not
    ' considered. Example: vertexes (0,0), (10,0), (10,10) and p (9,5): segment 0 is 5 away and
    ' segment 1 is 1 away, so p goes in at index 2.
    Dim rtn As Integer = -1
    Dim min As Double = 0
    For i As Integer = 0 To Me.Vertexes.Count - 2
      Dim pn As SdoPoint = SdoTools.GetPointNearDistanceLine(p.X, p.Y, Me.Vertexes.Item(i), Me.Vertexes.Item(i + 1))
      Dim d As Double = SdoTools.GetPointDistance(pn.X, pn.Y, p.X, p.Y)
      ' The first segment seeds the minimum; later ones must be strictly closer, so ties keep the
      ' earlier segment.
      If i = 0 OrElse d < min Then
        min = d : rtn = i
      End If
    Next
    If rtn >= 0 Then
      Me.Vertexes.Insert(rtn + 1, p.X, p.Y)
      Me.Refresh()
    End If
    Return rtn
  End Function

#End Region

#Region "縮尺"

  ''' <summary></summary>
  ''' <param name="pin"></param>
  ''' <param name="scaleXValue">ピン番号にScaleXValue</param>
  ''' <param name="scaleYValue">ピン番号にScaleYValue</param>
  ''' <remarks></remarks>
  Public Overridable Sub ChangeScale(ByVal pin As SdoPoint, ByVal scaleXValue As Double, ByVal scaleYValue As Double)
    ' Scales about the given point: each coordinate becomes pin + (value - pin) * factor. Example:
    ' pin (1,0), factor 2 moves (3,0) to (5,0). Children are scaled and refreshed first,
    ' regardless of ParentAsync.
    For Each childKey As Integer In Me.ChildShapeKeys
      With Me._ownerCollection.Item(childKey)
        .ChangeScale(pin, scaleXValue, scaleYValue)
        .Refresh()
      End With
    Next

    Select Case Me.ShapeDimension
      Case SdoShapeDimensions.次元0
        Me.Center.X = pin.X + (Me.Center.X - pin.X) * scaleXValue
        Me.Center.Y = pin.Y + (Me.Center.Y - pin.Y) * scaleYValue
      Case SdoShapeDimensions.次元1
        For i As Integer = 0 To Me.Vertexes.Count - 1
          Me.Vertexes.Item(i).X = pin.X + (Me.Vertexes.Item(i).X - pin.X) * scaleXValue
          Me.Vertexes.Item(i).Y = pin.Y + (Me.Vertexes.Item(i).Y - pin.Y) * scaleYValue
        Next
        For i As Integer = 0 To Me.VertexesChildCount - 1
          For j As Integer = 0 To Me.VertexesChilds(i).Count - 1
            Me.VertexesChilds(i).Item(j).X = pin.X + (Me.VertexesChilds(i).Item(j).X - pin.X) * scaleXValue
            Me.VertexesChilds(i).Item(j).Y = pin.Y + (Me.VertexesChilds(i).Item(j).Y - pin.Y) * scaleYValue
          Next
        Next
        Select Case Me.ShapeType
          Case SdoShapeTypes.円弧, SdoShapeTypes.円
            Me.Center.X = pin.X + (Me.Center.X - pin.X) * scaleXValue
            Me.Center.Y = pin.Y + (Me.Center.Y - pin.Y) * scaleYValue
            ' Arcs and circles scale the radius by the X factor only, so unequal factors keep them
            ' circular.
            Me.Radius = Me.Radius * scaleXValue
        End Select
      Case SdoShapeDimensions.次元2
        ' 2-D boxes recompute pin, width and height in their own routine.
        ChangeScaleSubForRectType(pin, scaleXValue, scaleYValue)
    End Select

    'FunctionPoint
    For i As Integer = 0 To Me.FunctionPoints.Count - 1
      ' Function points are scaled with the same formula as the geometry.
      Me.FunctionPoints(i).Location.X = pin.X + (Me.FunctionPoints(i).Location.X - pin.X) * scaleXValue
      Me.FunctionPoints(i).Location.Y = pin.Y + (Me.FunctionPoints(i).Location.Y - pin.Y) * scaleYValue
    Next
  End Sub

  ''' <summary></summary>
  ''' <param name="pin"></param>
  ''' <param name="scaleXValue"></param>
  ''' <param name="scaleYValue"></param>
  ''' <remarks></remarks>
  Friend Sub ChangeScaleSubForRectType(ByVal pin As SdoPoint, ByVal scaleXValue As Double, ByVal scaleYValue As Double)
    '点1である
    _pin.X = pin.X + (_pin.X - pin.X) * scaleXValue
    ' The pin is scaled like any other point.
    _pin.Y = pin.Y + (_pin.Y - pin.Y) * scaleYValue

    ' At exactly 0 or 180 degrees the box axes line up with X and Y, so width and height scale
    ' directly. At any other angle the current work corners are scaled, the corner farthest from
    ' the scale point and the one two positions after it (its diagonal in a four-point ring) are
    ' rotated back into the box frame about the new pin, and their X and Y spans become the new
    ' width and height.
    Select Case Me._angle
      Case 0, 180
        Me.Width = Me.Width * scaleXValue
        Me.Height = Me.Height * scaleYValue
      Case Else
        Dim wd As New SdoPointCollection(Me.WorkDatas)
        Dim max As Double = 0, maxIndex As Integer = -1
        For i As Integer = 0 To wd.Count - 1
          wd.Item(i).X = pin.X + (wd.Item(i).X - pin.X) * scaleXValue
          wd.Item(i).Y = pin.Y + (wd.Item(i).Y - pin.Y) * scaleYValue
          Dim d As Double = SdoTools.GetPointDistance(pin, wd.Item(i))
          If maxIndex < 0 OrElse d > max Then
            max = d
            maxIndex = i
          End If
        Next
        ' The diagonal index wraps modulo 4, so WorkDatas must hold exactly the four box corners.
        ' Example: farthest corner 3 gives 5, wrapped to 1.
        Dim p2index As Integer = maxIndex + 2
        If p2index >= 4 Then p2index -= 4
        Dim p1 As SdoPoint = wd.Item(maxIndex)
        Dim p2 As SdoPoint = wd.Item(p2index)
        p1 = SdoTools.GetRotationPoint(p1, _pin, -_angleRadians)
        p2 = SdoTools.GetRotationPoint(p2, _pin, -_angleRadians)

        Width = Math.Abs(p1.X - p2.X)
        Height = Math.Abs(p1.Y - p2.Y)
    End Select
  End Sub

#End Region

#Region "反転"

  ''' <summary></summary>
  ''' <param name="pinX">線対称軸のX座標</param>
  ''' <remarks>各図形に存在する子図形がある場合、子図形を移動した後多角形の座標等を作成する</remarks>
  Public Overridable Sub ReverseHorizon(ByVal pinX As Double, Optional ByVal ignoreSync As Boolean = False)
    '子の反転
    For Each childKey As Integer In Me.ChildShapeKeys
      ' Mirrors across the vertical line x = pinX: each X becomes 2*pinX - X, then rounded.
      ' Example: pinX 5 maps X 2 to 8. Children that follow their parent are mirrored and
      ' refreshed first.
      With Me._ownerCollection.Item(childKey)
        If Not .ParentAsync Then '親追従なしでない場合移動
          .ReverseHorizon(pinX)
          .Refresh()
        End If
      End With
    Next
    ' 0-D shapes mirror Center, 1-D shapes mirror every vertex and hole vertex, and 2-D boxes
    ' mirror their pin.
    Select Case Me.ShapeDimension
      Case SdoShapeDimensions.次元0
        Me.Center.X = SdoPoint.GetRoundPointValue(pinX * 2 - Me.Center.X)
      Case SdoShapeDimensions.次元1
        For i As Integer = 0 To Me.Vertexes.Count - 1
          Me.Vertexes.Item(i).X = SdoPoint.GetRoundPointValue(pinX * 2 - Me.Vertexes.Item(i).X)
        Next
        For i As Integer = 0 To Me.VertexesChildCount - 1
          For j As Integer = 0 To Me.VertexesChilds(i).Count - 1
            Me.VertexesChilds(i).Item(j).X = SdoPoint.GetRoundPointValue(pinX * 2 - Me.VertexesChilds(i).Item(j).X)
          Next
        Next
        Select Case Me.ShapeType
          Case SdoShapeTypes.円弧
            'ここで処理すると、円弧のvertexesの方向
            Me.Center.X = SdoPoint.GetRoundPointValue(pinX * 2 - Me.Center.X)
            ' Arcs also swap their endpoints so the mirrored arc keeps its drawing direction.
            Dim v As SdoPoint = Me.Vertexes.Item(0)
            Me.Vertexes.Item(0) = Me.Vertexes.Item(1)
            Me.Vertexes.Item(1) = v
          Case SdoShapeTypes.円
            Me.Center.X = SdoPoint.GetRoundPointValue(pinX * 2 - Me.Center.X)
        End Select
      Case SdoShapeDimensions.次元2
        Me._pin.X = SdoPoint.GetRoundPointValue(pinX * 2 - Me._pin.X)
        ' The angle flip and the left/right anchor swap apply to roots, to shapes that follow
        ' their parent, or whenever ignoreSync is set. A ParentAsync child keeps its angle and
        ' anchor and only has its pin mirrored. Centre anchors stay as they are.
        If Me._parentShapeKey = -1 OrElse Not Me.ParentAsync OrElse ignoreSync Then '上位図形関連
          Me._angle = SdoTools.RoundAngleDegrees(SdoMath.RepairDegrees(-Me._angle))
          Me._angleRadians = SdoMath.Radians(Me._angle)
          Select Case Me._pinType
            Case SdoShapePinTypes.LeftTop : Me._pinType = SdoShapePinTypes.RightTop
            Case SdoShapePinTypes.LeftMiddle : Me._pinType = SdoShapePinTypes.RightMiddle
            Case SdoShapePinTypes.LeftBottom : Me._pinType = SdoShapePinTypes.RightBottom
            Case SdoShapePinTypes.RightTop : Me._pinType = SdoShapePinTypes.LeftTop
            Case SdoShapePinTypes.RightMiddle : Me._pinType = SdoShapePinTypes.LeftMiddle
            Case SdoShapePinTypes.RightBottom : Me._pinType = SdoShapePinTypes.LeftBottom
          End Select
        End If
    End Select
    ' Function points are mirrored for every dimension.
    For i As Integer = 0 To Me.FunctionPoints.Count - 1
      Me.FunctionPoints(i).Location.X = SdoPoint.GetRoundPointValue(pinX * 2 - Me.FunctionPoints(i).Location.X)
    Next
  End Sub

  ''' <summary></summary>
  ''' <param name="pinY">線対象軸のY座標</param>
  ''' <remarks>各図形に存在する子図形がある場合、子図形を移動した後多角形の座標等を作成する</remarks>
  Public Overridable Sub ReverseVertical(ByVal pinY As Double, Optional ByVal ignoreSync As Boolean = False)
    '子の反転
    For Each childKey As Integer In Me.ChildShapeKeys
      ' Same scheme as ReverseHorizon on the Y axis: Y becomes 2*pinY - Y (pinY 5 maps 2 to 8),
      ' children that follow their parent go first, arcs swap endpoints, and 2-D boxes negate the
      ' angle and swap top and bottom anchors while middle anchors stay.
      With Me._ownerCollection.Item(childKey)
        If Not .ParentAsync Then '親追従なしでない場合移動
          .ReverseVertical(pinY)
          .Refresh()
        End If
      End With
    Next

    Select Case Me.ShapeDimension
      Case SdoShapeDimensions.次元0
        Me.Center.Y = SdoPoint.GetRoundPointValue(pinY * 2 - Me.Center.Y)
      Case SdoShapeDimensions.次元1
        For i As Integer = 0 To Me.Vertexes.Count - 1
          Me.Vertexes.Item(i).Y = SdoPoint.GetRoundPointValue(pinY * 2 - Me.Vertexes.Item(i).Y)
        Next
        For i As Integer = 0 To Me.VertexesChildCount - 1
          For j As Integer = 0 To Me.VertexesChilds(i).Count - 1
            Me.VertexesChilds(i).Item(j).Y = SdoPoint.GetRoundPointValue(pinY * 2 - Me.VertexesChilds(i).Item(j).Y)
          Next
        Next
        Select Case Me.ShapeType
          Case SdoShapeTypes.円弧
            'ここで処理すると、円弧のvertexesの方向
            Me.Center.Y = SdoPoint.GetRoundPointValue(pinY * 2 - Me.Center.Y)
            Dim v As SdoPoint = Me.Vertexes.Item(0)
            Me.Vertexes.Item(0) = Me.Vertexes.Item(1)
            Me.Vertexes.Item(1) = v
          Case SdoShapeTypes.円
            Me.Center.Y = SdoPoint.GetRoundPointValue(pinY * 2 - Me.Center.Y)
        End Select
      Case SdoShapeDimensions.次元2
        Me._pin.Y = SdoPoint.GetRoundPointValue(pinY * 2 - Me._pin.Y)
        If Me._parentShapeKey = -1 OrElse Not Me.ParentAsync OrElse ignoreSync Then '上位図形関連
          Me._angle = SdoTools.RoundAngleDegrees(SdoMath.RepairDegrees(-Me._angle))
          Me._angleRadians = SdoMath.Radians(Me._angle)
          Select Case Me._pinType
            Case SdoShapePinTypes.LeftTop : Me._pinType = SdoShapePinTypes.LeftBottom
            Case SdoShapePinTypes.LeftBottom : Me._pinType = SdoShapePinTypes.LeftTop
            Case SdoShapePinTypes.CenterTop : Me._pinType = SdoShapePinTypes.CenterBottom
            Case SdoShapePinTypes.CenterBottom : Me._pinType = SdoShapePinTypes.CenterTop
            Case SdoShapePinTypes.RightTop : Me._pinType = SdoShapePinTypes.RightBottom
            Case SdoShapePinTypes.RightBottom : Me._pinType = SdoShapePinTypes.RightTop
          End Select
        End If
    End Select
    For i As Integer = 0 To Me.FunctionPoints.Count - 1
      Me.FunctionPoints(i).Location.Y = SdoPoint.GetRoundPointValue(pinY * 2 - Me.FunctionPoints(i).Location.Y)
    Next
  End Sub

#End Region

#Region "図形の情報取得"

#Region "サイズ"

  ''' <summary>
  ''' 図形の長さ
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function Length() As Double
    ' Circles use 2πr. Ellipses use the approximation 2π·sqrt((a² + b²)/2) with a and b the half
    ' width and half height. Text, image and group return 0. Everything else sums the work-point
    ' segments, plus the closing edge when closed; hole rings are not included. Example: a closed
    ' 3-4-5 triangle gives 12.
    Dim rtn As Double = 0
    Select Case Me.ShapeType
      Case SdoShapeTypes.円
        rtn = 2 * Math.PI * Me.Radius
      Case SdoShapeTypes.楕円
        rtn = 2 * Math.PI * Math.Sqrt(((Me.Width / 2) ^ 2 + (Me.Height / 2) ^ 2) / 2)
      Case SdoShapeTypes.テキスト, SdoShapeTypes.イメージ, SdoShapeTypes.グループ
        '対象外
      Case Else
        If Me.ShapeDimension <> SdoShapeDimensions.次元0 Then
          Dim pointList As SdoPointCollection = Me.WorkDatas
          If pointList.Count > 0 Then
            For i As Integer = 0 To pointList.Count - 2
              rtn += SdoTools.GetPointDistance(pointList.Item(i).X, pointList.Item(i).Y, _
                                               pointList.Item(i + 1).X, pointList.Item(i + 1).Y)
            Next
            If Me.Closed Then
              rtn += SdoTools.GetPointDistance(pointList.Item(pointList.Count - 1).X, pointList.Item(pointList.Count - 1).Y, _
                                               pointList.Item(0).X, pointList.Item(0).Y)
            End If
          End If
        End If
    End Select
    Return rtn
  End Function

  ''' <summary>
  ''' 図形の面積
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function Area() As Double
    ' Computes this shape's own area, divides it by 1000², then adds each child's Area, which is
    ' already divided. The total is therefore in a squared unit a thousand times larger than the
    ' drawing unit. Example: a 2000 by 3000 rectangle gives 6.
    Dim rtn As Double = 0
    Select Case Me.ShapeType
      Case SdoShapeTypes.円
        rtn = Me.Radius ^ 2 * Math.PI
      Case SdoShapeTypes.楕円
        rtn = (Me.Width / 2) * (Me.Height / 2) * Math.PI
      Case SdoShapeTypes.領域
        ' Regions subtract each hole's area from the outer polygon's; absolute values make the
        ' ring direction irrelevant.
        rtn = Math.Abs(SdoTools.GetPolygonArea(Me.WorkDatas))
        For i As Integer = 0 To Me.WorkDataChildCount - 1
          rtn -= Math.Abs(SdoTools.GetPolygonArea(Me.WorkDataChilds(i)))
        Next
      Case SdoShapeTypes.長方形, SdoShapeTypes.イメージ
        rtn = Me.Width * Me.Height
      Case Else
        'テキスト, SdoShape.ShapeTypes.グループ
        rtn = 0
        ' Other closed 1-D shapes use their polygon area; text and groups contribute nothing of
        ' their own.
        If Me.ShapeDimension = SdoShapeDimensions.次元1 AndAlso Me.Closed Then
          rtn = Math.Abs(SdoTools.GetPolygonArea(Me.WorkDatas))
        End If
    End Select
    rtn = rtn / (1000 ^ 2)
    '子の面積
    For Each childKey As Integer In Me.ChildShapeKeys
      Dim shape As SdoShape = Me._ownerCollection.Item(childKey)
      rtn += shape.Area
    Next
    Return rtn
  End Function

#Region "回転"

#Region "相対角度"

  ''' <summary>相対角度</summary>
  ''' <remarks></remarks>
  Protected _angle As Double = 0

  ''' <summary>回転角(単位：度)</summary>
  ''' <remarks>Length.X,Lengthから若干誤差の発生した、もとに戻す処理...などは行わない。</remarks>
  Public Property Angle() As Double
    Get
      Return _angle
    End Get
    Set(ByVal value As Double)
      ' A different value is normalised, and the shape and its following children are rotated
      ' about the pin by the difference. For 2-D shapes the stored angle is then set directly.
      ' Example: going from 30 to 45 rotates by 15 degrees, converted to radians. For other
      ' dimensions the vertexes turn but _angle stays as it was.
      If value <> _angle Then
        '新しい角度の値
        Dim newAngle As Double = SdoMath.RepairDegrees(value) '内部で扱える値に変換

        '現在の角度から新しい角度に回転
        Me.RotationRelative(Me._pin, SdoMath.Radians(newAngle - _angle))

        '次元が2の時のみ_angleを変更する
        If Me.ShapeDimension = SdoShapeDimensions.次元2 Then
          _angle = newAngle
          _angleRadians = SdoMath.Radians(newAngle)
        End If
      End If
    End Set
  End Property

  ''' <summary></summary>
  Protected _angleRadians As Double = 0

  ''' <summary>
  ''' Radian copy of Angle, kept in step by every method that changes the angle.
  ''' </summary>
  Public ReadOnly Property AngleRadians() As Double
    Get
      Return _angleRadians
    End Get
  End Property

#End Region

#Region "絶対角度"

  ''' <summary></summary>
  Public ReadOnly Property AbsoluteAngle() As Double
    Get
      'ShapeMonitorによる原形図形の場合使用できない?ー＞とりあえずそれを含めて運用
      Dim pk As Integer = Me._parentShapeKey
      ' Adds this shape's angle to every ancestor's angle up to the root, then normalises.
      ' Example: 30 on a child of a 45-degree parent gives 75. ParentAsync is ignored here, and
      ' every ancestor key must exist.
      Dim totalAngle As Double = Me._angle
      While pk <> -1
        totalAngle += Me._ownerCollection.Item(pk)._angle
        pk = Me._ownerCollection.Item(pk)._parentShapeKey
      End While
      totalAngle = SdoMath.RepairDegrees(totalAngle)
      Return totalAngle
    End Get
  End Property

#End Region

#End Region

#End Region

#Region "単一Functionpoint情報取得"

  ''' <summary>
  ''' 指定されたタイプの最初のFunctionPointの添え字を返す
  ''' </summary>
  ''' <param name="type"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function FunctionPointFirstIndex(ByVal type As SdoFunctionPointTypes) As Integer
    ' Returns -1 when no function point has the type.
    Dim rtn As Integer = -1

    With Me.FunctionPoints
      For i As Integer = 0 To .Count - 1
        If .Item(i).Type = type Then
          rtn = i : Exit For
        End If
      Next
    End With
    Return rtn
  End Function

  ''' <summary>
  ''' 最初に見つかったLocationPointを取得します。
  ''' </summary>
  ''' <param name="result"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function FirstLocationPoint(ByRef result As SdoPoint) As Boolean
    ' This shape's own function points are searched first, then descendants in the depth-first
    ' order GetAllChildShapeList produces.
    Dim rtn As Boolean = Me.FunctionPoints.FirstLocationPoint(result)
    If Not rtn Then
      '子図形から検索
      Dim childs As SdoShapeList = Me.GetAllChildShapeList
      For Each child As SdoShape In childs
        If child.FunctionPoints.FirstLocationPoint(result) Then
          rtn = True
          Exit For
        End If
      Next
    End If
    Return rtn
  End Function

#Region "子孫図形複数情報"

  ''' <summary></summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function GetAllChildShapeList() As SdoShapeList
    ' Depth-first pre-order: each child is followed at once by its own descendants. Keys missing
    ' from the collection are skipped.
    Dim rtn As New SdoShapeList
    For Each childKey As Integer In Me.ChildShapeKeys
      If Me._ownerCollection.Contains(childKey) Then
        Dim child As SdoShape = Me._ownerCollection.Item(childKey)
        rtn.Add(child)
        rtn.AddRange(child.GetAllChildShapeList)
      End If
    Next
    Return rtn
  End Function

  ''' <summary>
  ''' 内部処理すべてにおいて、塗に変わり得る図形に対してはFalseを返す。
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function IsLineGeometry() As Boolean
    ' Zero-dimension shapes, text and groups have no line geometry of their own; everything else
    ' does.
    Dim rtn As Boolean = False
    If Me.ShapeDimension <> SdoShapeDimensions.次元0 AndAlso _
       Me.ShapeType <> SdoShapeTypes.テキスト AndAlso _
       Me.ShapeType <> SdoShapeTypes.グループ Then
      'ShapeDimension=0, Type=テキスト, Type=グループは線で入らないもの
      rtn = True
    End If
    Return rtn
  End Function

  ''' <summary>
  ''' 自図形と子孫図形の線分の一覧を返す
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function GetAllLineList() As List(Of SdoLine)
    ' Converts this shape and all descendants with line geometry into segments. Outer rings are
    ' closed according to Closed, and hole rings always are.
    Dim rtn As New List(Of SdoLine)
    Dim shapes As New SdoShapeList(Me)
    shapes.AddRange(Me.GetAllChildShapeList)
    For Each shape As SdoShape In shapes
      If shape.IsLineGeometry Then
        '外周座標の変換
        If shape.WorkDatas.Count <> 0 Then
          rtn.AddRange(shape.WorkDatas.ToLineList(shape.Closed))
        End If
        '周囲座標の変換
        For j As Integer = 0 To shape.WorkDataChildCount - 1
          If shape.WorkDataChilds(j).Count <> 0 Then
            rtn.AddRange(shape.WorkDataChilds(j).ToLineList(True))
          End If
        Next
      End If
    Next
    Return rtn
  End Function

#End Region

#Region "子孫含Function Point"

  ''' <summary>
  ''' Own function points first, then each child's subtree in key order. Unlike GetAllChildShapeList
  ''' it does not check Contains, so every child key must exist.
  ''' </summary>
  Public Overridable Function GetAllFunctionPoints() As List(Of SdoFunctionPoint)
    Dim rtn As New List(Of SdoFunctionPoint)
    '自shape
    For i As Integer = 0 To FunctionPoints.Count - 1
      rtn.Add(FunctionPoints(i))
    Next
    '子shape
    For Each childKey As Integer In Me.ChildShapeKeys
      Dim shape As SdoShape = Me._ownerCollection.Item(childKey)
      rtn.AddRange(shape.GetAllFunctionPoints)
    Next
    Return rtn
  End Function

#End Region

#End Region

#Region "親子判定"

  ''' <summary>
  ''' 指定図形が自図形または自図形の子孫かどうか
  ''' </summary>
  ''' <param name="childShapeKey"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function ContainsChildShape(ByVal childShapeKey As Integer) As Boolean
    ' Walks up from the candidate through parent keys and returns True on reaching this shape,
    ' False on reaching a root. Example: asking A about C where C is under B under A checks C,
    ' then B, then A. The candidate and its ancestors must exist in the collection.
    Dim rtn As Boolean = False
    If Me.Key = childShapeKey Then
      rtn = True
    Else
      Dim child As SdoShape = Me._ownerCollection.Item(childShapeKey)
      If child._parentShapeKey = -1 Then
        rtn = False
      Else
        rtn = Me.ContainsChildShape(child._parentShapeKey)
      End If
      child = Nothing
    End If
    Return rtn
  End Function

#End Region

#End Region

#Region "再計算"

  ''' <summary>作業用座標などを再計算する</summary>
  ''' <remarks></remarks>
  Public Overridable Sub Refresh()
    ' Rebuilds only this shape, not its children.
    Me.Refresh(False)
  End Sub

  ''' <summary>作業用座標などを再計算する</summary>
  ''' <param name="child">子図形も再計算する場合True</param>
  ''' <remarks></remarks>
  Public Overridable Sub Refresh(ByVal child As Boolean)
    ' With child True, descendants are refreshed first, so their rectangles and handles are
    ' current before this shape rebuilds.
    If child Then
      For Each childKey As Integer In Me.ChildShapeKeys
        Me._ownerCollection.Item(childKey).Refresh(child)
      Next
    End If
    ' Print width and hatching are recomputed for the page's paper scale (1.0 when detached)
    ' before RefreshBefore, so the subclass already sees the updated effective LineWidth while
    ' building work points.
    Dim paperScale As Double = If(Me.Page IsNot Nothing, Me.Page.PaperScale, 1.0)
    Me._linePrintWidth.Refresh(paperScale)
    Me._hatching.Refresh(paperScale)
    ' RefreshBefore builds unrotated work points; they are then rotated once about the pin by the
    ' shape angle, so subclasses must produce unrotated coordinates.
    Me.RefreshBefore()
    Me.WorkDatas.Rotation(Me._pin, Me._angleRadians)
    For i As Integer = 0 To Me.WorkDataChildCount - 1
      Me.WorkDataChilds(i).Rotation(Me._pin, Me._angleRadians)
    Next
    ' Key indexes, rectangles and edit handles are updated only after the work points are final.
    Me.RefreshAfter()
  End Sub

  ''' <summary>作業用座標を作成する</summary>
  ''' <remarks></remarks>
  Protected MustOverride Sub RefreshBefore()

  ''' <summary>作業用座標作成後の処理</summary>
  ''' <remarks></remarks>
  Protected Overridable Sub RefreshAfter()
    ' Keeps three key indexes on the owner collection in step with this shape: sync points, shapes
    ' with function points, and shapes with tip connections. Each key is added or removed so it
    ' appears at most once. A detached shape skips this part.
    If Me._ownerCollection IsNot Nothing Then
      '図面間表示位置同期点
      If Me.ShapeType = SdoShapeTypes.図面間表示位置同期点 Then
        If Not Me._ownerCollection.StartingPointShapeKeys.Contains(Me.Key) Then
          Me._ownerCollection.StartingPointShapeKeys.Add(Me.Key)
        End If
      ElseIf Me._ownerCollection.StartingPointShapeKeys.Contains(Me.Key) Then
        Me._ownerCollection.StartingPointShapeKeys.Remove(Me.Key)
      End If
      'FunctionPoint
      If Me.FunctionPoints.Count <> 0 Then
        If Not Me._ownerCollection.FunctionPointShapeKeys.Contains(Me.Key) Then
          Me._ownerCollection.FunctionPointShapeKeys.Add(Me.Key)
        End If
      ElseIf Me._ownerCollection.FunctionPointShapeKeys.Contains(Me.Key) Then
        Me._ownerCollection.FunctionPointShapeKeys.Remove(Me.Key)
      End If
      '線端の接続情報
      If Me.LineStartTipConnectionInfo IsNot Nothing OrElse Me.LineEndTipConnectionInfo IsNot Nothing Then
        If Not Me._ownerCollection.LineTipConnectionInfoShapeKeys.Contains(Me.Key) Then
          Me._ownerCollection.LineTipConnectionInfoShapeKeys.Add(Me.Key)
        End If
      ElseIf Me._ownerCollection.LineTipConnectionInfoShapeKeys.Contains(Me.Key) Then
        Me._ownerCollection.LineTipConnectionInfoShapeKeys.Remove(Me.Key)
      End If
    End If
    ' The bounding rectangles and edit handles are rebuilt from the new work points.
    Me.RefreshRectRegion()
    Me.CreateEditHandles()
  End Sub

  ''' <summary>外接矩形を取得する</summary>
  ''' <param name="isLineWidth">線幅を含める場合True</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Protected Overridable Function GetRectRegion(Optional ByVal isLineWidth As Boolean = False) As SdoRectRegion
    ' 0-D shapes get a zero-size box at Center. Other shapes with work points get their bounds,
    ' optionally widened by LineWidth; with no work points the box stays at the origin.
    Dim rtn As New SdoRectRegion(0, 0, 0, 0)
    If Me.ShapeDimension = SdoShapeDimensions.次元0 Then
      rtn.X1 = Me.Center.X
      rtn.Y1 = Me.Center.Y
      rtn.X2 = Me.Center.X
      rtn.Y2 = Me.Center.Y
    ElseIf Me.WorkDatas.Count > 0 Then
      rtn = Me.WorkDatas.GetRectRegion(If(isLineWidth, Me.LineWidth, 0.0F))
    End If
    ' The box is normalised before it is returned, since ContainsRectRegion and the searches read
    ' X1/Y1 as the low corner.
    rtn.Optimize()
    Return rtn
  End Function

  ''' <summary>表示範囲を取得する</summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Protected Overridable Function GetViewRectRegion() As SdoRectRegion
    ' The view box includes the line width, so thick lines count as visible where they overhang.
    Return Me.GetRectRegion(True)
  End Function

  ''' <summary>
  ''' RectRegion excludes line width and serves hit tests and searches; ViewRectRegion includes it
  ''' and serves visibility checks.
  ''' </summary>
  Protected Overridable Sub RefreshRectRegion()
    Me.RectRegion = Me.GetRectRegion(False)
    Me.ViewRectRegion = Me.GetViewRectRegion()
  End Sub

#End Region

#Region "編集ハンドル作成"

  ''' <summary>編集ハンドルを作成する</summary>
  ''' <remarks></remarks>
  Public Overridable Sub CreateEditHandles()
    ' The collection is created on first use and then cleared and rebuilt on each call.
    If Me._editHandles Is Nothing Then
      Me._editHandles = New SdoShapeEditHandleCollection
    End If

    Select Case Me.ShapeType
      Case SdoShapeTypes.線分
        Me._editHandles.Clear()
        ' Lines get start, end and a move handle at the pin.
        Me._editHandles.Add(SdoShapeEditHandleTypes.始点, Me.Vertexes.Item(0), Me.MoveLocked, Me.SizeLocked, False, -1, False, SdoFunctionPointTypes.ConnectPoint)
        Me._editHandles.Add(SdoShapeEditHandleTypes.終点, Me.Vertexes.Item(1), Me.MoveLocked, Me.SizeLocked, False, -1, False, SdoFunctionPointTypes.ConnectPoint)
        Me._editHandles.Add(SdoShapeEditHandleTypes.移動, Me._pin, Me.MoveLocked, Me.SizeLocked, False, -1, False, SdoFunctionPointTypes.ConnectPoint)
      Case SdoShapeTypes.長方形, SdoShapeTypes.楕円, SdoShapeTypes.イメージ, SdoShapeTypes.グループ
        Me.CreateEditHandlesOfRectType(False)
      Case SdoShapeTypes.円
        Me._editHandles.Clear()
        ' Circles get a radius handle at Center plus Radius along X, and a move handle at Center
        ' flagged as the pin.
        Dim p As New SdoPoint(Me.Center.X + Me.Radius, Me.Center.Y)
        Me._editHandles.Add(SdoShapeEditHandleTypes.始点, p, Me.MoveLocked, Me.SizeLocked, False, -1, False, SdoFunctionPointTypes.ConnectPoint)
        Me._editHandles.Add(SdoShapeEditHandleTypes.移動, Me.Center, Me.MoveLocked, Me.SizeLocked, True, -1, False, SdoFunctionPointTypes.ConnectPoint)
      Case SdoShapeTypes.スプライン, SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン
        Me._editHandles.Clear()
        ' Splines and polylines need two vertexes: start, one joint per inner vertex carrying its
        ' index, and end.
        If Me.Vertexes.Count >= 2 Then
          Me._editHandles.Add(SdoShapeEditHandleTypes.始点, Me.Vertexes.Item(0), Me.MoveLocked, Me.SizeLocked, False, -1, False, SdoFunctionPointTypes.ConnectPoint)
          For i As Integer = 1 To Me.Vertexes.Count - 2
            Me._editHandles.Add(SdoShapeEditHandleTypes.結合点, Me.Vertexes.Item(i), Me.MoveLocked, Me.SizeLocked, False, i, False, SdoFunctionPointTypes.ConnectPoint)
          Next
          Me._editHandles.Add(SdoShapeEditHandleTypes.終点, Me.Vertexes.Item(Me.Vertexes.Count - 1), Me.MoveLocked, Me.SizeLocked, False, -1, False, SdoFunctionPointTypes.ConnectPoint)
        End If
      Case SdoShapeTypes.領域
        Me._editHandles.Clear()
        ' Regions get a move handle on every outline and hole point, flagged where it coincides
        ' with the pin, plus the pin itself when no point matched. A move-locked region gets no
        ' handles here.
        If Not Me.MoveLocked Then
          Dim pinFound As Boolean = False
          For i As Integer = 0 To Me.WorkDatas.Count - 1
            Dim p As SdoPoint = Me.WorkDatas.Item(i)
            Dim isPin As Boolean = p.Identical(Me._pin)
            If isPin Then
              pinFound = True
            End If
            Me._editHandles.Add(SdoShapeEditHandleTypes.移動, p, Me.MoveLocked, Me.SizeLocked, isPin, -1, False, SdoFunctionPointTypes.ConnectPoint)
          Next
          For i As Integer = 0 To Me.WorkDataChildCount - 1
            For j As Integer = 0 To Me.WorkDataChilds(i).Count - 1
              Dim p As SdoPoint = Me.WorkDataChilds(i).Item(j)
              Dim isPin As Boolean = p.Identical(Me._pin)
              If isPin Then
                pinFound = True
              End If
              Me._editHandles.Add(SdoShapeEditHandleTypes.移動, p, Me.MoveLocked, Me.SizeLocked, isPin, -1, False, SdoFunctionPointTypes.ConnectPoint)
            Next
          Next
          If Not pinFound Then
            Me._editHandles.Add(SdoShapeEditHandleTypes.移動, Me._pin, Me.MoveLocked, Me.SizeLocked, True, -1, False, SdoFunctionPointTypes.ConnectPoint)
          End If
        End If
      Case Else
        Me._editHandles.Clear()
        ' Any other type gets a single move handle, at Center for 0-D shapes or at the pin
        ' otherwise.
        If Me.ShapeDimension = SdoShapeDimensions.次元0 Then
          Me._editHandles.Add(SdoShapeEditHandleTypes.移動, Me.Center, Me.MoveLocked, Me.SizeLocked, True, -1, False, SdoFunctionPointTypes.ConnectPoint)
        Else
          Me._editHandles.Add(SdoShapeEditHandleTypes.移動, Me._pin, Me.MoveLocked, Me.SizeLocked, True, -1, False, SdoFunctionPointTypes.ConnectPoint)
        End If
    End Select

    '接続点
    If Me._parentShapeKey = -1 OrElse Me.ParentAsync Then
      ' Only roots and ParentAsync shapes add connect handles. AddConnectPointEditHandle walks
      ' down through following children, so a child's function points appear among its root's
      ' handles.
      Me.AddConnectPointEditHandle(Me._editHandles)
    End If

    '子
    For Each childKey As Integer In Me.ChildShapeKeys
      ' Children rebuild their own handle sets; missing keys are skipped.
      If Me._ownerCollection.Contains(childKey) Then
        Me._ownerCollection.Item(childKey).CreateEditHandles()
      End If
    Next
  End Sub

  ''' <summary>矩形タイプの編集ハンドル位置を取得する</summary>
  ''' <param name="leftBottomPoint"></param>
  ''' <param name="pinType"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Protected Overridable Function GetEditHandlePointOfRectType(ByVal leftBottomPoint As SdoPoint, ByVal pinType As SdoShapePinTypes) As SdoPoint
    ' Places the anchor on the unrotated box from its left-bottom corner (Y up) and rotates it
    ' about the pin by the angle. Example: left-bottom (0,0), 10 by 4, angle 0, RightMiddle gives
    ' (10,2).
    Dim rtn As New SdoPoint
    Dim p As SdoPoint
    Select Case pinType
      Case SdoShapePinTypes.LeftTop
        p = New SdoPoint(leftBottomPoint.X, leftBottomPoint.Y + Me.Height)
        rtn = SdoTools.GetRotationPoint(p, Me._pin, Me._angleRadians)
      Case SdoShapePinTypes.LeftMiddle
        p = New SdoPoint(leftBottomPoint.X, leftBottomPoint.Y + Me.Height / 2)
        rtn = SdoTools.GetRotationPoint(p, Me._pin, Me._angleRadians)
      Case SdoShapePinTypes.LeftBottom
        rtn = SdoTools.GetRotationPoint(leftBottomPoint, Me._pin, Me._angleRadians)
      Case SdoShapePinTypes.CenterTop
        p = New SdoPoint(leftBottomPoint.X + Me.Width / 2, leftBottomPoint.Y + Me.Height)
        rtn = SdoTools.GetRotationPoint(p, Me._pin, Me._angleRadians)
      Case SdoShapePinTypes.CenterMiddle
        p = New SdoPoint(leftBottomPoint.X + Me.Width / 2, leftBottomPoint.Y + Me.Height / 2)
        rtn = SdoTools.GetRotationPoint(p, Me._pin, Me._angleRadians)
      Case SdoShapePinTypes.CenterBottom
        p = New SdoPoint(leftBottomPoint.X + Me.Width / 2, leftBottomPoint.Y)
        rtn = SdoTools.GetRotationPoint(p, Me._pin, Me._angleRadians)
      Case SdoShapePinTypes.RightTop
        p = New SdoPoint(leftBottomPoint.X + Me.Width, leftBottomPoint.Y + Me.Height)
        rtn = SdoTools.GetRotationPoint(p, Me._pin, Me._angleRadians)
      Case SdoShapePinTypes.RightMiddle
        p = New SdoPoint(leftBottomPoint.X + Me.Width, leftBottomPoint.Y + Me.Height / 2)
        rtn = SdoTools.GetRotationPoint(p, Me._pin, Me._angleRadians)
      Case SdoShapePinTypes.RightBottom
        p = New SdoPoint(leftBottomPoint.X + Me.Width, leftBottomPoint.Y)
        rtn = SdoTools.GetRotationPoint(p, Me._pin, Me._angleRadians)
    End Select
    Return rtn
  End Function

  ''' <summary>矩形タイプの編集ハンドルを作成する</summary>
  ''' <param name="allMove">すべて移動ハンドルにする場合True</param>
  ''' <remarks></remarks>
  Protected Overridable Sub CreateEditHandlesOfRectType(ByVal allMove As Boolean)
    ' Degenerate boxes get move handles only; a full box gets nine.
    Me._editHandles.Clear()
    Dim leftBottom As SdoPoint = Me.GetLeftBottomPoint

    '点
    If Me.Width = 0 AndAlso Me.Height = 0 Then
      ' A zero-size box gets one move handle at its pin anchor.
      Dim handleType As SdoShapeEditHandleTypes = SdoShapeEditHandleTypes.移動
      Dim p As SdoPoint = Me.GetEditHandlePointOfRectType(leftBottom, Me._pinType)
      Me._editHandles.Add(handleType, p, Me.MoveLocked, True, -1)
      Exit Sub
    End If

    '縦線
    If Me.Width = 0 Then
      ' A zero-width box gets three move handles along the left edge (bottom, middle, top), each
      ' flagged as pin when its row matches the pin type's row.
      Dim handleType As SdoShapeEditHandleTypes = SdoShapeEditHandleTypes.移動
      For i As Integer = 0 To 2
        Dim pt As SdoShapePinTypes
        Select Case i
          Case 0 : pt = SdoShapePinTypes.LeftBottom
          Case 1 : pt = SdoShapePinTypes.LeftMiddle
          Case 2 : pt = SdoShapePinTypes.LeftTop
        End Select
        Dim p As SdoPoint = Me.GetEditHandlePointOfRectType(leftBottom, pt)
        Dim isPin As Boolean = False
        Select Case pt
          Case SdoShapePinTypes.LeftBottom
            Select Case Me._pinType
              Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
                isPin = True
            End Select
          Case SdoShapePinTypes.LeftMiddle
            Select Case Me._pinType
              Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
                isPin = True
            End Select
          Case SdoShapePinTypes.LeftTop
            Select Case Me._pinType
              Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                isPin = True
            End Select
        End Select
        Me._editHandles.Add(handleType, p, Me.MoveLocked, isPin, -1)
      Next
      Exit Sub
    End If

    '横線
    If Me.Height = 0 Then
      ' A zero-height box gets three move handles along the bottom (left, centre, right), each
      ' flagged as pin when its column matches the pin type's column.
      Dim handleType As SdoShapeEditHandleTypes = SdoShapeEditHandleTypes.移動
      For i As Integer = 0 To 2
        Dim pt As SdoShapePinTypes
        Select Case i
          Case 0 : pt = SdoShapePinTypes.LeftBottom
          Case 1 : pt = SdoShapePinTypes.CenterBottom
          Case 2 : pt = SdoShapePinTypes.RightBottom
        End Select
        Dim p As SdoPoint = Me.GetEditHandlePointOfRectType(leftBottom, pt)
        Dim isPin As Boolean = False
        Select Case pt
          Case SdoShapePinTypes.LeftBottom
            Select Case Me._pinType
              Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
                isPin = True
            End Select
          Case SdoShapePinTypes.CenterBottom
            Select Case Me._pinType
              Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
                isPin = True
            End Select
          Case SdoShapePinTypes.RightBottom
            Select Case Me._pinType
              Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
                isPin = True
            End Select
        End Select
        Me._editHandles.Add(handleType, p, Me.MoveLocked, isPin, -1)
      Next
      Exit Sub
    End If

    '矩形
    For i As Integer = 0 To 8
      ' Nine handles in a fixed order: left-bottom, up the left side, across the top, down the
      ' right side, centre-bottom, and the centre last.
      Dim pt As SdoShapePinTypes = SdoShapePinTypes.LeftBottom
      Select Case i
        Case 0 : pt = SdoShapePinTypes.LeftBottom
        Case 1 : pt = SdoShapePinTypes.LeftMiddle
        Case 2 : pt = SdoShapePinTypes.LeftTop
        Case 3 : pt = SdoShapePinTypes.CenterTop
        Case 4 : pt = SdoShapePinTypes.RightTop
        Case 5 : pt = SdoShapePinTypes.RightMiddle
        Case 6 : pt = SdoShapePinTypes.RightBottom
        Case 7 : pt = SdoShapePinTypes.CenterBottom
        Case 8 : pt = SdoShapePinTypes.CenterMiddle
      End Select
      Dim isPin As Boolean = (Me._pinType = pt)
      Dim handleType As SdoShapeEditHandleTypes = SdoShapeEditHandleTypes.移動
      ' The pin anchor is always a move handle, and so is every handle when allMove or SizeLocked
      ' is set; the rest become resize handles from GetHandleType.
      If Not isPin AndAlso Not allMove AndAlso Not Me.SizeLocked Then
        handleType = SdoShapeEditHandle.GetHandleType(pt)
      End If
      Dim p As SdoPoint = Me.GetEditHandlePointOfRectType(leftBottom, pt)
      Me._editHandles.Add(handleType, p, Me.MoveLocked, isPin, -1)
    Next
  End Sub

  ''' <summary>接続点の編集ハンドルを追加する</summary>
  ''' <param name="editHandles"></param>
  ''' <remarks></remarks>
  Protected Sub AddConnectPointEditHandle(ByVal editHandles As SdoShapeEditHandleCollection)
    '子
    For Each childKey As Integer In Me.ChildShapeKeys
      ' Following children add their function points first, so the whole tree's connect points
      ' land in one collection.
      Dim child As SdoShape = Me._ownerCollection.Item(childKey)
      If Not child.ParentAsync Then
        child.AddConnectPointEditHandle(editHandles)
      End If
    Next
    'FunctionPoint
    With Me.FunctionPoints
      ' Each function point becomes a move handle marked True in the seventh argument and tagged
      ' with the point's type.
      For i As Integer = 0 To .Count - 1
        editHandles.Add(SdoShapeEditHandleTypes.移動, .Item(i).Location, Me.MoveLocked, Me.SizeLocked, False, -1, True, Me.FunctionPoints(i).Type)
      Next
    End With
  End Sub

#End Region

#Region "表示"

  ''' <summary>図形が表示されるようにスクロールする</summary>
  ''' <param name="pixelMargin"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function EnsureVisible(ByVal pixelMargin As Integer) As Boolean
    ' A detached shape returns False without scrolling; otherwise the page's result for the
    ' bounding box is returned.
    Dim rtn As Boolean = False
    If Me.Page IsNot Nothing Then
      rtn = Me.Page.EnsureVisible(Me.RectRegion, pixelMargin)
    End If
    Return rtn
  End Function

  ''' <summary>図形が中央に表示されるようにスクロールする</summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function CenterVisible() As Boolean
    ' Same rule as EnsureVisible, centring the bounding box instead.
    Dim rtn As Boolean = False
    If Me.Page IsNot Nothing Then
      rtn = Me.Page.CenterVisible(Me.RectRegion)
    End If
    Return rtn
  End Function

#End Region

#Region "交点・領域"

  ''' <summary>指定線分との交点を取得する</summary>
  ''' <param name="lineP1"></param>
  ''' <param name="lineP2"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetLineIntersectPoints(ByVal lineP1 As SdoPoint, ByVal lineP2 As SdoPoint) As SdoPointCollection
    ' Collects the given segment's intersections with every outline edge (the closing edge only
    ' when closed) and every hole edge (holes are always closed). Points already collected, by
    ' Contains(p, True), are skipped.
    Dim rtn As New SdoPointCollection
    Dim pc As SdoPointCollection = Me.WorkDatas
    '外周
    For i As Integer = 0 To pc.Count - 2
      Dim p As New SdoPoint
      If SdoTools.GetLineIntersectPoint(pc.Item(i), pc.Item(i + 1), lineP1, lineP2, p) AndAlso Not rtn.Contains(p, True) Then
        rtn.Add(p)
      End If
    Next
    If Me.Closed Then
      Dim p As New SdoPoint
      If SdoTools.GetLineIntersectPoint(pc.Item(pc.Count - 1), pc.Item(0), lineP1, lineP2, p) AndAlso Not rtn.Contains(p, True) Then
        rtn.Add(p)
      End If
    End If
    '穴
    For i As Integer = 0 To Me.WorkDataChildCount - 1
      Dim p As New SdoPoint
      pc = Me.WorkDataChilds(i)
      For j As Integer = 0 To pc.Count - 2
        If SdoTools.GetLineIntersectPoint(pc.Item(j), pc.Item(j + 1), lineP1, lineP2, p) AndAlso Not rtn.Contains(p, True) Then
          rtn.Add(p)
        End If
      Next
      If SdoTools.GetLineIntersectPoint(pc.Item(pc.Count - 1), pc.Item(0), lineP1, lineP2, p) AndAlso Not rtn.Contains(p, True) Then
        rtn.Add(p)
      End If
    Next
    Return rtn
  End Function

  ''' <summary>領域を取得する</summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetRegion() As SdoRegion
    ' Wraps the current work outline and holes; it reflects the last Refresh.
    Return New SdoRegion(Me.WorkDatas, Me.WorkDataChilds, Me.WorkDataChildCount)
  End Function

#End Region

#Region "編集（座標配列低レベル)"

  ''' <summary></summary>
  ''' <param name="index">番号</param>
  ''' <remarks></remarks>
  Public Overridable Sub VertexesChildsClear(Optional ByVal index As Integer = -1)
    ' A negative index drops every hole ring and resets the count; a valid index empties that ring
    ' but keeps it counted.
    If index < 0 Then
      Me.VertexesChildCount = 0
      Array.Resize(Me.VertexesChilds, 0)
    Else
      Me.VertexesChilds(index).Clear()
    End If
  End Sub

  ''' <summary></summary>
  ''' <param name="index">番号</param>
  ''' <param name="x"></param>
  ''' <param name="y"></param>
  ''' <remarks></remarks>
  Public Overridable Sub VertexesChildAdd(ByVal index As Integer, ByVal x As Double, ByVal y As Double)
    ' Adding at or past the count grows the array to index+1 and creates a ring at that index;
    ' rings between the old count and the index stay Nothing. Example: count 1, index 3 resizes to
    ' 4, creates ring 3 and sets the count to 4.
    If index >= Me.VertexesChildCount Then
      Array.Resize(Me.VertexesChilds, index + 1)
      Me.VertexesChilds(index) = New SdoPointCollection
      Me.VertexesChildCount = index + 1
    End If
    Me.VertexesChilds(index).Add(x, y)
  End Sub

#End Region

#Region "複製"

  ''' <summary>
  ''' Creates an instance of the same runtime type through its (collection, key, layerKey)
  ''' constructor, with no collection, the same key and layer 0, then copies state through Import.
  ''' The clone is detached, so Import's LayerKey assignment cannot cache a layer and the clone's
  ''' Layer stays Nothing until it is attached and LayerKey is set again.
  ''' </summary>
  Public Overridable Function DeepClone() As SdoShape
    '同じクラスのインスタンスを作成する
    Dim rtn As SdoShape = Me.GetType.InvokeMember(Nothing, _
                                                  Reflection.BindingFlags.CreateInstance, Nothing, _
                                                  Nothing, New Object() {Nothing, Me.Key, 0})
    'プロパティをコピーする
    rtn.Import(Me)
    Return rtn
  End Function

#End Region

#Region "比較"

  ''' <summary></summary>
  ''' <param name="other"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function Compare(ByVal other As SdoShape) As Boolean
    ' Compares the non-clipboard serialized forms, so every field Serialize writes takes part and
    ' fields it omits do not.
    Return SdoSerializeData.Compare(Me.Serialize(False), other.Serialize(False))
  End Function

#End Region

#Region "Import"

  ''' <summary>
  ''' Copies geometry and links from sourceItem, then layout through ImportAttr. Key and owner are
  ''' not copied. Collection members are imported into this shape's own instances, while pin, Center
  ''' and the rectangles are assigned directly.
  ''' </summary>
  Public Overridable Sub Import(ByVal sourceItem As SdoShape)
    Me.LayerKey = sourceItem.LayerKey
    Me._parentShapeKey = sourceItem._parentShapeKey
    Me.ChildShapeKeys.Import(sourceItem.ChildShapeKeys)
    Me._pin = sourceItem._pin
    Me._pinType = sourceItem._pinType
    Me.Vertexes.Import(sourceItem.Vertexes)
    ' Hole arrays are resized to the source's length and missing entries created before each ring
    ' is imported.
    Array.Resize(Me.VertexesChilds, sourceItem.VertexesChilds.Length)
    For i As Integer = 0 To Me.VertexesChilds.Length - 1
      If Me.VertexesChilds(i) Is Nothing Then
        Me.VertexesChilds(i) = New SdoPointCollection
      End If
      Me.VertexesChilds(i).Import(sourceItem.VertexesChilds(i))
    Next
    Me.VertexesChildCount = sourceItem.VertexesChildCount
    Me.FloorLine = sourceItem.FloorLine
    Me.Width = sourceItem.Width
    Me.Height = sourceItem.Height
    Me.Center = sourceItem.Center
    Me.Radius = sourceItem.Radius
    Me._angle = sourceItem._angle
    Me._angleRadians = sourceItem._angleRadians
    Me.Closed = sourceItem.Closed
    Me.FunctionPoints.Import(sourceItem.FunctionPoints)
    ' Both tips are cleared first, so each tip present on the source is created fresh from it.
    Me.LineStartTipConnectionInfo = Nothing
    Me.LineEndTipConnectionInfo = Nothing
    If sourceItem.LineStartTipConnectionInfo Is Nothing Then
      Me.LineStartTipConnectionInfo = Nothing
    ElseIf Me.LineStartTipConnectionInfo Is Nothing Then
      Me.LineStartTipConnectionInfo = New SdoLineTipConnectionInfo(sourceItem.LineStartTipConnectionInfo)
    Else
      Me.LineStartTipConnectionInfo.Import(sourceItem.LineStartTipConnectionInfo)
    End If
    If sourceItem.LineEndTipConnectionInfo Is Nothing Then
      Me.LineEndTipConnectionInfo = Nothing
    ElseIf Me.LineEndTipConnectionInfo Is Nothing Then
      Me.LineEndTipConnectionInfo = New SdoLineTipConnectionInfo(sourceItem.LineEndTipConnectionInfo)
    Else
      Me.LineEndTipConnectionInfo.Import(sourceItem.LineEndTipConnectionInfo)
    End If
    Me.Tag = sourceItem.Tag
    Me.RectRegion = sourceItem.RectRegion
    Me.ViewRectRegion = sourceItem.ViewRectRegion
    ' Work data is copied too, so the copy can be drawn and searched before its first Refresh.
    Me.WorkDatas.Import(sourceItem.WorkDatas)
    If sourceItem.WorkDataChilds Is Nothing Then
      Array.Resize(Me.WorkDataChilds, 0)
    Else
      Array.Resize(Me.WorkDataChilds, sourceItem.WorkDataChilds.Length)
      For i As Integer = 0 To Me.WorkDataChilds.Length - 1
        If Me.WorkDataChilds(i) Is Nothing Then
          Me.WorkDataChilds(i) = New SdoPointCollection
        End If
        Me.WorkDataChilds(i).Import(sourceItem.WorkDataChilds(i))
      Next
    End If
    Me.WorkDataChildCount = sourceItem.WorkDataChildCount
    Me.VertexCornerType = sourceItem.VertexCornerType
    Me.VertexCornerRadius = sourceItem.VertexCornerRadius

    ' Layout, lock flags and the drawing delegate come from ImportAttr.
    Me.ImportAttr(sourceItem)
  End Sub

  ''' <summary>
  ''' 複製先の図形に属性をImport
  ''' a.Layout　b.キー系以外のプロパティ
  ''' </summary>
  ''' <param name="sourceItem"></param>
  ''' <remarks></remarks>
  Public Overridable Sub ImportAttr(ByVal sourceItem As SdoShape)
    'Layout
    Me.LineDraw = sourceItem.LineDraw
    ' Copies layout and lock flags only, with no geometry or keys. The raw _lineWidth is copied,
    ' not the effective LineWidth, and the DrawShape delegate is copied too, so a custom drawing
    ' routine follows the copy.
    Me.LineColor = sourceItem.LineColor
    Me.LineStyle = sourceItem.LineStyle

    Me._lineWidth = sourceItem._lineWidth
    Me._linePrintWidth.Import(sourceItem._linePrintWidth)

    Me.LineWidthIsPixel = sourceItem.LineWidthIsPixel
    Me.LineStartTipPointStyleInfo.Import(sourceItem.LineStartTipPointStyleInfo)
    Me.LineEndTipPointStyleInfo.Import(sourceItem.LineEndTipPointStyleInfo)
    Me.FillDraw = sourceItem.FillDraw
    Me.FillColor = sourceItem.FillColor
    'ハッチング
    Me._hatching.Import(sourceItem._hatching)
    'その他
    Me.SizeLocked = sourceItem.SizeLocked
    Me.MoveLocked = sourceItem.MoveLocked
    Me.AspectLocked = sourceItem.AspectLocked
    Me.GroupLocked = sourceItem.GroupLocked
    Me.ParentAsync = sourceItem.ParentAsync
    Me.NonSnapFlags = sourceItem.NonSnapFlags
    '同じサイズが必要な場合(図枠部品など)
    Me.ConstantWidth = sourceItem.ConstantWidth
    '図形種別で作成処理が異なる物は、必要を考慮してShapeCollection.CopyShapeに持たせる
    Me.DrawShape = sourceItem.DrawShape
  End Sub

#End Region

#Region "ファイル入出力"

#Region "Serialize"

  ''' <summary>
  ''' ShapeをSerializeする
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overridable Function Serialize(ByVal isClipboardCopy As Boolean) As SdoSerializeData
    ' Builds a name-to-bytes map. The names are the keys Deserialize and FromSerializeData read,
    ' so they must stay in step with those readers. Work data, rectangles, handles and DrawShape
    ' are not written; Refresh rebuilds them.
    Dim rtn As New SdoSerializeData
    With rtn
      ' ShapeType, Key and LayerKey let FromSerializeData construct the right subclass before
      ' Deserialize runs.
      .Add("ShapeType", SerializeTools.ToBytes(CInt(Me.ShapeType)))
      .Add("Key", SerializeTools.ToBytes(Me.Key))


      .Add("LayerKey", SerializeTools.ToBytes(Me.LayerKey))
      .Add("ParentShapeKey", SerializeTools.ToBytes(Me._parentShapeKey))
      .Add("ChildShapeKeys", Me.ChildShapeKeys.ToBytes)

      'Pin関連
      .Add("Pin", Me._pin.ToBytes)
      .Add("PinType", CByte(Me._pinType))
      .Add("PinLocation", Me._pinLocation.ToBytes)

      'Vertexes関連
      .Add("Vertexes", Me.Vertexes.ToBytes)
      .Add("VertexCornerType", CByte(Me.VertexCornerType))
      .Add("VertexCornerRadius", SerializeTools.ToBytes(Me.VertexCornerRadius))
      ' Hole rings are packed as a count followed by each ring's bytes, the layout Deserialize
      ' reads back with one running index.
      Dim buffer As New List(Of Byte)
      buffer.AddRange(SerializeTools.ToBytes(Me.VertexesChildCount))
      For i As Integer = 0 To Me.VertexesChildCount - 1
        buffer.AddRange(Me.VertexesChilds(i).ToBytes)
      Next
      .Add("VertexesChilds", buffer.ToArray)

      .Add("FloorLine", SerializeTools.ToBytes(Me.FloorLine))
      .Add("Width", SerializeTools.ToBytes(Me.Width))
      .Add("Height", SerializeTools.ToBytes(Me.Height))
      .Add("Center", Me.Center.ToBytes)
      .Add("Radius", SerializeTools.ToBytes(Me.Radius))
      .Add("Angle", SerializeTools.ToBytes(Me._angle))
      .Add("AngleRadians", SerializeTools.ToBytes(Me._angleRadians))
      .Add("Closed", SerializeTools.ToBytes(Me.Closed))
      .Add("FunctionPoints", Me.FunctionPoints.ToBytes)
      .Add("LineStartTipConnectionInfo", SdoLineTipConnectionInfo.ToBytes(Me.LineStartTipConnectionInfo))
      .Add("LineEndTipConnectionInfo", SdoLineTipConnectionInfo.ToBytes(Me.LineEndTipConnectionInfo))

      'Layout
      .Add("LineDraw", SerializeTools.ToBytes(Me.LineDraw))
      .Add("LineColor", SerializeTools.ToBytes(Me.LineColor))
      .Add("LineStyle", SerializeTools.ToBytes(CInt(Me.LineStyle)))

      ' The raw width is stored; the print-width scaling is stored separately just below.
      .Add("LineWidth", SerializeTools.ToBytes(Me._lineWidth))
      .Add("LinePrintWidth", Me._linePrintWidth.ToBytes)
      .Add("LineWidthIsPixel", SerializeTools.ToBytes(Me.LineWidthIsPixel))

      .Add("LineStartTipPointStyleInfo", Me.LineStartTipPointStyleInfo.ToBytes)
      .Add("LineEndTipPointStyleInfo", Me.LineEndTipPointStyleInfo.ToBytes)

      .Add("FillDraw", SerializeTools.ToBytes(Me.FillDraw))
      .Add("FillColor", SerializeTools.ToBytes(Me.FillColor))
      'ハッチング
      .Add("Hatching", Me.Hatching.ToBytes)
      'その他
      .Add("SizeLocked", SerializeTools.ToBytes(Me.SizeLocked))
      .Add("MoveLocked", SerializeTools.ToBytes(Me.MoveLocked))
      .Add("AspectLocked", SerializeTools.ToBytes(Me.AspectLocked))
      .Add("GroupLocked", SerializeTools.ToBytes(Me.GroupLocked))
      .Add("ParentAsync", SerializeTools.ToBytes(Me.ParentAsync))
      .Add("NonSnapFlags", SerializeTools.ToBytes(CShort(Me.NonSnapFlags)))
      'Tag
      If isClipboardCopy Then
        .Add("Tag", SerializeTools.ToBytes(Me.Tag))
      Else
        .AddObject("Tag", Me.Tag)
      End If

      '同じサイズが必要な場合(図枠部品など)
      .Add("ConstantWidth", SerializeTools.ToBytes(Me.ConstantWidth))
    End With
    Return rtn
  End Function



#End Region

#Region "Deserialize"

  ''' <summary>
  ''' FromSerializeData
  ''' </summary>
  ''' <param name="datas">SdoSerializeDataオブジェクト</param>
  ''' <returns>変換済オブジェクト</returns>
  ''' <remarks>SdoSerializeData.Compareで比較する場合、Tagのみ問題がある
  ''' SdoDataCommander.Serialize, Deserializeは使用できない。</remarks>
  Public Shared Function FromSerializeData(ByVal datas As SdoSerializeData) As SdoShape
    ' Type, key and layer key are read first. If any is missing (None or -1), nothing is created
    ' and Nothing is returned, so a stored layer key of -1 also prevents creation.
    Dim rtn As SdoShape = Nothing
    Dim shapeTypeValue As SdoShapeTypes = SdoShapeTypes.None
    Dim val As Byte() = TryCast(datas.Item("ShapeType"), Byte())
    If val IsNot Nothing Then
      shapeTypeValue = CType(SerializeTools.ToInteger(val, 0), SdoShapeTypes)
    End If
    Dim keyValue As Integer = -1
    val = TryCast(datas.Item("Key"), Byte())
    If val IsNot Nothing Then
      keyValue = SerializeTools.ToInteger(val, 0)
    End If
    Dim layerKeyValue As Integer = -1
    val = TryCast(datas.Item("LayerKey"), Byte())
    If val IsNot Nothing Then
      layerKeyValue = SerializeTools.ToInteger(val, 0)
    End If
    If shapeTypeValue <> SdoShapeTypes.None AndAlso _
       keyValue <> -1 AndAlso layerKeyValue <> -1 Then
      ' The shared CreateShape factory builds the subclass with no collection, then Deserialize
      ' fills the remaining fields.
      rtn = SdoShapeCollection.CreateShape.Invoke(Nothing, shapeTypeValue, keyValue, layerKeyValue)
      If rtn IsNot Nothing Then
        rtn.Deserialize(datas)
      End If
    End If

    Return rtn
  End Function

  ''' <summary>
  ''' Deserialize
  ''' </summary>
  ''' <param name="datas">SdoSerializeDataオブジェクト</param>
  ''' <remarks>SdoSerializeData.Compareで比較する場合、Tagのみ問題がある
  ''' SdoDataCommander.Serialize, Deserializeは使用できない。</remarks>
  Protected Overridable Sub Deserialize(ByVal datas As SdoSerializeData)
    ' Each field is optional, and a missing entry leaves the current value.
    Dim index As Integer
    Dim val As Byte() = TryCast(datas.Item("ParentShapeKey"), Byte())
    If val IsNot Nothing Then
      Me._parentShapeKey = SerializeTools.ToInteger(val, 0)
    End If
    val = TryCast(datas.Item("ChildShapeKeys"), Byte())
    If val IsNot Nothing Then
      Me.ChildShapeKeys.FromBytes(val, 0)
    End If

    'Pin関連
    val = TryCast(datas.Item("Pin"), Byte())
    If val IsNot Nothing Then
      Me._pin.FromBytes(val, 0)
    End If
    val = TryCast(datas.Item("PinType"), Byte())
    If val IsNot Nothing Then
      Me._pinType = CType(SerializeTools.ToByte(val, 0), SdoShapePinTypes)
    End If
    val = TryCast(datas.Item("PinLocation"), Byte())
    If val IsNot Nothing Then
      Me._pinLocation.FromBytes(val, 0)
    End If

    'Vertexes関連
    val = TryCast(datas.Item("Vertexes"), Byte())
    If val IsNot Nothing Then
      Me.Vertexes.FromBytes(val, 0)
    End If
    val = TryCast(datas.Item("VertexCornerType"), Byte())
    If val IsNot Nothing Then
      Me.VertexCornerType = CType(SerializeTools.ToByte(val, 0), SdoVertexCornerTypes)
    End If
    val = TryCast(datas.Item("VertexCornerRadius"), Byte())
    If val IsNot Nothing Then
      Me.VertexCornerRadius = SerializeTools.ToSingle(val, 0)
    End If
    val = TryCast(datas.Item("VertexesChilds"), Byte())
    If val IsNot Nothing Then
      ' The same index variable is passed to the count read and to every ring constructor,
      ' matching the count-then-rings layout Serialize writes.
      index = 0
      ' Clearing first means the old rings are dropped even when the stored count is 0.
      Me.VertexesChildsClear()
      Me.VertexesChildCount = SerializeTools.ToInteger(val, index)
      If Me.VertexesChildCount <> 0 Then
        ReDim Preserve Me.VertexesChilds(Me.VertexesChildCount - 1)
        For i As Integer = 0 To Me.VertexesChildCount - 1
          Me.VertexesChilds(i) = New SdoPointCollection(val, index)
        Next
      End If
    End If
    val = TryCast(datas.Item("FloorLine"), Byte())
    If val IsNot Nothing Then
      Me.FloorLine = SerializeTools.ToDouble(val, 0)
    End If
    val = TryCast(datas.Item("Width"), Byte())
    If val IsNot Nothing Then
      Me.Width = SerializeTools.ToDouble(val, 0)
    End If
    val = TryCast(datas.Item("Height"), Byte())
    If val IsNot Nothing Then
      Me.Height = SerializeTools.ToDouble(val, 0)
    End If
    val = TryCast(datas.Item("Center"), Byte())
    If val IsNot Nothing Then
      Me.Center.FromBytes(val, 0)
    End If
    val = TryCast(datas.Item("Radius"), Byte())
    If val IsNot Nothing Then
      Me.Radius = SerializeTools.ToDouble(val, 0)
    End If
    val = TryCast(datas.Item("Angle"), Byte())
    If val IsNot Nothing Then
      Me._angle = SerializeTools.ToDouble(val, 0)
    End If
    val = TryCast(datas.Item("AngleRadians"), Byte())
    If val IsNot Nothing Then
      Me._angleRadians = SerializeTools.ToDouble(val, 0)
    End If
    val = TryCast(datas.Item("Closed"), Byte())
    If val IsNot Nothing Then
      Me.Closed = SerializeTools.ToBoolean(val, 0)
    End If
    val = TryCast(datas.Item("FunctionPoints"), Byte())
    ' Unlike the other fields, FunctionPoints and the two tip connections are passed to their
    ' readers even when the entry is missing, so those readers decide the result for Nothing.
    Me.FunctionPoints.FromBytes(val, 0)
    val = TryCast(datas.Item("LineStartTipConnectionInfo"), Byte())
    Me.LineStartTipConnectionInfo = SdoLineTipConnectionInfo.FromBytes(val, 0)
    val = TryCast(datas.Item("LineEndTipConnectionInfo"), Byte())
    Me.LineEndTipConnectionInfo = SdoLineTipConnectionInfo.FromBytes(val, 0)

    'Layout
    val = TryCast(datas.Item("LineDraw"), Byte())
    If val IsNot Nothing Then
      Me.LineDraw = SerializeTools.ToBoolean(val, 0)
    End If
    val = TryCast(datas.Item("LineColor"), Byte())
    If val IsNot Nothing Then
      Me.LineColor = SerializeTools.ToColor(val, 0)
    End If
    val = TryCast(datas.Item("LineStyle"), Byte())
    If val IsNot Nothing Then
      Me.LineStyle = CType(SerializeTools.ToInteger(val, 0), System.Drawing.Drawing2D.DashStyle)
    End If
    val = TryCast(datas.Item("LineWidth"), Byte())
    If val IsNot Nothing Then
      ' Goes through the property, which sets only the raw width.
      Me.LineWidth = SerializeTools.ToSingle(val, 0)
    End If
    val = TryCast(datas.Item("LinePrintWidth"), Byte())
    If val IsNot Nothing Then
      Me.LinePrintWidth.FromBytes(val, 0)
    End If
    val = TryCast(datas.Item("LineWidthIsPixel"), Byte())
    If val IsNot Nothing Then
      Me.LineWidthIsPixel = SerializeTools.ToBoolean(val, 0)
    End If

    val = TryCast(datas.Item("LineStartTipPointStyleInfo"), Byte())
    If val IsNot Nothing Then
      Me.LineStartTipPointStyleInfo.FromBytes(val, 0)
    End If
    val = TryCast(datas.Item("LineEndTipPointStyleInfo"), Byte())
    If val IsNot Nothing Then
      Me.LineEndTipPointStyleInfo.FromBytes(val, 0)
    End If

    val = TryCast(datas.Item("FillDraw"), Byte())
    If val IsNot Nothing Then
      Me.FillDraw = SerializeTools.ToBoolean(val, 0)
    End If
    val = TryCast(datas.Item("FillColor"), Byte())
    If val IsNot Nothing Then
      Me.FillColor = SerializeTools.ToColor(val, 0)
    End If
    'ハッチング
    val = TryCast(datas.Item("Hatching"), Byte())
    If val IsNot Nothing Then
      Me.Hatching.FromBytes(val, 0)
    End If
    'その他
    val = TryCast(datas.Item("SizeLocked"), Byte())
    If val IsNot Nothing Then
      Me.SizeLocked = SerializeTools.ToBoolean(val, 0)
    End If
    val = TryCast(datas.Item("MoveLocked"), Byte())
    If val IsNot Nothing Then
      Me.MoveLocked = SerializeTools.ToBoolean(val, 0)
    End If
    val = TryCast(datas.Item("AspectLocked"), Byte())
    If val IsNot Nothing Then
      Me.AspectLocked = SerializeTools.ToBoolean(val, 0)
    End If
    val = TryCast(datas.Item("GroupLocked"), Byte())
    If val IsNot Nothing Then
      Me.GroupLocked = SerializeTools.ToBoolean(val, 0)
    End If
    val = TryCast(datas.Item("ParentAsync"), Byte())
    If val IsNot Nothing Then
      Me.ParentAsync = SerializeTools.ToBoolean(val, 0)
    End If
    val = TryCast(datas.Item("NonSnapFlags"), Byte())
    If val IsNot Nothing Then
      Me.NonSnapFlags = CType(SerializeTools.ToShort(val, 0), SdoShapeNonSnapFlags)
    End If
    ' Tag may be stored as bytes (clipboard form) or as the object itself; bytes are converted
    ' back, and anything else, including Nothing, is taken as is.
    Dim dobject As Object = datas.Item("Tag")
    val = TryCast(dobject, Byte())
    If val IsNot Nothing Then
      Me.Tag = SerializeTools.ToObject(val, 0)
    Else
      Me.Tag = dobject
    End If

    'オーバーから追加部分(同じサイズが必要な場合(図枠部品など))
    val = TryCast(datas.Item("ConstantWidth"), Byte())
    If val IsNot Nothing Then
      Me.ConstantWidth = SerializeTools.ToDouble(val, 0)
    End If

  End Sub

#End Region

#End Region

#Region "LoadXml"

  Public Overridable Sub LoadXml(ByVal parent As System.Xml.XmlElement)
    ' Reads without I/O arguments.
    Me.LoadXml(parent, Nothing)
  End Sub

  Public Overridable Sub LoadXml(ByVal parent As System.Xml.XmlElement, ByVal args As SdoReadXmlIOArgs)
    ' Unlike Deserialize, absent attributes get whatever XmlTools returns for a missing attribute
    ' and replace the current values, and collections are cleared before optional child elements
    ' are read. _angleRadians is derived from Angle rather than stored. Older documents are
    ' handled by the fallbacks below.
    Me.LayerKey = XmlTools.GetAttributeValueInteger(parent, "LayerKey")
    '親shapeのkey
    Me._parentShapeKey = XmlTools.GetAttributeValueInteger(parent, "ParentShapeKey")
    '子shapeのKey
    Me.ChildShapeKeys.Clear()
    If XmlTools.ContainsChildElement(parent, "ChildShapeKeys") Then
      Me.ChildShapeKeys.LoadXml(parent.Item("ChildShapeKeys"))
    End If

    ' Pin and Center are read without the ContainsChildElement check that guards the optional
    ' elements.
    Me._pin.LoadXml(parent.Item("Pin")) '配置ピン
    Me._pinType = CType(XmlTools.GetAttributeValueByte(parent, "PinType"), SdoShapePinTypes)

    Me.Vertexes.Clear()
    If XmlTools.ContainsChildElement(parent, "Vertexes") Then
      Me.Vertexes.LoadXml(parent.Item("Vertexes"))
    End If
    Me.VertexCornerType = CType(XmlTools.GetAttributeValueByte(parent, "VertexCornerType"), SdoVertexCornerTypes)
    Me.VertexCornerRadius = XmlTools.GetAttributeValueSingle(parent, "VertexCornerRadius")

    ' Hole rings are appended one per child element named Vertexes, growing the array by one each
    ' time; other child names are ignored.
    Me.VertexesChildCount = 0
    If XmlTools.ContainsChildElement(parent, "VertexesChilds") Then
      Dim e As System.Xml.XmlElement = parent.Item("VertexesChilds")
      For Each child As System.Xml.XmlElement In e.ChildNodes
        If child.Name = "Vertexes" Then
          'DPの座標を作成　領域、ポリライン以外で多角形を持つもの、子図形へ必要時使用Used from SdoRectangle,SdoRadialRectangleなど
          ReDim Preserve Me.VertexesChilds(Me.VertexesChildCount)
          Me.VertexesChilds(Me.VertexesChildCount) = New SdoPointCollection
          Me.VertexesChilds(Me.VertexesChildCount).LoadXml(child)
          Me.VertexesChildCount += 1
        End If
      Next
    End If
    Me.FloorLine = XmlTools.GetAttributeValueDouble(parent, "FloorLine")
    Me.Width = XmlTools.GetAttributeValueDouble(parent, "Width")
    Me.Height = XmlTools.GetAttributeValueDouble(parent, "Height")
    Me.Center.LoadXml(parent.Item("Center"))
    Me.Radius = XmlTools.GetAttributeValueDouble(parent, "Radius")
    Me._angle = XmlTools.GetAttributeValueDouble(parent, "Angle")
    ' Only degrees are stored in XML, so the radian copy is recomputed here.
    Me._angleRadians = SdoMath.Radians(Me._angle)
    Me.Closed = XmlTools.GetAttributeValueBoolean(parent, "Closed")
    Me.FunctionPoints.Clear()
    If XmlTools.ContainsChildElement(parent, "FunctionPoints") Then
      Me.FunctionPoints.LoadXml(parent.Item("FunctionPoints"))
    End If

    'Layout
    Me.LineColor = XmlTools.GetAttributeValueColor(parent, "LineColor")
    ' When LineDraw is absent, the line is drawn exactly when the line colour is not empty.
    If XmlTools.ContainsAttribute(parent, "LineDraw") Then
      Me.LineDraw = XmlTools.GetAttributeValueBoolean(parent, "LineDraw")
    Else
      'Lineデータ(DashType)情報とColor情報が残っているものは
      'Lineを描画するチェックありで取得する
      Me.LineDraw = Not SdoTools.IsColorEmpty(Me.LineColor)
    End If
    Me.LineStyle = CType(XmlTools.GetAttributeValueInteger(parent, "LineStyle"), Drawing2D.DashStyle)
    Me._lineWidth = XmlTools.GetAttributeValueSingle(parent, "LineWidth")
    ' Items are cleared first, so a document without LinePrintWidth leaves the scaling empty
    ' rather than keeping the constructor's default entry.
    Me._linePrintWidth.Items.Clear()
    If XmlTools.ContainsChildElement(parent, "LinePrintWidth") Then
      Me._linePrintWidth.LoadXml(parent.Item("LinePrintWidth"), args)
    End If
    Me.LineWidthIsPixel = XmlTools.GetAttributeValueBoolean(parent, "LineWidthIsPixel")
    If XmlTools.ContainsChildElement(parent, "LineStartTipPointStyleInfo") Then
      Me.LineStartTipPointStyleInfo.LoadXml(parent.Item("LineStartTipPointStyleInfo"))
    End If
    If XmlTools.ContainsChildElement(parent, "LineEndTipPointStyleInfo") Then
      Me.LineEndTipPointStyleInfo.LoadXml(parent.Item("LineEndTipPointStyleInfo"))
    End If
    Me.LineStartTipConnectionInfo = SdoLineTipConnectionInfo.FromXml(parent.Item("LineStartTipConnectionInfo"))
    Me.LineEndTipConnectionInfo = SdoLineTipConnectionInfo.FromXml(parent.Item("LineEndTipConnectionInfo"))
    '=====================================================
    '   塗りつぶしVer2.24での変更点 2010.02/09 
    '   LayoutのFillTypeが廃止されたため、
    '   LayoutのFillColorの有無によりFillDraw値を定義する
    '=====================================================
    Me.FillColor = XmlTools.GetAttributeValueColor(parent, "FillColor")
    ' When FillDraw is absent, fill is on exactly when the fill colour is not empty.
    If XmlTools.ContainsAttribute(parent, "FillDraw") Then
      Me.FillDraw = XmlTools.GetAttributeValueBoolean(parent, "FillDraw")
    Else
      '建具造作にあるサンプル(2009/06/30時点)で
      'FillTypeが定義されているが有無Unknown=0のものは
      'FillColor値の有無により対象とする
      '=====================================================
      Me.FillDraw = Not SdoTools.IsColorEmpty(Me.FillColor)
    End If

    'ハッチング
    Me._hatching.Pattern = SdoHatching.Patterns.None
    ' Hatching is reset to no pattern, then taken from a Hatching element when present. Otherwise
    ' an older FillType of 1 is converted: the stored hatch style becomes the pattern, the fill
    ' colour becomes the hatch line colour, and FillColor is cleared to Color.Empty.
    If XmlTools.ContainsChildElement(parent, "Hatching") Then
      Me._hatching.LoadXml(parent.Item("Hatching"), args)

    ElseIf XmlTools.ContainsAttribute(parent, "FillType") AndAlso _
           XmlTools.GetAttributeValueByte(parent, "FillType") = 1 Then
      Dim hs As HatchStyle = CType(XmlTools.GetAttributeValueInteger(parent, "FillHatchStyle"), HatchStyle)
      Me._hatching.SetPattern(hs)
      '塗のハッチング変換時は塗ではなくなったのでColor.Emptyをセットする
      '　-->Color.Emptyはxml取得時にシリアライズされない 
      Me._hatching.LineColor = Me.FillColor
      Me.FillColor = Color.Empty
    End If

    'その他
    Me.MoveLocked = XmlTools.GetAttributeValueBoolean(parent, "MoveLocked")
    ' A missing SizeLocked locks groups and leaves every other type unlocked; AspectLocked below
    ' follows the same rule.
    If XmlTools.ContainsAttribute(parent, "SizeLocked") Then
      Me.SizeLocked = XmlTools.GetAttributeValueBoolean(parent, "SizeLocked")
    Else
      Me.SizeLocked = Me.ShapeType = SdoShapeTypes.グループ   'ＤＢ放り込み時は未定義(第一優先図形)のグループの場合はTrueを設定
    End If
    If XmlTools.ContainsAttribute(parent, "AspectLocked") Then
      Me.AspectLocked = XmlTools.GetAttributeValueBoolean(parent, "AspectLocked")
    Else
      Me.AspectLocked = Me.ShapeType = SdoShapeTypes.グループ 'ＤＢ放り込み時は未定義(第一優先図形)のグループの場合はTrueを設定
    End If
    Me.GroupLocked = XmlTools.GetAttributeValueBoolean(parent, "GroupLocked")
    Me.ParentAsync = XmlTools.GetAttributeValueBoolean(parent, "ParentAsync")
    Me.NonSnapFlags = CType(XmlTools.GetAttributeValueShort(parent, "NonSnapFlags"), SdoShapeNonSnapFlags)
    '同じサイズが必要な場合(図枠部品など)
    Me.ConstantWidth = XmlTools.GetAttributeValueDouble(parent, "ConstantWidth")

  End Sub

#End Region

#Region "AppendXml"

  ''' <summary>
  ''' Writes without I/O arguments.
  ''' </summary>
  Public Sub AppendXml(ByVal parent As System.Xml.XmlElement)
    Me.AppendXml(parent, Nothing)
  End Sub

  Public Sub AppendXml(ByVal parent As System.Xml.XmlElement, ByVal args As SdoWriteXmlIOArgs)
    ' Writes the shape into a throwaway document whose root takes parent's name, parses it, then
    ' copies the root's attributes onto parent and replaces parent's inner XML with the root's
    ' content. Attributes of the same name are overwritten; other attributes on parent remain.
    Dim ms As New System.Text.StringBuilder
    Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms)
    writer.WriteStartDocument()
    writer.WriteStartElement(parent.Name)
    Me.WriteXml(writer, args)
    writer.WriteEndElement()
    writer.WriteEndDocument()
    writer.Close()

    Dim doc As New System.Xml.XmlDocument
    doc.LoadXml(ms.ToString)
    ' Index 1 is the root element, because index 0 is the XML declaration written by
    ' WriteStartDocument.
    Dim elm As System.Xml.XmlNode = doc.ChildNodes(1)
    For Each a As System.Xml.XmlAttribute In elm.Attributes
      parent.SetAttribute(a.Name, a.Value)
    Next
    parent.InnerXml = elm.InnerXml
  End Sub

#End Region

#Region "WriteXml"

  ''' <summary>
  ''' Attributes must be written before any child element, so XmlWriter requires this order of the
  ''' two calls.
  ''' </summary>
  Public Sub WriteXml(ByVal writer As System.Xml.XmlWriter, ByVal args As SdoWriteXmlIOArgs)
    WriteXmlAttribute(writer, args)
    WriteXmlElement(writer, args)
  End Sub

  ''' <summary></summary>
  ''' <param name="writer"></param>
  ''' <param name="args"></param>
  ''' <remarks></remarks>
  Public Overridable Sub WriteXmlAttribute(ByVal writer As System.Xml.XmlWriter, ByVal args As SdoWriteXmlIOArgs)
    ' Writes the attribute names LoadXml reads back. Angle is written in degrees only, and the raw
    ' _lineWidth is written rather than the effective width.
    XmlTools.WriteAttribute(writer, "Key", Me.Key, True)
    XmlTools.WriteAttribute(writer, "ShapeType", CInt(Me.ShapeType))
    XmlTools.WriteAttribute(writer, "LayerKey", Me.LayerKey, True)
    XmlTools.WriteAttribute(writer, "ParentShapeKey", Me._parentShapeKey, True)
    XmlTools.WriteAttribute(writer, "PinType", CByte(Me._pinType))
    XmlTools.WriteAttribute(writer, "VertexCornerType", CByte(Me.VertexCornerType))
    XmlTools.WriteAttribute(writer, "VertexCornerRadius", Me.VertexCornerRadius)
    XmlTools.WriteAttribute(writer, "FloorLine", Me.FloorLine)
    XmlTools.WriteAttribute(writer, "Width", Me.Width)
    XmlTools.WriteAttribute(writer, "Height", Me.Height)
    XmlTools.WriteAttribute(writer, "Radius", Me.Radius)
    XmlTools.WriteAttribute(writer, "Angle", Me._angle)
    XmlTools.WriteAttribute(writer, "Closed", Me.Closed)
    'Layout
    XmlTools.WriteAttribute(writer, "LineDraw", Me.LineDraw, True)
    XmlTools.WriteAttribute(writer, "LineColor", Me.LineColor, True)
    XmlTools.WriteAttribute(writer, "LineStyle", CInt(Me.LineStyle), True)
    XmlTools.WriteAttribute(writer, "LineWidth", Me._lineWidth)
    XmlTools.WriteAttribute(writer, "LineWidthIsPixel", Me.LineWidthIsPixel)

    '=====================================================
    '   塗りつぶしVer2.24での変更点 2010.02/09 
    '   LayoutのFillTypeが廃止されたため、FillDrawを出力する
    XmlTools.WriteAttribute(writer, "FillDraw", Me.FillDraw, True)
    XmlTools.WriteAttribute(writer, "FillColor", Me.FillColor)

    XmlTools.WriteAttribute(writer, "MoveLocked", Me.MoveLocked)
    XmlTools.WriteAttribute(writer, "SizeLocked", Me.SizeLocked, True)
    XmlTools.WriteAttribute(writer, "AspectLocked", Me.AspectLocked, True)
    XmlTools.WriteAttribute(writer, "GroupLocked", Me.GroupLocked)
    XmlTools.WriteAttribute(writer, "ParentAsync", Me.ParentAsync)
    XmlTools.WriteAttribute(writer, "NonSnapFlags", CShort(Me.NonSnapFlags))
    '同じサイズが必要な場合(図枠部品など)
    XmlTools.WriteAttribute(writer, "ConstantWidth", Me.ConstantWidth)
  End Sub

  ''' <summary></summary>
  ''' <param name="writer"></param>
  ''' <param name="args"></param>
  ''' <remarks></remarks>
  Public Overridable Sub WriteXmlElement(ByVal writer As System.Xml.XmlWriter, ByVal args As SdoWriteXmlIOArgs)
    ' Optional elements (child keys, vertexes, hole rings, function points, print width, tip
    ' styles, tip connections, hatching) are written only when non-empty or set; Pin and Center
    ' are always written.
    If Me.ChildShapeKeys.Count <> 0 Then
      writer.WriteStartElement("ChildShapeKeys")
      Me.ChildShapeKeys.WriteXml(writer, args)
      writer.WriteEndElement()
    End If

    writer.WriteStartElement("Pin")
    Me._pin.WriteXml(writer, args) '配置ピン
    writer.WriteEndElement()

    'Vertexes関連
    If Me.Vertexes.Count <> 0 Then
      writer.WriteStartElement("Vertexes")
      Me.Vertexes.WriteXml(writer, args)
      writer.WriteEndElement()
    End If

    If Me.VertexesChildCount <> 0 Then
      ' Each hole ring goes into its own Vertexes element inside VertexesChilds, the shape LoadXml
      ' reads back.
      writer.WriteStartElement("VertexesChilds")
      For i As Integer = 0 To Me.VertexesChildCount - 1
        writer.WriteStartElement("Vertexes")
        Me.VertexesChilds(i).WriteXml(writer, args)
        writer.WriteEndElement()
      Next
      writer.WriteEndElement()
    End If

    writer.WriteStartElement("Center")
    Me.Center.WriteXml(writer, args)
    writer.WriteEndElement()

    'FunctionPoint関連
    If Me.FunctionPoints.Count <> 0 Then
      writer.WriteStartElement("FunctionPoints")
      Me.FunctionPoints.WriteXml(writer, args)
      writer.WriteEndElement()
    End If

    If Me._linePrintWidth.Items.Count <> 0 Then
      writer.WriteStartElement("LinePrintWidth")
      Me._linePrintWidth.WriteXml(writer, args)
      writer.WriteEndElement()
    End If

    If Me.LineStartTipPointStyleInfo.LineTipPointStyle IsNot Nothing Then
      writer.WriteStartElement("LineStartTipPointStyleInfo")
      Me.LineStartTipPointStyleInfo.WriteXml(writer, args)
      writer.WriteEndElement()
    End If
    If Me.LineEndTipPointStyleInfo.LineTipPointStyle IsNot Nothing Then
      writer.WriteStartElement("LineEndTipPointStyleInfo")
      Me.LineEndTipPointStyleInfo.WriteXml(writer, args)
      writer.WriteEndElement()
    End If

    If Me.LineStartTipConnectionInfo IsNot Nothing Then
      writer.WriteStartElement("LineStartTipConnectionInfo")
      Me.LineStartTipConnectionInfo.WriteXml(writer, args)
      writer.WriteEndElement()
    End If
    If Me.LineEndTipConnectionInfo IsNot Nothing Then
      writer.WriteStartElement("LineEndTipConnectionInfo")
      Me.LineEndTipConnectionInfo.WriteXml(writer, args)
      writer.WriteEndElement()
    End If

    'ハッチング関連
    If Me._hatching.CanHatching Then
      writer.WriteStartElement("Hatching")
      Me._hatching.WriteXml(writer, args)
      writer.WriteEndElement()
    End If
  End Sub

#End Region

End Class
