Partial Public NotInheritable Class SdoPage
    Implements IDisposable




#Region "選択アクション"
    Private Sub ActionMouseDownSelection(ByVal e As MouseEventArgs)
        _actionMouseDownLocation = _mouseDownLocation
        _actionMouseMoveLocation = _mouseDownLocation
        _mouseDownShape = Nothing
        _mouseDownShapeEditHandle = New SdoShapeEditHandle(SdoShapeEditHandleTypes.None)
        _mouseDownHitTestRect = New SdoRectRegion()
        _mouseDownHitShapeList = Nothing
        _mouseDownShapeReleaseSelection = False
        _mouseDownShape = _selection.SearchEditHandle(_actionMouseDownLocation, _mouseDownShapeEditHandle)
        If _mouseDownShape IsNot Nothing Then
            _mouseDownShape = _mouseDownShape.TopParent()
            If _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
                _actionSelectionMouseDowndCursor = SdoConstants.ObjectMovingCursor
            Else
                _actionSelectionMouseDowndCursor = SdoConstants.CrossCursor
            End If
            If AllowShapeMove = True Then
                Me._windowPictureBox.Cursor = _actionSelectionMouseDowndCursor
            End If
        Else
            _mouseDownHitTestRect = CreateSearchRect(_actionMouseDownLocation, SdoConstants.HitTestShapeMarginPixel)
            _mouseDownHitShapeList = _shapes.HitTestShapeList(_mouseDownHitTestRect, False)
            If _mouseDownHitShapeList.Count > 0 Then
                If _selection.Count = 0 OrElse e.Button = Windows.Forms.MouseButtons.Left Then
                    _mouseDownShape = _mouseDownHitShapeList.Item(0)
                Else
                    _mouseDownHitShapeList = _shapes.HitTestShapeList(_mouseDownHitTestRect, False)
                    Dim hitParentShapeList As New SdoShapeList()
                    For Each hitShape As SdoShape In _mouseDownHitShapeList
                        Dim parent As SdoShape = hitShape.TopParent
                        If hitParentShapeList.Contains(parent) = False Then
                            hitParentShapeList.Add(parent)
                        End If
                    Next
                    _mouseDownShape = hitParentShapeList.Item(0)
                    For ic As Integer = 1 To hitParentShapeList.Count - 1
                        If _selection.Contains(hitParentShapeList.Item(ic)) = True Then
                            _mouseDownShape = hitParentShapeList.Item(ic)
                            Exit For
                        End If
                    Next
                End If
                If _mouseDownShape.ParentAsync = False Then
                    _mouseDownShape = _mouseDownShape.TopMost()
                End If
                If e.Button = Windows.Forms.MouseButtons.Left AndAlso (System.Windows.Forms.Control.ModifierKeys And (System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control)) <> 0 Then
                    If _selection.Contains(_mouseDownShape) = True Then
                        _mouseDownShapeReleaseSelection = True
                    Else
                        _mouseDownShape.Select()
                    End If
                Else
                    If _selection.Contains(_mouseDownShape) = False Then
                        _selection.Clear()
                    End If
                    _mouseDownShape.Select()
                End If
                _actionSelectionMouseDowndCursor = SdoConstants.ObjectMovingCursor
                If AllowShapeMove = True Then
                    Me._windowPictureBox.Cursor = _actionSelectionMouseDowndCursor
                End If
                If _mouseDownShapeReleaseSelection = False Then
                    Draw()
                    OnShapeSelected(EventArgs.Empty)
                End If
            Else
                'Start Rubber Band Selection
            End If
        End If
    End Sub
    Private Sub ActionMouseMoveSelection(ByVal e As MouseEventArgs)
        _actionSelectionMouseMoved = False

        If _mouseDownShape IsNot Nothing Then
            If AllowShapeMove = True Then
                ClearWindowSurface()
                Dim dc As SdoDevice = _mouseActionDrawArgs.Device
                If _mouseDownShapeEditHandle.HandleType = 0 OrElse _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
                    If _mouseDownShape.MoveLocked = False Then
                        If Root.RightAngleActionMode = True Then
                            If Math.Abs(_actionMouseMoveLocation.X - _actionMouseDownLocation.X) >= Math.Abs(_actionMouseMoveLocation.Y - _actionMouseDownLocation.Y) Then
                                _actionMouseMoveLocation.Y = _actionMouseDownLocation.Y
                            Else
                                _actionMouseMoveLocation.X = _actionMouseDownLocation.X
                            End If
                        End If
                        If Math.Abs(_actionMouseMoveLocation.X - _actionMouseDownLocation.X) >= _backDevice.GetWorldWidth(SdoConstants.ActionShapeMoveMinPixel) OrElse Math.Abs(_actionMouseMoveLocation.Y - _actionMouseDownLocation.Y) >= _backDevice.GetWorldHeight(SdoConstants.ActionShapeMoveMinPixel) Then
                            Dim pasteShapes As New SdoShapeCollection(Me)
                            Dim linkTextDrawerLineBasePointMoveLock As Boolean
                            If _selection.IsParentShapeTwoOrMore() Then
                                If _mouseDownShape.ParentAsync = True AndAlso _mouseDownShape.ParentShape IsNot Nothing Then
                                    linkTextDrawerLineBasePointMoveLock = False
                                    Dim gripPointMove As Boolean = False
                                    If _mouseDownShapeEditHandle.HandleType <> SdoShapeEditHandleTypes.移動 OrElse _mouseDownShape.EditHandles.GetItem(_mouseDownShapeEditHandle.Point).HandleType = SdoShapeEditHandleTypes.調整点 Then
                                        Dim wr As SdoRectRegion = _mouseDownShape.WorkDatas.GetRectRegion()
                                        If wr.InPoint(_actionMouseDownLocation) = False Then
                                            '親子まとめ移動中に図形のグリップ点を掴んでの移動
                                            gripPointMove = True
                                        End If
                                    End If
                                    If gripPointMove = False Then
                                        If TypeOf _mouseDownShape Is SdoTextShape Then
                                            linkTextDrawerLineBasePointMoveLock = True
                                        End If
                                    End If
                                    For Each selectionShape As SdoShape In _selection
                                        If selectionShape.ParentAsync = True AndAlso selectionShape.ParentShape IsNot Nothing AndAlso selectionShape.ParentShape.TopParent().ParentAsync = False Then
                                            '子
                                            pasteShapes.Add(selectionShape)
                                            Dim ccs As SdoShapeList = selectionShape.GetAllChildShapeList
                                            For Each cs As SdoShape In ccs
                                                '孫以降
                                                pasteShapes.Add(cs)
                                                If linkTextDrawerLineBasePointMoveLock = True Then
                                                    Dim ct As SdoTextShape = TryCast(cs, SdoTextShape)
                                                    If ct IsNot Nothing Then
                                                        ct.TextDrawerLineBasePointMoveLock = True
                                                    End If
                                                End If
                                            Next
                                            If linkTextDrawerLineBasePointMoveLock = True Then
                                                Dim st As SdoTextShape = TryCast(selectionShape, SdoTextShape)
                                                If st IsNot Nothing Then
                                                    st.TextDrawerLineBasePointMoveLock = True
                                                End If
                                            End If
                                        End If
                                    Next
                                Else
                                    For Each selectionShape As SdoShape In _selection
                                        If _selection.CanMove(selectionShape) = True Then
                                            '親図形か単体の子又は図形
                                            pasteShapes.Add(selectionShape)
                                            Dim childShapes As SdoShapeList = selectionShape.GetAllChildShapeList()
                                            For Each childShape As SdoShape In childShapes
                                                pasteShapes.Add(childShape)
                                            Next
                                        End If
                                    Next
                                End If
                            Else
                                pasteShapes = New SdoShapeCollection(Me)
                                pasteShapes.Add(_mouseDownShape)
                                linkTextDrawerLineBasePointMoveLock = False
                                Dim gripPointMove As Boolean = False
                                If _mouseDownShapeEditHandle.HandleType <> SdoShapeEditHandleTypes.移動 Then
                                    Dim wr As SdoRectRegion = _mouseDownShape.WorkDatas.GetRectRegion()
                                    If wr.InPoint(_actionMouseDownLocation) = False Then
                                        '子図形のグリップ図形を掴んでの移動
                                        gripPointMove = True
                                    End If
                                End If
                                If gripPointMove = False Then
                                    Dim st As SdoTextShape = TryCast(_mouseDownShape, SdoTextShape)
                                    If st IsNot Nothing Then
                                        st.TextDrawerLineBasePointMoveLock = True
                                        linkTextDrawerLineBasePointMoveLock = True
                                    End If
                                End If
                                '単体の子図形を移動させる場合があり
                                Dim childShapes As SdoShapeList = _mouseDownShape.GetAllChildShapeList()
                                For Each childShape As SdoShape In childShapes
                                    pasteShapes.Add(childShape)
                                    If linkTextDrawerLineBasePointMoveLock = True Then
                                        Dim ct As SdoTextShape = TryCast(childShape, SdoTextShape)
                                        If ct IsNot Nothing Then
                                            ct.TextDrawerLineBasePointMoveLock = True
                                        End If
                                    End If
                                Next
                            End If
                            If DrawMovingPasteShapes(_mouseActionDrawArgs, pasteShapes, _actionMouseDownLocation, _actionMouseMoveLocation, _actionMouseMoveLineTipConnectionInfoDic) = True Then
                                _actionSelectionMouseMoved = True
                            End If
                        Else
                            _actionMouseMoveLocation = _actionMouseDownLocation
                        End If
                    Else
                        _actionMouseMoveLocation = _actionMouseDownLocation
                    End If
                ElseIf _mouseDownShape.SizeLocked = False OrElse _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.調整点 Then
                    If Root.RightAngleActionMode = True Then
                        If Math.Abs(_actionMouseMoveLocation.X - _mouseDownShapeEditHandle.Point.X) >= Math.Abs(_actionMouseMoveLocation.Y - _mouseDownShapeEditHandle.Point.Y) Then
                            _actionMouseMoveLocation.Y = _mouseDownShapeEditHandle.Point.Y
                        Else
                            _actionMouseMoveLocation.X = _mouseDownShapeEditHandle.Point.X
                        End If
                    End If
                    If Math.Abs(_actionMouseMoveLocation.X - _mouseDownShapeEditHandle.Point.X) >= _backDevice.GetWorldWidth(SdoConstants.ActionShapeHandleMoveMinPixel) OrElse Math.Abs(_actionMouseMoveLocation.Y - _mouseDownShapeEditHandle.Point.Y) >= _backDevice.GetWorldHeight(SdoConstants.ActionShapeHandleMoveMinPixel) Then
                        Dim searchPointDatas As New SdoSearchPointDatas
                        With searchPointDatas
                            .SearchPrevPoint = _mouseDownShapeEditHandle.Point
                            Select Case _mouseDownShapeEditHandle.HandleType
                                Case SdoShapeEditHandleTypes.始点
                                    Select Case _mouseDownShape.ShapeType
                                        Case SdoShapeTypes.線分, SdoShapeTypes.ポリライン
                                            .SearchPrevPoint = _mouseDownShape.WorkDatas.Item(1)
                                    End Select
                                Case SdoShapeEditHandleTypes.終点
                                    Select Case _mouseDownShape.ShapeType
                                        Case SdoShapeTypes.線分, SdoShapeTypes.ポリライン
                                            .SearchPrevPoint = _mouseDownShape.WorkDatas.Item(_mouseDownShape.WorkDatas.Count - 2)
                                    End Select
                            End Select
                            If _mouseDownShape.ShapeType <> SdoShapeTypes.ポリライン AndAlso _mouseDownShape.ShapeType <> SdoShapeTypes.直角ポリライン Then
                                '一般点＠ポリラインはデータの調整点なので除外
                                .NonSearchShapes.Add(_mouseDownShape)
                            End If
                            .NonSearchShapes.AddRange(_mouseDownShape.GetAllChildShapeList())
                            .SearchPrevPointFlag = True
                            .SearchPoint = _actionMouseMoveLocation
                            .RightAngleActionMode = Root.RightAngleActionMode
                            .NormalPointSearch = True
                            .GridLineSearch = True
                            .FunctionPointSearch = True
                            .RightAngleNearConnectPointSearch = True
                            .FunctionPointType = SdoFunctionPointTypes.ConnectPoint
                            .AllowSnaps = Me.Root?.AllowSnaps
                        End With
                        Dim pointSearchingEventArgs As New SdoPointSearchingEventArgs(e, _actionMouseMoveLocation, searchPointDatas, False)
                        If ActionSearchPointEnabled = True Then
                            SearchPoint(searchPointDatas, pointSearchingEventArgs.SearchFoundPointDatas, True)
                            OnShapePointSearching(pointSearchingEventArgs)
                        End If
                        If pointSearchingEventArgs.Cancel = False AndAlso pointSearchingEventArgs.SearchFoundPointDatas.FoundPoint.Identical(_mouseDownShapeEditHandle.Point) = False Then
                            _actionMouseMoveLocation = pointSearchingEventArgs.SearchFoundPointDatas.FoundPoint
                            If Me.IsAutoLineTipConnection = True AndAlso pointSearchingEventArgs.SearchFoundPointDatas.FunctionPointStatus = True AndAlso pointSearchingEventArgs.SearchFoundPointDatas.Shape IsNot Nothing Then
                                _actionMouseMovedFunctionPointFoundInfo = New SdoLineTipConnectionInfo(pointSearchingEventArgs.SearchFoundPointDatas.Shape.Key, pointSearchingEventArgs.SearchFoundPointDatas.FunctionPointIndex)
                            End If
                            Dim offsetX As Double = _actionMouseMoveLocation.X - _mouseDownShapeEditHandle.Point.X
                            Dim offsetY As Double = _actionMouseMoveLocation.Y - _mouseDownShapeEditHandle.Point.Y
                            If _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
                                If _selection.IsParentShapeTwoOrMore() = True Then
                                    _selection.DrawMoving(_mouseActionDrawArgs, offsetX, offsetY)
                                Else
                                    '親図形が単体の子又は図形
                                    Dim st As SdoTextShape = TryCast(_mouseDownShape, SdoTextShape)
                                    If st IsNot Nothing Then
                                        st.TextDrawerLineBasePointMoveLock = True
                                    End If
                                    _mouseDownShape.DrawMoving(_mouseActionDrawArgs, offsetX, offsetY)
                                End If
                            Else
                                _mouseDownShape.DrawEditHandleMoving(_mouseActionDrawArgs, _mouseDownShapeEditHandle, offsetX, offsetY)
                                OnShapeEditHandleMovingDraw(New SdoShapeEditHandleDrawEventArgs(_mouseActionDrawArgs, _mouseDownShape, _mouseDownShapeEditHandle, offsetX, offsetY, _activeActionArgument))
                            End If
                            Dim handleDevicePoint As Point = _backDevice.GetDevicePoint(_mouseDownShapeEditHandle.Point)
                            dc.Graph.FillRectangle(_mouseActionDrawArgs.ActiveEditHandleBrush, handleDevicePoint.X - (SdoConstants.SelectHandleMarkHarfPixel - 1), handleDevicePoint.Y - (SdoConstants.SelectHandleMarkHarfPixel - 1), SdoConstants.SelectHandleMarkHarfPixel * 2 - 1, SdoConstants.SelectHandleMarkHarfPixel * 2 - 1)
                            dc.DrawLine(_mouseActionDrawArgs.SupportDrawPen, _mouseDownShapeEditHandle.Point, _actionMouseMoveLocation)
                            DrawSearchPointSnapMark(searchPointDatas, pointSearchingEventArgs.SearchFoundPointDatas)
                            _actionSelectionMouseMoved = True
                        Else
                            _actionMouseMoveLocation = _mouseDownShapeEditHandle.Point
                        End If
                    Else
                        _actionMouseMoveLocation = _mouseDownShapeEditHandle.Point
                    End If
                Else
                    _actionMouseMoveLocation = _mouseDownShapeEditHandle.Point
                End If
                RefreshWindowSurface()
            End If
        Else
            '範囲選択中
            ClearWindowSurface()
            DrawSelectionRect(_actionMouseDownLocation, _mouseMoveLocation)
            RefreshWindowSurface()
        End If
    End Sub
    Private Sub ActionMouseUpSelection(ByVal e As MouseEventArgs)
        If _actionSelectionMouseMoved = True Then
            Dim offsetPoint As New SdoPoint(0, 0)
            If _mouseDownShapeEditHandle.HandleType = 0 OrElse _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
                offsetPoint.X = _actionMouseMoveLocation.X - _mouseDownLocation.X
                offsetPoint.Y = _actionMouseMoveLocation.Y - _mouseDownLocation.Y
            Else
                offsetPoint.X = _actionMouseMoveLocation.X - _mouseDownShapeEditHandle.Point.X
                offsetPoint.Y = _actionMouseMoveLocation.Y - _mouseDownShapeEditHandle.Point.Y
            End If
            Dim isCopyShape As Boolean
            If (System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Control) = System.Windows.Forms.Keys.Control Then
                isCopyShape = (AllowShapeCopy AndAlso AllowShapeControlCopy)
            Else
                isCopyShape = False
            End If
            If SdoPoint.IdenticalPointValue(offsetPoint.X, 0) = False OrElse SdoPoint.IdenticalPointValue(offsetPoint.Y, 0) = False Then
                If _mouseDownShapeEditHandle.HandleType = 0 OrElse _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
                    If isCopyShape = True Then
                        Dim copyShapes As SdoShapeList = _selection.GetAllSelectedShapeList()
                        Me.CopyShapes(copyShapes, offsetPoint, 1, True, _actionMouseMoveLineTipConnectionInfoDic)
                    Else
                        If _shapes.StartingPointShapeKeys.Count <> 0 Then
                            Dim locationBasePoint = _shapes.Item(_shapes.StartingPointShapeKeys(0)).Center
                        End If
                        Dim movingShapes As New SdoShapeList()
                        If _selection.IsParentShapeTwoOrMore() = True Then
                            If _mouseDownShape.ParentAsync = True AndAlso _mouseDownShape.ParentShape IsNot Nothing Then
                                For Each selectionShape As SdoShape In _selection
                                    If selectionShape.ParentAsync = True AndAlso selectionShape.ParentShape IsNot Nothing AndAlso selectionShape.ParentShape.TopParent().ParentAsync = False Then
                                        movingShapes.Add(selectionShape)
                                    End If
                                Next
                            Else
                                For Each selectionShape As SdoShape In _selection
                                    If _selection.CanMove(selectionShape) = True Then
                                        movingShapes.Add(selectionShape)
                                    End If
                                Next
                            End If
                        Else
                            movingShapes.Add(_mouseDownShape)
                        End If
                        MoveShapes(movingShapes, offsetPoint, _actionMouseMoveLineTipConnectionInfoDic)
                    End If
                Else
                    MoveShapeEditHandle(_mouseDownShape, _mouseDownShapeEditHandle, offsetPoint.X, offsetPoint.Y, _actionMouseMovedFunctionPointFoundInfo)
                End If
            End If
        Else
            If _mouseDownShape IsNot Nothing Then
                If _mouseDownShapeReleaseSelection = True Then
                    _selection.Remove(_mouseDownShape)
                    _mouseDownShape = Nothing
                    Draw()
                    OnShapeSelected(EventArgs.Empty)
                End If
            Else
                Dim oselectionCount As Integer = _selection.Count
                Dim rr As New SdoRectRegion(_mouseDownLocation.X, _mouseDownLocation.Y, _mouseMoveLocation.X, _mouseMoveLocation.Y)
                If System.Windows.Forms.Control.ModifierKeys = System.Windows.Forms.Keys.Shift Then
                    SelectAddReverseRect(rr)
                Else
                    _selection.Clear()
                    SelectAddRect(rr)
                End If
                Draw()
                If oselectionCount <> 0 OrElse _selection.Count <> 0 Then
                    OnShapeSelected(EventArgs.Empty)
                End If
            End If
        End If
        For Each selectionShape As SdoShape In _selection
            If selectionShape.ShapeType = SdoShapeTypes.テキスト Then
                DirectCast(selectionShape, SdoTextShape).TextDrawerLineBasePointMoveLock = False
            End If
        Next
        Me._windowPictureBox.Cursor = SdoConstants.DefaultCursor
    End Sub
    Public Function IsPolylineOrSplineEditSelected() As Boolean
        Dim addStatus As Boolean = False
        Return IsPolylineOrSplineEditSelected(addStatus)
    End Function
    Public Function IsPolylineOrSplineEditSelected(ByRef addStatus As Boolean) As Boolean
        Dim result As Boolean = False
        addStatus = False
        If _selection.IsParentShapeOne() = True Then
            If _mouseDownShape IsNot Nothing Then
                If _selection.Contains(_mouseDownShape) = True AndAlso _mouseDownShape.SizeLocked = False Then
                    Select Case _mouseDownShape.ShapeType
                        Case SdoShapeTypes.スプライン, SdoShapeTypes.ポリライン
                            Dim mouseDownShapeEditHandle As New SdoShapeEditHandle(SdoShapeEditHandleTypes.None)
                            _selection.SearchEditHandle(_actionMouseDownLocation, mouseDownShapeEditHandle)
                            If mouseDownShapeEditHandle.HandleType = 0 Then
                                result = True
                                addStatus = True
                            ElseIf _mouseDownShape.Vertexes.Count > 2 Then
                                result = True
                            End If
                    End Select
                End If
            End If
        End If
        Return result
    End Function
    Public Function EditPolylineOrSplinePoint() As SdoShape
        Dim result As SdoShape = _mouseDownShape
        Dim mouseDownShapeEditHandle As New SdoShapeEditHandle(SdoShapeEditHandleTypes.None)
        _selection.SearchEditHandle(_actionMouseDownLocation, mouseDownShapeEditHandle)
        Dim undobuf As SdoUndoBuffer = _undoBuffers.Create()
        undobuf.AddShape(SdoUndoActionTypes.Edit, result.Key, True, False)
        If mouseDownShapeEditHandle.HandleType = 0 Then
            result.VertexPointNearInsert(_actionMouseMoveLocation)
        Else
            Dim targetVerPtIndex As Integer = 0
            Select Case mouseDownShapeEditHandle.HandleType
                Case SdoShapeEditHandleTypes.始点
                    targetVerPtIndex = 0
                Case SdoShapeEditHandleTypes.終点
                    targetVerPtIndex = result.Vertexes.Count - 1
                Case Else
                    targetVerPtIndex = mouseDownShapeEditHandle.VertexesPointIndex
            End Select
            result.Vertexes.Remove(targetVerPtIndex)
            result.Refresh()
        End If
        Dim shapeVertexEditingEventArgs As New SdoCancelShapeEventArgs(ShapeEventActionTypes.EditHandleMove, result, _activeActionArgument)
        OnShapeVertexEditing(shapeVertexEditingEventArgs)
        If shapeVertexEditingEventArgs.Cancel = False Then
            _undoBuffers.Add(undobuf)
            Select Case result.ShapeType
                Case SdoShapeTypes.スプライン
                    _actionModeOfMouseDownTime = SdoActionModes.スプライン
                Case SdoShapeTypes.ポリライン
                    _actionModeOfMouseDownTime = SdoActionModes.ポリライン
            End Select
        Else
            For Each usds As SdoUndoBufferItem In undobuf
                Dim us As SdoShape = SdoShape.FromSerializeData(usds.ShapeSerializeDatas)
                Me._shapes.Item(us.Key).Import(us)
                Me._shapes.Item(us.Key).Refresh()
            Next
            result = Nothing
        End If
        Draw()
        If result IsNot Nothing Then
            OnShapeSelected(EventArgs.Empty)
        End If
        Return result
    End Function
#End Region
#Region "図形入力アクション"
    Private Sub ActionMouseDownInputShape(ByVal e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim actionStat As Boolean = True
            If _activeActionShape IsNot Nothing Then
                '図形入力終端処理
                actionStat = ActionMouseDownInputShapeEnd(e)
            End If
            If _activeActionShape Is Nothing Then
                If actionStat = True Then
                    '図形入力始端処理
                    Me.ActionMouseDownInputShapeStart(e)
                End If
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            If _activeActionShape IsNot Nothing Then
                Select Case _actionMode
                    Case SdoActionModes.スプライン, SdoActionModes.ポリライン, SdoActionModes.直角ポリライン
                        If _activeActionShape.WorkDatas.Count >= 2 Then
                            'フォーカスポイントの図形登録
                            If _activeActionShape.Vertexes.IsClosed = True Then
                                _activeActionShape.Closed = True
                            End If
                            _activeActionShape.Refresh()
                            Dim undobuf As SdoUndoBuffer = _undoBuffers.Create()
                            Dim addShape As SdoShape = _shapes.AddShapesCopy(New SdoShapeList(_activeActionShape), Me.ActiveLayer, Nothing).Item(0)
                            If SdoLineTipConnectionInfo.IsLineTypeShape(addShape) = True Then
                                If _activeActionShape.LineStartTipConnectionInfo IsNot Nothing Then
                                    addShape.LineStartTipConnectionInfo = New SdoLineTipConnectionInfo(_activeActionShape.LineStartTipConnectionInfo)
                                End If
                            End If
                            Dim shapeAddingEventArgs As New SdoCancelShapesEventArgs(ShapeEventActionTypes.Input, undobuf, addShape, _activeActionArgument)
                            OnShapeAdding(shapeAddingEventArgs)
                            If shapeAddingEventArgs.Cancel = False Then
                                For Each layer As SdoLayer In shapeAddingEventArgs.LayerList
                                    undobuf.AddLayer(SdoUndoActionTypes.Add, layer)
                                Next
                                For Each dshapes As SdoShape In shapeAddingEventArgs.ShapeList
                                    undobuf.AddShape(SdoUndoActionTypes.Add, dshapes.Key, False, False)
                                Next
                                _undoBuffers.Add(undobuf)
                                OnShapeAdded(New SdoShapesEventArgs(ShapeEventActionTypes.Input, undobuf, addShape, _activeActionArgument))
                            Else
                                _shapes.Remove(addShape.Key, True)
                            End If
                        End If
                End Select
                _activeActionShape = Nothing
                _activeActionShapes.Clear()
                _mouseDownShape = Nothing
                _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.None
                Draw()
                OnShapeAddOperated(EventArgs.Empty)
                If Me._actionMode <> SdoActionModes.図面間表示位置同期点 Then
                    _actionModeContinue = True
                End If
            End If
        End If
    End Sub

#End Region
End Class
