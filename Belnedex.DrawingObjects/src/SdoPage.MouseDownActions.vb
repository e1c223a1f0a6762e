' Handles mouse-down clicks on the drawing page for each action mode: two-click shape input,
' region creation, text entry, editing connect and location points, and resetting the paste
' counters. Shape input runs in two steps. ActionMouseDownInputShapeStart builds a zero-size
' preview shape in _activeActionShapes and sets _mouseDownShapeEditHandle.
' ActionMouseDownInputShapeEnd later reads that preview and the handle and adds the finished shape
' to _shapes, so the start step must run first. Every commit creates an undo buffer, raises
' OnShapeAdding (which can cancel and remove the new shapes), records the added layers and shapes,
' adds the buffer, then raises OnShapeAdded. All handlers read the click position from
' _actionMouseMoveLocation and the snapped function point from
' _actionMouseMovedFunctionPointFoundInfo.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Partial Public NotInheritable Class SdoPage
    Implements IDisposable

#Region "フィールド"







#End Region

#Region "DrawArc2の時計回りフラグ処理保存用フィールド"
#End Region

#Region "カーソル定義"
    ' 直角ポリライン作図時の作図意図
#End Region

    '図面を操作する関数
#Region "図面表示制御操作(その他)"
    ''' <summary>
    ''' 制御操作に基づいてマウスダウン時に処理する(図形入力)(終点)
    ''' </summary>
    ''' <param name="e">実行操作種別</param>
    ''' <returns>制御操作を継続するかのフラグ</returns>
    Private Function ActionMouseDownInputShapeEnd(ByVal e As Windows.Forms.MouseEventArgs) As Boolean
        ' The return value is True only when input of the current shape should go on: a folded
        ' line that did not snap to a function point, or a polyline, spline or right-angle
        ' polyline whose continue query answered yes. Measuring and the fall-through cases set it
        ' to False explicitly.
        Dim result As Boolean = False
        ' Holds every shape this click adds to _shapes, so that a cancelled OnShapeAdding can
        ' remove each of them again by key.
        Dim addedShapes As SdoShapeList = New SdoShapeList
        ' Both flags start True; any step that only moves to the next click of a multi-click
        ' shape, or rejects the input, clears both so that nothing is committed or redrawn.
        Dim isAddUndoBuffer As Boolean = True
        Dim isRedraw As Boolean = True

        '図形制御操作を実行
        Select Case _actionMode
            ' Single and folded lines commit one segment from the preview's first vertex to the
            ' click point, as a new line in _shapes.
            Case SdoActionModes.単線, SdoActionModes.折線
                Dim lineShape As SdoShape = _activeActionShape
                Dim addedShape As SdoLineShape = _
                    _shapes.AddLine(lineShape.Vertexes.Item(0).X, _
                                    lineShape.Vertexes.Item(0).Y, _
                                    _actionMouseMoveLocation.X, _
                                    _actionMouseMoveLocation.Y, _
                                    -1)
                ' With automatic tip connection on, the new line gets its own connection objects
                ' built from the preview's start connection and from the function point the
                ' pointer snapped to, if any.
                If IsAutoLineTipConnection Then
                    If Not lineShape.LineStartTipConnectionInfo Is Nothing Then addedShape.LineStartTipConnectionInfo = New SdoLineTipConnectionInfo(lineShape.LineStartTipConnectionInfo)
                    If Not _actionMouseMovedFunctionPointFoundInfo Is Nothing Then addedShape.LineEndTipConnectionInfo = New SdoLineTipConnectionInfo(_actionMouseMovedFunctionPointFoundInfo)
                End If
                ' Refresh runs after the connection info is set, so it sees both tips.
                addedShape.Refresh()
                addedShapes.Add(addedShape)
                'アクティブシェイプ削除
                lineShape = Nothing
                '連続入力(折線のみ)
                If _actionMode = SdoActionModes.折線 Then
                    ' A folded line keeps chaining only when the end did not snap to a function
                    ' point, so clicking onto a connect point finishes the chain.
                    If _actionMouseMovedFunctionPointFoundInfo Is Nothing Then
                        result = True
                    End If
                End If
                ' Clearing lineShape only drops the local reference; _activeActionShape stays set
                ' until Exit_Cancel, after the commit.
                GoTo Next_Module

            ' Arc by three clicks. The start step sets the handle to 終点. The first end click
            ' stores the second vertex and switches the handle to 中心点 without committing. The
            ' following click supplies the third point.
            Case SdoActionModes.円弧
                If _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.終点 Then
                    _activeActionShape.Vertexes.Item(1) = _actionMouseMoveLocation
                    _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.中心点
                    isAddUndoBuffer = False
                    isRedraw = False
                    GoTo Next_Module
                End If
                ' pt1 and pt2 are the two clicked ends and pt3 is the latest click; GetCircleData
                ' gets them in the order pt1, pt3, pt2 and fills pt0 and r, which are then used as
                ' the arc's centre and radius.
                Dim pt1 As SdoPoint = _activeActionShape.Vertexes.Item(0)
                Dim pt2 As SdoPoint = _activeActionShape.Vertexes.Item(1)
                Dim pt3 As SdoPoint = _actionMouseMoveLocation
                Dim pt0 As SdoPoint = New SdoPoint()
                Dim r As Double = 0
                SdoTools.GetCircleData(pt1, pt3, pt2, pt0, r)
                ' A radius below MinValueRadius, as when all three clicks lie close together, is
                ' rejected. The preview is kept, because Exit_Cancel runs only on commit.
                If r < SdoConstants.MinValueRadius Then
                    isAddUndoBuffer = False
                    isRedraw = False
                    GoTo Next_Module
                End If
                ' When CCW returns 1 for pt1, pt2, pt3, the ends are swapped. AddArc therefore
                ' always receives the ends in one rotation order, whichever order the user clicked
                ' them in.
                If SdoTools.CCW(pt1, pt2, pt3) = 1 Then
                    Dim tmpPt As SdoPoint = pt1
                    pt1 = pt2
                    pt2 = tmpPt
                End If
                addedShapes.Add(_shapes.AddArc(pt0, r, pt1, pt2, -1))
                GoTo Next_Module

            ' Arc by centre, radius and angles. The start click fixed the centre with handle 始点;
            ' the next click sets radius and start point; the click after that gives the end
            ' angle.
            Case SdoActionModes.円弧2
                If _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.始点 Then
                    Dim circleShape As SdoShape = _activeActionShape
                    Dim r As Double = SdoTools.GetPointDistance(circleShape.Center, _actionMouseMoveLocation)
                    ' A click exactly on the centre gives r = 0. The handle then stays 始点, so the
                    ' following click retries the radius.
                    If r > 0 Then
                        circleShape.Vertexes.Item(0) = _actionMouseMoveLocation
                        circleShape.Radius = r
                        _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.終点
                    End If
                    circleShape = Nothing
                    isAddUndoBuffer = False
                    isRedraw = False
                    GoTo Next_Module
                End If
                If _mouseDownShapeEditHandle.HandleType <> SdoShapeEditHandleTypes.終点 Then
                    GoTo Next_Module
                End If
                ' interval is the angle from the centre to the stored start vertex, and angle is
                ' the angle to the current click; both are passed to AddArc as the arc's two
                ' angles.
                Dim interval As Double = _
                    SdoTools.GetLineAngle(_activeActionShape.Center, _activeActionShape.Vertexes.Item(0))
                Dim angle As Double = _
                    SdoTools.GetLineAngle(_activeActionShape.Center, _actionMouseMoveLocation)
                ' The angles are compared only after RoundAngle and RepairRadians. An end click on
                ' the start ray would give a zero-sweep arc, so it is dropped and the step stays
                ' open for another click.
                If SdoMath.RepairRadians(SdoTools.RoundAngle(interval)) = SdoMath.RepairRadians(SdoTools.RoundAngle(angle)) Then
                    isAddUndoBuffer = False
                    isRedraw = False
                    GoTo Next_Module
                End If
                ' When the clockwise flag for this mode is set, the two angles are swapped before
                ' AddArc, which reverses which side of the circle the arc covers.
                If DrawArc2_isRightRotation = True Then
                    Dim tmpdouble As Double = interval
                    interval = angle
                    angle = tmpdouble
                End If
                addedShapes.Add( _
                    _shapes.AddArc(_activeActionShape.Center, _
                                   _activeActionShape.Radius, _
                                   interval, _
                                   angle, _
                                   -1))
                GoTo Next_Module

            ' The rectangle is built as four separate lines in _shapes, chained end to start:
            ' (X1,Y2)→(X2,Y2)→(X2,Y1)→(X1,Y1)→(X1,Y2). Optimize runs on the region before its
            ' corners are read.
            Case SdoActionModes.長方形の線分
                Dim rect As SdoRectRegion = _
                    New SdoRectRegion(_activeActionShape.Pin, _actionMouseMoveLocation)
                rect.Optimize()
                addedShapes.Add(_shapes.AddLine(rect.X1, rect.Y2, rect.X2, rect.Y2, -1))
                addedShapes.Add(_shapes.AddLine(rect.X2, rect.Y2, rect.X2, rect.Y1, -1))
                addedShapes.Add(_shapes.AddLine(rect.X2, rect.Y1, rect.X1, rect.Y1, -1))
                addedShapes.Add(_shapes.AddLine(rect.X1, rect.Y1, rect.X1, rect.Y2, -1))
                GoTo Next_Module

            ' Rectangle and ellipse each commit one shape spanning the pin of the preview and the
            ' click point.
            Case SdoActionModes.長方形
                Dim pt1 As SdoPoint = _activeActionShape.Pin
                Dim pt2 As SdoPoint = _actionMouseMoveLocation
                addedShapes.Add(_shapes.AddRectangle(pt1, pt2, -1))
                GoTo Next_Module

            ' The radius is the distance from the preview centre to the click; centre (0,0) and
            ' click (3,4) give radius 5.
            Case SdoActionModes.円
                Dim org As SdoPoint = _activeActionShape.Center
                Dim lng As Double = SdoTools.GetPointDistance(org, _actionMouseMoveLocation)
                addedShapes.Add(_shapes.AddCircle(org, lng, -1))
                GoTo Next_Module

            Case SdoActionModes.楕円
                Dim pt1 As SdoPoint = _activeActionShape.Pin
                Dim pt2 As SdoPoint = _actionMouseMoveLocation
                addedShapes.Add(_shapes.AddEllipse(pt1, pt2, -1))
                GoTo Next_Module

            ' Each click appends a vertex to the preview and marks it closed once its vertex list
            ' reports closed.
            Case SdoActionModes.ポリライン, SdoActionModes.スプライン
                Dim lineShape As SdoShape = _activeActionShape
                lineShape.Vertexes.Add(_actionMouseMoveLocation.X, _actionMouseMoveLocation.Y)
                If lineShape.Vertexes.IsClosed Then lineShape.Closed = True
                lineShape.Refresh()
                lineShape = Nothing
                ' If the click did not snap to a function point, OnShapeQueryContinueInput decides
                ' whether to go on. Continue = True keeps the preview growing, returns True and
                ' commits nothing.
                If _actionMouseMovedFunctionPointFoundInfo Is Nothing Then
                    Dim e2 As SdoShapeQueryContinueInputEventArgs = _
                        New SdoShapeQueryContinueInputEventArgs(_actionMouseMoveLocation)
                    OnShapeQueryContinueInput(e2)
                    If e2.Continue = True Then
                        isAddUndoBuffer = False
                        result = True
                    End If
                End If
                ' From here the shape is committed: the end snap is stored on the preview, then a
                ' new polyline or spline in _shapes imports the preview.
                If Not isAddUndoBuffer Then GoTo Next_Module
                If IsAutoLineTipConnection AndAlso _
                    Not _actionMouseMovedFunctionPointFoundInfo Is Nothing AndAlso _
                    SdoLineTipConnectionInfo.IsLineTypeShape(_activeActionShape) Then
                    _activeActionShape.LineEndTipConnectionInfo = New SdoLineTipConnectionInfo(_actionMouseMovedFunctionPointFoundInfo)
                End If
                Dim lineShape2 As SdoShape = Nothing
                If _actionMode = SdoActionModes.ポリライン Then
                    lineShape2 = _shapes.AddPolyline(-1)
                Else
                    lineShape2 = _shapes.AddSpline(-1)
                End If
                If lineShape2.Vertexes.IsClosed Then lineShape2.Closed = True
                ' Import copies over what the preview built up during the clicks, including any
                ' tip connection set just above, so the tip connection has to be set before this
                ' call.
                lineShape2.Import(_activeActionShape)
                lineShape2.Refresh()
                addedShapes.Add(lineShape2)
                GoTo Next_Module

            ' Each click extends the right-angle polyline from its last vertex pt1 to the click
            ' pt3, bending at the midpoint pt2; for pt1 (0,0) and pt3 (10,4), pt2 is (5,2).
            Case SdoActionModes.直角ポリライン
                Dim pt1 As SdoPoint = _activeActionShape.Vertexes.Item(_activeActionShape.Vertexes.Count - 1)
                Dim pt3 As SdoPoint = _actionMouseMoveLocation
                Dim pt2 As SdoPoint = New SdoPoint((pt1.X + pt3.X) / 2, (pt1.Y + pt3.Y) / 2)
                Dim pt4 As SdoPoint = pt2
                Dim pt5 As SdoPoint = pt2
                ' In XType mode, pt4 takes pt1's Y and pt5 takes pt3's Y; in any other mode, pt4
                ' takes pt1's X and pt5 takes pt3's X.
                If _rightAnglePolylineDrawModes = SdoRightAnglePolylineShape.DrawModes.XType Then
                    pt4.Y = pt1.Y : pt5.Y = pt3.Y
                Else
                    pt4.X = pt1.X : pt5.X = pt3.X
                End If
                ' The two corners are added only when they differ; otherwise only pt3 is added.
                If pt4.Identical(pt5) = False Then
                    _activeActionShape.Vertexes.Add(pt4)
                    _activeActionShape.Vertexes.Add(pt5)
                End If
                _activeActionShape.Vertexes.Add(pt3)
                If _activeActionShape.Vertexes.IsClosed Then _activeActionShape.Closed = True
                _activeActionShape.Refresh()
                ' The continue query works as in the polyline branch; Continue = True keeps adding
                ' segments without a commit.
                If _actionMouseMovedFunctionPointFoundInfo Is Nothing Then
                    Dim e2 As SdoShapeQueryContinueInputEventArgs = _
                        New SdoShapeQueryContinueInputEventArgs(_actionMouseMoveLocation)
                    OnShapeQueryContinueInput(e2)
                    If e2.Continue = True Then
                        isAddUndoBuffer = False
                        result = True
                    End If
                End If
                If Not isAddUndoBuffer Then GoTo Next_Module
                If IsAutoLineTipConnection AndAlso _
                    SdoLineTipConnectionInfo.IsLineTypeShape(_activeActionShape) AndAlso _
                    Not _actionMouseMovedFunctionPointFoundInfo Is Nothing Then
                    ' Unlike the polyline branch, the end connection here is built from the
                    ' snapped point's shape key and function point index.
                    _activeActionShape.LineEndTipConnectionInfo = New SdoLineTipConnectionInfo(_actionMouseMovedFunctionPointFoundInfo.ConnectedShapeKey, _actionMouseMovedFunctionPointFoundInfo.ConnectedFunctionPointIndex)
                End If
                Dim addedShape As SdoShape = _shapes.AddRightAnglePolylineShape(-1)
                addedShape.Import(_activeActionShape)
                addedShape.Refresh()
                addedShapes.Add(addedShape)
                GoTo Next_Module

            ' Only one display sync point may exist on the drawing. A second one is refused with a
            ' message box and nothing is added.
            Case SdoActionModes.図面間表示位置同期点
                If _shapes.IsStartingPoint Then
                    System.Windows.Forms.MessageBox.Show("2つ以上の図面間表示位置同期点は設定できません。", _
                                                            System.Windows.Forms.Application.ProductName, _
                                                            System.Windows.Forms.MessageBoxButtons.OK, _
                                                            System.Windows.Forms.MessageBoxIcon.Exclamation)
                    isAddUndoBuffer = False
                    isRedraw = False
                    GoTo Next_Module
                Else
                    addedShapes.Add(_shapes.AddStartingPoint(_actionMouseMoveLocation, -1))
                End If
                GoTo Next_Module

            Case SdoActionModes.点
                addedShapes.Add(_shapes.AddPoint(_actionMouseMoveLocation, -1))
                GoTo Next_Module

            ' Measuring sets the preview line's end to the click and reports both ends through
            ' OnMeasured. The preview is then discarded, and no shape, undo entry or redraw
            ' results.
            Case SdoActionModes.計測
                If _activeActionShape Is Nothing Then GoTo Next_Module
                result = False
                _activeActionShape.Vertexes.Item(1) = _actionMouseMoveLocation
                OnMeasured(New SdoMeasuredEventArgs(_activeActionShape.Vertexes.Item(0), _
                                                 _activeActionShape.Vertexes.Item(1)))
                _activeActionShape = Nothing
                isAddUndoBuffer = False
                isRedraw = False
                GoTo Next_Module

            ' Modes without an input step do nothing and return False.
            Case Else
                '未実行
                result = False
                isAddUndoBuffer = False
                isRedraw = False
                GoTo Next_Module
        End Select

' Common commit path, entered only with isAddUndoBuffer still True.
Next_Module:
        'アンドゥバッファ追加
        If isAddUndoBuffer Then
            ' The buffer is created before OnShapeAdding so that the handlers receive it in their
            ' event arguments.
            Dim undoBuffer As SdoUndoBuffer = _undoBuffers.Create

            '図形追加後のイベントシステムの初期化
            Dim shapeEventArgs As New SdoCancelShapesEventArgs(ShapeEventActionTypes.Input, undoBuffer, addedShapes, _activeActionArgument)
            '作成された図形が親図面に追加されることを通知するイベントシステム
            OnShapeAdding(shapeEventArgs)

            '外部仕様によってイベントの処理が中止された場合
            If shapeEventArgs.Cancel = True Then
                'シェイプおよびレイヤの削除
                For Each addedShape As SdoShape In addedShapes
                    ' On cancel, every shape added by this click is removed again. The undo buffer
                    ' is never added to _undoBuffers.
                    _shapes.Remove(addedShape.Key, True) : Next
                GoTo Exit_Cancel
            End If

            '作成されたレイヤを元に操作を行うバッファレイヤデータを作成
            For Each addedLayer As SdoLayer In shapeEventArgs.LayerList
                ' Undo entries are built from the layer and shape lists carried by the event
                ' arguments, not from addedShapes directly.
                undoBuffer.AddLayer(SdoUndoActionTypes.Add, addedLayer) : Next

            '作成されたシェイプを元に操作を行うバッファシェイプデータを作成
            For Each addedShape As SdoShape In shapeEventArgs.ShapeList
                undoBuffer.AddShape(SdoUndoActionTypes.Add, addedShape.Key, False, False) : Next

            '操作履歴を追加
            _undoBuffers.Add(undoBuffer)
            ' OnShapeAdded gets the same undo buffer and the event's shape list, after the buffer
            ' is in _undoBuffers.
            OnShapeAdded(New SdoShapesEventArgs(ShapeEventActionTypes.Input, _
                                                undoBuffer, _
                                                shapeEventArgs.ShapeList, _
                                                _activeActionArgument))
' Reached on both commit and cancel; clearing the preview here means the next start click begins a
' fresh shape.
Exit_Cancel:
            '主対象図形と影対象図形のコレクションのクリア
            _activeActionShape = Nothing
            _activeActionShapes.Clear()
        End If

        '図面の再描画
        If isRedraw Then
            ' OnShapeAddOperated follows every redraw, including after a cancelled add.
            Draw()
            OnShapeAddOperated(System.EventArgs.Empty)
        End If

        ' The sync-point mode always drops back to 選択 after one click, whether or not the point
        ' was added.
        If _actionMode = SdoActionModes.図面間表示位置同期点 Then
            '図面間表示位置同期点設定操作は連続しない
            ActionMode = SdoActionModes.選択
        End If
        Return result
    End Function

    ''' <summary>
    ''' 制御操作に基づいてマウスダウン時に処理する(図形入力)(始点)
    ''' </summary>
    ''' <param name="e">実行操作種別</param>
    Private Sub ActionMouseDownInputShapeStart(ByVal e As Windows.Forms.MouseEventArgs)
        '図形制御操作を実行
        Select Case _actionMode

            ' Each start branch puts a zero-size preview at the click into _activeActionShapes,
            ' sets _activeActionShape and _mouseDownShape to it, and picks the edit handle that
            ' later mouse moves and the end click act on.
            Case SdoActionModes.単線, SdoActionModes.折線
                _activeActionShape = _activeActionShapes.AddLine(_actionMouseMoveLocation.X, _
                                                                    _actionMouseMoveLocation.Y, _
                                                                    _actionMouseMoveLocation.X, _
                                                                    _actionMouseMoveLocation.Y, _
                                                                    -1)
                ' The start tip is connected to the snapped function point only when automatic
                ' connection is on; the end step carries it to the committed line.
                If IsAutoLineTipConnection AndAlso _
                    Not _actionMouseMovedFunctionPointFoundInfo Is Nothing Then _
                    _activeActionShape.LineStartTipConnectionInfo = New SdoLineTipConnectionInfo(_actionMouseMovedFunctionPointFoundInfo)
                _mouseDownShapeEditHandle = _
                    New SdoShapeEditHandle(SdoShapeEditHandleTypes.終点, _actionMouseMoveLocation)
                _mouseDownShape = _activeActionShape
                GoTo Exit_function

            Case SdoActionModes.円弧
                ' The arc preview starts with radius 1 and both ends on the click. The handle 終点
                ' makes the first end click store the second vertex.
                _activeActionShape = _activeActionShapes.AddArc(_actionMouseMoveLocation, 1, _actionMouseMoveLocation, _actionMouseMoveLocation, -1)
                _mouseDownShapeEditHandle = _
                    New SdoShapeEditHandle(SdoShapeEditHandleTypes.終点, _actionMouseMoveLocation)
                _mouseDownShape = _activeActionShape
                GoTo Exit_function

            Case SdoActionModes.円弧2
                ' Handle 始点 makes the first end click of this arc mode set the radius instead.
                _activeActionShape = _activeActionShapes.AddArc(_actionMouseMoveLocation, 1, _actionMouseMoveLocation, _actionMouseMoveLocation, -1)
                _mouseDownShapeEditHandle = _
                    New SdoShapeEditHandle(SdoShapeEditHandleTypes.始点, _actionMouseMoveLocation)
                _mouseDownShape = _activeActionShape
                GoTo Exit_function

            ' Both rectangle modes share one preview, dragged by its lower-right handle; only the
            ' end step decides between four lines and one rectangle.
            Case SdoActionModes.長方形の線分, SdoActionModes.長方形
                _activeActionShape = _activeActionShapes.AddRectangle(_actionMouseMoveLocation.X, _
                                                                    _actionMouseMoveLocation.Y, _
                                                                    _actionMouseMoveLocation.X, _
                                                                    _actionMouseMoveLocation.Y, _
                                                                    -1)
                _mouseDownShapeEditHandle = _
                    New SdoShapeEditHandle(SdoShapeEditHandleTypes.右下, _actionMouseMoveLocation)
                _mouseDownShape = _activeActionShape
                GoTo Exit_function

            Case SdoActionModes.円
                ' The circle preview starts with radius 0 at the click; the end step measures the
                ' real radius.
                _activeActionShape = _activeActionShapes.AddCircle(_actionMouseMoveLocation.X, _
                                                                     _actionMouseMoveLocation.Y, _
                                                                     0, _
                                                                     -1)
                _mouseDownShapeEditHandle = _
                    New SdoShapeEditHandle(SdoShapeEditHandleTypes.始点, _actionMouseMoveLocation)
                _mouseDownShape = _activeActionShape
                GoTo Exit_function

            Case SdoActionModes.楕円
                _activeActionShape = _activeActionShapes.AddEllipse(_actionMouseMoveLocation.X, _
                                                                    _actionMouseMoveLocation.Y, _
                                                                    _actionMouseMoveLocation.X, _
                                                                    _actionMouseMoveLocation.Y, _
                                                                    -1)
                _mouseDownShapeEditHandle = _
                    New SdoShapeEditHandle(SdoShapeEditHandleTypes.右下, _actionMouseMoveLocation)
                _mouseDownShape = _activeActionShape
                GoTo Exit_function

            Case SdoActionModes.ポリライン
                ' The new preview's vertex list is cleared, so the click becomes its only vertex
                ' and each end click appends to it.
                _activeActionShape = _activeActionShapes.Add(SdoShapeTypes.ポリライン, -1, -1)
                _activeActionShape.Vertexes.Clear()
                _activeActionShape.Vertexes.Add(_actionMouseMoveLocation.X, _
                                                _actionMouseMoveLocation.Y)
                If IsAutoLineTipConnection AndAlso _
                    Not _actionMouseMovedFunctionPointFoundInfo Is Nothing Then _
                    _activeActionShape.LineStartTipConnectionInfo = New SdoLineTipConnectionInfo(_actionMouseMovedFunctionPointFoundInfo)
                _mouseDownShapeEditHandle = _
                    New SdoShapeEditHandle(SdoShapeEditHandleTypes.始点, _actionMouseMoveLocation)
                _mouseDownShape = _activeActionShape
                GoTo Exit_function

            Case SdoActionModes.直角ポリライン
                _activeActionShape = _activeActionShapes.Add(SdoShapeTypes.直角ポリライン, -1, -1)
                _activeActionShape.Vertexes.Clear()
                _activeActionShape.Vertexes.Add(_actionMouseMoveLocation.X, _
                                                _actionMouseMoveLocation.Y)
                If IsAutoLineTipConnection AndAlso _
                    Not _actionMouseMovedFunctionPointFoundInfo Is Nothing Then _
                    _activeActionShape.LineStartTipConnectionInfo = New SdoLineTipConnectionInfo(_actionMouseMovedFunctionPointFoundInfo)
                _mouseDownShapeEditHandle = _
                    New SdoShapeEditHandle(SdoShapeEditHandleTypes.始点, _actionMouseMoveLocation)
                _mouseDownShape = _activeActionShape
                ' The draw mode is reset for every new right-angle polyline. With None, the end
                ' step uses the branch that is not XType until something sets XType.
                _rightAnglePolylineDrawModes = SdoRightAnglePolylineShape.DrawModes.None
                GoTo Exit_function

            Case SdoActionModes.スプライン
                _activeActionShape = _activeActionShapes.Add(SdoShapeTypes.スプライン, -1, -1)
                _activeActionShape.Vertexes.Clear()
                _activeActionShape.Vertexes.Add(_actionMouseMoveLocation.X, _
                                                _actionMouseMoveLocation.Y)
                If IsAutoLineTipConnection AndAlso _
                        Not _actionMouseMovedFunctionPointFoundInfo Is Nothing Then _
                        _activeActionShape.LineStartTipConnectionInfo = New SdoLineTipConnectionInfo(_actionMouseMovedFunctionPointFoundInfo)
                _mouseDownShapeEditHandle = _
                    New SdoShapeEditHandle(SdoShapeEditHandleTypes.始点, _actionMouseMoveLocation)
                _mouseDownShape = _activeActionShape
                GoTo Exit_function

            Case SdoActionModes.計測
                ' Measuring clears the preview collection first, so the only shape it holds is the
                ' measure line.
                _activeActionShapes.Clear()
                _activeActionShape = _activeActionShapes.AddLine(_actionMouseMoveLocation.X, _
                                                                    _actionMouseMoveLocation.Y, _
                                                                    _actionMouseMoveLocation.X, _
                                                                    _actionMouseMoveLocation.Y, _
                                                                    -1)
                _mouseDownShapeEditHandle = _
                    New SdoShapeEditHandle(SdoShapeEditHandleTypes.終点, _actionMouseMoveLocation)
                _mouseDownShape = _activeActionShape
                GoTo Exit_function

            ' Other modes create no preview, which leaves _activeActionShape unchanged.
            Case Else
                GoTo Exit_function

        End Select

Exit_function:
        Return
    End Sub

    ''' <summary>
    ''' 制御操作に基づいてマウスダウン時に処理する(領域作成)
    ''' </summary>
    ''' <param name="e">実行操作種別</param>
    Private Sub ActionMouseDownCreateRegion(ByVal e As Windows.Forms.MouseEventArgs)

        ' A left click finds the closed region around the click among the layers in
        ' ActiveRegionFindLayerKeys. The wait cursor is shown while it is computed.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim findLayerKeys As Integer() = ActiveRegionFindLayerKeys

            '図面上の領域座標化して取り出す
            Dim regionVertexes As SdoPointCollection = Nothing
            Dim regionSegmentFigures As SdoPointCollection() = Nothing
            Dim regionSegments As Integer = 0
            Dim parentShape As SdoShape = Nothing

            Dim actionError As SdoShapeActionExceptionEventArgs = Nothing
            Dim currentCursor As System.Windows.Forms.Cursor = _
                _windowPictureBox.Cursor
            _windowPictureBox.Cursor = Cursors.WaitCursor

            ' CreateRegionVertexes fills the region outline, its segment figures, the segment
            ' count and any enclosing parent shape, and returns False when no region can be
            ' formed.
            If _shapes.CreateRegionVertexes(_actionMouseMoveLocation.X, _
                                            _actionMouseMoveLocation.Y, _
                                            findLayerKeys, _
                                            regionVertexes, _
                                            regionSegmentFigures, _
                                            regionSegments, _
                                            parentShape) Then

                ' The shapes that already have an equal region are passed to
                ' OnShapeRegionCreating; a cancel from it is reported as ExistRegion.
                Dim shapesList As SdoShapeList = _
                    _shapes.GetEqualRegionShapeList(regionVertexes, _
                                                    regionSegmentFigures, _
                                                    regionSegments)

                'イベントの発生
                Dim ssre As SdoRegionCreatingEventArgs = _
                    New SdoRegionCreatingEventArgs(ShapeEventActionTypes.Input, _
                                                shapesList, _
                                                _activeActionArgument, _
                                                _mouseDownLocation)
                OnShapeRegionCreating(ssre)

                If ssre.Cancel = False Then

                    'アンドゥバッファ作成
                    Dim undoBuffer As SdoUndoBuffer = _undoBuffers.Create()

                    '図形追加
                    Dim addedShape As SdoShape = _
                        _shapes.AddRegion(regionVertexes, _
                                          regionSegmentFigures, _
                                          regionSegments, _
                                          ActiveLayerKey)

                    ' When the region lies inside a parent shape, SetOrderBack orders the new
                    ' region against that parent.
                    If Not parentShape Is Nothing Then
                        _shapes.SetOrderBack(addedShape, parentShape)
                    End If

                    '追加図形を元にイベント発行
                    Dim e2 As SdoCancelShapesEventArgs = _
                        New SdoCancelShapesEventArgs(ShapeEventActionTypes.Input, _
                                                    undoBuffer, _
                                                    addedShape, _
                                                    _activeActionArgument)
                    ' As with the other inputs, a cancel here removes the region just added;
                    ' either way the page is redrawn.
                    OnShapeAdding(e2)

                    'イベントによって取消されていない場合
                    If e2.Cancel = False Then
                        '作成されたレイヤ・シェイプを元にアンドゥバッファデータを作成
                        For Each layer As SdoLayer In e2.LayerList
                            undoBuffer.AddLayer(SdoUndoActionTypes.Add, _
                                                layer) : Next
                        For Each shape As SdoShape In e2.ShapeList
                            undoBuffer.AddShape(SdoUndoActionTypes.Add, _
                                                shape.Key, _
                                                False, _
                                                False) : Next
                        'アンドゥバッファコレクションに追加
                        _undoBuffers.Add(undoBuffer)
                        OnShapeAdded(New SdoShapesEventArgs(ShapeEventActionTypes.Input, _
                                                            undoBuffer, _
                                                            addedShape, _
                                                            _activeActionArgument))
                    Else
                        '取消されていた場合
                        '作成されたシェイプのコレクション要素を削除
                        _shapes.Remove(addedShape.Key, True)
                    End If

                    '作図
                    Draw()

                Else
                    ' A cancelled creating event gives ExistRegion, while a failure to form the
                    ' region gives NonCreateRegion.
                    actionError = _
                                New SdoShapeActionExceptionEventArgs(SdoShapeActionExceptionTypes.ExistRegion)
                End If

            Else
                '領域確定できない場合
                actionError = _
                                New SdoShapeActionExceptionEventArgs(SdoShapeActionExceptionTypes.NonCreateRegion)

            End If

            'カーソルを元に戻す
            _windowPictureBox.Cursor = currentCursor

            ' The cursor is already restored at this point. On error, the mouse-down state is
            ' released before the exception event is raised.
            If Not actionError Is Nothing Then
                '処理終了
                Call ReleaseMouseDown()
                OnShapeActionException(actionError)
            End If

        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then

        End If

    End Sub

    ''' <summary>
    ''' 制御操作に基づいてマウスダウン時に処理する(文字入力)
    ''' </summary>
    ''' <param name="e">実行操作種別</param>
    Private Sub ActionMouseDownText(ByVal e As Windows.Forms.MouseEventArgs)

        ' A left click on an existing text shape only selects it and raises the double-click
        ' handling used for editing. Any other left click creates a new empty text at the click.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            'マウスダウンの場所のシェイプを元に処理

            'テキストシェイプがある場合
            _mouseDownShape = _shapes.HitTest( _
                CreateSearchRect(_actionMouseMoveLocation, SdoConstants.HitTestShapeMarginPixel))
            If Not _mouseDownShape Is Nothing _
                AndAlso _mouseDownShape.ShapeType = SdoShapeTypes.テキスト Then
                '選択状態にする
                _selection.Clear()
                ' The selection is cleared first, so the hit text shape is the only selected shape
                ' when the double-click handling runs.
                _mouseDownShape.Select()
                '再描画
                Draw()
                'テキストシェイプのダブルクリックと同じ処理を実行
                OnMouseDoubleClick( _
                    New SdoMouseEventArgs(e, _actionMouseMoveLocation))
                GoTo Exit_Function
            End If

            'テキストシェイプの作成と編集
            Dim addedShape As SdoTextShape = _
                _shapes.AddText(_actionMouseMoveLocation.X, _actionMouseMoveLocation.Y, "", -1)
            '新規規作成したテキストシェイプを一時編集中とするためカーソル位置と紐付ける
            _mouseDownShape = addedShape
            '四角枠を表示
            Dim rectPenConstruction As Pen = New Pen(Color.Black, 0)
            ' A dotted frame, ten font heights wide and one high, is drawn on _frontDevice at the
            ' click to show where the new text goes.
            rectPenConstruction.DashStyle = DashStyle.Dot
            _frontDevice.DrawRectangle(rectPenConstruction, _
                                       _actionMouseMoveLocation.X, _
                                       _actionMouseMoveLocation.Y, _
                                       _actionMouseMoveLocation.X + addedShape.TextFontHeight * 10, _
                                       _actionMouseMoveLocation.Y + addedShape.TextFontHeight)
            ' The pen is disposed right after drawing; only the frame is kept on the device.
            rectPenConstruction.Dispose()

            'テキストシェイプのダイナミックカーソルが表示される
            RefreshWindowSurface()

            'アンドゥバッファ追加
            Dim undoBuffer As SdoUndoBuffer = _undoBuffers.Create

            '図形追加後のイベントシステムの初期化
            Dim shapeEventArgs As New SdoCancelShapesEventArgs(ShapeEventActionTypes.Input, undoBuffer, addedShape, _activeActionArgument)
            '作成された図形が親図面に追加されることを通知するイベントシステム
            OnShapeAdding(shapeEventArgs)

            '外部仕様によってイベントの処理が中止された場合
            If shapeEventArgs.Cancel = True Then
                'シェイプおよびレイヤの削除
                _shapes.Remove(addedShape.Key, True)
            Else
                '作成されたレイヤを元に操作を行うバッファレイヤデータを作成
                For Each addedLayer As SdoLayer In shapeEventArgs.LayerList
                    ' The undo and event steps repeat the shape-input commit: cancel removes the
                    ' text, otherwise the layers and shapes from the event go into the buffer.
                    Call undoBuffer.AddLayer(SdoUndoActionTypes.Add, addedLayer)
                Next

                '作成されたシェイプを元に操作を行うバッファシェイプデータを作成
                For Each addedShape2 As SdoShape In shapeEventArgs.ShapeList
                    Call undoBuffer.AddShape(SdoUndoActionTypes.Add, addedShape2.Key, False, False)
                Next

                '操作履歴を追加
                _undoBuffers.Add(undoBuffer)
                OnShapeAdded(New SdoShapesEventArgs(ShapeEventActionTypes.Input, undoBuffer, addedShape, _activeActionArgument))
            End If
            '再描画
            Draw()
            '結果通知
            OnShapeAddOperated(System.EventArgs.Empty)

Exit_Function:
            ' Both the hit path and the new-text path reach this label, so _mouseDownShape never
            ' stays set after a text click.
            _mouseDownShape = Nothing

        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then


        End If

    End Sub

    ''' <summary>
    ''' 制御操作に基づいてマウスダウン時に処理する(接続点)
    ''' </summary>
    ''' <param name="e">実行操作種別</param>
    Private Sub ActionMouseDownConnectPoint(ByVal e As Windows.Forms.MouseEventArgs)
        ' Works on the first selected shape and looks for a connect point within
        ' HitTestFunctionPointMarginPixel of the click.
        Dim activeShape As SdoShape = _selection.ItemAt(0)
        Dim functionPointIndex As Integer = 0
        'スナップ許容範囲を算出
        Dim search As SdoRectRegion = CreateSearchRect(_actionMouseMoveLocation, SdoConstants.HitTestFunctionPointMarginPixel)

        'クリック位置に接続機能点が存在するか検索
        Dim keyFound As Boolean = activeShape.SearchFunctionPoint(_actionMouseMoveLocation, _
                                                                    search, _
                                                                    SdoFunctionPointTypes.ConnectPoint, _
                                                                    False, _
                                                                    False, _
                                                                    functionPointIndex, _
                                                                    New SdoPoint(0, 0), _
                                                                    0)
        ' A left click on an existing connect point stores the shape and point index for dragging.
        ' A left click elsewhere adds a new connect point at the click.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If keyFound = True Then
                'マウスポインタのある機能点をクリック操作対象として保存
                _mouseDownShape = activeShape
                _mouseDownShapeFunctionPointIndex = functionPointIndex
            Else
                '追加の場合
                'アンドゥバッファの作成およびコレクションへの追加
                Dim undoBuffer As SdoUndoBuffer = _undoBuffers.Create()
                ' The Edit undo entry is created and added before the function point list changes.
                undoBuffer.AddShape(SdoUndoActionTypes.Edit, activeShape.Key, True, False)
                _undoBuffers.Add(undoBuffer)
                activeShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, _
                                                _actionMouseMoveLocation.X, _
                                                _actionMouseMoveLocation.Y, _
                                                0, _
                                                False, _
                                                False, _
                                                "")

                '再描画
                activeShape.Refresh()
                Draw()
            End If

        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right click removes the hit connect point with an undo entry. _actionModeContinue
            ' keeps the action alive for the right-click popup; a right click that hits nothing
            ' does nothing.
            If keyFound = True Then
                '削除の場合
                'アンドゥバッファの作成およびコレクションへの追加
                Dim undoBuffer As SdoUndoBuffer = _undoBuffers.Create()
                undoBuffer.AddShape(SdoUndoActionTypes.Edit, activeShape.Key, True, False)
                _undoBuffers.Add(undoBuffer)
                activeShape.FunctionPoints.Remove(functionPointIndex)

                '再描画
                activeShape.Refresh()
                Draw()

                '操作を継続させる(右クリック時のポップアップメニュー表示用)
                _actionModeContinue = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' 制御操作に基づいてマウスダウン時に処理する(位置点)
    ''' </summary>
    ''' <param name="e">実行操作種別</param>
    Private Sub ActionMouseDownLocationPoint(ByVal e As Windows.Forms.MouseEventArgs)
        ' Same flow as for connect points, but a shape keeps at most one location point as far as
        ' this method goes.
        Dim activeShape As SdoShape = _selection.ItemAt(0)
        Dim functionPointIndex As Integer = 0
        'スナップ許容範囲を算出
        Dim search As SdoRectRegion = CreateSearchRect(_actionMouseMoveLocation, SdoConstants.HitTestFunctionPointMarginPixel)

        'クリック位置に位置機能点が存在するか検索
        Dim keyFound As Boolean = activeShape.SearchFunctionPoint(_actionMouseMoveLocation, _
                                                                    search, _
                                                                    SdoFunctionPointTypes.LocationPoint, _
                                                                    False, _
                                                                    False, _
                                                                    functionPointIndex, _
                                                                    New SdoPoint(0, 0), _
                                                                    0)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If keyFound = True Then
                'マウスポインタのある機能点をクリック操作対象として保存
                _mouseDownShape = activeShape
                _mouseDownShapeFunctionPointIndex = functionPointIndex
            Else
                '追加の場合

                'アンドゥバッファの作成およびコレクションへの追加
                Dim undoBuffer As SdoUndoBuffer = _undoBuffers.Create()
                undoBuffer.AddShape(SdoUndoActionTypes.Edit, activeShape.Key, True, False)
                _undoBuffers.Add(undoBuffer)

                '既存の機能点の削除
                Dim functionPointExist As Integer = _
                    activeShape.FunctionPointFirstIndex(SdoFunctionPointTypes.LocationPoint)
                ' Before adding, the first existing location point is removed. For example, a
                ' location point at index 2 is deleted and the click position is added as the new
                ' one.
                If functionPointExist >= 0 Then activeShape.FunctionPoints.Remove(functionPointExist)

                activeShape.FunctionPoints.Add(SdoFunctionPointTypes.LocationPoint, _
                                                _actionMouseMoveLocation.X, _
                                                _actionMouseMoveLocation.Y, _
                                                0, _
                                                False, _
                                                False, _
                                                "")
                '再描画
                activeShape.Refresh()
                Draw()
            End If

        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            ' The right-click removal matches the connect-point version, including setting
            ' _actionModeContinue for the popup menu.
            If keyFound = True Then
                '削除の場合
                'アンドゥバッファの作成およびコレクションへの追加
                Dim undoBuffer As SdoUndoBuffer = _undoBuffers.Create()
                undoBuffer.AddShape(SdoUndoActionTypes.Edit, activeShape.Key, True, False)
                _undoBuffers.Add(undoBuffer)
                activeShape.FunctionPoints.Remove(functionPointIndex)

                '再描画
                activeShape.Refresh()
                Draw()

                '操作を継続させる(右クリック時のポップアップメニュー表示用)
                _actionModeContinue = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' 制御操作に基づいてマウスダウン時に処理する(貼付け)
    ''' </summary>
    ''' <param name="e">実行操作種別</param>
    Private Sub ActionMouseDownPaste(ByVal e As Windows.Forms.MouseEventArgs)
        ' A left click resets both paste counters to 1; they act as the step counts for placing
        ' multiple pasted shapes.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            '複数貼付け時の座標に使うカウント数
            _pasteShapesCountX = 1
            _pasteShapesCountY = 1
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then

        End If
    End Sub
#End Region

End Class
