' Resolves the mouse cursor to snap points and draws the feedback for them inside SdoPage.
' SearchPoint works through a fixed priority of snap sources (pole line, arc angle line, function
' points, right-angle connect points, shape geometry, grid) on its own copy of the caller's
' conditions and fills a SdoSearchFoundPointDatas. DrawSearchPointSnapMark paints marks from that
' same conditions and result pair. ActionMouseMovePaste uses both to preview a repeated paste as a
' grid of outlines between the mouse-down and current locations, keeping step and count in page
' fields. The grid helpers round a point to the nearest grid line within a pixel margin, and
' ActionMouseUpFunctionPoint commits a dragged function point.
Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Partial Public NotInheritable Class SdoPage
    Implements IDisposable


#Region "マウス処理用"


#End Region

#Region "マウスアクション処理"
    ''' <summary>
    ''' マウス移動時（貼り付け）の処理。
    ''' </summary>
    Private Sub ActionMouseMovePaste(ByVal e As MouseEventArgs)

        ' Runs only while no shape was hit at mouse-down and the paste is being extended along at
        ' least one axis; otherwise this move does nothing here.
        If _mouseDownShape Is Nothing Then
            If _pasteShapesExtensionOperationX = True OrElse _
                    _pasteShapesExtensionOperationY = True Then
                Dim ssrdMouseMove As SdoSearchPointDatas = Nothing
                Dim pevMouseMove As SdoPointSearchingEventArgs = Nothing
                ' Outlines and snap marks go to the action draw device, while the size adjustments
                ' below are measured with _backDevice.
                Dim dev As SdoDevice = _mouseActionDrawArgs.Device

                ' The whole overlay is rebuilt on every move: it is cleared here and presented by
                ' RefreshWindowSurface at the end.
                Call ClearWindowSurface()

                '--------------------------
                '現時点の操作対象ポイントを求める。
                ssrdMouseMove = New SdoSearchPointDatas
                ' The mouse-down location acts as the previous point, so pole-line and on-line
                ' snaps are measured from where the paste starts.
                ssrdMouseMove.SearchPrevPoint = _actionMouseDownLocation
                ssrdMouseMove.SearchPrevPointFlag = True
                ssrdMouseMove.SearchPoint = _actionMouseMoveLocation
                ssrdMouseMove.RightAngleActionMode = False
                ssrdMouseMove.NormalPointSearch = True
                ssrdMouseMove.GridLineSearch = True
                ssrdMouseMove.FunctionPointSearch = True
                ssrdMouseMove.RightAngleNearConnectPointSearch = True
                ssrdMouseMove.FunctionPointType = SdoFunctionPointTypes.ConnectPoint
                ' A null Root leaves AllowSnaps Nothing, which SearchPoint and
                ' DrawSearchPointSnapMark each replace with a new SdoAllowSnaps.
                ssrdMouseMove.AllowSnaps = Me.Root?.AllowSnaps
                pevMouseMove = New SdoPointSearchingEventArgs(e, _actionMouseMoveLocation, ssrdMouseMove, False)
                ' When point searching is off, neither the search nor the OnShapePointSearching
                ' notification runs, so handlers cannot cancel this move.
                If Me.ActionSearchPointEnabled = True Then
                    ' The result is written into the event args' own result object, so
                    ' OnShapePointSearching handlers see the snapped point and may change it or
                    ' cancel.
                    Call Me.SearchPoint(ssrdMouseMove, _
                            pevMouseMove.SearchFoundPointDatas, True) 'v11.1.1 スナップの図形優先をする為
                    Call OnShapePointSearching(pevMouseMove)
                End If
                ' A cancel leaves the surface cleared and returns before the move location is
                ' updated or anything is drawn.
                If pevMouseMove.Cancel = True Then Return

                Call DrawSearchPointSnapMark(ssrdMouseMove, pevMouseMove.SearchFoundPointDatas)

                ' From here on the snapped point, not the raw cursor, decides the paste extent.
                _actionMouseMoveLocation = pevMouseMove.SearchFoundPointDatas.FoundPoint
                ' pos is the pin of the top-most shape of the first active shape, and oPos and oSz
                ' are the bounding box of all active shapes, so the offset oPos - pos places each
                ' outline relative to that pin.
                Dim pshape As SdoShape = _activeActionShapes.First.TopMost
                Dim rc As SdoRectRegion = _activeActionShapes.GetAllRangeRect
                Dim pos As SdoPoint = pshape.Pin
                Dim oPos As New SdoPoint(rc.X1, rc.Y1)
                Dim oSz As New SdoSize(rc.X2 - rc.X1, rc.Y2 - rc.Y1)

                ' A box of zero size on both axes previews no copies. A box that is flat on one
                ' axis takes _backDevice.GetDeviceWidth(1) or GetDeviceHeight(1) as that size, so
                ' its step is not zero.
                If oSz.Width <> 0 OrElse oSz.Height <> 0 Then
                    If oSz.Width = 0 Then oSz.Width = _backDevice.GetDeviceWidth(1)
                    If oSz.Height = 0 Then oSz.Height = _backDevice.GetDeviceHeight(1)

                    ' An interval of zero or less packs the copies edge to edge, stepping by the
                    ' box size; a positive interval is used as the step directly.
                    If _pasteShapesIntervalX <= 0 Then
                        _pasteShapesStepX = oSz.Width
                    Else
                        _pasteShapesStepX = _pasteShapesIntervalX
                    End If
                    If _pasteShapesIntervalY <= 0 Then
                        _pasteShapesStepY = oSz.Height
                    Else
                        _pasteShapesStepY = _pasteShapesIntervalY
                    End If

                    ' Steps take the sign of the drag direction. For example, with a box width of
                    ' 10, interval 0, and a drag from X=100 to X=75, the step becomes -10.
                    If _actionMouseMoveLocation.X < _actionMouseDownLocation.X Then
                        _pasteShapesStepX = -_pasteShapesStepX
                    End If
                    If _actionMouseMoveLocation.Y < _actionMouseDownLocation.Y Then
                        _pasteShapesStepY = -_pasteShapesStepY
                    End If

                    ' The count is 1 + floor(|drag| / |step|). For example, a step of 10 and a
                    ' drag of 25 give 1 + Int(2.5) = 3 copies along X. Only an axis whose
                    ' extension flag is set is recounted; the other axis keeps its earlier count
                    ' field.
                    If _pasteShapesExtensionOperationX = True AndAlso _
                            _pasteShapesStepX <> 0 Then
                        _pasteShapesCountX = _
                                CInt(1 _
                                        + Int( _
                                                Math.Abs( _
                                                        _actionMouseMoveLocation.X _
                                                                - _actionMouseDownLocation.X) _
                                                        / Math.Abs(_pasteShapesStepX) _
                                        ) _
                                )

                    End If
                    If _pasteShapesExtensionOperationY = True AndAlso _
                            _pasteShapesStepY <> 0 Then
                        _pasteShapesCountY = _
                                CInt(1 _
                                        + Int( _
                                                Math.Abs( _
                                                        _actionMouseMoveLocation.Y _
                                                                - _actionMouseDownLocation.Y) _
                                                        / Math.Abs(_pasteShapesStepY) _
                                        ) _
                                )
                    End If
                    'y軸の座標軸は反転前の座標系で処理
                    Dim p As Pen = _mouseActionDrawArgs.DrawPen

                    ' The same amounts used for a flat box are subtracted from each outline's far
                    ' corner, so an outline ends short of the next cell's origin.
                    Dim deltaWidth As Integer = _backDevice.GetDeviceWidth(1)
                    Dim deltaHeight As Integer = _backDevice.GetDeviceHeight(1)
                    For iy As Integer = 0 To _pasteShapesCountY - 1
                        For ix As Integer = 0 To _pasteShapesCountX - 1
                            ' Cell (0,0) is skipped because DrawMoving below draws the shapes
                            ' themselves there.
                            If ix = 0 AndAlso iy = 0 Then
                                Continue For

                            Else
                                ' A cell's origin is the mouse-down point, plus the box corner's
                                ' offset from the pin, plus ix steps. For example, down X=100, box
                                ' left 40, pin X=50, step 10 and ix=2 give 100 - 10 + 20 = 110.
                                Dim px As Double = _actionMouseDownLocation.X _
                                        + (oPos.X - pos.X) _
                                        + (_pasteShapesStepX * ix)
                                Dim py As Double = _actionMouseDownLocation.Y _
                                        + (oPos.Y - pos.Y) _
                                        + (_pasteShapesStepY * iy)
                                dev.DrawRectangle(p, _
                                                  px, _
                                                  py, _
                                                  px + oSz.Width - deltaWidth, _
                                                  py + oSz.Height - deltaHeight)
                            End If
                        Next
                    Next
                End If

                ' Draws the actual shapes shifted so that the paste pin lands on the mouse-down
                ' location.
                _activeActionShapes.DrawMoving(_mouseActionDrawArgs, _
                        _actionMouseDownLocation.X - _pasteShapesPin.X, _
                        _actionMouseDownLocation.Y - _pasteShapesPin.Y)

                ' Support rectangle spanning the drag from the mouse-down point to the snapped
                ' current point.
                dev.DrawRectangle(_mouseActionDrawArgs.SupportDrawPen, _
                        _actionMouseDownLocation, _
                        _actionMouseMoveLocation)

                Call RefreshWindowSurface()

            End If
        End If
    End Sub

    ''' <summary>
    ''' カーソルポイント近傍の操作対象ポイントを求める。
    ''' </summary>
    ''' <param name="sourceSearchPointDatas">現時点の操作対象ポイントを求める為の条件。</param>
    ''' <param name="searchFoundPointDatas">操作対象ポイントを求めた結果。</param>
    ''' <param name="isShapeSnapUse">オブジェクトスナップ図形を使用するか否か。</param>
    ''' <remarks>操作対象ポイントが現在の図形データにヒットした場合、戻り値にTrueが戻ります。</remarks>
    Private Function SearchPoint(ByVal sourceSearchPointDatas As SdoSearchPointDatas, _
            ByVal searchFoundPointDatas As SdoSearchFoundPointDatas, _
            ByVal isShapeSnapUse As Boolean) As Boolean 'v11.1.1 スナップの図形優先をする為

        ' fEnds records a pole-line snap, which later enables the right-angle on-line search.
        ' fEndp is the return value, and it also stops lower-priority stages once a snap is
        ' accepted.
        Dim fEnds As Boolean = False
        Dim fEndp As Boolean = False
        ' Later stages rewrite ssrd.SearchPoint on this new conditions object rather than on the
        ' caller's object.
        Dim ssrd As New SdoSearchPointDatas(sourceSearchPointDatas)
        Dim snap As SdoAllowSnaps = ssrd.AllowSnaps
        If snap Is Nothing Then snap = New SdoAllowSnaps

        ' Result defaults are the raw search point, no snap, no shape and function point index -1,
        ' so a search that finds nothing reports the cursor position.
        searchFoundPointDatas.Shape = Nothing
        searchFoundPointDatas.FoundPoint = ssrd.SearchPoint
        searchFoundPointDatas.SnapType = SdoSnapTypes.None
        searchFoundPointDatas.FunctionPointStatus = False
        searchFoundPointDatas.FunctionPointIndex = -1
        searchFoundPointDatas.RightAngleNearConnectPoints = Nothing

        With ssrd

            '----------------------------------------
            '極ライン上の座標を求める。
            If snap.PolePoint = True AndAlso _
                    .NormalPointSearch = True AndAlso _
                    .SearchPrevPointFlag = True AndAlso _
                    .RightAngleActionMode = False AndAlso _
                    Control.ModifierKeys <> Keys.Shift AndAlso _
                    SearchPoleLine(.SearchPrevPoint, .SearchPoint, searchFoundPointDatas.FoundPoint) = True Then
                ' The pole-line point replaces the search point, so every later stage searches
                ' around that point on the pole line. Holding only Shift skips this stage.
                .SearchPoint = searchFoundPointDatas.FoundPoint
                fEnds = True
            End If

            '円弧モードの２点目の場合
            '前点を原点とする各角度線上を求める。
            If snap.Arc2AngleSnap = True AndAlso _
                    .NormalPointSearch = True AndAlso _
                    .SearchPrevPointFlag = True AndAlso _
                    .RightAngleActionMode = False AndAlso _
                    Control.ModifierKeys <> Keys.Shift AndAlso _
                    _actionMode = SdoActionModes.円弧2 AndAlso _
                    _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.終点 Then

                ' Vertex 1 of the active action shape is the origin of the angle lines. A snapped
                ' point becomes the search point for the later stages but does not set fEndp.
                Dim cp As SdoPoint = _activeActionShape.Vertexes.Item(1)

                If SearchAngleSnapLine(cp, _
                                        .SearchPrevPoint, _
                                        .SearchPoint, _
                                        searchFoundPointDatas.FoundPoint) = True Then

                    .SearchPoint = searchFoundPointDatas.FoundPoint
                End If
            End If

            '----------------------------------------
            '配置形状の機能ポイントを優先。
            If .FunctionPointSearch = True Then
                Dim rc As SdoRectRegion

                If fEndp = False Then
                    ' Function points are hit-tested in a square of
                    ' HitTestFunctionPointMarginPixel around the search point, and shapes listed
                    ' in NonSearchShapes are excluded.
                    rc = CreateSearchRect(.SearchPoint, SdoConstants.HitTestFunctionPointMarginPixel)
                    If _shapes.SearchFunctionPoint( _
                            .SearchPoint, _
                            rc, _
                            .FunctionPointType, _
                            .NonSearchShapes, _
                            searchFoundPointDatas.Shape, _
                            searchFoundPointDatas.FunctionPointIndex, _
                            searchFoundPointDatas.FoundPoint) = True Then

                        ' The status is set as soon as a function point is hit, even when the
                        ' right-angle rule or the snap permissions below then reject it.
                        searchFoundPointDatas.FunctionPointStatus = True

                        Dim condition As Boolean = False
                        ' In right-angle mode with a previous point, the hit counts only when it
                        ' shares X or Y with that point, which keeps the segment horizontal or
                        ' vertical.
                        If .RightAngleActionMode = True Then
                            If .SearchPrevPointFlag = True Then
                                If .SearchPrevPoint.IdenticalX(searchFoundPointDatas.FoundPoint.X) = True OrElse _
                                        .SearchPrevPoint.IdenticalY(searchFoundPointDatas.FoundPoint.Y) = True Then
                                    condition = True
                                End If
                            Else
                                condition = True
                            End If
                        Else
                            condition = True
                        End If

                        If condition = True Then

                            ' The requested function point type decides which permission applies
                            ' and which snap type is reported. A hit whose permission is off
                            ' leaves fEndp False.
                            If .FunctionPointType = SdoFunctionPointTypes.LocationPoint Then
                                If snap.LocationPoint = True Then
                                    searchFoundPointDatas.SnapType = SdoSnapTypes.指標点
                                    Dim e As New SdoConnectPointHitEventArgs(searchFoundPointDatas.Shape, _
                                            searchFoundPointDatas.FunctionPointIndex, _
                                            searchFoundPointDatas.FoundPoint)
                                    ' Handlers receive the shape, the function point index and the
                                    ' point that was hit.
                                    Call OnConnectPointHited(e)
                                    fEndp = True
                                End If

                            Else
                                If snap.ConnectionPoint = True Then
                                    searchFoundPointDatas.SnapType = SdoSnapTypes.接続点
                                    Dim e As New SdoConnectPointHitEventArgs(searchFoundPointDatas.Shape, _
                                            searchFoundPointDatas.FunctionPointIndex, _
                                            searchFoundPointDatas.FoundPoint)
                                    Call OnConnectPointHited(e)
                                    fEndp = True
                                End If
                            End If

                        End If
                    End If
                End If

                ' Raised whenever the function point search ran but accepted no function point
                ' snap.
                If fEndp = False Then
                    Call OnConnectPointNon(EventArgs.Empty) 'v10.3.0
                End If
            End If

            '----------------------------------------
            '水平垂直先の接続点を優先。
            If snap.RightAngleAwayConnectionPoint = True AndAlso _
                    fEndp = False AndAlso _
                    .RightAngleNearConnectPointSearch = True Then

                ' Collects connect points lying horizontally or vertically in line with the search
                ' point. The nearest one becomes the search point for the shape and grid stages,
                ' and the list is resolved after all stages have run.
                Dim rc As SdoRectRegion = CreateSearchRect(.SearchPoint, SdoConstants.HitTestFunctionPointMarginPixel) 'v10.3.0

                If _shapes.SearchRightAngleNearConnectPoint( _
                        .SearchPoint, _
                        rc, _
                        .NonSearchShapes, _
                        searchFoundPointDatas.RightAngleNearConnectPoint, _
                        searchFoundPointDatas.RightAngleNearConnectPoints) = True Then
                    .SearchPoint = searchFoundPointDatas.RightAngleNearConnectPoint
                End If
            End If

            '----------------------------------------
            '配置形状の角点を処理。
            If fEndp = False _
                    AndAlso .NormalPointSearch = True Then

                ' Each shape's bounding box is widened on every side by
                ' GetWorldWidth/GetWorldHeight of HitTestTipPointMarginPixel + 1 before its points
                ' are tested.
                Dim deltaX As Double = _backDevice.GetWorldWidth(SdoConstants.HitTestTipPointMarginPixel + 1)
                Dim deltaY As Double = _backDevice.GetWorldHeight(SdoConstants.HitTestTipPointMarginPixel + 1)

                ' Walks from the last shape backwards. The first shape that yields a snap wins,
                ' and Exit While leaves tShape on that shape.
                Dim tShape As SdoShape = _shapes.Last
                While tShape IsNot Nothing
                    ' Only shapes on point-searchable layers qualify. A shape must also be
                    ' top-level (ParentShapeKey -1) or have ParentAsync set, and must not be
                    ' excluded by the caller.
                    If tShape.Layer.CanPointSearch = True AndAlso _
                            (tShape.ParentShapeKey = -1 OrElse tShape.ParentAsync = True) AndAlso _
                            .NonSearchShapes.Contains(tShape) = False Then
                        Dim rc As SdoRectRegion = New SdoRectRegion(tShape.RectRegion)

                        rc.X1 -= deltaX
                        rc.Y1 -= deltaY
                        rc.X2 += deltaX
                        rc.Y2 += deltaY
                        If SdoTools.PointInRect(rc, .SearchPoint) = True Then
                            'ラバーのある図形の場合の線分の先点上の座標を求める。
                            If .SearchPrevPointFlag = True _
                                    AndAlso .RightAngleActionMode = True Then
                                If snap.CornerPoint = True Then
                                    ' When isShapeSnapUse is False, the shape's NonSnapFlags are
                                    ' ignored; otherwise a set flag disables that snap kind for
                                    ' this shape only.
                                    If isShapeSnapUse = False OrElse (tShape.NonSnapFlags And SdoShapeNonSnapFlags.端点) = 0 Then
                                        If tShape.SearchLineTip(.SearchPrevPoint, _
                                                .SearchPoint, _
                                                searchFoundPointDatas.FoundPoint) = True Then
                                            searchFoundPointDatas.SnapType = SdoSnapTypes.端点
                                            fEndp = True
                                            Exit While
                                        End If
                                    End If
                                End If

                                '線分の中点上の座標を求める。
                                If snap.MiddlePoint = True Then
                                    If isShapeSnapUse = False OrElse (tShape.NonSnapFlags And SdoShapeNonSnapFlags.中点) = 0 Then
                                        If tShape.SearchLineMiddle(.SearchPrevPoint, _
                                                .SearchPoint, _
                                                searchFoundPointDatas.FoundPoint) = True Then
                                            searchFoundPointDatas.SnapType = SdoSnapTypes.中点
                                            fEndp = True
                                            Exit While
                                        End If
                                    End If
                                End If

                                If snap.CenterPoint = True Then
                                    If isShapeSnapUse = False OrElse (tShape.NonSnapFlags And SdoShapeNonSnapFlags.中心点) = 0 Then
                                        If tShape.SearchLineCenter(.SearchPrevPoint, _
                                                .SearchPoint, _
                                                searchFoundPointDatas.FoundPoint) = True Then
                                            searchFoundPointDatas.SnapType = SdoSnapTypes.中心点
                                            fEndp = True
                                            Exit While
                                        End If
                                    End If
                                End If

                                '現在先点の線上の座標を求める。
                                If snap.OnLinePoint = True Then
                                    ' On-line snapping consults no NonSnapFlags, unlike the other
                                    ' kinds.
                                    If tShape.SearchLineOnLine(.SearchPrevPoint, _
                                            .SearchPoint, _
                                            searchFoundPointDatas.FoundPoint, _
                                            searchFoundPointDatas.FoundLinePoint1, _
                                            searchFoundPointDatas.FoundLinePoint2) = True Then
                                        searchFoundPointDatas.SnapType = SdoSnapTypes.線上点
                                        fEndp = True
                                        Exit While
                                    End If
                                End If

                            Else
                                '配置形状の角点を処理。
                                If snap.CornerPoint = True Then
                                    ' Without right-angle mode, the kinds are tried in the order
                                    ' tip, own intersection, intersection with other shapes,
                                    ' middle, center, then on-line.
                                    If isShapeSnapUse = False OrElse (tShape.NonSnapFlags And SdoShapeNonSnapFlags.端点) = 0 Then
                                        If tShape.SearchPointTip(.SearchPoint, _
                                                searchFoundPointDatas.FoundPoint) = True Then
                                            searchFoundPointDatas.SnapType = SdoSnapTypes.端点
                                            fEndp = True
                                            Exit While
                                        End If
                                    End If
                                End If

                                '自身の図形の交点を求める。
                                If snap.IntersectionPoint = True Then
                                    If isShapeSnapUse = False OrElse (tShape.NonSnapFlags And SdoShapeNonSnapFlags.交点) = 0 Then
                                        If tShape.SearchPointIntersect(.SearchPoint, _
                                                searchFoundPointDatas.FoundPoint) = True Then
                                            searchFoundPointDatas.SnapType = SdoSnapTypes.交点
                                            fEndp = True
                                            Exit While
                                        End If
                                    End If
                                End If

                                '他の図形との交点を求める。
                                If snap.IntersectionPoint = True Then
                                    If isShapeSnapUse = False OrElse (tShape.NonSnapFlags And SdoShapeNonSnapFlags.交点) = 0 Then
                                        ' Looks for intersections between tShape and the other
                                        ' shapes in the collection near the search point.
                                        If _shapes.SearchPointIntersect(tShape, _
                                                .SearchPoint, _
                                                searchFoundPointDatas.FoundPoint) = True Then

                                            searchFoundPointDatas.SnapType = SdoSnapTypes.交点
                                            fEndp = True
                                            Exit While
                                        End If
                                    End If
                                End If

                                '中点を求める。
                                If snap.MiddlePoint = True Then
                                    If isShapeSnapUse = False OrElse (tShape.NonSnapFlags And SdoShapeNonSnapFlags.中点) = 0 Then
                                        If tShape.SearchPointMiddle(.SearchPoint, searchFoundPointDatas.FoundPoint) = True Then
                                            searchFoundPointDatas.SnapType = SdoSnapTypes.中点
                                            fEndp = True
                                            Exit While
                                        End If
                                    End If
                                End If

                                If snap.CenterPoint = True Then
                                    If isShapeSnapUse = False OrElse (tShape.NonSnapFlags And SdoShapeNonSnapFlags.中心点) = 0 Then
                                        If tShape.SearchPointCenter(.SearchPoint, searchFoundPointDatas.FoundPoint) = True Then
                                            searchFoundPointDatas.SnapType = SdoSnapTypes.中心点
                                            fEndp = True
                                            Exit While
                                        End If
                                    End If
                                End If

                                '線上の座標を求める。
                                If snap.OnLinePoint = True Then
                                    ' After a pole-line snap or with a previous point, a
                                    ' perpendicular foot on the shape's line is preferred over a
                                    ' plain on-line point.
                                    If fEnds = True OrElse .SearchPrevPointFlag = True Then
                                        ' A scratch result keeps FoundPoint and the line points
                                        ' unchanged when neither line search succeeds.
                                        Dim fdrd As New SdoSearchFoundPointDatas

                                        If tShape.SearchLineOnRightAngleLine( _
                                                .SearchPrevPoint, _
                                                .SearchPoint, _
                                                fdrd.FoundPoint, _
                                                fdrd.FoundLinePoint1, _
                                                fdrd.FoundLinePoint2) = True Then

                                            searchFoundPointDatas.SnapType = SdoSnapTypes.線上点_直角
                                            searchFoundPointDatas.FoundPoint = fdrd.FoundPoint
                                            searchFoundPointDatas.FoundLinePoint1 = fdrd.FoundLinePoint1
                                            searchFoundPointDatas.FoundLinePoint2 = fdrd.FoundLinePoint2
                                            fEndp = True
                                            Exit While

                                        ElseIf tShape.SearchLineOnLine( _
                                                .SearchPrevPoint, _
                                                .SearchPoint, _
                                                fdrd.FoundPoint, _
                                                fdrd.FoundLinePoint1, _
                                                fdrd.FoundLinePoint2) = True Then

                                            searchFoundPointDatas.SnapType = SdoSnapTypes.線上点
                                            searchFoundPointDatas.FoundPoint = fdrd.FoundPoint
                                            searchFoundPointDatas.FoundLinePoint1 = fdrd.FoundLinePoint1
                                            searchFoundPointDatas.FoundLinePoint2 = fdrd.FoundLinePoint2
                                            fEndp = True
                                            Exit While
                                        End If

                                    Else
                                        Dim fdrd As New SdoSearchFoundPointDatas

                                        ' Without any previous point, only the nearest point on
                                        ' the shape's outline is sought.
                                        If tShape.SearchPointOnLine( _
                                                .SearchPoint, _
                                                fdrd.FoundPoint, _
                                                fdrd.FoundLinePoint1, _
                                                fdrd.FoundLinePoint2) = True Then

                                            searchFoundPointDatas.SnapType = SdoSnapTypes.線上点
                                            searchFoundPointDatas.FoundPoint = fdrd.FoundPoint
                                            searchFoundPointDatas.FoundLinePoint1 = fdrd.FoundLinePoint1
                                            searchFoundPointDatas.FoundLinePoint2 = fdrd.FoundLinePoint2
                                            fEndp = True
                                            Exit While
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' When no shape snaps, the loop ends with tShape set to Nothing.
                    tShape = _shapes.Previous(tShape)
                End While
                ' Shape is assigned only on a geometry snap. After a function point hit this block
                ' is skipped, and the shape set by SearchFunctionPoint remains.
                If fEndp = True Then
                    searchFoundPointDatas.Shape = tShape
                End If

                '----------------------------------------
                'グリッド上の座標を求める。
                If .GridLineSearch = True Then
                    ' The grid is consulted only when no stronger snap was accepted, and
                    ' right-angle mode restricts it to the direction of the rubber line.
                    If fEndp = False Then
                        Dim condition As Boolean = False
                        If .SearchPrevPointFlag = True AndAlso _
                                .RightAngleActionMode = True Then
                            If SearchRightAngleLineOnGrid(.SearchPrevPoint, _
                                    .SearchPoint, _
                                    searchFoundPointDatas.FoundPoint, _
                                    searchFoundPointDatas.SnapType) = True Then
                                condition = True
                            End If
                        Else
                            If SearchPointOnGrid(.SearchPoint, _
                                    searchFoundPointDatas.FoundPoint, _
                                    searchFoundPointDatas.SnapType) = True Then
                                condition = True
                            End If
                        End If
                        ' Grid intersections and grid line points each need their own permission.
                        ' When that permission is off, FoundPoint and SnapType still hold the grid
                        ' result, but fEndp stays False.
                        If condition = True Then
                            If searchFoundPointDatas.SnapType = SdoSnapTypes.グリッド交点 Then
                                If snap.GridIntersectionPoint = True Then
                                    fEndp = True
                                End If
                            Else
                                If snap.GridOnLinePoint = True Then
                                    fEndp = True
                                End If
                            End If
                        End If

                    ElseIf searchFoundPointDatas.SnapType = SdoSnapTypes.線上点_直角 _
                            OrElse searchFoundPointDatas.SnapType = SdoSnapTypes.線上点 Then

                        ' An on-line snap can be refined to the place where its line crosses a
                        ' nearby grid line. The on-line point becomes the centre of that search,
                        ' and on success the type becomes a grid intersection.
                        If snap.GridIntersectionPoint = True Then
                            .SearchPoint = searchFoundPointDatas.FoundPoint
                            Dim p As New SdoPoint
                            If SearchPointLineOnGrid(.SearchPoint, _
                                    searchFoundPointDatas.FoundLinePoint1, _
                                    searchFoundPointDatas.FoundLinePoint2, _
                                    p) = True Then

                                searchFoundPointDatas.FoundPoint = p
                                searchFoundPointDatas.SnapType = SdoSnapTypes.グリッド交点
                            End If
                        End If
                    End If
                End If

            End If
        End With

        If searchFoundPointDatas.RightAngleNearConnectPoints IsNot Nothing Then
            If fEndp = True Then
                ' A direct connect point snap drops the list of right-angle connect point
                ' candidates.
                If searchFoundPointDatas.SnapType = SdoSnapTypes.接続点 Then
                    searchFoundPointDatas.RightAngleNearConnectPoints = Nothing

                Else
                    ' Re-searches with zero margin around the snapped point. If a candidate is
                    ' found but is not exactly that point, the list is dropped.
                    Dim rc As SdoRectRegion = CreateSearchRect(searchFoundPointDatas.FoundPoint, 0)
                    If _shapes.SearchRightAngleNearConnectPoint( _
                            searchFoundPointDatas.FoundPoint, _
                            rc, _
                            ssrd.NonSearchShapes, _
                            searchFoundPointDatas.RightAngleNearConnectPoint, _
                            searchFoundPointDatas.RightAngleNearConnectPoints) = True Then
                        If searchFoundPointDatas.FoundPoint.Identical(searchFoundPointDatas.RightAngleNearConnectPoint) = False Then
                            searchFoundPointDatas.RightAngleNearConnectPoints = Nothing
                        End If
                    End If
                End If

            Else
                ' With no other snap, the nearest right-angle connect point itself becomes the
                ' result, with its own snap type.
                If snap.RightAngleAwayConnectionPoint = True Then
                    searchFoundPointDatas.FoundPoint = searchFoundPointDatas.RightAngleNearConnectPoint
                    searchFoundPointDatas.SnapType = SdoSnapTypes.水平垂直先の接続点
                    fEndp = True
                End If
            End If
        End If

        ' True only when some stage accepted a snap. FoundPoint may still have moved onto a pole
        ' line, an angle line or the grid when the result is False.
        Return fEndp
    End Function

    ''' <summary>
    ''' 操作対象ポイントのスナップマークを表示する
    ''' </summary>
    Private Sub DrawSearchPointSnapMark(ByVal searchPointDatas As SdoSearchPointDatas, ByVal searchFoundPointDatas As SdoSearchFoundPointDatas)

        ' Permissions are read from the conditions object, not from the search result.
        Dim snap As SdoAllowSnaps = searchPointDatas.AllowSnaps
        If snap Is Nothing Then snap = New SdoAllowSnaps

        With searchPointDatas
            ' In right-angle mode no pole line is drawn. Only the snap mark's style changes when
            ' the found point lies on a pole line from the previous point.
            If .RightAngleActionMode = True Then
                ' Nothing is drawn in this mode unless the snap type is nonzero.
                If searchFoundPointDatas.SnapType <> 0 Then
                    DrawConnectPointGuideLine(_mouseActionDrawArgs, _
                                              searchFoundPointDatas.RightAngleNearConnectPoint, _
                                              searchFoundPointDatas.RightAngleNearConnectPoints)
                    If .SearchPrevPointFlag = True Then
                        ' A missing AllowSnaps is treated as default settings, as in SearchPoint.
                        If snap.PolePoint = True AndAlso _
                                IsPoleLine(.SearchPrevPoint, _
                                searchFoundPointDatas.FoundPoint) = True Then

                            DrawSnapMark(_mouseActionDrawArgs, searchFoundPointDatas, True)

                        Else
                            DrawSnapMark(_mouseActionDrawArgs, searchFoundPointDatas, False)
                        End If

                    Else
                        DrawSnapMark(_mouseActionDrawArgs, searchFoundPointDatas, False)
                    End If

                End If

            Else
                ' With a previous point, the pole line is drawn whenever pole snapping is on and
                ' the found point lies on a pole line.
                If .SearchPrevPointFlag = True Then
                    If searchFoundPointDatas.SnapType <> 0 Then
                        If snap.PolePoint = True AndAlso _
                                IsPoleLine(.SearchPrevPoint, _
                                searchFoundPointDatas.FoundPoint) = True Then

                            DrawPoleLine(_mouseActionDrawArgs, _
                                         .SearchPrevPoint, _
                                         searchFoundPointDatas.FoundPoint)
                            DrawConnectPointGuideLine(_mouseActionDrawArgs, _
                                                      searchFoundPointDatas.RightAngleNearConnectPoint, _
                                                      searchFoundPointDatas.RightAngleNearConnectPoints)
                            DrawSnapMark(_mouseActionDrawArgs, searchFoundPointDatas, True)

                        Else
                            DrawConnectPointGuideLine(_mouseActionDrawArgs, _
                                                      searchFoundPointDatas.RightAngleNearConnectPoint, _
                                                      searchFoundPointDatas.RightAngleNearConnectPoints)
                            DrawSnapMark(_mouseActionDrawArgs, searchFoundPointDatas, False)
                        End If

                    Else
                        ' With a zero snap type but a point on a pole line, the pole line, guide
                        ' line and pole-style mark are still drawn; otherwise nothing is drawn.
                        If snap.PolePoint = True AndAlso _
                                IsPoleLine(.SearchPrevPoint, _
                                searchFoundPointDatas.FoundPoint) = True Then

                            DrawPoleLine(_mouseActionDrawArgs, _
                                         .SearchPrevPoint, _
                                         searchFoundPointDatas.FoundPoint)
                            DrawConnectPointGuideLine(_mouseActionDrawArgs, _
                                                      searchFoundPointDatas.RightAngleNearConnectPoint, _
                                                      searchFoundPointDatas.RightAngleNearConnectPoints)
                            DrawSnapMark(_mouseActionDrawArgs, searchFoundPointDatas, True)
                        End If
                    End If

                Else
                    ' Without a previous point there is no pole line to test, so only a nonzero
                    ' snap type draws anything.
                    If searchFoundPointDatas.SnapType <> 0 Then
                        DrawConnectPointGuideLine(_mouseActionDrawArgs, _
                                                  searchFoundPointDatas.RightAngleNearConnectPoint, _
                                                  searchFoundPointDatas.RightAngleNearConnectPoints)
                        DrawSnapMark(_mouseActionDrawArgs, searchFoundPointDatas, False)
                    End If
                End If
            End If

        End With
    End Sub

    ''' <summary>
    ''' グリッド線上の座標を求める。
    ''' </summary>
    ''' <param name="searchPoint">検索ポイント。</param>
    ''' <param name="foundPoint">検索ヒット座標（入力値で戻ります）。</param>
    ''' <param name="foundSnapType">座標のスナップタイプ（省略可）。</param>
    Public Function SearchPointOnGrid(ByRef searchPoint As SdoPoint, _
            ByRef foundPoint As SdoPoint, _
            Optional ByRef foundSnapType As SdoSnapTypes = SdoSnapTypes.None) _
                    As Boolean

        Dim ret As Boolean = False
        ' If nothing is found, foundPoint equals searchPoint and the snap type is None.
        foundPoint = searchPoint
        foundSnapType = SdoSnapTypes.None

        ' A hidden grid never snaps.
        If _gridVisible = True Then
            Dim fX As Boolean = False
            Dim fY As Boolean = False
            ' The hit tolerance is HitTestGridLineMarginPixel converted with ScreenDevice into
            ' world units on each axis.
            Dim deltaX As Double = ScreenDevice.GetWorldWidth(SdoConstants.HitTestGridLineMarginPixel)
            Dim deltaY As Double = ScreenDevice.GetWorldHeight(SdoConstants.HitTestGridLineMarginPixel)
            Dim v As SdoPoint = GridStartingPoint

            ' A zero interval turns off that family of lines and avoids a division by zero.
            If _gridHorizonInterval <> 0 Then
                ' Finds the nearest horizontal grid line from GridStartingPoint: Int floors, then
                ' the result moves to the nearer neighbour. For example, with origin Y 0, interval
                ' 10 and point Y 23: (0-23)/10 = -2.3, Int gives -3, so gridY = 30; since |23-30|
                ' = 7 > 5, gridY becomes 20. The point snaps only if 23 is within deltaY of 20.
                Dim gridY As Double = v.Y - (_gridHorizonInterval * Int((v.Y - (searchPoint.Y)) / _gridHorizonInterval))
                If Math.Abs((searchPoint.Y) - gridY) > (_gridHorizonInterval / 2) Then gridY += (Math.Sign(searchPoint.Y - gridY) * _gridHorizonInterval)
                If searchPoint.Y >= gridY - deltaY AndAlso searchPoint.Y <= gridY + deltaY Then
                    foundPoint.Y = gridY
                    fY = True
                End If
            End If
            If _gridVerticalInterval <> 0 Then
                ' Vertical lines use the same rounding, measured from the origin in the positive
                ' direction. For example, with origin X 0, interval 10 and X 23: Int(2.3) = 2
                ' gives 20, and |3| <= 5 keeps it.
                Dim gridX As Double = v.X + (_gridVerticalInterval * Int(((searchPoint.X) - v.X) / _gridVerticalInterval))
                If Math.Abs((searchPoint.X) - gridX) > (_gridVerticalInterval / 2) Then gridX += (Math.Sign(searchPoint.X - gridX) * _gridVerticalInterval)
                If searchPoint.X >= gridX - deltaX AndAlso searchPoint.X <= gridX + deltaX Then
                    foundPoint.X = gridX
                    fX = True
                End If
            End If

            ' Both axes within tolerance give a grid intersection, and one axis alone gives a
            ' point on a grid line.
            If fX = True AndAlso fY = True Then
                foundSnapType = SdoSnapTypes.グリッド交点
                ret = True
            ElseIf fX = True OrElse fY = True Then
                foundSnapType = SdoSnapTypes.グリッド線上点
                ret = True
            End If
        End If

        Return ret
    End Function

    ''' <summary>
    ''' グリッド上の座標を求める（直交格子方向に限定。）
    ''' </summary>
    ''' <param name="searchStartp">検索始点座標。</param>
    ''' <param name="searchEndp">検索終点座標。</param>
    ''' <param name="foundPoint">グリッド上のヒット座標。</param>
    ''' <param name="foundSnapType">座標のスナップタイプ（省略可）。</param>
    ''' <returns>座標が求まる場合、Trueが戻ります。</returns>
    Public Function SearchRightAngleLineOnGrid(ByRef searchStartp As SdoPoint, _
            ByRef searchEndp As SdoPoint, _
            ByRef foundPoint As SdoPoint, _
            Optional ByRef foundSnapType As SdoSnapTypes = SdoSnapTypes.None) _
                    As Boolean

        ' Uses the same nearest-line rounding as SearchPointOnGrid, applied to the end point of
        ' the rubber line.
        foundPoint = searchEndp
        foundSnapType = SdoSnapTypes.None

        If _gridVisible = True = True Then
            Dim fX As Boolean = False
            Dim fY As Boolean = False
            Dim deltaX As Double = ScreenDevice.GetWorldWidth(SdoConstants.HitTestGridLineMarginPixel)
            Dim deltaY As Double = ScreenDevice.GetWorldHeight(SdoConstants.HitTestGridLineMarginPixel)
            Dim v As SdoPoint = GridStartingPoint

            If _gridHorizonInterval <> 0 Then
                Dim gridY As Double = v.Y - (_gridHorizonInterval * Int((v.Y - (searchEndp.Y)) / _gridHorizonInterval))
                If Math.Abs((searchEndp.Y) - gridY) > (_gridHorizonInterval / 2) Then gridY += (Math.Sign(searchEndp.Y - gridY) * _gridHorizonInterval)
                If searchEndp.Y >= gridY - deltaY AndAlso searchEndp.Y <= gridY + deltaY Then
                    foundPoint.Y = gridY
                    fY = True
                End If
            End If
            If _gridVerticalInterval <> 0 Then
                Dim gridX As Double = v.X + (_gridVerticalInterval * Int(((searchEndp.X) - v.X) / _gridVerticalInterval))
                If Math.Abs((searchEndp.X) - gridX) > (_gridVerticalInterval / 2) Then gridX += (Math.Sign(searchEndp.X - gridX) * _gridVerticalInterval)
                If searchEndp.X >= gridX - deltaX AndAlso searchEndp.X <= gridX + deltaX Then
                    foundPoint.X = gridX
                    fX = True
                End If
            End If

            ' A Y correction is kept only if the corrected point stays in line with the segment.
            ' SdoTools.PointOnLine tests the end point against start to corrected point, then the
            ' corrected point against start to end. For example, start (0,0), end (0,23) and grid
            ' Y 20 give (0,20), which lies on the segment, so the snap stays. Start (0,23) and end
            ' (50,23) give (50,20), which passes neither test, so Y is restored.
            If fY = True Then
                If SdoTools.PointOnLine(searchEndp, searchStartp, New SdoPoint(searchEndp.X, foundPoint.Y)) = False Then
                    If SdoTools.PointOnLine(New SdoPoint(searchEndp.X, foundPoint.Y), searchStartp, searchEndp) = False Then
                        foundPoint.Y = searchEndp.Y
                        fY = False
                    End If
                End If
            End If
            ' The X correction is tested the same way. A rejected axis goes back to the end
            ' point's value and no longer counts toward the result.
            If fX = True Then
                If SdoTools.PointOnLine(searchEndp, searchStartp, New SdoPoint(foundPoint.X, searchEndp.Y)) = False Then
                    If SdoTools.PointOnLine(New SdoPoint(foundPoint.X, searchEndp.Y), searchStartp, searchEndp) = False Then
                        foundPoint.X = searchEndp.X
                        fX = False
                    End If
                End If
            End If
            If fX = True AndAlso fY = True Then
                foundSnapType = SdoSnapTypes.グリッド交点
                Return True
            End If
            If fX = True OrElse fY = True Then
                foundSnapType = SdoSnapTypes.グリッド線上点
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' 線分上のグリッド交点座標を求める。
    ''' </summary>
    ''' <param name="searchPoint">検索座標。</param>
    ''' <param name="linePoint1">線分の始点座標。</param>
    ''' <param name="linePoint2">線分の終点座標。</param>
    ''' <param name="foundPoint">線上の最寄りのグリッド交点座標（入力値で戻ります）。</param>
    Public Function SearchPointLineOnGrid(ByRef searchPoint As SdoPoint, _
            ByRef linePoint1 As SdoPoint, _
            ByRef linePoint2 As SdoPoint, _
            ByRef foundPoint As SdoPoint) _
            As Boolean

        Dim ret As Boolean = False
        ' foundPoint falls back to searchPoint when nothing is found. No snap type is reported
        ' here; the caller assigns one.
        foundPoint = searchPoint

        If _gridVisible = True Then
            Dim fX As Boolean = False
            Dim fY As Boolean = False
            Dim deltaX As Double = ScreenDevice.GetWorldWidth(SdoConstants.HitTestGridLineMarginPixel)
            Dim deltaY As Double = ScreenDevice.GetWorldHeight(SdoConstants.HitTestGridLineMarginPixel)
            Dim v As SdoPoint = GridStartingPoint

            If _gridHorizonInterval <> 0 Then
                Dim gridY As Double = v.Y - (_gridHorizonInterval * Int((v.Y - (searchPoint.Y)) / _gridHorizonInterval))
                If Math.Abs((searchPoint.Y) - gridY) > (_gridHorizonInterval / 2) Then gridY += (Math.Sign(searchPoint.Y - gridY) * _gridHorizonInterval)
                ' Skips a segment lying along this grid line, with both ends at gridY, because it
                ' has no single crossing.
                If SdoPoint.IdenticalPointValue(linePoint1.Y, gridY) = False OrElse _
                        SdoPoint.IdenticalPointValue(linePoint2.Y, gridY) = False Then
                    ' Intersects the segment with a piece of the grid line reaching deltaX either
                    ' side of the search point, and keeps the crossing only if it lies within
                    ' deltaY vertically.
                    Dim sp As New SdoPoint(searchPoint.X - deltaX, gridY)
                    Dim ep As New SdoPoint(searchPoint.X + deltaX, gridY)
                    Dim ip As New SdoPoint
                    If SdoTools.GetLineIntersectPoint(linePoint1, linePoint2, sp, ep, ip) = True Then
                        If ip.Y >= searchPoint.Y - deltaY AndAlso ip.Y <= searchPoint.Y + deltaY Then
                            foundPoint = ip
                            fY = True
                        End If
                    End If
                End If
            End If
            If _gridVerticalInterval <> 0 Then
                Dim gridX As Double = v.X + (_gridVerticalInterval * Int(((searchPoint.X) - v.X) / _gridVerticalInterval))
                If Math.Abs((searchPoint.X) - gridX) > (_gridVerticalInterval / 2) Then gridX += (Math.Sign(searchPoint.X - gridX) * _gridVerticalInterval)
                If SdoPoint.IdenticalPointValue(linePoint1.X, gridX) = False OrElse _
                        SdoPoint.IdenticalPointValue(linePoint2.X, gridX) = False Then
                    Dim sp As New SdoPoint(gridX, searchPoint.Y - deltaY)
                    Dim ep As New SdoPoint(gridX, searchPoint.Y + deltaY)
                    Dim ip As New SdoPoint
                    If SdoTools.GetLineIntersectPoint(linePoint1, linePoint2, sp, ep, ip) = True Then
                        If ip.X >= searchPoint.X - deltaX AndAlso ip.X <= searchPoint.X + deltaX Then
                            ' A crossing with a vertical grid line overwrites any horizontal
                            ' crossing found above, so X wins when both hit.
                            foundPoint = ip
                            fX = True
                        End If
                    End If
                End If
            End If
            If fX = True OrElse fY = True Then ret = True
        End If

        Return ret
    End Function


    ''' <summary>
    ''' マウスアップ時の既存図形の機能点ドラッグの場合の処理。
    ''' </summary>
    Private Sub ActionMouseUpFunctionPoint(ByVal e As MouseEventArgs)

        ' Handles only a function point drag, where a shape was hit at mouse-down and an index of
        ' 0 or more was recorded.
        If _mouseDownShape IsNot Nothing AndAlso _
                _mouseDownShapeFunctionPointIndex >= 0 Then
            With _mouseDownShape
                ' The point takes the last recorded move location rather than the mouse-up
                ' position in e.
                .FunctionPoints.Item(_mouseDownShapeFunctionPointIndex).Location = _actionMouseMoveLocation
                .Refresh()
            End With
            ' Draw repaints the whole page after the shape has been refreshed.
            Call Draw()
        End If
    End Sub

#End Region

End Class
