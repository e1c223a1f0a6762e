''' <summary>
''' アンドゥ用バッファ
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class SdoUndoBuffer
    Implements IDisposable
    Implements IEnumerable(Of SdoUndoBufferItem)

#Region " メンバー "

    ''' <summary>所有者</summary>
    Protected _ownerCollection As SdoUndoBufferCollection

    ''' <summary>バッファデータコレクション(データ:SdoUndoBufferItem)</summary>
    Protected _items As Generic.List(Of SdoUndoBufferItem)

    '検索用キー
    Protected _shapeKeys As Generic.Dictionary(Of Integer, String)
    ''' <summary>
    ''' Both dictionaries serve as key sets for ContainsShapeKey and ContainsLayerKey: every value
    ''' stored is Nothing, and each key is added only once.
    ''' </summary>
    Protected _layerKeys As Generic.Dictionary(Of Integer, String)

    ''' <summary>リソースは開放されているか？</summary>
    Private _isDisposed As Boolean = False

#End Region

#Region " 初期化・開放 "

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="ownerCollection">所有者のコレクション</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ownerCollection As SdoUndoBufferCollection)
        ' Create in SdoUndoBufferCollection builds buffers this way, with the owner set. Every add
        ' or remove here checks the owner's Enabled flag.
        _ownerCollection = ownerCollection

        _items = New Generic.List(Of SdoUndoBufferItem)()

        _shapeKeys = New Generic.Dictionary(Of Integer, String)()
        _layerKeys = New Generic.Dictionary(Of Integer, String)()
    End Sub

    ''' <summary>
    ''' リソースの開放
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The guard makes repeated calls do nothing. Afterwards _items and _ownerCollection are
        ' Nothing, so Count, Item and the add methods can no longer be used.
        If (_isDisposed = False) Then
            _ownerCollection = Nothing
            _items = Nothing

            _isDisposed = True
        End If
    End Sub

    ''' <summary>
    ''' リソースの開放
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region " Enumerable, IEnumerator用 "

    ''' <summary>
    ''' 列挙子の取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of SdoUndoBufferItem) Implements System.Collections.Generic.IEnumerable(Of SdoUndoBufferItem).GetEnumerator
        ' Enumerates the items in the order they were appended.
        Return _items.GetEnumerator()
    End Function

    Public Overridable Function GetEnumerator2() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _items.GetEnumerator()
    End Function

#End Region

#Region " プロパティ等 "

    ''' <summary>
    ''' 現在のアイテム数
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property Count() As Integer
        Get
            Return _items.Count
        End Get
    End Property

    ''' <summary>
    ''' 指定の図形キーが存在するかを返す
    ''' </summary>
    ''' <param name="shapeKey">指定の図形キー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ContainsShapeKey(ByVal shapeKey As Integer) As Boolean
        Return _shapeKeys.ContainsKey(shapeKey)
    End Function

    ''' <summary>
    ''' 指定のレイヤーキーが存在するかを返す
    ''' </summary>
    ''' <param name="layerKey">指定のレイヤーキー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ContainsLayerKey(ByVal layerKey As Integer) As Boolean
        Return _layerKeys.ContainsKey(layerKey)
    End Function

    Default Public ReadOnly Property Item(ByVal index As Integer) As SdoUndoBufferItem
        Get
            Return _items.Item(index)
        End Get
    End Property

#End Region

#Region " アイテムの追加等 "

    ''' <summary>
    ''' アイテムの範囲指定追加
    ''' </summary>
    ''' <param name="itemRange">追加アイテム群</param>
    ''' <remarks></remarks>
    Public Sub AddRange(ByVal itemRange As SdoUndoBuffer)
        ' Appends the other buffer's items in their order and indexes their keys: Shape items go
        ' to the shape set, and every other object type goes to the layer set. Nothing happens
        ' while the owner is disabled.
        If (_ownerCollection.Enabled = True) Then

            '追加リスト追加
            _items.AddRange(itemRange)

            For Each item As SdoUndoBufferItem In itemRange

                If (item.ObjectType = SdoUndoObjectTypes.Shape) Then
                    If (_shapeKeys.ContainsKey(item.ShapeKey) = False) Then
                        _shapeKeys.Add(item.ShapeKey, Nothing)
                    End If
                Else
                    If (_layerKeys.ContainsKey(item.LayerKey) = False) Then
                        _layerKeys.Add(item.LayerKey, Nothing)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 図形アイテムの追加
    ''' </summary>
    ''' <param name="undoAction"></param>
    ''' <param name="shapeKey">追加図形キー</param>
    ''' <param name="childAdd">子要素の追加？</param>
    ''' <remarks></remarks>
    Public Sub AddShape(ByVal undoAction As SdoUndoActionTypes, _
                        ByVal shapeKey As Integer, ByVal childAdd As Boolean, _
                        Optional ByVal isClipboardCopy As Boolean = False)
        Dim item As SdoUndoBufferItem

        ' While recording is disabled, no item is built and no children are visited.
        If (_ownerCollection.Enabled = True) Then

            item = New SdoUndoBufferItem()

            'コレクション
            Dim shapes As SdoShapeCollection = _ownerCollection.Page.Shapes

            ' The snapshot holds the previous key from PreviousKey, the serialized shape, whether
            ' the shape is in the page selection, and its Tag.
            With item
                .ObjectType = SdoUndoObjectTypes.Shape
                .Action = undoAction
                .ShapeKey = shapeKey

                ' A key of -1 records only the object type and action, with no snapshot; that -1
                ' is still added to the shape key set below.
                If (shapeKey <> -1) Then

                    '前キー
                    .ShapePrevKey = shapes.PreviousKey(shapeKey)

                    'シリアライズデータ
                    .ShapeSerializeDatas = shapes.Item(shapeKey).Serialize(isClipboardCopy)

                    'Select
                    .ShapeSelect = _ownerCollection.Page.Selection.Contains(shapes.Item(shapeKey))

                    'Tag
                    .ShapeTag = shapes.Item(shapeKey).Tag
                End If
            End With

            '子要素の追加？
            If (childAdd = True) Then
                ' Children are recorded first, by recursion from the last child key to the first,
                ' and the parent's item is appended after them. Example: parent P with children
                ' [A, B] gives items B, A, P. The recursive calls use isClipboardCopy at its
                ' default of False.
                If (shapeKey <> -1) Then
                    '子図形バッファ
                    For i As Integer = shapes.Item(shapeKey).ChildShapeKeys.Count - 1 To 0 Step -1
                        AddShape(undoAction, shapes.Item(shapeKey).ChildShapeKeys(i), childAdd)
                    Next
                End If
            End If

            _items.Add(item)
            If (_shapeKeys.ContainsKey(item.ShapeKey) = False) Then
                _shapeKeys.Add(item.ShapeKey, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' シェイプの複数選択のアンドゥアクションを追加する
    ''' </summary>
    ''' <param name="undoAction">アンドゥアクション種類</param>
    ''' <remarks></remarks>
    Public Sub AddSelectionAll(ByVal undoAction As SdoUndoActionTypes)
        ' Each selected shape for which IsIndependentSelect returns True is recorded, together
        ' with its children, through AddShape.
        If (_ownerCollection.Enabled = True) Then
            '選択されている図形群よりデータを取得する

            '図形群を追加する
            For Each sh As SdoShape In _ownerCollection.Page.Selection
                If _ownerCollection.Page.Selection.IsIndependentSelect(sh) = True Then
                    AddShape(undoAction, sh.Key, True)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' レイヤーアイテムの追加
    ''' </summary>
    ''' <param name="undoAction"></param>
    ''' <param name="layer">追加レイヤー</param>
    ''' <remarks></remarks>
    Public Sub AddLayer(ByVal undoAction As SdoUndoActionTypes, ByVal layer As SdoLayer)
        Dim item As SdoUndoBufferItem

        If (_ownerCollection.Enabled = True) Then

            ' Stores the layer's key, its position from IndexOf, its serialized bytes and its Tag;
            ' the key then goes into the layer key set.
            item = New SdoUndoBufferItem()

            With item
                .ObjectType = SdoUndoObjectTypes.Layer
                .Action = undoAction
                .LayerKey = layer.Key
                .LayerIndex = layer.IndexOf

                'シリアライズデータ
                .LayerSerializeDatas = layer.Serialize()

                'Tag
                .LayerTag = layer.Tag
            End With

            _items.Add(item)
            If (_layerKeys.ContainsKey(item.LayerKey) = False) Then
                _layerKeys.Add(item.LayerKey, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 指定アイテムの削除
    ''' </summary>
    ''' <param name="item">対象アイテム</param>
    ''' <remarks></remarks>
    Public Sub Remove(ByVal item As SdoUndoBufferItem)
        ' Removes the first matching item from the list; nothing happens while the owner is
        ' disabled.
        If (_ownerCollection.Enabled = True) Then
            _items.Remove(item)
        End If
    End Sub

#End Region

End Class

''' <summary>
''' アンドゥバッファのコレクション
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class SdoUndoBufferCollection
    Implements IEnumerable(Of SdoUndoBuffer)
    Implements IDisposable

#Region " メンバー "

    '所有者
    <NonSerialized()>
    Private _page As SdoPage = Nothing

    ''' <summary>最大Undoリドゥ数</summary>
    Private _maxUndoCount As Integer = SdoConstants.DefaultMaxUndoCount

    ''' <summary>バッファコレクション</summary>
    Private _items As Generic.List(Of SdoUndoBuffer) = Nothing

    ''' <summary>現在指示のアンドゥ、リドゥバッファのインデックス</summary>
    Private _activeIndex As Integer = 0

    ''' <summary>動作が有効か？(Undo,Redo処理)</summary>
    Private _enabled As Boolean = True

    ''' <summary>ページ閉じ時にセーブされたか？</summary>
    Private _saved As Boolean = True

    ''' <summary>リソースは開放されているか？</summary>
    Private _isDisposed As Boolean = False

#End Region

#Region " 初期化・開放 "

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="page">所有者のページ</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef page As SdoPage)
        ' _items starts empty with _activeIndex at 0. The pointer splits the list: buffers below
        ' _activeIndex are on the undo side, and those from it to the end are on the redo side.
        ' The methods below keep 0 ≤ _activeIndex ≤ Count.
        _page = page
        _items = New Generic.List(Of SdoUndoBuffer)()
    End Sub

    ''' <summary>
    ''' リソースの開放
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The guard makes repeated calls do nothing; afterwards _items and _page are Nothing.
        If (_isDisposed = False) Then

            If (_items IsNot Nothing) Then
                _items = Nothing
            End If

            _page = Nothing
            _isDisposed = True
        End If
    End Sub

    ''' <summary>
    ''' リソースの開放
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region " Enumerable, IEnumerator用 "

    ''' <summary>
    ''' 列挙子の取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of SdoUndoBuffer) Implements System.Collections.Generic.IEnumerable(Of SdoUndoBuffer).GetEnumerator
        Return _items.GetEnumerator()
    End Function

    Public Overridable Function GetEnumerator2() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _items.GetEnumerator()
    End Function

#End Region

#Region " プロパティ等 "

    ''' <summary>所有者ページ</summary>
    Public ReadOnly Property Page() As SdoPage
        Get
            ' Buffers reach the page's shapes and selection through this property. The field is
            ' not serialized and is Nothing after Dispose.
            Return _page
        End Get
    End Property

    ''' <summary>
    ''' 現在のアイテム数
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property Count() As Integer
        Get
            Return _items.Count
        End Get
    End Property

    ''' <summary>
    ''' 動作が有効か？
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal value As Boolean)
            ' When False, Clear, Add, RemoveLast, MoveNext and MoveBack here do nothing, and so do
            ' the add and remove methods of buffers owned by this collection.
            _enabled = value
        End Set
    End Property

    ''' <summary>
    ''' 最大バッファ数
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property MaxUndoCount() As Integer
        Get
            Return _maxUndoCount
        End Get
        Set(ByVal value As Integer)
            ' Lowering the limit trims the oldest buffers from the front, moving the pointer down
            ' with each removal but never below 0. Example: 5 buffers, pointer 5 and limit 3 give
            ' two removals, leaving 3 buffers and pointer 3. Raising the limit removes nothing.
            If (value <> _maxUndoCount) Then
                _maxUndoCount = value

                While (_items.Count > _maxUndoCount AndAlso _items.Count > 0)
                    _items.RemoveAt(0)

                    If (_activeIndex > 0) Then
                        _activeIndex -= 1
                    End If
                End While
            End If
        End Set
    End Property


    ''' <summary>
    ''' アンドゥできる状態かを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanUndo() As Boolean
        ' True when at least one buffer lies before the pointer.
        If (_activeIndex <= 0) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' リドゥできる状態かを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanRado() As Boolean
        ' True when a buffer sits at the pointer, that is, when something undone can be redone.
        If (_activeIndex >= _items.Count) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' ファイルに保存されているか
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Saved() As Boolean
        Get
            Return _saved
        End Get
        Set(ByVal value As Boolean)
            _saved = value
        End Set
    End Property

    ''' <summary>
    ''' 指定の図形キーが存在するかを返す
    ''' </summary>
    ''' <param name="shapeKey">指定の図形キー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ContainsShapeKey(ByVal shapeKey As Integer) As Boolean
        Dim contains As Boolean = False

        ' Only undo-side buffers (below the pointer) are searched; buffers on the redo side are
        ' ignored.
        For i As Integer = 0 To _activeIndex - 1
            If (_items.Item(i).ContainsShapeKey(shapeKey) = True) Then
                contains = True
                Exit For
            End If
        Next

        Return contains
    End Function

    ''' <summary>
    ''' 指定のレイヤーキーが存在するかを返す
    ''' </summary>
    ''' <param name="layerKey">指定のレイヤーキー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ContainsLayerKey(ByVal layerKey As Integer) As Boolean
        Dim contains As Boolean = False

        ' Same undo-side-only search as ContainsShapeKey.
        For i As Integer = 0 To Me._activeIndex - 1
            If (_items.Item(i).ContainsLayerKey(layerKey) = True) Then
                contains = True
                Exit For
            End If
        Next

        Return contains
    End Function

#End Region

#Region " アイテムの追加等 "

    ''' <summary>
    ''' バッファのクリア
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        ' Empties the history and resets the pointer; _saved becomes False only when the list
        ' exists. Ignored while disabled.
        If (_enabled = True) Then
            If (_items IsNot Nothing) Then
                _items.Clear()
                _saved = False
            End If
            _activeIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' バッファアイテムの生成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Create() As SdoUndoBuffer
        ' The new buffer is linked to this collection but not added; pass it to Add(SdoUndoBuffer)
        ' to record it.
        Return New SdoUndoBuffer(Me)
    End Function

    ''' <summary>
    ''' バッファアイテムを生成し現在ポインタ後に置換し、現在ポインタをインクリメントする
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Add() As SdoUndoBuffer
        ' Returns Nothing while disabled, so callers must check the result before adding items to
        ' it.
        Dim buffer As SdoUndoBuffer = Nothing

        If (_enabled = True) Then
            buffer = Me.Create()
            'アイテムの追加
            Me.Add(buffer)
        End If

        Return buffer
    End Function

    ''' <summary>
    ''' バッファアイテムを現在ポインタ後に置換し、現在ポインタをインクリメントする
    ''' </summary>
    ''' <param name="item"></param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal item As SdoUndoBuffer)
        ' Adding first discards the redo side: with 5 buffers and pointer 3, the last two are
        ' removed. The oldest buffers are then dropped until there is room under _maxUndoCount.
        ' Because the pointer equals Count after the truncation, decrementing it with each removal
        ' keeps the two equal. Example: limit 3 and 3 buffers give one removal and pointer 2; the
        ' new buffer is then added and the pointer becomes 3.
        If (_enabled = True) Then
            'アイテムの置換
            While (_activeIndex < _items.Count)
                Me._items.RemoveAt(_items.Count - 1)
            End While

            'アイテム数がMax数なら置換したアイテムを削除
            While (_items.Count >= _maxUndoCount)
                _items.RemoveAt(0)

                _activeIndex -= 1
            End While

            _items.Add(item)

            _activeIndex = _items.Count
            ' The page is notified and the history is marked unsaved only after the pointer has
            ' been updated; _page must still be set at this point.
            _page.OnUndoBufferAdded(EventArgs.Empty)
            _saved = False
        End If
    End Sub

    ''' <summary>
    ''' 現在ポインタの最後のアイテムを削除する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RemoveLast()
        ' Removes the newest buffer regardless of the pointer, then clamps the pointer to the new
        ' Count.
        If (_enabled = True) Then
            If (_items.Count > 0) Then
                _items.RemoveAt(_items.Count - 1)

                If (_activeIndex > _items.Count) Then
                    _activeIndex = _items.Count
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' 現在アクティブの先頭から現在ポインタ位置のアイテムにアクセスする(でも現在ポインタのアイテムデータは不明)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ActiveItem() As SdoUndoBuffer
        Get
            ' Returns the newest undo-side buffer, or Nothing when the pointer is 0.
            If (_activeIndex > 0) Then
                Return _items.Item(_activeIndex - 1)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As SdoUndoBuffer
        Get
            Return _items.Item(index)
        End Get
    End Property

#End Region

#Region " ポインタ移動等 "

    ''' <summary>
    ''' 現在ポインタコが次を指すようにする
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MoveNext()
        ' Only the pointer moves, bounded by Count; no buffer content is touched.
        If (_enabled = True) Then
            If (_activeIndex < _items.Count) Then
                _activeIndex += 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' 現在ポインタコが前を指すようにする
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MoveBack()
        ' Only the pointer moves, and it stops at 0.
        If (_enabled = True) Then
            If (_activeIndex > 0) Then
                _activeIndex -= 1
            End If
        End If
    End Sub

#End Region

End Class

''' <summary>
''' アンドゥバッファのアイテムデータ
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class SdoUndoBufferItem
    Implements IDisposable

#Region " メンバー "

    ''' <summary>オブジェクトの種類(図形もしくはレイヤー)</summary>
    Public ObjectType As SdoUndoObjectTypes = SdoUndoObjectTypes.None

    ''' <summary>アクション種別</summary>
    Public Action As SdoUndoActionTypes = SdoUndoActionTypes.None

    '以下アクションに対し必要なパラメータ

    '1. 図形関係
    ''' <summary>図形キー</summary>
    Public ShapeKey As Integer = -1

    ''' <summary>前要素のキー</summary>
    Public ShapePrevKey As Integer = -1

    ''' <summary>シリアライズデータ</summary>
    Public ShapeSerializeDatas As SdoSerializeData = Nothing

    ''' <summary>Select状態</summary>
    Public ShapeSelect As Boolean = False

    ''' <summary>図形のタグオブジェクト(保存はされない)</summary>
    Public ShapeTag As Object = Nothing

    '2. レイヤー関係
    ''' <summary>レイヤーキー</summary>
    Public LayerKey As Integer = -1

    ''' <summary>Layerインデックス(上から何番目)</summary>
    Public LayerIndex As Integer = -1

    ''' <summary>シリアライズデータ</summary>
    Public LayerSerializeDatas() As Byte

    ''' <summary>レイヤーのタグオブジェクト(保存はされない)</summary>
    Public LayerTag As Object = Nothing

    ''' <summary>リソースは開放されているか？</summary>
    Private _isDisposed As Boolean = False

#End Region

#Region " 初期化・開放 "

    ''' <summary>
    ''' リソースの開放
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Drops the snapshot references the first time; later calls do nothing.
        If (_isDisposed = False) Then

            If (ShapeSerializeDatas IsNot Nothing) Then
                ShapeSerializeDatas = Nothing
            End If

            If (LayerSerializeDatas IsNot Nothing) Then
                LayerSerializeDatas = Nothing
            End If

            _isDisposed = True
        End If
    End Sub

    ''' <summary>
    ''' リソースの開放
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
