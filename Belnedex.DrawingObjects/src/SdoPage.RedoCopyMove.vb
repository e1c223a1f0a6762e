' Replays the next entry of the page's undo history and carries out copy, move, handle-drag,
' parallel-copy and corner-molding edits, each of which records an undo buffer. Each editing
' method snapshots shapes into an undo buffer before changing them, then raises a cancellable
' "-ing" event. On cancel, it either re-imports the snapshots or removes the new copies. Otherwise
' it pushes the buffer onto _undoBuffers and raises the matching "-ed" event. After copies and
' moves, line-tip connection data is checked again, so line ends stay attached to whatever they
' point at. Every public path ends by redrawing and raising OnShapeSelected.
Imports System.Drawing
Imports System.Drawing.Printing
Imports Belnedex.DrawingObjects.BaseCollections
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Windows.Forms

Partial Public NotInheritable Class SdoPage
    Implements IDisposable

#Region "フィールド"
#Region "非シリアル化フィールド"

#End Region

#End Region

#Region "メソッド"
#Region "public Sdo操作メソッド"
    ''オブジェクトコレクションへのオブジェクトの追加処理は SdoShapeCollection 参照

#Region "オブジェクト操作メソッド(コピー,移動,削除,プロパティ変更)"


    ''並行コピー時の線端アタッチ
    ''コピー対象オブジェクト  変更する線端情報



#Region "public コピーメソッド (クリップボード経由,オフセットコピー(及び複数貼付),コーナー成形, 回転コピー)"

    ''' <summary>
    ''' Applies the buffer at the new history position and swaps each edited item's stored data with
    ''' the live state it replaces, so the same buffer item holds what an undo needs. Shape adds and
    ''' edits are applied in a first pass. Deletions are only collected there and carried out after
    ''' creates and edits have been repaired and refreshed.
    ''' </summary>
    Public Sub Redo()
        '状態変更前チェック
        _undoBuffers.MoveNext()

        ' ActiveItem is read after MoveNext, so the replayed buffer is the one just ahead of the
        ' previous position.
        Dim ubuffer As SdoUndoBuffer = _undoBuffers.ActiveItem

        '履歴再生でリストア画面用オブジェクトリスト (作成オブジェクト)
        Dim changedLayerList As New List(Of SdoLayer)

        'Shapeのキー
        Dim shapeKeyList As New HashSet(Of Integer)

        'Order反映用
        Dim shapeOrderInfoList As New List(Of UndoOrderInfo)

        '画面用オブジェクトリスト 作成オブジェクトリスト
        Dim createShapes As New SdoShapeList

        '画面用オブジェクトリスト 削除オブジェクトリスト
        Dim deleteShapes As New SdoShapeList

        '画面用オブジェクトリスト 編集オブジェクトリスト
        Dim editShapes As New SdoShapeList

        ' Items are walked in recorded order. Layer adds and deletes take effect immediately,
        ' while shape deletes are deferred to the deletion block further down.
        For i As Integer = 0 To ubuffer.Count - 1
            Dim bufferIten As SdoUndoBufferItem = ubuffer(i)

            ' Every item that is not a Shape item is handled as a layer item in the Else branch.
            If bufferIten.ObjectType = SdoUndoObjectTypes.Shape Then
                'オブジェクト変更

                'Perform action
                Select Case bufferIten.Action
                    ' The shape is recreated under its recorded key, not a new one, so keys stored
                    ' in other buffer items still resolve. The position -1 is passed here, and the
                    ' real stacking order is set later by the order-restoration loop.
                    Case SdoUndoActionTypes.Add
                        'オブジェクト登録

                        'SdoShapeオブジェクト生成
                        Dim shapeFromBuffer As SdoShape = SdoShape.FromSerializeData(bufferIten.ShapeSerializeDatas)

                        ''オブジェクトコレクションへ登録
                        Dim o As SdoShape = _shapes.Add(shapeFromBuffer.ShapeType, bufferIten.ShapeKey, -1)
                        ''プロパティ上書き
                        o.Import(shapeFromBuffer)
                        ''Tagインポート
                        o.Tag = bufferIten.ShapeTag

                        ''整列情報用
                        shapeKeyList.Add(o.Key)

                        ' ShapePrevKey is the key of the shape that came just before this one when
                        ' the buffer was recorded. It feeds the order-restoration loop below.
                        shapeOrderInfoList.Add(New UndoOrderInfo(o, bufferIten.ShapePrevKey))

                        ''画面：作成成オブジェクトリストに追加
                        createShapes.Add(o)

                    ' Only looked up here. The shape stays in the collection until OnShapeDeleting
                    ' has had a chance to cancel.
                    Case SdoUndoActionTypes.Delete
                        'オブジェクト削除

                        ''オブジェクトコレクションからオブジェクト取得
                        Dim o As SdoShape = _shapes.Item(bufferIten.ShapeKey)

                        ''画面：削除オブジェクトリストに追加
                        deleteShapes.Add(o)

                    ' Snapshots the live shape and its predecessor key, applies the buffered
                    ' state, and then writes the snapshot back into the buffer item. Running the
                    ' item in the opposite direction later therefore restores the pre-redo state.
                    Case SdoUndoActionTypes.Edit
                        'オブジェクト編集

                        'Undoバッファのキー
                        Dim shapeKey As Integer = bufferIten.ShapeKey

                        ' A shape that is already gone, for example removed by an earlier item in
                        ' the same buffer, is skipped silently.
                        If _shapes.Contains(shapeKey) Then

                            ''オブジェクトコレクションからオブジェクト取得
                            Dim o As SdoShape = _shapes.Item(shapeKey)
                            ''Undoシリアライズデータ生成
                            Dim serializeData As SdoSerializeData = o.Serialize(False)
                            ''順序
                            Dim prevKey As Integer = _shapes.PreviousKey(shapeKey)

                            ' The serialized data is imported into the existing object rather than
                            ' replacing it, so references held elsewhere to this SdoShape stay
                            ' valid.
                            Dim shapeFromBuffer As SdoShape = SdoShape.FromSerializeData(bufferIten.ShapeSerializeDatas)
                            ''プロパティ上書き
                            o.Import(shapeFromBuffer)
                            ''Tagインポート
                            o.Tag = bufferIten.ShapeTag

                            ''選択リストから取り除き
                            _selection.Remove(shapeKey)
                            ''整列情報用
                            shapeKeyList.Add(o.Key)

                            shapeOrderInfoList.Add(New UndoOrderInfo(o, bufferIten.ShapePrevKey))

                            ''バッファ更新
                            bufferIten.ShapeSerializeDatas = serializeData
                            ' The predecessor captured before the import is stored, not the one
                            ' being applied, which keeps the buffer item reversible.
                            bufferIten.ShapePrevKey = prevKey

                            ''画面：編集オブジェクトリストに追加
                            editShapes.Add(o)

                        End If

                End Select


            Else
                'レイヤー変更

                Select Case bufferIten.Action
                    ' The layer is re-added under its recorded key, and SetIndex puts it back at
                    ' its recorded position. The layer is collected in changedLayerList, which is
                    ' handed to the ShapeAdding event arguments.
                    Case SdoUndoActionTypes.Add
                        'レイヤー追加

                        Dim layerFromBuffer As SdoLayer = FixedKeyObjectItemBase(Of SdoLayerCollection, Integer, SdoLayer).Deserialize(bufferIten.LayerSerializeDatas)

                        'レイヤーコレクションに追加
                        Dim newlayer As SdoLayer = _layers.Add(bufferIten.LayerKey)
                        ''プロパティ上書き
                        newlayer.Import(layerFromBuffer)
                        ''Tagインポート
                        newlayer.Tag = bufferIten.LayerTag
                        ''インデックスの設定
                        newlayer.SetIndex(bufferIten.LayerIndex)


                        ''画面用：作成成オブジェクトリストに追加
                        changedLayerList.Add(newlayer)

                    ' Layer deletes are applied at once, unlike shape deletes, and raise no event
                    ' here.
                    Case SdoUndoActionTypes.Delete
                        'レイヤー削除

                        ''レイヤーコレクションから削除
                        _layers.Remove(bufferIten.LayerKey)


                    ' Uses the same swap as the shape Edit case. The current layer bytes replace
                    ' the buffered bytes after the buffered state has been imported.
                    Case SdoUndoActionTypes.Edit
                        'レイヤー変更

                        'レイヤーが存在する場合
                        '（直前のレイヤー削除で同時に削除された場合は処理を行わない）
                        If _layers.Contains(bufferIten.LayerKey) Then
                            'Undoするために現在のレイヤーをシリアライズ
                            Dim serializeData As Byte() = _layers.Item(bufferIten.LayerKey).Serialize

                            'Redoするためにシリアライズされたレイヤデータを逆シリアライズ
                            Dim layerFromBuffer As SdoLayer = FixedKeyObjectItemBase(Of SdoLayerCollection, Integer, SdoLayer).Deserialize(bufferIten.LayerSerializeDatas)

                            'レイヤコレクションから対象レイヤを取得⇒インポート⇒Tag更新
                            _layers.Item(bufferIten.LayerKey).Import(layerFromBuffer)
                            ' Tag is set separately because Import alone is not relied on to carry
                            ' it.
                            _layers.Item(bufferIten.LayerKey).Tag = bufferIten.LayerTag

                            ''バッファのシリアライズデータを更新
                            bufferIten.LayerSerializeDatas = serializeData
                        End If
                End Select
            End If
        Next

        ' Restores stacking order by placing each shape right after its recorded predecessor. A
        ' shape can only be placed once its predecessor is no longer waiting in shapeKeyList. For
        ' example, if B was recorded before A with B.prev = A and A.prev = -1, the first pass
        ' skips B and places A, and the second pass places B after A.
        If shapeOrderInfoList.Count > 0 Then
            'オブジェクト前後関係復元

            '前後関係復元 カウント重複ループ抑止用
            Do While shapeOrderInfoList.Count <> 0
                ' The key count before each pass lets the end of the pass detect that no shape
                ' could be placed.
                Dim curCount = shapeKeyList.Count
                ' The list is reversed before every pass and then walked from the end. The first
                ' pass therefore handles entries in recorded order, and the direction alternates
                ' on later passes. Walking backwards keeps RemoveAt from shifting entries that
                ' have not yet been visited.
                shapeOrderInfoList.Reverse()
                For i As Integer = shapeOrderInfoList.Count - 1 To 0 Step -1
                    Dim o As UndoOrderInfo = shapeOrderInfoList(i)
                    If _shapes.Contains(o.Shape.Key) Then
                        ' Placement waits while the predecessor is itself still pending in this
                        ' batch. A predecessor outside the batch counts as already in place.
                        If Not shapeKeyList.Contains(o.ShapePrevKey) Then
                            If o.ShapePrevKey = -1 Then
                                _shapes.SetOrderFront(o.Shape, Nothing)
                            Else
                                If Me._shapes.Contains(o.ShapePrevKey) Then
                                    Me._shapes.SetOrderFront(o.Shape, Me._shapes.Item(o.ShapePrevKey))
                                End If
                            End If
                            shapeKeyList.Remove(o.Shape.Key)
                            shapeOrderInfoList.RemoveAt(i)
                        End If
                    Else
                        shapeKeyList.Remove(o.Shape.Key)
                        shapeOrderInfoList.RemoveAt(i)
                    End If
                Next
                ' No progress in a full pass means the remaining entries wait on each other.
                ' Clearing the set makes every remaining entry placeable on the next pass, so the
                ' loop always terminates.
                If shapeKeyList.Count = curCount Then
                    shapeKeyList.Clear()
                End If
            Loop
        End If

        ' Recreated shapes may name parents or children that no longer exist, so their relations
        ' are pruned before anything is refreshed or redrawn.
        If createShapes.Count > 0 Then
            '信頼できないオブジェクトへの対策
            'create処理では、親オブジェクトの情報に応じて子も生成しなければならないので
            '画面再表示前に実施が必要。

            OrganizeParentChildRelationship(createShapes)
            'ParentShape再設定で関連オブジェクトのキャッシュ情報を最新に
            For Each shape As SdoShape In createShapes
                ' Reassigning the same parent after clearing the key goes through the ParentShape
                ' setter again, which re-links the cached relation data for both sides.
                If shape.ParentShapeKey <> -1 Then
                    Dim parent As SdoShape = shape.ParentShape
                    shape.ParentShapeKey = -1
                    shape.ParentShape = parent
                End If
            Next

            ' Refresh is called on the topmost ancestor, so several children of one parent trigger
            ' only one refresh of that tree.
            Dim processedUpperMostShapeKey As New HashSet(Of Integer)
            For Each shape As SdoShape In createShapes
                Dim targetShape As SdoShape = shape
                If shape.ParentShapeKey <> -1 Then
                    '編集Shape一覧は親子関係がある場合一覧には親のみ含まれる
                    targetShape = shape.TopMost
                End If
                If Not processedUpperMostShapeKey.Contains(targetShape.Key) Then
                    processedUpperMostShapeKey.Add(targetShape.Key)
                    '再生反映
                    targetShape.Refresh(True)
                End If
            Next


            '11587 残り対応
        End If

        ' Edited shapes get the same relation pruning as created ones. Entries whose shapes have
        ' left the collection are then dropped before refresh and before the ShapeRestoring event.
        If editShapes.Count > 0 Then
            '信頼できないオブジェクトへの対策
            'create処理では、親オブジェクトの情報に応じて子も生成しなければならないので
            '画面再表示前に実施が必要。
            OrganizeParentChildRelationship(editShapes)

            '削除岳親子関係が解消されたケース以外で有効な物のみ抽出
            '（削除による解消時の復元対象は子オブジェクト分validがTrueになるため、一覧には親子関係がある場合含まれない）
            For i As Integer = editShapes.Count - 1 To 0 Step -1
                ' Walks backwards so RemoveAt does not skip the next entry.
                If Not Me.Shapes.Contains(editShapes(i).Key) Then
                    editShapes.RemoveAt(i)
                End If
            Next

            '12205
            'ParentShape再設定で関連オブジェクトのキャッシュ情報を最新に
            Dim processedUpperMostShapeKey As New HashSet(Of Integer)
            For Each shape As SdoShape In editShapes
                Dim targetShape As SdoShape = shape
                If shape.ParentShapeKey <> -1 Then
                    '編集Shape一覧は親子関係がある場合一覧には親のみ含まれる
                    targetShape = shape.TopMost
                End If
                If Not processedUpperMostShapeKey.Contains(targetShape.Key) Then
                    processedUpperMostShapeKey.Add(targetShape.Key)
                    '再生反映
                    targetShape.Refresh(True)
                End If
            Next
        End If


        ' Deletion runs only after the create and edit steps, so shapes recreated by this buffer
        ' are already in place when predecessors and parents are resolved.
        If deleteShapes.Count > 0 Then
            '対象データをオブジェクトコレクションから削除

            Dim args As New SdoCancelShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, deleteShapes, Nothing)
            OnShapeDeleting(args)

            ' A handler can cancel, and the handler's ShapeList is used rather than deleteShapes,
            ' so handlers may also narrow or extend the set.
            If Not args.Cancel Then
                For Each shape As SdoShape In args.ShapeList
                    ' Selection is cleared per shape first, so no selection entry points at a
                    ' removed shape. The False argument is passed because this removal is part of
                    ' a redo and must not itself add an undo record.
                    _selection.Remove(shape.Key)
                    '12145
                    'Undoの生成を内包するため、Undo発生を避ける
                    _shapes.Remove(shape.Key, False)
                Next

                OnShapeDeleted(New SdoShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, args.ShapeList, Nothing))
            End If
        End If

        ' The created shapes are already in the collection. A cancel here only suppresses
        ' OnShapeAdded and does not undo the additions.
        If createShapes.Count > 0 Then
            '復元データをオブジェクトコレクションへ登録

            Dim args As New SdoCancelShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, changedLayerList, createShapes, Nothing)
            OnShapeAdding(args)

            If Not args.Cancel Then
                OnShapeAdded(New SdoShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, args.ShapeList, Nothing))
            End If
        End If

        ' Raised only for edited shapes that survived the pruning above.
        If editShapes.Count > 0 Then
            '復元データで置き換えられたShapeを通知

            Dim args As New SdoShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, editShapes, Nothing)
            OnShapeRestoring(args)
        End If

        '選択クリア
        _selection.Clear()

        '再描画
        Draw()

        'オブジェクト未選択
        OnShapeSelected(EventArgs.Empty)

    End Sub
    '12209

    ''' <summary>
    ''' オブジェクトリスト中の親子関係を改めて構成。リスト中に含まれるが、子と親の前後関係が子>親なケースを考慮
    ''' </summary>
    ''' <param name="shapeList">改めて親子関係が構成済みのShapeList</param>
    ''' <remarks></remarks>
    Public Sub OrganizeParentChildRelationship(shapeList As SdoShapeList)
        ' Applies the single-shape repair to each entry. The order within the list does not matter
        ' because each call checks only the collection.
        For Each o As SdoShape In shapeList
            OrganizeParentChildRelationship(o)
        Next
    End Sub

    ''' <summary>
    ''' 単一オブジェクトの親子関係を改めて構成。リスト中に含まれるが、子と親の前後関係が子>親なケースを考慮
    ''' </summary>
    ''' <param name="shape">改めて親子関係が構成済みのShape</param>
    ''' <remarks></remarks>
    Public Sub OrganizeParentChildRelationship(shape As SdoShape)
        ' Drops child keys that no longer exist in the page collection. Walking backwards keeps
        ' RemoveAt from shifting unvisited keys.
        If shape.ChildShapeKeys.Count > 0 Then
            For i As Integer = shape.ChildShapeKeys.Count - 1 To 0 Step -1
                Dim childKey As Integer = shape.ChildShapeKeys(i)
                If Not _shapes.Contains(childKey) Then
                    shape.ChildShapeKeys.RemoveAt(i)
                End If
            Next
        End If
        ' A parent key that does not resolve is cleared through the ParentShape setter, not by
        ' writing the key directly.
        If shape.ParentShapeKey <> -1 Then
            If Not _shapes.Contains(shape.ParentShapeKey) Then
                shape.ParentShape = Nothing
            End If
        End If
    End Sub

    ''' <summary>オブジェクトコピー。コピーオブジェクトは移動や編集を実施せず、選択のみ実施。</summary>
    ''' <param name="sourceAllShapeList">コピー対象元のシェイプリスト(消える可能性のある、コレクションから直接取り出したもの等は不可)</param>
    ''' <param name="offset">オフセット</param>
    ''' <param name="copyCount">複製数　※複製数は並行複写時のみ</param>
    ''' <param name="copyShapeSelect">複写後のシェイプ選択状態</param>
    ''' <returns>成否</returns>
    ''' <remarks></remarks>
    Public Function CopyShapes(sourceAllShapeList As SdoShapeList, offset As SdoPoint, copyCount As Integer, copyShapeSelect As Boolean) As Boolean
        ' Plain copy with no line-tip reattachment, because Nothing skips both line-tip steps.
        Return CopyShapes(sourceAllShapeList, offset, copyCount, copyShapeSelect, Nothing)
    End Function


    ''' <summary>
    ''' オブジェクトコピー。コピーオブジェクトは移動や編集を実施せず、選択のみ実施。｡
    ''' 並行コピー時の線端情報も反映。
    ''' </summary>
    ''' <param name="sourceAllShapeList">コピー対象元のシェイプリスト(消える可能性のある、コレクションから直接取り出したもの等は不可)</param>
    ''' <param name="offset">オフセット</param>
    ''' <param name="copyCount">複製数　※複製数は並行複写時のみ</param>
    ''' <param name="copyShapeSelect">複写後のシェイプ選択状態</param>
    ''' <param name="lineTipConnectionInfoDic">線端コピー情報</param>
    ''' <returns>成否</returns>
    ''' <remarks></remarks>
    Public Function CopyShapes(sourceAllShapeList As SdoShapeList, offset As SdoPoint, copyCount As Integer, copyShapeSelect As Boolean, lineTipConnectionInfoDic As Dictionary(Of SdoShape, SdoLineTipConnectionInfo())) As Boolean

        ' Stays False when nothing could be copied, when copyCount is zero or less, or when
        ' OnShapeAdding cancels.
        Dim ret As Boolean = False

        'クリップボード経由コピーではなくFixShapeListで最新情報を取得したうえでコピーをする必要があるので、取得する。
        Dim targetShapeList As New SdoShapeList

        'コピー対象オブジェクトリスト コピー非対応は除外。
        For Each shape As SdoShape In sourceAllShapeList
            ' Shapes that do not support copying, and the 図面間表示位置同期点 type, are filtered out before
            ' any copy is made.
            If shape.IsCopySupported AndAlso shape.ShapeType <> SdoShapeTypes.図面間表示位置同期点 Then
                targetShapeList.Add(shape)
            End If
        Next

        ' Maps each new copy to the line-tip info of its source. Copies are new objects on every
        ' round, so the Add below never meets a duplicate key.
        Dim changedLineTipShapes As New Dictionary(Of SdoShape, SdoLineTipConnectionInfo())
        Dim newShapeList As New SdoShapeList
        ' Each round copies the whole filtered list once. Only root shapes are offset, by offset
        ' times (round + 1). With offset (10,5) and copyCount 3, the copies land at +(10,5),
        ' +(20,10) and +(30,15); children follow their moved parent.
        For i As Integer = 0 To copyCount - 1
            ' The line-tip pairing below uses index j in both lists, so it relies on AddShapesCopy
            ' returning copies in the same order as targetShapeList.
            Dim copiedShapes As SdoShapeList = _shapes.AddShapesCopy(targetShapeList, Nothing, Nothing)
            For Each sdo As SdoShape In copiedShapes
                '親がいないオブジェクト(子オブジェクトは親の移動に伴い移動)
                If sdo.ParentShapeKey = -1 Then
                    '★オフセットを(複製数＋1)倍して適用
                    sdo.MoveOffset((offset.X * (i + 1)), (offset.Y * (i + 1)))
                    sdo.Refresh()
                End If
            Next

            ' All rounds collect into one list, so a single undo buffer and a single add event
            ' cover every copy.
            newShapeList.AddRange(copiedShapes)
            If lineTipConnectionInfoDic IsNot Nothing Then
                For j As Integer = 0 To targetShapeList.Count - 1
                    Dim key As SdoShape = targetShapeList(j)
                    If lineTipConnectionInfoDic.ContainsKey(key) Then
                        changedLineTipShapes.Add(copiedShapes(j), lineTipConnectionInfoDic(key))
                    End If
                Next
            End If
        Next

        ' When nothing was copied, no undo buffer is created. The method still redraws and returns
        ' False.
        If newShapeList.Count > 0 Then
            'コピー後処理

            Dim undoBuffer As SdoUndoBuffer = _undoBuffers.Create

            '並行複写のオフセットをここで反映
            Dim args As New SdoOffsetCancelShapesEventArgs(ShapeEventActionTypes.Paste, undoBuffer, offset, newShapeList, _activeActionArgument)

            ' Handlers may cancel, and may change ShapeList or LayerList, which are what the undo
            ' entries are built from.
            OnShapeAdding(args)

            ' Line tips are reattached only after the copies have been accepted, so a copy whose
            ' end lands exactly on a connected location gets its own connection info.
            If Not args.Cancel Then

                '並行複写時の線端情報反映
                If lineTipConnectionInfoDic IsNot Nothing Then
                    '11667
                    UpdateChangedLineTipInfo(args.ShapeList, changedLineTipShapes)
                End If

                ' Each accepted copy is recorded as an Add. Redo re-adds shapes from Add items,
                ' and undo presumably removes them.
                For Each shape As SdoShape In args.ShapeList
                    '★Undoバッファに複写先アイテムを追加
                    undoBuffer.AddShape(SdoUndoActionTypes.Add, shape.Key, False, False)
                Next

                For Each layer As SdoLayer In args.LayerList
                    '★Undoバッファに複写先アイテムを追加
                    undoBuffer.AddLayer(SdoUndoActionTypes.Add, layer)
                Next

                'Undoバッファ追加
                _undoBuffers.Add(undoBuffer)

                '11488
                Dim createdArgs = New SdoShapesEventArgs(ShapeEventActionTypes.Paste, undoBuffer, args.ShapeList, _activeActionArgument)

                ' Raised after the buffer is pushed, so handlers see the copy already in the
                ' history.
                OnShapeAdded(createdArgs)

                '複写後素を選択
                If copyShapeSelect Then
                    ' Clears the current selection before selecting copies; when copyShapeSelect
                    ' is False, the previous selection is left as it was.
                    _selection.Clear()
                    For Each shape As SdoShape In createdArgs.ShapeList
                        shape.Select()
                    Next
                End If

                ret = True

            Else
                '11716
                For Each oneShape In newShapeList
                    'キャンセル時、オブジェクトコレクションから削除
                    '　但し、オブジェクトコレクションから削除を行った場合、
                    If oneShape.ParentShapeKey = -1 Then
                        ' On cancel, only root copies are removed directly, and the True argument
                        ' is passed to Remove. Children are expected to go with their parent.
                        _shapes.Remove(oneShape, True)
                    End If
                Next
            End If
        End If

        '再描画
        Draw()

        'オブジェクト選択解除
        OnShapeSelected(EventArgs.Empty)

        Return ret
    End Function

    ''' <summary>オブジェクト移動</summary>
    ''' <param name="targetShapeList">移動対象Shapeリスト</param>
    ''' <param name="offset">オフセット・</param>
    Public Function MoveShapes(targetShapeList As SdoShapeList, offset As SdoPoint) As Boolean
        ' Move with no line-tip reattachment step.
        Return MoveShapes(targetShapeList, offset, Nothing)
    End Function

    ''' <summary>オブジェクト移動</summary>
    ''' <param name="targetShapeList">移動対象Shapeリスト</param>
    ''' <param name="offset">オフセット</param>
    ''' <param name="lineTipConnectionInfoDic">線端コピー情報</param>
    Public Function MoveShapes(targetShapeList As SdoShapeList, offset As SdoPoint, lineTipConnectionInfoDic As Dictionary(Of SdoShape, SdoLineTipConnectionInfo())) As Boolean

        ' The buffer is filled during the move but is pushed only if the move is accepted and
        ' actually recorded something.
        Dim undoBuffer As SdoUndoBuffer = _undoBuffers.Create

        ' The move and its Moving event happen first. MoveShapesMoved then either commits the move
        ' or rolls it back from the same buffer.
        Dim eventArgs As SdoOffsetCancelShapesEventArgs = MoveShapesMoing(targetShapeList, offset, undoBuffer)

        Dim ret As Boolean = MoveShapesMoved(eventArgs, undoBuffer, lineTipConnectionInfoDic)

        ' An empty buffer means every shape was skipped, so it is not added to history.
        If ret AndAlso undoBuffer.Count <> 0 Then
            _undoBuffers.Add(undoBuffer)
        End If
        'Undoバッファ操作

        '11360
        'Undo記録完了

        '再描画
        Draw()

        '選択解除
        OnShapeSelected(EventArgs.Empty)

        Return ret
    End Function

    ''' <summary>オブジェクト移動</summary>
    ''' <param name="targetShapeList">移動対象Shapeリスト</param>
    ''' <param name="offset">オフセット</param>
    ''' <param name="undoBuffer">undobuffer</param>
    Friend Function MoveShapesMoing(targetShapeList As SdoShapeList, offset As SdoPoint, undoBuffer As SdoUndoBuffer) As SdoOffsetCancelShapesEventArgs
        '移動処理

        For Each shape As SdoShape In targetShapeList
            ' A child is skipped when its topmost ancestor is also in the list, because moving the
            ' ancestor moves it. Moving the child as well would shift it twice, and recording it
            ' separately would double-restore it on cancel.
            Dim validFlg As Boolean = True
            If shape.ParentShapeKey <> -1 Then
                '12119 Cancel時の戻り不具合
                '同時に移動するのであれば親のみAdd、移動はMoveOffset時の子も適用で反映可能
                If targetShapeList.Contains(shape.TopMost) Then
                    validFlg = False
                End If
            End If
            ' The Edit entry is recorded before MoveOffset, so the buffer holds the pre-move state
            ' used for undo and for the cancel rollback.
            If validFlg Then
                'Undo記録
                undoBuffer.AddShape(SdoUndoActionTypes.Edit, shape.Key, True, False)
                shape.MoveOffset(offset.X, offset.Y)
                '★11489
                shape.Refresh()
            End If
        Next


        ' Handlers receive a copy of the list, so their changes to ShapeList do not alter the
        ' caller's targetShapeList.
        Dim shapeList As New SdoShapeList(targetShapeList)
        Dim eventArgs As New SdoOffsetCancelShapesEventArgs(ShapeEventActionTypes.Move, undoBuffer, offset, shapeList, _activeActionArgument)
        ' Handlers can cancel through eventArgs. The shapes have already been moved at this point.
        OnShapeMoving(eventArgs)
        Return eventArgs
    End Function

    ''' <summary>
    ''' Commits or reverts a move prepared by MoveShapesMoing. It relies on undoBuffer holding
    ''' pre-move snapshots of every shape that was actually moved.
    ''' </summary>
    Friend Function MoveShapesMoved(eventArgs As SdoOffsetCancelShapesEventArgs, undoBuffer As SdoUndoBuffer, lineTipConnectionInfoDic As Dictionary(Of SdoShape, SdoLineTipConnectionInfo())) As Boolean
        Dim ret As Boolean
        If Not eventArgs.Cancel Then

            ' Line-tip infos supplied by the caller are validated and attached first.
            ' MoveLineTipInfo then drags the line ends still connected to moved shapes.
            If lineTipConnectionInfoDic IsNot Nothing Then
                '11585
                UpdateChangedLineTipInfo(eventArgs.ShapeList, lineTipConnectionInfoDic)
            End If

            '線端接続情報の変更
            MoveLineTipInfo(undoBuffer)

            ' Returns True only on this path. The caller uses that result to decide whether to
            ' keep the buffer.
            OnShapeMoved(New SdoShapesEventArgs(ShapeEventActionTypes.Move, undoBuffer, eventArgs.ShapeList, _activeActionArgument))
            ret = True
        Else
            '移動中に行ったUndoバッファの記録を復元
            For Each bufferIten As SdoUndoBufferItem In undoBuffer
                ' The key is read from the deserialized snapshot itself. Shapes that no longer
                ' exist are skipped.
                Dim targetShape As SdoShape = SdoShape.FromSerializeData(bufferIten.ShapeSerializeDatas)
                If _shapes.Contains(targetShape.Key) Then
                    _shapes.Item(targetShape.Key).Import(targetShape)
                    _shapes.Item(targetShape.Key).Tag = bufferIten.ShapeTag
                    _shapes.Item(targetShape.Key).Refresh()
                End If
            Next
        End If
        Return ret

    End Function

    ''' <summary>
    ''' 線端情報で改めて座標の設定を行う際に座標情報が現状と異なり変更される場合に線端情報を変更する。
    ''' </summary>
    ''' <param name="changedShapeList"></param>
    ''' <param name="lineTipConnectionInfoDic"></param>
    Friend Sub UpdateChangedLineTipInfo(changedShapeList As IEnumerable(Of SdoShape), lineTipConnectionInfoDic As Dictionary(Of SdoShape, SdoLineTipConnectionInfo()))
        ' For each shape, first drops any start or end connection that no longer matches the
        ' vertex it belongs to. It then attaches the supplied infos whose connected location
        ' coincides exactly with the first or last vertex. One info can attach to both ends if
        ' both vertices sit on its location.
        For Each o As SdoShape In changedShapeList
            '単一Shape線端情報のアタッチ切れチェック

            Dim updated As Boolean = False

            ' The start connection is checked against vertex 0.
            If o.LineStartTipConnectionInfo IsNot Nothing Then
                '既存のStart線端情報の座標更新反映が必要か
                Dim stInfo As SdoLineTipConnectionInfo = o.LineStartTipConnectionInfo
                Dim found As Boolean = False
                Dim stInfoPoint As SdoPoint = stInfo.GetConnectedLocation(_shapes, found)
                ' The connection is kept only if its target is found and vertex 0 is Identical to
                ' the target location. Any shift drops it.
                If True <> found OrElse o.Vertexes.Item(0).Identical(stInfoPoint) = False Then
                    'もとが見つからない⇒切れる・参照に座標ずれあり⇒反映必要
                    '⇒削除
                    o.LineStartTipConnectionInfo = Nothing
                    updated = True
                End If
            End If
            If o.LineEndTipConnectionInfo IsNot Nothing Then
                '既存のEnd線端情報の座標更新反映が必要かvs
                Dim endInfo As SdoLineTipConnectionInfo = o.LineEndTipConnectionInfo
                Dim found As Boolean = False
                Dim endInfoPoint As SdoPoint = endInfo.GetConnectedLocation(_shapes, found)
                ' The end connection is checked the same way, against the last vertex.
                If True <> found OrElse o.Vertexes.Item(o.Vertexes.Count - 1).Identical(endInfoPoint) = False Then
                    'もとが見つからない⇒切れる・参照に座標ずれあり⇒反映必要
                    '⇒削除
                    o.LineEndTipConnectionInfo = Nothing
                    updated = True
                End If
            End If

            ' Dictionary lookup is by the shape object itself, so the keys must be the same
            ' instances that appear in changedShapeList.
            If lineTipConnectionInfoDic.ContainsKey(o) Then
                Dim infoArr As SdoLineTipConnectionInfo() = lineTipConnectionInfoDic(o)
                '新規線端情報のアタッチが必要か
                For Each info As SdoLineTipConnectionInfo In infoArr
                    Dim found As Boolean = False
                    Dim refPoint As SdoPoint = info.GetConnectedLocation(_shapes, found)
                    ' An info whose target cannot be found is ignored, and the end keeps whatever
                    ' the checks above left.
                    If found Then
                        '対象の移動先がある⇒
                        If o.Vertexes.Item(0).Identical(refPoint) Then
                            '線の始点がくっついてない⇒アタッチが必要
                            If o.LineStartTipConnectionInfo Is Nothing Then
                                o.LineStartTipConnectionInfo = New SdoLineTipConnectionInfo(info)
                            Else
                                o.LineStartTipConnectionInfo.Import(info)
                            End If
                            updated = True
                        End If
                        ' This check is independent of the start check, so a line whose two ends
                        ' share a point gets the same info on both ends.
                        If o.Vertexes.Item(o.Vertexes.Count - 1).Identical(refPoint) Then
                            '線の終点がくっついてない⇒アタッチが必要
                            If o.LineEndTipConnectionInfo Is Nothing Then
                                o.LineEndTipConnectionInfo = New SdoLineTipConnectionInfo(info)
                            Else
                                o.LineEndTipConnectionInfo.Import(info)
                            End If
                            updated = True
                        End If
                    End If
                Next
            End If

            ' Refresh runs only when a connection was removed or attached.
            If updated Then
                o.Refresh()
            End If

        Next
    End Sub

    ''線端Shapeの移動処理
    ''  UndoRedoバッファには、Editで入るので、 _undoBuffer.AddObject は不要
    ''　但し、新しい線端Shapeは登録対象
    Friend Function MoveLineTipInfo(undoBuffer As SdoUndoBuffer) As SdoShapeList
        '線端Shape用
        Dim tipChangedShapes As New SdoShapeList()

        '線端形状用Shapeの処理
        'Add-Deleteで逆の順で実施されるので、ここでの古い線端シェイプの削除は基本的になくてよいはず。
        For Each shapeKey As Integer In _shapes.LineTipConnectionInfoShapeKeys
            ' Works through every shape that carries line-tip connections. Each connected end is
            ' moved to the current location of its target. Ends whose target has vanished lose
            ' their connection. Keys of shapes that are no longer in the collection are skipped.
            If _shapes.Contains(shapeKey) Then
                '線端情報からの座標と頂点数が異なる場合、新しい線端オブジェクトに削除
                Dim tipChanged As Boolean = False
                Dim targetShape As SdoShape = _shapes(shapeKey)
                '線端処理
                Dim tips As SdoLineTipConnectionInfo() = {targetShape.LineStartTipConnectionInfo, targetShape.LineEndTipConnectionInfo}
                For tipIndex As Integer = 0 To tips.Length - 1
                    Dim aTip As SdoLineTipConnectionInfo = tips(tipIndex)

                    If aTip IsNot Nothing Then
                        Dim isFound As Boolean = False
                        'コネクト先から更新後の座標を取り出し。
                        Dim refPoint As SdoPoint = aTip.GetConnectedLocation(_shapes, isFound)

                        If isFound Then

                            '更新後座標配列要素の決定
                            Dim stIdx As Integer
                            ' Maps the tip to its vertex. For a five-vertex line the end tip uses
                            ' vertex 4.
                            If tipIndex = 0 Then
                                'startが移動先指定されている
                                stIdx = 0
                            Else
                                'endが移動先指定されている
                                stIdx = targetShape.Vertexes.Count - 1
                            End If
                            ' Only a real difference causes an edit, so lines whose ends already
                            ' sit on their targets add no undo entry.
                            If targetShape.Vertexes.Item(stIdx).Identical(refPoint) = False Then
                                'もし、線が更新済みかチェックした結果、座標が異なれば書き換え＆Undo記録

                                If tipChanged = False Then
                                    'Undo記録
                                    If undoBuffer IsNot Nothing Then
                                        ' Recorded once per shape and before its first change, so
                                        ' the entry holds the state from before any tip of this
                                        ' shape moved. A Nothing buffer skips recording.
                                        undoBuffer.AddShape(SdoUndoActionTypes.Edit, targetShape.Key, False, False)
                                    End If
                                    tipChanged = True
                                End If
                                targetShape.MoveVertexePoint(stIdx, refPoint)

                            End If
                        Else
                            '★線端情報がShape中に見つからない⇒すでに線端はない⇒情報を削除

                            If tipChanged = False Then
                                'Undo記録
                                If undoBuffer IsNot Nothing Then
                                    ' A missing target also counts as a change and uses the same
                                    ' once-per-shape recording.
                                    undoBuffer.AddShape(SdoUndoActionTypes.Edit, targetShape.Key, False, False)
                                End If
                                tipChanged = True
                            End If
                            '始点がリンクを失念する場合
                            If tipIndex = 0 Then
                                'startが削除
                                targetShape.LineStartTipConnectionInfo = Nothing
                            Else
                                'endが削除
                                targetShape.LineEndTipConnectionInfo = Nothing
                            End If

                        End If

                    End If
                Next

                ' Collected shapes are refreshed after the loop and returned to the caller.
                If tipChanged Then
                    '変更済みShapeリストに追加。UndoRedo用
                    tipChangedShapes.Add(targetShape)
                End If
            End If
        Next

        For Each shape As SdoShape In tipChangedShapes
            shape.Refresh()
        Next

        Return tipChangedShapes
    End Function


#Region "オブジェクト変更(傾きはつけられない前提で) MoveRotate,Setの互換とする。"

    ''' <summary>オブジェクト移動(単一オブジェクト)</summary>
    ''' <param name="targetShape">移動対象Shape</param>
    ''' <param name="editHandle">編集コントロールポイント</param>
    ''' <param name="offsetX">オフセットX</param>
    ''' <param name="offsetY">オフセットY</param>
    Private Function MoveShapeEditHandle(targetShape As SdoShape, editHandle As SdoShapeEditHandle, offsetX As Double, offsetY As Double, functionPointFoundInfo As SdoLineTipConnectionInfo) As Boolean

        ' Moves one edit handle as a single undoable step. Line ends dragged with the handle get
        ' their connection set from functionPointFoundInfo, and arcs whose radius would fall below
        ' SdoConstants.MinValueRadius are rejected.
        Dim ret As Boolean = False

        Dim undoBuffer As SdoUndoBuffer = _undoBuffers.Create

        Dim args As New SdoCancelShapeEditHandleEventArgs(undoBuffer, targetShape, editHandle, offsetX, offsetY, targetShape.Pin, _activeActionArgument)

        ' The snapshot is taken before MoveHandleOffset. It serves as the undo record and also as
        ' the source for restoring on cancel.
        undoBuffer.AddShape(SdoUndoActionTypes.Edit, targetShape.Key, True, False)

        '頂点移動実行
        targetShape.MoveHandleOffset(editHandle, offsetX, offsetY)
        '対象が線形状複合Shapeか判定
        '並行コピーを線端情報付きで実施する際のコネクタを追加用
        If SdoLineTipConnectionInfo.IsLineTypeShape(targetShape) Then
            ' Only a start or end handle changes connection data. Passing Nothing detaches that
            ' end, while a non-Nothing info is copied, not shared.
            Dim hType As SdoShapeEditHandleTypes = editHandle.HandleType
            If hType = SdoShapeEditHandleTypes.始点 Then
                'start
                If functionPointFoundInfo Is Nothing Then
                    targetShape.LineStartTipConnectionInfo = Nothing
                Else
                    targetShape.LineStartTipConnectionInfo = New SdoLineTipConnectionInfo(functionPointFoundInfo)
                End If
            ElseIf hType = SdoShapeEditHandleTypes.終点 Then
                'end
                If functionPointFoundInfo Is Nothing Then
                    targetShape.LineEndTipConnectionInfo = Nothing
                Else
                    targetShape.LineEndTipConnectionInfo = New SdoLineTipConnectionInfo(functionPointFoundInfo)
                End If
            End If
        End If

        targetShape.Refresh()

        ' Handlers see the shape already changed and may cancel.
        OnShapeEditHandleMoving(args)
        '11583
        If targetShape.ShapeType = SdoShapeTypes.円弧 Then
            Dim arc As SdoArcShape = CType(targetShape, SdoArcShape)
            ' The arc check runs after the event, so it can force a cancel even when handlers
            ' accepted the change.
            If arc.Radius < SdoConstants.MinValueRadius Then
                args.Cancel = True
            End If
        End If

        ' The buffer enters history only on acceptance.
        If args.Cancel = False Then
            _undoBuffers.Add(undoBuffer)

            OnShapeEditHandleMoved(New SdoShapeEditHandleEventArgs(targetShape, editHandle, offsetX, offsetY, _activeActionArgument))
            ret = True
        Else
            ' Cancel restores the pre-move snapshot into the live shape, including any connection
            ' data the snapshot held.
            For Each bufferIten As SdoUndoBufferItem In undoBuffer
                Dim targetShapeTmp As SdoShape = SdoShape.FromSerializeData(bufferIten.ShapeSerializeDatas)
                _shapes.Item(targetShapeTmp.Key).Import(targetShapeTmp)
                _shapes.Item(targetShapeTmp.Key).Refresh()
            Next
        End If

        Draw()
        OnShapeSelected(EventArgs.Empty)

        Return ret

    End Function

    ''' <summary>
    ''' Copies or moves the whole current selection by an offset that args computes from the
    ''' selection's bounding range.
    ''' </summary>
    Public Function CopyParallel(args As SdoParallelCopyArgs, copyShapeSelect As Boolean) As Boolean
        Dim ret As Boolean = False

        Dim moveTargetShapeList As SdoShapeList = _selection.GetAllSelectedShapeList
        ' The offset depends on the combined range of all selected shapes, so it is the same for
        ' every shape.
        Dim offset As SdoPoint = args.GetOffset(moveTargetShapeList.GetRangeRect)

        ' CopyCount 0 turns the operation into a plain move. Any other count goes to CopyShapes,
        ' which makes that many offset copies; a negative count makes no copies there.
        If args.CopyCount = 0 Then
            ret = Me.MoveShapes(moveTargetShapeList, offset)
        Else
            ret = Me.CopyShapes(moveTargetShapeList, offset, args.CopyCount, copyShapeSelect)
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Extends or trims two selected open line segments so that they meet at their intersection
    ''' point. If they already touch end to end, it succeeds without changing anything. Any other
    ''' outcome shows a warning and returns False.
    ''' </summary>
    Public Function MoldingCorner() As Boolean
        Dim ret As Boolean = False

        ' Exactly two line-edit shapes must be selected, otherwise the method fails with the
        ' warning.
        Dim targetShapeList As SdoShapeList = _selection.GetShapeListOfLineEdit()
        If targetShapeList.Count = 2 Then
            Dim lineList As New List(Of List(Of SdoLine))
            For Each shape As SdoShape In targetShapeList
                Dim aLines As New List(Of SdoLine)
                Select Case shape.ShapeType
                    Case SdoShapeTypes.線分
                        ' Only the first segment is used, running from vertex 1 to vertex 0, so P1
                        ' is vertex 1. Closed shapes and shapes of other types contribute nothing.
                        If shape.Vertexes.Count >= 2 AndAlso shape.Closed = False Then
                            aLines.Add(New SdoLine(shape.Vertexes.Item(1), shape.Vertexes.Item(0)))
                        End If
                    Case Else
                        '何もしない
                End Select
                ' A shape without a usable segment ends collection early. lineList then holds
                ' fewer than two entries and the method fails.
                If aLines.Count = 0 Then
                    Exit For
                End If
                lineList.Add(aLines)
            Next
            ' Each list holds at most one segment, so the nested loops below run only with i1 = 0
            ' and i2 = 0.
            If lineList.Count = 2 Then
                '取り出し方はおそらくもっとよい方法があるが。
                Dim aLines As List(Of SdoLine) = lineList.Item(0)
                Dim bLines As List(Of SdoLine) = lineList.Item(1)
                For i1 As Integer = 0 To aLines.Count - 1
                    Dim aLine As SdoLine = aLines(i1)
                    Dim aStP As SdoPoint = aLine.P1
                    Dim aEndP As SdoPoint = aLine.P2
                    For i2 As Integer = 0 To bLines.Count - 1
                        Dim bLine As SdoLine = bLines(i2)
                        Dim bStP As SdoPoint = bLine.P1
                        Dim bEndP As SdoPoint = bLine.P2
                        '重なりがなかった場合
                        If SdoTools.LineTipOnLineTip(aStP, aEndP, bStP, bEndP) Then
                            ret = True
                        Else
                            ' Overlapping segments are not molded. The actual intersection is
                            ' tried first, and the intersection of the extended lines is used as a
                            ' fallback.
                            If SdoTools.LineOverlap(aStP, aEndP, bStP, bEndP) = False Then
                                'コーナー成形の各点の置き換え(旧仕様と要検討)
                                Dim iPoint As New SdoPoint
                                '先に線分虚線(線が直角に成形される)を試行する(こまかくチェックはしていない)
                                If SdoTools.GetLineIntersectPoint(aStP, aEndP, bStP, bEndP, iPoint) OrElse SdoTools.GetLineVirtualIntersectPoint(aStP, aEndP, bStP, bEndP, iPoint) Then

                                    ' Both shapes are snapshotted and the buffer is pushed before
                                    ' any vertex changes, so the history entry holds the
                                    ' pre-molding state.
                                    Dim undoBuffer As SdoUndoBuffer = _undoBuffers.Create
                                    undoBuffer.AddShape(SdoUndoActionTypes.Edit, targetShapeList(0).Key, True, False)
                                    undoBuffer.AddShape(SdoUndoActionTypes.Edit, targetShapeList(1).Key, True, False)
                                    _undoBuffers.Add(undoBuffer)

                                    ' The endpoint nearer to the intersection is moved onto it.
                                    ' With vertices (0,0) and (10,0) and an intersection at
                                    ' (12,0), vertex 1 is nearer (2 against 12), so vertex 1
                                    ' becomes (12,0).
                                    If SdoTools.GetPointDistance(aStP, iPoint) < SdoTools.GetPointDistance(aEndP, iPoint) Then
                                        targetShapeList(0).Vertexes.Item(If(i1 = 0, 1, targetShapeList(0).Vertexes.Count - 2)) = iPoint
                                    Else
                                        targetShapeList(0).Vertexes.Item(If(i1 = 0, 0, targetShapeList(0).Vertexes.Count - 1)) = iPoint
                                    End If
                                    targetShapeList(0).Refresh()
                                    ' Applies the same rule to the second shape. With vertices
                                    ' (12,5) and (12,20) and the intersection at (12,0), vertex 0
                                    ' is nearer (5 against 20), so vertex 0 becomes (12,0).
                                    If SdoTools.GetPointDistance(bStP, iPoint) < SdoTools.GetPointDistance(bEndP, iPoint) Then
                                        targetShapeList(1).Vertexes.Item(If(i2 = 0, 1, targetShapeList(1).Vertexes.Count - 2)) = iPoint
                                    Else
                                        targetShapeList(1).Vertexes.Item(If(i2 = 0, 0, targetShapeList(1).Vertexes.Count - 1)) = iPoint
                                    End If
                                    targetShapeList(1).Refresh()
                                    ret = True
                                End If
                            End If
                        End If
                        If ret Then
                            Exit For
                        End If
                    Next
                    If ret Then
                        Exit For
                    End If
                Next
            End If
        End If

        If ret Then
            '再描画
            Draw()
            OnShapeSelected(EventArgs.Empty)
        Else
            ' Shown for every failure case, including wrong selection count, unusable shapes,
            ' overlapping segments and no intersection.
            MessageBox.Show("コーナー成形はできませんでした。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        Return ret
    End Function

#End Region

#End Region

#End Region

#End Region


#End Region
End Class
