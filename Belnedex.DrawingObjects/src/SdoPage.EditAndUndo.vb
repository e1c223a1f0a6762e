' Implements the page's copy and paste, delete, grouping and ungrouping, rectangle and select-all
' selection, rotate and flip, and undo operations. Most edits follow one sequence: create a buffer
' from _undoBuffers, raise a cancellable "-ing" event with SdoCancelShapesEventArgs, record Add,
' Delete or Edit entries for the lists left in the event args, change the shapes, push the buffer,
' and then raise the "-ed" event, redraw and raise ShapeSelected. Paste works in two steps: Paste
' reads a page from SdoClipboard and hands its shapes to SetPasteAction, and a later mouse-up runs
' ActionMouseUpPaste, which places the copies through PasteActionSub. Undo walks the active buffer
' backwards and reverses each entry. For Edit entries it swaps the stored state with the current
' state so the entry can be replayed. It then restores stacking order and parent links before
' moving the buffer pointer back.
Imports System.Windows.Forms

Partial Public NotInheritable Class SdoPage

#Region "フィールド"
#End Region

#Region "メソッド"
#Region "コントロールイベント"
#Region "マウスコントロール"
    ''' <summary>
    ''' Acts only when the mouse-down hit no shape and there are pending paste shapes in
    ''' _activeActionShapes. The wait cursor is kept for the whole operation, and the previous
    ''' cursor is put back at the end.
    ''' </summary>
    Private Sub ActionMouseUpPaste(ByVal e As MouseEventArgs) '貼り付け

        If _mouseDownShape Is Nothing AndAlso _activeActionShapes.Count > 0 Then
            Dim oldCursor = _windowPictureBox.Cursor
            _windowPictureBox.Cursor = Cursors.WaitCursor

            ' PasteActionSub fills these two lists with every layer and shape created across all
            ' grid copies. pasteShapeList is then the list reported in ShapeAdded.
            Dim pasteLayerList As New List(Of SdoLayer)
            Dim pasteShapeList As New SdoShapeList

            _shapes.IsStartingPoint()

            'クリップボードに入っている全コントロールを貼り付ける。
            Dim sourceShapeList As New SdoShapeList
            ' A pending shape is left out when it, or any of its descendants from
            ' GetAllChildShapeList, is a 図面間表示位置同期点 shape while _shapes.IsStartingPoint() returns
            ' True. The child loop exits at the first match.
            For Each shape As SdoShape In _activeActionShapes
                Dim addFlg As Boolean = True
                If shape.ShapeType = SdoShapeTypes.図面間表示位置同期点 AndAlso _
                   _shapes.IsStartingPoint() = True Then
                    addFlg = False
                Else
                    Dim childList = shape.GetAllChildShapeList()
                    For i As Integer = 0 To childList.Count - 1
                        If childList(i).ShapeType = SdoShapeTypes.図面間表示位置同期点 AndAlso _
                           _shapes.IsStartingPoint() = True Then
                            addFlg = False
                            Exit For
                        End If
                    Next
                End If
                If addFlg = True Then
                    sourceShapeList.Add(shape)
                End If

            Next

            'アンドゥバッファの作成
            Dim undoBuffer = _undoBuffers.Create()

            ' The offset moves the pasted shapes from the pin stored for the paste to the
            ' mouse-down point. For example, pin (10,20) and mouse-down (110,70) give an offset of
            ' (100,50).
            Dim baseOffset As New SdoPoint(_actionMouseDownLocation.X - _pasteShapesPin.X, _actionMouseDownLocation.Y - _pasteShapesPin.Y)
            Dim e2 = PasteActionSub(sourceShapeList, baseOffset, _pasteShapesCountX, _pasteShapesCountY, _pasteShapesStepX, _pasteShapesStepY, undoBuffer, _activeActionArgument, pasteLayerList, pasteShapeList)
            ' PasteActionSub returns Nothing when ShapeAdding is cancelled, and by then it has
            ' already removed the copies. So the buffer is pushed only on success, and a cancelled
            ' paste leaves nothing to undo. Draw runs in both cases.
            If e2 IsNot Nothing Then
                _undoBuffers.Add(undoBuffer)
                OnShapeAdded(New SdoShapesEventArgs(ShapeEventActionTypes.Paste, undoBuffer, pasteShapeList, _activeActionArgument))
            End If

            Draw()

            _windowPictureBox.Cursor = oldCursor
        End If

    End Sub

    ''' <summary>
    ''' Makes pasteShapesCountX × pasteShapesCountY fresh copies of sourceShapeList. Each grid cell
    ''' calls AddShapesCopy again. Only top-level copies (ParentShapeKey -1) are moved, by
    ''' baseOffset plus step times cell index. For example, with steps (5,5), cell xi=2, yi=1 is
    ''' offset by (base.X+10, base.Y+5). With a count of zero, no copies are made, but the event is
    ''' still raised with empty lists.
    ''' </summary>
    Public Function PasteActionSub(ByVal sourceShapeList As SdoShapeList, ByVal baseOffset As SdoPoint, _
                                   ByVal pasteShapesCountX As Integer, ByVal pasteShapesCountY As Integer, _
                                   ByVal pasteShapesStepX As Double, ByVal pasteShapesStepY As Double, _
                                   ByVal undoBuffer As SdoUndoBuffer, ByVal argument As Object, _
                                   ByVal pasteLayerList As List(Of SdoLayer), ByVal pasteShapeList As SdoShapeList) As SdoCancelShapesEventArgs

        For yi As Integer = 0 To pasteShapesCountY - 1
            For xi = 0 To pasteShapesCountX - 1
                ' pasteLayers is reset to Nothing for each cell before AddShapesCopy. Its contents
                ' are appended to pasteLayerList after the copy.
                Dim pasteLayers As List(Of SdoLayer) = Nothing
                Dim sskList = _shapes.AddShapesCopy(sourceShapeList, Nothing, pasteLayers)
                For Each shape In sskList
                    If shape.ParentShapeKey = -1 Then
                        shape.MoveOffset(baseOffset.X + pasteShapesStepX * xi, baseOffset.Y + pasteShapesStepY * yi)
                        shape.Refresh()
                    End If
                Next
                pasteLayerList.AddRange(pasteLayers)
                pasteShapeList.AddRange(sskList)
            Next
        Next
        ' Handlers see every copy and may change LayerList and ShapeList. Undo entries are written
        ' from e2's lists, which may have been changed, while the rollback on cancel uses the
        ' lists built here.
        Dim e2 As New SdoCancelShapesEventArgs(ShapeEventActionTypes.Paste, undoBuffer, pasteLayerList, pasteShapeList, argument)
        OnShapeAdding(e2)
        If e2.Cancel = False Then
            For Each layer In e2.LayerList
                undoBuffer.AddLayer(SdoUndoActionTypes.Add, layer)
            Next
            For Each shape In e2.ShapeList
                undoBuffer.AddShape(SdoUndoActionTypes.Add, shape.Key, False)
            Next
        Else
            ' Cancel path: the created layers are removed first, then every created shape is
            ' removed with Remove(key, True). Returning Nothing tells callers to drop their undo
            ' buffer.
            For Each layer In pasteLayerList
                _layers.Remove(layer.Key)
            Next
            For Each shape In pasteShapeList
                _shapes.Remove(shape.Key, True)
            Next
            e2 = Nothing
        End If
        Return e2
    End Function
#End Region
#End Region

#Region "パブリックメソッド"
    ''' <summary>
    ''' シェイプが選択されているかを返す
    ''' </summary>
    ''' <returns></returns>
    Public Function IsSelected() As Boolean
        If _selection.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' 元に戻せるシェイプがあるか返す。
    ''' </summary>
    ''' <returns></returns>
    Public Function CanUndo() As Boolean
        Return _undoBuffers.CanUndo()
    End Function

    ''' <summary>
    ''' やり直しが可能なシェイプがあるか返す。
    ''' </summary>
    ''' <returns></returns>
    Public Function CanRedo() As Boolean
        Return _undoBuffers.CanRado()
    End Function

    ''' <summary>
    ''' シェイプが選択されているかを返す
    ''' </summary>
    ''' <returns></returns>
    Public Function CanCopy() As Boolean
        ' The AllowShapeCopy flag gates copying before the selection is checked, so copying is
        ' possible only when the flag is set and at least one shape is selected.
        If AllowShapeCopy = False Then
            Return False
        End If
        Return IsSelected()
    End Function

    ''' <summary>
    ''' シェイプが選択されているかを返す
    ''' </summary>
    ''' <returns></returns>
    Public Function CanDelete() As Boolean
        If AllowShapeDelete = False Then
            Return False
        End If
        Return IsSelected()
    End Function

    ''' <summary>
    ''' 貼り付け可能なシェイプがあるかを返す
    ''' </summary>
    ''' <returns></returns>
    Public Function CanPaste() As Boolean
        If AllowShapePaste = False Then
            Return False
        End If
        ' This checks only that the clipboard holds an SdoPage. Paste also rejects pages from
        ' another application ID, so Paste can still return False when this returns True.
        Return SdoClipboard.Contains(GetType(SdoPage))
    End Function

    ''' <summary>
    ''' 複数の選択されたシェイプがグループ化可能かを返す
    ''' </summary>
    ''' <returns></returns>
    Public Function CanGroup() As Boolean
        ' Grouping is judged entirely by the selection collection's IsParentShapeOneOrMore.
        Return _selection.IsParentShapeOneOrMore()
    End Function

    ''' <summary>
    ''' グループ解除可能を返す
    ''' </summary>
    ''' <returns></returns>
    Public Function CanUnGroup() As Boolean
        ' Returns True as soon as any selected shape is a group. UnGroup additionally skips groups
        ' that have a parent or are GroupLocked, so UnGroup may still change nothing.
        Dim canUnGorup As Boolean = False
        For Each shape As SdoShape In _selection
            If shape.ShapeType = SdoShapeTypes.グループ Then
                canUnGorup = True
                Exit For
            End If
        Next
        Return canUnGorup
    End Function

    ''' <summary>
    ''' コピー（クリップボード）
    ''' </summary>
    Public Sub Copy()
        ' Copies are made into a new, separate SdoPage built on the same _root. That page, not
        ' this one, goes onto the clipboard, so later edits here do not affect the copied shapes.
        Dim page As New SdoPage(_root)
        Dim pageShapes = page.Shapes

        ' GetAllSelectedShapeList supplies the shapes to copy. No layer list is passed to
        ' AddShapesCopy.
        Dim copyShapeList = _selection.GetAllSelectedShapeList()
        pageShapes.AddShapesCopy(copyShapeList, Nothing, Nothing)

        'テキストの場合テキストデータをセットする
        Dim text As String = Nothing
        ' Plain text is sent along only when exactly one copied shape is an SdoTextShape. A second
        ' text shape resets text to Nothing and stops the loop. For example, copying two text
        ' boxes puts no plain text on the clipboard.
        For Each shape As SdoShape In page.Shapes
            Dim ts = TryCast(shape, SdoTextShape)
            If ts IsNot Nothing Then
                If text Is Nothing Then
                    text = ts.Text
                Else
                    text = Nothing
                    Exit For
                End If
            End If
        Next
        SdoClipboard.SetData(text, page)
    End Sub

    ''' <summary>
    ''' 貼り付け（クリップボード）
    ''' </summary>
    ''' <returns></returns>
    Public Function Paste() As Boolean
        Return Paste(False, False)
    End Function

    ''' <summary>
    ''' 貼り付け（クリップボード）
    ''' </summary>
    ''' <returns></returns>
    Public Function Paste(ByVal extensionOperationX As Boolean, ByVal extensionOperationY As Boolean) As Boolean
        Dim sps As SdoPage = Nothing
        Try
            ' Any failure while reading the clipboard is swallowed. sps then stays Nothing and
            ' Paste returns False.
            sps = SdoClipboard.GetData(Of SdoPage)()
        Catch ex As Exception

        End Try

        If sps IsNot Nothing Then
            ' A page copied by another application is disposed and ignored unless
            ' _root.IsOtherAppShapePaste allows it.
            If _root.IsOtherAppShapePaste = False AndAlso sps._applicationID <> _applicationID Then

                sps.Dispose()
                sps = Nothing

            End If
        End If


        If sps IsNot Nothing Then '様々なエラーが発生する可能性がある

            Dim sourceLayres As SdoLayerCollection = Nothing
            Dim sourceShapes As SdoShapeCollection = Nothing
            If sps IsNot Nothing Then
                sourceLayres = sps.Layers
                sourceShapes = sps.Shapes
                ' The source shape collection is pointed at the clipboard page before its shapes
                ' and their TopMost relations are read below.
                sourceShapes.Page = sps
            End If

            If sourceLayres IsNot Nothing AndAlso sourceShapes IsNot Nothing Then
                ' Counts only top-level shapes. Children of groups inside the clipboard page are
                ' not counted.
                Dim count As Integer = 0

                '親シェイプの数を数える
                For Each scape As SdoShape In sourceShapes
                    If scape.ParentShapeKey = -1 Then
                        count += 1
                    End If

                Next
                ' A lone top-level sync-point shape cannot be pasted while the page already
                ' reports a starting point. The error box is shown, no paste action starts, and
                ' Paste still returns True.
                If count = 1 AndAlso _
                        sourceShapes.First().TopMost().ShapeType = SdoShapeTypes.図面間表示位置同期点 AndAlso _
                        _shapes.IsStartingPoint() = True Then

                    MessageBox.Show("2つ以上の図面間表示位置同期点は設定できません。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

                Else

                    Dim baseLocation As New SdoPoint
                    ' With at most one top-level shape, the anchor is the top-most shape's pin,
                    ' except for arcs (円弧), which use the center of their rect region. Several
                    ' shapes use the center of the overall bounding rectangle. For example, X1=0,
                    ' X2=100, Y1=20, Y2=60 gives (50,40).
                    If count <= 1 Then
                        baseLocation = sourceShapes.First().TopMost().Pin
                        With sourceShapes.First().TopMost()
                            If .ShapeType = SdoShapeTypes.円弧 Then
                                baseLocation = .WorkDatas.GetRectRegion().Center
                            End If
                        End With

                    Else
                        'シェイプ全体の枠の中央
                        Dim regin = sourceShapes.GetAllRangeRect()
                        baseLocation = New SdoPoint((regin.X2 + regin.X1) / 2.0, (regin.Y2 + regin.Y1) / 2.0)
                    End If

                    ' Starts the interactive paste. The actual copies are created later by
                    ' ActionMouseUpPaste.
                    SetPasteAction(sourceShapes, baseLocation, extensionOperationX, extensionOperationY)

                End If


            End If
        End If

        ' The result reports only whether a usable clipboard page was obtained, not whether shapes
        ' were placed.
        If sps Is Nothing Then
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' 削除
    ''' </summary>
    Public Sub Delete()
        ' Each selected shape is replaced by its TopMost and duplicates are skipped. So deleting a
        ' selected child deletes its whole top-level tree, and a group with several selected
        ' children is listed once.
        Dim deleteShapeList As New SdoShapeList
        For i As Integer = _selection.Count - 1 To 0 Step -1
            Dim shape As SdoShape = _selection(i).TopMost
            If deleteShapeList.Contains(shape) = False Then
                deleteShapeList.Add(shape)
            End If
        Next

        Dim undoBuffer = _undoBuffers.Create()
        Dim e2 = DeleteSub(deleteShapeList, undoBuffer)

        ' On cancel, no buffer is pushed, nothing is redrawn and the selection is kept.
        If e2 IsNot Nothing Then
            _undoBuffers.Add(undoBuffer)
            OnShapeDeleted(New SdoShapesEventArgs(ShapeEventActionTypes.Delete, undoBuffer, e2.ShapeList, Nothing))
            Draw()
            OnShapeSelected(EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Raises ShapeDeleting and records the layers in LayerList as Delete entries. Each shape still
    ''' present in _shapes is recorded as a Delete entry before it is removed; the record has to
    ''' come first because Undo rebuilds the shape from the data stored in that entry. Shapes no
    ''' longer in _shapes are skipped.
    ''' </summary>
    Public Function DeleteSub(ByVal deleteShapeList As SdoShapeList, ByVal undoBuffer As SdoUndoBuffer) As SdoCancelShapesEventArgs
        Dim haveShapeDelete As Boolean = False
        Dim e2 As New SdoCancelShapesEventArgs(ShapeEventActionTypes.Delete, undoBuffer, deleteShapeList, Nothing)
        OnShapeDeleting(e2)

        If e2.Cancel = False Then

            For Each layer In e2.LayerList
                undoBuffer.AddLayer(SdoUndoActionTypes.Delete, layer)
            Next

            For Each shape In e2.ShapeList
                If _shapes.Contains(shape) Then

                    'シェイプの連動削除が効かないので３回連続でクリックしても復帰できないため

                    undoBuffer.AddShape(SdoUndoActionTypes.Delete, shape.Key, True)
                    _shapes.Remove(shape.Key, True)
                    haveShapeDelete = True

                End If
            Next
            ' Line tip information is updated only when at least one shape was actually removed.
            ' The selection is cleared whenever the delete was not cancelled.
            If haveShapeDelete Then
                MoveLineTipInfo(undoBuffer)
            End If
            _selection.Clear()
        Else
            e2 = Nothing
        End If
        Return e2
    End Function
#End Region
#End Region

#Region "パブリックメソッド"
    ''' <summary>
    ''' グループ化
    ''' </summary>
    Public Sub SetGroup()
        ' Only top-level selected shapes become children. The new group takes the layer of the
        ' first such shape found, or -1 when there is none.
        Dim layer = -1
        Dim groupChildList As New SdoShapeList
        For Each shape As SdoShape In _selection
            If shape.ParentShapeKey = -1 Then
                If layer = -1 Then
                    layer = shape.LayerKey
                End If
                groupChildList.Add(shape)
            End If
        Next


        ' Grouping is skipped only when the selection is exactly one top-level group. A single
        ' plain shape still gets wrapped, and with no top-level shapes a group with no children is
        ' created.
        If groupChildList.Count <> 1 OrElse groupChildList(0).ShapeType <> SdoShapeTypes.グループ Then
            Dim group As SdoGroupShape
            ' The group is created before ShapeAdding so handlers can see it. It is removed again
            ' on cancel.
            group = _shapes.AddGroup(Nothing, layer)

            Dim undoBuffer = _undoBuffers.Create()

            Dim e2 As New SdoCancelShapesEventArgs(ShapeEventActionTypes.Group, undoBuffer, group, _activeActionArgument)
            OnShapeAdding(e2)

            If e2.Cancel = False Then
                For Each layer2 In e2.LayerList
                    undoBuffer.AddLayer(SdoUndoActionTypes.Add, layer2)
                Next
                For Each shape In e2.ShapeList
                    undoBuffer.AddShape(SdoUndoActionTypes.Add, shape.Key, False)
                Next
                ' Children are recorded as Edit before SetGroup changes their parent links, so
                ' Undo restores their ungrouped state. Undo runs entries in reverse: it processes
                ' the group's Edit first, then the children, then the group's Add, which removes
                ' the group.
                For Each shape In groupChildList
                    undoBuffer.AddShape(SdoUndoActionTypes.Edit, shape.Key, False)

                Next

                undoBuffer.AddShape(SdoUndoActionTypes.Edit, group.Key, False)


                ' The group's own Edit entry is always added just above, so this count check never
                ' sees an empty buffer here.
                If undoBuffer.Count <> 0 Then
                    _undoBuffers.Add(undoBuffer)
                End If


                _shapes.SetGroup(group, groupChildList)

                OnShapeAdded(New SdoShapesEventArgs(ShapeEventActionTypes.Group, undoBuffer, e2.ShapeList, _activeActionArgument))

                ' The new group replaces the whole previous selection.
                _selection.Clear()
                group.Select()
                Draw()
                OnShapeSelected(EventArgs.Empty)

            Else
                _shapes.Remove(group.Key, True)
            End If

        End If
    End Sub

    ''' <summary>
    ''' グループ解除
    ''' </summary>
    Public Sub UnGroup()
        ' Collects selected groups that are top-level and not GroupLocked. Other selected shapes
        ' stay as they are.
        Dim groupShapeList As New SdoShapeList
        For i As Integer = _selection.Count - 1 To 0 Step -1
            Dim shape = _selection(i)
            If shape.ShapeType = SdoShapeTypes.グループ AndAlso _
               shape.ParentShapeKey = -1 AndAlso _
               shape.GroupLocked = False Then

                groupShapeList.Add(shape)
            End If
        Next

        Dim undoBuffer = _undoBuffers.Create()
        Dim e2 As New SdoCancelShapesEventArgs(ShapeEventActionTypes.Group, undoBuffer, groupShapeList, Nothing)
        ' Ungrouping is reported through ShapeDeleting and ShapeDeleted with the Group action
        ' type, and the layers from the event are recorded as Add entries, just as SetGroup
        ' records them.
        OnShapeDeleting(e2)

        If e2.Cancel = False Then
            For Each layer2 In e2.LayerList
                undoBuffer.AddLayer(SdoUndoActionTypes.Add, layer2)
            Next
            ' The children and the group are recorded as Edit entries while they are still linked.
            ' The Delete entry for the group is added after its children are detached. In reverse
            ' order, Undo first recreates the group from the Delete entry and then restores the
            ' grouped state from the Edit entries.
            For Each shape In e2.ShapeList

                For Each Key In shape.ChildShapeKeys
                    undoBuffer.AddShape(SdoUndoActionTypes.Edit, Key, False)
                Next
                undoBuffer.AddShape(SdoUndoActionTypes.Edit, shape.Key, False)


                ' The group is dropped from the selection, and each freed child is selected in its
                ' place.
                _selection.Remove(shape)

                For i As Integer = shape.ChildShapeKeys.Count - 1 To 0 Step -1
                    ' Children are looked up by key in _shapes. Each one loses its parent key
                    ' before it is selected.
                    Dim child As SdoShape = _shapes(shape.ChildShapeKeys(i))
                    'グループを削除すると子の親キーは消えて子の選択が解除されて
                    'アンドゥリドゥ後選択されている子シェイプを示す影がそのままになってしまうため
                    '選択リストに追加する。
                    child.ParentShapeKey = -1
                    child.Select()

                Next
                '解除された後クリアーしないと親を設定するとキーがたまる
                shape.ChildShapeKeys.Clear()

                undoBuffer.AddShape(SdoUndoActionTypes.Delete, shape.Key, False)


                ' The group is removed only after its children are detached and its child key list
                ' is cleared.
                _shapes.Remove(shape, True)

            Next

            If undoBuffer.Count <> 0 Then
                _undoBuffers.Add(undoBuffer)
            End If


            OnShapeDeleted(New SdoShapesEventArgs(ShapeEventActionTypes.Group, undoBuffer, e2.ShapeList, Nothing))
            Draw()
            OnShapeSelected(EventArgs.Empty)

        Else
            e2 = Nothing
        End If
    End Sub

#Region "シェイプ選択"
    ''' <summary>
    ''' シェイプの追加選択
    ''' </summary>
    Public Function SelectAddRect(ByRef rectRegion As SdoRectRegion) As Integer
        ' Selects visible shapes in enabled layers that fall in the rectangle, unless their top
        ' parent or top-most shape is already selected. The rectangle is copied into r before use.
        ' The returned count is the number of shapes newly selected.
        Dim selectCount As Integer = 0
        Dim r = rectRegion
        For Each shape In _shapes
            If shape.Layer.Enabled AndAlso shape.SearchOfVisible(r) AndAlso _
               _selection.Contains(shape.TopParentKey()) = False AndAlso _
               _selection.Contains(shape.TopMostKey()) = False Then

                shape.Select()
                selectCount += 1
            End If
        Next

        Return selectCount
    End Function

    ''' <summary>
    ''' シェイプの追加・削除選択
    ''' </summary>
    Public Function SelectAddReverseRect(ByRef rectRegion As SdoRectRegion) As Integer
        ' Toggles each hit: a selected top-most or top parent is removed, otherwise the shape is
        ' selected. Every hit is counted, and each hit is handled separately, so several hits
        ' under one top-level shape can flip its state more than once in a single call.
        Dim selectCount As Integer = 0
        Dim r = rectRegion
        For Each shape In _shapes
            If shape.Layer.Enabled AndAlso shape.SearchOfVisible(r) Then
                If _selection.Contains(shape.TopMost) Then
                    _selection.Remove(shape.TopMost)
                ElseIf _selection.Contains(shape.TopParent()) Then
                    _selection.Remove(shape.TopParent())
                Else
                    shape.Select()
                End If
                selectCount += 1
            End If
        Next

        Return selectCount
    End Function

    ''' <summary>
    ''' すべてのシェイプを選択
    ''' </summary>
    Public Sub SelectAll()
        ' Uses Layer.CanEdit rather than Layer.Enabled, which the rectangle selections use. Shapes
        ' whose top-most is already selected are skipped.
        For Each shape In _shapes
            If shape.Layer.CanEdit() AndAlso _
               _selection.Contains(shape.TopMost) = False Then
                shape.Select()
            End If
        Next
        Draw()
        OnShapeSelected(EventArgs.Empty)
    End Sub
#End Region
#End Region

#Region "ドローイングオブジェクト"
    ''' <summary>
    ''' シェイプの回転角を設定
    ''' </summary>
    ''' <param name="angle"></param>
    Public Function AddShapeAngle(ByVal angle As Double) As SdoShapeList
        ' Rotates selected shapes that support rotation and are not MoveLocked. A child is rotated
        ' only when ParentAsync is False and neither its top-most nor its top parent is selected,
        ' so a shape is not turned again on top of its selected group. The state is saved as an
        ' Edit entry before the angle changes. For example, 30 plus angle 15 gives 45.
        Dim reslutShapeList As New SdoShapeList

        '回転するシェイプ
        Dim undoBuffer = UndoBuffers.Create()

        For Each shape As SdoShape In Selection
            If shape.IsRotationSupported = True AndAlso _
               shape.MoveLocked = False Then

                If shape.ParentShape Is Nothing OrElse _
                   shape.ParentAsync = False Then
                    '回転するシェイプの条件
                    Dim exec As Boolean = False
                    If shape.ParentShapeKey = -1 Then
                        exec = True
                    ElseIf (Selection.Contains(shape.TopMost) Or
                            Selection.Contains(shape.TopParent)) = False Then
                        exec = True
                    End If

                    '回転
                    If exec = True Then
                        undoBuffer.AddShape(SdoUndoActionTypes.Edit, shape.Key, True)
                        shape.Angle += angle
                        shape.Refresh()
                        reslutShapeList.Add(shape)
                    End If
                End If
            End If
        Next


        ' Shapes whose line tips were moved by MoveLineTipInfo are appended to the result, and the
        ' buffer is pushed only if something was recorded. Unlike Delete and SetGroup, this method
        ' does not redraw or raise events.
        If undoBuffer.Count > 0 Then

            reslutShapeList.AddRange(MoveLineTipInfo(undoBuffer))

            UndoBuffers.Add(undoBuffer)
        End If

        Return reslutShapeList
    End Function

    ''' <summary>
    ''' シェイプの左右を反転
    ''' </summary>
    Public Function FlipShpaeHorizontal() As SdoShapeList
        ' Uses the same filter as AddShapeAngle. Each shape is passed its own pin X to
        ' ReverseHorizon, then refreshed. The buffer and line tips are handled the same way as in
        ' AddShapeAngle.
        Dim reslutShapeList As New SdoShapeList

        '反転するシェイプ
        Dim undoBuffer = UndoBuffers.Create()

        For Each shape As SdoShape In Selection
            If shape.IsReverseSupported = True AndAlso _
               shape.MoveLocked = False Then

                If shape.ParentShape Is Nothing OrElse _
                   shape.ParentAsync = False Then
                    '反転するシェイプの条件
                    Dim exec As Boolean = False
                    If shape.ParentShapeKey = -1 Then
                        exec = True
                    ElseIf (Selection.Contains(shape.TopMost) Or _
                            Selection.Contains(shape.TopParent)) = False Then
                        exec = True
                    End If

                    '反転
                    If exec = True Then
                        undoBuffer.AddShape(SdoUndoActionTypes.Edit, shape.Key, True)
                        shape.ReverseHorizon(shape.Pin.X, True)
                        shape.Refresh()
                        reslutShapeList.Add(shape)
                    End If
                End If
            End If
        Next


        If undoBuffer.Count > 0 Then

            reslutShapeList.AddRange(MoveLineTipInfo(undoBuffer))

            UndoBuffers.Add(undoBuffer)
        End If

        Return reslutShapeList
    End Function

    ''' <summary>
    ''' シェイプの上下を反転
    ''' </summary>
    Public Function FlipShpaeVertical() As SdoShapeList
        ' Vertical version of the flip, passing each shape's own pin Y to ReverseVertical.
        Dim reslutShapeList As New SdoShapeList

        '反転するシェイプ
        Dim undoBuffer = UndoBuffers.Create()

        For Each shape As SdoShape In Selection
            If shape.IsReverseSupported = True AndAlso _
               shape.MoveLocked = False Then

                If shape.ParentShape Is Nothing OrElse _
                   shape.ParentAsync = False Then
                    '反転するシェイプの条件
                    Dim exec As Boolean = False
                    If shape.ParentShapeKey = -1 Then
                        exec = True
                    ElseIf (Selection.Contains(shape.TopMost) Or
                            Selection.Contains(shape.TopParent)) = False Then
                        exec = True
                    End If

                    '反転
                    If exec = True Then
                        undoBuffer.AddShape(SdoUndoActionTypes.Edit, shape.Key, True)
                        shape.ReverseVertical(shape.Pin.Y, True)
                        shape.Refresh()
                        reslutShapeList.Add(shape)
                    End If
                End If
            End If
        Next


        If undoBuffer.Count > 0 Then
            reslutShapeList.AddRange(MoveLineTipInfo(undoBuffer))

            UndoBuffers.Add(undoBuffer)
        End If


        Return reslutShapeList
    End Function
#End Region

#Region "アンドゥ/リドゥ"

    ''' <summary>
    ''' Pairs a restored shape with the key of the shape it followed in stacking order. A
    ''' ShapePrevKey of -1 means it goes to the front.
    ''' </summary>
    Private Class UndoOrderInfo
        Public Shape As SdoShape
        Public ShapePrevKey As Integer
        Public Sub New(ByVal orderShape As SdoShape, ByVal prevKey As Integer)
            Me.Shape = orderShape
            Me.ShapePrevKey = prevKey
        End Sub
    End Class

    ''' <summary>
    ''' 元に戻す。
    ''' </summary>
    Public Sub Undo()
        ' Works on the buffer at _undoBuffers.ActiveItem. The lists gather restored layers, shapes
        ' needing reordering, and shapes to remove, recreate or refresh after the loop.
        Dim undoBuffer = _undoBuffers.ActiveItem
        Dim backLayers As New List(Of SdoLayer)
        Dim restoreShapeKeys As New HashSet(Of Integer)
        Dim restoreShapeOrderInfos As New List(Of UndoOrderInfo)
        Dim undoDeleteShapeList As New SdoShapeList '削除を戻すシェイプコレクション
        Dim undoAddShapeList As New SdoShapeList '追加を戻すシェイプコレクション
        Dim undoEditShapeList As New SdoShapeList '変更するシェイプコレクション
        ' Entries are processed last-recorded first, so the most recent change is reversed first.
        For i = undoBuffer.Count - 1 To 0 Step -1
            Dim item = undoBuffer.Item(i)

            If item.ObjectType = SdoUndoObjectTypes.Shape Then
                '逆順に実行
                'アンドゥは生成順に削除
                Select Case item.Action
                    Case SdoUndoActionTypes.Add
                        ' Shapes added by the action are only collected here. They are removed
                        ' after MoveBack, and only if ShapeDeleting is not cancelled.
                        Dim orgShape = _shapes(item.ShapeKey)
                        undoAddShapeList.Add(orgShape)
                    Case SdoUndoActionTypes.Delete
                        Dim backShape = SdoShape.FromSerializeData(item.ShapeSerializeDatas)
                        ' A deleted shape is recreated under its original key from its stored
                        ' data, so other entries and parent links that refer to that key still
                        ' match.
                        Dim shape = _shapes.Add(backShape.ShapeType, item.ShapeKey)
                        shape.Import(backShape)

                        'HACK:インポート時数グループ化されたシェイプがあるとグループ化されたシェイプのタグが消えている
                        shape.Tag = item.ShapeTag

                        restoreShapeKeys.Add(shape.Key)
                        restoreShapeOrderInfos.Add(New UndoOrderInfo(shape, item.ShapePrevKey))

                        undoDeleteShapeList.Add(shape)

                    Case SdoUndoActionTypes.Edit
                        Dim shapeKey = item.ShapeKey
                        If _shapes.Contains(shapeKey) Then
                            Dim orgShape = _shapes(shapeKey)

                            '現行の状態を
                            Dim backBack = orgShape.Serialize(False)
                            ' Before the stored state is imported, the current state and previous
                            ' key are captured. They are written back into the item below, so the
                            ' same entry can later re-apply this edit.
                            Dim preShapeKey = _shapes.PreviousKey(shapeKey)

                            Dim backShape = SdoShape.FromSerializeData(item.ShapeSerializeDatas)
                            orgShape.Import(backShape)
                            orgShape.Tag = item.ShapeTag
                            '選択を解除する
                            _selection.Remove(shapeKey)

                            restoreShapeKeys.Add(orgShape.Key)
                            restoreShapeOrderInfos.Add(New UndoOrderInfo(orgShape, item.ShapePrevKey))

                            item.ShapeSerializeDatas = backBack
                            item.ShapePrevKey = preShapeKey

                            undoEditShapeList.Add(orgShape)
                        End If
                End Select
            Else
                Select Case item.Action
                    Case SdoUndoActionTypes.Add
                        Dim orgLayer = _layers(item.LayerKey)
                        '追加操作の場合は削除
                        _layers.Remove(item.LayerKey)
                    Case SdoUndoActionTypes.Delete
                        Dim backLayer = SdoLayer.Deserialize(item.LayerSerializeDatas)

                        ' A deleted layer is recreated under its old key, and SetIndex puts it
                        ' back at its recorded position.
                        Dim layer = _layers.Add(item.LayerKey)
                        layer.Import(backLayer)

                        'HACK:インポート時数グループ化されたシェイプがあるとグループ化されたシェイプのタグが消えている
                        layer.Tag = item.LayerTag
                        layer.SetIndex(item.LayerIndex)

                        'バックレイヤーのあるレイヤーをストック
                        backLayers.Add(layer)

                    Case SdoUndoActionTypes.Edit
                        If _layers.Contains(item.LayerKey) Then
                            ' The layer's current data is swapped into the item in the same way as
                            ' shape edits.
                            Dim backBackShape = _layers(item.LayerKey).Serialize()

                            Dim backShape = SdoLayer.Deserialize(item.LayerSerializeDatas)

                            _layers(item.LayerKey).Import(backShape)

                            'HACK:インポート時数グループ化されたシェイプがあるとグループ化されたシェイプのタグが消えている
                            _layers(item.LayerKey).Tag = item.LayerTag

                            '復元のために現行のシェイプをアイテムに保存
                            item.LayerSerializeDatas = backBackShape
                        End If
                End Select

            End If

        Next

        ' Places each restored shape after its previous neighbour. A shape waits while that
        ' neighbour is itself still pending in restoreShapeKeys. For example, with A (prev -1) and
        ' B (prev A) both restored, B waits until A is moved to the front and its key removed, and
        ' then B is placed after A. Reversing the list on each pass alternates the scan direction.
        If restoreShapeOrderInfos.Count > 0 Then
            While restoreShapeOrderInfos.Count <> 0

                Dim beforCount = restoreShapeKeys.Count
                'ループの関係上逆順に
                restoreShapeOrderInfos.Reverse()
                For i As Integer = restoreShapeOrderInfos.Count - 1 To 0 Step -1
                    Dim orderInfo = restoreShapeOrderInfos(i)
                    '順序対象が存在
                    If _shapes.Contains(orderInfo.Shape.Key) Then
                        '順序指定シェイプがシェイプキーに含まれていれば復元時に設定する。
                        If restoreShapeKeys.Contains(orderInfo.ShapePrevKey) = False Then
                            '指定されていない場合は先頭に設定
                            If orderInfo.ShapePrevKey = -1 Then
                                _shapes.SetOrderFront(orderInfo.Shape, Nothing)
                            ElseIf _shapes.Contains(orderInfo.ShapePrevKey) Then
                                _shapes.SetOrderFront(orderInfo.Shape, _shapes(orderInfo.ShapePrevKey))
                            End If

                            '設定されたシェイプキーを削除
                            '重複するフロントキーから後ろになる場合があるため
                            restoreShapeKeys.Remove(orderInfo.Shape.Key)
                            restoreShapeOrderInfos.RemoveAt(i)
                        End If
                    Else
                        restoreShapeKeys.Remove(orderInfo.Shape.Key)
                        restoreShapeOrderInfos.RemoveAt(i)
                    End If

                Next

                'リストのカウントに変化がない場合は
                If restoreShapeKeys.Count = beforCount Then
                    ' If a pass settles nothing, the pending keys are cleared so the next pass
                    ' places every remaining entry. Without this, entries waiting on each other
                    ' would keep the loop running forever.
                    restoreShapeKeys.Clear()
                End If
            End While
        End If

        If undoDeleteShapeList.Count > 0 Then

            ' After parent links are rebuilt, each restored child's parent is read, its key
            ' cleared, and the parent assigned again through ParentShape.
            OrganizeParentChildRelationship(undoDeleteShapeList)

            '再生成のため影を消す
            For Each shape As SdoShape In undoDeleteShapeList
                If shape.ParentShapeKey <> -1 Then
                    Dim parent = shape.ParentShape
                    shape.ParentShapeKey = -1
                    shape.ParentShape = parent
                End If
            Next

            '最上位子を取得再生成
            Dim topMostKeys As New HashSet(Of Integer)
            ' Each top-most tree is refreshed once, even when many restored shapes share it.
            For Each shape As SdoShape In undoDeleteShapeList
                Dim topShape As SdoShape = shape
                If shape.ParentShapeKey <> -1 Then
                    topShape = shape.TopMost
                End If

                If topMostKeys.Contains(topShape.Key) = False Then
                    topMostKeys.Add(topShape.Key)
                    topShape.Refresh(True)
                End If
            Next

        End If

        If undoEditShapeList.Count > 0 Then
            OrganizeParentChildRelationship(undoEditShapeList)

            '再生成するシェイプがキーに含まれていない場合は削除
            For i As Integer = undoEditShapeList.Count - 1 To 0 Step -1
                If Shapes.Contains(undoEditShapeList(i).Key) = False Then
                    undoEditShapeList.RemoveAt(i)
                End If
            Next

            '最上位子を取得再生成
            Dim topMostKeys As New HashSet(Of Integer)
            For Each shape As SdoShape In undoEditShapeList
                Dim topShape As SdoShape = shape
                If shape.ParentShapeKey <> -1 Then
                    topShape = shape.TopMost
                End If

                If topMostKeys.Contains(topShape.Key) = False Then
                    topMostKeys.Add(topShape.Key)
                    topShape.Refresh(True)
                End If
            Next
        End If


        ' The buffer pointer moves back before the removal and the events below, so handlers
        ' already see the undone position.
        _undoBuffers.MoveBack()


        '削除
        If undoAddShapeList.Count > 0 Then
            Dim e2 As New SdoCancelShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, undoAddShapeList, Nothing)
            OnShapeDeleting(e2)
            ' If this is cancelled, the added shapes stay on the page even though the buffer has
            ' already moved back.
            If e2.Cancel = False Then
                For Each shape In e2.ShapeList
                    _selection.Remove(shape.Key)
                    _shapes.Remove(shape.Key, False)
                Next
                OnShapeDeleted(New SdoShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, e2.ShapeList, Nothing))
            End If
        End If


        '追加
        If undoDeleteShapeList.Count > 0 Then
            ' The recreated shapes and layers are already in place. Cancelling ShapeAdding only
            ' suppresses ShapeAdded.
            Dim e2 As New SdoCancelShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, backLayers, undoDeleteShapeList, Nothing)
            OnShapeAdding(e2)
            If e2.Cancel = False Then
                OnShapeAdded(New SdoShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, e2.ShapeList, Nothing))
            End If
        End If


        If undoEditShapeList.Count > 0 Then
            ' Restored edits are reported without a chance to cancel.
            OnShapeRestoring(New SdoShapesEventArgs(ShapeEventActionTypes.UndoRedo, Nothing, undoEditShapeList, Nothing))
        End If
        ' The selection is always cleared, whatever entries were undone.
        _selection.Clear()


        Draw()
        OnShapeSelected(EventArgs.Empty)
    End Sub

#End Region

End Class
