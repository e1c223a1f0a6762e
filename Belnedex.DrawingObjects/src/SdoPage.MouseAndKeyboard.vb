' Turns mouse, wheel and key input on the page's picture box into world-coordinate actions and
' page events. MouseDown records the pressed button, the world location, the hit state and
' snapshots of the operation and action modes. MouseMove and MouseUp read that shared state, and
' only the button that started a press drives the moves and the release that follow. Each input is
' routed first by operation mode (Shape, CustomShape, HandScroll, AreaZoom) and then by action
' mode to the Action* handlers, while the On* methods raise the matching public events. Keyboard
' input adds grid-aware nudging of the selection, pin and rotation changes while pasting a group,
' and an escape reset. The drag handlers for selection are delegates, so they can be swapped and
' restored.
#Region "Imports"

Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Belnedex.DrawingObjects.Measurement

#End Region

Partial Public NotInheritable Class SdoPage
    Implements IDisposable


#Region "イベント"

    ''' <summary>
    ''' 図形が編集された
    ''' </summary>
    Private Sub OnShapeEditHandleMoved(e As SdoShapeEditHandleEventArgs)
        ' Raises only ShapeEditHandleMoved; no page status notification follows, unlike the
        ' restoring and selection raisers below.
        RaiseEvent ShapeEditHandleMoved(Me, e)
    End Sub

    ''' <summary>
    ''' 図形が追加や削除などが実行される前に呼ばれる
    ''' 追加や削除をキャンセルする時はイベントハンドラの内部でCancelにTrueを設定する
    ''' </summary>
    Private Sub OnShapeRestoring(e As SdoShapesEventArgs)
        RaiseEvent ShapeRestoring(Me, e)

        ' Raised after the ShapeRestoring handlers return, so status listeners run after any
        ' Cancel flag has been set.
        OnActivePageStatusChanged(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' 図形が選択された
    ''' </summary>
    ''' <remarks>EventArgs.Emptyが渡る</remarks>
    Public Sub OnShapeSelected(e As EventArgs)
        RaiseEvent ShapeSelected(Me, e)

        ' Every selection notice is followed by a page status notice; Escape and
        ' SelectUnderZOrderShape both rely on this pair.
        OnActivePageStatusChanged(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' 図形の接続ポイント位置又は所在ポイント位置を検索した
    ''' </summary>
    Private Sub OnShapePointSearching(e As SdoPointSearchingEventArgs)
        RaiseEvent ShapePointSearching(Me, e)
    End Sub

    ''' <summary>
    ''' 図形作成時に一度しか使用されないが、この図形の作成を継続の可否を照会する
    ''' </summary>
    Private Sub OnShapeQueryContinueInput(e As SdoShapeQueryContinueInputEventArgs)
        RaiseEvent ShapeQueryContinueInput(Me, e)
    End Sub

    ''' <summary>
    ''' 図形選択状態で、頂点編集の方法で編集する頂点部分をマウスでクリックした
    ''' </summary>
    ''' <param name="e">イベント情報。引数の図形を編集しない場合にキャンセルする</param>
    Private Sub OnShapeVertexEditing(e As SdoCancelShapeEventArgs)
        RaiseEvent ShapeVertexEditing(Me, e)
    End Sub

    ''' <summary>
    ''' 領域を生成する直前
    ''' </summary>
    ''' <param name="e">イベント情報。生成を取り消しする場合はCancelにTrueを設定する</param>
    ''' <remarks>TypeプロパティにSdoRegionの子クラスのSystem.Typeを渡し、ここで何を生成するのかを判断</remarks>
    Private Sub OnShapeRegionCreating(e As SdoRegionCreatingEventArgs)
        RaiseEvent ShapeRegionCreating(Me, e)
    End Sub

    ''' <summary>
    ''' 図形操作中に、Gdiインスタンス生成エラーが発生したことを通知する
    ''' </summary>
    Private Sub OnShapeActionException(e As SdoShapeActionExceptionEventArgs)
        RaiseEvent ShapeActionException(Me, e)
    End Sub

    ''' <summary>
    ''' このページでマウスボタンダブルクリック
    ''' </summary>
    Private Sub OnMouseDoubleClick(e As SdoMouseEventArgs)
        RaiseEvent MouseDoubleClick(Me, e)
    End Sub

    ''' <summary>
    ''' このページでマウスボタンを押下
    ''' </summary>
    Private Sub OnMouseDown(e As SdoMouseEventArgs)
        RaiseEvent MouseDown(Me, e)
    End Sub

    ''' <summary>
    ''' このページでマウスカーソル移動
    ''' </summary>
    Private Sub OnMouseMove(e As SdoMouseEventArgs)
        RaiseEvent MouseMove(Me, e)
    End Sub

    ''' <summary>
    ''' このページでマウスボタンアップ
    ''' </summary>
    Private Sub OnMouseUp(e As SdoMouseEventArgs)
        RaiseEvent MouseUp(Me, e)
    End Sub

    ''' <summary>
    ''' マウスポインタがページを初めてポイントする場合に、このページでマウスポインタが入った
    ''' </summary>
    Private Sub OnMouseEnter(e As EventArgs)
        RaiseEvent MouseEnter(Me, e)
    End Sub

    ''' <summary>
    ''' マウスポインタがページをポイントしなくなったときに、このページでマウスポインタが出た
    ''' </summary>
    Private Sub OnMouseLeave(e As EventArgs)
        RaiseEvent MouseLeave(Me, e)
    End Sub

    ''' <summary>
    ''' マウスホイールにてこのページでズームしようとする
    ''' </summary>
    Private Sub OnMouseZoom(e As SdoCancelMouseEventArgs)
        RaiseEvent MouseZoom(Me, e)
    End Sub

    ''' <summary>
    ''' このページのキー押下
    ''' </summary>
    Private Sub OnPreviewKeyDown(e As PreviewKeyDownEventArgs)
        RaiseEvent PreviewKeyDown(Me, e)
    End Sub

    ''' <summary>
    ''' 図形の接続ポイント位置にカーソルがヒットした
    ''' </summary>
    ''' <remarks>SdoConnectPointHitEventArgs e</remarks>
    Private Sub OnConnectPointHited(e As SdoConnectPointHitEventArgs)
        RaiseEvent ConnectPointHited(Me, e)
    End Sub

    ''' <summary>
    ''' 図形の接続ポイント位置からカーソルが離れた
    ''' </summary>
    ''' <remarks>EventArgs.Empty</remarks>
    Private Sub OnConnectPointNon(e As EventArgs)
        RaiseEvent ConnectPointNon(Me, e)
    End Sub

    ''' <summary>
    ''' バックサーフェイスがリサイズされた
    ''' </summary>
    Private Sub OnResize(e As EventArgs)
        RaiseEvent Resize(Me, e)
    End Sub

    ''' <summary>
    ''' メッセ―ジ情報が発生
    ''' </summary>
    Private Sub OnShowMessage(e As SdoMessageEventArgs)
        RaiseEvent ShowMessage(Me, e)
    End Sub

    ''' <summary>
    ''' 計測設定された
    ''' </summary>
    Private Sub OnMeasured(e As SdoMeasuredEventArgs)
        RaiseEvent Measured(Me, e)
    End Sub

    ''' <summary>
    ''' 進捗状況通知
    ''' </summary>
    Private Sub OnProgress(e As SdoProgressEventArgs)
        RaiseEvent Progress(Me, e)
    End Sub

    ''' <summary>
    ''' 用紙情報に変更が発生
    ''' </summary>
    Public Sub OnPaperInfoChanged(e As EventArgs)
        RaiseEvent PaperInfoChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Undoバッファーに保存された
    ''' </summary>
    Friend Sub OnUndoBufferAdded(e As EventArgs)
        RaiseEvent UndoBufferAdded(Me, e)
    End Sub

    ''' <summary>
    ''' 作図描画域の基本データオブジェクトの参照が解決された
    ''' </summary>
    Public Sub OnDrawArgsInitialized(e As EventArgs)
        RaiseEvent DrawArgsInitialized(Me, e)
    End Sub

#End Region

#Region "マウス操作とキー押下"

    ''' <summary>
    ''' ページ上クリック
    ''' </summary>
    Public Sub _windowPictureBox_MouseDown(sender As Object, e As MouseEventArgs) Handles _windowPictureBox.MouseDown

        ' A second button pressed while one is still held is ignored, so moves and the release
        ' stay tied to the button that started the action.
        If _actionMouseDownButton <> MouseButtons.None Then Return

        Dim location As SdoPoint = _backDevice.GetWorldPoint(e.Location)
        ' The modes are snapshotted at press time so that later code can compare them with the
        ' modes as they stand when the press ends.
        _operationModeOfMouseDownTime = _operationMode
        _actionModeOfMouseDownTime = _actionMode
        _actionModeContinue = False

        ' A fresh copy of the arguments is kept; the Shift key handlers later replay
        ' _mouseMoveEventArgs through MouseMove, and here it is seeded with the press.
        _mouseDownEventArgs = New MouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta)
        _mouseMoveEventArgs = _mouseDownEventArgs
        _mouseDownLocation = location
        _mouseDownShape = Nothing
        ' Hit results from any earlier press are dropped; CanSelectUnderZOrderShape and
        ' SelectUnderZOrderShape read this list.
        _mouseDownHitShapeList = Nothing

        If IsHandScrollEnabled Then
            ' Hand scrolling starts with the middle button in any mode, or with the left button in
            ' HandScroll mode. The rest of this method is skipped, so no shape action begins.
            If e.Button = MouseButtons.Middle OrElse _
                (_operationMode = SdoOperationModes.HandScroll AndAlso e.Button = MouseButtons.Left) _
            Then
                _handScrolling = True
                ' The current cursor is saved here and restored by MouseUp when the scroll ends.
                _actionMouseSaveCursor = _windowPictureBox.Cursor
                _windowPictureBox.Cursor = SdoConstants.HandCloseCursor
                ' Setting the held button both blocks further presses and lets MouseMove accept
                ' drag moves for this button.
                _actionMouseDownButton = _mouseDownEventArgs.Button
                Dim arg As New SdoMouseEventArgs(e, location)
                arg.IsHandScroll = True
                OnMouseDown(arg)
                Return
            End If
        End If

        OnMouseDown(New SdoMouseEventArgs(e, location))

        Select Case _operationMode
            Case SdoOperationModes.Shape, SdoOperationModes.CustomShape
                ' With action input disabled, MouseDown has still been raised, but no button is
                ' recorded, so the following moves and the release do not run action handlers.
                If Not ActionModeEnabled Then Return
                If _activeActionShape Is Nothing Then
                    _mouseDownShape = Nothing
                    _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.None
                    _mouseDownShapeFunctionPointIndex = -1
                End If
                _actionMouseDownButton = _mouseDownEventArgs.Button
                ' The action starts at the last location MouseMove stored in
                ' _actionMouseMoveLocation, not at the world point of this event.
                _actionMouseDownLocation = _actionMouseMoveLocation

                Select Case _actionMode
                    Case SdoActionModes.選択
                        AutoScroll = True
                        ' In 選択 mode only the left and right buttons start a selection drag; the
                        ' flag set here is what MouseMove checks before calling the move delegate.
                        If e.Button = Windows.Forms.MouseButtons.Left Or e.Button = Windows.Forms.MouseButtons.Right Then
                            _actionSelectionMouseDownd = True
                            _activeActionMouseDownSelection(e)
                        End If

                    Case SdoActionModes.計測, _
                         SdoActionModes.折線, _
                         SdoActionModes.長方形の線分, _
                         SdoActionModes.円弧, _
                         SdoActionModes.単線, SdoActionModes.円弧2, _
                         SdoActionModes.長方形, _
                         SdoActionModes.円, _
                         SdoActionModes.楕円, _
                         SdoActionModes.ポリライン, _
                         SdoActionModes.スプライン, _
                         SdoActionModes.直角ポリライン, SdoActionModes.図面間表示位置同期点
                        ActionMouseDownInputShape(e)

                    Case SdoActionModes.領域
                        ActionMouseDownCreateRegion(e)

                    Case SdoActionModes.テキスト
                        ActionMouseDownText(e)

                    Case SdoActionModes.接続ポイント
                        ' Connect and location points are placed on a shape, so these modes act
                        ' only when the selection resolves to exactly one parent shape.
                        If Not _selection.IsParentShapeOne Then Return
                        ActionMouseDownConnectPoint(e)

                    Case SdoActionModes.所在ポイント
                        If Not _selection.IsParentShapeOne Then Return
                        ActionMouseDownLocationPoint(e)

                    Case SdoActionModes.貼り付け
                        ActionMouseDownPaste(e)

                End Select

            Case SdoOperationModes.AreaZoom
                ' Area zoom takes two left clicks. The first stores a corner. The second zooms to
                ' the rectangle spanned with the current pointer, unless both points are
                ' identical, which would give an empty rectangle.
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    If Not _areaZooming Then
                        _areaZooming = True
                        _areaZoomFirstLocation = _mouseDownLocation
                    ElseIf Not _areaZoomFirstLocation.Identical(_mouseMoveLocation) Then
                        AutoScroll = False
                        ZoomArea(New SdoRectRegion(_areaZoomFirstLocation, _mouseMoveLocation))
                        Draw()
                        ' Clearing the flag makes the following MouseUp leave AreaZoom mode.
                        _areaZooming = False
                    End If
                End If

        End Select

    End Sub

    ''' <summary>
    ''' ページ上マウスカーソル移動
    ''' </summary>
    Public Sub _windowPictureBox_MouseMove(sender As Object, e As MouseEventArgs) Handles _windowPictureBox.MouseMove

        _mouseMoveEventArgs = New MouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta)

        ' Every move updates the world pointer location, even when the rest of this method returns
        ' early; MouseDown's AreaZoom branch and the delegates read it.
        _mouseMoveLocation = _backDevice.GetWorldPoint(e.Location)

        'Windowsの不具合か何か分からんですが、TrackCursor=TRUEの時にマウスボタンアップ直後にマウスカーソル位置が一定距離動くとマウスムーブイベントが発生します。
        If e.Button <> MouseButtons.None Then
            ' A drag move whose world point equals the press point is dropped. For example, a
            ' press at (10,20) followed by a move reported at (10,20) does nothing.
            If _mouseMoveLocation.X = _mouseDownLocation.X AndAlso _
                _mouseMoveLocation.Y = _mouseDownLocation.Y _
            Then
                Return
            End If
        End If

        ' Moves are handled only when the held button matches the button that started the action.
        ' With no press active, both are None, so plain hovering still passes.
        If _actionMouseDownButton <> e.Button Then Return

        SetWindowFocus()

        If _handScrolling Then
            ' The view origin moves opposite to the drag. Dragging 5 world units to the right
            ' lowers ViewWorldLeft by 5, so the content follows the pointer.
            ScreenViewWorldLeft = _backDevice.ViewWorldLeft - (_mouseMoveLocation.X - _mouseDownLocation.X)
            ScreenViewWorldTop = _backDevice.ViewWorldTop - (_mouseMoveLocation.Y - _mouseDownLocation.Y)
            AdjustScrollBarPos()
            Draw()
        End If

        OnMouseMove(New SdoMouseEventArgs(e, _mouseMoveLocation))

        Select Case _operationMode
            Case SdoOperationModes.Shape, SdoOperationModes.CustomShape
                ' With action input disabled, only the active action shape is redrawn, so overlay
                ' feedback stays current without acting on the move.
                If Not ActionModeEnabled Then
                    ClearWindowSurface()
                    DrawActionShape()
                    RefreshWindowSurface()
                    Return
                End If

                _actionMouseMoveLocation = _mouseMoveLocation
                _actionMouseMovedFunctionPointFoundInfo = Nothing

                ' +++ 新実装:直交オプションはキーボードの<Shift>キー状態 +++
                Dim saveRightAngleActionMode As Boolean = Root.RightAngleActionMode
                Root.RightAngleActionMode = _
                    ((Control.ModifierKeys And Keys.Shift) = Keys.Shift)

                Select Case e.Button
                    Case Windows.Forms.MouseButtons.Left, Windows.Forms.MouseButtons.Right
                        Select Case _actionMode
                            Case SdoActionModes.選択
                                ' The move delegate runs only after MouseDown accepted a left or
                                ' right selection press. Because both flags must be set, a
                                ' right-button move that follows a middle-button press does
                                ' nothing here.
                                If _actionMouseDownButton <> MouseButtons.None AndAlso _
                                    _actionSelectionMouseDownd _
                                Then
                                    _actionSelectionMouseMoving = True
                                    _activeActionMouseMoveSelection(e)
                                End If

                            Case SdoActionModes.接続ポイント, _
                                 SdoActionModes.所在ポイント
                                ActionMouseMovePoint(e)

                            Case SdoActionModes.貼り付け
                                ActionMouseMovePaste(e)

                        End Select
                    Case Else
                        ' Moves with no button held, or with a button other than left or right, go
                        ' to the hover handler, which does point searching and drag feedback.
                        ActionMouseMoveButtonNone(e)
                End Select

                Root.RightAngleActionMode = saveRightAngleActionMode

            Case SdoOperationModes.AreaZoom
                ' While the first corner is set, every move redraws the rubber-band rectangle from
                ' that corner to the pointer.
                If _areaZooming Then
                    ClearWindowSurface()
                    DrawSelectionRect(_areaZoomFirstLocation, _mouseMoveLocation)
                    RefreshWindowSurface()
                End If

        End Select

    End Sub

    ''' <summary>
    ''' ページ上マウスアップ
    ''' </summary>
    Public Sub _windowPictureBox_MouseUp(sender As Object, e As MouseEventArgs) Handles _windowPictureBox.MouseUp

        Dim location As SdoPoint = _backDevice.GetWorldPoint(e.Location)

        ' Ending a hand scroll restores the saved cursor, then replays the move with scrolling
        ' already off, so the normal move handling runs at the release point before MouseUp is
        ' raised.
        If _handScrolling Then
            _windowPictureBox.Cursor = _actionMouseSaveCursor
            _handScrolling = False
            _windowPictureBox_MouseMove(sender, e)
            OnMouseUp(New SdoMouseEventArgs(e, location))

        Else
            Dim isRaiseEvent As Boolean = True 'OnMouseUpイベント発生するかどうか

            Select Case _operationMode
                Case SdoOperationModes.Shape, SdoOperationModes.CustomShape
                    ' The release is acted on only when a real press was recorded and action input
                    ' is enabled.
                    If ActionModeEnabled AndAlso _mouseDownEventArgs IsNot Nothing AndAlso _mouseDownEventArgs.Button <> MouseButtons.None Then
                        If _actionMode = SdoActionModes.選択 Then
                            AutoScroll = False
                            _activeActionMouseUpSelection(e)
                        Else
                            'マウスダウン時の押下ボタンがMouseButtons.Leftの時のみ処理する。それ以外のボタンはダウンから続くマウス操作は 継続していると見なす。
                            If _actionMouseDownButton = MouseButtons.Left Then
                                Select Case _actionMode
                                    Case SdoActionModes.接続ポイント, SdoActionModes.所在ポイント
                                        ActionMouseUpFunctionPoint(e)
                                    Case SdoActionModes.貼り付け
                                        ActionMouseUpPaste(e)
                                End Select
                            End If
                        End If
                    End If
            End Select

            ' MouseUp is raised only when a real press was recorded, so a release without a
            ' matching press on the page raises nothing.
            If _mouseDownEventArgs IsNot Nothing AndAlso _mouseDownEventArgs.Button <> MouseButtons.None Then
                If isRaiseEvent Then
                    OnMouseUp(New SdoMouseEventArgs(e, location))
                End If
            End If

            Select Case _operationMode
                Case SdoOperationModes.Shape, SdoOperationModes.CustomShape
                    ' When continuation is off, each finished input drops back to 選択 mode, and the
                    ' flag is set back to True, so the drop-back happens only once.
                    If Not _isActionModeContinue Then
                        If _actionMode <> SdoActionModes.選択 Then
                            ActionMode = SdoActionModes.選択
                        End If
                        _isActionModeContinue = True
                    ElseIf e.Button = MouseButtons.Right AndAlso _mouseDownEventArgs IsNot Nothing AndAlso _mouseDownEventArgs.Button <> MouseButtons.None AndAlso _
                        _actionMode <> SdoActionModes.選択 AndAlso Not _actionModeContinue _
                    Then  '右マウスで追加処理中止
                        ActionMode = SdoActionModes.選択
                    End If

                Case SdoOperationModes.HandScroll
                    If e.Button = MouseButtons.Right Then
                        ' Right-click leaves hand scroll mode. It goes back to the previous mode
                        ' only when that was Shape or CustomShape; otherwise it goes to Shape.
                        If _prePperationMode <> SdoOperationModes.Shape AndAlso _prePperationMode <> SdoOperationModes.CustomShape Then
                            OperationMode = SdoOperationModes.Shape
                        Else
                            OperationMode = _prePperationMode
                        End If
                    End If

                Case SdoOperationModes.AreaZoom
                    ' AreaZoom is left on a right-button release or once no first corner is
                    ' pending. After the first click the flag is True, so the mode stays; after
                    ' the zooming second click it is False, so the mode ends.
                    If e.Button = MouseButtons.Right OrElse Not _areaZooming Then
                        If _prePperationMode <> SdoOperationModes.Shape AndAlso _prePperationMode <> SdoOperationModes.CustomShape Then
                            OperationMode = SdoOperationModes.Shape
                        Else
                            OperationMode = _prePperationMode
                        End If
                        _areaZooming = False
                    End If
            End Select
        End If

        ' Runs on every path, including hand scrolling, and clears the press state recorded by
        ' MouseDown.
        ReleaseMouseDown()
    End Sub

    ''' <summary>
    ''' ページ上マウスボタンダブルクリック
    ''' </summary>
    Public Sub _windowPictureBox_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles _windowPictureBox.MouseDoubleClick
        ' Auto scroll is stopped before handlers run. The flag is set only after the handlers
        ' return.
        AutoScroll = False
        OnMouseDoubleClick(New SdoMouseEventArgs(e, _backDevice.GetWorldPoint(e.Location)))
        _mouseDoubleClicked = True
    End Sub

    ''' <summary>
    ''' ページ上ホイールをまわした
    ''' </summary>
    Public Sub _windowPictureBox_MouseWheel(sender As Object, e As MouseEventArgs) Handles _windowPictureBox.MouseWheel
        Dim arg As New SdoCancelMouseEventArgs(e, _backDevice.GetWorldPoint(e.Location))
        OnMouseZoom(arg)
        ' MouseZoom handlers can veto the wheel zoom by setting Cancel; in that case the move is
        ' not replayed either.
        If arg.Cancel Then Return

        If _windowPictureBox.ClientRectangle.Contains(e.Location) Then
            ' The zoom is centred on the pointer, and only when the pointer is inside the client
            ' area. A positive delta (wheel forward) zooms in, and zero or negative zooms out.
            If e.Delta > 0 Then
                ZoomIn(e.Location, 0.0)
            Else
                ZoomOut(e.Location, 0.0)
            End If
        End If

        ' The move is replayed so that world-point based hover feedback follows the new scale.
        _windowPictureBox_MouseMove(sender, e)
    End Sub

    ''' <summary>
    ''' ページ上キー押下
    ''' </summary>
    Public Sub _windowPictureBox_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles _windowPictureBox.PreviewKeyDown
        ' The built-in key handling applies only to unmodified keys, but PreviewKeyDown is raised
        ' at the end for every key.
        If Not e.Control AndAlso Not e.Shift AndAlso Not e.Alt Then
            Select Case e.KeyCode
                Case Keys.Escape
                    ' Escape first returns to Shape operation and 選択 action. If shapes are
                    ' selected, it then deselects them, redraws the page and notifies.
                    If Me.OperationMode <> SdoOperationModes.Shape Then
                        Me.OperationMode = SdoOperationModes.Shape
                    End If

                    If ActionMode <> SdoActionModes.選択 Then
                        ActionMode = SdoActionModes.選択
                    End If

                    If _selection.Count = 0 Then Exit Select

                    _selection.Clear()
                    Draw()
                    OnShapeSelected(EventArgs.Empty)

                Case Keys.Prior, Keys.PageDown, Keys.End, Keys.Home
                    ' Page and Home/End keys act only while a group is being pasted; otherwise
                    ' nothing happens here apart from the event below.
                    KeybordActionPaste(e.KeyCode)

                Case Keys.Left, Keys.Up, Keys.Right, Keys.Down
                    ' Arrow keys change a group being pasted first. Only when that does not apply
                    ' do they nudge movable selected shapes, and only if the root allows keyboard
                    ' moves.
                    If Not KeybordActionPaste(e.KeyCode) Then
                        'ペースト中対象以外で自オブジェクトがキーボード操作モードの場合
                        If _root IsNot Nothing AndAlso _root.IsKeybordActionShapeMove Then
                            KeybordActionShapeMove(_selection.ToCanMoveShapeList, e.KeyCode)
                        End If
                    End If
            End Select
        End If

        OnPreviewKeyDown(e)
    End Sub

    ''' <summary>
    ''' キーボードオペレーションによる貼付けを行う
    ''' </summary>
    Private Function KeybordActionPaste(ByVal keyCode As Keys) As Boolean
        Dim result As Boolean = False
        Select Case _operationMode
            Case SdoOperationModes.Shape, SdoOperationModes.CustomShape
                ' The transform applies only while pasting, with the paste set not holding exactly
                ' one shape, and with the first shape's topmost shape being a group. Otherwise the
                ' result is False and the caller may move shapes instead.
                If ActionMode = SdoActionModes.貼り付け AndAlso _activeActionShapes IsNot Nothing AndAlso _activeActionShapes.Count <> 1 Then
                    Dim topMost As SdoShape = _activeActionShapes.First.TopMost
                    If topMost.ShapeType = SdoShapeTypes.グループ Then
                        Select Case keyCode
                            Case Keys.Home
                                ' Home steps the pin type forward and wraps from RightBottom to
                                ' LeftTop; End steps backward and wraps the other way. This relies
                                ' on the enum values being contiguous between those ends.
                                If topMost.PinType = SdoShapePinTypes.RightBottom Then
                                    topMost.PinType = SdoShapePinTypes.LeftTop
                                Else
                                    topMost.PinType += 1
                                End If
                            Case Keys.End
                                If topMost.PinType = SdoShapePinTypes.LeftTop Then
                                    topMost.PinType = SdoShapePinTypes.RightBottom
                                Else
                                    topMost.PinType -= 1
                                End If
                            Case Keys.PageUp
                                ' Page Up and Page Down rotate the group by 90 degrees in opposite
                                ' directions. The arrow keys mirror it about its own pin,
                                ' horizontally for left and right and vertically for up and down.
                                topMost.Angle -= 90.0

                            Case Keys.PageDown
                                topMost.Angle += 90.0

                            Case Keys.Left, Keys.Right
                                topMost.ReverseHorizon(topMost.Pin.X, False)

                            Case Keys.Up, Keys.Down
                                topMost.ReverseVertical(topMost.Pin.Y, False)
                        End Select

                        ' The group is refreshed after the change, and only the window overlay is
                        ' redrawn, showing the paste shapes at their new pose.
                        topMost.Refresh()
                        ClearWindowSurface()
                        DrawMovingPasteShapes()
                        RefreshWindowSurface()
                        result = True
                    End If
                End If
        End Select

        Return result
    End Function

    ''' <summary>
    ''' 図形をキーボード操作により移動する
    ''' </summary>
    Private Function KeybordActionShapeMove(ByVal targetShapeList As SdoShapeList, ByVal keyCode As Keys) As Boolean
        Dim result As Boolean = False
        Dim delta As SdoPoint = New SdoPoint(0.0, 0.0)

        ' A nonzero count converts to True, so an empty list moves nothing and returns False.
        If targetShapeList.Count Then
            ' With the grid shown, the selection snaps to the next grid line in the key's
            ' direction. Without the grid, it moves by a power-of-ten step derived from the zoom.
            If GridVisible Then
                Dim startingPoint As SdoPoint = GridStartingPoint
                Select Case keyCode
                    Case Keys.Left
                        ' 対象の図形はグリッドの左に最も近い図形
                        Dim targetShapeX1 As Double = Double.MaxValue
                        For Each shape As SdoShape In _selection.ToCanMoveShapeList
                            If shape.RectRegion.X1 < targetShapeX1 Then
                                targetShapeX1 = shape.RectRegion.X1
                            End If
                        Next
                        ' Example with grid origin 0 and interval 5: a leftmost edge at 12.5 gives
                        ' n=2, so delta is 10-12.5=-2.5. An edge already at 10 gives a delta of 0,
                        ' which is replaced by a full -5 step.
                        Dim n As Integer = CInt(Math.Floor((targetShapeX1 - startingPoint.X) / _gridVerticalInterval))
                        delta.X = startingPoint.X + n * _gridVerticalInterval - targetShapeX1
                        If SdoPoint.IdenticalPointValue(delta.X, 0.0) Then
                            delta.X = -_gridVerticalInterval
                        End If

                    Case Keys.Right
                        ' 対象の図形はグリッドの右に最も近い図形
                        Dim targetShapeX2 As Double = Double.MinValue
                        For Each shape As SdoShape In _selection.ToCanMoveShapeList
                            If shape.RectRegion.X2 > targetShapeX2 Then
                                targetShapeX2 = shape.RectRegion.X2
                            End If
                        Next
                        ' Right snaps the rightmost edge to the next line above it. An edge at
                        ' 12.5 gives n=3 and delta 2.5. An edge at 15 gives n=4 and a full step of
                        ' 5.
                        Dim n As Integer = CInt(Math.Floor((targetShapeX2 - startingPoint.X) / _gridVerticalInterval)) + 1
                        delta.X = startingPoint.X + n * _gridVerticalInterval - targetShapeX2
                        If SdoPoint.IdenticalPointValue(delta.X, 0.0) Then
                            delta.X = _gridVerticalInterval
                        End If

                    Case Keys.Up
                        ' 対象の図形はグリッドの上に最も近い図形
                        Dim targetShapeY2 As Double = Double.MinValue
                        For Each shape As SdoShape In _selection.ToCanMoveShapeList
                            If shape.RectRegion.Y2 > targetShapeY2 Then
                                targetShapeY2 = shape.RectRegion.Y2
                            End If
                        Next
                        ' Up uses the top edge Y2 and adds 1 to n, so up means increasing world Y.
                        ' Down, below, uses Y1 and floor, moving toward smaller Y.
                        Dim n As Integer = CInt(Math.Floor((targetShapeY2 - startingPoint.Y) / _gridHorizonInterval)) + 1
                        delta.Y = startingPoint.Y + n * _gridHorizonInterval - targetShapeY2
                        If SdoPoint.IdenticalPointValue(delta.Y, 0.0) Then
                            delta.Y = _gridHorizonInterval
                        End If

                    Case Keys.Down
                        ' 対象の図形はグリッドの下に最も近い図形
                        Dim targetShapeY1 As Double = Double.MaxValue
                        For Each shape As SdoShape In _selection.ToCanMoveShapeList
                            If shape.RectRegion.Y1 < targetShapeY1 Then
                                targetShapeY1 = shape.RectRegion.Y1
                            End If
                        Next
                        Dim n As Integer = CInt(Math.Floor((targetShapeY1 - startingPoint.Y) / _gridHorizonInterval))
                        delta.Y = startingPoint.Y + n * _gridHorizonInterval - targetShapeY1
                        If SdoPoint.IdenticalPointValue(delta.Y, 0.0) Then
                            delta.Y = -_gridHorizonInterval
                        End If
                End Select

            Else
                Dim moveLength As Double = 0.0
                Dim directionX As Double = 0.0
                Dim directionY As Double = 0.0
                Select Case keyCode
                    Case Keys.Left
                        moveLength = _backDevice.ViewWorldPerDeviceX
                        directionX = -1.0
                    Case Keys.Right
                        moveLength = _backDevice.ViewWorldPerDeviceX
                        directionX = 1.0
                    Case Keys.Up
                        moveLength = _backDevice.ViewWorldPerDeviceY
                        directionY = 1.0
                    Case Keys.Down
                        moveLength = _backDevice.ViewWorldPerDeviceY
                        directionY = -1.0
                End Select

                ' The step is one pixel in world units. Example: 0.004 units per pixel gives max
                ' 250, and (250-1).ToString has 3 digits, so the move is 10^3=1000. At 0.5 units
                ' per pixel, max is 2 and the step is 10. At 2 units per pixel, max is 1 and the
                ' step stays 1.
                Dim max As Double = Math.Ceiling(1.0 / Math.Abs(moveLength))
                Dim movePerUnit As Double = 1.0
                If max >= 2.0 Then
                    Dim digits As Integer = (max - 1.0).ToString.Length
                    movePerUnit = Math.Pow(10.0, digits)
                End If
                delta = New SdoPoint(movePerUnit * directionX, movePerUnit * directionY)
            End If

            ' Every shape in the list moves by the same delta, and True is returned whenever the
            ' list was non-empty.
            MoveShapes(targetShapeList, delta)
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' キー押下(KeyDown)
    ''' </summary>
    Private Sub _windowPictureBox_KeyDown(sender As Object, e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.ControlKey
                ' While Ctrl is held during a selection drag that started on a shape's body or
                ' move handle, and copying is allowed, the cursor shows copy. Otherwise the drag
                ' cursor is kept.
                If AllowShapeCopy AndAlso _actionSelectionMouseDownd Then
                    Dim newCursor As Cursor = _actionSelectionMouseDowndCursor
                    If _mouseDownShape IsNot Nothing Then
                        Select Case _mouseDownShapeEditHandle.HandleType
                            Case SdoShapeEditHandleTypes.None, SdoShapeEditHandleTypes.移動
                                newCursor = SdoConstants.ObjectMovingCopyCursor
                        End Select
                    End If
                    If newCursor IsNot _windowPictureBox.Cursor Then
                        _windowPictureBox.Cursor = newCursor
                    End If
                End If
            Case Keys.ShiftKey
                If (_operationMode = SdoOperationModes.Shape OrElse _operationMode = SdoOperationModes.CustomShape) AndAlso _mouseMoveEventArgs IsNot Nothing Then
                    ' The last move is replayed so that the right-angle constraint read from Shift
                    ' updates at once, without the pointer having to move.
                    _windowPictureBox_MouseMove(_windowPictureBox, _mouseMoveEventArgs)
                End If
            Case Keys.Menu
                ' Point searching is switched off while Alt or Space is held, and switched back on
                ' by KeyUp.
                ActionSearchPointEnabled = False

            Case Keys.Space
                ActionSearchPointEnabled = False
        End Select
    End Sub

    ''' <summary>
    ''' キー押下(KeyUp)
    ''' </summary>
    Private Sub _windowPictureBox_KeyUp(sender As Object, e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.ControlKey
                ' Releasing Ctrl during the same drag puts back the cursor the drag started with.
                If AllowShapeCopy AndAlso _actionSelectionMouseDownd AndAlso _mouseDownShape IsNot Nothing AndAlso _windowPictureBox.Cursor <> _actionSelectionMouseDowndCursor Then
                    _windowPictureBox.Cursor = _actionSelectionMouseDowndCursor
                End If
            Case Keys.ShiftKey
                If (_operationMode = SdoOperationModes.Shape OrElse _operationMode = SdoOperationModes.CustomShape) AndAlso _mouseMoveEventArgs IsNot Nothing Then
                    _windowPictureBox_MouseMove(_windowPictureBox, _mouseMoveEventArgs)
                End If
            Case Keys.Menu
                ActionSearchPointEnabled = True

            Case Keys.Space
                ActionSearchPointEnabled = True
        End Select
    End Sub

    ''' <summary>
    ''' マウスダウンの位置で一つ前面に重なっている図形を選択可能かどうか
    ''' </summary>
    Public Function CanSelectUnderZOrderShape() As Boolean
        Dim result As Boolean = False
        ' The answer depends on the hit list captured for the latest press. MouseDown resets that
        ' list to Nothing, so this returns False until the list is filled.
        If GetSelectedUnderZOrderShape(_mouseDownHitShapeList) IsNot Nothing Then
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' マウスダウンの位置にある一つ前面に重なっている図形を選択する
    ''' </summary>
    Public Sub SelectUnderZOrderShape()
        Dim targetShape As SdoShape = GetSelectedUnderZOrderShape(_mouseDownHitShapeList)

        ' When no shape lies underneath the current selection, the selection is left unchanged and
        ' no event is raised.
        If targetShape IsNot Nothing Then
            _selection.Clear()
            targetShape.Select()
            Draw()
            OnShapeSelected(System.EventArgs.Empty)
        End If
    End Sub
    ''' <summary>
    ''' 引数のリストから図形を返す。但し、リスト中の図形ではなく、
    ''' リストの中のリストの中にある子図形を手前から検索し、
    ''' その一つ手前にある図形をかえす。戻り値も図形オブジェクトである
    ''' </summary>
    ''' <returns>指定リストのすぐ下にある図形（ひとつの図形）</returns>
    Public Function GetSelectedUnderZOrderShape(ByVal hitShapeList As SdoShapeList) As SdoShape
        Dim result As SdoShape = Nothing
        'カーソルにあたった図形が2つ以上ある場合
        If Not hitShapeList Is Nothing AndAlso hitShapeList.Count >= 2 Then
            'カーソル下にある図形(hitShapeList)を親図形リストに展開する
            Dim parentShapeList As New SdoShapeList
            For Each shape As SdoShape In hitShapeList
                ' Hits are collapsed to their distinct top-level parents in hit order. Two hits
                ' inside the same group therefore count once.
                Dim topParent As SdoShape = shape.TopParent

                If Not parentShapeList.Contains(topParent) Then parentShapeList.Add(topParent)
            Next

            ' The result is the parent listed right after the first selected one. For example,
            ' with parents [P, Q] and P selected, Q is returned. If only the last parent is
            ' selected, Nothing is returned.
            For i As Integer = 0 To parentShapeList.Count - 2
                '現在の選択図形リストに含まれている図形があれば
                If _selection.Contains(parentShapeList(i)) Then
                    'カーソル下にある図形のすぐ下の図形を選択する
                    result = parentShapeList(i + 1)
                    Exit For
                End If
            Next
        End If

        Return result
    End Function

#End Region

#Region "アクション操作"

    '''<summary>
    '''現在のActionModeで点の検索操作処理がEnable(True)/Disable(False)なのか
    '''通常の処理において、このプロパティを操作する必要はない
    '''</summary>
    Private Property ActionSearchPointEnabled() As Boolean
        Get
            Return Me._actionSearchPointEnabled
        End Get
        Set(value As Boolean)
            ' MouseDown and the hover handler are not touched here; KeyDown and KeyUp toggle this
            ' flag for Alt and Space.
            Me._actionSearchPointEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' アクション用マウス操作の選択処理を定義し、Down,Move,Up,イベント発生時に
    ''' 指定処理を実行する。
    ''' </summary>
    Public Sub SetActionMouseSelection(ByVal downSelection As ActionMouseSelectionDelegate,
                                       ByVal moveSelection As ActionMouseSelectionDelegate,
                                       ByVal upSelection As ActionMouseSelectionDelegate)
        ' MouseDown, MouseMove and MouseUp call these delegates in 選択 mode, so all three should be
        ' replaced together to keep a drag consistent.
        _activeActionMouseDownSelection = downSelection
        _activeActionMouseMoveSelection = moveSelection
        _activeActionMouseUpSelection = upSelection
    End Sub

    ''' <summary>
    ''' アクション用マウス操作の選択変更を元に戻す
    ''' </summary>
    Public Sub ResetActionMouseSelection()
        ' Puts back the page's own selection handlers, undoing any earlier SetActionMouseSelection
        ' call.
        _activeActionMouseDownSelection = AddressOf ActionMouseDownSelection
        _activeActionMouseMoveSelection = AddressOf ActionMouseMoveSelection
        _activeActionMouseUpSelection = AddressOf ActionMouseUpSelection
    End Sub

#End Region

End Class
