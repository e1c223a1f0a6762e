' Tracks which shapes on one page are selected, keeping two structures in step: a list that
' preserves selection order and a dictionary keyed by shape key for fast lookup and membership
' tests. Add, Insert and Remove update both, and Remove also drops selected descendants, so the
' two always hold the same shapes. The queries on independent selections, movability and text
' shapes feed edit-handle hit testing, handle drawing and the bulk edits (align, scale, spacing),
' which skip any shape whose top-most ancestor is also selected so each tree is handled once.
' Refresh re-syncs the selection with each shape's ParentAsync flag, and Dispose nulls the page
' and both collections, after which every other member fails.
Option Explicit On
Option Strict On
Imports System.Windows.Forms
Imports System.Drawing

<Serializable()> _
Public Class SdoShapeSelection
    Implements IEnumerable(Of SdoShape), IDisposable

#Region "メンバー変数の定義"

    '選択図形コレクション
    Protected _items As List(Of SdoShape) = Nothing
    ''' <summary>
    ''' Mirror of _items keyed by shape key; because Dictionary.Add throws on a key already present,
    ''' a shape can be selected at most once.
    ''' </summary>
    Protected _keyItems As Dictionary(Of Integer, SdoShape) = Nothing

    'ページデータ
    Protected _page As SdoPage = Nothing

#End Region

#Region "コンストラクタ / デストラクタ"

    ''' <summary>
    ''' The page is kept, not copied, and is the source for Root, Shapes, Layers, the screen device
    ''' used in hit testing and the undo buffers used by Align.
    ''' </summary>
    Public Sub New(ByVal page As SdoPage)
        _page = page
        _items = New List(Of SdoShape)
        _keyItems = New Dictionary(Of Integer, SdoShape)
    End Sub

#End Region

#Region "Dispose"

    ''' <summary>
    ''' Disposeされたかのフラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private _isDisposed As Boolean = False

    ''' <summary>
    ''' リソース開放処理
    ''' </summary>
    ''' <param name="disposing">ユーザーコードからのコールの場合True</param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only references are released; the flag makes a second call do nothing, and any later
        ' call to Count, Add or the queries throws NullReferenceException because the fields are
        ' Nothing.
        If (_isDisposed = False) Then
            Me._items = Nothing
            Me._keyItems = Nothing
            Me._page = Nothing
            Me._isDisposed = True
        End If
    End Sub

    ''' <summary>
    ''' Dispose
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "データアクセス(Root、Pageなど)"

    ''' <summary>
    ''' ルート
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Root() As SdoRoot
        Get
            Return Me._page.Root
        End Get
    End Property

    ''' <summary>
    ''' ページ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Page() As SdoPage
        Get
            Return Me._page
        End Get
    End Property

    ''' <summary>
    ''' 図形コレクション
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected ReadOnly Property Shapes() As SdoShapeCollection
        Get
            Return Me._page.Shapes
        End Get
    End Property

    ''' <summary>
    ''' レイヤーコレクション
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected ReadOnly Property Layers() As SdoLayerCollection
        Get
            Return Me._page.Layers
        End Get
    End Property

#End Region

#Region "IEnumerable(Of SdoShape) の実装"

    Public Overridable Function GetEnumerator() As IEnumerator(Of SdoShape) Implements IEnumerable(Of SdoShape).GetEnumerator
        ' Enumerates in selection order, oldest first; adding or removing during the loop makes
        ' the List enumerator throw InvalidOperationException.
        Return _items.GetEnumerator()
    End Function

    Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _items.GetEnumerator()
    End Function

#End Region

#Region "プロパティーの定義"

    ''' <summary>
    ''' 図形数を返します
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Count() As Integer
        Get
            Return _items.Count
        End Get
    End Property

    ''' <summary>
    ''' インデックス指定で図形を返します
    ''' </summary>
    ''' <param name="index">インデックス</param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Public ReadOnly Property ItemAt(ByVal index As Integer) As SdoShape
        Get
            ' Index is a position in selection order; out-of-range values throw
            ' ArgumentOutOfRangeException.
            Return _items(index)
        End Get
    End Property

    ''' <summary>
    ''' 値として図形オブジェクトを指定すると、その図形を返します
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ItemOfShape(ByVal shape As SdoShape) As SdoShape
        Get
            ' Throws KeyNotFoundException when the shape is not selected, so callers test Contains
            ' first.
            Return _keyItems(shape.Key)
        End Get
    End Property

    ''' <summary>
    ''' 値として図形キーを指定すると、その図形を返します
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ItemOfKey(ByVal shapeKey As Integer) As SdoShape
        Get
            Return _keyItems(shapeKey)
        End Get
    End Property

#End Region

#Region "初期化とコレクションの設定/クリア"

    ''' <summary>
    ''' 初期化
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        ' Remembers whether anything was selected so the page's OnShapeSelected is raised only
        ' when the selection really changed; clearing an empty selection raises nothing.
        Dim oldFlag As Boolean = False
        If Me._items.Count <> 0 Then
            oldFlag = True
        End If

        Me._items.Clear()
        Me._keyItems.Clear()

        If oldFlag = True AndAlso Me.Page IsNot Nothing Then
            Me.Page.OnShapeSelected(EventArgs.Empty)
        End If
    End Sub

#End Region

#Region "選択コレクションの判定/取得"

    ''' <summary>
    ''' 指定図形が選択コレクションに存在しているか返します
    ''' </summary>
    ''' <param name="shape">図形</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Contains(ByVal shape As SdoShape) As Boolean
        ' A null shape is treated as not selected instead of failing on shape.Key.
        If shape Is Nothing Then Return False
        Return _keyItems.ContainsKey(shape.Key)
    End Function

    ''' <summary>
    ''' 指定図形が選択コレクションに存在しているか返します
    ''' </summary>
    ''' <param name="shapeKey">図形キー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Contains(ByVal shapeKey As Integer) As Boolean
        Return _keyItems.ContainsKey(shapeKey)
    End Function

    ''' <summary>
    ''' 指定された型の図形が選択されているか調べます
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ContainsType(Of T)() As Boolean
        Dim checkFlag As Boolean = False
        ' Only top-level shapes are tested, so a selected child of type T inside a composite does
        ' not count; e.g. selecting a group and its text child with T as SdoTextShape returns
        ' False.
        For Each shape As SdoShape In _items
            '最上位で判定しないと中のSDO子図形に拾われてしまう
            If shape.ParentShape Is Nothing Then
                If TypeOf shape Is T Then
                    checkFlag = True
                    Exit For
                End If
            End If
        Next
        Return checkFlag
    End Function

    ''' <summary>
    ''' 選択されている最初の最上位要素の図形を返します
    ''' </summary>
    ''' <returns>なければNothingを返します</returns>
    ''' <remarks></remarks>
    Public Function FirstTopMostShape() As SdoShape
        ' The loop exits at the first top-level shape in selection order, or returns Nothing if
        ' none is selected.
        Dim first As SdoShape = Nothing
        ' Picks the earliest-selected shape with no parent, skipping any selected children that
        ' come before it.
        For Each shape As SdoShape In _items
            If shape.ParentShape Is Nothing Then
                first = shape
                Exit For
            End If
        Next
        Return first
    End Function

    ''' <summary>
    ''' 移動可能かどうか返す
    ''' </summary>
    ''' <param name="shape"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanMove(ByVal shape As SdoShape) As Boolean
        '自身が移動不可でないこと
        Dim flag As Boolean = (shape.MoveLocked = False)
        ' ParentShapeKey of -1 marks a top-level shape, which is decided by its own MoveLocked
        ' alone; for a child whose direct parent is also selected the result becomes that parent's
        ' MoveLocked value, and if still True and the top-most ancestor is a different selected
        ' shape, that ancestor's MoveLocked value. A parent that is not selected leaves the flag
        ' unchanged; the shape must not be Nothing.
        If flag AndAlso shape.ParentShapeKey <> -1 Then
            '親が移動不可でない
            Dim ps As SdoShape = shape.ParentShape
            If Me._keyItems.ContainsKey(ps.Key) Then
                flag = ps.MoveLocked
            End If
            '最上位の親が移動不可でない
            If flag Then
                Dim ts As SdoShape = shape.TopMost
                If Not ts Is ps AndAlso Me._keyItems.ContainsKey(ts.Key) Then
                    flag = ts.MoveLocked
                End If
            End If
        End If

        Return flag
    End Function

#End Region

#Region "独立選択の判定"

    ''' <summary>
    ''' 指定された図形が独立選択された図形かを返します（独立選択とは選択された図形の親が選択で無いものを示します）
    ''' </summary>
    ''' <param name="shape">判定図形</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function IsIndependentSelect(ByVal shape As SdoShape) As Boolean
        Dim flag As Boolean = False
        ' A shape is independent when it is selected and either top-level or neither its direct
        ' parent nor its top-most ancestor is selected; e.g. with group G holding child C,
        ' selecting only C makes C independent, while selecting G and C makes only G independent.
        If Me._keyItems.ContainsKey(shape.Key) Then
            If shape.ParentShapeKey = -1 Then
                flag = True
            ElseIf Not Me._keyItems.ContainsKey(shape.ParentShapeKey) AndAlso Not Me._keyItems.ContainsKey(shape.TopMostKey) Then
                flag = True
            End If
        End If
        Return flag
    End Function

    ''' <summary>
    ''' 独立した選択の数を返す(上位：指定数を見つけて終了)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetParentShapeLimitCount() As Integer
        ' Counting stops at two, so the result is only 0, 1 or 2; the three IsParentShape methods
        ' need no more than that and the scan stays short on large selections.
        Dim result As Integer = 0
        For Each shape As SdoShape In _items
            If Me.IsIndependentSelect(shape) Then
                result += 1
                If result >= 2 Then
                    Exit For
                End If
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' 独立した選択が二つ以上存在しているかを返す（検索は上位：二つ見つけて終了）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsParentShapeTwoOrMore() As Boolean
        ' Two or more independent selections is the multi-selection case in which SearchEditHandle
        ' and Draw treat every handle as a move handle.
        If GetParentShapeLimitCount() < 2 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' 独立した選択が一つ以上存在しているかを返す（検索は上位：一つ見つけて終了）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsParentShapeOneOrMore() As Boolean
        If GetParentShapeLimitCount() < 1 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' 独立した選択が一つ存在しているかを返す（検索は上位：二つ見つけて終了）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsParentShapeOne() As Boolean
        ' Exactly one, which the capped count can distinguish because a second find returns 2.
        If GetParentShapeLimitCount() <> 1 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' テキスト図形が一つ存在しているか
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetOnlyOneTextShape() As SdoTextShape
        ' Returns the text shape only when exactly one selected item has the text ShapeType; a
        ' second match resets the result to Nothing and stops, and no match also gives Nothing.
        ' DirectCast throws InvalidCastException if a shape with that type is not an SdoTextShape.
        Dim shape As SdoTextShape = Nothing
        Dim count As Integer = 0
        For Each shp As SdoShape In Me._items
            If shp.ShapeType = SdoShapeTypes.テキスト Then
                If count = 0 Then
                    shape = DirectCast(shp, SdoTextShape)
                    count = 1
                Else
                    shape = Nothing
                    Exit For
                End If
            End If
        Next
        Return shape
    End Function

#End Region

#Region "Add/Insert/Removeメソッドの定義"

    ''' <summary>
    ''' 図形を追加ます
    ''' </summary>
    ''' <param name="shape">追加図形</param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal shape As SdoShape)
        ' Appending puts the shape last, which is highest priority for SearchEditHandle because it
        ' scans from the end.
        Me._items.Add(shape)
        Me._keyItems.Add(shape.Key, shape)
    End Sub

    ''' <summary>
    ''' 指定位置に図形を挿入します
    ''' </summary>
    ''' <param name="index">挿入する位置(0から始まります)</param>
    ''' <param name="shape">挿入図形</param>
    ''' <remarks></remarks>
    Public Sub Insert(ByVal index As Integer, ByVal shape As SdoShape)
        ' The index sets the position in selection order only; the dictionary has no order.
        Me._items.Insert(index, shape)
        Me._keyItems.Add(shape.Key, shape)
    End Sub

    ''' <summary>
    ''' 図形を削除します
    ''' </summary>
    ''' <param name="shape">削除図形</param>
    ''' <remarks></remarks>
    Public Sub Remove(ByVal shape As SdoShape)
        ' Delegates to the key overload so the recursive child removal happens in one place.
        Remove(shape.Key)
    End Sub

    ''' <summary>
    ''' 図形を削除します
    ''' </summary>
    ''' <param name="shapeKey">削除する図形キー</param>
    ''' <remarks></remarks>
    Public Sub Remove(ByVal shapeKey As Integer)
        ' Unselected keys are ignored, which also makes the recursive calls harmless for children
        ' that are not selected. Selected descendants are removed depth first, then the shape
        ' itself; e.g. removing group G with selected children C1 and C2 drops C1, C2, then G.
        If Contains(shapeKey) = True Then
            Dim shape As SdoShape = ItemOfKey(shapeKey)
            For i As Integer = 0 To shape.ChildShapeKeys.Count - 1 '子は再帰
                Remove(shape.ChildShapeKeys(i))
            Next
            ' The list entry is found through the dictionary's object, so removal uses the same
            ' instance stored by Add.
            Me._items.Remove(_keyItems(shapeKey))
            Me._keyItems.Remove(shapeKey)
        End If
    End Sub

#End Region

#Region "編集ハンドル探し"

    ''' <summary>
    ''' 探索点付近に存在する編集ハンドルを探します
    ''' </summary>
    ''' <param name="searchPoint">探索点座標</param>
    ''' <returns>見つかった場合は、ハンドルを保有する図形を返します。見つかった編集ハンドルを返したい場合は、もう一つのオーバーロード版を利用して下さい</returns>
    ''' <remarks></remarks>
    Public Function SearchEditHandle(ByRef searchPoint As SdoPoint) As SdoShape
        ' The temporary handle passed here only receives the result and is then discarded; callers
        ' that need the handle use the other overload.
        Return SearchEditHandle(searchPoint, New SdoShapeEditHandle(SdoShapeEditHandleTypes.None))
    End Function

    ''' <summary>
    ''' 探索点付近に存在する編集ハンドルを探します
    ''' </summary>
    ''' <param name="searchPoint">探索点座標</param>
    ''' <param name="foundEditHandle">見つかった場合は、その編集ハンドルがセットされます</param>
    ''' <returns>見つかった編集ハンドルを保有する図形を返します</returns>
    ''' <remarks></remarks>
    Public Function SearchEditHandle(ByRef searchPoint As SdoPoint, ByRef foundEditHandle As SdoShapeEditHandle) As SdoShape
        Dim foundShape As SdoShape = Nothing
        ' This empty handle is what the caller gets back when nothing is found, alongside a
        ' returned Nothing.
        foundEditHandle = New SdoShapeEditHandle(SdoShapeEditHandleTypes.None, New SdoPoint(0, 0), False, False, -1)

        '探索領域の計算
        Dim halfX As Double = Me._page.ScreenDevice.GetWorldWidth(SdoConstants.HitTestPointMarginPixel)   '点との当たり判定に使う余裕長さ(X方向)
        Dim halfY As Double = Me._page.ScreenDevice.GetWorldHeight(SdoConstants.HitTestPointMarginPixel)  '点との当たり判定に使う余裕長さ(Y方向)
        Dim searchRect As New SdoRectRegion(searchPoint.X - halfX, searchPoint.Y - halfY, searchPoint.X + halfX, searchPoint.Y + halfY)

        '独立選択図形が複数の場合は位置指定を強制する
        Dim isPinFlag As Boolean = IsParentShapeTwoOrMore()

        '編集ハンドル探し
        For sNo As Integer = _items.Count - 1 To 0 Step -1 '上位優先
            ' Shapes and handles are walked from the end so the most recently selected shape and
            ' its last handle win when several overlap the search box.
            Dim shape As SdoShape = _items(sNo)
            Dim editHandles As SdoShapeEditHandleCollection = shape.EditHandles
            If Not editHandles Is Nothing Then
                For hNo As Integer = editHandles.Count - 1 To 0 Step -1 '上位優先
                    Dim ehandle As SdoShapeEditHandle = editHandles(hNo)
                    ' Move handles that are locked are not hit-testable; locked handles of other
                    ' types still are.
                    If Not (ehandle.MoveLocked = True AndAlso ehandle.HandleType = SdoShapeEditHandleTypes.移動) Then
                        If SdoTools.PointInRect(searchRect, ehandle.Point.X, ehandle.Point.Y) = True Then
                            '見つかった時
                            foundShape = shape
                            ' With two or more independent selections the found handle's type is
                            ' forced to move, so dragging any handle moves the shapes instead of
                            ' deforming one.
                            foundEditHandle = editHandles(hNo)
                            If isPinFlag = True Then
                                foundEditHandle.HandleType = SdoShapeEditHandleTypes.移動  '独立選択図形が複数の場合は位置指定を強制
                            End If
                            ' Setting both counters to 0 ends both loops after the current step,
                            ' since Next then takes them to -1; this keeps the first hit instead
                            ' of letting a lower one overwrite it.
                            hNo = 0
                            sNo = 0
                        End If
                    End If
                Next
            End If
        Next

        Return foundShape
    End Function

#End Region

#Region "描画関連"
    ''' <summary>
    ''' Draws selection outlines and edit handles for each selected shape, with pens and brushes
    ''' taken from the draw arguments.
    ''' </summary>
    Public Sub Draw(ByVal d As SdoShapeSelectionDrawArgs)
        Dim device As SdoDevice = d.Device
        Dim g As Graphics = d.Device.Graph
        ' The visible world rectangle is grown by half a handle mark on every side so shapes just
        ' outside the view whose handle marks reach into it are still drawn.
        Dim sMX As Double = d.Device.GetWorldWidth(SdoConstants.SelectHandleMarkHarfPixel)
        Dim sMY As Double = d.Device.GetWorldHeight(SdoConstants.SelectHandleMarkHarfPixel)
        Dim range As SdoRectRegion = d.Device.ViewWorldRectRegion
        range.X1 -= sMX
        range.Y1 -= sMY
        range.X2 += sMX
        range.Y2 += sMY

        '位置指定図形の判定
        Dim isPinFlag As Boolean = IsParentShapeTwoOrMore()

        '描画
        For Each shape As SdoShape In Me._items
            With shape
                ' Shapes on layers that cannot be edited, or entirely outside the grown view, get
                ' neither outline nor handles.
                If .Layer.CanEdit = True AndAlso .ViewRectRegion.IsContact(range) = True Then
                    '選択描画
                    .DrawSelection(d)

                    '位置指定ハンドル
                    Dim pinHandle As New SdoShapeEditHandle(SdoShapeEditHandleTypes.None)

                    '描画する編集ハンドル群
                    If Not shape.EditHandles Is Nothing Then
                        For Each handle As SdoShapeEditHandle In shape.EditHandles
                            ' The pin handle is not drawn in this loop; the last one found is
                            ' remembered and drawn after the others so it sits on top with its own
                            ' pen.
                            If handle.PinFlag = True Then
                                pinHandle = handle
                            Else
                                ' Handles whose FunctionPointStatus is True are skipped entirely.
                                If handle.FunctionPointStatus = False Then
                                    '編集ハンドル全般
                                    '色とブラシ
                                    Dim pen As Pen = Nothing
                                    Dim isMark As Boolean = True
                                    ' Move handles, and every handle during multi-selection, use
                                    ' the move pen and are hidden when the page hides resize
                                    ' handles; adjust points use the adjust pen; all other handle
                                    ' types use the deform pen.
                                    If handle.HandleType = SdoShapeEditHandleTypes.移動 _
                                        OrElse isPinFlag = True Then
                                        '移動時または複数選択時
                                        If Page.IsResizeHandleHidden = True Then
                                            isMark = False
                                        End If
                                        pen = d.EditHandleMovePen
                                    ElseIf handle.HandleType = SdoShapeEditHandleTypes.調整点 Then
                                        'ジョイントの場合
                                        pen = d.EditHandleAdjustPen
                                    Else
                                        '単独調整時
                                        pen = d.EditHandleDeformPen
                                    End If

                                    '直接部分
                                    Dim devPoint As Point = device.GetDevicePoint(handle.Point)
                                    ' The mark is a square of twice the half size centred on the
                                    ' handle, with a white square one pixel larger outside it;
                                    ' e.g. for a half size of 3 at device point (100, 50) the
                                    ' marks are (97, 47, 6, 6) and (96, 46, 8, 8).
                                    If isMark = True Then
                                        Dim rectangle As New Rectangle(devPoint.X - SdoConstants.SelectHandleMarkHarfPixel, devPoint.Y - SdoConstants.SelectHandleMarkHarfPixel, SdoConstants.SelectHandleMarkHarfPixel * 2, SdoConstants.SelectHandleMarkHarfPixel * 2)
                                        Dim rectangleW As New Rectangle(devPoint.X - (SdoConstants.SelectHandleMarkHarfPixel + 1), devPoint.Y - (SdoConstants.SelectHandleMarkHarfPixel + 1), (SdoConstants.SelectHandleMarkHarfPixel + 1) * 2, (SdoConstants.SelectHandleMarkHarfPixel + 1) * 2)

                                        '塗りつぶす場合
                                        If handle.MoveLocked = True Then
                                            ' Locked handles are filled before the outline is
                                            ' drawn so the outline stays visible over the fill.
                                            g.FillRectangle(d.EditHandleLockedBrush, rectangle)
                                        End If

                                        '輪郭線
                                        g.DrawRectangle(pen, rectangle)
                                        g.DrawRectangle(System.Drawing.Pens.White, rectangleW)
                                    End If

                                    '結合中の図形を強調表示
                                    If isPinFlag = False Then
                                        ' Connection marks appear only outside multi-selection: a
                                        ' start or end handle gets a red square when the line end
                                        ' at that handle has connection info.
                                        Dim isMarkSnap As Boolean = False
                                        Select Case handle.HandleType
                                            Case SdoShapeEditHandleTypes.始点
                                                If shape.LineStartTipConnectionInfo Is Nothing = False Then
                                                    isMarkSnap = True
                                                End If
                                            Case SdoShapeEditHandleTypes.終点
                                                If shape.LineEndTipConnectionInfo Is Nothing = False Then
                                                    isMarkSnap = True
                                                End If
                                        End Select

                                        If isMarkSnap = True Then
                                            Dim markX As Integer = SdoConstants.DrawSnapMarkHarfPixel '四角のハーフサイズ(X方向)
                                            Dim markY As Integer = SdoConstants.DrawSnapMarkHarfPixel '四角のハーフサイズ(Y方向)
                                            Dim p As New Pen(System.Drawing.Color.Red, 2)
                                            g.DrawRectangle(p, devPoint.X - markX, devPoint.Y - markY, markX * 2 + 1, markY * 2 + 1)
                                            ' The pen is created and disposed per mark so no GDI
                                            ' pen outlives this call.
                                            p.Dispose()
                                        End If
                                    End If

                                End If
                            End If
                        Next
                    End If

                    '位置指定描画
                    If pinHandle.HandleType <> SdoShapeEditHandleTypes.None _
                        AndAlso Page.IsPinHandleHidden = False Then
                        ' The pin handle is drawn only if one was found, since its initial type is
                        ' None, and the page is not hiding pins; it gets no white outer square.
                        Dim devPoint As Point = device.GetDevicePoint(pinHandle.Point)
                        Dim rectangle As New Rectangle(devPoint.X - SdoConstants.SelectHandleMarkHarfPixel, devPoint.Y - SdoConstants.SelectHandleMarkHarfPixel, SdoConstants.SelectHandleMarkHarfPixel * 2, SdoConstants.SelectHandleMarkHarfPixel * 2)

                        '塗りつぶす場合
                        If pinHandle.MoveLocked = True Then
                            g.FillRectangle(d.EditHandleLockedBrush, rectangle)
                        End If

                        '輪郭線
                        g.DrawRectangle(d.EditHandlePinPen, rectangle)
                    End If
                End If
            End With
        Next
    End Sub

    Public Sub DrawMoving(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)
        ' Only shapes that pass CanMove are drawn at the offset, so a locked shape stays in place
        ' in the preview.
        For Each shape As SdoShape In Me.ToCanMoveShapeList
            shape.DrawMoving(d, offsetX, offsetY)
        Next
    End Sub
#End Region

#Region "コレクション変換"

    ''' <summary>
    ''' 選択コレクションを移動可能な図形のみの図形コレクションに変換します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToCanMoveShapeList() As SdoShapeList
        ' Keeps selection order and calls CanMove once per shape.
        Dim result As New SdoShapeList
        For Each sel As SdoShape In Me._items
            If Me.CanMove(sel) = True Then
                result.Add(sel)
            End If
        Next
        Return result
    End Function

#End Region

#Region "図形配置"

    ''' <summary>
    ''' 図形配置(ユーザー編集用)
    ''' </summary>
    ''' <param name="alignType">処理対象</param>
    ''' <remarks>
    ''' 図形配置されたすべての選択図形について移動の図形通知イベントを呼び出します
    ''' </remarks>
    Public Sub Align(ByVal alignType As SdoAlignTypes)
        ' An empty selection does nothing and creates no undo buffer.
        If Me.Count = 0 Then Exit Sub

        '処理前情報の取得
        Dim datas As New List(Of AlignDataType)
        Dim dataFlag As Boolean = False
        Dim targetPosition As Double = 0
        ' Children whose top-most ancestor is also selected are skipped so each tree moves once
        ' with its root; a child whose top-most ancestor is not selected is aligned on its own.
        For sNo As Integer = Me.Count - 1 To 0 Step -1 '上位優先
            Dim shape As SdoShape = Me._items(sNo)
            '親子の場合は子供は除外
            If shape.ParentShapeKey <> -1 Then
                If Me.Contains(shape.TopMost) Then
                    shape = Nothing
                End If
            End If
            If Not shape Is Nothing Then
                Dim shapeRect As SdoRectRegion = shape.RectRegion
                Dim sData As New AlignDataType
                sData.ShapeKey = shape.Key
                ' Left takes the smallest X1, Right the largest X2, Top the largest Y2 and every
                ' other type the smallest Y1; e.g. left align with X1 values 5, 2 and 8 targets 2,
                ' giving offsets -3, 0 and -6.
                Select Case alignType
                    Case SdoAlignTypes.Left
                        sData.Position = shapeRect.X1
                        If dataFlag = True Then
                            If sData.Position < targetPosition Then targetPosition = sData.Position
                        Else
                            targetPosition = sData.Position
                            dataFlag = True
                        End If
                    Case SdoAlignTypes.Right
                        sData.Position = shapeRect.X2
                        If dataFlag = True Then
                            If sData.Position > targetPosition Then targetPosition = sData.Position
                        Else
                            targetPosition = sData.Position
                            dataFlag = True
                        End If
                    Case SdoAlignTypes.Top
                        sData.Position = shapeRect.Y2
                        If dataFlag = True Then
                            If sData.Position > targetPosition Then targetPosition = sData.Position
                        Else
                            targetPosition = sData.Position
                            dataFlag = True
                        End If
                    Case Else
                        sData.Position = shapeRect.Y1
                        If dataFlag = True Then
                            If sData.Position < targetPosition Then targetPosition = sData.Position
                        Else
                            targetPosition = sData.Position
                            dataFlag = True
                        End If
                End Select
                datas.Add(sData)
            End If
        Next

        '移動バッファ取得
        Dim moveBuffer As SdoUndoBuffer = Page.UndoBuffers.Create
        Dim resultArgsList As New List(Of SdoOffsetCancelShapesEventArgs)

        '位置指定直接移動
        For dataNo As Integer = 0 To datas.Count - 1
            '移動オフセット計算
            Dim data As AlignDataType = datas(dataNo)
            Dim offset As Double = targetPosition - data.Position
            Dim o As New SdoPoint(0, 0)
            If alignType = SdoAlignTypes.Left OrElse alignType = SdoAlignTypes.Right Then
                o.X = offset
            Else
                o.Y = offset
            End If

            '移動開始
            If o.IsZero = False Then
                Dim shape As SdoShape = Shapes(data.ShapeKey)

                '図形移動
                Dim resultArgs As SdoOffsetCancelShapesEventArgs = Page.MoveShapesMoing(New SdoShapeList(shape), o, moveBuffer)
                resultArgsList.Add(resultArgs)
                If resultArgs.Cancel Then Exit For
            End If
        Next

        '移動完了用関数呼び出し
        Dim moveFlag As Boolean = True
        For Each _eventArgs As SdoOffsetCancelShapesEventArgs In resultArgsList
            ' Every collected result is finished with MoveShapesMoved; the buffer joins the undo
            ' history only if none of them returned False.
            If Page.MoveShapesMoved(_eventArgs, moveBuffer, Nothing) = False Then
                moveFlag = False
            End If
        Next

        '新しい移動バッファの追加
        If moveFlag = True Then
            Page.UndoBuffers.Add(moveBuffer)
        End If
    End Sub

#End Region

#Region "拡大率の変更"

    ''' <summary>
    ''' 図形を一斉に拡大縮小させる
    ''' </summary>
    ''' <param name="pin">固定点</param>
    ''' <param name="scaleXValue">拡大率(X方向)</param>
    ''' <param name="scaleYValue">拡大率(Y方向)</param>
    ''' <remarks></remarks>
    Public Sub ChangeScale(ByVal pin As SdoPoint, ByVal scaleXValue As Double, ByVal scaleYValue As Double)
        If Me.Count = 0 Then Exit Sub
        ' Only both factors being zero returns early; a single zero factor is still passed to
        ' ChangeScale.
        If scaleXValue = 0 AndAlso scaleYValue = 0 Then Exit Sub

        For sNo As Integer = Me.Count - 1 To 0 Step -1 '上位優先
            Dim shape As SdoShape = Me._items(sNo)
            '図形一覧から親子関係にある子の図形を除く
            '※親にも同じ処理をする
            If shape.ParentShapeKey <> -1 Then
                ' Children whose top-most ancestor is selected are left to that ancestor's
                ' ChangeScale, so no tree is scaled twice.
                If Me.Contains(shape.TopMost) Then
                    shape = Nothing
                End If
            End If

            ' Shapes that do not support scaling or are size-locked are skipped without affecting
            ' the others.
            If Not shape Is Nothing AndAlso shape.IsChangeScaleSupported = True AndAlso shape.SizeLocked = False Then
                shape.ChangeScale(pin, scaleXValue, scaleYValue)

                '変形後頂点探し（configure）
                shape.Refresh()
            End If
        Next
    End Sub

#End Region

#Region "親子図形コレクション"

    ''' <summary>
    ''' 選択されたすべての図形を含む図形コレクションを作成します(子図形含む)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToShapeList() As SdoShapeList
        ' Produces every selected shape plus all of its descendants, selected or not, in
        ' depth-first order from selection order.
        Dim result As New SdoShapeList
        For Each shape As SdoShape In Me
            ToShapeCollectionSub(result, shape)
        Next
        Return result
    End Function

    ''' <summary>
    ''' 図形取得用再帰関数
    ''' </summary>
    ''' <param name="shapeList">図形コレクション</param>
    ''' <param name="shape">追加図形</param>
    ''' <remarks></remarks>
    Protected Sub ToShapeCollectionSub(ByVal shapeList As SdoShapeList, ByVal shape As SdoShape)
        ' The Contains check prevents duplicates when both a parent and its child are selected,
        ' and stops the recursion on a shape already listed.
        If Not shapeList.Contains(shape) Then
            '親子図形コレクションに存在しない場合
            shapeList.Add(shape)
            For Each childKey As Integer In shape.ChildShapeKeys
                ' Children are looked up by key in the collection that owns the parent shape.
                ToShapeCollectionSub(shapeList, shape.OwnerCollection(childKey))
            Next
        End If
    End Sub

#End Region

#Region "選択全図形の最大四角範囲の取得および計算"

    ''' <summary>
    ''' 最外へのバウンディング矩形を返します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRangeRect() As SdoRectRegion
        Return GetRangeRect(False)
    End Function

    ''' <summary>
    ''' 最外へのバウンディング矩形を返します
    ''' </summary>
    ''' <param name="Independent">独立した選択図形の矩形のみから処理するかを指定します</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRangeRect(ByVal Independent As Boolean) As SdoRectRegion
        ' An empty selection returns the default region without InitMaxMin; otherwise every
        ' contributing shape's RectRegion widens the min/max bounds.
        Dim result As New SdoRectRegion
        If Me.Count = 0 Then Return result

        result.InitMaxMin()
        For Each shape As SdoShape In Me
            ' With Independent True, shapes whose parent or top-most ancestor is selected are left
            ' out, so only the outer bounds of each independent selection count.
            If Independent = True AndAlso Me.IsIndependentSelect(shape) Then
                result.AddMaxMin(shape.RectRegion)
            ElseIf Independent = False Then
                result.AddMaxMin(shape.RectRegion)
            End If
        Next
        Return result
    End Function

#End Region

#Region "図形の間隔を調整機能"

    ''' <summary>
    ''' 間隔を取得
    ''' </summary>
    ''' <param name="baseType">基準</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 全間隔が同一な場合は、その値を返します、違う場合は-1を返します
    ''' </remarks>
    Public Function GetInterval(ByVal baseType As SdoIntervalBaseTypes) As Double

        ' Returns -1 for an empty selection or uneven spacing, and 0 when fewer than two distinct
        ' positions exist, such as one shape.
        Dim result As Double = -1
        If Me.Count = 0 Then Return result

        '情報取得
        Dim datas(0) As AlignDataType
        Dim dataCount As Integer = Me.IntervalSub(baseType, datas)

        '間隔を求める
        result = 0
        For i As Integer = 1 To dataCount - 1
            ' Shapes sharing a position within IdenticalPointValue's tolerance count as one slot;
            ' e.g. left positions 0, 10, 10, 20 give 10, while 0, 10, 25 give -1.
            If SdoPoint.IdenticalPointValue(datas(i).Position, datas(i - 1).Position) = False Then
                If result = 0 Then
                    '二つ目以降の最初の場合
                    result = System.Math.Abs(datas(i).Position - datas(0).Position)
                Else
                    ' Each later gap is compared with the first one, so a single uneven gap makes
                    ' the whole result -1.
                    If SdoPoint.IdenticalPointValue(result, System.Math.Abs(datas(i).Position - datas(i - 1).Position)) = False Then
                        '間隔が一定でない場合
                        result = -1
                        Exit For
                    End If
                End If
            End If
        Next

        ' Rounding to four decimals hides floating-point noise from the subtraction; -1 and 0 are
        ' unaffected.
        result = System.Math.Round(result, 4, MidpointRounding.AwayFromZero)
        Return result
    End Function

    ''' <summary>
    ''' 間隔を設定
    ''' </summary>
    ''' <param name="baseType">基準</param>
    ''' <param name="interval">間隔</param>
    ''' <remarks></remarks>
    Public Sub SetInterval(ByVal baseType As SdoIntervalBaseTypes, ByVal interval As Double)
        If Me.Count = 0 Then Exit Sub
        ' A negative interval is ignored, keeping -1 from GetInterval from being applied as a
        ' spacing.
        If interval < 0 Then Exit Sub

        '情報取得
        Dim datas(0) As AlignDataType
        Dim dataCount As Integer = Me.IntervalSub(baseType, datas)

        '間隔変更
        Dim cutlength As Integer = 0
        ' The first sorted shape stays put and every other shape is placed at a multiple of the
        ' interval from it.
        Dim firstPosition As Double = datas(0).Position
        For dataNo As Integer = 1 To dataCount - 1
            '図形取り出し
            Dim data As AlignDataType = datas(dataNo)
            Dim shape As SdoShape = Me.Shapes(data.ShapeKey)

            '図形移動オフセット計算
            If SdoPoint.IdenticalPointValue(data.Position, datas(dataNo - 1).Position) = False Then cutlength += 1
            Dim movelength As Double
            ' Left and Bottom are sorted ascending so targets step forward; Right and Top are
            ' sorted descending so targets step backward.
            If baseType = SdoIntervalBaseTypes.Left OrElse baseType = SdoIntervalBaseTypes.Bottom Then
                movelength = firstPosition + (cutlength * interval) - data.Position
            Else
                movelength = firstPosition - (cutlength * interval) - data.Position
            End If

            '図形移動
            If baseType = SdoIntervalBaseTypes.Left OrElse baseType = SdoIntervalBaseTypes.Right Then
                ' Moves are applied directly per shape; unlike Align, no undo buffer is created
                ' here.
                shape.MoveOffset(movelength, 0)
            Else
                shape.MoveOffset(0, movelength)
            End If

            '変形後頂点探し（configure）
            shape.Refresh()
        Next
    End Sub

    ''' <summary>
    ''' 間隔一覧サブ関数
    ''' </summary>
    ''' <param name="baseType">基準</param>
    ''' <param name="datas">取得した位置データ(Return)</param>
    ''' <returns>取得数</returns>
    ''' <remarks></remarks>
    Protected Function IntervalSub(ByVal baseType As SdoIntervalBaseTypes, ByRef datas() As AlignDataType) As Integer

        '取得
        ReDim datas(Me.Count - 1)
        ' The array is sized for the whole selection, but only the first dataCount entries are
        ' filled because children whose top-most ancestor is selected are skipped.
        Dim dataCount As Integer = 0
        For sNo As Integer = Me.Count - 1 To 0 Step -1 '上位優先
            Dim shape As SdoShape = Me._items(sNo)

            '図形一覧から親子関係にある子の図形を除く
            If shape.ParentShapeKey <> -1 Then
                If Me.Contains(shape.TopMost) Then
                    shape = Nothing
                End If
            End If

            If Not shape Is Nothing Then
                Dim shapeRect As SdoRectRegion = shape.RectRegion
                With datas(dataCount)
                    Select Case baseType
                        Case SdoIntervalBaseTypes.Left
                            .Position = shapeRect.X1
                        Case SdoIntervalBaseTypes.Right
                            .Position = shapeRect.X2
                        Case SdoIntervalBaseTypes.Top
                            .Position = shapeRect.Y2
                        Case Else
                            .Position = shapeRect.Y1
                    End Select
                    .ShapeKey = shape.Key
                End With
                dataCount += 1
            End If
        Next

        '昇順で並び替え
        For oNo As Integer = 0 To dataCount - 2
            ' Selection sort, ascending for Left and Bottom and descending for Right and Top, so
            ' datas(0) is the anchor that SetInterval keeps fixed.
            Dim min As Integer = oNo
            For tNo As Integer = oNo + 1 To dataCount - 1
                If baseType = SdoIntervalBaseTypes.Left OrElse baseType = SdoIntervalBaseTypes.Bottom Then
                    If datas(tNo).Position < datas(min).Position Then
                        min = tNo
                    End If
                Else
                    If datas(tNo).Position > datas(min).Position Then
                        min = tNo
                    End If
                End If
            Next
            If min <> oNo Then
                Dim temp As AlignDataType
                temp = datas(oNo)
                datas(oNo) = datas(min)
                datas(min) = temp
            End If
        Next

        Return dataCount
    End Function

    ''' <summary>
    ''' 頂点の形状変更できる図形を純粋に取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetShapeListOfLineEdit() As SdoShapeList
        ' Scans independent selections until the second one; each top-level one is added, so the
        ' list holds zero, one or two shapes, and an independent child counts toward the limit
        ' without being added.
        Dim result As New SdoShapeList

        '存在数チェック
        Dim count As Integer = 0
        For Each shape As SdoShape In Me
            If Me.IsIndependentSelect(shape) Then
                If shape.ParentShapeKey = -1 Then
                    '形状変更できるグループを選択した場合
                    result.Add(shape)
                End If

                count += 1
                If count >= 2 Then
                    '二つ以上存在している
                    Exit For
                End If
            End If
        Next

        Return result
    End Function

#End Region

#Region "選択図形の親子関係すべてを終端まで追加したものを返す"

    Public Function GetAllSelectedShapeList() As SdoShapeList
        ' Nothing means no tree filter, so shapes of every selected top-most ancestor are
        ' returned.
        Return GetAllSelectedShapeList(Nothing)
    End Function

    ''' <summary>
    ''' Walks every shape on the page in page order and keeps those whose top-most ancestor is
    ''' selected; when topMostShape is given, only shapes under that exact ancestor instance are
    ''' kept.
    ''' </summary>
    Public Function GetAllSelectedShapeList(ByVal topMostShape As SdoShape) As SdoShapeList
        Dim result As New SdoShapeList
        For Each s As SdoShape In _page.Shapes
            Dim ps As SdoShape = s.TopMost
            If Me.Contains(ps) Then
                If topMostShape Is Nothing OrElse ps Is topMostShape Then
                    result.Add(s)
                End If
            End If
        Next
        Return result
    End Function

#End Region

#Region "選択図形の再確認"

    ''' <summary>
    ''' 選択図形の再確認（親子図形が親しか単独選択されていない場合は解除する）
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Refresh()
        Dim addList As New SdoShapeList
        ' A copy of _items is walked backwards because Remove can drop several entries.
        ' Additions are collected in addList and made after the loop, so new entries are not
        ' revisited.
        Dim items As SdoShape() = Me._items.ToArray()
        For sNo As Integer = items.Length - 1 To 0 Step -1 '上位優先
            Dim shape As SdoShape = items(sNo)
            ' For a selected top-level shape, descendants marked ParentAsync that are not yet
            ' selected become candidates to add.
            If shape.ParentShapeKey = -1 Then
                '単独選択の場合
                Dim tree As SdoShapeList = shape.GetAllChildShapeList
                For Each child As SdoShape In tree
                    '追加候補になっている場合
                    If child.ParentAsync = True AndAlso Not Me._items.Contains(child) Then
                        addList.Add(child)
                    End If
                Next
            Else
                '親子選択図形の場合
                If shape.ParentAsync = False Then '同期中でないのの場合
                    ' A selected child whose ParentAsync is False is deselected, and Remove also
                    ' drops its selected descendants; entries already removed this way are ignored
                    ' when the copy reaches them because Remove checks Contains.
                    Me.Remove(shape)
                End If
            End If
        Next

        '追加候補を追加
        For Each shape As SdoShape In addList
            Me.Add(shape)
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Holds the position on the alignment axis and the shape key; as a structure it is copied by
    ''' value, so the swap in IntervalSub exchanges whole entries.
    ''' </summary>
    Protected Structure AlignDataType
        Public Position As Double
        Public ShapeKey As Integer
    End Structure

End Class
