' Holds a page's shapes in a linked list whose order is the drawing order, with a dictionary from
' shape key to list node so that lookup, removal and reordering by key need no scan. Shapes come
' in through the Add overloads, which go through the replaceable CreateShape factory and the key
' server, or through typed helpers such as AddLine and AddRegion, which construct, register and
' then configure a shape. Hit testing and searching walk the list from the last node backwards, so
' the topmost shape is found first, while drawing walks it forwards. Three key lists record
' starting-point, function-point and line-tip-connection shapes; the search and drawing methods
' read them. The class also builds region outlines from shape edges (CreateRegionVertexes) and
' serializes each shape as a byte array, rebuilding through Add, Import and RefreshAll.
Option Explicit On 
Option Strict On
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization
Imports System.Xml
Imports Belnedex.DrawingObjects.Utilities

''' <summary>
''' SdoPage の SdoShape コレクションクラス
''' </summary>
<Serializable()> _
Public Class SdoShapeCollection
    Implements IEnumerable(Of SdoShape), IDisposable, ISerializable

    ''' <summary>
    ''' Signature of the factory that turns a shape type, key and layer key into a concrete shape
    ''' owned by the given collection. The Add overloads, RecreateShape and the deserialization path
    ''' call whatever instance CreateShape holds; the typed helpers such as AddLine construct their
    ''' classes directly and are not affected by a replaced factory.
    ''' </summary>
    Public Delegate Function CreateShapeDelegate( _
        shapes As SdoShapeCollection, _
        shapeType As SdoShapeTypes, _
        key As Integer, _
        layerKey As Integer _
    ) As SdoShape

    ''' <summary>
    ''' Shared, so one assignment changes the factory for every collection in the process until
    ''' ResetCreateShapeDelegate puts CreateShapeStandard back.
    ''' </summary>
    <NonSerialized()> _
    Public Shared CreateShape As CreateShapeDelegate = New CreateShapeDelegate(AddressOf CreateShapeStandard)

    ''' <summary>
    ''' Page, layers and selection are references to the owner, not serialized; a collection rebuilt
    ''' by the serialization constructor has all three as Nothing until the Friend Page and Layers
    ''' setters are used.
    ''' </summary>
    <NonSerialized()> _
    Private _page As SdoPage = Nothing
    <NonSerialized()> _
    Private _layers As SdoLayerCollection = Nothing
    ''' <summary>
    ''' Selection has no setter, so it keeps whatever the constructor received for the life of the
    ''' collection.
    ''' </summary>
    <NonSerialized()> _
    Private _selection As SdoShapeSelection = Nothing
    ''' <summary>
    ''' When False, ActiveLayerKey returns -1 whatever the page's active layer is.
    ''' </summary>
    Private _isActiveLayerKey As Boolean = True '図形は常にアクティブレイヤーに属する(レイヤーコンボには関係なし)

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="page">SdoPage オブジェクト</param>
    Public Sub New( _
        ByVal page As SdoPage, _
        ByVal layers As SdoLayerCollection, _
        ByVal selection As SdoShapeSelection, _
        ByVal isActiveLayerKey As Boolean _
    )
        ' Stores the owner references as given without checking them, which the single-argument
        ' overload relies on when it has no page to draw layers and selection from.
        _page = page
        _layers = layers
        _selection = selection
        _isActiveLayerKey = isActiveLayerKey

        ' _items gives the order and _keyItems maps each key to its node; every add, remove and
        ' clear must update both together or Item, Next and Previous stop agreeing with
        ' enumeration.
        _items = New LinkedList(Of SdoShape)
        _keyItems = New Dictionary(Of Integer, LinkedListNode(Of SdoShape))

        ' The key server is created with the constant start value 0; CreateKey and Add both go
        ' through it.
        _keyServer = New SdoKeyServer(_startKey)

        ' The three key lists start empty; they are filled from outside this class through the
        ' properties that return them, or copied by Import.
        _startingPointShapeKeys = New SdoShapeKeyList
        _functionPointShapeKeys = New SdoShapeKeyList
        _lineTipConnectionInfoShapeKeys = New SdoShapeKeyList
    End Sub
    Public Sub New(ByVal page As SdoPage)
        ' Layers and selection are taken from the page when there is one, so passing Nothing
        ' yields a collection with no page, layers or selection, for which ActiveLayerKey is -1
        ' and Root is Nothing.
        Me.New(page, If(page IsNot Nothing, page.Layers, Nothing), If(page IsNot Nothing, page.Selection, Nothing), True)
    End Sub

    ''' <summary>
    ''' Rebuilds from the "Items" entry written by GetObjectData: each byte array is turned into a
    ''' temporary shape, then Add creates a fresh shape of the same type under the same key through
    ''' CreateShape and copies the temporary one into it with Import. An entry that is not a List(Of
    ''' Byte()) becomes Nothing through TryCast and leaves the collection empty.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' The normal constructor runs with no page, so page, layers and selection stay Nothing
        ' after deserialization.
        Me.New(DirectCast(Nothing, SdoPage))
        Dim s As List(Of Byte()) = TryCast(info.GetValue("Items", GetType(List(Of Byte()))), List(Of Byte()))
        If s IsNot Nothing Then
            For i As Integer = 0 To s.Count - 1
                Dim shape As SdoShape = SdoShape.FromSerializeData(New SdoSerializeData(s(i)))
                ' Add is called without a layer key, so the new shape is created on layer -1 and
                ' takes everything else from Import; reusing shape.Key keeps keys stable across a
                ' round trip, and a key appearing twice makes the dictionary insert throw.
                Add(shape.ShapeType, shape.Key).Import(shape)
            Next
        End If
        ' Refreshing waits until every shape has been added, so a parent whose children come later
        ' in the stream can still reach them by key.
        Me.RefreshAll()
    End Sub
    ''' <summary>
    ''' インスタンスの破棄
    ''' </summary>
    ''' <param name="disposing">マネージリソースも破棄する場合true/アンマネージソースのみ破棄する場合false</param>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Releases references only; the shapes themselves are not disposed (DisposeItems does that
        ' and must come first if wanted), and afterwards any member that touches _items, including
        ' enumeration, fails with a null reference.
        If Not _isDisposed Then
            _items = Nothing
            _keyItems = Nothing
            _keyServer = Nothing

            _startingPointShapeKeys = Nothing
            _functionPointShapeKeys = Nothing
            _lineTipConnectionInfoShapeKeys = Nothing
            _layers = Nothing
            _selection = Nothing
            _page = Nothing

            ' Setting the flag last makes a second Dispose call do nothing.
            _isDisposed = True
        End If
    End Sub
    ''' <summary>
    ''' インスタンスの破棄
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Me.Dispose(True)
        ' Keeps the standard dispose pattern so a derived class with a finalizer is not finalized
        ' after an explicit Dispose.
        System.GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' アイテムList に登録されている各アイテムのインスタンスを破棄します。
    ''' </summary>
    Public Sub DisposeItems()
        ' Disposes every shape but leaves each one in the list and in the key index, so Count,
        ' Item and enumeration still return the disposed objects until Clear or Remove drops them.
        For Each shape As SdoShape In Me
            shape.Dispose()
        Next
    End Sub
    ''' <summary>
    ''' IEnumerable の実装
    ''' </summary>
    ''' <returns>IEnumerator</returns>
    Public Overridable Function GetEnumerator() As IEnumerator(Of SdoShape) Implements IEnumerable(Of SdoShape).GetEnumerator
        ' Enumerates in list order, which is bottom-to-top drawing order; changing the list (Add,
        ' Remove, reordering) during a For Each over the collection makes the LinkedList
        ' enumerator throw InvalidOperationException, which is why RemoveAll and LoadXml collect
        ' first and remove afterwards.
        Return _items.GetEnumerator
    End Function
    ''' <summary>
    ''' IEnumerable の実装
    ''' </summary>
    ''' <returns>IEnumerator</returns>
    Private Function GetEnumeratorToIType() As IEnumerator Implements IEnumerable.GetEnumerator
        ' The non-generic interface returns the same list enumerator.
        Return _items.GetEnumerator
    End Function
#Region "フィールド"
    ''' <summary>
    ''' The only field Dispose does not reset; Import copies it from the source collection.
    ''' </summary>
    Private _isDisposed As Boolean = False
    '図形のリスト
    <NonSerialized()> _
    Private _items As LinkedList(Of SdoShape)
    ''' <summary>
    ''' Stores nodes rather than shapes so that RecreateShape can swap a node's value and reordering
    ''' can move a node, and Item(key) follows without the dictionary being touched.
    ''' </summary>
    <NonSerialized()> _
    Private _keyItems As Dictionary(Of Integer, LinkedListNode(Of SdoShape))

    '再利用キーサーバー
    Private Const _startKey As Integer = 0
    ''' <summary>
    ''' Key issuing state; CreateKey asks it for new keys or registers given ones, Add registers
    ''' every added key, and Clear resets it.
    ''' </summary>
    Private _keyServer As SdoKeyServer
    '起動点を登録したキー
    Private _startingPointShapeKeys As SdoShapeKeyList
    '機能点を持つアイテムのキー
    Private _functionPointShapeKeys As SdoShapeKeyList
    '線端の接続情報を持つ図形キー
    Private _lineTipConnectionInfoShapeKeys As SdoShapeKeyList
#End Region

#Region "プロパティ"
    ''' <summary>
    ''' SdoRoot オブジェクトを取得します。
    ''' </summary>
    ''' <returns>SdoRoot オブジェクト</returns>
    Public ReadOnly Property Root() As SdoRoot
        Get
            ' Root is reachable only through the page, so a collection without a page returns
            ' Nothing.
            If _page IsNot Nothing Then
                Return _page.Root
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Readable by anyone but settable only inside the assembly; Root and ActiveLayerKey read
    ''' through it.
    ''' </summary>
    Public Property Page() As SdoPage
        Get
            Return _page
        End Get
        Friend Set(ByVal value As SdoPage)
            _page = value
        End Set
    End Property
    Public ReadOnly Property ActiveLayerKey() As Integer
        Get
            ' Example: with _isActiveLayerKey True and a page whose ActiveLayerKey is 3 the result
            ' is 3; with no page, or with the flag False, it is -1.
            Dim key As Integer = -1 '常に属するレイヤーが無い(レイヤーコンボの影響が無い)場合-1。
            If _isActiveLayerKey AndAlso Page IsNot Nothing Then
                key = Page.ActiveLayerKey
            End If
            Return key
        End Get
    End Property
    ''' <summary>
    ''' Like Page, the setter is Friend; the collection itself only passes these layers on, while
    ''' shapes and copying code reach layers through their own Layer property or the page.
    ''' </summary>
    Public Property Layers() As SdoLayerCollection
        Get
            Return _layers
        End Get
        Friend Set(ByVal value As SdoLayerCollection)
            _layers = value
        End Set
    End Property
    Public ReadOnly Property Selection() As SdoShapeSelection
        Get
            Return _selection
        End Get
    End Property
#End Region

#Region "メソッド"
    ''' <summary>
    ''' Counts shapes per layer key in one forward pass; shapes on layers 2, 2 and 5 give {2: 2, 5:
    ''' 1}. Layers with no shapes are absent rather than 0, and shapes on layer -1 get their own
    ''' entry.
    ''' </summary>
    Public Function GetCountOfLayerKeys() As Dictionary(Of Integer, Integer)
        Dim layerCount As New Dictionary(Of Integer, Integer)
        For Each shape As SdoShape In Me
            If layerCount.ContainsKey(shape.LayerKey) Then
                layerCount.Item(shape.LayerKey) = layerCount.Item(shape.LayerKey) + 1
            Else
                layerCount.Add(shape.LayerKey, 1)
            End If
        Next
        Return layerCount
    End Function

    ''' <summary>
    ''' Linear count over all shapes; unlike GetCountOfLayerKeys it returns 0 for a layer with no
    ''' shapes instead of leaving the key out.
    ''' </summary>
    Public Function GetCountOfLayerKey(ByVal layerKey As Integer) As Integer
        Dim count As Integer = 0
        For Each shape As SdoShape In Me
            If shape.LayerKey = layerKey Then
                count = count + 1
            End If
        Next
        Return count
    End Function
    ''' <summary>
    ''' Returns True as soon as one shape on the given layer (on any layer when layer is Nothing)
    ''' has a type other than shapeType; an empty collection, or one holding only shapeType on that
    ''' layer, returns False.
    ''' </summary>
    Public Function IsOtherContains(shapeType As SdoShapeTypes, layer As SdoLayer) As Boolean
        Dim isContain As Boolean = False
        For Each shape As SdoShape In Me
            If layer Is Nothing OrElse shape.LayerKey = layer.Key Then
                If shape.ShapeType <> shapeType Then
                    isContain = True
                    Exit For
                End If
            End If
        Next
        Return isContain
    End Function
    ''' <summary>
    ''' 図形に対するキーの存在の有無を返します。
    ''' </summary>
    ''' <param name="item">存在するかを確かめたいSdoShapeオブジェクト</param>
    ''' <returns>存在する場合Trueを返します。</returns>
    Public Overridable Function Contains(ByVal item As SdoShape) As Boolean
        ' Compares by key only, so a different object that carries a key present here also counts
        ' as contained; item must not be Nothing.
        Return _keyItems.ContainsKey(item.Key)
    End Function

    ''' <summary>
    ''' キーの存在の有無を返します。
    ''' </summary>
    ''' <param name="key">存在するかを確かめたいキー</param>
    ''' <returns>存在する場合Trueを返します。</returns>
    Public Overridable Function Contains(ByVal key As Integer) As Boolean
        Return _keyItems.ContainsKey(key)
    End Function
    ''' <summary>
    ''' 図形キーを生成します。
    ''' </summary>
    ''' <param name="key">-1: シーケンスから1加算した新しい図形キーを発行する。0以上: シーケンスを引数の値以上に調整する。</param>
    ''' <returns>図形キー</returns>
    Public Overridable Function CreateKey(Optional ByVal key As Integer = -1) As Integer
        ' Only -1 means issue a new key; any other value, including other negatives, is registered
        ' with the key server and returned unchanged, so the caller gets back exactly the key it
        ' asked for.
        If key = -1 Then
            'シーケンスから1加算した新しい図形キーを発行する。
            key = _keyServer.Create()
        Else
            'シーケンスを引数の値以上に調整する。
            _keyServer.Regist(key)
        End If
        Return key
    End Function
    ''' <summary>
    ''' Lowest-level insert used by every other add path: appends the shape at the top of drawing
    ''' order, indexes its node by key and registers the key so later issued keys do not collide
    ''' with it. No factory, layer or refresh work is done here, and Dictionary.Add throws
    ''' ArgumentException for a key already present.
    ''' </summary>
    Public Sub Add(ByVal shape As SdoShape)
        _keyItems.Add(shape.Key, _items.AddLast(shape))
        _keyServer.Regist(shape.Key)
    End Sub
    ''' <summary>
    ''' With key -1 a fresh key is issued; any other key is kept, which is how deserialization,
    ''' Import and LoadXml preserve keys. The factory's result is added as is, so it must return a
    ''' shape for every type this is called with.
    ''' </summary>
    Public Overridable Function Add( _
        ByVal shapeType As SdoShapeTypes, _
        Optional ByVal key As Integer = -1, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoShape
        ' CreateKey runs before the factory, so the key server already knows the key when the
        ' shape is built.
        Dim shape As SdoShape = CreateShape.Invoke(Me, shapeType, CreateKey(key), layerKey)
        Me.Add(shape)
        Return shape
    End Function
    ''' <summary>
    ''' Restores the built-in factory after a custom one; because CreateShape is Shared this affects
    ''' every collection.
    ''' </summary>
    Public Shared Sub ResetCreateShapeDelegate()
        CreateShape = New CreateShapeDelegate(AddressOf CreateShapeStandard)
    End Sub
    ''' <summary>
    ''' Maps each listed SdoShapeTypes value to its concrete class, passing this collection as
    ''' owner; it only constructs, leaving geometry, styling and Refresh to the caller.
    ''' </summary>
    Public Shared Function CreateShapeStandard( _
        shapes As SdoShapeCollection, _
        shapeType As SdoShapeTypes, _
        key As Integer, _
        layerKey As Integer _
    ) As SdoShape
        Dim shape As SdoShape = Nothing
        Select Case shapeType
            Case SdoShapeTypes.線分
                shape = New SdoLineShape(shapes, key, layerKey)
            Case SdoShapeTypes.円弧
                shape = New SdoArcShape(shapes, key, layerKey)
            Case SdoShapeTypes.スプライン
                shape = New SdoSplineShape(shapes, key, layerKey)
            Case SdoShapeTypes.ポリライン
                shape = New SdoPolylineShape(shapes, key, layerKey)
            Case SdoShapeTypes.直角ポリライン
                shape = New SdoRightAnglePolylineShape(shapes, key, layerKey)
            Case SdoShapeTypes.長方形
                shape = New SdoRectangleShape(shapes, key, layerKey)
            Case SdoShapeTypes.円
                shape = New SdoCircleShape(shapes, key, layerKey)
            Case SdoShapeTypes.楕円
                shape = New SdoEllipseShape(shapes, key, layerKey)
            Case SdoShapeTypes.[点]
                shape = New SdoPointShape(shapes, key, layerKey)
            Case SdoShapeTypes.[図面間表示位置同期点]
                shape = New SdoStartingPointShape(shapes, key, layerKey)
            Case SdoShapeTypes.領域
                shape = New SdoRegionShape(shapes, key, layerKey)
            Case SdoShapeTypes.テキスト
                shape = New SdoTextShape(shapes, key, layerKey)
            Case SdoShapeTypes.イメージ
                shape = New SdoImageShape(shapes, key, layerKey)
            Case SdoShapeTypes.グループ
                shape = New SdoGroupShape(shapes, key, layerKey)
        End Select
        ' A type not listed in the Select leaves shape as Nothing, and Nothing is returned.
        Return shape
    End Function
    ''' <summary>
    ''' Replaces a shape in place: the new shape takes over the same list node, so its drawing
    ''' position, key and layer key stay the same, and Item(key) returns the new object because
    ''' _keyItems holds the node. Find scans the list by equality; if oldShape is not in this
    ''' collection nothing changes and Nothing is returned. The old shape's other properties are not
    ''' copied and the three key lists are left as they are.
    ''' </summary>
    Public Function RecreateShape( _
        oldShape As SdoShape, _
        newShapeType As SdoShapeTypes _
    ) As SdoShape
        Dim newShape As SdoShape = Nothing
        Dim itemNode As LinkedListNode(Of SdoShape) = Me._items.Find(oldShape)
        If Not IsNothing(itemNode) Then
            newShape = CreateShape.Invoke(Me, newShapeType, oldShape.Key, oldShape.LayerKey)
            itemNode.Value = newShape
        End If
        Return newShape
    End Function
    ''' <summary>
    ''' Reads the ShapeType and Key attributes, creates the shape under that key on layer -1 and
    ''' then lets the shape load the rest of the element; a key already present makes the insert
    ''' throw.
    ''' </summary>
    Public Overridable Function Add( _
        ByVal parent As XmlElement, _
        ByVal args As SdoReadXmlIOArgs _
    ) As SdoShape
        Dim shapeType As SdoShapeTypes = CType(Belnedex.DrawingObjects.Utilities.XmlTools.GetAttributeValueInteger(parent, "ShapeType"), SdoShapeTypes)
        Dim key As Integer = Belnedex.DrawingObjects.Utilities.XmlTools.GetAttributeValueInteger(parent, "Key")
        Dim shape As SdoShape = Add(shapeType, key)
        shape.LoadXml(parent, args)
        Return shape
    End Function
    ''' <summary>
    ''' 線分を追加します。
    ''' </summary>
    ''' <param name="p1">始点座標</param>
    ''' <param name="p2">終点座標</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddLine( _
        ByVal p1 As SdoPoint, _
        ByVal p2 As SdoPoint, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoLineShape
        ' The point overload only unpacks coordinates; all work happens in the coordinate
        ' overload.
        Return AddLine(p1.X, p1.Y, p2.X, p2.Y, layerKey)
    End Function
    ''' <summary>
    ''' 線分を追加します。
    ''' </summary>
    ''' <param name="x1">始点Xピクセル値</param>
    ''' <param name="y1">始点Yピクセル値</param>
    ''' <param name="x2">終点Xピクセル値</param>
    ''' <param name="y2">終点Yピクセル値</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddLine( _
        ByVal x1 As Double, _
        ByVal y1 As Double, _
        ByVal x2 As Double, _
        ByVal y2 As Double, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoLineShape
        ' Builds SdoLineShape directly rather than through CreateShape and registers it before
        ' setting vertices; Refresh runs last so derived data reflects the final points. Example:
        ' AddLine(0, 0, 10, 5) gives an open line with vertices (0,0) and (10,5) on layer -1
        ' unless a layer key is passed.
        Dim shape As New SdoLineShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        shape.Closed = False
        With shape
            .Vertexes.Clear()
            .Vertexes.Add(x1, y1)
            .Vertexes.Add(x2, y2)
            .Refresh()
        End With
        Return shape
    End Function
    ''' <summary>
    ''' 円弧を追加します。
    ''' </summary>
    ''' <param name="center">中心座標</param>
    ''' <param name="radius">半径(ミリメートル)</param>
    ''' <param name="startPoint">始点座標</param>
    ''' <param name="endPoint">終点座標</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddArc( _
        ByVal center As SdoPoint, _
        ByVal radius As Double, _
        ByVal startPoint As SdoPoint, _
        ByVal endPoint As SdoPoint, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoArcShape
        ' Angles are taken from the centre to each given point; the given points, not points
        ' recomputed on the circle, become the vertices, so they are kept exactly even when their
        ' distance from center differs from radius.
        Dim startAngle As Double = SdoTools.GetLineAngle(center, startPoint)
        Dim endAngle As Double = SdoTools.GetLineAngle(center, endPoint)
        Return AddArc(center, radius, startAngle, endAngle, startPoint, endPoint, layerKey)
    End Function
    ''' <summary>
    ''' 円弧を追加します。
    ''' </summary>
    ''' <param name="center">中心座標</param>
    ''' <param name="radius">半径(ミリメートル)</param>
    ''' <param name="startAngle">始点角度(ラジアン)(0≦値&lt;2π)</param>
    ''' <param name="endAngle">終点角度(ラジアン)(0≦値&lt;2π)</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddArc( _
        ByVal center As SdoPoint, _
        ByVal radius As Double, _
        ByVal startAngle As Double, _
        ByVal endAngle As Double, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoArcShape
        ' The reverse case: vertices are computed on the circle of the given radius from the
        ' angles, so they lie exactly at radius from center.
        Dim startPoint As SdoPoint = SdoTools.GetCircleOnPoint(center, radius, startAngle)
        Dim endPoint As SdoPoint = SdoTools.GetCircleOnPoint(center, radius, endAngle)
        Return AddArc(center, radius, startAngle, endAngle, startPoint, endPoint, layerKey)
    End Function
    Private Function AddArc( _
        ByVal center As SdoPoint, _
        ByVal radius As Double, _
        ByVal startAngle As Double, _
        ByVal endAngle As Double, _
        ByVal startPoint As SdoPoint, _
        ByVal endPoint As SdoPoint, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoArcShape
        ' Shared body of both public overloads: the arc is open, unfilled and has two vertices
        ' plus centre, radius and both angles; Refresh is called only after all of these are set.
        Dim shape As New SdoArcShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        With shape
            .Radius = radius
            .Center = center
            .FillColor = Color.Empty
            .Closed = False
            .Vertexes.Clear()
            .Vertexes.Add(startPoint)
            .Vertexes.Add(endPoint)
            .StartAngle = startAngle
            .EndAngle = endAngle
            .Refresh()
        End With
        Return shape
    End Function
    ''' <summary>
    ''' スプラインを追加します。頂点は未設定です。
    ''' </summary>
    ''' <returns>追加した図形</returns>
    Public Function AddSpline( _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoSplineShape
        ' Returns a registered spline with no vertices; the caller fills Vertexes and must call
        ' Refresh itself.
        Dim shape As New SdoSplineShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        Return shape
    End Function
    ''' <summary>
    ''' ポリラインを追加します。頂点は未設定です。
    ''' </summary>
    ''' <returns>追加した図形</returns>
    Public Function AddPolyline( _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoPolylineShape
        ' Same as AddSpline for a polyline: registered, empty, not refreshed.
        Dim shape As New SdoPolylineShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        Return shape
    End Function
    Public Function AddPolyline( _
        ByVal points As SdoPointCollection, _
        ByVal isClosed As Boolean, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoPolylineShape
        ' Unlike the other helpers, vertices, Closed and Refresh are all applied before Add, so
        ' the shape is refreshed while it is not yet in _items or _keyItems and only becomes
        ' findable by key afterwards.
        Dim shape As New SdoPolylineShape(Me, Me.CreateKey, layerKey)
        '頂点情報のインポート
        shape.Vertexes.Import(points)
        '閉路指定
        shape.Closed = isClosed
        'リフレッシュ
        shape.Refresh()
        Me.Add(shape)
        Return shape
    End Function
    ''' <summary>
    ''' 直角ポリラインを追加します。頂点は未設定です。
    ''' </summary>
    ''' <returns>追加した図形</returns>
    Public Function AddRightAnglePolylineShape( _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoPolylineShape
        ' Builds the right-angle class but returns it typed as SdoPolylineShape, so callers cast
        ' to reach members of the derived class.
        Dim shape As New SdoRightAnglePolylineShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        Return shape
    End Function
    ''' <summary>
    ''' 長方形を追加します。
    ''' </summary>
    ''' <param name="p1">４角形の一つの頂点座標</param>
    ''' <param name="p2">p1の頂点座標の反対側の頂点座標</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddRectangle( _
        ByVal p1 As SdoPoint, _
        ByVal p2 As SdoPoint, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoRectangleShape
        Return AddRectangle(p1.X, p1.Y, p2.X, p2.Y, layerKey)
    End Function
    ''' <summary>
    ''' 長方形を追加します。
    ''' </summary>
    ''' <param name="x1">始点Xピクセル値</param>
    ''' <param name="y1">始点Yピクセル値</param>
    ''' <param name="x2">終点Xピクセル値</param>
    ''' <param name="y2">終点Yピクセル値</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddRectangle( _
        ByVal x1 As Double, _
        ByVal y1 As Double, _
        ByVal x2 As Double, _
        ByVal y2 As Double, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoRectangleShape
        ' Optimize is applied to the box before its centre, width and height are read, and the pin
        ' is set at the centre with a centre-middle pin type. Example: corners (2,4) and (10,8)
        ' give width 8, height 4 and a pin at (6,6); the rectangle is closed and unfilled.
        Dim shape As New SdoRectangleShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        With shape
            Dim rect As New SdoRectRegion(x1, y1, x2, y2)
            rect.Optimize()
            .PinTypeDirect = SdoShapePinTypes.CenterMiddle
            .PinDirect = rect.Center
            .Width = rect.Width
            .Height = rect.Height
            .FillColor = Color.Empty
            .Closed = True
            .Refresh()
        End With
        Return shape
    End Function
    ''' <summary>
    ''' 円を追加します。
    ''' </summary>
    ''' <param name="center">中心座標</param>
    ''' <param name="radius">半径(ミリメートル)</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddCircle( _
        ByVal center As SdoPoint, _
        ByVal radius As Double, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoCircleShape
        Return AddCircle(center.X, center.Y, radius, layerKey)
    End Function
    ''' <summary>
    ''' 円を追加します。
    ''' </summary>
    ''' <param name="centerX">中心Xピクセル値</param>
    ''' <param name="centerY">中心Yピクセル値</param>
    ''' <param name="radius">半径(ミリメートル)</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddCircle( _
        ByVal centerX As Double, _
        ByVal centerY As Double, _
        ByVal radius As Double, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoCircleShape
        ' Pin type, centre and radius are set before the style flags, and Refresh comes last so
        ' the outline is rebuilt from all of them; the circle is closed and unfilled.
        Dim shape As New SdoCircleShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        With shape
            .PinTypeDirect = SdoShapePinTypes.CenterMiddle
            .Center = New SdoPoint(centerX, centerY)
            .Radius = radius
            .FillColor = Color.Empty
            .Closed = True
            .Refresh()
        End With
        Return shape
    End Function
    ''' <summary>
    ''' 楕円を追加します。
    ''' </summary>
    ''' <param name="p1">４角形の一つの頂点座標</param>
    ''' <param name="p2">p1の頂点座標の反対側の頂点座標</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddEllipse( _
        ByVal p1 As SdoPoint, _
        ByVal p2 As SdoPoint, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoEllipseShape
        Return AddEllipse(p1.X, p1.Y, p2.X, p2.Y, layerKey)
    End Function
    ''' <summary>
    ''' 楕円を追加します。
    ''' </summary>
    ''' <param name="x1">始点Xピクセル値</param>
    ''' <param name="y1">始点Yピクセル値</param>
    ''' <param name="x2">終点Xピクセル値</param>
    ''' <param name="y2">終点Yピクセル値</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddEllipse( _
        ByVal x1 As Double, _
        ByVal y1 As Double, _
        ByVal x2 As Double, _
        ByVal y2 As Double, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoEllipseShape
        ' Same box handling as AddRectangle: the ellipse is sized by the optimized box of the two
        ' corners and pinned at its centre, closed and unfilled.
        Dim shape As New SdoEllipseShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        With shape
            Dim rect As New SdoRectRegion(x1, y1, x2, y2)
            rect.Optimize()
            .PinTypeDirect = SdoShapePinTypes.CenterMiddle
            .PinDirect = rect.Center
            .Width = rect.Width
            .Height = rect.Height
            .FillColor = Color.Empty
            .Closed = True
            .Refresh()
        End With
        Return shape
    End Function
    ''' <summary>
    ''' 点を追加します。
    ''' </summary>
    ''' <param name="p">座標</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddPoint( _
        ByVal p As SdoPoint, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoPointShape
        Return AddPoint(p.X, p.Y, layerKey)
    End Function
    ''' <summary>
    ''' 点を追加します。
    ''' </summary>
    ''' <param name="x">Xピクセル値</param>
    ''' <param name="y">Yピクセル値</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddPoint( _
        ByVal x As Double, _
        ByVal y As Double, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoPointShape
        ' A point shape is positioned only by Center; it gets no width or height here.
        Dim shape As New SdoPointShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        With shape
            .Center = New SdoPoint(x, y)
            .Closed = False '閉じていない点
            .Refresh()
        End With
        Return shape
    End Function

    ''' <summary>
    ''' 起動点を追加します。
    ''' </summary>
    ''' <param name="p">座標</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddStartingPoint( _
        ByVal p As SdoPoint, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoStartingPointShape
        Return AddStartingPoint(p.X, p.Y, layerKey)
    End Function
    ''' <summary>
    ''' 起動点を追加します。
    ''' </summary>
    ''' <param name="x">Xピクセル値</param>
    ''' <param name="y">Yピクセル値</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddStartingPoint( _
        ByVal x As Double, _
        ByVal y As Double, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoStartingPointShape
        ' Drawn in red with a centre-middle pin; this method does not put the new key into
        ' _startingPointShapeKeys, which is what IsStartingPoint and StartingPoint read.
        Dim shape As New SdoStartingPointShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        With shape
            .Center = New SdoPoint(x, y)
            .PinType = SdoShapePinTypes.CenterMiddle
            .Closed = False '閉じていない点
            .LineColor = Color.Red
            .Refresh()
        End With
        Return shape
    End Function

    Public Function AddRegion( _
        ByVal region As SdoRegion, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoRegionShape
        ' Unpacks an SdoRegion into its outer points, child point collections and child count and
        ' passes them on.
        Return AddRegion(region.Points, region.ChildPoints, region.ChildPointCount, layerKey)
    End Function
    Public Function AddRegion( _
        ByVal vertexes As SdoPointCollection, _
        ByVal vertexesChilds() As SdoPointCollection, _
        ByVal vertexesChildCount As Integer, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoRegionShape
        ' Builds a region shape from an outer vertex list and vertexesChildCount child lists;
        ' vertexesChilds must hold at least that many entries.
        Dim shape As New SdoRegionShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        With shape
            'SdoRegionShape の作成時に必要な情報を設定する。
            .PinType = SdoShapePinTypes.LeftBottom
            Dim leftBottomIndex As Integer
            ' The pin is the vertex nearest the first corner (ToPoint1) of the optimized bounding
            ' box; when GetNearPointIndex returns a negative index PinDirect is left as the
            ' constructor set it.
            Dim leftBottomRect As SdoRectRegion = vertexes.GetRectRegion()
            leftBottomRect = leftBottomRect.ToOptimize
            leftBottomIndex = vertexes.GetNearPointIndex(leftBottomRect.ToPoint1())
            If leftBottomIndex >= 0 Then
                .PinDirect = vertexes.Item(leftBottomIndex)
            End If
            ' Fixed region style: no outline, a blue fill at alpha 128, size and aspect locked,
            ' movement allowed.
            .LineColor = Color.Empty
            .LineStyle = DashStyle.Solid
            .LineWidth = 0.0F
            .FillColor = Color.FromArgb(128, Color.Blue)
            .Closed = True
            .SizeLocked = True
            .MoveLocked = False
            .AspectLocked = True
            .Vertexes.Clear()
            ' All vertices and all child lists are cleared before import, so the shape holds
            ' exactly what was passed in.
            .VertexesChildsClear(-1)
            .Vertexes.Import(vertexes)
            ' Child points are added one at a time into child slot i, keeping the slot numbering
            ' of vertexesChilds.
            For i As Integer = 0 To vertexesChildCount - 1
                For j As Integer = 0 To vertexesChilds(i).Count - 1
                    .VertexesChildAdd(i, vertexesChilds(i).Item(j).X, vertexesChilds(i).Item(j).Y)
                Next
            Next
            .Refresh()
        End With
        Return shape
    End Function
    ''' <summary>
    ''' テキストを追加します。
    ''' </summary>
    ''' <param name="p">座標</param>
    ''' <param name="text">テキスト</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddText( _
        ByVal p As SdoPoint, _
        ByVal text As String, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoTextShape
        ' The point overload only unpacks coordinates for the coordinate overload.
        Return AddText(p.X, p.Y, text, layerKey)
    End Function
    ''' <summary>
    ''' テキストを追加します。
    ''' </summary>
    ''' <param name="x">Xピクセル値</param>
    ''' <param name="y">Yピクセル値</param>
    ''' <param name="text">テキスト</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddText( _
        ByVal x As Double, _
        ByVal y As Double, _
        ByVal text As String, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoTextShape
        ' Only the pin and the text are set; everything else keeps the SdoTextShape defaults
        ' before Refresh.
        Dim shape As New SdoTextShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        With shape
            .Pin = New SdoPoint(x, y) '単位 mm
            .Text = text
            .Refresh()
        End With
        Return shape
    End Function
    ''' <summary>
    ''' イメージを追加します。
    ''' </summary>
    ''' <param name="location">座標</param>
    ''' <param name="image">追加するイメージオブジェクト</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddImage( _
        ByVal location As SdoPoint, _
        ByVal image As Image, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoImageShape
        ' The image's own Width and Height numbers are used unchanged as the shape size, so a 200
        ' by 100 image becomes a 200 by 100 shape in the collection's units; pass a size to place
        ' it at another scale.
        Return AddImage(location, New SdoSize(image.Width, image.Height), image, layerKey)
    End Function
    ''' <summary>
    ''' イメージを追加します。
    ''' </summary>
    ''' <param name="location">座標</param>
    ''' <param name="size">図形のサイズ(mm単位)</param>
    ''' <param name="image">追加するイメージオブジェクト</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddImage( _
        ByVal location As SdoPoint, _
        ByVal size As SdoSize, _
        ByVal image As Image, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoImageShape
        ' The shape's left-bottom pin is placed at location and its width and height come straight
        ' from size; outline and fill are cleared so only the image shows.
        Dim shape As New SdoImageShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        With shape
            Dim rect As New SdoRectRegion(location.X, location.Y, location.X + size.Width, location.Y + size.Height)
            rect.Optimize()
            .PinTypeDirect = SdoShapePinTypes.LeftBottom
            .PinDirect = location
            .Width = size.Width
            .Height = size.Height
            .LineColor = Color.Empty
            .FillColor = Color.Empty
            .Closed = True
            .Image = image
            .Refresh()
        End With
        Return shape
    End Function
    ''' <summary>
    ''' 分割イメージを追加します。
    ''' </summary>
    ''' <param name="location">座標</param>
    ''' <param name="divideImage">追加するイメージオブジェクト</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddImage( _
        ByVal location As SdoPoint, _
        ByVal divideImage As SdoDivideImage, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoImageShape
        ' Same as the Image overload but sized from the divided image's Width and Height.
        Return AddImage(location, New SdoSize(divideImage.Width, divideImage.Height), divideImage, layerKey)
    End Function
    ''' <summary>
    ''' 分割イメージを追加します。
    ''' </summary>
    ''' <param name="location">座標</param>
    ''' <param name="size">図形のサイズ(mm単位)</param>
    ''' <param name="divideImage">追加する分割イメージオブジェクト</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddImage( _
        ByVal location As SdoPoint, _
        ByVal size As SdoSize, _
        ByVal divideImage As SdoDivideImage, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoImageShape
        ' Same placement as the Image overload; only the DivideImage property is set instead of
        ' Image.
        Dim shape As New SdoImageShape(Me, Me.CreateKey, layerKey)
        Me.Add(shape)
        With shape
            Dim rect As New SdoRectRegion(location.X, location.Y, location.X + size.Width, location.Y + size.Height)
            rect.Optimize()
            .PinTypeDirect = SdoShapePinTypes.LeftBottom
            .PinDirect = location
            .Width = size.Width
            .Height = size.Height
            .LineColor = Color.Empty
            .FillColor = Color.Empty
            .Closed = True
            .DivideImage = divideImage
            .Refresh()
        End With
        Return shape
    End Function
    ''' <summary>
    ''' グループを追加します。
    ''' </summary>
    ''' <param name="childList">含めるグループのSdoShapeListオブジェクト(nothingの場合、空の図形が追加されます)</param>
    ''' <param name="layerKey">属するレイヤーキー(Sdo描画可能レイヤーの場合レイヤーキー、Sdo描画不可能レイヤーの場合-1を使用)</param>
    ''' <returns>追加した図形</returns>
    Public Function AddGroup( _
        ByVal childList As SdoShapeList, _
        Optional ByVal layerKey As Integer = -1 _
    ) As SdoGroupShape
        ' The group is registered first so it has a key before SetGroup writes that key into each
        ' child's ParentShapeKey; with Nothing or an empty list the group stays with no children
        ' and no computed size.
        Dim groupShape As New SdoGroupShape(Me, Me.CreateKey, layerKey)
        Me.Add(groupShape)

        If childList IsNot Nothing AndAlso childList.Count <> 0 Then
            SetGroup(groupShape, childList)
        End If
        Return groupShape
    End Function
    ''' <summary>
    ''' shape のグループに childList を設定します。
    ''' </summary>
    ''' <param name="item">設定するSdoGroupShapeオブジェクト</param>
    ''' <param name="childList">含めるグループのSdoShapeListオブジェクト(nothingまたは空の場合は何もしません)</param>
    Public Sub SetGroup(ByVal item As SdoGroupShape, ByVal childList As SdoShapeList)
        '正規の図形のみ
        If item.ShapeType <> SdoShapeTypes.グループ OrElse childList Is Nothing OrElse childList.Count = 0 Then
            ' Returns without changes when item is not of the group type or there are no children,
            ' so calling it with an empty list never resets an existing group.
            Return
        End If
        Dim foundChild As Boolean = False
        ' The box is widened by every qualifying child's RectRegion, starting from InitMaxMin, so
        ' only children's bounds decide the result.
        Dim rect As New SdoRectRegion
        rect.InitMaxMin()
        For Each Child As SdoShape In childList
            ' Children with ParentAsync set do not contribute to the group's bounds, but the loop
            ' further down still links them as children.
            If Not Child.ParentAsync Then
                If Child.RectRegion.X1 < rect.X1 Then
                    rect.X1 = Child.RectRegion.X1
                End If
                If Child.RectRegion.Y1 < rect.Y1 Then
                    rect.Y1 = Child.RectRegion.Y1
                End If
                If Child.RectRegion.X2 > rect.X2 Then
                    rect.X2 = Child.RectRegion.X2
                End If
                If Child.RectRegion.Y2 > rect.Y2 Then
                    rect.Y2 = Child.RectRegion.Y2
                End If
                foundChild = True
            End If
            Child = Nothing
        Next
        With item
            '外枠の設定をする。
            .PinType = SdoShapePinTypes.CenterMiddle
            If foundChild Then
                ' Example: children covering (0,0)-(4,2) and (6,1)-(10,8) give width 10, height 8
                ' and a pin at (5,4), the centre of the combined box.
                .Width = rect.X2 - rect.X1
                .Height = rect.Y2 - rect.Y1
                .Pin = New SdoPoint(rect.X1 + .Width / 2, rect.Y1 + .Height / 2)
            Else
                ' When every child has ParentAsync set, the group has zero size at the origin.
                .Width = 0
                .Height = 0
                .Pin = New SdoPoint(0, 0)
            End If
            .LineColor = Color.Empty
            .FillColor = Color.Empty
            .Closed = True

            '親、子の設定をする。
            For Each Child As SdoShape In childList
                'childList は追加した側で ParentShapeKey による絞込は済んでいる前提で、特にチェックしない。
                Child.ParentShapeKey = item.Key
                ' Keys are appended, never replaced, so calling SetGroup twice on one group with
                ' overlapping lists records the same child key twice.
                item.ChildShapeKeys.Add(Child.Key)
            Next

            '描画に必要な情報の更新
            .Refresh()
        End With
    End Sub
    ''' <summary>
    ''' 図形のコピーを追加します。
    ''' 図形の追加には、作成操作によるのと、rootレベルで削除元の図形を参照して追加する場合が有りますが
    ''' どちらも利用者へのサービスなので、recreate ではなく copy と言う名称としています。
    ''' </summary>
    ''' <param name="sourceShape">コピーする元となるSdoShapeオブジェクト</param>
    ''' <param name="destLayer">レイヤーコピーを行わない時、コピー先のSdoLayerオブジェクト</param>
    ''' <param name="addedLayerList">コピー元ページにしか存在しないレイヤーを使用する場合、追加先のSdo Pageにレイヤーをコピーする。このときにコピーされたレイヤーのList</param>
    ''' <param name="isAllChildCopy">子図形を全てコピーするか否か</param>
    ''' <returns>追加した図形のリスト</returns>
    Public Function AddShapeCopy( _
        ByVal sourceShape As SdoShape, _
        Optional ByVal destLayer As SdoLayer = Nothing, _
        Optional ByRef addedLayerList As List(Of SdoLayer) = Nothing, _
        Optional ByVal isAllChildCopy As Boolean = True _
    ) As SdoShapeList
        ' With isAllChildCopy the root is placed first, ahead of all its descendants;
        ' AddShapesCopy only keeps parent, child and connection links between shapes in the same
        ' batch, so copying without children gives a copy with no children.
        Dim sourceShapes As SdoShapeList = Nothing
        If isAllChildCopy Then
            sourceShapes = sourceShape.GetAllChildShapeList
            sourceShapes.Insert(0, sourceShape)
        Else
            sourceShapes = New SdoShapeList
            sourceShapes.Add(sourceShape)
        End If
        Return AddShapesCopy(sourceShapes, destLayer, addedLayerList)
    End Function
    ''' <summary>
    ''' 図形のコピーを追加します。
    ''' </summary>
    ''' <param name="sourceShapes">コピーする元となるSdoShapeオブジェクトのIEnumerable</param>
    ''' <param name="destLayer">レイヤーコピーを行わない時、コピー先のSdoLayerオブジェクト</param>
    ''' <param name="addedLayerList">コピー元ページにしか存在しないレイヤーを使用する場合、追加先のSdo Pageにレイヤーをコピーする。このときにコピーされたレイヤーのList</param>
    ''' <returns>追加した図形のリスト</returns>
    Public Function AddShapesCopy( _
        ByVal sourceShapes As IEnumerable(Of SdoShape), _
        Optional ByVal destLayer As SdoLayer = Nothing, _
        Optional ByRef addedLayerList As List(Of SdoLayer) = Nothing _
    ) As SdoShapeList
        ' Works in three passes: create every copy and record old key to new key, then rewrite
        ' parent, child and line-tip connection keys through that map, then refresh each top-level
        ' copy once every link points at a copy.
        Dim copyShapeList As New SdoShapeList
        ' addedLayerList is always replaced by a new list, so a list passed in by the caller is
        ' not appended to.
        addedLayerList = New List(Of SdoLayer)
        'destLayerを使用しない場合、コピー元図形のレイヤー名を調べる
        Dim sourcePageLayers As SdoLayerCollection = Nothing
        Dim sourceShapeLayerNames As Dictionary(Of String, SdoLayer) = Nothing
        ' Layers are matched by name only when no destLayer is given and this collection has a
        ' page; source shapes whose owner has no page are skipped, and the first source page met
        ' supplies the layers to look names up in.
        If destLayer Is Nothing AndAlso _page IsNot Nothing Then
            For Each sourceShape As SdoShape In sourceShapes
                If sourceShape.OwnerCollection.Page IsNot Nothing Then
                    If sourcePageLayers Is Nothing Then
                        sourcePageLayers = sourceShape.OwnerCollection.Page.Layers
                    End If
                    With sourceShape.Layer
                        If sourceShapeLayerNames Is Nothing Then
                            sourceShapeLayerNames = New Dictionary(Of String, SdoLayer)
                        End If
                        If Not sourceShapeLayerNames.ContainsKey(.Text) Then
                            ' Names are collected with a Nothing value first; the next loop fills
                            ' each with the matching layer of this page.
                            sourceShapeLayerNames.Add(.Text, Nothing)
                        End If
                    End With
                End If
            Next
        End If
        '同じレイヤー名のレイヤーを現在のページから探し、無ければコピーして追加する
        If sourceShapeLayerNames IsNot Nothing AndAlso sourcePageLayers IsNot Nothing Then
            ' For each source layer whose name was collected, an existing layer of this page with
            ' the same Text is reused, otherwise a new layer is added, imported from the source
            ' layer and reported through addedLayerList.
            For Each sourceLayer As SdoLayer In sourcePageLayers
                If sourceShapeLayerNames.ContainsKey(sourceLayer.Text) Then
                    Dim existing As SdoLayer = _page.Layers.ItemOfText(sourceLayer.Text)
                    If existing Is Nothing Then
                        existing = _page.Layers.Add
                        existing.Import(sourceLayer)
                        addedLayerList.Add(existing)
                    End If
                    sourceShapeLayerNames(sourceLayer.Text) = existing
                End If
            Next
        End If

        Dim keyDictionary As New Dictionary(Of Integer, Integer)
        For Each listShape As SdoShape In sourceShapes

            '追加する先のレイヤーを抽出
            Dim addLayer As SdoLayer = Nothing
            ' A name collected from a shape but not found among the scanned source layers keeps
            ' its Nothing value, so that copy ends up with layer key -1.
            If sourceShapeLayerNames IsNot Nothing Then
                'レイヤー名をキーに現在のページに存在するレイヤーを特定
                addLayer = sourceShapeLayerNames(listShape.Layer.Text)
            Else
                '引数のdestLayer、それも無ければ現在のアクティブレイヤー
                addLayer = destLayer
                ' Without name matching the copy goes to destLayer, else to the page's active
                ' layer, else to layer -1 when there is no page.
                If addLayer Is Nothing AndAlso _page IsNot Nothing Then
                    addLayer = _page.ActiveLayer
                End If
            End If

            'shape の追加
            Dim addedShape As SdoShape = Me.Add(listShape.ShapeType, -1, If(addLayer IsNot Nothing, addLayer.Key, -1))
            copyShapeList.Add(addedShape) '追加した図形は list へ追加
            ' Import copies the source's properties; the layer key chosen above is saved and
            ' restored around it so Import cannot move the copy to the source's layer.
            Dim layerKey As Integer = addedShape.LayerKey '保険
            addedShape.Import(listShape)
            addedShape.LayerKey = layerKey
            ' The map is keyed by source key; the same source shape appearing twice in
            ' sourceShapes makes this Add throw.
            keyDictionary.Add(listShape.Key, addedShape.Key)
        Next

        For Each addedShape As SdoShape In copyShapeList

            ' A parent outside the batch cannot be mapped, so the link is cut to -1 and the copy
            ' becomes top-level; copying only one child of a group yields an ungrouped shape.
            If addedShape.ParentShapeKey <> -1 Then
                If keyDictionary.ContainsKey(addedShape.ParentShapeKey) Then
                    addedShape.ParentShapeKey = keyDictionary.Item(addedShape.ParentShapeKey)
                Else
                    addedShape.ParentShapeKey = -1
                End If
            End If
            If addedShape.ChildShapeKeys.Count <> 0 Then
                ' The child keys are copied before the list is cleared and rebuilt, and children
                ' outside the batch are dropped.
                Dim deeptKeyList As SdoShapeKeyList = New SdoShapeKeyList(addedShape.ChildShapeKeys)
                addedShape.ChildShapeKeys.Clear()
                For Each childKey As Integer In deeptKeyList
                    If keyDictionary.ContainsKey(childKey) Then
                        addedShape.ChildShapeKeys.Add(keyDictionary.Item(childKey))
                    End If
                Next
            End If
            ' Line-tip connections are remapped to the copy of the connected shape, or removed
            ' when that shape was not copied, rather than left pointing at the source's key.
            If addedShape.LineStartTipConnectionInfo IsNot Nothing Then
                Dim connectionKey As Integer = addedShape.LineStartTipConnectionInfo.ConnectedShapeKey
                If keyDictionary.ContainsKey(connectionKey) Then
                    addedShape.LineStartTipConnectionInfo.ConnectedShapeKey = keyDictionary.Item(connectionKey)
                Else
                    addedShape.LineStartTipConnectionInfo = Nothing
                End If
            End If
            If addedShape.LineEndTipConnectionInfo IsNot Nothing Then
                Dim connectionKey As Integer = addedShape.LineEndTipConnectionInfo.ConnectedShapeKey
                If keyDictionary.ContainsKey(connectionKey) Then
                    addedShape.LineEndTipConnectionInfo.ConnectedShapeKey = keyDictionary.Item(connectionKey)
                Else
                    addedShape.LineEndTipConnectionInfo = Nothing
                End If
            End If
        Next

        ' Only top-level copies are refreshed, with the same True argument RefreshAll uses.
        For Each addedShape As SdoShape In copyShapeList
            If addedShape.ParentShapeKey = -1 Then
                addedShape.Refresh(True)
            End If
        Next

        Return copyShapeList
    End Function
    ''' <summary>
    ''' Empties shapes, key index, key server and all three key lists together; shapes are neither
    ''' disposed nor detached from their parents.
    ''' </summary>
    Public Overridable Sub Clear()
        _items.Clear()
        _keyItems.Clear()
        _keyServer.Clear()

        _startingPointShapeKeys.Clear()
        _functionPointShapeKeys.Clear()
        _lineTipConnectionInfoShapeKeys.Clear()
    End Sub
    Public Overridable Sub Remove(ByVal shape As SdoShape, Optional ByVal childRemove As Boolean = True)
        Remove(shape.Key, childRemove)
    End Sub
    ''' <summary>
    ''' An unknown key is ignored. The shape's key is taken out of all three key lists, and with
    ''' childRemove its children are removed first, recursively, from the last child key back to the
    ''' first. ParentShape is cleared while the shape is still indexed, then the node and the
    ''' dictionary entry go; the shape is not disposed and its key is not released from the key
    ''' server.
    ''' </summary>
    Public Overridable Sub Remove(ByVal key As Integer, Optional ByVal childRemove As Boolean = True)
        If Contains(key) Then
            Dim shape As SdoShape = Me(key)
            _startingPointShapeKeys.Remove(key)
            _functionPointShapeKeys.Remove(key)
            _lineTipConnectionInfoShapeKeys.Remove(key)
            If childRemove Then
                ' Walking child indices from the end keeps the indices still to be visited valid
                ' if removing a child also shortens this list.
                For i As Integer = shape.ChildShapeKeys.Count - 1 To 0 Step -1
                    Remove(shape.ChildShapeKeys(i), True)
                Next
            End If
            shape.ParentShape = Nothing
            _items.Remove(_keyItems.Item(key))
            _keyItems.Remove(key)
        End If
    End Sub
    ''' <summary>
    ''' 引数のレイヤーキーが関連する図形を削除します(通常この操作は行わないが、Root図形の削除で使用)
    ''' </summary>
    ''' <param name="layerKey">削除対象レイヤーキー</param>
    Public Overridable Sub RemoveAll(ByVal layerKey As Integer)
        ' Keys are gathered into a separate list first because Remove changes _items, which cannot
        ' change under a running For Each; children already removed together with their parent are
        ' skipped by Remove's Contains check.
        Dim removeKeys As SdoShapeKeyList = Me.GetLayerShapeKeys(layerKey)
        '下位のコレクションに反映
        For Each removeKey As Integer In removeKeys
            Remove(removeKey, True)
        Next
    End Sub
    ''' <summary>
    ''' 対象レイヤーのキーリストを返します
    ''' </summary>
    ''' <param name="layerKey">ページに属するレイヤーのキー</param>
    ''' <returns>対象レイヤーのキーコレクション</returns>
    Public Function GetLayerShapeKeys(ByVal layerKey As Integer) As SdoShapeKeyList
        ' Keys are returned in bottom-to-top order.
        Dim keys As New SdoShapeKeyList
        For Each shape As SdoShape In Me._items
            If shape.LayerKey = layerKey Then
                keys.Add(shape.Key)
            End If
        Next
        Return keys
    End Function
    ''' <summary>
    ''' 対象レイヤーのリストを返します
    ''' </summary>
    ''' <param name="layerKey">ページに属するレイヤーのキー</param>
    ''' <returns>対象レイヤーのコレクション</returns>
    Public Function GetLayerShapeList(ByVal layerKey As Integer) As SdoShapeList
        ' Shapes are returned in bottom-to-top order.
        Dim shapes As New SdoShapeList
        For Each shape As SdoShape In Me._items
            If shape.LayerKey = layerKey Then
                shapes.Add(shape)
            End If
        Next
        Return shapes
    End Function
    ''' <summary>
    ''' 図形を返します。
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal key As Integer) As SdoShape
        Get
            ' Throws KeyNotFoundException for an unknown key; TryItem or Contains are for keys
            ' that may be absent.
            Return _keyItems.Item(key).Value
        End Get
    End Property
    ''' <summary>
    ''' 存在するかを確認後図形を返します。
    ''' </summary>
    ''' <param name="key">存在するかを確かめたいキー</param>
    Public Function TryItem(ByVal key As Integer) As SdoShape
        If Not _keyItems.ContainsKey(key) Then
            Return Nothing
        Else
            Return _keyItems.Item(key).Value
        End If
    End Function
    ''' <summary>
    ''' Walks from the top of drawing order down, so matches are listed topmost first; returns
    ''' Nothing, not an empty list, when no region shape matches.
    ''' </summary>
    Public Function GetEqualRegionShapeList( _
        ByVal vertexes As SdoPointCollection, _
        ByVal vertexesChilds() As SdoPointCollection, _
        ByVal vertexesChildCount As Integer _
    ) As SdoShapeList
        Dim shapes As SdoShapeList = Nothing
        Dim iNode As LinkedListNode(Of SdoShape) = Me._items.Last
        Do Until iNode Is Nothing
            Dim shape As SdoShape = iNode.Value
            If shape.ShapeType = SdoShapeTypes.領域 AndAlso DirectCast(shape, SdoRegionShape).CompareRegion(vertexes, vertexesChilds, vertexesChildCount) Then
                If shapes Is Nothing Then
                    shapes = New SdoShapeList
                End If
                shapes.Add(shape)
            End If
            iNode = iNode.Previous
        Loop
        Return shapes
    End Function
    ''' <summary>
    ''' Merges overlapping collinear segments: zero-length lines and duplicates by GetKey are
    ''' dropped, the rest are sorted, each line not yet claimed seeds a group with every unclaimed
    ''' line that LineOverlap reports against it, and each group becomes one segment spanning its
    ''' farthest endpoints.
    ''' </summary>
    Public Shared Function MergeLongLines(ByVal sourceLines As List(Of SdoLine)) As List(Of SdoLine)
        Dim workLines1 As New List(Of SdoLine)
        Dim workKeyDic As New Dictionary(Of String, String)
        For Each shapeLine As SdoLine In sourceLines
            If Not shapeLine.P1.Identical(shapeLine.P2) Then
                Dim key As String = shapeLine.GetKey()
                If Not workKeyDic.ContainsKey(key) Then
                    workKeyDic.Add(key, Nothing)
                    workLines1.Add(shapeLine)
                End If
            End If
        Next

        '長さの降順にソート
        workLines1.Sort(AddressOf SdoLine.CompareLongLength)

        ' Overlap is tested only against the seed of a group, not chained, so a line overlapping a
        ' member but not the seed starts a group of its own.
        Dim workSameLineListList As New List(Of List(Of SdoLine))
        Dim workKeys As New Dictionary(Of String, String)
        For Each line As SdoLine In workLines1
            Dim key As String = line.GetKey
            If Not workKeys.ContainsKey(key) Then
                workKeys.Add(key, Nothing)
                Dim workSameLines As New List(Of SdoLine)
                workSameLines.Add(line)
                '同一線上にある線分を抽出
                For Each lineSameLine As SdoLine In workLines1
                    Dim keySameLine As String = lineSameLine.GetKey
                    If Not workKeys.ContainsKey(keySameLine) AndAlso _
                        key <> keySameLine AndAlso _
                        SdoTools.LineOverlap(line.P1, line.P2, lineSameLine.P1, lineSameLine.P2) _
                    Then
                        workKeys.Add(keySameLine, Nothing)
                        workSameLines.Add(lineSameLine)
                    End If
                Next
                workSameLineListList.Add(workSameLines)
            End If
        Next

        Dim destLines As New List(Of SdoLine)
        For Each lines As List(Of SdoLine) In workSameLineListList
            If lines.Count < 2 Then
                destLines.Add(lines.Item(0))
            Else
                ' The span grows member by member: an endpoint farther from pFrom than the current
                ' length replaces pTo, and one farther from pTo replaces pFrom. Example: seed
                ' (0,0)-(10,0) with member (8,0)-(14,0): the distance from (0,0) to (14,0) is 14,
                ' more than 10, so pTo becomes (14,0) and the merged line is (0,0)-(14,0).
                Dim pFrom As New SdoPoint(lines.Item(0).P1)
                Dim pTo As New SdoPoint(lines.Item(0).P2)
                Dim maxLength As Double = SdoTools.GetPointDistance(pFrom, pTo)
                For i As Integer = 1 To lines.Count - 1
                    Dim wl As SdoLine = lines.Item(i)
                    Dim l1 As Double = SdoTools.GetPointDistance(pFrom, wl.P1)
                    If l1 > maxLength Then
                        maxLength = l1
                        pTo = New SdoPoint(wl.P1)
                    End If
                    Dim l2 As Double = SdoTools.GetPointDistance(pFrom, wl.P2)
                    If l2 > maxLength Then
                        maxLength = l2
                        pTo = New SdoPoint(wl.P2)
                    End If
                    Dim l3 As Double = SdoTools.GetPointDistance(pTo, wl.P1)
                    If l3 > maxLength Then
                        maxLength = l3
                        pFrom = New SdoPoint(wl.P1)
                    End If
                    Dim l4 As Double = SdoTools.GetPointDistance(pTo, wl.P2)
                    If l4 > maxLength Then
                        maxLength = l4
                        pFrom = New SdoPoint(wl.P2)
                    End If
                Next
                destLines.Add(New SdoLine(pFrom, pTo))
            End If
        Next

        Return destLines

    End Function
    ''' <summary>
    ''' Splits each line at its intersections with every other line that neither shares an endpoint
    ''' with it nor overlaps it, so the result contains segments that meet only at endpoints.
    ''' Example: (0,0)-(10,0) crossed at x=3 and x=7 becomes (0,0)-(3,0), (3,0)-(7,0) and
    ''' (7,0)-(10,0).
    ''' </summary>
    Public Shared Function DivideLines(ByVal lines As List(Of SdoLine)) As List(Of SdoLine)
        Dim destLines As New List(Of SdoLine)
        For Each line As SdoLine In lines
            Dim tPoints As New SdoPointCollection
            For Each otherLine As SdoLine In lines
                If Not line.Equals(otherLine) AndAlso _
                    Not SdoTools.LineTipOnLineTip(line.P1, line.P2, otherLine.P1, otherLine.P2) AndAlso _
                    Not SdoTools.LineOverlap(line.P1, line.P2, otherLine.P1, otherLine.P2) Then
                    Dim tIntersectPoint As New SdoPoint
                    If SdoTools.GetLineIntersectPoint( _
                        line.P1, line.P2, _
                        otherLine.P1, otherLine.P2, _
                        tIntersectPoint) Then
                        tPoints.Add(tIntersectPoint)
                    End If
                End If
            Next
            If tPoints.Count = 0 Then
                destLines.Add(line)
            Else
                ' Intersections are sorted relative to P1 and passed through Optimize before the
                ' pieces are chained from P1 through each point to P2.
                tPoints.Sort(line.P1)
                tPoints.Optimize()
                destLines.Add(New SdoLine(line.P1, tPoints.Item(0)))
                For i As Integer = 0 To tPoints.Count - 1
                    destLines.Add(New SdoLine( _
                        tPoints.Item(i + 0), _
                        If(i < tPoints.Count - 1, tPoints.Item(i + 1), line.P2) _
                    ))
                Next
            End If
        Next

        '重複する線分を除く
        Dim destLineDictionary As New Dictionary(Of String, SdoLine)
        ' Zero-length pieces and pieces with a repeated GetKey are dropped; the list is rebuilt
        ' from the dictionary only when at least one was dropped.
        For Each destLine As SdoLine In destLines
            If Not destLine.P1.Identical(destLine.P2) Then
                Dim key As String = destLine.GetKey
                If Not destLineDictionary.ContainsKey(key) Then
                    destLineDictionary.Add(key, destLine)
                End If
            End If
        Next
        If destLineDictionary.Count < destLines.Count Then
            destLines.Clear()
            destLines.AddRange(destLineDictionary.Values)
        End If
        Return destLines
    End Function

    ''' <summary>
    ''' Collects edges of shapes on the given layers that are visible, not zero-dimensional, not
    ''' regions and not text, hands them to the shared overload to find the region around (InnerX,
    ''' InnerY), and on success reports in underShape the lowest-placed shape with an edge
    ''' overlapping the outer outline or any child outline.
    ''' </summary>
    Friend Function CreateRegionVertexes( _
        ByVal InnerX As Double, _
        ByVal InnerY As Double, _
        ByVal findLayerKeys() As Integer, _
        ByRef vertexes As SdoPointCollection, _
        ByRef vertexesChilds() As SdoPointCollection, _
        ByRef vertexesChildCount As Integer, _
        ByRef underShape As SdoShape _
    ) As Boolean
        'vertexes を含む範囲を選択対象として抽出する。
        vertexes = New SdoPointCollection
        vertexesChilds = New SdoPointCollection() {}
        vertexesChildCount = 0
        underShape = Nothing
        Dim targetShapeList As New SdoShapeList
        Dim iNode As LinkedListNode(Of SdoShape)
        iNode = Me._items.Last
        Do Until iNode Is Nothing
            Dim shape As SdoShape = iNode.Value
            With shape
                Dim isTarget As Boolean = False
                ' Array.IndexOf throws ArgumentNullException when findLayerKeys is Nothing.
                If Array.IndexOf(findLayerKeys, .LayerKey) >= 0 AndAlso .Layer.Visible Then
                    isTarget = True
                End If
                If isTarget Then
                    Select Case .ShapeDimension
                        Case 0
                        Case Else
                            Select Case .ShapeType
                                Case SdoShapeTypes.領域, SdoShapeTypes.[テキスト]
                                Case Else
                                    ' 項目追加
                                    targetShapeList.Add(shape)
                            End Select
                    End Select
                End If
            End With
            iNode = iNode.Previous
        Loop
        If targetShapeList.Count = 0 Then
            Return False
        End If

        '抽出した範囲の形成頂点座標のリスト
        Dim lineList As New List(Of SdoLine)
        For Each targetShape As SdoShape In targetShapeList
            ' Consecutive work points become segments, and a closed shape also gets the segment
            ' from its last point back to the first. Example: points A, B, C give AB and BC when
            ' open and AB, BC and CA when closed; repeated identical points produce no segment.
            Dim nextIndex As Integer = 1
            For i As Integer = 0 To targetShape.WorkDatas.Count - 1
                If i >= targetShape.WorkDatas.Count - 1 Then
                    If Not targetShape.Closed Then
                        Exit For
                    Else
                        nextIndex = 0
                    End If
                End If
                If Not targetShape.WorkDatas.Item(i).Identical(targetShape.WorkDatas.Item(nextIndex)) Then
                    Dim L As New SdoLine(targetShape.WorkDatas.Item(i), targetShape.WorkDatas.Item(nextIndex))
                    lineList.Add(L)
                End If
                nextIndex = nextIndex + 1
            Next
        Next

        '領域の作成
        Dim resultFlag As Boolean '線分の集合でもって作成出来たかという結果
        resultFlag = CreateRegionVertexes(InnerX, InnerY, lineList, vertexes, vertexesChilds, vertexesChildCount)

        If resultFlag Then
            Dim key As Integer = -1
            ' Caches each shape's drawing position, which GetZOrderPosition finds by scanning the
            ' list, so it is computed once per shape.
            Dim overlapShapeKeys As New Dictionary(Of Integer, Integer)
            Dim vertexLineList As List(Of SdoLine) = vertexes.ToLineList(True)
            For Each targetShape As SdoShape In targetShapeList
                For Each targetLine As SdoLine In targetShape.WorkDatas.ToLineList(targetShape.Closed)
                    For Each vertexLine As SdoLine In vertexLineList
                        If SdoTools.LineOverlap(vertexLine.P1, vertexLine.P2, targetLine.P1, targetLine.P2) Then
                            If Not overlapShapeKeys.ContainsKey(targetShape.Key) Then
                                overlapShapeKeys.Add(targetShape.Key, GetZOrderPosition(targetShape))
                            End If
                            Dim shapeKey As Integer = overlapShapeKeys.Item(targetShape.Key)
                            ' key holds the position of the current underShape; a smaller position
                            ' is lower in drawing order, so the lowest overlapping shape wins.
                            If underShape Is Nothing OrElse shapeKey < key Then
                                underShape = targetShape
                                key = shapeKey
                            End If
                        End If
                    Next
                Next
            Next
            ' Child outlines are checked the same way, so a shape bordering only a child loop can
            ' still become underShape.
            If vertexesChildCount > 0 Then
                For Each targetShape As SdoShape In targetShapeList
                    For Each targetLine As SdoLine In targetShape.WorkDatas.ToLineList(targetShape.Closed)
                        For i As Integer = 0 To vertexesChildCount - 1
                            For Each vertexLine As SdoLine In vertexesChilds(i).ToLineList(True)
                                If SdoTools.LineOverlap(targetLine.P1, targetLine.P2, vertexLine.P1, vertexLine.P2) Then
                                    If Not overlapShapeKeys.ContainsKey(targetShape.Key) Then
                                        overlapShapeKeys.Add(targetShape.Key, GetZOrderPosition(targetShape))
                                    End If
                                    Dim shapeKey As Integer = overlapShapeKeys.Item(targetShape.Key)
                                    If underShape Is Nothing OrElse shapeKey < key Then
                                        underShape = targetShape
                                        key = shapeKey
                                    End If
                                End If
                            Next
                        Next
                    Next
                Next
            End If
        End If
        Return resultFlag
    End Function
    ''' <summary>
    ''' Finds the closed region around (InnerX, InnerY) formed by lineList. A search ray from the
    ''' point toward larger Y picks the nearest crossing segment and FindRegionVertexes traces loops
    ''' from it: a positive-area loop containing the point becomes the outer outline, while
    ''' negative-area loops become child loops and the search goes on past them. Once an outline
    ''' exists, segments inside its bounding box that touch no outline edge are traced the same way
    ''' for more child loops.
    ''' </summary>
    Public Shared Function CreateRegionVertexes( _
        ByVal InnerX As Double, _
        ByVal InnerY As Double, _
        ByVal lineList As List(Of SdoLine), _
        ByRef vertexes As SdoPointCollection, _
        ByRef vertexesChilds() As SdoPointCollection, _
        ByRef vertexesChildCount As Integer _
    ) As Boolean
        '最大座標を調べる
        Dim maxPos As New SdoPoint(Double.MinValue, Double.MinValue)
        For Each line As SdoLine In lineList
            If line.P1.X > maxPos.X Then
                maxPos.X = line.P1.X
            End If
            If line.P2.X > maxPos.X Then
                maxPos.X = line.P2.X
            End If
            If line.P1.Y > maxPos.Y Then
                maxPos.Y = line.P1.Y
            End If
            If line.P2.Y > maxPos.Y Then
                maxPos.Y = line.P2.Y
            End If
        Next

        ' Checked after the scan; with an empty list maxPos stays at Double.MinValue, but this
        ' return means it is never used.
        If lineList.Count = 0 Then
            Return False
        End If

        '元データの線分のリストから、作業用線分リストを作る。
        Dim workLines2 As List(Of SdoLine) = DivideLines(MergeLongLines(lineList))

        '作業用線分リストの座標をもとに作業用領域分割用線分リスト作成
        Dim workLines As New List(Of SdoRegionDivideLine)
        ' Each segment contributes two positions, one per endpoint; after sorting,
        ' FindRegionVertexes binary-searches this list by X to find every segment meeting a
        ' vertex.
        Dim lineVertexIndexes As New List(Of SdoRegionDivideLinePosition)
        For Each line As SdoLine In workLines2
            Dim workLine As New SdoRegionDivideLine(line)
            workLines.Add(workLine)
            lineVertexIndexes.Add(New SdoRegionDivideLinePosition(workLine, 0))
            lineVertexIndexes.Add(New SdoRegionDivideLinePosition(workLine, 1))
        Next

        '座標をキーに作業用領域分割用線分から作業用ポイントを引き出す配列を用意
        lineVertexIndexes.Sort()

        '領域を形成する座標リスト
        Dim regionLines As New List(Of SdoPointCollection)
        regionLines.Clear()
        regionLines.Add(New SdoPointCollection())
        regionLines.Add(New SdoPointCollection())

        '指定点から Y 方向へ伸ばした検索線
        Dim p0 As New SdoPoint(InnerX, InnerY)
        ' The ray keeps X constant, so only segments spanning InnerX can cross it.
        Dim p1 As New SdoPoint(InnerX, maxPos.Y)
        '小領域の外枠頂点配列
        Dim childOuterVertexes() As SdoPointCollection = New SdoPointCollection() {New SdoPointCollection()}
        Dim NearWorkDivideLineIndex As Integer
        Do
            '検索線と交点を持つ線分のうち、指定点に一番近い作業用領域分割用線分Indexを取得
            NearWorkDivideLineIndex = -1
            Dim NearLineIntersectPoint As New SdoPoint()
            ' A candidate must span InnerX, reach at or beyond InnerY, still have an unused
            ' endpoint and actually cross the ray; the crossing with the smallest Y, the nearest
            ' one toward larger Y, is kept.
            For divideIndex As Integer = 0 To workLines.Count - 1
                Dim divideLine As SdoRegionDivideLine = workLines.Item(divideIndex)
                If (InnerX >= divideLine(0).X AndAlso InnerX <= divideLine(1).X) OrElse _
                    (InnerX >= divideLine(1).X AndAlso InnerX <= divideLine(0).X) Then
                    If (InnerY <= divideLine(0).Y OrElse _
                        InnerY <= divideLine(1).Y _
                    ) Then
                        If Not divideLine.Invalid(0) OrElse _
                           Not divideLine.Invalid(1) Then
                            Dim IntersectPoint As New SdoPoint()
                            If SdoTools.GetLineIntersectPoint(p0, p1, divideLine.Point(0), divideLine.Point(1), IntersectPoint) Then
                                If IntersectPoint.Y < NearLineIntersectPoint.Y OrElse NearWorkDivideLineIndex = -1 Then
                                    NearLineIntersectPoint = IntersectPoint
                                    NearWorkDivideLineIndex = divideIndex
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            If NearWorkDivideLineIndex < 0 Then
                Exit Do
            Else
                '領域を形成する座標リスト作成
                If FindRegionVertexes(workLines, lineVertexIndexes, NearWorkDivideLineIndex, regionLines) Then
                    ' Loop areas are signed: within plus or minus 1e-8 a loop is degenerate and
                    ' emptied, a positive area is tested as the outer outline and a negative one
                    ' is treated as a child loop.
                    Dim regionAreas(1) As Double
                    Dim workAreaIndex As Integer

                    'それぞれの領域面積を計算
                    For workAreaIndex = 0 To 1
                        If regionLines.Item(workAreaIndex).Count > 0 Then
                            regionAreas(workAreaIndex) = SdoTools.GetPolygonArea(regionLines.Item(workAreaIndex))
                            If regionAreas(workAreaIndex) > -1.0E-08 AndAlso regionAreas(workAreaIndex) < 1.0E-08 Then
                                regionLines.Item(workAreaIndex).Clear()
                            End If
                        End If
                    Next

                    ' Both loops degenerate means nothing more can be traced from this ray, so the
                    ' search stops.
                    If regionLines.Item(0).Count = 0 AndAlso regionLines.Item(1).Count = 0 Then
                        Exit Do
                    End If

                    '指定点を含む領域を外枠とする
                    For workAreaIndex = 0 To 1
                        If regionLines.Item(workAreaIndex).Count > 0 _
                        AndAlso regionAreas(workAreaIndex) > 0 _
                        AndAlso SdoTools.PointInPolygon(regionLines.Item(workAreaIndex), InnerX, InnerY) Then
                            vertexes.Import(regionLines.Item(workAreaIndex))
                            Exit For
                        End If
                    Next

                    ' A For loop that ends normally leaves workAreaIndex at 2, so a value of 1 or
                    ' less means Exit For was reached.
                    If workAreaIndex <= 1 Then
                        '外枠を発見
                        Exit Do
                    End If

                    For workAreaIndex = 0 To 1
                        If regionLines.Item(workAreaIndex).Count > 0 _
                        AndAlso regionAreas(workAreaIndex) < 0 Then
                            Exit For
                        End If
                    Next

                    If workAreaIndex <= 1 Then
                        '他方の配列に逆順の周を生成
                        Dim notEmptyWorkIndex As Integer = 0
                        Dim copyLineIndex As Integer = 0
                        If workAreaIndex = 0 Then
                            notEmptyWorkIndex = 1
                        Else
                            notEmptyWorkIndex = 0
                        End If
                        regionLines.Item(notEmptyWorkIndex).Import(regionLines.Item(workAreaIndex))
                        copyLineIndex = regionLines.Item(notEmptyWorkIndex).Count - 1
                        For iLine As Integer = 0 To regionLines.Item(notEmptyWorkIndex).Count - 1
                            regionLines.Item(notEmptyWorkIndex).Item(iLine) = regionLines.Item(workAreaIndex).Item(copyLineIndex)
                            copyLineIndex = copyLineIndex - 1
                        Next

                        '小領域が既存の小領域の外枠に含まれるかを判定
                        Dim ChildAreaIndex As Integer
                        ' A new child whose first vertex lies inside an existing child's outline
                        ' is nested in it and is not added.
                        For ChildAreaIndex = 0 To vertexesChildCount - 1
                            If SdoTools.PointInPolygon(childOuterVertexes(ChildAreaIndex), regionLines.Item(workAreaIndex).Item(0).X, regionLines.Item(workAreaIndex).Item(0).Y) Then
                                Exit For
                            End If
                        Next
                        If ChildAreaIndex > vertexesChildCount - 1 Then
                            '新しい領域に含まれる既存の小領域を削除
                            For ChildAreaIndex = vertexesChildCount - 1 To 0 Step -1
                                If SdoTools.PointInPolygon(regionLines.Item(notEmptyWorkIndex), vertexesChilds(ChildAreaIndex).Item(0).X, vertexesChilds(ChildAreaIndex).Item(0).Y) Then
                                    For moveIndex As Integer = ChildAreaIndex To vertexesChildCount - 2
                                        vertexesChilds(moveIndex).Import(vertexesChilds(moveIndex + 1))
                                        childOuterVertexes(moveIndex).Import(childOuterVertexes(moveIndex + 1))
                                    Next
                                    vertexesChildCount = vertexesChildCount - 1
                                End If
                            Next

                            '(小頂点配列の大きさを変更)
                            ReDim Preserve vertexesChilds(vertexesChildCount)
                            ReDim Preserve childOuterVertexes(vertexesChildCount)

                            '小頂点配列の追加
                            vertexesChilds(vertexesChildCount) = New SdoPointCollection()
                            vertexesChilds(vertexesChildCount).Import(regionLines.Item(workAreaIndex))

                            '小領域の外枠頂点配列の追加
                            childOuterVertexes(vertexesChildCount) = New SdoPointCollection()
                            childOuterVertexes(vertexesChildCount).Import(regionLines.Item(notEmptyWorkIndex))

                            '小領域のカウンタをインクリメント
                            vertexesChildCount = vertexesChildCount + 1
                        End If
                    End If
                End If
            End If
        Loop

        '外枠が無い場合
        If vertexes.Count = 0 Then
            Return False
        End If

        '選択頂点座標のRectangle範囲を計算
        Dim RectBase As New SdoRectRegion()
        ' The box starts at vertex 0, so ElseIf is enough: no later coordinate can be both below
        ' the minimum and above the maximum.
        RectBase.X1 = vertexes.Item(0).X
        RectBase.Y1 = vertexes.Item(0).Y
        RectBase.X2 = vertexes.Item(0).X
        RectBase.Y2 = vertexes.Item(0).Y
        For iReg As Integer = 1 To vertexes.Count - 1
            With vertexes.Item(iReg)
                If .X < RectBase.X1 Then
                    RectBase.X1 = .X
                ElseIf .X > RectBase.X2 Then
                    RectBase.X2 = .X
                End If
                If .Y < RectBase.Y1 Then
                    RectBase.Y1 = .Y
                ElseIf .Y > RectBase.Y2 Then
                    RectBase.Y2 = .Y
                End If
            End With
        Next

        ' Second phase: segments with an unused endpoint and both endpoints inside the outline's
        ' box are checked against every outline edge, starting with the closing edge from the last
        ' vertex to the first.
        For i As Integer = 0 To workLines.Count - 1
            Dim BaseLine As SdoRegionDivideLine = workLines.Item(i)

            '線分は無効ではない
            If Not BaseLine.Invalid(0) OrElse _
            Not BaseLine.Invalid(1) Then
                If SdoTools.PointInRect(RectBase, BaseLine.Point(0).X, BaseLine.Point(0).Y) AndAlso _
                SdoTools.PointInRect(RectBase, BaseLine.Point(1).X, BaseLine.Point(1).Y) Then
                    Dim region_point_index0 As Integer = vertexes.Count - 1
                    Dim region_point_index1 As Integer
                    For region_point_index1 = 0 To vertexes.Count - 1
                        If SdoTools.LineContactLine(vertexes.Item(region_point_index0), vertexes.Item(region_point_index1), BaseLine.Point(0), BaseLine.Point(1)) Then
                            Exit For
                        End If
                        region_point_index0 = region_point_index1
                    Next

                    '外枠に接しない線分が外枠の内側にある
                    If region_point_index1 > vertexes.Count - 1 Then
                        If SdoTools.PointInPolygon(vertexes, BaseLine.Point(0).X, BaseLine.Point(0).Y) Then
                            '領域を形成する座標リスト作成
                            If FindRegionVertexes(workLines, lineVertexIndexes, i, regionLines) Then
                                Dim regionAreas(1) As Double
                                Dim workAreaIndex As Integer


                                For workAreaIndex = 0 To 1
                                    If regionLines.Item(workAreaIndex).Count > 0 Then
                                        regionAreas(workAreaIndex) = SdoTools.GetPolygonArea(regionLines.Item(workAreaIndex))
                                        If regionAreas(workAreaIndex) > -1.0E-08 AndAlso regionAreas(workAreaIndex) < 1.0E-08 Then
                                            regionLines.Item(workAreaIndex).Clear()
                                        End If
                                    End If
                                Next


                                For workAreaIndex = 0 To 1
                                    If regionLines.Item(workAreaIndex).Count > 0 AndAlso regionAreas(workAreaIndex) < 0 Then
                                        Exit For
                                    End If
                                Next

                                If workAreaIndex <= 1 Then
                                    Dim notEmptyWorkIndex As Integer = 0
                                    Dim copyLineIndex As Integer = 0
                                    If workAreaIndex = 0 Then
                                        notEmptyWorkIndex = 1
                                    Else
                                        notEmptyWorkIndex = 0
                                    End If
                                    regionLines.Item(notEmptyWorkIndex).Import(regionLines.Item(workAreaIndex))
                                    copyLineIndex = regionLines.Item(notEmptyWorkIndex).Count - 1

                                    For iLine As Integer = 0 To regionLines.Item(notEmptyWorkIndex).Count - 1
                                        regionLines.Item(notEmptyWorkIndex).Item(iLine) = regionLines.Item(workAreaIndex).Item(copyLineIndex)
                                        copyLineIndex = copyLineIndex - 1
                                    Next

                                    '小領域が既存の小領域の外枠に含まれるかを判定
                                    Dim ChildAreaIndex As Integer
                                    For ChildAreaIndex = 0 To vertexesChildCount - 1
                                        If SdoTools.PointInPolygon(childOuterVertexes(ChildAreaIndex), regionLines.Item(workAreaIndex).Item(0).X, regionLines.Item(workAreaIndex).Item(0).Y) Then
                                            Exit For
                                        End If
                                    Next

                                    If ChildAreaIndex > vertexesChildCount - 1 Then
                                        For ChildAreaIndex = vertexesChildCount - 1 To 0 Step -1
                                            If SdoTools.PointInPolygon(regionLines.Item(notEmptyWorkIndex), vertexesChilds(ChildAreaIndex).Item(0).X, vertexesChilds(ChildAreaIndex).Item(0).Y) Then
                                                For moveIndex As Integer = ChildAreaIndex To vertexesChildCount - 2
                                                    vertexesChilds(moveIndex).Import(vertexesChilds(moveIndex + 1))
                                                    childOuterVertexes(moveIndex).Import(childOuterVertexes(moveIndex + 1))
                                                Next
                                                vertexesChildCount = vertexesChildCount - 1
                                            End If
                                        Next


                                        '(小頂点配列の大きさを変更)
                                        ReDim Preserve vertexesChilds(vertexesChildCount)
                                        ReDim Preserve childOuterVertexes(vertexesChildCount)


                                        '小頂点配列の追加
                                        vertexesChilds(vertexesChildCount) = New SdoPointCollection()
                                        vertexesChilds(vertexesChildCount).Import(regionLines.Item(workAreaIndex))

                                        '小領域の外枠頂点配列の追加
                                        childOuterVertexes(vertexesChildCount) = New SdoPointCollection()
                                        childOuterVertexes(vertexesChildCount).Import(regionLines.Item(notEmptyWorkIndex))

                                        '小領域のカウンタをインクリメント
                                        vertexesChildCount = vertexesChildCount + 1
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' True once an outer outline exists, however many child loops were found.
        Return True
    End Function

    ''' <summary>
    ''' Traces up to two loops from one segment, one from each unused endpoint: slot 1 starts at
    ''' endpoint 1 heading to endpoint 0, slot 0 the reverse. At each vertex it turns onto the
    ''' meeting segment with the largest angle measured from the direction back along the incoming
    ''' segment, wrapped into 0 to 2π, and stops when the chosen segment was already left from this
    ''' vertex. Repeated out-and-back vertices are then removed.
    ''' </summary>
    Private Shared Function FindRegionVertexes( _
        ByVal workLineList As List(Of SdoRegionDivideLine), _
        ByVal sortLineIndexes As List(Of SdoRegionDivideLinePosition), _
        ByVal startWorkLineIndex As Integer, _
        ByVal vertexList As List(Of SdoPointCollection) _
    ) As Boolean
        '(初期化)
        vertexList.Clear()
        vertexList.Add(New SdoPointCollection())
        vertexList.Add(New SdoPointCollection())

        Dim workPolygonIndex As Integer
        For workPolygonIndex = 1 To 0 Step -1
            '始点の端点が無効になっていない
            If Not workLineList.Item(startWorkLineIndex).Invalid(workPolygonIndex) Then
                Dim vertexBase As SdoPoint = workLineList.Item(startWorkLineIndex).Point(workPolygonIndex) '始まり
                Dim workBaseLine As SdoRegionDivideLine = workLineList.Item(startWorkLineIndex)
                Dim workNextPointIndex As Integer = If(workPolygonIndex = 0, 1, 0) '行き先

                '求める領域座標
                Dim regionVertex As New SdoPointCollection(1024)

                '始点の登録
                regionVertex.Add(vertexBase)

                Dim nearVertex As SdoPoint = vertexBase
                Dim BaseLineAngle As Double


                Do
                    '通過した端点を無効にする
                    If workNextPointIndex = 0 Then
                        workBaseLine.Invalid(1) = True
                    Else
                        workBaseLine.Invalid(0) = True
                    End If

                    '追加
                    Dim nextVertex As SdoPoint = workBaseLine.Point(workNextPointIndex)
                    regionVertex.Add(nextVertex)

                    ' The angle is from the new vertex back to the previous one, and every
                    ' candidate's turn is measured relative to it.
                    BaseLineAngle = SdoTools.GetLineAngle(nextVertex, nearVertex)

                    nearVertex = nextVertex

                    '領域形成としての次の候補点を選択
                    Dim previousLine As SdoRegionDivideLine = workBaseLine
                    workBaseLine = Nothing
                    'x が等しい点群をまず抽出
                    Dim intMaxSortLinesIndex As Integer = sortLineIndexes.Count - 1
                    Dim matchLineSortLinesIndex As Integer = 0
                    Dim intCurrentLineIndex As Integer = 0
                    Do While intMaxSortLinesIndex >= matchLineSortLinesIndex
                        ' Binary search over the sorted positions with IdenticalPointValue as
                        ' equality; it lands on some entry with matching X, and the walk after it
                        ' moves left to the first such entry.
                        intCurrentLineIndex = Int((matchLineSortLinesIndex + intMaxSortLinesIndex) \ 2)
                        Dim currentPoint As New SdoPoint()
                        currentPoint.X = sortLineIndexes.Item(intCurrentLineIndex).Point.X
                        If SdoPoint.IdenticalPointValue(currentPoint.X, nearVertex.X) Then
                            Exit Do
                        Else
                            If currentPoint.X < nearVertex.X Then
                                matchLineSortLinesIndex = intCurrentLineIndex + 1
                            Else
                                intMaxSortLinesIndex = intCurrentLineIndex - 1
                            End If
                        End If
                    Loop

                    ' No endpoint with this X ends the trace with the vertices collected so far.
                    If intMaxSortLinesIndex < matchLineSortLinesIndex Then
                        'X座標が等しい点が発見できない時異常終了(正常にはなり得ないが)
                        Exit Do
                    End If

                    intMaxSortLinesIndex = intCurrentLineIndex - 1
                    Do While intMaxSortLinesIndex >= 0
                        Dim currentPoint As New SdoPoint()
                        currentPoint.X = sortLineIndexes.Item(intMaxSortLinesIndex).Point.X
                        If Not SdoPoint.IdenticalPointValue(currentPoint.X, nearVertex.X) Then
                            Exit Do
                        End If
                        intMaxSortLinesIndex = intMaxSortLinesIndex - 1
                    Loop

                    '構成線の候補抽出
                    Dim maxLength As Double = 0
                    ' Scans forward from the first entry with matching X; entries with the same X
                    ' but another Y are passed over, and the scan ends at the first entry whose X
                    ' differs, which is tested by comparing with Y made equal.
                    For intSortLinesIndex As Integer = intMaxSortLinesIndex + 1 To sortLineIndexes.Count - 1
                        Dim baseLine As SdoRegionDivideLine = sortLineIndexes.Item(intSortLinesIndex).DivideLine
                        Dim baseLineIndex As Integer = sortLineIndexes.Item(intSortLinesIndex).PointIndex
                        Dim point As SdoPoint = baseLine.Point(baseLineIndex)

                        If point.Identical(nearVertex) Then
                            If baseLineIndex = 0 Then
                                baseLineIndex = 1
                            Else
                                baseLineIndex = 0
                            End If

                            Dim length As Double = 0
                            ' The incoming segment scores 0, so it is chosen only when nothing
                            ' else meets the vertex, which lets a dead end be walked back along.
                            If baseLine Is previousLine Then
                                length = 0
                            Else
                                Dim destPoint As SdoPoint = baseLine.Point(baseLineIndex)
                                length = SdoTools.GetLineAngle(nearVertex, destPoint) - BaseLineAngle
                                If length < 0 Then
                                    length = length + Math.PI * 2
                                End If
                            End If
                            If length > maxLength OrElse workBaseLine Is Nothing Then
                                maxLength = length
                                workBaseLine = baseLine
                                workNextPointIndex = baseLineIndex
                            End If
                        Else
                            point.Y = nearVertex.Y
                            If Not point.Identical(nearVertex) Then
                                Exit For
                            End If
                        End If
                    Next


                    ' The chosen segment's end at this vertex already marked as used means the
                    ' path has closed on itself, so tracing stops.
                    If Not workBaseLine Is Nothing AndAlso workBaseLine.Invalid( _
                        If(workNextPointIndex = 0, 1, 0) _
                    ) Then
                        '既に通過した線分なので終了
                        workBaseLine = Nothing
                    End If
                Loop While Not workBaseLine Is Nothing

                '終点の削除
                regionVertex.Remove(regionVertex.Count - 1)

                ' matchWork has one character per vertex: a space for a live vertex and * for a
                ' removed one, with indices found through InStr on spaces and wrapping to the
                ' start. When a vertex equals the live vertex two steps ahead, the one between and
                ' the repeat are marked and the scan restarts. Example: P, Q, R, Q, S becomes P,
                ' Q, S. The scan stops when the wrap returns to the start, meaning fewer than
                ' three vertices are live.
                If regionVertex.Count >= 3 Then
                    Dim matchWork As String = Space(regionVertex.Count)
                    Dim instrStart As Integer = 0
                    Do
                        instrStart = InStr(1 + instrStart, matchWork, " ") - 1
                        If instrStart < 0 Then
                            Exit Do
                        End If
                        Dim Offset1 As Integer = InStr(1 + instrStart + 1, matchWork, " ") - 1
                        If Offset1 < 0 Then
                            Offset1 = InStr(1, matchWork, " ") - 1
                            If Offset1 = instrStart Then
                                Exit Do
                            End If
                        End If

                        Offset1 = InStr(1 + Offset1 + 1, matchWork, " ") - 1
                        If Offset1 < 0 Then
                            Offset1 = InStr(1, matchWork, " ") - 1
                            If Offset1 = instrStart Then
                                Exit Do
                            End If
                        End If

                        If regionVertex.Item(instrStart).Identical(regionVertex.Item(Offset1)) Then
                            Dim Offset2 As Integer = InStr(1 + instrStart + 1, matchWork, " ") - 1
                            If Offset2 < 0 Then
                                Offset2 = InStr(1, matchWork, " ") - 1
                            End If
                            Mid(matchWork, 1 + Offset2) = "*"
                            Mid(matchWork, 1 + Offset1) = "*"
                            instrStart = -1
                        End If
                        instrStart = instrStart + 1
                    Loop

                    '領域を構成する点配列を作成
                    If Len(LTrim(matchWork)) = 0 Then
                        '交点なし
                        vertexList.Item(workPolygonIndex).Import(regionVertex)
                    ElseIf InStr(matchWork, " ") <> 0 Then
                        With vertexList.Item(workPolygonIndex)
                            .Clear(regionVertex.Count)
                            For cpyIdx As Integer = 0 To regionVertex.Count - 1
                                If Mid(matchWork, 1 + cpyIdx, 1) = " " Then
                                    .Add(regionVertex.Item(cpyIdx))
                                End If
                            Next
                            If .Count < 3 Then
                                .Clear()
                            End If
                        End With
                    End If
                End If
            End If
        Next

        ' True when either direction produced a loop.
        Return vertexList.Item(0).Count > 0 OrElse vertexList.Item(1).Count > 0
    End Function
    ''' <summary>
    ''' 指定範囲に接続点を持つ図形を検索する。
    ''' </summary>
    ''' <param name="searchRect">検索範囲を表すSdoRectRegionオブジェクト</param>
    ''' <returns>接続する図形</returns>
    '検索して見つかった最初のオブジェクトを返す｡
    Public Function SearchConnectPointShape(ByRef searchRect As SdoRectRegion) As SdoShape
        ' Checks function-point shapes in key-list order and returns the first whose topmost
        ' ancestor's Search hits the rectangle; the listed shape is returned, not its TopMost, and
        ' keys no longer in the collection are skipped.
        Dim hitShape As SdoShape = Nothing
        For Each hitShapeKey As Integer In Me._functionPointShapeKeys
            If Me.Contains(hitShapeKey) Then
                Dim targetShape As SdoShape = Me.Item(hitShapeKey)
                If targetShape.TopMost.Search(searchRect, True) Then
                    hitShape = targetShape
                    Exit For
                End If
            End If
        Next
        Return hitShape
    End Function
    ''' <summary>
    ''' 機能点の検索を行います
    ''' </summary>
    ''' <param name="searchPoint">検索点座標</param>
    ''' <param name="searchRect">検索範囲</param>
    ''' <param name="searchPointType">検索する機能点の種類</param>
    ''' <param name="nonSearchShapes">検索対象外の図形</param>
    ''' <param name="foundShape">見つかった図形オブジェクト</param>
    ''' <param name="foundPointIndex">見つかった機能点インデックス</param>
    ''' <param name="foundPoint">見つかった機能点座標</param>
    ''' <returns>見つかった場合True 見つからない場合Falseを返します。</returns>
    Friend Function SearchFunctionPoint( _
        ByRef searchPoint As SdoPoint, _
        ByRef searchRect As SdoRectRegion, _
        ByVal searchPointType As SdoFunctionPointTypes, _
        ByVal nonSearchShapes As SdoSearchPointDatas.NonSearchShapeCollection, _
        ByRef foundShape As SdoShape, _
        ByRef foundPointIndex As Integer, _
        ByRef foundPoint As SdoPoint _
    ) As Boolean

        ' Keeps the nearest function point over this page's shapes and then over linked pages;
        ' because the comparison is strictly less, the first candidate wins a tie. A hit on a
        ' linked page reports only the point, with foundShape Nothing and foundPointIndex -1.
        Dim searchOk As Boolean = False

        foundShape = Nothing
        foundPoint = New SdoPoint
        foundPointIndex = -1

        Dim minLength As Double = Double.MaxValue
        For i As Integer = 0 To _functionPointShapeKeys.Count - 1
            Dim functionPointKey As Integer = _functionPointShapeKeys(i)
            '_functionPointShapeKeys には TopMost,子図形、割り付け前図形が含まれるので存在しないキーのケースは存在する。
            If Contains(functionPointKey) Then
                Dim functionPointShape As SdoShape = Item(functionPointKey)
                If nonSearchShapes.Contains(functionPointShape) Then
                    Continue For
                End If
                Dim locationPointIndex As Integer = -1
                Dim locationPoint As New SdoPoint
                Dim locationLength As Double = 0
                If functionPointShape.SearchFunctionPoint( _
                        searchPoint, _
                        searchRect, _
                        searchPointType, _
                        False, _
                        False, _
                        locationPointIndex, _
                        locationPoint, _
                        locationLength _
                    ) AndAlso locationLength < minLength _
                Then
                    foundShape = functionPointShape
                    foundPointIndex = locationPointIndex
                    foundPoint = locationPoint
                    minLength = locationLength
                    searchOk = True
                End If
            End If
        Next
        '図形領域外にスナップ先がある場合を考慮
        If _page IsNot Nothing AndAlso _page.ConnectPointLinkPages IsNot Nothing Then
            ' When both pages have a starting point, the linked page is probed shifted by the
            ' difference of the two: this page's at (10,10) and the link's at (30,5) give offset
            ' (20,-5), so searching (1,1) here probes (21,-4) there.
            Dim thisStartingPoint As Boolean = Me.IsStartingPoint()
            Dim thisStartingPointLocation As SdoPoint = Me.StartingPoint

            For Each linkedPage As SdoPage In _page.ConnectPointLinkPages
                ' The page itself is skipped if it appears in its own link list.
                If linkedPage IsNot _page Then
                    Dim linkFunctionShapes As SdoShapeCollection = linkedPage.Shapes
                    Dim linkFunctionPointShapeKeys As SdoShapeKeyList = linkFunctionShapes.FunctionPointShapeKeys
                    Dim offsetX As Double = 0
                    Dim offsetY As Double = 0
                    If thisStartingPoint AndAlso linkFunctionShapes.IsStartingPoint Then
                        Dim linkStartingPointLocation As SdoPoint = linkFunctionShapes.StartingPoint
                        If Not linkStartingPointLocation.Identical(thisStartingPointLocation) Then
                            offsetX = linkStartingPointLocation.X - thisStartingPointLocation.X
                            offsetY = linkStartingPointLocation.Y - thisStartingPointLocation.Y
                        End If
                    End If

                    Dim searchPointLink As New SdoPoint(searchPoint.X + offsetX, searchPoint.Y + offsetY)
                    Dim searchRectLink As New SdoRectRegion(searchRect.X1 + offsetX, searchRect.Y1 + offsetY, searchRect.X2 + offsetX, searchRect.Y2 + offsetY)
                    For i As Integer = 0 To linkFunctionPointShapeKeys.Count - 1
                        Dim functionPointKey As Integer = linkFunctionPointShapeKeys(i)
                        If linkFunctionShapes.Contains(functionPointKey) Then
                            Dim functionPointShape As SdoShape = linkFunctionShapes.Item(functionPointKey)

                            If nonSearchShapes.Contains(functionPointShape) Then
                                Continue For
                            End If

                            Dim locationPoint As New SdoPoint
                            Dim locationLength As Double = 0
                            ' Each linked shape is first tried at the untranslated search point
                            ' with both flags True; only if that fails is it tried at the shifted
                            ' point with the second flag False, and that hit is moved back by the
                            ' offset into this page's coordinates.
                            If functionPointShape.SearchFunctionPoint( _
                                    searchPoint, _
                                    searchRect, _
                                    searchPointType, _
                                    True, _
                                    True, _
                                    -1, _
                                    locationPoint, _
                                    locationLength _
                                ) Then
                                If locationLength < minLength Then
                                    foundShape = Nothing 'ページリンク先の図形は指定しない
                                    foundPointIndex = -1
                                    foundPoint = locationPoint
                                    minLength = locationLength
                                    searchOk = True
                                End If
                            Else
                                If functionPointShape.SearchFunctionPoint( _
                                        searchPointLink, _
                                        searchRectLink, _
                                        searchPointType, _
                                        True, _
                                        False, _
                                        -1, _
                                        locationPoint, _
                                        locationLength _
                                    ) AndAlso locationLength < minLength Then
                                    '(戻り値を検索点の座標系に戻す)
                                    locationPoint.Offset(-offsetX, -offsetY)

                                    foundShape = Nothing
                                    foundPointIndex = -1
                                    foundPoint = locationPoint
                                    minLength = locationLength
                                    searchOk = True
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If
        Return searchOk
    End Function
    Friend Function SearchRightAngleNearConnectPoint( _
        ByRef searchPoint As SdoPoint, _
        ByRef searchRect As SdoRectRegion, _
        ByVal nonSearchShapes As SdoSearchPointDatas.NonSearchShapeCollection, _
        ByRef foundPoint As SdoPoint, _
        ByRef foundPoints As List(Of SdoPoint) _
    ) As Boolean
        ' For X and for Y separately, keeps every candidate point at the smallest distance
        ' reported: a strictly smaller distance replaces the list and an equal one appends, so
        ' ties across shapes and pages are all kept.
        Dim retX As New List(Of SdoPoint)
        Dim minDistanceX As Double = Double.MaxValue
        Dim retY As New List(Of SdoPoint)
        Dim minDistanceY As Double = Double.MaxValue

        For i As Integer = 0 To _functionPointShapeKeys.Count - 1
            Dim functionPointKey As Integer = _functionPointShapeKeys(i)
            '_functionPointShapeKeys には TopMost,子図形、割り付け前図形が含まれるので存在しないキーのケースは存在する。
            If Contains(functionPointKey) Then
                Dim functionPointShape As SdoShape = Item(functionPointKey)

                If nonSearchShapes.Contains(functionPointShape) Then
                    Continue For
                End If

                Dim retXLocal As New List(Of SdoPoint)
                Dim minDistanceXLocal As Double = 0.0
                Dim retYLocal As New List(Of SdoPoint)
                Dim minDistanceYLocal As Double = 0.0

                If functionPointShape.SearchRightAngleNearConnectPoint( _
                        searchPoint, _
                        searchRect, _
                        False, _
                        False, _
                        retXLocal, minDistanceXLocal, _
                        retYLocal, minDistanceYLocal _
                    ) Then
                    If minDistanceXLocal < minDistanceX Then
                        retX.Clear()
                        retX.AddRange(retXLocal)
                        minDistanceX = minDistanceXLocal
                    ElseIf minDistanceXLocal = minDistanceX Then
                        retX.AddRange(retXLocal)
                    End If
                    If minDistanceYLocal < minDistanceY Then
                        retY.Clear()
                        retY.AddRange(retYLocal)
                        minDistanceY = minDistanceYLocal
                    ElseIf minDistanceYLocal = minDistanceY Then
                        retY.AddRange(retYLocal)
                    End If
                End If
            End If
        Next
        '図形領域外にスナップ先がある場合を考慮
        If _page IsNot Nothing AndAlso _page.ConnectPointLinkPages IsNot Nothing Then
            Dim thisStartingPoint As Boolean = Me.IsStartingPoint()
            Dim thisStartingPointLocation As SdoPoint = Me.StartingPoint

            For Each linkedPage As SdoPage In _page.ConnectPointLinkPages
                If linkedPage IsNot _page Then
                    Dim linkFunctionShapes As SdoShapeCollection = linkedPage.Shapes
                    Dim linkFunctionPointShapeKeys As SdoShapeKeyList = linkFunctionShapes.FunctionPointShapeKeys
                    Dim offsetX As Double = 0
                    Dim offsetY As Double = 0
                    If thisStartingPoint AndAlso linkFunctionShapes.IsStartingPoint Then
                        Dim linkStartingPointLocation As SdoPoint = linkFunctionShapes.StartingPoint
                        If Not linkStartingPointLocation.Identical(thisStartingPointLocation) Then
                            offsetX = linkStartingPointLocation.X - thisStartingPointLocation.X
                            offsetY = linkStartingPointLocation.Y - thisStartingPointLocation.Y
                        End If
                    End If

                    Dim searchPointLink As New SdoPoint(searchPoint.X + offsetX, searchPoint.Y + offsetY)
                    Dim searchRectLink As New SdoRectRegion(searchRect.X1 + offsetX, searchRect.Y1 + offsetY, searchRect.X2 + offsetX, searchRect.Y2 + offsetY)
                    For i As Integer = 0 To linkFunctionPointShapeKeys.Count - 1
                        Dim functionPointKey As Integer = linkFunctionPointShapeKeys(i)
                        If linkFunctionShapes.Contains(functionPointKey) Then
                            Dim functionPointShape As SdoShape = linkFunctionShapes.Item(functionPointKey)


                            If nonSearchShapes.Contains(functionPointShape) Then
                                Continue For
                            End If

                            Dim retXLocal As New List(Of SdoPoint)
                            Dim minDistanceXLocal As Double = 0.0
                            Dim retYLocal As New List(Of SdoPoint)
                            Dim minDistanceYLocal As Double = 0.0

                            If functionPointShape.SearchRightAngleNearConnectPoint( _
                                    searchPoint, _
                                    searchRect, _
                                    True, _
                                    True, _
                                    retXLocal, minDistanceXLocal, _
                                    retYLocal, minDistanceYLocal _
                                ) Then 'ページリンク同士の接続は図形内のXY軸付近へのスナップの為、ページリンク位置を配慮する必要はない
                                If minDistanceXLocal < minDistanceX Then
                                    retX.Clear()
                                    retX.AddRange(retXLocal)
                                    minDistanceX = minDistanceXLocal
                                ElseIf minDistanceXLocal = minDistanceX Then
                                    retX.AddRange(retXLocal)
                                End If
                                If minDistanceYLocal < minDistanceY Then
                                    retY.Clear()
                                    retY.AddRange(retYLocal)
                                    minDistanceY = minDistanceYLocal
                                ElseIf minDistanceYLocal = minDistanceY Then
                                    retY.AddRange(retYLocal)
                                End If
                            ElseIf functionPointShape.SearchRightAngleNearConnectPoint( _
                                    searchPointLink, _
                                    searchRectLink, _
                                    True, _
                                    False, _
                                    retXLocal, minDistanceXLocal, _
                                    retYLocal, minDistanceYLocal _
                                ) Then
                                ' Points from the shifted search are moved back into this page's
                                ' coordinates before the distance comparison.
                                For j As Integer = 0 To retXLocal.Count - 1
                                    retXLocal(j) = New SdoPoint(retXLocal(j).X - offsetX, retXLocal(j).Y - offsetY)
                                Next
                                For j As Integer = 0 To retYLocal.Count - 1
                                    retYLocal(j) = New SdoPoint(retYLocal(j).X - offsetX, retYLocal(j).Y - offsetY)
                                Next
                                If minDistanceXLocal < minDistanceX Then
                                    retX.Clear()
                                    retX.AddRange(retXLocal)
                                    minDistanceX = minDistanceXLocal
                                ElseIf minDistanceXLocal = minDistanceX Then
                                    retX.AddRange(retXLocal)
                                End If
                                If minDistanceYLocal < minDistanceY Then
                                    retY.Clear()
                                    retY.AddRange(retYLocal)
                                    minDistanceY = minDistanceYLocal
                                ElseIf minDistanceYLocal = minDistanceY Then
                                    retY.AddRange(retYLocal)
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If

        ' foundPoint starts at the search point and takes X from the first X candidate and Y from
        ' the first Y candidate independently, so it can snap on one axis only. Example: search
        ' (5,5) with best X candidate (3,9) and no Y candidate gives (3,5).
        foundPoint = searchPoint
        If foundPoints Is Nothing Then
            foundPoints = New List(Of SdoPoint)
        Else
            foundPoints.Clear()
        End If
        If retX.Count <> 0 Then
            foundPoint.X = retX(0).X
            foundPoints.AddRange(retX)
        End If
        If retY.Count <> 0 Then
            foundPoint.Y = retY(0).Y
            foundPoints.AddRange(retY)
        End If
        ' When nothing was found foundPoints becomes Nothing, even if the caller passed a list in,
        ' and the result is False.
        If foundPoints.Count = 0 Then
            foundPoints = Nothing
        End If
        If foundPoints Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' アイテムの数を返します。
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return _items.Count
        End Get
    End Property
    ''' <summary>
    ''' ページの起動点の初期図形を持つかを返します。
    ''' </summary>
    Public Function IsStartingPoint() As Boolean
        ' Depends only on the key list being non-empty; StartingPoint reads the first entry of
        ' that same list.
        If _startingPointShapeKeys.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' ページの起動点を返します。
    ''' </summary>
    Public ReadOnly Property StartingPoint() As SdoPoint
        Get
            ' Uses the Center of the first listed key's shape; with no key it returns (0,0), so
            ' IsStartingPoint is needed to tell an empty list from a real origin, as the search
            ' methods do. Me(key) throws if that key is not in the collection.
            Dim p As New SdoPoint(0, 0)
            If _startingPointShapeKeys.Count <> 0 Then
                Dim key As Integer = _startingPointShapeKeys(0)
                p = Me(key).Center
            End If
            Return p
        End Get
    End Property
    ''' <summary>
    ''' ページの起動点を含む図形のShapeKeyを返します。
    ''' </summary>
    Public ReadOnly Property StartingPointShapeKeys() As SdoShapeKeyList
        Get
            ' Returns the live list rather than a copy, so callers that add or remove keys change
            ' this collection's state.
            Return _startingPointShapeKeys
        End Get
    End Property
    ''' <summary>
    ''' 機能点を含む図形の ShapeKey を返します。
    ''' </summary>
    Public ReadOnly Property FunctionPointShapeKeys() As SdoShapeKeyList
        Get
            ' Also the live list; search and drawing code skip keys in it that are no longer in
            ' the collection.
            Return _functionPointShapeKeys
        End Get
    End Property
    ''' <summary>
    ''' 線端接続情報を有する図形の ShapeKey を返します。
    ''' </summary>
    Public ReadOnly Property LineTipConnectionInfoShapeKeys() As SdoShapeKeyList
        Get
            Return _lineTipConnectionInfoShapeKeys
        End Get
    End Property
    ''' <summary>
    ''' 最初の図形を返します。
    ''' </summary>
    Public Function First() As SdoShape
        Dim item As SdoShape = Nothing
        ' The first node is drawn first, so this is the bottom-most shape; Nothing when empty.
        If _items.First IsNot Nothing Then
            item = _items.First.Value
        End If
        Return item
    End Function
    ''' <summary>
    ''' 最後の図形を返します。
    ''' </summary>
    Public Function Last() As SdoShape
        Dim item As SdoShape = Nothing
        ' The last node is drawn last and hit-tested first, so this is the topmost shape; Nothing
        ' when empty.
        If _items.Last IsNot Nothing Then
            item = _items.Last.Value
        End If
        Return item
    End Function

    ''' <summary>
    ''' 次の図形を返します。
    ''' </summary>
    ''' <param name="item">次の図形を探したいSdoShapeクラスのアイテム</param>
    Public Function [Next](ByVal item As SdoShape) As SdoShape
        Dim nextItem As SdoShape = Nothing
        ' Throws KeyNotFoundException if item is not in this collection; returns Nothing at the
        ' top.
        If _keyItems.Item(item.Key).Next IsNot Nothing Then
            nextItem = _keyItems.Item(item.Key).Next.Value
        End If
        Return nextItem
    End Function
    ''' <summary>
    ''' 前の図形を返します。
    ''' </summary>
    ''' <param name="item">前の図形を探したいSdoShapeクラスのアイテム</param>
    Public Function Previous(ByVal item As SdoShape) As SdoShape
        Dim previousItem As SdoShape = Nothing
        ' Throws for a shape not in this collection; returns Nothing at the bottom, which ends the
        ' backward walks in HitTest and Search.
        If _keyItems.Item(item.Key).Previous IsNot Nothing Then
            previousItem = _keyItems.Item(item.Key).Previous.Value
        End If
        Return previousItem
    End Function

    ''' <summary>
    ''' 引数のキーの前のキーを返します
    ''' </summary>
    ''' <param name="key">探すキー</param>
    ''' <returns>前のキー。該当する前のキーが無い場合-1を返す</returns>
    Public Function PreviousKey(ByVal key As Integer) As Integer
        Dim prevKey As Integer = -1
        ' The key must be present or the lookup throws; -1 is returned for the bottom-most shape.
        If _keyItems.Item(key).Previous IsNot Nothing Then
            prevKey = _keyItems.Item(key).Previous.Value.Key
        End If
        Return prevKey
    End Function
    ''' <summary>
    ''' 図形の順序構造を変更します(前に移動)
    ''' </summary>
    ''' <param name="item">変更する図形</param>
    ''' <param name="backItem">移動先にある図形</param>
    Public Sub SetOrderFront(ByVal item As SdoShape, ByVal backItem As SdoShape)
        ' Moves the existing node instead of creating a new one, so _keyItems stays valid. With
        ' Nothing the item goes to the first node, the bottom of drawing order since Draw runs
        ' first to last; otherwise it is placed directly after backItem.
        Dim itemPosition As LinkedListNode(Of SdoShape) = _keyItems.Item(item.Key)
        If backItem Is Nothing Then
            '先頭に移動
            If itemPosition IsNot _items.First Then
                _items.Remove(itemPosition)
                _items.AddFirst(itemPosition)
            End If
        Else
            If item IsNot backItem Then
                _items.Remove(itemPosition)
                _items.AddAfter(_keyItems.Item(backItem.Key), itemPosition)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 図形の順序構造を変更します(後ろに移動)
    ''' </summary>
    ''' <param name="item">変更する図形</param>
    ''' <param name="frontItem">移動先にある図形</param>
    Public Sub SetOrderBack(ByVal item As SdoShape, ByVal frontItem As SdoShape)
        ' With Nothing the item goes to the last node, drawn last and hit-tested first; otherwise
        ' it is placed directly before frontItem. Both shapes must be in this collection.
        Dim itemPosition As LinkedListNode(Of SdoShape) = _keyItems.Item(item.Key)
        If frontItem Is Nothing Then
            '末尾に移動
            If item IsNot _items.Last Then
                _items.Remove(itemPosition)
                _items.AddLast(itemPosition)
            End If
        Else
            If item IsNot frontItem Then
                _items.Remove(itemPosition)
                _items.AddBefore(_keyItems.Item(frontItem.Key), itemPosition)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Linear scan where 0 is the bottom; a shape not in the list gets Count, one past the last
    ''' position.
    ''' </summary>
    Public Function GetZOrderPosition(ByVal shape As SdoShape) As Integer
        'ページ内の順序(単に登録順序です)
        Dim index As Integer = 0

        For Each scanShape As SdoShape In _items
            If scanShape Is shape Then
                Exit For
            End If
            index = index + 1
        Next
        Return index
    End Function
    ''' <summary>
    ''' Z-Orderでもっとも上に表示されている図形を取得します。
    ''' </summary>
    ''' <param name="hitPoint">選択点</param>
    ''' <returns>検出した図形オブジェクト</returns>
    Public Function HitTest(ByRef hitPoint As SdoPoint) As SdoShape
        ' From the top down, returns the first shape on an editable layer whose HitTest accepts
        ' the point; each step back costs a key lookup in Previous.
        Dim hitItem As SdoShape = Nothing
        If _items.Count > 0 Then
            Dim item As SdoShape = Me.Last
            Do Until item Is Nothing
                If item.Layer.CanEdit AndAlso item.HitTest(hitPoint) Then
                    hitItem = item
                    Exit Do
                End If
                item = Me.Previous(item)
            Loop
        End If
        Return hitItem
    End Function
    ''' <summary>
    ''' Z-Orderでもっとも上に表示されている図形を取得します。
    ''' </summary>
    ''' <param name="hitRect">選択領域</param>
    ''' <returns>検出した図形オブジェクト</returns>
    Public Function HitTest(ByRef hitRect As SdoRectRegion) As SdoShape
        ' Takes the first, topmost entry of HitTestShapeList, so layers are filtered by Visible
        ' and Enabled here rather than by CanEdit as in the point overload.
        Dim hitItem As SdoShape = Nothing
        Dim shapeList As SdoShapeList = Me.HitTestShapeList(hitRect, True)
        If shapeList.Count > 0 Then
            hitItem = shapeList.Item(0)
        End If
        Return hitItem
    End Function
    ''' <summary>
    ''' 指定領域にある図形をListで取得します。最初に発見した図形で検索を打ち切る事ができます。
    ''' </summary>
    ''' <param name="hitRect">選択領域</param>
    ''' <param name="isFirstHitExit">True 最初に発見した図形で検索を打ち切る。False 領域にある全ての図形を検索する。</param>
    ''' <returns>検出した図形オブジェクトのList</returns>
    Public Function HitTestShapeList(ByRef hitRect As SdoRectRegion, ByVal isFirstHitExit As Boolean) As SdoShapeList
        '選択出来る図形をListに追加する。
        Dim shapeList As New SdoShapeList
        ' Topmost first; with isFirstHitExit the list holds at most one shape.
        If _items.Count > 0 Then
            Dim item As SdoShape = Me.Last
            Do Until item Is Nothing
                If item.Layer.Visible AndAlso item.Layer.Enabled AndAlso item.SearchOfVisible(hitRect) Then
                    shapeList.Add(item)
                    If isFirstHitExit Then
                        Exit Do
                    End If
                End If
                item = Me.Previous(item)
            Loop
        End If
        Return shapeList
    End Function
    ''' <summary>
    ''' 図形を検索します。
    ''' </summary>
    ''' <param name="hitPoint">選択点</param>
    ''' <returns>検出した図形オブジェクト 検出できない場合Nothingを返します。</returns>
    Public Function Search(ByVal hitPoint As SdoPoint) As SdoShape
        ' Uses the standard margin constant as the tolerance around the point.
        Return Search(hitPoint, Nothing, SdoConstants.HitTestShapeMarginMM)
    End Function
    ''' <summary>
    ''' 図形を検索します。
    ''' </summary>
    ''' <param name="hitPoint">選択点</param>
    ''' <param name="startItem">検索基準図形 指定した場合該当する図形の次の配列順序のものから検索をかける(Previous方向)</param>
    ''' <returns>検出した図形オブジェクト 検出できない場合Nothingを返します。</returns>
    Public Function Search(ByVal hitPoint As SdoPoint, ByVal startItem As SdoShape) As SdoShape
        Return Search(hitPoint, startItem, SdoConstants.HitTestShapeMarginMM)
    End Function
    ''' <summary>
    ''' 図形を検索します。
    ''' </summary>
    ''' <param name="hitPoint">選択点</param>
    ''' <param name="startItem">検索基準図形 指定した場合該当する図形の次の配列順序のものから検索をかける(Previous方向)</param>
    ''' <param name="permitted">点-図形の誤差</param>
    ''' <returns>検出した図形オブジェクト 検出できない場合Nothingを返します。</returns>
    Public Function Search(ByVal hitPoint As SdoPoint, _
                           ByVal startItem As SdoShape, _
                           ByVal permitted As Double) As SdoShape
        ' The point becomes a square of half-side permitted: (10,20) with permitted 2 gives
        ' (8,18)-(12,22).
        Dim searchRect As New SdoRectRegion(hitPoint.X - permitted, _
                                            hitPoint.Y - permitted, _
                                            hitPoint.X + permitted, _
                                            hitPoint.Y + permitted)
        Return Search(searchRect, startItem)
    End Function
    ''' <summary>
    ''' 図形を検索します。
    ''' </summary>
    ''' <param name="hitRect">選択領域</param>
    ''' <returns>検出した図形オブジェクト 検出できない場合Nothingを返します。</returns>
    Public Function Search(ByVal hitRect As SdoRectRegion) As SdoShape
        Return Search(hitRect, Nothing)
    End Function

    ''' <summary>
    ''' 図形を検索します。
    ''' </summary>
    ''' <param name="hitRect">選択領域</param>
    ''' <param name="startItem">検索基準図形 指定した場合該当する図形の次の配列順序のものから検索をかける(Previous方向)</param>
    ''' <returns>検出した図形オブジェクト 検出できない場合Nothingを返します。</returns>
    Public Function Search(ByVal hitRect As SdoRectRegion, _
                           ByVal startItem As SdoShape) As SdoShape

        ' No layer checks are made. With startItem the scan starts just below it, so calling again
        ' with the previous result steps down through stacked shapes and returns Nothing after the
        ' bottom rather than wrapping; startItem must be in this collection.
        Dim hitShape As SdoShape = Nothing
        If _items.Count > 0 Then
            Dim item As SdoShape = Nothing
            '始点の図形の設定(始点なし=配列の最後から設定、始点あり=該当する図形の次の配列順序から設定)
            If startItem Is Nothing Then
                item = Me.Last
            Else
                item = Me.Previous(startItem)
            End If
            '存在しない場合Loopを抜ける。
            Do Until item Is Nothing
                If item.Search(hitRect) Then
                    '見つかった場合
                    hitShape = item
                    Exit Do
                End If
                item = Me.Previous(item)
            Loop
        End If
        Return hitShape
    End Function
    ''' <summary>
    ''' 図形を検索します。
    ''' </summary>
    ''' <param name="hitRect">選択領域</param>
    ''' <returns>検出した図形オブジェクトのリスト</returns>
    Public Function SearchShapeList(ByVal hitRect As SdoRectRegion) As SdoShapeList
        '見つかった図形をListに追加する。
        Dim shapeList As New SdoShapeList
        ' All shapes whose Search hits the rectangle, topmost first, with no layer filtering.
        If _items.Count > 0 Then
            Dim item As SdoShape = Me.Last
            Do Until item Is Nothing
                If item.Search(hitRect) Then
                    shapeList.Add(item)
                End If
                item = Me.Previous(item)
            Loop
        End If
        Return shapeList
    End Function
    ''' <summary>
    ''' 指定図形の線分と他の図形の線分との、検索点付近にある交点を検索します
    ''' </summary>
    ''' <param name="searchItem">図形オブジェクト</param>
    ''' <param name="searchPoint">検索点座標</param>
    ''' <param name="foundPoint">交点座標</param>
    Public Function SearchPointIntersect( _
        ByVal searchItem As SdoShape, _
        ByRef searchPoint As SdoPoint, _
        ByRef foundPoint As SdoPoint _
    ) As Boolean
        ' Only outline-like shape types are searched; any other type returns False with foundPoint
        ' (0,0).
        Dim searchResult As Boolean = False
        foundPoint = New SdoPoint(0, 0)

        Select Case searchItem.ShapeType
            Case SdoShapeTypes.線分, SdoShapeTypes.円弧, _
                SdoShapeTypes.スプライン, SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン, _
                SdoShapeTypes.長方形, SdoShapeTypes.円, SdoShapeTypes.楕円, SdoShapeTypes.イメージ
            Case Else
                Return False
        End Select

        '検索範囲を作成する
        Dim rangeX As Double = _page.ScreenDevice.GetWorldWidth(SdoConstants.HitTestIntersectPointMarginPixel)
        Dim rangeY As Double = _page.ScreenDevice.GetWorldHeight(SdoConstants.HitTestIntersectPointMarginPixel)
        Dim searchRect As New SdoRectRegion(searchPoint.X - rangeX, searchPoint.Y - rangeY, searchPoint.X + rangeX, searchPoint.Y + rangeY)

        '検索範囲にある線分のみを対象にする
        If searchItem.ContainsRectRegion(searchRect) Then
            With searchItem.WorkDatas
                For i As Integer = 0 To .Count - 1
                    Dim nextIndex As Integer = 0
                    ' Edges wrap from the last work point back to the first whether or not the
                    ' shape is closed.
                    If i <> .Count - 1 Then
                        nextIndex = i + 1
                    End If
                    If SdoTools.LineInRect(searchRect, .Item(i), .Item(nextIndex)) Then
                        '検索処理
                        Dim item As SdoShape = Me.Last
                        Do Until item Is Nothing
                            ' Candidate shapes are every searchable-layer shape near the box
                            ' except groups and text, walked from the top down.
                            If item.Layer.CanPointSearch AndAlso _
                                item.ContainsRectRegion(searchRect) AndAlso _
                                item.ShapeType <> SdoShapeTypes.グループ AndAlso _
                                item.ShapeType <> SdoShapeTypes.テキスト _
                            Then
                                For workNo As Integer = 0 To item.WorkDatas.Count - 1
                                    Dim workNextIndex As Integer = 0
                                    If workNo <> item.WorkDatas.Count - 1 Then
                                        workNextIndex = workNo + 1
                                    End If
                                    Dim wstartPoint As SdoPoint = item.WorkDatas.Item(workNo)
                                    Dim wendPoint As SdoPoint = item.WorkDatas.Item(workNextIndex)
                                    ' Edge pairs that share any endpoint are skipped, so a corner
                                    ' where two segments meet is not reported as an intersection;
                                    ' the computed point must also fall inside the search box.
                                    If SdoTools.LineContactLine(.Item(i), .Item(nextIndex), _
                                                                 wstartPoint, wendPoint) AndAlso _
                                                                 Not .Item(i).Identical(wstartPoint) AndAlso _
                                                                 Not .Item(i).Identical(wendPoint) AndAlso _
                                                                 Not .Item(nextIndex).Identical(wstartPoint) AndAlso _
                                                                 Not .Item(nextIndex).Identical(wendPoint) Then

                                        Dim tIntersectPoint As New SdoPoint()
                                        SdoTools.GetLineIntersectPoint(.Item(i), _
                                                                       .Item(nextIndex), _
                                                                       wstartPoint, _
                                                                       wendPoint, _
                                                                       tIntersectPoint)
                                        '交点が検索範囲に含まれるか
                                        If SdoTools.PointInRect(searchRect, tIntersectPoint.X, tIntersectPoint.Y) Then
                                            foundPoint = tIntersectPoint
                                            searchResult = True
                                            ' Exit Do leaves only the shape loop; the check after
                                            ' it also ends the edge loop of searchItem.
                                            Exit Do
                                        End If
                                    End If
                                Next
                            End If
                            If searchResult Then
                                Exit Do
                            End If
                            item = Me.Previous(item)
                        Loop
                    End If
                    If searchResult Then
                        Exit For
                    End If
                Next
            End With
        End If

        Return searchResult
    End Function

    ''' <summary>
    ''' 図形を描画します。
    ''' </summary>
    ''' <param name="d">SdoShapeDrawArgs オブジェクト</param>
    Public Sub Draw(ByVal d As SdoShapeDrawArgs)
        ' Draws shapes of visible, non-background layers bottom to top, so later shapes cover
        ' earlier ones; print mode also requires the layer to be Printed. Shapes whose
        ' ViewRectRegion does not touch the device's view are skipped.
        Dim item As SdoShape
        Dim layer As SdoLayer
        If Not d.PrintMode Then
            For Each item In _items
                layer = item.Layer
                If Not layer.Background AndAlso layer.Visible Then
                    'ViewRectRegionが、もし正しく更新されていなかったならば描画されない
                    If item.ViewRectRegion.IsContact(d.Device.ViewWorldRectRegion) Then
                        item.Draw(d)
                    End If
                End If
            Next
        Else
            '印刷用
            For Each item In _items
                layer = item.Layer
                If Not layer.Background AndAlso layer.Visible AndAlso layer.Printed Then
                    'ViewRectRegionが、もし正しく更新されていなかったならば描画されない
                    If item.ViewRectRegion.IsContact(d.Device.ViewWorldRectRegion) Then
                        item.Draw(d)
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' 背景レイヤーの図形を描画します。
    ''' </summary>
    ''' <param name="d">SdoShapeDrawArgs オブジェクト</param>
    Public Sub DrawBackground(ByVal d As SdoShapeDrawArgs)
        ' Same order and culling as Draw but only for background layers, so the two together cover
        ' every visible shape once.
        If Not d.PrintMode Then
            Dim item As SdoShape
            '背景のレイヤーから表示
            For Each item In _items
                If item.Layer.Background AndAlso item.Layer.Visible AndAlso item.ViewRectRegion.IsContact(d.Device.ViewWorldRectRegion) Then
                    item.Draw(d)
                End If
            Next
        Else
            '印刷用
            Dim item As SdoShape
            '背景の印刷可能なレイヤーから表示
            For Each item In _items
                If item.Layer.Background AndAlso item.Layer.Visible AndAlso item.Layer.Printed AndAlso item.ViewRectRegion.IsContact(d.Device.ViewWorldRectRegion) Then
                    item.Draw(d)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 機能点を描画します。
    ''' </summary>
    ''' <param name="d">SdoShapeDrawArgs オブジェクト</param>
    Public Sub DrawFunctionPoints(ByVal d As SdoShapeDrawArgs)
        ' Draws in key-list order rather than drawing order, at zero offset, for shapes on visible
        ' layers.
        For i As Integer = 0 To _functionPointShapeKeys.Count - 1
            Dim key As Integer = _functionPointShapeKeys(i)
            '_functionPointShapeKeys には TopMost,子図形、割り付け前図形が含まれるので存在しないキーのケースは存在する。
            If Contains(key) Then
                Dim shape As SdoShape = Me.Item(key)
                If shape.Layer.Visible Then
                    shape.DrawFunctionPoints(d, 0, 0)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' ページリンクの接続点を四角形で表示します。
    ''' </summary>
    ''' <param name="d">SdoShapeDrawArgsオブジェクト</param>
    ''' <param name="shapeOnly">接続点の代わりに、ページリンクを持つ図形のみを描画する場合True</param>
    ''' <param name="pageLinkLocationFixed">対象とするページリンクの PageLinkLocationFixed の値</param>
    Public Sub DrawPageLinkConnectPoints(ByVal d As SdoShapeDrawArgs, ByVal shapeOnly As Boolean, ByVal pageLinkLocationFixed As Boolean)

        Dim dev As SdoDevice = d.Device
        Dim g As Graphics = dev.Graph
        ' The outline pen uses the paper colour from the page's environment colours, so _page must
        ' be set.
        Dim pen As New Pen(_page.EnvironmentColors.Paper, 1)
        Dim drawColor As Color = Color.Magenta

        ' Magenta is turned to grey in monochrome mode, otherwise replaced by a non-empty
        ' ShapeColor; a non-empty layer DrawColor then overrides both for that layer's markers,
        ' even in monochrome.
        If d.Monochrome Then
            drawColor = Utilities.SdoTools.ConvGrayScaleColor(drawColor)
        ElseIf Not Utilities.SdoTools.IsColorEmpty(d.ShapeColor) Then
            drawColor = d.ShapeColor
        End If

        ' A copy of the draw args with function points and fill turned off, used when shapeOnly
        ' draws whole shapes.
        Dim drawArgsWork As SdoShapeDrawArgs = New SdoShapeDrawArgs(d.Device, d)
        drawArgsWork.FunctionPointsDraw = False
        drawArgsWork.FillDraw = False

        For iKey As Integer = 0 To _functionPointShapeKeys.Count - 1
            Dim key As Integer = _functionPointShapeKeys(iKey)
            If Contains(key) Then
                Dim shape As SdoShape = Me.Item(key)
                If shape.FunctionPoints.Count > 0 AndAlso shape.Layer.Visible Then
                    Dim pageIsLinked As Boolean = False
                    For iFPoint As Integer = 0 To shape.FunctionPoints.Count - 1
                        Dim fPoint As SdoFunctionPoint = shape.FunctionPoints(iFPoint)
                        If fPoint.PageLink AndAlso fPoint.PageLinkLocationFixed = pageLinkLocationFixed Then
                            If Not shapeOnly Then
                                Dim brush As Brush = Nothing
                                Dim fPointColor As Color = drawColor

                                If Not Utilities.SdoTools.IsColorEmpty(shape.Layer.DrawColor) Then
                                    'レイヤー色
                                    fPointColor = shape.Layer.DrawColor
                                End If

                                brush = New SolidBrush(fPointColor)

                                Dim devPoint As Point = dev.GetDevicePoint(fPoint.Location.X, fPoint.Location.Y)
                                ' The marker is a filled square of side 2·half+1 pixels centred on
                                ' the device point, outlined one pixel further out: with a half
                                ' size of 3 the fill spans 7 pixels and the outline 9.
                                g.FillRectangle(brush, _
                                devPoint.X - SdoConstants.ShapeConnectPointHarfPixel, _
                                devPoint.Y - SdoConstants.ShapeConnectPointHarfPixel, _
                                SdoConstants.ShapeConnectPointHarfPixel * 2 + 1, _
                                SdoConstants.ShapeConnectPointHarfPixel * 2 + 1)
                                g.DrawRectangle(pen, _
                                devPoint.X - SdoConstants.ShapeConnectPointHarfPixel - 1, _
                                devPoint.Y - SdoConstants.ShapeConnectPointHarfPixel - 1, _
                                SdoConstants.ShapeConnectPointHarfPixel * 2 + 2, _
                                SdoConstants.ShapeConnectPointHarfPixel * 2 + 2)
                                brush.Dispose()

                            End If
                            pageIsLinked = True
                        End If
                    Next
                    ' With shapeOnly, the topmost ancestor and all its descendants are drawn once
                    ' for each listed shape with a matching page-link point, so a group listed
                    ' through several members is drawn several times.
                    If shapeOnly Then
                        If pageIsLinked Then
                            Dim topMostShape As SdoShape = shape.TopMost
                            topMostShape.Draw(drawArgsWork)
                            If topMostShape.ChildShapeKeys.Count <> 0 Then
                                Dim childList As SdoShapeList = topMostShape.GetAllChildShapeList
                                For Each childShape As SdoShape In childList
                                    childShape.Draw(drawArgsWork)
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        Next
        pen.Dispose()
    End Sub

    ''' <summary>
    ''' 移動途中の図形を描画します。
    ''' </summary>
    ''' <param name="d">SdoMouseActionDrawArgsオブジェクト</param>
    ''' <param name="offsetX">移動量(Xピクセル値)</param>
    ''' <param name="offsetY">移動量(Yピクセル値)</param>
    Public Sub DrawMoving(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)
        ' A shape with a parent is drawn only when neither its parent nor its topmost ancestor is
        ' in this collection; each check is a linear scan of _items.
        For Each shape As SdoShape In _items
            Dim draw As Boolean = False
            If shape.ParentShapeKey = -1 Then
                draw = True
            Else
                '親図形が含まれていなければ描画
                If Not Me._items.Contains(shape.ParentShape) AndAlso _
                    Not Me._items.Contains(shape.TopMost) Then
                    draw = True
                End If
            End If
            If draw Then
                shape.DrawMoving(d, offsetX, offsetY)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 各図形の再表示を行います(再計算時呼び出し)
    ''' </summary>
    Public Sub RefreshAll()
        ' Only top-level shapes are refreshed directly, with the True argument.
        For Each shape As SdoShape In _items
            'SdoGroupShape 等なら内部で下位の図形の再表示を行っている
            If shape.ParentShapeKey = -1 Then
                shape.Refresh(True)
            End If
        Next
    End Sub
    ''' <summary>
    ''' テキストの再表示を行います
    ''' </summary>
    Public Sub RefreshAllText()
        ' Only text shapes are refreshed, with no argument.
        For Each shape As SdoShape In _items
            'テキスト図形なら再表示を行う(テキスト図形の変更で他図形の情報が変わるケースは無い)
            If shape.ShapeType = SdoShapeTypes.テキスト Then
                shape.Refresh()
            End If
        Next
    End Sub
    ''' <summary>
    ''' カレントレイヤー変更に伴うSelection状態の更新を行います。
    ''' </summary>
    Public Sub RefreshSelectionByLayerChanged()
        ' Only selected shapes that belong to this collection are checked; Selection must not be
        ' Nothing, which it is after the serialization constructor.
        For Each s As SdoShape In Selection
            If Me.Contains(s) AndAlso Not s.Layer.CanEdit Then
                Selection.Remove(s)
            End If
        Next
    End Sub
    ''' <summary>
    ''' 指定した図形にレイヤーキーを設定します.
    ''' グループ図形の場合含まれている子図形にもレイヤーキーが設定されます.
    ''' </summary>
    ''' <param name="item">レイヤーキーを設定する図形</param>
    ''' <param name="layerKey">設定するレイヤーキー</param>
    Public Sub SetLayerKey(ByVal item As SdoShape, ByVal layerKey As Integer)

        ' The key is set on the shape and then on every descendant through recursion; Me(childKey)
        ' throws if a child key is not in this collection.
        With item
            .LayerKey = layerKey
            '再帰
            Dim childUser As SdoShape
            For Each childKey As Integer In .ChildShapeKeys
                childUser = Me(childKey)
                SetLayerKey(childUser, layerKey)
                childUser = Nothing
            Next
        End With

    End Sub
    ''' <summary>
    ''' 指定した長さを縮小率の長さに変換し返します。
    ''' </summary>
    ''' <param name="Length">変換前の長さ</param>
    ''' <param name="ScaleSize">基準尺度の長さ</param>
    ''' <returns>縮尺率換算された長さ</returns>
    Public Function GetLengthToScaleLength(ByVal Length As Double, ByVal ScaleSize As Double) As Double
        ' Example: length 50 with ScaleSize 100 gives 0.5; a ScaleSize of 0 gives Infinity or NaN
        ' under Double division rather than an exception.
        Dim ScaleLength As Double
        ScaleLength = Length / ScaleSize
        Return ScaleLength
    End Function
    ''' <summary>
    ''' 縮尺率換算された長さを元の長さに変換し返します。
    ''' </summary>
    ''' <param name="ScaleLength">縮尺率換算された長さ</param>
    ''' <param name="ScaleSize">基準尺度の長さ</param>
    ''' <returns>変換後の長さ</returns>
    Public Function GetScaleLengthToLength(ByVal ScaleLength As Double, ByVal ScaleSize As Double) As Double
        ' The inverse of GetLengthToScaleLength: 0.5 with ScaleSize 100 gives 50 again.
        Dim Length As Double
        Length = ScaleLength * ScaleSize
        Return Length
    End Function
    ''' <summary>
    ''' 図形の移動を行う
    ''' </summary>
    ''' <param name="offsetX">移動量</param>
    ''' <param name="offsetY">移動量</param>
    Public Sub MoveOffset(ByVal offsetX As Double, ByVal offsetY As Double)
        ' Only shapes with no parent are offset and refreshed; child shapes are not offset here
        ' directly.
        For Each shape As SdoShape In _items
            If shape.ParentShapeKey = -1 Then
                shape.MoveOffset(offsetX, offsetY)
                shape.Refresh()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns a new collection holding the shape's own function points followed by those of its
    ''' descendants, depth first in ChildShapeKeys order; Me(key) throws for an unknown key.
    ''' </summary>
    Public Function GetFunctionPoints(ByVal key As Integer) As SdoFunctionPoints
        Dim retFPoints As New SdoFunctionPoints
        retFPoints.Import(Me(key).FunctionPoints)
        For Each Child As Integer In Me(key).ChildShapeKeys
            retFPoints.AddRange(GetFunctionPoints(Child))
        Next
        Return retFPoints
    End Function
    ''' <summary>
    ''' 図形の外枠を計算するための代表位置を知らせます
    ''' </summary>
    ''' <param name="key">図形キー</param>
    ''' <returns>図形領域計算用代表座標</returns>
    Public Function GetLocationPoint(ByVal key As Integer) As SdoPoint
        ' The first LocationPoint-type point in that depth-first list wins; without one the centre
        ' of the shape's RectRegion is used, e.g. (0,0)-(10,6) gives (5,3).
        Dim retLocationPoint As SdoPoint
        retLocationPoint = New SdoPoint
        Dim fPoints As SdoFunctionPoints = GetFunctionPoints(key)
        Dim idx As Integer = 0
        For idx = 0 To fPoints.Count - 1
            If fPoints(idx).Type = SdoFunctionPointTypes.LocationPoint Then
                retLocationPoint = fPoints(idx).Location
                Exit For
            End If
        Next
        ' idx equals fPoints.Count only when the For ran to completion without Exit For, meaning
        ' no LocationPoint was found.
        If idx >= fPoints.Count Then
            With Me(key).RectRegion
                retLocationPoint.X = (.X1 + .X2) / 2
                retLocationPoint.Y = (.Y1 + .Y2) / 2
            End With
        End If
        Return retLocationPoint
    End Function
    ''' <summary>
    ''' 線の太さを無視した領域を取得します。
    ''' </summary>
    ''' <returns>領域図形オブジェクト</returns>
    Public Function GetAllRangeRect() As SdoRectRegion
        Return GetAllRangeRect(False)
    End Function
    ''' <summary>
    ''' 領域を取得します.
    ''' </summary>
    ''' <param name="lineWithInclude">線の太さを含めることをTrueで示します.</param>
    ''' <returns>領域図形オブジェクト</returns>
    Public Function GetAllRangeRect(ByVal lineWithInclude As Boolean) As SdoRectRegion
        ' Union of every shape's RectRegion; an empty collection returns (0,0,0,0) rather than the
        ' InitMaxMin state. With lineWithInclude, shapes that draw a line grow their box by half
        ' the line width on every side, so (0,0)-(10,10) with width 2 becomes (-1,-1)-(11,11).
        Dim r As New SdoRectRegion(0, 0, 0, 0)
        If _items.Count > 0 Then
            r.InitMaxMin()
            For Each shape As SdoShape In _items
                With shape
                    Dim rect As SdoRectRegion = New SdoRectRegion(.RectRegion)
                    If lineWithInclude AndAlso shape.LineDraw AndAlso shape.LineWidth <> 0 Then
                        Dim halfLineWidth As Double = shape.LineWidth / 2
                        rect.X1 = rect.X1 - halfLineWidth
                        rect.Y1 = rect.Y1 - halfLineWidth
                        rect.X2 = rect.X2 + halfLineWidth
                        rect.Y2 = rect.Y2 + halfLineWidth
                    End If
                    If rect.X1 < r.X1 Then r.X1 = rect.X1
                    If rect.Y1 < r.Y1 Then r.Y1 = rect.Y1
                    If rect.X2 > r.X2 Then r.X2 = rect.X2
                    If rect.Y2 > r.Y2 Then r.Y2 = rect.Y2
                End With
            Next
            r.Optimize()
        End If
        Return r
    End Function
    ''' <summary>
    ''' ShapeTypesに対し z-Order問わずもっとも下位に表示されている図形を返します。
    ''' </summary>
    ''' <param name="shapeType">該当する図形の ShapeTypes</param>
    ''' <returns>見つかれば図形(Nothing の場合は見つからず)</returns>
    Public Function GetBottomMostDrawShape(ByVal shapeType As SdoShapeTypes) As SdoShape
        Return GetBottomMostDrawShape(shapeType, Nothing)
    End Function
    ''' <summary>
    ''' ShapeTypesに対し z-Order問わずもっとも下位に表示されている図形を返します。
    ''' </summary>
    ''' <param name="shapeType">該当する図形の ShapeTypes</param>
    ''' <param name="excludeShapeList">検索を除外する shape の List</param>
    ''' <returns>見つかれば図形(Nothing の場合は見つからず)</returns>
    Public Function GetBottomMostDrawShape(ByVal shapeType As SdoShapeTypes, ByVal excludeShapeList As SdoShapeList) As SdoShape
        ' Walks from the first node, so the bottom-most shape of the type that is not excluded
        ' wins.
        Dim foundShape As SdoShape = Nothing
        For Each shape As SdoShape In _items
            If excludeShapeList Is Nothing OrElse Not excludeShapeList.Contains(shape) Then
                If shape.ShapeType = shapeType Then
                    foundShape = shape
                    Exit For
                End If
            End If
        Next
        Return foundShape
    End Function

    ''' <summary>
    ''' ShapeTypesに対し z-Order問わずもっとも上位に表示されている図形を返します。
    ''' </summary>
    ''' <param name="shapeType">該当する図形の ShapeTypes</param>
    ''' <returns>見つかれば図形(Nothing の場合は見つからず)</returns>
    Public Function GetTopMostDrawShape(ByVal shapeType As SdoShapeTypes) As SdoShape
        Return GetTopMostDrawShape(shapeType, Nothing)
    End Function
    ''' <summary>
    ''' ShapeTypesに対し z-Order問わずもっとも上位に表示されている図形を返します。
    ''' </summary>
    ''' <param name="shapeType">該当する図形の ShapeTypes</param>
    ''' <param name="excludeShapeList">検索を除外する shape の List</param>
    ''' <returns>見つかれば図形(Nothing の場合は見つからず)</returns>
    Public Function GetTopMostDrawShape(ByVal shapeType As SdoShapeTypes, ByVal excludeShapeList As SdoShapeList) As SdoShape
        ' Walks from the last node backwards, so the topmost shape of the type that is not
        ' excluded wins.
        Dim foundShape As SdoShape = Nothing
        Dim linkListNode As LinkedListNode(Of SdoShape) = _items.Last
        Do Until linkListNode Is Nothing
            Dim shape As SdoShape = linkListNode.Value
            If excludeShapeList Is Nothing OrElse Not excludeShapeList.Contains(shape) Then
                If shape.ShapeType = shapeType Then
                    foundShape = shape
                    Exit Do
                End If
            End If
            linkListNode = linkListNode.Previous
        Loop
        Return foundShape
    End Function
    ''' <summary>
    ''' 表示された四角形にある図形をShapeListで取得します。
    ''' </summary>
    ''' <param name="rectRegion">検索する領域</param>
    ''' <returns>該当するオブジェクトのリスト</returns>
    Public Function GetRectInVisibleShapeList(ByRef rectRegion As SdoRectRegion) As SdoShapeList
        ' Bottom-to-top order, with no layer filtering, unlike HitTestShapeList.
        Dim shapeList As New SdoShapeList
        For Each shape As SdoShape In _items
            If shape.SearchOfVisible(rectRegion) Then
                shapeList.Add(shape)
            End If
        Next
        Return shapeList
    End Function

    Public Overridable Sub Import(ByVal sourceCollection As SdoShapeCollection)

        ' Clear runs first, so importing a collection into itself leaves it empty.
        Clear()

        With sourceCollection
            _isDisposed = ._isDisposed

            ' Each shape is recreated through CreateShape with its key and layer key and then
            ' copies the source, so the two collections share no shape objects.
            For Each shape As SdoShape In ._items
                Add(shape.ShapeType, shape.Key, shape.LayerKey).Import(shape)
            Next

            ' Key lists are copied after the shapes so they refer to keys now present; RefreshAll
            ' then rebuilds the derived data of top-level shapes.
            _startingPointShapeKeys.Import(sourceCollection._startingPointShapeKeys)
            _functionPointShapeKeys.Import(sourceCollection._functionPointShapeKeys)
            _lineTipConnectionInfoShapeKeys.Import(sourceCollection._lineTipConnectionInfoShapeKeys)
        End With

        RefreshAll()
    End Sub

    ''' <summary>
    ''' XmlNodeの情報を元にSdoShapeCollectionプロパティを作成します。
    ''' </summary>
    ''' <param name="parent">SdoShapeCollectionプロパティ要素のXmlElementオブジェクト</param>
    ''' <param name="args">SdoReadXmlIOArgsオブジェクト</param>
    Public Overridable Sub LoadXml( _
        ByVal parent As XmlElement, _
        ByVal args As SdoReadXmlIOArgs _
    )
        '要素のクリア
        Clear()

        '内容
        For Each child As XmlElement In parent.ChildNodes
            ' For Each with an XmlElement variable casts every child node, so every child must be
            ' an element.
            Add(child, args)
        Next
        ' Pruning waits until all elements are loaded, because a child element may come after its
        ' parent.
        Dim removeGroup As New List(Of SdoShape)
        For Each shape As SdoShape In Me
            '含まれる子が未発見の場合削除する
            For i As Integer = shape.ChildShapeKeys.Count - 1 To 0 Step -1
                Dim childKey As Integer = shape.ChildShapeKeys(i)
                If Not Me.Contains(childKey) Then
                    shape.ChildShapeKeys.RemoveAt(i)
                    args.HasError = True
                End If
            Next
            'SdoGroupShape で子図形が取得出来ない場合、エラー扱いにする
            If shape.ShapeType = SdoShapeTypes.グループ AndAlso shape.ChildShapeKeys.Count = 0 Then
                removeGroup.Add(shape)
                args.HasError = True
            End If
        Next

        ' Empty groups are removed only after the enumeration over Me, since Remove would
        ' otherwise change the list while it is being enumerated.
        For Each shape As SdoShape In removeGroup
            Remove(shape)
        Next

        '整合性の取れていない図形を修復しておく
        RefreshAll()
    End Sub

    Public Overridable Sub WriteXml(ByVal writer As XmlWriter, ByVal args As SdoWriteXmlIOArgs)
        ' One Item element per shape in drawing order; LoadXml adds children in document order
        ' with AddLast, so the stacking survives a round trip.
        For Each shape As SdoShape In Me
            writer.WriteStartElement("Item")
            shape.WriteXml(writer, args)
            writer.WriteEndElement()
        Next
    End Sub

    ''' <summary>
    ''' Each shape is serialized with Serialize(True) into its own byte array under "Items", which
    ''' the protected constructor reads back; page, layers, selection and the key lists are not
    ''' written.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Dim s As New List(Of Byte())
        For Each item As SdoShape In Me._items
            Dim sd As SdoSerializeData = item.Serialize(True)
            s.Add(sd.ToBytes)
        Next
        info.AddValue("Items", s)
    End Sub
#End Region
End Class
